' Two-member enum, Upload = 0 and Restore = 1, in declaration order.
Namespace SFC

    Public Enum OperationCompliant
        Upload
        Restore
    End Enum

End Namespace
