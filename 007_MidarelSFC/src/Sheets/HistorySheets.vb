' Fills a history sheet from the project's history collection, and removes selected rows from both
' the sheet and that collection. SetValue builds one row for each history entry that resolves to a
' known system and model, and stores the entry in the row's Tag. Remove later reads that Tag to
' delete the matching entry. Both operations are wrapped in BeginOperation and EndOperation, with
' EndOperation in Finally so it runs even after an exception.
Imports Midarel.SFC.Entity
Imports Midarel.SFC.UI.Forms.Control
Imports VALRIVIA.Framework.UI.Forms.Control
Imports Midarel.SFC.Languages.Resources
Imports GrapeCity.Win.ElTabelleSheet
Imports System.IO
Imports Midarel.SFC.Utility

Namespace Sheets
    ''' <summary>
    ''' Implements IComparer so that Remove can sort its own selection ranges with Compare.
    ''' </summary>
    Public Class HistorySheets
        Inherits AbstractSheets
        Implements IComparer

#Region " Membor Fields "
        ''' <summary>
        ''' Supplies the history collection and the system model names; SetValue reads the
        ''' collection and Remove changes it.
        ''' </summary>
        Private _parameter As Parameter
#End Region

#Region " Construcor "
        Public Sub New(ByVal sheets As SettingSheet, ByVal parameter As Parameter)
            MyBase.New(sheets, Nothing)
            Me._parameter = parameter
        End Sub
#End Region

#Region " Methods "
        Public Overrides Sub Remove()
            Try
                Me.BeginOperation()
                Dim ranges() As Range = Me.Sheets.GetSelectedRows
                ' The ranges must be in ascending top-row order for the offset n to work, because
                ' each earlier deletion shifts every later row up by one.
                Array.Sort(ranges, Me)
                Dim n As Integer = 0
                For Each r As Range In ranges
                    For row As Integer = r.TopRow To r.BottomRow
                        ' For example, selecting rows 2-3 and 5 deletes sheet row 2, then row
                        ' 3-1=2, then row 5-2=3, which are the original rows 2, 3 and 5.
                        Dim actRow As Row = Me.Sheets.Rows(row - n)
                        ' Removes the entity that SetValue stored in Tag, so the collection and
                        ' the sheet stay in step.
                        Me._parameter.ProjectEntity.HistoryCollection.Remove(actRow.Tag)
                        Me.Sheets.RemoveRow(actRow.Index, 1, False)
                        n += 1
                    Next
                Next
            Finally
                Me.EndOperation()
            End Try
        End Sub
        Public Overrides Sub SetValue()
            Try
                Me.BeginOperation()
                ' Discards all rows so the sheet is rebuilt from scratch.
                Me.Sheets.MaxRows = 0

                Dim manager As New Midarel.Manager.BmsManager
                Dim entity As Global.Midarel.Entity.BmsEntity

                For i As Integer = 0 To Me._parameter.ProjectEntity.HistoryCollection.Count - 1
                    Dim history As HistoryEntity = Me._parameter.ProjectEntity.HistoryCollection(i)

                    entity = manager.GetBmsEntity(history.SystemType, history.ServerType)
                    ' Entries with no BmsEntity for their system and server type stay in the
                    ' collection but get no row.
                    If entity Is Nothing Then
                        Continue For
                    End If

                    If history.SystemModelNo = 0 Then
                        ' Zero means no model number is set; the default from the options is
                        ' written back into the history entry itself, so the change persists in
                        ' the collection.
                        history.SystemModelNo = Convert.ToInt32(entity.Options.GetKeyValueEntity("DefaultModelNo").Value)
                    End If

                    Dim corrModel As CorrespondenceModel = Me._parameter.SystemModelNameEntity.GetCorrespondenceModel(history.SystemType, history.SystemModelNo)
                    If corrModel Is Nothing Then
                        Continue For
                    End If

                    Dim systemName As String = SettingUtility.GetSystemName(history.SystemType, Me.Sheets.MessageManager)

                    Dim row As Row
                    Me.Sheets.MaxRows += 1
                    row = Me.Sheets.Rows(Me.Sheets.MaxRows - 1)
                    '***** Sheetに値を設定
                    row.Tag = history
                    Me.Sheets.SetValue(0, row.Index, history.FileName)
                    Me.Sheets.SetValue(2, row.Index, history.Created)
                    Me.Sheets.SetValue(3, row.Index, history.Updated)
                    ' Column 1 shows the system name and model name formatted through message
                    ' M018; the column index, not call order, decides placement.
                    Me.Sheets.SetValue(1, row.Index, GetMessage(MessageID.M018, systemName, corrModel.ModelName))
                    Me.Sheets.SetValue(4, row.Index, Path.GetDirectoryName(history.FilePath))
                Next
                ' The first cell is activated only when at least one row was added.
                If Me.Sheets.MaxRows > 0 Then Me.Sheets.ActivePosition = New Position(0, 0)
                Me.Sheets.AutofitColumnWidth()

                ' After filling, the rows are sorted on column 3, the Updated time, in ascending
                ' order.
                Dim item As New SortItem(3, False, SortOrder.Ascending)
                Me.Sheets.Sort(New SortItem() {item})
            Finally
                Me.EndOperation()
            End Try
        End Sub

        ''' <summary>
        ''' 範囲を先頭行で比較します。
        ''' </summary>
        ''' <returns>x &gt; y: 正の整数、x = y: 0、x &lt; y: 負の整数</returns>
        Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements _
            IComparer.Compare

            ' Negative when x starts above y, zero for the same top row.
            Return CType(x, Range).TopRow - CType(y, Range).TopRow
        End Function
#End Region
    End Class
End Namespace
