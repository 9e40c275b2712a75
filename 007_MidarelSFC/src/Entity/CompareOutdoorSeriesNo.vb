' Orders outdoor capacities by series number, descending, then by horse power, ascending, then by
' name. The series number is taken from the model name by GetSeriesNo. With useCapacityEquipment
' True, horse power is compared before the series number. Nothing for either argument throws
' ArgumentNullException.
Imports System.Collections.Generic
Imports Midarel.Entity

Namespace Entity
    ''' <summary>
    ''' 機種名シリーズNo.によるソート用コンペアラークラス
    ''' </summary>
    Public Class CompareOutdoorSeriesNo
        Implements System.Collections.Generic.IComparer(Of OutdoorCapacity)

        ''' <summary>
        ''' With capacity equipment in use, the capacities are ordered by their capacity (horse power)
        ''' before the series number.
        ''' </summary>
        Private ReadOnly _useCapacityEquipment As Boolean

        ''' <summary>
        ''' _useCapacityEquipment stays False here, giving series-first ordering.
        ''' </summary>
        Public Sub New()
        End Sub

        Public Sub New(ByVal useCapacityEquipment As Boolean)
            _useCapacityEquipment = useCapacityEquipment
        End Sub

        Public Function Compare(ByVal x As OutdoorCapacity, ByVal y As OutdoorCapacity) As Integer Implements System.Collections.Generic.IComparer(Of OutdoorCapacity).Compare
            If x Is Nothing Then
                Throw New ArgumentNullException("x")
            End If

            If y Is Nothing Then
                Throw New ArgumentNullException("y")
            End If

            ' Example: 10 HP against 8 HP returns a positive result before the series is read.
            ' With equal horse power the code falls through, the later horse power check finds
            ' them equal, and the order is settled by series number and name.
            If _useCapacityEquipment AndAlso x.HorsePower <> y.HorsePower Then
                Return x.HorsePower.CompareTo(y.HorsePower)
            End If

            Dim xSeriesNo = GetSeriesNo(x.Name)
            Dim ySeriesNo = GetSeriesNo(y.Name)

            'シリーズNo比較
            If ySeriesNo <> xSeriesNo Then
                ' Higher series values sort first; names without an adjacent numeric pair get -1
                ' and come last among differing series.
                Return ySeriesNo - xSeriesNo
            End If

            'エンジン比較
            If x.HorsePower <> y.HorsePower Then
                Return x.HorsePower.CompareTo(y.HorsePower)
            End If

            '機種名比較
            Return x.Name.CompareTo(y.Name)
        End Function

        Private Function GetSeriesNo(ByVal modelName As String) As Integer
            ' Scans from the end for the last adjacent Char.IsNumber pair and returns
            ' Convert.ToInt32 of its later character, or -1 when there is no such pair.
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
