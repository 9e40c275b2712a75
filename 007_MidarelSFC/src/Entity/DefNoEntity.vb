' Holds a numbered information entry that sorts by its number and compares equal on number plus
' text. The typed CompareTo does the ordering for sorting and binary search, and the object form
' reaches it after a type check. Equals, GetHashCode and the = and <> operators form one
' value-equality set built on No and Information. Equality and hashing read Information directly,
' so it must not be Nothing; the parameterless constructor starts it as an empty string.
Option Strict On
Option Explicit On 

Imports VALRIVIA.Framework
Imports Midarel.SFC.Entity


Namespace Entity
    Public Class DefNoEntity
        Inherits AbstractEntity
        Implements IComparable, IComparable(Of DefNoEntity), IEquatable(Of DefNoEntity) 'gs時刻表設定参考

#Region "フィールド"
        ''' <summary>
        ''' Sort key: CompareTo orders entities by this number alone.
        ''' </summary>
        Private _no As Integer
        ''' <summary>
        ''' Text that Equals compares and GetHashCode hashes. Both read it without a Nothing check.
        ''' </summary>
        Private _information As String
#End Region 'フィールド


#Region "プロパティ"
        ''' <summary>
        ''' No.
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property No() As Integer
            Get
                Return Me._no
            End Get
            Set(ByVal value As Integer)
                Me._no = value
            End Set
        End Property
        ''' <summary>
        ''' 情報
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property Information() As String
            Get
                Return Me._information
            End Get
            Set(ByVal value As String)
                Me._information = value
            End Set
        End Property

#End Region 'プロパティ

#Region "コンストラクタ"

        ''' <summary>
        ''' コンストラクタ
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub New()
            Me._no = 0
            ' Starts as an empty string so that Equals and GetHashCode can read it on a fresh
            ' entity.
            Me._information = String.Empty
        End Sub
        ''' <summary>
        ''' コンストラクタ
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub New(ByVal no As Integer, ByVal information As String)
            Me._no = 0
            Me._information = String.Empty
            Me._no = no
            ' A Nothing passed here is stored as is, and Equals and GetHashCode then cannot read
            ' it.
            Me._information = information
        End Sub

#End Region 'コンストラクタ

#Region "メソッド"

        ''' <summary>
        ''' IComparable(Of DefNoEntity).CompareToの実装
        ''' </summary>
        ''' <param name="obj">比較するオブジェクト</param>
        ''' <returns>０：同じ名前
        ''' ０より小さい：指定されたオブジェクトより前にある。
        ''' ０より大きい：指定されたオブジェクトより後にある。</returns>
        ''' <remarks></remarks>
        Public Function CompareTo(ByVal obj As Object) As Integer Implements System.IComparable.CompareTo
            ' TypeOf is False for Nothing too, so a null argument raises ArgumentException here,
            ' not ArgumentNullException.
            If Not TypeOf obj Is DefNoEntity Then
                Throw New ArgumentException("obj")
            End If
            Return Me.CompareTo(CType(obj, DefNoEntity))
        End Function

        ''' <summary>
        ''' IComparable(Of DefNoEntity).CompareToの実装
        ''' </summary>
        ''' <param name="other">比較するオブジェクト</param>
        ''' <returns>０：同じNo
        ''' ０より小さい：指定されたオブジェクトより前にある。
        ''' ０より大きい：指定されたオブジェクトより後にある。</returns>
        ''' <remarks></remarks>
        Public Function CompareTo(ByVal other As DefNoEntity) As Integer Implements System.IComparable(Of DefNoEntity).CompareTo
            If other Is Nothing Then
                Throw New ArgumentNullException("other")
            End If
            ' Orders by No only. Two entities with No 3 compare as 0 even when their Information
            ' differs, although Equals calls them different.
            Return Me.No.CompareTo(other.No)
        End Function

        Public Overrides Function Equals(ByVal obj As Object) As Boolean
            ' Nothing and objects of other types are simply unequal; they do not raise an error.
            If Not TypeOf obj Is DefNoEntity Then
                Return False
            End If
            Return Me.Equals(CType(obj, DefNoEntity))
        End Function

        ''' <summary>
        ''' IEquatable(Of T).Equalsの実装
        ''' </summary>
        ''' <param name="other">比較対象オブジェクト</param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Overloads Function Equals(ByVal other As DefNoEntity) As Boolean Implements System.IEquatable(Of DefNoEntity).Equals
            If other Is Nothing Then
                Return False
            End If
            ' And evaluates both sides, so Information.Equals runs even when the numbers differ.
            ' Example: No 3/"a" against No 3/"b" gives True And False, which is False.
            Return Me.No.Equals(other.No) And _
                Me.Information.Equals(other.Information)
        End Function

        Public Overrides Function GetHashCode() As Integer
            ' Combines the same two fields that Equals uses, so equal entities always hash alike.
            Return Me.No.GetHashCode Xor _
                Me.Information.GetHashCode
        End Function

        Public Overloads Shared Operator =(ByVal x As DefNoEntity, ByVal y As DefNoEntity) As Boolean
            ' Two Nothing operands are equal, and Nothing against an instance is not. The Else
            ' branch hands a Nothing y to Equals, which returns False.
            If ReferenceEquals(x, Nothing) Then
                Return ReferenceEquals(y, Nothing)
            Else
                Return x.Equals(y)
            End If
        End Operator

        Public Overloads Shared Operator <>(ByVal x As DefNoEntity, ByVal y As DefNoEntity) As Boolean
            ' Defined through = so that both operators agree with Equals.
            Return Not (x = y)
        End Operator

#End Region 'メソッド

    End Class
End Namespace
