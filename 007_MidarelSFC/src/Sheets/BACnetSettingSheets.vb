' Binds the BACnet communication part of a Settings model to column 2 of a setting sheet. Each
' BACnetSettingRows member serves both as the sheet row index and, by its name, as the
' BACnetSetting property read or written through ReflectionUtils. SetValue fills the sheet from
' Settings, and SetSettings writes visible rows back with type conversion. SetSecretMode shows or
' hides rows per server type, and CheckChangedValue ties the enabled state of row 7 to the choice
' in row 6. InitializeBACnetSetting replaces Settings.BACnetSetting with a new entity holding
' defaults for the current server type.
Imports Midarel.SFC.UI.Forms.Control
Imports VALRIVIA.Framework.UI.Forms.Control
Imports VALRIVIA.Framework.Common
Imports VALRIVIA.Framework.Util
Imports VALRIVIA.Framework.Attribute

Imports GrapeCity.Win.ElTabelleSheet


Namespace Sheets
''' <summary>
''' BACNet通信設定シート
''' </summary>
''' <remarks></remarks>
Public Class BACnetSettingSheets
    Inherits AbstractSheets

#Region "Const"

    ''' <summary>
    '''  通信ポートのデフォルト値
    ''' </summary>
    ''' <remarks></remarks>
    Private Const DefaultListeningPort As Integer = 47808

    ''' <summary>
    ''' ブロードキャストポートのデフォルト値
    ''' </summary>
    ''' <remarks></remarks>
    Private Const DefaultBroadcastPort As Integer = 47808

#End Region

#Region "Constructor"

    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <param name="sheets">対象シート</param>
    ''' <param name="settings">隠蔽対象モデル</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal sheets As SettingSheet, ByVal settings As Midarel.Entity.Settings)
        MyBase.New(sheets, settings)
    End Sub

#End Region

#Region "Public method"

    ''' <summary>
    ''' シートに値の設定
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub SetValue()
        Try
            ' BeginOperation is paired with EndOperation in the Finally block, so the closing call
            ' runs even if a reflection read throws partway through the loop.
            BeginOperation()
            ' The enum value is passed as the row and its name as the property, so the enum and
            ' the BACnetSetting property names must stay aligned.
            For Each rows As BACnetSettingRows In [Enum].GetValues(GetType(BACnetSettingRows))
                Sheets.SetValue(2, rows, ReflectionUtils.GetPropertyValue(rows.ToString, Settings.BACnetSetting))
            Next
            ' Rows 4 and 5 are written again after the loop, this time with SetText, so the two
            ' address strings end up as the cell text over whatever the loop stored there.
            Sheets.SetText(2, 4, Settings.BACnetSetting.CovUnicastAddress)
            Sheets.SetText(2, 5, Settings.BACnetSetting.DefaultRouter)

        Finally
            EndOperation()
        End Try
    End Sub

    ''' <summary>
    ''' サーバー種類ごとの隠蔽処理
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub SetSecretMode(ByVal isSecret As Boolean)
        Try
            ' The Finally block pairs BeginUpdate with EndUpdate, so the many row visibility
            ' changes are batched and updating is always closed again.
            Sheets.BeginUpdate()
            ' Any server type not listed below leaves every row's visibility unchanged.
            Select Case Settings.ServerType
                ' For these types, isSecret True shows the listed rows and False hides them, while
                ' rows 6 to 8 are hidden whatever the flag.
                Case ServerTypes.Stbn10, ServerTypes.Stbn10e, ServerTypes.Stbn10ul _
                    , ServerTypes.Lsv6e, ServerTypes.Lsv4e
                    '常に表示するもの以外をすべて隠す
                    Sheets.Rows(0).Hidden = Not isSecret
                    Sheets.Rows(1).Hidden = Not isSecret
                    Sheets.Rows(2).Hidden = Not isSecret
                    Sheets.Rows(3).Hidden = Not isSecret
                    Sheets.Rows(4).Hidden = Not isSecret
                    Sheets.Rows(5).Hidden = Not isSecret
                    Sheets.Rows(9).Hidden = Not isSecret
                    Sheets.Rows(10).Hidden = Not isSecret
                    Sheets.Rows(26).Hidden = Not isSecret


                    ' 隠したいもの
                    Sheets.Rows(8).Hidden = True
                    Sheets.Rows(6).Hidden = True
                    Sheets.Rows(7).Hidden = True

                    ' For these three types, row 27 also follows the flag, and rows 0 and 1 become
                    ' hidden even in secret mode. The merged block is then rebuilt to end at 5
                    ' instead of 7.
                    If (Settings.ServerType = ServerTypes.Stbn10e) OrElse _
                         (Settings.ServerType = ServerTypes.Stbn10ul) OrElse _
                         (Settings.ServerType = ServerTypes.Lsv6e) Then
                        Sheets.Rows(27).Hidden = Not isSecret
                        Sheets.Rows(0).Hidden = True
                        Sheets.Rows(1).Hidden = True
                        Sheets.UnMerge(New Range(0, 2, 0, 7))
                        Sheets.Merge(New Range(0, 2, 0, 5))

                    End If

                ' HiddenAll runs first so that only the rows listed afterward can become visible,
                ' and with isSecret False every row stays hidden.
                Case ServerTypes.Stbn08e
                    '基本的に隠蔽してから表示する
                    HiddenAll()
                    Sheets.Rows(2).Hidden = Not isSecret
                    Sheets.Rows(3).Hidden = Not isSecret
                    Sheets.Rows(4).Hidden = Not isSecret
                    Sheets.Rows(8).Hidden = Not isSecret
                    Sheets.Rows(9).Hidden = Not isSecret
                    Sheets.Rows(10).Hidden = Not isSecret
                ' Same pattern as the previous case, but rows 0 and 1 are also revealed in secret
                ' mode.
                Case ServerTypes.Stbn09ul
                    HiddenAll()

                    Sheets.Rows(0).Hidden = Not isSecret
                    Sheets.Rows(1).Hidden = Not isSecret
                    Sheets.Rows(2).Hidden = Not isSecret
                    Sheets.Rows(3).Hidden = Not isSecret
                    Sheets.Rows(4).Hidden = Not isSecret
                    Sheets.Rows(8).Hidden = Not isSecret
                    Sheets.Rows(9).Hidden = Not isSecret
                    Sheets.Rows(10).Hidden = Not isSecret
            End Select
        Finally
            Sheets.EndUpdate()
        End Try
    End Sub

    ''' <summary>
    ''' シートへの値追加チェック
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub CheckChangingValue(ByVal e As GrapeCity.Win.ElTabelleSheet.ValueChangingEventArgs)
    End Sub

    ''' <summary>
    ''' シートの値チェックを行う
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub CheckChangedValue(ByVal e As GrapeCity.Win.ElTabelleSheet.ValueChangedEventArgs)
        ' Only an edit in column 2, row 6 reacts here, and every other cell change is ignored.
        Select Case e.Position.Column
            Case 2
                Select Case e.Position.Row
                    Case 6
                        ' デバイスインスタンス番号手動指定時はセル有効
                        ' そうでない場合は強制的に値を0にしてセルは無効にする
                        Sheets(2, 7).Enabled = DirectCast(Sheets.GetValue(e.Position), DeviceInstanceNumberTypes) = DeviceInstanceNumberTypes.UserSetting
                        If Not Sheets(2, 7).Enabled Then
                            ' The reset also runs when row 7 was already disabled, so choosing any
                            ' type other than UserSetting always discards a manually entered
                            ' number.
                            Sheets.SetValue(2, 7, 0)
                        End If
                End Select
        End Select
    End Sub

    ''' <summary>
    ''' Settingsへの値の設定
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub SetSettings()
        ' Hidden rows are skipped, so their properties keep whatever Settings.BACnetSetting
        ' already held. For example, rows 6 to 8 hidden by SetSecretMode are never written back.
        For Each rows As BACnetSettingRows In [Enum].GetValues(GetType(BACnetSettingRows))
            If Not Sheets.Rows(rows).Hidden Then
                Dim value As Object = Sheets.GetValue(2, rows)
                ' The row's value attribute, compared case-insensitively, picks the conversion;
                ' when the attribute is missing or has any other text, the cell object is stored
                ' unconverted.
                Dim attr As Object = ValueAttribute.GetValueAttribute(rows)
                If Not attr Is Nothing Then
                    Dim typeStr As String = attr.ToString()
                    Select Case True
                        Case typeStr.Equals("INTEGER", StringComparison.OrdinalIgnoreCase)
                            ' A cell holding "47808" becomes the Int32 47808, and Convert.ToInt32
                            ' turns an empty (Nothing) cell into 0.
                            value = Convert.ToInt32(value)
                        Case typeStr.Equals("LONG", StringComparison.OrdinalIgnoreCase)
                            value = Convert.ToInt64(value)
                    End Select
                End If
                ReflectionUtils.SetPropertyValue(rows.ToString, Settings.BACnetSetting, value)

                ' 入力途中の「_」文字が内部IPAddressに入らないように削除
                If rows = BACnetSettingRows.CovUnicastAddress OrElse rows = BACnetSettingRows.DefaultRouter Then
                    ReflectionUtils.SetPropertyValue(rows.ToString, Settings.BACnetSetting, Sheets.GetText(2, rows).Replace("_", String.Empty))
                End If
            End If
        Next
    End Sub

#End Region

#Region "Public shared Method"

    ''' <summary>
    ''' デフォルト値設定
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub InitializeBACnetSetting()
        ' When Sheets is Nothing, fixed defaults are used for the ports and instance fields
        ' instead of the values currently in Settings.
        Dim isCalledwithSheets As Boolean = Not Sheets Is Nothing
        ' A new entity is built and assigned at the end, so any property not set below keeps the
        ' entity's own initial value and the earlier values are lost.
        Dim settingEntity As New Midarel.Entity.BACnetSetting()

        With settingEntity
            ' For server types not listed, nothing is assigned and Settings.BACnetSetting becomes
            ' a bare new entity.
            Select Case Settings.ServerType

                Case ServerTypes.Stbn10, ServerTypes.Stbn10e, ServerTypes.Stbn10ul, ServerTypes.Lsv6e, ServerTypes.Lsv4e

                    '通信タイプごとの初期値
                    Dim isTPI As Boolean = Settings.CountryType = CountryTypes.Other
                    ' With a sheet, CountryType Other resets both ports to 47808, while any other
                    ' country keeps the existing ports; instance settings are carried over
                    ' unchanged.
                    If isCalledwithSheets Then
                        .ListeningPort = If(isTPI, DefaultListeningPort, Settings.BACnetSetting.ListeningPort)
                        .BroadcastPort = If(isTPI, DefaultBroadcastPort, Settings.BACnetSetting.BroadcastPort)

                        .DeviceInstanceNumber = Settings.BACnetSetting.DeviceInstanceNumber
                        .InstanceNumberSetting = Settings.BACnetSetting.InstanceNumberSetting
                    Else
                        .ListeningPort = DefaultListeningPort
                        .BroadcastPort = DefaultBroadcastPort

                        .DeviceInstanceNumber = DeviceInstanceNumberTypes.Low1byte
                        .InstanceNumberSetting = 0
                    End If

                    .CovAddress = CovSendAddressTypes.SameSegmentBroadcast
                    .CovUnicastDNET = 65535
                    .CovUnicastAddress = "192.168.2.10"
                    .DefaultRouter = "..."

                    .ConfirmedCovNotification = False
                    .SubscriberProcessID = 0

                    .ErrType = "0"
                    .LogLevel = 6
                    .DelLogMonth = 3
                    .DebugPrint = False
                    .CalenderRefresh = False
                    .ReadRangeTimeShift = True

                    .EnableEntry = True
                    .EnableLeave = True
                    .FirstFeedbackValueCopy = True
                    ' InputPresentValueCopy follows the same country test as the ports, and
                    ' CommunicationErrorObject below is True only for Lsv4e.
                    .InputPresentValueCopy = isTPI

                    .AddReliability = False
                    .NotUpdateLimit = 120
                    .NotUpdateLimitIO = 120
                    .MaxLine = 2000
                    .AlarmMaxCount = 60
                    .IndoorCountType = IndoorCountTypes.Both
                    .CommunicationErrorObject = Settings.ServerType = ServerTypes.Lsv4e

                ' These two types get only the COV fields, and ports are set only for Stbn09ul, so
                ' Stbn08e keeps the entity's initial port values.
                Case ServerTypes.Stbn08e, ServerTypes.Stbn09ul
                    .CovAddress = CovSendAddressTypes.SameSegmentBroadcast
                    .CovUnicastDNET = 65535
                    .CovUnicastAddress = "192.168.2.10"

                    .CovTransmissionMethod = CovTransmissionMethodTypes.Use
                    .ConfirmedCovNotification = False
                    .SubscriberProcessID = 0
                    If Settings.ServerType = ServerTypes.Stbn09ul Then
                        .ListeningPort = DefaultListeningPort
                        .BroadcastPort = DefaultBroadcastPort
                    End If


            End Select
        End With
        ' The replacement happens after all assignments, so Settings never points at a half-filled
        ' entity.
        Settings.BACnetSetting = settingEntity
    End Sub

#End Region


End Class

End Namespace
