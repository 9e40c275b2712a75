Imports System.ComponentModel
Imports System.Xml.Serialization

Namespace Entity
    ''' <summary>
    ''' コントロールモード。Which operation modes, fan speeds, ventilation modes and set-point range
    ''' an indoor unit allows to be controlled.
    ''' </summary>
    Public Class ControlModeEntity
        Implements ICloneable, IEquatable(Of ControlModeEntity)

#Region " Properties "

        ''' <summary>
        ''' Each Mode flag allows one operation mode, and DefaultValue(False) keeps every disallowed
        ''' mode out of the XML. A new instance allows no mode at all.
        ''' </summary>
        <XmlAttribute(), DefaultValue(False)> Public Property ModeAuto() As Boolean
        <XmlAttribute(), DefaultValue(False)> Public Property ModeCool() As Boolean
        <XmlAttribute(), DefaultValue(False)> Public Property ModeHeat() As Boolean
        <XmlAttribute(), DefaultValue(False)> Public Property ModeDry() As Boolean
        <XmlAttribute(), DefaultValue(False)> Public Property ModeFan() As Boolean

        ''' <summary>設定温度下限</summary>
        <XmlAttribute()> Public Property TemperatureMIN() As Integer = 18
        ''' <summary>設定温度上限</summary>
        <XmlAttribute()> Public Property TemperatureMAX() As Integer = 29

        ''' <summary>風量設定</summary>
        <XmlAttribute(), DefaultValue(False)> Public Property AirCapacity() As Boolean
        ''' <summary>
        ''' These six flags each allow one fan speed. They are stored apart from the AirCapacity
        ''' switch above, and HasAirCapacity treats any one of the seven as enough.
        ''' </summary>
        <XmlAttribute(), DefaultValue(False)> Public Property AirCapacityAuto() As Boolean
        <XmlAttribute(), DefaultValue(False)> Public Property AirCapacityHH() As Boolean
        <XmlAttribute(), DefaultValue(False)> Public Property AirCapacityH() As Boolean
        <XmlAttribute(), DefaultValue(False)> Public Property AirCapacityL() As Boolean
        <XmlAttribute(), DefaultValue(False)> Public Property AirCapacityHP() As Boolean
        <XmlAttribute(), DefaultValue(False)> Public Property AirCapacityLP() As Boolean

        ''' <summary>風向設定</summary>
        <XmlAttribute(), DefaultValue(False)> Public Property AirDirection() As Boolean

        ''' <summary>第三換気（換気機器を使用する場合）</summary>
        <XmlAttribute(), DefaultValue(False)> Public Property VentilationStatus() As Boolean

        ''' <summary>
        ''' Each flag allows one ventilation mode. These five are exactly the ones
        ''' HasVentilationMode tests.
        ''' </summary>
        <XmlAttribute(), DefaultValue(False)> Public Property VentilationModeNormal() As Boolean
        <XmlAttribute(), DefaultValue(False)> Public Property VentilationModeHeat() As Boolean
        <XmlAttribute(), DefaultValue(False)> Public Property VentilationModeAuto() As Boolean
        <XmlAttribute(), DefaultValue(False)> Public Property VentilationMode24H() As Boolean
        <XmlAttribute(), DefaultValue(False)> Public Property VentilationModeNight() As Boolean

        ''' <summary>
        ''' These are the three ventilation fan speeds, tested together by HasVentilationCapacity.
        ''' </summary>
        <XmlAttribute(), DefaultValue(False)> Public Property VentilationCapacityH() As Boolean
        <XmlAttribute(), DefaultValue(False)> Public Property VentilationCapacityL() As Boolean
        <XmlAttribute(), DefaultValue(False)> Public Property VentilationCapacityU() As Boolean

        ''' <summary>True when fan speed setting or any fan speed is allowed.</summary>
        <XmlIgnore()> _
        Public ReadOnly Property HasAirCapacity() As Boolean
            Get
                ' OrElse stops at the first True flag. With all seven False, as in a new instance,
                ' the result is False. Only AirCapacityHP set still gives True.
                Return Me.AirCapacity OrElse Me.AirCapacityAuto OrElse Me.AirCapacityHH OrElse Me.AirCapacityH _
                    OrElse Me.AirCapacityL OrElse Me.AirCapacityHP OrElse Me.AirCapacityLP
            End Get
        End Property

        ''' <summary>True when any ventilation mode is allowed.</summary>
        <XmlIgnore()> _
        Public ReadOnly Property HasVentilationMode() As Boolean
            Get
                ' VentilationStatus is not part of this test. A unit with VentilationStatus True
                ' and no mode flag set therefore reports False here.
                Return Me.VentilationModeNormal OrElse Me.VentilationModeHeat OrElse Me.VentilationModeAuto _
                    OrElse Me.VentilationMode24H OrElse Me.VentilationModeNight
            End Get
        End Property

        ''' <summary>True when any ventilation fan speed is allowed.</summary>
        <XmlIgnore()> _
        Public ReadOnly Property HasVentilationCapacity() As Boolean
            Get
                ' This follows the same pattern over the three ventilation capacities. For
                ' example, only VentilationCapacityU True gives True.
                Return Me.VentilationCapacityH OrElse Me.VentilationCapacityL OrElse Me.VentilationCapacityU
            End Get
        End Property

#End Region

#Region " Clone "

        ''' <summary>
        ''' This is the typed wrapper over CloneableClone, so callers get a ControlModeEntity
        ''' without a cast.
        ''' </summary>
        Public Function Clone() As ControlModeEntity
            Return DirectCast(Me.CloneableClone(), ControlModeEntity)
        End Function

        Protected Function CloneableClone() As Object Implements ICloneable.Clone
            ' Every property is a value, so a member-wise copy shares nothing.
            Return Me.MemberwiseClone()
        End Function

#End Region

#Region " IEquatable "

        Public Overrides Function Equals(ByVal obj As Object) As Boolean
            ' TryCast gives Nothing for Nothing or for any other type, and the typed overload
            ' answers that with False. So this override never throws on a foreign object.
            Return Me.Equals(TryCast(obj, ControlModeEntity))
        End Function

        ''' <summary>Equal when every stored property is equal.</summary>
        Public Overloads Function Equals(ByVal other As ControlModeEntity) As Boolean Implements IEquatable(Of ControlModeEntity).Equals
            ' A Nothing argument is unequal rather than an error, which keeps Equals usable in
            ' collections that hold Nothing.
            If other Is Nothing Then
                Return False
            End If
            ' The chain covers the 24 stored properties; the three Has properties are derived from
            ' them and are not compared. AndAlso stops at the first pair that differs.
            Return Me.ModeAuto = other.ModeAuto AndAlso Me.ModeCool = other.ModeCool AndAlso Me.ModeHeat = other.ModeHeat _
                AndAlso Me.ModeDry = other.ModeDry AndAlso Me.ModeFan = other.ModeFan _
                AndAlso Me.TemperatureMIN = other.TemperatureMIN AndAlso Me.TemperatureMAX = other.TemperatureMAX _
                AndAlso Me.AirCapacity = other.AirCapacity AndAlso Me.AirCapacityAuto = other.AirCapacityAuto _
                AndAlso Me.AirCapacityHH = other.AirCapacityHH AndAlso Me.AirCapacityH = other.AirCapacityH _
                AndAlso Me.AirCapacityL = other.AirCapacityL AndAlso Me.AirCapacityHP = other.AirCapacityHP _
                AndAlso Me.AirCapacityLP = other.AirCapacityLP AndAlso Me.AirDirection = other.AirDirection _
                AndAlso Me.VentilationStatus = other.VentilationStatus _
                AndAlso Me.VentilationModeNormal = other.VentilationModeNormal AndAlso Me.VentilationModeHeat = other.VentilationModeHeat _
                AndAlso Me.VentilationModeAuto = other.VentilationModeAuto AndAlso Me.VentilationMode24H = other.VentilationMode24H _
                AndAlso Me.VentilationModeNight = other.VentilationModeNight _
                AndAlso Me.VentilationCapacityH = other.VentilationCapacityH AndAlso Me.VentilationCapacityL = other.VentilationCapacityL _
                AndAlso Me.VentilationCapacityU = other.VentilationCapacityU
        End Function

        Public Overrides Function GetHashCode() As Integer
            ' Only the two temperatures feed the hash, so any two instances that Equals calls
            ' equal hash alike. Instances that differ only in their flags share a hash. With the
            ' defaults, 18 Xor (29 << 8) = 18 Xor 7424 = 7442.
            Return Me.TemperatureMIN.GetHashCode() Xor (Me.TemperatureMAX.GetHashCode() << 8)
        End Function

#End Region

    End Class
End Namespace
