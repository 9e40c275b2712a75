Imports System.ComponentModel
Imports System.Xml.Serialization

Namespace Entity
    ''' <summary>
    ''' ピークカット設定。The data acquisition period and the four electric energy thresholds of
    ''' peak-cut control (0 to 9999 each).
    ''' </summary>
    Public Class PeakCutSetting
        Implements ICloneable

        ''' <summary>データ取得周期</summary>
        <XmlAttribute(), DefaultValue(0)> _
        Public Property MeasurementTime() As Integer

        <XmlAttribute(), DefaultValue(0)> _
        Public Property ElectricEnergyThreshold1() As Integer

        <XmlAttribute(), DefaultValue(0)> _
        Public Property ElectricEnergyThreshold2() As Integer

        <XmlAttribute(), DefaultValue(0)> _
        Public Property ElectricEnergyThreshold3() As Integer

        <XmlAttribute(), DefaultValue(0)> _
        Public Property ElectricEnergyThreshold4() As Integer

        Public Function Clone() As PeakCutSetting
            Return DirectCast(Me.CloneableClone(), PeakCutSetting)
        End Function

        Protected Function CloneableClone() As Object Implements ICloneable.Clone
            ' Every property is a value, so a member-wise copy shares nothing.
            Return Me.MemberwiseClone()
        End Function

    End Class
End Namespace
