' Six members numbered 0 to 5; None comes last, so it is 5, not 0.
Namespace SFC

    Public Enum TargetConnectParameter
        Port
        Database
        Encoding
        UserId
        Password
        None
    End Enum

End Namespace
