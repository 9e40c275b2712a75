''' <summary>
''' Schedule periods; None is -1, so Daily starts at zero.
''' </summary>
Public Enum Scheduling

    None = -1
    Daily
    Weekly
    Monthly

End Enum
