Imports System.Xml.Serialization

Namespace Entity
    ''' <summary>
    ''' BACnet 連携通信設定。Holds the interlock links, the object event settings, the partner
    ''' devices, the object priorities and the foreign devices. Every collection is created here,
    ''' so XmlSerializer fills it in place.
    ''' </summary>
    Public Class ControlCommunicationSetting
        Implements ICloneable

#Region " Properties "

        ''' <summary>連携設定</summary>
        <XmlArray("Links"), XmlArrayItem("Link", GetType(ControlLinkEntity))> _
        Public ReadOnly Property Links() As New ControlLinkCollection

        ''' <summary>オブジェクト設定</summary>
        <XmlArray("Objects"), XmlArrayItem("Object", GetType(ControlObjectEntity))> _
        Public Property Objects() As New ControlObjectCollection

        ''' <summary>通信相手設定</summary>
        <XmlArray("Partners"), XmlArrayItem("Partner", GetType(ControlPartnerEntity))> _
        Public ReadOnly Property Partners() As New ControlPartnerCollection

        ''' <summary>優先度設定</summary>
        <XmlArray("Priorites"), XmlArrayItem("Priority", GetType(ControlPriorityEntity))> _
        Public ReadOnly Property Priorites() As New ControlPriorityCollection

        ''' <summary>フォーリンデバイス設定</summary>
        <XmlArray("ForeignDevices"), XmlArrayItem("ForeignDevice", GetType(ControlForeignDeviceEntity))> _
        Public ReadOnly Property ForeignDevices() As New ControlForeignDeviceCollection

#End Region

#Region " Clone "

        Public Function Clone() As ControlCommunicationSetting
            Return DirectCast(Me.CloneableClone(), ControlCommunicationSetting)
        End Function

        ''' <summary>
        ''' Each entry is cloned into the new instance's own collections.
        ''' </summary>
        Protected Function CloneableClone() As Object Implements ICloneable.Clone
            Dim result As New ControlCommunicationSetting()

            result.Links.AddRange(Me.Links.Clone())
            result.Objects.AddRange(Me.Objects.Clone())
            result.Partners.AddRange(Me.Partners.Clone())
            result.Priorites.AddRange(Me.Priorites.Clone())
            result.ForeignDevices.AddRange(Me.ForeignDevices.Clone())

            Return result
        End Function

#End Region

    End Class

    ''' <summary>
    ''' Links ordered by No. GetEntity finds the link with the No of the given key.
    ''' </summary>
    Public Class ControlLinkCollection
        Inherits List(Of ControlLinkEntity)

        Public Function GetEntity(ByVal target As ControlLinkEntity) As ControlLinkEntity
            ' Nothing when no link has the key's No.
            Return Me.Find(Function(item) item.CompareTo(target) = 0)
        End Function

        Public Function Clone() As ControlLinkCollection
            Dim result As New ControlLinkCollection()
            For Each item As ControlLinkEntity In Me
                result.Add(item.Clone())
            Next
            Return result
        End Function

    End Class

    ''' <summary>
    ''' Objects ordered by ControlObjects once sorted; callers BinarySearch after Sort.
    ''' </summary>
    Public Class ControlObjectCollection
        Inherits List(Of ControlObjectEntity)

        Public Function Clone() As ControlObjectCollection
            Dim result As New ControlObjectCollection()
            For Each item As ControlObjectEntity In Me
                result.Add(item.Clone())
            Next
            Return result
        End Function

    End Class

    Public Class ControlPartnerCollection
        Inherits List(Of ControlPartnerEntity)

        Public Function Clone() As ControlPartnerCollection
            Dim result As New ControlPartnerCollection()
            For Each item As ControlPartnerEntity In Me
                result.Add(item.Clone())
            Next
            Return result
        End Function

    End Class

    ''' <summary>
    ''' Priorities per ControlPriorityObjects. GetEntity finds the entry for the key's Objects.
    ''' </summary>
    Public Class ControlPriorityCollection
        Inherits List(Of ControlPriorityEntity)

        Public Function GetEntity(ByVal target As ControlPriorityEntity) As ControlPriorityEntity
            Return Me.Find(Function(item) item.CompareTo(target) = 0)
        End Function

        Public Function Clone() As ControlPriorityCollection
            Dim result As New ControlPriorityCollection()
            For Each item As ControlPriorityEntity In Me
                result.Add(item.Clone())
            Next
            Return result
        End Function

    End Class
End Namespace
