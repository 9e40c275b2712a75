' Writes the controller definition files for one project from Settings and EquipmentEntity:
' OutputFiles walks the template collection and routes each template, by file extension and by the
' leading word of its SourceType, to a writer that builds that one file. Most text writers share
' one pattern. They write the Header and Type areas, split the Line area on "{" to size a slot
' array, and fill each slot from its numbered LineItem source name. Each slot then passes through
' ManufactureParameter and GlobalizeParameter, the Line is formatted once per record, and the
' Footer closes the file. Each text writer resets the shared Encoding property from its own
' template before opening its file. The helpers at the end turn relay channels, pulse channels,
' demand alarms and outdoor lists into the numbers and rows those writers emit.
Imports Midarel.SFC.Sheets
Imports Midarel.SFC.Calculater

Namespace Manager

  Partial Public Class CompliantFileManager
    Inherits AbstractFileManager

#Region "コンストラクタ"

    ''' <summary>
    ''' Hands the settings, equipment data and template collection to the base class; the writers
    ''' below read them back through Settings, EquipmentEntity and TemplateCollection.
    ''' </summary>
    Public Sub New(ByVal settings As Midarel.Entity.Settings, ByVal equipmentEntity As Midarel.Entity.EquipmentEntity, ByVal templateCollection As Midarel.Entity.TemplateCollection)
      MyBase.New(settings, equipmentEntity, templateCollection)
    End Sub

#End Region

    ''' <summary>
    ''' Writes one file per template into folder, named by the template's FileName. The extension is
    ''' compared in lower case, so ".DEF" and ".def" are treated alike, and a template with any
    ''' other extension is skipped without error. The ".def" and ".de_" paths are joined with a
    ''' backslash by String.Format, while ".prm" and ".xml" use Path.Combine, which also copes with
    ''' a folder that already ends in a separator.
    ''' </summary>
    Public Overrides Sub OutputFiles(ByVal folder As String)
      For Each template As Midarel.Entity.TemplateEntity In MyBase.TemplateCollection.Items
        Select Case IO.Path.GetExtension(template.FileName).ToLowerInvariant
          Case ".def"
            OutputDefFile(String.Format("{0}\{1}", folder, template.FileName), template)
          Case ".de_"
            OutputDeuFile(String.Format("{0}\{1}", folder, template.FileName), template)
          Case ".prm"
            OutputPrmFile(IO.Path.Combine(folder, template.FileName), template)
          Case ".xml"
            OutputXmlFile(IO.Path.Combine(folder, template.FileName), template)
        End Select
      Next
    End Sub

    ''' <summary>
    ''' Chooses the .def writer from the start of SourceType, ignoring case. The tests run in order
    ''' and the first match wins, so a SourceType such as "indoor,parentonly" reaches the indoor
    ''' writer with its comma-separated options still attached for that writer to parse. A
    ''' SourceType matching none of the words writes no file.
    ''' </summary>
    Private Sub OutputDefFile(ByVal filePath As String, ByVal template As Midarel.Entity.TemplateEntity)

      If template.SourceType.StartsWith("setting", StringComparison.InvariantCultureIgnoreCase) Then
        OutputDefSettingFile(filePath, template)
      ElseIf template.SourceType.StartsWith("indoor", StringComparison.InvariantCultureIgnoreCase) Then
        OutputDefIndoorFile(filePath, template)
      ElseIf template.SourceType.StartsWith("outdoor", StringComparison.InvariantCultureIgnoreCase) Then
        OutputDefOutdoorFile(filePath, template)
      ElseIf template.SourceType.StartsWith("interface", StringComparison.InvariantCultureIgnoreCase) Then
        OutputDefInterfaceFile(filePath, template)
      ElseIf template.SourceType.StartsWith("owner", StringComparison.InvariantCultureIgnoreCase) Then
        OutputDefOwnerFile(filePath, template)
      ElseIf template.SourceType.StartsWith("defno", StringComparison.InvariantCultureIgnoreCase) Then
        OutputDefNoFile(filePath, template)
      ElseIf template.SourceType.StartsWith("version", StringComparison.InvariantCultureIgnoreCase) Then
        OutputDefVersionFile(filePath, template)
      ElseIf template.SourceType.StartsWith("copy", StringComparison.InvariantCultureIgnoreCase) Then
        OutputDefCopyFile(filePath, template)
      End If
    End Sub

    ''' <summary>
    ''' For the .de_ extension only a "setting" SourceType produces output, and it becomes the
    ''' binary report block; other source types are ignored.
    ''' </summary>
    Private Sub OutputDeuFile(ByVal filePath As String, ByVal template As Midarel.Entity.TemplateEntity)

      If template.SourceType.StartsWith("setting", StringComparison.InvariantCultureIgnoreCase) Then
        OutputDeuReportFile(filePath, template)
      End If
    End Sub

    ''' <summary>
    ''' A .prm template is written only when its SourceType begins with "TccLink", compared without
    ''' regard to case.
    ''' </summary>
    Private Sub OutputPrmFile(ByVal filePath As String, ByVal template As Midarel.Entity.TemplateEntity)
      If template.SourceType.StartsWith("TccLink", StringComparison.InvariantCultureIgnoreCase) Then
        OutputTccLinkFile(filePath, template)
      End If
    End Sub

    Private Sub OutputXmlFile(ByVal filePath As String, ByVal template As Midarel.Entity.TemplateEntity)
    End Sub

#Region "Setting.defファイル"

    ''' <summary>
    ''' Builds the single-record settings file. Unlike the other writers, it first asks
    ''' CheckAllowOutput about the Header template and leaves without creating the file when output
    ''' is not allowed.
    ''' </summary>
    Private Sub OutputDefSettingFile(ByVal filePath As String, ByVal template As Midarel.Entity.TemplateEntity)
      'テンプレート情報を設定
      Me.Encoding = template.Encoding
      ' A UTF-8 template encoding is swapped for a UTF8Encoding without a byte order mark, so the
      ' file starts directly with header text; other encodings are used as given. The other text
      ' writers repeat this step.
      If TypeOf Me.Encoding Is Text.UTF8Encoding Then
        Me.Encoding = New Text.UTF8Encoding(False)
      End If

      'テンプレート取得
      If Me.CheckAllowOutput(template.GetTemplate(FormatAreas.Header)) = False Then
        ' Leaving here happens before the StreamWriter opens, so an existing file of the same name
        ' is left untouched.
        Exit Sub
      End If

      'ファイル書き込み
      Using sw As New IO.StreamWriter(filePath, False, Me.Encoding)
        'ヘッダー
        sw.Write(template.GetTemplateValue(FormatAreas.Header))
        ' Header and Type are written before the Settings check, so with no settings the file
        ' holds those two areas but no body and no footer; the Using block still closes the writer
        ' on the early Return.
        sw.Write(template.GetTemplateValue(FormatAreas.Type))

        '本体データ設定------------------------------------------------------------
        If Settings Is Nothing Then
          Return
        End If

        'ループ回数計算
        Dim values() As String = template.GetTemplateValue(FormatAreas.Line).Split("{"c)

        'フォーマットデータ設定
        For i As Integer = 0 To values.Length - 1
          ' The slot array comes from splitting the Line area on "{", which gives one more piece
          ' than there are placeholders: "{0},{1}" splits into "", "0}," and "1}", so slots 0 to
          ' 2. Slot i is filled from LineItem i. A slot with no LineItem keeps its split fragment,
          ' and String.Format ignores any slot past the highest placeholder.
          Dim tf As Midarel.Entity.FormatEntity = template.GetTemplate(FormatAreas.LineItem, i.ToString)

          If tf Is Nothing = False Then
            Dim value As String = tf.Value
            Dim splitedSource() As String = Nothing

            ' A source reads "name,modifier[,more]". It is split only when the comma is past index
            ' 0, so a source starting with a comma stays whole. The first part selects the value
            ' below, and the second is handed to ManufactureParameter once the value is built.
            If value.IndexOf(",") > 0 Then
              splitedSource = value.Split(","c)
              value = splitedSource(0)
            End If

            ' Source names are matched with StartsWith in the order below, so text after a
            ' recognised prefix is either parsed by that branch or ignored. A name matching no
            ' branch leaves the slot's split fragment in place.
            If String.IsNullOrEmpty(value) Then
              values(i) = String.Empty
            ElseIf value.StartsWith("const", StringComparison.InvariantCultureIgnoreCase) Then
              ' "const" is followed by the literal to output, with its case kept: "const0" gives
              ' "0" and "constABC" gives "ABC".
              values(i) = value.Substring(5)
            ElseIf value.StartsWith("contact", StringComparison.InvariantCultureIgnoreCase) Then
              Dim values2 As String = String.Empty

              'IDを取得
              Dim contactID As Integer = -1

              ' The number after "contact" indexes SystemSetting.Contacts. A contact is written,
              ' with a trailing CRLF, only when it or some later contact is non-empty, so trailing
              ' blanks drop out while blanks between filled entries stay as empty lines. Example
              ' with contacts "a", "", "b", "": contact0 gives "a", contact1 gives an empty line
              ' and contact3 gives nothing. When every contact is empty, contact0 still gives one
              ' empty line.
              If Integer.TryParse(value.Substring(7), contactID) Then
                '有効な連絡先を取得
                Dim existsValidContact As Boolean = False

                For k As Integer = contactID To Settings.SystemSetting.Contacts.Length - 1
                  If String.IsNullOrEmpty(Settings.SystemSetting.Contacts(k)) = False Then
                    existsValidContact = True
                  End If
                Next

                'すべての連絡先が入力されていない場合は１つめの空白だけ出力
                If contactID = 0 AndAlso String.IsNullOrEmpty(String.Join("", Settings.SystemSetting.Contacts)) Then
                  existsValidContact = True
                End If

                If existsValidContact Then
                  values2 = String.Format("{0}{1}", Settings.SystemSetting.Contacts(contactID), vbCrLf)
                End If
              End If

              ' A name after "contact" that is not a number leaves values2 empty, so the slot
              ' becomes an empty string.
              values(i) = values2
            ElseIf value.StartsWith("floorname", StringComparison.InvariantCultureIgnoreCase) Then
              Dim values2 As String = String.Empty

              ' Each floor becomes a "No,Name,1" line ending in CRLF, so this one slot expands
              ' into as many file lines as there are floors; an empty list gives an empty slot.
              ' Tenant and area names below use the same layout.
              For Each floorNameEntity As Midarel.Entity.ZoneNameEntity In Settings.ZoneNameSetting.FloorNames
                values2 = String.Format("{0}{1},{2},{3}{4}", values2, floorNameEntity.No, floorNameEntity.Name, 1, vbCrLf)
              Next

              values(i) = values2
            ElseIf value.StartsWith("tenantname", StringComparison.InvariantCultureIgnoreCase) Then
              Dim values2 As String = String.Empty

              For Each tenantNameEntity As Midarel.Entity.ZoneNameEntity In Settings.ZoneNameSetting.TenantNames
                values2 = String.Format("{0}{1},{2},{3}{4}", values2, tenantNameEntity.No, tenantNameEntity.Name, 1, vbCrLf)
              Next

              values(i) = values2
            ElseIf value.StartsWith("areaname", StringComparison.InvariantCultureIgnoreCase) Then
              Dim values2 As String = String.Empty

              For Each tenantNameEntity As Midarel.Entity.ZoneNameEntity In Settings.ZoneNameSetting.AreaNames
                values2 = String.Format("{0}{1},{2},{3}{4}", values2, tenantNameEntity.No, tenantNameEntity.Name, 1, vbCrLf)
              Next

              values(i) = values2
            ElseIf value.StartsWith("anbunname", StringComparison.InvariantCultureIgnoreCase) Then
              Dim values2 As String = String.Empty

              For Each tenantNameEntity As Midarel.Entity.ZoneNameEntity In Settings.ZoneNameSetting.MonthlyReportTenants
                ' Here the third field is the integer value of TallyClassification instead of the
                ' fixed 1.
                values2 = String.Format("{0}{1},{2},{3}{4}", values2, tenantNameEntity.No, tenantNameEntity.Name, Convert.ToInt32(tenantNameEntity.TallyClassification), vbCrLf)
              Next

              values(i) = values2
            ElseIf value.StartsWith("anbunmap", StringComparison.InvariantCultureIgnoreCase) Then
              Dim values2 As String = String.Empty

              ' Writes one "TenantNo,ReportNo" line per tenant, pairing it with the monthly report
              ' tenant whose No equals the tenant's MonthlyReportTenantNo; only the first match is
              ' used. Example: tenant 3 pointing at report tenant 2 gives "3,2", and a tenant with
              ' no matching report tenant gives "3," with the second field blank.
              For Each tenantNameEntity As Midarel.Entity.ZoneNameEntity In Settings.ZoneNameSetting.TenantNames
                values2 = String.Format("{0}{1},", values2, tenantNameEntity.No.ToString)

                For Each monthlyReportTenant As Midarel.Entity.ZoneNameEntity In Settings.ZoneNameSetting.MonthlyReportTenants
                  If tenantNameEntity.MonthlyReportTenantNo = monthlyReportTenant.No Then
                    values2 = String.Format("{0}{1}", values2, monthlyReportTenant.No.ToString)

                    Exit For
                  End If
                Next
                ' The CRLF is appended after the inner search whether or not a match was found, so
                ' every tenant gives exactly one line.
                values2 = String.Format("{0}{1}", values2, vbCrLf)
              Next

              values(i) = values2
            ElseIf value.StartsWith("contipaddress", StringComparison.InvariantCultureIgnoreCase) Then
              Dim controllerSetting As Midarel.Entity.ServerSetting = Settings.ControllerSetting
              ' Takes the ControllerSetting address, not the CompliantSetting address used by the
              ' localserver and server rows.
              values(i) = controllerSetting.IPAddress.ToString

            ElseIf value.StartsWith("localserver", StringComparison.InvariantCultureIgnoreCase) Then
              ' This source fills up to Length-1 consecutive slots starting at i, stopping at the
              ' last slot, not only slot i. The first GatewayCount of them get "m,IP" with m
              ' counting from 1, and the rest are empty. Example: GatewayCount 2 and i=0 give
              ' "1,ip", "2,ip", "", and so on. Every row uses the CompliantSetting address, and
              ' later slots that have their own O entries overwrite these.
              For m As Integer = 1 To Math.Min(values.Length - 1, values.Length - i)
                values(i + m - 1) = String.Empty

                If Settings.SystemSetting.GatewayCount >= m Then
                  Dim controllerSetting As Midarel.Entity.ServerSetting = Settings.CompliantSetting
                  values(i + m - 1) = String.Format("{0},{1}", m, controllerSetting.IPAddress)
                End If
              Next

            ElseIf value.StartsWith("levelname", StringComparison.InvariantCultureIgnoreCase) Then
              Dim values2 As String = String.Empty

              ' Joins the names of Levels 0, 1 and 2 with commas and no trailing comma, giving for
              ' example "A,B,C"; the Levels array has to hold at least three entries.
              For j As Integer = 0 To 2
                values2 = String.Format("{0}{1}", values2, Settings.LevelSetting.Levels(j).Name)

                If j < 2 Then
                  values2 = String.Format("{0},", values2)
                End If
              Next

              values(i) = values2
            ElseIf value.StartsWith("ioipaddress", StringComparison.InvariantCultureIgnoreCase) Then
              ' IOKitCount is read by reflection, so this branch runs whether or not SystemSetting
              ' declares that property; when the property is absent the slot keeps its earlier
              ' content.
              Dim pp As System.Reflection.PropertyInfo = GetType(Midarel.Entity.SystemSetting).GetProperty("IOKitCount")
              If pp Is Nothing = False Then
                values(i) = Convert.ToString(pp.GetValue(Settings.SystemSetting, Nothing))
                Dim count As Integer
                ' The count's text is written first and is replaced by the first IO kit's IP
                ' address when it parses to a number above zero. So a count of 0 writes "0", and a
                ' count of 2 writes only the address of kit 0.
                If Integer.TryParse(values(i), count) AndAlso count > 0 Then
                  Dim ioKitInterface As Midarel.Entity.IOKitInterface = Settings.IOKitSettings(0)
                  values(i) = ioKitInterface.IPAddress.ToString
                End If
              End If

            ElseIf value.StartsWith("server", StringComparison.InvariantCultureIgnoreCase) Then
              ' The layout is "server", one digit, then a property name, as in "server1ipaddress":
              ' the digit is the gateway number and the rest is read from a settings object by
              ' ReflectionUtils. Only one digit is read, so gateway numbers above 9 cannot be
              ' expressed.
              value = value.Substring(6)
              Dim no As Integer = Integer.Parse(value.Substring(0, 1))
              value = value.Substring(1)

              ' For a gateway number above GatewayCount only gateway 1's ipaddress is written,
              ' taken from ControllerSetting, and every other property gives an empty slot. Within
              ' the count, every gateway number reads the same CompliantSetting. Example: with
              ' GatewayCount 0, "server1ipaddress" gives the controller address and
              ' "server2ipaddress" gives "".
              If no > Settings.SystemSetting.GatewayCount Then
                If no = 1 AndAlso value.StartsWith("ipaddress", StringComparison.InvariantCultureIgnoreCase) Then
                  values(i) = VALRIVIA.Framework.Util.ReflectionUtils.GetPropertyValue(value, Settings.ControllerSetting).ToString
                Else
                  values(i) = String.Empty
                End If
              Else
                values(i) = VALRIVIA.Framework.Util.ReflectionUtils.GetPropertyValue(value, Settings.CompliantSetting).ToString
              End If
            ElseIf value.StartsWith("levelsetting", StringComparison.InvariantCultureIgnoreCase) Then
              ' "levelsetting" has to be tested before "level", because "levelsetting..." also
              ' starts with "level" and would otherwise be parsed as level number "s". The rest of
              ' the name is a LevelSetting property.
              value = value.Substring(12)
              values(i) = VALRIVIA.Framework.Util.ReflectionUtils.GetPropertyValue(value, Settings.LevelSetting).ToString

            ElseIf value.StartsWith("level", StringComparison.InvariantCultureIgnoreCase) Then
              ' "level", one digit and a property name read that property of LevelSetting.Items at
              ' that index, so "level0name" reads property "name" of Items(0).
              value = value.Substring(5)
              Dim no As Integer = Integer.Parse(value.Substring(0, 1))
              value = value.Substring(1)
              values(i) = VALRIVIA.Framework.Util.ReflectionUtils.GetPropertyValue(value, Settings.LevelSetting.Items(no)).ToString

            ElseIf value.StartsWith("system", StringComparison.InvariantCultureIgnoreCase) Then
              ' After "system", the rest is a SystemSetting property name looked up with
              ' Type.GetProperty, which matches the name exactly, case included, so the template
              ' has to use the property's own spelling. An unknown name gives an empty slot.
              value = value.Substring(6)
              Dim no As Integer = -1
              ' For "contacts" the last character is an array index and is cut off before the
              ' lookup: "systemContacts2" reads property "Contacts" and returns element 2. Only
              ' one digit is taken.
              If value.StartsWith("contacts", StringComparison.InvariantCultureIgnoreCase) Then
                no = Integer.Parse(value.Substring(value.Length - 1))
                value = value.Substring(0, value.Length - 1)
              End If

              Dim pp As System.Reflection.PropertyInfo = GetType(Midarel.Entity.SystemSetting).GetProperty(value)
              If pp Is Nothing = False Then
                If no >= 0 Then
                  values(i) = CType(pp.GetValue(Settings.SystemSetting, Nothing), String())(no)
                Else
                  values(i) = CType(pp.GetValue(Settings.SystemSetting, Nothing), String)
                End If
              Else
                values(i) = String.Empty
              End If

            ElseIf value.StartsWith("smtpaddress", StringComparison.InvariantCultureIgnoreCase) Then
              ' Each mail row ends in CRLF, so every such slot forms its own file line.
              values(i) = String.Format("{0}{1}", Settings.MailSetting.SmtpServer.IPAddress, vbCrLf)
            ElseIf value.StartsWith("smtpport", StringComparison.InvariantCultureIgnoreCase) Then
              values(i) = String.Format("{0}{1}", Settings.MailSetting.SmtpServer.PortNumber.ToString, vbCrLf)
            ElseIf value.StartsWith("smtpauthentication", StringComparison.InvariantCultureIgnoreCase) Then
              ' Authentication is written as 1 when POP-before-SMTP is enabled and 0 otherwise.
              Dim ret As Integer = 0
              If Settings.MailSetting.PopBeforeSmtpCheck Then
                ret = 1
              End If
              values(i) = String.Format("{0}{1}", ret.ToString, vbCrLf)
            ElseIf value.StartsWith("popaddress", StringComparison.InvariantCultureIgnoreCase) Then
              ' The POP3 address, port, user ID and password rows keep only their CRLF unless
              ' POP-before-SMTP is enabled.
              values(i) = String.Format("{0}{1}", If(Settings.MailSetting.PopBeforeSmtpCheck, Settings.MailSetting.Pop3Server.IPAddress, String.Empty), vbCrLf)
            ElseIf value.StartsWith("popport", StringComparison.InvariantCultureIgnoreCase) Then
              values(i) = String.Format("{0}{1}", If(Settings.MailSetting.PopBeforeSmtpCheck, Settings.MailSetting.Pop3Server.PortNumber.ToString, String.Empty), vbCrLf)
            ElseIf value.StartsWith("popuserid", StringComparison.InvariantCultureIgnoreCase) Then
              values(i) = String.Format("{0}{1}", If(Settings.MailSetting.PopBeforeSmtpCheck, Settings.MailSetting.Pop3Server.UserID, String.Empty), vbCrLf)
            ElseIf value.StartsWith("poppassword", StringComparison.InvariantCultureIgnoreCase) Then
              values(i) = String.Format("{0}{1}", If(Settings.MailSetting.PopBeforeSmtpCheck, Settings.MailSetting.Pop3Server.Password, String.Empty), vbCrLf)
            ElseIf value.StartsWith("mailsender", StringComparison.InvariantCultureIgnoreCase) Then
              values(i) = String.Format("{0}{1}", Settings.MailSetting.Address, vbCrLf)
            ElseIf value.StartsWith("mailsubject", StringComparison.InvariantCultureIgnoreCase) Then
              values(i) = String.Format("{0}{1}", Settings.MailSetting.Subject, vbCrLf)
            ElseIf value.StartsWith("mailbody", StringComparison.InvariantCultureIgnoreCase) Then
              values(i) = String.Format("{0}{1}", Settings.MailSetting.Body, vbCrLf)
            ElseIf value.StartsWith("defaultlimittemperature", StringComparison.InvariantCultureIgnoreCase) Then
              ' The text after "defaultlimittemperature" picks the graph minimum ("lower") or
              ' maximum ("upper") for the current temperature unit; any other suffix writes 0. The
              ' number is written with invariant culture and no decimals.
              value = value.Substring(23)

              Dim t As Integer = 0
              If value.StartsWith("lower", StringComparison.InvariantCultureIgnoreCase) Then
                t = Utility.TemperatureUtility.GetGraphDisplayMinimum(Me.Settings.SystemSetting.TemperatureUnit)
              ElseIf value.StartsWith("upper", StringComparison.InvariantCultureIgnoreCase) Then
                t = Utility.TemperatureUtility.GetGraphDisplayMaximum(Me.Settings.SystemSetting.TemperatureUnit)
              End If

              values(i) = t.ToString("0", System.Globalization.CultureInfo.InvariantCulture)
            End If

            ' A modifier after the comma is applied first by ManufactureParameter with the
            ' LineItem's SubValue list. For "format" the first SubValue is also passed to
            ' GlobalizeParameter, but only when the list has an entry; otherwise the value is
            ' globalised by its Type alone. Each slot that has a LineItem passes through
            ' GlobalizeParameter exactly once.
            If splitedSource Is Nothing = False AndAlso splitedSource.Length > 1 Then
              ManufactureParameter(splitedSource(1), values(i), tf.SubValue)

              If String.Equals(splitedSource(1).ToLowerInvariant, "format") AndAlso tf.SubValue.Count > 0 Then
                GlobalizeParameter(tf.Type, values(i), tf.SubValue(0))
              Else
                GlobalizeParameter(tf.Type, values(i))
              End If
            Else
              GlobalizeParameter(tf.Type, values(i))
            End If
          End If
        Next

        '歓迎メッセージの改行差し替え対策
        Dim value2 As String = String.Format(template.GetTemplateValue(FormatAreas.Line), values)
        ' String.Format fills the Line area from the slots. Then the two-character text "\t", a
        ' backslash and a t since Visual Basic strings have no escapes, is replaced by CRLF so
        ' that template text can carry line breaks.
        sw.Write(value2.Replace("\t", vbCrLf))

        'フッター
        sw.Write(template.GetTemplateValue(FormatAreas.Footer))
      End Using
    End Sub

#End Region


#Region "Indoor.defファイル"

    ''' <summary>
    ''' Writes one formatted Line per writable indoor unit, in the order IndoorSetting's own sorting
    ''' gives; units whose FileWrite is not Allowed produce no line.
    ''' </summary>
    Private Sub OutputDefIndoorFile(ByVal filePath As String, ByVal template As Midarel.Entity.TemplateEntity)
      'テンプレート情報を設定
      Me.Encoding = template.Encoding
      If TypeOf Me.Encoding Is Text.UTF8Encoding Then
        Me.Encoding = New Text.UTF8Encoding(False)
      End If

      'ファイル書き込み
      Using sw As New IO.StreamWriter(filePath, False, Me.Encoding)
        'ヘッダー
        sw.Write(template.GetTemplateValue(FormatAreas.Header))
        sw.Write(template.GetTemplateValue(FormatAreas.Type))

        '本体データ設定------------------------------------------------------------
        If Settings Is Nothing Then
          Return
        End If

        Dim sourceTypes() As String = Nothing
        ' Options follow the first comma of SourceType; a second part starting with "parentonly",
        ' as in "indoor,parentonly", limits output to parent units. The test uses StartsWith and
        ' ignores case.
        If template.SourceType.IndexOf(",") > 0 Then
          sourceTypes = template.SourceType.Split(","c)

        End If

        'ユニット一覧構築
        Dim indoorList As List(Of Midarel.Entity.IndoorSetting) = Settings.ZoneSetting.GetIndoorList
        indoorList.Sort()

        For Each indoor As Midarel.Entity.IndoorSetting In indoorList
          If indoor.FileWrite = Permissions.Allowed Then
            If sourceTypes Is Nothing = False AndAlso sourceTypes(1).StartsWith("parentonly", StringComparison.InvariantCultureIgnoreCase) AndAlso indoor.IsParent = False Then
              Continue For
            End If

            'ループ回数計算
            Dim values() As String = template.GetTemplateValue(FormatAreas.Line).Split("{"c)

            'フォーマットデータ設定
            For i As Integer = 0 To values.Length - 1
              ' The slot array is rebuilt from the Line area for every unit, so no value from one
              ' unit carries into the next unit's line.
              Dim tf As Midarel.Entity.FormatEntity = template.GetTemplate(FormatAreas.LineItem, i.ToString)

              If tf Is Nothing = False Then
                Dim value As String = tf.Value
                Dim splitedSource() As String = Nothing
                If value.IndexOf(",") > 0 Then
                  splitedSource = value.Split(","c)
                  value = splitedSource(0)
                End If

                If String.IsNullOrEmpty(value) Then
                  values(i) = String.Empty
                ElseIf value.StartsWith("const", StringComparison.InvariantCultureIgnoreCase) Then
                  values(i) = value.Substring(5)
                ElseIf value.StartsWith("indoorgroupcount", StringComparison.InvariantCultureIgnoreCase) Then
                  ' Non-multi units write 0; multi units write 1 plus the number of units on the
                  ' same server whose ParentID equals this unit's ModelID.
                  values(i) = GetIndoorUnitGroupCount(indoor).ToString
                ElseIf value.StartsWith("parentid", StringComparison.InvariantCultureIgnoreCase) Then
                  values(i) = "0"
                  ' A ParentID of 0 writes 1; any other ParentID writes 0.
                  If indoor.ParentID = 0 Then
                    values(i) = "1"
                  End If
                ElseIf value.StartsWith("indoormodel", StringComparison.InvariantCultureIgnoreCase) Then
                  value = value.Substring(11)

                  values(i) = String.Empty
                  ' Only "indoormodelname" fills the slot with the model's name; any other suffix
                  ' leaves it empty.
                  Dim im As Midarel.Entity.IndoorModel = Me.EquipmentEntity.GetIndoorModel(CInt(indoor.ModelType))
                  If value.StartsWith("name", StringComparison.InvariantCultureIgnoreCase) Then
                    values(i) = im.Name
                  End If
                ElseIf value.StartsWith("indoorcapacity", StringComparison.InvariantCultureIgnoreCase) Then
                  value = value.Substring(14)

                  values(i) = String.Empty
                  Dim ic As Midarel.Entity.IndoorCapacity = Me.EquipmentEntity.GetIndoorCapacity(CInt(indoor.ModelType), indoor.CapacityNo)
                  ' Writes the first combined model name, or an empty string when the capacity
                  ' entry lists none.
                  If value.StartsWith("modelname", StringComparison.InvariantCultureIgnoreCase) AndAlso ic.CombinedModel.Count > 0 Then
                    values(i) = ic.CombinedModel(0)
                  End If
                ElseIf value.StartsWith("doorlockchannel", StringComparison.InvariantCultureIgnoreCase) Then
                  ' Parent units write the serial number of their channel among DoorLock channels;
                  ' child units write 0.
                  If indoor.IsParent Then
                    values(i) = Settings.GetChannelSerialNo(indoor.DoorLockChannel, IOFunctions.DoorLock).ToString
                  Else
                    values(i) = "0"
                  End If
                ElseIf value.StartsWith("firealarmchannel", StringComparison.InvariantCultureIgnoreCase) Then
                  ' A channel of 0 also writes 0. When the controller's built-in IO is allowed
                  ' every number is raised by one, matching GetIDioChannelLine and the extra
                  ' built-in fire alarm row in the interface file, so number 1 stays with the
                  ' built-in input.
                  If indoor.IsParent AndAlso indoor.FireAlarmChannel <> 0 Then
                    Dim fireAlarmChNo As Integer = Settings.GetChannelSerialNo(indoor.FireAlarmChannel, IOFunctions.FireAlarm)
                    If Settings.SystemSetting.ControllerBuiltInIO = Permissions.Allowed Then
                      fireAlarmChNo += 1
                    End If

                    values(i) = fireAlarmChNo.ToString
                  Else
                    values(i) = "0"
                  End If
                ElseIf value.StartsWith("powermeterchannel", StringComparison.InvariantCultureIgnoreCase) Then
                  If indoor.IsParent Then
                    ' GetPowerMeterNo returns 0 when no pulse channel matches, so an unassigned
                    ' meter and a child unit both write 0.
                    values(i) = GetPowerMeterNo(indoor.PowerMeterChannel).ToString
                  Else
                    values(i) = "0"
                  End If

                ElseIf value.StartsWith("outdoorlocalserialno", StringComparison.InvariantCultureIgnoreCase) Then
                  ' Multi units report the LocalSerialNo of their connected outdoor setting; other
                  ' units get a number from CustomSheets for their model type.
                  If indoor.IsMulti Then
                    Dim outDoor As Midarel.Entity.OutdoorSetting = Settings.OutdoorSettings.GetConnectedOutdoorSetting(indoor)
                    values(i) = outDoor.LocalSerialNo.ToString
                  Else
                    Dim cs As New CustomSheets(Nothing, Nothing, Nothing)
                    values(i) = cs.GetCustomOutdoorNo(indoor.ModelType).ToString
                  End If
                ElseIf value.StartsWith("calculate", StringComparison.InvariantCultureIgnoreCase) Then
                  ' "calculate" names fall into three groups: "group...", "outdoor..." and
                  ' "generic...". A name that fits none of them, or an unknown name within
                  ' "outdoor" or "generic", leaves the slot as it was.
                  value = value.Substring(9)
                  'Calculaterの変換
                  Dim calculator As New CoefficientCalculater(Me.Settings, Me.EquipmentEntity)

                  If value.StartsWith("group", StringComparison.InvariantCultureIgnoreCase) Then
                    value = value.Substring(5)

                    ' Within "group", the outdoor heater, the interface coefficient and the power
                    ' consumption of a generic HighWall1 have their own rules; every other name
                    ' after "group" is passed whole to GetGroupValue.
                    If value.StartsWith("outdoorheater", StringComparison.InvariantCultureIgnoreCase) Then
                      values(i) = calculator.GetGroupOutdoorHeater(indoor).ToString
                    ElseIf value.StartsWith("interfacecoefficient", StringComparison.InvariantCultureIgnoreCase) Then
                      ' With energy monitoring void the interface coefficient is 0; otherwise it
                      ' is the sum of the indoor and outdoor general-purpose interface values, so
                      ' 2 and 3 give 5.
                      If Settings.SystemSetting.EnergyMonitoring = EnergyMonitorings.Void Then
                        values(i) = "0"
                      Else
                        values(i) = (indoor.GeneralPurposeInterfaceIndoor + indoor.GeneralPurposeInterfaceOutdoor).ToString
                      End If
                    ElseIf value.StartsWith("powerconsumption", StringComparison.InvariantCultureIgnoreCase) Then
                      ' A generic HighWall1 unit takes PowerConsumption straight from its capacity
                      ' entry, or 0 when energy monitoring is void; every other unit asks the
                      ' calculator.
                      If indoor.IsGeneric AndAlso indoor.ModelType = ModelTypes.HighWall1 Then
                        If Settings.SystemSetting.EnergyMonitoring = EnergyMonitorings.Void Then
                          values(i) = "0"
                        Else
                          Dim ic As Midarel.Entity.IndoorCapacity = Me.EquipmentEntity.GetIndoorCapacity(CInt(indoor.ModelType), indoor.CapacityNo)
                          values(i) = ic.PowerConsumption.ToString
                        End If
                      Else
                        values(i) = calculator.GetGroupValue(value, indoor).ToString
                      End If
                    Else
                      values(i) = calculator.GetGroupValue(value, indoor).ToString
                    End If
                  ElseIf value.StartsWith("outdoor", StringComparison.InvariantCultureIgnoreCase) Then
                    value = value.Substring(7)

                    If value.StartsWith("horsepower", StringComparison.InvariantCultureIgnoreCase) Then
                      values(i) = calculator.GetOutdoorHorsePower(indoor).ToString
                    ElseIf value.StartsWith("heater", StringComparison.InvariantCultureIgnoreCase) Then
                      Dim no As Integer = 0
                      ' The heater number is the last character of the name, so
                      ' "calculateoutdoorheater2" passes 2; a non-digit leaves it at 0.
                      Integer.TryParse(value.Substring(value.Length - 1, 1), no)
                      values(i) = calculator.GetOutdoorHeater(indoor, no).ToString
                    End If
                  ElseIf value.StartsWith("generic", StringComparison.InvariantCultureIgnoreCase) Then
                    value = value.Substring(7)

                    If value.StartsWith("interfacecoefficient", StringComparison.InvariantCultureIgnoreCase) Then
                      values(i) = calculator.GetGroupInterfaceCoefficient(indoor).ToString
                    ElseIf value.StartsWith("coefficientequality", StringComparison.InvariantCultureIgnoreCase) Then
                      values(i) = calculator.GetGroupCoefficientEquality(indoor).ToString
                    End If
                  End If
                ElseIf value.StartsWith("customunittype", StringComparison.InvariantCultureIgnoreCase) Then
                  ' The checks run in this order, so a multi unit writes 0 whatever its other
                  ' flags. A unit matching none of the four cases keeps the slot's earlier
                  ' content.
                  If indoor.IsMulti Then
                    values(i) = "0"
                  ElseIf indoor.IsCustom Then
                    values(i) = "1"
                  ElseIf indoor.IsGeneric AndAlso indoor.ModelType = ModelTypes.FAIntake Then
                    values(i) = "2"
                  ElseIf indoor.IsGeneric AndAlso indoor.ModelType = ModelTypes.HighWall1 Then
                    values(i) = "1"
                  End If
                ElseIf value.StartsWith("generalpurposeinterfaceindoor", StringComparison.InvariantCultureIgnoreCase) Then
                  ' Both general-purpose interface values are written as 0 while energy monitoring
                  ' is void.
                  If Settings.SystemSetting.EnergyMonitoring = EnergyMonitorings.Void Then
                    values(i) = "0"
                  Else
                    values(i) = indoor.GeneralPurposeInterfaceIndoor.ToString
                  End If
                ElseIf value.StartsWith("generalpurposeinterfaceoutdoor", StringComparison.InvariantCultureIgnoreCase) Then
                  If Settings.SystemSetting.EnergyMonitoring = EnergyMonitorings.Void Then
                    values(i) = "0"
                  Else
                    values(i) = indoor.GeneralPurposeInterfaceOutdoor.ToString
                  End If
                ElseIf value.StartsWith("inrateda", StringComparison.InvariantCultureIgnoreCase) Then
                  ' The inrated values are fixed per unit kind: multi, custom and generic
                  ' HighWall1 units each get their own constant, and all other units write 0.
                  If indoor.IsMulti Then
                    values(i) = "13"
                  ElseIf indoor.IsCustom Then
                    values(i) = "11"
                  ElseIf indoor.IsGeneric AndAlso indoor.ModelType = ModelTypes.HighWall1 Then
                    values(i) = "11"
                  Else
                    values(i) = "0"
                  End If
                ElseIf value.StartsWith("inratedb", StringComparison.InvariantCultureIgnoreCase) Then
                  If indoor.IsMulti Then
                    values(i) = "4"
                  ElseIf indoor.IsCustom Then
                    values(i) = "4"
                  ElseIf indoor.IsGeneric AndAlso indoor.ModelType = ModelTypes.HighWall1 Then
                    values(i) = "4"
                  Else
                    values(i) = "0"
                  End If
                ElseIf value.StartsWith("inratedc", StringComparison.InvariantCultureIgnoreCase) Then
                  values(i) = "0"
                Else
                  ' Any other name is read as a property of the indoor setting by ReflectionUtils,
                  ' for example "LocalSerialNo", and the result is converted with ToString.
                  values(i) = VALRIVIA.Framework.Util.ReflectionUtils.GetPropertyValue(value, indoor).ToString
                End If

                If splitedSource Is Nothing = False Then
                  If splitedSource.Length > 1 Then
                    ManufactureParameter(splitedSource(1), values(i), tf.SubValue)

                    If String.Equals(splitedSource(1).ToLowerInvariant, "format") Then
                      GlobalizeParameter(tf.Type, values(i), tf.SubValue(0))
                    Else
                      GlobalizeParameter(tf.Type, values(i))
                    End If

                    'SPタイプゾーンタイマ スケジュールタイマ追加対応
                    If splitedSource.Length > 2 Then
                      If String.Equals(splitedSource(2).ToLowerInvariant, "sp") Then
                        Select Case indoor.ModelType
                          Case ModelTypes.ConsoleType
                            If Settings.CountryType <> CountryTypes.Japan AndAlso Settings.SystemType = SystemTypes.Compliant0Series Then
                              Continue For
                            End If
                            values(i) = String.Format("1{0}", values(i))

                          Case ModelTypes.HighWall1
                            values(i) = "5"

                          Case Else
                            Continue For
                        End Select

                      End If
                    End If
                  Else
                    GlobalizeParameter(tf.Type, values(i))
                  End If
                Else
                  GlobalizeParameter(tf.Type, values(i))
                End If
              End If
            Next

            '歓迎メッセージの改行差し替え対策
            Dim value2 As String = String.Format(template.GetTemplateValue(FormatAreas.Line), values)
            ' Each unit's line gets the same "\t" to CRLF replacement as the settings file.
            sw.Write(value2.Replace("\t", vbCrLf))
          End If
        Next

        'フッター
        sw.Write(template.GetTemplateValue(FormatAreas.Footer))
      End Using
    End Sub

#End Region


#Region "Outdoor.defファイル"

    ''' <summary>
    ''' Writes outdoor rows from MakeOutputOutdoorList. The list holds the stored outdoor settings,
    ''' extra rows for each additional combined model, and virtual outdoors built from non-multi
    ''' indoor units.
    ''' </summary>
    Private Sub OutputDefOutdoorFile(ByVal filePath As String, ByVal template As Midarel.Entity.TemplateEntity)
      'テンプレート情報を設定
      Me.Encoding = template.Encoding
      If TypeOf Me.Encoding Is Text.UTF8Encoding Then
        Me.Encoding = New Text.UTF8Encoding(False)
      End If

      'ファイル書き込み
      Using sw As New IO.StreamWriter(filePath, False, Me.Encoding)
        'ヘッダー
        sw.Write(template.GetTemplateValue(FormatAreas.Header))
        sw.Write(template.GetTemplateValue(FormatAreas.Type))

        '本体データ設定------------------------------------------------------------
        If Settings Is Nothing Then
          Return
        End If

        ' The options are every comma-separated part of SourceType, the leading "outdoor" word
        ' included. They are checked with List.Contains, an exact and case-sensitive match, so
        ' "multionly", "parentonly" and "whm_out_map" have to be written in lower case.
        Dim sourceTypes As New List(Of String)
        If template.SourceType.IndexOf(",") > 0 Then
          sourceTypes.AddRange(template.SourceType.Split(","c))
        End If

        'ユニット一覧構築
        Dim outdoorList As New List(Of Midarel.Entity.OutdoorSetting)
        outdoorList.AddRange(MakeOutputOutdoorList(sourceTypes))

        ' countNo is shared by both passes below, so "countup" keeps numbering across them: three
        ' counted rows in the first pass make the first row of the second pass 4.
        Dim countNo As Integer = 0
        For Each outdoor As Midarel.Entity.OutdoorSetting In outdoorList
          If outdoor.FileWrite = Permissions.Allowed Then
            ' "multionly" drops custom and generic outdoors, the virtual ones made from indoor
            ' units included.
            If sourceTypes Is Nothing = False AndAlso sourceTypes.Contains("multionly") AndAlso (outdoor.IsCustom OrElse outdoor.IsGeneric) Then
              Continue For
            End If

            If sourceTypes Is Nothing = False AndAlso sourceTypes.Contains("parentonly") AndAlso outdoor.IsParent = False Then
              Continue For
            End If

            'ループ回数計算
            Dim values() As String = template.GetTemplateValue(FormatAreas.Line).Split("{"c)

            'フォーマットデータ設定
            For i As Integer = 0 To values.Length - 1
              Dim tf As Midarel.Entity.FormatEntity = template.GetTemplate(FormatAreas.LineItem, i.ToString)
              If tf Is Nothing = False Then
                Dim value As String = tf.Value
                Dim splitedSource() As String = Nothing

                If value.IndexOf(",") > 0 Then
                  splitedSource = value.Split(","c)
                  value = splitedSource(0)
                End If

                If String.IsNullOrEmpty(value) Then
                  values(i) = String.Empty
                ElseIf value.StartsWith("const", StringComparison.InvariantCultureIgnoreCase) Then
                  values(i) = value.Substring(5)
                ElseIf value.StartsWith("powerinputno", StringComparison.InvariantCultureIgnoreCase) Then
                  values(i) = GetPowerMeterNo(outdoor.PowerMeterChannel).ToString
                ElseIf value.StartsWith("heater", StringComparison.InvariantCultureIgnoreCase) Then
                  value = value.Substring(6)

                  If Settings.SystemSetting.EnergyMonitoring = EnergyMonitorings.Void Then
                    values(i) = "0"
                  Else
                    Dim unitCapacity As Midarel.Entity.OutdoorCapacity = EquipmentEntity.GetOutdoorCapacity(outdoor.UnitType, outdoor.CapacityNo)
                    ' The suffix picks Heater1, Heater2 or Heater3 of the outdoor capacity;
                    ' "custom" writes 0, and any other suffix leaves the slot's earlier content.
                    Select Case value
                      Case "1"
                        values(i) = unitCapacity.Heater1.ToString
                      Case "2"
                        values(i) = unitCapacity.Heater2.ToString
                      Case "3"
                        values(i) = unitCapacity.Heater3.ToString
                      Case "custom"
                        values(i) = "0"
                    End Select
                  End If
                ElseIf value.ToLowerInvariant = "modelno2" OrElse value.ToLowerInvariant = "airno" Then
                  values(i) = "0"
                ElseIf value.StartsWith("outdoorcapacity", StringComparison.InvariantCultureIgnoreCase) Then
                  ' The text after "outdoorcapacity" names a property of this outdoor's capacity
                  ' entry, looked up by unit type and capacity number.
                  value = value.Substring(15)
                  Dim outdoorCapacity As Midarel.Entity.OutdoorCapacity = EquipmentEntity.GetOutdoorCapacity(outdoor.UnitType, outdoor.CapacityNo)

                  values(i) = VALRIVIA.Framework.Util.ReflectionUtils.GetPropertyValue(value, outdoorCapacity).ToString
                ElseIf value.StartsWith("countup", StringComparison.InvariantCultureIgnoreCase) Then
                  countNo += 1
                  values(i) = countNo.ToString
                ElseIf value.StartsWith("indoorlocalserialno", StringComparison.InvariantCultureIgnoreCase) Then
                  ' In this pass the indoor serial and the custom unit type are always 0; the
                  ' second pass fills them from the connected indoor unit.
                  values(i) = "0"
                ElseIf value.StartsWith("customunittype", StringComparison.InvariantCultureIgnoreCase) Then
                  values(i) = "0"
                Else

                  values(i) = VALRIVIA.Framework.Util.ReflectionUtils.GetPropertyValue(value, outdoor).ToString
                End If

                If splitedSource Is Nothing = False Then
                  If splitedSource.Length > 1 Then
                    ManufactureParameter(splitedSource(1), values(i), tf.SubValue)

                    If String.Equals(splitedSource(1).ToLowerInvariant, "format") Then
                      GlobalizeParameter(tf.Type, values(i), tf.SubValue(0))
                    Else
                      GlobalizeParameter(tf.Type, values(i))
                    End If

                  Else
                    GlobalizeParameter(tf.Type, values(i))
                  End If
                Else
                  GlobalizeParameter(tf.Type, values(i))
                End If
              End If
            Next

            '歓迎メッセージの改行差し替え対策
            Dim value2 As String = String.Format(template.GetTemplateValue(FormatAreas.Line), values)
            sw.Write(value2.Replace("\t", vbCrLf))
          End If
        Next

        'フッター
        If sourceTypes Is Nothing Then
          sw.Write(template.GetTemplateValue(FormatAreas.Footer))
          Return
        End If

        ' Without "whm_out_map" the file ends with the footer after the first pass. With it, a
        ' second pass appends one more row per writable non-multi outdoor before the footer.
        If sourceTypes.Contains("whm_out_map") = False Then
          sw.Write(template.GetTemplateValue(FormatAreas.Footer))
          Return
        End If

        For Each outdoor As Midarel.Entity.OutdoorSetting In outdoorList
          If outdoor.FileWrite <> Permissions.Allowed Then
            Continue For
          End If

          ' Multi outdoors are left out of this pass, so it covers custom and generic outdoors and
          ' the virtual ones built from indoor units; "parentonly" still applies here, but
          ' "multionly" does not.
          If outdoor.IsMulti Then
            Continue For
          End If

          If sourceTypes.Contains("parentonly") AndAlso outdoor.IsParent = False Then
            Continue For
          End If

          'ループ回数計算
          Dim values() As String = template.GetTemplateValue(FormatAreas.Line).Split("{"c)

          'フォーマットデータ設定
          For i As Integer = 0 To values.Length - 1
            Dim tf As Midarel.Entity.FormatEntity = template.GetTemplate(FormatAreas.LineItem, i.ToString)

            If tf Is Nothing = False Then
              Dim value As String = tf.Value
              Dim splitedSource() As String = Nothing

              If value.IndexOf(",") > 0 Then
                splitedSource = value.Split(","c)
                value = splitedSource(0)
              End If

              If String.IsNullOrEmpty(value) Then
                values(i) = String.Empty
              ElseIf value.StartsWith("const", StringComparison.InvariantCultureIgnoreCase) Then
                values(i) = value.Substring(5)
              ElseIf value.ToLowerInvariant = "no" OrElse _
                     value.ToLowerInvariant = "server" OrElse _
                     value.ToLowerInvariant = "interfaceno" OrElse _
                     value.ToLowerInvariant = "lineaddress" OrElse _
                     value.ToLowerInvariant = "modelno" Then
                ' The addressing fields are zeroed in these rows.
                values(i) = "0"
              ElseIf value.ToLowerInvariant = "localserialno" Then
                values(i) = "0"
              ElseIf value.StartsWith("powerinputno", StringComparison.InvariantCultureIgnoreCase) Then
                values(i) = GetPowerMeterNo(outdoor.PowerMeterChannel).ToString
              ElseIf value.StartsWith("modelno2", StringComparison.InvariantCultureIgnoreCase) Then
                ' ModelNo is whatever the setting holds for a stored entry, and j + 1 for the
                ' copies MakeOutputOutdoorList makes for additional combined models.
                values(i) = outdoor.ModelNo.ToString
              ElseIf value.StartsWith("heater", StringComparison.InvariantCultureIgnoreCase) Then
                value = value.Substring(6)
                If Settings.SystemSetting.EnergyMonitoring = EnergyMonitorings.Void Then
                  values(i) = "0"
                Else
                  ' Numbered heaters are 0 here; only "heatercustom" on a custom outdoor asks the
                  ' calculator, passing the suffix "custom" to GetCaseHeater.
                  Select Case value
                    Case "1"
                      values(i) = "0"
                    Case "2"
                      values(i) = "0"
                    Case "3"
                      values(i) = "0"
                    Case "custom"
                      values(i) = "0"
                      If outdoor.IsCustom Then
                        Dim calculate As New CoefficientCalculater(Me.Settings, EquipmentEntity)
                        values(i) = calculate.GetCaseHeater(outdoor, value).ToString
                      End If
                  End Select

                End If
              ElseIf value.StartsWith("outdoorcapacity", StringComparison.InvariantCultureIgnoreCase) Then
                value = value.Substring(15)
                Dim outdoorCapacity As Midarel.Entity.OutdoorCapacity = EquipmentEntity.GetOutdoorCapacity(outdoor.UnitType, outdoor.CapacityNo)

                values(i) = VALRIVIA.Framework.Util.ReflectionUtils.GetPropertyValue(value, outdoorCapacity).ToString
              ElseIf value.StartsWith("countup", StringComparison.InvariantCultureIgnoreCase) Then
                countNo += 1
                values(i) = countNo.ToString
              Else
                If value.StartsWith("indoorlocalserialno", StringComparison.InvariantCultureIgnoreCase) Then
                  ' The row takes the LocalSerialNo of the connected indoor whose ModelID equals
                  ' the outdoor's IndoorSerialNo, the value MakeOutputOutdoorList sets on virtual
                  ' outdoors. With no match the slot keeps its earlier content.
                  Dim connectedIndoors As List(Of Midarel.Entity.IndoorSetting) = Settings.ZoneSetting.GetConnectedIndoorList(outdoor, True)
                  For Each connectedIndoor As Midarel.Entity.IndoorSetting In connectedIndoors
                    If connectedIndoor.ModelID = outdoor.IndoorSerialNo Then
                      values(i) = connectedIndoor.LocalSerialNo.ToString
                      Exit For
                    End If
                  Next
                ElseIf value.StartsWith("customunittype", StringComparison.InvariantCultureIgnoreCase) Then
                  ' Same lookup as above: the matched indoor gives 1 when custom, 2 for a generic
                  ' FAIntake and 1 for a generic HighWall1, and any other kind leaves the slot
                  ' unchanged.
                  Dim connectedIndoors As List(Of Midarel.Entity.IndoorSetting) = Settings.ZoneSetting.GetConnectedIndoorList(outdoor, True)
                  For Each connectedIndoor As Midarel.Entity.IndoorSetting In connectedIndoors
                    If connectedIndoor.ModelID = outdoor.IndoorSerialNo Then
                      If connectedIndoor.IsCustom Then
                        values(i) = "1"
                      ElseIf connectedIndoor.IsGeneric AndAlso connectedIndoor.ModelType = ModelTypes.FAIntake Then
                        values(i) = "2"
                      ElseIf connectedIndoor.IsGeneric AndAlso connectedIndoor.ModelType = ModelTypes.HighWall1 Then
                        values(i) = "1"
                      End If
                      Exit For
                    End If
                  Next
                Else
                  values(i) = VALRIVIA.Framework.Util.ReflectionUtils.GetPropertyValue(value, outdoor).ToString
                End If
              End If
              If splitedSource Is Nothing = False Then
                If splitedSource.Length > 1 Then
                  ManufactureParameter(splitedSource(1), values(i), tf.SubValue)

                  If String.Equals(splitedSource(1).ToLowerInvariant, "format") Then
                    GlobalizeParameter(tf.Type, values(i), tf.SubValue(0))
                  Else
                    GlobalizeParameter(tf.Type, values(i))
                  End If

                Else
                  GlobalizeParameter(tf.Type, values(i))
                End If
              Else
                GlobalizeParameter(tf.Type, values(i))
              End If
            End If
          Next

          '歓迎メッセージの改行差し替え対策
          Dim value2 As String = String.Format(template.GetTemplateValue(FormatAreas.Line), values)
          sw.Write(value2.Replace("\t", vbCrLf))
        Next

        'フッター
        sw.Write(template.GetTemplateValue(FormatAreas.Footer))
      End Using
    End Sub


#End Region

#Region "Interface.defファイル"
    ''' <summary>
    ''' Builds the interface body as bare lines in a StringBuilder after the Header and Type areas;
    ''' no Line template and no footer are used. The second SourceType part selects either a channel
    ''' list ("tsc...") or a demand control list ("demand...").
    ''' </summary>
    Private Sub OutputDefInterfaceFile(ByVal filePath As String, ByVal template As Midarel.Entity.TemplateEntity)
      Dim sb As New Text.StringBuilder

      'テンプレート情報を設定
      Me.Encoding = template.Encoding
      If TypeOf Me.Encoding Is Text.UTF8Encoding Then
        Me.Encoding = New Text.UTF8Encoding(False)
      End If

      'ファイル書き込み
      Using sw As New IO.StreamWriter(filePath, False, Me.Encoding)
        'ヘッダー
        sw.Write(template.GetTemplateValue(FormatAreas.Header))
        sw.Write(template.GetTemplateValue(FormatAreas.Type))

        '本体データ設定------------------------------------------------------------
        If Settings Is Nothing Then
          Return
        End If

        Dim targetInfo As List(Of String) = Nothing
        ' Without a comma there are no options, so only the header and type are written.
        If template.SourceType.IndexOf(",") > 0 Then
          targetInfo = New List(Of String)(template.SourceType.Split(","c))
        End If

        '------------------------------------------------------------------
        Dim powerServer As Midarel.Entity.ServerSetting = Settings.CompliantSetting

        If targetInfo Is Nothing = False AndAlso targetInfo(1).StartsWith("tsc", StringComparison.InvariantCultureIgnoreCase) Then
          Dim targetFunction As IOFunctions

          ' The option name selects the IO function whose channels are listed; an option starting
          ' with "tsc" but not in this list leaves targetFunction at the enum's default value.
          Select Case targetInfo(1).ToLowerInvariant
            Case "tsclock"
              targetFunction = IOFunctions.DoorLock
            Case "tscfire"
              targetFunction = IOFunctions.FireAlarm
            Case "tscfailt"
              targetFunction = IOFunctions.FaultSignal
            Case "tscpower"
              targetFunction = IOFunctions.PowerMeter
            Case "tscdemand"
              targetFunction = IOFunctions.Demand
          End Select

          Select Case targetFunction
            Case IOFunctions.FireAlarm, IOFunctions.DoorLock, IOFunctions.FaultSignal, IOFunctions.Demand

              ' With the controller's built-in IO allowed, the fire alarm list starts with a fixed
              ' row for the built-in input carrying the signal logic of its first channel;
              ' GetIDioChannelLine then raises the other channel numbers by one to follow it.
              If targetFunction = IOFunctions.FireAlarm AndAlso Settings.SystemSetting.ControllerBuiltInIO = Permissions.Allowed Then
                sb.AppendLine(String.Format("1,10,3,{0}", Convert.ToInt32(Settings.CompliantSetting.BuiltInIOInterface(0).Channels(0).SignalLogic)))
              End If


              '   IOボード
              For i As Integer = 0 To powerServer.DigitalIOCount - 1
                Dim relay As Midarel.Entity.RelayInterface = powerServer.DigitalIOInterface(i)

                For j As Integer = 0 To relay.Channels.Length - 1
                  '   IOボードのインターフェースに書き込む
                  Dim line As String = GetIDioChannelLine(relay, j, targetFunction, powerServer.No, i)
                  If line <> String.Empty Then
                    sb.AppendLine(line)
                  End If
                Next
              Next
            Case IOFunctions.PowerMeter
              '   パルスボード
              For i As Integer = 0 To powerServer.PulseCount - 1
                Dim relay As Midarel.Entity.RelayInterface = powerServer.PulseInterface(i)

                For j As Integer = 0 To relay.Channels.Length - 1
                  Dim line As String = GetPulseChannelLine(relay, j, targetFunction, i)
                  If line <> String.Empty Then
                    sb.AppendLine(line)
                  End If
                Next
              Next
          End Select
        ElseIf targetInfo Is Nothing = False AndAlso targetInfo(1).StartsWith("demand", StringComparison.InvariantCultureIgnoreCase) Then
          Dim controlModes As New List(Of Entity.DemandModeEntity)
          Dim indoorList As New List(Of Integer)
          ' An option ending in "indoor" gathers demand settings from writable indoor units in
          ' sorted order, and one ending in "outdoor" gathers from writable outdoor settings.
          ' indoorList collects the LocalSerialNo of every unit visited, with or without demand
          ' settings, so it is the full set compared against below.
          If targetInfo(1).EndsWith("indoor", StringComparison.InvariantCultureIgnoreCase) Then
            Dim indoors As List(Of Midarel.Entity.IndoorSetting) = Settings.ZoneSetting.GetIndoorList
            indoors.Sort()

            For Each indoor As Midarel.Entity.IndoorSetting In indoors
              If indoor.FileWrite <> Permissions.Allowed Then
                Continue For
              End If

              ' Here "parentonly" may be any of the options, matched exactly and case-sensitively.
              If targetInfo Is Nothing = False AndAlso targetInfo.Contains("parentonly") AndAlso indoor.IsParent = False Then
                Continue For
              End If

              If indoorList.Contains(indoor.LocalSerialNo) = False Then
                indoorList.Add(indoor.LocalSerialNo)
              End If

              For Each demand As Midarel.Entity.DemandAlarmEntity In indoor.DemandAlarmSetting
                Dim demandMode As Entity.DemandModeEntity = GetDemandMode(demand, indoor.LocalSerialNo)

                If demandMode Is Nothing = False Then
                  ' controlModes is re-sorted after each insertion so that BinarySearch, which
                  ' relies on the ordering DemandModeEntity defines, can find an existing mode. A
                  ' match gets this unit appended to its TargetUnit; otherwise a clone of the new
                  ' mode, already holding this unit, is added.
                  Dim baseNum As Integer = controlModes.BinarySearch(demandMode)

                  If baseNum > -1 Then
                    controlModes(baseNum).TargetUnit.Add(indoor.LocalSerialNo)
                  Else
                    controlModes.Add(demandMode.Clone)
                    controlModes.Sort()
                  End If
                End If
              Next
            Next
          End If

          If targetInfo(1).EndsWith("outdoor", StringComparison.InvariantCultureIgnoreCase) Then
            For Each outdoor As Midarel.Entity.OutdoorSetting In Settings.OutdoorSettings
              If outdoor.FileWrite <> Permissions.Allowed Then
                Continue For
              End If

              If indoorList.Contains(outdoor.LocalSerialNo) = False Then
                indoorList.Add(outdoor.LocalSerialNo)
              End If

              For Each demand As Midarel.Entity.DemandAlarmEntity In outdoor.DemandAlarmSetting
                Dim demandMode As Entity.DemandModeEntity = GetDemandMode(demand, outdoor.LocalSerialNo)

                If demandMode Is Nothing = False Then
                  Dim baseNum As Integer = controlModes.BinarySearch(demandMode)

                  If baseNum > -1 Then
                    controlModes(baseNum).TargetUnit.Add(outdoor.LocalSerialNo)
                  Else
                    controlModes.Add(demandMode.Clone)
                    controlModes.Sort()
                  End If
                End If
              Next
            Next
          End If

          indoorList.Sort()

          For Each demandMode As Entity.DemandModeEntity In controlModes
            Dim equalityFlag As Boolean = False

            ' A mode whose sorted TargetUnit list equals the full sorted unit list is written as
            ' "DemandNo,ControlMode,ALL"; otherwise its units are listed after the control mode.
            ' Example: units 1, 2 and 3 with mode 4, control 1, targeting 3, 1 and 2 give
            ' "4,1,ALL", while targeting only 1 and 3 gives "4,1,1,3".
            If demandMode.TargetUnit.Count = indoorList.Count Then
              demandMode.TargetUnit.Sort()

              equalityFlag = True
              For i As Integer = 0 To demandMode.TargetUnit.Count - 1
                If demandMode.TargetUnit(i) <> indoorList(i) Then
                  equalityFlag = False
                  Exit For
                End If
              Next

            End If

            If equalityFlag Then
              sb.AppendLine(String.Format("{0},{1},ALL", demandMode.DemandNo, demandMode.ControlMode))
            Else
              Dim temp As String = String.Empty

              For Each unitNo As Integer In demandMode.TargetUnit
                temp += String.Format(",{0}", unitNo)
              Next

              sb.AppendLine(String.Format("{0},{1}{2}", demandMode.DemandNo, demandMode.ControlMode, temp))
            End If
          Next


        End If


        ' The StringBuilder is written only when some line was built, so an empty result leaves
        ' just the header and type.
        If sb.Length Then
          sw.Write(sb.ToString)
        End If
      End Using

    End Sub

#End Region

#Region "Owner.defファイル"


    ''' <summary>
    ''' Writes one row per demand-capable indoor unit when the second SourceType part starts with
    ''' "indoor", and otherwise one row per entry of Settings.DemandCollection.Demands.
    ''' </summary>
    Private Sub OutputDefOwnerFile(ByVal filePath As String, ByVal template As Midarel.Entity.TemplateEntity)
      'テンプレート情報を設定
      Me.Encoding = template.Encoding
      If TypeOf Me.Encoding Is Text.UTF8Encoding Then
        Me.Encoding = New Text.UTF8Encoding(False)
      End If

      'ファイル書き込み
      Using sw As New IO.StreamWriter(filePath, False, Me.Encoding)
        'ヘッダー
        sw.Write(template.GetTemplateValue(FormatAreas.Header))
        sw.Write(template.GetTemplateValue(FormatAreas.Type))

        '本体データ設定------------------------------------------------------------
        If Settings Is Nothing Then
          Return
        End If

        Dim sourceTypes() As String = Nothing
        If template.SourceType.IndexOf(",") > 0 Then
          sourceTypes = template.SourceType.Split(","c)
        End If

        'Backdraft&Purge対応３　start
        If sourceTypes Is Nothing = False AndAlso sourceTypes(1).StartsWith("indoor", StringComparison.InvariantCultureIgnoreCase) Then
          'ID一覧構築
          Dim indoorList As List(Of Midarel.Entity.IndoorSetting) = Settings.ZoneSetting.GetIndoorList
          indoorList.Sort()
          For Each indoor As Midarel.Entity.IndoorSetting In indoorList
            If indoor.FileWrite = Permissions.Allowed Then
              'parentonly
              If sourceTypes.Length >= 3 AndAlso sourceTypes(2).StartsWith("parentonly", StringComparison.InvariantCultureIgnoreCase) AndAlso indoor.IsParent = False Then
                Continue For
              End If

              'DemandNumber判定
              If indoor.DemandNo = 0 Then
                ' Units with a DemandNo of 0 get no row.
                Continue For
              End If

              'ループ回数計算
              Dim values() As String = template.GetTemplateValue(FormatAreas.Line).Split("{"c)

              'フォーマットデータ設定
              For i As Integer = 0 To values.Length - 1
                Dim tf As Midarel.Entity.FormatEntity = template.GetTemplate(FormatAreas.LineItem, i.ToString)

                If tf Is Nothing = False Then
                  Dim value As String = tf.Value
                  Dim splitedSource() As String = Nothing

                  If value.IndexOf(",") > 0 Then
                    splitedSource = value.Split(","c)
                    value = splitedSource(0)
                  End If

                  If String.IsNullOrEmpty(value) Then
                    values(i) = String.Empty
                  ElseIf value.StartsWith("const", StringComparison.InvariantCultureIgnoreCase) Then
                    values(i) = value.Substring(5)
                  ElseIf value.StartsWith("unitserialno", StringComparison.InvariantCultureIgnoreCase) Then
                    ' "unitserialno" writes the unit's ModelID.
                    values(i) = indoor.ModelID.ToString

                  Else
                    values(i) = VALRIVIA.Framework.Util.ReflectionUtils.GetPropertyValue(value, indoor).ToString
                  End If

                  If splitedSource Is Nothing = False Then
                    If splitedSource.Length > 1 Then
                      ManufactureParameter(splitedSource(1), values(i), tf.SubValue)

                      If String.Equals(splitedSource(1).ToLowerInvariant, "format") Then
                        GlobalizeParameter(tf.Type, values(i), tf.SubValue(0))
                      Else
                        GlobalizeParameter(tf.Type, values(i))
                      End If
                    Else
                      GlobalizeParameter(tf.Type, values(i))
                    End If
                  Else
                    GlobalizeParameter(tf.Type, values(i))
                  End If
                End If
              Next

              '歓迎メッセージの改行差し替え対策
              Dim value2 As String = String.Format(template.GetTemplateValue(FormatAreas.Line), values)
              sw.Write(value2.Replace("\t", vbCrLf))
            End If
          Next
        Else


          ' In this branch every LineItem source, after the comma split, is read as a property of
          ' the demand entry by ReflectionUtils. There is no const or empty-name handling, so each
          ' LineItem has to name a demand property.
          For Each Demand As Midarel.Entity.DemandEntity In Settings.DemandCollection.Demands


            'ループ回数計算
            Dim values() As String = template.GetTemplateValue(FormatAreas.Line).Split("{"c)

            'フォーマットデータ設定
            For i As Integer = 0 To values.Length - 1
              Dim tf As Midarel.Entity.FormatEntity = template.GetTemplate(FormatAreas.LineItem, i.ToString)

              If tf Is Nothing = False Then
                Dim value As String = tf.Value
                Dim splitedSource() As String = Nothing

                If value.IndexOf(",") > 0 Then
                  splitedSource = value.Split(","c)
                  value = splitedSource(0)
                End If
                values(i) = VALRIVIA.Framework.Util.ReflectionUtils.GetPropertyValue(value, Demand).ToString

                If splitedSource Is Nothing = False Then
                  If splitedSource.Length > 1 Then
                    ManufactureParameter(splitedSource(1), values(i), tf.SubValue)

                    If String.Equals(splitedSource(1).ToLowerInvariant, "format") Then
                      GlobalizeParameter(tf.Type, values(i), tf.SubValue(0))
                    Else
                      GlobalizeParameter(tf.Type, values(i))
                    End If
                  Else
                    GlobalizeParameter(tf.Type, values(i))
                  End If
                Else
                  GlobalizeParameter(tf.Type, values(i))
                End If
              End If
            Next

            '歓迎メッセージの改行差し替え対策
            Dim value2 As String = String.Format(template.GetTemplateValue(FormatAreas.Line), values)
            sw.Write(value2.Replace("\t", vbCrLf))
          Next
        End If
        'Backdraft&Purge対応３　end

        'フッター
        sw.Write(template.GetTemplateValue(FormatAreas.Footer))

      End Using
    End Sub

#End Region

#Region "deu_report.deuファイル"

    ''' <summary>
    ''' Writes a fixed block of 51 bytes, since Dim values(50) gives indices 0 to 50, and the
    ''' template is not used. Bytes 0 and 1 hold the hour and minute of the daily report time, and
    ''' byte 2 holds the monthly report setting.
    ''' </summary>
    Private Sub OutputDeuReportFile(ByVal filePath As String, ByVal template As Midarel.Entity.TemplateEntity)

      Dim values(50) As Byte

      For j As Integer = 0 To values.Length - 1
        values(j) = 0
      Next

      Dim tempTime As DateTime = Me.Settings.SystemSetting.DailyReport
      values(0) = CType(tempTime.Hour, Byte)
      values(1) = CType(tempTime.Minute, Byte)
      values(2) = CType(Me.Settings.SystemSetting.MonthlyReport, Byte)

      ' Month i, from 1 to 12, fills bytes 4i-1 to 4i+2 with the year's low byte, the year's high
      ' byte, the first day and the second day. January uses bytes 3 to 6 and December uses 47 to
      ' 50, the last byte. Example: a year value of 1000 is stored as 232 then 3. Months without a
      ' reading stay zero, and when several readings share a month List.Find takes the first.
      If Me.Settings.SystemSetting.MonthlyMeterReadings.Count > 0 Then
        For i As Integer = 1 To 12
          Dim tempMonthlyMeterReading As Midarel.Entity.MonthlyMeterReadingEntity = Me.Settings.SystemSetting.MonthlyMeterReadings.Find(Function(x) x.YearMonth.Month = i)
          If tempMonthlyMeterReading Is Nothing = False Then
            values((i * 4) - 1) = Convert.ToByte(tempMonthlyMeterReading.YearMonth.Year Mod 256)
            values(i * 4) = Convert.ToByte(tempMonthlyMeterReading.YearMonth.Year \ 256)
            values((i * 4) + 1) = Convert.ToByte(tempMonthlyMeterReading.FirstDay)
            values((i * 4) + 2) = Convert.ToByte(tempMonthlyMeterReading.SecondDay)
          End If
        Next
      End If


      'ファイル書き込み
      Using bw As New IO.BinaryWriter(New IO.FileStream(filePath, IO.FileMode.Create))
        ' FileMode.Create replaces any existing file, and BinaryWriter.Write with a byte array
        ' writes the bytes without a length prefix.
        bw.Write(values)
      End Using
    End Sub

#End Region

#Region "DefNo.defファイル"

    ''' <summary>
    ''' Writes one Line from a DefNoEntity whose Information is the current date as yyyy/MM/dd in
    ''' invariant culture, so the separator is "/" whatever the machine's culture.
    ''' </summary>
    Private Sub OutputDefNoFile(ByVal filePath As String, ByVal template As Midarel.Entity.TemplateEntity)

      'テンプレート情報を設定
      Me.Encoding = template.Encoding
      If TypeOf Me.Encoding Is Text.UTF8Encoding Then
        Me.Encoding = New Text.UTF8Encoding(False)
      End If

      'ファイル書き込み
      Dim defNo As New Entity.DefNoEntity
      defNo.Information = Date.Now.ToString("yyyy/MM/dd", System.Globalization.CultureInfo.InvariantCulture)

      Using sw As New IO.StreamWriter(filePath, False, Me.Encoding)
        'ヘッダー
        sw.Write(template.GetTemplateValue(FormatAreas.Header))
        sw.Write(template.GetTemplateValue(FormatAreas.Type))

        '本体データ設定------------------------------------------------------------
        If Settings Is Nothing Then
          Return
        End If

        'ループ回数計算
        Dim values() As String = template.GetTemplateValue(FormatAreas.Line).Split("{"c)

        'フォーマットデータ設定
        For i As Integer = 0 To values.Length - 1
          Dim tf As Midarel.Entity.FormatEntity = template.GetTemplate(FormatAreas.LineItem, i.ToString)

          If tf Is Nothing = False Then
            Dim value As String = tf.Value
            Dim splitedSource() As String = Nothing

            If value.IndexOf(",") > 0 Then
              splitedSource = value.Split(","c)
              value = splitedSource(0)
            End If

            If String.IsNullOrEmpty(value) Then
              values(i) = String.Empty
            ElseIf value.StartsWith("const", StringComparison.InvariantCultureIgnoreCase) Then
              values(i) = value.Substring(5)
            ElseIf value.StartsWith("no", StringComparison.InvariantCultureIgnoreCase) Then
              values(i) = VALRIVIA.Framework.Util.ReflectionUtils.GetPropertyValue(value, defNo).ToString
            ElseIf value.StartsWith("information", StringComparison.InvariantCultureIgnoreCase) Then
              values(i) = VALRIVIA.Framework.Util.ReflectionUtils.GetPropertyValue(value, defNo).ToString
            End If

            If splitedSource Is Nothing = False Then
              If splitedSource.Length > 1 Then
                ManufactureParameter(splitedSource(1), values(i), tf.SubValue)

                If String.Equals(splitedSource(1).ToLowerInvariant, "format") Then
                  GlobalizeParameter(tf.Type, values(i), tf.SubValue(0))
                Else
                  GlobalizeParameter(tf.Type, values(i))
                End If
              Else
                GlobalizeParameter(tf.Type, values(i))
              End If
            Else
              GlobalizeParameter(tf.Type, values(i))
            End If
          End If
        Next

        '歓迎メッセージの改行差し替え対策
        Dim value2 As String = String.Format(template.GetTemplateValue(FormatAreas.Line), values)
        sw.Write(value2.Replace("\t", vbCrLf))

        'フッター
        sw.Write(template.GetTemplateValue(FormatAreas.Footer))
      End Using
    End Sub

#End Region

#Region "コピーファイル"

    ''' <summary>
    ''' Copies a prepared file from the application folder instead of building one, picking the
    ''' language variant from SystemSetting.CodeFileLanguage.
    ''' </summary>
    Private Sub OutputDefCopyFile(ByVal filePath As String, ByVal template As Midarel.Entity.TemplateEntity)
      If Me.Settings Is Nothing Then
        Exit Sub
      End If

      ' Removes the literal "(countory)" from the target path, so a template named
      ' "help(countory).txt" is written as "help.txt".
      filePath = filePath.Replace("(countory)", String.Empty)

      'テンプレート情報を設定
      Me.Encoding = template.Encoding

      'テンプレートファイル名を取得
      Dim sourceFile As String = String.Format("{0}\{1}", VALRIVIA.Framework.Util.AppUtils.GetAppPath, template.GetTemplateValue(FormatAreas.Source))

      ' A Source area such as "lang\help_{0}.txt" with CodeFileLanguage "en" becomes
      ' "lang\help_en.txt"; a name without "{" is used as it stands.
      If sourceFile.IndexOf("{"c) >= 0 Then
        sourceFile = String.Format(sourceFile, Me.Settings.SystemSetting.CodeFileLanguage)
      End If

      ' A missing source file is skipped silently and no target is written.
      If IO.File.Exists(sourceFile) Then
        '既にディレクトリ内に存在する場合はAttributesをFileAttributes.Normalにする
        If IO.File.Exists(filePath) Then
          ' The target's attributes are reset first because File.Copy with overwrite fails on a
          ' read-only destination.
          IO.File.SetAttributes(filePath, IO.FileAttributes.Normal)
        End If

        '対応言語ファイルをコピー
        IO.File.Copy(sourceFile, filePath, True)
      End If
    End Sub

#End Region

#Region "TccLink.prmファイル"

    ''' <summary>
    ''' Writes the Line area with one value filled in, taken from the SystemSetting property named
    ''' in the Type area.
    ''' </summary>
    Private Sub OutputTccLinkFile(ByVal filePath As String, ByVal template As Midarel.Entity.TemplateEntity)
      Dim isSystemMode As Boolean = True
      If Me.Settings Is Nothing Then
        Exit Sub
      End If

      'テンプレート情報を設定
      Me.Encoding = template.Encoding
      'テンプレートファイル名を取得
      Dim values() As String = template.GetTemplateValue(FormatAreas.Type).Split(","c)
      Dim value As String = String.Empty

      ' The equality result is compared with isSystemMode, which is True, so the property is read
      ' only when the first Type part is "SYSTEM" in any case; the second part names the property.
      ' Otherwise value stays empty and the Line is written with it.
      If isSystemMode = values(0).Equals("SYSTEM", StringComparison.InvariantCultureIgnoreCase) Then
        value = VALRIVIA.Framework.Util.ReflectionUtils.GetPropertyValue(values(1), Me.Settings.SystemSetting).ToString
      End If

      Using sw As New IO.StreamWriter(filePath, False, Me.Encoding)
        sw.Write(template.GetTemplateValue(FormatAreas.Line, value))
      End Using

    End Sub


#End Region

#Region "共通メソッド"
    ''' <summary>
    ''' Builds the outdoor row list from clones of the stored outdoor settings, then adds
    ''' combined-model copies and virtual outdoors made from indoor units.
    ''' </summary>
    Private Function MakeOutputOutdoorList(ByVal conditions As IList(Of String)) As Midarel.Entity.OutdoorSetting()
      Dim result As New List(Of Midarel.Entity.OutdoorSetting)

      For Each outdoor As Midarel.Entity.OutdoorSetting In Settings.OutdoorSettings
        result.Add(outdoor.Clone)
      Next

      'CustomはCombinedModelの数だけ配列にデータを作る
      Dim customCount As Integer = 0
      ' Visual Basic evaluates the loop bound once, so i runs over the original entries only, and
      ' i + customCount skips the copies already inserted. Example: two outdoors where the first
      ' has three combined models: i = 0 reads index 0, inserts copies at 1 and 2 and sets
      ' customCount to 2, and then i = 1 reads index 3, the second original.
      For i As Integer = 0 To result.Count - 1
        Dim customOutdoor As Midarel.Entity.OutdoorSetting = result(i + customCount)
        Dim unitCapacicy As Midarel.Entity.OutdoorCapacity = EquipmentEntity.GetOutdoorCapacity(customOutdoor.UnitType, customOutdoor.CapacityNo)

        For j As Integer = 1 To unitCapacicy.CombinedModel.Count - 1
          Dim copiedOutdoor As Midarel.Entity.OutdoorSetting = customOutdoor.Clone
          ' Copy j of an outdoor numbered 10 gets No 10 + j, ParentID 10 and ModelNo j + 1, so the
          ' second combined model becomes No 11 with ModelNo 2, placed directly after its base
          ' entry.
          copiedOutdoor.No = customOutdoor.No + j
          copiedOutdoor.ParentID = customOutdoor.No
          copiedOutdoor.ModelNo = j + 1
          copiedOutdoor.ModelName = unitCapacicy.CombinedModel(j)
          result.Insert(i + customCount + j, copiedOutdoor)

        Next
        If unitCapacicy.CombinedModel.Count > 1 Then
          customCount += unitCapacicy.CombinedModel.Count - 1
        End If

      Next

      'Indoorから作るOutdoorはIndoor情報を取り出して足す
      For Each indoor As Midarel.Entity.IndoorSetting In Settings.ZoneSetting.GetIndoorList
        ' Each writable non-multi indoor unit adds a virtual outdoor built from its indoor
        ' capacity and the outdoor capacity that entry points to. The row takes the indoor's
        ' OutdoorUnitNo and OutdoorLocalSerialNo and keeps its ModelID in IndoorSerialNo, so the
        ' whm_out_map pass can find the indoor again.
        If indoor.FileWrite = Permissions.Allowed Then
          If (indoor.IsMulti = True) Then
            Continue For
          End If

          Dim unitCapacicy As Midarel.Entity.IndoorCapacity = EquipmentEntity.GetIndoorCapacity(CType(indoor.ModelType, Integer), indoor.CapacityNo)


          Dim ourdoorCapacity As Midarel.Entity.OutdoorCapacity = EquipmentEntity.GetOutdoorCapacity(indoor.UnitType, unitCapacicy.OutdoorNo)
          Dim virtualOurdoor As New Midarel.Entity.OutdoorSetting(indoor, unitCapacicy, ourdoorCapacity)
          virtualOurdoor.No = indoor.OutdoorUnitNo
          virtualOurdoor.LocalSerialNo = indoor.OutdoorLocalSerialNo
          virtualOurdoor.IndoorSerialNo = indoor.ModelID

          result.Add(virtualOurdoor)
        End If
      Next

      Dim writedList As New Dictionary(Of String, Integer)
      For Each outdoor As Midarel.Entity.OutdoorSetting In result
        Dim key As String = outdoor.Server.ToString & outdoor.InterfaceNo.ToString
        If (outdoor.IsCustom OrElse outdoor.IsGeneric) Then

          If writedList.ContainsKey(key) = False Then
            writedList.Add(key, 0)
          End If
        Else
          If writedList.ContainsKey(key) = False Then
            writedList.Add(key, 1)
          Else
            writedList(key) += 1
          End If

        End If
      Next
      Return result.ToArray
    End Function

    ''' <summary>
    ''' Example: a multi unit with ModelID 5 and two units on its server with ParentID 5 gives 3.
    ''' </summary>
    Private Function GetIndoorUnitGroupCount(ByVal indoor As Midarel.Entity.IndoorSetting) As Integer
      If indoor.IsMulti = False Then
        Return 0
      End If

      Dim serverNo As Integer = indoor.Server
      Dim count As Integer = 1
      Dim list As List(Of Midarel.Entity.IndoorSetting) = Me.Settings.ZoneSetting.GetIndoorListToServer(serverNo)
      list.Sort()

      For Each comparisonSource As Midarel.Entity.IndoorSetting In list
        If indoor.ModelID = comparisonSource.ParentID Then

          count += 1
        End If
      Next


      Return count
    End Function

    ''' <summary>
    '''   指定リレーインターフェースの指定Channelの1行を取得する
    ''' </summary>
    Private Function GetIDioChannelLine(ByVal relay As Midarel.Entity.RelayInterface, ByVal counterNo As Integer, ByVal targetIOFunction As IOFunctions, ByVal serverNo As Integer, ByVal interfaceNo As Integer) As String

      ' Returns an empty string unless the channel is set to the target function, and power meter
      ' channels never give a line here; a negative unique interface number also gives an empty
      ' string.
      If relay.Channels(counterNo).IOFunction <> targetIOFunction OrElse relay.Channels(counterNo).IOFunction = IOFunctions.PowerMeter Then
        Return String.Empty
      End If

      Dim checkInfo As Integer = Me.Settings.GetInterfaceUniqueNo(serverNo, interfaceNo, counterNo, IFFunctions.DigitalIO)

      If checkInfo < 0 Then
        Return String.Empty
      End If

      ' The line reads "chNo,ifno,channel[,logic]", with ifno the board's InterfaceNo plus 110.
      ' Channel numbers restart at 1 from the ninth channel, so indices 2 and 10 both give channel
      ' 3. Example: board 2, index 10 and serial 5 give "5,112,3".
      Dim ifno As Integer = 110 + relay.InterfaceNo  ' インターフェース番号
      Dim channel As Integer = counterNo + 1       ' チャンネル番号
      If (counterNo >= 8) Then
        channel = (counterNo - 8) + 1              ' チャンネル番号
      End If

      Dim chNo As Integer = Settings.GetChannelSerialNo(checkInfo, targetIOFunction)

      If targetIOFunction = IOFunctions.FireAlarm AndAlso Settings.SystemSetting.ControllerBuiltInIO = Permissions.Allowed Then
        chNo += 1
      End If

      Dim retVal As String = String.Empty


      '   行を作る
      retVal = chNo.ToString
      retVal = String.Format("{0},{1}", retVal, ifno)
      retVal = String.Format("{0},{1}", retVal, channel)

      Select Case targetIOFunction
        Case IOFunctions.DoorLock, IOFunctions.FireAlarm, IOFunctions.Demand
          ' The signal logic field is added for door lock, fire alarm and demand lines only when
          ' SystemSetting has a SignalLogic property, found by reflection, whose value is 1.
          Dim p As System.Reflection.PropertyInfo = GetType(Midarel.Entity.SystemSetting).GetProperty("SignalLogic")
          If p Is Nothing = False AndAlso CInt(p.GetValue(Me.Settings.SystemSetting, Nothing)) = 1 Then
            retVal = String.Format("{0},{1}", retVal, Convert.ToInt32(relay.Channels(counterNo).SignalLogic))
          End If
      End Select

      Return retVal
    End Function

    '基本的にIDio版をコピーしている　（１．０．２．２　Pulse流用コード対応）
    ''' <summary>
    '''   指定リレーインターフェースの指定Channelの1行を取得する
    ''' </summary>
    Private Function GetPulseChannelLine(ByVal relay As Midarel.Entity.RelayInterface, ByVal counterNo As Integer, ByVal targetIOFunction As IOFunctions, ByVal interfaceNo As Integer) As String

      ' Only channels that are both the target function and PowerMeter give a line, and the unique
      ' interface number is looked up on server 0.
      If relay.Channels(counterNo).IOFunction <> targetIOFunction OrElse relay.Channels(counterNo).IOFunction <> IOFunctions.PowerMeter Then
        Return String.Empty
      End If
      Dim checkInfo As Integer = Me.Settings.GetInterfaceUniqueNo(0, interfaceNo, counterNo, IFFunctions.Pulse)

      If checkInfo < 0 Then
        Return String.Empty
      End If

      ' The line reads "SerialNo,ifno,index+1[,PulseConstants]", so serial 7 at index 0 of board 1
      ' gives "7,111,1". The pulse constant is added only when SystemSetting has a PulseConstants
      ' property equal to 1, and it is written with invariant number format so the decimal point
      ' is ".".
      Dim ifno As Integer = 110 + relay.InterfaceNo  ' インターフェース番号
      Dim retVal As String = String.Empty
      '   行を作る
      retVal = relay.Channels(counterNo).SerialNo.ToString

      retVal = String.Format("{0},{1}", retVal, ifno)
      retVal = String.Format("{0},{1}", retVal, counterNo + 1)

      '機能=PULSE入力の場合はパルス定数を出力可能にする
      Dim p As System.Reflection.PropertyInfo = GetType(Midarel.Entity.SystemSetting).GetProperty("PulseConstants")
      If p Is Nothing = False AndAlso CInt(p.GetValue(Me.Settings.SystemSetting, Nothing)) = 1 Then
        retVal = String.Format("{0},{1}", retVal, relay.Channels(counterNo).PulseConstants.ToString(System.Globalization.CultureInfo.InvariantCulture.NumberFormat))
      End If

      Return retVal
    End Function

    ''' <summary>
    ''' Returns Nothing when DemandAlarm is -1 or the channel has no unique interface number.
    ''' ChannelNo counts from 1, so it is lowered by one for the lookup. The new mode holds the
    ''' channel's serial number among Demand channels, the alarm value as ControlMode, and only
    ''' targetUnitNo as its target.
    ''' </summary>
    Private Function GetDemandMode(ByVal demand As Midarel.Entity.DemandAlarmEntity, ByVal targetUnitNo As Integer) As Entity.DemandModeEntity
      Dim newMode As New Entity.DemandModeEntity

      If demand.DemandAlarm = -1 Then
        Return Nothing
      End If

      Dim checkInfo As Integer = Settings.GetInterfaceUniqueNo(demand.ServerNo, demand.InterfaceNo, demand.ChannelNo - 1, IFFunctions.DigitalIO)

      If checkInfo >= 0 Then
        newMode.DemandNo = Settings.GetChannelSerialNo(checkInfo, IOFunctions.Demand)
      Else
        Return Nothing
      End If

      newMode.ControlMode = demand.DemandAlarm
      newMode.TargetUnit.Add(targetUnitNo)

      Return newMode
    End Function

    '基本的にIDio版をコピーしている　（１．０．２．２　Pulse流用コード対応）
    Private Function GetPowerMeterNo(ByVal powerMeterChannel As Integer) As Integer
      ' Scans the CompliantSetting pulse boards in order and returns the SerialNo of the first
      ' PowerMeter channel whose unique number on server 0 equals powerMeterChannel, or 0 when
      ' none matches.
      Dim relay As Midarel.Entity.ServerSetting = Settings.CompliantSetting

      For i As Integer = 0 To relay.PulseCount - 1
        Dim pulseRelay As Midarel.Entity.RelayInterface = relay.PulseInterface(i)

        For j As Integer = 0 To pulseRelay.Channels.Length - 1
          Dim channel As Midarel.Entity.Channel = pulseRelay.Channels(j)
          If channel.IOFunction = IOFunctions.PowerMeter AndAlso Me.Settings.GetInterfaceUniqueNo(0, i, j, IFFunctions.Pulse) = powerMeterChannel Then
            Return channel.SerialNo
          End If
        Next
      Next
      Return 0
    End Function

#End Region

  End Class
End Namespace
