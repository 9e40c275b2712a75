' Keeps the list of files handled, one entry per path, and lets callers record a file or the
' folders it was output to. Lookups copy the entries into a second collection, sort that copy by
' file path, and binary-search it with a sample entity that carries only the path. Sorting the
' copy means this collection's own order is not rearranged by a lookup. AddFileHistory reuses
' GetFileHistory to decide whether to refresh an existing entry or create a new one.
Imports VALRIVIA.Framework.Collections

Namespace Entity
    ''' <summary>
    ''' ファイル履歴エンティティ コレクション
    ''' </summary>
    Public Class HistoryCollection
        Inherits VALRIVIA.Framework.Collections.GenericCollection(Of HistoryEntity)

        ''' <summary>
        ''' ファイル履歴にエンティティを追加する
        ''' </summary>
        ''' <param name="filePath">ファイルパス</param>
        ''' <param name="setting">アプリケーション設定クラス</param>
        Public Sub AddFileHistory(ByVal filePath As String, ByVal setting As Midarel.Entity.Settings)
            ' Matching is by exact path through HistoryEntity.CompareTo's String.Compare, so paths
            ' that differ only in case become separate entries.
            Dim entity As HistoryEntity = GetFileHistory(filePath)

            If entity IsNot Nothing Then
                ' An existing entry keeps its Created time and its system and server type. It is
                ' removed and added again with the current model number and a new update time.
                Me.Remove(entity)
                entity.SystemModelNo = setting.SystemModelNo
            Else
                entity = New HistoryEntity With {.SystemType = setting.SystemType, .ServerType = setting.ServerType, .SystemModelNo = setting.SystemModelNo, .FilePath = filePath, .Created = IO.File.GetCreationTime(filePath)}
            End If
            ' Read from the file itself, so filePath must name an existing file for this time to
            ' be meaningful.
            entity.Updated = IO.File.GetLastWriteTime(filePath)

            Me.Add(entity)
        End Sub


        ''' <summary>
        ''' ファイルの生成先フォルダーを追加する
        ''' </summary>
        ''' <param name="filePath">ファイルパス</param>
        ''' <param name="folderPath">生成したフォルダーパス</param>
        Public Sub AddFolderHistory(ByVal filePath As String, ByVal folderPath As String)
            ' A Nothing or empty path records nothing.
            If String.IsNullOrEmpty(filePath) Then
                Exit Sub
            End If
            'フォルダーパス追加
            Dim sample As New HistoryEntity With {.FilePath = filePath}
            Dim data As New HistoryCollection
            data.AddRange(Me)
            data.Sort()

            Dim target As Integer = data.BinarySearch(sample)
            ' A path with no entry is ignored, so a folder is recorded only for a file already in
            ' the history.
            If target > -1 Then

                Dim entity As HistoryEntity = data(target)
                ' The newest folder goes first: with OutputPath [B, A], adding C gives [C, B, A]
                ' and adding A gives [A, B]. Folder matching is exact and case-sensitive.
                If Not entity.OutputPath.Contains(folderPath) Then
                    entity.OutputPath.Insert(0, folderPath)
                Else
                    '同一パスがすでに存在する場合は、先頭に移動する
                    entity.OutputPath.Remove(folderPath)
                    entity.OutputPath.Insert(0, folderPath)
                End If
            End If
        End Sub

        ''' <summary>
        ''' ファイル履歴エンティティを取得する
        ''' </summary>
        ''' <param name="filePath">ファイルパス</param>
        ''' <returns>エンティティ</returns>
        ''' <remarks></remarks>
        Public Function GetFileHistory(ByVal filePath As String) As HistoryEntity
            Dim sample As New HistoryEntity With {.FilePath = filePath}
            Dim data As New HistoryCollection
            data.AddRange(Me)
            data.Sort()

            Dim target As Integer = data.BinarySearch(sample)
            ' A negative BinarySearch result means no entry has this path.
            If target < 0 Then
                Return Nothing
            Else
                Return data(target)
            End If


        End Function


    End Class
End Namespace
