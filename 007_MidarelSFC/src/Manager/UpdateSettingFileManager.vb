' Maintains the model list setting file, whose path is resolved from the Model app setting key. It
' can check a candidate file, copy the current file to a dated backup in the same folder, and
' replace the current file with a new one. Nothing here enforces an order, so a caller that wants
' a backup must call MakeBackupModelListFile before UpdateModelListFile, because that copy
' overwrites the current file.
Imports System.IO

Namespace Manager
    ''' <summary>
    '''     設定ファイル最新化管理クラス
    ''' </summary>
    ''' <remarks></remarks>
    Public Class UpdateSettingFileManager

        ''' <summary>機種リストファイル</summary>
        Private ReadOnly KeyModelListFile As String = "Model"

        ''' <summary>
        '''     対象の機種リストのチェックを行う
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function CheckTargetModelListFile(ByVal targetPath As String) As Boolean
            ' Returns the result of FileUtility's XML check for the given file, with
            ' EquipmentCollection as the target type.
            Return Utility.FileUtility.CheckReadXml(Of Midarel.Entity.EquipmentCollection)(targetPath)
        End Function

        Public Sub MakeBackupModelListFile()
            MakeBackupFile(KeyModelListFile, "model_backup_{0:yyyyMMdd}.xml")
        End Sub

        ''' <summary>
        '''     バックアップファイルを作成する
        ''' </summary>
        ''' <remarks></remarks>
        Private Sub MakeBackupFile(ByVal sourceKey As String, ByVal backupFileNameFormat As String, Optional ByVal overwrite As Boolean = True)
            Const NumberingLength As Integer = 3

            Dim baseFilePath As String = Utility.FileUtility.GetAppSettingPath(sourceKey)
            ' The backup name is the format string filled with the current date as yyyyMMdd and
            ' placed in the setting file's folder. That path is then passed to GetNumberingPath
            ' with a width of 3 and the separator "_".
            Dim backupFilePath As String = Utility.FileUtility.GetNumberingPath(IO.Path.Combine(IO.Path.GetDirectoryName(baseFilePath), String.Format(backupFileNameFormat, Date.Now)), NumberingLength, "_")
            IO.File.Copy(baseFilePath, backupFilePath, overwrite)

        End Sub

        Public Sub UpdateModelListFile(ByVal updateFilePath As String)
            UpdateSettingFile(KeyModelListFile, updateFilePath)
        End Sub

        ''' <summary>
        '''     設定保持ファイルの入れ替え
        ''' </summary>
        ''' <param name="sourceKey"></param>
        ''' <param name="updateFilePath"></param>
        ''' <remarks></remarks>
        Private Sub UpdateSettingFile(ByVal sourceKey As String, ByVal updateFilePath As String)
            Dim baseFilePath As String = Utility.FileUtility.GetAppSettingPath(sourceKey)
            ' Overwrite is forced, so the current setting file is replaced without prompting, and
            ' the update file itself is left in place.
            IO.File.Copy(updateFilePath, baseFilePath, True)
        End Sub
    End Class

End Namespace
