Imports Midarel.Entity
Namespace Utility
''' <summary>
''' Per-system upper limits for indoor units, power-meter interfaces and object serial numbers.
''' Callers read them only through the shared getters.
''' </summary>
Public Class ConstUtility
    Private Const IndoorMaxUnitToServer As Integer = 256
    Private Const IndoorMaxUnitToServerTsc As Integer = 512
    Private Const IndoorMaxUnitToServerTsc128 As Integer = 128
    Private Const IndoorMaxUnitToServerCm As Integer = 128
    Private Const IndoorMaxUnitToServerBac As Integer = 128
    Private Const IndoorMaxUnitToServerBacIF As Integer = 64
    Private Const IndoorMaxUnitToServerMultiRemote = 128
    Private Const IndoorMaxFamily As Integer = 8
    Private Const InterfaceMaxPowerMeter As Integer = 32
    Private Const InterfaceMaxPowerMeterTsc As Integer = 64
    Private Const InterfaceMaxPowerMeterTsc128 As Integer = 40
    Private Const MaxObjectSerialNo = 188

    ''' <summary>
    ''' Same as passing isALL False, so the BACnet family multiplier is never applied here.
    ''' </summary>
    Public Shared Function GetMaxIndoor(ByVal settings As Settings) As Integer
        Return GetMaxIndoor(settings, False)
    End Function

    ''' <summary>
    ''' A system type not listed gets 256. GMSA shares the central-manager limit of 128.
    ''' </summary>
    Public Shared Function GetMaxIndoor(ByVal settings As Settings, ByVal isALL As Boolean) As Integer
        Dim maxIndoor As Integer = 0

        Select Case settings.SystemType
            Case SystemTypes.TouchScreen0Series, SystemTypes.TouchScreen1Series
                maxIndoor = IndoorMaxUnitToServerTsc
            Case SystemTypes.TouchScreen128
                maxIndoor = IndoorMaxUnitToServerCm
            Case SystemTypes.MultiRemote
                maxIndoor = IndoorMaxUnitToServerMultiRemote
            Case SystemTypes.BACnet
                If settings.ServerType = ServerTypes.Ifbn640tl Then
                    maxIndoor = IndoorMaxUnitToServerBacIF
                Else
                    maxIndoor = IndoorMaxUnitToServerBac
                End If
                ' Only with isALL and the eight-count type is the BACnet limit multiplied by the
                ' family size: 128 × 8 = 1024, or 64 × 8 = 512 for the BACnet interface server.
                If isALL = True Then
                    If settings.BACnetSetting.IndoorCountType = IndoorCountTypes.Both Then
                        maxIndoor = maxIndoor * IndoorMaxFamily
                    End If
                End If
            Case SystemTypes.Compliant
                maxIndoor = IndoorMaxUnitToServerCm
            Case Else
                maxIndoor = IndoorMaxUnitToServer
        End Select

        Return maxIndoor
    End Function

    Public Shared Function GetMaxFamily() As Integer
        Return IndoorMaxFamily
    End Function

    ''' <summary>
    ''' Central manager gets the 40-meter limit and unlisted types get 32.
    ''' </summary>
    Public Shared Function GetMaxInterfacePowerMeter(ByVal settings As Settings) As Integer
        Select Case settings.SystemType
            Case SystemTypes.TouchScreen0Series, SystemTypes.TouchScreen1Series
                Return InterfaceMaxPowerMeterTsc
            Case SystemTypes.TouchScreen128
                Return InterfaceMaxPowerMeterTsc128
            Case Else
                Return InterfaceMaxPowerMeter
        End Select
    End Function

    Public Shared Function GetMaxObjectSerialNo() As Integer
        Return MaxObjectSerialNo
    End Function

    ' Limits of the settings editor's grid views, the same numbers the settings sheets use
    ' (IndoorSheets, OutdoorSheets, CustomSheets, ZoneNameSheets, DigitalIOEquipmentSheets).
    Private Const IndoorMaxSameLine As Integer = 64
    Private Const OutdoorMaxSameLine As Integer = 24
    Private Const OutdoorCautionCount As Integer = 16
    Private Const OutdoorMaxParentUnit As Integer = 48
    Private Const OutdoorMaxParentUnitTsc As Integer = 24
    Private Const OutdoorMaxParentUnitBac As Integer = 64
    Private Const OutdoorMaxSerialNoTsc As Integer = 512
    Private Const OutdoorMaxSerialNoTscCT As Integer = 64 * 3
    Private Const OutdoorMaxSerialNoCm As Integer = 48
    Private Const OutdoorMaxSerialNoBac As Integer = 8 * 8 + 3
    Private Const OutdoorNoCustomIndoor As Integer = 61
    Private Const OutdoorNoGeneralPurpose As Integer = 62
    Private Const OutdoorNoHeatExchange As Integer = 63
    Private Const MultiLineAddressMaximum As Integer = 28
    Private Const MaxDigitalIOEquipment As Integer = 60

    ''' <summary>
    ''' Indoor units on one interface (line).
    ''' </summary>
    Public Shared Function GetIndoorMaxSameLine(ByVal settings As Settings) As Integer
        Return IndoorMaxSameLine
    End Function

    ''' <summary>
    ''' Indoor units the checker allows on one interface; the same limit whatever the interface and
    ''' the mode.
    ''' </summary>
    Public Shared Function GetIndoorLimitedMaxConnectLine(ByVal settings As Settings, ByVal interfaceNo As Integer, ByVal isSecretMode As Boolean) As Integer
        Return GetIndoorMaxSameLine(settings)
    End Function

    ''' <summary>
    ''' Indoor units with one line address (unit numbers 1 to this).
    ''' </summary>
    Public Shared Function GetIndoorMaxSameAddress(ByVal isStandardTccLink As Boolean, ByVal settings As Settings, ByVal isSecretMode As Boolean) As Integer
        Return IndoorMaxSameLine
    End Function

    ''' <summary>
    ''' Units of one family (a parent and its children); the family size of GetMaxFamily().
    ''' </summary>
    Public Shared Function GetMaxFamily(ByVal isStandardTccLink As Boolean, ByVal supportT2cLink As Boolean, ByVal isSecretMode As Boolean) As Integer
        Return IndoorMaxFamily
    End Function

    ''' <summary>
    ''' Outdoor units on one interface: more is an error.
    ''' </summary>
    Public Shared Function GetOutdoorMaxSameLine(ByVal settings As Settings) As Integer
        Return OutdoorMaxSameLine
    End Function

    ''' <summary>
    ''' Outdoor units on one interface above which the user is asked to confirm.
    ''' </summary>
    Public Shared Function GetOutdoorDefaultMaxSameLine(ByVal settings As Settings, ByVal interfaceNo As Integer, ByVal isSecretMode As Boolean) As Integer
        Return OutdoorCautionCount
    End Function

    ''' <summary>
    ''' Outdoor units the checker allows on one interface.
    ''' </summary>
    Public Shared Function GetOutdoorLimitedMaxConnectLine(ByVal settings As Settings, ByVal interfaceNo As Integer, ByVal isSecretMode As Boolean) As Integer
        Return GetOutdoorMaxSameLine(settings)
    End Function

    ''' <summary>
    ''' Outdoor (parent) units of the settings: 24 per TCS-Net interface on touch screens, 64 on
    ''' BACnet, the model's maximum on multi remote, 48 elsewhere.
    ''' </summary>
    Public Shared Function GetOutdoorMaxParentUnit(ByVal settings As Settings) As Integer
        Select Case settings.SystemType
            Case SystemTypes.TouchScreen, SystemTypes.TouchScreen0Series, SystemTypes.TouchScreen1Series, SystemTypes.TouchScreen128
                Return OutdoorMaxParentUnitTsc * settings.ControllerSetting.TcsNetCount
            Case SystemTypes.BACnet
                Return OutdoorMaxParentUnitBac
            Case SystemTypes.MultiRemote
                Return New Manager.SystemModelDefaultManager().GetSystemModelDefault(settings.SystemType, settings.SystemModelNo).MaximumAllOutdoorCount
            Case Else
                Return OutdoorMaxParentUnit
        End Select
    End Function

    ''' <summary>
    ''' Largest outdoor local serial number (see OutdoorSheets.MaxSerialNo).
    ''' </summary>
    Public Shared Function GetOutdoorMaxSerialNo(ByVal settings As Settings) As Integer
        Select Case settings.SystemType
            Case SystemTypes.TouchScreen, SystemTypes.TouchScreen1Series
                Return If(SettingUtility.CheckTouchScreenNewVersion(settings), OutdoorMaxSerialNoTscCT, OutdoorMaxSerialNoTsc)
            Case SystemTypes.TouchScreen128, SystemTypes.Compliant, SystemTypes.Compliant0Series, SystemTypes.Compliant1Series
                Return OutdoorMaxSerialNoCm
            Case SystemTypes.BACnet
                Return OutdoorMaxSerialNoBac
            Case SystemTypes.MultiRemote
                Return New Manager.SystemModelDefaultManager().GetSystemModelDefault(settings.SystemType, settings.SystemModelNo).MaximumAllOutdoorCount
            Case Else
                Return OutdoorMaxSerialNoTsc
        End Select
    End Function

    ''' <summary>
    ''' Outdoor number of a custom or generic indoor unit: 62 for general-purpose and equipment
    ''' packages, 63 for heat exchangers, 61 for the others.
    ''' </summary>
    Public Shared Function GetCustomOutdoorNo(ByVal settings As Settings, ByVal modelType As ModelTypes) As Integer
        Select Case modelType
            Case ModelTypes.GeneralPurpose, ModelTypes.EquipmentPackage
                Return OutdoorNoGeneralPurpose
            Case ModelTypes.HeatExchange
                Return OutdoorNoHeatExchange
            Case Else
                Return OutdoorNoCustomIndoor
        End Select
    End Function

    ''' <summary>
    ''' The outdoor numbers kept for custom and generic indoor units; none on the newer touch screen.
    ''' </summary>
    Public Shared Function GetCustomOutdoorNos(ByVal settings As Settings) As Integer()
        If SettingUtility.CheckTouchScreenNewVersion(settings) Then Return New Integer() {}
        Return New Integer() {OutdoorNoCustomIndoor, OutdoorNoGeneralPurpose, OutdoorNoHeatExchange}
    End Function

    Public Shared Function IsCustomOutdoorNo(ByVal settings As Settings, ByVal no As Integer) As Boolean
        Return GetCustomOutdoorNos(settings).Contains(no)
    End Function

    ''' <summary>
    ''' Zone names of one kind (see ZoneNameSheets): 512 on touch screens, 128 on the 128 touch
    ''' screen, else 32, and 64 areas.
    ''' </summary>
    Public Shared Function GetMaxZoneName(ByVal settings As Settings, ByVal type As ZoneNameItems) As Integer
        Select Case settings.SystemType
            Case SystemTypes.TouchScreen0Series, SystemTypes.TouchScreen1Series
                Return 512
            Case SystemTypes.TouchScreen128
                Return 128
            Case Else
                Return If(type = ZoneNameItems.Area, 64, 32)
        End Select
    End Function

    Public Shared Function GetMaxDigitalIOEquipment() As Integer
        Return MaxDigitalIOEquipment
    End Function

    ''' <summary>
    ''' The legacy units on a TCC link interface that limit its unit count: the legacy outdoor units
    ''' when there are any, else the legacy indoor units, each with their count.
    ''' </summary>
    Public Shared Function GetLegacyUnitCountLimitFactor(ByVal settings As Settings, ByVal interfaceNo As Integer) As KeyValuePair(Of UnitCountLimitFactor, Integer)
        Dim outdoors As Integer = settings.OutdoorSettings.Where(Function(o) o.InterfaceNo = interfaceNo AndAlso o.TccLinkDecisionType = TccLinkDecisionType.Legacy).Count()
        If outdoors > 0 Then Return New KeyValuePair(Of UnitCountLimitFactor, Integer)(UnitCountLimitFactor.Outdoor, outdoors)
        Dim indoors As Integer = settings.ZoneSetting.GetIndoorList().Where(Function(i) i.InterfaceNo = interfaceNo AndAlso i.TccLinkDecisionType = TccLinkDecisionType.Legacy).Count()
        If indoors > 0 Then Return New KeyValuePair(Of UnitCountLimitFactor, Integer)(UnitCountLimitFactor.Indoor, indoors)
        Return New KeyValuePair(Of UnitCountLimitFactor, Integer)(UnitCountLimitFactor.None, 0)
    End Function

    ''' <summary>
    ''' A multi unit's line address held between 1 and 28 (0, not set, stays 0); on the standard
    ''' (T2C) link a multi system takes two addresses, so an even address goes down to the odd one
    ''' below it. Callers pass checkT2cLink False; True is taken the same way.
    ''' </summary>
    Public Shared Function WithInLineAddressMulti(ByVal type As TccLinkDecisionType, ByVal lineAddress As Integer, ByVal checkT2cLink As Boolean) As Integer
        If lineAddress <= 0 Then Return 0
        Dim result As Integer = Math.Max(1, Math.Min(lineAddress, MultiLineAddressMaximum))
        If type = TccLinkDecisionType.Standard AndAlso result Mod 2 = 0 Then result -= 1
        Return result
    End Function

End Class
End Namespace
