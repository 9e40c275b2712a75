' Keeps truncation group entries and finds one by its group number.
Imports VALRIVIA.Framework.Collections


Namespace Entity

  ''' <summary>
  ''' 数据截取区分对象。
  ''' </summary>
  ''' <remarks></remarks>
  Public Class TruncateCollection
    Inherits GenericCollection(Of TruncateEntity)

#Region " Constructor "

    Public Sub New()
    End Sub

#End Region

#Region "Methods"

    ''' <summary>
    ''' 获取数据截取区分的值。
    ''' </summary>
    ''' <param name="group">数据截取区分。</param>
    ''' <returns>数据截取区分的值。</returns>
    Public Function GetEntity(ByVal group As Integer) As TruncateEntity
      ' A linear scan returns the first entry with a matching Group, so when numbers repeat, later
      ' duplicates are never returned. No match gives Nothing.
      For Each item As TruncateEntity In Me
        If item.Group = group Then
          Return item
        End If
      Next
      Return Nothing
    End Function

#End Region

  End Class

End Namespace
