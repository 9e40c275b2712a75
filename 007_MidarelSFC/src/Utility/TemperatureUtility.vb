' Gives the lower and upper bounds of the temperature graph axis for a unit. The bounds come from
' a SystemModelDefault when one is passed and its HasGraphDisplayTemperature is set; otherwise
' they are the fixed constants, -10 to 40 for Celsius and 10 to 110 for Fahrenheit. Both public
' functions first reject ExcludingWbcCelsius with NotSupportedException, then pass the unit
' through ToComparisonUnit, which throws ArgumentException for any unit other than Celsius or
' Fahrenheit. No values are converted between units; each unit has its own pair of limits, so the
' minimum and maximum functions must be changed together.
Option Explicit On
Option Strict On
Option Infer Off

Imports VALRIVIA.Framework.Util
Imports Midarel.SFC.Entity

Namespace Utility
Public Module TemperatureUtility
    ''' <summary>
    ''' 摂氏 のグラフ表示最小を表わす定数-10度。
    ''' </summary>
    ''' <remarks></remarks>
    Private Const CelciusGraphDisplayMinimum As Integer = -10

    ''' <summary>
    ''' 摂氏 のグラフ表示最大を表わす定数40度。
    ''' </summary>
    ''' <remarks></remarks>
    Private Const CelciusGraphDisplayMaximum As Integer = 40

    ''' <summary>
    ''' 華氏 のグラフ表示最小を表わす定数10度。
    ''' </summary>
    ''' <remarks></remarks>
    Private Const FahrenheitGraphDisplayMinimum As Integer = 10

    ''' <summary>
    ''' 華氏 のグラフ表示最大を表わす定数110度。
    ''' </summary>
    ''' <remarks></remarks>
    Private Const FahrenheitGraphDisplayMaximum As Integer = 110

    ''' <summary>
    ''' グラフ表示で使用する温度単位によるグラフ表示最小を返す。
    ''' </summary>
    ''' <param name="temperatureUnit">グラフ表示で使用する温度単位</param>
    ''' <param name="systemDefault">システム初期値エンティティ</param>
    ''' <returns>温度単位によるグラフ表示最小</returns>
    ''' <exception cref="NotSupportedException">
    ''' ExcludingWbcCelsius の場合
    ''' </exception>
    ''' <remarks>
    ''' systemDefaultにグラフ表示最小が定義されていない場合は、デフォルト定数を利用する。
    ''' </remarks>
    Public Function GetGraphDisplayMinimum(temperatureUnit As TemperatureUnits, Optional systemDefault As SystemModelDefault = Nothing) As Integer
        ' This check runs before ToComparisonUnit, so ExcludingWbcCelsius raises
        ' NotSupportedException and not the ArgumentException that other unsupported units get.
        If temperatureUnit = TemperatureUnits.ExcludingWbcCelsius Then
            Throw New NotSupportedException("ExcludingWbcCelsius を使用する場合の温度単位のみサポートしています。")
        End If

        'グラフ表示上単位の変換はない。比較に適した単位を取り出す。
        Dim unitForComparison As TemperatureUnits
        ' Only Celsius and Fahrenheit are accepted; any other unit throws ArgumentException.
        unitForComparison = ToComparisonUnit(temperatureUnit)

        ' Only Celsius or Fahrenheit can reach this Select, so no Case Else is needed.
        Select Case unitForComparison
            Case TemperatureUnits.Celsius
                ' One HasGraphDisplayTemperature flag decides for both units and both ends: when
                ' it is set, all four limits come from systemDefault. With systemDefault omitted,
                ' a Celsius graph starts at -10.
                If systemDefault IsNot Nothing AndAlso systemDefault.HasGraphDisplayTemperature Then
                    Return systemDefault.CelciusGraphDisplayMinimum
                Else
                    Return CelciusGraphDisplayMinimum
                End If
            Case TemperatureUnits.Fahrenheit
                If systemDefault IsNot Nothing AndAlso systemDefault.HasGraphDisplayTemperature Then
                    Return systemDefault.FahrenheitGraphDisplayMinimum
                Else
                    Return FahrenheitGraphDisplayMinimum
                End If
        End Select
    End Function

    ''' <summary>
    ''' グラフ表示で使用する温度単位によるグラフ表示最大を返す。
    ''' </summary>
    ''' <param name="temperatureUnit">グラフ表示で使用する温度単位</param>
    ''' <param name="systemDefault">システム初期値エンティティ</param>
    ''' <returns>温度単位によるグラフ表示最大</returns>
    ''' <exception cref="NotSupportedException">
    ''' ExcludingWbcCelsius の場合
    ''' </exception>
    ''' <remarks>
    ''' systemDefaultにグラフ表示最大が定義されていない場合は、デフォルト定数を利用する。
    ''' </remarks>
    Public Function GetGraphDisplayMaximum(temperatureUnit As TemperatureUnits, Optional systemDefault As SystemModelDefault = Nothing) As Integer
        If temperatureUnit = TemperatureUnits.ExcludingWbcCelsius Then
            Throw New NotSupportedException("ExcludingWbcCelsius を使用する場合の温度単位のみサポートしています。")
        End If

        'グラフ表示上単位の変換はない。比較に適した単位を取り出す。
        Dim unitForComparison As TemperatureUnits
        unitForComparison = ToComparisonUnit(temperatureUnit)

        ' Mirrors the minimum: with no usable systemDefault, a Celsius graph ends at 40 and a
        ' Fahrenheit graph at 110, so the default spans are 50 °C and 100 °F.
        Select Case unitForComparison
            Case TemperatureUnits.Celsius
                If systemDefault IsNot Nothing AndAlso systemDefault.HasGraphDisplayTemperature Then
                    Return systemDefault.CelciusGraphDisplayMaximum
                Else
                    Return CelciusGraphDisplayMaximum
                End If
            Case TemperatureUnits.Fahrenheit
                If systemDefault IsNot Nothing AndAlso systemDefault.HasGraphDisplayTemperature Then
                    Return systemDefault.FahrenheitGraphDisplayMaximum
                Else
                    Return FahrenheitGraphDisplayMaximum
                End If
        End Select
    End Function

    ''' <summary>
    ''' 比較に適した単位を取り出す。
    ''' </summary>
    ''' <param name="settingsUnit">設定上の単位</param>
    ''' <returns>比較に適した単位</returns>
    ''' <remarks>
    ''' 温度範囲にセットされる設定値の基準は[℃]もしくは[°F]である。
    ''' </remarks>
    Private Function ToComparisonUnit(settingsUnit As TemperatureUnits) As TemperatureUnits
        ' Returns its input for the two supported units; it only filters and never converts.
        Select Case settingsUnit
            Case TemperatureUnits.Celsius
                Return TemperatureUnits.Celsius
            Case TemperatureUnits.Fahrenheit
                Return TemperatureUnits.Fahrenheit
            Case Else
                Throw New ArgumentException("比較に対応していない温度単位です。", "settingsUnit")
        End Select
    End Function

End Module
End Namespace
