' Lays out and fills a grid sheet of pulse input channels, taking its data from a different part
' of Settings depending on Settings.SystemType and, for touch-screen systems, on the country. Each
' public entry point (ChangeInterfaceHidden, SetHeader, SetName, SetValue) passes control to a
' helper for the current system type. The row-based helpers put interface i, channel c on row
' i*8+c. On TouchScreen128 the built-in channels sit on rows 248–255 and expansion interfaces
' start at row 256. SetValue stores each row's Channel in Row.Tag, and CheckUsedIoFunction reads
' it back to find where a power meter channel is referenced. NumberingPowerMeterNo gives power
' meter channels serial numbers in the settings before the sheet is refilled.
Option Strict On
Option Explicit On

Imports VALRIVIA.Framework.FormUtility
Imports Midarel.SFC.Utility
Imports Midarel.SFC.UI.Forms.Control
Imports Midarel.Entity
Imports Midarel.SFC.Manager
Imports Midarel.SFC.Entity

Namespace Sheets

    ''' <summary>
    ''' パルスシートを扱うクラスです。
    ''' </summary>
    Public Class PulseSheets
        Inherits AbstractSheets

        ''' <summary>
        ''' First sheet row of the TouchScreen128 built-in channels. Expansion rows start at 256,
        ''' which is this value plus BuildInIORowCount.
        ''' </summary>
        Private Const TouchScreenTypeCT128DisplayStartRow As Integer = 248
        ''' <summary>
        ''' Unit position that GetChannel treats as the built-in interface. On TouchScreen128,
        ''' positions above it are moved down by this value plus one.
        ''' </summary>
        Private Const BuildInIOUnitPosition As Integer = 31
        ''' <summary>
        ''' Number of built-in channel rows on TouchScreen128: rows 248 through 255. GetBuiltInRow
        ''' reports it for that system only.
        ''' </summary>
        Private Const BuildInIORowCount As Integer = 8

        ''' <summary>
        ''' コンストラクタ；初期化します。
        ''' </summary>
        Public Sub New(ByVal sheets As SettingSheet, ByVal settings As Settings)

            ' The base class keeps the sheet and the settings, which this class reads through
            ' Sheets and Settings.
            MyBase.New(sheets, settings)

        End Sub

        ''' <summary>
        ''' 列のレイアウトを初期化します。
        ''' </summary>
        Public Sub InitializeColumnLayout()
            ' Column 2 is hidden first, then given its byte-length limit. Each step works on its
            ' own column property, so the order does not change the result.
            InitializeColumnHidden()
            InitializeInputLimit()
        End Sub

        ''' <summary>
        ''' チャンネルグループの列の非表示設定をします。
        ''' </summary>
        Private Sub InitializeColumnHidden()
            ' Column 2 is shown only when the model default for the current system type and model
            ' number allows pulse channel grouping.
            Dim managerSystemModelDefault = New SystemModelDefaultManager()
            Dim systemModelDefaultSetting = managerSystemModelDefault.GetSystemModelDefault(Settings.SystemType, Settings.SystemModelNo, True)
            Sheets.Columns(2).Hidden = systemModelDefaultSetting.AllowGroupingPulseChannel = False
        End Sub
        ''' <summary>
        ''' 列への入力規則を設定します（デフォルトはChannelグループ）
        ''' </summary>
        Private Sub InitializeInputLimit()
            ' Column 2 is the only column that gets an input rule here.
            Me.InitializeInputLimit(2)
        End Sub
        ''' <summary>
        ''' 列への入力規則を設定します（デフォルトはChannelグループ）
        ''' </summary>
        Private Sub InitializeInputLimit(ByVal columnIndex As Integer)
            ' The form name is part of the lookup key. When the sheet is not placed on a form, an
            ' empty name is used instead.
            Dim formName As String = If(sheets.FindForm IsNot Nothing, sheets.FindForm.Name, "")
            ' The limit is keyed by form name, sheet name, the column index as an
            ' invariant-culture string (for example "2") and "*". When no rule is found, the
            ' editor is left unchanged.
            Dim inputLimit = Me.Sheets.SheetSetting.GetInputLimit(formName, Sheets.Name, columnIndex.ToString(System.Globalization.CultureInfo.InvariantCulture), "*", Nothing)
            If inputLimit IsNot Nothing Then
                ' DirectCast throws if the column's editor is not a TextEditor. MaxLength is then
                ' counted in bytes, not characters, because LengthAsByte is set.
                Dim editor = DirectCast(Sheets.Columns(columnIndex).Editor, GrapeCity.Win.ElTabelleSheet.Editors.TextEditor)
                editor.MaxLength = inputLimit.LimitInputByte
                editor.LengthAsByte = True
                Sheets.Columns(columnIndex).Editor = editor
            End If
        End Sub

        ''' <summary>
        ''' 非表示設定を変更します。
        ''' </summary>
        ''' <param name="selectedIndex"></param>
        Public Sub ChangeInterfaceHidden(ByVal selectedIndex As Integer)
            ' BeginOperation and EndOperation are paired through Finally, so EndOperation runs
            ' even when a branch throws.
            Try
                BeginOperation()
                ' Every row is hidden first, and each helper then unhides only the rows of
                ' interfaces in use. For the system types with empty cases, the sheet stays as
                ' HiddenAll left it.
                HiddenAll()
                Select Case Settings.SystemType
                    Case SystemTypes.TouchScreen, SystemTypes.TouchScreen1Series
                        ChangeInterfaceHiddenTouchScreen(selectedIndex)
                    Case SystemTypes.TouchScreen128
                        ChangeInterfaceHiddenTouchScreen128()
                    Case SystemTypes.Compliant, SystemTypes.Compliant0Series, _
                         SystemTypes.Compliant1Series
                        ChangeInterfaceHiddenCompliant()
                    Case SystemTypes.WebBased
                        ChangeInterfaceHiddenWebBased(selectedIndex)
                    Case SystemTypes.BACnet
                    Case SystemTypes.BACnetGW
                    Case SystemTypes.BACnetIcont
                    Case SystemTypes.BACnetAAC
                    Case SystemTypes.ChillerRemote
                    Case SystemTypes.MultiRemote
                End Select
            Finally
                ' Runs on every exit path, balancing BeginOperation.
                EndOperation()
            End Try
        End Sub

        ''' <summary>
        ''' 見出しを設定します。
        ''' </summary>
        ''' <param name="selectedIndex"></param>
        Public Sub SetHeader(ByVal selectedIndex As Integer)
            ' Same dispatch as ChangeInterfaceHidden, but it only rewrites row header captions.
            ' The empty cases leave the headers as they were.
            Try
                BeginOperation()
                Select Case Settings.SystemType
                    Case SystemTypes.TouchScreen1Series, SystemTypes.TouchScreen
                        SetHeaderTouchScreen(selectedIndex)
                    Case SystemTypes.TouchScreen128
                        SetHeaderTouchScreen128()
                    Case SystemTypes.Compliant, SystemTypes.Compliant0Series, _
                    SystemTypes.Compliant1Series
                        SetHeaderCompliant()
                    Case SystemTypes.WebBased
                        SetHeaderWebBased(selectedIndex)
                    Case SystemTypes.BACnet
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
        ''' <summary>
        ''' 名前をセットします(シート作成時)
        ''' </summary>
        Public Sub SetName()

            ' Writes generated names into the channel objects in Settings, not into the sheet. It
            ' runs without BeginOperation and EndOperation because no cell is touched. The empty
            ' cases rename nothing.
            Select Case Settings.SystemType
                Case SystemTypes.TouchScreen, SystemTypes.TouchScreen1Series
                    SetNameTouchScreen()
                Case SystemTypes.TouchScreen128
                    SetNameTouchScreen128()
                Case SystemTypes.Compliant, SystemTypes.Compliant0Series, _
                SystemTypes.Compliant1Series
                    SetNameCompliant()
                Case SystemTypes.WebBased
                    SetNameWebBased()
                Case SystemTypes.BACnet
                Case SystemTypes.BACnetGW
                Case SystemTypes.BACnetIcont
                Case SystemTypes.BACnetAAC
                Case SystemTypes.ChillerRemote
                Case SystemTypes.MultiRemote
            End Select
        End Sub
        ''' <summary>
        ''' 値をコントロールにセットします。
        ''' </summary>
        Public Overrides Sub SetValue()

            ' Callers must use the overload that takes a selected index. The parameterless form
            ' always throws.
            Throw New NotSupportedException()
        End Sub

        ''' <summary>
        ''' 値をコントロールにセットします。
        ''' </summary>
        Public Overloads Sub SetValue(ByVal selectedIndex As Integer)
            ' Refills every visible column plus row Tag and header caption from the settings
            ' chosen for the system type. For WebBased and intelligent-server TouchScreen,
            ' selectedIndex picks the server; for other systems it is ignored or used only for
            ' branching.
            Try
                BeginOperation()
                Select Case Settings.SystemType
                    Case SystemTypes.TouchScreen, SystemTypes.TouchScreen1Series

                        SetValueTouchScreen(selectedIndex)

                    Case SystemTypes.TouchScreen128

                        SetValueTouchScreen128()

                    Case SystemTypes.Compliant, SystemTypes.Compliant0Series, SystemTypes.Compliant1Series

                        SetValueCompliant()

                    Case SystemTypes.WebBased

                        SetValueWebBased(selectedIndex)

                    Case SystemTypes.BACnet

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
        ''' <summary>
        ''' channelNo is 1-based. For example, channel 3 gives row 248 + 3 - 1 = 250. Only columns 0
        ''' (IO function) and 3 (serial number) change their enabled state; columns 1 and 2 keep
        ''' theirs.
        ''' </summary>
        Public Sub ChangeBuildInIOEnable(ByVal enabled As Boolean, ByVal channelNo As Integer)
            Dim rowIndex = TouchScreenTypeCT128DisplayStartRow + channelNo - 1
            Sheets(0, rowIndex).Enabled = enabled
            Sheets(3, rowIndex).Enabled = enabled

        End Sub


#Region "見出し設定"

        ''' <summary>
        ''' selectedIndex indexes Settings.ServerSettings directly, so it must be a valid index into
        ''' that list.
        ''' </summary>
        Private Sub ChangeInterfaceHiddenWebBased(ByVal selectedIndex As Integer)
            Dim setting As ServerSetting = Settings.ServerSettings(selectedIndex)
            ChangeInterfaceHiddenRepeatedly(setting)
        End Sub
        ''' <summary>
        ''' Intelligent-server settings are used only for TouchScreen outside the Japan and Other
        ''' country split. For every other country and TouchScreen1Series the controller settings
        ''' are used. With selectedIndex 1 nothing is unhidden, so all rows stay hidden.
        ''' </summary>
        Private Sub ChangeInterfaceHiddenTouchScreen(ByVal selectedIndex As Integer)
            If Settings.CountryType = CountryTypes.Other AndAlso Settings.SystemType = SystemTypes.TouchScreen Then
                Dim setting As ServerSetting = Settings.IntelligentServerSettings(selectedIndex)
                ChangeInterfaceHiddenRepeatedly(setting)
            Else
                If selectedIndex <> 1 Then
                    Dim setting As ServerSetting = Settings.ControllerSetting
                    ChangeInterfaceHiddenRepeatedly(setting)
                End If
            End If
        End Sub
        ''' <summary>
        ''' TouchScreen128 always uses the controller settings, with its own row layout that starts
        ''' at 248.
        ''' </summary>
        Private Sub ChangeInterfaceHiddenTouchScreen128()
            Dim setting As ServerSetting = Settings.ControllerSetting
            ChangeInterfaceHiddenRepeatedlyTsc128(setting)
        End Sub
        Private Sub ChangeInterfaceHiddenCompliant()
            Dim setting As ServerSetting = Settings.CompliantSetting
            ChangeInterfaceHiddenRepeatedly(setting)
        End Sub
        ''' <summary>
        ''' パルス用インタフェースの非表示設定をします(Web同時相互タイプ以外)
        ''' </summary>
        ''' <param name="setting"></param>
        Private Sub ChangeInterfaceHiddenRepeatedly(ByVal setting As ServerSetting)
            ' Unhides eight rows per interface in use. For example, a PulseCount of 2 unhides rows
            ' 0 to 15.
            For interfaceIndex As Integer = 0 To setting.PulseCount - 1
                For channelIndex As Integer = 0 To 7
                    Me.Sheets.Rows(interfaceIndex * 8 + channelIndex).Hidden = False
                Next
            Next
            ' Interfaces from PulseCount up to the end of the PulseInterface array keep their rows
            ' hidden and get default cell values: IOFunctions.None, 0, an empty string and 0. Only
            ' the sheet cells change here, not the Channel objects.
            For interfaceIndex As Integer = setting.PulseCount To setting.PulseInterface.Length - 1
                For channelIndex As Integer = 0 To 7
                    Me.Sheets.SetValue(0, interfaceIndex * 8 + channelIndex, IOFunctions.None)
                    Me.Sheets.SetValue(1, interfaceIndex * 8 + channelIndex, 0)
                    Me.Sheets.SetValue(2, interfaceIndex * 8 + channelIndex, "")
                    Me.Sheets.SetValue(3, interfaceIndex * 8 + channelIndex, 0)
                Next
            Next
        End Sub
        ''' <summary>
        ''' パルス用インタフェースの非表示設定をします(Web同時相互タイプ以外)
        ''' </summary>
        ''' <param name="setting"></param>
        Private Sub ChangeInterfaceHiddenRepeatedlyTsc128(ByVal setting As ServerSetting)
            ' The eight built-in rows (248–255) are always shown on TouchScreen128, whatever
            ' PulseCount is.
            For channelIndex As Integer = 0 To 7
                Me.Sheets.Rows(TouchScreenTypeCT128DisplayStartRow + channelIndex).Hidden = False
            Next

            ' Expansion interfaces start right after the built-in block. Interface 1, channel 0
            ' lands on row 256 + 8 = 264.
            Dim iRow = 256
            Dim interfaceIndex As Integer
            For interfaceIndex = 0 To setting.PulseCount - 1
                For channelIndex As Integer = 0 To 7
                    Me.Sheets.Rows(iRow + interfaceIndex * 8 + channelIndex).Hidden = False
                Next
            Next
            ' The upper bound 3 fixes the TouchScreen128 expansion area at four interfaces, rows
            ' 256–287. Unused ones get the same default values as in
            ' ChangeInterfaceHiddenRepeatedly.
            For interfaceIndex = setting.PulseCount To 3
                For channelIndex As Integer = 0 To 7
                    Me.Sheets.SetValue(0, iRow + interfaceIndex * 8 + channelIndex, IOFunctions.None)
                    Me.Sheets.SetValue(1, iRow + interfaceIndex * 8 + channelIndex, 0)
                    Me.Sheets.SetValue(2, iRow + interfaceIndex * 8 + channelIndex, "")
                    Me.Sheets.SetValue(3, iRow + interfaceIndex * 8 + channelIndex, 0)
                Next
            Next
        End Sub
        ''' <summary>
        ''' True only for rows 248 through 255, the TouchScreen128 built-in block. The check does
        ''' not look at the system type, so those row numbers count as built-in on any system.
        ''' </summary>
        Public Function CheckBuiltInIOInputRowTsc128(ByVal row As Integer) As Boolean

            If (TouchScreenTypeCT128DisplayStartRow <= row) AndAlso (row < 256) Then
                CheckBuiltInIOInputRowTsc128 = True
            Else
                CheckBuiltInIOInputRowTsc128 = False
            End If

        End Function
        ''' <summary>
        ''' Row where pulse data begins: 248 on TouchScreen128 and 0 on every other system.
        ''' </summary>
        Public ReadOnly Property GetStartRow() As Integer
            Get
                Dim result As Integer
                Select Case Settings.SystemType
                    Case SystemTypes.TouchScreen128

                        result = TouchScreenTypeCT128DisplayStartRow

                    Case Else

                        result = 0

                End Select

                Return result
            End Get
        End Property
        ''' <summary>
        ''' Number of built-in rows ahead of the expansion rows: 8 on TouchScreen128 and 0
        ''' otherwise.
        ''' </summary>
        Public ReadOnly Property GetBuiltInRow() As Integer
            Get
                Dim result As Integer
                Select Case Settings.SystemType
                    Case SystemTypes.TouchScreen128

                        result = BuildInIORowCount

                    Case Else

                        result = 0

                End Select

                Return result
            End Get
        End Property

        ''' <summary>
        ''' Position 31 always means the first built-in pulse interface, and chPos picks its
        ''' channel. On TouchScreen128, other positions are first reduced by 32, so 33 becomes
        ''' interface 1. In Japan, TouchScreen and TouchScreen1Series read from the controller's
        ''' built-in pulse interfaces. Everything else reads from the given setting.
        ''' </summary>
        Public Function GetChannel(ByVal setting As ServerSetting, ByVal unitPos As Integer, ByVal chPos As Integer) As Channel
            If unitPos = BuildInIOUnitPosition Then
                Return Settings.ControllerBuildInSetting.IOInterfacePulse(0).Channels(chPos)
            Else
                If Settings.SystemType = SystemTypes.TouchScreen128 Then
                    ' Because of operator precedence this subtracts 32 (31 + 1), not 31 followed
                    ' by adding 1.
                    unitPos -= BuildInIOUnitPosition + 1
                End If
                If Settings.CountryType = CountryTypes.Japan Then
                    If Settings.SystemType = SystemTypes.TouchScreen OrElse Settings.SystemType = SystemTypes.TouchScreen1Series Then
                        Return Settings.ControllerBuildInSetting.PulseInterface(unitPos).Channels(chPos)
                    End If
                End If
                Return setting.PulseInterface(unitPos).Channels(chPos)
            End If
        End Function

        ''' <summary>
        ''' 見出しをセットします(Web同時相互タイプ)
        ''' </summary>
        ''' <param name="selectedIndex"></param>
        Public Sub SetHeaderWebBased(ByVal selectedIndex As Integer)
            ' Header captions come from the selected web server's interfaces. The built-in flag is
            ' False because web-based servers have no controller built-in interfaces here.
            Dim setting As ServerSetting = Settings.ServerSettings(selectedIndex)
            SetHeaderRepeatedly(setting, False)
        End Sub
        ''' <summary>
        ''' 見出しをセットします(Web同時相互タイプ以外)
        ''' </summary>
        Public Sub SetHeaderTouchScreen(ByVal selectedIndex As Integer)
            ' Uses the same source selection as ChangeInterfaceHiddenTouchScreen. In Japan the
            ' controller path passes True, so captions come from the built-in pulse interfaces.
            If Settings.CountryType = CountryTypes.Other AndAlso Settings.SystemType = SystemTypes.TouchScreen Then
                Dim setting As ServerSetting = Settings.IntelligentServerSettings(selectedIndex)
                SetHeaderRepeatedly(setting, False)
            Else
                If selectedIndex <> 1 Then
                    Dim setting As ServerSetting = Settings.ControllerSetting
                    SetHeaderRepeatedly(setting, Settings.CountryType = CountryTypes.Japan)
                End If
            End If
        End Sub
        ''' <summary>
        ''' 見出しをセットします(Web同時相互タイプ以外)
        ''' </summary>
        Public Sub SetHeaderTouchScreen128()
            ' TouchScreen128 captions cover only expansion rows from 256. The built-in row
            ' captions are written by SetValueRepeatedlyTsc128.
            Dim setting As ServerSetting = Settings.ControllerSetting
            SetHeaderRepeatedlyTsc128(setting)
        End Sub
        ''' <summary>
        ''' 見出しをセットします(相互タイプ)
        ''' </summary>
        Public Sub SetHeaderCompliant()
            ' Compliant systems have a single settings block, so no index is needed.
            Dim setting As ServerSetting = Settings.CompliantSetting
            SetHeaderRepeatedly(setting, False)
        End Sub
        ''' <summary>
        ''' 見出しをセットします(Web同時相互タイプ以外)
        ''' </summary>
        ''' <param name="setting"></param>
        ''' <param name="controllerBuiildIn">制御あり国向けの場合、CT内蔵パルス用インタフェースならTrue</param>
        Private Sub SetHeaderRepeatedly(ByVal setting As ServerSetting, ByVal controllerBuiildIn As Boolean)
            ' The loop count always comes from setting.PulseCount, even when the interfaces are
            ' taken from the built-in settings. So the built-in PulseInterface array must have at
            ' least PulseCount entries.
            For interfaceIndex As Integer = 0 To setting.PulseCount - 1
                Dim [interface] As RelayInterface
                If controllerBuiildIn Then
                    [interface] = Settings.ControllerBuildInSetting.PulseInterface(interfaceIndex)
                Else
                    [interface] = setting.PulseInterface(interfaceIndex)
                End If
                For channelIndex As Integer = 0 To [interface].Channels.Length - 1
                    ' The caption goes in row header column 1, on the row at interface*8 +
                    ' channel. Example: interface 2, channel 3 is row 19.
                    Dim row = Me.Sheets.Rows(interfaceIndex * 8 + channelIndex)
                    Dim channel = [interface].Channels(channelIndex)
                    Me.Sheets.RowHeaders(1, row.Index).Caption = channel.Name
                Next
            Next
        End Sub
        Private Sub SetHeaderRepeatedlyTsc128(ByVal setting As ServerSetting)

            Dim iRow = 256
            Dim interfaceIndex As Integer
            ' Mirrors SetHeaderRepeatedly with a 256-row offset and no built-in switch. Interface
            ' 0, channel 5 gets its caption on row 261.
            For interfaceIndex = 0 To setting.PulseCount - 1
                Dim [interface] As RelayInterface
                [interface] = setting.PulseInterface(interfaceIndex)
                For channelIndex As Integer = 0 To [interface].Channels.Length - 1
                    Dim row = Me.Sheets.Rows(iRow + interfaceIndex * 8 + channelIndex)
                    Dim channel = [interface].Channels(channelIndex)
                    Me.Sheets.RowHeaders(1, row.Index).Caption = channel.Name
                Next
            Next
        End Sub

#End Region

#Region "名前設定"
        ''' <summary>
        '''     名前をセットします(Web同時相互タイプ)
        ''' </summary>
        Private Sub SetNameWebBased()
            ' Names every channel of every web server, not just the selected one, so this must run
            ' before the sheet shows any server.
            For serverIndex As Integer = 0 To Settings.ServerSettings.Count - 1
                For interfaceIndex As Integer = 0 To Settings.ServerSettings(serverIndex).PulseCount - 1
                    Dim [interface] = Settings.ServerSettings(serverIndex).PulseInterface(interfaceIndex)
                    For channelIndex As Integer = 0 To [interface].Channels.Length - 1
                        ' The name pattern is WHE-server-interfaceNo_channel, with a 1-based
                        ' server and channel. For example, serverIndex 1, InterfaceNo 3 and
                        ' channelIndex 0 give "WHE-2-3_1".
                        [interface].Channels(channelIndex).Name = String.Format("WHE-{0}-{1}_{2}", _
                                                                              serverIndex + 1, _
                                                                              [interface].InterfaceNo, _
                                                                              channelIndex + 1)
                    Next
                Next
            Next
        End Sub
        ''' <summary>
        '''     名前をセットします(Web同時相互タイプ以外)
        ''' </summary>
        Private Sub SetNameTouchScreen()
            ' The intelligent-server branch loops up to SystemSetting.GatewayCount, not the size
            ' of IntelligentServerSettings, so that list must hold at least GatewayCount entries.
            ' Names follow the same WHE-server-interface_channel pattern as the web-based names.
            If Settings.CountryType = CountryTypes.Other AndAlso Settings.SystemType = SystemTypes.TouchScreen Then
                For serverIndex As Integer = 0 To Settings.SystemSetting.GatewayCount - 1
                    For interfaceIndex As Integer = 0 To Settings.IntelligentServerSettings(serverIndex).PulseCount - 1
                        Dim [interface] = Settings.IntelligentServerSettings(serverIndex).PulseInterface(interfaceIndex)
                        For channelIndex As Integer = 0 To [interface].Channels.Length - 1
                            [interface].Channels(channelIndex).Name = String.Format("WHE-{0}-{1}_{2}", _
                                                                                  serverIndex + 1, _
                                                                                  [interface].InterfaceNo, _
                                                                                  channelIndex + 1)
                        Next
                    Next
                Next

            Else
                ' The loop count comes from ControllerSetting.PulseCount even when Japan takes its
                ' interfaces from the built-in settings.
                For interfaceIndex As Integer = 0 To Settings.ControllerSetting.PulseCount - 1

                    Dim [interface] As RelayInterface = New RelayInterface

                    If Settings.CountryType = CountryTypes.Japan Then
                        [interface] = Settings.ControllerBuildInSetting.PulseInterface(interfaceIndex)
                    Else
                        [interface] = Settings.ControllerSetting.PulseInterface(interfaceIndex)
                    End If

                    For channelIndex As Integer = 0 To [interface].Channels.Length - 1
                        Dim channel = [interface].Channels(channelIndex)
                        ' TouchScreen uses the WHJ pattern without a server number. InterfaceNo 2
                        ' with channel index 0 gives "WHJ-2_1". TouchScreen1Series uses WHE-1,
                        ' giving "WHE-1-2_1".
                        If Settings.SystemType = SystemTypes.TouchScreen Then
                            channel.Name = String.Format("WHJ-{0}_{1}", _
                                                         [interface].InterfaceNo, _
                                                         channelIndex + 1)
                        Else
                            channel.Name = String.Format("WHE-1-{0}_{1}", _
                                                         [interface].InterfaceNo, _
                                                         channelIndex + 1)
                        End If

                    Next
                Next
            End If
        End Sub
        ''' <summary>
        '''     名前をセットします(Web同時相互タイプ以外)
        ''' </summary>
        Private Sub SetNameTouchScreen128()
            ' Expansion interfaces get WHE-1 names. For example, InterfaceNo 4 with channel index
            ' 7 gives "WHE-1-4_8".
            For interfaceIndex As Integer = 0 To Settings.ControllerSetting.PulseCount - 1
                Dim [interface] = Settings.ControllerSetting.PulseInterface(interfaceIndex)
                For channelIndex As Integer = 0 To [interface].Channels.Length - 1
                    [interface].Channels(channelIndex).Name = String.Format("WHE-1-{0}_{1}", _
                                                                              [interface].InterfaceNo, _
                                                                              channelIndex + 1)
                Next
            Next
            ' Built-in channels are named only by their 1-based channel number, such as "CT_IN-1"
            ' to "CT_IN-8". So every built-in interface reuses the same names.
            For interfaceIndex As Integer = 0 To Settings.ControllerBuildInSetting.IOInterfacePulse.Length - 1
                Dim [interface] = Settings.ControllerBuildInSetting.IOInterfacePulse(interfaceIndex)
                For channelIndex As Integer = 0 To [interface].Channels.Length - 1

                    [interface].Channels(channelIndex).Name = String.Format("CT_IN-{0}", channelIndex + 1)

                Next
            Next
        End Sub
        ''' <summary>
        '''     名前をセットします(相互タイプ)
        ''' </summary>
        Private Sub SetNameCompliant()
            ' Compliant names use server number 1, the same as the single-controller pattern.
            For interfaceIndex As Integer = 0 To Settings.CompliantSetting.PulseCount - 1
                Dim [interface] = Settings.CompliantSetting.PulseInterface(interfaceIndex)
                For channelIndex As Integer = 0 To [interface].Channels.Length - 1
                    [interface].Channels(channelIndex).Name = String.Format("WHE-1-{0}_{1}", _
                                                                          [interface].InterfaceNo, _
                                                                          channelIndex + 1)
                Next
            Next
        End Sub
#End Region

#Region "値設定"
        ''' <summary>
        ''' 値をセットします(Web同時相互タイプ)
        ''' </summary>
        ''' <param name="selectedIndex"></param>
        Private Sub SetValueWebBased(ByVal selectedIndex As Integer)
            ' The values come from the web server chosen by selectedIndex.
            Dim setting As ServerSetting = Settings.ServerSettings(selectedIndex)
            SetValueRepeatedly(setting, False)
        End Sub
        ''' <summary>
        ''' 値をセットします(Web同時相互タイプ以外)
        ''' </summary>
        Private Sub SetValueTouchScreen(ByVal selectedIndex As Integer)
            ' Unlike the header and hidden helpers, selectedIndex 1 is not skipped here. On the
            ' controller path the rows are filled whatever the index.
            If Settings.CountryType = CountryTypes.Other AndAlso Settings.SystemType = SystemTypes.TouchScreen Then
                Dim setting As ServerSetting = Settings.IntelligentServerSettings(selectedIndex)
                SetValueRepeatedly(setting, False)
            Else
                Dim setting As ServerSetting = Settings.ControllerSetting
                SetValueRepeatedly(setting, Settings.CountryType = CountryTypes.Japan)
            End If
        End Sub
        ''' <summary>
        ''' 値をセットします(Web同時相互タイプ以外)
        ''' </summary>
        Private Sub SetValueTouchScreen128()
            ' TouchScreen128 fills the built-in rows and the expansion rows together.
            Dim setting As ServerSetting = Settings.ControllerSetting
            SetValueRepeatedlyTsc128(setting)
        End Sub

        ''' <summary>
        ''' 値をセットします(相互タイプ)
        ''' </summary>
        Private Sub SetValueCompliant()
            ' Compliant values always come from CompliantSetting.
            Dim setting As ServerSetting = Settings.CompliantSetting
            SetValueRepeatedly(setting, False)
        End Sub
        ''' <summary>
        ''' 値をセットします(Web同時相互タイプ以外)
        ''' </summary>
        ''' <param name="setting"></param>
        ''' <param name="controllerBuiildIn">制御あり国向けの場合、CT内蔵パルス用インタフェースならTrue</param>
        Private Sub SetValueRepeatedly(ByVal setting As ServerSetting, ByVal controllerBuiildIn As Boolean)
            ' Iterates the full PulseInterface array, not just PulseCount. Rows of unused
            ' interfaces also get their channel's values and Tag, overwriting the defaults that
            ' ChangeInterfaceHidden wrote if it ran first.
            For interfaceIndex As Integer = 0 To setting.PulseInterface.Length - 1
                Dim [interface] As RelayInterface
                If controllerBuiildIn Then
                    [interface] = Settings.ControllerBuildInSetting.PulseInterface(interfaceIndex)
                Else
                    [interface] = setting.PulseInterface(interfaceIndex)
                End If
                For channelIndex As Integer = 0 To [interface].Channels.Length - 1
                    Dim row = Me.sheets.Rows(interfaceIndex * 8 + channelIndex)
                    Dim channel = [interface].Channels(channelIndex)
                    ' Storing the Channel in Tag links the row to the settings object.
                    ' CheckUsedIoFunction later depends on this link.
                    row.Tag = channel
                    Me.sheets.RowHeaders(1, row.Index).Caption = channel.Name
                    ' The column order is fixed here: 0 is IO function, 1 pulse constant, 2
                    ' display name, 3 serial number. The clearing code and ChangeBuildInIOEnable
                    ' use the same numbering.
                    Me.Sheets.SetValue(0, row.Index, channel.IOFunction)
                    Me.Sheets.SetValue(1, row.Index, channel.PulseConstants)
                    Me.Sheets.SetValue(2, row.Index, channel.DisplayName)
                    Me.Sheets.SetValue(3, row.Index, channel.SerialNo)
                Next
            Next
        End Sub
        Private Sub SetValueRepeatedlyTsc128(ByVal setting As ServerSetting)

            Dim interfaceIndex As Integer
            Dim IRow = 256
            ' Always reads four expansion interfaces (indexes 0–3), so setting.PulseInterface must
            ' have at least four entries, whatever PulseCount is.
            For interfaceIndex = 0 To 3
                Dim [interface] As RelayInterface
                [interface] = setting.PulseInterface(interfaceIndex)
                For channelIndex As Integer = 0 To [interface].Channels.Length - 1
                    ' Interface 3, channel 7 lands on row 256 + 24 + 7 = 287, the last expansion
                    ' row.
                    Dim row = Me.sheets.Rows(IRow + interfaceIndex * 8 + channelIndex)
                    Dim channel = [interface].Channels(channelIndex)

                    row.Tag = channel
                    Me.sheets.RowHeaders(1, row.Index).Caption = channel.Name
                    Me.Sheets.SetValue(0, row.Index, channel.IOFunction)
                    Me.Sheets.SetValue(1, row.Index, channel.PulseConstants)
                    Me.Sheets.SetValue(2, row.Index, channel.DisplayName)
                    Me.Sheets.SetValue(3, row.Index, channel.SerialNo)
                Next
            Next

            '内蔵インターフェース
            For interfaceIndex = 0 To Settings.ControllerBuildInSetting.IOInterfacePulse.Length - 1
                Dim [interface] As RelayInterface
                [interface] = Settings.ControllerBuildInSetting.IOInterfacePulse(interfaceIndex)
                For channelIndex As Integer = 0 To [interface].Channels.Length - 1
                    ' Built-in channel c always goes to row 248 + c, whichever built-in interface
                    ' it comes from.
                    Dim row = Me.sheets.Rows(TouchScreenTypeCT128DisplayStartRow + channelIndex)
                    Dim channel = [interface].Channels(channelIndex)

                    row.Tag = channel
                    Me.sheets.RowHeaders(1, row.Index).Caption = channel.Name
                    Me.Sheets.SetValue(0, row.Index, channel.IOFunction)
                    Me.Sheets.SetValue(1, row.Index, channel.PulseConstants)
                    Me.Sheets.SetValue(2, row.Index, channel.DisplayName)
                    Me.Sheets.SetValue(3, row.Index, channel.SerialNo)
                Next
            Next


        End Sub
#End Region

#Region "行削除 "

        ''' <summary>
        ''' パルスインターフェイスの行削除 をできるかを返します。
        ''' </summary>
        ''' <param name="rowIndex"></param>
        ''' <param name="ioFunction">設定しようとしているＩＯ機能</param>
        ''' <returns></returns>
        Public Function CheckUsedIoFunction(ByVal rowIndex As Integer, ByVal ioFunction As IOFunctions) As Boolean


            ' チャンネル構成が無ければ何もしない。
            If Me.sheets.Rows(rowIndex).Tag Is Nothing Then
                ' A row that SetValue never filled has no channel, so it is reported as not in
                ' use.
                Return False
            End If
            Dim pulseChannel = DirectCast(Me.sheets.Rows(rowIndex).Tag, Channel)

            ' -1 marks that the channel has not yet been found among the server settings. When it
            ' is still -1 after the search, the power meter comparisons below are made against -1.
            Dim iInterfaceUniqueNo As Integer = -1
            ' The search covers only Settings.ServerSettings, whatever the system type. It matches
            ' by Channel.Equals against the Channel stored in the row Tag.
            For serverIndex As Integer = 0 To Settings.ServerSettings.Count - 1
                Dim serverSetting = Settings.ServerSettings(serverIndex)
                For iInterfaceIndex As Integer = 0 To serverSetting.PulseCount - 1
                    Dim [interface] = serverSetting.PulseInterface(iInterfaceIndex)
                    For channelIndex As Integer = 0 To [interface].Channels.Length - 1
                        Dim channel = [interface].Channels(channelIndex)
                        Dim isSame = pulseChannel.Equals(channel)
                        If isSame Then


                            Dim channelNo = 0
                            If Settings.SystemType = SystemTypes.WebBased Then
                                ' For WebBased the number is 1-based, with four interfaces per
                                ' server and eight channels per interface. Server 1, interface 2,
                                ' channel 3 gives (1*4 + 2)*8 + 3 + 1 = 52.
                                channelNo = (serverIndex * 4 + iInterfaceIndex) * 8 + channelIndex + 1
                                iInterfaceUniqueNo = channelNo
                                ' Leaves only the channel loop. The checks after the interface and
                                ' server loops then stop the outer loops once a number is set.
                                Exit For
                            End If

                            ' Other system types get the number from Settings, with the pulse
                            ' interface type passed as IFFunctions.Pulse.
                            iInterfaceUniqueNo = Settings.GetInterfaceUniqueNo(serverIndex, iInterfaceIndex, channelIndex, IFFunctions.Pulse)

                            Exit For
                        End If
                    Next

                    If iInterfaceUniqueNo <> -1 Then
                        Exit For
                    End If

                Next

                If iInterfaceUniqueNo <> -1 Then
                    Exit For
                End If

            Next


            ' Only PowerMeter is checked. Any other IO function falls through and returns False.
            Select Case ioFunction

                Case IOFunctions.PowerMeter

                    ' Returns True as soon as any indoor unit, then any outdoor unit, references
                    ' this channel number as its power meter channel.
                    For Each indoor In Settings.ZoneSetting.GetIndoorList
                        If indoor.PowerMeterChannel = iInterfaceUniqueNo Then
                            Return True
                        End If
                    Next
                    For Each outdoor As OutdoorSetting In Settings.OutdoorSettings
                        If outdoor.PowerMeterChannel = iInterfaceUniqueNo Then
                            Return True
                        End If
                    Next

            End Select

            Return False
        End Function

#End Region

#Region " SelectionChanged用 "
        ''' <summary>
        ''' SelectionChanged用の処理をします。
        ''' </summary>
        Public Sub NumberingPowerMeterNo(ByVal serverIndex As Integer)
            ' Serial numbers are assigned in the settings first, so the refill that follows shows
            ' them.
            NumberingPowerMeterNo()
            Try
                ' Reentrant is switched off only while the sheet is refilled, and Finally restores
                ' it even when SetValue throws.
                Me.Sheets.Reentrant = False
                SetValue(serverIndex)
            Finally
                Me.Sheets.Reentrant = True
            End Try
        End Sub

        ''' <summary>
        ''' パワーメーター通番の採番をします。
        ''' </summary>
        Public Sub NumberingPowerMeterNo()

            ' Gathers every interface channel whose IO function is PowerMeter, through
            ' SettingUtility.
            Dim targetChannels As IEnumerable(Of InterfaceDetail) = _
                SettingUtility.GetTargetInterfaces(Me.Settings, IOFunctions.PowerMeter)

            For Each target In targetChannels
                ' Only channels without a serial number (0) get one. Existing numbers are kept, so
                ' calling this again changes nothing when all are set. If GetPowerMeterSerialNo
                ' finds no free number it returns 0, and the channel stays unnumbered.
                If target.Channel.SerialNo = 0 Then
                    target.Channel.SerialNo = GetPowerMeterSerialNo(targetChannels)
                End If
            Next
        End Sub

        ''' <summary>
        ''' 最後に採番したデータは覚えておいて、なるべく少ないシリアルNoに採番する仕様とする。
        ''' また、すべて使用済みなら 0 を返す。
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Private Function GetPowerMeterSerialNo(ByVal channels As IEnumerable(Of InterfaceDetail)) As Integer

            ' Collects the positive serial numbers in use. Zeros are left out, so unnumbered
            ' channels do not block any value.
            Dim serialNos As New List(Of Integer)
            For Each item In channels

                If item.Channel.SerialNo > 0 Then
                    serialNos.Add(item.Channel.SerialNo)
                End If

            Next

            ' The upper bound of the serial range comes from ConstUtility for the current
            ' settings. The search runs over 1 to that bound.
            Dim lastSerialNo As Integer = ConstUtility.GetMaxInterfacePowerMeter(Me.Settings)
            Dim lastNumber As Integer = Me.Settings.OptionSetting.LastPowerMeterSerialNo

            ' A saved position at or beyond the bound is reset to 0, so the first scan starts from
            ' 1.
            If lastNumber >= lastSerialNo Then
                lastNumber = 0
            End If

            ' The search starts just after the last assigned number and wraps around. Example:
            ' bound 5, last 3, used {1,2,4,5}. The scan 4..5 finds nothing, then 1..3 finds 3,
            ' which is returned and saved. Saving each result makes the next call in
            ' NumberingPowerMeterNo start after it. With bound 4, last 0 and nothing used, two
            ' calls give 1 and then 2.
            For i = lastNumber + 1 To lastSerialNo
                If serialNos.Contains(i) = False Then
                    Me.Settings.OptionSetting.LastPowerMeterSerialNo = i
                    Return i
                End If
            Next

            ' The second pass covers the numbers at or below the saved position, completing the
            ' wrap-around.
            For i = 1 To lastNumber
                If serialNos.Contains(i) = False Then
                    Me.Settings.OptionSetting.LastPowerMeterSerialNo = i
                    Return i
                End If
            Next

            'すべて採番されていたら。
            Return 0
        End Function

#End Region
    End Class
End Namespace
