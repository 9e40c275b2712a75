' Compares language identifiers by their primary subtag only, ignoring case, so "en-US" and
' "EN_gb" match. Empty arguments raise ArgumentException.
Imports VALRIVIA.Framework.Util

Namespace Utility
Public Module LanguageUtility

    ''' <summary>
    ''' 言語識別子を判定します
    ''' </summary>
    ''' <param name="x"></param>
    ''' <param name="y"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function CompareLanguageCode(ByVal x As String, ByVal y As String) As Boolean
        If Not StringUtils.HasText(x) Then Throw New ArgumentException("比較元の言語識別氏が指定されていません。", "x")
        If Not StringUtils.HasText(y) Then Throw New ArgumentException("比較元の言語識別氏が指定されていません。", "y")

        Return String.Equals( _
            ToCompareCode(x), ToCompareCode(y), StringComparison.InvariantCultureIgnoreCase)
    End Function

    ''' <summary>
    ''' 言語識別子を比較対象コードに変換します
    ''' </summary>
    ''' <param name="source">変換対象</param>
    ''' <returns>変換後の識別子</returns>
    ''' <remarks></remarks>
    Private Function ToCompareCode(ByVal source As String) As String
        ' Splits on hyphen or underscore and keeps the first part, e.g. "zh_Hant-TW" gives "zh".
        Return source.Split(New String() {"-", "_"}, StringSplitOptions.RemoveEmptyEntries)(0)
    End Function

End Module
End Namespace
