' Reads and writes a delimited log file as a log entity collection, using the template whose
' source type is Log. Construction matches ActualFileStream: either a file opened read/write or a
' caller's stream copied into memory, plus templates loaded through TemplateManager. Read maps
' each line's columns to properties through Field-area formats. Write fills the Body-area format
' string at column "-1" from the same Field formats and overwrites the stream. Read and Write each
' dispose their reader or writer, which closes the base stream, so an instance supports one Read
' or one Write.
Imports System.IO
Imports System.Text
Imports VALRIVIA.Framework.Util

Namespace File

	''' <summary>
	''' ログファイル操作クラス。
	''' (DAT)
	''' </summary>
	''' <remarks></remarks>
	Public Class LogStream
		Implements IDisposable

		Private _baseStream As Stream
		Private _template As Entity.TemplateEntity

#Region " Constructor "

		''' <summary>
		''' コンストラクタ（システム型別）
		''' </summary>
		''' <param name="fileName"></param>
		''' <param name="systemType"></param>
		''' <remarks></remarks>
		Public Sub New(ByVal fileName As String, ByVal systemType As SystemTypes)
			_baseStream = New FileStream(fileName, FileMode.OpenOrCreate, FileAccess.ReadWrite)

			Dim managerOfTemplate As New Manager.TemplateManager
			Dim templateCollection As Entity.TemplateCollection = managerOfTemplate.Load(systemType)
			' Nothing is stored when no Log template exists, and Read and Write both need one.
			_template = templateCollection.GetTemplate("Log")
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
			_template = templateCollection.GetTemplate("Log")
		End Sub

		''' <summary>
		''' コンストラクタ（システム型別）
		''' </summary>
		''' <param name="stream"></param>
		''' <param name="systemType"></param>
		''' <remarks></remarks>
		Public Sub New(ByVal stream As Stream, ByVal systemType As SystemTypes)
			' Copies the caller's seekable stream from its start into memory in 1024-byte chunks,
			' then rewinds the copy. The caller's stream is left at its end and stays open.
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
			_template = templateCollection.GetTemplate("Log")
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
			_template = templateCollection.GetTemplate("Log")
		End Sub

#End Region

#Region " Read "

		''' <summary>
		''' 読込
		''' </summary>
		''' <param name="collection"></param>
		''' <returns></returns>
		''' <remarks></remarks>
		Public Function Read(ByVal collection As Entity.LogCollection) As Integer
			Dim result As Integer = 0

			Dim textEncoding As Encoding = _template.Encoding

			_template.Items.Sort()

			' Disposing the reader closes _baseStream, so a later Write or Read on this instance
			' fails.
			Using reader As New StreamReader(_baseStream, textEncoding)
				Do While reader.EndOfStream = False

					' Unlike ActualFileStream, no header line is skipped and every line becomes an
					' entity, blank ones included. Only the first character of Separator splits
					' the line, and an empty Separator makes that index throw.
					Dim values() As String = reader.ReadLine.Split(New Char(0) {_template.Separator(0)})
					Dim log As New Entity.LogEntity
					For index As Integer = 0 To values.Length - 1
						' Column i uses the Field format keyed "i". Its value names the property
						' set by reflection, cut at the first comma through StringUtils.SplitData
						' when that comma is not the first character.
						Dim format As Entity.FormatEntity = _template.Items.GetFormat(FormatAreas.Field, index.ToString)
						If format Is Nothing = False Then
							Dim propertyName As String = format.Value
							If propertyName.IndexOf(",") > 0 Then
								propertyName = Common.Util.StringUtils.SplitData(propertyName, ",", """")(0)
							End If
							ReflectionUtils.SetPropertyValue(propertyName, log, ConvertValue(values(index), format.Type))
						End If
					Next
					collection.Add(log)
					result += 1
				Loop
			End Using

			Return result
		End Function

		''' <summary>
		''' 書込
		''' </summary>
		''' <param name="collection"></param>
		''' <remarks></remarks>
		Public Sub Write(ByVal collection As Entity.LogCollection)
			Dim textEncoding As Encoding = _template.Encoding

			_template.Items.Sort()

			Using writer As New StreamWriter(_baseStream, textEncoding)

				' Splitting the body format on '{' gives one more piece than there are opening
				' braces, which sizes the argument array. For example, "{0}|{1}" gives three
				' pieces, so indices 0 to 2 exist.
				Dim values() As String = _template.Items.GetFormatValue(FormatAreas.Body, "-1").Split(New Char(0) {"{"c})

				For Each item As Entity.LogEntity In collection

					' The same array is reused for every item. Slots with a Field format are
					' overwritten with that item's property text; the others keep their split
					' fragment, which String.Format uses only if the body refers to that index.
					For index As Integer = 0 To values.Length - 1
						Dim format As Entity.FormatEntity = _template.Items.GetFormat(FormatAreas.Field, index.ToString)
						If format Is Nothing = False Then
							Dim propertyName As String = format.Value
							If propertyName.IndexOf(",") > 0 Then
								propertyName = Common.Util.StringUtils.SplitData(propertyName, ",", """")(0)
							End If
							' A property that returns Nothing makes ToString throw
							' NullReferenceException.
							values(index) = ReflectionUtils.GetPropertyValue(propertyName, item).ToString
						End If
					Next

					Dim line As String = String.Format(_template.Items.GetFormatValue(FormatAreas.Body, "-1"), values)

					' VB string literals have no escapes, so this turns the two characters
					' backslash and t in the formatted line into carriage return plus line feed.
					writer.Write(line.Replace("\t", vbCrLf))
				Next
				writer.Flush()
				' Cuts the stream at the last byte written, so no leftover content from a longer
				' earlier file follows the new data.
				_baseStream.SetLength(_baseStream.Position)
			End Using
		End Sub

		Private Function ConvertValue(ByVal parameter As String, ByVal type As String) As Object
			Dim result As Object = Nothing
			' Same conversions as in ActualFileStream: case-insensitive type names, Nothing for
			' unknown types, and exceptions for text that cannot convert.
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

#End Region

#Region " Properties "

#End Region

#Region " Fields "

#End Region

#Region " Events "

#End Region

#Region " Methods "

#Region " IDisposable Support "

		Private disposedValue As Boolean = False

		Protected Overridable Sub Dispose(ByVal disposing As Boolean)
			' The flag ensures the stream is closed and disposed at most once, and only when
			' Dispose is called explicitly.
			If Not Me.disposedValue Then
				If disposing Then
					If _baseStream Is Nothing = False Then
						_baseStream.Close()
						_baseStream.Dispose()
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
