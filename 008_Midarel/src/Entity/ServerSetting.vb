' Describes one server: its number, names, network address settings, proxy, DNS, options and four
' arrays of relay interfaces for TCS-NET, digital I/O, pulse and built-in I/O. The constructor
' sizes those arrays from the system type and fills them, and BuiltInIOInterfaceClear resets the
' single built-in interface. Clone rebuilds a default instance, then replaces or overwrites its
' arrays with cloned interfaces and adds cloned options. Sorting compares MasterName, which is not
' serialized, rather than No.
Imports System.Xml.Serialization

Namespace Entity
    Public Class ServerSetting
        Implements IComparable
        Implements ICloneable

#Region " Public Property "

        Private _no As Integer

        ''' <summary>
        ''' No, Name and the address strings are written as XML attributes. The interface arrays and
        ''' counts have no such attribute, so they are written as elements.
        ''' </summary>
        <XmlAttribute()> _
        Public Property No() As Integer
            Get
                Return _no
            End Get
            Set(ByVal Value As Integer)
                _no = Value
            End Set
        End Property

        Private _masterName As String = String.Empty

        ''' <summary>
        ''' Excluded from XML, yet copied by Clone and used by CompareTo, so after deserialization
        ''' it stays empty until it is set.
        ''' </summary>
        <XmlIgnore()> _
        Public Property MasterName() As String
            Get
                Return _masterName
            End Get
            Set(ByVal value As String)
                _masterName = value
            End Set
        End Property

        Private _name As String = String.Empty

        <XmlAttribute()> _
        Public Property Name() As String
            Get
                Return _name
            End Get
            Set(ByVal Value As String)
                _name = Value
            End Set
        End Property

        Private _AddressSettingType As SettingMethodType = SettingMethodType.Manual
        ''' <summary>
        ''' Serialized under the attribute name SettingType rather than the property name.
        ''' </summary>
        <XmlAttribute("SettingType"), System.ComponentModel.DefaultValue(0)> _
        Public Property AddressSettingType() As SettingMethodType
            Get
                Return Me._AddressSettingType
            End Get
            Set(ByVal value As SettingMethodType)
                Me._AddressSettingType = value
            End Set
        End Property

        Private _ipAddress As String = String.Empty

        <XmlAttribute()> _
        Public Property IPAddress() As String
            Get
                Return _ipAddress
            End Get
            Set(ByVal Value As String)
                _ipAddress = Value
            End Set
        End Property

        Private _subnetMask As String = String.Empty

        <XmlAttribute()> _
        Public Property SubnetMask() As String
            Get
                Return _subnetMask
            End Get
            Set(ByVal Value As String)
                _subnetMask = Value
            End Set
        End Property

        Private _defaultGateway As String = String.Empty

        <XmlAttribute()> _
        Public Property DefaultGateway() As String
            Get
                Return _defaultGateway
            End Get
            Set(ByVal Value As String)
                _defaultGateway = Value
            End Set
        End Property

        ''' <summary>
        ''' Get the TCS-NET Interface setting value.
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Private _tcsNetInterface As RelayInterface()

        Public Property TcsNetInterface() As RelayInterface()
            Get
                Return _tcsNetInterface
            End Get
            Set(ByVal Value As RelayInterface())
                _tcsNetInterface = Value
            End Set
        End Property

        ''' <summary>
        ''' Stored separately from the TCS-NET array length. Nothing in this class keeps the two in
        ''' step, and it starts at 0 even though the array is not empty.
        ''' </summary>
        Private _tcsNetCount As Integer = 0

        Public Property TcsNetCount() As Integer
            Get
                Return _tcsNetCount
            End Get
            Set(ByVal Value As Integer)
                _tcsNetCount = Value
            End Set
        End Property

        ''' <summary>
        ''' Get the Digital-IO Interface setting value.
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Private _digitalIOInterface As RelayInterface()

        Public Property DigitalIOInterface() As RelayInterface()
            Get
                Return _digitalIOInterface
            End Get
            Set(ByVal Value As RelayInterface())
                _digitalIOInterface = Value
            End Set
        End Property

        ''' <summary>
        ''' Like TcsNetCount, this is independent of the digital I/O array length.
        ''' </summary>
        Private _digitalIOCount As Integer = 0

        Public Property DigitalIOCount() As Integer
            Get
                Return Me._digitalIOCount
            End Get
            Set(ByVal Value As Integer)
                Me._digitalIOCount = Value
            End Set

        End Property
        ''' <summary>
        ''' Get the Pulse Interface setting value.
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Private _pulseInterface As RelayInterface()

        Public Property PulseInterface() As RelayInterface()
            Get
                Return _pulseInterface
            End Get
            Set(ByVal Value As RelayInterface())
                _pulseInterface = Value
            End Set
        End Property

        ''' <summary>
        ''' This is also independent of the pulse array length.
        ''' </summary>
        Private _pulseCount As Integer = 0

        Public Property PulseCount() As Integer
            Get
                Return Me._pulseCount
            End Get
            Set(ByVal Value As Integer)
                Me._pulseCount = Value
            End Set

        End Property

        ''' <summary>
        ''' Get the Built-In IO Interface setting value.
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Private _builtInIOInterface As RelayInterface()

        Public Property BuiltInIOInterface() As RelayInterface()
            Get
                Return _builtInIOInterface
            End Get
            Set(ByVal value As RelayInterface())
                _builtInIOInterface = value
            End Set
        End Property

        Private _Proxy As String = String.Empty
        <System.ComponentModel.DefaultValue("")> _
        Public Property Proxy() As String
            Get
                Return Me._Proxy
            End Get
            Set(ByVal value As String)
                Me._Proxy = value
            End Set
        End Property

        Private _Dns As String = String.Empty
        <System.ComponentModel.DefaultValue("")> _
        Public Property Dns() As String
            Get
                Return Me._Dns
            End Get
            Set(ByVal value As String)
                Me._Dns = value
            End Set
        End Property

        ''' <summary>
        ''' Created here and exposed read-only, so the collection is filled through Add, as Clone
        ''' does, instead of being replaced.
        ''' </summary>
        Private _options As New KeyValueCollection

        <XmlArray("Options"), XmlArrayItem("Option", GetType(KeyValueEntity))> _
        Public ReadOnly Property Options() As KeyValueCollection
            Get
                Return Me._options
            End Get
        End Property

#End Region
#Region " Constructors "

        ''' <summary>
        ''' Initializes a new instance of the ServerSettingEntity class.
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub New()
            ' The parameterless chain ends in New(0, SystemTypes.WebBased), so a default instance
            ' gets whatever sizes that type selects.
            Me.New(0)
        End Sub

        ''' <summary>
        ''' Initializes a new instance of the ServerSettingEntity class.
        ''' </summary>
        ''' <param name="no">Server No.</param>
        ''' <remarks></remarks>
        Public Sub New(ByVal no As Integer)
            Me.New(no, SystemTypes.WebBased)
        End Sub

        ''' <summary>
        ''' Initializes a new instance of the ServerSettingEntity class.
        ''' </summary>
        ''' <param name="no">Server No.</param>
        ''' <param name="type"></param>
        ''' <remarks></remarks>
        Public Sub New(ByVal no As Integer, ByVal type As SystemTypes)
            MyBase.New()

            Me._no = no

            ' Positive logic is the default. Only Case Else switches to Negative, which then
            ' applies to the digital I/O and pulse channels.
            Dim logic As SignalLogics = SignalLogics.Positive
            ' Array declarations give upper bounds, so each size is one more than written. For
            ' example, TouchScreen0Series and TouchScreen1Series get 12 TCS-NET, 8 digital I/O and
            ' 8 pulse interfaces, and every type gets exactly 1 built-in interface.
            Select Case type
                Case SystemTypes.TouchScreen0Series, SystemTypes.TouchScreen1Series
                    Me._tcsNetInterface = New RelayInterface(11) {}
                    Me._digitalIOInterface = New RelayInterface(7) {}
                    Me._pulseInterface = New RelayInterface(7) {}
                    Me._builtInIOInterface = New RelayInterface(0) {}

                Case SystemTypes.TouchScreen128
                    Me._tcsNetInterface = New RelayInterface(1) {}
                    Me._digitalIOInterface = New RelayInterface(7) {}
                    Me._pulseInterface = New RelayInterface(7) {}
                    Me._builtInIOInterface = New RelayInterface(0) {}

                Case SystemTypes.Compliant _
                    , SystemTypes.Compliant0Series _
                    , SystemTypes.Compliant1Series _
                    , SystemTypes.Seemas _
                    , SystemTypes.SeemasII
                    ' The Compliant and Seemas group gets 2 TCS-NET, 4 digital I/O and 4 pulse
                    ' interfaces. These are the only types given a default IP address; the others
                    ' keep the empty string.
                    Me._tcsNetInterface = New RelayInterface(1) {}
                    Me._digitalIOInterface = New RelayInterface(3) {}
                    Me._pulseInterface = New RelayInterface(3) {}
                    Me._builtInIOInterface = New RelayInterface(0) {}
                    Me._ipAddress = "192.168.2.30"

                ' MultiRemote gets 12 TCS-NET, 4 digital I/O and 4 pulse interfaces.
                Case SystemTypes.MultiRemote
                    Me._tcsNetInterface = New RelayInterface(11) {}
                    Me._digitalIOInterface = New RelayInterface(3) {}
                    Me._pulseInterface = New RelayInterface(3) {}
                    Me._builtInIOInterface = New RelayInterface(0) {}

                Case SystemTypes.WifiControl
                    ' WifiControl keeps a single TCS-NET interface.
                    Me._tcsNetInterface = New RelayInterface(0) {}
                    Me._digitalIOInterface = New RelayInterface(3) {}
                    Me._pulseInterface = New RelayInterface(3) {}
                    Me._builtInIOInterface = New RelayInterface(0) {}

                Case Else
                    ' Any other type gets 8 TCS-NET, 4 digital I/O and 4 pulse interfaces, with
                    ' negative channel logic.
                    Me._tcsNetInterface = New RelayInterface(7) {}
                    Me._digitalIOInterface = New RelayInterface(3) {}
                    Me._pulseInterface = New RelayInterface(3) {}
                    Me._builtInIOInterface = New RelayInterface(0) {}
                    logic = SignalLogics.Negative
            End Select

            ' TCS-NET interfaces use the parameterless RelayInterface, so they have interface
            ' number 0 and no channels.
            For i As Integer = 0 To Me._tcsNetInterface.Length - 1
                Me._tcsNetInterface(i) = New RelayInterface
            Next

            ' Each digital I/O interface gets 12 channels and each pulse interface 8, all with the
            ' logic chosen above; interface numbers stay 0.
            For i As Integer = 0 To Me._digitalIOInterface.Length - 1
                Me._digitalIOInterface(i) = New RelayInterface(12, logic)
            Next

            For i As Integer = 0 To Me._pulseInterface.Length - 1
                Me._pulseInterface(i) = New RelayInterface(8, logic)
            Next

            ' Must run after the arrays exist, since it writes element 0 of the built-in array.
            Me.BuiltInIOInterfaceClear()

        End Sub

        Public Sub BuiltInIOInterfaceClear()
            ' Requires a built-in array of at least one element, which every constructor path
            ' creates; an empty array assigned through the setter would make this throw
            ' IndexOutOfRangeException. The interface is replaced with one positive channel whose
            ' function is FireAlarm, discarding any earlier channels.
            Me._builtInIOInterface(0) = New RelayInterface(1, SignalLogics.Positive)
            Me._builtInIOInterface(0).Channels(0).IOFunction = IOFunctions.FireAlarm
        End Sub

#End Region

#Region " ICloneable Implements "

        Public Function Clone() As ServerSetting

            Return CType(Me.CloneableClone, ServerSetting)

        End Function

        Public Function CloneableClone() As Object

            ' The new instance's constructor allocates default arrays first. The TCS-NET, digital
            ' I/O and pulse arrays are replaced below, so the copy keeps the source's lengths
            ' whatever its system type was.
            Dim setting As New ServerSetting
            With setting
                .No = Me._no
                .MasterName = Me._masterName
                .Name = Me._name
                .AddressSettingType = Me._AddressSettingType
                .IPAddress = Me._ipAddress
                .SubnetMask = Me._subnetMask
                .DefaultGateway = Me._defaultGateway

                ' Copies element by element: a source with 2 TCS-NET interfaces yields a fresh
                ' 2-element array of clones, whatever length the new instance started with.
                Dim tcsNet As RelayInterface() = New RelayInterface(Me._tcsNetInterface.Length - 1) {}
                For i As Integer = 0 To Me._tcsNetInterface.Length - 1
                    tcsNet(i) = Me._tcsNetInterface(i).Clone
                Next
                .TcsNetInterface = tcsNet
                .TcsNetCount = Me._tcsNetCount

                Dim digital As RelayInterface() = New RelayInterface(Me._digitalIOInterface.Length - 1) {}
                For i As Integer = 0 To Me._digitalIOInterface.Length - 1
                    digital(i) = Me._digitalIOInterface(i).Clone
                Next
                .DigitalIOInterface = digital
                .DigitalIOCount = Me._digitalIOCount

                Dim pulse As RelayInterface() = New RelayInterface(Me._pulseInterface.Length - 1) {}
                For i As Integer = 0 To Me._pulseInterface.Length - 1
                    pulse(i) = Me._pulseInterface(i).Clone
                Next
                .PulseInterface = pulse
                .PulseCount = Me._pulseCount

                ' The built-in array is not replaced. Only element 0 of the new instance's own
                ' one-element array is overwritten with a clone of the source's element 0.
                .BuiltInIOInterface(0) = Me._builtInIOInterface(0).Clone

                .Proxy = Me._Proxy
                .Dns = Me._Dns

                'Options
                For i As Integer = 0 To Me._options.Count - 1
                    .Options.Add(Me._options(i).Clone)
                Next


            End With

            Return setting

        End Function

        Private Function ICloneable_Clone() As Object Implements System.ICloneable.Clone

            Return Me.CloneableClone

        End Function

#End Region
#Region " IComparable Implements "

        Public Function CompareTo(ByVal obj As Object) As Integer Implements IComparable.CompareTo

            ' Orders by MasterName using the string's culture-sensitive CompareTo, not by No;
            ' DirectCast throws InvalidCastException for an argument that is not a ServerSetting.
            Return Me.MasterName.CompareTo(DirectCast(obj, ServerSetting).MasterName)

        End Function

#End Region

    End Class
End Namespace
