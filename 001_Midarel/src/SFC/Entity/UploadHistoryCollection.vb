Imports VALRIVIA

Namespace SFC.Entity

    Public Class UploadHistoryCollection
        Inherits Framework.Collections.GenericCollection(Of UploadHistoryEntity)
        Implements ICloneable

        ''' <summary>
        ''' Builds a new collection holding item.Clone() of each entry, in the same order. An empty
        ''' collection gives an empty copy.
        ''' </summary>
        Public Overloads Function Clone() As UploadHistoryCollection
            Return CType(CloneableClone(), UploadHistoryCollection)
        End Function

        Protected Overloads Function CloneableClone() As Object
            Dim copy As UploadHistoryCollection = New UploadHistoryCollection
            For Each item As UploadHistoryEntity In Me
                copy.Add(item.Clone())
            Next
            Return copy
        End Function

        ''' <summary>
        ''' The explicit ICloneable member runs the same copy as Clone, so both give the same
        ''' result.
        ''' </summary>
        Private Function ICloneable_Clone() As Object Implements ICloneable.Clone
            Return CloneableClone()
        End Function

    End Class

End Namespace
