' Holds the settings that demand control applies to one indoor side: two capacities, two
' permission values, four integer temperature limits, a comfort type and a cut-off level. The
' constructor gives each property a starting value. XML serialization writes the two capacities
' and TargetFunction as attributes and the rest as child elements. Clone, Equals and GetHashCode
' each walk the same ten properties, so a property added to the class has to be added to all three
' and to the constructor for copies and comparisons to stay consistent.
Imports System.ComponentModel
Imports VALRIVIA.Framework
Imports System.Xml.Serialization

Namespace Entity
Public Class DemandControlIndoorSetting
    Implements ICloneable
    Implements IEquatable(Of DemandControlIndoorSetting)

    ''' <summary>
    ''' Sets every property explicitly, so two freshly built instances compare Equal and hash alike
    ''' before anything is assigned.
    ''' </summary>
    Public Sub New()
        Me.CoolingCapacity = 0
        Me.HeatingCapacity = 0
        Me.TargetFunction = Permissions.NotAllowed
        Me.TargetControl = Permissions.NotAllowed
        Me.MinLimitTemperatureForCoolingAndDry = 0
        Me.MaxLimitTemperatureForHeating = 0
        Me.ComfortType = DemandControlComfortType.Normal
        Me.MaxLimitIntakeTemperatureForCooling = 0
        Me.MinLimitIntakeTemperatureForHeating = 0
        Me.CutOffLevel = DemandControlCutOffLevel.None
    End Sub

#Region " Public Property "

    <XmlAttribute(), DefaultValue(0)> _
    Public Property CoolingCapacity() As Double

    <XmlAttribute(), DefaultValue(0)> _
    Public Property HeatingCapacity() As Double

    ''' <summary>
    ''' Serialized as an XML attribute named Function rather than TargetFunction, so stored
    ''' documents must use that name.
    ''' </summary>
    <XmlAttribute("Function"), DefaultValue(0)> _
    Public Property TargetFunction() As Permissions

    <DefaultValue(0)> _
    Public Property TargetControl() As Permissions

    <DefaultValue(0)> _
    Public Property MinLimitTemperatureForCoolingAndDry() As Integer

    <DefaultValue(0)> _
    Public Property MaxLimitTemperatureForHeating() As Integer

    <DefaultValue(0)> _
    Public Property ComfortType() As DemandControlComfortType

    <DefaultValue(0)> _
    Public Property MaxLimitIntakeTemperatureForCooling() As Integer

    <DefaultValue(0)> _
    Public Property MinLimitIntakeTemperatureForHeating() As Integer

    <DefaultValue(0)> _
    Public Property CutOffLevel() As DemandControlCutOffLevel

#End Region

#Region " Public Methods "

    ''' <summary>
    ''' Typed wrapper over the ICloneable implementation; the cast cannot fail because
    ''' CloneableClone always builds a DemandControlIndoorSetting.
    ''' </summary>
    Public Overloads Function Clone() As DemandControlIndoorSetting
        Return CType(CloneableClone(), DemandControlIndoorSetting)
    End Function

    Protected Function CloneableClone() As Object _
                                               Implements ICloneable.Clone
        ' Copies each of the ten properties by plain assignment, the same set Equals compares, so
        ' a clone always compares Equal to its source.
        Return New DemandControlIndoorSetting() With {
            .CoolingCapacity = Me.CoolingCapacity,
            .HeatingCapacity = Me.HeatingCapacity,
            .TargetFunction = Me.TargetFunction,
            .TargetControl = Me.TargetControl,
            .MinLimitTemperatureForCoolingAndDry = Me.MinLimitTemperatureForCoolingAndDry,
            .MaxLimitTemperatureForHeating = Me.MaxLimitTemperatureForHeating,
            .ComfortType = Me.ComfortType,
            .MaxLimitIntakeTemperatureForCooling = Me.MaxLimitIntakeTemperatureForCooling,
            .MinLimitIntakeTemperatureForHeating = Me.MinLimitIntakeTemperatureForHeating,
            .CutOffLevel = Me.CutOffLevel
        }
    End Function

    Public Overrides Function Equals(ByVal obj As Object) As Boolean
        ' TryCast yields Nothing for Nothing or for any other type, and the typed overload turns
        ' that into False, so this overload never throws.
        Return Me.Equals(TryCast(obj, DemandControlIndoorSetting))
    End Function

    Public Overloads Function Equals(ByVal other As DemandControlIndoorSetting) As Boolean _
                                Implements IEquatable(Of DemandControlIndoorSetting).Equals

        If other Is Nothing Then
            Return False
        End If
        ' AndAlso stops at the first differing property. Double.Equals treats NaN as equal to NaN,
        ' unlike the = operator, so two settings holding NaN capacities still compare Equal.
        Return Me.CoolingCapacity.Equals(other.CoolingCapacity) _
            AndAlso Me.HeatingCapacity.Equals(other.HeatingCapacity) _
            AndAlso Me.TargetFunction.Equals(other.TargetFunction) _
            AndAlso Me.TargetControl.Equals(other.TargetControl) _
            AndAlso Me.MinLimitTemperatureForCoolingAndDry.Equals(other.MinLimitTemperatureForCoolingAndDry) _
            AndAlso Me.MaxLimitTemperatureForHeating.Equals(other.MaxLimitTemperatureForHeating) _
            AndAlso Me.ComfortType.Equals(other.ComfortType) _
            AndAlso Me.MaxLimitIntakeTemperatureForCooling.Equals(other.MaxLimitIntakeTemperatureForCooling) _
            AndAlso Me.MinLimitIntakeTemperatureForHeating.Equals(other.MinLimitIntakeTemperatureForHeating) _
            AndAlso Me.CutOffLevel.Equals(other.CutOffLevel)

    End Function

    Public Overrides Function GetHashCode() As Integer
        ' XOR of the property hashes keeps Equal settings on equal hashes. Int32 hashes are the
        ' value itself, so heating limits of 30 and 20 hash the same as 20 and 30 swapped, and
        ' only Equals separates them.
        Return Me.CoolingCapacity.GetHashCode() _
            Xor Me.HeatingCapacity.GetHashCode() _
            Xor Me.TargetFunction.GetHashCode() _
            Xor Me.TargetControl.GetHashCode() _
            Xor Me.MinLimitTemperatureForCoolingAndDry.GetHashCode() _
            Xor Me.MaxLimitTemperatureForHeating.GetHashCode() _
            Xor Me.ComfortType.GetHashCode() _
            Xor Me.MaxLimitIntakeTemperatureForCooling.GetHashCode() _
            Xor Me.MinLimitIntakeTemperatureForHeating.GetHashCode() _
            Xor Me.CutOffLevel.GetHashCode()
    End Function

#End Region

End Class
End Namespace
