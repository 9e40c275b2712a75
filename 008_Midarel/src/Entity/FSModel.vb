' Defines FS model records and a typed collection of them for the equipment catalogue. The
' collection's ICloneable.Clone builds a new collection and clones each item into it, so the copy
' shares no FSModel instances. Each FSModel orders by No alone, the order a keyed binary search
' over the collection relies on. Equality and the = and <> operators compare all ten stored
' fields. No and UnitType are written as XML attributes, and DefaultValue marks let the serializer
' omit default Branch, Image, Metafile and HasLongPipe values.
Imports VALRIVIA.Framework.Collections

Namespace Entity
    ''' <summary>
    ''' フィルタモデルコレクション
    ''' </summary>
    Public Class FSModelCollection
        Inherits GenericCollection(Of FSModel)
        Implements ICloneable

        Public Sub New()
            MyBase.New()
        End Sub
        Public Sub New(ByVal capacity As Integer)
            MyBase.New(capacity)
        End Sub
        Public Sub New(ByVal collection As IEnumerable(Of FSModel))
            MyBase.New(collection)
        End Sub

        Public Shadows Function Clone() As FSModelCollection
            Return DirectCast(Me.CloneableClone(), FSModelCollection)
        End Function
        ''' <summary>
        ''' Clones each item rather than copying references, so editing an FSModel in the copy
        ''' leaves the source item unchanged; item order is kept.
        ''' </summary>
        Private Function ICloneable_Clone() As Object Implements ICloneable.Clone
            Dim result As New FSModelCollection()

            For Each item As FSModel In Me
                result.Add(item.Clone())
            Next

            Return result
        End Function
    End Class

    ''' <summary>
    ''' フィルタモデル
    ''' </summary>
    Public Class FSModel
        Implements ICloneable, IComparable, IComparable(Of FSModel), IEquatable(Of FSModel), IProduct

        Private _no As Integer
        Private _unitType As Integer
        Private _name As String = String.Empty
        Private _maxConnect As Integer
        Private _minHorsePower As Double
        Private _maxHorsePower As Double
        Private _image As String = String.Empty
        Private _metafile As String = String.Empty
        Private _Branch As Integer

        ''' <summary>
        ''' False also matches the DefaultValue declared on HasLongPipe, so a new instance
        ''' serializes without that element.
        ''' </summary>
        Private _HasLongPipe As Boolean = False

#Region "Property"

        ''' <summary>
        ''' Written as an XML attribute rather than a child element, like UnitType below.
        ''' </summary>
        <System.Xml.Serialization.XmlAttribute()> _
        Public Property No() As Integer
            Get
                Return _no
            End Get
            Set(ByVal value As Integer)
                _no = value
            End Set
        End Property
        <System.Xml.Serialization.XmlAttribute()> _
        Public Property UnitType() As Integer
            Get
                Return Me._unitType
            End Get
            Set(ByVal value As Integer)
                Me._unitType = value
            End Set
        End Property
        Public Property Name() As String Implements IProduct.Name
            Get
                Return Me._name
            End Get
            Set(ByVal Value As String)
                Me._name = Value
            End Set
        End Property

        <System.ComponentModel.DefaultValue(0)> _
       Public Property Branch() As Integer
            Get
                Return Me._Branch
            End Get
            Set(ByVal value As Integer)
                Me._Branch = value
            End Set
        End Property

        ''' <summary>
        ''' Inclusive upper bound on connections: the range lookup accepts a row when MaxConnect is
        ''' at least the requested count.
        ''' </summary>
        Public Property MaxConnect() As Integer

            Get
                Return Me._maxConnect
            End Get
            Set(ByVal value As Integer)
                Me._maxConnect = value
            End Set
        End Property

        ''' <summary>
        ''' Lower bound of a half-open horse-power range; MaxHorsePower itself falls outside the
        ''' range.
        ''' </summary>
        Public Property MinHorsePower() As Double
            Get
                Return Me._minHorsePower
            End Get
            Set(ByVal value As Double)
                Me._minHorsePower = value
            End Set
        End Property

        Public Property MaxHorsePower() As Double
            Get
                Return Me._maxHorsePower
            End Get
            Set(ByVal value As Double)
                Me._maxHorsePower = value
            End Set
        End Property

        <System.ComponentModel.DefaultValue("")>
        Public Property Image() As String
            Get
                Return _image
            End Get
            Set(ByVal value As String)
                Me._image = value
            End Set
        End Property

        <System.ComponentModel.DefaultValue("")>
        Public Property Metafile() As String
            Get
                Return _metafile
            End Get
            Set(ByVal value As String)
                _metafile = value
            End Set
        End Property

        <System.ComponentModel.DefaultValue(False)> _
        Public Property HasLongPipe() As Boolean
            Get
                Return Me._HasLongPipe
            End Get
            Set(ByVal value As Boolean)
                Me._HasLongPipe = value
            End Set
        End Property

#End Region


#Region "インタフェース実装"
        ''' <summary>
        ''' オブジェクトを複製します.
        ''' </summary>
        Public Shadows Function Clone() As FSModel
            Return DirectCast(Me.ICloneable_Clone(), FSModel)
        End Function
        ''' <summary>
        ''' Copies all ten properties into a new instance. Strings are immutable, so sharing them
        ''' keeps the clone independent.
        ''' </summary>
        Private Function ICloneable_Clone() As Object Implements ICloneable.Clone
            Return New FSModel() With {.No = Me.No, .UnitType = Me.UnitType, .Name = Me.Name, _
                                       .Branch = Me.Branch, _
                                       .MaxConnect = Me.MaxConnect, _
                                       .MinHorsePower = Me.MinHorsePower, _
                                       .MaxHorsePower = Me.MaxHorsePower, _
                                       .Image = Me.Image, _
                                       .Metafile = Me.Metafile, _
                                       .HasLongPipe = Me.HasLongPipe}
        End Function

        ''' <summary>
        ''' 並び替え
        ''' </summary>
        Public Overloads Function CompareTo(ByVal obj As Object) As Integer Implements IComparable.CompareTo
            ' Nothing fails the TypeOf test too and raises ArgumentException.
            If Not TypeOf obj Is FSModel Then
                Throw New ArgumentException("obj")
            End If

            Return CompareTo(DirectCast(obj, FSModel))
        End Function

        Public Overloads Function CompareTo(ByVal other As FSModel) As Integer Implements IComparable(Of FSModel).CompareTo
            If other Is Nothing Then
                Throw New ArgumentNullException("other")
            End If

            ' The sign of the No difference gives the order: No 3 against No 7 yields -4, so 3
            ' sorts first. Other fields are ignored here, so records that rank equal can still
            ' differ under Equals.
            Return Me.No - other.No
        End Function

        Public Overrides Function Equals(ByVal obj As Object) As Boolean
            ' Any object that is not an FSModel, including Nothing, is unequal.
            If TypeOf obj Is FSModel = False Then
                Return False
            End If
            Return Me.Equals(DirectCast(obj, FSModel))
        End Function
        Public Overloads Function Equals(ByVal other As FSModel) As Boolean Implements IEquatable(Of FSModel).Equals
            If other Is Nothing Then
                Return False
            End If
            ' Every field must match. Two records with the same No but different Names are
            ' unequal, even though CompareTo ranks them as equal.
            Return Me.No.Equals(other.No) And Me.UnitType.Equals(other.UnitType) And _
                   Me.Name.Equals(other.Name) And Me.Branch.Equals(other.Branch) And _
                   Me.MaxConnect.Equals(other.MaxConnect) And _
                   Me.MinHorsePower.Equals(other.MinHorsePower) And _
                   Me.MaxHorsePower.Equals(other.MaxHorsePower) And _
                   Me.Image.Equals(other.Image) And _
                   Me.Metafile.Equals(other.Metafile) And _
                   Me.HasLongPipe.Equals(other.HasLongPipe)
        End Function
        Public Overrides Function GetHashCode() As Integer
            ' Built from the same fields Equals compares, so records that are equal produce equal
            ' hash codes.
            Return Me.No.GetHashCode() And Me.UnitType.GetHashCode() And _
                   Me.Name.GetHashCode() And Me.Branch.GetHashCode() And _
                   Me.MaxConnect.GetHashCode() And _
                   Me.MinHorsePower.GetHashCode() And _
                   Me.MaxHorsePower.GetHashCode() And _
                   Me.Image.GetHashCode() And _
                   Me.Metafile.GetHashCode() And _
                   Me.HasLongPipe.GetHashCode()
        End Function
        Public Shared Operator =(ByVal x As FSModel, ByVal y As FSModel) As Boolean
            ' ReferenceEquals avoids re-entering this operator. Nothing equals only Nothing;
            ' otherwise the field-by-field Equals decides.
            If Object.ReferenceEquals(x, Nothing) Then
                Return Object.ReferenceEquals(y, Nothing)
            Else
                Return x.Equals(y)
            End If
        End Operator
        Public Shared Operator <>(ByVal x As FSModel, ByVal y As FSModel) As Boolean
            Return Not (x = y)
        End Operator
#End Region
    End Class
End Namespace
