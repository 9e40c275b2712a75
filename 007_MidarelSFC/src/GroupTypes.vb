Imports VALRIVIA.Framework.Attribute

''' <summary>
''' 連動するコントロールのグルーピング種別列挙体。
''' </summary>
''' <remarks></remarks>
Public Enum GroupTypes
    ''' <summary>
    ''' ソロコントロール(親子設定なし)。
    ''' </summary>
    ''' <remarks></remarks>
    Individual

    ''' <summary>
    ''' 親機としての設定。
    ''' </summary>
    ''' <remarks></remarks>
    Parent

    ''' <summary>
    ''' 子機としての設定。
    ''' </summary>
    ''' <remarks></remarks>
    Child
End Enum
