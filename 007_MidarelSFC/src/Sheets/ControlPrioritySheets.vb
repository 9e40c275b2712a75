' Binds the control priority list to a grid with one row per entity, where the row number is the
' entity's Objects value. SetValue tags each row with its entity, writes name and priority, and
' gives every row except Control its own combo editor without the zero choice. GetChangedValue
' writes an edited priority back through the row's Tag, so SetValue must have run first.
Imports Midarel.Entity
Imports Midarel.SFC.UI.Forms.Control.SettingSheet
Namespace Sheets
Public Class ControlPrioritySheets
    Inherits AbstractSheets
    ''' <summary>
    ''' Creates a new ControlPriority sheets.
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
            Me.BeginOperation()
            For Each priority As Global.Midarel.Entity.ControlPriorityEntity In Me.Settings.ControlCommunicationSetting.Priorites
                Me.Sheets.Rows(priority.Objects).Tag = priority
                Me.Sheets.SetValue(ControlPrioritySettingColumns.ObjectName, priority.Objects, priority.Objects)
                Me.Sheets.SetValue(ControlPrioritySettingColumns.Priority, priority.Objects, priority.Priority)
                If priority.Objects <> ControlPriorityObjects.Control Then
                    ' The column's editor is cloned so that removing items affects only this cell.
                    ' Items whose value converts to 0 are dropped, so rows other than Control
                    ' cannot select 0.
                    Dim cloneEditor As GrapeCity.Win.ElTabelleSheet.Editors.SuperiorComboEditor = Me.Sheets.CloneEditor(Me.Sheets.Columns(1))
                    Dim comboItems As New List(Of GrapeCity.Win.ElTabelleSheet.Editors.ComboItem)
                    For Each item As GrapeCity.Win.ElTabelleSheet.Editors.ComboItem In cloneEditor.Items
                        Dim value As Int32 = Convert.ToInt32(item.Value)
                        If value <> 0 Then
                            comboItems.Add(item)
                        End If
                    Next
                    ' The filtered items replace the clone's list before it is assigned to the
                    ' Priority cell.
                    cloneEditor.Items.Clear()
                    cloneEditor.Items.AddRange(comboItems.ToArray)
                    Me.Sheets(ControlPrioritySettingColumns.Priority, priority.Objects).Editor = cloneEditor
                End If
            Next
        Finally
            Me.EndOperation()
        End Try
    End Sub
    Public Sub CheckChangingValue(ByVal e As Global.GrapeCity.Win.ElTabelleSheet.ValueChangingEventArgs)
    End Sub
    Public Sub GetChangedValue(ByVal position As Global.GrapeCity.Win.ElTabelleSheet.Position)
        Dim value As Object = Me.Sheets.GetValue(position)
        Select Case position.Column
            Case ControlPrioritySettingColumns.Priority
                ' Reads the entity from the edited row's Tag. Edits in other columns are ignored.
                Dim priority As Global.Midarel.Entity.ControlPriorityEntity = Me.Sheets.Rows(position.Row).Tag
                priority.Priority = Convert.ToInt32(value)
        End Select
    End Sub
End Class
End Namespace
