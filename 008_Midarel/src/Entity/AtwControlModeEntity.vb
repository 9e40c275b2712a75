Imports System.ComponentModel
Imports System.Xml.Serialization

Namespace Entity
    ''' <summary>
    ''' ATW（エア・トゥ・ウォーター）コントロールモード。Which modes, zones and options an
    ''' air-to-water unit allows, with the set-point and control temperature ranges of zone 1,
    ''' zone 2 and hot water. MIN and MAX are stored as given.
    ''' </summary>
    Public Class AtwControlModeEntity
        Implements ICloneable

#Region " Properties "

        ''' <summary>
        ''' XmlSerializer writes this attribute only when True, since False matches
        ''' DefaultValue(False); an absent attribute reads back as False.
        ''' </summary>
        <XmlAttribute(), DefaultValue(False)> Public Property ModeHeat() As Boolean
        <XmlAttribute(), DefaultValue(False)> Public Property ModeCool() As Boolean
        ''' <summary>水温制御（ModeRoomTemp と排他）</summary>
        <XmlAttribute(), DefaultValue(False)> Public Property ModeWaterTemp() As Boolean
        ''' <summary>室温制御（ModeWaterTemp と排他）</summary>
        <XmlAttribute(), DefaultValue(False)> Public Property ModeRoomTemp() As Boolean

        ''' <summary>
        ''' InitializeAtwControlModeEntity turns on only UseZone1, so UseZone2 and UseHotWater stay
        ''' False even though their ranges are filled in.
        ''' </summary>
        <XmlAttribute(), DefaultValue(False)> Public Property UseZone1() As Boolean
        <XmlAttribute(), DefaultValue(False)> Public Property UseZone2() As Boolean
        <XmlAttribute(), DefaultValue(False)> Public Property UseHotWater() As Boolean

        ''' <summary>
        ''' InitializeAtwControlModeEntity leaves every option flag False.
        ''' </summary>
        <XmlAttribute(), DefaultValue(False)> Public Property OptionAutoTemp() As Boolean
        <XmlAttribute(), DefaultValue(False)> Public Property OptionNightSetback() As Boolean
        <XmlAttribute(), DefaultValue(False)> Public Property OptionFrostProtection() As Boolean
        <XmlAttribute(), DefaultValue(False)> Public Property OptionAntiBacteria() As Boolean

        ''' <summary>
        ''' Values are in the caller's temperature unit: InitializeAtwControlModeEntity with
        ''' Fahrenheit and water control turns 20 and 55 °C into Math.Round(20*9/5+32) = 68 and 131.
        ''' </summary>
        <XmlAttribute(), DefaultValue(0)> Public Property Zone1HeatingTempSettingMIN() As Integer
        <XmlAttribute(), DefaultValue(0)> Public Property Zone1HeatingTempSettingMAX() As Integer
        <XmlAttribute(), DefaultValue(0)> Public Property Zone2HeatingTempSettingMIN() As Integer
        <XmlAttribute(), DefaultValue(0)> Public Property Zone2HeatingTempSettingMAX() As Integer
        ''' <summary>
        ''' Room control starts cooling at 18 to 30 °C, which Fahrenheit rounds from 64.4 to 64 and
        ''' 86.
        ''' </summary>
        <XmlAttribute(), DefaultValue(0)> Public Property Zone1CoolingTempSettingMIN() As Integer
        <XmlAttribute(), DefaultValue(0)> Public Property Zone1CoolingTempSettingMAX() As Integer
        <XmlAttribute(), DefaultValue(0)> Public Property Zone2CoolingTempSettingMIN() As Integer
        <XmlAttribute(), DefaultValue(0)> Public Property Zone2CoolingTempSettingMAX() As Integer
        <XmlAttribute(), DefaultValue(0)> Public Property HotWaterTempSettingMIN() As Integer
        <XmlAttribute(), DefaultValue(0)> Public Property HotWaterTempSettingMAX() As Integer
        ''' <summary>
        ''' Control ranges start at 20 to 55 for both zones and at 40 to 75 for hot water, whichever
        ''' control mode is chosen.
        ''' </summary>
        <XmlAttribute(), DefaultValue(0)> Public Property Zone1ControlTempMIN() As Integer
        <XmlAttribute(), DefaultValue(0)> Public Property Zone1ControlTempMAX() As Integer
        <XmlAttribute(), DefaultValue(0)> Public Property Zone2ControlTempMIN() As Integer
        <XmlAttribute(), DefaultValue(0)> Public Property Zone2ControlTempMAX() As Integer
        ''' <summary>
        ''' A value of 0 matches DefaultValue(0), so it is left out of the XML and reads back as 0.
        ''' </summary>
        <XmlAttribute(), DefaultValue(0)> Public Property HotWaterControlTempMIN() As Integer
        <XmlAttribute(), DefaultValue(0)> Public Property HotWaterControlTempMAX() As Integer

#End Region

#Region " Clone "

        ''' <summary>
        ''' Typed wrapper over ICloneable.Clone; both return the same member-wise copy.
        ''' </summary>
        Public Function Clone() As AtwControlModeEntity
            Return DirectCast(Me.CloneableClone(), AtwControlModeEntity)
        End Function

        ''' <summary>
        ''' Protected, so the untyped copy is reached only through an ICloneable reference or the
        ''' typed Clone.
        ''' </summary>
        Protected Function CloneableClone() As Object Implements ICloneable.Clone
            ' Every property is a value, so a member-wise copy shares nothing.
            Return Me.MemberwiseClone()
        End Function

#End Region

    End Class
End Namespace
