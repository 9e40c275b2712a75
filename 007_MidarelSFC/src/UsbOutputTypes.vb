''' <summary>
''' Usually is 0, the default for any unassigned UsbOutputTypes value.
''' </summary>
Public Enum UsbOutputTypes
    Usually
    AllFile
End Enum
