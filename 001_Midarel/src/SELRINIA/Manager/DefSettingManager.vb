' Loads power-meter definition files into lists of PulseCheckEntity, archives the definition
' folder and reads a tagged value, each driven by a named template from the inherited Templates.
' ReadWhmCh rebuilds and sorts the channel list, and ReadDailyWhm then finds entries in that same
' list by binary search and fills in their readings, so it must follow ReadWhmCh on the same list.
' Both readers find their file the same way and set each mapped column onto an entity property by
' reflection after ConvertValueInvariant.
Imports VALRIVIA.Framework.Util
Imports Midarel.Common.Trace
Imports Midarel.Entity
Imports Midarel.Manager
Imports Midarel.SFC.Entity
Imports System.Globalization
Imports System.IO
Imports System.Text

Namespace SELRINIA.Manager
    Public Class DefSettingManager
        Inherits AbstractTemplateManager

        Public Sub ReadWhmCh(directory As String, pulseList As List(Of PulseCheckEntity))
            Dim template As TemplateEntity = Me.Templates.GetTemplate("PowerChannelSetting")
            template.Items.Sort()

            Dim fullPath As String = String.Empty
            ' The first existing file wins, trying each ';'-separated name in turn across every
            ' configured subdirectory, so an earlier name beats a later one whatever directory
            ' holds it.
            For Each pattern As String In template.FileName.Split(";"c)
                ' With no subdirectories configured an empty entry is added, so the file is looked
                ' for directly in directory; this changes the template object itself.
                If template.Directory.Count = 0 Then
                    template.Directory.Add(String.Empty)
                End If

                For Each addDirectory As String In template.Directory
                    Dim completeDirectory As String = Path.Combine(directory, addDirectory)
                    If IO.File.Exists(Path.Combine(completeDirectory, pattern)) Then
                        fullPath = Path.Combine(completeDirectory, pattern)
                        Exit For
                    End If
                Next

                If String.IsNullOrEmpty(fullPath) = False Then
                    Exit For
                End If
            Next

            ' Thrown before pulseList is cleared, so the caller's list is left as it was.
            If String.IsNullOrEmpty(fullPath) Then
                Throw New ApplicationException("WHM_CH.DEF")
            End If

            pulseList.Clear()
            Using reader As StreamReader = New StreamReader(fullPath, template.Encoding)
                While (Not reader.EndOfStream)
                    Dim row As String = reader.ReadLine()
                    If row.StartsWith(template.LineComment) Then
                        Continue While
                    End If

                    Dim values() As String = row.Split(Convert.ToChar(template.Separator))
                    If values.Length = 0 OrElse String.IsNullOrWhiteSpace(row) Then
                        Continue While
                    End If

                    Dim pulseCheck As New PulseCheckEntity
                    ' Column i uses the format keyed by the text of i, and columns with no format
                    ' are ignored; e.g. a format keyed "0" with Value "No" and type INTEGER turns
                    ' column text "7" into No = 7.
                    For i As Integer = 0 To values.Length - 1
                        Dim format As FormatEntity = template.Items.GetFormat(FormatAreas.Item, i.ToString())
                        If format Is Nothing Then
                            Continue For
                        End If

                        ReflectionUtils.SetPropertyValue(format.Value, pulseCheck,
                                                      ConvertValueInvariant(values(i), format.Type))

                    Next

                    pulseList.Add(pulseCheck)
                End While
            End Using
            ' ReadDailyWhm's BinarySearch uses PulseCheckEntity's own comparison, as this Sort
            ' does, and only works on a list ordered by it.
            pulseList.Sort()
        End Sub

        ''' <summary>
        ''' Updates entries already in pulseList rather than adding any; rows whose number matches
        ''' no entry are dropped.
        ''' </summary>
        Public Sub ReadDailyWhm(directory As String, pulseList As List(Of PulseCheckEntity))
            Const signal_reading_head_number As String = "NO"

            Dim output As Boolean = True
            Dim template As TemplateEntity = Me.Templates.GetTemplate("DailyPowerMeter")
            template.Items.Sort()

            '"DAILY.whm;DAYLY.WHM"
            Dim fullPath As String = String.Empty
            For Each pattern As String In template.FileName.Split(";"c)
                If template.Directory.Count = 0 Then
                    template.Directory.Add(String.Empty)
                End If

                For Each addDirectory As String In template.Directory
                    Dim completeDirectory As String = Path.Combine(directory, addDirectory)
                    If IO.File.Exists(Path.Combine(completeDirectory, pattern)) Then
                        fullPath = Path.Combine(completeDirectory, pattern)
                        Exit For
                    End If
                Next

                If String.IsNullOrEmpty(fullPath) = False Then
                    Exit For
                End If
            Next

            If String.IsNullOrEmpty(fullPath) Then
                Throw New ApplicationException("DAILY.whm;DAYLY.WHM")
            End If


            Using reader As StreamReader = New StreamReader(fullPath, template.Encoding)
                While (Not reader.EndOfStream)
                    Dim row As String = reader.ReadLine()
                    If row.StartsWith(template.LineComment) Then
                        Continue While
                    End If

                    Dim values() As String = row.Split(Convert.ToChar(template.Separator))
                    If values.Length = 0 Then
                        Continue While
                    End If

                    ' Reset per row, so only columns after a matched NO column are written and
                    ' mapped columns to its left are ignored.
                    Dim pulseCheck As PulseCheckEntity = Nothing
                    For i As Integer = 0 To values.Length - 1
                        Dim format As FormatEntity = template.Items.GetFormat(FormatAreas.Item, i.ToString())
                        If format Is Nothing Then
                            Continue For
                        End If

                        ' With output always True, this branch takes the column whose format Value
                        ' is "NO" in any case; every other column goes to the ElseIf.
                        If output = format.Value.Equals(signal_reading_head_number, StringComparison.OrdinalIgnoreCase) Then
                            Dim value As Object = ConvertValueInvariant(values(i), format.Type)
                            Dim no As Integer = 0
                            Integer.TryParse(value.ToString, no)
                            ' A negative index means no entry matched, leaving pulseCheck Nothing
                            ' for the rest of the row, and an unparsable number is searched as 0.
                            ' E.g. row "3,1500" with column 0 as NO and column 1 as
                            ' PulsePresentValue sets PulsePresentValue on the entry numbered 3.
                            Dim index As Integer = pulseList.BinarySearch(New PulseCheckEntity With {.No = no})
                            If index > -1 Then
                                pulseCheck = pulseList(index)
                            End If
                        ElseIf pulseCheck Is Nothing = False Then
                            ReflectionUtils.SetPropertyValue(format.Value, pulseCheck,
                                                          ConvertValueInvariant(values(i), format.Type))
                        End If
                    Next
                End While
            End Using

            ' Entries flagged IsFirst get a present pulse value of 0 even if the file supplied
            ' one.
            For Each pulseCheck As PulseCheckEntity In pulseList
                If pulseCheck.IsFirst Then
                    pulseCheck.PulsePresentValue = 0
                End If
            Next
        End Sub

        ''' <summary>
        ''' Moves, not copies, the source folder's top-level files into a new folder; subfolders
        ''' stay behind.
        ''' </summary>
        Public Sub CopyDefDirectory(workDirectory As String, destinationBase As String)
            Dim template As TemplateEntity = Me.Templates.GetTemplate("DefSettingCopy")
            template.Items.Sort()

            ' Directory(0) is the source subfolder under workDirectory and Directory(1) is a
            ' format string given DateTime.Now as {0}, so a time pattern there names each run's
            ' folder.
            If template.Directory.Count < 2 Then
                Throw New ApplicationException("DefSettingCopy")
            End If

            Dim copySource As String = Path.Combine(workDirectory, template.Directory(0))
            Dim copyDestination As String = Path.Combine(destinationBase, String.Format(template.Directory(1), DateTime.Now))

            ' The template's FileName acts as a marker file that must exist in the source before
            ' anything is moved.
            If IO.File.Exists(Path.Combine(copySource, template.FileName)) = False Then
                Throw New ApplicationException("DefSettingCopy")
            End If

            If IO.Directory.Exists(copyDestination) = False Then
                IO.Directory.CreateDirectory(copyDestination)
            End If

            For Each file As String In IO.Directory.GetFiles(copySource)
                Dim moveFile As New FileInfo(file)
                ' MoveTo throws if the name already exists in the destination, leaving earlier
                ' files already moved.
                moveFile.MoveTo(Path.Combine(copyDestination, Path.GetFileName(file)))
            Next
        End Sub

        ''' <summary>
        ''' Returns the rest of the first line starting with the tag, compared case-insensitively
        ''' and untrimmed, else an empty string; e.g. tag "KEY=" and line "KEY=abc" give "abc".
        ''' FileName is opened directly under directory, without the readers' search.
        ''' </summary>
        Public Function GetAddressFromInterface(directory As String) As String
            Dim template As TemplateEntity = Me.Templates.GetTemplate("ReadInterfaces")
            template.Items.Sort()
            Dim result As String = String.Empty
            Using reader As New StreamReader(Path.Combine(directory, template.FileName), template.Encoding)
                Dim tag As String = template.GetTemplateValue(FormatAreas.Value)
                While (reader.EndOfStream = False)
                    Dim row As String = reader.ReadLine()
                    If row.StartsWith(tag, StringComparison.OrdinalIgnoreCase) Then
                        result = row.Substring(tag.Length)
                        Exit While
                    End If
                End While
            End Using
            Return result
        End Function

        ''' <summary>
        ''' Converts text to the type named by type, case-insensitive, with invariant culture, so
        ''' "1.5" as DOUBLE is 1.5 on any machine. Each case stores its default first, so a failed
        ''' conversion is logged and returns that default ("abc" as INTEGER gives 0); an unknown
        ''' type name returns Nothing.
        ''' </summary>
        Private Function ConvertValueInvariant(parameter As Object, type As String) As Object
            Dim result As Object = Nothing
            Try
                Select Case True
                    Case type.Equals("BOOLEAN", StringComparison.InvariantCultureIgnoreCase)
                        result = False
                        result = Convert.ToBoolean(parameter, CultureInfo.InvariantCulture)
                    Case type.Equals("INTEGER", StringComparison.InvariantCultureIgnoreCase)
                        result = 0
                        result = Convert.ToInt32(parameter, CultureInfo.InvariantCulture)
                    Case type.Equals("LONG", StringComparison.InvariantCultureIgnoreCase)
                        result = CType(0, Int64)
                        result = Convert.ToInt64(parameter, CultureInfo.InvariantCulture)
                    Case type.Equals("SINGLE", StringComparison.InvariantCultureIgnoreCase)
                        result = CType(0, Single)
                        result = Convert.ToSingle(parameter, CultureInfo.InvariantCulture)
                    Case type.Equals("DOUBLE", StringComparison.InvariantCultureIgnoreCase)
                        result = CType(0, Double)
                        result = Convert.ToDouble(parameter, CultureInfo.InvariantCulture)
                    Case type.Equals("DATETIME", StringComparison.InvariantCultureIgnoreCase)
                        result = DateTime.MinValue
                        result = Convert.ToDateTime(parameter, CultureInfo.InvariantCulture)
                    Case type.Equals("STRING", StringComparison.InvariantCultureIgnoreCase)
                        result = String.Empty
                        result = parameter.ToString
                End Select
            Catch ex As Exception
                ex.Write()
            End Try
            Return result
        End Function
    End Class

End Namespace
