' Gives remote-login callers a framework Telnet session under IRemoteLoginClient. Timeouts and
' Charset set on the adapter land in the wrapped client before any Login, and Login, WaitFor, Send
' and Close reach it with their arguments in the same order. Connected and Stream are read live
' from the wrapped client, so they always report its current state.
Imports VALRIVIA.Framework.Net

Namespace SFC.Connects
    ''' <summary>
    ''' Adapter that exposes the VALRIVIA.Framework Telnet client through IRemoteLoginClient.
    ''' RemoteLoginFactory uses it as the non-SSH choice. Members forward unchanged and add no
    ''' checks, state or error handling.
    ''' </summary>
    Public Class FrameworkTelnetClient : Implements IRemoteLoginClient

        ''' <summary>
        ''' The one Telnet instance per adapter; it holds the timeouts, the charset and the session,
        ''' so no two adapters share a connection.
        ''' </summary>
        Private ReadOnly _baseClient As VALRIVIA.Framework.Net.Telnet.Telnet

        Public Sub New()
            _baseClient = New VALRIVIA.Framework.Net.Telnet.Telnet()
        End Sub

        Public Property ConnectTimeout As Integer Implements IRemoteLoginClient.ConnectTimeout
            Get
                Return _baseClient.ConnectTimeout
            End Get
            Set(value As Integer)
                _baseClient.ConnectTimeout = value
            End Set
        End Property

        Public Property ReceiveTimeout As Integer Implements IRemoteLoginClient.ReceiveTimeout
            Get
                Return _baseClient.ReceiveTimeout
            End Get
            Set(value As Integer)
                _baseClient.ReceiveTimeout = value
            End Set
        End Property

        Public Property Charset As String Implements IRemoteLoginClient.Charset
            Get
                Return _baseClient.Charset
            End Get
            Set(value As String)
                _baseClient.Charset = value
            End Set
        End Property

        Public ReadOnly Property Connected As Boolean Implements IRemoteLoginClient.Connected
            Get
                Return _baseClient.Connected
            End Get
        End Property

        ''' <summary>
        ''' Hands out whatever stream the wrapped client exposes, so reads on it and WaitFor calls
        ''' act on the same session.
        ''' </summary>
        Public ReadOnly Property Stream As SegmentedStream Implements IRemoteLoginClient.Stream
            Get
                Return _baseClient.Stream
            End Get
        End Property

        Public Function WaitFor(prompt As String) As String Implements IRemoteLoginClient.WaitFor
            Return _baseClient.WaitFor(prompt)
        End Function

        Public Sub Login(server As String, username As String, password As String, commandPrompt As String) Implements IRemoteLoginClient.Login
            _baseClient.Login(server, username, password, commandPrompt)
        End Sub

        ''' <summary>
        ''' The longer overload adds the two wait strings, each placed just after the value it
        ''' belongs with, in the exact order the wrapped client takes them.
        ''' </summary>
        Public Sub Login(server As String, username As String, usernameWaitString As String, password As String, passwordWaitString As String, commandPrompt As String) Implements IRemoteLoginClient.Login
            _baseClient.Login(server, username, usernameWaitString, password, passwordWaitString, commandPrompt)
        End Sub

        Public Sub Send(buffer As String) Implements IRemoteLoginClient.Send
            _baseClient.Send(buffer)
        End Sub

        Public Sub Close() Implements IRemoteLoginClient.Close
            _baseClient.Close()
        End Sub
    End Class
End Namespace
