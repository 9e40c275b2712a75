' Holds the input-limit entries for sheets and finds one by its composite Key. Lookups
' binary-search the list, so GetEntity finds entries only if they are already in
' SheetInputEntity.CompareTo order, which is Key order. Copies made through ICloneable contain a
' clone of each entry.
Option Strict On
Option Explicit On 

Imports VALRIVIA.Framework
Imports VALRIVIA.Framework.Collections

Namespace Entity

    ''' <summary>
    ''' シート入力コレクション
    ''' </summary>
    ''' <remarks></remarks>
    Public Class SheetInputCollection
        Inherits GenericCollection(Of SheetInputEntity)
        Implements ICloneable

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
        ''' シート入力エンティティを取得する
        ''' </summary>
        ''' <param name="key">シート入力エンティティ</param>
        ''' <returns>シート入力エンティティ</returns>
        ''' <remarks></remarks>
        Public Function GetEntity(ByVal key As SheetInputEntity) As SheetInputEntity

            ' Searches the list as it is stored and does not sort it first. An unsorted list can
            ' miss an entry that is present.
            Dim index As Integer = MyBase.BinarySearch(key)
            If index < 0 Then
                Return Nothing
            Else
                Return MyBase.Item(index)
            End If

        End Function

#Region "ICloneable(Of SheetInputCollection)実装"

        ''' <summary>
        ''' オブジェクトのクローンを作成します。
        ''' </summary>
        ''' <returns>SheetInputCollectionクラス</returns>
        ''' <remarks></remarks>
        Public Function Clone() As SheetInputCollection
            Return DirectCast(Me.CloneableClone(), SheetInputCollection)
        End Function

#End Region 'ICloneable(Of SheetInputCollection)実装

#Region "ICloneable Members"

        ''' <summary>
        ''' オブジェクトのコピーを作成します。
        ''' </summary>
        ''' <returns>コピーされたオブジェクト</returns>
        ''' <remarks></remarks>
        Private Shadows Function ICloneableClone() As Object Implements System.ICloneable.Clone
            ' Each entry is cloned, so edits to the copy's entries leave this collection's entries
            ' unchanged. The order of entries is kept.
            Dim collection As New SheetInputCollection
            For Each entity As SheetInputEntity In Me
                collection.Add(entity.Clone())
            Next
            Return collection
        End Function

#End Region 'ICloneable Members

#End Region 'メソッド

    End Class
End Namespace
