Namespace Entity

	''' <summary>
	''' インターフェース詳細クラス
	''' </summary>
	Public Class InterfaceDetail
		Private ReadOnly MaxInputChannel As Integer = 8
		''' <summary>
		''' インターフェース種別
		''' </summary>
		Public Property [Type]() As IFFunctions = IFFunctions.None
		''' <summary>
		''' サーバー番号
		''' </summary>
		Public Property ServerNo() As Integer = -1
		''' <summary>
		''' インターフェース番号
		''' </summary>
		Public Property InterfaceNo() As Integer = -1
		''' <summary>
		''' チャンネル番号
		''' </summary>
		Public Property ChannelNo() As Integer = -1
		''' <summary>
		''' ユニーク番号
		''' </summary>
		Public Property UniqueNo() As Integer = -1
		''' <summary>
		''' リレーインターフェース
		''' </summary>
		Public Property RelayInterface() As Midarel.Entity.RelayInterface = Nothing
		''' <summary>
		''' チャンネル情報
		''' </summary>
		Public Property Channel As Midarel.Entity.Channel = Nothing
		''' <summary>
		''' 内蔵DIOか
		''' </summary>
		Public ReadOnly Property IsBuiltIn() As Boolean
			Get
				Return [Type] = IFFunctions.ControllerIO
			End Get
		End Property
		''' <summary>
		''' DIOか
		''' </summary>
		Public ReadOnly Property IsDIO() As Boolean
			Get
				Return [Type] = IFFunctions.DigitalIO
			End Get
		End Property
		''' <summary>
		''' パルスか
		''' </summary>
		Public ReadOnly Property IsPulse() As Boolean
			Get
				Return [Type] = IFFunctions.Pulse
			End Get
		End Property
		''' <summary>
		''' 補正チャンネル番号
		''' </summary>
		Public ReadOnly Property FixChannelNo As Integer
			Get
				' Channels 8 and above are shifted down by one block of 8: channel 10 becomes 2,
				' and channel 3 stays 3. Only one block is subtracted, so channel 16 becomes 8.
				Dim Fix = If(ChannelNo >= MaxInputChannel, MaxInputChannel, 0)
				Return ChannelNo - Fix
			End Get
		End Property
		''' <summary>
		''' デバイスID
		''' </summary>
		Public ReadOnly Property DeviceID() As String
			Get
				' Built-in DIO is always device 001. Otherwise the number is 110 plus the relay
				' interface number, so interface 3 gives 113. RelayInterface must be set for any
				' non-built-in type.
				Dim Number = If(IsBuiltIn, 1, 110 + RelayInterface.InterfaceNo)
				Return Number.ToString("000")
			End Get
		End Property
		''' <summary>
		''' チャンネルID
		''' </summary>
		Public ReadOnly Property ChannelID() As String
			Get
				' Zero-padded to three digits, so 2 gives 002 and the unset value -1 gives -001.
				Return FixChannelNo.ToString("000")
			End Get
		End Property
	End Class

End Namespace
