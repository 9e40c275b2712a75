' Describes one file in the history: its path, the system, server and model it was made for, its
' creation and update times, the folders it was output to, and a destination country. The path is
' both the identity and the sort key, because CompareTo orders entries by FilePath and
' HistoryCollection finds them by binary search on it. The output folder list is created in the
' constructor, and HistoryCollection.AddFolderHistory keeps it newest first.
Option Strict On
Option Explicit On 

Namespace Entity
    ''' <summary>
    ''' ファイル履歴エンティティ
    ''' </summary>
    Public Class HistoryEntity
        Implements IComparable

        Private _FilePath As String
        Private _SystemType As SystemTypes
        Private _ServerType As ServerTypes
        Private _SystemModelNo As Integer
        Private _Created As Date
        Private _Updated As Date
        ''' <summary>
        ''' Folders the file was output to, most recent first. The list starts empty, not Nothing.
        ''' </summary>
        Private _OutputPath As List(Of String)

#Region "プロパティ"

        ''' <summary>ファイルパス</summary>
        Public Property FilePath() As String
            Get
                Return _FilePath
            End Get
            Set(ByVal value As String)
                _FilePath = value
            End Set
        End Property

        ''' <summary>ファイル名</summary>
        Public ReadOnly Property FileName() As String
            Get
                ' Takes the last path segment, e.g. "data\plan.xml" gives "plan.xml". A Nothing
                ' path gives Nothing.
                Return IO.Path.GetFileName(Me._FilePath)
            End Get
        End Property
        ''' <summary>システム種別</summary>
        Public Property SystemType() As SystemTypes
            Get
                Return _SystemType
            End Get
            Set(ByVal value As SystemTypes)
                _SystemType = value
            End Set
        End Property
        ''' <summary>サーバー種別</summary>
        Public Property ServerType() As ServerTypes
            Get
                Return _ServerType
            End Get
            Set(ByVal value As ServerTypes)
                _ServerType = value
            End Set
        End Property
        ''' <summary>モデルNo</summary>
        Public Property SystemModelNo() As Integer
            Get
                Return _SystemModelNo
            End Get
            Set(ByVal value As Integer)
                _SystemModelNo = value
            End Set
        End Property
        ''' <summary>作成日時</summary>
        Public Property Created() As Date
            Get
                Return _Created
            End Get
            Set(ByVal value As Date)
                _Created = value
            End Set
        End Property
        ''' <summary>更新日時</summary>
        Public Property Updated() As Date
            Get
                Return _Updated
            End Get
            Set(ByVal value As Date)
                _Updated = value
            End Set
        End Property
        ''' <summary>生成パス</summary>
        Public Property OutputPath() As List(Of String)
            Get
                Return _OutputPath
            End Get
            Set(ByVal value As List(Of String))
                _OutputPath = value
            End Set
        End Property
        ''' <summary>Destination (a VALRIVIA.Framework.Util.Country name) of the file; the current one when the entry is made.</summary>
        Public Property Country() As String = VALRIVIA.Framework.Util.Country.Current

#End Region

        ''' <summary>
        ''' コンストラクタ
        ''' </summary>
        Public Sub New()
            ' Created here so that AddFolderHistory can call Contains and Insert on any entry
            ' without a Nothing check.
            OutputPath = New List(Of String)
        End Sub

        ''' <summary>
        ''' 比較関数
        ''' </summary>
        Public Function CompareTo(ByVal obj As Object) As Integer Implements System.IComparable.CompareTo
            ' Compares paths with a case-sensitive, culture-aware comparison, and a Nothing path
            ' sorts before any other. obj must be a non-Nothing HistoryEntity: another type fails
            ' the DirectCast, and Nothing fails when FilePath is read.
            Return String.Compare(Me.FilePath, DirectCast(obj, HistoryEntity).FilePath)
        End Function

    End Class
End Namespace
