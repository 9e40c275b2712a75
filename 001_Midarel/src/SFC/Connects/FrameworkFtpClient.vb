' Gives the rest of the program a framework FTP connection under the IFtpClient contract. A caller
' fills in Server, Username, Password, FileType, Charset and Timeout on the adapter, and each
' value lands directly in the wrapped client, so the later Invoke, SetDirectory, List, Get, Put
' and Delete calls run with those settings. Each call's arguments reach the matching overload of
' the wrapped client in the same order, and its result comes straight back as the return value.
' Every property, Connected included, reads back the wrapped client's own value, so the adapter
' and the wrapped client cannot disagree.
Imports VALRIVIA.Framework.Net
Imports VALRIVIA.Framework.Net.Ftp

Namespace SFC.Connects
    ''' <summary>
    ''' Adapter that exposes the VALRIVIA.Framework FtpClient through IFtpClient, so FtpClientFactory can
    ''' hand out either this class or DartSftpClient behind the same interface. Every member
    ''' forwards to the one wrapped client and adds no state, checks or error handling. Null, empty
    ''' or failing arguments behave exactly as the wrapped client makes them behave.
    ''' </summary>
    Public Class FrameworkFtpClient : Implements IFtpClient

        ''' <summary>
        ''' The single FtpClient that holds all settings and connection state; ReadOnly keeps it the
        ''' same object for the adapter's whole life, so every member below works on one session.
        ''' </summary>
        Private ReadOnly _baseClient As FtpClient

        Public Sub New()
            ' Each adapter builds its own FtpClient, so two adapters handed out by the factory
            ' share no server, credentials or connection.
            _baseClient = New FtpClient()
        End Sub

        ''' <summary>
        ''' Nothing is stored in the adapter: the setter writes into the wrapped client and the
        ''' getter reads back from it, the same pattern every property below follows.
        ''' </summary>
        Public Property Server As String Implements IFtpClient.Server
            Get
                Return _baseClient.Server
            End Get
            Set(value As String)
                _baseClient.Server = value
            End Set
        End Property

        Public Property Timeout As Integer Implements IFtpClient.Timeout
            Get
                Return _baseClient.Timeout
            End Get
            Set(value As Integer)
                _baseClient.Timeout = value
            End Set
        End Property

        Public Property Username As String Implements IFtpClient.Username
            Get
                Return _baseClient.Username
            End Get
            Set(value As String)
                _baseClient.Username = value
            End Set
        End Property

        Public Property Password As String Implements IFtpClient.Password
            Get
                Return _baseClient.Password
            End Get
            Set(value As String)
                _baseClient.Password = value
            End Set
        End Property

        Public Property FileType As FileType Implements IFtpClient.FileType
            Get
                Return _baseClient.FileType
            End Get
            Set(value As FileType)
                _baseClient.FileType = value
            End Set
        End Property

        Public Property Charset As String Implements IFtpClient.Charset
            Get
                Return _baseClient.Charset
            End Get
            Set(value As String)
                _baseClient.Charset = value
            End Set
        End Property

        ''' <summary>
        ''' Read-only because connection state belongs to the wrapped client; it changes only
        ''' through calls that reach that client.
        ''' </summary>
        Public ReadOnly Property Connected As Boolean Implements IFtpClient.Connected
            Get
                Return _baseClient.Connected
            End Get
        End Property

        ''' <summary>
        ''' The three Invoke overloads map one to one onto the wrapped client's overloads; the third
        ''' passes the throwExeption flag unchanged, and FtpClientHelper sets it to False when
        ''' making directories.
        ''' </summary>
        Public Function Invoke(command As FtpCommand) As Invoke Implements IFtpClient.Invoke
            Return _baseClient.Invoke(command)
        End Function

        Public Function Invoke(command As FtpCommand, modifier As String) As Invoke Implements IFtpClient.Invoke
            Return _baseClient.Invoke(command, modifier)
        End Function

        Public Function Invoke(command As FtpCommand, modifier As String, throwExeption As Boolean) As Invoke Implements IFtpClient.Invoke
            Return _baseClient.Invoke(command, modifier, throwExeption)
        End Function

        Public Sub ApplyExtension() Implements IFtpClient.ApplyExtension
            _baseClient.ApplyExtension()
        End Sub

        Public Sub Clear() Implements IFtpClient.Clear
            _baseClient.Clear()
        End Sub

        ''' <summary>
        ''' milliseconds is passed as given with no range check, so zero or negative values are left
        ''' to the wrapped client.
        ''' </summary>
        Public Sub Clear(milliseconds As Integer) Implements IFtpClient.Clear
            _baseClient.Clear(milliseconds)
        End Sub

        Public Sub Close() Implements IFtpClient.Close
            _baseClient.Close()
        End Sub

        ''' <summary>
        ''' Moves the wrapped client's remote working directory; FtpClientHelper relies on this to
        ''' step into a path one level at a time.
        ''' </summary>
        Public Sub SetDirectory(remoteDirectory As String) Implements IFtpClient.SetDirectory
            _baseClient.SetDirectory(remoteDirectory)
        End Sub

        Public Function List(searchPattern As String, full As Boolean) As Listing Implements IFtpClient.List
            Return _baseClient.List(searchPattern, full)
        End Function

        Public Function List(searchPattern As String, path As String, full As Boolean) As Listing Implements IFtpClient.List
            Return _baseClient.List(searchPattern, path, full)
        End Function

        ''' <summary>
        ''' Single-file download to a local path; the stream overload further on writes into a
        ''' stream the caller supplies, which the adapter neither opens nor closes.
        ''' </summary>
        Public Function [Get](remoteFileName As String, localFileName As String) As FtpFile Implements IFtpClient.Get
            Return _baseClient.Get(remoteFileName, localFileName)
        End Function

        ''' <summary>
        ''' The multi-file overloads return the FtpFile array exactly as the wrapped client builds
        ''' it; the five-argument form adds a local root and a synchronize flag, both passed
        ''' through.
        ''' </summary>
        Public Function [Get](remoteRoot As String, searchPattern As String, subDirectories As Boolean) As FtpFile() Implements IFtpClient.Get
            Return _baseClient.Get(remoteRoot, searchPattern, subDirectories)
        End Function

        Public Function [Get](remoteRoot As String, searchPattern As String, localRoot As String, subDirectories As Boolean, synchronize As Boolean) As FtpFile() Implements IFtpClient.Get
            Return _baseClient.Get(remoteRoot, searchPattern, localRoot, subDirectories, synchronize)
        End Function

        Public Function [Get](remoteFileName As String, localStream As IO.Stream) As FtpFile Implements IFtpClient.Get
            Return _baseClient.Get(remoteFileName, localStream)
        End Function

        ''' <summary>
        ''' Upload overloads mirror the Get ones: an FtpFile array, a single path pair, a local root
        ''' with a pattern, and a stream that stays the caller's to close.
        ''' </summary>
        Public Function Put(localFiles() As FtpFile, remoteRoot As String, subDirectories As Boolean) As FtpFile() Implements IFtpClient.Put
            Return _baseClient.Put(localFiles, remoteRoot, subDirectories)
        End Function

        Public Function Put(localFileName As String, remoteFileName As String) As FtpFile Implements IFtpClient.Put
            Return _baseClient.Put(localFileName, remoteFileName)
        End Function

        Public Function Put(localRoot As String, searchPattern As String, remoteRoot As String, subDirectories As Boolean, synchronize As Boolean) As FtpFile() Implements IFtpClient.Put
            Return _baseClient.Put(localRoot, searchPattern, remoteRoot, subDirectories, synchronize)
        End Function

        Public Function Put(localStream As IO.Stream, remoteFileName As String) As FtpFile Implements IFtpClient.Put
            Return _baseClient.Put(localStream, remoteFileName)
        End Function

        ''' <summary>
        ''' Unlike the four-argument overload below, this pattern-only Delete takes no remote root,
        ''' so the wrapped client decides where it searches.
        ''' </summary>
        Public Function Delete(searchPattern As String, subDirectories As Boolean, removeEmptyDirectories As Boolean) As FtpFile() Implements IFtpClient.Delete
            Return _baseClient.Delete(searchPattern, subDirectories, removeEmptyDirectories)
        End Function

        Public Function Delete(remoteRoot As String, remoteFileName As String) As FtpFile Implements IFtpClient.Delete
            Return _baseClient.Delete(remoteRoot, remoteFileName)
        End Function

        Public Function Delete(remoteRoot As String, searchPattern As String, subDirectories As Boolean, removeEmptyDirectories As Boolean) As FtpFile() Implements IFtpClient.Delete
            Return _baseClient.Delete(remoteRoot, searchPattern, subDirectories, removeEmptyDirectories)
        End Function
    End Class
End Namespace
