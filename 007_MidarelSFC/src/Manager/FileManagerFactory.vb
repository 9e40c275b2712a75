' Chooses the concrete AbstractFileManager for the system type and gives each manager the same
' settings, equipment entity and template collection. The templates are loaded from the system
' default's template path before the type is examined.
Imports Midarel.Manager

Namespace Manager
    Public Class FileManagerFactory

        Public Function GetFileManager(systemDefault As SFC.Entity.SystemModelDefault, settings As Midarel.Entity.Settings, equipmentEntity As Midarel.Entity.EquipmentEntity) As AbstractFileManager
            Dim templateCollection As Midarel.Entity.TemplateCollection = New TemplateManager().Load(systemDefault.GetTemplateFullPath())
            Dim fileManager As AbstractFileManager = Nothing
            Select Case systemDefault.SystemType
                ' Each manager class handles a group of related system types; for example, three
                ' touch-screen variants share TouchScreenFileManager.
                Case SystemTypes.TouchScreen, SystemTypes.TouchScreen1Series, SystemTypes.TouchScreen128
                    fileManager = New TouchScreenFileManager(settings, equipmentEntity, templateCollection)
                Case SystemTypes.Compliant, SystemTypes.Compliant0Series, SystemTypes.Compliant1Series
                    fileManager = New CompliantFileManager(settings, equipmentEntity, templateCollection)
                Case SystemTypes.WebBased
                    fileManager = New WebBasedFileManager(settings, equipmentEntity, templateCollection)
                Case SystemTypes.BACnet
                    fileManager = New BACnetFileManager(settings, equipmentEntity, templateCollection)
                Case SystemTypes.ChillerRemote
                    fileManager = New ChillerRemoteFileManager(settings, equipmentEntity, templateCollection)
                Case SystemTypes.MultiRemote
                    fileManager = New MultiRemoteFileManager(settings, equipmentEntity, templateCollection)
            End Select
            ' If the system type matches no Case, fileManager stays Nothing and is returned as
            ' Nothing, so callers must check for it.
            Return fileManager
        End Function

    End Class
End Namespace
