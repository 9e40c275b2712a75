' Shows the control-link settings list as a grid with one row per ControlLinkEntity, and keeps the
' grid and the list in step. Each row's Tag holds its entity, so edits reach the entity through
' GetChangedValue and CheckChangingValue. SetValue rebuilds every row from
' Settings.ControlCommunicationSetting.Links, and Add and Remove change the list and the grid
' together. Remove renumbers No and then rewrites LinkNo in every indoor unit's control-input
' collections so they still point at the same link. The check methods reject duplicates, blank
' required cells and bad IP text, and refuse IO-function changes that an indoor control input
' still uses.
Imports System.Globalization
Imports System.Net
Imports System.Windows.Forms
Imports GrapeCity.Win.ElTabelleSheet
Imports GrapeCity.Win.ElTabelleSheet.Editors
Imports Midarel.Entity
Imports Midarel.SFC.UI.Forms.Control
Imports Midarel.SFC.Utility

Namespace Sheets

    ''' <summary>
    '''     制御LINKシートDisplayerクラス
    ''' </summary>
    Public Class ControlLinkSheets
        Inherits AbstractSheets

#Region "定数"

        ''' <summary>
        ''' Port range used by CheckChangingValue to clamp column 5; MaxSettings caps the row count
        ''' in CheckAdd and the ServerNo/SignalNo picked in SetNewCombinationNo.
        ''' </summary>
        Private Const MaxPortNo As Integer = 65535
        Private Const MinPortNo As Integer = 0
        Private Const MaxSettings As Integer = 128

#End Region

#Region "コンストラクタ"

        ''' <summary>
        '''   コンストラクタ
        ''' </summary>
        ''' <param name="sheets">Excelシートコントロール</param>
        ''' <param name="settings">現在設定情報</param>
        Public Sub New(ByVal sheets As SettingSheet, ByVal settings As Settings)
            MyBase.New(sheets, settings)
        End Sub
#End Region

#Region "設定値設定"

        ''' <summary>
        '''     新エリア
        ''' </summary>
        Public Overrides Sub SetValue()
            ' EndOperation sits in Finally so it pairs with BeginOperation even when a row fails
            ' to load.
            Try
                BeginOperation()

                '行数を全クリア
                Sheets.MaxRows = 0

                ' Each entity gets the row at the current MaxRows index, so rows follow list
                ' order; the Tag set below is what every other method uses to map a row back to
                ' its entity.
                For Each control As ControlLinkEntity In Settings.ControlCommunicationSetting.Links
                    Dim targetRow As Integer = Sheets.MaxRows
                    Sheets.MaxRows += 1
                    '制御LINK情報
                    Sheets.Rows(targetRow).Tag = control
                    Sheets.RowHeaders(targetRow).Caption = control.No.ToString
                    Sheets.SetValue(0, targetRow, control.No)
                    Sheets.SetValue(1, targetRow, control.ServerNo)
                    Sheets.SetValue(2, targetRow, control.SignalNo)
                    Sheets.SetValue(3, targetRow, control.DeviceObjectNo)
                    Sheets.SetValue(5, targetRow, control.PortNo)
                    Sheets.SetValue(6, targetRow, control.SignalName)
                    Sheets.SetValue(8, targetRow, control.ObjectType)
                    Sheets.SetValue(9, targetRow, control.ObjectNo)
                    Sheets.SetValue(10, targetRow, control.SignalLogic)
                    Sheets.SetValue(11, targetRow, control.GeneralSignal)
                    'IO機能用
                    Sheets.SetValue(7, targetRow, control.IOFunction)

                    ' Reentrant is switched off only for the port text write and restored in
                    ' Finally, so it comes back on even if SetText throws.
                    Try
                        Sheets.Reentrant = False
                        Sheets.SetText(5, targetRow, control.PortNo.ToString)
                    Finally
                        Sheets.Reentrant = True
                    End Try

                    ' When the cleaned address is null or empty, the underscore placeholder is
                    ' written as text instead; GetChangedValue strips underscores again when
                    ' column 4 is read back.
                    Dim checkedStr As String = StringUtility.CheckAddressString(control.IPAddress)
                    If String.IsNullOrEmpty(checkedStr) Then
                        Sheets.SetText(4, targetRow, "_._._._")
                    Else
                        Sheets.SetValue(4, targetRow, checkedStr)
                    End If
                Next
            Finally
                EndOperation()
            End Try
        End Sub
#End Region

#Region "行操作"

        ''' <summary>
        '''     行の追加します。
        ''' </summary>
        Public Overrides Sub Add()
            ' Appends a default row whose No equals its 1-based position, which holds because
            ' Remove renumbers No to stay contiguous.
            Try
                BeginOperation()

                Dim targetRow As Integer

                ' With 3 rows, MaxRows becomes 4, targetRow is 3 and the new No is 4.
                Sheets.MaxRows += 1
                targetRow = Sheets.MaxRows - 1
                Sheets.ActivePosition = New Position(1, targetRow)

                ' Both signal logic fields start Negative; the other fields keep the entity's
                ' defaults and are copied into their columns below.
                Dim setting As New ControlLinkEntity
                setting.No = targetRow + 1
                setting.SignalLogic = SignalLogics.Negative
                setting.GeneralSignal = SignalLogics.Negative
                '設定エリア
                Settings.ControlCommunicationSetting.Links.Add(setting)
                Sheets.Rows(targetRow).Tag = setting

                '連携組No設定
                SetNewCombinationNo(setting)

                Sheets.RowHeaders(targetRow).Caption = setting.No.ToString
                Sheets.SetValue(0, targetRow, setting.No)
                '接続先サーバーNo
                Sheets.SetValue(1, targetRow, setting.ServerNo)
                '接続先信号No
                Sheets.SetValue(2, targetRow, setting.SignalNo)
                'コントローラーポートNo
                Sheets.SetValue(5, targetRow, setting.PortNo)
                'IO機能
                Sheets.SetValue(7, targetRow, setting.IOFunction)
                'リンク対象機器オブジェクト種別
                Sheets.SetValue(8, targetRow, setting.ObjectType)
                '信号ロジック
                Sheets.SetValue(10, targetRow, setting.SignalLogic)
                '一般信号表示
                Sheets.SetValue(11, targetRow, setting.GeneralSignal)

                ' Height is fitted after all cells are filled so it reflects the final contents.
                Sheets.AutofitRowHeight(targetRow)
            Finally
                EndOperation()
            End Try
        End Sub

        ''' <summary>
        '''     行を削除します。
        ''' </summary>
        Public Overrides Sub Remove()
            Try
                BeginOperation()

                Sheets.GetSelectedTopRow()
                Dim targets As Range() = Sheets.GetSelectedRows()
                ' Counts the rows already deleted, because selection indexes were taken before any
                ' deletion; for a selection of rows 2 to 3, row 2 is removed first, then selection
                ' index 3 maps to current row 2.
                Dim removeIndex As Integer = 0
                For Each target As Range In targets
                    ' 選択範囲から順に削除
                    Dim startIndex As Integer = target.TopRow
                    Dim endIndex As Integer = target.BottomRow
                    For rowIndex As Integer = startIndex To endIndex
                        Dim row As Row = Sheets.Rows(rowIndex - removeIndex)
                        ' The entity is taken from the Tag before the row is removed, so the list
                        ' entry and the grid row go together.
                        Dim setting As ControlLinkEntity = DirectCast(row.Tag, ControlLinkEntity)
                        Settings.ControlCommunicationSetting.Links.Remove(setting)
                        Sheets.RemoveRow(row.Index, 1, False)
                        removeIndex += 1
                    Next
                Next

                '行ラベル振り直し
                '表示順と同じキーを作成→後で取得できるように
                'combinationNoに対してNo
                Dim combinationNoList As New Dictionary(Of Integer, Integer)()
                ' Builds a map from old No to new No while renumbering. The new No is the entity's
                ' position in Links plus one, not its grid position. Example: Links [No1, No3]
                ' after No2 is removed gives {1→1, 3→2}. Dictionary.Add throws if two rows carried
                ' the same old No.
                For settingIndex As Integer = 0 To Sheets.MaxRows - 1
                    Dim setting As ControlLinkEntity = DirectCast(Sheets.Rows(settingIndex).Tag, ControlLinkEntity)
                    Dim settingNo As Integer = Settings.ControlCommunicationSetting.Links.IndexOf(setting)
                    Dim tmp As ControlLinkEntity = Settings.ControlCommunicationSetting.Links(settingNo)
                    combinationNoList.Add(tmp.No, settingNo + 1)
                    tmp.No = settingNo + 1
                    Sheets.RowHeaders(settingIndex).Caption = tmp.No.ToString
                    Sheets.SetValue(0, settingIndex, tmp.No)
                Next

                '制御LINK No付替え
                ChangeControlLinkNo(combinationNoList)

            Finally
                EndOperation()
            End Try
        End Sub
#End Region

#Region "チェック"

        ''' <summary>
        '''     全引き込みチェック
        ''' </summary>
        Public Overrides Sub Check()
            '同一パターンの設定チェックを行う
            CheckSamePatternSetting()

            ' Columns 1, 2, 3, 5, 6 and 9 must be non-blank after Trim, and column 4 must parse
            ' with IPAddress.TryParse. The first failure throws with its column and row, and the
            ' message shows a 1-based row number.
            For row As Integer = 0 To Sheets.MaxRows - 1
                For column As Integer = 0 To Sheets.MaxColumns - 1
                    Select Case column
                        Case 1, 2, 3, 5, 6, 9
                            '必須入力
                            If String.IsNullOrEmpty(Sheets.GetText(column, row).Trim) Then
                                Throw New InadequateInputException(GetMessage(MessageID.M214, Sheets.ColumnHeaders(column, 1).Caption, row + 1), Sheets, column, row)
                            End If
                        Case 4
                            'IPアドレス部分のチェック
                            Dim ipText As String = Sheets.GetText(column, row)
                            Dim address As IPAddress = Nothing
                            If Not IPAddress.TryParse(ipText, address) Then
                                Throw New InadequateInputException(GetMessage(MessageID.M214, Sheets.ColumnHeaders(column, 1).Caption, row + 1), Sheets, column, row)
                            End If
                    End Select
                Next
            Next
        End Sub

        ''' <summary>
        '''     リストの追加チェック
        ''' </summary>
        Public Sub CheckAdd()
            ' Throws once the grid already holds MaxSettings (128) rows, so a 129th row is never
            ' added. The message names the parent tab page's text, or column 3's top header when
            ' the parent is not a TabPage.
            If MaxSettings <= Sheets.MaxRows Then
                Throw New ApplicationException(GetMessage(MessageID.M276, If(TypeOf Sheets.Parent Is TabPage,
                                                                             Sheets.Parent.Text,
                                                                             Sheets.ColumnHeaders(3, 0).Caption)))
            End If
        End Sub

        ''' <summary>
        '''     リストの削除チェック
        ''' </summary>
        ''' <returns>使用チェック結果</returns>
        Public Function CheckRemove() As Boolean
            ' Returns True at the first selected row whose IO function is still referenced by an
            ' indoor control input, so the caller can refuse the deletion.
            Sheets.GetSelectedTopRow()
            For Each target As Range In Sheets.GetSelectedRows()
                ' 選択範囲から順に削除
                Dim startIndex As Integer = target.TopRow
                Dim endIndex As Integer = target.BottomRow
                For settingIndex As Integer = startIndex To endIndex
                    Dim setting As ControlLinkEntity = DirectCast(Sheets.Rows(settingIndex).Tag, ControlLinkEntity)
                    'IO機能が使用されていればTrue
                    If CheckUsedIoFunction(setting.IOFunction, settingIndex) Then
                        Return True
                    End If
                Next
            Next
            Return False
        End Function

        ''' <summary>
        '''     同一パターンの設定チェック
        ''' </summary>
        Private Sub CheckSamePatternSetting()
            ' Compares every pair of rows once through their Tags, and the error points at column
            ' 1 of the later row. Two rows may not share both ServerNo and SignalNo. They also may
            ' not share ServerNo and IOFunction unless that function is None.
            For row1 As Integer = 0 To Sheets.MaxRows - 1
                Dim setting1 As ControlLinkEntity = DirectCast(Sheets.Rows(row1).Tag, ControlLinkEntity)
                For row2 As Integer = row1 + 1 To Sheets.MaxRows - 1
                    Dim setting2 As ControlLinkEntity = DirectCast(Sheets.Rows(row2).Tag, ControlLinkEntity)
                    If setting1.ServerNo = setting2.ServerNo AndAlso setting1.SignalNo = setting2.SignalNo Then
                        Throw New InadequateInputException(GetMessage(MessageID.M207, Sheets.ColumnHeaders(1).Caption,
                                                                      Sheets.ColumnHeaders(2).Caption), Sheets, 1,
                                                           row2)
                    End If
                    If setting1.ServerNo = setting2.ServerNo AndAlso setting1.IOFunction = setting2.IOFunction AndAlso
                       setting1.IOFunction <> IOFunctions.None Then
                        Throw New InadequateInputException(GetMessage(MessageID.M207, Sheets.ColumnHeaders(1).Caption,
                                                                      Sheets.ColumnHeaders(7).Caption), Sheets, 1,
                                                           row2)
                    End If
                Next
            Next
        End Sub

        ''' <summary>
        '''     値チェンジチェック
        ''' </summary>
        Public Sub CheckChangingValue(ByVal e As ValueChangingEventArgs)
            ' Only column 5 (port) is handled here. The entity's PortNo is set here, since
            ' GetChangedValue has no case for column 5.
            Select Case e.Position.Column
                Case 5
                    ' 数値
                    Dim validValue As Integer = 0
                    ' With no pending value, the active cell's text is parsed with spaces removed;
                    ' a failed parse leaves 0.
                    If e.Value Is Nothing Then
                        Integer.TryParse(Sheets.ActiveCell.Text.Replace(" ", String.Empty), validValue)
                    Else
                        validValue = Convert.ToInt32(e.Value)
                    End If
                    ' Out-of-range values are clamped and written back to e.Value so the cell
                    ' shows the clamped number, e.g. 70000 becomes 65535 and -1 becomes 0.
                    Select Case validValue
                        Case Is < MinPortNo
                            validValue = MinPortNo
                            e.Value = validValue
                        Case Is > MaxPortNo
                            validValue = MaxPortNo
                            e.Value = validValue
                    End Select
                    DirectCast(Sheets.Rows(e.Position.Row).Tag, ControlLinkEntity).PortNo = validValue
            End Select
        End Sub

        ''' <summary>
        '''     変更された値がIO機能であれば使用チェックを行う
        ''' </summary>
        ''' <param name="e"></param>
        ''' <returns>使用されていればTrue</returns>
        Public Function CheckUsedIoFunction(ByVal e As ValueChangingEventArgs) As Boolean
            ' Only an IO-function edit (column 7) with a previous value is checked, and it is the
            ' old function that is tested, since the change would drop it.
            If e.Position.Column = 7 AndAlso e.OldValue IsNot Nothing Then
                Return CheckUsedIoFunction(DirectCast(e.OldValue, IOFunctions), e.Position.Row)
            Else
                Return False
            End If
        End Function

        ''' <summary>
        '''     IO機能が使用されているか
        ''' </summary>
        ''' <param name="oldIOFunction">旧IO機能</param>
        ''' <param name="targetRow"></param>
        ''' <returns>ＩＯ機能が使用されていればTrue</returns>
        Public Function CheckUsedIoFunction(ByVal oldIOFunction As IOFunctions, ByVal targetRow As Integer) _
            As Boolean
            ' None can never be referenced, so there is nothing to search.
            If oldIOFunction = IOFunctions.None Then
                Return False
            End If

            ' The link number searched for is the row's No from column 0.
            Dim no As Integer = Convert.ToInt32(Sheets.GetValue(0, targetRow))
            ' 全制御入力から調査
            For Each indoor As IndoorSetting In Settings.ZoneSetting.GetIndoorList()
                Dim checkTargets As ControlInputCollection = Nothing
                ' Picks the indoor collection that matches the old function; each of the six
                ' functions has its own collection.
                Select Case oldIOFunction
                    Case IOFunctions.FireAlarm
                        checkTargets = indoor.ControlLink.FireAlarm
                    Case IOFunctions.Demand
                        checkTargets = indoor.ControlLink.Demand
                    Case IOFunctions.PowerOutage
                        checkTargets = indoor.ControlLink.PowerOutage
                    Case IOFunctions.Security
                        checkTargets = indoor.ControlLink.Security
                    Case IOFunctions.PrivatePowerGeneration
                        checkTargets = indoor.ControlLink.PrivatePowerGeneration
                    Case IOFunctions.General
                        checkTargets = indoor.ControlLink.General
                End Select
                ' An input counts as using this link only when it is a ControlLink input, its
                ' LinkNo equals the row's No and its Level is above zero.
                For Each setting As ControlInputEntity In checkTargets
                    'すでにLINK設定済みであればエラー
                    If setting.InputType = ControlInputTypes.ControlLink AndAlso
                       setting.LinkNo = no AndAlso setting.Level > 0 Then
                        Return True
                    End If
                Next
            Next
            Return False
        End Function

        ''' <summary>
        '''     値変化時処理
        ''' </summary>
        ''' <param name="position">位置</param>
        Public Sub GetChangedValue(ByVal position As Position)
            ' Copies the committed cell value into the matching field of the row's entity; column
            ' 0 is absent because No is set by Add and Remove.
            Dim setting As ControlLinkEntity = DirectCast(Sheets.Rows(position.Row).Tag, ControlLinkEntity)
            Dim value As Object = Sheets.GetValue(position)

            Select Case position.Column
                Case 1
                    setting.ServerNo = Convert.ToInt32(value)
                Case 2
                    setting.SignalNo = Convert.ToInt32(value)
                Case 3
                    setting.DeviceObjectNo = Convert.ToInt32(value)
                Case 4
                    ' Underscore placeholders are removed from the text before it is stored, so
                    ' the placeholder written by SetValue is stored without them.
                    setting.IPAddress = Sheets.GetText(position).Replace("_", String.Empty)
                Case 6
                    If value Is Nothing Then
                        setting.SignalName = String.Empty
                    Else
                        setting.SignalName = DirectCast(value, String)
                    End If
                Case 7
                    setting.IOFunction = DirectCast(value, IOFunctions)
                    '一般信号表示の設定可否更新
                    Sheets(11, position.Row).Enabled = Convert.ToInt32(value) = 10
                    If Not Sheets(11, position.Row).Enabled Then
                        Sheets.SetValue(11, position.Row, SignalLogics.Negative)
                    End If
                    ' Column 8 is disabled when the IO function's value is 5. ChangeLinkObjectType
                    ' runs after this and reads that Enabled state, so the order of these lines
                    ' matters.
                    Sheets(8, position.Row).Enabled = Not (Convert.ToInt32(value) = 5)
                    ChangeLinkObjectType(position.Row)

                Case 8
                    setting.ObjectType = DirectCast(value, ControlObjectTypes)
                Case 9
                    setting.ObjectNo = Convert.ToInt32(value)
                Case 10
                    setting.SignalLogic = DirectCast(value, SignalLogics)
                Case 11
                    setting.GeneralSignal = DirectCast(value, SignalLogics)
            End Select
        End Sub

        ''' <summary>
        '''     新規項目追加時の連携組No設定(制御Input設定を表示した際に項目をコピーしてくるため)
        ''' </summary>
        Private Sub SetNewCombinationNo(ByVal setting As ControlLinkEntity)
            'サーバーNoと信号Noが一致するような項目を探す
            Dim serialNo As Integer = 0
            ' Finds the largest ServerNo among the other rows whose ServerNo equals their own
            ' SignalNo. Rows (3,3), (5,7) and (4,4) give serialNo 4, so the new row gets (5,5).
            For settingIndex As Integer = 0 To Sheets.MaxRows - 1

                Dim row As ControlLinkEntity = DirectCast(Sheets.Rows(settingIndex).Tag, ControlLinkEntity)
                If Not row.Equals(setting) AndAlso row.ServerNo = row.SignalNo AndAlso serialNo < row.ServerNo Then
                    serialNo = row.ServerNo
                End If
            Next

            If 0 < serialNo Then
                ' The next number is capped at MaxSettings, so 128 stays 128 instead of becoming
                ' 129.
                If serialNo + 1 <= MaxSettings Then
                    setting.ServerNo = serialNo + 1
                    setting.SignalNo = serialNo + 1
                Else
                    '最大行数がMaxSettings(128)なため、setNoが129をこえてしまった場合、128を設定する
                    setting.ServerNo = MaxSettings
                    setting.SignalNo = MaxSettings
                End If
            Else
                '存在しなければ新規No設定
                setting.ServerNo = setting.No
                setting.SignalNo = setting.No
            End If
        End Sub


        ''' <summary>
        '''     ソートを行う
        ''' </summary>
        Public Overloads Sub Sort(ByVal targetColumn As Integer)
            Try
                Sheets.BeginOperation()
                ' ソート設定
                If Sheets.SortKey = targetColumn AndAlso Sheets.SortKeyOrder = GrapeCity.Win.ElTabelleSheet.SortOrder.Ascending Then
                    Sheets.SortKeyOrder = GrapeCity.Win.ElTabelleSheet.SortOrder.Descending
                Else
                    Sheets.SortKeyOrder = GrapeCity.Win.ElTabelleSheet.SortOrder.Ascending
                End If
                Sheets.SortKey = targetColumn
                Dim tgt As SortItem = Nothing

                Select Case (targetColumn)
                    ' ソート対象ポートNo
                    Case 5
                        ' Port numbers are copied as integers into column 12 and that column is
                        ' sorted, so ports sort by number rather than by text, e.g. 80 before 443.
                        For row As Integer = 0 To Sheets.MaxRows - 1
                            Dim portNo As Integer = Convert.ToInt32(Sheets.GetText(targetColumn, row))
                            Sheets.SetValue(12, row, portNo)
                        Next
                        tgt = New SortItem(12, Sheets.SortKeyOrder, New Comparer(CultureInfo.InvariantCulture))
                        ' それ以外
                    Case Else
                        tgt = New SortItem(targetColumn, Sheets.SortKeyOrder, New Comparer(CultureInfo.InvariantCulture))
                End Select

                ' No (column 0) is the second key, in the same direction, so rows with equal
                ' primary values keep a fixed order.
                Dim target2 As New SortItem(0, Sheets.SortKeyOrder, New Comparer(CultureInfo.InvariantCulture))
                Sheets.Sort(New SortItem() {tgt, target2})
            Finally
                Sheets.EndOperation()
            End Try
        End Sub

        ''' <summary>
        '''     制御LINK Noの付替え
        ''' </summary>
        Private Sub ChangeControlLinkNo(ByVal combinationNoList As Dictionary(Of Integer, Integer))
            ' Rewrites each ControlLink input's LinkNo through the old-to-new map. An input whose
            ' link was deleted is not in the map and gets -1. Each collection is re-sorted after
            ' its numbers change.
            Dim listAction As Action(Of ControlInputCollection) = _
            Sub(linkList As ControlInputCollection)

                For Each input As ControlInputEntity In linkList
                    If input.InputType = ControlInputTypes.ControlLink Then
                        If combinationNoList.ContainsKey(input.LinkNo) Then
                            input.LinkNo = combinationNoList(input.LinkNo)
                        Else
                            input.LinkNo = -1
                        End If
                    End If
                Next
                linkList.Sort()
            End Sub
            ' All six collections of every indoor unit are updated, matching the collections that
            ' CheckUsedIoFunction searches.
            For Each indoor As IndoorSetting In Settings.ZoneSetting.GetIndoorList()
                listAction.Invoke(indoor.ControlLink.Demand)
                listAction.Invoke(indoor.ControlLink.FireAlarm)
                listAction.Invoke(indoor.ControlLink.PowerOutage)
                listAction.Invoke(indoor.ControlLink.Security)
                listAction.Invoke(indoor.ControlLink.PrivatePowerGeneration)
                listAction.Invoke(indoor.ControlLink.General)
            Next
        End Sub
#End Region

#Region "連動対象オブジェクト種別選択可能状況制御"
        ''' <summary>
        '''     連動対象オブジェクト種別選択可能状況制御
        ''' </summary>
        ''' <param name="targetRow">対象行</param>
        Private Sub ChangeLinkObjectType(ByVal targetRow As Integer)
            ' Column 8's Enabled state, set by GetChangedValue, decides which object types this
            ' row may offer.
            Dim IsUsingOutput As Boolean = Sheets(8, targetRow).Enabled
            ' The column editor is cloned and the filtered clone is assigned to this one cell, so
            ' other rows keep the full list.
            Dim columnEditorClone As SuperiorComboEditor = DirectCast(Sheets.CloneEditor(Sheets.Columns(8)),
                                                                      SuperiorComboEditor)
            Dim list As New List(Of ComboItem)
            ' An enabled cell drops None; a disabled cell drops BV, BO and BI; every other item is
            ' kept either way.
            For Each item As ComboItem In columnEditorClone.Items
                Select Case Convert.ToInt32(item.Value)
                    Case ControlObjectTypes.BV, ControlObjectTypes.BO,
                         ControlObjectTypes.BI
                        If Not IsUsingOutput Then
                            Continue For
                        End If
                    Case ControlObjectTypes.None
                        If IsUsingOutput Then
                            Continue For
                        End If
                End Select
                list.Add(item)
            Next
            columnEditorClone.Items.Clear()
            columnEditorClone.Items.AddRange(list.ToArray())

            ' Reentrant is turned off only while the editor is replaced, and Finally restores it.
            Try
                Sheets.Reentrant = False
                Sheets(8, targetRow).Editor = columnEditorClone
            Finally
                Sheets.Reentrant = True
            End Try
            ' An enabled cell left empty gets the default object type of a new ControlLinkEntity;
            ' a disabled cell is always reset to None.
            Select Case True
                Case IsUsingOutput AndAlso Sheets.GetValue(8, targetRow) Is Nothing
                    Sheets.SetValue(8, targetRow, New ControlLinkEntity().ObjectType)
                Case Not IsUsingOutput
                    Sheets.SetValue(8, targetRow, ControlObjectTypes.None)
            End Select
        End Sub
#End Region

    End Class
End Namespace
