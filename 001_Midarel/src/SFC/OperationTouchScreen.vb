' Single-member enum; Upload is its only value and equals 0.
Namespace SFC

    Public Enum OperationTouchScreen
        Upload
    End Enum

End Namespace
