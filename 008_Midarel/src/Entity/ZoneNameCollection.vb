' A typed collection of zone name entities. It looks names up by number with a linear scan and
' lists distinct names in the order they first appear.
Option Strict On

Imports VALRIVIA.Framework
Imports VALRIVIA.Framework.Collections

Namespace Entity

	''' <summary>
	''' エリア・テナント・区画名称コレクション
	''' </summary>
	Public Class ZoneNameCollection
		Inherits GenericCollection(Of ZoneNameEntity)

#Region " Constructor "

		Public Sub New()
			MyBase.New()
		End Sub

#End Region

#Region " Methods "

		''' <summary>
		''' エリア・テナント・区画番号に一致する名称エンティティを取得します
		''' </summary>
		''' <param name="no">エリア・テナント・区画番号</param>
		''' <returns>エリア・テナント・区画番号に一致する名称エンティティ、見つからない場合はnull</returns>
		Public Function GetEntity(ByVal no As Integer) As ZoneNameEntity

			' Duplicate numbers are allowed, and the first matching entity is returned.
			For Each entity As ZoneNameEntity In Me

				If entity.No = no Then
					Return entity
				End If

			Next entity

			Return Nothing

		End Function

		''' <summary>
		''' エリア・テナント・区画番号に一致する名称を取得します
		''' </summary>
		''' <param name="no">エリア・テナント・区画番号</param>
		''' <returns>エリア・テナント・区画番号に一致する名称、見つからない場合は空文字列</returns>
		Public Function GetZoneName(ByVal no As Integer) As String

			' An unknown number gives String.Empty. The caller cannot tell this apart from an
			' entity whose Name is empty.
			Dim entity As ZoneNameEntity = Me.GetEntity(no)
			If (entity Is Nothing) Then
				Return String.Empty
			End If

			Return entity.Name

		End Function

		''' <summary>
		''' 全ての名称を重複なしで返します
		''' </summary>
		''' <returns>全てのエリア・テナント・区画名称</returns>
		Public Function GetZoneNames() As String()

			Dim result As New List(Of String)()
			For Each entity As ZoneNameEntity In Me
				' List.Contains compares strings by default equality, which is case-sensitive, and
				' scans the whole list. The first appearance sets the order.
				If result.Contains(entity.Name) = False Then
					result.Add(entity.Name)
				End If
			Next
			Return result.ToArray

		End Function
#End Region

	End Class
End Namespace
