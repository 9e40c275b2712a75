' Writes pulse check readings to two text files laid out by templates from the inherited Templates
' collection. The result file is rewritten in full on every WritePulseResult call. The history
' file is opened on the first WritePulseHistory call and gets one line per call until Close. Each
' template area is split on "}" to size an argument array. Item or header formats, looked up by
' slot index, fill that array before String.Format applies the template. After Close resets
' IsHistoryRunning, the next history write reopens the file.
Imports Midarel.SFC.Entity
Imports Midarel.Entity
Imports Midarel.Manager
Imports System.IO
Imports System.Text
Imports Midarel.Common
Imports Midarel.Utility
Imports System.Globalization
Imports VALRIVIA.Framework.Util
Imports VALRIVIA.Framework.Collections

Namespace Manager

    Public Class PulseCheckFileManager
        Inherits AbstractTemplateManager

#Region " 方法 "

#Region " Property "

        ''' <summary>
        ''' Target of WritePulseResult, which truncates and rewrites it on each call.
        ''' </summary>
        Private _resultFilePath As String = String.Empty

        ''' <summary>
        ''' Derived in the constructor; used only by OpenPulseHistory.
        ''' </summary>
        Private _historyFilePath As String = String.Empty

        ''' <summary>
        ''' When True, the history file is opened in append mode and no header is written, so an
        ''' existing file is extended rather than replaced.
        ''' </summary>
        Private _isContinue As Boolean = False

        Private _historyFileWriter As StreamWriter

        Private _historyFileTemprate As TemplateEntity

        ''' <summary>
        ''' True from OpenPulseHistory until Close; WritePulseHistory reads it to decide whether to
        ''' open the file and write the header first.
        ''' </summary>
        Private _IsHistoryRunning As Boolean = False
        Public Property IsHistoryRunning() As Boolean
            Get
                Return Me._IsHistoryRunning
            End Get
            Set(ByVal value As Boolean)
                Me._IsHistoryRunning = value
            End Set
        End Property
#End Region

#Region " Public "
        ''' <summary>
        ''' Initializes a new instance of the <see cref="PulseCheckFileManager"></see> class.
        ''' </summary>
        ''' <param name="resultFilePath">resultFilePath</param>
        ''' <remarks></remarks>
        Public Sub New(ByVal resultFilePath As String, ByVal isContinue As Boolean, ByVal startTime As DateTime)

            _resultFilePath = resultFilePath
            _isContinue = isContinue
            ' The history file sits in the result file's folder, named by the 12-digit year,
            ' month, day, hour and minute stamp of startTime plus the result file's extension, so
            ' runs started in the same minute share one file.
            Dim folder As String = Path.GetDirectoryName(resultFilePath)
            _historyFilePath = Path.Combine(folder, String.Format("{0:yyyyMMddHHmm}{1}", startTime, Path.GetExtension(resultFilePath)))
        End Sub

        Private Sub OpenPulseHistory()
            _historyFileTemprate = MyBase.Templates.GetTemplate("PulseHistoryData")
            ' Sorting puts the format items in slot order before the index lookups in the writers.
            _historyFileTemprate.Items.Sort()

            Dim encode As Encoding = _historyFileTemprate.Encoding
            ' A UTF-8 template encoding is replaced by one without a byte order mark, so appending
            ' to an existing file never puts a mark mid-file.
            If TypeOf _historyFileTemprate.Encoding Is UTF8Encoding Then
                encode = New UTF8Encoding(False)
            End If
            _historyFileWriter = New StreamWriter(_historyFilePath, _isContinue, encode)
            IsHistoryRunning = True
        End Sub

        Private Sub WritePulseHistoryHeader(ByVal collection As List(Of PulseCheckEntity))
            Dim context As String = _historyFileTemprate.GetTemplateValue(FormatAreas.Header)
            ' Splitting on "}" gives one piece per placeholder plus the trailing text, so "{0}{1}"
            ' followed by a newline yields three slots.
            Dim format() As String = context.Split("}"c)
            For index As Integer = 0 To format.Length - 1
                Dim head As FormatEntity = _historyFileTemprate.Items.GetFormat(FormatAreas.Header, index.ToString())
                ' A slot with no header format keeps its raw split text; only placeholders the
                ' template names are ever substituted.
                If head Is Nothing Then
                    Continue For
                End If
                ' The label is the text before the first comma of the format value; SubValue(0) is
                ' the per-column pattern, and an unmatched label leaves the slot empty.
                Dim label As String = head.Value.Split(","c)(0)
                Dim value As String = String.Empty
                Select Case True
                    Case label.Equals("HEADERNO", StringComparison.OrdinalIgnoreCase)
                        For Each item As PulseCheckEntity In collection
                            ' Each entity adds a tab-led column, so a pattern "{0}-{1}" over
                            ' channels 1 and 2 of interface 3 gives tab "3-1" tab "3-2".
                            value &= String.Format("{0}{1}", ControlChars.Tab, String.Format(head.SubValue(0), item.InterfaceNo, item.ChannelNo))
                        Next
                    Case label.Equals("HEADERPULSE", StringComparison.OrdinalIgnoreCase)
                        For Each item As PulseCheckEntity In collection
                            value &= String.Format("{0}{1}", ControlChars.Tab, String.Format(head.SubValue(0), item.ConstantPulse))
                        Next
                End Select
                format(index) = value
            Next
            _historyFileWriter.Write(String.Format(context, format))
        End Sub

        ''' <summary>
        ''' Write
        ''' </summary>
        ''' <param name="collection">collection</param>
        ''' <remarks></remarks>
        Public Sub WritePulseHistory(ByVal collection As List(Of PulseCheckEntity))
            If Not IsHistoryRunning Then
                OpenPulseHistory()
                ' A continued run appends to a file that already has its header, so the header is
                ' written only for a fresh file.
                If Not _isContinue Then
                    WritePulseHistoryHeader(collection)
                End If
            End If
            Dim temp As String = _historyFileTemprate.GetTemplateValue(FormatAreas.Line)
            Dim format() As String = temp.Split("}"c)
            Dim params As New List(Of Object)()
            ' Unlike the header, slots without an item format are skipped here rather than filled,
            ' so params only grows for slots that have a format.
            For index As Integer = 0 To format.Length - 1
                Dim item As FormatEntity = _historyFileTemprate.Items.GetFormat(FormatAreas.Item, index.ToString())
                If item Is Nothing Then
                    Continue For
                End If
                Dim label As String = item.Value.Split(","c)(0)
                Dim value As Object = New Object()
                Select Case True

                    Case label.Equals("DATETIME", StringComparison.OrdinalIgnoreCase)
                        value = DateTime.Now

                    ' Columns follow the collection order, so they line up with the header only
                    ' when the same order is passed on each call.
                    Case label.Equals("PULSE", StringComparison.OrdinalIgnoreCase)
                        value = String.Empty
                        For Each vo As PulseCheckEntity In collection
                            value = String.Format("{0}{1}{2}", value, ControlChars.Tab, vo.PulsePresentValue)
                        Next

                End Select
                params.Add(value)
            Next
            ' The invariant culture fixes how DATETIME and numeric values render in the history
            ' file.
            _historyFileWriter.Write(String.Format(CultureInfo.InvariantCulture, temp, params.ToArray()))
        End Sub

        ''' <summary>
        ''' 说疱
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub WritePulseResult(ByVal collection As List(Of PulseCheckEntity))
            Dim data As TemplateEntity = MyBase.Templates.GetTemplate("PulseResultData")
            data.Items.Sort()

            Dim encode As Encoding = data.Encoding
            If TypeOf data.Encoding Is UTF8Encoding Then
                encode = New UTF8Encoding(False)
            End If

            ' Append is False, so each call replaces the whole result file.
            Using sw As New StreamWriter(_resultFilePath, False, encode)

                ' The header area is written verbatim, without placeholder substitution.
                sw.Write(data.GetTemplateValue(FormatAreas.Header))

                For Each item As PulseCheckEntity In collection
                    Dim context As String = data.GetTemplateValue(FormatAreas.Line)
                    Dim totalParams() As String = context.Split("}"c)

                    For index As Integer = 0 To totalParams.Length - 1
                        Dim format As FormatEntity = data.Items.GetFormat(FormatAreas.Item, index.ToString())
                        If format Is Nothing Then
                            Continue For
                        End If

                        ' The property is named by the text before the first comma of the format
                        ' value; a null property value prints as empty.
                        Dim temp As Object = ReflectionUtils.GetPropertyValue(format.Value.Split(","c)(0), item)
                        If temp Is Nothing Then
                            temp = String.Empty
                        End If
                        If format.SubValue.Count > 0 Then
                            totalParams(index) = String.Format(format.SubValue(0), temp)
                        Else
                            totalParams(index) = String.Format("{0}", temp)
                        End If
                    Next
                    ' The arguments are already formatted strings, so String.Format only places
                    ' them into the line.
                    sw.Write(String.Format(context, totalParams))
                Next
            End Using
        End Sub

        ''' <summary>
        ''' Close
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub Close()
            If _historyFileWriter IsNot Nothing Then
                _historyFileWriter.Close()
                _historyFileWriter.Dispose()
            End If
            ' Clearing the flag makes a later WritePulseHistory reopen the file. Without
            ' _isContinue, that reopen truncates the file and writes the header again.
            IsHistoryRunning = False
        End Sub

#End Region

#End Region

    End Class

End Namespace
