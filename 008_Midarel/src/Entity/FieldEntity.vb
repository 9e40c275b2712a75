' Describes one field by name, type and alias strings, all starting empty, together with a
' collection type that holds such fields.
Imports VALRIVIA.Framework.Collections
Imports VALRIVIA.Framework
Namespace Entity
  Public Class FieldCollection
    Inherits GenericCollection(Of FieldEntity)
  End Class

  Public Class FieldEntity
    Inherits AbstractEntity
    Private _name As String = String.Empty
    Private _type As String = String.Empty
    Private _alias As String = String.Empty

    Public Property Name() As String
      Get
        Return _name
      End Get
      Set(ByVal value As String)
        _name = value
      End Set
    End Property

    Public Property Type() As String
      Get
        Return _type
      End Get
      Set(ByVal value As String)
        _type = value
      End Set
    End Property

    Public Property [Alias]() As String
      Get
        Return _alias
      End Get
      Set(ByVal value As String)
        _alias = value
      End Set
    End Property

    ''' <summary>
    ''' Returns only the name, so anything that displays the entity through ToString shows the field
    ''' name and not its type or alias.
    ''' </summary>
    Public Overrides Function ToString() As String
      Return _name
    End Function

    Public Sub New()
      MyBase.New()
    End Sub
  End Class


End Namespace
