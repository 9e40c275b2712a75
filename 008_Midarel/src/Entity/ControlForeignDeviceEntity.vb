Imports System.ComponentModel
Imports System.Xml.Serialization

Namespace Entity
    ''' <summary>
    ''' フォーリンデバイス設定。One BBMD registration: address, port and the re-registration
    ''' interval. Ordered by No, which ControlForeignDeviceCollection.GetEntity searches on.
    ''' </summary>
    Public Class ControlForeignDeviceEntity
        Implements ICloneable, IComparable, IComparable(Of ControlForeignDeviceEntity)

        ''' <summary>
        ''' No has no DefaultValue, so it is written as an attribute even when 0. It is the only
        ''' field CompareTo reads, so it is the sole sort and lookup key.
        ''' </summary>
        <XmlAttribute()> _
        Public Property No() As Integer

        ''' <summary>
        ''' DefaultValue("") matches the String.Empty initializer. An address that was never set is
        ''' left out of the XML and reads back as empty, never Nothing.
        ''' </summary>
        <XmlAttribute(), DefaultValue("")> _
        Public Property IPAddress() As String = String.Empty

        <XmlAttribute(), DefaultValue("")> _
        Public Property SubnetMask() As String = String.Empty

        ''' <summary>Starts at the BACnet/IP port 47808.</summary>
        <XmlAttribute(), DefaultValue(47808)> _
        Public Property PortNo() As Integer = 47808

        ''' <summary>
        ''' The interval starts at 0, and with DefaultValue(0) a zero interval is not written to the
        ''' XML.
        ''' </summary>
        <XmlAttribute(), DefaultValue(0)> _
        Public Property TransmissionInterval() As Integer

        ''' <summary>
        ''' This is the typed wrapper over the ICloneable implementation, so callers get a
        ''' ControlForeignDeviceEntity without casting.
        ''' </summary>
        Public Function Clone() As ControlForeignDeviceEntity
            Return DirectCast(Me.CloneableClone(), ControlForeignDeviceEntity)
        End Function

        Protected Function CloneableClone() As Object Implements ICloneable.Clone
            ' Each of the five properties is an Integer or a String, so copying them one by one
            ' gives an instance that shares nothing changeable with this one.
            Return New ControlForeignDeviceEntity() With {.No = Me.No, _
                                                          .IPAddress = Me.IPAddress, _
                                                          .SubnetMask = Me.SubnetMask, _
                                                          .PortNo = Me.PortNo, _
                                                          .TransmissionInterval = Me.TransmissionInterval}
        End Function

        Public Function CompareTo(ByVal obj As Object) As Integer Implements IComparable.CompareTo
            ' DirectCast throws InvalidCastException for an object of another type. A Nothing
            ' argument passes the cast and ends in the ArgumentNullException of the typed
            ' overload.
            Return Me.CompareTo(DirectCast(obj, ControlForeignDeviceEntity))
        End Function

        ''' <summary>Ascending by No.</summary>
        Public Function CompareTo(ByVal other As ControlForeignDeviceEntity) As Integer Implements IComparable(Of ControlForeignDeviceEntity).CompareTo
            If other Is Nothing Then
                Throw New ArgumentNullException("other")
            End If
            ' Entries with equal No give 0 whatever their address or port, so a search by No
            ' cannot tell them apart.
            Return Me.No.CompareTo(other.No)
        End Function

    End Class
End Namespace
