' Lays out the server settings sheet: which rows and columns show for the current system type, and
' how each ServerSetting is written into its own row. ChangeSettingHidden first calls HiddenAll
' and then calls one branch method that unhides rows and enables or disables cells. SetValue reads
' GetStartRowPosition to find the first row and tags each row with its ServerSetting. SetName
' copies row header captions back into the settings as MasterName, and SetIPAddress fills fixed
' addresses from the controller number. The type-specific row numbers in GetStartRowPosition,
' SetName and the hiding methods must stay consistent with each other.
Imports GrapeCity.Win.ElTabelleSheet
Imports Midarel.SFC.UI.Forms.Control
Imports Midarel.SFC.Utility

Namespace Sheets
    ''' <summary>
    ''' サーバー設定シート
    ''' </summary>
    Public Class ServerSheets
        Inherits AbstractSheets

#Region "定数"
        '非表示対象のコラム
        Private Const ServerDisplayRow As Integer = 0           'サーバー表示行
        Private Const GatewayDisplayStartRow As Integer = 1     'ゲートウェイー表示開始行
        Private Const GatewayDisplayEndRow As Integer = 8       'ゲートウェイー表示終了行
        Private Const TouchScreenDisplayRow As Integer = 9      'タッチスクリーン表示行
        Private Const LocalServerDisplayStartRow As Integer = 10   'CT Tool表示開始行
        Private Const LocalServerDisplayEndRow As Integer = 13     'CT Tool表示終了行

        ''' <summary>
        ''' Column and row indexes below are zero-based sheet positions; several constants share a
        ''' value, so columns 4, 5 and 6 are reached under different names depending on the system
        ''' type.
        ''' </summary>
        Private Const TouchScreenHiddenCol As Integer = 0       '非表示対象のコラム(タッチスクリーンのみ)
        Private Const TouchScreen0SeriesHiddenCol As Integer = 5  'タッチ0系の非表示列
        Private Const TouchScreen0SeriesDisabledCol1 As Integer = 4   'タッチ0シリーズの非活性1列
        Private Const TouchScreen0SeriesDisabledCol2 As Integer = 5   'タッチ0シリーズの非活性2列
        Private Const TouchScreen0SeriesDisabledCol3 As Integer = 6   'タッチ0シリーズの非活性3列
        Private Const TouchScreen0SeriesEnabledCol1 As Integer = 5   'タッチ0シリーズの活性1列
        Private Const TouchScreen0SeriesEnabledCol2 As Integer = 6   'タッチ0シリーズの活性2列
        Private Const CompliantDisplayRow As Integer = 14        '非表示対象のコラム(CT Toolのみ)
        Private Const CompliantHiddenCol1 As Integer = 0   'CT Toolの非表示
        Private Const CompliantHiddenCol2 As Integer = 4   'CT Toolの非表示
        Private Const BACnetHiddenCol1 As Integer = 0   'BACnetの非表示
        Private Const BACnetHiddenCol2 As Integer = 6   'BACnetの非表示
        Private Const BACnetHiddenCol3 As Integer = 5   'BACnetの非表示
        Private Const ChillerRemoteDisplayRow As Integer = 1   'チラーリモートの表示行
#End Region

#Region "フィールド"
        ''' <summary>
        ''' Columns hidden for ChillerRemote; MultiRemote hides the same set except column 4.
        ''' </summary>
        Private ReadOnly ChillerRemoteHiddenCols As Integer() = New Integer() {0, 4, 5, 6}
        Private ReadOnly MultiRemoteHiddenCols As Integer() = New Integer() {0, 5, 6}
#End Region

        ''' <summary>
        ''' コンストラクタ
        ''' </summary>
        ''' <param name="sheets">シート</param>
        ''' <param name="settings">設定</param>
        Public Sub New(sheets As SettingSheet, settings As Midarel.Entity.Settings)
            MyBase.New(sheets, settings)
        End Sub

        ''' <summary>
        ''' 文字列をIPアドレス入力用データに変換し、シートに設定する
        ''' </summary>
        ''' <param name="column">列</param>
        ''' <param name="row">行</param>
        ''' <param name="address">IPアドレス</param>
        Private Sub AddressToInputData(column As Integer, row As Integer, address As String)
            ' When the checked address is null or empty, the cell text is set to the placeholder
            ' instead of a value.
            Dim cellAddress As String = StringUtility.CheckAddressString(address)

            If Not String.IsNullOrEmpty(cellAddress) Then
                Me.Sheets.SetValue(column, row, cellAddress)
            Else
                ' Text is assigned directly here, while a usable address goes through SetValue.
                Me.Sheets(column, row).Text = "_._._._"
            End If

        End Sub

        ''' <summary>
        ''' 設定に応じて該当のテーブルを表示する
        ''' </summary>
        Public Sub ChangeSettingHidden()
            Try
                ' BeginOperation is paired with EndOperation in the Finally block, so the pair is
                ' closed even if a branch throws.
                Me.Sheets.BeginOperation()
                ' Each branch below only unhides rows, hides columns or toggles Enabled, so it
                ' builds on whatever HiddenAll leaves.
                Me.HiddenAll()

                ' There is no Case Else, so any other system type gets only the HiddenAll result.
                Select Case Me.Settings.SystemType
                    'タッチスクリーン
                    Case SystemTypes.TouchScreen0Series, SystemTypes.TouchScreen1Series, SystemTypes.TouchScreen128
                        Call Me.ChangeSettingHiddenTouchScreen()
                    'CT Tool
                    Case SystemTypes.Compliant, SystemTypes.Compliant0Series, SystemTypes.Compliant1Series
                        Call Me.ChangeSettingHiddenCompliant()
                    'WebBased特殊処理
                    Case SystemTypes.WebBased
                        Call Me.ChangeSettingHiddenWebBased()
                    Case SystemTypes.BACnet
                        Call Me.ChangeSettingHiddenBACnet()
                    Case SystemTypes.ChillerRemote
                        Call Me.ChangeSettingHiddenChillerRemote()
                    Case SystemTypes.MultiRemote
                        Call Me.ChangeSettingHiddenMultiRemote()
                End Select
            Finally
                Me.Sheets.EndOperation()
            End Try
        End Sub

        ''' <summary>
        ''' 名前を設定する
        ''' </summary>
        Public Sub SetName()

            Select Case Me.Settings.SystemType
                Case SystemTypes.TouchScreen0Series
                    'タッチスクリーン
                    Me.Settings.ControllerSetting.MasterName = Me.Sheets.RowHeaders(0, TouchScreenDisplayRow).Caption
                    For count As Integer = 0 To Me.Settings.IntelligentServerSettings.Length - 1
                        ' TouchScreen0Series names its intelligent servers from the rows after the
                        ' touch screen row: index 0 reads row 10, index 1 reads row 11, and so on.
                        Me.Settings.IntelligentServerSettings(count).MasterName = Me.Sheets.RowHeaders(0, TouchScreenDisplayRow + count + 1).Caption
                    Next
                Case SystemTypes.TouchScreen1Series, SystemTypes.TouchScreen128
                    'タッチスクリーン
                    Me.Settings.ControllerSetting.MasterName = Me.Sheets.RowHeaders(0, TouchScreenDisplayRow).Caption
                Case SystemTypes.Compliant, SystemTypes.Compliant0Series, SystemTypes.Compliant1Series
                    'CT Tool
                    Me.Settings.CompliantSetting.MasterName = Me.Sheets.RowHeaders(0, CompliantDisplayRow).Caption
                Case SystemTypes.WebBased
                    ' For these types the settings start at row 0, matching GetStartRowPosition,
                    ' so ServerSettings(n) takes its name from row n.
                    For count As Integer = 0 To Me.Settings.ServerSettings.Count - 1
                        Me.Settings.ServerSettings(count).MasterName = Me.Sheets.RowHeaders(0, count).Caption
                    Next
                Case SystemTypes.BACnet
                    For count As Integer = 0 To Me.Settings.ServerSettings.Count - 1
                        Me.Settings.ServerSettings(count).MasterName = Me.Sheets.RowHeaders(0, count).Caption
                    Next
                Case SystemTypes.ChillerRemote
                    For count As Integer = 0 To Me.Settings.ServerSettings.Count - 1
                        Me.Settings.ServerSettings(count).MasterName = Me.Sheets.RowHeaders(0, count).Caption
                    Next
                Case SystemTypes.MultiRemote
                    For count As Integer = 0 To Me.Settings.ServerSettings.Count - 1
                        Me.Settings.ServerSettings(count).MasterName = Me.Sheets.RowHeaders(0, count).Caption
                    Next
            End Select
        End Sub

        ''' <summary>
        ''' IPアドレス、サブネットマスクを、コントローラーNoなどから求める
        ''' </summary>
        Public Sub SetIPAddress()
            ' Only touch screen systems get addresses here; for other types the settings are left
            ' unchanged.
            If SettingUtility.IsTouchScreen(Me.Settings) Then
                ' The CT variant keeps its own controller address; ChangeSettingHiddenTouchScreen
                ' enables columns 1 to 3 on the touch screen row for it instead.
                If Not SettingUtility.IsTouchScreenCT(Me.Settings) Then
                    'FCコントローラ
                    Me.Settings.ControllerSetting.IPAddress = String.Format("192.168.2.{0}", 69 + Me.Settings.SystemSetting.ControllerNo - 1)
                    Me.Settings.ControllerSetting.SubnetMask = "255.255.255.0"
                End If

                For ct As Integer = 0 To Me.Settings.SystemSetting.GatewayCount - 1
                    Me.Settings.IntelligentServerSettings(ct).IPAddress = String.Format("192.168.2.{0}", 100 + ct + (Me.Settings.SystemSetting.ControllerNo - 1) * LocalServerDisplayStartRow)
                    Me.Settings.IntelligentServerSettings(ct).SubnetMask = "255.255.255.0"
                Next

                'IOKitインターフェイス
                For ioKitCount As Integer = 0 To Me.Settings.SystemSetting.IOKitCount - 1
                    Me.Settings.IOKitSettings(ioKitCount).IPAddress = String.Format("192.168.2.{0}", 93 + Me.Settings.SystemSetting.ControllerNo - 1)
                    Me.Settings.IOKitSettings(ioKitCount).SubnetMask = "255.255.255.0"
                Next
            End If
        End Sub

        ''' <summary>
        ''' 値を設定する
        ''' </summary>
        Public Overrides Sub SetValue()
            Try
                Me.Sheets.BeginOperation()

                With Me.Sheets
                    ' The loop bounds are evaluated once. With a touch screen start row of 9 and
                    ' three server settings, rows 9, 10 and 11 are filled.
                    For rowCount As Integer = Me.GetStartRowPosition To Me.GetStartRowPosition() + Me.Settings.ServerSettings.Count - 1
                        ' Settings beyond the sheet's last row are skipped rather than raising an
                        ' out-of-range error.
                        If rowCount > Me.Sheets.MaxRows - 1 Then
                            'シートの最大行数を超えた場合は設定不可能のため、処理を終了する
                            Exit For
                        End If

                        Dim sheetRow As Row = .Rows(rowCount)
                        ' The setting index is the row minus the start row, so row 10 with start 9
                        ' uses ServerSettings(1).
                        Dim serverSetting As Midarel.Entity.ServerSetting = Me.Settings.ServerSettings(rowCount - Me.GetStartRowPosition)

                        'タグに対応する設定を紐づける
                        sheetRow.Tag = serverSetting

                        'サーバー名を設定する
                        Me.Sheets.SetValue(0, rowCount, serverSetting.Name)

                        'IPアドレスを設定する
                        Me.AddressToInputData(1, rowCount, serverSetting.IPAddress)

                        'サブネットマスクを設定する
                        Me.AddressToInputData(2, rowCount, serverSetting.SubnetMask)

                        'デフォルトゲートウェイを設定する
                        Me.AddressToInputData(3, rowCount, serverSetting.DefaultGateway)

                        ' Column 4's value and limits depend on the system type; columns 5 and 6
                        ' are written the same way for all types afterwards.
                        Select Case Me.Settings.SystemType
                            'タッチスクリーン
                            Case SystemTypes.TouchScreen1Series, SystemTypes.TouchScreen128
                                'タッチスクリーンの場合、リレースレーブボード
                                '接点入出力基板、パルス入力基板数は固定値
                                If Me.Settings.SystemType = SystemTypes.TouchScreen128 Then
                                    '２固定
                                    Me.Sheets.SetValue(4, rowCount, 2)
                                    Me.SetMaxValue(5, 4)
                                    Me.SetMaxValue(6, 4)
                                Else
                                    'FC型はスレーブが増えることがある
                                    Me.Sheets.SetValue(4, rowCount, serverSetting.TcsNetCount)
                                End If
                                ' Both touch screen types get a minimum of 1 in column 4, whether
                                ' the value is fixed at 2 or taken from TcsNetCount.
                                Me.SetMinValue(4, rowCount, 1)
                            ' Compliant types always show 2 in column 4 and set no limits.
                            Case SystemTypes.Compliant, SystemTypes.Compliant0Series, SystemTypes.Compliant1Series
                                Me.Sheets.SetValue(4, rowCount, 2)
                            Case SystemTypes.BACnet
                                ' Only the Lsv6e server type gets the upper bound of 12 and the
                                ' number format; other BACnet servers keep only the minimum of 1.
                                If Me.Settings.ServerType = ServerTypes.Lsv6e Then
                                    Me.SetMaxValue(4, rowCount, 12)
                                    Me.SetNumberFormat(4, rowCount, 2, 1)
                                    Me.Sheets.SetValue(4, rowCount, serverSetting.TcsNetCount)
                                    Me.SetMinValue(4, rowCount, 1)

                                Else
                                    Me.Sheets.SetValue(4, rowCount, serverSetting.TcsNetCount)
                                    Me.SetMinValue(4, rowCount, 1)
                                End If
                            ' MultiRemote uses the same bounds and format as BACnet on Lsv6e.
                            Case SystemTypes.MultiRemote
                                Me.SetMaxValue(4, rowCount, 12)
                                Me.SetNumberFormat(4, rowCount, 2, 1)
                                Me.Sheets.SetValue(4, rowCount, serverSetting.TcsNetCount)
                                Me.SetMinValue(4, rowCount, 1)
                            ' ChillerRemote and the remaining types write TcsNetCount with no
                            ' limits.
                            Case Else
                                Me.Sheets.SetValue(4, rowCount, serverSetting.TcsNetCount)
                        End Select

                        'デジタル数、パルス入力数を設定する
                        Me.Sheets.SetValue(5, rowCount, serverSetting.DigitalIOCount)
                        Me.Sheets.SetValue(6, rowCount, serverSetting.PulseCount)

                    Next

                End With

            Catch ex As Exception
                ' Rethrows with the original stack trace; the Finally block still closes the
                ' operation.
                Throw
            Finally
                Me.Sheets.EndOperation()
            End Try
        End Sub

        ''' <summary>
        ''' WebBased表示用の設定を行う
        ''' </summary>
        Private Sub ChangeSettingHiddenWebBased()

            ' Starts as True, meaning the web server count cells in row 0 stay editable.
            Dim flag As Boolean = True

            '入力不可
            If Me.Settings.SystemSetting.IntegrationServer <> Permissions.NotAllowed Then
                'WEBサーバー設定不可
                flag = False
                ' The reset writes are made between Reentrant False and True, so further writes
                ' here should stay inside that pair.
                Me.Sheets.Reentrant = False
                ' When an integration server is permitted, the web server counts are forced to 0
                ' both in the settings and in row 0, columns 4 to 6, so the two stay in step.
                Me.Settings.WebServerSetting.TcsNetCount = 0
                Me.Settings.WebServerSetting.DigitalIOCount = 0
                Me.Settings.WebServerSetting.PulseCount = 0

                Me.Sheets.SetValue(4, 0, 0)
                Me.Sheets.SetValue(5, 0, 0)
                Me.Sheets.SetValue(6, 0, 0)
                Me.Sheets.Reentrant = True
            End If

            ' The same flag drives all three cells, so they are either all editable or all locked.
            Me.Sheets(4, 0).Enabled = flag
            Me.Sheets(5, 0).Enabled = flag
            Me.Sheets(6, 0).Enabled = flag

            'WEBサーバー表示
            Me.Sheets.Rows(0).Hidden = False

            'ゲートウェイー数に応じて非表示コントロール設定
            For count As Integer = GatewayDisplayStartRow To GatewayDisplayEndRow

                ' Reset for each row, so a row is hidden unless the test below clears the flag.
                flag = True

                '入力不可
                If count - 1 < Me.Settings.SystemSetting.GatewayCount _
                 AndAlso Me.Settings.SystemSetting.IntegrationServer <> Permissions.NotAllowed Then
                    'ゲートウェイー
                    flag = False
                End If

                Me.Sheets.Rows(count).Hidden = flag
            Next

        End Sub

        ''' <summary>
        ''' タッチスクリーン表示用の設定を行う
        ''' </summary>
        Private Sub ChangeSettingHiddenTouchScreen()

            'タッチスクリーン表示
            Me.Sheets.Rows(TouchScreenDisplayRow).Hidden = False
            ' Only the 0 series shows its local server rows, one per gateway: GatewayCount 2
            ' unhides rows 10 and 11.
            If Me.Settings.SystemType = SystemTypes.TouchScreen0Series Then
                'タッチスクリーンCT表示
                For count As Integer = 0 To Me.Settings.SystemSetting.GatewayCount - 1
                    Me.Sheets.Rows(count + LocalServerDisplayStartRow).Hidden = False
                Next

                ' The CountryType Other branch hides column 5 and locks column 4 on the touch
                ' screen row; other countries instead enable columns 5 and 6 on rows 10 to 13 and
                ' lock columns 4 to 6 on row 9.
                If Me.Settings.CountryType = CountryTypes.Other Then
                    '旧バージョンの下位互換
                    Me.Sheets.Columns(TouchScreen0SeriesHiddenCol).Hidden = True
                    '選択不可
                    Me.Sheets(TouchScreen0SeriesDisabledCol1, TouchScreenDisplayRow).Enabled = False

                Else
                    ' This covers all four local server rows, including ones still hidden because
                    ' there are fewer gateways.
                    For count As Integer = LocalServerDisplayStartRow To LocalServerDisplayEndRow
                        '選択可性
                        Me.Sheets(TouchScreen0SeriesEnabledCol1, count).Enabled = True
                        Me.Sheets(TouchScreen0SeriesEnabledCol2, count).Enabled = True
                    Next
                    '０系の非表示列を選択不可
                    Me.Sheets(TouchScreen0SeriesDisabledCol1, TouchScreenDisplayRow).Enabled = False
                    Me.Sheets(TouchScreen0SeriesDisabledCol2, TouchScreenDisplayRow).Enabled = False
                    Me.Sheets(TouchScreen0SeriesDisabledCol3, TouchScreenDisplayRow).Enabled = False
                End If

            End If

            'タッチスクリーン非表示
            Me.Sheets.Columns(TouchScreenHiddenCol).Hidden = True

            '特殊処理
            If (Me.Settings.CountryType = CountryTypes.Other AndAlso Me.Settings.SystemType = SystemTypes.TouchScreen0Series) Then
                'タッチ0系の制約の考慮
                Me.SetMaxValue(6, 9, 31)
            End If

            ' Columns 1 to 3 on the touch screen row are enabled only for the CT variant;
            ' otherwise SetIPAddress supplies them.
            If SettingUtility.IsTouchScreenCT(Me.Settings) Then
                'IPアドレス、サブネットマスク、デフォルトゲートウェイを入力可
                Me.Sheets(1, TouchScreenDisplayRow).Enabled = True
                Me.Sheets(2, TouchScreenDisplayRow).Enabled = True
                Me.Sheets(3, TouchScreenDisplayRow).Enabled = True

            End If

            'リレースレーブボード
            Me.Sheets.Columns(CompliantHiddenCol2).Hidden = Me.GetSystemDefault.HideNumberOfRelayInterface

        End Sub

        ''' <summary>
        ''' CT Tool表示用の設定
        ''' </summary>
        Private Sub ChangeSettingHiddenCompliant()
            'ComplianｔCheck
            Me.Sheets.Rows(CompliantDisplayRow).Hidden = False
            ' Column 0 and column 4 are hidden; only row 14 is unhidden.
            Me.Sheets.Columns(CompliantHiddenCol1).Hidden = True
            Me.Sheets.Columns(CompliantHiddenCol2).Hidden = True
        End Sub

        ''' <summary>
        ''' BACnet表示用の設定
        ''' </summary>
        Private Sub ChangeSettingHiddenBACnet()
            'WEBサーバー非表示
            Me.Sheets.Rows(ServerDisplayRow).Hidden = True

            'ゲートウェイー数に応じて非表示コントロール設定
            For count As Integer = GatewayDisplayStartRow To GatewayDisplayEndRow
                ' Unlike WebBased, a gateway row shows whenever its index is below GatewayCount,
                ' with no integration server check.
                Dim flag As Boolean = True

                '入力不可
                If count - 1 < Me.Settings.SystemSetting.GatewayCount Then
                    'ゲートウェイー
                    flag = False
                End If

                Me.Sheets.Rows(count).Hidden = flag
            Next
            ' Columns 0 and 6 are always hidden for BACnet; column 5 stays visible only for
            ' CountryType Other.
            Me.Sheets.Columns(BACnetHiddenCol1).Hidden = True
            Me.Sheets.Columns(BACnetHiddenCol2).Hidden = True
            If Me.Settings.CountryType <> CountryTypes.Other Then
                Me.Sheets.Columns(BACnetHiddenCol3).Hidden = True
            End If
            ' Lsv4e also hides column 4.
            If Me.Settings.ServerType = ServerTypes.Lsv4e Then
                Me.Sheets.Columns(CompliantHiddenCol2).Hidden = True
            End If
        End Sub

        ''' <summary>
        ''' チラーリモート設定用の設定
        ''' </summary>
        Private Sub ChangeSettingHiddenChillerRemote()
            ' Row 1 is unhidden, the same row as the first gateway row in the WebBased and BACnet
            ' layouts.
            Me.Sheets.Rows(ChillerRemoteDisplayRow).Hidden = False
            For Each col As Integer In Me.ChillerRemoteHiddenCols
                Me.Sheets.Columns(col).Hidden = True
            Next
        End Sub

        ''' <summary>
        ''' マルチリモート制御盤用の設定
        ''' </summary>
        Private Sub ChangeSettingHiddenMultiRemote()
            ' Same row as ChillerRemote, but column 4 is left visible.
            Me.Sheets.Rows(ChillerRemoteDisplayRow).Hidden = False
            For Each col As Integer In Me.MultiRemoteHiddenCols
                Me.Sheets.Columns(col).Hidden = True
            Next
        End Sub


        ''' <summary>
        ''' 開始行位置を返す
        ''' </summary>
        ''' <returns>開始行位置</returns>
        Public Function GetStartRowPosition() As Integer
            Dim startRowPosition As Integer

            ' This must match the rows that SetName reads: 9 for touch screen, 14 for Compliant,
            ' and 0 for every other type.
            Select Case Me.Settings.SystemType
                Case SystemTypes.TouchScreen1Series, SystemTypes.TouchScreen128, SystemTypes.TouchScreen0Series
                    'タッチスクリーン
                    startRowPosition = TouchScreenDisplayRow
                Case SystemTypes.Compliant, SystemTypes.Compliant0Series, SystemTypes.Compliant1Series
                    'CT Tool
                    startRowPosition = CompliantDisplayRow
                Case SystemTypes.WebBased
                    startRowPosition = 0
                Case SystemTypes.BACnet
                    startRowPosition = 0
                Case SystemTypes.ChillerRemote
                    startRowPosition = 0
                Case SystemTypes.MultiRemote
                    startRowPosition = 0
                ' Unlisted types also start at row 0, so SetValue fills from the top of the sheet
                ' for them.
                Case Else
                    startRowPosition = 0
            End Select

            Return startRowPosition
        End Function
    End Class
End Namespace
