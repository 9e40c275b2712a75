' A user control that edits the POP-before-SMTP settings in Settings.MailSetting: the on/off flag
' and the POP3 server's address, port, user ID and password. Initialize copies the stored values
' into the controls, and the event handlers keep the enabled state of dependent controls in step
' with their checkboxes. Each edit calls the base OnEdited so the owner learns that something
' changed. Check validates the server fields only while the feature is on, focusing the first bad
' field and throwing an ApplicationException. Execute writes the values back and does no
' validation itself, so values reach Settings as entered unless Check has run and passed.
Imports Midarel.SFC.Utility

Namespace UI.Forms.Control
''' <summary>
''' POP before SMTPのみの設定を行うクラスです.
''' </summary>
Public Class PopBeforeSmtpOnlyControl

    Inherits AbstractMailSettingControl

    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    Public Sub New()

        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

    End Sub

#Region "イベント処理関連"

    ''' <summary>
    ''' POP before SMTP設定のCheck状態変更時の処理
    ''' </summary>
    Private Sub PopBeforeSmtpCheckBox_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PopBeforeSmtpCheckBox.CheckedChanged

        '自身のチェック状態を反映し、POP Serverの設定を利用可能または利用不能にする.
        PopServerGroupBox.Enabled = PopBeforeSmtpCheckBox.Checked

        ' 変更フラグON
        MyBase.OnEdited(EventArgs.Empty)

    End Sub

    ''' <summary>
    ''' ポート番号を変更するの設定のCheck状態変更時の処理
    ''' </summary>
    Private Sub PopPortNumberCheckBox_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PopPortNumberCheckBox.CheckedChanged

        ' 自身のチェック状態を反映し,ポート番号変更設定を有効または無効にする.
        PopPortNumberNumericUpDown.Enabled = PopPortNumberCheckBox.Checked

        ' ポート番号を変更しない場合,POP3でのデフォルトポート番号に設定する.
        If PopPortNumberNumericUpDown.Enabled = False Then
            ' Changing Value here raises ValueChanged, so Setting_ValueChanged also calls
            ' OnEdited. During Initialize, setting Checked may fire this handler and overwrite the
            ' port just loaded from Settings.
            PopPortNumberNumericUpDown.Value = SystemDefault.DefaultPop3Port
        End If

        ' 変更フラグON
        MyBase.OnEdited(EventArgs.Empty)

    End Sub

    ''' <summary>
    ''' IPアドレスの変更時の処理
    ''' </summary>
    Private Sub IpAddressTextBox_FieldChanged(ByVal sender As System.Object, ByVal e As VALRIVIA.Framework.UI.Forms.Control.NetworkBoxFieldChangedEventArgs) Handles PopIpAddressTextBox.FieldChanged

        ' コントロールの仕様上エラーフォーカスへのフォーカス移動をかけにくいので,変更フラグの操作のみ実行.
        MyBase.OnEdited(EventArgs.Empty)

    End Sub

    ''' <summary>
    ''' ポート番号テキストボックスの変更時の処理
    ''' </summary>
    Private Sub PortNumberNumericUpDown_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PopPortNumberNumericUpDown.TextChanged

        ' 未入力状態の場合には,もっとも小さい値を入力しておく.
        If String.IsNullOrEmpty(Me.PopPortNumberNumericUpDown.Text) = True Then
            '  入力されていない場合はコントロールのデフォルト値である最も小さな値を設定する.
            Me.PopPortNumberNumericUpDown.Text = Me.PopPortNumberNumericUpDown.Minimum.ToString
        End If

    End Sub

    ''' <summary>
    ''' ユーザID・パスワード変更時の処理
    ''' </summary>
    Private Sub Setting_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles PopUserIdTextBox.TextChanged _
                                                                                        , PopPasswordTextBox.TextChanged
        ' コントロールの仕様上エラーフォーカスへのフォーカス移動をかけにくいので,変更フラグの操作のみ実行.
        MyBase.OnEdited(EventArgs.Empty)

    End Sub

    ''' <summary>
    ''' 各種コントロールに設定されている設定値の変更時の処理（チェックボックス以外）
    ''' </summary>
    Private Sub Setting_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PopPortNumberNumericUpDown.ValueChanged

        ' 変更フラグON
        MyBase.OnEdited(EventArgs.Empty)

    End Sub

#End Region

#Region " Implements of AbstractMailSettingControl "

    ''' <summary>
    ''' 設定値をコントロールに反映します.
    ''' </summary>
    Public Overrides Sub Initialize()

        '-------------------------------------------------------------------
        ' POPサーバ
        '-------------------------------------------------------------------
        ' ホスト名・IPアドレス
        Me.PopIpAddressTextBox.Text = Settings.MailSetting.Pop3Server.IPAddress
        ' ポート番号
        Me.PopPortNumberNumericUpDown.Value = Settings.MailSetting.Pop3Server.PortNumber
        '   ポート番号 - 変更するかどうか
        Me.PopPortNumberCheckBox.Checked = Settings.MailSetting.Pop3Server.PortNumberCustomize
        ' ユーザID
        Me.PopUserIdTextBox.Text = Settings.MailSetting.Pop3Server.UserID
        ' パスワード
        Me.PopPasswordTextBox.Text = Settings.MailSetting.Pop3Server.Password

        '-------------------------------------------------------------------
        ' その他の設定（認証方式）
        '-------------------------------------------------------------------
        Me.PopBeforeSmtpCheckBox.Checked = Settings.MailSetting.PopBeforeSmtpCheck

        ' POP before SMTP設定有効ならPOPサーバ設定項目群を有効に,無効ならグレーアウト
        Me.PopServerGroupBox.Enabled = Me.PopBeforeSmtpCheckBox.Checked

        '-------------------------------------------------------------------
        ' ポート番号を変更する
        '-------------------------------------------------------------------
        ' ポート番号設定項目を有効・無効にする.
        Me.PopPortNumberNumericUpDown.Enabled = Me.PopPortNumberCheckBox.Checked

        '   ポート番号を変更しない場合
        If Me.PopPortNumberCheckBox.Checked = False Then
            '   デフォルトポート番号を表示しておく
            Me.PopPortNumberNumericUpDown.Value = SystemDefault.DefaultPop3Port
        End If

    End Sub

    ''' <summary>
    ''' 現在設定されている値が有効であるかチェックします.
    ''' </summary>
    Public Overrides Sub Check()

        '-------------------------------------------------------------------
        ' POPサーバー
        '   POP before SMTPが有効の場合,POPサーバーの設定をチェックする
        '-------------------------------------------------------------------
        If Me.PopBeforeSmtpCheckBox.Checked = True Then
            ' Only the address, user ID and password are checked here, because the port's range is
            ' already limited by the NumericUpDown's Minimum and Maximum.
            Dim ipString As String = Me.PopIpAddressTextBox.Text

            ' IPアドレス
            ' IPアドレスの整合性チェック
            Dim ipAdr As System.Net.IPAddress = Nothing
            If System.Net.IPAddress.TryParse(ipString, ipAdr) = False Then
                ' IPアドレスが不正なら,要素にフォーカスして例外を発行.
                Me.PopIpAddressTextBox.Focus()
                ' Focusing before throwing leaves the caret on the offending field when the caller
                ' shows the message. The checks run in a fixed order and the first failure ends
                ' Check, so only one error is reported per call.
                Throw New ApplicationException(MessageManager.GetMessage(701))
            End If

            ' ユーザID
            ' 必須チェック.
            If String.IsNullOrEmpty(Me.PopUserIdTextBox.Text) = True Then
                ' 必須エラーなら,要素にフォーカスして例外を発行.
                Me.PopUserIdTextBox.Focus()
                ' IsNullOrEmpty lets a whitespace-only user ID through, so "   " is accepted here.
                Throw New ApplicationException(MessageManager.GetMessage(702))
            End If

            '除外文字チェック
            If StringUtility.HasExclusionCharacter(SystemDefault.ExclusionString, Me.PopUserIdTextBox.Text, Settings.SystemType) = True Then

                ' The exclusion test takes the character set from SystemDefault.ExclusionString
                ' and varies by Settings.SystemType.
                Me.PopUserIdTextBox.Focus()
                ' The user ID and password failures use the same message 711. Only the focused
                ' field shows which one was rejected.
                Throw New ApplicationException(MessageManager.GetMessage(711))

            End If

            ' パスワード
            ' 必須チェック.
            If String.IsNullOrEmpty(Me.PopPasswordTextBox.Text) = True Then
                ' 必須エラーなら,要素にフォーカスして例外を発行.
                Me.PopPasswordTextBox.Focus()
                ' A whitespace-only password passes this required check in the same way as the
                ' user ID.
                Throw New ApplicationException(MessageManager.GetMessage(703))
            End If

            '除外文字チェック
            If StringUtility.HasExclusionCharacter(SystemDefault.ExclusionString, Me.PopPasswordTextBox.Text, Settings.SystemType) = True Then

                ' Focus moves to the password box so the shared message 711 can be tied to this
                ' field.
                Me.PopPasswordTextBox.Focus()
                Throw New ApplicationException(MessageManager.GetMessage(711))

            End If

        End If

    End Sub

    ''' <summary>
    ''' 設定値をデータに変更します.
    ''' </summary>
    Public Overrides Sub Execute()

        '-------------------------------------------------------------------
        ' その他の設定
        '-------------------------------------------------------------------
        Settings.MailSetting.PopBeforeSmtpCheck = Me.PopBeforeSmtpCheckBox.Checked

        ' When the feature is off, only the flag is saved and the stored POP3 server values stay
        ' as they were. When the port checkbox is off, the control shows DefaultPop3Port, so that
        ' default is what gets stored as PortNumber.
        If Me.PopBeforeSmtpCheckBox.Checked = True Then
            '-------------------------------------------------------------------
            ' POPサーバー
            '-------------------------------------------------------------------
            ' IPアドレス
            Settings.MailSetting.Pop3Server.IPAddress = Me.PopIpAddressTextBox.Text
            ' ポート番号
            Settings.MailSetting.Pop3Server.PortNumber = CInt(Me.PopPortNumberNumericUpDown.Value)
            '   ポート番号 - 変更するかどうか
            Settings.MailSetting.Pop3Server.PortNumberCustomize = Me.PopPortNumberCheckBox.Checked
            ' ユーザID
            Settings.MailSetting.Pop3Server.UserID = Me.PopUserIdTextBox.Text
            ' パスワード
            Settings.MailSetting.Pop3Server.Password = Me.PopPasswordTextBox.Text
        End If

    End Sub

#End Region

End Class
End Namespace
