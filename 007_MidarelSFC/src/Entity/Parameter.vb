Option Strict On
Option Explicit On 

Namespace Entity
    ''' <summary>
    ''' パラメータクラス
    ''' </summary>
    ''' <remarks></remarks>
    Public Class Parameter

#Region "フィールド"
        ''' <summary>サーバーの機器情報</summary>
        Private _equipmentEntity As Midarel.Entity.EquipmentEntity
        ''' <summary>プロジェクトエンティティ</summary>
        Private _projectEntity As New ProjectEntity
        ''' <summary>標準データ</summary>
        Private _SystemModelNameEntity As Entity.SystemModelNameEntity
        ''' <summary>モード有効設定情報</summary>
        Private _baseSheetSetting As SheetSetting
        ''' <summary>シークレットモード</summary>
        Private _secretMode As Boolean

#End Region 'フィールド

#Region "プロパティ"

        ''' <summary>
        ''' サーバーの機器情報
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property EquipmentEntity() As Midarel.Entity.EquipmentEntity
            Get
                Return _equipmentEntity
            End Get
            Set(ByVal value As Midarel.Entity.EquipmentEntity)
                _equipmentEntity = value
            End Set
        End Property

        ''' <summary>
        ''' プロジェクトエンティティ
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property ProjectEntity() As ProjectEntity
            Get
                Return Me._projectEntity
            End Get
            Set(ByVal value As ProjectEntity)
                Me._projectEntity = value
            End Set
        End Property

        ''' <summary>
        ''' 標準データ
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property SystemModelNameEntity() As Entity.SystemModelNameEntity
            Get
                Return _SystemModelNameEntity
            End Get
            Set(ByVal value As Entity.SystemModelNameEntity)
                _SystemModelNameEntity = value
            End Set
        End Property

        ''' <summary>
        ''' モード有効設定情報
        ''' </summary>
        Public Property BaseSheetSetting() As SheetSetting
            Get
                Return _baseSheetSetting
            End Get
            Set(ByVal value As SheetSetting)
                _baseSheetSetting = value
            End Set
        End Property

        ''' <summary>
        ''' シークレットモード
        ''' </summary>
        Public Property SecretMode() As Boolean
            Get
                Return _secretMode
            End Get
            Set(ByVal value As Boolean)
                _secretMode = value
            End Set
        End Property

        ''' <summary>
        ''' True while the settings editor fills its grids from the settings (the grid views skip
        ''' the work that follows a user's edit).
        ''' </summary>
        Public Property IsRunning() As Boolean

        ''' <summary>
        ''' True when the model lists hold the capacity (conversion) equipment, whose new indoor
        ''' units start without a remote control.
        ''' </summary>
        Public Property UseCapacityEquipments() As Boolean

#End Region 'プロパティ


#Region "メソッド"

        ''' <summary>
        ''' 室外機能力を取得する
        ''' </summary>
        ''' <param name="types">取得する室外機ユニットマスク</param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function GetOutdoorCapacites(ByVal types As UnitTypes) As List(Of Midarel.Entity.OutdoorCapacity)

            Dim capacites As New List(Of Midarel.Entity.OutdoorCapacity)

            ' Without equipment data the result is an empty list, never Nothing.
            If Me.EquipmentEntity Is Nothing Then Return capacites

            For Each t As UnitTypes In [Enum].GetValues(GetType(UnitTypes))
                ' A member is taken only when all of its bits are set in the mask. For a mask of A
                ' Or B, members A and B pass. A member with value 0 always passes, because x And 0
                ' is 0.
                If (types And t) <> t Then Continue For
                ' The member's integer value is the model key. Types with no model are skipped.
                Dim om As Midarel.Entity.OutdoorModel = Me.EquipmentEntity.GetOutdoorModel(CType(t, Integer))
                If om Is Nothing Then Continue For
                ' Capacities are appended in the order Enum.GetValues returns the members, which
                ' is ascending by value.
                capacites.AddRange(om.Capacity.ToArray())
            Next

            Return capacites

        End Function

#End Region 'メソッド

    End Class

End Namespace
