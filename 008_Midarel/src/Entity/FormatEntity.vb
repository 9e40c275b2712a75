' Holds formatting settings keyed by an area and an optional column, plus a collection that finds
' them by binary search. Each FormatEntity derives a Key string from Area and Column, and
' CompareTo orders by that Key. GetFormat builds a probe entity and searches for it, so the
' collection must already be in that order. GetFormatValue sits on top of GetFormat and returns an
' empty string when no setting exists.
Imports System.ComponentModel
Imports VALRIVIA.Framework.Collections
Imports VALRIVIA.Framework
Imports System.Xml.Serialization
Namespace Entity
  ''' <summary>
  ''' XmlInclude lets XmlSerializer recognise FormatEntity when it writes the collection's items.
  ''' </summary>
  <XmlInclude(GetType(FormatEntity))> _
  Public Class FormatCollection
    Inherits GenericCollection(Of FormatEntity)

    ''' <summary>
    ''' 指定区域的格式化信息。
    ''' </summary>
    ''' <param name="area">需要获取格式化信息的区域。</param>
    ''' <returns>区域所对应的格式化信息。</returns>
    ''' <remarks>
    ''' 指定区域的格式化信息。
    ''' </remarks>
    Public Overloads Function GetFormat(ByVal area As FormatAreas) As FormatEntity

      ' vbNullString is Nothing, and Key treats a Nothing or empty column as "-1", so this finds
      ' the entry stored for the whole area with no column.
      Return GetFormat(area, vbNullString)

    End Function

    ''' <summary>
    ''' 指定区域和列的格式化信息。
    ''' </summary>
    ''' <param name="area">需要获取格式化信息的域。</param>
    ''' <param name="column">需要获取格式化信息的列。</param>
    ''' <returns>指定区域和列的格式化信息。</returns>
    ''' <remarks>
    ''' 指定区域和列的格式化信息。
    ''' </remarks>
    Public Overloads Function GetFormat(ByVal area As FormatAreas, ByVal column As String) As FormatEntity

      ' The probe carries only area and column because CompareTo looks at nothing but Key; area
      ' None with column "Qty" gives the key "*Qty".
      Dim retItem As New FormatEntity(area, column)
      Dim retInt As Integer = BinarySearch(retItem)

      ' A negative BinarySearch result means no entry has the same Key; the search relies on items
      ' sorted by CompareTo and can miss a present entry otherwise.
      If retInt < 0 Then
        GetFormat = Nothing
      Else
        GetFormat = Me.Item(retInt)
      End If

    End Function

    ''' <summary>
    ''' 指定区域的格式化信息的值。
    ''' </summary>
    ''' <param name="area">需要获取格式化信息的区域。</param>
    ''' <returns>区域所对应的格式化信息的值。</returns>
    ''' <remarks>
    ''' 指定区域的格式化信息的值。
    ''' </remarks>
    Public Overloads Function GetFormatValue(ByVal area As FormatAreas) As String

      Return GetFormatValue(area, vbNullString)

    End Function

    ''' <summary>
    ''' 指定区域和列的格式化信息的值。
    ''' </summary>
    ''' <param name="area">需要获取格式化信息的域。</param>
    ''' <param name="column">需要获取格式化信息的列。</param>
    ''' <returns>指定区域和列的格式化信息的值。</returns>
    ''' <remarks>
    ''' 指定区域和列的格式化信息的值。
    ''' </remarks>
    Public Overloads Function GetFormatValue(ByVal area As FormatAreas, ByVal column As String) As String

      Dim retItem As FormatEntity = GetFormat(area, column)

      If retItem Is Nothing Then
        ' A missing setting and a setting whose Value is empty both return String.Empty, so
        ' callers cannot tell them apart.
        GetFormatValue = String.Empty
      Else
        GetFormatValue = retItem.Value
      End If

    End Function
  End Class

  Public Class FormatEntity
    Implements ICloneable
    Implements IComparable
    Implements IComparable(Of FormatEntity)
    Implements IEquatable(Of FormatEntity)

#Region "Declaration"

    Private _area As FormatAreas = FormatAreas.None
    Private _column As String = String.Empty
    Private _type As String = String.Empty
    Private _value As String = String.Empty
    Private _subValue As New List(Of String)
    Private _behavior As String = String.Empty
    Private _trimming As TrimmingTypes = TrimmingTypes.None

#End Region

    ''' <summary>
    ''' Area None becomes an empty prefix and a missing column becomes "-1", joined with "*", so
    ''' area None with no column gives "*-1"; XmlIgnore keeps this derived value out of the XML.
    ''' </summary>
    <XmlIgnore()> _
    Public ReadOnly Property Key() As String
      Get
        Dim retArea As String = String.Empty
        If _area <> FormatAreas.None Then
          retArea = _area.ToString
        End If

        Dim retColumn As String = "-1"
        If Not String.IsNullOrEmpty(_column) Then
          retColumn = _column
        End If

        Return String.Format("{0}*{1}", retArea, retColumn)

      End Get
    End Property


    <DefaultValue(0)> _
    Public Property Area() As FormatAreas
      Get
        Return _area
      End Get
      Set(ByVal value As FormatAreas)
        _area = value
      End Set
    End Property

    <DefaultValue("")> _
    Public Property Column() As String
      Get
        Return _column
      End Get
      Set(ByVal value As String)
        _column = value
      End Set
    End Property

    <DefaultValue("")> _
    Public Property Type() As String
      Get
        Return _type
      End Get
      Set(ByVal value As String)
        _type = value
      End Set
    End Property

    <DefaultValue("")> _
    Public Property Value() As String
      Get
        Return _value
      End Get
      Set(ByVal value As String)
        _value = value
      End Set
    End Property

    ''' <summary>
    ''' Read-only, so XmlSerializer adds deserialized strings to this existing list instead of
    ''' replacing it.
    ''' </summary>
    <XmlArrayItem(GetType(String))> _
    Public ReadOnly Property SubValue() As List(Of String)
      Get
        Return _subValue
      End Get
    End Property

    <DefaultValue("")> _
    Public Property Behavior() As String
      Get
        Return _behavior
      End Get
      Set(ByVal value As String)
        _behavior = value
      End Set
    End Property

    ''' <summary>
    ''' True whenever any Behavior text is set.
    ''' </summary>
    Public ReadOnly Property IsBehave() As Boolean
      Get
        Return Not String.IsNullOrEmpty(_behavior)
      End Get
    End Property

    <DefaultValue(0)> _
    Public Property Trimming() As TrimmingTypes
      Get
        Return _trimming
      End Get
      Set(ByVal value As TrimmingTypes)
        _trimming = value
      End Set
    End Property

    ''' <summary>
    ''' Chains to the two-argument constructor with area None and an empty column.
    ''' </summary>
    Public Sub New()

      MyClass.New(FormatAreas.None)

    End Sub

    Public Sub New(ByVal area As FormatAreas)

      Me.New(area, String.Empty)

    End Sub

    Public Sub New(ByVal area As FormatAreas, ByVal column As String)

      MyBase.New()

      _area = area
      _column = column

    End Sub

#Region "Framework Base Implementations | IComparable | IComparable(Of T)"

    Public Overloads Function CompareTo(ByVal obj As Object) As Integer Implements IComparable.CompareTo
      If Not TypeOf obj Is FormatEntity Then
        Throw New ArgumentException("obj")
      End If

      Return Me.CompareTo(CType(obj, FormatEntity))
    End Function

    Public Overloads Function CompareTo(ByVal other As FormatEntity) As Integer Implements IComparable(Of FormatEntity).CompareTo
      If other Is Nothing Then
        Throw New ArgumentNullException("other")
      End If

      ' Culture-aware comparison of Key, so only Area and Column decide ordering and BinarySearch
      ' hits, while Equals also checks Type, Value, Behavior and Trimming.
      Return String.Compare(Key, other.Key)

    End Function

#End Region

#Region "Framework Base Implementations | ICloneable"

    Public Overloads Function Clone() As FormatEntity
      Return DirectCast(CloneableClone(), FormatEntity)
    End Function

    Private Function CloneableClone() As Object Implements ICloneable.Clone
      Dim retFormat As New FormatEntity()
      retFormat.Area = _area
      retFormat.Column = _column
      retFormat.Type = _type
      retFormat.Value = _value
      ' Copies the strings into the new instance's own list, so changing SubValue on the clone
      ' leaves the source unchanged.
      retFormat.SubValue.AddRange(_subValue)
      retFormat.Behavior = _behavior
      retFormat.Trimming = _trimming

      Return retFormat
    End Function

#End Region

#Region "Framework Base Implementations | IEquatable(Of T)"

    Public Overrides Function Equals(ByVal obj As Object) As Boolean
      ' TryCast gives Nothing for any other type, and TypeOf Nothing Is FormatEntity is False, so
      ' any argument that is not a FormatEntity returns False.
      If Not TypeOf (TryCast(obj, FormatEntity)) Is FormatEntity Then
        Return False
      End If

      Return Me.Equals(CType(obj, FormatEntity))
    End Function

    Public Overloads Function Equals(ByVal other As FormatEntity) As Boolean Implements IEquatable(Of FormatEntity).Equals
      If other Is Nothing Then
        Return False
      End If

      ' SubValue is not compared, so two entities differing only in SubValue are equal; And rather
      ' than AndAlso evaluates every comparison.
      Return Me.Area.Equals(other.Area) _
             And Me.Column.Equals(other.Column) _
             And Me.Type.Equals(other.Type) _
             And Me.Value.Equals(other.Value) _
             And Me.Behavior.Equals(other.Behavior) _
             And Me.Trimming.Equals(other.Trimming)

    End Function

    Public Overrides Function GetHashCode() As Integer

      ' Hashes the same six properties that Equals compares, leaving SubValue out, so equal
      ' entities hash alike.
      Return Me.Area.GetHashCode _
             Xor Me.Column.GetHashCode _
             Xor Me.Type.GetHashCode _
             Xor Me.Value.GetHashCode _
             Xor Me.Behavior.GetHashCode _
             Xor Me.Trimming.GetHashCode

    End Function

#End Region

  End Class
End Namespace
