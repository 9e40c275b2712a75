Imports Midarel.Entity
Imports Midarel.SFC.Sheets
Imports Midarel.SFC.UI.Forms.Control

Namespace Checker
  ''' <summary>
  ''' デジタル入出力設備入力用チェック
  ''' </summary>
  ''' <remarks></remarks>
  Public Class DigitalIOEquipmentChecker
    Inherits AbstractChecker

#Region "constructor"
    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <param name="sheets">Excelシート</param>
    ''' <param name="settings">Settings情報</param>
    Public Sub New(ByVal sheets As SettingSheet, ByVal settings As Settings)
      ' The base constructor receives the sheet and the settings; the checks below read rows from
      ' Me.Settings and point their errors at cells through Me.Sheets.
      MyBase.New(sheets, settings)
    End Sub
#End Region

#Region "入力チェック"
    ''' <summary>
    ''' 入力チェックを行う
    ''' </summary>
    Public Overrides Sub InputCheck()
      ' Only the TouchScreen128 system type has checks, and there is no Case Else, so for any
      ' other type InputCheck returns without checking anything or throwing.
      Select Case Me.Settings.SystemType

        Case SystemTypes.TouchScreen128

          ' Each check stops at the first bad row by throwing InadequateInputException, so one
          ' call reports at most one error. Because the required check runs first, a row with no
          ' channel set is reported as error 2009 and never reaches the duplicate check.
          Me.InputCheckForTscCT128()

      End Select
    End Sub


#Region "TSC-CT128用"
    ''' <summary>
    ''' TSC-CT128用入力チェック
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub InputCheckForTscCT128()
      '必須入力チェック
      Me.CheckRequiredInput()

      'インターフェース・チャンネル重複チェック
      Me.CheckDuplicate()
    End Sub
#End Region

    ''' <summary>
    ''' 必須入力チェック
    ''' </summary>
    Private Sub CheckRequiredInput()
      ' The list index is passed as the sheet row. The message shows rowNo+1 as the row number.
      For rowNo As Integer = 0 To Me.Settings.DigitalIOEquipmentSettings.Count - 1
        ' A zero value counts as not entered. A row fails with 2009 at the EquipmentNumber column
        ' only if all four channels are zero; one non-zero channel is enough. After that, name,
        ' floor, tenant and area are checked in that order, and only the first missing one is
        ' reported as message 214, with that column's caption. For example, at list index 3 with
        ' FloorNo 0, the message shows the Floor caption and row 4, and the Floor cell at row 3 is
        ' marked.
        Dim digitalIO As DigitalIOEquipmentSetting = Me.Settings.DigitalIOEquipmentSettings(rowNo)

        'デバイス運転監視・デバイス警報監視・デバイス強制停止・デバイス運転状態出力・デバイス運転指令出力未入力
        If digitalIO.DeviceOperationMonitoringChannel = 0 AndAlso _
           digitalIO.DeviceAlarmMonitoringChannel = 0 AndAlso _
           digitalIO.DeviceOperationOutputChannel = 0 AndAlso _
           digitalIO.DeviceProhibitedHandOutputChannel = 0 Then
          '入力不十分エラー用例外を投げる
          Throw New InadequateInputException(2009, _
                                              Me.Sheets, DigitalIOEquipmentSettingColumns.EquipmentNumber, rowNo)
        End If

        '設備名・階・テナント部・エリア未入力
        If String.IsNullOrEmpty(digitalIO.EquipmentName) Then
          '入力不十分エラー用例外を投げる
          Throw New InadequateInputException(Me.GetMessage(214, Me.Sheets.ColumnHeaders(DigitalIOEquipmentSettingColumns.EquipmentName, 0).Caption, rowNo + 1), _
                                              Me.Sheets, DigitalIOEquipmentSettingColumns.EquipmentName, rowNo)
        ElseIf digitalIO.FloorNo = 0 Then
          '入力不十分エラー用例外を投げる
          Throw New InadequateInputException(Me.GetMessage(214, Me.Sheets.ColumnHeaders(DigitalIOEquipmentSettingColumns.Floor, 0).Caption, rowNo + 1), _
                                              Me.Sheets, DigitalIOEquipmentSettingColumns.Floor, rowNo)
        ElseIf digitalIO.TenantNo = 0 Then
          '入力不十分エラー用例外を投げる
          Throw New InadequateInputException(Me.GetMessage(214, Me.Sheets.ColumnHeaders(DigitalIOEquipmentSettingColumns.Tenant, 0).Caption, rowNo + 1), _
                                              Me.Sheets, DigitalIOEquipmentSettingColumns.Tenant, rowNo)
        ElseIf digitalIO.AreaNo = 0 Then
          '入力不十分エラー用例外を投げる
          Throw New InadequateInputException(Me.GetMessage(214, Me.Sheets.ColumnHeaders(DigitalIOEquipmentSettingColumns.Area, 0).Caption, rowNo + 1), _
                                              Me.Sheets, DigitalIOEquipmentSettingColumns.Area, rowNo)
        End If

      Next
    End Sub

    ''' <summary>
    ''' インターフェース・チャンネル重複チェック
    ''' </summary>
    Private Sub CheckDuplicate()
      ' Runs after the required check, so every row here has at least one channel set.
      For rowNo As Integer = 0 To Me.Settings.DigitalIOEquipmentSettings.Count - 1
        ' Each row is compared with every later row, so the number of comparisons grows with the
        ' square of the row count. Channels equal to zero are skipped, so unset channels never
        ' clash with each other.
        Dim digitalIO As DigitalIOEquipmentSetting = Me.Settings.DigitalIOEquipmentSettings(rowNo)

        ' Starting at rowNo+1 compares each pair once. The error is reported at the earlier row.
        For compRowNo As Integer = rowNo + 1 To Me.Settings.DigitalIOEquipmentSettings.Count - 1
          ' Each channel kind is compared only with the same kind in the other row. Monitoring
          ' channel 3 in one row and alarm channel 3 in another is not a duplicate, but alarm
          ' channel 5 in rows 0 and 2 throws 2008 at DeviceAlarmMonitoring for row 0. The ElseIf
          ' chain reports only the first matching kind, in the order operation monitoring, alarm,
          ' operation output, then prohibited hand output.
          Dim compDigitalIO As DigitalIOEquipmentSetting = Me.Settings.DigitalIOEquipmentSettings(compRowNo)

          'デバイス運転監視
          If digitalIO.DeviceOperationMonitoringChannel <> 0 AndAlso _
              digitalIO.DeviceOperationMonitoringChannel = compDigitalIO.DeviceOperationMonitoringChannel Then
            '入力重複エラー用例外を投げる
            Throw New InadequateInputException(2008, _
                                                Me.Sheets, DigitalIOEquipmentSettingColumns.DeviceOperationMonitoring, rowNo)
            'デバイス警報監視
          ElseIf digitalIO.DeviceAlarmMonitoringChannel <> 0 AndAlso _
                 digitalIO.DeviceAlarmMonitoringChannel = compDigitalIO.DeviceAlarmMonitoringChannel Then
            '入力重複エラー用例外を投げる
            Throw New InadequateInputException(2008, _
                                                Me.Sheets, DigitalIOEquipmentSettingColumns.DeviceAlarmMonitoring, rowNo)
            'デバイス運転指令出力
          ElseIf digitalIO.DeviceOperationOutputChannel <> 0 AndAlso _
                 digitalIO.DeviceOperationOutputChannel = compDigitalIO.DeviceOperationOutputChannel Then
            '入力重複エラー用例外を投げる
            Throw New InadequateInputException(2008, _
                                                Me.Sheets, DigitalIOEquipmentSettingColumns.DeviceOperationOutput, rowNo)
            'デバイス強制停止
          ElseIf digitalIO.DeviceProhibitedHandOutputChannel <> 0 AndAlso _
                 digitalIO.DeviceProhibitedHandOutputChannel = compDigitalIO.DeviceProhibitedHandOutputChannel Then
            '入力重複エラー用例外を投げる
            Throw New InadequateInputException(2008, _
                                                Me.Sheets, DigitalIOEquipmentSettingColumns.DeviceProhibitedHandOutput, rowNo)
          End If

        Next
      Next
    End Sub
#End Region

  End Class
End Namespace
