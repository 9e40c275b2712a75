' Reads "key:value" version manifests from streams into dictionaries whose keys depend on the
' product family, then compares or validates those versions. Each Get...Version method seeds a
' dictionary with empty values for its component keys and hands it to GetVersionBase, which fills
' in values from matching lines. CompareTargetVersion compares dotted versions segment by segment,
' while CompareRomVersion, CompareWebVersion and CanUpgrade read a whole version as one Decimal.
' ValidateMajorVersion and the VersionValidator module throw ApplicationException when the leading
' parts of server and package versions differ.
Imports System.IO
Imports System.Text.RegularExpressions
Imports VALRIVIA.Framework.Util
Imports Midarel.Entity
Imports Midarel.IT.Utility

Namespace Manager

  Public Class UpgradeManager

#Region "フィールド"

    ''' <summary>
    ''' Each key serves twice: as the case-insensitive line prefix GetVersionBase looks for, and as
    ''' the dictionary key under which the value is returned.
    ''' </summary>
    Private ReadOnly RomKey As String = "ROM"
    Private ReadOnly WebKey As String = "WEB"

    Private ReadOnly BACnetAacKey As String = "BACnetAAC"         '@@@<2016/07/20> Add
    Private ReadOnly MmsGwKey As String = "mmsGW"                 '@@@<2016/07/20> Add
    Private ReadOnly BACnetLibKey As String = "BACnetLib"         '@@@<2016/07/20> Add
    Private ReadOnly BACnetConfigBuilder As String = "ConfigBuilder"         '@@@<2016/07/20> Add
    Private ReadOnly BACnetMACS As String = "MACS"              '@@@<2016/07/20> Add
    Private ReadOnly BACnetSystemManager As String = "SystemManager"          '@@@<2016/07/20> Add

    Private ReadOnly AMTC_ServiceKey As String = "AMTC_Service"    '@@@<2016/09/13> Add
    Private ReadOnly AMTC_UIKey As String = "AMTC_UI"              '@@@<2016/09/13> Add
    Private ReadOnly AMTC_WebBaseKey As String = "AMTC_WebBase"      '@@@<2016/09/13> Add
    Private ReadOnly AMTC_EnergyMonitorKey As String = "AMTC_EnergyMonitor"           '@@@<2016/09/13> Add

    '@@@<2016/09/28> Add Sta
    Private ReadOnly ChillerSIRM As String = "SIRM"
    ''' <summary>
    ''' Same text as BACnetMACS, and ChillerSystemManager equals BACnetSystemManager, so the chiller
    ''' and BACnet dictionaries use identical keys for these components.
    ''' </summary>
    Private ReadOnly ChillerMACS As String = "MACS"
    Private ReadOnly ChillerSystemManager As String = "SystemManager"
    '@@@<2016/09/28> Add End


#End Region

#Region "プロパティ"

    '@@@<2016/07/20> Add Sta
    Public ReadOnly Property GetBACnetAacKey As String
      Get
        Return BACnetAacKey
      End Get
    End Property
    ''' <summary>
    ''' Like the other Get... members, returns a key name so callers can index a dictionary returned
    ''' by the matching Get...Version method.
    ''' </summary>
    Public ReadOnly Property GetMmsGwKey As String
      Get
        Return MmsGwKey
      End Get
    End Property
    Public ReadOnly Property GetBACnetLibKey As String
      Get
        Return BACnetLibKey
      End Get
    End Property
    Public ReadOnly Property GetBACnetConfigBuilder As String
      Get
        Return BACnetConfigBuilder
      End Get
    End Property
    Public ReadOnly Property GetBACnetMACS As String
      Get
        Return BACnetMACS
      End Get
    End Property
    Public ReadOnly Property GetBACnetSystemManager As String
      Get
        Return BACnetSystemManager
      End Get
    End Property
    '@@@<2016/07/20> Add End

    Public Function GetRomKey() As String
      Return RomKey
    End Function

    Public Function GetWebKey() As String
      Return WebKey
    End Function

    '@@@<2016/09/09> Add Sta
    Public ReadOnly Property GetAmtcServiceKey As String
      Get
        Return AMTC_ServiceKey
      End Get
    End Property
    Public ReadOnly Property GetAmtcUiKey As String
      Get
        Return AMTC_UIKey
      End Get
    End Property
    Public ReadOnly Property GetAmtcWebBaseKey As String
      Get
        Return AMTC_WebBaseKey
      End Get
    End Property
    Public ReadOnly Property GetAmtcEnergyMonitorKey As String
      Get
        Return AMTC_EnergyMonitorKey
      End Get
    End Property
    '@@@<2016/09/09> Add End

    '@@@<2016/09/28> Add Sta
    Public ReadOnly Property GetChillerSIRM As String
      Get
        Return ChillerSIRM
      End Get
    End Property
    Public ReadOnly Property GetChillerMACS As String
      Get
        Return ChillerMACS
      End Get
    End Property
    Public ReadOnly Property GetChillerSystemManager As String
      Get
        Return ChillerSystemManager
      End Get
    End Property
    '@@@<2016/09/28> Add End

#End Region

#Region "メソッド"

    Public Function GetVersion(ByVal stream As Stream) As Dictionary(Of String, String)
      ' ROM and WEB are the keys CompareRomVersion and CompareWebVersion later look up in
      ' dictionaries of this shape.
      Dim collection As New Dictionary(Of String, String)() From { _
        {RomKey, ""}, _
        {WebKey, ""} _
      }
      Return GetVersionBase(stream, collection)
    End Function

    '@@@<2016/07/19> Add Sta
    Public Function GetBacVersion(ByVal serverType As ServerTypes, ByVal stream As Stream) As Dictionary(Of String, String)
      Dim collection As New Dictionary(Of String, String)

      ' The key set depends on the server type: BacnetWebview reads five components, TE5000 the
      ' same minus ConfigBuilder, and any other type reads BACnetAAC, mmsGW and BACnetLib.
      If serverType = ServerTypes.BacnetWebview Then
        collection.Add(BACnetAacKey, "")
        collection.Add(BACnetLibKey, "")
        collection.Add(BACnetConfigBuilder, "")
        collection.Add(BACnetMACS, "")
        collection.Add(BACnetSystemManager, "")
        '@@@20161013 Add Sta
      ElseIf serverType = ServerTypes.TE5000 Then
        collection.Add(BACnetAacKey, "")
        collection.Add(BACnetLibKey, "")
        collection.Add(BACnetMACS, "")
        collection.Add(BACnetSystemManager, "")
        '@@@20161013 Add End
      Else
        collection.Add(BACnetAacKey, "")
        collection.Add(MmsGwKey, "")
        collection.Add(BACnetLibKey, "")
      End If

      Return GetVersionBase(stream, collection)
    End Function
    '@@@<2016/07/19> Add End

    '@@@<2016/09/09> Add Sta
    Public Function GetTscCtVersion(ByVal stream As Stream) As Dictionary(Of String, String)
      Dim collection As New Dictionary(Of String, String)() From { _
        {AMTC_ServiceKey, ""}, _
        {AMTC_UIKey, ""}, _
        {AMTC_WebBaseKey, ""}, _
        {AMTC_EnergyMonitorKey, ""} _
      }
      Return GetVersionBase(stream, collection)
    End Function
    '@@@<2016/09/09> Add End

    '@@@<2016/09/28> Add Sta
    Public Function GetChillerVersion(ByVal stream As Stream) As Dictionary(Of String, String)
      Dim collection As New Dictionary(Of String, String)() From { _
        {ChillerSIRM, ""}, _
        {ChillerMACS, ""}, _
        {ChillerSystemManager, ""} _
      }
      Return GetVersionBase(stream, collection)
    End Function
    '@@@<2016/09/28> Add End

    Private Function GetVersionBase(ByVal stream As Stream, ByVal collection As Dictionary(Of String, String)) As Dictionary(Of String, String)
      ' Fills the caller's dictionary in place and returns that same instance. Only keys already
      ' present are searched for, and a key with no matching line keeps its empty value, so an
      ' empty stream returns every key as "".
      If stream Is Nothing Then
        Throw New ArgumentNullException(NameOf(stream))
      End If

      ' Disposing the reader also closes the stream passed in, so callers cannot read it again
      ' afterwards.
      Using sr As StreamReader = New StreamReader(stream)
        Do Until sr.EndOfStream
          Dim line As String = sr.ReadLine().Trim()

          If Not String.IsNullOrEmpty(line) Then
            ' Iterating a copy of the keys lets the loop write values without enumerating the
            ' dictionary it is changing.
            For Each key As String In New List(Of String)(collection.Keys)
              ' Matching is by prefix, so one line can set every key it starts with, and a later
              ' matching line overwrites an earlier one.
              If line.StartsWith(key, StringComparison.InvariantCultureIgnoreCase) AndAlso line.IndexOf(":"c) > -1 Then
                ' Only the text between the first and second colon is kept, untrimmed: "ROM:
                ' 1.2:x" stores " 1.2". CompareTargetVersion and ValidateMajorVersion trim the
                ' value before use.
                collection(key) = line.Split(":"c)(1)
              End If
            Next
          End If
        Loop
      End Using

      Return collection
    End Function

    ''' <summary>
    ''' Both dictionaries must hold the key, else ArgumentException whose message is the parameter
    ''' name. Only the sign of the result matters: negative when source is lower, positive when
    ''' higher, zero when equal. The string branches may return magnitudes other than 1.
    ''' </summary>
    Public Function CompareTargetVersion(ByVal key As String, ByVal source As IDictionary, ByVal destination As IDictionary) As Integer
      If source Is Nothing Then
        Throw New ArgumentNullException(NameOf(source))
      End If
      If Not source.Contains(key) Then
        Throw New ArgumentException(NameOf(source))
      End If
      If destination Is Nothing Then
        Throw New ArgumentNullException(NameOf(destination))
      End If
      If Not destination.Contains(key) Then
        Throw New ArgumentException(NameOf(destination))
      End If

      Dim sver As String = source(key).ToString().Trim()
      Dim dver As String = destination(key).ToString().Trim()

      ' 比較できないなら文字列として比較して返す
      If String.IsNullOrEmpty(sver) OrElse String.IsNullOrEmpty(dver) Then
        ' An empty version sorts below any non-empty one: "" against "1.0" gives a negative
        ' result.
        Return String.Compare(sver, dver, StringComparison.OrdinalIgnoreCase)
      End If

      Dim sVersions As String() = sver.Split("."c)
      Dim dVersions As String() = dver.Split("."c)
      ' Runs over the longer segment list. Example: "1.2" against "1.10" has two segments, and the
      ' second compares 2 with 10, so the result is negative.
      Dim loops As Integer = If(sVersions.Length > dVersions.Length, sVersions.Length, dVersions.Length) - 1

      For i As Integer = 0 To loops Step 1
        ' A segment missing from the shorter version becomes String.Empty rather than 0.
        Dim s As String = If(sVersions.Length > i, sVersions(i), String.Empty)
        Dim d As String = If(dVersions.Length > i, dVersions(i), String.Empty)
        Dim ret As Integer = 0
        If NumberUtils.IsNumeric(s) AndAlso NumberUtils.IsNumeric(d) Then
          ' Numeric segments compare as integers, so "10" ranks above "9" even though it sorts
          ' first as text.
          ret = Convert.ToInt32(s).CompareTo(Convert.ToInt32(d))
        ElseIf String.IsNullOrEmpty(s) OrElse String.IsNullOrEmpty(d) Then
          ret = String.Compare(s, d, StringComparison.OrdinalIgnoreCase)
        Else
          ' Mixed segments compare their digits as a number first, then their letters: "10a" beats
          ' "9b", "3a" is below "3b". A segment without digits counts as 0: "beta" is below "rc".
          Dim rgNumOnly As New Regex("[^0-9]")
          Dim rgStrOnly As New Regex("[0-9]")

          ' Digits are gathered from every position in the segment, so "1a2" counts as 12. The
          ' leading "0" keeps the conversion from seeing an empty string.
          ret = Convert.ToInt64("0" & rgNumOnly.Replace(s, String.Empty)).CompareTo(Convert.ToInt64("0" & rgNumOnly.Replace(d, String.Empty)))
          If ret = 0 Then
            ' Letters compare under current-culture, case-sensitive rules, unlike the ordinal
            ' ignore-case comparisons above.
            ret = String.Compare(rgStrOnly.Replace(s, String.Empty), rgStrOnly.Replace(d, String.Empty))
          End If
        End If
        ' The first unequal segment decides the result; later segments are never examined.
        If ret <> 0 Then
          Return ret
        End If
      Next

      ' Reached only when every segment, including the padded ones, compared equal.
      Return 0
    End Function

    ''' <summary>
    ''' Reads the ROM value as one Decimal, so "1.5" ranks above "1.10", the opposite of
    ''' CompareTargetVersion's segment order.
    ''' </summary>
    Public Function CompareRomVersion(ByVal source As IDictionary, ByVal destination As IDictionary) As Integer
      Return CompareVersion(RomKey, source, destination)
    End Function

    Public Function CompareWebVersion(ByVal source As IDictionary, ByVal destination As IDictionary) As Integer
      Return CompareVersion(WebKey, source, destination)
    End Function

    ''' <summary>
    ''' Same argument checks as CompareTargetVersion, followed by a single numeric comparison
    ''' through ParseVersion.
    ''' </summary>
    Private Function CompareVersion(ByVal key As String, ByVal source As IDictionary, ByVal destination As IDictionary) As Integer
      If source Is Nothing Then
        Throw New ArgumentNullException(NameOf(source))
      End If
      If Not source.Contains(key) Then
        Throw New ArgumentException(NameOf(source))
      End If
      If destination Is Nothing Then
        Throw New ArgumentNullException(NameOf(destination))
      End If
      If Not destination.Contains(key) Then
        Throw New ArgumentException(NameOf(destination))
      End If

      Dim sver As Decimal = ParseVersion(source(key).ToString())
      Dim dver As Decimal = ParseVersion(destination(key).ToString())

      Return Decimal.Compare(sver, dver)
    End Function

    Private Function ParseVersion(ByVal value As String) As Decimal
      Dim ret As New Decimal(-1, -1, -1, True, &H0)
      ' Invariant culture with Float style reads "." as the decimal separator on any machine. A
      ' dotted triple such as "1.2.3" is not a valid number.
      Decimal.TryParse(value, Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, ret)
      Return ret
    End Function

    ''' <summary>
    ''' True only when both versions share the same integer part: "3.2" and "3.9" give True, while
    ''' "3.9" and "4.0" give False. Null or empty input gives False before any parsing.
    ''' </summary>
    Public Function CanUpgrade(ByVal source As String, ByVal destination As String) As Boolean
      If String.IsNullOrEmpty(source) OrElse String.IsNullOrEmpty(destination) Then
        Return False
      End If

      ' 小数点以下切り捨て
      Dim srcVer As Decimal = Math.Truncate(Me.ParseVersion(source))
      Dim dstVer As Decimal = Math.Truncate(Me.ParseVersion(destination))

      Return Decimal.Compare(srcVer, dstVer) = 0
    End Function

    ''' <summary>
    ''' Walks the destination keys only, so extra source keys are ignored. A destination key missing
    ''' from source throws ArgumentException.
    ''' </summary>
    Public Sub ValidateMajorVersion(ByVal source As IDictionary, ByVal destination As IDictionary)
      If source Is Nothing Then
        Throw New ArgumentNullException(NameOf(source))
      End If
      If destination Is Nothing Then
        Throw New ArgumentNullException(NameOf(destination))
      End If

      For Each key As String In destination.Keys
        If Not source.Contains(key) Then
          Throw New ArgumentException(NameOf(source))
        End If


        Dim sver As String = source(key).ToString().Trim()
        Dim dver As String = destination(key).ToString().Trim()

        ' A blank package value means there is nothing to check for that component.
        If String.IsNullOrEmpty(dver) Then
          Continue For
        End If
        ' Compares the text before the first dot, ignoring case: "2.1.0" and "2.3" pass, while
        ' "2.1" and "3.0" throw.
        If Not String.Equals(sver.Split("."c)(0), dver.Split("."c)(0), StringComparison.OrdinalIgnoreCase) Then
          Throw New ApplicationException(String.Format("Versionの先頭が一致しない。 Server:{0} - Zip:{1}", sver, dver))
        End If

      Next
    End Sub

#End Region

  End Class


  ''' <summary>
  ''' Checks a package against the connected server before an upgrade. majorOnly defaults to True,
  ''' so normally only the leading version parts must agree.
  ''' </summary>
  Public Module VersionValidator
    ''' <summary>
    ''' バージョン情報を検証する
    ''' </summary>
    ''' <param name="server">接続中サーバー情報</param>
    ''' <param name="zipVersion">ファイルバージョン情報</param>
    ''' <remarks></remarks>
    Public Sub Validate(ByVal server As ServerEntity, ByVal zipVersion As ServerEntity, Optional ByVal majorOnly As Boolean = True)
      ' 対象アップグレードパッチの言語コード
      ValidateLanguage(server, zipVersion)
      ' 各 Versoin の検証
      ValicateVersionString(server.Version, zipVersion.Version, majorOnly)
      ' Checks run language first, then Version, UIVersion, WebVersion and EMVersion. The first
      ' mismatch throws and skips the remaining checks.
      ValicateVersionString(server.UIVersion, zipVersion.UIVersion, majorOnly)
      ValicateVersionString(server.WebVersion, zipVersion.WebVersion, majorOnly)
      ValicateVersionString(server.EMVersion, zipVersion.EMVersion, majorOnly)
    End Sub

    Private Sub ValidateLanguage(ByVal server As ServerEntity, ByVal zipVersion As ServerEntity)
      ' アップグレード対象が TSC-Monitor もしくは omCT Server であれば言語を検証
      If (server.SystemType = SystemTypes.TCC AndAlso server.ServerType = ServerTypes.MonitorServer) _
        OrElse server.SystemType = SystemTypes.Series Then

        ' The whole language string must match, ignoring case, unlike
        ' LanguageUtility.CompareLanguageCode, which looks only at the part before "-" or "_".
        If Not server.Language.Equals(zipVersion.Language, StringComparison.InvariantCultureIgnoreCase) Then
          Throw New ApplicationException(String.Format("言語Versionが一致しない。 Server:{0} - Zip:{1}", server.Language, zipVersion.Language))
        End If
      End If
    End Sub

    Private Sub ValicateVersionString(ByVal serverVersion As String, ByVal zipVersion As String, ByVal majorOnly As Boolean)
      ' A blank package version skips the check for that component.
      If String.IsNullOrEmpty(zipVersion) Then
        Return
      End If

      ' メジャーバージョンだけを検証
      If majorOnly Then
        ' When the server version has a dot, the segments before the first dot must match exactly,
        ' case included: "5.1" and "5.3.2" pass.
        If serverVersion.Contains(".") Then
          If Not String.Equals(serverVersion.Split("."c)(0), zipVersion.Split("."c)(0)) Then
            Throw New ApplicationException(String.Format("Versionの先頭が一致しない。 Server:{0} - Zip:{1}", serverVersion, zipVersion))
          End If
        Else
          ' Without a dot, the server version must start with the package version's first
          ' character: server "5" and package "5.2" pass.
          If Not serverVersion.StartsWith(zipVersion.Substring(0, 1)) Then
            Throw New ApplicationException(String.Format("Versionの先頭が一致しない。 Server:{0} - Zip:{1}", serverVersion, zipVersion))
          End If
        End If
      Else
        ' When majorOnly is False, the two strings must be identical under an ordinal,
        ' case-sensitive comparison.
        If Not String.Equals(serverVersion, zipVersion) Then
          Throw New ApplicationException(String.Format("バージョンが完全一致しない。 Server:{0} - Zip:{1}", serverVersion, zipVersion))
        End If
      End If
    End Sub

  End Module

End Namespace
