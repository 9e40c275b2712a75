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
            Case SystemTypes.MultiRemote, SystemTypes.MultiRemote, SystemTypes.MultiRemote, SystemTypes.MultiRemote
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

End Class
End Namespace
