Imports System.ComponentModel
Imports VALRIVIA.Framework.Collections
Imports VALRIVIA.Framework
Imports System.Xml.Serialization
Namespace Entity
  ''' <summary>
  ''' Typed collection of OrderEntity items built on GenericCollection, with no members of its own.
  ''' </summary>
  Public Class OrderCollection
    Inherits GenericCollection(Of OrderEntity)
  End Class

  ''' <summary>
  ''' Sort setting. The constructor sets Name to empty and SortDirection to Ascending. ObjectType
  ''' keeps its enum's zero value.
  ''' </summary>
  Public Class OrderEntity
    Inherits AbstractEntity

    ''' <summary>
    ''' ToString returns this field directly, so a new entry shows as an empty string, never
    ''' Nothing, until Name is set.
    ''' </summary>
    Private _name As String
    Private _objectType As ObjectTypes
    ''' <summary>
    ''' ParentTable, ParentKeyField and JoinKeyField all start empty, so they read as "" until
    ''' assigned.
    ''' </summary>
    Private _parentTable As String = String.Empty
    Private _parentKeyField As String = String.Empty
    Private _joinKeyField As String = String.Empty
    ''' <summary>
    ''' Created with the entity, so SubValue is never Nothing and items go straight into this list.
    ''' </summary>
    Private _subValue As New List(Of String)
    Private _sortDirection As SortDirection

    Public Property Name() As String
      Get
        Return _name
      End Get
      Set(ByVal value As String)
        _name = value
      End Set
    End Property

    Public Property ObjectType() As ObjectTypes
      Get
        Return _objectType
      End Get
      Set(ByVal value As ObjectTypes)
        _objectType = value
      End Set
    End Property

    Public Property ParentTable() As String
      Get
        Return _parentTable
      End Get
      Set(ByVal value As String)
        _parentTable = value
      End Set
    End Property

    Public Property ParentKeyField() As String
      Get
        Return _parentKeyField
      End Get
      Set(ByVal value As String)
        _parentKeyField = value
      End Set
    End Property

    Public Property JoinKeyField() As String
      Get
        Return _joinKeyField
      End Get
      Set(ByVal value As String)
        _joinKeyField = value
      End Set
    End Property

    ''' <summary>
    ''' Read-only list. XmlSerializer fills this existing instance rather than replacing it.
    ''' </summary>
    <XmlArrayItem(GetType(String))> _
    Public ReadOnly Property SubValue() As List(Of String)
      Get
        Return _subValue
      End Get
    End Property

    ''' <summary>
    ''' The property is named like its enum type, but SortDirection.Ascending in the constructor
    ''' still resolves to the enum member.
    ''' </summary>
    Public Property SortDirection() As SortDirection
      Get
        Return _sortDirection
      End Get
      Set(ByVal value As SortDirection)
        _sortDirection = value
      End Set
    End Property

    ''' <summary>
    ''' Field initializers run after MyBase.New and before these two assignments, so the list and
    ''' the three string fields already hold their values before Name and SortDirection are set.
    ''' </summary>
    Public Sub New()
      MyBase.New()
      _name = String.Empty
      _sortDirection = SortDirection.Ascending
    End Sub

    Public Overrides Function ToString() As String
      ' Lists bound to these entries display Name.
      Return _name
    End Function

  End Class

End Namespace
