Imports System.ComponentModel
Imports System.Xml.Serialization

Namespace Entity
    ''' <summary>
    ''' Demand thresholds of one outdoor unit for peak-cut control, one for each of the four
    ''' electric energy levels of <see cref="PeakCutSetting"/>.
    ''' </summary>
    Public Class PeakCutDemandSetting
        Implements ICloneable

        <XmlAttribute(), DefaultValue(0)> _
        Public Property DemandThreshold1() As Integer

        <XmlAttribute(), DefaultValue(0)> _
        Public Property DemandThreshold2() As Integer

        <XmlAttribute(), DefaultValue(0)> _
        Public Property DemandThreshold3() As Integer

        <XmlAttribute(), DefaultValue(0)> _
        Public Property DemandThreshold4() As Integer

        Public Function Clone() As PeakCutDemandSetting
            Return DirectCast(Me.CloneableClone(), PeakCutDemandSetting)
        End Function

        Protected Function CloneableClone() As Object Implements ICloneable.Clone
            Return Me.MemberwiseClone()
        End Function

    End Class
End Namespace
