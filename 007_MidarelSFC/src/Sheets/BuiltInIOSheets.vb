' Fills the built-in I/O sheet from the compliant setting's built-in relay interfaces, one row per
' channel, writing each channel's I/O function and signal logic and tagging the row with its
' Channel. All writes sit between BeginOperation and EndOperation with Reentrant held False, and
' the Finally block restores both.
Imports VALRIVIA.Framework.UI.Forms
Imports VALRIVIA.Framework.Globalization
Imports Midarel.Entity
Imports Midarel.SFC.Sheets
Imports Midarel.SFC.Sheets.Common
Imports GrapeCity.Win.ElTabelleSheet

Namespace Sheets
    ''' <summary>
    ''' 本体I/O設定の設定シートを作成するクラス
    ''' </summary>
    Public Class BuiltInIOSheets
        Inherits AbstractSheets
#Region "Constructor"

        ''' <summary>
        ''' <see cref="BuiltInIOSheets"/>クラスのインスタンスを生成する
        ''' </summary>
        Public Sub New(ByVal sheets As SFC.UI.Forms.Control.SettingSheet, ByVal settings As Midarel.Entity.Settings)
            MyBase.New(sheets, settings)
        End Sub

#End Region

#Region "Methods"

        ''' <summary>
        ''' シートに値を設定する
        ''' </summary>
        Public Overrides Sub SetValue()

            Try
                Sheets.BeginOperation()
                Sheets.Reentrant = False

                For interfaceNo As Integer = 0 To Settings.CompliantSetting.BuiltInIOInterface.Length - 1
                    Dim builtInIOInterface As RelayInterface = Settings.CompliantSetting.BuiltInIOInterface(interfaceNo)
                    For channelNo As Integer = 0 To builtInIOInterface.Channels.Length - 1
                        ' Each interface owns a block of 12 rows, so interface 1, channel 3 lands
                        ' on row 1 * 12 + 3 = 15.
                        Dim targetRowIndex As Integer = (interfaceNo * 12) + channelNo
                        Dim row As GrapeCity.Win.ElTabelleSheet.Row = Sheets.Rows(targetRowIndex)
                        Dim channel As Channel = builtInIOInterface.Channels(channelNo)
                        ' The row's Tag holds the Channel object itself, linking the row to its
                        ' setting.
                        row.Tag = channel
                        Me.Sheets.SetValue(0, row.Index, channel.IOFunction)
                        Me.Sheets.SetValue(1, row.Index, channel.SignalLogic)
                    Next
                Next

            Finally
                ' Runs even if a write throws, so the sheet is not left inside an open operation
                ' with Reentrant off.
                Sheets.Reentrant = True
                Sheets.EndOperation()
            End Try
        End Sub

#End Region

    End Class
End Namespace
