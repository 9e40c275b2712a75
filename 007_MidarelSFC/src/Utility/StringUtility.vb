' Shared helpers that check and normalise text typed into settings, mostly dotted network
' addresses. Address text has two forms: CheckAddressString turns dotted text into a 12-character
' fixed-width form without dots, and FixGridAddressValue turns either form back into dotted text.
' FixAddressString strips leading zeros, and the numeric address checks use it before they parse
' octets. CheckValidDefaultGateway runs the IP address and subnet mask checks before comparing
' network prefixes, and GetSubnetMaskLength expects a contiguous mask. The generic GetMatchEnum
' wraps the Type-based one to map a name to an enum value without regard to case.
Option Explicit On
Option Strict On
Option Infer Off

Imports System.Text.RegularExpressions

Namespace Utility
Public Class StringUtility

    ''' <summary>
    ''' 改行文字とみなす文字列。
    ''' </summary>
    Private Shared CheckNewLineString As String = "\n"

    ''' <summary>
    ''' アドレス値で利用する区切り文字。
    ''' </summary>
    Private Shared AddressSplitChar As Char = "."c

    ''' <summary>
    ''' 文字列に半角・全角スペース、確認を除外する文字列が含まれるかを調査する。
    ''' </summary>
    ''' <param name="exclusionString">確認を除外する文字</param>
    ''' <param name="value">確認する文字列</param>
    ''' <param name="system">システム種別</param>
    ''' <returns>文字列</returns>
    ''' <remarks></remarks>
    Public Shared Function HasExclusionCharacter(exclusionString As String, value As String, system As SystemTypes) As Boolean
        Select Case system
            ' CheckNewLineString holds a backslash followed by n, because VB string literals have
            ' no escape sequences, so this also rejects the typed two-character text "\n" and not
            ' only real line breaks.
            Case SystemTypes.Bacnet, SystemTypes.BACnetGW, SystemTypes.BACnetIcont, SystemTypes.BACnetAAC
                '半角・全角スペース、改行コードor改行コード（"\n"）および確認を除外する文字列が含まれていたら
                Return Midarel.Common.Util.StringUtils.HasExclusionCharacter(exclusionString, value) OrElse value.Contains(CheckNewLineString)
            Case SystemTypes.Common, SystemTypes.TouchScreen, SystemTypes.Compliant, SystemTypes.WebBased
                '半角・全角スペース、改行コード、タブ、フィード、水平タブ、改行、リターン、
                '垂直タブ、割り当てられていない文字および確認を除外する文字列が含まれていたら
                If Midarel.Common.Util.StringUtils.HasExclusionCharacter(exclusionString, value) Then
                    Return True
                End If

                ' Code points 0 through &H1F are the C0 control characters, so tab (9), line feed
                ' (10) and carriage return (13) all count here; the loop stops at 31.
                For i As Integer = 0 To &H1F
                    If value.Contains(Char.ConvertFromUtf32(i)) Then
                        Return True
                    End If
                Next
                Return False
            ' Every SystemTypes value not named in the two cases above gets only the shared space
            ' and exclusion check.
            Case Else
                '半角・全角スペースおよび確認を除外する文字列が含まれていたら
                Return Midarel.Common.Util.StringUtils.HasExclusionCharacter(exclusionString, value)
        End Select
    End Function

    ''' <summary>
    ''' インクリメントされた文字列をデクリメントする
    ''' </summary>
    ''' <param name="value">インクリメントされた文字列</param>
    ''' <returns>デクリメントされた文字列</returns>
    ''' <remarks></remarks>
    Public Shared Function DecrementString(value As String) As String
        ' Null or empty input has no number to decrement, so the fixed fallback "0" is returned.
        If String.IsNullOrEmpty(value) Then
            Return "0"
        End If

        '末尾から数字を取得
        Dim numericString As String = [String].Empty
        ' Scans from the right and stops at the first character that NumberUtils.IsNumeric
        ' rejects, so only the trailing run is collected: "AB12" gives "12", while "A1B" stops at
        ' once and gives an empty run.
        For i As Integer = value.Length - 1 To 0 Step -1
            Dim item As String = value.Substring(i, 1)
            If Not VALRIVIA.Framework.Util.NumberUtils.IsNumeric(item) Then
                Exit For
            End If
            numericString = item + numericString
        Next

        '取得した数字が数値と解釈できない場合、IDが最大なので文字列の末尾に"0"を追加して返す
        If Not VALRIVIA.Framework.Util.NumberUtils.IsNumeric(numericString) Then
            ' An empty run ends here, so "A1B" becomes "A1B0".
            Return value + "0"
        End If

        '最下位桁を1デクリメントした新しい数字を作成
        Dim numbers As New List(Of Integer)()
        ' Digits are stored least significant first (index 0 is the units digit) by inserting at
        ' the front, and each value is the character code minus the code of '0'.
        For Each item As Char In numericString.ToCharArray()
            Dim number As Integer = Convert.ToByte(item) - Convert.ToByte("0"c)
            numbers.Insert(0, number)
        Next

        ' Borrow loop: only the units digit is decremented directly. A digit that drops below zero
        ' wraps by adding 10 and takes 1 from the next digit, and isDecrement stops that next
        ' digit from being decremented a second time. The loop ends at the first digit that stays
        ' non-negative. Trace "A10": digits [0,1]; 0 becomes 9 and 1 becomes 0, so the result is
        ' "A09" and the digit count is kept.
        Dim isDecrement As Boolean = False
        For i As Integer = 0 To numbers.Count - 1 Step 1
            Dim val As Integer = numbers(i)
            If Not isDecrement Then
                val -= 1
            End If
            '0未満の値になるなら10を足す
            If val < 0 Then
                numbers(i) = 10 + val
                If numbers.Count > i + 1 Then
                    numbers(i + 1) -= 1
                    isDecrement = True
                Else
                    ' When the highest digit would need to borrow and no higher digit is left, it
                    ' is set to 0, so "A0" stays "A0" instead of going negative.
                    numbers(i) = 0
                End If
            Else
                numbers(i) = val
                Exit For
            End If
        Next

        ' Restores most-significant-first order; leading zeros are kept, so the rebuilt run has
        ' the same width as the original.
        numbers.Reverse()
        Dim decrementedNumericString As [String] = [String].Empty
        For i As Integer = 0 To numbers.Count - 1 Step 1
            decrementedNumericString += numbers(i).ToString()
        Next

        '文字列の末尾にデクリメントされた数値を追加して返す
        Return value.Substring(0, value.Length - numericString.Length) + decrementedNumericString
    End Function

    ''' <summary>
    ''' アドレスの形式かどうかを調べる。
    ''' </summary>
    ''' <param name="address">確認する文字列</param>
    ''' <returns>アドレス形式ならばNOTHING以外を、それ以外ならばNOTHING</returns>
    ''' <remarks></remarks>
    Public Shared Function CheckAddressString(address As String) As String
        '必ず1,2,3桁表示に
        Dim regex As New Regex("(?<A>\d{0,3})\.(?<B>\d{0,3})\.(?<C>\d{0,3})\.(?<D>\d{0,3})")
        ' The pattern is not anchored, so it finds the first dotted quad anywhere in the text, and
        ' \d{0,3} lets a group be empty, so "..." matches with four empty groups.
        Dim match As Match = regex.Match(address)
        If match.Success Then
            Return match.Result("${A}").PadRight(3, " "c) + match.Result("${B}").PadRight(3, " "c) + _
                match.Result("${C}").PadRight(3, " "c) + match.Result("${D}").PadRight(3, " "c)
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' アドレスの記述を修正して返す。
    ''' </summary>
    ''' <param name="address">アドレス文字列</param>
    ''' <returns>修正したアドレス文字列</returns>
    ''' <remarks></remarks>
    Public Shared Function FixAddressString(address As String) As String
        ' Unlike CheckAddressString, every group needs at least one digit; the pattern is still
        ' unanchored, so only the first matching quad is kept and any text around it is dropped.
        Dim regex As New Regex("(?<A>\d{1,3})\.(?<B>\d{1,3})\.(?<C>\d{1,3})\.(?<D>\d{1,3})")
        Dim match As Match = regex.Match(address)
        If match.Success Then
            Return [String].Format("{0}.{1}.{2}.{3}", _
                                   Convert.ToInt32(match.Result("${A}").PadRight(3, " "c)), _
                                   Convert.ToInt32(match.Result("${B}").PadRight(3, " "c)), _
                                   Convert.ToInt32(match.Result("${C}").PadRight(3, " "c)), _
                                   Convert.ToInt32(match.Result("${D}").PadRight(3, " "c)))
        Else
            ' Text without a dotted quad comes back unchanged, so a caller that parses the parts
            ' afterwards can still get pieces that are not numbers.
            Return address
        End If
    End Function

    ''' <summary>
    ''' Builds a dotted address from a grid cell's address text: either the raw text of the mask
    ''' nnn.nnn.nnn.nnn (four groups of three characters, blanks for missing digits, as
    ''' CheckAddressString gives it) or text with dots. Each group keeps its digits as a number; text
    ''' with no digit at all gives String.Empty. An empty group stays empty (the address is then
    ''' invalid), except in a subnet mask (isSubnetMask), where it counts as 0.
    ''' </summary>
    Public Shared Function FixGridAddressValue(value As String, Optional isSubnetMask As Boolean = False) As String
        If String.IsNullOrEmpty(value) OrElse Not value.Any(Function(c) Char.IsDigit(c)) Then Return String.Empty
        Dim groups As String()
        ' Dotted text is split as it is, so the group count follows the dots: "10.1.2" gives three
        ' groups.
        If value.Contains(".") Then
            groups = value.Split("."c)
        Else
            Dim text As String = value.PadRight(12)
            groups = Enumerable.Range(0, 4).Select(Function(i) text.Substring(i * 3, 3)).ToArray()
        End If
        Return String.Join(".", groups.Select(Function(g)
                                                  ' Non-digits inside a group are removed before the
                                                  ' conversion, and the conversion also drops leading
                                                  ' zeros: " 07" gives "7".
                                                  Dim digits As String = New String(g.Where(Function(c) Char.IsDigit(c)).ToArray())
                                                  If digits.Length = 0 Then Return If(isSubnetMask, "0", String.Empty)
                                                  Return Convert.ToInt32(digits).ToString()
                                              End Function))
    End Function

    ''' <summary>
    ''' True when the device object name holds only half-width (printable ASCII) characters;
    ''' Nothing and an empty name pass.
    ''' </summary>
    Public Shared Function ValidateDeviceObjectNameSettingCharacter(value As String) As Boolean
        If String.IsNullOrEmpty(value) Then Return True
        ' The allowed range runs from space (&H20) to tilde (&H7E), so tabs, line breaks, DEL and
        ' any full-width or kana character fail.
        Return value.All(Function(c) c >= " "c AndAlso c <= "~"c)
    End Function

    ''' <summary>
    ''' プライベートアドレスか判断する
    ''' </summary>
    ''' <param name="address">IPアドレス</param>
    ''' <returns>判定結果</returns>
    ''' <remarks></remarks>
    Public Shared Function CheckPrivateSegmentAddress(address As String) As Boolean
        '必ず1,2,3桁表示に
        Dim regex As New Regex("192\.168\.0{1,3}\.(?<A>\d{0,3})")
        Return regex.Match(address).Success
    End Function

    ''' <summary>
    ''' 入力されたIPアドレスが有効かどうかを調べる
    ''' </summary>
    ''' <param name="address">IPアドレス</param>
    ''' <returns>判定結果</returns>
    ''' <remarks></remarks>
    Public Shared Function CheckValidIpAddress(address As String) As Boolean
        Dim value As String = address

        ' TryParse only checks that the text is an address, and takes short forms such as
        ' "10.1" too, so four parts are required; the range rule below is applied separately.
        If System.Net.IPAddress.TryParse(value, Nothing) = False OrElse value.Split(AddressSplitChar).Length <> 4 Then
            Return False
        End If
        '1.0.0.1 ～ 223.255.255.254
        Dim minimum As Integer() = New Integer() {1, 0, 0, 1}
        Dim maximum As Integer() = New Integer() {223, 255, 255, 254}

        ' The parts are normalised by FixAddressString before CInt, and the four-part check above
        ' gives exactly one entry per bound.
        Dim addressValue As String() = FixAddressString(address).Split(AddressSplitChar)
        For i As Integer = 0 To addressValue.Length - 1
            Dim s As Integer = CInt(addressValue(i))
            If s > maximum(i) OrElse s < minimum(i) Then
                Return False
            End If
        Next
        Return True
    End Function

    ''' <summary>
    ''' 入力されたサブネットマスクが有効かどうかを調べる
    ''' </summary>
    ''' <param name="subnetMask">サブネットマスク</param>
    ''' <returns>判定結果</returns>
    ''' <remarks></remarks>
    Public Shared Function CheckValidSubnetMask(subnetMask As String) As Boolean
        Dim value As String = subnetMask

        If System.Net.IPAddress.TryParse(value, Nothing) = False OrElse value.Split(AddressSplitChar).Length <> 4 Then
            Return False
        End If
        ' FixAddressString removes leading zeros first, so the text comparisons with "255" and "0"
        ' below see octets in a single form.
        Dim subnetMaskValue As String() = FixAddressString(subnetMask).Split(AddressSplitChar)
        For i As Integer = 0 To subnetMaskValue.Length - 1
            ' Each octet must read as ones then zeros in 8 bits. 192 (11000000) and 0 pass; 160
            ' (10100000) leaves "1" after the trims and fails. After an octet other than 255 only
            ' 0 may follow, so 255.0.255.0 fails.
            If Not [String].IsNullOrEmpty(VALRIVIA.Framework.Util.NumberUtils.IntegerToBinString(Convert.ToInt32(subnetMaskValue(i))).PadLeft(8, "0"c).TrimStart("1"c).TrimStart("0"c)) OrElse
                (i > 0 AndAlso subnetMaskValue(i - 1) <> "255" AndAlso subnetMaskValue(i) <> "0") Then
                Return False
            End If
        Next
        Return True
    End Function

    ''' <summary>
    ''' 入力されたデフォルトルーターが有効かどうかを調べる
    ''' </summary>
    ''' <param name="address">IPアドレス</param>
    ''' <param name="subnetMask">サブネットマスク</param>
    ''' <param name="gateway">デフォルトゲートウェイ</param>
    ''' <returns>判定結果</returns>
    ''' <remarks></remarks>
    Public Shared Function CheckValidDefaultGateway(address As String, subnetMask As String, gateway As String) As Boolean
        Dim value As String = gateway

        ' The gateway only has to parse as a four-part address, but the address and the mask must
        ' pass their own full checks, so a bad address or mask makes every gateway invalid.
        If System.Net.IPAddress.TryParse(value, Nothing) = False OrElse value.Split(AddressSplitChar).Length <> 4 OrElse
            CheckValidIpAddress(address) = False OrElse
            CheckValidSubnetMask(subnetMask) = False Then

            Return False
        End If

        Dim ipAddressBinary As String = [String].Empty
        Dim IpAddressValue As String() = FixAddressString(address).Split(AddressSplitChar)
        For i As Integer = 0 To IpAddressValue.Length - 1
            ' Each octet becomes 8 binary digits (PadLeft keeps leading zeros), so each string has
            ' 32 characters and the bit positions line up for the prefix comparison.
            ipAddressBinary += VALRIVIA.Framework.Util.NumberUtils.IntegerToBinString(Convert.ToInt32(IpAddressValue(i))).PadLeft(8, "0"c)
        Next

        Dim subnetMaskBinary As String = [String].Empty
        Dim SubnetMaskValue As String() = FixAddressString(subnetMask).Split(AddressSplitChar)
        For i As Integer = 0 To SubnetMaskValue.Length - 1
            subnetMaskBinary += VALRIVIA.Framework.Util.NumberUtils.IntegerToBinString(Convert.ToInt32(SubnetMaskValue(i))).PadLeft(8, "0"c)
        Next

        Dim GatewayBinary As String = [String].Empty
        Dim GatewayValue As String() = FixAddressString(gateway).Split(AddressSplitChar)
        For i As Integer = 0 To GatewayValue.Length - 1
            GatewayBinary += VALRIVIA.Framework.Util.NumberUtils.IntegerToBinString(Convert.ToInt32(GatewayValue(i))).PadLeft(8, "0"c)
        Next

        subnetMaskBinary = subnetMaskBinary.TrimEnd("0"c)
        If ipAddressBinary.Substring(0, subnetMaskBinary.Length) <> GatewayBinary.Substring(0, subnetMaskBinary.Length) Then
            '上位桁にIPアドレスとデフォルトゲートウェイが一致しない場合、NG
            Return False
        Else
            Return True
        End If

    End Function

    ''' <summary>
    ''' サプネットマスクの長さを取得する
    ''' </summary>
    ''' <param name="subnetMask">サプネットマスク</param>
    ''' <returns>サブネットマスクの長さ</returns>
    ''' <remarks></remarks>
    Public Shared Function GetSubnetMaskLength(subnetMask As String) As Integer
        Dim subnetMaskValue As String() = StringUtility.FixAddressString(subnetMask).Split(AddressSplitChar)
        Dim subnetMaskLength As Integer = 0
        Dim find As Boolean = False
        For Each value As String In subnetMaskValue
            Dim binary As String = VALRIVIA.Framework.Util.NumberUtils.IntegerToBinString(Convert.ToInt32(value)).PadLeft(8, "0"c)
            For i As Integer = 0 To binary.Length - 1
                If binary.Substring(i, 1).Equals("0", StringComparison.Ordinal) Then
                    find = True
                    Exit For
                Else
                    subnetMaskLength += 1
                End If
            Next
            If find Then
                Exit For
            End If
        Next

        Return subnetMaskLength
    End Function

    ''' <summary>
    ''' 対象となる列挙体文字列と一致した列挙値を返す。
    ''' </summary>
    ''' <param name="targetName">対象となる列挙体文字列</param>
    ''' <param name="targetTypes">対象となる列挙型</param>
    ''' <returns>一致する列挙値</returns>
    ''' <remarks></remarks>
    Public Shared Function GetMatchEnum(targetName As String, targetTypes As Type) As Object
        ' Names are compared without regard to case, using the invariant culture, so "firealarm"
        ' returns ControlSheetTypes.FireAlarm, boxed as that enum type. Nothing comes back when no
        ' name matches, and a Nothing targetName throws at the Equals call.
        For Each status As Integer In [Enum].GetValues(targetTypes)
            If targetName.Equals([Enum].GetName(targetTypes, status), StringComparison.InvariantCultureIgnoreCase) Then
                Return [Enum].ToObject(targetTypes, status)
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' 対象となる列挙体文字列と一致した列挙値を返す。
    ''' </summary>
    ''' <param name="targetName">対象となる列挙体文字列</param>
    ''' <param name="throwException">true : 一致しない場合に例外をスローする</param>
    ''' <returns>一致する列挙値</returns>
    ''' <remarks></remarks>
    Public Shared Function GetMatchEnum(Of T As {Structure})(targetName As String, Optional throwException As Boolean = True) As T

        Dim retval As Object = GetMatchEnum(targetName, GetType(T))
        ' With throwException False, a missing name returns Nothing, which for a value type is the
        ' member with value 0. That is ControlSheetTypes.None, but for DemandIndoorTypes it is
        ' DemandStop and not None (-1), so this result looks the same as a real match on a
        ' zero-valued member.
        If Not throwException AndAlso retval Is Nothing Then
            Return Nothing
        ElseIf retval Is Nothing Then
            ' T is only constrained to Structure; if T is not an enum, Enum.GetValues throws
            ' ArgumentException before this point.
            Throw New ArgumentException(String.Format("{0} is not a member of {1}.", targetName, GetType(T).Name), "targetName")
        Else
            Return CType(GetMatchEnum(targetName, GetType(T)), T)
        End If
    End Function

End Class
End Namespace
