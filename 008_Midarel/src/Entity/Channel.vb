' Describes one signal channel: its I/O function, signal logics, pulse constant, serial number and
' display names. XmlSerializer writes most of these as attributes, and Name is kept out of XML.
' Clone builds a separate Channel carrying the same values, and ICloneable returns that same copy.
Imports VALRIVIA.Framework
Imports System.Xml.Serialization
Imports System.ComponentModel

Namespace Entity
	Public Class Channel
		Implements System.ICloneable        ' メソッドを明示的に実装します。

		Private _name As String
		Private _ioFunction As IOFunctions
		Private _signalLogic As SignalLogics
		Private _pulseConstants As Double
        Private _serialNo As Int32
        Private _GeneralSignal As SignalLogics

#Region "Properties"

		''' <summary>
		''' Excluded from XML. After an XmlSerializer round trip, Name comes back as the empty
		''' string set by the constructor.
		''' </summary>
		<XmlIgnore()>
		Public Property Name As String
			Get
				Return Me._name
			End Get
			Set(ByVal value As String)
				Me._name = value
			End Set
        End Property

        ''' <summary>
        ''' Written as an attribute. The DefaultValue equals the constructor's None, so the
        ''' attribute is omitted while IOFunction keeps it.
        ''' </summary>
        <XmlAttribute()>
        <DefaultValue(IOFunctions.None)>
        Public Property IOFunction As IOFunctions
            Get
                Return Me._ioFunction
            End Get
            Set(ByVal value As IOFunctions)
                Me._ioFunction = value
            End Set
        End Property

        <XmlAttribute()>
        <DefaultValue(SignalLogics.Positive)>
        Public Property SignalLogic As SignalLogics
            Get
                Return Me._signalLogic
            End Get
            Set(ByVal value As SignalLogics)
                Me._signalLogic = value
            End Set
        End Property

        ''' <summary>
        ''' Always starts as Negative, whatever logic the constructor receives, which matches this
        ''' DefaultValue so the attribute is omitted then.
        ''' </summary>
        <XmlAttribute()>
        <DefaultValue(SignalLogics.Negative)>
        Public Property GeneralSignal As SignalLogics
            Get
                Return Me._GeneralSignal
            End Get
            Set(value As SignalLogics)
                Me._GeneralSignal = value
            End Set
        End Property

		<XmlAttribute()>
        <DefaultValue(0)>
		Public Property PulseConstants As Double
			Get
				Return Me._pulseConstants
			End Get
			Set(ByVal value As Double)
				Me._pulseConstants = value
			End Set
		End Property

        <XmlAttribute()>
        <DefaultValue(0)>
        Public Property SerialNo As Int32
			Get
				Return Me._serialNo
			End Get
			Set(value As Int32)
				Me._serialNo = value
			End Set
        End Property

        <DefaultValue("")>
        Public Property DisplayName As String = ""

#End Region

#Region "Constructors"

		''' <summary>
		''' Chains with Positive, the same value that SignalLogic's DefaultValue declares.
		''' </summary>
		Public Sub New()
			Me.New(SignalLogics.Positive)
		End Sub

		''' <summary>
		''' Only SignalLogic follows the logic argument; every other value gets a fixed starting
		''' value.
		''' </summary>
		Public Sub New(ByVal logic As SignalLogics)
			Me._name = String.Empty
			Me._ioFunction = IOFunctions.None
            Me._signalLogic = logic
            Me.GeneralSignal = SignalLogics.Negative

			Me._pulseConstants = 0.0
			Me._serialNo = 0
		End Sub

#End Region

#Region "Methods"
		' 本物のコピーを実装します
		Public Shadows Function Clone() As Channel
			Return DirectCast(Me.CloneableClone(), Channel)
		End Function

		''' <summary>
		''' Builds a Channel through the parameterless constructor, then overwrites every stored
		''' value, DisplayName included. All copied values are strings or value types, so the copy
		''' shares nothing that can be changed through the original.
		''' </summary>
		Protected Function CloneableClone() As Object
			Return New Channel With {
				.Name = Me._name,
				.IOFunction = Me._ioFunction,
                .SignalLogic = Me._signalLogic,
                .GeneralSignal = Me.GeneralSignal,
                .PulseConstants = Me._pulseConstants,
                .SerialNo = Me._serialNo,
                .DisplayName = Me.DisplayName
			}
		End Function

		''' <summary>
		''' Returns the same copy that the typed Clone gives.
		''' </summary>
		Private Function IClone_Clone() As Object Implements ICloneable.Clone

			Return Me.CloneableClone()

		End Function

#End Region

	End Class
End Namespace
