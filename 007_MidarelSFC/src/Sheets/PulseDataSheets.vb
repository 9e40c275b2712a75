' Displays a list of pulse check entries, one row per entry and one column per member of
' PulseDataSheetColumns. Each cell is filled by reading the entity property whose name matches the
' enum member. Four numeric columns then take their decimal and group separators from the current
' culture.
Imports Midarel.SFC.Entity
Imports Midarel.SFC.UI.Forms.Control
Imports VALRIVIA.Framework.Util

Namespace Sheets
	''' <summary>
	''' パルスデータシート用クラス
	''' </summary>
	''' <remarks></remarks>
	Public Class PulseDataSheets
		Inherits AbstractSheets

		''' <summary>
		''' パルスチェック情報一覧
		''' </summary>
		''' <remarks></remarks>
		Private _pulseCheckList As List(Of PulseCheckEntity)

		''' <summary>
		''' コンストラクタ
		''' </summary>
		''' <param name="sheets"></param>
		''' <remarks></remarks>
		Public Sub New(ByVal sheets As SettingSheet, ByVal dataList As List(Of PulseCheckEntity))
			' No settings object is passed to the base class; all data comes from the list given
			' here.
			MyBase.New(sheets, Nothing)

			_pulseCheckList = dataList
		End Sub

		''' <summary>
		''' データ設定をシートにセット
		''' </summary>
		''' <remarks></remarks>
		Public Overrides Sub SetValue()
			Try
				BeginOperation()

				Me.Sheets.MaxRows = 0

				' The sheet is cleared first, so it ends with exactly as many rows as the list has
				' entries, in list order.
				For Each setting As PulseCheckEntity In _pulseCheckList
					With Me.Sheets
						.MaxRows = .MaxRows + 1
					End With
					Dim insertRow As Integer = Me.Sheets.MaxRows - 1

					For Each sheetColumn As PulseDataSheetColumns In [Enum].GetValues(GetType(PulseDataSheetColumns))
						' The enum value is the column index and its name is the property name, so
						' each member name must match a PulseCheckEntity property.
						Sheets.SetValue(sheetColumn, insertRow, ReflectionUtils.GetPropertyValue(sheetColumn.ToString, setting))
					Next
				Next

				ChangeDisplayFormat(PulseDataSheetColumns.ConstantPulse)
				ChangeDisplayFormat(PulseDataSheetColumns.PowerStartValue)
				ChangeDisplayFormat(PulseDataSheetColumns.PowerPresentValue)
				ChangeDisplayFormat(PulseDataSheetColumns.PowerCountValue)
			Finally
				EndOperation()
			End Try
		End Sub

		''' <summary>
		''' 表示フォーマットを変更
		''' </summary>
		''' <param name="column"></param>
		''' <remarks></remarks>
		Private Sub ChangeDisplayFormat(ByVal column As Integer)
			' Only columns edited by a NumberEditor are changed; any other editor is left as it
			' is.
			If TypeOf (Me.Sheets.Columns(column).Editor) Is GrapeCity.Win.ElTabelleSheet.Editors.NumberEditor Then
				Dim targetEditor As GrapeCity.Win.ElTabelleSheet.Editors.NumberEditor = _
					DirectCast(Me.Sheets.Columns(column).Editor, GrapeCity.Win.ElTabelleSheet.Editors.NumberEditor)

				Dim ruleInfo As System.Globalization.NumberFormatInfo = System.Globalization.NumberFormatInfo.CurrentInfo
				' Only the first character of each separator is used; for example, a culture using
				' "," for decimals shows 1,5 instead of 1.5.
				targetEditor.DecimalPoint = ruleInfo.NumberDecimalSeparator.ToCharArray()(0)
				targetEditor.Separator = ruleInfo.NumberGroupSeparator.ToCharArray()(0)
				Me.Sheets.Columns(column).Editor = targetEditor
			End If
		End Sub
	End Class
End Namespace
