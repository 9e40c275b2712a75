' Imports a touch-screen controller configuration from an Excel template sheet into a Settings
' object. ImportTemplate builds and initializes the Settings, loads and checks the workbook, reads
' the header and then hands the body to GetCheckBody. It publishes the result in _settings and
' signals Completed only if every step succeeds. GetCheckBody reads one indoor unit per row,
' column by column as the template's field definitions dictate, creating or reusing outdoor units,
' registering interfaces and I/O channels, and numbering zone names as it goes. After all rows it
' cross-checks parent/child groups, central addresses, digital output channels and name counts
' across the whole unit list, raising an ApplicationException that names the offending sheet row
' on any violation.
Option Strict On

Imports Midarel.Entity
Imports Midarel.SFC.Entity
Imports Midarel.SFC.Controller
Imports Midarel.SFC.Entity.Std
Imports Midarel.SFC.Utility

Imports VALRIVIA.Framework.UI.Forms.Control


Namespace Manager

  ''' <summary>エクセルマネージャ。</summary>
  Public Class TouchScreenExcelManager
    Inherits AbstractExcelManager

    ''' <summary>
    ''' Row budget of the body sheet: GetCheckBody always loops over this many rows and uses it for
    ''' progress, while MaxRow may stop reading earlier.
    ''' </summary>
    Private Const MaxRowTsc As Integer = 512
    ''' <summary>
    ''' Row limit for TouchScreen128 systems, selected through MaxRow.
    ''' </summary>
    Private Const MaxRowTsc128 As Integer = 128
    ''' <summary>
    ''' Maximum number of outdoor units sharing one server and interface number.
    ''' </summary>
    Private Const MaxLineOutdoorTsc As Integer = 24
    ''' <summary>
    ''' Upper bound for indoor units per interface, for a central address and for an indoor model
    ''' number.
    ''' </summary>
    Private Const MaxLineIndoorTsc As Integer = 64
    ''' <summary>
    ''' Channels per I/O interface; in a port address 'n-m' the channel m must lie from 1 to this
    ''' value.
    ''' </summary>
    Private Const MaxIoInputChannelTsc As Integer = 8
    ''' <summary>
    ''' Line address range for units that are not multi, custom, DigitalIO or generic.
    ''' </summary>
    Private Const LineAddressMinimum As Integer = 0
    Private Const LineAddressMaximum As Integer = 32

    ''' <summary>
    ''' Line address range for multi units; multi is tested first, so this range wins over the other
    ''' kinds.
    ''' </summary>
    Private Const MultiLineAddressMinimum As Integer = 1
    Private Const MultiLineAddressMaximum As Integer = 28

    ''' <summary>
    ''' Line address range for custom units.
    ''' </summary>
    Private Const CustomLineAddressMinimum As Integer = 1
    Private Const CustomLineAddressMaximum As Integer = 30

    ''' <summary>
    ''' Generic units may only use line address 31.
    ''' </summary>
    Private Const OtherLineAddressMinimum As Integer = 31
    Private Const OtherLineAddressMaximum As Integer = 31

    ''' <summary>
    ''' DigitalIO units must use line address 1, as minimum and maximum alike.
    ''' </summary>
    Private Const DioLineAddressMaxMin As Integer = 1

    ''' <summary>
    ''' The interface number expected in the sheet for a DigitalIO unit is this base plus its
    ''' DigitalIO interface number minus one; for interface number 2 that is 66.
    ''' </summary>
    Private Const DioInterfaceNoBase As Integer = 65

    ''' <summary>
    ''' Caps on distinct floor, tenant and area names, checked once after all rows.
    ''' </summary>
    Private Const FloorMaxNamesTsc As Integer = 512
    Private Const TenantMaxNamesTsc As Integer = 512
    Private Const AreaMaxNamesTsc As Integer = 512

#Region "フィールド"

    ''' <summary>
    ''' System type captured at import start; it drives MaxRow.
    ''' </summary>
    Private _TargetSystemType As SystemTypes
#End Region

#Region "プロパティ"

    Private Property TargetSystemType() As SystemTypes
      Set(ByVal value As SystemTypes)
        _TargetSystemType = value
      End Set
      Get
        Return _TargetSystemType
      End Get
    End Property

    ''' <summary>
    ''' Number of body rows read: 128 for TouchScreen128, otherwise 512. Also the upper bound for
    ''' the row number in the 'no' column and for ParentID.
    ''' </summary>
    Private ReadOnly Property MaxRow() As Integer
      Get
        If (Me.TargetSystemType = SystemTypes.TouchScreen128) Then
          Return TouchScreenExcelManager.MaxRowTsc128
        Else
          Return TouchScreenExcelManager.MaxRowTsc
        End If
      End Get
    End Property
#End Region

#Region "コンストラクタ"

    ''' <summary>エクセルマネージャを初期化します。</summary>
    ''' <param name="systemDefault"></param>
    ''' <param name="paramater"></param>
    Public Sub New(ByVal messageManager As VALRIVIA.Framework.UI.Forms.Control.MessageManager, ByVal systemDefault As SystemModelDefault, ByVal paramater As Midarel.SFC.Entity.Parameter)
      MyBase.New(messageManager, systemDefault, paramater)

    End Sub
#End Region

#Region "メソッド"

    ''' <summary>
    ''' Runs the whole import. Exceptions are not rethrown: an ApplicationException reports its
    ''' message as the error state, any other exception is reported as itself, and _settings is left
    ''' untouched on failure.
    ''' </summary>
    Public Overrides Sub ImportTemplate(ByVal openPath As String)
      Try
        ' Must be set before anything reads MaxRow.
        Me.TargetSystemType = MyBase.SystemDefault.SystemType

        'Step-1: テンプレートを読む
        Me.SetProgress(Me(106))
        ' Settings are seeded from the system defaults and initialized before the workbook is
        ' opened, so sheet values land on top of initialized defaults.
        Dim settings As New Midarel.Entity.Settings(MyBase.SystemDefault.SystemType)
        settings.ServerType = MyBase.SystemDefault.ServerType
        settings.CountryType = MyBase.SystemDefault.CountryType
        settings.SystemModelNo = MyBase.SystemDefault.ModelNo
        Midarel.SFC.Utility.SettingUtility.InitializeSystemSetting(settings)
        Using excel As New ExcelController()
          Try
            ' An IO failure while opening is rewrapped as ApplicationException so the outer
            ' handler reports its message like any validation error.
            excel.Load(openPath)
          Catch ex As System.IO.IOException
            Throw New ApplicationException(ex.Message, ex.InnerException)
          End Try

          'テンプレートチェック
          Me.CheckSheetSetting(excel)

          'Step-2: シートを読み込む
          Me.SetProgress()
          Utility.SettingUtility.InitializeServerSetting(settings)
          ' Resets the network interface bookkeeping: the interfaceno column claims
          ' TcsNetInterface slots by finding the first one whose InterfaceNo is 0 and counts them
          ' in TcsNetCount, so both must start clear.
          settings.ControllerSetting.TcsNetCount = 0
          settings.ControllerSetting.TcsNetInterface(0).InterfaceNo = 0
          Dim template As TemplateEntity = TemplateCollection.GetTemplate(SheetFormatName)

          ' Header and body are read in that order into the same settings object.
          Me.GetCheckHeader(excel, settings, template)
          Me.GetCheckBody(excel, settings, template)
        End Using
        ' Published only after both header and body pass every check.
        Me._settings = settings
        Me.OnProcessStateChange(ProcessState.Completed)

      Catch aex As ApplicationException
        Me.OnProcessStateChange(ProcessState.Error, aex.Message)
      Catch ex As Exception
        Me.OnProcessStateChange(ProcessState.Error, ex)
      End Try
    End Sub

#Region " シート（Body部）の読み込み  -------------------------------------------------------------"
    ''' <summary>シート（Body部）を読み込む</summary>
    ''' <param name="excel">Excel処理クラス。</param>
    ''' <param name="setting">設定クラス。</param>
    ''' <param name="template">テンプレートクラス。</param>
    Private Sub GetCheckBody(ByVal excel As ExcelController, ByVal setting As Midarel.Entity.Settings, ByVal template As TemplateEntity)
      ' The body format stores the first data row and column in its two sub-values and the field
      ' list as a comma-separated value; column i of a row maps to the field template with key i.
      Dim formatBody As FormatEntity = template.GetTemplate(FormatAreas.Body)
      Dim startRow As Integer = Convert.ToInt32(formatBody.SubValue(0))
      Dim startColumn As Integer = Convert.ToInt32(formatBody.SubValue(1))
      ' Format string for row errors: {0} receives the specific message and {1} the sheet row,
      ' reported as rowIndex + 1.
      Dim messageAddress As String = Me(MessageID.M1833)
      Dim columns() As String = formatBody.Value.Split(","c)

      ' Decided once for the whole sheet; when false the centraladdress column is ignored on every
      ' row.
      Dim activeCentralAddressColumn As Boolean = Me.CheckCentralAddressColumn(excel, template, startRow, Me.MaxRow, startColumn, columns.Length)

      ' First empty row seen, 0 meaning none yet. Empty rows are allowed only as a trailing block,
      ' so data after one raises an error naming that empty row.
      Dim emptyStartRow As Integer = 0
      ' Loops over MaxRowTsc rows but leaves at MaxRow; for TouchScreen128 it stops after 128 rows
      ' and passes MaxRowTsc to SetProgress.
      For rowIndex As Integer = startRow To startRow + TouchScreenExcelManager.MaxRowTsc - 1
        If (startRow + Me.MaxRow <= rowIndex) Then
          MyBase.SetProgress(TouchScreenExcelManager.MaxRowTsc)
          Exit For
        Else
          MyBase.SetProgress(Me(108, CObj(rowIndex - startRow + 1)), True)
        End If

        Dim dataExists As Boolean = False
        ' Emptiness is judged on every column except the first, so a row with only its first cell
        ' filled still counts as empty.
        For columnIndex As Integer = startColumn + 1 To startColumn + columns.Length - 1
          Dim cellValue As Object = excel.GetValue(columnIndex, rowIndex)
          If (cellValue IsNot Nothing) AndAlso (Not String.IsNullOrEmpty(cellValue.ToString)) Then
            dataExists = True
            Exit For
          End If
        Next
        If dataExists = False Then
          If emptyStartRow = 0 Then
            emptyStartRow = rowIndex
          End If
          Continue For
        ElseIf emptyStartRow > 0 Then
          Throw New ApplicationException(Me(MessageID.M1842, CObj(emptyStartRow + 1)))
        End If

        ' Both objects are created in the 'no' branch. Columns are handled in template order and
        ' later branches read fields set by earlier ones, so 'no' must precede any column that
        ' uses indoor or outdoor.
        Dim outdoor As OutdoorSetting = Nothing
        Dim indoor As IndoorSetting = Nothing
        ' Set when the line address matches an outdoor unit already registered; the row then
        ' writes into that shared unit.
        Dim existUnit As Boolean = False
        'レコードオブジェクトのプロパティに値をセットする
        For i As Integer = 0 To columns.Length - 1
          Dim cellValue As Object = excel.GetValue(startColumn + i, rowIndex)

          Dim formatColumn As FormatEntity = template.GetTemplate(FormatAreas.Field, i.ToString)
          If formatColumn Is Nothing Then Continue For
          Dim propertyName As String = formatColumn.Value
          Dim subValues() As String = Nothing
          ' A field value such as 'name,qualifier' carries a qualifier in subValues(1), which the
          ' unitname, builtin and power meter branches read; IndexOf > 0 ignores a leading comma.
          If (propertyName.IndexOf(",") > 0) Then
            subValues = propertyName.Split(","c)
            propertyName = subValues(0)
          End If
          Select Case propertyName.ToLowerInvariant
            Case "no"
              ' Each mandatory column raises message 214 with the 1-based column and row when its
              ' cell is empty.
              If cellValue Is Nothing Then
                Throw New ApplicationException(Me(214, _
                                                  CObj(startColumn + i + 1), CObj(rowIndex + 1)))
              End If
              outdoor = New OutdoorSetting()
              indoor = New IndoorSetting

              ' The row number must lie in 1..MaxRow and be unused. It becomes both ModelNo and
              ' ModelID, and the indoor is added to the zone at once, so later per-interface
              ' counts include it.
              Dim modelNo As Integer = Convert.ToInt32(cellValue)
              If (modelNo < 1 OrElse Me.MaxRow < modelNo OrElse (setting.ZoneSetting.GetIndoorSetting(modelNo) IsNot Nothing)) Then
                Throw New ApplicationException(String.Format(messageAddress, Me(MessageID.M1805, Me(MessageID.M1806)), CObj(rowIndex + 1)))
              Else
                indoor.ModelNo = modelNo
                indoor.ModelID = modelNo
                indoor.DemandNo = setting.ZoneSetting.DemandNo
                indoor.SubTotalZoneLevel = setting.ZoneSetting.SubTotalZoneLevel
                indoor.TallyClassification = setting.ZoneSetting.TallyClassification
                indoor.Server = 0
                outdoor.Server = indoor.Server

                setting.ZoneSetting.Add(indoor)
                ' Kept equal to the zone's indoor list length after every addition.
                setting.SystemSetting.IndoorUnitCount = setting.ZoneSetting.GetIndoorList.Count
              End If
            Case "unitname"
              If cellValue Is Nothing Then
                Throw New ApplicationException(Me(214, _
                                                  CObj(startColumn + i + 1), CObj(rowIndex + 1)))
              End If
              Dim unitname As String = cellValue.ToString
              Dim messageUnitType As Integer = 0
              ' The qualifier decides whether the name goes to the outdoor or the indoor unit and
              ' which label the error message uses.
              Select Case subValues(1).ToLowerInvariant
                Case "outdoor"
                  messageUnitType = 1807
                  outdoor.UnitName = unitname
                Case "indoor"
                  messageUnitType = 1814
                  indoor.UnitName = unitname
              End Select

              ' CheckInputString returns 0 when the text passes, or else a message id that is
              ' formatted with the unit label.
              Dim checkResult As Integer = Me.CheckInputString(unitname, formatColumn)
              If (checkResult > 0) Then
                Throw New ApplicationException(String.Format(messageAddress, Me(checkResult, Me(messageUnitType)), CObj(rowIndex + 1)))
              End If

            Case "combinationmodel"
              If cellValue Is Nothing Then
                Throw New ApplicationException(Me(214, _
                                                  CObj(startColumn + i + 1), CObj(rowIndex + 1)))
              End If
              outdoor.CombinatedModel = cellValue.ToString
              ' When the name is not a known outdoor combination, capacity names of the DigitalIO
              ' indoor model are tried, taking CapacityNo from the matching entry's OutdoorNo
              ' along with its UnitType. The row is rejected only if both lookups fail.
              Dim existCombinationModel As Boolean = Me.SetOutdoorSetting(outdoor)
              If (Not existCombinationModel) Then
                Dim specialOutdoorModel As IndoorModel = Me.Parameter.EquipmentEntity.GetIndoorModel(ModelTypes.DigitalIO)
                If (specialOutdoorModel IsNot Nothing) Then
                  For Each capacity As IndoorCapacity In specialOutdoorModel.Capacity
                    If capacity.Name = outdoor.CombinatedModel Then
                      outdoor.CapacityNo = capacity.OutdoorNo
                      outdoor.UnitType = capacity.UnitType
                      existCombinationModel = True
                      Exit For
                    End If
                  Next
                End If
              End If
              If (Not existCombinationModel) Then
                Throw New ApplicationException(String.Format(messageAddress, Me(MessageID.M1808, outdoor.CombinatedModel), CObj(rowIndex + 1)))
              End If

            Case "modelname"
              If cellValue Is Nothing Then
                Throw New ApplicationException(Me(214, _
                                                  CObj(startColumn + i + 1), CObj(rowIndex + 1)))
              End If

              indoor.ModelName = cellValue.ToString
              Dim capacityNo As Integer = 0
              ' SetIndoorSetting resolves the model name and yields a capacity number; afterwards
              ' the unit type and model type must both be known.
              If (Not Me.SetIndoorSetting(indoor, capacityNo)) Then
                Throw New ApplicationException(String.Format(messageAddress, Me(MessageID.M1809, indoor.ModelName), CObj(rowIndex + 1)))
              ElseIf (indoor.UnitType = UnitTypes.None OrElse indoor.ModelType = ModelTypes.NONE) Then
                Throw New ApplicationException(String.Format(messageAddress, Me(MessageID.M1832, indoor.ModelName), CObj(rowIndex + 1)))
              Else
                ''入力した、capacityNoは型式名の能力リストにない場合
                Dim notExistCombination As Boolean = True
                ' Comparing True against IsCustom, IsGeneric and IsMulti in turn picks the first
                ' flag that is set. Custom and generic indoors need an outdoor of the same kind
                ' with the same capacity number, and a generic DigitalIO indoor must also have the
                ' outdoor's combination name as its model name.
                If (notExistCombination = indoor.IsCustom) Then
                  If ((Not outdoor.IsCustom) OrElse (capacityNo <> outdoor.CapacityNo)) Then
                    Throw New ApplicationException(String.Format(messageAddress, Me(MessageID.M1834, indoor.ModelName), CObj(rowIndex + 1)))
                  End If
                ElseIf (notExistCombination = indoor.IsGeneric) Then
                  If ((Not outdoor.IsGeneric) OrElse (capacityNo <> outdoor.CapacityNo)) Then
                    Throw New ApplicationException(String.Format(messageAddress, Me(MessageID.M1834, indoor.ModelName), CObj(rowIndex + 1)))
                  ElseIf indoor.ModelType = ModelTypes.DigitalIO Then
                    If (outdoor.CombinatedModel <> indoor.ModelName) Then
                      Throw New ApplicationException(String.Format(messageAddress, Me(MessageID.M1834, indoor.ModelName), CObj(rowIndex + 1)))
                    End If
                  End If
                ElseIf (notExistCombination = indoor.IsMulti) Then
                  ' For multi indoors the capacity's UnitType acts as a bit set that must contain
                  ' every bit of the outdoor's UnitType: capacity 6 with outdoor 2 passes (6 And 2
                  ' = 2), capacity 4 with outdoor 2 fails. The error names both models, falling
                  ' back to the enum text when a model entry is missing.
                  If ((Me.Parameter.EquipmentEntity.GetIndoorCapacity(Convert.ToInt32(indoor.ModelType), indoor.CapacityNo).UnitType And outdoor.UnitType) <> outdoor.UnitType) Then
                    Dim indoorModelEntry As IndoorModel = _
                     Me.Parameter.EquipmentEntity.GetIndoorModel(Convert.ToInt32(indoor.ModelType))

                    Dim outdoorModelEntry As OutdoorModel = _
                     Me.Parameter.EquipmentEntity.GetOutdoorModel(Convert.ToInt32(outdoor.UnitType))

                    Throw New ApplicationException(String.Format(messageAddress, Me(241, _
                                                                                    If(outdoorModelEntry Is Nothing, outdoor.UnitType.ToString(), outdoorModelEntry.Name), outdoor.ModelName, _
                                                                                    If(indoorModelEntry Is Nothing, indoor.ModelType.ToString(), indoorModelEntry.Name), indoor.ModelName), CObj(rowIndex + 1)))
                  End If
                End If
                ' The indoor takes the outdoor's unit type once the pairing is accepted.
                indoor.UnitType = outdoor.UnitType

                If indoor.ModelType = ModelTypes.DigitalIO Then
                  ' The capacity number splits into a DigitalIO interface number and a channel:
                  ' with CapacityNo 27, (27 - 7) \ 12 + 1 = 2 and (27 - 7) Mod 12 = 8.
                  Dim ioGroupAddress As Integer = (indoor.CapacityNo - 7) \ 12 + 1
                  Dim ioGroup As Integer = (indoor.CapacityNo - 7) Mod 12
                  Dim interfaceIndex As Integer = 0
                  Dim [interface] As RelayInterface = Nothing
                  ' interfaceIndex is the 1-based position of the matching interface in the array.
                  For Each relay As RelayInterface In setting.ControllerSetting.DigitalIOInterface()
                    interfaceIndex += 1
                    If (relay.InterfaceNo = ioGroupAddress) Then
                      [interface] = relay
                      Exit For
                    End If
                  Next
                  ' No interface has that number yet, so the next unused slot (at DigitalIOCount)
                  ' is claimed and numbered; its 1-based index is the new count.
                  If ([interface] Is Nothing) Then
                    [interface] = setting.ControllerSetting.DigitalIOInterface(setting.ControllerSetting.DigitalIOCount)
                    setting.ControllerSetting.DigitalIOCount += 1
                    interfaceIndex = setting.ControllerSetting.DigitalIOCount
                    [interface].InterfaceNo = ioGroupAddress
                  End If

                  Dim ioChannel As Channel = [interface].Channels(ioGroup)
                  ' Each such channel may serve only one unit. CapacityNo is then replaced by the
                  ' interface unique number built from the controller number, the 0-based
                  ' interface index, the channel and the DigitalIO type.
                  If ioChannel.IOFunction <> IOFunctions.NONE Then
                    Throw New ApplicationException(String.Format(messageAddress, Me(MessageID.M1823), CObj(rowIndex + 1)))
                  End If
                  ioChannel.IOFunction = IOFunctions.General
                  indoor.CapacityNo = setting.GetInterfaceUniqueNo(setting.ControllerSetting.No, interfaceIndex - 1, ioGroup, IFFunctions.DigitalIO)
                End If
              End If
            Case "interfaceno"
              If cellValue Is Nothing Then
                Throw New ApplicationException(Me(214, _
                                                  CObj(startColumn + i + 1), CObj(rowIndex + 1)))
              End If

              ' A non-numeric value becomes -1 so the range check below rejects it.
              If Not Integer.TryParse(cellValue.ToString, indoor.InterfaceNo) Then
                indoor.InterfaceNo = -1
              End If
              outdoor.InterfaceNo = indoor.InterfaceNo
              ' Uses the ModelType resolved earlier in this row; for non-DigitalIO units the
              ' number must lie within 1..TcsNetInterface.Length.
              If (indoor.ModelType <> ModelTypes.DigitalIO) Then
                If (indoor.InterfaceNo < 1 OrElse setting.ControllerSetting.TcsNetInterface.Length < indoor.InterfaceNo) Then
                  Throw New ApplicationException(String.Format(messageAddress, Me(MessageID.M1805, Me(273)), CObj(rowIndex + 1)))
                End If

                ' Registers the interface number: stop if a slot already holds it, otherwise claim
                ' the first slot still at 0 and increment TcsNetCount.
                For Each net As RelayInterface In setting.ControllerSetting.TcsNetInterface
                  If net.InterfaceNo = indoor.InterfaceNo Then
                    Exit For
                  ElseIf net.InterfaceNo = 0 Then
                    net.InterfaceNo = indoor.InterfaceNo
                    setting.ControllerSetting.TcsNetCount += 1
                    Exit For
                  End If
                Next

                ' The count includes the current indoor, added in the 'no' branch, so at most
                ' MaxLineIndoorTsc indoors can share a server and interface.
                If setting.ZoneSetting.GetindoorListToInterface(indoor.Server, indoor.InterfaceNo).Count > TouchScreenExcelManager.MaxLineIndoorTsc Then
                  Throw New ApplicationException(String.Format(messageAddress, Me(275, Me(273), TouchScreenExcelManager.MaxLineIndoorTsc), CObj(rowIndex + 1)))
                End If
              Else
                ' For DigitalIO the expected number comes from whatever indoor.CapacityNo holds
                ' now, which is the unique number written in the modelname branch if that column
                ' came first. Index (CapacityNo - 7) \ 12 selects a DigitalIO interface, and the
                ' cell must equal DioInterfaceNoBase + its InterfaceNo - 1.
                Dim groupAddress As Integer = (indoor.CapacityNo - 7) \ 12
                Dim dioInterfaceNo As Integer = TouchScreenExcelManager.DioInterfaceNoBase + setting.ControllerSetting.DigitalIOInterface(groupAddress).InterfaceNo - 1
                If indoor.InterfaceNo <> dioInterfaceNo Then
                  Throw New ApplicationException(String.Format(messageAddress, Me(MessageID.M1805, Me(273)), CObj(rowIndex + 1)))
                End If
              End If

            Case "centraladdress"
              If activeCentralAddressColumn Then
                If cellValue Is Nothing Then
                  Throw New ApplicationException(Me(214, _
                                                    CObj(startColumn + i + 1), CObj(rowIndex + 1)))
                End If
                If Not Integer.TryParse(cellValue.ToString, indoor.CentralAddress) Then
                  indoor.CentralAddress = -1
                End If
                ' 0 is allowed and means no central address; any positive value turns on the
                ' central address check option.
                If (indoor.CentralAddress < 0 OrElse TouchScreenExcelManager.MaxLineIndoorTsc < indoor.CentralAddress) Then
                  Throw New ApplicationException(String.Format(messageAddress, Me(MessageID.M1805, Me(MessageID.M1830)), CObj(rowIndex + 1)))
                End If
                If (0 < indoor.CentralAddress) Then
                  setting.OptionSetting.CentralAddresCheck = True
                End If
              End If

            Case "lineaddress"
              If cellValue Is Nothing Then
                Throw New ApplicationException(Me(214, _
                                                  CObj(startColumn + i + 1), CObj(rowIndex + 1)))
              End If
              If Not Integer.TryParse(cellValue.ToString, indoor.LineAddress) Then
                indoor.LineAddress = -1
              End If
              outdoor.LineAddress = indoor.LineAddress

              Dim lineAddressMin As Integer = 0
              Dim lineAddressMax As Integer = 0

              ' The first matching kind decides the range; a multi indoor with line address 29 is
              ' rejected even though the custom range would allow it.
              If indoor.IsMulti Then
                lineAddressMin = TouchScreenExcelManager.MultiLineAddressMinimum
                lineAddressMax = TouchScreenExcelManager.MultiLineAddressMaximum
              ElseIf indoor.IsCustom Then
                lineAddressMin = TouchScreenExcelManager.CustomLineAddressMinimum
                lineAddressMax = TouchScreenExcelManager.CustomLineAddressMaximum
              ElseIf indoor.ModelType = ModelTypes.DigitalIO Then
                lineAddressMin = TouchScreenExcelManager.DioLineAddressMaxMin
                lineAddressMax = TouchScreenExcelManager.DioLineAddressMaxMin
              ElseIf indoor.IsGeneric Then
                lineAddressMin = TouchScreenExcelManager.OtherLineAddressMinimum
                lineAddressMax = TouchScreenExcelManager.OtherLineAddressMaximum
              Else
                lineAddressMin = TouchScreenExcelManager.LineAddressMinimum
                lineAddressMax = TouchScreenExcelManager.LineAddressMaximum
              End If

              If (indoor.LineAddress < lineAddressMin OrElse lineAddressMax < indoor.LineAddress) Then
                Throw New ApplicationException(String.Format(messageAddress, Me(MessageID.M1805, Me(MessageID.M1811)), CObj(rowIndex + 1)))
              End If

              ' Only units that are neither custom nor generic share outdoor units by line
              ' address; custom and generic rows keep their own outdoor object, which never enters
              ' OutdoorSettings here.
              If Not (indoor.IsCustom OrElse indoor.IsGeneric) Then
                ' An outdoor already registered on the same server, interface and line address
                ' must have the same unit name and combination model.
                For Each existOutdoor As OutdoorSetting In setting.OutdoorSettings.GetOutdoorListToInterface(outdoor.Server, outdoor.InterfaceNo)
                  If (existOutdoor.LineAddress = outdoor.LineAddress) Then
                    If (existOutdoor.UnitName <> outdoor.UnitName) Then
                      Throw New ApplicationException(String.Format(messageAddress, Me(MessageID.M1812, Me(MessageID.M1807)), CObj(rowIndex + 1)))
                    ElseIf (existOutdoor.CombinatedModel <> outdoor.CombinatedModel) Then
                      Throw New ApplicationException(String.Format(messageAddress, Me(MessageID.M1812, Me(MessageID.M1813)), CObj(rowIndex + 1)))
                    End If
                  End If
                Next

                ' Reuses the registered outdoor for the rest of the row, so the power meter
                ' columns compare against its existing channel.
                For Each outdoorItem As OutdoorSetting In setting.OutdoorSettings
                  If (outdoorItem.Server = outdoor.Server) AndAlso (outdoorItem.InterfaceNo = outdoor.InterfaceNo) AndAlso (outdoorItem.LineAddress = outdoor.LineAddress) Then
                    outdoor = outdoorItem
                    existUnit = True
                    Exit For
                  End If
                Next
                If Not existUnit Then
                  ' Numbering starts from GetNewUnitNo - 1 and, if that unit exists, steps past it
                  ' by the length of its combination model name; GetNewUnitNo 4 with unit 3
                  ' holding a 3-character name gives No 7.
                  Dim unitNo As Integer = setting.OutdoorSettings.GetNewUnitNo - 1
                  Dim existOutdoor As OutdoorSetting = setting.OutdoorSettings.GetOutdoorSetting(unitNo)
                  If existOutdoor IsNot Nothing Then
                    unitNo += existOutdoor.CombinatedModel.Length
                  End If
                  outdoor.No = unitNo + 1

                  setting.OutdoorSettings.Add(outdoor)
                  ' Checked after adding, so exactly MaxLineOutdoorTsc outdoors per interface are
                  ' allowed.
                  If (setting.OutdoorSettings.GetOutdoorListToInterface(outdoor.Server, outdoor.InterfaceNo).Count > TouchScreenExcelManager.MaxLineOutdoorTsc) Then
                    Throw New ApplicationException(String.Format(messageAddress, Me(274, Me(273), TouchScreenExcelManager.MaxLineOutdoorTsc), CObj(rowIndex + 1)))
                  End If
                End If
              End If

            Case "modelno"
              If cellValue Is Nothing Then
                Throw New ApplicationException(Me(214, _
                                                  CObj(startColumn + i + 1), CObj(rowIndex + 1)))
              End If
              ' Overwrites the row number that the 'no' branch stored in ModelNo; ModelID keeps
              ' the row number for parent links.
              If Not Integer.TryParse(cellValue.ToString, indoor.ModelNo) Then
                indoor.ModelNo = -1
              End If

              Select Case indoor.ModelType
                Case ModelTypes.DigitalIO
                  ' For DigitalIO the model number is fixed by the channel part of CapacityNo as
                  ' (CapacityNo - 7) Mod 12 - 7, so a remainder of 8 requires model number 1.
                  Dim ioUnitGroupAddress As Integer = (indoor.CapacityNo - 7) Mod 12 - 7
                  If ioUnitGroupAddress <> indoor.ModelNo Then
                    Throw New ApplicationException(String.Format(messageAddress, Me(MessageID.M1805, Me(MessageID.M1831)), CObj(rowIndex + 1)))
                  End If
                Case Else
                  If indoor.ModelNo < 1 OrElse indoor.ModelNo > TouchScreenExcelManager.MaxLineIndoorTsc Then
                    Throw New ApplicationException(String.Format(messageAddress, Me(MessageID.M1805, Me(MessageID.M1831)), CObj(rowIndex + 1)))
                  Else
                    ' Otherwise the number lies in 1..MaxLineIndoorTsc, and no other indoor on the
                    ' same server and interface may have the same line address and model number.
                    For Each indoorItem As IndoorSetting In setting.ZoneSetting.GetindoorListToInterface(indoor.Server, indoor.InterfaceNo)
                      If (Not indoorItem.Equals(indoor)) AndAlso indoorItem.LineAddress = indoor.LineAddress AndAlso indoorItem.ModelNo = indoor.ModelNo Then
                        Throw New ApplicationException(String.Format(messageAddress, Me(235), CObj(rowIndex + 1)))
                      End If
                    Next
                  End If
              End Select

            Case "floor", "tenant", "area"
              'ゾーン名（階・テナント名・エリア名）
              If cellValue Is Nothing Then
                Throw New ApplicationException(Me(214, _
                                                  CObj(startColumn + i + 1), CObj(rowIndex + 1)))
              End If
              Dim zoneName As String = cellValue.ToString
              Dim zoneNames As ZoneNameCollection = Nothing
              Dim messageZoneType As Integer = 1
              Dim isMonthlyReportTenant As Boolean = False
              ' Chooses the name collection, the label for messages and whether new tenant names
              ' are mirrored into the monthly report list.
              Select Case propertyName.ToLowerInvariant
                Case "floor"
                  zoneNames = setting.ZoneNameSetting.FloorNames
                  messageZoneType = 256
                Case "tenant"
                  zoneNames = setting.ZoneNameSetting.TenantNames
                  messageZoneType = 1816
                  isMonthlyReportTenant = True
                Case "area"
                  zoneNames = setting.ZoneNameSetting.AreaNames
                  messageZoneType = 1817
              End Select

              Dim checkResult As Integer = Me.CheckInputString(zoneName, formatColumn)
              If (checkResult > 0) Then
                ' Message 208 from the check is reported as 213 for zone names.
                If (checkResult = 208) Then
                  checkResult = 213
                End If
                Throw New ApplicationException(String.Format(messageAddress, Me(checkResult, Me(messageZoneType)), CObj(rowIndex + 1)))
              End If

              ' The indoor property receiving the name number is the field name plus 'No', set by
              ' reflection.
              Dim noPropertyName As String = String.Format("{0}No", propertyName)
              Dim zoneNoExist As Boolean = False
              For Each zoneNameItem As ZoneNameEntity In zoneNames
                If (zoneNameItem.Name = zoneName) Then
                  VALRIVIA.Framework.Util.ReflectionUtils.SetPropertyValue(noPropertyName, indoor, CObj(zoneNameItem.No))
                  zoneNoExist = True
                  Exit For
                End If
              Next

              If zoneNoExist Then Continue For

              ' Names are numbered in order of first appearance from 1 upward, so the collection
              ' count equals the highest number; the Last...NameNo options at the end depend on
              ' this.
              Dim zoneNameCell As New ZoneNameEntity(zoneNames.Count + 1)
              zoneNameCell.Name = zoneName
              zoneNames.Add(zoneNameCell)

              VALRIVIA.Framework.Util.ReflectionUtils.SetPropertyValue(noPropertyName, indoor, CObj(zoneNameCell.No))

              ' A new tenant also gets a monthly report entry with the same number, linked back
              ' through MonthlyReportTenantNo; an existing tenant was mirrored when first seen.
              If isMonthlyReportTenant Then
                Dim monthlyNameCell As New ZoneNameEntity(zoneNameCell.No)
                monthlyNameCell.Name = zoneNameCell.Name
                setting.ZoneNameSetting.MonthlyReportTenants.Add(monthlyNameCell)
                zoneNameCell.MonthlyReportTenantNo = monthlyNameCell.No
              End If
            Case "builtin"
              ' Built-in I/O is optional: an empty cell skips the column.
              If cellValue Is Nothing Then Continue For
              Dim messageChannelID As Integer = 1
              Dim ioFunction As IOFunctions = IOFunctions.NONE
              Select Case subValues(1).ToLowerInvariant
                Case "doorlock"
                  ioFunction = IOFunctions.DoorLock
                  messageChannelID = 1818
                Case "firealarm"
                  ioFunction = IOFunctions.FireAlarm
                  messageChannelID = 1819
              End Select
              'ポートNo
              Dim interfaceNo As Integer = 0
              ' The cell is a built-in port number from 1 to 3; using one enables built-in
              ' controller I/O.
              If (Not Integer.TryParse(cellValue.ToString, interfaceNo) _
                  OrElse interfaceNo < 1 OrElse 3 < interfaceNo) Then
                Throw New ApplicationException(String.Format(messageAddress, Me(MessageID.M1822, Me(messageChannelID)), CObj(rowIndex + 1)))
              End If
              setting.SystemSetting.ControllerBuiltInIO = Permissions.Allowed
              Dim builtInChannel As Channel = setting.ControllerBuildInSetting.IOInterface(interfaceNo - 1).Channels(0)
              ' Channel 0 of the port is claimed for the function, or must already carry the same
              ' function. The unique number uses interface index 0 and the port index.
              If (builtInChannel.IOFunction = IOFunctions.NONE) Then
                builtInChannel.IOFunction = ioFunction
              ElseIf builtInChannel.IOFunction <> ioFunction Then
                Throw New ApplicationException(String.Format(messageAddress, Me(MessageID.M1840), CObj(rowIndex + 1)))
              End If
              Dim uniqueNo As Integer = setting.GetInterfaceUniqueNo(setting.ControllerSetting.No, 0, interfaceNo - 1, _
                                                                     IFFunctions.ControllerIO)
              VALRIVIA.Framework.Util.ReflectionUtils.SetPropertyValue(String.Format("{0}Channel", subValues(1)), indoor, CObj(uniqueNo))

            Case "doorlock", "firealarm", "powermeter"
              '空で有る場合の処理
              Dim isIndoor As Boolean = True
              ' Without a qualifier the column belongs to the indoor; an 'outdoor' qualifier
              ' targets the outdoor power meter.
              If subValues IsNot Nothing Then
                If (subValues(1).ToLowerInvariant = "outdoor") Then
                  isIndoor = False
                End If
              End If

              ' For an outdoor column, rows sharing an outdoor must agree: an empty cell is an
              ' error if the shared unit already has a power meter, and a filled cell is an error
              ' if a reused unit has none.
              If cellValue Is Nothing Then
                If (Not isIndoor) AndAlso (outdoor.PowerMeterChannel <> 0) Then
                  Throw New ApplicationException(String.Format(messageAddress, Me(MessageID.M1812, Me(MessageID.M1820)), CObj(rowIndex + 1)))
                Else
                  Continue For
                End If
              Else
                If (Not isIndoor) AndAlso (existUnit) AndAlso outdoor.PowerMeterChannel = 0 Then
                  Throw New ApplicationException(String.Format(messageAddress, Me(MessageID.M1812, Me(MessageID.M1820)), CObj(rowIndex + 1)))
                End If
              End If

              'ポート番号
              Dim interfaceData As String = cellValue.ToString
              Dim relayInterfaces As RelayInterface() = Nothing
              Dim messageChannelID As Integer = 1
              Dim ioFunction As IOFunctions = IOFunctions.NONE
              Dim interfaceType As IFFunctions = IFFunctions.NONE
              Dim groupAddressMaximum As Integer = 0

              Select Case propertyName.ToLowerInvariant
                Case "doorlock"
                  relayInterfaces = setting.ControllerSetting.DigitalIOInterface
                  ioFunction = IOFunctions.DoorLock
                  interfaceType = IFFunctions.DigitalIO
                  groupAddressMaximum = relayInterfaces.Length
                  messageChannelID = 1818

                  ' An indoor may carry only one door lock channel, including one already set by a
                  ' built-in column.
                  If (indoor.DoorLockChannel <> 0) Then
                    Throw New ApplicationException(String.Format(messageAddress, Me(MessageID.M1841, Me(messageChannelID)), CObj(rowIndex + 1)))
                  End If

                Case "firealarm"
                  relayInterfaces = setting.ControllerSetting.DigitalIOInterface
                  ioFunction = IOFunctions.FireAlarm
                  interfaceType = IFFunctions.DigitalIO
                  groupAddressMaximum = relayInterfaces.Length
                  messageChannelID = 1819

                  ' When CountryType is Other the fire alarm column is skipped entirely.
                  If setting.CountryType = CountryTypes.Other Then
                    Continue For
                  End If
                  If (indoor.FireAlarmChannel <> 0) Then
                    Throw New ApplicationException(String.Format(messageAddress, Me(MessageID.M1841, Me(messageChannelID)), CObj(rowIndex + 1)))
                  End If

                Case "powermeter"
                  ' For CountryType Other on TouchScreen1Series or TouchScreen128 the built-in
                  ' pulse interfaces are used, otherwise the controller's. The interface number
                  ' limit is always the controller's pulse interface count, and new slots are
                  ' counted in ControllerSetting.PulseCount either way.
                  If (setting.CountryType = CountryTypes.Other) Then
                    If (setting.SystemType = SystemTypes.TouchScreen1Series OrElse setting.SystemType = SystemTypes.TouchScreen128) Then
                      relayInterfaces = setting.ControllerBuildInSetting.PulseInterface
                    Else
                      relayInterfaces = setting.ControllerSetting.PulseInterface
                    End If
                  Else
                    relayInterfaces = setting.ControllerSetting.PulseInterface
                  End If
                  ioFunction = IOFunctions.PowerMeter
                  interfaceType = IFFunctions.Pulse
                  groupAddressMaximum = setting.ControllerSetting.PulseInterface.Length
                  messageChannelID = 1820

              End Select

              ' After the format check the address reads 'interface-channel': '2-5' gives
              ' interface 2 and channel 5, each then checked against its range.
              If (Not Me.CheckInterfaceAddress(interfaceData)) Then
                Throw New ApplicationException(String.Format(messageAddress, Me(MessageID.M1828, Me(messageChannelID)), CObj(rowIndex + 1)))
              End If

              Dim addressData() As String = interfaceData.Split("-"c)
              Dim interfaceAddress As Integer = Convert.ToInt32(addressData(0))
              Dim ioAddress As Integer = Convert.ToInt32(addressData(1))
              If ((interfaceAddress < 1) OrElse (groupAddressMaximum < interfaceAddress)) Then
                Throw New ApplicationException(String.Format(messageAddress, Me(MessageID.M1821, Me(messageChannelID)), CObj(rowIndex + 1)))
              ElseIf (ioAddress < 1) OrElse (ioAddress > TouchScreenExcelManager.MaxIoInputChannelTsc) Then
                Throw New ApplicationException(String.Format(messageAddress, Me(MessageID.M1822, Me(messageChannelID)), CObj(rowIndex + 1)))
              End If

              Dim ioInterface As RelayInterface = Nothing
              Dim ioChannel As Channel = Nothing
              Dim interfaceIndex As Integer = 0

              For Each relay As RelayInterface In relayInterfaces
                interfaceIndex += 1
                If (relay.InterfaceNo = interfaceAddress) Then
                  ioInterface = relay
                  Exit For
                End If
              Next

              ' An unseen interface number claims the next free slot in the chosen array, counted
              ' by PulseCount or DigitalIOCount; interfaceIndex becomes the new count so it stays
              ' 1-based.
              If ioInterface Is Nothing Then
                Select Case interfaceType
                  Case IFFunctions.Pulse
                    ioInterface = relayInterfaces(setting.ControllerSetting.PulseCount)
                    setting.ControllerSetting.PulseCount += 1
                    interfaceIndex = setting.ControllerSetting.PulseCount
                  Case IFFunctions.DigitalIO
                    ioInterface = relayInterfaces(setting.ControllerSetting.DigitalIOCount)
                    setting.ControllerSetting.DigitalIOCount += 1
                    interfaceIndex = setting.ControllerSetting.DigitalIOCount
                End Select
                ioInterface.InterfaceNo = interfaceAddress
              End If

              ioChannel = ioInterface.Channels(ioAddress - 1)
              ' Several rows may share a channel only when they use it for the same function.
              If ioChannel.IOFunction = IOFunctions.NONE Then
                ioChannel.IOFunction = ioFunction
              ElseIf ioChannel.IOFunction <> ioFunction Then
                Throw New ApplicationException(String.Format(messageAddress, Me(MessageID.M1823), CObj(rowIndex + 1)))
              End If
              Dim uniqueNo As Integer = _
               setting.GetInterfaceUniqueNo(setting.ControllerSetting.No, interfaceIndex - 1, ioAddress - 1, interfaceType)
              Dim channelPropertyName As String = String.Format("{0}Channel", propertyName)
              ' Indoor channels are set directly; an outdoor's power meter is set once, and every
              ' later row on that outdoor must give the same unique number.
              If (isIndoor) Then
                VALRIVIA.Framework.Util.ReflectionUtils.SetPropertyValue(channelPropertyName, indoor, CObj(uniqueNo))
              Else
                If (outdoor.PowerMeterChannel = 0) Then
                  VALRIVIA.Framework.Util.ReflectionUtils.SetPropertyValue(channelPropertyName, outdoor, CObj(uniqueNo))
                ElseIf outdoor.PowerMeterChannel <> uniqueNo Then
                  Throw New ApplicationException(String.Format(messageAddress, Me(MessageID.M1812, Me(MessageID.M1820)), CObj(rowIndex + 1)))
                End If
              End If

            Case "parentid"
              '親コントローラーNo.
              If cellValue Is Nothing Then
                Throw New ApplicationException(Me(214, _
                                                  CObj(startColumn + i + 1), CObj(rowIndex + 1)))
              End If
              ' ParentID must be an integer, and 0 for DigitalIO units; its range is checked after
              ' all rows.
              If Not Integer.TryParse(cellValue.ToString, indoor.ParentID) Then
                Throw New ApplicationException(String.Format(messageAddress, Me(MessageID.M1805, Me(MessageID.M1824)), CObj(rowIndex + 1)))
              ElseIf (indoor.ModelType = ModelTypes.DigitalIO AndAlso indoor.ParentID <> 0) Then
                Throw New ApplicationException(String.Format(messageAddress, Me(MessageID.M1805, Me(MessageID.M1824)), CObj(rowIndex + 1)))
              End If

            Case Else
              If cellValue Is Nothing Then
                Throw New ApplicationException(Me(214, _
                                                  CObj(startColumn + i + 1), CInt(rowIndex + 1)))
              End If
              ' Any other field is converted to the template's declared type and written to the
              ' indoor property of the same name.
              Dim prop As Object = Me.ConvertValue(cellValue.ToString, formatColumn.Type)
              VALRIVIA.Framework.Util.ReflectionUtils.SetPropertyValue(propertyName, indoor, CObj(prop))
          End Select
        Next

        ' Except for multi units, the indoor's power meter channel must equal its outdoor's; both
        ' stay 0 when neither is given.
        If Not indoor.IsMulti Then
          If indoor.PowerMeterChannel <> outdoor.PowerMeterChannel Then
            Throw New ApplicationException(String.Format(messageAddress, Me(MessageID.M1837), CObj(rowIndex + 1)))
          End If
        End If
      Next

      'ここで、すべてのゾーン名を読み込んでいるので
      'ゾーン名称も考慮した上で集合チェックを行う
      '集計親と子との集合チェック
      '同じインターフェイスNo・アドレスの室内機がある
      Me.SetProgress(Me(109), True)
      ' Whole-list checks run only after every row is in, since a parent may appear after its
      ' children. Errors here report the row as startRow plus the indoor's No.
      Dim indoorList As List(Of IndoorSetting) = setting.ZoneSetting.GetIndoorList
      For Each indoorData As IndoorSetting In indoorList
        ' childCount starts at 0 for parents and -1 for others, so the group type test below can
        ' tell 'not a parent' (-1) from 'parent without children' (0).
        Dim childCount As Integer = 0
        Dim existParent As Boolean = indoorData.IsParent
        If (Not indoorData.IsParent) Then
          childCount = -1
        End If

        ' ParentID must lie in 0..MaxRow.
        If (indoorData.ParentID < 0 OrElse indoorData.ParentID > Me.MaxRow) Then
          Throw New ApplicationException(String.Format(messageAddress, Me(MessageID.M1805, Me(MessageID.M1824)), CObj(startRow + indoorData.No)))
        End If

        For Each settingIndoor As IndoorSetting In indoorList
          If (indoorData IsNot settingIndoor) Then
            ' Two parents on the same server and interface may not share a positive central
            ' address.
            If ((indoorData.Server = settingIndoor.Server) AndAlso (indoorData.InterfaceNo = settingIndoor.InterfaceNo)) Then
              If indoorData.IsParent AndAlso settingIndoor.IsParent Then
                If indoorData.CentralAddress > 0 AndAlso settingIndoor.CentralAddress > 0 Then
                  If indoorData.CentralAddress = settingIndoor.CentralAddress Then
                    Throw New ApplicationException(String.Format(messageAddress, Me(278), CObj(startRow + settingIndoor.No)))
                  End If
                End If
              End If
            End If

            ' A unit whose ParentID equals this parent's ModelID is its child. Both must be multi
            ' units, and the child must match the parent's central address, zone names and I/O
            ' channels; only the first difference is reported.
            If indoorData.IsParent AndAlso indoorData.ModelID = settingIndoor.ParentID Then
              If Not indoorData.IsMulti Then
                Throw New ApplicationException(String.Format(messageAddress, Me(MessageID.M1838), CObj(startRow + settingIndoor.No)))
              ElseIf Not settingIndoor.IsMulti Then
                Throw New ApplicationException(String.Format(messageAddress, Me(MessageID.M1839), CObj(startRow + settingIndoor.No)))
              End If
              childCount += 1
              If indoorData.CentralAddress <> settingIndoor.CentralAddress Then
                Throw New ApplicationException(String.Format(messageAddress, Me(MessageID.M1825, Me(MessageID.M1830)), CObj(startRow + settingIndoor.No)))
              End If
              Dim OtherType As Integer = 0
              Select Case True
                Case Not indoorData.FloorNo = settingIndoor.FloorNo
                  OtherType = 256
                Case Not indoorData.TenantNo = settingIndoor.TenantNo
                  OtherType = 1816
                Case Not indoorData.AreaNo = settingIndoor.AreaNo
                  OtherType = 1817
                Case Not indoorData.DoorLockChannel = settingIndoor.DoorLockChannel
                  OtherType = 1818
                Case Not indoorData.FireAlarmChannel = settingIndoor.FireAlarmChannel
                  OtherType = 1819
                Case Not indoorData.PowerMeterChannel = settingIndoor.PowerMeterChannel
                  OtherType = 1820
              End Select
              If OtherType > 0 Then
                Throw New ApplicationException(String.Format(messageAddress, Me(MessageID.M1825, Me(OtherType)), CObj(startRow + settingIndoor.No)))
              End If
            End If
            ' A non-parent may not be named as a parent by another unit; a non-parent is satisfied
            ' once some unit's ModelID equals its ParentID.
            If (Not indoorData.IsParent) AndAlso indoorData.ModelID = settingIndoor.ParentID Then
              Throw New ApplicationException(String.Format(messageAddress, Me(MessageID.M1835), CObj(startRow + settingIndoor.No)))
            ElseIf (Not indoorData.IsParent) AndAlso indoorData.ParentID = settingIndoor.ModelID Then
              existParent = True
            End If
          End If
        Next
        If Not existParent Then
          Throw New ApplicationException(String.Format(messageAddress, Me(MessageID.M1829, _
                                                                          CObj(indoorData.ParentID)), CObj(startRow + indoorData.No)))
        End If

        ' Group type must agree with the children counted. Individual needs a parent with none
        ' (childCount 0), Parent needs 1 to 7, and Child needs a non-parent (childCount -1). A
        ' parent with 3 children passes as Parent but fails as Individual.
        Select Case indoorData.GroupType
          Case GroupTypes.Individual
            If childCount <> 0 Then
              Throw New ApplicationException(String.Format(messageAddress, Me(MessageID.M1826), CObj(startRow + indoorData.No)))
            End If
          Case GroupTypes.Parent
            If childCount < 1 Then
              Throw New ApplicationException(String.Format(messageAddress, Me(MessageID.M1826), CObj(startRow + indoorData.No)))
            ElseIf 7 < childCount Then
              Throw New ApplicationException(String.Format(messageAddress, Me(246), CObj(startRow + indoorData.No)))
            End If
          Case GroupTypes.Child
            If -1 < childCount Then
              Throw New ApplicationException(String.Format(messageAddress, Me(MessageID.M1826), CObj(startRow + indoorData.No)))
            End If
        End Select
        '制御DOの重複チェック
        If indoorData.ModelType = ModelTypes.DigitalIO Then
          ' For DigitalIO units the channel part of CapacityNo, minus 8 and minus 4, names two
          ' further channels on the same interface that must be unused; a remainder of 8 gives
          ' channels 0 and 4.
          Dim groupAddress As Integer = (indoorData.CapacityNo - 7) \ 12
          Dim ioGroup As Integer = (indoorData.CapacityNo - 7) Mod 12
          If setting.ControllerSetting.DigitalIOInterface(groupAddress).Channels(ioGroup - 8).IOFunction <> IOFunctions.NONE Then
            Throw New ApplicationException(String.Format(messageAddress, Me(MessageID.M1823), CObj(startRow + indoorData.No)))
          End If
          If setting.ControllerSetting.DigitalIOInterface(groupAddress).Channels(ioGroup - 4).IOFunction <> IOFunctions.NONE Then
            Throw New ApplicationException(String.Format(messageAddress, Me(MessageID.M1823), CObj(startRow + indoorData.No)))
          End If
        End If
      Next

      '親室内機が存在しない室外機がある。（上の室内機１つが絶対に接続しなければエラー）
      For Each existOutdoor As OutdoorSetting In setting.OutdoorSettings
        ' The flag starts True and is cleared by any connected parent indoor, so it stays True
        ' only when the outdoor has no parent indoor; the error points at the first connected
        ' indoor's row.
        Dim connectedIndoors As List(Of IndoorSetting) = setting.ZoneSetting.GetConnectedIndoorList(existOutdoor, False)
        Dim existParentIndoor As Boolean = True
        For Each indoor As IndoorSetting In connectedIndoors
          If indoor.IsParent Then existParentIndoor = False
        Next
        If existParentIndoor Then
          Throw New ApplicationException(String.Format(messageAddress, Me(244), CInt(startRow + connectedIndoors.Item(0).No)))
        End If
      Next

      ' Name counts are checked once at the end against the per-type limits.
      If setting.ZoneNameSetting.FloorNames.Count > TouchScreenExcelManager.FloorMaxNamesTsc Then
        Throw New ApplicationException(Me(MessageID.M1827, Me(256)))
      End If
      If setting.ZoneNameSetting.TenantNames.Count > TouchScreenExcelManager.TenantMaxNamesTsc Then
        Throw New ApplicationException(Me(MessageID.M1827, Me(MessageID.M1816)))
      End If
      If setting.ZoneNameSetting.AreaNames.Count > TouchScreenExcelManager.AreaMaxNamesTsc Then
        Throw New ApplicationException(Me(MessageID.M1827, Me(MessageID.M1817)))
      End If

      ' Names are numbered 1..Count, so each count is also the last number used.
      setting.OptionSetting.LastFloorNameNo = setting.ZoneNameSetting.FloorNames.Count
      setting.OptionSetting.LastTenantNameNo = setting.ZoneNameSetting.TenantNames.Count
      setting.OptionSetting.LastAreaNameNo = setting.ZoneNameSetting.AreaNames.Count
    End Sub

    ''' <summary>
    ''' Progress total: MaxRowTsc steps for the body rows plus whatever the base class counts.
    ''' </summary>
    Public Overrides Function GetMaxProcess() As Integer
      Return TouchScreenExcelManager.MaxRowTsc + MyBase.GetMaxProcess
    End Function

#End Region

#End Region
  End Class

End Namespace
