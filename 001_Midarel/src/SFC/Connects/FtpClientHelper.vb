' Ensures every level of a remote path exists by walking down from the root, asking the server to
' make each level and then stepping into it.
Imports VALRIVIA.Framework.Net.Ftp

Namespace SFC.Connects
    Public Module FtpClientHelper
        ''' <summary>
        ''' 在远程目录，按照层次顺序，依次检查，不存在的目录则创建
        ''' </summary>
        ''' <param name="ftp"></param>
        ''' <param name="remoteDirectory"></param>
        Public Sub MakeDirectoryRecursively(ftp As IFtpClient, remoteDirectory As String)
            ftp.SetDirectory("/") '切换到远程根目录

            Dim nodeRoot = ""

            ' Splitting on "/" with empty entries removed turns "a//b/c/" into a, b, c, so
            ' nodeRoot grows to /a, /a/b, /a/b/c; an empty path skips the loop and only visits the
            ' root.
            For Each nodeName In remoteDirectory.Split({"/"}, StringSplitOptions.RemoveEmptyEntries)
                nodeRoot &= "/" + nodeName

                ftp.Invoke(FtpCommand.MakeDirectory, nodeRoot, False) '创建不存在的目录

                ftp.SetDirectory(nodeRoot) '移动到这个目录
            Next

            ftp.SetDirectory("/") '切换到远程根目录
        End Sub
    End Module
End Namespace
