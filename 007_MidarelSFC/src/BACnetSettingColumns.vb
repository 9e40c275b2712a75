''' <summary>
''' BACnet共通設定のグレード列挙体。
''' </summary>
Public Enum BACnetSettingColumns
    ''' <summary>
    ''' 項目列
    ''' </summary>
    Item
    ''' <summary>
    ''' 内容列
    ''' </summary>
    Content
    ''' <summary>
    ''' データ列
    ''' </summary>
    Data
End Enum
