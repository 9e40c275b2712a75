' Base for managers that write equipment setting files from templates: text is taken from a
' template's header, type, line and footer areas, and the line area's numbered placeholders are
' filled from settings or version data. Each item value can be transformed by ManufactureParameter
' and then rewritten in invariant culture by GlobalizeParameter, in that order. Derived classes
' implement OutputFiles and call the protected writers and helpers; the writers first set the
' shared Encoding property from the template. GetIndoorListForSimpleSetting builds its list once
' and caches it for later calls.
Imports System.Text
Imports Midarel.Common.Util
Imports VALRIVIA.Framework.Util
Imports System.IO
Imports Midarel.Entity.TemplateEntity
Imports Midarel.Entity

Namespace Manager

    Public MustInherit Class AbstractFileManager

        ''' <summary>
        ''' Cache filled on the first call to GetIndoorListForSimpleSetting and returned unchanged
        ''' afterwards, so later changes to the zone setting are not picked up.
        ''' </summary>
        Private _simpleSettingIndoorList As List(Of IndoorSetting)

        Protected Property Settings As Settings
        ''' <summary>
        ''' Replaced from the template by SetEncoding or by the writers before a file is written.
        ''' </summary>
        Public Property Encoding As Encoding = Encoding.GetEncoding("utf-8")
        Public Property EquipmentEntity As EquipmentEntity
        Public Property TemplateCollection As TemplateCollection
        ''' <summary>
        ''' Source object whose properties OutputDefVersionFile reads by name through reflection.
        ''' </summary>
        Public Property OutputVersion As New SFC.Entity.OutputVersionEntity
        Public Property IsSecretMode As Boolean
        Public Sub New(ByVal settings As Settings, ByVal equipmentEntity As EquipmentEntity, ByVal templateCollection As TemplateCollection)
            Me.Settings = settings
            Me.EquipmentEntity = equipmentEntity
            Me.TemplateCollection = templateCollection
        End Sub
        ''' <summary>
        ''' A UTF-8 template encoding is swapped for a UTF8Encoding that writes no byte order mark;
        ''' other encodings are used as they are.
        ''' </summary>
        Protected Sub SetEncoding(ByVal template As TemplateEntity)
            Me.Encoding = template.Encoding
            If TypeOf Me.Encoding Is UTF8Encoding Then
                Me.Encoding = New UTF8Encoding(False)
            End If
        End Sub
        ''' <summary>
        ''' Derived classes write their files into the given folder.
        ''' </summary>
        Public MustOverride Sub OutputFiles(folder As String)

        '設定ファイルの結果を加工(整形など）する
        Protected Sub ManufactureParameter(ByVal key As String, ByRef value As String, subValue As List(Of String))
            ' The key is matched case-insensitively; an unknown key leaves value unchanged. The
            ' arithmetic cases parse with the current culture, so value "3" with subValue(0) "2"
            ' gives "5" for add and "1.5" for div.
            Select Case key.ToLowerInvariant()
                Case "add"
                    value = CStr(Double.Parse(value) + Double.Parse(subValue(0)))
                Case "sub"
                    value = CStr(Double.Parse(value) - Double.Parse(subValue(0)))
                Case "mul"
                    value = CStr(Double.Parse(value) * Double.Parse(subValue(0)))
                Case "div"
                    value = CStr(Double.Parse(value) / Double.Parse(subValue(0)))
                Case "format"
                    ' A date value that is not a number takes subValue(0) as a date format string.
                    ' Any other value goes through String.Format as a string, so "[{0}]" turns "5"
                    ' into "[5]".
                    If Not Double.TryParse(value, Nothing) AndAlso DateTime.TryParse(value, Nothing) Then
                        value = DateTime.Parse(value).ToString(subValue(0))
                    Else
                        value = String.Format(subValue(0), value)
                    End If
                Case "select"
                    'value0,select0|value1,select1
                    If Not String.IsNullOrEmpty(value) Then
                        ' Each entry is "match,result" and the first case-insensitive match wins.
                        ' With no match, value stays as it was. An empty value skips the lookup
                        ' entirely.
                        For Each val As String In subValue
                            Dim av = val.Split(","c)
                            If String.Equals(av(0), value, StringComparison.InvariantCultureIgnoreCase) Then
                                value = av(1)
                                Exit For
                            End If
                        Next
                    End If
                Case "selectelse" 'if no defined value return else(default value)
                    ' Unlike select, an empty value is still looked up here. When nothing matches,
                    ' the first "else" entry's result is used; with no else entry, value becomes
                    ' empty.
                    Dim elseDefined As String = String.Empty
                    'value0,select0|else,select1
                    Dim isFound As Boolean = False
                    For Each val As String In subValue
                        Dim av = val.Split(","c)
                        If String.IsNullOrEmpty(elseDefined) AndAlso String.Equals(av(0), "else", StringComparison.InvariantCultureIgnoreCase) Then
                            elseDefined = av(1)
                        End If
                        If String.Equals(av(0), value, StringComparison.InvariantCultureIgnoreCase) Then
                            value = av(1)
                            isFound = True
                            Exit For
                        End If
                    Next
                    If Not isFound Then
                        value = elseDefined
                    End If
                Case "length"
                    ' Truncates to the given length: "ABCDEF" with subValue(0) "3" becomes "ABC";
                    ' shorter values are kept.
                    If value.Length > Integer.Parse(subValue(0)) Then
                        value = value.Substring(0, Integer.Parse(subValue(0)))
                    End If
                Case "nullable"
                    ' Exact, case-sensitive comparison; on a match value is replaced by
                    ' subValue(1).
                    If String.Equals(value, subValue(0)) Then
                        value = subValue(1)
                    End If

            End Select
        End Sub
        Protected Sub GlobalizeParameter(ByVal type As String, ByRef value As String)
            GlobalizeParameter(type, value, String.Empty)
        End Sub
        ''' <summary>
        ''' Parses with the current culture and writes back with the invariant culture, so the
        ''' decimal separator in the output is always "." whatever the machine's culture. A value
        ''' that does not parse, or an unknown type, is left unchanged. A non-empty format is
        ''' applied during that conversion.
        ''' </summary>
        Protected Sub GlobalizeParameter(ByVal type As String, ByRef value As String, format As String)
            Select Case type.ToLowerInvariant
                Case "single"
                    Dim singleValue = 0F
                    If Single.TryParse(value, singleValue) Then
                        Dim sv = Single.Parse(value)
                        If String.IsNullOrEmpty(format) Then
                            value = sv.ToString(System.Globalization.CultureInfo.InvariantCulture)
                        Else
                            value = sv.ToString(format, System.Globalization.CultureInfo.InvariantCulture)
                        End If
                    End If
                    Return
                Case "double"
                    Dim doubleValue = 0R
                    If Double.TryParse(value, doubleValue) Then
                        Dim sv = Double.Parse(value)
                        If String.IsNullOrEmpty(format) Then
                            value = sv.ToString(System.Globalization.CultureInfo.InvariantCulture)
                        Else
                            value = sv.ToString(format, System.Globalization.CultureInfo.InvariantCulture)
                        End If
                    End If
                    Return
                Case "datetime"
                    If DateTime.TryParse(value, Nothing) Then
                        Dim sd = DateTime.Parse(value)
                        If String.IsNullOrEmpty(format) Then
                            value = sd.ToString(System.Globalization.CultureInfo.InvariantCulture)
                        Else
                            value = sd.ToString(format, System.Globalization.CultureInfo.InvariantCulture)
                        End If
                    End If
            End Select
        End Sub
        ''' <summary>
        ''' UTF-8 is again swapped for a no-BOM encoding here, as in SetEncoding.
        ''' </summary>
        Protected Sub OutputDefVersionFile(ByVal filePath As String, ByVal template As TemplateEntity)
            Me.Encoding = template.Encoding
            If TypeOf Me.Encoding Is UTF8Encoding Then
                Me.Encoding = New UTF8Encoding(False)
            End If
            ' Header and type areas are written even when Settings is Nothing; the early return
            ' then skips the line and footer areas.
            Using sw As StreamWriter = New StreamWriter(filePath, False, Me.Encoding)
                sw.Write(template.GetTemplateValue(FormatAreas.Header, "-1"))
                sw.Write(template.GetTemplateValue(FormatAreas.Type, "-1"))
                If Me.Settings Is Nothing Then Return
                ' Splitting on "{" gives one more piece than there are placeholders: "{0}\t{1}"
                ' yields three pieces, so indexes 0 to 2 are looked up as LineItem templates.
                ' Pieces with no LineItem template keep their fragment text, and String.Format
                ' ignores any unused extra arguments.
                Dim formatValues = template.GetTemplateValue(FormatAreas.Line, "-1").Split("{"c)

                For i = 0 To formatValues.Length - 1
                    Dim format = template.GetTemplate(FormatAreas.LineItem, i.ToString)
                    If format IsNot Nothing Then
                        Dim prop As String = format.Value
                        Dim manuProp As String() = Nothing
                        ' An item value has the form "source" or "source,manipulation"; a comma at
                        ' position 0 does not split.
                        If prop.IndexOf(",") > 0 Then
                            manuProp = prop.Split(","c)
                            prop = manuProp(0)
                        End If

                        '定数か否か
                        If String.IsNullOrEmpty(prop) Then
                            formatValues(i) = String.Empty
                        ElseIf prop.StartsWith("const", StringComparison.InvariantCultureIgnoreCase) Then
                            '定数ならその値をセット
                            formatValues(i) = prop.Substring(5)
                        Else
                            'OutputVersionのプロパティ
                            formatValues(i) = VALRIVIA.Framework.Util.ReflectionUtils.GetPropertyValue(prop, OutputVersion).ToString
                        End If

                        ' The manipulation runs before globalization. For "format", the same
                        ' format string is passed on to GlobalizeParameter so that numbers are
                        ' also formatted in invariant culture.
                        If manuProp IsNot Nothing AndAlso manuProp.Length > 1 Then
                            ManufactureParameter(manuProp(1), formatValues(i), format.SubValue)
                            If Equals(manuProp(1).ToLowerInvariant(), "format") Then
                                GlobalizeParameter(format.Type, formatValues(i), format.SubValue(0))
                            Else
                                GlobalizeParameter(format.Type, formatValues(i))
                            End If
                        Else
                            GlobalizeParameter(format.Type, formatValues(i))
                        End If
                    End If
                Next

                Dim txt = String.Format(template.GetTemplateValue(FormatAreas.Line, "-1"), formatValues)
                ' The template holds a literal backslash followed by t, since VB strings have no
                ' escapes, and it becomes a CRLF line break in the file.
                sw.Write(txt.Replace("\t", vbCrLf))

                sw.Write(template.GetTemplateValue(FormatAreas.Footer, "-1"))
            End Using
        End Sub


        ''' <summary>
        ''' Nothing is written when Settings is Nothing or no line template exists for the chosen
        ''' key. The template encoding is used as is, with no BOM adjustment.
        ''' </summary>
        Protected Sub OutputFixedFileWithCheckSetting(ByVal filePath As String, ByVal template As TemplateEntity)
            If Settings IsNot Nothing Then
                Me.Encoding = template.Encoding
                ' A type area such as "SYSTEM,Name" selects the line template keyed by the string
                ' form of SystemSetting's Name property; any other prefix looks up the empty key.
                Dim key = template.GetTemplateValue(FormatAreas.Type).Split(","c)
                Dim formatKey As String = String.Empty
                If key(0).Equals("SYSTEM", StringComparison.InvariantCultureIgnoreCase) Then
                    formatKey = VALRIVIA.Framework.Util.ReflectionUtils.GetPropertyValue(key(1), Me.Settings.SystemSetting).ToString
                End If
                Dim templateFormat = template.GetTemplate(FormatAreas.Line, formatKey)
                If templateFormat Is Nothing Then Return
                Using sw = New StreamWriter(filePath, False, Me.Encoding)
                    sw.Write(templateFormat.Value)
                End Using
            End If
        End Sub

        ''' <summary>
        ''' The type name is compared case-insensitively, and the first matching case decides. An
        ''' unknown type returns Nothing, and Convert's own rules and exceptions apply to the
        ''' parameter.
        ''' </summary>
        Protected Function ConvertValue(ByVal parameter As Object, ByVal type As String) As Object
            Dim newValue As Object = Nothing
            Select Case True
                Case type.Equals("BOOLEAN", StringComparison.InvariantCultureIgnoreCase)
                    newValue = Convert.ToBoolean(parameter)
                Case type.Equals("INTEGER", StringComparison.InvariantCultureIgnoreCase)
                    newValue = Convert.ToInt32(parameter)
                Case type.Equals("LONG", StringComparison.InvariantCultureIgnoreCase)
                    newValue = Convert.ToInt64(parameter)
                Case type.Equals("DOUBLE", StringComparison.InvariantCultureIgnoreCase)
                    newValue = Convert.ToDouble(parameter)
                Case type.Equals("DATETIME", StringComparison.InvariantCultureIgnoreCase)
                    newValue = Convert.ToDateTime(parameter)
                Case type.Equals("STRING", StringComparison.InvariantCultureIgnoreCase)
                    newValue = parameter.ToString
            End Select
            Return newValue
        End Function
        ''' <summary>
        ''' Each subValue entry is "Group_Mn,result", where Group is "*", "Multi", "Custom" or
        ''' "Other" and Mn is "M*" or M plus the model type's integer value. Entries are tried in
        ''' order and the first match returns its result.
        ''' </summary>
        Protected Function GetSelectValueFromIndoor(ByVal indoor As IndoorSetting, ByVal subValue As IEnumerable(Of String)) As String
            Dim indoorKey = String.Format("M{0}", CInt(indoor.ModelType))
            Dim isMultiKey As String
            ' IsMulti takes precedence over IsCustom, so a unit that is both is matched as
            ' "Multi".
            If indoor.IsMulti Then
                isMultiKey = "Multi"
            ElseIf indoor.IsCustom Then
                isMultiKey = "Custom"
            Else
                isMultiKey = "Other"
            End If
            For Each value In subValue
                Dim t = value.Split(","c)
                ' A malformed entry throws even when a later entry would have matched.
                If t.Length < 2 Then
                    'エラーハンドリング
                    Throw New ArgumentException("テンプレートのSubVale値が不正です。(Parameter)")
                End If
                Dim hashKey = t(0).Split("_"c)
                If hashKey.Length < 2 Then
                    'エラーハンドリング
                    Throw New ArgumentException("テンプレートのSubVale値が不正です。(Keys)")
                End If
                Dim isMulti = False
                Dim modelType = False
                ' Only the first two "_" parts are compared; further parts are ignored. For
                ' example, a custom unit whose model type is 3 matches "Custom_M3,X" or "*_M*,Y".
                If hashKey(0).Equals("*", StringComparison.OrdinalIgnoreCase) OrElse hashKey(0).Equals(isMultiKey, StringComparison.OrdinalIgnoreCase) Then
                    isMulti = True
                End If
                If hashKey(1).Equals("M*", StringComparison.OrdinalIgnoreCase) OrElse hashKey(1).Equals(indoorKey, StringComparison.OrdinalIgnoreCase) Then
                    modelType = True
                End If
                If isMulti Then
                    If modelType Then
                        Return t(1)
                    End If
                End If
            Next
            ' Reached only when no entry matched both the group and the model key.
            Throw New ArgumentException("テンプレートに該当する値がありません。")
        End Function
        ''' <summary>
        ''' Output is allowed by default. A "CheckAllowOutput,System,Key,Value" entry blocks it when
        ''' SystemSetting's Key property, as a string, equals Value ignoring case.
        ''' </summary>
        Protected Function CheckAllowOutput(ByVal format As FormatEntity) As Boolean
            If format Is Nothing OrElse format.SubValue.Count < 1 Then Return True '表示する定義
            Dim checks = format.SubValue.Find(Function(x) x.StartsWith("CheckAllowOutput,", StringComparison.OrdinalIgnoreCase))
            If String.IsNullOrEmpty(checks) Then Return True
            Dim checksArray = checks.Split(","c)

            Dim typeStr = If(checksArray.Length > 1, checksArray(1), String.Empty)
            Dim key = If(checksArray.Length > 2, checksArray(2), String.Empty)
            Dim value = If(checksArray.Length > 3, checksArray(3), String.Empty)

            Dim valueobject As Object
            Select Case True
                Case typeStr.Equals("System", StringComparison.OrdinalIgnoreCase)
                    valueobject = VALRIVIA.Framework.Util.ReflectionUtils.GetPropertyValue(key, Settings.SystemSetting)
                Case Else
                    ' For any type other than System the compared string is empty, so an entry
                    ' without a value part, such as "CheckAllowOutput,Other", returns False.
                    valueobject = Nothing
            End Select
            Dim valueStr = If(valueobject IsNot Nothing, valueobject.ToString, String.Empty)
            If value.Equals(valueStr, StringComparison.OrdinalIgnoreCase) Then
                Return False
            Else
                Return True
            End If
        End Function
        ''' <summary>
        ''' Case-insensitive ordinal comparison by default; a null or empty array gives False.
        ''' </summary>
        Protected Function CheckArrayContains(items As String(), target As String, Optional ignoreCase As Boolean = True) As Boolean
            If items Is Nothing OrElse items.Length = 0 Then Return False
            Dim strComp = If(ignoreCase, StringComparison.OrdinalIgnoreCase, StringComparison.Ordinal)
            For Each item In items
                If item.Equals(target, strComp) Then
                    Return True
                End If
            Next
            Return False
        End Function
        Protected Function GetIndoorListForSimpleSetting() As List(Of IndoorSetting)
            If _simpleSettingIndoorList IsNot Nothing Then Return _simpleSettingIndoorList
            _simpleSettingIndoorList = New List(Of IndoorSetting)
            'マルチの場合は代表のみを出力するため代表であれば外機台数をカウントアップする
            Dim outdoorNo = 0
            For Each indoor In Settings.ZoneSetting.GetIndoorList
                ' Only multi units are added, one per distinct InterfaceNo and LineAddress pair,
                ' in the zone list's order. Each representative is numbered 1, 2, 3 and so on. The
                ' number is written into the shared IndoorSetting object itself.
                If indoor.IsMulti AndAlso _simpleSettingIndoorList.Find(Function(x) x.InterfaceNo = indoor.InterfaceNo AndAlso x.LineAddress = indoor.LineAddress) Is Nothing Then
                    outdoorNo += 1
                    indoor.OutdoorUnitNo = outdoorNo
                    _simpleSettingIndoorList.Add(indoor)
                End If
            Next
            Return _simpleSettingIndoorList
        End Function
    End Class
End Namespace
