Imports System.Xml.Serialization

Namespace Entity
    '2023/7/26 NOTE:必要に応じてPropertiesとEquals関数も更新すること

    Public Class CorrespondenceDefault
        Implements ICloneable
        Implements IEquatable(Of CorrespondenceDefault)

        ''' <summary>
        ''' Strings start as "" and the list starts as an empty instance rather than Nothing,
        ''' because Clone and GetHashCode call members on them without checks. XmlSerializer also
        ''' needs this parameterless constructor to create instances.
        ''' </summary>
        Public Sub New()
            ' Each string property named here starts as "", so a new object keeps "" rather than
            ' Nothing. So does one that XmlSerializer reads from XML lacking that element, because
            ' XmlSerializer only sets properties whose elements it finds.
            Me.TemplateFilePath = ""
            Me.AddressFilePath = ""
            Me.AddressSheetName = ""
            Me.Language = ""
            ' Boolean flags are set to False here even though that is already their type default.
            ' The properties declared after RequiredCentralAddress get no such line and rely on
            ' the default instead.
            Me.AllowSettingGraph = False
            Me.AllowGroupingPulseChannel = False
            Me.NeedWebReboot = False
            Me.MailSetting = ""
            Me.SupportAuthentication = ""
            Me.SupportedSmtpConnectionSecurity = False
            Me.AdditionalUploadFileExtensions = ""
            Me.Overwrite = False
            Me.UploadableAdditionalFile = ""
            ' Convertion and EnableControlModels start at their enumeration members named None.
            ' Equals and GetHashCode then compare and hash them like any other value.
            Me.Convertion = ConvertionUses.None
            Me.AllowDualSetPointSchedule = False
            Me.AllowDecimalSeparator = False
            Me.CorrectSummerTime = False
            Me.AllowControlObjectVentilationMode = False
            Me.AllowControlObjectVentilationCapacity = False
            Me.AllowControlObjectVentilationOperation = False
            Me.LocalIDMaskPattern = ""
            Me.DefaultLocalID = ""
            Me.EnableControlModels = AllowControlModels.None
            ' Starts at 0. As an Integer its hash in GetHashCode is the number itself, so a count
            ' of 5 contributes 5 to the Xor.
            Me.MaximumAllOutdoorCount = 0
            Me.TogetherRemoteMonitoring = False
            Me.TogetherRemoteMonitoringType = False
            Me.DetailSettingMode = False
            Me.AllowMiddleEastESMA = False
            Me.AllowRefrigerantLeakage = False
            Me.AllowSimpleSettingMode = False
            Me.HideNumberOfIndoor = False
            Me.HideNumberOfRelayInterface = False
            Me.HideBackLightSaveCount = False
            Me.HideCodeFileLanguage = False
            Me.DisplayGroupNameHeader = False
            ' Created here so that Clone can add to it and GetHashCode can read its Count.
            Me.TccLinkSettings = New List(Of String)
            ' The last three values set here still belong to the group that both Equals and
            ' GetHashCode cover. None of the properties declared after RequiredCentralAddress is
            ' assigned in this constructor.
            Me.DisableCentralAddress = False
            Me.GraphDisplayTemperature = ""
            Me.RequiredCentralAddress = False
        End Sub

        ''' <summary>
        ''' Path and name settings are plain strings with no format check in this class. Whatever
        ''' XmlSerializer reads or a caller assigns is kept as is and takes part in Equals and
        ''' GetHashCode.
        ''' </summary>
        Public Property TemplateFilePath As String

        Public Property AddressFilePath As String

        ''' <summary>
        ''' AddressSheetName is compared separately from AddressFilePath in Equals, so the same file
        ''' with a different sheet name gives an unequal object.
        ''' </summary>
        Public Property AddressSheetName As String

        ''' <summary>
        ''' Language is set in New and is both compared and hashed. DisplayLanguage further down is
        ''' compared but not hashed.
        ''' </summary>
        Public Property Language As String

        Public Property AllowSettingGraph As Boolean

        Public Property AllowGroupingPulseChannel As Boolean

        Public Property NeedWebReboot As Boolean

        Public Property MailSetting As String

        Public Property SupportAuthentication As String

        Public Property SupportedSmtpConnectionSecurity As Boolean

        Public Property AdditionalUploadFileExtensions As String

        Public Property Overwrite As Boolean

        Public Property UploadableAdditionalFile As String

        ''' <summary>
        ''' Typed by the ConvertionUses enumeration. Clone copies it by value and Equals compares it
        ''' with =, so two objects match only when they hold the same member.
        ''' </summary>
        Public Property Convertion As ConvertionUses

        Public Property AllowDualSetPointSchedule As Boolean

        Public Property AllowDecimalSeparator As Boolean

        Public Property CorrectSummerTime As Boolean

        Public Property AllowControlObjectVentilationMode As Boolean

        Public Property AllowControlObjectVentilationCapacity As Boolean

        Public Property AllowControlObjectVentilationOperation As Boolean

        Public Property LocalIDMaskPattern As String

        Public Property DefaultLocalID As String

        Public Property EnableControlModels As AllowControlModels

        Public Property MaximumAllOutdoorCount As Integer

        Public Property TogetherRemoteMonitoring As Boolean

        Public Property TogetherRemoteMonitoringType As Boolean

        Public Property DetailSettingMode As Boolean

        Public Property AllowMiddleEastESMA As Boolean

        Public Property AllowRefrigerantLeakage As Boolean

        Public Property AllowSimpleSettingMode As Boolean

        Public Property HideNumberOfIndoor As Boolean

        Public Property HideNumberOfRelayInterface As Boolean

        Public Property HideBackLightSaveCount As Boolean

        Public Property HideCodeFileLanguage As Boolean

        Public Property DisplayGroupNameHeader As Boolean

        ''' <summary>
        ''' Each entry is serialized as a Setting element inside the TccLinkSettings element, for
        ''' example &lt;TccLinkSettings&gt;&lt;Setting&gt;x&lt;/Setting&gt;&lt;/TccLinkSettings&gt;.
        ''' </summary>
        <XmlArrayItem(ElementName:="Setting", Type:=GetType(String))>
        Public Property TccLinkSettings As List(Of String)

        ''' <summary>
        ''' DisableCentralAddress, GraphDisplayTemperature and RequiredCentralAddress are the last
        ''' properties GetHashCode reads. Everything declared below still counts in Clone and
        ''' Equals.
        ''' </summary>
        Public Property DisableCentralAddress As Boolean

        Public Property GraphDisplayTemperature As String

        Public Property RequiredCentralAddress As Boolean

        ' Settings of the settings editor's grid views (columns shown, limits, T2C link support);
        ' DisplayLanguage is a comma-separated list of display language codes like Language.
        Public Property AllowNewSettingFileFormat As Boolean

        ''' <summary>
        ''' Like the other properties from here to SecretOnly, it is not assigned in New. It starts
        ''' at False, and an XML file without its element leaves it False.
        ''' </summary>
        Public Property SupportT2cLink As Boolean

        Public Property AllowProhibitRequest As Boolean

        ''' <summary>
        ''' Starts at 0 because New does not set it. Equals compares it but GetHashCode ignores it,
        ''' so two objects differing only here share a hash yet are unequal.
        ''' </summary>
        Public Property MaxSummerTime As Integer

        Public Property AllowCentralID As Boolean

        ''' <summary>
        ''' Starts at 0 by type default. XmlSerializer writes it as an element holding the number
        ''' and reads it back into this Integer.
        ''' </summary>
        Public Property MaxPartnerIpAddress As Integer

        Public Property AllowDetailedDemandValue As Boolean

        Public Property AllowExtensionPulseRange As Boolean

        Public Property HideReportSettings As Boolean

        Public Property AllowPeakcutSettings As Boolean

        Public Property AllowDisplayOfSettingGridConnectedDefrost As Boolean

        Public Property AllowEnergymonitorUnitgraphExtendDisplaySetting As Boolean

        Public Property AllowWhohasServiceEnabled As Boolean

        ''' <summary>
        ''' This is a separate property from AllowDualSetPointSchedule. Unlike that one, it is not
        ''' set in New and not hashed, but Clone and Equals handle both.
        ''' </summary>
        Public Property AllowDualSetpointSetting As Boolean

        Public Property AllowDeviceObjectNameSetting As Boolean

        Public Property MaxForeignDevice As Integer

        Public Property AllowOtherLineIndoorFamily As Boolean

        ''' <summary>
        ''' Starts False by type default. Like the other properties below RequiredCentralAddress, it
        ''' does not affect GetHashCode.
        ''' </summary>
        Public Property SecretOnly As Boolean

        ''' <summary>
        ''' This is the only property given its start value by an inline initializer instead of New.
        ''' The initializer runs before the constructor body, so DisplayLanguage is "" from the
        ''' start, and Clone then overwrites it with the source value.
        ''' </summary>
        Public Property DisplayLanguage As String = ""

        ''' <summary>
        ''' The copy always compares equal to this instance under Equals and gets the same hash.
        ''' </summary>
        Public Function Clone() As CorrespondenceDefault
            ' New runs first and sets every default, including the empty TccLinkSettings list. The
            ' initializer then overwrites each listed property with this instance's value, so any
            ' property left out of the list keeps its constructor default in the copy.
            Dim cloneObject As New CorrespondenceDefault() With {
                .TemplateFilePath = Me.TemplateFilePath,
                .AddressFilePath = Me.AddressFilePath,
                .AddressSheetName = Me.AddressSheetName,
                .Language = Me.Language,
                .AllowSettingGraph = Me.AllowSettingGraph,
                .AllowGroupingPulseChannel = Me.AllowGroupingPulseChannel,
                .NeedWebReboot = Me.NeedWebReboot,
                .MailSetting = Me.MailSetting,
                .SupportAuthentication = Me.SupportAuthentication,
                .SupportedSmtpConnectionSecurity = Me.SupportedSmtpConnectionSecurity,
                .AdditionalUploadFileExtensions = Me.AdditionalUploadFileExtensions,
                .Overwrite = Me.Overwrite,
                .UploadableAdditionalFile = Me.UploadableAdditionalFile,
                .Convertion = Me.Convertion,
                .AllowDualSetPointSchedule = Me.AllowDualSetPointSchedule,
                .AllowDecimalSeparator = Me.AllowDecimalSeparator,
                .CorrectSummerTime = Me.CorrectSummerTime,
                .AllowControlObjectVentilationMode = Me.AllowControlObjectVentilationMode,
                .AllowControlObjectVentilationCapacity = Me.AllowControlObjectVentilationCapacity,
                .AllowControlObjectVentilationOperation = Me.AllowControlObjectVentilationOperation,
                .LocalIDMaskPattern = Me.LocalIDMaskPattern,
                .DefaultLocalID = Me.DefaultLocalID,
                .EnableControlModels = Me.EnableControlModels,
                .MaximumAllOutdoorCount = Me.MaximumAllOutdoorCount,
                .TogetherRemoteMonitoring = Me.TogetherRemoteMonitoring,
                .TogetherRemoteMonitoringType = Me.TogetherRemoteMonitoringType,
                .DetailSettingMode = Me.DetailSettingMode,
                .AllowMiddleEastESMA = Me.AllowMiddleEastESMA,
                .AllowRefrigerantLeakage = Me.AllowRefrigerantLeakage,
                .AllowSimpleSettingMode = Me.AllowSimpleSettingMode,
                .HideNumberOfIndoor = Me.HideNumberOfIndoor,
                .HideNumberOfRelayInterface = Me.HideNumberOfRelayInterface,
                .HideBackLightSaveCount = Me.HideBackLightSaveCount,
                .HideCodeFileLanguage = Me.HideCodeFileLanguage,
                .DisplayGroupNameHeader = Me.DisplayGroupNameHeader,
                .DisableCentralAddress = Me.DisableCentralAddress,
                .GraphDisplayTemperature = Me.GraphDisplayTemperature,
                .RequiredCentralAddress = Me.RequiredCentralAddress,
                .AllowNewSettingFileFormat = Me.AllowNewSettingFileFormat,
                .SupportT2cLink = Me.SupportT2cLink,
                .AllowProhibitRequest = Me.AllowProhibitRequest,
                .MaxSummerTime = Me.MaxSummerTime,
                .AllowCentralID = Me.AllowCentralID,
                .MaxPartnerIpAddress = Me.MaxPartnerIpAddress,
                .AllowDetailedDemandValue = Me.AllowDetailedDemandValue,
                .AllowExtensionPulseRange = Me.AllowExtensionPulseRange,
                .HideReportSettings = Me.HideReportSettings,
                .AllowPeakcutSettings = Me.AllowPeakcutSettings,
                .AllowDisplayOfSettingGridConnectedDefrost = Me.AllowDisplayOfSettingGridConnectedDefrost,
                .AllowEnergymonitorUnitgraphExtendDisplaySetting = Me.AllowEnergymonitorUnitgraphExtendDisplaySetting,
                .AllowWhohasServiceEnabled = Me.AllowWhohasServiceEnabled,
                .AllowDualSetpointSetting = Me.AllowDualSetpointSetting,
                .AllowDeviceObjectNameSetting = Me.AllowDeviceObjectNameSetting,
                .MaxForeignDevice = Me.MaxForeignDevice,
                .AllowOtherLineIndoorFamily = Me.AllowOtherLineIndoorFamily,
                .SecretOnly = Me.SecretOnly,
                .DisplayLanguage = Me.DisplayLanguage
            }
            ' The initializer leaves out TccLinkSettings, so its entries are copied into the new
            ' list that New created. The clone never shares the list with this instance: adding or
            ' removing settings on one leaves the other unchanged. The strings themselves are
            ' shared, which is harmless because strings are immutable. This instance's list must
            ' not be Nothing, or AddRange throws.
            cloneObject.TccLinkSettings.AddRange(Me.TccLinkSettings)

            ' The returned object has its own list and the same property values. Assigning a
            ' property on either object afterwards does not affect the other, because value types
            ' are copied and strings are immutable.
            Return cloneObject
        End Function

        '使用しない場合でもNETのコンパイル警告を出さないように
        Private Function CloneObj() As Object Implements ICloneable.Clone
            ' ICloneable callers get the same copy as the typed Clone, including the separate
            ' list.
            Return Me.Clone()
        End Function

        ''' <summary>
        ''' Callers that see the object as Object, such as Object.Equals or non-generic collections,
        ''' arrive here. Generic collections reach the typed overload below through
        ''' EqualityComparer(Of T).Default, so both paths give the same answer.
        ''' </summary>
        Public Overrides Function Equals(obj As Object) As Boolean
            ' TypeOf also accepts derived types. Nothing fails the test, so the result is False.
            If TypeOf obj Is CorrespondenceDefault Then
                ' DirectCast gives the argument the static type CorrespondenceDefault, which makes
                ' overload resolution pick the typed Equals. Passing obj unchanged would call this
                ' method again and recurse without end.
                Return Equals(DirectCast(obj, CorrespondenceDefault))
            Else
                ' Any other type, for example a String, is never equal, even if its text matches a
                ' property.
                Return False
            End If
        End Function

        ''' <summary>
        ''' AndAlso stops at the first mismatch, so the order of the checks affects only speed, not
        ''' the result. This instance's own TccLinkSettings must not be Nothing, because
        ''' SequenceEqual throws ArgumentNullException on a Nothing source. Comparing an object with
        ''' itself returns True, since every property matches its own value.
        ''' </summary>
        Public Overloads Function Equals(other As CorrespondenceDefault) As Boolean Implements IEquatable(Of CorrespondenceDefault).Equals
            ' Comparing with Nothing returns False instead of throwing.
            If other Is Nothing Then
                ' Keeps this typed overload consistent with Equals(Object), which also returns
                ' False for Nothing.
                Return False
            Else
                ' The Visual Basic = operator on strings treats Nothing and "" as equal, so a
                ' property set to Nothing still matches the constructor default. TccLinkSettings
                ' is compared element by element in order, so the same entries in a different
                ' order are unequal. A Nothing list on the other object makes the result False.
                ' Any property added to the class must also be added here and to New, Clone and
                ' GetHashCode.
                Return Me.TemplateFilePath = other.TemplateFilePath AndAlso
                    Me.AddressFilePath = other.AddressFilePath AndAlso
                    Me.AddressSheetName = other.AddressSheetName AndAlso
                    Me.Language = other.Language AndAlso
                    Me.AllowSettingGraph = other.AllowSettingGraph AndAlso
                    Me.AllowGroupingPulseChannel = other.AllowGroupingPulseChannel AndAlso
                    Me.NeedWebReboot = other.NeedWebReboot AndAlso
                    Me.MailSetting = other.MailSetting AndAlso
                    Me.SupportAuthentication = other.SupportAuthentication AndAlso
                    Me.SupportedSmtpConnectionSecurity = other.SupportedSmtpConnectionSecurity AndAlso
                    Me.AdditionalUploadFileExtensions = other.AdditionalUploadFileExtensions AndAlso
                    Me.Overwrite = other.Overwrite AndAlso
                    Me.UploadableAdditionalFile = other.UploadableAdditionalFile AndAlso
                    Me.Convertion = other.Convertion AndAlso
                    Me.AllowDualSetPointSchedule = other.AllowDualSetPointSchedule AndAlso
                    Me.AllowDecimalSeparator = other.AllowDecimalSeparator AndAlso
                    Me.CorrectSummerTime = other.CorrectSummerTime AndAlso
                    Me.AllowControlObjectVentilationMode = other.AllowControlObjectVentilationMode AndAlso
                    Me.AllowControlObjectVentilationCapacity = other.AllowControlObjectVentilationCapacity AndAlso
                    Me.AllowControlObjectVentilationOperation = other.AllowControlObjectVentilationOperation AndAlso
                    Me.LocalIDMaskPattern = other.LocalIDMaskPattern AndAlso
                    Me.DefaultLocalID = other.DefaultLocalID AndAlso
                    Me.EnableControlModels = other.EnableControlModels AndAlso
                    Me.MaximumAllOutdoorCount = other.MaximumAllOutdoorCount AndAlso
                    Me.TogetherRemoteMonitoring = other.TogetherRemoteMonitoring AndAlso
                    Me.TogetherRemoteMonitoringType = other.TogetherRemoteMonitoringType AndAlso
                    Me.DetailSettingMode = other.DetailSettingMode AndAlso
                    Me.AllowMiddleEastESMA = other.AllowMiddleEastESMA AndAlso
                    Me.AllowRefrigerantLeakage = other.AllowRefrigerantLeakage AndAlso
                    Me.AllowSimpleSettingMode = other.AllowSimpleSettingMode AndAlso
                    Me.HideNumberOfIndoor = other.HideNumberOfIndoor AndAlso
                    Me.HideNumberOfRelayInterface = other.HideNumberOfRelayInterface AndAlso
                    Me.HideBackLightSaveCount = other.HideBackLightSaveCount AndAlso
                    Me.HideCodeFileLanguage = other.HideCodeFileLanguage AndAlso
                    Me.DisplayGroupNameHeader = other.DisplayGroupNameHeader AndAlso
                    (other.TccLinkSettings IsNot Nothing AndAlso Me.TccLinkSettings.SequenceEqual(other.TccLinkSettings)) AndAlso
                    Me.DisableCentralAddress = other.DisableCentralAddress AndAlso
                    Me.GraphDisplayTemperature = other.GraphDisplayTemperature AndAlso
                    Me.RequiredCentralAddress = other.RequiredCentralAddress AndAlso
                    Me.AllowNewSettingFileFormat = other.AllowNewSettingFileFormat AndAlso
                    Me.SupportT2cLink = other.SupportT2cLink AndAlso
                    Me.AllowProhibitRequest = other.AllowProhibitRequest AndAlso
                    Me.MaxSummerTime = other.MaxSummerTime AndAlso
                    Me.AllowCentralID = other.AllowCentralID AndAlso
                    Me.MaxPartnerIpAddress = other.MaxPartnerIpAddress AndAlso
                    Me.AllowDetailedDemandValue = other.AllowDetailedDemandValue AndAlso
                    Me.AllowExtensionPulseRange = other.AllowExtensionPulseRange AndAlso
                    Me.HideReportSettings = other.HideReportSettings AndAlso
                    Me.AllowPeakcutSettings = other.AllowPeakcutSettings AndAlso
                    Me.AllowDisplayOfSettingGridConnectedDefrost = other.AllowDisplayOfSettingGridConnectedDefrost AndAlso
                    Me.AllowEnergymonitorUnitgraphExtendDisplaySetting = other.AllowEnergymonitorUnitgraphExtendDisplaySetting AndAlso
                    Me.AllowWhohasServiceEnabled = other.AllowWhohasServiceEnabled AndAlso
                    Me.AllowDualSetpointSetting = other.AllowDualSetpointSetting AndAlso
                    Me.AllowDeviceObjectNameSetting = other.AllowDeviceObjectNameSetting AndAlso
                    Me.MaxForeignDevice = other.MaxForeignDevice AndAlso
                    Me.AllowOtherLineIndoorFamily = other.AllowOtherLineIndoorFamily AndAlso
                    Me.SecretOnly = other.SecretOnly AndAlso
                    Me.DisplayLanguage = other.DisplayLanguage
            End If
        End Function

        ''' <summary>
        ''' Worked example: with all strings "" and all flags False, MaximumAllOutdoorCount = 3 and
        ''' a TccLinkSettings Count of 3 give 3 Xor 3 = 0, the same as both being 0. Lists {"a"} and
        ''' {"b"} both add 1, so those objects share a hash while Equals returns False. The hash
        ''' changes whenever a hashed property changes, so an object must not be modified while it
        ''' is a Dictionary key or in a HashSet.
        ''' </summary>
        Public Overrides Function GetHashCode() As Integer
            ' Combines every property with Xor so that objects Equals treats as equal get the same
            ' hash. TccLinkSettings adds only its Count, which equal sequences always share. Xor
            ' lets values cancel out. Boolean hashes are 1 for True and 0 for False, so two flags
            ' that are both True add 1 Xor 1 = 0, the same as two flags that are both False. Every
            ' string property must be non-Nothing here, because String.GetHashCode is called on it
            ' directly.
            Return Me.TemplateFilePath.GetHashCode Xor
                Me.AddressFilePath.GetHashCode Xor
                Me.AddressSheetName.GetHashCode Xor
                Me.Language.GetHashCode Xor
                Me.AllowSettingGraph.GetHashCode Xor
                Me.AllowGroupingPulseChannel.GetHashCode Xor
                Me.NeedWebReboot.GetHashCode Xor
                Me.MailSetting.GetHashCode Xor
                Me.SupportAuthentication.GetHashCode Xor
                Me.SupportedSmtpConnectionSecurity.GetHashCode Xor
                Me.AdditionalUploadFileExtensions.GetHashCode Xor
                Me.Overwrite.GetHashCode Xor
                Me.UploadableAdditionalFile.GetHashCode Xor
                Me.Convertion.GetHashCode Xor
                Me.AllowDualSetPointSchedule.GetHashCode Xor
                Me.AllowDecimalSeparator.GetHashCode Xor
                Me.CorrectSummerTime.GetHashCode Xor
                Me.AllowControlObjectVentilationMode.GetHashCode Xor
                Me.AllowControlObjectVentilationCapacity.GetHashCode Xor
                Me.AllowControlObjectVentilationOperation.GetHashCode Xor
                Me.LocalIDMaskPattern.GetHashCode Xor
                Me.DefaultLocalID.GetHashCode Xor
                Me.EnableControlModels.GetHashCode Xor
                Me.MaximumAllOutdoorCount.GetHashCode Xor
                Me.TogetherRemoteMonitoring.GetHashCode Xor
                Me.TogetherRemoteMonitoringType.GetHashCode Xor
                Me.DetailSettingMode.GetHashCode Xor
                Me.AllowMiddleEastESMA.GetHashCode Xor
                Me.AllowRefrigerantLeakage.GetHashCode Xor
                Me.AllowSimpleSettingMode.GetHashCode Xor
                Me.HideNumberOfIndoor.GetHashCode Xor
                Me.HideNumberOfRelayInterface.GetHashCode Xor
                Me.HideBackLightSaveCount.GetHashCode Xor
                Me.HideCodeFileLanguage.GetHashCode Xor
                Me.DisplayGroupNameHeader.GetHashCode Xor
                Me.TccLinkSettings.Count.GetHashCode Xor
                Me.DisableCentralAddress.GetHashCode Xor
                Me.GraphDisplayTemperature.GetHashCode Xor
                Me.RequiredCentralAddress.GetHashCode
        End Function
    End Class
End Namespace
