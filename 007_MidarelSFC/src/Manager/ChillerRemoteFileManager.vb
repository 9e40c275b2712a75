' Writes a device's setting files from a collection of templates. OutputFiles picks a writer by
' each template's extension: ".NETWORK" produces a network file from server entry 1, an empty
' extension produces a system file filled from SystemSetting properties, and any other extension
' produces nothing. Each writer calls SetEncoding first, which sets the inherited Encoding used by
' its StreamWriter. Defaults loaded once in the constructor fill a blank subnet mask or gateway.
Option Strict On
Imports System.IO
Imports Midarel.SFC.Entity
Imports Midarel.SFC.Utility

Namespace Manager
    Public Class ChillerRemoteFileManager
        Inherits AbstractFileManager

#Region " 变量定义 "
        Private Const addressSplitChar As Char = "."c

        ''' <summary>
        ''' Loaded once per instance; it may be Nothing, and every use checks for that.
        ''' </summary>
        Private _systemDefault As SystemModelDefault
#End Region

        Public Sub New(ByVal settings As Midarel.Entity.Settings, ByVal equipmentEntity As Midarel.Entity.EquipmentEntity, ByVal templateCollection As Midarel.Entity.TemplateCollection)
            MyBase.New(settings, equipmentEntity, templateCollection)

            Dim smdMgr As New SystemModelDefaultManager
            _systemDefault = smdMgr.GetSystemModelDefault(settings.SystemType, settings.SystemModelNo, True)
        End Sub


        Public Overrides Sub OutputFiles(ByVal folder As String)
            For Each template As Midarel.Entity.TemplateEntity In TemplateCollection.Items
                ' Upper-casing makes the match case-insensitive, so ".network" also selects the
                ' network writer.
                Select Case template.Extension.ToUpperInvariant
                    Case ".NETWORK"
                        OutputNetworkFile(folder, template)
                    Case ""
                        OutputSystemFile(folder, template)
                End Select
            Next
        End Sub

        Private Sub OutputNetworkFile(ByVal directory As String, ByVal template As Midarel.Entity.TemplateEntity)
            SetEncoding(template)
            OutputNetworkSettingFile(Path.Combine(directory, template.FileName), template, 1)
        End Sub

        Private Sub OutputSystemFile(ByVal directory As String, ByVal template As Midarel.Entity.TemplateEntity)
            SetEncoding(template)
            OutputSystemSettingFile(Path.Combine(directory, template.FileName), template)
        End Sub

        Private Sub OutputNetworkSettingFile(ByVal filePath As String, ByVal template As Midarel.Entity.TemplateEntity, ByVal serverNo As Integer)
            Dim serverSetting As Midarel.Entity.ServerSetting = Settings.ServerSettings(serverNo)

            Dim ip As String = serverSetting.IPAddress
            Dim subnetMask As String = serverSetting.SubnetMask
            Dim gateway As String = serverSetting.DefaultGateway

            ' A mask counts as blank when it is empty or only dots, e.g. "..." becomes "" and the
            ' model default is used.
            If String.IsNullOrEmpty(subnetMask.Replace(".", String.Empty)) AndAlso _systemDefault IsNot Nothing Then
                subnetMask = _systemDefault.DefaultNetMask
            End If

            If String.IsNullOrEmpty(gateway.Replace(".", String.Empty)) AndAlso _systemDefault IsNot Nothing Then
                gateway = _systemDefault.DefaultGateway
            End If

            ip = StringUtility.FixAddressString(ip)
            subnetMask = StringUtility.FixAddressString(subnetMask)
            gateway = StringUtility.FixAddressString(gateway)

            ' The mask is passed as a length rather than dotted text, so the template's
            ' placeholder {1} receives that number.
            Dim length As Integer = StringUtility.GetSubnetMaskLength(subnetMask)
            Dim replaceStrings(2) As Object
            replaceStrings(0) = ip
            replaceStrings(1) = length
            replaceStrings(2) = gateway

            ' The template line is chosen by server type; its placeholders are {0} for the IP, {1}
            ' for the mask length and {2} for the gateway.
            Dim settingText As String = String.Format(template.GetTemplate(FormatAreas.Line, Settings.ServerType.ToString).Value, replaceStrings)

            Using writer As New StreamWriter(filePath, False, Me.Encoding)
                writer.Write(settingText)
            End Using
        End Sub

        Private Sub OutputSystemSettingFile(ByVal filePath As String, ByVal template As Midarel.Entity.TemplateEntity)
            ' Splitting on "{" gives one more piece than the number of placeholders, e.g.
            ' "A={0};B={1}" yields 3 slots. That is enough for indexes 0 and 1.
            Dim textList() As String = template.GetTemplateValue(FormatAreas.Line, "-1").Split("{"c)

            ' This file uses the encoding prepared by SetEncoding, so a UTF-8 template here writes
            ' no BOM.
            Using writer As New StreamWriter(filePath, False, Me.Encoding)
                For i As Integer = 0 To textList.Length - 1
                    ' A LineItem entry keyed by the slot index names the SystemSetting property
                    ' for that placeholder. Slots without one keep their fragment text, which
                    ' String.Format ignores unless referenced.
                    Dim formatEntity As Midarel.Entity.FormatEntity = template.GetTemplate(FormatAreas.LineItem, i.ToString)
                    If formatEntity IsNot Nothing Then
                        Dim propertyName As String = formatEntity.Value
                        textList(i) = VALRIVIA.Framework.Util.ReflectionUtils.GetPropertyValue(propertyName, Settings.SystemSetting).ToString
                    End If
                Next

                ' The template line is read again, unsplit, and its placeholders are filled from
                ' textList.
                writer.Write(String.Format(template.GetTemplateValue(FormatAreas.Line, "-1"), textList))
            End Using
        End Sub

        Private Sub SetEncoding(ByVal template As Midarel.Entity.TemplateEntity)
            ' Encoding is reset per template, so files with different template encodings can be
            ' written by one instance.
            Encoding = template.Encoding
            If TypeOf Encoding Is System.Text.UTF8Encoding Then 'UTF-8要設定為不帶BOM
                Encoding = New System.Text.UTF8Encoding(False) 'falseで不带BOM
            End If
        End Sub
    End Class
End Namespace
