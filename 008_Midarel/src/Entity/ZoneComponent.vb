' Defines the abstract base for a tree of zones. It keeps a name, a demand number, a tally
' classification and a subtotal zone level, and leaves child management (Add, Remove, RemoveAll)
' and tree display (Enumerate) to each subclass. Cloning has one path: the public Clone and
' ICloneable.Clone both reach the subclass's CloneableClone, which has to return an instance of a
' ZoneComponent type.
Imports System
Imports System.ComponentModel
Imports System.Windows.Forms

Namespace Entity
    ''' <summary>
    ''' ゾーンコンポーネント(抽象基底クラス)
    ''' </summary>
    <Serializable()>
    Public MustInherit Class ZoneComponent
        Implements ICloneable

#Region "フィールド"

        ''' <summary>
        ''' 名称
        ''' </summary>
        Dim _name As String = String.Empty

        ''' <summary>
        ''' デマンドNo
        ''' </summary>
        Dim _demandNo As Integer = 0

        ''' <summary>
        ''' 集計対象区分
        ''' </summary>
        Dim _tallyClassification As TallyClassifications = TallyClassifications.Tenant

        ''' <summary>
        ''' 集計対象の階層レベル
        ''' </summary>
        Dim _subTotalZoneLevel As Integer = 3

#End Region

#Region "プロパティ"

        ''' <summary>
        ''' 名称
        ''' </summary>
        Public Overridable Property Name() As String
            Get
                Return _name
            End Get
            Set(ByVal value As String)
                _name = value
            End Set
        End Property

        ''' <summary>
        ''' デマンドNo
        ''' </summary>
        <DefaultValue(0)>
        Public Property DemandNo() As Integer
            Get
                ' IndoorSetting's CloneableClone copies this value to its clone, while its
                ' CopyFrom leaves it as it was on the target.
                Return _demandNo
            End Get
            Set(ByVal value As Integer)
                _demandNo = value
            End Set
        End Property

        ''' <summary>
        ''' 集計対象の階層レベル
        ''' </summary>
        <DefaultValue(3)>
        Public Property SubTotalZoneLevel() As Integer
            Get
                ' Starts at 3 to match DefaultValue(3), so a level of 3 is left out of the XML and
                ' restored by the initializer when read back.
                Return _subTotalZoneLevel
            End Get
            Set(ByVal value As Integer)
                _subTotalZoneLevel = value
            End Set
        End Property

        ''' <summary>
        ''' 集計対象区分
        ''' </summary>
        <DefaultValue(2)>
        Public Property TallyClassification() As TallyClassifications
            Get
                Return _tallyClassification
            End Get
            Set(value As TallyClassifications)
                _tallyClassification = value
            End Set
        End Property

#End Region

#Region "コンストラクタ"

        ''' <summary>
        ''' コンストラクタ
        ''' </summary>
        ''' <param name="name">名称</param>
        Public Sub New(name As String)
            ' There is no parameterless constructor, so every subclass must pass a name; the value
            ' is stored as given, Nothing included.
            MyBase.New()
            Me._name = name
        End Sub

#End Region

#Region "Publicメソッド"

        ''' <summary>
        ''' コレクション要素追加処理
        ''' </summary>
        ''' <param name="component">コレクション要素を引き渡す。</param>
        Public MustOverride Sub Add(ByVal component As ZoneComponent)

        ''' <summary>
        ''' コレクション要素削除処理
        ''' </summary>
        ''' <param name="component">コレクション要素を引き渡す。</param>
        Public MustOverride Sub Remove(ByVal component As ZoneComponent)

        ''' <summary>
        ''' コレクション要素全削除処理
        ''' </summary>
        Public MustOverride Sub RemoveAll()

        ''' <summary>
        ''' ツリー展開処理
        ''' </summary>
        ''' <param name="node">Treeノード</param>
        Public MustOverride Sub Enumerate(ByVal node As TreeNode)

        ''' <summary>
        ''' クローン処理
        ''' </summary>
        ''' <returns>クローンされたインスタンスを返す。</returns>
        Public Function Clone() As ZoneComponent
            ' DirectCast throws InvalidCastException if a subclass's CloneableClone returns
            ' something that is not a ZoneComponent; IndoorSetting returns an IndoorSetting.
            Return DirectCast(Me.CloneableClone, ZoneComponent)
        End Function

#End Region

#Region "Protectedメソッド"

        ''' <summary>
        ''' クローン処理
        ''' </summary>
        ''' <returns>クローンされたインスタンスを返す。</returns>
        Protected MustOverride Function CloneableClone() As Object Implements ICloneable.Clone

#End Region

    End Class
End Namespace
