''' <summary>
''' Numbers zone name setting columns 0 to 4, No through ListDisplayValidity.
''' </summary>
Public Enum ZoneNameSettingColumns
    No
    Name

    '2022/04/14<s>
    TallyClassification
    MonthlyReportTenantNo
    '２０２２／４／１１　追加
    ListDisplayValidity
    '2022/04/14<e>
End Enum
