' Generates the output files for a BACnet server from a template collection, sending each template
' by file extension and source-type prefix to a writer for exchange tables, temperature settings,
' network interface settings or XML files. XML content comes from a base file that holds
' composite-format placeholders, filled with values that template LineItem rules compute.
' GetXmlEditData walks a list of targets such as indoors, outdoors, control links or relay
' interfaces, and may recurse for child elements. Per-indoor function file names come from a
' dictionary built lazily on first use and shared by every later lookup. ManufactureParameter
' applies each template's post-processing behaviour to computed values, and the system defaults
' loaded in the constructor supply event settings, the first model object ID and fallback network
' values.
Imports Midarel.SFC.Utility
Imports VALRIVIA.Framework.Util
Imports VALRIVIA.Framework.Attribute

Namespace Manager
    ''' <summary>
    ''' Specializes AbstractFileManager; the settings, equipment data and templates passed to the
    ''' base constructor are read here through Settings, EquipmentEntity and TemplateCollection.
    ''' </summary>
    Public Class BACnetFileManager
        Inherits AbstractFileManager

        ''' <summary>
        ''' Separates the octets of dotted addresses, both when splitting them and when joining the
        ''' COV unicast network number and address in the table header.
        ''' </summary>
        Private Const addressSplitChar As Char = "."c
        ''' <summary>
        ''' Separates tokens inside template rule strings, such as the kind keyword and the property
        ''' name, and the key and value halves of SubValue entries; it also joins a column string
        ''' and a column index into a LineItem key.
        ''' </summary>
        Private Const templateSplitChar As Char = ","c

        ''' <summary>
        ''' The {0:000} patterns zero-pad the running number to three digits, so number 1 becomes
        ''' ic_extable_multi_001.xml; the outdoor name has no number because only one outdoor
        ''' function file is written.
        ''' </summary>
        Private Const FunctionFileMulti As String = "ic_extable_multi_{0:000}.xml"
        Private Const FunctionFileCustom As String = "ic_extable_custom_{0:000}.xml"
        Private Const FunctionFileGeneral As String = "ic_extable_general_{0:000}.xml"
        Private Const FunctionFileHeatExchange As String = "ic_extable_exchanger_{0:000}.xml"
        Private Const FunctionFileOutdoor As String = "ic_extable_outdoor.xml"

        ''' <summary>
        ''' Maps an indoor ModelID to its function file name; it stays Nothing until
        ''' IndoorFunctionList first builds it.
        ''' </summary>
        Private _indoorFunctionList As Dictionary(Of Integer, String)
        ''' <summary>
        ''' Model defaults fetched once in the constructor and read for the event address and
        ''' transmission, the first model object ID and the fallback subnet mask and gateway.
        ''' </summary>
        Private _systemDefault As Entity.SystemModelDefault

        ''' <summary>
        ''' Used only for INSTANCENUMBER columns, which yield base plus LocalSerialNo times span;
        ''' LocalSerialNo 2 gives 130 + 2 * 256 = 642.
        ''' </summary>
        Private Const InstanceNoBaseValue As Integer = 130
        Private Const InstanceNoSpanValue As Integer = 256

        ''' <summary>
        ''' Builds the map on first read and caches it for the rest of this instance's life, so
        ''' indoor changes made after that point are not reflected. The two server types tested
        ''' below number generic heat-exchange indoors in their own file series; every other server
        ''' type uses the single generic series.
        ''' </summary>
        Private ReadOnly Property IndoorFunctionList As Dictionary(Of Integer, String)
            Get
                If _indoorFunctionList Is Nothing Then
                    If Settings.ServerType = ServerTypes.Ifbn640tl OrElse Settings.ServerType = ServerTypes.Stbn09ul Then
                        ' ポートモニ以外用

                        ' 熱源設備を半分としてナンバリング
                        Call MakeFunctionListWithHeatExchange()
                    Else
                        ' ポートモニ用 
                        Call MakeFunctionList()
                    End If
                End If
                Return _indoorFunctionList
            End Get
        End Property

        ''' <summary>
        ''' The defaults must load here because GetTableHeader, GetXmlEditData and
        ''' OutputInterfaceSettingFile read _systemDefault without loading it themselves.
        ''' </summary>
        Public Sub New(settings As Midarel.Entity.Settings, equipmentEntity As Midarel.Entity.EquipmentEntity, templateCollection As Midarel.Entity.TemplateCollection)
            MyBase.New(settings, equipmentEntity, templateCollection)

            Dim manager As New SystemModelDefaultManager
            _systemDefault = manager.GetSystemModelDefault(settings.SystemType, settings.SystemModelNo, True)
        End Sub

        ''' <summary>
        ''' ファイルの出力をテンプレート定義にしたがって行います。
        ''' </summary>
        ''' <param name="folder">出力するフォルダパス</param>
        Public Overrides Sub OutputFiles(folder As String)

            ' Only this server type goes through the path that can skip templates marked
            ' SECRETONLY; for every other type each template is dispatched.
            If Settings.ServerType = ServerTypes.Ifbn640tl Then

                Call OutputFilesForBNIF(folder)

            Else

                ' テンプレート群をファイルに出力
                For Each template In TemplateCollection.Items

                    ' Extension matching ignores case; a template with any other extension
                    ' produces no file.
                    Select Case template.Extension.ToUpperInvariant
                        Case ".TXT"
                            Call OutputTxtFile(folder, template)

                        Case ".XML"
                            Call OutputXmlFile(folder, template)

                        Case ".INTERFACES"
                            Call OutputInterfaceFile(folder, template)

                    End Select
                Next
            End If

        End Sub

        ''' <summary>
        ''' Same dispatch as OutputFiles, but first drops a template whose comma-separated
        ''' SourceType contains the token SECRETONLY while detail settings are in simple mode and
        ''' secret mode is off.
        ''' </summary>
        Private Sub OutputFilesForBNIF(folder As String)

            ' テンプレート群をファイルに出力
            For Each template In TemplateCollection.Items

                ' Upper-casing before splitting makes the SECRETONLY test case-insensitive; tokens
                ' must match exactly, so a token with surrounding spaces does not count.
                Dim targets As New List(Of String)(template.SourceType.ToUpperInvariant.Split(","c))

                ' All three conditions must hold for the template to be skipped; in detailed mode
                ' or in secret mode, secret templates are written like any other.
                If Settings.SystemSetting.DetailSettingMode = SettingModeType.Simple AndAlso _
                    IsSecretMode = False AndAlso _
                    targets.Contains("SECRETONLY") Then

                    ' 製品機能通常表示時に、機密機能テンプレートは無視
                Else

                    Select Case template.Extension.ToUpperInvariant
                        Case ".TXT"
                            Call OutputTxtFile(folder, template)

                        Case ".XML"
                            Call OutputXmlFile(folder, template)

                        Case ".INTERFACES"
                            Call OutputInterfaceFile(folder, template)

                    End Select
                End If

            Next

        End Sub

        ''' <summary>
        ''' テキストファイルをテンプレート定義にしたがい出力
        ''' </summary>
        ''' <param name="directory">出力するフォルダ(フルパス)</param>
        Private Sub OutputTxtFile(directory As String, template As Midarel.Entity.TemplateEntity)

            ' Prefix checks run in this order and stop at the first hit, so a SourceType matching
            ' none of them writes nothing. Exchange tables are always written for server number 1.
            If template.SourceType.StartsWith("ExchangeTable", StringComparison.InvariantCultureIgnoreCase) Then
                Call OutputExchangeTableFile(IO.Path.Combine(directory, template.FileName), template, 1)
            ElseIf template.SourceType.StartsWith("TemperatureSetting", StringComparison.InvariantCultureIgnoreCase) Then
                Call OutputTemperatureSettingFile(IO.Path.Combine(directory, template.FileName), template)
            ElseIf template.SourceType.StartsWith("REPLACECOPY", StringComparison.InvariantCultureIgnoreCase) Then
                ' BACnetのベースファイルが.txt
                Call OutputXmlReplaceCopyFile(IO.Path.Combine(directory, template.FileName), template)
            ElseIf template.SourceType.StartsWith("CHECKCOPY", StringComparison.InvariantCultureIgnoreCase) Then
                ' Modbus化機能ファイル
                Call OutputCheckCopyFile(IO.Path.Combine(directory, template.FileName), template)
            ElseIf template.SourceType.StartsWith("copy", StringComparison.InvariantCultureIgnoreCase) Then
                ' A text template whose SourceType begins with copy goes through the same
                ' placeholder-filling path as an EDITCOPY XML template.
                Call OutputXmlEditCopyFile(IO.Path.Combine(directory, template.FileName), template)
            End If

        End Sub

        ''' <summary>
        ''' XMLファイルをテンプレート定義にしたがい出力
        ''' </summary>
        ''' <param name="directory">出力するフォルダ(フルパス)</param>
        Private Sub OutputXmlFile(directory As String, template As Midarel.Entity.TemplateEntity)

            ' FUNCTION also covers FUNCTIONINDOOR and FUNCTIONOUTDOOR; the function writer
            ' receives the folder rather than a file path because it picks its own file names.
            If template.SourceType.StartsWith("REPLACECOPY", StringComparison.InvariantCultureIgnoreCase) Then
                Call OutputXmlReplaceCopyFile(IO.Path.Combine(directory, template.FileName), template)
            ElseIf template.SourceType.StartsWith("EDITCOPY", StringComparison.InvariantCultureIgnoreCase) Then
                Call OutputXmlEditCopyFile(IO.Path.Combine(directory, template.FileName), template)
            ElseIf template.SourceType.StartsWith("FUNCTION", StringComparison.InvariantCultureIgnoreCase) Then
                Call OutputXmlFunctionFile(directory, template)
            End If

        End Sub

        ''' <summary>
        ''' インターフェースファイルをテンプレート定義にしたがい出力
        ''' </summary>
        ''' <param name="directory">出力するフォルダ(フルパス)</param>
        Private Sub OutputInterfaceFile(directory As String, template As Midarel.Entity.TemplateEntity)

            ' 熱交換器の場合もすべてファイル出力する
            Call OutputInterfaceSettingFile(IO.Path.Combine(directory, template.FileName), template, 1)

        End Sub

        ''' <summary>
        ''' 室内外温度ファイルを出力する
        ''' </summary>
        ''' <param name="filePath">出力するファイルパス</param>
        ''' <param name="template">テンプレート定義</param>
        Private Sub OutputTemperatureSettingFile(filePath As String, template As Midarel.Entity.TemplateEntity)

            ' Overwrites any existing file. The header is written verbatim, then one body line is
            ' formatted from LineItem rules keyed by column index.
            Using writer As New IO.StreamWriter(filePath, False, template.Encoding)

                ' ヘッダーを出力
                writer.Write(template.GetTemplateValue(FormatAreas.Header))

                ' テーブルのフォーマットを取り出し
                Dim format = template.GetTemplateValue(FormatAreas.Body)
                ' Splitting on the opening brace gives one more piece than there are braces, so
                ' "{0},{1}" yields 3 and columns 0 to 2 are tried; a column without a LineItem is
                ' skipped.
                Dim formatCount As Integer = format.Split("{"c).Length
                Dim bodyValues As New List(Of Object)

                For col As Integer = 0 To formatCount - 1

                    ' データを整形
                    Dim setting = template.GetTemplate(FormatAreas.LineItem, col.ToString)
                    If Not setting Is Nothing Then

                        ' Only CONST, which takes the literal after the comma, and SYSTEMSETTING,
                        ' which reads the named SystemSetting property, add a value; any other
                        ' rule adds nothing for this column.
                        Dim settingValues As String() = setting.Value.Split(templateSplitChar)
                        Dim i As Integer = 0
                        If settingValues(i).StartsWith("CONST", StringComparison.InvariantCultureIgnoreCase) Then
                            i += 1
                            bodyValues.Add(settingValues(i))

                        ElseIf settingValues(i).StartsWith("SYSTEMSETTING", StringComparison.InvariantCultureIgnoreCase) Then
                            i += 1
                            bodyValues.Add(ReflectionUtils.GetPropertyValue(settingValues(i), Me.Settings.SystemSetting))

                        End If

                        ' 整形
                        If setting.IsBehave Then
                            ' bodyValues(col) addresses the value by position, so it lines up with
                            ' this column only while every earlier column added exactly one value.
                            bodyValues(col) = ManufactureParameter(setting.Behavior, bodyValues(col), setting.SubValue, False)
                        End If
                    End If
                Next

                Dim bodyFormat = template.GetTemplateValue(FormatAreas.Body)
                ' Unlike GetTableBody, this format call uses the current culture, so numbers
                ' follow the machine's decimal separator.
                writer.Write(String.Format(bodyFormat, bodyValues.ToArray))

            End Using

        End Sub

        ''' <summary>
        ''' Writes the header, one body line per indoor assigned to the server, and the footer, in
        ''' that order, overwriting any existing file.
        ''' </summary>
        Private Sub OutputExchangeTableFile(filePath As String, template As Midarel.Entity.TemplateEntity, serverNo As Integer)

            Dim serverSetting = Me.Settings.ServerSettings(serverNo)

            Using writer As New IO.StreamWriter(filePath, False, template.Encoding)

                writer.Write(GetTableHeader(template, serverNo))

                For Each indoor In Me.Settings.ZoneSetting.GetIndoorListToServer(serverNo)

                    writer.Write(GetTableBody(template, indoor))

                Next

                writer.Write(GetTableFooter(template))
            End Using

        End Sub

        ''' <summary>
        ''' Fills a base file named by the template's Source value, resolved against the application
        ''' folder, with one edit string per Value-area format entry. When the base file is missing,
        ''' nothing is written and an earlier output file stays in place.
        ''' </summary>
        Private Sub OutputXmlEditCopyFile(filePath As String, template As Midarel.Entity.TemplateEntity)

            ' xmlファイル
            Encoding = template.Encoding

            Dim rootFilePath = IO.Path.Combine(AppUtils.GetAppPath, template.GetTemplateValue(FormatAreas.Source))

            If IO.File.Exists(rootFilePath) Then

                ' The earlier output is deleted only once the base file is known to exist.
                If IO.File.Exists(filePath) Then IO.File.Delete(filePath)

                ' テンプレート読込み
                Dim baseString As String = String.Empty
                Using reader As New IO.StreamReader(rootFilePath, Encoding)
                    baseString = reader.ReadToEnd
                End Using

                ' 設定データから編集データを生成する
                Dim edits As New List(Of String)
                ' Edits are collected in the template's item order, and that order decides which
                ' {n} placeholder of the base file each edit fills.
                For Each format As Midarel.Entity.FormatEntity In GetTemplateSameType(template, FormatAreas.Value)
                    edits.Add(GetXmlEditData(template, format.Column, format.Value))
                Next

                ' テンプレートとデータからXMLファイルを生成する
                Using outstream As New IO.StreamWriter(filePath, False, template.Encoding)
                    ' The base file is used as a composite format string, so any literal brace in
                    ' it must be doubled and it may not reference more placeholders than there are
                    ' edits.
                    outstream.Write(String.Format(baseString, edits.ToArray))
                End Using

            End If
        End Sub

        ''' <summary>
        ''' Reads the base file once, then writes either one file per parent indoor whose function
        ''' file name fits this template or the single outdoor function file.
        ''' </summary>
        Private Sub OutputXmlFunctionFile(directory As String, template As Midarel.Entity.TemplateEntity)

            ' xmlファイル
            Encoding = template.Encoding

            ' テンプレートファイルパス(フルパス)
            Dim rootFilePath = IO.Path.Combine(AppUtils.GetAppPath, template.GetTemplateValue(FormatAreas.Source))

            If IO.File.Exists(rootFilePath) Then

                ' テンプレート読込み
                Dim baseString As String = String.Empty
                Using reader As New IO.StreamReader(rootFilePath, Encoding)
                    baseString = reader.ReadToEnd
                End Using

                ' Each indoor function file is formatted with that indoor passed as targetItem, so
                ' TARGET rules inside the template resolve to it.
                If template.SourceType.StartsWith("FUNCTIONINDOOR", StringComparison.InvariantCultureIgnoreCase) Then

                    ' 室内機組数分出力(更新サーバごと)
                    For Each no In GetFunctionFileList(template.FileName)

                        Dim indoor = Settings.ZoneSetting.GetIndoorSetting(no)

                        ' 親機のみ
                        If indoor.IsParent Then

                            ' 設定データから編集データを生成する
                            Dim edits As New List(Of String)
                            For Each format As Midarel.Entity.FormatEntity In GetTemplateSameType(template, FormatAreas.Value)
                                edits.Add(GetXmlEditData(template, format.Column, format.Value, indoor))
                            Next

                            ' テンプレートとデータからXMLファイルを生成する
                            Dim writeFilePath = IO.Path.Combine(directory, IndoorFunctionList.Item(no))

                            ' Parents that share a file name write the same path in turn, so the
                            ' content that remains comes from the last such parent returned by
                            ' GetFunctionFileList.
                            If (IO.File.Exists(writeFilePath)) Then

                                IO.File.Delete(writeFilePath)

                            End If

                            Using outstream As New IO.StreamWriter(writeFilePath, False, template.Encoding)
                                outstream.Write(String.Format(baseString, edits.ToArray))
                            End Using

                        End If

                    Next

                ElseIf template.SourceType.StartsWith("FUNCTIONOUTDOOR", StringComparison.InvariantCultureIgnoreCase) Then

                    ' 設定データから編集データを生成する
                    Dim edits As New List(Of String)
                    ' The outdoor file gets no target item; its rules draw on lists such as
                    ' OUTDOOR or COMMON instead.
                    For Each format As Midarel.Entity.FormatEntity In GetTemplateSameType(template, FormatAreas.Value)
                        edits.Add(GetXmlEditData(template, format.Column, format.Value))
                    Next

                    ' テンプレートとデータからXMLファイルを生成する
                    Dim writeFilePath = IO.Path.Combine(directory, FunctionFileOutdoor)

                    If (IO.File.Exists(writeFilePath)) Then

                        IO.File.Delete(writeFilePath)

                    End If


                    Using outstream As New IO.StreamWriter(writeFilePath, False, template.Encoding)
                        outstream.Write(String.Format(baseString, edits.ToArray))
                    End Using

                End If

            End If
        End Sub

        ''' <summary>
        ''' Fills a base file whose placeholders are numbered columns. The Body value holds the
        ''' column count, and each column's LineItem, keyed by its index, names where its value
        ''' comes from.
        ''' </summary>
        Private Sub OutputXmlReplaceCopyFile(filePath As String, template As Midarel.Entity.TemplateEntity)

            If Me.Settings Is Nothing = False Then

                ' xmlファイル
                Encoding = template.Encoding

                ' テンプレートファイルパス(フルパス)
                Dim rootFilePath = IO.Path.Combine(AppUtils.GetAppPath, template.GetTemplateValue(FormatAreas.Source))

                If IO.File.Exists(rootFilePath) Then

                    If IO.File.Exists(filePath) Then

                        IO.File.Delete(filePath)

                    End If

                    ' テンプレート読込み
                    Dim baseString As String = String.Empty
                    Using reader As New IO.StreamReader(rootFilePath, Encoding)
                        baseString = reader.ReadToEnd
                    End Using

                    ' 設定データから編集データを生成する
                    Dim targetColCount As Integer = Convert.ToInt32(template.GetTemplateValue(FormatAreas.Body))
                    ' Values stay as objects until String.Format renders them, so Booleans appear
                    ' as True or False and integers as plain digits.
                    Dim edits As New List(Of Object)
                    For col As Integer = 0 To targetColCount - 1

                        Dim format = template.GetTemplate(FormatAreas.LineItem, col.ToString)
                        If Not format Is Nothing Then

                            Dim formatValues As String() = format.Value.Split(templateSplitChar)
                            Dim i As Integer = 0

                            ' Rule tokens here are matched whole, not by prefix as in the
                            ' text-file writers.
                            If formatValues(i).Equals("CONST", StringComparison.InvariantCultureIgnoreCase) Then
                                i += 1
                                edits.Add(formatValues(i))

                            ElseIf formatValues(i).Equals("SYSTEM", StringComparison.InvariantCultureIgnoreCase) Then
                                ' SYSTEM rules go through GetEditDataSystemSetting, which always
                                ' reads the property name from the second token.
                                edits.Add(Me.GetEditDataSystemSetting(formatValues, i, format.SubValue))

                            ElseIf formatValues(i).Equals("SERVER", StringComparison.InvariantCultureIgnoreCase) Then
                                i += 1
                                ' The broadcast address is not stored, so it is derived from the
                                ' BACnet server's address and mask through SetNetAddress.
                                If formatValues(i).Equals("BROADCAST", StringComparison.InvariantCultureIgnoreCase) Then

                                    ' ブロードキャストアドレスは特別処理
                                    Dim ips As String = StringUtility.FixAddressString(Settings.BACnetServerSetting.IPAddress)
                                    Dim submask As String = StringUtility.FixAddressString(Settings.BACnetServerSetting.SubnetMask)
                                    Dim network As String = String.Empty
                                    Dim broadcast As String = String.Empty
                                    SetNetAddress(ips, submask, network, broadcast)

                                    edits.Add(broadcast)

                                Else
                                    ' 通常はプロパティなので、そのまま取得
                                    edits.Add(ReflectionUtils.GetPropertyValue(formatValues(i), Me.Settings.BACnetServerSetting))

                                End If

                            ElseIf formatValues(i).Equals("BACNET", StringComparison.InvariantCultureIgnoreCase) Then
                                i += 1
                                ' A default router made only of dots counts as unset and fills the
                                ' placeholder with an empty string instead of the dotted text.
                                If formatValues(i).Equals("DEFAULTROUTER", StringComparison.InvariantCultureIgnoreCase) AndAlso
                                String.IsNullOrEmpty(Settings.BACnetSetting.DefaultRouter.Replace(".", String.Empty)) = True Then

                                    edits.Add(String.Empty)

                                Else
                                    ' 通常はそのまま取得
                                    edits.Add(ReflectionUtils.GetPropertyValue(formatValues(i), Me.Settings.BACnetSetting))

                                End If


                            ElseIf formatValues(i).Equals("PARTNER", System.StringComparison.InvariantCultureIgnoreCase) Then
                                i += 1
                                ' CONTROL becomes True when at least one partner is configured.
                                If formatValues(i).Equals("CONTROL", StringComparison.InvariantCultureIgnoreCase) Then

                                    ' BACnet側はパートナー情報をPingしないため、1つ以上の相手がいればTrue
                                    edits.Add(Settings.ControlCommunicationSetting.Partners.Count > 0)

                                ElseIf formatValues(i).Equals("ADDRESS", StringComparison.InvariantCultureIgnoreCase) Then

                                    ' BACnet側はパートナー情報をPingしないため、そのまま取得する

                                    Dim partnerAddresses As String = String.Empty
                                    ' Each address is appended after a space, which leaves one
                                    ' leading space that Trim removes; with no partners the result
                                    ' is empty.
                                    For Each partner As Midarel.Entity.ControlPartnerEntity In Settings.ControlCommunicationSetting.Partners

                                        partnerAddresses = String.Format("{0} {1}", partnerAddresses, StringUtility.FixAddressString(partner.IPAddress))

                                    Next

                                    edits.Add(partnerAddresses.Trim)

                                End If

                            ElseIf formatValues(i).Equals("DIOUSE", System.StringComparison.InvariantCultureIgnoreCase) Then
                                i += 1

                                Dim isUse As Boolean = False
                                ' The token after DIOUSE must be an integer interface number; the
                                ' column is True when any digital IO interface of the first
                                ' gateway server reports that number.
                                Dim interfaceNo As Integer = Convert.ToInt32(formatValues(i))
                                For portNo As Integer = 0 To Settings.GatawayServerSettings(0).DigitalIOCount - 1

                                    If Settings.GatawayServerSettings(0).DigitalIOInterface(portNo).InterfaceNo = interfaceNo Then

                                        isUse = True
                                        Exit For

                                    End If
                                Next

                                edits.Add(isUse)

                            ElseIf formatValues(i).Equals("PRIORITY", StringComparison.InvariantCultureIgnoreCase) Then

                                edits.Add(Me.GetEditDataPrioritySetting(formatValues, i))

                            ElseIf formatValues(i).Equals("FOREIGNDEVICE", StringComparison.InvariantCultureIgnoreCase) Then

                                edits.Add(Me.GetEditDataForeignDeviceSetting(formatValues, i, format.SubValue))

                            ElseIf formatValues(i).Equals("POLLINGSYSTEM", System.StringComparison.InvariantCultureIgnoreCase) Then

                                ' Yields 1 when any SystemSetting property named in SubValue
                                ' equals 1, and 0 otherwise, including when SubValue is empty.
                                Dim isUse As Integer = 0
                                For Each returnMethod As String In format.SubValue
                                    Dim value As Integer = ReflectionUtils.GetPropertyValue(returnMethod, Settings.SystemSetting)
                                    If value = 1 Then

                                        ' いずれかのメソッドが使用されていればOK
                                        isUse = 1
                                        Exit For
                                    End If
                                Next

                                edits.Add(isUse)

                            End If

                            '整形
                            If format.IsBehave Then
                                ' The same positional rule applies: edits(col) matches this column
                                ' only if every earlier column added exactly one value.
                                edits(col) = ManufactureParameter(format.Behavior, edits(col), format.SubValue, False)
                            End If

                        End If

                    Next

                    ' テンプレートとデータからXMLファイルを生成する
                    Using outstream As New IO.StreamWriter(filePath, False, template.Encoding)
                        outstream.Write(String.Format(baseString, edits.ToArray))
                    End Using

                End If

            End If

        End Sub

        ''' <summary>
        ''' Copies the base file unchanged when the Body rule evaluates to True. The earlier output
        ''' is deleted first, so a False result leaves no output file at all.
        ''' </summary>
        Private Sub OutputCheckCopyFile(filePath As String, template As Midarel.Entity.TemplateEntity)

            If Me.Settings Is Nothing = False Then

                ' Encoding
                Encoding = template.Encoding

                Dim rootFilePath = IO.Path.Combine(AppUtils.GetAppPath, template.GetTemplateValue(FormatAreas.Source))

                If IO.File.Exists(rootFilePath) Then

                    If IO.File.Exists(filePath) Then

                        IO.File.Delete(filePath)

                    End If

                    Dim format = template.GetTemplate(FormatAreas.Body)
                    Dim formatValues As String() = format.Value.Split(templateSplitChar)
                    Dim isOutput As Boolean = False

                    If formatValues(0).Equals("CONST", System.StringComparison.InvariantCultureIgnoreCase) Then
                        ' CONST takes the second token as Boolean text such as True or False.
                        isOutput = Convert.ToBoolean(formatValues(1))
                    ElseIf formatValues(0).Equals("SYSTEM", System.StringComparison.InvariantCultureIgnoreCase) Then
                        ' The system value is compared as text with the first half of each
                        ' SubValue entry, ignoring case; the second half of the first match
                        ' decides, and with no match nothing is copied. An entry False,True copies
                        ' the file when the value renders as False.
                        Dim returnMethod = Me.GetEditDataSystemSetting(formatValues, 1, format.SubValue)

                        For Each value As String In format.SubValue
                            Dim targetValues As String() = value.Split(","c)
                            If targetValues(0).Equals(returnMethod.ToString, System.StringComparison.InvariantCultureIgnoreCase) Then
                                isOutput = Convert.ToBoolean(targetValues(1))
                                Exit For
                            End If
                        Next
                    End If

                    If isOutput Then
                        Call System.IO.File.Copy(rootFilePath, filePath, True)
                    End If

                End If

            End If

        End Sub

        ''' <summary>
        ''' Replaces named tokens in the header text wherever they occur; tokens that are absent
        ''' from the header are ignored.
        ''' </summary>
        Private Function GetTableHeader(template As Midarel.Entity.TemplateEntity, serverNo As Integer) As String

            Dim serverSetting = Settings.ServerSettings(serverNo)

            ' The COV address, transmission method and confirmed-notification settings are written
            ' through Convert.ToInt32, so they appear as integers. The event entries must exist in
            ' the defaults' Options. The two-character sequence backslash-t becomes a real tab
            ' last, so templates can carry tabs as escapes.
            Return template.GetTemplateValue(FormatAreas.Header) _
                .Replace("{Address}", StringUtility.FixAddressString(serverSetting.IPAddress)) _
                .Replace("{AssemblyProduct}", GetAssemblyProduct) _
                .Replace("{AssemblyVersion}", GetAssemblyVersion) _
                .Replace("{TemperatureUnit}", Settings.SystemSetting.TemperatureUnit.ToString) _
                .Replace("{TemperatureInterval}", Settings.SystemSetting.TemperatureInterval.ToString) _
                .Replace("{CovAddress}", Convert.ToInt32(Settings.BACnetSetting.CovAddress).ToString) _
                .Replace("{CovUnicast}", String.Format("{0}{1}{2}", Settings.BACnetSetting.CovUnicastDNET, addressSplitChar, Settings.BACnetSetting.CovUnicastAddress)) _
                .Replace("{CovTrans}", Convert.ToInt32(Settings.BACnetSetting.CovTransmissionMethod).ToString) _
                .Replace("{CovConfirmed}", Convert.ToInt32(Settings.BACnetSetting.ConfirmedCovNotification).ToString) _
                .Replace("{CovProcessID}", Settings.BACnetSetting.SubscriberProcessID.ToString) _
                .Replace("{EventAddress}", _systemDefault.Options.GetKeyValueEntity("EventAddress").Value) _
                .Replace("{EventTrans}", _systemDefault.Options.GetKeyValueEntity("EventTrans").Value) _
                .Replace("{ReceiveUdpPort}", Me.Settings.BACnetSetting.ListeningPort.ToString) _
                .Replace("{TransmitUdpPort}", Me.Settings.BACnetSetting.BroadcastPort.ToString) _
                .Replace("\t", vbTab)

        End Function

        ''' <summary>
        ''' Builds one table line for an indoor from LineItems keyed by column index, using the same
        ''' brace-count rule as the temperature file; the first token picks the source object and
        ''' the second names its property.
        ''' </summary>
        Private Function GetTableBody(template As Midarel.Entity.TemplateEntity, indoor As Midarel.Entity.IndoorSetting) As String

            Dim format = template.GetTemplateValue(FormatAreas.Body)
            Dim formatCount As Integer = format.Split("{"c).Length
            Dim bodyValues As New List(Of Object)

            For col As Integer = 0 To formatCount - 1

                ' データを整形
                Dim setting = template.GetTemplate(FormatAreas.LineItem, col.ToString)
                If Not setting Is Nothing Then

                    Dim settingValues As String() = setting.Value.Split(templateSplitChar)
                    Dim i As Integer = 0
                    If settingValues(i).StartsWith("CONST", StringComparison.InvariantCultureIgnoreCase) Then
                        i += 1
                        bodyValues.Add(settingValues(i))

                    ElseIf settingValues(i).StartsWith("OUTDOOR", StringComparison.InvariantCultureIgnoreCase) Then
                        i += 1
                        Dim value As Midarel.Entity.OutdoorSetting
                        ' A multi indoor uses the outdoor unit already connected to it; any other
                        ' indoor gets an outdoor setting assembled here from the capacity tables,
                        ' carrying the indoor's outdoor number, local serial number and model ID.
                        If indoor.IsMulti Then
                            value = Me.Settings.OutdoorSettings.GetConnectedOutdoorSetting(indoor)
                        Else
                            Dim indoorCapacity = Me.EquipmentEntity.GetIndoorCapacity(CType(indoor.ModelType, Integer), indoor.CapacityNo)
                            Dim outdoorCapacity = Me.EquipmentEntity.GetOutdoorCapacity(CType(indoor.UnitType, Integer), indoorCapacity.OutdoorNo)
                            value = New Midarel.Entity.OutdoorSetting(indoor, indoorCapacity, outdoorCapacity)
                            value.No = indoor.OutdoorUnitNo
                            value.LocalSerialNo = indoor.OutdoorLocalSerialNo
                            value.IndoorSerialNo = indoor.ModelID
                            value.ModelName = outdoorCapacity.Name
                        End If
                        bodyValues.Add(ReflectionUtils.GetPropertyValue(settingValues(i), value))

                    ElseIf settingValues(i).StartsWith("ADDRESS", StringComparison.InvariantCultureIgnoreCase) Then
                        i += 1
                        bodyValues.Add(ReflectionUtils.GetPropertyValue(settingValues(i), indoor))

                    ElseIf settingValues(i).StartsWith("HORSEPOWER", StringComparison.InvariantCultureIgnoreCase) Then
                        ' HORSEPOWER takes the capacity table value when the indoor's model and
                        ' capacity number are found; otherwise it reads the indoor property named
                        ' by the first token itself.
                        Dim capacity = Me.EquipmentEntity.GetIndoorCapacity(CType(indoor.ModelType, Integer), indoor.CapacityNo)
                        If Not capacity Is Nothing Then
                            bodyValues.Add(capacity.HorsePower)
                        Else
                            bodyValues.Add(ReflectionUtils.GetPropertyValue(settingValues(i), indoor))
                        End If

                    Else
                        ' The INDOOR prefix is optional: with it the property name is the second
                        ' token, without it the first token is the property name.
                        If settingValues(i).StartsWith("INDOOR", StringComparison.InvariantCultureIgnoreCase) Then i += 1
                        bodyValues.Add(ReflectionUtils.GetPropertyValue(settingValues(i), indoor))

                    End If

                    ' 整形
                    If setting.IsBehave Then
                        bodyValues(col) = ManufactureParameter(setting.Behavior, bodyValues(col), setting.SubValue, False)
                    End If
                End If


            Next


            Dim fmt = template.GetTemplateValue(FormatAreas.Body).Replace("\t", vbTab)
            ' Formatting with the invariant culture keeps decimal points as dots whatever the
            ' machine's regional settings.
            Return String.Format(System.Globalization.CultureInfo.InvariantCulture, fmt, bodyValues.ToArray)

        End Function

        ''' <summary>
        ''' Turns backslash-t escapes into tabs and strips every asterisk from the footer text.
        ''' </summary>
        Private Function GetTableFooter(template As Midarel.Entity.TemplateEntity) As String

            Return template.GetTemplateValue(FormatAreas.Footer) _
                .Replace("\t", vbTab) _
                .Replace("*", String.Empty)

        End Function

        ''' <summary>
        ''' Overload for rules that need no target item; TARGET rules reached through it receive
        ''' Nothing.
        ''' </summary>
        Private Function GetXmlEditData(template As Midarel.Entity.TemplateEntity, columnString As String, typeValue As String) As String

            Return GetXmlEditData(template, columnString, typeValue, Nothing)

        End Function

        ''' <summary>
        ''' xmlファイルの各機能キーに格納する値を生成します。
        ''' </summary>
        ''' <param name="template">テンプレートオブジェクト</param>
        ''' <param name="columnString">設定を記入する機能キーのタグパス</param>
        ''' <param name="typeValue">規定に従った、設定の生成規則</param>
        ''' <param name="targetItem">設定生成の対象項目(新設定,旧設定,機能ごとの設定群,旧機能ごとの設定群)</param>
        Private Function GetXmlEditData(template As Midarel.Entity.TemplateEntity, columnString As String, typeValue As String, targetItem As Object) As String

            ' Works in two stages: the first token of typeValue picks the targets, then for each
            ' target the Body text stored under columnString is formatted with one value per
            ' column and the pieces are concatenated. No targets yields an empty string, so the
            ' element vanishes from the enclosing output.
            Dim result As String = String.Empty

            ' A Static local keeps its value between calls on this instance, so MODELOBJECTID
            ' columns receive increasing numbers across all files this manager writes; with
            ' BeginObjectID 5, the first use gives 5 and the next 6.
            Static ioFunctionNo As Integer = Convert.ToInt32(_systemDefault.Options.GetKeyValueEntity("BeginObjectID").Value)

            Dim targetList As New List(Of Object)
            Dim splitValues As String() = typeValue.Split(templateSplitChar)

            ' INDOOR takes every indoor, or only parents when the second token is PARENTONLY.
            If splitValues(0).Equals("INDOOR", StringComparison.InvariantCultureIgnoreCase) Then
                ' 室内機
                Dim isParentOnly As Boolean = False
                If splitValues.Length > 1 Then
                    isParentOnly = splitValues(1).Equals("PARENTONLY", StringComparison.InvariantCultureIgnoreCase)
                End If
                For Each indoor In Me.Settings.ZoneSetting.GetIndoorList
                    If isParentOnly = False OrElse indoor.IsParent Then targetList.Add(indoor)
                Next


            ElseIf splitValues(0).Equals("OUTDOOR", StringComparison.InvariantCultureIgnoreCase) Then
                ' 室外機
                targetList.AddRange(Me.Settings.OutdoorSettings.ToArray)

            ElseIf splitValues(0).Equals("TARGET", System.StringComparison.InvariantCultureIgnoreCase) Then
                ' 繰り返し対象要素
                targetList.Add(targetItem)

            ElseIf splitValues(0).Equals("COMMON", System.StringComparison.InvariantCultureIgnoreCase) Then
                ' 共通設定は一つ
                targetList.Add(New Object)

            ElseIf splitValues(0).Equals("CHECK", StringComparison.InvariantCultureIgnoreCase) Then
                ' 使用機能の判定
                Dim isUse As Boolean = False
                ' CHECK adds a single placeholder target when the named function is used through
                ' control links (USECONTROL) or the relay board (USEDIO), so the element appears
                ' once or not at all.
                Dim functionName As IOFunctions = CType(StringUtility.GetMatchEnum(splitValues(1), GetType(IOFunctions)), IOFunctions)
                If splitValues(2).Equals("USECONTROL", StringComparison.InvariantCultureIgnoreCase) Then
                    isUse = CheckUseFunctionControl(functionName)

                ElseIf splitValues(2).Equals("USEDIO", StringComparison.InvariantCultureIgnoreCase) Then
                    isUse = CheckUseFunctionDIO(functionName)

                End If
                If isUse Then targetList.Add(New Object)

            ElseIf splitValues(0).Equals("CONTROLMODE", StringComparison.InvariantCultureIgnoreCase) Then
                ' 設定項目(targetItem)の機能を逆検索
                Dim rev As Midarel.Entity.IndoorSetting = targetItem
                ' CONTROLMODE keeps targetItem, which must be an indoor, when the Boolean property
                ' named in the second token is set on its control link mode.
                If Convert.ToBoolean(ReflectionUtils.GetPropertyValue(splitValues(1), rev.ControlLink.Mode)) Then

                    targetList.Add(targetItem)

                End If

            ElseIf splitValues(0).Equals("CONTROLLINK", StringComparison.InvariantCultureIgnoreCase) Then
                ' With SERVER, only the first link per server number for the chosen function is
                ' kept, giving one element per server; with SIGNAL, every link of that function on
                ' the server given in the fourth token is kept.
                Dim selectIoFunction As IOFunctions = CType(StringUtility.GetMatchEnum(splitValues(1), GetType(IOFunctions)), IOFunctions)
                If splitValues(2).Equals("SERVER", StringComparison.InvariantCultureIgnoreCase) Then
                    Dim indoorCountList As New List(Of Integer)
                    For Each controlLink As Midarel.Entity.ControlLinkEntity In Me.Settings.ControlCommunicationSetting.Links
                        If indoorCountList.Contains(controlLink.ServerNo) = False AndAlso controlLink.IOFunction = selectIoFunction Then
                            targetList.Add(controlLink)
                            indoorCountList.Add(controlLink.ServerNo)
                        End If
                    Next

                ElseIf splitValues(2).Equals("SIGNAL", StringComparison.InvariantCultureIgnoreCase) Then
                    Dim selectServer As Integer = Convert.ToInt32(splitValues(3))
                    For Each controlLink As Midarel.Entity.ControlLinkEntity In Me.Settings.ControlCommunicationSetting.Links
                        If controlLink.ServerNo = selectServer AndAlso controlLink.IOFunction = selectIoFunction Then
                            targetList.Add(controlLink)
                        End If
                    Next

                End If
                ' Sort uses each element's default comparison, so the targets listed must be
                ' comparable with one another.
                targetList.Sort()

            ElseIf splitValues(0).Equals("CONTROLINDOOR", StringComparison.InvariantCultureIgnoreCase) Then

                ' INTERLOCK collects the distinct active inputs of the named control collection
                ' across all indoors; OBJECT collects the indoors sharing the input passed as
                ' targetItem.
                If splitValues(2).Equals("INTERLOCK", StringComparison.InvariantCultureIgnoreCase) Then
                    targetList.AddRange(Me.GetInterlockTargetList(splitValues(1)).ToArray)

                ElseIf splitValues(2).Equals("OBJECT", StringComparison.InvariantCultureIgnoreCase) Then

                    targetList.AddRange(Me.GetSameInputIndoorList(splitValues(1), targetItem).ToArray)

                End If

            ElseIf splitValues(0).Equals("INTERFACE", StringComparison.InvariantCultureIgnoreCase) Then
                Dim ioFunction As IOFunctions = CType(StringUtility.GetMatchEnum(splitValues(1), GetType(IOFunctions)), IOFunctions)
                ' INTERFACE keeps each digital IO interface of the first gateway server that has
                ' at least one channel for the function.
                For chNo As Integer = 0 To Settings.GatawayServerSettings(0).DigitalIOCount - 1
                    Dim relay = Settings.GatawayServerSettings(0).DigitalIOInterface(chNo)
                    If relay.GetChannelList(ioFunction).Length > 0 Then
                        targetList.Add(relay)
                    End If
                Next

            ElseIf splitValues(0).Equals("BACNETSETTING", StringComparison.InvariantCultureIgnoreCase) Then
                ' The named BACnetSetting property acts as a switch: True emits the element once,
                ' False drops it.
                If Convert.ToBoolean(ReflectionUtils.GetPropertyValue(splitValues(1), Settings.BACnetSetting)) = True Then
                    ' 出力条件を満たしていれば少なくとも1件は出力
                    targetList.Add(New Object)
                End If
            End If


            ' The column count again comes from brace splitting, so "<a>{0}</a><b>{1}</b>" gives 3
            ' pieces and LineItems "column,0" to "column,2" are looked up; missing ones are
            ' skipped.
            Dim xmlElementSplitValue As String() = template.GetTemplateValue(FormatAreas.Body, columnString).Split("{"c)

            For Each target In targetList

                Dim editColumns As New List(Of Object)
                For col As Integer = 0 To xmlElementSplitValue.Length - 1

                    ' LineItem keys for XML columns are the column string, a comma and the index,
                    ' so the same index can carry different rules in different elements.
                    Dim lineItemKey As String = String.Format("{0}{1}{2}", columnString, templateSplitChar, col.ToString)
                    Dim format = template.GetTemplate(FormatAreas.LineItem, lineItemKey)

                    If Not format Is Nothing Then

                        Dim formatValues As String() = format.Value.Split(templateSplitChar)
                        Dim j As Integer = 0

                        If formatValues(j).Equals("CONST", StringComparison.InvariantCultureIgnoreCase) Then
                            j += 1
                            editColumns.Add(formatValues(j))

                        ElseIf formatValues(j).Equals("CHILDELEMENT", StringComparison.InvariantCultureIgnoreCase) Then
                            ' CHILDELEMENT recurses with this LineItem key as the new column
                            ' string and SubValue(0) as the type rule, so nested elements are
                            ' built by the same machinery; the child gets no target item.
                            editColumns.Add(GetXmlEditData(template, lineItemKey, format.SubValue(0)))

                        ElseIf formatValues(j).Equals("BASESETTING", StringComparison.InvariantCultureIgnoreCase) Then
                            editColumns.Add(Me.GetEditDataBaseSetting(formatValues, j))

                        ElseIf formatValues(j).Equals("BACNETSETTING", System.StringComparison.InvariantCultureIgnoreCase) Then
                            editColumns.Add(Me.GetEditDataBACnetSetting(formatValues, j))

                        ElseIf formatValues(j).Equals("SYSTEM", StringComparison.InvariantCultureIgnoreCase) Then
                            ' システム設定の取得
                            editColumns.Add(Me.GetEditDataSystemSetting(formatValues, j, format.SubValue))

                        ElseIf formatValues(j).Equals("PRIORITY", StringComparison.InvariantCultureIgnoreCase) Then
                            editColumns.Add(Me.GetEditDataPrioritySetting(formatValues, j))

                        ElseIf formatValues(j).Equals("INDOOR", StringComparison.InvariantCultureIgnoreCase) Then
                            j += 1

                            If formatValues(j).Equals("FUNCTIONFILE", StringComparison.InvariantCultureIgnoreCase) Then

                                ' FUNCTIONFILE returns the indoor's function file name, or an
                                ' empty string when the target is not an indoor setting.
                                editColumns.Add(GetFunctionFileName(target))

                            ElseIf formatValues(j).Equals("HORSEPOWER", StringComparison.InvariantCultureIgnoreCase) Then
                                Dim selected As Midarel.Entity.IndoorSetting = target
                                ' For a multi indoor the horsepower is summed over related multi
                                ' indoors: itself, for a child its siblings and parent, and for a
                                ' parent its children. A parent rated 2.0 with two children rated
                                ' 1.5 each yields 5.0.
                                If selected.IsMulti Then
                                    Dim masterChildList As New List(Of Midarel.Entity.IndoorSetting)
                                    For Each masterChild As Midarel.Entity.IndoorSetting In Me.Settings.ZoneSetting.GetIndoorList
                                        If masterChild.IsMulti Then
                                            If selected Is masterChild Then
                                                ' 同じ室内機
                                                masterChildList.Add(masterChild)
                                            ElseIf selected.IsParent = False AndAlso selected.ParentID = masterChild.ParentID Then
                                                ' 対象が子機で同じ親をもつ
                                                masterChildList.Add(masterChild)
                                            ElseIf selected.IsParent = False AndAlso selected.ParentID = masterChild.ModelID Then
                                                ' 対象が子機で対象の親と同じ
                                                masterChildList.Add(masterChild)
                                            ElseIf selected.IsParent AndAlso selected.ModelID = masterChild.ParentID Then
                                                ' 対象が親で自分の親である
                                                masterChildList.Add(masterChild)
                                            End If
                                        End If
                                    Next

                                    Dim power As Decimal = 0.0
                                    For Each masterChild As Midarel.Entity.IndoorSetting In masterChildList
                                        Dim indoorCapacity = Me.EquipmentEntity.GetIndoorCapacity(CType(masterChild.ModelType, Integer), masterChild.CapacityNo)
                                        power += Convert.ToDecimal(indoorCapacity.HorsePower)
                                    Next
                                    editColumns.Add(power)

                                Else
                                    Dim indoorCapacity = Me.EquipmentEntity.GetIndoorCapacity(CType(selected.ModelType, Integer), selected.CapacityNo)
                                    editColumns.Add(indoorCapacity.HorsePower)
                                End If

                            ElseIf formatValues(j).Equals("CONTROLLINK", StringComparison.InvariantCultureIgnoreCase) Then
                                ' The control collection named by the third token is read from the
                                ' indoor's control link, the entry matching targetItem is looked
                                ' up in it, and the property named by the fourth token is
                                ' returned.
                                Dim indoor As Midarel.Entity.IndoorSetting = target
                                ' 対象室内機の制御通信リンク
                                j = 2
                                ' 発報する通信の種類
                                Dim targetInputType As Midarel.Entity.ControlInputCollection = ReflectionUtils.GetPropertyValue(formatValues(j), indoor.ControlLink)
                                ' 今回の設定でセットする情報
                                j = 3
                                editColumns.Add(ReflectionUtils.GetPropertyValue(formatValues(j), targetInputType.GetEntity(targetItem)))


                            ElseIf formatValues(j).Equals("INSTANCENUMBER", StringComparison.InvariantCultureIgnoreCase) Then
                                Dim indoor As Midarel.Entity.IndoorSetting = target

                                editColumns.Add(InstanceNoBaseValue + (indoor.LocalSerialNo * InstanceNoSpanValue))

                            ElseIf formatValues(j).Equals("CUSTOMUNITTYPE", System.StringComparison.InvariantCultureIgnoreCase) Then
                                Dim indoor As Midarel.Entity.IndoorSetting = target

                                editColumns.Add(GetSelectValueFromIndoor(indoor, format.SubValue))

                            Else
                                editColumns.Add(ReflectionUtils.GetPropertyValue(formatValues(j), target))

                            End If

                        ElseIf formatValues(j).Equals("OUTDOOR", StringComparison.InvariantCultureIgnoreCase) Then
                            ' OUTDOOR FUNCTIONFILE always names the single outdoor function file;
                            ' otherwise the second token names a property of the outdoor target.
                            j = 1

                            If formatValues(j).Equals("FUNCTIONFILE", StringComparison.InvariantCultureIgnoreCase) Then
                                editColumns.Add(FunctionFileOutdoor)
                            Else
                                editColumns.Add(ReflectionUtils.GetPropertyValue(formatValues(j), target))

                            End If

                        ElseIf formatValues(j).Equals("MODELOBJECTID", StringComparison.InvariantCultureIgnoreCase) Then
                            ' Modelオブジェクト
                            editColumns.Add(ioFunctionNo)
                            ' The counter advances once per MODELOBJECTID column per target, so
                            ' two such columns in one element get consecutive numbers.
                            ioFunctionNo += 1

                        ElseIf formatValues(j).Equals("OBJECT", StringComparison.InvariantCultureIgnoreCase) Then

                            ' オブジェクト
                            j = 1
                            ' OBJECT scans the configured control objects for the kind named in
                            ' the second token, and each matching object adds one value.
                            For Each item As Midarel.Entity.ControlObjectEntity In Me.Settings.ControlCommunicationSetting.Objects

                                If formatValues(j).Equals(item.Objects.ToString, StringComparison.InvariantCultureIgnoreCase) Then

                                    j = 2

                                    If formatValues(j).Equals("EVENTS", StringComparison.InvariantCultureIgnoreCase) Then

                                        Dim sum As Integer = 0
                                        ' EVENTS and EVENTSTATE add up the Value attributes of
                                        ' every event type whose flag is set; if the enabled types
                                        ' carried values 1 and 4, the column would be 5.
                                        For Each eventType As ControlObjectEventTypes In System.Enum.GetValues(GetType(ControlObjectEventTypes))
                                            If Convert.ToBoolean(ReflectionUtils.GetPropertyValue(eventType.ToString, item.Events)) Then
                                                sum += Convert.ToInt32(ValueAttribute.GetValueAttribute(eventType))
                                            End If
                                        Next

                                        editColumns.Add(sum)


                                    ElseIf formatValues(j).Equals("EVENTSTATE", StringComparison.InvariantCultureIgnoreCase) Then

                                        Dim sum As Integer = 0
                                        For Each eventState As ControlObjectEventTypes In System.Enum.GetValues(GetType(ControlObjectEventTypes))
                                            If Convert.ToBoolean(ReflectionUtils.GetPropertyValue(eventState.ToString, item.EventState)) Then
                                                sum += Convert.ToInt32(ValueAttribute.GetValueAttribute(eventState))
                                            End If
                                        Next

                                        editColumns.Add(sum)

                                    ElseIf formatValues(j).Equals("STATUSFLAGS", StringComparison.InvariantCultureIgnoreCase) Then

                                        j = 3
                                        editColumns.Add(Convert.ToInt32(ReflectionUtils.GetPropertyValue(formatValues(j), item.StatusFlags)))

                                    ElseIf formatValues(j).Equals("LIMITENABLE", StringComparison.InvariantCultureIgnoreCase) Then

                                        Dim sum As Integer = 0
                                        ' Limit types without a Value attribute are skipped before
                                        ' their flag is read.
                                        For Each limit As ControlObjectLimitTypes In System.Enum.GetValues(GetType(ControlObjectLimitTypes))
                                            If Not ValueAttribute.GetValueAttribute(limit) Is Nothing AndAlso _
                                                Convert.ToBoolean(ReflectionUtils.GetPropertyValue(limit.ToString, item.LimitEnable)) Then

                                                sum += Convert.ToInt32(ValueAttribute.GetValueAttribute(limit))

                                            End If
                                        Next

                                        editColumns.Add(sum)

                                    Else
                                        editColumns.Add(ReflectionUtils.GetPropertyValue(formatValues(j), item))
                                        ' Any other object property is converted according to the
                                        ' format's Type.
                                        editColumns(col) = ConvertValue(editColumns(col), format.Type)
                                    End If
                                End If
                            Next

                        ElseIf formatValues(j).Equals("CONTROLLINK", System.StringComparison.InvariantCultureIgnoreCase) Then
                            j = 1

                            Dim indoor As Midarel.Entity.IndoorSetting = target
                            If formatValues(j).Equals("MODE", StringComparison.InvariantCultureIgnoreCase) Then

                                j = 2
                                If formatValues(j).Equals("MODE", StringComparison.InvariantCultureIgnoreCase) Then

                                    ' 一致したときの値を格納

                                    editColumns.Add(0)

                                    ' MODE starts the column at 0 and replaces it with the value
                                    ' half of the first SubValue entry, written as property,value,
                                    ' whose mode property is True. CONFIGURABLE instead joins the
                                    ' value halves of all true entries with commas, so entries A,1
                                    ' and B,2 both true give 1,2.
                                    For Each setting As String In format.SubValue
                                        Dim subSetting As String() = setting.Split(templateSplitChar)
                                        If Object.Equals(ReflectionUtils.GetPropertyValue(subSetting(0), indoor.ControlLink.Mode), True) Then
                                            editColumns(col) = subSetting(1)
                                            Exit For
                                        End If
                                    Next

                                ElseIf formatValues(j).Equals("CONFIGURABLE", StringComparison.InvariantCultureIgnoreCase) Then

                                    ' 複数選択可の場合"," で連結する
                                    Dim sum As New List(Of String)
                                    For Each setting As String In format.SubValue
                                        Dim subSetting As String() = setting.Split(templateSplitChar)
                                        If Object.Equals(ReflectionUtils.GetPropertyValue(subSetting(0), indoor.ControlLink.Mode), True) Then
                                            sum.Add(subSetting(1))
                                        End If

                                    Next

                                    editColumns.Add(String.Join(",", sum.ToArray))

                                Else
                                    editColumns.Add(ReflectionUtils.GetPropertyValue(formatValues(j), indoor.ControlLink.Mode))

                                End If

                            End If

                        ElseIf formatValues(j).Equals("FUNCTION", StringComparison.InvariantCultureIgnoreCase) Then
                            ' FUNCTION rules are resolved by GetEditDataIoFunction, which may
                            ' itself recurse into GetXmlEditData for nested elements.
                            Call editColumns.Add(GetEditDataIoFunction(formatValues, j, target, template, lineItemKey, format))

                        ElseIf formatValues(j).Equals("TARGETITEM", System.StringComparison.InvariantCultureIgnoreCase) Then
                            j = 1

                            If formatValues(j).Equals("GENERALSIGNAL", System.StringComparison.InvariantCultureIgnoreCase) Then

                                ' GENERALSIGNAL requires targetItem to be a control input. An
                                ' interface input reads the general signal of its channel, whose
                                ' number is one-based, and a control-link input reads it from the
                                ' link with the same number; other input types add no value.
                                Dim input As Midarel.Entity.ControlInputEntity = CType(targetItem, Midarel.Entity.ControlInputEntity)

                                Select Case input.InputType

                                    Case ControlInputTypes.Interface

                                        Dim ioInterface = Settings.GatawayServerSettings(0).DigitalIOInterface(input.InterfaceIndexNo)
                                        editColumns.Add(ioInterface.Channels(input.ChannelNo - 1).GeneralSignal)

                                    Case ControlInputTypes.ControlLink

                                        Dim linkEntity = Settings.ControlCommunicationSetting.Links.GetEntity(New Midarel.Entity.ControlLinkEntity() With {.No = input.LinkNo})
                                        editColumns.Add(linkEntity.GeneralSignal)

                                End Select

                                editColumns(col) = ConvertValue(editColumns(col), format.Type)
                            Else

                                ' Any other TARGETITEM property is read directly from targetItem.
                                editColumns.Add(ReflectionUtils.GetPropertyValue(formatValues(j), targetItem))

                            End If

                        End If

                        '整形
                        If format.IsBehave Then
                            ' Behaviour post-processing works on the positional value, so the
                            ' one-value-per-earlier-column rule applies here too.
                            editColumns(col) = ManufactureParameter(format.Behavior, editColumns(col), format.SubValue, False)
                        End If

                    End If

                Next

                ' Each target's formatted element is appended to the running result; the invariant
                ' culture keeps decimals such as summed horsepower written with a dot.
                result = String.Format("{0}{1}", result, String.Format(System.Globalization.CultureInfo.InvariantCulture, template.GetTemplateValue(FormatAreas.Body, columnString), editColumns.ToArray()))

            Next

            Return result

        End Function

        ''' <summary>
        ''' Returns the template's format entries of one area in their stored order.
        ''' </summary>
        Private Function GetTemplateSameType(template As Midarel.Entity.TemplateEntity, type As FormatAreas) As List(Of Midarel.Entity.FormatEntity)
            Dim result As New List(Of Midarel.Entity.FormatEntity)
            For Each format As Midarel.Entity.FormatEntity In template.Items
                If format.Area = type Then
                    result.Add(format)
                End If
            Next
            Return result
        End Function

        ''' <summary>
        ''' A target that is not an indoor becomes Nothing, so FUNCTIONFILE on it yields an empty
        ''' string.
        ''' </summary>
        Private Function GetFunctionFileName(item As Object) As String
            Return GetFunctionFileName(TryCast(item, Midarel.Entity.IndoorSetting))
        End Function

        Private Function GetFunctionFileName(indoor As Midarel.Entity.IndoorSetting) As String

            If indoor Is Nothing Then Return String.Empty

            ' The lookup needs the ModelID to have been present when the map was built; an unknown
            ' ID raises KeyNotFoundException.
            Return IndoorFunctionList.Item(indoor.ModelID)

        End Function

        ''' <summary>
        ''' Selects ModelIDs whose file name contains the template file name without extension, so a
        ''' template named ic_extable_multi.xml would match every ic_extable_multi_NNN.xml entry.
        ''' Children are included because they carry their parent's name, but the caller writes only
        ''' for parents.
        ''' </summary>
        Private Function GetFunctionFileList(templateFileName As String) As List(Of Integer)
            Dim baseFileName As String = IO.Path.GetFileNameWithoutExtension(templateFileName)
            Dim result As New List(Of Integer)
            For Each target In IndoorFunctionList.Keys
                If IndoorFunctionList(target).Contains(baseFileName) Then
                    result.Add(target)
                End If
            Next
            Return result
        End Function

        ''' <summary>
        ''' Assigns a function file to each indoor in two passes: parents first, in list order, then
        ''' children, which copy their parent's name.
        ''' </summary>
        Private Sub MakeFunctionList()

            _indoorFunctionList = New Dictionary(Of Integer, String)

            Dim list As List(Of Midarel.Entity.IndoorSetting) = Me.Settings.ZoneSetting.GetIndoorList

            ' 親機をもたず、あとで親機のコードを継承するもの
            Dim boundList As New List(Of Midarel.Entity.IndoorSetting)

            ' Separate counters give each category its own numbering starting at 001.
            Dim MultiNo As Integer = 0
            Dim CustomNo As Integer = 0
            Dim GeneralNo As Integer = 0

            For Each indoor As Midarel.Entity.IndoorSetting In list

                Dim fileName As String = String.Empty

                If indoor.IsParent Then

                    ' A parent reuses the file of an indoor with a smaller ModelID that has the
                    ' same multi, custom and generic flags and an equal control mode. Parents A
                    ' and B, both multi with equal modes, share ic_extable_multi_001.xml, while a
                    ' custom C gets ic_extable_custom_001.xml.
                    For Each parent As Midarel.Entity.IndoorSetting In list

                        If indoor.ModelID > parent.ModelID AndAlso
                            indoor.IsMulti = parent.IsMulti AndAlso
                            indoor.IsCustom = parent.IsCustom AndAlso
                            indoor.IsGeneric = parent.IsGeneric AndAlso
                            indoor.ControlLink.Mode.Equals(parent.ControlLink.Mode) Then

                            ' 既に登場したコード以降
                            fileName = _indoorFunctionList(parent.ModelID)
                            ' The lookup assumes indoors with smaller ModelIDs were added earlier,
                            ' so the list must be in ascending ModelID order. If the match is a
                            ' child, its entry is still empty, and a new number is taken below.
                            Exit For

                        End If

                    Next

                    If String.IsNullOrEmpty(fileName) = True Then

                        ' Select Case True picks the first true flag, so multi wins over custom
                        ' and custom over generic; an indoor with none of the flags keeps an empty
                        ' name.
                        Select Case True

                            Case indoor.IsMulti

                                MultiNo += 1
                                fileName = String.Format(FunctionFileMulti, MultiNo)

                            Case indoor.IsCustom

                                CustomNo += 1
                                fileName = String.Format(FunctionFileCustom, CustomNo)

                            Case indoor.IsGeneric

                                GeneralNo += 1
                                fileName = String.Format(FunctionFileGeneral, GeneralNo)

                        End Select

                    End If

                Else

                    ' 親機をもたないので、あとで探索して決める
                    boundList.Add(indoor)

                End If

                ' Children are added with an empty name so that the key exists, and the second
                ' pass overwrites it.
                _indoorFunctionList.Add(indoor.ModelID, fileName)

            Next

            For Each target In boundList

                For Each parent In list

                    ' A child whose ParentID matches no indoor keeps its empty name.
                    If target.ParentID = parent.ModelID Then

                        _indoorFunctionList(target.ModelID) = _indoorFunctionList(parent.ModelID)
                        Exit For

                    End If

                Next

            Next

        End Sub

        ''' <summary>
        ''' Same two-pass numbering as MakeFunctionList, except that generic indoors split into a
        ''' heat-exchange series and a general series.
        ''' </summary>
        Private Sub MakeFunctionListWithHeatExchange()

            _indoorFunctionList = New Dictionary(Of Integer, String)

            Dim list As List(Of Midarel.Entity.IndoorSetting) = Me.Settings.ZoneSetting.GetIndoorList

            ' 親機をもたず、あとで親機のコードを継承するもの
            Dim boundList As New List(Of Midarel.Entity.IndoorSetting)

            Dim MultiNo As Integer = 0
            Dim CustomNo As Integer = 0
            Dim GeneralNo As Integer = 0
            Dim HeatExchangeNo As Integer = 0

            For Each indoor As Midarel.Entity.IndoorSetting In list

                Dim fileName As String = String.Empty

                If indoor.IsParent Then

                    For Each parent As Midarel.Entity.IndoorSetting In list

                        If indoor.ModelID > parent.ModelID AndAlso
                            indoor.IsMulti = parent.IsMulti AndAlso
                            indoor.IsCustom = parent.IsCustom AndAlso
                            indoor.IsGeneric = parent.IsGeneric Then

                            ' The generic flags are already equal, so this lets every non-generic
                            ' pair through and lets a generic pair through only when both or
                            ' neither are heat-exchange models; the two generic series therefore
                            ' never share a file.
                            If indoor.IsGeneric = False OrElse parent.IsGeneric = False OrElse
                                (indoor.ModelType = ModelTypes.HeatExchange AndAlso parent.ModelType = ModelTypes.HeatExchange) OrElse
                                (Not indoor.ModelType = ModelTypes.HeatExchange AndAlso Not parent.ModelType = ModelTypes.HeatExchange) Then

                                If indoor.ControlLink.Mode.Equals(parent.ControlLink.Mode) Then

                                    ' 既に登場したコード以降
                                    fileName = _indoorFunctionList(parent.ModelID)
                                    Exit For

                                End If
                            End If

                        End If

                    Next

                    If String.IsNullOrEmpty(fileName) = True Then

                        Select Case True

                            Case indoor.IsMulti

                                MultiNo += 1
                                fileName = String.Format(FunctionFileMulti, MultiNo)

                            Case indoor.IsCustom

                                CustomNo += 1
                                fileName = String.Format(FunctionFileCustom, CustomNo)

                            Case indoor.IsGeneric

                                ' Generic heat-exchange parents take ic_extable_exchanger_NNN.xml
                                ' numbers, and other generic parents take the general series.
                                If indoor.ModelType = ModelTypes.HeatExchange Then

                                    HeatExchangeNo += 1
                                    fileName = String.Format(FunctionFileHeatExchange, HeatExchangeNo)

                                Else

                                    GeneralNo += 1
                                    fileName = String.Format(FunctionFileGeneral, GeneralNo)

                                End If
                        End Select

                    End If

                Else

                    ' 親機をもたないので、あとで探索して決める
                    boundList.Add(indoor)

                End If

                _indoorFunctionList.Add(indoor.ModelID, fileName)

            Next

            For Each target In boundList

                For Each parent In list

                    If target.ParentID = parent.ModelID Then

                        _indoorFunctionList(target.ModelID) = _indoorFunctionList(parent.ModelID)
                        Exit For

                    End If

                Next

            Next

        End Sub

        ''' <summary>
        ''' The index argument is overwritten, so the property name is always the second token, read
        ''' from the root settings object.
        ''' </summary>
        Private Function GetEditDataBaseSetting(name As String(), no As Integer) As Object

            Dim result As Object = New Object

            no = 1

            result = ReflectionUtils.GetPropertyValue(name(no), Settings)

            Return result

        End Function

        ''' <summary>
        ''' Reads the SystemSetting property named by the second token. RETURNMETHOD properties are
        ''' inverted as Booleans, and PROTOCOLSUPPORTEDBIT builds a number from bits listed in
        ''' SubValue.
        ''' </summary>
        Private Function GetEditDataSystemSetting(name As String(), no As Integer, subValue As IList(Of String)) As Object

            Dim result As Object = New Object

            no = 1
            If name(no).StartsWith("RETURNMETHOD", StringComparison.InvariantCultureIgnoreCase) Then
                ' A RETURNMETHOD value that converts to True is written as False, and a False one
                ' as True.
                result = Not Convert.ToBoolean(ReflectionUtils.GetPropertyValue(name(no), Settings.SystemSetting))

            ElseIf name(no).StartsWith("PROTOCOLSUPPORTEDBIT", StringComparison.InvariantCultureIgnoreCase) Then

                ' Each SubValue entry contributes one bit: a numeric second half is used as it
                ' stands, BINARY_VALUE is computed, and any other name reads that SystemSetting
                ' property. Each bit goes in front of the earlier ones, so bits 1, 0, 1 in entry
                ' order give 101, which base-2 parsing turns into 5.
                Dim sum As String = String.Empty
                For Each phase In subValue
                    Dim phaseValues As String() = phase.Split(templateSplitChar)
                    Dim value As Integer
                    If Integer.TryParse(phaseValues(1), value) = False Then

                        ' パラメータではないので個別処理
                        If phaseValues(1).StartsWith("BINARY_VALUE", StringComparison.InvariantCultureIgnoreCase) Then
                            ' 火災出力方式、異常時出力方式のいずれかが、印字する場合であればすべての入力のLEVELが一つでも設定されていればON
                            value = 0
                            ' BINARY_VALUE is 1 only when fire alarm or power outage uses
                            ' InstantReturn and some indoor has an input of that kind with a level
                            ' above 0; the GoTo leaves both loops at the first such input.
                            Dim fire As Boolean = Settings.SystemSetting.ReturnMethodFireAlarm = ReturnMethod.InstantReturn
                            Dim trouble As Boolean = Settings.SystemSetting.ReturnMethodPowerOutage = ReturnMethod.InstantReturn
                            If fire OrElse trouble Then

                                For Each indoor In Settings.ZoneSetting.GetIndoorList
                                    If fire Then
                                        For Each control In indoor.ControlLink.FireAlarm
                                            If control.Level > 0 Then
                                                value = 1
                                                GoTo DECIDE
                                            End If
                                        Next
                                    End If
                                    If trouble Then
                                        For Each control In indoor.ControlLink.PowerOutage
                                            If control.Level > 0 Then
                                                value = 1
                                                GoTo DECIDE
                                            End If
                                        Next
                                    End If
                                Next
                            End If
                        Else
                            value = Convert.ToInt32(ReflectionUtils.GetPropertyValue(phaseValues(1), Settings.SystemSetting))
                        End If
                    End If

DECIDE:
                    sum = String.Format("{0}{1}", value, sum)
                Next
                ' Convert.ToInt64 with base 2 accepts only the digits 0 and 1, so every bit has to
                ' come out as 0 or 1.
                result = Convert.ToInt64(sum, 2)

            Else
                result = ReflectionUtils.GetPropertyValue(name(no), Settings.SystemSetting)

            End If
            Return result

        End Function

        ''' <summary>
        ''' Finds the priority entity whose Objects equals the enum member named by the second token
        ''' and returns its Priority.
        ''' </summary>
        Private Function GetEditDataPrioritySetting(name As String(), no As Integer) As Object

            Dim result As Object = New Object

            no = 1
            Dim targetObject As Object = StringUtility.GetMatchEnum(name(no), GetType(ControlPriorityObjects))

            Dim searchEntity As New Midarel.Entity.ControlPriorityEntity() With {.Objects = DirectCast(targetObject, ControlPriorityObjects)}
            Return Settings.ControlCommunicationSetting.Priorites.GetEntity(searchEntity).Priority

        End Function

        Private Function GetEditDataForeignDeviceSetting(name As String(), no As Integer, subValue As IList(Of String)) As Object

            Dim result As Object = New Object

            no = 1
            If name(no).Equals("BBMDADDRESS", StringComparison.InvariantCultureIgnoreCase) Then

                Dim ipaddresses As String = String.Empty
                For Each device In Settings.ControlCommunicationSetting.ForeignDevices
                    ' BBMDADDRESS formats each foreign device with SubValue(0), passing address,
                    ' mask length and port as {0}, {1} and {2}, and joins the results with single
                    ' spaces.
                    Dim ipaddress = String.Format(subValue(0), device.IPAddress, StringUtility.GetSubnetMaskLength(device.SubnetMask), device.PortNo)
                    ipaddresses = String.Format("{0} {1}", ipaddresses, ipaddress)
                Next

                result = ipaddresses.Trim

            ElseIf name(no).Equals("TIMETOLIVE", StringComparison.InvariantCultureIgnoreCase) Then

                ' TIMETOLIVE uses the first device's transmission interval, or 0 when no device is
                ' configured.
                If Settings.ControlCommunicationSetting.ForeignDevices.Count > 0 Then
                    result = Settings.ControlCommunicationSetting.ForeignDevices(0).TransmissionInterval
                Else
                    result = 0
                End If

            Else

                result = ReflectionUtils.GetPropertyValue(name(no), Settings.SystemSetting)

            End If
            Return result

        End Function

        ''' <summary>
        ''' The second token names the IO function and the third the mode; some modes read a fourth
        ''' token. A mode with no match returns a bare Object.
        ''' </summary>
        Private Function GetEditDataIoFunction(name As String(), no As Integer, item As Object, template As Midarel.Entity.TemplateEntity, targetColumn As String, format As Midarel.Entity.FormatEntity) As Object

            Dim result As Object = New Object

            no = 1
            Dim targetFunction As IOFunctions = CType(StringUtility.GetMatchEnum(name(no), GetType(IOFunctions)), IOFunctions)

            no = 2
            ' USE counts the function as used when either the relay board or a control link uses
            ' it.
            If name(no).Equals("USE", StringComparison.InvariantCultureIgnoreCase) Then
                ' 制御盤からの信号、PI光リレーどちらかで使用されていればTrue
                result = CheckUseFunction(targetFunction)

            ElseIf name(no).Equals("USECONTROL", StringComparison.InvariantCultureIgnoreCase) Then
                ' 制御機器からの信号で使用されていればTrue
                result = CheckUseFunctionControl(targetFunction)

            ElseIf name(no).Equals("USEDIO", StringComparison.InvariantCultureIgnoreCase) Then
                ' PI光リレーボードで使用されていればTrue
                result = CheckUseFunctionDIO(targetFunction)

            ElseIf name(no).Equals("LINK", StringComparison.InvariantCultureIgnoreCase) Then

                no = 3
                result = ReflectionUtils.GetPropertyValue(name(no), item)

            ElseIf name(no).Equals("INPUT", StringComparison.InvariantCultureIgnoreCase) Then

                no = 3
                Dim input As Midarel.Entity.ControlInputEntity = item

                ' DEVICE gives the relay interface number for interface inputs and the link's
                ' server number for control-link inputs; OBJECT gives the channel number or the
                ' link's signal number. Other input types leave the bare Object.
                If name(no).Equals("DEVICE", StringComparison.InvariantCultureIgnoreCase) Then
                    Select Case input.InputType
                        Case ControlInputTypes.Interface
                            result = Settings.GatawayServerSettings(0).DigitalIOInterface(input.InterfaceIndexNo).InterfaceNo

                        Case ControlInputTypes.ControlLink
                            result = Settings.ControlCommunicationSetting.Links.GetEntity(New Midarel.Entity.ControlLinkEntity() With {.No = input.LinkNo}).ServerNo

                        Case Else
                    End Select

                ElseIf name(no).Equals("OBJECT", StringComparison.InvariantCultureIgnoreCase) Then

                    Select Case input.InputType

                        Case ControlInputTypes.Interface
                            result = input.ChannelNo

                        Case ControlInputTypes.ControlLink
                            result = Settings.ControlCommunicationSetting.Links.GetEntity(New Midarel.Entity.ControlLinkEntity() With {.No = input.LinkNo}).SignalNo

                        Case Else
                    End Select
                End If


            ElseIf name(no).Equals("DIO", StringComparison.InvariantCultureIgnoreCase) Then
                no = 3
                ' CHANNEL joins one fragment per channel carrying the function, formatted from
                ' SubValue(0) with the one-based channel number and the name mapped from the
                ' channel's signal logic; channels 0 and 2 matching give fragments for 1 and 3.
                If name(no).Equals("CHANNEL", StringComparison.InvariantCultureIgnoreCase) Then

                    Dim relay As Midarel.Entity.RelayInterface = item
                    Dim text As String = String.Empty
                    For col = 0 To relay.Channels.Length - 1

                        Dim singal As Midarel.Entity.Channel = relay.Channels(col)

                        ' 内容
                        If singal.IOFunction = targetFunction Then

                            Dim valueName As String = String.Empty

                            For Each sub01 In format.SubValue

                                Dim sub02 As String() = sub01.Split(templateSplitChar)
                                If sub02.Length > 1 Then
                                    ' Signal logic is matched as its integer text against the key
                                    ' half of SubValue entries; entries without a comma are passed
                                    ' over, and no match leaves the name empty.
                                    If sub02(0).Equals(Convert.ToInt32(singal.SignalLogic).ToString, StringComparison.Ordinal) Then
                                        valueName = sub02(1)
                                        Exit For
                                    End If
                                End If

                            Next

                            text &= String.Format(format.SubValue(0), col + 1, valueName)
                        End If
                    Next
                    result = text
                Else
                    result = ReflectionUtils.GetPropertyValue(name(no), item)
                End If

            ElseIf name(no).Equals("SIGNALNO", System.StringComparison.InvariantCultureIgnoreCase) Then

                Dim serverNo As Integer = DirectCast(item, Midarel.Entity.ControlLinkEntity).ServerNo
                ' SIGNALNO puts the link's server number into SubValue(0) to form a type rule, so
                ' a rule ending in SIGNAL,{0} becomes SIGNAL,2, which GetXmlEditData then resolves
                ' into the links of that server.
                result = GetXmlEditData(template, targetColumn, String.Format(format.SubValue(0), serverNo))

            ElseIf name(no).Equals("OBJECT", System.StringComparison.InvariantCultureIgnoreCase) Then
                ' 同時に発報しているオブジェクトすべて

                result = GetXmlEditData(template, targetColumn, format.SubValue(0), item)

            End If
            Return result

        End Function

        Private Function GetEditDataBACnetSetting(name As String(), no As Integer) As Object

            Dim result As Object = New Object

            no = 1

            result = ReflectionUtils.GetPropertyValue(name(no), Settings.BACnetSetting)

            Return result

        End Function

        ''' <summary>
        ''' Checks the relay board first and consults control links only when the board does not use
        ''' the function.
        ''' </summary>
        Private Function CheckUseFunction(targetIO As IOFunctions) As Boolean
            Dim result As Boolean = False
            ' PI光リレーボードで使用されているか
            result = CheckUseFunctionDIO(targetIO)

            ' 制御盤からの信号で使用されているか
            If result = False Then
                result = CheckUseFunctionControl(targetIO)
            End If
            Return result
        End Function

        ''' <summary>
        ''' Only the first gateway server's digital IO interfaces are searched; the outer Exit stops
        ''' at the first interface with a matching channel.
        ''' </summary>
        Private Function CheckUseFunctionDIO(targetIO As IOFunctions) As Boolean
            Dim result As Boolean = False

            ' PI光リレーボードで使用されているか
            For i As Integer = 0 To Settings.GatawayServerSettings(0).DigitalIOCount - 1

                Dim io As Midarel.Entity.RelayInterface = Settings.GatawayServerSettings(0).DigitalIOInterface(i)
                For Each ch In io.Channels

                    If ch.IOFunction = targetIO Then
                        result = True
                        Exit For
                    End If

                Next

                If result Then Exit For

            Next

            Return result

        End Function

        Private Function CheckUseFunctionControl(targetIO As IOFunctions) As Boolean

            Dim result As Boolean = False

            ' 制御盤からの信号で使用されているか
            For Each link In Me.Settings.ControlCommunicationSetting.Links

                If link.IOFunction = targetIO Then
                    result = True
                    Exit For
                End If

            Next

            Return result

        End Function

        ''' <summary>
        ''' Collects the distinct active inputs, meaning level not 0, of the named control
        ''' collection across all indoors.
        ''' </summary>
        Private Function GetInterlockTargetList(targetName As String) As List(Of Midarel.Entity.ControlInputEntity)

            Dim interlocks As New List(Of Midarel.Entity.ControlInputEntity)

            For Each indoor As Midarel.Entity.IndoorSetting In Me.Settings.ZoneSetting.GetIndoorList

                Dim inputs As Midarel.Entity.ControlInputCollection = ReflectionUtils.GetPropertyValue(targetName, indoor.ControlLink)
                For Each input As Midarel.Entity.ControlInputEntity In inputs
                    ' BinarySearch needs a sorted list, so the list is re-sorted after every
                    ' insert; the element's own comparison decides what counts as a duplicate.
                    If input.Level <> 0 AndAlso interlocks.BinarySearch(input) < 0 Then
                        interlocks.Add(input)
                        interlocks.Sort()
                    End If
                Next

            Next
            interlocks.Sort()

            Return interlocks

        End Function

        ''' <summary>
        ''' Returns each indoor once when its named collection holds an active input equal to the
        ''' target on input type, server, interface index, channel and link.
        ''' </summary>
        Private Function GetSameInputIndoorList(targetName As String, targetInput As Midarel.Entity.ControlInputEntity) As List(Of Midarel.Entity.IndoorSetting)

            Dim result As New List(Of Midarel.Entity.IndoorSetting)
            For Each indoor As Midarel.Entity.IndoorSetting In Me.Settings.ZoneSetting.GetIndoorList

                Dim inputs As Midarel.Entity.ControlInputCollection = ReflectionUtils.GetPropertyValue(targetName, indoor.ControlLink)
                For Each input As Midarel.Entity.ControlInputEntity In inputs

                    If Not input.Level = 0 AndAlso
                        input.InputType = targetInput.InputType AndAlso
                        input.ServerNo = targetInput.ServerNo AndAlso
                        input.InterfaceIndexNo = targetInput.InterfaceIndexNo AndAlso
                        input.ChannelNo = targetInput.ChannelNo AndAlso
                        input.LinkNo = targetInput.LinkNo Then

                        result.Add(indoor)
                        Exit For
                    End If

                Next

            Next

            Return result
        End Function

        ''' <summary>
        ''' Writes the network interface settings of one server; the values are chosen by server
        ''' type and formatted into the Body entry keyed by the server type's name.
        ''' </summary>
        Private Sub OutputInterfaceSettingFile(filePath As String, template As Midarel.Entity.TemplateEntity, serverNo As Integer)

            Dim serverSetting = Me.Settings.ServerSettings(serverNo)

            Dim ipAddress As String = serverSetting.IPAddress
            Dim subnetMask As String = serverSetting.SubnetMask
            Dim defaultGetway As String = serverSetting.DefaultGateway


            ' 共通設定からサブネット/ゲートウェイを補填する
            If String.IsNullOrEmpty(subnetMask.Replace(".", String.Empty)) AndAlso Not _systemDefault Is Nothing Then

                subnetMask = _systemDefault.DefaultNetMask

            End If
            If String.IsNullOrEmpty(defaultGetway.Replace(".", String.Empty)) AndAlso Not _systemDefault Is Nothing Then
                defaultGetway = _systemDefault.DefaultGateway
            End If


            ipAddress = StringUtility.FixAddressString(ipAddress)
            subnetMask = StringUtility.FixAddressString(subnetMask)
            defaultGetway = StringUtility.FixAddressString(defaultGetway)
            ' An asterisk octet in the gateway takes the IP octet at the same position, so *.*.*.1
            ' keeps the first three IP octets and ends in 1.
            Dim gws As String() = defaultGetway.Split(addressSplitChar)
            Dim ips As String() = ipAddress.Split(addressSplitChar)
            For col As Integer = 0 To gws.Length - 1
                ' ゲートウェイアドレスがワイルドカードの場合、IPアドレスを反映
                If String.Equals(gws(col), "*") Then gws(col) = ips(col)
            Next
            defaultGetway = String.Join(".", gws)

            Dim values As New List(Of String)
            ' The order of values decides which placeholder each fills: address, mask and gateway
            ' for the first group; address, broadcast, network, mask and gateway for the second;
            ' address, mask length and gateway for the last.
            Select Case Settings.ServerType
                Case ServerTypes.Lsv10bn11, ServerTypes.Ifbn640tl

                    values.AddRange(New String() {ipAddress, subnetMask, defaultGetway})

                Case ServerTypes.Stbn10, _
                    ServerTypes.Stbn10e, _
                    ServerTypes.Stbn10ul, _
                    ServerTypes.Lsv6e, _
                    ServerTypes.Lsv4e, _
                    ServerTypes.Stbn08e

                    Dim network As String = String.Empty
                    Dim broadcast As String = String.Empty
                    SetNetAddress(ipAddress, subnetMask, network, broadcast)
                    values.AddRange(New String() {ipAddress, broadcast, network, subnetMask, defaultGetway})

                Case ServerTypes.Stbn09ul
                    Dim subnetMaskLength As Integer = StringUtility.GetSubnetMaskLength(subnetMask)
                    values.AddRange(New String() {ipAddress, subnetMaskLength.ToString, defaultGetway})


            End Select

            Dim baseFormat = template.GetTemplate(FormatAreas.Body, Settings.ServerType.ToString)
            Dim interfaceString As String = String.Format(baseFormat.Value, values.ToArray)
            ' デフォルトゲートウェイとそれを含む文字列を消去する
            If String.IsNullOrEmpty(serverSetting.DefaultGateway.Replace(".", String.Empty)) Then
                ' When the server's own gateway is unset, the text from one character before the
                ' first SubValue(0) up to the next line feed is cut out. The test reads the stored
                ' gateway, not the one filled from the defaults, so a default gateway still has
                ' its line removed.
                Dim startIdx As Integer = interfaceString.IndexOf(baseFormat.SubValue(0))
                Dim length As Integer = interfaceString.Substring(startIdx).IndexOf(vbLf)

                interfaceString = String.Format("{0}{1}", interfaceString.Substring(0, startIdx - 1), interfaceString.Substring(startIdx + length))
            End If

            Using writer As New IO.StreamWriter(filePath, False, template.Encoding)
                writer.Write(interfaceString)
            End Using
        End Sub

        ''' <summary>
        ''' ネットワーク、ブロードキャストアドレスを生成する
        ''' </summary>
        ''' <param name="network">セットするネットワークアドレスフォーマット</param>
        ''' <param name="broadcast">セットするブロードキャストアドレスフォーマット</param>
        Private Sub SetNetAddress(ipAddress As String, subnetMask As String, ByRef network As String, ByRef broadcast As String)

            ' Works octet by octet: network is address AND mask, and broadcast is network OR the
            ' complement of the mask. An octet 10 under mask 255 gives 10 and 10; under mask 0 it
            ' gives 0 and 255. Every octet of both arguments must be 0 to 255.
            Dim addresses As String() = ipAddress.Split(addressSplitChar)
            Dim subnets As String() = subnetMask.Split(addressSplitChar)

            network = "{0}.{1}.{2}.{3}"
            broadcast = "{0}.{1}.{2}.{3}"

            For i As Integer = 0 To addresses.Length - 1

                Dim netPart As Byte = Convert.ToByte(addresses(i)) And Convert.ToByte(subnets(i))
                network = network.Replace("{" & i & "}", netPart.ToString)
                broadcast = broadcast.Replace("{" & i & "}", (netPart Or Not Convert.ToByte(subnets(i))).ToString)

            Next

        End Sub

        ''' <summary>
        ''' Applies one named transform from the template's Behavior, with parameters taken from
        ''' SubValue; reverse undoes the arithmetic transforms, and every call here passes False. An
        ''' unknown key returns the value unchanged.
        ''' </summary>
        Private Function ManufactureParameter(key As String, source As Object, subValue As IList(Of String), reverse As Boolean) As Object

            Dim result As Object = source

            ' 逆変換
            Select Case key.ToUpperInvariant
                ' Arithmetic is done in Double with SubValue(0) as the operand, so 20 with DIV and
                ' 4 gives 5.
                Case "ADD"
                    If reverse Then
                        result = Convert.ToDouble(result) - Convert.ToDouble(subValue(0))
                    Else
                        result = Convert.ToDouble(result) + Convert.ToDouble(subValue(0))
                    End If

                Case "SUB"
                    If reverse Then
                        result = Convert.ToDouble(result) + Convert.ToDouble(subValue(0))
                    Else
                        result = Convert.ToDouble(result) - Convert.ToDouble(subValue(0))
                    End If

                Case "MUL"
                    If reverse Then
                        result = Convert.ToDouble(result) / Convert.ToDouble(subValue(0))
                    Else
                        result = Convert.ToDouble(result) * Convert.ToDouble(subValue(0))
                    End If

                Case "DIV"
                    If reverse Then
                        result = Convert.ToDouble(result) * Convert.ToDouble(subValue(0))
                    Else
                        result = Convert.ToDouble(result) / Convert.ToDouble(subValue(0))
                    End If

                Case "FORMAT"
                    If reverse Then
                        Exit Select 'pass
                    Else
                        ' Dates use SubValue(0) as a date format string; other values use it as a
                        ' composite format such as {0:0.0}.
                        If TypeOf result Is Date Then
                            Dim dt As Date = Convert.ToDateTime(result)
                            result = dt.ToString(subValue(0))
                        Else
                            result = String.Format(subValue(0), result)
                        End If
                    End If

                ' SELECT maps the value's text through entries written as key,result, compared
                ' ordinally; with entries 0,OFF and 1,ON a value 1 becomes ON, and an unmatched
                ' value passes through.
                Case "SELECT"
                    If reverse Then
                        Exit Select 'pass
                    ElseIf result Is Nothing Then
                        Exit Select 'pass
                    End If
                    For Each sub1 In subValue
                        Dim sub2 As String() = sub1.Split(templateSplitChar)
                        If sub2(0).Equals(result.ToString, StringComparison.Ordinal) Then
                            result = sub2(1)
                            Exit For
                        End If
                    Next

                ' LENGTH truncates text longer than SubValue(0), so with 4, ABCDEFG becomes ABCD.
                Case "LENGTH"
                    If reverse Then
                        Exit Select 'pass
                    ElseIf result.ToString.Length <= Int32.Parse(subValue(0)) Then
                        Exit Select 'pass
                    End If
                    result = result.ToString.Substring(0, Int32.Parse(subValue(0)))

                ' NULLABLE replaces the value with SubValue(1) only when its text equals
                ' SubValue(0) exactly.
                Case "NULLABLE"
                    If reverse Then
                        Exit Select 'pass
                    ElseIf String.Equals(result.ToString, subValue(0), System.StringComparison.Ordinal) = False Then
                        Exit Select 'pass
                    End If
                    result = subValue(1)

                Case "IPADDRESS"
                    result = StringUtility.FixAddressString(result.ToString)

            End Select

            ' 桁数整形
            Select Case key.ToUpperInvariant
                ' A second SubValue entry supplies the digit count for NumberUtils.RoundJis,
                ' applied after the arithmetic; 20 DIV 3 with entry 2 passes 6.666… and 2 to it.
                Case "ADD", "SUB", "MUL", "DIV"
                    If subValue.Count > 1 Then
                        result = NumberUtils.RoundJis(Convert.ToDouble(result), Int32.Parse(subValue(1)))
                    End If
            End Select

            Return result

        End Function

        ''' <summary>
        ''' The entry assembly is preferred, and the executing assembly is the fallback for hosts
        ''' that have no entry assembly.
        ''' </summary>
        Private Function GetAssemblyProduct() As String

            Dim product As Reflection.AssemblyProductAttribute

            Dim assembly As Reflection.Assembly = AppUtils.GetEntryAssembly
            If assembly Is Nothing Then assembly = AppUtils.GetExecutingAssembly
            product = CType(System.Attribute.GetCustomAttribute(assembly, GetType(Reflection.AssemblyProductAttribute)), Reflection.AssemblyProductAttribute)

            Return product.Product

        End Function

        Private Function GetAssemblyVersion() As String

            Dim assembly As Reflection.Assembly = AppUtils.GetEntryAssembly
            If assembly Is Nothing Then assembly = AppUtils.GetExecutingAssembly

            Return assembly.GetName.Version.ToString

        End Function

    End Class

End Namespace
