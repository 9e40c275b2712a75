Imports Dart.Ssh
Imports System.IO
Imports VALRIVIA.Framework.Net

Namespace SFC.Connects
''' <summary>
''' SSH クライアントクラス2
''' </summary>
''' <remarks></remarks>
Public Class DartSshClient
    Implements IRemoteLoginClient

#Region "定数"

    ''' <summary>
    ''' 既定のポート番号
    ''' </summary>
    ''' <remarks></remarks>
    Private Const PortNo As Integer = 22

#End Region

#Region "フィールド"

    ''' <summary>
    ''' 実装に使用する SSH クライアント
    ''' </summary>
    ''' <remarks></remarks>
    Private _baseClient As New Ssh

    ''' <summary>
    ''' 通信に使用するストリーム
    ''' </summary>
    ''' <remarks></remarks>
    Private _sessionStream As SessionStream

    ''' <summary>
    ''' ストリームとして使用するラッパー
    ''' </summary>
    ''' <remarks></remarks>
    Private _segmentedStream As SegmentedStream

    ''' <summary>
    ''' ストリームからの受信のタイムアウト時間
    ''' </summary>
    ''' <remarks></remarks>
    Private _receiveTimeout As Integer

#End Region

#Region "プロパティー"

    ''' <summary>
    ''' 接続のタイムアウト時間
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property ConnectTimeout As Integer Implements IRemoteLoginClient.ConnectTimeout
        Get
            Return _ConnectTimeout
        End Get
        Set(ByVal value As Integer)
            _ConnectTimeout = value
        End Set
    End Property
    Private _ConnectTimeout As Integer

    ''' <summary>
    ''' ストリームからの受信のタイムアウト時間
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property ReceiveTimeout As Integer Implements IRemoteLoginClient.ReceiveTimeout
        Get
            Return _receiveTimeout
        End Get
        Set(ByVal value As Integer)
            _receiveTimeout = value
            ' Before Login there is no stream, so the value is only stored. Login ends by setting
            ' ReadTimeout to ConnectTimeout, so set this after Login for it to take effect.
            If _sessionStream IsNot Nothing Then
                _sessionStream.ReadTimeout = _receiveTimeout
            End If
        End Set
    End Property

    ''' <summary>
    ''' ストリームにデータを送受信する際の文字コード
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property Charset As String Implements IRemoteLoginClient.Charset
        Get
            Return _baseClient.Encoding.WebName
        End Get
        Set(ByVal value As String)
            _baseClient.Encoding = System.Text.Encoding.GetEncoding(value)
        End Set
    End Property

    ''' <summary>
    ''' 通信に使用するストリーム
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property Stream As SegmentedStream Implements IRemoteLoginClient.Stream
        Get
            ' Created at first access and kept until a Login starts a new shell stream and drops
            ' it.
            If _segmentedStream Is Nothing Then
                _segmentedStream = New SegmentedStream(_sessionStream)
            End If
            Return _segmentedStream
        End Get
    End Property

    ''' <summary>
    ''' ストリームへのリモートアクセスが確立されているかどうかを示す値を取得します。
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property Connected As Boolean Implements IRemoteLoginClient.Connected
        Get
            Return _baseClient.State <> ConnectionState.Closed
        End Get
    End Property

#End Region

#Region "実装"

    Public Function WaitFor(ByVal prompt As String) As String Implements Midarel.SFC.Connects.IRemoteLoginClient.WaitFor
        ' Requires Login first; before it, _sessionStream is Nothing.
        Return _sessionStream.Read(prompt, "").ToString
    End Function

    ''' <summary>
    ''' ログインする。
    ''' </summary>
    ''' <param name="server">接続するサーバーの名前。</param>
    ''' <param name="username">ログインしたいユーザーの名前。</param>
    ''' <param name="password"></param>
    ''' <param name="commandPrompt"></param>
    ''' <remarks></remarks>
    Public Sub Login(ByVal server As String, ByVal username As String, ByVal password As String, ByVal commandPrompt As String) Implements IRemoteLoginClient.Login

        _baseClient.Connection.Proxy = Nothing
        _baseClient.Connection.RemoteEndPoint.HostNameOrAddress = server
        _baseClient.Connection.RemoteEndPoint.Port = PortNo

        ' Connect runs only from Closed. The endpoint above is still overwritten, and Authenticate
        ' runs every time.
        If _baseClient.State = ConnectionState.Closed Then
            _baseClient.Connect()
        End If

        '認証する。
        _baseClient.Authenticate(username, password)

        'シェルを開始する。
        _sessionStream = _baseClient.StartShell()
        _segmentedStream = Nothing

        '初回はログインメッセージの影響で遅いのでタイムアウト時間を増やす。
        'Enabled 時と Disabled 時でコマンドプロンプトに差異(結果出力前のスペースの有無)あり、しかも不安定。
        _sessionStream.ReadTimeout = CInt(ConnectTimeout * 5)
        ' The first prompt read uses ConnectTimeout × 5, e.g. 10000 gives 50000 ms; later reads use
        ' the plain ConnectTimeout.
        _sessionStream.Read(commandPrompt, "")
        _sessionStream.ReadTimeout = ConnectTimeout

    End Sub

    Public Sub Login(ByVal server As String, ByVal username As String, ByVal usernameWaitString As String, ByVal password As String, ByVal passwordWaitString As String, ByVal commandPrompt As String) Implements Midarel.SFC.Connects.IRemoteLoginClient.Login
        ' The wait strings are ignored: SSH authenticates in Authenticate, not by matching prompts
        ' in the shell output.
        Login(server, username, password, commandPrompt)
    End Sub

    ''' <summary>
    ''' バッファーを送信する。
    ''' </summary>
    ''' <param name="buffer"></param>
    ''' <remarks></remarks>
    Public Sub Send(ByVal buffer As String) Implements IRemoteLoginClient.Send
        ' The text is written as is; no line ending is added.
        _sessionStream.Write(buffer)
    End Sub

    ''' <summary>
    ''' 接続を閉じる。
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub Close() Implements IRemoteLoginClient.Close
        ' Before a shell is started (a failed Login) only the client is closed. The wrapper in
        ' _segmentedStream is not reset.
        If _sessionStream IsNot Nothing Then _sessionStream.Dispose()
        _baseClient.Close()
    End Sub

#End Region

End Class
End Namespace
