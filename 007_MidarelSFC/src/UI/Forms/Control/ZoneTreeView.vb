' Makes a tree view that follows a drag across its nodes, highlighting the node under the pointer
' and choosing the drag effect from whether that node is selected. _currentOverNode remembers the
' highlighted node so its colours can be restored when the pointer moves on, leaves, drops or the
' mouse button is released. _hoverStartTime times how long the pointer has hovered: after 800 ms
' the node expands, after 300 ms hidden neighbours are scrolled into view, and each such action
' restarts the timer.
Imports System.Windows.Forms
Imports System.Drawing

Namespace UI.Forms.Control
Public Class ZoneTreeView
    Inherits TreeView
    Private _currentOverNode As TreeNode = Nothing
    Private _hoverStartTime As DateTime = DateTime.MinValue

    Protected Overrides Sub OnDragLeave(ByVal e As System.EventArgs)
        MyBase.OnDragLeave(e)

        If _currentOverNode IsNot Nothing Then
            _currentOverNode.BackColor = _currentOverNode.TreeView.BackColor
            _currentOverNode.ForeColor = _currentOverNode.TreeView.ForeColor
        End If

        _currentOverNode = Nothing
    End Sub

    Protected Overrides Sub OnDragOver(ByVal drgevent As System.Windows.Forms.DragEventArgs)
        MyBase.OnDragOver(drgevent)

        ' Starts the hover clock on the first drag-over, when it still holds DateTime.MinValue.
        If DateTime.Equals(Me._hoverStartTime, DateTime.MinValue) Then
            Me._hoverStartTime = DateTime.Now
        End If

        Dim loc As New Point
        loc = Me.PointToScreen(Point.Empty)

        ' Drag coordinates are in screen space, so the screen position of the client origin is
        ' subtracted before hit-testing.
        Dim newOverNode As TreeNode = Me.GetNodeAt(drgevent.X - loc.X, drgevent.Y - loc.Y)


        'ホバー状態になった時間に応じた処理をします。
        If newOverNode IsNot Nothing Then
            Dim hoverTime As Integer = CInt(DateTime.Now.Subtract(Me._hoverStartTime).TotalMilliseconds)

            ' Hovering 800 ms or more expands the node; 300 to 799 ms scrolls a hidden previous or
            ' next node into view. Each action restarts the clock, so expansion needs a fresh 800
            ' ms.
            If hoverTime >= 800 Then
                newOverNode.Expand()
                Me._hoverStartTime = DateTime.Now
            ElseIf hoverTime >= 300 Then
                If newOverNode.PrevVisibleNode IsNot Nothing AndAlso Not newOverNode.PrevVisibleNode.IsVisible Then
                    newOverNode.PrevVisibleNode.EnsureVisible()
                    Me._hoverStartTime = DateTime.Now
                End If
                If newOverNode.NextVisibleNode IsNot Nothing AndAlso Not newOverNode.NextVisibleNode.IsVisible Then
                    ' ここでNextVisibleNodeではなく、最終行が画面内に表示されないことがある
                    ' その場合一度スクロールを戻す必要があり、その間もう一度Dragイベントが発生するため変な挙動になる。
                    ' Enter直後に処理するのではなく１回空けてDragされた場合に処理した方が挙動がスムーズになる
                    newOverNode.NextVisibleNode.EnsureVisible()
                    Me._hoverStartTime = DateTime.Now
                End If
            End If
        End If

        'ツリー ノードの Backcolor と ForeColor を変更します。
        If newOverNode IsNot Me._currentOverNode Then
            If Me._currentOverNode IsNot Nothing Then
                Me._currentOverNode.BackColor = Me._currentOverNode.TreeView.BackColor
                Me._currentOverNode.ForeColor = Me._currentOverNode.TreeView.ForeColor
            End If

            If newOverNode IsNot Nothing Then
                If newOverNode.IsSelected = False Then
                    '選択状態ではない場合は更新
                    newOverNode.BackColor = SystemColors.Highlight
                    newOverNode.ForeColor = SystemColors.HighlightText
                    Me._hoverStartTime = DateTime.Now
                    drgevent.Effect = DragDropEffects.Copy
                Else
                    '選択状態の場合は更新しない
                    drgevent.Effect = DragDropEffects.None
                End If

                Me._currentOverNode = newOverNode
            End If
        Else
            '前回同様ノードの場合は移動可能（選択状態のノードは不可のまま）
            drgevent.Effect = If(Me._currentOverNode IsNot Nothing AndAlso Me._currentOverNode.IsSelected, DragDropEffects.None, DragDropEffects.Copy)
        End If
    End Sub

    Protected Overrides Sub OnDragDrop(ByVal drgevent As System.Windows.Forms.DragEventArgs)
        MyBase.OnDragDrop(drgevent)

        If Me._currentOverNode IsNot Nothing Then
            Me._currentOverNode.BackColor = Me._currentOverNode.TreeView.BackColor
            Me._currentOverNode.ForeColor = Me._currentOverNode.TreeView.ForeColor
        End If
        Me._currentOverNode = Nothing
    End Sub

    Protected Overrides Sub OnMouseUp(ByVal e As MouseEventArgs)
        MyBase.OnMouseUp(e)

        If Me._currentOverNode IsNot Nothing Then
            Me._currentOverNode.BackColor = Me._currentOverNode.TreeView.BackColor
            Me._currentOverNode.ForeColor = Me._currentOverNode.TreeView.ForeColor
        End If
        Me._currentOverNode = Nothing
    End Sub


End Class
End Namespace
