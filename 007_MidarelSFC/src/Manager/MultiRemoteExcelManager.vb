' Reads a spreadsheet of indoor and outdoor unit settings into a fresh Settings object, validating
' as it goes and stopping at the first problem with an ApplicationException whose message names
' the row. ImportTemplate seeds the Settings from SystemDefault, loads the workbook, checks the
' sheet and then runs the header check before the body check; the result replaces _settings only
' if every step succeeds. GetCheckBody makes one pass over up to MaxRow rows, building an
' IndoorSetting per row and reusing or adding an OutdoorSetting per server, interface and line
' address. A second pass then checks parent and child groups, outdoor units without a parent
' indoor unit, and the outdoor total. GetMaxProcess adds MaxRow to the base count so the progress
' scale has room for one step per body row.
Imports Midarel.Components
Imports Midarel.Entity
Imports Midarel.SFC.Utility

Namespace Manager

    ''' <summary>マルチリモートコントローラー対応Excelコントロールクラス</summary>
    Public Class MultiRemoteExcelManager : Inherits AbstractExcelManager

#Region " Constants "

        ''' <summary>行数</summary>
        Private Const MaxRowMultiRemote = 128

        ''' <summary>１ラインでの最大台数(室外機接続台数)</summary>
        Private Const MaxLineOutdoorMultiRemote As Integer = 24

        ''' <summary>１ラインでの最大台数(室内機接続台数)</summary>
        Private Const MaxLineIndoorMultiRemote As Integer = 64

        ''' <summary>1システムの最大台数(室外機台数)</summary>
        Private Const MaxOutdoorUnits As Integer = 60

        ''' <summary>ラインアドレスの下限</summary>
        Private Const LineAddressMinimum As Integer = 0

        ''' <summary> ラインアドレスの上限</summary>
        Private Const LineAddressMaximum As Integer = 32

        ''' <summary> MULTIラインアドレスの下限</summary>
        Private Const MultiLineAddressMinimum As Integer = 1

        ''' <summary> MULTIラインアドレスの上限</summary>
        Private Const MultiLineAddressMaximum As Integer = 28

        ''' <summary> CUSTOMラインアドレスの下限</summary>
        Private Const CustomLineAddressMinimum As Integer = 1

        ''' <summary> CUSTOMラインアドレスの上限</summary>
        Private Const CustomLineAddressMaximum As Integer = 30

        ''' <summary> OTHERSラインアドレスの下限</summary>
        Private Const OtherLineAddressMinimum As Integer = 31

        ''' <summary> OTHERSラインアドレスの上限</summary>
        Private Const OtherLineAddressMaximum As Integer = 31

#End Region 'Constants

#Region " Properties "

        ''' <summary>
        ''' 行数を取得します。
        ''' </summary>
        Protected ReadOnly Property MaxRow() As Integer
            Get
                ' The value of 128 caps three things in GetCheckBody: how many body rows are
                ' scanned, the largest allowed "no" value and the largest allowed ParentID.
                Return MaxRowMultiRemote
            End Get
        End Property

#End Region 'Properties

#Region " Constructors "

        ''' <summary>
        ''' インスタンスを生成する
        ''' </summary>
        Public Sub New(ByVal messageManager As VALRIVIA.Framework.UI.Forms.Control.MessageManager, ByVal systemDefault As Midarel.SFC.Entity.SystemModelDefault, ByVal paramater As Midarel.SFC.Entity.Parameter)

            ' The message manager, system defaults and parameter go straight to the base class;
            ' the methods below read them back through SystemDefault, Parameter and the Me(...)
            ' message lookup.
            MyBase.New(messageManager, systemDefault, paramater)

        End Sub

#End Region 'Constructors

#Region " Methods(Utility) "

        ''' <summary>
        ''' テンプレートを読み込む。
        ''' </summary>
        Public Overrides Sub ImportTemplate(ByVal openPath As String)

            ' An ApplicationException already carries a message for the user, so only its text is
            ' passed on with the cancel; any other exception is passed whole. _settings is
            ' assigned only after both header and body checks succeed, so a failed import leaves
            ' the earlier settings as they were.
            Try

                SetProgress(Me(MessageID.M106))
                ' The new Settings is a working copy that takes system type, server type, model
                ' number and country from SystemDefault; every check below writes into it, not
                ' into _settings.
                Dim newSettings As New Settings() With {.SystemType = SystemDefault.SystemType,
                                                        .ServerType = SystemDefault.ServerType,
                                                        .SystemModelNo = SystemDefault.ModelNo,
                                                        .CountryType = SystemDefault.CountryType}

                ' System settings are initialised before the workbook is opened, while server
                ' settings are initialised only after the sheet check, just before the header and
                ' body are read.
                SettingUtility.InitializeSystemSetting(newSettings)

                Using excel As Controller.ExcelController = New Controller.ExcelController()

                    Try
                        ' An IOException from loading is rethrown as an ApplicationException so
                        ' the outer handler cancels with its plain message instead of passing the
                        ' exception object.
                        excel.Load(openPath)
                    Catch ex As System.IO.IOException
                        Throw New ApplicationException(ex.Message)
                    End Try

                    ' The sheet layout is checked before any header or body cell is read.
                    CheckSheetSetting(excel)
                    SetProgress()

                    SettingUtility.InitializeServerSetting(newSettings)

                    ' The template for SheetFormatName gives the cell layout used by both checks;
                    ' the header is checked first, so the body check starts from settings the
                    ' header step has already filled.
                    Dim localTemplate As TemplateEntity = TemplateCollection.GetTemplate(SheetFormatName)


                    'ヘッダ領域をチェック
                    GetCheckHeader(excel, newSettings, localTemplate)

                    'データ領域をチェック
                    GetCheckBody(excel, newSettings, localTemplate)

                End Using

                'テンプレートを読み込んだデータを保持
                _settings = newSettings

                ' Completion is raised only when no exception left the block above.
                OnProcessStateChange(VALRIVIA.Framework.UI.Forms.Control.ProcessState.Completion)

            Catch ex As ApplicationException
                OnProcessStateChange(VALRIVIA.Framework.UI.Forms.Control.ProcessState.Cancel, ex.Message)
            Catch ex As Exception
                OnProcessStateChange(VALRIVIA.Framework.UI.Forms.Control.ProcessState.Cancel, ex)
            End Try

        End Sub

        ''' <summary>
        ''' ボディを読み込む。
        ''' </summary>
        Private Sub GetCheckBody(ByVal excel As Controller.ExcelController, ByVal setting As Settings, ByVal template As TemplateEntity)

            '開始位置や行数を取得
            Dim templateRange As FormatEntity = template.GetTemplate(FormatAreas.Body)
            ' SubValue(0) is the first body row and SubValue(1) the first body column, both
            ' zero-based: messages add 1, so a start row of 5 is shown to the user as row 6.
            Dim startRowIndex As Integer = Convert.ToInt32(templateRange.SubValue(0))
            Dim startColIndex As Integer = Convert.ToInt32(templateRange.SubValue(1))

            ' M1833 is a format with two slots, a detail message and a row number, filled by
            ' String.Format throughout the body check.
            Dim errorOutputFormat As String = Me(MessageID.M1833)

            'テンプレートの列数
            Dim columnCount As Integer = templateRange.Value.Split(","c).Length

            '中央アドレスの列は存在するか
            Dim existCentralAddressColumn As Boolean = CheckCentralAddressColumn(excel, template, startRowIndex, MaxRow, startColIndex, columnCount)

            '空行の開始行を格納する
            Dim emptyLine As Integer = 0

            'エクセルから取得
            For rowIndex As Integer = startRowIndex To startRowIndex + MaxRow - 1

                ' The progress step counts rows from 1, so the first body row reports 1 and the
                ' last reports MaxRow.
                SetProgress(Me(MessageID.M108, rowIndex - startRowIndex + 1), True)

                'データ存在確認
                Dim existData As Boolean = False

                'ラインの最初のデータを取得
                For colIndex As Integer = startColIndex + 1 To startColIndex + columnCount - 1

                    ' The scan starts one column after the first body column, so a row whose only
                    ' filled cell is that first column counts as empty.
                    Dim settingValue = excel.GetValue(colIndex, rowIndex)
                    If Not settingValue Is Nothing AndAlso Not String.IsNullOrEmpty(settingValue.ToString()) Then
                        existData = True
                        Exit For
                    End If

                Next colIndex

                ' Data must be contiguous. The first empty row is remembered, and any later row
                ' with data aborts. With rows 10 and 11 filled, 12 empty and 13 filled
                ' (zero-based), the error reports 13, the one-based number of the first empty row.
                If Not existData Then
                    If emptyLine = 0 Then emptyLine = rowIndex
                    Continue For

                ElseIf emptyLine > 0 Then
                    Throw New ApplicationException(Me(MessageID.M1842, emptyLine + 1))
                End If

                ' Columns are handled left to right, and only the "no" case creates these objects,
                ' so the other cases, which use them directly, rely on the "no" column coming
                ' first in the template.
                Dim outdoor As OutdoorSetting = Nothing
                Dim indoor As IndoorSetting = Nothing
                Dim existOutdoor As Boolean = False

                For colIndex As Integer = 0 To columnCount - 1

                    Dim settingValue = excel.GetValue(startColIndex + colIndex, rowIndex)
                    ' Columns with no field entry in the template are skipped.
                    Dim formatData As FormatEntity = template.GetTemplate(FormatAreas.Field, colIndex.ToString())

                    If formatData IsNot Nothing Then

                        Dim propertyName As String = formatData.Value
                        Dim subPropertyNames() As String = Nothing
                        ' A field name can carry a qualifier after a comma. "UnitName,Outdoor"
                        ' gives propertyName "UnitName" and subPropertyNames(1) "Outdoor", which
                        ' picks the target object. A comma in the first position is not split.
                        If propertyName.IndexOf(",") > 0 Then
                            subPropertyNames = propertyName.Split(","c)
                            propertyName = subPropertyNames(0)
                        End If

                        Select Case propertyName.ToLowerInvariant()
                            Case "no"

                                If settingValue Is Nothing Then
                                    Throw New ApplicationException(Me(MessageID.M214, startColIndex + colIndex + 1, rowIndex + 1))
                                End If

                                outdoor = New OutdoorSetting()
                                indoor = New IndoorSetting()


                                ' The row number must be 1 to MaxRow and not already used in the
                                ' zone. It becomes both ModelNo and ModelID; a later "modelno"
                                ' column may overwrite ModelNo, but ModelID stays the key that
                                ' ParentID values are matched against.
                                Dim modelNo As Integer = Convert.ToInt32(settingValue)
                                If modelNo < 1 OrElse modelNo > MaxRow OrElse setting.ZoneSetting.GetIndoorSetting(modelNo) IsNot Nothing Then
                                    Throw New ApplicationException(String.Format(errorOutputFormat, Me(MessageID.M1805, Me(MessageID.M1806)), rowIndex + 1)) '無効なモデル番号です。
                                End If

                                indoor.ModelNo = modelNo
                                indoor.ModelID = modelNo

                                ' Demand number, subtotal zone level and tally classification are
                                ' copied from the zone-wide settings onto each new indoor unit.
                                indoor.DemandNo = setting.ZoneSetting.DemandNo
                                indoor.SubTotalZoneLevel = setting.ZoneSetting.SubTotalZoneLevel
                                indoor.TallyClassification = setting.ZoneSetting.TallyClassification

                                'マルチリモコンの初期化
                                indoor.Server = 1

                                ' The outdoor unit takes the indoor unit's server of 1, so both
                                ' are grouped under the same server in later interface and
                                ' line-address lookups.
                                outdoor.Server = indoor.Server

                                ' The indoor unit joins the zone before its other columns are
                                ' read, so later per-row checks that query the zone (the interface
                                ' count, duplicate model IDs) already include this row. The unit
                                ' count is then recomputed from the whole list.
                                setting.ZoneSetting.Add(indoor)

                                '全てのゾーンが持つ室内機台数を設定します。
                                setting.SystemSetting.IndoorUnitCount = setting.ZoneSetting.GetIndoorList.Count

                            Case "unitname"

                                If settingValue Is Nothing Then Throw New ApplicationException(Me(MessageID.M214, startColIndex + colIndex + 1, rowIndex + 1))
                                Dim unitName As String = settingValue.ToString()

                                Dim messageNo As Integer = 0
                                ' The qualifier decides which unit gets the name and which label
                                ' the error message uses.
                                Select Case subPropertyNames(1).ToLowerInvariant()
                                    Case "outdoor"
                                        messageNo = MessageID.M1807
                                        outdoor.UnitName = unitName
                                    Case "indoor"
                                        messageNo = MessageID.M1814
                                        indoor.UnitName = unitName
                                End Select

                                'エラーチェック
                                Dim checkCode As Integer = CheckInputString(unitName, formatData)
                                ' CheckInputString returns 0 when the name passes and otherwise a
                                ' message ID, which is used with the unit label to build the
                                ' error.
                                If checkCode > 0 Then Throw New ApplicationException(String.Format(errorOutputFormat, Me(checkCode, Me(messageNo)), rowIndex + 1))

                            Case "combinationmodel"

                                If settingValue Is Nothing Then Throw New ApplicationException(Me(MessageID.M214, startColIndex + colIndex + 1, rowIndex + 1))
                                ' SetOutdoorSetting fills the outdoor unit from its combination
                                ' model master data; False means no master entry matched, and the
                                ' row is rejected.
                                outdoor.CombinatedModel = settingValue.ToString()

                                '組合せ型式マスタデータの設定を行います。
                                If SetOutdoorSetting(outdoor) = False Then Throw New ApplicationException(String.Format(errorOutputFormat, Me(MessageID.M1808, outdoor.CombinatedModel), rowIndex + 1)) '室外機番号が見つかりません。

                            Case "modelname"

                                If settingValue Is Nothing Then Throw New ApplicationException(Me(MessageID.M214, startColIndex + colIndex + 1, rowIndex + 1))
                                indoor.ModelName = settingValue.ToString()

                                Dim capacityNo As Integer = 0
                                ' SetIndoorSetting fills the indoor unit from the master data by
                                ' model name and returns the capacity number through capacityNo;
                                ' False means the model was not found.
                                If SetIndoorSetting(indoor, capacityNo) = False Then Throw New ApplicationException(String.Format(errorOutputFormat, Me(MessageID.M1809, indoor.ModelName), rowIndex + 1)) '型式が見つかりません。

                                ' A UnitType or ModelType of None from the master data marks a
                                ' special model, which this sheet rejects.
                                If indoor.UnitType = UnitTypes.None OrElse indoor.ModelType = ModelTypes.None Then Throw New ApplicationException(String.Format(errorOutputFormat, Me(MessageID.M1832, indoor.ModelName), rowIndex + 1))

                                ' blnOtherIsIndoor is always True, so this chain only checks
                                ' IsCustom, then IsGeneric, then IsMulti, in that order. A custom
                                ' or generic indoor unit needs an outdoor unit of the same kind
                                ' with the same capacity number. It reads outdoor fields, so the
                                ' combination model column must come before this one.
                                Dim blnOtherIsIndoor As Boolean = True
                                If blnOtherIsIndoor = indoor.IsCustom Then
                                    If Not outdoor.IsCustom OrElse capacityNo <> outdoor.CapacityNo Then
                                        Throw New ApplicationException(String.Format(errorOutputFormat, Me(MessageID.M1834, indoor.ModelName), rowIndex + 1))
                                    End If
                                ElseIf blnOtherIsIndoor = indoor.IsGeneric Then
                                    If Not outdoor.IsGeneric OrElse capacityNo <> outdoor.CapacityNo Then
                                        Throw New ApplicationException(String.Format(errorOutputFormat, Me(MessageID.M1834, indoor.ModelName), rowIndex + 1))
                                    End If
                                ElseIf blnOtherIsIndoor = indoor.IsMulti Then
                                    ' For a multi unit, the indoor capacity's UnitType flags must
                                    ' include every bit of the outdoor UnitType. With outdoor
                                    ' 0b0010, capacity 0b0110 passes (AND gives 0b0010), while
                                    ' capacity 0b0100 gives 0 and fails. When a model lookup
                                    ' returns Nothing, the error shows the enum name instead.
                                    Dim capa = Parameter.EquipmentEntity.GetIndoorCapacity(indoor.ModelType, indoor.CapacityNo)
                                    If (capa.UnitType And outdoor.UnitType) <> outdoor.UnitType Then
                                        Dim imodel = Parameter.EquipmentEntity.GetIndoorModel(indoor.ModelType)
                                        Dim omodel = Parameter.EquipmentEntity.GetOutdoorModel(outdoor.UnitType)
                                        Throw New ApplicationException(String.Format(errorOutputFormat, Me(MessageID.M241, If(omodel Is Nothing, outdoor.UnitType.ToString(), omodel.Name), outdoor.ModelName, If(imodel Is Nothing, indoor.ModelType.ToString(), imodel.Name), indoor.ModelName), rowIndex + 1))
                                    End If
                                End If

                                ' UnitType is overwritten with the outdoor unit's only after the
                                ' master-data checks above, so those checks saw the indoor unit's
                                ' own value.
                                indoor.UnitType = outdoor.UnitType

                                ' The control mode is built after the unit type is copied, so it
                                ' reflects the outdoor unit type, the system temperature unit and
                                ' the server type.
                                indoor.ControlLink.Mode = SettingUtility.InitializeControlModeEntity(indoor, setting.SystemSetting.TemperatureUnit, setting.ServerType)

                            Case "interfaceno"

                                If settingValue Is Nothing Then Throw New ApplicationException(Me(MessageID.M214, startColIndex + colIndex + 1, rowIndex + 1))
                                ' Text that cannot be parsed becomes -1 so that it fails the range
                                ' check below instead of keeping an earlier value.
                                If Int32.TryParse(settingValue.ToString(), indoor.InterfaceNo) = False Then
                                    indoor.InterfaceNo = -1
                                End If
                                outdoor.InterfaceNo = indoor.InterfaceNo

                                ' Valid interface numbers run from 1 to the length of the
                                ' TcsNetInterface array.
                                Dim maxInterfaceNo As Integer = setting.BACnetServerSetting.TcsNetInterface.Length
                                If indoor.InterfaceNo < 1 OrElse indoor.InterfaceNo > maxInterfaceNo Then
                                    Throw New ApplicationException(String.Format(errorOutputFormat, Me(MessageID.M1805, Me(MessageID.M273)), rowIndex + 1))
                                End If

                                ' A slot whose InterfaceNo is 0 is free. A new interface number
                                ' fills the first free slot and raises TcsNetCount, and a number
                                ' already present is left alone. If every slot holds a different
                                ' number, nothing is recorded.
                                For i As Integer = 0 To setting.BACnetServerSetting.TcsNetInterface.Length - 1

                                    If setting.BACnetServerSetting.TcsNetInterface(i).InterfaceNo = indoor.InterfaceNo Then Exit For

                                    If setting.BACnetServerSetting.TcsNetInterface(i).InterfaceNo = 0 Then
                                        setting.BACnetServerSetting.TcsNetInterface(i).InterfaceNo = indoor.InterfaceNo
                                        setting.BACnetServerSetting.TcsNetCount += 1
                                        Exit For
                                    End If

                                Next i

                                '室内機のインターフェイスの上限を超えていないか
                                Dim indoorInterfaceCount As Integer = setting.ZoneSetting.GetindoorListToInterface(indoor.Server, indoor.InterfaceNo).Count
                                ' The count already includes this row, because the indoor unit was
                                ' added at the "no" column, so up to 64 indoor units per interface
                                ' are accepted.
                                If indoorInterfaceCount > MaxLineIndoorMultiRemote Then
                                    Throw New ApplicationException(String.Format(errorOutputFormat, Me(MessageID.M275, Me(MessageID.M273), MaxLineIndoorMultiRemote), rowIndex + 1)) '行：%1$sの数は%2$d個を超えてはいけません。
                                End If

                            Case "centraladdress"

                                ' The cell is read only when the column was detected; otherwise
                                ' CentralAddress keeps its existing value. Accepted values are 0
                                ' to MaxLineIndoorMultiRemote, and any value above 0 sets the
                                ' option flag.
                                If existCentralAddressColumn Then
                                    If settingValue Is Nothing Then Throw New ApplicationException(Me(MessageID.M214, startColIndex + colIndex + 1, rowIndex + 1))
                                    If Int32.TryParse(settingValue.ToString(), indoor.CentralAddress) = False Then
                                        indoor.CentralAddress = -1
                                    End If

                                    If indoor.CentralAddress < 0 OrElse indoor.CentralAddress > MaxLineIndoorMultiRemote Then
                                        Throw New ApplicationException(String.Format(errorOutputFormat, Me(MessageID.M1805, Me(MessageID.M1830)), rowIndex + 1)) ' 中央アドレスが間違っています
                                    End If
                                    'UIから入ってくる場合Flagを立てます。
                                    If indoor.CentralAddress > 0 Then setting.OptionSetting.CentralAddresCheck = True
                                End If

                            Case "lineaddress"

                                If settingValue Is Nothing Then Throw New ApplicationException(Me(MessageID.M214, startColIndex + colIndex + 1, rowIndex + 1))
                                ' As with the other numeric fields, unparsable text becomes -1 and
                                ' fails the range check below. The indoor and outdoor units share
                                ' the line address.
                                If Int32.TryParse(settingValue.ToString(), indoor.LineAddress) = False Then
                                    indoor.LineAddress = -1
                                End If
                                outdoor.LineAddress = indoor.LineAddress

                                Dim minAddress As Integer = 0
                                Dim maxAddress As Integer = 0

                                ' The kinds are tested in the order multi, custom, generic, which
                                ' differs from the model-name check above. The ranges are: multi
                                ' 1–28, custom 1–30, generic only 31, and anything else 0–32.
                                If indoor.IsMulti Then
                                    minAddress = 1
                                    maxAddress = MultiLineAddressMaximum
                                ElseIf indoor.IsCustom Then
                                    minAddress = 1
                                    maxAddress = CustomLineAddressMaximum
                                ElseIf indoor.IsGeneric Then
                                    minAddress = 31
                                    maxAddress = 31
                                Else
                                    minAddress = 0
                                    maxAddress = LineAddressMaximum
                                End If

                                If indoor.LineAddress < minAddress OrElse indoor.LineAddress > maxAddress Then
                                    Throw New ApplicationException(String.Format(errorOutputFormat, Me(MessageID.M1805, Me(MessageID.M1811)), rowIndex + 1)) '無効な行アドレスです
                                End If

                                ' Continue For moves to the next column, so custom and generic
                                ' units are never looked up or registered in OutdoorSettings;
                                ' their outdoor object stays local to the row.
                                If indoor.IsCustom OrElse indoor.IsGeneric Then Continue For

                                ' Rows that share a server, interface and line address describe
                                ' one outdoor unit, so the unit name and combination model must
                                ' match what was already read for that address.
                                For Each o In setting.OutdoorSettings.GetOutdoorListToInterface(outdoor.Server, outdoor.InterfaceNo)
                                    If o.LineAddress = outdoor.LineAddress Then
                                        If o.UnitName <> outdoor.UnitName Then Throw New ApplicationException(String.Format(errorOutputFormat, Me(MessageID.M1812, Me(MessageID.M1807)), rowIndex + 1))
                                        If o.CombinatedModel <> outdoor.CombinatedModel Then Throw New ApplicationException(String.Format(errorOutputFormat, Me(MessageID.M1812, Me(MessageID.M1813)), rowIndex + 1))
                                    End If
                                Next

                                ' When that address already has an outdoor unit, the stored object
                                ' replaces the row's local one, so all rows on the address share a
                                ' single OutdoorSetting and it is not added again.
                                For Each o As OutdoorSetting In setting.OutdoorSettings
                                    If o.Server = outdoor.Server AndAlso o.InterfaceNo = outdoor.InterfaceNo AndAlso o.LineAddress = outdoor.LineAddress Then
                                        outdoor = o
                                        existOutdoor = True
                                        Exit For
                                    End If
                                Next

                                If existOutdoor Then Continue For

                                ' Numbering continues after the last unit. If GetNewUnitNo returns
                                ' 4, num is 3; if unit 3 exists with a two-character
                                ' CombinatedModel, num becomes 5 and the new unit gets No 6.
                                Dim num As Integer = setting.OutdoorSettings.GetNewUnitNo - 1
                                Dim lastOutdoor As OutdoorSetting = setting.OutdoorSettings.GetOutdoorSetting(num)

                                If Not lastOutdoor Is Nothing Then
                                    num += lastOutdoor.CombinatedModel.Length
                                End If

                                outdoor.No = num + 1
                                setting.OutdoorSettings.Add(outdoor)

                                '室外機のインターフェイスの上限を超えていないか
                                Dim outdoorInterfaceCount As Integer = setting.OutdoorSettings.GetOutdoorListToInterface(outdoor.Server, outdoor.InterfaceNo).Count
                                ' The count includes the unit just added, so at most 24 outdoor
                                ' units per interface are allowed.
                                If outdoorInterfaceCount > MaxLineOutdoorMultiRemote Then
                                    Throw New ApplicationException(String.Format(errorOutputFormat, Me(MessageID.M274, Me(MessageID.M272), MaxLineOutdoorMultiRemote), rowIndex + 1)) '行：%1$sの数は%2$d個を超えてはいけません。
                                End If

                            Case "modelno"

                                If settingValue Is Nothing Then Throw New ApplicationException(Me(MessageID.M214, startColIndex + colIndex + 1, rowIndex + 1))

                                ' This overwrites the ModelNo set from the "no" column; ModelID
                                ' keeps the row number. The new value must be 1 to 64.
                                If Int32.TryParse(settingValue.ToString(), indoor.ModelNo) = False Then
                                    indoor.ModelNo = -1
                                End If

                                If indoor.ModelNo < 1 OrElse indoor.ModelNo > MaxLineIndoorMultiRemote Then
                                    Throw New ApplicationException(String.Format(errorOutputFormat, Me(MessageID.M1805, Me(MessageID.M1831)), rowIndex + 1)) '無効なモデルIDです
                                End If

                                ' Only the current unit is excluded, by Equals, because it is
                                ' already in the zone list. Another unit on the same server and
                                ' interface with the same line address and ModelNo is a duplicate.
                                For Each i As IndoorSetting In setting.ZoneSetting.GetindoorListToInterface(indoor.Server, indoor.InterfaceNo)
                                    If Not i.Equals(indoor) AndAlso i.LineAddress = indoor.LineAddress AndAlso i.ModelNo = indoor.ModelNo Then
                                        Throw New ApplicationException(String.Format(errorOutputFormat, Me(MessageID.M235), rowIndex + 1)) '行：%1$s室内機の型式IDが既に存在しています。
                                    End If
                                Next i

                            Case "parentid"

                                If settingValue Is Nothing Then Throw New ApplicationException(Me(MessageID.M214, startColIndex + colIndex + 1, rowIndex + 1))

                                ' Only parsing is checked here; the 0 to MaxRow range and the
                                ' parent link are checked after all rows are read.
                                If Int32.TryParse(settingValue.ToString(), indoor.ParentID) = False Then
                                    Throw New ApplicationException(String.Format(errorOutputFormat, Me(MessageID.M1805, Me(MessageID.M1824)), rowIndex + 1))
                                End If

                            Case Else

                                ' Any other field is converted by the template's declared type and
                                ' set on the indoor unit by property name through reflection.
                                If settingValue Is Nothing Then Throw New ApplicationException(Me(MessageID.M214, startColIndex + colIndex + 1, rowIndex + 1))

                                Dim setValue = ConvertValue(settingValue.ToString(), formatData.Type)
                                VALRIVIA.Framework.Util.ReflectionUtils.SetPropertyValue(propertyName, indoor, setValue)
                        End Select
                    End If
                Next colIndex

                ' After all columns are read, a non-multi indoor unit must have the same power
                ' meter channel as its outdoor unit.
                If Not indoor.IsMulti AndAlso indoor.PowerMeterChannel <> outdoor.PowerMeterChannel Then Throw New ApplicationException(String.Format(errorOutputFormat, Me(MessageID.M1837), rowIndex + 1)) ' 行：%1$s室外機と室内機の積算チャンネル数が一致しません。

            Next rowIndex

            ' The second pass needs every row in place, because parent and child links can point
            ' forward or back.
            SetProgress(Me(MessageID.M109), True)
            Dim list = setting.ZoneSetting.GetIndoorList()
            For Each t In list

                ' groupphcount starts at 0 for a parent and -1 for a non-parent; each child found
                ' pointing at a parent adds 1. The GroupType check below relies on these starting
                ' values.
                Dim groupphcount As Integer = 0
                Dim isExistParent As Boolean = t.IsParent

                If Not t.IsParent Then
                    groupphcount = -1
                End If

                ' The ParentID range is checked here rather than per row; 0 is allowed.
                If t.ParentID < 0 OrElse t.ParentID > MaxRow Then
                    Throw New ApplicationException(String.Format(errorOutputFormat, Me(MessageID.M1805, Me(MessageID.M1824)), startRowIndex + t.No))
                End If

                For Each i In list
                    If t Is i Then Continue For

                    ' Two parent units on the same server and interface may not share a central
                    ' address above 0.
                    If t.Server = i.Server AndAlso t.InterfaceNo = i.InterfaceNo AndAlso t.IsParent AndAlso i.IsParent AndAlso t.CentralAddress > 0 AndAlso i.CentralAddress > 0 AndAlso t.CentralAddress = i.CentralAddress Then
                        Throw New ApplicationException(String.Format(errorOutputFormat, Me(MessageID.M278), startRowIndex + i.No))
                    End If


                    ' Unit i is a child of parent t when i.ParentID equals t.ModelID. Both must be
                    ' multi units, and the child must match the parent's central address and then,
                    ' in order, floor, tenant, area, door lock, fire alarm and power meter
                    ' channel; the first field that differs is the one reported.
                    If t.IsParent AndAlso t.ModelID = i.ParentID Then

                        If Not t.IsMulti Then
                            Throw New ApplicationException(String.Format(errorOutputFormat, Me(MessageID.M1838), startRowIndex + i.No)) '親機タイプが無効です。
                        End If

                        If Not i.IsMulti Then
                            Throw New ApplicationException(String.Format(errorOutputFormat, Me(MessageID.M1839), startRowIndex + i.No)) '室内機のタイプが無効です。
                        End If

                        groupphcount += 1

                        If t.CentralAddress <> i.CentralAddress Then
                            Throw New ApplicationException(String.Format(errorOutputFormat, Me(MessageID.M1825, Me(MessageID.M1830)), startRowIndex + i.No)) '%1$sは信号単位でセッティングしてください。
                        End If

                        Dim fieldName As Integer = 0

                        If t.FloorNo <> i.FloorNo Then
                            fieldName = MessageID.M1815
                        ElseIf t.TenantNo <> i.TenantNo Then
                            fieldName = MessageID.M1816
                        ElseIf t.AreaNo <> i.AreaNo Then
                            fieldName = MessageID.M1817
                        ElseIf t.DoorLockChannel <> i.DoorLockChannel Then
                            fieldName = MessageID.M1818
                        ElseIf t.FireAlarmChannel <> i.FireAlarmChannel Then
                            fieldName = MessageID.M1819
                        ElseIf t.PowerMeterChannel <> i.PowerMeterChannel Then
                            fieldName = MessageID.M1820
                        End If

                        If fieldName > 0 Then
                            Throw New ApplicationException(String.Format(errorOutputFormat, Me(MessageID.M1825, Me(fieldName)), startRowIndex + i.No)) '%1$sは信号単位でセッティングしてください。
                        End If

                    End If

                    ' A non-parent unit that another unit names as its parent makes that row
                    ' invalid.
                    If Not t.IsParent AndAlso t.ModelID = i.ParentID Then

                        Throw New ApplicationException(String.Format(errorOutputFormat, Me(MessageID.M1835), startRowIndex + i.No)) '行：%1$s室内機のタイプは無効です。
                    End If

                    ' A non-parent unit passes only if some other unit's ModelID equals its
                    ' ParentID. A parent unit counts as having a parent from the start.
                    If Not t.IsParent AndAlso t.ParentID = i.ModelID Then

                        isExistParent = True
                    End If

                Next

                If Not isExistParent Then
                    Throw New ApplicationException(String.Format(errorOutputFormat, Me(MessageID.M1829, t.ParentID), startRowIndex + t.No))
                End If

                ' GroupType must agree with the count. Individual needs 0, which also means the
                ' unit is a parent with no children. Parent needs at least one child, and children
                ' plus itself must not exceed GetMaxFamily: 3 children give a family of 4. Child
                ' needs -1, meaning a non-parent.
                Select Case t.GroupType

                    Case GroupTypes.Individual
                        If groupphcount <> 0 Then
                            Throw New ApplicationException(String.Format(errorOutputFormat, Me(MessageID.M1826), startRowIndex + t.No)) '行：%1$sユニットタイプが一致しません。
                        End If
                    Case GroupTypes.Parent
                        If groupphcount < 1 Then
                            Throw New ApplicationException(String.Format(errorOutputFormat, Me(MessageID.M1826), startRowIndex + t.No)) '行：%1$sユニットタイプが一致しません。
                        End If
                        If groupphcount + 1 > ConstUtility.GetMaxFamily Then
                            Throw New ApplicationException(String.Format(errorOutputFormat, Me(MessageID.M246), startRowIndex + t.No)) '親機に紐付け可能な子機の台数を超えています。
                        End If
                    Case GroupTypes.Child
                        If groupphcount > -1 Then
                            Throw New ApplicationException(String.Format(errorOutputFormat, Me(MessageID.M1826), startRowIndex + t.No)) '行：%1$sユニットタイプが一致しません。
                        End If
                End Select

            Next


            '室内機を持たない室外機を確認する
            For Each o As OutdoorSetting In setting.OutdoorSettings

                ' Each registered outdoor unit needs at least one connected parent indoor unit;
                ' the first connected unit's row is used in the message.
                Dim indoorList As List(Of IndoorSetting) = setting.ZoneSetting.GetConnectedIndoorList(o, False)
                Dim notExist As Boolean = True
                For Each i As IndoorSetting In indoorList
                    If i.IsParent Then
                        notExist = False
                    End If
                Next i
                If notExist Then
                    Throw New ApplicationException(String.Format(errorOutputFormat, Me(MessageID.M244), startRowIndex + indoorList(0).No)) '行：%1$s室内機を持たない室外機は存在しません。
                End If

            Next

            'Excel台数超えているか
            If setting.OutdoorSettings.Count > MaxOutdoorUnits Then
                ' The whole system may hold at most 60 outdoor units.
                Throw New ApplicationException(Me(MessageID.M1843, MaxOutdoorUnits)) ' 同一システム内に設定可能な室外機台数は最大%1$d台です。
            End If

        End Sub

#End Region 'Methods(Utility)

#Region " Methods(Public) "

        ''' <summary>
        ''' 処理最大値を取得する
        ''' </summary>
        Public Overrides Function GetMaxProcess() As Integer
            ' MaxRow is added because GetCheckBody reports one progress step per body row on top
            ' of the base steps.
            Return MaxRow + MyBase.GetMaxProcess()
        End Function

#End Region 'Methods(Public)

    End Class

End Namespace
