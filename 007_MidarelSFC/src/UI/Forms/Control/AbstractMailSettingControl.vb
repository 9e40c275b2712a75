' A base UserControl for contact-setting panels. It holds three references that the host form
' assigns: model defaults, settings and a message manager. It offers an Edited event, raised
' through the overridable OnEdited. Initialize, Check and Execute are empty overridable hooks, so
' this class does nothing until a subclass fills them in. Browsable(False) keeps the three
' properties out of the designer's property grid.
Option Strict On

Imports VALRIVIA.Framework.UI.Forms.Control
Imports Midarel.Entity
Imports Midarel.SFC.Entity

Namespace UI.Forms.Control

    ''' <summary>
    ''' 抽象顧客連絡設定設定コントロールを表すクラス
    ''' </summary>
    Public Class AbstractMailSettingControl
        Inherits System.Windows.Forms.UserControl

#Region "フィールド"
        ''' <summary>基底機種設定キャッシュ 変更を監視する</summary>
        Private _SystemDefault As SystemModelDefault

        ''' <summary>設定管理 過去の設定の影響を受ける場合はこれを参照する</summary>
        Private _Settings As Settings

        ''' <summary>メッセージ出力管理</summary>
        Private _MessageManager As MessageManager
#End Region

#Region "プロパティ"

        ''' <summary>基機種設定キャッシュ 変更を監視する</summary>
        <System.ComponentModel.Browsable(False)> _
        Public Property SystemDefault() As SystemModelDefault
            Get
                ' Returns Nothing until the host assigns a value, so subclasses must set it before
                ' use.
                Return Me._SystemDefault
            End Get
            Set(ByVal value As SystemModelDefault)
                ' Stores the value with no validation, and raises no Edited event.
                Me._SystemDefault = value
            End Set
        End Property

        ''' <summary>設定管理 過去の設定の影響を受ける場合はこれを参照する</summary>
        <System.ComponentModel.Browsable(False)> _
        Public Property Settings() As Settings
            Get
                ' Returns Nothing until the host assigns a value.
                Return Me._Settings
            End Get
            Set(ByVal value As Settings)
                ' Plain assignment with no side effects.
                Me._Settings = value
            End Set
        End Property

        ''' <summary>メッセージ出力管理</summary>
        <System.ComponentModel.Browsable(False)> _
        Public Property MessageManager() As MessageManager
            Get
                ' Returns Nothing unless set, so subclasses reporting messages depend on the host
                ' assigning it first.
                Return Me._MessageManager
            End Get
            Set(ByVal value As MessageManager)
                ' Plain assignment, with no check for Nothing.
                Me._MessageManager = value
            End Set
        End Property

#End Region

#Region "イベント"

        ''' <summary>値に編集の痕跡があるときに発生する</summary>
        Public Event Edited As EventHandler

        ''' <summary>
        ''' Editedイベントを発生させます
        ''' </summary>
        ''' <param name="e">イベントオブジェクト</param>
        Protected Overridable Sub OnEdited(ByVal e As EventArgs)

            ' In VB, RaiseEvent does nothing when no handler is attached. An override of OnEdited
            ' must call MyBase.OnEdited, or listeners stop receiving Edited.
            RaiseEvent Edited(Me, e)

        End Sub

#End Region

#Region "メソッド"

        ''' <summary>
        ''' コントロールに値を設定する
        ''' </summary>
        Public Overridable Sub Initialize()


        End Sub

        ''' <summary>
        ''' 更新前チェック
        ''' </summary>
        Public Overridable Sub Check()

        End Sub

        ''' <summary>
        ''' コントロールの値を処理に用いる
        ''' </summary>
        Public Overridable Sub Execute()


        End Sub

#End Region

    End Class

End Namespace
