Namespace UI.Forms.Control
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PopBeforeSmtpOnlyControl
    Inherits AbstractMailSettingControl

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    '必要なメソッドです。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim CustomFormatter1 As VALRIVIA.Framework.Globalization.Formatter.CustomFormatter = New VALRIVIA.Framework.Globalization.Formatter.CustomFormatter
        Dim CustomFormatter2 As VALRIVIA.Framework.Globalization.Formatter.CustomFormatter = New VALRIVIA.Framework.Globalization.Formatter.CustomFormatter
        Dim CustomFormatter3 As VALRIVIA.Framework.Globalization.Formatter.CustomFormatter = New VALRIVIA.Framework.Globalization.Formatter.CustomFormatter
        Dim CustomFormatter4 As VALRIVIA.Framework.Globalization.Formatter.CustomFormatter = New VALRIVIA.Framework.Globalization.Formatter.CustomFormatter
        Dim CustomFormatter5 As VALRIVIA.Framework.Globalization.Formatter.CustomFormatter = New VALRIVIA.Framework.Globalization.Formatter.CustomFormatter
        Dim CustomFormatter6 As VALRIVIA.Framework.Globalization.Formatter.CustomFormatter = New VALRIVIA.Framework.Globalization.Formatter.CustomFormatter
        Dim CustomFormatter7 As VALRIVIA.Framework.Globalization.Formatter.CustomFormatter = New VALRIVIA.Framework.Globalization.Formatter.CustomFormatter
        Me.AuthenticationGroupBox = New VALRIVIA.Framework.UI.Forms.Control.BasicGroupBox
        Me.PopBeforeSmtpCheckBox = New VALRIVIA.Framework.UI.Forms.Control.BasicCheckBox
        Me.PopServerGroupBox = New VALRIVIA.Framework.UI.Forms.Control.BasicGroupBox
        Me.PopIpAddressLabel = New VALRIVIA.Framework.UI.Forms.Control.BasicLabel
        Me.PopPortNumberLabel = New VALRIVIA.Framework.UI.Forms.Control.BasicLabel
        Me.PopUserIdLabel = New VALRIVIA.Framework.UI.Forms.Control.BasicLabel
        Me.PopPasswordLabel = New VALRIVIA.Framework.UI.Forms.Control.BasicLabel
        Me.PopIpAddressTextBox = New VALRIVIA.Framework.UI.Forms.Control.NetworkBox
        Me.PopPortNumberNumericUpDown = New VALRIVIA.Framework.UI.Forms.Control.BasicNumericUpDown
        Me.PopUserIdTextBox = New VALRIVIA.Framework.UI.Forms.Control.BasicTextBox
        Me.PopPasswordTextBox = New VALRIVIA.Framework.UI.Forms.Control.BasicTextBox
        Me.PopPortNumberCheckBox = New VALRIVIA.Framework.UI.Forms.Control.BasicCheckBox
        Me.AuthenticationGroupBox.SuspendLayout()
        Me.PopServerGroupBox.SuspendLayout()
        CType(Me.PopPortNumberNumericUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'AuthenticationGroupBox
        '
        Me.AuthenticationGroupBox.Controls.Add(Me.PopBeforeSmtpCheckBox)
        Me.AuthenticationGroupBox.Location = New System.Drawing.Point(0, 0)
        Me.AuthenticationGroupBox.Name = "AuthenticationGroupBox"
        Me.AuthenticationGroupBox.Size = New System.Drawing.Size(438, 52)
        Me.AuthenticationGroupBox.TabIndex = 16
        Me.AuthenticationGroupBox.TabStop = False
        Me.AuthenticationGroupBox.Text = "認証方式"
        '
        'PopBeforeSmtpCheckBox
        '
        Me.PopBeforeSmtpCheckBox.AutoSize = True
        Me.PopBeforeSmtpCheckBox.Location = New System.Drawing.Point(15, 23)
        Me.PopBeforeSmtpCheckBox.Name = "PopBeforeSmtpCheckBox"
        Me.PopBeforeSmtpCheckBox.Size = New System.Drawing.Size(116, 16)
        Me.PopBeforeSmtpCheckBox.TabIndex = 14
        Me.PopBeforeSmtpCheckBox.Text = "POP before SMTP"
        Me.PopBeforeSmtpCheckBox.UseVisualStyleBackColor = True
        '
        'PopServerGroupBox
        '
        Me.PopServerGroupBox.Controls.Add(Me.PopIpAddressLabel)
        Me.PopServerGroupBox.Controls.Add(Me.PopPortNumberLabel)
        Me.PopServerGroupBox.Controls.Add(Me.PopUserIdLabel)
        Me.PopServerGroupBox.Controls.Add(Me.PopPasswordLabel)
        Me.PopServerGroupBox.Controls.Add(Me.PopIpAddressTextBox)
        Me.PopServerGroupBox.Controls.Add(Me.PopPortNumberNumericUpDown)
        Me.PopServerGroupBox.Controls.Add(Me.PopUserIdTextBox)
        Me.PopServerGroupBox.Controls.Add(Me.PopPasswordTextBox)
        Me.PopServerGroupBox.Controls.Add(Me.PopPortNumberCheckBox)
        Me.PopServerGroupBox.Location = New System.Drawing.Point(0, 67)
        Me.PopServerGroupBox.Name = "PopServerGroupBox"
        Me.PopServerGroupBox.Size = New System.Drawing.Size(438, 130)
        Me.PopServerGroupBox.TabIndex = 17
        Me.PopServerGroupBox.TabStop = False
        Me.PopServerGroupBox.Text = "POPサーバ"
        '
        'PopIpAddressLabel
        '
        Me.PopIpAddressLabel.AutoSize = True
        CustomFormatter1.FormatPattern = ""
        Me.PopIpAddressLabel.CustomFormatter = CustomFormatter1
        Me.PopIpAddressLabel.Location = New System.Drawing.Point(13, 25)
        Me.PopIpAddressLabel.Name = "PopIpAddressLabel"
        Me.PopIpAddressLabel.Size = New System.Drawing.Size(51, 12)
        Me.PopIpAddressLabel.TabIndex = 16
        Me.PopIpAddressLabel.Text = "IPアドレス"
        Me.PopIpAddressLabel.Value = "IPアドレス"
        '
        'PopPortNumberLabel
        '
        Me.PopPortNumberLabel.AutoSize = True
        CustomFormatter2.FormatPattern = ""
        Me.PopPortNumberLabel.CustomFormatter = CustomFormatter2
        Me.PopPortNumberLabel.Location = New System.Drawing.Point(13, 50)
        Me.PopPortNumberLabel.Name = "PopPortNumberLabel"
        Me.PopPortNumberLabel.Size = New System.Drawing.Size(57, 12)
        Me.PopPortNumberLabel.TabIndex = 18
        Me.PopPortNumberLabel.Text = "ポート番号"
        Me.PopPortNumberLabel.Value = "ポート番号"
        '
        'PopUserIdLabel
        '
        Me.PopUserIdLabel.AutoSize = True
        CustomFormatter3.FormatPattern = ""
        Me.PopUserIdLabel.CustomFormatter = CustomFormatter3
        Me.PopUserIdLabel.Location = New System.Drawing.Point(13, 75)
        Me.PopUserIdLabel.Name = "PopUserIdLabel"
        Me.PopUserIdLabel.Size = New System.Drawing.Size(46, 12)
        Me.PopUserIdLabel.TabIndex = 21
        Me.PopUserIdLabel.Text = "ユーザID"
        Me.PopUserIdLabel.Value = "ユーザID"
        '
        'PopPasswordLabel
        '
        Me.PopPasswordLabel.AutoSize = True
        CustomFormatter4.FormatPattern = ""
        Me.PopPasswordLabel.CustomFormatter = CustomFormatter4
        Me.PopPasswordLabel.Location = New System.Drawing.Point(13, 100)
        Me.PopPasswordLabel.Name = "PopPasswordLabel"
        Me.PopPasswordLabel.Size = New System.Drawing.Size(52, 12)
        Me.PopPasswordLabel.TabIndex = 23
        Me.PopPasswordLabel.Text = "パスワード"
        Me.PopPasswordLabel.Value = "パスワード"
        '
        'PopIpAddressTextBox
        '
        Me.PopIpAddressTextBox.AllowInternalTab = False
        Me.PopIpAddressTextBox.AutoHeight = True
        Me.PopIpAddressTextBox.BackColor = System.Drawing.SystemColors.Window
        Me.PopIpAddressTextBox.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PopIpAddressTextBox.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.PopIpAddressTextBox.Location = New System.Drawing.Point(136, 22)
        Me.PopIpAddressTextBox.MinimumSize = New System.Drawing.Size(90, 19)
        Me.PopIpAddressTextBox.Name = "PopIpAddressTextBox"
        Me.PopIpAddressTextBox.ReadOnly = False
        Me.PopIpAddressTextBox.Size = New System.Drawing.Size(128, 19)
        Me.PopIpAddressTextBox.TabIndex = 17
        Me.PopIpAddressTextBox.Text = "..."
        '
        'PopPortNumberNumericUpDown
        '
        CustomFormatter5.FormatPattern = ""
        Me.PopPortNumberNumericUpDown.CustomFormatter = CustomFormatter5
        Me.PopPortNumberNumericUpDown.Location = New System.Drawing.Point(136, 47)
        Me.PopPortNumberNumericUpDown.Maximum = New Decimal(New Integer() {65535, 0, 0, 0})
        Me.PopPortNumberNumericUpDown.Name = "PopPortNumberNumericUpDown"
        Me.PopPortNumberNumericUpDown.PageIncrement = New Decimal(New Integer() {1, 0, 0, 0})
        Me.PopPortNumberNumericUpDown.PossiblePattern = "[0-9]"
        Me.PopPortNumberNumericUpDown.Size = New System.Drawing.Size(70, 19)
        Me.PopPortNumberNumericUpDown.TabIndex = 19
        Me.PopPortNumberNumericUpDown.Tag = "110"
        Me.PopPortNumberNumericUpDown.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.PopPortNumberNumericUpDown.Value = New Decimal(New Integer() {110, 0, 0, 0})
        '
        'PopUserIdTextBox
        '
        CustomFormatter6.FormatPattern = ""
        Me.PopUserIdTextBox.CustomFormatter = CustomFormatter6
        Me.PopUserIdTextBox.HighlightText = True
        Me.PopUserIdTextBox.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.PopUserIdTextBox.Location = New System.Drawing.Point(136, 72)
        Me.PopUserIdTextBox.MaxLength = 64
        Me.PopUserIdTextBox.MaxLengthUnit = VALRIVIA.Framework.UI.Forms.Control.LengthUnit.Byte
        Me.PopUserIdTextBox.Name = "PopUserIdTextBox"
        Me.PopUserIdTextBox.Size = New System.Drawing.Size(280, 19)
        Me.PopUserIdTextBox.TabIndex = 22
        '
        'PopPasswordTextBox
        '
        CustomFormatter7.FormatPattern = ""
        Me.PopPasswordTextBox.CustomFormatter = CustomFormatter7
        Me.PopPasswordTextBox.HighlightText = True
        Me.PopPasswordTextBox.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.PopPasswordTextBox.Location = New System.Drawing.Point(136, 97)
        Me.PopPasswordTextBox.MaxLength = 64
        Me.PopPasswordTextBox.MaxLengthUnit = VALRIVIA.Framework.UI.Forms.Control.LengthUnit.Byte
        Me.PopPasswordTextBox.Name = "PopPasswordTextBox"
        Me.PopPasswordTextBox.Size = New System.Drawing.Size(280, 19)
        Me.PopPasswordTextBox.TabIndex = 24
        '
        'PopPortNumberCheckBox
        '
        Me.PopPortNumberCheckBox.AutoSize = True
        Me.PopPortNumberCheckBox.Location = New System.Drawing.Point(253, 49)
        Me.PopPortNumberCheckBox.Name = "PopPortNumberCheckBox"
        Me.PopPortNumberCheckBox.Size = New System.Drawing.Size(128, 16)
        Me.PopPortNumberCheckBox.TabIndex = 20
        Me.PopPortNumberCheckBox.Text = "ポート番号を変更する"
        Me.PopPortNumberCheckBox.UseVisualStyleBackColor = True
        '
        'PopBeforeSmtpOnlyControl
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit
        Me.Controls.Add(Me.AuthenticationGroupBox)
        Me.Controls.Add(Me.PopServerGroupBox)
        Me.Name = "PopBeforeSmtpOnlyControl"
        Me.Size = New System.Drawing.Size(438, 200)
        Me.AuthenticationGroupBox.ResumeLayout(False)
        Me.AuthenticationGroupBox.PerformLayout()
        Me.PopServerGroupBox.ResumeLayout(False)
        Me.PopServerGroupBox.PerformLayout()
        CType(Me.PopPortNumberNumericUpDown, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents AuthenticationGroupBox As VALRIVIA.Framework.UI.Forms.Control.BasicGroupBox
    Friend WithEvents PopBeforeSmtpCheckBox As VALRIVIA.Framework.UI.Forms.Control.BasicCheckBox
    Friend WithEvents PopServerGroupBox As VALRIVIA.Framework.UI.Forms.Control.BasicGroupBox
    Friend WithEvents PopIpAddressLabel As VALRIVIA.Framework.UI.Forms.Control.BasicLabel
    Friend WithEvents PopPortNumberLabel As VALRIVIA.Framework.UI.Forms.Control.BasicLabel
    Friend WithEvents PopUserIdLabel As VALRIVIA.Framework.UI.Forms.Control.BasicLabel
    Friend WithEvents PopPasswordLabel As VALRIVIA.Framework.UI.Forms.Control.BasicLabel
    Friend WithEvents PopIpAddressTextBox As VALRIVIA.Framework.UI.Forms.Control.NetworkBox
    Friend WithEvents PopPortNumberNumericUpDown As VALRIVIA.Framework.UI.Forms.Control.BasicNumericUpDown
    Friend WithEvents PopUserIdTextBox As VALRIVIA.Framework.UI.Forms.Control.BasicTextBox
    Friend WithEvents PopPasswordTextBox As VALRIVIA.Framework.UI.Forms.Control.BasicTextBox
    Friend WithEvents PopPortNumberCheckBox As VALRIVIA.Framework.UI.Forms.Control.BasicCheckBox

End Class
End Namespace
