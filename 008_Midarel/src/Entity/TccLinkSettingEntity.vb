' Holds the timing and retry settings for TCC link communication. These are error and resend
' counts, several send intervals and judgement times in milliseconds, and the setting that
' prohibits sending to external devices. Every property is an Integer or an enum, so the
' value-by-value copy in CloneableClone fully separates the clone from its source. The typed Clone
' and ICloneable.Clone both go through that one method.
Option Strict On

Imports System.ComponentModel

Namespace Entity

	''' <summary>
	''' ＴＣＣリンク設定
	''' </summary>
	Public Class TccLinkSettingEntity
		Implements ICloneable

#Region " Constuctor "

		''' <summary>
		''' Each property is set to the same value as its DefaultValue attribute. XmlSerializer
		''' leaves out properties that hold their default, so a property missing from the XML still
		''' comes back as 0 or None after reading.
		''' </summary>
		Public Sub New()
			Me.CommunicationErrorCount = 0
			Me.ResendCount = 0
			Me.TransmissionProhibitedTime = 0
			Me.IndoorCommand1Interval = 0
			Me.IndoorCommand1ContinuousInterval = 0
			Me.IndoorCommand2ContinuousInterval = 0
			Me.OutdoorSendableJudgeTime = 0
			Me.OutdoorCommand1ContinuousInterval = 0
			Me.TransmissionProhibitSetting = TransmissionProhibitTypes.None
		End Sub

#End Region

#Region " Properies "

		''' <summary>通信異常回数</summary>
		<DefaultValue(0)> _
		Public Property CommunicationErrorCount() As Integer

		''' <summary>再送回数</summary>
		<DefaultValue(0)> _
		Public Property ResendCount() As Integer

		''' <summary>送信禁止時間[ms]</summary>
		<DefaultValue(0)> _
		Public Property TransmissionProhibitedTime() As Integer

		''' <summary>室内機指令１間隔[ms]</summary>
		<DefaultValue(0)> _
		Public Property IndoorCommand1Interval() As Integer

		''' <summary>室内機指令１連続送信間隔[ms]</summary>
		<DefaultValue(0)> _
		Public Property IndoorCommand1ContinuousInterval() As Integer

		''' <summary>室内機指令２連続送信間隔[ms]</summary>
		<DefaultValue(0)> _
		Public Property IndoorCommand2ContinuousInterval() As Integer

		''' <summary>室外機送信可能判定時間[ms]</summary>
		<DefaultValue(0)> _
		Public Property OutdoorSendableJudgeTime() As Integer

		''' <summary>室外機指令１連続送信間隔[ms]</summary>
		<DefaultValue(0)> _
		Public Property OutdoorCommand1ContinuousInterval() As Integer

		''' <summary>外部機器送信禁止設定</summary>
		<DefaultValue(TransmissionProhibitTypes.None)> _
		Public Property TransmissionProhibitSetting() As TransmissionProhibitTypes

#End Region

#Region " Clone "

		''' <summary>
		''' このインスタンスの深いコピーを作成します。
		''' </summary>
		''' <returns>複製されたインスタンス</returns>
		Public Function Clone() As TccLinkSettingEntity
			' The cast always succeeds, since CloneableClone only ever builds a
			' TccLinkSettingEntity.
			Return DirectCast(Me.CloneableClone, TccLinkSettingEntity)
		End Function

		''' <summary>
		''' このインスタンスの深いコピーを作成します。
		''' </summary>
		''' <returns>複製されたインスタンス</returns>
		Protected Function CloneableClone() As Object
			' All nine properties are copied here. A property added to the class but not listed
			' here would come back in the clone with the constructor's default.
			Return New TccLinkSettingEntity() With {.CommunicationErrorCount = Me.CommunicationErrorCount, _
																							.ResendCount = Me.ResendCount, _
																							.TransmissionProhibitedTime = Me.TransmissionProhibitedTime, _
																							.IndoorCommand1Interval = Me.IndoorCommand1Interval, _
																							.IndoorCommand1ContinuousInterval = Me.IndoorCommand1ContinuousInterval, _
																							.IndoorCommand2ContinuousInterval = Me.IndoorCommand2ContinuousInterval, _
																							.OutdoorSendableJudgeTime = Me.OutdoorSendableJudgeTime, _
																							.OutdoorCommand1ContinuousInterval = Me.OutdoorCommand1ContinuousInterval, _
																							.TransmissionProhibitSetting = Me.TransmissionProhibitSetting}
		End Function

		''' <summary>
		''' このインスタンスの深いコピーを作成します。
		''' </summary>
		''' <returns>複製されたインスタンス</returns>
		Private Function ICloneable_Clone() As Object Implements System.ICloneable.Clone
			' The ICloneable route gives the same copy as the typed Clone.
			Return Me.CloneableClone
		End Function

#End Region

	End Class

End Namespace
