''' <summary>
''' Which legacy units limit the unit count of a TCC link interface (see
''' ConstUtility.GetLegacyUnitCountLimitFactor).
''' </summary>
Public Enum UnitCountLimitFactor
    None
    Outdoor
    Indoor
End Enum
