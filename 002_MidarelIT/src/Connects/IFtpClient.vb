' Declares the contract for an FTP client. Connection settings are properties, raw commands go
' through Invoke, and SetDirectory moves a current remote directory. The remaining methods list,
' download, upload and delete single files, streams or pattern-matched trees. Bulk overloads
' return an FtpFile array and single-file overloads return one FtpFile. The interface holds no
' state itself; each implementation keeps the connection and directory state behind these members.
Imports System
Imports System.Net.Sockets
Imports System.IO

Imports VALRIVIA.Framework.Net
Imports VALRIVIA.Framework.Net.Ftp

Namespace Connects
''' <summary>
''' Connected is read-only, so callers can test the link but cannot set it; only the implementation
''' changes it, for example through Close.
''' </summary>
Public Interface IFtpClient

    Property Server As String
    Property Timeout As Integer
    Property Username As String
    Property Password As String
    Property FileType As FileType
    Property Charset As String
    ReadOnly Property Connected As Boolean

    ''' <summary>
    ''' The three Invoke overloads add, one at a time, a modifier string and a throwExeption flag;
    ''' each returns an Invoke result object rather than raw text.
    ''' </summary>
    Function Invoke(ByVal command As FtpCommand) As Invoke
    Function Invoke(ByVal command As FtpCommand, ByVal modifier As String) As Invoke
    ''' <summary>
    ''' The parameter keeps the spelling throwExeption, so callers using named arguments must spell
    ''' it the same way.
    ''' </summary>
    Function Invoke(ByVal command As FtpCommand, ByVal modifier As String, ByVal throwExeption As Boolean) As Invoke
    Sub ApplyExtension()

    '清空通道缓冲区的数据 PASV
    '请使用此方法，不要使用Flush()方法
    Sub Clear()
    '清空通道缓冲区的数据 PASV
    Sub Clear(ByVal milliseconds As Integer)

    Sub Close()

    '必须按回退目录的阶数填写 / 带~代表回退相应数值的阶数 / 否则为进入指定的子目录
    '/ ..返回一级 / ~2返回二级 / path进入path子目录
    Sub SetDirectory(ByVal remoteDirectory As String)

    '按searchPattern条件list远程目录的文件返回
    Function List(ByVal searchPattern As String, ByVal full As Boolean) As Listing
    ''' <summary>
    ''' Adds a path argument between searchPattern and full, so callers switch overloads by
    ''' inserting path while the other arguments keep their meaning.
    ''' </summary>
    Function List(ByVal searchPattern As String, ByVal path As String, ByVal full As Boolean) As Listing

    '将远程文件remoteFileName写入本地文件localFileName
    Function [Get](ByVal remoteFileName As String, ByVal localFileName As String) As FtpFile
    '按searchPattern条件读写本地文件到远程目录，是否向下子目录查找
    Function [Get](ByVal remoteRoot As String, ByVal searchPattern As String, ByVal subDirectories As Boolean) As FtpFile()
    '按searchPattern条件读写本地文件到远程目录,localRoot为相对路径，synchronize标识是否删除目录下的文件，是否向下子目录查找
    Function [Get](ByVal remoteRoot As String, ByVal searchPattern As String, ByVal localRoot As String, ByVal subDirectories As Boolean, ByVal synchronize As Boolean) As FtpFile()

    '将远程文件remoteFileName写入本地数据流localStream
    Function [Get](ByVal remoteFileName As String, ByVal localStream As Stream) As FtpFile

    '将localFileName本地文件写入远程文件remoteFileName
    Function Put(ByVal localFileName As String, ByVal remoteFileName As String) As FtpFile
    '将本地文件集localFiles写入远程目录remoteRoot，是否向下子目录查找
    Function Put(ByVal localFiles() As FtpFile, ByVal remoteRoot As String, ByVal subDirectories As Boolean) As FtpFile()
    '将本地目录localRoot及文件searchPattern上传到远程目录remoteRoot,searchPattern是*a.doc类似或相对路径，是否向下子目录查找,synchronize是否删除目录下的文件
    Function Put(ByVal localRoot As String, ByVal searchPattern As String, ByVal remoteRoot As String, ByVal subDirectories As Boolean, ByVal synchronize As Boolean) As FtpFile()
    '将本地数据流localStream写入远程文件remoteFileName
    Function Put(ByVal localStream As Stream, ByVal remoteFileName As String) As FtpFile

    '按searchPattern条件删除远程目录的文件，是否向下子目录查找 是否删除子目录
    Function Delete(ByVal searchPattern As String, ByVal subDirectories As Boolean, ByVal removeEmptyDirectories As Boolean) As FtpFile()
    '删除远程目录remoteRoot的remoteFileName文件
    Function Delete(ByVal remoteRoot As String, ByVal remoteFileName As String) As FtpFile
    '按searchPattern条件删除远程目录remoteRoot的文件，是否向下子目录查找 是否删除子目录
    Function [Delete](ByVal remoteRoot As String, ByVal searchPattern As String, ByVal subDirectories As Boolean, ByVal removeEmptyDirectories As Boolean) As FtpFile()

End Interface
End Namespace
