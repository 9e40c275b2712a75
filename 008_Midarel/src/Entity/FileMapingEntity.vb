' Maps files and folders to report settings. SetFileMapping fills the collection by scanning a
' folder and classing each file as monthly or daily from its first letter. GetFileMapping goes the
' other way: it finds the first entry whose Path is the tail of a given path's parent directory
' and whose SearchPattern accepts the file name. Entities order by Path, Name, SearchPattern and
' ReportType, while equality and hashing use all six properties.
Imports System.ComponentModel
Imports VALRIVIA.Framework.Collections
Imports VALRIVIA.Framework
Imports System.IO
Imports System.Text.RegularExpressions

Namespace Entity

  Public Class FileMappingCollection
    Inherits GenericCollection(Of FileMappingEntity)
    Implements ICloneable


    ''' <summary>
    ''' Appends one entry per file directly inside folder, keeping entries already present;
    ''' subfolders are not scanned. Example: "Mar.csv" gives Monthly and "data.csv" gives Daily.
    ''' </summary>
    Public Overloads Sub SetFileMapping(ByVal folder As String)

      Dim dir As New DirectoryInfo(folder)
      Dim files As FileInfo() = dir.GetFiles("*.*")
      For Each file As FileInfo In files

        Dim fm As New FileMappingEntity
        fm.Path = file.FullName
        If String.Equals(Path.GetFileName(fm.Path).Substring(0, 1), "M", StringComparison.InvariantCultureIgnoreCase) Then
          fm.ReportType = ReportType.Monthly
        Else
          fm.ReportType = ReportType.Daily
        End If
        MyBase.Add(fm)
      Next
    End Sub

    ''' <summary>
    ''' Returns the first matching entry in collection order, or Nothing if none matches, so earlier
    ''' entries take priority over later ones.
    ''' </summary>
    Public Function GetFileMapping(ByVal path As String) As FileMappingEntity

      ' A static local keeps its value between calls on this collection instance, caching one
      ' compiled, case-insensitive Regex per distinct pattern so each pattern is built once.
      Static _regexs As New Dictionary(Of String, Regex)
      ' Drops one trailing separator so a folder path splits into parent and last name:
      ' "C:\in\daily\" becomes "C:\in\daily", with directory part "C:\in" and file part "daily".
      If path.EndsWith(IO.Path.DirectorySeparatorChar) Then
        path = path.Substring(0, path.Length - 1)
      End If

      For Each fm As FileMappingEntity In Me
        ' The entry's Path is matched as a case-insensitive suffix of the parent directory, so a
        ' Path of "in" or "\in" both match "C:\in".
        If IO.Path.GetDirectoryName(path).EndsWith(fm.Path, StringComparison.InvariantCultureIgnoreCase) Then
          ' "*" accepts any file name and is tested before any Regex is built, since "*" alone is
          ' not a valid regular expression.
          If String.Equals(fm.SearchPattern, "*") Then
            Return fm
          End If

          Dim r As Regex = Nothing
          If Not _regexs.TryGetValue(fm.SearchPattern, r) Then
            r = New Regex(fm.SearchPattern, RegexOptions.IgnoreCase Or RegexOptions.Compiled)
            _regexs.Add(fm.SearchPattern, r)
          End If
          If r.IsMatch(IO.Path.GetFileName(path)) Then
            Return fm
          End If
        End If
      Next

      Return Nothing
    End Function

    Public Overloads Function Clone() As FileMappingCollection
      Return DirectCast(Me.CloneableClone, FileMappingCollection)
    End Function

    ''' <summary>
    ''' Fills a new collection with each item's Clone result, keeping the source order.
    ''' </summary>
    Private Function CloneableClone() As Object Implements ICloneable.Clone
      Dim retValue As New FileMappingCollection
      Dim item As FileMappingEntity
      For Each item In Me
        retValue.Add(item.Clone)
      Next

      Return retValue
    End Function

  End Class

  Public Class FileMappingEntity
    Inherits AbstractEntity
    Implements IComparable
    Implements IComparable(Of FileMappingEntity)
    Implements IEquatable(Of FileMappingEntity)

    Private _path As String = String.Empty
    Private _name As String = String.Empty
    Private _reportType As ReportType = ReportType.None
    Private _fileOparation As FileOperation = FileOperation.None
    Private _searchPattern As String = String.Empty
    Private _memo As String = String.Empty

    <DefaultValue("")> _
    Public Property Path() As String
      Get
        Return _path
      End Get
      Set(ByVal value As String)
        _path = value
      End Set
    End Property

    <DefaultValue("")> _
    Public Property Name() As String
      Get
        Return _name
      End Get
      Set(ByVal value As String)
        _name = value
      End Set
    End Property

    <DefaultValue(0)> _
    Public Property ReportType() As ReportType
      Get
        Return _reportType
      End Get
      Set(ByVal value As ReportType)
        _reportType = value
      End Set
    End Property

    <DefaultValue(0)> _
    Public Property FileOperation() As FileOperation
      Get
        Return _fileOparation
      End Get
      Set(ByVal value As FileOperation)
        _fileOparation = value
      End Set
    End Property

    <ComponentModel.DefaultValue("")> _
    Public Property SearchPattern() As String
      Get
        Return _searchPattern
      End Get
      Set(ByVal value As String)
        _searchPattern = value
      End Set
    End Property

    <DefaultValue("")> _
    Public Property Memo() As String
      Get
        Return _memo
      End Get
      Set(ByVal value As String)
        _memo = value
      End Set
    End Property

    Public Overloads Function Clone() As FileMappingEntity
      Return DirectCast(Me.ShallowClone, FileMappingEntity)

    End Function

    ''' <summary>
    ''' Any argument that is not a FileMappingEntity, Nothing included, raises ArgumentException.
    ''' </summary>
    Public Overloads Function CompareTo(ByVal obj As Object) As Integer Implements System.IComparable.CompareTo
      If Not TypeOf obj Is FileMappingEntity Then
        Throw New ArgumentException("obj")
      End If

      Return Me.CompareTo(CType(obj, FileMappingEntity))
    End Function

    Public Overloads Function CompareTo(ByVal other As FileMappingEntity) As Integer Implements System.IComparable(Of FileMappingEntity).CompareTo
      If other Is Nothing Then
        Throw New ArgumentNullException("other")
      End If

      ' Orders by Path, then Name, then SearchPattern, then ReportType, using culture-aware
      ' String.CompareTo; FileOperation and Memo are ignored, so two entries can compare as 0 yet
      ' not be Equal.
      Dim retInt As Integer = Me.Path.CompareTo(other.Path)
      If retInt <> 0 Then
        Return retInt
      End If

      retInt = Me.Name.CompareTo(other.Name)
      If retInt <> 0 Then
        Return retInt
      End If

      retInt = Me.SearchPattern.CompareTo(other.SearchPattern)
      If retInt <> 0 Then
        Return retInt
      End If

      Return Me.ReportType.CompareTo(other.ReportType)
    End Function

    Public Overrides Function Equals(ByVal obj As Object) As Boolean
      If Not TypeOf obj Is FileMappingEntity Then
        Return False
      End If

      Return Me.Equals(CType(obj, FileMappingEntity))
    End Function

    Public Overloads Function Equals(ByVal other As FileMappingEntity) As Boolean Implements System.IEquatable(Of FileMappingEntity).Equals
      If other Is Nothing Then
        Return False
      End If
      ' Uses And rather than AndAlso, so every property is compared even after a mismatch.
      Return Me.Path.Equals(other.Path) _
             And Me.Name.Equals(other.Name) _
             And Me.ReportType.Equals(other.ReportType) _
             And Me.FileOperation.Equals(other.FileOperation) _
             And Me.SearchPattern.Equals(other.SearchPattern) _
             And Me.Memo.Equals(other.Memo)
    End Function

    Public Overrides Function GetHashCode() As Integer
      ' XOR over the same six properties that Equals compares, so equal entities get equal hashes.
      Return Me.Path.GetHashCode _
             Xor Me.Name.GetHashCode _
             Xor Me.ReportType.GetHashCode _
             Xor Me.FileOperation.GetHashCode _
             Xor Me.SearchPattern.GetHashCode _
             Xor Me.Memo.GetHashCode
    End Function

    ''' <summary>
    ''' A Nothing left side equals only Nothing; a Nothing right side reaches Equals, which returns
    ''' False.
    ''' </summary>
    Public Shared Operator =(ByVal x As FileMappingEntity, ByVal y As FileMappingEntity) As Boolean
      If Object.ReferenceEquals(x, Nothing) Then
        Return Object.ReferenceEquals(y, Nothing)
      Else
        Return x.Equals(y)
      End If

    End Operator

    Public Shared Operator <>(ByVal x As FileMappingEntity, ByVal y As FileMappingEntity) As Boolean
      Return Not (x = y)
    End Operator
  End Class
End Namespace
