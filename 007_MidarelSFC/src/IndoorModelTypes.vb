''' <summary>
''' 室内機機種の列挙体。
''' </summary>
Public Enum IndoorModelTypes
    ''' <summary>
    ''' マルチ。
    ''' </summary>
    Multi

    ''' <summary>
    ''' カスタム（マルチを除く、セレクターで管理対象未満はカスタム）。
    ''' </summary>
    Custom

    ''' <summary>
    ''' パッケージ（チラー、空調機といったマルチ以外の中で管理対象の機器）。
    ''' </summary>
    Package

    ''' <summary>
    ''' その他。
    ''' </summary>
    Other
End Enum
