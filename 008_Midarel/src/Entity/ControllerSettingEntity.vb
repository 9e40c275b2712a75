' Describes one controller: its number, name, BMS settings, schedule-timer flag and the list of
' connect systems it is wired to, serialized to XML through the attributes on its properties.
' Connection queries scan that list for an outdoor entry with a given number or for a line name,
' while the copy and remove methods edit the list in place. Ordering comes from No alone, which
' lets the owning collection look an entity up with a probe that holds only a number. Clone copies
' every field and clones the connect-system list.
Imports System.Xml.Serialization

Namespace Entity
    Public Class ControllerSettingEntity
        Implements ICloneable
        Implements IComparable
        Implements IComparable(Of ControllerSettingEntity)

#Region " Public Property "

        Private _no As Integer

        ''' <summary>
        ''' ControllerNo
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property No() As Integer
            Get
                Return _no
            End Get
            Set(ByVal Value As Integer)
                _no = Value
            End Set
        End Property

        Private _name As String = String.Empty

        ''' <summary>
        ''' Controller Name.
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property Name() As String
            Get
                Return _name
            End Get
            Set(ByVal Value As String)
                _name = Value
            End Set
        End Property

        Private _bmsSystem As SystemTypes = SystemTypes.None

        ''' <summary>
        ''' DefaultValue lets XmlSerializer leave the element out when the value equals the default.
        ''' </summary>
        <ComponentModel.DefaultValue(GetType(SystemTypes), "None")> _
        Public Property BmsSystem() As SystemTypes
            Get
                Return _bmsSystem
            End Get
            Set(ByVal Value As SystemTypes)
                _bmsSystem = Value
            End Set
        End Property

        Private _BmsServer As ServerTypes
        <ComponentModel.DefaultValue(GetType(ServerTypes), "None")> _
        Public Property BmsServer() As ServerTypes
            Get
                Return _BmsServer
            End Get
            Set(ByVal value As ServerTypes)
                _BmsServer = value
            End Set
        End Property

        Private _BmsGroupNo As Integer
        <System.ComponentModel.DefaultValue(0)> _
        Public Property BmsGroupNo() As Integer
            Get
                Return _BmsGroupNo
            End Get
            Set(ByVal value As Integer)
                _BmsGroupNo = value
            End Set
        End Property

        Private _ConnectedScheduleTimer As Boolean = False

        <System.ComponentModel.DefaultValue(False)> _
        Public Property ConnectedScheduleTimer() As Boolean
            Get
                Return _ConnectedScheduleTimer
            End Get
            Set(ByVal value As Boolean)
                _ConnectedScheduleTimer = value
            End Set
        End Property


        ''' <summary>
        ''' Created eagerly so the connection queries can enumerate it on a fresh instance without a
        ''' null check; the setter can still replace it.
        ''' </summary>
        Private _connectSystemCollection As New ConnectSystemColletion

        <XmlArray("ConnectSystemCollection"), XmlArrayItem("ConnectSystem", GetType(ConnectSystemEntity))> _
        Public Property ConnectSystemCollection() As ConnectSystemColletion
            Get
                Return _connectSystemCollection
            End Get
            Set(ByVal Value As ConnectSystemColletion)
                _connectSystemCollection = Value
            End Set
        End Property

        Public ReadOnly Property IsConnected(ByVal outdoorNo As Integer) As Boolean
            Get
                Return Me.IsConnectedToOutdoor(outdoorNo)
            End Get
        End Property

        Public ReadOnly Property IsConnected(ByVal systemName As String) As Boolean
            Get
                Return Me.IsConnectedToWiringSystem(systemName)
            End Get
        End Property


        ''' <summary>
        ''' Default property, so an entity can be indexed directly: setting(3) is True when any
        ''' connect entry has type Outdoor and No 3, while entries of other unit types with No 3 do
        ''' not count.
        ''' </summary>
        Default Public ReadOnly Property IsConnectedToOutdoor(ByVal outdoorNo As Integer) As Boolean
            Get

                For Each setting As ConnectSystemEntity In _connectSystemCollection
                    If setting.ConnectUnitType = ConnectUnitType.Outdoor AndAlso setting.No = outdoorNo Then
                        Return True
                    End If
                Next

                Return False


            End Get
        End Property

        Public ReadOnly Property IsConnectedToWiringSystem(ByVal systemName As String) As Boolean
            Get

                For Each setting As ConnectSystemEntity In _connectSystemCollection
                    ' String.Equals here is an ordinal, case-sensitive comparison, so "A1" and
                    ' "a1" do not match.
                    If setting.LineName.Equals(systemName) Then
                        Return True
                    End If
                Next

                Return False

            End Get
        End Property

#End Region

#Region " Constructors "
        ''' <summary>
        ''' Initializes a new instanse of the ControllerSettingEntity class.
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub New()
            ' Chains to the numbered constructor with 0, so a parameterless instance, as XML
            ' deserialization requires, has No 0 and an empty name.
            Me.New(0)
        End Sub

        ''' <summary>
        ''' Initializes a new instanse of the ControllerSettingEntity class.
        ''' </summary>
        ''' <param name="no">Controller No.</param>
        ''' <remarks></remarks>
        Public Sub New(ByVal no As Integer)
            MyBase.New()

            Me._no = no
            Me._name = String.Empty
        End Sub

#End Region

#Region " Method "

        Public Sub CopyConnectSetting(ByVal source As Integer, ByVal destination As Integer, ByVal type As ConnectUnitType)

            Dim target As ConnectSystemEntity = Nothing
            ' Only the first entry that matches both the type and the source number is copied.
            For Each conn As ConnectSystemEntity In ConnectSystemCollection
                If conn.ConnectUnitType = type AndAlso conn.No = source Then
                    target = conn
                    Exit For
                End If
            Next

            If target Is Nothing Then
                Throw New ArgumentException("source")
            End If

            ' The copy keeps the source's other settings but gets the destination number and an
            ' indoor count reset to 0. For example, copying outdoor 2 to 5 adds an outdoor entry 5
            ' with IndoorCount 0. No check is made for an existing entry 5, so repeating the call
            ' adds another one.
            Dim newSetting As ConnectSystemEntity = target.Clone
            newSetting.No = destination
            newSetting.IndoorCount = 0
            ConnectSystemCollection.Add(newSetting)

        End Sub

        <Obsolete("CopyConnectSetting を使用してください。")> _
        Public Sub CopyConnectSystem(ByVal source As Integer, ByVal destination As Integer)
            CopyConnectSetting(source, destination, ConnectUnitType.Outdoor)
        End Sub

        Public Sub RemoveConnectSettingBy(ByVal type As ConnectUnitType, ByVal no As Integer)
            ' Delegates to the connect-system collection, passing both the unit type and the
            ' number.
            _connectSystemCollection.RemoveBy(type, no)
        End Sub

        <Obsolete("RemoveConnectSettingBy を使用してください。")> _
        Public Sub RemoveConnectSetting(ByVal outdoorNo As Integer)
            ' Uses the collection's outdoor-only removal rather than RemoveBy.
            _connectSystemCollection.RemoveByOutdoorNo(outdoorNo)
        End Sub

#End Region

#Region " ICloneable Interface "

        Public Function Clone() As ControllerSettingEntity
            Return CType(Me.CloneableClone(), ControllerSettingEntity)
        End Function

        ''' <summary>
        ''' Builds a new entity through the parameterless constructor and copies each property. The
        ''' connect-system list goes through its own Clone, so the copy receives that result instead
        ''' of this instance's reference.
        ''' </summary>
        Public Function CloneableClone() As Object Implements ICloneable.Clone
            Dim ret As New ControllerSettingEntity
            With ret
                .No = Me._no
                .Name = Me._name
                .BmsSystem = Me._bmsSystem
                .BmsServer = Me.BmsServer
                .BmsGroupNo = Me.BmsGroupNo
                .ConnectedScheduleTimer = Me.ConnectedScheduleTimer
                .ConnectSystemCollection = Me._connectSystemCollection.Clone
            End With

            Return ret
        End Function

#End Region

#Region " IComparable Interface "

        Public Function CompareTo(ByVal obj As Object) As Integer Implements IComparable.CompareTo
            ' TypeOf is False for Nothing as well, so a null argument raises ArgumentException
            ' here, not ArgumentNullException.
            If Not TypeOf obj Is ControllerSettingEntity Then
                Throw New ArgumentException("obj")
            End If

            Return CompareTo(CType(obj, ControllerSettingEntity))
        End Function

        Public Function CompareTo(ByVal other As ControllerSettingEntity) As Integer Implements IComparable(Of ControllerSettingEntity).CompareTo
            If other Is Nothing Then
                Throw New ArgumentNullException("other")
            End If

            ' Only No is compared, so two entities with equal numbers compare as 0 whatever their
            ' names or connections.
            Return Me.No.CompareTo(other.No)
        End Function

#End Region

    End Class
End Namespace
