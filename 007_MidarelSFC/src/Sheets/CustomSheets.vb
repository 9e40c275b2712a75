' Builds a settings grid with one row per custom or generic indoor unit and assigns outdoor unit
' numbers to those units. SetValue rebuilds the rows and tags each row with its IndoorSetting, so
' later methods read and update that same object. It also sets each unit's OutdoorUnitNo according
' to the system type, and writes 0 where a number is still to be handed out.
' NumberingSerialNoMissing then goes over the same rows, replaces those zeros with the next free
' number on each server, and saves the last number given so that later runs continue from it.
Imports Midarel.Entity
Imports Midarel.SFC.Utility

Namespace Sheets
    ''' <summary>
    ''' ユーザー指定シート(Plugin)
    ''' </summary>
    Public Class CustomSheets
        Inherits AbstractSheets

        ''' <summary>
        ''' Highest outdoor number NumberingSerialNoMissing hands out on each server for system
        ''' types outside the touch screen and compliant groups; those two groups use their own
        ''' limits below.
        ''' </summary>
        Private Const OutdoorMaxParentUnit As Integer = 48
        Private Const OutdoorMaxParentUnitTsc As Integer = 512
        Private Const OutdoorMaxParentUnitCm As Integer = 48
        ''' <summary>
        ''' An OutdoorUnitNo of 0 marks a unit that is still waiting for a number: SetValue writes
        ''' it for newer touch screen setups, and NumberingSerialNoMissing replaces it.
        ''' </summary>
        Private Const OutdoorNoTouchScreenCT As Integer = 0

        ''' <summary>
        ''' Equipment catalogue used to look up the indoor and outdoor capacity records shown in
        ''' column 1.
        ''' </summary>
        Private _equipment As EquipmentEntity

        Public Sub New(ByVal sheets As SFC.UI.Forms.Control.SettingSheet, ByVal settings As Settings, equipment As EquipmentEntity)
            MyBase.New(sheets, settings)
            _equipment = equipment
        End Sub

        ''' <summary>
        ''' Rebuilds the grid from scratch, and the Finally makes EndOperation run even if a lookup
        ''' throws. Besides filling cells, it writes OutdoorUnitNo back onto each IndoorSetting.
        ''' </summary>
        Public Overrides Sub SetValue()
            Try
                Me.BeginOperation()
                ' Clearing first stops repeated calls from stacking duplicate rows. Rows are then
                ' appended one at a time, so after each increment the new row's index is MaxRows
                ' minus one.
                Me.Sheets.MaxRows = 0

                '左部シート
                For Each room In Settings.ZoneSetting.GetIndoorList()
                    If room.IsCustom OrElse room.IsGeneric Then
                        Me.Sheets.MaxRows += 1
                        Dim row = Me.Sheets.MaxRows - 1
                        '32:集中コントローラceはtagをINDOORで持つ
                        Me.Sheets.Rows(row).Tag = room

                        ' Must come after the Tag assignment, because ChangePowerMeterChannelItem
                        ' reads the room back from the row tag.
                        ChangePowerMeterChannelItem(row)

                        '0.機種
                        Me.Sheets.SetValue(0, row, room.ModelID)

                        '1.室内キャパシティ
                        Dim indoor As IndoorCapacity = _equipment.GetIndoorCapacity(CInt(room.ModelType), room.CapacityNo)
                        ' If no capacity record matches, column 1 stays empty. For general-purpose
                        ' units, the outdoor name written here is overwritten by the model name.
                        If indoor IsNot Nothing Then
                            Dim outdoor As OutdoorCapacity = _equipment.GetOutdoorCapacity(CInt(room.UnitType), indoor.OutdoorNo)
                            If outdoor IsNot Nothing Then
                                Me.Sheets.SetValue(1, row, outdoor.Name)
                            End If

                            '汎用ACの場合、対応機種をセット
                            If room.ModelType = ModelTypes.GeneralPurpose Then
                                Me.Sheets.SetValue(1, row, room.ModelName)
                            End If
                        End If

                        '3.親ユニット
                        Select Case Settings.SystemType
                            Case SystemTypes.Compliant, SystemTypes.Compliant0Series, SystemTypes.Compliant1Series
                                room.OutdoorUnitNo = GetCustomOutdoorNo(room.ModelType)
                            Case SystemTypes.TouchScreen1Series, SystemTypes.TouchScreen0Series, SystemTypes.TouchScreen128
                                room.OutdoorUnitNo = GetCustomOutdoorNo(room.ModelType)
                                ' On newer touch screen setups the number computed above is
                                ' replaced by 0, so that NumberingSerialNoMissing assigns one.
                                If SettingUtility.CheckTouchScreenNewVersion(Settings) Then
                                    room.OutdoorUnitNo = OutdoorNoTouchScreenCT
                                End If
                            Case SystemTypes.TouchScreen
                                room.OutdoorUnitNo = GetCustomOutdoorNo(room.ModelType)
                            Case SystemTypes.WebBased
                                room.OutdoorUnitNo = GetCustomOutdoorNo(room.ModelType)
                            ' For these system types OutdoorUnitNo keeps whatever value the
                            ' setting already had.
                            Case SystemTypes.ChillerRemote
                            Case SystemTypes.BACnet
                            Case SystemTypes.LonWorks
                            Case SystemTypes.Modbus
                            Case SystemTypes.IVuInterface
                            Case SystemTypes.WifiControl

                        End Select

                        '4.系統区分
                        Me.Sheets.SetValue(2, row, 1)
                        '5.MC接続位置（RC / CH）
                        Me.Sheets.SetValue(3, row, room.PowerMeterChannel)
                        '6.ファイル出力対象
                        Me.Sheets.SetValue(4, row, room.FileWrite)
                        '7.室外機No.
                        Me.Sheets.SetValue(5, row, room.OutdoorUnitNo)
                    End If
                Next

            Finally
                Me.EndOperation()
            End Try
        End Sub

        Public Function GetCustomOutdoorNo(ByVal modelType As ModelTypes) As Integer
            ' The grid views number custom units by the same rule.
            Return ConstUtility.GetCustomOutdoorNo(Me.Settings, modelType)
        End Function

        ''' <summary>
        ''' Gives each row whose OutdoorUnitNo is 0 the next unused number on its server. It walks
        ''' up from the last number given there and wraps to 1 after the limit. SetValue must have
        ''' run first, because every row's Tag is cast to IndoorSetting.
        ''' </summary>
        Public Sub NumberingSerialNoMissing()
            Dim subUnitCount As Integer = 0
            Dim outdoorMax As Integer = 0
            ' Touch screen and compliant setups keep a single counter; other types keep one
            ' counter per server setting.
            Select Case Settings.SystemType
                Case SystemTypes.TouchScreen1Series, SystemTypes.TouchScreen0Series, SystemTypes.TouchScreen128
                    subUnitCount = 1
                    outdoorMax = OutdoorMaxParentUnitTsc
                Case SystemTypes.Compliant, SystemTypes.Compliant0Series, SystemTypes.Compliant1Series
                    subUnitCount = 1
                    outdoorMax = OutdoorMaxParentUnitCm
                Case Else
                    subUnitCount = Settings.ServerSettings.Count
                    outdoorMax = OutdoorMaxParentUnit
            End Select

            '最後に採番した番号リスト作成
            Dim unitList As New Dictionary(Of Integer, Integer)
            ' LastOutdoorUnitNo holds one comma-separated counter per server, for example "12,3"
            ' for two servers.
            Dim lastStr() = Settings.OptionSetting.LastOutdoorUnitNo.Split(","c)
            ' If the stored list's length no longer matches the counter count, the list is
            ' discarded and every counter restarts at 0.
            If lastStr.Length = subUnitCount Then
                For intCnt = 0 To lastStr.Length - 1
                    unitList.Add(intCnt, Convert.ToInt32(lastStr(intCnt)))
                Next
            Else
                For intCnt = 0 To subUnitCount - 1
                    unitList.Add(intCnt, 0)
                Next
            End If

            '既設定のサブ番号を収集
            Dim recentList As New Dictionary(Of Integer, List(Of Integer))
            ' Numbers already taken on each server come from the outdoor units' LocalSerialNo and
            ' the custom units' current OutdoorUnitNo; duplicates are dropped.
            For Each outdoor As OutdoorSetting In Settings.OutdoorSettings
                If Not recentList.ContainsKey(outdoor.Server) Then
                    recentList.Add(outdoor.Server, New List(Of Integer))
                End If

                If Not recentList(outdoor.Server).Contains(outdoor.LocalSerialNo) Then
                    recentList(outdoor.Server).Add(outdoor.LocalSerialNo)
                End If
            Next
            For Each room As IndoorSetting In Settings.ZoneSetting.GetIndoorList()
                If room.IsCustom OrElse room.IsGeneric Then
                    If Not recentList.ContainsKey(room.Server) Then
                        recentList.Add(room.Server, New List(Of Integer))
                    End If
                    If Not recentList(room.Server).Contains(room.OutdoorUnitNo) Then
                        recentList(room.Server).Add(room.OutdoorUnitNo)
                    End If
                End If
            Next

            '採番
            For row = 0 To Me.Sheets.Rows.Count - 1
                Dim room As IndoorSetting = CType(Me.Sheets.Rows(row).Tag, IndoorSetting)

                If room.OutdoorUnitNo = OutdoorNoTouchScreenCT Then
                    ' Counters are keyed from 0 upward, so room.Server is used directly as the
                    ' counter index.
                    Dim num As Integer = unitList(room.Server)
                    Dim tries As Integer = 0

                    ' Example with a limit of 48, a last number of 47, and 48 and 1 already taken:
                    ' 48 is skipped, the walk wraps to 1, which is also skipped, and 2 is assigned
                    ' and becomes the server's last number.
                    Do
                        num += 1
                        If num > outdoorMax Then
                            num = 1
                        End If
                        tries += 1
                        ' Stops without assigning once the walk returns to its start number or has
                        ' made more tries than the limit, so on a full server the unit stays at 0.
                        ' The try limit also ends the walk when the counter starts at 0, a value
                        ' num never reaches.
                        If num = unitList(room.Server) OrElse tries > outdoorMax Then
                            Exit Do
                        ElseIf recentList(room.Server).Contains(num) Then
                            Continue Do
                        Else
                            ' The cell and the IndoorSetting are both updated, and the counter
                            ' moves forward, so the next zero row on this server starts searching
                            ' after this number.
                            Me.Sheets.SetValue(5, row, num)
                            room.OutdoorUnitNo = num
                            unitList(room.Server) = num

                            Exit Do
                        End If
                    Loop
                End If
            Next

            ' Rebuilds the counter string in key order; each value gets a leading comma, and
            ' Substring(1) removes the first one.
            Dim writeStr As String = String.Empty
            For intCnt = 0 To unitList.Count - 1
                writeStr &= String.Format(",{0}", unitList(intCnt).ToString)
            Next
            Settings.OptionSetting.LastOutdoorUnitNo = writeStr.Substring(1)
        End Sub

        ''' <summary>
        ''' For a row tagged with an IndoorSetting, refreshes the column 3 combo using
        ''' IOFunctions.None and the unit's current channel, then disables the cell so it cannot be
        ''' edited on custom rows. Rows without such a tag are left alone.
        ''' </summary>
        Public Sub ChangePowerMeterChannelItem(ByVal row As Integer)
            Dim indoor As IndoorSetting = Me.GetRowTag(Of IndoorSetting)(row)
            If indoor IsNot Nothing Then
                ChangeChannelComboItems(row, 3, IOFunctions.None, indoor.PowerMeterChannel)
                '追加行は無効にする
                Me.Sheets(3, row).Enabled = False
            End If
        End Sub

        ''' <summary>
        ''' Hides column 3, the power meter channel, for TouchScreen and WebBased systems; for other
        ''' types the column's visibility is left as it is.
        ''' </summary>
        Public Sub ChangeCustomHidden()
            Try
                Me.Sheets.BeginOperation()
                Select Case Settings.SystemType
                    Case SystemTypes.TouchScreen
                        Me.Sheets.Columns(3).Hidden = True
                    Case SystemTypes.WebBased
                        Me.Sheets.Columns(3).Hidden = True
                End Select
            Finally
                Me.Sheets.EndOperation()
            End Try
        End Sub

    End Class
End Namespace
