' Holds one network interface's standard, MAC text, IPv4 address and netmask. The values are
' either parsed from a device reply buffer, at offsets chosen by the standard, or built from
' strings. Equality and hashing use all four values, so both constructors must produce the same
' MAC format for two interfaces to match.
Imports System.Text
Imports System.Net

Namespace SFC.Connects
Public Class DeviceInterface

    Private Const MacAddressByteLength As Integer = 6
    ''' <summary>
    ''' Each layout is a 6-byte MAC followed by a 4-byte address and a 4-byte netmask: 5 + 6 = 11
    ''' and 11 + 4 = 15, and likewise 19, 25 and 29, so WiFi reads need a buffer of at least 33
    ''' bytes and Ethernet reads at least 19.
    ''' </summary>
    Private Const EthernetMacStartIndex As Integer = 5
    Private Const EthernetAddressStartIndex As Integer = 11
    Private Const EthernetNetmaskStartIndex As Integer = 15
    Private Const WiFiMacStartIndex As Integer = 19
    Private Const WiFiAddressStartIndex As Integer = 25
    Private Const WiFiNetmaskStartIndex As Integer = 29

    Private _standard As NetworkStandard
    Private _mac As String
    Private _address As IPAddress
    Private _netmask As IPAddress

    Public Sub New(ByVal standard As NetworkStandard, ByVal buffer As Byte())
        _standard = standard

        ' Any other standard leaves the MAC, address and netmask as Nothing.
        Select Case standard
            Case NetworkStandard.Ethernet
                _mac = DeviceInterface.ExtractMacAddress(buffer, EthernetMacStartIndex)
                _address = New IPAddress(BitConverter.GetBytes(BitConverter.ToInt32(buffer, EthernetAddressStartIndex)))
                _netmask = New IPAddress(BitConverter.GetBytes(BitConverter.ToInt32(buffer, EthernetNetmaskStartIndex)))
            Case NetworkStandard.WiFi
                _mac = DeviceInterface.ExtractMacAddress(buffer, WiFiMacStartIndex)
                _address = New IPAddress(BitConverter.GetBytes(BitConverter.ToInt32(buffer, WiFiAddressStartIndex)))
                _netmask = New IPAddress(BitConverter.GetBytes(BitConverter.ToInt32(buffer, WiFiNetmaskStartIndex)))
        End Select
    End Sub

    Public Sub New(ByVal standard As NetworkStandard, ByVal mac As String, ByVal address As String, ByVal netmask As String)
        _standard = standard
        _mac = mac
        ' IPAddress.Parse throws FormatException on text that is not an address.
        _address = IPAddress.Parse(address)
        _netmask = IPAddress.Parse(netmask)
    End Sub

    Public ReadOnly Property Standard() As NetworkStandard
        Get
            Return _standard
        End Get
    End Property

    Public ReadOnly Property Mac() As String
        Get
            Return _mac
        End Get
    End Property

    Public ReadOnly Property Address() As IPAddress
        Get
            Return _address
        End Get
    End Property

    Public ReadOnly Property Netmask() As IPAddress
        Get
            Return _netmask
        End Get
    End Property

    ''' <summary>
    ''' Formats six bytes as lowercase two-digit hex joined by colons; for example, 00 1A 2B 3C 4D
    ''' 5E gives "00:1a:2b:3c:4d:5e".
    ''' </summary>
    Private Shared Function ExtractMacAddress(ByVal buffer As Byte(), ByVal startIndex As Integer) As String

        Dim _list = New List(Of Byte)(buffer)
        Dim result As String = ""

        For Each i In _list.GetRange(startIndex, MacAddressByteLength)
            If String.IsNullOrEmpty(result) = False Then
                result &= ":"
            End If
            result &= i.ToString("x2")
        Next

        Return result
    End Function

    Public Overrides Function ToString() As String
        Return String.Format("Standard:{0} Mac:{1} Address:{2} Netmask:{3}", Standard, Mac, Address, Netmask)
    End Function

    Public Overrides Function Equals(ByVal obj As Object) As Boolean
        Return Me.Equals(TryCast(obj, DeviceInterface))
    End Function

    Public Overloads Function Equals(ByVal other As DeviceInterface) As Boolean
        If other Is Nothing Then
            Return False
        End If
        ' The MAC is compared ordinally and case-sensitively, so "00:1A:2B:3C:4D:5E" from the
        ' string constructor does not equal the parsed lowercase form.
        Return _
            Standard = other.Standard AndAlso _
            String.Equals(Mac, other.Mac) AndAlso _
            Address.Equals(other.Address) AndAlso _
            Netmask.Equals(other.Netmask)
    End Function

    Public Overrides Function GetHashCode() As Integer
        Return (Standard.GetHashCode() Xor Mac.GetHashCode()) Xor (Address.GetHashCode() Xor Netmask.GetHashCode())
    End Function

End Class
End Namespace
