' Declares a remote login client: Login connects to a server and signs in, Send writes text,
' WaitFor reads until a prompt string appears, and Close ends the session.
Imports System
Imports VALRIVIA.Framework.Net

Namespace Connects
Public Interface IRemoteLoginClient

    Property ConnectTimeout() As Integer
    Property ReceiveTimeout() As Integer
    Property Charset() As String

    ReadOnly Property Stream() As SegmentedStream
    ReadOnly Property Connected() As Boolean

    Function WaitFor(ByVal prompt As String) As String

    Sub Login(ByVal server As String, ByVal username As String, ByVal password As String, ByVal commandPrompt As String)
    ''' <summary>
    ''' This longer overload takes the strings to wait for before sending the username and the
    ''' password.
    ''' </summary>
    Sub Login(ByVal server As String, ByVal username As String, ByVal usernameWaitString As String, ByVal password As String, ByVal passwordWaitString As String, ByVal commandPrompt As String)

    Sub Send(ByVal buffer As String)
    Sub Close()

End Interface
End Namespace
