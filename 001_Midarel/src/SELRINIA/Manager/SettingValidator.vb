' Checks one named setting property against an expected text, reading it by reflection from either
' the system settings or the system model defaults.
Imports Midarel.Entity
Imports Midarel.SFC.Entity
Imports VALRIVIA.Framework.Util

Namespace SELRINIA.Manager

    Public Module SettingValidator
        Public Function Validate(settings As Settings, systemDefault As SystemModelDefault,
                                 type As String, propertyName As String,
                                 expected As String, matchResult As Boolean,
                                 nullSetting As Boolean) As Boolean

            Dim setting As Object = Nothing
            Select Case True
                Case "System".Equals(type, StringComparison.OrdinalIgnoreCase)
                    If settings Is Nothing = False Then
                        setting = ReflectionUtils.GetPropertyValue(propertyName, settings.SystemSetting)
                    End If
                Case "SystemDefault".Equals(type, StringComparison.OrdinalIgnoreCase)
                    If systemDefault Is Nothing = False Then
                        setting = ReflectionUtils.GetPropertyValue(propertyName, systemDefault)
                    End If
            End Select

            ' An unknown type, a missing source object or a Nothing property value all return
            ' nullSetting.
            If setting Is Nothing Then
                Return nullSetting
            End If

            ' Case-sensitive text comparison that matchResult False inverts; e.g. expected "1",
            ' value 1 and matchResult False return False.
            Return expected.Equals(setting.ToString(), StringComparison.Ordinal) = matchResult
        End Function
    End Module

End Namespace
