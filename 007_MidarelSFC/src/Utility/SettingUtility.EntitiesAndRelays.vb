' Builds the starting settings objects for an air-to-water unit's control mode and for indoor and
' outdoor demand control, and lists relay interfaces grouped by device for each supported system
' type. The two iterator functions each yield one RelayInterface array per device group, so a
' caller gets a sequence of groups rather than one flat list. Because they are iterators, none of
' their code runs until the caller enumerates the result. An unsupported system type therefore
' throws on the first MoveNext, not at the call. Everything read comes from the passed Settings,
' and nothing is stored in shared state.
Imports Midarel.Entity

Namespace Utility

    ''' <summary>
    ''' 設定関連処理ユーティリティークラス
    ''' </summary>
    Partial Public Class SettingUtility

#Region " 初期値 "

        ''' <summary>
        ''' The starting control mode of an air-to-water unit: heating and cooling of zone 1, with
        ''' water temperature control (isWaterTemp) or room temperature control, and the set-point
        ''' and control ranges of that control in the given unit (Celsius or Fahrenheit).
        ''' </summary>
        Public Shared Function InitializeAtwControlModeEntity(ByVal indoorSetting As IndoorSetting, ByVal temperature As TemperatureUnits, Optional ByVal isWaterTemp As Boolean = False) As AtwControlModeEntity
            ' Converts a Celsius limit to the requested unit, rounding to a whole degree. VB's /
            ' gives a Double, so 7 °C becomes 7*1.8+32 = 44.6, rounded to 45 °F, and 55 °C becomes
            ' 131 °F. Celsius values pass through unchanged.
            Dim f As Func(Of Integer, Integer) = Function(celsius As Integer) If(temperature = TemperatureUnits.Fahrenheit, CInt(Math.Round(celsius * 9 / 5 + 32)), celsius)
            ' Water-temperature control uses 20–55 heating and 7–25 cooling, while
            ' room-temperature control uses 10–30 and 18–30. Zone 2 receives the same ranges as
            ' zone 1 even though only UseZone1 is switched on.
            Dim heatMin As Integer = If(isWaterTemp, 20, 10)
            Dim heatMax As Integer = If(isWaterTemp, 55, 30)
            Dim coolMin As Integer = If(isWaterTemp, 7, 18)
            Dim coolMax As Integer = If(isWaterTemp, 25, 30)
            ' ModeWaterTemp and ModeRoomTemp are set as complements, so exactly one is True. The
            ' hot-water and control-temperature ranges stay the same whichever control is chosen.
            Return New AtwControlModeEntity With {
                .ModeHeat = True, .ModeCool = True, .UseZone1 = True,
                .ModeWaterTemp = isWaterTemp, .ModeRoomTemp = Not isWaterTemp,
                .Zone1HeatingTempSettingMIN = f(heatMin), .Zone1HeatingTempSettingMAX = f(heatMax),
                .Zone2HeatingTempSettingMIN = f(heatMin), .Zone2HeatingTempSettingMAX = f(heatMax),
                .Zone1CoolingTempSettingMIN = f(coolMin), .Zone1CoolingTempSettingMAX = f(coolMax),
                .Zone2CoolingTempSettingMIN = f(coolMin), .Zone2CoolingTempSettingMAX = f(coolMax),
                .HotWaterTempSettingMIN = f(40), .HotWaterTempSettingMAX = f(60),
                .Zone1ControlTempMIN = f(20), .Zone1ControlTempMAX = f(55),
                .Zone2ControlTempMIN = f(20), .Zone2ControlTempMAX = f(55),
                .HotWaterControlTempMIN = f(40), .HotWaterControlTempMAX = f(75)}
        End Function

        ''' <summary>
        ''' Gives the indoor unit new demand control settings that carry the cooling and heating
        ''' capacity of its model (0 when the model is not in the equipment list).
        ''' </summary>
        Public Shared Sub InitializeDemandControlIndoorEntity(ByVal indoorSetting As IndoorSetting, ByVal equipment As EquipmentEntity)
            ' With no equipment list, or with a lookup that returns Nothing, both capacities fall
            ' to 0.
            Dim capacity As IndoorCapacity = If(equipment Is Nothing, Nothing, equipment.GetIndoorCapacity(indoorSetting.ModelType, indoorSetting.CapacityNo))
            ' Replaces whatever DemandControlIndoor object the indoor setting already held. The
            ' outdoor version instead returns its object and leaves the assignment to the caller.
            indoorSetting.DemandControlIndoor = New DemandControlIndoorSetting With {
                .CoolingCapacity = If(capacity Is Nothing, 0, capacity.CoolingCapacity),
                .HeatingCapacity = If(capacity Is Nothing, 0, capacity.HeatingCapacity)}
        End Sub

        ''' <summary>
        ''' New demand control settings of an outdoor unit that carry the cooling and heating capacity
        ''' of its model (0 when the model is not in the equipment list).
        ''' </summary>
        Public Shared Function InitializeDemandControlOutdoorEntity(ByVal outdoorSetting As OutdoorSetting, ByVal equipment As EquipmentEntity) As DemandControlOutdoorSetting
            ' Looks the model up by UnitType and CapacityNo. A missing list or a failed lookup
            ' gives 0 capacities, as for indoor units.
            Dim capacity As OutdoorCapacity = If(equipment Is Nothing, Nothing, equipment.GetOutdoorCapacity(outdoorSetting.UnitType, outdoorSetting.CapacityNo))
            Return New DemandControlOutdoorSetting With {
                .CoolingCapacity = If(capacity Is Nothing, 0, capacity.CoolingCapacity),
                .HeatingCapacity = If(capacity Is Nothing, 0, capacity.HeatingCapacity)}
        End Function

#End Region

#Region " Digital IO Relay Setting関連 "

        ''' <summary>すべてのDigitalInputのI/F一覧を返します。</summary>
        Public Shared Iterator Function TakeAllDIInterfaces(ByVal setting As Settings) As IEnumerable(Of RelayInterface())

            ' Each Yield below is one device group, so a caller can tell which interfaces belong
            ' together.
            Select Case setting.SystemType

                ' A Compliant system of any series yields a single group from its own interfaces,
                ' limited by its configured count.
                Case SystemTypes.Compliant, SystemTypes.Compliant0Series, SystemTypes.Compliant1Series
                    'CR単独システムの場合
                    Yield ArrayTake(Of RelayInterface)(setting.CompliantSetting.DigitalIOInterface, setting.CompliantSetting.DigitalIOCount)

                ' With the integration server allowed, each gateway yields its own group.
                ' Otherwise only the web server's group is yielded.
                Case SystemTypes.WebBased
                    '統合システムの場合
                    If setting.SystemSetting.IntegrationServer = Permissions.Allowed Then

                        'GW
                        For Each gw In setting.GatawayServerSettings
                            Yield ArrayTake(Of RelayInterface)(gw.DigitalIOInterface, gw.DigitalIOCount)
                        Next

                    Else

                        Yield ArrayTake(Of RelayInterface)(setting.WebServerSetting.DigitalIOInterface, setting.WebServerSetting.DigitalIOCount)

                    End If

                Case SystemTypes.TouchScreen0Series

                    ' In North America the groups come out as the controller's built-in I/O first,
                    ' then all IO kits together. GetRange(0, IOKitCount) takes the first
                    ' IOKitCount kits and throws if the list is shorter. Elsewhere each
                    ' intelligent server yields its own group.
                    If setting.CountryType = CountryTypes.NorthAmerica Then

                        If setting.SystemSetting.ControllerBuiltInIO = Permissions.Allowed Then
                            ' The merged built-in I/O is a single interface, so it is wrapped in a
                            ' one-element array to match the group type.
                            Yield New RelayInterface() {MergeBuildInDigitalIO(setting)}
                        End If

                        'IO Kit
                        Yield setting.IOKitSettings.GetRange(0, setting.SystemSetting.IOKitCount).ConvertAll(Of RelayInterface)(Function(io) CType(io, RelayInterface)).ToArray()

                    Else

                        'iServer
                        For Each iServer In setting.IntelligentServerSettings
                            Yield ArrayTake(Of RelayInterface)(iServer.DigitalIOInterface, iServer.DigitalIOCount)
                        Next

                    End If

                Case SystemTypes.TouchScreen1Series

                    ' Unlike the 0 series, this path does not depend on the country. It yields up
                    ' to three groups in this order: built-in I/O, IO kits, then the controller's
                    ' own digital I/O.
                    If setting.SystemSetting.ControllerBuiltInIO = Permissions.Allowed Then
                        Yield New RelayInterface() {MergeBuildInDigitalIO(setting)}
                    End If

                    'IO Kit
                    Yield setting.IOKitSettings.GetRange(0, setting.SystemSetting.IOKitCount).ConvertAll(Of RelayInterface)(Function(io) CType(io, RelayInterface)).ToArray()

                    ' The controller group is always yielded, even when built-in I/O is not
                    ' allowed.
                    Yield ArrayTake(Of RelayInterface)(setting.ControllerSetting.DigitalIOInterface, setting.ControllerSetting.DigitalIOCount)

                ' GetRange(1, GatewayCount) skips element 0 of ServerSettings. For example, a
                ' GatewayCount of 3 reads indices 1 to 3, which needs at least 4 entries or
                ' GetRange throws.
                Case SystemTypes.BACnet
                    'GW単独システムの場合
                    For Each gw In setting.ServerSettings.GetRange(1, setting.SystemSetting.GatewayCount)
                        Yield ArrayTake(Of RelayInterface)(gw.DigitalIOInterface, gw.DigitalIOCount)
                    Next

                Case Else
                    ' Reached for any system type not listed above, and raised only once
                    ' enumeration begins.
                    Throw New InvalidOperationException("対応しないシステム種別が指定されました。")

            End Select

        End Function

#End Region

#Region " Pulse Relay Setting関連 "

        ''' <summary>
        ''' すべてのパルス出力リレーI/F一覧を返します。
        ''' </summary>
        ''' <param name="setting">システム基本設定</param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shared Iterator Function TakeAllPulseInterfaces(ByVal setting As Settings) As IEnumerable(Of RelayInterface())

            ' Pulse outputs have no built-in I/O or IO kit groups, so each case yields only
            ' server-level arrays.
            Select Case setting.SystemType

                Case SystemTypes.WebBased

                    If setting.SystemSetting.IntegrationServer = Permissions.Allowed Then

                        For Each relay In setting.GatawayServerSettings
                            Yield ArrayTake(Of RelayInterface)(relay.PulseInterface, relay.PulseCount)
                        Next

                    Else

                        Yield ArrayTake(Of RelayInterface)(setting.WebServerSetting.PulseInterface, setting.WebServerSetting.PulseCount)

                    End If

                Case SystemTypes.TouchScreen0Series, SystemTypes.TouchScreen1Series

                    ' Iterates every server, including element 0, which the BACnet case skips.
                    For Each svr As ServerSetting In setting.ServerSettings

                        If setting.CountryType = CountryTypes.NorthAmerica Then
                            ' North America takes its interface array from the controller's
                            ' built-in setting for every server, with each server's own
                            ' PulseCount. Two servers therefore yield the same array twice,
                            ' possibly with different counts.
                            Yield ArrayTake(Of RelayInterface)(setting.ControllerBuildInSetting.PulseInterface, svr.PulseCount)
                        Else
                            Yield ArrayTake(Of RelayInterface)(svr.PulseInterface, svr.PulseCount)
                        End If

                    Next

                Case SystemTypes.Compliant, SystemTypes.Compliant0Series, SystemTypes.Compliant1Series

                    ' A Compliant system yields a single pulse group.
                    Yield ArrayTake(Of RelayInterface)(setting.CompliantSetting.PulseInterface, setting.CompliantSetting.PulseCount)

                ' As with digital inputs, element 0 of ServerSettings is skipped and GatewayCount
                ' entries from index 1 are read.
                Case SystemTypes.BACnet

                    'ServerSettings(1)以降をループ処理
                    For Each svr In setting.ServerSettings.GetRange(1, setting.SystemSetting.GatewayCount)
                        Yield ArrayTake(Of RelayInterface)(svr.PulseInterface, svr.PulseCount)
                    Next

                Case Else

                    ' Like the digital-input case, this is raised during enumeration, not when the
                    ' function is called.
                    Throw New InvalidOperationException("対応しないシステム種別が指定されました。")

            End Select

        End Function

#End Region

    End Class

End Namespace
