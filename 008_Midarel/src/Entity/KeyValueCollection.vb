' Typed list of key-value pairs that supports lookup by key and deep copying.
Imports VALRIVIA.Framework.Collections

Namespace Entity
    ''' <summary>
    ''' 指定したキーと値のコレクションを保持します。
    ''' </summary>
    ''' <remarks></remarks>
    Public Class KeyValueCollection
        Inherits GenericCollection(Of KeyValueEntity)
        Implements ICloneable

        ''' <summary>
        ''' <see cref="KeyValueCollection">KeyValueCollection</see>クラスを初期化します。
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' 配列内の特定の要素のインデックスを返します。
        ''' </summary>
        ''' <param name="key">探すキーの値</param>
        ''' <returns>キーに一致する要素が見つかった場合は、その要素の値。一致する要素がない場合はnull (nothing)</returns>
        ''' <remarks></remarks>
        Public Function GetKeyValueEntity(ByVal key As String) As KeyValueEntity

            ' The collection must be sorted by Key through KeyValueEntity.CompareTo first, because
            ' a binary search only works on ordered keys. The sort also reorders the collection
            ' itself on every lookup.
            Me.Sort()
            ' The probe carries an empty value because only Key takes part in the comparison.
            Dim index As Integer = Me.BinarySearch(New KeyValueEntity(key, String.Empty))

            ' A negative index means no entry has the key. With duplicate keys, any one of them
            ' may be returned.
            If index < 0 Then
                Return Nothing
            End If
            Return Me.Item(index)
        End Function

        ''' <summary>
        ''' 現在のインスタンスのコピーを作成します。
        ''' </summary>
        ''' <returns>現在<see cref="KeyValueCollection">KeyValueCollection</see>と等しいインスタンスを作成して返します。</returns>
        ''' <remarks></remarks>
        Public Function Clone() As KeyValueCollection

            Return DirectCast(Me.CloneableClone, KeyValueCollection)
        End Function

        ''' <summary>
        ''' インターフェース要素の実装部分。現在のインスタンスのコピーを作成します。
        ''' </summary>
        ''' <returns>現在<see cref="KeyValueCollection">KeyValueCollection</see>と等しいインスタンスを作成して返します。</returns>
        ''' <remarks></remarks>
        Private Function CloneableClone() As Object Implements ICloneable.Clone

            Dim result As New KeyValueCollection
            For Each value As KeyValueEntity In Me
                ' Each entry is cloned, so changing a pair in the copy leaves the original
                ' untouched.
                result.Add(value.Clone)

            Next
            Return result
        End Function

    End Class

End Namespace
