' Holds the layout and input settings for sheets, serialized as XML: system and server type as
' attributes, plus one collection of size entries and one of input-limit entries. The lookup
' methods build a key entity from a form, a control and a cell position, then search the matching
' collection. That collection uses binary search, so it must hold its entries in Key order. Size
' lookups try the exact column or row first and then a "*" entry for the same control. Input
' limits are looked up by exact address only.
Option Strict On
Option Explicit On 

Imports System
Imports VALRIVIA.Framework
Imports VALRIVIA.Framework.Collections
Imports Midarel.SFC.Entity

Namespace Entity
    ''' <summary>
    ''' シート設定エンティティ
    ''' </summary>
    ''' <remarks></remarks>
    Public Class SheetSetting


#Region "フィールド"

        ''' <summary>DSｷｰ</summary>
        Private _SystemType As SystemTypes = SystemTypes.None
        ''' <summary>シリアルusbORlan</summary>
        Private _ServerType As ServerTypes = ServerTypes.None
        ''' <summary>シートサイズコレクション</summary>
        Private _SheetSizeCollection As New SheetSizeCollection
        ''' <summary>シート入力コレクション</summary>
        Private _SheetInputCollection As New SheetInputCollection
#End Region 'フィールド


#Region "プロパティ"

        ''' <summary>DSｷｰプロパティ</summary>
        <System.Xml.Serialization.XmlAttribute("Type")> _
        <System.ComponentModel.DefaultValue(-1)> _
        Public Property SystemType() As SystemTypes
            Get
                Return Me._SystemType
            End Get
            Set(ByVal value As SystemTypes)
                Me._SystemType = value
            End Set
        End Property

        ''' <summary>シリアルusbORlanプロパティ</summary>
        <System.Xml.Serialization.XmlAttribute("Server")> _
        <System.ComponentModel.DefaultValue(CInt(0))> _
        Public Property ServerType() As ServerTypes
            Get
                Return _ServerType
            End Get
            Set(ByVal value As ServerTypes)
                _ServerType = value
            End Set
        End Property

        ''' <summary>シートサイズコレクションプロパティ</summary>
        <System.Xml.Serialization.XmlArrayItem("Control", GetType(SheetSizeEntity))> _
        <System.Xml.Serialization.XmlArray("SheetSizeCollection")> _
        Public Property SheetSizeCollection() As SheetSizeCollection
            Get
                Return Me._SheetSizeCollection
            End Get
            Set(ByVal value As SheetSizeCollection)
                Me._SheetSizeCollection = value
            End Set
        End Property

        ''' <summary>シート入力コレクションプロパティ</summary>
        <System.Xml.Serialization.XmlArrayItem("Control", GetType(SheetInputEntity))> _
        <System.Xml.Serialization.XmlArray("SheetInputCollection")> _
        Public Property SheetInputCollection() As SheetInputCollection
            Get
                Return Me._SheetInputCollection
            End Get
            Set(ByVal value As SheetInputCollection)
                Me._SheetInputCollection = value
            End Set
        End Property

#End Region


#Region "通常メソッド"

        ''' <summary>
        ''' コンストラクタ
        ''' </summary>
        Public Sub New()
        End Sub


        ''' <summary>
        ''' シートサイズコレクションから列幅設定を取得
        ''' </summary>
        ''' <param name="sheet"></param>
        ''' <param name="column"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function GetSizeColumn(ByVal sheet As GrapeCity.Win.ElTabelleSheet.Sheet, ByVal column As Integer) As SheetSizeEntity
            '
            'シートに対する列幅設定をシートサイズコレクションから設定を取得
            '
            If sheet.FindForm Is Nothing Then
                ' A sheet that is not placed on a form has no window name for a key, so no setting
                ' is found. sheet itself must not be Nothing.
                Return Nothing
            End If
            ' Row is left Nothing, so the key addresses a whole column. Example: form "frmA",
            ' sheet "sht", column 3 gives "FRMA.SHT.3.", and Key upper-cases both names.
            Dim keyEntity As New SheetSizeEntity(sheet.FindForm.Name, sheet.Name, column.ToString(), Nothing)
            Dim findEntity As SheetSizeEntity = Me.SheetSizeCollection.GetEntity(keyEntity)
            If findEntity Is Nothing Then
                ' Falls back to the wildcard column, so the key becomes e.g. "FRMA.SHT.*.". The
                ' result is still Nothing if neither entry exists.
                keyEntity.Column = "*"
                findEntity = Me.SheetSizeCollection.GetEntity(keyEntity)
            End If
            Return findEntity
        End Function

        ''' <summary>
        '''  シートサイズコレクションから行高設定を取得
        ''' </summary>
        ''' <param name="sheet"></param>
        ''' <param name="row"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function GetSizeRow(ByVal sheet As GrapeCity.Win.ElTabelleSheet.Sheet, ByVal row As Integer) As SheetSizeEntity
            '
            'シートに対する行高設定をシートサイズコレクションから設定を取得
            '
            If sheet.FindForm Is Nothing Then
                ' Without a form there is no window name, so no row setting is returned.
                Return Nothing
            End If
            ' Column is left Nothing. Row 4 on form "frmA", sheet "sht" gives the key
            ' "FRMA.SHT..4".
            Dim keyEntity As New SheetSizeEntity(sheet.FindForm.Name, sheet.Name, Nothing, row.ToString())
            Dim findEntity As SheetSizeEntity = Me.SheetSizeCollection.GetEntity(keyEntity)
            If findEntity Is Nothing Then
                ' Falls back to the "*" row entry for the same sheet.
                keyEntity.Row = "*"
                findEntity = Me.SheetSizeCollection.GetEntity(keyEntity)
            End If
            Return findEntity
        End Function

        ''' <summary>
        ''' シート設定から入力制限を取得する
        ''' </summary>
        ''' <param name="windowName">Window名</param>
        ''' <param name="controlName">Control名</param>
        ''' <param name="column">列名</param>
        ''' <param name="row">行名</param>
        ''' <param name="valueNo">項目名</param>
        ''' <returns>入力制限Byte</returns>
        ''' <remarks></remarks>
        Public Function GetInputLimit(ByVal windowName As String, ByVal controlName As String, _
                                      ByVal column As String, ByVal row As String, ByVal valueNo As String) As SheetInputEntity
            '
            'シートに対する入力設定をシート入力コレクションから設定を取得
            '
            Dim key As New SheetInputEntity(windowName, controlName, column, row, valueNo)
            ' Exact match only, with no wildcard fallback; returns Nothing when no entry has this
            ' address. Column, row and value number are compared untrimmed and case-sensitively.
            Return Me.SheetInputCollection.GetEntity(key)
        End Function

#End Region '通常メソッド

    End Class
End Namespace
