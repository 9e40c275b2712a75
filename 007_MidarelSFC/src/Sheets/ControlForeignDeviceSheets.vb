' Shows Settings.ControlCommunicationSetting.ForeignDevices as a sheet with one row per entity,
' each row's Tag holding its entity. SetValue rebuilds every row from the list. Add and Remove
' change the list and the rows together and keep No numbered in row order. GetChangedValue copies
' an edited cell back into its entity. The transmission interval is one value for all devices, and
' column 3 is merged across all rows. CheckAdd enforces a per-model row limit, while Check and
' CheckChangingValue validate addresses, required numbers and duplicate IP addresses.
Imports System.Windows.Forms
Imports GrapeCity.Win.ElTabelleSheet.Editors
Imports VALRIVIA.Framework.Util
Imports Midarel.SFC.Manager
Imports Midarel.SFC.Utility
Imports Midarel.SFC.UI.Forms.Control
Imports Midarel.Entity

Namespace Sheets
  ''' <summary>
  ''' Defines how to set the data of Control Foreign Device sheets in system device dialogs.
  ''' </summary>
  Public Class ControlForeignDeviceSheets
    Inherits AbstractSheets

    ''' <summary>
    ''' Key that CheckAdd looks up in the model default's Options to find the maximum number of
    ''' rows.
    ''' </summary>
    Private Const KeyMaxForeignDevice As String = "MaxForeignDevice" '外部機器設定の上限数のキー名称

    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <param name="sheets">設定シート</param>
    ''' <param name="settings">システム設定</param>
    Public Sub New(ByVal sheets As SettingSheet, ByVal settings As Settings)
      MyBase.New(sheets, settings)
    End Sub

    ''' <summary>
    ''' The Control Foreign Device data is set to the sheets.
    ''' </summary>
    Public Overrides Sub SetValue()
      Try
        BeginOperation()
        ' Turning Reentrant off during the fill also makes CheckChangingValue skip its duplicate
        ' check. The Finally turns it back on even if filling fails.
        Sheets.Reentrant = False
        '既存の行をクリア
        Sheets.MaxRows = 0
        For Each item As ControlForeignDeviceEntity In Settings.ControlCommunicationSetting.ForeignDevices
          ' Each entity gets a new row at the end, so row index i maps to list entry i.
          Dim index As Integer = Sheets.MaxRows
          Sheets.MaxRows += 1
          Sheets.Rows(index).Tag = item
          ' Every enum column is filled from the entity property whose name equals the enum
          ' member's name. Enum members and entity property names must therefore stay identical.
          For Each setting As ControlForeignDeviceSettingColumns In [Enum].GetValues(GetType(ControlForeignDeviceSettingColumns))
            Select Case setting
              Case ControlForeignDeviceSettingColumns.IPAddress, _
                   ControlForeignDeviceSettingColumns.SubnetMask
                ' Address values pass through CheckAddressString. An empty result shows the mask
                ' placeholder as text instead of storing a value.
                Dim address As String = StringUtility.CheckAddressString(ReflectionUtils.GetPropertyValue(setting.ToString(), item).ToString())
                If String.IsNullOrEmpty(address) Then
                  Sheets.SetText(setting, index, "_._._._") '未設定のときはデフォルト値を表示させる
                Else
                  Sheets.SetValue(setting, index, address)
                End If
              Case Else
                Sheets.SetValue(setting, index, ReflectionUtils.GetPropertyValue(setting.ToString(), item))
            End Select
          Next
        Next

        If Sheets.MaxRows > 0 Then
          ' Column 3 is merged from row 0 to the last row so one value shows for all rows. The
          ' merge is skipped with no rows, since the range would end at -1.
          Sheets.Merge(New GrapeCity.Win.ElTabelleSheet.Range(3, 0, 3, Sheets.MaxRows - 1))
        End If
      Finally
        Sheets.Reentrant = True
        EndOperation()
      End Try
    End Sub

    ''' <summary>
    ''' Adds an empty data.
    ''' </summary>
    ''' <remarks>Called by plus button.</remarks>
    Public Overrides Sub Add()
      Try
        BeginOperation()
        ' The new entity goes at the end of both the list and the sheet, keeping row and list
        ' indexes aligned. No is one-based, so the third row gets No 3.
        Sheets.MaxRows += 1
        Dim line As Integer = Sheets.MaxRows - 1
        Sheets.ActivePosition = New GrapeCity.Win.ElTabelleSheet.Position(0, line)
        Dim entity As New ControlForeignDeviceEntity With { _
          .No = line + 1 _
        }
        Settings.ControlCommunicationSetting.ForeignDevices.Add(entity)
        Sheets.Rows(line).Tag = entity

        Sheets.SetValue(ControlForeignDeviceSettingColumns.PortNo, line, entity.PortNo)
        ' The first row takes the interval from the column 3 editor's minimum. Later rows copy the
        ' first entity's interval, and the merge is extended to cover the new row.
        If Sheets.MaxRows = 1 Then
          Dim editor As NumberEditor = DirectCast(Sheets.Columns(3).Editor, NumberEditor)
          entity.TransmissionInterval = Convert.ToInt32(editor.MinValue)
          Sheets.SetValue(ControlForeignDeviceSettingColumns.TransmissionInterval, line, entity.TransmissionInterval)
        Else
          entity.TransmissionInterval = Settings.ControlCommunicationSetting.ForeignDevices(0).TransmissionInterval
          Sheets.Merge(New GrapeCity.Win.ElTabelleSheet.Range(3, 0, 3, Sheets.MaxRows - 1))
        End If
      Finally
        EndOperation()
      End Try
    End Sub

    ''' <summary>
    ''' Removes the selected data and recreates the remaining number.
    ''' </summary>
    ''' <remarks>Called by minus button.</remarks>
    Public Overrides Sub Remove()
      Try
        BeginOperation()
        ' Each removal shifts later rows up, so indexes are reduced by offset. For selected rows 2
        ' and 5 in that order, row 2 is deleted and row 5 is then found at index 4.
        Dim topRows As List(Of Integer) = Sheets.GetSelectedRowIndexList()
        Dim offset As Integer = 0

        For Each item As Integer In topRows
          Dim row As GrapeCity.Win.ElTabelleSheet.Row = Sheets.Rows(item - offset)
          Dim target As ControlForeignDeviceEntity = DirectCast(row.Tag, ControlForeignDeviceEntity)
          Settings.ControlCommunicationSetting.ForeignDevices.Remove(target)
          Sheets.RemoveRow(row.Index, 1, False)
          offset += 1
        Next

        ' After removal, No is renumbered 1 to n in row order so the numbers stay contiguous.
        For i As Integer = 0 To Sheets.MaxRows - 1
          DirectCast(Sheets.Rows(i).Tag, ControlForeignDeviceEntity).No = i + 1
        Next

        If Sheets.MaxRows > 0 Then
          ' Row 0 is rewritten with the first remaining entity's interval, so the merged cell
          ' still shows the shared value after the old first row is removed.
          Sheets.SetValue(ControlForeignDeviceSettingColumns.TransmissionInterval, 0, Settings.ControlCommunicationSetting.ForeignDevices(0).TransmissionInterval)
        End If

      Finally
        EndOperation()
      End Try
    End Sub

    ''' <summary>
    ''' Whether the value of selected cell is fit for each editor setting before the accept processing.
    ''' Overrides after checking the empty cell.
    ''' </summary>
    Public Overrides Sub Check()
      ' Unlike the base Check, every cell is scanned regardless of visibility. Address cells must
      ' parse as an IP address (code 218), and port and interval cells must not be blank.
      For line As Integer = 0 To Sheets.MaxRows - 1
        For column As Integer = 0 To Sheets.MaxColumns - 1
          Select Case column
            Case ControlForeignDeviceSettingColumns.IPAddress, _
                 ControlForeignDeviceSettingColumns.SubnetMask
              Dim text As String = Sheets.GetText(column, line)
              Dim address As System.Net.IPAddress = Nothing
              If Not System.Net.IPAddress.TryParse(text, address) Then
                Throw New InadequateInputException(218, Sheets, column, line)
              End If
            Case ControlForeignDeviceSettingColumns.PortNo, _
                 ControlForeignDeviceSettingColumns.TransmissionInterval
              ' The interval is required only on row 0, where the merged column holds it. PortNo
              ' is required on every row. The message carries the column caption and the one-based
              ' row number.
              If (column <> ControlForeignDeviceSettingColumns.TransmissionInterval OrElse line <= 0) _
                AndAlso String.IsNullOrEmpty(Sheets.GetText(column, line).Trim()) Then
                Throw New InadequateInputException(GetMessage(MessageID.M214, Sheets.ColumnHeaders(column).Caption, line + 1), Sheets, column, line)
              End If
          End Select
        Next
      Next
    End Sub

    ''' <summary>
    '''外部機器設定が追加できるかチェックする。
    ''' </summary>
    ''' <exception cref="ApplicationException">外部機器設定が上限に達している</exception>
    Public Sub CheckAdd()
      Dim defaultManager As SystemModelDefaultManager = New SystemModelDefaultManager()
      ' With no MaxForeignDevice entry in the options there is no limit. With a limit of 4, adding
      ' is refused once the sheet already has 4 rows.
      Dim MaxForeignDevice As KeyValueEntity = defaultManager.GetSystemModelDefault(Settings.SystemType, Settings.SystemModelNo, True).Options.GetKeyValueEntity(KeyMaxForeignDevice)
      If MaxForeignDevice IsNot Nothing AndAlso _
         Sheets.MaxRows >= Convert.ToInt32(MaxForeignDevice.Value) Then
        Dim caption As String
        ' The message names the tab page when the sheet sits on a TabPage, and column 3's header
        ' otherwise.
        If TypeOf Sheets.Parent Is TabPage Then
          caption = Sheets.Parent.Text
        Else
          caption = Sheets.ColumnHeaders(3).Caption
        End If
        Throw New ApplicationException(GetMessage(MessageID.M276, caption))
      End If
    End Sub

    ''' <summary>
    ''' Checks IP address in table setting.
    ''' Overrides after checking the empty cell.
    ''' </summary>
    ''' <param name="e">ValueChangingEventArgs.</param>
    Public Sub CheckChangingValue(ByVal e As GrapeCity.Win.ElTabelleSheet.ValueChangingEventArgs)
      Dim column As Integer = e.Position.Column
      ' Only IP address edits are checked, and only while Reentrant is on, so values written
      ' during SetValue are not checked.
      If column = ControlForeignDeviceSettingColumns.IPAddress AndAlso Sheets.Reentrant Then
        Dim currentValue As String = Sheets.ActiveCell.Text.Replace("_", String.Empty)
        ' With placeholders removed, the untouched mask "_._._._" becomes "...", and dropping the
        ' dots leaves nothing, so an empty address is never compared.
        If Not String.IsNullOrEmpty(currentValue.Replace(".", String.Empty)) Then
          For line As Integer = 0 To Sheets.MaxRows - 1
            If line <> e.Position.Row Then
              Dim entity As ControlForeignDeviceEntity = DirectCast(Sheets.Rows(line).Tag, ControlForeignDeviceEntity)
              ' The comparison uses the other rows' stored entity values, not their cell text, and
              ' is ordinal. A match throws M247.
              If String.Equals(currentValue, entity.IPAddress) Then
                Throw New ApplicationException(GetMessage(MessageID.M247))
              End If
            End If
          Next
        End If
      End If
    End Sub

    ''' <summary>
    ''' Gets the changed value of sheet cell and reflects in the setting entity.
    ''' </summary>
    ''' <param name="position">Changed position.</param>
    Public Sub GetChangedValue(ByVal position As GrapeCity.Win.ElTabelleSheet.Position)
      Dim entity As ControlForeignDeviceEntity = DirectCast(Sheets.Rows(position.Row).Tag, ControlForeignDeviceEntity)
      ' The column index is cast to the enum, so column positions must match the enum's values.
      Dim setting As ControlForeignDeviceSettingColumns = DirectCast(position.Column, ControlForeignDeviceSettingColumns)
      Select Case setting
        Case ControlForeignDeviceSettingColumns.IPAddress, _
             ControlForeignDeviceSettingColumns.SubnetMask
          ' Address text is stored without the '_' placeholders. PortNo is stored as an Int32.
          ReflectionUtils.SetPropertyValue(setting.ToString(), entity, Sheets.GetText(position).Replace("_", String.Empty))
        Case ControlForeignDeviceSettingColumns.PortNo
          ReflectionUtils.SetPropertyValue(setting.ToString(), entity, Convert.ToInt32(Sheets.GetValue(position)))
        Case ControlForeignDeviceSettingColumns.TransmissionInterval
          ' An interval edit is written to every entity, keeping the interval identical across all
          ' devices.
          For Each item As ControlForeignDeviceEntity In Settings.ControlCommunicationSetting.ForeignDevices
            item.TransmissionInterval = Convert.ToInt32(Sheets.GetValue(position))
          Next
      End Select
    End Sub
  End Class
End Namespace
