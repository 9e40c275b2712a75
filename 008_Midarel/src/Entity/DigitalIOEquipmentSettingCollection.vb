Namespace Entity
    ''' <summary>
    ''' 拡張連絡仕様追加(20110601). The external equipment I/O assignments.
    ''' </summary>
    Public Class DigitalIOEquipmentSettingCollection
        Inherits List(Of DigitalIOEquipmentSetting)
        Implements ICloneable

        Public Function Clone() As DigitalIOEquipmentSettingCollection
            Return DirectCast(Me.CloneableClone(), DigitalIOEquipmentSettingCollection)
        End Function

        ''' <summary>
        ''' The new collection holds the Clone result of each item in the same order. Adding to or
        ''' removing from the copy leaves this list unchanged.
        ''' </summary>
        Protected Function CloneableClone() As Object Implements ICloneable.Clone
            Dim result As New DigitalIOEquipmentSettingCollection()
            For Each item As DigitalIOEquipmentSetting In Me
                result.Add(item.Clone())
            Next
            Return result
        End Function

    End Class
End Namespace
