' Holds one system's configuration as a plain settings object meant for XML serialization: system,
' server and country types, character set, file paths, network defaults, connectable unit and
' model lists, and free-form options as key-value pairs. The list properties are read-only and
' created with the object, so they are filled in place rather than replaced.
Imports System.ComponentModel
Imports VALRIVIA.Framework
Imports System.Xml.Serialization

Namespace Entity

    Public Class BmsEntity

        Public Property SystemType As SystemTypes
        Public Property ServerType As ServerTypes
        Public Property CountryType As CountryTypes

        ''' <summary>
        ''' Excluded from XML because it is derived from Charset on each read; an unknown charset
        ''' name makes Encoding.GetEncoding throw.
        ''' </summary>
        <XmlIgnore()> _
        Public ReadOnly Property Encoding As System.Text.Encoding
            Get
                Return System.Text.Encoding.GetEncoding(Charset)
            End Get
        End Property

        Public Property Charset As String = "utf-8"

        ''' <summary>
        ''' With this default, the XML serializer omits the element when the value is an empty
        ''' string.
        ''' </summary>
        <DefaultValue("")> _
        Public Property SystemCharset As String = ""

        Public Property FileExtension As String = String.Empty
        Public Property ExclusionString As String = String.Empty

        Public Property TemplateFilePath As String = String.Empty
        Public Property AddressFilePath As String = String.Empty

        Public Property ConnectionString As String = String.Empty


        ''' <summary>
        ''' ボイラーを接続可能かを表します。
        ''' </summary>
        Public Property IsConnectableHeater As Boolean
        Public Property IsConnectableHumidifier As Boolean

        Public Property IsSelectablePowerSupply As Boolean

        Public Property DefaultNameFormat As String = String.Empty

        <XmlArrayItem("Address", GetType(String))> _
        Public ReadOnly Property DefaultAddress As New List(Of String)

        Public Property DefaultIpAddress As String = String.Empty
        Public Property DefaultNetMask As String = String.Empty
        Public Property DefaultGateway As String = String.Empty

        Public Property DefaultSmtpPort As Integer = 25
        Public Property DefaultPop3Port As Integer = 110

        Public Property ReportClearFile As String = String.Empty


        ''' <summary>
        ''' The serializer writes this flag only when it is False, and a missing element leaves the
        ''' initializer's True in place.
        ''' </summary>
        <DefaultValue(True)> _
        Public Property CanIpChangeable As Boolean = True
        Public Property CanPowerRestorationSetting As Boolean
        Public Property CanEngineerFileCreate As Boolean

        Public Property MaximumIndoorCount As Integer

        <XmlArrayItem("Unit", GetType(UnitTypes))> _
        Public ReadOnly Property ConnectableIndoorUnit As New List(Of UnitTypes)

        <XmlArrayItem("Model", GetType(ModelTypes))> _
        Public ReadOnly Property ConnectableIndoorModel() As New List(Of ModelTypes)

        <XmlArrayItem("Unit", GetType(UnitTypes))> _
        Public ReadOnly Property ConnectableOutdoorUnit As New List(Of UnitTypes)

        Public Property Tolerance As String = String.Empty

        Public Property ReportDirectory As String = String.Empty

        ''' <summary>
        ''' Serialized as an Options element with one Option child per entry; lookups by key go
        ''' through KeyValueCollection.GetKeyValueEntity.
        ''' </summary>
        <XmlArray("Options"), XmlArrayItem("Option", GetType(KeyValueEntity))>
        Public ReadOnly Property Options As New KeyValueCollection

    End Class


End Namespace
