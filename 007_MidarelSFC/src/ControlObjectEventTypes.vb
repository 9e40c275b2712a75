Imports VALRIVIA.Framework.Attribute
Imports System

''' <summary>
''' Event_State（イベント状態）に対する列挙体。
''' </summary>
Public Enum ControlObjectEventTypes
    ''' <summary>
    ''' 正常状態。
    ''' </summary>
    <Value(4)> NORMAL = 0

    ''' <summary>
    ''' 異常状態。
    ''' </summary>
    <Value(1)> OFFNORMAL = 1

    ''' <summary>
    ''' 故障状態。
    ''' </summary>
    <Value(2)> FAULT = 2

End Enum
