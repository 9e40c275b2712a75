''' <summary>
''' Numbers pulse sheet columns 0 to 8; PowerCountValue is 8.
''' </summary>
Public Enum PulseDataSheetColumns
    InterfaceNo
    ChannelNo

    ConstantPulse
    PulseStartValue
    PulsePresentValue
    PulseCountValue
    PowerStartValue
    PowerPresentValue
    PowerCountValue
End Enum
