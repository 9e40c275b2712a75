Option Strict On
Option Explicit On 

Imports VALRIVIA.Framework.Collections
Imports Midarel.SFC.Entity


Namespace Entity
    ''' <summary>
    ''' 処理選択コレクション
    ''' </summary>
    ''' <remarks></remarks>
    Public Class DefNoCollection
        Inherits GenericCollection(Of DefNoEntity)


#Region "メソッド"


#End Region 'メソッド


    End Class
End Namespace
