''' <summary>
''' Numbers the outdoor setting columns 0 to 12 in declared order, so inserting a member shifts
''' every later value, such as PowerMeterIoNo.
''' </summary>
Public Enum OutdoorSettingColumns
    Server

    ''2013/09/09(1/3)
    InterfaceNo
    ''2013/09/09(1/3)

    LineAddress
    CombinationModel
    ModelName
    UnitName
    ModelNo

    '#4.00
    PowerMeterChannel
    FileWrite

    ''2014/06/24 <S>
    LocalSerialNo

    '#E2.5 2019/07/01 <S>
    ParentID
    ModelID
    '#E2.5 2019/07/01 <E>

    '# G2 ‹@õI/O”’ID’Ç‰Á
    PowerMeterIoNo
End Enum
