' Provides the shared base for setting-sheet wrappers. A derived class binds a SettingSheet grid
' to the Settings passed to the constructor and fills the grid in SetValue. It overrides Add,
' Copy, Insert, Remove and Sort; otherwise these throw NotSupportedException. BeginOperation and
' EndOperation bracket grid updates, and the IsOperation flag lets a batch such as Copy(count) or
' BeginSheetUpdate/EndSheetUpdate skip the inner begin/end pairs, so the sheet is opened and
' closed once. Helpers adjust per-column or per-cell editors, check text against an editor's byte
' limit, and write edited cells back to the entity held in each row's Tag.
Imports System.Text
Imports GrapeCity.Win.ElTabelleSheet
Imports GrapeCity.Win.ElTabelleSheet.Editors
Imports VALRIVIA.Framework.Properties
Imports VALRIVIA.Framework.UI.Forms.Control
Imports VALRIVIA.Framework.Util
Imports Midarel.Common.Util
Imports Midarel.Entity
Imports Midarel.SFC.Entity
Imports Midarel.SFC.Manager
Imports Midarel.SFC.Properties
Imports Midarel.SFC.UI.Forms.Control
Imports Midarel.SFC.Utility

Namespace Sheets
  ''' <summary>
  ''' 設定シートを操作するための基本機能を定義した抽象クラス
  ''' </summary>
  Public MustInherit Class AbstractSheets

#Region " Private Fields "

    ''' <summary>設定シート</summary>
    Private _sheets As SettingSheet

    ''' <summary>システム設定</summary>
    Private _settings As Settings

    ''' <summary>システム種類及び機器型番の既定値（ModelDefault）</summary>
    Private _systemDefault As SystemModelDefault

#End Region

#Region " Properties "
    ''' <summary>
    ''' 設定シートを返します。
    ''' </summary>
    Protected ReadOnly Property Sheets As SettingSheet
      Get
        Return _sheets
      End Get
    End Property

    ''' <summary>
    ''' システム設定を返します。
    ''' </summary>
    Protected ReadOnly Property Settings As Settings
      Get
        Return _settings
      End Get
    End Property

    ''' <summary>
    ''' 一括で設定している処理中かを設定、取得します.
    ''' </summary>
    Public Property IsOperation As Boolean = False

    ''' <summary>
    ''' システム種類及び機器型番の既定値を返します。
    ''' </summary>
    Protected ReadOnly Property GetSystemDefault As SystemModelDefault
      Get
        ' The cached default is reloaded when it is missing or when its system type, server type
        ' or model number no longer matches the current settings. Changes to Settings are
        ' therefore picked up on the next read with no explicit invalidation.
        If _systemDefault Is Nothing OrElse _
           _systemDefault.SystemType <> _settings.SystemType OrElse _
           _systemDefault.ServerType <> _settings.ServerType OrElse _
           _systemDefault.ModelNo <> _settings.SystemModelNo Then
          Dim defaultManager As New SystemModelDefaultManager()
          _systemDefault = defaultManager.GetSystemModelDefault(_settings.SystemType, _settings.SystemModelNo, True)
        End If
        Return _systemDefault
      End Get
    End Property
#End Region

#Region " Constors "

    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <param name="sheets">設定シート</param>
    ''' <param name="settings">システム設定</param>
    Public Sub New(ByVal sheets As SettingSheet, ByVal settings As Settings)
      _sheets = sheets
      _settings = settings
    End Sub

#End Region

#Region " Public Methods "

    ''' <summary>シートに値を設定する。</summary>
    Public MustOverride Sub SetValue()

    ''' <summary>
    ''' メッセージIDに該当するメッセージを取得します。
    ''' </summary>
    ''' <param name="messageID">取得するメッセージのメッセージID</param>
    ''' <param name="args">メッセージに埋め込む値の配列</param>
    ''' <returns>取得したメッセージ</returns>
    Protected Function GetMessage(ByVal messageID As MessageID, ByVal ParamArray args As Object()) As String
      ' Throws NotSupportedException when the sheet has no message manager. Otherwise the enum
      ' value is passed as its integer code, together with the format arguments.
      If _sheets.MessageManager Is Nothing Then Throw New NotSupportedException()
      Return _sheets.MessageManager.GetMessage(CInt(messageID), args)
    End Function

    ''' <summary>
    ''' 行追加処理
    ''' </summary>
    ''' <exception cref="NotSupportedException">新規データが作成できないシート</exception>
    Public Overridable Sub Add()
      Throw New NotSupportedException
    End Sub

    ''' <summary>
    ''' シート更新前の状態にする
    ''' </summary>
    Protected Sub BeginOperation()
      ' Only an outer call reaches the sheet. Inside a batch (IsOperation set), or while the sheet
      ' reports IsRunning, the call is skipped, so nested begin/end pairs do not begin the sheet
      ' update again.
      If Not IsOperation AndAlso Not _sheets.IsRunning Then
        Sheets.BeginOperation()
      End If
    End Sub

    ''' <summary>
    ''' データの入力チェックをする
    ''' </summary>
    ''' <exception cref="InadequateInputException">入力不正値例外</exception>
    Public Overridable Sub Check()
      ' Scans the cells that are both visible and enabled, row by row, and throws at the first
      ' blank one. Null or empty text raises code 214 and whitespace-only text raises code 238,
      ' each carrying the cell's column and row so the caller can point at it.
      For i As Integer = 0 To Sheets.Rows.Count - 1
        ' 表示や編集が不可能なセルは除外する
        If Sheets.Rows(i).Hidden OrElse Not Sheets.Rows(i).Enabled Then Continue For

        For j As Integer = 0 To Sheets.Columns.Count - 1
          ' 表示や編集が不可能なセルは除外する
          If Sheets.Columns(j).Hidden OrElse Not Sheets.Columns(j).Enabled Then Continue For

          Dim str As String = Sheets.GetText(j, i)
          If String.IsNullOrEmpty(str) Then
            Throw New InadequateInputException( _
              214 _
              , Sheets _
              , j _
              , i _
            )
          End If

          ' Reached only for non-empty text, so this separates input such as "  " from a truly
          ' empty cell.
          If String.IsNullOrEmpty(str.Trim()) Then
            Throw New InadequateInputException( _
              238 _
              , Sheets _
              , j _
              , i _
            )
          End If
        Next
      Next
    End Sub

    ''' <summary>
    ''' コピー処理
    ''' </summary>
    ''' <exception cref="NotSupportedException">データコピーが行えないシート</exception>
    Public Overridable Sub Copy()
      Throw New NotSupportedException
    End Sub

    ''' <summary>
    ''' Copy
    ''' </summary>
    ''' <param name="count">Number of copies</param>
    Public Overridable Sub Copy(ByVal count As Integer)
      Try
        ' BeginOperation runs before IsOperation is set, so the outer update is opened once. The
        ' flag then turns the nested Copy calls' own begin/end pairs into no-ops. The Finally
        ' clears the flag before EndOperation, so the closing call is not skipped even if a copy
        ' throws.
        BeginOperation()
        Me.IsOperation = True
        ' The selection bounds are read once, so rows added by the copies do not extend the loop.
        ' With count 2 and rows 3 to 4 selected, row 3 and then row 4 are each reselected and
        ' copied, and that pass repeats once more.
        Dim stRow As Integer = Sheets.GetSelectedTopRow
        Dim edRow As Integer = Sheets.GetSelectedBottomRow
        For i As Integer = 1 To count
          For targetRow As Integer = stRow To edRow
            ' The range string uses targetRow + 1: for row index 4 it is "5:5". The selection is
            ' moved to that row before the parameterless Copy runs.
            Sheets.UIReSelection(New Range(String.Format("{0}:{0}", targetRow + 1)))
            Copy()
          Next
        Next
      Finally
        Me.IsOperation = False
        EndOperation()
      End Try
    End Sub

    ''' <summary>
    ''' シート更新終了処理
    ''' </summary>
    Protected Sub EndOperation()
      ' Uses the same guard as BeginOperation. When it proceeds, row heights are autofitted before
      ' the sheet's update is ended.
      If Not IsOperation AndAlso Not _sheets.IsRunning Then
        Autofit()
        Sheets.EndOperation()
      End If
    End Sub

    ''' <summary>
    ''' 行削除処理
    ''' </summary>
    ''' <exception cref="NotSupportedException">データが削除できないシート</exception>
    Public Overridable Sub Remove()
      Throw New NotSupportedException
    End Sub

    ''' <summary>
    ''' 行挿入処理
    ''' </summary>
    ''' <exception cref="NotSupportedException">行間にデータが挿入できないシート</exception>
    Public Overridable Sub Insert()
      Throw New NotSupportedException
    End Sub

    ''' <summary>
    ''' 指定項目の最小数をセットする
    ''' </summary>
    ''' <param name="columnIndex">シートのカラムインデックス</param>
    ''' <param name="minValue">設定したい最小値</param>
    Public Sub SetMinValue(ByVal columnIndex As Integer, ByVal minValue As Decimal)
      ' The column's editor is cast with DirectCast, so a column that does not use a NumberEditor
      ' throws InvalidCastException.
      Dim editor As NumberEditor = DirectCast(Sheets.Columns(columnIndex).Editor, NumberEditor)
      editor.MinValue = minValue
      Sheets.Columns(columnIndex).Editor = editor
    End Sub

    ''' <summary>
    ''' 指定項目の最小数をセットする
    ''' </summary>
    ''' <param name="columnIndex">シートのカラムインデックス</param>
    ''' <param name="rowIndex">シートのロウインデックス</param>
    ''' <param name="minValue">設定したい最小値</param>
    Public Sub SetMinValue(ByVal columnIndex As Integer, ByVal rowIndex As Integer, ByVal minValue As Decimal)
      ' Per-cell variant: reads the cell's editor through GetCellInfo, changes the minimum and
      ' stores the editor back with SetCellInfo. The cast has the same NumberEditor requirement.
      Dim editor As NumberEditor = DirectCast(Sheets.GetCellInfo(New Position(columnIndex, rowIndex), CellInfo.Editor), NumberEditor)
      editor.MinValue = minValue
      Sheets.SetCellInfo(New Position(columnIndex, rowIndex), CellInfo.Editor, editor)
    End Sub

    ''' <summary>
    ''' 指定項目の最大数を設定する
    ''' </summary>
    ''' <param name="columnIndex">シートのカラムインデックス</param>
    ''' <param name="maxValue">最大値</param>
    Public Sub SetMaxValue(ByVal columnIndex As Integer, ByVal maxValue As Decimal)
      ' Same pattern as SetMinValue, for the upper bound.
      Dim editor As NumberEditor = DirectCast(Sheets.Columns(columnIndex).Editor, NumberEditor)
      editor.MaxValue = maxValue
      Sheets.Columns(columnIndex).Editor = editor
    End Sub

    ''' <summary>
    ''' 指定項目の最大数を設定する
    ''' </summary>
    ''' <param name="columnIndex">シートのカラムインデックス</param>
    ''' <param name="rowIndex">シートのロウインデックス</param>
    ''' <param name="maxValue">最大値</param>
    Public Sub SetMaxValue(ByVal columnIndex As Integer, ByVal rowIndex As Integer, ByVal maxValue As Decimal)
      ' Per-cell form of SetMaxValue; the cell's editor must be a NumberEditor.
      Dim editor As NumberEditor = DirectCast(Sheets.GetCellInfo(New Position(columnIndex, rowIndex), CellInfo.Editor), NumberEditor)
      editor.MaxValue = maxValue
      Sheets.SetCellInfo(New Position(columnIndex, rowIndex), CellInfo.Editor, editor)
    End Sub

    ''' <summary>
    ''' 指定項目の数値書式（最大桁数）を設定する
    ''' </summary>
    ''' <param name="columnIndex">シートのカラムインデックス</param>
    ''' <param name="rowIndex">シートのロウインデックス</param>
    ''' <param name="maxLength">最大長</param>
    ''' <param name="displayLength">常に表示する桁数</param>
    Public Sub SetNumberFormat(ByVal columnIndex As Integer, ByVal rowIndex As Integer, ByVal maxLength As Integer, Optional ByVal displayLength As Integer = 1)
      Dim editor As NumberEditor = DirectCast(Sheets.GetCellInfo(New Position(columnIndex, rowIndex), CellInfo.Editor), NumberEditor)
      ' Builds a pattern of maxLength characters whose rightmost displayLength characters are '0'
      ' and the rest '#'. For maxLength 5 and displayLength 1 this gives "####0", and
      ' displayLength 3 gives "##000". If displayLength is at least maxLength, the result is
      ' displayLength zeros.
      Dim ss = String.Empty.PadLeft(displayLength, "0"c).PadLeft(maxLength, "#"c)
      ' NumberFormat is rebuilt rather than edited. The existing prefixes, suffixes, zero text and
      ' null text are copied, so only the digit pattern changes. The display format gets the same
      ' pattern, so editing and display agree.
      editor.Format = New NumberFormat( _
                                ss, _
                                editor.Format.PositivePrefix, _
                                editor.Format.PositiveSuffix, _
                                editor.Format.NegativePrefix, _
                                editor.Format.NegativeSuffix, _
                                editor.Format.Zero, _
                                editor.Format.Null)
      editor.DisplayFormat = New NumberFormat( _
                              ss, _
                              editor.DisplayFormat.PositivePrefix, _
                              editor.DisplayFormat.PositiveSuffix, _
                              editor.DisplayFormat.NegativePrefix, _
                              editor.DisplayFormat.NegativeSuffix, _
                              editor.DisplayFormat.Zero, _
                              editor.DisplayFormat.Null)


      Sheets.SetCellInfo(New Position(columnIndex, rowIndex), CellInfo.Editor, editor)
    End Sub

    ''' <summary>
    ''' 指定項目の最大長を設定する
    ''' </summary>
    ''' <param name="columnIndex">シートのカラムインデックス</param>
    ''' <param name="rowIndex">シートのロウインデックス</param>
    ''' <param name="maxLength">最大長</param>
    Public Sub SetMaxLength(ByVal columnIndex As Integer, ByVal rowIndex As Integer, ByVal maxLength As Integer)
      ' The cell's editor must be a TextEditor, or the cast throws InvalidCastException.
      Dim editor As TextEditor = DirectCast(Sheets.GetCellInfo(New Position(columnIndex, rowIndex), CellInfo.Editor), TextEditor)
      editor.MaxLength = maxLength
      Sheets.SetCellInfo(New Position(columnIndex, rowIndex), CellInfo.Editor, editor)
    End Sub

    ''' <summary>
    ''' ソート処理
    ''' </summary>
    ''' <exception cref="NotSupportedException">シートをソートできない</exception>
    Public Overridable Sub Sort()
      Throw New NotSupportedException
    End Sub

    ''' <summary>データを全て非表示にする</summary>
    Public Sub HiddenAll()
      ' Hides rows 0 to MaxRows - 1 without removing them, so each row keeps its Tag.
      For i As Integer = 0 To _sheets.MaxRows - 1
        _sheets.Rows(i).Hidden = True
      Next
    End Sub

    ''' <summary>
    ''' 折り返し等で1行が2行になった場合の処理
    ''' 「PreviewKeyDown」においてこの関数を呼び出した場合にシートの編集者とフォーカスが取れなくなる不具合を修正
    ''' </summary>
    Public Overridable Sub Autofit()
      Sheets.AutofitRowHeightFix()
    End Sub

#End Region

    ''' <summary>
    ''' シート更新開始処理
    ''' </summary>
    Public Sub BeginSheetUpdate()
      ' Opens an update, then sets IsOperation so that BeginOperation/EndOperation calls made by
      ' other methods are skipped until EndSheetUpdate. The two calls must be paired. While the
      ' flag stays set, every EndOperation is skipped.
      BeginOperation()
      Me.IsOperation = True
    End Sub

    ''' <summary>
    ''' シート更新終了処理
    ''' </summary>
    Public Sub EndSheetUpdate()
      ' The flag is cleared first because EndOperation does nothing while IsOperation is True.
      Me.IsOperation = False
      EndOperation()
    End Sub

    ''' <summary>
    ''' 設定シートの文字列項目を確認する
    ''' 基本的には文字列はインクリメントなどといった後処理が必要ないため最後に処理を行うが、一部（ディン機器、メーカ機器など)は前処理が必要がある
    ''' </summary>
    ''' <param name="column">確認するカラム</param>
    Public Sub CheckIncrementStringLength(ByVal column As Integer)

      ' Checks the text in the given column of the active row, and throws ApplicationException
      ' with message M231 when its incremented form would not fit the editor.
      Dim before = Sheets(column, Sheets.ActivePosition.Row).Text
      If Not Me.CheckIncrementStringLength(column, before) Then
        Throw New ApplicationException(Me.GetMessage(MessageID.M231))
      End If
    End Sub

    ''' <summary>
    '''  設定シートの文字列項目を確認する
    ''' 基本的には文字列はインクリメントなどといった後処理が必要ないため最後に処理を行うが、一部（ディン機器、メーカ機器など)は前処理が必要がある
    ''' </summary>
    ''' <param name="column">確認するカラム</param>
    ''' <param name="checkString">文字列</param>
    ''' <returns>処理結果</returns>
    Public Function CheckIncrementStringLength(ByVal column As Integer, ByVal checkString As String) As Boolean
      '処理の都合上、メーカー機器、ディン機器など台数を含む物に関しては処理を行わず抜ける
      If TypeOf Me Is IndoorSheets OrElse TypeOf Me Is OutdoorSheets Then
        ' On indoor and outdoor sheets, text that is empty or does not end in a digit passes
        ' without a length check. On other sheets, and for text ending in a digit, the string is
        ' incremented and then measured.
        If String.IsNullOrEmpty(checkString) OrElse Not NumberUtils.IsNumeric(checkString.Substring(checkString.Length - 1, 1)) Then
          Return True
        End If
      End If

      ' The limit is tested on the incremented string, not the current one, so a value that fits
      ' now but not after incrementing is rejected.
      Dim after = Midarel.Common.Util.StringUtils.IncrementString(checkString)
      Return CheckStringLength(column, after)
    End Function

    ''' <summary>
    ''' 設定シートの文字列項目を確認する
    ''' </summary>
    ''' <param name="column">確認するカラム</param>
    ''' <param name="checkString">文字列</param>
    ''' <returns>処理結果</returns>
    Public Function CheckStringLength(ByVal column As Integer, ByVal checkString As String) As Boolean
      '文字列のbyte数カウント
      Dim byteCount As Integer = Encoding.UTF8.GetByteCount(checkString)
      ' The limit is compared in UTF-8 bytes, not characters. "ABC" counts 3, while three kanji
      ' count 9 because each takes 3 bytes in UTF-8. The editor comes from the active row's cell
      ' in the given column and must be a TextEditor.
      Dim editor As TextEditor = DirectCast(Sheets(column, Sheets.ActivePosition.Row).Editor, TextEditor)

      '最大長を判定
      If editor.MaxLength < byteCount Then
        Return False
      Else
        Return True

      End If
    End Function

    ''' <summary>
    ''' Acts only when the event reports equal old and new strings. It then compares the active
    ''' cell's text, with the '_' placeholders removed, against the property named addressName on
    ''' the row's Tag entity. If they differ, the property is set by reflection and isEdited becomes
    ''' True. Otherwise isEdited is left unchanged.
    ''' </summary>
    Public Sub SetChangedIpAddress(ByVal e As GrapeCity.Win.ElTabelleSheet.ValueChangingEventArgs, _
                                   ByVal addressName As String, ByRef isEdited As Boolean)
      If TypeOf e.Value Is String AndAlso TypeOf e.OldValue Is String _
        AndAlso (e.Value).ToString().Equals(e.OldValue.ToString(), StringComparison.Ordinal) Then
        'チェンジイベントだけではスペース入力のタイミングで変更後の値を取得できないので_を消した状態で値を取得する
        Dim currentValue As String = _sheets.ActiveCell.Text.Replace("_", String.Empty)
        Dim currentAddress As String = VALRIVIA.Framework.Util.ReflectionUtils.GetPropertyValue(addressName, _sheets.Rows(e.Position.Row).Tag).ToString()
        If Not currentValue.Equals(currentAddress, StringComparison.Ordinal) Then
          VALRIVIA.Framework.Util.ReflectionUtils.SetPropertyValue(addressName, _sheets.Rows(e.Position.Row).Tag, currentValue)
          isEdited = True '変更フラグをセット
        End If
      End If
    End Sub

    ''' <summary>
    ''' If every column is hidden, the loop ends without moving the active position.
    ''' </summary>
    Public Sub MoveToFirstVisibleColumn(ByVal targetRow As Integer)
      For i As Integer = 0 To Sheets.Columns.Count - 1
        If Not Sheets.Columns(i).Hidden Then
          '以後処理を行う為、アクティブセルを先頭カラムへ移動させる
          Sheets.ActivePosition = New Position(i, targetRow)
          Return
        End If
      Next
    End Sub

    ''' <summary>
    ''' チャンネルコンボの中身を設定する
    ''' </summary>
    ''' <param name="row">対象行</param>
    ''' <param name="column">対象列</param>
    ''' <param name="targetIO">対象となるI/O種別</param>
    ''' <param name="currentValue">初期項目値</param>
    Protected Sub ChangeChannelComboItems(ByVal row As Integer, ByVal column As Integer, ByVal targetIO As IOFunctions, ByVal currentValue As Integer)
      ' valid records whether currentValue matches the UniqueNo of any interface returned for
      ' targetIO. Each item shows the interface's channel name and stores its UniqueNo as the
      ' value.
      Dim valid As Boolean = False
      Dim items As New List(Of ComboItem)
      For Each [interFace] As InterfaceDetail In SettingUtility.GetTargetInterfaces(Settings, targetIO)
        Dim item As New ComboItem With {
          .Content = [interFace].Channel.Name,
          .Value = [interFace].UniqueNo
        }
        items.Add(item)
        If Not valid AndAlso currentValue = [interFace].UniqueNo Then
          valid = True
        End If
      Next

      ' A clone of the column's editor receives the items and is assigned to this one cell, so
      ' each row can have its own list.
      Dim editor As SuperiorComboEditor = DirectCast(Sheets.CloneEditor(Sheets.Columns(column)), SuperiorComboEditor)
      editor.Items.AddRange(items.ToArray)
      Sheets(column, row).Editor = editor
      ' For example, if the interfaces have UniqueNo 1 and 2 and currentValue is 3, valid stays
      ' False and the cell value is forced to 0.
      If Not valid Then
        'IOコードの対象インターフェースが無い場合それ以降のチャンネルを取得した際に入れ替え分処理が正常に行われないので初期値として「未使用」を設定する
        Sheets.SetValue(column, row, 0)
      End If
    End Sub

    ''' <summary>
    ''' 行に紐づくデータオブジェクトを取得する
    ''' </summary>
    ''' <typeparam name="T">取得する型</typeparam>
    ''' <param name="row">行</param>
    ''' <returns>取得できたオブジェクト</returns>
    Public Function GetRowTag(Of T As Class)(ByVal row As Integer) As T
      ' TryCast returns Nothing when the row has no Tag or the Tag is not a T, so callers must
      ' check for Nothing instead of expecting a cast exception.
      Return TryCast(Sheets.Rows(row).Tag, T)
    End Function

  End Class
End Namespace
