' Drives a settings grid in which every value sits in column 0 and each row index matches a
' SystemSettingRows value. One routine decides which rows are visible or enabled from the system
' type, server type, country and secret mode. Another copies the SystemSetting and BACnetSetting
' values into the cells and then adjusts the language combo boxes, LocalID mask and byte length
' limits. A check walks the visible, enabled rows, and the public helpers rewrite single cells as
' the user edits. The language combo step skips hidden rows, so the visibility that applies when
' values are loaded decides which combos get trimmed.
Option Strict On
Option Explicit On
Option Infer Off

Imports GrapeCity.Win
Imports GrapeCity.Win.ElTabelleSheet
Imports GrapeCity.Win.ElTabelleSheet.Editors
Imports VALRIVIA.Framework.UI.Forms.Control
Imports VALRIVIA.Framework.Util.ReflectionUtils
Imports Midarel.SFC.Entity
Imports Midarel.SFC.UI.Forms.Control
Imports Midarel.Entity
Imports Midarel.SFC.Utility

Namespace Sheets
    ''' <summary>
    ''' Systemシートをハンドルするためのクラス
    ''' </summary>
    ''' <remarks></remarks>
    Public Class SystemSheets
        Inherits AbstractSheets

#Region "定数"
        ''' <summary>
        ''' Two allowed port bands checked in CheckInputRange: PortNoMin1..PortNoMax1 is
        ''' 47808..47823 and PortNoMin2..PortNoMax2 is 49152..65535. A value between the bands is
        ''' moved to the nearer band edge.
        ''' </summary>
        Private Const PortNoMin1 As Integer = &HBAC0
        Private Const PortNoMax1 As Integer = &HBACF
        Private Const PortNoMin2 As Integer = &HC000
        Private Const PortNoMax2 As Integer = &HFFFF
#End Region

#Region "コンストラクタ"
        ''' <summary>
        ''' コンストラクタ
        ''' </summary>
        ''' <param name="sheets"></param>
        ''' <param name="settings"></param>
        ''' <remarks></remarks>
        Public Sub New(ByVal sheets As SettingSheet, ByVal settings As Settings)
            MyBase.New(sheets, settings)
        End Sub
#End Region

#Region "メソッド"
        ''' <summary>
        ''' Systemシートに入力されている値のチェックを行う
        ''' </summary>
        ''' <remarks></remarks>
        Public Overrides Sub Check()
            ' Throws at the first visible, enabled row whose column 0 text is missing or blank, so
            ' at most one problem is reported per call.
            Try
                For row As Integer = 0 To Sheets.Rows.Count - 1
                    ' Hidden or disabled rows are skipped, so values kept for rows that the
                    ' current system type does not show are never validated.
                    If Not Sheets.Rows(row).Hidden AndAlso _
                        Sheets.Rows(row).Enabled Then
                        ' Null or empty text raises code 214. Text made only of whitespace passes
                        ' this test and is caught by the Trim test below with code 238.
                        If String.IsNullOrEmpty(Sheets.GetText(0, row)) Then
                            '必要な値が入力されていませんでした。
                            Throw New InadequateInputException( _
                                214, Sheets, 0, row)
                        ElseIf String.IsNullOrEmpty(Sheets.GetText(0, row).Trim()) Then
                            '必要な値が入力されていませんでした。
                            Throw New InadequateInputException( _
                                238, Sheets, 0, row)
                        End If
                    End If
                Next row
            Catch ex As InadequateInputException
                ' An exception raised for rows 76 through 85 is absorbed here instead of reaching
                ' the caller, so a blank in those rows does not fail the check. Because it still
                ' leaves the loop, no later row is examined after it.
                If ex.Row >= 76 AndAlso ex.Row <= 85 Then
                    'DO NOTHING
                Else
                    ' A bare Throw rethrows the same exception with its Row and code intact, for
                    ' the caller to report.
                    Throw
                End If
            End Try
        End Sub

        ''' <summary>
        ''' 各種設定値を画面にセットする
        ''' </summary>
        ''' <remarks></remarks>
        Public Overrides Sub SetValue()
            ' Begin/EndOperation are in Try/Finally so that EndOperation runs even when a cast or
            ' property lookup below throws, and the sheet is never left inside an open operation.
            Try
                'プロパティ値が更新される通知先の無効化を開始します
                Sheets.BeginOperation()

                ' Each enum value is written to the row whose index is its integer value, so
                ' adding or reordering SystemSettingRows members moves values between rows.
                Dim s As SystemSetting = Settings.SystemSetting
                'System setting
                For Each item As SystemSettingRows In [Enum].GetValues(GetType(SystemSettingRows))
                    ' Rows whose value comes from a non-standard source get explicit cases. Every
                    ' other member is read by name from SystemSetting in Case Else.
                    Select Case item
                        Case SystemSettingRows.Contact1, _
                                SystemSettingRows.Contact2, _
                                SystemSettingRows.Contact3, _
                                SystemSettingRows.Contact4, _
                                SystemSettingRows.Contact5, _
                                SystemSettingRows.Contact6, _
                                SystemSettingRows.Contact7, _
                                SystemSettingRows.Contact8, _
                                SystemSettingRows.Contact9, _
                                SystemSettingRows.Contact10
                            ' The Contacts element is chosen by the row's offset from Contact1.
                            ' For example, Contact3 reads Contacts(CInt(Contact3) -
                            ' CInt(Contact1)). This relies on the ten Contact members having
                            ' consecutive values.
                            Sheets.SetValue(0, CInt(item), s.Contacts(CInt(item) - SystemSettingRows.Contact1))
                        Case SystemSettingRows.CodeFileAndTreeLanguage
                            ' The enum name differs from the property it shows, so the name-based
                            ' lookup in Case Else would not find it. The same holds for the next
                            ' case.
                            Sheets.SetValue(0, CInt(item), s.CodeFileLanguage)
                        Case SystemSettingRows.AllowedDualSetPointScheduleTSC
                            Sheets.SetValue(0, CInt(item), s.AllowedDualSetPointSchedule)
                        Case SystemSettingRows.ListeningPort, _
                                SystemSettingRows.BroadcastPort, _
                                SystemSettingRows.DeviceInstanceNumber, _
                                SystemSettingRows.InstanceNumberSetting
                            ' These four values are looked up by the enum member's name on
                            ' BACnetSetting instead of SystemSetting.
                            Sheets.SetValue(0, CInt(item), GetPropertyValue(item.ToString(), Settings.BACnetSetting))
                        Case SystemSettingRows.LocalID
                            ' With no mask pattern configured, the LocalID row is left unchanged:
                            ' neither its mask nor its value is set.
                            If Not String.IsNullOrEmpty(GetSystemDefault.LocalIDMaskPattern) Then
                                ChangeLocalIDMask(GetSystemDefault.LocalIDMaskPattern)
                                ' The stored LocalID is cut at the position of the first backslash
                                ' in the mask pattern. If the pattern has its backslash at index
                                ' 4, the cell receives s.LocalID from character 4 onward, matching
                                ' the part the new mask lets the user edit.
                                Dim DeviceNameStartIndex As Integer = GetSystemDefault.LocalIDMaskPattern.IndexOf("\"c)
                                Sheets.SetValue(0, CInt(item), s.LocalID.Substring(DeviceNameStartIndex))
                            End If
                        Case Else
                            Sheets.SetValue(0, CInt(item), GetPropertyValue(item.ToString(), s))
                    End Select
                Next item

                ' Runs after the loop because it reads row 29's text, which the loop has just
                ' filled. It may also write a derived DisplayLanguage back into Settings.
                UpdateDisplayLanguage()
                ' Runs after UpdateDisplayLanguage, so the display language combo is trimmed and
                ' set to the language that was just derived.
                ChangeLanguageComboItems()
                ' Row 0's limit is looked up with the key "0", the row index as text.
                ChangeInputLimit(0, 0)
                For i As Integer = 76 To 85
                    ' Rows 76 through 85 all share the single input limit entry named "Contact"
                    ' instead of one keyed by each index.
                    ChangeInputLimit(0, i, "Contact")
                Next
            Finally
                'プロパティ値が更新される通知先の無効化を終了します
                Sheets.EndOperation()
            End Try
        End Sub

        ''' <summary>
        ''' 入力制限を変更する
        ''' </summary>
        ''' <param name="column"></param>
        ''' <param name="row"></param>
        ''' <remarks></remarks>
        Private Sub ChangeInputLimit(ByVal column As Integer, ByVal row As Integer)
            ' Uses the row index as text for the lookup key. For example, row 12 is looked up as
            ' "12".
            ChangeInputLimit(column, row, Convert.ToString(row))
        End Sub

        ''' <summary>
        ''' 入力制限を変更する
        ''' </summary>
        ''' <param name="column"></param>
        ''' <param name="row"></param>
        ''' <param name="matchRow">行インデックス判定する場合はインデックスに変換した文字列、行名称判定する場合は行名</param>
        ''' <remarks></remarks>
        Private Sub ChangeInputLimit(ByVal column As Integer, ByVal row As Integer, ByVal matchRow As String)
            With Sheets
                ' When the sheet is not on a form, an empty form name is used as the lookup key.
                Dim formName As String = If(.FindForm IsNot Nothing, .FindForm.Name, "")
                Dim i As SheetInputEntity = .SheetSetting.GetInputLimit(formName, .Name, Convert.ToString(column), matchRow, Nothing)
                ' No configured limit for this form, sheet, column and key leaves the cell's
                ' editor unchanged.
                If i Is Nothing Then
                    Return
                End If
                ' The cast requires the cell to already use a TextEditor. Another editor type
                ' throws InvalidCastException here.
                Dim editor As TextEditor = DirectCast(.Item(column, row).Editor, TextEditor)
                editor.MaxLength = i.LimitInputByte
                ' MaxLength is counted in bytes, not characters, so a limit of 10 allows fewer
                ' than 10 characters once multi-byte characters are typed.
                editor.LengthAsByte = True
                ' The modified editor is assigned back so the cell uses the new limit.
                .Item(column, row).Editor = editor
            End With
        End Sub

        ''' <summary>
        ''' LocalIDの入力書式を変更する
        ''' </summary>
        ''' <param name="pattern"></param>
        ''' <remarks></remarks>
        Private Sub ChangeLocalIDMask(ByVal pattern As String)
            ' Row 75 is the cell given the LocalID mask. Its editor must be a MaskEditor or the
            ' cast throws.
            Dim editor As MaskEditor = DirectCast(Sheets.Item(0, 75).Editor, MaskEditor)
            ' Only the pattern changes. The existing Null and NonFocusNull settings of the old
            ' format are carried into the new MaskFormat.
            editor.Format = New MaskFormat(pattern, editor.Format.Null, editor.Format.NonFocusNull)
            Sheets.Item(0, 75).Editor = editor
        End Sub

#Region "System型により各種設定最の表示項目を変更する"
        ''' <summary>
        ''' System設定最非表示の項目設定
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub ChangeSettingHidden(ByVal isSecretMode As Boolean)
            ' Rows are first reset by HiddenAll. Each per-type routine then only changes the rows
            ' it names, so rows it leaves alone keep the state HiddenAll gave them.
            Try
                'プロパティ値が更新される通知先の無効化を開始します
                Sheets.BeginOperation()

                HiddenAll()
                ' A system type not listed here gets only the HiddenAll result.
                Select Case Settings.SystemType
                    Case SystemTypes.TouchScreen0Series, SystemTypes.TouchScreen1Series, SystemTypes.TouchScreen128
                        ChangeSettingHiddenTouchScreen(isSecretMode)
                    Case SystemTypes.Compliant, SystemTypes.Compliant0Series, SystemTypes.Compliant1Series
                        ChangeSettingHiddenCompliant(isSecretMode)
                    Case SystemTypes.WebBased
                        ChangeSettingHiddenWebBased()
                    Case SystemTypes.BACnet
                        ChangeSettingHiddenBACnet(isSecretMode)
                    Case SystemTypes.ChillerRemote
                        ChangeSettingHiddenChillerRemote()
                    Case SystemTypes.MultiRemote
                        ChangeSettingHiddenMultiRemote()
                End Select
            Finally
                'プロパティ値が更新される通知先の無効化を終了します
                Sheets.EndOperation()
            End Try
        End Sub

        ''' <summary>
        ''' TouchScreen(COM)の場合新非表示の項目設定
        ''' </summary>
        ''' <remarks></remarks>
        Private Sub ChangeSettingHiddenTouchScreen(ByVal isSecretMode As Boolean)
            ' The type-specific Select only unhides rows. The assignments after it run for every
            ' touch screen type and can hide again a row that the Select showed.
            With Sheets
                Select Case Settings.SystemType
                    Case SystemTypes.TouchScreen0Series
                        .Rows(0).Hidden = False
                        .Rows(1).Hidden = False
                        .Rows(3).Hidden = False
                        ' For TouchScreen0Series, rows 4, 5 and 34 appear only when CountryType is
                        ' Other.
                        If (Settings.CountryType = CountryTypes.Other) Then
                            .Rows(4).Hidden = False
                            .Rows(5).Hidden = False
                        End If
                        .Rows(6).Hidden = False
                        .Rows(7).Hidden = False
                        .Rows(8).Hidden = False
                        .Rows(9).Hidden = False
                        .Rows(12).Hidden = False
                        .Rows(16).Hidden = False
                        .Rows(17).Hidden = False
                        .Rows(19).Hidden = False
                        .Rows(28).Hidden = False
                        .Rows(20).Hidden = False
                        .Rows(21).Hidden = False
                        .Rows(22).Hidden = False
                        .Rows(23).Hidden = False
                        .Rows(24).Hidden = False
                        .Rows(25).Hidden = False
                        If (Settings.CountryType = CountryTypes.Other) Then
                            .Rows(34).Hidden = False
                        End If
                    Case SystemTypes.TouchScreen1Series, SystemTypes.TouchScreen128
                        ' The CT variant of the 1Series/128 types shows a different row set from
                        ' the non-CT variant, including rows 76 through 85.
                        If SettingUtility.IsTouchScreenCT(Settings) Then
                            .Rows(0).Hidden = False
                            .Rows(6).Hidden = False
                            .Rows(7).Hidden = False
                            .Rows(8).Hidden = False
                            .Rows(9).Hidden = False
                            .Rows(16).Hidden = False
                            .Rows(17).Hidden = False
                            .Rows(25).Hidden = False
                            .Rows(27).Hidden = False
                            .Rows(30).Hidden = False
                            .Rows(31).Hidden = False
                            .Rows(58).Hidden = False
                            .Rows(59).Hidden = False
                            .Rows(60).Hidden = False
                            For i As Integer = 76 To 85
                                .Rows(i).Hidden = False
                            Next i
                            ' In the CT variant the condition is reversed: rows 10 and 11 appear
                            ' only when CountryType is not Other.
                            If Settings.CountryType <> CountryTypes.Other Then
                                .Rows(10).Hidden = False
                                .Rows(11).Hidden = False
                            End If
                            ' Row 25 stays visible but is made read-only for the CT variant. No
                            ' other path in this routine turns it back on.
                            .Rows(25).Enabled = False
                        Else
                            .Rows(0).Hidden = False
                            .Rows(1).Hidden = False
                            .Rows(4).Hidden = False
                            .Rows(6).Hidden = False
                            .Rows(7).Hidden = False
                            .Rows(8).Hidden = False
                            .Rows(9).Hidden = False
                            .Rows(12).Hidden = False
                            .Rows(16).Hidden = False
                            .Rows(17).Hidden = False
                            .Rows(19).Hidden = False
                            .Rows(28).Hidden = False
                            .Rows(20).Hidden = False
                            .Rows(21).Hidden = False
                            .Rows(22).Hidden = False
                            .Rows(23).Hidden = False
                            .Rows(24).Hidden = False
                            .Rows(25).Hidden = False
                        End If
                End Select

                .Rows(32).Hidden = Not GetSystemDefault.AllowSettingGraph
                .Rows(33).Hidden = Not GetSystemDefault.AllowSettingGraph
                .Rows(62).Hidden = Not GetSystemDefault.NeedWebReboot
                ' Row 48 is shown only when both TogetherRemoteMonitoringType and secret mode are
                ' true. If either is false, it is hidden.
                .Rows(48).Hidden = Not GetSystemDefault.TogetherRemoteMonitoringType OrElse Not isSecretMode
                .Rows(74).Hidden = Not GetSystemDefault.AllowMiddleEastESMA
                .Rows(61).Hidden = Not GetSystemDefault.AllowRefrigerantLeakage

                ' This overrides the earlier unhiding of row 6. When HideNumberOfIndoor is true,
                ' row 6 is hidden for every touch screen type.
                .Rows(6).Hidden = GetSystemDefault.HideNumberOfIndoor
                .Rows(26).Hidden = GetSystemDefault.HideBackLightSaveCount
                .Rows(14).Hidden = Not GetSystemDefault.AllowSimpleSettingMode
                .Rows(29).Hidden = GetSystemDefault.HideCodeFileLanguage
                .Rows(15).Hidden = Not GetSystemDefault.TccLinkSettingAvailable
                .Rows(56).Hidden = Not GetSystemDefault.AllowDualSetPointSchedule
                .Rows(57).Hidden = Not GetSystemDefault.AllowDecimalSeparator
            End With
        End Sub

        ''' <summary>
        ''' Compliant(CC/CT/CR)の場合の非表示の項目設定
        ''' </summary>
        ''' <remarks></remarks>
        Private Sub ChangeSettingHiddenCompliant(ByVal isSecretMode As Boolean)
            ' Like the touch screen routine, the Select only unhides rows, and the flags after it
            ' decide rows 47, 58, 73 and 74 for all three Compliant types.
            With Sheets
                Select Case Settings.SystemType
                    Case SystemTypes.Compliant
                        .Rows(0).Hidden = False
                        .Rows(6).Hidden = False
                        .Rows(7).Hidden = False
                        .Rows(8).Hidden = False
                        ' The country rules differ by type. Compliant shows row 9 only for Other,
                        ' Compliant0Series shows row 4 only for non-Other, and Compliant1Series
                        ' shows rows 10 and 11 only for Other.
                        If Settings.CountryType = CountryTypes.Other Then
                            .Rows(9).Hidden = False
                        End If
                        .Rows(16).Hidden = False
                        .Rows(17).Hidden = False
                        .Rows(28).Hidden = False
                        .Rows(30).Hidden = False
                        .Rows(31).Hidden = False
                        For i As Integer = 76 To 85
                            .Rows(i).Hidden = False
                        Next i
                    Case SystemTypes.Compliant0Series
                        .Rows(0).Hidden = False
                        If Settings.CountryType <> CountryTypes.Other Then
                            .Rows(4).Hidden = False
                        End If
                        .Rows(6).Hidden = False
                        .Rows(7).Hidden = False
                        .Rows(8).Hidden = False
                        .Rows(9).Hidden = False
                        .Rows(10).Hidden = False
                        .Rows(11).Hidden = False
                        .Rows(16).Hidden = False
                        .Rows(17).Hidden = False
                        .Rows(29).Hidden = False
                        .Rows(30).Hidden = False
                        .Rows(31).Hidden = False
                        For i As Integer = 76 To 85
                            .Rows(i).Hidden = False
                        Next i
                    Case SystemTypes.Compliant1Series
                        .Rows(0).Hidden = False
                        .Rows(4).Hidden = False
                        .Rows(6).Hidden = False
                        .Rows(7).Hidden = False
                        .Rows(8).Hidden = False
                        .Rows(9).Hidden = False
                        If Settings.CountryType = CountryTypes.Other Then
                            .Rows(10).Hidden = False
                            .Rows(11).Hidden = False
                        End If
                        .Rows(16).Hidden = False
                        .Rows(17).Hidden = False
                        .Rows(29).Hidden = False
                        .Rows(30).Hidden = False
                        .Rows(31).Hidden = False
                        For i As Integer = 76 To 85
                            .Rows(i).Hidden = False
                        Next i
                End Select
                .Rows(73).Hidden = Not GetSystemDefault.AllowDualSetPointSchedule
                .Rows(58).Hidden = Not GetSystemDefault.CorrectSummerTime
                ' Row 47 needs both TogetherRemoteMonitoring and secret mode to be shown.
                .Rows(47).Hidden = Not GetSystemDefault.TogetherRemoteMonitoring OrElse Not isSecretMode
                .Rows(74).Hidden = Not GetSystemDefault.AllowMiddleEastESMA
            End With
        End Sub

        ''' <summary>
        ''' Web Basedの場合の非表示の項目設定
        ''' </summary>
        ''' <remarks></remarks>
        Private Sub ChangeSettingHiddenWebBased()
            ' Web Based has one fixed row set with no dependency on country, secret mode or system
            ' defaults.
            With Sheets
                .Rows(0).Hidden = False
                .Rows(2).Hidden = False
                .Rows(3).Hidden = False
                .Rows(6).Hidden = False
                .Rows(7).Hidden = False
                .Rows(8).Hidden = False
                .Rows(16).Hidden = False
                .Rows(17).Hidden = False
                .Rows(18).Hidden = False
                .Rows(30).Hidden = False
                .Rows(31).Hidden = False
                For i As Integer = 76 To 85
                    .Rows(i).Hidden = False
                Next i
            End With
        End Sub

        ''' <summary>
        ''' BACnetの場合の非表示の項目設定
        ''' </summary>
        ''' <remarks></remarks>
        Private Sub ChangeSettingHiddenBACnet(ByVal isSecretMode As Boolean)
            ' Rows 0, 6, 30, 31 and 45 are shown for every server type. The server type then adds
            ' rows, and the BACnet server type hides row 6 again.
            With Sheets
                .Rows(0).Hidden = False
                .Rows(6).Hidden = False
                .Rows(30).Hidden = False
                .Rows(31).Hidden = False
                .Rows(45).Hidden = False

                Select Case Settings.ServerType
                    ' The CT server types show rows 35–42 and 49–55 without regard to secret mode.
                    ' The Chiller, CommonController and BACnet server types show them only in
                    ' secret mode.
                    Case ServerTypes.TouchScreenTypeCT, ServerTypes.TouchScreenTypeCT128
                        .Rows(35).Hidden = False
                        .Rows(36).Hidden = False
                        .Rows(37).Hidden = False
                        .Rows(38).Hidden = False
                        .Rows(39).Hidden = False
                        .Rows(40).Hidden = False
                        .Rows(41).Hidden = False
                        .Rows(42).Hidden = False
                        .Rows(44).Hidden = False
                        .Rows(49).Hidden = False
                        .Rows(50).Hidden = False
                        .Rows(51).Hidden = False
                        .Rows(52).Hidden = False
                        .Rows(53).Hidden = False
                        .Rows(54).Hidden = False
                        .Rows(55).Hidden = False
                        .Rows(65).Hidden = False
                        .Rows(66).Hidden = False
                    Case ServerTypes.Chiller, ServerTypes.CommonController
                        .Rows(44).Hidden = False
                        .Rows(63).Hidden = False
                        .Rows(64).Hidden = False
                        .Rows(65).Hidden = False
                        .Rows(66).Hidden = False
                        .Rows(35).Hidden = Not isSecretMode
                        .Rows(36).Hidden = Not isSecretMode
                        .Rows(37).Hidden = Not isSecretMode
                        .Rows(38).Hidden = Not isSecretMode
                        .Rows(39).Hidden = Not isSecretMode
                        .Rows(40).Hidden = Not isSecretMode
                        .Rows(41).Hidden = Not isSecretMode
                        .Rows(42).Hidden = Not isSecretMode
                        .Rows(49).Hidden = Not isSecretMode
                        .Rows(50).Hidden = Not isSecretMode
                        .Rows(51).Hidden = Not isSecretMode
                        .Rows(52).Hidden = Not isSecretMode
                        .Rows(53).Hidden = Not isSecretMode
                        .Rows(54).Hidden = Not isSecretMode
                        .Rows(55).Hidden = Not isSecretMode
                    Case ServerTypes.None
                        ' With no server, rows 30 and 31 stay visible but become read-only.
                        .Rows(30).Enabled = False
                        .Rows(31).Enabled = False
                    Case ServerTypes.BACnet
                        .Rows(44).Hidden = False
                        .Rows(46).Hidden = False
                        .Rows(63).Hidden = False
                        .Rows(64).Hidden = False
                        .Rows(65).Hidden = False
                        .Rows(66).Hidden = False
                        .Rows(67).Hidden = False
                        ' Overrides the unhiding of row 6 at the top of this routine for the
                        ' BACnet server type.
                        .Rows(6).Hidden = True
                        .Rows(35).Hidden = Not isSecretMode
                        .Rows(36).Hidden = Not isSecretMode
                        .Rows(37).Hidden = Not isSecretMode
                        .Rows(38).Hidden = Not isSecretMode
                        .Rows(39).Hidden = Not isSecretMode
                        .Rows(40).Hidden = Not isSecretMode
                        .Rows(41).Hidden = Not isSecretMode
                        .Rows(42).Hidden = Not isSecretMode
                        .Rows(49).Hidden = Not isSecretMode
                        .Rows(50).Hidden = Not isSecretMode
                        .Rows(51).Hidden = Not isSecretMode
                        .Rows(52).Hidden = Not isSecretMode
                        .Rows(53).Hidden = Not isSecretMode
                        .Rows(54).Hidden = Not isSecretMode
                        .Rows(55).Hidden = Not isSecretMode
                        .Rows(68).Hidden = Not isSecretMode
                        .Rows(69).Hidden = Not isSecretMode
                        .Rows(70).Hidden = Not isSecretMode
                        .Rows(71).Hidden = Not isSecretMode
                        ' Row 44 is enabled only in secret mode. Outside it, its enabled state is
                        ' left as it was.
                        If isSecretMode Then
                            .Rows(44).Enabled = True
                        End If
                End Select

                ' Applied after the server-type Select, so DetailSettingMode alone decides row 72
                ' for every BACnet configuration.
                .Rows(72).Hidden = Not GetSystemDefault.DetailSettingMode
            End With
        End Sub

        ''' <summary>
        ''' Chiller Remoteの場合の非表示の項目設定
        ''' </summary>
        ''' <remarks></remarks>
        Private Sub ChangeSettingHiddenChillerRemote()
            ' Only rows 0 and 75 are shown for Chiller Remote.
            With Sheets
                .Rows(0).Hidden = False
                .Rows(75).Hidden = False
            End With
        End Sub

        ''' <summary>
        ''' MRの場合の非表示の項目設定
        ''' </summary>
        ''' <remarks></remarks>
        Private Sub ChangeSettingHiddenMultiRemote()
            ' Multi Remote shows the same two rows as Chiller Remote plus rows 6, 45 and 46.
            With Sheets
                .Rows(0).Hidden = False
                .Rows(6).Hidden = False
                .Rows(75).Hidden = False
                .Rows(46).Hidden = False
                .Rows(45).Hidden = False
            End With
        End Sub
#End Region

        ''' <summary>
        ''' DividSystemの最后段が変わる場合、
        ''' System設定最の値を変更する
        ''' </summary>
        ''' <param name="value"></param>
        ''' <remarks></remarks>
        Public Sub ChangeDividTypeComboItems(ByVal value As EnergyMonitorings, ByVal comboItems As List(Of ComboItem))
            ' An empty list or a Web Based system leaves row 17's editor and value unchanged.
            If comboItems.Count = 0 Then
                Return
            End If
            If Settings.SystemType = SystemTypes.WebBased Then
                Return
            End If
            ' Moving the cell position to row 17 makes CellEditor refer to that cell's editor,
            ' which is then cloned and refilled.
            Sheets.CellPosition = New Position(0, 17)
            Dim editor As SuperiorComboEditor = DirectCast(Sheets.CellEditor.Clone, SuperiorComboEditor)
            editor.Items.Clear()
            For i As Integer = 0 To comboItems.Count - 1
                ' When value equals 2, the items at indexes 1 and 2 are dropped. For example, a
                ' four-item list keeps only the items at indexes 0 and 3.
                If value = 2 AndAlso (i = 1 OrElse i = 2) Then
                    Continue For    '2(CCB/IDU Non-Vam)と1(Vam System)は選択肢にない
                End If
                editor.Items.Add(comboItems(i))
            Next

            Sheets.Item(0, 17).Editor = editor
            ' The stored DivideType is set again after the item list is rebuilt, so the cell shows
            ' the saved value against the new choices.
            Sheets.SetValue(0, 17, Settings.SystemSetting.DivideType)
        End Sub

        ''' <summary>
        ''' Display LanguageとCode File Languageの言語選択コンポボックスの項目を設定する
        ''' </summary>
        ''' <remarks></remarks>
        Private Sub ChangeLanguageComboItems()
            ' When language changing is not allowed, both language rows keep their full,
            ' unfiltered item lists.
            If Not GetSystemDefault.AllowChangingLanguage Then
                Return
            End If
            ' Row 27 holds the display language and row 29 the code file language. Each is
            ' filtered and set to its own stored value.
            ChangeLanguageComboItems(27, Settings.SystemSetting.DisplayLanguage)
            ChangeLanguageComboItems(29, Settings.SystemSetting.CodeFileLanguage)
        End Sub

        ''' <summary>
        ''' 言語選択コンポボックスの項目を設定する
        ''' </summary>
        ''' <remarks>
        ''' 言語選択肢をシート上に表示されている言語のみに絞る
        ''' </remarks>
        Private Sub ChangeLanguageComboItems(ByVal rowIndex As Integer, ByVal currentLanguage As String)
            With Sheets
                ' Hidden language rows are left unfiltered. This depends on the visibility that
                ' ChangeSettingHidden last applied.
                If .Rows(rowIndex).Hidden Then
                    Return
                End If
                .CellPosition = New Position(0, rowIndex)
                Dim editor As SuperiorComboEditor = DirectCast(Sheets.CellEditor.Clone, SuperiorComboEditor)
                For Each item As ComboItem In editor.Items
                    ' Only items whose Value the system defaults report as supported are kept.
                    If Not GetSystemDefault.IsSupportedLanguage(item.Value.ToString) Then
                        editor.Items.Remove(item)
                    End If
                Next
                .Item(0, rowIndex).Editor = editor
                .SetValue(0, rowIndex, currentLanguage)
                ' The cell is enabled only when more than one language remains. With zero or one
                ' it keeps its current enabled state, which this routine never sets to False.
                If editor.Items.Count > 1 Then
                    .Item(0, rowIndex).Enabled = True
                End If
            End With
        End Sub

#Region "Changing Input Limit"
        ''' <summary>
        ''' 入力範囲の制限を変更
        ''' </summary>
        ''' <remarks>
        ''' 他の設定値に依存した制限値を設定する
        ''' なお、他の設定値はあらかじめ設定されていることが前提となる
        ''' </remarks>
        Public Sub ChangeInputLimitValue()
            ' Row 3 accepts 1 to 4, narrowed to exactly 1 for BACnet systems.
            SetMinValue(0, 3, 1)
            If Settings.SystemType = SystemTypes.BACnet Then
                SetMaxValue(0, 3, 1)
            Else
                SetMaxValue(0, 3, 4)
            End If
            ' Row 5 gets only an upper bound of 8 here. Its minimum is left as configured
            ' elsewhere.
            SetMaxValue(0, 5, 8)

            SetMinValue(0, 6, 1)
            ' Row 6's upper bound depends on the system type: 128 for Compliant types, a value
            ' computed from Settings for BACnet and Multi Remote, and 512 for all others.
            Select Case Settings.SystemType
                Case SystemTypes.Compliant, SystemTypes.Compliant0Series, SystemTypes.Compliant1Series
                    SetMaxValue(0, 6, 128)
                Case SystemTypes.BACnet, SystemTypes.MultiRemote
                    SetMaxValue(0, 6, ConstUtility.GetMaxIndoor(Settings))
                Case Else
                    SetMaxValue(0, 6, 512)
            End Select

            ' Row 26 gets a minimum of 1 only for the touch screen CT variant. Other types keep
            ' the existing minimum.
            If SettingUtility.IsTouchScreenCT(Settings) Then
                SetMinValue(0, 26, 1)
            End If
        End Sub
#End Region

        ''' <summary>
        ''' Called while a cell value is changing. For the two port rows it rewrites e.Value so the
        ''' port falls in one of the two allowed bands. All other rows pass through untouched.
        ''' </summary>
        Public Sub CheckInputRange(ByVal e As ValueChangingEventArgs)
            Select Case e.Position.Row
                Case SystemSettingRows.ListeningPort, SystemSettingRows.BroadcastPort
                    Dim intValue As Integer = 0
                    ' A null value is treated as 0, which the first case then raises to PortNoMin1
                    ' (47808).
                    If e.Value IsNot Nothing Then
                        intValue = Convert.ToInt32(e.Value)
                    End If
                    ' Values in 47808..47822 and 49153..65535 match no case and are kept as typed.
                    ' The band edges 47823 and 49152 fall in the middle case but map to
                    ' themselves.
                    Select Case intValue
                        Case Is < PortNoMin1
                            intValue = PortNoMin1
                            e.Value = intValue
                        Case PortNoMax1 To PortNoMin2
                            ' Picks the nearer band edge, with ties going to PortNoMax1. For
                            ' example, 48487 is 664 from 47823 and 665 from 49152, so it becomes
                            ' 47823. 48488 becomes 49152.
                            intValue = If(intValue - PortNoMax1 <= PortNoMin2 - intValue, PortNoMax1, PortNoMin2)
                            e.Value = intValue
                        ' Anything above 65535 is clamped down to 65535.
                        Case Is > PortNoMax2
                            intValue = PortNoMax2
                            e.Value = intValue
                    End Select
            End Select
        End Sub

        ''' <summary>
        ''' Display Languageを更新する
        ''' </summary>
        ''' <remarks>
        ''' Code File LanguageからDisplay Languageが一意に決まることから、古いデータとの互換性のため、
        ''' 表示するときにDisplay Languageを設定する
        ''' </remarks>
        Private Sub UpdateDisplayLanguage()
            ' Runs only when no display language is stored. A value already present is never
            ' replaced here.
            If String.IsNullOrEmpty(Settings.SystemSetting.DisplayLanguage) Then
                ' The cell position is moved to row 27 so that CellEditor yields the display
                ' language combo, whose items are searched.
                Sheets.CellPosition = New Position(0, 27)
                Dim editor As SuperiorComboEditor = DirectCast(Sheets.CellEditor.Clone, SuperiorComboEditor)
                Dim currentCodeLanguage As String = Sheets.GetText(0, 29)
                For Each item As ComboItem In editor.Items
                    ' Each item is tested in list order. An item is chosen if its shown Content
                    ' equals row 29's text, ignoring case, or if its Value starts with the stored
                    ' CodeFileLanguage. The first item that passes either test wins.
                    If item.Content.ToString.Equals(currentCodeLanguage, StringComparison.OrdinalIgnoreCase) Then
                        Settings.SystemSetting.DisplayLanguage = item.Value.ToString
                        Exit For
                    ElseIf item.Value.ToString.StartsWith(Settings.SystemSetting.CodeFileLanguage, StringComparison.OrdinalIgnoreCase) Then
                        Settings.SystemSetting.DisplayLanguage = item.Value.ToString
                        Exit For
                    End If
                Next

                ' The derived language is written both into Settings and into row 27. If nothing
                ' matched, DisplayLanguage stays empty and row 27 is set to that empty value.
                Sheets.SetValue(0, 27, Settings.SystemSetting.DisplayLanguage)
            End If
        End Sub

        ''' <summary>
        ''' Display LanguageとCode File Languageが同じになるようにする
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub ChangeSameLanguage()
            ' The cell position is moved to row 29 so that CellEditor yields the code file
            ' language combo. Its items are matched by shown text against row 27.
            Sheets.CellPosition = New Position(0, 29)
            Dim editor As SuperiorComboEditor = DirectCast(Sheets.CellEditor.Clone, SuperiorComboEditor)
            Dim currentDisplayLanguage As String = Sheets.GetText(0, 27)
            For Each item As ComboItem In editor.Items
                ' The match uses the shown Content, not the Value, so both combos must list each
                ' language under the same display text, ignoring case.
                If item.Content.ToString.Equals(currentDisplayLanguage, StringComparison.OrdinalIgnoreCase) Then
                    Settings.SystemSetting.CodeFileLanguage = item.Value.ToString
                    Exit For
                End If
            Next

            ' If no item matched, CodeFileLanguage keeps its old value and row 29 is simply set
            ' again to it.
            Sheets.SetValue(0, 29, Settings.SystemSetting.CodeFileLanguage)
        End Sub
#End Region

    End Class
End Namespace
