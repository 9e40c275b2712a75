' Provides string helpers: a check for characters outside an allowed set, a serial-number
' increment, reading and adjusting the run of digits at the end of a string, and splitting a line
' into tokens while honouring quotes. The character check and the increment pass straight through
' to the framework's StringUtils. GetSerialString and AdditionString find the trailing digit run
' the same way. The three SplitData overloads build separator and quote lists and funnel into the
' list-based overload, which does all the scanning.
Imports VALRIVIA.Framework.Util
Namespace Common.Util
    ''' <summary>
    ''' 文字列に関する機能を提供します。
    ''' </summary>
    Public Class StringUtils
        ''' <summary>
        ''' 文字列が全ての半角英数字 + 記号 かチェックする。
        ''' </summary>
        ''' <param name="value">検査する文字列。</param>
        ''' <returns>半角英数字と記号のみを含む場合は false を、文字列にそれ以外を含む場合は true を返します。</returns>
        Public Overloads Shared Function HasExclusionCharacter(ByVal value As String) As Boolean
            ' Supplies the fixed default character set to the two-argument overload.
            Return HasExclusionCharacter("\/:;*?""'&<>|,#", value)
        End Function
        ''' <summary>
        ''' 指定された文字列以外の文字が含まれているかを調べる。
        ''' </summary>
        ''' <param name="exclusionString">文字列に許可される文字の一覧</param>
        ''' <param name="value">検査する文字列。</param>
        ''' <returns>指定された文字列以外の文字が含まれている場合は True。</returns>
        Public Overloads Shared Function HasExclusionCharacter(ByVal exclusionString As String, ByVal value As String) As Boolean
            Return VALRIVIA.Framework.Util.StringUtils.HasExclusionCharacter(exclusionString, value)
        End Function

        ''' <summary>
        ''' 文字列をインクリメントする。
        ''' </summary>
        ''' <param name="value">対象の文字列。</param>
        ''' <returns>インクリメントした文字列。</returns>
        ''' <exclude />
        Public Shared Function IncrementString(ByVal value As String) As String
            Return VALRIVIA.Framework.Util.StringUtils.IncrementString(value)
        End Function
        ''' <summary>
        ''' Walks back from the last character and stops at the first one NumberUtils rejects, so
        ''' only the trailing run of digits is kept. For example, "AB0012" collects "0012", CInt
        ''' gives 12, and padding back to the run's width of 4 returns "0012". Null or empty input
        ''' returns an empty string.
        ''' </summary>
        Public Shared Function GetSerialString(ByVal value As String) As String
            If (String.IsNullOrEmpty(value)) Then Return String.Empty

            Dim serial As String = String.Empty
            For i As Integer = value.Length - 1 To 0 Step -1
                Dim letter As String = value.Substring(i, 1)

                If NumberUtils.IsNumeric(letter) = False Then Exit For

                serial = letter & serial
            Next

            ' When the collected run fails NumberUtils.IsNumeric, the result is an empty string.
            If NumberUtils.IsNumeric(serial) = False Then Return String.Empty

            ' Padding to the run's length restores any leading zeros that CInt dropped. A run
            ' beyond the Integer range makes CInt throw an OverflowException.
            Return CStr(CInt(serial)).PadLeft(serial.Length, "0"c)
        End Function
        ''' <summary>
        ''' Adds to the trailing digit run and keeps its zero padding. For example, "A0099" with add
        ''' 2 splits into "A" and "0099", and 99 + 2 = 101 is padded to "0101", giving "A0101".
        ''' PadLeft never truncates, so "A99" + 1 gives "A100". Null or empty input returns just the
        ''' number.
        ''' </summary>
        Public Shared Function AdditionString(ByVal value As String, ByVal add As Integer) As String
            If (String.IsNullOrEmpty(value)) Then Return add.ToString

            Dim serial As String = String.Empty
            For i As Integer = value.Length - 1 To 0 Step -1
                Dim letter As String = value.Substring(i, 1)

                If NumberUtils.IsNumeric(letter) = False Then Exit For

                serial = letter & serial
            Next

            ' When there is no usable trailing number, add is appended to the whole value, so
            ' "ABC" + 5 gives "ABC5".
            If NumberUtils.IsNumeric(serial) = False Then Return value & CStr(add)

            Return value.Substring(0, value.Length - serial.Length) + CStr(CInt(serial) + add).PadLeft(serial.Length, "0"c)
        End Function


        ''' <summary>
        ''' 指定した文字列をスペース＋カンマでデータ分割する。
        ''' </summary>
        Public Overloads Shared Function SplitData(ByVal line As String) As String()
            ' A space and a comma both split tokens, and a double quote groups text.
            Dim separators As New List(Of String)
            separators.Add(" ")
            separators.Add(",")

            Dim quates As New List(Of String)
            quates.Add("""")

            Return SplitData(line, separators, quates)
        End Function

        ''' <summary>
        ''' 指定した文字列を1文字の区切り文字でデータ分割する。
        ''' 引用文字列内の区切り文字は区切り文字と見なさない。
        ''' </summary>
        ''' <param name="line">分割する文字列</param>
        ''' <param name="separator">区切り文字</param>
        ''' <param name="quate">引用文字</param>
        ''' <returns>分割された文字列配列</returns>
        Public Overloads Shared Function SplitData(ByVal line As String, ByVal separator As String, ByVal quate As String) As String()
            Dim separators As New List(Of String)
            separators.Add(separator)

            Dim quates As New List(Of String)
            quates.Add(quate)

            Return SplitData(line, separators, quates)
        End Function

        ''' <summary>
        ''' 指定した文字列を指定した文字でデータ分割する。
        ''' 引用文字列内の区切り文字は区切り文字と見なさない。
        ''' </summary>
        ''' <param name="line">分割する文字列</param>
        ''' <param name="separators">区切り文字の一覧</param>
        ''' <param name="quates">引用文字の一覧</param>
        Public Overloads Shared Function SplitData(ByVal line As String, ByVal separators As List(Of String), ByVal quates As List(Of String)) As String()
            ' Consumes the line one character at a time. A quote character toggles quoting and is
            ' dropped. A separator outside quotes ends the current token, and runs of separators
            ' never produce empty tokens. For example, a, "b c",d yields "a", "b c" and "d". An
            ' unmatched quote keeps quoting on to the end, so later separators stay inside the
            ' last token.
            Dim values As New List(Of String)
            Dim value As String = String.Empty
            Dim quating As Boolean = False

            Do While (Not String.IsNullOrEmpty(line))
                Dim letter As String = line.Substring(0, 1)

                If (separators.Contains(letter)) Then
                    If (quating = True) Then
                        value &= letter
                    Else
                        If (Not String.IsNullOrEmpty(value)) Then
                            values.Add(value)
                            value = String.Empty
                        End If
                    End If
                ElseIf (quates.Contains(letter)) Then
                    quating = Not quating
                Else
                    value &= letter
                End If

                line = line.Remove(0, 1)
            Loop

            If (Not String.IsNullOrEmpty(value)) Then
                values.Add(value)
            End If

            ' The loop has already consumed line, so this adds its leftover value, which is empty
            ' text or the Nothing that was passed in. The array therefore always has at least one
            ' element, for example when the input holds only separators.
            If (values.Count = 0) Then
                values.Add(line)
            End If

            Return values.ToArray
        End Function
    End Class
End Namespace
