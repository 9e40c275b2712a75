' Gathers what is needed to send a mail: the recipient address, subject, body, SMTP and POP3
' server settings, a POP-before-SMTP flag and the sending authentication method. The two server
' settings are created with the instance, so they are not Nothing until replaced. Clone copies the
' strings and flags by value. It takes each server setting from that setting's own Clone rather
' than reusing the reference held here.
Namespace Entity
''' <summary>
''' Mail送信用情報を提供します。
''' </summary>
''' <remarks></remarks>
Public Class MailSettingEntity
    Implements ICloneable

#Region "フィールド"
    Private _address As String = String.Empty
    Private _subject As String = String.Empty
    Private _body As String = String.Empty
    ''' <summary>
    ''' Created up front so SmtpServer can be read and filled in without a null check;
    ''' CloneableClone calls Clone on it and needs it to be non-Nothing.
    ''' </summary>
    Private _smtpServer As New SmtpServerSetting()
    Private _pop3Server As New PopServerSetting()
    ''' <summary>
    ''' Only stored here; True records that POP3 authentication is to be done before SMTP sending.
    ''' </summary>
    Private _popBeforeSmtpCheck As Boolean = False
#End Region
#Region "プロパティ"
    ''' <summary>
    ''' 送信先アドレスを取得、または設定を行います。
    ''' </summary>
    ''' <value>送信先アドレス</value>
    ''' <returns>送信先アドレス</returns>
    ''' <remarks></remarks>
    <System.ComponentModel.DefaultValue("")> _
    Public Property Address() As String
        Get
            Return _address
        End Get
        Set(ByVal value As String)
            _address = value
        End Set
    End Property

    ''' <summary>
    ''' 件名を取得、または設定を行います。
    ''' </summary>
    ''' <value>件名</value>
    ''' <returns>件名</returns>
    ''' <remarks></remarks>
    <System.ComponentModel.DefaultValue("")> _
    Public Property Subject() As String
        Get
            Return _subject
        End Get
        Set(ByVal value As String)
            _subject = value
        End Set
    End Property

    ''' <summary>
    ''' 本文を取得、または設定を行います。
    ''' </summary>
    ''' <value>本文</value>
    ''' <returns>本文</returns>
    ''' <remarks></remarks>
    <System.ComponentModel.DefaultValue("")> _
    Public Property Body() As String
        Get
            Return _body
        End Get
        Set(ByVal value As String)
            _body = value
        End Set
    End Property

    ''' <summary>
    ''' SMTPサーバ設定を表す情報を取得、または設定を行います。
    ''' </summary>
    ''' <value>SMTPサーバ設定を表す情報</value>
    ''' <returns>SMTPサーバ設定を表す情報</returns>
    ''' <remarks></remarks>
    Public Property SmtpServer() As SmtpServerSetting
        Get
            Return _smtpServer
        End Get
        Set(ByVal value As SmtpServerSetting)
            _smtpServer = value
        End Set
    End Property

    ''' <summary>
    ''' POP3サーバ設定を表す情報を取得、または設定を行います。
    ''' </summary>
    ''' <value>POP3サーバ設定を表す情報</value>
    ''' <returns>POP3サーバ設定を表す情報</returns>
    ''' <remarks></remarks>
    Public Property Pop3Server() As PopServerSetting
        Get
            Return _pop3Server
        End Get
        Set(ByVal value As PopServerSetting)
            _pop3Server = value
        End Set
    End Property

    ''' <summary>
    ''' SMTPサーバ認証を行う場合、POP3認証を事前に行うか否かを判断する値を取得、または設定を行います。
    ''' </summary>
    ''' <value>POP3認証を事前に行うか否か</value>
    ''' <returns>POP3認証を事前に行うか否か</returns>
    ''' <remarks></remarks>
    <System.ComponentModel.DefaultValue(False)> _
    Public Property PopBeforeSmtpCheck() As Boolean
        Get
            Return _popBeforeSmtpCheck
        End Get
        Set(ByVal value As Boolean)
            _popBeforeSmtpCheck = value
        End Set
    End Property

    ''' <summary>
    ''' 送信時の認証方法を取得、または設定します。
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property SendAuthentication As SendAuthenticationMethod = SendAuthenticationMethod.None
#End Region
#Region "コンストラクタ"
    ''' <summary>
    ''' Leaves every member at its initializer: empty strings, new server settings, False, and
    ''' SendAuthentication at None. XmlSerializer needs this public parameterless form.
    ''' </summary>
    Public Sub New()
    End Sub
#End Region
#Region "クローン"
    ''' <summary>
    ''' 現在のインスタンスの複製を作成します
    ''' </summary>
    ''' <returns>複製されたインスタンス</returns>
    ''' <remarks></remarks>
    Public Function Clone() As MailSettingEntity
        ' The cast holds because CloneableClone always returns a MailSettingEntity.
        Return DirectCast(Me.CloneableClone(), MailSettingEntity)
    End Function

    ''' <summary>
    ''' クローン処理を実装する場合に使用します
    ''' </summary>
    ''' <returns>複製されたインスタンス</returns>
    ''' <remarks></remarks>
    Protected Function CloneableClone() As Object
        ' The object initializer runs after the constructor, so the new instance's own default
        ' server settings are replaced by clones of this instance's; both fields here must be
        ' non-Nothing. SendAuthentication is read through its property because it is an
        ' auto-property with no field declared in this class.
        Return New MailSettingEntity() With _
            {
                .Address = _address,
                .Subject = _subject,
                .Body = _body,
                .SmtpServer = _smtpServer.Clone(),
                .Pop3Server = _pop3Server.Clone(),
                .PopBeforeSmtpCheck = _popBeforeSmtpCheck,
                .SendAuthentication = Me.SendAuthentication
            }
    End Function

#Region "ICloneable"
    ''' <summary>
    ''' 現在のインスタンスの複製を作成します
    ''' </summary>
    ''' <returns>複製されたインスタンス</returns>
    ''' <remarks></remarks>
    Private Function Clone1() As Object Implements ICloneable.Clone
        ' Private, so the typed Clone keeps the public name; both return the result of
        ' CloneableClone.
        Return CloneableClone()
    End Function
#End Region
#End Region
End Class
End Namespace
