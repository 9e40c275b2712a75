' Writes the web use case's output files from a template collection, one file per template in the
' target folder. CSV templates are filled from the inherited Settings and EquipmentEntity, and
' copy-type DEF templates are copied from a file under the application folder. OutputFiles
' dispatches by extension, and CSV templates are then sent to one of five writers by SourceType
' prefix. Each writer emits the header and field text, then one body block per source item (Body
' is split on "{", slots are filled from numbered LineItem entries and merged with String.Format),
' then the footer; every writer first resets the shared inherited Encoding.
Imports System.Text
Imports System.IO
Imports System.Reflection
Imports VALRIVIA.Framework
Imports VALRIVIA.Framework.Collections
Imports VALRIVIA.Framework.Util
Imports Midarel.SFC.Calculater
Imports Midarel.Entity
Imports Midarel.Common.Util

Namespace Manager

    ''' <summary>
    ''' WEB専用ユースケースのファイル管理クラス
    '''   主にCSVファイルの出力を行う
    ''' </summary>
    ''' <remarks></remarks>
    Public Class WebBasedFileManager
        Inherits AbstractFileManager
        ''' <summary>
        ''' Passes all three arguments to the base constructor. This class adds no fields of its
        ''' own; Settings, EquipmentEntity, TemplateCollection and Encoding used below are inherited
        ''' members.
        ''' </summary>
        Public Sub New(ByVal settings As Midarel.Entity.Settings, ByVal equipmentEntity As EquipmentEntity, ByVal templateCollection As TemplateCollection)
            MyBase.New(settings, equipmentEntity, templateCollection)
        End Sub

        ''' <summary>
        ''' 設定ファイルを出力する
        ''' </summary>
        ''' <param name="folder">出力先ディレクトリ</param>
        ''' <remarks></remarks>
        Public Overrides Sub OutputFiles(ByVal folder As String)
            ' Templates are handled in collection order and each writes its own target. A later
            ' CSV template with the same FileName therefore overwrites the file an earlier one
            ' produced.
            For Each template As TemplateEntity In TemplateCollection.Items
                ' GetExtension keeps the dot and the match ignores case, so "DATA.CSV" and
                ' "data.csv" both go to the CSV writer. Any extension other than .csv or .def
                ' produces no file at all.
                Select Case Path.GetExtension(template.FileName).ToLower()
                    Case ".csv"
                        ' The target path is joined with a literal backslash, so a folder that
                        ' already ends in a backslash yields a doubled separator.
                        OutputCsvFile(String.Format("{0}\{1}", folder, template.FileName), template)
                    Case ".def"
                        ' The DEF writer receives the same joined path and may still rewrite it if
                        ' it contains a "{" placeholder.
                        OutputDefFile(String.Format("{0}\{1}", folder, template.FileName), template)
                End Select
            Next
        End Sub

        ''' <summary>
        ''' CSVファイルを出し分ける
        ''' </summary>
        ''' <param name="filePath">ファイルパス</param>
        ''' <param name="template">テンプレート情報</param>
        ''' <remarks></remarks>
        Private Sub OutputCsvFile(ByVal filePath As String, ByVal template As TemplateEntity)
            ' SourceType is matched case-insensitively on its prefix only. Extra comma-separated
            ' conditions after the kind, for example "indoor,parentonly", are therefore allowed;
            ' each writer parses those conditions itself.
            If template.SourceType.ToLower().StartsWith("setting") Then
                OutputCsvSettingFile(filePath, template)

            ElseIf template.SourceType.ToLower().StartsWith("indoor") Then
                OutputCsvIndoorFile(filePath, template)

            ElseIf template.SourceType.ToLower().StartsWith("outdoor") Then
                OutputCsvOutdoorFile(filePath, template)

            ElseIf template.SourceType.ToLower().StartsWith("interface") Then
                OutputCsvInterfaceFile(filePath, template)

            ElseIf template.SourceType.ToLower().StartsWith("owner") Then
                ' A SourceType that starts with none of the five kinds falls through here, and no
                ' file is created for that template.
                OutputCsvOwnerFile(filePath, template)
            End If
        End Sub

        ''' <summary>
        ''' 本司設定ファイルを出し分ける
        ''' </summary>
        ''' <param name="filePath">ファイルパス</param>
        ''' <param name="template">テンプレート情報</param>
        ''' <remarks></remarks>
        Private Sub OutputCsvSettingFile(ByVal filePath As String, ByVal template As TemplateEntity)
            'モジュールレベルのエンコードに値を設定する
            Encoding = template.Encoding
            'BOMなし UTF-8の場合
            If TypeOf Encoding Is UTF8Encoding Then
                ' New UTF8Encoding(False) turns off the byte order mark, so a UTF-8 template gives
                ' a file without a BOM. Other encodings are used as the template supplies them,
                ' and the inherited Encoding keeps this value after the method returns.
                Encoding = New UTF8Encoding(False)
            End If

            ' ファイルを出力する
            Using sw As New StreamWriter(filePath, False, Encoding)
                ' Header and Field areas are copied without placeholder substitution. They are
                ' written before the Settings check, so they appear even when nothing else does.
                sw.Write(template.GetTemplateValue(FormatAreas.Header, "-1"))

                sw.Write(template.GetTemplateValue(FormatAreas.Field, "-1"))

                'システムチェック
                If Settings Is Nothing Then
                    ' Leaving here still disposes the writer through Using. With no Settings the
                    ' file therefore holds only header and field text, with no body and no footer.
                    Exit Sub
                End If

                ' ファイルのボディ部を作成するフォーマット
                ' ヘッダー部のフォーマット指定を取得する
                Dim args() As String = template.GetTemplateValue(FormatAreas.Body, "-1").Split(New Char() {"{"c})

                ' 適合しているフォーマット指定を小さいほうから取得する
                For index As Integer = 0 To args.Length - 1
                    ' args comes from splitting Body on "{", so it has one slot more than the
                    ' number of braces: "{0},{1}\t" splits into "", "0},", "1}\t", giving slots 0
                    ' to 2 for placeholders 0 and 1. Each slot is looked up as a LineItem keyed by
                    ' its number; a slot with no LineItem keeps its raw fragment, which
                    ' String.Format substitutes if the body references that index.
                    Dim format As FormatEntity = template.GetTemplate(FormatAreas.LineItem, index.ToString())
                    If Not format Is Nothing Then
                        ' A value such as "constABC,format" is split on commas: the first part
                        ' picks the source and the second is the formatting directive.
                        ' IndexOf(",") > 0 means a comma in the very first position is not treated
                        ' as a separator, and the whole text stays the source.
                        Dim value As String = format.Value
                        Dim valueFormat() As String = Nothing
                        If value.IndexOf(",") > 0 Then
                            valueFormat = value.Split(New Char() {","c})
                            value = valueFormat(0)
                        End If

                        ' An empty source yields an empty field, but the field still goes through
                        ' the formatting step below.
                        If String.IsNullOrEmpty(value) Then
                            args(index) = String.Empty
                        Else
                            ' Prefix tests ignore case but the cuts use fixed lengths, so
                            ' "constABC" yields "ABC". A constant cannot contain a comma, because
                            ' everything after the first comma was already split off as the
                            ' directive.
                            If value.ToLower().StartsWith("const") Then
                                args(index) = value.Substring(5)
                            ElseIf value.ToLower().StartsWith("system") Then
                                ' Strips "system"; what remains is a SystemSetting property name,
                                ' which is looked up by reflection.
                                value = value.Substring(6)
                                Dim contactNo As Integer = -1

                                ' Contacts properties are arrays indexed by one trailing digit:
                                ' "systemContacts2" becomes element 2 of the Contacts array. Only
                                ' a single digit is read, and a non-digit in that position makes
                                ' Int32.Parse throw.
                                If value.ToLower().StartsWith("contacts") Then
                                    contactNo = Int32.Parse(value.Substring(value.Length - 1))
                                    value = value.Substring(0, value.Length - 1)
                                End If

                                ' プロパティを呼び出して該当する値を取得する
                                Dim prop As PropertyInfo = GetType(SystemSetting).GetProperty(value)

                                ' GetProperty without binding flags matches the name exactly,
                                ' including case, so the template must spell the property as it is
                                ' declared. An unknown name yields an empty field rather than an
                                ' exception.
                                If Not prop Is Nothing Then
                                    If contactNo >= 0 Then
                                        ' With a contact number, the property value is cast to a
                                        ' String array and indexed. The number must therefore fall
                                        ' within that array's bounds.
                                        args(index) = CType(prop.GetValue(Settings.SystemSetting, Nothing), String())(contactNo)
                                    Else
                                        args(index) = CStr(prop.GetValue(Settings.SystemSetting, Nothing))
                                    End If
                                Else
                                    args(index) = String.Empty
                                End If
                            ElseIf value.ToLower().StartsWith("server") Then
                                ' Strips "server"; the next single digit is the server index and
                                ' the rest is a ServerSetting property name, so "server2IpAddress"
                                ' reads IpAddress of ServerSettings(2).
                                value = value.Substring(6)
                                Dim serverIndex As Integer = Int32.Parse(value.Substring(0, 1))
                                value = value.Substring(1)

                                ' サーバーのゲートウェイのみ出力
                                If serverIndex > Settings.SystemSetting.GatewayCount Then
                                    ' For a server index beyond GatewayCount, only one case
                                    ' produces text: index 1 asking for an IP address borrows the
                                    ' value of ServerSettings(0). Every other field of an unused
                                    ' server is blank. With GatewayCount 0, "server1IpAddress"
                                    ' prints server 0's address and "server2IpAddress" prints
                                    ' nothing.
                                    If serverIndex = 1 AndAlso value.ToLower().StartsWith("ipaddress") Then
                                        args(index) = ReflectionUtils.GetPropertyValue(value, Settings.ServerSettings(0)).ToString()
                                    Else
                                        args(index) = String.Empty
                                    End If
                                Else
                                    ' Within GatewayCount the index goes straight to
                                    ' ServerSettings, which must therefore hold at least
                                    ' GatewayCount + 1 entries.
                                    args(index) = ReflectionUtils.GetPropertyValue(value, Settings.ServerSettings(serverIndex)).ToString()
                                End If

                                ' 計算対象のフィールド設定を作成する
                            ElseIf value.ToLower().StartsWith("levelsetting") Then
                                ' "levelsetting" has to be tested before "level", because every
                                ' "levelsetting..." value also starts with "level". The
                                ' twelve-character cut leaves the name of a property read from the
                                ' LevelSetting object.
                                value = value.Substring(12)
                                args(index) = ReflectionUtils.GetPropertyValue(value, Settings.LevelSetting).ToString()
                            ElseIf value.ToLower().StartsWith("level") Then
                                ' Strips "level"; one digit selects an element of LevelSetting and
                                ' the rest names its property. "level3" followed by a property
                                ' name therefore reads that property of LevelSetting(3).
                                value = value.Substring(5)
                                Dim levelIndex As Integer = Int32.Parse(value.Substring(0, 1))
                                value = value.Substring(1)
                                args(index) = ReflectionUtils.GetPropertyValue(value, Settings.LevelSetting(levelIndex)).ToString()
                            End If
                        End If

                        ' フォーマット指定があれば行う
                        If Not valueFormat Is Nothing AndAlso valueFormat.Length > 1 Then
                            ' A value matching none of the prefixes above leaves the slot holding
                            ' its split fragment. With a directive, ManufactureParameter receives
                            ' the directive, the field text and the SubValue list. For the
                            ' "format" directive, GlobalizeParameter also receives SubValue(0),
                            ' which must then exist.
                            ManufactureParameter(valueFormat(1), args(index), format.SubValue)
                            If String.Equals(valueFormat(1).ToLower(), "format") Then
                                GlobalizeParameter(format.Type, args(index), format.SubValue(0))
                            Else
                                GlobalizeParameter(format.Type, args(index))
                            End If
                        Else
                            ' Without a directive only the entry's Type drives GlobalizeParameter,
                            ' so every slot that has a LineItem passes through it once.
                            GlobalizeParameter(format.Type, args(index))
                        End If
                    End If
                Next index

                ' ファイルのボディ部に値を適用する
                Dim lines As String = String.Format(template.GetTemplateValue(FormatAreas.Body, "-1"), args)
                ' The setting file gets a single body block. VB strings have no escapes, so "\t"
                ' here is the two-character text backslash-t, which templates use as a line-break
                ' marker; a real tab character is left untouched.
                sw.Write(lines.Replace("\t", Environment.NewLine))

                ' フッダー部のフォーマット指定を適用
                sw.Write(template.GetTemplateValue(FormatAreas.Footer, "-1"))
            End Using
        End Sub

        ''' <summary>
        ''' 室内機設定ファイルを出し分ける
        ''' </summary>
        ''' <param name="filePath">ファイルパス</param>
        ''' <param name="template">テンプレート情報</param>
        ''' <remarks></remarks>
        Private Sub OutputCsvIndoorFile(ByVal filePath As String, ByVal template As TemplateEntity)
            'モジュールレベルのエンコードに値を設定する
            Encoding = template.Encoding
            'BOMなし UTF-8の場合
            If TypeOf Encoding Is UTF8Encoding Then
                ' Same BOM-free UTF-8 rule as the setting writer. The assignment replaces the
                ' inherited Encoding, so the new value stays set for whatever runs next.
                Encoding = New UTF8Encoding(False)
            End If

            ' ファイルを出力する
            Using sw As New StreamWriter(filePath, False, Encoding)
                sw.Write(template.GetTemplateValue(FormatAreas.Header, "-1"))

                sw.Write(template.GetTemplateValue(FormatAreas.Field, "-1"))

                'システムチェック
                If Settings Is Nothing Then
                    ' Header and field text are already written at this point, so a missing
                    ' Settings leaves a file with no rows and no footer.
                    Exit Sub
                End If

                Dim conditions() As String = Nothing
                ' SourceType doubles as a condition list: "indoor,parentonly" splits into two
                ' parts, and the second part is tested below. Without a comma, conditions stays
                ' Nothing and every writable unit is output.
                If template.SourceType.IndexOf(",") > 0 Then
                    conditions = template.SourceType.Split(New Char() {","c})
                End If

                ' ファイルのボディ部を作成する
                Dim indoorList As List(Of Midarel.Entity.IndoorSetting) = Settings.ZoneSetting.GetIndoorList()
                ' Sorting in place fixes the row order, and the same sorted list is scanned again
                ' later for child counts.
                indoorList.Sort()

                ' Each unit needs FileWrite Allowed. When the second condition begins with
                ' "parentonly", only units whose IsParent is true get a row. conditions(1) always
                ' exists here, because the split happened only when a comma was present.
                For Each indoor As Midarel.Entity.IndoorSetting In indoorList
                    ' ファイル出力フラグをチェック
                    If indoor.FileWrite = Permissions.Allowed Then
                        ' Parentのみ出力する場合、Parentか判定する
                        '  mode= "parentonly" 
                        '  template.SourceType = "indoor,*,*,mode=parentonly"
                        If conditions Is Nothing OrElse Not conditions(1).ToLower().StartsWith("parentonly") _
                           OrElse indoor.IsParent Then
                            ' ヘッダー部のフォーマット指定を取得する
                            Dim args() As String = template.GetTemplateValue(FormatAreas.Body, "-1").Split(New Char() {"{"c})

                            ' 適合しているフォーマット指定を小さいほうから取得する
                            For index As Integer = 0 To args.Length - 1
                                ' The Body template is split afresh for every unit, so slots
                                ' filled for one unit never carry over to the next.
                                Dim format As FormatEntity = template.GetTemplate(FormatAreas.LineItem, index.ToString())
                                If Not format Is Nothing Then
                                    Dim value As String = format.Value
                                    Dim valueFormat() As String = Nothing
                                    ' As in the setting writer, text after the first comma is the
                                    ' directive. The zone branch also reads a third comma part as
                                    ' a path depth.
                                    If value.IndexOf(",") > 0 Then
                                        valueFormat = value.Split(New Char() {","c})
                                        value = valueFormat(0)
                                    End If


                                    ' Branches are tried in order and the first matching prefix
                                    ' wins. A property name that begins with one of these keywords
                                    ' can never reach the reflection fallback at the end.
                                    If String.IsNullOrEmpty(value) Then
                                        args(index) = String.Empty
                                    ElseIf value.ToLower().StartsWith("const") Then
                                        ' 決まった文字をセットする
                                        args(index) = value.Substring(5)
                                    ElseIf value.ToLower().StartsWith("unitserialno") Then
                                        '6.ユニット通し番号
                                        args(index) = CStr(indoor.ModelID)
                                    ElseIf value.ToLower().StartsWith("childcount") Then
                                        '106.子機台数
                                        Dim childCount As Integer = 0
                                        ' Only multi units report a count. It starts at 1 for the
                                        ' unit itself and adds each writable unit on the same
                                        ' Server whose ParentID equals this ModelID. A multi
                                        ' parent with two such children reports 3; a non-multi
                                        ' unit reports 0.
                                        If indoor.IsMulti Then
                                            childCount = 1
                                            ' The scan covers the whole sorted list, including
                                            ' units dropped by parentonly, because only FileWrite,
                                            ' Server and ParentID are tested.
                                            For Each child As IndoorSetting In indoorList
                                                If child.FileWrite = Permissions.Allowed AndAlso _
                                                    child.Server = indoor.Server AndAlso _
                                                    child.ParentID = indoor.ModelID Then
                                                    childCount += 1
                                                End If
                                            Next
                                        End If
                                        args(index) = childCount.ToString()
                                    ElseIf value.ToLower().StartsWith("zone") Then
                                        '136.室内機ゾーン1
                                        ' or 228.ゾーン1_EN => フルパスのフィールドを指定
                                        If Not valueFormat Is Nothing AndAlso valueFormat(1).ToLower().StartsWith("name") Then
                                            ' With a "name" directive such as "zone,name,1", the
                                            ' unit's full zone path is split on backslashes and
                                            ' part 1 is output: for path "A\B\C" that is "B". A
                                            ' depth past the last part gives an empty field. The
                                            ' depth comes from the third comma part, which must be
                                            ' present and numeric.
                                            Dim zonePaths() As String = Settings.ZoneSetting.GetFullPath(indoor).Split(New Char() {"\"c})
                                            If zonePaths.Length - 1 >= Int32.Parse(valueFormat(2)) Then
                                                args(index) = zonePaths(Int32.Parse(valueFormat(2)))
                                            Else
                                                args(index) = String.Empty
                                            End If
                                        Else
                                            ' Otherwise the text after "zone" names a property of
                                            ' the unit's ZoneComposite, and a unit with no zone
                                            ' gets an empty field.
                                            value = value.Substring(4)

                                            ' ゾーン番号を元にゾーン名称を取得する
                                            Dim zone As ZoneComposite = Settings.ZoneSetting.GetZone(indoor)

                                            If Not zone Is Nothing Then
                                                args(index) = ReflectionUtils.GetPropertyValue(value, zone).ToString()
                                            Else
                                                args(index) = String.Empty
                                            End If
                                        End If
                                    ElseIf value.ToLower().StartsWith("extensionunitno") Then
                                        ' 1.PUR/PUZ/CMS-A連番号
                                        ' 1.PUR/PUZ/CMS-A統合連番号
                                        If Settings.SystemSetting.IntegrationServer <> Permissions.NotAllowed Then
                                            ' Extension numbers put the server in the multiples of
                                            ' 256 and the local serial in the remainder. With the
                                            ' integration server enabled, Server 1 and
                                            ' LocalSerialNo 5 give 1*256+5 = 261. Without it the
                                            ' server is shifted by one, giving 2*256+5 = 517.
                                            args(index) = CStr(indoor.Server * 256 + indoor.LocalSerialNo)
                                        Else
                                            args(index) = CStr((indoor.Server + 1) * 256 + indoor.LocalSerialNo)
                                        End If
                                    ElseIf value.ToLower().StartsWith("doorlockchannel") Then
                                        'ドアロックチャンネル番号
                                        If indoor.IsParent Then
                                            ' Only parent units carry channel numbers. The stored
                                            ' channel is passed together with the DoorLock
                                            ' function to GetChannelSerialNo, and child units
                                            ' always print 0.
                                            args(index) = Settings.GetChannelSerialNo(indoor.DoorLockChannel, IOFunctions.DoorLock).ToString()
                                        Else
                                            args(index) = "0"
                                        End If
                                    ElseIf value.ToLower().StartsWith("firealarmchannel") Then
                                        '火災警報器チャンネル番号
                                        If indoor.IsParent Then
                                            ' Fire alarm and power meter channels follow the same
                                            ' parent-only rule, each queried with its own
                                            ' IOFunctions value.
                                            args(index) = Settings.GetChannelSerialNo(indoor.FireAlarmChannel, IOFunctions.FireAlarm).ToString()
                                        Else
                                            args(index) = "0"
                                        End If
                                    ElseIf value.ToLower().StartsWith("powermeterchannel") Then
                                        '電力量計チャンネル番号
                                        If indoor.IsParent Then
                                            args(index) = Settings.GetChannelSerialNo(indoor.PowerMeterChannel, IOFunctions.PowerMeter).ToString()
                                        Else
                                            args(index) = "0"
                                        End If
                                    ElseIf value.ToLower().StartsWith("calculate") Then
                                        ' Strips "calculate"; the rest picks a
                                        ' CoefficientCalculater method. A new calculator is built
                                        ' for every such field, always from the same Settings and
                                        ' EquipmentEntity.
                                        value = value.Substring(9)
                                        Dim calculater As New CoefficientCalculater(Settings, EquipmentEntity)

                                        ' "group" values pass the unit to group-level
                                        ' calculations. outdoorheater and interfacecoefficient
                                        ' have dedicated methods, and any other name goes to
                                        ' GetGroupValue with the remaining text as its key.
                                        If value.ToLower().StartsWith("group") Then
                                            '群を元に係数を計算
                                            value = value.Substring(5)
                                            ' 119.一括室外機 馬力数
                                            ' 175.室外ヒータ電流(一括室外機容量)
                                            If value.ToLower().StartsWith("outdoorheater") Then
                                                args(index) = calculater.GetGroupOutdoorHeater(indoor).ToString()
                                            ElseIf value.ToLower().StartsWith("interfacecoefficient") Then
                                                ' 100.保護装置消費電力 （Ch）
                                                args(index) = calculater.GetGroupInterfaceCoefficient(indoor).ToString()
                                            Else
                                                args(index) = calculater.GetGroupValue(value, indoor).ToString()
                                            End If
                                        ElseIf value.ToLower().StartsWith("outdoor") Then
                                            ' 室外機を元に係数を計算 
                                            value = value.Substring(7)
                                            ' 149.室外機容量
                                            'In CMY-R^^^のとき、馬力数かヒータ電流にCMY-R用のデータが入っているため、特殊処理
                                            If value.ToLower().StartsWith("horsepower") Then
                                                ' Under "outdoor", only horsepower and heater are
                                                ' recognized; any other name leaves the slot holding
                                                ' its split fragment.
                                                args(index) = calculater.GetOutdoorHorsePower(indoor).ToString()
                                            ElseIf value.ToLower().StartsWith("heater") Then
                                                args(index) = calculater.GetOutdoorHeater(indoor).ToString()
                                            End If
                                        ElseIf value.ToLower().StartsWith("generic") Then
                                            ' 一般的な計算
                                            value = value.Substring(7)
                                            ' The generic interfacecoefficient calls the same
                                            ' GetGroupInterfaceCoefficient as the group form, so
                                            ' both spellings give the same number. Names other
                                            ' than the two listed leave the fragment.
                                            If value.ToLower().StartsWith("interfacecoefficient") Then
                                                ' 100.保護装置消費電力 （Ch）
                                                args(index) = calculater.GetGroupInterfaceCoefficient(indoor).ToString()
                                            ElseIf value.ToLower().StartsWith("coefficientequality") Then
                                                ' 101.係数均等割
                                                args(index) = calculater.GetGroupCoefficientEquality(indoor).ToString()
                                            End If
                                        End If
                                    ElseIf value.ToLower().StartsWith("capacity") Then
                                        ' Strips "capacity"; the rest names a property of the
                                        ' IndoorCapacity found by model type and capacity number.
                                        ' When no capacity matches, the slot keeps its fragment
                                        ' instead of being cleared.
                                        value = value.Substring(8)

                                        ' 室内機容量
                                        Dim capacity As IndoorCapacity = EquipmentEntity.GetIndoorCapacity(indoor.ModelType, indoor.CapacityNo)
                                        If Not capacity Is Nothing Then
                                            args(index) = ReflectionUtils.GetPropertyValue(value, capacity).ToString()
                                        End If
                                    Else
                                        ' Any other text is taken as a property name on the
                                        ' IndoorSetting itself, read through ReflectionUtils and
                                        ' converted with ToString.
                                        args(index) = ReflectionUtils.GetPropertyValue(value, indoor).ToString()
                                    End If

                                    ' フォーマット指定があれば行う
                                    If Not valueFormat Is Nothing AndAlso valueFormat.Length > 1 Then
                                        ' The directive handling is the same as in the setting
                                        ' writer and is applied to each unit's slots in turn.
                                        ManufactureParameter(valueFormat(1), args(index), format.SubValue)
                                        If String.Equals(valueFormat(1).ToLower(), "format") Then
                                            GlobalizeParameter(format.Type, args(index), format.SubValue(0))
                                        Else
                                            GlobalizeParameter(format.Type, args(index))
                                        End If
                                    Else
                                        GlobalizeParameter(format.Type, args(index))
                                    End If
                                End If
                            Next index

                            ' ファイルのボディ部に値を適用する
                            Dim lines As String = String.Format(template.GetTemplateValue(FormatAreas.Body, "-1"), args)
                            ' One body block is written per accepted unit, with "\t" markers
                            ' turned into newlines. Units rejected by FileWrite or parentonly add
                            ' nothing to the file.
                            sw.Write(lines.Replace("\t", Environment.NewLine))
                        End If
                    End If
                Next

                ' フッダー部のフォーマット指定を適用
                sw.Write(template.GetTemplateValue(FormatAreas.Footer, "-1"))
            End Using
        End Sub

        ''' <summary>
        ''' 室外機設定ファイルを出し分ける
        ''' </summary>
        ''' <param name="filePath">ファイルパス</param>
        ''' <param name="template">テンプレート情報</param>
        ''' <remarks></remarks>
        Private Sub OutputCsvOutdoorFile(ByVal filePath As String, ByVal template As TemplateEntity)
            'モジュールレベルのエンコードに値を設定する
            Encoding = template.Encoding
            'BOMなし UTF-8の場合
            If TypeOf Encoding Is UTF8Encoding Then
                Encoding = New UTF8Encoding(False)
            End If

            ' ファイルを出力する
            Using sw As New StreamWriter(filePath, False, Encoding)
                sw.Write(template.GetTemplateValue(FormatAreas.Header, "-1"))

                sw.Write(template.GetTemplateValue(FormatAreas.Field, "-1"))

                'システムチェック
                If Settings Is Nothing Then
                    ' A missing Settings ends the file after the header and field text, as in the
                    ' other CSV writers.
                    Exit Sub
                End If

                Dim conditions() As String = Nothing
                ' The conditions serve two purposes. conditions(1) starting with "parentonly"
                ' filters the rows below, and an element exactly equal to "dummy" makes
                ' MakeOutputOutdoorList insert placeholder units.
                If template.SourceType.IndexOf(",") > 0 Then
                    conditions = template.SourceType.Split(New Char() {","c})
                End If

                ' serversNo counts writable units per Server as they are met, which gives each
                ' unit its 1-based position within its server for the extension number.
                Dim serversNo As New Dictionary(Of Integer, Integer)
                Dim outdoorList As New List(Of OutdoorSetting)
                ' The list comes from MakeOutputOutdoorList, not straight from
                ' Settings.OutdoorSettings. It includes combined-model children, units derived
                ' from indoor settings and, when requested, placeholders.
                outdoorList.AddRange(MakeOutputOutdoorList(conditions))

                For Each outdoor As OutdoorSetting In outdoorList
                    ' ファイル出力フラグをチェック
                    If outdoor.FileWrite = Permissions.Allowed Then
                        ' 室外機の通し番号を作成する
                        If serversNo.ContainsKey(outdoor.Server) Then
                            ' The counter advances before the parentonly test, so child units that
                            ' get no row still use up a number. In parentonly mode, a parent
                            ' followed by two children on server 0 makes the next parent number 4,
                            ' not 2.
                            serversNo(outdoor.Server) += 1
                        Else
                            serversNo.Add(outdoor.Server, 1)
                        End If

                        ' Parentのみ出力する場合、Parentか判定する
                        '  mode= "parentonly" 
                        '  template.SourceType = "outdoor,*,*,mode=parentonly"
                        If conditions Is Nothing OrElse Not conditions(1).ToLower().StartsWith("parentonly") _
                           OrElse outdoor.IsParent Then
                            ' ヘッダー部のフォーマット指定を取得する
                            Dim args() As String = template.GetTemplateValue(FormatAreas.Body, "-1").Split(New Char() {"{"c})

                            ' 適合しているフォーマット指定を小さいほうから取得する
                            For index As Integer = 0 To args.Length - 1
                                ' Slots are rebuilt for each unit from the Body template, in the
                                ' same way as in the indoor writer.
                                Dim format As FormatEntity = template.GetTemplate(FormatAreas.LineItem, index.ToString())
                                If Not format Is Nothing Then
                                    Dim value As String = format.Value
                                    Dim valueFormat() As String = Nothing
                                    If value.IndexOf(",") > 0 Then
                                        valueFormat = value.Split(New Char() {","c})
                                        value = valueFormat(0)
                                    End If

                                    ' An empty source clears the slot, and the slot still reaches
                                    ' GlobalizeParameter below.
                                    If String.IsNullOrEmpty(value) Then
                                        args(index) = String.Empty
                                    ElseIf value.ToLower().StartsWith("const") Then
                                        ' 決まった文字をセットする
                                        args(index) = value.Substring(5)
                                    ElseIf value.ToLower().StartsWith("unitserialno") Then
                                        '6.ユニット通し番号
                                        args(index) = outdoor.No.ToString()
                                    ElseIf value.ToLower().StartsWith("extensionunitno") Then
                                        ' 1.PUR/PUZ/CMS-A連番号
                                        ' 1.PUR/PUZ/CMS-A統合連番号
                                        If Settings.SystemSetting.IntegrationServer <> Permissions.NotAllowed Then
                                            ' Uses the per-server running count rather than a
                                            ' stored serial. The third writable unit on server 0
                                            ' prints 0*256+3 = 3 with the integration server
                                            ' enabled and 1*256+3 = 259 without it.
                                            args(index) = CStr(outdoor.Server * 256 + serversNo(outdoor.Server))
                                        Else
                                            args(index) = CStr((outdoor.Server + 1) * 256 + serversNo(outdoor.Server))
                                        End If
                                    ElseIf value.ToLower().StartsWith("server") OrElse _
                                           value.ToLower().StartsWith("interfaceno") OrElse _
                                           value.ToLower().StartsWith("lineaddress") OrElse _
                                           value.ToLower().StartsWith("modelno") Then
                                        ' These address-type fields print "0" for custom units
                                        ' when the LineItem's first SubValue starts with "map".
                                        ' SubValue.Count is checked first, so an entry without
                                        ' sub-values reads the property normally.
                                        If format.SubValue.Count > 0 AndAlso format.SubValue(0).ToLower().StartsWith("map") AndAlso outdoor.IsCustom Then
                                            ' TCNETアドレス情報 が　空HEXかチェック
                                            args(index) = "0"
                                        Else
                                            args(index) = ReflectionUtils.GetPropertyValue(value, outdoor).ToString()
                                        End If
                                    ElseIf value.ToLower().StartsWith("powermeterchannel") Then
                                        '137.室外機組み込み電力量計チャンネル番号
                                        args(index) = Settings.GetChannelSerialNo(outdoor.PowerMeterChannel, IOFunctions.PowerMeter).ToString()
                                    ElseIf value.ToLower().StartsWith("calculate") Then
                                        value = value.Substring(9)
                                        Dim calculater As New CoefficientCalculater(Settings, EquipmentEntity)
                                        ' Only "caseheater" is recognized after "calculate". The
                                        ' directive part, when present, goes to GetCaseHeater as
                                        ' well as to ManufactureParameter below; an absent
                                        ' directive becomes an empty string.
                                        If value.ToLower().StartsWith("caseheater") Then
                                            ' ケースヒータ容量係数読出し
                                            If Not valueFormat Is Nothing AndAlso valueFormat.Length >= 2 Then
                                                args(index) = calculater.GetCaseHeater(outdoor, valueFormat(1)).ToString()
                                            Else
                                                args(index) = calculater.GetCaseHeater(outdoor, String.Empty).ToString()
                                            End If
                                        End If
                                    ElseIf value.ToLower().StartsWith("capacity") Then
                                        value = value.Substring(8)

                                        ' 室外機容量
                                        Dim capacity As OutdoorCapacity = EquipmentEntity.GetOutdoorCapacity(outdoor.UnitType, outdoor.CapacityNo)
                                        ' The OutdoorCapacity is looked up by unit type and
                                        ' capacity number and read without a null check. Every
                                        ' listed outdoor therefore needs a matching capacity
                                        ' entry.
                                        args(index) = ReflectionUtils.GetPropertyValue(value, capacity).ToString()
                                    Else
                                        ' Anything else is read as a property of the
                                        ' OutdoorSetting; for placeholder units these are the
                                        ' fixed values set in MakeOutputOutdoorList.
                                        args(index) = ReflectionUtils.GetPropertyValue(value, outdoor).ToString()
                                    End If

                                    ' フォーマット指定があれば行う
                                    If Not valueFormat Is Nothing AndAlso valueFormat.Length > 1 Then
                                        ManufactureParameter(valueFormat(1), args(index), format.SubValue)
                                        If String.Equals(valueFormat(1).ToLower(), "format") Then
                                            GlobalizeParameter(format.Type, args(index), format.SubValue(0))
                                        Else
                                            GlobalizeParameter(format.Type, args(index))
                                        End If
                                    Else
                                        GlobalizeParameter(format.Type, args(index))
                                    End If
                                End If
                            Next index

                            ' ファイルのボディ部に値を適用する
                            Dim lines As String = String.Format(template.GetTemplateValue(FormatAreas.Body, "-1"), args)
                            ' One block is written per accepted outdoor unit, and the footer
                            ' follows after the last unit.
                            sw.Write(lines.Replace("\t", Environment.NewLine))
                        End If
                    End If
                Next

                ' フッダー部のフォーマット指定を適用
                sw.Write(template.GetTemplateValue(FormatAreas.Footer, "-1"))

            End Using
        End Sub

        ''' <summary>
        ''' インターフェース設定ファイルを出し分ける
        ''' </summary>
        ''' <param name="filePath">ファイルパス</param>
        ''' <param name="template">テンプレート情報</param>
        ''' <remarks></remarks>
        Private Sub OutputCsvInterfaceFile(ByVal filePath As String, ByVal template As TemplateEntity)
            'モジュールレベルのエンコードに値を設定する
            Encoding = template.Encoding
            'BOMなし UTF-8の場合
            If TypeOf Encoding Is UTF8Encoding Then
                Encoding = New UTF8Encoding(False)
            End If

            ' ファイルを出力する
            Using sw As New StreamWriter(filePath, False, Encoding)
                sw.Write(template.GetTemplateValue(FormatAreas.Header, "-1"))

                sw.Write(template.GetTemplateValue(FormatAreas.Field, "-1"))

                'システムチェック
                If Settings Is Nothing Then
                    ' As elsewhere, a missing Settings leaves only the header and field text.
                    Exit Sub
                End If

                Dim conditions() As String = Nothing
                If template.SourceType.IndexOf(",") > 0 Then
                    ' conditions(1) chooses the interface kind (tcs, dio or pulse), and for dio,
                    ' conditions(2) can choose input or output channels. Without conditions, no
                    ' interfaces are gathered and the file holds header, field and footer only.
                    conditions = template.SourceType.Split(New Char() {","c})
                End If

                ' ファイルのボディ部を作成する
                Dim interfaceNo As Integer = 1
                ' interfaceNo runs across every server and interface and advances only after a row
                ' is written, so rows are numbered consecutively from 1.
                For serverIndex As Integer = 0 To Settings.ServerSettings.Count - 1
                    ' When IntegrationServer is Allowed, server 0 is skipped and servers 1 to
                    ' GatewayCount are used. When it is NotAllowed, only server 0 is used and the
                    ' loop ends at index 1. GatewayCount caps the index in both cases.
                    If serverIndex = 0 AndAlso Settings.SystemSetting.IntegrationServer <> Permissions.NotAllowed Then
                        Continue For
                    ElseIf (Settings.SystemSetting.IntegrationServer <> Permissions.Allowed AndAlso serverIndex <> 0) OrElse _
                        serverIndex > Settings.SystemSetting.GatewayCount Then
                        Exit For
                    End If

                    ' The interface list is rebuilt for each server, so interfaces of different
                    ' servers are never mixed.
                    Dim server As ServerSetting = Settings.ServerSettings(serverIndex)
                    Dim interfaces As New List(Of RelayInterface)
                    Dim startChIndex As Integer = 0
                    Dim ioFunc As String = String.Empty

                    ' インターフェースの種別を絞り込み
                    If Not conditions Is Nothing AndAlso conditions(1).ToLower().StartsWith("tcs") Then
                        ' TcsNetCount, DigitalIOCount and PulseCount bound how many entries of
                        ' each interface array are used.
                        For tcsIndex As Integer = 0 To server.TcsNetCount - 1
                            interfaces.Add(server.TcsNetInterface(tcsIndex))
                        Next
                    ElseIf Not conditions Is Nothing AndAlso conditions(1).ToLower().StartsWith("dio") Then
                        ' ioFunc stays empty unless the dio kind has a third condition. Only
                        ' "input" or "output" change startChIndex, to 4 or 8, which shortens the
                        ' channel span used for extension numbers.
                        If conditions.Length >= 3 Then ioFunc = conditions(2)
                        If ioFunc.ToLower().StartsWith("input") Then
                            startChIndex = 4
                        ElseIf ioFunc.ToLower().StartsWith("output") Then
                            startChIndex = 8
                        End If

                        For dioIndex As Integer = 0 To server.DigitalIOCount - 1
                            interfaces.Add(server.DigitalIOInterface(dioIndex))
                        Next
                    ElseIf Not conditions Is Nothing AndAlso conditions(1).ToLower().StartsWith("pulse") Then
                        For pulseIndex As Integer = 0 To server.PulseCount - 1
                            interfaces.Add(server.PulseInterface(pulseIndex))
                        Next
                    End If


                    ' インターフェースからチャンネル 0 ～ x を分配し、１リレーインターフェース ｘチャンネルフォーマットとする
                    For interfaceIndex As Integer = 0 To interfaces.Count - 1
                        Dim [interface] As RelayInterface = interfaces(interfaceIndex)
                        ' Every channel of every gathered interface is visited, in interface order
                        ' and then channel order.
                        For chIndex As Integer = 0 To [interface].Channels.Length - 1
                            Dim targetChannel As Channel = [interface].Channels(chIndex)
                            ' A channel whose IOFunction is None produces no row and does not
                            ' advance interfaceNo.
                            If targetChannel.IOFunction <> IOFunctions.None Then
                                ' 特定の機能のみにしぼるか判定する
                                '  mode= "inout" 
                                '  template.SourceType = "interface,*,input,*"
                                '  input=0 output=4
                                If Not ioFunc.ToLower().StartsWith("input") OrElse chIndex < 8 Then
                                    ' In dio mode, input keeps channels 0 to 7 and output keeps
                                    ' channels 8 and above. Tcs and pulse leave ioFunc empty, so
                                    ' neither test filters their channels.
                                    If Not ioFunc.ToLower().StartsWith("output") OrElse chIndex >= 8 Then
                                        ' ヘッダー部のフォーマット指定を取得する
                                        Dim args() As String = template.GetTemplateValue(FormatAreas.Body, "-1").Split(New Char() {"{"c})

                                        ' 適合しているフォーマット指定を小さいほうから取得する
                                        For index As Integer = 0 To args.Length - 1
                                            ' Slots come from a fresh split of the Body template
                                            ' for every channel row.
                                            Dim format As FormatEntity = template.GetTemplate(FormatAreas.LineItem, index.ToString())
                                            If Not format Is Nothing Then
                                                Dim value As String = format.Value
                                                Dim valueFormat() As String = Nothing
                                                If value.IndexOf(",") > 0 Then
                                                    valueFormat = value.Split(New Char() {","c})
                                                    value = valueFormat(0)
                                                End If


                                                If String.IsNullOrEmpty(value) Then
                                                    args(index) = String.Empty
                                                ElseIf value.ToLower().StartsWith("const") Then
                                                    ' 決まった文字をセットする
                                                    args(index) = value.Substring(5)
                                                ElseIf value.ToLower().StartsWith("serialno") Then
                                                    '8.通し番号
                                                    args(index) = interfaceNo.ToString()
                                                ElseIf value.ToLower().StartsWith("extensionno") Then
                                                    '9.拡張番号
                                                    Dim channelLength As Integer = [interface].Channels.Length - startChIndex
                                                    ' Extension numbers lay interfaces out one after
                                                    ' another. channelLength is the channel count minus
                                                    ' startChIndex, so with 16 channels in output mode
                                                    ' it is 8, and InterfaceNo 2 with channel index 9
                                                    ' gives (2-1)*8+9+1 = 18.
                                                    Dim channelIndex As Integer = ([interface].InterfaceNo - 1) * channelLength + chIndex + 1
                                                    ' The server base differs by mode, so the first
                                                    ' server used lands on 256 either way. Integrated
                                                    ' mode starts at server 1, giving 1*256+18 = 274;
                                                    ' non-integrated mode uses server 0 shifted by one,
                                                    ' also giving 274.
                                                    If Settings.SystemSetting.IntegrationServer <> Permissions.NotAllowed Then
                                                        args(index) = CStr(serverIndex * 256 + channelIndex)
                                                    Else
                                                        args(index) = CStr((serverIndex + 1) * 256 + channelIndex)
                                                    End If
                                                ElseIf value.ToLower().StartsWith("interfaceno") Then
                                                    '10.ユニット番号
                                                    '11.リレーインターフェース番号
                                                    args(index) = [interface].InterfaceNo.ToString()
                                                ElseIf value.ToLower().StartsWith("counterno") Then
                                                    '12.カウンター番号
                                                    args(index) = CStr(chIndex + 1)
                                                ElseIf value.ToLower().StartsWith("channel") Then
                                                    ' Strips "channel"; the rest names a property of the
                                                    ' current Channel. counterno just above is chIndex +
                                                    ' 1, the 1-based position within the interface.
                                                    value = value.Substring(7)

                                                    args(index) = ReflectionUtils.GetPropertyValue(value, targetChannel).ToString()
                                                End If

                                                ' フォーマット指定があれば行う
                                                If Not valueFormat Is Nothing AndAlso valueFormat.Length > 1 Then
                                                    ' A prefix matched by no branch keeps the slot's
                                                    ' fragment before this formatting step.
                                                    ManufactureParameter(valueFormat(1), args(index), format.SubValue)
                                                    If String.Equals(valueFormat(1).ToLower(), "format") Then
                                                        GlobalizeParameter(format.Type, args(index), format.SubValue(0))
                                                    Else
                                                        GlobalizeParameter(format.Type, args(index))
                                                    End If
                                                Else
                                                    GlobalizeParameter(format.Type, args(index))
                                                End If
                                            End If
                                        Next index

                                        ' ファイルのボディ部に値を適用する
                                        Dim lines As String = String.Format(template.GetTemplateValue(FormatAreas.Body, "-1"), args)
                                        ' One block is written per channel that passed the
                                        ' filters; the running number advances right after it.
                                        sw.Write(lines.Replace("\t", Environment.NewLine))

                                        ' 通番はリレー数とチャンネル数を対象とする
                                        interfaceNo += 1
                                    End If
                                End If
                            End If
                        Next
                    Next
                Next
                ' フッダー部のフォーマット指定を適用
                sw.Write(template.GetTemplateValue(FormatAreas.Footer, "-1"))
            End Using
        End Sub

        ''' <summary>
        ''' オーナー設定ファイルを出し分ける
        ''' </summary>
        ''' <param name="filePath">ファイルパス</param>
        ''' <param name="template">テンプレート情報</param>
        ''' <remarks></remarks>
        Private Sub OutputCsvOwnerFile(ByVal filePath As String, ByVal template As TemplateEntity)
            'モジュールレベルのエンコードに値を設定する
            Encoding = template.Encoding
            'BOMなし UTF-8の場合
            If TypeOf Encoding Is UTF8Encoding Then
                Encoding = New UTF8Encoding(False)
            End If

            ' ファイルを出力する
            Using sw As New StreamWriter(filePath, False, Encoding)
                sw.Write(template.GetTemplateValue(FormatAreas.Header, "-1"))

                sw.Write(template.GetTemplateValue(FormatAreas.Field, "-1"))

                'システムチェック
                If Settings Is Nothing Then
                    Exit Sub
                End If

                Dim conditions() As String = Nothing
                If template.SourceType.IndexOf(",") > 0 Then
                    ' conditions(1) beginning with "indoor" selects the per-indoor-unit layout.
                    ' Anything else, including a SourceType without commas, lists every demand
                    ' entry instead.
                    conditions = template.SourceType.Split(New Char() {","c})
                End If

                ' ファイルのボディ部を作成する
                If Not conditions Is Nothing AndAlso conditions(1).ToLower().StartsWith("indoor") Then
                    ' The indoor layout sorts the same way as the indoor writer, so unit rows
                    ' appear in the same order in both files.
                    Dim indoorList As List(Of Midarel.Entity.IndoorSetting) = Settings.ZoneSetting.GetIndoorList()
                    indoorList.Sort()

                    ' Here parentonly is the third condition, as in "owner,indoor,parentonly";
                    ' Length is checked first, so a two-part SourceType outputs all writable
                    ' units. Units whose DemandNo, read through the ZoneComponent type, is 0 get
                    ' no row, and that check runs before any slot is built.
                    For Each indoor As Midarel.Entity.IndoorSetting In indoorList
                        ' ファイル出力フラグをチェック
                        If indoor.FileWrite = Permissions.Allowed Then
                            ' Parentのみ出力する場合、Parentか判定する
                            '  mode= "parentonly" 
                            '  template.SourceType = "indoor,*,*,mode=parentonly"
                            If conditions.Length < 3 OrElse Not conditions(2).ToLower().StartsWith("parentonly") _
                               OrElse indoor.IsParent Then
                                ' 受付連番がゼロの場合、出力しない
                                If DirectCast(indoor, ZoneComponent).DemandNo <> 0 Then
                                    ' ヘッダー部のフォーマット指定を取得する
                                    Dim args() As String = template.GetTemplateValue(FormatAreas.Body, "-1").Split(New Char() {"{"c})

                                    ' 適合しているフォーマット指定を小さいほうから取得する
                                    For index As Integer = 0 To args.Length - 1
                                        ' Slots are rebuilt per row. Only const, unitserialno and
                                        ' plain property names are understood in this layout.
                                        Dim format As FormatEntity = template.GetTemplate(FormatAreas.LineItem, index.ToString())
                                        If Not format Is Nothing Then
                                            Dim value As String = format.Value
                                            Dim valueFormat() As String = Nothing
                                            If value.IndexOf(",") > 0 Then
                                                valueFormat = value.Split(New Char() {","c})
                                                value = valueFormat(0)
                                            End If


                                            If String.IsNullOrEmpty(value) Then
                                                args(index) = String.Empty
                                            ElseIf value.ToLower().StartsWith("const") Then
                                                ' 決まった文字をセットする
                                                args(index) = value.Substring(5)
                                            ElseIf value.ToLower().StartsWith("unitserialno") Then
                                                '4.ユニット通し番号
                                                args(index) = indoor.ModelID.ToString()
                                            Else
                                                ' Any other source names a property of the
                                                ' IndoorSetting, read by ReflectionUtils.
                                                args(index) = ReflectionUtils.GetPropertyValue(value, indoor).ToString()
                                            End If

                                            ' フォーマット指定があれば行う
                                            If Not valueFormat Is Nothing AndAlso valueFormat.Length > 1 Then
                                                ManufactureParameter(valueFormat(1), args(index), format.SubValue)
                                                If String.Equals(valueFormat(1).ToLower(), "format") Then
                                                    GlobalizeParameter(format.Type, args(index), format.SubValue(0))
                                                Else
                                                    GlobalizeParameter(format.Type, args(index))
                                                End If
                                            Else
                                                GlobalizeParameter(format.Type, args(index))
                                            End If
                                        End If
                                    Next index

                                    ' ファイルのボディ部に値を適用する
                                    Dim lines As String = String.Format(template.GetTemplateValue(FormatAreas.Body, "-1"), args)
                                    ' One block is written per writable unit that has a non-zero
                                    ' demand number.
                                    sw.Write(lines.Replace("\t", Environment.NewLine))
                                End If
                            End If
                        End If
                    Next
                Else
                    ' The demand layout writes one block per DemandEntity, in collection order,
                    ' with no FileWrite or parent filter.
                    For Each owner As DemandEntity In Settings.DemandCollection.Demands
                        ' ヘッダー部のフォーマット指定を取得する
                        Dim args() As String = template.GetTemplateValue(FormatAreas.Body, "-1").Split(New Char() {"{"c})

                        ' 適合しているフォーマット指定を小さいほうから取得する
                        For index As Integer = 0 To args.Length - 1
                            Dim format As FormatEntity = template.GetTemplate(FormatAreas.LineItem, index.ToString())
                            If Not format Is Nothing Then
                                Dim value As String = format.Value
                                Dim valueFormat() As String = Nothing
                                If value.IndexOf(",") > 0 Then
                                    valueFormat = value.Split(New Char() {","c})
                                    value = valueFormat(0)
                                End If

                                ' Every LineItem here is resolved as a DemandEntity property.
                                ' There are no const or empty-source branches, so each value,
                                ' including an empty one, goes to ReflectionUtils.
                                args(index) = ReflectionUtils.GetPropertyValue(value, owner).ToString()

                                ' フォーマット指定があれば行う
                                If Not valueFormat Is Nothing AndAlso valueFormat.Length > 1 Then
                                    ManufactureParameter(valueFormat(1), args(index), format.SubValue)
                                    If String.Equals(valueFormat(1).ToLower(), "format") Then
                                        GlobalizeParameter(format.Type, args(index), format.SubValue(0))
                                    Else
                                        GlobalizeParameter(format.Type, args(index))
                                    End If
                                Else
                                    GlobalizeParameter(format.Type, args(index))
                                End If
                            End If
                        Next index

                        ' ファイルのボディ部に値を適用する
                        Dim lines As String = String.Format(template.GetTemplateValue(FormatAreas.Body, "-1"), args)
                        ' Each demand's block is written before the next demand is read, and the
                        ' footer follows the last one.
                        sw.Write(lines.Replace("\t", Environment.NewLine))
                    Next
                End If
                ' フッダー部のフォーマット指定を適用
                sw.Write(template.GetTemplateValue(FormatAreas.Footer, "-1"))
            End Using
        End Sub

        ''' <summary>
        ''' DEFファイルを出し分ける
        ''' </summary>
        ''' <param name="filePath">ファイルパス</param>
        ''' <param name="template">テンプレート情報</param>
        ''' <remarks></remarks>
        Private Sub OutputDefFile(ByVal filePath As String, ByVal template As TemplateEntity)
            ' Only copy-type DEF templates are handled; any other SourceType leaves no file.
            If template.SourceType.ToLower().StartsWith("copy") Then
                OutputDefCopyFile(filePath, template)
            End If
        End Sub

        ''' <summary>
        ''' コピー型のDEFファイルを出力する
        ''' </summary>
        ''' <param name="filePath">ファイルパス</param>
        ''' <param name="template">テンプレート情報</param>
        ''' <remarks></remarks>
        Private Sub OutputDefCopyFile(ByVal filePath As String, ByVal template As TemplateEntity)
            ' Without Settings nothing is copied, since the language code used in both paths comes
            ' from it.
            If Not Settings Is Nothing Then
                ' 生成するファイル名に言語コードを適用する
                If filePath.IndexOf("{"c) >= 0 Then
                    ' A target path may hold a placeholder: "code_{0}.def" becomes that name with
                    ' CodeFileLanguage in place of {0}. Any brace in the path triggers
                    ' String.Format, so a brace that is not part of a valid placeholder raises a
                    ' FormatException.
                    filePath = String.Format(filePath, Settings.SystemSetting.CodeFileLanguage)
                End If

                ' ファイルのエンコードを設定する
                Encoding = template.Encoding

                ' 参照するファイルには言語コードが含まれているため
                Dim codeFilePath As String = String.Format("{0}\{1}", AppUtils.GetAppPath(), template.GetTemplateValue(FormatAreas.Source, "-1"))
                ' The source is read from the Source area under the application folder and gets
                ' the same language substitution, so each language can keep its own source file.
                If codeFilePath.IndexOf("{"c) >= 0 Then
                    codeFilePath = String.Format(codeFilePath, Settings.SystemSetting.CodeFileLanguage)
                End If

                ' 参照ファイルが存在する場合、上書きコピーする
                If IO.File.Exists(codeFilePath) Then
                    ' File.Copy with overwrite replaces an existing target and copies the bytes as
                    ' they are, so the Encoding assigned above does not change the copied content.
                    ' A missing source leaves any old target in place.
                    IO.File.Copy(codeFilePath, filePath, True)
                End If
            End If
        End Sub

        ''' <summary>
        ''' 出力可能な室外機リストを作成する
        ''' </summary>
        ''' <param name="conditions">条件</param>
        ''' <returns>出力可能な室外機リスト</returns>
        ''' <remarks></remarks>
        Private Function MakeOutputOutdoorList(ByVal conditions As IList(Of String)) As OutdoorSetting()
            ' Each configured unit is added through Clone(), and all later changes to No, ParentID
            ' and ModelNo are made on the returned objects in this list.
            Dim outdoors As New List(Of OutdoorSetting)
            For Each oUnsetOutdoor As OutdoorSetting In Settings.OutdoorSettings
                outdoors.Add(oUnsetOutdoor.Clone())
            Next

            Dim caseHeaterIndex As Integer = 0
            ' The For bound is evaluated once, so the loop visits only the units present before
            ' expansion. caseHeaterIndex counts the children inserted so far and shifts index onto
            ' the next original: with A combining three models and then B, A's children take
            ' positions 1 and 2, and index 1 reads position 3, which is B.
            For index As Integer = 0 To outdoors.Count - 1
                Dim oSetOutdoor As OutdoorSetting = outdoors(index + caseHeaterIndex)
                ' There is no null check here, so every configured outdoor needs an
                ' OutdoorCapacity for its unit type and capacity number.
                Dim setCapacity As OutdoorCapacity = EquipmentEntity.GetOutdoorCapacity(oSetOutdoor.UnitType, oSetOutdoor.CapacityNo)

                ' 室外機をキャパシティに応じて分割する
                For comboIndex As Integer = 1 To setCapacity.CombinedModel.Count - 1
                    ' A combined model of n parts yields n-1 extra units right after its parent.
                    ' With parent No 5 and three models, the children get No 6 and 7, ParentID 5,
                    ' ModelNo 2 and 3, and ModelName from CombinedModel(1) and (2).
                    Dim oChildSetOutdoor As OutdoorSetting = oSetOutdoor.Clone()
                    oChildSetOutdoor.No = oSetOutdoor.No + comboIndex
                    oChildSetOutdoor.ParentID = oSetOutdoor.No
                    oChildSetOutdoor.ModelNo = comboIndex + 1
                    oChildSetOutdoor.ModelName = setCapacity.CombinedModel(comboIndex)
                    outdoors.Insert(index + caseHeaterIndex + comboIndex, oChildSetOutdoor)
                Next comboIndex

                ' Single-model units add no children and leave the offset unchanged.
                If (setCapacity.CombinedModel.Count > 1) Then
                    caseHeaterIndex += setCapacity.CombinedModel.Count - 1
                End If
            Next index

            ' Each writable indoor unit that is not multi also adds an outdoor entry built from
            ' the indoor unit and its capacities. The entry takes the indoor's OutdoorUnitNo and
            ' OutdoorLocalSerialNo and is tagged with its ModelID.
            For Each oIndoor As IndoorSetting In Settings.ZoneSetting.GetIndoorList()
                If oIndoor.FileWrite = Permissions.Allowed AndAlso Not oIndoor.IsMulti Then
                    Dim oIndoorCap As IndoorCapacity = EquipmentEntity.GetIndoorCapacity(oIndoor.ModelType, oIndoor.CapacityNo)
                    ' The outdoor capacity is found through the indoor capacity's OutdoorNo, so
                    ' that indoor capacity must exist.
                    Dim oOutdoorCap As OutdoorCapacity = EquipmentEntity.GetOutdoorCapacity(oIndoor.UnitType, oIndoorCap.OutdoorNo)
                    Dim oSetOutdoor As New OutdoorSetting(oIndoor, oIndoorCap, oOutdoorCap)
                    oSetOutdoor.No = oIndoor.OutdoorUnitNo
                    oSetOutdoor.LocalSerialNo = oIndoor.OutdoorLocalSerialNo
                    oSetOutdoor.IndoorSerialNo = oIndoor.ModelID
                    outdoors.Add(oSetOutdoor)
                End If
            Next oIndoor

            ' サーバー内、インターフェース内の出力できる数をカウントする
            Dim interfaceCount As New Dictionary(Of String, Integer)

            For Each oUnsetOutdoor As OutdoorSetting In outdoors
                ' Keys join Server and InterfaceNo as text, so server 1 with interface 2 gives
                ' "12". The parsing below reads one digit of each part.
                Dim key As String = oUnsetOutdoor.Server.ToString() & oUnsetOutdoor.InterfaceNo.ToString()
                ' Custom and generic units register their key with 0 and never add to it; any
                ' other unit raises the count. A key therefore stays 0 only when every unit on
                ' that server and interface is custom or generic.
                If oUnsetOutdoor.IsCustom OrElse oUnsetOutdoor.IsGeneric Then
                    If Not interfaceCount.ContainsKey(key) Then interfaceCount.Add(key, 0)
                Else
                    If Not interfaceCount.ContainsKey(key) Then
                        interfaceCount.Add(key, 1)
                    Else
                        interfaceCount(key) += 1
                    End If
                End If
            Next

            ' 不足分を補う
            Dim newOutdoors As New List(Of OutdoorSetting)

            For Each key As String In interfaceCount.Keys
                ' Each all-custom server and interface pair gets one placeholder SMMS outdoor with
                ' a fixed model name, line address 1, ModelNo 1 and FileWrite Allowed.
                If interfaceCount(key) = 0 Then
                    Dim setOutdoor As New OutdoorSetting()
                    setOutdoor.Server = Int32.Parse(key.Substring(0, 1))
                    setOutdoor.InterfaceNo = Int32.Parse(key.Substring(1, 1))
                    setOutdoor.LineAddress = 1
                    setOutdoor.UnitType = UnitTypes.SMMS
                    setOutdoor.ModelName = "MMY-MAP0501HT8"
                    setOutdoor.CombinatedModel = "Outdoor1"
                    setOutdoor.ModelNo = 1
                    setOutdoor.FileWrite = Permissions.Allowed
                    setOutdoor.ParentID = 0

                    ' ソートの関係でできる限り Slave室外 の近くに設定する
                    Dim indexNo As Integer = 0
                    Dim toIndex As Integer = 0

                    ' Finds the custom or generic unit with the lowest No on the same server and
                    ' remembers its list position; indexNo 0 also serves as the not-yet-found
                    ' marker.
                    For targetIndex As Integer = 0 To outdoors.Count - 1
                        Dim target As OutdoorSetting = outdoors(targetIndex)
                        If target.Server = setOutdoor.Server AndAlso (target.IsCustom OrElse target.IsGeneric) Then
                            If target.No < indexNo OrElse indexNo = 0 Then
                                indexNo = target.No
                                toIndex = targetIndex
                            End If
                        End If
                    Next targetIndex

                    ' The placeholder takes the number just below that unit, so with custom units
                    ' numbered 4 and 7 on its server it becomes No 3. If none is found, indexNo
                    ' stays 0 and the placeholder becomes -1.
                    setOutdoor.No = indexNo - 1

                    ' Custom 室外の順番と ParentID をここで補正する
                    For Each oUnsetOutdoor As OutdoorSetting In outdoors
                        ' Non-custom, non-generic units numbered at or above the new number move
                        ' up by one, and non-zero ParentIDs at or above it follow. Placeholders
                        ' already in newOutdoors are excluded, so they are not shifted again.
                        If Not oUnsetOutdoor.IsCustom AndAlso Not oUnsetOutdoor.IsGeneric Then
                            If Not newOutdoors.Contains(oUnsetOutdoor) AndAlso oUnsetOutdoor.No >= setOutdoor.No Then
                                oUnsetOutdoor.No += 1
                            End If
                            If Not newOutdoors.Contains(oUnsetOutdoor) AndAlso oUnsetOutdoor.ParentID <> 0 AndAlso oUnsetOutdoor.ParentID >= setOutdoor.No Then
                                oUnsetOutdoor.ParentID += 1
                            End If
                        End If
                    Next oUnsetOutdoor

                    ' Slave Outdoor の順番も補正する
                    For Each oNewOutdoor As OutdoorSetting In newOutdoors
                        ' Placeholders created earlier for the same server move down by one.
                        If setOutdoor.Server = oNewOutdoor.Server Then
                            oNewOutdoor.No -= 1
                        End If
                    Next oNewOutdoor

                    ' The placeholder joins the returned list only when a condition element equals
                    ' "dummy" exactly, and it is inserted at the position of the lowest-numbered
                    ' custom or generic unit of its server. Without that condition the renumbering
                    ' above still takes effect, and newOutdoors still records the placeholder for
                    ' later keys.
                    If Not conditions Is Nothing AndAlso conditions.Contains("dummy") Then
                        outdoors.Insert(toIndex, setOutdoor)
                    End If
                    newOutdoors.Add(setOutdoor)
                End If
            Next key

            ' The result holds the originals, the combined-model children, the indoor-derived
            ' units and any inserted placeholders, in that list order. OutputCsvOutdoorFile writes
            ' its rows in this order.
            Return outdoors.ToArray()
        End Function
    End Class
End Namespace
