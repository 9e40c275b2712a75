Namespace SFC.Library

	''' <summary>
	''' Status codes that check_exists raises through StatusChanged, one per checked file: skipped
	''' (a required file), successful (count 0) or unchecked. They follow the EventType values, so
	''' they never equal a StatusValue code.
	''' </summary>
	Public Enum NotificationStatus
		SkippingFile = EventType.SettingDownloadError + 1
		SuccessfullyFile
		UncheckedFiles
	End Enum

End Namespace
