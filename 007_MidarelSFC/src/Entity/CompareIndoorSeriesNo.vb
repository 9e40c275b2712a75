' Orders indoor capacities by series number, descending, then by horse power and power
' consumption, ascending, and finally by name. The series number is taken from the model name by
' GetSeriesNo. Nothing for either argument throws ArgumentNullException.
Imports System.Collections.Generic
Imports Midarel.Entity

Namespace Entity
    ''' <summary>
    ''' 機種名シリーズNo.によるソート用コンペアラークラス
    ''' </summary>
    Public Class CompareIndoorSeriesNo
        Implements System.Collections.Generic.IComparer(Of IndoorCapacity)

        Public Function Compare(ByVal x As IndoorCapacity, ByVal y As IndoorCapacity) As Integer Implements System.Collections.Generic.IComparer(Of IndoorCapacity).Compare
            If x Is Nothing Then
                Throw New ArgumentNullException("x")
            End If

            If y Is Nothing Then
                Throw New ArgumentNullException("y")
            End If

            Dim xSeriesNo = GetSeriesNo(x.Name)
            Dim ySeriesNo = GetSeriesNo(y.Name)

            'シリーズNo比較
            If ySeriesNo <> xSeriesNo Then
                ' Higher series values sort first. A name without two adjacent numeric characters
                ' gets -1, so it sorts after names that have them.
                Return ySeriesNo - xSeriesNo
            End If

            'エンジン比較
            If x.HorsePower <> y.HorsePower Then
                Return x.HorsePower.CompareTo(y.HorsePower)
            End If

            '消費電力比較
            If x.PowerConsumption <> y.PowerConsumption Then
                Return x.PowerConsumption.CompareTo(y.PowerConsumption)
            End If

            '機種名比較
            Return x.Name.CompareTo(y.Name)
        End Function

        Private Function GetSeriesNo(ByVal modelName As String) As Integer
            ' Scans from the end for the last pair of adjacent Char.IsNumber characters and
            ' returns Convert.ToInt32 of the later one. A name shorter than two characters skips
            ' the loop and gets -1.
            For i As Integer = modelName.Length - 2 To 0 Step -1
                Dim c1 = modelName(i)
                Dim c2 = modelName(i + 1)

                If Char.IsNumber(c1) AndAlso Char.IsNumber(c2) Then
                    Return Convert.ToInt32(c2)
                End If
            Next

            Return -1
        End Function
    End Class
End Namespace
