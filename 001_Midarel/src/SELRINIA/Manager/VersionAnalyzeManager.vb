' Extracts a quoted version value from a response body.
Namespace SELRINIA.Manager

    Public Class VersionAnalyzeManager

        Public Function GetVersionTsc128FromResponse(key As String, response As String) As String
            ' index.htmlから""verstion":"info""を分離し、"info"を返す
            Dim pos As Integer = response.IndexOf(key)
            If pos < 0 Then
                Throw New ApplicationException("バージョン情報が見つからない。")
            End If

            ' Searches after key for the "version" field and returns the next quoted text; e.g.
            ' key "app" in app:{"version":"1.2"} gives 1.2. A missing closing quote throws
            ' ArgumentOutOfRangeException.
            Dim info = response.Substring(pos + key.Length)
            Dim field = """version"""
            pos = info.IndexOf(field)
            If pos < 0 Then
                Throw New ApplicationException("バージョン情報が見つからない。")
            End If

            info = info.Substring(pos + field.Length)
            info = info.Substring(info.IndexOf("""") + 1)
            Return info.Substring(0, info.IndexOf(""""))
        End Function
    End Class

End Namespace
