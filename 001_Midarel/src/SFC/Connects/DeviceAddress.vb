' Pairs the Ethernet and WiFi interface data of one device, read from a single reply buffer or
' given directly, and compares devices by both interfaces.
Namespace SFC.Connects
Public Class DeviceAddress
    Implements IEquatable(Of DeviceAddress)

    Public Sub New(ByVal buffer As Byte())
        ' Each DeviceInterface reads its own fixed offsets from the same buffer.
        Me.New(New DeviceInterface(NetworkStandard.Ethernet, buffer), _
               New DeviceInterface(NetworkStandard.WiFi, buffer))
    End Sub

    Public Sub New(ByVal ethernet As DeviceInterface, ByVal wifi As DeviceInterface)
        _ethernet = ethernet
        _wifi = wifi
    End Sub

    Private _ethernet As DeviceInterface
    Public ReadOnly Property Ethernet As DeviceInterface
        Get
            Return _ethernet
        End Get
    End Property

    Private _wifi As DeviceInterface
    Public ReadOnly Property WiFi As DeviceInterface
        Get
            Return _wifi
        End Get
    End Property

    Public ReadOnly Property PrimaryAddress As System.Net.IPAddress
        Get
            Dim tmp() As Byte = Ethernet.Address.GetAddressBytes()

            Return If(Not Array.TrueForAll(tmp, _
                                           Function(b As Byte) b = 0I), Ethernet.Address, WiFi.Address)
        End Get
    End Property

    Public Overrides Function Equals(ByVal obj As Object) As Boolean
        Return Me.Equals(TryCast(obj, DeviceAddress))
    End Function

    Public Overloads Function Equals(ByVal other As DeviceAddress) As Boolean Implements IEquatable(Of DeviceAddress).Equals
        If other Is Nothing Then
            Return False
        End If
        Return _
            Ethernet.Equals(other.Ethernet) AndAlso _
            WiFi.Equals(other.WiFi)
    End Function

    Public Overrides Function GetHashCode() As Integer
        ' Combining both interface hashes with XOR keeps equal objects, which Equals defines by
        ' both interfaces, at equal hashes.
        Return Ethernet.GetHashCode() Xor WiFi.GetHashCode()
    End Function

End Class
End Namespace
