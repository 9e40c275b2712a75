' Binds the control-object settings list to an ElTabelle grid in which each object owns a block of
' three rows, starting at its Objects value times three, and keeps grid and entities in step.
' SetValue first adds any default objects the list lacks. It then writes each entity into its
' block, tags the block's first row with it, and adjusts editors, merges and enabled state.
' CheckChangingValue and GetChangedValue read edits back by finding the entity through that Tag,
' so SetValue or InitializeAllSettings must run before edits arrive. ChangeObjectHidden and
' UpdateEventPriority later change visibility and priority cells, and Check validates one cell per
' block.
Namespace Sheets
Public Class ControlObjectSheets
    Inherits AbstractSheets
    ''' <summary>
    ''' Inclusive upper and lower bounds that CheckChangingValue clamps the event judge time to.
    ''' </summary>
    Private Const MaxJudgeTime As Integer = 255
    Private Const MinJudgeTime As Integer = 0
    ''' <summary>
    ''' Rows per object block. UpdateEventPriority uses it, while the other methods write the
    ''' literal 3 for the same block size.
    ''' </summary>
    Private Const MultiRowCount As Integer = 3
    ''' <summary>
    ''' Creates a new ControlObject sheets.
    ''' </summary>
    ''' <param name="sheets">The sheets you want to associate.</param>
    Public Sub New(ByVal sheets As Global.Midarel.SFC.UI.Forms.Control.SettingSheet, ByVal settings As Global.Midarel.Entity.Settings)
        MyBase.New(sheets, settings)
    End Sub
    ''' <summary>
    ''' Sets the value.
    ''' </summary>
    Public Overrides Sub SetValue()
        Try
            ' BeginOperation is paired with EndOperation in the Finally, so the operation is ended
            ' even if filling the grid throws.
            Me.BeginOperation()
            ' Runs before the loop so that objects added from the defaults also get rows.
            Me.CheckDifferentialSetting()
            For Each obj As Global.Midarel.Entity.ControlObjectEntity In Settings.ControlCommunicationSetting.Objects
                ' Each object's block starts at three times its Objects value. For example,
                ' Objects = 2 gives rows 6 to 8 and a header caption of 3.
                Dim rowIndex As Int32 = obj.Objects * 3
                Me.Sheets.RowHeaders(0, rowIndex).Caption = (obj.Objects + 1).ToString
                ' Blocks after the first reuse, row by row, the editors of rows 0 to 2 in columns
                ' 2, 5, 6 and 7. Each sub-row of every block therefore edits like the matching
                ' sub-row of the first block.
                If rowIndex > 0 Then
                    For i As Integer = 0 To 2
                        Me.Sheets(2, rowIndex + i).Editor = Me.Sheets(2, 0 + i).Editor
                    Next
                    For i As Integer = 0 To 2
                        Me.Sheets(5, rowIndex + i).Editor = Me.Sheets(5, 0 + i).Editor
                    Next
                    For i As Integer = 0 To 2
                        Me.Sheets(6, rowIndex + i).Editor = Me.Sheets(6, 0 + i).Editor
                    Next
                    For i As Integer = 0 To 2
                        Me.Sheets(7, rowIndex + i).Editor = Me.Sheets(7, 0 + i).Editor
                    Next
                End If
                ' Disables a column's cell on the block's first row and stops its combo editor
                ' from dropping down. The cell's editor is assumed to be a SuperiorComboEditor.
                Dim setCtrlRight As New Action(Of ControlObjectSettingColumns)(Sub(column)
                                                                                   Me.Sheets(column, rowIndex).Enabled = False
                                                                                   Dim comboEditor As GrapeCity.Win.ElTabelleSheet.Editors.SuperiorComboEditor = Me.Sheets(column, rowIndex).Editor
                                                                                   comboEditor.ShowDropDown = False
                                                                                   Me.Sheets(column, rowIndex).Editor = comboEditor
                                                                               End Sub)
                ' Listed objects keep an editable event judge time. Every other object gets that
                ' cell locked.
                Select Case obj.Objects
                    Case ControlObjects.AirCapacity, ControlObjects.AirTemperature,
                         ControlObjects.TemperatureSettingRefer, ControlObjects.ModeRefer,
                         ControlObjects.TemperatureSetting, ControlObjects.AirCapacityRefer, ControlObjects.AirDirection,
                         ControlObjects.AirDirectionRefer, ControlObjects.CommunicationErrorObject,
                         ControlObjects.VentilationOperation
                    Case Else
                        setCtrlRight(ControlObjectSettingColumns.EventJudgeTime)
                End Select

                ' The entity is tagged on the block's first row only, and the edit handlers
                ' subtract the sub-row offset to find it.
                Me.Sheets.Rows(rowIndex).Tag = obj
                Me.Sheets.SetValue(ControlObjectSettingColumns.ObjectName, rowIndex, obj.Objects)
                Me.Sheets.SetValue(ControlObjectSettingColumns.ObjectType, rowIndex, obj.ObjectType)
                ' Three-row columns spread one flag per sub-row (NORMAL, OFFNORMAL, FAULT).
                ' Two-flag columns leave the third sub-row unset.
                Me.Sheets.SetValue(ControlObjectSettingColumns.EventMode, rowIndex + 0, obj.Events.NORMAL)
                Me.Sheets.SetValue(ControlObjectSettingColumns.EventMode, rowIndex + 1, obj.Events.OFFNORMAL)
                Me.Sheets.SetValue(ControlObjectSettingColumns.EventMode, rowIndex + 2, obj.Events.FAULT)
                Me.Sheets.SetValue(ControlObjectSettingColumns.EventJudgeTime, rowIndex, obj.EventJudgeTime)
                Me.Sheets.SetValue(ControlObjectSettingColumns.CovOnOff, rowIndex, obj.CovOnOff)
                Me.Sheets.SetValue(ControlObjectSettingColumns.EventState, rowIndex + 0, obj.EventState.NORMAL)
                Me.Sheets.SetValue(ControlObjectSettingColumns.EventState, rowIndex + 1, obj.EventState.OFFNORMAL)
                Me.Sheets.SetValue(ControlObjectSettingColumns.EventState, rowIndex + 2, obj.EventState.FAULT)
                Me.Sheets.SetValue(ControlObjectSettingColumns.StatusFlags, rowIndex + 0, obj.StatusFlags.INALARM)
                Me.Sheets.SetValue(ControlObjectSettingColumns.StatusFlags, rowIndex + 1, obj.StatusFlags.FAULT)
                Me.Sheets.SetValue(ControlObjectSettingColumns.EventPriority, rowIndex, obj.EventPriority)
                Me.Sheets.SetValue(ControlObjectSettingColumns.LimitEnable, rowIndex + 0, obj.LimitEnable.lowLimitEnable)
                Me.Sheets.SetValue(ControlObjectSettingColumns.LimitEnable, rowIndex + 1, obj.LimitEnable.highLimitEnable)
                Try
                    ' The judge time is written again as text with Reentrant off. Reentrant is
                    ' restored in Finally even if SetText throws.
                    Me.Sheets.Reentrant = False
                    Me.Sheets.SetText(ControlObjectSettingColumns.EventJudgeTime, rowIndex, obj.EventJudgeTime.ToString)
                Finally
                    Me.Sheets.Reentrant = True
                End Try
            Next
            ' Second pass over all rows. Only rows carrying an entity Tag, that is, block first
            ' rows, are handled.
            For rowNo As Int32 = 0 To Me.Sheets.MaxRows - 1
                Dim obj As Global.Midarel.Entity.ControlObjectEntity = Me.Sheets.Rows(rowNo).Tag
                If obj Is Nothing Then
                    Continue For
                End If
                Select Case obj.ObjectType
                    ' AI and AO objects keep their limit editors. All other types get row 2's
                    ' LimitEnable editor on all three sub-rows, and their column 7 cells are
                    ' merged across the block into one cell.
                    Case ControlObjectTypes.AI, ControlObjectTypes.AO
                        Continue For
                    Case Else
                        Try
                            Me.Sheets.Reentrant = False
                            Me.Sheets(ControlObjectSettingColumns.LimitEnable, rowNo + 0).Editor = Me.Sheets(ControlObjectSettingColumns.LimitEnable, 2).Editor
                            Me.Sheets(ControlObjectSettingColumns.LimitEnable, rowNo + 1).Editor = Me.Sheets(ControlObjectSettingColumns.LimitEnable, 2).Editor
                            Me.Sheets(ControlObjectSettingColumns.LimitEnable, rowNo + 2).Editor = Me.Sheets(ControlObjectSettingColumns.LimitEnable, 2).Editor
                            Me.Sheets.Merge(New Global.GrapeCity.Win.ElTabelleSheet.Range(7, rowNo + 0, 7, rowNo + 2))
                        Finally
                            Me.Sheets.Reentrant = True
                        End Try
                End Select
            Next
        Finally
            Me.EndOperation()
        End Try
    End Sub
    ''' <summary>
    ''' Executes the check.
    ''' </summary>
    Public Overrides Sub Check()
        ' On each block's first row, column 3 must hold non-blank text. Otherwise an
        ' InadequateInputException with code 214 and the cell position is thrown at the first
        ' failure. The inner loop acts only when it reaches column 3.
        For rowNo As Integer = 0 To Me.Sheets.MaxRows - 1
            For columnNo As Integer = 0 To Me.Sheets.MaxColumns - 1
                If columnNo = 3 AndAlso rowNo Mod 3 = 0 Then
                    If String.IsNullOrEmpty(Me.Sheets.GetText(columnNo, rowNo).Trim) Then
                        Throw New InadequateInputException(214, Me.Sheets, columnNo, rowNo)
                    End If
                End If
            Next
        Next
    End Sub
    ''' <summary>
    ''' Handles a pending edit in the event judge time column by clamping it into
    ''' MinJudgeTime..MaxJudgeTime and storing the result on the row's entity. Other columns are
    ''' ignored.
    ''' </summary>
    Public Sub CheckChangingValue(ByVal e As Global.GrapeCity.Win.ElTabelleSheet.ValueChangingEventArgs)
        If e.Position.Column = ControlObjectSettingColumns.EventJudgeTime Then
            Dim curValue As Integer = 0
            ' With no pending value, the active cell's text is parsed with spaces removed. If
            ' parsing fails, TryParse leaves curValue at 0.
            If e.Value Is Nothing Then
                Integer.TryParse(Me.Sheets.ActiveCell.Text.Replace(" ", String.Empty), curValue)
            Else
                curValue = Convert.ToInt32(e.Value)
            End If
            ' Out-of-range values are replaced in e.Value so the grid shows the clamped number:
            ' 300 becomes 255 and -5 becomes 0. Values in range leave e.Value untouched.
            Select Case curValue
                Case Is < ControlObjectSheets.MinJudgeTime
                    curValue = ControlObjectSheets.MinJudgeTime
                    e.Value = curValue
                Case Is > ControlObjectSheets.MaxJudgeTime
                    curValue = ControlObjectSheets.MaxJudgeTime
                    e.Value = curValue
            End Select
            ' The Tag is read from the edited row itself, which holds the entity because judge
            ' time sits on a block's first row.
            Dim obj As Global.Midarel.Entity.ControlObjectEntity = Me.Sheets.Rows(e.Position.Row).Tag
            obj.EventJudgeTime = curValue
        End If
    End Sub
    ''' <summary>
    ''' Copies a committed cell value back into the entity of its block. Columns not listed are
    ''' ignored.
    ''' </summary>
    Public Sub GetChangedValue(ByVal position As Global.GrapeCity.Win.ElTabelleSheet.Position)
        Dim value As Object = Me.Sheets.GetValue(position)
        Select Case position.Column
            Case ControlObjectSettingColumns.EventMode
                ' Row mod 3 picks the flag, and subtracting it finds the tagged first row. For
                ' example, row 10 gives 1, reads the Tag of row 9 and sets OFFNORMAL.
                Select Case position.Row Mod 3
                    Case 0
                        Dim obj As Global.Midarel.Entity.ControlObjectEntity = Me.Sheets.Rows(position.Row - 0).Tag
                        obj.Events.NORMAL = Convert.ToBoolean(value)
                    Case 1
                        Dim obj As Global.Midarel.Entity.ControlObjectEntity = Me.Sheets.Rows(position.Row - 1).Tag
                        obj.Events.OFFNORMAL = Convert.ToBoolean(value)
                    Case 2
                        Dim obj As Global.Midarel.Entity.ControlObjectEntity = Me.Sheets.Rows(position.Row - 2).Tag
                        obj.Events.FAULT = Convert.ToBoolean(value)
                End Select
            Case ControlObjectSettingColumns.CovOnOff
                Dim obj As Global.Midarel.Entity.ControlObjectEntity = Me.Sheets.Rows(position.Row).Tag
                ' DirectCast performs no conversion, unlike the Convert calls in the other
                ' branches.
                obj.CovOnOff = DirectCast(value, Permissions)
            Case ControlObjectSettingColumns.EventState
                Dim courseMulti As Integer = position.Row Mod 3
                Dim obj As Global.Midarel.Entity.ControlObjectEntity = Me.Sheets.Rows(position.Row - courseMulti).Tag
                Select Case courseMulti
                    Case 0
                        obj.EventState.NORMAL = Convert.ToBoolean(value)
                    Case 1
                        obj.EventState.OFFNORMAL = Convert.ToBoolean(value)
                    Case 2
                        obj.EventState.FAULT = Convert.ToBoolean(value)
                End Select
            Case ControlObjectSettingColumns.StatusFlags
                ' Only sub-rows 0 and 1 carry status flags, so a change on sub-row 2 matches no
                ' case and is dropped. The LimitEnable branch below behaves the same way.
                Dim courseMulti As Integer = position.Row Mod 3
                Dim obj As Global.Midarel.Entity.ControlObjectEntity = Me.Sheets.Rows(position.Row - courseMulti).Tag
                Select Case courseMulti
                    Case 0
                        obj.StatusFlags.INALARM = Convert.ToBoolean(value)
                    Case 1
                        obj.StatusFlags.FAULT = Convert.ToBoolean(value)
                End Select
            Case ControlObjectSettingColumns.LimitEnable
                Dim courseMulti As Integer = position.Row Mod 3
                Dim obj As Global.Midarel.Entity.ControlObjectEntity = Me.Sheets.Rows(position.Row - courseMulti).Tag
                Select Case courseMulti
                    Case 0
                        obj.LimitEnable.lowLimitEnable = Convert.ToBoolean(value)
                    Case 1
                        obj.LimitEnable.highLimitEnable = Convert.ToBoolean(value)
                End Select
            Case ControlObjectSettingColumns.EventPriority
                Dim obj As Global.Midarel.Entity.ControlObjectEntity = Me.Sheets.Rows(position.Row).Tag
                obj.EventPriority = Convert.ToInt32(value)
        End Select
    End Sub
    ''' <summary>
    ''' Adds every default object the current list lacks. Defaults are built for the same system and
    ''' server type. When the two counts are equal, the method returns without comparing contents.
    ''' </summary>
    Private Sub CheckDifferentialSetting()
        Dim defaultSettings As New Global.Midarel.Entity.Settings(Me.Settings.SystemType) With {.ServerType = Me.Settings.ServerType}
        Global.Midarel.SFC.Utility.SettingUtility.InitializeSystemSetting(defaultSettings)
        If Me.Settings.ControlCommunicationSetting.Objects.Count = defaultSettings.ControlCommunicationSetting.Objects.Count Then
            Return
        End If
        For Each obj As Global.Midarel.Entity.ControlObjectEntity In defaultSettings.ControlCommunicationSetting.Objects
            ' BinarySearch only finds items in a list sorted by the entity comparison. Each
            ' addition is inserted at its sorted position so that order holds for the next search.
            Dim index As Integer = Me.Settings.ControlCommunicationSetting.Objects.BinarySearch(obj)
            If index > -1 Then
                Continue For
            End If
            ' A miss returns the bitwise complement of the insertion point, and Not turns it back.
            ' For example, -3 gives index 2.
            Me.Settings.ControlCommunicationSetting.Objects.Insert(Not index, obj)
        Next
        ' Sorts with the same default comparer that BinarySearch relied on.
        Me.Settings.ControlCommunicationSetting.Objects.Sort()
    End Sub
    ''' <summary>
    ''' Shows or hides the judge time column and optional object blocks based on the current
    ''' settings. Each row group is one three-row block, so rows 54 to 56 belong to the object whose
    ''' Objects value is 18. A false condition hides the group.
    ''' </summary>
    Public Sub ChangeObjectHidden(ByVal isSecretMode As Boolean)
        Try
            Dim SystemModelDefaultManager As New Global.Midarel.SFC.Manager.SystemModelDefaultManager
            ' Only its AllowControlObjectVentilationOperation flag is used, further down.
            Dim SystemModelDefault As Global.Midarel.SFC.Entity.SystemModelDefault = SystemModelDefaultManager.GetSystemModelDefault(Me.Settings.SystemType, Me.Settings.SystemModelNo, True)
            Me.BeginOperation()
            ' The judge time column is visible only in secret mode.
            Me.Sheets.Columns(ControlObjectSettingColumns.EventJudgeTime).Hidden = Not isSecretMode
            Dim bacnetErroHidden As Boolean = Me.Settings.BACnetSetting.CommunicationErrorObject
            Me.Sheets.Rows(54).Hidden = Not bacnetErroHidden
            Me.Sheets.Rows(55).Hidden = Not bacnetErroHidden
            Me.Sheets.Rows(56).Hidden = Not bacnetErroHidden

            Dim drHidden As Boolean = Me.Settings.BACnetServerSetting.DigitalIOCount > 0
            Me.Sheets.Rows(48).Hidden = Not drHidden
            Me.Sheets.Rows(49).Hidden = Not drHidden
            Me.Sheets.Rows(50).Hidden = Not drHidden

            ' Find returns the first indoor unit with ventilation mode, or Nothing. A non-Nothing
            ' result shows rows 57 to 62, which are two blocks.
            Dim IsExesitIndoorHasVentilationMode As Boolean = Me.Settings.ZoneSetting.GetIndoorList.Find(Function(x) x.ControlLink.Mode.HasVentilationMode) IsNot Nothing

            Me.Sheets.Rows(60).Hidden = Not IsExesitIndoorHasVentilationMode
            Me.Sheets.Rows(61).Hidden = Not IsExesitIndoorHasVentilationMode
            Me.Sheets.Rows(62).Hidden = Not IsExesitIndoorHasVentilationMode

            Me.Sheets.Rows(57).Hidden = Not IsExesitIndoorHasVentilationMode
            Me.Sheets.Rows(58).Hidden = Not IsExesitIndoorHasVentilationMode
            Me.Sheets.Rows(59).Hidden = Not IsExesitIndoorHasVentilationMode

            ' Ventilation capacity controls rows 63 to 68 in the same way.
            Dim IsExesitIndoorHasVentilationCapacity As Boolean = Me.Settings.ZoneSetting.GetIndoorList.Find(Function(x) x.ControlLink.Mode.HasVentilationCapacity) IsNot Nothing
            Me.Sheets.Rows(66).Hidden = Not IsExesitIndoorHasVentilationCapacity
            Me.Sheets.Rows(67).Hidden = Not IsExesitIndoorHasVentilationCapacity
            Me.Sheets.Rows(68).Hidden = Not IsExesitIndoorHasVentilationCapacity


            Me.Sheets.Rows(63).Hidden = Not IsExesitIndoorHasVentilationCapacity
            Me.Sheets.Rows(64).Hidden = Not IsExesitIndoorHasVentilationCapacity
            Me.Sheets.Rows(65).Hidden = Not IsExesitIndoorHasVentilationCapacity

            ' Rows 69 to 74 need both the model default allowing ventilation operation and at
            ' least one indoor unit with ventilation status. And evaluates both sides.
            Dim IsExesitVentilationOperation As Boolean = SystemModelDefault.AllowControlObjectVentilationOperation And Me.Settings.ZoneSetting.GetIndoorList.Find(Function(x) x.ControlLink.Mode.VentilationStatus) IsNot Nothing
            Me.Sheets.Rows(72).Hidden = Not IsExesitVentilationOperation
            Me.Sheets.Rows(73).Hidden = Not IsExesitVentilationOperation
            Me.Sheets.Rows(74).Hidden = Not IsExesitVentilationOperation

            Me.Sheets.Rows(69).Hidden = Not IsExesitVentilationOperation
            Me.Sheets.Rows(70).Hidden = Not IsExesitVentilationOperation
            Me.Sheets.Rows(71).Hidden = Not IsExesitVentilationOperation


        Finally
            Me.EndOperation()
        End Try
    End Sub

    ''' <summary>
    ''' Updates the event priority.
    ''' </summary>
    Public Sub UpdateEventPriority()
        ' Writes the system-wide event priority into the priority cell of each block's first row.
        ' Only grid cells are set here, not the entities.
        For rowNo As Int32 = 0 To Me.Sheets.MaxRows - 1
            If rowNo Mod MultiRowCount = 0 Then
                Me.Sheets.SetValue(ControlObjectSettingColumns.EventPriority, rowNo, Me.Settings.SystemSetting.EventPriority)
            End If
        Next
    End Sub
    ''' <summary>
    ''' Initializes the all settings.
    ''' </summary>
    Public Sub InitializeAllSettings()
        ' Replaces the object list with a freshly built default list for the current system and
        ' server type, discarding previous values.
        Dim defaultSettings As New Global.Midarel.Entity.Settings(Me.Settings.SystemType) With {.ServerType = Me.Settings.ServerType}
        Global.Midarel.SFC.Utility.SettingUtility.InitializeSystemSetting(defaultSettings)
        Me.Settings.ControlCommunicationSetting.Objects = defaultSettings.ControlCommunicationSetting.Objects
        Try
            Me.BeginOperation()
            For Each obj As Global.Midarel.Entity.ControlObjectEntity In Me.Settings.ControlCommunicationSetting.Objects
                ' Refills values and row tags as SetValue does, but without header captions,
                ' editor copying, cell locking or merging.
                Dim rowIndex As Int32 = obj.Objects * 3
                Me.Sheets.Rows(rowIndex).Tag = obj
                Me.Sheets.SetValue(ControlObjectSettingColumns.ObjectName, rowIndex, obj.Objects)
                Me.Sheets.SetValue(ControlObjectSettingColumns.ObjectType, rowIndex, obj.ObjectType)
                Me.Sheets.SetValue(ControlObjectSettingColumns.EventMode, rowIndex + 0, obj.Events.NORMAL)
                Me.Sheets.SetValue(ControlObjectSettingColumns.EventMode, rowIndex + 1, obj.Events.OFFNORMAL)
                Me.Sheets.SetValue(ControlObjectSettingColumns.EventMode, rowIndex + 2, obj.Events.FAULT)
                Me.Sheets.SetValue(ControlObjectSettingColumns.EventJudgeTime, rowIndex, obj.EventJudgeTime)
                Me.Sheets.SetValue(ControlObjectSettingColumns.CovOnOff, rowIndex, obj.CovOnOff)
                Me.Sheets.SetValue(ControlObjectSettingColumns.EventState, rowIndex + 0, obj.EventState.NORMAL)
                Me.Sheets.SetValue(ControlObjectSettingColumns.EventState, rowIndex + 1, obj.EventState.OFFNORMAL)
                Me.Sheets.SetValue(ControlObjectSettingColumns.EventState, rowIndex + 2, obj.EventState.FAULT)
                Me.Sheets.SetValue(ControlObjectSettingColumns.StatusFlags, rowIndex + 0, obj.StatusFlags.INALARM)
                Me.Sheets.SetValue(ControlObjectSettingColumns.StatusFlags, rowIndex + 1, obj.StatusFlags.FAULT)
                Me.Sheets.SetValue(ControlObjectSettingColumns.EventPriority, rowIndex, obj.EventPriority)
                Me.Sheets.SetValue(ControlObjectSettingColumns.LimitEnable, rowIndex + 0, obj.LimitEnable.lowLimitEnable)
                Me.Sheets.SetValue(ControlObjectSettingColumns.LimitEnable, rowIndex + 1, obj.LimitEnable.highLimitEnable)
                Try
                    Me.Sheets.Reentrant = False
                    Me.Sheets.SetText(ControlObjectSettingColumns.EventJudgeTime, rowIndex, obj.EventJudgeTime.ToString)
                Finally
                    Me.Sheets.Reentrant = True
                End Try
            Next
        Finally
            Me.EndOperation()
        End Try
    End Sub
End Class
End Namespace
