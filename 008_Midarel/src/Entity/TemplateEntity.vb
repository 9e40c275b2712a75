' Describes how a delimited text file is laid out: character set, directory list, file name and
' extension, comment marker, quote mark, field and line separators, the source type it serves, and
' a list of format entries. The file readers choose a template by SourceType, take Encoding and
' Separator from it, and look up format entries by area and column through GetTemplate or
' GetTemplateValue. Clone builds a separate copy whose format entries each come from their own
' Clone. The DefaultValue attributes match the field initialisers, so XmlSerializer leaves a
' property out of the XML while it still holds that value.
Imports System.ComponentModel
Imports System.Text
Imports System.Xml.Serialization

Namespace Entity

  Public Class TemplateEntity
    Implements ICloneable

#Region "Constructor"

    Sub New()

    End Sub

#End Region

#Region "Charset"

    ''' <summary>
    ''' Must be a name that Encoding.GetEncoding accepts, because the Encoding property resolves it
    ''' on every read; an unknown name makes that property throw ArgumentException.
    ''' </summary>
    Private _charset As String = "utf-8"
    ''' <summary>
    ''' 字符集（Charset）。
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <DefaultValue("utf-8")>
    Public Property Charset() As String
      Get
        Return _charset
      End Get
      Set(value As String)
        _charset = value
      End Set
    End Property

#End Region

#Region "Directory"

    ''' <summary>
    ''' Created once and exposed read-only, so XmlSerializer appends directory entries to this list.
    ''' </summary>
    Private _directory As New List(Of String)
    ''' <summary>
    ''' 路径（Directory）。
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <XmlArrayItem(GetType(String))>
    Public ReadOnly Property Directory() As List(Of String)
      Get
        Return _directory
      End Get
    End Property

#End Region

#Region "FileName"

    Private _fileName As String = String.Empty
    ''' <summary>
    ''' 文件名称（File Name）。
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <DefaultValue("")>
    Public Property FileName() As String
      Get
        Return _fileName
      End Get
      Set(value As String)
        _fileName = value
      End Set
    End Property
#End Region

#Region "Encoding"

    ''' <summary>
    ''' 编码方式（Encoding）。
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <XmlIgnore>
    Public ReadOnly Property Encoding() As System.Text.Encoding
      Get
        ' Resolved on each call instead of stored, so a Charset change takes effect on the next
        ' read; it is XmlIgnore because it is derived from Charset.
        Return System.Text.Encoding.GetEncoding(Charset)
      End Get
    End Property

#End Region

#Region "Extension"

    Private _extension As String = String.Empty
    ''' <summary>
    ''' 扩展名（Extension）。
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <DefaultValue("")>
    Public Property Extension() As String
      Get
        Return _extension
      End Get
      Set(value As String)
        _extension = value
      End Set
    End Property
#End Region

#Region "LineComment"

    Private _lineComment As String = String.Empty
    ''' <summary>
    ''' 行注释（Line Comment）。
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <DefaultValue("")>
    Public Property LineComment() As String
      Get
        Return _lineComment
      End Get
      Set(value As String)
        _lineComment = value
      End Set
    End Property

#End Region

#Region "QuatationMark"

    Private _quatationMark As String = String.Empty
    ''' <summary>
    ''' 字符串引号符号（QuatationMark）。
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <DefaultValue("")>
    Public Property QuatationMark() As String
      Get
        Return _quatationMark
      End Get
      Set(value As String)
        _quatationMark = value
      End Set
    End Property

#End Region

#Region "Separator"

    Private _separator As String = String.Empty
    ''' <summary>
    ''' 字段分割符号（Separator）。
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <DefaultValue("")>
    Public Property Separator() As String
      Get
        Return _separator
      End Get
      Set(value As String)
        _separator = value
      End Set
    End Property

#End Region

#Region "LineSeparator"

    ''' <summary>
    ''' Carriage return plus line feed by default; DefaultValue uses the same constant, so this
    ''' default is not written to XML.
    ''' </summary>
    Private _lineSeparator As String = vbCrLf
    ''' <summary>
    ''' 行分割符号（LineSeparator）。
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <DefaultValue(vbCrLf)>
    Public Property LineSeparator() As String
      Get
        Return _lineSeparator
      End Get
      Set(value As String)
        _lineSeparator = value
      End Set
    End Property

#End Region

#Region "SourceType"

    Private _sourceType As String = String.Empty
    ''' <summary>
    ''' 数据源类型（SourceType）。
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <DefaultValue("")>
    Public Property SourceType() As String
      Get
        Return _sourceType
      End Get
      Set(value As String)
        _sourceType = value
      End Set
    End Property

#End Region

#Region "Items"

    Private _items As New FormatCollection
    ''' <summary>
    ''' テンプレートリスト（Template List）。
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <XmlArrayItem(GetType(FormatEntity))>
    Public ReadOnly Property Items() As FormatCollection
      Get
        Return _items
      End Get
    End Property

#End Region

#Region "Methods"

    Public Function GetTemplate(ByVal area As FormatAreas) As FormatEntity
      ' Passes Nothing as the column, so it matches whatever key a FormatEntity built from this
      ' area and a Nothing column produces.
      Return GetTemplate(area, Nothing)
    End Function

    Public Function GetTemplate(ByVal area As FormatAreas, ByVal column As String) As FormatEntity
      Dim result As FormatEntity = Nothing
      ' A temporary FormatEntity is built only to compute the key string for this area and column,
      ' the same way the stored entries compute theirs.
      Dim key As New FormatEntity(area, column)

      ' All entries are copied into a new SortedList keyed by Key on every call. Two entries with
      ' the same key make Add throw ArgumentException.
      Dim formats As New SortedList(Of String, FormatEntity)
      For Each item As FormatEntity In Me.Items
        formats.Add(item.Key, item)
      Next

      ' An absent key returns Nothing rather than letting the indexer throw KeyNotFoundException.
      If formats.IndexOfKey(key.Key) < 0 Then
        Return Nothing
      End If

      result = formats(key.Key)

      Return result
    End Function

    Public Function GetTemplateValue(ByVal area As FormatAreas) As String
      Return GetTemplateValue(area, Nothing)
    End Function

    ''' <summary>
    ''' Returns the entry's Value, or an empty string when no entry has that area and column, so
    ''' callers need no null check.
    ''' </summary>
    Public Function GetTemplateValue(ByVal area As FormatAreas, ByVal column As String) As String
      Dim template As FormatEntity = GetTemplate(area, column)
      If template Is Nothing Then
        Return String.Empty
      End If

      Return template.Value
    End Function

#End Region

#Region "ICloneable"

    Public Function Clone() As TemplateEntity
      Return CType(CloneableClone(), TemplateEntity)
    End Function

    ''' <summary>
    ''' Clone the object, and returning a reference to a cloned object.
    ''' </summary>
    ''' <returns>Reference to the new cloned object.</returns>
    Private Function CloneableClone() As Object Implements ICloneable.Clone
      ' Copies every setting through the properties into a fresh instance. The new Directory list
      ' gets the same strings, so adding or removing paths on one copy leaves the other unchanged.
      Dim entity As New TemplateEntity
      entity.Charset = _charset
      entity.FileName = _fileName
      entity.Extension = _extension
      entity.LineComment = _lineComment
      entity.QuatationMark = _quatationMark
      entity.Separator = _separator
      entity.LineSeparator = _lineSeparator
      entity.SourceType = _sourceType
      entity.Directory.AddRange(Me.Directory)

      ' Each format is added as the result of its own Clone rather than shared, so the copy's item
      ' list is separate from this one.
      For Each format As FormatEntity In _items
        entity.Items.Add(format.Clone)
      Next

      Return entity
    End Function


#End Region

  End Class

End Namespace
