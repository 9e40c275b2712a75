' Reads an Excel template of equipment rows into a new Settings object and hands it over only when
' every check passes. ImportTemplate builds and initialises the Settings, loads the workbook and
' checks the sheet, then calls the header reader and GetCheckBody in that order. GetCheckBody
' scans up to 128 body rows. Each row creates an indoor unit and either creates an outdoor unit or
' joins an existing one, and each cell is validated as it is read. After the rows it runs
' cross-row checks on parent and child groups, outdoor parents and name counts. Every failure is
' raised as an ApplicationException, which ImportTemplate turns into a Cancelled state with the
' message.
Option Strict Off
Option Explicit On

Imports Midarel.SFC.Controller
Imports Midarel.Entity
Imports Midarel.SFC.Utility
Imports System.IO

Namespace Manager
    ''' <summary>
    ''' Excel管理クラス
    ''' </summary>
    Public Class CompliantExcelManager
        Inherits AbstractExcelManager


#Region " 定数宣言 "


        ''' <summary>ユニット台数の最大値</summary>
        Private Const MaxRowCm As Integer = 128
        ''' <summary>最大通信回線数(室外機)</summary>
        Private Const MaxLineOutdoorCm As Integer = 24
        ''' <summary>最大通信回線数(室内機)</summary>
        Private Const MaxLineIndoorCm As Integer = 64
        ''' <summary>I/O入力機器の最大チャネル数</summary>
        Private Const MaxIoInputChannelCm As Integer = 8

        ''' <summary>回線アドレスの最小値</summary>
        Private Const LineAddressMinimum As Integer = 0
        ''' <summary>回線アドレスの最大値</summary>
        Private Const LineAddressMaximum As Integer = 32

        ''' <summary>回線アドレスの最小値（M-NET)</summary>
        Private Const MultiLineAddressMinimum As Integer = 1
        ''' <summary>回線アドレスの最大値（M-NET）</summary>
        Private Const MultiLineAddressMaximum As Integer = 28

        ''' <summary>回線アドレスの最小値（専用）</summary>
        Private Const CustomLineAddressMinimum As Integer = 1
        ''' <summary>回線アドレスの最大値（専用）</summary>
        Private Const CustomLineAddressMaximum As Integer = 30

        ''' <summary>回線アドレスの最小値（空冷・GHP・総合）</summary>
        Private Const OtherLineAddressMinimum As Integer = 31
        ''' <summary>回線アドレスの最大値（空冷・GHP・総合）</summary>
        Private Const OtherLineAddressMaximum As Integer = 31

        ''' <summary>フロア名称の最大登録数</summary>
        Private Const FloorMaxNamesCm As Integer = 32
        ''' <summary>テナント名称の最大登録数</summary>
        Private Const TenantMaxNamesCm As Integer = 32
        ''' <summary>エリア名称の最大登録数</summary>
        Private Const AreaMaxNamesCm As Integer = 64

#End Region


#Region " 初期化 "

        ''' <summary>
        ''' コンストラクタ
        ''' </summary>
        ''' <param name="messageManager">メッセージマネージャ</param>
        ''' <param name="systemDefault">デフォルト情報</param>
        Public Sub New(ByVal messageManager As VALRIVIA.Framework.UI.Forms.Control.MessageManager, _
                       ByVal systemDefault As Entity.SystemModelDefault, ByVal paramater As Entity.Parameter)
            ' Only passes the message manager, system defaults and parameter to the base class;
            ' this class adds no state of its own.
            MyBase.New(messageManager, systemDefault, paramater)
        End Sub

#End Region


#Region " インポート "

        ''' <summary>
        ''' Excelテンプレートのインポート
        ''' </summary>
        ''' <param name="openPath">開くExcelファイルのパス</param>
        Public Overrides Sub ImportTemplate(ByVal openPath As String)
            ' Exactly one of three process states is raised per call: Finished after a full
            ' import, Cancelled with the message text for ApplicationException (all validation
            ' errors below), or Cancelled with the whole exception object for anything else, such
            ' as a FormatException from Convert.ToInt32 on non-numeric text.
            Try
                ' Opening progress message; the per-row steps in GetCheckBody are counted into
                ' GetMaxProcess, so both must stay in step.
                Me.SetProgress(Me(MessageID.M106))

                ' Server and country type are copied onto the new Settings before
                ' InitializeSystemSetting runs, so that call sees them; CountryType is read again
                ' later to decide whether fire alarm cells are processed.
                Dim setting As New Settings(Me.SystemDefault.SystemType)
                setting.ServerType = Me.SystemDefault.ServerType
                setting.CountryType = Me.SystemDefault.CountryType

                ' 初期設定情報（システム／サーバー設定）を取得する
                Utility.SettingUtility.InitializeSystemSetting(setting)

                ' The Using block releases the controller on every exit path, including the
                ' validation exceptions thrown from GetCheckBody.
                Using excel As New ExcelController
                    Try
                        ' Only IOException is rewrapped, so a file that cannot be opened is
                        ' reported through the plain-message Cancelled branch rather than with the
                        ' full exception.
                        excel.Load(openPath)
                    Catch ex As System.IO.IOException
                        Throw New ApplicationException(ex.Message)
                    End Try

                    ' The sheet is checked before any cell is read, and one progress step is
                    ' recorded once the check passes.
                    Me.CheckSheetSetting(excel)
                    Me.SetProgress()

                    ' 初期設定情報（サーバー設定）を取得する
                    Utility.SettingUtility.InitializeServerSetting(setting)

                    ' The interfaceno column later accepts only 1 to TcsNetInterface.Length, so
                    ' these two assignments give the first two entries the numbers 1 and 2 that
                    ' rows refer to.
                    setting.CompliantSetting.TcsNetInterface(0).InterfaceNo = 1
                    setting.CompliantSetting.TcsNetInterface(1).InterfaceNo = 2

                    ' 設定情報を登録する
                    Dim template As TemplateEntity
                    ' The template chosen by SheetFormatName supplies both the header layout and
                    ' the body field definitions used by the two readers below.
                    template = TemplateCollection.GetTemplate(Me.SheetFormatName)

                    ' The header is read before the body; GetCheckBody copies DemandNo,
                    ' SubTotalZoneLevel and TallyClassification from ZoneSetting into every indoor
                    ' unit, so whatever the header step stores there is already in place.
                    Me.GetCheckHeader(excel, setting, template)
                    Me.GetCheckBody(excel, setting, template)
                End Using

                ' _settings is replaced only after both readers return without throwing; on any
                ' failure the previously held settings stay as they were.
                Me._settings = setting

                ' Finished is signalled only on the success path, after _settings has been
                ' assigned.
                Me.OnProcessStateChange(VALRIVIA.Framework.UI.Forms.Control.ProcessState.Finished)

            Catch ex As ApplicationException
                Me.OnProcessStateChange(VALRIVIA.Framework.UI.Forms.Control.ProcessState.Cancelled, ex.Message)

            Catch ex As Exception
                Me.OnProcessStateChange(VALRIVIA.Framework.UI.Forms.Control.ProcessState.Cancelled, ex)

            End Try
        End Sub

        ''' <summary>
        ''' シートの設定情報（機器）を取得する
        ''' </summary>
        ''' <param name="excel">Excel操作クラス</param>
        ''' <param name="setting">設定情報</param>
        ''' <param name="template">Excelのテンプレート情報</param>
        Private Sub GetCheckBody(ByVal excel As ExcelController, ByVal setting As Settings, ByVal template As TemplateEntity)
            '' データの取得先を検索するための情報
            '' データの取得元：Excelシート（シート名とヘッダー名）
            Dim tmpBodyTemplate As FormatEntity = template.GetTemplate(FormatAreas.Body)

            ''開始行と開始列を取得する
            Dim firstRNo As Integer = Convert.ToInt32(tmpBodyTemplate.SubValue(0)) '' 開始行
            ' SubValue(0) and SubValue(1) of the Body template give the first data row and first
            ' data column; Field templates are then looked up by column offset from this start
            ' column.
            Dim firstCNo As Integer = Convert.ToInt32(tmpBodyTemplate.SubValue(1)) '' 開始列

            ' This header is used as a format string with the message as argument 0 and the row as
            ' argument 1; every row and column index is passed plus one when shown in a message.
            Dim errorMsgHeader As String = Me(MessageID.M1833) '' エラーメッセージのヘッダー

            '' Body部一覧（シート名）を取得する
            Dim bodyHeaderValues() As String = tmpBodyTemplate.Value.Split(","c)

            '' 集中アドレス情報の列が存在するかチェック
            Dim isExistCentralAddressColumn As Boolean = CheckCentralAddressColumn(excel, template, firstRNo, MaxRowCm, _
                                                                                   firstCNo, bodyHeaderValues.Length)

            ' Holds the first blank row seen, or 0. A blank row is allowed only if no filled row
            ' follows it. Example: start row 5, rows 5 and 6 filled, row 7 blank, row 8 filled
            ' gives error M1842 naming 8 (7 + 1). Trailing blank rows up to the 128-row window are
            ' simply skipped.
            Dim tmpNullRowNo As Integer = 0 '' Excelシートの空行を取得
            ' Exactly MaxRowCm (128) rows are scanned from the start row; anything below that
            ' window is ignored, which also caps the unit count at 128.
            For rNo As Integer = firstRNo To firstRNo + MaxRowCm - 1 Step 1
                ' Progress counts rows 1 to 128 relative to the start row, matching the 128 that
                ' GetMaxProcess adds.
                Me.SetProgress(Me(MessageID.M108, New Object() {rNo - firstRNo + 1}), True)
                Dim hasValue As Boolean = False '' データの存在フラグ
                ' The blank test skips the first body column, so a row whose only value sits in
                ' the first column counts as blank. With 10 header names and start column 2,
                ' columns 3 to 11 are tested.
                For cNo As Integer = (firstCNo + 1) To bodyHeaderValues.Length + firstCNo - 1 Step 1
                    '' データの値を取得
                    Dim tmpValue As Object = excel.GetValue(cNo, rNo)
                    '' データが空ではない場合は存在するものとする
                    If tmpValue IsNot Nothing AndAlso (Not String.IsNullOrEmpty(tmpValue.ToString())) Then
                        ' One non-empty cell is enough to treat the row as data; the rest of the
                        ' test is skipped.
                        hasValue = True
                        Exit For
                    End If
                Next
                '' 1行で1件も値が存在しない場合は空行かどうかをチェックする
                If Not hasValue Then
                    ' Only the first blank row is remembered; later blank rows do not move it.
                    If tmpNullRowNo = 0 Then tmpNullRowNo = rNo
                    Continue For
                End If

                ' Reaching here means the row has data, so any blank row recorded earlier sits
                ' between filled rows.
                If tmpNullRowNo > 0 Then
                    '' 空行がある場合はエラーとする
                    Throw New System.ApplicationException(Me(MessageID.M1842, New Object() {tmpNullRowNo + 1}))
                End If

                ' Both unit objects stay Nothing until the "no" field is read, and the later field
                ' cases dereference them, so the template must place "no" before the other fields.
                ' isCombine becomes True when this row joins an outdoor unit already registered,
                ' and the channel checks read it.
                Dim outdoorSetting As OutdoorSetting = Nothing
                Dim indoorSetting As IndoorSetting = Nothing
                Dim isCombine As Boolean = False

                ' Columns are walked from offset 0, and each offset selects the Field template
                ' whose key is the offset as text; offsets with no Field template are skipped
                ' without reading their meaning.
                For cNo As Integer = 0 To bodyHeaderValues.Length - 1 Step 1
                    '' データの値を取得
                    Dim recordValue As Object = excel.GetValue(firstCNo + cNo, rNo)

                    '' シートのデータ定義情報を取得する
                    Dim bodyTemplate As FormatEntity = template.GetTemplate(FormatAreas.Field, cNo.ToString())

                    If bodyTemplate IsNot Nothing Then

                        Dim bodyValue As String = bodyTemplate.Value
                        Dim bodyValues() As String = Nothing

                        '' カンマで区切られている場合は文字列を分割する
                        If bodyValue.IndexOf(",") > 0 Then
                            bodyValues = bodyValue.Split(","c)
                            bodyValue = bodyValues(0)
                        End If

                        ' Field names are matched case-insensitively, but the original spelling in
                        ' bodyValue is what later builds reflection property names.
                        Select Case bodyValue.ToLowerInvariant()

                            Case "no"
                                '' 機器番号の場合
                                If recordValue Is Nothing Then
                                    '' データ無し
                                    Throw New ApplicationException(Me(MessageID.M214, New Object() {firstCNo + cNo + 1, rNo + 1}))
                                End If
                                ' Fresh unit objects are created per row here, so every other
                                ' field of the row writes into these instances.
                                outdoorSetting = New OutdoorSetting
                                indoorSetting = New IndoorSetting

                                ' The first body column holds the unit number. Convert.ToInt32
                                ' accepts numeric cells; text that is not a number raises a
                                ' FormatException, which ends in the generic Cancelled branch
                                ' instead of a row message.
                                Dim indoorNo As Integer = Convert.ToInt32(recordValue)
                                ' The number must be between 1 and 128 and not already used by an
                                ' indoor unit in ZoneSetting; a repeated number fails with the
                                ' same message as an out-of-range one.
                                If indoorNo < 1 OrElse indoorNo > MaxRowCm OrElse _
                                    setting.ZoneSetting.GetIndoorSetting(indoorNo) IsNot Nothing Then
                                    '' 機器の登録上限数を超えた
                                    Throw New System.ApplicationException( _
                                        String.Format(errorMsgHeader, Me(MessageID.M1805, Me(MessageID.M1806)), _
                                                      rNo + 1))
                                End If

                                ' ModelID keeps the unit number for the parent and child matching
                                ' against ParentID. ModelNo starts with the same value but may be
                                ' overwritten by the modelno column.
                                indoorSetting.ModelNo = indoorNo
                                indoorSetting.ModelID = indoorNo

                                '' ゾーン階層情報を設定する
                                indoorSetting.DemandNo = setting.ZoneSetting.DemandNo
                                ' These zone level values are copied from ZoneSetting into every
                                ' indoor unit rather than read from the row.
                                indoorSetting.SubTotalZoneLevel = setting.ZoneSetting.SubTotalZoneLevel
                                indoorSetting.TallyClassification = setting.ZoneSetting.TallyClassification

                                ' Every unit is placed on server 0, and all per-interface counts
                                ' and duplicate searches below are keyed by server and interface
                                ' number.
                                indoorSetting.Server = 0
                                outdoorSetting.Server = indoorSetting.Server

                                ' The indoor unit is registered before its remaining columns are
                                ' read. The later interface count and the model number duplicate
                                ' search therefore already include this row, which is why the
                                ' duplicate loop skips the unit itself.
                                setting.ZoneSetting.Add(indoorSetting)
                                ' The indoor unit count is refreshed after each row, so a failing
                                ' row leaves it counting the rows registered so far.
                                setting.SystemSetting.IndoorUnitCount = setting.ZoneSetting.GetIndoorList().Count

                            ' Unit names go to the outdoor or indoor unit according to the second
                            ' part of the field value.
                            Case "unitname"
                                If recordValue Is Nothing Then
                                    '' データ無し
                                    Throw New ApplicationException(Me(MessageID.M214, New Object() {firstCNo + cNo + 1, rNo + 1}))
                                End If

                                Dim unitName As String = recordValue.ToString()

                                '' 文字チェック(空文字以外)
                                Dim outdoorMsgId As Integer = 0

                                ' The name is stored on the chosen unit before validation, so an
                                ' invalid name is assigned and then rejected. outdoorMsgId only
                                ' picks the label shown in the error message.
                                Select Case bodyValues(1).ToLowerInvariant()

                                    Case "outdoor"
                                        outdoorMsgId = MessageID.M1807
                                        outdoorSetting.UnitName = unitName

                                    Case "indoor"
                                        outdoorMsgId = MessageID.M1814
                                        indoorSetting.UnitName = unitName

                                End Select

                                ' CheckInputString returns 0 for an accepted string and a message
                                ' ID greater than 0 for a rejected one; that ID becomes the error
                                ' text with the unit label as its argument.
                                Dim result As Integer = CheckInputString(unitName, bodyTemplate)

                                If result > 0 Then
                                    Throw New ApplicationException( _
                                        String.Format(errorMsgHeader, Me(result, Me(outdoorMsgId)), rNo + 1))
                                End If

                            ' The combined model text is stored first, and SetOutdoorSetting then
                            ' fills the outdoor unit from it; False means the model is unknown and
                            ' error M1808 names the text.
                            Case "combinationmodel"
                                ' 組み合わせ型式の場合

                                If recordValue Is Nothing Then
                                    '' データ無し
                                    Throw New ApplicationException(Me(MessageID.M214, New Object() {firstCNo + cNo + 1, rNo + 1}))
                                End If

                                ' Outdoor 型式番号を設定
                                outdoorSetting.CombinatedModel = recordValue.ToString()

                                If Not Me.SetOutdoorSetting(outdoorSetting) Then
                                    '' 機器の登録上限数を超えた
                                    Throw New System.ApplicationException( _
                                        String.Format(errorMsgHeader, Me(MessageID.M1808, outdoorSetting.CombinatedModel), _
                                                      rNo + 1))
                                End If
                                Exit Select

                            Case "modelname"
                                ' 型式の場合(Indoor)
                                If recordValue Is Nothing Then
                                    '' データ無し
                                    Throw New ApplicationException(Me(MessageID.M214, New Object() {firstCNo + cNo + 1, rNo + 1}))
                                End If

                                ' Indoor 型式番号を設定
                                indoorSetting.ModelName = recordValue.ToString()
                                ' capacityNo is filled by SetIndoorSetting and then compared with
                                ' the outdoor unit's CapacityNo in the type checks below.
                                Dim capacityNo As Integer = 0 '' 能力値

                                ' SetIndoorSetting resolves the indoor model name into its unit
                                ' data; False rejects the row with M1809 naming the model.
                                If Not Me.SetIndoorSetting(indoorSetting, capacityNo) Then
                                    '' 機器の登録上限数を超えた
                                    Throw New System.ApplicationException( _
                                        String.Format(errorMsgHeader, Me(MessageID.M1809, indoorSetting.ModelName), _
                                                      rNo + 1))
                                End If

                                ' A model that resolves but leaves UnitType or ModelType as None
                                ' is also rejected, so the type checks below always see resolved
                                ' types.
                                If indoorSetting.UnitType = UnitTypes.None _
                                    OrElse indoorSetting.ModelType = ModelTypes.None Then

                                    Throw New System.ApplicationException( _
                                        String.Format(errorMsgHeader, Me(MessageID.M1832, indoorSetting.ModelName), _
                                                      rNo + 1))
                                End If

                                '' 型式が同じ場合、専用・汎用・M-NETAC型式を同じにする。
                                Dim reload As Boolean = True
                                ' reload is fixed at True, so this chain tests IsCustom, then
                                ' IsGeneric, then IsMulti in that order. A custom or generic
                                ' indoor unit needs an outdoor unit of the same kind with the same
                                ' capacityNo. A multi indoor unit needs every UnitType bit of the
                                ' outdoor unit set in its capacity's UnitType: capacity bits 0110
                                ' with outdoor 0100 pass, outdoor 1000 gives 0 and error M241.
                                ' After these checks the indoor unit's UnitType is overwritten
                                ' with the outdoor value.
                                If reload = indoorSetting.IsCustom Then
                                    ' Both conditions must hold, so a custom outdoor unit with a
                                    ' different capacity fails just as a non-custom outdoor unit
                                    ' does.
                                    If Not (outdoorSetting.IsCustom AndAlso capacityNo = outdoorSetting.CapacityNo) Then
                                        Throw New System.ApplicationException( _
                                            String.Format(errorMsgHeader, Me(MessageID.M1834, indoorSetting.ModelName), _
                                                          rNo + 1))
                                    End If
                                ElseIf reload = indoorSetting.IsGeneric Then
                                    If Not (outdoorSetting.IsGeneric AndAlso capacityNo = outdoorSetting.CapacityNo) Then
                                        Throw New System.ApplicationException( _
                                            String.Format(errorMsgHeader, Me(MessageID.M1834, indoorSetting.ModelName), _
                                                          rNo + 1))
                                    End If
                                ElseIf reload = indoorSetting.IsMulti _
                                    AndAlso (Parameter.EquipmentEntity.GetIndoorCapacity(Convert.ToInt32(indoorSetting.ModelType), indoorSetting.CapacityNo).UnitType And outdoorSetting.UnitType) <> outdoorSetting.UnitType Then

                                    ' The model lookups only supply display names for the M241
                                    ' message; when a lookup returns Nothing, the enum value's
                                    ' text is shown instead.
                                    Dim indoorModel As IndoorModel = Parameter.EquipmentEntity.GetIndoorModel(Convert.ToInt32(indoorSetting.ModelType))
                                    Dim outdoorModel As OutdoorModel = Parameter.EquipmentEntity.GetOutdoorModel(Convert.ToInt32(outdoorSetting.UnitType))
                                    Throw New System.ApplicationException( _
                                        String.Format(errorMsgHeader, Me(MessageID.M241, _
                                                                                        If(outdoorModel Is Nothing, outdoorSetting.UnitType.ToString(), outdoorModel.Name), _
                                                                                        outdoorSetting.ModelName, _
                                                                                        If(indoorModel Is Nothing, indoorSetting.ModelType.ToString(), indoorModel.Name), _
                                                                                        indoorSetting.ModelName), rNo + 1))
                                End If

                                '' M-NET
                                indoorSetting.UnitType = outdoorSetting.UnitType

                            ' The interface number links the row to one TcsNetInterface entry;
                            ' outdoor and indoor units share it.
                            Case "interfaceno"
                                ' インターフェース番号
                                If recordValue Is Nothing Then
                                    '' データ無し
                                    Throw New ApplicationException(Me(MessageID.M214, New Object() {firstCNo + cNo + 1, rNo + 1}))
                                End If

                                Dim interfaceNo As String = recordValue.ToString()
                                ' VB passes the property through a temporary and copies the parsed
                                ' value back. On a parse failure the value is forced to -1, so the
                                ' range check below rejects it.
                                If Integer.TryParse(interfaceNo, indoorSetting.InterfaceNo) = False Then
                                    indoorSetting.InterfaceNo = -1
                                End If
                                ' The outdoor unit copies the number before validation; on failure
                                ' the row is abandoned anyway.
                                outdoorSetting.InterfaceNo = indoorSetting.InterfaceNo
                                ' Valid numbers run from 1 to the interface array length, which
                                ' gives 1 or 2 for the two entries numbered in ImportTemplate.
                                If indoorSetting.InterfaceNo < 1 OrElse indoorSetting.InterfaceNo > setting.CompliantSetting.TcsNetInterface.Length Then
                                    Throw New System.ApplicationException( _
                                        String.Format(errorMsgHeader, Me(MessageID.M1805, Me(MessageID.M1810)), _
                                                      rNo + 1))
                                End If

                                '' インターフェース接続可能台数
                                Dim lineIndoor As Integer = setting.ZoneSetting.GetindoorListToInterface(indoorSetting.Server, indoorSetting.InterfaceNo).Count
                                ' The count already includes the current row, so the 64th indoor
                                ' unit on an interface passes and the 65th fails.
                                If lineIndoor > MaxLineIndoorCm Then
                                    '' '{1}は{2}（台)を超えることはできません。
                                    Throw New ApplicationException( _
                                        String.Format(errorMsgHeader, Me(MessageID.M275, Me(MessageID.M272), _
                                                                                        MaxLineIndoorCm), rNo + 1))
                                End If

                            ' When CheckCentralAddressColumn reports no such column, the cell is
                            ' skipped without validation and CentralAddress keeps whatever value
                            ' the indoor unit already had.
                            Case "centraladdress"
                                ' 集中・個別アドレス
                                If Not isExistCentralAddressColumn Then Continue For
                                ' An empty cell is an error only when the column exists.
                                If recordValue Is Nothing Then
                                    '' データ無し
                                    Throw New ApplicationException(Me(MessageID.M214, New Object() {firstCNo + cNo + 1, rNo + 1}))
                                End If

                                Dim centralAddress As String = recordValue.ToString()
                                ' A non-numeric text is turned into -1 so that it fails the 0 to
                                ' 64 range check.
                                If Integer.TryParse(centralAddress, indoorSetting.CentralAddress) = False Then
                                    indoorSetting.CentralAddress = -1
                                End If
                                '' 集中アドレス(0-64)
                                If indoorSetting.CentralAddress < 0 OrElse indoorSetting.CentralAddress > 64 Then
                                    ' Any address from 1 to 64 also switches on the central
                                    ' address option for the whole import; 0 is accepted and
                                    ' leaves the option unchanged.
                                    Throw New System.ApplicationException( _
                                        String.Format(errorMsgHeader, Me(MessageID.M1805, Me(MessageID.M1830)), _
                                                      rNo + 1))
                                ElseIf indoorSetting.CentralAddress > 0 Then
                                    '' '集中・個別アドレス設定' を有効にする
                                    setting.OptionSetting.CentralAddresCheck = True
                                End If

                            ' Line addresses are stored on both units and decide whether this row
                            ' starts a new outdoor unit or joins one already registered.
                            Case "lineaddress"
                                ' 回線アドレス
                                If recordValue Is Nothing Then
                                    '' データ無し
                                    Throw New ApplicationException(Me(MessageID.M214, New Object() {firstCNo + cNo + 1, rNo + 1}))
                                End If

                                Dim lineAddress As String = recordValue.ToString()
                                ' The same TryParse with a -1 fallback as the interface number, so
                                ' unreadable text always fails the range check below.
                                If Integer.TryParse(lineAddress, indoorSetting.LineAddress) = False Then
                                    indoorSetting.LineAddress = -1
                                End If
                                ' The outdoor unit takes the same address, and that address is the
                                ' key used to find a matching registered outdoor unit.
                                outdoorSetting.LineAddress = indoorSetting.LineAddress

                                ' The allowed range depends on the indoor type, tested in this
                                ' order: multi 1 to 28, custom 1 to 30, generic only 31, otherwise
                                ' 0 to 32. For example, a generic unit with address 30 is
                                ' rejected.
                                Dim minValue As Integer = 0
                                Dim maxValue As Integer = 0
                                If indoorSetting.IsMulti Then
                                    minValue = MultiLineAddressMinimum
                                    maxValue = MultiLineAddressMaximum
                                ElseIf indoorSetting.IsCustom Then
                                    minValue = CustomLineAddressMinimum
                                    maxValue = CustomLineAddressMaximum
                                ElseIf indoorSetting.IsGeneric Then
                                    minValue = OtherLineAddressMinimum
                                    maxValue = OtherLineAddressMaximum
                                Else
                                    minValue = LineAddressMinimum
                                    maxValue = LineAddressMaximum
                                End If
                                ' Both bounds are inclusive; the -1 from a failed parse is below
                                ' every minimum.
                                If indoorSetting.LineAddress < minValue OrElse indoorSetting.LineAddress > maxValue Then
                                    Throw New System.ApplicationException( _
                                        String.Format(errorMsgHeader, Me(MessageID.M1805, Me(MessageID.M1811)), _
                                                      rNo + 1))
                                End If

                                ' Only units that are neither custom nor generic share or register
                                ' outdoor units; for custom and generic rows the outdoor object
                                ' stays private to the row and is used only for the power meter
                                ' comparison at the end.
                                If Not (indoorSetting.IsCustom OrElse indoorSetting.IsGeneric) Then
                                    'M-NET以外 outdoorSettingの同じインターフェースで同じ回線アドレスについて機種が異なっていいたらエラー
                                    For Each tmpOutdoorSetting As OutdoorSetting In setting.OutdoorSettings.GetOutdoorListToInterface(outdoorSetting.Server, outdoorSetting.InterfaceNo)
                                        If tmpOutdoorSetting.LineAddress = outdoorSetting.LineAddress Then
                                            '' 筐体番号
                                            If tmpOutdoorSetting.UnitName <> outdoorSetting.UnitName Then
                                                Throw New System.ApplicationException( _
                                                    String.Format(errorMsgHeader, Me(MessageID.M1812, Me(MessageID.M1807)), _
                                                                  rNo + 1))
                                            End If

                                            '' 型式
                                            If tmpOutdoorSetting.CombinatedModel <> outdoorSetting.CombinatedModel Then
                                                Throw New System.ApplicationException( _
                                                    String.Format(errorMsgHeader, Me(MessageID.M1812, Me(MessageID.M1813)), _
                                                                  rNo + 1))
                                            End If
                                        End If
                                    Next

                                    'M-NET以外 登録済みの同じインターフェース且つ同じ回線アドレスを持つoutdoorSettingに上書き
                                    For Each tmpOutdoorSetting As OutdoorSetting In setting.OutdoorSettings
                                        ' The same server, interface and line address key means
                                        ' the row belongs to that existing outdoor unit.
                                        If tmpOutdoorSetting.Server = outdoorSetting.Server _
                                            AndAlso tmpOutdoorSetting.InterfaceNo = outdoorSetting.InterfaceNo _
                                            AndAlso tmpOutdoorSetting.LineAddress = outdoorSetting.LineAddress Then

                                            ' The row's own outdoor object is dropped and the
                                            ' registered one is used for the rest of the row, so
                                            ' later channel fields compare against the registered
                                            ' unit.
                                            outdoorSetting = tmpOutdoorSetting
                                            isCombine = True
                                            Exit For
                                        End If
                                    Next
                                    ' A joined row skips numbering and registration and continues
                                    ' with the next column.
                                    If isCombine Then Continue For

                                    '' 機器番号を設定する
                                    Dim minOutdoorNo As Integer = setting.OutdoorSettings.GetNewUnitNo() - 1
                                    ' The new number starts from GetNewUnitNo() - 1, and an
                                    ' existing outdoor unit with that number reserves one slot per
                                    ' character of its combined model. Example: GetNewUnitNo
                                    ' returns 4, unit 3 exists with a combined model of length 2,
                                    ' so minOutdoorNo becomes 5 and the new unit gets number 6.
                                    Dim checkOutdoorSetting As OutdoorSetting = setting.OutdoorSettings.GetOutdoorSetting(minOutdoorNo)
                                    If checkOutdoorSetting IsNot Nothing Then
                                        minOutdoorNo += checkOutdoorSetting.CombinatedModel.Length ' 組み合わせ台数分空けておく
                                    End If
                                    ' The number is assigned before the Add so the new unit is
                                    ' registered with it.
                                    outdoorSetting.No = minOutdoorNo + 1

                                    '' Adds to Outdoor Setting Lists
                                    setting.OutdoorSettings.Add(outdoorSetting)

                                    ' The count is taken after the Add, so the 24th outdoor unit
                                    ' on one interface is accepted and the 25th raises M274.
                                    Dim indoorCount As Integer = setting.OutdoorSettings.GetOutdoorListToInterface(outdoorSetting.Server, outdoorSetting.InterfaceNo).Count
                                    If indoorCount > MaxLineOutdoorCm Then
                                        '' '{1}は{2}（台)を超えることはできません。
                                        Throw New ApplicationException( _
                                            String.Format(errorMsgHeader, Me(MessageID.M274, Me(MessageID.M272), _
                                                                                            MaxLineOutdoorCm), rNo + 1))
                                    End If
                                End If

                            ' The model number overwrites the unit number copied into ModelNo by
                            ' the "no" field.
                            Case "modelno"
                                ' 機種通信番号
                                If recordValue Is Nothing Then
                                    '' データ無し
                                    Throw New ApplicationException(Me(MessageID.M214, New Object() {firstCNo + cNo + 1, rNo + 1}))
                                End If

                                Dim modelNo As String = recordValue.ToString()
                                ' A failed parse becomes -1, which the 1 to 64 check rejects.
                                If Integer.TryParse(modelNo, indoorSetting.ModelNo) = False Then
                                    indoorSetting.ModelNo = -1
                                End If

                                ' The upper bound reuses MaxLineIndoorCm (64).
                                If indoorSetting.ModelNo < 1 OrElse indoorSetting.ModelNo > MaxLineIndoorCm Then
                                    '' 機種通信番号(1-64)
                                    Throw New System.ApplicationException( _
                                        String.Format(errorMsgHeader, Me(MessageID.M1805, Me(MessageID.M1831)), _
                                                      rNo + 1))
                                End If

                                ' Within the same server and interface, no other indoor unit may
                                ' share both line address and model number. The current row is
                                ' already in the list, so it is skipped by Equals. The check is
                                ' correct only when interfaceno and lineaddress were read before
                                ' this field.
                                For Each tmpIndoorSetting As IndoorSetting In setting.ZoneSetting.GetindoorListToInterface(indoorSetting.Server, indoorSetting.InterfaceNo)
                                    ' Equals excludes the row's own unit from the search.
                                    If Not tmpIndoorSetting.Equals(indoorSetting) Then
                                        ' Both values must match for a clash; the same model
                                        ' number on another line address is allowed.
                                        If tmpIndoorSetting.LineAddress = indoorSetting.LineAddress _
                                             AndAlso tmpIndoorSetting.ModelNo = indoorSetting.ModelNo Then
                                            'エラーメッセージ:「同一の機種通信番号は登録できません。」
                                            Throw New System.ApplicationException( _
                                                    String.Format(errorMsgHeader, Me(MessageID.M235), _
                                                                rNo + 1))
                                        End If
                                    End If
                                Next

                            ' The three name kinds share one path and differ only in their
                            ' collection and error label.
                            Case "floor", "tenant", "area"
                                ' フロア名・テナント名・エリア名
                                If recordValue Is Nothing Then
                                    '' データ無し
                                    Throw New ApplicationException(Me(MessageID.M214, New Object() {firstCNo + cNo + 1, rNo + 1}))
                                End If

                                Dim itemName As String = recordValue.ToString()

                                '' 文字チェック(空文字以外)
                                Dim zoneNames As ZoneNameCollection = Nothing
                                ' The default of 1 is replaced by each known kind below.
                                Dim zoneMsgId As Integer = 1 '' 通常はゾーン名(1)を指定する
                                Dim isTenantName As Boolean = False
                                ' The lower-cased field name picks the collection; the original
                                ' spelling is kept for the property name below.
                                Select Case bodyValue.ToLowerInvariant()

                                    Case "floor"
                                        zoneNames = setting.ZoneNameSetting.FloorNames
                                        zoneMsgId = MessageID.M1815

                                    Case "tenant"
                                        zoneNames = setting.ZoneNameSetting.TenantNames
                                        zoneMsgId = MessageID.M1816
                                        isTenantName = True
                                        Exit Select

                                    Case "area"
                                        zoneNames = setting.ZoneNameSetting.AreaNames
                                        zoneMsgId = MessageID.M1817

                                End Select

                                ' The same CheckInputString rule as unit names, returning 0 when
                                ' accepted and a message ID otherwise.
                                Dim result As Integer = CheckInputString(itemName, bodyTemplate)

                                If result > 0 Then
                                    ' Message 208 is swapped for 213 for these name fields only.
                                    If result = 208 Then result = 213 '' 208の表記が異なるため
                                    Throw New ApplicationException( _
                                        String.Format(errorMsgHeader, Me(result, Me(zoneMsgId)), _
                                                      rNo + 1))
                                End If

                                '' Setting
                                Dim zoneItemNo As String = String.Format("{0}No", bodyValue)

                                ' Names are compared with = under the file's default binary
                                ' comparison, so "Floor1" and "floor1" become two separate
                                ' entries.
                                Dim isSame As Boolean = False
                                ' A name already in the collection gives this unit the existing
                                ' number, for example FloorNo or TenantNo, built from the template
                                ' spelling of the field.
                                For Each zoneName As ZoneNameEntity In zoneNames
                                    If zoneName.Name = itemName Then
                                        '' Name comparison ok.
                                        VALRIVIA.Framework.Util.ReflectionUtils.SetPropertyValue(zoneItemNo, indoorSetting, zoneName.No)
                                        isSame = True
                                        Exit For
                                    End If
                                Next

                                If Not isSame Then
                                    ' New names are numbered Count + 1, so the first is 1 and
                                    ' numbers stay consecutive. With three floors registered, a
                                    ' new name gets 4. The 32 and 64 limits are checked only after
                                    ' all rows.
                                    Dim catalogName As New ZoneNameEntity(zoneNames.Count + 1)
                                    catalogName.Name = itemName
                                    zoneNames.Add(catalogName)

                                    VALRIVIA.Framework.Util.ReflectionUtils.SetPropertyValue(zoneItemNo, indoorSetting, catalogName.No)
                                    If isTenantName Then
                                        ' Each new tenant name also creates a monthly report
                                        ' tenant with the same number and name, and the tenant
                                        ' entry stores that number as its link.
                                        Dim monthlyReportTenant As New ZoneNameEntity(catalogName.No)
                                        monthlyReportTenant.Name = catalogName.Name
                                        setting.ZoneNameSetting.MonthlyReportTenants.Add(monthlyReportTenant)
                                        catalogName.MonthlyReportTenantNo = monthlyReportTenant.No
                                    End If
                                End If

                            ' A second part of "outdoor" makes the channel belong to the outdoor
                            ' unit; any other value, or no second part, makes it belong to the
                            ' indoor unit.
                            Case "doorlock", "firealarm", "powermeter"
                                ' チャンネル（ドアロック・火災報知機・パルスカウンタあるいはUDP）
                                Dim isGeneric As Boolean = True
                                If bodyValues IsNot Nothing AndAlso bodyValues(1).ToLowerInvariant() = "outdoor" Then
                                    isGeneric = False
                                End If
                                ' An empty cell is allowed for an indoor channel, and for an
                                ' outdoor channel only while the outdoor unit has no power meter
                                ' channel. Leaving it empty on a row whose outdoor unit already
                                ' has one raises M1812.
                                If recordValue Is Nothing Then
                                    If isGeneric Then
                                        Continue For
                                    ElseIf outdoorSetting.PowerMeterChannel = 0 Then
                                        Continue For
                                    Else
                                        Throw New System.ApplicationException( _
                                            String.Format(errorMsgHeader, Me(MessageID.M1812, Me(MessageID.M1820)), _
                                                        rNo + 1))
                                    End If
                                End If

                                ' A row that joined a registered outdoor unit without a power
                                ' meter channel may not supply one, because the other rows of that
                                ' outdoor unit would then disagree.
                                If Not isGeneric AndAlso isCombine AndAlso outdoorSetting.PowerMeterChannel = 0 Then
                                    Throw New System.ApplicationException( _
                                        String.Format(errorMsgHeader, Me(MessageID.M1812, Me(MessageID.M1820)), _
                                                        rNo + 1))
                                End If

                                Dim recordValueStr As String = recordValue.ToString() '' 値を文字列に変換する

                                Dim intfProperty As RelayInterface() = Nothing '' 外部機器のプロパティ情報（インターフェースの集合体）
                                Dim ioFunctionNo As Integer = 1 '' メッセージIDの取得用
                                Dim ioFunctionValue As IOFunctions = Nothing '' 入出力機器の設定用
                                Dim ifFunctionValue As IFFunctions = Nothing '' インターフェースの設定用

                                ' Door lock and fire alarm use the same digital I/O array and the
                                ' same DigitalIOCount; the power meter uses the pulse array and
                                ' PulseCount.
                                Select Case bodyValue.ToLowerInvariant()

                                    Case "doorlock"
                                        '' ドアロックの場合
                                        intfProperty = setting.CompliantSetting.DigitalIOInterface
                                        ioFunctionValue = IOFunctions.DoorLock
                                        ifFunctionValue = IFFunctions.DigitalIO
                                        ioFunctionNo = MessageID.M1818

                                    Case "firealarm"
                                        '' 火災報知機の場合
                                        intfProperty = setting.CompliantSetting.DigitalIOInterface
                                        ioFunctionValue = IOFunctions.FireAlarm
                                        ifFunctionValue = IFFunctions.DigitalIO
                                        ' When the country type is CountryTypes.Other, the fire
                                        ' alarm cell is skipped before any format or range check.
                                        ioFunctionNo = MessageID.M1819

                                        '' 対象地域が中国である場合は、火災報知機の設定は行わない
                                        If setting.CountryType = CountryTypes.Other Then Continue For

                                    Case "powermeter"
                                        '' パルスカウンタの場合
                                        intfProperty = setting.CompliantSetting.PulseInterface
                                        ioFunctionValue = IOFunctions.PowerMeter
                                        ifFunctionValue = IFFunctions.Pulse
                                        ioFunctionNo = MessageID.M1820

                                End Select

                                ' The text must pass CheckInterfaceAddress before the split, so
                                ' the split below can expect an interface part and a channel part.
                                If Not CheckInterfaceAddress(recordValueStr) Then
                                    '' '{1}のフォーマットが不正です。（X-X)
                                    Throw New System.ApplicationException( _
                                        String.Format(errorMsgHeader, Me(MessageID.M1828, Me(ioFunctionNo)), _
                                                        rNo + 1))
                                End If

                                ' Example: "2-5" gives interface number 2 and channel number 5.
                                Dim intfAddress() As String = recordValueStr.Split("-"c)
                                Dim intfNo As Integer = Convert.ToInt32(intfAddress(0))  '' インターフェース番号
                                Dim channelNo As Integer = Convert.ToInt32(intfAddress(1))  '' チャンネル番号

                                ' The interface number must lie from 1 to the array length of the
                                ' selected kind; the channel number must lie from 1 to 8.
                                If intfNo < 1 OrElse intfNo > intfProperty.Length Then
                                    '' {1} の範囲外となっています
                                    Throw New System.ApplicationException( _
                                        String.Format(errorMsgHeader, Me(MessageID.M1821, Me(ioFunctionNo)), _
                                                        rNo + 1))
                                End If
                                If channelNo < 1 OrElse channelNo > MaxIoInputChannelCm Then
                                    '' {1} の範囲外となっています
                                    Throw New System.ApplicationException( _
                                        String.Format(errorMsgHeader, Me(MessageID.M1822, Me(ioFunctionNo)), _
                                                        rNo + 1))
                                End If

                                ' The search stops at the slot whose InterfaceNo matches, leaving
                                ' intfCount as its one-based position. For example, a match in the
                                ' second slot gives 2.
                                Dim intfCount As Integer = 0
                                Dim channel As Channel = Nothing
                                Dim targetInterface As RelayInterface = Nothing
                                For Each intf As RelayInterface In intfProperty
                                    intfCount += 1
                                    If intf.InterfaceNo = intfNo Then
                                        targetInterface = intf
                                        Exit For
                                    End If
                                Next

                                '' 登録されていない場合は新規生成
                                If targetInterface Is Nothing Then
                                    ' An unmatched interface number takes the next unused slot at
                                    ' the current count, and the count is then incremented.
                                    ' Example: DigitalIOCount 1 and a new interface number 3 take
                                    ' slot index 1, the count becomes 2, intfCount becomes 2, and
                                    ' the slot is labelled 3.
                                    Select Case ifFunctionValue
                                        Case IFFunctions.Pulse
                                            targetInterface = intfProperty(setting.CompliantSetting.PulseCount())
                                            setting.CompliantSetting.PulseCount += 1
                                            intfCount = setting.CompliantSetting.PulseCount()

                                        Case IFFunctions.DigitalIO
                                            targetInterface = intfProperty(setting.CompliantSetting.DigitalIOCount())
                                            setting.CompliantSetting.DigitalIOCount += 1
                                            intfCount = setting.CompliantSetting.DigitalIOCount()

                                    End Select
                                    ' Labelling the new slot lets later rows with the same
                                    ' interface number find it in the search above.
                                    targetInterface.InterfaceNo = intfNo
                                End If

                                ' Channels are stored zero-based, so channel 5 is index 4.
                                channel = targetInterface.Channels(channelNo - 1)

                                ' The first row to use a channel sets its function. Later rows may
                                ' reuse it for the same function, but a different function on that
                                ' channel raises M1823.
                                If channel.IOFunction = IOFunctions.None Then
                                    channel.IOFunction = ioFunctionValue
                                ElseIf channel.IOFunction <> ioFunctionValue Then
                                    '' {1} の機能が重複しています
                                    Throw New System.ApplicationException( _
                                        String.Format(errorMsgHeader, Me(MessageID.M1823), _
                                                        rNo + 1))
                                End If

                                ' The unique number combines the compliant setting number, the
                                ' zero-based slot position, the zero-based channel and the
                                ' interface kind; it is the value stored on the unit and compared
                                ' in the later checks.
                                Dim uniqueNo As Integer = setting.GetInterfaceUniqueNo(setting.CompliantSetting.No, intfCount - 1, channelNo - 1, ifFunctionValue)
                                ' The property name is built from the template spelling, for
                                ' example "PowerMeterChannel", and is set through reflection.
                                Dim channelProperty As String = String.Format("{0}Channel", bodyValue)

                                If isGeneric Then
                                    VALRIVIA.Framework.Util.ReflectionUtils.SetPropertyValue(channelProperty, indoorSetting, uniqueNo)
                                Else
                                    ' An outdoor unit that already has a channel, typically from
                                    ' an earlier row on the same line, must receive the same
                                    ' unique number. An equal value just moves on to the next
                                    ' column.
                                    If outdoorSetting.PowerMeterChannel <> 0 Then
                                        If outdoorSetting.PowerMeterChannel <> uniqueNo Then
                                            Throw New System.ApplicationException( _
                                                String.Format(errorMsgHeader, Me(MessageID.M1812, Me(MessageID.M1820)), _
                                                            rNo + 1))
                                        Else
                                            Continue For
                                        End If
                                    End If
                                    VALRIVIA.Framework.Util.ReflectionUtils.SetPropertyValue(channelProperty, outdoorSetting, uniqueNo)
                                End If

                            ' The parent ID is read here and range-checked after all rows.
                            Case "parentid"
                                ' 親機ID
                                If recordValue Is Nothing Then
                                    '' データ無し
                                    Throw New ApplicationException(Me(MessageID.M214, New Object() {firstCNo + cNo + 1, rNo + 1}))
                                End If

                                Dim parentID As String = recordValue.ToString()
                                ' Unlike the other numeric fields, non-numeric text fails at once
                                ' rather than being turned into -1.
                                If Int32.TryParse(parentID, indoorSetting.ParentID) = False Then
                                    Throw New System.ApplicationException( _
                                            String.Format(errorMsgHeader, Me(MessageID.M1805, Me(MessageID.M1824)), _
                                                            rNo + 1))
                                End If

                            ' Any other field is converted to the template's Type and written to
                            ' the indoor property named by the field value, so the template
                            ' spelling must match a property name.
                            Case Else
                                ' その他の項目の場合

                                If recordValue Is Nothing Then
                                    '' データ無し
                                    Throw New ApplicationException(Me(MessageID.M214, New Object() {firstCNo + cNo + 1, rNo + 1}))
                                End If

                                ' 暫定データ保持用
                                Dim tempValue As Object

                                ' The cell text is converted according to bodyTemplate.Type before
                                ' it is assigned.
                                tempValue = Me.ConvertValue(recordValue.ToString(), bodyTemplate.Type)

                                ' 値の設定
                                VALRIVIA.Framework.Util.ReflectionUtils.SetPropertyValue(bodyValue, indoorSetting, tempValue)
                        End Select
                    End If
                Next


                ' After all columns, every non-multi indoor unit must have the same power meter
                ' channel as its outdoor object. For example, a custom unit with a channel but an
                ' outdoor channel of 0 raises M1837.
                If Not indoorSetting.IsMulti AndAlso indoorSetting.PowerMeterChannel <> outdoorSetting.PowerMeterChannel Then
                    Throw New System.ApplicationException( _
                        String.Format(errorMsgHeader, Me(MessageID.M1837), _
                                      rNo + 1))

                End If
            Next

            ' Row reading is complete; the remaining checks compare registered units with each
            ' other.
            Me.SetProgress(Me(MessageID.M109), True)

            ''親子間関係チェック
            Dim indoors As List(Of IndoorSetting) = setting.ZoneSetting.GetIndoorList()
            ' childCount starts at 0 for parent-flagged units and -1 for the others, and each
            ' child found adds one. isFindParentCentralAddress starts True for parents, while
            ' non-parents must find their parent.
            For Each tmpIndoorSetting As IndoorSetting In indoors
                Dim childCount As Integer = 0
                Dim isFindParentCentralAddress As Boolean = tmpIndoorSetting.IsParent
                If Not tmpIndoorSetting.IsParent Then
                    childCount = -1
                End If

                ' ParentID must lie from 0 to 128. From here on, error rows are computed as the
                ' start row plus the unit's No instead of the scanned row.
                If tmpIndoorSetting.ParentID < 0 OrElse _
                     tmpIndoorSetting.ParentID > MaxRowCm Then
                    Throw New System.ApplicationException( _
                        String.Format(errorMsgHeader, Me(MessageID.M1805, Me(MessageID.M1824)), _
                                      firstRNo + tmpIndoorSetting.No))
                End If

                ' Every unit is compared with every other unit, and the first rule broken ends the
                ' import.
                For Each tmpParentIndoor As IndoorSetting In indoors
                    If tmpIndoorSetting IsNot tmpParentIndoor Then
                        ' Two parents on the same server and interface may not share a non-zero
                        ' central address; 0 is never treated as a clash.
                        If tmpIndoorSetting.Server = tmpParentIndoor.Server _
                                AndAlso tmpIndoorSetting.InterfaceNo = tmpParentIndoor.InterfaceNo _
                                AndAlso tmpIndoorSetting.IsParent _
                                AndAlso tmpParentIndoor.IsParent _
                                AndAlso tmpIndoorSetting.CentralAddress > 0 _
                                AndAlso tmpParentIndoor.CentralAddress > 0 _
                                AndAlso tmpIndoorSetting.CentralAddress = tmpParentIndoor.CentralAddress Then
                            'エラーメッセージ : 集中アドレスが重複しているため、制御範囲設定ができませんでした. / {0}行目
                            Throw New System.ApplicationException( _
                                String.Format(errorMsgHeader, Me(MessageID.M278), _
                                              firstRNo + tmpParentIndoor.No))
                        End If

                        ' A parent whose ModelID equals another unit's ParentID owns that unit as
                        ' a child. Both must be multi, they must share the central address, and
                        ' they must match in floor, tenant, area and all three channels.
                        If tmpIndoorSetting.IsParent AndAlso tmpIndoorSetting.ModelID = tmpParentIndoor.ParentID Then
                            If Not tmpIndoorSetting.IsMulti Then
                                Throw New System.ApplicationException( _
                                    String.Format(errorMsgHeader, Me(MessageID.M1838), _
                                              firstRNo + tmpParentIndoor.No))
                            End If
                            If Not tmpParentIndoor.IsMulti Then
                                Throw New System.ApplicationException( _
                                    String.Format(errorMsgHeader, Me(MessageID.M1839), _
                                              firstRNo + tmpParentIndoor.No))
                            End If

                            ' Only units owned by this parent increase the count, which is then
                            ' checked against the group type below.
                            childCount += 1
                            '親機：集中アドレス
                            If tmpIndoorSetting.CentralAddress <> tmpParentIndoor.CentralAddress Then
                                Throw New System.ApplicationException( _
                                   String.Format(errorMsgHeader, Me(MessageID.M1825, Me(MessageID.M1830)), _
                                             firstRNo + tmpParentIndoor.No))
                            End If
                            Dim msgID As Integer = 0
                            ' Select Case True takes the first differing item in the listed order,
                            ' so only one mismatch is reported even when several differ.
                            Select Case True
                                Case tmpIndoorSetting.FloorNo <> tmpParentIndoor.FloorNo
                                    'フロア名称
                                    msgID = MessageID.M1815
                                Case tmpIndoorSetting.TenantNo <> tmpParentIndoor.TenantNo
                                    'テナント名称
                                    msgID = MessageID.M1816
                                Case tmpIndoorSetting.AreaNo <> tmpParentIndoor.AreaNo
                                    'エリア名称
                                    msgID = MessageID.M1817

                                Case tmpIndoorSetting.DoorLockChannel <> tmpParentIndoor.DoorLockChannel
                                    'ドアロック・チャンネルNo.
                                    msgID = MessageID.M1818
                                Case tmpIndoorSetting.FireAlarmChannel <> tmpParentIndoor.FireAlarmChannel
                                    '火災報知機・チャンネルNo.
                                    msgID = MessageID.M1819
                                Case tmpIndoorSetting.PowerMeterChannel <> tmpParentIndoor.PowerMeterChannel
                                    'パルスカウンタ・チャンネルNo.
                                    msgID = MessageID.M1820
                            End Select
                            ' msgID stays 0 when all six items match.
                            If msgID > 0 Then
                                'エラーメッセージ： 親機：'{1}'がM-NET機器の子機と異なっている為、制御範囲設定ができませんでした. / {0}行目
                                Throw New System.ApplicationException( _
                                String.Format(errorMsgHeader, Me(MessageID.M1825, Me(msgID)), firstRNo + tmpParentIndoor.No))

                            End If
                        End If

                        ' A non-parent named as another unit's parent raises M1835, so children
                        ' cannot own children.
                        If Not tmpIndoorSetting.IsParent AndAlso tmpIndoorSetting.ModelID = tmpParentIndoor.ParentID Then
                            Throw New System.ApplicationException( _
                                    String.Format(errorMsgHeader, Me(MessageID.M1835), _
                                              firstRNo + tmpParentIndoor.No))
                        End If
                        ' A non-parent counts as resolved once some unit's ModelID equals its
                        ' ParentID; that unit is not required to be a parent here.
                        If Not tmpIndoorSetting.IsParent AndAlso tmpIndoorSetting.ParentID = tmpParentIndoor.ModelID Then
                            isFindParentCentralAddress = True
                        End If
                    End If
                Next

                ' Reaching here unresolved means the ParentID matched no other unit's ModelID;
                ' M1829 shows the ParentID.
                If Not isFindParentCentralAddress Then
                    '親機ID: {0} が 集中アドレス設定されている室内機の機種通信番号として存在しない
                    Throw New System.ApplicationException( _
                            String.Format(errorMsgHeader, Me(MessageID.M1829, tmpIndoorSetting.ParentID), _
                                              firstRNo + tmpIndoorSetting.No))
                End If

                ' Because of the starting values, Individual requires a parent-flagged unit with
                ' no children, Parent requires 1 to 7 children, and Child requires a non-parent
                ' unit. A non-parent marked Individual starts at -1 and so fails.
                Select Case tmpIndoorSetting.GroupType
                    Case GroupTypes.Individual
                        '単独グループ
                        If childCount <> 0 Then
                            '単独グループ：数不正
                            Throw New System.ApplicationException( _
                            String.Format(errorMsgHeader, Me(MessageID.M1826), firstRNo + tmpIndoorSetting.No))
                        End If
                    Case GroupTypes.Parent
                        '親機グループ
                        If childCount < 1 Then
                            '親機グループ：数不正
                            Throw New System.ApplicationException( _
                            String.Format(errorMsgHeader, Me(MessageID.M1826), firstRNo + tmpIndoorSetting.No))
                        End If

                        ' Eight children raise M246, while seven pass.
                        If childCount > 7 Then
                            'M-NET子機が台数制限を超えています。「子機の数」は７台以下としてください。 / {0}行目
                            Throw New System.ApplicationException( _
                                String.Format(errorMsgHeader, Me(MessageID.M246), firstRNo + tmpIndoorSetting.No))
                        End If
                    Case GroupTypes.Child
                        '子機グループ
                        If childCount > -1 Then
                            '子機グループ：数不正
                            Throw New System.ApplicationException( _
                            String.Format(errorMsgHeader, Me(MessageID.M1826), firstRNo + tmpIndoorSetting.No))
                        End If
                End Select


            Next


            ' Each registered outdoor unit must have at least one connected indoor unit flagged as
            ' parent. existParent stays True only when none is found, and the error row comes from
            ' the first connected unit.
            For Each tmpOutdoorSetting As OutdoorSetting In setting.OutdoorSettings
                Dim indoorSettings As List(Of IndoorSetting) = setting.ZoneSetting.GetConnectedIndoorList(tmpOutdoorSetting, False)
                Dim existParent As Boolean = True
                For Each indoorSetting As IndoorSetting In indoorSettings
                    If indoorSetting.IsParent Then
                        existParent = False
                    End If
                Next
                '１台も登録されていない場合、エラー
                If existParent Then
                    Throw New System.ApplicationException( _
                            String.Format(errorMsgHeader, Me(MessageID.M244), firstRNo + indoorSettings.Item(0).No))
                End If

            Next

            ' Name limits are checked once, after all rows: 32 floors, 32 tenants and 64 areas. A
            ' 33rd floor name is therefore reported only here, without a row number.
            If setting.ZoneNameSetting.FloorNames.Count > FloorMaxNamesCm Then
                ' フロア名称の登録数が登録上限(32件)を超えている場合、エラー
                Throw New System.ApplicationException( _
                        Me(MessageID.M1827, Me(MessageID.M1815)))
            End If
            If setting.ZoneNameSetting.TenantNames.Count > TenantMaxNamesCm Then
                ' テナント名称の登録数が登録上限(32件)を超えている場合、エラー
                Throw New System.ApplicationException( _
                        Me(MessageID.M1827, Me(MessageID.M1816)))
            End If
            If setting.ZoneNameSetting.AreaNames.Count > AreaMaxNamesCm Then
                ' エリア名称の登録数が登録上限(64件)を超えている場合、エラー
                Throw New System.ApplicationException( _
                        Me(MessageID.M1827, Me(MessageID.M1817)))
            End If

            '最終ゾーン設定をセット
            setting.OptionSetting.LastFloorNameNo = setting.ZoneNameSetting.FloorNames.Count
            ' Because names are numbered 1 to Count, the last number used equals the collection
            ' count.
            setting.OptionSetting.LastTenantNameNo = setting.ZoneNameSetting.TenantNames.Count
            setting.OptionSetting.LastAreaNameNo = setting.ZoneNameSetting.AreaNames.Count

        End Sub

#End Region


#Region " Getter "

        ''' <summary>
        ''' プログレスバーの最大値を取得する
        ''' </summary>
        ''' <returns>プログレスの最大値</returns>
        Public Overrides Function GetMaxProcess() As Integer
            ' The base count is extended by one step per scanned body row (128), matching the
            ' SetProgress call in the row loop of GetCheckBody.
            Return MaxRowCm + MyBase.GetMaxProcess()
        End Function

#End Region


    End Class
End Namespace
