' Loads a list of patch version strings from a text file and answers whether a given version is
' listed; Load must run before Contains.
Imports System.IO
Imports VALRIVIA.Framework.Util

Namespace Manager
  Public Class PatchManager

#Region "コンストラクタ"
    Public Sub New()
      ' コンストラクタ
      Const PatchKey As String = "Patch"
      ' The file path is the "Patch" app setting, combined with the application folder.
      _path = Path.Combine(AppUtils.GetAppPath(), AppUtils.GetAppSetting(PatchKey))
    End Sub
#End Region

#Region "フィールド"
    Dim _path As String
    Dim _version As List(Of String)
#End Region

#Region "メソッド"
    Public Sub Load()
      ' Each call replaces the whole list.
      _version = New List(Of String)
      Using fs As New FileStream(_path, FileMode.Open, FileAccess.Read)
        Using sr As StreamReader = New StreamReader(fs)
          Do Until sr.EndOfStream
            Dim line As String = sr.ReadLine.Trim()
            ' Blank lines and lines starting with ";" are skipped.
            If Not String.IsNullOrEmpty(line) AndAlso Not line.StartsWith(";") Then
              _version.Add(line)
            End If
          Loop
        End Using
      End Using
    End Sub

    Public Function Contains(ByVal version As String) As Boolean
      ' Throws until Load has run; matching then ignores case.
      If _version Is Nothing Then
        Throw New InvalidOperationException
      End If

      For Each v As String In _version
        If v.Equals(version, StringComparison.InvariantCultureIgnoreCase) Then
          Return True
        End If
      Next
      Return False
    End Function
#End Region

  End Class
End Namespace
