' Holds the option flags that decide which design checks are run: piping rules, outdoor pipe
' length, indoor pipe difference, indoor cooling, sensible and heating capacity, horsepower and
' outdoor correction. It also holds a connecting margin and an equivalent factor. Defaults come
' from field initializers and are repeated in DefaultValue attributes, so the two must agree. The
' helper functions combine several flags into one decision, and Clone relies on the base
' ShallowClone.
Imports VALRIVIA.Framework

Namespace Entity
    Public Class SpecifyOptionEntity

        Inherits AbstractEntity

        ''' <summary>
        ''' Defaults to True here, and its DefaultValue attribute says True as well; changing one
        ''' without the other breaks default detection.
        ''' </summary>
        Private _pipingRuleCheck As Boolean = True

        <System.ComponentModel.DefaultValue(True)> _
        Public Property PipingRuleCheck() As Boolean

            Get
                Return _pipingRuleCheck
            End Get

            Set(ByVal value As Boolean)
                _pipingRuleCheck = value
            End Set

        End Property

        Private _outdoorPipeLengthCheck As Boolean = True

        <System.ComponentModel.DefaultValue(True)> _
        Public Property OutdoorPipeLengthCheck() As Boolean

            Get
                Return _outdoorPipeLengthCheck
            End Get

            Set(ByVal value As Boolean)
                _outdoorPipeLengthCheck = value
            End Set

        End Property

        Private _indoorPipeDiffCheck As Boolean = True

        <System.ComponentModel.DefaultValue(True)> _
        Public Property IndoorPipeDiffCheck() As Boolean

            Get
                Return _indoorPipeDiffCheck
            End Get
            Set(ByVal value As Boolean)
                _indoorPipeDiffCheck = value
            End Set
        End Property

        Private _indoorCoolingCheck As Boolean = True


        <System.ComponentModel.DefaultValue(True)> _
        Public Property IndoorCoolingCheck() As Boolean

            Get
                Return _indoorCoolingCheck
            End Get

            Set(ByVal value As Boolean)
                _indoorCoolingCheck = value
            End Set

        End Property


        ''' <summary>
        ''' Has no initializer, so it starts as the Boolean default False, which matches its
        ''' attribute.
        ''' </summary>
        Private _IndoorOnlyCoolingCheck As Boolean

        ''' <summary>
        ''' 仅冷
        ''' </summary>
        <System.ComponentModel.DefaultValue(False)> _
        Public Property IndoorOnlyCoolingCheck() As Boolean

            Get
                Return _IndoorOnlyCoolingCheck
            End Get
            Set(ByVal value As Boolean)
                _IndoorOnlyCoolingCheck = value
            End Set
        End Property



        Private _indoorOnlySensibleCheck As Boolean = False

        ''' <summary>
        ''' 仅显冷
        ''' </summary>
        <System.ComponentModel.DefaultValue(False)> _
        Public Property IndoorOnlySensibleCheck() As Boolean

            Get
                Return _indoorOnlySensibleCheck
            End Get

            Set(ByVal value As Boolean)
                _indoorOnlySensibleCheck = value
            End Set

        End Property



        Private _indoorHeatingCheck As Boolean = True

        <System.ComponentModel.DefaultValue(True)> _
        Public Property IndoorHeatingCheck() As Boolean

            Get
                Return _indoorHeatingCheck
            End Get

            Set(ByVal value As Boolean)
                _indoorHeatingCheck = value
            End Set

        End Property

        Private _outdoorCorrectionIgnoreCheck As Boolean = False

        <System.ComponentModel.DefaultValue(False)> _
        Public Property OutdoorCorrectionIgnoreCheck() As Boolean

            Get
                Return _outdoorCorrectionIgnoreCheck
            End Get

            Set(ByVal value As Boolean)
                _outdoorCorrectionIgnoreCheck = value
            End Set

        End Property

        ''' <summary>
        ''' Defaults to True but, unlike the neighbouring flags, carries no DefaultValue attribute,
        ''' so attribute-driven tooling sees no declared default for it.
        ''' </summary>
        Private _horsepowerCheck As Boolean = True

        Public Property HorsepowerCheck() As Boolean

            Get
                Return _horsepowerCheck
            End Get

            Set(ByVal value As Boolean)
                _horsepowerCheck = value
            End Set


        End Property

        Private _priorityCoolingOnly As Boolean = False

        <System.ComponentModel.DefaultValue(False)> _
        Public Property PriorityCoolingOnly() As Boolean

            Get
                Return _priorityCoolingOnly
            End Get

            Set(ByVal value As Boolean)
                _priorityCoolingOnly = value
            End Set

        End Property

        Public ReadOnly Property ConnectingMarginCheck() As Boolean
            Get
                ' Derived rather than stored, and it has no setter: it turns on and off only
                ' through ConnectingMargin. For example, a margin of 0 gives False, while 5 or -5
                ' gives True.
                Return (Me.ConnectingMargin <> 0)
            End Get
        End Property


        ''' <summary>
        ''' Has no initializer, so a new instance has margin 0 and ConnectingMarginCheck starts as
        ''' False.
        ''' </summary>
        Private _ConnectingMargin As Integer
        Public Property ConnectingMargin() As Integer
            Get
                Return _ConnectingMargin
            End Get
            Set(ByVal value As Integer)
                _ConnectingMargin = value
            End Set
        End Property


        Private _equivalentFactorCheck As Boolean = False

        <System.ComponentModel.DefaultValue(False)> _
        Public Property EquivalentFactorCheck() As Boolean

            Get
                Return _equivalentFactorCheck
            End Get

            Set(ByVal value As Boolean)
                _equivalentFactorCheck = value
            End Set

        End Property

        ''' <summary>
        ''' The attribute uses the (Type, String) form because a Decimal cannot be given directly as
        ''' an attribute argument; the string "1" is converted to match Decimal.One.
        ''' </summary>
        Private _equivalentFactor As Decimal = Decimal.One

        <System.ComponentModel.DefaultValue(GetType(Decimal), "1")> _
        Public Property EquivalentFactor() As Decimal

            Get
                Return _equivalentFactor
            End Get

            Set(ByVal value As Decimal)
                _equivalentFactor = value
            End Set

        End Property

        Public Function Clone() As SpecifyOptionEntity

            ' DirectCast throws InvalidCastException if ShallowClone returns an object that is not
            ' a SpecifyOptionEntity.
            Return DirectCast(MyBase.ShallowClone(), SpecifyOptionEntity)

        End Function

        ''' <summary>
        ''' Left empty because every default is set by a field initializer.
        ''' </summary>
        Public Sub New()
        End Sub

        Public Function IsAllPipeRuleCheck() As Boolean

            ' Non-short-circuit And gives the same Boolean result as AndAlso here, and all three
            ' piping flags must be True. For example, True, False, True gives False, so turning
            ' off any single piping check makes this return False.
            Return (Me.PipingRuleCheck And Me.OutdoorPipeLengthCheck And Me.IndoorPipeDiffCheck)

        End Function

        Public Function IsCheckCoolingCapacity() As Boolean

            ' With the defaults (cooling True, sensible-only False) this is True. Setting
            ' IndoorOnlySensibleCheck switches it off even though IndoorCoolingCheck stays on.
            Return Me.IndoorCoolingCheck AndAlso Not Me.IndoorOnlySensibleCheck

        End Function

        Public Function IsCheckSensibleCapacity() As Boolean

            ' Mirrors IsCheckCoolingCapacity, with the other "only" flag. With the defaults both
            ' return True. If both only-flags are set, both return False, and if
            ' IndoorCoolingCheck is False, neither capacity is checked.
            Return Me.IndoorCoolingCheck AndAlso Not Me.IndoorOnlyCoolingCheck

        End Function

    End Class

End Namespace
