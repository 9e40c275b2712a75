''' <summary>
''' Restriction kinds Fixed and DailyReport, numbered 0 and 1.
''' </summary>
Public Enum Prohibited

    Fixed
    DailyReport

End Enum
