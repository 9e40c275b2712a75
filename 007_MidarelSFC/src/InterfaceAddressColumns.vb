''' <summary>
''' IFアドレスの列を表す列挙体。
''' </summary>
Public Enum InterfaceAddressColumns
    ''' <summary>
    ''' IF番号列
    ''' </summary>
    InterfaceNo
End Enum
