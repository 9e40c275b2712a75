Imports VALRIVIA.Framework.Collections

Namespace Entity
  Public Class IndoorModelCollection
    Inherits GenericCollection(Of IndoorModel)
    Implements ICloneable

#Region " Constructor "
    Public Sub New()
      MyBase.New()
    End Sub
    Public Sub New(ByVal capacity As Integer)
      MyBase.New(capacity)
    End Sub
    Public Sub New(ByVal collection As System.Collections.Generic.IEnumerable(Of IndoorModel))
      MyBase.New(collection)
    End Sub
#End Region

#Region " Clone "
    ''' <summary>
    ''' Typed wrapper over the ICloneable implementation below; the DirectCast cannot fail because
    ''' CloneableClone always builds an IndoorModelCollection.
    ''' </summary>
    Public Overloads Function Clone() As IndoorModelCollection
      Return DirectCast(Me.CloneableClone, IndoorModelCollection)
    End Function
    ''' <summary>
    ''' Each model is copied through IndoorModel.Clone, which also copies its capacity entries.
    ''' </summary>
    Private Overloads Function CloneableClone() As Object Implements System.ICloneable.Clone
      ' The copy starts with default capacity; an empty source yields an empty collection.
      Dim clone As New IndoorModelCollection()
      For Each item As IndoorModel In Me
        ' Adds the result of item.Clone rather than the original item, keeping the source order.
        clone.Add(item.Clone)
      Next
      Return clone
    End Function
#End Region

  End Class
End Namespace
