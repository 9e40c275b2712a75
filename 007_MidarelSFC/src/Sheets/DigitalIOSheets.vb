Imports GrapeCity.Win.ElTabelleSheet
Imports Midarel.SFC.UI.Forms.Control
Imports Midarel.Entity

Namespace Sheets
    ''' <summary>数字/状态监视I/O型号设定按钮</summary>
    ''' <remarks></remarks>
    Public Class DigitalIOSheets
        Inherits AbstractSheets

#Region "Const"
        ''' <summary>IO型线控开始行</summary>
        ''' <remarks>Gen8</remarks>
        Private Const DigitalIODisplayStartRow As Integer = 0
        ''' <summary>控制器内蔵IO开始行</summary>
        ''' <remarks>Gen8</remarks>
        Private Const ControllerBuildInIODisplayStartRow As Integer = 48
        ''' <summary>网关IO开始行</summary>
        ''' <remarks>Gen8</remarks>
        Private Const IOKitDisplayStartRow As Integer = 54
        ''' <summary>控制器内蔵IO开始行</summary>
        ''' <remarks>TSC128</remarks>
        Private Const ControllerBuildInIOTsc128DisplayStartRow As Integer = 246
        ''' <summary>IO型线控开始行</summary>
        ''' <remarks>TSC128</remarks>
        Private Const DigitalIOTsc128DisplayStartRow As Integer = 258
#End Region

        Public Sub New(ByVal sheets As SettingSheet, ByVal settings As Settings)
            MyBase.New(sheets, settings)
        End Sub

#Region "Method"

#Region "ChangeInterfaceHidden 画面表示変更"
        ''' <summary>画面表示変更</summary>
        ''' <remarks>Gen8 Compliant Webbased用</remarks>
        Public Sub ChangeInterfaceHidden(ByVal selectedIndex As Integer)
            ' BeginOperation and EndOperation are paired through Try/Finally, so the closing call
            ' still runs when a branch throws, for example when ServerSettings or
            ' IntelligentServerSettings is indexed with an out-of-range selectedIndex.
            Try
                BeginOperation()
                ' Every row is hidden first, so each branch below only has to unhide its own rows.
                ' System types with empty cases (BACnetGW, BACnetIcont, BACnetAAC, ChillerRemote,
                ' MultiRemote) therefore end with the whole sheet hidden. Moving this call after
                ' the Select would hide everything the branches just revealed.
                HiddenAll()  ' 全てを非表示とする

                Select Case Settings.SystemType
                    ' TouchScreen and TouchScreen1Series share one branch. In it, selectedIndex 0
                    ' means the controller page and 1 the IO kit page, except for the Japanese
                    ' TouchScreen case, where the index selects an intelligent server instead.
                    Case SystemTypes.TouchScreen, SystemTypes.TouchScreen1Series

                        ChangeInterfaceHiddenTouchScreen(selectedIndex)

                    Case SystemTypes.TouchScreen128
                        ChangeInterfaceHiddenTouchScreen128()
                    Case SystemTypes.Compliant, SystemTypes.Compliant0Series, SystemTypes.Compliant1Series
                        ChangeInterfaceHiddenCompliant()
                    Case SystemTypes.WebBased
                        ChangeInterfaceHiddenWebBased(selectedIndex)

                    Case SystemTypes.BacNet
                        ChangeInterfaceHiddenBACnet(selectedIndex)
                    Case SystemTypes.BACnetGW
                    Case SystemTypes.BACnetIcont
                    Case SystemTypes.BACnetAAC
                    Case SystemTypes.ChillerRemote
                    Case SystemTypes.MultiRemote
                End Select
            Finally
                EndOperation()
            End Try
        End Sub

        ''' <summary>画面表示変更</summary>
        ''' <remarks>Gen8 Compliant Webbased用</remarks>
        Private Sub ChangeInterfaceHiddenWebBased(ByVal selectedIndex As Integer)

            ' Each server interface owns a 12-row block starting at DigitalIODisplayStartRow, but
            ' only the first 8 rows of each block are shown here. Example: DigitalIOCount 2
            ' unhides rows 0–7 and 12–19. Interfaces beyond DigitalIOCount stay hidden, and unlike
            ' the Compliant and BACnet variants their cells are not reset to None.
            For i As Integer = 0 To Settings.ServerSettings(selectedIndex).DigitalIOCount - 1
                For j As Integer = 0 To 7
                    Sheets.Rows(DigitalIODisplayStartRow + i * 12 + j).Hidden = False
                Next
            Next
            ' Column 1 holds the signal logic that SetValueWebBased writes for channels 0–7. It is
            ' hidden for WebBased, so only the IO function column stays visible.
            Sheets.Columns(1).Hidden = True

        End Sub

        ''' <summary>画面表示変更</summary>
        ''' <remarks>Gen8 Compliant Webbased用</remarks>
        Private Sub ChangeInterfaceHiddenTouchScreen(ByVal selectedIndex As Integer)
            ' For a plain TouchScreen in Japan, the channels of
            ' IntelligentServerSettings(selectedIndex) use the 24-row blocks from
            ' IOKitDisplayStartRow: rows 0–7 of a block for inputs and 16–19 for outputs. Example:
            ' interface 1 shows rows 78–85 and 94–97.
            If Settings.CountryType = CountryTypes.Japan AndAlso Settings.SystemType = SystemTypes.TouchScreen Then
                For i As Integer = 0 To Settings.IntelligentServerSettings(selectedIndex).DigitalIOCount - 1
                    For j As Integer = 0 To 7
                        Sheets.Rows(IOKitDisplayStartRow + i * 24 + j).Hidden = False
                    Next
                    For j As Integer = 16 To 19
                        Sheets.Rows(IOKitDisplayStartRow + i * 24 + j).Hidden = False
                    Next
                Next

                '固定外部I/F設定 ※403-1UL-N対応
                For i As Integer = Settings.IntelligentServerSettings(selectedIndex).DigitalIOCount To Settings.IntelligentServerSettings(selectedIndex).DigitalIOInterface.Length - 1
                    For j As Integer = 0 To 19
                        ' Interfaces from DigitalIOCount up to the end of DigitalIOInterface stay
                        ' hidden. All 20 positions 0–19 of each such block are forced to
                        ' IOFunctions.None in column 0, and the 8 input positions also get
                        ' Negative in column 1. Example: count 1, length 2 resets rows 78–97.
                        Sheets.SetValue(0, IOKitDisplayStartRow + i * 24 + j, IOFunctions.None)
                        If j < 8 Then Sheets.SetValue(1, IOKitDisplayStartRow + i * 24 + j, SignalLogics.Negative)
                    Next
                Next
                ' Exit Sub keeps the Japanese TouchScreen layout from also running the controller
                ' and IO kit branches below, which share the same row area from 54.
                Exit Sub
            End If

            ' On the controller page the six built-in rows 48–53 appear only when
            ' ControllerBuiltInIO is Allowed. For TouchScreen1Series, the controller's external
            ' interfaces reuse the 24-row IO kit layout from row 54. A selectedIndex other than 0
            ' or 1 leaves the sheet fully hidden.
            If selectedIndex = 0 Then
                ' 控制器内蔵IO
                If Settings.SystemSetting.ControllerBuiltInIO = Permissions.Allowed Then
                    For j As Integer = 0 To 5
                        Sheets.Rows(ControllerBuildInIODisplayStartRow + j).Hidden = False
                    Next
                End If
                If Settings.SystemType = SystemTypes.TouchScreen1Series Then
                    For i As Integer = 0 To Settings.ControllerSetting.DigitalIOCount - 1
                        For j As Integer = 0 To 7
                            Sheets.Rows(IOKitDisplayStartRow + i * 24 + j).Hidden = False
                        Next
                        For j As Integer = 16 To 19
                            Sheets.Rows(IOKitDisplayStartRow + i * 24 + j).Hidden = False
                        Next
                    Next

                    '固定外部I/F設定 ※403-1UL-N対応
                    For i As Integer = Settings.ControllerSetting.DigitalIOCount To Settings.ControllerSetting.DigitalIOInterface.Length - 1
                        For j As Integer = 0 To 19
                            ' This is the same reset as in the Japanese branch, applied to the
                            ' controller's interfaces beyond DigitalIOCount, whose rows stay
                            ' hidden.
                            Sheets.SetValue(0, IOKitDisplayStartRow + i * 24 + j, IOFunctions.None)
                            If j < 8 Then Sheets.SetValue(1, IOKitDisplayStartRow + i * 24 + j, SignalLogics.Negative)
                        Next
                    Next
                End If
            ElseIf selectedIndex = 1 Then
                ' IOKit 設定
                For i As Integer = 0 To Settings.SystemSetting.IOKitCount - 1

                    ' An IOKit1 kit shows 8 inputs at rows 0–7 and 8 outputs at rows 16–23 of its
                    ' 24-row block. Any other channel-count type shows 16 consecutive rows 0–15.
                    ' Example: kit index 2 of type IOKit1 shows rows 102–109 and 118–125. Only the
                    ' first IOKitCount kits are considered.
                    If Settings.IOKitSettings(i).ChannelCountType = IOKitChannelCountTypes.IOKit1 Then
                        For j As Integer = 0 To 7
                            Sheets.Rows(IOKitDisplayStartRow + i * 24 + j).Hidden = False
                        Next
                        For j As Integer = 16 To 23
                            Sheets.Rows(IOKitDisplayStartRow + i * 24 + j).Hidden = False
                        Next
                    Else
                        For j As Integer = 0 To 15
                            Sheets.Rows(IOKitDisplayStartRow + i * 24 + j).Hidden = False
                        Next
                    End If
                Next
            End If
        End Sub

        ''' <summary>画面表示変更</summary>
        ''' <remarks>TSC128用 </remarks>
        Private Sub ChangeInterfaceHiddenTouchScreen128()

            ' TSC128 always shows the twelve built-in rows 246–257, whatever the
            ' ControllerBuiltInIO permission says. It then shows 12 rows per configured external
            ' interface from row 258. Example: DigitalIOCount 2 shows rows 258–281.
            For i As Integer = 0 To 11
                Sheets.Rows(ControllerBuildInIOTsc128DisplayStartRow + i).Hidden = False
            Next

            For i As Integer = 0 To Settings.ControllerSetting.DigitalIOCount - 1
                For j As Integer = 0 To 11
                    Sheets.Rows(DigitalIOTsc128DisplayStartRow + i * 12 + j).Hidden = False
                Next
            Next

            ' 固定外部I/F設定 ※403-1UL-N対応
            For i As Integer = Settings.ControllerSetting.DigitalIOCount To 4 - 1
                ' The external interface count is fixed at four here (indexes 0 to 3). Interfaces
                ' from DigitalIOCount to 3 get None in column 0 across all 12 rows, and Negative
                ' in column 1 for their first 8 rows. With DigitalIOCount 4 this loop runs zero
                ' times.
                For j As Integer = 0 To 11
                    Sheets.SetValue(0, DigitalIOTsc128DisplayStartRow + i * 12 + j, IOFunctions.None)
                    If j < 8 Then Sheets.SetValue(1, DigitalIOTsc128DisplayStartRow + i * 12 + j, SignalLogics.Negative)
                Next
            Next

        End Sub

        ''' <summary>画面表示変更</summary>
        ''' <remarks>Gen8 Compliant Webbased用</remarks>
        Private Sub ChangeInterfaceHiddenCompliant()
            ' Compliant shows all 12 rows of each configured interface block, whereas WebBased and
            ' BACnet show only 8. Example: interface 1 covers rows 12–23.
            For i As Integer = 0 To Settings.CompliantSetting.DigitalIOCount - 1
                For j As Integer = 0 To 11
                    Sheets.Rows(DigitalIODisplayStartRow + i * 12 + j).Hidden = False
                Next
            Next

            ' 固定外部I/F設定 ※403-1UL-N対応
            For i As Integer = Settings.CompliantSetting.DigitalIOCount To Settings.CompliantSetting.DigitalIOInterface.Length - 1
                ' Interfaces past DigitalIOCount keep their rows hidden. Their 12 function cells
                ' are cleared to None, and the 8 input logic cells are set to Negative.
                For j As Integer = 0 To 11
                    Sheets.SetValue(0, DigitalIODisplayStartRow + i * 12 + j, IOFunctions.None)
                    If j < 8 Then Sheets.SetValue(1, DigitalIODisplayStartRow + i * 12 + j, SignalLogics.Negative)
                Next
            Next

        End Sub

        ''' <summary>画面表示変更</summary>
        ''' <remarks>BACnet</remarks>
        Private Sub ChangeInterfaceHiddenBACnet(ByVal selectedIndex As Integer)
            ' Column 2 holds the general signal that SetValueBACnet writes, and only the BACnet
            ' branch makes it visible. Rows follow the WebBased pattern: 8 visible rows inside
            ' each 12-row block.
            Sheets.Columns(2).Hidden = False
            With Settings.ServerSettings(selectedIndex)
                For i As Integer = 0 To .DigitalIOCount - 1
                    For j As Integer = 0 To 7
                        Sheets.Rows(DigitalIODisplayStartRow + i * 12 + j).Hidden = False
                    Next
                Next
                For i As Integer = .DigitalIOCount To .DigitalIOInterface.Length - 1
                    For j As Integer = 0 To 7
                        ' Unused interfaces get None in column 0 and Negative in both signal
                        ' columns 1 and 2 for each of their 8 rows.
                        Sheets.SetValue(0, DigitalIODisplayStartRow + i * 12 + j, IOFunctions.None)
                        Sheets.SetValue(1, DigitalIODisplayStartRow + i * 12 + j, SignalLogics.Negative)
                        Sheets.SetValue(2, DigitalIODisplayStartRow + i * 12 + j, SignalLogics.Negative)
                    Next
                Next
            End With
        End Sub

#End Region

#Region "SetHeader ヘッダー設定"
        ''' <summary>ヘッダー設定</summary>
        ''' <remarks>Gen8 Compliant Webbased用</remarks>
        Public Sub SetHeader(ByVal selectedIndex As Integer)
            Try
                ' Only row-header captions in the second row-header column are written here;
                ' channel values and cells are not touched. Empty cases leave the captions
                ' unchanged.
                BeginOperation()

                Select Case Settings.SystemType
                    Case SystemTypes.TouchScreen, SystemTypes.TouchScreen1Series
                        SetHeaderTouchScreen(selectedIndex)
                    Case SystemTypes.TouchScreen128
                        SetHeaderTouchScreen128()

                    Case SystemTypes.Compliant, SystemTypes.Compliant0Series, SystemTypes.Compliant1Series
                        SetHeaderCompliant()

                    Case SystemTypes.WebBased
                        SetHeaderWebBased(selectedIndex)

                    Case SystemTypes.BacNet
                        SetHeaderBACnet(selectedIndex)
                    Case SystemTypes.BACnetGW
                    Case SystemTypes.BACnetIcont
                    Case SystemTypes.BACnetAAC
                    Case SystemTypes.ChillerRemote
                    Case SystemTypes.MultiRemote
                End Select
            Finally
                EndOperation()
            End Try
        End Sub

        ''' <summary>ヘッダー設定</summary>
        ''' <remarks>Gen8 Compliant Webbased用</remarks>
        Private Sub SetHeaderWebBased(ByVal selectedIndex As Integer)
            ' Captions are written for every entry of DigitalIOInterface, including those beyond
            ' DigitalIOCount whose rows stay hidden. Channel j lands on row i*12+j, so the layout
            ' depends on each interface having at most 12 channels.
            With Settings.ServerSettings(selectedIndex)
                For i As Integer = 0 To .DigitalIOInterface.Length - 1
                    Dim relayInterface As RelayInterface = .DigitalIOInterface(i)
                    For j As Integer = 0 To relayInterface.Channels.Length - 1
                        Dim row As Row = Sheets.Rows(DigitalIODisplayStartRow + i * 12 + j)


                        Dim channel As Channel = relayInterface.Channels(j)
                        Sheets.RowHeaders(1, row.Index).Caption = channel.Name
                    Next
                Next
            End With
        End Sub

        ''' <summary>ヘッダー設定</summary>
        ''' <remarks>Gen8 Compliant Webbased用</remarks>
        Private Sub SetHeaderTouchScreen(ByVal selectedIndex As Integer)
            ' Caption rows must match ChangeInterfaceHiddenTouchScreen. Channel j below 8 goes to
            ' block row j, and later channels go to (j mod 8) + 16. Example: interface 0, channel
            ' 10 lands on row 54 + 0 + 18 = 72. IIf returns Object, hence the Convert.ToInt32.
            ' Only DigitalIOCount interfaces are captioned here.
            If Settings.CountryType = CountryTypes.Japan AndAlso Settings.SystemType = SystemTypes.TouchScreen Then
                For i As Integer = 0 To Settings.IntelligentServerSettings(selectedIndex).DigitalIOCount - 1
                    Dim relayInterface As RelayInterface = Settings.IntelligentServerSettings(selectedIndex).DigitalIOInterface(i)
                    For j As Integer = 0 To relayInterface.Channels.Length - 1
                        Dim row As Row = Sheets.Rows(IOKitDisplayStartRow + i * 24 + Convert.ToInt32(IIf(j < 8, j, j Mod 8 + 16)))
                        Dim channel As Channel = relayInterface.Channels(j)
                        Sheets.RowHeaders(1, row.Index).Caption = channel.Name
                    Next
                Next
                Exit Sub
            End If


            If selectedIndex = 0 Then
                ' 控制器内蔵IO
                For i As Integer = 0 To Settings.ControllerBuildInSetting.IOInterface.Length - 1
                    Dim relayInterface As RelayInterface = Settings.ControllerBuildInSetting.IOInterface(i)
                    For j As Integer = 0 To relayInterface.Channels.Length - 1
                        ' Built-in rows interleave: row = 48 + i + j*3. With up to three
                        ' interfaces of two channels each, channel 0 of interfaces 0–2 sits on
                        ' rows 48–50 and channel 1 on rows 51–53. Example: interface 2, channel 1
                        ' lands on row 53.
                        Dim row As Row = Sheets.Rows(ControllerBuildInIODisplayStartRow + i + j * 3)
                        Dim channel As Channel = relayInterface.Channels(j)
                        Sheets.RowHeaders(1, row.Index).Caption = channel.Name
                    Next
                Next

                If Settings.SystemType = SystemTypes.TouchScreen1Series Then
                    For i As Integer = 0 To Settings.ControllerSetting.DigitalIOCount - 1
                        Dim relayInterface As RelayInterface = Settings.ControllerSetting.DigitalIOInterface(i)
                        For j As Integer = 0 To relayInterface.Channels.Length - 1
                            ' TouchScreen1Series external interfaces use the same 0–7 / 16–23
                            ' split inside 24-row blocks as the Japanese layout.
                            Dim row As Row = Sheets.Rows(IOKitDisplayStartRow + i * 24 + Convert.ToInt32(IIf(j < 8, j, j Mod 8 + 16)))
                            Dim channel As Channel = relayInterface.Channels(j)
                            Sheets.RowHeaders(1, row.Index).Caption = channel.Name
                        Next
                    Next
                End If
            ElseIf selectedIndex = 1 Then
                ' IO Kit
                For i As Integer = 0 To Settings.SystemSetting.IOKitCount - 1
                    ' IO kit caption rows follow the kit's channel-count type: IOKit2 uses
                    ' consecutive rows, and every other type uses the 0–7 / 16–23 split. For
                    ' IOKit1 and IOKit2 this matches the rows unhidden in
                    ' ChangeInterfaceHiddenTouchScreen. Example: IOKit1 kit 1, channel 9 lands on
                    ' row 54 + 24 + 17 = 95.
                    Dim relayInterface As IOKitInterface = Settings.IOKitSettings(i)
                    For j As Integer = 0 To relayInterface.Channels.Length - 1
                        Dim row As Row
                        If relayInterface.ChannelCountType = IOKitChannelCountTypes.IOKit2 Then
                            row = Sheets.Rows(IOKitDisplayStartRow + (i * 24) + j)
                        Else
                            row = Sheets.Rows(IOKitDisplayStartRow + (i * 24) + Convert.ToInt32(IIf(j < 8, j, j Mod 8 + 16)))
                        End If
                        Dim channel As Channel = relayInterface.Channels(j)
                        Sheets.RowHeaders(1, row.Index).Caption = channel.Name
                    Next
                Next
            End If
        End Sub

        ''' <summary>ヘッダー設定</summary>
        ''' <remarks>TSC128用 </remarks>
        Private Sub SetHeaderTouchScreen128()
            ' TSC128 built-in rows use the same 12-row stride as the external blocks, 246 + i*12 +
            ' j. The channels of interface 0 therefore fill rows 246–257 in channel order.
            For i As Integer = 0 To Settings.ControllerBuildInSetting.IOInterface.Length - 1
                Dim relayInterface As RelayInterface = Settings.ControllerBuildInSetting.IOInterface(i)
                For j As Integer = 0 To relayInterface.Channels.Length - 1
                    Dim row As Row = Sheets.Rows(ControllerBuildInIOTsc128DisplayStartRow + i * 12 + j)
                    Dim channel As Channel = relayInterface.Channels(j)
                    Sheets.RowHeaders(1, row.Index).Caption = channel.Name
                Next
            Next
            '外部I/F設定
            For i As Integer = 0 To Settings.ControllerSetting.DigitalIOCount - 1
                ' External interfaces 0 to DigitalIOCount-1 are captioned at 258 + i*12 + j.
                ' Example: interface 1, channel 3 lands on row 273.
                Dim relayInterface As RelayInterface = Settings.ControllerSetting.DigitalIOInterface(i)
                For j As Integer = 0 To relayInterface.Channels.Length - 1
                    Dim row As Row = Sheets.Rows(DigitalIOTsc128DisplayStartRow + i * 12 + j)
                    Dim channel As Channel = relayInterface.Channels(j)
                    Sheets.RowHeaders(1, row.Index).Caption = channel.Name
                Next
            Next
        End Sub

        ''' <summary>ヘッダー設定</summary>
        ''' <remarks>Gen8 Compliant Webbased用</remarks>
        Private Sub SetHeaderCompliant()
            With Settings.CompliantSetting
                For i As Integer = 0 To .DigitalIOInterface.Length - 1
                    Dim relayInterface As RelayInterface = .DigitalIOInterface(i)
                    For j As Integer = 0 To relayInterface.Channels.Length - 1
                        ' The bare i*12+j equals DigitalIODisplayStartRow + i*12 + j only because
                        ' that constant is 0. If the constant changed, these captions would drift
                        ' away from the rows that ChangeInterfaceHiddenCompliant unhides and
                        ' resets.
                        Dim row As Row = Sheets.Rows(i * 12 + j)
                        Dim channel As Channel = relayInterface.Channels(j)
                        Sheets.RowHeaders(1, row.Index).Caption = channel.Name
                    Next
                Next
            End With
        End Sub

        ''' <summary>ヘッダー設定</summary>
        ''' <remarks>Gen8 Compliant Webbased用</remarks>
        Private Sub SetHeaderBACnet(ByVal selectedIndex As Integer)
            ' BACnet captions use the WebBased layout, row i*12+j, and cover every interface in
            ' the array, including hidden ones.
            With Settings.ServerSettings(selectedIndex)
                For i As Integer = 0 To .DigitalIOInterface.Length - 1
                    Dim relayInterface As RelayInterface = .DigitalIOInterface(i)
                    For j As Integer = 0 To relayInterface.Channels.Length - 1
                        Dim row As Row = Sheets.Rows(DigitalIODisplayStartRow + i * 12 + j)
                        Dim channel As Channel = relayInterface.Channels(j)
                        Sheets.RowHeaders(1, row.Index).Caption = channel.Name
                    Next
                Next
            End With
        End Sub

#End Region

#Region "SetName I/Fに接続しているデバイス名を設定する。"
        ''' <summary>I/Fに接続しているデバイス名を設定する。</summary>
        ''' <remarks>Gen8 Compliant Webbased用</remarks>
        Public Sub SetName()
            ' SetName writes names into the Channel objects of the model, not onto the sheet.
            ' SetHeader or SetValue must run afterwards for the new names to appear as captions.
            ' It covers all servers or kits at once, takes no selected index, and is not wrapped
            ' in BeginOperation/EndOperation.
            Select Case Settings.SystemType
                Case SystemTypes.TouchScreen, SystemTypes.TouchScreen1Series
                    SetNameTouchScreen()
                Case SystemTypes.TouchScreen128
                    SetNameTouchScreen128()

                Case SystemTypes.Compliant, SystemTypes.Compliant0Series, SystemTypes.Compliant1Series
                    SetNameCompliant()

                Case SystemTypes.WebBased
                    SetNameWebBased()

                Case SystemTypes.BacNet
                    SetNameBACnet()
                Case SystemTypes.BACnetGW
                Case SystemTypes.BACnetIcont
                Case SystemTypes.BACnetAAC
                Case SystemTypes.ChillerRemote
                Case SystemTypes.MultiRemote
            End Select
        End Sub

        ''' <summary>I/Fに接続しているデバイス名を設定する。</summary>
        ''' <remarks>Gen8 Compliant Webbased用</remarks>
        Private Sub SetNameWebBased()
            ' Names take the form DIO-server-interface_IN/OUT-number, with number k+1, so outputs
            ' continue from 9 instead of restarting. IIf(i = 0, 1, i) renders server indexes 0 and
            ' 1 both as 1; from index 2 on, the raw index is used. Example: server 2, InterfaceNo
            ' 3, k 9 gives DIO-2-3_OUT-10.
            For i As Integer = 0 To Settings.ServerSettings.Count - 1

                For j As Integer = 0 To Settings.ServerSettings(i).DigitalIOInterface.Length - 1
                    Dim relayInterface As RelayInterface = Settings.ServerSettings(i).DigitalIOInterface(j)
                    For k As Integer = 0 To relayInterface.Channels.Length - 1
                        relayInterface.Channels(k).Name = $"DIO-{IIf(i = 0, 1, i)}-{relayInterface.InterfaceNo}_{IIf(k < 8, "IN", "OUT")}-{k + 1}"
                    Next
                Next
            Next
        End Sub

        ''' <summary>I/Fに接続しているデバイス名を設定する。</summary>
        ''' <remarks>Gen8 Compliant Webbased用</remarks>
        Private Sub SetNameTouchScreen()
            ' The Japanese TouchScreen case names the first DigitalIOCount interfaces of each of
            ' the GatewayCount intelligent servers, using server index + 1. Here outputs restart
            ' at 1. Example: server 0, InterfaceNo 2, k 10 gives DIO-1-2_OUT-3.
            If Settings.CountryType = CountryTypes.Japan AndAlso Settings.SystemType = SystemTypes.TouchScreen Then
                For i As Integer = 0 To Settings.SystemSetting.GatewayCount - 1
                    For j As Integer = 0 To Settings.IntelligentServerSettings(i).DigitalIOCount - 1
                        Dim relayInterface As RelayInterface = Settings.IntelligentServerSettings(i).DigitalIOInterface(j)
                        For k As Integer = 0 To relayInterface.Channels.Length - 1
                            relayInterface.Channels(k).Name = $"DIO-{i + 1}-{relayInterface.InterfaceNo}_{IIf(k < 8, "IN", "OUT")}-{IIf(k < 8, k + 1, k Mod 8 + 1)}"
                        Next
                    Next
                Next
                Exit Sub
            End If

            ' Built-in channels are named TP_IN for channel 0 and TP_OUT for every later channel,
            ' suffixed with the interface number rather than the channel number. Example:
            ' interface 3 gives TP_IN-3 and TP_OUT-3. RemoveDioItem matches on the TP_OUT text.
            If Settings.SystemSetting.ControllerBuiltInIO = Permissions.Allowed Then
                For i As Integer = 0 To Settings.ControllerBuildInSetting.IOInterface.Length - 1
                    Dim relayInterface As RelayInterface = Settings.ControllerBuildInSetting.IOInterface(i)
                    For j As Integer = 0 To relayInterface.Channels.Length - 1
                        relayInterface.Channels(j).Name = $"TP_{IIf(j < 1, "IN", "OUT")}-{relayInterface.InterfaceNo}"
                    Next
                Next


            End If
            If Settings.SystemType = SystemTypes.TouchScreen1Series Then
                For i As Integer = 0 To Settings.ControllerSetting.DigitalIOCount - 1
                    Dim relayInterface As RelayInterface = Settings.ControllerSetting.DigitalIOInterface(i)
                    For j As Integer = 0 To relayInterface.Channels.Length - 1
                        ' TouchScreen1Series external channels always carry server number 1.
                        ' Outputs restart at 1 via j mod 8 + 1; for example, j 12 gives OUT-5.
                        relayInterface.Channels(j).Name = $"DIO-1-{relayInterface.InterfaceNo}_{IIf(j < 8, "IN", "OUT")}-{IIf(j < 8, j + 1, j Mod 8 + 1)}"
                    Next
                Next
            End If

            ' IO kits are named whatever the touch-screen series. An IOKit1 kit yields
            ' IOK-n_IN-1..8 and IOK-n_OUT-1..8. Any other type names every channel IN-(j+1), so a
            ' 16-channel kit yields IN-1 to IN-16. Example: kit index 0 of type IOKit1, j 12 gives
            ' IOK-1_OUT-5.
            For i As Integer = 0 To Settings.SystemSetting.IOKitCount - 1
                For j As Integer = 0 To Settings.IOKitSettings(i).Channels.Length - 1
                    Dim channel As Channel = Settings.IOKitSettings(i).Channels(j)
                    If Settings.IOKitSettings(i).ChannelCountType = IOKitChannelCountTypes.IOKit1 Then
                        channel.Name = $"IOK-{i + 1}_{IIf(j < 8, "IN", "OUT")}-{IIf(j < 8, j + 1, j Mod 8 + 1)}"
                    Else
                        channel.Name = $"IOK-{i + 1}_{"IN"}-{j + 1}"
                    End If
                Next
            Next
        End Sub

        ''' <summary>I/Fに接続しているデバイス名を設定する。</summary>
        ''' <remarks>TSC128用 
        ''' 不要のため特殊処理なし
        ''' </remarks>
        Private Sub SetNameTouchScreen128()
            ' 外部I/F設定
            For i As Integer = 0 To Settings.ControllerSetting.DigitalIOCount - 1
                ' TSC128 external channels use the DIO-1 format with outputs restarting at 1.
                ' Example: InterfaceNo 4, j 11 gives DIO-1-4_OUT-4.
                Dim relayInterface As RelayInterface = Settings.ControllerSetting.DigitalIOInterface(i)
                For j As Integer = 0 To relayInterface.Channels.Length - 1
                    relayInterface.Channels(j).Name = $"DIO-1-{relayInterface.InterfaceNo}_{IIf(j < 8, "IN", "OUT")}-{IIf(j < 8, j + 1, j Mod 8 + 1)}"
                Next
            Next

            For i As Integer = 0 To Settings.ControllerBuildInSetting.IOInterface.Length - 1
                Dim relayInterface As RelayInterface = Settings.ControllerBuildInSetting.IOInterface(i)
                For j As Integer = 0 To relayInterface.Channels.Length - 1
                    ' Built-in TSC128 channels become CT_IN-1 to CT_IN-8 for j 0–7, and
                    ' CT_OUT-(j-7) after that. Example: j 9 gives CT_OUT-2, which matches the
                    ' input/output split in CheckBuiltInIOInputRowTsc128.
                    relayInterface.Channels(j).Name = $"CT_{IIf(j < 8, "IN", "OUT")}-{IIf(j < 8, j + 1, j - 8 + 1)}"
                Next
            Next
        End Sub

        ''' <summary>I/Fに接続しているデバイス名を設定する。</summary>
        ''' <remarks>Gen8 Compliant Webbased用</remarks>
        Private Sub SetNameCompliant()
            For i As Integer = 0 To Settings.CompliantSetting.DigitalIOCount - 1
                Dim relayInterface As RelayInterface = Settings.CompliantSetting.DigitalIOInterface(i)
                For j As Integer = 0 To relayInterface.Channels.Length - 1
                    ' Both inputs and outputs are numbered j mod 8 + 1. Example: j 3 gives IN-4
                    ' and j 11 gives OUT-4. Only the first DigitalIOCount interfaces are named.
                    relayInterface.Channels(j).Name = $"DIO-1-{relayInterface.InterfaceNo}_{IIf(j < 8, "IN", "OUT")}-{j Mod 8 + 1}"
                Next
            Next
            'Compliant内蔵I／F設定
            For i As Integer = 0 To Settings.CompliantSetting.BuiltInIOInterface.Length - 1
                For j As Integer = 0 To Settings.CompliantSetting.BuiltInIOInterface(i).Channels.Length - 1
                    ' Every channel of every Compliant built-in interface receives the same fixed
                    ' name.
                    Settings.CompliantSetting.BuiltInIOInterface(i).Channels(j).Name = "CM_IN-3"
                Next
            Next
        End Sub

        ''' <summary>I/Fに接続しているデバイス名を設定する。</summary>
        ''' <remarks>Gen8 Compliant Webbased用</remarks>
        Private Sub SetNameBACnet()
            For i As Integer = 0 To Settings.ServerSettings.Count - 1
                For j As Integer = 0 To Settings.ServerSettings(i).DigitalIOInterface.Length - 1
                    Dim relayInterface As RelayInterface = Settings.ServerSettings(i).DigitalIOInterface(j)
                    For k As Integer = 0 To relayInterface.Channels.Length - 1
                        ' This uses the same pattern as SetNameWebBased but with the
                        ' short-circuiting If operator instead of IIf. The resulting names are
                        ' identical, including server indexes 0 and 1 both showing as 1.
                        relayInterface.Channels(k).Name = $"DIO-{If(i = 0, 1, i)}-{relayInterface.InterfaceNo}_{If(k < 8, "IN", "OUT")}-{k + 1}"
                    Next
                Next
            Next
        End Sub

#End Region

#Region "SetValue データ設定"

        ''' <summary>データ設定</summary>
        ''' <remarks>Gen8 Compliant Webbased BACnet用</remarks>
        Public Overrides Sub SetValue()
            ' The parameterless override always throws, so callers must use the overload that
            ' takes selectedIndex.
            Throw New NotSupportedException
        End Sub

        ''' <summary>データ設定</summary>
        ''' <remarks>Gen8 Compliant Webbased BACnet用</remarks>
        Public Overloads Sub SetValue(ByVal selectedIndex As Integer)
            Try
                BeginOperation()
                ' Reentrant is switched off before any cell is written and restored in Finally
                ' even when a branch throws. ChangeCombineExternalDevice and ChangeEnableColumns
                ' follow the same pattern around their cell writes.
                Sheets.Reentrant = False

                Select Case Settings.SystemType
                    Case SystemTypes.TouchScreen, SystemTypes.TouchScreen1Series
                        SetValueTouchScreen(selectedIndex)
                    Case SystemTypes.TouchScreen128
                        SetValueTouchScreen128()

                    Case SystemTypes.Compliant, SystemTypes.Compliant0Series, SystemTypes.Compliant1Series
                        SetValueCompliant()

                    Case SystemTypes.WebBased
                        SetValueWebBased(selectedIndex)

                    Case SystemTypes.BacNet
                        SetValueBACnet(selectedIndex)
                    Case SystemTypes.BACnetGW
                    Case SystemTypes.BACnetIcont
                    Case SystemTypes.BACnetAAC
                    Case SystemTypes.ChillerRemote
                    Case SystemTypes.MultiRemote
                End Select
            Finally
                Sheets.Reentrant = True
                EndOperation()
            End Try
        End Sub

        ''' <summary>データ設定</summary>
        ''' <remarks>Gen8 Compliant Webbased用</remarks>
        Private Sub SetValueWebBased(ByVal selectedIndex As Integer)
            ' Each row receives its Channel object in Tag, the channel name as caption and the IO
            ' function in column 0. Column 1 gets the signal logic only for channels 0–7.
            ' CheckUsedIoFunction and CheckSameControlLinkFunction later read the Tag back. Every
            ' interface in the array is written, including hidden ones.
            With Settings.ServerSettings(selectedIndex)
                For i As Integer = 0 To .DigitalIOInterface.Length - 1
                    Dim relayInterface As RelayInterface = .DigitalIOInterface(i)
                    For j As Integer = 0 To relayInterface.Channels.Length - 1
                        Dim row As Row = Sheets.Rows(DigitalIODisplayStartRow + i * 12 + j)
                        Dim channel As Channel = relayInterface.Channels(j)
                        row.Tag = channel
                        Sheets.RowHeaders(1, row.Index).Caption = channel.Name

                        Sheets.SetValue(0, row.Index, channel.IOFunction)
                        If j < 8 Then Sheets.SetValue(1, row.Index, channel.SignalLogic)

                    Next
                Next
            End With
        End Sub

        ''' <summary>データ設定</summary>
        ''' <remarks>Gen8 Compliant Webbased用</remarks>
        Private Sub SetValueTouchScreen(ByVal selectedIndex As Integer)
            ' The Japanese case writes every entry of DigitalIOInterface, not only the first
            ' DigitalIOCount. The form j - 8 + 16 equals SetHeaderTouchScreen's j mod 8 + 16 for j
            ' from 8 to 15. Example: j 12 maps to block row 20 in both.
            If Settings.CountryType = CountryTypes.Japan AndAlso Settings.SystemType = SystemTypes.TouchScreen Then
                For i As Integer = 0 To Settings.IntelligentServerSettings(selectedIndex).DigitalIOInterface.Length - 1
                    Dim relayInterface As RelayInterface = Settings.IntelligentServerSettings(selectedIndex).DigitalIOInterface(i)
                    For j As Integer = 0 To relayInterface.Channels.Length - 1
                        Dim row As Row = Sheets.Rows(IOKitDisplayStartRow + i * 24 + Convert.ToInt32(IIf(j < 8, j, j - 8 + 16)))
                        Dim channel As Channel = relayInterface.Channels(j)
                        row.Tag = channel
                        Sheets.RowHeaders(1, row.Index).Caption = channel.Name

                        Sheets.SetValue(0, row.Index, channel.IOFunction)
                        If j < 8 Then Sheets.SetValue(1, row.Index, channel.SignalLogic)
                    Next
                Next
                Exit Sub
            End If

            If selectedIndex = 0 Then
                ' 控制器内蔵IO
                For i As Integer = 0 To Settings.ControllerBuildInSetting.IOInterface.Length - 1
                    Dim relayInterface As RelayInterface = Settings.ControllerBuildInSetting.IOInterface(i)
                    For j As Integer = 0 To relayInterface.Channels.Length - 1
                        ' Built-in rows use the same interleave as the headers, 48 + i + j*3.
                        ' Column 1 is written only for channel 0, the TP_IN channel; output
                        ' channels keep whatever column 1 already holds.
                        Dim row As Row = Sheets.Rows(ControllerBuildInIODisplayStartRow + i + j * 3)
                        Dim channel As Channel = relayInterface.Channels(j)
                        row.Tag = channel
                        Sheets.RowHeaders(1, row.Index).Caption = channel.Name

                        Sheets.SetValue(0, row.Index, channel.IOFunction)
                        If j < 1 Then Sheets.SetValue(1, row.Index, channel.SignalLogic)
                    Next
                Next

                If Settings.SystemType = SystemTypes.TouchScreen1Series Then
                    For i As Integer = 0 To Settings.ControllerSetting.DigitalIOInterface.Length - 1
                        Dim relayInterface As RelayInterface = Settings.ControllerSetting.DigitalIOInterface(i)
                        For j As Integer = 0 To relayInterface.Channels.Length - 1
                            ' TouchScreen1Series external interfaces are all written, using the
                            ' 24-row split layout from row 54.
                            Dim row As Row = Sheets.Rows(IOKitDisplayStartRow + i * 24 + Convert.ToInt32(IIf(j < 8, j, j - 8 + 16)))
                            Dim channel As Channel = relayInterface.Channels(j)
                            row.Tag = channel
                            Sheets.RowHeaders(1, row.Index).Caption = channel.Name

                            Sheets.SetValue(0, row.Index, channel.IOFunction)
                            If j < 8 Then Sheets.SetValue(1, row.Index, channel.SignalLogic)
                        Next
                    Next
                End If

            ElseIf selectedIndex = 1 Then
                ' IO Kit
                For i As Integer = 0 To Settings.SystemSetting.IOKitCount - 1
                    ' IO kit rows use consecutive positions for IOKit2 and the 0–7 / 16–23 split
                    ' otherwise. Signal logic is written for IOKit1 inputs 0–7 and for every
                    ' IOKit2 channel; other types receive only the IO function.
                    Dim relayInterface As IOKitInterface = Settings.IOKitSettings(i)
                    For j As Integer = 0 To relayInterface.Channels.Length - 1
                        Dim row As Row
                        If relayInterface.ChannelCountType = IOKitChannelCountTypes.IOKit2 Then
                            row = Sheets.Rows(IOKitDisplayStartRow + (i * 24) + j)
                        Else
                            row = Sheets.Rows(IOKitDisplayStartRow + (i * 24) + Convert.ToInt32(IIf(j < 8, j, j - 8 + 16)))
                        End If
                        Dim channel As Channel = relayInterface.Channels(j)
                        row.Tag = channel
                        Sheets.RowHeaders(1, row.Index).Caption = channel.Name

                        Sheets.SetValue(0, row.Index, channel.IOFunction)
                        If (Settings.IOKitSettings(i).ChannelCountType = IOKitChannelCountTypes.IOKit1 AndAlso j < 8) OrElse Settings.IOKitSettings(i).ChannelCountType = IOKitChannelCountTypes.IOKit2 Then
                            Sheets.SetValue(1, row.Index, channel.SignalLogic)
                        End If
                    Next
                Next
            End If
        End Sub

        ''' <summary>データ設定</summary>
        ''' <remarks>TSC128用 </remarks>
        Private Sub SetValueTouchScreen128()
            ' 外部I/F設定
            For i As Integer = 0 To 3
                ' Exactly four external interfaces are read, whatever DigitalIOCount says, so
                ' DigitalIOInterface must hold at least four entries or the array index throws.
                ' Their rows span 258–305 when each has 12 channels.
                Dim relayInterface As RelayInterface = Settings.ControllerSetting.DigitalIOInterface(i)
                For j As Integer = 0 To relayInterface.Channels.Length - 1
                    Dim row As Row = Sheets.Rows(DigitalIOTsc128DisplayStartRow + i * 12 + j)
                    Dim channel As Channel = relayInterface.Channels(j)
                    row.Tag = channel
                    Sheets.RowHeaders(1, row.Index).Caption = channel.Name

                    Sheets.SetValue(0, row.Index, channel.IOFunction)

                    If j < 8 Then Sheets.SetValue(1, row.Index, channel.SignalLogic)
                Next
            Next
            ' 控制器内蔵IO
            For i As Integer = 0 To Settings.ControllerBuildInSetting.IOInterface.Length - 1
                Dim relayInterface As RelayInterface = Settings.ControllerBuildInSetting.IOInterface(i)
                For j As Integer = 0 To relayInterface.Channels.Length - 1
                    ' Built-in rows start at 246 with the 12-row stride, matching
                    ' SetHeaderTouchScreen128, and column 1 is written only for inputs 0–7.
                    Dim row As Row = Sheets.Rows(ControllerBuildInIOTsc128DisplayStartRow + i * 12 + j)
                    Dim channel As Channel = relayInterface.Channels(j)
                    row.Tag = channel
                    Sheets.RowHeaders(1, row.Index).Caption = channel.Name

                    Sheets.SetValue(0, row.Index, channel.IOFunction)
                    If j < 8 Then Sheets.SetValue(1, row.Index, channel.SignalLogic)

                Next
            Next
        End Sub

        ''' <summary>データ設定</summary>
        ''' <remarks>Gen8 Compliant Webbased用</remarks>
        Private Sub SetValueCompliant()
            With Settings.CompliantSetting
                For i As Integer = 0 To .DigitalIOInterface.Length - 1
                    Dim relayInterface As RelayInterface = .DigitalIOInterface(i)
                    For j As Integer = 0 To relayInterface.Channels.Length - 1
                        ' As in SetHeaderCompliant, the bare i*12+j relies on
                        ' DigitalIODisplayStartRow being 0.
                        Dim row As Row = Sheets.Rows(i * 12 + j)
                        Dim channel As Channel = relayInterface.Channels(j)
                        row.Tag = channel
                        Sheets.RowHeaders(1, row.Index).Caption = channel.Name

                        Sheets.SetValue(0, row.Index, channel.IOFunction)
                        If j < 8 Then Sheets.SetValue(1, row.Index, channel.SignalLogic)
                    Next
                Next
            End With
        End Sub

        ''' <summary>データ設定</summary>
        ''' <remarks>Gen8 Compliant Webbased用</remarks>
        Private Sub SetValueBACnet(ByVal selectedIndex As Integer)
            With Settings.ServerSettings(selectedIndex)
                For i As Integer = 0 To .DigitalIOInterface.Length - 1
                    Dim relayInterface As RelayInterface = .DigitalIOInterface(i)
                    For j As Integer = 0 To relayInterface.Channels.Length - 1
                        Dim row As Row = Sheets.Rows(DigitalIODisplayStartRow + i * 12 + j)
                        Dim channel As Channel = relayInterface.Channels(j)
                        row.Tag = channel
                        Sheets.RowHeaders(1, row.Index).Caption = channel.Name

                        Sheets.SetValue(0, row.Index, channel.IOFunction)
                        ' For BACnet inputs 0–7, both the signal logic (column 1) and the general
                        ' signal (column 2) are written. Output channels get only their IO
                        ' function.
                        If j < 8 Then
                            Sheets.SetValue(1, row.Index, channel.SignalLogic)
                            Sheets.SetValue(2, row.Index, channel.GeneralSignal)
                        End If

                    Next
                Next
            End With
        End Sub
#End Region

#Region "Can change data"
        ''' <summary>
        ''' データON／OFF有効／無効
        ''' </summary>
        ''' <param name="enabled">有効・無効</param>
        ''' <param name="channelNo">チャンネル番号</param>
        ''' <remarks></remarks>
        Public Sub ChangeBuildInIOEnable(ByVal enabled As Boolean, ByVal channelNo As Int32)
            ' channelNo is 1-based: channel 1 maps to row 246 and channel 12 to row 257. All three
            ' value columns of that row are enabled or disabled together, and no value is changed.
            Dim row As Integer = ControllerBuildInIOTsc128DisplayStartRow + channelNo - 1

            Sheets(0, row).Enabled = enabled
            Sheets(1, row).Enabled = enabled
            Sheets(2, row).Enabled = enabled
        End Sub

        ''' <summary>
        ''' Fault信号出力チェック
        ''' </summary>
        ''' <returns>True:１つ以上存在する　False:存在しない</returns>
        ''' <remarks></remarks>
        Public Function CheckFaultSignalOutput() As Boolean

            ' Channels set to FaultSignal are counted across the sources of the current system
            ' type. The function returns True only when the count is exactly 1, so 0 and 2 both
            ' give False. TouchScreen128, BacNet and the remaining types add nothing here and
            ' always return False.
            Dim signalOutputCount As Integer = 0
            Select Case Settings.SystemType
                Case SystemTypes.TouchScreen
                    ' For plain TouchScreen, CountryTypes.Other counts the built-in I/O and every
                    ' IO kit entry, while other countries count every interface of every
                    ' intelligent server. For Each walks whole collections, not just the first
                    ' DigitalIOCount or IOKitCount entries.
                    If Settings.CountryType = CountryTypes.Other Then
                        ' 控制器内蔵IO
                        For Each relayInterface In Settings.ControllerBuildInSetting.IOInterface
                            For Each channel In relayInterface.Channels
                                If channel.IOFunction = IOFunctions.FaultSignal Then
                                    signalOutputCount += 1
                                End If
                            Next
                        Next
                        ' Iot
                        For Each ioKitInterface In Settings.IOKitSettings
                            For Each channel In ioKitInterface.Channels
                                If channel.IOFunction = IOFunctions.FaultSignal Then
                                    signalOutputCount += 1
                                End If
                            Next
                        Next
                    Else
                        For Each serverSetting In Settings.IntelligentServerSettings
                            For Each relayInterface In serverSetting.DigitalIOInterface
                                For Each channel In relayInterface.Channels
                                    If channel.IOFunction = IOFunctions.FaultSignal Then
                                        signalOutputCount += 1
                                    End If
                                Next
                            Next
                        Next


                    End If
                Case SystemTypes.TouchScreen1Series
                    ' 控制器内蔵IO
                    For Each relayInterface In Settings.ControllerBuildInSetting.IOInterface
                        For Each channel In relayInterface.Channels
                            If channel.IOFunction = IOFunctions.FaultSignal Then
                                signalOutputCount += 1
                            End If
                        Next
                    Next
                    ' Iot
                    For Each ioKitInterface In Settings.IOKitSettings
                        For Each channel In ioKitInterface.Channels
                            If channel.IOFunction = IOFunctions.FaultSignal Then
                                signalOutputCount += 1
                            End If
                        Next
                    Next
                    ' 外部IF
                    For Each relayInterface In Settings.ControllerSetting.DigitalIOInterface
                        For Each channel In relayInterface.Channels
                            If channel.IOFunction = IOFunctions.FaultSignal Then
                                signalOutputCount += 1
                            End If
                        Next
                    Next
                Case SystemTypes.Compliant, SystemTypes.Compliant0Series, SystemTypes.Compliant1Series

                    ' Compliant counts only the first DigitalIOCount interfaces, so function
                    ' values left on unused interfaces are ignored.
                    For i As Integer = 0 To Settings.CompliantSetting.DigitalIOCount - 1
                        For Each channel In Settings.CompliantSetting.DigitalIOInterface(i).Channels
                            If channel.IOFunction = IOFunctions.FaultSignal Then
                                signalOutputCount += 1
                            End If
                        Next
                    Next

                Case SystemTypes.WebBased
                    '信号出力なし
            End Select

            If signalOutputCount = 1 Then
                Return True
            Else
                Return False
            End If
        End Function

        ''' <summary>
        ''' システムアラーム出力チェック
        ''' </summary>
        ''' <returns>True:１つ以上存在する　False:存在しない</returns>
        ''' <remarks></remarks>
        Public Function CheckSystemAlarmOutput() As Boolean
            ' SystemAlarmOutput channels are counted across the controller built-in I/O and the
            ' controller's external interfaces, whatever the system type. The result is True only
            ' for exactly one such channel. Example: one match gives True, and none or two give
            ' False.
            Dim signalOutputCount As Integer = 0

            ' 控制器内蔵IO
            For Each relayInterface In Settings.ControllerBuildInSetting.IOInterface
                For Each channel In relayInterface.Channels
                    If channel.IOFunction = IOFunctions.SystemAlarmOutput Then
                        signalOutputCount += 1
                    End If
                Next
            Next

            For Each relayInterface In Settings.ControllerSetting.DigitalIOInterface
                For Each channel In relayInterface.Channels
                    If channel.IOFunction = IOFunctions.SystemAlarmOutput Then
                        signalOutputCount += 1
                    End If
                Next
            Next

            If signalOutputCount = 1 Then
                Return True
            Else
                Return False
            End If
        End Function

        ''' <summary>
        ''' IoFunctionが存在するかどうか
        ''' </summary>
        ''' <param name="rowIndex">行番号</param>
        ''' <param name="ioFunction">Io種別</param>
        ''' <returns>True：存在する　False：存在しない</returns>
        ''' <remarks></remarks>
        Public Function CheckUsedIoFunction(ByVal rowIndex As Integer, ByVal ioFunction As IOFunctions) As Boolean

            ' A row that never received a Channel in its Tag, because SetValue did not reach it,
            ' answers False immediately.
            If Sheets.Rows(rowIndex).Tag Is Nothing Then
                Return False
            End If

            '対象チャンネル
            Dim tagetChannel As Channel
            ' Assigning the Tag (an Object) straight to a Channel depends on Option Strict being
            ' off, and fails at run time if the Tag holds anything else.
            tagetChannel = Sheets.Rows(rowIndex).Tag

            ' 接続先が初期化されていない場合があるのでユニークNoを使用せず再取得する
            Dim tagetServerNo As Integer = -1
            Dim tagetInterfaceIndexNo As Integer = -1
            Dim tagetChannelNo As Integer = -1

            ' All four values stay -1 until a match is found. tagetUniqueNo = -1 serves as the
            ' not-found flag that decides whether each later search stage runs and when the nested
            ' loops exit.
            Dim tagetUniqueNo As Integer = -1

            '制御機器内蔵I/Fチェック
            For i As Integer = 0 To Settings.ControllerBuildInSetting.IOInterface.Length - 1
                Dim relayInterface As RelayInterface = Settings.ControllerBuildInSetting.IOInterface(i)
                For j As Integer = 0 To relayInterface.Channels.Length - 1
                    Dim aChannel As Channel = relayInterface.Channels(j)
                    ' The search order is built-in controller I/O, then IO kits, then external
                    ' digital I/O, and the first match under Channel.Equals wins. A built-in match
                    ' reports server 0, interface index 0 and a 1-based channel number. Its unique
                    ' number is derived from the 0-based interface position, InterfaceNo - 1.
                    If tagetChannel.Equals(aChannel) Then
                        tagetServerNo = 0
                        tagetInterfaceIndexNo = 0
                        tagetChannelNo = j + 1
                        tagetUniqueNo = Settings.GetInterfaceUniqueNo(0, 0, relayInterface.InterfaceNo - 1, IFFunctions.ControllerIO)
                        Exit For
                    End If
                Next
                ' The inner Exit For leaves only the channel loop, so this check is what stops the
                ' interface loop once a match is recorded.
                If tagetUniqueNo <> -1 Then
                    Exit For
                End If
            Next

            If tagetUniqueNo = -1 Then
                'IOKITチェック
                For i As Integer = 0 To Settings.SystemSetting.IOKitCount - 1
                    For j As Integer = 0 To Settings.IOKitSettings(i).Channels.Length - 1
                        Dim aChannel As Channel = Settings.IOKitSettings(i).Channels(j)
                        If tagetChannel.Equals(aChannel) Then
                            ' For an IO kit match, the kit index becomes the server number and the
                            ' interface index is 0. The unique number uses the 0-based channel
                            ' index as its third argument. Only the first IOKitCount kits are
                            ' searched.
                            tagetServerNo = i
                            tagetInterfaceIndexNo = 0
                            tagetChannelNo = j + 1
                            tagetUniqueNo = Settings.GetInterfaceUniqueNo(i, 0, j, IFFunctions.IOKit)
                            Exit For
                        End If
                    Next
                    If tagetUniqueNo <> -1 Then
                        Exit For
                    End If
                Next
            End If

            If tagetUniqueNo = -1 Then
                ' The list of servers to search depends on the system type. TouchScreen adds the
                ' intelligent servers outside CountryTypes.Other. WebBased uses either the single
                ' web server or all gateways, depending on IntegrationServer. Types with empty
                ' cases leave the list empty, so the unique number stays -1.
                Dim serverList As New List(Of ServerSetting)
                Select Case Settings.SystemType

                    Case SystemTypes.TouchScreen
                        serverList.Add(Settings.ControllerSetting)
                        If Settings.CountryType <> CountryTypes.Other Then
                            serverList.AddRange(Settings.IntelligentServerSettings)
                        End If
                    Case SystemTypes.TouchScreen1Series, SystemTypes.TouchScreen128
                        serverList.Add(Settings.ControllerSetting)
                    Case SystemTypes.Compliant, SystemTypes.Compliant0Series, SystemTypes.Compliant1Series
                        serverList.Add(Settings.CompliantSetting)
                    Case SystemTypes.WebBased
                        If Settings.SystemSetting.IntegrationServer = Permissions.NotAllowed Then
                            serverList.Add(Settings.WebServerSetting)
                        Else
                            serverList.AddRange(Settings.GatawayServerSettings)
                        End If
                    Case SystemTypes.BacNet
                        serverList.AddRange(Settings.GatawayServerSettings)
                    Case SystemTypes.BACnetGW
                    Case SystemTypes.BACnetIcont
                    Case SystemTypes.BACnetAAC
                    Case SystemTypes.ChillerRemote
                    Case SystemTypes.MultiRemote
                End Select

                For i As Integer = 0 To serverList.Count - 1
                    Dim serverSetting As ServerSetting = serverList(i)
                    ' 外部デバイスチェック
                    For j As Integer = 0 To serverSetting.DigitalIOCount - 1
                        Dim relayInterface As RelayInterface = serverSetting.DigitalIOInterface(j)
                        For k As Integer = 0 To relayInterface.Channels.Length - 1
                            Dim aChannel As Channel = relayInterface.Channels(k)
                            If tagetChannel.Equals(aChannel) Then
                                tagetServerNo = serverSetting.No
                                tagetInterfaceIndexNo = j
                                tagetChannelNo = k + 1
                                ' The server number comes from the server's own No, while the
                                ' interface index j and the 1-based channel number k+1 are
                                ' positions. WebBased and BacNet compute the unique number inline
                                ' as (i*4 + j)*8 + k + 1 from the list position i. Example: i 1, j
                                ' 2, k 3 gives (4+2)*8+4 = 52. Other types ask
                                ' GetInterfaceUniqueNo instead.
                                Select Case Settings.SystemType
                                    Case SystemTypes.WebBased, SystemTypes.BacNet
                                        tagetUniqueNo = (i * 4 + j) * 8 + k + 1
                                    Case Else
                                        tagetUniqueNo = Settings.GetInterfaceUniqueNo(i, j, k, IFFunctions.DigitalIO)
                                End Select
                                Exit For
                            End If
                        Next
                        If tagetUniqueNo <> -1 Then
                            Exit For
                        End If
                    Next
                    If tagetUniqueNo <> -1 Then
                        Exit For
                    End If
                Next
            End If

            ' Each case returns True as soon as any reference to the located channel exists for
            ' the requested function. Functions without a case, and cases that find nothing, fall
            ' through to False.
            Select Case ioFunction

                Case IOFunctions.FireAlarm
                    '火災信号 ZoneSetting.FireAlarmChannel
                    For Each indoorSetting As IndoorSetting In Settings.ZoneSetting.GetIndoorList
                        ' A fire alarm counts as used in two ways. One is an indoor unit whose
                        ' FireAlarmChannel equals the unique number. The other is an
                        ' Interface-type control-link input that matches on server, interface
                        ' index and channel number and has Level above 0; entries with Level 0 are
                        ' ignored.
                        If indoorSetting.FireAlarmChannel = tagetUniqueNo Then
                            ' 選択したＩＯ機能の制御リンク設定は、用済みです。
                            Return True
                        End If
                        For Each controlInput As ControlInputEntity In indoorSetting.ControlLink.FireAlarm
                            If controlInput.InputType = ControlInputTypes.Interface Then
                                If controlInput.ServerNo = tagetServerNo AndAlso controlInput.InterfaceIndexNo = tagetInterfaceIndexNo AndAlso controlInput.ChannelNo = tagetChannelNo Then
                                    If controlInput.Level > 0 Then
                                        ' 選択したＩＯ機能の制御リンク設定は、用済みです。
                                        Return True
                                    End If
                                End If
                            End If
                        Next
                    Next

                Case IOFunctions.DoorLock
                    '施錠検知 ZoneSetting.DoorLockChannel
                    For Each indoorSetting As IndoorSetting In Settings.ZoneSetting.GetIndoorList
                        ' A door lock counts as used only through an indoor unit's
                        ' DoorLockChannel, compared by unique number; there is no control-link
                        ' check here.
                        If indoorSetting.DoorLockChannel = tagetUniqueNo Then
                            ' 選択したＩＯ機能の制御リンク設定は、用済みです。
                            Return True
                        End If
                    Next

                Case IOFunctions.Demand
                    ' デマンド警報 Configuration.DemandAlarm
                    For Each indoorSetting As IndoorSetting In Settings.ZoneSetting.GetIndoorList
                        For Each demandAlarm As DemandAlarmEntity In indoorSetting.DemandAlarmSetting
                            Dim channelUniqueNo As Integer
                            ' Each demand entry carries its own location. A negative ServerNo
                            ' denotes controller built-in I/O addressed by InterfaceNo; otherwise
                            ' the entry is digital I/O with its 1-based ChannelNo turned 0-based.
                            ' Entries whose DemandAlarm is -1 are skipped.
                            If demandAlarm.ServerNo < 0 Then
                                channelUniqueNo = Settings.GetInterfaceUniqueNo(0, 0, demandAlarm.InterfaceNo, IFFunctions.ControllerIO)
                            Else
                                channelUniqueNo = Settings.GetInterfaceUniqueNo(demandAlarm.ServerNo, demandAlarm.InterfaceNo, demandAlarm.ChannelNo - 1, IFFunctions.DigitalIO)
                            End If
                            If channelUniqueNo = tagetUniqueNo AndAlso demandAlarm.DemandAlarm <> -1 Then
                                ' 選択したＩＯ機能の制御リンク設定は、用済みです。
                                Return True
                            End If
                        Next
                    Next
                    ' デマンド警報 Configuration.DemandAlarm
                    For Each relayInterface As OutdoorSetting In Settings.OutdoorSettings
                        For Each demandAlarm As DemandAlarmEntity In relayInterface.DemandAlarmSetting
                            Dim channelUniqueNo As Integer
                            ' Outdoor units are checked with the same location rule and the same
                            ' DemandAlarm <> -1 condition as indoor units.
                            If demandAlarm.ServerNo < 0 Then
                                channelUniqueNo = Settings.GetInterfaceUniqueNo(0, 0, demandAlarm.InterfaceNo, IFFunctions.ControllerIO)
                            Else
                                channelUniqueNo = Settings.GetInterfaceUniqueNo(demandAlarm.ServerNo, demandAlarm.InterfaceNo, demandAlarm.ChannelNo - 1, IFFunctions.DigitalIO)
                            End If
                            If channelUniqueNo = tagetUniqueNo AndAlso demandAlarm.DemandAlarm <> -1 Then
                                ' 選択したＩＯ機能の制御リンク設定は、用済みです。
                                Return True
                            End If
                        Next
                    Next

                Case IOFunctions.ExternalDevice
                    ' DIO入力
                    For Each indoorSetting As IndoorSetting In Settings.ZoneSetting.GetIndoorList
                        ' An external device counts as used when an indoor unit of model DigitalIO
                        ' stores this channel's unique number in CapacityNo.
                        If indoorSetting.ModelType = ModelTypes.DigitalIO AndAlso indoorSetting.CapacityNo = tagetUniqueNo Then
                            ' 選択したＩＯ機能の制御リンク設定は、用済みです。
                            Return True
                        End If
                    Next

                Case IOFunctions.PowerOutage
                    '停電信号 指定位置が数字の場合
                    For Each indoorSetting As IndoorSetting In Settings.ZoneSetting.GetIndoorList
                        For Each controlInput As ControlInputEntity In indoorSetting.ControlLink.PowerOutage
                            If controlInput.InputType = ControlInputTypes.Interface Then
                                ' Power outage uses the same three-field match and Level > 0 rule
                                ' as the fire alarm control link, over the PowerOutage list.
                                If controlInput.ServerNo = tagetServerNo AndAlso controlInput.InterfaceIndexNo = tagetInterfaceIndexNo AndAlso controlInput.ChannelNo = tagetChannelNo Then
                                    If controlInput.Level > 0 Then
                                        ' 選択したＩＯ機能の制御リンク設定は、用済みです。
                                        Return True
                                    End If
                                End If
                            End If
                        Next
                    Next

                Case IOFunctions.Security
                    'セキュリティー
                    For Each indoorSetting As IndoorSetting In Settings.ZoneSetting.GetIndoorList
                        ' Security, PrivatePowerGeneration and General repeat that match on their
                        ' own control-link lists. Level 0 or non-Interface inputs never mark the
                        ' channel as used.
                        For Each controlInput As ControlInputEntity In indoorSetting.ControlLink.Security
                            If controlInput.InputType = ControlInputTypes.Interface Then
                                If controlInput.ServerNo = tagetServerNo AndAlso controlInput.InterfaceIndexNo = tagetInterfaceIndexNo AndAlso controlInput.ChannelNo = tagetChannelNo Then
                                    If controlInput.Level > 0 Then
                                        ' 選択したＩＯ機能の制御リンク設定は、用済みです。
                                        Return True
                                    End If
                                End If
                            End If
                        Next
                    Next

                Case IOFunctions.PrivatePowerGeneration
                    '自家発電
                    For Each indoorSetting As IndoorSetting In Settings.ZoneSetting.GetIndoorList
                        For Each controlInput As ControlInputEntity In indoorSetting.ControlLink.PrivatePowerGeneration
                            If controlInput.InputType = ControlInputTypes.Interface Then
                                If controlInput.ServerNo = tagetServerNo AndAlso controlInput.InterfaceIndexNo = tagetInterfaceIndexNo AndAlso controlInput.ChannelNo = tagetChannelNo Then
                                    If controlInput.Level > 0 Then
                                        ' 選択したＩＯ機能の制御リンク設定は、用済みです。
                                        Return True
                                    End If
                                End If
                            End If
                        Next
                    Next

                Case IOFunctions.General
                    '統合制御
                    For Each indoorSetting As IndoorSetting In Settings.ZoneSetting.GetIndoorList
                        For Each controlInput As ControlInputEntity In indoorSetting.ControlLink.General
                            If controlInput.InputType = ControlInputTypes.Interface Then
                                If controlInput.ServerNo = tagetServerNo AndAlso controlInput.InterfaceIndexNo = tagetInterfaceIndexNo AndAlso controlInput.ChannelNo = tagetChannelNo Then
                                    If controlInput.Level > 0 Then
                                        ' 選択したＩＯ機能の制御リンク設定は、用済みです。
                                        Return True
                                    End If
                                End If
                            End If
                        Next
                    Next

            End Select
            ' The function reaches this point when no reference was found, or when the requested
            ' function has no case above.
            Return False
        End Function

        ''' <summary>
        ''' コンボボックスのアイテムをチェックする
        ''' </summary>
        ''' <remarks>他ページの設定によって選択できないアイテムを削除する</remarks>
        Public Sub CheckComboBoxItem()

            ' DIO入力を削除
            RemoveDioItem()

            ' The combo filters read row visibility and header captions, so ChangeInterfaceHidden
            ' and SetHeader or SetValue must have run first. Direct input (ExternalDevice) is
            ' pruned for every system type, and fire alarm is dropped only for CountryTypes.Other.
            If Settings.CountryType = CountryTypes.Other Then
                '火災報警を削除
                RemoveFireAlarmItem()
            End If

            ' Only SystemTypes.Compliant itself matches its case; Compliant0Series and
            ' Compliant1Series fall into Case Else and lose only the linkage items. BacNet keeps
            ' the linkage items, which ChangeEnableColumns relies on for General, but loses door
            ' lock and demand.
            Select Case Settings.SystemType
                Case SystemTypes.TouchScreen1Series
                    ' TouchScreen1Series loses demand only for a CommonController server outside
                    ' CountryTypes.Other, and always loses the linkage items.
                    If Settings.ServerType = ServerTypes.CommonController AndAlso Settings.CountryType <> CountryTypes.Other Then
                        '需要警報を削除
                        RemoveDemandItem()
                    End If
                    '連動機能削除
                    RemoveLinkageItem()
                Case SystemTypes.TouchScreen128
                    '連動機能削除
                    RemoveLinkageItem()
                Case SystemTypes.Compliant
                    If Settings.CountryType <> CountryTypes.Other Then
                        '需要警報を削除
                        RemoveDemandItem()
                    End If
                    '連動機能削除
                    RemoveLinkageItem()
                Case SystemTypes.BacNet
                    RemoveDoorLockItem()
                    '需要警報を削除
                    RemoveDemandItem()
                Case Else
                    '連動機能削除
                    RemoveLinkageItem()
            End Select

        End Sub

        ''' <summary>
        ''' 同じアイテムをチェックする
        ''' </summary>
        ''' <remarks>同じIO機能がしてされた場合、メッセージを表示する</remarks>
        Public Sub CheckSameControlLinkFunction()
            ' This collects the distinct IO functions that control-communication links already
            ' use. The Contains test keeps one entry per function.
            Dim points As New List(Of IOFunctions)

            For Each link As ControlLinkEntity In Settings.ControlCommunicationSetting.Links
                If Not points.Contains(link.IOFunction) Then
                    points.Add(link.IOFunction)
                End If
            Next


            ' Because each function was added once, a single Remove drops None entirely, so unused
            ' rows cannot trigger the check.
            points.Remove(IOFunctions.None) '未使用を除外

            ' Every visible row is checked, and the first whose channel function already appears
            ' in a control link raises InadequateInputException with message M216, pointing at
            ' column 0 of that row. Hidden rows are skipped, but each visible row must carry a
            ' Channel in Tag, as SetValue provides.
            For i As Integer = 0 To Sheets.MaxRows - 1
                If Not Sheets.Rows(i).Hidden Then
                    Dim channel As Channel = Sheets.Rows(i).Tag
                    If points.Contains(channel.IOFunction) Then
                        Throw New InadequateInputException(GetMessage(MessageID.M216), Sheets, 0, i)
                    End If

                End If
            Next
        End Sub

        ''' <summary>
        ''' 控制器内臓ＩＮチェック Tsc128用
        ''' </summary>
        ''' <param name="row">行番号</param>
        ''' <returns>True:入力 False:出力</returns>
        ''' <remarks></remarks>
        Public Function CheckBuiltInIOInputRowTsc128(ByVal row As Integer) As Boolean
            ' Input rows run from 246 up to 253, because the bound DigitalIOTsc128DisplayStartRow
            ' - 4 = 254 is exclusive; that leaves 254–257 of the built-in block as outputs.
            ' Example: 250 gives True, while 255 and 260 give False.
            If ControllerBuildInIOTsc128DisplayStartRow <= row AndAlso row < DigitalIOTsc128DisplayStartRow - 4 Then
                Return True
            Else
                Return False
            End If
        End Function

#End Region

#Region "Remove ComboBox Item"
        ''' <summary>
        ''' This rebuilds the column-0 combo of each visible row whose caption has no "OUT" after
        ''' its first character; IndexOf of -1 or 0 passes. Every item except FireAlarm is copied to
        ''' a new list, the editor is cleared and refilled, and then it is assigned back to the
        ''' cell. The comparison is the default, case-sensitive IndexOf.
        ''' </summary>
        Private Sub RemoveFireAlarmItem()
            For i As Integer = 0 To Sheets.MaxRows - 1
                Dim row As Row = Sheets.Rows(i)
                Dim header As Header = Sheets.RowHeaders(i)
                If Not row.Hidden AndAlso header.Caption.IndexOf("OUT") <= 0 Then

                    Dim combo As Editors.SuperiorComboEditor = Sheets(0, i).Editor
                    Dim newItems As New List(Of Editors.ComboItem)
                    For Each item As Editors.ComboItem In combo.Items
                        Dim ioFunction As Integer = Convert.ToInt32(item.Value)
                        If ioFunction <> IOFunctions.FireAlarm Then
                            newItems.Add(item)
                        End If
                    Next

                    combo.Items.Clear()
                    combo.Items.AddRange(newItems.ToArray)
                    Sheets(0, i).Editor = combo
                End If
            Next
        End Sub

        ''' <summary>
        ''' This is the same rebuild as RemoveFireAlarmItem, filtering out DoorLock on visible rows
        ''' whose caption has no "OUT" past position 0.
        ''' </summary>
        Private Sub RemoveDoorLockItem()
            For i As Integer = 0 To Sheets.MaxRows - 1
                Dim row As Row = Sheets.Rows(i)
                Dim header As Header = Sheets.RowHeaders(i)
                If Not row.Hidden AndAlso header.Caption.IndexOf("OUT") <= 0 Then

                    Dim combo As Editors.SuperiorComboEditor = Sheets(0, i).Editor
                    Dim newItems As New List(Of Editors.ComboItem)
                    For Each item As Editors.ComboItem In combo.Items
                        Dim ioFunction As Integer = Convert.ToInt32(item.Value)
                        If ioFunction <> IOFunctions.DoorLock Then
                            newItems.Add(item)
                        End If
                    Next

                    combo.Items.Clear()
                    combo.Items.AddRange(newItems.ToArray)
                    Sheets(0, i).Editor = combo
                End If
            Next
        End Sub
        ''' <summary>
        ''' 需要警報を削除
        ''' </summary>
        ''' <remarks></remarks>
        Private Sub RemoveDemandItem()
            ' This is the same rebuild again, removing Demand from the function combo of each
            ' visible non-output row.
            For i As Integer = 0 To Sheets.MaxRows - 1
                Dim row As Row = Sheets.Rows(i)
                Dim header As Header = Sheets.RowHeaders(i)
                If Not row.Hidden AndAlso header.Caption.IndexOf("OUT") <= 0 Then

                    Dim combo As Editors.SuperiorComboEditor = Sheets(0, i).Editor
                    Dim newItems As New List(Of Editors.ComboItem)
                    For Each item As Editors.ComboItem In combo.Items
                        Dim ioFunction As Integer = Convert.ToInt32(item.Value)
                        If ioFunction <> IOFunctions.Demand Then
                            newItems.Add(item)
                        End If
                    Next

                    combo.Items.Clear()
                    combo.Items.AddRange(newItems.ToArray)
                    Sheets(0, i).Editor = combo
                End If
            Next
        End Sub

        ''' <summary>
        ''' 连动功能
        ''' </summary>
        ''' <remarks></remarks>
        Private Sub RemoveLinkageItem()
            ' Rows are selected as in the other Remove methods, except that "OUT" is matched
            ' ignoring case. Four linkage functions are stripped from each selected combo in one
            ' pass.
            For i As Integer = 0 To Sheets.MaxRows - 1
                Dim row As Row = Sheets.Rows(i)
                Dim header As Header = Sheets.RowHeaders(i)
                If Not row.Hidden AndAlso header.Caption.IndexOf("OUT", StringComparison.OrdinalIgnoreCase) <= 0 Then

                    Dim combo As Editors.SuperiorComboEditor = Sheets(0, i).Editor
                    Dim newItems As New List(Of Editors.ComboItem)
                    For Each item As Editors.ComboItem In combo.Items
                        Dim ioFunction As Integer = Convert.ToInt32(item.Value)
                        ' The empty Case arms are what leave out PowerOutage, Security,
                        ' PrivatePowerGeneration and General; only Case Else keeps an item.
                        Select Case ioFunction
                            Case IOFunctions.PowerOutage

                            Case IOFunctions.Security

                            Case IOFunctions.PrivatePowerGeneration

                            Case IOFunctions.General

                            Case Else
                                newItems.Add(item)
                        End Select

                    Next

                    combo.Items.Clear()
                    combo.Items.AddRange(newItems.ToArray)
                    Sheets(0, i).Editor = combo
                End If
            Next
        End Sub

        ''' <summary>
        ''' 数字入力を削除
        ''' </summary>
        Private Sub RemoveDioItem()
            ' This targets visible rows whose caption has no "IN", ignoring case, beyond position
            ' 0. That selects output captions such as DIO-1-1_OUT-9, TP_OUT-2 or CT_OUT-3 and
            ' skips inputs such as TP_IN-1 or CM_IN-3. ExternalDevice is then removed from those
            ' combos, leaving it on input rows.
            Dim delFirst As Boolean = False
            For i As Integer = 0 To Sheets.MaxRows - 1
                Dim row As Row = Sheets.Rows(i)
                Dim header As Header = Sheets.RowHeaders(1, i)
                If Not row.Hidden AndAlso header.Caption.IndexOf("IN", StringComparison.OrdinalIgnoreCase) <= 0 Then

                    If Not delFirst OrElse header.Caption.IndexOf("TP_OUT", StringComparison.OrdinalIgnoreCase) >= 0 Then
                        Dim combo As Editors.SuperiorComboEditor = Sheets(0, i).Editor
                        Dim newItems As New List(Of Editors.ComboItem)
                        For Each item As Editors.ComboItem In combo.Items
                            Dim ioFunction As Integer = Convert.ToInt32(item.Value)
                            If ioFunction <> IOFunctions.ExternalDevice Then
                                newItems.Add(item)
                            End If
                        Next

                        combo.Items.Clear()
                        combo.Items.AddRange(newItems.ToArray)
                        Sheets(0, i).Editor = combo
                    End If

                End If
            Next
        End Sub

#End Region

#Region "Combine External Device"
        ''' <summary>組み合わせ機能外部機器チェック</summary>
        ''' <param name="row">行番号</param>
        ''' <returns>利用済み：True 未使用：False</returns>
        ''' <remarks></remarks>
        Public Function CheckCombineExternalDevice(ByVal row As Integer) As Boolean
            ' 扉開閉、火災、需要は外部機器の固定出力を使っている場合使用済み
            Dim useIoFunctions As New List(Of IOFunctions) From {
                IOFunctions.FireAlarm, IOFunctions.DoorLock, IOFunctions.Demand}

            ' Both related rows from GetCombineExternalDeviceRows are tested against FireAlarm,
            ' DoorLock and Demand through CheckUsedIoFunction, and the first reference found
            ' returns True. Example: row 30 checks rows 14 and 18.
            For Each index As Integer In GetCombineExternalDeviceRows(row)
                For Each iochannel As IOFunctions In useIoFunctions
                    If CheckUsedIoFunction(index, iochannel) Then
                        Return True
                    End If
                Next
            Next
            Return False
        End Function

        ''' <summary>組み合わせ機能外部機器設定の有効化無効化</summary>
        ''' <param name="row">行番号</param>
        ''' <param name="enabled">有効化</param>
        ''' <remarks></remarks>
        Public Sub ChangeCombineExternalDevice(ByVal row As Integer, ByVal enabled As Boolean)
            Try
                BeginOperation()
                Sheets.Reentrant = False

                ' When disabling, each related row gets None in column 0 and the signal logic of a
                ' freshly constructed Channel in column 1 before the row is locked. When enabling,
                ' the existing values are left as they are.
                For Each index As Integer In GetCombineExternalDeviceRows(row)
                    If Not enabled Then
                        ' 無効にする場合、値を初期化する
                        Sheets.SetValue(0, index, IOFunctions.None)
                        Sheets.SetValue(1, index, New Channel().SignalLogic)
                    End If
                    Sheets.Rows(index).Enabled = enabled
                Next
            Finally
                Sheets.Reentrant = True
                EndOperation()
            End Try
        End Sub

        ''' <summary>組み合わせ機能外部機器設定の行番号を取得する</summary>
        ''' <param name="outputRow">出力行番号</param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Private Function GetCombineExternalDeviceRows(ByVal outputRow As Integer) As List(Of Integer)
            ' The related rows sit at fixed offsets below the output row: outputRow - 16 and
            ' outputRow - 12. Example: outputRow 30 gives rows 14 and 18. outputRow must be at
            ' least 16 for both results to be valid row indexes.
            Dim setting As New List(Of Integer)
            Dim spaceCount As Integer = 8

            ' 対応する扉開閉出力 
            setting.Add(outputRow - spaceCount - 8)
            ' 対応する火災検出出力 
            setting.Add(outputRow - spaceCount - 4)

            Return setting
        End Function

#End Region

        ''' <summary>行の有効無効設定</summary>
        ''' <param name="row">行番号</param>
        ''' <param name="newFunction">IO機能</param>
        ''' <remarks></remarks>
        Public Sub ChangeEnableColumns(ByVal row As Integer, ByVal newFunction As IOFunctions)
            ' Only BACnet shows column 2. Every other system type returns here without touching
            ' the sheet or opening an operation.
            If Settings.SystemType <> SystemTypes.BacNet Then Return
            Try
                ' The Channel is taken from the row Tag before any change, because the general
                ' signal reset below writes to it directly.
                Dim channel As Channel = Sheets.Rows(row).Tag
                Sheets.BeginOperation()
                Sheets.Reentrant = False

                If newFunction = IOFunctions.General Then
                    ' 統合制御

                    Dim combo As Editors.SuperiorComboEditor = CType(Sheets(1, row).Editor, Editors.SuperiorComboEditor)
                    Dim signals As New List(Of Editors.ComboItem)
                    Dim signalOriginals As New List(Of Editors.ComboItem)

                    ' Each item is cloned into signalOriginals before its Content is replaced with
                    ' message M016 for Positive or M017 for Negative. The clones are parked in the
                    ' cell's Tag so that a later switch away from General can put the original
                    ' labels back.
                    For Each item As Editors.ComboItem In combo.Items
                        signalOriginals.Add(item.Clone)
                        Select Case Convert.ToInt32(item.Value)
                            Case SignalLogics.Positive
                                item.Content = GetMessage(MessageID.M016)
                            Case SignalLogics.Negative
                                item.Content = GetMessage(MessageID.M017)
                        End Select

                        signals.Add(item)

                    Next

                    combo.Items.Clear()
                    combo.Items.AddRange(signals.ToArray)
                    Sheets(1, row).Editor = combo
                    Sheets(1, row).Tag = signalOriginals
                ElseIf TypeOf Sheets(1, row).Tag Is List(Of Editors.ComboItem) Then
                    ' The restore path runs only when the cell Tag holds the saved list, which
                    ' means after an earlier General selection. Clearing the Tag afterwards makes
                    ' the restore happen once per General selection.
                    Dim combo As Editors.SuperiorComboEditor = CType(Sheets(1, row).Editor, Editors.SuperiorComboEditor)

                    combo.Items.Clear()
                    combo.Items.AddRange(CType(Sheets(1, row).Tag, List(Of Editors.ComboItem)).ToArray)
                    Sheets(1, row).Editor = combo
                    Sheets(1, row).Tag = Nothing
                End If
                ' Column 2 is enabled only for General. When it is disabled, the general signal is
                ' reset to Negative in both the Channel model and the cell, so a non-General row
                ' never keeps a general signal.
                Sheets(2, row).Enabled = newFunction = IOFunctions.General
                If Not Sheets(2, row).Enabled Then
                    channel.GeneralSignal = SignalLogics.Negative
                    Sheets.SetValue(2, row, SignalLogics.Negative)
                End If
            Finally
                ' This uses the sheet's own BeginOperation/EndOperation pair rather than the
                ' base-class calls used elsewhere, and restores Reentrant even when an exception
                ' escapes.
                Sheets.Reentrant = True
                Sheets.EndOperation()
            End Try
        End Sub


#End Region
    End Class
End Namespace
