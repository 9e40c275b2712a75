Imports System

''' <summary>
''' 相互変換の使用を表わす列挙体。
''' </summary>
<Flags()>
Public Enum ConvertionUses
    ''' <summary>
    ''' None is 0; Source Or Destination gives 3, both directions.
    ''' </summary>
    None

    ''' <summary>
    ''' Sourceへの変換を行う。
    ''' </summary>
    Source = 1

    ''' <summary>
    ''' Destinationへの変換を行う。
    ''' </summary>
    Destination = 2
End Enum
