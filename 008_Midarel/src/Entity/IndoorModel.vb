' Describes one indoor unit model: its number, names, option flags, image and drawing references,
' and three owned collections of capacity entries, remote controllers and humidifiers.
' GetFreeCapacityNo reads the numbers already used in Capacity to choose a number for a new entry
' of a given kind, using the lower and upper limits from AbstractCapacity. Clone copies the scalar
' fields and fills the clone's collections from each collection's own Clone. Equals compares
' everything, including collection contents in order, and ordering uses No alone.
Namespace Entity
  ''' <summary>
  ''' 室内機種
  ''' </summary>
  ''' <remarks></remarks>
  Public Class IndoorModel
      Implements ICloneable, IComparable(Of IndoorModel), IComparable, IEquatable(Of IndoorModel)

#Region " Constructor "
    Public Sub New()

    End Sub
#End Region

#Region " No "
    Dim _no As Integer
    ''' <summary>
    ''' 機種No
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Xml.Serialization.XmlAttribute()> _
    Property No() As Integer
      Get
        Return _no
      End Get
      Set(ByVal value As Integer)
        _no = value
      End Set
    End Property
#End Region

#Region " Name "
    Dim _name As String = String.Empty
    ''' <summary>
    ''' 製品名
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property Name() As String
      Get
        Return _name
      End Get
      Set(ByVal value As String)
        _name = value
      End Set
    End Property

    Dim _shortName As String = String.Empty
    ''' <summary>
    ''' 省略名
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property ShortName() As String
      Get
        Return _shortName
      End Get
      Set(ByVal value As String)
        _shortName = value
      End Set
    End Property
#End Region

#Region " Options "
    ''' <summary>
    ''' Bit flags. The three properties below each test for one flag.
    ''' </summary>
    Dim _options As ModelOptions
    ''' <summary>
    ''' オプション
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property Options() As ModelOptions
      Get
        Return _options
      End Get
      Set(ByVal value As ModelOptions)
        _options = value
      End Set
    End Property

    ''' <summary>
    ''' True only when every bit of ModelOptions.Pmv is set in Options. The heater and duct checks
    ''' below follow the same rule with their own flag.
    ''' </summary>
    ReadOnly Property IsConnectablePmv() As Boolean
      Get
        Return ((_options And ModelOptions.Pmv) = ModelOptions.Pmv)
      End Get
    End Property

    ReadOnly Property IsConnectableHeater() As Boolean
      Get
        Return ((_options And ModelOptions.Heater) = ModelOptions.Heater)
      End Get
    End Property

    ReadOnly Property IsDuctType() As Boolean
      Get
        Return ((_options And ModelOptions.Duct) = ModelOptions.Duct)
      End Get
    End Property
#End Region

#Region " Image "
    Dim _image As String = String.Empty
    ''' <summary>
    ''' イメージファイル
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property Image() As String
      Get
        Return _image
      End Get
      Set(ByVal value As String)
        _image = value
      End Set
    End Property
#End Region

#Region " Metafile "
    Dim _metafile As String = String.Empty
    ''' <summary>
    ''' メタファイル
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property Metafile() As String
      Get
        Return _metafile
      End Get
      Set(ByVal value As String)
        _metafile = value
      End Set
    End Property
#End Region

#Region " Capacity, Remote, Humudifiers "
    ''' <summary>
    ''' These collections are read-only properties owned by the model. The serializer and Clone fill
    ''' these instances rather than replacing them.
    ''' </summary>
    Dim _capacity As New IndoorCapacityCollection()
    ''' <summary>
    ''' 馬力別電源仕様コレクション
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Xml.Serialization.XmlArrayItem(GetType(IndoorCapacity))> _
    Public ReadOnly Property Capacity() As IndoorCapacityCollection
      Get
        Return _capacity
      End Get
    End Property

    Dim _remote As New RemoteControllerCollection()
    ''' <summary>
    ''' リモコンコントローラーコレクション
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Xml.Serialization.XmlArrayItem("RemoteControl", GetType(RemoteController))> _
    Public ReadOnly Property Remote() As RemoteControllerCollection
      Get
        Return _remote
      End Get
    End Property

    Dim _humidifiers As New HumidifierCollection()
    ''' <summary>
    ''' 加湿器コレクション
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Xml.Serialization.XmlArrayItem("Humidifier", GetType(HumidifierEntity))> _
    Public ReadOnly Property Humidifiers() As HumidifierCollection
      Get
        Return _humidifiers
      End Get
    End Property
#End Region

#Region " Location Functions "
    ''' <summary>
    ''' Chooses a number for a new capacity entry of the given kind. Normally this is one past the
    ''' highest No used up to the kind's upper limit. Otherwise it is the first gap from the lower
    ''' limit upward, or -1 when every number in the range is taken.
    ''' </summary>
    Public Function GetFreeCapacityNo(ByVal type As ModelCapacityType) As System.Int32
      Dim range As Int32 = AbstractCapacity.GetLowerLimitNo(type)
      ' 使用不可上限
      Dim limit As Int32 = AbstractCapacity.GetUpperLimitNo(type)
      ' 開始仕様No.の検索(Standard or User毎の最後No+1)
      Dim begining As Int32 = range - 1
      ' Nos above the upper limit are ignored, and Nos below the lower limit never lift begining
      ' past its start of range-1. For example, with limits 1 and 99 and Nos 1, 2, 5 and 150,
      ' begining ends at 5.
      Me.Capacity.ForEach( _
        Sub(x) If x.No <= limit Then begining = Math.Max(begining, x.No) _
      )
      ' Below the limit, begining+1 cannot be in use, or it would have become begining. So 5 gives
      ' 6, and 98 gives 99, the limit itself.
      If begining < limit Then
        Return begining + 1
      End If
      ' Reached when no number above the highest used one remains. It scans the whole range for
      ' the first unused No; with limits 1 and 99 and Nos 1 and 99, it returns 2.
      For i As Int32 = range To limit
        ' The loop variable is copied into a local for the lambda to capture.
        Dim _i As Int32 = i
        If Me.Capacity.FindIndex( _
          Function(x) x.No = _i _
        ) <= -1 Then
          Return _i
        End If
      Next
      ' Every number from the lower to the upper limit is already in use.
      Return -1
    End Function
#End Region

#Region " Interface "
    Public Function Clone() As IndoorModel
      Return DirectCast(Me.CloneableClone, IndoorModel)
    End Function
    Private Overloads Function CloneableClone() As Object Implements ICloneable.Clone
      Dim clone As New IndoorModel() With _
      {
        .No = Me.No, _
        .Name = Me.Name, _
        .ShortName = Me.ShortName, _
        .Options = Me.Options, _
        .Image = Me.Image, _
        .Metafile = Me.Metafile _
      }
      ' Each collection's Clone result is added to the clone's own, initially empty, collection.
      ' For Capacity that means element-wise IndoorCapacity copies.
      clone.Capacity.AddRange(Me.Capacity.Clone)
      clone.Remote.AddRange(Me.Remote.Clone)
      clone.Humidifiers.AddRange(Me.Humidifiers.Clone)
      Return clone
    End Function

    Public Overloads Function CompareTo(ByVal obj As Object) As Int32 Implements IComparable.CompareTo
      If Not TypeOf obj Is IndoorModel Then
        ' Nothing fails the TypeOf test as well and raises ArgumentException.
        Throw New ArgumentException("obj")
      End If
      Return CompareTo(DirectCast(obj, IndoorModel))
    End Function
    Public Overloads Function CompareTo(ByVal other As IndoorModel) As Int32 Implements IComparable(Of IndoorModel).CompareTo
      If other Is Nothing Then
        Throw New ArgumentNullException("other")
      End If
      ' Orders by No alone, independent of what Equals compares.
      Return Me.No.CompareTo(other.No)
    End Function

    Public Overrides Function Equals(ByVal obj As Object) As Boolean
      If Not TypeOf obj Is IndoorModel Then
        Return False
      End If
      Return Equals(DirectCast(obj, IndoorModel))
    End Function
    ''' <summary>
    ''' Compares every property, including the three collections element by element and in order.
    ''' Capacity elements are compared with IndoorCapacity's Equals.
    ''' </summary>
    Public Overloads Function Equals(ByVal other As IndoorModel) As Boolean Implements IEquatable(Of IndoorModel).Equals
      If other Is Nothing Then
        Return False
      End If
      Return ( _
        Me.No.Equals(other.No) And _
        Me.Name.Equals(other.Name) And _
        Me.ShortName.Equals(other.ShortName) And _
        Me.Options.Equals(other.Options) And _
        Me.Image.Equals(other.Image) And _
        Me.Metafile.Equals(other.Metafile) And _
        Me.Capacity.SequenceEqual(other.Capacity) And _
        Me.Remote.SequenceEqual(other.Remote) And _
        Me.Humidifiers.SequenceEqual(other.Humidifiers) _
      )
    End Function

    ''' <summary>
    ''' Uses only the collection counts. Equal models still hash alike, because equal sequences have
    ''' equal lengths.
    ''' </summary>
    Public Overrides Function GetHashCode() As Int32
      Return ( _
        Me.No.GetHashCode Xor _
        Me.Name.GetHashCode Xor _
        Me.ShortName.GetHashCode Xor _
        Me.Options.GetHashCode Xor _
        Me.Image.GetHashCode Xor _
        Me.Metafile.GetHashCode Xor _
        Me.Capacity.Count.GetHashCode Xor _
        Me.Remote.Count.GetHashCode Xor _
        Me.Humidifiers.Count.GetHashCode _
      )
    End Function

    Public Overloads Shared Operator =(ByVal x As IndoorModel, ByVal y As IndoorModel) As Boolean
      ' Both Nothing is equal and one Nothing is not; otherwise value equality through Equals
      ' decides.
      If Object.ReferenceEquals(x, Nothing) Then Return Object.ReferenceEquals(y, Nothing)
      Return x.Equals(y)
    End Operator
    Public Overloads Shared Operator <>(ByVal x As IndoorModel, ByVal y As IndoorModel) As Boolean
      Return Not (x = y)
    End Operator
#End Region

  End Class

End Namespace
