' Reads and writes a text version record for a ServerEntity, using the "Version" template for the
' encoding and field layout. The constructors either open a file for reading and writing, creating
' it if needed, or copy a supplied stream into memory. They then load the template by system type
' or from a template file path. Read decodes the whole stream as text and hands it to the server.
' Write renders the server's properties field by field through the template's format strings, then
' cuts the stream off at the end of what it wrote. Both wrap the stream in a reader or writer
' whose disposal closes it, so each instance serves one Read or one Write.
Imports Midarel.Entity
Imports Midarel.Manager
Imports VALRIVIA.Framework.Util

Namespace File

    ''' <summary>
    ''' 版本存储格式
    ''' </summary>
    ''' <remarks>适用于版本信息、时间差、误差表设置、最近会话ID、会话ID个数的写入</remarks>
    Public Class VersionStream
        Implements IDisposable

        Dim _baseStream As IO.Stream
        Dim _template As TemplateEntity

        Sub New(ByVal fileName As String, ByVal systemType As SystemTypes)
            ' OpenOrCreate with ReadWrite lets Write target a file that does not exist yet, while
            ' an existing file stays readable.
            _baseStream = New IO.FileStream(fileName, IO.FileMode.OpenOrCreate, IO.FileAccess.ReadWrite)
            Dim manager As New TemplateManager
            Dim collection As TemplateCollection = manager.Load(systemType)
            _template = collection.GetTemplate("Version")
        End Sub

        Sub New(ByVal fileName As String, ByVal templateFilePath As String)
            _baseStream = New IO.FileStream(fileName, IO.FileMode.OpenOrCreate, IO.FileAccess.ReadWrite)
            Dim manager As New TemplateManager
            Dim collection As TemplateCollection = manager.Load(templateFilePath)
            _template = collection.GetTemplate("Version")
        End Sub

        Sub New(ByVal stream As IO.Stream, ByVal systemType As SystemTypes)
            ' The source is copied from its start in 1024-byte chunks, whatever its current
            ' position, and is left open at its end. Later writes change only this in-memory copy.
            _baseStream = New IO.MemoryStream
            stream.Seek(0, IO.SeekOrigin.Begin)
            Do While stream.Length > stream.Position
                Dim buffer(1023) As Byte
                Dim count As Integer = stream.Read(buffer, 0, buffer.Length)
                _baseStream.Write(buffer, 0, count)
            Loop
            ' Rewinds the copy so Read and Write start at offset 0.
            _baseStream.Seek(0, IO.SeekOrigin.Begin)
            Dim manager As New TemplateManager
            Dim collection As TemplateCollection = manager.Load(systemType)
            _template = collection.GetTemplate("Version")
        End Sub

        Sub New(ByVal stream As IO.Stream, ByVal templateFilePath As String)
            _baseStream = New IO.MemoryStream
            stream.Seek(0, IO.SeekOrigin.Begin)
            Do While stream.Length > stream.Position
                Dim buffer(1023) As Byte
                Dim count As Integer = stream.Read(buffer, 0, buffer.Length)
                _baseStream.Write(buffer, 0, count)
            Loop
            _baseStream.Seek(0, IO.SeekOrigin.Begin)
            Dim manager As New TemplateManager
            Dim collection As TemplateCollection = manager.Load(templateFilePath)
            _template = collection.GetTemplate("Version")
        End Sub

        ''' <summary>
        ''' 读取内容
        ''' </summary>
        ''' <param name="server"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function Read(ByVal server As ServerEntity) As Integer
            Dim length As Integer = 0
            Dim currentEncoding As System.Text.Encoding = _template.Encoding
            _template.Items.Sort()
            ' Disposing the StreamReader also closes _baseStream, so any later Read or Write on
            ' this instance fails.
            Using reader As New IO.StreamReader(_baseStream, currentEncoding)
                Dim text As String = reader.ReadToEnd()
                ' Returns the character count of the decoded text, which differs from the byte
                ' count under multi-byte encodings.
                length = text.Length
                server.SetRomInformation(text)
            End Using
            Return length
        End Function

        ''' <summary>
        ''' 写入内容
        ''' </summary>
        ''' <param name="server"></param>
        ''' <remarks></remarks>
        Public Sub Write(ByVal server As ServerEntity)
            Dim currentEncoding As System.Text.Encoding = _template.Encoding
            _template.Items.Sort()
            Using writer As New IO.StreamWriter(_baseStream, currentEncoding)
                Dim initialize As New List(Of String)
                ' Splitting the body format on "{" sets how many field indexes are tried. For
                ' example, "a{0}b{1}c{2}" splits into four pieces, so indexes 0 to 3 are tried,
                ' and any index without a field format is skipped.
                Dim values() As String = _template.Items.GetFormatValue(FormatAreas.Body, "-1").Split(New Char() {"{"c})
                For index As Integer = 0 To values.Length - 1
                    Dim format As FormatEntity = _template.Items.GetFormat(FormatAreas.Field, index.ToString())
                    If format IsNot Nothing Then
                        Dim property_ As String = format.Value
                        ' When the field value holds a comma, only the first piece returned by
                        ' SplitData names the property.
                        If property_.IndexOf(",") > 0 Then
                            property_ = Midarel.Common.Util.StringUtils.SplitData(property_, ",", """")(0)
                        End If
                        Dim value As String = ReflectionUtils.GetPropertyValue(property_, server).ToString()
                        ' Stripping "Version" and "Release" pairs fields by a shared name. If
                        ' RomVersion is empty, "Rom" is recorded and a RomRelease field met later
                        ' is skipped too. A Release field placed before its Version field is still
                        ' written.
                        Dim name As String = property_.Replace("Version", "").Replace("Release", "")
                        If property_.Contains("Version") AndAlso Not StringUtils.HasText(value) Then
                            initialize.Add(name)
                        End If
                        If Not initialize.Contains(name) Then
                            values(index) = value
                            '格式化输出
                            If format.SubValue.Count > 0 Then
                                ' SubValue(0) is a format string applied after converting to the
                                ' field's type. For example, type integer with "000" turns "7"
                                ' into "007". SubValue(1), if present, is prefixed with a space.
                                values(index) = ConvertValue(values(index), format.Type, format.SubValue(0)).ToString()
                                If format.SubValue.Count > 1 Then
                                    Dim spliter As String = format.SubValue(1)
                                    values(index) = spliter & " " & values(index)
                                End If
                            End If
                            ' The Field format for key "-1" wraps each value through {0}. Any
                            ' literal backslash-t pair in the result becomes a CRLF line break.
                            Dim terminator As String = String.Format(_template.Items.GetFormatValue(FormatAreas.Field, "-1"),
                                                                     values(index))
                            writer.Write(terminator.Replace("\t", vbCrLf))
                        End If
                    End If
                Next
                ' Flushing first pushes every encoded byte into _baseStream, so Position marks the
                ' true end of the new text.
                writer.Flush()
                ' Truncating here means a shorter rewrite leaves no tail of old content: a
                ' 200-byte file rewritten with 150 bytes ends at 150.
                _baseStream.SetLength(_baseStream.Position)
            End Using
        End Sub

        Private Function ConvertValue(ByVal parameter As String, ByVal type As String) As Object
            Dim result As Object = Nothing
            Select Case type.ToLower
                Case "boolean" : result = CBool(parameter)
                Case "integer" : result = CInt(parameter)
                Case "long" : result = CLng(parameter)
                Case "datetime" : result = DateTime.Parse(parameter)
                Case "string" : result = parameter
            End Select
            Return result
        End Function

        ''' <summary>
        ''' Integer, long and datetime values are formatted with the format string. Boolean ignores
        ''' the format, string passes through unchanged, and any other type name yields Nothing.
        ''' </summary>
        Private Function ConvertValue(ByVal parameter As String, ByVal type As String, ByVal format As String) As Object
            Dim result As Object = Nothing
            Select Case type.ToLower
                Case "boolean" : result = CBool(parameter)
                Case "integer" : result = CInt(parameter).ToString(format)
                Case "long" : result = CLng(parameter).ToString(format)
                Case "datetime" : result = DateTime.Parse(parameter).ToString(format)
                Case "string" : result = parameter
            End Select
            Return result
        End Function

        ''' <summary>
        ''' Set after the first Dispose so the stream is closed at most once.
        ''' </summary>
        Private disposedValue As Boolean = False        ' 检测冗余的调用

        ' IDisposable
        Protected Overridable Sub Dispose(ByVal disposing As Boolean)
            ' The stream is closed only on explicit disposal, when disposing is True; a call with
            ' False releases nothing.
            If Not Me.disposedValue Then
                If disposing Then
                    If _baseStream IsNot Nothing Then
                        _baseStream.Close()
                    End If
                End If
            End If
            Me.disposedValue = True
        End Sub

#Region " IDisposable Support "
        ' Visual Basic 添加此代码是为了正确实现可处置模式。
        Public Sub Dispose() Implements IDisposable.Dispose
            ' 不要更改此代码。请将清理代码放入上面的 Dispose(ByVal disposing As Boolean) 中。
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub
#End Region

    End Class

End Namespace
