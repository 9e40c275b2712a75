' Holds a string key and value pair with value semantics. Ordering compares Key only, which lets
' KeyValueCollection sort and binary-search by key, whereas equality and hashing use both Key and
' Value. The DefaultValue attributes let the XML serializer omit empty strings, and the
' parameterless constructor starts both fields as empty strings.
Imports System.ComponentModel

Namespace Entity
    ''' <summary>
    ''' 指定したキーと値を構成します。
    ''' </summary>
    ''' <remarks></remarks>
    Public Class KeyValueEntity
        Implements ICloneable, IComparable, IComparable(Of KeyValueEntity), IEquatable(Of KeyValueEntity)

        ''' <summary>
        ''' キーの値を取得または設定します。
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        <DefaultValue("")> _
        Public Property Key As String = String.Empty

        ''' <summary>
        ''' 指定した値を取得または設定します。
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        <DefaultValue("")> _
        Public Property Value As String = String.Empty

        ''' <summary>
        ''' <see cref="KeyValueEntity">KeyValueEntity</see>クラスを初期化します。
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub New()
            ' Chains to the two-argument constructor so both fields start as empty strings,
            ' matching their DefaultValue attributes.
            Me.New(String.Empty, String.Empty)
        End Sub

        ''' <summary>
        ''' <see cref="KeyValueEntity">KeyValueEntity</see>クラスを指定したキーと値で初期化します。
        ''' </summary>
        ''' <param name="key">キーの値。</param>
        ''' <param name="value">指定した値。</param>
        ''' <remarks></remarks>
        Public Sub New(ByVal key As String, ByVal value As String)
            Me.Key = key
            Me.Value = value
        End Sub

        ''' <summary>
        ''' 現在のインスタンスのコピーを作成します。
        ''' </summary>
        ''' <returns>現在<see cref="KeyValueEntity">KeyValueEntity</see>と同じ値を持つ新しいインスタンス。</returns>
        ''' <remarks></remarks>
        Public Function Clone() As KeyValueEntity

            Return DirectCast(Me.CloneableClone, KeyValueEntity)
        End Function

        ''' <summary>
        ''' インターフェース要素の実装部分。現在のインスタンスのコピーを作成します。
        ''' </summary>
        ''' <returns>現在<see cref="KeyValueEntity">KeyValueEntity</see>と同じ値を持つ新しいインスタンス。</returns>
        ''' <remarks></remarks>
        Private Function CloneableClone() As Object Implements ICloneable.Clone

            ' Strings cannot be changed in place, so a new pair holding the same strings is an
            ' independent copy.
            Return New KeyValueEntity(Me.Key, Me.Value)
        End Function

        ''' <summary>
        ''' 同じ型の2つのインスタンスを比較します。
        ''' </summary>
        ''' <param name="obj">比較するオブジェクト。</param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function CompareTo(ByVal obj As Object) As Integer Implements IComparable.CompareTo

            ' Nothing also fails this type test, so it raises ArgumentException rather than
            ' ArgumentNullException.
            If Not TypeOf obj Is KeyValueEntity Then
                Throw New System.ArgumentException("obj")
            End If

            Return Me.CompareTo(DirectCast(obj, KeyValueEntity))
        End Function

        ''' <summary>
        ''' 同じ型の2つのインスタンスを比較します。
        ''' </summary>
        ''' <param name="other">比較するオブジェクト。</param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function CompareTo(ByVal other As KeyValueEntity) As Integer Implements IComparable(Of KeyValueEntity).CompareTo

            If other Is Nothing Then
                Throw New ArgumentNullException("other")
            End If

            ' String.CompareTo compares by current culture, so the sort used by KeyValueCollection
            ' lookups follows culture rules. For example, the keys "a" and "B" order a before B,
            ' the opposite of an ordinal comparison.
            Return Me.Key.CompareTo(other.Key)
        End Function

        ''' <summary>
        ''' 指定したオブジェクトが現在のオブジェクトと等しいかどうかを示す値を返します。
        ''' </summary>
        ''' <param name="obj">現在のオブジェクトと比較するオブジェクト</param>
        ''' <returns>指定したオブジェクトが現在のオブジェクトと等しい場合はtrue、それ以外の場合はfalse</returns>
        ''' <remarks></remarks>
        Public Overrides Function Equals(ByVal obj As Object) As Boolean

            ' Nothing and objects of other types compare unequal without throwing.
            If Not TypeOf obj Is KeyValueEntity Then
                Return False
            End If

            Return Me.Equals(DirectCast(obj, KeyValueEntity))
        End Function

        ''' <summary>
        ''' IEquatableインターフェース実装時の比較処理。
        ''' </summary>
        ''' <param name="other">比較対象の値</param>
        ''' <returns>ture:一致/false:不一致</returns>
        ''' <remarks></remarks>
        Public Overloads Function Equals(ByVal other As KeyValueEntity) As Boolean Implements IEquatable(Of KeyValueEntity).Equals

            If other Is Nothing Then
                Return False
            End If

            ' Both Key and Value must match by ordinal, case-sensitive comparison, so "Port" and
            ' "port" count as different keys here.
            Return Me.Key.Equals(other.Key) And
                    Me.Value.Equals(other.Value)
        End Function

        ''' <summary>
        ''' このインスタンスに関するハッシュコードを返します。
        ''' </summary>
        ''' <returns>このインスタンスのハッシュコード</returns>
        ''' <remarks></remarks>
        Public Overrides Function GetHashCode() As Integer

            ' XORs the hashes of the two fields that Equals checks, so equal pairs hash alike. A
            ' pair whose key equals its value hashes to zero.
            Return Me.Key.GetHashCode Xor
                    Me.Value.GetHashCode
        End Function

        ''' <summary>
        ''' 同じ型のインスタンスが等しいかどうかを表す値を返します。
        ''' </summary>
        ''' <param name="x">比較するクラス</param>
        ''' <param name="y">比較するクラス</param>
        ''' <returns>等しい場合はtrue、それ以外はfalse</returns>
        ''' <remarks></remarks>
        Public Shared Operator =(ByVal x As KeyValueEntity, ByVal y As KeyValueEntity) As Boolean

            ' A Nothing left operand equals only Nothing; the typed Equals rejects a Nothing right
            ' operand.
            If Object.ReferenceEquals(x, Nothing) Then
                Return Object.ReferenceEquals(y, Nothing)
            End If

            Return x.Equals(y)
        End Operator

        ''' <summary>
        ''' 同じ型のインスタンスが等しくないかどうかを表す値を返します。
        ''' </summary>
        ''' <param name="x">比較するクラス</param>
        ''' <param name="y">比較するクラス</param>
        ''' <returns>等しくない場合はtrue、それ以外はfalse</returns>
        ''' <remarks></remarks>
        Public Shared Operator <>(ByVal x As KeyValueEntity, ByVal y As KeyValueEntity) As Boolean

            ' Defined as the negation of =, so the null handling stays the same.
            Return Not x = y
        End Operator

    End Class

End Namespace
