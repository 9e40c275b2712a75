' Holds the network settings and channel-count type of an IO-KIT interface on top of the relay
' interface base, and produces independent copies of it. Clone routes to CloneableClone, which
' builds a fresh instance through the parameterless constructor. It then copies the interface
' number, a per-channel copy of the channel array and the four settings declared here. The three
' address strings are written to XML as attributes.
Imports System.Xml.Serialization

Namespace Entity
''' <summary>
''' IO-KIT I/Fの設定を表す情報を提供します。
''' </summary>
''' <remarks></remarks>
Public Class IOKitInterface
    Inherits RelayInterface

#Region "フィールド"
    Private _ipAddress As String = String.Empty
    Private _subnetMask As String = String.Empty
    Private _defaultGateway As String = String.Empty
    ''' <summary>
    ''' Starts at IOKit1, so an instance made by either constructor reports that type until it is
    ''' set.
    ''' </summary>
    Private _channelCountType As IOKitChannelCountTypes = IOKitChannelCountTypes.IOKit1
#End Region
#Region "プロパティ"
    ''' <summary>
    ''' IPアドレスを取得、または設定を行います。
    ''' </summary>
    ''' <value>IPアドレス</value>
    ''' <returns>IPアドレス</returns>
    ''' <remarks></remarks>
    <XmlAttribute()> _
    Public Property IPAddress() As String
        Get
            Return _ipAddress
        End Get
        Set(ByVal value As String)
            _ipAddress = value
        End Set
    End Property

    ''' <summary>
    ''' サブネットマスクを取得、または設定を行います。
    ''' </summary>
    ''' <value>サブネットマスク</value>
    ''' <returns>サブネットマスク</returns>
    ''' <remarks></remarks>
    <XmlAttribute()> _
    Public Property SubnetMask() As String
        Get
            Return _subnetMask
        End Get
        Set(ByVal value As String)
            _subnetMask = value
        End Set
    End Property

    ''' <summary>
    ''' デフォルトゲートウェイを取得、または設定を行います。
    ''' </summary>
    ''' <value>デフォルトゲートウェイ</value>
    ''' <returns>デフォルトゲートウェイ</returns>
    ''' <remarks></remarks>
    <XmlAttribute()> _
    Public Property DefaultGateway() As String
        Get
            Return _defaultGateway
        End Get
        Set(ByVal value As String)
            _defaultGateway = value
        End Set
    End Property

    ''' <summary>
    ''' チャンネル数の定型を取得または設定します。
    ''' </summary>
    ''' <remarks></remarks>
    Public Property ChannelCountType() As IOKitChannelCountTypes
        Get
            ' This property has no XmlAttribute, so XmlSerializer writes it as a child element
            ' rather than as an attribute like the three address strings.
            Return _channelCountType
        End Get
        Set(ByVal value As IOKitChannelCountTypes)
            _channelCountType = value
        End Set
    End Property
#End Region
#Region "コンストラクタ"
    ''' <summary>
    ''' XML deserialization needs a public parameterless constructor, and CloneableClone uses this
    ''' one as well; it passes a maximum of 0 channels and positive logic to the base.
    ''' </summary>
    Public Sub New()
        MyBase.New(0, SignalLogics.Positive)
    End Sub

    Public Sub New(ByVal maxChannel As Integer, ByVal logic As SignalLogics)
        MyBase.New(maxChannel, logic)
    End Sub
#End Region
    ''' <summary>
    ''' 現在のインスタンスの複製を作成します
    ''' </summary>
    ''' <returns>複製されたインスタンス</returns>
    ''' <remarks></remarks>
    Public Function Clone() As RelayInterface
        ' The DirectCast cannot fail because CloneableClone always returns an IOKitInterface; the
        ' result is then exposed as the base RelayInterface type.
        Return DirectCast(Me.CloneableClone(), IOKitInterface)
    End Function

    ''' <summary>
    ''' クローン処理を実装する場合に使用します
    ''' </summary>
    ''' <returns>複製されたインスタンス</returns>
    ''' <remarks></remarks>
    Protected Shadows Function CloneableClone() As Object
        ' Because this member is Shadows, a call made through a RelayInterface reference reaches
        ' the base version, not this one; Clone above calls it through Me, so this logic runs. The
        ' new instance starts from the parameterless constructor, so anything not assigned below
        ' keeps the values that constructor gives.
        Dim result As New IOKitInterface()
        With result
            .InterfaceNo = InterfaceNo
            ' Channels must not be Nothing here. An empty array gives an upper bound of -1, a
            ' zero-length copy and no loop passes. The copy is a new array whose elements come
            ' from each channel's own Clone.
            Dim channels(Me.Channels.Length - 1) As Channel
            For i As Integer = 0 To Me.Channels.Length - 1
                channels(i) = Me.Channels(i).Clone()
            Next
            .Channels = channels
            .IPAddress = _ipAddress
            .SubnetMask = _subnetMask
            .DefaultGateway = _defaultGateway
            .ChannelCountType = _channelCountType
        End With
        Return result
    End Function

End Class
End Namespace
