Imports System.ComponentModel

Namespace Entity
    ''' <summary>
    ''' BACnet対応(20120301). BACnet stack parameters of the controller. The property names are the
    ''' row names the settings sheet reads and writes by reflection, so they must not be renamed.
    ''' </summary>
    Public Class BACnetSetting
        Implements ICloneable

#Region " Properties "

        ''' <summary>監視を行うポート（BACnet/IP 標準 47808）</summary>
        Public Property ListeningPort() As Integer = 47808
        ''' <summary>自身のブロードキャストアドレスのポート</summary>
        Public Property BroadcastPort() As Integer = 47808
        ''' <summary>COV通報の送信先アドレス</summary>
        Public Property CovAddress() As CovSendAddressTypes = CovSendAddressTypes.None
        ''' <summary>DNET</summary>
        Public Property CovUnicastDNET() As Integer
        ''' <summary>DADRの詳細アドレス</summary>
        <DefaultValue("")> _
        Public Property CovUnicastAddress() As String = String.Empty
        ''' <summary>デフォルトゲートウェイ</summary>
        <DefaultValue("")> _
        Public Property DefaultRouter() As String = String.Empty
        ''' <summary>デバイスインスタンス番号</summary>
        Public Property DeviceInstanceNumber() As DeviceInstanceNumberTypes = DeviceInstanceNumberTypes.None
        ''' <summary>インスタンス番号設定用オブジェクト</summary>
        Public Property InstanceNumberSetting() As Integer
        ''' <summary>COV送信方法</summary>
        Public Property CovTransmissionMethod() As CovTransmissionMethodTypes = CovTransmissionMethodTypes.None
        Public Property ConfirmedCovNotification() As Boolean
        Public Property SubscriberProcessID() As Long
        <DefaultValue("")> _
        Public Property ErrType() As String = String.Empty
        Public Property LogLevel() As Integer
        Public Property DelLogMonth() As Integer
        Public Property DebugPrint() As Boolean
        Public Property CalenderRefresh() As Boolean
        Public Property ReadRangeTimeShift() As Boolean
        Public Property EnableEntry() As Boolean
        Public Property EnableLeave() As Boolean
        Public Property FirstFeedbackValueCopy() As Boolean
        Public Property InputPresentValueCopy() As Boolean
        Public Property AddReliability() As Boolean
        Public Property NotUpdateLimit() As Integer
        Public Property NotUpdateLimitIO() As Integer
        Public Property MaxLine() As Integer
        Public Property AlarmMaxCount() As Integer
        ''' <summary>室内機数の数え方</summary>
        Public Property IndoorCountType() As IndoorCountTypes = IndoorCountTypes.None
        ''' <summary>通信異常オブジェクトを使用するかどうか</summary>
        Public Property CommunicationErrorObject() As Boolean

#End Region

#Region " Clone "

        Public Function Clone() As BACnetSetting
            Return DirectCast(Me.CloneableClone(), BACnetSetting)
        End Function

        Protected Function CloneableClone() As Object Implements ICloneable.Clone
            ' Every property is a value or a string, so a member-wise copy shares nothing mutable.
            Return Me.MemberwiseClone()
        End Function

#End Region

    End Class
End Namespace
