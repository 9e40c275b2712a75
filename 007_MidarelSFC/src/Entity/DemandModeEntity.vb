' Holds a demand number, a control mode and a list of target unit numbers, with ordering and
' copying support. Sorting uses DemandNo first and ControlMode second through the typed CompareTo,
' and the object form reaches it after a type check. The typed Clone and the private
' ICloneable.Clone both go through CloneableClone, which gives each copy its own unit list.
Option Strict On
Option Explicit On 

Imports VALRIVIA.Framework


Namespace Entity
    Public Class DemandModeEntity
        Implements ICloneable
        Implements IComparable
        Implements IComparable(Of DemandModeEntity)

#Region "フィールド"
        Private _demandNo As Integer
        Private _controlMode As Integer
        ''' <summary>
        ''' Created with each instance, so a new entity has an empty list rather than Nothing. The
        ''' setter can still replace it, including with Nothing.
        ''' </summary>
        Private _targetUnit As New List(Of Integer)
#End Region

#Region "プロパティ"
        ''' <summary>
        ''' 需給Ｎｏ
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property DemandNo() As Integer
            Get
                Return _demandNo
            End Get
            Set(ByVal value As Integer)
                _demandNo = value
            End Set
        End Property
        ''' <summary>
        ''' 制御モード
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property ControlMode() As Integer
            Get
                Return _controlMode
            End Get
            Set(ByVal value As Integer)
                _controlMode = value
            End Set
        End Property
        ''' <summary>
        ''' 対象ユニットのリスト
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property TargetUnit() As List(Of Integer)
            Get
                Return _targetUnit
            End Get
            Set(ByVal value As List(Of Integer))
                _targetUnit = value
            End Set
        End Property
#End Region

#Region "コンストラクタ"
        Public Sub New()
            MyBase.New()
            Me._demandNo = 0
            ' ControlMode starts at -1, which sorts ahead of any non-negative mode that has the
            ' same DemandNo.
            Me._controlMode = -1
        End Sub
#End Region

#Region "メソッド"

#Region "ICloneable Members"

        ''' <summary>
        ''' オブジェクトのクローンを作成します。
        ''' </summary>
        ''' <returns>DemandModeEntityクラス</returns>
        ''' <remarks></remarks>
        Public Function Clone() As DemandModeEntity
            Return DirectCast(Me.CloneableClone(), DemandModeEntity)
        End Function

        ''' <summary>
        ''' オブジェクトのクローンを作成します。
        ''' </summary>
        ''' <returns>クローンされたオブジェクト</returns>
        ''' <remarks></remarks>
        Protected Function CloneableClone() As Object
            ' The fresh instance brings its own empty TargetUnit list from the field initializer,
            ' and the loop below fills it.
            Dim ret As New DemandModeEntity
            With ret
                .DemandNo = Me._demandNo
                .ControlMode = Me._controlMode
                ' Copies the unit numbers one by one, so the clone's list is separate: adding a
                ' unit to the copy leaves the original's list unchanged. If TargetUnit was set to
                ' Nothing, this loop throws.
                For Each etr In Me._targetUnit
                    .TargetUnit.Add(etr)
                Next
            End With
            Return ret
        End Function

        ''' <summary>
        ''' Private so that callers see the typed Clone. Code holding the object as ICloneable still
        ''' reaches the same copy logic.
        ''' </summary>
        Private Function ICloneableClone() As Object Implements System.ICloneable.Clone
            Return Me.CloneableClone
        End Function


#End Region


#Region "IComparable(Of T) Members"

        ''' <summary>
        ''' IComparable(Of T).CompareToの実装
        ''' </summary>
        ''' <param name="obj">比較するオブジェクト</param>
        ''' <returns>０：同じアドレス
        ''' ０より小さい：指定されたオブジェクトより前にある。
        ''' ０より大きい：指定されたオブジェクトより後にある。</returns>
        ''' <remarks></remarks>
        Public Function CompareTo(ByVal obj As Object) As Integer Implements System.IComparable.CompareTo
            ' Nothing also fails this check and gets ArgumentException.
            If Not TypeOf obj Is DemandModeEntity Then
                Throw New ArgumentException("obj")
            End If

            Return Me.CompareTo(CType(obj, DemandModeEntity))
        End Function
        ''' <summary>
        ''' IComparable(Of T).CompareToの実装
        ''' </summary>
        ''' <param name="other">比較するオブジェクト</param>
        ''' <returns>０：同じアドレス
        ''' ０より小さい：指定されたオブジェクトより前にある。
        ''' ０より大きい：指定されたオブジェクトより後にある。</returns>
        ''' <remarks></remarks>
        Public Function CompareTo(ByVal other As DemandModeEntity) As Integer Implements System.IComparable(Of DemandModeEntity).CompareTo
            If other Is Nothing Then
                Throw New ArgumentNullException("other")
            End If
            Dim ret As Integer
            ' Example: DemandNo 2 against 1 returns a positive value at once. When both are 1,
            ' ControlMode decides, so 2 against 5 returns a negative value. TargetUnit never takes
            ' part in ordering.
            ret = Me.DemandNo.CompareTo(other.DemandNo)
            If ret <> 0 Then
                Return ret
            End If
            '追加キー
            Return Me.ControlMode.CompareTo(other.ControlMode)
        End Function

#End Region

#End Region

    End Class
End Namespace
