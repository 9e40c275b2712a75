' Three operation values, numbered 0 to 2 in declaration order.
Namespace SFC

	Public Enum OperationWebBased
		UploadServerCheck
		UploadServerFile
		UploadGatewayFile
	End Enum

End Namespace
