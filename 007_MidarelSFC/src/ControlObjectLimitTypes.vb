Imports VALRIVIA.Framework.Attribute

''' <summary>
''' CovOnofの中にて使用されるLimitEnable列の中身を識別するものです。
''' </summary>
''' <remarks></remarks>
Public Enum ControlObjectLimitTypes
    ''' <summary>
    ''' LowLimitの通報状態
    ''' </summary>
    ''' <remarks></remarks>
    <Value(1)>
    lowLimitEnable

    ''' <summary>
    ''' HighLimitの通報状態
    ''' </summary>
    ''' <remarks></remarks>
    <Value(2)>
    highLimitEnable

    ''' <summary>
    ''' 値無し
    ''' </summary>
    ''' <remarks></remarks>
    <Value()>
    Blank
End Enum
