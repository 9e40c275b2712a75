Imports VALRIVIA.Framework.Attribute

''' <summary>
''' cov設定の一覧にて使用されるStausFlagsの中身を識別するものです。
''' </summary>
''' <remarks></remarks>
Public Enum ControlObjectStatusTypes
    ''' <summary>
    ''' アラーム状態
    ''' </summary>
    ''' <remarks></remarks>
    INALARM = 0

    ''' <summary>
    ''' 故障
    ''' </summary>
    ''' <remarks></remarks>
    FAULT = 1

    ''' <summary>
    ''' 値無し
    ''' </summary>
    ''' <remarks></remarks>
    Blank
End Enum
