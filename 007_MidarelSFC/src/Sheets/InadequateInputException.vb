' Defines an exception that reports invalid input at one cell of a SettingSheet. It carries either
' a message ID or a message text, together with the sheet and the cell's column and row. The
' constructors that take integers wrap column and row in a Position and delegate to the
' Position-based ones.
Imports Midarel.SFC.UI.Forms.Control
Imports VALRIVIA.Framework.UI.Forms.Control
Imports GrapeCity.Win.ElTabelleSheet

Namespace Sheets
    Public Class InadequateInputException
        Inherits Exception

#Region " Member Fields "
        ''' <summary>
        ''' Stays -1 when the exception is built from message text.
        ''' </summary>
        Private _messageID As Integer = -1
        Private _sheets As SettingSheet
        ''' <summary>
        ''' Column and row start at -1, but every constructor overwrites them from the position.
        ''' </summary>
        Private _column As Integer = -1
        Private _row As Integer = -1
#End Region

#Region " Propeties "
        Public Overloads ReadOnly Property MessageID() As Integer
            Get
                Return Me._messageID
            End Get
        End Property
        Public ReadOnly Property Sheets() As SettingSheet
            Get
                Return Me._sheets
            End Get
        End Property
        Public ReadOnly Property Column() As Integer
            Get
                Return Me._column
            End Get
        End Property
        Public ReadOnly Property Row() As Integer
            Get
                Return Me._row
            End Get
        End Property
#End Region

#Region " Constructor "
        Public Sub New(ByVal messageID As Integer, ByVal sheets As SettingSheet, ByVal column As Integer, ByVal row As Integer)
            Me.New(messageID, sheets, New Position(column, row))
        End Sub
        Public Sub New(ByVal message As String, ByVal sheets As SettingSheet, ByVal column As Integer, ByVal row As Integer)
            Me.New(message, sheets, New Position(column, row))
        End Sub
        Public Sub New(ByVal messageID As Integer, ByVal sheets As SettingSheet, ByVal position As Position)
            ' The message-ID constructors give Exception an empty message, so MessageID is the
            ' only content for these instances.
            MyBase.new(String.Empty)
            Me._messageID = messageID
            Me._sheets = sheets
            Me._column = position.Column
            Me._row = position.Row
        End Sub
        Public Sub New(ByVal message As String, ByVal sheets As SettingSheet, ByVal position As Position)
            ' The text becomes Exception.Message, while MessageID keeps its -1 default.
            MyBase.new(message)
            Me._sheets = sheets
            Me._column = position.Column
            Me._row = position.Row
        End Sub
#End Region

    End Class
End Namespace
