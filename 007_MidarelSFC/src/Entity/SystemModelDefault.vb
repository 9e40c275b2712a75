' Combines one CorrespondenceModel and one BMS definition into a single read-only view of a
' model's settings. Identity and versions come from the model; encoding, network defaults and
' connectable units come from the BMS entity; feature flags come from the model's DefaultSetting.
' Template path, address path and address sheet name take the model's non-empty DefaultSetting
' value first and fall back to the BMS entity. Values are read from the wrapped objects on each
' access, so later changes show through. The exception is the parsed Language list, which is
' cached after its first non-empty read.
Imports Midarel.SFC.Utility
Imports VALRIVIA.Framework.Util

Namespace Entity
	''' <summary>
	''' システム別機種ごとの固有設定外観
	''' </summary>
	Public Class SystemModelDefault
		''' <summary>
		''' Set once by the constructor and never replaced; supplies identity, versions, connection
		''' methods and, through DefaultSetting, the feature flags below.
		''' </summary>
		Private ReadOnly _model As CorrespondenceModel
		''' <summary>
		''' Set once by the constructor; supplies encoding, file extension, network defaults,
		''' connectable units, options and the fallback paths.
		''' </summary>
		Private ReadOnly _bms As Midarel.Entity.BmsEntity
#Region "対応機種定義"
		Public ReadOnly Property SystemType As SystemTypes
			Get
				' Identity properties are read straight from the wrapped model.
				Return _model.SystemType
			End Get
		End Property
		Public ReadOnly Property ServerType As ServerTypes
			Get
				Return _model.TargetServerType
			End Get
		End Property
		Public ReadOnly Property ModelNo As Integer
			Get
				Return _model.No
			End Get
		End Property
		Public ReadOnly Property Update As Integer
			Get
				Return _model.Update
			End Get
		End Property
		Public ReadOnly Property SoftwareVersion As String
			Get
				Return _model.SoftwareVersion
			End Get
		End Property
		Public ReadOnly Property WebVersion As String
			Get
				Return _model.WebVersion
			End Get
		End Property
		''' <summary>
		''' Encoding, charset, file extension and exclusion string come straight from the BMS
		''' entity, with no model override.
		''' </summary>
		Public ReadOnly Property Encoding As System.Text.Encoding
			Get
				Return _bms.Encoding
			End Get
		End Property
		Public ReadOnly Property SystemCharset As String
			Get
				Return _bms.SystemCharset
			End Get
		End Property
		Public ReadOnly Property FileExtension As String
			Get
				Return _bms.FileExtension
			End Get
		End Property
		Public ReadOnly Property ExclusionString As String
			Get
				Return _bms.ExclusionString
			End Get
		End Property
		Public ReadOnly Property TemplateFilePath() As String
			Get
				' A non-empty template path in the model's DefaultSetting wins; an empty or
				' Nothing value falls back to the BMS template path. AddressFilePath and
				' AddressSheetName follow the same rule.
				If (Not String.IsNullOrEmpty(_model.DefaultSetting.TemplateFilePath)) Then
					Return _model.DefaultSetting.TemplateFilePath
				End If
				Return _bms.TemplateFilePath
			End Get
		End Property
		Public ReadOnly Property AddressFilePath() As String
			Get
				If (Not String.IsNullOrEmpty(_model.DefaultSetting.AddressFilePath)) Then
					Return _model.DefaultSetting.AddressFilePath
				End If
				Return _bms.AddressFilePath
			End Get
		End Property
		Public ReadOnly Property AddressSheetName As String
			Get
				Dim result As String
				If (Not String.IsNullOrEmpty(_model.DefaultSetting.AddressSheetName)) Then
					Return _model.DefaultSetting.AddressSheetName
				End If
				' The fallback reads the "AddressSheet" option from the BMS options; when that
				' entry is absent the result is an empty string, never Nothing.
				Dim options = _bms.Options.GetKeyValueEntity("AddressSheet")
				result = If(options Is Nothing, "", options.Value)
				Return result
			End Get
		End Property
		Public ReadOnly Property CountryType As CountryTypes
			Get
				Return _bms.CountryType
			End Get
		End Property
		Public ReadOnly Property DefaultIpAddress As String
			Get
				Return _bms.DefaultIpAddress
			End Get
		End Property
		''' <summary>
		''' AsReadOnly wraps the BMS list without copying it, so callers cannot add or remove items,
		''' but later changes to the underlying list still appear; the three connectable properties
		''' below work the same way.
		''' </summary>
		Public ReadOnly Property DefaultAddress As Collections.ObjectModel.ReadOnlyCollection(Of String)
			Get
				Return _bms.DefaultAddress.AsReadOnly()
			End Get
		End Property
		Public ReadOnly Property DefaultNetMask As String
			Get
				Return _bms.DefaultNetMask
			End Get
		End Property
		Public ReadOnly Property DefaultGateway As String
			Get
				Return _bms.DefaultGateway
			End Get
		End Property
		Public ReadOnly Property DefaultSmtpPort As Integer
			Get
				Return _bms.DefaultSmtpPort
			End Get
		End Property
		Public ReadOnly Property DefaultPop3Port As Integer
			Get
				Return _bms.DefaultPop3Port
			End Get
		End Property
		Public ReadOnly Property ConnectableOutdoorUnit As Collections.ObjectModel.ReadOnlyCollection(Of UnitTypes)
			Get
				Return _bms.ConnectableOutdoorUnit.AsReadOnly()
			End Get
		End Property
		Public ReadOnly Property ConnectableIndoorUnit As Collections.ObjectModel.ReadOnlyCollection(Of UnitTypes)
			Get
				Return _bms.ConnectableIndoorUnit.AsReadOnly()
			End Get
		End Property
		Public ReadOnly Property ConnectableIndoorModel As Collections.ObjectModel.ReadOnlyCollection(Of ModelTypes)
			Get
				Return _bms.ConnectableIndoorModel.AsReadOnly()
			End Get
		End Property
		''' <summary>
		''' Kept for callers that read raw options; AddressSheetName shows the pattern of a
		''' dedicated property reading _bms.Options directly.
		''' </summary>
		<Obsolete("固有のプロパティを定義してください。")>
		Public ReadOnly Property Options As Midarel.Entity.KeyValueCollection
			Get
				Return _bms.Options
			End Get
		End Property
#End Region
#Region "対応機種拡張設定定義"
		''' <summary>
		''' グラフ設定が許可されているか
		''' </summary>
		Public ReadOnly Property AllowSettingGraph As Boolean
			Get
				Return _model.DefaultSetting.AllowSettingGraph
			End Get
		End Property
		''' <summary>
		''' パルス系統のグルーピングが許可されているか
		''' </summary>
		Public ReadOnly Property AllowGroupingPulseChannel As Boolean
			Get
				Return _model.DefaultSetting.AllowGroupingPulseChannel
			End Get
		End Property
		''' <summary>
		''' Web側の再起動が必要か
		''' </summary>
		Public ReadOnly Property NeedWebReboot As Boolean
			Get
				Return _model.DefaultSetting.NeedWebReboot
			End Get
		End Property
		''' <summary>
		''' メール機能の設定が有効か
		''' </summary>
		Public ReadOnly Property MailSettingEnabled As Boolean
			Get
				' Enabled only when MailSetting equals "Enabled" ignoring case, while
				' MailSettingAvailable is true for any non-empty value; e.g. "Disabled" is
				' available but not enabled, and an empty value is neither.
				Return String.Equals(_model.DefaultSetting.MailSetting, "Enabled", StringComparison.InvariantCultureIgnoreCase)
			End Get
		End Property
		''' <summary>
		'''  メール機能の設定が存在しているか
		''' </summary>
		Public ReadOnly Property MailSettingAvailable As Boolean
			Get
				Return Not String.IsNullOrEmpty(_model.DefaultSetting.MailSetting)
			End Get
		End Property
		''' <summary>
		''' 複合認証が可能か
		''' </summary>
		Public ReadOnly Property IsSupportedMulthSendAuthentication As Boolean
			Get
				' Counts the comma-separated entries with empty ones dropped and needs more than
				' one; e.g. "X,Y" gives 2 and True, while "X,," gives 1 and False.
				Return (_model.DefaultSetting.SupportAuthentication.Split(New String() {","}, StringSplitOptions.RemoveEmptyEntries).Length > 1)
			End Get
		End Property
		''' <summary>
		''' SMTP保護接続が含まれているか
		''' </summary>
		Public ReadOnly Property IsSupportedSmtpConnectionSecurity As Boolean
			Get
				Return _model.DefaultSetting.SupportedSmtpConnectionSecurity
			End Get
		End Property
		''' <summary>
		''' 言語の変更が可能か
		''' </summary>
		Public ReadOnly Property AllowChangingLanguage As Boolean
			Get
				' True once the parsed Language list has at least one entry; an empty Language
				' setting gives False.
				Return (SupportedLanguages.Count > 0)
			End Get
		End Property
		Private _supportedLanguages As List(Of String)
		Private ReadOnly Property SupportedLanguages As List(Of String)
			Get
				' When Language is non-empty it is parsed and cached on first access, and later
				' edits to Language are then not seen. An empty Language returns a fresh empty
				' list and caches nothing, so it is checked again on the next access.
				If (_supportedLanguages Is Nothing) Then
					If (String.IsNullOrEmpty(_model.DefaultSetting.Language)) Then
						Return (New List(Of String)())
					End If
					Dim parsed = _model.DefaultSetting.Language.Split(New String() {","}, StringSplitOptions.RemoveEmptyEntries)
					_supportedLanguages = New List(Of String)(parsed)
				End If
				Return (_supportedLanguages)
			End Get
		End Property
		''' <summary>
		''' 追加読み込みファイルの拡張子（複数可）
		''' </summary>
		Public ReadOnly Property AdditionalUploadFileExtensions As String
			Get
				Return _model.DefaultSetting.AdditionalUploadFileExtensions
			End Get
		End Property
		''' <summary>
		''' 上書き選択が可能か
		''' </summary>
		Public ReadOnly Property AllowSelectingOverwrite As Boolean
			Get
				Return _model.DefaultSetting.Overwrite
			End Get
		End Property
		''' <summary>
		''' 逆変換が可能か
		''' </summary>
		Public ReadOnly Property AllowConvertionAsSource As Boolean
			Get
				' Bit test on the ConvertionUses flags: true when the Source bit is set, whatever
				' other bits Convertion also holds.
				Return (_model.DefaultSetting.Convertion And ConvertionUses.Source) = ConvertionUses.Source
			End Get
		End Property
		''' <summary>
		''' デュアル設定値スケジュールが有効か
		''' </summary>
		Public ReadOnly Property AllowDualSetPointSchedule As Boolean
			Get
				Return _model.DefaultSetting.AllowDualSetPointSchedule
			End Get
		End Property
		''' <summary>
		''' 小数点以下桁表示設定が有効か
		''' </summary>
		Public ReadOnly Property AllowDecimalSeparator As Boolean
			Get
				Return _model.DefaultSetting.AllowDecimalSeparator
			End Get
		End Property
		''' <summary>
		''' サマータイム補正が有効か
		''' </summary>
		Public ReadOnly Property CorrectSummerTime As Boolean
			Get
				Return _model.DefaultSetting.CorrectSummerTime
			End Get
		End Property
		''' <summary>
		''' 管理対象の換気連動モードの設定が可能であるか
		''' </summary>
		Public ReadOnly Property AllowControlObjectVentilationMode() As Boolean
			Get
				Return _model.DefaultSetting.AllowControlObjectVentilationMode
			End Get
		End Property
		''' <summary>
		''' 管理対象の換気量連動時換気量の設定が可能であるか
		''' </summary>
		Public ReadOnly Property AllowControlObjectVentilationCapacity() As Boolean
			Get
				Return _model.DefaultSetting.AllowControlObjectVentilationCapacity
			End Get
		End Property
		''' <summary>
		''' 管理対象の換気量連動運転時の設定が可能であるか
		''' </summary>
		Public ReadOnly Property AllowControlObjectVentilationOperation() As Boolean
			Get
				Return _model.DefaultSetting.AllowControlObjectVentilationOperation
			End Get
		End Property
		''' <summary>
		''' ローカルアドレスのマスクパターン
		''' </summary>
		Public ReadOnly Property LocalIDMaskPattern() As String
			Get
				Return _model.DefaultSetting.LocalIDMaskPattern
			End Get
		End Property
		''' <summary>
		'''  デフォルトのローカルID
		''' </summary>
		Public ReadOnly Property DefaultLocalID() As String
			Get
				Return _model.DefaultSetting.DefaultLocalID
			End Get
		End Property
		''' <summary>
		''' 最大ALL室外機台数
		''' </summary>
		Public ReadOnly Property MaximumAllOutdoorCount() As Integer
			Get
				Return _model.DefaultSetting.MaximumAllOutdoorCount
			End Get
		End Property
		Public ReadOnly Property TogetherRemoteMonitoring() As Boolean
			Get
				Return _model.DefaultSetting.TogetherRemoteMonitoring
			End Get
		End Property
		Public ReadOnly Property TogetherRemoteMonitoringType() As Boolean
			Get
				Return _model.DefaultSetting.TogetherRemoteMonitoringType
			End Get
		End Property
		''' <summary>
		''' 詳細設定モードが有効か
		''' </summary>
		Public ReadOnly Property DetailSettingMode As Boolean
			Get
				Return _model.DefaultSetting.DetailSettingMode
			End Get
		End Property
		''' <summary>
		''' 中東向けESMAが有効か
		''' </summary>
		Public ReadOnly Property AllowMiddleEastESMA As Boolean
			Get
				Return _model.DefaultSetting.AllowMiddleEastESMA
			End Get
		End Property
		''' <summary>
		''' 冷媒漏洩が有効か
		''' </summary>
		Public ReadOnly Property AllowRefrigerantLeakage As Boolean
			Get
				Return _model.DefaultSetting.AllowRefrigerantLeakage
			End Get
		End Property
		''' <summary>
		''' 簡易設定が有効か
		''' </summary>
		Public ReadOnly Property AllowSimpleSettingMode() As Boolean
			Get
				Return _model.DefaultSetting.AllowSimpleSettingMode
			End Get
		End Property
		''' <summary>
		''' 自動登録数を非表示にするか
		''' </summary>
		Public ReadOnly Property HideNumberOfIndoor() As Boolean
			Get
				Return _model.DefaultSetting.HideNumberOfIndoor
			End Get
		End Property
		''' <summary>
		''' リレー制御盤台数を非表示にするか
		''' </summary>
		Public ReadOnly Property HideNumberOfRelayInterface() As Boolean
			Get
				Return _model.DefaultSetting.HideNumberOfRelayInterface
			End Get
		End Property
		''' <summary>
		''' バックライト節電の時間を非表示にするか
		''' </summary>
		Public ReadOnly Property HideBackLightSaveCount() As Boolean
			Get
				Return _model.DefaultSetting.HideBackLightSaveCount
			End Get
		End Property
		''' <summary>
		''' 制御ファイル言語を非表示にするか
		''' </summary>
		Public ReadOnly Property HideCodeFileLanguage() As Boolean
			Get
				Return _model.DefaultSetting.HideCodeFileLanguage
			End Get
		End Property
		''' <summary>
		''' ヘッダにグループ名を表示するか
		''' </summary>
		Public ReadOnly Property DisplayGroupNameHeader() As Boolean
			Get
				Return _model.DefaultSetting.DisplayGroupNameHeader
			End Get
		End Property
		''' <summary>
		''' TccLink設定が可能か
		''' </summary>
		Public ReadOnly Property TccLinkSettingAvailable As Boolean
			Get
				' A non-empty TccLinkSettings list makes this true, yet GetTccLinkSetting can
				' still return Nothing for a group index past the list or a malformed entry.
				Return (_model.DefaultSetting.TccLinkSettings.Count > 0)
			End Get
		End Property

#End Region

		Public ReadOnly Property DisableCentralAddress() As Boolean
			Get
				Return _model.DefaultSetting.DisableCentralAddress
			End Get
		End Property

		''' <summary>
		''' 摂氏のグラフ温度帯が設定されているか
		''' </summary>
		Public ReadOnly Property HasGraphDisplayTemperature() As Boolean
			Get
				' The four graph limit properties below parse GraphDisplayTemperature on each
				' read; check this property first, since they need a non-empty value.
				Return Not String.IsNullOrEmpty(_model.DefaultSetting.GraphDisplayTemperature)
			End Get
		End Property
		''' <summary>
		''' 摂氏のグラフ下限温度帯
		''' </summary>
		Public ReadOnly Property CelciusGraphDisplayMinimum As Integer
			Get
				Return GetGraphDisplayTemperature(0)
			End Get
		End Property
		''' <summary>
		''' 摂氏のグラフ上限温度帯
		''' </summary>
		Public ReadOnly Property CelciusGraphDisplayMaximum As Integer
			Get
				Return GetGraphDisplayTemperature(1)
			End Get
		End Property
		''' <summary>
		''' 華氏のグラフ下限温度帯
		''' </summary>
		Public ReadOnly Property FahrenheitGraphDisplayMinimum As Integer
			Get
				Return GetGraphDisplayTemperature(2)
			End Get
		End Property
		''' <summary>
		''' 華氏のグラフ上限温度帯
		''' </summary>
		Public ReadOnly Property FahrenheitGraphDisplayMaximum As Integer
			Get
				Return GetGraphDisplayTemperature(3)
			End Get
		End Property
		''' <summary>
		''' 集中アドレスが必須
		''' </summary>
		Public ReadOnly Property RequiredCentralAddress() As Boolean
			Get
				Return _model.DefaultSetting.RequiredCentralAddress
			End Get
		End Property

		' Settings of the settings editor's grid views, from the model's default setting.
		Public ReadOnly Property AllowNewSettingFileFormat As Boolean
			Get
				Return _model.DefaultSetting.AllowNewSettingFileFormat
			End Get
		End Property
		Public ReadOnly Property SupportT2cLink As Boolean
			Get
				Return _model.DefaultSetting.SupportT2cLink
			End Get
		End Property
		Public ReadOnly Property AllowProhibitRequest As Boolean
			Get
				Return _model.DefaultSetting.AllowProhibitRequest
			End Get
		End Property
		Public ReadOnly Property MaxSummerTime As Integer
			Get
				Return _model.DefaultSetting.MaxSummerTime
			End Get
		End Property
		Public ReadOnly Property AllowCentralID As Boolean
			Get
				Return _model.DefaultSetting.AllowCentralID
			End Get
		End Property
		Public ReadOnly Property MaxPartnerIpAddress As Integer
			Get
				Return _model.DefaultSetting.MaxPartnerIpAddress
			End Get
		End Property
		Public ReadOnly Property AllowDetailedDemandValue As Boolean
			Get
				Return _model.DefaultSetting.AllowDetailedDemandValue
			End Get
		End Property
		Public ReadOnly Property AllowExtensionPulseRange As Boolean
			Get
				Return _model.DefaultSetting.AllowExtensionPulseRange
			End Get
		End Property
		Public ReadOnly Property HideReportSettings As Boolean
			Get
				Return _model.DefaultSetting.HideReportSettings
			End Get
		End Property
		Public ReadOnly Property AllowPeakcutSettings As Boolean
			Get
				Return _model.DefaultSetting.AllowPeakcutSettings
			End Get
		End Property
		Public ReadOnly Property AllowDisplayOfSettingGridConnectedDefrost As Boolean
			Get
				Return _model.DefaultSetting.AllowDisplayOfSettingGridConnectedDefrost
			End Get
		End Property
		Public ReadOnly Property AllowEnergymonitorUnitgraphExtendDisplaySetting As Boolean
			Get
				Return _model.DefaultSetting.AllowEnergymonitorUnitgraphExtendDisplaySetting
			End Get
		End Property
		Public ReadOnly Property AllowWhohasServiceEnabled As Boolean
			Get
				Return _model.DefaultSetting.AllowWhohasServiceEnabled
			End Get
		End Property
		Public ReadOnly Property AllowDualSetpointSetting As Boolean
			Get
				Return _model.DefaultSetting.AllowDualSetpointSetting
			End Get
		End Property
		Public ReadOnly Property AllowDeviceObjectNameSetting As Boolean
			Get
				Return _model.DefaultSetting.AllowDeviceObjectNameSetting
			End Get
		End Property
		Public ReadOnly Property MaxForeignDevice As Integer
			Get
				Return _model.DefaultSetting.MaxForeignDevice
			End Get
		End Property
		Public ReadOnly Property AllowOtherLineIndoorFamily As Boolean
			Get
				Return _model.DefaultSetting.AllowOtherLineIndoorFamily
			End Get
		End Property
		Public ReadOnly Property SecretOnly As Boolean
			Get
				Return _model.DefaultSetting.SecretOnly
			End Get
		End Property
		Public ReadOnly Property ModelName As String
			Get
				Return _model.ModelName
			End Get
		End Property
		''' <summary>
		''' True when this model's update number is above updateNo.
		''' </summary>
		Public Function IsNewerUpdate(ByVal updateNo As Integer) As Boolean
			' Example: with Update 3, updateNo 2 gives True and updateNo 3 gives False.
			Return Me.Update > updateNo
		End Function
		''' <summary>
		''' True when the BMS definition lists the indoor model type as connectable.
		''' </summary>
		Public Function AllowConnectIndoorType(ByVal modelType As ModelTypes) As Boolean
			' Only the BMS ConnectableIndoorModel list decides this; the model's DefaultSetting
			' plays no part.
			Return _bms.ConnectableIndoorModel.Contains(modelType)
		End Function
		Public Function AllowConnectIndoorType(ByVal modelType As Integer) As Boolean
			' Casts the integer straight to ModelTypes and reuses the enum overload; the value is
			' not checked against the defined members and simply has to be in the BMS list.
			Return AllowConnectIndoorType(CType(modelType, ModelTypes))
		End Function
		''' <summary>
		''' True when the display language code is in the model's DisplayLanguage list (compared as
		''' IsSupportedLanguage compares code-file languages).
		''' </summary>
		Public Function IsSupportedDisplayLanguage(ByVal languageCode As String) As Boolean
			' Unlike IsSupportedLanguage, which uses the cached Language list, this splits
			' DisplayLanguage on every call; an empty setting supports no language.
			If String.IsNullOrEmpty(_model.DefaultSetting.DisplayLanguage) Then Return False
			Return _model.DefaultSetting.DisplayLanguage.Split(New String() {","}, StringSplitOptions.RemoveEmptyEntries) _
				.Any(Function(source) LanguageUtility.CompareLanguageCode(source, languageCode))
		End Function
		Public Sub New(ByVal model As CorrespondenceModel, ByVal bms As Midarel.Entity.BmsEntity)
			' Stores both references as given, without copying, which is why the properties
			' reflect later changes to either object.
			_model = model
			_bms = bms
		End Sub
		''' <summary>
		''' 指定した言語はサポートされているか
		''' </summary>
		''' <param name="languageCode">言語コード</param>
		Public Function IsSupportedLanguage(ByVal languageCode As String) As Boolean
			' Each entry of the cached Language list is matched against languageCode with
			' LanguageUtility.CompareLanguageCode; an empty list gives False.
			Return SupportedLanguages.Exists(Function(source) LanguageUtility.CompareLanguageCode(source, languageCode))
		End Function
		''' <summary>
		''' 追加ファイルの読み込みが可能か
		''' </summary>
		Public Function IsUploadableAdditionalFile(ByVal isSecretMode As Boolean) As Boolean
			' A "SecretOnly" setting, matched ignoring case, blocks uploads outside secret mode;
			' otherwise uploads are allowed only when at least one additional extension is
			' configured. E.g. "SecretOnly" with isSecretMode False gives False; with True, the
			' extension check decides.
			If String.Equals(_model.DefaultSetting.UploadableAdditionalFile, "SecretOnly", StringComparison.InvariantCultureIgnoreCase) AndAlso _
				(Not isSecretMode) Then
				Return False
			End If
			Return Not String.IsNullOrEmpty(AdditionalUploadFileExtensions)
		End Function
		Public Function IsAppendableFiles(ByVal targetFilePath As String) As Boolean
			' GetExtension keeps the leading dot, so each pattern has its "*" removed before
			' comparing. E.g. "*.csv;*.txt" becomes ".csv" and ".txt", and "data.CSV" matches
			' ".csv" because case is ignored. An empty extension setting gives False.
			Dim targetExt = System.IO.Path.GetExtension(targetFilePath)
			Dim supportExts() = Me.AdditionalUploadFileExtensions.Split({";"}, StringSplitOptions.RemoveEmptyEntries)
			Return Array.Exists(Of String)(Array.ConvertAll(Of String, String)(supportExts,
			 Function(ext As String) ext.Replace("*", "")),
			 Function(ext As String) String.Equals(ext, targetExt, StringComparison.InvariantCultureIgnoreCase))
		End Function
		''' <summary>
		''' 接続がSSL必須であるか
		''' </summary>
		''' <param name="connectionMethod">接続方法</param>
		Public Function IsConnectionSSL(ByVal connectionMethod As ConnectionMethodType) As Boolean
			' Masks UseConnectionSSL with each defined ConnectionMethodType value and returns True
			' when any masked result equals connectionMethod. E.g. when UseConnectionSSL holds
			' flags A and B, asking for A matches on the iteration where method is A.
			For Each method As ConnectionMethodType In [Enum].GetValues(GetType(ConnectionMethodType))
				If (((_model.UseConnectionSSL) And method) = connectionMethod) Then
					Return True
				End If
			Next
			Return False
		End Function
		''' <summary>
		''' 接続可能な室外機が含まれているか
		''' </summary>
		''' <param name="target">対象フラグ</param>
		Public Function HasConnectableOutdoorFlags(ByVal target As UnitTypes) As Boolean
			For Each flag In Me.ConnectableOutdoorUnit
				' A listed flag counts only when all its bits are present in target; e.g. target
				' A|B matches a listed A, but target A does not match a listed A|B.
				If (target And flag) = flag Then
					Return True
				End If
			Next
			Return False
		End Function

		''' <summary>
		''' モデルのBMS定義を取得する
		''' </summary>
		''' <returns>BMS定義</returns>
		Public Function GetBmsSetting() As Midarel.Entity.BmsEntity
			' Returns the wrapped BMS entity itself, so changes a caller makes to it also show in
			' this view.
			Return _bms
		End Function
		''' <summary>
		''' テンプレートファイルのフルパスを返します。
		''' </summary>
		''' <returns>テンプレートファイルのフルパス</returns>
		Public Function GetTemplateFullPath() As String
			' Resolves the template path against the application folder; Path.Combine returns the
			' second part unchanged when it is already rooted. GetAddressFullPath does the same
			' for the address file.
			Return System.IO.Path.Combine(AppUtils.GetAppPath(), Me.TemplateFilePath)
		End Function
		''' <summary>
		''' アドレスファイルのフルパスを返します。
		''' </summary>
		''' <returns>アドレスファイルのフルパス</returns>
		Public Function GetAddressFullPath() As String
			Return System.IO.Path.Combine(AppUtils.GetAppPath(), Me.AddressFilePath)
		End Function
		''' <summary>
		''' 指定したグループのTccLink設定を取得する
		''' </summary>
		''' <param name="type">取得するグループの種類</param>
		''' <returns>TccLink設定</returns>
		Public Function GetTccLinkSetting(ByVal type As GroupSettingType) As Midarel.Entity.TccLinkSettingEntity
			' The group type's numeric value is the list index, so a type at or beyond Count gives
			' Nothing; e.g. value 1 with a single entry returns Nothing.
			If (_model.DefaultSetting.TccLinkSettings.Count <= type) Then
				Return Nothing
			End If
			Dim RawSetting = _model.DefaultSetting.TccLinkSettings(type).Split(","c)
			' Each entry must hold exactly nine comma-separated fields, mapped in order to the
			' entity's properties. Any other count gives Nothing, while a non-numeric field makes
			' Integer.Parse throw FormatException.
			If (Not RawSetting.Length = 9) Then
				Return Nothing
			End If

			Return New Midarel.Entity.TccLinkSettingEntity() With {
				.CommunicationErrorCount = Integer.Parse(RawSetting(0)),
				.ResendCount = Integer.Parse(RawSetting(1)),
				.TransmissionProhibitedTime = Integer.Parse(RawSetting(2)),
				.IndoorCommand1Interval = Integer.Parse(RawSetting(3)),
				.IndoorCommand1ContinuousInterval = Integer.Parse(RawSetting(4)),
				.IndoorCommand2ContinuousInterval = Integer.Parse(RawSetting(5)),
				.OutdoorSendableJudgeTime = Integer.Parse(RawSetting(6)),
				.OutdoorCommand1ContinuousInterval = Integer.Parse(RawSetting(7)),
				.TransmissionProhibitSetting = CType(Integer.Parse(RawSetting(8)), TransmissionProhibitTypes)}
		End Function

		Private Function GetGraphDisplayTemperature(ByVal index As Integer) As Integer
			' Expects four comma-separated integers in the order Celsius minimum, Celsius maximum,
			' Fahrenheit minimum, Fahrenheit maximum, matching indexes 0 to 3. Fewer values put
			' the index out of range, and a non-integer makes Integer.Parse throw.
			Dim Values() = _model.DefaultSetting.GraphDisplayTemperature.Split(",")
			Return Integer.Parse(Values(index))
		End Function

	End Class

End Namespace
