' Lets code written against IRemoteLoginClient drive a plain Telnet session; RemoteLoginFactory
' returns this class whenever a server is not set to use SSL for Telnet, and DartSshClient
' otherwise. The wrapper adds no checks, buffering or state of its own. Any rule on call order,
' any timeout behaviour and any exception a caller sees therefore come straight from the Telnet
' class.
Imports VALRIVIA.Framework.Net

Namespace Connects

    ''' <summary>
    ''' Plain Telnet implementation of IRemoteLoginClient. Every member forwards to one VALRIVIA Telnet
    ''' instance, so timeouts, charset and connection state are held only there.
    ''' </summary>
    Public Class FrameworkTelnetClient

        Implements IRemoteLoginClient

        ''' <summary>
        ''' Created with the wrapper and never replaced, so one wrapper owns exactly one Telnet
        ''' object for its whole life, and even after Close every member still goes to that same
        ''' object.
        ''' </summary>
        Private ReadOnly _baseClient As VALRIVIA.Framework.Net.Telnet.Telnet = New VALRIVIA.Framework.Net.Telnet.Telnet

#Region "Properties"

        ''' <summary>
        ''' Reads and writes reach the Telnet object at the moment of the call, so the wrapper never
        ''' holds a value of its own that could drift from the connection's.
        ''' </summary>
        Public Property ConnectTimeout As Integer Implements IRemoteLoginClient.ConnectTimeout
            Get
                Return Me._baseClient.ConnectTimeout
            End Get
            Set(ByVal value As Integer)
                Me._baseClient.ConnectTimeout = value
            End Set
        End Property

        Public Property ReceiveTimeout As Integer Implements IRemoteLoginClient.ReceiveTimeout
            Get
                Return Me._baseClient.ReceiveTimeout
            End Get
            Set(ByVal value As Integer)
                Me._baseClient.ReceiveTimeout = value
            End Set
        End Property

        Public Property Charset As String Implements IRemoteLoginClient.Charset
            Get
                Return Me._baseClient.Charset
            End Get
            Set(ByVal value As String)
                Me._baseClient.Charset = value
            End Set
        End Property

        Public ReadOnly Property Connected As Boolean Implements IRemoteLoginClient.Connected
            Get
                Return Me._baseClient.Connected
            End Get
        End Property

        Public ReadOnly Property Stream As SegmentedStream Implements IRemoteLoginClient.Stream
            Get
                Return Me._baseClient.Stream
            End Get
        End Property

#End Region

#Region "Method"

        Public Function WaitFor(ByVal prompt As String) As String Implements IRemoteLoginClient.WaitFor
            Return Me._baseClient.WaitFor(prompt)
        End Function

        Public Sub Login(ByVal server As String, ByVal username As String, ByVal password As String, ByVal commandPrompt As String) Implements IRemoteLoginClient.Login
            Me._baseClient.Login(server, username, password, commandPrompt)
        End Sub

        ''' <summary>
        ''' Unlike the four-argument overload, this one passes the text to wait for before sending
        ''' the user name and before sending the password; the shorter overload leaves that choice
        ''' to Telnet.
        ''' </summary>
        Public Sub Login(ByVal server As String, ByVal username As String, ByVal usernameWaitString As String, ByVal password As String, ByVal passwordWaitString As String, ByVal commandPrompt As String) Implements IRemoteLoginClient.Login
            Me._baseClient.Login(server, username, usernameWaitString, password, passwordWaitString, commandPrompt)
        End Sub

        Public Sub Send(ByVal buffer As String) Implements IRemoteLoginClient.Send
            Me._baseClient.Send(buffer)
        End Sub

        Public Sub Close() Implements IRemoteLoginClient.Close
            Me._baseClient.Close()
        End Sub

#End Region

    End Class

End Namespace
