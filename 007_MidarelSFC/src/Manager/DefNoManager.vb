' Reads and writes DefNo records as delimited text, with both directions driven by the "DefNo"
' template from the inherited Templates. Reading turns each line into a DefNoEntity by mapping
' column i to the LineItem format keyed "i", whose Value names the property to set. Writing emits
' the template header once, then fills the Item template per record from the same LineItem
' formats. Both directions sort the template items before use.
Imports Midarel.Manager
Imports MidarelEntity = Midarel.Entity

Namespace Manager

    Public Class DefNoManager
        Inherits AbstractTemplateManager

#Region " 构造函数 "
        ''' <summary>
        ''' 构造函数
        ''' </summary>
        Sub New()
            MyBase.New()
        End Sub

#End Region

#Region " 读文件 "

        ''' <summary>
        ''' 读文件
        ''' </summary>
        Function Read(ByVal path As String) As Entity.DefNoCollection
            Dim ret As New Entity.DefNoCollection()


            ' A missing file yields an empty collection instead of an error.
            If Not IO.File.Exists(path) Then
                Return ret
            End If

            Using fs As New IO.FileStream(path, IO.FileMode.Open, IO.FileAccess.Read)

                ' The Using block disposes the FileStream once the stream overload has returned.
                Return Read(fs)
            End Using

        End Function

        ''' <summary>
        ''' 读文件
        ''' </summary>
        Function Read(ByVal stream As IO.Stream) As Entity.DefNoCollection
            Dim ret As New Entity.DefNoCollection()

            If (stream Is Nothing) Then
                Return ret
            End If

            Dim template As MidarelEntity.TemplateEntity = Me.Templates.GetTemplate("DefNo")
            template.Items.Sort()
            Dim reader As New IO.StreamReader(stream, template.Encoding)
            While Not reader.EndOfStream
                Dim line As String = reader.ReadLine()
                ' Blank lines and lines starting with the template's comment prefix produce no
                ' record.
                If String.IsNullOrEmpty(line) OrElse line.StartsWith(template.LineComment) Then Continue While
                ' Convert.ToChar needs the Separator string to be exactly one character long.
                Dim values() As String = line.Split(Convert.ToChar(template.Separator))
                If values.Length = 0 Then Continue While
                Dim record As New Entity.DefNoEntity()
                For i As Integer = 0 To values.Length - 1
                    Dim cur As MidarelEntity.FormatEntity = template.Items.GetFormat(FormatAreas.LineItem, i.ToString())
                    ' Columns without a LineItem format are ignored; the others are converted to
                    ' the format's Type before assignment.
                    If cur Is Nothing Then Continue For
                    VALRIVIA.Framework.Util.ReflectionUtils.SetPropertyValue(cur.Value, record, Me.ConvertValue(values(i), cur.Type))
                Next
                ret.Add(record)
            End While

            Return ret
        End Function

#End Region

#Region " 写文件 "

        Sub Write(ByVal path As String, ByVal collection As Entity.DefNoCollection)
            Dim template As MidarelEntity.TemplateEntity = Me.Templates.GetTemplate("DefNo")
            template.Items.Sort()
            Dim enc As Text.Encoding = template.Encoding
            ' UTF-8 is replaced by an encoding without a byte order mark, so the file begins
            ' directly with header text.
            If (TypeOf template.Encoding Is Text.UTF8Encoding) Then
                enc = New System.Text.UTF8Encoding(False)
            End If

            Using writer As New IO.StreamWriter(path, False, enc)
                writer.Write(template.GetTemplateValue(FormatAreas.Header))

                For Each record As Entity.DefNoEntity In collection
                    Dim format1 As String = template.GetTemplateValue(FormatAreas.Item)
                    ' Splitting on '}' only sizes the slots: "{0},{1}\r\n" gives three parts,
                    ' indices 0 to 2, and a part without a LineItem format keeps its raw text.
                    Dim format2 As String() = format1.Split("}"c)
                    For i As Integer = 0 To format2.Length - 1
                        Dim cur As MidarelEntity.FormatEntity = template.Items.GetFormat(FormatAreas.LineItem, i.ToString())
                        If (cur Is Nothing) Then Continue For
                        Dim keys As String() = cur.Value.Split(","c)
                        Dim curKey As String = keys(0)
                        Dim curFormat As String = String.Empty
                        ' Value may be "Property,Rule"; the named property is read, and Nothing
                        ' becomes empty text.
                        Dim objVal As Object = VALRIVIA.Framework.Util.ReflectionUtils.GetPropertyValue(curKey, record)
                        If objVal IsNot Nothing Then
                            curFormat = objVal.ToString()
                        Else
                            curFormat = String.Empty
                        End If
                        If (keys.Length > 1) Then
                            curFormat = Me.ManufactureValue(keys(1), curFormat, cur.SubValue, False)
                        End If
                        format2(i) = curFormat
                    Next
                    ' String.Format puts format2(i) into each {i} placeholder.
                    writer.Write(String.Format(format1, format2))
                Next
            End Using
        End Sub

#End Region

    End Class

End Namespace
