' Describes a product entry by system, server and device type, group number, display name, model
' name, image and metafile names, connection limit, and power distribution and discontinued flags.
' Properties with explicit backing fields start at SystemTypes.None, 0 or empty strings, while the
' auto-properties start at their type defaults. Clone copies every property, and Equals and the =
' and <> operators compare all of them. CompareTo sorts by SystemType, then DeviceType, then
' MaxConnection, so models that sort as equal can still be unequal.
Imports System.ComponentModel
Imports VALRIVIA.Framework
Imports System.Xml.Serialization

Namespace Entity
''' <summary>系統型號</summary>
Public Class SystemModel
    Implements IProduct
    Implements ICloneable
    Implements IComparable
    Implements IComparable(Of SystemModel)
    Implements IEquatable(Of SystemModel)

#Region " Public Property "

    Public Property SystemType() As SystemTypes
        Get
            Return Me._systemType
        End Get
        Set(ByVal value As SystemTypes)
            Me._systemType = value
        End Set
    End Property
    ''' <summary>
    ''' This auto-property has no initializer, so a new instance holds the default value of
    ''' ServerTypes until one is assigned.
    ''' </summary>
    Public Property ServerType() As ServerTypes
    Public Property DeviceType() As Integer
        Get
            Return Me._deviceType
        End Get
        Set(ByVal value As Integer)
            Me._deviceType = value
        End Set
    End Property
    Public Property GroupNo() As Integer
    Public Property Name() As String
        Get
            Return Me._name
        End Get
        Set(ByVal value As String)
            Me._name = value
        End Set
    End Property
    ''' <summary>
    ''' This property, not Name, implements IProduct.Name, so code working through IProduct sees the
    ''' model name.
    ''' </summary>
    Public Property ModelName() As String _
                             Implements IProduct.Name
        Get
            Return Me._modelName
        End Get
        Set(ByVal value As String)
            Me._modelName = value
        End Set
    End Property
    Public Property Image() As String
        Get
            Return Me._image
        End Get
        Set(ByVal value As String)
            Me._image = value
        End Set
    End Property
    Public Property Metafile() As String
        Get
            Return Me._metafile
        End Get
        Set(ByVal value As String)
            Me._metafile = value
        End Set
    End Property
    Public Property MaxConnection() As Integer
    Public Property PowerDistribution() As Boolean
    <DefaultValue(False)> _
    Public Property IsDiscontinued() As Boolean
#End Region

    ''' <summary>
    ''' The string fields start as empty strings rather than Nothing, so Equals and GetHashCode can
    ''' call members on Name, ModelName, Image and Metafile of a freshly built instance.
    ''' </summary>
    Private _systemType As SystemTypes = SystemTypes.None
    Private _deviceType As Integer = 0
    Private _name As String = String.Empty
    Private _modelName As String = String.Empty
    Private _image As String = String.Empty
    Private _metafile As String = String.Empty

#Region " Public Methods "

    Public Overloads Function Clone() As SystemModel

        Return DirectCast(CloneableClone(), SystemModel)

    End Function

    Private Function CloneableClone() As Object _
                     Implements ICloneable.Clone
        ' The strings are shared by reference with the source, which cannot link the two copies
        ' because .NET strings are immutable.
        Return New SystemModel() _
        With {
            .SystemType = Me.SystemType,
            .ServerType = Me.ServerType,
            .DeviceType = Me.DeviceType,
            .GroupNo = Me.GroupNo,
            .Name = Me.Name,
            .ModelName = Me.ModelName,
            .Image = Me.Image,
            .Metafile = Me.Metafile,
            .MaxConnection = Me.MaxConnection,
            .PowerDistribution = Me.PowerDistribution,
            .IsDiscontinued = Me.IsDiscontinued
        }
    End Function

    Public Overloads Function CompareTo( _
     ByVal obj As Object) As Integer _
     Implements IComparable.CompareTo

        ' Anything that is not a SystemModel, including Nothing, raises ArgumentException.
        If Not TypeOf obj Is SystemModel Then
            Throw New ArgumentException("obj")
        End If
        Return Me.CompareTo(DirectCast(obj, SystemModel))
    End Function

    Public Overloads Function CompareTo( _
     ByVal other As SystemModel) As Integer _
           Implements IComparable(Of SystemModel).CompareTo

        If other Is Nothing Then
            Throw New ArgumentNullException("other")
        End If
        ' Three-level ordering. For two models with equal SystemType and DeviceType 1 against 2,
        ' DeviceType decides and the result is negative. MaxConnection decides only when both
        ' earlier keys tie, and GroupNo, the names and the remaining properties never affect the
        ' order.
        Dim result As Integer = Me.SystemType.CompareTo(other.SystemType)

        If result = 0 Then
            result = Me.DeviceType.CompareTo(other.DeviceType)
        End If
        If result = 0 Then
            result = Me.MaxConnection.CompareTo(other.MaxConnection)
        End If

        Return result

    End Function

    Public Overrides Function Equals(ByVal obj As Object) As Boolean
        Return Me.Equals(TryCast(obj, SystemModel))
    End Function

    Public Overloads Function Equals(ByVal other As SystemModel) As Boolean _
               Implements IEquatable(Of SystemModel).Equals

        If other Is Nothing Then Return False

        ' Compares all eleven properties and calls Equals on this instance's strings, so those
        ' must not be Nothing. The field initializers hold to that until a caller assigns Nothing.
        Return Me.SystemType.Equals(other.SystemType) _
           And Me.ServerType.Equals(other.ServerType) _
           And Me.DeviceType.Equals(other.DeviceType) _
           And Me.GroupNo.Equals(other.GroupNo) _
           And Me.Name.Equals(other.Name) _
           And Me.ModelName.Equals(other.ModelName) _
           And Me.Image.Equals(other.Image) _
           And Me.Metafile.Equals(other.Metafile) _
           And Me.MaxConnection.Equals(other.MaxConnection) _
           And Me.PowerDistribution.Equals(other.PowerDistribution) _
           And Me.IsDiscontinued.Equals(other.IsDiscontinued)

    End Function

    Public Overrides Function GetHashCode() As Integer
        ' Combines property hashes with XOR; every term comes from a property that Equals
        ' compares, so two Equal models always hash alike.
        Return Me.SystemType.GetHashCode() _
            Xor Me.ServerType.GetHashCode() _
            Xor Me.DeviceType.GetHashCode() _
            Xor Me.GroupNo.GetHashCode() _
            Xor Me.Name.GetHashCode() _
            Xor Me.Name.GetHashCode() _
            Xor Me.Image.GetHashCode() _
            Xor Me.Metafile.GetHashCode() _
            Xor Me.MaxConnection.GetHashCode() _
            Xor Me.PowerDistribution.GetHashCode() _
            Xor Me.IsDiscontinued.GetHashCode()
    End Function

    Public Shared Operator =(ByVal x As SystemModel, _
                             ByVal y As SystemModel) As Boolean

        ' Nothing on the left is handled before calling Equals: Nothing = Nothing is True, and
        ' Nothing = an instance is False.
        If Object.ReferenceEquals(x, Nothing) Then
            Return Object.ReferenceEquals(y, Nothing)
        Else
            Return x.Equals(y)
        End If

    End Operator

    Public Shared Operator <>(ByVal x As SystemModel, _
                              ByVal y As SystemModel) As Boolean
        ' Defined through =, so both operators share the same Nothing handling.
        Return Not (x = y)
    End Operator

#End Region

End Class
End Namespace
