' Holds project data that is saved as XML: a frequency, a customer name, and the file history
' collection.
Option Strict On
Option Explicit On 
Namespace Entity
    ''' <summary>
    ''' プロジェクトエンティティ
    ''' </summary>
    ''' <remarks></remarks>
    Public Class ProjectEntity
        Private _frequency As Integer = 50
        ''' <summary>
        ''' Starts empty rather than Nothing, matching the DefaultValue("") on Customer, so
        ''' XmlSerializer does not write a customer left unchanged.
        ''' </summary>
        Private _customer As String = String.Empty
        Private _historyCollection As HistoryCollection

        ''' <summary>周波数</summary>
        Public Property Frequency() As Integer
            Get
                Return Me._frequency
            End Get
            Set(ByVal value As Integer)
                Me._frequency = value
            End Set
        End Property

        ''' <summary>
        ''' 客先
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        <System.ComponentModel.DefaultValue("")> _
        Public Property Customer() As String
            Get
                Return Me._customer
            End Get
            Set(ByVal value As String)
                Me._customer = value
            End Set
        End Property

        ''' <summary>
        ''' 履歴コレクション
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        <System.Xml.Serialization.XmlArrayItem(GetType(HistoryEntity))> _
        Public ReadOnly Property HistoryCollection() As HistoryCollection
            Get
                ' There is no setter, so XmlSerializer fills the collection created in the
                ' constructor instead of replacing it. Callers always get that one instance.
                Return Me._historyCollection
            End Get
        End Property

        ''' <summary>
        ''' コンストラクタ
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub New()
            ' Created here so that HistoryCollection is not Nothing on a new project.
            Me._historyCollection = New HistoryCollection
        End Sub

    End Class
End Namespace
