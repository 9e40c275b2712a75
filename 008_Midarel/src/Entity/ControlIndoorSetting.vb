' Holds the control conditions for indoor units. There are six lists of input conditions, for
' demand, fire alarm, power outage, security, private power generation and general alarms. It also
' holds two mode entities. Each list is written by XmlSerializer as an array of "Input" elements
' of ControlInputEntity. The public Clone and the ICloneable.Clone route both go through
' CloneableClone, so they return the same kind of copy. That copy is built from each member's own
' Clone, so how far it reaches depends on those methods.
Option Strict On

Namespace Entity

	''' <summary>
	''' 集中コントロール 室内機設定エンティティ
	''' </summary>
	Public Class ControlIndoorSetting
		Implements ICloneable

#Region " Constructor "

		''' <summary>
		''' XmlSerializer needs this public parameterless constructor. The property initializers run
		''' as part of it, so a new instance starts with empty lists and fresh mode entities rather
		''' than Nothing.
		''' </summary>
		Public Sub New()
		End Sub

#End Region

#Region " Properties "

		''' <summary>デマンドコントロール条件</summary>
		<System.Xml.Serialization.XmlArray()> _
		<System.Xml.Serialization.XmlArrayItem("Input", GetType(ControlInputEntity))> _
		Public Property Demand() As ControlInputCollection = New ControlInputCollection()
		''' <summary>火災警報コントロール条件</summary>
		<System.Xml.Serialization.XmlArray()> _
		<System.Xml.Serialization.XmlArrayItem("Input", GetType(ControlInputEntity))> _
		Public Property FireAlarm() As ControlInputCollection = New ControlInputCollection()
		''' <summary>停電警報コントロール条件</summary>
		<System.Xml.Serialization.XmlArray()> _
		<System.Xml.Serialization.XmlArrayItem("Input", GetType(ControlInputEntity))> _
		Public Property PowerOutage() As ControlInputCollection = New ControlInputCollection()
		''' <summary>防犯警報としてのコントロール条件</summary>
		<System.Xml.Serialization.XmlArray()> _
		<System.Xml.Serialization.XmlArrayItem("Input", GetType(ControlInputEntity))> _
		Public Property Security() As ControlInputCollection = New ControlInputCollection()
		''' <summary>自家発電警報としてのコントロール条件</summary>
		<System.Xml.Serialization.XmlArray()> _
		<System.Xml.Serialization.XmlArrayItem("Input", GetType(ControlInputEntity))> _
		Public Property PrivatePowerGeneration() As ControlInputCollection = New ControlInputCollection()
		''' <summary>汎用警報としてのコントロール条件</summary>
		<System.Xml.Serialization.XmlArray()> _
		<System.Xml.Serialization.XmlArrayItem("Input", GetType(ControlInputEntity))> _
		Public Property General() As ControlInputCollection = New ControlInputCollection()
		''' <summary>コントロールモード</summary>
		Public Property Mode() As ControlModeEntity = New ControlModeEntity()
		''' <summary>ATWコントロールモード</summary>
		Public Property AtwMode() As AtwControlModeEntity = New AtwControlModeEntity()

#End Region

#Region " Clone "

		''' <summary>
		''' このインスタンスの深いコピーを作成します。
		''' </summary>
		''' <returns>複製されたインスタンス</returns>
		Public Function Clone() As ControlIndoorSetting
			' The DirectCast cannot fail, because CloneableClone always builds a
			' ControlIndoorSetting.
			Return DirectCast(Me.CloneableClone, ControlIndoorSetting)
		End Function

		''' <summary>
		''' このインスタンスの深いコピーを作成します。
		''' </summary>
		''' <returns>複製されたインスタンス</returns>
		Protected Function CloneableClone() As Object
			' The object initializer replaces the empty members made by the property initializers
			' with clones of this instance's members. If any property has been set to Nothing, the
			' call to its Clone throws a NullReferenceException. A property added to the class
			' must be added here too, or the copy keeps its fresh default.
			Return New ControlIndoorSetting() With {.Demand = Me.Demand.Clone, _
																							.FireAlarm = Me.FireAlarm.Clone, _
																							.PowerOutage = Me.PowerOutage.Clone, _
																							.Security = Me.Security.Clone, _
																							.PrivatePowerGeneration = Me.PrivatePowerGeneration.Clone, _
																							.General = Me.General.Clone, _
																							.Mode = Me.Mode.Clone, _
																							.AtwMode = Me.AtwMode.Clone}
		End Function

		''' <summary>
		''' このインスタンスの深いコピーを作成します。
		''' </summary>
		''' <returns>複製されたインスタンス</returns>
		Private Function ICloneable_Clone() As Object Implements System.ICloneable.Clone
			' The explicit interface member lets callers holding only ICloneable get the same copy
			' as the typed Clone.
			Return Me.CloneableClone
		End Function

#End Region

	End Class
End Namespace
