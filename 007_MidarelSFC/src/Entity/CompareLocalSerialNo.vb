' Orders indoor settings by InterfaceNo, then LineAddress, then ModelNo, each ascending. The
' result is the difference of the first values that differ, and Nothing arguments throw.
Imports Midarel.Entity

Namespace Entity
    ''' <summary>
    ''' 子機インターフェース番号→ラインアドレス→データナンバーの順位で比較を行います
    ''' </summary>
    Public Class CompareLocalSerialNo
        Implements System.Collections.Generic.IComparer(Of IndoorSetting)

        ''' <summary>
        ''' 比較を行います
        ''' </summary>
        Public Function Compare(ByVal x As IndoorSetting, ByVal y As IndoorSetting) As Integer Implements System.Collections.Generic.IComparer(Of Midarel.Entity.IndoorSetting).Compare
            If x Is Nothing Then
                Throw New ArgumentNullException("x")
            End If

            If y Is Nothing Then
                Throw New ArgumentNullException("y")
            End If

            If x.InterfaceNo <> y.InterfaceNo Then
                ' The sign of the subtraction gives the order. For example, InterfaceNo 2 against
                ' 5 returns -3, so x sorts first.
                Return x.InterfaceNo - y.InterfaceNo
            ElseIf x.LineAddress <> y.LineAddress Then
                Return x.LineAddress - y.LineAddress
            Else
                Return x.ModelNo - y.ModelNo
            End If

        End Function
    End Class
End Namespace
