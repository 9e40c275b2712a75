' Holds a set of floor entries, the floor used for subtotals, and views that count or list only
' the floors in use. The constructor fills all five slots with new LevelEntity objects and turns
' off the last two, so a new setting has three used floors. EnableLevel and EnableLevelCollection
' both walk Levels in index order. Clone rebuilds the array from per-floor copies.
Imports System.Collections.Generic
Imports System.Linq
Imports System.Xml.Serialization

Namespace Entity
''' <summary>
''' 階構成を表す情報を提供します。
''' </summary>
Public Class LevelSetting
    Implements ICloneable

#Region "フィールド"
    ''' <summary>
    ''' Declared with an upper bound of 4, so it has five elements, at indexes 0 to 4.
    ''' </summary>
    Private _levels(4) As LevelEntity
    ''' <summary>
    ''' Defaults to 3, matching the three floors in use after construction.
    ''' </summary>
    Private _subTotalLevel As Integer = 3
#End Region
#Region "プロパティ"
    ''' <summary>
    ''' 各階の情報を取得、または設定を行います。
    ''' </summary>
    ''' <value>各階を表す情報の配列</value>
    ''' <returns>各階を表す情報の配列</returns>
    ''' <remarks></remarks>
    Public Property Levels() As LevelEntity()
        Get
            Return _levels
        End Get
        Set(ByVal value As LevelEntity())
            ' The assigned array replaces the five-slot one as given, so its length decides what
            ' the indexer, both counters and Clone work over.
            _levels = value
        End Set
    End Property

    ''' <summary>
    ''' 有効な階数を取得します。
    ''' </summary>
    ''' <value></value>
    ''' <returns>有効な階数</returns>
    ''' <remarks></remarks>
    Public ReadOnly Property EnableLevel() As Integer
        Get
            ' Every element must be non-Nothing; with the constructor's defaults the count is 3.
            Dim result As Integer = 0
            For Each level As LevelEntity In Levels
                If level.Use Then
                    result += 1
                End If
            Next
            Return result
        End Get
    End Property

    ''' <summary>
    ''' 有効な階数のみを並べた情報を取得します。
    ''' </summary>
    ''' <value></value>
    ''' <returns>有効な階を表す情報</returns>
    ''' <remarks></remarks>
    Public ReadOnly Property EnableLevelCollection() As LevelEntity()
        Get
            ' Returns the same LevelEntity objects, not copies, in index order, so changes made
            ' through the result affect this setting.
            Dim result As New List(Of LevelEntity)
            For Each level As LevelEntity In Levels
                If level.Use Then
                    result.Add(level)
                End If
            Next
            Return result.ToArray()
        End Get
    End Property

    ''' <summary>
    ''' 小計を行う階層を示す階数の値を取得、または設定を行います。
    ''' </summary>
    ''' <value></value>
    ''' <returns>小計対象の階数</returns>
    ''' <remarks></remarks>
    Public Property SubTotalLevel() As Integer
        Get
            Return _subTotalLevel
        End Get
        Set(ByVal value As Integer)
            _subTotalLevel = value
        End Set
    End Property

    ''' <summary>
    ''' 指定した階数の情報を取得、または設定します。
    ''' </summary>
    ''' <param name="index">プロパティに設定または取得する要素のインデックス。</param>
    ''' <value></value>
    ''' <returns>指定した階数の情報</returns>
    ''' <remarks></remarks>
    Default Public Property Items(ByVal index As Integer) As LevelEntity
        Get
            ' index must lie between 0 and Levels.Length - 1, otherwise the array access throws
            ' IndexOutOfRangeException.
            Return _levels(index)
        End Get
        Set(ByVal value As LevelEntity)
            _levels(index) = value
        End Set
    End Property
#End Region
#Region "コンストラクタ"
    ''' <summary>
    ''' 既定の設定を使用して新しいインスタンスを初期化します。
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()
        For i As Integer = 0 To _levels.Length - 1
            _levels(i) = New LevelEntity
            ' Indexes 0, 1 and 2 stay in use; indexes 3 and 4 are switched off.
            If i >= 3 Then
                _levels(i).Use = False
            End If
        Next
    End Sub
#End Region
#Region "クローン"
    ''' <summary>
    ''' 現在のインスタンスの複製を作成します
    ''' </summary>
    ''' <returns>複製されたインスタンス</returns>
    ''' <remarks></remarks>
    Public Function Clone() As LevelSetting
        Return DirectCast(Me.CloneableClone(), LevelSetting)
    End Function

    ''' <summary>
    ''' クローン処理を実装する場合に使用します
    ''' </summary>
    ''' <returns>複製されたインスタンス</returns>
    ''' <remarks></remarks>
    Protected Function CloneableClone() As Object
        ' The new instance first builds its own five default floors, which are discarded when
        ' .Levels is replaced below.
        Dim result As New LevelSetting()
        With result
            ' The copy has the same length as the source array, and each element comes from
            ' LevelEntity.Clone, so the two settings share no floor objects; every element must be
            ' non-Nothing.
            Dim levels(_levels.Length - 1) As LevelEntity
            For i As Integer = 0 To _levels.Length - 1
                levels(i) = _levels(i).Clone()
            Next
            .Levels = levels
            .SubTotalLevel = _subTotalLevel
        End With
        Return result
    End Function

#Region "ICloneable"
    ''' <summary>
    ''' 現在のインスタンスの複製を作成します
    ''' </summary>
    ''' <returns>複製されたインスタンス</returns>
    ''' <remarks></remarks>
    Private Function Clone1() As Object Implements ICloneable.Clone
        ' Private, so the ICloneable version does not clash by name with the typed Clone; it
        ' returns the same result.
        Return CloneableClone()
    End Function
#End Region
#End Region
End Class
End Namespace
