' Four operation values, numbered 0 to 3 in declaration order.
Namespace SFC

	Public Enum OperationUploader
		Upload
		PulseDownload
        SettingDownload
        UploadSecret
    End Enum

End Namespace
