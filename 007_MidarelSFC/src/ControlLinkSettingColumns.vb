Imports VALRIVIA.Framework.Attribute

''' <summary>
''' Sequence=連携コントロール設定列挙体
''' </summary>
''' <remarks></remarks>
Public Enum ControlLinkSettingColumns
    ''' <summary>
    ''' Sequence=連携コントロール No
    ''' </summary>
    ''' <remarks></remarks>
    No

    ''' <summary>
    ''' Sequence=サーバー番号
    ''' </summary>
    ''' <remarks></remarks>
    ServerNo

    ''' <summary>
    ''' Sequence=信号番号
    ''' </summary>
    ''' <remarks></remarks>
    SignalNo

    ''' <summary>
    ''' Sequence=デバイス:オブジェクト番号
    ''' </summary>
    ''' <remarks></remarks>
    DeviceObjectNo

    ''' <summary>
    ''' Sequence=デバイス：IPアドレス
    ''' </summary>
    ''' <remarks></remarks>
    <Value("IPAddress")>
    DeviceIpAddress

    ''' <summary>
    ''' Sequence=デバイス：ポート番号
    ''' </summary>
    ''' <remarks></remarks>
    DevicePortNo

    ''' <summary>
    ''' Sequence=連携信号名称
    ''' </summary>
    ''' <remarks></remarks>
    LinkSignalName

    ''' <summary>
    ''' Sequence=連携機能
    ''' </summary>
    ''' <remarks></remarks>
    LinkFunction

    ''' <summary>
    ''' Sequence=連携先の機能対象
    ''' </summary>
    ''' <remarks></remarks>
    LinkObjectType

    ''' <summary>
    ''' Sequence=連携先の機能対象 No
    ''' </summary>
    ''' <remarks></remarks>
    LinkObjectNo

    ''' <summary>
    ''' Sequence=連携先の信号ロジック
    ''' </summary>
    ''' <remarks></remarks>
    LinkSignalLogical

    ''' <summary>
    ''' Sequence=連携先の汎用デジタル入出力信号
    ''' </summary>
    ''' <remarks></remarks>
    LinkGeneralSignal

    ''' <summary>
    ''' Sequence=連携先の表示順
    ''' </summary>
    ''' <remarks></remarks>
    Sort
End Enum
