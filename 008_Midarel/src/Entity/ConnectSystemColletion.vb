Imports System.ComponentModel
Imports System.Xml.Serialization

Namespace Entity
    ''' <summary>
    ''' 接続システム。One system (outdoor unit or ERV control I/F) a central controller is wired
    ''' to, with its line name and the number of indoor units counted on it.
    ''' </summary>
    Public Class ConnectSystemEntity
        Implements ICloneable

        <XmlAttribute()> _
        Public Property No() As Integer

        <XmlAttribute()> _
        Public Property ConnectUnitType() As ConnectUnitType = ConnectUnitType.Outdoor

        ''' <summary>Never Nothing, since the connection checks compare it with Equals.</summary>
        <XmlAttribute(), DefaultValue("")> _
        Public Property LineName() As String = String.Empty

        <XmlAttribute(), DefaultValue(0)> _
        Public Property IndoorCount() As Integer

        Public Function Clone() As ConnectSystemEntity
            Return DirectCast(Me.CloneableClone(), ConnectSystemEntity)
        End Function

        Protected Function CloneableClone() As Object Implements ICloneable.Clone
            Return New ConnectSystemEntity() With {.No = Me.No, _
                                                   .ConnectUnitType = Me.ConnectUnitType, _
                                                   .LineName = Me.LineName, _
                                                   .IndoorCount = Me.IndoorCount}
        End Function

    End Class

    ''' <summary>
    ''' The systems one central controller is connected to.
    ''' </summary>
    Public Class ConnectSystemColletion
        Inherits List(Of ConnectSystemEntity)
        Implements ICloneable

        ''' <summary>Removes every entry of the given type and No.</summary>
        Public Sub RemoveBy(ByVal type As ConnectUnitType, ByVal no As Integer)
            Me.RemoveAll(Function(item) item.ConnectUnitType = type AndAlso item.No = no)
        End Sub

        ''' <summary>Removes every outdoor entry with the given No.</summary>
        Public Sub RemoveByOutdoorNo(ByVal no As Integer)
            Me.RemoveBy(ConnectUnitType.Outdoor, no)
        End Sub

        Public Function Clone() As ConnectSystemColletion
            Return DirectCast(Me.CloneableClone(), ConnectSystemColletion)
        End Function

        Protected Function CloneableClone() As Object Implements ICloneable.Clone
            Dim result As New ConnectSystemColletion()
            For Each item As ConnectSystemEntity In Me
                result.Add(item.Clone())
            Next
            Return result
        End Function

    End Class
End Namespace
