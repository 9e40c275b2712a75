' Describes one unit of digital I/O equipment: its number, name and location numbers, the channel
' assigned to each input and output function, a power factor, an answer-back permission and a
' module address. Clone copies every property into a new instance. CompareTo orders units by No
' alone, while Equals and GetHashCode give value equality over most of the properties.
' GetChannelValue lets callers pick a channel by IOFunctions value instead of naming the property.
' Clone, Equals and GetHashCode each list properties by hand, so a new property must be added to
' each member that should cover it.
Imports System.ComponentModel

Namespace Entity
    ''' <summary>
    ''' Ordering and equality use different keys. Two units with the same No compare as 0 in
    ''' CompareTo, yet they are unequal under Equals if any other compared property differs. A
    ''' sorted set can therefore treat them as duplicates while a hash set keeps both.
    ''' </summary>
    Public Class DigitalIOEquipmentSetting
        Implements ICloneable
        Implements IComparable
        Implements IComparable(Of DigitalIOEquipmentSetting)
        Implements IEquatable(Of DigitalIOEquipmentSetting)

#Region "プロパティ"

        ''' <summary>
        ''' No
        ''' </summary>
        <DefaultValue(0)> _
        Public Property No() As Integer = 0

        ''' <summary>
        ''' 機器運転監視
        ''' </summary>
        <DefaultValue(0)> _
        Public Property DeviceOperationMonitoringChannel() As Integer = 0

        ''' <summary>
        ''' 機器異常監視
        ''' </summary>
        <DefaultValue(0)> _
        Public Property DeviceAlarmMonitoringChannel() As Integer = 0

        ''' <summary>
        ''' 機器運転出力
        ''' </summary>
        <DefaultValue(0)> _
        Public Property DeviceOperationOutputChannel() As Integer = 0

        ''' <summary>
        ''' 機器手動禁止出力
        ''' </summary>
        <DefaultValue(0)> _
        Public Property DeviceProhibitedHandOutputChannel() As Integer = 0

        ''' <summary>
        ''' 機器名称
        ''' </summary>
        <DefaultValue("")> _
        Public Property EquipmentName() As String = String.Empty

        ''' <summary>
        ''' フロア№
        ''' </summary>
        <DefaultValue(0)> _
        Public Property FloorNo() As Integer = 0

        ''' <summary>
        ''' テナント№
        ''' </summary>
        <DefaultValue(0)> _
        Public Property TenantNo() As Integer = 0

        ''' <summary>
        ''' エリア№
        ''' </summary>
        <DefaultValue(0)> _
        Public Property AreaNo() As Integer = 0

        ''' <summary>
        ''' 出入管理
        ''' </summary>
        <DefaultValue(0)> _
        Public Property DoorLockChannel() As Integer = 0

        ''' <summary>
        ''' 火災警報
        ''' </summary>
        <DefaultValue(0)> _
        Public Property FireAlarmChannel() As Integer = 0

        ''' <summary>
        ''' 停止
        ''' </summary>
        <DefaultValue(0)> _
        Public Property InputStopChannel() As Integer = 0

        ''' <summary>
        ''' 運転
        ''' </summary>
        <DefaultValue(0)> _
        Public Property InputOperationChannel() As Integer = 0

        ''' <summary>
        ''' 異常出力
        ''' </summary>
        <DefaultValue(0)> _
        Public Property OutputAlarmChannel() As Integer = 0

        ''' <summary>
        ''' 運転出力
        ''' </summary>
        <DefaultValue(0)> _
        Public Property OutputOperationChannel() As Integer = 0

        ''' <summary>
        ''' 最大電力受信
        ''' </summary>
        <DefaultValue(0)> _
        Public Property PowerMeterChannel() As Integer = 0

        ''' <summary>
        ''' 電力率
        ''' </summary>
        <DefaultValue(0)> _
        Public Property PowerFactor() As Double = 0.0

        ''' <summary>操作応答: whether the equipment answers back to operations.</summary>
        <System.ComponentModel.DefaultValue(Permissions.NotAllowed)>
        Public Property AllowOperationAnswerBack() As Permissions = Permissions.NotAllowed

        ''' <summary>
        ''' Address of the interface module the unit is connected to, in the newer model setting file
        ''' format (0 in the older format).
        ''' </summary>
        <System.ComponentModel.DefaultValue(0)>
        Public Property ModuleAddress() As Integer

        ''' <summary>
        ''' 個別区分
        ''' </summary>
        <DefaultValue(0)> _
        Public Property EquipmentNumber() As Integer = 0

#End Region

#Region "ICloneable メンバ"

        ''' <summary>
        ''' このインスタンスの複製を作成します
        ''' </summary>
        ''' <returns>作成された DigitalIOEquipmentSetting のインスタンス</returns>
        Public Shadows Function Clone() As DigitalIOEquipmentSetting
            ' This is a typed wrapper over the ICloneable implementation. The DirectCast cannot
            ' fail, because CloneableClone always builds a DigitalIOEquipmentSetting.
            Return DirectCast(CloneableClone(), DigitalIOEquipmentSetting)
        End Function

        ''' <summary>
        ''' このインスタンスの複製を作成します
        ''' </summary>
        ''' <remarks>このメソッドは .NET Framework の標準 ICloneable.Clone メソッドと互換性があります。</remarks>
        Protected Function CloneableClone() As Object Implements ICloneable.Clone
            ' Copies all twenty properties into a fresh instance, including
            ' AllowOperationAnswerBack and ModuleAddress, which Equals and GetHashCode leave out.
            Dim c As New DigitalIOEquipmentSetting
            With c
                .No = No
                .DeviceOperationMonitoringChannel = DeviceOperationMonitoringChannel
                .DeviceAlarmMonitoringChannel = DeviceAlarmMonitoringChannel
                .DeviceOperationOutputChannel = DeviceOperationOutputChannel
                .DeviceProhibitedHandOutputChannel = DeviceProhibitedHandOutputChannel
                ' The name string is shared by reference. Strings are immutable, so the copy still
                ' cannot be changed through the original.
                .EquipmentName = EquipmentName
                .FloorNo = FloorNo
                .TenantNo = TenantNo
                .AreaNo = AreaNo
                .DoorLockChannel = DoorLockChannel
                .FireAlarmChannel = FireAlarmChannel
                .InputStopChannel = InputStopChannel
                .InputOperationChannel = InputOperationChannel
                .OutputAlarmChannel = OutputAlarmChannel
                .OutputOperationChannel = OutputOperationChannel
                .PowerMeterChannel = PowerMeterChannel
                .PowerFactor = PowerFactor
                .AllowOperationAnswerBack = AllowOperationAnswerBack
                .ModuleAddress = ModuleAddress
                .EquipmentNumber = EquipmentNumber
            End With
            Return c
        End Function
#End Region

#Region "IComparable メンバー"

        ''' <summary>
        ''' TryCast turns an argument of any other type into Nothing. Passing a different type
        ''' therefore throws the same ArgumentNullException as passing Nothing.
        ''' </summary>
        Public Function CompareTo(ByVal obj As Object) As Integer Implements IComparable.CompareTo
            Return CompareTo(TryCast(obj, DigitalIOEquipmentSetting))
        End Function

        ''' <summary>
        ''' Orders by No only. For example, No 3 against No 5 gives a negative result, so the unit
        ''' with No 3 sorts first. Nothing is rejected rather than placed before every instance.
        ''' </summary>
        Public Function CompareTo(ByVal other As DigitalIOEquipmentSetting) As Integer Implements IComparable(Of DigitalIOEquipmentSetting).CompareTo
            If other Is Nothing Then
                Throw New ArgumentNullException("other")
            End If

            Return No.CompareTo(other.No)
        End Function

#End Region

#Region "IEquatable(Of DigitalIOEquipmentSetting) メンバー"

        ''' <summary>
        ''' Nothing or an object of any other type reaches the typed overload as Nothing and yields
        ''' False.
        ''' </summary>
        Public Overrides Function Equals(ByVal obj As Object) As Boolean
            Return Equals(TryCast(obj, DigitalIOEquipmentSetting))
        End Function

        Public Overloads Function Equals(ByVal other As DigitalIOEquipmentSetting) As Boolean Implements IEquatable(Of DigitalIOEquipmentSetting).Equals
            ' Compares eighteen of the twenty properties. AllowOperationAnswerBack and
            ' ModuleAddress are not consulted, so units that differ only in those compare equal.
            ' EquipmentName uses String.Equals, which is ordinal and case-sensitive. It is called
            ' on this instance's name, so that name must not be Nothing; it starts as
            ' String.Empty. PowerFactor uses Double.Equals, under which NaN equals NaN.
            Return If(other Is Nothing, False, _
                No.Equals(other.No) AndAlso _
                DeviceOperationMonitoringChannel.Equals(other.DeviceOperationMonitoringChannel) AndAlso _
                DeviceAlarmMonitoringChannel.Equals(other.DeviceAlarmMonitoringChannel) AndAlso _
                DeviceOperationOutputChannel.Equals(other.DeviceOperationOutputChannel) AndAlso _
                DeviceProhibitedHandOutputChannel.Equals(other.DeviceProhibitedHandOutputChannel) AndAlso _
                EquipmentName.Equals(other.EquipmentName) AndAlso _
                FloorNo.Equals(other.FloorNo) AndAlso _
                TenantNo.Equals(other.TenantNo) AndAlso _
                AreaNo.Equals(other.AreaNo) AndAlso _
                DoorLockChannel.Equals(other.DoorLockChannel) AndAlso _
                FireAlarmChannel.Equals(other.FireAlarmChannel) AndAlso _
                InputStopChannel.Equals(other.InputStopChannel) AndAlso _
                InputOperationChannel.Equals(other.InputOperationChannel) AndAlso _
                OutputAlarmChannel.Equals(other.OutputAlarmChannel) AndAlso _
                OutputOperationChannel.Equals(other.OutputOperationChannel) AndAlso _
                PowerMeterChannel.Equals(other.PowerMeterChannel) AndAlso _
                PowerFactor.Equals(other.PowerFactor) AndAlso _
                EquipmentNumber.Equals(other.EquipmentNumber) _
             )
        End Function

        ''' <summary>
        ''' Hashes the same eighteen properties Equals compares, so equal units get equal hashes.
        ''' EquipmentName.GetHashCode likewise needs a name that is not Nothing. XOR cancels
        ''' identical values: FloorNo = 2 and TenantNo = 2 contribute 2 Xor 2 = 0.
        ''' </summary>
        Public Overrides Function GetHashCode() As Integer
            Return No.GetHashCode() Xor _
                DeviceOperationMonitoringChannel.GetHashCode() Xor _
                DeviceAlarmMonitoringChannel.GetHashCode() Xor _
                DeviceOperationOutputChannel.GetHashCode() Xor _
                DeviceProhibitedHandOutputChannel.GetHashCode() Xor _
                EquipmentName.GetHashCode() Xor _
                FloorNo.GetHashCode() Xor _
                TenantNo.GetHashCode() Xor _
                AreaNo.GetHashCode() Xor _
                DoorLockChannel.GetHashCode() Xor _
                FireAlarmChannel.GetHashCode() Xor _
                InputStopChannel.GetHashCode() Xor _
                InputOperationChannel.GetHashCode() Xor _
                OutputAlarmChannel.GetHashCode() Xor _
                OutputOperationChannel.GetHashCode() Xor _
                PowerMeterChannel.GetHashCode() Xor _
                PowerFactor.GetHashCode() Xor _
                EquipmentNumber.GetHashCode()
        End Function

#End Region

        ''' <summary>
        ''' Maps an I/O function to the channel property that serves it. Any function not listed
        ''' falls through to 0, the same value an unassigned channel holds. A result of 0 therefore
        ''' does not distinguish an unsupported function from an unset channel.
        ''' </summary>
        Public Function GetChannelValue(ioFunction As IOFunctions) As Integer
            Select Case ioFunction
                Case IOFunctions.DeviceOperationMonitoring
                    Return Me.DeviceOperationMonitoringChannel
                Case IOFunctions.DeviceAlarmMonitoring
                    Return Me.DeviceAlarmMonitoringChannel
                Case IOFunctions.DeviceOperationOutput
                    Return Me.DeviceOperationOutputChannel
                Case IOFunctions.DeviceProhibitedHandOutput
                    Return Me.DeviceProhibitedHandOutputChannel
                Case IOFunctions.FireAlarm
                    Return Me.FireAlarmChannel
                Case IOFunctions.DoorLock
                    Return Me.DoorLockChannel
                Case IOFunctions.PowerMeter
                    Return Me.PowerMeterChannel
                ' Stoppage and Operation map to the input channels, and UnitAlarmOutput and
                ' OperationOutput map to the output channels; these property names differ from the
                ' function names.
                Case IOFunctions.Stoppage
                    Return Me.InputStopChannel
                Case IOFunctions.Operation
                    Return Me.InputOperationChannel
                Case IOFunctions.UnitAlarmOutput
                    Return Me.OutputAlarmChannel
                Case IOFunctions.OperationOutput
                    Return Me.OutputOperationChannel
                Case Else
                    Return 0
            End Select
        End Function

    End Class

End Namespace
