' Describes one minimum width and height setting for a sheet, addressed by window, control, column
' and row. The address parts form Key, which CompareTo uses to order entries and
' SheetSizeCollection uses to find them. A column or row of "*" is the wildcard entry that
' SheetSetting falls back to. All constructors reach the four-argument one, and cloning copies
' every field.
Option Strict On
Option Explicit On 

Imports VALRIVIA.Framework

Namespace Entity

    ''' <summary>
    ''' シートエンティティ
    ''' </summary>
    ''' <remarks></remarks>
    Public Class SheetSizeEntity
        Implements ICloneable, IComparable, IComparable(Of SheetSizeEntity)


#Region "フィールド"
        Private _window As String
        Private _control As String
        Private _column As String
        Private _row As String
        Private _minimumWidth As Integer
        ''' <summary>
        ''' Both minimums start at 0 in every constructor, matching their DefaultValue attributes.
        ''' XmlSerializer therefore skips writing a 0, and a missing value reads back as 0.
        ''' </summary>
        Private _minimumHeight As Integer

#End Region 'フィールド


#Region "プロパティ"
        ''' <summary>キー</summary>
        <System.Xml.Serialization.XmlIgnore()> _
        Public ReadOnly Property Key() As String
            Get
                Dim window As String = String.Empty
                ' Only window and control are normalized (trimmed and upper-cased with the
                ' invariant culture). Column and row must match exactly.
                If Not String.IsNullOrEmpty(Me.Window) Then window = Me.Window.Trim.ToUpperInvariant
                Dim control As String = String.Empty
                If Not String.IsNullOrEmpty(Me.Control) Then control = Me.Control.Trim.ToUpperInvariant
                Dim column As String = String.Empty
                If Not String.IsNullOrEmpty(Me.Column) Then column = Me.Column
                Dim row As String = String.Empty
                If Not String.IsNullOrEmpty(Me.Row) Then row = Me.Row
                ' Example: window "frmA", control "sht", column "3" and row Nothing give
                ' "FRMA.SHT.3.". The wildcard width entry for that sheet uses column "*" and gives
                ' "FRMA.SHT.*.".
                Return String.Format("{0}.{1}.{2}.{3}", window, control, column, row)
            End Get
        End Property

        ''' <summary>
        ''' DefaultValue Nothing lets XmlSerializer leave out an unset address part.
        ''' </summary>
        <System.ComponentModel.DefaultValue(CStr(Nothing))> _
        Public Property Window() As String
            Get
                Return _window
            End Get
            Set(ByVal value As String)
                _window = value
            End Set
        End Property

        <System.ComponentModel.DefaultValue(CStr(Nothing))> _
        Public Property Control() As String
            Get
                Return _control
            End Get
            Set(ByVal value As String)
                _control = value
            End Set
        End Property

        <System.ComponentModel.DefaultValue(CStr(Nothing))> _
        Public Property Column() As String
            Get
                Return _column
            End Get
            Set(ByVal value As String)
                _column = value
            End Set
        End Property

        <System.ComponentModel.DefaultValue(CStr(Nothing))> _
        Public Property Row() As String
            Get
                Return _row
            End Get
            Set(ByVal value As String)
                _row = value
            End Set
        End Property

        <System.ComponentModel.DefaultValue(CInt(0))> _
        Public Property MinimumWidth() As Integer
            Get
                Return _minimumWidth
            End Get
            Set(ByVal value As Integer)
                _minimumWidth = value
            End Set
        End Property

        <System.ComponentModel.DefaultValue(CInt(0))> _
        Public Property MinimumHeight() As Integer
            Get
                Return _minimumHeight
            End Get
            Set(ByVal value As Integer)
                _minimumHeight = value
            End Set
        End Property

#End Region 'プロパティ


#Region "メソッド"

#Region "コンストラクタ"

        ''' <summary>
        ''' コンストラクタ
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub New()
            ' With all address parts Nothing, Key is "...".
            Me.New(Nothing, Nothing, Nothing, Nothing)
        End Sub

        ''' <summary>
        ''' コンストラクタ
        ''' </summary>
        ''' <param name="window">Window名</param>
        ''' <param name="control">Control名</param>
        Public Sub New(ByVal window As String, ByVal control As String)
            ' Leaves column and row Nothing, e.g. New("frmA", "sht") has Key "FRMA.SHT..".
            Me.New(window, control, Nothing, Nothing)
        End Sub

        ''' <summary>
        ''' コンストラクタ
        ''' </summary>
        ''' <param name="window">Window名</param>
        ''' <param name="control">Control名</param>
        ''' <param name="column">列名</param>
        ''' <param name="row">行名</param>
        ''' <remarks></remarks>
        Public Sub New(ByVal window As String, ByVal control As String, ByVal column As String, ByVal row As String)
            ' Stores the parts as given. Normalization happens only when Key is read, so the
            ' properties keep the original text.
            Me._window = window
            Me._control = control
            Me._column = column
            Me._row = row
            Me._minimumWidth = 0
            Me._minimumHeight = 0
        End Sub

#End Region 'コンストラクタ

#Region "IComparable(Of T) Members"

        ''' <summary>
        ''' IComparable(Of SheetSizeEntity).CompareToの実装
        ''' </summary>
        ''' <param name="obj">比較するオブジェクト</param>
        ''' <returns>０：同じ名前
        ''' ０より小さい：指定されたオブジェクトより前にある。
        ''' ０より大きい：指定されたオブジェクトより後にある。</returns>
        ''' <remarks></remarks>
        Public Function CompareTo(ByVal obj As Object) As Integer Implements IComparable.CompareTo
            ' Nothing fails this test as well and gets ArgumentException.
            If Not TypeOf obj Is SheetSizeEntity Then
                Throw New ArgumentException("obj")
            End If
            Return Me.CompareTo(CType(obj, SheetSizeEntity))
        End Function

        ''' <summary>
        ''' IComparable(Of SheetSizeEntity).CompareToの実装
        ''' </summary>
        ''' <param name="other">比較するシートサイズエンティティ</param>
        ''' <returns>０：同じ名前
        ''' ０より小さい：指定されたオブジェクトより前にある。
        ''' ０より大きい：指定されたオブジェクトより後にある。</returns>
        ''' <remarks></remarks>
        Public Function CompareTo(ByVal other As SheetSizeEntity) As Integer Implements System.IComparable(Of SheetSizeEntity).CompareTo
            If other Is Nothing Then
                Throw New ArgumentNullException("other")
            End If
            ' Compares Keys with a culture-sensitive string comparison. Minimum sizes are ignored,
            ' so a search entity carrying only a key matches a stored entry that has sizes.
            Return Me.Key.CompareTo(other.Key)
        End Function

#End Region 'IComparable(Of T) Members

#Region "ICloneable Members"

        ''' <summary>
        ''' オブジェクトのクローンを作成します。
        ''' </summary>
        ''' <returns>SheetSizeEntityクラス</returns>
        ''' <remarks></remarks>
        Public Function Clone() As SheetSizeEntity
            Return DirectCast(Me.CloneableClone(), SheetSizeEntity)
        End Function

        ''' <summary>
        ''' オブジェクトのコピーを作成します。
        ''' </summary>
        ''' <returns>コピーされたオブジェクト</returns>
        ''' <remarks></remarks>
        Public Function CloneableClone() As Object
            ' The fields are only strings and Integers, so this copy is a fully separate entity.
            Return New SheetSizeEntity() With { _
                    .Window = Me._window, .Control = Me._control, _
                    .Column = Me._column, .Row = Me._row, _
                    .MinimumWidth = Me._minimumWidth, .MinimumHeight = Me._minimumHeight}
        End Function

        ''' <summary>
        ''' オブジェクトのコピーを作成します。
        ''' </summary>
        ''' <returns>コピーされたオブジェクト</returns>
        ''' <remarks></remarks>
        Private Function ICloneableClone() As Object Implements ICloneable.Clone
            ' Private so that the typed Clone is the public entry point. ICloneable callers get
            ' the same copy.
            Return Me.CloneableClone
        End Function

#End Region 'ICloneable Members

#End Region 'メソッド

    End Class
End Namespace
