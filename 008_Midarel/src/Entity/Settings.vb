' Holds the whole configuration of one controller system as a single object that XmlSerializer
' reads and writes and that can be cloned. That covers product identity, the server list, outdoor,
' indoor and zone units, I/O kits, mail, demand and the other sub-settings. The constructor
' creates each sub-setting object, so the get-only collection properties always have an instance
' for the serializer and for CloneableClone to add into. The class also maps a channel's unique
' number to a 1-based serial number among channels carrying a given I/O function.
' GetChannelSerialNo picks a traversal by SystemType, each traversal walks built-in, server and
' I/O-kit interfaces in a fixed order, and each channel is compared against the number
' GetInterfaceUniqueNo computes. TouchScreen128 systems switch both steps to the enhanced helpers
' at the end of the class.
Imports valriviaFramework.Common
Imports Midarel.Components.UI
Imports valriviaFramework.Net.Smtp
Imports System.Xml.Serialization

Namespace Entity
''' <summary>
''' システム情報
''' </summary>
''' <remarks></remarks>
Public Class Settings
    Implements ICloneable

    ''' <summary>
    ''' Builds every sub-setting for the given system type. Get-only collections such as
    ''' ServerSettings, OutdoorSettings and IOKitSettings are only ever filled, never replaced, so
    ''' they must exist before deserialization or cloning adds to them.
    ''' </summary>
    Public Sub New(ByVal system As SystemTypes)

        Me._systemType = system
        Me.ServerType = ServerTypes.None
        Me.SystemModelNo = 0

        '各クラスの初期化 
        Me._systemSetting = New SystemSetting()
        Me._optionSetting = New OptionEntity()
        Me._serverSettings = New ServerSettingCollection()
        Me._outdoorSettings = New OutdoorSettingCollection()
        ' The zone tree is rooted on the building name, so _systemSetting has to be created before
        ' this line.
        Me._zoneSetting = New ZoneComposite(Me._systemSetting.BuildingName)
        ' Indoor settings are a view built over the zone tree's children, so this must follow the
        ' zone creation; the ZoneSetting setter repeats this step whenever the zone tree is
        ' replaced.
        Me._indoorSettings = New IndoorSettingCollection(Me._zoneSetting.Children)

        Me._levelSetting = New LevelSetting()
        Me._demandCollection = New DemandCollection()
        Me._zoneNameSetting = New ZoneNameSetting
        ' The built-in controller layout depends on the system type passed in, which is why Clone
        ' later overwrites the one made by the parameterless constructor.
        Me._controllerBuildInSetting = New ControllerBuildInSetting(system)
        Me._ioKitSettings = New IOKitCollection()

        Me._mailSetting = New MailSettingEntity
        Me._TccLinkSetting = New TccLinkSettingEntity
        Me._jointSettings = New JointSettingCollection
        Me._fsUnitSettings = New FSUnitSettingCollection
        Me._dummyCollection = New DummyCollection

        Me._centralControllerSetting = New CentralControllerEntity

        ' ControlCommunicationSetting, DemandControlSetting, BACnetSetting and PeakCutSetting are
        ' auto-properties, so they are assigned through the property. DigitalIOEquipmentSettings
        ' is read-only, so it is set through its implicit backing field
        ' _DigitalIOEquipmentSettings.
        Me.ControlCommunicationSetting = New ControlCommunicationSetting

        '[ADD] 拡張連絡仕様追加(20110601)
        Me._DigitalIOEquipmentSettings = New DigitalIOEquipmentSettingCollection()

        '請負契約電力設定時制御 追加(20110919)
        Me.DemandControlSetting = New DemandControlSetting()

        'BACnet対応(20120301)
        Me.BACnetSetting = New BACnetSetting()

        Me.PeakCutSetting = New PeakCutSetting()


        ' Starts empty so that callers and Clone can append log lines without a null check.
        Me.Logs = New List(Of String)

    End Sub
    ''' <summary>
    ''' Used by XmlSerializer and by CloneableClone; the system type defaults to WebBased until the
    ''' SystemType property is set afterwards.
    ''' </summary>
    Public Sub New()
        Me.New(SystemTypes.WebBased)
    End Sub

#Region "Fields"
#Region "バージョン1.2情報"

    Private _productName As String = String.Empty
    Private _outline As String = String.Empty
    ''' <summary>
    ''' Country defaults to Japan, which matters for the pulse-interface choice in
    ''' GetChannelSerialNoTsc and GetChannelSerialNoFromServer.
    ''' </summary>
    Private _countryType As CountryTypes = CountryTypes.Japan
    Private _systemType As SystemTypes = SystemTypes.WebBased
    ''' <summary>
    ''' Default supply frequency of 50 unless a loaded file or caller sets another value.
    ''' </summary>
    Private _frequency As Integer = 50
    Private _customer As String = String.Empty
    Private _vendor As String = String.Empty
    Private _systemSetting As SystemSetting   'システム設定
    Private _optionSetting As OptionEntity  'オプション設定
    Private _serverSettings As ServerSettingCollection    'サーバ設定
    Private _controllerBuildInSetting As ControllerBuildInSetting    '増設コントローラー組込設定
    Private _ioKitSettings As IOKitCollection     'IO_KITポート情報   
#End Region

#Region "バージョン1.3更新情報"
    Private _outdoorSettings As OutdoorSettingCollection    'ビル用マルチエアコン情報
    ''' <summary>
    ''' Root of the zone tree; _indoorSettings is always derived from its Children and must be
    ''' rebuilt whenever this reference changes.
    ''' </summary>
    Private _zoneSetting As ZoneComposite
    Private _indoorSettings As IndoorSettingCollection   'ビル用マルチエアコン情報
    Private _levelSetting As LevelSetting  'レベル制御情報
    Private _demandCollection As DemandCollection  'デマンド制御情報


    Private _zoneNameSetting As ZoneNameSetting

    Private _mailSetting As MailSettingEntity    'メール設定
    Private _TccLinkSetting As TccLinkSettingEntity 'Tcc-Link設定   


    Private _jointSettings As JointSettingCollection

    'ユニット計数2対応　2011/06/01
    Private _fsUnitSettings As FSUnitSettingCollection

    'ダミーユニット対応
    Private _dummyCollection As DummyCollection    'ダミーユニット設定

    ' v1.3.12
    Private _centralControllerSetting As CentralControllerEntity  'セントラルコントローラー設定情報

#End Region
#End Region

  

    'Optionのリスト
    'v1.2.10
    Private _options As New KeyValueCollection


    ''' <summary>
    ''' XmlSerializer omits a member whose value equals its DefaultValue, so an empty ProductName is
    ''' not written to the file.
    ''' </summary>
    <System.ComponentModel.DefaultValue("")> _
Public Property ProductName() As String
        Get
            Return Me._productName
        End Get
        Set(ByVal value As String)
            Me._productName = value
        End Set
    End Property
    <System.ComponentModel.DefaultValue("")> _
    Public Property ProductRunMode As String = ""
    <System.ComponentModel.DefaultValue("")> _
    Public Property Outline() As String
        Get
            Return Me._outline
        End Get
        Set(ByVal value As String)
            Me._outline = value
        End Set
    End Property
    Public Property CountryType() As CountryTypes
        Get
            Return Me._countryType
        End Get
        Set(ByVal value As CountryTypes)
            Me._countryType = value
        End Set
    End Property

    Public Property SystemType() As SystemTypes
        Get
            Return Me._systemType
        End Get
        Set(ByVal value As SystemTypes)
            Me._systemType = value
        End Set
    End Property
    ''' <summary>
    ''' ServerTypes.None is both the initializer and the DefaultValue, so a system without a server
    ''' type serializes without this element.
    ''' </summary>
    <System.ComponentModel.DefaultValue(ServerTypes.None)>
    Public Property ServerType As ServerTypes = ServerTypes.None
    ''' <summary>コントローラータイプ</summary>
    <System.ComponentModel.DefaultValue(0)>
    Public Property SystemModelNo As Integer

    Public Property Frequency() As Integer
        Get
            Return Me._frequency
        End Get
        Set(ByVal value As Integer)
            Me._frequency = value
        End Set
    End Property
    <System.ComponentModel.DefaultValue("")> _
Public Property Customer() As String
        Get
            Return Me._customer
        End Get
        Set(ByVal value As String)
            Me._customer = value
        End Set
    End Property
    <System.ComponentModel.DefaultValue("")> _
    Public Property Vendor() As String
        Get
            Return Me._vendor
        End Get
        Set(ByVal value As String)
            Me._vendor = value
        End Set
    End Property
    Public Property SystemSetting() As SystemSetting
        Get
            Return Me._systemSetting
        End Get
        Set(ByVal value As SystemSetting)
            Me._systemSetting = value
        End Set
    End Property

    Public Property OptionSetting() As OptionEntity
        Get
            Return Me._optionSetting
        End Get
        Set(ByVal value As OptionEntity)
            Me._optionSetting = value
        End Set
    End Property

    ''' <summary>
    ''' Read-only collection: XmlSerializer deserializes it by calling Add on the instance created
    ''' in the constructor.
    ''' </summary>
    <XmlArray("ServerSettings"), XmlArrayItem("ServerSetting", GetType(ServerSetting))>
    Public ReadOnly Property ServerSettings() As ServerSettingCollection
        Get
            Return Me._serverSettings
        End Get
    End Property
    ''' <summary>
    ''' WebServerSetting, ControllerSetting and CompliantSetting all read entry 0 of ServerSettings,
    ''' so the collection must hold at least one entry before any of them is used.
    ''' </summary>
    Public ReadOnly Property WebServerSetting() As ServerSetting
        Get
            Return Me._serverSettings(0)
        End Get
    End Property
    Public ReadOnly Property ControllerSetting() As ServerSetting
        Get
            Return Me._serverSettings(0)
        End Get
    End Property

    Public ReadOnly Property CompliantSetting() As ServerSetting
        Get
            Return Me._serverSettings(0)
        End Get
    End Property
    ''' <summary>
    ''' Returns the first gateway server, that is ServerSettings entry 1. It requires
    ''' SystemSetting.GatewayCount of at least 1, because with a count of 0 GatawayServerSettings
    ''' returns an empty array and indexing it throws.
    ''' </summary>
    Public ReadOnly Property BACnetServerSetting() As ServerSetting
        Get
            Return Me.GatawayServerSettings(0)
        End Get
    End Property

    ''' <summary>
    ''' Returns a new array of four entries copied from ServerSettings indices 1 to 4; entry 0 is
    ''' left out.
    ''' </summary>
    Public ReadOnly Property IntelligentServerSettings() As ServerSetting()
        Get
            Dim i As Integer
            i = 4
            Dim ServerSettings(i - 1) As ServerSetting

            ' Array.Copy throws when the source has fewer than five entries, so callers need
            ' ServerSettings filled to at least index 4.
            Array.Copy(Me._serverSettings.ToArray, 1, ServerSettings, 0, ServerSettings.Length)
            Return ServerSettings
        End Get
    End Property

    Public Property ControllerBuildInSetting() As ControllerBuildInSetting
        Get
            Return Me._controllerBuildInSetting
        End Get
        Set(ByVal value As ControllerBuildInSetting)
            Me._controllerBuildInSetting = value
        End Set
    End Property

    <XmlArray("IOKitSettings"), XmlArrayItem("IOKitInterface", GetType(IOKitInterface))>
    Public ReadOnly Property IOKitSettings() As IOKitCollection
        Get
            Return Me._ioKitSettings
        End Get
    End Property
    ''' <summary>
    ''' Returns GatewayCount servers copied from ServerSettings starting at index 1. For example,
    ''' GatewayCount 3 yields entries 1, 2 and 3. The result is a fresh array, so changing its
    ''' length does not change the collection.
    ''' </summary>
    Public ReadOnly Property GatawayServerSettings() As ServerSetting()
        Get
            Dim gatewaySettings() As ServerSetting
            ' A count of zero yields an empty array rather than Nothing, so callers can iterate
            ' the result without a null check.
            If Me._systemSetting.GatewayCount = 0 Then
                gatewaySettings = New ServerSetting() {}

            Else
                Dim gatewayCount As Integer = Me._systemSetting.GatewayCount - 1
                ReDim gatewaySettings(gatewayCount)
                ' Throws if GatewayCount exceeds the number of entries after index 0.
                Array.Copy(Me._serverSettings.ToArray, 1, gatewaySettings, 0, gatewaySettings.Length)
            End If
            Return gatewaySettings
        End Get
    End Property


    '屋外機情報collection
    <XmlArray("OutdoorSettings"), XmlArrayItem("OutdoorSetting", GetType(OutdoorSetting))>
    Public ReadOnly Property OutdoorSettings() As OutdoorSettingCollection
        Get
            Return Me._outdoorSettings
        End Get
    End Property


    '屋内機情報collection
    <XmlIgnore()>
    Public ReadOnly Property IndoorSettings() As IndoorSettingCollection
        Get
            Return Me._indoorSettings
        End Get

    End Property
    ''' <summary>
    ''' XmlIgnore on IndoorSettings keeps it out of the file; it is rebuilt from this zone tree, so
    ''' the zone tree is the persisted source of indoor data.
    ''' </summary>
    Public Property ZoneSetting() As ZoneComposite
        Get
            Return Me._zoneSetting
        End Get
        Set(ByVal value As ZoneComposite)
            Me._zoneSetting = value
            ' Assigning a new zone tree replaces the indoor view, so references to the old
            ' IndoorSettings collection stop reflecting this object.
            Me._indoorSettings = New IndoorSettingCollection(Me._zoneSetting.Children)
        End Set
    End Property

    'レベル制御情報

    Public Property LevelSetting() As LevelSetting
        Get
            Return Me._levelSetting
        End Get
        Set(ByVal value As LevelSetting)
            Me._levelSetting = value
        End Set
    End Property

    'デマンド制御情報collection
    Public Property DemandCollection() As DemandCollection
        Get
            Return Me._demandCollection
        End Get
        Set(ByVal value As DemandCollection)
            Me._demandCollection = value
        End Set
    End Property
    Public Property ZoneNameSetting() As ZoneNameSetting
        Get
            Return Me._zoneNameSetting
        End Get
        Set(ByVal value As ZoneNameSetting)
            Me._zoneNameSetting = value
        End Set
    End Property

    '[ADD] v1.2.10 Mail設定追加
    Public Property MailSetting() As MailSettingEntity
        Get
            Return Me._mailSetting
        End Get
        Set(ByVal value As MailSettingEntity)
            Me._mailSetting = value
        End Set
    End Property
    Public Property TccLinkSetting() As TccLinkSettingEntity
        Get
            Return Me._TccLinkSetting
        End Get
        Set(ByVal value As TccLinkSettingEntity)
            Me._TccLinkSetting = value
        End Set
    End Property

    ''' <summary>
    ''' No XmlArray name is given, so the element takes the property name JointSettings and each
    ''' item is written as JointSetting.
    ''' </summary>
    <XmlArrayItem("JointSetting", GetType(JointSetting))>
    Public ReadOnly Property JointSettings() As JointSettingCollection
        Get
            Return Me._jointSettings
        End Get
    End Property

    '[ADD] v1.2.10 ユニット計数2対応　2011/06/01
    <XmlArrayItem("FSUnitSetting", GetType(FSUnitSetting))>
    Public ReadOnly Property FSUnitSettings() As FSUnitSettingCollection
        Get
            Return Me._fsUnitSettings
        End Get
    End Property

    '[ADD] v1.2.10 ダミーユニット対応
    <XmlIgnore()>
    Public ReadOnly Property DummyCollection() As DummyCollection
        Get

            ' Dummy units are not serialized, but CloneableClone still copies them into the new
            ' instance.
            Return Me._dummyCollection
        End Get

    End Property


    ' [ADD] v1.3.12
    Public Property CentralControllerSetting As CentralControllerEntity

        Get
            Return Me._centralControllerSetting
        End Get

        Set(ByVal value As CentralControllerEntity)

            Me._centralControllerSetting = value

        End Set

    End Property


    ''' <summary>
    ''' Auto-property; the constructor assigns a fresh instance, and Clone replaces it with this
    ''' object's clone.
    ''' </summary>
    Public Property ControlCommunicationSetting() As ControlCommunicationSetting
        '[ADD] 拡張連絡仕様追加(20110706)
    <XmlArray("DigitalIOEquipmentSettings"), XmlArrayItem("DigitalIOEquipment", GetType(DigitalIOEquipmentSetting))>
    Public ReadOnly Property DigitalIOEquipmentSettings() As DigitalIOEquipmentSettingCollection


    Public Property DemandControlSetting() As DemandControlSetting

    Public Property BACnetSetting() As BACnetSetting

    'ピークカット設定
    Public Property PeakCutSetting() As PeakCutSetting

    ''' <summary>
    ''' The options list is created at field declaration and never replaced, so deserialization and
    ''' Clone add into that same instance.
    ''' </summary>
    <XmlArray("Options"), XmlArrayItem("Option", GetType(KeyValueEntity))>
    Public ReadOnly Property Options() As KeyValueCollection
        Get
            Return Me._options
        End Get
    End Property

    'エラーログ
    <XmlArrayItem("Log", GetType(String))>
    Public Property Logs As List(Of String)

    '=====================================================ADDEND=============================================

    '請負契約電力設定時制御 追加(20110912)
    Public Function GetChannelSerialNo(ByVal channelNo As Integer, ByVal ioFunction As IOFunctions) As Integer

        ' TouchScreen128 bypasses the per-family traversals below and uses the enhanced
        ' built-in-then-server search.
        If Me.UseEnhancedSerialNo Then
            Return GetEnhancedChannelSerialNo(channelNo, ioFunction)
        End If

        Dim serial As Integer = 0
        ' The system family decides the traversal order and which unique-number rule each channel
        ' is compared against. Every branch returns 0 when channelNo matches no counted channel.
        Select Case Me.SystemType
            Case SystemTypes.Compliant, _
                 SystemTypes.Compliant0Series, _
                 SystemTypes.Compliant1Series, _
                 SystemTypes.Seemas, _
                 SystemTypes.SeemasII

                serial = Me.GetChannelSerialNoCompliant(channelNo, ioFunction)

            Case SystemTypes.TouchScreen0Series, SystemTypes.TouchScreen1Series

                serial = Me.GetChannelSerialNoTsc(channelNo, ioFunction)


            ' WebBased and every system type not listed above fall back to the web-based
            ' traversal.
            Case Else

                serial = Me.GetChannelSerialNoWebBased(channelNo, ioFunction)


        End Select

        Return serial


    End Function

    'ENHANCED対応(20120301)
    Public Function GetChannelSerialNoWebBased(ByVal channelNo As Integer, ByVal ioFunction As IOFunctions) As Integer

        ' Serial numbers are 1-based positions in traversal order; the counter advances only for
        ' channels that are counted.
        Dim currentSerialNo As Integer = 1

        Dim ServerSettings As List(Of ServerSetting) = New List(Of ServerSetting)
        ' Without an integration server only the web server (entry 0) is scanned; with one, the
        ' gateway servers from entries 1 to GatewayCount are scanned instead.
        If Me.SystemSetting.IntegrationServer <> Permissions.Allowed Then
            ServerSettings.Add(Me.WebServerSetting)
        Else
            ServerSettings.AddRange(Me.GatawayServerSettings)
        End If

        For iIndex As Integer = 0 To ServerSettings.Count - 1
            Dim serverSetting As ServerSetting = ServerSettings(iIndex)
            Dim interfaceSettings As List(Of RelayInterface) = New List(Of RelayInterface)

            ' Only digital-I/O functions and PowerMeter pick interfaces here. Any other function,
            ' Demand included, leaves the list empty, so the method returns 0.
            Select Case ioFunction
                Case IOFunctions.FireAlarm, IOFunctions.DoorLock, IOFunctions.FaultSignal

                    For iInterface As Integer = 0 To serverSetting.DigitalIOCount - 1
                        interfaceSettings.Add(serverSetting.DigitalIOInterface(iInterface))
                    Next

                Case IOFunctions.PowerMeter
                    For iInterface As Integer = 0 To serverSetting.PulseCount - 1
                        interfaceSettings.Add(serverSetting.PulseInterface(iInterface))
                    Next

            End Select

            For jIndex As Integer = 0 To interfaceSettings.Count - 1

                Dim interfaceSetting As RelayInterface = interfaceSettings(jIndex)
                For kIndex As Integer = 0 To interfaceSetting.Channels.Length - 1

                    ' Every channel with any function assigned is counted, not only channels
                    ' carrying ioFunction, so serial numbers run across all assigned channels of
                    ' the chosen interface kind.
                    If interfaceSetting.Channels(kIndex).IOFunction = IOFunctions.None Then
                        Continue For
                    End If


                    ' Position-based number using 32 slots per server and 8 per interface; iIndex
                    ' is the position in the scanned list, not ServerSetting.No. For example, list
                    ' position 1, interface 2, channel 3 gives 32 + 16 + 3 + 1 = 52.
                    Dim calcNo As Integer = iIndex * 8 * 4 + jIndex * 8 + kIndex + 1

                    If calcNo = channelNo Then
                        ' The serial returned is how many assigned channels precede the match plus
                        ' one, not calcNo itself.
                        Return currentSerialNo

                    End If

                    currentSerialNo += 1
                Next
            Next


        Next
        ' Reached when no assigned channel produced channelNo.
        Return 0
    End Function

    'ENHANCED対応(20120301)
    Public Function GetChannelSerialNoCompliant(ByVal channelNo As Integer, ByVal ioFunction As IOFunctions) As Integer

        ' One counter runs across the built-in interfaces and then the servers, so server channels
        ' are numbered after all matching built-in channels.
        Dim currentSerialNo As Integer = 1

        Dim ifSettings As New List(Of RelayInterface)

        'レベル制御対応(20111207)

        If ioFunction = IOFunctions.DoorLock _
            OrElse ioFunction = IOFunctions.FireAlarm _
            OrElse ioFunction = IOFunctions.FaultSignal _
            OrElse ioFunction = IOFunctions.Demand Then

            ' Built-in controller I/O interfaces are scanned first; only channels whose function
            ' equals ioFunction are counted.
            For iIF As Integer = 0 To Me.ControllerBuildInSetting.IOInterface.Length - 1
                Dim ifSetting As RelayInterface = Me.ControllerBuildInSetting.IOInterface(iIF)

                For jChannel As Integer = 0 To ifSetting.Channels.Length - 1

                    If ifSetting.Channels(jChannel).IOFunction = ioFunction Then

                        '計算式の誤りを修正(20120301)
                        Dim uniqueNo As Integer = Me.GetInterfaceUniqueNo(0, 0, jChannel, IFFunctions.ControllerIO)

                        ' The unique number passes server 0 and interface 0, so with the
                        ' non-enhanced rule it depends only on the channel position. For example,
                        ' channel 2 gives 0*247 + 2 + 1 = 3.
                        If channelNo = uniqueNo Then
                            Return currentSerialNo

                        End If

                        currentSerialNo += 1
                    End If
                Next

            Next

            ifSettings.Clear()
            ' Each server's digital-I/O interfaces are then scanned in collection order, counting
            ' up from where the built-in scan stopped.
            For Each serverSetting As ServerSetting In Me.ServerSettings

                'No=5は集中コントローラー
                If serverSetting.No < 0 Or serverSetting.No >= 5 Then
                    Continue For
                End If
                ' Servers numbered outside 0 to 4 are skipped by the check above, and servers with
                ' no digital-I/O interfaces are skipped here.
                If serverSetting.DigitalIOCount <= 0 Then
                    Continue For
                End If

                ifSettings.Clear()

                For iInterface As Integer = 0 To serverSetting.DigitalIOCount - 1
                    ifSettings.Add(serverSetting.DigitalIOInterface(iInterface))
                Next

                For iIF As Integer = 0 To ifSettings.Count - 1

                    Dim ifSetting As RelayInterface = ifSettings(iIF)

                    For jChannel As Integer = 0 To ifSetting.Channels.Length - 1

                        If ifSetting.Channels(jChannel).IOFunction = ioFunction Then

                            Dim uniqueNo As Integer = Me.GetInterfaceUniqueNo(serverSetting.No, iIF, jChannel, IFFunctions.DigitalIO)

                            If uniqueNo = channelNo Then

                                Return currentSerialNo

                            End If

                            currentSerialNo += 1

                        End If
                    Next
                Next
            Next
        Else

            ' PowerMeter scans every server's pulse interfaces with no server-number filter; any
            ' other function not handled above returns 0.
            If ioFunction = IOFunctions.PowerMeter Then

                ifSettings.Clear()

                ' The list is rebuilt per server so interface positions restart at 0 for each
                ' server, matching the interfaceNo used in the unique number.
                For Each serverSetting As ServerSetting In Me.ServerSettings

                    If serverSetting.PulseCount <= 0 Then

                        Continue For

                    End If

                    ifSettings.Clear()

                    For iInterface As Integer = 0 To serverSetting.PulseCount - 1

                        ifSettings.Add(serverSetting.PulseInterface(iInterface))
                    Next

                    For iIF As Integer = 0 To ifSettings.Count - 1

                        Dim ifSetting As RelayInterface = ifSettings(iIF)

                        For jChannel As Integer = 0 To ifSetting.Channels.Length - 1

                            If ifSetting.Channels(jChannel).IOFunction = ioFunction Then

                                Dim uniqueNo As Integer = Me.GetInterfaceUniqueNo(serverSetting.No, iIF, jChannel, IFFunctions.Pulse)

                                If uniqueNo = channelNo Then

                                    Return currentSerialNo

                                End If

                                currentSerialNo += 1

                            End If
                        Next
                    Next
                Next

            End If
        End If

        ' Reached when no channel carrying ioFunction produced channelNo.
        Return 0

    End Function

    'ENHANCED対応(20120301)
    Public Function GetChannelSerialNoTsc(ByVal channelNo As Integer, ByVal ioFunction As IOFunctions) As Integer


        ' Same ordering as the compliant traversal, with one counter over the built-in I/O, then
        ' server digital I/O, then I/O-kit ports. Pulse channels are searched separately.
        Dim currentSerialNo As Integer = 1
        Dim ifSettings As New List(Of RelayInterface)

        'レベル制御対応(20111207)

        If ioFunction = IOFunctions.DoorLock _
            OrElse ioFunction = IOFunctions.FireAlarm _
            OrElse ioFunction = IOFunctions.FaultSignal _
            OrElse ioFunction = IOFunctions.Demand Then

            '----------サーバー直下
            For Each serverSetting As ServerSetting In Me.ServerSettings

                ' The built-in I/O is scanned once for each server numbered 0, so the controller's
                ' own channels count under that server.
                If serverSetting.No <> 0 Then
                    Continue For
                End If

                For iIF As Integer = 0 To Me.ControllerBuildInSetting.IOInterface.Length - 1

                    Dim ifSetting As RelayInterface = Me.ControllerBuildInSetting.IOInterface(iIF)

                    For jChannel As Integer = 0 To ifSetting.Channels.Length - 1

                        If ifSetting.Channels(jChannel).IOFunction = ioFunction Then
                            '計算式の誤りを修正(20120301)
                            Dim vo As Integer = Me.GetInterfaceUniqueNo(0, 0, ifSetting.InterfaceNo - 1, IFFunctions.ControllerIO)

                            ' Here the channel argument to the unique number is the interface's
                            ' InterfaceNo minus 1, not jChannel. Every matching channel on one
                            ' built-in interface therefore compares against the same number.
                            If channelNo = vo Then

                                Return currentSerialNo
                            End If
                            currentSerialNo += 1
                        End If
                    Next

                Next
            Next


            ' Server digital-I/O channels continue the serial count from the built-in scan,
            ' limited to servers numbered 0 to 4.
            ifSettings.Clear()
            For Each serverSetting As ServerSetting In Me.ServerSettings


                If serverSetting.No >= 5 Or serverSetting.No < 0 Then
                    Continue For
                End If

                If serverSetting.DigitalIOCount <= 0 Then
                    Continue For
                End If

                ifSettings.Clear()

                For iInterface As Integer = 0 To serverSetting.DigitalIOCount - 1
                    ifSettings.Add(serverSetting.DigitalIOInterface(iInterface))
                Next

                For iIF As Integer = 0 To ifSettings.Count - 1

                    Dim ifSetting As RelayInterface = ifSettings(iIF)

                    For jChannel As Integer = 0 To ifSetting.Channels.Length - 1

                        If ifSetting.Channels(jChannel).IOFunction = ioFunction Then
                            '計算式の誤りを修正(20120301)
                            Dim vo As Integer = Me.GetInterfaceUniqueNo(serverSetting.No, iIF, jChannel, IFFunctions.DigitalIO)

                            If channelNo = vo Then

                                Return currentSerialNo
                            End If
                            currentSerialNo += 1
                        End If
                    Next
                Next
            Next

            'Kinetic対応
            If Me.SystemSetting.IOKitCount > 0 Then

                ' I/O-kit ports are scanned last, and only when the system setting declares at
                ' least one kit.
                Dim iPort As Integer = 0
                For Each ioKit As IOKitInterface In Me.IOKitSettings
                    For jChannel As Integer = 0 To ioKit.Channels.Length - 1
                        If ioKit.Channels(jChannel).IOFunction = ioFunction Then
                            '計算式の誤りを修正(20120301)
                            Dim io As Integer = Me.GetInterfaceUniqueNo(iPort, 1, jChannel, IFFunctions.IOKit)
                            ' The port position is passed as the server number and 1 as the
                            ' interface. With the non-enhanced rule, port 1 channel 0 gives 1*24 +
                            ' 0 + 1 + 246 = 271.
                            If channelNo = io Then

                                Return currentSerialNo
                            End If
                            currentSerialNo += 1

                        End If
                    Next
                    iPort += 1
                Next
            End If
        Else
            ' PowerMeter keeps its own counter starting at 1 because the digital-I/O branch above
            ' is not entered.
            If ioFunction = IOFunctions.PowerMeter Then

                ifSettings.Clear()

                For Each serverSetting As ServerSetting In Me.ServerSettings

                    If serverSetting.PulseCount <= 0 Then

                        Continue For

                    End If

                    ifSettings.Clear()

                    For iInterface As Integer = 0 To serverSetting.PulseCount - 1

                        'ライブサーバ対応(20120529)
                        If Me.CountryType = CountryTypes.Japan Then
                            ' On Japanese touch-screen systems the pulse interface is taken from
                            ' the built-in controller setting at the same index, up to the
                            ' server's PulseCount; other cases use the server's own pulse
                            ' interface.
                            If Me.SystemType = SystemTypes.TouchScreen0Series OrElse Me.SystemType = SystemTypes.TouchScreen1Series Then
                                'ライブサーバー対応/s (20120628)
                                'スクリーン本体に電力量パルス入力を追加する(1.3.10以降）
                                ifSettings.Add(Me.ControllerBuildInSetting.PulseInterface(iInterface))
                                ' Only moves on to the next pulse index after the built-in
                                ' interface was added.
                                Continue For
                            Else
                                ifSettings.Add(serverSetting.PulseInterface(iInterface))
                            End If
                        Else
                            'Japan以外
                            ifSettings.Add(serverSetting.PulseInterface(iInterface))
                        End If
                        'ライブサーバー対応/e (20120628)
                    Next

                    For iIF As Integer = 0 To ifSettings.Count - 1

                        Dim ifSetting As RelayInterface = ifSettings(iIF)

                        For jChannel As Integer = 0 To ifSetting.Channels.Length - 1

                            If ifSetting.Channels(jChannel).IOFunction = ioFunction Then

                                ' The unique number uses this server's No and the position within
                                ' the list just built, whether the interface came from the server
                                ' or from the built-in setting.
                                Dim uniqueNo As Integer = Me.GetInterfaceUniqueNo(serverSetting.No, iIF, jChannel, IFFunctions.Pulse)

                                If uniqueNo = channelNo Then

                                    Return currentSerialNo

                                End If

                                currentSerialNo += 1

                            End If
                        Next
                    Next
                Next

            End If
        End If

        ' Reached when no pulse channel matched.
        Return 0
    End Function


    ''' <summary>一元化されたユニークNoを取得します</summary>
    Public Function GetInterfaceUniqueNo(ByVal ServerNo As Integer, ByVal interfaceNo As Integer, _
        ByVal channelNo As Integer, ByVal ifFunction As IFFunctions) As Integer

        ' TouchScreen128 uses the enhanced decimal-slot rule, in which the interface number also
        ' counts.
        If UseEnhancedUniqueNo Then
            Return Me.GetEnhancedInterfaceUniqueNo(ServerNo, interfaceNo, channelNo, ifFunction)
        End If

        Dim interfaceUniqueNo As Integer = -1

        ' Each interface kind has its own number range. An ifFunction not listed below returns -1.
        Select Case ifFunction

            Case IFFunctions.Pulse
                ' 64 numbers per server and 8 per interface. For example, server 2, interface 1,
                ' channel 5 gives 128 + 8 + 5 + 1 = 142.
                interfaceUniqueNo = ServerNo * 4 * 16 + interfaceNo * 8 + channelNo + 1

            Case IFFunctions.ControllerIO
                ' The interface number is ignored; server 0 channel 0 gives 1, and server 1 starts
                ' at 248.
                interfaceUniqueNo = ServerNo * 247 + channelNo + 1

            Case IFFunctions.DigitalIO
                ' 48 numbers per server, 12 per interface, offset by 7. For example, server 1,
                ' interface 2, channel 3 gives 48 + 24 + 3 + 7 = 82.
                interfaceUniqueNo = ServerNo * 48 + interfaceNo * 12 + channelNo + 7

            Case IFFunctions.IOKit
                ' The interface number is ignored and numbering starts after 246. For example,
                ' port 0 channel 0 gives 247.
                interfaceUniqueNo = ServerNo * 24 + channelNo + 1 + 246

        End Select


        Return interfaceUniqueNo

    End Function

    ''' <summary>
    ''' Finds the serial of channelNo among channels carrying any of the given functions, counting
    ''' built-in channels first and server digital I/O after.
    ''' </summary>
    Public Function GetChannelSerialNoMultiIO(ByVal channelNo As Integer, ByVal iOs As IOFunctions()) As Integer
        ' Pulse channels live in separate interface lists, so mixing PowerMeter into a
        ' multi-function search is rejected with ArgumentException.
        If CheckExistIO(iOs, IOFunctions.PowerMeter) Then
            Throw New ArgumentException("電力量計[PowerMeter]は対象外です。")
        End If
        Dim startNo As Integer = 1
        Dim result As Integer
        ' startNo is passed ByRef, so when the built-in search fails it already holds one past the
        ' last built-in serial and the server search continues numbering from there.
        If GetChannelSerialNoFromBuiltIn(channelNo, iOs, startNo, result) Then
            Return result

        ElseIf GetChannelSerialNoFromServer(channelNo, iOs, IFFunctions.DigitalIO, startNo, result) Then
            Return result
        End If

        ' 0 means channelNo matched no channel carrying any of the requested functions.
        Return 0
    End Function

#Region "ADDEND ENCHANCED"
    ''' <summary>上限イン機能を持つようになったClone()メソッド</summary>
    Public Function Clone() As Settings
        ' Typed wrapper over CloneableClone; ICloneable.Clone is implemented by the private
        ' CloneClone, so both routes produce the same copy.
        Return DirectCast(Me.CloneableClone, Settings)
    End Function
    ''' <summary>
    ''' Builds a new instance with the parameterless constructor and fills it member by member.
    ''' Get-only collections receive AddRange into the empty instances the constructor made, and
    ''' replaceable sub-settings are assigned from each member's Clone.
    ''' </summary>
    Protected Function CloneableClone() As Object

        ' SystemType is set here, but the built-in controller layout was already created for
        ' WebBased by the constructor and is only replaced further down.
        Dim newSettings As New Settings With {.ProductName = _productName,
                                                               .ProductRunMode = ProductRunMode,
                                                           .SystemType = Me._systemType,
                                                         .ServerType = Me.ServerType,
                                                         .SystemModelNo = Me.SystemModelNo,
                                                        .Outline = Me._outline,
                                                        .Frequency = Me._frequency,
                                                        .Customer = Me._customer,
                                                        .Vendor = Me._vendor,
                                                        .SystemSetting = Me._systemSetting.Clone(),
                                                        .OptionSetting = Me._optionSetting.Clone()}
        Dim servers As ServerSettingCollection = Me._serverSettings.Clone

        ' AddRange appends to the empty collection created by the constructor, so the copy's
        ' collection instance differs from this object's.
        newSettings.ServerSettings.AddRange(servers)

        Dim outdoors As OutdoorSettingCollection = Me._outdoorSettings.Clone()
        newSettings.OutdoorSettings.AddRange(outdoors)
        ' Going through the ZoneSetting setter also rebuilds IndoorSettings over the cloned zone's
        ' children, which is why indoor units are not copied separately.
        newSettings.ZoneSetting = DirectCast(Me._zoneSetting.Clone, ZoneComposite)

        newSettings.LevelSetting = Me._levelSetting.Clone
        newSettings.DemandCollection = Me._demandCollection.Clone
        newSettings.MailSetting = Me._mailSetting.Clone
        newSettings.TccLinkSetting = Me.TccLinkSetting.Clone
        Dim jointSettings As JointSettingCollection = Me._jointSettings.Clone()
        newSettings.JointSettings.AddRange(jointSettings)


        Dim fSUnitSettings As FSUnitSettingCollection = Me._fsUnitSettings.Clone()
        newSettings.FSUnitSettings.AddRange(fSUnitSettings)
        Dim dummyCollection As DummyCollection = Me._dummyCollection.Clone
        newSettings.DummyCollection.AddRange(dummyCollection)
        newSettings.CentralControllerSetting = Me._centralControllerSetting.Clone

        newSettings.ControlCommunicationSetting = Me.ControlCommunicationSetting.Clone
        ' DigitalIOEquipmentSettings has no setter, so the copy is stored through the implicit
        ' backing field of the new instance.
        newSettings._DigitalIOEquipmentSettings = Me.DigitalIOEquipmentSettings.Clone
        newSettings.DemandControlSetting = Me.DemandControlSetting.Clone
        newSettings.BACnetSetting = Me.BACnetSetting.Clone
        newSettings.PeakCutSetting = Me.PeakCutSetting.Clone

        ' Set after the initializer; nothing in CloneableClone reads CountryType before this
        ' point.
        newSettings.CountryType = Me._countryType
        ' ZoneNameSetting has no Clone of its own; each name list's Clone copies its entries.
        newSettings.ZoneNameSetting.FloorNames.AddRange(Me._zoneNameSetting.FloorNames.Clone)
        newSettings.ZoneNameSetting.TenantNames.AddRange(Me._zoneNameSetting.TenantNames.Clone)
        newSettings.ZoneNameSetting.AreaNames.AddRange(Me._zoneNameSetting.AreaNames.Clone)
        newSettings.ZoneNameSetting.MonthlyReportTenants.AddRange(Me._zoneNameSetting.MonthlyReportTenants.Clone)
        For Each ioKit As IOKitInterface In Me._ioKitSettings
            newSettings.IOKitSettings.Add(DirectCast(ioKit.Clone, IOKitInterface))
        Next
        ' Replaces the WebBased layout the parameterless constructor built.
        newSettings.ControllerBuildInSetting = Me._controllerBuildInSetting.Clone

        ' Strings are immutable, so copying the log entries into the new list leaves the two lists
        ' independent.
        newSettings.Logs.AddRange(Me.Logs.ToArray)

        ' Options is get-only, so its cloned entries are appended to the new instance's empty
        ' list.
        newSettings.Options.AddRange(Me.Options.Clone)

        Return newSettings

    End Function
    ''' <summary>
    ''' Private explicit implementation of ICloneable.Clone, so the public typed Clone stays the one
    ''' callers see.
    ''' </summary>
    Private Function CloneClone() As Object Implements ICloneable.Clone
        Return Me.CloneableClone
    End Function


    ''新Uniqueが使われているかどうか
    Public ReadOnly Property UseEnhancedUniqueNo As Boolean
        Get
            ' Only TouchScreen128 uses the enhanced unique-number rule; every other system type
            ' uses the per-kind formulas.
            Select Case Me.SystemType
                Case SystemTypes.TouchScreen128
                    Return True
                Case Else
                    Return False
            End Select
        End Get
    End Property

    ''新SerialNoが使われているかどうか
    Public ReadOnly Property UseEnhancedSerialNo As Boolean
        Get
            ' Same test as UseEnhancedUniqueNo; only TouchScreen128 uses the enhanced serial
            ' search.
            Select Case Me.SystemType
                Case SystemTypes.TouchScreen128
                    Return True
                Case Else
                    Return False
            End Select
        End Get
    End Property

    ''' <summary>チャンネル単位指定ユニークNoを求める</summary>
    Private Function GetEnhancedInterfaceUniqueNo(ByVal ServerNo As Integer, ByVal interfaceNo As Integer, ByVal channelNo As Integer, ByVal ifFunction As IFFunctions) As Integer

        ' Decimal slots: 1,000,000 per interface kind, 10,000 per server, 100 per interface.
        Dim funcUnit As Integer = 1000000
        Dim serverUnit As Integer = 10000
        Dim ifUnit As Integer = 100

        ' For an ifFunction whose value is 2, server 3, interface 1 and channel 4, the result is
        ' 2,000,000 + 30,000 + 100 + 5 = 2,030,105. Numbers stay distinct only while channel + 1
        ' stays below 100, interface below 100 and server below 100.
        Return CInt(ifFunction) * funcUnit + ServerNo * serverUnit + interfaceNo * ifUnit + channelNo + 1

    End Function

    ''' <summary>チャンネル単位指定シリアルNoを求める</summary>
    Private Function GetEnhancedChannelSerialNo(ByVal channelNo As Integer, ByVal ioFunction As IOFunctions) As Integer

        ' serialNo is shared ByRef by both searches, so server serials follow the last built-in
        ' serial.
        Dim serialNo As Integer = 1
        Dim ans As Integer

        ' Built-in interfaces are searched first, pulse interfaces for PowerMeter and I/O
        ' interfaces otherwise.
        If GetChannelSerialNoFromBuiltIn(channelNo, {ioFunction}, serialNo, ans) Then
            Return ans

        Else
            ' The interface kind decides which unique-number range the server channels are
            ' compared against.
            Dim targetIF As IFFunctions = If(ioFunction = IOFunctions.PowerMeter, IFFunctions.Pulse, IFFunctions.DigitalIO)
            If GetChannelSerialNoFromServer(channelNo, {ioFunction}, targetIF, serialNo, ans) Then
                Return ans

            Else
                Return 0
            End If

        End If
    End Function
    ''' <summary>サーバー内SerialNoを取得</summary>
    ''' <returns>成否</returns>
    ''' <remarks>
    ''' 上限インサーバーIFPulse/IFDigitalIO配下のSerialを取得する。
    ''' 本体は対象外
    ''' </remarks>
    Private Function GetChannelSerialNoFromServer(ByVal channelNo As Integer, ByVal iOs As IOFunctions(), ByVal targetIF As IFFunctions _
, ByRef serialNo As Integer, ByRef result As Integer) As Boolean

        ' Every server in the collection is scanned, with no server-number filter, in collection
        ' order.
        For Each serverSetting As ServerSetting In Me.ServerSettings

            Dim ifSettings As New List(Of RelayInterface)
            ' ServerSetting Me.PulseInterfaceは本体パルスも含んでいる、IOのタイプによって処理分け(20120611)
            If CheckExistIO(iOs, IOFunctions.PowerMeter) Then
                Debug.Print("パルス入力検出！")

                ' For PowerMeter the pulse interfaces are listed, taking the built-in pulse
                ' interface at the same index on Japanese touch-screen systems; Debug.Print above
                ' runs only in debug builds.
                For iPulse As Integer = 0 To serverSetting.PulseCount - 1
                    'ライブサーバー対応(20120612)
                    If Me.CountryType = CountryTypes.Japan Then
                        'Japan
                        If Me.SystemType = SystemTypes.TouchScreen0Series OrElse Me.SystemType = SystemTypes.TouchScreen1Series Then
                            'TouchScreen
                            ifSettings.Add(Me.ControllerBuildInSetting.PulseInterface(iPulse))
                        Else
                            'それ以外
                            ifSettings.Add(serverSetting.PulseInterface(iPulse))
                        End If
                    Else
                        'Japan以外
                            ifSettings.Add(serverSetting.PulseInterface(iPulse))
                    End If
                Next

            Else

                ' Otherwise the server's digital-I/O interfaces are listed in order.
                For iDI As Integer = 0 To serverSetting.DigitalIOCount - 1
                    ifSettings.Add(serverSetting.DigitalIOInterface(iDI))
                Next
            End If

            For iIF As Integer = 0 To ifSettings.Count - 1

                Dim ifSetting As RelayInterface = ifSettings(iIF)

                For jChannel As Integer = 0 To ifSetting.Channels.Length - 1

                    ' A channel counts if its function is any of the requested ones, so several
                    ' functions share one serial sequence.
                    If CheckExistIO(iOs, ifSetting.Channels(jChannel).IOFunction) Then

                        ' The number is built from this server's No, the position within the list,
                        ' the channel position and the caller's targetIF, whichever list was built
                        ' above.
                        Dim uniqueNo As Integer = Me.GetInterfaceUniqueNo(serverSetting.No, iIF, jChannel, targetIF)

                        If uniqueNo = channelNo Then

                            result = serialNo
                            Return True

                        End If

                        ' serialNo is ByRef, so the caller sees how far counting got even when no
                        ' match is found.
                        serialNo += 1

                    End If
                Next
            Next
        Next

        ' False leaves result untouched; the caller treats it as not found.
        Return False
    End Function

    ''' <summary>コントローラー本体内SerialNoを取得</summary>
    ''' <returns>成否</returns>
    ''' <remarks>
    ''' 増設インパルスも含む
    ''' </remarks>
    Private Function GetChannelSerialNoFromBuiltIn(ByVal channelNo As Integer, ByVal iOs As IOFunctions(), ByRef serialNo As Integer, ByRef result As Integer) As Boolean

        ' Built-in interfaces are numbered as server 0; PowerMeter selects the built-in pulse
        ' interfaces and anything else the built-in I/O interfaces.
        Dim buildIns As New List(Of RelayInterface)
        ' The whole function list decides the choice, so a list that contains PowerMeter scans
        ' only pulse interfaces.
        If CheckExistIO(iOs, IOFunctions.PowerMeter) Then
            buildIns.AddRange(Me.ControllerBuildInSetting.IOInterfacePulse)
        Else
            buildIns.AddRange(Me.ControllerBuildInSetting.IOInterface)
        End If
        For iIF As Integer = 0 To buildIns.Count - 1

            Dim ifSetting As RelayInterface = buildIns(iIF)

            For jChannel As Integer = 0 To ifSetting.Channels.Length - 1

                If CheckExistIO(iOs, ifSetting.Channels(jChannel).IOFunction) Then

                    ' Uses the ControllerIO rule even for pulse interfaces. In the non-enhanced
                    ' rule the interface position drops out; in the enhanced rule it is kept.
                    Dim uniqueNo As Integer = Me.GetInterfaceUniqueNo(0, iIF, jChannel, IFFunctions.ControllerIO)

                    If uniqueNo = channelNo Then

                        result = serialNo
                        Return True

                    End If

                    ' Advancing the shared counter here lets GetChannelSerialNoFromServer continue
                    ' numbering after the last built-in channel.
                    serialNo += 1

                End If
            Next

        Next

        ' Reports no match; serialNo now holds one more than the count of matching built-in
        ' channels.
        Return False
    End Function

    ''' <summary>
    ''' Linear membership test; an empty array returns False, and a Nothing array makes For Each
    ''' throw.
    ''' </summary>
    Private Function CheckExistIO(ByVal iOs As IOFunctions(), ByVal targetIO As IOFunctions) As Boolean
        For Each io As IOFunctions In iOs
            If io = targetIO Then
                Return True
            End If
        Next
        Return False
    End Function
#End Region
    
End Class
End Namespace
