' Reads a BACnet configuration workbook into a fresh Settings object and checks it row by row.
' ImportTemplate loads the system settings, opens the workbook, checks the sheet setup, loads the
' server settings and the header, then hands the detail area to GetCheckBody. GetCheckBody builds
' one IndoorSetting per data row and either creates an OutdoorSetting or shares an existing one
' per interface and line address. It then runs cross-row checks on parent and child groups and on
' the outdoor units. Every failure surfaces as an ApplicationException, which ImportTemplate turns
' into an Errored process state, and _settings is replaced only after the whole import succeeds.
Option Explicit On
Option Strict On
Imports Midarel.SFC.Manager
Imports VALRIVIA.Framework.Collections
Imports VALRIVIA.Framework.Util
Imports Midarel.SFC.Entity
Imports Midarel.SFC.Controller
Imports Midarel.SFC.Utility
Imports Midarel.Entity

Namespace Manager
''' <summary>
''' Excel import manager for BACnet servers; the row limit it uses depends on the server type held
''' in SystemDefault.
''' </summary>
Public Class BACnetExcelManager
    Inherits AbstractExcelManager
#Region "Field"
    '------------------------------------------------------
    'Maximum
    '------------------------------------------------------
    Private Const MaxRowBac As Integer = 128
    ''' <summary>
    ''' Row and unit-number limit used only when the server type is Ifbn640tl; every other server
    ''' type uses MaxRowBac.
    ''' </summary>
    Private Const MaxRowBnif As Integer = 64

    ''' <summary>
    ''' Upper bound on outdoor units sharing one server and interface; the count is taken after the
    ''' new unit is added, so the 25th unit on an interface fails.
    ''' </summary>
    Private Const MaxLineOutdoorBac As Integer = 24
    ''' <summary>
    ''' Upper bound on indoor units per server and interface; it is also the highest accepted
    ''' central address and model number.
    ''' </summary>
    Private Const MaxLineIndoorBac As Integer = 64
    Private Const MaxIoInputChannelBac As Integer = 8


    '------------------------------------------------------
    'Minimum
    '------------------------------------------------------
    Private Const LineAddressMinimum As Integer = 0
    ''' <summary>
    ''' Line-address range for indoor models that are neither multi, custom nor generic; the minimum
    ''' is also the lowest accepted central address, so 0 is allowed there.
    ''' </summary>
    Private Const LineAddressMaximum As Integer = 32

    ''' <summary>
    ''' Line-address range for multi models: 1 to 28, so 29 is rejected.
    ''' </summary>
    Private Const MultiLineAddressMinimum As Integer = 1
    Private Const MultiLineAddressMaximum As Integer = 28

    ''' <summary>
    ''' Line-address range for custom models: 1 to 30.
    ''' </summary>
    Private Const CustomLineAddressMinimum As Integer = 1
    Private Const CustomLineAddressMaximum As Integer = 30

    ''' <summary>
    ''' Generic models accept only line address 31, because the minimum and maximum are equal.
    ''' </summary>
    Private Const OtherLineAddressMinimum As Integer = 31
    Private Const OtherLineAddressMaximum As Integer = 31

#End Region

#Region "Property"
    ''' <summary>
    ''' Number of detail rows scanned and the highest accepted unit No: 64 for Ifbn640tl and 128
    ''' otherwise. It also drives GetMaxProcess, so the progress total matches the row loop.
    ''' </summary>
    Protected ReadOnly Property MaxRow() As Integer
        Get
            If Me.SystemDefault.ServerType = ServerTypes.Ifbn640tl Then
                Return MaxRowBnif
            Else
                Return MaxRowBac
            End If
        End Get
    End Property

#End Region

#Region "Constructor"
    ''' <summary>コンストラクター</summary>
    Public Sub New(ByVal messageManager As VALRIVIA.Framework.UI.Forms.Control.MessageManager _
               , ByVal systemDefault As SystemModelDefault _
               , ByVal paramater As Parameter)
        ' All state (messages, system defaults, parameters) is kept by the base class; this class
        ' adds no fields of its own.
        MyBase.New(messageManager, systemDefault, paramater)

    End Sub

#End Region


#Region "Import"
    ''' <summary>
    ''' Runs the whole import. Errors are not rethrown: every outcome is reported through
    ''' OnProcessStateChange, so callers must watch the process state rather than catch exceptions.
    ''' </summary>
    Public Overrides Sub ImportTemplate(ByVal openPath As String)


        ' ApplicationException carries a message meant for display, so only its text is reported.
        ' Any other exception is passed whole to the Errored state.
        Try
            'プロセス開始
            SetProgress(Me(106))

            '======================================================================
            'データベースから各種設定を読み込む
            '======================================================================
            Dim setting As New Settings
            ' The type fields are copied from the current system defaults before
            ' InitializeSystemSetting, so the loaded settings match the selected system, server
            ' and country.
            setting.SystemType = SystemDefault.SystemType
            setting.ServerType = SystemDefault.ServerType
            setting.CountryType = SystemDefault.CountryType

            'システム設定読込
            SettingUtility.InitializeSystemSetting(setting)

            'エクセルの読み込み
            Using excel As New ExcelController
                ' An IOException from opening the file, such as a locked or missing workbook, is
                ' rewrapped so that it takes the message-only error path.
                Try
                    excel.Load(openPath)
                Catch ex As IO.IOException
                    Throw New ApplicationException(ex.Message)
                End Try

                '【前処理】シート設定チェック
                CheckSheetSetting(excel)

                'プロセス設定
                SetProgress()

                'サーバー固有の設定読込
                SettingUtility.InitializeServerSetting(setting)

                'テンプレート取得
                Dim template As TemplateEntity = TemplateCollection.GetTemplate(Me.SheetFormatName)

                '【インポート処理】ヘッダー部（単位システム、サーバー台数等）のチェック
                GetCheckHeader(excel, setting, template)

                '【インポート処理】明細部のチェック
                GetCheckBody(excel, setting, template)

            End Using

            'プロパティ退避
            _settings = setting

            '終了処理
            OnProcessStateChange(VALRIVIA.Framework.UI.Forms.Control.ProcessState.Complete)

        Catch ex As ApplicationException
            ' The new settings never reach _settings on this path, so a failed import leaves the
            ' previously imported settings in place.
            OnProcessStateChange(VALRIVIA.Framework.UI.Forms.Control.ProcessState.Errored, ex.Message)
        Catch ex As Exception
            ' Unexpected exceptions, such as a failed numeric conversion or reflection error, end
            ' up here with the full exception object.
            OnProcessStateChange(VALRIVIA.Framework.UI.Forms.Control.ProcessState.Errored, ex)
        End Try

    End Sub

    ''' <summary>
    ''' Reads the detail area into setting. First pass: each row becomes an indoor unit and is
    ''' attached to an outdoor unit, with per-cell checks. Second pass: cross-row checks. Error rows
    ''' are reported one-based.
    ''' </summary>
    Private Sub GetCheckBody(ByVal excel As ExcelController, ByVal setting As Settings, ByVal template As TemplateEntity)

        'テンプレート情報読込
        Dim master As FormatEntity = template.GetTemplate(FormatAreas.Body)
        ' The body template's sub-values give the first row and column passed to excel.GetValue.
        ' Error messages add 1 to them, so the positions shown to the user are one-based.
        Dim startRow As Integer = Convert.ToInt32(master.SubValue(0))
        Dim startColumn As Integer = Convert.ToInt32(master.SubValue(1))
        ' Format string whose single placeholder receives the one-based row number in most
        ' row-level errors below.
        Dim form As String = Me(MessageID.M1833)
        ' The number of comma-separated entries fixes how many columns are read. Each column
        ' offset is then looked up separately as a Field template keyed by its index.
        Dim items As String() = master.Value.Split(","c)
        ' Decided once for the whole sheet. When the central-address column is absent, that column
        ' is skipped on every row.
        Dim containsCentralAddress As Boolean = CheckCentralAddressColumn(excel, template, startRow, MaxRow, startColumn, items.Length)

        '【読込】データ読込およびロジックチェック(見出し以外)
        Dim blankStartRow As Integer = 0
        Dim row As Integer
        ' Scans exactly MaxRow rows. For example, with startRow 5 and MaxRow 64, rows 5 through 68
        ' are read whatever the sheet holds.
        For row = startRow To startRow + MaxRow - 1

            'プロセス状態
            SetProgress(Me(108, row - startRow + 1), True)

            'Noの有無、次の項目までに空白行が存在してないかチェック
            Dim hasNo As Boolean = False
            Dim column As Integer
            ' The first column is left out of the blank test: a row counts as data as soon as any
            ' of the remaining columns has non-empty text.
            For column = startColumn + 1 To startColumn + items.Length - 1
                Dim cellValue As Object = excel.GetValue(column, row)
                If cellValue IsNot Nothing AndAlso Not String.IsNullOrEmpty(cellValue.ToString) Then
                    hasNo = True
                    Exit For
                End If
            Next column

            '空白行が見つかった場合
            If Not hasNo Then
                ' Only the first blank row is remembered. Trailing blank rows are allowed, but
                ' blank rows cannot sit between data rows.
                If blankStartRow = 0 Then
                    blankStartRow = row
                End If

                Continue For
            Else
                '最初の空白行の次の行以降にデータが存在していた場合
                If blankStartRow > 0 Then
                    ' Data found after a gap is an error reported at the first blank row. For
                    ' example, if zero-based row 10 is blank and row 11 has data, the message
                    ' shows 11.
                    Throw New ApplicationException(Me(MessageID.M1842, blankStartRow + 1))
                End If
            End If

            ' Both objects are created only by the "no" column. Every later case uses them, so the
            ' template must list the "no" field before every other field.
            Dim outdoor As OutdoorSetting = Nothing
            Dim indoor As IndoorSetting = Nothing
            ' Set when this row's line address matches an existing outdoor unit and outdoor has
            ' been swapped for that shared instance.
            Dim combinateExcuted As Boolean = False

            ' Column offsets run from 0. Offsets with no Field template are read but ignored.
            For column = 0 To items.Length - 1

                '値の取得
                Dim value As Object = excel.GetValue(startColumn + column, row)

                'テンプレート情報
                Dim item As FormatEntity = template.GetTemplate(FormatAreas.Field, column.ToString)
                If Not item Is Nothing Then
                    Dim excelItemName As String = item.Value
                    Dim subValue As String() = Nothing

                    '入力規則指定の場合
                    If excelItemName.IndexOf(",") > 0 Then
                        subValue = excelItemName.Split(","c)
                        excelItemName = subValue(0)
                    End If

                    Select Case excelItemName.ToLowerInvariant
                        Case "no"
                            ' 'Noが未入力の場合、エラーとする。（室内機設定専用処理）
                            If value Is Nothing Then
                                ' Missing-value errors report the one-based column and row, not
                                ' the formatted row-only message.
                                Throw New ApplicationException(Me(MessageID.M214, startColumn + column + 1, row + 1))
                            End If

                            outdoor = New OutdoorSetting
                            indoor = New IndoorSetting

                            'Noの重複を調べる
                            Dim unitNo As Integer = Convert.ToInt32(value)
                            ' Unit No must lie in 1..MaxRow and be unused so far. For example,
                            ' with MaxRow 64, a No of 65 or a second row with No 3 is rejected. A
                            ' non-numeric No makes Convert.ToInt32 throw, which reaches the
                            ' general handler in ImportTemplate.
                            If unitNo < 1 OrElse MaxRow < unitNo OrElse setting.ZoneSetting.GetIndoorSetting(unitNo) IsNot Nothing Then
                                Throw New ApplicationException(String.Format(form, Me(MessageID.M1805, {Me(MessageID.M1806)}), row + 1))
                            End If

                            '代理の場合はNo指定
                            indoor.ModelNo = unitNo
                            indoor.ModelID = unitNo
                            indoor.DemandNo = setting.ZoneSetting.DemandNo
                            indoor.SubTotalZoneLevel = setting.ZoneSetting.SubTotalZoneLevel
                            indoor.TallyClassification = setting.ZoneSetting.TallyClassification
                            ' Every unit is placed on server 1, so all interface-based grouping
                            ' and limits below are effectively per interface.
                            indoor.Server = 1
                            outdoor.Server = indoor.Server

                            '室内機ゾーン追加
                            setting.ZoneSetting.Add(indoor)

                            '室内機台数カウントアップ
                            setting.SystemSetting.IndoorUnitCount = setting.ZoneSetting.GetIndoorList.Count

                        Case "unitname"
                            ' 'ユニット名が未入力の場合、エラーとする。
                            If value Is Nothing Then
                                Throw New ApplicationException(Me(MessageID.M214, startColumn + column + 1, row + 1))
                            End If

                            'ユニット名指定
                            Dim unitName As String = value.ToString
                            Dim excelErrorItem As Integer = 0

                            ' The rule part after the comma decides whether the name belongs to
                            ' the outdoor or the indoor unit. It also picks the message ID used to
                            ' label the item in errors. A field without a rule part has no
                            ' subValue(1).
                            Select Case subValue(1).ToLowerInvariant
                                Case "outdoor"
                                    excelErrorItem = 1807
                                    outdoor.UnitName = unitName
                                Case "indoor"
                                    excelErrorItem = 1814
                                    indoor.UnitName = unitName
                            End Select

                            '入力チェック
                            Dim errorItem As Integer = CheckInputString(unitName, item)
                            If errorItem > 0 Then
                                Throw New ApplicationException(String.Format(form, Me(errorItem, {Me(excelErrorItem)}), row + 1))
                            End If

                        Case "combinationmodel"
                            ' '組み合わせモデルが未入力の場合、エラーとする。
                            If value Is Nothing Then
                                Throw New ApplicationException(Me(MessageID.M214, startColumn + column + 1, row + 1))
                            End If

                            outdoor.CombinatedModel = value.ToString
                            ' SetOutdoorSetting fills the outdoor unit's fields from the
                            ' combination model text. False means the model was not recognised.
                            If Not SetOutdoorSetting(outdoor) Then
                                Throw New ApplicationException(String.Format(form, Me(MessageID.M1808, {outdoor.CombinatedModel}), row + 1))
                            End If

                        Case "modelname"
                            ' 'モデル名が未入力の場合、エラーとする。
                            If value Is Nothing Then
                                Throw New ApplicationException(Me(MessageID.M214, startColumn + column + 1, row + 1))
                            End If

                            indoor.ModelName = value.ToString
                            Dim capacityNo As Integer = 0
                            ' SetIndoorSetting resolves the model name into the indoor unit's
                            ' fields and returns its capacity number through capacityNo. That
                            ' number is compared with the outdoor unit's below.
                            If Not SetIndoorSetting(indoor, capacityNo) Then
                                Throw New ApplicationException(String.Format(form, Me(MessageID.M1809, {indoor.ModelName}), row + 1))
                            End If
                            '組み合わせモデル指定の場合は暗黙的にユニットタイプを指定しなければならないためエラー
                            If indoor.UnitType = UnitTypes.None OrElse indoor.ModelType = ModelTypes.None Then
                                Throw New ApplicationException(String.Format(form, Me(MessageID.M1832, {indoor.ModelName}), row + 1))
                            End If

                            ' Comparing True against each flag makes the first True flag among
                            ' IsCustom, IsGeneric and IsMulti pick the branch. Custom and generic
                            ' indoors must pair with an outdoor of the same kind that has the same
                            ' capacity number.
                            Dim targetModel As Boolean = True
                            If targetModel = indoor.IsCustom Then
                                If Not outdoor.IsCustom OrElse capacityNo <> outdoor.CapacityNo Then
                                    Throw New ApplicationException(String.Format(form, Me(MessageID.M1834, {indoor.ModelName}), row + 1))
                                End If
                            ElseIf targetModel = indoor.IsGeneric Then
                                If Not outdoor.IsGeneric OrElse capacityNo <> outdoor.CapacityNo Then
                                    Throw New ApplicationException(String.Format(form, Me(MessageID.M1834, {indoor.ModelName}), row + 1))
                                End If
                            ElseIf targetModel = indoor.IsMulti AndAlso (Parameter.EquipmentEntity.GetIndoorCapacity(Convert.ToInt32(indoor.ModelType), indoor.CapacityNo).UnitType And outdoor.UnitType) <> outdoor.UnitType Then
                                Dim indoorModelEntity As IndoorModel = Parameter.EquipmentEntity.GetIndoorModel(Convert.ToInt32(indoor.ModelType))
                                Dim outdoorModelEntity As OutdoorModel = Parameter.EquipmentEntity.GetOutdoorModel(Convert.ToInt32(outdoor.UnitType))

                                ' The message uses the catalogue names of the outdoor and indoor
                                ' models when the equipment entity has them, and otherwise falls
                                ' back to the enum text.
                                Throw New ApplicationException(String.Format(form, Me(MessageID.M241 _
                                                                                       , If(outdoorModelEntity Is Nothing _
                                                                                            , outdoor.UnitType.ToString _
                                                                                            , outdoorModelEntity.Name) _
                                                                                       , outdoor.ModelName _
                                                                                       , If(indoorModelEntity Is Nothing _
                                                                                            , indoor.ModelType.ToString _
                                                                                            , indoorModelEntity.Name) _
                                                                                       , indoor.ModelName) _
                                                                             , row + 1))
                            End If

                            'ユニットタイプをセット
                            indoor.UnitType = outdoor.UnitType

                            'リモコンID
                            indoor.ControlLink.Mode = SettingUtility.InitializeControlModeEntity(indoor _
                                                                                                 , setting.SystemSetting.TemperatureUnit, setting.ServerType)
                            ' The control mode is first built from the indoor unit, temperature
                            ' unit and server type, and only then adjusted for the paired outdoor
                            ' unit; this relies on UnitType having just been copied from the
                            ' outdoor.
                            SettingUtility.ChangeControlMode(indoor, outdoor, setting.ServerType)

                        Case "interfaceno"
                            ' 'インターフェースNoが未入力の場合、エラーとする。
                            If value Is Nothing Then
                                Throw New ApplicationException(Me(MessageID.M214, startColumn + column + 1, row + 1))
                            End If
                            ' Non-numeric text becomes -1, so the range check below rejects it
                            ' with the same message as an out-of-range number.
                            If Not Integer.TryParse(value.ToString, indoor.InterfaceNo) Then
                                indoor.InterfaceNo = -1
                            End If
                            outdoor.InterfaceNo = indoor.InterfaceNo

                            'インターフェース数オーバー
                            If indoor.InterfaceNo < 1 OrElse indoor.InterfaceNo > setting.BACnetServerSetting.TcsNetInterface.Length Then
                                Throw New ApplicationException(String.Format(form, Me(MessageID.M1805, {Me(273)}), row + 1))
                            End If

                            ' An interface number is registered in the first empty slot
                            ' (InterfaceNo 0) the first time it appears. For example, rows using
                            ' interfaces 3 then 1 fill slot 0 with 3 and slot 1 with 1, and
                            ' TcsNetCount becomes 2.
                            For Each net As RelayInterface In setting.BACnetServerSetting.TcsNetInterface
                                If net.InterfaceNo = indoor.InterfaceNo Then
                                    Exit For
                                ElseIf net.InterfaceNo = 0 Then
                                    net.InterfaceNo = indoor.InterfaceNo
                                    setting.BACnetServerSetting.TcsNetCount += 1
                                    Exit For
                                End If
                            Next net

                            'インターフェース内最大数チェック
                            If setting.ZoneSetting.GetindoorListToInterface(indoor.Server, _
                                                                            indoor.InterfaceNo).Count > MaxLineIndoorBac Then
                                Throw New ApplicationException(String.Format(form, Me(MessageID.M275 _
                                                                                      , Me(273) _
                                                                                      , MaxLineIndoorBac) _
                                                                             , row + 1))
                            End If

                        Case "centraladdress"
                            '存在しない場合は後続処理をスキップ
                            If Not containsCentralAddress Then
                                ' Inside the Select, Continue For moves to the next column, not
                                ' the next row.
                                Continue For
                            End If

                            ' 'セントラルアドレスが未入力の場合、エラーとする。
                            If value Is Nothing Then
                                Throw New ApplicationException(Me(MessageID.M214, startColumn + column + 1, row + 1))
                            End If
                            If Not Integer.TryParse(value.ToString, indoor.CentralAddress) Then
                                indoor.CentralAddress = -1
                            End If
                            ' Central address must be 0..MaxLineIndoorBac. Any positive value on
                            ' any row turns on the central address check option.
                            If indoor.CentralAddress < LineAddressMinimum OrElse indoor.CentralAddress > MaxLineIndoorBac Then
                                Throw New ApplicationException(String.Format(form, Me(MessageID.M1805, {Me(MessageID.M1830)}), row + 1))
                            End If

                            If 0 < indoor.CentralAddress Then
                                setting.OptionSetting.CentralAddresCheck = True
                            End If

                        Case "lineaddress"
                            ' '回線アドレスが未入力の場合、エラーとする。
                            If value Is Nothing Then
                                Throw New ApplicationException(Me(MessageID.M214, startColumn + column + 1, row + 1))
                            End If

                            '回線アドレス設定
                            If Not Integer.TryParse(value.ToString, indoor.LineAddress) Then
                                indoor.LineAddress = -1
                            End If
                            outdoor.LineAddress = indoor.LineAddress

                            Dim attrMin As Integer = 0
                            Dim attrMax As Integer = 0

                            ' The allowed range depends on the model kind set by the modelname
                            ' column, so that column must come before lineaddress. For example, 29
                            ' fails for a multi model but passes for a custom one.
                            If indoor.IsMulti Then
                                attrMin = MultiLineAddressMinimum
                                attrMax = MultiLineAddressMaximum
                            ElseIf indoor.IsCustom Then
                                attrMin = CustomLineAddressMinimum
                                attrMax = CustomLineAddressMaximum
                            ElseIf indoor.IsGeneric Then
                                attrMin = OtherLineAddressMinimum
                                attrMax = OtherLineAddressMaximum
                            Else
                                attrMin = LineAddressMinimum
                                attrMax = LineAddressMaximum
                            End If

                            'インターフェース設定チェック
                            If indoor.LineAddress < attrMin OrElse indoor.LineAddress > attrMax Then
                                Throw New ApplicationException(String.Format(form, Me(MessageID.M1805, {Me(MessageID.M1811)}), row + 1))
                            End If

                            ' Custom and generic indoors stop here: their outdoor is neither
                            ' compared, shared nor added to OutdoorSettings.
                            If indoor.IsCustom OrElse indoor.IsGeneric Then
                                Continue For
                            End If

                            ' An outdoor already registered at the same interface and line address
                            ' must carry the same unit name and combination model. Otherwise the
                            ' row is an error; if both match, the row simply shares that unit.
                            For Each outloop As OutdoorSetting In setting.OutdoorSettings.GetOutdoorListToInterface(outdoor.Server, outdoor.InterfaceNo)
                                If outloop.LineAddress = outdoor.LineAddress Then
                                    If outloop.UnitName <> outdoor.UnitName Then
                                        Throw New ApplicationException(String.Format(form, Me(MessageID.M1812, {Me(MessageID.M1807)}), row + 1))
                                    ElseIf outloop.CombinatedModel <> outdoor.CombinatedModel Then
                                        Throw New ApplicationException(String.Format(form, Me(MessageID.M1812, {Me(MessageID.M1813)}), row + 1))
                                    Else
                                        '室外機重複のため非入力（入力不可）
                                    End If
                                End If
                            Next

                            Dim tmp As OutdoorSetting
                            ' The existing instance replaces the row's own outdoor, so later
                            ' columns and the power-meter check act on the shared unit.
                            For Each tmp In setting.OutdoorSettings
                                If tmp.Server = outdoor.Server AndAlso tmp.InterfaceNo = outdoor.InterfaceNo AndAlso tmp.LineAddress = outdoor.LineAddress Then
                                    outdoor = tmp
                                    combinateExcuted = True
                                    Exit For
                                End If
                            Next
                            If combinateExcuted Then
                                'combinate済み
                                Continue For
                            End If


                            '新しい室外機No付与
                            Dim outdoorNo As Integer = setting.OutdoorSettings.GetNewUnitNo - 1
                            Dim existOutdoor As OutdoorSetting = setting.OutdoorSettings.GetOutdoorSetting(outdoorNo)
                            If existOutdoor IsNot Nothing Then
                                outdoorNo += existOutdoor.CombinatedModel.Length
                            End If
                            outdoor.No = outdoorNo + 1

                            '追加
                            setting.OutdoorSettings.Add(outdoor)

                            ' The unit is added first and counted afterwards, so the check rejects
                            ' the unit that pushes the interface over the limit.
                            If setting.OutdoorSettings.GetOutdoorListToInterface(outdoor.Server, outdoor.InterfaceNo).Count > MaxLineOutdoorBac Then
                                Throw New ApplicationException(String.Format(form, Me(MessageID.M274 _
                                                                                      , Me(272) _
                                                                                      , MaxLineOutdoorBac) _
                                                                             , row + 1))
                            End If

                        Case "modelno"
                            ' 'モデルNoが未入力の場合、エラーとする。
                            If value Is Nothing Then
                                Throw New ApplicationException(Me(MessageID.M214, startColumn + column + 1, row + 1))
                            End If
                            If Not Integer.TryParse(value.ToString, indoor.ModelNo) Then
                                indoor.ModelNo = -1
                            End If
                            ' Model No must be 1..MaxLineIndoorBac. It overwrites the unit No
                            ' stored in ModelNo earlier, while ModelID is left unchanged.
                            If indoor.ModelNo < 1 OrElse indoor.ModelNo > MaxLineIndoorBac Then
                                Throw New ApplicationException(String.Format(form, Me(MessageID.M1805, {Me(MessageID.M1831)}), row + 1))
                            End If

                            'インターフェース内回線アドレスナンバーが一致データがあればエラー
                            For Each setRoom As IndoorSetting In setting.ZoneSetting.GetindoorListToInterface(indoor.Server, _
                                                                                                              indoor.InterfaceNo)
                                ' Within an interface, no two indoors may share both line address
                                ' and model No. The unit itself is excluded with Equals because it
                                ' was already added to the zone. This relies on the interface and
                                ' line-address columns coming first.
                                If Not setRoom.Equals(indoor) _
                                        AndAlso setRoom.LineAddress = indoor.LineAddress _
                                                    AndAlso setRoom.ModelNo = indoor.ModelNo Then
                                    Throw New ApplicationException(String.Format(form, Me(MessageID.M235), row + 1))
                                End If
                            Next

                        Case "parentid"
                            ' '代表IDが未入力の場合、エラーとする。
                            If value Is Nothing Then
                                Throw New ApplicationException(Me(MessageID.M214, startColumn + column + 1, row + 1))
                            End If
                            ' Only the format is checked here; the range is checked against MaxRow
                            ' in the second pass.
                            If Not Integer.TryParse(value.ToString, indoor.ParentID) Then
                                Throw New ApplicationException(String.Format(form, Me(MessageID.M1805, {Me(MessageID.M1824)}), row + 1))
                            End If
                        Case Else
                            'チェック開始
                            If value Is Nothing Then
                                Throw New ApplicationException(Me(MessageID.M214, startColumn + column + 1, row + 1))
                            End If
                            ' Any other field is converted to the template's declared type and
                            ' written by reflection to the indoor property whose name matches the
                            ' field name.
                            Dim val As Object = ConvertValue(value.ToString, item.Type)
                            ReflectionUtils.SetPropertyValue(excelItemName, indoor, val)
                    End Select
                End If
            Next column

            ' A non-multi indoor must use the same power-meter channel as its outdoor, which is
            ' the shared instance whenever the line address was reused.
            If Not indoor.IsMulti AndAlso indoor.PowerMeterChannel <> outdoor.PowerMeterChannel Then
                Throw New ApplicationException(String.Format(form, Me(MessageID.M1837), row + 1))
            End If

        Next row

        SetProgress(Me(109), True)

        '【ロジックチェック】室内機・室内機代表機
        Dim indoors As List(Of IndoorSetting) = setting.ZoneSetting.GetIndoorList
        For Each room As IndoorSetting In indoors

            '室内機代表機冗長設定チェック用変数
            Dim familyCount As Integer = 0

            '妥当性チェック設定
            Dim fillChecked As Boolean = room.IsParent
            If Not room.IsParent Then
                familyCount = -1
            End If

            '室内機No範囲チェック
            If room.ParentID < 0 OrElse room.ParentID > MaxRow Then
                Throw New ApplicationException(String.Format(form, Me(MessageID.M1805, {Me(MessageID.M1824)}), startRow + room.No))
            End If

            '室内機代表機ペア存在チェック
            For Each room2 As IndoorSetting In indoors
                ' Every pair of distinct indoors is compared, so the work grows with the square of
                ' the unit count.
                If room IsNot room2 Then
                    ' Two parents on the same server and interface cannot share the same positive
                    ' central address; a central address of 0 is exempt.
                    If room.Server = room2.Server _
                            AndAlso room.InterfaceNo = room2.InterfaceNo _
                            AndAlso room.IsParent AndAlso room2.IsParent _
                            AndAlso room.CentralAddress > 0 AndAlso room2.CentralAddress > 0 _
                            AndAlso room.CentralAddress = room2.CentralAddress Then
                        'インターフェース内セントラルアドレス指定チェック
                        Throw New ApplicationException(String.Format(form, Me(MessageID.M278) _
                                                                     , startRow + room2.No))
                    End If

                    ' Any other unit whose ParentID equals this parent's ModelID is a family
                    ' member. Both the parent and the member must be multi models.
                    If room.IsParent AndAlso room.ModelID = room2.ParentID Then
                        If Not room.IsMulti Then
                            '代表機がマルチタイプではないのに2台目以降が存在した場合
                            Throw New ApplicationException(String.Format(form, Me(MessageID.M1838) _
                                                                    , startRow + room2.No))
                        ElseIf Not room2.IsMulti Then
                            '代表機以外がマルチタイプではないのに2台目以降が存在した場合
                            Throw New ApplicationException(String.Format(form, Me(MessageID.M1839) _
                                                                    , startRow + room2.No))
                        End If

                        'Familyカウント
                        familyCount += 1

                        '一致条件を列挙する
                        If room.CentralAddress <> room2.CentralAddress Then
                            ' A member must share the parent's central address.
                            Throw New ApplicationException(String.Format(form, Me(MessageID.M1825, Me(MessageID.M1830)) _
                                                                         , startRow + room2.No))
                        End If

                        Dim mismatchItem As Integer

                        '一致条件を列挙する
                        Select Case True
                            Case room.FloorNo <> room2.FloorNo
                                mismatchItem = 1815
                            Case room.TenantNo <> room2.TenantNo
                                mismatchItem = 1816
                            Case room.AreaNo <> room2.AreaNo
                                mismatchItem = 1817
                            Case room.DoorLockChannel <> room2.DoorLockChannel
                                mismatchItem = 1818
                            Case room.FireAlarmChannel <> room2.FireAlarmChannel
                                mismatchItem = 1819
                            Case room.PowerMeterChannel <> room2.PowerMeterChannel
                                mismatchItem = 1820
                            Case Else
                                mismatchItem = 0
                        End Select

                        If mismatchItem > 0 Then
                            Throw New ApplicationException(String.Format(form, Me(MessageID.M1825, Me(mismatchItem)) _
                                                                         , startRow + room2.No))
                        End If
                    End If

                    ' A non-parent may not be referenced as a parent by another unit. If its own
                    ' ParentID matches another unit's ModelID, its parent has been found.
                    If Not room.IsParent AndAlso room.ModelID = room2.ParentID Then
                        '室内機代表機ペア存在チェック
                        Throw New ApplicationException(String.Format(form, Me(MessageID.M1835) _
                                                                     , startRow + room2.No))
                    ElseIf Not room.IsParent AndAlso room.ParentID = room2.ModelID Then
                        fillChecked = True
                    End If
                End If
            Next room2
            ' A non-parent whose parent was not found is reported together with the ParentID it
            ' asked for.
            If Not fillChecked Then
                '室内機代表機ペア存在チェック
                Throw New ApplicationException(String.Format(form, Me(MessageID.M1829, room.ParentID) _
                                                             , startRow + room.No))
            End If

            ' The declared group type must match the counted family: Individual needs no members,
            ' and Parent needs at least one member and no more than GetMaxFamily units including
            ' itself. For example, 3 members plus the parent make 4. Child must stay at -1, so it
            ' must not be a parent.
            Select Case room.GroupType
                Case GroupTypes.Individual
                    If familyCount <> 0 Then
                        Throw New ApplicationException(String.Format(form, Me(MessageID.M1826) _
                                                                , startRow + room.No))
                    End If
                Case GroupTypes.Parent
                    If familyCount < 1 Then
                        Throw New ApplicationException(String.Format(form, Me(MessageID.M1826) _
                                                                , startRow + room.No))
                    ElseIf familyCount + 1 > ConstUtility.GetMaxFamily Then
                        Throw New ApplicationException(String.Format(form, Me(MessageID.M246) _
                                                                     , startRow + room.No))
                    End If
                Case GroupTypes.Child
                    If familyCount > -1 Then
                        Throw New ApplicationException(String.Format(form, Me(MessageID.M1826) _
                                                                     , startRow + room.No))
                    End If
            End Select
        Next room

        '【ロジックチェック】室外機
        For Each setOutdoor As OutdoorSetting In setting.OutdoorSettings

            '対象冷媒系統設定情報を取得
            Dim indoorList As List(Of IndoorSetting) = setting.ZoneSetting.GetConnectedIndoorList(setOutdoor, False)

            '代表室内機が存在しません
            Dim fill As Boolean = True
            For Each setRoom As IndoorSetting In indoorList
                If setRoom.IsParent Then
                    fill = False
                End If
            Next setRoom
            ' The error is reported at the row of the first connected indoor.
            If fill Then
                Throw New ApplicationException(String.Format(form, Me(MessageID.M244) _
                                                             , startRow + indoorList(0).No))
            End If

        Next setOutdoor

    End Sub

#End Region

#Region "HelperMethod"
    ''' <summary>
    ''' Adds one progress step per scanned row to the base total, matching the SetProgress call made
    ''' for each row in GetCheckBody.
    ''' </summary>
    Public Overrides Function GetMaxProcess() As Integer
        Return MaxRow + MyBase.GetMaxProcess
    End Function
#End Region

End Class


End Namespace
