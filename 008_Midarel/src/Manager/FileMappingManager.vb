' Loads a collection of organize entries from the file named by the Mapping application setting,
' then looks up the file mapping collection for one report identifier. Load reads plain XML when
' the path ends in .xml, in any letter case. For any other extension it first decrypts the whole
' file with RijndaelManager and then deserializes the XML. Load must run before GetFileMapping,
' because the lookup walks the loaded collection directly and throws a NullReferenceException
' while it is Nothing.
Option Strict On
Option Explicit On

Imports VALRIVIA.Framework.Util
Imports VALRIVIA.Framework.Serialization
Imports VALRIVIA.Framework.Security.Cryptography
Imports System.IO
Imports Midarel.Entity

Namespace Manager
    ''' <summary>
    ''' マッピング状態を管理する機能を表します。
    ''' </summary>
    ''' <remarks></remarks>
    Public Class FileMappingManager
        Private _path As String
        Private _collection As OrganizeCollection

        Public Sub New()
            _path = Path.Combine(AppUtils.GetAppPath, AppUtils.GetAppSetting("Mapping"))
        End Sub

        ''' <summary>
        ''' ファイルからコレクションをロードします。
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub Load()
            ' Once a load succeeds, later calls return at once, so each instance reads the file
            ' only once; if deserializing yields Nothing, the next call reads the file again.
            If (_collection IsNot Nothing) Then
                Return
            End If

            If _path.EndsWith(".xml", StringComparison.InvariantCultureIgnoreCase) Then
                ' マッピングファイル（xml）からコレクションをロードします。
                Dim serializer As New XmlFileSerializer(Of OrganizeCollection)
                _collection = serializer.Deserialize(_path)
            Else
                ' マッピングファイル（彤）からコレクションをロードします。
                Using stream As New FileStream(_path, FileMode.Open, FileAccess.Read, FileShare.Read)
                    Using decryptStream As New MemoryStream()
                        Dim readBytes(CInt(stream.Length - 1)) As Byte
                        stream.Read(readBytes, 0, readBytes.Length)

                        Dim util As New RijndaelManager
                        util.Decrypt(decryptStream, readBytes, "YOUR_DECRYPTION_KEY")

                        ' A new MemoryStream over ToArray starts at position 0, so the serializer
                        ' reads from the start wherever Decrypt left the position.
                        Using destinationStream As New MemoryStream(decryptStream.ToArray)
                            Dim serializer As New XmlFileSerializer(Of Entity.OrganizeCollection)

                            _collection = DirectCast(serializer.Deserialize(destinationStream), Entity.OrganizeCollection)
                        End Using
                    End Using
                End Using
            End If
        End Sub

        ''' <summary>
        ''' 指定された帳票識別子に該当するマッピングを取得します。
        ''' </summary>
        ''' <param name="identifier">帳票識別子を表す文字列</param>
        ''' <returns>帳票ファイルマッピングコレクション</returns>
        ''' <remarks></remarks>
        Public Function GetFileMapping(ByVal identifier As String) As Midarel.Entity.FileMappingCollection
            ' The first entry whose Identifier matches wins, and String.Equals compares ordinally
            ' and case-sensitively.
            For Each organize As OrganizeEntity In _collection.Items
                If String.Equals(organize.Identifier, identifier) Then
                    ' 指定された帳票識別子がマッピングに存在する場合、
                    ' そのマッピングコレクションを返します。
                    Return organize.Items
                End If
            Next

            ' With no match the result is Nothing, so callers must check it.
            Return Nothing
        End Function
    End Class
End Namespace
