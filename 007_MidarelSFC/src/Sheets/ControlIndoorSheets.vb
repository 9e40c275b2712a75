' Shows one row per top-level indoor unit and one column per control input whose I/O function
' matches this sheet's control type, and lets the user set a level for each unit and input.
' SetControlColumns builds the input columns and tags each with a template ControlInputEntity, and
' SetAllCellEditer gives them a shared editor. SetValue reads those column tags, so the columns
' must exist before it runs. SetValue then ties each cell to the entity that sits in the indoor
' unit's collection. Because of that link, ChangeControlSetting writes levels straight into the
' settings, and Check requires every input column to be used at least once.
Imports VALRIVIA.Framework.Util
Imports VALRIVIA.Framework.UI.Forms.Control
Imports GrapeCity.Win.ElTabelleSheet
Imports GrapeCity.Win.ElTabelleSheet.Editors
Imports Midarel.SFC.UI.Forms.Control
Imports Midarel.Entity

Namespace Sheets

    Public Class ControlIndoorSheets

        Inherits AbstractSheets

        Private Const BlankHeaderString As String = "-"

        Private _sheetType As ControlSheetTypes

        ''' <summary>
        ''' Picks which ControlLink collection this sheet edits from _sheetType. With None, the
        ''' getter returns Nothing and the setter stores nothing.
        ''' </summary>
        Private Property InputCollection(ByVal indoor As IndoorSetting) As ControlInputCollection
            Get
                Select Case _sheetType
                    Case ControlSheetTypes.Demand
                        Return indoor.ControlLink.Demand
                    Case ControlSheetTypes.FireAlarm
                        Return indoor.ControlLink.FireAlarm
                    Case ControlSheetTypes.PowerOutage
                        Return indoor.ControlLink.PowerOutage
                    Case ControlSheetTypes.Security
                        Return indoor.ControlLink.Security
                    Case ControlSheetTypes.PrivatePowerGeneration
                        Return indoor.ControlLink.PrivatePowerGeneration
                    Case ControlSheetTypes.General
                        Return indoor.ControlLink.General
                    Case Else
                        Return Nothing
                End Select
            End Get
            Set(ByVal value As ControlInputCollection)
                Select Case _sheetType
                    Case ControlSheetTypes.Demand
                        indoor.ControlLink.Demand = value
                    Case ControlSheetTypes.FireAlarm
                        indoor.ControlLink.FireAlarm = value
                    Case ControlSheetTypes.PowerOutage
                        indoor.ControlLink.PowerOutage = value
                    Case ControlSheetTypes.Security
                        indoor.ControlLink.Security = value
                    Case ControlSheetTypes.PrivatePowerGeneration
                        indoor.ControlLink.PrivatePowerGeneration = value
                    Case ControlSheetTypes.General
                        indoor.ControlLink.General = value
                End Select
            End Set
        End Property

        Public Sub New(ByVal sheets As SettingSheet, ByVal settings As Settings)
            MyBase.New(sheets, settings)

            _sheetType = ControlSheetTypes.None

            ' The sheet's Tag chooses the control type. Any other Tag leaves None, and
            ' SetControlColumns then adds no columns.
            If TypeOf (sheets.Tag) Is ControlSheetTypes Then
                _sheetType = CType(sheets.Tag, ControlSheetTypes)
            End If
        End Sub

        Public Overrides Sub SetValue()
            ' Rows are rebuilt from scratch, with one row appended for each indoor unit whose
            ' ParentID is 0.
            Me.Sheets.MaxRows = 0

            For i As Integer = 0 To Settings.ZoneSetting.GetIndoorList.Count - 1
                Dim indoor As IndoorSetting = Settings.ZoneSetting.GetIndoorList()(i)

                If indoor.ParentID = 0 Then
                    Dim row As Row

                    Me.Sheets.MaxRows += 1
                    row = Me.Sheets.Rows(Me.Sheets.MaxRows - 1)
                    row.Tag = indoor
                    Me.Sheets.RowHeaders(0, row.Index).Caption = indoor.ModelID.ToString()
                    Me.Sheets.SetValue(0, row.Index, indoor.ModelID)
                    Me.Sheets.SetValue(1, row.Index, indoor.InterfaceNo)
                    Me.Sheets.SetValue(2, row.Index, indoor.LineAddress)
                    Me.Sheets.SetValue(3, row.Index, indoor.ModelNo)
                    Me.Sheets.SetValue(4, row.Index, indoor.UnitName)

                    Dim control As ControlInputCollection

                    ' A fresh collection is built from the current columns only and then replaces
                    ' the unit's old one. Entries that match no column are therefore dropped.
                    control = New ControlInputCollection()
                    For j As Integer = 5 To Me.Sheets.MaxColumns - 1
                        Dim entity As ControlInputEntity = CType(Me.Sheets.Columns(j).Tag, ControlInputEntity)

                        ' A column with no tag is the "-" placeholder that SetControlColumns adds
                        ' when no input matches.
                        If entity Is Nothing Then
                            Me.Sheets.SetValue(j, row.Index, ControlInputSettingTypes.None)
                            Continue For
                        End If

                        Dim c As ControlInputEntity = Me.InputCollection(indoor).GetEntity(entity)

                        If c Is Nothing Then
                            ' A clone gives each cell its own entity, so setting one unit's level
                            ' never changes the column template or another unit.
                            Dim ent As ControlInputEntity = entity.Clone()

                            Me.Sheets.SetValue(j, row.Index, ControlInputSettingTypes.None)

                            Me.Sheets(j, row.Index).Tag = ent
                            control.Add(ent)
                        Else
                            Me.Sheets.SetValue(j, row.Index, c.Level)

                            Me.Sheets(j, row.Index).Tag = c
                            control.Add(c)

                            ' If the stored level shows no text in the cell, the cell and the
                            ' entity are both reset to None.
                            If String.IsNullOrEmpty(Me.Sheets.GetText(j, row.Index)) Then
                                Me.Sheets.SetValue(j, row.Index, ControlInputSettingTypes.None)
                                c.Level = ControlInputSettingTypes.None
                            End If
                        End If
                    Next

                    control.Sort()
                    Me.InputCollection(indoor) = control

                End If
            Next

            Me.Sheets.AutofitRowHeightFix()

            For i As Integer = 5 To Me.Sheets.MaxColumns - 1
                Me.Sheets.AutofitColumnWidth(i)
            Next
        End Sub

        Public Overrides Sub Check()
            ' Every input column needs at least one row with a value above zero. With no rows at
            ' all, find stays False and the check throws, reporting the column at row 0.
            For i As Integer = 0 To Me.Sheets.MaxColumns - 1
                If TypeOf Me.Sheets.Columns(i).Tag Is ControlInputEntity Then
                    Dim find As Boolean = False

                    For j As Integer = 0 To Me.Sheets.MaxRows - 1
                        find = (Convert.ToInt32(Me.Sheets.GetValue(i, j)) > 0)

                        If find Then
                            Exit For
                        End If
                    Next

                    If find = False Then
                        Throw New InadequateInputException(GetMessage(MessageID.M245), Me.Sheets, i, 0)
                    End If
                End If
            Next
        End Sub

        Public Sub SetControlColumns()
            Dim iof As IOFunctions = IOFunctions.None

            Select Case _sheetType
                Case ControlSheetTypes.Demand
                    iof = IOFunctions.Demand
                Case ControlSheetTypes.FireAlarm
                    iof = IOFunctions.FireAlarm
                Case ControlSheetTypes.PowerOutage
                    iof = IOFunctions.PowerOutage
                Case ControlSheetTypes.Security
                    iof = IOFunctions.Security
                Case ControlSheetTypes.PrivatePowerGeneration
                    iof = IOFunctions.PrivatePowerGeneration
                Case ControlSheetTypes.General
                    iof = IOFunctions.General
                Case Else
                    Return
            End Select

            ' Five fixed columns come first (model, interface, line address, model number, name).
            ' Input columns start at index 5, and at least one is kept.
            Me.Sheets.MaxColumns = 6

            Dim committted As Integer = 5
            Dim server As ServerSetting = Nothing

            ' BACnet systems take their digital I/O channels from the second server entry, and
            ' every other system takes them from the first.
            Select Case Me.Settings.SystemType
                Case SystemTypes.BACnet
                    server = Settings.ServerSettings(1) '変電向けI/Oサーバ
                Case Else
                    server = Settings.ServerSettings(0)
            End Select

            For i As Integer = 0 To server.DigitalIOCount - 1
                Dim relay As RelayInterface = server.DigitalIOInterface(i)
                Dim channelNo As Integer = 0

                For Each chan As Channel In relay.Channels
                    ' Channel numbers are 1-based and count every channel on the interface, not
                    ' only matching ones. If the first channel has another function and the second
                    ' matches, the column gets ChannelNo 2.
                    channelNo += 1

                    If chan.IOFunction = iof Then
                        Me.Sheets.MaxColumns = committted + 1
                        ' Header row 1 holds the channel or signal name. Header row 0 is merged
                        ' across all input columns below.
                        Me.Sheets.ColumnHeaders(committted, 1).Caption = chan.Name
                        Me.Sheets.Columns(committted).Tag = New ControlInputEntity() With _
                            {.InputType = ControlInputTypes.Interface, .ServerNo = server.No, .InterfaceIndexNo = i, .ChannelNo = channelNo}
                        committted += 1
                    End If
                Next
            Next

            ' Control-link signals with the same I/O function are appended after the interface
            ' channels.
            For Each link As ControlLinkEntity In Me.Settings.ControlCommunicationSetting.Links
                If link.IOFunction = iof Then
                    Me.Sheets.MaxColumns = committted + 1
                    Me.Sheets.ColumnHeaders(committted, 1).Caption = link.SignalName
                    Me.Sheets.Columns(committted).Tag = New ControlInputEntity() With _
                        {.InputType = ControlInputTypes.ControlLink, .LinkNo = link.No}
                    committted += 1
                End If
            Next

            Dim headerRange As New Range(5, 0, committted - 1, 0)
            Me.Sheets.ColumnHeaders.Merge(headerRange)

            ' When nothing matched, committted is still 5. Column 5 then becomes a "-" placeholder
            ' with no tag, so Check and ChangeControlSetting skip it.
            If committted - 5 = 0 Then
                Me.Sheets.ColumnHeaders(committted, 1).Caption = BlankHeaderString
                Me.Sheets.Columns(committted).Tag = Nothing
            End If
        End Sub

        Public Sub SetAllCellEditer()
            ' Column 5's editor is cloned once, and that single clone is shared by every input
            ' column.
            Dim cell As SuperiorComboEditor = CType(Me.Sheets.Columns(5).Editor.Clone(), SuperiorComboEditor)

            For i As Integer = 5 To Me.Sheets.MaxColumns - 1
                Me.Sheets.Columns(i).Editor = cell
                Me.Sheets.Columns(i).AlignHorizontal = AlignHorizontal.Center
                Me.Sheets.Columns(i).Lock = True
            Next
        End Sub

        Public Sub ChangeControlSetting(ByVal setValue As Integer)
            Try
                Sheets.BeginOperation()

                Dim ranges As Range() = Sheets.GetSelection()

                For Each range As Range In ranges
                    For j As Integer = range.LeftColumn To range.RightColumn
                        ' Only input columns are changed. Cells without an entity Tag, such as the
                        ' placeholder column, are skipped.
                        If j >= 5 Then
                            For r As Integer = range.TopRow To range.BottomRow
                                If TypeOf (Me.Sheets(j, r).Tag) Is ControlInputEntity Then
                                    Dim entity As ControlInputEntity = CType(Me.Sheets(j, r).Tag, ControlInputEntity)

                                    Me.Sheets.SetValue(j, r, setValue)
                                    ' The entity is the same instance held in the unit's
                                    ' collection, so this writes the level straight into the
                                    ' settings.
                                    entity.Level = setValue
                                End If
                            Next
                        End If
                    Next
                Next

            Finally
                Sheets.EndOperation()
            End Try
        End Sub

        Public Overloads Sub Sort(ByVal targetColumn As Integer)
            Try
                Sheets.BeginOperation()

                ' Clicking the column that is already sorted ascending turns sorting off. Any
                ' other click sorts that column ascending.
                If Me.Sheets.SortKey = targetColumn AndAlso _
                   Me.Sheets.SortKeyOrder = SortOrder.Ascending Then

                    Me.Sheets.SortKeyOrder = SortOrder.Unsorted
                Else
                    Me.Sheets.SortKeyOrder = SortOrder.Ascending
                End If
                Me.Sheets.SortKey = targetColumn

                Dim targetItem As New SortItem(targetColumn, Me.Sheets.SortKeyOrder, New System.Collections.Comparer(System.Globalization.CultureInfo.InvariantCulture))
                ' Column 0 (model ID) is the secondary key, with the same order, so rows with
                ' equal values keep a stable order.
                Dim subItem As New SortItem(0, Me.Sheets.SortKeyOrder, New System.Collections.Comparer(System.Globalization.CultureInfo.InvariantCulture))

                Me.Sheets.Sort(New SortItem() {targetItem, subItem})

            Finally
                Sheets.EndOperation()
            End Try
        End Sub

    End Class

End Namespace
