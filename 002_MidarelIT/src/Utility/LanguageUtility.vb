' Compares two language identifiers by the part before the first "-" or "_", ignoring case, so
' "en-US" and "EN_GB" match; an argument that fails StringUtils.HasText throws ArgumentException.
Imports VALRIVIA.Framework.Util

Namespace Utility

  Public Module LanguageUtility

    Public Function CompareLanguageCode(ByVal x As String, ByVal y As String) As Boolean
      If Not StringUtils.HasText(x) Then
        Throw New ArgumentException("比較元の言語識別氏が指定されていません。", NameOf(x))
      End If
      If Not StringUtils.HasText(y) Then
        Throw New ArgumentException("比較元の言語識別氏が指定されていません。", NameOf(y))
      End If

      Return String.Equals(ToCompareCode(x), ToCompareCode(y), StringComparison.InvariantCultureIgnoreCase)
    End Function

    Private Function ToCompareCode(ByVal source As String) As String
      Return source.Split(New String() {"-", "_"}, StringSplitOptions.RemoveEmptyEntries)(0)
    End Function

  End Module

End Namespace
