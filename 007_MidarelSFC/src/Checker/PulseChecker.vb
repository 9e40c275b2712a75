' Checks pulse power-meter input channels for the two touch-screen system types. It stops at the
' first bad entry with an InadequateInputException that carries the sheet, column and row to point
' at. Each power-meter channel needs a pulse constant of at least 0.1. When the system default
' allows grouping pulse channels, each channel also needs a display name and a SerialNo not shared
' with another channel.
Imports Midarel.Entity
Imports Midarel.SFC.Entity
Imports Midarel.SFC.Sheets
Imports Midarel.SFC.UI.Forms.Control
Imports Midarel.SFC.Utility

Namespace Checker
  Public Class PulseChecker
    Inherits AbstractChecker
    
#Region "constructor"
    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <param name="sheets">Excelシート</param>
    ''' <param name="settings">Settings情報</param>
    Public Sub New(ByVal sheets As SettingSheet, ByVal settings As Settings)
      MyBase.New(sheets, settings)
    End Sub
#End Region

#Region "入力チェック"
    ''' <summary>
    ''' 入力チェックを行う
    ''' </summary>
    Public Overrides Sub InputCheck()
      ' Every other system type passes without any check.
      Select Case Me.Settings.SystemType

        Case SystemTypes.TouchScreen1Series, SystemTypes.TouchScreen0Series

          Me.InputCheckForTsc()

      End Select
    End Sub


#Region "TSC・TSCD用"
    Private Sub InputCheckForTsc()
      Me.CheckInputChannel()
    End Sub
#End Region


    ''' <summary>
    ''' 入力チェックで逐次チェックできない項目に対するチェックを実施する。
    ''' </summary>
    Private Sub CheckInputChannel()
      '読み込みシート特定のため、シート情報が必要
      Dim pulseSheets As New PulseSheets(Me.Sheets, Me.Settings)

      'パルス入力種別が設定されている入出力機能を持つリストを抽出
      Dim pulseInputList = SettingUtility.GetTargetInterfaces(Me.Settings, IOFunctions.PowerMeter)

      ' Row of a channel: eight rows per interface, plus the channel number, plus the sheet's
      ' start row, plus the built-in row offset for interfaces that are not built in. Example:
      ' built-in interface 2, channel 3, start row 10 gives row 29. Message 222 shows the
      ' interface number plus 1.
      For Each interfaceDetail As InterfaceDetail In pulseInputList 
        '現在処理しているインターフェースが設定されている行数を特定する
        '現在行の開始行＋インターフェース番号＊8＋デバイス番号＋インターフェース内のチャンネル
        Dim rowNo As Integer = _
            interfaceDetail.InterfaceNo * 8 _
            + interfaceDetail.ChannelNo _
            + pulseSheets.GetStartRow _
            + If(interfaceDetail.IsBuiltIn, 0, pulseSheets.GetBuiltInRow)

        '入力チェックを行う
        If (interfaceDetail.Channel.PulseConstants < 0.1) Then
          '入力不十分エラーを投げる
          Throw New InadequateInputException(Me.GetMessage(222, Me.Settings.ServerSettings(interfaceDetail.ServerNo).MasterName, interfaceDetail.InterfaceNo + 1, interfaceDetail.Channel.Name), _
                                              Me.Sheets, InterfacePulseColumns.PulseConstants, rowNo)
        End If

        '6.館単位にパルスチャンネルの積算値を加算する
        If SystemDefault.AllowGroupingPulseChannel Then
          ' The message text names row rowNo + 1, while the exception gets rowNo itself as the row
          ' to mark.
          If String.IsNullOrEmpty(interfaceDetail.Channel.DisplayName) Then
            '入力不十分エラーを投げる
            Throw New InadequateInputException(Me.GetMessage(214, Me.Sheets.ColumnHeaders(InterfacePulseColumns.DisplayName, 1).Caption, rowNo + 1), _
                                                Me.Sheets, InterfacePulseColumns.DisplayName, rowNo)
          End If
        End If

        '重複チェック（6.館単位にパルスチャンネルの積算値を加算する場合）
        If SystemDefault.AllowGroupingPulseChannel Then
          ' Channels are compared by reference, so a channel is never matched with itself. Any two
          ' distinct channels with the same SerialNo fail, and the error points at the row of the
          ' channel the outer loop reached first.
          For Each targetInterfaceDetail As InterfaceDetail In pulseInputList
            If (Not interfaceDetail.Channel Is targetInterfaceDetail.Channel) AndAlso _
               targetInterfaceDetail.Channel.SerialNo = interfaceDetail.Channel.SerialNo Then
              '入力重複エラーを投げる
              Throw New InadequateInputException(Me.GetMessage(291), _
                                                Me.Sheets, InterfacePulseColumns.PowerMeterIoNo, rowNo)
            End If
          Next
        End If
      Next
    End Sub
#End Region

  End Class
End Namespace
