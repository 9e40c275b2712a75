' Base for managers that load a TemplateCollection through TemplateManager and turn template
' strings into typed values or transformed text. Each Load overload, by default source, by path or
' by system type, replaces Templates, so subclasses must call Load before they read Templates.
' ConvertValue splits a type spec such as "integer,hex" into a type and a condition and then
' parses the text. ManufactureValue applies a named transform forward, or in reverse where it can
' be inverted.
Imports Midarel.Entity
Imports VALRIVIA.Framework.Util

Namespace Manager

    Public MustInherit Class AbstractTemplateManager

#Region " フィールド "

        ''' <summary>
        ''' Nothing until one of the Load overloads runs.
        ''' </summary>
        Private _templates As TemplateCollection

#End Region

#Region " プロパティ "

        Protected ReadOnly Property Templates() As TemplateCollection
            Get
                Return _templates
            End Get
        End Property

#End Region

#Region " パブリックメソッド "

        Public Sub Load()
            ' テンプレートマネージャの生成
            Dim templateManager As New TemplateManager()

            ' テンプレートの読込み
            _templates = templateManager.Load()
        End Sub

        Public Sub Load(ByVal path As String)
            ' テンプレートマネージャの生成
            Dim templateManager As New TemplateManager()

            ' テンプレートファイルの読込み
            _templates = templateManager.Load(path)
        End Sub

        Public Sub Load(ByVal systemType As SystemTypes)
            ' テンプレートマネージャの生成
            Dim templateManager As New TemplateManager()

            ' テンプレートファイルの読込み
            _templates = templateManager.Load(systemType)
        End Sub

#End Region

#Region " プロテクトメソッド "

        ''' <summary>
        ''' A spec of "integer,hex" gives type "integer" and condition "hex", and only the first two
        ''' comma parts are used, so "a,b,c" drops "c". Without a comma the condition stays
        ''' String.Empty.
        ''' </summary>
        Protected Function ConvertValue(ByVal parameter As String, ByVal type As String) As Object
            ' 変数の初期化
            Dim condition As String = String.Empty

            ' 追加条件が存在する場合の処理 // 変換条件を分解する
            If type.IndexOf(","c) >= 0 Then
                Dim parts() As String = type.Split(New Char() {","c})
                type = parts(0)
                condition = parts(1)
            End If

            Return ConvertValue(parameter, type, condition)
        End Function

        Protected Function ConvertValue(ByVal parameter As String, ByVal type As String, ByVal condition As String) As Object
            ' 成形後オブジェクトの初期化
            Dim renewalValue As Object = Nothing

            ' The named types use TryParse, so bad text yields the default instead of throwing:
            ' "abc" as "integer" gives 0, as "boolean" False, and as "datetime" DateTime.MinValue.
            Select Case type.ToLowerInvariant()
                Case "boolean"
                    Dim b As Boolean = False
                    Boolean.TryParse(parameter, b)
                    renewalValue = b

                Case "integer"
                    ' The comparison is case-insensitive, so "HEX" also selects hex parsing;
                    ' condition must not be Nothing.
                    If condition.ToLower.Equals("hex") Then
                        renewalValue = NumberUtils.HexStringToInteger(parameter)
                    Else
                        Dim i As Int32 = 0
                        Int32.TryParse(parameter, i)
                        renewalValue = i
                    End If

                Case "long"
                    Dim l As Int64 = 0
                    Int64.TryParse(parameter, l)
                    renewalValue = l

                Case "single"
                    Dim s As Single = 0
                    Single.TryParse(parameter, s)
                    renewalValue = s

                Case "double"
                    Dim d As Double = 0
                    Double.TryParse(parameter, d)
                    renewalValue = d

                Case "datetime"
                    Dim dt As System.DateTime = DateTime.MinValue
                    DateTime.TryParse(parameter, dt)
                    renewalValue = dt

                Case "string"
                    renewalValue = parameter

                Case Else
                    ' Any other name is treated as a .NET type name, for example "System.Decimal",
                    ' and GetType with True throws for a name it cannot resolve.
                    Dim dataType As System.Type = System.Type.GetType(type, True)
                    renewalValue = Convert.ChangeType(parameter, dataType)
            End Select

            Return renewalValue
        End Function

        ''' <summary>
        ''' The key picks the transform, matched case-insensitively; an unknown key throws
        ''' ArgumentOutOfRangeException. Reverse undoes the arithmetic ones, so "add" with source
        ''' "10" and {"5"} gives "15", and reversed gives "5". The other transforms return source
        ''' unchanged when reversed. Arithmetic uses Double.Parse, which throws on non-numeric text,
        ''' and the Double result becomes a string on assignment.
        ''' </summary>
        Protected Function ManufactureValue(ByVal key As String, ByVal source As String, ByVal subValue As IList(Of String), ByVal reverse As Boolean) As String
            ' 成形後文字の初期化
            Dim renewalValue As String

            ' 成形用途に応じた成形を行う
            Select Case key.ToLower()
                Case "add"
                    If (Not reverse) Then
                        renewalValue = Double.Parse(source) + Double.Parse(subValue(0))
                    Else : renewalValue = Double.Parse(source) - Double.Parse(subValue(0))
                    End If

                Case "sub"
                    If (Not reverse) Then
                        renewalValue = Double.Parse(source) - Double.Parse(subValue(0))
                    Else : renewalValue = Double.Parse(source) + Double.Parse(subValue(0))
                    End If

                Case "mul"
                    If (Not reverse) Then
                        renewalValue = Double.Parse(source) * Double.Parse(subValue(0))
                    Else : renewalValue = Double.Parse(source) / Double.Parse(subValue(0))
                    End If

                Case "div"
                    If (Not reverse) Then
                        renewalValue = Double.Parse(source) / Double.Parse(subValue(0))
                    Else : renewalValue = Double.Parse(source) * Double.Parse(subValue(0))
                    End If

                Case "format"
                    ' Formatting cannot be undone, so reverse returns source unchanged.
                    If (reverse) Then GoTo RESPONSE

                    Dim timeValue As DateTime
                    ' A date-like source that is not a number is formatted with subValue(0) as a
                    ' date pattern. Any other source is inserted as {0} into subValue(0) as a
                    ' composite format.
                    If (Not Double.TryParse(source, Nothing) AndAlso DateTime.TryParse(source, timeValue)) Then
                        timeValue = DateTime.Parse(source)
                        renewalValue = timeValue.ToString(subValue(0))
                    Else
                        renewalValue = String.Format(subValue(0), source)
                    End If

                Case "select"
                    ' 解析用文字が存在しなければ中断
                    Dim i As Int32
                    ' source is an index into subValue, so "1" with {"off","on"} gives "on".
                    ' Empty, non-numeric, negative or too-large indexes return source.
                    If (reverse OrElse _
                        String.IsNullOrEmpty(source) OrElse _
                        (Not Int32.TryParse(source, i)) OrElse _
                        (i < 0) OrElse _
                        (i >= subValue.Count)) Then
                        GoTo RESPONSE
                    End If

                    renewalValue = subValue(i)

                Case "length"
                    ' Truncates to subValue(0) characters, so "abcdef" with {"3"} gives "abc";
                    ' sources of that length or shorter are returned unchanged.
                    If (reverse OrElse _
                        source.Length <= Int32.Parse(subValue(0))) Then
                        GoTo RESPONSE
                    End If

                    renewalValue = source.Substring(0, Int32.Parse(subValue(0)))

                Case "nullable"
                    ' Replaces a value that exactly matches subValue(0) with subValue(1), so
                    ' "NULL" with {"NULL","0"} gives "0". The comparison is case-sensitive.
                    If (reverse OrElse _
                        (Not String.Equals(source, subValue(0)))) Then
                        GoTo RESPONSE
                    End If

                    renewalValue = subValue(1)

                Case Else
                    Throw New ArgumentOutOfRangeException()
            End Select

            Return renewalValue

RESPONSE:   ' ラベル
            ' Reached only by the GoTo jumps, for cases that leave source unchanged.
            Return source
        End Function

        ''' <summary>
        ''' Kept as a wrapper that writes the ManufactureValue result back through the ByRef value.
        ''' </summary>
        <Obsolete("古いメソッドです。ManufactureValue メソッドを使用してください。")> _
        Protected Sub ManufactureParameter(ByVal key As String, ByRef value As String, ByVal subValue As List(Of String), ByVal reverse As Boolean)
            ' 成形後文字の初期化
            Dim renewalValue As String

            ' 成形後の文字を格納
            renewalValue = ManufactureValue(key, value, subValue, reverse)

            ' 値の上書き
            value = renewalValue
        End Sub

#End Region

    End Class

End Namespace
