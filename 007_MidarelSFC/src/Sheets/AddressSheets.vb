' Controls the relay interface address rows of a settings sheet grid for each supported system
' type: which rows are visible, which interface number each row shows, automatic numbering of
' unassigned entries, and checks for duplicate addresses. Each public method (ChangeRelayHidden,
' SetValue, NumberingAddressData, CheckSameAddress) switches on Settings.SystemType and passes the
' work to a private method for that type, and most of those call a shared row-loop helper. All of
' them derive row numbers from one fixed layout: 16-row blocks per server for web and most BACnet
' setups, and fixed regions from row 144 onward for touch screen, local, multi-remote and
' Compliant types. The sheet and the Settings object come from the base class. The per-type
' methods read ServerSetting and RelayInterface arrays from Settings, write column 0 values and
' row tags, and two of them also overwrite interface numbers in Settings.
Imports Midarel.SFC.Interface
Imports Midarel.SFC.Utility

Imports GrapeCity.Win.ElTabelleSheet

Imports System.Collections.Generic
Imports VALRIVIA.Framework.Collections
Imports VALRIVIA.Framework.UI.Forms.Control
Imports VALRIVIA.Framework.Common.Utility
Namespace Sheets
''' <summary>
''' The row layout is shared by every method. Web and non-Lsv10bn11 BACnet use a 16-row block per
''' server index, with TCS-net at offsets 0-7, digital IO at 8-11 and pulse at 12-15. Touch screen
''' controller rows are TCS-net 144-155, IO kits 156-163, pulse 164-194, digital IO 195-202 and
''' built-in IO from 203. Local, Lsv10bn11 and multi-remote blocks start at 206 with 28 rows each
''' (TCS-net 0-11, pulse 12-19, digital IO 20-27). Compliant rows start at 430.
''' </summary>
Public Class AddressSheets
    Inherits AbstractSheets

    ''' <summary>
    ''' Webベースでの表示開始行
    ''' </summary>
    ''' <remarks></remarks>
    Private Const WebBasedDisplayStartRow As Integer = 0
    ''' <summary>
    ''' タッチスクリーンでの表示開始行
    ''' </summary>
    ''' <remarks></remarks>
    Private Const TouchScreenDisplayStartRow As Integer = 144
    ''' <summary>
    ''' タッチスクリーンでのパルス表示開始行
    ''' </summary>
    ''' <remarks></remarks>
    Private Const TouchScreenPulseDisplayStartRow As Integer = 164
    ''' <summary>
    ''' タッチスクリーンでのデジタルIO表示開始行
    ''' </summary>
    ''' <remarks></remarks>
    Private Const TouchScreenDigitalIODisplayStartRow As Integer = 195
    ''' <summary>
    ''' タッチスクリーンでのリレーインターフェース表示開始行
    ''' </summary>
    Private Const TouchScreenDisplayStartRowLocal As Integer = 206

    ''' <summary>
    ''' Compliantでの表示開始行
    ''' </summary>
    ''' <remarks></remarks>
    Private Const CompliantDisplayStartRow As Integer = 430

    ''' <summary>
    ''' BACnetローカルでのリレーインターフェース表示開始行
    ''' </summary>
    ''' <remarks></remarks>
    Private Const BACnetLocalDisplayStartRow As Integer = 206
    ''' <summary>
    ''' マルチレミート制御でのリレーインターフェース表示開始行
    ''' </summary>
    ''' <remarks></remarks>
    Private Const MultiRemoteDisplayStartRow As Integer = 206
    ''' <summary>
    ''' BACnetローカルでのアドレス表示行オフセット
    ''' </summary>
    Private Const BACnetLocalAddressRowOffset As Integer = 20
    ''' <summary>
    ''' タッチスクリーン中央装置TCS-net表示行スパン
    ''' </summary>
    Private Const TouchScreenTcsNetRowSpan As Integer = 12
    ''' <summary>
    ''' タッチスクリーンパルス表示行スパン
    ''' </summary>
    Private Const TouchScreenPulseRowSpan As Integer = 31
    ''' <summary>
    ''' タッチスクリーンデジタルIO表示行スパン
    ''' </summary>
    Private Const TouchScreenDigitalIORowSpan As Integer = 8
    ''' <summary>
    ''' タッチスクリーンアドレス表示行スパン
    ''' </summary>
    Private Const TouchScreenAddressRowSpan As Integer = 28
    ''' <summary>
    ''' Webベースアドレス表示行スパン
    ''' </summary>
    Private Const WebBasedAddressRowSpan As Integer = 16
    ''' <summary>
    ''' BACnetアドレス表示行スパン
    ''' </summary>
    Private Const BACnetAddressRowSpan As Integer = 16
    ''' <summary>
    ''' BACnetローカルアドレス表示行スパン
    ''' </summary>
    Private Const BACnetLocalAddressRowSpan As Integer = 28
    ''' <summary>
    ''' マルチリモートコントロールアドレス表示行スパン
    ''' </summary>
    Private Const MultiRemoteAddressRowSpan As Integer = 28

    ''' <summary>
    ''' TouchScreen128パルスの最大値
    ''' </summary>
    ''' <remarks></remarks>
    Private Const TouchScreen128PulseMaxValue As Integer = &H4
    ''' <summary>
    ''' TouchScreen128DigitalIOの最大値
    ''' </summary>
    ''' <remarks></remarks>
    Private Const TouchScreen128DigitalIOMaxValue As Integer = &H4

#Region "コンストラクタ"
    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New(ByVal sheets As UI.Forms.Control.SettingSheet, _
                   ByVal settings As Midarel.Entity.Settings)
        ' The sheet control and the Settings entity go to the base class, and this class then
        ' reaches them only through the inherited Sheets and Settings members.
        MyBase.New(sheets, settings)
    End Sub

#End Region

#Region "機種に応じた表示をおこなう。"
    ''' <summary>
    ''' 機種に応じた表示をおこなう
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub ChangeRelayHidden(ByVal isSecretMode As Boolean)
        ' Visibility is rebuilt on each call: HiddenAll runs first, then the branch for the
        ' current system type sets Hidden on its own rows, so a settings change is reflected by
        ' calling this again.
        Try
            ' BeginOperation here and EndOperation in Finally bracket every row change made by the
            ' branch, and the pairing holds even if a branch throws, for example on an
            ' out-of-range server index.
            Me.Sheets.BeginOperation()

            '全てを非表示にする
            HiddenAll()

            ' No Case Else: an unmatched system type leaves the sheet as HiddenAll left it.
            Select Case Settings.SystemType
                Case SystemTypes.TouchScreen,
                    SystemTypes.TouchScreen1Series
                    ' Both touch screen variants share one method, which branches again on
                    ' SystemType to handle gateway blocks for plain TouchScreen and controller
                    ' TCS-net and digital IO rows for TouchScreen1Series.
                    ChangeRelayHiddenTouchScreen()
                Case SystemTypes.TouchScreen128
                    ' TouchScreen128 shows controller pulse, TCS-net and digital IO rows, and
                    ' hides all TCS-net rows when the system default hides the relay count input.
                    ChangeRelayHiddenTouchScreen128()
                Case SystemTypes.Compliant,
                        SystemTypes.Compliant0Series,
                        SystemTypes.Compliant1Series,
                        SystemTypes.Compliant
                    ' For every Compliant variant, rows 430-431 are always hidden, pulse rows
                    ' 432-435 follow CompliantSetting's PulseCount, and digital IO rows 436-439
                    ' follow its DigitalIOCount.
                    ChangeRelayHiddenCompliant()
                Case SystemTypes.WebBased
                    ' The web layout uses one 16-row block per server, and whether a block can
                    ' show rows depends on the integration server permission and on GatewayCount.
                    ChangeRelayHiddenWebBased()
                Case SystemTypes.BACnet
                    ' isSecretMode matters only for BACnet, where it decides whether digital IO
                    ' rows of certain server types may be shown.
                    ChangeRelayHiddenBACnet(isSecretMode)
                Case SystemTypes.MultiRemote
                    ' Multi-remote shows only TCS-net rows 206-217 from ServerSettings(1), up to
                    ' its TcsNetCount.
                    ChangeRelayHiddenMultiRemote()
            End Select
        Finally
            ' Reentrant is set to True inside Finally, so it is set before EndOperation on both
            ' normal and exceptional exit.
            Me.Sheets.Reentrant = True
            Me.Sheets.EndOperation()
        End Try
    End Sub
#End Region
#Region "非表示（Web）"
    ''' <summary>
    ''' 機種別に並び順を修正して表示する（Web)
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ChangeRelayHiddenWebBased()

        ' Every ServerSettings entry owns one 16-row block at serverCounter * 16, so entry 2 uses
        ' rows 32-47.
        For serverCounter As Integer = 0 To Settings.ServerSettings.Count - 1
            ' Rows of this server become visible only when isDisplay ends up False. While it stays
            ' True, every row of the block stays hidden whatever the counts are.
            Dim isDisplay As Boolean = True
            ' Server 0 can show rows only when the integration server permission is NotAllowed. In
            ' that case no other server passes the ElseIf, so only block 0 can have visible rows.
            If serverCounter = 0 AndAlso _
                Settings.SystemSetting.IntegrationServer = Permissions.NotAllowed Then

                '統括サーバー設定をなしにしている場合
                '統括サーバーは表示をしない
                isDisplay = False
            ElseIf serverCounter <> 0 AndAlso serverCounter < Settings.SystemSetting.GatewayCount + 1 AndAlso _
                Settings.SystemSetting.IntegrationServer = Permissions.Allowed Then

                ' With the integration server allowed, servers 1 through GatewayCount get False
                ' and their rows follow their counts, while server 0 and servers past GatewayCount
                ' stay hidden. Example: GatewayCount 2 makes servers 1 and 2 candidates, while
                ' servers 0 and 3 stay hidden.
                isDisplay = False
            End If

            Dim aServerSetteing As Midarel.Entity.ServerSetting
            aServerSetteing = Settings.ServerSettings(serverCounter)

            '-----------------------------------------------------
            'TCS-net
            '-----------------------------------------------------
            For intCount As Integer = 0 To 7
                ' Eight TCS-net rows per block. Index n is shown when n is below this server's
                ' TcsNetCount, so a count of 3 shows offsets 0-2 and hides 3-7.
                Dim hd As Boolean = True

                ' Both the isDisplay flag and the count must allow the row, so an index at or past
                ' TcsNetCount stays hidden.
                If isDisplay = False AndAlso intCount < aServerSetteing.TcsNetCount Then
                    hd = False
                End If
                Dim linkRow As Integer = 0 + ((serverCounter * WebBasedAddressRowSpan) + intCount)
                ' Each loop writes Hidden for every row in its range, so rows that were shown are
                ' hidden again when a count drops.
                Me.Sheets.Rows(linkRow).Hidden = hd
            Next

            '-----------------------------------------------------
            'デジタルIO
            '-----------------------------------------------------
            For intCount As Integer = 0 To 3
                ' Digital IO has four rows at offsets 8-11. The constant
                ' TouchScreenDigitalIORowSpan (8) serves as that offset.
                Dim hd As Boolean = True

                If isDisplay = False AndAlso intCount < aServerSetteing.DigitalIOCount Then
                    hd = False
                End If
                ' Example: serverCounter 1 and intCount 2 give 16 + 2 + 8 = row 26.
                Dim linkRow As Integer = (serverCounter * WebBasedAddressRowSpan) + (intCount + TouchScreenDigitalIORowSpan)
                Me.Sheets.Rows(linkRow).Hidden = hd
            Next

            '-----------------------------------------------------
            'パルス
            '-----------------------------------------------------
            For intCount As Integer = 0 To 3

                ' Pulse has four rows at offsets 12-15, shown up to PulseCount.
                Dim hd As Boolean = True

                If isDisplay = False AndAlso intCount < aServerSetteing.PulseCount Then
                    hd = False
                End If

                ' TouchScreenTcsNetRowSpan (12) serves as the pulse offset, so serverCounter 1 and
                ' intCount 0 give row 28.
                Dim linkRow As Integer = (serverCounter * WebBasedAddressRowSpan) + (intCount + TouchScreenTcsNetRowSpan)
                Me.Sheets.Rows(linkRow).Hidden = hd
            Next
        Next
    End Sub

#End Region

#Region "非表示（タッチスクリーン)"
    ''' <summary>
    ''' リレーインターフェース値の表示（タッチスクリーン）
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ChangeRelayHiddenTouchScreen()

        'BACnetで制御するパルス、デジタルＩＯは別で設定をする
        'ServerSetting = ControllerSetting
        Dim aServerSetting As Midarel.Entity.ServerSetting = Settings.ControllerSetting

        '-----------------------------------------------------
        '統括サーバーでのリレーの設定
        '-----------------------------------------------------

        'TCS-net
        ChangeRelayHiddenRepeatedly(0, 7, TouchScreenDisplayStartRow + 12, Settings.SystemSetting.IOKitCount)

        'パルス
        ChangeRelayHiddenRepeatedly(0, 30, TouchScreenPulseDisplayStartRow, aServerSetting.PulseCount)

        'TCS-netその他のデータは、中継装置とTCSは表示しない
        'ただしインテリジェント端末は中継装置と通信線を設定するので中継装置も表示する
        Select Case Settings.SystemType
            ' Before this switch, both touch screen variants have already set IO kit rows 156-163
            ' (shown up to IOKitCount) and controller pulse rows 164-194 (shown up to PulseCount).
            ' Plain TouchScreen then handles only the gateway blocks and leaves controller rows
            ' 144-155 and 195-202 untouched.
            Case SystemTypes.TouchScreen
                '-----------------------------------------------------
                '中継装置の設定
                '-----------------------------------------------------
                For gatewayCount As Integer = 0 To Settings.SystemSetting.GatewayCount - 1
                    ' Only the first GatewayCount entries of IntelligentServerSettings get
                    ' visibility changes, although SetValueTouchScreen writes values for every
                    ' entry of that array. Gateway g starts at row 206 + g * 28, so gateway 1
                    ' starts at 234.
                    Dim aServerSetting2 As Midarel.Entity.ServerSetting = Settings.IntelligentServerSettings(gatewayCount)

                    'TCS-net
                    ChangeRelayHiddenRepeatedly(0, 30, BACnetLocalDisplayStartRow + gatewayCount * TouchScreenAddressRowSpan, aServerSetting2.TcsNetCount)

                    ' Outside Japan, each gateway block also shows four digital IO rows at offset
                    ' 20 and four pulse rows at offset 12. In Japan those rows are not touched
                    ' here.
                    If Settings.CountryType <> CountryTypes.Japan Then
                        'デジタルＩＯ
                        ChangeRelayHiddenRepeatedly(0, 3, BACnetLocalDisplayStartRow + gatewayCount * TouchScreenAddressRowSpan + BACnetLocalAddressRowOffset, aServerSetting2.DigitalIOCount)
                        'パルス
                        ChangeRelayHiddenRepeatedly(0, 3, BACnetLocalDisplayStartRow + gatewayCount * TouchScreenAddressRowSpan + TouchScreenTcsNetRowSpan, aServerSetting2.PulseCount)
                    End If
                Next
            ' TouchScreen1Series uses controller rows instead. TCS-net rows 144-155 are all hidden
            ' when the relay count input is hidden and otherwise follow TcsNetCount. Digital IO
            ' rows 195-202 follow DigitalIOCount.
            Case SystemTypes.TouchScreen1Series
                'タッチスクリーンインク
                If GetSystemDefault.HideNumberOfRelayInterface Then
                    'リレーの個数の入力が非表示の場合
                    ChangeRelayHiddenRepeatedly(0, 11, TouchScreenDisplayStartRow, 0)
                Else
                    'TCS-net
                    ChangeRelayHiddenRepeatedly(0, 11, TouchScreenDisplayStartRow, aServerSetting.TcsNetCount)
                End If
                'デジタルＩＯ
                ChangeRelayHiddenRepeatedly(0, 7, TouchScreenDigitalIODisplayStartRow, aServerSetting.DigitalIOCount)

        End Select

    End Sub
#End Region

#Region "非表示（タッチスクリーン)"
    ''' <summary>
    ''' リレーインターフェース値の表示（タッチスクリーン128)
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ChangeRelayHiddenTouchScreen128()
        'BACnetで制御するパルス、デジタルＩＯは別で設定をする
        'ServerSetting = ControllerSetting
        Dim aServerSetting As Midarel.Entity.ServerSetting = Settings.ControllerSetting

        'パルス
        ChangeRelayHiddenRepeatedly(0, 30, TouchScreenPulseDisplayStartRow, aServerSetting.PulseCount)
        ' Passing 0 as the count hides all twelve TCS-net rows 144-155, since no index is below 0.
        ' Otherwise they follow the controller's TcsNetCount.
        If GetSystemDefault.HideNumberOfRelayInterface Then
            'リレーの個数の入力が非表示の場合
            ChangeRelayHiddenRepeatedly(0, 11, TouchScreenDisplayStartRow, 0)
        Else
            'TCS-net
            ChangeRelayHiddenRepeatedly(0, 11, TouchScreenDisplayStartRow, aServerSetting.TcsNetCount)
        End If
        'デジタルＩＯ
        ChangeRelayHiddenRepeatedly(0, 7, TouchScreenDigitalIODisplayStartRow, aServerSetting.DigitalIOCount)

    End Sub
#End Region

#Region "非表示（Compliant)"
    ''' <summary>
    ''' リレーインターフェース値の表示（Compliant)
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ChangeRelayHiddenCompliant()
        'BACnetで制御するパルス、デジタルＩＯは別で設定をする
        'ServerSetting = ControllerSetting
        Dim aServerSetting As Midarel.Entity.ServerSetting = Settings.CompliantSetting

        'Compliantメイン1行目を非表示
        ChangeRelayHiddenRepeatedly(0, 1, CompliantDisplayStartRow, 0)

        'パルス
        ChangeRelayHiddenRepeatedly(0, 3, CompliantDisplayStartRow + 2, aServerSetting.PulseCount)
        'デジタルIO
        ChangeRelayHiddenRepeatedly(0, 3, CompliantDisplayStartRow + 6, aServerSetting.DigitalIOCount)

    End Sub
#End Region

#Region "非表示（BACnet)"
    ''' <summary>
    ''' リレーインターフェース値の表示（BACnet)
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ChangeRelayHiddenBACnet(ByVal isSecretMode As Boolean)

        ' The layout depends on ServerType: Lsv10bn11 uses the local 28-row layout from row 206,
        ' and every other server type uses the 16-row blocks per server.
        Select Case Settings.ServerType
            ' Lsv10bn11 reads only ServerSettings(1), so that list needs at least two entries. It
            ' shows TCS-net rows 206-217 and digital IO rows 226-229 by their counts and leaves
            ' pulse rows untouched.
            Case ServerTypes.Lsv10bn11

                'BACnetで制御するパルス、デジタルＩＯは別で設定をする
                'ServerSetting = ControllerSetting
                Dim aServerSetting As Midarel.Entity.ServerSetting = Settings.ServerSettings(1)

                'TCS-net
                ChangeRelayHiddenRepeatedly(0, 11, BACnetLocalDisplayStartRow, aServerSetting.TcsNetCount)
                'デジタルIO
                ChangeRelayHiddenRepeatedly(0, 3, BACnetLocalDisplayStartRow + BACnetLocalAddressRowOffset, aServerSetting.DigitalIOCount)

            Case Else
                ' Unlike the web case, server 0 always keeps isDisplay True, so its whole block
                ' stays hidden. Servers 1 through GatewayCount get False and follow their counts,
                ' and later servers stay hidden.
                For serverCounter As Integer = 0 To Settings.ServerSettings.Count - 1
                    Dim isDisplay As Boolean = True
                    If serverCounter = 0 Then

                        '統括サーバーは必ず表示する
                        isDisplay = True
                    ElseIf serverCounter <> 0 AndAlso serverCounter < Settings.SystemSetting.GatewayCount + 1 Then

                        isDisplay = False
                    End If

                    Dim aServerSetteing As Midarel.Entity.ServerSetting
                    aServerSetteing = Settings.ServerSettings(serverCounter)

                    '-----------------------------------------------------
                    'TCS-net 
                    '-----------------------------------------------------
                    For intCount As Integer = 0 To 7
                        Dim hd As Boolean = True

                        If isDisplay = False AndAlso intCount < aServerSetteing.TcsNetCount Then
                            hd = False
                        End If

                        ' For ServerType BACnet, TCS-net rows are hidden even when the count check
                        ' would show them, overriding the result above.
                        If Settings.ServerType = ServerTypes.BACnet Then
                            hd = True
                        End If

                        Dim linkRow As Integer = (serverCounter * BACnetAddressRowSpan) + intCount
                        ' Example: serverCounter 1 and intCount 5 give row 21.
                        Me.Sheets.Rows(linkRow).Hidden = hd
                    Next

                    '-----------------------------------------------------
                    'デジタルIO 
                    '-----------------------------------------------------
                    For intCount As Integer = 0 To 3
                        Dim hd As Boolean = True

                        If isDisplay = False AndAlso intCount < aServerSetteing.DigitalIOCount Then
                            hd = False
                        End If
                        ' For Gateway, Lsv10rm12 and BACnet server types, a digital IO row is
                        ' shown only when it passes the count check and isSecretMode is True.
                        ' Example: a count of 2 with isSecretMode False still hides offsets 8-11,
                        ' including indexes 0 and 1.
                        If Settings.ServerType = ServerTypes.Gateway OrElse _
                            Settings.ServerType = ServerTypes.Lsv10rm12 OrElse _
                            Settings.ServerType = ServerTypes.BACnet Then
                            ' Or can only turn a shown row into a hidden one. A row already hidden
                            ' by the count check stays hidden whatever isSecretMode is.
                            hd = hd Or Not isSecretMode
                        End If

                        ' Example: serverCounter 2 and intCount 1 give 32 + 1 + 8 = row 41.
                        Dim linkRow As Integer = (serverCounter * BACnetAddressRowSpan) + (intCount + TouchScreenDigitalIORowSpan)
                        Me.Sheets.Rows(linkRow).Hidden = hd
                    Next

                    '-----------------------------------------------------
                    'パルス
                    '-----------------------------------------------------
                    For intCount As Integer = 0 To 3
                        ' Pulse rows at offsets 12-15 are hidden for every server in this branch,
                        ' and SetValueBACnet and NumberingAddressDataBACnet write no pulse values
                        ' for these server types either.
                        Dim linkRow As Integer = (serverCounter * BACnetAddressRowSpan) + (intCount + TouchScreenTcsNetRowSpan)
                        Me.Sheets.Rows(linkRow).Hidden = True
                    Next

                Next

        End Select
    End Sub
#End Region

#Region "非表示（マルチリモート）"
    ''' <summary>
    ''' リレーインターフェース値の表示（マルチリモート)
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ChangeRelayHiddenMultiRemote()
        'BACnetで制御するパルス、デジタルＩＯは別で設定をする
        'ServerSetting = ControllerSetting
        Dim aServerSetting As Midarel.Entity.ServerSetting = Settings.ServerSettings(1)

        'TCS-net
        ChangeRelayHiddenRepeatedly(0, 11, MultiRemoteDisplayStartRow, aServerSetting.TcsNetCount)

    End Sub
#End Region

#Region "非表示を繰返す"
    ''' <summary>
    ''' 非表示を繰返す
    ''' </summary>
    ''' <param name="startRow">開始行</param>
    ''' <param name="EndIndex">表示の個数</param>
    ''' <param name="condition">表示の個数</param>
    ''' <remarks></remarks>
    Private Sub ChangeRelayHiddenRepeatedly(ByVal startIndex As Integer, ByVal EndIndex As Integer, ByVal startRow As Integer, ByVal condition As Integer)
        ' Walks indexes startIndex to EndIndex inclusive and maps index n to row startRow + n,
        ' showing a row only when its index is below condition. Example: (0, 30, 164, 4) shows
        ' rows 164-167 and hides 168-194.
        For intCount As Integer = startIndex To EndIndex
            Dim hd As Boolean = True

            ' condition is compared as a count: 0 or less hides every row in the range, and a
            ' value above EndIndex shows every row.
            If intCount < condition Then
                hd = False
            End If

            ' Example: startRow 206 with index 11 gives row 217, the last local TCS-net row.
            Dim linkRow As Integer = startRow + intCount
            Me.Sheets.Rows(linkRow).Hidden = hd
        Next
        Return
    End Sub
#End Region

#Region "機種に応じた値をセットする"

    ''' <summary>
    ''' 機種に応じた値をセットする
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub SetValue()
        ' Writes interface numbers into column 0 of the rows that ChangeRelayHidden uses for the
        ' same system type. Unlike ChangeRelayHidden, it brackets the work with the inherited
        ' BeginOperation and EndOperation rather than the Sheets ones and does not touch
        ' Reentrant.
        Try
            BeginOperation()

            ' No Case Else: an unmatched system type writes nothing.
            Select Case Settings.SystemType
                Case SystemTypes.TouchScreen,
                    SystemTypes.TouchScreen1Series
                    SetValueTouchScreen()
                Case SystemTypes.TouchScreen128
                    ' TouchScreen128 also caps pulse and digital IO rows at 4. It also sets the
                    ' first two controller TCS-net interface numbers in Settings to 1 and 2 before
                    ' writing them.
                    SetValueTouchScreen128()
                Case SystemTypes.Compliant,
                        SystemTypes.Compliant0Series,
                        SystemTypes.Compliant1Series,
                        SystemTypes.Compliant
                    ' Compliant writes CompliantSetting's TCS-net, pulse and digital IO arrays
                    ' starting at rows 430, 432 and 436.
                    SetValueCompliant()
                Case SystemTypes.WebBased
                    SetValueWebBased()
                Case SystemTypes.BACnet
                    SetValueBACnet()
                Case SystemTypes.MultiRemote
                    ' Multi-remote first gives each row from 206 a maximum equal to the length of
                    ' ServerSettings(1)'s TCS-net array, then writes that array's numbers.
                    SetValueMultiRemote()
            End Select
        Finally
            EndOperation()
        End Try
    End Sub

#Region "値のセット（Web)"
    ''' <summary>
    ''' 機種に応じた値をセットする（Web)
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetValueWebBased()
        ' Each server's block mirrors the rows used by ChangeRelayHiddenWebBased: TCS-net at
        ' offset 0, digital IO at 8 and pulse at 12. Values are written for every server, visible
        ' or not.
        For serverCounter As Integer = 0 To Settings.ServerSettings.Count - 1
            Dim aServerSetteing As Midarel.Entity.ServerSetting
            aServerSetteing = Settings.ServerSettings(serverCounter)
            ' The number of rows written equals the array length, not TcsNetCount, so hidden rows
            ' also receive values.
            SetValueRepeatedly(0 + (serverCounter * WebBasedAddressRowSpan), aServerSetteing.TcsNetInterface)
            SetValueRepeatedly(0 + (serverCounter * WebBasedAddressRowSpan) + TouchScreenDigitalIORowSpan, aServerSetteing.DigitalIOInterface)
            ' Example: server 1 writes TCS-net from row 16, digital IO from 24 and pulse from 28.
            SetValueRepeatedly(0 + (serverCounter * WebBasedAddressRowSpan) + TouchScreenTcsNetRowSpan, aServerSetteing.PulseInterface)
        Next
    End Sub
#End Region

#Region "値のセット（タッチスクリーン)"
    ''' <summary>
    ''' 機種に応じた値をセットする
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetValueTouchScreen()

        'BACnetで制御するパルス、デジタルＩＯは別で設定をする
        'ServerSetting = ControllerSetting
        Dim aServerSetting As Midarel.Entity.ServerSetting = Settings.ControllerSetting

        '-----------------------------------------------------
        '統括サーバーでのリレーの設定
        '-----------------------------------------------------

        'TCS-NET
        Dim row As Integer = 156
        ' IO kits go one per row from 156, right after the twelve TCS-net rows at 144. Every entry
        ' of IOKitSettings is written, not just the first IOKitCount, and each row's Tag holds the
        ' kit object itself.
        For intCount As Integer = 0 To Settings.IOKitSettings.Count - 1
            Dim ioKit As Midarel.Entity.IOKitInterface = Settings.IOKitSettings(intCount)
            Me.Sheets.Rows(row).Tag = ioKit
            Me.Sheets.SetValue(0, row, ioKit.InterfaceNo)
            row = row + 1
        Next

        'パルス
        If Settings.CountryType = CountryTypes.Japan Then
            ' In Japan the pulse rows show the built-in controller's pulse interfaces instead of
            ' ControllerSetting's. NumberingAddressDataTouchScreen and CheckSameAddressTouchScreen
            ' make a similar country split, so all three must stay in step.
            SetValueRepeatedly(TouchScreenPulseDisplayStartRow, Settings.ControllerBuildInSetting.PulseInterface)
        Else
            ' Outside Japan the controller's own pulse interfaces are shown.
            SetValueRepeatedly(TouchScreenPulseDisplayStartRow, Settings.ControllerSetting.PulseInterface)
        End If

        'インテリジェントサーバーでのリレーの設定
        '対象はXP-BUNDLE大型端末
        '中継装置に対するTCS-net
        '中継装置に対するバルス
        '中継装置に対するデジタルIO
        Select Case Settings.SystemType
            Case SystemTypes.TouchScreen
                ' Plain TouchScreen writes every intelligent server entry into its 28-row block
                ' from 206 + gatewayCount * 28, with TCS-net at offset 0.
                For gatewayCount As Integer = 0 To Settings.IntelligentServerSettings.Length - 1
                    Dim intelligenceServer As Midarel.Entity.ServerSetting = Settings.IntelligentServerSettings(gatewayCount)
                    SetValueRepeatedly(BACnetLocalDisplayStartRow + gatewayCount * TouchScreenAddressRowSpan, intelligenceServer.TcsNetInterface) 'TCS-net
                    If Settings.CountryType <> CountryTypes.Japan Then
                        ' Outside Japan, digital IO goes at offset 20 and pulse at offset 12.
                        ' Example: gateway 1 puts digital IO from row 254 and pulse from row 246.
                        SetValueRepeatedly(BACnetLocalDisplayStartRow + gatewayCount * TouchScreenAddressRowSpan + BACnetLocalAddressRowOffset, intelligenceServer.DigitalIOInterface) 'デジタルIO
                        SetValueRepeatedly(BACnetLocalDisplayStartRow + gatewayCount * TouchScreenAddressRowSpan + TouchScreenTcsNetRowSpan, intelligenceServer.PulseInterface) 'パルス
                    End If
                Next
            ' TouchScreen1Series writes the controller's TCS-net at 144 and digital IO at 195,
            ' then the built-in IO interfaces from row 203. CheckSameAddressTouchScreen treats
            ' that row (offset 59 from 144) as the start of built-in IO.
            Case SystemTypes.TouchScreen1Series
                'タッチスクリーンインク
                'TCS-net
                SetValueRepeatedly(TouchScreenDisplayStartRow, aServerSetting.TcsNetInterface)
                'デジタルIO
                SetValueRepeatedly(TouchScreenDigitalIODisplayStartRow, aServerSetting.DigitalIOInterface)

                'ビルトインオプション
                'デジタルIO
                SetValueRepeatedly(203, Settings.ControllerBuildInSetting.IOInterface)

        End Select

    End Sub
#End Region

#Region "値のセット（タッチスクリーン128)"
    ''' <summary>
    ''' 機種に応じた値をセットする(タッチスクリーン128)
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetValueTouchScreen128()

        'BACnetで制御するパルス、デジタルＩＯは別で設定をする
        'ServerSetting = ControllerSetting
        Dim aServerSetting As Midarel.Entity.ServerSetting = Settings.ControllerSetting

        '-----------------------------------------------------
        '統括サーバーでのリレーの設定
        '-----------------------------------------------------

        'パルス
        SetValueRepeatedly(TouchScreenPulseDisplayStartRow, Settings.ControllerSetting.PulseInterface)

        '上限を設定
        SetMaxValueRepeatedly(TouchScreenPulseDisplayStartRow, Settings.ControllerSetting.PulseInterface, TouchScreen128PulseMaxValue)

        ' These assignments change Settings itself, not just the sheet: the first two controller
        ' TCS-net entries get numbers 1 and 2 before they are written below. TcsNetInterface needs
        ' at least two entries.
        aServerSetting.TcsNetInterface(0).InterfaceNo = 1
        ' Maximums are set on pulse rows before this and on digital IO rows after it, using
        ' TouchScreen128PulseMaxValue and TouchScreen128DigitalIOMaxValue. Both are set before the
        ' TCS-net and digital IO values are written.
        aServerSetting.TcsNetInterface(1).InterfaceNo = 2

        'デジタルIO
        SetMaxValueRepeatedly(TouchScreenDigitalIODisplayStartRow, aServerSetting.DigitalIOInterface, TouchScreen128DigitalIOMaxValue)

        'TCS-net
        SetValueRepeatedly(TouchScreenDisplayStartRow, aServerSetting.TcsNetInterface)
        'デジタルIO
        SetValueRepeatedly(TouchScreenDigitalIODisplayStartRow, aServerSetting.DigitalIOInterface)
    End Sub
#End Region

#Region "値のセット（Compliant)"

    ''' <summary>
    ''' 機種に応じた値をセットする（Compliant)
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetValueCompliant()

        'BACnetで制御するパルス、デジタルＩＯは別で設定をする
        'ServerSetting = ControllerSetting
        Dim aServerSetting As Midarel.Entity.ServerSetting = Settings.CompliantSetting

        '-----------------------------------------------------
        '統括サーバーでのリレーの設定
        '-----------------------------------------------------
        aServerSetting.TcsNetInterface(0).InterfaceNo = 1
        ' The same forced numbering happens as in the TouchScreen128 case: the first two
        ' CompliantSetting TCS-net entries become 1 and 2 in Settings. They land on rows 430-431,
        ' which the Compliant visibility pass always hides.
        aServerSetting.TcsNetInterface(1).InterfaceNo = 2
        ' Pulse and digital IO follow at rows 432 and 436, matching CheckSameAddressCompliant's
        ' offsets 2-5 and 6 onward.
        SetValueRepeatedly(CompliantDisplayStartRow, aServerSetting.TcsNetInterface)

        'パルス
        SetValueRepeatedly(CompliantDisplayStartRow + 2, aServerSetting.PulseInterface)
        'デジタルIO
        SetValueRepeatedly(CompliantDisplayStartRow + 6, aServerSetting.DigitalIOInterface)

    End Sub
#End Region

#Region "値のセット（BACnet)"
    ''' <summary>
    ''' 機種に応じた値をセットする（BACnet)
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetValueBACnet()

        ' This uses the same ServerType split as ChangeRelayHiddenBACnet.
        Select Case Settings.ServerType
            ' For Lsv10bn11, each TCS-net and digital IO row first gets a maximum equal to its
            ' array's length, so 12 TCS-net interfaces give a maximum of 12. The values are then
            ' written at rows 206 and 226.
            Case ServerTypes.Lsv10bn11

                '-----------------------------------------------------
                '統括サーバーでのリレーの設定
                '-----------------------------------------------------

                'タッチスクリーンの表示に合わせるため、ServerSetting=ControllerSetting
                Dim aServerSetting As Midarel.Entity.ServerSetting = Settings.ServerSettings(1)

                '上限を設定
                SetMaxValueRepeatedly(BACnetLocalDisplayStartRow, aServerSetting.TcsNetInterface)
                SetMaxValueRepeatedly(BACnetLocalDisplayStartRow + BACnetLocalAddressRowOffset, aServerSetting.DigitalIOInterface)
                'TCS-net
                SetValueRepeatedly(BACnetLocalDisplayStartRow, aServerSetting.TcsNetInterface)
                'デジタルIO
                SetValueRepeatedly(BACnetLocalDisplayStartRow + BACnetLocalAddressRowOffset, aServerSetting.DigitalIOInterface)
            Case Else
                For serverCounter As Integer = 0 To Settings.ServerSettings.Count - 1
                    Dim aServerSetting As Midarel.Entity.ServerSetting
                    aServerSetting = Settings.ServerSettings(serverCounter)

                    ' Other server types write TCS-net and digital IO into each server's 16-row
                    ' block at serverCounter * 16, with digital IO at offset 8. No pulse values or
                    ' maximums are set. Example: serverCounter 2 writes from rows 32 and 40.
                    Dim intRowStart As Integer = (serverCounter * BACnetAddressRowSpan)

                    'TCS-net
                    SetValueRepeatedly(intRowStart, aServerSetting.TcsNetInterface)
                    'デジタルIO
                    SetValueRepeatedly(intRowStart + TouchScreenDigitalIORowSpan, aServerSetting.DigitalIOInterface)
                Next

        End Select
    End Sub
#End Region

#Region "値のセット（マルチリモート制御)"
    ''' <summary>
    ''' 機種に応じた値をセットする（マルチリモート制御)
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetValueMultiRemote()

        '-----------------------------------------------------
        '統括サーバーでのリレーの設定
        '-----------------------------------------------------

        'タッチスクリーンの表示に合わせるため、ServerSetting=ControllerSetting
        Dim aServerSetting As Midarel.Entity.ServerSetting = Settings.ServerSettings(1)

        '上限を設定
        SetMaxValueRepeatedly(MultiRemoteDisplayStartRow, aServerSetting.TcsNetInterface)
        'TCS-net
        SetValueRepeatedly(MultiRemoteDisplayStartRow, aServerSetting.TcsNetInterface)

    End Sub
#End Region

#Region "値のセット(繰返し)"
    ''' <summary>
    ''' 値のセット(繰返し)
    ''' </summary>
    ''' <param name="startRow">開始行</param>
    ''' <param name="condition">検索条件</param>
    ''' <remarks></remarks>
    Private Sub SetValueRepeatedly(ByVal startRow As Integer, ByVal condition As Midarel.Entity.RelayInterface())
        ' Writes one row per array element from startRow onward, storing the element in the row's
        ' Tag and its InterfaceNo in column 0. An empty array writes nothing.
        Dim intRow As Integer = startRow
        For Each ri As Midarel.Entity.RelayInterface In condition
            Me.Sheets.Rows(intRow).Tag = ri
            Me.Sheets.SetValue(0, intRow, ri.InterfaceNo)
            intRow = intRow + 1
        Next
    End Sub
#End Region

#Region "上限値のセット(繰返し)"
    ''' <summary>
    ''' 上限値のセット(繰返し)（ＳＣ等のリレーインターフェースの数から上限を取得)
    ''' </summary>
    ''' <param name="startRow">開始行</param>
    ''' <param name="condition">検索条件</param>
    ''' <remarks></remarks>
    Private Sub SetMaxValueRepeatedly(ByVal startRow As Integer, ByVal condition As Midarel.Entity.RelayInterface())
        ' Sets a column 0 maximum on one row per element, and every row gets the same maximum, the
        ' array's length. Example: a 4-element digital IO array caps rows startRow to startRow + 3
        ' at 4.
        Dim intRow As Integer = startRow
        For Each ri As Midarel.Entity.RelayInterface In condition
            Dim col As Integer = 0
            Me.SetMaxValue(col, intRow, condition.Length)
            intRow = intRow + 1
        Next
    End Sub
#End Region

#Region "値のセット(繰返し)（最大値指定)"
    ''' <summary>
    ''' 上限値のセット(繰返し)（指定された最大値を指定する）
    ''' </summary>
    ''' <param name="startRow">開始行</param>
    ''' <param name="condition">検索条件</param>
    ''' <remarks></remarks>
    Private Sub SetMaxValueRepeatedly(ByVal startRow As Integer, ByVal condition As Midarel.Entity.RelayInterface(), ByVal maxValue As Integer)
        ' This overload walks the rows the same way but uses a fixed maximum supplied by the
        ' caller instead of the array length.
        Dim intRow As Integer = startRow
        For Each ri As Midarel.Entity.RelayInterface In condition
            Dim col As Integer = 0
            Me.SetMaxValue(col, intRow, maxValue)
            intRow = intRow + 1
        Next
    End Sub
#End Region

#End Region

    '----------------------------------------------------
    '自動採番を行うメソッド
#Region "自動採番を行う"

    ''' <summary>
    ''' 自動で採番をおこなう。
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub NumberingAddressData()

        ' Auto-numbering writes suggested numbers only for entries past each section's current
        ' count and keeps the numbers already used by the counted entries. It writes to the sheet
        ' only, and the Settings arrays are left unchanged.
        Try
            ' All writes happen between the inherited BeginOperation and EndOperation, with
            ' EndOperation in Finally.
            BeginOperation()

            '-------------------------------------------------
            'システムタイプによって、リレーの設定を行う
            '-------------------------------------------------
            Select Case Settings.SystemType
                ' The touch screen variants also number the IO kit rows from 156 separately, using
                ' IOKitSettings.
                Case SystemTypes.TouchScreen,
                    SystemTypes.TouchScreen1Series
                    '-------------------------------------------------
                    'タッチスクリーン他制御（Web、大型->コンパクト）」
                    '-------------------------------------------------
                    NumberingAddressDataTouchScreen()
                ' TouchScreen128 numbers the controller's TCS-net from row 144, digital IO from
                ' 195 and pulse from 164.
                Case SystemTypes.TouchScreen128
                    '-------------------------------------------------
                    'タッチスクリーン128」
                    '-------------------------------------------------
                    NumberingAddressDataTouchScreen128()
                ' Compliant numbers ControllerSetting's TCS-net, pulse and digital IO arrays into
                ' rows 430, 432 and 436. TCS-net is passed a count of 0, so every TCS-net entry is
                ' renumbered from 1.
                Case SystemTypes.Compliant,
                        SystemTypes.Compliant0Series,
                        SystemTypes.Compliant1Series,
                        SystemTypes.Compliant
                    '-------------------------------------------------
                    'Compliant」
                    '-------------------------------------------------
                    NumberingAddressDataCompliant()
                Case SystemTypes.WebBased
                    '-------------------------------------------------
                    'タッチスクリーン他制御（Web、大型->コンパクト）」
                    '-------------------------------------------------
                    NumberingAddressDataWebBased()
                Case SystemTypes.BACnet
                    '-------------------------------------------------
                    'BACnet制御」
                    '-------------------------------------------------
                    NumberingAddressDataBACnet()
                ' Multi-remote numbers ServerSettings(1)'s TCS-net entries from row 206.
                Case SystemTypes.MultiRemote
                    '-------------------------------------------------
                    'マルチリモート制御」
                    '-------------------------------------------------
                    NumberingAddressDataMultiRemote()
            End Select
        Finally
            EndOperation()
        End Try

    End Sub

#Region "自動採番を行う(Web)"

    ''' <summary>
    ''' 自動採番を行う(Web)
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub NumberingAddressDataWebBased()

        ' The loop runs from 0 to GatewayCount inclusive, so GatewayCount + 1 servers are
        ' numbered, while ChangeRelayHiddenWebBased walks all of ServerSettings. Each block's base
        ' comes from the server's No, not from the loop counter: No 1 gives TCS-net at 16, digital
        ' IO at 24 and pulse at 28.
        For serverCounter As Integer = 0 To Settings.SystemSetting.GatewayCount
            Dim aServerSetting As Midarel.Entity.ServerSetting = Settings.ServerSettings(serverCounter)

            'TCS-net
            NumberingAddressDataRepeatedly( _
                aServerSetting.TcsNetCount, _
                aServerSetting.TcsNetInterface, _
                aServerSetting.No * WebBasedAddressRowSpan)

            'デジタルIO
            NumberingAddressDataRepeatedly( _
                aServerSetting.DigitalIOCount, _
                aServerSetting.DigitalIOInterface, _
                (aServerSetting.No * WebBasedAddressRowSpan) + TouchScreenDigitalIORowSpan)

            'パルス
            NumberingAddressDataRepeatedly( _
                aServerSetting.PulseCount, _
                aServerSetting.PulseInterface, _
                (aServerSetting.No * WebBasedAddressRowSpan) _
                + TouchScreenTcsNetRowSpan)
        Next
    End Sub
#End Region

#Region "自動採番を行う(タッチスクリーン)"

    ''' <summary>
    ''' 自動採番を行う(タッチスクリーン)
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub NumberingAddressDataTouchScreen()

        'BACnetで制御するパルス、デジタルＩＯは別で設定をする
        'ServerSetting = ControllerSetting
        Dim aServerSetting As Midarel.Entity.ServerSetting = Settings.ControllerSetting

        '-----------------------------------------------------
        '統括サーバーでのリレーの設定
        '-----------------------------------------------------
        If Settings.SystemType = SystemTypes.TouchScreen1Series Then
            'TCS-net
            NumberingAddressDataRepeatedly(aServerSetting.TcsNetCount, aServerSetting.TcsNetInterface, _
                                           TouchScreenDisplayStartRow)
        End If

        'TCS-net（ア－ケードモデルも同様に自動採番）
        'ＩＯキットの個数分採番
        '既に設定されているＩＯキットリレーインターフェースを取得
        Dim selectedValue As New List(Of Integer)
        ' The first pass collects the distinct numbers already used by the first IOKitCount kits,
        ' and those kits keep their numbers.
        For ioKitCounter As Integer = 0 To Settings.SystemSetting.IOKitCount - 1
            If selectedValue.Contains(Settings.IOKitSettings(ioKitCounter).InterfaceNo) = False Then
                selectedValue.Add(Settings.IOKitSettings(ioKitCounter).InterfaceNo)
            End If
        Next

        ' Kits from IOKitCount to the end each get the smallest positive number not yet used.
        ' Example: with {1, 3} in use, two more kits get 2 and then 4.
        For ioKitCounter As Integer = Settings.SystemSetting.IOKitCount To Settings.IOKitSettings.Count - 1
            Dim intValue As Integer = 1
            '未選択のＩＯキットリレーインターフェースを取得
            While selectedValue.Contains(intValue)
                intValue = intValue + 1
            End While
            ' Only the sheet, at row 156 + index, receives the number; IOKitSettings is not
            ' changed.
            Me.Sheets.SetValue(0, 156 + ioKitCounter, intValue)
            ' Adding the number at once stops the next kit from receiving the same value.
            selectedValue.Add(intValue)
        Next

        'タッチスクリーンインク
        If Settings.SystemType = SystemTypes.TouchScreen1Series Then
            'デジタルIO
            NumberingAddressDataRepeatedly(aServerSetting.DigitalIOCount, aServerSetting.DigitalIOInterface, _
                                           TouchScreenDigitalIODisplayStartRow)
        End If
        'パルス
        If Settings.CountryType = CountryTypes.Japan Then
            ' In Japan the controller's PulseCount decides how many built-in pulse entries keep
            ' their numbers, and the rest are renumbered from row 164.
            NumberingAddressDataRepeatedly(aServerSetting.PulseCount, Settings.ControllerBuildInSetting.PulseInterface, _
                    TouchScreenPulseDisplayStartRow)
        Else
            ' Outside Japan the controller's own pulse array is numbered, again using the
            ' controller's PulseCount.
            NumberingAddressDataRepeatedly(aServerSetting.PulseCount, aServerSetting.PulseInterface, _
                    TouchScreenPulseDisplayStartRow)
        End If


        ' Only plain TouchScreen numbers the intelligent server blocks, and it walks the whole
        ' IntelligentServerSettings array.
        If Settings.SystemType = SystemTypes.TouchScreen Then

            '-----------------------------------------------------
            '中継装置でのリレーの設定
            '-----------------------------------------------------
            For gatewayCount As Integer = 0 To Settings.IntelligentServerSettings.Length - 1
                ' aServerSetting is reused for each intelligent server. The controller sections
                ' are already done, so nothing after this point reads the controller value.
                aServerSetting = Settings.IntelligentServerSettings(gatewayCount)

                'TCS-net
                NumberingAddressDataRepeatedly(aServerSetting.TcsNetCount, aServerSetting.TcsNetInterface, _
                                               BACnetLocalDisplayStartRow + (gatewayCount * TouchScreenAddressRowSpan))
                ' As in the visibility and value passes, gateway digital IO (offset 20) and pulse
                ' (offset 12) are handled only outside Japan.
                If Settings.CountryType <> CountryTypes.Japan Then
                    'デジタルIO
                    NumberingAddressDataRepeatedly(aServerSetting.DigitalIOCount, aServerSetting.DigitalIOInterface, _
                                                   BACnetLocalDisplayStartRow + (gatewayCount * TouchScreenAddressRowSpan) + BACnetLocalAddressRowOffset)

                    'パルス
                    NumberingAddressDataRepeatedly(aServerSetting.PulseCount, aServerSetting.PulseInterface, _
                                                   BACnetLocalDisplayStartRow + (gatewayCount * TouchScreenAddressRowSpan) + TouchScreenTcsNetRowSpan)
                End If
            Next
        End If


    End Sub
#End Region

#Region "自動採番を行う(タッチスクリーン128)"

    ''' <summary>
    ''' 自動採番を行う(タッチスクリーン128)
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub NumberingAddressDataTouchScreen128()

        'BACnetで制御するパルス、デジタルＩＯは別で設定をする
        'ServerSetting = ControllerSetting
        Dim aServerSetting As Midarel.Entity.ServerSetting = Settings.ControllerSetting

        '-----------------------------------------------------
        '統括サーバーでのリレーの設定
        '-----------------------------------------------------
        'TCS-net
        NumberingAddressDataRepeatedly(aServerSetting.TcsNetCount, aServerSetting.TcsNetInterface, _
                                           TouchScreenDisplayStartRow)
        'デジタルIO
        NumberingAddressDataRepeatedly(aServerSetting.DigitalIOCount, aServerSetting.DigitalIOInterface, _
                                           TouchScreenDigitalIODisplayStartRow)
        'パルス
        NumberingAddressDataRepeatedly(aServerSetting.PulseCount, aServerSetting.PulseInterface, _
                TouchScreenPulseDisplayStartRow)


    End Sub
#End Region

#Region "自動採番を行う(Compliant)"

    ''' <summary>
    ''' 自動採番を行う(Compliant)
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub NumberingAddressDataCompliant()

        'ServerSetting = ControllerSetting
        Dim aServerSetting As Midarel.Entity.ServerSetting = Settings.ControllerSetting

        '-----------------------------------------------------
        '統括サーバーでのリレーの設定
        '-----------------------------------------------------

        'TCS-net
        NumberingAddressDataRepeatedly(0, aServerSetting.TcsNetInterface, CompliantDisplayStartRow)

        'パルス
        NumberingAddressDataRepeatedly(aServerSetting.PulseCount, aServerSetting.PulseInterface, _
                CompliantDisplayStartRow + 2)
        'デジタルIO
        NumberingAddressDataRepeatedly(aServerSetting.DigitalIOCount, aServerSetting.DigitalIOInterface, _
                CompliantDisplayStartRow + 6)

    End Sub
#End Region

#Region "自動採番を行う(BACnet)"

    ''' <summary>
    ''' 自動採番を行う(BACnet)
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub NumberingAddressDataBACnet()

        ' Lsv10bn11 numbers only ServerSettings(1)'s TCS-net at row 206 and its digital IO at 226.
        Select Case Settings.ServerType
            Case ServerTypes.Lsv10bn11
                'タッチスクリーンの表示に合わせるため
                'ServerSetting = ControllerSetting
                Dim aServerSetting As Midarel.Entity.ServerSetting = Settings.ServerSettings(1)

                '-----------------------------------------------------
                '統括サーバーでのリレーの設定
                '-----------------------------------------------------

                'TCS-net
                NumberingAddressDataRepeatedly(aServerSetting.TcsNetCount, aServerSetting.TcsNetInterface, _
                                               BACnetLocalDisplayStartRow)
                'デジタルIO
                NumberingAddressDataRepeatedly(aServerSetting.DigitalIOCount, aServerSetting.DigitalIOInterface, _
                                               BACnetLocalDisplayStartRow + BACnetLocalAddressRowOffset)


            ' Other server types number servers 0 to GatewayCount inclusive with No * 16 as the
            ' base, and pulse rows are not numbered.
            Case Else
                For serverCounter As Integer = 0 To Settings.SystemSetting.GatewayCount
                    Dim aServerSetting As Midarel.Entity.ServerSetting = Settings.ServerSettings(serverCounter)
                    ' Example: No 2 gives base 32, so TCS-net is at rows 32-39 and digital IO
                    ' starts at 40.
                    Dim intAboutBaseCount As Integer = aServerSetting.No * BACnetAddressRowSpan

                    'TCS-net
                    NumberingAddressDataRepeatedly(aServerSetting.TcsNetCount, aServerSetting.TcsNetInterface, _
                                                   intAboutBaseCount + 0)
                    'デジタルIO
                    NumberingAddressDataRepeatedly(aServerSetting.DigitalIOCount, aServerSetting.DigitalIOInterface, _
                                                   intAboutBaseCount + TouchScreenDigitalIORowSpan)
                Next

        End Select

    End Sub
#End Region

#Region "自動採番を行う(マルチリモート)"

    ''' <summary>
    ''' 自動採番を行う(マルチリモート)
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub NumberingAddressDataMultiRemote()

        '-----------------------------------------------------
        '統括サーバーでのリレーの設定
        '-----------------------------------------------------

        'タッチスクリーンの表示に合わせるため、ServerSetting=ControllerSetting
        Dim aServerSetting As Midarel.Entity.ServerSetting = Settings.ServerSettings(1)

        'TCS-net
        NumberingAddressDataRepeatedly(aServerSetting.TcsNetCount, aServerSetting.TcsNetInterface, _
                                       MultiRemoteDisplayStartRow)

    End Sub
#End Region

#Region "自動採番を行う(繰返し)"

    ''' <summary>
    ''' 自動採番を行う(繰返し)
    ''' </summary>
    ''' <param name="count"></param>
    ''' <param name="relay"></param>
    ''' <param name="row"></param>
    ''' <remarks></remarks>
    Private Sub NumberingAddressDataRepeatedly(ByVal count As Integer, ByVal relay As Midarel.Entity.RelayInterface(), ByVal row As Integer)
        'TCS-netの個数まで採番を行う
        '既に設定されているIOKitリレーインターフェースを取得
        Dim selectedValue As New List(Of Integer)
        ' count must not exceed relay.Length, since entries 0 to count - 1 are read here. Their
        ' distinct numbers are treated as already taken.
        For counter As Integer = 0 To count - 1
            ' A number that appears more than once among the counted entries is stored once.
            If selectedValue.Contains(relay(counter).InterfaceNo) = False Then
                selectedValue.Add(relay(counter).InterfaceNo)
            End If
        Next
        'TCS-netで、未設定のTCSについて設定をする
        For counter As Integer = count To relay.Length - 1
            ' Each entry from count onward receives the smallest positive number not yet taken.
            ' Example: count 3 with numbers 2, 1 and 5 and length 6 gives 3, 4 and 6 to entries
            ' 3-5, written to rows row + 3 to row + 5.
            Dim intValue As Integer = 1
            '未選択のリレーインターフェースを取得
            Do While selectedValue.Contains(intValue)
                intValue = intValue + 1
            Loop
            ' Only column 0 of the sheet changes; the relay array is not updated. With count 0,
            ' every entry is renumbered 1, 2, 3 and so on, in order.
            Me.Sheets.SetValue(0, row + counter, intValue)
            selectedValue.Add(intValue)
        Next
    End Sub
#End Region
#End Region

#Region "値の比較を行う"
    ''' <summary>
    ''' 値の比較を行う
    ''' </summary>
    ''' <remarks></remarks>
    Public Overloads Function CheckSameAddress(ByVal changeRow As Integer, ByVal address As Integer) As Boolean
        ' Returns True when address equals the number of another in-use entry in the same section
        ' as changeRow. It returns False when there is no such entry or when the system type is
        ' not handled.
        Dim returnValue As Boolean = False

        'システムタイプチェック
        Select Case Settings.SystemType
            ' TouchScreen128 shares the touch screen check, since it uses the same controller rows
            ' from 144.
            Case SystemTypes.TouchScreen,
                        SystemTypes.TouchScreen128,
                        SystemTypes.TouchScreen1Series
                '-------------------------------------------------
                'タッチスクリーン他制御（Web、大型->コンパクト）」
                '-------------------------------------------------
                returnValue = CheckSameAddressTouchScreen(changeRow, address)
            Case SystemTypes.Compliant,
                        SystemTypes.Compliant0Series,
                        SystemTypes.Compliant1Series,
                        SystemTypes.Compliant
                '-------------------------------------------------
                'Compliant」
                '-------------------------------------------------
                returnValue = CheckSameAddressCompliant(changeRow, address)
            Case SystemTypes.WebBased
                '-------------------------------------------------
                'タッチスクリーン他制御（Web、大型->コンパクト）」
                '-------------------------------------------------
                returnValue = CheckSameAddressWebBased(changeRow, address)
            Case SystemTypes.BACnet
                '-------------------------------------------------
                '「BACnet制御」
                '-------------------------------------------------
                returnValue = CheckSameAddressBACnet(changeRow, address)
            Case SystemTypes.MultiRemote
                '-------------------------------------------------
                '「マルチリモート制
                '-------------------------------------------------
                returnValue = CheckSameAddressMultiRemote(changeRow, address)
        End Select
        Return returnValue
    End Function
#Region "値の比較を行う(Touch)"
    ''' <summary>
    ''' (Touchの場合）比較をおこなう
    ''' </summary>
    ''' <param name="changeRow">変更行</param>
    ''' <param name="address">アドレス値</param>
    ''' <returns>エラー 比較結果をエラーと判断する場合  true : error その他 : noerror</returns>
    ''' <remarks></remarks>
    Private Overloads Function CheckSameAddressTouchScreen(ByVal changeRow As Integer, ByVal address As Integer) As Boolean
        ' Rows 144 to 205 belong to the controller, and every other row is treated as an
        ' intelligent server block from 206. Each branch compares only against the counted entries
        ' of one array and skips the entry at the edited row's own index, so a row never conflicts
        ' with itself.
        Dim returnValue As Boolean = False

        '変更される行の判定を行う
        If changeRow >= TouchScreenDisplayStartRow AndAlso changeRow < TouchScreenDisplayStartRowLocal Then

            'TCS-net、制御リレー、デジタルIO（128の45-70もここ）
            Dim aServerSetting As Midarel.Entity.ServerSetting = Settings.ControllerSetting
            ' rowCounter is the offset from 144: 0-11 TCS-net, 12-19 IO kits, 20-50 pulse, 51-58
            ' digital IO and 59-61 built-in IO. Digital IO entry n is at offset 51 + n, so row 197
            ' is entry 2.
            Dim rowCounter As Integer = changeRow - TouchScreenDisplayStartRow

            'タッチスクリーン128など中央装置の設定項目の数を超える行が選択された場合
            '行チェック

            If rowCounter >= 0 AndAlso rowCounter <= 11 Then

                'TCS-netの場合
                'IOKitに設定されているリレーの数（IOKitSettings)
                For counter As Integer = 0 To aServerSetting.TcsNetCount - 1
                    ' Only entries below TcsNetCount count as in use, so an equal number in an
                    ' entry beyond the count is not a conflict.
                    If counter <> rowCounter AndAlso aServerSetting.TcsNetInterface(counter).InterfaceNo = address Then
                        returnValue = True
                        Exit For
                    End If
                Next
            ElseIf rowCounter >= TouchScreenTcsNetRowSpan AndAlso rowCounter <= 19 Then

                'IOKitリレーインターフェース
                'IOKitリレーインターフェース
                For counter As Integer = 0 To Settings.SystemSetting.IOKitCount - 1
                    ' The IO kit index is rowCounter - 12, and the kit is cast to RelayInterface
                    ' to read its InterfaceNo. Example: row 158 is kit 2.
                    If counter <> (rowCounter - 12) AndAlso _
                        CType(Settings.IOKitSettings(counter), Midarel.Entity.RelayInterface).InterfaceNo = address Then
                        returnValue = True
                        Exit For
                    End If
                Next
            ElseIf rowCounter >= 51 AndAlso rowCounter <= 58 Then

                'デジタルIO
                For counter As Integer = 0 To aServerSetting.DigitalIOCount - 1
                    'デジタルIO（中央装置　45-50)
                    If counter <> (rowCounter - 51) AndAlso aServerSetting.DigitalIOInterface(counter).InterfaceNo = address Then
                        returnValue = True
                        Exit For
                    End If
                Next
            ElseIf rowCounter >= 20 AndAlso rowCounter <= 50 Then

                ' Pulse offsets 20-50 map to entry rowCounter - 20. IsTouchScreenJapan selects the
                ' built-in pulse array, mirroring the country split in SetValueTouchScreen, while
                ' PulseCount always comes from ControllerSetting.
                If Utility.SettingUtility.IsTouchScreenJapan(Settings) Then
                    'パルス（ローカル制御　17-18)　10行のみ、必ず２行
                    For counter As Integer = 0 To aServerSetting.PulseCount - 1
                        If counter <> (rowCounter - 20) AndAlso _
                            Settings.ControllerBuildInSetting.PulseInterface(counter).InterfaceNo = address Then
                            returnValue = True
                            Exit For
                        End If
                    Next
                Else
                    'パルス（ローカル制御　17-18)　10行のみ、必ず２行
                    For counter As Integer = 0 To aServerSetting.PulseCount - 1
                        If counter <> (rowCounter - 20) AndAlso _
                            aServerSetting.PulseInterface(counter).InterfaceNo = address Then
                            returnValue = True
                            Exit For
                        End If
                    Next
                End If



            Else
                'ビルトインオプション
                'デジタルIO(20-35)
                For counter As Integer = 0 To Settings.ControllerBuildInSetting.IOInterface.Length - 1
                    ' Offsets 59 to 61 (rows 203-205) are built-in IO, with its own index at
                    ' rowCounter - 59. Every entry of IOInterface is compared, not only a counted
                    ' prefix.
                    If counter <> (rowCounter - 59) AndAlso _
                        Settings.ControllerBuildInSetting.IOInterface(counter).InterfaceNo = address Then
                        returnValue = True
                        Exit For
                    End If
                Next
            End If
        Else
            ' The block index and the offset inside it come from integer division and Mod by 28.
            ' Example: row 250 gives (250 - 206) \ 28 = 1 and offset 16, which is the pulse row
            ' for entry 4 of intelligent server 1.
            Dim aServerSetting As Midarel.Entity.ServerSetting = Settings.IntelligentServerSettings((changeRow - TouchScreenDisplayStartRowLocal) \ TouchScreenAddressRowSpan)
            Dim rowCounter As Integer = (changeRow - TouchScreenDisplayStartRowLocal) Mod TouchScreenAddressRowSpan

            'タッチスクリーンの場合は、
            '中央装置の値をコピーするのは、大型小型の場合である。
            'TCS-net（12)
            If rowCounter >= 0 AndAlso rowCounter <= 11 Then

                ' The block layout is TCS-net 0-11, pulse 12-19 and digital IO 20-27, the same
                ' offsets SetValueTouchScreen uses for gateways.
                For counter As Integer = 0 To aServerSetting.TcsNetCount - 1
                    If counter <> rowCounter AndAlso aServerSetting.TcsNetInterface(counter).InterfaceNo = address Then
                        returnValue = True
                        Exit For
                    End If
                Next
                'デジタルIO(20-27)
            ElseIf rowCounter >= BACnetLocalAddressRowOffset AndAlso rowCounter <= 27 Then

                For counter As Integer = 0 To aServerSetting.DigitalIOCount - 1
                    If counter <> (rowCounter - (BACnetLocalAddressRowOffset)) AndAlso _
                        aServerSetting.DigitalIOInterface(counter).InterfaceNo = address Then
                        returnValue = True
                        Exit For
                    End If
                Next
                'パルス（12-19)
            ElseIf rowCounter >= TouchScreenTcsNetRowSpan AndAlso rowCounter <= 19 Then

                For counter As Integer = 0 To aServerSetting.PulseCount - 1
                    If counter <> (rowCounter - (TouchScreenTcsNetRowSpan)) AndAlso _
                        aServerSetting.PulseInterface(counter).InterfaceNo = address Then
                        returnValue = True
                        Exit For
                    End If
                Next
            End If
        End If

        Return returnValue
    End Function
#End Region

#Region "値の比較を行う(Compliant)"
    ''' <summary>
    ''' （Compliantの場合）比較をおこなう
    ''' </summary>
    ''' <param name="changeRow">変更行</param>
    ''' <param name="address">アドレス値</param>
    ''' <returns>エラー 比較結果をエラーと判断する場合  true : error その他 : noerror</returns>
    ''' <remarks></remarks>
    Private Overloads Function CheckSameAddressCompliant(ByVal changeRow As Integer, ByVal address As Integer) As Boolean
        ' Only pulse and digital IO are checked. Offsets 0-1 (the TCS-net rows set to 1 and 2) and
        ' rows before 430, which give a negative offset, return False.
        Dim returnValue As Boolean = False
        Dim aServerSetting As Midarel.Entity.ServerSetting = Settings.CompliantSetting
        ' Example: row 437 gives offset 7, which is digital IO entry 1.
        Dim rowCounter As Integer = changeRow - CompliantDisplayStartRow

        'パルス

        If rowCounter >= 2 AndAlso rowCounter <= 5 Then
            'パルス最大4
            For counter As Integer = 0 To aServerSetting.PulseCount - 1
                If counter <> (rowCounter - 2) AndAlso aServerSetting.PulseInterface(counter).InterfaceNo = address Then
                    returnValue = True
                    Exit For
                End If
            Next
            'デジタルIO
        ElseIf rowCounter >= 6 Then
            'デジタルIO最大4
            For counter As Integer = 0 To aServerSetting.DigitalIOCount - 1
                ' Every offset from 6 upward is read as digital IO, with no upper bound.
                If counter <> (rowCounter - 6) AndAlso aServerSetting.DigitalIOInterface(counter).InterfaceNo = address Then
                    returnValue = True
                    Exit For
                End If
            Next
        End If
        Return returnValue
    End Function
#End Region

#Region "値の比較を行う(Web)"
    ''' <summary>
    ''' （Webの場合）比較をおこなう
    ''' </summary>
    ''' <param name="changeRow">変更行</param>
    ''' <param name="address">アドレス値</param>
    ''' <returns>エラー 比較結果をエラーと判断する場合  true : error その他 : noerror</returns>
    ''' <remarks></remarks>
    Private Overloads Function CheckSameAddressWebBased(ByVal changeRow As Integer, ByVal address As Integer) As Boolean
        Dim returnValue As Boolean = False

        '------------------------------------------------
        '　TCS-net	0-7 (ｻｰﾊﾞｰNo.0)
        '　DIO		8-11
        '　ﾊﾟﾙｽ	    12-15
        '　TCS-net	16-23 (ｻｰﾊﾞｰNo.1)
        '　DIO		24-27
        '　ﾊﾟﾙｽ	    28-31

        Dim aServerSetting As Midarel.Entity.ServerSetting = Settings.ServerSettings(changeRow \ WebBasedAddressRowSpan)
        ' The server index is changeRow \ 16 and the offset is changeRow Mod 16, and offsets 12-15
        ' fall through to the pulse branch. Example: row 27 is server 1, offset 11, digital IO
        ' entry 3.
        Dim rowCounter As Integer = changeRow Mod WebBasedAddressRowSpan

        '行チェック　０－７？
        If rowCounter >= 0 AndAlso rowCounter <= 7 Then

            'TCS-netの場合
            'IOKitに設定されているリレーの数（IOKitSettings)
            For counter As Integer = 0 To aServerSetting.TcsNetCount - 1
                If counter <> rowCounter AndAlso aServerSetting.TcsNetInterface(counter).InterfaceNo = address Then
                    returnValue = True
                    Exit For
                End If
            Next
        ElseIf rowCounter >= TouchScreenDigitalIORowSpan AndAlso rowCounter <= 11 Then

            'デジタルIO
            For counter As Integer = 0 To aServerSetting.DigitalIOCount - 1
                'デジタルIO（8-11) 行番号処理は修正
                If counter <> (rowCounter - (TouchScreenDigitalIORowSpan)) AndAlso aServerSetting.DigitalIOInterface(counter).InterfaceNo = address Then
                    returnValue = True
                    Exit For
                End If
            Next
        Else

            'パルス
            For counter As Integer = 0 To aServerSetting.PulseCount - 1
                'パルス（12-15) 行番号処理は修正
                If counter <> (rowCounter - (TouchScreenTcsNetRowSpan)) AndAlso aServerSetting.PulseInterface(counter).InterfaceNo = address Then
                    ' The pulse entry index is rowCounter - 12, so offset 13 is compared against
                    ' every counted pulse entry except entry 1.
                    returnValue = True
                    Exit For
                End If
            Next
        End If
        Return returnValue
    End Function
#End Region


#Region "値の比較を行う(BACnet)"
    ''' <summary>
    ''' （BACnetの場合）比較をおこなう
    ''' </summary>
    ''' <param name="changeRow">変更行</param>
    ''' <param name="address">アドレス値</param>
    ''' <returns>エラー 比較結果をエラーと判断する場合  true : error その他 : noerror</returns>
    ''' <remarks></remarks>
    Private Overloads Function CheckSameAddressBACnet(ByVal changeRow As Integer, ByVal address As Integer) As Boolean
        Dim returnValue As Boolean = False

        ' This uses the same ServerType split as the other BACnet methods.
        Select Case Settings.ServerType

            Case ServerTypes.Lsv10bn11
                '------------------------------------------------
                'index  機能
                'TCS-net	0-11
                'DIO		20-23
                '-------------------------------------------------

                'BACnetで制御するパルス、デジタルＩＯは別で設定をする
                'ServerSetting = ControllerSetting
                Dim aServerSetting As Midarel.Entity.ServerSetting = Settings.ServerSettings(1)

                ' Mod by BACnetLocalDisplayStartRow (206) leaves changeRow - 206 unchanged for
                ' rows 206-411. Example: row 228 gives offset 22, digital IO entry 2. Offsets
                ' 12-19, offsets above 23 and negative offsets from rows below 206 all return
                ' False.
                Dim rowCounter As Integer = (changeRow - BACnetLocalDisplayStartRow) Mod BACnetLocalDisplayStartRow

                '行チェック　０－１１？
                If rowCounter >= 0 AndAlso rowCounter <= 11 Then

                    'TCS-netの場合
                    'IOKitに設定されているリレーの数（IOKitSettings)
                    For counter As Integer = 0 To aServerSetting.TcsNetCount - 1
                        If counter <> rowCounter AndAlso aServerSetting.TcsNetInterface(counter).InterfaceNo = address Then
                            returnValue = True
                            Exit For
                        End If
                    Next

                ElseIf rowCounter >= TouchScreenTcsNetRowSpan AndAlso rowCounter <= 19 Then
                    '処理なし

                ElseIf rowCounter >= BACnetLocalAddressRowOffset AndAlso rowCounter <= 23 Then

                    'デジタルIO
                    For counter As Integer = 0 To aServerSetting.DigitalIOCount - 1
                        'デジタルIO（20-23)
                        If counter <> (rowCounter - BACnetLocalAddressRowOffset) AndAlso aServerSetting.DigitalIOInterface(counter).InterfaceNo = address Then
                            returnValue = True
                            Exit For
                        End If
                    Next
                End If
            Case Else
                ' Other server types use 16-row blocks. Offsets 12-15 (pulse) match neither branch
                ' and return False, in line with the pulse rows that ChangeRelayHiddenBACnet
                ' always hides.
                Dim aServerSetting As Midarel.Entity.ServerSetting = Settings.ServerSettings(changeRow \ BACnetAddressRowSpan)
                Dim rowCounter As Integer = changeRow Mod BACnetAddressRowSpan

                If rowCounter >= 0 AndAlso rowCounter <= 7 Then
                    'TCS-netの場合
                    'IOKitに設定されているリレーの数（IOKitSettings)
                    For counter As Integer = 0 To aServerSetting.TcsNetCount - 1
                        If counter <> rowCounter AndAlso aServerSetting.TcsNetInterface(counter).InterfaceNo = address Then
                            returnValue = True
                            Exit For
                        End If
                    Next
                ElseIf rowCounter >= TouchScreenDigitalIORowSpan AndAlso rowCounter <= 11 Then
                    'デジタルIO
                    For counter As Integer = 0 To aServerSetting.DigitalIOCount - 1
                        'デジタルIO（8-11)
                        If counter <> (rowCounter - TouchScreenDigitalIORowSpan) AndAlso _
                            aServerSetting.DigitalIOInterface(counter).InterfaceNo = address Then
                            returnValue = True
                            Exit For
                        End If
                    Next
                End If
        End Select

        Return returnValue
    End Function
#End Region

#Region "値の比較を行う(マルチリモート制御)"
    ''' <summary>
    ''' （マルチリモート制御の場合）比較をおこなう
    ''' </summary>
    ''' <param name="changeRow">変更行</param>
    ''' <param name="address">アドレス値</param>
    ''' <returns>エラー 比較結果をエラーと判断する場合  true : error その他 : noerror</returns>
    ''' <remarks></remarks>
    Private Overloads Function CheckSameAddressMultiRemote(ByVal changeRow As Integer, ByVal address As Integer) As Boolean
        Dim returnValue As Boolean = False
        '------------------------------------------------
        'index  機能
        'TCS-net	0-11
        '-------------------------------------------------

        'BACnetで制御するパルス、デジタルＩＯは別で設定をする
        'ServerSetting = ControllerSetting
        Dim aServerSetting As Midarel.Entity.ServerSetting = Settings.ServerSettings(1)

        ' Offsets repeat every 28 rows from 206, but every block compares against
        ' ServerSettings(1). Only offsets 0-11 are checked, and a row below 206 gives a negative
        ' offset and returns False. Example: row 210 gives offset 4.
        Dim rowCounter As Integer = (changeRow - MultiRemoteDisplayStartRow) Mod MultiRemoteAddressRowSpan

        '行チェック　０－１１？
        If rowCounter >= 0 AndAlso rowCounter <= 11 Then

            'TCS-netの場合
            'IOKitに設定されているリレーの数（IOKitSettings)
            For counter As Integer = 0 To aServerSetting.TcsNetCount - 1
                ' Looks for the first counted TCS-net entry, other than the edited one, that has
                ' the same number.
                If counter <> rowCounter AndAlso aServerSetting.TcsNetInterface(counter).InterfaceNo = address Then
                    returnValue = True
                    Exit For
                End If
            Next
        End If

        Return returnValue
    End Function
#End Region

#End Region
End Class
End Namespace
