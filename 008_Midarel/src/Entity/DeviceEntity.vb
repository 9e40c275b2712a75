' Describes the server that runs scripts for one connected system, holding its system and server
' types, the scripts to run and the truncate entries to apply. Ordering uses SystemType only,
' while equality uses SystemType together with the script sequence. ServerType and the truncate
' entries take part in neither. Both collections are read-only properties created with the
' instance, so callers fill them in place.
Imports VALRIVIA.Framework
Imports VALRIVIA.Framework.Net.Scripts
Imports System.Xml.Serialization

Namespace Entity
    ''' <summary>
    ''' 接続した機器のシェルを実行するサーバーに関するエンティティクラスを提供します。
    ''' </summary>
    Public Class DeviceEntity
        Inherits AbstractEntity
        Implements IComparable, IComparable(Of DeviceEntity), IEquatable(Of DeviceEntity)

        ''' <summary>
        ''' システムの種類を取得または設定します。
        ''' </summary>
        ''' <value>システムの種類を表す <see cref="SystemTypes">SystemTypes</see> 列挙定数。</value>
        ''' <returns>システムの種類を表す <see cref="SystemTypes">SystemTypes</see> 列挙定数。</returns>
        ''' <remarks></remarks>
        Public Property SystemType As SystemTypes = SystemTypes.None

        ''' <summary>
        ''' サーバーの種類を取得または設定します。
        ''' </summary>
        ''' <value>サーバーの種類を表す <see cref="ServerTypes">ServerTypes</see> 列挙定数。</value>
        ''' <returns>サーバーの種類を表す <see cref="ServerTypes">ServerTypes</see> 列挙定数。</returns>
        ''' <remarks></remarks>
        Public Property ServerType As ServerTypes = ServerTypes.None

        ''' <summary>
        ''' シェルのコレクションを保持します。
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        <XmlArrayItem(GetType(ScriptEntity))> _
        Public ReadOnly Property ScriptCollection() As New ScriptCollection

        ''' <summary>
        ''' 削除SQLコレクションを保持します。
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        <XmlArrayItem(GetType(TruncateEntity))> _
        Public ReadOnly Property TruncateCollection As New TruncateCollection

        ''' <summary>
        ''' <see cref="Midarel.Entity.DeviceEntity">DeviceEntity</see>クラスのインスタンスを初期化します。
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' 同じ型の2つのインスタンスを比較します。
        ''' </summary>
        ''' <param name="obj">比較するオブジェクト</param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function CompareTo(ByVal obj As Object) As Integer Implements System.IComparable.CompareTo

            ' Nothing also fails the TypeOf test, so it raises ArgumentException instead of the
            ' ArgumentNullException of the typed overload.
            If Not TypeOf obj Is DeviceEntity Then
                Throw New ArgumentException("obj")
            End If

            Return Me.CompareTo(DirectCast(obj, DeviceEntity))
        End Function

        ''' <summary>
        ''' 同じ型の2つのインスタンスを比較します。
        ''' </summary>
        ''' <param name="other">比較するオブジェクト</param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function CompareTo(ByVal other As DeviceEntity) As Integer Implements IComparable(Of DeviceEntity).CompareTo

            If other Is Nothing Then
                Throw New ArgumentNullException("other")
            End If

            ' Orders by the underlying numeric value of the SystemTypes enumeration.
            Return Me.SystemType.CompareTo(other.SystemType)
        End Function

        ''' <summary>
        ''' 指定したオブジェクトが現在のオブジェクトと等しいかどうかを示す値を返します。
        ''' </summary>
        ''' <param name="obj">現在のオブジェクトと比較するオブジェクト</param>
        ''' <returns>指定したオブジェクトが現在のオブジェクトと等しい場合はtrue、それ以外の場合はfalse</returns>
        ''' <remarks></remarks>
        Public Overrides Function Equals(ByVal obj As Object) As Boolean

            ' Null and objects of other types compare unequal without throwing.
            If Not TypeOf obj Is DeviceEntity Then
                Return False
            End If

            Return Me.Equals(DirectCast(obj, DeviceEntity))
        End Function

        ''' <summary>
        ''' IEquatableインターフェース実装時の比較処理。
        ''' </summary>
        ''' <param name="other">比較対象の値</param>
        ''' <returns>ture:一致/false:不一致</returns>
        ''' <remarks></remarks>
        Public Overloads Function Equals(other As DeviceEntity) As Boolean Implements IEquatable(Of DeviceEntity).Equals

            If other Is Nothing Then
                Return False
            End If

            ' Scripts must match pairwise and in the same order, using the scripts' own equality.
            ' The same scripts in a different order make the devices unequal.
            Return Me.SystemType.Equals(other.SystemType) And
                        Me.ScriptCollection.SequenceEqual(other.ScriptCollection)
        End Function

        ''' <summary>
        ''' このインスタンスに関するハッシュコードを返します。
        ''' </summary>
        ''' <returns>このインスタンスのハッシュコード</returns>
        ''' <remarks></remarks>
        Public Overrides Function GetHashCode() As Integer

            ' Uses the script count instead of the script contents. Equal devices have script
            ' sequences of the same length, so they still hash the same, while unequal devices
            ' with equal counts may collide.
            Return Me.SystemType.GetHashCode Xor Me.ScriptCollection.Count.GetHashCode
        End Function

        ''' <summary>
        ''' 同じ型のインスタンスが等しいかどうかを表す値を返します。
        ''' </summary>
        ''' <param name="x">比較するクラス</param>
        ''' <param name="y">比較するクラス</param>
        ''' <returns>等しい場合はtrue、それ以外はfalse</returns>
        ''' <remarks></remarks>
        Public Shared Operator =(ByVal x As DeviceEntity, ByVal y As DeviceEntity) As Boolean

            ' Two Nothing operands are equal, and Nothing on only one side is unequal; the typed
            ' Equals handles the case where only the right side is Nothing.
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
        Public Shared Operator <>(ByVal x As DeviceEntity, ByVal y As DeviceEntity) As Boolean

            ' Negates =, so the null rules stay identical for both operators.
            Return Not x = y
        End Operator

    End Class

End Namespace
