' Keeps the culture name the application started with and the one most recently selected, then
' writes the selection into the executable's .config file. CheckCultureName records the selection
' and says whether it equals the starting culture. ChangeAppConfig uses that recorded value, so
' CheckCultureName must be called first. Until then both fields hold the constructor value and
' ChangeAppConfig writes nothing.
Option Strict On

Imports System.Configuration
Imports System.Windows.Forms

Namespace Manager
    Public Class AppConfigManager

#Region " 变量定义 "

        Private _cultureName As String
        Private _newCultureName As String

#End Region

#Region " 构造函数 "

        Public Sub New(ByVal cultureName As String)
            _cultureName = cultureName
            _newCultureName = cultureName
        End Sub

#End Region

#Region " 检查选择的文化信息与当前文化信息是否一致 "
        ''' <summary>
        ''' 检查选择的文化信息与当前文化信息是否一致
        ''' </summary>
        ''' <param name="menuItemTag">System.Windows.Forms.MenuItem.Tag</param>
        ''' <returns>True:一致，False:不一致</returns>
        Public Function CheckCultureName(ByVal menuItemTag As Object) As Boolean
            ' A Nothing tag becomes an empty string, so ToString is never called on Nothing.
            Return CheckCultureName(If(menuItemTag, String.Empty).ToString)
        End Function

        Public Function CheckCultureName(ByVal newCultureName As String) As Boolean
            ' The selection is stored even when it matches, so a later ChangeAppConfig always acts
            ' on the latest choice.
            _newCultureName = newCultureName

            Return _cultureName = _newCultureName
        End Function


#End Region

#Region "更改应用程序配置文件AppSettings节点中的文化信息值"
        ''' <summary>
        ''' 更改应用程序配置文件AppSettings节点中的文化信息值
        ''' </summary>
        Public Sub ChangeAppConfig()
            ' The file is opened and saved only when the selection differs from the starting
            ' culture.
            If _newCultureName <> _cultureName Then
                '获取配置文件信息
                Dim exeConfigFileMap As New ExeConfigurationFileMap

                ' The config path is the full executable path plus ".config", so it follows the
                ' running program wherever it is installed.
                exeConfigFileMap.ExeConfigFilename = String.Format("{0}.config", Application.ExecutablePath)

                Dim configuration As Configuration = ConfigurationManager.OpenMappedExeConfiguration(exeConfigFileMap, ConfigurationUserLevel.None)

                'AppSetting
                Dim appSettingSection As AppSettingsSection = DirectCast(configuration.GetSection("appSettings"), AppSettingsSection)
                Dim keyValueCollection As KeyValueConfigurationCollection = appSettingSection.Settings

                Dim keyValueDic As New List(Of KeyValueConfigurationElement)
                ' Item returns Nothing for a key that is absent; such entries stay in the list and
                ' are skipped by the Nothing check below.
                keyValueDic.Add(keyValueCollection.Item("Culture"))
                keyValueDic.Add(keyValueCollection.Item("System"))
                keyValueDic.Add(keyValueCollection.Item("Model"))
                keyValueDic.Add(keyValueCollection.Item("Uploader"))
                keyValueDic.Add(keyValueCollection.Item("ModelList"))
                keyValueDic.Add(keyValueCollection.Item("CorrespondenceModel"))

                appSettingSection.SectionInformation.ForceSave = True
                For Each configElement As KeyValueConfigurationElement In keyValueDic
                    If configElement IsNot Nothing Then
                        ' The culture is the second backslash-separated segment, e.g.
                        ' "Data\en-US\Model" splits into 3 parts and becomes "Data\ja-JP\Model". A
                        ' value with two or fewer segments is rejoined unchanged.
                        Dim configElementArray As String() = configElement.Value.Split("\"c)
                        If configElementArray.Length > 2 Then
                            configElementArray(1) = _newCultureName
                        End If
                        configElement.Value = String.Join("\", configElementArray)
                    End If
                Next

                '保存AppSetting
                configuration.Save(ConfigurationSaveMode.Full)
            End If
        End Sub

#End Region
    End Class
End Namespace
