' Holds one version rule: a system type, a regular expression pattern, and the path used for
' versions that match. Instances can be copied, sorted by Path, and compared by value. Equality,
' hashing and the = and <> operators all use the same three properties.
Namespace Entity

  Public Class VersionEntity
    Implements ICloneable, IComparable, IComparable(Of VersionEntity), IEquatable(Of VersionEntity)

#Region "Constructor"

    Sub New()

    End Sub

#End Region

#Region "SystemType"

    Private _systemType As SystemTypes = Midarel.SystemTypes.None
    ''' <summary>
    ''' 系统型（System Type）。
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property SystemType() As SystemTypes
      Get
        Return _systemType
      End Get
      Set(value As SystemTypes)
        _systemType = value
      End Set
    End Property

#End Region

#Region "Pattern"

    Private _pattern As String = String.Empty
    ''' <summary>
    ''' Version Pattern。
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property Pattern() As String
      Get
        Return _pattern
      End Get
      Set(value As String)
        _pattern = value
      End Set
    End Property

#End Region

#Region "Path"

    Private _path As String = String.Empty
    ''' <summary>
    ''' The version path。
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property Path() As String
      Get
        Return _path
      End Get
      Set(value As String)
        _path = value
      End Set
    End Property

#End Region


#Region "ICloneable"

    Public Function Clone() As VersionEntity
      Return CType(CloneableClone(), VersionEntity)
    End Function

    ''' <summary>
    ''' Clone the object, and returning a reference to a cloned object.
    ''' </summary>
    ''' <returns>Reference to the new cloned object.</returns>
    Private Function CloneableClone() As Object Implements System.ICloneable.Clone
      ' Copies field by field; the members are an enum value and immutable strings, so the copy
      ' shares nothing that can change.
      Dim entity As New VersionEntity
      entity.SystemType = _systemType
      entity.Pattern = _pattern
      entity.Path = _path
      Return entity
    End Function

#End Region

#Region "IComparable"

    Public Function CompareTo(obj As Object) As Integer Implements IComparable.CompareTo
      ' Nothing passes to the typed overload and throws ArgumentNullException; an object that is
      ' not a VersionEntity makes CType throw InvalidCastException.
      Return CompareTo(CType(obj, VersionEntity))
    End Function

    Public Function CompareTo(other As VersionEntity) As Integer Implements IComparable(Of VersionEntity).CompareTo
      If other Is Nothing Then
        Throw New ArgumentNullException("other")
      End If

      ' Orders by Path only, with String.CompareTo, which compares under the current culture.
      ' Entries with equal paths but different types or patterns sort as equal.
      Return Me.Path.CompareTo(other.Path)

    End Function


#End Region

#Region "IEquatable"

    Public Overrides Function Equals(obj As Object) As Boolean
      ' Any object that is not a VersionEntity, Nothing included, is unequal.
      If TryCast(obj, VersionEntity) Is Nothing Then
        Return False
      End If

      Return Equals(CType(obj, VersionEntity))
    End Function

    Public Overloads Function Equals(other As VersionEntity) As Boolean Implements IEquatable(Of VersionEntity).Equals
      If other Is Nothing Then
        Return False
      End If

      ' And, unlike AndAlso, evaluates all three comparisons. A Pattern or Path set to Nothing on
      ' this instance makes Equals throw NullReferenceException.
      Return Me.SystemType.Equals(other.SystemType) And
        Me.Pattern.Equals(other.Pattern) And
        Me.Path.Equals(other.Path)

    End Function

    Public Overrides Function GetHashCode() As Integer
      ' XOR of the same three properties Equals uses, so equal instances get equal hash codes.
      Return Me.SystemType.GetHashCode Xor
        Me.Pattern.GetHashCode Xor
        Me.Path.GetHashCode
    End Function

    Public Shared Operator =(x As VersionEntity, y As VersionEntity) As Boolean
      ' Handles a Nothing left operand here, because calling Equals on it would throw; two Nothing
      ' operands count as equal.
      If Object.ReferenceEquals(x, Nothing) Then
        Return Object.ReferenceEquals(y, Nothing)
      End If

      Return x.Equals(y)

    End Operator

    Public Shared Operator <>(x As VersionEntity, y As VersionEntity) As Boolean
      Return (Not (x = y))
    End Operator

#End Region

  End Class

End Namespace
