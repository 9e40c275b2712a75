' Holds the display choices for values on screen. These are the currency symbol, the number of
' decimal digits, units for temperature, diameter, weight, capacity, heat, length and power, and
' the start of the day. Each property is a plain read and write over a private field, with no
' checking and no change events. Clone casts the result of ShallowClone, which comes from the
' framework base class AbstractEntity. All fields are strings, Integers or enums, none of them
' mutable objects.
Option Strict On
Imports System.Globalization

Namespace Entity

    ''' <summary>
    ''' 表示設定を集計したクラス
    ''' </summary>
    Public Class ViewOptionEntity
        Inherits VALRIVIA.Framework.AbstractEntity

        ''' <summary>通貨単位</summary>
        Private _currencyUnit As String = CultureInfo.CurrentCulture.NumberFormat.CurrencySymbol
        ''' <summary>
        ''' The default symbol is read from CultureInfo.CurrentCulture when the instance is created.
        ''' So it follows the thread culture at construction time, not the culture at the time of
        ''' display. The setter stores any string, Nothing included.
        ''' </summary>
        Public Property CurrencyUnit() As String
            Get
                Return Me._currencyUnit
            End Get
            Set(ByVal value As String)
                Me._currencyUnit = value
            End Set
        End Property

        ''' <summary>小数点桁数</summary>
        Private _decimalDigit As Int32 = 1
        ''' <summary>
        ''' The default is one decimal digit. No range is enforced, so zero or negative values are
        ''' stored as given.
        ''' </summary>
        Public Property DecimalDigit() As Int32
            Get
                Return Me._decimalDigit
            End Get
            Set(ByVal value As Int32)
                Me._decimalDigit = value
            End Set
        End Property

        ''' <summary>温度単位</summary>
        Private _temperatureUnit As TemperatureUnits
        ''' <summary>
        ''' This field and the other unit fields below have no initializer. Each starts at the enum
        ''' value whose underlying number is 0, until it is set.
        ''' </summary>
        Public Property TemperatureUnit() As TemperatureUnits
            Get
                Return Me._temperatureUnit
            End Get
            Set(ByVal value As TemperatureUnits)
                Me._temperatureUnit = value
            End Set
        End Property

        ''' <summary>直径単位</summary>
        Private _diameterUnit As DiameterUnits
        Public Property DiameterUnit() As DiameterUnits
            Get
                Return Me._diameterUnit
            End Get
            Set(ByVal value As DiameterUnits)
                Me._diameterUnit = value
            End Set
        End Property

        ''' <summary>重量単位</summary>
        Private _gravityUnit As GravityUnits
        Public Property GravityUnit() As GravityUnits
            Get
                Return Me._gravityUnit
            End Get
            Set(ByVal value As GravityUnits)
                Me._gravityUnit = value
            End Set
        End Property

        ''' <summary>容量単位</summary>
        Private _capacityUnit As CapacityUnits
        Public Property CapacityUnit() As CapacityUnits
            Get
                Return Me._capacityUnit
            End Get
            Set(ByVal value As CapacityUnits)
                Me._capacityUnit = value
            End Set
        End Property

        ''' <summary>熱量単位</summary>
        Private _caloricUnit As CaloricUnits
        Public Property CaloricUnit() As CaloricUnits
            Get
                Return Me._caloricUnit
            End Get
            Set(ByVal value As CaloricUnits)
                Me._caloricUnit = value
            End Set
        End Property

        ''' <summary>長さ単位</summary>
        Private _lengthUnit As LengthUnits
        Public Property LengthUnit() As LengthUnits
            Get
                Return Me._lengthUnit
            End Get
            Set(ByVal value As LengthUnits)
                Me._lengthUnit = value
            End Set
        End Property

        ''' <summary>パワー単位</summary>
        Private _powerUnit As PowerUnits
        Public Property PowerUnit() As PowerUnits
            Get
                Return Me._powerUnit
            End Get
            Set(ByVal value As PowerUnits)
                Me._powerUnit = value
            End Set
        End Property

        ''' <summary>1日の始まり</summary>
        Private _startOfDay As StartOfDays
        ''' <summary>
        ''' Like the unit fields, the start of day is the enum's zero value until it is assigned.
        ''' </summary>
        Public Property StartOfDay() As StartOfDays
            Get
                Return Me._startOfDay
            End Get
            Set(ByVal value As StartOfDays)
                Me._startOfDay = value
            End Set
        End Property
        ''' <summary>
        ''' コンストラクタ
        ''' </summary>
        Public Sub New()
        End Sub

        ''' <summary>
        ''' Clone
        ''' </summary>
        Public Function Clone() As ViewOptionEntity
            ' DirectCast throws an InvalidCastException if the base method returns an object that
            ' is not a ViewOptionEntity.
            Return DirectCast(Me.ShallowClone, ViewOptionEntity)
        End Function

    End Class

End Namespace
