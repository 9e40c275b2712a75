' Backs the indoor-unit settings grid. Every grid row's Tag holds an IndoorSetting that also sits
' in the zone's Children list, so Add, Copy, Insert, Remove, Up and Down change the grid and that
' list together. They then renumber ModelID/ParentID and rebuild the per-row combo lists (server,
' interface, channels, zone names, outdoor units), whose contents depend on Settings.SystemType.
' Most public operations are wrapped in BeginOperation/EndOperation. The shared _isRun flag makes
' NumberingModelID and NumberingSerialNo return at once while Copy or SetValue runs, so callers
' renumber once afterwards.
Imports Midarel.Common.Util
Imports VALRIVIA.Framework.UI.Forms.Control
Imports GrapeCity.Win.ElTabelleSheet
Imports Midarel.SFC.UI.Forms.Control
Imports Midarel.Entity
Imports Midarel.SFC.Entity
Imports Midarel.SFC.Utility
Imports VALRIVIA.Framework.Util

Namespace Sheets

  ''' <summary>
  ''' 室内機設定シートの操作を行います。
  ''' </summary>
  ''' <remarks></remarks>
  Public Class IndoorSheets
    Inherits AbstractSheets
    Implements IComparer

    ''' <summary>INDOOR_LINE_ADDRESS_MINIMUM </summary>
    Private Const LineAddressMinimum As Integer = 0
    ''' <summary>INDOOR_LINE_ADDRESS_MAXIMUM</summary>
    Private Const LineAddressMaximum As Integer = 32
    ''' <summary>INDOOR_LINE_ADDRESS_MULTI_REMOTE_MINIMUM</summary>
    Private Const MultiLineAddressMinimum As Integer = 1
    ''' <summary>INDOOR_LINE_ADDRESS_MULTI_REMOTE_MAXIMUM</summary>
    Private Const MultiLineAddressMaximum As Integer = 28
    ''' <summary>INDOOR_LINE_ADDRESS_BACNET_MINIMUM</summary>
    Private Const CustomLineAddressMinimum As Integer = 1
    ''' <summary>INDOOR_LINE_ADDRESS_BACNET_MAXIMUM</summary>
    Private Const CustomLineAddressMaximum As Integer = 30
    ''' <summary>INDOOR_LINE_ADDRESS_OTHER_MINIMUM</summary>
    Private Const OtherLineAddressMinimum As Integer = 31
    ''' <summary>INDOOR_LINE_ADDRESS_OTHER_MAXIMUM</summary>
    Private Const OtherLineAddressMaximum As Integer = 31
    ''' <summary>INDOOR_LINE_ADDRESS_DIO_MINIMUM, INDOOR_LINE_ADDRESS_DIO_MAXIMUM</summary>
    Private Const DioLineAddressMaxMin As Integer = 1
    ''' <summary>INDOOR_INTERFACE_NO_BASE_DIO</summary>
    Private Const DioInterfaceNoBase As Integer = 65
    ''' <summary>INDOOR_MAX_SAME_LINE</summary>
    Private Const IndoorMaxSameLine As Integer = 64

    ''' <summary>ゾーン</summary>
    Private _zone As ZoneComposite

    ''' <summary>動作中フラグ</summary>
    Private Shared _isRun As Boolean = False

#Region "コンストラクタ"
    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <param name="sheets">シート</param>
    ''' <param name="settings">設定値</param>
    ''' <param name="zone">ゾーン</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal sheets As SettingSheet, ByVal settings As Settings, ByVal zone As ZoneComposite)
      ' The grid and settings go to the base class; the methods below reach them through Me.Sheets
      ' and Settings.
      MyBase.New(sheets, settings)
      ' The zone owns the IndoorSetting objects shown as rows. Add, Insert, Remove, Up and Down
      ' edit its Children so that their order keeps matching the grid, which SetValue relies on
      ' when it rebuilds rows from that list.
      _zone = zone
    End Sub
#End Region

#Region "追加"
    ''' <summary>
    ''' 追加
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub Add()
      Try
        ' EndOperation runs in the Finally, so the operation bracket is closed even when a combo
        ' rebuild below throws; IsRunning is reset there too.
        BeginOperation()
        Me.Sheets.IsRunning = True
        ' The new row is always appended, so its index is MaxRows - 1; for example 5 rows become 6
        ' and row index 5 is filled.
        Me.Sheets.MaxRows += 1

        Dim targetRow As Integer = Me.Sheets.MaxRows - 1
        ' ChangeIndoorHidden hides the Server column (column 0) for most system types, so the
        ' cursor goes to column 1 rather than to an invisible cell.
        If Me.Sheets.Columns(0).Hidden Then
          Me.Sheets.ActivePosition = New Position(1, targetRow)
        Else
          Me.Sheets.ActivePosition = New Position(0, targetRow)
        End If

        ' The setting is added to the zone before anything is written to the grid, so list-based
        ' steps later in this method, such as ModelID numbering and zone name checks, already
        ' include it.
        Dim setting As New IndoorSetting
        _zone.Add(setting)

        ' A new unit starts with ModelNo 0 and takes the zone's demand number, subtotal level and
        ' tally classification from the zone it is added to.
        setting.ModelNo = 0
        setting.DemandNo = _zone.DemandNo
        setting.SubTotalZoneLevel = _zone.SubTotalZoneLevel
        setting.TallyClassification = _zone.TallyClassification
        ' The row Tag is the only link from a grid row to its setting. ChangeInputRange,
        ' ChangeInterfaceItem and the channel builders all read it, so it must be set before they
        ' run.
        Me.Sheets.Rows(targetRow).Tag = setting
        'ComboItemの作成
        Select Case Settings.SystemType
          ' For TouchScreen128 only the Server cell gets a default: 0 when the integration server
          ' isn't allowed, 1 when exactly one gateway exists, and nothing otherwise. No
          ' line-address range or interface list is built in this branch.
          Case SystemTypes.TouchScreen128
            If Settings.SystemSetting.IntegrationServer <> Permissions.Allowed Then
              'Serverの初期値
              Me.Sheets.SetValue(0, targetRow, 0)
            ElseIf Settings.SystemSetting.GatewayCount = 1 Then
              'Serverの初期値
              Me.Sheets.SetValue(0, targetRow, 1)
            End If
          Case Else
            ' The line-address limits come from the model kind of the setting in the row Tag set
            ' just above.
            ChangeInputRange(targetRow)
            ' Server default: 1 for TouchScreen, for BACnet with exactly one gateway and for
            ' MultiRemote, and 0 in every other case, including BACnet with several gateways.
            If Settings.SystemType = SystemTypes.TouchScreen Then
              Me.Sheets.SetValue(0, targetRow, 1)
            ElseIf Settings.SystemType = SystemTypes.BACnet AndAlso Settings.SystemSetting.GatewayCount = 1 Then
              'Serverの初期値
              Me.Sheets.SetValue(0, targetRow, 1)
            ElseIf Settings.SystemType = SystemTypes.MultiRemote Then
              'Serverの初期値
              Me.Sheets.SetValue(0, targetRow, 1)
            Else
              'Serverの初期値
              Me.Sheets.SetValue(0, targetRow, 0)
            End If

            ' The interface list is built from the server chosen in column 0, so it has to follow
            ' the Server default.
            ChangeInterfaceItem(targetRow)
            ' Column 20 shows the FileWrite value the fresh setting starts with.
            Me.Sheets.SetValue(20, targetRow, setting.FileWrite)
        End Select

        ' Renumbering gives each unit ModelID = its list position + 1 and rewrites the ModelID,
        ' ParentID and serial columns of every row. _isRun is not set here, so this call is not
        ' skipped.
        Me.NumberingModelID()

        'NumberingModelIDと順番を変えないでください。
        Me.Sheets.SetValue(6, Me.Sheets.ActivePosition.Row, 0)

        '団名変更
        ChangeZoneNameItem()

        ' The channel combos for the new row are built last, after the zone name lists have been
        ' refreshed for all rows.
        ChangeChannelItem(targetRow)
      Finally
        Me.Sheets.IsRunning = False
        EndOperation()
      End Try
    End Sub
#End Region

#Region "コピー"
    ''' <summary>
    ''' コピー
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub Copy()
      Try
        ' While _isRun is true, NumberingModelID and NumberingSerialNo return at once. A single
        ' copy therefore leaves IDs unnumbered, and Copy(count) renumbers once after the whole
        ' batch.
        _isRun = True
        BeginOperation()
        ' The copy is always appended at the bottom, whatever the position of the source row.
        Me.Sheets.MaxRows += 1
        ' The source is the row under the cursor. The object returned by its Clone becomes the new
        ' row's Tag and is added to the zone.
        Dim oldIndoor As IndoorSetting = DirectCast(Me.Sheets.Rows(Me.Sheets.ActivePosition.Row).Tag, IndoorSetting)
        Dim setting As IndoorSetting = DirectCast(oldIndoor.Clone(), IndoorSetting)
        _zone.Add(setting)
        Me.Sheets.Rows(Me.Sheets.MaxRows - 1).Tag = setting
        ' Channel combo items are built for the new row before the cell copy, so the copied
        ' channel values land in cells that already have their item lists.
        ChangeChannelItem(Me.Sheets.MaxRows - 1)

        ' The range spans every column of the source row, so the whole row is duplicated.
        Dim targetRange As New Range(0, Me.Sheets.ActivePosition.Row, Me.Sheets.Columns.Count - 1, Me.Sheets.ActivePosition.Row)
        Dim targetPos As New Position(0, Me.Sheets.MaxRows - 1)
        ' The cells are copied in two passes to the same target: first cell settings without
        ' values, then the values alone.
        Me.Sheets.Copy(targetRange, targetPos, DataTransferMode.NoValue)
        Me.Sheets.Copy(targetRange, targetPos, DataTransferMode.ValueOnly)

        ' A unit name ending in a digit gets a name from StringUtils.IncrementString. An empty
        ' name is skipped before Substring is reached, and other names keep the copied text.
        If Not String.IsNullOrEmpty(oldIndoor.UnitName) AndAlso NumberUtils.IsNumeric(oldIndoor.UnitName.Substring(oldIndoor.UnitName.Length - 1, 1)) Then
          Me.Sheets.SetValue(8, targetPos.Row, Midarel.Common.Util.StringUtils.IncrementString(oldIndoor.UnitName))
        End If

        'ModelNoの設定
        Dim modelNo As Integer = oldIndoor.ModelNo + 1
        ' ModelNo is one more than the source's but is capped at IndoorMaxSameLine: a source with
        ' 10 gives 11, and a source with 64 gives 64, not 65.
        If modelNo > IndoorMaxSameLine Then
          modelNo = IndoorMaxSameLine
        End If
        Me.Sheets.SetValue(4, targetPos.Row, modelNo)

        ' The local serial column is reset to 0, so the copy never carries the source unit's
        ' serial.
        Me.Sheets.SetValue(24, targetPos.Row, 0)

        ' A Digital IO source is not duplicated as Digital IO. The copy takes the model type, unit
        ' type, line address and model name of a newly constructed IndoorSetting, and ModelNo 0.
        If setting.ModelType = ModelTypes.DigitalIO Then

          Dim indoor As New IndoorSetting
          setting.ModelType = indoor.ModelType
          setting.UnitType = indoor.UnitType
          Me.Sheets.SetValue(3, targetPos.Row, indoor.LineAddress)
          Me.Sheets.SetValue(4, targetPos.Row, 0)
          Me.Sheets.SetValue(7, targetPos.Row, indoor.ModelName)
        End If

        ' ObjectSerialNo of the copy is reset to 0.
        setting.ObjectSerialNo = 0

        ' Cursor placement follows the hidden columns. For BACnet with a CommonController,
        ' ChangeIndoorHidden also hides column 1, so the first visible column is searched instead.
        Select Case Settings.SystemType
          Case SystemTypes.TouchScreen1Series, SystemTypes.TouchScreen0Series, SystemTypes.Compliant, SystemTypes.Compliant0Series, SystemTypes.Compliant1Series
            Me.Sheets.ActivePosition = New Position(1, targetPos.Row)
          Case SystemTypes.BACnet
            If Settings.ServerType = ServerTypes.CommonController Then
              MoveToFirstVisibleColumn(targetPos.Row)
            Else
              Me.Sheets.ActivePosition = New Position(1, targetPos.Row)
            End If
          Case SystemTypes.MultiRemote
            Me.Sheets.ActivePosition = New Position(1, targetPos.Row)
          Case Else
            Me.Sheets.ActivePosition = New Position(0, targetPos.Row)

        End Select
      Finally
        ' EndOperation runs before _isRun is cleared, so it is called while the flag is still set.
        EndOperation()
        _isRun = False
      End Try
    End Sub

    ''' <summary>
    ''' コピー
    ''' </summary>
    ''' <param name="count">コピー数</param>
    ''' <remarks></remarks>
    Public Overrides Sub Copy(ByVal count As Integer)
      Try
        BeginOperation()
        Me.Sheets.IsRunning = True

        ' Each selected row is copied count times. For example, rows 2–3 with count 2 append four
        ' rows: two copies of row 2, then two of row 3.
        Dim startIndex As Integer = Me.Sheets.GetSelectedTopRow()
        Dim endIndex As Integer = Me.Sheets.GetSelectedBottomRow()
        '複数行にわたって選択されていたらすべてにコピーを実行
        For i As Integer = startIndex To endIndex
          ' Rows whose Tag is not an IndoorSetting are skipped.
          If TypeOf Me.Sheets.Rows(i).Tag Is IndoorSetting Then
            ' The range string uses 1-based row numbers (row index 2 gives "3:3"). Re-selecting
            ' that whole row makes it the source for each Copy() call.
            Me.Sheets.UIReSelection(New Range(String.Format("{0}:{0}", i + 1)))
            For j As Integer = 0 To count - 1
              Copy()
            Next
          End If
        Next

        ' Zone names, ModelIDs and, for TouchScreen128, local serials are refreshed once here,
        ' because every single Copy() skipped them while _isRun was set.
        ChangeZoneNameItem()
        NumberingModelID()
        If Settings.SystemType = SystemTypes.TouchScreen128 Then
          NumberingSerialNo()
        End If

      Finally
        Me.Sheets.IsRunning = False
        EndOperation()
      End Try
    End Sub
#End Region

#Region "削除"
    ''' <summary>
    ''' 削除
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub Remove()
      Try
        BeginOperation()

        ' The selected ranges are sorted by their top row using this class's Compare, so rows are
        ' deleted top to bottom and the delCount offset below stays correct.
        Dim selectedRange() As Range = Me.Sheets.GetSelectedRows()
        Array.Sort(selectedRange, Me)

        '親IDが再設定されている可能性があるので削除前にIndoorの一覧を取得しておく
        Dim indoorList As List(Of IndoorSetting) = Me.Settings.ZoneSetting.GetIndoorList
        Dim delCount As Integer = 0
        For Each r As Range In selectedRange
          For index As Integer = r.TopRow To r.BottomRow
            ' Each earlier deletion moved the later rows up by one. For example, with rows 2–3 and
            ' 6 selected, rows 2, 2 and 4 are removed in turn.
            Dim row As Row = Me.Sheets.Rows(index - delCount)
            Dim indoor As IndoorSetting = DirectCast(row.Tag, IndoorSetting)
            ' The setting is removed from the zone before IDs are shifted, so the list order and
            ' the grid order stay in step.
            _zone.Remove(indoor)

            ' Units above the removed ModelID move down by one. Its children become stand-alone
            ' (ParentID 0) and, for BACnet, get a clone of its control mode. Children of later
            ' parents follow their parent's shift. For example, removing ID 3 makes 5 into 4,
            ' ParentID 3 into 0, and ParentID 6 into 5.
            For Each setting As IndoorSetting In indoorList

              If setting.ModelID > indoor.ModelID Then
                setting.ModelID -= 1
              End If

              If Not setting.IsParent AndAlso setting.ParentID = indoor.ModelID Then
                setting.ParentID = 0
                If Me.Settings.SystemType = SystemTypes.BACnet Then
                  setting.ControlLink.Mode = indoor.ControlLink.Mode.Clone()
                End If
              ElseIf Not setting.IsParent AndAlso setting.ParentID > indoor.ModelID Then
                setting.ParentID -= 1
              End If
            Next

            ' The grid row is removed only after the model objects have been updated.
            Me.Sheets.RemoveRow(row.Index, 1, False)
            delCount += 1
          Next
        Next

        ' The ModelID and ParentID columns of every remaining row are rewritten from the adjusted
        ' settings; the row Tags are cast directly, so every row must hold an IndoorSetting.
        For index As Integer = 0 To Me.Sheets.MaxRows - 1
          Dim row As Row = Me.Sheets.Rows(index)
          Dim setting As IndoorSetting = DirectCast(row.Tag, IndoorSetting)
          Me.Sheets.SetValue(5, row.Index, setting.ModelID)
          Me.Sheets.SetValue(6, row.Index, setting.ParentID)
        Next

        ' Only TouchScreen128 renumbers local serials after a removal.
        If Settings.SystemType = SystemTypes.TouchScreen128 Then
          NumberingSerialNo()
        End If

      Finally
        EndOperation()
      End Try
    End Sub
#End Region

#Region "挿入"
    ''' <summary>
    ''' 挿入
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub Insert()
      Try

        BeginOperation()
        Me.Sheets.IsRunning = True

        ' The new unit goes above the row under the cursor. The setting of that row is used to
        ' find the matching position in the zone's Children.
        Dim setting As IndoorSetting = DirectCast(Me.Sheets.Rows(Me.Sheets.ActivePosition.Row).Tag, IndoorSetting)
        Dim insIndex As Integer = Me.Sheets.ActivePosition.Row
        ' The grid row is inserted at the cursor row, which pushes the old row down.
        Me.Sheets.InsertRow(insIndex, False)
        If Me.Sheets.Columns(0).Hidden Then
          Me.Sheets.ActivePosition = New Position(1, insIndex)
        Else
          Me.Sheets.ActivePosition = New Position(0, insIndex)
        End If

        Dim indoor As New IndoorSetting
        ' The Children list can hold entries that aren't IndoorSettings (SetValue skips them), so
        ' the model position is looked up with IndexOf rather than taken from the grid row index.
        Dim targetIndex As Integer = _zone.Children.IndexOf(setting)

        _zone.Children.Insert(targetIndex, indoor)
        ' The defaults match Add: ModelNo 0 plus the zone's demand number, subtotal level and
        ' tally classification.
        indoor.ModelNo = 0
        indoor.DemandNo = _zone.DemandNo
        indoor.SubTotalZoneLevel = _zone.SubTotalZoneLevel
        indoor.TallyClassification = _zone.TallyClassification
        Me.Sheets.Rows(insIndex).Tag = indoor
        'ComboItemの作成
        Select Case Settings.SystemType
          ' Server defaults and the combo setup follow the same rules as Add.
          Case SystemTypes.TouchScreen128
            If Settings.SystemSetting.IntegrationServer <> Permissions.Allowed Then
              'Serverの初期値
              Me.Sheets.SetValue(0, insIndex, 0)
            ElseIf Settings.SystemSetting.GatewayCount = 1 Then
              'Serverの初期値
              Me.Sheets.SetValue(0, insIndex, 1)
            End If
          Case Else
            ChangeInputRange(insIndex)
            If Settings.SystemType = SystemTypes.TouchScreen Then
              Me.Sheets.SetValue(0, insIndex, 1)
            ElseIf Settings.SystemType = SystemTypes.BACnet AndAlso Settings.SystemSetting.GatewayCount = 1 Then
              'Serverの初期値
              Me.Sheets.SetValue(0, insIndex, 1)
            ElseIf Settings.SystemType = SystemTypes.MultiRemote Then
              'Serverの初期値
              Me.Sheets.SetValue(0, insIndex, 1)
            Else
              'Serverの初期値
              Me.Sheets.SetValue(0, insIndex, 0)
            End If

            ChangeInterfaceItem(insIndex)
            Me.Sheets.SetValue(20, insIndex, indoor.FileWrite)
        End Select

        ' NumberingModelID gives the inserted unit its ID from its list position, so every unit
        ' below it gets an ID one higher than before.
        Me.NumberingModelID()

        'NumberingModelIDと順番を変えないでください。
        Me.Sheets.SetValue(6, Me.Sheets.ActivePosition.Row, 0)

        '団名変更
        ChangeZoneNameItem()

        ' The channel combos for the inserted row are built after the zone name lists.
        ChangeChannelItem(insIndex)

      Finally
        Me.Sheets.IsRunning = False
        EndOperation()
      End Try
    End Sub
#End Region

#Region "上へ"
    ''' <summary>
    ''' 上へ
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub Up()
      Try
        BeginOperation()
        Me.Sheets.IsRunning = True

        ' The selected block moves up by one, and the row above it ends up just below the block.
        ' Row minRowIndex - 1 is read without a check, so the block must not start at row 0.
        Dim minRowIndex As Integer = Me.Sheets.GetSelectedTopRow
        Dim maxRowIndex As Integer = Me.Sheets.GetSelectedBottomRow
        ' When the grid is sorted by ModelID ascending, grid rows match the Children order, so the
        ' model list itself is reordered. For a block on rows 3–4, the child at 2 is removed and
        ' reinserted at 4, and rows 2–4 are rewritten from Children.
        If Me.Sheets.SortKey = 5 AndAlso Me.Sheets.SortKeyOrder = SortOrder.Ascending Then
          Dim setting As IndoorSetting = DirectCast(Me.Sheets.Rows(minRowIndex - 1).Tag, IndoorSetting)

          _zone.Children.Remove(setting)
          _zone.Children.Insert(maxRowIndex, setting)

          For i As Integer = minRowIndex - 1 To maxRowIndex
            SetData(i, DirectCast(_zone.Children(i), IndoorSetting))
          Next
        Else
          ' In any other sort order only the grid rows are rearranged: the list holds the block
          ' rows followed by the row above. For a block on rows 3–4, [r3, r4, r2] is written to
          ' rows 2, 3 and 4.
          Dim list As New List(Of IndoorSetting)

          For i As Integer = minRowIndex To maxRowIndex
            list.Add(DirectCast(Me.Sheets.Rows(i).Tag, IndoorSetting))
          Next
          list.Add(DirectCast(Me.Sheets.Rows(minRowIndex - 1).Tag, IndoorSetting))

          For i As Integer = minRowIndex - 1 To maxRowIndex
            SetData(i, list(i - minRowIndex + 1))
          Next

        End If

        ' NumberingModelID numbers units in zone list order, so after a model reorder the moved
        ' units get new IDs and their children's ParentIDs follow.
        ChangeServerItem()
        ChangeZoneNameItem()
        NumberingModelID()

        ' The cursor and the selection follow the block one row up, to rows min-1 to max-1.
        Me.Sheets.ActivePosition = New Position(Me.Sheets.ActivePosition.Column, minRowIndex - 1)
        Me.Sheets.UIReSelection(New Range(0, minRowIndex - 1, Me.Sheets.MaxColumns - 1, maxRowIndex - 1, RangeStyle.Row))
      Finally
        Me.Sheets.IsRunning = False
        EndOperation()
      End Try
    End Sub
#End Region

#Region "下へ"
    ''' <summary>
    ''' 下へ
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub Down()
      Try
        BeginOperation()
        Me.Sheets.IsRunning = True

        ' The selected block moves down by one, and the row below it ends up just above the block.
        ' Row maxRowIndex + 1 is read without a check, so the block must not end on the last row.
        Dim minRowIndex As Integer = Me.Sheets.GetSelectedTopRow
        Dim maxRowIndex As Integer = Me.Sheets.GetSelectedBottomRow
        ' In ModelID-ascending order the child below the block is moved to the block's start. For
        ' a block on rows 2–3, the child at 4 is reinserted at 2, and rows 2–4 are rewritten from
        ' Children.
        If Me.Sheets.SortKey = 5 AndAlso Me.Sheets.SortKeyOrder = SortOrder.Ascending Then
          Dim setting As IndoorSetting = DirectCast(Me.Sheets.Rows(maxRowIndex + 1).Tag, IndoorSetting)

          _zone.Children.Remove(setting)
          _zone.Children.Insert(minRowIndex, setting)

          For i As Integer = minRowIndex To maxRowIndex + 1
            SetData(i, DirectCast(_zone.Children(i), IndoorSetting))
          Next
        Else
          ' In any other sort order only the grid is rearranged: for a block on rows 2–3, [r4, r2,
          ' r3] is written to rows 2, 3 and 4.
          Dim list As New List(Of IndoorSetting)

          For i As Integer = minRowIndex To maxRowIndex
            list.Add(DirectCast(Me.Sheets.Rows(i).Tag, IndoorSetting))
          Next
          list.Insert(0, DirectCast(Me.Sheets.Rows(maxRowIndex + 1).Tag, IndoorSetting))

          For i As Integer = minRowIndex To maxRowIndex + 1
            SetData(i, list(i - minRowIndex))
          Next
        End If

        ChangeServerItem()
        ChangeZoneNameItem()
        NumberingModelID()

        ' The cursor and the selection follow the block one row down, to rows min+1 to max+1.
        Me.Sheets.ActivePosition = New Position(Me.Sheets.ActivePosition.Column, minRowIndex + 1)
        Me.Sheets.UIReSelection(New Range(0, minRowIndex + 1, Me.Sheets.MaxColumns - 1, maxRowIndex + 1, RangeStyle.Row))
      Finally
        Me.Sheets.IsRunning = False

        EndOperation()
      End Try
    End Sub
#End Region

#Region "ローカルシリアル番号の初期化"
    ''' <summary>
    ''' ローカルシリアル番号の初期化
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub ClearSerialNo()
      Try
        BeginOperation()
        ' Every row's local serial cell (column 24) is set to 0.
        For index As Integer = 0 To Me.Sheets.MaxRows - 1
          Me.Sheets.SetValue(24, index, 0)
        Next

        ' With the stored last serial set to "0", NumberingSerialNoMissing starts every server at
        ' 0. A single server parses the value, and a count mismatch falls back to zeros.
        Me.Settings.OptionSetting.LastLocalIndoorSerialNo = "0"

      Finally
        EndOperation()
      End Try
    End Sub
#End Region

#Region "データ設定"
    ''' <summary>
    ''' データ設定
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub SetValue()
      Try
        ' _isRun stays true for the whole rebuild, so NumberingModelID and NumberingSerialNo
        ' return immediately if they are reached from inside it.
        _isRun = True
        BeginOperation()

        ' The grid is emptied and rebuilt from the zone's Children in list order.
        Me.Sheets.MaxRows = 0
        Dim count As Integer = 0
        For index As Integer = 0 To _zone.Children.Count - 1

          ' Children that aren't IndoorSettings get no row, and count shifts the following rows
          ' up. For example, Children [indoor, group, indoor] fills rows 0 and 1.
          If Not TypeOf _zone.Children(index) Is IndoorSetting Then
            count += 1
          Else
            Me.Sheets.MaxRows += 1
            Dim indoor As IndoorSetting = DirectCast(_zone.Children(index), IndoorSetting)
            Dim row As Row = Me.Sheets.Rows(index - count)
            row.Tag = indoor
            ' The line-address range and the channel items are set up before any values are
            ' written, so the values land within limits and in cells with item lists.
            ChangeInputRange(row.Index)
            ChangeChannelItem(row.Index)

            With Me.Sheets
              ' Server is written before ChangeInterfaceItem, because the interface list is taken
              ' from the row's server.
              .SetValue(0, row.Index, indoor.Server)
              ChangeInterfaceItem(row.Index)
              .SetValue(1, row.Index, indoor.InterfaceNo)
              .SetValue(2, row.Index, indoor.CentralAddress)
              .SetValue(3, row.Index, indoor.LineAddress)
              .SetValue(4, row.Index, indoor.ModelNo)
              .SetValue(5, row.Index, indoor.ModelID)
              .SetValue(6, row.Index, indoor.ParentID)
              .SetValue(7, row.Index, indoor.ModelName)
              .SetValue(8, row.Index, indoor.UnitName)
              .SetValue(12, row.Index, indoor.DoorLockChannel)
              .SetValue(13, row.Index, indoor.FireAlarmChannel)
              .SetValue(19, row.Index, indoor.PowerMeterChannel)
              .SetValue(14, row.Index, indoor.InputStopChannel)
              .SetValue(15, row.Index, indoor.InputOperationChannel)
              .SetValue(16, row.Index, indoor.OutputAlarmChannel)
              .SetValue(17, row.Index, indoor.OutputOperationChannel)
              .SetValue(18, row.Index, indoor.OutputRefrigerantLeakChannel)
              .SetValue(20, row.Index, indoor.FileWrite)
              .SetValue(21, row.Index, indoor.GeneralPurposeInterfaceIndoor)
              .SetValue(22, row.Index, indoor.GeneralPurposeInterfaceOutdoor)
              .SetValue(23, row.Index, indoor.OutdoorUnitNo)
              .SetValue(24, row.Index, indoor.LocalSerialNo)
            End With


          End If

        Next
        ' After all rows exist: the server lists, the byte limit on the unit-name column, and the
        ' zone names. Sort key 5 (ModelID) makes Up and Down reorder the model list, not only the
        ' grid.
        ChangeServerItem()

        ChangeInputLimit(8)
        '団名変更
        ChangeZoneNameItem()
        Me.Sheets.SortKey = 5
        Me.Sheets.AutofitColumnWidth()

      Finally
        EndOperation()
        _isRun = False
      End Try
    End Sub

    ''' <summary>
    ''' データをシートに設定します。
    ''' </summary>
    ''' <param name="row">行インデックス</param>
    ''' <param name="indoor">屋内設定</param>
    ''' <remarks></remarks>
    Private Sub SetData(ByVal row As Integer, ByVal indoor As IndoorSetting)
      ' Rewrites one row from a setting; Up and Down use it. The Tag is set first because the
      ' combo builders below read it.
      Me.Sheets.Rows(row).Tag = indoor
      ChangeChannelItem(row)
      ' The outdoor-unit list depends on the unit's server, interface and line address, so it is
      ' rebuilt with the row.
      ChangeOutdoorItem(row)

      With Me.Sheets
        '20100318 サーバー接続種別に関わらずComboItemの設定をする
        .SetValue(0, row, indoor.Server)
        ' Interface items are rebuilt here only for the TouchScreen 1/0 series and the Compliant
        ' types; other types keep the row's existing interface editor.
        Select Case Settings.SystemType
          Case SystemTypes.TouchScreen1Series
            ChangeInterfaceItem(row)
          Case SystemTypes.TouchScreen0Series
            ChangeInterfaceItem(row)
          Case SystemTypes.Compliant, SystemTypes.Compliant0Series, SystemTypes.Compliant1Series
            ChangeInterfaceItem(row)
        End Select
        Try
          ' Reentrant is switched off only around ChangeInputRange, and the Finally turns it back
          ' on even if that call throws.
          Me.Sheets.Reentrant = False
          ChangeInputRange(row)
        Finally
          Me.Sheets.Reentrant = True
        End Try
        ' Values are written after every editor and range is in place; the column order matches
        ' SetValue.
        .SetValue(1, row, indoor.InterfaceNo)
        .SetValue(2, row, indoor.CentralAddress)
        .SetValue(3, row, indoor.LineAddress)
        .SetValue(4, row, indoor.ModelNo)
        .SetValue(5, row, indoor.ModelID)
        .SetValue(6, row, indoor.ParentID)
        .SetValue(7, row, indoor.ModelName)
        .SetValue(8, row, indoor.UnitName)
        .SetValue(12, row, indoor.DoorLockChannel)
        .SetValue(13, row, indoor.FireAlarmChannel)
        .SetValue(19, row, indoor.PowerMeterChannel)
        .SetValue(14, row, indoor.InputStopChannel)
        .SetValue(15, row, indoor.InputOperationChannel)
        .SetValue(16, row, indoor.OutputAlarmChannel)
        .SetValue(17, row, indoor.OutputOperationChannel)
        .SetValue(18, row, indoor.OutputRefrigerantLeakChannel)
        .SetValue(23, row, indoor.OutdoorUnitNo)
        .SetValue(20, row, indoor.FileWrite)
        .SetValue(21, row, indoor.GeneralPurposeInterfaceIndoor)
        .SetValue(22, row, indoor.GeneralPurposeInterfaceOutdoor)
        .SetValue(24, row, indoor.LocalSerialNo)
      End With
    End Sub

#End Region

#Region "ソート"
    ''' <summary>
    ''' ソート
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub Sort()
      Try
        BeginOperation()
        ' The default sort is ModelID (column 5) in ascending order.
        Dim sort As New SortItem(5, False, SortOrder.Ascending)
        Me.Sheets.Sort(New SortItem() {sort})
      Finally
        EndOperation()
      End Try
    End Sub

    ''' <summary>
    ''' ソート
    ''' </summary>
    ''' <param name="targetColumn">対象列</param>
    ''' <remarks></remarks>
    Public Overloads Sub Sort(ByVal targetColumn As Integer)
      Try
        BeginOperation()

        ' Sorting the same column twice toggles from ascending to descending. Any other column, or
        ' a column last sorted descending, sorts ascending: sorting column 7 twice gives
        ' descending, and a third time gives ascending.
        If Me.Sheets.SortKey = targetColumn AndAlso Me.Sheets.SortKeyOrder = SortOrder.Ascending Then
          Me.Sheets.SortKeyOrder = SortOrder.Descending
        Else
          Me.Sheets.SortKeyOrder = SortOrder.Ascending
        End If

        ' The sort key is stored on the grid; Up and Down read it to decide whether the model list
        ' can be reordered.
        Me.Sheets.SortKey = targetColumn

        Dim sortFirst As SortItem = Nothing

        Select Case targetColumn
          ' For columns 9 to 19 each row's displayed text is copied into helper column 26 and
          ' sorted there. The order then follows the shown combo names, not the stored numbers.
          Case 9 To 19
            For index As Integer = 0 To Me.Sheets.MaxRows - 1
              Dim num As String = Me.Sheets.GetText(targetColumn, index)
              Me.Sheets.SetText(26, index, num)
            Next
            sortFirst = New SortItem(26, Me.Sheets.SortKeyOrder, New System.Collections.Comparer(System.Globalization.CultureInfo.InvariantCulture))
          Case Else
            ' Both sort keys use an invariant-culture Comparer, so the order does not change with
            ' the machine's culture.
            sortFirst = New SortItem(targetColumn, Me.Sheets.SortKeyOrder, New System.Collections.Comparer(System.Globalization.CultureInfo.InvariantCulture))
        End Select

        ' Ties are broken by ModelID in the same direction.
        Dim sortSecond As SortItem = New SortItem(5, Me.Sheets.SortKeyOrder, New System.Collections.Comparer(System.Globalization.CultureInfo.InvariantCulture))

        Me.Sheets.Sort(New SortItem() {sortFirst, sortSecond})

      Finally
        EndOperation()
      End Try
    End Sub
#End Region

#Region "コピーチェック"
    ''' <summary>
    ''' コピーを追加するためのチェック
    ''' </summary>
    ''' <param name="count">コピー数</param>
    ''' <remarks></remarks>
    Public Sub CheckCopy(Optional ByVal count As Integer = 1)

      ' Nothing is changed here. Each failed check throws an ApplicationException carrying a
      ' message, and returning normally means the planned copy is within limits.
      Dim maxCount As Integer = 0
      Dim currentCount As Integer = 0
      Dim errMsg As String = String.Empty

      ' Each system type gets its limit from ConstUtility.GetMaxIndoor and counts current units as
      ' grid rows. errMsg is kept for the per-interface message at the end.
      Select Case Settings.SystemType
        Case SystemTypes.TouchScreen, SystemTypes.TouchScreen1Series, SystemTypes.TouchScreen0Series
          maxCount = ConstUtility.GetMaxIndoor(Me.Settings)
          currentCount = Me.Sheets.MaxRows
          errMsg = Me.GetMessage(MessageID.M273)
        Case SystemTypes.Compliant, SystemTypes.Compliant0Series, SystemTypes.Compliant1Series
          maxCount = ConstUtility.GetMaxIndoor(Me.Settings)
          currentCount = Me.Sheets.MaxRows
          errMsg = Me.GetMessage(MessageID.M272)
        Case SystemTypes.BACnet
          maxCount = ConstUtility.GetMaxIndoor(Me.Settings)
          errMsg = Me.GetMessage(MessageID.M273)
          ' In ParentOnly counting mode the current count comes from SettingUtility over the
          ' zone's units, not from the row count.
          If Me.Settings.BACnetSetting.IndoorCountType = IndoorCountTypes.ParentOnly Then
            currentCount = SettingUtility.GetIndoorCount(Me.Settings, Me.Settings.ZoneSetting.GetIndoorList())
          Else
            currentCount = Me.Sheets.MaxRows
          End If

          ' BACnet also has a hard row cap: once the grid already holds GetMaxIndoor(…, True)
          ' rows, any copy is refused.
          If Me.Sheets.MaxRows >= ConstUtility.GetMaxIndoor(Me.Settings, True) Then
            Throw New ApplicationException(Me.GetMessage(MessageID.M282))
          End If
        Case SystemTypes.MultiRemote
          maxCount = ConstUtility.GetMaxIndoor(Me.Settings)
          currentCount = Me.Sheets.MaxRows
          errMsg = Me.GetMessage(MessageID.M273)
        Case Else
          ' Other system types use a fixed limit of 2048 rows.
          maxCount = 2048
          currentCount = Me.Sheets.MaxRows
          errMsg = Me.GetMessage(MessageID.M272)
      End Select

      Dim startIndex As Integer = Me.Sheets.GetSelectedTopRow()
      Dim endIndex As Integer = Me.Sheets.GetSelectedBottomRow()
      ' The planned additions are the selected rows times the copy count: rows 4–6 with count 3
      ' add 9. With 60 rows and a limit of 64, 69 exceeds the limit and M282 is thrown.
      Dim addCount As Integer = (endIndex - startIndex + 1) * count

      ' The empty branch skips the total check in BACnet ParentOnly mode, which checks parent rows
      ' in the loop below instead.
      If Me.Settings.SystemType = SystemTypes.BACnet AndAlso Me.Settings.BACnetSetting.IndoorCountType = IndoorCountTypes.ParentOnly Then
      Else
        If currentCount + addCount > maxCount Then
          Throw New ApplicationException(Me.GetMessage(MessageID.M282))
        End If
      End If

      Dim parentCount As Integer = 0
      Dim interFaceCount As New Dictionary(Of String, Integer)

      For row As Integer = startIndex To endIndex
        Dim indoor As IndoorSetting = DirectCast(Me.Sheets.Rows(row).Tag, IndoorSetting)

        ' Only parent rows count toward the ParentOnly limit, each adding count; the limit is
        ' checked after every row.
        If indoor.IsParent Then parentCount += count

        If Me.Settings.SystemType = SystemTypes.BACnet AndAlso Me.Settings.BACnetSetting.IndoorCountType = IndoorCountTypes.ParentOnly Then
          If currentCount + parentCount > maxCount Then
            Throw New ApplicationException(Me.GetMessage(MessageID.M282))
          End If
        End If

        ' The copy's incremented unit name must still fit the byte limit of column 8, or M231 is
        ' thrown.
        If Not Me.CheckIncrementStringLength(8, indoor.UnitName) Then
          Throw New ApplicationException(Me.GetMessage(MessageID.M231))
        End If

        ' Copies are tallied per server and interface pair, with a key such as "1,3"; count is
        ' added for each selected row on that pair.
        Dim interface_No As String = String.Format("{0},{1}", indoor.Server, indoor.InterfaceNo)

        If interFaceCount.ContainsKey(interface_No) Then
          interFaceCount(interface_No) += count
        Else
          interFaceCount.Add(interface_No, count)
        End If
      Next


      For Each key As String In interFaceCount.Keys
        Dim stringArrayInterfaceNo As String() = key.Split(New Char() {","c})
        ' For each pair, the units already on that server's interface plus the planned copies must
        ' not exceed IndoorMaxSameLine. For example, 60 existing units and 5 copies give 65, and
        ' M275 is thrown.
        If SettingUtility.GetIndoorCount(Me.Settings, Me.Settings.ZoneSetting.GetindoorListToInterface(Convert.ToInt32(stringArrayInterfaceNo(0)), Convert.ToInt32(stringArrayInterfaceNo(1)))) + interFaceCount.Item(key) > IndoorMaxSameLine Then
          Throw New ApplicationException(Me.GetMessage(MessageID.M275, errMsg, IndoorMaxSameLine))
        End If
      Next

    End Sub
#End Region

#Region "編集制限文字数"
    ''' <summary>
    ''' 編集制限文字数
    ''' </summary>
    ''' <param name="column">列インデックス</param>
    ''' <remarks></remarks>
    Private Sub ChangeInputLimit(ByVal column As Integer)
      Dim targetSheet As SettingSheet = Me.Sheets
      ' A grid not placed on a form uses an empty form name for the lookup.
      Dim formName As String = If(targetSheet.FindForm Is Nothing, "", targetSheet.FindForm.Name)
      ' The limit entry is looked up by form name, sheet name and column index; the remaining keys
      ' are "*" and Nothing.
      Dim entity As SheetInputEntity = targetSheet.SheetSetting.GetInputLimit(formName, targetSheet.Name, Convert.ToString(column), "*", Nothing)
      If entity IsNot Nothing Then
        ' The column editor is cast directly to a TextEditor, so this is only valid for text
        ' columns.
        Dim text As Editors.TextEditor = DirectCast(targetSheet.Columns(column).Editor, Editors.TextEditor)
        ' The limit is counted in bytes, not characters. The editor is reassigned to the column so
        ' the new limit takes effect.
        text.MaxLength = entity.LimitInputByte
        text.LengthAsByte = True
        targetSheet.Columns(column).Editor = text
      End If
    End Sub
#End Region

#Region "ComboItemの設定"

#Region "Server"
    ''' <summary>
    ''' ServerのComboItem設定
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub ChangeServerItem()
      ' System types not listed leave the Server column as it is.
      Select Case Settings.SystemType
        Case SystemTypes.TouchScreen, SystemTypes.TouchScreen1Series, SystemTypes.TouchScreen0Series
          ChangeServerItemTouchScreen()
        Case SystemTypes.Compliant, SystemTypes.Compliant0Series, SystemTypes.Compliant1Series
          ChangeServerItemCompliant()
        Case SystemTypes.TouchScreen128
          ChangeServerItemWebBased()
        Case SystemTypes.BACnet
          ChangeServerItemBACnet()
        Case SystemTypes.MultiRemote
          ChangeServerItemMultiRemote()
      End Select
    End Sub
#End Region


#Region "Interface"
    ''' <summary>
    ''' InterfaceのComboItem設定
    ''' </summary>
    ''' <param name="row">行インデックス</param>
    ''' <remarks></remarks>
    Public Sub ChangeInterfaceItem(ByVal row As Integer)
      ' Rows whose Tag isn't an IndoorSetting are left untouched.
      If TypeOf (Me.Sheets.Rows(row).Tag) Is IndoorSetting Then
        Dim indoor As IndoorSetting = DirectCast(Me.Sheets.Rows(row).Tag, IndoorSetting)
        ' The interface list comes from the unit's server. TouchScreen indexes
        ' IntelligentServerSettings with Server - 1, while TouchScreen128, BACnet and MultiRemote
        ' index ServerSettings with Server directly.
        Dim server As ServerSetting = New ServerSetting
        Select Case Settings.SystemType
          Case SystemTypes.TouchScreen
            server = Settings.IntelligentServerSettings(indoor.Server - 1)
          Case SystemTypes.TouchScreen1Series, SystemTypes.TouchScreen0Series
            server = Settings.ControllerSetting
          Case SystemTypes.Compliant, SystemTypes.Compliant0Series, SystemTypes.Compliant1Series
            server = Settings.CompliantSetting
          Case SystemTypes.TouchScreen128
            server = Settings.ServerSettings(indoor.Server)
          Case SystemTypes.BACnet
            server = Settings.ServerSettings(indoor.Server)
          Case SystemTypes.MultiRemote
            server = Settings.ServerSettings(indoor.Server)
        End Select
        Dim targetColumn As Column = Me.Sheets.Columns(1)
        ' The per-cell editor is a clone of column 1's editor, so changing its items or format
        ' leaves the column editor as it was.
        Dim interfaceItem As Editors.SuperiorComboEditor = Me.Sheets.CloneEditor(targetColumn)

        ' A Digital IO unit gets exactly one fixed interface and the cell is locked.
        If indoor.ModelType = ModelTypes.DigitalIO Then
          ' For example, CapacityNo 31 gives (31 - 7) \ 12 = 2, so the third Digital IO interface
          ' of the server is used.
          Dim dioIndex As Integer = (indoor.CapacityNo - 7) \ 12
          ' If that interface's InterfaceNo is 3, the shown value is DioInterfaceNoBase + 2 = 67.
          Dim interfaceValue As Integer = DioInterfaceNoBase + (server.DigitalIOInterface(dioIndex).InterfaceNo - 1)
          Dim item As New Editors.ComboItem
          item.Content = interfaceValue
          item.Value = interfaceValue
          interfaceItem.Items.Add(item)

          interfaceItem.Format = New Editors.MaskFormat(String.Format("({0})", interfaceValue.ToString), String.Empty, String.Empty)
          Me.Sheets(1, row).Editor = interfaceItem
          Me.Sheets.SetValue(1, row, interfaceValue)
          Me.Sheets(1, row).Enabled = False

        Else
          Dim format As String = String.Empty
          Dim flag As Boolean = False

          ' Each TCS-net interface of the server becomes one item. The values are also collected
          ' as "1|2|", and flag records whether the unit's current number is among them.
          For index As Integer = 0 To server.TcsNetCount - 1
            Dim item As New Editors.ComboItem
            item.Content = server.TcsNetInterface(index).InterfaceNo
            item.Value = server.TcsNetInterface(index).InterfaceNo
            interfaceItem.Items.Add(item)
            format &= server.TcsNetInterface(index).InterfaceNo.ToString & "|"

            If indoor.InterfaceNo = server.TcsNetInterface(index).InterfaceNo Then
              flag = True
            End If
          Next

          ' With no interfaces the cell is cleared and locked, and InterfaceNo is reset to 0.
          Select Case server.TcsNetCount
            Case 0
              Me.Sheets(1, row).Editor = interfaceItem
              Me.Sheets.SetValue(1, row, Nothing)
              Me.Sheets(1, row).Enabled = False
              indoor.InterfaceNo = 0
              Exit Sub
            ' With exactly one interface the value is forced to it; only TouchScreen and
            ' TouchScreen1Series leave the cell editable.
            Case 1
              interfaceItem.Format = New Editors.MaskFormat(String.Format("({0})", server.TcsNetInterface(0).InterfaceNo), String.Empty, String.Empty)
              Me.Sheets(1, row).Editor = interfaceItem
              Me.Sheets.SetValue(1, row, server.TcsNetInterface(0).InterfaceNo)
              Dim isEnabled As Boolean = False

              Select Case Settings.SystemType
                Case SystemTypes.TouchScreen, SystemTypes.TouchScreen1Series
                  isEnabled = True
                Case Else
                  isEnabled = False

              End Select

              Me.Sheets(1, row).Enabled = isEnabled

              Exit Sub
          End Select


          If Not flag AndAlso indoor.InterfaceNo <> 0 Then
            Me.Sheets.SetValue(1, row, Nothing)
          End If

          Me.Sheets(1, row).Enabled = True
          ' The trailing separator is trimmed, so "1|2|" becomes "1|2" and the mask reads "(1|2)".
          If format.EndsWith("|") Then
            format = format.Substring(0, format.Length - 1)
          End If

          interfaceItem.Format = New Editors.MaskFormat(String.Format("({0})", format), String.Empty, String.Empty)
          Me.Sheets(1, row).Editor = interfaceItem

          Me.Sheets.SetValue(1, row, indoor.InterfaceNo)
        End If
      End If
    End Sub
#End Region

    ''' <summary>
    ''' インターフェイス番号が変更された場合に屋内の設定値をすべて変更します。
    ''' </summary>
    ''' <param name="oldNo">変更前のインターフェイス番号</param>
    ''' <param name="newNo">変更後のインターフェイス番号</param>
    ''' <remarks></remarks>
    Public Sub ChangeInterfaceValue(ByVal oldNo As Integer, ByVal newNo As Integer)
      '屋内Listのインターフェイス番号が変更前のインターフェイス番号の場合変更後の値にする。
      For Each indoor As IndoorSetting In Settings.ZoneSetting.GetIndoorList
        ' Every unit in the zone list is updated, including units whose rows aren't in this grid.
        If indoor.InterfaceNo = oldNo Then
          indoor.InterfaceNo = newNo
        End If
      Next

      For index As Integer = 0 To Me.Sheets.MaxRows - 1
        ' Only grid rows now on the new number have their interface cell rewritten, with Reentrant
        ' switched off for each write.
        If TypeOf (Me.Sheets.Rows(index).Tag) Is IndoorSetting Then
          Dim indoor As IndoorSetting = DirectCast(Me.Sheets.Rows(index).Tag, IndoorSetting)
          If indoor.InterfaceNo = newNo Then
            Try
              Me.Sheets.Reentrant = False
              Me.Sheets.SetValue(1, index, indoor.InterfaceNo)
            Finally
              Me.Sheets.Reentrant = True
            End Try
          End If
        End If
      Next
    End Sub

#Region "入出力機能"
    ''' <summary>
    ''' 入出力機能のComboItem設定
    ''' </summary>
    ''' <param name="row">行インデックス</param>
    ''' <remarks></remarks>
    Public Sub ChangeChannelItem(ByVal row As Integer)
      ' TouchScreen0Series builds fire alarm and door lock with the generic builder. Other types
      ' use the dedicated builders, which also walk controller built-in and IO kit relays.
      If Settings.SystemType = SystemTypes.TouchScreen0Series Then
        ChangeCommonChannelItem(row, IndoorSettingColumns.FireAlarmChannel, IOFunctions.FireAlarm)
        ChangeCommonChannelItem(row, IndoorSettingColumns.DoorLockChannel, IOFunctions.DoorLock)
      Else
        ChangeDoorLockChannelItem(row)
        ChangeFireAlarmChannelItem(row)

      End If

      ' The power meter, stop, operation, alarm-output, operation-output and refrigerant-leak
      ' columns always use the generic builder.
      ChangeCommonChannelItem(row, IndoorSettingColumns.PowerMeterChannel, IOFunctions.PowerMeter)
      ChangeCommonChannelItem(row, IndoorSettingColumns.InputStopChannel, IOFunctions.Stoppage)
      ChangeCommonChannelItem(row, IndoorSettingColumns.InputOperationChannel, IOFunctions.Operation)
      ChangeCommonChannelItem(row, IndoorSettingColumns.OutputAlarmChannel, IOFunctions.UnitAlarmOutput)
      ChangeCommonChannelItem(row, IndoorSettingColumns.OutputOperationChannel, IOFunctions.OperationOutput)
      ChangeCommonChannelItem(row, IndoorSettingColumns.OutputRefrigerantLeakChannel, IOFunctions.RefrigerantLeakageOutput)
    End Sub
#End Region

    ''' <summary>
    ''' [ドアロック]のComboItemの設定
    ''' </summary>
    ''' <param name="row">行インデックス</param>
    ''' <remarks></remarks>
    Private Sub ChangeDoorLockChannelItem(ByVal row As Integer)
      If TypeOf (Me.Sheets.Rows(row).Tag) Is IndoorSetting Then
        Dim indoor As IndoorSetting = DirectCast(Me.Sheets.Rows(row).Tag, IndoorSetting)
        ' The servers whose Digital IO channels are offered depend on the system type: TouchScreen
        ' adds the intelligent servers only outside Japan. BACnet and MultiRemote add no servers
        ' here.
        Dim targetServers As New List(Of ServerSetting)()
        Select Case Settings.SystemType
          Case SystemTypes.TouchScreen
            targetServers.Add(Settings.ControllerSetting)
            If Settings.CountryType <> CountryTypes.Japan Then
              targetServers.AddRange(Settings.IntelligentServerSettings)
            End If
          Case SystemTypes.TouchScreen1Series
            targetServers.Add(Settings.ControllerSetting)
          Case SystemTypes.Compliant, SystemTypes.Compliant0Series, SystemTypes.Compliant1Series
            targetServers.Add(Settings.CompliantSetting)
          Case SystemTypes.TouchScreen128
            If Settings.SystemSetting.IntegrationServer = Permissions.NotAllowed Then
              targetServers.Add(Settings.WebServerSetting)
            Else
              targetServers.AddRange(Settings.GatawayServerSettings)
            End If
        End Select

        ' The door lock editor is cloned from column 12's editor before items are added.
        Dim targetColumn As Column = Me.Sheets.Columns(12)
        Dim doorLockChannelItem As Editors.SuperiorComboEditor = Me.Sheets.CloneEditor(targetColumn)
        Dim flag As Boolean = False
        Dim items As New List(Of Editors.ComboItem)

        ' Every Digital IO channel set to the DoorLock function becomes an item, with the channel
        ' name as its text and a unique channel number as its value.
        For index As Integer = 0 To targetServers.Count - 1
          Dim setting As ServerSetting = targetServers(index)
          For dioIndex As Integer = 0 To setting.DigitalIOCount - 1
            For i As Integer = 0 To setting.DigitalIOInterface(dioIndex).Channels.Length - 1
              Dim channel As Channel = setting.DigitalIOInterface(dioIndex).Channels(i)
              If channel.IOFunction = IOFunctions.DoorLock Then
                Dim uniqueNo As Integer
                If Settings.SystemType = SystemTypes.TouchScreen128 Then
                  ' On TouchScreen128 the number assumes 4 Digital IO units of 8 channels per
                  ' server. Server index 1, unit 2, channel 3 gives 32 + 16 + 3 + 1 = 52.
                  uniqueNo = index * 4 * 8 + dioIndex * 8 + i + 1
                Else
                  uniqueNo = Settings.GetInterfaceUniqueNo(index, dioIndex, i, IFFunctions.DigitalIO)
                End If

                Dim item As New Editors.ComboItem
                item.Content = channel.Name
                item.Value = uniqueNo
                items.Add(item)
                ' flag records whether the unit's stored door lock number is still offered.
                If Not flag AndAlso indoor.DoorLockChannel = uniqueNo Then
                  flag = True
                End If
              End If
            Next
          Next
        Next

        ' TouchScreen and TouchScreen1Series also offer door lock channels of the controller's
        ' built-in relays and of each configured IO kit.
        If Settings.SystemType = SystemTypes.TouchScreen OrElse Settings.SystemType = SystemTypes.TouchScreen1Series Then
          '20100222 コントローラの内部回路なので条件文から外す。
          For i As Integer = 0 To Settings.ControllerBuildInSetting.IOInterface.Length - 1
            Dim relay As RelayInterface = Settings.ControllerBuildInSetting.IOInterface(i)

            For index As Integer = 0 To relay.Channels.Length - 1
              Dim channel As Channel = relay.Channels(index)
              If channel.IOFunction = IOFunctions.DoorLock Then
                Dim uniqueNo As Integer

                If Settings.SystemType = SystemTypes.TouchScreen0Series Then
                  uniqueNo = Settings.GetInterfaceUniqueNo(0, 0, index, IFFunctions.ControllerIO)
                Else
                  uniqueNo = Settings.GetInterfaceUniqueNo(0, 0, relay.InterfaceNo - 1, IFFunctions.ControllerIO)
                End If

                Dim item As New Editors.ComboItem
                item.Content = channel.Name
                item.Value = uniqueNo
                items.Add(item)
                If Not flag AndAlso indoor.DoorLockChannel = uniqueNo Then
                  flag = True
                End If
              End If
            Next
          Next

          ' Only the first IOKitCount IO kit entries are scanned.
          For i As Integer = 0 To Settings.SystemSetting.IOKitCount - 1
            Dim relay As RelayInterface = Settings.IOKitSettings(i)
            For index As Integer = 0 To relay.Channels.Length - 1
              Dim channel As Channel = relay.Channels(index)
              If channel.IOFunction = IOFunctions.DoorLock Then
                Dim uniqueNo As Integer = Settings.GetInterfaceUniqueNo(i, 0, index, IFFunctions.IOKit)
                Dim item As New Editors.ComboItem
                item.Content = channel.Name
                item.Value = uniqueNo
                items.Add(item)
                If Not flag AndAlso indoor.DoorLockChannel = uniqueNo Then
                  flag = True
                End If
              End If
            Next
          Next
        End If

        ' The collected items are added in this order: server Digital IO, then built-in relays,
        ' then IO kits.
        doorLockChannelItem.Items.AddRange(items.ToArray)
        Me.Sheets(12, row).Editor = doorLockChannelItem

        ' A stored number that is no longer offered, for example after a channel changed function,
        ' is reset to 0.
        If Not flag Then
          Me.Sheets.SetValue(12, row, 0)
        End If

        ' The cell stays editable only for a parent unit whose list has more than one item.
        ChangeDoorLockChannelEnabled(row)
      End If
    End Sub

    ''' <summary>
    ''' [火災警報]のComboItemの設定
    ''' </summary>
    ''' <param name="row">行インデックス</param>
    ''' <remarks></remarks>
    Private Sub ChangeFireAlarmChannelItem(ByVal row As Integer)
      If TypeOf (Me.Sheets.Rows(row).Tag) Is IndoorSetting Then
        Dim indoor As IndoorSetting = DirectCast(Me.Sheets.Rows(row).Tag, IndoorSetting)
        ' Unlike door lock, BACnet also offers the fire alarm channels of its gateway servers.
        Dim targetServers As New List(Of ServerSetting)
        Select Case Settings.SystemType
          Case SystemTypes.TouchScreen
            targetServers.Add(Settings.ControllerSetting)
            If Settings.CountryType <> CountryTypes.Japan Then
              targetServers.AddRange(Settings.IntelligentServerSettings)
            End If
          Case SystemTypes.TouchScreen1Series
            targetServers.Add(Settings.ControllerSetting)
          Case SystemTypes.Compliant, SystemTypes.Compliant0Series, SystemTypes.Compliant1Series
            targetServers.Add(Settings.CompliantSetting)
          Case SystemTypes.TouchScreen128
            If Settings.SystemSetting.IntegrationServer = Permissions.NotAllowed Then
              targetServers.Add(Settings.WebServerSetting)
            Else
              targetServers.AddRange(Settings.GatawayServerSettings)
            End If
          Case SystemTypes.BACnet
            targetServers.AddRange(Settings.GatawayServerSettings)
        End Select

        Dim targetColumn As Column = Me.Sheets.Columns(13)
        Dim fireAlarmChannelItem As Editors.SuperiorComboEditor = Me.Sheets.CloneEditor(targetColumn)
        Dim flag As Boolean = False
        Dim items As New List(Of Editors.ComboItem)

        ' Every server's Digital IO channels set to FireAlarm become items, as for door lock.
        For index As Integer = 0 To targetServers.Count - 1
          Dim setting As ServerSetting = targetServers(index)

          For dioIndex As Integer = 0 To setting.DigitalIOCount - 1
            For i As Integer = 0 To setting.DigitalIOInterface(dioIndex).Channels.Length - 1
              Dim channel As Channel = setting.DigitalIOInterface(dioIndex).Channels(i)
              If channel.IOFunction = IOFunctions.FireAlarm Then
                Dim uniqueNo As Integer
                Select Case Settings.SystemType
                  Case SystemTypes.TouchScreen128, SystemTypes.BACnet
                    ' TouchScreen128 and BACnet use the fixed layout of 4 units by 8 channels;
                    ' other types ask Settings for the unique number.
                    uniqueNo = index * 4 * 8 + dioIndex * 8 + i + 1
                  Case Else
                    uniqueNo = Settings.GetInterfaceUniqueNo(index, dioIndex, i, IFFunctions.DigitalIO)
                End Select


                Dim item As New Editors.ComboItem
                item.Content = channel.Name
                item.Value = uniqueNo
                items.Add(item)
                If Not flag AndAlso indoor.FireAlarmChannel = uniqueNo Then
                  flag = True
                End If
              End If
            Next
          Next

        Next

        Select Case Settings.SystemType
          Case SystemTypes.Compliant, SystemTypes.Compliant0Series, SystemTypes.Compliant1Series
            ' Compliant types add their built-in relays only when ControllerBuiltInIO is neither
            ' NotAllowed nor Allowed.
            If Settings.SystemSetting.ControllerBuiltInIO <> Permissions.NotAllowed AndAlso Settings.SystemSetting.ControllerBuiltInIO <> Permissions.Allowed Then
              For i As Integer = 0 To Settings.CompliantSetting.BuiltInIOInterface.Length - 1
                Dim relay As RelayInterface = Settings.CompliantSetting.BuiltInIOInterface(i)
                For index As Integer = 0 To relay.Channels.Length - 1
                  Dim channel As Channel = relay.Channels(index)
                  If channel.IOFunction = IOFunctions.FireAlarm Then

                    ' Built-in relay channels are numbered after the first 32: relay 1, channel 2
                    ' gives 1 + 32 + 2 + 8 = 43.
                    Dim uniqueNo As Integer = 1 + 32 + index + i * 8

                    Dim item As New Editors.ComboItem
                    item.Content = channel.Name
                    item.Value = uniqueNo
                    items.Add(item)
                    If Not flag AndAlso indoor.FireAlarmChannel = uniqueNo Then
                      flag = True
                    End If
                  End If
                Next
              Next
            End If
          ' TouchScreen and TouchScreen1Series add controller built-in relays and IO kits, as for
          ' door lock.
          Case SystemTypes.TouchScreen, SystemTypes.TouchScreen1Series
            '20100222 コントローラの内部回路なので条件文から外す。
            For i As Integer = 0 To Settings.ControllerBuildInSetting.IOInterface.Length - 1
              Dim relay As RelayInterface = Settings.ControllerBuildInSetting.IOInterface(i)
              For index As Integer = 0 To relay.Channels.Length - 1
                Dim channel As Channel = relay.Channels(index)
                If channel.IOFunction = IOFunctions.FireAlarm Then

                  Dim uniqueNo As Integer
                  If Settings.SystemType = SystemTypes.TouchScreen0Series Then
                    uniqueNo = Settings.GetInterfaceUniqueNo(0, 0, index, IFFunctions.ControllerIO)
                  Else
                    uniqueNo = Settings.GetInterfaceUniqueNo(0, 0, relay.InterfaceNo - 1, IFFunctions.ControllerIO)
                  End If

                  Dim item As New Editors.ComboItem
                  item.Content = channel.Name
                  item.Value = uniqueNo
                  items.Add(item)
                  If Not flag AndAlso indoor.FireAlarmChannel = uniqueNo Then
                    flag = True
                  End If
                End If
              Next
            Next

            For i As Integer = 0 To Settings.SystemSetting.IOKitCount - 1
              Dim relay As RelayInterface = Settings.IOKitSettings(i)
              For index As Integer = 0 To relay.Channels.Length - 1
                Dim channel As Channel = relay.Channels(index)
                If channel.IOFunction = IOFunctions.FireAlarm Then
                  Dim uniqueNo As Integer
                  If Settings.SystemType = SystemTypes.TouchScreen128 Then
                    uniqueNo = (i * 4 + i) * 8 + index + 1
                  Else
                    uniqueNo = Settings.GetInterfaceUniqueNo(i, 0, index, IFFunctions.IOKit)
                  End If

                  Dim item As New Editors.ComboItem
                  item.Content = channel.Name
                  item.Value = uniqueNo
                  items.Add(item)
                  If Not flag AndAlso indoor.FireAlarmChannel = uniqueNo Then
                    flag = True
                  End If
                End If
              Next
            Next
        End Select


        ' The combined items replace the cell's editor through the cloned column-13 editor.
        fireAlarmChannelItem.Items.AddRange(items.ToArray)
        Me.Sheets(13, row).Editor = fireAlarmChannelItem

        ' A fire alarm number no longer offered is reset to 0, and the cell is then enabled or
        ' locked by parent status and item count.
        If Not flag Then
          Me.Sheets.SetValue(13, row, 0)
        End If

        ChangeFireAlarmChannelEnabled(row)
      End If
    End Sub

    ''' <summary>
    ''' 入出力機能のComboItemの設定
    ''' </summary>
    ''' <param name="row">行インデックス</param>
    ''' <param name="column">列機能</param>
    ''' <param name="targetIO">対象のIO機能</param>
    ''' <remarks></remarks>
    Private Sub ChangeCommonChannelItem(ByVal row As Integer, ByVal column As IndoorSettingColumns, ByVal targetIO As IOFunctions)
      ' GetRowTag yields Nothing for rows without an IndoorSetting, and those rows are skipped.
      Dim setting As IndoorSetting = Me.GetRowTag(Of IndoorSetting)(row)
      If setting Is Nothing Then
        Exit Sub
      End If

      ' The items are built for the given column and IO function, and the unit's current channel
      ' value is passed in so it can be matched.
      ChangeChannelComboItems(row, CInt(column), targetIO, setting.GetChannelValue(targetIO))

      ChangeCommonChannelEnabled(row, column)
    End Sub

#Region "団名"
    ''' <summary>
    ''' 団名のComboItemの設定
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub ChangeZoneNameItem()
      ' All three zone-name columns are rebuilt without a renumbering map, so units whose number
      ' no longer exists are reset to 0.
      ChangeZoneNameItem(ZoneNameItems.Floor, Nothing)
      ChangeZoneNameItem(ZoneNameItems.Area, Nothing)
      ChangeZoneNameItem(ZoneNameItems.Tenant, Nothing)
    End Sub

    ''' <summary>
    ''' 団名のComboItemの設定
    ''' </summary>
    ''' <param name="zone">設定を行う団名タイプ</param>
    ''' <param name="changeNoList">変更前の番号と変更後の番号の対応</param>
    ''' <remarks></remarks>
    Public Sub ChangeZoneNameItem(ByVal zone As ZoneNameItems, ByVal changeNoList As Dictionary(Of Integer, Integer))
      ' MonthlyReportTenant has no column in this grid and is ignored.
      If zone <> ZoneNameItems.MonthlyReportTenant Then
        Dim column As Column
        Dim name As ZoneNameCollection

        ' Column mapping: floor is column 9, tenant (the Case Else) is column 10, and area is
        ' column 11.
        Select Case zone
          Case ZoneNameItems.Floor
            column = Me.Sheets.Columns(9)
            name = Me.Settings.ZoneNameSetting.FloorNames
          Case ZoneNameItems.Area
            column = Me.Sheets.Columns(11)
            name = Me.Settings.ZoneNameSetting.AreaNames
          Case Else '課所
            column = Me.Sheets.Columns(10)
            name = Me.Settings.ZoneNameSetting.TenantNames
        End Select

        ' One cloned editor is built per zone type and shared by every row's cell in that column.
        Dim zoneNameItem As Editors.SuperiorComboEditor = Me.Sheets.CloneEditor(column)

        For Each zoneName As ZoneNameEntity In name
          ' Only names marked for list display become items.
          If zoneName.ListDisplayValidity = ListDisplays.Display Then
            Dim item As New Editors.ComboItem
            item.Content = zoneName.Name
            item.Value = zoneName.No
            zoneNameItem.Items.Add(item)
          End If
        Next

        ' Without a map, a unit keeps its number only if the name collection still has that entry;
        ' otherwise it becomes 0.
        If changeNoList Is Nothing Then
          For Each setting As IndoorSetting In Me.Settings.ZoneSetting.GetIndoorList
            Select Case zone
              Case ZoneNameItems.Floor
                If name.GetEntity(setting.FloorNo) Is Nothing Then
                  setting.FloorNo = 0
                End If
              Case ZoneNameItems.Area
                If name.GetEntity(setting.AreaNo) Is Nothing Then
                  setting.AreaNo = 0
                End If
              Case Else '課所
                If name.GetEntity(setting.TenantNo) Is Nothing Then
                  setting.TenantNo = 0
                End If
            End Select
          Next
        Else
          ' With a map, numbers are translated from old to new; for example, {3→2, 5→3} turns
          ' FloorNo 5 into 3. Any number missing from the map becomes 0.
          For Each setting As IndoorSetting In Me.Settings.ZoneSetting.GetIndoorList
            Select Case zone
              Case ZoneNameItems.Floor
                If changeNoList.ContainsKey(setting.FloorNo) Then
                  setting.FloorNo = changeNoList(setting.FloorNo)
                Else
                  setting.FloorNo = 0
                End If
              Case ZoneNameItems.Area
                If changeNoList.ContainsKey(setting.AreaNo) Then
                  setting.AreaNo = changeNoList(setting.AreaNo)
                Else
                  setting.AreaNo = 0
                End If
              Case Else '課所
                If changeNoList.ContainsKey(setting.TenantNo) Then
                  setting.TenantNo = changeNoList(setting.TenantNo)
                Else
                  setting.TenantNo = 0
                End If
            End Select
          Next
        End If

        ' Every row's Tag is cast directly, so all rows must hold IndoorSettings. Each cell gets
        ' the shared editor and the unit's number.
        For index As Integer = 0 To Me.Sheets.Rows.Count - 1
          Dim indoor As IndoorSetting = DirectCast(Me.Sheets.Rows(index).Tag, IndoorSetting)
          Dim columnIndex As Integer
          Select Case zone
            Case ZoneNameItems.Floor
              columnIndex = indoor.FloorNo
            Case ZoneNameItems.Area
              columnIndex = indoor.AreaNo
            Case Else
              columnIndex = indoor.TenantNo
          End Select
          Me.Sheets(column.Index, index).Editor = zoneNameItem
          ' The cell is first enabled only when the list has more than one item; the per-type
          ' enabler below then also requires the unit to be a parent.
          Me.Sheets(column.Index, index).Enabled = zoneNameItem.Items.Count > 1
          Me.Sheets.SetValue(column.Index, index, columnIndex)
          Select Case zone
            Case ZoneNameItems.Floor
              ChangeFloorEnabled(index)
            Case ZoneNameItems.Area
              ChangeAreaEnabled(index)
            Case Else
              ChangeTenantEnabled(index)
          End Select
        Next
      End If
    End Sub
#End Region

    ''' <summary>
    ''' 室内機設定シートの表示項目を非表示にします。
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub ChangeIndoorHidden()
      Try
        BeginOperation()

        ' Columns 14–18 (the input and output channels) are hidden by default; only
        ' TouchScreen0Series shows them again below.
        Me.Sheets.Columns(14).Hidden = True
        Me.Sheets.Columns(15).Hidden = True
        Me.Sheets.Columns(16).Hidden = True
        Me.Sheets.Columns(17).Hidden = True
        Me.Sheets.Columns(18).Hidden = True
        Select Case Settings.SystemType
          ' TouchScreen128 hides the zone-name and general-purpose columns and shows the ModelID
          ' column 5.
          Case SystemTypes.TouchScreen128 '12系
            Me.Sheets.Columns(9).Hidden = True
            Me.Sheets.Columns(10).Hidden = True
            Me.Sheets.Columns(11).Hidden = True
            Me.Sheets.Columns(21).Hidden = True
            Me.Sheets.Columns(22).Hidden = True
            Me.Sheets.Columns(5).Hidden = False
          ' BACnet hides Server, the zone names, door lock, fire alarm, power meter and general
          ' purpose, and disables the serial column. With a CommonController, column 1 is hidden
          ' as well, which Copy takes into account.
          Case SystemTypes.BACnet
            Me.Sheets.Columns(0).Hidden = True
            Me.Sheets.Columns(9).Hidden = True
            Me.Sheets.Columns(10).Hidden = True
            Me.Sheets.Columns(11).Hidden = True
            Me.Sheets.Columns(13).Hidden = True
            Me.Sheets.Columns(12).Hidden = True
            Me.Sheets.Columns(19).Hidden = True
            Me.Sheets.Columns(21).Hidden = True
            Me.Sheets.Columns(22).Hidden = True
            Me.Sheets.Columns(24).Enabled = False
            If Me.Settings.ServerType = ServerTypes.CommonController Then
              Me.Sheets.Columns(1).Hidden = True
            End If
          ' MultiRemote hides the same columns as BACnet, except that column 1 stays visible.
          Case SystemTypes.MultiRemote
            Me.Sheets.Columns(0).Hidden = True
            Me.Sheets.Columns(9).Hidden = True
            Me.Sheets.Columns(10).Hidden = True
            Me.Sheets.Columns(11).Hidden = True
            Me.Sheets.Columns(13).Hidden = True
            Me.Sheets.Columns(12).Hidden = True
            Me.Sheets.Columns(19).Hidden = True
            Me.Sheets.Columns(21).Hidden = True
            Me.Sheets.Columns(22).Hidden = True
            Me.Sheets.Columns(24).Enabled = False
          Case SystemTypes.TouchScreen1Series
            Me.Sheets.Columns(0).Hidden = True
          ' TouchScreen0Series is the only type that shows the five input/output channel columns.
          Case SystemTypes.TouchScreen0Series
            Me.Sheets.Columns(0).Hidden = True
            Me.Sheets.Columns(14).Hidden = False
            Me.Sheets.Columns(15).Hidden = False
            Me.Sheets.Columns(16).Hidden = False
            Me.Sheets.Columns(17).Hidden = False
            Me.Sheets.Columns(18).Hidden = False
          ' All other types only hide the Server column.
          Case Else
            Me.Sheets.Columns(0).Hidden = True
        End Select

      Finally
        EndOperation()
      End Try
    End Sub
#End Region

#Region "列ヘッダーグループ名の設定"
    ''' <summary>
    ''' 列ヘッダーグループ名の設定
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub ChangeColumnHeaderGroupName()

      ' Nothing changes unless the system default asks for a group header.
      If GetSystemDefault.DisplayGroupNameHeader Then

        Try
          BeginOperation()
          ' The header gets two rows: the top row holds group captions, and the second holds
          ' column captions.
          Me.Sheets.ColumnHeaders.MaxRows = 2

          For index As Integer = 0 To Me.Sheets.Columns.Count - 1
            ' Columns 9 and 10 share a group: their captions move to the second row, their top
            ' cells are merged, and message 2010 becomes the group caption.
            If index = 9 Then
              '課所と共に団の列
              Me.Sheets.ColumnHeaders(9, 1).Caption = Me.Sheets.ColumnHeaders(9, 0).Caption
              Me.Sheets.ColumnHeaders(10, 1).Caption = Me.Sheets.ColumnHeaders(10, 0).Caption
              Me.Sheets.ColumnHeaders.Merge(New Range(9, 0, 10, 0))
              Me.Sheets.ColumnHeaders(9, 0).Caption = Me.Sheets.MessageManager.GetMessage(2010)

              ' Advancing the loop variable here skips column 10, which was handled together with
              ' 9: the loop visits 8, 9, then 11.
              index += 1
            Else
              ' Every other column merges its two header cells, so its single caption spans both
              ' rows.
              Me.Sheets.ColumnHeaders.Merge(New Range(index, 0, index, 1))
            End If
          Next

          ' The corner header is merged over both rows to match.
          Me.Sheets.CornerHeaders.Merge(New Range(0, 0, 0, 1))
        Finally
          EndOperation()
        End Try
      End If

    End Sub
#End Region

#Region "セルの有効無効処理"
    ''' <summary>
    ''' 対象行のセルの使用状況を切換えます。
    ''' </summary>
    ''' <param name="row">行インデックス</param>
    ''' <remarks></remarks>
    Public Sub ChangeCellEnabled(ByVal row As Integer)
      ' Rechecks every per-row enable rule; renumbering calls it because parent status and item
      ' counts may have changed.
      ChangeCentralAddressEnabled(row)
      ChangeFloorEnabled(row)
      ChangeTenantEnabled(row)
      ChangeAreaEnabled(row)
      ChangeDoorLockChannelEnabled(row)
      ChangeFireAlarmChannelEnabled(row)
      ChangePowerMeterChannelEnabled(row)
      ChangeLocalSerialNoEnabled(row)
      ChangeCommonChannelEnabled(row, IndoorSettingColumns.InputStopChannel)
      ChangeCommonChannelEnabled(row, IndoorSettingColumns.InputOperationChannel)
      ChangeCommonChannelEnabled(row, IndoorSettingColumns.OutputAlarmChannel)
      ChangeCommonChannelEnabled(row, IndoorSettingColumns.OutputOperationChannel)
      ChangeCommonChannelEnabled(row, IndoorSettingColumns.OutputRefrigerantLeakChannel)
    End Sub

    ''' <summary>
    ''' 中央アドレスの有効無効の制御を行います。
    ''' </summary>
    ''' <param name="row">行インデックス</param>
    ''' <remarks></remarks>
    Private Sub ChangeCentralAddressEnabled(ByVal row As Integer)
      ' Only parents can edit the central address; children get the parent's value through
      ' ChangeChildrenValue.
      If TypeOf (Me.Sheets.Rows(row).Tag) Is IndoorSetting Then
        If DirectCast(Me.Sheets.Rows(row).Tag, IndoorSetting).IsParent Then
          Me.Sheets(2, row).Enabled = True
        Else
          Me.Sheets(2, row).Enabled = False
        End If
      End If
    End Sub

    ''' <summary>対象行のフロアの有効無効制御を行います。</summary>
    ''' <param name="row">行インデックス</param>
    ''' <remarks></remarks>
    Private Sub ChangeFloorEnabled(ByVal row As Integer)
      If TypeOf (Me.Sheets.Rows(row).Tag) Is IndoorSetting Then
        Dim indoor As IndoorSetting = DirectCast(Me.Sheets.Rows(row).Tag, IndoorSetting)
        ' The cell editor is cast directly to a combo editor, so this must run after
        ' ChangeZoneNameItem has given the cell its editor.
        Dim zoneName As Editors.SuperiorComboEditor = DirectCast(Me.Sheets(9, row).Editor, Editors.SuperiorComboEditor)
        ' The zone-name and channel enablers all share one rule: the cell is editable only for a
        ' parent unit whose list has more than one item.
        If indoor.IsParent AndAlso zoneName.Items.Count > 1 Then
          Me.Sheets(9, row).Enabled = True
        Else
          Me.Sheets(9, row).Enabled = False
        End If
      End If
    End Sub

    ''' <summary>対象行の課所の有効無効制御を行います。</summary>
    ''' <param name="row">行インデックス</param>
    ''' <remarks></remarks>
    Private Sub ChangeTenantEnabled(ByVal row As Integer)
      If TypeOf (Me.Sheets.Rows(row).Tag) Is IndoorSetting Then
        Dim indoor As IndoorSetting = DirectCast(Me.Sheets.Rows(row).Tag, IndoorSetting)
        Dim zoneName As Editors.SuperiorComboEditor = DirectCast(Me.Sheets(10, row).Editor, Editors.SuperiorComboEditor)
        If indoor.IsParent AndAlso zoneName.Items.Count > 1 Then
          Me.Sheets(10, row).Enabled = True
        Else
          Me.Sheets(10, row).Enabled = False
        End If
      End If
    End Sub

    ''' <summary>対象行の区域の有効無効制御を行います。</summary>
    ''' <param name="row">行インデックス</param>
    ''' <remarks></remarks>
    Private Sub ChangeAreaEnabled(ByVal row As Integer)
      If TypeOf (Me.Sheets.Rows(row).Tag) Is IndoorSetting Then
        Dim indoor As IndoorSetting = DirectCast(Me.Sheets.Rows(row).Tag, IndoorSetting)
        Dim zoneName As Editors.SuperiorComboEditor = DirectCast(Me.Sheets(11, row).Editor, Editors.SuperiorComboEditor)
        If indoor.IsParent AndAlso zoneName.Items.Count > 1 Then
          Me.Sheets(11, row).Enabled = True
        Else
          Me.Sheets(11, row).Enabled = False
        End If
      End If
    End Sub

    ''' <summary>対象行の[ドアロック]の有効無効制御を行います。</summary>
    ''' <param name="row">行インデックス</param>
    ''' <remarks></remarks>
    Private Sub ChangeDoorLockChannelEnabled(ByVal row As Integer)
      If TypeOf (Me.Sheets.Rows(row).Tag) Is IndoorSetting Then
        Dim indoor As IndoorSetting = DirectCast(Me.Sheets.Rows(row).Tag, IndoorSetting)
        Dim zoneName As Editors.SuperiorComboEditor = DirectCast(Me.Sheets(12, row).Editor, Editors.SuperiorComboEditor)
        If indoor.IsParent AndAlso zoneName.Items.Count > 1 Then
          Me.Sheets(12, row).Enabled = True
        Else
          Me.Sheets(12, row).Enabled = False
        End If
      End If
    End Sub

    ''' <summary>対象行の[火災警報]の有効無効制御を行います。</summary>
    ''' <param name="row">行インデックス</param>
    ''' <remarks></remarks>
    Private Sub ChangeFireAlarmChannelEnabled(ByVal row As Integer)
      If TypeOf (Me.Sheets.Rows(row).Tag) Is IndoorSetting Then
        Dim indoor As IndoorSetting = DirectCast(Me.Sheets.Rows(row).Tag, IndoorSetting)
        Dim zoneName As Editors.SuperiorComboEditor = DirectCast(Me.Sheets(13, row).Editor, Editors.SuperiorComboEditor)
        If indoor.IsParent AndAlso zoneName.Items.Count > 1 Then
          Me.Sheets(13, row).Enabled = True
        Else
          Me.Sheets(13, row).Enabled = False
        End If
      End If
    End Sub

    ''' <summary>対象行の[電力量計]の有効無効制御を行います。</summary>
    ''' <param name="row">行インデックス</param>
    ''' <remarks></remarks>
    Private Sub ChangePowerMeterChannelEnabled(ByVal row As Integer)
      If TypeOf (Me.Sheets.Rows(row).Tag) Is IndoorSetting Then
        Dim indoor As IndoorSetting = DirectCast(Me.Sheets.Rows(row).Tag, IndoorSetting)
        Dim zoneName As Editors.SuperiorComboEditor = DirectCast(Me.Sheets(19, row).Editor, Editors.SuperiorComboEditor)
        If indoor.IsParent AndAlso zoneName.Items.Count > 1 Then
          Me.Sheets(19, row).Enabled = True
        Else
          Me.Sheets(19, row).Enabled = False
        End If
      End If
    End Sub

    ''' <summary>対象行のローカルシリアルの有効無効制御を行います。</summary>
    ''' <param name="row">行インデックス</param>
    ''' <remarks></remarks>
    Private Sub ChangeLocalSerialNoEnabled(ByVal row As Integer)
      ' BACnet and MultiRemote are skipped here, because ChangeIndoorHidden disables their whole
      ' serial column.
      If Settings.SystemType <> SystemTypes.BACnet AndAlso Settings.SystemType <> SystemTypes.MultiRemote AndAlso TypeOf (Me.Sheets.Rows(row).Tag) Is IndoorSetting Then
        If DirectCast(Me.Sheets.Rows(row).Tag, IndoorSetting).IsParent Then
          Me.Sheets(24, row).Enabled = True
        Else
          Me.Sheets(24, row).Enabled = False
        End If
      End If

    End Sub


    ''' <summary>対象行の対象IO機能の有効無効制御を行います。</summary>
    ''' <param name="row">行インデックス</param>
    ''' <param name="column">列機能</param>
    ''' <remarks></remarks>
    Private Sub ChangeCommonChannelEnabled(ByVal row As Integer, ByVal column As IndoorSettingColumns)
      ' The same parent-and-more-than-one-item rule, applied to the column given by the
      ' IndoorSettingColumns value.
      Dim setting As IndoorSetting = Me.GetRowTag(Of IndoorSetting)(row)
      If setting Is Nothing Then
        Exit Sub
      End If

      Dim sheetItem As Editors.SuperiorComboEditor = DirectCast(Me.Sheets(CInt(column), row).Editor, Editors.SuperiorComboEditor)
      If setting.IsParent AndAlso sheetItem.Items.Count > 1 Then
        Me.Sheets(CInt(column), row).Enabled = True
      Else
        Me.Sheets(CInt(column), row).Enabled = False
      End If
    End Sub

#End Region

#Region "先頭行のみ室外機選択を可能にする"
    ''' <summary>
    ''' 室外機設定シートの行のみを選択可能にする
    ''' </summary>
    ''' <param name="row">行インデックス</param>
    ''' <remarks></remarks>
    Public Sub ChangeOutdoorItem(ByVal row As Integer)
      ' Reentrant is switched on again in the Finally, which also runs on the early Exit Sub.
      Try
        If Not TypeOf (Me.Sheets.Rows(row).Tag) Is IndoorSetting Then
          Exit Sub
        End If
        Dim indoor As IndoorSetting = DirectCast(Me.Sheets.Rows(row).Tag, IndoorSetting)
        Dim server As New ServerSetting
        Select Case Settings.SystemType
          Case SystemTypes.TouchScreen
            server = Settings.IntelligentServerSettings(indoor.Server - 1)
          Case SystemTypes.TouchScreen1Series, SystemTypes.TouchScreen0Series
            server = Settings.ControllerSetting
          Case SystemTypes.Compliant, SystemTypes.Compliant0Series, SystemTypes.Compliant1Series
            server = Settings.CompliantSetting
          Case SystemTypes.TouchScreen128
            server = Settings.WebServerSetting
            If Settings.SystemSetting.GatewayCount > 0 Then
              server = Settings.ServerSettings(indoor.Server)
            End If
        End Select

        '20100226 機能改善対応
        Dim targetColumn As Column = Me.Sheets.Columns(23)
        ' The outdoor editor is cloned from column 23's editor.
        Dim outdoorItem As Editors.SuperiorComboEditor = Me.Sheets.CloneEditor(targetColumn)
        '20100319 室外機のシリアルがどのサーバーから選択したかにより異なるサーバーのもの
        '         表示されない不具合を修正
        For index As Integer = 0 To Settings.OutdoorSettings.Count - 1
          ' An outdoor unit is offered only when its server, interface and line address match the
          ' indoor unit and its ModelNo is 1. It is listed by its local serial.
          If Settings.OutdoorSettings(index).Server = indoor.Server Then
            If Settings.OutdoorSettings(index).InterfaceNo = indoor.InterfaceNo AndAlso Settings.OutdoorSettings(index).LineAddress = indoor.LineAddress Then
              If Settings.OutdoorSettings(index).ModelNo = 1 Then
                Dim item As New Editors.ComboItem
                item.Content = Settings.OutdoorSettings(index).LocalSerialNo
                item.Value = Settings.OutdoorSettings(index).LocalSerialNo
                outdoorItem.Items.Add(item)
              End If
            End If
          End If
        Next

        ' Custom and generic units get one extra item. Compliant types ask a CustomSheets, created
        ' without a grid or zone, for the model type's number; other types list the unit's own
        ' OutdoorUnitNo.
        If indoor.IsCustom OrElse indoor.IsGeneric Then
          '20100727 Monthly4000を考慮して
          Select Case Settings.SystemType
            Case SystemTypes.Compliant, SystemTypes.Compliant0Series,
                 SystemTypes.Compliant1Series, SystemTypes.Compliant
              Dim customSheets As New CustomSheets(Nothing, Me.Settings, Nothing)
              Dim item As New Editors.ComboItem
              item.Content = customSheets.GetCustomOutdoorNo(indoor.ModelType)
              item.Value = customSheets.GetCustomOutdoorNo(indoor.ModelType)
              outdoorItem.Items.Add(item)
            Case Else
              Dim item As New Editors.ComboItem
              item.Content = indoor.OutdoorUnitNo
              item.Value = indoor.OutdoorUnitNo
              outdoorItem.Items.Add(item)
          End Select

        End If

        ' The editor is replaced and the stored outdoor number written with Reentrant switched
        ' off.
        Me.Sheets.Reentrant = False
        Me.Sheets(23, row).Editor = outdoorItem
        Me.Sheets.SetValue(23, row, indoor.OutdoorUnitNo)

      Finally
        Me.Sheets.Reentrant = True
      End Try
    End Sub
#End Region

#Region "子系統(親設定のみ)の場合にシートの値を強制的に親と同じにする"

    ''' <summary>
    ''' 子系統(親設定のみ)の場合にシートの値を強制的に親と同じにする
    ''' </summary>
    ''' <param name="setting">親設定</param>
    ''' <remarks></remarks>
    Public Sub ChangeChildrenValue(ByVal setting As IndoorSetting)

      ' Collects every unit changed here so that only their rows are rewritten afterwards.
      Dim indoors As New List(Of IndoorSetting)
      For Each indoor As IndoorSetting In Settings.ZoneSetting.GetIndoorList
        If setting.Server = indoor.Server Then
          ' When the given unit is a parent, every child on the same server that points to its
          ' ModelID takes the parent's zone names, central address and channel numbers. BACnet
          ' children get a fresh control link.
          If setting.IsParent AndAlso setting.ModelID = indoor.ParentID Then

            indoor.FloorNo = setting.FloorNo
            indoor.TenantNo = setting.TenantNo
            indoor.AreaNo = setting.AreaNo
            indoor.CentralAddress = setting.CentralAddress
            indoor.DoorLockChannel = setting.DoorLockChannel
            indoor.FireAlarmChannel = setting.FireAlarmChannel
            indoor.PowerMeterChannel = setting.PowerMeterChannel
            indoor.InputStopChannel = setting.InputStopChannel
            indoor.InputOperationChannel = setting.InputOperationChannel
            indoor.OutputAlarmChannel = setting.OutputAlarmChannel
            indoor.OutputOperationChannel = setting.OutputOperationChannel
            indoor.OutputRefrigerantLeakChannel = setting.OutputRefrigerantLeakChannel
            ' The serial is copied for every non-BACnet type, and for BACnet only with the server
            ' types listed.
            If (Settings.SystemType <> SystemTypes.BACnet OrElse
                Settings.ServerType = ServerTypes.WebServer OrElse
                Settings.ServerType = ServerTypes.CTServer OrElse
                Settings.ServerType = ServerTypes.MonitorServer OrElse
                Settings.ServerType = ServerTypes.CommonController OrElse
                Settings.ServerType = ServerTypes.CTDatabase) Then
              indoor.LocalSerialNo = setting.LocalSerialNo
            End If
            If Settings.SystemType = SystemTypes.BACnet Then
              indoor.ControlLink = New ControlIndoorSetting
            End If
            indoors.Add(indoor)
          ElseIf Not setting.IsParent AndAlso setting.ParentID = indoor.ModelID Then
            setting.FloorNo = indoor.FloorNo
            setting.TenantNo = indoor.TenantNo
            setting.AreaNo = indoor.AreaNo
            setting.CentralAddress = indoor.CentralAddress
            setting.DoorLockChannel = indoor.DoorLockChannel
            setting.FireAlarmChannel = indoor.FireAlarmChannel
            setting.PowerMeterChannel = indoor.PowerMeterChannel
            setting.InputStopChannel = indoor.InputStopChannel
            setting.InputOperationChannel = indoor.InputOperationChannel
            setting.OutputAlarmChannel = indoor.OutputAlarmChannel
            setting.OutputOperationChannel = indoor.OutputOperationChannel
            setting.OutputRefrigerantLeakChannel = indoor.OutputRefrigerantLeakChannel
            If (Settings.SystemType <> SystemTypes.BACnet OrElse
                Settings.ServerType = ServerTypes.WebServer OrElse
                Settings.ServerType = ServerTypes.CTServer OrElse
                Settings.ServerType = ServerTypes.MonitorServer OrElse
                Settings.ServerType = ServerTypes.CommonController OrElse
                Settings.ServerType = ServerTypes.CTDatabase) Then
              setting.LocalSerialNo = indoor.LocalSerialNo
            End If
            If Settings.SystemType = SystemTypes.BACnet Then
              setting.ControlLink = New ControlIndoorSetting
            End If
            indoors.Add(setting)
            Exit For
          End If
        End If

      Next

      ' Each changed unit's row is found by object identity, and its cells are rewritten with
      ' Reentrant switched off.
      For Each indoor As IndoorSetting In indoors

        For row As Integer = 0 To Me.Sheets.Rows.Count - 1
          If indoor Is Me.Sheets.Rows(row).Tag Then
            Try
              Me.Sheets.Reentrant = False
              Me.Sheets.SetValue(2, row, indoor.CentralAddress)
              Me.Sheets.SetValue(9, row, indoor.FloorNo)
              Me.Sheets.SetValue(10, row, indoor.TenantNo)
              Me.Sheets.SetValue(11, row, indoor.AreaNo)
              Me.Sheets.SetValue(12, row, indoor.DoorLockChannel)
              Me.Sheets.SetValue(13, row, indoor.FireAlarmChannel)
              Me.Sheets.SetValue(19, row, indoor.PowerMeterChannel)
              Me.Sheets.SetValue(14, row, indoor.InputStopChannel)
              Me.Sheets.SetValue(15, row, indoor.InputOperationChannel)
              Me.Sheets.SetValue(16, row, indoor.OutputAlarmChannel)
              Me.Sheets.SetValue(17, row, indoor.OutputOperationChannel)
              Me.Sheets.SetValue(18, row, indoor.OutputRefrigerantLeakChannel)
              Me.Sheets.SetValue(24, row, indoor.LocalSerialNo)
            Finally
              Me.Sheets.Reentrant = True
            End Try
          End If
        Next
      Next

    End Sub
#End Region

#Region "editorに入らない場合の範囲設定"

    ''' <summary>
    ''' editorに入らない場合の範囲設定
    ''' </summary>
    ''' <param name="rowIndex">行インデックス</param>
    ''' <remarks></remarks>
    Public Sub ChangeInputRange(ByVal rowIndex As Integer)
      ' TouchScreen128 sets no line-address limits here.
      If Settings.SystemType <> SystemTypes.TouchScreen128 Then
        Dim indoor As IndoorSetting = DirectCast(Me.Sheets.Rows(rowIndex).Tag, IndoorSetting)
        Dim min As Integer = 0
        Dim max As Integer = 0

        ' The ranges are checked in order, so the first match wins: multi 1–28, custom 1–30,
        ' Digital IO 1 only, generic 31 only, otherwise 0–32.
        If indoor.IsMulti Then
          min = MultiLineAddressMinimum
          max = MultiLineAddressMaximum
        ElseIf indoor.IsCustom Then
          min = CustomLineAddressMinimum
          max = CustomLineAddressMaximum
        ElseIf indoor.ModelType = ModelTypes.DigitalIO Then
          min = 1
          max = 1
        ElseIf indoor.IsGeneric Then
          min = 31
          max = 31
        Else
          min = LineAddressMinimum
          max = LineAddressMaximum
        End If

        Me.SetMinValue(3, rowIndex, New Decimal(min))
        Me.SetMaxValue(3, rowIndex, New Decimal(max))

        ' A range with a single value, such as Digital IO or generic, locks the cell.
        Dim editable As Boolean = min <> max
        Me.Sheets(3, rowIndex).Enabled = editable
        ' Fixed ranges are always enforced. In editable ranges a 0 is left as it is: a custom unit
        ' at 0 stays 0, a generic unit at 0 becomes 31, and a standard unit at 40 becomes 32.
        If Not editable OrElse indoor.LineAddress <> 0 Then
          If indoor.LineAddress > max Then
            Me.Sheets.SetValue(3, rowIndex, max)
          ElseIf indoor.LineAddress < min Then
            Me.Sheets.SetValue(3, rowIndex, min)
          End If
        End If
      End If
    End Sub

#End Region

#Region "室内機区別"

    ''' <summary>
    ''' ModelIDを設定する
    ''' </summary>
    ''' <param name="setting">室内機設定</param>
    ''' <remarks></remarks>
    Private Sub SetModelI(ByVal setting As IndoorSetting)
      ' Takes the smallest ID from 1 to 2048 not used by another unit; with IDs {1, 2, 4} in use
      ' it picks 3. If all are taken, the ID is left unchanged.
      For i As Integer = 1 To 2048
        Dim flag As Boolean = False

        For Each indoor As IndoorSetting In Settings.ZoneSetting.GetIndoorList
          If indoor IsNot setting AndAlso i = indoor.ModelID Then
            flag = True
            Exit For
          End If
        Next

        If Not flag Then
          setting.ModelID = i
          Exit For
        End If
      Next
    End Sub

    ''' <summary>
    ''' ModelIDを番号付けします。
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub NumberingModelID()
      If _isRun Then
        '実行中はここでListを作るのは無駄なので読み飛ばす。
        Exit Sub
      End If

      Try
        BeginOperation()

        '20100319 多次元配列をプロパティグリッドに対応するためのListに変化
        Dim indoors As List(Of IndoorSetting) = Me.Settings.ZoneSetting.GetIndoorList
        Dim sortedIndoors As New List(Of IndoorSetting)

        ' TouchScreen128 orders units by server 1 to 8 and puts server 0 last, keeping list order
        ' inside each server; servers [2,0,1,2] give [1,2,2,0].
        If Me.Settings.SystemType = SystemTypes.TouchScreen128 Then
          'すべての屋内機をServer系統の小さい順（Server系統が異なる場合）に並べる
          '上記以外は行順に並ぶ

          Dim groupByServer As New Dictionary(Of Integer, List(Of IndoorSetting))

          For Each indoor As IndoorSetting In indoors
            If groupByServer.ContainsKey(indoor.Server) Then
              groupByServer(indoor.Server).Add(indoor)
            Else
              Dim list As New List(Of IndoorSetting)
              list.Add(indoor)
              groupByServer.Add(indoor.Server, list)
            End If
          Next

          For i As Integer = 1 To 8
            If groupByServer.ContainsKey(i) Then
              sortedIndoors.AddRange(groupByServer(i))
            End If
          Next
          If groupByServer.ContainsKey(0) Then
            sortedIndoors.AddRange(groupByServer(0))
          End If
        Else
          For Each indoor As IndoorSetting In indoors
            sortedIndoors.Add(indoor)
          Next
        End If

        ' Only non-parent units can have their ParentID relinked below.
        Dim parentID As New List(Of IndoorSetting)
        For Each indoor As IndoorSetting In sortedIndoors
          If Not indoor.IsParent Then
            parentID.Add(indoor)
          End If
        Next

        ' Each unit's new ModelID is its position + 1. Children pointing to its old ID are
        ' relinked first; for example, an old ID 5 at position 2 turns ParentID 5 into 3.
        For index As Integer = 0 To sortedIndoors.Count - 1
          Dim indoor As IndoorSetting = sortedIndoors(index)
          If indoor.ModelID <> 0 Then
            Dim count As Integer = 0
            For i As Integer = 0 To parentID.Count - 1
              ' The loop bound is fixed at the start and each removal shifts later entries left;
              ' count compensates. With [a,b,c], after b is removed at i = 1, i = 2 reads c.
              Dim parentIndoor As IndoorSetting = parentID(i - count)
              If indoor.ModelID = parentIndoor.ParentID Then
                If indoor.Server = parentIndoor.Server Then
                  ' A child of a custom or generic unit is detached (ParentID 0, serial 0) instead
                  ' of relinked, and a child on another server is detached too.
                  If indoor.IsCustom OrElse indoor.IsGeneric Then
                    parentIndoor.ParentID = 0
                    parentIndoor.LocalSerialNo = 0
                  Else
                    parentIndoor.ParentID = index + 1
                  End If
                  ' A relinked child leaves the list, so a later unit whose old ID equals the new
                  ' value can't claim it again.
                  parentID.Remove(parentIndoor)
                  count += 1
                Else
                  parentIndoor.ParentID = 0
                  parentID.Remove(parentIndoor)
                  count += 1
                End If
              End If
            Next

          End If
          indoor.ModelID = index + 1
        Next

        ' Row headers show the new ModelID, and the ModelID, ParentID and serial columns are
        ' rewritten with Reentrant off. Reentrant is switched back on after the loop, not in a
        ' Finally.
        Me.Sheets.Reentrant = False
        For index As Integer = 0 To Me.Sheets.Rows.Count - 1
          Dim indoor As IndoorSetting = DirectCast(Me.Sheets.Rows(index).Tag, IndoorSetting)
          Me.Sheets.RowHeaders(0, index).Caption = indoor.ModelID.ToString
          Me.Sheets.SetValue(5, index, indoor.ModelID)
          Me.Sheets.SetValue(6, index, indoor.ParentID)
          Me.Sheets.SetValue(24, index, indoor.LocalSerialNo)
          ChangeCellEnabled(index)
        Next

        Me.Sheets.Reentrant = True

      Finally
        If Not _isRun Then
          EndOperation()
        End If
      End Try
    End Sub
#End Region

#Region "シリアル番号設定"
    ''' <summary>
    ''' ローカルシリアル番号の設定
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub NumberingSerialNo()
      If _isRun Then
        '実行中はこれ以降の処理は行わない
        Exit Sub
      End If

      ' Serials are counted per server in zone list order, for parents and children alike: servers
      ' [1,1,2,1] get 1, 2, 1, 3.
      Dim interfaceSerialNo As New Dictionary(Of Integer, Integer)
      For Each setting As IndoorSetting In Me.Settings.ZoneSetting.GetIndoorList
        If interfaceSerialNo.ContainsKey(setting.Server) Then
          interfaceSerialNo(setting.Server) += 1
        Else
          interfaceSerialNo.Add(setting.Server, 1)
        End If

        setting.LocalSerialNo = interfaceSerialNo(setting.Server)
      Next

      Me.Sheets.Reentrant = False
      For index As Integer = 0 To Me.Sheets.Rows.Count - 1
        Dim indoor As IndoorSetting = DirectCast(Me.Sheets.Rows(index).Tag, IndoorSetting)
        Me.Sheets.SetValue(24, index, indoor.LocalSerialNo)
      Next
      Me.Sheets.Reentrant = True

    End Sub

    ''' <summary>ローカルシリアルを自動設定するメソッド</summary>
    ''' <remarks></remarks>
    Public Sub NumberingSerialNoMissing()
      If _isRun Then Exit Sub

      ' changeFlag selects gap mode per interface and line; TouchScreen, BACnet and MultiRemote
      ' start in plain mode. controllerFlag limits numbering to parents, except for BACnet with
      ' unlisted server types.
      Dim maxServerCount As Integer = 0
      Dim maxIndoorCount As Integer = ConstUtility.GetMaxIndoor(Me.Settings)
      Dim changeFlag As Boolean = True     '空きシリアルを同一インターフェイス単位で自動設定するかどうかのフラグ
      Dim controllerFlag As Boolean = True '親機のみを自動設定の対象にするかどうかのフラグ
      Select Case Settings.SystemType
        Case SystemTypes.TouchScreen, SystemTypes.TouchScreen1Series, SystemTypes.TouchScreen0Series
          'Server数は1
          maxServerCount = 1
          changeFlag = False
        Case SystemTypes.Compliant, SystemTypes.Compliant0Series, SystemTypes.Compliant1Series
          'Server数は1
          maxServerCount = 1
        Case SystemTypes.BACnet
          maxServerCount = Me.Settings.ServerSettings.Count
          changeFlag = False
          If Settings.ServerType <> ServerTypes.WebServer AndAlso
             Settings.ServerType <> ServerTypes.CTServer AndAlso
             Settings.ServerType <> ServerTypes.MonitorServer AndAlso
             Settings.ServerType <> ServerTypes.CommonController AndAlso
             Settings.ServerType <> ServerTypes.CTDatabase Then
            controllerFlag = False
          End If
        Case SystemTypes.MultiRemote
          maxServerCount = Me.Settings.ServerSettings.Count
          changeFlag = False
        Case Else
          maxServerCount = Me.Settings.ServerSettings.Count
      End Select

      'サーバーごとの前回のシリアル番号
      Dim oldIndoorSerial As New Dictionary(Of Integer, Integer)
      ' The stored last serials are a comma list with one number per server: "12,40" with two
      ' servers gives {0:12, 1:40}. A count mismatch resets every server to 0.
      Dim oldSerial As String() = Me.Settings.OptionSetting.LastLocalIndoorSerialNo.Split(New Char() {","c})
      If oldSerial.Length = maxServerCount Then
        For index As Integer = 0 To oldSerial.Length - 1
          oldIndoorSerial.Add(index, Convert.ToInt32(oldSerial(index)))
        Next
      Else
        For index As Integer = 0 To maxServerCount - 1
          oldIndoorSerial.Add(index, 0)
        Next
      End If

      'データ取得
      'サーバーごとの使用中一覧
      Dim serverSerial As New Dictionary(Of Integer, List(Of Integer))
      'サーバーごとのインターフェイスごとの最大シリアル番号[インターフェイス、軸ごと]
      Dim serverIFSerial As New Dictionary(Of Integer, Dictionary(Of String, Integer))
      ' The scan collects the serials used per server and, per "interface-line" key such as "2-5",
      ' the highest serial. It also raises each server's last serial to the highest in use.
      For Each indoor As IndoorSetting In Me.Settings.ZoneSetting.GetIndoorList
        If Not serverSerial.ContainsKey(indoor.Server) Then
          serverSerial.Add(indoor.Server, New List(Of Integer))
        End If
        If Not serverIFSerial.ContainsKey(indoor.Server) Then
          serverIFSerial.Add(indoor.Server, New Dictionary(Of String, Integer))
        End If
        If indoor.LocalSerialNo <> 0 Then
          If Not serverSerial(indoor.Server).Contains(indoor.LocalSerialNo) Then
            serverSerial(indoor.Server).Add(indoor.LocalSerialNo)
          End If
          Dim strAddress As String = String.Format("{0}-{1}", indoor.InterfaceNo, indoor.LineAddress)
          If serverIFSerial(indoor.Server).ContainsKey(strAddress) Then
            If serverIFSerial(indoor.Server)(strAddress) < indoor.LocalSerialNo Then
              serverIFSerial(indoor.Server)(strAddress) = indoor.LocalSerialNo
            End If
          Else
            serverIFSerial(indoor.Server).Add(strAddress, indoor.LocalSerialNo)
          End If

          If oldIndoorSerial(indoor.Server) < indoor.LocalSerialNo Then
            oldIndoorSerial(indoor.Server) = indoor.LocalSerialNo
          End If
        End If
      Next

      Dim sortedIndoors As List(Of IndoorSetting) = Me.Settings.ZoneSetting.GetIndoorList()

      'チェック(シリアル番号がすべて未設定の場合は前回の番号をクリアする)
      Dim allUnset As Boolean = True
      ' If no unit has a serial, the stored last serials are ignored and numbering restarts from 0
      ' on every server.
      For Each indoor As IndoorSetting In sortedIndoors
        If indoor.LocalSerialNo <> 0 Then
          allUnset = False
          Exit For
        End If
      Next

      If allUnset Then
        oldIndoorSerial.Clear()
        For i As Integer = 0 To maxServerCount - 1
          oldIndoorSerial.Add(i, 0)
        Next
      End If

      'ソート
      Select Case Settings.SystemType
        ' The processing order depends on the system type: Compliant sorts with
        ' CompareLocalSerialNo, the listed TouchScreen, BACnet and MultiRemote types with
        ' CompareNo, and the rest keep list order.
        Case SystemTypes.Compliant, SystemTypes.Compliant0Series, SystemTypes.Compliant1Series
          Dim comp As New CompareLocalSerialNo
          sortedIndoors.Sort(comp)
        Case SystemTypes.TouchScreen, SystemTypes.TouchScreen1Series, SystemTypes.TouchScreen0Series, SystemTypes.BACnet, SystemTypes.MultiRemote
          Dim comp As New CompareNo
          sortedIndoors.Sort(comp)
      End Select


      'サーバーごとのシリアルNo
      Dim maxLocalSerial As New Dictionary(Of Integer, Integer)
      ' Copies of the last serials and the used lists are taken now, so the plain-mode fallback
      ' starts from the state before any gap-mode choices.
      For Each key As KeyValuePair(Of Integer, Integer) In oldIndoorSerial
        maxLocalSerial.Add(key.Key, key.Value)
      Next
      'サーバーごとの使用済みシリアルNo一覧
      Dim serverMaxSerial As New Dictionary(Of Integer, List(Of Integer))
      For Each key As KeyValuePair(Of Integer, List(Of Integer)) In serverSerial
        serverMaxSerial.Add(key.Key, New List(Of Integer))
        serverMaxSerial(key.Key).AddRange(key.Value.ToArray)
      Next 'サーバーのループ

      'ModelIDごとに採番したシリアルNo
      Dim assignedSerial As New Dictionary(Of Integer, Integer)
      ' In gap mode, numbers are only staged in assignedSerial by ModelID, so abandoning gap mode
      ' part-way leaves no unit changed.
      For Each indoor As IndoorSetting In sortedIndoors
        If Not changeFlag Then
          Exit For
        End If

        If indoor.LocalSerialNo = 0 Then
          If Not controllerFlag OrElse indoor.IsParent Then
            ' A unit on an interface and line that already has serials takes the next free number
            ' above that line's highest.
            Dim lastNo As Integer = oldIndoorSerial(indoor.Server)
            Dim interfaceAddress As String = String.Format("{0}-{1}", indoor.InterfaceNo, indoor.LineAddress)
            '同一インターフェイスの最大値以降の空きシリアルNo
            If serverIFSerial(indoor.Server).ContainsKey(interfaceAddress) Then
              '同一インターフェイスにシリアルがある場合
              Dim maxNo As Integer = serverIFSerial(indoor.Server).Item(interfaceAddress)
              '空き番号を捜す
              Dim freeNo As Integer = GetFreeSerialNo(maxNo, maxIndoorCount, serverSerial(indoor.Server))
              ' A free number not above the line's highest means the search wrapped around, so gap
              ' mode is abandoned for every unit.
              If freeNo <> 0 Then
                If freeNo <= maxNo Then
                  '設定不可(上限を超えたため)
                  changeFlag = False
                Else
                  assignedSerial.Add(indoor.ModelID, freeNo)
                  serverSerial(indoor.Server).Add(freeNo)
                  '最大値の更新
                  serverIFSerial(indoor.Server)(interfaceAddress) = freeNo
                  '全体最大値の更新
                  If oldIndoorSerial(indoor.Server) < freeNo Then
                    oldIndoorSerial(indoor.Server) = freeNo
                  End If
                End If
              End If
            Else
              '同一インターフェイスがない場合は+2した番号を開始点とする
              If lastNo <> 0 AndAlso lastNo + 2 < maxIndoorCount Then
                lastNo += 2
              End If

              '空き番号を捜す
              Dim freeNo As Integer = GetFreeSerialNo(lastNo, maxIndoorCount, serverSerial(indoor.Server))
              If freeNo <> 0 Then
                ' A wrapped result, or a start too close to the limit, also abandons gap mode.
                If freeNo <= lastNo OrElse lastNo + 2 > maxIndoorCount Then
                  '設定不可
                  changeFlag = False
                Else
                  assignedSerial.Add(indoor.ModelID, freeNo)
                  oldIndoorSerial(indoor.Server) = freeNo
                  serverSerial(indoor.Server).Add(freeNo)
                  serverIFSerial(indoor.Server).Add(interfaceAddress, freeNo)
                End If
              End If
            End If
          End If
        End If
      Next

      'シリアルの設定
      If changeFlag Then
        ' In gap mode the staged numbers are applied by ModelID.
        For Each indoor As IndoorSetting In sortedIndoors
          If assignedSerial.ContainsKey(indoor.ModelID) Then
            indoor.LocalSerialNo = assignedSerial(indoor.ModelID)
          End If
        Next
      Else
        '全ての行の空きシリアルNoをふる
        For Each indoor As IndoorSetting In sortedIndoors

          ' Plain mode gives each unnumbered eligible unit the next free number above its server's
          ' last. With last 62, limit 64 and 63 used, units get 64, then 1 if free.
          If indoor.LocalSerialNo = 0 Then
            If Not controllerFlag OrElse indoor.IsParent Then
              Dim maxNo As Integer = maxLocalSerial(indoor.Server)
              '空き番号を捜す
              Dim freeNo As Integer = GetFreeSerialNo(maxNo, maxIndoorCount, serverMaxSerial(indoor.Server))
              If freeNo <> 0 Then
                indoor.LocalSerialNo = freeNo
                maxLocalSerial(indoor.Server) = freeNo
                serverMaxSerial(indoor.Server).Add(freeNo)
              End If
            End If
          End If
        Next
        ' Plain mode's last numbers become the values stored below.
        oldIndoorSerial = maxLocalSerial
      End If

      ' The stored text is built as ",a,b" and the leading comma dropped. oldIndoorSerial is read
      ' by index 0 to Count-1, so its keys must run from 0 without gaps.
      Dim indoorSerial As String = String.Empty
      For index As Integer = 0 To oldIndoorSerial.Count - 1
        indoorSerial &= String.Format(",{0}", oldIndoorSerial(index).ToString)
      Next
      Me.Settings.OptionSetting.LastLocalIndoorSerialNo = indoorSerial.Substring(1)

      'シートの設定
      For rowIndex As Integer = 0 To Me.Sheets.Rows.Count - 1
        ' The serial column is refreshed for every row. A child still without a serial copies its
        ' parent's values through ChangeChildrenValue.
        Dim indoor As IndoorSetting = DirectCast(Me.Sheets.Rows(rowIndex).Tag, IndoorSetting)
        Me.Sheets.Reentrant = False
        Me.Sheets.SetValue(24, rowIndex, indoor.LocalSerialNo)
        If indoor.LocalSerialNo = 0 AndAlso Not indoor.IsParent Then
          ChangeChildrenValue(indoor)
        End If
        Me.Sheets.Reentrant = True
      Next

    End Sub

    ''' <summary>
    ''' 使用されていないシリアルの取得
    ''' </summary>
    ''' <param name="setSerialNo">設定されているシリアルNO</param>
    ''' <param name="maxSerialNo">シリアルNOの最大値</param>
    ''' <param name="localSerialNo">使用されているシリアルNO一覧</param>
    ''' <returns>空きシリアルNO(空きなし:0)</returns>
    ''' <remarks></remarks>
    Private Function GetFreeSerialNo(ByVal setSerialNo As Integer, ByVal maxSerialNo As Integer, ByVal localSerialNo As List(Of Integer)) As Integer
      ' Searches upward from setSerialNo + 1, wrapping from maxSerialNo to 1, and returns the
      ' first number not in the list. The start value itself is never returned, and 0 comes back
      ' after one full cycle. Example: start 63, max 64, used {64, 1}: 64 and 1
      ' are taken, so 2 is returned.
      Dim firstSerial As Integer = setSerialNo
      ' The try count also ends the search when the start is 0 or outside 1..max, where the wrap
      ' never meets it. Start 0, max 3 and {1,2,3} in use give 0.
      Dim tries As Integer = 0
      Do
        setSerialNo += 1
        If setSerialNo > maxSerialNo Then
          setSerialNo = 1
        End If
        tries += 1
        If setSerialNo = firstSerial OrElse tries > maxSerialNo Then
          'すべてのシリアルNoを検索した
          '空がない
          Return 0
        End If
      Loop While localSerialNo.Contains(setSerialNo)

      Return setSerialNo

    End Function

    ''' <summary>
    ''' 空きシリアル番号の最小値を検索し、Dictionaryから削除する
    ''' </summary>
    ''' <param name="otherLineFreeSerialNo">空き番号 key=interface,line value=List(Of 空き番号)</param>
    ''' <param name="maxSerialNo">シリアルNOの最大値</param>
    ''' <returns>使用していない最小シリアルNO</returns>
    ''' <remarks></remarks>
    Private Function GetOtherLineFreeSerialNo(ByVal otherLineFreeSerialNo As Dictionary(Of String, List(Of Integer)), _
                                              ByVal maxSerialNo As Integer) As Integer
      '未使用のシリアルIDを抽出
      Dim maxKey As String = String.Empty
      ' Finds the smallest value below maxSerialNo across all lists and removes it from its list.
      ' {"1-2":[5,9], "1-3":[4]} with max 64 gives 4; values at or above the maximum are never
      ' chosen.
      Dim maxValue As Integer = maxSerialNo

      '最小を検索
      For Each key As KeyValuePair(Of String, List(Of Integer)) In otherLineFreeSerialNo
        For Each value As Integer In key.Value
          If maxValue > value Then
            maxValue = value
            maxKey = key.Key
          End If
        Next
      Next

      ' When no value qualifies, the key stays empty and 0 is returned.
      If String.IsNullOrEmpty(maxKey) Then
        Return 0
      Else
        otherLineFreeSerialNo(maxKey).Remove(maxValue)
        Return maxValue
      End If

    End Function

#End Region

#Region "IComparer メンバ"

#Region "Compare"
    ''' <summary>
    ''' 比較を行います。
    ''' </summary>
    ''' <param name="x">比較対象オブジェクト</param>
    ''' <param name="y">比較対象オブジェクト</param>
    ''' <returns>比較結果に応じてマイナス、0、プラス値</returns>
    ''' <remarks></remarks>
    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements System.Collections.IComparer.Compare
      ' Orders ranges by top row ascending; Remove sorts its selections with it.
      Return DirectCast(x, Range).TopRow - DirectCast(y, Range).TopRow
    End Function
#End Region

#End Region

#Region "ChangeServerItem"
#Region "WebBased"

    ''' <summary>
    ''' Server列のItem設定(12系)
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ChangeServerItemWebBased()
      Dim targetColumn As Column = Me.Sheets.Columns(0)
      ' The column's own editor is changed, not a clone, so the new items apply to every cell in
      ' the Server column.
      Dim serverItem As Editors.SuperiorComboEditor = DirectCast(targetColumn.Editor, Editors.SuperiorComboEditor)
      serverItem.Items.Clear()
      ' Without the integration server there is a single web-server item with value 0. Every unit
      ' moves to server 0 and the column is locked.
      If Settings.SystemSetting.IntegrationServer <> Permissions.Allowed Then

        Dim item As New Editors.ComboItem
        item.Content = Settings.WebServerSetting.MasterName
        item.Value = 0
        serverItem.Items.Add(item)
        For Each indoor As IndoorSetting In Settings.ZoneSetting.GetIndoorList
          indoor.Server = 0
        Next

        Me.Sheets.Reentrant = False
        For index As Integer = 0 To Me.Sheets.Rows.Count - 1
          Me.Sheets.SetValue(targetColumn.Index, index, 0)
        Next
        Me.Sheets.Reentrant = True
        targetColumn.Enabled = False
      Else
        ' Otherwise each gateway 1 to GatewayCount is offered. Units on a higher server are reset
        ' to 0 and their cells blanked; with two gateways, a unit on 3 shows blank.
        For index As Integer = 1 To Settings.SystemSetting.GatewayCount
          Dim serverSetting As ServerSetting = Settings.ServerSettings(index)
          Dim item As New Editors.ComboItem
          item.Content = serverSetting.MasterName
          item.Value = index
          serverItem.Items.Add(item)
        Next
        For Each indoor As IndoorSetting In Settings.ZoneSetting.GetIndoorList
          If indoor.Server > Settings.SystemSetting.GatewayCount Then
            indoor.Server = 0
          End If
        Next
        For index As Integer = 0 To Me.Sheets.Rows.Count - 1
          If DirectCast(Me.Sheets.Rows(index).Tag, IndoorSetting).Server = 0 Then
            Me.Sheets.SetValue(targetColumn.Index, index, Nothing)
          End If
        Next

        ' The column is editable when at least one gateway exists.
        targetColumn.Enabled = (Settings.SystemSetting.GatewayCount <> 0)
      End If

    End Sub
#End Region

    ''' <summary>
    ''' Server列のItem設定(タッチスクリーン)
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ChangeServerItemTouchScreen()
      Dim targetColumn As Column = Me.Sheets.Columns(0)
      Dim serverItem As Editors.SuperiorComboEditor = DirectCast(targetColumn.Editor, Editors.SuperiorComboEditor)
      serverItem.Items.Clear()
      ' The 1-series or later offer a single blank item: every unit moves to server 0 and the
      ' column is locked.
      If SettingUtility.IsTouchScreen1SeriesOrLater(Me.Settings) Then
        Dim item As New Editors.ComboItem
        item.Content = String.Empty
        item.Value = 0
        serverItem.Items.Add(item)
        For Each indoor As IndoorSetting In Settings.ZoneSetting.GetIndoorList
          indoor.Server = 0
        Next

        Me.Sheets.Reentrant = False
        For index As Integer = 0 To Me.Sheets.Rows.Count - 1
          Me.Sheets.SetValue(targetColumn.Index, index, 0)
        Next
        Me.Sheets.Reentrant = True
        targetColumn.Enabled = False
      Else
        ' Otherwise each intelligent server is listed by its No. A row whose server is above the
        ' gateway count shows 1, but its setting is not changed here.
        For index As Integer = 0 To Settings.SystemSetting.GatewayCount - 1
          Dim setting As ServerSetting = Settings.IntelligentServerSettings(index)
          Dim item As New Editors.ComboItem
          item.Content = setting.MasterName
          item.Value = setting.No
          serverItem.Items.Add(item)
        Next

        For index As Integer = 0 To Me.Sheets.Rows.Count - 1
          If TypeOf (Me.Sheets.Rows(index).Tag) Is IndoorSetting Then
            Dim indoor As IndoorSetting = DirectCast(Me.Sheets.Rows(index).Tag, IndoorSetting)
            If indoor.Server > Settings.SystemSetting.GatewayCount Then
              Me.Sheets.SetValue(targetColumn.Index, index, 1)
            Else
              Me.Sheets.SetValue(targetColumn.Index, index, indoor.Server)
            End If
          End If
        Next

        ' Editable only when there is more than one server to choose from.
        targetColumn.Enabled = serverItem.Items.Count > 1
      End If

    End Sub

    ''' <summary>
    ''' Server列のItem設定(コンプライアントリモコン)
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ChangeServerItemCompliant()
      Dim targetColumn As Column = Me.Sheets.Columns(0)
      Dim serverItem As Editors.SuperiorComboEditor = DirectCast(targetColumn.Editor, Editors.SuperiorComboEditor)
      ' Compliant types always have a single blank server: every unit moves to 0 and the column is
      ' locked.
      serverItem.Items.Clear()
      Dim setItem As New Editors.ComboItem
      setItem.Content = String.Empty
      setItem.Value = 0
      serverItem.Items.Add(setItem)
      For Each indoor As IndoorSetting In Settings.ZoneSetting.GetIndoorList
        indoor.Server = 0
      Next
      Me.Sheets.Reentrant = False
      For index As Integer = 0 To Me.Sheets.Rows.Count - 1
        Me.Sheets.SetValue(targetColumn.Index, index, 0)
      Next
      Me.Sheets.Reentrant = True
      targetColumn.Enabled = False
    End Sub

    ''' <summary>
    ''' Server列のItem設定(BACnet)
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ChangeServerItemBACnet()
      Dim targetColumn As Column = Me.Sheets.Columns(0)
      Dim serverItem As Editors.SuperiorComboEditor = DirectCast(targetColumn.Editor, Editors.SuperiorComboEditor)
      serverItem.Items.Clear()
      ' BACnet lists gateways 1 to GatewayCount. Units beyond that move to 0 and show blank.
      For index As Integer = 1 To Me.Settings.SystemSetting.GatewayCount
        Dim setServer As ServerSetting = Me.Settings.ServerSettings(index)
        Dim setItem As New Editors.ComboItem
        setItem.Content = setServer.MasterName
        setItem.Value = index
        serverItem.Items.Add(setItem)
      Next
      For Each indoor As IndoorSetting In Settings.ZoneSetting.GetIndoorList
        If indoor.Server > Settings.SystemSetting.GatewayCount Then
          indoor.Server = 0
        End If
      Next
      For index As Integer = 0 To Me.Sheets.Rows.Count - 1
        If DirectCast(Me.Sheets.Rows(index).Tag, IndoorSetting).Server = 0 Then
          Me.Sheets.SetValue(targetColumn.Index, index, Nothing)
        End If
      Next
      ' Unlike TouchScreen128, the column is editable only with more than one gateway.
      targetColumn.Enabled = Settings.SystemSetting.GatewayCount > 1
    End Sub

    ''' <summary>
    ''' Server列のItem設定(マルチリモコン)
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ChangeServerItemMultiRemote()
      Dim targetColumn As Column = Me.Sheets.Columns(0)
      Dim serverItem As Editors.SuperiorComboEditor = DirectCast(targetColumn.Editor, Editors.SuperiorComboEditor)
      serverItem.Items.Clear()
      ' MultiRemote follows the same rules as BACnet.
      For index As Integer = 1 To Me.Settings.SystemSetting.GatewayCount
        Dim setServer As ServerSetting = Me.Settings.ServerSettings(index)
        Dim setItem As New Editors.ComboItem
        setItem.Content = setServer.MasterName
        setItem.Value = index
        serverItem.Items.Add(setItem)
      Next
      For Each indoor As IndoorSetting In Settings.ZoneSetting.GetIndoorList
        If indoor.Server > Settings.SystemSetting.GatewayCount Then
          indoor.Server = 0
        End If
      Next
      For index As Integer = 0 To Me.Sheets.Rows.Count - 1
        If DirectCast(Me.Sheets.Rows(index).Tag, IndoorSetting).Server = 0 Then
          Me.Sheets.SetValue(targetColumn.Index, index, Nothing)
        End If
      Next
      targetColumn.Enabled = Settings.SystemSetting.GatewayCount > 1
    End Sub
#End Region

#Region "汎用目的　表示設定"
    ''' <summary>
    ''' 汎用目的の表示設定
    ''' </summary>
    ''' <param name="column">書式設定する列</param>
    ''' <param name="row">書式設定する行</param>
    ''' <param name="isBlank">入力フラグ</param>
    ''' <remarks></remarks>
    Public Sub ChangeGeneralPurposeDisplayFormat(ByVal column As Integer, ByVal row As Integer, ByVal isBlank As Boolean)

      ' A blank cell uses the "#" pattern; otherwise the number is shown with two decimals, for
      ' example 3.5 as 3.50. The existing prefixes and suffixes are kept.
      Dim targetEditor As Editors.NumberEditor = DirectCast(Me.Sheets.Item(column, row).Editor, Editors.NumberEditor)
      targetEditor.DisplayFormat = New Editors.NumberFormat(If(isBlank, "#", "####0.00"), _
                                                      targetEditor.DisplayFormat.PositivePrefix, _
                                                      targetEditor.DisplayFormat.PositiveSuffix, _
                                                      targetEditor.DisplayFormat.NegativePrefix, _
                                                      targetEditor.DisplayFormat.NegativeSuffix, _
                                                      "", Nothing)

      ' The decimal and group separators are the first characters of the current culture's
      ' separators, so the display follows the user's locale.
      Dim numberFormat As System.Globalization.NumberFormatInfo = System.Globalization.NumberFormatInfo.CurrentInfo

      targetEditor.DecimalPoint = numberFormat.NumberDecimalSeparator.ToCharArray(0, 1)(0)
      targetEditor.Separator = numberFormat.NumberGroupSeparator.ToCharArray(0, 1)(0)

      Me.Sheets.Item(column, row).Editor = targetEditor
    End Sub
#End Region

#Region "親IDが再設定されている可能性があるので廃止(CUSTOMのみ)"
    ''' <summary>
    ''' 親IDが再設定されている可能性があるので廃止(CUSTOMのみ)
    ''' </summary>
    ''' <param name="setting">室内機設定</param>
    ''' <param name="oldParentID">変更前の親ID</param>
    ''' <remarks></remarks>
    Public Sub ChangeIdToParent(ByVal setting As IndoorSetting, ByVal oldParentID As Integer)
      ' Runs only when the unit is now a parent and previously had a parent ID of 1 or more.
      If setting.IsParent AndAlso oldParentID >= 1 Then
        Dim parent As IndoorSetting = Me.Settings.ZoneSetting.GetIndoorSetting(oldParentID)
        If parent IsNot Nothing Then
          ' On BACnet the unit takes a clone of its former parent's control link. Custom and
          ' generic units then get their control mode rebuilt for the temperature unit and server
          ' type.
          If Settings.SystemType = SystemTypes.BACnet Then
            setting.ControlLink = parent.ControlLink.Clone()
            If setting.IsCustom OrElse setting.IsGeneric Then
              setting.ControlLink.Mode = SettingUtility.InitializeControlModeEntity(setting, Settings.SystemSetting.TemperatureUnit, Settings.ServerType)
              SettingUtility.ChangeControlMode(Settings, setting)
            End If
          End If
        End If
      End If
    End Sub

    ''' <summary>
    ''' 子系統廃止を親系統にも反映させる。
    ''' </summary>
    ''' <param name="setting">室内機設定</param>
    ''' <remarks></remarks>
    Public Sub ChangeChildExistParent(ByVal setting As IndoorSetting)
      ' Runs only for a unit that is not a parent. Units on the same server that point to it are
      ' detached, unless they are custom or generic.
      If Not setting.IsParent Then
        Dim exchanged As Boolean = False
        For Each indoor As IndoorSetting In Settings.ZoneSetting.GetIndoorList
          If setting.Server = indoor.Server AndAlso setting.ModelID = indoor.ParentID AndAlso
             Not indoor.IsCustom AndAlso Not indoor.IsGeneric Then
            indoor.ParentID = 0
            ' The serial is cleared under the same system and server type rule that
            ' ChangeChildrenValue uses for copying it.
            If (Settings.SystemType <> SystemTypes.BACnet OrElse
                Settings.ServerType = ServerTypes.WebServer OrElse
                Settings.ServerType = ServerTypes.CTServer OrElse
                Settings.ServerType = ServerTypes.MonitorServer OrElse
                Settings.ServerType = ServerTypes.CommonController OrElse
                Settings.ServerType = ServerTypes.CTDatabase) Then
              indoor.LocalSerialNo = 0
            End If
            ' On BACnet each detached unit gets a clone of this unit's control link.
            If Settings.SystemType = SystemTypes.BACnet Then
              indoor.ControlLink = setting.ControlLink.Clone()
            End If
            exchanged = True
          End If
        Next
        If exchanged Then
          Try
            Me.Sheets.Reentrant = False
            ' Every row with ParentID 0 is rewritten and its enables rechecked, not only the rows
            ' detached here.
            For i As Integer = 0 To Me.Sheets.MaxRows - 1
              Dim indoor As IndoorSetting = DirectCast(Me.Sheets.Rows(i).Tag, IndoorSetting)
              If indoor.ParentID = 0 Then
                Me.Sheets.SetValue(6, i, indoor.ParentID)
                Me.Sheets.SetValue(24, i, indoor.LocalSerialNo)
                ChangeCellEnabled(i)
              End If
            Next
          Finally
            Me.Sheets.Reentrant = True
          End Try

        End If
      End If
    End Sub
#End Region

#Region "モデル名称列の幅の自動調整"

    ''' <summary>
    ''' モデル名称列の幅の自動調整
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub AutoFitColumnModelName()
      ' An empty grid falls back to the grid's own autofit for the model-name column.
      If Me.Sheets.MaxRows = 0 Then
        Me.Sheets.AutofitColumnWidth(7)
        Exit Sub
      End If

      Dim maxLength As Integer = 0
      Dim maxString As String = String.Empty
      Dim maxStringWidth As Integer


      For index As Integer = 0 To Me.Sheets.MaxRows - 1
        Dim value As String = Me.Sheets.GetText(7, index)
        ' The longest name is chosen by UTF-8 byte count, so names with multi-byte characters rank
        ' above ASCII names of the same length.
        Dim length As Integer = System.Text.Encoding.UTF8.GetByteCount(value)
        If maxLength < length Then
          maxLength = length
          maxString = value
        End If
      Next
      ' The chosen text is measured in the grid's font.
      maxStringWidth = System.Windows.Forms.TextRenderer.MeasureText(maxString, Me.Sheets.Font).Width

      Dim columnSize As SheetSizeEntity = Me.Sheets.SheetSetting.GetSizeColumn(Me.Sheets, 7)

      ' Without a stored size entry the column only widens.
      If columnSize Is Nothing Then
        If Me.Sheets.Columns(7).Width < maxStringWidth Then
          Me.Sheets.Columns(7).Width = maxStringWidth
        End If
      Else
        ' With a stored entry the width becomes the larger of its minimum and the measured text,
        ' so it can also shrink.
        If columnSize.MinimumWidth < maxStringWidth Then
          Me.Sheets.Columns(7).Width = maxStringWidth
        Else
          Me.Sheets.Columns(7).Width = columnSize.MinimumWidth
        End If
      End If

    End Sub
#End Region

#Region "DIOとの接続番号変更"

    ''' <summary>
    ''' DIOとの接続番号が変更の場合
    ''' </summary>
    ''' <param name="relay">対象のDIO</param>
    ''' <remarks></remarks>
    Public Sub ChangeDioAddress(ByVal relay As RelayInterface)
      ' Relays without ExternalDevice channels change no units.
      If relay.GetChannelList(IOFunctions.ExternalDevice).Length = 0 Then
        Exit Sub
      End If

      ' The relay's position among the controller's Digital IO interfaces gives the index used in
      ' the unique channel numbers.
      Dim dioNo As Integer = Array.IndexOf(Of RelayInterface)(Settings.ControllerSetting.DigitalIOInterface, relay)

      ' Each ExternalDevice channel's unique number is mapped to its name, and Digital IO units
      ' are matched by CapacityNo against these numbers.
      Dim channelNames As New Dictionary(Of Integer, String)
      For i As Integer = 0 To relay.Channels.Length - 1
        If relay.Channels(i).IOFunction = IOFunctions.ExternalDevice Then
          channelNames.Add(Settings.GetInterfaceUniqueNo(0, dioNo, i, IFFunctions.DigitalIO), relay.Channels(i).Name)
        End If
      Next

      For Each indoor As IndoorSetting In Settings.ZoneSetting.GetIndoorList()
        If channelNames.ContainsKey(indoor.CapacityNo) Then
          indoor.ModelName = channelNames(indoor.CapacityNo)
        End If
      Next

      ' Matching rows show the new model name, and their interface list is rebuilt.
      For rowIndex As Integer = 0 To Me.Sheets.MaxRows - 1
        If TypeOf (Me.Sheets.Rows(rowIndex).Tag) Is IndoorSetting Then
          Dim setting As IndoorSetting = DirectCast(Me.Sheets.Rows(rowIndex).Tag, IndoorSetting)
          If channelNames.ContainsKey(setting.CapacityNo) Then
            Try
              Me.Sheets.Reentrant = False
              Me.Sheets.SetValue(7, rowIndex, setting.ModelName)
            Finally
              Me.Sheets.Reentrant = True
            End Try
            ChangeInterfaceItem(rowIndex)
          End If
        End If
      Next
    End Sub

    ''' <summary>
    ''' 設定値の変更
    ''' </summary>
    ''' <param name="row">対象の室内機設定行数</param>
    ''' <remarks></remarks>
    Public Sub ChangeDioIndoorSetting(ByVal row As Integer)
      Dim setting As IndoorSetting = DirectCast(Me.Sheets.Rows(row).Tag, IndoorSetting)
      Dim isDio As Boolean = setting.ModelType = ModelTypes.DigitalIO

      '機種がDIOの場合は台数を固定する
      If isDio Then
        ' For Digital IO units ModelNo is derived from CapacityNo and the cell is locked; other
        ' units have the ModelNo cell unlocked.
        Dim type As Integer = ((setting.CapacityNo - 7) Mod 12 - 7)
        Me.Sheets.SetValue(4, row, type)
      End If
      Me.Sheets(4, row).Enabled = Not isDio
      ' The interface is rebuilt because a Digital IO unit gets a single fixed interface.
      ChangeInterfaceItem(row)
    End Sub

    ''' <summary>
    ''' DIOとの接続番号が削除の場合
    ''' </summary>
    ''' <param name="channel">削除されたチャンネル</param>
    ''' <remarks></remarks>
    Public Sub DeleteDioIndoorSetting(ByVal channel As Channel)
      Dim dioNo, chNo As Integer

      ' Searches the controller's Digital IO interfaces for the deleted channel and keeps the
      ' interface and channel index where it is found.
      For i As Integer = 0 To Settings.ControllerSetting.DigitalIOInterface.Length - 1
        chNo = Array.IndexOf(Of Channel)(Settings.ControllerSetting.DigitalIOInterface(i).Channels, channel)
        If chNo >= 0 Then
          dioNo = i
          Exit For
        End If
      Next

      ' The unique number is built from those indexes, just as ChangeDioAddress does.
      Dim uniqueNo As Integer = Settings.GetInterfaceUniqueNo(0, dioNo, chNo, IFFunctions.DigitalIO)

      '見つかった番号に該当するDIOハードを室内設定に持っているかを検索する
      Dim blankDio As IndoorSetting = Nothing
      ' Only the first Digital IO unit using that channel is reset, to the values of a newly
      ' constructed IndoorSetting with ModelNo 0.
      For Each indoor As IndoorSetting In Settings.ZoneSetting.GetIndoorList()
        If indoor.ModelType = ModelTypes.DigitalIO AndAlso indoor.CapacityNo = uniqueNo Then
          Dim setting As New IndoorSetting
          indoor.InterfaceNo = setting.InterfaceNo
          indoor.LineAddress = setting.LineAddress
          indoor.ModelNo = 0
          indoor.ModelName = setting.ModelName
          indoor.ModelType = setting.ModelType
          indoor.UnitType = setting.UnitType
          indoor.CapacityNo = setting.CapacityNo
          blankDio = indoor
          Exit For
        End If
      Next

      'シート上の設定値を変更する
      For rowIndex As Integer = 0 To Me.Sheets.MaxRows - 1
        If TypeOf (Me.Sheets.Rows(rowIndex).Tag) Is IndoorSetting Then
          Dim setting As IndoorSetting = DirectCast(Me.Sheets.Rows(rowIndex).Tag, IndoorSetting)
          ' Its row is found by comparing with Object.Equals; the interface, line and ModelNo
          ' cells are written with Reentrant off.
          If Object.Equals(setting, blankDio) Then
            Try
              Me.Sheets.Reentrant = False
              Me.Sheets.SetValue(1, rowIndex, setting.InterfaceNo)
              Me.Sheets.SetValue(3, rowIndex, setting.LineAddress)
              Me.Sheets.SetValue(4, rowIndex, setting.ModelNo)
            Finally
              Me.Sheets.Reentrant = True
            End Try
            ' The model name is written after Reentrant has been switched back on.
            Me.Sheets.SetValue(7, rowIndex, setting.ModelName)
            Exit For
          End If
        End If
      Next

    End Sub
#End Region

  End Class
End Namespace
