' Records one log file's name, size, last write time and success and restore flags, and orders
' entries by file name.
Imports VALRIVIA.Framework

Namespace Entity
    Public Class LogEntity
        Inherits AbstractEntity
        Implements IComparable, IComparable(Of LogEntity)

        Public Property FileName() As String = String.Empty

        Public Property Size() As Long = 0

        ''' <summary>
        ''' Assigning Nothing gives the DateTime default, DateTime.MinValue, until a real time is
        ''' set.
        ''' </summary>
        Public Property LastWriteDate() As DateTime = Nothing

        Public Property IsSuccess() As Boolean = False

        Public Property IsRestore() As Boolean = False

        Public Sub New()
            MyBase.New()
        End Sub

        Public Function CompareTo(ByVal obj As Object) As Integer Implements System.IComparable.CompareTo

            If Not TypeOf obj Is LogEntity Then
                Throw New ArgumentException("obj")
            End If

            Return Me.CompareTo(DirectCast(obj, LogEntity))
        End Function

        Public Function CompareTo(ByVal other As LogEntity) As Integer Implements IComparable(Of LogEntity).CompareTo

            If other Is Nothing Then
                Throw New ArgumentNullException("other")
            End If

            ' String.Compare uses culture-sensitive ordering and treats Nothing as less than any
            ' string, so entries whose name is Nothing sort first.
            Return String.Compare(Me.FileName, other.FileName)
        End Function
    End Class
End Namespace
