' Read-only record of nine settings parsed from a string array, plus one writable Value slot. The
' constructor maps positions 0 to 8 straight onto the nine read-only properties in declaration
' order, from FileName to GetDataPosition, and converts the separator and the two integer
' positions. Value is the only settable member and the constructor does not fill it, so it stays
' Nothing until a caller assigns it.
Imports VALRIVIA

Namespace SFC.Entity

    Public Class AacParameter
        Inherits Framework.AbstractEntity

#Region " Member Variables "

        Private _fileName As String
        Private _searchString As String
        Private _separator As Char
        Private _changeIndex As Integer
        Private _changeString As String
        Private _encodeType As String
        Private _getDatafileName As String
        Private _getDataSearchString As String
        Private _getDataPosition As Integer
        Private _value As String

#End Region

#Region " Properties "

        Public ReadOnly Property FileName() As String
            Get
                Return _fileName
            End Get
        End Property

        Public ReadOnly Property SearchString() As String
            Get
                Return _searchString
            End Get
        End Property

        Public ReadOnly Property Separator() As Char
            Get
                Return _separator
            End Get
        End Property

        Public ReadOnly Property ChangeIndex() As Integer
            Get
                Return _changeIndex
            End Get
        End Property

        Public ReadOnly Property ChangeString() As String
            Get
                Return _changeString
            End Get
        End Property

        Public ReadOnly Property EncodeType() As String
            Get
                Return _encodeType
            End Get
        End Property

        Public ReadOnly Property GetDatafileName() As String
            Get
                Return _getDatafileName
            End Get
        End Property

        Public ReadOnly Property GetDataSearchString() As String
            Get
                Return _getDataSearchString
            End Get
        End Property

        Public ReadOnly Property GetDataPosition() As Integer
            Get
                Return _getDataPosition
            End Get
        End Property

        Public Property Value() As String
            Get
                Return _value
            End Get
            Set(ByVal value As String)
                _value = value
            End Set
        End Property

#End Region

#Region " Constructor "

        Public Sub New(ByVal parameter() As String)
            ' Arrays shorter than 9 are rejected with an ArgumentException that names parameter,
            ' and elements past index 8 are ignored. A Nothing array fails before this point with
            ' a NullReferenceException on Length.
            If parameter.Length < 9 Then
                Throw New ArgumentException("parameter の要素が不足しています。", "parameter")
            End If
            _fileName = parameter(0)
            _searchString = parameter(1)
            ' Convert.ToChar needs a string of exactly one character: "," gives a comma, "" or
            ' "ab" throws FormatException, and Nothing throws ArgumentNullException.
            _separator = Convert.ToChar(parameter(2))
            ' Convert.ToInt32 turns "3" into 3 and Nothing into 0, but throws FormatException on
            ' non-numeric text such as "x". Index 8 for GetDataPosition behaves the same way.
            _changeIndex = Convert.ToInt32(parameter(3))
            _changeString = parameter(4)
            _encodeType = parameter(5)
            _getDatafileName = parameter(6)
            _getDataSearchString = parameter(7)
            _getDataPosition = Convert.ToInt32(parameter(8))
        End Sub

#End Region

    End Class

End Namespace
