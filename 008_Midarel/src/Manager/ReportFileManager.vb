' Reads delimited report files into report collections and writes collections back out as text,
' both driven by the format entries of the template that the inherited Templates returns for a
' source type. Read maps the header pieces of monthly files, and then each line that holds the
' separator, onto properties by reflection, with one format per index. Output with a path reads
' the source through FileStreamFactory and takes the source type from the stream class name. It
' then builds the output path under WorkDirectory and hands off to the private Output, which fills
' the header and body composite formats from property values. Read and the writer both sort
' template.Items in place and swap any UTF-8 encoding for one without a byte order mark.
Option Strict On
Option Explicit On

Imports VALRIVIA.Framework.Util
Imports Midarel.Entity
Imports System.IO
Imports System.Text
Imports Midarel.Common.Util

Namespace Manager
    ''' <summary>
    ''' 帳票ファイルの書式を管理する機能を表します。
    ''' </summary>
    ''' <remarks></remarks>
    Public Class ReportFileManager
        Inherits AbstractTemplateManager

        ''' <summary>
        ''' 帳票コンバート先の作業フォルダを取得または設定します。
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property WorkDirectory As String

        ''' <summary>
        ''' ファイルを読み込みます。
        ''' </summary>
        ''' <param name="path"></param>
        ''' <param name="reportType"></param>
        ''' <param name="sourceType"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function Read(ByVal path As String, ByVal reportType As ReportType, _
                ByVal sourceType As String, ByVal isHeaderOnly As Boolean) As Entity.ReportCollection
            Dim collection As New Entity.ReportCollection
            Dim template As TemplateEntity = Templates.GetTemplate(sourceType)

            ' 読込条件の場合、[UTF-8]を[UTF-8(BOM無し)]にコンバートする
            Dim fileEncoding As Encoding = template.Encoding
            ' For reading, the swap changes little, because a StreamReader built from a path and
            ' an encoding still detects and skips a byte order mark that is present.
            If TypeOf fileEncoding Is UTF8Encoding Then
                fileEncoding = New UTF8Encoding(False)
            End If

            ' bmsテンプレートの形式リストについてソートする。
            template.Items.Sort()

            Using reader As New StreamReader(path, fileEncoding)
                ' Only monthly files have header lines parsed here; every other report type goes
                ' straight to the field pass.
                If reportType = ReportType.Monthly Then
                    ' 書式領域のヘッダー書式フォーマットから要素数を求める
                    Dim headerValue() As Object = New Object(template.Items.GetFormatValue(FormatAreas.Header, "-1").Split("{"c).Length) {}

                    ' CSV展開後、一時的に値を保持する配列
                    Dim splits As New List(Of String)

                    ' 先頭行にヘッダー情報が存在
                    splits.AddRange(reader.ReadLine.Split("/"c))

                    ' 2行目にヘッダー情報が存在
                    splits.AddRange(reader.ReadLine.Split("/"c))

                    ' 月別帳票には可変する数値リスト行がオプション
                    Dim position As Long = reader.BaseStream.Position
                    ' A third line that is not empty and lacks the separator character counts as
                    ' the optional number-list row and becomes the next header piece, followed by
                    ' the line after it. A third line that does hold the separator is consumed
                    ' here but is still parsed as data, because the field pass reopens the file.
                    Dim datas As String = reader.ReadLine()

                    If Not String.IsNullOrEmpty(datas) AndAlso _
                            Not datas.Contains(template.Separator(0)) Then
                        ' 一行目のフィールド数とデータ数を比較しセパレータを含まない、月別帳票の数値リスト行の場合
                        splits.Add(datas)

                        ' データ行へ移動する。
                        splits.Add(reader.ReadLine)
                    End If

                    ' 月別帳票のヘッダー部をオブジェクトにコンバートする。
                    For i As Integer = 0 To splits.Count - 1
                        ' Header formats are keyed by position in splits: a first line "A/B" and a
                        ' second line "C" give pieces A, B and C for header keys "0", "1" and "2".
                        ' A piece with no header format is skipped.
                        Dim formatItem As FormatEntity = template.Items.GetFormat(FormatAreas.Header, i.ToString)

                        If formatItem IsNot Nothing Then
                            Dim funcName As String = formatItem.Value

                            ' A value with a comma after its first character is a comma list,
                            ' split with the double quote as quote mark, whose first entry is the
                            ' property name, e.g. "Month,format" sets Month. A comma at index 0
                            ' does not trigger the split.
                            If (funcName.IndexOf(",") > 0) Then
                                funcName = Common.Util.StringUtils.SplitData(funcName, ",", """")(0)
                            End If

                            ' ConvertValue converts the text according to the format's Type before
                            ' it is assigned to the named property of the collection.
                            ReflectionUtils.SetPropertyValue(funcName, collection, _
                                    ConvertValue(splits(i), formatItem.Type))
                        End If
                    Next
                End If

                ' Returning here ends the Using, which closes the reader; for non-monthly types
                ' the collection comes back with no header values set.
                If isHeaderOnly Then
                    Return collection
                End If
            End Using

            ' フィールドをオブジェクトにコンバートする。
            Dim factory As New ReportFactory

            ' This pass reads from the top of the file again, so data rows are found by their
            ' content, not by how many header lines were read.
            Using reader As New StreamReader(path, fileEncoding)
                While Not reader.EndOfStream
                    Dim line As String = reader.ReadLine

                    ' Only the first character of Separator is used, both to spot a data row and
                    ' to split it; lines without it, such as monthly header lines, are skipped.
                    If line.Contains(template.Separator(0)) Then
                        Dim lineSplit() As String = line.Split(template.Separator(0))
                        ' Each row gets a fresh report from ReportFactory for this source type and
                        ' report type.
                        Dim report As Entity.ReportEntity = factory.CreateReport(sourceType, reportType)

                        ' Columns with no Field format at their index are ignored, and Field
                        ' formats past the row's column count go unused.
                        For i As Integer = 0 To lineSplit.Length - 1
                            Dim formatItem As FormatEntity = template.Items.GetFormat(FormatAreas.Field, i.ToString)

                            If formatItem IsNot Nothing Then
                                Dim funcName As String = formatItem.Value

                                If (funcName.IndexOf(",") > 0) Then
                                    funcName = Common.Util.StringUtils.SplitData(funcName, ",", """")(0)
                                End If

                                ReflectionUtils.SetPropertyValue(funcName, report, _
                                        ConvertValue(lineSplit(i), formatItem.Type))
                            End If
                        Next

                        collection.Items.Add(report)
                    End If
                End While
            End Using

            Return collection
        End Function

        Public Sub Output(ByVal path As String, ByVal reportType As ReportType)
            Output(path, reportType, Nothing)
        End Sub

        Public Sub Output(ByVal path As String, ByVal reportType As ReportType, ByVal localStream As Stream)
            ' 変換対象ファイルを読み込む。
            Dim streamFactory As New Midarel.File.FileStreamFactory
            Dim collection As Entity.ReportCollection = New Entity.ReportCollection
            Dim sourceType As String = String.Empty

            Using buildingStream As Midarel.File.AbstractFileStream _
                    = streamFactory.CreateFileStream(reportType, path, localStream)
                ' When the factory returns Nothing for this report type, Output returns without
                ' writing anything.
                If buildingStream Is Nothing Then
                    Return
                End If

                ' Meter reader streams get a MeaterReaderCollection; it is assigned to a
                ' ReportCollection variable, so it is one, and Read fills that type.
                If TypeOf buildingStream Is Midarel.File.MeaterReaderFileStream Then
                    collection = New MeaterReaderCollection
                End If

                buildingStream.Read(collection)
                ' The source type is the stream class name without "FileStream", e.g.
                ' MeaterReaderFileStream gives "MeaterReader", and it selects the template used
                ' for writing.
                sourceType = buildingStream.GetType.Name.Replace("FileStream", String.Empty)
            End Using

            ' Writing starts after the Using block has disposed the source stream, so only the
            ' filled collection carries over.
            Output(path, reportType, sourceType, collection)
        End Sub

        ''' <summary>
        ''' 読込んだbmsテンプレートのタイプに基づきファイルコンバートを開始します。
        ''' </summary>
        ''' <param name="path"></param>
        ''' <param name="reportType"></param>
        ''' <param name="sourceType"></param>
        ''' <param name="collection"></param>
        ''' <remarks></remarks>
        Public Sub Output(ByVal path As String, ByVal reportType As ReportType, ByVal sourceType As String, _
                ByVal collection As Entity.ReportCollection)
            ' bmsテンプレートファイルを読込ませる。
            Dim template As TemplateEntity = Templates.GetTemplate(sourceType)
            ' The output name is WorkDirectory, a backslash, the source name without extension and
            ' template.Extension appended as is. For example, "C:\in\b.csv" with WorkDirectory
            ' "D:\work" and Extension ".txt" gives "D:\work\b.txt".
            Dim fullPath As String = String.Format("{0}\{1}{2}", WorkDirectory, _
                    IO.Path.GetFileNameWithoutExtension(path), template.Extension)

            ' 作業用ディレクトリが指定されている場合
            If template.Directory.Count > reportType _
                    AndAlso Not String.IsNullOrEmpty(template.Directory(reportType)) Then
                fullPath = String.Format("{0}\{1}\{2}", WorkDirectory, _
                        template.Directory(reportType), IO.Path.GetFileName(fullPath))
            End If

            ' 作業用ディレクトリが存在しない場合、作成する。
            If Not Directory.Exists(IO.Path.GetDirectoryName(fullPath)) Then
                Directory.CreateDirectory(IO.Path.GetDirectoryName(fullPath))
            End If

            Output(fullPath, reportType, template, collection)
        End Sub

        ''' <summary>
        ''' 帳票ファイルへbmsテンプレートの書式適用結果を出力する。
        ''' </summary>
        ''' <remarks></remarks>
        Private Sub Output(ByVal path As String, ByVal reportType As ReportType, _
                ByVal template As TemplateEntity, ByVal collection As Entity.ReportCollection)
            ' 読込条件の場合、[UTF-8]を[UTF-8(BOM無し)]にコンバートする
            Dim fileEncoding As Encoding = template.Encoding
            ' UTF8Encoding(False) makes the StreamWriter write no byte order mark at the start of
            ' the file.
            If TypeOf fileEncoding Is UTF8Encoding Then
                fileEncoding = New UTF8Encoding(False)
            End If

            ' bmsテンプレートの形式リストについてソートする。
            template.Items.Sort()

            ' False overwrites an existing file instead of appending to it.
            Using writer As New StreamWriter(path, False, fileEncoding)
                ' The header is written for every report type except Daily, while Read only parses
                ' the headers of Monthly files.
                If reportType <> ReportType.Daily Then
                    ' 書式領域のヘッダー書式フォーマットから要素数を求める
                    Dim headerValue() As Object = New Object(template.Items.GetFormatValue(FormatAreas.Header, "-1").Split("{"c).Length) {}

                    ' 書式領域のヘッダー書式からヘッダーオブジェクト（月別,都市名等）を取得する。
                    For i As Integer = 0 To headerValue.Length - 1
                        ' 対象となるオブジェクトにマッピングされるヘッダー書式を取得する。
                        Dim formatItem As FormatEntity = template.Items.GetFormat(FormatAreas.Header, i.ToString)

                        If formatItem IsNot Nothing Then
                            Dim funcName As String = formatItem.Value
                            Dim funcs() As String = Nothing

                            If (funcName.IndexOf(",") > 0) Then
                                funcs = Common.Util.StringUtils.SplitData(funcName, ",", """")
                                funcName = funcs(0)
                            End If

                            ' Slot i takes the collection property named by header format i; a
                            ' slot with no header format stays Nothing and formats as empty text.
                            headerValue(i) = ReflectionUtils.GetPropertyValue(funcName, collection)

                            If (funcs IsNot Nothing AndAlso funcs.Length > 1) Then
                                ' The second list entry names the transformation that
                                ' ManufactureValue applies to the value's text, with the format's
                                ' SubValue as further input.
                                headerValue(i) = ManufactureValue(funcs(1), headerValue(i).ToString, formatItem.SubValue, False)
                            End If
                        End If
                    Next

                    Dim result As String = String.Format(template.Items.GetFormatValue(FormatAreas.Header, "-1"), headerValue)
                    ' VB strings have no escapes, so "\t" is the two characters backslash and t,
                    ' which the header format uses as a marker for a line break.
                    writer.Write(result.Replace("\t", ControlChars.NewLine))
                End If

                ' The body split sets the loop count, and the same array then holds the field
                ' strings. It is built once and reused, so each row overwrites the slots that have
                ' a Field format, while other slots keep their split fragments.
                Dim formats() As String = template.Items.GetFormatValue(FormatAreas.Body, "-1").Split("{"c)

                For Each item As Entity.ReportEntity In collection.Items
                    '書式領域フィールド書式からフィールドを取得する。
                    For j As Integer = 0 To formats.Length - 1
                        Dim formatItem As FormatEntity = template.Items.GetFormat(FormatAreas.Field, j.ToString)

                        If formatItem IsNot Nothing Then
                            Dim funcName As String = formatItem.Value
                            Dim funcs() As String = Nothing

                            If (funcName.IndexOf(",") > 0) Then
                                funcs = Common.Util.StringUtils.SplitData(funcName, ",", """")
                                funcName = funcs(0)
                            End If

                            formats(j) = ReflectionUtils.GetPropertyValue(funcName, item).ToString

                            If (funcs IsNot Nothing AndAlso funcs.Length > 1) Then
                                formats(j) = ManufactureValue(funcs(1), formats(j), formatItem.SubValue, False)

                                ' Format返還時（ユニット）は換算なし
                                If String.Equals(funcs(1).ToLower, "format") Then
                                    ' formats(j) is passed ByRef as an array element, so
                                    ' GlobalizeParameter writes straight into the array. Only the
                                    ' "format" function, matched in any letter case, passes
                                    ' SubValue(0) on as the number or date format.
                                    GlobalizeParameter(formatItem.Type, formats(j), formatItem.SubValue(0))
                                Else
                                    GlobalizeParameter(formatItem.Type, formats(j))
                                End If
                            Else
                                ' bmsテンプレートのフィールド型へローカライズする
                                GlobalizeParameter(formatItem.Type, formats(j))
                            End If
                        End If
                    Next

                    Dim result As String = String.Format(template.Items.GetFormatValue(FormatAreas.Body, "-1"), formats)
                    ' In the body the same "\t" marker becomes a real tab, unlike in the header,
                    ' where it becomes a line break.
                    result = result.Replace("\t", ControlChars.Tab)

                    ' Trailing tabs are cut one per pass, with line breaks ignored when checking.
                    ' When the row ends with a line break, every line break in it is dropped, the
                    ' last character cut and one line break put back. For example, a, tab, b, tab,
                    ' tab, line break becomes a, tab, b, line break after two passes.
                    While result.Replace(ControlChars.NewLine, String.Empty).EndsWith(ControlChars.Tab)
                        If (result.EndsWith(ControlChars.NewLine)) Then
                            result = result.Replace(ControlChars.NewLine, String.Empty)
                            result = result.Substring(0, result.Length - 1) + ControlChars.NewLine
                        Else
                            result = result.Substring(0, result.Length - 1)
                        End If
                    End While

                    ' Nothing is written between rows, so any line break has to come from the Body
                    ' format itself.
                    writer.Write(result)
                Next
            End Using
        End Sub

        ''' <summary>
        ''' bmsテンプレートのフィールド型へローカライズする
        ''' </summary>
        ''' <param name="type">言語型</param>
        ''' <param name="value">ローカライズ対象の文字列</param>
        ''' <remarks></remarks>
        Private Sub GlobalizeParameter(ByVal type As String, ByRef value As String)
            ' An empty format makes the value take the type's default text form in the invariant
            ' culture.
            GlobalizeParameter(type, value, String.Empty)
        End Sub

        ''' <summary>
        ''' bmsテンプレートのフィールド型へローカライズする
        ''' </summary>
        ''' <param name="type">言語型</param>
        ''' <param name="value">ローカライズ対象の文字列</param>
        ''' <param name="format">型のフォーマット形式</param>
        ''' <remarks></remarks>
        Private Sub GlobalizeParameter(ByVal type As String, ByRef value As String, _
                ByVal format As String)
            ' Matching is on the lowercase type name; any other type leaves value unchanged, and
            ' so does text that does not parse.
            Select Case (type.ToLower)
                Case "single"
                    Dim d As Single = 0
                    ' Parsing uses the current culture and writing uses the invariant culture, so
                    ' under a culture with a decimal comma "1,5" becomes "1.5".
                    If Single.TryParse(value, d) Then
                        Dim result As Single = Single.Parse(value)
                        Dim provider As IFormatProvider = Globalization.CultureInfo.InvariantCulture

                        If String.IsNullOrEmpty(format) Then
                            value = result.ToString(provider)
                        Else
                            value = result.ToString(format, provider)
                        End If
                    End If
                Case "double"
                    Dim d As Double = 0.0
                    If Double.TryParse(value, d) Then
                        Dim result As Double = Double.Parse(value)
                        Dim provider As IFormatProvider = Globalization.CultureInfo.InvariantCulture

                        If String.IsNullOrEmpty(format) Then
                            value = result.ToString(provider)
                        Else
                            value = result.ToString(format, provider)
                        End If
                    End If
                ' Without a format, the invariant culture writes a parsed date as MM/dd/yyyy
                ' HH:mm:ss, whatever culture the input text followed.
                Case "datetime"
                    Dim d As DateTime = DateTime.MinValue
                    If DateTime.TryParse(value, d) Then
                        Dim result As DateTime = DateTime.Parse(value)
                        Dim provider As IFormatProvider = Globalization.CultureInfo.InvariantCulture

                        If String.IsNullOrEmpty(format) Then
                            value = result.ToString(provider)
                        Else
                            value = result.ToString(format, provider)
                        End If
                    End If
            End Select
        End Sub
    End Class
End Namespace
