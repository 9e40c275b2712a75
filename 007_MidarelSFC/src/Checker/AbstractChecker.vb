' Base for input checkers. It holds the sheet, the settings and a system-model default that is
' looked up once from the settings. It gives subclasses message text and message boxes through the
' sheet's message manager, and each subclass supplies the checks in InputCheck.
Imports Midarel.Entity
Imports Midarel.SFC.Entity
Imports Midarel.SFC.Manager
Imports Midarel.SFC.UI.Forms.Control
Imports Midarel.SFC.Utility

Namespace Checker
  Public MustInherit Class AbstractChecker

    Private _Sheets As SettingSheet
    ''' <summary>
    ''' Excelシート
    ''' </summary>
    Protected ReadOnly Property Sheets As SettingSheet
      Get
        Return Me._Sheets
      End Get
    End Property

    Private _Settings As Settings
    ''' <summary>
    ''' Settings情報
    ''' </summary>
    Protected ReadOnly Property Settings As Settings
      Get
        Return Me._Settings
      End Get
    End Property

    Private _SystemDefault As SystemModelDefault
    ''' <summary>
    ''' システムモデルのデフォルト値
    ''' </summary>
    Protected ReadOnly Property SystemDefault As SystemModelDefault
      Get
        Return Me._SystemDefault
      End Get
    End Property

    ''' <summary>
    ''' 指定したメッセージＩＤを取得する
    ''' </summary>
    Protected Default ReadOnly Property GetMessage(ByVal messageID As Integer, ByVal ParamArray args() As Object) As String
      Get
        ' If the sheet has no message manager, no message can be built, so this lookup and
        ' ShowMessage both throw NotSupportedException.
        If Me.Sheets.MessageManager Is Nothing Then
          Throw New NotSupportedException
        Else
          Return Me.Sheets.MessageManager.GetMessage(messageID, args)
        End If
      End Get
    End Property

    ''' <summary>
    ''' 指定したメッセージＩＤのメッセージを表示する
    ''' </summary>
    Protected Overloads ReadOnly Property ShowMessage(ByVal messageID As Integer, _
            ByVal buttons As System.Windows.Forms.MessageBoxButtons, _
            ByVal icon As System.Windows.Forms.MessageBoxIcon) As System.Windows.Forms.DialogResult
      Get
        If Me.Sheets.MessageManager Is Nothing Then
          Throw New NotSupportedException
        Else
          Return Me.Sheets.MessageManager.Show(messageID, buttons, icon)
        End If
      End Get
    End Property

    Public Sub New(ByVal sheets As SettingSheet, ByVal settings As Settings)
      Me._Sheets = sheets
      Me._Settings = settings

      ' Looked up once here, so settings must already carry SystemType and SystemModelNo. Later
      ' changes to those values do not refresh the default.
      Me._SystemDefault = New SystemModelDefaultManager().GetSystemModelDefault(settings.SystemType, settings.SystemModelNo, True)
    End Sub

    ''' <summary>
    ''' 入力チェックを行う
    ''' </summary>
    Public MustOverride Sub InputCheck()

  End Class
End Namespace
