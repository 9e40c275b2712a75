Imports System.ComponentModel
Imports System.Xml.Serialization

Namespace Entity
    ''' <summary>
    ''' 連携設定。One interlock link between an I/O signal of a server and a BACnet object of a
    ''' partner device. Links are ordered and looked up by No.
    ''' </summary>
    Public Class ControlLinkEntity
        Implements ICloneable, IComparable, IComparable(Of ControlLinkEntity)

#Region " Properties "

        ''' <summary>連携組No</summary>
        <XmlAttribute()> _
        Public Property No() As Integer

        ''' <summary>接続先サーバーNo</summary>
        <XmlAttribute(), DefaultValue(0)> _
        Public Property ServerNo() As Integer

        ''' <summary>接続先信号No</summary>
        <XmlAttribute(), DefaultValue(0)> _
        Public Property SignalNo() As Integer

        ''' <summary>信号名称</summary>
        <XmlAttribute(), DefaultValue("")> _
        Public Property SignalName() As String = String.Empty

        ''' <summary>信号論理</summary>
        <XmlAttribute()> _
        Public Property SignalLogic() As SignalLogics = SignalLogics.Positive

        ''' <summary>汎用信号</summary>
        <XmlAttribute()> _
        Public Property GeneralSignal() As SignalLogics = SignalLogics.Positive

        ''' <summary>IO機能</summary>
        <XmlAttribute(), DefaultValue(IOFunctions.None)> _
        Public Property IOFunction() As IOFunctions = IOFunctions.None

        ''' <summary>リンク対象機器のIPアドレス</summary>
        <XmlAttribute(), DefaultValue("")> _
        Public Property IPAddress() As String = String.Empty

        ''' <summary>コントローラーポートNo</summary>
        <XmlAttribute(), DefaultValue(0)> _
        Public Property PortNo() As Integer

        ''' <summary>リンク対象機器のデバイスオブジェクトNo</summary>
        <XmlAttribute(), DefaultValue(0)> _
        Public Property DeviceObjectNo() As Integer

        ''' <summary>リンク対象機器オブジェクト種別</summary>
        <XmlAttribute(), DefaultValue(ControlObjectTypes.None)> _
        Public Property ObjectType() As ControlObjectTypes = ControlObjectTypes.None

        ''' <summary>リンク対象機器オブジェクトNo</summary>
        <XmlAttribute(), DefaultValue(0)> _
        Public Property ObjectNo() As Integer

#End Region

#Region " Clone "

        Public Function Clone() As ControlLinkEntity
            Return DirectCast(Me.CloneableClone(), ControlLinkEntity)
        End Function

        Protected Function CloneableClone() As Object Implements ICloneable.Clone
            ' Every property is a value or a string, so a member-wise copy shares nothing mutable.
            Return Me.MemberwiseClone()
        End Function

#End Region

#Region " IComparable "

        Public Function CompareTo(ByVal obj As Object) As Integer Implements IComparable.CompareTo
            Return Me.CompareTo(DirectCast(obj, ControlLinkEntity))
        End Function

        ''' <summary>Ascending by No.</summary>
        Public Function CompareTo(ByVal other As ControlLinkEntity) As Integer Implements IComparable(Of ControlLinkEntity).CompareTo
            If other Is Nothing Then
                Throw New ArgumentNullException("other")
            End If
            Return Me.No.CompareTo(other.No)
        End Function

#End Region

    End Class
End Namespace
