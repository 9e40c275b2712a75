' Manages the sheet that edits digital I/O equipment, where each row holds its
' DigitalIOEquipmentSetting in Row.Tag and the same object is kept in
' Settings.DigitalIOEquipmentSettings. Add, Copy and Remove change the sheet and that collection
' together, so row tags and collection entries stay paired. SetValue rebuilds every row from the
' collection. After each row change, ChangeChannelItem refreshes that row's channel combos and
' ChangeZoneNameItem refreshes the floor, area and tenant combos for all rows. Equipment numbers
' are 0 (unset) or lie in 10001 to 10060, and NumberingEquipmentNumber fills in the unset ones
' round-robin before rebuilding the sheet.
Namespace Sheets
	''' <summary>
	''' DigitalIO設備データスプレッドアクセスクラス
	''' </summary>
	''' <remarks></remarks>
	Public Class DigitalIOEquipmentSheets
		Inherits AbstractSheets

		''' <summary>
		''' Upper limit on the number of settings, enforced by CheckMaxDigitalIOEquipment and
		''' CheckCopy; together with StartEquipmentNumber it also bounds the number range to
		''' 10001..10060.
		''' </summary>
		Private Const MaxDigitalIOEquipment As Integer = 60
		Private Const StartEquipmentNumber As Integer = 10001

		''' <summary>
		''' Returns the literal 60, which matches MaxDigitalIOEquipment; change both together.
		''' </summary>
		Public ReadOnly Property GetMaxDigitalIOEquipment() As Integer
			Get
				Return 60
			End Get
		End Property

		''' <summary>
		''' コンストラクタ
		''' </summary>
		''' <param name="sheets"></param>
		''' <param name="settings"></param>
		''' <remarks></remarks>
		Public Sub New(ByVal sheets As Midarel.SFC.UI.Forms.Control.SettingSheet, ByVal settings As Midarel.Entity.Settings)
			MyBase.New(sheets, settings)

		End Sub

		''' <summary>
		''' 機器データを追加
		''' </summary>
		''' <remarks></remarks>
		Public Overrides Sub Add()
			Try
				BeginOperation()

				With Me.Sheets
					' Appends an empty row at the bottom; the new row's index is MaxRows - 1.
					.MaxRows = .MaxRows + 1
				End With

				Dim addPosition As Integer = Me.Sheets.MaxRows - 1
				Me.Sheets.ActivePosition = New GrapeCity.Win.ElTabelleSheet.Position(0, addPosition)

				Dim setting As New Midarel.Entity.DigitalIOEquipmentSetting
				' The new setting goes into the collection and the row tag, so the sheet row and
				' the settings stay paired.
				Settings.DigitalIOEquipmentSettings.Add(setting)

				' Only the power factor (column 15) and equipment number (column 16) are written
				' here; the other cells keep their defaults until edited.
				Sheets.SetValue(15, Me.Sheets.ActivePosition.Row, setting.PowerFactor)
				Sheets.SetValue(16, Me.Sheets.ActivePosition.Row, setting.EquipmentNumber)

				' The tag must be set before ChangeChannelItem, because ChangeCommonChannelItem
				' reads the row tag and does nothing when it is Nothing.
				Me.Sheets.Rows(Me.Sheets.MaxRows - 1).Tag = setting
				' Refreshes zone combos on every row, including the new one, and resets any
				' invalid zone numbers to 0.
				ChangeZoneNameItem()
				ChangeChannelItem(addPosition)

			Finally
				EndOperation()
			End Try
		End Sub

		''' <summary>
		''' 機器データを1行コピー
		''' </summary>
		''' <remarks></remarks>
		Public Overrides Sub Copy()
			Try
				BeginOperation()

				With Me.Sheets
					' The source is the active row; the copy is appended as the new last row.
					.MaxRows = .MaxRows + 1
				End With

				Dim sourceSetting As Midarel.Entity.DigitalIOEquipmentSetting = _
					DirectCast(Me.Sheets.Rows(Me.Sheets.ActivePosition.Row).Tag, Midarel.Entity.DigitalIOEquipmentSetting)
				Dim targetSetting As Midarel.Entity.DigitalIOEquipmentSetting = sourceSetting.Clone
				' The clone starts without an equipment number so numbering can later give it a
				' free one instead of duplicating the source's.
				targetSetting.EquipmentNumber = 0
				Settings.DigitalIOEquipmentSettings.Add(targetSetting)

				Me.Sheets.Rows(Me.Sheets.MaxRows - 1).Tag = targetSetting
				' Channel combos are built for the new row before the cells are copied into it.
				ChangeChannelItem(Me.Sheets.MaxRows - 1)

				Dim coppySource As New GrapeCity.Win.ElTabelleSheet.Range(0, Me.Sheets.ActivePosition.Row, Me.Sheets.Columns.Count - 1, Me.Sheets.ActivePosition.Row)
				Dim coppyDitiation As New GrapeCity.Win.ElTabelleSheet.Position(0, Me.Sheets.MaxRows - 1)
				' Copies every cell of the source row, across all columns, into the new row.
				Me.Sheets.Copy(coppySource, coppyDitiation, GrapeCity.Win.ElTabelleSheet.DataTransferMode.All)

				' Overwrites the copied cells with the clone's own values, so the sheet matches
				' targetSetting (including EquipmentNumber 0).
				SetRowValue(targetSetting, Me.Sheets.MaxRows - 1)
				' Only names ending in a digit are incremented, and only the sheet cell in column
				' 4 is changed, not targetSetting.EquipmentName.
				If Not String.IsNullOrEmpty(sourceSetting.EquipmentName) AndAlso _
					VALRIVIA.Framework.Util.NumberUtils.IsNumeric(sourceSetting.EquipmentName.Substring(sourceSetting.EquipmentName.Length - 1, 1)) Then
					Sheets.SetValue(4, coppyDitiation.Row, Midarel.Common.Util.StringUtils.IncrementString(sourceSetting.EquipmentName))
				End If

				Sheets.SetValue(16, coppyDitiation.Row, 0)

				' Moves the cursor to the new row, so a following Copy() call uses the new row as
				' its source.
				Me.Sheets.ActivePosition = New GrapeCity.Win.ElTabelleSheet.Position(0, coppyDitiation.Row)
			Finally
				EndOperation()
			End Try
		End Sub

		''' <summary>
		''' 機器データをコピー
		''' </summary>
		''' <param name="count"></param>
		''' <remarks></remarks>
		Public Overrides Sub Copy(ByVal count As Integer)
			Try
				BeginOperation()

				' IsRunning stays True for the whole batch and is cleared in Finally even if a
				' copy throws.
				Me.Sheets.IsRunning = True
				Dim selectTop As Integer = Me.Sheets.GetSelectedTopRow()
				Dim selectBottom As Integer = Me.Sheets.GetSelectedBottomRow()
				' Rows without a setting tag, such as empty rows, are skipped.
				For index As Integer = selectTop To selectBottom
					If Not TypeOf Me.Sheets.Rows(index).Tag Is Midarel.Entity.DigitalIOEquipmentSetting Then
						Continue For
					End If

					' Range strings are 1-based, so row index 4 selects "5:5".
					Me.Sheets.UIReSelection(New GrapeCity.Win.ElTabelleSheet.Range(String.Format("{0}:{0}", index + 1)))
					For counter As Integer = 0 To count - 1
						Copy()
					Next
				Next
				' Zone combos are refreshed once for all rows after the batch, since Copy() does
				' not refresh them.
				ChangeZoneNameItem()

			Finally
				Me.Sheets.IsRunning = False

				EndOperation()
			End Try
		End Sub

		''' <summary>
		''' 機器データを削除
		''' </summary>
		''' <remarks></remarks>
		Public Overrides Sub Remove()
			Try
				BeginOperation()

				Me.Sheets.IsRunning = True
				Dim selectRanges As GrapeCity.Win.ElTabelleSheet.Range() = Me.Sheets.GetSelectedRows()

				' Each removal shifts the later rows up by one, so the running offset turns the
				' original selection index into the row's current index.
				Dim rowOffset As Integer = 0
				For Each selectRange As GrapeCity.Win.ElTabelleSheet.Range In selectRanges
					For i As Integer = selectRange.TopRow To selectRange.BottomRow
						Dim removeRow As GrapeCity.Win.ElTabelleSheet.Row = Me.Sheets.Rows(i - rowOffset)
						Dim removeSetting As Midarel.Entity.DigitalIOEquipmentSetting = DirectCast(removeRow.Tag, Midarel.Entity.DigitalIOEquipmentSetting)
						' The setting leaves the collection at the same time as its row, so the
						' two stay in sync.
						Settings.DigitalIOEquipmentSettings.Remove(removeSetting)
						Me.Sheets.RemoveRow(removeRow.Index, 1, False)
						rowOffset += 1
					Next
				Next

			Finally
				Me.Sheets.IsRunning = False
				EndOperation()
			End Try
		End Sub

		''' <summary>
		''' チャンネル一覧の選択肢を現在の選択肢より変更
		''' </summary>
		''' <param name="row"></param>
		''' <remarks></remarks>
		Public Sub ChangeChannelItem(ByVal row As Integer)
			ChangeCommonChannelItem(row, DigitalIOEquipmentSettingColumns.DeviceOperationMonitoring, IOFunctions.DeviceOperationMonitoring)
			ChangeCommonChannelItem(row, DigitalIOEquipmentSettingColumns.DeviceAlarmMonitoring, IOFunctions.DeviceAlarmMonitoring)
			ChangeCommonChannelItem(row, DigitalIOEquipmentSettingColumns.DeviceOperationOutput, IOFunctions.DeviceOperationOutput)
			ChangeCommonChannelItem(row, DigitalIOEquipmentSettingColumns.DeviceProhibitedHandOutput, IOFunctions.DeviceProhibitedHandOutput)
			ChangeCommonChannelItem(row, DigitalIOEquipmentSettingColumns.DoorLock, IOFunctions.DoorLock)
			ChangeCommonChannelItem(row, DigitalIOEquipmentSettingColumns.FireAlarm, IOFunctions.FireAlarm)
			ChangeCommonChannelItem(row, DigitalIOEquipmentSettingColumns.PowerMeter, IOFunctions.PowerMeter)
			ChangeCommonChannelItem(row, DigitalIOEquipmentSettingColumns.InputStop, IOFunctions.Stoppage)
			ChangeCommonChannelItem(row, DigitalIOEquipmentSettingColumns.InputOperation, IOFunctions.Operation)
			ChangeCommonChannelItem(row, DigitalIOEquipmentSettingColumns.OutputAlarm, IOFunctions.UnitAlarmOutput)
			ChangeCommonChannelItem(row, DigitalIOEquipmentSettingColumns.OutputOperation, IOFunctions.OperationOutput)
		End Sub

		''' <summary>
		''' チャンネル一覧の選択肢を現在の選択肢より変更する共通処理
		''' </summary>
		''' <param name="row"></param>
		''' <param name="column"></param>
		''' <param name="targetIO"></param>
		''' <remarks></remarks>
		Private Sub ChangeCommonChannelItem(ByVal row As Integer, ByVal column As DigitalIOEquipmentSettingColumns, ByVal targetIO As IOFunctions)
			Dim setting As Midarel.Entity.DigitalIOEquipmentSetting = Me.GetRowTag(Of Midarel.Entity.DigitalIOEquipmentSetting)(row)
			If setting Is Nothing Then Return

			' Passes the row's current channel value for that function to the base class, which
			' rebuilds the combo's choices.
			ChangeChannelComboItems(row, column, targetIO, setting.GetChannelValue(targetIO))
			ChangeCommonChannelEnabled(row, column)
		End Sub

		''' <summary>
		''' 選択肢の参照可能/不可能を切り替えを行う共通化処理
		''' </summary>
		''' <param name="row"></param>
		''' <param name="column"></param>
		''' <remarks></remarks>
		Private Sub ChangeCommonChannelEnabled(ByVal row As Integer, ByVal column As DigitalIOEquipmentSettingColumns)
			'Rowタグがない = 空行であることを意味する
			Dim setting As Midarel.Entity.DigitalIOEquipmentSetting = Me.GetRowTag(Of Midarel.Entity.DigitalIOEquipmentSetting)(row)
			If setting Is Nothing Then Return

			'選択肢数が1より大きい場合(選択するものがある場合)
			If Not DirectCast(Me.Sheets(column, row).Editor, GrapeCity.Win.ElTabelleSheet.Editors.SuperiorComboEditor).Items.Count <= 1 Then
				Me.Sheets(column, row).Enabled = True
			Else
				Me.Sheets(column, row).Enabled = False
			End If
		End Sub

		''' <summary>
		''' ゾーン名の選択肢を現在の選択肢より変更
		''' </summary>
		''' <remarks></remarks>
		Public Sub ChangeZoneNameItem()
			ChangeZoneNameItem(ZoneNameItems.Floor, Nothing)
			ChangeZoneNameItem(ZoneNameItems.Area, Nothing)
			ChangeZoneNameItem(ZoneNameItems.Tenant, Nothing)
		End Sub

		''' <summary>
		''' ゾーン名の選択肢を現在の選択肢より変更
		''' ゾーン名の命名規則が変更された場合に、対応する設定データの値を
		''' 新しい命名規則に添った物に更新する
		''' </summary>
		''' <param name="zone">更新を行うゾーン名の種類</param>
		''' <param name="changeNoList">KeyにもとのID番号、ValueにKey変換後のID番号を持つ辞書オブジェクト</param>
		''' <remarks></remarks>
		Public Sub ChangeZoneNameItem(ByVal zone As ZoneNameItems, ByVal changeNoList As Dictionary(Of Integer, Integer))
			' Monthly-report tenant names have no column on this sheet.
			If zone = ZoneNameItems.MonthlyReportTenant Then
				Return
			End If

			Dim targetColumn As GrapeCity.Win.ElTabelleSheet.Column
			Dim targetCollection As Midarel.Entity.ZoneNameCollection
			' The columns match SetRowValue: Floor is column 5, Area is column 7, and every other
			' kind (Tenant) is column 6.
			Select Case zone
				Case ZoneNameItems.Floor
					targetColumn = Me.Sheets.Columns(5)
					targetCollection = Me.Settings.ZoneNameSetting.FloorNames

				Case ZoneNameItems.Area
					targetColumn = Me.Sheets.Columns(7)
					targetCollection = Me.Settings.ZoneNameSetting.AreaNames

				Case Else
					targetColumn = Me.Sheets.Columns(6)
					targetCollection = Me.Settings.ZoneNameSetting.TenantNames
			End Select
			' One cloned editor is filled with the names marked for display and then shared by
			' every row in that column.
			Dim zoneCombo As GrapeCity.Win.ElTabelleSheet.Editors.SuperiorComboEditor = DirectCast(Me.Sheets.CloneEditor(targetColumn), GrapeCity.Win.ElTabelleSheet.Editors.SuperiorComboEditor)
			For Each zoneName As Midarel.Entity.ZoneNameEntity In targetCollection
				If zoneName.ListDisplayValidity = ListDisplays.Display Then
					Dim item As New GrapeCity.Win.ElTabelleSheet.Editors.ComboItem
					item.Content = zoneName.Name
					item.Value = zoneName.No
					zoneCombo.Items.Add(item)
				End If
			Next

			' Settings are corrected before the sheet is filled, so each cell shows a number the
			' new combo can hold.
			If changeNoList Is Nothing Then
				'変換情報がない場合、不正な値である機器データはID0に変換する
				For Each setting As Midarel.Entity.DigitalIOEquipmentSetting In Settings.DigitalIOEquipmentSettings
					Select Case zone
						Case ZoneNameItems.Floor
							If targetCollection.GetEntity(setting.FloorNo) Is Nothing Then
								setting.FloorNo = 0
							End If
						Case ZoneNameItems.Area
							If targetCollection.GetEntity(setting.AreaNo) Is Nothing Then
								setting.AreaNo = 0
							End If
						Case Else
							If targetCollection.GetEntity(setting.TenantNo) Is Nothing Then
								setting.TenantNo = 0
							End If
					End Select
				Next
			Else
				'変換情報がある場合はそれに従う
				For Each setting As Midarel.Entity.DigitalIOEquipmentSetting In Settings.DigitalIOEquipmentSettings
					Select Case zone
						Case ZoneNameItems.Floor
							If changeNoList.ContainsKey(setting.FloorNo) Then
								' For example, with {3→5}, a FloorNo of 3 becomes 5, while a
								' FloorNo of 4, which is not a key, becomes 0.
								setting.FloorNo = changeNoList(setting.FloorNo)
							Else
								'変換対象のIDでない
								setting.FloorNo = 0
							End If
						Case ZoneNameItems.Area
							If changeNoList.ContainsKey(setting.AreaNo) Then
								setting.AreaNo = changeNoList(setting.AreaNo)
							Else
								'変換対象のIDでない
								setting.AreaNo = 0
							End If
						Case Else
							If changeNoList.ContainsKey(setting.TenantNo) Then
								setting.TenantNo = changeNoList(setting.TenantNo)
							Else
								'変換対象のIDでない
								setting.TenantNo = 0
							End If
					End Select
				Next
			End If

			'シートは、設定データをもとに作成するのが基本
			For row As Integer = 0 To Me.Sheets.Rows.Count - 1
				' Every row is expected to hold a setting tag here.
				Dim setting As Midarel.Entity.DigitalIOEquipmentSetting = DirectCast(Me.Sheets.Rows(row).Tag, Midarel.Entity.DigitalIOEquipmentSetting)
				Dim value As Integer
				Select Case zone
					Case ZoneNameItems.Floor
						value = setting.FloorNo

					Case ZoneNameItems.Area
						value = setting.AreaNo

					Case Else
						value = setting.TenantNo
				End Select
				Me.Sheets(targetColumn.Index, row).Editor = zoneCombo
				' A combo with a single item leaves nothing to choose, so the cell is disabled.
				Me.Sheets(targetColumn.Index, row).Enabled = (zoneCombo.Items.Count > 1)
				Me.Sheets.SetValue(targetColumn.Index, row, value)

				'ゾーン名やIDの数に変化がある可能性のある項目が変化した場合、選択項目の参照可能/不可能を再調査
				Dim zoneColumn As DigitalIOEquipmentSettingColumns
				Select Case zone
					Case ZoneNameItems.Floor
						zoneColumn = DigitalIOEquipmentSettingColumns.Floor

					Case ZoneNameItems.Area
						zoneColumn = DigitalIOEquipmentSettingColumns.Area

					Case Else
						zoneColumn = DigitalIOEquipmentSettingColumns.Tenant
				End Select

				Call ChangeZoneEnabled(row, zoneColumn)
			Next
		End Sub

		''' <summary>
		''' ゾーン名選択肢の参照可能/不可能を切り替えを行う共通化処理
		''' </summary>
		''' <param name="row"></param>
		''' <param name="column"></param>
		''' <remarks></remarks>
		Private Sub ChangeZoneEnabled(ByVal row As Integer, ByVal column As DigitalIOEquipmentSettingColumns)
			'Rowタグがない = 空行であることを意味する
			If Not TypeOf (Me.Sheets.Rows(row).Tag) Is Midarel.Entity.DigitalIOEquipmentSetting Then Return

			' This duplicates the check in ChangeCommonChannelEnabled for zone columns, using the
			' editor just assigned to the cell.
			Dim setting As Midarel.Entity.DigitalIOEquipmentSetting = DirectCast(Me.Sheets.Rows(row).Tag, Midarel.Entity.DigitalIOEquipmentSetting)

			'選択肢数が1より大きい場合(選択するものがある場合)
			If Not DirectCast(Me.Sheets(column, row).Editor, GrapeCity.Win.ElTabelleSheet.Editors.SuperiorComboEditor).Items.Count <= 1 Then
				Me.Sheets(column, row).Enabled = True
			Else
				Me.Sheets(column, row).Enabled = False
			End If
		End Sub

		''' <summary>
		''' 機器名の入力制限をROMファイルの設定に従い変更
		''' </summary>
		''' <param name="column">機器名のカラム番号</param>
		''' <remarks></remarks>
		Private Sub ChangeInputLimit(ByVal column As Integer)
			' Looks up a byte-length limit for this column, keyed by the form's name when the
			' sheet is on a form, then the sheet's name and the column number.
			With Me.Sheets
				Dim formName As String = ""
				If Not .FindForm() Is Nothing Then
					formName = .FindForm().Name
				End If
				Dim settingInputByte As Midarel.SFC.Entity.SheetInputEntity
				settingInputByte = .SheetSetting.GetInputLimit(formName, .Name, Convert.ToString(column), "*", Nothing)
				If Not settingInputByte Is Nothing Then
					Dim targetEditor As GrapeCity.Win.ElTabelleSheet.Editors.TextEditor = _
						DirectCast(.Columns(column).Editor, GrapeCity.Win.ElTabelleSheet.Editors.TextEditor)
					' The limit counts bytes rather than characters, so multibyte text reaches it
					' sooner.
					targetEditor.MaxLength = settingInputByte.LimitInputByte
					targetEditor.LengthAsByte = True
					.Columns(column).Editor = targetEditor
				End If
			End With
		End Sub

		''' <summary>
		''' 設備機器数のチェック
		''' </summary>
		''' <remarks></remarks>
		Public Sub CheckMaxDigitalIOEquipment()
			' Called before adding a row; it throws once the count has already reached 60, so the
			' 61st setting cannot be added.
			If MaxDigitalIOEquipment <= Settings.DigitalIOEquipmentSettings.Count Then
				Throw New ApplicationException(GetMessage(MessageID.M2006, MaxDigitalIOEquipment))
			End If
		End Sub

		Public Function CheckEquipmentNumber(no As Integer) As Boolean
			' 0 means unset and is accepted; otherwise the number must lie in 10001..10060, so
			' 10000 and 10061 fail.
			If no <> 0 And (no < StartEquipmentNumber OrElse no > StartEquipmentNumber + MaxDigitalIOEquipment - 1) Then
				Return False
			End If

			Return True
		End Function

		''' <summary>
		''' コピー数におけるDigitalIO設備数のチェック
		''' </summary>
		''' <param name="count">コピー数</param>
		''' <remarks></remarks>
		Public Sub CheckCopy(Optional ByVal count As Integer = 1)
			' Checks the total that Copy(count) would add, throwing before any row is copied.
			Dim selectTop As Integer = Me.Sheets.GetSelectedTopRow()
			Dim selectBottom As Integer = Me.Sheets.GetSelectedBottomRow()
			Dim coppyCount As Integer = 0
			For index As Integer = selectTop To selectBottom
				If Not TypeOf Me.Sheets.Rows(index).Tag Is Midarel.Entity.DigitalIOEquipmentSetting Then
					Continue For
				End If
				' Only rows with a setting are counted, each once per copy. With 58 settings and 3
				' selected rows, 58 + 3 = 61 exceeds 60 and throws; so does 1 row copied 3 times.
				coppyCount += count

				'コピーしたことにより最大設定数を超えるか？
				If MaxDigitalIOEquipment < Settings.DigitalIOEquipmentSettings.Count + coppyCount Then
					Throw New ApplicationException(GetMessage(MessageID.M2006, MaxDigitalIOEquipment))
				End If
			Next
		End Sub

		''' <summary>
		''' 未設定部分に対して設備機器番号の採番を行う(全置換ではない)
		''' </summary>
		''' <remarks></remarks>
		Public Sub NumberingEquipmentNumber()
			' Numbers are assigned in the settings first, then the sheet is rebuilt from them,
			' with Reentrant disabled during the rebuild and restored in Finally.
			NumberingUnsetEquipmentNumber()
			Try
				Me.Sheets.Reentrant = False
				SetValue()
			Finally
				Me.Sheets.Reentrant = True
			End Try
		End Sub

		''' <summary>
		''' 未設定部分に対して設備機器番号の採番を行う(全置換ではない)
		''' </summary>
		''' <remarks></remarks>
		Public Sub NumberingUnsetEquipmentNumber()
			For Each setting As Midarel.Entity.DigitalIOEquipmentSetting In Settings.DigitalIOEquipmentSettings
				If setting.EquipmentNumber = 0 Then
					' Each call rebuilds the used list, so numbers assigned earlier in this loop
					' are already excluded.
					setting.EquipmentNumber = GetFreeEquipmentNumber()
				End If
			Next
		End Sub

		Private Function GetFreeEquipmentNumber() As Integer
			Dim usedEquipmentNumberList As New List(Of Integer)

			For Each setting As Midarel.Entity.DigitalIOEquipmentSetting In Settings.DigitalIOEquipmentSettings
				If setting.EquipmentNumber > 0 Then
					usedEquipmentNumberList.Add(setting.EquipmentNumber)
				End If
			Next

			' The end number is 10001 + 60 - 1 = 10060.
			Dim endEquipmentNo As Integer = StartEquipmentNumber + MaxDigitalIOEquipment - 1
			Dim startEquipmentNo As Integer = Settings.OptionSetting.LastEquipmentNo
			' A stored last number that is out of range, or already at 10060, restarts the search
			' from 10001.
			If startEquipmentNo < StartEquipmentNumber OrElse startEquipmentNo >= endEquipmentNo Then
				startEquipmentNo = StartEquipmentNumber - 1
			End If

			'前回の採番済管理NOの次のNOを起点にする
			For i As Integer = startEquipmentNo + 1 To endEquipmentNo
				If Not usedEquipmentNumberList.Contains(i) Then
					Settings.OptionSetting.LastEquipmentNo = i
					Return i
				End If
			Next

			' It then wraps around to search from 10001 up to the last number given out.
			For i As Integer = StartEquipmentNumber To startEquipmentNo
				If Not usedEquipmentNumberList.Contains(i) Then
					Settings.OptionSetting.LastEquipmentNo = i
					Return i
				End If
			Next

			' 0 means every number from 10001 to 10060 is taken, so the setting stays unset.
			Return 0
		End Function

		''' <summary>
		''' データ設定をシートにセット
		''' </summary>
		''' <remarks></remarks>
		Public Overrides Sub SetValue()
			Try
				BeginOperation()

				With Me.Sheets
					' Clears the sheet, then adds one row per setting in collection order, so row
					' index equals collection index.
					.MaxRows = 0
					For insertIndex As Integer = 0 To Settings.DigitalIOEquipmentSettings.Count - 1
						With Me.Sheets
							.MaxRows = .MaxRows + 1
						End With
						Dim insertRow As Integer = Me.Sheets.MaxRows - 1

						Dim setting As Midarel.Entity.DigitalIOEquipmentSetting = Settings.DigitalIOEquipmentSettings(insertIndex)
						' The tag is set before ChangeChannelItem, which reads it to build the
						' row's channel choices.
						Me.Sheets.Rows(insertRow).Tag = setting
						ChangeChannelItem(insertRow)
						SetRowValue(setting, insertRow)
					Next
				End With

				' Column 4 holds the equipment name.
				ChangeInputLimit(4)
				' Zone combos are filled after all rows exist, because they are set on every row.
				ChangeZoneNameItem()
			Finally
				EndOperation()
			End Try
		End Sub

		''' <summary>
		''' シート1行に値をセット
		''' </summary>
		''' <param name="setting"></param>
		''' <param name="rowIndex"></param>
		''' <remarks></remarks>
		Private Sub SetRowValue(ByVal setting As Midarel.Entity.DigitalIOEquipmentSetting, ByVal rowIndex As Integer)
			Sheets.SetValue(0, rowIndex, setting.DeviceOperationMonitoringChannel)
			Sheets.SetValue(1, rowIndex, setting.DeviceAlarmMonitoringChannel)
			Sheets.SetValue(2, rowIndex, setting.DeviceOperationOutputChannel)
			Sheets.SetValue(3, rowIndex, setting.DeviceProhibitedHandOutputChannel)
			Sheets.SetValue(4, rowIndex, setting.EquipmentName)
			Sheets.SetValue(5, rowIndex, setting.FloorNo)
			Sheets.SetValue(6, rowIndex, setting.TenantNo)
			Sheets.SetValue(7, rowIndex, setting.AreaNo)
			Sheets.SetValue(8, rowIndex, setting.DoorLockChannel)
			Sheets.SetValue(9, rowIndex, setting.FireAlarmChannel)
			Sheets.SetValue(10, rowIndex, setting.InputStopChannel)
			Sheets.SetValue(11, rowIndex, setting.InputOperationChannel)
			Sheets.SetValue(12, rowIndex, setting.OutputAlarmChannel)
			Sheets.SetValue(13, rowIndex, setting.OutputOperationChannel)
			Sheets.SetValue(14, rowIndex, setting.PowerMeterChannel)
			Sheets.SetValue(15, rowIndex, setting.PowerFactor)
			Sheets.SetValue(16, rowIndex, setting.EquipmentNumber)
		End Sub
	End Class
End Namespace
