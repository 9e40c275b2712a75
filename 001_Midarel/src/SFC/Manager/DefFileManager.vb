' Writes a DataTable to a text file laid out by a template that is picked by source type from a
' collection loaded per system type. Load must run before Output, because Output reads the
' collection that Load fills. The public Output works out the target file name and folder, and the
' private Output writes one header block and then one block per row. Each cell value passes
' through ManufactureParameter for per-item operations and then through GlobalizeParameter for
' culture-invariant number and date text.
Imports System.Text
Imports Midarel.Entity
Imports Midarel.Manager

Namespace SFC.Manager
Public Class DefFileManager

#Region "成员变量"

    ''' <summary>
    ''' 当前模板列表
    ''' </summary>
    ''' <remarks></remarks>
    Private _filetemplateCollection As TemplateCollection

#End Region

#Region "属性"

    ''' <summary>
    ''' 工作路径
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property WorkDirectory() As String

#End Region

#Region "公共接口"

    ''' <summary>
    ''' 读取报表模板设置
    ''' </summary>
    ''' <param name="systemType">读取配置的系统类型</param>
    ''' <remarks></remarks>
    Public Sub Load(ByVal systemType As SystemTypes)
        ' The collection replaces any previously loaded set, so a later Load switches every
        ' following Output to the new system type's templates.
        Dim templateManager As New TemplateManager

        _filetemplateCollection = templateManager.Load(systemType)
    End Sub

    ''' <summary>
    ''' 输出制定类型的文件
    ''' </summary>
    ''' <param name="path">文件路径</param>
    ''' <param name="reportType">报表类型</param>
    ''' <param name="sourceType">源文件类型</param>
    ''' <param name="table">数据</param>
    ''' <remarks></remarks>
    Public Sub Output(ByVal path As String, ByVal reportType As ReportType, ByVal sourceType As String, ByVal table As DataTable)
        Dim filetemplate As TemplateEntity = _filetemplateCollection.GetTemplate(sourceType)
        ' The file keeps only the base name of the given path, gets the template's extension and
        ' sits under WorkDirectory. For example, "C:\in\data.txt" with ".csv" and "D:\out" gives
        ' "D:\out\data.csv".
        Dim fileName As String = String.Format("{0}\{1}{2}", _workDirectory, IO.Path.GetFileNameWithoutExtension(path), filetemplate.Extension)

        ' The report type is used as an index into the template's folder list, and an empty entry
        ' means no subfolder. With "daily" at that index, the example becomes
        ' "D:\out\daily\data.csv".
        If filetemplate.Directory.Count > reportType AndAlso Not String.IsNullOrEmpty(filetemplate.Directory(reportType)) Then
            fileName = String.Format("{0}\{1}\{2}", _workDirectory, filetemplate.Directory(reportType), IO.Path.GetFileName(fileName))
        End If

        ' The folder is created here so that the StreamWriter in the private Output can open the
        ' file.
        If Not IO.Directory.Exists(IO.Path.GetDirectoryName(fileName)) Then
            IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(fileName))
        End If

        Me.Output(fileName, reportType, filetemplate, table)
    End Sub

#End Region

#Region "私有过程"

    ''' <summary>
    ''' 按模板输出
    ''' </summary>
    ''' <param name="path">路径</param>
    ''' <param name="reportType">源文件类型</param>
    ''' <param name="filetemplate">模板</param>
    ''' <param name="table">数据</param>
    ''' <remarks></remarks>
    Private Sub Output(ByVal path As String _
                       , ByVal reportType As ReportType _
                       , ByVal filetemplate As TemplateEntity _
                       , ByVal table As DataTable)
        '获取输出编码。
        Dim encoding As Encoding = filetemplate.Encoding

        '处理UTF-8的输出编码。
        If TypeOf encoding Is UTF8Encoding Then
            ' A UTF8Encoding built with False writes no byte order mark at the start of the file.
            encoding = New UTF8Encoding(False)
        End If

        filetemplate.Items.Sort()

        ' Passing False for append makes the writer replace any existing file of that name.
        Using writer As New IO.StreamWriter(path, False, encoding)
            '拼装表头
            Dim headers() As String = filetemplate.Items.GetFormatValue(FormatAreas.Header, "-1").Split("{"c)
            For index As Integer = 0 To headers.Length - 1
                If index < table.Columns.Count Then
                    headers(index) = table.Columns(index).Caption
                End If
            Next

            Dim content As String = String.Format(filetemplate.Items.GetFormatValue(FormatAreas.Header, "-1"), headers)
            ' The template marks line breaks with the two literal characters backslash and t, and
            ' these become CRLF here.
            writer.Write(content.Replace("\t", ControlChars.CrLf))

            ' 拼装数据行
            Dim formats() As String = filetemplate.Items.GetFormatValue(FormatAreas.Line, "-1").Split("{"c)
            For i As Integer = 0 To table.Rows.Count - 1
                Dim row As DataRow = table.Rows(i)

                For j As Integer = 0 To formats.Length - 1
                    ' The line item for placeholder j is looked up by the text of j. A missing
                    ' item leaves that slot as it was, either the split fragment or the previous
                    ' row's value.
                    Dim formatEntity As FormatEntity = filetemplate.Items.GetFormat(FormatAreas.LineItem, j.ToString)
                    If formatEntity Is Nothing Then Continue For

                    Dim valueName As String = formatEntity.Value
                    Dim subValue As List(Of String) = Nothing

                    ' An item value such as "price,add" is split at its commas. The first part
                    ' names the column and the second names the operation for
                    ' ManufactureParameter.
                    If valueName.IndexOf(",") > 0 Then
                        subValue = New List(Of String)(valueName.Split(","c))
                        valueName = subValue(0)
                    End If

                    ' 如果是序号，需单独处理。
                    If valueName.ToLower.StartsWith("sequence") Then
                        ' A name starting with "sequence" takes the 1-based row number instead of
                        ' a column value.
                        formats(j) = (i + 1).ToString
                    Else
                        formats(j) = row(valueName).ToString.Trim
                    End If

                    '处理真实值。
                    If subValue IsNot Nothing AndAlso subValue.Count > 1 Then
                        Me.ManufactureParameter(subValue(1), formats(j), formatEntity.SubValue)

                        '最后的格式化还要靠下面的处理生效。
                        If String.Equals(subValue(1).ToLower, "format") Then
                            ' Only for "format" is the first sub-value passed again as the format
                            ' string, so typed values get the invariant-culture rendering with
                            ' that format.
                            Me.GlobalizeParameter(formatEntity.Type, formats(j), formatEntity.SubValue(0))
                        Else
                            Me.GlobalizeParameter(formatEntity.Type, formats(j))
                        End If
                    Else
                        Me.GlobalizeParameter(formatEntity.Type, formats(j))
                    End If
                Next

                content = String.Format(filetemplate.Items.GetFormatValue(FormatAreas.Line, "-1"), formats)
                writer.Write(content.Replace("\t", ControlChars.CrLf))
            Next
        End Using
    End Sub

    ''' <summary>
    ''' 处理特殊项
    ''' </summary>
    ''' <param name="key">标识键值</param>
    ''' <param name="value">值</param>
    ''' <param name="subValue">参数集合</param>
    ''' <remarks></remarks>
    Private Sub ManufactureParameter(ByVal key As String, ByRef value As String, ByVal subValue As List(Of String))
        Select Case key.ToLower
            Case "add"
                ' Parsing uses the current culture and the result is converted back to text. For
                ' example, "10" with add and "2.5" gives "12.5".
                value = CType(Double.Parse(value) + Double.Parse(subValue(0)), String)
            Case "sub"
                value = CType(Double.Parse(value) - Double.Parse(subValue(0)), String)
            Case "mul"
                value = CType(Double.Parse(value) * Double.Parse(subValue(0)), String)
            Case "div"
                value = CType(Double.Parse(value) / Double.Parse(subValue(0)), String)
            Case "format"
                '当字段为日期类型时，可以按日期格式化，如为其他数据类型，按字符串格式化处理。
                If Not Double.TryParse(value, Nothing) AndAlso Date.TryParse(value, Nothing) Then
                    value = Date.Parse(value).ToString(subValue(0))
                Else
                    value = String.Format(subValue(0), value)
                End If
            Case "select"
                ' The value is used as an index into the sub-values, so "1" with {"No","Yes"}
                ' gives "Yes". An empty value stays empty.
                If Not String.IsNullOrEmpty(value) Then value = subValue(CType(value, Integer))
            Case "length"
                ' A value longer than the limit is cut to that many characters, and a shorter
                ' value stays unchanged.
                If value.Length > Integer.Parse(subValue(0)) Then
                    value = value.Substring(0, Integer.Parse(subValue(0)))
                End If
            Case "nullable"
                ' A value equal to the first sub-value is replaced by the second, for example a
                ' marker for no data.
                If String.Equals(value, subValue(0)) Then value = subValue(1)
        End Select
    End Sub

    ''' <summary>
    ''' 全球化数值
    ''' </summary>
    ''' <param name="type">数据类型</param>
    ''' <param name="value">值</param>
    ''' <remarks></remarks>
    Private Sub GlobalizeParameter(ByVal type As String, ByRef value As String)
        GlobalizeParameter(type, value, String.Empty)
    End Sub

    ''' <summary>
    ''' 全球化数值
    ''' </summary>
    ''' <param name="type">数据类型</param>
    ''' <param name="value">值</param>
    ''' <remarks></remarks>
    Private Sub GlobalizeParameter(ByVal type As String, ByRef value As String, ByVal format As String)
        ' Only single, double and datetime are rewritten. Values of other types, and values that
        ' do not parse, keep the text they came in with.
        Select Case type.ToLower
            Case "single"
                If Not Single.TryParse(value, Nothing) Then Exit Sub

                Dim val As Single = Single.Parse(value)

                If String.IsNullOrEmpty(format) Then
                    ' Rendering with the invariant culture gives the same decimal separator
                    ' whatever the machine's regional settings are.
                    value = val.ToString(System.Globalization.CultureInfo.InvariantCulture)
                Else
                    value = val.ToString(format, System.Globalization.CultureInfo.InvariantCulture)
                End If
            Case "double"
                If Not Double.TryParse(value, Nothing) Then Exit Sub

                Dim val As Double = Double.Parse(value)

                If String.IsNullOrEmpty(format) Then
                    value = val.ToString(System.Globalization.CultureInfo.InvariantCulture)
                Else
                    value = val.ToString(format, System.Globalization.CultureInfo.InvariantCulture)
                End If
            Case "datetime"
                If Not Date.TryParse(value, Nothing) Then Exit Sub

                Dim val As Date = Date.Parse(value)

                If String.IsNullOrEmpty(format) Then
                    value = val.ToString(System.Globalization.CultureInfo.InvariantCulture)
                Else
                    value = val.ToString(format, System.Globalization.CultureInfo.InvariantCulture)
                End If
        End Select
    End Sub

#End Region

End Class
End Namespace
