' Event kinds have no explicit values, so they number from 0 in declaration order: UploadStart is
' 18, and inserting a member earlier renumbers every later one.
Namespace SFC

	Public Enum EventType
		ManualBackupStart
		ManualBackupSuccess
		ManualBackupFailure
		AutomaticBackupStart
		AutomaticBackupSuccess
		AutomaticBackupFailure
		AutomaticBackupCancel
		RestoreStart
		RestoreSuccess
		RestoreFailure
		SettingChange
		SettingAppend
		SettingDelete
		SettingFailure
		MissingDailyFile
		MissingMonthlyFile
		MissingManualFile
		TimeOverNotification

		UploadStart
		UploadSuccess
		UploadFailure

		PulseDownloadStart
		PulseDownloadComplete
		PulseDownloadError

		SettingDownloadStart
		SettingDownloadComplete
		SettingDownloadError
	End Enum

End Namespace
