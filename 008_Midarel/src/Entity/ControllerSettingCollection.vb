' Holds controller settings as a collection that can be looked up by controller number or by
' connected outdoor unit, can strip a connection from every controller at once, and can deep-copy
' itself by cloning each entity.
Namespace Entity
    Public Class ControllerSettingCollection
        Inherits VALRIVIA.Framework.Collections.GenericCollection(Of ControllerSettingEntity)
        Implements ICloneable

        Public Function GetEntity(ByVal no As Integer) As ControllerSettingEntity

            ' The probe entity carries only the number, which is enough because
            ' ControllerSettingEntity compares by No alone; a binary search can only find it when
            ' the collection is kept in ascending No order.
            Dim index As Integer = Me.BinarySearch(New ControllerSettingEntity(no))

            ' A negative index is treated as not found and yields Nothing.
            If index > -1 Then
                Return Me(index)
            Else
                Return Nothing
            End If

        End Function

        Public Function GetOutdoorConnectedEntity(ByVal outdoorNo As Integer) As ControllerSettingEntity


            ' Returns the first controller in collection order that has such a connection; later
            ' matches are ignored.
            For Each setting As ControllerSettingEntity In Me
                If setting.IsConnectedToOutdoor(outdoorNo) Then
                    Return setting
                End If
            Next

            Return Nothing


        End Function

        Public Sub RemoveConnectSettingBy(ByVal type As ConnectUnitType, ByVal no As Integer)

            For Each setting As ControllerSettingEntity In Me
                setting.RemoveConnectSettingBy(type, no)

            Next


        End Sub

        <Obsolete("RemoveConnectSettingBy を使用してください。")> _
        Public Sub RemoveConnectSetting(ByVal outdoorNo As Integer)
            RemoveConnectSettingBy(ConnectUnitType.Outdoor, outdoorNo)
        End Sub

        Public Function Clone() As ControllerSettingCollection
            Return CType(Me.CloneableClone, ControllerSettingCollection)
        End Function

        Public Function CloneableClone() As Object
            Dim ret As New ControllerSettingCollection
            For Each entity As ControllerSettingEntity In Me
                ret.Add(entity.Clone)
            Next
            Return ret
        End Function

        Private Function ICloneable_Clone() As Object Implements System.ICloneable.Clone
            Return Me.CloneableClone
        End Function

    End Class
End Namespace
