' Edits how outgoing mail is authenticated: a combo box chooses None, POP before SMTP or SMTP
' authentication, and that choice enables the user authentication group and one of two tab pages.
' Initialize copies Settings.MailSetting into the controls, Check validates whatever is enabled,
' and Execute writes the values back. Every change handler raises OnEdited so the host knows the
' user edited something. Check decides what to validate from the tab pages' Enabled flags, which
' only the selection handler sets, so that handler must have run before Check.
Imports VALRIVIA.Framework.UI.Forms.Control

Namespace UI.Forms.Control
''' <summary>
''' POP before SMTP / SMTP認証の設定
''' </summary>
Public Class MultiAuthenticationControl

    ''' <summary>
    ''' 認証方式コンボボックスの選択変更
    ''' </summary>
    ''' <param name="sender"> sender </param>
    ''' <param name="e"> EventArgs </param>
    Private Sub SendAuthenticationComboBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SendAuthenticationComboBox.SelectedIndexChanged

        ' SelectedValue can be Nothing or a non-Int32 object, for example when nothing is
        ' selected; such events are ignored, so CInt below only sees integers.
        If TypeOf (SendAuthenticationComboBox.SelectedValue) Is Int32 Then

            Dim sendAuth As SendAuthenticationMethod = _
                CType(CInt(SendAuthenticationComboBox.SelectedValue),  _
                    SendAuthenticationMethod)

            ' Any method except None needs a user ID and password, so the group is enabled for
            ' both POP before SMTP and SMTP authentication.
            UserAuthenticationGroupBox.Enabled = _
                (sendAuth <> SendAuthenticationMethod.None)

            'POP before SMTP の場合はPOPサーバタブを有効にする
            If sendAuth = SendAuthenticationMethod.PopBeforeSmtp Then
                ' The page is brought forward before it is enabled so the user lands on the
                ' settings the new method needs; with None both pages end up disabled, and Check
                ' then validates nothing.
                ServerSettingTabControl.SelectedTab = PopBeforeSmtpTabPage
                PopBeforeSmtpTabPage.Enabled = True
            Else
                PopBeforeSmtpTabPage.Enabled = False
            End If

            'SMTP認証の場合はSMTP認証タブを有効にする
            If sendAuth = SendAuthenticationMethod.SmtpAuthentication Then
                ServerSettingTabControl.SelectedTab = SmtpAuthenticationTabPage
                SmtpAuthenticationTabPage.Enabled = True
            Else
                SmtpAuthenticationTabPage.Enabled = False
            End If

            ' Raised even when None is chosen, because the method itself is part of the edited
            ' setting.
            OnEdited(EventArgs.Empty)

        End If

    End Sub

    ''' <summary>
    ''' POPサーバIPアドレスの変更
    ''' </summary>
    ''' <param name="sender"> sender </param>
    ''' <param name="e"> NetworkBoxFieldChangedEventArgs </param>
    Private Sub PopIpAddressTextBox_FieldChanged(ByVal sender As Object, ByVal e As VALRIVIA.Framework.UI.Forms.Control.NetworkBoxFieldChangedEventArgs) Handles PopIpAddressTextBox.FieldChanged
        OnEdited(EventArgs.Empty)
    End Sub

    ''' <summary>
    ''' POPサーバポート番号の値変更
    ''' </summary>
    ''' <param name="sender"> sender </param>
    ''' <param name="e"> EventArgs </param>
    Private Sub PopPortNumberNumericUpDown_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles PopPortNumberNumericUpDown.ValueChanged
        OnEdited(EventArgs.Empty)
    End Sub

    ''' <summary>
    ''' ポート番号変更チェックの変更
    ''' </summary>
    ''' <param name="sender"> sender </param>
    ''' <param name="e"> EventArgs </param>
    Private Sub PopPortNumberCheckBox_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles PopPortNumberCheckBox.CheckedChanged
        ' Turning customization off disables the field and resets it to the default POP3 port, so
        ' Execute stores that default whenever the box is unchecked.
        PopPortNumberNumericUpDown.Enabled = PopPortNumberCheckBox.Checked
        If PopPortNumberNumericUpDown.Enabled = False Then
            PopPortNumberNumericUpDown.Value = CType(SystemDefault.DefaultPop3Port, Decimal)
        End If

        OnEdited(EventArgs.Empty)
    End Sub

    ''' <summary>
    ''' テキストの変更
    ''' </summary>
    ''' <param name="sender"> sender </param>
    ''' <param name="e"> EventArgs </param>
    Private Sub Setting_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) _
    Handles PopUserIdTextBox.TextChanged, PopPasswordTextBox.TextChanged
        OnEdited(EventArgs.Empty)
    End Sub


    ''' <summary>
    ''' チェックの変更
    ''' </summary>
    ''' <param name="sender"> sender </param>
    ''' <param name="e"> EventArgs </param>
    Private Sub Setting_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ApopCheckBox.CheckedChanged
        OnEdited(EventArgs.Empty)
    End Sub


    ''' <summary>
    ''' コンボボックスの選択変更
    ''' </summary>
    ''' <param name="sender"> sender </param>
    ''' <param name="e"> EventArgs </param>
    Private Sub Setting_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) _
    Handles SmtpAuthenticationComboBox.SelectedIndexChanged, PopConnectionSecurityComboBox.SelectedIndexChanged
        OnEdited(EventArgs.Empty)
    End Sub

#Region " AbstractMailSettingControl のオーバーライド "

    ''' <summary>
    ''' 初期表示
    ''' </summary>
    Public Overrides Sub Initialize()

        ' The enum is converted to Int32 because the selection handler only acts when
        ' SelectedValue is an Int32; a changed selection runs that handler and sets the group and
        ' tab states. Each assignment in this method can also raise OnEdited through the change
        ' handlers.
        SendAuthenticationComboBox.SelectedValue = Convert.ToInt32(Me.Settings.MailSetting.SendAuthentication)

        PopUserIdTextBox.Text = Me.Settings.MailSetting.Pop3Server.UserID
        PopPasswordTextBox.Text = Me.Settings.MailSetting.Pop3Server.Password
        PopIpAddressTextBox.Text = Me.Settings.MailSetting.Pop3Server.IPAddress
        ' NumericUpDown rejects values outside its Minimum and Maximum, so a stored port outside
        ' that range throws here.
        PopPortNumberNumericUpDown.Value = Me.Settings.MailSetting.Pop3Server.PortNumber

        PopPortNumberCheckBox.Checked = Me.Settings.MailSetting.Pop3Server.PortNumberCustomize
        ' Only a stored Apop method shows as checked; any other value shows unchecked, and Execute
        ' would then save None.
        ApopCheckBox.Checked = Me.Settings.MailSetting.Pop3Server.Authentication = PopAuthenticationMethod.Apop

        PopConnectionSecurityComboBox.SelectedValue = Convert.ToInt32(Me.Settings.MailSetting.Pop3Server.UseConnectionSecurity)
        SmtpAuthenticationComboBox.SelectedValue = Convert.ToInt32(Me.Settings.MailSetting.SmtpServer.Authentication)

        ' Repeats the checkbox handler's logic, because CheckedChanged does not fire when the
        ' loaded value equals the box's current state.
        PopPortNumberNumericUpDown.Enabled = PopPortNumberCheckBox.Checked
        If PopPortNumberCheckBox.Checked = False Then
            PopPortNumberNumericUpDown.Value = CDec(SystemDefault.DefaultPop3Port)
        End If

    End Sub

    ''' <summary>
    ''' 入力チェック
    ''' </summary>
    Public Overrides Sub Check()

        'ユーザ認証の入力チェック
        If PopBeforeSmtpTabPage.Enabled OrElse SmtpAuthenticationTabPage.Enabled Then
            'ユーザIDの未入力チェック
            If String.IsNullOrEmpty(PopUserIdTextBox.Text) = True Then
                ' Checks run in order (user ID empty, user ID forbidden characters, password
                ' empty, password forbidden characters), and the first failure focuses its field
                ' and throws, so later checks are skipped.
                PopUserIdTextBox.Focus()
                Throw New ApplicationException(MessageManager.GetMessage(702))
            End If
            'ユーザIDの禁止文字チェック
            If SFC.Utility.StringUtility.HasExclusionCharacter(Me.SystemDefault.ExclusionString, PopUserIdTextBox.Text, Me.Settings.SystemType) Then
                PopUserIdTextBox.Focus()
                ' The user ID and the password use the same message number for forbidden
                ' characters.
                Throw New ApplicationException(MessageManager.GetMessage(711))
            End If
            'パスワードの未入力チェック
            If String.IsNullOrEmpty(PopPasswordTextBox.Text) Then
                PopPasswordTextBox.Focus()
                Throw New ApplicationException(MessageManager.GetMessage(703))
            End If
            'パスワードの禁止文字チェック
            If SFC.Utility.StringUtility.HasExclusionCharacter(Me.SystemDefault.ExclusionString, PopPasswordTextBox.Text, Me.Settings.SystemType) Then
                PopPasswordTextBox.Focus()
                Throw New ApplicationException(MessageManager.GetMessage(711))
            End If
        End If

        'POPサーバIPアドレスのチェック
        If PopBeforeSmtpTabPage.Enabled Then
            ' The address is validated only for POP before SMTP; IPAddress.TryParse accepts IPv4
            ' or IPv6 literals, so a host name fails and shows the error.
            Dim popIpAddress As String = PopIpAddressTextBox.Text
            Dim validation As System.Net.IPAddress = Nothing
            If System.Net.IPAddress.TryParse(popIpAddress, validation) = False Then
                PopIpAddressTextBox.Focus()
                Throw New ApplicationException(MessageManager.GetMessage(701))
            End If
        End If
    End Sub

    ''' <summary>
    ''' 入力内容を設定へ登録
    ''' </summary>
    Public Overrides Sub Execute()

        Me.Settings.MailSetting.SendAuthentication = _
            CType(CInt(SendAuthenticationComboBox.SelectedValue),  _
                SendAuthenticationMethod)

        ' With None, the previously stored user ID and password are left unchanged rather than
        ' cleared.
        If Me.Settings.MailSetting.SendAuthentication <> SendAuthenticationMethod.None Then
            Me.Settings.MailSetting.Pop3Server.UserID = PopUserIdTextBox.Text
            Me.Settings.MailSetting.Pop3Server.Password = PopPasswordTextBox.Text
        End If

        ' Only the chosen method's server settings are written; values stored for the other method
        ' stay as they were.
        Select Case Me.Settings.MailSetting.SendAuthentication

            Case SendAuthenticationMethod.PopBeforeSmtp
                Me.Settings.MailSetting.Pop3Server.IPAddress = PopIpAddressTextBox.Text
                ' The NumericUpDown's Decimal value is converted to Int32; when customization is
                ' off it holds the default port set by the checkbox handler or Initialize.
                Me.Settings.MailSetting.Pop3Server.PortNumber = CType(PopPortNumberNumericUpDown.Value, Int32)
                Me.Settings.MailSetting.Pop3Server.PortNumberCustomize = PopPortNumberCheckBox.Checked
                Me.Settings.MailSetting.Pop3Server.Authentication = _
                    If(ApopCheckBox.Checked, PopAuthenticationMethod.Apop, PopAuthenticationMethod.None)
                Me.Settings.MailSetting.Pop3Server.UseConnectionSecurity = _
                    DirectCast(PopConnectionSecurityComboBox.SelectedValue, MailServerConnectionSecurity)

            Case SendAuthenticationMethod.SmtpAuthentication
                ' SMTP server authentication is saved only when SMTP authentication is the
                ' selected method.
                Me.Settings.MailSetting.SmtpServer.Authentication = _
                    CType(Me.SmtpAuthenticationComboBox.SelectedValue, SmtpAuthenticationMethod)
        End Select
    End Sub

#End Region

End Class
End Namespace
