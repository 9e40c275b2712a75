' Exports and imports an Excel address template, and provides the checks and lookups that turn the
' values read from it into settings. BeginExportTemplate and BeginImportTemplate run
' ExportTemplate, or the derived ImportTemplate, on a pool thread. Completion or failure reaches
' the caller only through ProcessStateChanged. The protected validators (CheckSheetSetting,
' GetCheckHeader, CheckCentralAddressColumn, CheckInputString) and the lookups (SetOutdoorSetting,
' SetIndoorSetting, ConvertValue) are there for the derived import. The import reports its steps
' through the SetProgress overloads, which share the _passProcess counter. Both events are posted
' through SynchronizingObject when one is set; otherwise they are raised on the worker thread.
Imports System.ComponentModel
Imports VALRIVIA.Framework.Util
Imports Midarel.Common.Trace
Imports Midarel.Component.Common
Imports Midarel.Component.Common.Mediator
Imports Midarel.Component.Equipment.Properties
Imports Midarel.Component.Setting.Master
Imports Midarel.Entity
Imports Midarel.SFC.Controller
Imports Midarel.SFC.Entity
Imports Midarel.SFC.Manager
Imports Midarel.SFC.Properties
Imports Midarel.SFC.Utility

Namespace Manager
    ''' <summary>
    ''' Excel親マネージャー
    ''' </summary>
    ''' <remarks>各システムのExcelマネージャーの雛形とする。
    ''' ImportTemplateおよびExportTemplateは、成功終了か、
    ''' 例外発生しかない。処理が途中で終了することはない。
    ''' </remarks>
    Public MustInherit Class AbstractExcelManager

#Region " フィールド "
        ''' <summary>
        ''' Name of the sheet that ExportTemplate adds to the saved template.
        ''' </summary>
        Private Const SettingSheet As String = "Setting"
        Protected Const SheetFormatName As String = "ImportExcel"
        ''' <summary>
        ''' The system type cell is column 0, row 0: ExportTemplate writes it and CheckSheetSetting
        ''' reads it, both through these two constants.
        ''' </summary>
        Private Const SystemTypeRow As Integer = 0
        Private Const SystemTypeColumn As Integer = 0
        ''' <summary>
        ''' Default step count that GetMaxProcess returns when a derived class does not override it.
        ''' </summary>
        Private Const CommonProcessCount As Integer = 3
        ' メッセージマネジャー
        Private _messageManager As VALRIVIA.Framework.UI.Forms.Control.MessageManager
        ' システムデフォルト
        Private _systemDefault As SystemModelDefault
        ' テンプレートコレクション
        Private _templateCollection As TemplateCollection
        ' パラメータ
        Private _parameter As Parameter
        ' 設定情報
        Protected _settings As Midarel.Entity.Settings
#End Region
#Region " プロパティ "
        ''' <summary>
        ''' メッセージマネージャー
        ''' </summary>
        ''' <remarks>派生クラスからのアクセスを共有化する</remarks>
        Protected Default ReadOnly Property [GetMessage]( _
            ByVal no As Int32) As String
            Get
                ' Default property, so derived code can fetch a message text by number with Me(no)
                ' or [GetMessage](no).
                Return _messageManager.GetMessage(no)
            End Get
        End Property
        ''' <summary>
        ''' Overload that passes format arguments with the message number; GetCheckHeader uses it to
        ''' embed one message in another, as with message 1805 taking the text of message 1836.
        ''' </summary>
        Protected Default ReadOnly Property [GetMessage]( _
           ByVal no As Int32, ByVal ParamArray array As Object()) As String
            Get
                Return _messageManager.GetMessage(no, array)
            End Get
        End Property
        ''' <summary>
        ''' システムデフォルト
        ''' </summary>
        ''' <remarks>派生クラスからのアクセスを共有化する</remarks>
        Protected ReadOnly Property SystemDefault() As SystemModelDefault
            Get
                Return _systemDefault
            End Get
        End Property
        ''' <summary>
        ''' テンプレートコレクション
        ''' </summary>
        ''' <remarks>派生クラスからのアクセスを共有化する</remarks>
        Protected ReadOnly Property TemplateCollection() As TemplateCollection
            Get
                Return _templateCollection
            End Get
        End Property
        ''' <summary>
        ''' パラメータ
        ''' </summary>
        ''' <remarks>派生クラスからのアクセスを共有化する</remarks>
        Protected ReadOnly Property Parameter() As Parameter
            Get
                Return _parameter
            End Get
        End Property
        ''' <summary>
        ''' 設定データを取得する
        ''' </summary>
        Public ReadOnly Property GetSettings() As Midarel.Entity.Settings
            Get
                Return _settings
            End Get
        End Property

#End Region
#Region " 公開インターフェース "
        ''' <summary>
        ''' 同期を取るオブジェクト
        ''' </summary>
        Public Property SynchronizingObject() As ISynchronizeInvoke
        ''' <summary>
        ''' プロセスの状態が変化した時に発生するイベントを定義する
        ''' </summary>
        Public Event ProcessStateChanged As VALRIVIA.Framework.UI.Forms.Control.ProcessStateChangedEventHandler
        ''' <summary>
        ''' プログレスが変化した時に発生するイベントを定義する
        ''' </summary>
        Public Event ProgressChanged As VALRIVIA.Framework.UI.Forms.Control.ProgressChangedEventHandler
#End Region
        ''' <summary>
        ''' Number of completed steps, raised by SetProgress and sent as the progress value; only
        ''' the SetProgress(setCount) overload resets it, so a second run on the same instance
        ''' otherwise keeps counting upward.
        ''' </summary>
        Private _passProcess As Int32
        ''' <summary>
        ''' コンストラクタ
        ''' </summary>
        ''' <param name="messageManager">メッセージマネジャー</param>
        ''' <param name="systemDefault">システムデフォルト</param>
        ''' <param name="parameter">パラメータ</param>
        ''' <remarks>テンプレートファイル名称はシステムデフォルトに設定する</remarks>
        Public Sub New(ByVal messageManager As VALRIVIA.Framework.UI.Forms.Control.MessageManager, _
                       ByVal systemDefault As SystemModelDefault, _
                       ByVal parameter As Parameter)
            Me._messageManager = messageManager
            Me._systemDefault = systemDefault
            ' テンプレートマネージャーから読み込む
            With New Midarel.Manager.TemplateManager()
                ' The template collection is loaded once, here, from the path the system default
                ' supplies, and is shared with derived classes through TemplateCollection.
                Me._templateCollection = .Load( _
                     systemDefault.GetTemplateFullPath())
            End With
            Me._parameter = parameter
        End Sub
        ''' <summary>
        ''' Excelアドレスを設定するテンプレートを生成する
        ''' </summary>
        ''' <param name="savePath">生成するテンプレート</param>
        Public Sub BeginExportTemplate(ByVal savePath As String)
            ' ExportTemplate runs on a thread-pool thread and this call returns at once. No
            ' callback is passed and EndInvoke is never called, so success or failure reaches the
            ' caller only through ProcessStateChanged.
            Dim exportMethod As _
                New ExportTemplateDelegate( _
                    AddressOf ExportTemplate)
            exportMethod. _
                BeginInvoke(savePath, Nothing, Nothing)
        End Sub
        ''' <summary>
        ''' Excelアドレスを設定するテンプレートを読み込む
        ''' </summary>
        ''' <param name="openPath">読み込むテンプレート</param>
        ''' <remarks>テンプレートを読み込み、システムデフォルトを補正する</remarks>
        Public Sub BeginImportTemplate(ByVal openPath As String)
            Dim importMethod As _
                New ImportTemplateDelegate( _
                    AddressOf ImportTemplate)
            ' The derived ImportTemplate runs on a pool thread and no result is collected, so an
            ' override has to report its own outcome through OnProcessStateChange.
            importMethod. _
                BeginInvoke(openPath, Nothing, Nothing)
        End Sub

        ''' <summary>
        ''' 非同期でシート名を設定したテンプレートを生成する
        ''' </summary>
        Private Delegate Sub ExportTemplateDelegate(ByVal savePath As String)
        ''' <summary>
        ''' 非同期でテンプレートからデフォルトデータを作成する
        ''' </summary>
        Private Delegate Sub ImportTemplateDelegate(ByVal openPath As String)
        ''' <summary>
        ''' Excelアドレスを設定するテンプレートを生成する
        ''' </summary>
        ''' <param name="savePath">生成するテンプレート</param>
        Public Sub ExportTemplate(ByVal savePath As String)
            ' Builds the template from the address workbook: every sheet except the address sheet
            ' is removed, a Setting sheet is added and the system type is written before saving to
            ' savePath.
            Try
                Using excel As ExcelController = New ExcelController()
                    excel.Load(_systemDefault.GetAddressFullPath())
                    ' Names are collected first and deleted in a second loop, because deleting
                    ' inside the index loop would shift the remaining sheets and the range of i.
                    Dim sheets As List(Of String) = New List(Of String)
                    Dim maxSheet As Integer = excel.MaxSheets - 1
                    For i As Integer = 0 To maxSheet
                        excel.Sheet = i
                        If excel.Sheet.ToString() <> _systemDefault.AddressSheetName Then
                            sheets.Add(excel.Sheet.ToString())
                        End If
                    Next
                    For Each sheet As String In sheets
                        excel.DeleteSheet(sheet)
                    Next
                    excel.AddSheet(SettingSheet, True)
                    ' Stores the system type as its enum member name in the cell at column 0, row
                    ' 0.
                    excel.SetValue(SystemTypeColumn, SystemTypeRow, _systemDefault.SystemType.ToString())
                    excel.Save(savePath)
                End Using

                ' Finished is reported only after Save has returned and the Using block has
                ' disposed the workbook.
                Me.OnProcessStateChange(VALRIVIA.Framework.UI.Forms.Control.ProcessState.Finished)

            Catch ex As Exception
                ' A failure on the pool thread, such as a save path that cannot be written, is
                ' passed on as an exception object, as the imports do.
                Me.OnProcessStateChange(VALRIVIA.Framework.UI.Forms.Control.ProcessState.Cancelled, ex)

            End Try
        End Sub
        ''' <summary>
        ''' Excelアドレスを設定するテンプレートを読み込む
        ''' </summary>
        ''' <param name="openPath">読み込むテンプレート</param>
        ''' <remarks>テンプレートを読み込み、システムデフォルトを補正する</remarks>
        Public MustOverride Sub ImportTemplate(ByVal openPath As String)
        ''' <summary>
        ''' テンプレートを読み込んだ後のシート設定について検証する
        ''' </summary>
        Protected Sub CheckSheetSetting(ByVal excel As ExcelController)
            ' Each failure here throws message 1801: a missing address sheet, an empty type cell,
            ' or a type list that matches neither accepted code.
            If Not excel.ExistsSheet(_systemDefault.AddressSheetName) Then
                Throw New ApplicationException([GetMessage](1801))
            End If
            excel.Sheet = _systemDefault.AddressSheetName
            Dim value As Object = excel.GetValue(SystemTypeColumn, SystemTypeRow)
            If value Is Nothing Then
                Throw New ApplicationException([GetMessage](1801))
            End If
            ' The cell may hold several codes separated by commas. The template is accepted if any
            ' entry equals the numeric SystemType or, failing that, the combined system and server
            ' type from SettingUtility; for example, cell "3,12" with SystemType 3 passes on the
            ' first test.
            Dim systemNames() As String = value.ToString().Split(","c)
            ' 外気処理対応
            If Array.IndexOf(systemNames, CInt(_systemDefault.SystemType).ToString()) < 0 Then
                If Array.IndexOf(systemNames, SettingUtility.GetSystemServerType(_systemDefault.SystemType, _systemDefault.ServerType).ToString()) < 0 Then
                    Throw New ApplicationException([GetMessage](1801))
                End If
            End If
        End Sub
        ''' <summary>
        ''' テンプレートを読み込んだ後のヘッダーについて検証する
        ''' </summary>
        Protected Sub GetCheckHeader(ByVal excel As ExcelController, _
                                     ByVal setting As Midarel.Entity.Settings, _
                                     ByVal template As TemplateEntity)
            ' Posts the message without counting a step; the call at the end of the method counts
            ' exactly one step for the whole header.
            SetProgress([GetMessage](107))
            ' The header row number comes from the template's Header value, with "-1" as the
            ' fallback when none is set.
            Dim headerRow As Integer = _
                CInt(template.GetTemplateValue(FormatAreas.Header, "-1"))
            ' Only Header formats that carry a column number are read; an empty cell is skipped
            ' and leaves the setting unchanged.
            For Each format As FormatEntity In template.Items
                If format.Area = FormatAreas.Header AndAlso _
                   Not String.IsNullOrEmpty(format.Column) Then
                    Dim column As Integer = CInt(format.Column)
                    Dim value As Object = _
                        excel.GetValue(column, headerRow)
                    If value IsNot Nothing Then
                        ' A format Value has the form "kind,field": "system,buildingname" splits
                        ' into key "system" and subkey(1) "buildingname". A comma at position 0
                        ' does not trigger the split.
                        Dim key As String = format.Value
                        Dim subkey() As String = Nothing
                        If key.IndexOf(",") > 0 Then
                            subkey = key.Split(","c)
                            key = subkey(0)
                        End If
                        Select Case key.ToLowerInvariant()
                            Case "system"
                                ' Field names are compared without regard to case; an unrecognised
                                ' field is ignored.
                                Dim lower As String = subkey(1).ToLowerInvariant()
                                Select Case lower
                                    Case "buildingname"
                                        ' 建物名称
                                        Dim buildingName As String = value.ToString()
                                        ' チェック
                                        Dim errorNo = CheckInputString(buildingName, format)
                                        ' CheckInputString returns a message number, or 0 on
                                        ' success; a nonzero number becomes the thrown message,
                                        ' with the text of message 1803 passed as its argument.
                                        If errorNo > 0 Then
                                            Throw New ApplicationException([GetMessage](errorNo, [GetMessage](1803)))
                                        End If
                                        ' 設定を更新する
                                        setting.SystemSetting.BuildingName = buildingName
                                    Case "controllerno"
                                        ' コントローラー数
                                        Dim _controllerNo As Int32 = 0
                                        ' Non-numeric text and values outside 1 to 5 throw the
                                        ' same message: "3" is stored as ControllerNoTypes value
                                        ' 3, while "0" or "6" throw.
                                        If Not Int32.TryParse(value.ToString(), _controllerNo) Then
                                            Throw New ApplicationException([GetMessage](1805, [GetMessage](1836)))
                                        End If
                                        If _controllerNo < 1 OrElse _
                                            5 < _controllerNo Then
                                            Throw New ApplicationException([GetMessage](1805, [GetMessage](1836)))
                                        End If
                                        ' 設定を更新する
                                        setting.SystemSetting.ControllerNo = CType(_controllerNo, ControllerNoTypes)
                                End Select
                            Case "ipaddress"
                                ' IPアドレス
                                Dim ipAddress As String = value.ToString()
                                Dim pattern As String = "\d{1,3}\.\d{1,3}\.\d{1,3}\.\d{1,3}"
                                Dim regex As New System.Text.RegularExpressions.Regex(pattern)
                                Dim parsedAddress As System.Net.IPAddress = Nothing
                                If Not regex.IsMatch(ipAddress) OrElse _
                                   Not System.Net.IPAddress.TryParse(ipAddress, parsedAddress) Then
                                    Throw New ApplicationException([GetMessage](1804))
                                End If
                                ' Validation runs before the subkey is read, so an invalid address
                                ' throws even when the subkey is neither "compliant" nor "bacnet";
                                ' a valid address with such a subkey is dropped.
                                Dim lower As String = subkey(1).ToLowerInvariant()
                                Select Case lower
                                    Case "compliant"
                                        setting.CompliantSetting.IPAddress = ipAddress
                                    Case "bacnet"
                                        setting.BACnetServerSetting.IPAddress = ipAddress
                                End Select
                        End Select
                    End If
                End If
            Next
            ' Counts the single step for the whole header.
            SetProgress()
        End Sub
        ''' <summary>
        ''' 中央アドレスに列が存在しているかチェックする
        ''' </summary>
        Protected Function CheckCentralAddressColumn(ByVal excel As ExcelController, _
                                                     ByVal template As TemplateEntity, _
                                                     ByVal startRow As Integer, _
                                                     ByVal maxRow As Integer, _
                                                     ByVal startColumn As Integer, _
                                                     ByVal maxColumn As Integer) As Boolean
            ' -1 means the template has no item named "centraladdress"; in that case the method
            ' returns False without reading the sheet.
            Dim centralColumn As Integer = -1
            For i As Integer = 0 To maxColumn - 1
                ' Template items are looked up by the keys 0 to maxColumn - 1; the first whose
                ' Value is "centraladdress", in any case, supplies the column offset.
                Dim format As FormatEntity = template.GetTemplate(FormatAreas.Item, i.ToString)
                If format.Value.ToLowerInvariant() = "centraladdress" Then
                    ' If Column is not a number, TryParse sets centralColumn to 0, so the scan
                    ' below uses offset 0.
                    Integer.TryParse(format.Column, centralColumn)
                    Exit For
                End If
            Next
            If centralColumn < 0 Then
                Return False
            End If

            ' maxRow is a row count, not a last index: startRow 5 with maxRow 3 reads rows 5, 6
            ' and 7 at column startColumn + centralColumn, and returns True at the first non-empty
            ' cell.
            For i As Integer = startRow To startRow + maxRow - 1
                Dim value As Object = excel.GetValue(startColumn + centralColumn, i)
                If value IsNot Nothing AndAlso Not String.IsNullOrEmpty(value.ToString) Then
                    Return True
                End If
            Next
            Return False
        End Function
        ''' <summary>
        ''' 接続アドレスのフォーマットが正しいかをチェックする
        ''' </summary>
        ''' <param name="address">ユニット-接続アドレスと考えられる文字列</param>
        Protected Function CheckInterfaceAddress(ByVal address As String) As Boolean
            ' Anchored pattern of two digit runs joined by one hyphen: "1-23" passes, while "1-",
            ' "a-1" and "1-2-3" fail.
            Dim interfacePattern As String = "^(\d+)-(\d+)$"
            Dim regex As New System.Text.RegularExpressions.Regex(interfacePattern)

            If Not regex.Match(address).Success Then
                Return False
            Else
                Return True
            End If
        End Function

        ''' <summary>
        ''' チェック文字列を検証する
        ''' </summary>
        Protected Function CheckInputString(ByVal checkName As String, ByVal format As FormatEntity) As Integer
            ' The checks run in this order, so only the first failure's message number is
            ' returned; a name that passes them all returns 0.
            Dim checkNameBytes As Integer = System.Text.Encoding.UTF8.GetByteCount(checkName)
            ' The limit counts UTF-8 bytes, not characters: with SubValue(0) = "20", ten Japanese
            ' kana take 30 bytes and return 1802. A format with no SubValue skips the length
            ' check.
            If 1 <= format.SubValue.Count AndAlso _
                CInt(format.SubValue(0)) < checkNameBytes Then
                Return 1802
            ElseIf StringUtility.HasExclusionCharacter(SystemDefault.ExclusionString, checkName, SystemDefault.SystemType) Then
                Return 208
            ElseIf String.IsNullOrEmpty(checkName.Trim()) Then
                Return 238
            End If
            Return 0
        End Function

        ''' <summary>
        ''' 室外機の設定を行う
        ''' </summary>
        Protected Function SetOutdoorSetting(ByVal outdoor As OutdoorSetting) As Boolean
            ' A Static local in an instance method keeps one dictionary per manager instance for
            ' its lifetime. Each combined model name is therefore searched in the equipment data
            ' only until it has been cached.
            Static outdoorMap As New Dictionary(Of String, OutdoorSetting)
            Dim _outdoor As New OutdoorSetting() With {.CombinatedModel = outdoor.CombinatedModel}
            Dim isFind As Boolean = False
            ' A cache hit copies the saved model name, capacity and unit type without repeating
            ' the connectability check; only entries that passed that check are ever added.
            If outdoorMap.ContainsKey(_outdoor.CombinatedModel) Then
                Dim _saved As OutdoorSetting = outdoorMap.Item(_outdoor.CombinatedModel)
                outdoor.ModelName = _saved.ModelName
                outdoor.CapacityNo = _saved.CapacityNo
                outdoor.UnitType = _saved.UnitType
                isFind = True
            Else
                ' Capacities are matched by exact, case-sensitive name, and the first match ends
                ' both loops.
                For Each model As OutdoorModel In Parameter.EquipmentEntity.Outdoor
                    For Each capacity As OutdoorCapacity In model.Capacity
                        If capacity.Name.Equals(_outdoor.CombinatedModel, StringComparison.Ordinal) Then
                            _outdoor.ModelName = capacity.Name
                            _outdoor.CapacityNo = capacity.No
                            _outdoor.UnitType = capacity.UnitType
                            ' A multi-unit outdoor model whose unit type is not connectable
                            ' returns False without being cached, so a later call with the same
                            ' name searches again.
                            If _outdoor.IsMulti Then
                                If Not SystemDefault.ConnectableOutdoorUnit.Contains(capacity.UnitType) Then
                                    Return False
                                End If
                            End If
                            outdoorMap.Add(_outdoor.CombinatedModel, _outdoor)
                            outdoor.ModelName = _outdoor.ModelName
                            outdoor.CapacityNo = _outdoor.CapacityNo
                            outdoor.UnitType = _outdoor.UnitType
                            isFind = True
                            Exit For
                        End If
                    Next
                    If isFind Then
                        Exit For
                    End If
                Next
            End If
            Return isFind
        End Function

        ''' <summary>
        ''' 室内機の設定を行う
        ''' </summary>
        Protected Function SetIndoorSetting(ByVal indoor As IndoorSetting, _
                                            ByRef outdoorUnitNo As Integer) As Boolean
            ' Per-instance cache as in SetOutdoorSetting, keyed by indoor model name; each entry
            ' also holds the outdoor unit number that is returned through outdoorUnitNo.
            Static indoorMap As New Dictionary(Of String, IndoorSetting)
            Dim _indoor As New IndoorSetting() With {.ModelName = indoor.ModelName}
            Dim isFind As Boolean = False
            If indoorMap.ContainsKey(_indoor.ModelName) Then
                Dim _saved As IndoorSetting = indoorMap.Item(_indoor.ModelName)
                indoor.ModelType = _saved.ModelType
                indoor.CapacityNo = _saved.CapacityNo
                indoor.UnitType = _saved.UnitType
                outdoorUnitNo = _saved.OutdoorUnitNo
                isFind = True
            Else
                For Each model As IndoorModel In Parameter.EquipmentEntity.Indoor
                    For Each capacity As IndoorCapacity In model.Capacity
                        If capacity.Name.Equals(_indoor.ModelName, StringComparison.Ordinal) Then
                            ' Walks the UnitTypes members in enum order and takes the first that
                            ' is connectable and whose bits are all set in capacity.UnitType. With
                            ' capacity.UnitType 6 (bits 2 and 4), a member valued 2 passes, since
                            ' 6 And 2 = 2.
                            For Each unitType As UnitTypes In [Enum].GetValues(GetType(UnitTypes))
                                If SystemDefault.ConnectableIndoorUnit.Contains(unitType) AndAlso _
                                    (capacity.UnitType And unitType) = unitType Then
                                    ' If the model type is not connectable, the loop ends without
                                    ' storing anything.
                                    If Not SystemDefault.ConnectableIndoorModel.Contains(CType(model.No, ModelTypes)) Then
                                        Exit For
                                    End If
                                    _indoor.ModelType = CType(model.No, ModelTypes)
                                    _indoor.CapacityNo = capacity.No
                                    _indoor.UnitType = unitType
                                    _indoor.OutdoorUnitNo = capacity.OutdoorNo
                                    indoorMap.Add(_indoor.ModelName, _indoor)
                                    indoor.ModelType = _indoor.ModelType
                                    indoor.CapacityNo = _indoor.CapacityNo
                                    indoor.UnitType = _indoor.UnitType
                                    outdoorUnitNo = _indoor.OutdoorUnitNo
                                    Exit For
                                End If
                            Next
                            ' isFind becomes True for any name match, even when no unit type was
                            ' accepted; in that case indoor and outdoorUnitNo keep their previous
                            ' values and nothing is cached.
                            isFind = True
                            Exit For
                        End If
                    Next
                    If isFind Then
                        Exit For
                    End If
                Next
            End If
            Return isFind
        End Function

        ''' <summary>
        ''' テンプレート情報に基づき文字列を型変換する
        ''' </summary>
        Protected Function ConvertValue(ByVal parameter As String, _
                                        ByVal type As String) As Object
            ' A type may carry a condition after a comma: "integer,hex" gives type "integer" and
            ' condition "hex", and any parts after the second comma are ignored.
            Dim condition As String = String.Empty
            If type.IndexOf(","c) >= 0 Then
                Dim subTypes() As String = type.Split(","c)
                type = subTypes(0)
                condition = subTypes(1)
            End If
            Return ConvertValue(parameter, type, condition)
        End Function
        ''' <summary>
        ''' テンプレート情報に基づき文字列を型変換する
        ''' </summary>
        Private Function ConvertValue(ByVal parameter As String, _
                                      ByVal type As String, _
                                      ByVal condition As String) As Object
            ' Unparsable text yields the type's default (False, 0, 0.0 or DateTime.MinValue),
            ' because TryParse sets its result that way on failure; an unknown type name returns
            ' Nothing.
            Dim value As Object = Nothing
            Select Case type.ToLowerInvariant()
                Case "boolean"
                    Dim boolValue As Boolean = False
                    Boolean.TryParse(parameter, boolValue)
                    value = boolValue
                Case "integer"
                    ' 条件指示があり、HEX考慮が必要である
                    If condition.ToLowerInvariant().Equals("hex") Then
                        value = NumberUtils.HexStringToInteger(parameter)
                    Else
                        Dim intValue As Integer = 0
                        Integer.TryParse(parameter, intValue)
                        value = intValue
                    End If
                Case "long"
                    Dim longValue As Long = 0
                    Long.TryParse(parameter, longValue)
                    value = longValue
                Case "double"
                    Dim doubleValue As Double = 0.0
                    Double.TryParse(parameter, doubleValue)
                    value = doubleValue
                Case "datetime"
                    Dim dateValue As DateTime = DateTime.MinValue
                    DateTime.TryParse(parameter, dateValue)
                    value = dateValue
                Case "string"
                    value = parameter
            End Select
            Return value
        End Function


        ''' <summary>
        ''' 最大実行数
        ''' </summary>
        ''' <remarks>概算であれば構わないが、実測することが望ましい</remarks>
        Public Overridable Function GetMaxProcess() As Integer
            ' Derived classes override this to return their own step total.
            Return CommonProcessCount
        End Function

        ''' <summary>
        ''' プログレス状態を更新する（既定値）
        ''' </summary>
        Protected Sub SetProgress()
            ' Adds one step and sends an empty message, whereas SetProgress(message) sends text
            ' without counting.
            SetProgress(String.Empty, True)
        End Sub

        ''' <summary>
        ''' プログレス状態を更新する
        ''' </summary>
        ''' <param name="message">通知文字列</param>
        Protected Sub SetProgress(ByVal message As String)
            SetProgress(message, False)
        End Sub

        ''' <summary>
        ''' プログレス状態を更新する
        ''' </summary>
        ''' <param name="message">通知文字列</param>
        ''' <param name="countUp">処理カウントを加算するならTrue</param>
        Protected Sub SetProgress(ByVal message As String, ByVal countUp As Boolean)
            If countUp Then
                _passProcess += 1
            End If
            ' OnProgressChange receives the count of completed steps as its percentage argument.
            OnProgressChange(_passProcess, message)
        End Sub

        ''' <summary>
        ''' プログレス状態を更新する（直接指定）
        ''' </summary>
        ''' <param name="setCount">設定する処理カウント</param>
        ''' <param name="message">通知文字列</param>
        Protected Sub SetProgress(ByVal setCount As Integer, Optional ByVal message As String = "")
            ' Overwrites the counter; this is the only way to reset it between runs.
            _passProcess = setCount
            OnProgressChange(_passProcess, message)
        End Sub

#Region " OnStatusChange, OnProgressChange "
        ''' <summary>
        ''' プロセスの状態が変化した時に発生するイベントを発生させる
        ''' </summary>
        Protected Overridable Sub OnProcessStateChange( _
            ByVal state As VALRIVIA.Framework.UI.Forms.Control.ProcessState)
            OnProcessStateChange(state, String.Empty)
        End Sub
        ''' <summary>
        ''' プロセスの状態が変化した時に発生するイベントを発生させる
        ''' </summary>
        Protected Overridable Sub OnProcessStateChange( _
            ByVal state As VALRIVIA.Framework.UI.Forms.Control.ProcessState, _
            ByVal message As String)
            OnProcessStateChange(New VALRIVIA.Framework.UI.Forms.Control.ProcessStateChangedEventArgs(state, message))
        End Sub
        ''' <summary>
        ''' プロセスの状態が変化した時に発生するイベントを発生させる
        ''' </summary>
        Protected Overridable Sub OnProcessStateChange( _
            ByVal state As VALRIVIA.Framework.UI.Forms.Control.ProcessState, _
            ByVal ex As Exception)
            OnProcessStateChange(New VALRIVIA.Framework.UI.Forms.Control.ProcessStateChangedEventArgs(state, ex))
        End Sub
        ''' <summary>
        ''' プロセスの状態が変化した時に発生するイベントを発生させる
        ''' </summary>
        Protected Overridable Sub OnProcessStateChange( _
            ByVal state As VALRIVIA.Framework.UI.Forms.Control.ProcessState, _
            ByVal message As String, _
            ByVal ex As Exception)
            OnProcessStateChange(New VALRIVIA.Framework.UI.Forms.Control.ProcessStateChangedEventArgs(state, message, ex))
        End Sub
        ''' <summary>
        ''' プロセスの状態が変化した時に発生するイベントを発生させる
        ''' </summary>
        Protected Overridable Sub OnProcessStateChange( _
            ByVal e As VALRIVIA.Framework.UI.Forms.Control.ProcessStateChangedEventArgs)
            ' ProcessStateChangedEvent is the backing delegate that VB generates for the event;
            ' when it is Nothing, no handler is attached and nothing is posted.
            If Not ProcessStateChangedEvent Is Nothing Then
                If Me.SynchronizingObject IsNot Nothing Then
                    ' BeginInvoke posts the handlers to the synchronizing object's thread, such as
                    ' a form's UI thread, without waiting, so the worker continues at once; with
                    ' no synchronizing object, handlers run on the worker thread.
                    Me.SynchronizingObject.BeginInvoke(ProcessStateChangedEvent, New Object() {Me, e})
                Else
                    RaiseEvent ProcessStateChanged(Me, e)
                End If
            End If
        End Sub
        ''' <summary>
        ''' プログレスが変化した時に発生するイベントを発生させる
        ''' </summary>
        Protected Overridable Sub OnProgressChange( _
            ByVal percentage As Integer)
            OnProgressChange(percentage, String.Empty)
        End Sub
        ''' <summary>
        ''' プログレスが変化した時に発生するイベントを発生させる
        ''' </summary>
        Protected Overridable Sub OnProgressChange( _
             ByVal percentage As Integer, _
             ByVal message As String)
            OnProgressChange(New VALRIVIA.Framework.UI.Forms.Control.ProgressChangedEventArgs(percentage, message))
        End Sub
        ''' <summary>
        ''' プログレスが変化した時に発生するイベントを発生させる
        ''' </summary>
        Protected Overridable Sub OnProgressChange( _
            ByVal e As VALRIVIA.Framework.UI.Forms.Control.ProgressChangedEventArgs)
            If Not ProgressChangedEvent Is Nothing Then
                If Me.SynchronizingObject IsNot Nothing Then
                    ' Marshalled in the same way as ProcessStateChanged.
                    Me.SynchronizingObject.BeginInvoke(ProgressChangedEvent, New Object() {Me, e})
                Else
                    RaiseEvent ProgressChanged(Me, e)
                End If
            End If
        End Sub
#End Region
    End Class
End Namespace
