Imports System.ComponentModel
Imports System.Xml.Serialization

Namespace Entity
    ''' <summary>
    ''' 通信相手設定。One partner device by number and IP address.
    ''' </summary>
    Public Class ControlPartnerEntity
        Implements ICloneable

        ''' <summary>
        ''' No has no DefaultValue, so it is written to the XML even when 0.
        ''' </summary>
        <XmlAttribute()> _
        Public Property No() As Integer

        <XmlAttribute(), DefaultValue("")> _
        Public Property IPAddress() As String = String.Empty

        Public Function Clone() As ControlPartnerEntity
            Return DirectCast(Me.CloneableClone(), ControlPartnerEntity)
        End Function

        Protected Function CloneableClone() As Object Implements ICloneable.Clone
            ' No and IPAddress are an Integer and a String, so the new instance shares nothing
            ' changeable with this one.
            Return New ControlPartnerEntity() With {.No = Me.No, .IPAddress = Me.IPAddress}
        End Function

    End Class
End Namespace
