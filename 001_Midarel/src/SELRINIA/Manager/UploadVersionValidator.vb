' Checks that a client version string agrees with the versions recorded on a ServerEntity,
' throwing VersionMismatchException at the first disagreement. The public entry points differ in
' which server fields they check (the main Version alone when singleOnly, otherwise also the UI,
' Web and EM versions) and in whether the client string holds several ';'-separated candidates.
' All of them end in one of the two private ValidateVersionString overloads, which compare either
' the leading dot-separated part or the first targetPosition parts, and an empty version on either
' side counts as a match.
Imports Midarel.Common.Trace
Imports Midarel.Entity

Namespace SELRINIA.Manager

    Public Module UploadVersionValidator

        ''' <summary>
        ''' サーバーとクライアントのVersionが一致するか検証する。
        ''' </summary>
        ''' <param name="server">アップロード後のバージョン</param>
        ''' <param name="clientVersion">アップロードするソフトウェアのバージョン</param>
        ''' <param name="singleOnly">パラメータに指定された一つのバージョンを検証する場合はTrue</param>
        Public Sub Validate(server As ServerEntity, clientVersion As String,
                            Optional singleOnly As Boolean = False)
            If server Is Nothing Then
                Throw New ArgumentNullException("server")
            End If

            ' Checks run in this order and stop at the first mismatch, so a wrong main version is
            ' reported even if the others also differ.
            ValidateVersionString(server.Version, clientVersion)

            ' アップロードがVer.**のみの機種の場合
            If singleOnly Then
                Return
            End If

            ValidateVersionString(server.UIVersion, clientVersion)
            ValidateVersionString(server.WebVersion, clientVersion)
            ValidateVersionString(server.EMVersion, clientVersion)
        End Sub

        ''' <summary>
        ''' サーバーとクライアントのVersionが一致するか検証する。
        ''' </summary>
        ''' <param name="server">アップロード後のバージョン</param>
        ''' <param name="clientVersion">アップロードするソフトウェアのバージョン</param>
        ''' <param name="targetPosition">指定の位置までのVersionを一致するかチェックする</param>
        '''  <param name="singleOnly">パラメータに指定された一つのバージョンを検証する場合はTrue</param>
        Public Sub Validate(server As ServerEntity, clientVersion As String,
                            targetPosition As Integer, Optional singleOnly As Boolean = False)
            If server Is Nothing Then
                Throw New ArgumentNullException("server")
            End If

            ValidateVersionString(server.Version, clientVersion, targetPosition)

            ' アップロードがVer.**のみの機種の場合
            If singleOnly Then
                Return
            End If

            ValidateVersionString(server.UIVersion, clientVersion, targetPosition)
            ValidateVersionString(server.WebVersion, clientVersion, targetPosition)
            ValidateVersionString(server.EMVersion, clientVersion, targetPosition)
        End Sub


        Public Sub ValidateMultiVersion(server As ServerEntity, clientVersion As String,
                            Optional singleOnly As Boolean = False)

            ' Tries each candidate against server.Version only; the first whose leading part
            ' matches is also checked against the UI, Web and EM versions, and a mismatch there
            ' propagates rather than moving on to the next candidate. An empty clientVersion
            ' yields one empty candidate, which passes.
            If server Is Nothing Then
                Throw New ArgumentNullException("server")
            End If

            ' 複数のバージョンをチェック
            For Each version As String In clientVersion.Split(";"c)
                Try
                    ValidateVersionString(server.Version, version)
                Catch ex As VersionMismatchException
                    Continue For
                End Try

                If singleOnly Then
                    Return
                End If

                ValidateVersionString(server.UIVersion, version)
                ValidateVersionString(server.WebVersion, version)
                ValidateVersionString(server.EMVersion, version)
                Exit Sub
            Next

            Throw New VersionMismatchException(server.Version, clientVersion)
        End Sub

        ''' <summary>
        ''' サーバーとクライアントのVersionが一致するか検証する。
        ''' </summary>
        ''' <param name="server">アップロード後のバージョン</param>
        ''' <param name="clientRomVersion">アップロードするソフトのバージョン</param>
        ''' <param name="clientWebVersion">アップロードするWebバージョン</param>
        Public Sub ValidateRomAndWeb(server As ServerEntity, clientRomVersion As String, clientWebVersion As String)
            If server Is Nothing Then
                Throw New ArgumentNullException("server")
            End If

            ' 複数のバージョンをチェック
            Dim versions = clientRomVersion.Split(New String() {";"}, StringSplitOptions.RemoveEmptyEntries)
            Dim webVersions = clientWebVersion.Split(New String() {";"}, StringSplitOptions.RemoveEmptyEntries)

            ' Each list passes if its client string is empty or any entry's leading part matches
            ' the server field; e.g. server.Version "5.2" with "4.0;5.1" passes on the second
            ' entry. A string of separators only, such as ";", is non-empty but has no entries, so
            ' it fails.
            Dim validate = String.IsNullOrEmpty(clientRomVersion)
            For Each version As String In versions
                Try
                    ValidateVersionString(server.Version, version)
                    validate = True
                Catch ex As VersionMismatchException
                    Continue For
                End Try
                Exit For
            Next
            If validate = False Then
                Throw New VersionMismatchException(server.Version, clientRomVersion)
            End If

            ' The web list is checked against server.WebVersion only after the ROM list has
            ' passed.
            validate = String.IsNullOrEmpty(clientWebVersion)
            For Each version As String In webVersions
                Try
                    ValidateVersionString(server.WebVersion, version)
                    validate = True
                Catch ex As VersionMismatchException
                    Continue For
                End Try
                Exit For
            Next
            If validate = False Then
                Throw New VersionMismatchException(server.WebVersion, clientWebVersion)
            End If
        End Sub


        ''' <summary>
        ''' サーバーとクライアントのVersionが一致するか検証する。
        ''' </summary>
        ''' <param name="serverVersion">アップロード後のバージョン</param>
        ''' <param name="clientVersion">アップロードするソフトウェアのバージョン</param>
        Private Sub ValidateVersionString(serverVersion As String, clientVersion As String)
            ' Compares only the text before the first dot, case-sensitively: "1.2.3" and "1.9"
            ' match, "10.0" and "1.0" do not.
            If String.IsNullOrEmpty(serverVersion) OrElse
               String.IsNullOrEmpty(clientVersion) Then
                Return
            End If

            Dim serverValues() As String = serverVersion.Split("."c)
            Dim clientValues() As String = clientVersion.Split("."c)

            If String.Equals(serverValues(0), clientValues(0)) = False Then
                Throw New VersionMismatchException(serverVersion, clientVersion)
            End If
        End Sub


        ''' <summary>
        ''' サーバーとクライアントのVersionが一致するか検証する。
        ''' </summary>
        ''' <param name="serverVersion">アップロード後のバージョン</param>
        ''' <param name="clientVersion">アップロードするソフトウェアのバージョン</param>
        ''' <param name="targetPosition">指定の位置までのVersionを一致するかチェックする</param>
        Private Sub ValidateVersionString(serverVersion As String, clientVersion As String, targetPosition As Integer)
            ' Compares the first targetPosition dot-separated parts ignoring case: "1.2.3" against
            ' "1.2.4" passes for position 2 and fails for 3. A position of 0 or less checks
            ' nothing, and a version with fewer parts than the position throws
            ' IndexOutOfRangeException, which callers catching only VersionMismatchException do
            ' not handle.
            If String.IsNullOrEmpty(serverVersion) OrElse
               String.IsNullOrEmpty(clientVersion) Then
                Return
            End If

            Dim serverValues() As String = serverVersion.Split("."c)
            Dim clientValues() As String = clientVersion.Split("."c)

            For i As Integer = 0 To targetPosition - 1
                If String.Equals(serverValues(i), clientValues(i), StringComparison.OrdinalIgnoreCase) = False Then
                    Throw New VersionMismatchException(serverVersion, clientVersion)
                End If
            Next
        End Sub
    End Module

End Namespace
