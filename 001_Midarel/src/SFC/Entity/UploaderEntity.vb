' One uploader entry keyed by SystemType, ServerType and Update. It holds a list of ProcessEntity
' items, which GetProcess searches by ProcessTypes, returning the first match or Nothing.
Imports Midarel.Entity
Imports Midarel.SFC.Manager

Namespace SFC.Entity

	Public Class UploaderEntity

		Public Sub New()
			' SystemType starts at -1 rather than the enum's 0, so UploaderCollection.GetUploader
			' finds an untouched entry only when asked for -1. Update starts at 0.
			_systemType = -1
			_serverType = ServerTypes.None
			_process = New Generic.List(Of ProcessEntity)
		End Sub

		Private _systemType As SystemTypes
		Private _serverType As ServerTypes
		Private _process As Generic.List(Of ProcessEntity)
		Private _Update As Integer

		Public Property SystemType() As SystemTypes
			Get
				Return _systemType
			End Get
			Set(ByVal value As SystemTypes)
				_systemType = value
			End Set
		End Property

		Public Property ServerType As ServerTypes
			Get
				Return _serverType
			End Get
			Set(ByVal value As ServerTypes)
				_serverType = value
			End Set
		End Property

		Public Property Update() As Integer
			Get
				Return _Update
			End Get
			Set(ByVal value As Integer)
				_Update = value
			End Set
		End Property

		Public Property Process() As Generic.List(Of ProcessEntity)
			Get
				Return _process
			End Get
			Set(ByVal value As Generic.List(Of ProcessEntity))
				_process = value
			End Set
		End Property
        
		''' <summary>
		''' Enumerates Process directly, so setting Process to Nothing makes this throw.
		''' </summary>
		Public Function GetProcess(ByVal processType As ProcessTypes) As ProcessEntity
            For Each process As ProcessEntity In Me.Process
                If process.ProcessType = processType Then
                    Return process
                End If
            Next
            Return Nothing
        End Function

    End Class

End Namespace
