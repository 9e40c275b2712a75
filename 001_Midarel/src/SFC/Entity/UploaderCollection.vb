' ArrayList specialised for UploaderEntity, whose typed overloads of the common list members
' simply forward to the base list. GetUploader looks up an entry by its three keys. The Item
' getter casts with CType, so an element of another type placed through the inherited untyped
' members fails with InvalidCastException when read.
Namespace SFC.Entity

	Public Class UploaderCollection
		Inherits ArrayList

		Default Public Overloads Property Item(ByVal index As Integer) As UploaderEntity
			Get
				Return CType(MyBase.Item(index), UploaderEntity)
			End Get
			Set(ByVal Value As UploaderEntity)
				MyBase.Item(index) = Value
			End Set
		End Property

		Public Overloads Function Add(ByVal value As UploaderEntity) As Integer
			Return MyBase.Add(value)
		End Function

		Public Overloads Function Contains(ByVal value As UploaderEntity) As Boolean
			Return MyBase.Contains(value)
		End Function

		Public Overloads Sub CopyTo(ByVal array() As UploaderEntity, ByVal index As Integer)
			MyBase.CopyTo(array, index)
		End Sub

		Public Overloads Function IndexOf(ByVal value As UploaderEntity) As Integer
			Return MyBase.IndexOf(value)
		End Function

		Public Overloads Sub Insert(ByVal index As Integer, ByVal value As UploaderEntity)
			MyBase.Insert(index, value)
		End Sub

		Public Overloads Sub Remove(ByVal value As UploaderEntity)
			MyBase.Remove(value)
		End Sub

		''' <summary>
		''' Linear scan returning the first entry whose SystemType, ServerType and Update all equal
		''' the arguments. With duplicates the earliest entry wins, and no match gives Nothing.
		''' </summary>
		Public Function GetUploader(ByVal systemType As SystemTypes, ByVal serverType As ServerTypes, ByVal update As Integer) As UploaderEntity
            For Each u As UploaderEntity In Me
                If u.SystemType = systemType AndAlso u.ServerType = serverType AndAlso u.Update = update Then
                    Return u
                End If
            Next
            Return Nothing
        End Function

    End Class

End Namespace
