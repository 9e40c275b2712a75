' A base class for mail server settings: an IP address, a port number and a flag for using a
' custom port. It is MustInherit, so only derived classes can be instantiated. The properties only
' store their values. The DefaultValue attributes let XmlSerializer omit each property when it is
' empty, 0 or False.
Namespace Entity
''' <summary>
''' メール送信のサーバ設定を保持する情報を提供します。
''' </summary>
''' <remarks></remarks>
Public MustInherit Class MailServerSettingEntity

#Region "フィールド"
    Private _ipAddress As String = String.Empty
    ''' <summary>
    ''' Assigning Nothing to an Integer gives 0, which matches the DefaultValue on PortNumber.
    ''' </summary>
    Private _portNumber As Integer = Nothing
    ''' <summary>
    ''' Only the flag is stored; nothing in this class uses it to choose or check the port.
    ''' </summary>
    Private _portNumberCustomize As Boolean = False
#End Region
#Region "プロパティ"
    ''' <summary>
    ''' IPアドレスを取得、または設定を行います。
    ''' </summary>
    ''' <value>IP アドレス</value>
    ''' <returns>IPアドレス</returns>
    ''' <remarks></remarks>
    <System.ComponentModel.DefaultValue("")> _
    Public Property IPAddress() As String
        Get
            Return _ipAddress
        End Get
        Set(ByVal value As String)
            _ipAddress = value
        End Set
    End Property

    ''' <summary>
    ''' ポートを取得、または設定を行います。
    ''' </summary>
    ''' <value>ポート番号</value>
    ''' <returns>ポート番号</returns>
    ''' <remarks></remarks>
    <System.ComponentModel.DefaultValue(0)> _
    Public Property PortNumber() As Integer
        Get
            Return _portNumber
        End Get
        Set(ByVal entity As Integer)
            _portNumber = entity
        End Set
    End Property

    ''' <summary>
    ''' ポートをカスタマイズするか否かを取得または設定します
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.ComponentModel.DefaultValue(False)> _
    Public Property PortNumberCustomize() As Boolean
        Get
            Return _portNumberCustomize
        End Get
        Set(ByVal value As Boolean)
            _portNumberCustomize = value
        End Set
    End Property
#End Region
End Class
End Namespace
