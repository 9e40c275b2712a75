Imports System.ComponentModel
Imports VALRIVIA.Framework.Globalization.Formatter
Imports VALRIVIA.Framework.UI.Forms.Control

Namespace UI.Forms.Control
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class MultiAuthenticationControl
    Inherits AbstractMailSettingControl

    ''' <summary> 
    ''' 使用されているリソースをすべてクリーンアップします。
    ''' </summary>
    ''' <param name="disposing">マネージ リソースが破棄される場合 true、破棄されない場合は false です。</param>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso (components IsNot Nothing) Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

#Region " Windows フォーム デザイナで生成されたコード "

    ''' <summary>
    ''' デザイナ サポートに必要なメソッドです。
    ''' このメソッドの内容をコード エディタで変更しないでください。
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim PopUserIdLabelCustomFormatter1 As VALRIVIA.Framework.Globalization.Formatter.CustomFormatter = New VALRIVIA.Framework.Globalization.Formatter.CustomFormatter
        Dim PopPasswordLabelCustomFormatter2 As VALRIVIA.Framework.Globalization.Formatter.CustomFormatter = New VALRIVIA.Framework.Globalization.Formatter.CustomFormatter
        Dim PopUserIdTextBoxCustomFormatter3 As VALRIVIA.Framework.Globalization.Formatter.CustomFormatter = New VALRIVIA.Framework.Globalization.Formatter.CustomFormatter
        Dim PopPasswordTextBoxCustomFormatter4 As VALRIVIA.Framework.Globalization.Formatter.CustomFormatter = New VALRIVIA.Framework.Globalization.Formatter.CustomFormatter
        Dim PopConnectionSecurityLabelCustomFormatter5 As VALRIVIA.Framework.Globalization.Formatter.CustomFormatter = New VALRIVIA.Framework.Globalization.Formatter.CustomFormatter
        Dim PopAuthenticationLabelCustomFormatter6 As VALRIVIA.Framework.Globalization.Formatter.CustomFormatter = New VALRIVIA.Framework.Globalization.Formatter.CustomFormatter
        Dim PopIpAddressLabelCustomFormatter7 As VALRIVIA.Framework.Globalization.Formatter.CustomFormatter = New VALRIVIA.Framework.Globalization.Formatter.CustomFormatter
        Dim PopPortNumberLabelCustomFormatter8 As VALRIVIA.Framework.Globalization.Formatter.CustomFormatter = New VALRIVIA.Framework.Globalization.Formatter.CustomFormatter
        Dim PopPortNumberNumericUpDownCustomFormatter9 As VALRIVIA.Framework.Globalization.Formatter.CustomFormatter = New VALRIVIA.Framework.Globalization.Formatter.CustomFormatter
        Dim SmtpAuthenticationLabelCustomFormatter10 As VALRIVIA.Framework.Globalization.Formatter.CustomFormatter = New VALRIVIA.Framework.Globalization.Formatter.CustomFormatter
        Me.SendAuthenticationGroupBox = New VALRIVIA.Framework.UI.Forms.Control.BasicGroupBox
        Me.SendAuthenticationComboBox = New VALRIVIA.Framework.UI.Forms.Control.BasicComboBox
        Me.PopUserIdLabel = New VALRIVIA.Framework.UI.Forms.Control.BasicLabel
        Me.PopPasswordLabel = New VALRIVIA.Framework.UI.Forms.Control.BasicLabel
        Me.PopUserIdTextBox = New VALRIVIA.Framework.UI.Forms.Control.BasicTextBox
        Me.PopPasswordTextBox = New VALRIVIA.Framework.UI.Forms.Control.BasicTextBox
        Me.UserAuthenticationGroupBox = New VALRIVIA.Framework.UI.Forms.Control.BasicGroupBox
        Me.ServerSettingTabControl = New VALRIVIA.Framework.UI.Forms.Control.BasicTabControl
        Me.PopBeforeSmtpTabPage = New System.Windows.Forms.TabPage
        Me.PopConnectionSecurityComboBox = New VALRIVIA.Framework.UI.Forms.Control.BasicComboBox
        Me.PopConnectionSecurityLabel = New VALRIVIA.Framework.UI.Forms.Control.BasicLabel
        Me.PopAuthenticationLabel = New VALRIVIA.Framework.UI.Forms.Control.BasicLabel
        Me.PopIpAddressLabel = New VALRIVIA.Framework.UI.Forms.Control.BasicLabel
        Me.PopPortNumberLabel = New VALRIVIA.Framework.UI.Forms.Control.BasicLabel
        Me.ApopCheckBox = New VALRIVIA.Framework.UI.Forms.Control.BasicCheckBox
        Me.PopPortNumberCheckBox = New VALRIVIA.Framework.UI.Forms.Control.BasicCheckBox
        Me.PopIpAddressTextBox = New VALRIVIA.Framework.UI.Forms.Control.NetworkBox
        Me.PopPortNumberNumericUpDown = New VALRIVIA.Framework.UI.Forms.Control.BasicNumericUpDown
        Me.SmtpAuthenticationTabPage = New System.Windows.Forms.TabPage
        Me.SmtpAuthenticationComboBox = New VALRIVIA.Framework.UI.Forms.Control.BasicComboBox
        Me.SmtpAuthenticationLabel = New VALRIVIA.Framework.UI.Forms.Control.BasicLabel
        Me.SendAuthenticationGroupBox.SuspendLayout()
        Me.UserAuthenticationGroupBox.SuspendLayout()
        Me.ServerSettingTabControl.SuspendLayout()
        Me.PopBeforeSmtpTabPage.SuspendLayout()
        CType(Me.PopPortNumberNumericUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SmtpAuthenticationTabPage.SuspendLayout()
        Me.SuspendLayout()
        '
        'SendAuthenticationGroupBox
        '
        Me.SendAuthenticationGroupBox.Controls.Add(Me.SendAuthenticationComboBox)
        Me.SendAuthenticationGroupBox.Location = New System.Drawing.Point(0, 0)
        Me.SendAuthenticationGroupBox.Name = "SendAuthenticationGroupBox"
        Me.SendAuthenticationGroupBox.Size = New System.Drawing.Size(438, 52)
        Me.SendAuthenticationGroupBox.TabIndex = 0
        Me.SendAuthenticationGroupBox.TabStop = False
        Me.SendAuthenticationGroupBox.Text = "認証方式"
        '
        'SendAuthenticationComboBox
        '
        Me.SendAuthenticationComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.SendAuthenticationComboBox.FormattingEnabled = True
        Me.SendAuthenticationComboBox.Location = New System.Drawing.Point(136, 18)
        Me.SendAuthenticationComboBox.Name = "SendAuthenticationComboBox"
        Me.SendAuthenticationComboBox.Size = New System.Drawing.Size(280, 20)
        Me.SendAuthenticationComboBox.TabIndex = 0
        '
        'PopUserIdLabel
        '
        Me.PopUserIdLabel.AutoSize = True
        PopUserIdLabelCustomFormatter1.FormatPattern = ""
        Me.PopUserIdLabel.CustomFormatter = PopUserIdLabelCustomFormatter1
        Me.PopUserIdLabel.Location = New System.Drawing.Point(13, 24)
        Me.PopUserIdLabel.Name = "PopUserIdLabel"
        Me.PopUserIdLabel.Size = New System.Drawing.Size(46, 12)
        Me.PopUserIdLabel.TabIndex = 0
        Me.PopUserIdLabel.Text = "ユーザID"
        Me.PopUserIdLabel.Value = "ユーザID"
        '
        'PopPasswordLabel
        '
        Me.PopPasswordLabel.AutoSize = True
        PopPasswordLabelCustomFormatter2.FormatPattern = ""
        Me.PopPasswordLabel.CustomFormatter = PopPasswordLabelCustomFormatter2
        Me.PopPasswordLabel.Location = New System.Drawing.Point(13, 49)
        Me.PopPasswordLabel.Name = "PopPasswordLabel"
        Me.PopPasswordLabel.Size = New System.Drawing.Size(52, 12)
        Me.PopPasswordLabel.TabIndex = 2
        Me.PopPasswordLabel.Text = "パスワード"
        Me.PopPasswordLabel.Value = "パスワード"
        '
        'PopUserIdTextBox
        '
        PopUserIdTextBoxCustomFormatter3.FormatPattern = ""
        Me.PopUserIdTextBox.CustomFormatter = PopUserIdTextBoxCustomFormatter3
        Me.PopUserIdTextBox.HighlightText = True
        Me.PopUserIdTextBox.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.PopUserIdTextBox.Location = New System.Drawing.Point(136, 21)
        Me.PopUserIdTextBox.MaxLength = 64
        Me.PopUserIdTextBox.MaxLengthUnit = VALRIVIA.Framework.UI.Forms.Control.LengthUnit.Bytes
        Me.PopUserIdTextBox.Name = "PopUserIdTextBox"
        Me.PopUserIdTextBox.Size = New System.Drawing.Size(280, 19)
        Me.PopUserIdTextBox.TabIndex = 1
        '
        'PopPasswordTextBox
        '
        PopPasswordTextBoxCustomFormatter4.FormatPattern = ""
        Me.PopPasswordTextBox.CustomFormatter = PopPasswordTextBoxCustomFormatter4
        Me.PopPasswordTextBox.HighlightText = True
        Me.PopPasswordTextBox.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.PopPasswordTextBox.Location = New System.Drawing.Point(136, 46)
        Me.PopPasswordTextBox.MaxLength = 64
        Me.PopPasswordTextBox.MaxLengthUnit = VALRIVIA.Framework.UI.Forms.Control.LengthUnit.Bytes
        Me.PopPasswordTextBox.Name = "PopPasswordTextBox"
        Me.PopPasswordTextBox.Size = New System.Drawing.Size(280, 19)
        Me.PopPasswordTextBox.TabIndex = 3
        '
        'UserAuthenticationGroupBox
        '
        Me.UserAuthenticationGroupBox.Controls.Add(Me.PopUserIdTextBox)
        Me.UserAuthenticationGroupBox.Controls.Add(Me.PopPasswordTextBox)
        Me.UserAuthenticationGroupBox.Controls.Add(Me.PopUserIdLabel)
        Me.UserAuthenticationGroupBox.Controls.Add(Me.PopPasswordLabel)
        Me.UserAuthenticationGroupBox.Location = New System.Drawing.Point(0, 67)
        Me.UserAuthenticationGroupBox.Name = "UserAuthenticationGroupBox"
        Me.UserAuthenticationGroupBox.Size = New System.Drawing.Size(438, 80)
        Me.UserAuthenticationGroupBox.TabIndex = 1
        Me.UserAuthenticationGroupBox.TabStop = False
        Me.UserAuthenticationGroupBox.Text = "ユーザ認証"
        '
        'ServerSettingTabControl
        '
        Me.ServerSettingTabControl.Controls.Add(Me.PopBeforeSmtpTabPage)
        Me.ServerSettingTabControl.Controls.Add(Me.SmtpAuthenticationTabPage)
        Me.ServerSettingTabControl.Location = New System.Drawing.Point(0, 162)
        Me.ServerSettingTabControl.Name = "ServerSettingTabControl"
        Me.ServerSettingTabControl.SelectedIndex = 0
        Me.ServerSettingTabControl.Size = New System.Drawing.Size(438, 156)
        Me.ServerSettingTabControl.TabIndex = 2
        '
        'PopBeforeSmtpTabPage
        '
        Me.PopBeforeSmtpTabPage.Controls.Add(Me.PopConnectionSecurityComboBox)
        Me.PopBeforeSmtpTabPage.Controls.Add(Me.PopConnectionSecurityLabel)
        Me.PopBeforeSmtpTabPage.Controls.Add(Me.PopAuthenticationLabel)
        Me.PopBeforeSmtpTabPage.Controls.Add(Me.PopIpAddressLabel)
        Me.PopBeforeSmtpTabPage.Controls.Add(Me.PopPortNumberLabel)
        Me.PopBeforeSmtpTabPage.Controls.Add(Me.ApopCheckBox)
        Me.PopBeforeSmtpTabPage.Controls.Add(Me.PopPortNumberCheckBox)
        Me.PopBeforeSmtpTabPage.Controls.Add(Me.PopIpAddressTextBox)
        Me.PopBeforeSmtpTabPage.Controls.Add(Me.PopPortNumberNumericUpDown)
        Me.PopBeforeSmtpTabPage.Location = New System.Drawing.Point(4, 22)
        Me.PopBeforeSmtpTabPage.Name = "PopBeforeSmtpTabPage"
        Me.PopBeforeSmtpTabPage.Padding = New System.Windows.Forms.Padding(3)
        Me.PopBeforeSmtpTabPage.Size = New System.Drawing.Size(430, 130)
        Me.PopBeforeSmtpTabPage.TabIndex = 0
        Me.PopBeforeSmtpTabPage.Text = "POPサーバ"
        Me.PopBeforeSmtpTabPage.UseVisualStyleBackColor = True
        '
        'PopConnectionSecurityComboBox
        '
        Me.PopConnectionSecurityComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.PopConnectionSecurityComboBox.FormattingEnabled = True
        Me.PopConnectionSecurityComboBox.Location = New System.Drawing.Point(134, 91)
        Me.PopConnectionSecurityComboBox.Name = "PopConnectionSecurityComboBox"
        Me.PopConnectionSecurityComboBox.Size = New System.Drawing.Size(280, 20)
        Me.PopConnectionSecurityComboBox.TabIndex = 9
        '
        'PopConnectionSecurityLabel
        '
        Me.PopConnectionSecurityLabel.AutoSize = True
        PopConnectionSecurityLabelCustomFormatter5.FormatPattern = ""
        Me.PopConnectionSecurityLabel.CustomFormatter = PopConnectionSecurityLabelCustomFormatter5
        Me.PopConnectionSecurityLabel.Location = New System.Drawing.Point(11, 95)
        Me.PopConnectionSecurityLabel.Name = "PopConnectionSecurityLabel"
        Me.PopConnectionSecurityLabel.Size = New System.Drawing.Size(63, 12)
        Me.PopConnectionSecurityLabel.TabIndex = 7
        Me.PopConnectionSecurityLabel.Text = "接続の保護"
        Me.PopConnectionSecurityLabel.Value = "接続の保護"
        '
        'PopAuthenticationLabel
        '
        Me.PopAuthenticationLabel.AllowDrop = True
        Me.PopAuthenticationLabel.AutoSize = True
        PopAuthenticationLabelCustomFormatter6.FormatPattern = ""
        Me.PopAuthenticationLabel.CustomFormatter = PopAuthenticationLabelCustomFormatter6
        Me.PopAuthenticationLabel.Location = New System.Drawing.Point(11, 70)
        Me.PopAuthenticationLabel.Name = "PopAuthenticationLabel"
        Me.PopAuthenticationLabel.Size = New System.Drawing.Size(64, 12)
        Me.PopAuthenticationLabel.TabIndex = 5
        Me.PopAuthenticationLabel.Text = "POP-AUTH"
        Me.PopAuthenticationLabel.Value = "POP-AUTH"
        '
        'PopIpAddressLabel
        '
        Me.PopIpAddressLabel.AutoSize = True
        PopIpAddressLabelCustomFormatter7.FormatPattern = ""
        Me.PopIpAddressLabel.CustomFormatter = PopIpAddressLabelCustomFormatter7
        Me.PopIpAddressLabel.Location = New System.Drawing.Point(11, 20)
        Me.PopIpAddressLabel.Name = "PopIpAddressLabel"
        Me.PopIpAddressLabel.Size = New System.Drawing.Size(51, 12)
        Me.PopIpAddressLabel.TabIndex = 0
        Me.PopIpAddressLabel.Text = "IPアドレス"
        Me.PopIpAddressLabel.Value = "IPアドレス"
        '
        'PopPortNumberLabel
        '
        Me.PopPortNumberLabel.AutoSize = True
        PopPortNumberLabelCustomFormatter8.FormatPattern = ""
        Me.PopPortNumberLabel.CustomFormatter = PopPortNumberLabelCustomFormatter8
        Me.PopPortNumberLabel.Location = New System.Drawing.Point(11, 45)
        Me.PopPortNumberLabel.Name = "PopPortNumberLabel"
        Me.PopPortNumberLabel.Size = New System.Drawing.Size(57, 12)
        Me.PopPortNumberLabel.TabIndex = 2
        Me.PopPortNumberLabel.Text = "ポート番号"
        Me.PopPortNumberLabel.Value = "ポート番号"
        '
        'ApopCheckBox
        '
        Me.ApopCheckBox.AutoSize = True
        Me.ApopCheckBox.Location = New System.Drawing.Point(134, 69)
        Me.ApopCheckBox.Name = "ApopCheckBox"
        Me.ApopCheckBox.Size = New System.Drawing.Size(54, 16)
        Me.ApopCheckBox.TabIndex = 6
        Me.ApopCheckBox.Text = "APOP"
        Me.ApopCheckBox.UseVisualStyleBackColor = True
        '
        'PopPortNumberCheckBox
        '
        Me.PopPortNumberCheckBox.AutoSize = True
        Me.PopPortNumberCheckBox.Location = New System.Drawing.Point(251, 44)
        Me.PopPortNumberCheckBox.Name = "PopPortNumberCheckBox"
        Me.PopPortNumberCheckBox.Size = New System.Drawing.Size(128, 16)
        Me.PopPortNumberCheckBox.TabIndex = 4
        Me.PopPortNumberCheckBox.Text = "ポート番号を変更する"
        Me.PopPortNumberCheckBox.UseVisualStyleBackColor = True
        '
        'PopIpAddressTextBox
        '
        Me.PopIpAddressTextBox.AllowInternalTab = False
        Me.PopIpAddressTextBox.AutoHeight = True
        Me.PopIpAddressTextBox.BackColor = System.Drawing.SystemColors.Window
        Me.PopIpAddressTextBox.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PopIpAddressTextBox.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.PopIpAddressTextBox.Location = New System.Drawing.Point(134, 17)
        Me.PopIpAddressTextBox.MinimumSize = New System.Drawing.Size(90, 19)
        Me.PopIpAddressTextBox.Name = "PopIpAddressTextBox"
        Me.PopIpAddressTextBox.ReadOnly = False
        Me.PopIpAddressTextBox.Size = New System.Drawing.Size(128, 19)
        Me.PopIpAddressTextBox.TabIndex = 1
        Me.PopIpAddressTextBox.Text = "..."
        '
        'PopPortNumberNumericUpDown
        '
        PopPortNumberNumericUpDownCustomFormatter9.FormatPattern = ""
        Me.PopPortNumberNumericUpDown.CustomFormatter = PopPortNumberNumericUpDownCustomFormatter9
        Me.PopPortNumberNumericUpDown.Location = New System.Drawing.Point(134, 42)
        Me.PopPortNumberNumericUpDown.Maximum = New Decimal(New Integer() {65535, 0, 0, 0})
        Me.PopPortNumberNumericUpDown.Name = "PopPortNumberNumericUpDown"
        Me.PopPortNumberNumericUpDown.PageIncrement = New Decimal(New Integer() {1, 0, 0, 0})
        Me.PopPortNumberNumericUpDown.PossiblePattern = "[0-9]"
        Me.PopPortNumberNumericUpDown.Size = New System.Drawing.Size(70, 19)
        Me.PopPortNumberNumericUpDown.TabIndex = 3
        Me.PopPortNumberNumericUpDown.Tag = "110"
        Me.PopPortNumberNumericUpDown.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.PopPortNumberNumericUpDown.Value = New Decimal(New Integer() {110, 0, 0, 0})
        '
        'SmtpAuthenticationTabPage
        '
        Me.SmtpAuthenticationTabPage.Controls.Add(Me.SmtpAuthenticationComboBox)
        Me.SmtpAuthenticationTabPage.Controls.Add(Me.SmtpAuthenticationLabel)
        Me.SmtpAuthenticationTabPage.Location = New System.Drawing.Point(4, 22)
        Me.SmtpAuthenticationTabPage.Name = "SmtpAuthenticationTabPage"
        Me.SmtpAuthenticationTabPage.Padding = New System.Windows.Forms.Padding(3)
        Me.SmtpAuthenticationTabPage.Size = New System.Drawing.Size(430, 130)
        Me.SmtpAuthenticationTabPage.TabIndex = 1
        Me.SmtpAuthenticationTabPage.Text = "SMTP認証"
        Me.SmtpAuthenticationTabPage.UseVisualStyleBackColor = True
        '
        'SmtpAuthenticationComboBox
        '
        Me.SmtpAuthenticationComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.SmtpAuthenticationComboBox.FormattingEnabled = True
        Me.SmtpAuthenticationComboBox.Location = New System.Drawing.Point(124, 17)
        Me.SmtpAuthenticationComboBox.Name = "SmtpAuthenticationComboBox"
        Me.SmtpAuthenticationComboBox.Size = New System.Drawing.Size(286, 20)
        Me.SmtpAuthenticationComboBox.TabIndex = 1
        '
        'SmtpAuthenticationLabel
        '
        Me.SmtpAuthenticationLabel.AllowDrop = True
        Me.SmtpAuthenticationLabel.AutoSize = True
        SmtpAuthenticationLabelCustomFormatter10.FormatPattern = ""
        Me.SmtpAuthenticationLabel.CustomFormatter = SmtpAuthenticationLabelCustomFormatter10
        Me.SmtpAuthenticationLabel.Location = New System.Drawing.Point(11, 20)
        Me.SmtpAuthenticationLabel.Name = "SmtpAuthenticationLabel"
        Me.SmtpAuthenticationLabel.Size = New System.Drawing.Size(72, 12)
        Me.SmtpAuthenticationLabel.TabIndex = 0
        Me.SmtpAuthenticationLabel.Text = "SMTP-AUTH"
        Me.SmtpAuthenticationLabel.Value = "SMTP-AUTH"
        '
        'MultiAuthenticationControl
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit
        Me.Controls.Add(Me.ServerSettingTabControl)
        Me.Controls.Add(Me.UserAuthenticationGroupBox)
        Me.Controls.Add(Me.SendAuthenticationGroupBox)
        Me.Name = "MultiAuthenticationControl"
        Me.Size = New System.Drawing.Size(438, 320)
        Me.SendAuthenticationGroupBox.ResumeLayout(False)
        Me.UserAuthenticationGroupBox.ResumeLayout(False)
        Me.UserAuthenticationGroupBox.PerformLayout()
        Me.ServerSettingTabControl.ResumeLayout(False)
        Me.PopBeforeSmtpTabPage.ResumeLayout(False)
        Me.PopBeforeSmtpTabPage.PerformLayout()
        CType(Me.PopPortNumberNumericUpDown, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SmtpAuthenticationTabPage.ResumeLayout(False)
        Me.SmtpAuthenticationTabPage.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

#End Region

    Friend WithEvents SendAuthenticationGroupBox As BasicGroupBox
    Friend WithEvents PopUserIdLabel As BasicLabel
    Friend WithEvents PopPasswordLabel As BasicLabel
    Friend WithEvents PopUserIdTextBox As BasicTextBox
    Friend WithEvents PopPasswordTextBox As BasicTextBox
    Friend WithEvents SendAuthenticationComboBox As BasicComboBox
    Friend WithEvents UserAuthenticationGroupBox As BasicGroupBox
    Friend WithEvents ServerSettingTabControl As BasicTabControl
    Friend WithEvents PopBeforeSmtpTabPage As System.Windows.Forms.TabPage
    Friend WithEvents SmtpAuthenticationTabPage As System.Windows.Forms.TabPage
    Friend WithEvents PopConnectionSecurityLabel As BasicLabel
    Friend WithEvents PopAuthenticationLabel As BasicLabel
    Friend WithEvents PopIpAddressLabel As BasicLabel
    Friend WithEvents PopPortNumberLabel As BasicLabel
    Friend WithEvents ApopCheckBox As BasicCheckBox
    Friend WithEvents PopPortNumberCheckBox As BasicCheckBox
    Friend WithEvents PopIpAddressTextBox As VALRIVIA.Framework.UI.Forms.Control.NetworkBox
    Friend WithEvents PopPortNumberNumericUpDown As BasicNumericUpDown
    Friend WithEvents SmtpAuthenticationLabel As BasicLabel
    Friend WithEvents SmtpAuthenticationComboBox As BasicComboBox
    Friend WithEvents PopConnectionSecurityComboBox As BasicComboBox

End Class
End Namespace
