' A typed collection of IndoorCapacity entries built on the GenericCollection base. It adds a
' Clone that copies each element rather than sharing it.
Imports VALRIVIA.Framework.Collections

Namespace Entity
  Public Class IndoorCapacityCollection
    Inherits GenericCollection(Of IndoorCapacity)
    Implements ICloneable

#Region " Constructors "
    Public Sub New()
      MyBase.New()
    End Sub
    Public Sub New(ByVal capacity As Integer)
      MyBase.New(capacity)
    End Sub
    Public Sub New(ByVal collection As System.Collections.Generic.IEnumerable(Of IndoorCapacity))
      MyBase.New(collection)
    End Sub
#End Region

#Region " Clone "
    Public Overloads Function Clone() As IndoorCapacityCollection
      Return DirectCast(Me.CloneableClone, IndoorCapacityCollection)
    End Function
    Private Overloads Function CloneableClone() As Object Implements System.ICloneable.Clone
      Dim clone As New IndoorCapacityCollection()
      ' Each item is cloned, so the copy and the original share no IndoorCapacity instances.
      For Each item As IndoorCapacity In Me
        clone.Add(item.Clone())
      Next
      Return clone
    End Function
#End Region

  End Class
End Namespace
