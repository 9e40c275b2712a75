' Two-member enum, FieldName = 0 and FieldType = 1, in declaration order.
Namespace SFC

    Public Enum FieldInformationType
        FieldName
        FieldType
    End Enum

End Namespace
