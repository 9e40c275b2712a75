' Holds one demand-control configuration as fourteen plain properties (usage rates, pulse weight,
' day and night power thresholds, start and end times, control type and cut-off level) and gives
' it value semantics. Clone builds an independent copy, Equals compares every property, and
' GetHashCode combines the same properties, so equal settings behave as equal keys in dictionaries
' and sets. Clone, Equals and GetHashCode each list all fourteen properties by hand. A new
' property must therefore be added to all three, or copies will drop it and comparisons will
' ignore it. The DefaultValue attributes only describe defaults to tools; the actual starting
' values come from the property initializers.
Imports System.ComponentModel

Namespace Entity
    ''' <summary>
    ''' 需量制御設定を表すクラスです。
    ''' </summary>
    Public Class DemandControlSetting
        Implements ICloneable ' Clone
        Implements IEquatable(Of DemandControlSetting) ' Equals, GetHashCode

        ''' <summary>
        ''' エアコン制御電力使用率
        ''' </summary>
        <DefaultValue(0)> _
        Public Property AirConditionerElectricityRate() As Integer = 0

        ''' <summary>
        ''' 制御開始電力使用率
        ''' </summary>
        <DefaultValue(0)> _
        Public Property StartControlElectricityRate() As Integer = 0

        ''' <summary>
        ''' 時刻同期方法
        ''' </summary>
        <DefaultValue(0)> _
        Public Property TimeSynchronization() As TimeSynchronizationMethod = TimeSynchronizationMethod.InternalClock

        ''' <summary>
        ''' パルス重み
        ''' </summary>
        <DefaultValue(1)> _
        Public Property PulseWeight() As Integer = 1

        ''' <summary>
        ''' 目標電力
        ''' </summary>
        <DefaultValue(0)> _
        Public Property PowerTarget() As Integer = 0

        ''' <summary>
        ''' カット電力
        ''' </summary>
        <DefaultValue(0)> _
        Public Property PowerCutOff() As Integer = 0

        ''' <summary>
        ''' カット電力(夜間)
        ''' </summary>
        <DefaultValue(0)> _
        Public Property PowerNightCutOff() As Integer = 0

        ''' <summary>
        ''' 復帰警告
        ''' </summary>
        <DefaultValue(0)> _
        Public Property PowerOther() As Integer = 0

        ''' <summary>
        ''' 復帰警告(夜間)
        ''' </summary>
        <DefaultValue(0)> _
        Public Property PowerNightOther() As Integer = 0
        ''' <summary>
        ''' 電力制御開始時間
        ''' </summary>
        <DefaultValue(0)> _
        Public Property PowerControlStartTime() As Integer = 0
        ''' <summary>
        '''   電力制御開始時間(夜間)
        ''' </summary>
        <DefaultValue(0)> _
        Public Property PowerControlNightStartTime() As Integer = 0
        ''' <summary>
        '''   電力制御種別
        ''' </summary>
        <DefaultValue(0)> _
        Public Property PowerControlType() As DemandControlPowerControlType = DemandControlPowerControlType.None
        ''' <summary>
        '''   電力制御解除時間
        ''' </summary>
        <DefaultValue(0)> _
        Public Property PowerControlEndTime() As Integer = 0

        ''' <summary>
        '''    カット可能レベル
        ''' </summary>
        <DefaultValue(0)> _
        Public Property AllowedCutOffLevel() As Permissions = Permissions.NotAllowed

#Region "ICloneable メンバ"

        ''' <summary>
        ''' このインスタンスの複製を作成します
        ''' </summary>
        ''' <returns>作成された DemandControlSetting のインスタンス</returns>
        Public Shadows Function Clone() As DemandControlSetting
            ' This is the typed entry point. It calls the interface implementation and casts the
            ' result back, so callers get a DemandControlSetting without casting the Object that
            ' ICloneable.Clone returns. The DirectCast cannot fail, because CloneableClone always
            ' builds a DemandControlSetting.
            Return DirectCast(CloneableClone(), DemandControlSetting)
        End Function

        ''' <summary>
        ''' このインスタンスの複製を作成します
        ''' </summary>
        ''' <remarks>このメソッドは .NET Framework の標準 ICloneable.Clone メソッドと互換性があります。</remarks>
        Protected Function CloneableClone() As Object Implements ICloneable.Clone
            ' Starts from a fresh instance, so any property not assigned below keeps its
            ' initializer value rather than this instance's value.
            Dim c As New DemandControlSetting
            With c
                ' Every property is an Integer or an enum, so plain assignment yields a fully
                ' independent copy; changing either object afterwards leaves the other untouched.
                .AirConditionerElectricityRate = AirConditionerElectricityRate   'エアコン制御電力使用率
                .StartControlElectricityRate = StartControlElectricityRate   '制御開始電力使用率
                .TimeSynchronization = TimeSynchronization   '時刻同期方法
                .PulseWeight = PulseWeight   'パルス重み
                .PowerTarget = PowerTarget   '目標電力
                .PowerCutOff = PowerCutOff   'カット電力
                .PowerNightCutOff = PowerNightCutOff   'カット電力(夜間)
                .PowerOther = PowerOther   '復帰警告
                .PowerNightOther = PowerNightOther   '復帰警告(夜間)
                .PowerControlStartTime = PowerControlStartTime    '電力制御開始時間
                .PowerControlNightStartTime = PowerControlNightStartTime    '電力制御開始時間(夜間)
                .PowerControlType = PowerControlType     '電力制御種別
                .PowerControlEndTime = PowerControlEndTime   '電力制御解除時間
                .AllowedCutOffLevel = AllowedCutOffLevel   'カット可能レベル
            End With
            Return c
        End Function

#End Region

#Region "IEquatable(Of DemandControlSetting) メンバ"


        ''' <summary>
        ''' TryCast turns Nothing or any object of another type into Nothing, and the typed overload
        ''' then returns False.
        ''' </summary>
        Public Overrides Function Equals(ByVal obj As Object) As Boolean
            Return Equals(TryCast(obj, DemandControlSetting))
        End Function

        Public Overloads Function Equals(ByVal other As DemandControlSetting) As Boolean Implements IEquatable(Of DemandControlSetting).Equals
            ' A Nothing argument returns False before any property is read. Otherwise the fourteen
            ' properties are compared in order with AndAlso, so evaluation stops at the first
            ' mismatch.
            Return If(other Is Nothing, False, _
                AirConditionerElectricityRate.Equals(other.AirConditionerElectricityRate) AndAlso
                StartControlElectricityRate.Equals(other.StartControlElectricityRate) AndAlso
                TimeSynchronization.Equals(other.TimeSynchronization) AndAlso
                PulseWeight.Equals(other.PulseWeight) AndAlso
                PowerTarget.Equals(other.PowerTarget) AndAlso
                PowerCutOff.Equals(other.PowerCutOff) AndAlso
                PowerNightCutOff.Equals(other.PowerNightCutOff) AndAlso
                PowerOther.Equals(other.PowerOther) AndAlso
                PowerNightOther.Equals(other.PowerNightOther) AndAlso
                PowerControlStartTime.Equals(other.PowerControlStartTime) AndAlso
                PowerControlNightStartTime.Equals(other.PowerControlNightStartTime) AndAlso
                PowerControlType.Equals(other.PowerControlType) AndAlso
                PowerControlEndTime.Equals(other.PowerControlEndTime) AndAlso
                AllowedCutOffLevel.Equals(other.AllowedCutOffLevel)
             )
        End Function

        ''' <summary>
        ''' Hashes the same fourteen properties that Equals compares, so equal settings always get
        ''' equal hashes. The properties are mutable and changing one changes the hash, so an
        ''' instance must not be modified while it is a key in a hashed collection.
        ''' </summary>
        Public Overrides Function GetHashCode() As Integer
            ' XOR ignores order and cancels equal values. For example, with PowerCutOff = 3 and
            ' PowerNightCutOff = 3, the pair contributes 3 Xor 3 = 0, the same as both being 0.
            ' Such settings share a hash, and Equals still tells them apart.
            Return AirConditionerElectricityRate.GetHashCode() Xor
            StartControlElectricityRate.GetHashCode() Xor
            TimeSynchronization.GetHashCode() Xor
            PulseWeight.GetHashCode() Xor
            PowerTarget.GetHashCode() Xor
            PowerCutOff.GetHashCode() Xor
            PowerNightCutOff.GetHashCode() Xor
            PowerOther.GetHashCode() Xor
            PowerNightOther.GetHashCode() Xor
            PowerControlStartTime.GetHashCode() Xor
            PowerControlNightStartTime.GetHashCode() Xor
            PowerControlType.GetHashCode() Xor
            PowerControlEndTime.GetHashCode() Xor
            AllowedCutOffLevel.GetHashCode()
        End Function

#End Region


    End Class

End Namespace
