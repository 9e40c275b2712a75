' Fills a Settings object with default contact entries and level names read from plain-text files
' in the application folder, and checks whether the current level names still equal those
' defaults. GetParameter reads each file into one flat list, and list position i maps onto level
' item i or contact slot i. SettingUtility.IsTouchScreenCT decides which file is used: the
' GroupNameTsc file keyed by display language, or the GroupName file keyed by code-file language.
' SetDefine fills only empty names, while SetZoneName with update set to True overwrites existing
' ones.
Imports System.IO
Imports VALRIVIA.Framework.Serialization
Imports VALRIVIA.Framework.Util
Imports Midarel.SFC.Utility

Namespace Manager
    Public Class DefineManager
        Private _encoding As System.Text.Encoding = System.Text.Encoding.GetEncoding("utf-8")
        ''' <summary>
        ''' GetParameter skips any line of a define file that begins with this text.
        ''' </summary>
        Private _commentKeyword As String = ";"
        ''' <summary>
        ''' Splits each non-comment line into several values; the values from all lines are appended
        ''' in file order.
        ''' </summary>
        Private _separator As Char = ","c

        Public Property Encoding As System.Text.Encoding
            Get
                Return _encoding
            End Get
            Set(value As System.Text.Encoding)
                _encoding = value
            End Set
        End Property

        Public Property CommentKeyword As String
            Get
                Return _commentKeyword
            End Get
            Set(value As String)
                _commentKeyword = value
            End Set
        End Property

        Public Property Separator As Char
            Get
                Return _separator
            End Get
            Set(value As [Char])
                _separator = value
            End Set
        End Property

        ''' <summary>
        ''' Contacts are filled first, then level names; neither step replaces names already
        ''' present, because the group-name overloads used here pass update as False.
        ''' </summary>
        Public Sub SetDefine(settings As Midarel.Entity.Settings)
            SetContact(settings)
            If SettingUtility.IsTouchScreenCT(settings) Then
                SetGroupNameTscTypeCT(settings)
            Else
                SetGroupName(settings)
            End If
        End Sub

        Public Sub SetZoneName(settings As Midarel.Entity.Settings, update As Boolean)
            If SettingUtility.IsTouchScreenCT(settings) Then
                SetGroupNameTscTypeCT(settings, update)
            Else
                SetGroupName(settings, update)
            End If
        End Sub

        Private Sub SetContact(settings As Midarel.Entity.Settings)
            ' A single non-empty contact means contacts are already set, so the file defaults are
            ' applied only when every slot is empty.
            For Each s In settings.SystemSetting.Contacts
                If Not String.IsNullOrEmpty(s) Then Exit Sub
            Next

            Dim filePath As String = String.Format("{0}\{1}", AppUtils.GetAppPath(), AppUtils.GetAppSetting("Contact"))
            Dim contacts = GetParameter(filePath)
            ' Only the overlap is copied: with 3 contact slots and 5 values in the file, slots 0
            ' to 2 get the first three values, and a missing file changes nothing.
            For i = 0 To Math.Min(settings.SystemSetting.Contacts.Length, contacts.Length) - 1
                settings.SystemSetting.Contacts(i) = contacts(i)
            Next
        End Sub

        Private Sub SetGroupName(settings As Midarel.Entity.Settings)
            SetGroupName(settings, False)
        End Sub

        Private Sub SetGroupName(settings As Midarel.Entity.Settings, update As Boolean)
            ' The GroupName setting is used as a format string whose {0} receives the upper-cased
            ' code-file language, so each language has its own names file.
            Dim fileName As String = String.Format(AppUtils.GetAppSetting("GroupName"), settings.SystemSetting.CodeFileLanguage.ToUpperInvariant())
            Dim filePath As String = String.Format("{0}\{1}", AppUtils.GetAppPath(), fileName)
            Dim GroupNames As String() = GetParameter(filePath)
            For i = 0 To Math.Min(settings.LevelSetting.Levels.Length, GroupNames.Length) - 1
                Dim levelEntity As Midarel.Entity.LevelEntity = settings.LevelSetting.Items(i)
                ' Without update only empty names are filled, so names the user entered are kept;
                ' with update every level in range takes the file value.
                If update OrElse String.IsNullOrEmpty(levelEntity.Name) Then
                    levelEntity.Name = GroupNames(i)
                End If
            Next
        End Sub

        Private Sub SetGroupNameTscTypeCT(settings As Midarel.Entity.Settings)
            SetGroupNameTscTypeCT(settings, False)
        End Sub

        Private Sub SetGroupNameTscTypeCT(settings As Midarel.Entity.Settings, update As Boolean)
            ' Works like SetGroupName, except that the file name comes from the GroupNameTsc
            ' setting and the display language.
            Dim fileName As String = String.Format(AppUtils.GetAppSetting("GroupNameTsc"), settings.SystemSetting.DisplayLanguage.ToUpperInvariant())
            Dim filePath As String = String.Format("{0}\{1}", AppUtils.GetAppPath(), fileName)
            Dim GroupNames As String() = GetParameter(filePath)
            For i = 0 To Math.Min(settings.LevelSetting.Levels.Length, GroupNames.Length) - 1
                Dim levelEntity As Midarel.Entity.LevelEntity = settings.LevelSetting.Items(i)
                If update OrElse String.IsNullOrEmpty(levelEntity.Name) Then
                    levelEntity.Name = GroupNames(i)
                End If
            Next
        End Sub

        ''' <summary>
        ''' Returns an empty array when the file does not exist, so callers then loop zero times.
        ''' </summary>
        Private Function GetParameter(filePath As String) As String()
            Dim GroupNames As New List(Of String)()
            If IO.File.Exists(filePath) Then
                Using sr As New StreamReader(filePath, _encoding)
                    While Not sr.EndOfStream
                        Dim s As String = sr.ReadLine()
                        ' Blank lines are skipped as well; a line such as A,,B still gives three
                        ' values, the middle one empty, so later positions stay aligned.
                        If s.StartsWith(CommentKeyword) OrElse String.IsNullOrEmpty(s) Then
                            Continue While
                        End If
                        GroupNames.AddRange(s.Split(Separator))
                    End While
                End Using
            End If
            Return GroupNames.ToArray()
        End Function

        ''' <summary>
        ''' Returns False at the first level whose name differs from the default at the same
        ''' position; levels past the shorter list are not compared, so a missing file gives True.
        ''' </summary>
        Public Function CheckZoneName(settings As Midarel.Entity.Settings) As Boolean
            If SettingUtility.IsTouchScreenCT(settings) Then
                Return CheckZoneNameTscTypeCT(settings)
            End If

            Dim fileName As String = String.Format(AppUtils.GetAppSetting("GroupName"), settings.SystemSetting.CodeFileLanguage.ToUpperInvariant())
            Dim filePath As String = String.Format("{0}\{1}", AppUtils.GetAppPath(), fileName)
            Dim GroupNames As String() = GetParameter(filePath)
            For i = 0 To Math.Min(settings.LevelSetting.Levels.Length, GroupNames.Length) - 1
                Dim levelEntity As Midarel.Entity.LevelEntity = settings.LevelSetting.Items(i)
                If levelEntity.Name <> GroupNames(i) Then Return False
            Next
            Return True
        End Function

        Private Function CheckZoneNameTscTypeCT(settings As Midarel.Entity.Settings) As Boolean
            Dim fileName As String = String.Format(AppUtils.GetAppSetting("GroupNameTsc"), settings.SystemSetting.DisplayLanguage.ToUpperInvariant())
            Dim filePath As String = String.Format("{0}\{1}", AppUtils.GetAppPath(), fileName)
            Dim GroupNames As String() = GetParameter(filePath)
            For i = 0 To Math.Min(settings.LevelSetting.Levels.Length, GroupNames.Length) - 1
                Dim levelEntity As Midarel.Entity.LevelEntity = settings.LevelSetting.Items(i)
                If levelEntity.Name <> GroupNames(i) Then Return False
            Next
            Return True
        End Function

    End Class
End Namespace
