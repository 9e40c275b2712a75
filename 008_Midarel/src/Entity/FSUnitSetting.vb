Namespace Entity
    ''' <summary>
    ''' ユニット計数2対応 2011/06/01. One FS unit of the settings. No caller reads a member yet.
    ''' </summary>
    Public Class FSUnitSetting
        Implements ICloneable

        ''' <summary>
        ''' Clone returns the typed copy by casting the object built in CloneableClone, so both
        ''' entry points give the same result.
        ''' </summary>
        Public Function Clone() As FSUnitSetting
            Return DirectCast(Me.CloneableClone(), FSUnitSetting)
        End Function

        Protected Function CloneableClone() As Object Implements ICloneable.Clone
            ' The clone is a fresh instance and reads nothing from the source, so any member added
            ' later must be copied here too.
            Return New FSUnitSetting()
        End Function

    End Class

    Public Class FSUnitSettingCollection
        Inherits List(Of FSUnitSetting)
        Implements ICloneable

        Public Function Clone() As FSUnitSettingCollection
            Return DirectCast(Me.CloneableClone(), FSUnitSettingCollection)
        End Function

        ''' <summary>
        ''' Each item is cloned in list order, so the copy shares no FSUnitSetting instance with the
        ''' source.
        ''' </summary>
        Protected Function CloneableClone() As Object Implements ICloneable.Clone
            Dim result As New FSUnitSettingCollection()
            For Each item As FSUnitSetting In Me
                result.Add(item.Clone())
            Next
            Return result
        End Function

    End Class
End Namespace
