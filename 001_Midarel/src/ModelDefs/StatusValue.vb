Imports Midarel.SFC

Namespace ModelDefs

	''' <summary>
	''' Status codes that OperationController raises through StatusChanged: the begin, end and
	''' exception of each job. Each takes the value of the matching EventType member, so a listener
	''' can record it as that upload-history event.
	''' </summary>
	Public Enum StatusValue
		BeginUpload = EventType.UploadStart
		EndUpload = EventType.UploadSuccess
		ExceptionUpload = EventType.UploadFailure

		BeginPulseDownload = EventType.PulseDownloadStart
		EndPulseDownload = EventType.PulseDownloadComplete
		ExceptionPulseDownload = EventType.PulseDownloadError

		BeginSettingDownload = EventType.SettingDownloadStart
		EndSettingDownload = EventType.SettingDownloadComplete
		ExceptionSettingDownload = EventType.SettingDownloadError
	End Enum

End Namespace
