Namespace Manager

    ''' <summary>
    ''' Reads what the upload list shows of a settings file in the newer format: its building name
    ''' and whether its output was validated.
    ''' </summary>
    Public Class SettingConvertManager

        ''' <summary>Option key under which a settings file records that its output was validated.</summary>
        Private Const ValidatedOutputKey As String = "ValidatedOutput"

        ''' <summary>
        ''' The building name of the settings file; String.Empty when the file cannot be read.
        ''' </summary>
        Public Function GetBuildingName(ByVal path As String) As String
            Dim settings As Midarel.Entity.Settings = New SettingManager().Read(path)
            If settings Is Nothing Then Return String.Empty
            Return settings.SystemSetting.BuildingName
        End Function

        ''' <summary>
        ''' True when the settings file holds the ValidatedOutput option set to True; False when it
        ''' does not, or cannot be read.
        ''' </summary>
        Public Function GetValidatedOutput(ByVal path As String) As Boolean
            Dim settings As Midarel.Entity.Settings = New SettingManager().Read(path)
            If settings Is Nothing Then Return False
            Dim entity As Midarel.Entity.KeyValueEntity = settings.Options.GetKeyValueEntity(ValidatedOutputKey)
            Dim result As Boolean = False
            Return entity IsNot Nothing AndAlso Boolean.TryParse(entity.Value, result) AndAlso result
        End Function

    End Class

End Namespace
