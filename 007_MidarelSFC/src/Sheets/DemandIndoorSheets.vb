' Builds and edits the demand-alarm sheet for indoor units. SetDemandAlarmColumn adds one column
' from index 5 for each relay channel whose I/O function is Demand and tags it with a template
' DemandAlarmEntity. SetDemandSheetEditer gives those columns a shared combo editor, and SetValue
' lists the top-level indoor units, binding each demand cell to the unit's own alarm entity
' through the cell Tag. ChangeDemandAlarmSetting writes a chosen value into the selected cells
' and, through those Tags, into the settings, while Sort toggles ascending order on a clicked
' column.
Imports VALRIVIA.Framework.UI.Forms
Imports VALRIVIA.Framework.Globalization
Imports VALRIVIA.Framework.Globalization.Localizer
Imports Midarel.SFC.Sheets
Imports Midarel.SFC.Sheets.Common
Imports GrapeCity.Win.ElTabelleSheet
Imports Midarel.Entity

Namespace Sheets
    ''' <summary>
    ''' 室内機の需量用シート定義に関する機能を提供するクラス
    ''' </summary>
    Public Class DemandIndoorSheets
        Inherits AbstractSheets

#Region "Fields"
        ''' <summary>
        ''' Caption of the lone placeholder column left when no channel is set to Demand;
        ''' ChangeDemandAlarmSetting stops when it meets this caption.
        ''' </summary>
        Private Const DemandBlankHeader As String = "-"
#End Region

#Region "Constructor"
        Public Sub New(ByVal sheets As SFC.UI.Forms.Control.SettingSheet, ByVal settings As Midarel.Entity.Settings)
            MyBase.New(sheets, settings)
        End Sub
#End Region

#Region "Methods"

        ''' <summary>
        ''' Each cell's entity comes from its column's Tag, so the demand columns must already exist
        ''' from SetDemandAlarmColumn. The fixed columns are 0 model ID, 1 floor, 2 tenant, 3 area
        ''' and 4 unit name.
        ''' </summary>
        Public Overrides Sub SetValue()
            Dim indoorSetting As IndoorSetting

            Sheets.MaxRows = 0
            For i As Integer = 0 To Settings.ZoneSetting.GetIndoorList().Count - 1
                indoorSetting = Settings.ZoneSetting.GetIndoorList()(i)
                ' Only units with ParentID 0 get a row, so a row index need not match the list
                ' index i.
                If indoorSetting.ParentID = 0 Then
                    Sheets.MaxRows += 1
                    Dim row As Row = Sheets.Rows(Sheets.MaxRows - 1)
                    row.Tag = indoorSetting
                    Sheets.RowHeaders(0, row.Index).Caption = indoorSetting.ModelID.ToString
                    Sheets.SetValue(0, row.Index, indoorSetting.ModelID)
                    Sheets.SetValue(4, row.Index, indoorSetting.UnitName)
                    Sheets.SetValue(1, row.Index, Settings.ZoneNameSetting.FloorNames.GetZoneName(indoorSetting.FloorNo))
                    Sheets.SetValue(2, row.Index, Settings.ZoneNameSetting.TenantNames.GetZoneName(indoorSetting.TenantNo))
                    Sheets.SetValue(3, row.Index, Settings.ZoneNameSetting.AreaNames.GetZoneName(indoorSetting.AreaNo))

                    ' This new collection replaces the unit's DemandAlarmSetting, leaving one
                    ' entity per tagged demand column; stored entities for channels no longer set
                    ' to Demand are dropped.
                    Dim newCollection As New DemandAlarmCollection
                    For c As Integer = 5 To Sheets.MaxColumns - 1
                        Dim alarmEntity As DemandAlarmEntity = DirectCast(Sheets.Columns(c).Tag, DemandAlarmEntity)
                        If (alarmEntity Is Nothing) Then
                            Sheets.SetValue(c, row.Index, DemandIndoorTypes.None)
                        Else
                            Dim AC As DemandAlarmEntity = indoorSetting.DemandAlarmSetting.GetEntity(alarmEntity)
                            If AC Is Nothing Then
                                ' The unit has no entry for this channel yet, so it gets its own
                                ' clone, and edits to this cell never touch the template shared by
                                ' the column.
                                Dim ad As DemandAlarmEntity = alarmEntity.Clone
                                Sheets.SetValue(c, row.Index, DemandIndoorTypes.None)
                                Sheets(c, row.Index).Tag = ad
                                newCollection.Add(ad)
                            Else
                                Sheets.SetValue(c, row.Index, AC.DemandAlarm)
                                ' The cell Tag and the new collection hold the same object, so
                                ' ChangeDemandAlarmSetting updates the settings directly.
                                Sheets(c, row.Index).Tag = AC
                                newCollection.Add(AC)
                                ' A stored value that shows no text in the editor is treated as
                                ' unset: the cell shows None and DemandAlarm becomes -1.
                                If String.IsNullOrEmpty(Sheets.GetText(c, row.Index)) = True Then
                                    Sheets.SetValue(c, row.Index, DemandIndoorTypes.None)
                                    AC.DemandAlarm = -1
                                End If
                            End If
                        End If
                    Next
                    newCollection.Sort()
                    indoorSetting.DemandAlarmSetting = newCollection
                End If
            Next

            ' Heights and demand column widths are fitted only after every row is filled.
            Sheets.AutofitRowHeightFix()

            For c As Integer = 5 To Sheets.MaxColumns - 1
                Sheets.AutofitColumnWidth(c)
            Next

        End Sub

        ''' <summary>
        ''' 需量アラーム設定分のカラムヘッダーと選択機能を追加します。
        ''' </summary>
        Public Function SetDemandAlarmColumn() As Boolean
            Dim firstDemandColumn As Integer = 5
            Dim currentDemandColumn As Integer = firstDemandColumn
            ' MaxColumns starts at 6 so column 5 exists even when no demand channel is found; in
            ' that case it becomes the placeholder.
            Sheets.MaxColumns = firstDemandColumn + 1

            Dim targetServer As ServerSetting = Nothing
            ' Chooses whose digital I/O cards are scanned: the compliant setting, the controller
            ' setting, or the first server for any other system type.
            Select Case Settings.SystemType
                Case SystemTypes.Compliant, SystemTypes.Compliant0Series, SystemTypes.Compliant1Series
                    targetServer = Settings.CompliantSetting
                Case SystemTypes.TouchScreen, SystemTypes.TouchScreen0Series, SystemTypes.TouchScreen1Series, SystemTypes.TouchScreen128
                    targetServer = Settings.ControllerSetting
                    ' The controller's built-in channels come first, only when built-in I/O is
                    ' allowed or the type is TouchScreen128. Their entities carry ServerNo -1,
                    ' while server channels below take the server's No.
                    If Settings.SystemSetting.ControllerBuiltInIO = Permissions.Allowed OrElse Settings.SystemType = SystemTypes.TouchScreen128 Then
                        For interfaceNo As Integer = 0 To Settings.ControllerBuildInSetting.IOInterface.Length - 1
                            Dim targetCard As RelayInterface = Settings.ControllerBuildInSetting.IOInterface(interfaceNo)
                            Dim channelNo As Integer = 0
                            For Each selectedChannel As Channel In targetCard.Channels
                                ' channelNo is raised before the test, so it is 1-based while
                                ' interfaceNo stays 0-based: the second channel of interface 0
                                ' gives InterfaceNo 0, ChannelNo 2.
                                channelNo += 1
                                If selectedChannel.IOFunction = IOFunctions.Demand Then
                                    ' Growing MaxColumns to one past the current column creates
                                    ' that column before its header and Tag are set.
                                    Sheets.MaxColumns = currentDemandColumn + 1
                                    ' Header row 1 carries the channel name; row 0 is merged later
                                    ' into one band over all demand columns.
                                    Sheets.ColumnHeaders(currentDemandColumn, 1).Caption = selectedChannel.Name
                                    Dim targetColumn As Column = Sheets.Columns(currentDemandColumn)

                                    Dim alarmEntity As New DemandAlarmEntity
                                    alarmEntity.ServerNo = -1
                                    alarmEntity.InterfaceNo = interfaceNo
                                    alarmEntity.ChannelNo = channelNo
                                    targetColumn.Tag = alarmEntity

                                    currentDemandColumn += 1
                                End If
                            Next
                        Next
                    End If
                Case Else
                    targetServer = Settings.ServerSettings(0)
            End Select

            For interfaceNo As Integer = 0 To targetServer.DigitalIOCount - 1
                Dim targetCard As RelayInterface = targetServer.DigitalIOInterface(interfaceNo)
                Dim channelNo As Integer = 0
                For Each selectedChannel As Channel In targetCard.Channels
                    channelNo += 1
                    If selectedChannel.IOFunction = IOFunctions.Demand Then
                        Sheets.MaxColumns = currentDemandColumn + 1
                        Sheets.ColumnHeaders(currentDemandColumn, 1).Caption = selectedChannel.Name
                        Dim targetColumn As Column = Sheets.Columns(currentDemandColumn)

                        Dim alarmEntity As New DemandAlarmEntity
                        alarmEntity.ServerNo = targetServer.No
                        alarmEntity.InterfaceNo = interfaceNo
                        alarmEntity.ChannelNo = channelNo
                        targetColumn.Tag = alarmEntity

                        currentDemandColumn += 1
                    End If
                Next
            Next

            ' Example: three demand channels fill columns 5 to 7, leaving currentDemandColumn at
            ' 8, so row 0 is merged over columns 5 to 7.
            Dim headerRange As New Range(firstDemandColumn, 0, currentDemandColumn - 1, 0)
            Sheets.ColumnHeaders.Merge(headerRange)

            Dim demandColumnCount As Integer = currentDemandColumn - firstDemandColumn
            ' With no demand channel, column 5 gets the "-" caption and no Tag; SetValue then
            ' shows None there, and the method returns False.
            If demandColumnCount = 0 Then
                Sheets.ColumnHeaders(currentDemandColumn, 1).Caption = DemandBlankHeader
                Sheets.Columns(currentDemandColumn).Tag = Nothing
            End If
            Return demandColumnCount > 0
        End Function


        ''' <summary>
        ''' 需量アラーム設定シートのセル編集用クラスを設定する
        ''' </summary>
        ''' <param name="comboBoxData">リソースデータ</param>
        Public Sub SetDemandSheetEditer(ByVal comboBoxData As List(Of ResourceItem))
            ' Column 5 must already carry a SuperiorComboEditor with at least one item, because
            ' item 0 of the clone is the template for every new item.
            Dim comboEditer As Editors.SuperiorComboEditor = DirectCast(Sheets.Columns(5).Editor.Clone, Editors.SuperiorComboEditor)
            Dim comboEditerList As Editors.ComboItemCollection = comboEditer.Items
            ' Removing from the end deletes every item but index 0 without shifting the indexes
            ' still to visit.
            For i As Integer = comboEditerList.Count - 1 To 1 Step -1
                comboEditerList.RemoveAt(i)
            Next
            For Each item As ResourceItem In comboBoxData
                ' Each resource item becomes a copy of the template with its own Content and
                ' Value, and the template stays as the first entry.
                Dim newitem As Editors.ComboItem = comboEditerList(0).Clone
                newitem.Content = item.Content
                newitem.Value = item.Value
                comboEditerList.Add(newitem)
            Next
            For c As Integer = 5 To Sheets.MaxColumns - 1
                Sheets.Columns(c).Editor = comboEditer
                Sheets.Columns(c).AlignHorizontal = AlignHorizontal.Center
                Sheets.Columns(c).Lock = True
            Next
        End Sub

        ''' <summary>
        ''' Applies selectValue to each selected cell in a demand column, setting both the shown
        ''' value and the DemandAlarm of the entity in the cell Tag, which is the object kept in the
        ''' unit's settings.
        ''' </summary>
        Public Sub ChangeDemandAlarmSetting(ByVal selectValue As Integer)
            Try
                Sheets.BeginOperation()
                Dim ranges As Range() = Me.Sheets.GetSelection
                For Each range As Range In ranges
                    For c As Integer = range.LeftColumn To range.RightColumn
                        If c >= 5 Then
                            If Sheets.ColumnHeaders(c, 1).Caption = DemandBlankHeader Then
                                ' Reaching the placeholder ends the whole method: cells already
                                ' changed stay changed, and Finally still calls EndOperation.
                                Exit Sub
                            End If
                            For r As Integer = range.TopRow To range.BottomRow
                                Me.Sheets.SetValue(c, r, selectValue)
                                Dim alarmEntity As DemandAlarmEntity = DirectCast(Me.Sheets(c, r).Tag, DemandAlarmEntity)
                                If alarmEntity IsNot Nothing Then
                                    alarmEntity.DemandAlarm = selectValue
                                End If
                            Next
                        End If
                    Next
                Next
            Finally
                Sheets.EndOperation()
            End Try
        End Sub

        ''' <summary>
        ''' Clicking a column already sorted ascending sets the order to None, and any other click
        ''' sorts ascending; for example, column 2 clicked twice gives Ascending, then None. Column
        ''' 0 is the second key with the same order, and both keys use an invariant-culture
        ''' comparer.
        ''' </summary>
        Public Sub Sort(ByVal targetColumn As Integer)
            Try
                Me.Sheets.BeginOperation()

                If Me.Sheets.SortKey = targetColumn AndAlso Me.Sheets.SortKeyOrder = SortOrder.Ascending Then
                    Me.Sheets.SortKeyOrder = SortOrder.None
                Else
                    Me.Sheets.SortKeyOrder = SortOrder.Ascending
                End If

                Me.Sheets.SortKey = targetColumn
                Dim item As SortItem = New SortItem(targetColumn, Me.Sheets.SortKeyOrder, New System.Collections.Comparer(System.Globalization.CultureInfo.InvariantCulture))
                Dim item1 As SortItem = New SortItem(0, Me.Sheets.SortKeyOrder, New System.Collections.Comparer(System.Globalization.CultureInfo.InvariantCulture))
                Me.Sheets.Sort(New SortItem() {item, item1})

            Finally
                Me.Sheets.EndOperation()
            End Try
        End Sub
#End Region

    End Class
End Namespace
