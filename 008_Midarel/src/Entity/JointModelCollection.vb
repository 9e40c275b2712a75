' A typed collection of JointModel entries on the GenericCollection base. Its Clone fills a new
' collection with a copy of each element.
Imports VALRIVIA.Framework.Collections

Namespace Entity
  ''' <summary>
  ''' 連結機種コレクション
  ''' </summary>
  ''' <remarks></remarks>
  Public Class JointModelCollection
    Inherits GenericCollection(Of JointModel)
    Implements ICloneable

#Region " Constructor "
    Public Sub New()
      MyBase.New()
    End Sub
    Public Sub New(ByVal capacity As Integer)
      MyBase.New(capacity)
    End Sub
    Public Sub New(ByVal collection As System.Collections.Generic.IEnumerable(Of JointModel))
      MyBase.New(collection)
    End Sub
#End Region

#Region " Clone "
    Public Overloads Function Clone() As JointModelCollection
      Return DirectCast(Me.CloneableClone, JointModelCollection)
    End Function
    Private Overloads Function CloneableClone() As Object Implements System.ICloneable.Clone
      Dim clone As New JointModelCollection()
      For Each item As JointModel In Me
        ' Cloning each item keeps later edits to the copy's elements from reaching the original
        ' collection.
        clone.Add(item.Clone)
      Next
      Return clone
    End Function
#End Region

  End Class
End Namespace
