' Maintains a sheet of control partner IP addresses mirroring
' Settings.ControlCommunicationSetting.Partners. Each row's Tag holds its ControlPartnerEntity,
' and SetValue, Add, Remove, the duplicate check and GetChangedValue all rely on that link to
' reach the entity behind a row. CheckAdd should run before Add to enforce the per-model partner
' limit, while Check validates every address on demand. The class is its own IComparer so that
' Remove can process selected ranges in row order.
Imports Midarel.SFC.UI.Forms.Control
Imports Midarel.SFC.Utility.StringUtility
Imports VALRIVIA.Framework.UI.Forms.Control
Imports GrapeCity.Win.ElTabelleSheet

Namespace Sheets
''' <summary>
''' 通信相手設定シート
''' </summary>
''' <remarks></remarks>
Public Class ControlPartnerSheets
    Inherits AbstractSheets
    Implements IComparer

#Region "Const"

    ''' <summary>
    ''' システムモデルデフォルトキー設定ID
    ''' </summary>
    ''' <remarks></remarks>
    Private Const KeyMaxIpAddress As String = "MaxPartnerIpAddress"

#End Region

#Region "Consturctor"

    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <param name="sheets">対象シート</param>
    ''' <param name="settings">隠蔽対象モデル</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal sheets As SettingSheet, ByVal settings As Midarel.Entity.Settings)
        MyBase.New(sheets, settings)
    End Sub

#End Region

#Region "Public methods"

    ''' <summary>
    ''' シートに値の設定
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub SetValue()
        Try
            BeginOperation()
            ' Reentrant stays False while rows are filled, which makes CheckChangingValue return
            ' early; the Finally block restores True even if loading fails.
            Sheets.Reentrant = False
            ' The sheet is emptied and then grown one row per partner, so each new row's index
            ' equals the MaxRows value read before the increment.
            Sheets.MaxRows = 0
            For Each partner As Midarel.Entity.ControlPartnerEntity In Settings.ControlCommunicationSetting.Partners
                Dim currentRows As Integer = Sheets.MaxRows
                Sheets.MaxRows += 1
                Sheets.Rows(currentRows).Tag = partner
                ' When CheckAddressString gives an empty result, the placeholder text is shown
                ' instead of a value.
                Dim ip As String = CheckAddressString(partner.IPAddress)
                If String.IsNullOrEmpty(ip) Then
                    Sheets.SetText(0, currentRows, "_._._._")
                Else
                    Sheets.SetValue(0, currentRows, ip)
                End If
            Next
        Finally
            Sheets.Reentrant = True
            EndOperation()
        End Try
    End Sub

    ''' <summary>
    ''' シートに値を追加
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub Add()
        Try
            BeginOperation()

            ' The new row goes at the end. With 3 rows present, newindex is 3, and the new partner
            ' gets No 3 and becomes the active cell's row.
            Sheets.MaxRows += 1
            Dim newindex As Integer = Sheets.MaxRows - 1
            Sheets.ActivePosition = New Position(0, newindex)

            Dim partner As New Midarel.Entity.ControlPartnerEntity()
            partner.No = newindex
            Settings.ControlCommunicationSetting.Partners.Add(partner)

            Sheets.Rows(newindex).Tag = partner
            ' 高さ再設定
            Sheets.AutofitRowHeight(newindex)
        Finally
            EndOperation()
        End Try
    End Sub

    ''' <summary>
    ''' シートから値の削除
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub Remove()
        Try
            BeginOperation()

            Dim cellRanges As Range() = Sheets.GetSelectedRows()
            ' Ranges are sorted by top row so that deletions proceed downward. Count holds how
            ' many rows are already gone, which shifts the later indexes: with rows 2 and 5
            ' selected, row 2 is removed first, and the old row 5 is then found at 5 - 1 = 4.
            Array.Sort(cellRanges, Me)

            Dim count As Integer = 0
            For Each cellRange As Range In cellRanges
                For j As Integer = cellRange.TopRow To cellRange.BottomRow
                    Dim targetRow As Row = Sheets.Rows(j - count)
                    Dim partner As Midarel.Entity.ControlPartnerEntity = DirectCast(targetRow.Tag, Midarel.Entity.ControlPartnerEntity)
                    Settings.ControlCommunicationSetting.Partners.Remove(partner)
                    Sheets.RemoveRow(targetRow.Index, 1, False)
                    count += 1
                Next
            Next
        Finally
            EndOperation()
        End Try
    End Sub

    ''' <summary>
    ''' シートの値チェックを行う
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub [Check]()
        ' Only column 0 is validated, and the first row whose text is not a parsable IP address
        ' throws with that cell's position, so any later rows go unchecked.
        For i As Integer = 0 To Sheets.MaxRows - 1
            For j As Integer = 0 To Sheets.MaxColumns - 1
                If j = 0 Then
                    Dim value As String = Sheets.GetText(j, i)
                    Dim ip As System.Net.IPAddress = Nothing
                    If Not System.Net.IPAddress.TryParse(value, ip) Then
                        Throw New InadequateInputException(218, Sheets, j, i)
                    End If
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' シートへの値の追加チェック
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub CheckAdd()

        ' システムモデルデフォルト取得
        Dim manager As New Manager.SystemModelDefaultManager()
        Dim defaultEntity As Entity.SystemModelDefault = manager.GetSystemModelDefault(Settings.SystemType, Settings.SystemModelNo, True)

        '' 通信相手数取得
        Dim value As Integer = Convert.ToInt32(defaultEntity.Options.GetKeyValueEntity(KeyMaxIpAddress).Value)

        ' 追加後の行数がデフォルト値内か判断
        If value <= Sheets.MaxRows Then
            ' The test runs before a row is added. With a limit of 4 and 4 rows already present,
            ' it throws. The message names the parent tab page when the sheet sits on a TabPage,
            ' and otherwise the first column header caption.
            Throw New ApplicationException(GetMessage(MessageID.M276, _
                New Object() {If(TypeOf Sheets.Parent Is TabPage, _
                Sheets.Parent.Text, _
                Sheets.ColumnHeaders(0).Caption)}))
        End If

    End Sub

    ''' <summary>
    ''' 値変更中のチェック
    ''' </summary>
    ''' <param name="e">ElTabelleSheet.ValueChangingEventArgs</param>
    ''' <remarks></remarks>
    Public Sub CheckChangingValue(ByVal e As GrapeCity.Win.ElTabelleSheet.ValueChangingEventArgs)
        ' The value is taken from the active cell's text rather than from e, with mask underscores
        ' removed. Text made only of dots and underscores counts as empty and skips the check.
        Dim column As Integer = e.Position.Column

        Select Case column
            Case 0
                '値設定中にIPAddress入力以外の場合は処理を行わない
                If Not Sheets.Reentrant Then Exit Sub

                Dim value As String = Sheets.ActiveCell.Text.Replace("_", String.Empty)
                ' 空文字以外が入力された場合内部IPAddressリスト降る
                If Not String.IsNullOrEmpty(value.Replace(".", String.Empty)) Then
                    For i As Integer = 0 To Sheets.MaxRows - 1
                        ' 対象セル自身だった場合はチェックしない
                        If e.Position.Row = i Then
                            Continue For
                        End If

                        ' 重複入力のチェック
                        Dim partner As Midarel.Entity.ControlPartnerEntity = DirectCast(Sheets.Rows(i).Tag, Midarel.Entity.ControlPartnerEntity)
                        ' Other rows are compared through their entities' stored addresses, which
                        ' GetChangedValue also keeps free of underscores, so both sides are in the
                        ' same form; the comparison is exact and case-sensitive.
                        If String.Equals(value, partner.IPAddress) Then
                            ' 他のレコードとIPAddressの重複
                            ' エラーメッセージ作成
                            Throw New ApplicationException(GetMessage(MessageID.M247))
                        End If
                    Next
                End If
        End Select
    End Sub

    ''' <summary>
    ''' シートのセルから値の取得設定
    ''' </summary>
    ''' <param name="position">Position</param>
    ''' <remarks></remarks>
    Public Sub GetChangedValue(ByVal position As Position)
        ' Edits reach the partner entity through the row's Tag.
        Dim column As Integer = position.Column

        Select Case column
            Case 0
                ' 入力途中の「_」文字が内部IPAddressに入らないように削除
                DirectCast(Sheets.Rows(position.Row).Tag, Midarel.Entity.ControlPartnerEntity).IPAddress = Sheets.GetText(position).Replace("_", String.Empty)
        End Select
    End Sub

#End Region

#Region "Implements IComparer"

    ''' <summary>
    ''' オブジェクトの比較
    ''' </summary>
    ''' <param name="x">比較対象オブジェクト</param>
    ''' <param name="y">比較対象オブジェクト</param>
    ''' <returns>比較結果</returns>
    ''' <remarks></remarks>
    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
        Dim x1 As Range = DirectCast(x, Range)
        Dim y1 As Range = DirectCast(y, Range)
        ' Sorts ascending by top row index; for example, ranges starting at rows 5 and 2 give 3,
        ' which places the row 2 range first.
        Return x1.TopRow - y1.TopRow
    End Function

#End Region

End Class
End Namespace
