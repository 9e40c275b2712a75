' Contract for an FTP client built on the VALRIVIA Framework Ftp types. Callers set the server,
' credentials, timeout, transfer type and charset through the properties, then send raw commands
' through Invoke or use the file-level List, Get, Put and Delete methods. Connected is read-only,
' so only the implementation decides when the link counts as open. Get and Put come in matching
' shapes: one file by name, one file against an open Stream, and whole trees chosen by a root, a
' search pattern and subdirectory and synchronize flags, which return FtpFile arrays.
Imports VALRIVIA.Framework.Net

Namespace SFC.Connects

	Public Interface IFtpClient
		Property Server As String
		Property Timeout As Integer
		Property Username As String
		Property Password As String
		Property FileType As Ftp.FileType
		Property Charset As String
		ReadOnly Property Connected As Boolean

		Function Invoke(ByVal command As Ftp.FtpCommand) As Ftp.Invoke
		Function Invoke(ByVal command As Ftp.FtpCommand, ByVal modifier As String) As Ftp.Invoke
		Function Invoke(ByVal command As Ftp.FtpCommand, ByVal modifier As String, ByVal throwExeption As Boolean) As Ftp.Invoke
		Sub ApplyExtension()
		Sub Clear()
		Sub Clear(ByVal milliseconds As Integer)
		Sub Close()
		Sub SetDirectory(ByVal remoteDirectory As String)

		Function List(ByVal searchPattern As String, ByVal full As Boolean) As Ftp.Listing
		Function List(ByVal searchPattern As String, ByVal path As String, ByVal full As Boolean) As Ftp.Listing

		Function [Get](ByVal remoteFileName As String, ByVal localFileName As String) As Ftp.FtpFile
		Function [Get](ByVal remoteRoot As String, ByVal searchPattern As String, ByVal subDirectories As Boolean) As Ftp.FtpFile()
		Function [Get](ByVal remoteRoot As String, ByVal searchPattern As String, ByVal localRoot As String, ByVal subDirectories As Boolean, ByVal synchronize As Boolean) As Ftp.FtpFile()
		Function [Get](ByVal remoteFileName As String, ByVal localStream As IO.Stream) As Ftp.FtpFile
		Function Put(ByVal localFileName As String, ByVal remoteFileName As String) As Ftp.FtpFile
		Function Put(ByVal localFiles() As Ftp.FtpFile, ByVal remoteRoot As String, ByVal subDirectories As Boolean) As Ftp.FtpFile()
		Function Put(ByVal localRoot As String, ByVal searchPattern As String, ByVal remoteRoot As String, ByVal subDirectories As Boolean, ByVal synchronize As Boolean) As Ftp.FtpFile()
		Function Put(ByVal localStream As IO.Stream, ByVal remoteFileName As String) As Ftp.FtpFile
		''' <summary>
		''' Delete has a single-file form, which takes a remote root and file name and returns one
		''' FtpFile. It also has pattern forms, which take subDirectories and removeEmptyDirectories
		''' and return arrays. The three-argument pattern form takes no root argument.
		''' </summary>
		Function Delete(ByVal searchPattern As String, ByVal subDirectories As Boolean, ByVal removeEmptyDirectories As Boolean) As Ftp.FtpFile()
		Function Delete(ByVal remoteRoot As String, ByVal remoteFileName As String) As Ftp.FtpFile
		Function Delete(ByVal remoteRoot As String, ByVal searchPattern As String, ByVal subDirectories As Boolean, ByVal removeEmptyDirectories As Boolean) As Ftp.FtpFile()
	End Interface

End Namespace
