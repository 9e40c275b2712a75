' Picks the concrete AbstractExcelManager for a system type after loading the template named by
' that system's defaults. Touch screen, compliant, BACnet and multi-remote types each map to their
' own manager, and every manager is built from the same message manager, defaults and parameter.
Imports Midarel.SFC.Entity
Imports Midarel.Entity

Namespace Manager

    ''' <summary>
    '''     エクセルマネージャーファクトリー
    ''' </summary>
    ''' <remarks></remarks>
    Public Class ExcelManagerFactory

        ''' <summary>
        '''     エクセルマネージャー取得
        ''' </summary>
        ''' <param name="message"></param>
        ''' <param name="systemDefault"></param>
        ''' <param name="parameter"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Function GetExcelManager(ByVal message As VALRIVIA.Framework.UI.Forms.Control.MessageManager, ByVal systemDefault As Midarel.SFC.Entity.SystemModelDefault, ByVal parameter As Midarel.SFC.Entity.Parameter) As AbstractExcelManager
            Dim result As AbstractExcelManager = Nothing

            ' テンプレート初期化
            Dim templeteManager As New Midarel.Manager.TemplateManager
            ' The template is loaded for every system type, including those for which Nothing is
            ' returned, and the TemplateManager instance is a local that is not kept after this
            ' call.
            templeteManager.Load(systemDefault.GetTemplateFullPath())

            Select Case systemDefault.SystemType
                Case SystemTypes.TouchScreen0Series, SystemTypes.TouchScreen1Series, SystemTypes.TouchScreen128
                    result = New TouchScreenExcelManager(message, systemDefault, parameter)
                Case SystemTypes.Compliant, SystemTypes.Compliant0Series, SystemTypes.Compliant1Series
                    result = New CompliantExcelManager(message, systemDefault, parameter)
                Case SystemTypes.BACnet
                    result = New BACnetExcelManager(message, systemDefault, parameter)
                Case SystemTypes.MultiRemote
                    result = New MultiRemoteExcelManager(message, systemDefault, parameter)
                ' These types, and any value not listed, leave result as Nothing, so the function
                ' returns Nothing and callers must check for it before use.
                Case SystemTypes.BACnetGW, SystemTypes.BACnetIcont, SystemTypes.BACnetAAC, SystemTypes.ChillerRemote
                Case SystemTypes.LonWorks, SystemTypes.Modbus, SystemTypes.IVuInterface, SystemTypes.WifiControl
                Case Else
            End Select

            Return result
        End Function

    End Class

End Namespace
