' Populates and shows or hides rows of an IO-kit settings sheet from the system settings, and does
' so only for the TouchScreen1Series and TouchScreen128 system types. SetValue writes one row per
' IOKitSettings entry. ChangeChannelHidden hides every row, then shows the first IOKitCount of
' them. SetHeader copies the first kit's network addresses into row header captions. Sheet edits
' are made between BeginOperation and EndOperation.
Imports VALRIVIA.Framework
Imports Midarel.Entity
Imports Midarel.SFC.UI.Forms.Control
Imports Midarel.SFC.Enums

Namespace Sheets
    ''' <summary>
    ''' 板卡表处理类
    ''' </summary>
    Public Class IOKitSheets
        Inherits AbstractSheets
        ''' <summary>
        ''' 构造函数
        ''' </summary>
        ''' <param name="sheets">板卡表</param>
        ''' <param name="settings">系统设置</param>
        Public Sub New(ByVal sheets As SettingSheet, ByVal settings As Settings)
            MyBase.New(sheets, settings)
        End Sub

        ''' <summary>
        ''' 更改隐藏显示设置（通道数）
        ''' </summary>
        Public Sub ChangeChannelHidden()
            Try
                ' Any other system type leaves the sheet untouched; the Finally block still runs
                ' on this return.
                If Me.Settings.SystemType <> SystemTypes.TouchScreen1Series Then
                    If Me.Settings.SystemType <> SystemTypes.TouchScreen128 Then
                        Return
                    End If
                End If
                Me.Sheets.BeginOperation()
                ' Hiding everything first means rows beyond the kit settings list stay hidden
                ' after the per-row pass.
                Me.HiddenAll()
                If Me.Settings.SystemType = SystemTypes.TouchScreen1Series OrElse Me.Settings.SystemType = SystemTypes.TouchScreen128 Then
                    Me.ChangeChannelHiddenTouchScreen()
                End If
            Finally
                Me.Sheets.EndOperation()
            End Try
        End Sub

        ''' <summary>
        ''' 设置标头（IOKIT的IP地址）
        ''' </summary>
        Public Sub SetHeader()
            If Me.Settings.SystemType = SystemTypes.TouchScreen1Series OrElse Me.Settings.SystemType = SystemTypes.TouchScreen128 Then
                ' Only the first kit's settings are shown, in header rows 1 to 3 of column 0.
                Me.Sheets.RowHeaders(1, 0).Caption = Me.Settings.IOKitSettings(0).IPAddress
                Me.Sheets.RowHeaders(2, 0).Caption = Me.Settings.IOKitSettings(0).SubnetMask
                Me.Sheets.RowHeaders(3, 0).Caption = Me.Settings.IOKitSettings(0).DefaultGateway
            End If
        End Sub

        ''' <summary>
        ''' 设置单元格的值
        ''' </summary>
        Public Overrides Sub SetValue()
            Try
                If Me.Settings.SystemType <> SystemTypes.TouchScreen1Series AndAlso Me.Settings.SystemType <> SystemTypes.TouchScreen128 Then
                    Return
                End If
                Me.Sheets.BeginOperation()
                With Me.Sheets
                    ' The sheet needs at least as many rows as there are kit settings, because
                    ' each index is used directly as a row.
                    For i As Int32 = 0 To Me.Settings.IOKitSettings.Count - 1 Step 1
                        Dim sheetRow = .Rows(i)
                        Dim data = Me.Settings.IOKitSettings(i)
                        ' The row's Tag holds its settings object, so later code can get from a
                        ' row back to its data.
                        sheetRow.Tag = data
                        .SetValue(0, i, data.ChannelCountType)
                    Next
                End With
            Finally
                Me.Sheets.EndOperation()
            End Try
        End Sub

        ''' <summary>
        ''' 更改隐藏显示设置（通道数）（触摸屏）
        ''' </summary>
        Private Sub ChangeChannelHiddenTouchScreen()
            For i As Int32 = 0 To Me.Settings.IOKitSettings.Count - 1 Step 1
                Dim iHidden As Boolean = True
                ' Rows with an index below IOKitCount are shown. For example, with 4 settings and
                ' an IOKitCount of 2, rows 0 and 1 are visible and rows 2 and 3 are hidden.
                If i < Me.Settings.SystemSetting.IOKitCount Then
                    iHidden = False
                End If
                Me.Sheets.Rows(i).Hidden = iHidden
            Next
        End Sub
    End Class
End Namespace
