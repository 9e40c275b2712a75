Imports VALRIVIA.Framework.Net

Namespace SFC.Connects

	''' <summary>
	''' Declares what a login client offers: timeout and charset settings, read-only access to its
	''' SegmentedStream and connection state, and calls to wait for a prompt, log in, send text and
	''' close.
	''' </summary>
	Public Interface IRemoteLoginClient
		Property ConnectTimeout() As Integer
		Property ReceiveTimeout() As Integer
		Property Charset As String
		ReadOnly Property Stream As SegmentedStream
		ReadOnly Property Connected() As Boolean
		''' <summary>
		''' Takes the prompt text to wait for and returns a String; the interface leaves what that
		''' result holds to each implementation.
		''' </summary>
		Function WaitFor(ByVal prompt As String) As String
		''' <summary>
		''' The second overload also takes usernameWaitString and passwordWaitString. The first does
		''' not.
		''' </summary>
		Sub Login(ByVal server As String, ByVal username As String, ByVal password As String, ByVal commandPrompt As String)
		Sub Login(ByVal server As String, ByVal username As String, ByVal usernameWaitString As String, ByVal password As String, ByVal passwordWaitString As String, ByVal commandPrompt As String)
		Sub Send(ByVal buffer As String)
		Sub Close()
	End Interface

End Namespace
