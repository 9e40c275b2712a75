' Holds a central controller's configuration: four groups of controller settings (compliant,
' central, on/off and BMS), each with a stored count, plus network and power values. Each setting
' collection is created once in the constructor and exposed without a setter. XmlSerializer
' therefore loads into these same instances, and Clone appends into them. Connection changes for
' one unit number are fanned out over all four collections. The BMS system, server and group
' number are not stored here but read from the first BMS setting.
Imports System.Xml.Serialization
Imports VALRIVIA.Framework
Imports System.ComponentModel


Namespace Entity
	Partial Public Class CentralControllerEntity
		Implements System.ICloneable

		''' <summary>
		''' Each count is stored apart from its collection, and nothing in this class keeps a count
		''' equal to that collection's Count.
		''' </summary>
		Private _compliantCount As Integer
		Private _compliantSettings As ControllerSettingCollection
		Private _centralCount As Integer
		Private _centralSettings As ControllerSettingCollection
		Private _onOffCount As Integer
		Private _onOffSettings As ControllerSettingCollection
		Private _bmsSystemCount As Integer
		Private _bmsSystemSettings As ControllerSettingCollection
		Private _networkSystem As SystemTypes
		Private _NetworkServer As ServerTypes
		Private _NetworkGroupNo As Integer
		Private _PowerDistribution As Boolean

        ''' <summary>
        ''' The collections are made here and never replaced. XmlSerializer fills these same
        ''' instances on load, and Clone adds items into them.
        ''' </summary>
        Public Sub New()
            Me._compliantSettings = New ControllerSettingCollection()
            Me._centralSettings = New ControllerSettingCollection()
            Me._onOffSettings = New ControllerSettingCollection()
            Me._bmsSystemSettings = New ControllerSettingCollection()
            Me._networkSystem = SystemTypes.None
        End Sub

		Public Property CompliantCount As Integer
			Get
				Return Me._compliantCount
			End Get
			Set
				Me._compliantCount = value
			End Set
		End Property

		''' <summary>
		''' Serialized as a CompliantSettings element with one CompliantSetting child per
		''' ControllerSettingEntity. The other three collections follow the same naming pattern.
		''' </summary>
		<XmlArray("CompliantSettings"), XmlArrayItem("CompliantSetting", GetType(ControllerSettingEntity))>
		Public ReadOnly Property CompliantSettings As ControllerSettingCollection
			Get
				Return Me._compliantSettings
			End Get
		End Property

		Public Property CentralCount As Integer
			Get
				Return Me._centralCount
			End Get
			Set
				Me._centralCount = value
			End Set
		End Property

		<XmlArray("CentralSettings"), XmlArrayItem("CentralSetting", GetType(ControllerSettingEntity))>
		Public ReadOnly Property CentralSettings As ControllerSettingCollection
			Get
				Return Me._centralSettings
			End Get
		End Property

		Public Property OnOffCount As Integer
			Get
				Return Me._onOffCount
			End Get
			Set
				Me._onOffCount = value
			End Set
		End Property

		<XmlArray("OnOffSettings"), XmlArrayItem("OnOffSetting", GetType(ControllerSettingEntity))>
		Public ReadOnly Property OnOffSettings As ControllerSettingCollection
			Get
				Return Me._onOffSettings
			End Get
		End Property

		Public Property BmsSystemCount As Integer
			Get
				Return Me._bmsSystemCount
			End Get
			Set
				Me._bmsSystemCount = value
			End Set
		End Property

		<XmlArray("BmsSystemSettings"), XmlArrayItem("BmsSystemSetting", GetType(ControllerSettingEntity))>
		Public ReadOnly Property BmsSystemSettings As ControllerSettingCollection
			Get
				Return Me._bmsSystemSettings
			End Get
		End Property

		''' <summary>
		''' BmsSystem, BmsServer and BmsGroupNo all read the first BMS setting. When that collection
		''' is empty they fall back to None, None and 0, and entries after the first never affect
		''' them.
		''' </summary>
		Public ReadOnly Property BmsSystem As SystemTypes
			Get
				If (Me._bmsSystemSettings.Count = 0) Then
					Return SystemTypes.None
				End If

				Return Me._bmsSystemSettings.Item(0).BmsSystem
			End Get
		End Property

		Public ReadOnly Property BmsServer As ServerTypes
			Get
				If (Me._bmsSystemSettings.Count = 0) Then
					Return ServerTypes.None
				End If

				Return Me._bmsSystemSettings.Item(0).BmsServer
			End Get
		End Property

		Public ReadOnly Property BmsGroupNo As Integer
			Get
				If (Me._bmsSystemSettings.Count = 0) Then
					Return 0
				End If

				Return Me._bmsSystemSettings.Item(0).BmsGroupNo
			End Get
		End Property

		''' <summary>
		''' The DefaultValue matches the constructor's None, so XmlSerializer leaves NetworkSystem
		''' out of the output while it keeps that value.
		''' </summary>
		<DefaultValue(GetType(SystemTypes), "None")>
		Public Property NetworkSystem As SystemTypes
			Get
				Return Me._networkSystem
			End Get
			Set
				Me._networkSystem = value
			End Set
		End Property

		<DefaultValue(GetType(ServerTypes), "None")>
		Public Property NetworkServer As ServerTypes
			Get
				Return Me._NetworkServer
			End Get
			Set
				Me._NetworkServer = value
			End Set
		End Property

		''' <summary>
		''' Matches the field's initial zero, so a group number of 0 is not written.
		''' </summary>
		<DefaultValue(0)>
		Public Property NetworkGroupNo As Integer
			Get
				Return Me._NetworkGroupNo
			End Get
			Set
				Me._NetworkGroupNo = value
			End Set
		End Property

		Public Property PowerDistribution As Boolean
			Get
				Return Me._PowerDistribution
			End Get
			Set
				Me._PowerDistribution = value
			End Set
		End Property

		' Methods
		Public Sub CopyConnectSettingBy(ByVal source As Integer, ByVal destination As Integer, ByVal type As ConnectUnitType)
			' All collections
			Dim collections As New List(Of ControllerSettingCollection)

			' The four collections are gathered so that one loop applies the same rule to each. A
			' new setting collection must also be added here, in RemoveConnectSettingBy and in the
			' clone.
			collections.Add(Me.CompliantSettings)
			collections.Add(Me.CentralSettings)
			collections.Add(Me.OnOffSettings)
			collections.Add(Me.BmsSystemSettings)

			' Setting at each collections
			For Each collection As ControllerSettingCollection In collections
				For Each setting As ControllerSettingEntity In collection
					' If signal line is connected to the original, copy to the destination.
					If (setting(source)) Then
						' Settings whose indexer is False for the source number are left
						' unchanged. The unit type decides how the collection-level copy treats
						' the numbers.
						setting.CopyConnectSetting(source, destination, type)
					End If
				Next setting
			Next collection
		End Sub

		<Obsolete("CopyConnectSettingBy を使用してください。")>
		Public Sub CopyConnectSetting(ByVal source As Integer, ByVal destination As Integer)
			' Forwards with ConnectUnitType.Outdoor, so older callers keep the Outdoor unit type
			' without passing it.
			Me.CopyConnectSettingBy(source, destination, ConnectUnitType.Outdoor)
		End Sub

		''' <summary>
		''' Delegates to each collection's own RemoveConnectSettingBy for the given unit type and
		''' number. The stored counts are left as they are.
		''' </summary>
		Public Sub RemoveConnectSettingBy(ByVal type As ConnectUnitType, ByVal no As Integer)
			Me._compliantSettings.RemoveConnectSettingBy(type, no)
			Me._centralSettings.RemoveConnectSettingBy(type, no)
			Me._onOffSettings.RemoveConnectSettingBy(type, no)
			Me._bmsSystemSettings.RemoveConnectSettingBy(type, no)
		End Sub

		<Obsolete("RemoveConnectSettingBy を使用してください。")>
		Public Sub RemoveConnectSetting(ByVal outdoorNo As Integer)
			' Calls each collection's single-argument RemoveConnectSetting directly rather than
			' forwarding to RemoveConnectSettingBy, so its effect follows that collection method.
			Me._compliantSettings.RemoveConnectSetting(outdoorNo)
			Me._centralSettings.RemoveConnectSetting(outdoorNo)
			Me._onOffSettings.RemoveConnectSetting(outdoorNo)
			Me._bmsSystemSettings.RemoveConnectSetting(outdoorNo)
		End Sub


		' IClone members

		Public Shadows Function Clone() As CentralControllerEntity
			' Typed wrapper over the ICloneable implementation, so callers get a
			' CentralControllerEntity without casting.
			Return DirectCast(Me.IClone_Clone(), CentralControllerEntity)
		End Function

		Private Function IClone_Clone() As Object Implements ICloneable.Clone
			' The copy starts as a new entity, so its four collections are always different
			' instances from this one's. Each AddRange appends the items returned by the matching
			' source collection's Clone.
			Dim newController As New CentralControllerEntity With {
							  .CompliantCount = Me._compliantCount
							  }
			newController.CompliantSettings.AddRange(Me._compliantSettings.Clone())

			newController.CentralCount = Me._centralCount
			newController.CentralSettings.AddRange(Me._centralSettings.Clone())

			newController.OnOffCount = Me._onOffCount
			newController.OnOffSettings.AddRange(Me._onOffSettings.Clone())

			newController.BmsSystemCount = Me._bmsSystemCount
			newController.BmsSystemSettings.AddRange(Me._bmsSystemSettings.Clone())

			' The network and power values are plain values and are copied as they are.
			newController.NetworkSystem = Me._networkSystem
			newController.NetworkServer = Me.NetworkServer
			newController.NetworkGroupNo = Me.NetworkGroupNo
			newController.PowerDistribution = Me.PowerDistribution

			Return newController
		End Function
	End Class
End Namespace
