' A plain serializable description of a joint model: number, unit type code, name, branch and pipe
' counts, outdoor and indoor capacity bounds, and image and drawing references. Every member is a
' value type or a string, so Clone produces an independent copy just by assigning each property.
' Equals and GetHashCode cover all eleven properties, while ordering compares No only.
Imports System.ComponentModel
Imports System.Xml.Serialization


Namespace Entity
  ''' <summary>
  ''' 連結機種
  ''' </summary>
  ''' <remarks></remarks>
  Public Class JointModel
    Implements IProduct, ICloneable, IComparable, IComparable(Of JointModel), IEquatable(Of JointModel)

#Region " No "
    Dim _no As Int32
    ''' <summary>
    ''' 機番
    ''' </summary>
    ''' <value></value>
    ''' <remarks></remarks>
    <XmlAttribute()> _
    Property No() As Int32
      Get
        Return _no
      End Get
      Set(ByVal value As Int32)
        _no = value
      End Set
    End Property
#End Region

#Region " Name "
    ''' <summary>
    ''' A plain Int32 here, unlike the UnitTypes enum on IndoorCapacity, so any integer is accepted.
    ''' </summary>
    Dim _unitType As Int32
    ''' <summary>
    ''' 機種バイナリデータ
    ''' </summary>
    ''' <value></value>
    ''' <remarks></remarks>
    <XmlAttribute()> _
    Property UnitType() As Int32
      Get
        Return _unitType
      End Get
      Set(ByVal value As Int32)
        _unitType = value
      End Set
    End Property

    Private _name As String = String.Empty
    ''' <summary>
    ''' 製品名
    ''' </summary>
    ''' <value></value>
    ''' <remarks></remarks>
    <XmlAttribute()> _
    Public Property Name() As String Implements IProduct.Name
      Get
        Return _name
      End Get
      Set(ByVal Value As String)
        _name = Value
      End Set
    End Property
#End Region

#Region " Branch Pipe "
    Dim _branch As Int32
    ''' <summary>
    ''' 分岐数
    ''' </summary>
    ''' <value></value>
    ''' <remarks></remarks>
    Public Property Branch() As Int32
      Get
        Return _branch
      End Get
      Set(ByVal value As Int32)
        _branch = value
      End Set
    End Property

    Dim _pipe As Int32
    ''' <summary>
    ''' 連結パイプ数
    ''' </summary>
    ''' <value></value>
    ''' <remarks></remarks>
    Public Property Pipe() As Int32
      Get
        Return _pipe
      End Get
      Set(ByVal value As Int32)
        _pipe = value
      End Set
    End Property
#End Region

#Region " Indoor & Outdoor Condition "
    ''' <summary>
    ''' The Min/Max pairs below are stored exactly as given; no ordering between a minimum and its
    ''' maximum is enforced here.
    ''' </summary>
    Dim _minOutdoorPower As Double
    ''' <summary>
    ''' 最少室操能力
    ''' </summary>
    ''' <value></value>
    ''' <remarks></remarks>
    Public Property MinOutdoorPower() As Double
      Get
        Return _minOutdoorPower
      End Get
      Set(ByVal value As Double)
        _minOutdoorPower = value
      End Set
    End Property

    Dim _maxOutdoorPower As Double
    ''' <summary>
    ''' 最大室操能力
    ''' </summary>
    ''' <value></value>
    ''' <remarks></remarks>
    Public Property MaxOutdoorPower() As Double
      Get
        Return _maxOutdoorPower
      End Get
      Set(ByVal value As Double)
        _maxOutdoorPower = value
      End Set
    End Property

    Dim _minHorsePower As Double
    ''' <summary>
    ''' 選択可能要求能力(最少室内能力)
    ''' </summary>
    ''' <value></value>
    ''' <remarks></remarks>
    Public Property MinHorsePower() As Double
      Get
        Return _minHorsePower
      End Get
      Set(ByVal value As Double)
        _minHorsePower = value
      End Set
    End Property

    Dim _maxHorsePower As Double
    ''' <summary>
    ''' 選択可能要求能力(最大室内能力)
    ''' </summary>
    ''' <value></value>
    ''' <remarks></remarks>
    Public Property MaxHorsePower() As Double
      Get
        Return _maxHorsePower
      End Get
      Set(ByVal value As Double)
        _maxHorsePower = value
      End Set
    End Property
#End Region

#Region " Image & Metafile "
    ''' <summary>
    ''' An empty string is both the initial value and the DefaultValue, so an unset image is omitted
    ''' when serialized to XML.
    ''' </summary>
    Dim _image As String = String.Empty
    ''' <summary>
    ''' 機種イメージ
    ''' </summary>
    ''' <value></value>
    ''' <remarks></remarks>
    <DefaultValue("")>
    Public Property Image() As String
      Get
        Return _image
      End Get
      Set(ByVal value As String)
        _image = value
      End Set
    End Property

    Dim _metafile As String = String.Empty
    ''' <summary>
    ''' SVG図面メタファイル
    ''' </summary>
    ''' <value></value>
    ''' <remarks></remarks>
    <DefaultValue("")>
    Public Property Metafile() As String
      Get
        Return _metafile
      End Get
      Set(ByVal value As String)
        _metafile = value
      End Set
    End Property
#End Region

#Region " Interface "
    Public Function Clone() As JointModel
      ' DirectCast cannot fail, since CloneableClone always builds a JointModel.
      Return DirectCast(Me.CloneableClone, JointModel)
    End Function
    Private Overloads Function CloneableClone() As Object Implements System.ICloneable.Clone
      ' Assigns all eleven properties. With no reference-type members other than strings, the copy
      ' shares nothing mutable with the original.
      Return New JointModel() With _
      {
        .No = Me.No, _
        .UnitType = Me.UnitType, _
        .Name = Me.Name, _
        .Branch = Me.Branch, _
        .Pipe = Me.Pipe, _
        .MinOutdoorPower = Me.MinOutdoorPower, _
        .MaxOutdoorPower = Me.MaxOutdoorPower, _
        .MinHorsePower = Me.MinHorsePower, _
        .MaxHorsePower = Me.MaxHorsePower, _
        .Image = Me.Image, _
        .Metafile = Me.Metafile _
      }
    End Function

    Public Overloads Function CompareTo(ByVal obj As Object) As Int32 Implements IComparable.CompareTo
      If Not TypeOf obj Is JointModel Then
        ' Nothing fails the TypeOf test too, giving ArgumentException rather than
        ' ArgumentNullException.
        Throw New ArgumentException("obj")
      End If
      Return Me.CompareTo(DirectCast(obj, JointModel))
    End Function
    Public Overloads Function CompareTo(ByVal other As JointModel) As Integer Implements IComparable(Of JointModel).CompareTo
      If other Is Nothing Then
        Throw New ArgumentNullException("other")
      End If
      ' Only the sign of the result carries meaning. No 3 against No 7 yields -4, so this entry
      ' sorts first, and equal numbers give 0.
      Return Me.No - other.No
    End Function

    Public Overrides Function Equals(ByVal obj As Object) As Boolean
      If Not TypeOf obj Is JointModel Then
        Return False
      End If
      Return Equals(DirectCast(obj, JointModel))
    End Function
    Public Overloads Function Equals(ByVal other As JointModel) As Boolean Implements IEquatable(Of JointModel).Equals
      If other Is Nothing Then
        Return False
      End If
      ' Every comparison runs, because And does not short-circuit. Name.Equals is called on this
      ' instance's Name.
      Return ( _
        Me.No.Equals(other.No) And _
        Me.UnitType.Equals(other.UnitType) And _
        Me.Name.Equals(other.Name) And _
        Me.Branch.Equals(other.Branch) And _
        Me.Pipe.Equals(other.Pipe) And _
        Me.MinOutdoorPower.Equals(other.MinOutdoorPower) And _
        Me.MaxOutdoorPower.Equals(other.MaxOutdoorPower) And _
        Me.MinHorsePower.Equals(other.MinHorsePower) And _
        Me.MaxHorsePower.Equals(other.MaxHorsePower) And _
        Me.Image.Equals(other.Image) And _
        Me.Metafile.Equals(other.Metafile) _
      )
    End Function

    Public Overrides Function GetHashCode() As Integer
      ' XOR of the same eleven members that Equals compares, so equal joint models hash alike.
      Return (Me.No.GetHashCode Xor _
        Me.UnitType.GetHashCode Xor _
        Me.Name.GetHashCode Xor _
        Me.Branch.GetHashCode Xor _
        Me.Pipe.GetHashCode Xor _
        Me.MinOutdoorPower.GetHashCode Xor _
        Me.MaxOutdoorPower.GetHashCode Xor _
        Me.MinHorsePower.GetHashCode Xor _
        Me.MaxHorsePower.GetHashCode Xor _
        Me.Image.GetHashCode Xor _
        Me.Metafile.GetHashCode _
      )
    End Function
    Public Overloads Shared Operator =(ByVal x As JointModel, ByVal y As JointModel) As Boolean
      ' Both Nothing is equal and one Nothing is not; otherwise Equals decides.
      If Object.ReferenceEquals(x, Nothing) Then Return Object.ReferenceEquals(y, Nothing)
      Return x.Equals(y)
    End Operator
    Public Overloads Shared Operator <>(ByVal x As JointModel, ByVal y As JointModel) As Boolean
      ' Defined as the negation of =, so the two operators always agree.
      Return Not (x = y)
    End Operator
#End Region

  End Class

End Namespace
