' Builds and edits a spreadsheet grid of control-mode settings, with one row per top-level indoor
' unit. SetValue fills the rows from Settings and stores each IndoorSetting in its row's Tag.
' GetChangedValue, ChangeInitializeTemperature and UpdateTemperatureColumns later read that Tag
' back, so they depend on SetValue having run first. SetEnabledCells and SetHidden decide which
' cells are locked and which columns are hidden, based on the server type and the unit's model.
' Sort and FixedCheckBox only change how the sheet is displayed, not the settings behind it.
Imports VALRIVIA.Framework
Imports VALRIVIA.Framework.UI.Forms.Control
Imports Midarel.Entity
Imports Midarel.SFC.UI.Forms.Control

Namespace Sheets
    Public Class ControlModeSheets
        Inherits AbstractSheets


        ''' <summary>
        ''' Passes the grid and the settings to the base class, which exposes them as Me.Sheets and
        ''' Settings.
        ''' </summary>
        Public Sub New(ByVal sheets As SettingSheet, ByVal settings As Midarel.Entity.Settings)
            MyBase.New(sheets, settings)
        End Sub

        ''' <summary>
        ''' Rebuilds the grid from scratch: MaxRows is reset to 0 and grows by one for each unit
        ''' that is shown. Reentrant is set to False for the bulk writes and restored in Finally, so
        ''' an exception cannot leave it off.
        ''' </summary>
        Public Overrides Sub SetValue()
            Try
                Me.Sheets.Reentrant = False
                Me.Sheets.MaxRows = 0
                '初期表示の処理だけここでコーディング
                For dataCount As Integer = 0 To Settings.ZoneSetting.GetIndoorList.Count - 1
                    Dim indoor As IndoorSetting = Settings.ZoneSetting.GetIndoorList()(dataCount)
                    ' Only units with ParentID 0 get a row. Units with any other parent are
                    ' skipped and cannot be edited on this sheet.
                    If indoor.ParentID = 0 Then

                        Me.Sheets.MaxRows += 1
                        ' The new row is always the last one, at MaxRows - 1 after the increment.
                        ' For the third shown unit, MaxRows becomes 3 and the row index is 2.
                        Dim row As Global.GrapeCity.Win.ElTabelleSheet.Row = Me.Sheets.Rows(Me.Sheets.MaxRows - 1)
                        ' Later handlers map a row back to its settings object through this Tag,
                        ' not through the displayed values.
                        row.Tag = indoor

                        ' ModelID appears both as the row header and in column 0. Sort uses column
                        ' 0 as its secondary key.
                        Me.Sheets.RowHeaders(0, row.Index).Caption = indoor.ModelID.ToString
                        Me.Sheets.SetValue(0, row.Index, indoor.ModelID)
                        Me.Sheets.SetValue(1, row.Index, indoor.InterfaceNo)
                        Me.Sheets.SetValue(2, row.Index, indoor.LineAddress)
                        Me.Sheets.SetValue(3, row.Index, indoor.ModelNo)
                        Me.Sheets.SetValue(4, row.Index, indoor.UnitName)
                        '[モード設定]
                        Me.Sheets.SetValue(5, row.Index, indoor.ControlLink.Mode.ModeHeat) '暖房
                        ' The numeric column positions used here must match the
                        ' ControlModeSettingColumns values that GetChangedValue switches on.
                        ' Otherwise an edit would write to a different property than the one
                        ' displayed.
                        Me.Sheets.SetValue(6, row.Index, indoor.ControlLink.Mode.ModeCool) '冷房
                        Me.Sheets.SetValue(8, row.Index, indoor.ControlLink.Mode.ModeDry) '除湿
                        Me.Sheets.SetValue(7, row.Index, indoor.ControlLink.Mode.ModeFan) '送風
                        Me.Sheets.SetValue(9, row.Index, indoor.ControlLink.Mode.ModeAuto) '自動
                        Me.Sheets.SetValue(10, row.Index, indoor.ControlLink.Mode.TemperatureMIN) '設定温度下限
                        Me.Sheets.SetValue(11, row.Index, indoor.ControlLink.Mode.TemperatureMAX) '設定温度上限
                        '[風向/風量設定]
                        Me.Sheets.SetValue(12, row.Index, indoor.ControlLink.Mode.AirDirection) '風向設定
                        Me.Sheets.SetValue(13, row.Index, indoor.ControlLink.Mode.AirCapacity) '風量設定
                        Me.Sheets.SetValue(14, row.Index, indoor.ControlLink.Mode.AirCapacityAuto) '風量AUTO
                        Me.Sheets.SetValue(15, row.Index, indoor.ControlLink.Mode.AirCapacityHH) '風量HH
                        Me.Sheets.SetValue(16, row.Index, indoor.ControlLink.Mode.AirCapacityH) '風量設定H
                        Me.Sheets.SetValue(17, row.Index, indoor.ControlLink.Mode.AirCapacityL) '風量設定L
                        Me.Sheets.SetValue(18, row.Index, indoor.ControlLink.Mode.AirCapacityHP) '風量HP
                        Me.Sheets.SetValue(19, row.Index, indoor.ControlLink.Mode.AirCapacityLP) '風量LP
                        '風量設定
                        Me.Sheets.SetValue(20, row.Index, indoor.ControlLink.Mode.VentilationStatus) '第三換気(換気機器を使用する場合にチェック)
                        Me.Sheets.SetValue(21, row.Index, indoor.ControlLink.Mode.VentilationCapacityH) '第三換気風量H
                        Me.Sheets.SetValue(22, row.Index, indoor.ControlLink.Mode.VentilationCapacityL) '第三換気風量L
                        Me.Sheets.SetValue(23, row.Index, indoor.ControlLink.Mode.VentilationCapacityU) '第三換気 その他（HH、Liveなど
                        Me.Sheets.SetValue(24, row.Index, indoor.ControlLink.Mode.VentilationModeNormal) '常に換気
                        Me.Sheets.SetValue(25, row.Index, indoor.ControlLink.Mode.VentilationModeHeat) 'サーモオンで換気
                        Me.Sheets.SetValue(26, row.Index, indoor.ControlLink.Mode.VentilationModeAuto) 'AUTOモードで換気
                        Me.Sheets.SetValue(27, row.Index, indoor.ControlLink.Mode.VentilationMode24H) '24時間換気
                        Me.Sheets.SetValue(28, row.Index, indoor.ControlLink.Mode.VentilationModeNight) '連続換気

                        '泣く泣く使用不可のセルを修正する
                        SetEnabledCells(row.Index, indoor)
                    End If
                Next
                ' Hiding is applied per column, once, after all rows exist. Enabling is applied
                ' per row inside the loop.
                SetHidden()
                Me.Sheets.AutofitRowHeightFix()
            Finally
                Me.Sheets.Reentrant = True
            End Try
        End Sub

        ''' <summary>
        ''' 使用不可のセルを制御する
        ''' </summary>
        ''' <param name="rowIndex"></param>
        ''' <param name="indoor"></param>
        ''' <remarks>個別対応。ガンッバロー</remarks>
        Private Sub SetEnabledCells(rowIndex As Integer, indoor As IndoorSetting)
            ' Collects the columns to lock for this row. A column may be added more than once,
            ' which only sets Enabled = False again.
            Dim cellList As New List(Of ControlModeSettingColumns)
            Select Case Me.Settings.ServerType
                Case ServerTypes.TE5000
                    Dim isETS As Boolean = True
                    ' Select Case on a True value picks the first Case whose Boolean is True, so
                    ' IsMulti is tested before IsCustom.
                    Select Case isETS
                        ' On TE5000, multi units get no locked cells.
                        Case indoor.IsMulti
                            'マルチ型 

                        Case indoor.IsCustom
                            '個別設定 風量設定のとこ
                            Dim _cells As ControlModeSettingColumns() = New ControlModeSettingColumns() _
                        {ControlModeSettingColumns.VentilationCapacityH, ControlModeSettingColumns.VentilationCapacityL, ControlModeSettingColumns.VentilationCapacityU, _
                         ControlModeSettingColumns.VentilationModeNormal, ControlModeSettingColumns.VentilationModeHeat, ControlModeSettingColumns.VentilationModeAuto, _
                         ControlModeSettingColumns.VentilationMode24H, ControlModeSettingColumns.VentilationModeNight}
                            cellList.AddRange(_cells)
                        Case Else
                            '単室型の場合の処理
                            For i As Integer = ControlModeSettingColumns.ModeHeat To ControlModeSettingColumns.VentilationStatus
                                cellList.Add(CType(i, ControlModeSettingColumns))
                            Next

                            ' For a TE5000 single-room unit that is not FourWay, every column from
                            ' VentilationCapacityH to the last sheet column is also locked, so the
                            ' whole row is disabled. A FourWay unit keeps only the ventilation
                            ' capacity and mode columns editable.
                            If indoor.ModelType <> ModelTypes.FourWay Then
                                For i As Integer = ControlModeSettingColumns.VentilationCapacityH To Me.Sheets.MaxColumns - 1
                                    cellList.Add(CType(i, ControlModeSettingColumns))
                                Next
                            End If


                    End Select
                Case ServerTypes.MonitorServer
                    ' The ventilation status column and every column after it, which the
                    ' ConcealedDuct and IsCustom cases reuse.
                    Dim _cells As ControlModeSettingColumns() = New ControlModeSettingColumns() _
                    {ControlModeSettingColumns.VentilationStatus, ControlModeSettingColumns.VentilationCapacityH, ControlModeSettingColumns.VentilationCapacityL, ControlModeSettingColumns.VentilationCapacityU, _
                     ControlModeSettingColumns.VentilationModeNormal, ControlModeSettingColumns.VentilationModeHeat, ControlModeSettingColumns.VentilationModeAuto, _
                     ControlModeSettingColumns.VentilationMode24H, ControlModeSettingColumns.VentilationModeNight}
                    ' Case order matters: ModelType checks come before IsMulti and IsCustom. A
                    ' multi or custom unit that is ConcealedDuct or FourWay is therefore handled
                    ' by the model-type branch.
                    Select Case True
                        Case indoor.ModelType = ModelTypes.ConcealedDuct
                            '単室型 

                            cellList.AddRange(_cells) '第三換気以降を使えなくする
                            cellList.AddRange(New ControlModeSettingColumns() {ControlModeSettingColumns.AirCapacityHP, ControlModeSettingColumns.AirCapacityLP}) 'HP/LP
                        Case indoor.ModelType = ModelTypes.FourWay
                            For i As Integer = ControlModeSettingColumns.ModeHeat To ControlModeSettingColumns.VentilationStatus
                                cellList.Add(CType(i, ControlModeSettingColumns))
                            Next

                        Case indoor.IsMulti
                            ' Among multi units, only HotWaterModule locks anything: the always-on
                            ' and 24-hour ventilation columns. Other multi units stay fully
                            ' editable.
                            If indoor.ModelType = ModelTypes.HotWaterModule Then
                                cellList.AddRange(New ControlModeSettingColumns() {ControlModeSettingColumns.VentilationModeNormal, ControlModeSettingColumns.VentilationMode24H})
                            End If
                        Case indoor.IsCustom
                            '個別設定
                            cellList.AddRange(_cells) '第三換気以降を使えなくする
                        ' Any other MonitorServer unit has every column from ModeHeat to the end
                        ' locked.
                        Case Else
                            For i As Integer = ControlModeSettingColumns.ModeHeat To Me.Sheets.MaxColumns - 1
                                cellList.Add(CType(i, ControlModeSettingColumns))
                            Next
                    End Select


                ' For every other server type, only generic units or units whose UnitType is None
                ' are locked, across all mode columns. All other rows stay editable.
                Case Else
                    'ってそんなシステムねぇよ。

                    'GJのみ
                    If indoor.IsGeneric OrElse indoor.UnitType = UnitTypes.None Then

                        For i As Integer = ControlModeSettingColumns.ModeHeat To Me.Sheets.MaxColumns - 1
                            cellList.Add(CType(i, ControlModeSettingColumns))
                        Next
                    End If

            End Select

            ' The casts above depend on enum values being real column indexes, since each value is
            ' used directly as the sheet column.
            cellList.ForEach(Sub(column)
                                 '使用不可
                                 Me.Sheets(column, rowIndex).Enabled = False
                             End Sub)
        End Sub

        ''' <summary>
        ''' サーバーによって非表示になるセルをここで管理
        ''' </summary>
        ''' <remarks></remarks>
        Private Sub SetHidden()
            ' Hides whole columns for every row, based only on the server type.
            Dim cellList As New List(Of ControlModeSettingColumns)
            Select Case Me.Settings.ServerType
                ' TE5000 and MonitorServer hide only the single AirCapacity column and show the
                ' individual air capacity and ventilation columns.
                Case ServerTypes.TE5000, ServerTypes.MonitorServer
                    cellList.Add(ControlModeSettingColumns.AirCapacity)
                Case Else
                    ' Every other server type shows AirCapacity and hides the individual air
                    ' capacity columns and all ventilation columns.
                    cellList.AddRange(New ControlModeSettingColumns() _
 {ControlModeSettingColumns.AirCapacityAuto, ControlModeSettingColumns.AirCapacityHH, ControlModeSettingColumns.AirCapacityH, ControlModeSettingColumns.AirCapacityL, ControlModeSettingColumns.AirCapacityHP, ControlModeSettingColumns.AirCapacityLP _
 , ControlModeSettingColumns.VentilationStatus, ControlModeSettingColumns.VentilationCapacityH, ControlModeSettingColumns.VentilationCapacityL, ControlModeSettingColumns.VentilationCapacityU, ControlModeSettingColumns.VentilationModeNormal, ControlModeSettingColumns.VentilationModeHeat _
 , ControlModeSettingColumns.VentilationModeAuto, ControlModeSettingColumns.VentilationMode24H, ControlModeSettingColumns.VentilationModeNight})
            End Select

            cellList.ForEach(Sub(column)
                                 Me.Sheets.Columns(column).Hidden = True
                             End Sub)
        End Sub 'SetHidden

        ''' <summary>
        ''' Copies one edited cell back into the Tag'd IndoorSetting. It relies on every row
        ''' carrying an IndoorSetting, which SetValue guarantees for the rows it creates.
        ''' </summary>
        Public Sub GetChangedValue(ByVal position As Global.GrapeCity.Win.ElTabelleSheet.Position)
            'こまごました処理は分けてすまそう
            Dim Indoor As IndoorSetting = TryCast(Me.Sheets.Rows(position.Row).Tag, IndoorSetting)

            Dim value As Object = Me.Sheets.GetValue(position)
            Select Case position.Column
                Case ControlModeSettingColumns.ModeHeat '暖房
                    Indoor.ControlLink.Mode.ModeHeat = System.Convert.ToBoolean(value)
                Case ControlModeSettingColumns.ModeCool '冷房
                    Indoor.ControlLink.Mode.ModeCool = System.Convert.ToBoolean(value)
                Case ControlModeSettingColumns.ModeDry '除湿
                    Indoor.ControlLink.Mode.ModeDry = System.Convert.ToBoolean(value)
                Case ControlModeSettingColumns.ModeFan '送風
                    Indoor.ControlLink.Mode.ModeFan = System.Convert.ToBoolean(value)
                Case ControlModeSettingColumns.ModeAuto 'auto
                    Indoor.ControlLink.Mode.ModeAuto = System.Convert.ToBoolean(value)

                Case ControlModeSettingColumns.TemperatureMIN '設定温度下限
                    ' Convert.ToInt32 rounds to the nearest integer, with halves going to even. A
                    ' cell value of 22.5 would be stored as 22.
                    Indoor.ControlLink.Mode.TemperatureMIN = System.Convert.ToInt32(value)
                Case ControlModeSettingColumns.TemperatureMAX '設定温度上限
                    Indoor.ControlLink.Mode.TemperatureMAX = System.Convert.ToInt32(value)
                Case ControlModeSettingColumns.AirDirection '風向
                    Indoor.ControlLink.Mode.AirDirection = System.Convert.ToBoolean(value)
                Case ControlModeSettingColumns.AirCapacity '風量設定
                    Indoor.ControlLink.Mode.AirCapacity = System.Convert.ToBoolean(value)
                ' Every remaining column is treated as a Boolean flag.
                Case Else
                    '風量設定
                    VALRIVIA.Framework.Util.ReflectionUtils.SetPropertyValue(CType(position.Column, ControlModeSettingColumns).ToString, Indoor.ControlLink.Mode, System.Convert.ToBoolean(value))
            End Select
        End Sub


        ''' <summary>
        ''' 設定温度初期値変更時に実行され、シートの値を更新する
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub ChangeInitializeTemperature()
            For r As Integer = 0 To Me.Sheets.MaxRows - 1
                Dim indoor As IndoorSetting = TryCast(Me.Sheets.Rows(r).Tag, IndoorSetting)
                ' If the temperature unit is neither Celsius nor Fahrenheit, this freshly
                ' constructed entity supplies the MIN and MAX values.
                Dim control As New ControlModeEntity
                Select Case Settings.SystemSetting.TemperatureUnit
                    Case TemperatureUnits.Celsius '摂氏
                        control = Utility.SettingUtility.InitializeControlModeEntity(indoor, TemperatureUnits.Celsius, Settings.ServerType)
                    Case TemperatureUnits.Fahrenheit '華氏
                        control = Utility.SettingUtility.InitializeControlModeEntity(indoor, TemperatureUnits.Fahrenheit, Settings.ServerType)
                End Select
                indoor.ControlLink.Mode.TemperatureMAX = control.TemperatureMAX
                indoor.ControlLink.Mode.TemperatureMIN = control.TemperatureMIN
            Next
        End Sub

        ''' <summary>
        ''' 温度単位が変わった時に実行され、TemperatureMIN/MAXの列の制御を行う
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub UpdateTemperatureColumns()
            ' Reentrant is off while the limits and cells are rewritten, and restored in Finally.
            Try
                Me.Sheets.Reentrant = False

                ' Stays 0 when the unit matches neither case, so both columns would be limited to
                ' 0.
                Dim tempMIN As Decimal = 0
                Dim tempMAX As Decimal = 0
                Select Case Settings.SystemSetting.TemperatureUnit
                    Case TemperatureUnits.Celsius '摂氏

                        tempMIN = -35
                        tempMAX = 92
                    Case TemperatureUnits.Fahrenheit '華氏

                        tempMIN = -31
                        tempMAX = 198
                End Select
                ' Columns 10 and 11 (lower and upper temperature limits) share the same allowed
                ' range: -35 to 92 for Celsius, -31 to 198 for Fahrenheit.
                Me.SetMinValue(10, tempMIN)
                Me.SetMaxValue(10, tempMAX)
                Me.SetMinValue(11, tempMIN)
                Me.SetMaxValue(11, tempMAX)
                ' Re-displays the stored limits, so after ChangeInitializeTemperature this call
                ' brings the grid up to date.
                For r As Integer = 0 To Me.Sheets.MaxRows - 1
                    Dim indoor As IndoorSetting = TryCast(Me.Sheets.Rows(r).Tag, IndoorSetting)
                    Me.Sheets.SetValue(10, r, indoor.ControlLink.Mode.TemperatureMIN) '設定温度下限
                    Me.Sheets.SetValue(11, r, indoor.ControlLink.Mode.TemperatureMAX) '設定温度上限
                Next
            Finally
                Me.Sheets.Reentrant = True
            End Try
        End Sub

        ''' <summary>
        ''' Sorting the same column twice in a row flips it from Ascending to Descending. Any other
        ''' case, including a new column or a column already descending, sorts Ascending.
        ''' </summary>
        Public Sub Sort(ByVal targetColumn As Integer)
            '無造作で結構
            Try
                Me.Sheets.BeginOperation()
                If Me.Sheets.SortKey = targetColumn AndAlso Me.Sheets.SortKeyOrder = Global.GrapeCity.Win.ElTabelleSheet.SortOrder.Ascending Then
                    Me.Sheets.SortKeyOrder = Global.GrapeCity.Win.ElTabelleSheet.SortOrder.Descending
                Else
                    Me.Sheets.SortKeyOrder = Global.GrapeCity.Win.ElTabelleSheet.SortOrder.Ascending
                End If
                Me.Sheets.SortKey = targetColumn
                '対象の列のソート
                Dim i1 As New Global.GrapeCity.Win.ElTabelleSheet.SortItem(targetColumn, Me.Sheets.SortKeyOrder, New System.Collections.Comparer(System.Globalization.CultureInfo.InvariantCulture))
                ' Rows that tie on the target column are ordered by column 0 (ModelID), in the
                ' same direction. Both comparers use the invariant culture, so the order does not
                ' depend on the machine's locale.
                Dim i2 As New Global.GrapeCity.Win.ElTabelleSheet.SortItem(0, Me.Sheets.SortKeyOrder, New System.Collections.Comparer(System.Globalization.CultureInfo.InvariantCulture))
                Me.Sheets.Sort(New Global.GrapeCity.Win.ElTabelleSheet.SortItem() {i1, i2})
            Finally
                ' EndOperation runs in Finally, so it is called even if sorting throws.
                Me.Sheets.EndOperation()
            End Try
        End Sub

        ''' <summary>
        ''' 背景化されたチェックボックスがシート上に残ってしまう不具合を修正
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub FixedCheckBox()
            ' Moves the active cell away and then back to force the sheet to refresh the checkbox
            ' display.
            Try
                Me.Sheets.BeginUpdate()
                ' The early exit is inside Try, so EndUpdate still runs on an empty sheet.
                If Me.Sheets.MaxRows = 0 Then Exit Sub
                Dim ap As Global.GrapeCity.Win.ElTabelleSheet.Position = Me.Sheets.ActivePosition
                Me.Sheets.ActivePosition = New Global.GrapeCity.Win.ElTabelleSheet.Position(1, 0)
                ' Restores the user's original active cell, so the selection appears unchanged.
                Me.Sheets.ActivePosition = ap
            Finally
                Me.Sheets.EndUpdate()
            End Try
        End Sub
    End Class
End Namespace
