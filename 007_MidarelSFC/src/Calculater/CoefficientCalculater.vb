' Works out per-unit coefficients from the energy-monitoring and divide-type settings and the
' equipment capacity tables: horsepower shares, outdoor heater shares, interface coefficients and
' case heaters. GetGroupValue is the base step. It reads a numeric IndoorCapacity property by name
' and sums it over a multi unit's family group. The heater and horsepower methods build on it to
' split an outdoor unit's heater across the indoor units on its line, and then across the outdoor
' units in the group. Void monitoring makes the group-level values zero.
Imports VALRIVIA.Framework.Collections
Imports Midarel.Common.Util
Imports Midarel.Entity
Imports Midarel.SFC.Utility

Namespace Calculater
  ''' <summary>
  ''' Keeps no state of its own besides the two properties, so results follow whatever Settings and
  ''' EquipmentEntity hold at call time.
  ''' </summary>
  Public Class CoefficientCalculater

#Region "Constants"

#End Region

#Region "Fields"

#End Region

#Region "Properties"

    ''' <summary>
    ''' Read on every call for the system, zone and outdoor settings, so replacing it changes later
    ''' results.
    ''' </summary>
    Public Property Settings As Midarel.Entity.Settings

    Public Property EquipmentEntity As EquipmentEntity

#End Region

#Region "Constructors"

    Public Sub New(ByVal settings As Midarel.Entity.Settings, ByVal equipmentEntity As EquipmentEntity)
      Me.Settings = settings
      Me.EquipmentEntity = equipmentEntity
    End Sub

#End Region

#Region "Methods"

    ''' <summary>
    ''' For a multi unit, returns the sum of the IndoorCapacity property called name over its whole
    ''' family group. A custom unit gives its own value, and a generic unit gives 0. Any monitoring
    ''' mode other than the two listed also gives 0. Example: a family of two units with HorsePower
    ''' 2.5 and 3 gives 5.5.
    ''' </summary>
    Public Function GetGroupValue(ByVal name As String, ByVal item As IndoorSetting) As Double
      Dim result As Double = 0.0#
      Select Case Me.Settings.SystemSetting.EnergyMonitoring
        Case EnergyMonitorings.Void
          result = 0.0#
          Exit Select
        Case EnergyMonitorings.VoidWithCapacityDemand, EnergyMonitorings.VoidWithOperationHours
          If item.IsMulti Then
            Dim value As Double = 0.0
            For Each indoor As IndoorSetting In Me.Settings.ZoneSetting.GetFamilyGroupAll(item)
              Dim capacity As IndoorCapacity = Me.EquipmentEntity.GetIndoorCapacity(indoor.ModelType, indoor.CapacityNo)
              ' The property is found by name at run time, so name must match an IndoorCapacity
              ' property exactly. Its value goes through its string form, and values that do not
              ' parse are left out of the sum.
              Dim strValue As String = VALRIVIA.Framework.Util.ReflectionUtils.GetPropertyValue(name, capacity).ToString()
              Dim itemvalue As Double = 0.0
              If Double.TryParse(strValue, itemvalue) Then
                value += itemvalue
              End If
            Next
            result = value
          ElseIf item.IsCustom Then
            Dim capacity As IndoorCapacity = Me.EquipmentEntity.GetIndoorCapacity(item.ModelType, item.CapacityNo)
            ' TryParse sets result to 0 when parsing fails, so an unparsable custom value yields
            ' 0.
            Double.TryParse(VALRIVIA.Framework.Util.ReflectionUtils.GetPropertyValue(name, capacity).ToString(), result)
          ElseIf item.IsGeneric Then
            result = 0.0#
          End If
      End Select

      Return result
    End Function

    ''' <summary>
    ''' Passes heater number 0, which the two-argument overload replaces with the outdoor capacity's
    ''' CrankcaseHeaterNo.
    ''' </summary>
    Public Function GetGroupOutdoorHeater(ByVal item As IndoorSetting) As Double
      Return Me.GetGroupOutdoorHeater(item, 0)
    End Function

    ''' <summary>
    ''' 获取从内机模块连接组加器值
    ''' </summary>
    ''' <param name="item"></param>
    ''' <param name="heaterNo">1、2、3</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetGroupOutdoorHeater(ByVal item As IndoorSetting, heaterNo As Integer) As Double
      ' A nonzero share is possible only under VoidWithCapacityDemand with divide type
      ' ProportionalPower, Equality or NotIncludingHeater. IncludingHeater, Void and
      ' VoidWithOperationHours all give 0.
      Dim heater As Double = 0.0#
      Select Case Settings.SystemSetting.EnergyMonitoring
        Case EnergyMonitorings.Void
          '分别计量
          heater = 0.0#
          Exit Select
        Case EnergyMonitorings.VoidWithCapacityDemand
          Select Case Settings.SystemSetting.DivideType
            Case DivideTypes.IncludingHeater
              heater = 0.0#
              Exit Select
            Case DivideTypes.ProportionalPower, DivideTypes.Equality, DivideTypes.NotIncludingHeater
              If item.IsMulti Then
                Dim outdoorSetting As OutdoorSetting = Me.Settings.OutdoorSettings.GetConnectedOutdoorSetting(item)
                ' A multi unit with no connected outdoor setting, or with no matching capacity
                ' row, contributes no heater.
                If outdoorSetting Is Nothing Then
                  Return 0
                End If
                Dim outdoorCapacity As OutdoorCapacity = Me.EquipmentEntity.GetOutdoorCapacity(outdoorSetting.UnitType, outdoorSetting.CapacityNo)
                If outdoorCapacity Is Nothing Then
                  Return 0
                End If
                ' The indoor units on the same line as item form the set the heater is shared
                ' among, both for the horsepower total and for the equal split.
                Dim list = Me.Settings.ZoneSetting.GetLineList(item, True)
                If Settings.SystemSetting.DivideType = DivideTypes.ProportionalPower Then
                  Dim totalHp As Double = 0
                  For Each tempIndoor In list
                    totalHp += Me.GetGroupValue("HorsePower", tempIndoor)
                  Next
                  ' Example: line units of 2, 3 and 5 HP give totalHp 10, so a 3 HP unit gets rate
                  ' 0.3. With Heater1 of 40, its share is 12.
                  Dim curOutdoorRate = Me.GetGroupValue("HorsePower", item) / totalHp
                  ' A heaterNo below 1 selects the capacity's own CrankcaseHeaterNo. Any number
                  ' outside 1 to 3 falls back to Heater1.
                  heaterNo = If(heaterNo < 1, outdoorCapacity.CrankcaseHeaterNo, heaterNo)

                  Dim curHeater As Double = 0
                  Select Case heaterNo
                    Case 1
                      curHeater = outdoorCapacity.Heater1
                    Case 2
                      curHeater = outdoorCapacity.Heater2
                    Case 3
                      curHeater = outdoorCapacity.Heater3
                    Case Else
                      curHeater = outdoorCapacity.Heater1
                  End Select
                  heater = curHeater * curOutdoorRate
                ElseIf Settings.SystemSetting.DivideType = DivideTypes.Equality _
                    OrElse Settings.SystemSetting.DivideType = DivideTypes.NotIncludingHeater Then
                  '根号选择7.2.2的a01~a05 序号sf.167  2020.10.12
                  heaterNo = If(heaterNo < 1, outdoorCapacity.CrankcaseHeaterNo, heaterNo)

                  Dim curHeater As Double = 0
                  Select Case heaterNo
                    Case 1
                      curHeater = outdoorCapacity.Heater1
                    Case 2
                      curHeater = outdoorCapacity.Heater2
                    Case 3
                      curHeater = outdoorCapacity.Heater3
                    Case Else
                      curHeater = outdoorCapacity.Heater1
                  End Select
                  ' Equal split ignores horsepower: Heater2 of 30 on a line of 3 units gives 10
                  ' each.
                  heater = curHeater / list.Count
                End If
              ElseIf item.IsCustom Then
                Dim indoorCapacity As IndoorCapacity = Me.EquipmentEntity.GetIndoorCapacity(item.ModelType, item.CapacityNo)
                ' A custom unit finds its outdoor capacity through the OutdoorNo on its own indoor
                ' capacity row. It takes Heater1 whole, whatever heaterNo or splitting divide type
                ' is set.
                Dim outdoorCapacity As OutdoorCapacity = Me.EquipmentEntity.GetOutdoorCapacity(item.UnitType, indoorCapacity.OutdoorNo)
                If outdoorCapacity Is Nothing Then
                  Return 0
                End If
                heater = outdoorCapacity.Heater1
              ElseIf item.IsGeneric Then
                heater = 0.0#
              End If
          End Select
        Case EnergyMonitorings.VoidWithOperationHours
          heater = 0.0#
      End Select

      Return heater
    End Function

    ''' <summary>
    ''' 获取室外机马力数
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetOutdoorHorsePower(ByVal item As IndoorSetting) As Double
      ' In simple setting mode no outdoor horsepower is reported.
      If Me.Settings.SystemSetting.SimpleSettingMode = Permissions.Allowed Then
        Return 0.0#
      End If

      If item.IsGeneric Then
        Return 0.0#
      ElseIf item.IsCustom Then
        ' A custom unit returns its own horsepower undivided; the division by 1 leaves the value
        ' unchanged.
        Return Me.GetGroupValue("HorsePower", item) / 1
      End If

      Dim outdoorSettings As List(Of OutdoorSetting) = Nothing
      outdoorSettings = Me.Settings.OutdoorSettings.GetOutdoorSettingGroup(item, False, EquipmentEntity)

      ' Other units spread the family-group horsepower over the outdoor units in the group.
      ' Example: 12 HP over 3 outdoor units gives 4.
      Return Me.GetGroupValue("HorsePower", item) / outdoorSettings.Count
    End Function

    ''' <summary>
    ''' 获取室外机加热器个数
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetOutdoorHeater(ByVal item As IndoorSetting) As Double
      Return Me.GetOutdoorHeater(item, 0)
    End Function

    Public Function GetOutdoorHeater(ByVal item As IndoorSetting, heaterNo As Integer) As Double
      If Me.Settings.SystemSetting.SimpleSettingMode = Permissions.Allowed Then
        Return 0.0#
      End If

      If item.IsGeneric Then
        Return 0.0#
      ElseIf item.IsCustom Then
        ' A custom unit reports only its default heater; asking for a specific heater number
        ' returns 0.
        If heaterNo > 0 Then
          Return 0
        End If
        Return Me.GetGroupOutdoorHeater(item) / 1
      End If

      Dim outdoorSettings As List(Of OutdoorSetting) = Nothing
      outdoorSettings = Me.Settings.OutdoorSettings.GetOutdoorSettingGroup(item, False, EquipmentEntity)

      ' The line share is further divided by the number of outdoor units in the group. Example: a
      ' share of 12 over 2 outdoor units gives 6.
      Return Me.GetGroupOutdoorHeater(item, heaterNo) / outdoorSettings.Count
    End Function

    ''' <summary>
    ''' 接口系数
    ''' 分别计量
    ''' 总合计量
    ''' 分别及合计量
    ''' 总合器的设置为：0.0
    ''' 总合器号接口的设置为：1.0
    ''' 分别及总合计量的设置为：0.0
    ''' 总合器号接口的设置为：1.0
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetGroupInterfaceCoefficient(ByVal item As IndoorSetting) As Double
      ' Only units whose ModelType is None get an interface coefficient; every other model type
      ' yields 0.
      If item.ModelType <> ModelTypes.None Then
        Return 0.0#
      End If

      Dim result As Double = 0.0#
      ' Gives 1.0 only under VoidWithCapacityDemand. Void, VoidWithOperationHours and any unlisted
      ' mode leave 0.
      Select Case Me.Settings.SystemSetting.EnergyMonitoring
        Case EnergyMonitorings.Void
          result = 0.0#
          Exit Select
        Case EnergyMonitorings.VoidWithCapacityDemand
          result = 1.0#
          Exit Select
        Case EnergyMonitorings.VoidWithOperationHours
          result = 0.0#
          Exit Select
      End Select

      Return result
    End Function

    ''' <summary>
    ''' 马数一致
    ''' 分别计量
    ''' 总合计量
    ''' 分别及合计量
    ''' 总合器的设置为：空
    ''' 总合器号接口的设置为：1
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetGroupCoefficientEquality(ByVal item As IndoorSetting) As Double
      If item.ModelType <> ModelTypes.None Then
        Return 0.0#
      End If

      ' The result is the interface coefficient unchanged, so it is either 0 or 1.
      Return Me.GetGroupInterfaceCoefficient(item) / 1
    End Function

    ''' <summary>
    ''' 获取室外机曲轴加热器
    ''' </summary>
    ''' <param name="item"></param>
    ''' <param name="key"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetCaseHeater(ByVal item As OutdoorSetting, ByVal key As String) As Double
      ' A case-insensitive "custom" prefix on key separates custom-unit keys from capacity
      ' property names. Multi units read the outdoor capacity property named key and give 0 for
      ' custom keys. Custom units answer only custom keys.
      Dim heater As Double = 0.0#
      If Me.Settings.SystemSetting.EnergyMonitoring = EnergyMonitorings.Void Then
        '分别计量
        Return 0.0#

      ElseIf item.IsMulti Then
        If key.StartsWith("custom", StringComparison.InvariantCultureIgnoreCase) Then
          heater = 0.0#
        Else
          Dim outdoorCapacity As OutdoorCapacity = Me.EquipmentEntity.GetOutdoorCapacity(item.UnitType, item.CapacityNo)
          ' An unparsable property value leaves heater at 0, because TryParse resets it on
          ' failure.
          Double.TryParse(VALRIVIA.Framework.Util.ReflectionUtils.GetPropertyValue(key, outdoorCapacity).ToString(), heater)
        End If

      ElseIf item.IsCustom Then
        If Not key.StartsWith("custom", StringComparison.InvariantCultureIgnoreCase) Then
          heater = 0.0#
        Else
          Dim list = Me.Settings.ZoneSetting.GetConnectedIndoorList(item, False)
          ' With no connected indoor units the heater stays 0. Otherwise only the first connected
          ' unit's outdoor heater is used.
          If list.Count > 0 Then
            heater = Me.GetOutdoorHeater(list(0))
          End If
        End If

      ElseIf item.IsGeneric Then
        heater = 0.0#
      End If

      Return heater
    End Function

#End Region

  End Class
End Namespace
