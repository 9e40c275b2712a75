' Record of one history event: when it happened, its EventType, its system and server type, a name
' and a parameter string. Entries sort by time through CompareTo, and Clone returns the base
' ShallowClone result cast back to this type; UploadHistoryCollection uses that when copying
' itself. The three-argument constructor stamps the current local time, and the parameterless one
' leaves every field at its default.
Imports VALRIVIA

Namespace SFC.Entity

    Public Class UploadHistoryEntity
        Inherits Framework.AbstractEntity
        Implements System.IComparable(Of UploadHistoryEntity)

#Region " Member Variables "
        Private _date As Date
        Private _eventType As EventType
        Private _systemType As SystemTypes
		Private _serverType As ServerTypes
		Private _name As String
        Private _parameter As String
#End Region

#Region " Properties "

        Public Property [Date]() As Date
            Get
                Return _date
            End Get
            Set(ByVal value As Date)
                _date = value
            End Set
        End Property

        Public Property EventType() As EventType
            Get
                Return _eventType
            End Get
            Set(ByVal value As EventType)
                _eventType = value
            End Set
        End Property

        Public Property SystemType() As SystemTypes
            Get
                Return _systemType
            End Get
            Set(ByVal value As SystemTypes)
                _systemType = value
            End Set
		End Property

		''' <summary>
		''' DefaultValue is metadata only and does not set _serverType. Neither constructor assigns
		''' it either, so a new entry holds the enum's default until ServerType is set.
		''' </summary>
		<ComponentModel.DefaultValue(GetType(ServerTypes), "None")> _
		Public Property ServerType() As ServerTypes
			Get
				Return _serverType
			End Get
			Set(ByVal value As ServerTypes)
				_serverType = value
			End Set
		End Property

		Public Property Name() As String
			Get
				Return _name
			End Get
			Set(ByVal value As String)
				_name = value
			End Set
		End Property

        Public Property Parameter() As String
            Get
                Return _parameter
            End Get
            Set(ByVal value As String)
                _parameter = value
            End Set
        End Property

#End Region

#Region " Methods "

        Public Overloads Function Clone() As UploadHistoryEntity
            Return CType(MyBase.ShallowClone, UploadHistoryEntity)
        End Function

        ''' <summary>
        ''' Only Date is compared, so two entries with the same timestamp compare as 0 whatever
        ''' their other fields hold. Passing Nothing throws NullReferenceException.
        ''' </summary>
        Public Function CompareTo(ByVal other As UploadHistoryEntity) As Integer Implements System.IComparable(Of UploadHistoryEntity).CompareTo
			Return Me.Date.CompareTo(other.Date)
		End Function

		Public Sub New()
		End Sub

		Public Sub New(ByVal eventType As EventType, ByVal systemType As SystemTypes, ByVal name As String)
			_date = DateTime.Now
			_eventType = eventType
			_systemType = systemType
			_name = name
		End Sub

#End Region

	End Class

End Namespace
