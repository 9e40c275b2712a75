Imports Midarel.Entity
Imports valriviaFramework.Common

Namespace Entity
    ''' <summary>
    ''' 室内機設定リストクラス
    ''' </summary>
    ''' <remarks></remarks>
    Public Class IndoorSettingCollection
        Implements ICollection(Of IndoorSetting)

        ''' <summary>室内機リスト</summary>
        ''' <remarks></remarks>
        Private _indoorCollection As List(Of IndoorSetting)

        ''' <summary>ゾーン基本コンポーネントリスト</summary>
        ''' <remarks></remarks>
        Private _baseCollection As List(Of ZoneComponent)

        ''' <summary>
        ''' コンストラクタ
        ''' </summary>
        ''' <param name="collection">ゾーン基本コンポーネントコレクション</param>
        ''' <remarks></remarks>
        Public Sub New(ByVal collection As List(Of ZoneComponent))

            '親コレクションを保持
            Me._baseCollection = collection

            '子コレクションクラスの生成
            Me._indoorCollection = New List(Of IndoorSetting)

            ' The child list holds the same instances as the parent, in parent order, keeping only
            ' IndoorSetting entries. An empty parent gives an empty child list.
            For Each bRow As ZoneComponent In collection
                '室内機設定を子コレクションに追加
                If TypeOf bRow Is IndoorSetting Then
                    Me._indoorCollection.Add(DirectCast(bRow, IndoorSetting))
                End If
            Next
        End Sub

        ''' <summary>
        ''' 内部リストの容量
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property Capacity() As Integer
            Get
                ' This reads the capacity of the child list only. The parent list's capacity is
                ' not affected.
                Return Me._indoorCollection.Capacity
            End Get
            Set(ByVal value As Integer)
                ' List(Of T) throws ArgumentOutOfRangeException if the value is below the current
                ' Count.
                Me._indoorCollection.Capacity = value
            End Set
        End Property

        ''' <summary>
        ''' 格納している要素の数
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property Count() As Integer Implements System.Collections.Generic.ICollection(Of Entity.IndoorSetting).Count
            Get
                Return Me._indoorCollection.Count
            End Get
        End Property

        ''' <summary>
        ''' 読み取り専用かどうかを表す値
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property IsReadOnly() As Boolean Implements System.Collections.Generic.ICollection(Of Entity.IndoorSetting).IsReadOnly
            Get
                ' A List(Of T) seen through ICollection(Of T) always reports False here.
                Return DirectCast(Me._indoorCollection, System.Collections.Generic.ICollection(Of IndoorSetting)).IsReadOnly
            End Get
        End Property

        ''' <summary>
        ''' 格納している要素を取得する。
        ''' </summary>
        ''' <param name="index">インデックス</param>
        ''' <value></value>
        ''' <returns>格納している要素</returns>
        ''' <remarks></remarks>
        Default Public Property Item(ByVal index As Integer) As IndoorSetting
            Get
                Return Me._indoorCollection(index)
            End Get
            Set(ByVal value As IndoorSetting)
                ' Reading the child entry first means an out-of-range index throws before either
                ' list changes. The parent position is looked up by the entry being replaced, not
                ' by the child index, because the parent also holds other component types.
                Dim baseIndex As Integer = Me._baseCollection.IndexOf(Me._indoorCollection(index))
                ' Replacing in place keeps the entry's position among the other components. If the
                ' old entry is not in the parent, IndexOf gives -1, this line throws, and the
                ' child list is left unchanged.
                Me._baseCollection(baseIndex) = value
                ' The child list is updated last, so a failure above leaves both lists as they
                ' were.
                Me._indoorCollection(index) = value
            End Set
        End Property

        ''' <summary>
        ''' リストの終わりに要素を追加します。
        ''' </summary>
        ''' <param name="item">追加する対象オブジェクト</param>
        ''' <remarks></remarks>
        Public Sub Add(ByVal item As IndoorSetting) Implements System.Collections.Generic.ICollection(Of Entity.IndoorSetting).Add
            Me._baseCollection.Add(item)
            Me._indoorCollection.Add(item)
        End Sub

        ''' <summary>
        ''' 指定した範囲内の要素をバイナリサーチで検索します。
        ''' </summary>
        ''' <param name="index">対象の開始インデックス。</param>
        ''' <param name="count">対象の長さ（範囲内の要素数）。</param>
        ''' <param name="item">検索するオブジェクト。</param>
        ''' <param name="comparer">要素を比較する場合にiComparer実装。</param>
        ''' <returns>検索したオブジェクトのインデックス。見つからない場合は負の値。</returns>
        ''' <remarks></remarks>
        Public Function BinarySearch(ByVal index As Integer, ByVal count As Integer, ByVal item As IndoorSetting, ByVal comparer As System.Collections.Generic.IComparer(Of IndoorSetting)) As Integer
            ' The range must already be sorted with the same comparer. A negative result is the
            ' bitwise complement of the insertion point, for example -3 means insert at index 2.
            Return Me._indoorCollection.BinarySearch(index, count, item, comparer)
        End Function

        ''' <summary>
        ''' 既定の比較子を使用してコレクション全体をバイナリサーチで検索します。
        ''' </summary>
        ''' <param name="item">検索するオブジェクト。</param>
        ''' <returns>検索したオブジェクトのインデックス。見つからない場合は負の値。</returns>
        ''' <remarks></remarks>
        Public Function BinarySearch(ByVal item As IndoorSetting) As Integer
            ' This uses the default comparer, so IndoorSetting must provide one. The list must
            ' already be sorted by that ordering.
            Return Me._indoorCollection.BinarySearch(item)
        End Function

        ''' <summary>
        ''' 指定した比較子を使用してコレクション全体をバイナリサーチで検索します。
        ''' </summary>
        ''' <param name="item">検索するオブジェクト。</param>
        ''' <param name="comparer">要素を比較する場合にiComparer実装。</param>
        ''' <returns>検索したオブジェクトのインデックス。見つからない場合は負の値。</returns>
        ''' <remarks></remarks>
        Public Function BinarySearch(ByVal item As IndoorSetting, ByVal comparer As System.Collections.Generic.IComparer(Of IndoorSetting)) As Integer
            Return Me._indoorCollection.BinarySearch(item, comparer)
        End Function

        ''' <summary>
        ''' すべての要素をコレクションから削除します。
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub Clear() Implements System.Collections.Generic.ICollection(Of Entity.IndoorSetting).Clear
            ' Only the indoor entries are removed from the parent list; other components stay.
            For Each bRow As IndoorSetting In Me._indoorCollection
                Me._baseCollection.Remove(bRow)
            Next
            Me._indoorCollection.Clear()
        End Sub

        ''' <summary>
        ''' 列内にシーケンスの指定した要素が含まれているかを判定します。
        ''' </summary>
        ''' <param name="item">列に含まれるかどうかを検索するオブジェクト。</param>
        ''' <returns>含まれている場合はtrue</returns>
        ''' <remarks></remarks>
        Public Function Contains(ByVal item As IndoorSetting) As Boolean Implements System.Collections.Generic.ICollection(Of Entity.IndoorSetting).Contains
            ' This checks the child list only, using the element type's Equals.
            Return Me._indoorCollection.Contains(item)
        End Function

        ''' <summary>
        ''' コレクションの要素を、1次元配列の指定したインデックスからコピーします。
        ''' </summary>
        ''' <param name="array">コピー先の1次元配列。</param>
        ''' <param name="arrayIndex">コピーを開始するarray内のゼロから始まるインデックス。</param>
        ''' <remarks></remarks>
        Public Sub CopyTo(ByVal array() As IndoorSetting, ByVal arrayIndex As Integer) Implements System.Collections.Generic.ICollection(Of Entity.IndoorSetting).CopyTo
            Me._indoorCollection.CopyTo(array, arrayIndex)
        End Sub

        ''' <summary>
        ''' 指定述語に一致する要素の最初の値を検索します。
        ''' </summary>
        ''' <param name="match">検索対象の要素を照合する，現在の実装 delegate。</param>
        ''' <returns>指定述語に一致する要素の最初の値。</returns>
        ''' <remarks></remarks>
        Public Function Find(ByVal match As System.Predicate(Of IndoorSetting)) As IndoorSetting
            ' Returns Nothing when no element matches.
            Return Me._indoorCollection.Find(match)
        End Function

        ''' <summary>
        ''' 指定述語に一致するすべての要素を取得します。
        ''' </summary>
        ''' <param name="match">検索対象の要素を照合する，現在の実装 delegate。</param>
        ''' <returns>指定述語に一致するすべての要素を含むリスト。</returns>
        ''' <remarks></remarks>
        Public Function FindAll(ByVal match As System.Predicate(Of IndoorSetting)) As System.Collections.Generic.List(Of IndoorSetting)
            Return Me._indoorCollection.FindAll(match)
        End Function

        ''' <summary>
        ''' 指定したインデックスから指定した要素数の範囲で、指定の述語に一致する最初の要素のインデックスを検索します。
        ''' </summary>
        ''' <param name="startIndex">検索範囲の開始インデックス。</param>
        ''' <param name="count">検索範囲の要素の数。</param>
        ''' <param name="match">検索対象の要素を照合する，現在の実装 delegate。</param>
        ''' <returns>存在する場合のゼロから始まるインデックス一致する要素、それ以外の場合は - 1。</returns>
        ''' <remarks></remarks>
        Public Function FindIndex(ByVal startIndex As Integer, ByVal count As Integer, ByVal match As System.Predicate(Of IndoorSetting)) As Integer
            ' This searches forward from startIndex over count elements. For example, startIndex 2
            ' and count 3 check indexes 2, 3 and 4.
            Return Me._indoorCollection.FindIndex(startIndex, count, match)
        End Function

        ''' <summary>
        ''' 指定したインデックスからコレクションの最後までの範囲で、指定の述語に一致する最初の要素のインデックスを検索します。
        ''' </summary>
        ''' <param name="startIndex">検索を開始する要素の開始インデックス</param>
        ''' <param name="match">検索対象の要素を照合する，現在の実装 delegate。</param>
        ''' <returns>一致する要素のゼロから始まるインデックス。それ以外の場合は - 1。</returns>
        ''' <remarks></remarks>
        Public Function FindIndex(ByVal startIndex As Integer, ByVal match As System.Predicate(Of IndoorSetting)) As Integer
            Return Me._indoorCollection.FindIndex(startIndex, match)
        End Function

        ''' <summary>
        ''' コレクション全体にまで指定の述語に一致する最初の要素のゼロから始まるインデックスを検索します。
        ''' </summary>
        ''' <param name="match">検索対象の要素を照合する，現在の実装 delegate。</param>
        ''' <returns>存在する場合のゼロから始まるインデックス一致する要素、それ以外の場合は - 1。</returns>
        ''' <remarks></remarks>
        Public Function FindIndex(ByVal match As System.Predicate(Of IndoorSetting)) As Integer
            Return Me._indoorCollection.FindIndex(match)
        End Function

        ''' <summary>
        ''' 指定述語に一致する要素の最後の値を検索します。
        ''' </summary>
        ''' <param name="match">検索対象の要素を照合する，現在の実装 delegate。</param>
        ''' <returns>指定述語に一致する要素の最後の値。</returns>
        ''' <remarks></remarks>
        Public Function FindLast(ByVal match As System.Predicate(Of IndoorSetting)) As IndoorSetting
            ' Returns Nothing when no element matches.
            Return Me._indoorCollection.FindLast(match)
        End Function

        ''' <summary>
        ''' 指定したインデックスで終わる指定した要素数の範囲で、指定の述語に一致する最後の要素のインデックスを検索します。
        ''' </summary>
        ''' <param name="startIndex">検索範囲の開始インデックス。</param>
        ''' <param name="count">検索範囲の要素の数。</param>
        ''' <param name="match">検索対象の要素を照合する，現在の実装 delegate。</param>
        ''' <returns>検索が存在する場合のゼロから始まるインデックス指定に一致した要素。それ以外の場合は - 1。</returns>
        ''' <remarks></remarks>
        Public Function FindLastIndex(ByVal startIndex As Integer, ByVal count As Integer, ByVal match As System.Predicate(Of IndoorSetting)) As Integer
            ' This searches backward from startIndex over count elements. For example, startIndex
            ' 5 and count 3 check indexes 5, 4 and 3.
            Return Me._indoorCollection.FindLastIndex(startIndex, count, match)
        End Function

        ''' <summary>
        ''' コレクションの先頭から指定したインデックスまでの範囲で、指定の述語に一致する最後の要素のインデックスを検索します。
        ''' </summary>
        ''' <param name="startIndex">検索を開始する要素の開始インデックス</param>
        ''' <param name="match">検索対象の要素を照合する，現在の実装 delegate。</param>
        ''' <returns>一致する要素のゼロから始まるインデックス。それ以外の場合は - 1。</returns>
        ''' <remarks></remarks>
        Public Function FindLastIndex(ByVal startIndex As Integer, ByVal match As System.Predicate(Of IndoorSetting)) As Integer
            Return Me._indoorCollection.FindLastIndex(startIndex, match)
        End Function

        ''' <summary>
        ''' コレクション全体で、指定の述語に一致する最後の要素のインデックスを検索します。
        ''' </summary>
        ''' <param name="match">検索対象の要素を照合する，現在の実装 delegate。</param>
        ''' <returns>検索が存在する場合のゼロから始まるインデックス指定に一致した要素。それ以外の場合は - 1。</returns>
        ''' <remarks></remarks>
        Public Function FindLastIndex(ByVal match As System.Predicate(Of IndoorSetting)) As Integer
            Return Me._indoorCollection.FindLastIndex(match)
        End Function

        ''' <summary>
        ''' 指定の操作を実行する，現在の実装各コレクション要素に対するデリゲート。
        ''' </summary>
        ''' <param name="action">各要素に対する実行する,現在の実装 delegate。</param>
        ''' <remarks></remarks>
        Public Sub ForEach(ByVal action As System.Action(Of IndoorSetting))
            ' If the action adds or removes elements through this list, List(Of T) throws
            ' InvalidOperationException.
            Me._indoorCollection.ForEach(action)
        End Sub

        ''' <summary>
        ''' ジェネリックの列挙子IEnumerator(Of T)を取得します。
        ''' </summary>
        ''' <returns>シーケンスを繰り返し処理するために使用できる iEnumerator(Of T )オブジェクト</returns>
        ''' <remarks></remarks>
        Public Function GetGenericEnumerator() As System.Collections.Generic.IEnumerator(Of IndoorSetting)
            ' The enumerator comes from the child list, so changing either list through this class
            ' during enumeration throws InvalidOperationException.
            Return Me._indoorCollection.GetEnumerator
        End Function

        ''' <summary>
        ''' シーケンスを繰り返し処理するために使用できる、 iEnumerator(Of T )を返します。
        ''' </summary>
        ''' <returns>シーケンスを繰り返し処理するために使用できるiEnumerator(Of T )オブジェクト。</returns>
        ''' <remarks></remarks>
        Private Function GetTypedEnumerator() As System.Collections.Generic.IEnumerator(Of IndoorSetting) Implements System.Collections.Generic.IEnumerable(Of Entity.IndoorSetting).GetEnumerator
            ' This explicit implementation keeps the generic enumerator reachable through
            ' IEnumerable(Of IndoorSetting).
            Return Me.GetGenericEnumerator
        End Function

        ''' <summary>
        ''' シーケンスを繰り返し処理するために使用できる、 iEnumeratorを返します。
        ''' </summary>
        ''' <returns>シーケンスを繰り返し処理するために使用できるiEnumeratorオブジェクト。</returns>
        ''' <remarks></remarks>
        Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
            ' Both interface enumerators share one source, so they always yield the same sequence.
            Return Me.GetGenericEnumerator
        End Function

        ''' <summary>
        ''' リストの指定のインデックスから始まる要素の範囲の新しい列を作成します。
        ''' </summary>
        ''' <param name="index">範囲の最初の要素のゼロから始まるインデックス。</param>
        ''' <param name="count">範囲内の要素数。</param>
        ''' <returns>リストの指定のインデックスから始まる要素の範囲をコピーしてくるジェネリック列。</returns>
        ''' <remarks></remarks>
        Public Function GetRange(ByVal index As Integer, ByVal count As Integer) As System.Collections.Generic.List(Of IndoorSetting)
            ' This returns a new list holding the same element instances. Adding to or removing
            ' from it changes neither internal list.
            Return Me._indoorCollection.GetRange(index, count)
        End Function

        ''' <summary>
        ''' 全体で最初の出現のゼロから始まるインデックスを検索します。
        ''' </summary>
        ''' <param name="item">検索対象のオブジェクトの一覧を指定します。</param>
        ''' <returns>項目の最初の出現のゼロから始まるインデックス、見つからない場合は - 1。</returns>
        ''' <remarks></remarks>
        Public Function IndexOf(ByVal item As IndoorSetting) As Integer
            Return Me._indoorCollection.IndexOf(item)
        End Function

        ''' <summary>
        ''' 指定したオブジェクトを指定したインデックスに列に挿入します。
        ''' </summary>
        ''' <param name="index">挿入するゼロから始まるインデックス。</param>
        ''' <param name="item">挿入する対象オブジェクト。</param>
        ''' <remarks></remarks>
        Public Sub Insert(ByVal index As Integer, ByVal item As IndoorSetting)
            ' The child index is mapped to a parent position. The parent insert runs first, so an
            ' index that cannot be mapped throws before the child list changes.
            Me._baseCollection.Insert(Me.ToBaseIndex(index), item)
            Me._indoorCollection.Insert(index, item)
        End Sub

        ''' <summary>
        ''' 子インデックスに対応する親コレクションの位置を取得します。
        ''' </summary>
        ''' <param name="index">子コレクションのインデックス。</param>
        ''' <returns>親コレクションの位置。</returns>
        ''' <remarks></remarks>
        Private Function ToBaseIndex(ByVal index As Integer) As Integer
            If index = Me._indoorCollection.Count Then
                Return Me._baseCollection.Count
            End If
            Return Me._baseCollection.IndexOf(Me._indoorCollection(index))
        End Function

        ''' <summary>
        ''' 既存の列内の指定したインデックスの要素の範囲を挿入します。
        ''' </summary>
        ''' <param name="index">新しい要素が挿入されている場合，インデックスのゼロから始まる。</param>
        ''' <param name="collection">挿入する要素を含むコレクション。</param>
        ''' <remarks></remarks>
        Public Sub InsertRange(ByVal index As Integer, ByVal collection As System.Collections.Generic.IEnumerable(Of IndoorSetting))
            ' Parent positions are consecutive from the parent position mapped from index. For
            ' example, a mapped position 2 with three items fills parent positions 2, 3 and 4.
            Dim tmpIndex As Integer = Me.ToBaseIndex(index)
            For Each bRow As IndoorSetting In collection
                Me._baseCollection.Insert(tmpIndex, bRow)
                tmpIndex += 1
            Next

            ' The source collection is enumerated a second time here, so it must yield the same
            ' items on both passes.
            Me._indoorCollection.InsertRange(index, collection)
        End Sub

        ''' <summary>
        ''' 列全体で最後の出現のゼロから始まるインデックスを検索します。
        ''' </summary>
        ''' <param name="item">検索対象のオブジェクトの一覧を指定します。</param>
        ''' <returns>見つかった場合にリストの項目の最後のインスタンスのゼロから始まるインデックス、それ以外の場合は - 1。</returns>
        ''' <remarks></remarks>
        Public Function LastIndexOf(ByVal item As IndoorSetting) As Integer
            Return Me._indoorCollection.LastIndexOf(item)
        End Function

        ''' <summary>
        ''' 先頭から指定したインデックスまでの範囲で、最後の出現のゼロから始まるインデックスを検索します。
        ''' </summary>
        ''' <param name="item">検索対象のオブジェクトの一覧を指定します。</param>
        ''' <param name="index">逆方向の検索が開始されるインデックスのゼロから始まる。</param>
        ''' <returns>見つかった場合は最後の出現のゼロから始まるインデックス。それ以外の場合は - 1。</returns>
        ''' <remarks></remarks>
        Public Function LastIndexOf(ByVal item As IndoorSetting, ByVal index As Integer) As Integer
            Return Me._indoorCollection.LastIndexOf(item, index)
        End Function

        ''' <summary>
        ''' 指定したインデックスで終わる指定した要素数の範囲で、最後の出現のゼロから始まるインデックスを検索します。
        ''' </summary>
        ''' <param name="item">検索対象のオブジェクトの一覧を指定します。</param>
        ''' <param name="index">逆方向の検索が開始されるインデックスのゼロから始まる。</param>
        ''' <param name="count">検索するセクション内の要素数。</param>
        ''' <returns>見つかった場合は最後の出現のゼロから始まるインデックス。それ以外の場合は - 1。</returns>
        ''' <remarks></remarks>
        Public Function LastIndexOf(ByVal item As IndoorSetting, ByVal index As Integer, ByVal count As Integer) As Integer
            ' This searches backward from index over count elements. For example, index 4 and
            ' count 2 check indexes 4 and 3.
            Return Me._indoorCollection.LastIndexOf(item, index, count)
        End Function

        ''' <summary>
        ''' リストから要素の最初の出現を削除します。
        ''' </summary>
        ''' <param name="item">ターゲット リストから削除するオブジェクト。</param>
        ''' <returns>正常に削除された場合はtrue、それ以外の場合はfalse。</returns>
        ''' <remarks></remarks>
        Public Function Remove(ByVal item As IndoorSetting) As Boolean Implements System.Collections.Generic.ICollection(Of Entity.IndoorSetting).Remove
            ' This removes the first parent entry equal to item. The return value reflects only
            ' the child-list removal.
            Me._baseCollection.Remove(item)
            Return Me._indoorCollection.Remove(item)
        End Function

        ''' <summary>
        ''' 指定のインデックスの位置でコレクション内の要素を削除します。
        ''' </summary>
        ''' <param name="index">削除する必要があるの要素のゼロから始まるインデックス。</param>
        ''' <remarks></remarks>
        Public Sub RemoveAt(ByVal index As Integer)
            ' The entry is read before RemoveAt, because after removal the index points to a
            ' different element.
            Me._baseCollection.Remove(Me._indoorCollection(index))
            Me._indoorCollection.RemoveAt(index)
        End Sub

        ''' <summary>
        ''' 指定したインデックスから始まる要素の範囲を列から削除します。
        ''' </summary>
        ''' <param name="index">範囲から始まる要素の要素をゼロから始まるインデックスを指定します。</param>
        ''' <param name="count">範囲内の要素数。</param>
        ''' <remarks></remarks>
        Public Sub RemoveRange(ByVal index As Integer, ByVal count As Integer)
            ' GetRange copies the range first. It also checks index and count, so bad arguments
            ' throw before the parent list is touched.
            For Each bRow As IndoorSetting In Me._indoorCollection.GetRange(index, count)
                Me._baseCollection.Remove(bRow)
            Next

            Me._indoorCollection.RemoveRange(index, count)
        End Sub

        ''' <summary>
        ''' 全体の列の要素の並べ替えます。
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub Sort()
            Me._indoorCollection.Sort()
        End Sub

        ''' <summary>
        ''' 列の要素を新しい配列にコピーして返します。
        ''' </summary>
        ''' <returns>リスト内の要素を含む新しい配列。</returns>
        ''' <remarks></remarks>
        Public Function ToArray() As IndoorSetting()
            Return Me._indoorCollection.ToArray
        End Function
    End Class
End Namespace
