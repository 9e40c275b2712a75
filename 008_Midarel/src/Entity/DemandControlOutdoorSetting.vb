' Holds the cooling and heating capacity that demand control uses for the outdoor side, both
' written as XML attributes. Clone, Equals and GetHashCode cover exactly these two properties and
' must change together if another is added.
Imports System.ComponentModel
Imports VALRIVIA.Framework
Imports System.Xml.Serialization

Namespace Entity
Public Class DemandControlOutdoorSetting
    Implements ICloneable
    Implements IEquatable(Of DemandControlOutdoorSetting)

    Public Sub New()
        Me.CoolingCapacity = 0
        Me.HeatingCapacity = 0
    End Sub

#Region " Public Property "

    <XmlAttribute(), DefaultValue(0)> _
    Public Property CoolingCapacity() As Double

    <XmlAttribute(), DefaultValue(0)> _
    Public Property HeatingCapacity() As Double

#End Region

#Region " Public Methods "

    Public Overloads Function Clone() As DemandControlOutdoorSetting
        Return CType(CloneableClone(), DemandControlOutdoorSetting)
    End Function

    Protected Function CloneableClone() As Object _
                                               Implements ICloneable.Clone
        ' Both values are Doubles, so the copy is fully independent of its source.
        Return New DemandControlOutdoorSetting() With {
            .CoolingCapacity = Me.CoolingCapacity,
            .HeatingCapacity = Me.HeatingCapacity
        }
    End Function

    Public Overrides Function Equals(ByVal obj As Object) As Boolean
        ' Nothing or another type becomes Nothing through TryCast, and the typed overload then
        ' returns False.
        Return Me.Equals(TryCast(obj, DemandControlOutdoorSetting))
    End Function

    Public Overloads Function Equals(ByVal other As DemandControlOutdoorSetting) As Boolean _
                                Implements IEquatable(Of DemandControlOutdoorSetting).Equals

        If other Is Nothing Then
            Return False
        End If
        Return Me.CoolingCapacity.Equals(other.CoolingCapacity) _
            AndAlso Me.HeatingCapacity.Equals(other.HeatingCapacity)

    End Function

    Public Overrides Function GetHashCode() As Integer
        ' Equal capacities hash equally. Swapped values, such as cooling 5 and heating 3 against 3
        ' and 5, can give the same XOR, and only Equals tells them apart.
        Return Me.CoolingCapacity.GetHashCode() _
             Xor Me.HeatingCapacity.GetHashCode()
    End Function

#End Region

End Class
End Namespace
