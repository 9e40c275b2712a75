' Drives the outdoor-unit grid. Each parent row carries an OutdoorSetting in its Tag and mirrors
' it in Settings.OutdoorSettings. The combined-model child rows below a parent have no such Tag,
' are disabled, and point back to the parent through its No in column 10 and its server in column
' 0. Add, Insert, Copy and Remove change the rows and the collection together, then renumber
' column 11 and the row headers through NumberingModelID and, for WebBased systems, column 9
' through NumberingSerialNo. MaxParentUnit and MaxSerialNo give the per-type limits, which
' CheckCopy, CheckMaxOutdoor and CheckInterfaceCount enforce by throwing, while the shared _isRun
' flag lets bulk operations hold back numbering until they finish.
Option Strict On

Imports GrapeCity.Win.ElTabelleSheet
Imports GrapeCity.Win.ElTabelleSheet.Editors

Imports VALRIVIA.Framework.UI
Imports VALRIVIA.Framework.Util

Imports Midarel.Entity
Imports Midarel.SFC.Utility

Namespace Sheets
    ''' <summary>
    ''' Implements IComparer so that Remove can sort the selected row ranges by TopRow before
    ''' deleting; Compare casts both arguments to Range.
    ''' </summary>
    Public Class OutdoorSheets
        Inherits AbstractSheets
        Implements IComparer

#Region "Constructor"

        Public Sub New(ByVal sheets As UI.Forms.Control.SettingSheet, ByVal settings As Midarel.Entity.Settings)
            MyBase.New(sheets, settings)
        End Sub

#End Region

#Region "Fields"

        Private Const OutdoorMaxUnit As Integer = 2048
        Private Const OutdoorMaxUnitTsc As Integer = 512
        Private Const OutdoorMaxUnitCm As Integer = 128
        Private Const OutdoorMaxParentUnit As Integer = 48
        Private Const OutdoorMaxParentUnitTsc As Integer = 24
        Private Const OutdoorMaxParentUnitCm As Integer = 48
        Private Const OutdoorMaxParentUnitBac As Integer = 64
        Private Const OutdoorMaxSerialNo As Integer = 512
        Private Const OutdoorMaxSerialNoTsc As Integer = 512
        Private Const OutdoorMaxSerialNoTscCT As Integer = 64 * 3
        Private Const OutdoorMaxSerialNoTscCT128 As Integer = 48
        Private Const OutdoorMaxSerialNoCm As Integer = 48
        Private Const OutdoorMaxSerialNoBac As Integer = 8 * 8 + 3
        ''' <summary>
        ''' The numbers 61, 62 and 63 are treated as taken by NumberingSerialNoMissing, and by
        ''' NumberingSerialNoMissingTsc unless the touch screen is a new version; CheckOutdoorNo
        ''' reports them.
        ''' </summary>
        Private Const OutdoorNoGeneralPurpose As Integer = 62
        Private Const OutdoorNoHeatExchange As Integer = 63
        Private Const OutdoorNoCustomIndoor As Integer = 61
        ''' <summary>
        ''' Hard limit of outdoor parents sharing one server and interface pair; CheckCopy and
        ''' CheckInterfaceCount throw M274 once a pair would go above it.
        ''' </summary>
        Private Const OutdoorMaxSameLine As Integer = 24
        ''' <summary>
        ''' Soft limit for the same pair; in CheckCopy, going above it only produces the M283
        ''' warning text.
        ''' </summary>
        Private Const OutdoorCautionCount As Integer = 16
        ''' <summary>
        ''' Shared across every instance, so a bulk operation on one sheet also silences
        ''' NumberingModelID, the NumberingSerialNo methods and the guarded BeginOperation calls on
        ''' any other instance until the flag is reset. Copy, SetValue,
        ''' ChangePowerMeterChannelItem(), the missing-number methods and ChangeRunning set and
        ''' clear it.
        ''' </summary>
        Private Shared _isRun As Boolean = False

#End Region

#Region "Property"

        '''-------------------------------------------------------------------------------
        ''' <summary>
        '''     MaxParentUnit プロパティを取得します。
        ''' </summary>
        '''-------------------------------------------------------------------------------
        Default Public ReadOnly Property MaxParentUnit(ByVal serverIndex As Integer) As Integer
            Get
                ' Default indexed property, so indexing an instance by server index yields this
                ' limit. For TouchScreen it scales with the chosen intelligent server's
                ' TcsNetCount: two nets give 24 * 2 = 48. 1Series and 128 use the controller's
                ' count instead, MultiRemote reads the system default, and every other type uses
                ' the fixed 48 or 64.
                Select Case Settings.SystemType
                    Case SystemTypes.TouchScreen
                        Return OutdoorMaxParentUnitTsc * Settings.IntelligentServerSettings(serverIndex).TcsNetCount
                    Case SystemTypes.TouchScreen1Series, SystemTypes.TouchScreen128
                        Return OutdoorMaxParentUnitTsc * Settings.ControllerSetting.TcsNetCount
                    Case SystemTypes.Compliant, SystemTypes.Compliant0Series, SystemTypes.Compliant1Series,
                         SystemTypes.Compliant
                        Return OutdoorMaxParentUnit
                    Case SystemTypes.Bacnet
                        Return OutdoorMaxParentUnitBac
                    Case SystemTypes.MultiRemote
                        Return GetSystemDefault().MaximumAllOutdoorCount
                    Case Else
                        Return OutdoorMaxParentUnit
                End Select
            End Get
        End Property

        '''-------------------------------------------------------------------------------
        ''' <summary>
        '''     MaxSerialNo プロパティを取得します。
        ''' </summary>
        '''-------------------------------------------------------------------------------
        Public ReadOnly Property MaxSerialNo(Optional ByVal systemDefault As SFC.Entity.SystemModelDefault = Nothing) As Integer
            Get
                ' Upper bound for the numbers the two missing-number methods hand out in column 9.
                ' For TouchScreen and 1Series it depends on CheckTouchScreenNewVersion, giving 64
                ' * 3 = 192 when true and 512 otherwise.
                Select Case Settings.SystemType
                    Case SystemTypes.TouchScreen, SystemTypes.TouchScreen1Series
                        If SettingUtility.CheckTouchScreenNewVersion(Settings) Then
                            Return OutdoorMaxSerialNoTscCT
                        Else
                            Return OutdoorMaxSerialNoTsc
                        End If
                    Case SystemTypes.TouchScreen128
                        Return OutdoorMaxSerialNoCm
                    Case SystemTypes.Compliant, SystemTypes.Compliant0Series, SystemTypes.Compliant1Series,
                         SystemTypes.Compliant
                        Return OutdoorMaxSerialNoCm
                    Case SystemTypes.Bacnet
                        Return OutdoorMaxSerialNoBac
                    Case SystemTypes.MultiRemote
                        ' Passing a systemDefault saves loading it again; when omitted it is
                        ' fetched here, and only its MaximumAllOutdoorCount is used.
                        If systemDefault Is Nothing Then systemDefault = GetSystemDefault()
                        Return systemDefault.MaximumAllOutdoorCount
                    Case Else
                        Return OutdoorMaxSerialNoTsc
                End Select
            End Get
        End Property

#End Region

#Region "Methods"

        ''' <summary>
        ''' Appends one empty parent row at the end and pairs it with a new OutdoorSetting added to
        ''' the end of Settings.OutdoorSettings. The Tag link set here is what every other method
        ''' uses to tell parent rows from combined child rows.
        ''' </summary>
        Public Overrides Sub Add()
            Try
                BeginOperation()
                With Me.Sheets
                    .MaxRows += 1
                    Dim row As Integer = .MaxRows - 1

                    ' Focus goes to the first data column that may be visible, because
                    ' ChangeOutdoorHidden hides column 0 for most system types.
                    If Me.Sheets.Columns(0).Hidden Then
                        Me.Sheets.ActivePosition = New Position(1, row)
                    Else
                        Me.Sheets.ActivePosition = New Position(0, row)
                    End If

                    Dim outdoor As New OutdoorSetting
                    Settings.OutdoorSettings.Add(outdoor)
                    Me.Sheets.Rows(Me.Sheets.MaxRows - 1).Tag = outdoor

                    Select Case Settings.SystemType
                        ' ＩＰセントラル
                        Case SystemTypes.WebBased
                            ' For WebBased, the server cell is 0 when integration is not allowed
                            ' and 1 when exactly one gateway exists; with several gateways it is
                            ' left unset for the user to choose.
                            If Settings.SystemSetting.IntegrationServer <> Permissions.Allowed Then
                                Me.Sheets.SetValue(0, row, 0)
                            ElseIf Settings.SystemSetting.GatewayCount = 1 Then
                                Me.Sheets.SetValue(0, row, 1)
                            End If
                        Case Else
                            ' ServerIndexのデフォルト値はTouchScreen:1, Compliant:複数サーバの場合はローカルサーバ, 単一サーバの場合は0
                            If Settings.SystemType = SystemTypes.TouchScreen Then
                                ' TouchScreen, single-gateway Bacnet and MultiRemote start on
                                ' server 1; other types take the Server of the freshly created
                                ' setting.
                                Me.Sheets.SetValue(0, row, 1)
                            ElseIf Settings.SystemType = SystemTypes.Bacnet AndAlso Settings.SystemSetting.GatewayCount = 1 Then
                                Me.Sheets.SetValue(0, row, 1)
                            ElseIf Settings.SystemType = SystemTypes.MultiRemote Then
                                Me.Sheets.SetValue(0, row, 1)
                            Else
                                Me.Sheets.SetValue(0, row, outdoor.Server)
                            End If
                            ' The interface combo depends on the server value just written, so
                            ' ChangeInterfaceItem must come after column 0 is set.
                            Me.ChangeInterfaceItem(row)
                            Me.Sheets.SetValue(8, row, outdoor.FileWrite)
                    End Select

                    ' Power meter choices are rebuilt for the new row and the rows renumbered; the
                    ' numbering calls return at once while _isRun is set.
                    Me.ChangePowerMeterChannelItem(row)
                    Me.NumberingModelID()
                    If Settings.SystemType = SystemTypes.WebBased Then
                        Me.NumberingSerialNo()
                    End If
                End With
            Finally
                EndOperation()
            End Try
        End Sub

        ''' <summary>
        ''' Duplicates the parent on the active row into a new row at the end of the sheet, backed
        ''' by a clone appended to Settings.OutdoorSettings. Only the active row is copied, not its
        ''' combined child rows. _isRun is held for the whole copy so numbering is not run for it;
        ''' Copy(count) renumbers once afterwards.
        ''' </summary>
        Public Overrides Sub Copy()
            Try
                _isRun = True
                BeginOperation()

                With Me.Sheets
                    Dim outdoor As OutdoorSetting
                    Dim newOutdoor As OutdoorSetting
                    Dim range As Range
                    Dim position As Position

                    ' Insert a line
                    .MaxRows += 1

                    ' New setting
                    outdoor = CType(.Rows(.ActivePosition.Row).Tag, OutdoorSetting)
                    ' The new row is tagged with the clone rather than the source setting, and the
                    ' clone is what joins the collection.
                    newOutdoor = outdoor.Clone()
                    Settings.OutdoorSettings.Add(newOutdoor)
                    .Rows(.MaxRows - 1).Tag = newOutdoor
                    ChangePowerMeterChannelItem(Me.Sheets.MaxRows - 1)

                    ' Copy
                    range = New Range(0, .ActivePosition.Row, .Columns.Count - 1, .ActivePosition.Row)
                    position = New Position(0, .MaxRows - 1)
                    ' Values and cell notes are copied from the whole source row into the new last
                    ' row in two passes, one per DataTransferMode.
                    .Copy(range, position, DataTransferMode.Value)
                    .Copy(range, position, DataTransferMode.Note)

                    ' ユニットＮｏ．
                    If Not String.IsNullOrEmpty(outdoor.UnitName) AndAlso _
                    NumberUtils.IsNumeric(outdoor.UnitName.Substring(outdoor.UnitName.Length - 1, 1)) Then
                        ' The unit name in column 5 is advanced through IncrementString only when
                        ' its last character is numeric; an empty name or one ending otherwise
                        ' keeps the copied text.
                        Me.Sheets.SetValue(5, position.Row, Common.Util.StringUtils.IncrementString(outdoor.UnitName))
                    End If
                    ' ライン
                    Dim lineAddress As Integer = outdoor.LineAddress + 1
                    ' The copy gets the next line address, capped per system type. WebBased, the
                    ' Compliant types, Bacnet and MultiRemote stop at 28, so a source on 28 gives
                    ' 29, then back to 28. All other types stop at 32.
                    Me.Sheets.SetValue(2, position.Row, lineAddress)
                    Select Case Settings.SystemType
                        Case SystemTypes.WebBased, SystemTypes.Compliant1Series, SystemTypes.Compliant, _
                        SystemTypes.Compliant0Series, SystemTypes.Bacnet, SystemTypes.MultiRemote
                            If lineAddress >= 29 Then
                                lineAddress = 28
                                Me.Sheets.SetValue(2, position.Row, lineAddress)
                            End If

                        Case Else
                            If lineAddress >= 33 Then
                                lineAddress = 32
                                Me.Sheets.SetValue(2, position.Row, lineAddress)
                            End If

                    End Select
                    ' 連番
                    Me.Sheets.SetValue(9, position.Row, 0)

                    ' Column 9 was just reset to 0 and the object serial list is cleared, so the
                    ' copy inherits none of the source's numbers; 0 is the value the
                    ' missing-number methods treat as unassigned.
                    newOutdoor.ObjectSerialNoList.Clear()

                    ' The active cell moves to the copy, at column 1 for types whose column 0 is
                    ' hidden. For Bacnet with TouchScreenTypeCT, ChangeOutdoorHidden also hides
                    ' column 1, so the first visible column is looked up instead.
                    Select Case Settings.SystemType
                        Case SystemTypes.TouchScreen, _
                             SystemTypes.TouchScreen1Series
                            .ActivePosition = New Position(1, position.Row)
                        Case SystemTypes.TouchScreen128
                            .ActivePosition = New Position(1, position.Row)
                        Case SystemTypes.Bacnet
                            If Settings.ServerType = ServerTypes.TouchScreenTypeCT Then
                                MoveToFirstVisibleColumn(position.Row)
                            Else
                                .ActivePosition = New Position(1, position.Row)
                            End If
                        Case SystemTypes.MultiRemote
                            .ActivePosition = New Position(1, position.Row)
                        Case Else
                            .ActivePosition = New Position(0, position.Row)
                    End Select
                End With
            Finally
                EndOperation()
                ' Cleared even when the copy throws; otherwise numbering would stay suppressed for
                ' every instance.
                _isRun = False
            End Try
        End Sub

        ''' <summary>
        ''' Copies each selected parent row count times. The selection bounds are read once before
        ''' the loop, so rows appended by Copy fall after endRow and are never copied again. Each
        ''' parent is reselected before its inner loop because Copy works from the active row; the
        ''' range text is one-based, so row 4 selects "5:5". Child rows are skipped, and numbering
        ''' runs once at the end.
        ''' </summary>
        Public Overrides Sub Copy(ByVal count As Integer)
            Try
                BeginOperation()
                Me.Sheets.IsRunning = True
                Dim startRow As Integer = Me.Sheets.GetSelectedTopRow
                Dim endRow As Integer = Me.Sheets.GetSelectedBottomRow
                For row As Integer = startRow To endRow
                    If TypeOf Me.Sheets.Rows(row).Tag Is OutdoorSetting Then
                        Me.Sheets.UIReSelection(New Range(String.Format("{0}:{0}", row + 1)))
                        For i As Integer = 0 To count - 1
                            Me.Copy()
                        Next
                    End If
                Next
                NumberingModelID()
                If Settings.SystemType = SystemTypes.WebBased Then
                    NumberingSerialNo()
                End If
            Finally
                Me.Sheets.IsRunning = False
                EndOperation()
            End Try
        End Sub

        ''' <summary>
        ''' Throws M225 when a selected combined child row's parent is not also selected. A child
        ''' matches a parent when the parent's Server equals the child's column 0 value and its No
        ''' equals the child's column 10 value. Every child rescans the whole selection. A selection
        ''' with no child rows, or an empty one, passes.
        ''' </summary>
        Public Sub CheckRangeInFamily()
            'Get select row
            For Each selectRange As Range In Me.Sheets.GetSelectedRows
                For j As Integer = selectRange.TopRow To selectRange.BottomRow
                    If Not TypeOf Me.Sheets.Rows(j).Tag Is OutdoorSetting Then
                        Dim server As Integer = CType(Me.Sheets.GetValue(0, j), Integer)
                        Dim unitNo As Integer = 0
                        Integer.TryParse(Me.Sheets.GetText(1, j), unitNo)
                        Dim line As Integer = CType(Me.Sheets.GetValue(2, j), Integer)
                        Dim parentNo As Integer = CType(Me.Sheets.GetValue(10, j), Integer)

                        'Check select outdoor
                        Dim outdoorIsExists As Boolean = False
                        For Each checkRange As Range In Me.Sheets.GetSelectedRows
                            For k As Integer = checkRange.TopRow To checkRange.BottomRow
                                If TypeOf Me.Sheets.Rows(k).Tag Is OutdoorSetting Then
                                    Dim outdoor As OutdoorSetting = CType(Me.Sheets.Rows(k).Tag, OutdoorSetting)
                                    If outdoor.Server = server AndAlso outdoor.No = parentNo Then
                                        outdoorIsExists = True
                                        Exit For
                                    End If
                                End If
                            Next
                            ' Exit For leaves only the inner loop, so the flag is tested again
                            ' here to stop scanning the remaining ranges.
                            If outdoorIsExists Then Exit For
                        Next
                        If Not outdoorIsExists Then
                            Throw New ApplicationException(GetMessage(MessageID.M225))
                        End If
                    End If
                Next
            Next
        End Sub

        ''' <summary>
        ''' 最大室外機数をチェックします。
        ''' </summary>
        ''' <param name="serverIndex">サーバインデックス</param>
        ''' <remarks>最大室外機数を超過した場合例外をスローします。</remarks>
        Public Sub CheckMaxOutdoor(ByVal serverIndex As Integer)
            ' Throws once the collection already holds the limit, before one more is added: with a
            ' limit of 48, 47 settings pass and 48 throw. The count covers every setting in the
            ' collection, not only those on serverIndex.
            Dim maxOutdoor As Integer = Me.MaxParentUnit(serverIndex)
            If maxOutdoor <= Me.Settings.OutdoorSettings.Count Then
                Throw New ApplicationException(GetMessage(MessageID.M288, maxOutdoor))
            End If
        End Sub


        '''-------------------------------------------------------------------------------
        ''' <summary>
        '''     室外機数を超える場合のメッセージを取得します。
        ''' </summary>
        '''-------------------------------------------------------------------------------
        Public Function CheckCopy(ByVal serverIndex As Integer, Optional ByVal copyCount As Integer = 1) As String
            ' The family check runs first, so a bad selection throws M225 before any limit is
            ' checked.
            CheckRangeInFamily()

            'メッセージ取得
            Dim maxParentMessage As String = String.Empty
            ' Picks the wording for the interface limit messages. MultiRemote uses M273; every
            ' other type ends with M272, Case Else through the jump and the listed types by
            ' falling through to the line below.
            Select Case Settings.SystemType
                Case SystemTypes.TouchScreen, SystemTypes.TouchScreen1Series
                Case SystemTypes.TouchScreen128
                Case SystemTypes.Compliant, SystemTypes.Compliant0Series, SystemTypes.Compliant1Series,
                     SystemTypes.Compliant
                Case SystemTypes.Bacnet
                Case SystemTypes.MultiRemote
                    maxParentMessage = GetMessage(MessageID.M273)
                    GoTo endSub
                Case Else
                    maxParentMessage = GetMessage(MessageID.M272)
                    GoTo endSub
            End Select
            maxParentMessage = GetMessage(MessageID.M272)

endSub:
            Dim sr As Integer = Me.Sheets.GetSelectedTopRow
            Dim er As Integer = Me.Sheets.GetSelectedBottomRow
            Dim count As Integer = 0
            Dim maxOutdoor As Integer = Me.MaxParentUnit(serverIndex)
            Dim ifCount As New Dictionary(Of String, Integer)
            ' Create dictionary for 16impacts check
            For row As Integer = sr To er
                If TypeOf Me.Sheets.Rows(row).Tag Is OutdoorSetting Then
                    count += copyCount
                    ' Each selected parent row counts once per copy against the limit. Example:
                    ' limit 48, 46 units present and 3 rows selected; the third row fails because
                    ' 46 + 3 = 49.
                    If maxOutdoor < Settings.OutdoorSettings.Count + count Then
                        Throw New ApplicationException(GetMessage(MessageID.M288, maxOutdoor))
                    End If
                    Dim outdoor As OutdoorSetting = CType(Me.Sheets.Rows(row).Tag, OutdoorSetting)
                    ' CheckIncrementStringLength is called with 5 and the unit name; a False
                    ' result throws M231.
                    If Not CheckIncrementStringLength(5, outdoor.UnitName) Then
                        Throw New ApplicationException(GetMessage(MessageID.M231))
                    End If
                    ' The key is "server,interface" text so that it can be split back into the two
                    ' numbers below.
                    Dim ifKey = String.Format("{0},{1}", outdoor.Server, outdoor.InterfaceNo)
                    If ifCount.ContainsKey(ifKey) Then
                        ifCount(ifKey) += copyCount
                    Else
                        ifCount.Add(ifKey, copyCount)
                    End If
                End If
            Next

            Dim warningMessage As String = String.Empty
            ' Check 16impacts
            For Each i As String In ifCount.Keys
                Dim keys() As String = i.Split(","c)
                Dim outdoorCount As Integer = Settings.OutdoorSettings.GetOutdoorListToInterface(Convert.ToInt32(keys(0)), Convert.ToInt32(keys(1))).Count
                If outdoorCount + ifCount(i) > OutdoorMaxSameLine Then
                    Throw New ApplicationException(GetMessage(MessageID.M274, maxParentMessage, OutdoorMaxSameLine))
                ElseIf outdoorCount + ifCount(i) > OutdoorCautionCount Then
                    warningMessage = GetMessage(MessageID.M283, maxParentMessage, OutdoorCautionCount, OutdoorCautionCount + 1)
                End If
            Next
            Return warningMessage
        End Function

        ''' <summary>
        ''' Deletes every selected row with its combined children from the sheet, and the parent
        ''' setting from Settings.OutdoorSettings. The ranges are sorted by TopRow through Compare,
        ''' so that remove, the number of rows already deleted, can map each original row index to
        ''' its current position.
        ''' </summary>
        Public Overrides Sub Remove()
            Try
                BeginOperation()
                Me.Sheets.IsRunning = True
                Dim ranges As Range() = Me.Sheets.GetSelectedRows
                System.Array.Sort(ranges, Me)
                Dim remove As Integer = 0
                For Each range As Range In ranges
                    For row = range.TopRow To range.BottomRow
                        ' row - remove is the current index of an original row. The children are
                        ' deleted first, then the parent; remove grows by the children plus one,
                        ' and row skips the children's original indexes. Example: a parent on row
                        ' 2 with children on 3 and 4 removes 2 children, remove becomes 3 and row
                        ' jumps to 4, so a selection of rows 2 to 4 ends after one pass.
                        Dim checkRow As Row = Me.Sheets.Rows(row - remove)
                        Dim count As Integer = DeleteCombinatedModel(checkRow.Index)

                        Dim outdoor As OutdoorSetting = CType(checkRow.Tag, OutdoorSetting)
                        Settings.OutdoorSettings.Remove(outdoor)
                        ' The children go before the parent row, because DeleteCombinatedModel
                        ' finds them by scanning from the parent's index and reads the parent's
                        ' Tag.
                        Me.Sheets.RemoveRow(checkRow.Index, 1, False)
                        remove += count + 1
                        row += count
                    Next
                Next
                NumberingModelID()
                If Settings.SystemType = SystemTypes.WebBased Then
                    NumberingSerialNo()
                End If
            Finally
                Me.Sheets.IsRunning = False
                EndOperation()
            End Try
        End Sub

        ''' <summary>
        ''' Inserts an empty parent row above the active row, and puts the new setting in the
        ''' collection at the index of the active row's setting, so collection order follows parent
        ''' order on the sheet. The active row must carry an OutdoorSetting for that index to be
        ''' found. Default values then follow the same rules as Add.
        ''' </summary>
        Public Overrides Sub Insert()
            Try
                BeginOperation()
                ' The active row's setting is read before InsertRow, since after the insert the
                ' active index holds the new empty row.
                Dim indexOutdoor As OutdoorSetting = CType(Me.Sheets.Rows(Me.Sheets.ActivePosition.Row).Tag, OutdoorSetting)

                With Me.Sheets
                    Dim row As Integer = .ActivePosition.Row

                    .InsertRow(row, False)

                    If Me.Sheets.Columns(0).Hidden Then
                        Me.Sheets.ActivePosition = New Position(1, row)
                    Else
                        Me.Sheets.ActivePosition = New Position(0, row)
                    End If

                    Dim outdoor As New OutdoorSetting
                    Dim indexOf As Integer = Settings.OutdoorSettings.IndexOf(indexOutdoor)
                    Settings.OutdoorSettings.Insert(indexOf, outdoor)
                    .Rows(row).Tag = outdoor

                    Select Case Settings.SystemType
                        ' ＩＰセントラル
                        Case SystemTypes.WebBased
                            If Settings.SystemSetting.IntegrationServer <> Permissions.Allowed Then
                                Me.Sheets.SetValue(0, row, 0)
                            ElseIf Settings.SystemSetting.GatewayCount = 1 Then
                                Me.Sheets.SetValue(0, row, 1)
                            End If
                        Case Else
                            ' ServerIndexのデフォルト値はTouchScreen:1, Compliant:複数サーバの場合はローカルサーバ, 単一サーバの場合は0
                            If Settings.SystemType = SystemTypes.TouchScreen Then
                                Me.Sheets.SetValue(0, row, 1)
                            ElseIf Settings.SystemType = SystemTypes.Bacnet AndAlso Settings.SystemSetting.GatewayCount = 1 Then
                                Me.Sheets.SetValue(0, row, 1)
                            ElseIf Settings.SystemType = SystemTypes.MultiRemote Then
                                Me.Sheets.SetValue(0, row, 1)
                            Else
                                Me.Sheets.SetValue(0, row, outdoor.Server)
                            End If
                            Me.ChangeInterfaceItem(row)
                            Me.Sheets.SetValue(8, row, outdoor.FileWrite)
                    End Select

                    Me.ChangePowerMeterChannelItem(row)
                    Me.NumberingModelID()
                    If Settings.SystemType = SystemTypes.WebBased Then
                        Me.NumberingSerialNo()
                    End If
                End With
            Finally
                EndOperation()
            End Try
        End Sub

        ''' <summary>
        ''' Rebuilds the sheet from Settings.OutdoorSettings, one parent row per setting in
        ''' collection order, while _isRun holds numbering back. Only after the loop is _isRun
        ''' cleared and the numbering run once for all rows.
        ''' </summary>
        Public Overrides Sub SetValue()
            Try
                BeginOperation()
                _isRun = True
                With Me.Sheets
                    .MaxRows = 0
                    For i As Integer = 0 To Settings.OutdoorSettings.Count - 1
                        .MaxRows += 1
                        Dim row As Integer = .MaxRows - 1

                        Dim outdoorSetting As OutdoorSetting = Settings.OutdoorSettings(i)

                        .Rows(row).Tag = outdoorSetting
                        ' The power meter combo is built before column 7 is written and the
                        ' interface combo right after column 0, since each editor's items depend
                        ' on the setting and on the server value.
                        ChangePowerMeterChannelItem(row)
                        .SetValue(0, row, outdoorSetting.Server)
                        ChangeInterfaceItem(row)
                        .SetValue(1, row, outdoorSetting.InterfaceNo)
                        .SetValue(2, row, outdoorSetting.LineAddress)
                        .SetValue(3, row, outdoorSetting.CombinatedModel)
                        .SetValue(4, row, outdoorSetting.ModelName)
                        .SetValue(5, row, outdoorSetting.UnitName)
                        .SetValue(6, row, outdoorSetting.ModelNo)
                        .SetValue(7, row, outdoorSetting.PowerMeterChannel)
                        .SetValue(8, row, outdoorSetting.FileWrite)
                        .SetValue(9, row, outdoorSetting.LocalSerialNo)
                        ' Column 10 receives the ParentID; column 11 is left for NumberingModelID
                        ' to fill.
                        .SetValue(10, row, outdoorSetting.ParentID)
                    Next
                End With
                _isRun = False

                NumberingModelID()
                If Settings.SystemType = SystemTypes.WebBased Then
                    NumberingSerialNo()
                End If
            Finally
                ' Cleared again here so that a failure inside the loop does not leave numbering
                ' suppressed.
                _isRun = False
                EndOperation()
            End Try
        End Sub

        ''' <summary>
        ''' Orders rows ascending by column 11, the number NumberingModelID writes.
        ''' </summary>
        Public Overrides Sub Sort()
            Try
                BeginOperation()
                Dim sortItem As New SortItem(11, False, SortOrder.Ascending)
                Me.Sheets.Sort(New SortItem() {sortItem})
            Finally
                EndOperation()
            End Try
        End Sub

        ''' <summary>
        ''' Looks up a byte length limit keyed by the owning form's name (empty when there is no
        ''' form), the sheet's name, the column index and "*". When an entry exists, the column's
        ''' TextEditor gets that MaxLength counted in bytes and is set back on the column.
        ''' </summary>
        Private Sub ChangeInputLimit(ByVal column As Integer)
            With Me.Sheets
                Dim formName As String = If(.FindForm IsNot Nothing, .FindForm.Name, "")
                Dim inputEntity As SFC.Entity.SheetInputEntity = .SheetSetting.GetInputLimit(formName, .Name, _
                                                                                      Convert.ToString(column), _
                                                                                      "*", Nothing)
                If inputEntity IsNot Nothing Then
                    Dim editor As TextEditor = CType(.Columns(column).Editor, TextEditor)
                    editor.MaxLength = inputEntity.LimitInputByte
                    editor.LengthAsByte = True
                    .Columns(column).Editor = editor
                End If
            End With
        End Sub

        Public Sub ChangeInputLimitUnitName()
            ' Column 5 holds the unit name, as SetValue writes it and Copy increments it.
            ChangeInputLimit(5)
        End Sub

        ''' <summary>
        ''' Hides columns by system type: column 0, the server, for every listed type; column 7, the
        ''' power meter channel, for Bacnet and MultiRemote; column 1, the interface, for Bacnet
        ''' with TouchScreenTypeCT; and column 5, the unit name, for 1Series with CT. Types under
        ''' Case Else hide nothing. Add, Insert and Copy depend on these hidden columns when placing
        ''' the cursor.
        ''' </summary>
        Public Sub ChangeOutdoorHidden()
            Try
                BeginOperation()
                Select Case Settings.SystemType
                    Case SystemTypes.TouchScreen1Series
                        Me.Sheets.Columns(0).Hidden = True
                        If Settings.ServerType = ServerTypes.CT Then
                            Me.Sheets.Columns(5).Hidden = True
                        End If

                    Case SystemTypes.TouchScreen128
                        Me.Sheets.Columns(0).Hidden = True

                    Case SystemTypes.Compliant, SystemTypes.Compliant0Series, SystemTypes.Compliant1Series
                        Me.Sheets.Columns(0).Hidden = True

                    Case SystemTypes.Bacnet
                        Me.Sheets.Columns(0).Hidden = True
                        Me.Sheets.Columns(7).Hidden = True
                        If Settings.ServerType = ServerTypes.TouchScreenTypeCT Then
                            Me.Sheets.Columns(1).Hidden = True
                        End If
                    Case SystemTypes.MultiRemote
                        Me.Sheets.Columns(0).Hidden = True
                        Me.Sheets.Columns(7).Hidden = True
                    Case Else
                End Select
            Finally
                EndOperation()
            End Try
        End Sub

        ''' <summary>
        ''' Writes the display number of every row, parent and child, into its row header and into
        ''' column 11, which Sort uses. Returns at once while _isRun is set.
        ''' </summary>
        Public Sub NumberingModelID()
            If _isRun Then Return
            Try
                BeginOperation()
                Dim rowDic As New Dictionary(Of Integer, List(Of Row))
                Select Case Settings.SystemType
                    Case SystemTypes.WebBased
                        'ServerIndexとグループに分割
                        For i As Integer = 0 To Me.Sheets.MaxRows - 1
                            ' Rows are grouped by their column 0 server value, keeping sheet order
                            ' within each group.
                            Dim checkRow As Row = Me.Sheets.Rows(i)
                            Dim server As Integer = CType(Me.Sheets.GetValue(0, i), Integer)
                            If rowDic.ContainsKey(server) Then
                                rowDic(server).Add(checkRow)
                            Else
                                Dim ls As New List(Of Row)
                                ls.Add(checkRow)
                                rowDic.Add(server, ls)
                            End If
                        Next

                        ' Create Number
                        Dim number As Integer = 1
                        ' Servers 1 to 8 are numbered in turn, and after each server the count of
                        ' its other zone entries is skipped so those numbers stay free. Example:
                        ' server 1 with 3 rows and 2 other entries numbers its rows 1 to 3, then
                        ' moves on to 6 for server 2. Rows whose server value is above 8 get no
                        ' number here.
                        For server As Integer = 1 To 8
                            If rowDic.ContainsKey(server) Then
                                For j As Integer = 0 To rowDic(server).Count - 1
                                    Dim checkRow As Row = rowDic(server)(j)
                                    Me.Sheets.RowHeaders(0, checkRow.Index).Caption = number.ToString
                                    Me.Sheets.SetValue(11, checkRow.Index, number)
                                    number += 1
                                Next
                            End If
                            number += Settings.ZoneSetting.GetOtherList(server).Count
                        Next

                        ' Rows on server 0 are numbered last, after all of servers 1 to 8.
                        If rowDic.ContainsKey(0) Then
                            For j As Integer = 0 To rowDic(0).Count - 1
                                Dim checkRow As Row = rowDic(0)(j)
                                Me.Sheets.RowHeaders(0, checkRow.Index).Caption = number.ToString
                                Me.Sheets.SetValue(11, checkRow.Index, number)
                                number += 1
                            Next
                        End If

                    Case Else
                        ' Create Number
                        For i As Integer = 0 To Me.Sheets.MaxRows - 1
                            ' Other types simply number rows 1 to MaxRows in sheet order.
                            Dim checkRow As Row = Me.Sheets.Rows(i)
                            Me.Sheets.RowHeaders(0, checkRow.Index).Caption = (i + 1).ToString
                            Me.Sheets.SetValue(11, checkRow.Index, i + 1)
                        Next
                End Select

            Finally
                EndOperation()
            End Try
        End Sub

        ''' <summary>
        ''' Fills column 9 with a running count per server value in sheet order, the first row of
        ''' each server getting 1. For the Compliant types, child rows do not advance the count and
        ''' so repeat their parent's number: parent, child, parent on one server give 1, 1, 2. Other
        ''' types count every row. Returns at once while _isRun is set.
        ''' </summary>
        Public Sub NumberingSerialNo()
            If _isRun Then Return
            Dim dict = New Dictionary(Of Integer, Integer)
            For row As Integer = 0 To Me.Sheets.Rows.Count - 1
                Dim server As Integer = CType(Me.Sheets.GetValue(0, row), Integer)
                If dict.ContainsKey(server) Then
                    Select Case Settings.SystemType
                        Case SystemTypes.Compliant, SystemTypes.Compliant0Series, SystemTypes.Compliant1Series,
                            SystemTypes.Compliant
                            ' Tag is OutdoorSetting ではない時は結合室外
                            If TypeOf Me.Sheets.Rows(row).Tag Is OutdoorSetting Then
                                dict(server) += 1
                            End If
                        Case Else
                            dict(server) += 1
                    End Select
                Else
                    dict.Add(server, 1)
                End If
                Me.Sheets.SetValue(9, row, dict(server))
            Next
        End Sub

        ''' <summary>
        ''' Gives every row whose column 9 is 0 the next free number for its server between 1 and
        ''' MaxSerialNo, resuming after the last number handed out for that server. Those last
        ''' numbers live as a comma list in Settings.OptionSetting.LastOutdoorUnitNo, one entry per
        ''' server index from 0, and are written back at the end. _isRun is held meanwhile so cell
        ''' writes do not start numbering again.
        ''' </summary>
        Public Sub NumberingSerialNoMissing()
            If _isRun Then Return
            Try
                _isRun = True
                Dim existMaxServer As Integer = 0
                Dim maxSerialNo As Integer = Me.MaxSerialNo()
                ' The number of remembered entries is 1 for the touch screen and Compliant types,
                ' and the server count for every other type.
                Select Case Settings.SystemType
                    Case SystemTypes.TouchScreen, _
                         SystemTypes.TouchScreen1Series
                        existMaxServer = 1
                    Case SystemTypes.TouchScreen128, _
                         SystemTypes.Compliant, SystemTypes.Compliant0Series, SystemTypes.Compliant1Series,
                         SystemTypes.Compliant
                        existMaxServer = 1
                    Case SystemTypes.Bacnet
                        existMaxServer = Settings.ServerSettings.Count
                    Case SystemTypes.MultiRemote
                        existMaxServer = Settings.ServerSettings.Count
                    Case Else
                        existMaxServer = Settings.ServerSettings.Count
                End Select

                ' 初期化
                Dim serverLastUnitNo As New Dictionary(Of Integer, Integer)
                Dim lastUnitNoList() As String = Settings.OptionSetting.LastOutdoorUnitNo.Split(","c)

                ' インターフェースあり
                If lastUnitNoList.Length = existMaxServer Then
                    ' The saved list is used only when it has exactly that many entries. Any other
                    ' length, such as after the server count changed, restarts every server at 0,
                    ' so its numbering begins at 1.
                    For i As Integer = 0 To lastUnitNoList.Length - 1
                        serverLastUnitNo.Add(i, Convert.ToInt32(lastUnitNoList(i)))
                    Next
                Else
                    ' インターフェースなし
                    For i As Integer = 0 To existMaxServer - 1
                        serverLastUnitNo.Add(i, 0)
                    Next
                End If

                ' データ準備
                Dim serverSerialNo As New Dictionary(Of Integer, List(Of Integer))
                ' Numbers already in column 9 count as taken, listed once per server; 0 also lands
                ' in the list, which has no effect because the search never yields 0.
                For row As Integer = 0 To Me.Sheets.Rows.Count - 1
                    Dim server As Integer = Convert.ToInt32(Me.Sheets.GetValue(0, row))
                    Dim serialNo As Integer = Convert.ToInt32(Me.Sheets.GetValue(9, row))
                    If Not serverSerialNo.ContainsKey(server) Then
                        serverSerialNo.Add(server, New List(Of Integer))
                    End If
                    If Not serverSerialNo(server).Contains(serialNo) Then
                        serverSerialNo(server).Add(serialNo)
                    End If
                Next

                ' 固定連番を含める
                For Each zone As IndoorSetting In Settings.ZoneSetting.GetIndoorList()
                    ' Custom or generic indoor zones hold a fixed OutdoorUnitNo on their server
                    ' that must not be handed out again.
                    If zone.IsCustom OrElse zone.IsGeneric Then
                        If Not serverSerialNo.ContainsKey(zone.Server) Then
                            serverSerialNo.Add(zone.Server, New List(Of Integer))
                        End If
                        If Not serverSerialNo(zone.Server).Contains(zone.OutdoorUnitNo) Then
                            serverSerialNo(zone.Server).Add(zone.OutdoorUnitNo)
                        End If
                    End If
                Next

                ' 予約連番を含める
                For Each numberList As List(Of Integer) In serverSerialNo.Values
                    ' 61, 62 and 63 are marked taken for every server collected so far.
                    numberList.Add(OutdoorNoCustomIndoor)
                    numberList.Add(OutdoorNoGeneralPurpose)
                    numberList.Add(OutdoorNoHeatExchange)
                Next

                For row As Integer = 0 To Me.Sheets.Rows.Count - 1
                    Dim server As Integer = Convert.ToInt32(Me.Sheets.GetValue(0, row))
                    Dim serialNo As Integer = Convert.ToInt32(Me.Sheets.GetValue(9, row))
                    If serialNo = 0 Then
                        Select Case Settings.SystemType
                            Case SystemTypes.Compliant, SystemTypes.Compliant0Series, SystemTypes.Compliant1Series,
                                SystemTypes.Compliant
                                ' 結合室外
                                If Me.Sheets.Rows(row).Tag Is Nothing Then
                                    ' For the Compliant types, a row with no Tag, a combined
                                    ' child, is left at 0.
                                    Continue For
                                End If
                        End Select
                        ' Get last serial
                        Dim lastSerialNo As Integer = serverLastUnitNo(server)
                        Dim tries As Integer = 0

                        ' Circular search for the next free number after the last one handed out.
                        ' It counts up, wraps past maxSerialNo to 1, and gives up after one full
                        ' cycle, leaving the cell at 0. Example: maxSerialNo 48, last 47,
                        ' and 48 and 1 taken. It tries 48, then 1, then assigns 2. The start
                        ' number itself is never offered again.
                        Do
                            lastSerialNo += 1
                            If lastSerialNo > maxSerialNo Then
                                lastSerialNo = 1
                            End If

                            tries += 1
                            If lastSerialNo = serverLastUnitNo(server) OrElse tries > maxSerialNo Then
                                Exit Do
                            End If

                            Dim checkNo As Integer = lastSerialNo
                            ' Assigning moves the saved last number forward, so the next row's
                            ' search starts after it; the number is not added to the taken list
                            ' here.
                            If Not serverSerialNo(server).Contains(checkNo) Then
                                Me.Sheets.SetValue(9, row, checkNo)
                                serverLastUnitNo(server) = checkNo
                                Exit Do
                            End If
                        Loop
                    End If
                Next

                Dim sb As String = String.Empty
                ' The saved list is rebuilt in index order from 0 and the leading comma dropped;
                ' last numbers 5 and 12 give "5,12".
                For i As Integer = 0 To serverLastUnitNo.Count - 1
                    sb += String.Format(",{0}", serverLastUnitNo(i).ToString())
                Next
                Settings.OptionSetting.LastOutdoorUnitNo = sb.Substring(1)
            Finally
                _isRun = False
            End Try
        End Sub

        ''' <summary>
        ''' Fills column 9 gaps the same way as NumberingSerialNoMissing, with one remembered entry
        ''' and existMaxServer set only for TouchScreen, 1Series and 128. It differs in three ways:
        ''' saved last numbers above MaxSerialNo are lowered to it, cells holding a number above
        ''' MaxSerialNo are reset to 0 and renumbered, and 61 to 63 are reserved unless
        ''' CheckTouchScreenNewVersion is true for 1Series or 128. Each number it assigns is also
        ''' marked taken.
        ''' </summary>
        Public Sub NumberingSerialNoMissingTsc()
            If _isRun Then Return
            Try
                _isRun = True
                Dim existMaxServer As Integer = 0
                Dim maxSerialNo As Integer = Me.MaxSerialNo()
                Dim isReserved As Boolean = True
                Select Case Settings.SystemType
                    Case SystemTypes.TouchScreen
                        existMaxServer = 1
                    Case SystemTypes.TouchScreen1Series, _
                        SystemTypes.TouchScreen128
                        existMaxServer = 1

                        ' 記憶をリセットしない様にする
                        If SettingUtility.CheckTouchScreenNewVersion(Settings) Then
                            isReserved = False
                        End If
                End Select

                ' 初期化
                Dim serverLastUnitNo As New Dictionary(Of Integer, Integer)
                Dim lastUnitNoList() As String = Settings.OptionSetting.LastOutdoorUnitNo.Split(","c)

                ' インターフェースあり
                If lastUnitNoList.Length = existMaxServer Then
                    For i As Integer = 0 To lastUnitNoList.Length - 1
                        Dim no As Integer = Convert.ToInt32(lastUnitNoList(i))
                        ' With a limit of 192, a saved 500 becomes 192, so the next search wraps
                        ' straight to 1.
                        If no > maxSerialNo Then
                            no = maxSerialNo
                        End If
                        serverLastUnitNo.Add(i, no)
                    Next
                Else
                    ' インターフェースなし
                    For i As Integer = 0 To existMaxServer - 1
                        serverLastUnitNo.Add(i, 0)
                    Next
                End If

                ' データ準備
                Dim serverSerialNo As New Dictionary(Of Integer, List(Of Integer))
                For row As Integer = 0 To Me.Sheets.Rows.Count - 1
                    Dim server As Integer = Convert.ToInt32(Me.Sheets.GetValue(0, row))
                    Dim serialNo As Integer = Convert.ToInt32(Me.Sheets.GetValue(9, row))
                    If Not serverSerialNo.ContainsKey(server) Then
                        serverSerialNo.Add(server, New List(Of Integer))
                    End If
                    If Not serverSerialNo(server).Contains(serialNo) Then
                        serverSerialNo(server).Add(serialNo)
                    End If
                    ' The number was already recorded as taken above, but it lies beyond the
                    ' search range, so resetting the cell lets the loop below replace it.
                    If serialNo > maxSerialNo Then
                        Me.Sheets.SetValue(9, row, 0)
                    End If
                Next

                ' 固定連番を含める
                For Each zone As IndoorSetting In Settings.ZoneSetting.GetIndoorList()
                    If zone.IsCustom OrElse zone.IsGeneric Then
                        If Not serverSerialNo.ContainsKey(zone.Server) Then
                            serverSerialNo.Add(zone.Server, New List(Of Integer))
                        End If
                        If Not serverSerialNo(zone.Server).Contains(zone.OutdoorUnitNo) Then
                            serverSerialNo(zone.Server).Add(zone.OutdoorUnitNo)
                        End If
                    End If
                Next

                ' On new-version 1Series or 128 systems, 61 to 63 stay available, in line with
                ' CheckOutdoorNo returning False there.
                If isReserved Then
                    ' 予約連番を含める
                    For Each numberList As List(Of Integer) In serverSerialNo.Values
                        numberList.Add(OutdoorNoCustomIndoor)
                        numberList.Add(OutdoorNoGeneralPurpose)
                        numberList.Add(OutdoorNoHeatExchange)
                    Next
                End If

                For row As Integer = 0 To Me.Sheets.Rows.Count - 1
                    Dim server As Integer = Convert.ToInt32(Me.Sheets.GetValue(0, row))
                    Dim serialNo As Integer = Convert.ToInt32(Me.Sheets.GetValue(9, row))
                    If serialNo = 0 Then
                        ' Get last serial
                        Dim lastSerialNo As Integer = serverLastUnitNo(server)
                        Dim tries As Integer = 0

                        ' Same circular search as in NumberingSerialNoMissing: from the saved last
                        ' number up to maxSerialNo, round to 1, and giving up after one cycle with
                        ' the cell left at 0.
                        Do
                            lastSerialNo += 1
                            If lastSerialNo > maxSerialNo Then
                                lastSerialNo = 1
                            End If

                            tries += 1
                            If lastSerialNo = serverLastUnitNo(server) OrElse tries > maxSerialNo Then
                                Exit Do
                            End If

                            Dim checkNo As Integer = lastSerialNo
                            If Not serverSerialNo(server).Contains(checkNo) Then
                                Me.Sheets.SetValue(9, row, checkNo)
                                serverLastUnitNo(server) = checkNo
                                ' Marking the number taken keeps a later row's search from
                                ' offering it again if that search wraps all the way round.
                                serverSerialNo(server).Add(checkNo)
                                Exit Do
                            End If
                        Loop
                    End If
                Next

                Dim sb As String = String.Empty
                For i As Integer = 0 To serverLastUnitNo.Count - 1
                    sb += String.Format(",{0}", serverLastUnitNo(i).ToString())
                Next
                Settings.OptionSetting.LastOutdoorUnitNo = sb.Substring(1)
            Finally
                _isRun = False
            End Try
        End Sub

        ''' <summary>
        ''' Rebuilds the combined child rows of the parent on row. Existing children are removed,
        ''' then one disabled row is inserted below the parent for each model after the first in
        ''' capacity.CombinedModel. A row without an OutdoorSetting Tag is ignored. While _isRun is
        ''' set, BeginOperation, IsOperation and EndOperation are skipped and the numbering calls
        ''' return early.
        ''' </summary>
        Public Sub InsertCombinatedModel(ByVal row As Integer, ByVal capacity As OutdoorCapacity)
            Try
                If Not TypeOf Me.Sheets.Rows(row).Tag Is OutdoorSetting Then
                    Return
                End If

                ' 結合外機設定中かどうか
                If Not _isRun Then
                    BeginOperation()
                    Me.IsOperation = True
                End If

                ' Delete combinated model
                DeleteCombinatedModel(row)

                ' Insert combinated model
                If capacity.CombinedModel.Count > 1 Then
                    ' Child i, counted from 1, lands at row + i. It copies only the parent's cell
                    ' notes, shows model i in column 4, gets ModelNo i + 1 in column 6 and the
                    ' parent's No in column 10; DeleteCombinatedModel, ChangeChildrenValue and
                    ' CheckRangeInFamily use that No to link it back. A list of three models adds
                    ' two children with ModelNo 2 and 3.
                    Dim outdoor As OutdoorSetting = CType(Me.Sheets.Rows(row).Tag, OutdoorSetting)
                    With Me.Sheets
                        'Insert line
                        .InsertRow(row + 1, capacity.CombinedModel.Count - 1)
                        Dim range As New Range(0, row, .Columns.Count - 1, row)
                        'Insert data
                        For i As Integer = 1 To capacity.CombinedModel.Count - 1
                            Dim rowHeader As Integer = i + row
                            Dim position As New Position(0, rowHeader)
                            .Copy(range, position, DataTransferMode.Note)
                            .SetValue(4, rowHeader, capacity.CombinedModel(i))
                            .SetValue(6, rowHeader, i + 1)
                            .SetValue(10, rowHeader, outdoor.No)
                            ' Disabled rows mark children; the counting overload of
                            ' ChangeChildrenValue stops at the first enabled row after a parent.
                            .Rows(rowHeader).Enabled = False
                        Next
                    End With
                End If

                NumberingModelID()
                If Settings.SystemType = SystemTypes.WebBased Then
                    NumberingSerialNo()
                End If

            Finally
                ' 結合外機設定中かどうか
                If Not _isRun Then
                    IsOperation = False
                    EndOperation()
                End If
            End Try
        End Sub

        ''' <summary>
        ''' Removes every non-parent row from row to the end whose column 0 and column 10 match the
        ''' parent's Server and No, and returns how many went; the children need not be adjacent.
        ''' The scan bound is fixed at the start, and checkIndex subtracts the rows already removed
        ''' so that each remaining row is still visited once. A row that is not a parent returns 0.
        ''' </summary>
        Private Function DeleteCombinatedModel(ByVal row As Integer) As Integer
            If Not TypeOf Me.Sheets.Rows(row).Tag Is OutdoorSetting Then
                Return 0
            End If
            Dim outdoor As OutdoorSetting = CType(Me.Sheets.Rows(row).Tag, OutdoorSetting)
            Dim removeCount As Integer = 0
            For i As Integer = row To Me.Sheets.Rows.Count - 1
                Dim checkIndex As Integer = i - removeCount
                If Not TypeOf Me.Sheets.Rows(checkIndex).Tag Is OutdoorSetting AndAlso checkIndex <> row Then
                    Dim server As Integer = CType(Me.Sheets.GetValue(0, checkIndex), Integer)
                    Dim no As Integer = CType(Me.Sheets.GetValue(10, checkIndex), Integer)
                    If outdoor.Server = server AndAlso outdoor.No = no Then
                        Me.Sheets.RemoveRow(checkIndex, 1, False)
                        removeCount += 1
                    End If
                End If
            Next
            Return removeCount
        End Function

        ''' <summary>
        ''' Counts the disabled rows directly after the parent, stopping at the first enabled row or
        ''' at the end of the sheet, and passes that count to the other overload.
        ''' </summary>
        Public Sub ChangeChildrenValue(ByVal targetColumn As Integer, ByVal parentRow As Integer, _
                                       ByVal value As Object)
            Dim childrenCount As Integer = 0
            ' 子供の数を調べる
            For i As Integer = parentRow + 1 To Me.Sheets.MaxRows - 1
                If Me.Sheets.Rows(i).Enabled Then
                    Exit For
                End If
                childrenCount += 1
            Next
            ' 値を変更する
            ChangeChildrenValue(targetColumn, parentRow, childrenCount, value)
        End Sub

        ''' <summary>
        ''' Writes value into targetColumn of each child within childrenCount rows below the parent
        ''' whose column 10 equals the parent's No. Each child cell first gets the editor taken from
        ''' the parent cell's InputMode info. A parent on the last row has no room for children and
        ''' returns early.
        ''' </summary>
        Public Sub ChangeChildrenValue(ByVal targetColumn As Integer, ByVal parentRow As Integer, _
                                       ByVal childrenCount As Integer, ByVal value As Object)
            Try
                If Not TypeOf Me.Sheets.Rows(parentRow).Tag Is OutdoorSetting Then
                    Return
                End If
                If parentRow >= Me.Sheets.MaxRows - 1 Then
                    Return
                End If
                ' BeginOperation is skipped while _isRun is set; the EndOperation in Finally uses
                ' the same test.
                If Not _isRun Then BeginOperation()
                Dim outdoor As OutdoorSetting = CType(Me.Sheets.Rows(parentRow).Tag, OutdoorSetting)
                ' 子供機を変更する
                For i As Integer = parentRow + 1 To parentRow + childrenCount
                    Dim no As Integer = CType(Me.Sheets.GetValue(10, i), Integer)
                    If outdoor.No = no Then
                        Dim inputMode As Object = Me.Sheets.GetCellInfo(targetColumn, parentRow, CellInfo.InputMode)
                        Me.Sheets(targetColumn, i).Editor = CType(inputMode, GridEditor)
                        Me.Sheets.SetValue(targetColumn, i, value)
                    End If
                Next
            Finally
                If Not _isRun Then EndOperation()
            End Try
        End Sub

        ''' <summary>
        ''' Refills the server combo in column 0 through the variant for the current system type;
        ''' types under Case Else are left unchanged.
        ''' </summary>
        Public Sub ChangeServerItems()
            Select Case Settings.SystemType
                Case SystemTypes.TouchScreen, SystemTypes.TouchScreen1Series, SystemTypes.TouchScreen128
                    ChangeServerItemsTouchScreen()
                Case SystemTypes.Compliant, SystemTypes.Compliant0Series, SystemTypes.Compliant1Series,
                         SystemTypes.Compliant
                    ChangeServerItemsCompliant()
                Case SystemTypes.WebBased
                    ChangeServerItemsWebBased()
                Case SystemTypes.Bacnet
                    ChangeServerItemsBACnet()
                Case SystemTypes.MultiRemote
                    ChangeServerItemsMultiRemote()
                Case Else
            End Select
        End Sub

        ''' <summary>
        ''' Builds the interface combo for one parent row from the TcsNetInterface entries of that
        ''' row's server. Typing is restricted by a mask listing the allowed numbers, such as
        ''' "(1|3|5)" for interfaces 1, 3 and 5. Child rows are skipped. IsRunning is forced on
        ''' during the work and restored to its earlier value afterwards.
        ''' </summary>
        Public Sub ChangeInterfaceItem(ByVal row As Integer)
            If TypeOf Me.Sheets.Rows(row).Tag Is OutdoorSetting Then
                Dim isRunning As Boolean = Me.Sheets.IsRunning
                Try
                    Me.Sheets.IsRunning = True

                    Dim outdoor As OutdoorSetting = CType(Me.Sheets.Rows(row).Tag, OutdoorSetting)
                    ' Types not listed below keep this new ServerSetting.
                    Dim server As New ServerSetting

                    Select Case Settings.SystemType
                        Case SystemTypes.TouchScreen
                            ' TouchScreen servers are numbered from 1 in the Server value, hence
                            ' the - 1 when indexing IntelligentServerSettings. WebBased with
                            ' gateways, Bacnet and MultiRemote index ServerSettings by Server
                            ' directly.
                            server = Settings.IntelligentServerSettings(outdoor.Server - 1)
                        Case SystemTypes.TouchScreen1Series, SystemTypes.TouchScreen128
                            server = Settings.ControllerSetting
                        Case SystemTypes.Compliant, SystemTypes.Compliant0Series, SystemTypes.Compliant1Series,
                             SystemTypes.Compliant
                            server = Settings.CompliantSetting
                        Case SystemTypes.WebBased
                            server = Settings.WebServerSetting

                            If Settings.SystemSetting.GatewayCount > 0 Then
                                server = Settings.ServerSettings(outdoor.Server)
                            End If
                        Case SystemTypes.Bacnet
                            server = Settings.ServerSettings(outdoor.Server)
                        Case SystemTypes.MultiRemote
                            server = Settings.ServerSettings(outdoor.Server)
                    End Select

                    Dim columnModel As Column = Me.Sheets.Columns(1)
                    ' The editor is cloned from column 1's editor, so each row gets its own item
                    ' list.
                    Dim editor As SuperiorComboEditor = CType(Me.Sheets.CloneEditor(columnModel), SuperiorComboEditor)

                    Dim format As String = String.Empty
                    Dim hasExist As Boolean = False
                    For i As Integer = 0 To server.TcsNetCount - 1
                        Dim item = New ComboItem
                        item.Content = server.TcsNetInterface(i).InterfaceNo.ToString()
                        item.Value = server.TcsNetInterface(i).InterfaceNo
                        editor.Items.Add(item)
                        format += server.TcsNetInterface(i).InterfaceNo.ToString() & "|"
                        If outdoor.InterfaceNo = server.TcsNetInterface(i).InterfaceNo Then
                            hasExist = True
                        End If
                    Next

                    ' With no interface, the cell is cleared and disabled and the setting's
                    ' InterfaceNo is set to 0. With one, that number is written into the cell
                    ' under a one-value mask. With several, a nonzero InterfaceNo that is not
                    ' offered is cleared, the cell is enabled, and the value is pushed to the
                    ' children.
                    Select Case server.TcsNetCount
                        Case 0
                            Me.Sheets(1, row).Editor = editor
                            Me.Sheets.SetValue(1, row, Nothing)
                            Me.Sheets(1, row).Enabled = False
                            outdoor.InterfaceNo = 0
                        Case 1
                            editor.Format = New MaskFormat(String.Format("({0})", server.TcsNetInterface(0).InterfaceNo), String.Empty, String.Empty)
                            Me.Sheets(1, row).Editor = editor
                            Me.Sheets.SetValue(1, row, server.TcsNetInterface(0).InterfaceNo)
                            Dim isReadOnly As Boolean = False
                            Select Case Settings.SystemType
                                Case SystemTypes.TouchScreen, SystemTypes.TouchScreen1Series
                                    isReadOnly = True
                            End Select
                            Me.Sheets(1, row).Enabled = isReadOnly
                        Case Else
                            If Not hasExist AndAlso outdoor.InterfaceNo <> 0 Then
                                Me.Sheets.SetValue(1, row, Nothing)
                            End If
                            Me.Sheets(1, row).Enabled = True

                            ' The loop above leaves a trailing "|", which is dropped before
                            ' building the mask.
                            If format.EndsWith("|", StringComparison.Ordinal) Then
                                format = format.Substring(0, format.Length - 1)
                            End If
                            editor.Format = New MaskFormat(String.Format("({0})", format), String.Empty, String.Empty)
                            Me.Sheets(1, row).Editor = editor
                            Me.Sheets.SetValue(1, row, outdoor.InterfaceNo)
                            Me.ChangeChildrenValue(1, row, outdoor.InterfaceNo)
                    End Select
                Finally
                    Me.Sheets.IsRunning = isRunning
                End Try
            End If
        End Sub

        ''' <summary>
        ''' Renumbers an interface on every parent row: each setting whose InterfaceNo equals oldNo
        ''' gets newNo, in the setting, in column 1 and in its children. Reentrant is False only for
        ''' the cell write and is restored even if the write throws.
        ''' </summary>
        Public Sub ChangeInterfaceValue(ByVal oldNo As Integer, ByVal newNo As Integer)
            For row As Integer = 0 To Me.Sheets.MaxRows - 1
                If TypeOf Me.Sheets.Rows(row).Tag Is OutdoorSetting Then
                    Dim td = CType(Me.Sheets.Rows(row).Tag, OutdoorSetting)
                    If td.InterfaceNo = oldNo Then
                        td.InterfaceNo = newNo
                        Try
                            Me.Sheets.Reentrant = False
                            Me.Sheets.SetValue(1, row, td.InterfaceNo)
                        Finally
                            Me.Sheets.Reentrant = True
                        End Try
                        Me.ChangeChildrenValue(1, row, td.InterfaceNo)
                    End If
                End If
            Next
        End Sub

        ''' <summary>
        ''' Rebuilds the power meter combo of every row with _isRun set, so numbering stays
        ''' suppressed until the pass ends.
        ''' </summary>
        Public Sub ChangePowerMeterChannelItem()
            Try
                BeginOperation()
                _isRun = True

                For row As Integer = 0 To Me.Sheets.MaxRows - 1
                    ChangePowerMeterChannelItem(row)
                Next
            Finally
                _isRun = False
                EndOperation()
            End Try
        End Sub

        ''' <summary>
        ''' Builds the power meter combo for one parent row from every PowerMeter channel on the
        ''' pulse interfaces of the servers in scope. The cell is set to 0 when the stored
        ''' PowerMeterChannel is not among them, and it is enabled only when the editor ends up with
        ''' more than one item. Bacnet, MultiRemote and Case Else add no servers, so no channels are
        ''' listed for them.
        ''' </summary>
        Public Sub ChangePowerMeterChannelItem(ByVal row As Integer)
            If TypeOf Me.Sheets.Rows(row).Tag Is OutdoorSetting Then
                Dim outdoor As OutdoorSetting = CType(Me.Sheets.Rows(row).Tag, OutdoorSetting)
                Dim serverList As New List(Of ServerSetting)
                Select Case Settings.SystemType
                    Case SystemTypes.TouchScreen
                        ' North American TouchScreen uses only the controller. Elsewhere the
                        ' intelligent servers follow it, so s is 0 for the controller and counts
                        ' from 1 for them.
                        If Settings.CountryType = CountryTypes.NorthAmerica Then
                            serverList.Add(Settings.ControllerSetting)
                        Else
                            serverList.Add(Settings.ControllerSetting)
                            serverList.AddRange(Settings.IntelligentServerSettings)
                        End If
                    Case SystemTypes.TouchScreen1Series, SystemTypes.TouchScreen128
                        serverList.Add(Settings.ControllerSetting)
                    Case SystemTypes.Compliant, SystemTypes.Compliant0Series, SystemTypes.Compliant1Series,
                         SystemTypes.Compliant
                        serverList.Add(Settings.CompliantSetting)
                    Case SystemTypes.WebBased
                        If Settings.SystemSetting.IntegrationServer = Permissions.NotAllowed Then
                            serverList.Add(Settings.WebServerSetting)
                        Else
                            serverList.AddRange(Settings.GatawayServerSettings)
                        End If
                    Case SystemTypes.Bacnet
                    Case SystemTypes.MultiRemote
                    Case Else
                End Select

                Dim columnModel As Column = Me.Sheets.Columns(7)
                Dim editor As SuperiorComboEditor = CType(Me.Sheets.CloneEditor(columnModel), SuperiorComboEditor)
                Dim hasExist As Boolean = False
                Dim comboItems As New List(Of ComboItem)
                For s As Integer = 0 To serverList.Count - 1
                    Dim server As ServerSetting = serverList(s)
                    For modelI As Integer = 0 To server.PulseCount - 1
                        Dim io As RelayInterface
                        ' For North American TouchScreen and 1Series, the pulse interface comes
                        ' from the built-in controller settings instead of the server in the list.
                        If Settings.CountryType = CountryTypes.NorthAmerica Then
                            If Settings.SystemType = SystemTypes.TouchScreen OrElse _
                               Settings.SystemType = SystemTypes.TouchScreen1Series Then
                                io = Settings.ControllerBuildInSetting.PulseInterface(modelI)
                            Else
                                io = server.PulseInterface(modelI)
                            End If
                        Else
                            io = server.PulseInterface(modelI)
                        End If
                        For inI As Integer = 0 To io.Channels.Length - 1
                            Dim channel As Channel = io.Channels(inI)
                            If channel.IOFunction = IOFunctions.PowerMeter Then
                                Dim value As Integer
                                If Settings.SystemType = SystemTypes.WebBased Then
                                    ' WebBased values pack server, interface and channel as 32 per
                                    ' server and 8 per interface, plus a one-based channel: s 1,
                                    ' modelI 2 and inI 3 give 32 + 16 + 4 = 52. Other types ask
                                    ' GetInterfaceUniqueNo for a digital IO number.
                                    value = (8 * 4 * s) + (8 * modelI) + (inI + 1)
                                Else
                                    value = Settings.GetInterfaceUniqueNo(s, modelI, inI, IFFunctions.DigitalIO)
                                End If
                                Dim item As New ComboItem
                                item.Content = channel.Name
                                item.Value = value
                                comboItems.Add(item)

                                If outdoor.PowerMeterChannel = value Then
                                    hasExist = True
                                End If
                            End If
                        Next
                    Next
                Next
                If Settings.SystemType = SystemTypes.TouchScreen128 Then
                    ' TouchScreen128 also offers the built-in pulse channels, numbered through
                    ' GetInterfaceUniqueNo with server 0, interface 0 and the channel index.
                    For modelI As Integer = 0 To Settings.ControllerBuildInSetting.IOInterfacePulse.Length - 1
                        Dim io As RelayInterface = Settings.ControllerBuildInSetting.IOInterfacePulse(modelI)
                        For inI As Integer = 0 To io.Channels.Length - 1
                            Dim channel As Channel = io.Channels(inI)
                            If channel.IOFunction = IOFunctions.PowerMeter Then
                                Dim value As Integer = Settings.GetInterfaceUniqueNo(0, 0, inI, IFFunctions.Pulse)
                                Dim item As New ComboItem
                                item.Content = channel.Name
                                item.Value = value
                                comboItems.Add(item)

                                If outdoor.PowerMeterChannel = value Then
                                    hasExist = True
                                End If
                            End If
                        Next
                    Next
                End If

                editor.Items.AddRange(comboItems.ToArray())
                Me.Sheets(7, row).Editor = editor
                If Not hasExist Then
                    Me.Sheets.SetValue(7, row, 0)
                End If
                ' Children take the parent's stored PowerMeterChannel through ChangeChildrenValue.
                Me.ChangeChildrenValue(7, row, outdoor.PowerMeterChannel)
                Me.Sheets(7, row).Enabled = editor.Items.Count > 1
            End If
        End Sub

        ''' <summary>
        ''' Lets callers hold or release the shared flag around their own bulk work; it must be set
        ''' back to False afterwards, or numbering stays off for every instance.
        ''' </summary>
        Public Sub ChangeRunning(ByVal isRunning As Boolean)
            _isRun = isRunning
        End Sub

        ''' <summary>
        ''' Orders ranges by TopRow, ascending.
        ''' </summary>
        Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
            Return CType(x, Range).TopRow - CType(y, Range).TopRow
        End Function

        ''' <summary>
        ''' Without integration, WebBased offers one item, the web server with value 0, forces every
        ''' row to it and disables the column. With integration, gateways 1 to GatewayCount are
        ''' offered, parent rows on 0 or on a gateway beyond the count are cleared, and the column
        ''' is enabled whenever at least one gateway exists.
        ''' </summary>
        Private Sub ChangeServerItemsWebBased()
            Dim col As Column = Me.Sheets.Columns(0)
            Dim editor As SuperiorComboEditor = CType(col.Editor, SuperiorComboEditor)
            editor.Items.Clear()
            If Settings.SystemSetting.IntegrationServer <> Permissions.Allowed Then
                Dim item As New ComboItem
                item.Content = Settings.WebServerSetting.MasterName
                item.Value = 0
                editor.Items.Add(item)
                For row As Integer = 0 To Me.Sheets.Rows.Count - 1
                    Me.Sheets.SetValue(col.Index, row, 0)
                Next
                col.Enabled = False
            Else
                For i As Integer = 1 To Settings.SystemSetting.GatewayCount
                    Dim server As ServerSetting = Settings.ServerSettings(i)
                    Dim item As New ComboItem
                    item.Content = server.MasterName
                    item.Value = i
                    editor.Items.Add(item)
                Next
                For row As Integer = 0 To Me.Sheets.Rows.Count - 1
                    If TypeOf Me.Sheets.Rows(row).Tag Is OutdoorSetting Then
                        Dim outdoor As OutdoorSetting = CType(Me.Sheets.Rows(row).Tag, OutdoorSetting)
                        If outdoor.Server = 0 OrElse outdoor.Server > Settings.SystemSetting.GatewayCount Then
                            Me.Sheets.SetValue(col.Index, row, Nothing)
                        End If
                    End If
                Next
                col.Enabled = Settings.SystemSetting.GatewayCount <> 0
            End If
        End Sub

        ''' <summary>
        ''' From 1Series on, a single blank item with value 0 is offered and forced onto every row.
        ''' Otherwise the first GatewayCount intelligent servers are listed by their No, parents on
        ''' a server beyond GatewayCount move to 1, and the column is enabled only when there is
        ''' more than one choice.
        ''' </summary>
        Private Sub ChangeServerItemsTouchScreen()
            Dim col As Column = Me.Sheets.Columns(0)
            Dim editor As SuperiorComboEditor = CType(col.Editor, SuperiorComboEditor)
            editor.Items.Clear()
            If SettingUtility.IsTouchScreen1SeriesOrLater(Settings) Then
                Dim item As New ComboItem
                item.Content = String.Empty
                item.Value = 0
                editor.Items.Add(item)
                For row As Integer = 0 To Me.Sheets.Rows.Count - 1
                    Me.Sheets.SetValue(col.Index, row, 0)
                Next
                col.Enabled = False
            Else
                For i As Integer = 0 To Settings.SystemSetting.GatewayCount - 1
                    Dim server As ServerSetting = Settings.IntelligentServerSettings(i)
                    Dim item As New ComboItem
                    item.Content = server.MasterName
                    item.Value = server.No
                    editor.Items.Add(item)
                Next
                For row As Integer = 0 To Me.Sheets.Rows.Count - 1
                    If TypeOf Me.Sheets.Rows(row).Tag Is OutdoorSetting Then
                        Dim outdoor As OutdoorSetting = CType(Me.Sheets.Rows(row).Tag, OutdoorSetting)
                        If outdoor.Server > Settings.SystemSetting.GatewayCount Then
                            Me.Sheets.SetValue(col.Index, row, 1)
                        Else
                            Me.Sheets.SetValue(col.Index, row, outdoor.Server)
                        End If
                    End If
                Next
                col.Enabled = editor.Items.Count > 1
            End If
        End Sub

        ''' <summary>
        ''' Compliant types always show one blank server with value 0 on every row, with the column
        ''' disabled.
        ''' </summary>
        Private Sub ChangeServerItemsCompliant()
            Dim col As Column = Me.Sheets.Columns(0)
            Dim editor As SuperiorComboEditor = CType(col.Editor, SuperiorComboEditor)
            editor.Items.Clear()
            Dim item As New ComboItem
            item.Content = String.Empty
            item.Value = 0
            editor.Items.Add(item)
            For row As Integer = 0 To Me.Sheets.Rows.Count - 1
                Me.Sheets.SetValue(col.Index, row, 0)
            Next
            col.Enabled = False
        End Sub

        ''' <summary>
        ''' Gateways 1 to GatewayCount are offered, and parents on 0 or beyond the count are cleared
        ''' for re-entry. Unlike WebBased, the column is enabled only with more than one gateway.
        ''' </summary>
        Private Sub ChangeServerItemsBACnet()
            Dim col As Column = Me.Sheets.Columns(0)
            Dim editor As SuperiorComboEditor = CType(col.Editor, SuperiorComboEditor)
            editor.Items.Clear()
            For i As Integer = 1 To Settings.SystemSetting.GatewayCount
                Dim server As ServerSetting = Settings.ServerSettings(i)
                Dim item As New ComboItem
                item.Content = server.MasterName
                item.Value = i
                editor.Items.Add(item)
            Next
            For row As Integer = 0 To Me.Sheets.Rows.Count - 1
                If TypeOf Me.Sheets.Rows(row).Tag Is OutdoorSetting Then
                    Dim outdoor As OutdoorSetting = CType(Me.Sheets.Rows(row).Tag, OutdoorSetting)
                    If outdoor.Server = 0 OrElse outdoor.Server > Settings.SystemSetting.GatewayCount Then
                        Me.Sheets.SetValue(col.Index, row, Nothing)
                    End If
                End If
            Next
            col.Enabled = Settings.SystemSetting.GatewayCount > 1
        End Sub

        ''' <summary>
        ''' Same item list, clearing and enable rule as the Bacnet variant, applied to MultiRemote.
        ''' </summary>
        Private Sub ChangeServerItemsMultiRemote()
            Dim col As Column = Me.Sheets.Columns(0)
            Dim editor As SuperiorComboEditor = CType(col.Editor, SuperiorComboEditor)
            editor.Items.Clear()
            For i As Integer = 1 To Settings.SystemSetting.GatewayCount
                Dim server As ServerSetting = Settings.ServerSettings(i)
                Dim item As New ComboItem
                item.Content = server.MasterName
                item.Value = i
                editor.Items.Add(item)
            Next
            For row As Integer = 0 To Me.Sheets.Rows.Count - 1
                If TypeOf Me.Sheets.Rows(row).Tag Is OutdoorSetting Then
                    Dim outdoor As OutdoorSetting = CType(Me.Sheets.Rows(row).Tag, OutdoorSetting)
                    If outdoor.Server = 0 OrElse outdoor.Server > Settings.SystemSetting.GatewayCount Then
                        Me.Sheets.SetValue(col.Index, row, Nothing)
                    End If
                End If
            Next
            col.Enabled = Settings.SystemSetting.GatewayCount > 1
        End Sub

        ''' <summary>
        ''' 室外機Noのチェックを行います。
        ''' </summary>
        ''' <param name="no">チェックする室外機NO</param>
        Public Function CheckOutdoorNo(ByVal no As Integer) As Boolean
            ' True only for the reserved numbers 61, 62 and 63, and never when
            ' CheckTouchScreenNewVersion is true.
            If SettingUtility.CheckTouchScreenNewVersion(Settings) Then
                Return False
            End If
            Select Case no
                Case OutdoorNoCustomIndoor _
                    , OutdoorNoGeneralPurpose _
                    , OutdoorNoHeatExchange
                    Return True
                Case Else
                    Return False
            End Select
        End Function

        '''-------------------------------------------------------------------------------
        ''' <summary>
        '''     TCSNetが、一つの室外に24台を超えないようにチェックを行います。
        ''' </summary>
        '''-------------------------------------------------------------------------------
        Public Sub CheckInterfaceCount()
            ' Checks the whole collection, not the selection. The message text is M273 for the
            ' touch screen types, Bacnet and MultiRemote, and M272 otherwise.
            Dim maxMessage As String = String.Empty
            Select Case Settings.SystemType
                Case SystemTypes.TouchScreen
                    maxMessage = GetMessage(MessageID.M273)
                Case SystemTypes.TouchScreen1Series, SystemTypes.TouchScreen128
                    maxMessage = GetMessage(MessageID.M273)
                Case SystemTypes.Compliant, SystemTypes.Compliant0Series, SystemTypes.Compliant1Series,
                     SystemTypes.Compliant
                    maxMessage = GetMessage(MessageID.M272)
                Case SystemTypes.Bacnet
                    maxMessage = GetMessage(MessageID.M273)
                Case SystemTypes.MultiRemote
                    maxMessage = GetMessage(MessageID.M273)
                Case Else
                    maxMessage = GetMessage(MessageID.M272)
            End Select

            Dim ifList As New List(Of String)
            For row As Integer = 0 To Me.Sheets.MaxRows - 1
                If TypeOf Me.Sheets.Rows(row).Tag Is OutdoorSetting Then
                    Dim outdoor As OutdoorSetting = CType(Me.Sheets.Rows(row).Tag, OutdoorSetting)
                    Dim key As String = String.Format("{0},{1}", outdoor.Server, outdoor.InterfaceNo)
                    If Not ifList.Contains(key) Then
                        ' Each server and interface pair is checked once, at its first parent row.
                        ' More than 24 units raises InadequateInputException pointing at that
                        ' row's column 1 cell; exactly 24 passes.
                        If Settings.OutdoorSettings.GetOutdoorListToInterface(outdoor.Server, outdoor.InterfaceNo).Count > OutdoorMaxSameLine Then
                            Throw New InadequateInputException(GetMessage(MessageID.M274, maxMessage, OutdoorMaxSameLine), Me.Sheets, 1, row)
                        End If
                        ifList.Add(key)
                    End If
                End If
            Next
        End Sub

#End Region

    End Class
End Namespace
