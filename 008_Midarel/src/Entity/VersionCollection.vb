' Maps a system type and version string to a version entry, treating each entry's Pattern as a
' regular expression. The list is filled through its read-only property, as XmlSerializer does.
Imports System.Xml.Serialization
Imports System.Text.RegularExpressions

Namespace Entity

  Public Class VersionCollection

#Region "Items"

    Private _items As New List(Of VersionEntity)()
    ''' <summary>
    ''' Version List。
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <XmlArrayItem(GetType(VersionEntity))>
    Public ReadOnly Property Items() As List(Of VersionEntity)
      Get
        Return _items
      End Get
    End Property

#End Region

#Region "Methods"

    ''' <summary>
    ''' Get the version path according to system version.
    ''' </summary>
    ''' <param name="systemVersion">System Version.</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetEntity(ByVal systemType As SystemTypes, ByVal systemVersion As String) As VersionEntity
      For Each item As VersionEntity In Me.Items
        If systemType = item.SystemType Then
          ' A new compiled, case-insensitive Regex is built for each candidate on every call. A
          ' Pattern with invalid syntax makes the constructor throw ArgumentException.
          Dim pattern As New Regex(item.Pattern, RegexOptions.IgnoreCase Or RegexOptions.Compiled)

          ' Succeeds if the pattern occurs anywhere in the version string, unless the pattern
          ' anchors itself. The first match in list order wins.
          If pattern.Match(systemVersion).Success Then
            Return item
          End If
        End If
      Next

      Return Nothing
    End Function

#End Region

  End Class

End Namespace
