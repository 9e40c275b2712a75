' Builds and edits the demand-alarm sheet for outdoor units, one row per outdoor setting.
' SetDemandAlarmColumn adds columns from index 5 for every relay channel whose I/O function is
' Demand, each tagged with a template DemandAlarmEntity. SetDemandSheetEditer fits those columns
' with one shared combo editor, and SetValue binds each cell to the unit's own entity through the
' cell Tag. ChangeDemandAlarmSetting writes a value into the selected cells and, through the Tags,
' into the settings.
Imports VALRIVIA.Framework.UI.Forms
Imports VALRIVIA.Framework.Globalization
Imports VALRIVIA.Framework.Globalization.Localizer
Imports Midarel.SFC.Sheets
Imports Midarel.SFC.Sheets.Common
Imports GrapeCity.Win.ElTabelleSheet
Imports Midarel.Entity

Namespace Sheets
    ''' <summary>
    ''' 室外機の需量用シート定義に関する機能を提供するクラス
    ''' </summary>
    Public Class DemandOutdoorSheets
        Inherits AbstractSheets

#Region "Fields"
        ''' <summary>
        ''' Caption of the lone placeholder column left when no channel is set to Demand.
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
        ''' Needs the demand columns and their Tags from SetDemandAlarmColumn. The fixed columns are
        ''' 0 No, 1 interface, 2 line address, 3 combined model and 4 unit name.
        ''' </summary>
        Public Overrides Sub SetValue()
            Sheets.MaxRows = 0
            For i As Integer = 0 To Settings.OutdoorSettings.Count - 1
                Dim outdoorSetting As OutdoorSetting = Settings.OutdoorSettings(i)
                ' Every outdoor setting gets a row, appended in order onto an empty sheet, so the
                ' row index equals i and i addresses the cells.
                Sheets.MaxRows += 1
                Dim row As Row = Sheets.Rows(Sheets.MaxRows - 1)
                row.Tag = outdoorSetting
                Sheets.RowHeaders(0, row.Index).Caption = outdoorSetting.No.ToString
                Sheets.SetValue(0, i, outdoorSetting.No)
                Sheets.SetValue(1, i, outdoorSetting.InterfaceNo)
                Sheets.SetValue(2, i, outdoorSetting.LineAddress)
                Sheets.SetValue(3, i, outdoorSetting.CombinatedModel)
                Sheets.SetValue(4, i, outdoorSetting.UnitName)

                ' The collection is rebuilt and stored back on the unit, so its alarm list holds
                ' one entity per tagged demand column, sorted.
                Dim newCollection As New DemandAlarmCollection
                For c As Integer = 5 To Sheets.MaxColumns - 1
                    Dim alarmEntity As DemandAlarmEntity = DirectCast(Sheets.Columns(c).Tag, DemandAlarmEntity)
                    ' An untagged column is the placeholder, and its cell only shows None.
                    If (alarmEntity Is Nothing) Then
                        Sheets.SetValue(c, i, DemandIndoorTypes.None)
                    Else
                        Dim AC As DemandAlarmEntity = outdoorSetting.DemandAlarmSetting.GetEntity(alarmEntity)
                        If (AC Is Nothing) Then
                            ' The unit has no entry for this channel yet, so it gets its own clone
                            ' rather than the template shared by the column.
                            Dim ad As DemandAlarmEntity = alarmEntity.Clone
                            Sheets.SetValue(c, i, DemandIndoorTypes.None)
                            Sheets(c, i).Tag = ad
                            newCollection.Add(ad)
                        Else
                            Sheets.SetValue(c, i, AC.DemandAlarm)
                            ' The cell Tag and the collection share this object, so later edits
                            ' through the Tag reach the settings.
                            Sheets(c, i).Tag = AC
                            newCollection.Add(AC)
                        End If
                    End If
                Next
                newCollection.Sort()
                outdoorSetting.DemandAlarmSetting = newCollection
            Next

            Sheets.AutofitRowHeightFix()

            ' Demand column widths are fitted once all rows are filled.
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
            ' Column 5 exists even with no demand channel, so it can serve as the placeholder.
            Sheets.MaxColumns = firstDemandColumn + 1

            Dim targetServer As ServerSetting = Nothing
            ' Compliant types scan the compliant setting. Touch-screen types scan the controller
            ' setting, plus the controller's built-in I/O when that is allowed or the type is
            ' TouchScreen128. All other types scan the first server.
            Select Case Settings.SystemType
                Case SystemTypes.Compliant, SystemTypes.Compliant0Series, SystemTypes.Compliant1Series
                    targetServer = Settings.CompliantSetting
                Case SystemTypes.TouchScreen, SystemTypes.TouchScreen0Series, SystemTypes.TouchScreen1Series, SystemTypes.TouchScreen128
                    targetServer = Settings.ControllerSetting
                    If Settings.SystemSetting.ControllerBuiltInIO = Permissions.Allowed OrElse Settings.SystemType = SystemTypes.TouchScreen128 Then
                        For interfaceNo As Integer = 0 To Settings.ControllerBuildInSetting.IOInterface.Length - 1
                            Dim targetCard As RelayInterface = Settings.ControllerBuildInSetting.IOInterface(interfaceNo)
                            Dim channelNo As Integer = 0
                            For Each selectedChannel As Channel In targetCard.Channels
                                ' The channel number is counted before the test, so it starts at
                                ' 1: the third channel on interface 1 yields InterfaceNo 1,
                                ' ChannelNo 3.
                                channelNo += 1
                                If selectedChannel.IOFunction = IOFunctions.Demand Then
                                    Sheets.MaxColumns = currentDemandColumn + 1
                                    Sheets.ColumnHeaders(currentDemandColumn, 1).Caption = selectedChannel.Name
                                    Dim targetColumn As Column = Sheets.Columns(currentDemandColumn)

                                    Dim alarmEntity As New DemandAlarmEntity
                                    ' Built-in channels use ServerNo -1, and server channels below
                                    ' take the server's No.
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

            ' Merges header row 0 over the demand columns; with two demand channels those are
            ' columns 5 and 6, and currentDemandColumn ends at 7.
            Dim headerRange As New Range(firstDemandColumn, 0, currentDemandColumn - 1, 0)
            Sheets.ColumnHeaders.Merge(headerRange)

            Dim demandColumnCount As Integer = currentDemandColumn - firstDemandColumn
            ' With no demand channel, column 5 gets the "-" caption and no Tag, and the method
            ' returns False.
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
            'コンボボックス作成
            Dim comboEditer As Editors.SuperiorComboEditor = DirectCast(Sheets.Columns(5).Editor.Clone, Editors.SuperiorComboEditor)
            ' Item 0 of the cloned editor stays as the template for every new item, so column 5
            ' must carry a combo editor with at least one item.
            Dim comboEditerList As Editors.ComboItemCollection = comboEditer.Items

            'テンプレート以外は削除
            For i As Integer = comboEditerList.Count - 1 To 1 Step -1
                ' Removing from the end keeps the remaining indexes valid.
                comboEditerList.RemoveAt(i)
            Next

            'リソースファイルのデータで追加
            For Each item As ResourceItem In comboBoxData
                ' Each new item copies the template and takes its text and value from the resource
                ' data.
                Dim newitem As Editors.ComboItem = comboEditerList(0).Clone
                newitem.Content = item.Content
                newitem.Value = item.Value
                comboEditerList.Add(newitem)
            Next
            ' One editor instance serves every demand column.
            For c As Integer = 5 To Sheets.MaxColumns - 1
                Sheets.Columns(c).Editor = comboEditer
                Sheets.Columns(c).AlignHorizontal = AlignHorizontal.Center
                Sheets.Columns(c).Lock = True
            Next
        End Sub

        ''' <summary>
        ''' Sets selectValue on selected cells in columns 5 and up, updating both the cell and the
        ''' DemandAlarm of the entity in its Tag.
        ''' </summary>
        Public Sub ChangeDemandAlarmSetting(ByVal selectValue As Integer)
            Try
                Sheets.BeginOperation()
                Dim ranges As Range() = Me.Sheets.GetSelection
                For Each range As Range In ranges
                    For c As Integer = range.LeftColumn To range.RightColumn
                        If c >= 5 Then
                            If Sheets.ColumnHeaders(c, 1).Caption = DemandBlankHeader Then
                                ' The placeholder column ends the whole method; earlier changes
                                ' remain, and EndOperation still runs in Finally.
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

#End Region

    End Class
End Namespace
