' Describes one remote controller product: its number, name, wireless flag, image and metafile
' name lists, priority, connection limit, a regular-expression series filter, and thermostat and
' discontinued flags. CanConnectTo matches an indoor unit's Name against SeriesFilter, and an
' empty filter accepts every unit. Clone copies both lists into new lists. Equals and the = and <>
' operators compare every property, including list contents in order. CompareTo orders controllers
' by No alone, so sorting and equality use different criteria.
Imports System.Xml.Serialization
Imports VALRIVIA.Framework
Imports System.Text.RegularExpressions
Imports System.ComponentModel

Namespace Entity

Public Class RemoteController
    Implements IProduct
    Implements ICloneable
    Implements IComparable
    Implements IComparable(Of RemoteController)
    Implements IEquatable(Of RemoteController)

#Region " Private Property "

    Private _no As Integer
    Private _name As String = String.Empty
    Private _wireless As Boolean = False
    ''' <summary>
    ''' Both lists are created once and only exposed read-only, so callers and XmlSerializer fill
    ''' them in place rather than replacing them.
    ''' </summary>
    Private _images As New List(Of String)
    Private _metafiles As New List(Of String)
    Private _Priority As Integer
    Private _MaxConnection As Integer
    Private _SeriesFilter As String
    Private _IsThermostatInterface As Boolean
    Private _CanUseWithThermostat As Boolean
    Private _IsDiscontinued As Boolean

#End Region

#Region " Public Property "

    <XmlAttribute()> _
    Public Property No() As Integer
        Get
            Return Me._no
        End Get
        Set(ByVal Value As Integer)
            Me._no = Value
        End Set
    End Property

    Public Shadows Property Name() As String _
           Implements IProduct.Name
        Get
            Return Me._name
        End Get
        Set(ByVal Value As String)
            Me._name = Value
        End Set
    End Property

    Public Property Wireless() As Boolean
        Get
            Return Me._wireless
        End Get
        Set(ByVal Value As Boolean)
            Me._wireless = Value
        End Set
    End Property

    ''' <summary>
    ''' Items of both lists are written as elements named Image inside an element named after the
    ''' property.
    ''' </summary>
    <XmlArrayItem("Image", GetType(String))> _
    Public ReadOnly Property Images() As List(Of String)
        Get
            Return Me._images
        End Get
    End Property

    <XmlArrayItem("Image", GetType(String))> _
    Public ReadOnly Property Metafiles() As List(Of String)
        Get
            Return Me._metafiles
        End Get
    End Property

    <DefaultValue(0)> _
    Public Property Priority() As Integer
        Get
            Return Me._Priority
        End Get
        Set(ByVal Value As Integer)
            Me._Priority = Value
        End Set
    End Property

    ''' <summary>
    ''' This DefaultValue of 2 matches the constructor's assignment, so an XML document that omits
    ''' the value still yields 2 after deserialization.
    ''' </summary>
    <DefaultValue(2)> _
    Public Property MaxConnection() As Integer
        Get
            Return Me._MaxConnection
        End Get
        Set(ByVal Value As Integer)
            Me._MaxConnection = Value
        End Set
    End Property

    ''' <summary>
    ''' Holds a regular-expression pattern. Empty or Nothing means no restriction; see CanConnectTo.
    ''' </summary>
    <DefaultValue("")> _
    Public Property SeriesFilter() As String
        Get
            Return Me._SeriesFilter
        End Get
        Set(ByVal Value As String)
            Me._SeriesFilter = Value
        End Set
    End Property

    <DefaultValue(False)> _
    Public Property IsThermostatInterface() As Boolean
        Get
            Return Me._IsThermostatInterface
        End Get
        Set(ByVal Value As Boolean)
            Me._IsThermostatInterface = Value
        End Set
    End Property

    <DefaultValue(False)> _
    Public Property CanUseWithThermostat() As Boolean
        Get
            Return Me._CanUseWithThermostat
        End Get
        Set(ByVal Value As Boolean)
            Me._CanUseWithThermostat = Value
        End Set
    End Property

    <DefaultValue(False)> _
    Public Property IsDiscontinued() As Boolean
        Get
            Return Me._IsDiscontinued
        End Get
        Set(ByVal Value As Boolean)
            Me._IsDiscontinued = Value
        End Set
    End Property

#End Region

#Region " Constructors "

    ''' <summary>
    ''' Sets SeriesFilter to an empty string rather than leaving it Nothing, and MaxConnection to 2,
    ''' matching their DefaultValue attributes.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        Me.SeriesFilter = ""
        Me.MaxConnection = 2
    End Sub

#End Region

#Region " Public Methods "

    ''' <summary>
    ''' Returns False when there is no indoor unit and True when no filter is set. Otherwise the
    ''' pattern may match anywhere in indoor.Name unless it is anchored: a filter of "^AB" accepts
    ''' "AB-200" and rejects "XAB".
    ''' </summary>
    Public Function CanConnectTo(ByVal indoor As IndoorCapacity) As Boolean
        If indoor Is Nothing Then Return False
        If String.IsNullOrEmpty(Me.SeriesFilter) Then Return True
        ' The static IsMatch caches the patterns it builds. With RegexOptions.Compiled, the first
        ' use of a pattern is slower but repeated checks are faster.
        Return Regex.IsMatch(indoor.Name, Me.SeriesFilter, RegexOptions.Compiled Or RegexOptions.CultureInvariant)
    End Function

    Public Overloads Function Clone() As RemoteController
        Return DirectCast(CloneableClone(), RemoteController)
    End Function

    Private Function CloneableClone() As Object _
             Implements ICloneable.Clone
        ' Images and Metafiles get new lists holding the same strings, so adding to a clone's list
        ' leaves the original's list unchanged.
        Dim result As New RemoteController()
        With result
            .No = Me.No
            .Name = Me.Name
            .Wireless = Me.Wireless
            For Each s As String In Me.Images
                .Images.Add(s)
            Next
            For Each s As String In Me.Metafiles
                .Metafiles.Add(s)
            Next
            .Priority = Me.Priority
            .MaxConnection = Me.MaxConnection
            .SeriesFilter = Me.SeriesFilter
            .IsThermostatInterface = Me.IsThermostatInterface
            .CanUseWithThermostat = Me.CanUseWithThermostat
            .IsDiscontinued = Me.IsDiscontinued
        End With
        Return result
    End Function

    Public Overloads Function CompareTo _
     (ByVal obj As Object) As Integer _
     Implements IComparable.CompareTo

        ' Anything that is not a RemoteController, including Nothing, raises ArgumentException
        ' rather than sorting to one end.
        If Not TypeOf obj Is RemoteController Then
            Throw New ArgumentException("obj")
        End If
        Return Me.CompareTo(DirectCast(obj, RemoteController))

    End Function

    Public Overloads Function CompareTo _
     (ByVal other As RemoteController) As Integer _
     Implements IComparable(Of RemoteController).CompareTo

        If other Is Nothing Then
            Throw New ArgumentNullException("other")
        End If
        ' Orders by No only, so controllers with the same No but different names compare as 0. For
        ' example, No 5 against No 3 gives 2, a positive result that places this one after the
        ' other.
        Return Me.No - other.No

    End Function

    Public Overrides Function Equals(ByVal obj As Object) As Boolean
        ' The type test comes first, so Nothing and other types return False before any cast.
        If Not TypeOf obj Is RemoteController Then
            Return False
        End If

        Return Me.Equals(DirectCast(obj, RemoteController))
    End Function

    Public Overloads Function Equals _
     (ByVal other As RemoteController) As Boolean _
     Implements IEquatable(Of RemoteController).Equals

        If other Is Nothing Then
            Return False
        End If

        ' SequenceEqual compares list items in order, so the same images in a different order make
        ' two controllers unequal. SeriesFilter goes through the shared String.Equals, which
        ' accepts Nothing on either side.
        Return Me.No.Equals(other.No) And _
               Me.Name.Equals(other.Name) And _
               Me.Wireless.Equals(other.Wireless) And _
               Me.Images.SequenceEqual(other.Images) And _
               Me.Metafiles.SequenceEqual(other.Metafiles) And _
               Me.Priority.Equals(other.Priority) And _
               Me.MaxConnection.Equals(other.MaxConnection) And _
               String.Equals(Me.SeriesFilter, other.SeriesFilter) And _
               Me.IsThermostatInterface.Equals(other.IsThermostatInterface) And _
               Me.CanUseWithThermostat.Equals(other.CanUseWithThermostat) And _
               Me.IsDiscontinued.Equals(other.IsDiscontinued)
    End Function

    Public Overrides Function GetHashCode() As Integer
        ' The lists contribute only their Count, so Equal controllers, whose items match in order,
        ' always share a hash. A Nothing SeriesFilter contributes 0.
        Return Me.No.GetHashCode() Xor _
               Me.Name.GetHashCode() Xor _
               Me.Wireless.GetHashCode() Xor _
               Me.Images.Count.GetHashCode Xor _
               Me.Metafiles.Count.GetHashCode Xor _
               Me.Priority.GetHashCode() Xor _
               Me.MaxConnection.GetHashCode() Xor _
               If(Me.SeriesFilter Is Nothing, 0, Me.SeriesFilter.GetHashCode()) Xor _
               Me.IsThermostatInterface.GetHashCode() Xor _
               Me.CanUseWithThermostat.GetHashCode() Xor _
               Me.IsDiscontinued.GetHashCode()
    End Function

    Public Shared Operator =(ByVal x As RemoteController, ByVal y As RemoteController) As Boolean
        ' Handles Nothing on the left before calling Equals, so Nothing = Nothing is True and
        ' Nothing = an instance is False. A Nothing right side reaches Equals, which returns
        ' False.
        If Object.ReferenceEquals(x, Nothing) Then
            Return Object.ReferenceEquals(y, Nothing)
        Else
            Return x.Equals(y)
        End If
    End Operator

    Public Shared Operator <>(ByVal x As RemoteController, ByVal y As RemoteController) As Boolean
        ' Defined through =, so both operators treat Nothing the same way.
        Return Not (x = y)
    End Operator

#End Region

End Class

End Namespace
