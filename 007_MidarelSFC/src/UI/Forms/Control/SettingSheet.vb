' Extends the base grid into a settings sheet that checks cell edits, asks the user before keeping
' a rejected value, keeps resized rows and columns at their minimum size and limits clipboard
' traffic. Invalid-cell notifications and leaving an edit both write an error text to the row,
' show confirmation 902, and record the outcome in _hasErrorText, which callers read through
' HasErrorText. _isChecked carries the user's earlier Cancel answer from one Invalid notification
' to the next and is cleared whenever an edit is left. BeginOperation and EndOperation bracket
' bulk changes by turning drawing and calculation off and back on; IsRunning turns both into
' no-ops.
Imports System.ComponentModel
Imports VALRIVIA.Framework.Util
Imports VALRIVIA.Framework.UI.Forms.Control
Imports GrapeCity.Win.ElTabelleSheet
Imports GrapeCity.Win.ElTabelleSheet.Editors

Namespace UI.Forms.Control
'''<summary>
''' 共通設定の一覧表示に使用するシートです
'''</summary>
<LicenseProvider(GetType(LicenseProvider))> _
Public Class SettingSheet
    Inherits BasicSheet

#Region "Fields"
    ''' <summary>
    ''' メッセージ管理
    ''' </summary>
    ''' <remarks></remarks>
    Private _messageManager As MessageManager

    ''' <summary>
    ''' Created on first read of SheetSetting; the resize handlers look up per-row and per-column
    ''' minimum sizes in it.
    ''' </summary>
    Private _sheetSetting As Entity.SheetSetting
    ''' <summary>
    ''' Set after the user cancels the error prompt, so the next Invalid on an empty number cell is
    ''' let through once without prompting. It is cleared there, after an OK answer, and at the end
    ''' of every LeaveEdit.
    ''' </summary>
    Private _isChecked As Boolean = False
    ''' <summary>
    ''' Reflects only the latest notification or edit exit, because each CellNotify clears it before
    ''' deciding.
    ''' </summary>
    Private _hasErrorText As Boolean = False
#End Region '/Fields

#Region "Proterty"

    ''' <summary>
    ''' メッセージ管理を取得するか、設定します
    ''' </summary>
    Public Property MessageManager() As MessageManager
        Get
            ' Created lazily, so the sheet can show messages even when no manager was assigned.
            If _messageManager Is Nothing Then
                _messageManager = New MessageManager
            End If
            Return _messageManager
        End Get
        Set(ByVal value As MessageManager)
            _messageManager = value
        End Set
    End Property

    ''' <summary>
    ''' Cleared while a resize handler adjusts sizes, so size changes made inside the handler are
    ''' not processed again.
    ''' </summary>
    Public Property Reentrant As Boolean = True

    ''' <summary>
    ''' While True, BeginOperation and EndOperation do nothing, so an outer batch keeps drawing and
    ''' calculation suspended until it ends.
    ''' </summary>
    Public Property IsRunning As Boolean = False

    ''' <summary>編集時の除外文字データ</summary>
    Public Property ExclusionString As String = "\/:;*?""'&<>|,#"

    ''' <summary>機器種別(独自チェック用)</summary>
    Public Property SystemType As SystemTypes = SystemTypes.None

    ''' <summary>
    ''' shhetSettingの設定を行います
    ''' </summary>
    Public Property SheetSetting() As Entity.SheetSetting
        Get
            ' Created lazily, so the resize handlers never see Nothing; an empty setting simply
            ' gives no minimum sizes.
            If _sheetSetting Is Nothing Then
                _sheetSetting = New Entity.SheetSetting
            End If
            Return _sheetSetting
        End Get
        Set(ByVal value As Entity.SheetSetting)
            _sheetSetting = value
        End Set
    End Property

    ''' <summary>
    ''' エラーが存在するか判定
    ''' </summary>
    Public ReadOnly Property HasErrorText() As Boolean
        Get
            Return _hasErrorText
        End Get
    End Property

#End Region '/Proterty

#Region "'EventHandlers"

    ''' <summary>
    ''' Every notification first clears the row's error text and the error flag; only the Invalid
    ''' case can set them again.
    ''' </summary>
    Private Sub SettingSheet_CellNotify(ByVal sender As Object, ByVal e As GrapeCity.Win.ElTabelleSheet.CellNotifyEventArgs) Handles Me.CellNotify
        ' イベントは同じでも中身が違うイベントは評価が面倒である
        ' 中身が異なる同名イベントのクラスごとの分岐はありえない(仕様がおかしい)
        ' 必ずNames(EventNames)で評価を行った中で分岐をする

        ' 編集エラー発生時のコントロールの制御をする
        Me.Rows(e.Position.Row).ErrorText = String.Empty
        Me._hasErrorText = False

        Select Case e.Name
            Case CellNotifyEvents.Invalid
                ' Other kinds of cell event can arrive under the same name, so the argument type
                ' is checked before the cast below.
                If TypeOf (e.CellEvent) Is InvalidEventArgs Then
                    Dim needValue As Boolean = False

                    ' 検証した結果、何の問題もなければ、_checked=Trueを返す
                    ' （テキストをセットしたら、再度このイベントが発生してきます。ErrorTextも消えるため、再設定がスッキリします）
                    ' 対象フィールドはNumberEditorの場合のみ値が無かったら必ず値の指定が必要
                    ' 他のEditorの場合描画しないことで表現する。
                    If TypeOf Me(e.Position.Column, e.Position.Row).Editor Is NumberEditor Then
                        ' Only an empty NumberEditor cell counts as missing a value; other editors
                        ' never set needValue.
                        If Me(e.Position.Column, e.Position.Row).Value Is Nothing Then
                            needValue = True
                        End If
                    End If

                    ' An empty number cell the user already accepted once passes silently and
                    ' resets the flag, so the following Invalid prompts again.
                    If needValue AndAlso _isChecked Then
                        _isChecked = False
                        Exit Select
                    End If

                    ' エラー表示のために、ErrorTextプロパティに任意のテキストを設定する必要があります
                    Me.Rows(e.Position.Row).ErrorText = MessageManager.GetMessage(901)

                    ' 確認メッセージなどを必要に応じて表示する
                    Dim result As DialogResult = MessageManager.Show(902, MessageBoxButtons.OKCancel, MessageBoxIcon.Question)

                    ' 値が無くはOKしか存在しないが...
                    ' 初期値に書き戻すか、現在の位置にカーソルを留めるのかは決められる
                    If result = DialogResult.OK Then
                        ' OK keeps the typed value and holds the cursor in the cell, leaving the
                        ' row marked with message 901.
                        Dim revision As InvalidEventArgs = TryCast(e.CellEvent, InvalidEventArgs)
                        revision.Restore = False     ' 初期値に戻さない
                        revision.Cancel = True       ' カーソル状態を留める

                        _isChecked = False
                        _hasErrorText = True
                        Exit Select
                    End If

                    ' Cancel removes the error mark and lets the grid's own Invalid handling
                    ' continue, since Restore and Cancel are left untouched.
                    Me.Rows(e.Position.Row).ErrorText = String.Empty
                    _isChecked = True
                    _hasErrorText = False
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Outside edit mode, Delete and Backspace are swallowed for every editor except TextEditor, so
    ''' only text cells react to them there.
    ''' </summary>
    Private Sub SettingSheet_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        'クリックしていないか存在しない
        If Me.ActivePosition.Row < 0 Then Exit Sub

        Select Case e.KeyCode
            Case Windows.Forms.Keys.Delete, Windows.Forms.Keys.Back
                Dim editor = Me.GetCellInfo(Me.ActivePosition, GrapeCity.Win.ElTabelleSheet.CellInfo.Editor)
                If Not Me.EditState AndAlso TypeOf editor IsNot GrapeCity.Win.ElTabelleSheet.Editors.TextEditor Then
                    'iForm2のDelete,BackspaceがsettingSheetに流れてしまい,隣のセルをクリアするため
                    e.Handled = True
                End If
        End Select
    End Sub

    Private Sub SettingSheet_LeaveEdit(ByVal sender As Object, ByVal e As GrapeCity.Win.ElTabelleSheet.LeaveEditEventArgs) Handles Me.LeaveEdit

        Try
            ' Points CellPosition at the cell being left so GetCellInfo and CancelEdit act on that
            ' cell.
            Me.CellPosition = Me.ActivePosition

            Dim editor = Me.GetCellInfo(CType(Me.CellPosition, GrapeCity.Win.ElTabelleSheet.Position), GrapeCity.Win.ElTabelleSheet.CellInfo.Editor)

            If TypeOf editor IsNot GrapeCity.Win.ElTabelleSheet.Editors.TextEditor Then
                Exit Sub
            End If

            Dim cellTextEditor = TryCast(editor, GrapeCity.Win.ElTabelleSheet.Editors.TextEditor)
            ' A single-line cell has CR and LF removed, e.g. "AB" CR LF "C" becomes "ABC", before
            ' the excluded-character check sees it.
            If cellTextEditor.MultiLine = False Then
                Dim s As String = Me.ActiveCell.Text
                Dim removeText() As Char = New Char() {ControlChars.Cr, ControlChars.Lf}
                For Each t As Char In removeText
                    s = s.Replace(t, "")
                Next
                Me.ActiveCell.Text = s
            End If

            '半角スペース判定
            If Utility.StringUtility.HasExclusionCharacter(ExclusionString, Me.ActiveCell.Text, SystemType) = True Then
                ' A hit on ExclusionString, checked per SystemType, marks the row with message
                ' 904; OK cancels leaving so the user can correct the text, and Cancel reverts it
                ' through CancelEdit.
                Me.Rows(Me.ActivePosition.Row).ErrorText = MessageManager.GetMessage(904)
                If MessageManager.Show(902, MessageBoxButtons.OKCancel, MessageBoxIcon.Question) = Windows.Forms.DialogResult.OK Then
                    e.Cancel = True
                    _hasErrorText = True
                Else
                    Me.CancelEdit(sender, New GrapeCity.Win.ElTabelleSheet.ShortCutNotifyEventArgs(Me.ActivePosition, {GrapeCity.Win.ElTabelleSheet.KeyAction.CancelEdit}))
                    _hasErrorText = False
                End If
            End If
        Finally
            ' Runs on every exit path, including non-text editors, so an accepted empty value is
            ' never carried over to another edit.
            _isChecked = False
        End Try

    End Sub

    Private Sub SettingSheet_Scroll(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Scroll
        '制御無しで継承する仮処理
    End Sub

    Private Sub SettingSheet_ColumnWidthChanged(ByVal sender As Object, ByVal e As GrapeCity.Win.ElTabelleSheet.ResizedEventArgs) Handles MyBase.ColumnWidthChanged
        ' Redraw is captured before BeginOperation turns it off; EndOperation runs only if drawing
        ' was on, so a sheet whose drawing was already suspended stays suspended.
        Dim blnRedraw As Boolean = Me.Redraw

        If (Reentrant = True) Then
            Try
                Me.BeginOperation()
                Reentrant = False

                Dim sh As GrapeCity.Win.ElTabelleSheet.Sheet = CType(sender, GrapeCity.Win.ElTabelleSheet.Sheet)

                ' Covers each resized column, e.g. Start 2 and Count 3 give columns 2, 3 and 4;
                ' all share the same new size e.SpanSize.Size.
                For intCurrentIndex As Integer = e.SpanSize.Start To e.SpanSize.Start + e.SpanSize.Count - 1
                    Dim objSizeEntity As Entity.SheetSizeEntity = Me.SheetSetting.GetSizeColumn(sh, intCurrentIndex)

                    If Not objSizeEntity Is Nothing Then
                        ' A column narrower than its minimum is widened to it, e.g. width 10 with
                        ' minimum 30 becomes 30; columns without a size entry are left as resized.
                        If e.SpanSize.Size < objSizeEntity.MinimumWidth Then
                            sh.Columns(intCurrentIndex).Width = objSizeEntity.MinimumWidth
                        End If
                    End If
                Next
            Catch ex As Exception
                Throw
            Finally
                ' Restored in Finally so a failure during adjustment does not leave later resize
                ' events ignored.
                Reentrant = True
                If blnRedraw = True Then
                    Me.EndOperation()
                End If
            End Try
        End If
    End Sub

    Private Sub SettingSheet_RowHeightChanged(ByVal sender As Object, ByVal e As GrapeCity.Win.ElTabelleSheet.ResizedEventArgs) Handles MyBase.RowHeightChanged
        ' Same scheme as the column handler, applied to rows and their minimum heights.
        Dim blnRedraw As Boolean = Me.Redraw

        If (Reentrant = True) Then
            Try
                Me.BeginOperation()
                Reentrant = False

                Dim sh As GrapeCity.Win.ElTabelleSheet.Sheet = CType(sender, GrapeCity.Win.ElTabelleSheet.Sheet)

                For intCurrentIndex As Integer = e.SpanSize.Start To e.SpanSize.Start + e.SpanSize.Count - 1
                    Dim objSizeEntity As Entity.SheetSizeEntity = Me.SheetSetting.GetSizeRow(sh, intCurrentIndex)

                    If Not objSizeEntity Is Nothing Then
                        ' A row lower than its MinimumHeight is raised to it; rows without a size
                        ' entry keep the height the user gave them.
                        If e.SpanSize.Size < objSizeEntity.MinimumHeight Then
                            sh.Rows(intCurrentIndex).Height = objSizeEntity.MinimumHeight
                        End If
                    End If
                Next
            Catch ex As Exception
                Throw
            Finally
                Reentrant = True
                If blnRedraw = True Then
                    Me.EndOperation()
                End If
            End Try
        End If
    End Sub

    '領域選択された場合はクリップボードを無効にする
    Private Sub SettingSheet_BlockSelected(ByVal sender As Object, ByVal e As BlockSelectedEventArgs) Handles Me.BlockSelected
        Me.AllowClipboard = False
    End Sub

    ' セル単独選択された場合はクリップボードを有効にする
    Private Sub SettingSheet_EnteredCell(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.EnteredCell
        ' The clipboard stays on only when exactly one block of one cell is selected; a second
        ' block or a 2-row block turns it off.
        Dim blocks() As Range = Me.GetBlocks(BlocksType.Selections)
        Dim flag As Boolean = True
        If blocks.Length = 1 Then
            If blocks(0).RowCount > 1 OrElse blocks(0).ColumnCount > 1 Then
                flag = False
            End If
        Else
            flag = False
        End If
        Me.AllowClipboard = flag
    End Sub

    Private Sub SettingSheet_ClippingData(ByVal sender As Object, ByVal e As ClippingDataEventArgs) Handles Me.ClippingData
        '貼り付けデータをチェック
        Select Case e.ClippingAction
            ' Pasting is always cancelled here, so data reaches the sheet only through the Paste
            ' case below.
            Case ClippingAction.Pasting  '貼り付け（SetData）
                'データを無視
                e.Cancel = True

            Case ClippingAction.Copying  '貼り付け（GetData）
                ' For a combo cell the displayed text is copied instead of the stored value, and
                ' the grid's own copy is cancelled; an empty text falls back to the default copy.
                If TypeOf Me.ActiveCell.Editor Is SuperiorComboEditor Then
                    '選択値のテキストを取得して設定する
                    If String.IsNullOrEmpty(Me.ActiveCell.Text) = False Then
                        Clipboard.SetText(Me.ActiveCell.Text)
                        e.Cancel = True
                    End If

                End If

            Case ClippingAction.Paste
                'タブ区切りを含む場合無視する
                Dim sData As String = Clipboard.GetText()
                ' Tab-separated text is multi-cell data and is dropped entirely.
                If sData.Contains(vbTab) Then
                    e.Cancel = True
                    Exit Sub
                End If

                'クリップボードデータをコンボボックスであれば、チェックして貼り付け
                If TypeOf Me.ActiveCell.Editor Is SuperiorComboEditor Then
                    ' Only text matching an item exactly is written; the default paste is
                    ' cancelled either way, so no other text can enter a combo cell.
                    Dim i As Integer = (CType(Me.ActiveCell.Editor, SuperiorComboEditor)).FindStringExact(sData)

                    If i > -1 Then
                        '存在する場合
                        Me.SetText(Me.ActivePosition, sData)
                    End If

                    e.Cancel = True

                ElseIf e.Data Is Nothing AndAlso TypeOf Me.ActiveCell.Editor Is NumberEditor Then
                    e.Cancel = True

                    ' Non-numeric text is dropped, and a number outside MinValue to MaxValue is
                    ' too, e.g. "150" into a 0 to 100 editor is ignored while "42" is set.
                    If NumberUtils.IsNumeric(sData) Then
                        Dim decData As Decimal = Convert.ToDecimal(sData)
                        Dim nEditor As NumberEditor = CType(Me.ActiveCell.Editor, NumberEditor)

                        If nEditor.MaxValue >= decData AndAlso nEditor.MinValue <= decData Then
                            Me.SetValue(Me.ActivePosition, decData)
                        End If
                    End If
                End If
        End Select
    End Sub

#End Region '/'EventHandlers

#Region "'Constructors"
    ''' <summary>
    ''' SettingSheetを既定値で初期化します
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()
        ' Sorting is turned off when the sheet is constructed, before Initialize runs.
        Me.SortEnabled = False

        '検索をハイライトしない
        Me.HighlightEditText = False
    End Sub

    ''' <summary>
    ''' コントロールの初期化をします
    ''' </summary>
    Protected Overrides Sub Initialize()
        MyBase.Initialize()

        ' Runs after the base initialisation so these settings and the Escape shortcut are applied
        ' on top of its defaults.
        Me.AllowDropDown = False
        Me.AddKeyAction()
    End Sub
#End Region '/'Constructors

#Region "'Methods"

    Public Sub BeginOperation()
        If Me.IsRunning = True Then
            Exit Sub
        End If

        Me.Redraw = False
        Me.AutoCalculate = False
    End Sub

    Public Sub EndOperation()
        If Me.IsRunning = True Then
            Exit Sub
        End If

        ' Raises Scroll before drawing resumes so scroll handlers can refresh the view.
        Me.OnScroll(Me, Nothing)

        Me.Redraw = True
        Me.AutoCalculate = True

    End Sub

    ''' <summary>
    ''' セル範囲を選択<para/>
    ''' Sheetモデルのパフォーマンス改善
    ''' </summary>
    ''' <param name="left"></param>
    ''' <param name="top"></param>
    ''' <param name="right"></param>
    ''' <param name="bottom"></param>
    ''' <remarks></remarks>
    Public Sub SelectRange(ByVal left As Integer, ByVal top As Integer, ByVal right As Integer, ByVal bottom As Integer)
        ' Replaces the current CellRange with one rectangle running from column left and row top
        ' to column right and row bottom.
        Me.CellRange = New Range(left, top, right, bottom)
    End Sub

    ''' <summary>
    ''' キー動作に追加を行います
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub AddKeyAction()

        'ESCキーでキャンセル
        Dim keyActions() As KeyAction = {KeyAction.CancelEdit}
        ' Escape runs the grid's CancelEdit action and also calls CancelEdit below, which clears
        ' the row's error text and writes the held value back.
        Dim escapeShortCut = New ShortCut(Keys.Escape, keyActions)
        AddHandler escapeShortCut.ShortCutNotify, AddressOf CancelEdit
        Me.ShortCuts.Add(escapeShortCut)

    End Sub

    ''' <summary>編集状態をキャンセルするイベントを行います</summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub CancelEdit(ByVal sender As Object, ByVal e As GrapeCity.Win.ElTabelleSheet.ShortCutNotifyEventArgs)
        ' Outside edit mode nothing changes; inside it, the held CellValue for the active cell is
        ' written back, discarding the typed text.
        If Me.EditState Then
            Me.Rows(e.Position.Row).ErrorText = String.Empty
            Me.CellPosition = Me.ActivePosition
            Me.ActiveCell.Value = Me.CellValue
        End If

    End Sub

    ''' <summary>列からエディター複製を行います</summary>
    ''' <param name="column"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function CloneEditor(ByVal column As Column) As GridEditor
        Dim nEditor As GridEditor
        ' Looks for a non-public instance Clone on the editor's runtime type and uses it when
        ' present; otherwise the public Clone is used.
        Dim prop As System.Reflection.MethodInfo = column.Editor.[GetType]().[GetMethod]("Clone", System.Reflection.BindingFlags.NonPublic Or System.Reflection.BindingFlags.Instance)
        If prop Is Nothing Then
            ' 現行の画面ロジックで複製できないEditorを使用している場合の考慮。
            nEditor = CType(column.Editor.Clone(), GridEditor)
        Else
            nEditor = CType(prop.Invoke(column.Editor, Nothing), GridEditor)
        End If

        Return nEditor
    End Function

    ''' <summary>センテンスから選択されている最上部の行を取得します</summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetSelectedTopRow() As Integer
        Dim selectedBlocks As Range() = Me.GetBlocks(BlocksType.Selections)

        ' Returns -1 when nothing is selected or the first block is empty; only the first
        ' selection block is examined.
        If selectedBlocks.Length = 0 Then
            Return -1
        End If

        If selectedBlocks(0).IsEmpty Then
            Return -1
        End If

        Return selectedBlocks(0).TopRow
    End Function

    ''' <summary>選択されている最下部の行を取得します</summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetSelectedBottomRow() As Integer
        Dim selectedBlocks As Range() = Me.GetBlocks(BlocksType.Selections)

        ' Same rules as GetSelectedTopRow, giving the bottom row of the first block.
        If selectedBlocks.Length = 0 Then
            Return -1
        End If

        If selectedBlocks(0).IsEmpty Then
            Return -1
        End If

        Return selectedBlocks(0).BottomRow
    End Function

    ''' <summary>
    ''' 選択されている行のインデックスのListを取得します
    ''' </summary>
    ''' <returns>対象の行インデックス</returns>
    ''' <remarks></remarks>
    Public Function GetSelectedRowIndexList() As List(Of Integer)
        Dim selectRows As Range() = Me.GetSelectedRows()

        Dim rowList As New List(Of Integer)
        For Each row As Range In selectRows
            ' Flattens every selected row range without duplicates, e.g. rows 3-4 and 2-3 give 2,
            ' 3, 4 after the sort.
            For index As Integer = row.TopRow To row.BottomRow
                If Not rowList.Contains(index) Then
                    rowList.Add(index)
                End If
            Next
        Next

        rowList.Sort()
        Return rowList
    End Function
    ''' <summary>リサイズされたコントロールから動きが取れなくなる問題のへの対処</summary>
    ''' <remarks></remarks>
    Public Sub AutofitRowHeightFix()
        ' Autofit runs only while the sheet sits in a visible top-level control; otherwise the
        ' call does nothing.
        If Me.TopLevelControl IsNot Nothing AndAlso Me.TopLevelControl.Visible Then
            Me.AutofitRowHeight()
        End If
    End Sub
    ''' <summary>
    ''' 複数選択解除が可能な状態か否か
    ''' </summary>
    ''' <param name="e"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function CheckPossibilityReleseSelection(ByVal e As KeyEventArgs) As Boolean
        ' True only outside edit mode and only for arrow, Home, End, Page Up and Page Down keys;
        ' every other key or edit state gives False.
        If Not Me.EditState Then
            Select Case e.KeyCode
                Case Keys.Down, Keys.Home, Keys.Next, Keys.Prior, Keys.End, _
                     Keys.Left, Keys.Right, Keys.Up
                    Return True
                Case Else
                    Return False
            End Select
        Else
            Return False
        End If
    End Function

#End Region '/'Methods

End Class
End Namespace
