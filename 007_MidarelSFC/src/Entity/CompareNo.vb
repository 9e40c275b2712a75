' Orders indoor settings ascending by No, returning x.No - y.No, so No 4 against 7 yields -3;
' Nothing for either argument throws ArgumentNullException.
Imports Midarel.Entity

Namespace Entity
    ''' <summary>
    ''' Noを比較します
    ''' </summary>
    Public Class CompareNo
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

            Return x.No - y.No

        End Function

    End Class

End Namespace
