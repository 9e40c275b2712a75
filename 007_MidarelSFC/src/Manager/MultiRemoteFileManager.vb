' Generates the settings files for one controller from a template collection. OutputFiles picks a
' writer for each template by its file extension, and each writer sets the shared Encoding from
' the template before opening its StreamWriter. Network, system and object-list files are built by
' filling String.Format placeholders in the template's Line text, using LineItem entries, server
' settings, system settings or properties read by reflection. The object list writes outdoor units
' first, expanded so each extra model of a combined unit gets its own row, then indoor units, all
' in one running row sequence. XML files are copied from a source file under the application
' folder with their placeholders filled.
Imports System.Globalization
Imports System.IO
Imports System.Text
Imports System.Text.RegularExpressions

Imports VALRIVIA.Framework.Collections
Imports VALRIVIA.Framework.Util
Imports Midarel.Common.Util
Imports Midarel.Entity
Imports Midarel.File
Imports Midarel.SFC.Entity

Namespace Manager
''' <summary>
''' マルチコントローラー用ファイル出力処理
''' </summary>
''' <remarks></remarks>
Public Class MultiRemoteFileManager
    Inherits AbstractFileManager

    Private Const addressSplitChar As Char = "."c               ' address分割文字
    Private Const templateSplitChar As Char = ","c              ' テンプレート値分割文字
    ' オブジェクトIDの初期値(Protocol No./Controller No.から求める)
    Private Const startObjectID As Integer = &H2000             ' オブジェクトIDの初期値

    ''' <summary>
    ''' Read only by OutputNetworkSettingFile, which takes the default subnet mask and gateway from
    ''' it when the server settings leave them blank.
    ''' </summary>
    Private _systemDefault As SystemModelDefault


#Region " Method "

    '''-----------------------------------------------------------------------------
    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <param name="settings">制御設定情報</param>
    ''' <param name="equipmentEntity">設備マスタ</param>
    ''' <param name="templateCollection">テンプレート定義</param>
    ''' <remarks></remarks>
    '''-----------------------------------------------------------------------------
    Public Sub New(ByVal settings As Settings, ByVal equipmentEntity As EquipmentEntity, ByVal templateCollection As TemplateCollection)
        MyBase.New(settings, equipmentEntity, templateCollection)

        '機種別自動設定情報の読み込み
        Dim systemDefaultManager As New Manager.SystemModelDefaultManager
        Me._systemDefault = systemDefaultManager.GetSystemModelDefault(settings.SystemType, settings.SystemModelNo, True)

    End Sub

    '''-----------------------------------------------------------------------------
    ''' <summary>
    ''' テンプレートに定義された全てのファイルを出力する
    ''' </summary>
    ''' <param name="folder">出力フォルダ</param>
    ''' <remarks></remarks>
    '''-----------------------------------------------------------------------------
    Public Overrides Sub OutputFiles(ByVal folder As String)

        For Each template As TemplateEntity In Me.TemplateCollection.Items
            ' Extensions are compared upper-cased, so ".xml" and ".XML" both match. A template
            ' with any other extension produces nothing, and one with no extension is written as
            ' the system file.
            Select Case template.Extension.ToUpperInvariant
                Case ".NETWORK"
                    OutputNetworkFile(folder, template)
                Case ".XML"
                    OutputXmlFile(folder, template)
                Case ".INI"
                    OutputConfigFile(folder, template)
                Case ""
                    OutputSystemFile(folder, template)
            End Select
        Next

    End Sub

    '''-----------------------------------------------------------------------------
    ''' <summary>
    ''' ネットワークファイル出力
    ''' </summary>
    ''' <param name="outputDirectory">出力先ディレクトリ</param>
    ''' <param name="template">テンプレート</param>
    ''' <remarks></remarks>
    '''-----------------------------------------------------------------------------
    Private Sub OutputNetworkFile(ByVal outputDirectory As String, ByVal template As TemplateEntity)

        SetEncoding(template)
        ' Only server setting number 1 is written. The number indexes Settings.ServerSettings.
        OutputNetworkSettingFile(Path.Combine(outputDirectory, template.FileName), template, 1)

    End Sub

    '''-----------------------------------------------------------------------------
    ''' <summary>
    ''' システムファイル出力
    ''' </summary>
    ''' <param name="outputDirectory">出力先ディレクトリ</param>
    ''' <param name="template">テンプレート</param>
    ''' <remarks></remarks>
    '''-----------------------------------------------------------------------------
    Private Sub OutputSystemFile(ByVal outputDirectory As String, ByVal template As TemplateEntity)

        SetEncoding(template)
        OutputSystemSettingFile(Path.Combine(outputDirectory, template.FileName), template)

    End Sub

    '''-----------------------------------------------------------------------------
    ''' <summary>
    ''' オブジェクト一覧ファイル出力
    ''' </summary>
    ''' <param name="outputDirectory">出力先ディレクトリ</param>
    ''' <param name="template">テンプレート</param>
    ''' <remarks></remarks>
    '''-----------------------------------------------------------------------------
    Private Sub OutputConfigFile(ByVal outputDirectory As String, ByVal template As TemplateEntity)

        SetEncoding(template)
        OutputObjectListFile(Path.Combine(outputDirectory, template.FileName), template)

    End Sub

    '''-----------------------------------------------------------------------------
    ''' <summary>
    ''' XMLファイル出力
    ''' </summary>
    ''' <param name="outputDirectory">出力先ディレクトリ</param>
    ''' <param name="template">テンプレート</param>
    ''' <remarks></remarks>
    '''-----------------------------------------------------------------------------
    Private Sub OutputXmlFile(ByVal outputDirectory As String, ByVal template As TemplateEntity)

        SetEncoding(template)

        ' Only XML templates whose SourceType begins with REPLACECOPY, ignoring case, produce a
        ' file.
        If template.SourceType.StartsWith("REPLACECOPY", System.StringComparison.InvariantCultureIgnoreCase) Then
            OutputXmlReplaceCopyFile(Path.Combine(outputDirectory, template.FileName), template)
        End If

    End Sub

#Region "INIファイル出力"

    '''-----------------------------------------------------------------------------
    ''' <summary>
    ''' ネットワークファイル設定出力
    ''' </summary>
    ''' <param name="filePath">出力対象ファイルパス</param>
    ''' <param name="template">テンプレート定義</param>
    ''' <param name="serverNo">サーバー番号</param>
    ''' <remarks></remarks>
    '''-----------------------------------------------------------------------------
    Private Sub OutputNetworkSettingFile(ByVal filePath As String, ByVal template As TemplateEntity, ByVal serverNo As Integer)

        ' =====================================================================
        '   取得処理
        ' =====================================================================
        Dim netWorkSetting As ServerSetting = Settings.ServerSettings(serverNo)
        Dim ipAddress As String = netWorkSetting.IPAddress
        Dim netMask As String = netWorkSetting.SubnetMask
        Dim defgw As String = netWorkSetting.DefaultGateway

        ' 未入力の場合、機種別自動設定情報を設定
        If String.IsNullOrEmpty(netMask.Replace(".", String.Empty)) Then
            netMask = _systemDefault.DefaultNetMask
        End If

        ' 未入力の場合、機種別自動設定情報を設定
        If String.IsNullOrEmpty(defgw.Replace(".", String.Empty)) Then
            defgw = _systemDefault.DefaultGateway
        End If

        ' 入力はxxx.xxx.xxx.xxx形式
        ipAddress = Utility.StringUtility.FixAddressString(ipAddress)
        netMask = Utility.StringUtility.FixAddressString(netMask)
        defgw = Utility.StringUtility.FixAddressString(defgw)
        Dim netMaskLength As Integer = Utility.StringUtility.GetSubnetMaskLength(netMask)

        ' =====================================================================
        '   出力ファイル内容作成
        ' =====================================================================
        Dim editString As String
        ' The layout receives {0} the fixed-form address, {1} the length computed by
        ' GetSubnetMaskLength and {2} the gateway.
        Dim params() As Object = {ipAddress, netMaskLength, defgw}
        ' The Line entry is keyed by the server type's name, so each server type can have its own
        ' layout.
        editString = String.Format(template.GetTemplate(FormatAreas.Line, Settings.ServerType.ToString).Value, params)

        ' =====================================================================
        '   ファイル出力処理
        ' =====================================================================
        Using sw As New StreamWriter(filePath, False, Me.Encoding)

            sw.Write(editString)

        End Using

    End Sub

    '''-----------------------------------------------------------------------------
    ''' <summary>
    ''' システムファイル設定出力
    ''' </summary>
    ''' <param name="filePath">出力対象ファイルパス</param>
    ''' <param name="template">テンプレート定義</param>
    ''' <remarks></remarks>
    '''-----------------------------------------------------------------------------
    Private Sub OutputSystemSettingFile(ByVal filePath As String, ByVal template As TemplateEntity)

        ' テンプレート分解
        Dim templateDeco() As String = template.GetTemplateValue(FormatAreas.Line, "-1").Split("{"c)
        Using sw As New StreamWriter(filePath, False, Me.Encoding)

            ' テンプレートの分解品を編集
            For linecount As Integer = 0 To templateDeco.Length - 1
                Dim formatValue As FormatEntity
                formatValue = template.GetTemplate(FormatAreas.LineItem, linecount.ToString())

                If formatValue IsNot Nothing Then
                    ' formatValueからreflectionに使用するプロパティ名称を抽出し、その値を丸ごと作成
                    Dim valueName As String = formatValue.Value
                    templateDeco(linecount) = ReflectionUtils.GetPropertyValue(valueName, Settings.SystemSetting).ToString()
                End If
            Next

            Dim editString As String
            editString = String.Format(template.GetTemplateValue(FormatAreas.Line, "-1"), templateDeco)
            sw.Write(editString)

        End Using

    End Sub

    ''' <summary>
    ''' オブジェクト一覧ファイル出力
    ''' </summary>
    ''' <param name="filePath">出力対象ファイルパス</param>
    ''' <param name="template">テンプレート定義</param>
    ''' <remarks></remarks>
    Private Sub OutputObjectListFile(ByVal filePath As String, ByVal template As TemplateEntity)

        Using sw As New StreamWriter(filePath, False, Me.Encoding)

            ' lineNo is shared by both loops and feeds the No column. With three outdoor rows, for
            ' example, the first indoor row is numbered 3.
            Dim lineNo As Integer = 0

            ' 室外機オブジェクト出力
            Dim outdoors() As OutdoorSetting = GetAllOutdoorSettings()
            For i As Integer = 0 To outdoors.Length - 1
                Dim outdoor As OutdoorSetting = outdoors(i)
                Dim templateDeco() As String = GetOutputOutdoorObjects(outdoor, template, lineNo)

                ' テンプレートデータ出力
                Dim editString As String = String.Format(template.GetTemplateValue(FormatAreas.Line, "-1"), templateDeco)
                sw.WriteLine(editString)

                lineNo += 1
            Next

            ' 室内機オブジェクト出力
            For Each indoor As IndoorSetting In Settings.ZoneSetting.GetIndoorList()
                Dim templateDeco() As String = GetOutputIndoorObjects(indoor, template, lineNo)

                ' テンプレートデータ出力
                Dim editString As String = String.Format(template.GetTemplateValue(FormatAreas.Line, "-1"), templateDeco)
                sw.WriteLine(editString)

                lineNo += 1
            Next

        End Using

    End Sub

#End Region

#Region "XML出力"

    '''-----------------------------------------------------------------------------
    ''' <summary>
    ''' XMLファイル出力
    ''' </summary>
    ''' <param name="filePath">出力対象ファイルパス</param>
    ''' <param name="template">テンプレート定義</param>
    ''' <remarks></remarks>
    '''-----------------------------------------------------------------------------
    Private Sub OutputXmlReplaceCopyFile(ByVal filePath As String, ByVal template As TemplateEntity)

        ' =====================================================================
        '   前処理
        ' =====================================================================
        Dim copyFile As String = Path.Combine(AppUtils.GetAppPath(), template.GetTemplateValue(FormatAreas.Source))
        ' A missing source file ends the method without touching any existing output file.
        If Not System.IO.File.Exists(copyFile) Then
            ' 参照ファイルが存在しない場合、異常終了
            Exit Sub
        End If
        If System.IO.File.Exists(filePath) Then
            System.IO.File.Delete(filePath)
        End If

        ' =====================================================================
        '   テンプレート取得
        ' =====================================================================
        Dim fileTemplate As String = String.Empty
        Using sr As StreamReader = New StreamReader(copyFile, Me.Encoding)
            fileTemplate = sr.ReadToEnd
        End Using

        ' =====================================================================
        '   データ生成
        ' =====================================================================
        Dim valueString() As String = New String(System.Convert.ToInt32(template.GetTemplateValue(FormatAreas.Line))) {}
        ' The Line value is the array's upper bound in Visual Basic, so a value of 4 gives five
        ' slots, {0} to {4}. Each LineItem is either "CONST,text" for a literal or
        ' "SYSTEM,propertyName" for a SystemSetting value. Any other kind leaves the slot Nothing,
        ' which String.Format renders as empty. A slot with a behavior is then handed to
        ' ManufactureParameter together with its sub-values.
        For linecount As Integer = 0 To valueString.Length - 1
            Dim formatValue As FormatEntity
            formatValue = template.GetTemplate(FormatAreas.LineItem, linecount.ToString())
            If formatValue Is Nothing = False Then
                Dim valAttribute() As String = formatValue.Value.Split(templateSplitChar)
                Dim attributeCount As Integer = 0
                Select Case True
                    Case valAttribute(attributeCount).Equals("CONST", StringComparison.InvariantCultureIgnoreCase)
                        valueString(linecount) = valAttribute(attributeCount + 1)
                    Case valAttribute(attributeCount).Equals("SYSTEM", StringComparison.InvariantCultureIgnoreCase)
                        ' formatValueからreflectionに使用するプロパティ名称を抽出し、その値を丸ごと作成
                        Dim valueName As String = valAttribute(attributeCount + 1)
                        valueString(linecount) = ReflectionUtils.GetPropertyValue(valueName, Settings.SystemSetting).ToString()
                End Select
                If formatValue.IsBehave Then
                    ManufactureParameter(formatValue.Behavior, valueString(linecount), formatValue.SubValue)
                End If
            End If
        Next

        ' =====================================================================
        '   ファイル出力
        ' =====================================================================
        Using sw As New StreamWriter(filePath, False, Me.Encoding)
            ' The source text is the format string itself, so any literal braces in it must be
            ' doubled or the call throws.
            Dim fileBody As String = String.Format(fileTemplate, valueString)
            sw.Write(fileBody)
        End Using

    End Sub

#End Region


    '''-----------------------------------------------------------------------------
    ''' <summary>
    ''' ファイルエンコーディング設定
    ''' </summary>
    ''' <param name="template">設定対象テンプレート</param>
    ''' <remarks></remarks>
    '''-----------------------------------------------------------------------------
    Private Sub SetEncoding(ByVal template As TemplateEntity)

        ' Encoding is the base-class value that every writer passes to StreamWriter, so this
        ' method must run before each writer opens its file.
        Encoding = template.Encoding
        ' Any UTF-8 encoding is replaced by one that writes no byte-order mark.
        If TypeOf (Encoding) Is UTF8Encoding Then
            ' UTF-8エンコーディングならBOMなしに変更
            Encoding = New UTF8Encoding(False)
        End If

    End Sub

    '''-----------------------------------------------------------------------------
    ''' <summary>
    ''' 室外機設定一覧を取得する
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    '''-----------------------------------------------------------------------------
    Private Function GetAllOutdoorSettings() As OutdoorSetting()

        Dim outdoorList As New List(Of OutdoorSetting)
        For Each outdoor As OutdoorSetting In Settings.OutdoorSettings
            outdoorList.Add(outdoor.Clone)

            ' 複合機ならCloneを追加する。
            Dim capacity As OutdoorCapacity
            ' The combined model list comes from the equipment master for this unit type and
            ' capacity number.
            capacity = EquipmentEntity.GetOutdoorCapacity(CInt(outdoor.UnitType), outdoor.CapacityNo)
            ' One extra clone is added for every model after the first. For unit No 5 with three
            ' combined models, the clones get No 6 and 7, ModelNo 2 and 3, ParentID 5, the model
            ' name at that index, and only serial ObjectSerialNoList(1) or (2). The unit's serial
            ' list must therefore hold at least as many entries as there are combined models.
            For i As Integer = 1 To capacity.CombinedModel.Count - 1
                Dim outdoorClone As OutdoorSetting
                outdoorClone = outdoor.Clone
                outdoorClone.No = outdoor.No + i
                outdoorClone.ParentID = outdoor.No
                outdoorClone.ModelNo = i + 1
                outdoorClone.ModelName = capacity.CombinedModel(i)
                outdoorClone.ObjectSerialNoList.Clear()
                outdoorClone.ObjectSerialNoList.Add(outdoor.ObjectSerialNoList(i))
                outdoorList.Add(outdoorClone)
            Next

        Next

        Return outdoorList.ToArray()

    End Function

    '''-----------------------------------------------------------------------------
    ''' <summary>
    ''' 開発順を取得する
    ''' </summary>
    ''' <param name="outdoor">対象室外機</param>
    ''' <returns>開発順(いたらなかったら-1)</returns>
    ''' <remarks></remarks>
    '''-----------------------------------------------------------------------------
    Private Function GetOutdoorDevelopmentNo(ByVal outdoor As OutdoorSetting) As Integer

        Dim developmentNo As Integer = -1

        ' 機種名を"*"任意文字列"*"ddn"*"任意文字列とした場合、nを抽出して開発順とする
        Const pattern As String = ".*\d{2}(?<NO>\d)"
        ' The greedy prefix makes the match end at the last digit that closes a run of three
        ' digits, and that digit is captured. "ABC-123X" gives 3 and "AB1234" gives 4. A name
        ' without three consecutive digits returns -1.
        Dim rex As New Regex(pattern, RegexOptions.Compiled Or RegexOptions.CultureInvariant)
        Dim mc As Match = rex.Match(outdoor.ModelName)
        If mc.Success Then
            developmentNo = Integer.Parse(mc.Result("${NO}"), NumberStyles.None, CultureInfo.InvariantCulture)
        End If

        Return developmentNo

    End Function

    '''-----------------------------------------------------------------------------
    ''' <summary>
    ''' 室外機オブジェクト値を出力する
    ''' </summary>
    ''' <param name="outdoor">対象室外機</param>
    ''' <param name="template">対象テンプレート</param>
    ''' <param name="unitCount">オブジェクトユニット数</param>
    ''' <returns>テンプレート分解品</returns>
    ''' <remarks></remarks>
    '''-----------------------------------------------------------------------------
    Private Function GetOutputOutdoorObjects(ByVal outdoor As OutdoorSetting, ByVal template As TemplateEntity, ByVal unitCount As Integer) As String()

        ' Uses the same slot scheme as OutputSystemSettingFile: the Line layout is split on "{",
        ' and slot n is filled from LineItem n, with its sub-value usually supplying the format.
        Dim templateDeco() As String = template.GetTemplateValue(FormatAreas.Line, "-1").Split("{"c)
        For linecount As Integer = 0 To templateDeco.Length - 1

            Dim formatValue As FormatEntity
            formatValue = template.GetTemplate(FormatAreas.LineItem, linecount.ToString())

            If formatValue IsNot Nothing Then

                Dim valueName As String = formatValue.Value
                Select Case True
                    Case valueName.Equals("Const", StringComparison.InvariantCultureIgnoreCase)
                        ' Constの場合は定数
                        templateDeco(linecount) = formatValue.SubValue(0)
                    Case valueName.Equals("No", StringComparison.InvariantCultureIgnoreCase)
                        ' Noの場合はユニット数
                        templateDeco(linecount) = unitCount.ToString("D")
                    Case valueName.Equals("ParentID", StringComparison.InvariantCultureIgnoreCase)
                        ' ParentIDの場合は、プロテクトのIDをsubvalueにあるフォーマットで
                        Dim parentObject As Integer = 0
                        ' A parent unit, or a child whose ParentID matches no configured unit,
                        ' gets 0. Otherwise the parent's first serial gives its object ID. Clones
                        ' from GetAllOutdoorSettings find their original unit here because their
                        ' ParentID is its No.
                        If Not outdoor.IsParent Then
                            Dim parent As OutdoorSetting
                            parent = Settings.OutdoorSettings.Find( _
                                    Function(x) x.No = outdoor.ParentID)
                            If parent IsNot Nothing Then
                                parentObject = startObjectID + parent.ObjectSerialNoList(0) - 1
                            End If
                        End If
                        templateDeco(linecount) = String.Format(formatValue.SubValue(0), parentObject)
                    Case valueName.Equals("ObjectID", StringComparison.InvariantCultureIgnoreCase)
                        ' ObjectIDの場合
                        templateDeco(linecount) = String.Format(formatValue.SubValue(0), startObjectID + outdoor.ObjectSerialNoList(0) - 1)
                    Case valueName.Equals("SelectUnitType", StringComparison.InvariantCultureIgnoreCase)
                        templateDeco(linecount) = GetSelectUnitType(formatValue.SubValue, outdoor)
                    Case Else
                        ' それ以外なら指定されたプロパティを有する値から取得
                        Dim value As Integer = CInt(ReflectionUtils.GetPropertyValue(valueName, outdoor))
                        templateDeco(linecount) = String.Format(formatValue.SubValue(0), value)
                End Select

            End If

        Next

        Return templateDeco

    End Function

    ''' <summary>
    ''' 室内機オブジェクト値取得メソッド
    ''' </summary>
    ''' <param name="indoor">対象室内機</param>
    ''' <param name="template">対象テンプレート</param>
    ''' <returns>処理済み文字配列</returns>
    ''' <remarks></remarks>
    Private Function GetOutputIndoorObjects(ByVal indoor As IndoorSetting, ByVal template As TemplateEntity, ByVal unitCount As Integer) As String()

        ' Mirrors GetOutputOutdoorObjects, but parents are searched in the zone's indoor list and
        ' each indoor unit has a single ObjectSerialNo.
        Dim templateDeco() As String = template.GetTemplateValue(FormatAreas.Line, "-1").Split("{"c)
        For linecount As Integer = 0 To templateDeco.Length - 1

            Dim formatValue As FormatEntity
            formatValue = template.GetTemplate(FormatAreas.LineItem, linecount.ToString())

            If formatValue IsNot Nothing Then

                Dim valueName As String = formatValue.Value
                Select Case True
                    Case valueName.Equals("Const", StringComparison.InvariantCultureIgnoreCase)
                        ' Constの場合は定数
                        templateDeco(linecount) = formatValue.SubValue(0)
                    Case valueName.Equals("No", StringComparison.InvariantCultureIgnoreCase)
                        ' Noの場合はユニット数
                        templateDeco(linecount) = unitCount.ToString("D")
                    Case valueName.Equals("ParentID", StringComparison.InvariantCultureIgnoreCase)
                        ' ParentIDの場合は、プロテクトのIDをsubvalueにあるフォーマットで
                        Dim parentObject As Integer = 0
                        If Not indoor.IsParent Then
                            Dim parent As IndoorSetting
                            parent = Settings.ZoneSetting.GetIndoorList().Find(Function(x) x.No = indoor.ParentID)
                            If parent IsNot Nothing Then
                                parentObject = startObjectID + parent.ObjectSerialNo - 1
                            End If
                        End If
                        templateDeco(linecount) = String.Format(formatValue.SubValue(0), parentObject)
                    Case valueName.Equals("ObjectID", StringComparison.InvariantCultureIgnoreCase)
                        ' ObjectIDの場合
                        templateDeco(linecount) = String.Format(formatValue.SubValue(0), startObjectID + indoor.ObjectSerialNo - 1)
                    Case valueName.Equals("SelectUnitType", StringComparison.InvariantCultureIgnoreCase)
                        ' The empty argument skips the outdoor parameter, so the unit is passed as
                        ' indoor and the first key becomes "In".
                        templateDeco(linecount) = GetSelectUnitType(formatValue.SubValue, , indoor)
                    Case Else
                        ' それ以外なら指定されたプロパティを有する値から取得
                        Dim value As Integer = CInt(ReflectionUtils.GetPropertyValue(valueName, indoor))
                        templateDeco(linecount) = String.Format(formatValue.SubValue(0), value)
                End Select

            End If

        Next

        Return templateDeco

    End Function

    ''' <summary>
    ''' 機種タイプのオブジェクト向け文字列取得処理
    ''' </summary>
    ''' <param name="subValue">サブキー定義一覧</param>
    ''' <param name="indoor">対象屋内機</param>
    ''' <param name="outdoor">対象屋外機</param>
    ''' <returns>パラメータ値</returns>
    ''' <remarks></remarks>
    Private Function GetSelectUnitType(ByVal subValue As List(Of String), Optional ByVal outdoor As OutdoorSetting = Nothing, Optional ByVal indoor As IndoorSetting = Nothing) As String

        ' isOutdoor is captured before the substitutions below, because afterwards neither
        ' argument is Nothing.
        Dim isOutdoor As Boolean = (outdoor IsNot Nothing)

        ' Empty placeholder settings let the checks below read IsMulti and IsCustom on whichever
        ' side was not passed.
        outdoor = If(outdoor Is Nothing, New OutdoorSetting, outdoor)
        indoor = If(indoor Is Nothing, New IndoorSetting, indoor)

        ' The result is looked up by a three-part key. It is In or Out, then Multi, Package,
        ' Custom or Other, then a number that stays 0 unless set below. An indoor multi unit is
        ' checked before an outdoor one.
        Dim firstKey As String = If(isOutdoor, "Out", "In")
        Dim secondKey As String = String.Empty
        Dim thirdKey As Integer = 0
        If indoor.IsMulti Then
            secondKey = "Multi"
        ElseIf outdoor.IsMulti Then
            secondKey = "Multi"
            ' ToSCの設定がない場合(SmartManagerが一つもない場合)は開発順を確認する
            If (Settings.SystemSetting.TogetherSmartManager = Permissions.NotAllowed AndAlso _
                Settings.SystemSetting.TogetherTouchController = Permissions.NotAllowed AndAlso _
                GetOutdoorDevelopmentNo(outdoor) >= 4) Then
                thirdKey = 1
            End If
        ElseIf outdoor.IsCustom OrElse indoor.IsCustom Then
            If isOutdoor Then
                ' A custom outdoor unit is classified by its first connected indoor unit, so at
                ' least one must be connected.
                indoor = Settings.ZoneSetting.GetConnectedIndoorList(outdoor, True)(0)
            End If
            ' Package units get number 1 or 2 for the two model-name prefixes, otherwise 0.
            ' Non-package custom units use Custom with 0.
            If indoor.ModelType = ModelTypes.EquipmentPackage Then
                secondKey = "Package"
                If indoor.ModelName.StartsWith("RDA-MAP", StringComparison.InvariantCultureIgnoreCase) Then
                    thirdKey = 1
                ElseIf indoor.ModelName.StartsWith("RDA-BP", StringComparison.InvariantCultureIgnoreCase) Then
                    thirdKey = 2
                End If
            Else
                secondKey = "Custom"
            End If
        Else
            secondKey = "Other"
        End If

        ' Entries have the form "a_b_c,value" and are tried in template order. Each part matches
        ' when it is "*" or equals the computed key, ignoring case, and the first full match wins.
        ' For an outdoor multi unit with number 1, both "Out_Multi_*,X" and "*_*_1,Y" match, so
        ' whichever comes first is returned. A malformed entry throws only when it is reached.
        For Each subValueText As String In subValue
            Dim vals() As String = subValueText.Split(","c)
            If vals.Length < 2 Then
                Throw New ArgumentException("テンプレートのSubVale値が不正です。(Parameter)")
            End If
            Dim keys() As String = vals(0).Split("_"c)
            If keys.Length < 3 Then
                Throw New ArgumentException("テンプレートのSubVale値が不正です。(Keys)")
            End If

            Dim isFirst As Boolean = False
            Dim isSecond As Boolean = False
            Dim isThird As Boolean = False

            If keys(0).Equals("*", StringComparison.OrdinalIgnoreCase) OrElse keys(0).Equals(firstKey, StringComparison.OrdinalIgnoreCase) Then
                isFirst = True
            End If
            If keys(1).Equals("*", StringComparison.OrdinalIgnoreCase) OrElse keys(1).Equals(secondKey, StringComparison.OrdinalIgnoreCase) Then
                isSecond = True
            End If
            If keys(2).Equals("*", StringComparison.OrdinalIgnoreCase) OrElse keys(2).Equals(thirdKey.ToString(), StringComparison.OrdinalIgnoreCase) Then
                isThird = True
            End If
            If isFirst AndAlso isSecond AndAlso isThird Then
                Return vals(1)
            End If
        Next

        ' When no entry matches, "_" is returned.
        Return "_"

    End Function

#End Region

End Class
End Namespace
