' Drives one settings sheet that edits a single list of zone names (floors, rooms, areas or
' monthly-report tenants), chosen by the constructor's ZoneNameItems argument, and keeps the sheet
' rows and the matching ZoneNameSetting collection in step. Every row's Tag holds its
' ZoneNameEntity, and row order mirrors collection order, which Insert, Up, Down and Sort rely on
' when they move entries between the two. Add, Copy and Insert give new entries a number from
' GetNumberingNo, which searches round-robin from the last number stored in OptionSetting up to a
' per-system limit. Edits are bracketed by BeginOperation and EndOperation, and several also
' switch Sheets.Reentrant off until their Finally block. For the room list, the monthly-report
' tenant column's combo is rebuilt from the tenant list after each change.
Imports Midarel.SFC.UI.Forms.Control
Imports Midarel.SFC.Entity
Imports Midarel.Entity
Imports VALRIVIA.Framework.UI.Forms.Control
Imports GrapeCity.Win.ElTabelleSheet
Imports Infragistics.Excel

Namespace Sheets

    ''' <summary>
    ''' 区分名称設定初期画面処理
    ''' </summary>
    Public Class ZoneNameSheets

        Inherits Midarel.SFC.Sheets.AbstractSheets

        Implements System.Collections.IComparer

        ''' <summary>フロアの最大登録数</summary>
        Private Const FloorMaxNames As Integer = 32
        ''' <summary>
        ''' The Tsc variants apply to the touch-screen 1 and 0 series and the Cm variants to the
        ''' three compliant system types; the plain constants serve every other system type, as
        ''' chosen in the three-argument constructor.
        ''' </summary>
        Private Const FloorMaxNamesTsc As Integer = 512
        Private Const FloorMaxNamesCm As Integer = 32

        ''' <summary>部屋の最大登録数</summary>
        Private Const TenantMaxNames As Integer = 32
        Private Const TenantMaxNamesTsc As Integer = 512
        Private Const TenantMaxNamesCm As Integer = 32

        ''' <summary>エリアの最大登録数</summary>
        Private Const AreaMaxNames As Integer = 64
        Private Const AreaMaxNamesTsc As Integer = 512
        Private Const AreaMaxNamesCm As Integer = 64

        ''' <summary>月報テナントの最大登録数</summary>
        Private Const MonthlyTenantMaxNames As Integer = 32
        Private Const MonthlyTenantMaxNamesTsc As Integer = 512
        Private Const MonthlyTenantMaxNamesCm As Integer = 32

        ''' <summary>最大登録数(TSC・CT-128向け)</summary>
        Private Const MaxNamesTscCT128 As Integer = 128

        ''' <summary>
        ''' Selects which of the four ZoneNameSetting lists every method works on; each Select Case
        ''' in this class branches on it, and ChangeInputLimit passes its numeric value to the
        ''' input-limit lookup.
        ''' </summary>
        Private _zoneNameItem As ZoneNameItems = ZoneNameItems.Floor

        ''' <summary>
        ''' Maximum entry count per list, indexed by the ZoneNameItems value (four slots, 0 to 3);
        ''' only the three-argument constructor fills it, so after the two-argument constructor
        ''' every slot stays 0.
        ''' </summary>
        Private _maxNameCount(3) As Integer

        ''' <summary>
        ''' 最大区分名称数
        ''' </summary>
        Public ReadOnly Property GetMaxZoneName As Integer
            Get
                ' Limit for the list this sheet edits; CheckCopy compares it with the current row
                ' count.
                Return _maxNameCount(_zoneNameItem)
            End Get
        End Property

        ''' <summary>
        ''' コンストラクタ
        ''' </summary>
        Public Sub New(ByVal sheets As Midarel.SFC.UI.Forms.Control.SettingSheet, ByVal settings As Midarel.Entity.Settings)
            MyBase.New(sheets, settings)
        End Sub

        ''' <summary>
        ''' コンストラクタ
        ''' </summary>
        Public Sub New(ByVal sheets As Midarel.SFC.UI.Forms.Control.SettingSheet, ByVal settings As Midarel.Entity.Settings, ByVal zoneNameItem As ZoneNameItems)
            MyBase.New(sheets, settings)

            _zoneNameItem = zoneNameItem
            ' Example: a TouchScreen128 system allows 128 entries in each list, a touch-screen 0
            ' or 1 series system 512, and compliant or other systems 32 floors, rooms and monthly
            ' tenants but 64 areas.
            Select Case Me.Settings.SystemType
                Case SystemTypes.TouchScreen1Series, SystemTypes.TouchScreen0Series
                    _maxNameCount(ZoneNameItems.Floor) = FloorMaxNamesTsc
                    _maxNameCount(ZoneNameItems.Tenant) = TenantMaxNamesTsc
                    _maxNameCount(ZoneNameItems.Area) = AreaMaxNamesTsc
                    _maxNameCount(ZoneNameItems.MonthlyReportTenant) = MonthlyTenantMaxNamesTsc
                Case SystemTypes.TouchScreen128
                    _maxNameCount(ZoneNameItems.Floor) = MaxNamesTscCT128
                    _maxNameCount(ZoneNameItems.Tenant) = MaxNamesTscCT128
                    _maxNameCount(ZoneNameItems.Area) = MaxNamesTscCT128
                    _maxNameCount(ZoneNameItems.MonthlyReportTenant) = MaxNamesTscCT128
                Case SystemTypes.Compliant, SystemTypes.Compliant0Series, SystemTypes.Compliant1Series
                    _maxNameCount(ZoneNameItems.Floor) = FloorMaxNamesCm
                    _maxNameCount(ZoneNameItems.Tenant) = TenantMaxNamesCm
                    _maxNameCount(ZoneNameItems.Area) = AreaMaxNamesCm
                    _maxNameCount(ZoneNameItems.MonthlyReportTenant) = MonthlyTenantMaxNamesCm
                Case Else
                    _maxNameCount(ZoneNameItems.Floor) = FloorMaxNames
                    _maxNameCount(ZoneNameItems.Tenant) = TenantMaxNames
                    _maxNameCount(ZoneNameItems.Area) = AreaMaxNames
                    _maxNameCount(ZoneNameItems.MonthlyReportTenant) = MonthlyTenantMaxNames

            End Select

        End Sub

        ''' <summary>
        ''' 追加ボタン押下時処理
        ''' </summary>
        Public Overrides Sub Add()
            Try
                BeginOperation()

                With Me.Sheets
                    '「シート」に行を追加
                    .MaxRows += 1

                    '追加行に「アクティブ・セル」を移動
                    Dim r As Integer = .MaxRows - 1
                    ' The new row is last, so its index is the incremented MaxRows minus 1; with 4
                    ' rows before, MaxRows becomes 5 and r is 4.
                    .ActivePosition = New Position(0, r)

                    '区分名称インスタンスの生成
                    Dim entity As New ZoneNameEntity(.MaxRows)
                    ' Numbered before the entity joins the collection; when every number up to the
                    ' limit is taken GetNumberingNo returns 0 and the row is still added with No
                    ' 0.
                    entity.No = GetNumberingNo()
                    Select Case _zoneNameItem
                        Case ZoneNameItems.Floor
                            Me.Settings.ZoneNameSetting.FloorNames.Add(entity)
                        Case ZoneNameItems.Area
                            Me.Settings.ZoneNameSetting.AreaNames.Add(entity)
                        Case ZoneNameItems.MonthlyReportTenant
                            Me.Settings.ZoneNameSetting.MonthlyReportTenants.Add(entity)
                        Case ZoneNameItems.Tenant
                            Me.Settings.ZoneNameSetting.TenantNames.Add(entity)
                    End Select

                    ' Tag is the link back to the entity that Remove, Copy, Insert, Sort and
                    ' ChangeMonthlyReportTenantItem read; it must be set before the next call,
                    ' which casts the Tag of every row.
                    .Rows(.MaxRows - 1).Tag = entity

                    ChangeMonthlyReportTenantItem()

                    '追加した行に初期値をセットする
                    .SetValue(ZoneNameSettingColumns.ListDisplayValidity, r, entity.ListDisplayValidity)
                    .SetValue(ZoneNameSettingColumns.TallyClassification, r, entity.TallyClassification)
                    .SetValue(ZoneNameSettingColumns.MonthlyReportTenantNo, r, entity.MonthlyReportTenantNo)
                    '行ヘッダーに登録ナンバーをセット
                    .RowHeaders(0, r).Caption = entity.No.ToString
                    '登録ナンバーセル更新
                    .SetValue(ZoneNameSettingColumns.No, r, entity.No)
                End With

            Finally
                EndOperation()
            End Try

        End Sub

        ''' <summary>
        ''' コピーボタン押下時処理
        ''' </summary>
        Public Overrides Sub Copy()
            Try
                ' _isRun is raised for the whole copy and lowered in Finally even if a step
                ' throws.
                _isRun = True

                BeginOperation()

                ' Reentrant stays off while the row is added and values are pasted; the Finally
                ' block turns it back on in case the paste fails.
                Me.Sheets.Reentrant = False
                With Me.Sheets
                    '「シート」に行を追加
                    .MaxRows += 1

                    '登録ナンバーセル更新
                    Dim z As ZoneNameEntity = CType(.Rows(.ActivePosition.Row).Tag, ZoneNameEntity).Clone
                    z.No = GetNumberingNo()
                    Select Case _zoneNameItem
                        Case ZoneNameItems.Floor
                            Me.Settings.ZoneNameSetting.FloorNames.Add(z)
                        Case ZoneNameItems.Area
                            Me.Settings.ZoneNameSetting.AreaNames.Add(z)
                        Case ZoneNameItems.MonthlyReportTenant
                            Me.Settings.ZoneNameSetting.MonthlyReportTenants.Add(z)
                        Case ZoneNameItems.Tenant
                            Me.Settings.ZoneNameSetting.TenantNames.Add(z)
                    End Select
                    ' The clone is appended to the collection and tagged onto the last row,
                    ' keeping collection order equal to row order.
                    .Rows(.MaxRows - 1).Tag = z

                    'コピー元と同じからコピー先へコピー
                    Dim copyRange As New Range(0, .ActivePosition.Row, .Columns.Count - 1, .ActivePosition.Row)
                    Dim copyTo As New Position(0, .MaxRows - 1)
                    ' Pasting every column as text copies all cell values of the source row,
                    ' including No and Name, which the lines after replace.
                    .Copy(copyRange, copyTo, DataTransferMode.CopyValueAsText)
                    ' Reentrant is back on from here, so the No and Name writes below happen with
                    ' it enabled.
                    Me.Sheets.Reentrant = True

                    'コピー元の区分名称が入っている場合、インクリメント文字列に変える
                    Dim zoneName As String = Me.GetIncrementZoneName(z.Name)

                    '行ヘッダーに登録ナンバーをセット
                    .RowHeaders(0, copyTo.Row).Caption = z.No.ToString
                    ' The Name cell receives a name not used in the list (the collection already
                    ' holds the clone with the source name); the clone's own Name property is not
                    ' changed here.
                    .SetValue(ZoneNameSettingColumns.No, copyTo.Row, z.No)
                    .SetValue(ZoneNameSettingColumns.Name, copyTo.Row, zoneName)

                    '追加行に「アクティブ・セル」を移動
                    .ActivePosition = New Position(0, copyTo.Row)
                End With

            Finally
                Me.Sheets.Reentrant = True

                EndOperation()

                _isRun = False
            End Try

        End Sub

        Public Overrides Sub Copy(ByVal count As Integer)
            Try
                BeginOperation()
                ' IsOperation stays true across all the inner Copy calls and is cleared in
                ' Finally.
                IsOperation = True

                Dim topRow As Integer = Me.Sheets.GetSelectedTopRow
                Dim bottomRow As Integer = Me.Sheets.GetSelectedBottomRow
                For row As Integer = topRow To bottomRow
                    ' A range written as "n:n" is 1-based, hence row + 1; selecting one row makes
                    ' it the source of the copies that follow.
                    Me.Sheets.UIReSelection(New Range(String.Format("{0}:{0}", row + 1)))
                    ' Copy moves the active cell to the row it appended, so with count above 1
                    ' each later copy starts from the previous copy's row. Example: two selected
                    ' rows and count 2 append four rows at the end; because copies always go to
                    ' the end, the selected rows keep their indexes while the outer loop walks
                    ' them.
                    For i As Integer = 0 To count - 1
                        Copy()
                    Next
                Next

                ' The original selection is restored, converted to 1-based row numbers the same
                ' way.
                Me.Sheets.UIReSelection(New Range(String.Format("{0}:{1}", topRow + 1, bottomRow + 1)))
            Finally
                IsOperation = False

                Me.EndOperation()
            End Try
        End Sub


        ''' <summary>
        ''' 削除ボタン押下時処理
        ''' </summary>
        Public Overrides Sub Remove()
            Try
                BeginOperation()
                IsOperation = True

                Dim c As Integer = 0
                Dim ranges() As Range = Me.Sheets.GetSelectedRows()
                ' Compare orders the ranges by TopRow, so rows are removed top to bottom and c can
                ' correct the later indexes.
                Array.Sort(ranges, Me)

                Dim tenantRemoveNos As New List(Of Integer)
                For Each r As Range In ranges
                    For rowNumber As Integer = r.TopRow To r.BottomRow
                        ' c counts rows already removed, each shifting the later rows up by one.
                        ' Example: ranges 2 to 3 and 6: rows 2 and 3 are both removed at index 2,
                        ' then row 6 is found at index 4.
                        Dim rowIndex As Integer = rowNumber - c
                        Dim rowData As Row = Me.Sheets.Rows(rowIndex)

                        Dim sheetZoneName As ZoneNameEntity = CType(rowData.Tag, ZoneNameEntity)
                        Select Case _zoneNameItem
                            Case ZoneNameItems.Floor
                                Me.Settings.ZoneNameSetting.FloorNames.Remove(sheetZoneName)
                            Case ZoneNameItems.Area
                                Me.Settings.ZoneNameSetting.AreaNames.Remove(sheetZoneName)
                            Case ZoneNameItems.MonthlyReportTenant
                                Me.Settings.ZoneNameSetting.MonthlyReportTenants.Remove(sheetZoneName)
                            Case ZoneNameItems.Tenant
                                Me.Settings.ZoneNameSetting.TenantNames.Remove(sheetZoneName)
                        End Select

                        ' Numbers are gathered for every list type, but only the monthly-report
                        ' tenant branch below reads them.
                        tenantRemoveNos.Add(sheetZoneName.No)

                        '「シート」から行を削除、選択行がアクティブ行となる
                        Me.Sheets.RemoveRow(rowData.Index, 1, False)
                        c += 1
                    Next
                Next

                ' Rooms pointing at a removed monthly-report tenant are reset to 0, so no room
                ' keeps a number that has left that list.
                If _zoneNameItem = ZoneNameItems.MonthlyReportTenant Then
                    '部屋名称に設定されている月報テナントを削除する
                    For Each tenant As ZoneNameEntity In Me.Settings.ZoneNameSetting.TenantNames
                        If tenantRemoveNos.Contains(tenant.MonthlyReportTenantNo) Then
                            tenant.MonthlyReportTenantNo = 0
                        End If
                    Next
                End If

            Finally
                IsOperation = False

                EndOperation()
            End Try

        End Sub

        ''' <summary>
        ''' 挿入ボタン押下時処理
        ''' </summary>
        Public Overrides Sub Insert()
            Try
                BeginOperation()

                ' The active row's entity is read before InsertRow pushes that row down by one;
                ' the new entity is then placed ahead of it in the collection.
                Dim zoneName As ZoneNameEntity = CType(Me.Sheets.Rows(Me.Sheets.ActivePosition.Row).Tag, ZoneNameEntity)
                Dim row As Integer = Me.Sheets.ActivePosition.Row
                '「シート」に行を挿入、その行が新規で挿入された行となる
                Me.Sheets.InsertRow(row, False)

                '挿入行に「アクティブ・セル」を移動
                Me.Sheets.ActivePosition = New Position(0, row)

                '区分名称エンティティの生成
                Dim entity As New ZoneNameEntity(Me.Sheets.MaxRows)
                ' Numbered before insertion into the collection, as in Add.
                entity.No = GetNumberingNo()

                Select Case _zoneNameItem
                    Case ZoneNameItems.Floor
                        ' Inserting at the old entity's index puts the new one just ahead of it,
                        ' matching the sheet, where the new row takes the active row's place.
                        Dim selectedIndex As Integer = Me.Settings.ZoneNameSetting.FloorNames.IndexOf(zoneName)
                        Me.Settings.ZoneNameSetting.FloorNames.Insert(selectedIndex, entity)
                    Case ZoneNameItems.Area
                        Dim selectedIndex As Integer = Me.Settings.ZoneNameSetting.AreaNames.IndexOf(zoneName)
                        Me.Settings.ZoneNameSetting.AreaNames.Insert(selectedIndex, entity)
                    Case ZoneNameItems.MonthlyReportTenant
                        Dim selectedIndex As Integer = Me.Settings.ZoneNameSetting.MonthlyReportTenants.IndexOf(zoneName)
                        Me.Settings.ZoneNameSetting.MonthlyReportTenants.Insert(selectedIndex, entity)
                    Case ZoneNameItems.Tenant
                        Dim selectedIndex As Integer = Me.Settings.ZoneNameSetting.TenantNames.IndexOf(zoneName)
                        Me.Settings.ZoneNameSetting.TenantNames.Insert(selectedIndex, entity)
                End Select

                Me.Sheets.Rows(row).Tag = entity

                ' Called after the Tag is set, since it reads the entity of every row.
                ChangeMonthlyReportTenantItem()

                '挿入した行に初期値をセットする
                Me.Sheets.SetValue(ZoneNameSettingColumns.ListDisplayValidity, row, entity.ListDisplayValidity)
                Me.Sheets.SetValue(ZoneNameSettingColumns.TallyClassification, row, entity.TallyClassification)
                Me.Sheets.SetValue(ZoneNameSettingColumns.MonthlyReportTenantNo, row, entity.MonthlyReportTenantNo)
                '行ヘッダーに登録ナンバーをセット
                Me.Sheets.RowHeaders(0, row).Caption = entity.No.ToString
                Me.Sheets.SetValue(ZoneNameSettingColumns.No, row, entity.No)
            Finally
                EndOperation()
            End Try

        End Sub

        ''' <summary>
        ''' 上へ移動ボタン押下時処理
        ''' </summary>
        Public Sub Up()
            Try
                BeginOperation()
                Me.Sheets.Reentrant = False

                ' Picks the collection for the current list; it must be in the same order as the
                ' rows, because row numbers are used as collection indexes below.
                Dim zoneNames As Midarel.Entity.ZoneNameCollection = Nothing
                Select Case _zoneNameItem
                    Case ZoneNameItems.Floor
                        zoneNames = Me.Settings.ZoneNameSetting.FloorNames
                    Case ZoneNameItems.Area
                        zoneNames = Me.Settings.ZoneNameSetting.AreaNames
                    Case ZoneNameItems.MonthlyReportTenant
                        zoneNames = Me.Settings.ZoneNameSetting.MonthlyReportTenants
                    Case ZoneNameItems.Tenant
                        zoneNames = Me.Settings.ZoneNameSetting.TenantNames
                End Select

                With Me.Sheets
                    Dim topRow As Integer = .GetSelectedTopRow
                    Dim bottomRow As Integer = .GetSelectedBottomRow

                    ' Moving the block up means moving the single row above it (topRow - 1) to
                    ' below it, so topRow must be at least 1.
                    Dim rowData As Row = .Rows(topRow - 1)
                    Dim entity As ZoneNameEntity = CType(rowData.Tag, ZoneNameEntity)

                    ' Example: with rows 3 to 5 selected, the entity of row 2 is removed, the
                    ' block shifts to indexes 2 to 4, and inserting at 5 puts the moved entity
                    ' after them.
                    zoneNames.Remove(entity)
                    zoneNames.Insert(bottomRow, entity)

                    ' Only rows topRow - 1 to bottomRow changed, so only they are rewritten from
                    ' the collection, Tags included.
                    For row As Integer = topRow - 1 To bottomRow
                        SetData(row, zoneNames(row))
                    Next

                    .ActivePosition = New Position(.ActivePosition.Column, topRow - 1)
                    ' The selection follows the block one row up; in the example, rows 2 to 4.
                    .UIReSelection(New Range(0, topRow - 1, .MaxColumns - 1, bottomRow - 1, RangeStyle.Row))
                End With
            Finally
                Me.Sheets.Reentrant = True
                EndOperation()
            End Try
        End Sub

        ''' <summary>
        ''' 下へ移動ボタン押下時処理
        ''' </summary>
        Public Sub Down()
            Try
                BeginOperation()
                Me.Sheets.Reentrant = False

                Dim zoneNames As Midarel.Entity.ZoneNameCollection = Nothing
                Select Case _zoneNameItem
                    Case ZoneNameItems.Floor
                        zoneNames = Me.Settings.ZoneNameSetting.FloorNames
                    Case ZoneNameItems.Area
                        zoneNames = Me.Settings.ZoneNameSetting.AreaNames
                    Case ZoneNameItems.MonthlyReportTenant
                        zoneNames = Me.Settings.ZoneNameSetting.MonthlyReportTenants
                    Case ZoneNameItems.Tenant
                        zoneNames = Me.Settings.ZoneNameSetting.TenantNames
                End Select

                With Me.Sheets
                    Dim topRow As Integer = .GetSelectedTopRow
                    Dim bottomRow As Integer = .GetSelectedBottomRow

                    ' Mirror of Up: the row just below the block (bottomRow + 1, which must exist)
                    ' is moved in front of it.
                    Dim rowData As Row = .Rows(bottomRow + 1)
                    Dim entity As ZoneNameEntity = CType(rowData.Tag, ZoneNameEntity)

                    zoneNames.Remove(entity)
                    ' Example: with rows 3 to 5 selected, the entity of row 6 is removed and
                    ' inserted at index 3, so the block moves to indexes 4 to 6.
                    zoneNames.Insert(topRow, entity)

                    ' Only rows topRow to bottomRow + 1 changed, so only they are rewritten, Tags
                    ' included.
                    For row As Integer = topRow To bottomRow + 1
                        SetData(row, zoneNames(row))
                    Next

                    .ActivePosition = New Position(.ActivePosition.Column, topRow + 1)

                    ' The selection follows the block one row down; in the example, rows 4 to 6.
                    .UIReSelection(New Range(0, topRow + 1, .MaxColumns - 1, bottomRow + 1, RangeStyle.Row))
                End With
            Finally
                Me.Sheets.Reentrant = True
                EndOperation()
            End Try
        End Sub

        ''' <summary>
        ''' 画面に値の設定
        ''' </summary>
        Public Overrides Sub SetValue()

            Try
                BeginOperation()
                Me.Sheets.Reentrant = False
                _isRun = True

                With Me.Sheets
                    'スプレッドクリア
                    .MaxRows = 0

                    Dim zoneNames As New Midarel.Entity.ZoneNameCollection

                    Select Case _zoneNameItem
                        Case ZoneNameItems.Floor
                            zoneNames = Me.Settings.ZoneNameSetting.FloorNames
                        Case ZoneNameItems.Area
                            zoneNames = Me.Settings.ZoneNameSetting.AreaNames
                        Case ZoneNameItems.MonthlyReportTenant
                            zoneNames = Me.Settings.ZoneNameSetting.MonthlyReportTenants
                        Case ZoneNameItems.Tenant
                            zoneNames = Me.Settings.ZoneNameSetting.TenantNames
                    End Select

                    ' The Name column's byte limit is applied before the rows are filled.
                    ChangeInputLimit(ZoneNameSettingColumns.Name)

                    ' Rows are added one at a time and filled by SetData, so row i always holds
                    ' collection entry i.
                    For row As Integer = 0 To zoneNames.Count - 1
                        With Me.Sheets
                            '「シート」に行を追加
                            .MaxRows += 1

                        End With

                        Dim rowIndex As Integer = Me.Sheets.MaxRows - 1
                        Dim setZoneName As ZoneNameEntity = zoneNames(row)


                        SetData(rowIndex, setZoneName)
                    Next

                    Select Case _zoneNameItem
                        Case ZoneNameItems.Floor, ZoneNameItems.Area
                            'フロア、エリアの場合、「月報テナント」列「タリー区分」列は非表示
                            .Columns(ZoneNameSettingColumns.MonthlyReportTenantNo).Hidden = True
                            .Columns(ZoneNameSettingColumns.TallyClassification).Hidden = True
                        Case ZoneNameItems.MonthlyReportTenant
                            ' Monthly-report tenants show the tally column but not the
                            ' tenant-number column.
                            .Columns(ZoneNameSettingColumns.MonthlyReportTenantNo).Hidden = True
                            .Columns(ZoneNameSettingColumns.TallyClassification).Hidden = False
                        Case ZoneNameItems.Tenant
                            '部屋の場合、「月報テナント」列は表示
                            'タリー区分は非表示
                            .Columns(ZoneNameSettingColumns.MonthlyReportTenantNo).Hidden = False
                            .Columns(ZoneNameSettingColumns.TallyClassification).Hidden = True
                    End Select

                    'データ表示後, 1行目の名称へフォーカス設定
                    If .MaxRows > 0 Then
                        .ActivePosition = New Position(ZoneNameSettingColumns.Name, 0)
                    End If

                End With

                ' Runs after all rows are tagged; for the room list it rebuilds the tenant combo
                ' and rewrites that column.
                ChangeMonthlyReportTenantItem()

            Finally
                ' These resets run even if loading throws, so the sheet is not left with Reentrant
                ' off.
                _isRun = False

                Me.Sheets.Reentrant = True
                EndOperation()
            End Try

        End Sub

        ''' <summary>
        ''' Writes one entity into a row: the Tag, the row header and the No, Name, tenant number,
        ''' tally and display cells. SetValue, Up and Down share it, so a row's Tag and cells always
        ''' come from the same entity.
        ''' </summary>
        Private Sub SetData(ByVal row As Integer, ByVal zoneName As ZoneNameEntity)
            With Me.Sheets
                .Rows(row).Tag = zoneName

                .RowHeaders(0, row).Caption = zoneName.No.ToString
                .SetValue(ZoneNameSettingColumns.No, row, zoneName.No)
                .SetValue(ZoneNameSettingColumns.Name, row, zoneName.Name)
                .SetValue(ZoneNameSettingColumns.MonthlyReportTenantNo, _
                          row, zoneName.MonthlyReportTenantNo)
                .SetValue(ZoneNameSettingColumns.TallyClassification, _
                          row, zoneName.TallyClassification)
                .SetValue(ZoneNameSettingColumns.ListDisplayValidity, _
                          row, zoneName.ListDisplayValidity)
            End With
        End Sub

        ''' <summary>
        ''' ソート処理
        ''' </summary>
        Public Overrides Sub Sort()
            Try
                BeginOperation()

                Dim s As New SortItem(11, False, SortOrder.Asc)
                ' The sheet rows are reordered, then the collection is put in the same order.
                Me.Sheets.Sort(New SortItem() {s})

                Dim zoneNames As Midarel.Entity.ZoneNameCollection = Nothing
                Select Case _zoneNameItem
                    Case ZoneNameItems.Floor
                        zoneNames = Me.Settings.ZoneNameSetting.FloorNames
                    Case ZoneNameItems.Area
                        zoneNames = Me.Settings.ZoneNameSetting.AreaNames
                    Case ZoneNameItems.MonthlyReportTenant
                        zoneNames = Me.Settings.ZoneNameSetting.MonthlyReportTenants
                    Case ZoneNameItems.Tenant
                        zoneNames = Me.Settings.ZoneNameSetting.TenantNames
                End Select
                ' Each entity is removed and re-appended in row order, so after the loop the
                ' collection follows the sheet. Example: collection A, B with rows B, A: B moves
                ' to the end (A, B), then A does (B, A). Entities with no row stay ahead of all
                ' the others.
                For row As Integer = 0 To Me.Sheets.MaxRows - 1
                    Dim zn As ZoneNameEntity = CType(Me.Sheets.Rows(row).Tag, ZoneNameEntity)
                    zoneNames.Remove(zn)
                    zoneNames.Add(zn)
                Next

            Finally
                EndOperation()
            End Try
        End Sub

        ''' <summary>
        ''' Used by Remove through Array.Sort: negative, zero or positive as range x starts above,
        ''' on the same row as, or below range y.
        ''' </summary>
        Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements System.Collections.IComparer.Compare
            Return CType(x, Range).TopRow - CType(y, Range).TopRow
        End Function

        ''' <summary>入力制限変更</summary>
        ''' <param name="column">列(絶対値)</param>
        Private Sub ChangeInputLimit(ByVal column As Int32)
            With Me.Sheets

                ' The form's name is the screen key; a sheet not placed on a form looks up its
                ' limit with an empty screen id.
                Dim screenId As String = If(.FindForm IsNot Nothing, .FindForm.Name, "")
                Dim inputLimit As SheetInputEntity _
                    = .SheetSetting.GetInputLimit(screenId, .Name, Convert.ToString(column), "*", Convert.ToString(CInt(_zoneNameItem)))

                '入力制限がある場合
                If inputLimit IsNot Nothing Then

                    ' Only when a limit exists: the column's editor, which must be a TextEditor,
                    ' gets a MaxLength counted in bytes rather than characters.
                    Dim editor As GrapeCity.Win.ElTabelleSheet.Editors.TextEditor = CType(.Columns(column).Editor, GrapeCity.Win.ElTabelleSheet.Editors.TextEditor)
                    editor.MaxLength = inputLimit.LimitInputByte
                    'バイト制限
                    editor.LengthAsByte = True
                    ' Assigned back so the column takes the changed editor.
                    .Columns(column).Editor = editor

                End If
            End With
        End Sub

        ''' <summary>
        ''' For the room list only: rebuilds the tenant-number combo from the current monthly-report
        ''' tenants and re-applies each row's value; other lists leave the column untouched. Add,
        ''' Insert and SetValue call it after tagging rows.
        ''' </summary>
        Public Sub ChangeMonthlyReportTenantItem()
            If _zoneNameItem = ZoneNameItems.Tenant Then
                Dim tenantColumn As Column = Me.Sheets.Columns(ZoneNameSettingColumns.MonthlyReportTenantNo)
                Dim comboEditor As GrapeCity.Win.ElTabelleSheet.Editors.SuperiorComboEditor = _
                    CType(Me.Sheets.CloneEditor(tenantColumn), GrapeCity.Win.ElTabelleSheet.Editors.SuperiorComboEditor)
                ' With ValueAsIndex off the cell value is the tenant's No rather than its position
                ' in the item list, so skipped tenants do not shift the other values.
                comboEditor.ValueAsIndex = False

                Dim items As New List(Of GrapeCity.Win.ElTabelleSheet.Editors.ComboItem)
                ' The editor's first item is kept (cloned) at the top; all others are replaced.
                items.Add(comboEditor.Items(0).Clone())

                For Each zoneName As ZoneNameEntity In Me.Settings.ZoneNameSetting.MonthlyReportTenants
                    ' Tenants set to NotDisplay get no item; a room that refers to one still keeps
                    ' that number in its entity.
                    If zoneName.ListDisplayValidity <> ListDisplays.NotDisplay Then
                        Dim item As New GrapeCity.Win.ElTabelleSheet.Editors.ComboItem
                        item.Content = zoneName.Name
                        item.Value = zoneName.No
                        items.Add(item)
                    End If
                Next

                comboEditor.Items.Clear()
                comboEditor.Items.AddRange(items.ToArray())
                Me.Sheets.Columns(ZoneNameSettingColumns.MonthlyReportTenantNo).Editor = comboEditor

                ' Every row's value is set again so the cells match the new items; each row must
                ' already carry its entity in Tag.
                For row As Integer = 0 To Me.Sheets.Rows.Count - 1
                    Dim zoneName As ZoneNameEntity = CType(Me.Sheets.Rows(row).Tag, ZoneNameEntity)
                    Me.Sheets.SetValue(tenantColumn.Index, row, zoneName.MonthlyReportTenantNo)
                Next

                tenantColumn.Enabled = True
            End If
        End Sub

        ''' <summary>
        ''' list名称設定エンティティのNoを採番する
        ''' </summary>
        ''' <returns>採番する№</returns>
        Private Function GetNewNo() As Integer
            '呼出し側の一覧を取得する
            Dim zoneNames As Midarel.Entity.ZoneNameCollection = Nothing
            ' Scans numbers upward from 1 and returns the first not used by any entry; for example
            ' Nos 1, 2 and 4 give 3. The loop ends because the collection holds finitely many
            ' numbers.
            Select Case _zoneNameItem
                Case ZoneNameItems.Floor
                    zoneNames = Me.Settings.ZoneNameSetting.FloorNames
                Case ZoneNameItems.Area
                    zoneNames = Me.Settings.ZoneNameSetting.AreaNames
                Case ZoneNameItems.MonthlyReportTenant
                    zoneNames = Me.Settings.ZoneNameSetting.MonthlyReportTenants
                Case ZoneNameItems.Tenant
                    zoneNames = Me.Settings.ZoneNameSetting.TenantNames
            End Select

            'No順に見て、空いているNoがあればそのNoを採用
            Dim number As Integer = 1
            Do While True
                Dim ng As Boolean = False
                For Each zn As ZoneNameEntity In zoneNames
                    If number = zn.No Then
                        ng = True
                        Exit For
                    End If
                Next

                If Not ng Then
                    Return number
                End If

                number += 1
            Loop
        End Function

        ''' <summary>
        ''' Hands out numbers round-robin: it searches from the stored last number plus 1 up to the
        ''' limit, then wraps to 1, and records the result as the new last number. Example: limit
        ''' 32, last 5, Nos 1 to 6 in use gives 7. It returns 0 and stores nothing when every number
        ''' from 1 to the limit is taken.
        ''' </summary>
        Private Function GetNumberingNo() As Integer
            Dim zoneNames As Midarel.Entity.ZoneNameCollection = Nothing
            Dim lastCount As Integer = 0
            Select Case _zoneNameItem
                Case ZoneNameItems.Floor
                    zoneNames = Me.Settings.ZoneNameSetting.FloorNames
                    lastCount = Me.Settings.OptionSetting.LastFloorNameNo
                Case ZoneNameItems.Area
                    zoneNames = Me.Settings.ZoneNameSetting.AreaNames
                    lastCount = Me.Settings.OptionSetting.LastAreaNameNo
                Case ZoneNameItems.MonthlyReportTenant
                    zoneNames = Me.Settings.ZoneNameSetting.MonthlyReportTenants
                    lastCount = Me.Settings.OptionSetting.LastMonthlyReportTenantNameNo
                Case ZoneNameItems.Tenant
                    zoneNames = Me.Settings.ZoneNameSetting.TenantNames
                    lastCount = Me.Settings.OptionSetting.LastTenantNameNo
            End Select

            Dim numbers As New List(Of Integer)
            For Each zn As ZoneNameEntity In zoneNames
                ' Entries numbered 0 block no number.
                If zn.No <> 0 Then
                    numbers.Add(zn.No)
                End If
            Next

            Dim number As Integer = 0
            Dim maxCount As Integer = _maxNameCount(_zoneNameItem)
            ' A last number at or above the limit would leave nothing for the first pass, so the
            ' search restarts from 1; last 32 with limit 32 starts at 1.
            If lastCount >= maxCount Then lastCount = 0

            For i As Integer = lastCount + 1 To maxCount
                If Not numbers.Contains(i) Then
                    number = i
                    Exit For
                End If
            Next
            If number = 0 Then
                ' The second pass covers 1 to lastCount, the numbers below the starting point.
                For i As Integer = 1 To lastCount
                    If Not numbers.Contains(i) Then
                        number = i
                        Exit For
                    End If
                Next
            End If

            If number = 0 Then
                Return 0
            End If

            ' Stored so the next call continues after this number instead of filling the smallest
            ' gap.
            Select Case _zoneNameItem
                Case ZoneNameItems.Floor
                    Me.Settings.OptionSetting.LastFloorNameNo = number
                Case ZoneNameItems.Area
                    Me.Settings.OptionSetting.LastAreaNameNo = number
                Case ZoneNameItems.MonthlyReportTenant
                    Me.Settings.OptionSetting.LastMonthlyReportTenantNameNo = number
                Case ZoneNameItems.Tenant
                    Me.Settings.OptionSetting.LastTenantNameNo = number
            End Select
            Return number
        End Function

        ''' <summary>
        ''' Renumbers the entries 1 to n in current row order and returns a map from each old No to
        ''' its new one. Old Nos must be distinct, since Dictionary.Add throws on a repeated key.
        ''' The last number for the list becomes n, or 0 for an empty sheet; for monthly-report
        ''' tenants, room references are remapped through the same map.
        ''' </summary>
        Public Function AgainAllNumberingNo() As Dictionary(Of Integer, Integer)
            Try
                Me.Sheets.BeginOperation()
                Me.Sheets.Reentrant = False
                Dim lastNumber As Integer = 0

                Dim changeNoList As New Dictionary(Of Integer, Integer)

                For row As Integer = 0 To Me.Sheets.MaxRows - 1
                    Dim zn As ZoneNameEntity = CType(Me.Sheets.Rows(row).Tag, ZoneNameEntity)
                    changeNoList.Add(zn.No, row + 1)
                    ' Example: rows holding Nos 5, 2 and 9 become 1, 2 and 3, and the map sends 5
                    ' to 1, 2 to 2 and 9 to 3.
                    zn.No = row + 1
                    Me.Sheets.RowHeaders(0, row).Caption = zn.No.ToString
                    Me.Sheets.SetValue(ZoneNameSettingColumns.No, row, zn.No)
                    lastNumber = zn.No
                Next

                Select Case _zoneNameItem
                    Case ZoneNameItems.Floor
                        Me.Settings.OptionSetting.LastFloorNameNo = lastNumber
                    Case ZoneNameItems.Area
                        Me.Settings.OptionSetting.LastAreaNameNo = lastNumber
                    Case ZoneNameItems.MonthlyReportTenant
                        Me.Settings.OptionSetting.LastMonthlyReportTenantNameNo = lastNumber
                        ' Runs after the loop, when the map is complete.
                        ChangeMonthlyReportTenantNo(changeNoList)
                    Case ZoneNameItems.Tenant
                        Me.Settings.OptionSetting.LastTenantNameNo = lastNumber
                End Select
                Return changeNoList
            Finally
                Me.Sheets.Reentrant = True
                Me.Sheets.EndOperation()
            End Try
        End Function

        Public Sub CheckCopy(ByVal zoneName As String, Optional ByVal count As Integer = 1)
            ' Fails first when the sheet is already at the limit, before the selection is checked.
            Me.CheckMaxZoneName(zoneName)
            Dim topRow As Integer = Me.Sheets.GetSelectedTopRow
            Dim bottomRow As Integer = Me.Sheets.GetSelectedBottomRow
            ' Free slots (limit minus rows) must cover the whole selection, once per copy.
            ' Example: limit 32, 30 rows, 3 rows selected (or 1 row copied 3 times): 2 < 3, so
            ' M276 is raised.
            If ((Me.GetMaxZoneName - Me.Sheets.MaxRows) < ((bottomRow - topRow) + 1) * count) Then
                Throw New System.ApplicationException(Me.GetMessage(MessageID.M276, New Object() {zoneName}))
            End If

            ' Each selected name is incremented once and its length checked; M231 is raised on the
            ' first one that does not fit.
            For row As Integer = topRow To bottomRow
                Dim name As String = Me.Sheets.GetText(ZoneNameSettingColumns.Name, row)
                name = Me.GetIncrementZoneName(name)
                If Not Me.CheckStringLength(ZoneNameSettingColumns.Name, name) Then
                    Throw New System.ApplicationException(Me.GetMessage(MessageID.M231, New Object() {}))
                End If
            Next

        End Sub

        Public Sub CheckMaxZoneName(ByVal zoneName As String)
            ' Example: limit 32 with 32 rows raises M276; 31 rows pass.
            If (Me.Sheets.MaxRows >= _maxNameCount(_zoneNameItem)) Then
                Throw New System.ApplicationException(Me.GetMessage(MessageID.M276, New Object() {zoneName}))
            End If
        End Sub

        ''' <summary>
        ''' Applies an old-to-new number map to every room's tenant reference; a reference that is
        ''' not a key, including 0 unless 0 is a key, becomes 0.
        ''' </summary>
        Public Sub ChangeMonthlyReportTenantNo(ByVal changeNoList As Dictionary(Of Integer, Integer))
            For Each tenant As ZoneNameEntity In Me.Settings.ZoneNameSetting.TenantNames
                If changeNoList.ContainsKey(tenant.MonthlyReportTenantNo) Then
                    tenant.MonthlyReportTenantNo = changeNoList(tenant.MonthlyReportTenantNo)
                Else
                    tenant.MonthlyReportTenantNo = 0
                End If
            Next
        End Sub

        Public Function GetIncrementZoneName(ByVal name As String) As String
            ' Names of every entry in the current list, which the result must avoid.
            Dim zoneNameNames As New List(Of String)
            Select Case _zoneNameItem
                Case ZoneNameItems.Floor
                    zoneNameNames.AddRange(Me.Settings.ZoneNameSetting.FloorNames.GetZoneNames)
                Case ZoneNameItems.Area
                    zoneNameNames.AddRange(Me.Settings.ZoneNameSetting.AreaNames.GetZoneNames)
                Case ZoneNameItems.MonthlyReportTenant
                    zoneNameNames.AddRange(Me.Settings.ZoneNameSetting.MonthlyReportTenants.GetZoneNames)
                Case ZoneNameItems.Tenant
                    zoneNameNames.AddRange(Me.Settings.ZoneNameSetting.TenantNames.GetZoneNames)
            End Select

            ' The name is incremented at least once, then again while the result is already in the
            ' list.
            Dim incrementZoneName As String = Midarel.Common.Util.StringUtils.IncrementString(name)
            While zoneNameNames.Contains(incrementZoneName)
                incrementZoneName = Midarel.Common.Util.StringUtils.IncrementString(incrementZoneName)
            End While

            Return incrementZoneName

        End Function

        ''' <summary>
        ''' Shared across all instances: one flag, raised during Copy and SetValue and lowered in
        ''' their Finally blocks.
        ''' </summary>
        Private Shared _isRun As Boolean = False

        Public Sub SetAutoTenantName()
            Me.Settings.OptionSetting.LastTenantNameNo = 0
            ' One room is created per monthly-report tenant, with the same No (or the smallest
            ' free No when it is taken) and name and linked to it. The rooms are appended to the
            ' existing ones.
            For Each zn As ZoneNameEntity In Me.Settings.ZoneNameSetting.MonthlyReportTenants
                Dim newtenant As New ZoneNameEntity
                newtenant.No = zn.No
                ' GetEntity returns Nothing for a free number; a taken number restarts the search
                ' from 1 and takes the first free one. Example: rooms 1 to 3 exist and the tenant
                ' is No 2, so the new room gets 4.
                If Me.Settings.ZoneNameSetting.TenantNames.GetEntity(newtenant.No) IsNot Nothing Then
                    newtenant.No = 1
                    Do While Me.Settings.ZoneNameSetting.TenantNames.GetEntity(newtenant.No) IsNot Nothing
                        newtenant.No += 1
                    Loop
                End If
                newtenant.Name = zn.Name
                newtenant.MonthlyReportTenantNo = zn.No
                Me.Settings.ZoneNameSetting.TenantNames.Add(newtenant)
                ' The last room number becomes the highest No given, or 0 when there are no
                ' monthly-report tenants.
                If Me.Settings.OptionSetting.LastTenantNameNo < newtenant.No Then
                    Me.Settings.OptionSetting.LastTenantNameNo = newtenant.No
                End If
            Next
            ' Rebuilds the sheet from the updated room list so the new rooms show.
            Me.SetValue()

        End Sub

    End Class

End Namespace
