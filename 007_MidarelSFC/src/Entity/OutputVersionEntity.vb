' Pairs an output file path with a system name and derives version details from them: the file's
' creation time, its last-write time as text, its file name, and the running tool's product name
' and version. The file-based values are read from disk on every access. An empty path or a
' missing file gives DateTime.MinValue, MinValue as text, or an empty string.
Namespace Entity

	''' <summary>
	''' 出力ファイルのバージョン情報
	''' </summary>
	Public Class OutputVersionEntity
		Private _filePath As String = String.Empty
		Private _systemName As String = String.Empty

		''' <summary>
		''' 作成日時
		''' </summary>
		Public ReadOnly Property Created As DateTime
			Get
				If (String.IsNullOrEmpty(FilePath) OrElse Not System.IO.File.Exists(FilePath)) Then
					Return DateTime.MinValue
				End If
				Return System.IO.File.GetCreationTime(FilePath)
			End Get
		End Property

		''' <summary>
		''' 更新日時
		''' </summary>
		Public ReadOnly Property Updated As String
			Get
				Dim updatedTime As DateTime = DateTime.MinValue
				If (Not String.IsNullOrEmpty(FilePath) AndAlso System.IO.File.Exists(FilePath)) Then
					updatedTime = System.IO.File.GetLastWriteTime(FilePath)
				End If
				' Uses a fixed pattern with the invariant culture, so the text is the same on any
				' machine whatever its regional settings.
				Return updatedTime.ToString("yyyy/MM/dd HH:mm:ss", Globalization.CultureInfo.InvariantCulture)
			End Get
		End Property

		''' <summary>
		''' ツールのバージョン
		''' </summary>
		Public ReadOnly Property ToolVersion As String
			Get
				Dim entry As Reflection.Assembly = Reflection.Assembly.GetEntryAssembly()
				' Product name from the application's assembly info, a space, then the entry
				' assembly's version.
				Return String.Format("{0} {1}", My.Application.Info.ProductName, entry.GetName().Version.ToString())
			End Get
		End Property

		''' <summary>
		''' ファイル名
		''' </summary>
		Public ReadOnly Property FileName As String
			Get
				If (String.IsNullOrEmpty(FilePath) OrElse Not System.IO.File.Exists(FilePath)) Then
					Return String.Empty
				End If
				Return System.IO.Path.GetFileName(FilePath)
			End Get
		End Property

		''' <summary>
		''' ファイルパス
		''' </summary>
		Public Property FilePath As String
			Get
				Return _filePath
			End Get
			Set(ByVal value As String)
				_filePath = value
			End Set
		End Property

		''' <summary>
		''' システム名
		''' </summary>
		Public Property SystemName As String
			Get
				Return _systemName
			End Get
			Set(ByVal value As String)
				_systemName = value
			End Set
		End Property

		Public Sub New()
		End Sub

		Public Sub New(ByVal filePath As String, ByVal systemName As String)
			_filePath = filePath
			_systemName = systemName
		End Sub

	End Class

End Namespace
