Imports Midarel.SFC.Utility

Namespace Manager

    ''' <summary>
    ''' Names of the system types as the current destination shows them.
    ''' </summary>
    Public Class CountrySettingManager

        Private ReadOnly _messageManager As New VALRIVIA.Framework.UI.Forms.Control.MessageManager()

        ''' <summary>
        ''' The shown name of a system type (see SettingUtility.GetSystemName); String.Empty for a type
        ''' that has no name.
        ''' </summary>
        Public Function GetSystemName(ByVal systemType As SystemTypes) As String
            Return SettingUtility.GetSystemName(systemType, Me._messageManager)
        End Function

    End Class

End Namespace
