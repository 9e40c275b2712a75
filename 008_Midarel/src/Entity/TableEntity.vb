' Defines one queryable table: its name, an entity class name, a report type, and the field,
' extraction and order collections that XmlSerializer reads as Field, Extract and Order elements.
' Each collection is created with the object and exposed read-only, so callers and the serializer
' add to the same instance rather than assigning a new one. ToString returns the table name, so
' the object displays by name.
Imports System.Xml.Serialization
Imports VALRIVIA.Framework

Namespace Entity

  Public Class TableEntity
    Inherits AbstractEntity

#Region "Constructor"

    Sub New()

    End Sub

#End Region

#Region "Name"

    Private _name As String = String.Empty
    ''' <summary>
    ''' 表名（Table Name）。
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property Name() As String
      Get
        Return _name
      End Get
      Set(value As String)
        _name = value
      End Set
    End Property

#End Region

#Region "ObjectType"

    ''' <summary>
    ''' Stores the entity class name as text only; nothing here resolves it to a type.
    ''' </summary>
    Private _objectType As String = String.Empty
    ''' <summary>
    ''' 实体类名（Object Type Name）。
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property ObjectType() As String
      Get
        Return _objectType
      End Get
      Set(value As String)
        _objectType = value
      End Set
    End Property

#End Region

#Region "ReportType"

    ''' <summary>
    ''' Starts as None until the setter changes it.
    ''' </summary>
    Private _reportType As ReportType = Midarel.ReportType.None
    ''' <summary>
    ''' 报表类型（Report Type）。
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property ReportType() As ReportType
      Get
        Return _reportType
      End Get
      Set(value As ReportType)
        _reportType = value
      End Set
    End Property

#End Region

#Region "FieldCollection"

    ''' <summary>
    ''' Created per instance, so FieldCollection never returns Nothing.
    ''' </summary>
    Private _fieldCollection As New FieldCollection
    ''' <summary>
    ''' 字段列表（Field Collection）。
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <XmlArrayItem("Field", GetType(FieldEntity))> _
    Public ReadOnly Property FieldCollection() As FieldCollection
      Get
        Return _fieldCollection
      End Get
    End Property

#End Region

#Region "ExtractCollection"

    ''' <summary>
    ''' Like the other collections, created with the object and never replaced.
    ''' </summary>
    Private _extractCollection As New ExtractCollection
    ''' <summary>
    ''' 抽出区分（Extract）。
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <XmlArrayItem("Extract", GetType(ExtractEntity))>
    Public ReadOnly Property ExtractCollection() As ExtractCollection
      Get
        Return _extractCollection
      End Get
    End Property
#End Region

#Region "OrderCollection"

    ''' <summary>
    ''' Initialised here so the serializer and callers can add orders without creating the
    ''' collection.
    ''' </summary>
    Private _orderCollection As New OrderCollection
    ''' <summary>
    ''' 排序指定（Order）。
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <XmlArrayItem("Order", GetType(OrderEntity))> _
    Public ReadOnly Property OrderCollection() As OrderCollection
      Get
        Return _orderCollection
      End Get
    End Property
#End Region

    Public Overrides Function ToString() As String
      Return _name
    End Function

  End Class

End Namespace
