' Describes one floor with a usage flag and a name, both written as XML attributes, and makes
' copies of itself. The typed Clone delegates to the private ICloneable implementation, which
' constructs a new instance from the two current values.
Imports System.Xml.Serialization

Namespace Entity
''' <summary>
''' 階を表す情報を提供します。
''' </summary>
''' <remarks></remarks>
Public Class LevelEntity
    Implements ICloneable

#Region "フィールド"
    ''' <summary>
    ''' Defaults to True, so a floor is used unless switched off; LevelSetting turns off its fourth
    ''' and fifth floors this way.
    ''' </summary>
    Private _use As Boolean = True
    Private _name As String = String.Empty
#End Region
#Region "プロパティ"
    ''' <summary>
    ''' 階を使用するか否かを取得、または設定を行います。
    ''' </summary>
    ''' <value>使用するか否か</value>
    ''' <returns>使用するか否か</returns>
    ''' <remarks></remarks>
    <XmlAttribute()> _
    Public Property Use() As Boolean
        Get
            Return _use
        End Get
        Set(ByVal value As Boolean)
            _use = value
        End Set
    End Property

    ''' <summary>
    ''' 階の名称を取得、または設定を行います。
    ''' </summary>
    ''' <value>階の名称</value>
    ''' <returns>階の名称</returns>
    ''' <remarks></remarks>
    <XmlAttribute()> _
    Public Property Name() As String
        Get
            Return _name
        End Get
        Set(ByVal value As String)
            _name = value
        End Set
    End Property
#End Region
#Region "コンストラクタ"
    ''' <summary>
    ''' 既定の設定を使用して新しいインスタンスを初期化します。
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()
        ' XML deserialization needs a public parameterless constructor; this one gives a used
        ' floor with an empty name.
        Me.New(True, String.Empty)
    End Sub

    ''' <summary>
    ''' 指定した値を使用して新しいインスタンスを初期化します。
    ''' </summary>
    ''' <param name="use">使用するか否か</param>
    ''' <param name="name">階の名称</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal use As Boolean, ByVal name As String)
        _use = use
        _name = name
    End Sub
#End Region
#Region "クローン"
    ''' <summary>
    ''' 現在のインスタンスの複製を作成します
    ''' </summary>
    ''' <returns>複製されたインスタンス</returns>
    ''' <remarks></remarks>
    Public Function Clone() As LevelEntity
        ' The cast cannot fail because CloneableClone always returns a LevelEntity.
        Return DirectCast(Me.CloneableClone(), LevelEntity)
    End Function

#Region "ICloneable"
    ''' <summary>
    ''' 現在のインスタンスの複製を作成します
    ''' </summary>
    ''' <returns>複製されたインスタンス</returns>
    ''' <remarks></remarks>
    Private Function CloneableClone() As Object Implements ICloneable.Clone
        ' Private, so it is reached only through ICloneable or the typed Clone. The name string
        ' reference is shared, and strings cannot be changed in place.
        Return New LevelEntity(_use, _name)
    End Function
#End Region
#End Region
End Class
End Namespace
