' Holds the minimum-size entries for sheets and finds one by its composite Key; SheetSetting uses
' this lookup for column widths and row heights. GetEntity uses binary search, so entries must
' already be sorted in SheetSizeEntity.CompareTo order. Copies made through ICloneable hold a
' clone of each entry.
Option Strict On
Option Explicit On 

Imports System
Imports VALRIVIA.Framework
Imports VALRIVIA.Framework.Collections
Imports Midarel.SFC.Entity

Namespace Entity

    ''' <summary>
    ''' シートサイズコレクション
    ''' </summary>
    ''' <remarks></remarks>
    Public Class SheetSizeCollection
        Inherits GenericCollection(Of SheetSizeEntity)
        Implements ICloneable 'gsシートに関する小項目参考


#Region "Private"

#End Region 'Private

#Region "Public"

#Region "メソッド"

#Region "コンストラクタ"

        ''' <summary>
        ''' コンストラクタ
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub New()

        End Sub

#End Region 'コンストラクタ

        ''' <summary>
        ''' シートサイズエンティティを取得する
        ''' </summary>
        ''' <param name="key">シートサイズエンティティ</param>
        ''' <returns>シートサイズエンティティ</returns>
        ''' <remarks></remarks>
        Public Function GetEntity(ByVal key As SheetSizeEntity) As SheetSizeEntity

            ' Searches the list as stored, so an unsorted list can miss an entry that is present.
            ' A negative index means there is no match.
            Dim index As Integer = MyBase.BinarySearch(key)
            If index < 0 Then
                Return Nothing
            Else
                Return MyBase.Item(index)
            End If

        End Function

#Region "ICloneable(Of SheetSizeCollection)実装"

        ''' <summary>
        ''' オブジェクトのクローンを作成します。
        ''' </summary>
        ''' <returns>SheetSizeCollectionクラス</returns>
        ''' <remarks></remarks>
        Public Function Clone() As SheetSizeCollection
            Return DirectCast(Me.CloneableClone(), SheetSizeCollection)
        End Function

#End Region 'ICloneable(Of SheetSizeCollection)実装

#Region "ICloneable Members"

        ''' <summary>
        ''' オブジェクトのコピーを作成します。
        ''' </summary>
        ''' <returns>コピーされたオブジェクト</returns>
        ''' <remarks></remarks>
        Private Shadows Function ICloneableClone() As Object Implements System.ICloneable.Clone
            ' Builds a new collection of cloned entries in the same order, so size edits on the
            ' copy do not reach this collection.
            Dim collection As New SheetSizeCollection
            For Each entity As SheetSizeEntity In Me
                collection.Add(entity.Clone())
            Next
            Return collection
        End Function

#End Region 'ICloneable Members

#End Region 'メソッド

#End Region 'Public

    End Class
End Namespace
