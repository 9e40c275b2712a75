Imports VALRIVIA.Framework.Attribute

''' <summary>
''' デマンドシートのデマンド種別（室内機）列挙体。
''' </summary>
''' <remarks></remarks>
Public Enum DemandIndoorSettingColumns
    ''' <summary>
    ''' No列。
    ''' </summary>
    ''' <remarks></remarks>
    No

    ''' <summary>
    ''' フロア列。
    ''' </summary>
    ''' <remarks></remarks>
    Floor
    
    ''' <summary>
    ''' テナント列。
    ''' </summary>
    ''' <remarks></remarks>
    Tenant

    ''' <summary>
    ''' エリア列。
    ''' </summary>
    ''' <remarks></remarks>
    Area

    ''' <summary>
    ''' 室内機/ライン名列。
    ''' </summary>
    ''' <remarks></remarks>
    IndoorLineName

    ''' <summary>
    ''' デマンド種別設定開始列
    ''' </summary>
    ''' <remarks></remarks>
    DemandSettingStart
End Enum
