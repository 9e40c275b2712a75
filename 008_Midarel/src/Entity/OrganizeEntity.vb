Imports System.ComponentModel
Imports VALRIVIA.Framework.Collections
Imports VALRIVIA.Framework
Imports System.Xml.Serialization
Namespace Entity
  ''' <summary>
  ''' Wraps a list rather than inheriting one. Items has no setter, so XmlSerializer adds into the
  ''' existing list.
  ''' </summary>
  Public Class OrganizeCollection
    ''' <summary>
    ''' Created with the wrapper, so Items is never Nothing on a new instance.
    ''' </summary>
    Private _items As New List(Of OrganizeEntity)

    <XmlArrayItem(GetType(OrganizeEntity))> _
    Public ReadOnly Property Items() As List(Of OrganizeEntity)
      Get
        Return _items
      End Get
    End Property

  End Class
  
  ''' <summary>
  ''' Groups file mappings under an Identifier. Ordering uses Identifier only.
  ''' </summary>
  Public Class OrganizeEntity
    Inherits AbstractEntity
    Implements IComparable
    Implements IComparable(Of OrganizeEntity)
    Implements IEquatable(Of OrganizeEntity)

    Private _identifier As String = String.Empty
    ''' <summary>
    ''' Each entity owns its own FileMappingCollection; CloneableClone fills the copy's collection
    ''' instead of handing this one over.
    ''' </summary>
    Private _items As New FileMappingCollection
    Private _memo As String = String.Empty


    Public Property Identifier() As String
      Get
        Return _identifier
      End Get
      Set(ByVal value As String)
        _identifier = value
      End Set
    End Property

    <XmlArrayItem(GetType(FileMappingEntity))> _
    Public ReadOnly Property Items() As FileMappingCollection
      Get
        Return _items
      End Get
    End Property

   
    ''' <summary>
    ''' DefaultValue("") lets XmlSerializer leave Memo out of the output when it is empty.
    ''' </summary>
    <DefaultValue("")> _
    Public Property Memo() As String
      Get
        Return _memo
      End Get
      Set(ByVal value As String)
        _memo = value
      End Set
    End Property

    ''' <summary>
    ''' The DirectCast cannot fail, because CloneableClone only ever builds an OrganizeEntity.
    ''' </summary>
    Public Function Clone() As OrganizeEntity

      Return DirectCast(Me.CloneableClone, OrganizeEntity)

    End Function

    ''' <summary>
    ''' Copies through the public setters and Items; Identifier and Memo are immutable strings, so
    ''' sharing them keeps the two entities independent.
    ''' </summary>
    Private Function CloneableClone() As Object

      Dim retValue As New OrganizeEntity()
      retValue.Identifier = _identifier
      ' Items receives clones of every mapping, so the two entities do not share the same
      ' FileMappingCollection.
      retValue.Items.AddRange(_items.Clone())
      retValue.Memo = _memo

      Return retValue

    End Function

  

#Region "Framework Base Implementations | IComparable | IComparable(Of T)"

    ''' <summary>
    ''' Anything that is not an OrganizeEntity throws ArgumentException, and that includes Nothing,
    ''' since TypeOf Nothing Is OrganizeEntity is False.
    ''' </summary>
    Public Overloads Function CompareTo(ByVal obj As Object) As Integer Implements IComparable.CompareTo
      If Not TypeOf obj Is OrganizeEntity Then
        Throw New ArgumentException("obj")
      End If

      Return Me.CompareTo(CType(obj, OrganizeEntity))
    End Function

    ''' <summary>
    ''' Orders by Identifier alone, so two entities with equal Identifiers but different Items or
    ''' Memo compare as 0 while Equals returns False for them.
    ''' </summary>
    Public Overloads Function CompareTo(ByVal other As OrganizeEntity) As Integer Implements IComparable(Of OrganizeEntity).CompareTo
      If other Is Nothing Then
        Throw New ArgumentNullException("other")
      End If

      ' Culture-sensitive string ordering. An Identifier of Nothing throws NullReferenceException.
      Return Me.Identifier.CompareTo(other.Identifier)

    End Function

#End Region

#Region "Framework Base Implementations | IEquatable(Of T)"

    Public Overrides Function Equals(ByVal obj As Object) As Boolean
      ' Nothing and other types give False instead of throwing, unlike CompareTo.
      If Not TypeOf obj Is OrganizeEntity Then
        Return False
      End If

      Return Me.Equals(CType(obj, OrganizeEntity))
    End Function

    Public Overloads Function Equals(ByVal other As OrganizeEntity) As Boolean Implements IEquatable(Of OrganizeEntity).Equals
      If other Is Nothing Then
        Return False
      End If

      ' Identifier and Memo use ordinal string equality, and Items are compared in order through
      ' SequenceEqual, so mappings [A, B] against [B, A] give False; And evaluates all three parts
      ' even after an early mismatch.
      Return Me.Identifier.Equals(other.Identifier) _
             And Me.Items.SequenceEqual(other.Items) _
             And Me.Memo.Equals(other.Memo)


    End Function

    Public Overrides Function GetHashCode() As Integer
      ' Hashes Items.Count rather than the mappings, so equal entities always hash alike, while
      ' entities differing only in mapping contents collide.
      Return Me.Identifier.GetHashCode() Xor Me.Items.Count.GetHashCode() Xor Me.Memo.GetHashCode()
    End Function

    Public Shared Operator =(ByVal x As OrganizeEntity, ByVal y As OrganizeEntity) As Boolean
      ' Nothing = Nothing is True. Nothing compared with an instance is False.
      If Object.ReferenceEquals(x, Nothing) Then
        Return Object.ReferenceEquals(y, Nothing)
      Else
        Return x.Equals(y)
      End If
    End Operator

    Public Shared Operator <>(ByVal x As OrganizeEntity, ByVal y As OrganizeEntity) As Boolean
      ' Defined through =, so the two operators cannot disagree, including when one or both sides
      ' are Nothing.
      Return Not (x = y)
    End Operator

#End Region

  End Class

End Namespace
