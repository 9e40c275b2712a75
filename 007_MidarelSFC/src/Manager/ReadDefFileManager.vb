' Reads a system model's definition files from a folder into a Settings object. The constructor
' loads the model defaults and the template collection that describes each file.
' ReadDefFileSetting then chooses which files to read from SystemType and, for one series,
' ServerType. The text readers share one pattern: skip comment lines, split each line by the
' template separator, drop lines whose field count differs from the template line, and map each
' field index to an item format. That format names the target property and its type, and
' ConvertValueInvariant converts the text. The binary reader instead takes values from fixed byte
' offsets.
Imports Midarel.Entity
Imports Midarel.SFC.Entity
Imports Midarel.Manager
Imports System.IO
Imports Midarel.Common
Imports Midarel.Utility
Imports System.Globalization
Imports VALRIVIA.Framework.Util
Imports VALRIVIA.Framework.Collections


Namespace Manager

    Public Class ReadDefFileManager


#Region " Property "

        ''' <summary>
        ''' Loaded once in the constructor; every reader looks its template up here by name.
        ''' </summary>
        Public Property TemplateCollection As TemplateCollection

        Protected Property Settings As Settings

        Protected Property SystemDefault As SystemModelDefault

#End Region

#Region " Construstor "

        ''' <summary>
        ''' Sfc茧儿峥篝蜷铉忾绌
        ''' </summary>
        ''' <param name="settings">鲠祯弩忾绌</param>
        ''' <remarks></remarks>
        Public Sub New(ByVal settings As Settings)

            Me.Settings = settings

            Dim modelDao As New SystemModelDefaultManager()

            ' The model defaults supply both the template file location and the CorrectSummerTime
            ' switch used later.
            Me.SystemDefault = modelDao.GetSystemModelDefault(settings.SystemType, settings.SystemModelNo, True)

            Dim manager As New TemplateManager()

            TemplateCollection = manager.Load(Me.SystemDefault.GetTemplateFullPath())

        End Sub

#End Region

        ''' <summary>
        ''' 儿铘狍痨轸弩
        ''' </summary>
        ''' <param name="defFolderPath"></param>
        ''' <remarks></remarks>
        Public Sub ReadDefFileSetting(ByVal defFolderPath As String)

            ' Any system type not listed here reads nothing, and TouchScreen1Series reads only on
            ' a master server. Zone name files only rename entries that already exist in the
            ' passed collections.
            Select Case Me.Settings.SystemType
                Case SystemTypes.TouchScreen1Series
                    Select Case Me.Settings.ServerType
                        Case ServerTypes.MasterServer
                            ReadReportDef(defFolderPath)
                            ReadReportDefMonthly(defFolderPath)
                            ReadSummerTimeDef(defFolderPath)
                            ReadZoneNameDef(defFolderPath, "ReadFloorNameFile", Me.Settings.ZoneNameSetting.FloorNames)
                            ReadZoneNameDef(defFolderPath, "ReadTenantNameFile", Me.Settings.ZoneNameSetting.TenantNames)
                            ReadZoneNameDef(defFolderPath, "ReadAreaNameFile", Me.Settings.ZoneNameSetting.AreaNames)
                            ReadZoneNameDef(defFolderPath, "ReadAnbunNameFile", Me.Settings.ZoneNameSetting.MonthlyReportTenants)
                    End Select
                Case SystemTypes.TouchScreen0Series
                    ReadReportDef(defFolderPath)
                    ReadReportDefMonthly(defFolderPath)
                    ReadSummerTimeDef(defFolderPath)
                    ReadZoneNameDef(defFolderPath, "ReadFloorNameFile", Me.Settings.ZoneNameSetting.FloorNames)
                    ReadZoneNameDef(defFolderPath, "ReadTenantNameFile", Me.Settings.ZoneNameSetting.TenantNames)
                    ReadZoneNameDef(defFolderPath, "ReadAreaNameFile", Me.Settings.ZoneNameSetting.AreaNames)
                    ReadZoneNameDef(defFolderPath, "ReadAnbunNameFile", Me.Settings.ZoneNameSetting.MonthlyReportTenants)
                Case SystemTypes.TouchScreen128, SystemTypes.TouchScreen
                    ReadReportDefBinary(defFolderPath)
                    ReadZoneNameDef(defFolderPath, "ReadFloorNameFile", Me.Settings.ZoneNameSetting.FloorNames)
                    ReadZoneNameDef(defFolderPath, "ReadTenantNameFile", Me.Settings.ZoneNameSetting.TenantNames)
                    ReadZoneNameDef(defFolderPath, "ReadAreaNameFile", Me.Settings.ZoneNameSetting.AreaNames)
                    ReadZoneNameDef(defFolderPath, "ReadAnbunNameFile", Me.Settings.ZoneNameSetting.MonthlyReportTenants)
                    ' The binary model reads the summer time file only when its defaults ask for
                    ' it; the text series read it unconditionally.
                    If SystemDefault.CorrectSummerTime Then
                        ReadSummerTimeDef(defFolderPath)
                    End If
            End Select
        End Sub

        ''' <summary>
        ''' 儿铘狍痨轸弩
        ''' </summary>
        ''' <param name="defFolderPath"></param>
        ''' <remarks></remarks>
        Private Sub ReadReportDef(ByVal defFolderPath As String)

            Const isText As Boolean = True

            ' GetTemplate is called without a null check, so the named template must exist in the
            ' loaded collection.
            Dim reportTemplate As TemplateEntity = TemplateCollection.GetTemplate("ReadReportFile")

            reportTemplate.Items.Sort()

            Dim filePath As String = Path.Combine(defFolderPath, reportTemplate.FileName)

            ' There is no existence check, so a missing definition file surfaces as an exception
            ' from the StreamReader.
            Using sr As New StreamReader(filePath, reportTemplate.Encoding)
                While Not sr.EndOfStream

                    Dim line As String

                    line = sr.ReadLine()

                    ' A line starting with the template's comment marker is skipped whole.
                    If line.StartsWith(reportTemplate.LineComment) Then
                        Continue While
                    End If

                    'get one line by template separator 
                    Dim temps() As String = line.Split(Convert.ToChar(reportTemplate.Separator))
                    If temps.Length = 0 Then
                        Continue While
                    End If

                    ' The expected field count comes from splitting the template's Line value by
                    ' the same separator; a template "a,b,c" admits only three-field lines.
                    If reportTemplate.GetTemplate(FormatAreas.Line).Value.Split(Convert.ToChar(reportTemplate.Separator)).Length <> temps.Length Then
                        Continue While
                    End If

                    ' Each accepted line writes straight into SystemSetting, so a later line
                    ' overwrites values set by an earlier one.
                    For index As Integer = 0 To temps.Length - 1
                        Dim format As FormatEntity = reportTemplate.Items.GetFormat(FormatAreas.Item, index.ToString())
                        If format Is Nothing Then
                            Continue For
                        End If

                        ' Comparing the constant True with Equals is simply a test that the format
                        ' names DailyReport.
                        If isText = format.Value.Equals("DailyReport", StringComparison.OrdinalIgnoreCase) Then
                            'For the daily report, alone processing
                            Settings.SystemSetting.DailyReport = DateTime.Parse(temps(index), CultureInfo.InvariantCulture.DateTimeFormat)
                        Else
                            ' Every other field is set by reflection on the property named by the
                            ' format value, after conversion to the format's declared type.
                            ReflectionUtils.SetPropertyValue(format.Value, Settings.SystemSetting, ConvertValueInvariant(temps(index), format.Type))
                        End If

                    Next
                End While
            End Using
        End Sub


        ''' <summary>
        ''' 儿钺礤入轸弩
        ''' </summary>
        ''' <param name="defFolderPath"></param>
        Private Sub ReadReportDefMonthly(ByVal defFolderPath As String)

            Const isText As Boolean = True

            Dim reportTemplate As TemplateEntity = TemplateCollection.GetTemplate("ReadReportMonthly")

            reportTemplate.Items.Sort()

            ' Clearing first keeps repeated reads from piling up entries.
            Settings.SystemSetting.MonthlyMeterReadings.Clear()
            Dim filePath As String = Path.Combine(defFolderPath, reportTemplate.FileName)

            Using sr As New StreamReader(filePath, reportTemplate.Encoding)
                While Not sr.EndOfStream

                    Dim line As String

                    line = sr.ReadLine()

                    If line.StartsWith(reportTemplate.LineComment) Then
                        Continue While
                    End If

                    'get one line by template separator 
                    Dim temps() As String = line.Split(Convert.ToChar(reportTemplate.Separator))
                    If temps.Length = 0 Then
                        Continue While
                    End If

                    If reportTemplate.GetTemplate(FormatAreas.Line).Value.Split(Convert.ToChar(reportTemplate.Separator)).Length <> temps.Length Then
                        Continue While
                    End If

                    ' One reading per accepted line; it is added even when some of its fields had
                    ' no format.
                    Dim item As New MonthlyMeterReadingEntity()

                    For index As Integer = 0 To temps.Length - 1
                        Dim format As FormatEntity = reportTemplate.Items.GetFormat(FormatAreas.Item, index.ToString())
                        If format Is Nothing Then
                            Continue For
                        End If

                        ' YearMonth is parsed separately with the invariant date format; a value
                        ' that fails to parse throws.
                        If isText = format.Value.Equals("YearMonth", StringComparison.OrdinalIgnoreCase) Then
                            item.YearMonth = DateTime.Parse(temps(index), CultureInfo.InvariantCulture.DateTimeFormat)
                        Else
                            ReflectionUtils.SetPropertyValue(format.Value, item, ConvertValueInvariant(temps(index), format.Type))
                        End If

                    Next
                    Settings.SystemSetting.MonthlyMeterReadings.Add(item)
                End While

            End Using
        End Sub

        ''' <summary>
        ''' 儿丞忏句镱厣枘轸弩
        ''' </summary>
        ''' <param name="defFolderPath"></param>
        ''' <remarks></remarks>
        Private Sub ReadSummerTimeDef(ByVal defFolderPath As String)

            Const isText As Boolean = True
            Dim reportTemplate As TemplateEntity = TemplateCollection.GetTemplate("ReadSummerTimeFile")

            reportTemplate.Items.Sort()

            Dim filePath As String = Path.Combine(defFolderPath, reportTemplate.FileName)

            Using sr As New StreamReader(filePath, reportTemplate.Encoding)
                While Not sr.EndOfStream

                    Dim line As String

                    line = sr.ReadLine()

                    If line.StartsWith(reportTemplate.LineComment) Then
                        Continue While
                    End If

                    'get one line by template separator 
                    Dim temps() As String = line.Split(Convert.ToChar(reportTemplate.Separator))
                    If temps.Length = 0 Then
                        Continue While
                    End If

                    If reportTemplate.GetTemplate(FormatAreas.Line).Value.Split(Convert.ToChar(reportTemplate.Separator)).Length <> temps.Length Then
                        Continue While
                    End If

                    For index As Integer = 0 To temps.Length - 1
                        Dim format As FormatEntity = reportTemplate.Items.GetFormat(FormatAreas.Item, index.ToString())
                        If format Is Nothing Then
                            Continue For
                        End If

                        If isText = format.Value.Equals("AllowedSummerTime", StringComparison.OrdinalIgnoreCase) Then
                            ' The field is converted with CInt and cast to Permissions, so it must
                            ' be integer text; anything else throws.
                            Settings.SystemSetting.AllowedSummerTime = CType(CInt(temps(index)), Permissions)
                        Else
                            ReflectionUtils.SetPropertyValue(format.Value, Settings.SystemSetting, ConvertValueInvariant(temps(index), format.Type))
                        End If

                    Next
                End While
            End Using
        End Sub

        ''' <summary>
        ''' 儿镶祜铢轸弩
        ''' </summary>
        ''' <param name="defFolderPath"></param>
        ''' <remarks></remarks>
        Private Sub ReadZoneNameDef(ByVal defFolderPath As String, ByVal sourceType As String, ByVal zoneNames As ZoneNameCollection)

            Dim reportTemplate As TemplateEntity = TemplateCollection.GetTemplate(sourceType)

            reportTemplate.Items.Sort()

            Dim filePath As String = Path.Combine(defFolderPath, reportTemplate.FileName)

            Using sr As New StreamReader(filePath, reportTemplate.Encoding)
                While Not sr.EndOfStream

                    Dim line As String

                    line = sr.ReadLine()

                    If line.StartsWith(reportTemplate.LineComment) Then
                        Continue While
                    End If

                    'get one line by template separator 
                    Dim temps() As String = line.Split(Convert.ToChar(reportTemplate.Separator))
                    If temps.Length = 0 Then
                        Continue While
                    End If

                    If reportTemplate.GetTemplate(FormatAreas.Line).Value.Split(Convert.ToChar(reportTemplate.Separator)).Length <> temps.Length Then
                        Continue While
                    End If

                    ' Reset per line, so a line without a parsable No column targets zone 0. The
                    ' lookup relies on the No column coming before Name in index order.
                    Dim tempNo As Integer = 0
                    For index As Integer = 0 To temps.Length - 1
                        Dim format As FormatEntity = reportTemplate.Items.GetFormat(FormatAreas.Item, index.ToString())
                        If format Is Nothing Then
                            Continue For
                        End If
                        Select Case True
                            Case format.Value.Equals("No", StringComparison.OrdinalIgnoreCase)
                                ' A failed parse leaves tempNo at 0, since TryParse writes 0 on
                                ' failure.
                                Integer.TryParse(temps(index), tempNo)

                            Case format.Value.Equals("Name", StringComparison.OrdinalIgnoreCase)
                                ' Numbers with no existing entity are ignored, so this only
                                ' renames zones already in the collection.
                                Dim entity As ZoneNameEntity = zoneNames.GetEntity(tempNo)
                                If Not entity Is Nothing Then
                                    entity.Name = temps(index)
                                End If
                        End Select
                    Next
                End While

            End Using
        End Sub

        ''' <summary>
        '''  负荷管理数据表
        ''' </summary>
        ''' <param name="defFolderPath"></param>
        ''' <remarks></remarks>
        Private Sub ReadReportDefBinary(ByVal defFolderPath As String)

            Dim reportTemplate As TemplateEntity = TemplateCollection.GetTemplate("ReadReportBinary")

            reportTemplate.Items.Sort()

            Dim filePath As String = Path.Combine(defFolderPath, reportTemplate.FileName)
            Dim datas() As Byte
            ' A missing file throws FileNotFoundException. The template's Items value is
            ' the number of bytes to read, but ReadBytes returns fewer when the file is shorter,
            ' and the indexing below needs at least 51 bytes.
            Using reader As New BinaryReader(New FileStream(filePath, FileMode.Open, FileAccess.Read), reportTemplate.Encoding)
                ' The byte count to read is the template's Line value, parsed as an integer.
                datas = reader.ReadBytes(Int32.Parse(reportTemplate.GetTemplate(FormatAreas.Line).Value))
            End Using

            ' Bytes 0 and 1 are formatted as hour and minute, so 8 and 30 give "8:30".
            Dim strTime As String = String.Format("{0}:{1}", datas(0), datas(1))
            ' The property is passed ByRef, so it is copied back; on a failed parse TryParse
            ' writes DateTime.MinValue into DailyReport.
            DateTime.TryParse(strTime, CultureInfo.InvariantCulture.DateTimeFormat, DateTimeStyles.None, Settings.SystemSetting.DailyReport)

            Settings.SystemSetting.MonthlyReport = datas(2)

            Settings.SystemSetting.MonthlyMeterReadings.Clear()
            Dim monthReading As MonthlyMeterReadingEntity
            ' Month n uses four bytes starting at 4n-1: year low byte, year high byte, first day,
            ' second day. Month 12 therefore ends at byte 50.
            For index As Integer = 1 To 12
                ' A year of zero in both bytes marks an unused month, which is skipped.
                If datas(index * 4) = 0 AndAlso datas(index * 4 - 1) = 0 Then
                    Continue For
                End If
                monthReading = New MonthlyMeterReadingEntity()
                ' The year is little-endian: low 232 and high 7 give 7*256+232 = 2024. The month
                ' comes from the loop index, not from the file.
                monthReading.YearMonth = New DateTime(datas(index * 4) * 256 + datas(index * 4 - 1), index, 1)
                monthReading.FirstDay = datas(index * 4 + 1)
                monthReading.SecondDay = datas(index * 4 + 2)
                Settings.SystemSetting.MonthlyMeterReadings.Add(monthReading)
            Next
        End Sub

        ''' <summary>
        ''' Object 客组 Invariant 巍
        ''' </summary>
        ''' <param name="parameter">Object</param>
        ''' <param name="type">客组</param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Private Function ConvertValueInvariant(ByVal parameter As Object, ByVal type As String) As Object

            ' Nothing is returned for an unknown type name, and also when type itself is Nothing,
            ' since the Equals call then throws inside the Try.
            Dim result As Object = Nothing
            Try
                Select Case True
                    Case type.Equals("BOOLEAN", StringComparison.InvariantCultureIgnoreCase)
                        ' Each branch sets a default before converting. If the conversion throws,
                        ' the assignment never happens, so the caller gets that default: "abc" as
                        ' INTEGER returns 0.
                        result = False
                        result = Convert.ToBoolean(parameter, CultureInfo.InvariantCulture)
                    Case type.Equals("INTEGER", StringComparison.InvariantCultureIgnoreCase)
                        result = 0
                        result = Convert.ToInt32(parameter, CultureInfo.InvariantCulture)
                    Case type.Equals("LONG", StringComparison.InvariantCultureIgnoreCase)
                        result = 0L
                        result = Convert.ToInt64(parameter, CultureInfo.InvariantCulture)
                    Case type.Equals("SINGLE", StringComparison.InvariantCultureIgnoreCase)
                        result = 0.0F
                        result = Convert.ToSingle(parameter, CultureInfo.InvariantCulture)
                    Case type.Equals("DOUBLE", StringComparison.InvariantCultureIgnoreCase)
                        result = 0.0
                        result = Convert.ToDouble(parameter, CultureInfo.InvariantCulture)
                    Case type.Equals("DATETIME", StringComparison.InvariantCultureIgnoreCase)
                        result = DateTime.MinValue
                        result = Convert.ToDateTime(parameter, CultureInfo.InvariantCulture)
                    Case type.Equals("STRING", StringComparison.InvariantCultureIgnoreCase)
                        result = String.Empty
                        result = parameter.ToString()
                End Select
            Catch ex As Exception
                ' Conversion errors are traced and swallowed, so a bad field never stops the read
                ' of the rest of the file.
                Midarel.Common.Trace.Write(ex)
            End Try

            Return result

        End Function
    End Class

End Namespace
