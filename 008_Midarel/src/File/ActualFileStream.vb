' Reads the rows of a delimited actual-data text file into an entity collection, mapping columns
' to properties through the template whose source type is Actual. The constructors either open a
' file for read/write or copy a caller's stream into memory, then load templates through
' TemplateManager by system type or by template path. Read parses each line after the first and
' sets properties by reflection, converting text by each format's Type. The instance owns its base
' stream and closes it on Dispose.
Imports System.IO
Imports VALRIVIA.Framework.Util
Imports System.Text

Namespace File

	''' <summary>
	''' 实绩数据文件流类操作类。
	''' (ACT文件)
	''' </summary>
	''' <remarks></remarks>
	Public Class ActualFileStream
		Implements IDisposable

		Private _baseStream As Stream
		Private _template As Entity.TemplateEntity

#Region " コンストラクタ "

		''' <summary>
		''' コンストラクタ（システム型別）
		''' </summary>
		''' <param name="fileName"></param>
		''' <param name="systemType"></param>
		''' <remarks></remarks>
		Public Sub New(ByVal fileName As String, ByVal systemType As SystemTypes)
			' OpenOrCreate creates an empty file when the path is missing; Read then returns 0.
			_baseStream = New FileStream(fileName, FileMode.OpenOrCreate, FileAccess.ReadWrite)

			Dim managerOfTemplate As New Manager.TemplateManager
			Dim templateCollection As Entity.TemplateCollection = managerOfTemplate.Load(systemType)
			' GetTemplate returns Nothing when no Actual template was loaded, and Read needs one.
			_template = templateCollection.GetTemplate("Actual")
		End Sub

		''' <summary>
		''' コンストラクタ（テンプレートファイル指定）
		''' </summary>
		''' <param name="fileName"></param>
		''' <param name="templateFilePath"></param>
		''' <remarks></remarks>
		Public Sub New(ByVal fileName As String, ByVal templateFilePath As String)
			_baseStream = New FileStream(fileName, FileMode.OpenOrCreate, FileAccess.ReadWrite)

			Dim managerOfTemplate As New Manager.TemplateManager
			Dim templateCollection As Entity.TemplateCollection = managerOfTemplate.Load(templateFilePath)
			_template = templateCollection.GetTemplate("Actual")
		End Sub

		''' <summary>
		''' コンストラクタ（システム型別）
		''' </summary>
		''' <param name="stream"></param>
		''' <param name="systemType"></param>
		''' <remarks></remarks>
		Public Sub New(ByVal stream As Stream, ByVal systemType As SystemTypes)
			' Copies the whole source from its start into a private MemoryStream in 1024-byte
			' chunks, so the caller keeps ownership of its stream, which is left at its end. The
			' source must support Seek, Length and Position.
			_baseStream = New MemoryStream
			stream.Seek(0, SeekOrigin.Begin)
			Do While stream.Length > stream.Position
				Dim buffer(1024 - 1) As Byte
				Dim length As Integer = stream.Read(buffer, 0, buffer.Length)
				_baseStream.Write(buffer, 0, length)
			Loop
			_baseStream.Seek(0, SeekOrigin.Begin)

			Dim managerOfTemplate As New Manager.TemplateManager
			Dim templateCollection As Entity.TemplateCollection = managerOfTemplate.Load(systemType)
			_template = templateCollection.GetTemplate("Actual")
		End Sub

		''' <summary>
		''' コンストラクタ（テンプレートファイル指定）
		''' </summary>
		''' <param name="stream"></param>
		''' <param name="templateFilePath"></param>
		''' <remarks></remarks>
		Public Sub New(ByVal stream As Stream, ByVal templateFilePath As String)
			_baseStream = New MemoryStream
			stream.Seek(0, SeekOrigin.Begin)
			Do While stream.Length > stream.Position
				Dim buffer(1024 - 1) As Byte
				Dim length As Integer = stream.Read(buffer, 0, buffer.Length)
				_baseStream.Write(buffer, 0, length)
			Loop
			_baseStream.Seek(0, SeekOrigin.Begin)

			Dim managerOfTemplate As New Manager.TemplateManager
			Dim templateCollection As Entity.TemplateCollection = managerOfTemplate.Load(templateFilePath)
			_template = templateCollection.GetTemplate("Actual")
		End Sub
#End Region

#Region " 読込 "

		''' <summary>
		''' 読込
		''' </summary>
		''' <param name="collection"></param>
		''' <returns></returns>
		''' <remarks></remarks>
		Public Function Read(ByVal collection As Entity.ActualFileCollection) As Integer
			Dim result As Integer = 0

			Dim textEncoding As Encoding = _template.Encoding

			_template.Items.Sort()

			' Disposing the reader at the end closes _baseStream, so Read works once per instance.
			Using reader As New StreamReader(_baseStream, textEncoding)
				' ヘダーを読み飛ばす
				reader.ReadLine()
				Do While reader.EndOfStream = False
					Dim actualFile As New Entity.ActualFileEntity

					Dim line As String = reader.ReadLine
					' Lines with no separator character, such as blank lines, are skipped and not
					' counted. Each character of Separator splits on its own.
					If line.IndexOfAny(_template.Separator.ToCharArray) >= 0 Then
						Dim values() As String = line.Split(_template.Separator.ToCharArray)
						For index As Integer = 0 To values.Length - 1
							' Column positions map to Field-area formats keyed by the index as
							' text. With separator "," the line "7,abc" looks up columns "0" and
							' "1"; columns without a format are ignored.
							Dim format As Entity.FormatEntity = _template.Items.GetFormat(FormatAreas.Field, index.ToString)
							If format Is Nothing = False Then
								Dim propertyName As String = format.Value
								' When the format value has a comma after its first character,
								' only the first element from StringUtils.SplitData, split on
								' commas with double quotes as quote marks, is used as the
								' property name.
								If propertyName.IndexOf(",") > 0 Then
									propertyName = Common.Util.StringUtils.SplitData(propertyName, ",", """")(0)
								End If
								ReflectionUtils.SetPropertyValue(propertyName, actualFile, ConvertValue(values(index), format.Type))
							End If
						Next
						' Each accepted line adds one entity and adds one to the returned count.
						collection.Add(actualFile)
						result += 1
					End If
				Loop
			End Using

			Return result
		End Function

		Private Function ConvertValue(ByVal parameter As String, ByVal type As String) As Object
			Dim result As Object = Nothing
			' The type name is matched case-insensitively, and an unknown type yields Nothing.
			' Text that cannot convert makes CBool, CInt, CLng or DateTime.Parse throw. CInt
			' rounds half to even, so "2.5" becomes 2.
			Select Case type.ToLower
				Case "boolean"
					result = CBool(parameter)
				Case "integer"
					result = CInt(parameter)
				Case "long"
					result = CLng(parameter)
				Case "datetime"
					result = DateTime.Parse(parameter)
				Case "string"
					result = parameter
			End Select
			Return result
		End Function

		Private Function ConvertValue(ByVal parameter As String, ByVal type As String, ByVal format As String) As Object
			Dim result As Object = Nothing
			' Same conversions, but numbers and dates come back as text formatted with the given
			' format string; booleans stay Boolean.
			Select Case type.ToLower
				Case "boolean"
					result = CBool(parameter)
				Case "integer"
					result = (CInt(parameter)).ToString(format)
				Case "long"
					result = (CLng(parameter)).ToString(format)
				Case "datetime"
					result = (DateTime.Parse(parameter)).ToString(format)
				Case "string"
					result = parameter
			End Select
			Return result
		End Function


#End Region

#Region " プロパティ "

#End Region

#Region " Fields "

#End Region

#Region " event "

#End Region

#Region " メソッド "

#Region " IDisposable "

		Private disposedValue As Boolean = False

		Protected Overridable Sub Dispose(ByVal disposing As Boolean)
			' The flag makes repeated Dispose calls close the stream only once.
			If Not Me.disposedValue Then
				If disposing Then
					If _baseStream Is Nothing = False Then
						_baseStream.Close()
					End If
				End If
			End If
			Me.disposedValue = True
		End Sub

		Public Sub Dispose() Implements IDisposable.Dispose
			' Do not change this code.  Put the code in DisposableResource.Dispose(ByVal disposing as Boolean).
			Me.Dispose(True)
			GC.SuppressFinalize(Me)
		End Sub

#End Region

#End Region

	End Class

End Namespace
