' Exception raised by the upload version checks when a server and client version disagree,
' optionally carrying both versions.
Imports System.Runtime.Serialization

Namespace SELRINIA.Manager

    ''' <summary>
    ''' Version不一致時に発生します。
    ''' </summary>
    Public Class VersionMismatchException
        Inherits Exception

        ''' <summary>
        ''' Set only by the (serverVersion, clientVersion) constructor; every other constructor
        ''' leaves both Nothing, so ServerVersion and ClientVersion can be Nothing.
        ''' </summary>
        Private _serverVersion As String ' アップロード後のバージョン
        Private _clientVersion As String ' アップロードするソフトウェアのバージョン

        Public Sub New()
            Me.New("バージョンが一致しませんでした。")
        End Sub

        Public Sub New(message As String)
            MyBase.New(message)
        End Sub

        Public Sub New(message As String, innerException As Exception)
            MyBase.New(message, innerException)
        End Sub

        Protected Sub New(info As SerializationInfo, context As StreamingContext)
            MyBase.New(info, context)
        End Sub

        ''' <summary>
        ''' Formats both versions into the message, e.g. ("3.0", "2.1") ends with "Server:3.0
        ''' Client:2.1", then stores them for the properties.
        ''' </summary>
        Public Sub New(serverVersion As String, clientVersion As String)
            Me.New(String.Format("バージョンが一致しませんでした。Server:{0} Client:{1}",
                                 serverVersion, clientVersion))
            Me._serverVersion = serverVersion
            Me._clientVersion = clientVersion
        End Sub

        Public ReadOnly Property ServerVersion As String
            Get
                Return _serverVersion
            End Get
        End Property

        Public ReadOnly Property ClientVersion As String
            Get
                Return _clientVersion
            End Get
        End Property
    End Class


End Namespace
