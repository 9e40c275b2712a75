' Tracks one pulse measuring point: where it is read (device and channel), its pulse constant, and
' the pulse count seen since the first reading. The first value written to PulsePresentValue also
' becomes the start value, so later writes build a count up from that baseline. The power
' properties multiply the start, present and count values by ConstantPulse. Entities sort by
' measuring point number.
Option Strict On
Option Explicit On
Namespace Entity
    'パルスチェックエンティティ
    Public Class PulseCheckEntity
        Implements IComparable, IComparable(Of PulseCheckEntity)
#Region "定数"
        ''' <summary>
        ''' The DeviceID of the controller's built-in interface, which InterfaceNo maps to 0.
        ''' </summary>
        Private Const ControllerBuildInDeviceID As Integer = 1
#End Region '定数


#Region "フィールド"
        ''' <summary>
        ''' True until the first write to PulsePresentValue. Nothing in this class sets it back.
        ''' </summary>
        Private _isFirst As Boolean = True
        Private _pulsePresentValue As Integer = 0
        Private _No As Integer
        Private _DeviceID As Integer
        Private _ChannelNo As Integer
        Private _ConstantPulse As Double
        ''' <summary>
        ''' Baseline for PulseCountValue. The first PulsePresentValue write overwrites it, even if
        ''' it was set before that write.
        ''' </summary>
        Private _PulseStartValue As Integer

#End Region 'フィールド
#Region "プロパティ"
        ''' <summary>
        ''' 計測点_
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property No() As Integer
            Get
                Return _No
            End Get
            Set(ByVal value As Integer)
                _No = value
            End Set
        End Property
        ''' <summary>
        ''' デバイスID
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property DeviceID() As Integer
            Get
                Return _DeviceID
            End Get
            Set(ByVal value As Integer)
                _DeviceID = value
            End Set
        End Property
        ''' <summary>
        ''' ユニット番号
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property InterfaceNo() As Integer
            Get
                '内蔵なら０
                If Me.DeviceID = ControllerBuildInDeviceID Then Return 0
                ' Last decimal digit of the device ID, e.g. 23 gives 3 and 11 gives 1. Only
                ' exactly 1 maps to 0 above.
                Return Me.DeviceID Mod 10
            End Get
        End Property
        ''' <summary>
        ''' チャンネル番号
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property ChannelNo() As Integer
            Get
                Return _ChannelNo
            End Get
            Set(ByVal value As Integer)
                _ChannelNo = value
            End Set
        End Property
        ''' <summary>
        ''' パルス定数
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property ConstantPulse() As Double
            Get
                Return _ConstantPulse
            End Get
            Set(ByVal value As Double)
                _ConstantPulse = value
            End Set
        End Property
        ''' <summary>
        ''' パルス初期値
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property PulseStartValue() As Integer
            Get
                Return _PulseStartValue
            End Get
            Set(ByVal value As Integer)
                _PulseStartValue = value
            End Set
        End Property
        ''' <summary>
        ''' パルス現在値
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property PulsePresentValue() As Integer
            Get
                Return Me._pulsePresentValue
            End Get
            Set(ByVal value As Integer)
                Me._pulsePresentValue = value
                ' Only the first write captures the baseline. Writing 100 and then 130 gives start
                ' 100, present 130 and count 30.
                If Me._isFirst = True Then
                    Me.PulseStartValue = Me._pulsePresentValue
                    Me._isFirst = False
                End If
            End Set
        End Property
        ''' <summary>
        ''' パルスカウントアップ数
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property PulseCountValue() As Integer
            Get
                ' A present value below the start gives a negative count. Before any write both
                ' values are 0, so the count is 0.
                Return CInt(Me.PulsePresentValue - Me.PulseStartValue)
            End Get
        End Property
        ''' <summary>
        ''' 電力初期値
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property PowerStartValue() As Double
            Get
                ' Integer times Double yields a Double. With ConstantPulse 0.5 and start 100, this
                ' is 50.0.
                Return Me.PulseStartValue * Me.ConstantPulse
            End Get
        End Property
        ''' <summary>
        ''' 電力現在値
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property PowerPresentValue() As Double
            Get
                ' Uses the same scaling as the start value: present 130 with constant 0.5 gives
                ' 65.0.
                Return Me.PulsePresentValue * Me.ConstantPulse
            End Get
        End Property
        ''' <summary>
        ''' 電力カウントアップ数
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property PowerCountValue() As Double
            Get
                ' Count 30 with constant 0.5 gives 15.0, which equals PowerPresentValue minus
                ' PowerStartValue.
                Return Me.PulseCountValue * Me.ConstantPulse
            End Get
        End Property

        ''' <summary>
        ''' 初回計測かどうか
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property IsFirst() As Boolean
            Get
                ' Tells an entity that has had no reading yet apart from one whose count is 0
                ' after a single reading.
                Return Me._isFirst
            End Get
        End Property

#End Region 'プロパティ
#Region "メソッド"

        ''' <summary>
        ''' IComparable(Of T).CompareToの実装
        ''' </summary>
        ''' <param name="obj">比較するオブジェクト</param>
        ''' <returns>０：同じ計測点
        ''' ０より小さい：指定されたオブジェクトより前にある。
        ''' ０より大きい：指定されたオブジェクトより後にある。</returns>
        ''' <remarks></remarks>
        Public Function CompareTo(ByVal obj As Object) As Integer Implements System.IComparable.CompareTo
            ' Nothing also fails this test and gets ArgumentException.
            If Not TypeOf obj Is PulseCheckEntity Then
                Throw New ArgumentException("obj")
            End If
            Return Me.CompareTo(CType(obj, PulseCheckEntity))
        End Function

        ''' <summary>
        ''' IComparable(Of T).CompareToの実装
        ''' </summary>
        ''' <param name="other">比較するオブジェクト</param>
        ''' <returns>０：同じ計測点
        ''' ０より小さい：指定されたオブジェクトより前にある。
        ''' ０より大きい：指定されたオブジェクトより後にある。</returns>
        ''' <remarks></remarks>
        Public Function CompareTo(ByVal other As PulseCheckEntity) As Integer Implements System.IComparable(Of PulseCheckEntity).CompareTo
            If other Is Nothing Then
                Throw New ArgumentNullException("other")
            End If
            ' Orders by No only; DeviceID and ChannelNo do not take part.
            Return Me.No.CompareTo(other.No)
        End Function


#End Region 'メソッド

    End Class
End Namespace
