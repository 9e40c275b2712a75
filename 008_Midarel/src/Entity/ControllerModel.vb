' Describes a controller model by number, name, connection limit and two picture paths, and gives
' it value semantics for copying, ordering and equality. Ordering looks only at No, while equality
' and the hash code use all five fields, so two models can sort as equal yet not be Equal. The
' equality operators route through the typed Equals, so = compares values rather than references.
Imports VALRIVIA.Framework
Imports System.Xml.Serialization

Namespace Entity
    ''' <summary>
    ''' コントローラーのモデルを表します。
    ''' </summary>
    Public Class ControllerModel
        Implements IProduct, ICloneable, IComparable, IComparable(Of ControllerModel), IEquatable(Of ControllerModel)

        ''' <summary>
        ''' 番号を基幹システムから取得または設定します。
        ''' </summary>
        ''' <value>番号を表すInteger。</value>
        ''' <returns>番号を表すInteger。</returns>
        ''' <remarks></remarks>
        <XmlAttribute()> _
        Public Property No As Integer

        ''' <summary>
        ''' 室内機のモデル名を取得または設定します。
        ''' </summary>
        ''' <value>機種名を表すString。</value>
        ''' <returns>機種名を表すString。</returns>
        ''' <remarks></remarks>
        Public Property Name As String = String.Empty Implements IProduct.Name

        ''' <summary>
        ''' <see cref="ControllerModel">ControllerModel</see>が接続可能なコントローラーの上限台数を取得または設定します。
        ''' </summary>
        ''' <value>接続可能なコントローラーの上限台数を表す<b>Integer</b>。</value>
        ''' <returns>接続可能なコントローラーの上限台数を表す<b>Integer</b>。</returns>
        ''' <remarks></remarks>
        Public Property MaxConnect As Integer
        Public Property Image As String = String.Empty
        Public Property Metafile As String = String.Empty

        ''' <summary>
        ''' ControllerModelクラスのインスタンスを初期化します。
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' 現在のインスタンスのコピーを作成します。
        ''' </summary>
        ''' <returns>現在<see cref="ControllerModel">ControllerModel</see>と同じ値を持つ新しいインスタンス。</returns>
        ''' <remarks></remarks>
        Public Function Clone() As ControllerModel

            ' The typed Clone delegates to the private ICloneable implementation, so both entry
            ' points share one copy routine.
            Return DirectCast(Me.CloneableClone, ControllerModel)
        End Function

        ''' <summary>
        ''' インターフェース要素の実装部分。現在のインスタンスのコピーを作成します。
        ''' </summary>
        ''' <returns>現在<see cref="ControllerModel">ControllerModel</see>と同じ値を持つ新しいインスタンス。</returns>
        ''' <remarks></remarks>
        Private Function CloneableClone() As Object Implements ICloneable.Clone

            ' Copies every field into a new instance. All fields are integers or strings, so later
            ' assignments on the copy do not reach the source.
            Return New ControllerModel() With
                {
                    .No = Me.No,
                    .Name = Me.Name,
                    .MaxConnect = Me.MaxConnect,
                    .Image = Me.Image,
                    .Metafile = Me.Metafile
                }
        End Function

        ''' <summary>
        ''' 同じ型の2つのインスタンスを比較します。
        ''' </summary>
        ''' <param name="obj">比較するオブジェクト</param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function CompareTo(ByVal obj As Object) As Integer Implements IComparable.CompareTo

            ' TypeOf on Nothing is False, so a null argument raises ArgumentException here rather
            ' than reaching the null check of the typed overload.
            If Not TypeOf obj Is ControllerModel Then
                Throw New ArgumentException("obj")
            End If

            Return Me.CompareTo(DirectCast(obj, ControllerModel))
        End Function

        ''' <summary>
        ''' 同じ型の2つのインスタンスを比較します。
        ''' </summary>
        ''' <param name="other">比較するオブジェクト</param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function CompareTo(ByVal other As ControllerModel) As Integer Implements IComparable(Of ControllerModel).CompareTo

            If other Is Nothing Then
                Throw New ArgumentNullException("other")
            End If

            ' Orders by No alone; for example, No 3 sorts before No 12 whatever the names are.
            Return Me.No.CompareTo(other.No)
        End Function

        ''' <summary>
        ''' 指定したオブジェクトが現在のオブジェクトと等しいかどうかを示す値を返します。
        ''' </summary>
        ''' <param name="obj">現在のオブジェクトと比較するオブジェクト</param>
        ''' <returns>指定したオブジェクトが現在のオブジェクトと等しい場合はtrue、それ以外の場合はfalse</returns>
        ''' <remarks></remarks>
        Public Overrides Function Equals(ByVal obj As Object) As Boolean

            ' Null and objects of other types are simply unequal, without throwing.
            If Not TypeOf obj Is ControllerModel Then
                Return False
            End If

            Return Me.Equals(DirectCast(obj, ControllerModel))
        End Function

        ''' <summary>
        ''' IEquatableインターフェース実装時の比較処理。
        ''' </summary>
        ''' <param name="other">比較対象の値</param>
        ''' <returns>ture:一致/false:不一致</returns>
        ''' <remarks></remarks>
        Public Overloads Function Equals(ByVal other As ControllerModel) As Boolean Implements IEquatable(Of ControllerModel).Equals

            If other Is Nothing Then
                Return False
            End If

            ' All five fields must match, and the string fields use ordinal, case-sensitive
            ' comparison.
            Return Me.No.Equals(other.No) And
                        Me.Name.Equals(other.Name) And
                        Me.MaxConnect.Equals(other.MaxConnect) And
                        Me.Image.Equals(other.Image) And
                        Me.Metafile.Equals(other.Metafile)
        End Function

        ''' <summary>
        ''' このインスタンスに関するハッシュコードを返します。
        ''' </summary>
        ''' <returns>このインスタンスのハッシュコード</returns>
        ''' <remarks></remarks>
        Public Overrides Function GetHashCode() As Integer

            ' XORs the hash of each field that Equals checks, so equal instances always produce
            ' the same hash code.
            Return Me.No.GetHashCode() Xor
                        Me.Name.GetHashCode() Xor
                        Me.MaxConnect.GetHashCode Xor
                        Me.Image.GetHashCode Xor
                        Me.Metafile.GetHashCode
        End Function

        ''' <summary>
        ''' 同じ型のインスタンスが等しいかどうかを表す値を返します。
        ''' </summary>
        ''' <param name="x">比較するクラス</param>
        ''' <param name="y">比較するクラス</param>
        ''' <returns>等しい場合はtrue、それ以外はfalse</returns>
        ''' <remarks></remarks>
        Public Shared Operator =(ByVal x As ControllerModel, ByVal y As ControllerModel) As Boolean

            ' A Nothing left side is equal only to a Nothing right side. A Nothing right side with
            ' a value on the left becomes False through the typed Equals.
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
        Public Shared Operator <>(ByVal x As ControllerModel, ByVal y As ControllerModel) As Boolean

            ' Defined as the negation of =, so both operators keep the same null handling.
            Return Not x = y
        End Operator

    End Class
End Namespace
