' Generates a folder of controller configuration files, one per template in TemplateCollection, by
' dispatching on the template's file extension and then on the prefix of its SourceType to a
' writer that fills the template from Settings and EquipmentEntity data. Most writers follow one
' pattern: set the shared Encoding property, write the Header and Type areas, then for each record
' split the Line area on "{" into slots, resolve each slot from its numbered Body entry,
' post-process it with ManufactureParameter and GlobalizeParameter, and write String.Format of the
' Line with the two-character sequence \t turned into CRLF, followed by the Footer. Other writers
' copy a source file, fill a source file used as a format string, or build hex-coded package text
' per gateway. Encoding lives on the instance, so each writer sets it from its own template before
' opening its stream. The helpers at the end build the interface, demand and power-meter lines
' those writers use.
Option Explicit On

Imports System.IO
Imports Midarel.Common
Imports Midarel.Entity
Imports Midarel.SFC.Common
Imports Midarel.SFC.Utility
Imports Midarel.SFC.Sheets
Imports Midarel.SFC.Entity
Imports System.Text

Namespace Manager

    ''' <summary>
    ''' Touch Screen File Manager
    ''' </summary>
    ''' <remarks></remarks>
    Public Class TouchScreenFileManager
        Inherits AbstractFileManager

        ''' <summary>Costructor</summary>
        Public Sub New(ByVal settings As Midarel.Entity.Settings, ByVal equipmentEntity As EquipmentEntity, ByVal templateCollection As TemplateCollection)
            ' The class declares no fields of its own; every writer below reads Settings,
            ' EquipmentEntity and TemplateCollection through the base members filled by this call.
            MyBase.New(settings, equipmentEntity, templateCollection)
        End Sub

        ''' <summary>
        ''' Output files.
        ''' </summary>
        ''' <param name="folder">Output folder</param>
        ''' <remarks></remarks>
        Public Overrides Sub OutputFiles(ByVal folder As String)
            ' Templates are handled in collection order, and each target path is the folder and
            ' the template FileName joined with a backslash, so folder "out" and "A.DEF" give
            ' "out\A.DEF".
            For Each template As TemplateEntity In Me.TemplateCollection.Items
                ' The extension is lower-cased before matching, so ".DEF" and ".def" are treated
                ' alike; any other extension, or none, produces no file for that template.
                Select Case IO.Path.GetExtension(template.FileName).ToLowerInvariant()
                    Case ".def"
                        Me.OutputDefFile(String.Format("{0}\{1}", folder, template.FileName), template)
                    Case ".txt"
                        Me.OutputTxtFile(String.Format("{0}\{1}", folder, template.FileName), template)
                    Case ".xml"
                        Me.OutputXmlFile(String.Format("{0}\{1}", folder, template.FileName), template)
                    Case ".prm"
                        Me.OutputPrmFile(String.Format("{0}\{1}", folder, template.FileName), template)
                End Select
            Next
        End Sub

        ''' <summary>
        ''' Output Def File
        ''' </summary>
        ''' <param name="filePath"></param>
        ''' <param name="template"></param>
        ''' <remarks></remarks>
        Private Sub OutputDefFile(ByVal filePath As String, ByVal template As TemplateEntity)
            ' SourceType can carry options after a comma, such as "indoor,parentonly", so only its
            ' leading word is tested, ignoring case. The first matching branch wins and a
            ' SourceType that matches no branch writes nothing.
            If template.SourceType.StartsWith("setting", StringComparison.InvariantCultureIgnoreCase) Then
                Me.OutputDefSettingFile(filePath, template)
            ElseIf template.SourceType.StartsWith("indoor", StringComparison.InvariantCultureIgnoreCase) Then
                Me.OutputDefIndoorFile(filePath, template)
            ElseIf template.SourceType.StartsWith("outdoor", StringComparison.InvariantCultureIgnoreCase) Then
                Me.OutputDefOutdoorFile(filePath, template)
            ElseIf template.SourceType.StartsWith("interface", StringComparison.InvariantCultureIgnoreCase) Then
                Me.OutputDefInterfaceFile(filePath, template)
            ElseIf template.SourceType.StartsWith("enhancedinterface", StringComparison.InvariantCultureIgnoreCase) Then
                Me.OutputDefEnhancedInterfaceFile(filePath, template)
            ElseIf template.SourceType.StartsWith("owner", StringComparison.InvariantCultureIgnoreCase) Then
                Me.OutputDefOwnerFile(filePath, template)
            ElseIf template.SourceType.StartsWith("copy", StringComparison.InvariantCultureIgnoreCase) Then
                Me.OutputDefCopyFile(filePath, template)
            ElseIf template.SourceType.StartsWith("selectcopy", StringComparison.InvariantCultureIgnoreCase) Then
                Me.OutputDefSelectCopyFile(filePath, template)
            ElseIf template.SourceType.StartsWith("version", StringComparison.InvariantCultureIgnoreCase) Then
                Me.OutputDefVersionFile(filePath, template)
            ElseIf template.SourceType.StartsWith("defno", StringComparison.InvariantCultureIgnoreCase) Then
                Me.OutputDefNoFile(filePath, template)
            ElseIf template.SourceType.StartsWith("externalio", StringComparison.InvariantCultureIgnoreCase) Then
                Me.OutputDefExternalDigitalIOFile(filePath, template)
            ElseIf template.SourceType.StartsWith("simplemodeoutdoor", StringComparison.InvariantCultureIgnoreCase) Then
                ' For simplemodeoutdoor, NotAllowed keeps the ordinary outdoor writer; any other
                ' permission value switches to the writer that builds outdoor rows from the
                ' simple-setting indoor list.
                If Me.Settings.SystemSetting.SimpleSettingMode = Permissions.NotAllowed Then
                    Me.OutputDefOutdoorFile(filePath, template)
                Else
                    Me.OutputSimpleSettingOutdoorFile(filePath, template)
                End If
            End If
        End Sub

        ''' <summary>
        ''' Output Txt file
        ''' </summary>
        ''' <param name="filePath"></param>
        ''' <param name="template"></param>
        ''' <remarks></remarks>
        Private Sub OutputTxtFile(ByVal filePath As String, ByVal template As TemplateEntity)
            ' Apparatus and epcpackage files are built per gateway only for the 0-series system
            ' type; every other type writes one file for server index 0.
            If template.SourceType.StartsWith("apparatus", StringComparison.InvariantCultureIgnoreCase) Then
                If Me.Settings.SystemType = SystemTypes.TouchScreen0Series Then
                    ' serverNo is zero-based but the path placeholder gets the 1-based number:
                    ' GatewayCount 2 gives two files, one with "(localServerNo)" replaced by 1
                    ' (serverNo 0) and one by 2 (serverNo 1). GatewayCount 0 writes no file at
                    ' all.
                    For serverNo As Integer = 0 To Me.Settings.SystemSetting.GatewayCount - 1
                        Dim outputPath As String = filePath.Replace("(localServerNo)", (serverNo + 1).ToString())
                        Me.OutputTxtApparatusFile(outputPath, template, serverNo)
                    Next
                Else
                    Me.OutputTxtApparatusFile(filePath, template, 0)
                End If
            ElseIf template.SourceType.StartsWith("epcpackage", StringComparison.InvariantCultureIgnoreCase) Then
                If Me.Settings.SystemType = SystemTypes.TouchScreen0Series Then
                    For serverNo As Integer = 0 To Me.Settings.SystemSetting.GatewayCount - 1
                        Dim outputPath As String = filePath.Replace("(localServerNo)", (serverNo + 1).ToString())
                        Me.OutputTxtEpcPackage(outputPath, template, serverNo)
                    Next
                Else
                    Me.OutputTxtEpcPackage(filePath, template, 0)
                End If
            ElseIf template.SourceType.StartsWith("outdoor", StringComparison.InvariantCultureIgnoreCase) Then
                ' Text files of the outdoor, interface and owner kinds reuse the DEF writers; only
                ' the extension in the target path differs.
                Me.OutputDefOutdoorFile(filePath, template)
            ElseIf template.SourceType.StartsWith("interface", StringComparison.InvariantCultureIgnoreCase) Then
                Me.OutputDefInterfaceFile(filePath, template)
            ElseIf template.SourceType.StartsWith("owner", StringComparison.InvariantCultureIgnoreCase) Then
                Me.OutputDefOwnerFile(filePath, template)
            End If
        End Sub

        ''' <summary>
        ''' Output Xml file
        ''' </summary>
        ''' <param name="filePath"></param>
        ''' <param name="template"></param>
        ''' <remarks></remarks>
        Private Sub OutputXmlFile(ByVal filePath As String, ByVal template As TemplateEntity)
            If template.SourceType.StartsWith("setting", StringComparison.InvariantCultureIgnoreCase) Then
                OutputDefSettingFile(filePath, template)
            ElseIf template.SourceType.StartsWith("FixedFileWithCheck", StringComparison.InvariantCultureIgnoreCase) Then
                ' FixedFileWithCheck templates produce output only for the TouchScreen system
                ' type; for other types the template is skipped without creating a file.
                If Me.Settings.SystemType = SystemTypes.TouchScreen Then
                    Me.OutputFixedFileWithCheckSetting(filePath, template)
                End If
            ElseIf template.SourceType.StartsWith("ReplaceCopy", StringComparison.InvariantCultureIgnoreCase) Then
                Me.OutputReplaceCopyFile(filePath, template)
            End If
        End Sub

        ''' <summary>
        ''' Output prm file
        ''' </summary>
        ''' <param name="filePath"></param>
        ''' <param name="template"></param>
        ''' <remarks></remarks>
        Private Sub OutputPrmFile(ByVal filePath As String, ByVal template As TemplateEntity)
            ' For .prm files "replacecopy" fills a source file with setting values, while "copy"
            ' copies the source file unchanged.
            If template.SourceType.StartsWith("replacecopy", StringComparison.InvariantCultureIgnoreCase) Then
                Me.OutputReplaceCopyFile(filePath, template)
            ElseIf template.SourceType.StartsWith("copy", StringComparison.InvariantCultureIgnoreCase) Then
                Me.OutputDefCopyFile(filePath, template)
            End If
        End Sub

        ''' <summary>
        ''' Output Def Setting File
        ''' </summary>
        ''' <param name="filePath"></param>
        ''' <param name="template"></param>
        ''' <remarks></remarks>
        Private Sub OutputDefSettingFile(ByVal filePath As String, ByVal template As TemplateEntity)

            ' isTitleRead is never reassigned, so the two later tests that compare it with an
            ' Equals result reduce to that Equals result alone.
            Dim isTitleRead As Boolean = True

            ' A UTF-8 template encoding is swapped for UTF8Encoding(False) so StreamWriter writes
            ' no byte-order mark; any other encoding is used as given. The shared Encoding
            ' property must be set here, before the writer is opened, because the writer reads it
            ' at construction.
            Me.Encoding = template.Encoding
            If TypeOf Me.Encoding Is UTF8Encoding Then
                Me.Encoding = New UTF8Encoding(False)
            End If

            ' The "(no)" part of this file name is replaced by the ControllerNo property of
            ' SystemSetting, read by reflection; if that property does not exist the number is
            ' empty. A controller number of 3 yields "CONT_no3.DEF".
            If filePath.IndexOf("CONT_no(no).DEF") >= 0 Then
                Dim controllerNo As String = String.Empty
                Dim info As Reflection.PropertyInfo = GetType(SystemSetting).GetProperty("ControllerNo")
                If Not info Is Nothing Then
                    controllerNo = CStr(info.GetValue(Me.Settings.SystemSetting, Nothing))
                End If
                filePath = filePath.Replace("CONT_no(no).DEF", String.Format("CONT_no{0}.DEF", controllerNo))

                ' Delete CONT_no0*.def file
                For Each removeFile As String In Directory.GetFiles(Path.GetDirectoryName(filePath), "CONT_no*.DEF")
                    ' Every file matching CONT_no*.DEF in the target folder is deleted first so
                    ' that only the current controller's file remains. This runs before
                    ' CheckAllowOutput, so when output is not allowed the folder ends with no
                    ' CONT_no file at all.
                    IO.File.Delete(removeFile)
                Next
            End If

            ' CheckAllowOutput is given the template's Value area; a False result returns before
            ' the writer is created, so no file is written or truncated.
            Dim isAllowOutput As Boolean = Me.CheckAllowOutput(template.GetTemplate(FormatAreas.Value))
            If Not isAllowOutput Then Exit Sub

            ' The writer overwrites any existing file. Each Exit Sub inside the Using block still
            ' disposes the writer, so what was written before the exit is flushed to disk.
            Using writer As New StreamWriter(filePath, False, Me.Encoding)
                writer.Write(template.GetTemplateValue(FormatAreas.Header, "-1"))    '''' Write Note.
                writer.Write(template.GetTemplateValue(FormatAreas.Type, "-1"))    '''' Write Information.

                ' Without Settings the file keeps only the Header and Type areas already written.
                If Me.Settings Is Nothing Then Exit Sub
                '''' Get current system informations.
                Dim outputValue() As String = template.GetTemplateValue(FormatAreas.Line, "-1").Split("{"c)

                ' Splitting the Line on "{" gives one more slot than placeholders: "{0},{1}"
                ' becomes "", "0}," and "1}", three slots. Slot i is filled from the Body entry
                ' keyed by i; a slot without a Body entry keeps its fragment, which is harmless
                ' unless the format refers to that index.
                For i As Integer = 0 To outputValue.Length - 1
                    Dim formatInfo As FormatEntity = template.GetTemplate(FormatAreas.Body, i.ToString())
                    If Not formatInfo Is Nothing Then
                        Dim inputValue As String = formatInfo.Value
                        Dim splitValue() As String = Nothing  '''' Manufacture parameter values.
                        ' A Body value of the form "key,behavior" is split so that the key selects
                        ' the source and the behavior drives post-processing below. IndexOf must
                        ' be greater than 0, so a comma in the first position leaves the value
                        ' whole.
                        If inputValue.IndexOf(",") > 0 Then
                            splitValue = inputValue.Split(","c)
                            inputValue = splitValue(0)
                        End If
                        ' The key branches below are tested by prefix in order, so a key is
                        ' handled by the first prefix it starts with; "levelsetting" and
                        ' "levelname" therefore come before "level", and "smtpauthentication" is
                        ' distinct from "smtpaddress".
                        If String.IsNullOrEmpty(inputValue) Then
                            outputValue(i) = String.Empty
                        ElseIf inputValue.StartsWith("const", StringComparison.InvariantCultureIgnoreCase) Then
                            ' A constant is the text after the five letters of "const": "const1"
                            ' writes "1", and a bare "const" writes an empty string.
                            outputValue(i) = inputValue.Substring(5)    '''' Value of Const
                        ElseIf inputValue.StartsWith("contact", StringComparison.InvariantCultureIgnoreCase) Then '''' Value of Contractor
                            Dim contractor As String = String.Empty
                            ' Validation check if contact is not setting, default return null value.
                            Dim index As Integer = -1
                            ' The digits after "contact" give a zero-based index, so "contact2"
                            ' reads Contacts(2). Non-numeric text leaves the slot empty.
                            If Integer.TryParse(inputValue.Substring(7), index) Then
                                Dim isContain As Boolean = False
                                ' A contact line is written when any contact from the index onward
                                ' is set. With Contacts {"", "", "x"}, contact0 and contact1 each
                                ' write a blank line and contact2 writes "x", while with Contacts
                                ' {"x", "", ""} only contact0 writes, so trailing blank contacts
                                ' produce no lines.
                                For contactIndex As Integer = index To Me.Settings.SystemSetting.Contacts.Length - 1
                                    If Not String.IsNullOrEmpty(Me.Settings.SystemSetting.Contacts(contactIndex)) Then
                                        isContain = True
                                    End If
                                Next
                                ' Index 0 is always written when every contact is empty, so the
                                ' file still gets a single blank line in that case.
                                If index = 0 AndAlso String.IsNullOrEmpty(String.Join("", Me.Settings.SystemSetting.Contacts)) Then
                                    isContain = True
                                End If
                                If isContain Then
                                    contractor = String.Format("{0}{1}", _
                                                        Me.Settings.SystemSetting.Contacts(index), _
                                                        vbCrLf)
                                End If
                            End If
                            outputValue(i) = contractor
                        ElseIf inputValue.StartsWith("controllerno", StringComparison.InvariantCultureIgnoreCase) Then
                            ' The controller number is run through Convert.ToInt32 and written as
                            ' plain integer text.
                            outputValue(i) = Convert.ToInt32(Me.Settings.SystemSetting.ControllerNo).ToString()
                        ElseIf inputValue.StartsWith("blockname", StringComparison.InvariantCultureIgnoreCase) Then
                            ' Block names come from the FloorNames list with a fixed column count
                            ' of 2, one "No,Name,2" line per entry, each ending in CRLF.
                            Dim sumValue As String = String.Empty
                            For Each zoneNameInfo As ZoneNameEntity In Me.Settings.ZoneNameSetting.FloorNames
                                sumValue = String.Format("{0}{1},{2},{3}{4}", sumValue, _
                                                                   zoneNameInfo.No, _
                                                                   zoneNameInfo.Name, 2, _
                                                                   vbCrLf)
                            Next
                            outputValue(i) = sumValue
                        ElseIf inputValue.StartsWith("floorname", StringComparison.InvariantCultureIgnoreCase) Then   ' No.01,05-1〜
                            Dim sumValue As String = String.Empty
                            ' The column count defaults to "2" and is replaced by the first
                            ' SubValue when one exists, so floor No 1 named "F1" with SubValue "4"
                            ' writes "1,F1,4".
                            Dim columnCount As String = "2"
                            If formatInfo.SubValue.Count > 0 Then
                                columnCount = formatInfo.SubValue(0)
                            End If
                            For Each zoneNameInfo As ZoneNameEntity In Me.Settings.ZoneNameSetting.FloorNames
                                sumValue = String.Format("{0}{1},{2},{3}{4}", sumValue, _
                                                               zoneNameInfo.No, _
                                                               zoneNameInfo.Name, columnCount, _
                                                               vbCrLf)
                            Next
                            outputValue(i) = sumValue
                        ElseIf inputValue.StartsWith("tenantname", StringComparison.InvariantCultureIgnoreCase) Then  ' No.01,05-2〜
                            ' Same layout as the floor names, built from TenantNames.
                            Dim sumValue As String = String.Empty
                            Dim columnCount As String = "2"
                            If formatInfo.SubValue.Count > 0 Then
                                columnCount = formatInfo.SubValue(0)
                            End If
                            For Each zoneNameInfo As ZoneNameEntity In Me.Settings.ZoneNameSetting.TenantNames
                                sumValue = String.Format("{0}{1},{2},{3}{4}", sumValue, _
                                                               zoneNameInfo.No, _
                                                               zoneNameInfo.Name, columnCount, _
                                                               vbCrLf)
                            Next
                            outputValue(i) = sumValue
                        ElseIf inputValue.StartsWith("areaname", StringComparison.InvariantCultureIgnoreCase) Then ' No.01,05-3〜
                            ' Same layout again, built from AreaNames.
                            Dim sumValue As String = String.Empty
                            Dim columnCount As String = "2"
                            If (formatInfo.SubValue.Count > 0) Then
                                columnCount = formatInfo.SubValue(0)
                            End If
                            For Each zoneNameInfo As ZoneNameEntity In Me.Settings.ZoneNameSetting.AreaNames
                                sumValue = String.Format("{0}{1},{2},{3}{4}", sumValue, _
                                                         zoneNameInfo.No, _
                                                         zoneNameInfo.Name, columnCount, _
                                                         vbCrLf)
                            Next
                            outputValue(i) = sumValue
                        ElseIf inputValue.StartsWith("anbunname", StringComparison.InvariantCultureIgnoreCase) Then '名称No.01,13-2〜( No、案分種別)
                            ' Monthly report tenants use their TallyClassification, converted to
                            ' an integer, as the third column instead of a column count.
                            Dim sumValue As String = String.Empty
                            For Each zoneNameInfo As ZoneNameEntity In Me.Settings.ZoneNameSetting.MonthlyReportTenants
                                sumValue = String.Format("{0}{1},{2},{3}{4}", _
                                                         sumValue, _
                                                         zoneNameInfo.No, _
                                                         zoneNameInfo.Name, _
                                                         Convert.ToInt32(zoneNameInfo.TallyClassification), _
                                                         vbCrLf)

                            Next
                            outputValue(i) = sumValue
                        ElseIf inputValue.StartsWith("anbunmap", StringComparison.InvariantCultureIgnoreCase) Then
                            ' テナントNo.とそれに属している案分テナントが指定している親テナントNo.が入るファイル
                            Dim sumValue As String = String.Empty
                            ' Each tenant line starts with "No," and is followed by its
                            ' MonthlyReportTenantNo only when a monthly report tenant with that No
                            ' exists: tenant 4 linked to existing tenant 2 writes "4,2", and an
                            ' unlinked tenant writes "4,".
                            For Each tenant As ZoneNameEntity In Me.Settings.ZoneNameSetting.TenantNames
                                sumValue = String.Format("{0}{1},", sumValue, tenant.No.ToString())
                                '案分からループして、同じなら Tabl No
                                For Each monthlyTenant As ZoneNameEntity In Me.Settings.ZoneNameSetting.MonthlyReportTenants
                                    If tenant.MonthlyReportTenantNo = monthlyTenant.No Then
                                        sumValue = String.Format("{0}{1}", sumValue, monthlyTenant.No.ToString())
                                        Exit For
                                    End If
                                Next
                                sumValue = String.Format("{0}{1}", sumValue, vbCrLf)
                            Next
                            outputValue(i) = sumValue
                        ElseIf inputValue.StartsWith("contipaddress", StringComparison.InvariantCultureIgnoreCase) Then
                            Dim controllerInfo As ServerSetting = Me.Settings.ControllerSetting
                            ' The controller address comes from ControllerSetting and has no CRLF
                            ' appended, unlike the localserver lines.
                            outputValue(i) = controllerInfo.IPAddress.ToString()
                        ElseIf inputValue.StartsWith("localserver", StringComparison.InvariantCultureIgnoreCase) Then
                            ' This key fills consecutive slots starting at i, up to the last slot,
                            ' one "n,address" line per gateway with n counted from 1, and empties
                            ' slots past GatewayCount. A Body entry at a later index is visited
                            ' afterwards and overwrites its slot.
                            For iServer As Integer = 0 To Math.Min(outputValue.Length - 2, outputValue.Length - 1 - i)
                                outputValue(i + iServer) = String.Empty
                                If Me.Settings.SystemSetting.GatewayCount >= iServer + 1 Then
                                    Dim gateway As ServerSetting = Me.Settings.IntelligentServerSettings(iServer)
                                    outputValue(i + iServer) = String.Format("{0},{1}{2}", iServer + 1, gateway.IPAddress, vbCrLf)
                                End If
                            Next
                        ElseIf inputValue.StartsWith("ioipaddress", StringComparison.InvariantCultureIgnoreCase) Then
                            ' Only the first IO kit's address is written, and only when at least
                            ' one kit is configured.
                            If Me.Settings.SystemSetting.IOKitCount > 0 Then
                                outputValue(i) = Me.Settings.IOKitSettings(0).IPAddress
                            End If
                        ElseIf inputValue.StartsWith("server", StringComparison.InvariantCultureIgnoreCase) Then
                            ' A key such as "server1ipaddress" loses "server", the next single
                            ' digit is the 1-based server number and the remainder is the property
                            ' name, so this reads IPAddress from IntelligentServerSettings(0).
                            ' Only one digit is read, so servers 1 to 9 can be addressed.
                            inputValue = inputValue.Substring(6)
                            Dim serverIndex As Integer = Integer.Parse(inputValue.Substring(0, 1))
                            inputValue = inputValue.Substring(1)
                            ' A server number above GatewayCount gives an empty slot, except that
                            ' server 1's address falls back to ControllerSetting, so a system with
                            ' no gateways still writes the controller's address for
                            ' "server1ipaddress".
                            If serverIndex > Me.Settings.SystemSetting.GatewayCount Then
                                If ((serverIndex = 1) AndAlso inputValue.StartsWith("ipaddress", StringComparison.InvariantCultureIgnoreCase)) Then
                                    outputValue(i) = VALRIVIA.Framework.Util.ReflectionUtils.GetPropertyValue(inputValue, Me.Settings.ControllerSetting).ToString()
                                Else
                                    outputValue(i) = String.Empty
                                End If
                            Else
                                outputValue(i) = VALRIVIA.Framework.Util.ReflectionUtils.GetPropertyValue(inputValue, Settings.IntelligentServerSettings(serverIndex - 1)).ToString()
                            End If
                        ElseIf inputValue.StartsWith("levelsetting", StringComparison.InvariantCultureIgnoreCase) Then
                            inputValue = inputValue.Substring(12)
                            ' The text after "levelsetting" names a property of LevelSetting, read
                            ' by reflection.
                            outputValue(i) = VALRIVIA.Framework.Util.ReflectionUtils.GetPropertyValue(inputValue, Me.Settings.LevelSetting).ToString()
                        ElseIf inputValue.StartsWith("levelname", StringComparison.InvariantCultureIgnoreCase) Then
                            Dim levelName As String = String.Empty
                            ' The names of the first three levels are joined with commas, as in
                            ' "a,b,c"; Levels must have at least three entries.
                            For levelIndex As Integer = 0 To 2
                                levelName = String.Format("{0}{1}", levelName, Settings.LevelSetting.Levels(levelIndex).Name)
                                If levelIndex < 2 Then
                                    levelName = String.Format("{0},", levelName)
                                End If
                            Next
                            outputValue(i) = levelName
                        ElseIf inputValue.StartsWith("level", StringComparison.InvariantCultureIgnoreCase) Then
                            ' The digit after "level" is used directly as a zero-based index into
                            ' LevelSetting.Items, so "level0name" reads Name from Items(0). Only
                            ' one digit is read.
                            inputValue = inputValue.Substring(5)
                            Dim levelIndex As Integer = Integer.Parse(inputValue.Substring(0, 1))
                            inputValue = inputValue.Substring(1)
                            outputValue(i) = VALRIVIA.Framework.Util.ReflectionUtils.GetPropertyValue(inputValue, Me.Settings.LevelSetting.Items(levelIndex)).ToString()
                        ElseIf inputValue.StartsWith("system", StringComparison.InvariantCultureIgnoreCase) Then
                            ' The text after "system" names a SystemSetting property. For
                            ' Contacts, the last character is taken as a one-digit array index, so
                            ' "systemContacts1" reads element 1 of that property.
                            inputValue = inputValue.Substring(6)
                            Dim arrayIndex As Integer = -1
                            If inputValue.StartsWith("contacts", StringComparison.InvariantCultureIgnoreCase) Then
                                arrayIndex = Integer.Parse(inputValue.Substring(inputValue.Length - 1))
                                inputValue = inputValue.Substring(0, inputValue.Length - 1)
                            End If
                            ' Type.GetProperty without binding flags matches the name
                            ' case-sensitively, so the text after "system" must use the property's
                            ' exact casing; an unknown name leaves the slot empty.
                            Dim info As Reflection.PropertyInfo = GetType(SystemSetting).GetProperty(inputValue)
                            If Not info Is Nothing Then
                                If arrayIndex >= 0 Then
                                    outputValue(i) = CType(info.GetValue(Me.Settings.SystemSetting, Nothing), String())(arrayIndex)
                                ElseIf inputValue.StartsWith("dailyreport", StringComparison.InvariantCultureIgnoreCase) Then ' Not use ToString(String, IFormatProvider) ref.
                                    ' DailyReport is formatted with the first SubValue as its
                                    ' pattern under the invariant culture, so a dailyreport entry
                                    ' must supply that pattern.
                                    outputValue(i) = Me.Settings.SystemSetting.DailyReport.ToString(formatInfo.SubValue(0), System.Globalization.DateTimeFormatInfo.InvariantInfo)
                                Else
                                    outputValue(i) = CType(info.GetValue(Me.Settings.SystemSetting, Nothing), String)
                                End If
                            Else
                                outputValue(i) = String.Empty
                            End If
                        ElseIf inputValue.StartsWith("smtpaddress", StringComparison.InvariantCultureIgnoreCase) Then
                            ' Every mail-related value gets a trailing CRLF so that it forms its
                            ' own line in the output.
                            outputValue(i) = String.Format("{0}{1}", Me.Settings.MailSetting.SmtpServer.IPAddress, vbCrLf)
                        ElseIf inputValue.StartsWith("smtpport", StringComparison.InvariantCultureIgnoreCase) Then
                            outputValue(i) = String.Format("{0}{1}", _
                                                           Me.Settings.MailSetting.SmtpServer.PortNumber.ToString(), _
                                                           vbCrLf)
                        ElseIf inputValue.StartsWith("sendauthentication", StringComparison.InvariantCultureIgnoreCase) Then
                            Dim setting As Integer = CType(Me.Settings.MailSetting.SendAuthentication, Integer)
                            outputValue(i) = String.Format("{0}{1}", setting.ToString(), vbCrLf)
                        ElseIf inputValue.StartsWith("popaddress", StringComparison.InvariantCultureIgnoreCase) Then
                            ' The POP server address and port are written only for
                            ' POP-before-SMTP; any other method writes an empty line in their
                            ' place.
                            Dim tmp As String = If(Me.Settings.MailSetting.SendAuthentication = SendAuthenticationMethod.PopBeforeSmtp, Me.Settings.MailSetting.Pop3Server.IPAddress, String.Empty)
                            outputValue(i) = String.Format("{0}{1}", tmp, vbCrLf)
                        ElseIf inputValue.StartsWith("popport", StringComparison.InvariantCultureIgnoreCase) Then
                            Dim tmp As String = If(Me.Settings.MailSetting.SendAuthentication = SendAuthenticationMethod.PopBeforeSmtp, Me.Settings.MailSetting.Pop3Server.PortNumber.ToString(), String.Empty)
                            outputValue(i) = String.Format("{0}{1}", tmp, vbCrLf)
                        ElseIf inputValue.StartsWith("popuserid", StringComparison.InvariantCultureIgnoreCase) Then
                            ' User ID and password are written whenever any send authentication is
                            ' chosen, and are empty lines when it is None.
                            Dim tmp As String = If(Me.Settings.MailSetting.SendAuthentication <> SendAuthenticationMethod.None, Me.Settings.MailSetting.Pop3Server.UserID, String.Empty)
                            outputValue(i) = String.Format("{0}{1}", tmp, vbCrLf)
                        ElseIf inputValue.StartsWith("poppassword", StringComparison.InvariantCultureIgnoreCase) Then
                            Dim tmp As String = If(Me.Settings.MailSetting.SendAuthentication <> SendAuthenticationMethod.None, Me.Settings.MailSetting.Pop3Server.Password, String.Empty)
                            outputValue(i) = String.Format("{0}{1}", tmp, vbCrLf)
                        ElseIf inputValue.StartsWith("mailsender", StringComparison.InvariantCultureIgnoreCase) Then
                            outputValue(i) = String.Format("{0}{1}", Me.Settings.MailSetting.Address, vbCrLf)
                        ElseIf inputValue.StartsWith("mailsubject", StringComparison.InvariantCultureIgnoreCase) Then
                            outputValue(i) = String.Format("{0}{1}", Me.Settings.MailSetting.Subject, vbCrLf)
                        ElseIf inputValue.StartsWith("mailbody", StringComparison.InvariantCultureIgnoreCase) Then
                            outputValue(i) = String.Format("{0}{1}", Me.Settings.MailSetting.Body, vbCrLf)
                        ElseIf inputValue.StartsWith("smtpauthentication", StringComparison.InvariantCultureIgnoreCase) Then
                            ' The SMTP method is written through ToString, so it comes out as the
                            ' value's text form, while popauthentication below is written as an
                            ' integer code; this is None whenever SMTP authentication is not the
                            ' chosen method.
                            Dim select1 As String = If(Me.Settings.MailSetting.SendAuthentication = SendAuthenticationMethod.SmtpAuthentication, Me.Settings.MailSetting.SmtpServer.Authentication, SmtpAuthenticationMethod.None).ToString()
                            outputValue(i) = String.Format("{0}{1}", select1, vbCrLf)
                        ElseIf inputValue.StartsWith("smtpusesecuritylayer", StringComparison.InvariantCultureIgnoreCase) Then
                            ' The connection-security setting is written as its Convert.ToInt32
                            ' value in invariant form.
                            Dim setting As Integer = Convert.ToInt32(Me.Settings.MailSetting.SmtpServer.UseConnectionSecurity)
                            outputValue(i) = String.Format("{0}{1}", setting.ToString(Globalization.CultureInfo.InvariantCulture), vbCrLf)
                        ElseIf inputValue.StartsWith("popauthentication", StringComparison.InvariantCultureIgnoreCase) Then
                            ' POP authentication and POP security are written as integer codes
                            ' only for POP-before-SMTP and as 0 otherwise.
                            Dim select1 As Integer = If(Me.Settings.MailSetting.SendAuthentication = SendAuthenticationMethod.PopBeforeSmtp, CInt(Me.Settings.MailSetting.Pop3Server.Authentication), 0)
                            outputValue(i) = String.Format("{0}{1}", select1.ToString(Globalization.CultureInfo.InvariantCulture), vbCrLf)
                        ElseIf inputValue.StartsWith("popusesecuritylayer", StringComparison.InvariantCultureIgnoreCase) Then
                            Dim select1 As Integer = If(Me.Settings.MailSetting.SendAuthentication = SendAuthenticationMethod.PopBeforeSmtp, CInt(Me.Settings.MailSetting.Pop3Server.UseConnectionSecurity), 0)
                            outputValue(i) = String.Format("{0}{1}", select1.ToString(Globalization.CultureInfo.InvariantCulture), vbCrLf)
                        End If
                        ' With a behavior after the comma, ManufactureParameter receives the
                        ' behavior name, the slot and the SubValue list; the "format" behavior
                        ' also passes the first SubValue to GlobalizeParameter as its pattern. A
                        ' slot without a behavior goes through GlobalizeParameter with its Type
                        ' alone. The same block recurs in every template writer below.
                        If splitValue IsNot Nothing AndAlso splitValue.Length > 1 Then ' Parameter values.
                            Me.ManufactureParameter(splitValue(1), outputValue(i), formatInfo.SubValue)
                            If String.Equals(splitValue(1).ToLowerInvariant(), "format") Then
                                Me.GlobalizeParameter(formatInfo.Type, outputValue(i), formatInfo.SubValue(0))
                            Else
                                Me.GlobalizeParameter(formatInfo.Type, outputValue(i))
                            End If
                        Else
                            Me.GlobalizeParameter(formatInfo.Type, outputValue(i))
                        End If
                    End If
                Next

                Dim outputs() As String
                Dim fileValue As String
                ' String.Format ignores slots the Line does not refer to. In a Visual Basic
                ' literal "\t" is a backslash and a t, not a tab, so templates mark line breaks
                ' with those two characters and this Replace turns them into CRLF.
                fileValue = String.Format(template.GetTemplateValue(FormatAreas.Line, "-1"), outputValue)
                writer.Write(fileValue.Replace("\t", vbCrLf))   '''' Write Title.
                writer.Write(template.GetTemplateValue(FormatAreas.Footer, "-1"))   '''' Write Footer.

                ' write monthly meter reading
                If isTitleRead = template.FileName.Equals("REPORT.DEF", StringComparison.InvariantCultureIgnoreCase) AndAlso Me.Settings.SystemSetting.MonthlyMeterReadings.Count > 0 Then
                    ' A second template named OutputReportMonthly supplies the layout; its Items
                    ' are sorted, its Type area is written once, and then one Line is written per
                    ' reading.
                    Dim template2 As TemplateEntity = Me.TemplateCollection.GetTemplate("OutputReportMonthly")
                    template2.Items.Sort()
                    Dim outputMonthly As String
                    writer.Write(template2.GetTemplateValue(FormatAreas.Type, "-1"))    '''' Write Information.
                    For Each monthlyItem As MonthlyMeterReadingEntity In Me.Settings.SystemSetting.MonthlyMeterReadings
                        ' The Line is split again for each reading so that values from the
                        ' previous reading never remain in the slots.
                        outputs = template2.GetTemplateValue(FormatAreas.Line, "-1").Split("{"c)
                        For i As Integer = 0 To outputs.Length - 1
                            Dim formatInfo As FormatEntity = template2.GetTemplate(FormatAreas.Body, i.ToString())
                            If formatInfo IsNot Nothing Then
                                ' YearMonth is formatted with the first SubValue as pattern under
                                ' the invariant culture; every other key is read by reflection
                                ' from the reading.
                                If isTitleRead = formatInfo.Value.Equals("YearMonth", StringComparison.InvariantCultureIgnoreCase) Then
                                    outputs(i) = monthlyItem.YearMonth.ToString(formatInfo.SubValue(0), System.Globalization.DateTimeFormatInfo.InvariantInfo)
                                Else
                                    outputs(i) = VALRIVIA.Framework.Util.ReflectionUtils.GetPropertyValue(formatInfo.Value, monthlyItem).ToString()
                                End If
                            End If
                        Next
                        outputMonthly = String.Format(template2.GetTemplateValue(FormatAreas.Line, "-1"), outputs)
                        writer.Write(outputMonthly)
                    Next
                End If
            End Using
        End Sub

        ''' <summary>
        ''' Output Def Indoor File
        ''' </summary>
        ''' <param name="filePath">Save path</param>
        ''' <param name="template">Template</param>
        ''' <remarks></remarks>
        Private Sub OutputDefIndoorFile(ByVal filePath As String, ByVal template As TemplateEntity)

            Me.Encoding = template.Encoding
            If TypeOf Me.Encoding Is UTF8Encoding Then
                Me.Encoding = New UTF8Encoding(False)
            End If

            Using writer As New StreamWriter(filePath, False, Me.Encoding)
                writer.Write(template.GetTemplateValue(FormatAreas.Header, "-1"))    '''' Write Note.
                writer.Write(template.GetTemplateValue(FormatAreas.Type, "-1"))    '''' Write Information.

                If Me.Settings Is Nothing Then Exit Sub

                ' Options after the first comma control this writer: the second item "parentonly"
                ' keeps only parent units and "external" anywhere adds digital IO equipment rows.
                ' With no comma sourceTypes stays Nothing and neither applies.
                Dim sourceTypes() As String = Nothing '''' Manufacture parameter values.
                If template.SourceType.IndexOf(",") > 0 Then
                    sourceTypes = template.SourceType.Split(","c)
                End If

                ' Units are written in the order GetIndoorList returns them.
                Dim indoors As List(Of IndoorSetting) = Me.Settings.ZoneSetting.GetIndoorList()

                For Each indoor As IndoorSetting In indoors

                    ' Only units whose FileWrite is exactly Allowed are written; the package text
                    ' writers below exclude only NotAllowed.
                    If indoor.FileWrite <> Permissions.Allowed Then
                        Continue For
                    End If

                    ' The parentonly option is recognised only as the second item of SourceType.
                    If Not sourceTypes Is Nothing AndAlso sourceTypes(1).StartsWith("parentonly", StringComparison.InvariantCultureIgnoreCase) AndAlso Not indoor.IsParent Then
                        Continue For
                    End If

                    ''''  Put out it new file.
                    Dim outputValue() As String = template.GetTemplateValue(FormatAreas.Line, "-1").Split("{"c)
                    ' Each unit starts from a fresh split of the Line so that no slot carries a
                    ' value over from the previous unit.
                    For i As Integer = 0 To outputValue.Length - 1
                        Dim formatInfo As FormatEntity = template.GetTemplate(FormatAreas.Body, i.ToString())
                        If Not formatInfo Is Nothing Then
                            Dim splitValue() As String = Nothing

                            Dim inputValue As String = formatInfo.Value
                            If inputValue.IndexOf(",") > 0 Then
                                splitValue = inputValue.Split(","c)
                                inputValue = splitValue(0)
                            End If
                            If String.IsNullOrEmpty(inputValue) Then
                                outputValue(i) = String.Empty
                            ElseIf inputValue.StartsWith("const", StringComparison.InvariantCultureIgnoreCase) Then
                                outputValue(i) = inputValue.Substring(5)
                            ElseIf inputValue.StartsWith("indoorgroupcount", StringComparison.InvariantCultureIgnoreCase) Then
                                ' GetIndoorUnitGroupCount gives 0 for non-multi units and
                                ' otherwise 1 plus the number of children on the same server.
                                outputValue(i) = GetIndoorUnitGroupCount(indoor).ToString()
                            ElseIf inputValue.StartsWith("parentid", StringComparison.InvariantCultureIgnoreCase) Then
                                ' The slot becomes a parent flag: "1" when the unit's ParentID
                                ' property reads as 0, and "0" for any other value, including one
                                ' that does not parse as an integer.
                                outputValue(i) = "0"
                                Dim parentID As Integer
                                If Integer.TryParse(VALRIVIA.Framework.Util.ReflectionUtils.GetPropertyValue(inputValue, indoor).ToString(), parentID) AndAlso parentID = 0 Then
                                    outputValue(i) = "1"
                                End If
                            ElseIf inputValue.StartsWith("indoormodel", StringComparison.InvariantCultureIgnoreCase) Then
                                ' Only "indoormodelname" produces a value, the model name looked
                                ' up by the unit's ModelType; any other suffix leaves the slot
                                ' empty.
                                inputValue = inputValue.Substring(11)
                                outputValue(i) = String.Empty
                                Dim indoorModel As IndoorModel = Me.EquipmentEntity.GetIndoorModel(indoor.ModelType)
                                If inputValue.StartsWith("name", StringComparison.InvariantCultureIgnoreCase) Then
                                    outputValue(i) = indoorModel.Name
                                End If
                            ElseIf inputValue.StartsWith("indoorcapacity", StringComparison.InvariantCultureIgnoreCase) Then
                                ' "indoorcapacitymodelname" writes the first combined model name
                                ' of the unit's capacity entry, or an empty slot when that entry
                                ' lists none.
                                inputValue = inputValue.Substring(14)
                                outputValue(i) = String.Empty
                                Dim indoorCapacity As IndoorCapacity = Me.EquipmentEntity.GetIndoorCapacity(indoor.ModelType, indoor.CapacityNo)
                                If inputValue.StartsWith("modelname", StringComparison.InvariantCultureIgnoreCase) Then
                                    If indoorCapacity.CombinedModel.Count > 0 Then
                                        outputValue(i) = indoorCapacity.CombinedModel(0)
                                    End If
                                End If
                            ElseIf inputValue.StartsWith("doorlockchannel", StringComparison.InvariantCultureIgnoreCase) Then
                                ' Door lock, fire alarm and power meter serial numbers belong to
                                ' parent units; child units always write "0" so each channel is
                                ' counted once per group.
                                If indoor.IsParent Then
                                    outputValue(i) = Me.Settings.GetChannelSerialNo(indoor.DoorLockChannel, IOFunctions.DoorLock).ToString()
                                Else
                                    outputValue(i) = "0"
                                End If
                            ElseIf inputValue.StartsWith("firealarmchannel", StringComparison.InvariantCultureIgnoreCase) Then
                                If indoor.IsParent Then
                                    outputValue(i) = Me.Settings.GetChannelSerialNo(indoor.FireAlarmChannel, IOFunctions.FireAlarm).ToString()
                                Else
                                    outputValue(i) = "0"
                                End If
                            ElseIf inputValue.StartsWith("powermeterchannel", StringComparison.InvariantCultureIgnoreCase) Then
                                If indoor.IsParent Then
                                    outputValue(i) = Me.GetPowerMeterNo(indoor.PowerMeterChannel).ToString()
                                Else
                                    outputValue(i) = "0"
                                End If
                            ElseIf inputValue.StartsWith("ChannelSerialNo", StringComparison.OrdinalIgnoreCase) Then
                                If indoor.IsParent Then
                                    ' The first parameter is ioFunction name.
                                    Dim ioFunction As IOFunctions = StringUtility.GetMatchEnum(Of IOFunctions)(formatInfo.SubValue(0), True)
                                    outputValue(i) = Me.Settings.GetChannelSerialNo(indoor.GetChannelValue(ioFunction), ioFunction).ToString()
                                Else
                                    outputValue(i) = "0"
                                End If
                            ElseIf inputValue.StartsWith("UnitAlarmSerialNo", StringComparison.OrdinalIgnoreCase) Then
                                If indoor.IsParent Then
                                    ' 104113 - CY 3156
                                    Dim multiIOs() As IOFunctions = New IOFunctions() {IOFunctions.UnitAlarmOutput, IOFunctions.SystemAlarmOutput}
                                    outputValue(i) = Me.Settings.GetChannelSerialNoMultiIO(indoor.GetChannelValue(IOFunctions.UnitAlarmOutput), multiIOs).ToString()
                                Else
                                    outputValue(i) = "0"
                                End If
                            ElseIf inputValue.StartsWith("outdoorlocalserialno", StringComparison.InvariantCultureIgnoreCase) Then
                                ' Multi units take the serial number of their connected outdoor
                                ' unit. When no outdoor settings exist, the number comes instead
                                ' from the simple-setting indoor entry with the same InterfaceNo
                                ' and LineAddress, which must exist.
                                If indoor.IsMulti Then
                                    If Me.Settings.OutdoorSettings.Count = 0 Then
                                        outputValue(i) = Me.GetIndoorListForSimpleSetting().Find(Function(x) (x.InterfaceNo = indoor.InterfaceNo AndAlso x.LineAddress = indoor.LineAddress)).OutdoorUnitNo.ToString()
                                    Else
                                        Dim connectedOutdoor As OutdoorSetting = Me.Settings.OutdoorSettings.GetConnectedOutdoorSetting(indoor)
                                        outputValue(i) = connectedOutdoor.LocalSerialNo.ToString()
                                    End If
                                Else
                                    ' Non-multi units get a custom outdoor number derived from the
                                    ' model type, and this becomes 0 whenever
                                    ' CheckTouchScreenNewVersion holds.
                                    Dim sheet As CustomSheets = New CustomSheets(Nothing, Nothing, Nothing)
                                    outputValue(i) = sheet.GetCustomOutdoorNo(indoor.ModelType).ToString()
                                    If SettingUtility.CheckTouchScreenNewVersion(Me.Settings) Then
                                        outputValue(i) = 0.ToString()
                                    End If
                                End If
                            ElseIf inputValue.StartsWith("calculate", StringComparison.InvariantCultureIgnoreCase) Then
                                ' "calculate" keys are peeled one level at a time:
                                ' "calculategroupoutdoorheater" loses "calculate", then "group",
                                ' leaving "outdoorheater". A new CoefficientCalculater is created
                                ' for each such slot.
                                inputValue = inputValue.Substring(9)
                                Dim coefficientCalculater As New Calculater.CoefficientCalculater(Me.Settings, Me.EquipmentEntity)
                                If inputValue.StartsWith("group", StringComparison.InvariantCultureIgnoreCase) Then
                                    inputValue = inputValue.Substring(5)
                                    If inputValue.StartsWith("outdoorheater", StringComparison.InvariantCultureIgnoreCase) Then
                                        outputValue(i) = coefficientCalculater.GetGroupOutdoorHeater(indoor).ToString()
                                    ElseIf inputValue.StartsWith("interfacecoefficient", StringComparison.InvariantCultureIgnoreCase) Then
                                        ' connected ET, EW series, don't need General Purpose Coefficient
                                        If Me.Settings.SystemSetting.EnergyMonitoring = 0 Then
                                            ' The interface coefficient is the sum of the unit's
                                            ' indoor and outdoor general-purpose values, so 2 and
                                            ' 3 write "5"; with energy monitoring off it is "0".
                                            outputValue(i) = "0"
                                        Else
                                            outputValue(i) = (indoor.GeneralPurposeInterfaceIndoor + indoor.GeneralPurposeInterfaceOutdoor).ToString()
                                        End If
                                    ElseIf inputValue.StartsWith("powerconsumption", StringComparison.InvariantCultureIgnoreCase) Then
                                        ' Generic DxIFRA units take their power consumption
                                        ' straight from the capacity table, or 0 with energy
                                        ' monitoring off; every other unit gets it from the
                                        ' calculator's group value.
                                        If indoor.IsGeneric AndAlso indoor.ModelType = ModelTypes.DxIFRA Then
                                            If Me.Settings.SystemSetting.EnergyMonitoring = 0 Then
                                                outputValue(i) = "0"
                                            Else
                                                Dim indoor_Capacity As IndoorCapacity = Me.EquipmentEntity.GetIndoorCapacity(indoor.ModelType, indoor.CapacityNo)
                                                outputValue(i) = indoor_Capacity.PowerConsumption.ToString()
                                            End If
                                        Else
                                            outputValue(i) = coefficientCalculater.GetGroupValue(inputValue, indoor).ToString()
                                        End If
                                    Else
                                        ' Any other group key is passed on to GetGroupValue as the
                                        ' remaining text, such as "powerconsumption".
                                        outputValue(i) = coefficientCalculater.GetGroupValue(inputValue, indoor).ToString()
                                    End If
                                ElseIf inputValue.StartsWith("outdoor", StringComparison.InvariantCultureIgnoreCase) Then
                                    inputValue = inputValue.Substring(7)
                                    If inputValue.StartsWith("horsepower", StringComparison.InvariantCultureIgnoreCase) Then
                                        outputValue(i) = coefficientCalculater.GetOutdoorHorsePower(indoor).ToString()
                                    ElseIf inputValue.StartsWith("heater", StringComparison.InvariantCultureIgnoreCase) Then
                                        ' The heater number is the last character of the key, so
                                        ' "calculateoutdoorheater2" asks for heater 2; a non-digit
                                        ' makes TryParse leave 0.
                                        Dim heaterNo As Integer = 0
                                        Integer.TryParse(inputValue.Substring(inputValue.Length - 1, 1), heaterNo)
                                        outputValue(i) = coefficientCalculater.GetOutdoorHeater(indoor, heaterNo).ToString()
                                    End If
                                ElseIf inputValue.StartsWith("generic", StringComparison.InvariantCultureIgnoreCase) Then
                                    ' Generic keys select the group interface coefficient or the
                                    ' coefficient equality; an unmatched generic key leaves the
                                    ' slot unresolved.
                                    inputValue = inputValue.Substring(7)
                                    If inputValue.StartsWith("interfacecoefficient", StringComparison.InvariantCultureIgnoreCase) Then
                                        outputValue(i) = coefficientCalculater.GetGroupInterfaceCoefficient(indoor).ToString()
                                    ElseIf inputValue.StartsWith("coefficientequality", StringComparison.InvariantCultureIgnoreCase) Then
                                        outputValue(i) = coefficientCalculater.GetGroupCoefficientEquality(indoor).ToString()
                                    End If
                                End If
                            ElseIf inputValue.StartsWith("customunittype", StringComparison.InvariantCultureIgnoreCase) Then
                                ' Unit type codes are 0 for multi, 1 for custom and for generic
                                ' DxIFRA, 2 for generic GeneralPurpose and 3 for generic
                                ' DxIF0to10.
                                If indoor.IsMulti Then             ' ｺｰﾄﾞ0:マルチWHM
                                    outputValue(i) = "0"
                                ElseIf indoor.IsCustom Then        ' ｺｰﾄﾞ1:一般RTUカスタムユニット(REA等)
                                    outputValue(i) = "1"
                                ElseIf indoor.IsGeneric Then       ' ｺｰﾄﾞ2:汎用形変換器
                                    If indoor.ModelType = ModelTypes.GeneralPurpose Then
                                        outputValue(i) = "2"
                                    ElseIf indoor.ModelType = ModelTypes.DxIFRA Then
                                        outputValue(i) = "1"
                                    ElseIf indoor.ModelType = ModelTypes.DxIF0to10 Then
                                        outputValue(i) = "3"
                                    End If
                                End If
                            ElseIf inputValue.StartsWith("generalpurposeinterfaceindoor", StringComparison.InvariantCultureIgnoreCase) Then
                                ' If energy monitoring is none, set to handle input 0
                                If Me.Settings.SystemSetting.EnergyMonitoring = 0 Then
                                    ' With energy monitoring off, both general-purpose
                                    ' coefficients are written as "0" whatever the unit holds.
                                    outputValue(i) = "0"
                                Else
                                    outputValue(i) = indoor.GeneralPurposeInterfaceIndoor.ToString()
                                End If
                            ElseIf inputValue.StartsWith("generalpurposeinterfaceoutdoor", StringComparison.InvariantCultureIgnoreCase) Then
                                ' If energy monitoring is none, set to handle input 0
                                If Me.Settings.SystemSetting.EnergyMonitoring = 0 Then
                                    outputValue(i) = "0"
                                Else
                                    outputValue(i) = indoor.GeneralPurposeInterfaceOutdoor.ToString()
                                End If
                            ElseIf inputValue.StartsWith("inrateda", StringComparison.InvariantCultureIgnoreCase) Then
                                '''' This specification decision by client meeting (2010/1/20).
                                If indoor.IsMulti Then             ' ｺｰﾄﾞ0:マルチWHM
                                    ' Rated values are fixed codes: inrateda writes 13 for multi
                                    ' and 11 for custom or generic DxIFRA, inratedb writes 4 for
                                    ' all three kinds, and every other unit writes 0; inratedc is
                                    ' always 0.
                                    outputValue(i) = "13"
                                ElseIf indoor.IsCustom Then        ' ｺｰﾄﾞ1:一般RTUカスタムユニット(REA等)
                                    outputValue(i) = "11"
                                ElseIf indoor.IsGeneric AndAlso indoor.ModelType = ModelTypes.DxIFRA Then       ' ｺｰﾄﾞ2:汎用形変換器
                                    outputValue(i) = "11"
                                Else
                                    outputValue(i) = "0"
                                End If
                            ElseIf inputValue.StartsWith("inratedb", StringComparison.InvariantCultureIgnoreCase) Then
                                '''' This specification decision by client meeting (2010/1/20).
                                If indoor.IsMulti Then             ' ｺｰﾄﾞ0:マルチWHM
                                    outputValue(i) = "4"
                                ElseIf indoor.IsCustom Then        ' ｺｰﾄﾞ1:一般RTUカスタムユニット(REA等)
                                    outputValue(i) = "4"
                                ElseIf indoor.IsGeneric AndAlso indoor.ModelType = ModelTypes.DxIFRA Then       ' ｺｰﾄﾞ2:汎用形変換器
                                    outputValue(i) = "4"
                                Else
                                    outputValue(i) = "0"
                                End If
                            ElseIf inputValue.StartsWith("inratedc", StringComparison.InvariantCultureIgnoreCase) Then
                                outputValue(i) = "0"
                            Else
                                ' Any other key names a property of IndoorSetting read by
                                ' reflection; ToString is called on the result, so the property
                                ' must return a value.
                                outputValue(i) = VALRIVIA.Framework.Util.ReflectionUtils.GetPropertyValue(inputValue, indoor).ToString()
                            End If

                            If Not splitValue Is Nothing AndAlso splitValue.Length > 1 Then ' Parameter values.
                                Me.ManufactureParameter(splitValue(1), outputValue(i), formatInfo.SubValue)
                                If String.Equals(splitValue(1).ToLowerInvariant(), "format") Then
                                    Me.GlobalizeParameter(formatInfo.Type, outputValue(i), formatInfo.SubValue(0))
                                Else
                                    Me.GlobalizeParameter(formatInfo.Type, outputValue(i))
                                End If

                                ' A third item "sp" in the Body value replaces the
                                ' already-globalized slot by model type: DxIFRA "5", DxIF0to10
                                ' "3", SuperSlimDuct "20", Rooftop "21", and ErvControlIF under
                                ' IsTouchScreenCT gets a "1" prefix, so "7" becomes "17".
                                ' VerticalAHU and unlisted types keep the value.
                                If splitValue.Length > 2 AndAlso String.Equals(splitValue(2).ToLowerInvariant(), "sp") Then
                                    Select Case indoor.ModelType '2012/06/05 Use IULogicProcessor2 instead of Model17
                                        Case ModelTypes.VerticalAHU ' ETシリーズ
                                        Case ModelTypes.ErvControlIF
                                            If SettingUtility.IsTouchScreenCT(Me.Settings) Then
                                                outputValue(i) = String.Format("1{0}", outputValue(i))
                                            End If
                                        Case ModelTypes.DxIFRA
                                            outputValue(i) = "5"
                                        Case ModelTypes.DxIF0to10
                                            outputValue(i) = "3"
                                        Case ModelTypes.SuperSlimDuct ' 104113 - ModelCode 20 for Central Monitoring Unit
                                            outputValue(i) = "20"
                                        Case ModelTypes.Rooftop ' 104113 - ModelCode 21 for Ethernet Converter
                                            outputValue(i) = "21"
                                    End Select
                                End If
                            Else
                                Me.GlobalizeParameter(formatInfo.Type, outputValue(i))
                            End If
                        End If
                    Next

                    ' One Line is written per accepted unit.
                    Dim fileValue As String = String.Format(template.GetTemplateValue(FormatAreas.Line, "-1"), outputValue)
                    writer.Write(fileValue.Replace("\t", vbCrLf))   '''' Write Data.

                Next

                ' Rows for DigitalIOEquipmentSettings are appended through the same writer when
                ' "external" is an option, and they come before the Footer.
                If Me.CheckArrayContains(sourceTypes, "external", True) Then
                    Me.OutputDefIndoorFileAddFromExternal(writer, template)
                End If

                writer.Write(template.GetTemplateValue(FormatAreas.Footer, "-1"))   '''' Write Footer.
            End Using

        End Sub

        ''' <summary>
        ''' Output Def Outdoor File
        ''' </summary>
        ''' <param name="filePath">Save path</param>
        ''' <param name="template">Template</param>
        ''' <remarks></remarks>
        Private Sub OutputDefOutdoorFile(ByVal filePath As String, ByVal template As TemplateEntity)
            Me.Encoding = template.Encoding
            If TypeOf Me.Encoding Is UTF8Encoding Then
                Me.Encoding = New UTF8Encoding(False)
            End If
            Using writer As New StreamWriter(filePath, False, Me.Encoding)
                writer.Write(template.GetTemplateValue(FormatAreas.Header, "-1"))    '''' Write Note.
                writer.Write(template.GetTemplateValue(FormatAreas.Type, "-1"))    '''' Write Information.

                If Me.Settings Is Nothing Then Exit Sub

                ' This list is always created and is empty when SourceType has no comma, so the
                ' Nothing tests below never take effect. Options are matched with List.Contains,
                ' which is exact and case-sensitive, so "multionly", "parentonly" and
                ' "whm_out_map" must appear in lower case with no spaces.
                Dim sourceTypes As New List(Of String)
                If template.SourceType.IndexOf(",") > 0 Then
                    sourceTypes.AddRange(template.SourceType.Split(","c))
                End If

                Dim outdoors As New List(Of OutdoorSetting)
                ' MakeOutputOutdoorList supplies clones of the outdoor settings, with extra rows
                ' for combined models and for indoor-based units, so the changes it makes never
                ' touch Settings.
                outdoors.AddRange(Me.MakeOutputOutdoorList(sourceTypes))

                ' dataNo is shared by both passes, so countup numbering continues into the
                ' whm_out_map rows: three rows in the first pass make the next row 4.
                Dim dataNo As Integer = 0   '''' The data No. of every list.

                For Each outdoor As OutdoorSetting In outdoors

                    If outdoor.FileWrite <> Permissions.Allowed Then
                        Continue For
                    End If

                    If Not sourceTypes Is Nothing Then
                        If sourceTypes.Contains("multionly") Then
                            ' The multionly option drops custom and generic outdoor units.
                            If outdoor.IsCustom OrElse outdoor.IsGeneric Then Continue For
                        End If

                        If sourceTypes.Contains("parentonly") Then
                            If Not outdoor.IsParent Then
                                Continue For
                            End If
                        End If
                    End If

                    Dim outputValue() As String = template.GetTemplateValue(FormatAreas.Line, "-1").Split("{"c)
                    For i As Integer = 0 To outputValue.Length - 1
                        Dim formatInfo As FormatEntity = template.GetTemplate(FormatAreas.Body, i.ToString())
                        If Not formatInfo Is Nothing Then
                            Dim splitValue() As String = Nothing
                            Dim inputValue As String = formatInfo.Value
                            If inputValue.IndexOf(",") > 0 Then
                                splitValue = inputValue.Split(","c)
                                inputValue = splitValue(0)
                            End If

                            If String.IsNullOrEmpty(inputValue) Then
                                outputValue(i) = String.Empty
                            ElseIf inputValue.StartsWith("const", StringComparison.InvariantCultureIgnoreCase) Then
                                outputValue(i) = inputValue.Substring(5)
                            ElseIf inputValue.StartsWith("powerinputno", StringComparison.InvariantCultureIgnoreCase) Then
                                ' The power input number is the serial number of the power meter
                                ' channel whose unique number matches, or 0 if none matches.
                                outputValue(i) = Me.GetPowerMeterNo(outdoor.PowerMeterChannel).ToString()
                            ElseIf inputValue.StartsWith("heater", StringComparison.InvariantCultureIgnoreCase) Then
                                ' heater1 to heater3 come from the outdoor capacity table,
                                ' "heatercustom" is always 0, and energy monitoring off makes
                                ' every heater 0; any other suffix leaves the slot unresolved.
                                inputValue = inputValue.Substring(6)

                                ' If energy monitoring is none, set heater value 0
                                If Me.Settings.SystemSetting.EnergyMonitoring = 0 Then
                                    outputValue(i) = "0"
                                Else
                                    Dim outdoorCapacity As OutdoorCapacity = Me.EquipmentEntity.GetOutdoorCapacity(outdoor.UnitType, outdoor.CapacityNo)
                                    Select Case inputValue
                                        Case "1"
                                            outputValue(i) = outdoorCapacity.Heater1.ToString()
                                        Case "2"
                                            outputValue(i) = outdoorCapacity.Heater2.ToString()
                                        Case "3"
                                            outputValue(i) = outdoorCapacity.Heater3.ToString()
                                        Case "custom"
                                            outputValue(i) = "0"
                                    End Select
                                End If
                            ElseIf inputValue.ToLowerInvariant() = "modelno2" OrElse inputValue.ToLowerInvariant() = "airno" Then
                                outputValue(i) = "0"
                            ElseIf inputValue.StartsWith("countup", StringComparison.InvariantCultureIgnoreCase) Then
                                ' Each countup slot increments the shared counter before writing
                                ' it, so rows are numbered from 1.
                                dataNo += 1
                                outputValue(i) = dataNo.ToString()
                            ElseIf inputValue.StartsWith("indoorlocalserialno", StringComparison.InvariantCultureIgnoreCase) Then
                                outputValue(i) = "0"
                            ElseIf inputValue.StartsWith("customunittype", StringComparison.InvariantCultureIgnoreCase) Then
                                outputValue(i) = "0"
                            ElseIf inputValue.StartsWith("serverno", StringComparison.InvariantCultureIgnoreCase) Then
                                outputValue(i) = "1"
                            Else
                                ' Any other key names a property of OutdoorSetting read by
                                ' reflection.
                                outputValue(i) = VALRIVIA.Framework.Util.ReflectionUtils.GetPropertyValue(inputValue, outdoor).ToString()
                            End If

                            If Not splitValue Is Nothing AndAlso splitValue.Length > 1 Then ' Parameter values.
                                Me.ManufactureParameter(splitValue(1), outputValue(i), formatInfo.SubValue)
                                If String.Equals(splitValue(1).ToLowerInvariant(), "format") Then
                                    Me.GlobalizeParameter(formatInfo.Type, outputValue(i), formatInfo.SubValue(0))
                                Else
                                    Me.GlobalizeParameter(formatInfo.Type, outputValue(i))
                                End If
                            Else
                                Me.GlobalizeParameter(formatInfo.Type, outputValue(i))
                            End If
                        End If
                    Next

                    Dim fileValue As String = String.Format(template.GetTemplateValue(FormatAreas.Line, "-1"), outputValue)
                    writer.Write(fileValue.Replace("\t", vbCrLf))   '''' Write Data.

                Next

                If sourceTypes Is Nothing Then
                    writer.Write(template.GetTemplateValue(FormatAreas.Footer, "-1"))   '''' Write Footer.
                    Exit Sub
                End If
                ' Without the whm_out_map option the Footer ends the file; with it a second pass
                ' writes rows for non-multi outdoor units before the Footer.
                If Not sourceTypes.Contains("whm_out_map") Then
                    writer.Write(template.GetTemplateValue(FormatAreas.Footer, "-1"))   '''' Write Footer.
                    Exit Sub
                End If

                ' whm_out_map
                For Each outdoor As OutdoorSetting In outdoors

                    If outdoor.FileWrite <> Permissions.Allowed Then
                        Continue For
                    End If

                    ' This pass covers only units that are not multi.
                    If outdoor.IsMulti Then
                        Continue For    ' 対象 EW以外
                    End If

                    If sourceTypes.Contains("parentonly") Then
                        If Not outdoor.IsParent Then
                            Continue For
                        End If
                    End If

                    Dim outputValue() As String = template.GetTemplateValue(FormatAreas.Line, "-1").Split("{"c)
                    For i As Integer = 0 To outputValue.Length - 1
                        Dim formatInfo As FormatEntity = template.GetTemplate(FormatAreas.Body, i.ToString())
                        If Not formatInfo Is Nothing Then
                            Dim splitValue() As String = Nothing

                            Dim inputValue As String = formatInfo.Value
                            If inputValue.IndexOf(",") > 0 Then
                                splitValue = inputValue.Split(","c)
                                inputValue = splitValue(0)
                            End If


                            If String.IsNullOrEmpty(inputValue) Then
                                outputValue(i) = String.Empty
                            ElseIf inputValue.StartsWith("const", StringComparison.InvariantCultureIgnoreCase) Then
                                outputValue(i) = inputValue.Substring(5)
                            ElseIf inputValue.ToLowerInvariant() = "no" _
                                OrElse inputValue.ToLowerInvariant() = "server" _
                                OrElse inputValue.ToLowerInvariant() = "interfaceno" _
                                OrElse inputValue.ToLowerInvariant() = "lineaddress" _
                                OrElse inputValue.ToLowerInvariant() = "modelno" Then
                                ' Identity columns are written as 0 in this pass, and all keys are
                                ' compared whole except serverno, which is matched by prefix.
                                outputValue(i) = "0"
                            ElseIf inputValue.ToLowerInvariant() = "localserialno" Then
                                outputValue(i) = "0"
                            ElseIf inputValue.StartsWith("serverno", StringComparison.InvariantCultureIgnoreCase) Then
                                outputValue(i) = "0"
                            ElseIf inputValue.StartsWith("powerinputno", StringComparison.InvariantCultureIgnoreCase) Then
                                outputValue(i) = Me.GetPowerMeterNo(outdoor.PowerMeterChannel).ToString()
                            ElseIf inputValue.StartsWith("modelno2", StringComparison.InvariantCultureIgnoreCase) Then
                                ' In this pass modelno2 writes the unit's real ModelNo instead of
                                ' 0.
                                outputValue(i) = outdoor.ModelNo.ToString()
                            ElseIf inputValue.StartsWith("heater", StringComparison.InvariantCultureIgnoreCase) Then
                                inputValue = inputValue.Substring(6)

                                ' If energy monitoring is none, set heater value 0
                                If Me.Settings.SystemSetting.EnergyMonitoring = 0 Then
                                    outputValue(i) = "0"
                                Else
                                    ' Fixed heaters are 0 here; only "heatercustom" on a custom
                                    ' outdoor unit is calculated, by GetCaseHeater.
                                    Select Case inputValue
                                        Case "1"
                                            outputValue(i) = "0"
                                        Case "2"
                                            outputValue(i) = "0"
                                        Case "3"
                                            outputValue(i) = "0"
                                        Case "custom"
                                            outputValue(i) = "0"
                                            If outdoor.IsCustom Then
                                                Dim coefficientCalculater As New Calculater.CoefficientCalculater(Me.Settings, Me.EquipmentEntity)
                                                outputValue(i) = coefficientCalculater.GetCaseHeater(outdoor, inputValue).ToString
                                            End If
                                    End Select
                                End If
                            ElseIf inputValue.StartsWith("countup", StringComparison.InvariantCultureIgnoreCase) Then
                                dataNo += 1
                                outputValue(i) = dataNo.ToString()
                            ElseIf inputValue.StartsWith("indoorlocalserialno", StringComparison.InvariantCultureIgnoreCase) Then
                                ' The originating indoor unit is found by matching its ModelID
                                ' against the outdoor's IndoorSerialNo, which
                                ' MakeOutputOutdoorList copies from the indoor ModelID; if none
                                ' matches, the slot keeps its Line fragment.
                                Dim indoors As List(Of IndoorSetting) = Me.Settings.ZoneSetting.GetConnectedIndoorList(outdoor, True)
                                For Each indoor As IndoorSetting In indoors
                                    If indoor.ModelID = outdoor.IndoorSerialNo Then
                                        outputValue(i) = indoor.LocalSerialNo.ToString()
                                        Exit For
                                    End If
                                Next
                            ElseIf inputValue.StartsWith("customunittype", StringComparison.InvariantCultureIgnoreCase) Then
                                ' The unit type code is taken from the matching indoor unit, using
                                ' the same code table as the indoor writer.
                                Dim indoors As List(Of IndoorSetting) = Me.Settings.ZoneSetting.GetConnectedIndoorList(outdoor, True)
                                For Each indoor As IndoorSetting In indoors
                                    If indoor.ModelID = outdoor.IndoorSerialNo Then
                                        If indoor.IsCustom Then        ' ｺｰﾄﾞ1:一般RTUカスタムユニット(REA等)
                                            outputValue(i) = "1"
                                        ElseIf indoor.IsGeneric Then       ' ｺｰﾄﾞ2:汎用形変換器
                                            If indoor.ModelType = ModelTypes.GeneralPurpose Then
                                                outputValue(i) = "2"
                                            ElseIf indoor.ModelType = ModelTypes.DxIFRA Then
                                                outputValue(i) = "1"
                                            ElseIf indoor.ModelType = ModelTypes.DxIF0to10 Then
                                                outputValue(i) = "3"
                                            End If
                                        End If
                                        Exit For
                                    End If
                                Next
                            Else
                                outputValue(i) = VALRIVIA.Framework.Util.ReflectionUtils.GetPropertyValue(inputValue, outdoor).ToString()
                            End If

                            If Not splitValue Is Nothing AndAlso splitValue.Length > 1 Then ' Parameter values.
                                Me.ManufactureParameter(splitValue(1), outputValue(i), formatInfo.SubValue)
                                If String.Equals(splitValue(1).ToLowerInvariant(), "format") Then
                                    Me.GlobalizeParameter(formatInfo.Type, outputValue(i), formatInfo.SubValue(0))
                                Else
                                    Me.GlobalizeParameter(formatInfo.Type, outputValue(i))
                                End If
                            Else
                                Me.GlobalizeParameter(formatInfo.Type, outputValue(i))
                            End If
                        End If

                    Next

                    Dim fileValue As String = String.Format(template.GetTemplateValue(FormatAreas.Line, "-1"), outputValue)
                    writer.Write(fileValue.Replace("\t", vbCrLf))   '''' Write Data.

                Next

                writer.Write(template.GetTemplateValue(FormatAreas.Footer, "-1"))   '''' Write Footer.
            End Using
        End Sub

        ''' <summary>
        ''' output Def Interface File
        ''' </summary>
        ''' <param name="filePath">save path</param>
        ''' <param name="template">Template</param>
        ''' <remarks></remarks>
        Private Sub OutputDefInterfaceFile(ByVal filePath As String, ByVal template As TemplateEntity)
            Dim targetIO As IOFunctions
            ' All lines are collected in builder and written together at the end; this writer
            ' never writes the Footer area.
            Dim builder As New StringBuilder()

            Me.Encoding = template.Encoding
            If TypeOf Me.Encoding Is UTF8Encoding Then
                Me.Encoding = New UTF8Encoding(False)
            End If
            Using writer As New StreamWriter(filePath, False, Me.Encoding)

                writer.Write(template.GetTemplateValue(FormatAreas.Header, "-1"))    '''' Write Note.
                writer.Write(template.GetTemplateValue(FormatAreas.Type, "-1"))    '''' Write Information.

                If Me.Settings Is Nothing Then Exit Sub

                Dim sourceTypes As List(Of String) = Nothing
                If template.SourceType.IndexOf(",") > 0 Then
                    sourceTypes = New List(Of String)(template.SourceType.Split(","c))
                End If
                ' The "enhanced" option anywhere in SourceType selects the newer line formats for
                ' the door lock, fire alarm, fault and demand channels.
                Dim isEnhanced As Boolean = sourceTypes IsNot Nothing AndAlso Me.CheckArrayContains(sourceTypes.ToArray(), "enhanced", True)

                ' A second item starting with "tsc" selects one IO function: "interface,tsclock"
                ' exports door lock channels and "tscpower" exports power meters.
                If Not sourceTypes Is Nothing AndAlso sourceTypes(1).StartsWith("tsc", StringComparison.InvariantCultureIgnoreCase) Then

                    Dim relay As RelayInterface

                    Select Case sourceTypes(1).ToLowerInvariant()
                        Case "tsclock"
                            targetIO = IOFunctions.DoorLock
                        Case "tscfire"
                            targetIO = IOFunctions.FireAlarm
                        Case "tscfailt"
                            targetIO = IOFunctions.FaultSignal
                        Case "tscpower"
                            targetIO = IOFunctions.PowerMeter
                        Case "tscdemand"
                            targetIO = IOFunctions.Demand
                    End Select

                    Select Case targetIO

                        ' Digital functions are exported from three sources in order: built-in
                        ' controller IO, controller digital IO interfaces, then IO kits.
                        Case IOFunctions.FireAlarm, IOFunctions.DoorLock, IOFunctions.FaultSignal, IOFunctions.Demand

                            '''' (1) Put out controller interface line.
                            For ioIndex As Integer = 0 To Me.Settings.ControllerBuildInSetting.IOInterface.Length - 1
                                relay = Me.Settings.ControllerBuildInSetting.IOInterface(ioIndex)
                                For channelNo As Integer = 0 To relay.Channels.Length - 1
                                    ' Built-in channels are filtered by function here, before the
                                    ' line is built.
                                    If relay.Channels(channelNo).IOFunction = targetIO Then

                                        Dim line As String = String.Empty

                                        If isEnhanced Then
                                            ' V11 and later
                                            line = Me.GetEnhancedDioChannelLine(relay, 0, ioIndex, channelNo, targetIO, True)
                                        Else
                                            ' old version
                                            line = Me.GetControllerIOChannelLine(relay, channelNo, targetIO)
                                        End If

                                        If line <> String.Empty Then
                                            builder.AppendLine(line)
                                        End If
                                    End If
                                Next
                            Next

                            '''' (2) Put out controller digital io interface line.
                            For ioIndex As Integer = 0 To Me.Settings.ControllerSetting.DigitalIOCount - 1
                                ' Every digital IO channel is passed in; the line builders return
                                ' an empty string for channels of another function, and those are
                                ' skipped.
                                relay = Me.Settings.ControllerSetting.DigitalIOInterface(ioIndex)
                                For channel As Integer = 0 To relay.Channels.Length - 1


                                    Dim line As String = String.Empty

                                    If isEnhanced Then
                                        ' V11 and later
                                        line = Me.GetEnhancedDioChannelLine(relay, 0, ioIndex, channel, targetIO, False)
                                    Else
                                        ' old version
                                        line = Me.GetIDioChannelLine(relay, channel, targetIO, 0, ioIndex)
                                    End If

                                    If line <> String.Empty Then
                                        builder.AppendLine(line)
                                    End If
                                Next
                            Next

                            '''' (3) Put out IO kit interface line.
                            For kitIndex As Integer = 0 To Me.Settings.SystemSetting.IOKitCount - 1
                                ' The kit index is passed as the server number, so it appears as
                                ' the second column of each kit line.
                                Dim ioKit As IOKitInterface = Me.Settings.IOKitSettings(kitIndex)
                                For channel As Integer = 0 To ioKit.Channels.Length - 1
                                    Dim line As String = Me.GetIOKitChannelLine(ioKit, channel, targetIO, kitIndex)
                                    If line <> String.Empty Then
                                        builder.AppendLine(line)
                                    End If
                                Next
                            Next
                            Exit Select

                        ' Power meters come from the built-in pulse interfaces first, then from
                        ' the pulse interfaces.
                        Case IOFunctions.PowerMeter

                            '''' (4)Put out controller interface line.
                            For pulseIndex As Integer = 0 To Me.Settings.ControllerBuildInSetting.IOInterfacePulse.Length - 1
                                relay = Me.Settings.ControllerBuildInSetting.IOInterfacePulse(pulseIndex)
                                For channel As Integer = 0 To relay.Channels.Length - 1

                                    Dim line As String = String.Empty

                                    ' A Body entry keyed "0" means the template describes its own
                                    ' columns, so the formatted line is used; without one the
                                    ' fixed legacy layout is built.
                                    If Not (template.GetTemplate(FormatAreas.Body, "0") Is Nothing) Then
                                        ' V16 or later
                                        line = Me.GetPulseControllerFormattedLine(relay, channel, targetIO, template)
                                    Else
                                        ' old version
                                        line = Me.GetPulseControllerIOChannelLine(relay, channel, targetIO, pulseIndex, True)
                                    End If

                                    If Not String.IsNullOrEmpty(line) Then
                                        builder.AppendLine(line)
                                    End If
                                Next
                            Next

                            '''' (5) Put out controller interface line.
                            For pulseIndex As Integer = 0 To Me.Settings.ControllerSetting.PulseCount - 1
                                ' Japan systems read pulse interfaces from the built-in setting,
                                ' and all others from ControllerSetting; both are indexed up to
                                ' PulseCount.
                                If (SettingUtility.IsTouchScreenJapan(Me.Settings)) Then
                                    relay = Me.Settings.ControllerBuildInSetting.PulseInterface(pulseIndex)
                                Else
                                    relay = Me.Settings.ControllerSetting.PulseInterface(pulseIndex)
                                End If
                                For channel As Integer = 0 To relay.Channels.Length - 1
                                    Dim line As String = ""
                                    If Not (template.GetTemplate(FormatAreas.Body, "0") Is Nothing) Then
                                        ' V16 or later
                                        line = Me.GetPulseControllerFormattedLine(relay, channel, targetIO, template)
                                    Else
                                        ' old version
                                        line = Me.GetPulseControllerIOChannelLine(relay, channel, targetIO, pulseIndex)
                                    End If
                                    If line <> String.Empty Then
                                        builder.AppendLine(line)
                                    End If
                                Next
                            Next
                            Exit Select
                    End Select

                ElseIf Not sourceTypes Is Nothing AndAlso sourceTypes(1).StartsWith("demand", StringComparison.InvariantCultureIgnoreCase) Then

                    Dim demands As New List(Of DemandModeEntity)
                    Dim units As New List(Of Integer)

                    ' The second item selects the sources: one ending in "indoor" reads indoor
                    ' demand alarms and one ending in "outdoor" reads outdoor demand alarms.
                    If sourceTypes(1).EndsWith("indoor", StringComparison.InvariantCultureIgnoreCase) Then

                        Dim indoors As List(Of IndoorSetting) = Me.Settings.ZoneSetting.GetIndoorList()
                        indoors.Sort()

                        For Each indoor As IndoorSetting In indoors

                            ' include in targetUnits
                            If indoor.FileWrite <> Permissions.Allowed Then
                                Continue For
                            End If

                            If sourceTypes IsNot Nothing AndAlso sourceTypes.Contains("parentonly") Then
                                If Not indoor.IsParent Then
                                    Continue For
                                End If
                            End If

                            ' units collects each written unit's LocalSerialNo once; it is used
                            ' later to decide whether a demand covers every unit.
                            If Not units.Contains(indoor.LocalSerialNo) Then
                                units.Add(indoor.LocalSerialNo)
                            End If

                            ' include in demands
                            For Each demandAlarm As DemandAlarmEntity In indoor.DemandAlarmSetting
                                ' GetDemandMode returns Nothing for alarms that are unset or whose
                                ' interface has no unique number, and those are skipped.
                                Dim demand As DemandModeEntity = Me.GetDemandMode(demandAlarm, indoor.LocalSerialNo, isEnhanced)
                                If demand IsNot Nothing Then
                                    ' BinarySearch is only correct on a sorted list, which is why
                                    ' the list is sorted after each Add. A match under
                                    ' DemandModeEntity's ordering gets the unit appended, and an
                                    ' unmatched demand is added as a clone.
                                    Dim index As Integer = demands.BinarySearch(demand)
                                    If index > -1 Then
                                        demands.Item(index).TargetUnit.Add(indoor.LocalSerialNo)
                                    Else
                                        demands.Add(demand.Clone())
                                        demands.Sort()
                                    End If
                                End If
                            Next

                        Next

                    End If

                    If sourceTypes(1).EndsWith("outdoor", StringComparison.InvariantCultureIgnoreCase) Then

                        ' Every outdoor setting whose FileWrite is Allowed is read; the parentonly
                        ' option is not applied to outdoor units.
                        For Each outdoor As OutdoorSetting In Me.Settings.OutdoorSettings

                            ' include in targetUnits
                            If outdoor.FileWrite <> Permissions.Allowed Then
                                Continue For
                            End If

                            If Not units.Contains(outdoor.LocalSerialNo) Then
                                units.Add(outdoor.LocalSerialNo)
                            End If

                            ' include in demands
                            For Each demandAlarm As DemandAlarmEntity In outdoor.DemandAlarmSetting
                                Dim demand As DemandModeEntity = Me.GetDemandMode(demandAlarm, outdoor.LocalSerialNo, isEnhanced)
                                If demand IsNot Nothing Then
                                    Dim index As Integer = demands.BinarySearch(demand)
                                    If index > -1 Then
                                        demands.Item(index).TargetUnit.Add(outdoor.LocalSerialNo)
                                    Else
                                        demands.Add(demand.Clone())
                                        demands.Sort()
                                    End If
                                End If
                            Next

                        Next

                    End If

                    ' Format list by adding all units order by asc.
                    units.Sort()

                    For Each demand As DemandModeEntity In demands

                        Dim isAll As Boolean = False
                        ' A demand whose sorted target list equals the sorted unit list is written
                        ' as "No,Mode,ALL". With units {3,5,8}, demand 2 in mode 1 covering all
                        ' three writes "2,1,ALL", while covering only 5 and 3 writes "2,1,5,3" in
                        ' insertion order.
                        If demand.TargetUnit.Count = units.Count Then
                            demand.TargetUnit.Sort()
                            isAll = True
                            For i As Integer = 0 To demand.TargetUnit.Count - 1
                                If demand.TargetUnit.Item(i) <> units.Item(i) Then
                                    isAll = False
                                    Exit For
                                End If
                            Next
                        End If

                        If isAll Then
                            builder.AppendLine(String.Format("{0},{1},ALL", demand.DemandNo, demand.ControlMode))
                        Else
                            Dim targetUnits As String = String.Empty
                            For Each unit As Integer In demand.TargetUnit
                                targetUnits += String.Format(",{0}", unit)
                            Next
                            builder.AppendLine(String.Format("{0},{1}{2}", demand.DemandNo, demand.ControlMode, targetUnits))
                        End If

                    Next

                End If

                ' The StringBuilder length is used as a Boolean, so nothing more is written when
                ' no line was collected.
                If builder.Length Then
                    writer.Write(builder.ToString())    '''' Write Data.
                End If

            End Using
        End Sub

        ''' <summary>
        '''  Output Def Owner File
        ''' </summary>
        ''' <param name="filePath"></param>
        ''' <param name="template"></param>
        ''' <remarks></remarks>
        Private Sub OutputDefOwnerFile(ByVal filePath As String, ByVal template As TemplateEntity)
            Me.Encoding = template.Encoding
            If TypeOf Me.Encoding Is UTF8Encoding Then
                Me.Encoding = New UTF8Encoding(False)
            End If

            Using writer As New StreamWriter(filePath, False, Me.Encoding)
                writer.Write(template.GetTemplateValue(FormatAreas.Header, "-1"))    '''' Write Note.
                writer.Write(template.GetTemplateValue(FormatAreas.Type, "-1"))    '''' Write Information.

                If Me.Settings Is Nothing Then Exit Sub

                Dim sourceTypes() As String = Nothing  '''' Manufacture parameter values.
                If template.SourceType.IndexOf(",") > 0 Then
                    sourceTypes = template.SourceType.Split(","c)
                End If

                ' A second item starting with "indoor" writes one row per indoor unit; any other
                ' SourceType writes one row per entry of the DemandCollection. For indoor rows, a
                ' third item "parentonly" keeps only parent units.
                If (Not sourceTypes Is Nothing) AndAlso sourceTypes(1).StartsWith("indoor", StringComparison.InvariantCultureIgnoreCase) Then
                    '' Indoor unit demand
                    Dim indoors As List(Of IndoorSetting) = Me.Settings.ZoneSetting.GetIndoorList()
                    indoors.Sort()
                    For Each indoor As IndoorSetting In indoors

                        If indoor.FileWrite <> Permissions.Allowed Then
                            Continue For
                        End If

                        If sourceTypes.Length >= 3 Then
                            If sourceTypes(2).StartsWith("parentonly", StringComparison.InvariantCultureIgnoreCase) Then
                                If Not indoor.IsParent Then
                                    Continue For
                                End If
                            End If
                        End If
                        ' Units with DemandNo 0 belong to no demand and are left out.
                        If indoor.DemandNo = 0 Then
                            Continue For
                        End If

                        Dim outputValue() As String = template.GetTemplateValue(FormatAreas.Line, "-1").Split("{"c)
                        For i As Integer = 0 To outputValue.Length - 1
                            Dim formatInfo As FormatEntity = template.GetTemplate(FormatAreas.Body, i.ToString())
                            If Not formatInfo Is Nothing Then
                                Dim splitValue() As String = Nothing '''' Manufacture parameter values.

                                Dim inputValue As String = formatInfo.Value
                                If inputValue.IndexOf(",") > 0 Then
                                    splitValue = inputValue.Split(","c)
                                    inputValue = splitValue(0)
                                End If
                                If String.IsNullOrEmpty(inputValue) Then
                                    outputValue(i) = String.Empty
                                ElseIf inputValue.StartsWith("const", StringComparison.InvariantCultureIgnoreCase) Then
                                    outputValue(i) = inputValue.Substring(5)
                                ElseIf inputValue.StartsWith("unitserialno", StringComparison.InvariantCultureIgnoreCase) Then
                                    ' unitserialno writes the unit's ModelID.
                                    outputValue(i) = indoor.ModelID.ToString()
                                Else
                                    outputValue(i) = VALRIVIA.Framework.Util.ReflectionUtils.GetPropertyValue(inputValue, indoor).ToString()
                                End If

                                If Not splitValue Is Nothing AndAlso splitValue.Length > 1 Then ' Parameter values.
                                    Me.ManufactureParameter(splitValue(1), outputValue(i), formatInfo.SubValue)
                                    If String.Equals(splitValue(1).ToLowerInvariant(), "format") Then
                                        Me.GlobalizeParameter(formatInfo.Type, outputValue(i), formatInfo.SubValue(0))
                                    Else
                                        Me.GlobalizeParameter(formatInfo.Type, outputValue(i))
                                    End If
                                Else
                                    Me.GlobalizeParameter(formatInfo.Type, outputValue(i))
                                End If
                            End If
                        Next
                        Dim fileValue As String = String.Format(template.GetTemplateValue(FormatAreas.Line, "-1"), outputValue)
                        writer.Write(fileValue.Replace("\t", vbCrLf))   '''' Write Data.
                    Next
                Else
                    '' Demand unit
                    For Each demand As DemandEntity In Me.Settings.DemandCollection.Demands

                        Dim outputValue() As String = template.GetTemplateValue(FormatAreas.Line, "-1").Split("{"c)
                        For i As Integer = 0 To outputValue.Length - 1
                            Dim formatInfo As FormatEntity = template.GetTemplate(FormatAreas.Body, i.ToString())
                            If Not formatInfo Is Nothing Then
                                Dim splitValue() As String = Nothing '''' Manufacture parameter values.

                                Dim inputValue As String = formatInfo.Value
                                If inputValue.IndexOf(",") > 0 Then
                                    splitValue = inputValue.Split(","c)
                                    inputValue = splitValue(0)
                                End If

                                ' Demand rows have no const or empty-key handling; every key is
                                ' read by reflection from DemandEntity.
                                outputValue(i) = VALRIVIA.Framework.Util.ReflectionUtils.GetPropertyValue(inputValue, demand).ToString()

                                If Not splitValue Is Nothing AndAlso splitValue.Length > 1 Then ' Parameter values.
                                    Me.ManufactureParameter(splitValue(1), outputValue(i), formatInfo.SubValue)
                                    If String.Equals(splitValue(1).ToLowerInvariant(), "format") Then
                                        Me.GlobalizeParameter(formatInfo.Type, outputValue(i), formatInfo.SubValue(0))
                                    Else
                                        Me.GlobalizeParameter(formatInfo.Type, outputValue(i))
                                    End If
                                Else
                                    Me.GlobalizeParameter(formatInfo.Type, outputValue(i))
                                End If

                            End If
                        Next

                        Dim fileValue As String = String.Format(template.GetTemplateValue(FormatAreas.Line, "-1"), outputValue)
                        writer.Write(fileValue.Replace("\t", vbCrLf))   '''' Write Data.

                    Next
                End If

                writer.Write(template.GetTemplateValue(FormatAreas.Footer, "-1"))   '''' Write Footer.
            End Using
        End Sub

        ''' <summary>
        ''' Output Def No File
        ''' </summary>
        ''' <param name="filePath"></param>
        ''' <param name="template"></param>
        ''' <remarks></remarks>
        Private Sub OutputDefNoFile(ByVal filePath As String, ByVal template As TemplateEntity)
            Me.Encoding = template.Encoding
            If TypeOf Me.Encoding Is UTF8Encoding Then
                Me.Encoding = New UTF8Encoding(False)
            End If

            Dim defNo As New DefNoEntity
            ' Information is today's date as yyyy/MM/dd under the invariant culture, so the
            ' slashes are written literally whatever the machine's culture.
            defNo.Information = DateTime.Now.ToString("yyyy/MM/dd", System.Globalization.CultureInfo.InvariantCulture)

            Using writer As New StreamWriter(filePath, False, Me.Encoding)
                writer.Write(template.GetTemplateValue(FormatAreas.Header, "-1"))    '''' Write Note.
                writer.Write(template.GetTemplateValue(FormatAreas.Type, "-1"))    '''' Write Information.

                If Me.Settings Is Nothing Then Exit Sub

                Dim outputValue() As String = template.GetTemplateValue(FormatAreas.Line, "-1").Split("{"c)

                For i As Integer = 0 To outputValue.Length - 1
                    Dim formatInfo As FormatEntity = template.GetTemplate(FormatAreas.Body, i.ToString())
                    If Not formatInfo Is Nothing Then
                        Dim splitValue() As String = Nothing

                        Dim inputValue As String = formatInfo.Value
                        If inputValue.IndexOf(",") > 0 Then
                            splitValue = inputValue.Split(","c)
                            inputValue = splitValue(0)
                        End If
                        If String.IsNullOrEmpty(inputValue) Then
                            outputValue(i) = String.Empty
                        ElseIf inputValue.StartsWith("const", StringComparison.InvariantCultureIgnoreCase) Then
                            outputValue(i) = inputValue.Substring(5)
                        ElseIf inputValue.StartsWith("no", StringComparison.InvariantCultureIgnoreCase) Then
                            outputValue(i) = VALRIVIA.Framework.Util.ReflectionUtils.GetPropertyValue(inputValue, defNo).ToString()
                        ElseIf inputValue.StartsWith("information", StringComparison.InvariantCultureIgnoreCase) Then
                            outputValue(i) = VALRIVIA.Framework.Util.ReflectionUtils.GetPropertyValue(inputValue, defNo).ToString()
                        End If

                        If Not splitValue Is Nothing AndAlso splitValue.Length > 1 Then ' Parameter values.
                            Me.ManufactureParameter(splitValue(1), outputValue(i), formatInfo.SubValue)
                            If String.Equals(splitValue(1).ToLowerInvariant(), "format") Then
                                Me.GlobalizeParameter(formatInfo.Type, outputValue(i), formatInfo.SubValue(0))
                            Else
                                Me.GlobalizeParameter(formatInfo.Type, outputValue(i))
                            End If
                        Else
                            Me.GlobalizeParameter(formatInfo.Type, outputValue(i))
                        End If
                    End If
                Next

                Dim fileValue As String = String.Format(template.GetTemplateValue(FormatAreas.Line, "-1"), outputValue)
                writer.Write(fileValue.Replace("\t", vbCrLf))   '''' Write Data.
                writer.Write(template.GetTemplateValue(FormatAreas.Footer, "-1"))   '''' Write Footer.
            End Using
        End Sub

        ''' <summary>
        ''' EE PACKAGE.txt
        ''' </summary>
        ''' <param name="filePath"></param>
        ''' <param name="template"></param>
        ''' <remarks>
        ''' This specification is depend on IM.
        ''' So If Apprentice version up, please refer to IM.
        ''' This specification by mail.
        ''' In the mail, attach document only.
        ''' </remarks>
        Private Sub OutputTxtApparatusFile(ByVal filePath As String, ByVal template As TemplateEntity, ByVal serverNo As Integer)
            ' The count byte in the fixed code is always 1.
            Dim ioCount As Integer = 1
            Dim fixCodeLine As String = String.Empty
            Dim dataCountLine As String = String.Empty
            Dim totalCountLine As String = String.Empty
            Dim detailLine As String = String.Empty

            Me.Encoding = template.Encoding
            If TypeOf Me.Encoding Is UTF8Encoding Then
                Me.Encoding = New UTF8Encoding(False)
            End If

            ' serverInfo decides which units and interfaces are counted: the gateway at serverNo
            ' for the 0-series type, otherwise the controller.
            Dim serverInfo As ServerSetting
            If Settings.SystemType = SystemTypes.TouchScreen0Series Then
                serverInfo = Settings.IntelligentServerSettings(serverNo)
            Else
                serverInfo = Settings.ControllerSetting
            End If

            Using writer As New StreamWriter(filePath, False, Me.Encoding)
                writer.Write(template.GetTemplateValue(FormatAreas.Header, "-1"))    '''' Write Note.
                writer.Write(template.GetTemplateValue(FormatAreas.Type, "-1"))    '''' Write Information.

                If Me.Settings Is Nothing Then Exit Sub

                ' write data body
                Dim outputValue() As String = template.GetTemplateValue(FormatAreas.Line, "-1").Split("{"c)

                For i As Integer = 0 To outputValue.Length - 1
                    Dim formatInfo As FormatEntity = template.GetTemplate(FormatAreas.Body, i.ToString())
                    If Not formatInfo Is Nothing Then
                        Dim inputValue As String = formatInfo.Value
                        If inputValue.IndexOf(",") > 0 Then
                            inputValue = inputValue.Split(","c)(0)
                        End If

                        ' 固定コード	0x05, 0x00, 0x15, 0x00, 0x00
                        Dim now As DateTime = DateTime.Now
                        ' The fixed code is the two-digit year, month and day each as two hex
                        ' digits, then the count byte; month 12 becomes "0C".
                        fixCodeLine = String.Format("0x{0:X2}{1:X2}{2:X2}", now.Year Mod 100, now.Month, now.Day)
                        fixCodeLine = String.Format("{0}{1:X2}", fixCodeLine, ioCount)

                        ' ゲートウェイ制御器のＩＰアドレス	0xC0, 0xA8, 0x01, 0x49
                        For Each seg As String In Settings.IntelligentServerSettings(serverNo).IPAddress.Split("."c)
                            fixCodeLine = String.Format("{0}{1:X2}", fixCodeLine, Convert.ToInt32(seg))
                        Next

                        ' データ群バイト数	0x24, 0x00 - Calc
                        Dim datasMax As Integer
                        ' The row count covers indoor units on this server whose FileWrite is
                        ' not Deny, except IULogicProcessor3, then such multi outdoor units, then
                        ' one row per digital IO interface and one per pulse interface.
                        Dim indoors As List(Of IndoorSetting) = Me.Settings.ZoneSetting.GetIndoorListToServer(serverInfo.No)
                        ' Indoor rows count units on this server except those with FileWrite
                        ' NotAllowed and DxIF0to10 units.
                        For Each indoor As IndoorSetting In indoors
                            If indoor.FileWrite = Permissions.NotAllowed OrElse indoor.ModelType = ModelTypes.DxIF0to10 Then
                                Continue For
                            End If
                            datasMax += 1
                        Next

                        Dim outdoors As List(Of OutdoorSetting) = _
                            Me.Settings.OutdoorSettings.GetOutdoorListToServer( _
                                serverInfo.No, Me.EquipmentEntity, Me.Settings.ZoneSetting)

                        For Each outdoor As OutdoorSetting In outdoors
                            ' Outdoor rows count multi units on this server whose FileWrite is not
                            ' NotAllowed.
                            If outdoor.FileWrite <> Permissions.NotAllowed AndAlso outdoor.IsMulti Then
                                datasMax += 1
                            End If
                        Next

                        ' Each digital IO interface and each pulse interface adds one more row.
                        datasMax += serverInfo.DigitalIOCount
                        datasMax += serverInfo.PulseCount

                        ' データ数
                        dataCountLine = String.Format("0x{0:X4}", datasMax)

                        ' Each row takes 9 bytes plus 4 more for the group: 3 indoor, 1 outdoor, 1
                        ' digital IO and no pulse give 5 rows, a count of "0x0005" and a total of
                        ' 5 * 9 + 4 = 49, "0x0031".
                        datasMax = datasMax * 9 + 4
                        ' データ群バイト数
                        totalCountLine = String.Format("0x{0:X4}", datasMax)
                        ' Unit numbers start after hex 2000, so the first written unit gets
                        ' 0x2001.
                        Dim baseUnitNo As Integer = Integer.Parse("2000", System.Globalization.NumberStyles.HexNumber)
                        Dim baseNo As Integer = 0
                        Dim parents As New Dictionary(Of Integer, String)

                        Dim targets As List(Of IndoorSetting) = Me.Settings.ZoneSetting.GetIndoorListToServer(serverInfo.No)
                        targets.Sort()

                        baseNo = baseUnitNo
                        parents.Clear()

                        ' The first pass numbers units in the same sorted order as the second and
                        ' records each parent's number by its No, so that a child can refer to its
                        ' parent.
                        For Each target As IndoorSetting In targets
                            If target.FileWrite <> Permissions.NotAllowed AndAlso target.ModelType <> ModelTypes.DxIF0to10 Then
                                baseNo += 1
                                If (target.ParentID = 0) Then
                                    parents.Add(target.No, String.Format("0x{0:X4}", baseNo))
                                End If
                            End If
                        Next
                        ' A parent row starts with 0x0000 and a child row with its parent's
                        ' number. Parent No 5 followed by its child gives "0x0000,0x2001,..." and
                        ' "0x2001,0x2002,...".
                        For Each target As IndoorSetting In targets
                            ' ゲートウェイ直下の機器	0x01, 0x00 (not OUModule)
                            Dim isAddFileValue As Boolean = True
                            If target.FileWrite <> Permissions.NotAllowed AndAlso target.ModelType <> ModelTypes.DxIF0to10 Then
                                If target.ParentID = 0 Then
                                    detailLine = String.Format("{0}0x0000", detailLine)
                                    isAddFileValue = False
                                End If
                                baseUnitNo += 1
                                ' ユニットのユニーク
                                If isAddFileValue Then
                                    ' The child's ParentID must be the No of a counted parent on
                                    ' the same server, or this dictionary lookup throws.
                                    detailLine = String.Format("{0}{1}", detailLine, parents(target.ParentID))
                                    detailLine = String.Format("{0},0x{1:X4}", detailLine, baseUnitNo)
                                Else
                                    detailLine = String.Format("{0},0x{1:X4}", detailLine, baseUnitNo)
                                End If

                                ' SIOアドレス	0x01
                                detailLine = String.Format("{0},0x{1:X2}", detailLine, target.InterfaceNo)

                                ' SIO内アドレス	0x01 ~ 0x0F
                                detailLine = String.Format("{0},0x{1:X2}", detailLine, target.LineAddress)

                                Dim indoorCapacity As IndoorCapacity = Me.EquipmentEntity.GetIndoorCapacity(target.ModelType, target.CapacityNo)
                                Dim paramIndoor As ParameterTable = Me.EquipmentEntity.GetParameterTable(indoorCapacity.ManagementNo)
                                ' X1 and X2 come from the parameter table named by the capacity's
                                ' ManagementNo, followed by the unit's ModelNo.
                                detailLine = String.Format("{0},0x{1:X2}", detailLine, paramIndoor.X1)
                                detailLine = String.Format("{0},0x{1:X2}", detailLine, paramIndoor.X2)
                                detailLine = String.Format("{0},0x{1:X2}", detailLine, target.ModelNo)
                                detailLine = String.Format("{0}{1}", detailLine, vbCrLf)
                            End If
                        Next

                        Dim outdoorTargets As List(Of OutdoorSetting) = Me.Settings.OutdoorSettings.GetOutdoorListToServer( _
                            serverInfo.No, Me.EquipmentEntity, Me.Settings.ZoneSetting)
                        outdoorTargets.Sort()

                        ' Outdoor numbering continues from the last indoor number, and the parent
                        ' map is cleared so that outdoor No values are never looked up among the
                        ' indoor ones.
                        baseNo = baseUnitNo
                        parents.Clear()

                        For Each target As OutdoorSetting In outdoorTargets
                            If target.FileWrite <> Permissions.NotAllowed AndAlso target.IsMulti Then
                                baseNo += 1
                                If (target.ParentID = 0) Then
                                    parents.Add(target.No, String.Format("0x{0:X4}", baseNo))
                                End If
                            End If
                        Next
                        For Each target As OutdoorSetting In outdoorTargets
                            ' ゲートウェイ直下の機器	0x01, 0x00 (not OUModule)
                            Dim isAddFileValue As Boolean = True
                            If target.FileWrite <> Permissions.NotAllowed AndAlso target.IsMulti Then
                                If target.ParentID = 0 Then
                                    detailLine = String.Format("{0}0x0000", detailLine)
                                    isAddFileValue = False
                                End If
                                baseUnitNo += 1
                                If isAddFileValue Then
                                    detailLine = String.Format("{0}{1}", detailLine, parents(target.ParentID))
                                    detailLine = String.Format("{0},0x{1:X4}", detailLine, baseUnitNo)
                                Else
                                    detailLine = String.Format("{0},0x{1:X4}", detailLine, baseUnitNo)
                                End If

                                ' SIOアドレス	0x41
                                detailLine = String.Format("{0},0x{1:X2}", detailLine, target.InterfaceNo)

                                ' SIO内アドレス	0x01 ~ 0x0F
                                detailLine = String.Format("{0},0x{1:X2}", detailLine, target.LineAddress)

                                ' 管理No.	600
                                Dim outdoorCapacity As OutdoorCapacity = Me.EquipmentEntity.GetOutdoorCapacity(target.UnitType, target.CapacityNo)
                                Dim paramIndoor As ParameterTable = Me.EquipmentEntity.GetParameterTable(outdoorCapacity.ManagementNo)
                                detailLine = String.Format("{0},0x{1:X2}", detailLine, paramIndoor.X1)
                                detailLine = String.Format("{0},0x{1:X2}", detailLine, paramIndoor.X2)

                                '機番	0x05
                                detailLine = String.Format("{0},0x{1:X2}", detailLine, target.ModelNo)
                                detailLine = String.Format("{0}{1}", detailLine, vbCrLf)
                            End If
                        Next

                        ' DIデータ追加　３行
                        If (serverInfo.DigitalIOCount > 0) Then
                            ' Each digital IO interface writes a fixed row: parent 0x0000, the
                            ' next unit number, 0x40 plus its InterfaceNo (interface 1 gives
                            ' 0x41), then 0x01, 0x0F, 0x70 and 0x01.
                            For di As Integer = 0 To serverInfo.DigitalIOCount - 1
                                ' ゲートウェイ直下の機器	0x00
                                detailLine = String.Format("{0}0x0000", detailLine)

                                ' ユニットのユニーク	0x20
                                baseUnitNo += 1
                                detailLine = String.Format("{0},0x{1:X2}", detailLine, baseUnitNo)

                                ' SIOアドレス	0x40+ケース内のデバイスのユニット内SIOアドレス
                                detailLine = String.Format("{0},0x{1:X2}", detailLine, _
                                                           Integer.Parse("40", System.Globalization.NumberStyles.HexNumber) + _
                                                           serverInfo.DigitalIOInterface(di).InterfaceNo)

                                ' SIO内アドレス(仮：0x01)
                                detailLine = String.Format("{0},0x01", detailLine)

                                ' 管理No.(機種区分)	0x0F
                                detailLine = String.Format("{0},0x0F", detailLine)

                                ' 機番	0x70
                                detailLine = String.Format("{0},0x70", detailLine)

                                detailLine = String.Format("{0},0x01{1}", detailLine, vbCrLf)
                            Next
                        End If

                        ' Pulse追加　３行
                        If (serverInfo.PulseCount > 0) Then
                            ' Pulse rows follow the same layout with 0x80 plus the interface
                            ' number and 0x71; Japan systems take the interface number from the
                            ' built-in pulse setting.
                            For p As Integer = 0 To serverInfo.PulseCount - 1
                                ' ゲートウェイ直下の機器	0x00
                                detailLine = String.Format("{0}0x0000", detailLine)

                                ' ユニットのユニーク	0x20
                                baseUnitNo += 1
                                detailLine = String.Format("{0},0x{1:X2}", detailLine, baseUnitNo)

                                ' SIOアドレス	0x80 + ケース内のデバイスのユニット内SIOアドレス
                                If SettingUtility.IsTouchScreenJapan(Me.Settings) Then
                                    detailLine = String.Format("{0},0x{1:X2}", detailLine, _
                                                               Integer.Parse("80", System.Globalization.NumberStyles.HexNumber) + _
                                                               Me.Settings.ControllerBuildInSetting.PulseInterface(p).InterfaceNo)
                                Else
                                    detailLine = String.Format("{0},0x{1:X2}", detailLine, _
                                                               Integer.Parse("80", System.Globalization.NumberStyles.HexNumber) + _
                                                               Me.Settings.ControllerSetting.PulseInterface(p).InterfaceNo)
                                End If
                                ' SIO内アドレス(仮：0x01)
                                detailLine = String.Format("{0},0x01", detailLine)

                                ' 管理No.(機種区分)	0x0F
                                detailLine = String.Format("{0},0x0F", detailLine)

                                ' 機番	0x71
                                detailLine = String.Format("{0},0x71", detailLine)

                                detailLine = String.Format("{0},0x01{1}", detailLine, vbCrLf)
                            Next
                        End If

                        ' The block is built for every slot that has a Body entry, in the order
                        ' fixed code, total bytes, row count, then the rows.
                        outputValue(i) = String.Format("{0}{1}{2}{3}{4}{5}{6}", _
                                        fixCodeLine, vbCrLf, _
                                        totalCountLine, vbCrLf, _
                                        dataCountLine, vbCrLf, _
                                        detailLine)
                    End If
                Next

                Dim fileValue As String = String.Format(template.GetTemplateValue(FormatAreas.Line, "-1"), outputValue)
                writer.Write(fileValue.Replace("\t", vbCrLf))   '''' Write Data.
                writer.Write(template.GetTemplateValue(FormatAreas.Footer, "-1"))   '''' Write Footer.
            End Using
        End Sub

        ''' <summary>
        ''' EE_PACKAGE2.txt output
        ''' </summary>
        ''' <param name="filePath">output path</param>
        ''' <param name="template">template file entity object</param>
        ''' <param name="serverNo">localServerNo</param>
        ''' <remarks>EE_PACKAGE2.txt output with localServerNo</remarks>
        Private Sub OutputTxtEpcPackage(ByVal filePath As String, ByVal template As TemplateEntity, ByVal serverNo As Integer)
            Dim ioCount As Integer = 1
            Dim fixCodeLine As String = String.Empty
            Dim dataCountLine As String = String.Empty
            Dim totalCountLine As String = String.Empty
            Dim detailLine As String = String.Empty

            Me.Encoding = template.Encoding
            If TypeOf Me.Encoding Is UTF8Encoding Then
                Me.Encoding = New UTF8Encoding(False)
            End If

            Dim serverInfo As ServerSetting
            If Settings.SystemType = SystemTypes.TouchScreen0Series Then
                serverInfo = Settings.IntelligentServerSettings(serverNo)
            Else
                serverInfo = Settings.ControllerSetting
            End If

            Using writer As New StreamWriter(filePath, False, Me.Encoding)
                writer.Write(template.GetTemplateValue(FormatAreas.Header, "-1"))    '''' Write Note.
                writer.Write(template.GetTemplateValue(FormatAreas.Type, "-1"))    '''' Write Information.

                If Me.Settings Is Nothing Then Exit Sub

                ' write data body
                Dim outputValue() As String = template.GetTemplateValue(FormatAreas.Line, "-1").Split("{"c)
                For i As Integer = 0 To outputValue.Length - 1
                    Dim formatInfo As FormatEntity = template.GetTemplate(FormatAreas.Body, i.ToString())
                    If Not formatInfo Is Nothing Then
                        Dim inputValue As String = formatInfo.Value
                        If inputValue.IndexOf(",") > 0 Then
                            inputValue = inputValue.Split(","c)(0)
                        End If

                        ' 固定コード	0x05, 0x00, 0x15, 0x00, 0x00
                        Dim now As DateTime = DateTime.Now
                        fixCodeLine = String.Format("0x{0:X2}{1:X2}{2:X2}", now.Year Mod 100, now.Month, now.Day)
                        fixCodeLine = String.Format("{0}{1:X2}", fixCodeLine, ioCount)

                        ' ゲートウェイ制御器のＩＰアドレス	0xC0, 0xA8, 0x01, 0x49
                        For Each seg As String In Settings.IntelligentServerSettings(serverNo).IPAddress.Split("."c)
                            fixCodeLine = String.Format("{0}{1:X2}", fixCodeLine, Convert.ToInt32(seg))
                        Next

                        ' データ数
                        Dim epcIndex As Integer = 0

                        ' Parameter table numbers already written (indoor)
                        Dim existParam As New List(Of Integer)

                        ' Each parameter table is written once per file, however many units share
                        ' it; existParam records the table numbers already written.
                        Dim targets As List(Of IndoorSetting) = Me.Settings.ZoneSetting.GetIndoorListToServer(serverInfo.No)
                        targets.Sort()
                        For Each target As IndoorSetting In targets
                            If target.FileWrite <> Permissions.NotAllowed AndAlso target.ModelType <> ModelTypes.DxIF0to10 Then
                                Dim indoorCapacity As IndoorCapacity = _
                                    Me.EquipmentEntity.GetIndoorCapacity(target.ModelType, target.CapacityNo)
                                Dim paramNo As Integer = 0
                                If SettingUtility.IsTouchScreenCT(Me.Settings) Then
                                    paramNo = indoorCapacity.ManagementNo
                                Else
                                    ' Outside CT systems, generic units in non-Japan systems use
                                    ' table &HFFFF instead of their ManagementNo.
                                    paramNo = If(Settings.CountryType <> CountryTypes.Japan AndAlso target.IsGeneric, &HFFFF, indoorCapacity.ManagementNo)
                                End If
                                If Not existParam.Contains(paramNo) Then
                                    existParam.Add(paramNo)

                                    Dim paramIndoor As ParameterTable = Me.EquipmentEntity.GetParameterTable(paramNo)
                                    ' A table row is X1, X2, the EPC count and each EPC code, as
                                    ' tab-separated two-digit hex values.
                                    detailLine = String.Format("{0}0x{1:X2}", detailLine, paramIndoor.X1)
                                    detailLine = String.Format("{0}{1}0x{2:X2}", detailLine, vbTab, paramIndoor.X2)
                                    detailLine = String.Format("{0}{1}0x{2:X2}", detailLine, vbTab, paramIndoor.Epc.Length)
                                    For epcCount As Integer = 1 To paramIndoor.Epc.Length
                                        detailLine = String.Format("{0}{1}0x{2:X2}", detailLine, vbTab, paramIndoor.Epc(epcCount - 1))
                                    Next
                                    detailLine = String.Format("{0}{1}", detailLine, vbCrLf)

                                    ' Each table with EPC codes adds its code count plus 3 bytes,
                                    ' and tables without codes add nothing.
                                    If paramIndoor.Epc.Length <> 0 Then
                                        epcIndex += paramIndoor.Epc.Length + 3
                                    End If
                                End If
                            End If
                        Next

                        ' Parameter table numbers already written (outdoor)
                        Dim existOutdoorParam As New List(Of Integer)

                        Dim outdoorTargets As List(Of OutdoorSetting) = Me.Settings.OutdoorSettings.GetOutdoorListToServer( _
                            serverInfo.No, Me.EquipmentEntity, Me.Settings.ZoneSetting)
                        outdoorTargets.Sort()
                        For Each target As OutdoorSetting In outdoorTargets
                            If target.FileWrite <> Permissions.NotAllowed AndAlso target.IsMulti Then
                                Dim outdoorCapacity As OutdoorCapacity = Me.EquipmentEntity.GetOutdoorCapacity(target.UnitType, target.CapacityNo)
                                ' Outdoor tables are de-duplicated in a separate list, so a number
                                ' already used by an indoor table is still written again here.
                                If Not existOutdoorParam.Contains(outdoorCapacity.ManagementNo) Then
                                    existOutdoorParam.Add(outdoorCapacity.ManagementNo)

                                    Dim paramOutdoor As ParameterTable = Me.EquipmentEntity.GetParameterTable(outdoorCapacity.ManagementNo)
                                    detailLine = String.Format("{0}0x{1:X2}", detailLine, paramOutdoor.X1)
                                    detailLine = String.Format("{0}{1}0x{2:X2}", detailLine, vbTab, paramOutdoor.X2)
                                    detailLine = String.Format("{0}{1}0x{2:X2}", detailLine, vbTab, paramOutdoor.Epc.Length)
                                    For epcCount As Integer = 1 To paramOutdoor.Epc.Length
                                        detailLine = String.Format("{0}{1}0x{2:X2}", detailLine, vbTab, paramOutdoor.Epc(epcCount - 1))
                                    Next
                                    detailLine = String.Format("{0}{1}", detailLine, vbCrLf)

                                    If paramOutdoor.Epc.Length <> 0 Then
                                        epcIndex += paramOutdoor.Epc.Length + 3
                                    End If
                                End If
                            End If
                        Next

                        ' データ覧数
                        dataCountLine = String.Format("0x{0:X2}", existParam.Count + existOutdoorParam.Count)

                        ' データ群バイト数
                        totalCountLine = String.Format("0x{0:X4}", epcIndex + 3)

                        ' Tables with 4 and 2 EPC codes and one outdoor table with 5 give 7 + 5 +
                        ' 8 = 20, a total of "0x0017" (20 + 3) and a count of "0x03". Tables
                        ' without EPC codes still count as rows.
                        outputValue(i) = String.Format("{0}{1}{2}{3}{4}{5}{6}", _
                                        fixCodeLine, vbCrLf, _
                                        totalCountLine, vbCrLf, _
                                        dataCountLine, vbCrLf, _
                                        detailLine)
                    End If
                Next

                Dim fileValue As String = String.Format(template.GetTemplateValue(FormatAreas.Line, "-1"), outputValue)
                writer.Write(fileValue.Replace("\t", vbCrLf))   '''' Write Data.
                writer.Write(template.GetTemplateValue(FormatAreas.Footer, "-1"))   '''' Write Footer.
            End Using
        End Sub

        ''' <summary>
        ''' Output Def Def Copy file.
        ''' </summary>
        ''' <param name="filePath"></param>
        ''' <param name="template"></param>
        ''' <remarks></remarks>
        Private Sub OutputDefCopyFile(ByVal filePath As String, ByVal template As TemplateEntity)

            Dim ndiFile As String = String.Empty

            If Not Me.Settings Is Nothing Then
                ' For SCOUNT.DEF the source path is the application folder plus the Source area,
                ' used as it stands.
                If template.FileName.IndexOf("SCOUNT.DEF") <> -1 Then
                    Me.Encoding = template.Encoding

                    '''' Get template file path.
                    ndiFile = String.Format("{0}\{1}", VALRIVIA.Framework.Util.AppUtils.GetAppPath(), template.GetTemplateValue(FormatAreas.Source, "-1"))
                Else
                    ' For other files "(countory)" is removed from the target path, and a "{0}" in
                    ' the source path is replaced by CodeFileLanguage, so "codes\{0}\X.DEF" picks
                    ' the folder for the configured language.
                    filePath = filePath.Replace("(countory)", String.Empty)
                    Me.Encoding = template.Encoding
                    '''' Get template file path.
                    ndiFile = String.Format("{0}\{1}", VALRIVIA.Framework.Util.AppUtils.GetAppPath(), template.GetTemplateValue(FormatAreas.Source, "-1"))
                    ' フォルダ名、ファイル名が、{}で定義されていれば、言語で置換する。
                    If ndiFile.IndexOf("{"c) >= 0 Then
                        ndiFile = String.Format(ndiFile, Me.Settings.SystemSetting.CodeFileLanguage)
                    End If
                End If

                ' A missing source file writes nothing and leaves any existing target in place.
                If IO.File.Exists(ndiFile) Then
                    ' Overwrite backup file.
                    If IO.File.Exists(filePath) Then
                        ' Attributes are reset first because File.Copy with overwrite fails on a
                        ' read-only target.
                        IO.File.SetAttributes(filePath, FileAttributes.Normal)
                    End If
                    IO.File.Copy(ndiFile, filePath, True)
                End If
            End If

        End Sub

        ''' <summary>
        ''' Output defcopy file.
        ''' </summary>
        ''' <param name="filePath">file path</param>
        ''' <param name="template">template</param>
        ''' <remarks>
        ''' change default 'CF' to system setting.
        ''' </remarks>
        Private Sub OutputDefSelectCopyFile(ByVal filePath As String, ByVal template As TemplateEntity)

            If Not Me.Settings Is Nothing Then
                Dim isTile As Boolean = True
                ' The Type area has the form "SYSTEM,PropertyName"; the property's value is used
                ' as the key into the Source area.
                Dim parameters() As String = template.GetTemplateValue(FormatAreas.Type).Split(","c)

                Dim value As String = String.Empty

                ' When the first item is not SYSTEM, value stays empty and the Source area is read
                ' with an empty key.
                Select Case (isTile = parameters(0).Equals("SYSTEM", StringComparison.InvariantCultureIgnoreCase))
                    Case True
                        value = VALRIVIA.Framework.Util.ReflectionUtils.GetPropertyValue(parameters(1), Me.Settings.SystemSetting).ToString()
                End Select

                ' The path from the Source area is used without the application folder in front of
                ' it.
                Dim ndiFile As String = template.GetTemplateValue(FormatAreas.Source, value)
                If IO.File.Exists(ndiFile) Then
                    ' Overwrite backup file.
                    If IO.File.Exists(filePath) Then
                        IO.File.SetAttributes(filePath, FileAttributes.Normal)
                    End If
                    IO.File.Copy(ndiFile, filePath, True)
                End If
            End If

        End Sub

#Region "Add Output in EW series that select interface from Export External Device"
        ''' <summary>
        ''' Output Def Add file.
        ''' </summary>
        ''' <param name="template">Template</param>
        ''' <remarks></remarks>
        Private Sub OutputDefIndoorFileAddFromExternal(ByVal writer As StreamWriter, ByVal template As TemplateEntity)

            ' Each DigitalIOEquipmentSetting adds one Line to the indoor file, written through the
            ' caller's writer.
            For Each dio As DigitalIOEquipmentSetting In Me.Settings.DigitalIOEquipmentSettings

                Dim outputValue() As String = template.GetTemplateValue(FormatAreas.Line, "-1").Split("{"c)
                For i As Integer = 0 To outputValue.Length - 1
                    ' A Body entry keyed "Ex" plus the index overrides the plain numbered entry
                    ' for these rows, so a template can give external equipment its own columns.
                    Dim formatInfo As FormatEntity = template.GetTemplate(FormatAreas.Body, String.Format("Ex{0}", i))
                    If formatInfo Is Nothing Then
                        formatInfo = template.GetTemplate(FormatAreas.Body, String.Format("{0}", i))
                    End If
                    If Not formatInfo Is Nothing Then
                        Dim inputValue As String = formatInfo.Value
                        ' splitValue starts as an empty array, so the behavior test below needs no
                        ' Nothing check.
                        Dim splitValue() As String = New String() {}

                        If inputValue.IndexOf(",") > 0 Then
                            splitValue = inputValue.Split(","c)
                            inputValue = splitValue(0)
                        End If

                        If inputValue.StartsWith("const", StringComparison.OrdinalIgnoreCase) Then
                            outputValue(i) = inputValue.Substring(5)
                        ElseIf inputValue.StartsWith("doorlockchannel", StringComparison.OrdinalIgnoreCase) Then
                            outputValue(i) = Me.Settings.GetChannelSerialNo(dio.DoorLockChannel, IOFunctions.DoorLock).ToString()
                        ElseIf inputValue.StartsWith("firealarmchannel", StringComparison.OrdinalIgnoreCase) Then
                            outputValue(i) = Me.Settings.GetChannelSerialNo(dio.FireAlarmChannel, IOFunctions.FireAlarm).ToString()
                        ElseIf inputValue.StartsWith("powermeterchannel", StringComparison.OrdinalIgnoreCase) Then
                            outputValue(i) = Me.GetPowerMeterNo(dio.PowerMeterChannel).ToString()
                        ElseIf inputValue.StartsWith("ChannelSerialNo", StringComparison.OrdinalIgnoreCase) Then
                            ' The first parameter is ioFunction name
                            Dim ioFunction As IOFunctions = StringUtility.GetMatchEnum(Of IOFunctions)(formatInfo.SubValue(0), True)
                            outputValue(i) = Me.Settings.GetChannelSerialNo(dio.GetChannelValue(ioFunction), ioFunction).ToString()
                        ElseIf inputValue.StartsWith("UnitAlarmSerialNo", StringComparison.OrdinalIgnoreCase) Then
                            ' 104113 - CY 3156
                            Dim multiIOs() As IOFunctions = New IOFunctions() {IOFunctions.UnitAlarmOutput, IOFunctions.SystemAlarmOutput}
                            outputValue(i) = Me.Settings.GetChannelSerialNoMultiIO(dio.GetChannelValue(IOFunctions.UnitAlarmOutput), multiIOs).ToString()
                        Else
                            ' Any other key names a property of the equipment setting read by
                            ' reflection.
                            Dim resultValue As Object = VALRIVIA.Framework.Util.ReflectionUtils.GetPropertyValue(inputValue, dio)
                            outputValue(i) = resultValue.ToString()
                        End If

                        If splitValue.Length > 1 Then ' Parameter values.
                            Me.ManufactureParameter(splitValue(1), outputValue(i), formatInfo.SubValue)
                            If System.String.Equals(splitValue(1).ToLowerInvariant(), "format") Then
                                Me.GlobalizeParameter(formatInfo.Type, outputValue(i), formatInfo.SubValue(0))
                            Else
                                Me.GlobalizeParameter(formatInfo.Type, outputValue(i))
                            End If
                        Else
                            Me.GlobalizeParameter(formatInfo.Type, outputValue(i))
                        End If

                    End If
                Next

                Dim fileValue As String = String.Format(template.GetTemplateValue(FormatAreas.Line, "-1"), outputValue)
                writer.Write(fileValue.Replace("\t", vbCrLf))   '''' Write Data.

            Next

        End Sub
#End Region

        ''' <summary>
        ''' output def enhanced interface file
        ''' </summary>
        ''' <param name="filePath">save path</param>
        ''' <param name="template">Template</param>
        ''' <remarks></remarks>
        Private Sub OutputDefEnhancedInterfaceFile(ByVal filePath As String, ByVal template As TemplateEntity)

            Me.SetEncoding(template)
            Dim builder As New StringBuilder()

            Using writer As New StreamWriter(filePath, False, Me.Encoding)
                writer.Write(template.GetTemplateValue(FormatAreas.Header, "-1"))
                writer.Write(template.GetTemplateValue(FormatAreas.Type, "-1"))

                If Me.Settings Is Nothing Then
                    Exit Sub
                End If

                ' SourceType must contain a comma, because the second item selects the functions
                ' to export.
                Dim types() As String = template.SourceType.Split(","c)
                Dim targetInterfaces As IOFunctions() = New IOFunctions() {}

                ' "faults", "inputs" and "outputs" select fixed groups of functions; any other
                ' text is matched to a single IOFunctions name.
                Select Case types(1).ToLowerInvariant()
                    Case "faults"
                        targetInterfaces = New IOFunctions() {IOFunctions.UnitAlarmOutput, IOFunctions.SystemAlarmOutput}
                        Exit Select
                    Case "inputs"
                        targetInterfaces = New IOFunctions() {IOFunctions.Stoppage, IOFunctions.Operation, IOFunctions.DoorLock, IOFunctions.FireAlarm, IOFunctions.Demand, IOFunctions.General, IOFunctions.PowerMeter}
                        Exit Select
                    Case "outputs"
                        targetInterfaces = New IOFunctions() {IOFunctions.UnitAlarmOutput, IOFunctions.SystemAlarmOutput, IOFunctions.DeviceProhibitedHandOutput, IOFunctions.OperationOutput, IOFunctions.DeviceOperationOutput, IOFunctions.RefrigerantLeakageOutput}
                        Exit Select
                    Case Else
                        targetInterfaces = New IOFunctions() {StringUtility.GetMatchEnum(Of IOFunctions)(types(1), True)}
                        Exit Select
                End Select

                ' Each function in the group yields one line per interface detail returned by
                ' GetTargetInterfaces, and the whole group is passed along for the MultiIoSerialNo
                ' column.
                For Each targetIO As IOFunctions In targetInterfaces
                    For Each detail As InterfaceDetail In SettingUtility.GetTargetInterfaces(Me.Settings, targetIO)
                        builder.AppendLine(Me.GetEnhancedDioFormattedLine(detail, targetInterfaces, template))
                    Next
                Next

                ' Write to DEF file
                If builder.Length Then
                    writer.Write(builder.ToString())
                Else
                    ' Add unset output after
                    If Me.CheckArrayContains(types, "unsetoutput", True) Then
                        ' When no line was produced and "unsetoutput" is an option, one line from
                        ' the Unset Body entries is written so the file is not left without data.
                        writer.WriteLine(Me.GetUnsetOutputFormattedLine(template))
                    End If
                End If

            End Using
        End Sub

        ''' <summary>
        ''' Output Def External Digital IO file.
        ''' </summary>
        ''' <param name="filePath">file path</param>
        ''' <param name="template">template file entity object</param>
        ''' <remarks></remarks>
        Private Sub OutputDefExternalDigitalIOFile(ByVal filePath As String, ByVal template As TemplateEntity)
            Me.SetEncoding(template)
            Dim builder As New StringBuilder()

            Using writer As New StreamWriter(filePath, False, Me.Encoding)
                writer.Write(template.GetTemplateValue(FormatAreas.Header, "-1"))
                writer.Write(template.GetTemplateValue(FormatAreas.Type, "-1"))

                If Me.Settings Is Nothing Then
                    Exit Sub
                End If

                For Each dio As DigitalIOEquipmentSetting In Me.Settings.DigitalIOEquipmentSettings
                    ' Lines are appended without a line break, so each record's CRLF must come
                    ' from the template's Line.
                    builder.Append(Me.GetExternalDioSettingFormattedLine(dio, template))
                Next

                ' Write to DEF file
                If builder.Length Then
                    writer.Write(builder.ToString())
                End If

            End Using
        End Sub

        ''' <summary>
        ''' Output replace copy file.
        ''' </summary>
        ''' <remarks></remarks>
        Private Sub OutputReplaceCopyFile(ByVal filePath As String, ByVal template As TemplateEntity)
            ' The template is filled only when Settings exists and the source file is found;
            ' otherwise the method returns without deleting the existing target.
            Dim copyFilePath As String = Path.Combine(VALRIVIA.Framework.Util.AppUtils.GetAppPath(), template.GetTemplateValue(FormatAreas.Source))
            If Me.Settings Is Nothing OrElse Not IO.File.Exists(copyFilePath) Then Exit Sub

            ' Overwrite backup file.
            If IO.File.Exists(filePath) Then
                ' The old target is deleted before writing.
                IO.File.Delete(filePath)
            End If

            Dim copyFileData As String = String.Empty
            Me.SetEncoding(template)
            ' The source file is read with the template's encoding and used as a composite format
            ' string, so any literal braces in it must be doubled.
            Using copyFileReader As New StreamReader(copyFilePath, Me.Encoding)
                copyFileData = copyFileReader.ReadToEnd()
            End Using

            ' Convert to data tag collection
            Dim outputNo As Integer = Convert.ToInt32(template.GetTemplateValue(FormatAreas.Line))
            ' The Line area holds the highest tag number N, and the array has N + 1 slots: Line
            ' "2" gives tags 0, 1 and 2.
            Dim tagVals(outputNo) As String
            For tagNo As Integer = 0 To tagVals.Length - 1
                Dim formatInfo As FormatEntity = template.GetTemplate(FormatAreas.Body, tagNo.ToString())
                If formatInfo Is Nothing Then Continue For

                Dim properties() As String = formatInfo.Value.Split(","c)
                Dim source As Object = Nothing

                Select Case True
                    ' Each Body value names a source and a property, such as "SETTING,Name":
                    ' TCCLINK reads from TccLinkSetting, and SETTING reads from Settings itself.
                    Case properties(0).Equals("TCCLINK", StringComparison.InvariantCultureIgnoreCase)
                        source = VALRIVIA.Framework.Util.ReflectionUtils.GetPropertyValue(properties(1), Me.Settings.TccLinkSetting)

                    Case properties(0).Equals("SETTING", StringComparison.InvariantCultureIgnoreCase)
                        source = VALRIVIA.Framework.Util.ReflectionUtils.GetPropertyValue(properties(1), Me.Settings)

                End Select

                ' FORMAT applies the first SubValue as a format pattern to the raw value, SELECT
                ' passes the value's text to ManufactureParameter, and with no behavior the text
                ' is used directly. A tag with any other behavior stays Nothing and is written as
                ' empty text.
                If formatInfo.IsBehave Then
                    Select Case formatInfo.Behavior.ToUpperInvariant()
                        Case "FORMAT"
                            tagVals(tagNo) = String.Format(formatInfo.SubValue(0), source)
                        Case "SELECT"
                            tagVals(tagNo) = source.ToString()
                            Me.ManufactureParameter(formatInfo.Behavior, tagVals(tagNo), formatInfo.SubValue)
                    End Select
                Else
                    tagVals(tagNo) = source.ToString()
                End If
            Next

            ' Write copy file string to new file
            Using writer As New StreamWriter(filePath, False, Me.Encoding)
                ' Placeholders in the source text are replaced by tag number.
                Dim outputValue As String = String.Format(copyFileData, tagVals)
                writer.Write(outputValue)
            End Using
        End Sub

        ''' <summary>
        ''' Output SimpleSettingOutdoor file format
        ''' </summary>
        ''' <param name="filePath">file path</param>
        ''' <param name="template">template file entity object</param>
        ''' <remarks></remarks>
        Private Sub OutputSimpleSettingOutdoorFile(ByVal filePath As String, ByVal template As TemplateEntity)
            If Me.Settings Is Nothing Then Exit Sub
            Me.SetEncoding(template)

            Using writer As New StreamWriter(filePath, False, Me.Encoding)
                writer.Write(template.GetTemplateValue(FormatAreas.Header, "-1"))
                writer.Write(template.GetTemplateValue(FormatAreas.Type, "-1"))

                ' Rows come from GetIndoorListForSimpleSetting, one Line per entry.
                For Each indoor As IndoorSetting In Me.GetIndoorListForSimpleSetting()
                    Dim outputValue() As String = template.GetTemplateValue(FormatAreas.Line, "-1").Split("{"c)
                    For outputNo As Integer = 0 To outputValue.Length - 1
                        ' Get simple setting format information
                        Dim formatInfo As FormatEntity = template.GetTemplate(FormatAreas.Body, String.Format("Simple{0}", outputNo))
                        ' Get default format information
                        If formatInfo Is Nothing Then
                            ' A Body entry keyed "Simple" plus the index overrides the plain
                            ' numbered entry for this layout.
                            formatInfo = template.GetTemplate(FormatAreas.Body, String.Format("{0}", outputNo))
                        End If
                        If formatInfo IsNot Nothing Then
                            Dim propName As String = formatInfo.Value
                            ' Write to output format
                            If propName.StartsWith("const", StringComparison.OrdinalIgnoreCase) Then
                                outputValue(outputNo) = propName.Substring(5)
                            ElseIf propName.StartsWith("unitnameconst", StringComparison.OrdinalIgnoreCase) Then
                                ' unitnameconst uses the first SubValue as a format for the
                                ' outdoor unit number, so "Unit{0}" with number 3 writes "Unit3".
                                outputValue(outputNo) = String.Format(formatInfo.SubValue(0), indoor.OutdoorUnitNo)
                            Else
                                outputValue(outputNo) = VALRIVIA.Framework.Util.ReflectionUtils.GetPropertyValue(propName, indoor).ToString()
                            End If
                        End If
                    Next
                    Dim outputString As String = String.Format(template.GetTemplateValue(FormatAreas.Line, "-1"), outputValue)
                    writer.Write(outputString.Replace("\t", vbCrLf))   '''' Write Data.
                Next

            End Using
        End Sub

#Region "Common methods"
        ''' <summary>
        ''' Make the list of outputing outdoor.
        ''' </summary>
        ''' <param name="conditions">Making Conditions</param>
        ''' <returns>The list of outputing</returns>
        ''' <remarks></remarks>
        Private Function MakeOutputOutdoorList(ByVal conditions As IList(Of String)) As OutdoorSetting()

            Dim outdoors As New List(Of OutdoorSetting)
            For Each outdoor As OutdoorSetting In Me.Settings.OutdoorSettings

                ' The settings are cloned so that the numbering and rows added below never change
                ' Settings itself.
                outdoors.Add(outdoor.Clone())

            Next

            '''' Insert composite oudoor

            Dim insertNo As Integer = 0

            ' The loop bound is fixed at the starting count, and insertNo shifts the index past
            ' rows already inserted, so each original unit is visited once.
            For i As Integer = 0 To outdoors.Count - 1

                Dim targetOutdoor As OutdoorSetting = outdoors.Item(i + insertNo)
                Dim capacity As OutdoorCapacity = _
                    Me.EquipmentEntity.GetOutdoorCapacity(targetOutdoor.UnitType, targetOutdoor.CapacityNo)

                '' Insert additional outdoor unit. it is n-1 units when the model is n.
                For j As Integer = 1 To capacity.CombinedModel.Count - 1
                    ' A unit whose capacity lists n combined models gets n - 1 clones right after
                    ' it. A unit with No 10 and three models is followed by No 11 and No 12, with
                    ' ParentID 10, ModelNo 2 and 3, and the second and third model names.
                    Dim insertOutdoor As OutdoorSetting = targetOutdoor.Clone()

                    insertOutdoor.No = targetOutdoor.No + j
                    insertOutdoor.ParentID = targetOutdoor.No
                    insertOutdoor.ModelNo = j + 1
                    insertOutdoor.ModelName = capacity.CombinedModel(j)

                    outdoors.Insert(i + insertNo + j, insertOutdoor)
                Next

                If capacity.CombinedModel.Count > 1 Then
                    insertNo += capacity.CombinedModel.Count - 1
                End If

            Next

            '''' Insert additional outdoor for IMS. 

            '''' In indoor unit, there are setting information of outdoor unit.
            '''' Convert additional setting to outdoor unit for IMS.
            For Each indoor As IndoorSetting In Me.Settings.ZoneSetting.GetIndoorList()

                ' Each non-multi indoor unit whose FileWrite is Allowed adds an outdoor row built
                ' from its own capacity data.
                If indoor.FileWrite <> Permissions.Allowed OrElse indoor.IsMulti Then
                    Continue For
                End If

                '''' Create additioanl outdoor unit setting.
                Dim indoorCapacity As IndoorCapacity = Me.EquipmentEntity.GetIndoorCapacity(indoor.ModelType, indoor.CapacityNo)
                ' The outdoor capacity is looked up by the indoor UnitType and the OutdoorNo of
                ' its capacity entry.
                Dim outdoorCapacity As OutdoorCapacity = Me.EquipmentEntity.GetOutdoorCapacity(indoor.UnitType, indoorCapacity.OutdoorNo)
                Dim outdoor As New OutdoorSetting(indoor, indoorCapacity, outdoorCapacity)

                outdoor.No = indoor.OutdoorUnitNo
                outdoor.LocalSerialNo = indoor.OutdoorLocalSerialNo
                ' IndoorSerialNo keeps the indoor ModelID so that the whm_out_map pass can find
                ' this unit's indoor again.
                outdoor.IndoorSerialNo = indoor.ModelID

                outdoors.Add(outdoor)
            Next

            Dim customInterfaces As New Dictionary(Of String, Integer)
            For Each outdoor As OutdoorSetting In outdoors
                Dim key As String = outdoor.Server.ToString() + outdoor.InterfaceNo.ToString()

                If outdoor.IsCustom OrElse outdoor.IsGeneric Then
                    If Not customInterfaces.ContainsKey(key) Then
                        customInterfaces.Add(key, 0)
                    End If
                Else
                    If Not customInterfaces.ContainsKey(key) Then
                        customInterfaces.Add(key, 1)
                    Else
                        customInterfaces(key) += 1
                    End If
                End If
            Next

            Return outdoors.ToArray()
        End Function

        ''' <summary>
        ''' Converts the group count of connected indoor unit to string.
        ''' </summary>
        ''' <param name="indoor">indoor setting entity object</param>
        ''' <returns>group count</returns>
        ''' <remarks>Group Count: Count of parent and child unit.</remarks>
        Private Function GetIndoorUnitGroupCount(ByVal indoor As IndoorSetting) As Integer
            ' Non-multi units have no group and give 0.
            If Not indoor.IsMulti Then
                Return 0
            End If

            Dim groupKey As Integer = indoor.Server
            Dim groupCount As Integer = 1

            Dim targets As List(Of IndoorSetting) = Me.Settings.ZoneSetting.GetIndoorListToServer(groupKey)
            targets.Sort()

            ' Counts the indoor units on the same server whose ParentID equals this unit's
            ' ModelID; a parent with two children gives 3.
            For Each target As IndoorSetting In targets
                If indoor.ModelID = target.ParentID Then
                    groupCount += 1
                End If
            Next

            Return groupCount
        End Function

        ''' <summary>
        ''' Get controller relay csv file line
        ''' </summary>
        ''' <param name="relay">controller relay setting entity</param>
        ''' <param name="counterNo">count</param>
        ''' <param name="targetIOFunction">target I/O function</param>
        ''' <returns>csv file line</returns>
        ''' <remarks></remarks>
        Private Function GetControllerIOChannelLine(ByVal relay As RelayInterface, ByVal counterNo As Integer, ByVal targetIOFunction As IOFunctions) As String
            Dim line As String = String.Empty

            ' Returns empty unless the channel serves the target function, and power meter
            ' channels are always excluded.
            If Not relay.Channels(counterNo).IOFunction = targetIOFunction OrElse relay.Channels(counterNo).IOFunction = IOFunctions.PowerMeter Then
                Return line
            End If

            ' The unique interface number is looked up with the zero-based interface number; a
            ' negative result means no interface, so no line is written.
            Dim faceNo As Integer = Me.Settings.GetInterfaceUniqueNo(0, 0, (relay.InterfaceNo - 1), IFFunctions.ControllerIO)
            If faceNo >= 0 Then
                line = Me.Settings.GetChannelSerialNo(faceNo, targetIOFunction).ToString()
            Else
                Return line
            End If

            ' The second column is 20 for fault signals and 10 for other functions, and the third
            ' is the zero-based interface number.
            If targetIOFunction = IOFunctions.FaultSignal Then
                line = String.Format("{0},20", line)
            Else
                line = String.Format("{0},10", line)
            End If

            line = String.Format("{0},{1}", line, relay.InterfaceNo - 1)


            ' The channel's signal logic is appended for door lock, fire alarm and demand only
            ' when SystemSetting has a SignalLogic property equal to 1. Serial 3 on interface 2
            ' gives "3,10,1" and, with that logic enabled and a channel logic of 1, "3,10,1,1".
            Select Case targetIOFunction
                Case IOFunctions.DoorLock, IOFunctions.FireAlarm, IOFunctions.Demand
                    Dim info As Reflection.PropertyInfo = GetType(SystemSetting).GetProperty("SignalLogic")
                    If Not info Is Nothing Then
                        If CInt(info.GetValue(Me.Settings.SystemSetting, Nothing)) = 1 Then
                            line = String.Format("{0},{1}", line, CInt(relay.Channels(counterNo).SignalLogic))
                        End If
                    End If

            End Select

            Return line
        End Function

        ''' <summary>
        ''' Get io kit relay csv file line
        ''' </summary>
        ''' <param name="relay">relay entity</param>
        ''' <param name="counterNo">count number</param>
        ''' <param name="targetIOFunction">target I/O function</param>
        ''' <param name="serverNo">server number</param>
        ''' <returns>csv file line</returns>
        ''' <remarks></remarks>
        Private Function GetIOKitChannelLine(ByVal relay As IOKitInterface, ByVal counterNo As Integer, ByVal targetIOFunction As IOFunctions, ByVal serverNo As Integer) As String
            Dim line As String = String.Empty

            If Not relay.Channels(counterNo).IOFunction = targetIOFunction OrElse relay.Channels(counterNo).IOFunction = IOFunctions.PowerMeter Then
                Return line
            End If

            ' The lookup uses the kit index as server number, interface 1 and the channel index.
            Dim faceNo As Integer = Me.Settings.GetInterfaceUniqueNo(serverNo, 1, counterNo, IFFunctions.IOKit)
            If faceNo >= 0 Then
                line = Me.Settings.GetChannelSerialNo(faceNo, targetIOFunction).ToString()
            Else
                Return line
            End If

            line = String.Format("{0},{1}", line, serverNo)

            Dim channel As Integer = counterNo
            ' On IOKit1 kits, channels from 8 upward are renumbered from 0, so channel 10 is
            ' written as 2.
            If relay.ChannelCountType = IOKitChannelCountTypes.IOKit1 AndAlso counterNo >= 8 Then
                channel = counterNo - 8
            End If
            line = String.Format("{0},{1}", line, channel)

            ' The signal logic column is added only for door lock and fire alarm, not for demand.
            Select Case targetIOFunction
                Case IOFunctions.DoorLock, IOFunctions.FireAlarm
                    Dim info As Reflection.PropertyInfo = GetType(SystemSetting).GetProperty("SignalLogic")
                    If Not info Is Nothing Then
                        If CInt(info.GetValue(Me.Settings.SystemSetting, Nothing)) = 1 Then
                            line = String.Format("{0},{1}", line, CInt(relay.Channels(counterNo).SignalLogic))
                        End If
                    End If

            End Select
            Return line
        End Function

        ' EW series
        ''' <summary>
        ''' Get generic interface unit formatted line
        ''' </summary>
        ''' <param name="relay">relay entity</param>
        ''' <param name="counterNo">count</param>
        ''' <param name="targetIOFunction">target I/O function</param>
        ''' <param name="serverNo">server number</param>
        ''' <param name="interfaceNo">interface number</param>
        ''' <returns>csv file line</returns>
        ''' <remarks></remarks>
        Private Function GetIDioChannelLine(ByVal relay As RelayInterface, ByVal counterNo As Integer, ByVal targetIOFunction As IOFunctions, ByVal serverNo As Integer, ByVal interfaceNo As Integer) As String
            ' Returns empty for channels of another function and for power meter channels.
            If Not relay.Channels(counterNo).IOFunction = targetIOFunction OrElse relay.Channels(counterNo).IOFunction = IOFunctions.PowerMeter Then
                Return String.Empty
            End If
            Dim line As String = String.Empty

            ' A negative unique number means the channel has no interface entry and yields no
            ' line.
            Dim faceNo As Integer = Me.Settings.GetInterfaceUniqueNo(serverNo, interfaceNo, counterNo, IFFunctions.DigitalIO)
            If faceNo < 0 Then
                Return String.Empty
            Else
                line = Me.Settings.GetChannelSerialNo(faceNo, targetIOFunction).ToString()
            End If

            Dim [interFace] As Integer
            If Me.Settings.SystemType = SystemTypes.TouchScreen0Series Then
                ' In intelligent setting, interface number is 100 + 10 * server_no + io_kit_interface_no(1-4).
                [interFace] = 100 + (serverNo * 10) + relay.InterfaceNo
            Else
                ' In standard setting, interface number is 110 + io_kit_interface_no(1-4).
                [interFace] = 110 + relay.InterfaceNo
            End If
            ' Server 2, interface 3 gives 123 on the 0-series type and 113 elsewhere.
            line = String.Format("{0},{1}", line, [interFace])


            Dim channel As Integer = counterNo
            ' Channels from 8 upward are renumbered from 0 on every interface here, not only on
            ' particular kit types.
            If counterNo >= 8 Then
                channel = counterNo - 8
            End If
            line = String.Format("{0},{1}", line, channel)

            Select Case targetIOFunction
                Case IOFunctions.DoorLock, IOFunctions.FireAlarm, IOFunctions.Demand
                    Dim info As Reflection.PropertyInfo = GetType(SystemSetting).GetProperty("SignalLogic")
                    If Not info Is Nothing Then
                        If CInt(info.GetValue(Me.Settings.SystemSetting, Nothing)) = 1 Then
                            line = String.Format("{0},{1}", line, CInt(relay.Channels(counterNo).SignalLogic))
                        End If
                    End If
            End Select
            Return line
        End Function

        ''' <summary>
        ''' Get Import Interface formatted line (Version 11.00.00 and later)
        ''' </summary>
        ''' <param name="relay">relay entity</param>
        ''' <param name="serverNo">server number (intelligent setting only)</param>
        ''' <param name="interfaceNo">interface number</param>
        ''' <param name="counterNo">counter number</param>
        ''' <param name="targetIOFunction">target I/O function (IOFunctions)</param>
        ''' <param name="isBuiltIn">True if built-in IO; False if external IO (True/False)</param>
        ''' <returns>line (String)</returns>
        ''' <remarks></remarks>
        Private Function GetEnhancedDioChannelLine(ByVal relay As RelayInterface, ByVal serverNo As Integer, ByVal interfaceNo As Integer, ByVal counterNo As Integer, ByVal targetIOFunction As IOFunctions, ByVal isBuiltIn As Boolean) As String
            Dim line As String = String.Empty

            If Not relay.Channels(counterNo).IOFunction = targetIOFunction OrElse relay.Channels(counterNo).IOFunction = IOFunctions.PowerMeter Then
                Return line
            End If

            ' Built-in IO is looked up as ControllerIO and external IO as DigitalIO.
            Dim functionType As IFFunctions = If(isBuiltIn, IFFunctions.ControllerIO, IFFunctions.DigitalIO)
            Dim faceNo As Integer = Me.Settings.GetInterfaceUniqueNo(serverNo, interfaceNo, counterNo, functionType)
            If faceNo >= 0 Then
                line = Me.Settings.GetChannelSerialNo(faceNo, targetIOFunction).ToString()
            Else
                Return line
            End If

            ' The interface column is three digits: built-in IO writes "001", and external
            ' interface 2 writes "112". The channel column is the zero-based index unchanged.
            Dim [interFace] As Integer = If(isBuiltIn, 1, 110 + relay.InterfaceNo)
            line = String.Format("{0},{1:000}", line, [interFace])
            line = String.Format("{0},{1}", line, counterNo)

            ' Signal logic is always appended for door lock, fire alarm and demand, without the
            ' SystemSetting check the legacy builders make, so serial 5 on built-in channel 3
            ' gives "5,001,3,0" when the channel's logic is 0.
            Select Case targetIOFunction
                Case IOFunctions.DoorLock, IOFunctions.FireAlarm, IOFunctions.Demand
                    line = String.Format("{0},{1}", line, CInt(relay.Channels(counterNo).SignalLogic))

            End Select

            Return line
        End Function

        ''' <summary>
        ''' Get formatted line from template file information
        ''' </summary>
        ''' <param name="detail">The detail of interface</param>
        ''' <param name="targetIOs">Target I/O's to be added in the line</param>
        ''' <param name="template">The template entity</param>
        ''' <returns>The formatted line</returns>
        ''' <remarks></remarks>
        Private Function GetEnhancedDioFormattedLine(ByVal detail As InterfaceDetail, ByVal targetIOs As IOFunctions(), ByVal template As TemplateEntity) As String
            ' The Line is split on the template Separator only to size the value array; if
            ' Separator is a comma, "{0},{1},{2}" yields three values, filled from Body entries 0
            ' to 2.
            Dim values As String() = template.GetTemplateValue(FormatAreas.Line).Split(New String() {template.Separator}, StringSplitOptions.None)

            ' Process all formats
            For iFormat As Integer = 0 To values.Length - 1
                Dim format As FormatEntity = template.GetTemplate(FormatAreas.Body, iFormat.ToString(System.Globalization.CultureInfo.InvariantCulture))
                If format Is Nothing Then
                    Continue For
                End If

                Dim propName As String = format.Value
                Dim splitValue As String() = New String() {}
                Dim fieldValue As Object

                If propName.IndexOf(",") > 0 Then
                    splitValue = propName.Split(","c)
                    propName = splitValue(0)
                End If

                ' MultiIoSerialNo looks up the serial across the whole requested group,
                ' SystemAlarmSerialNo across the unit and system alarm outputs, and SerialNo
                ' across the detail's own function alone.
                If propName.StartsWith("MultiIoSerialNo", StringComparison.OrdinalIgnoreCase) Then
                    ' Get serial no based on list of targetIO
                    values(iFormat) = Me.Settings.GetChannelSerialNoMultiIO(detail.UniqueNo, targetIOs).ToString()
                ElseIf propName.StartsWith("SystemAlarmSerialNo", StringComparison.OrdinalIgnoreCase) Then
                    ' The system alarm failure status group(System Alarm + Cell Voltage Warning)
                    values(iFormat) = Me.Settings.GetChannelSerialNoMultiIO(detail.UniqueNo, New IOFunctions() {IOFunctions.UnitAlarmOutput, IOFunctions.SystemAlarmOutput}).ToString()
                ElseIf propName.StartsWith("SerialNo", StringComparison.OrdinalIgnoreCase) Then
                    values(iFormat) = Me.Settings.GetChannelSerialNo(detail.UniqueNo, detail.Channel.IOFunction).ToString()
                ElseIf propName.StartsWith("DeviceID", StringComparison.OrdinalIgnoreCase) Then
                    ' DeviceID is the detail's device ID followed directly by its channel ID, with
                    ' no separator.
                    values(iFormat) = detail.DeviceID & detail.ChannelID
                ElseIf propName.StartsWith("Channel", StringComparison.OrdinalIgnoreCase) Then
                    values(iFormat) = detail.FixChannelNo.ToString()
                Else
                    ' Any other key names a property of the detail's Channel read by reflection;
                    ' Convert.ToString turns a Nothing result into an empty string.
                    fieldValue = VALRIVIA.Framework.Util.ReflectionUtils.GetPropertyValue(propName, detail.Channel)
                    values(iFormat) = Convert.ToString(fieldValue)
                End If

                ' Process any subvalue functions (ROUND, SELECT, etc)
                If splitValue.Length > 1 Then
                    ' Only ManufactureParameter runs here; GlobalizeParameter is not applied to
                    ' these values.
                    Me.ManufactureParameter(splitValue(1), values(iFormat), format.SubValue)
                End If

            Next

            ' The line is formatted under the invariant culture.
            Return String.Format(System.Globalization.CultureInfo.InvariantCulture, template.GetTemplateValue(FormatAreas.Line), values)
        End Function

        ''' <summary>
        ''' Gets the formatted line created from template with the input relay into csv file line (IDT standard control)
        ''' </summary>
        ''' <param name="relay">The relay to create the line from</param>
        ''' <param name="counterNo">The normal close field number (1-index based)</param>
        ''' <param name="targetIOFunction">The target io function to set</param>
        ''' <param name="template">The template used to create the formatted line (FormatAreas.Line)</param>
        ''' <returns>Returns the formatted line</returns>
        ''' <remarks></remarks>
        Private Function GetPulseControllerFormattedLine(ByVal relay As RelayInterface, ByVal counterNo As Integer, ByVal targetIOFunction As IOFunctions, ByVal template As TemplateEntity) As String
            Dim channel As Channel = relay.Channels(counterNo)
            ' Only a channel that serves the target function and is a power meter produces a line.
            If Not channel.IOFunction = targetIOFunction OrElse Not (channel.IOFunction = IOFunctions.PowerMeter) Then
                Return String.Empty
            End If

            Dim format As String = template.GetTemplateValue(FormatAreas.Line)
            Dim values As String() = format.Split(New String() {template.Separator}, StringSplitOptions.None)
            For ivalue As Integer = 0 To values.Length - 1
                Dim fmt As FormatEntity = template.GetTemplate(FormatAreas.Body, ivalue.ToString(System.Globalization.CultureInfo.InvariantCulture))
                If fmt IsNot Nothing Then
                    ' Each Body value names a property of the channel, read by reflection, and
                    ' Convert.ToString turns Nothing into empty text.
                    Dim fieldValue As Object = VALRIVIA.Framework.Util.ReflectionUtils.GetPropertyValue(fmt.Value, channel)
                    values(ivalue) = Convert.ToString(fieldValue)
                End If
            Next
            Return String.Format(System.Globalization.CultureInfo.InvariantCulture, format, values)
        End Function

        ''' <summary>
        ''' Get pulse normal close controller io csv file line (Japan version only)
        ''' </summary>
        ''' <param name="relay">controller relay</param>
        ''' <param name="counterNo">counter number</param>
        ''' <param name="targetIOFunction">target I/O function</param>
        ''' <returns>csv file line</returns>
        ''' <param name="interfaceNo">interface number</param>
        ''' <param name="isBuiltInIO">TRUE will add, based on template, for builtInIO else for pulse interface</param>
        ''' <remarks></remarks>
        Private Function GetPulseControllerIOChannelLine(ByVal relay As RelayInterface, ByVal counterNo As Integer, ByVal targetIOFunction As IOFunctions, ByVal interfaceNo As Integer, Optional ByVal isBuiltInIO As Boolean = False) As String
            Dim line As String = String.Empty

            ' Only a channel that serves the target function and is a power meter produces a line.
            If Not relay.Channels(counterNo).IOFunction = targetIOFunction OrElse Not (relay.Channels(counterNo).IOFunction = IOFunctions.PowerMeter) Then
                Return line
            End If

            ' The unique-number lookup only decides whether the line exists; the serial number
            ' comes from the channel itself.
            If Me.Settings.GetInterfaceUniqueNo(0, interfaceNo, counterNo, IFFunctions.ControllerIO) < 0 Then
                Return line
            End If

            line = relay.Channels(counterNo).SerialNo.ToString()

            ' The interface column is "001" for built-in IO and 110 plus the interface number
            ' otherwise, and the channel column is 1-based, so pulse channel 0 on interface 2
            ' writes "...,112,1".
            Dim [interFace] As Integer = If(isBuiltInIO, 1, 110 + relay.InterfaceNo)
            line = String.Format("{0},{1:000}", line, [interFace])
            line = String.Format("{0},{1}", line, counterNo + 1)

            ' The pulse constant is appended in invariant number format only when SystemSetting
            ' has a PulseConstants property equal to 1.
            Dim info As Reflection.PropertyInfo = GetType(SystemSetting).GetProperty("PulseConstants")
            If Not info Is Nothing Then
                If CInt(info.GetValue(Settings.SystemSetting, Nothing)) = 1 Then
                    line = String.Format("{0},{1}", line, relay.Channels(counterNo).PulseConstants.ToString(System.Globalization.CultureInfo.InvariantCulture.NumberFormat))
                End If
            End If
            Return line
        End Function

        ''' <summary>
        ''' Gets the formatted setting from template with the built digital IO setting into a csv file line.
        ''' </summary>
        ''' <param name="dioDevice">DigitalIO to convert to csv line</param>
        ''' <param name="template">Template used to create the formatted line (FormatAreas.Line)</param>
        ''' <returns>Returns the formatted line</returns>
        ''' <remarks></remarks>
        Private Function GetExternalDioSettingFormattedLine(ByVal dioDevice As DigitalIOEquipmentSetting, ByVal template As TemplateEntity) As String
            Dim format As String = template.GetTemplateValue(FormatAreas.Line)
            Dim values As String() = format.Split(New String() {template.Separator}, StringSplitOptions.None)
            For ivalue As Integer = 0 To values.Length - 1
                Dim fmt As FormatEntity = template.GetTemplate(FormatAreas.Body, ivalue.ToString(System.Globalization.CultureInfo.InvariantCulture))
                If fmt IsNot Nothing Then
                    Dim propName As String = fmt.Value
                    ' A key such as "SerialNoDoorLock" loses its "SerialNo" prefix, the rest is
                    ' matched to an IOFunctions name, and the serial number for the device's
                    ' channel of that function is written.
                    If propName.StartsWith("SerialNo", StringComparison.OrdinalIgnoreCase) Then
                        Dim ioFunction As IOFunctions = StringUtility.GetMatchEnum(Of IOFunctions)(propName.Substring("SerialNo".Length), True)
                        values(ivalue) = Me.Settings.GetChannelSerialNo(dioDevice.GetChannelValue(ioFunction), ioFunction).ToString()
                    Else
                        ' Other keys name properties of the equipment setting read by reflection,
                        ' with Nothing written as empty text.
                        Dim fieldValue As Object = VALRIVIA.Framework.Util.ReflectionUtils.GetPropertyValue(fmt.Value, dioDevice)
                        values(ivalue) = Convert.ToString(fieldValue)
                    End If
                End If
            Next

            Return String.Format(System.Globalization.CultureInfo.InvariantCulture, format, values)
        End Function

        ''' <summary>
        ''' Get demand mode entity object
        ''' </summary>
        ''' <param name="demand">demand alarm entity object</param>
        ''' <param name="targetUnitNo">target unit no</param>
        ''' <param name="isEnhanced">flag for enhanced interface</param>
        ''' <returns>demand mode object</returns>
        ''' <remarks></remarks>
        Private Function GetDemandMode(ByVal demand As DemandAlarmEntity, ByVal targetUnitNo As Integer, ByVal isEnhanced As Boolean) As DemandModeEntity
            Dim demandMode As New DemandModeEntity

            ' 入力状態の必須判定は、DemandALarmに値が設定されていればOK
            If demand.DemandAlarm = -1 Then
                Return Nothing
            End If

            Dim functionType As IFFunctions = IFFunctions.DigitalIO
            Dim serverNo As Integer = demand.ServerNo
            Dim channelNo As Integer = demand.ChannelNo - 1
            ' A negative ServerNo marks a controller interface and is mapped back to a zero-based
            ' server: -1 gives 0 and -3 gives 2. The enhanced format keeps the zero-based channel,
            ' while the legacy format passes the interface number in the channel position.
            If serverNo < 0 Then
                ' The server number is negative when the interface is mapped from controller
                functionType = IFFunctions.ControllerIO
                serverNo = (demand.ServerNo * (-1)) - 1
                channelNo = If(isEnhanced, channelNo, demand.InterfaceNo)
            End If

            ' Without a unique interface number the demand is dropped; otherwise its number is the
            ' Demand serial of that interface.
            Dim faceNo As Integer = Me.Settings.GetInterfaceUniqueNo(serverNo, demand.InterfaceNo, channelNo, functionType)
            If faceNo >= 0 Then
                demandMode.DemandNo = Me.Settings.GetChannelSerialNo(faceNo, IOFunctions.Demand)
            Else
                Return Nothing
            End If
            ' The control mode is the alarm value itself, and the new entry starts with the one
            ' calling unit as its target.
            demandMode.ControlMode = demand.DemandAlarm
            demandMode.TargetUnit.Add(targetUnitNo)

            Return demandMode
        End Function

        ''' <summary>
        ''' Get the power meter number of the inteface from the unique no
        ''' </summary>
        ''' <param name="powerMeterChannel">power meter channel (unique no of interface)</param>
        ''' <returns>power meter no</returns>
        ''' <remarks></remarks>
        Private Function GetPowerMeterNo(ByVal powerMeterChannel As Integer) As Integer
            ' The power meter's serial number is returned for the interface whose unique number
            ' matches, and 0 when none matches.
            For Each detail As InterfaceDetail In SettingUtility.GetTargetInterfaces(Me.Settings, IOFunctions.PowerMeter)
                If detail.UniqueNo = powerMeterChannel Then
                    Return detail.Channel.SerialNo
                End If
            Next
            Return 0
        End Function

        ''' <summary>
        ''' Gets the formatted setting from template with the built digital IO setting into a csv file line.
        ''' </summary>
        ''' <param name="template">Template used to create the formatted line (FormatAreas.Line) for unset outputs</param>
        ''' <returns>Returns the formatted line</returns>
        ''' <remarks></remarks>
        Private Function GetUnsetOutputFormattedLine(ByVal template As TemplateEntity) As String
            Dim format As String = template.GetTemplateValue(FormatAreas.Line)
            Dim values As String() = format.Split(New String() {template.Separator}, StringSplitOptions.None)
            For ivalue As Integer = 0 To values.Length - 1
                ' Unset lines take Body entries keyed "Unset" plus the index, written as they
                ' stand with no lookup or post-processing.
                Dim fmt As FormatEntity = template.GetTemplate(FormatAreas.Body, String.Format("Unset{0}", ivalue))
                If fmt IsNot Nothing Then
                    values(ivalue) = fmt.Value
                End If
            Next

            Return String.Format(System.Globalization.CultureInfo.InvariantCulture, format, values)
        End Function
#End Region
    End Class
End Namespace
