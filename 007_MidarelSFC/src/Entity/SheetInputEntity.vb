' Describes one input limit for a screen element, addressed by window, control, column, row and
' value number, together with the byte limit itself. The address parts are joined into Key, and
' CompareTo uses Key for the sorting and binary search done by SheetInputCollection and
' SheetSetting.GetInputLimit. All constructors funnel into the five-argument one, and cloning
' copies every field into a new instance.
Option Strict On
Option Explicit On 

Imports VALRIVIA.Framework

Namespace Entity
    Public Class SheetInputEntity
        Implements ICloneable, IComparable, IComparable(Of SheetInputEntity)

#Region "フィールド"
        Private _window As String
        Private _control As String
        Private _column As String
        Private _row As String
        Private _valueNo As String
        ''' <summary>
        ''' Starts at 0, the value the DefaultValue attribute declares. XmlSerializer therefore does
        ''' not write a 0 limit, and a missing limit reads back as 0.
        ''' </summary>
        Private _limitInputByte As Integer

#End Region 'フィールド


#Region "プロパティ"
        ''' <summary>キー</summary>
        <System.Xml.Serialization.XmlIgnore()> _
        Public ReadOnly Property Key() As String
            Get
                ' Window and control are trimmed and upper-cased with the invariant culture, so "
                ' frmMain " and "FRMMAIN" match. Column, row and value number are used exactly as
                ' given.
                Dim window As String = String.Empty
                If Not String.IsNullOrEmpty(Me.Window) Then window = Me.Window.Trim.ToUpperInvariant
                Dim control As String = String.Empty
                If Not String.IsNullOrEmpty(Me.Control) Then control = Me.Control.Trim.ToUpperInvariant
                Dim column As String = String.Empty
                If Not String.IsNullOrEmpty(Me.Column) Then column = Me.Column
                Dim row As String = String.Empty
                If Not String.IsNullOrEmpty(Me.Row) Then row = Me.Row
                Dim valueNo As String = String.Empty
                If Not String.IsNullOrEmpty(Me.ValueNo) Then valueNo = Me.ValueNo
                ' Nothing or empty parts become empty fields. Example: window "frmMain", control
                ' "grid1", column "2", no row and value "A" give "FRMMAIN.GRID1.2..A".
                Return String.Format("{0}.{1}.{2}.{3}.{4}", window, control, column, row, valueNo)
            End Get
        End Property

        ''' <summary>
        ''' DefaultValue Nothing lets XmlSerializer skip a window left unset. The other address
        ''' parts work the same way.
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

        <System.ComponentModel.DefaultValue(CStr(Nothing))> _
        Public Property ValueNo() As String
            Get
                Return _valueNo
            End Get
            Set(ByVal value As String)
                _valueNo = value
            End Set
        End Property

        <System.ComponentModel.DefaultValue(CInt(0))> _
        Public Property LimitInputByte() As Integer
            Get
                Return _limitInputByte
            End Get
            Set(ByVal value As Integer)
                _limitInputByte = value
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
            ' Every part is Nothing, so Key is "....".
            Me.New(Nothing, Nothing, Nothing, Nothing, Nothing)
        End Sub

        ''' <summary>
        ''' コンストラクタ
        ''' </summary>
        ''' <param name="window">Window名</param>
        ''' <param name="control">Control名</param>
        Public Sub New(ByVal window As String, ByVal control As String)
            ' Column, row and value number stay Nothing, so Key ends in three dots, e.g. "W.C...".
            Me.New(window, control, Nothing, Nothing, Nothing)
        End Sub

        ''' <summary>
        ''' コンストラクタ
        ''' </summary>
        ''' <param name="window">Window名</param>
        ''' <param name="control">Control名</param>
        ''' <param name="column">列名</param>
        ''' <param name="row">行名</param>
        Public Sub New(ByVal window As String, ByVal control As String, ByVal column As String, ByVal row As String)
            Me.New(window, control, column, row, Nothing)
        End Sub

        ''' <summary>
        ''' コンストラクタ
        ''' </summary>
        ''' <param name="window">Window名</param>
        ''' <param name="control">Control名</param>
        ''' <param name="column">列名</param>
        ''' <param name="row">行名</param>
        ''' <param name="valueNo">項目名</param>
        ''' <remarks></remarks>
        Public Sub New(ByVal window As String, ByVal control As String, ByVal column As String, ByVal row As String, ByVal valueNo As String)
            Me._window = window
            Me._control = control
            Me._column = column
            Me._row = row
            Me._valueNo = valueNo
            Me._limitInputByte = 0
        End Sub
#End Region 'コンストラクタ

#Region "IComparable(Of T) Members"

        ''' <summary>
        ''' IComparable(Of T).CompareToの実装
        ''' </summary>
        ''' <param name="obj">比較するオブジェクト</param>
        ''' <returns>０：同じ名前
        ''' ０より小さい：指定されたオブジェクトより前にある。
        ''' ０より大きい：指定されたオブジェクトより後にある。</returns>
        ''' <remarks></remarks>
        Public Function CompareTo(ByVal obj As Object) As Integer Implements IComparable.CompareTo
            ' Nothing fails TypeOf as well, so a null argument gives ArgumentException.
            If Not TypeOf obj Is SheetInputEntity Then
                Throw New ArgumentException("obj")
            End If
            Return Me.CompareTo(CType(obj, SheetInputEntity))
        End Function

        ''' <summary>
        ''' IComparable(Of T).CompareToの実装
        ''' </summary>
        ''' <param name="other">比較するシート入力制限エンティティ</param>
        ''' <returns>０：同じ名前
        ''' ０より小さい：指定されたオブジェクトより前にある。
        ''' ０より大きい：指定されたオブジェクトより後にある。</returns>
        ''' <remarks></remarks>
        Public Function CompareTo(ByVal other As SheetInputEntity) As Integer Implements System.IComparable(Of SheetInputEntity).CompareTo
            If other Is Nothing Then
                Throw New ArgumentNullException("other")
            End If
            ' Compares the two Keys with a culture-sensitive string comparison. LimitInputByte
            ' does not take part, so a search key carrying only an address finds the stored entry.
            Return Me.Key.CompareTo(other.Key)
        End Function

#End Region 'IComparable(Of T) Members

#Region "ICloneable Members"

        ''' <summary>
        ''' オブジェクトのクローンを作成します。
        ''' </summary>
        ''' <returns>SheetInputEntityクラス</returns>
        ''' <remarks></remarks>
        Public Function Clone() As SheetInputEntity
            Return DirectCast(Me.CloneableClone(), SheetInputEntity)
        End Function

        ''' <summary>
        ''' オブジェクトのコピーを作成します。
        ''' </summary>
        ''' <returns>コピーされたオブジェクト</returns>
        ''' <remarks></remarks>
        Public Function CloneableClone() As Object
            ' All fields are strings or an Integer, so copying them gives an independent entity.
            ' Changing the copy's limit leaves this one unchanged.
            Return New SheetInputEntity() With { _
                    .Window = Me._window, .Control = Me._control, _
                    .Column = Me._column, .Row = Me._row, _
                    .ValueNo = Me._valueNo, .LimitInputByte = Me._limitInputByte}
        End Function

        ''' <summary>
        ''' オブジェクトのコピーを作成します。
        ''' </summary>
        ''' <returns>コピーされたオブジェクト</returns>
        ''' <remarks></remarks>
        Private Function ICloneableClone() As Object Implements ICloneable.Clone
            ' Private so that the typed Clone is what callers see. ICloneable callers reach the
            ' same copy.
            Return Me.CloneableClone
        End Function

#End Region 'ICloneable Members


#End Region 'メソッド

    End Class
End Namespace
