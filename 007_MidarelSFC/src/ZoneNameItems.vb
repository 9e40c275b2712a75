''' <summary>
''' Numbers zone name items 0 to 3, so Tenant is 2.
''' </summary>
Public Enum ZoneNameItems

    Floor

    '2022/04/14<s>
    MonthlyReportTenant
    '2022/04/14<e>

    Tenant
    Area

End Enum
