' Base for device searches: shares a fixed request payload, reply length and remote port with
' subclasses, whose Execute returns the found DeviceAddress.
Namespace SFC.Connects
Public MustInherit Class DeviceSearcher

    Protected Sub New()
    End Sub

    ' 送信データ
    Protected Shared ReadOnly Data As Byte() = New Byte() {&HFF, &H10, &H48, &H1, &H0}
    ' 受信データ長
    Protected Shared ReadOnly ReceiveLength As Integer = 33
    ' 送信ポート
    Protected Const RemotePort As Integer = 31048

    ''' <summary>
    ''' 検索実行
    ''' </summary>
    ''' <returns></returns>
    Public MustOverride Function Execute() As DeviceAddress
End Class
End Namespace
