' Represents one relay interface: an interface number and a fixed array of channels that are all
' created with one signal logic. Channels can be filtered by I/O function, instances are ordered
' by interface number, and Clone copies each channel through the channel's own Clone.
Imports System.Xml.Serialization

Namespace Entity
    Public Class RelayInterface
        Implements IComparable
        Implements ICloneable

#Region " Public Property "

        Private _interfaceNo As Integer = 0

        ''' <summary>
        ''' Written as an XML attribute and left out when it is 0.
        ''' </summary>
        <XmlAttribute(), System.ComponentModel.DefaultValue(0I)> _
        Public Property InterfaceNo() As Integer
            Get
                Return _interfaceNo
            End Get
            Set(ByVal value As Integer)
                _interfaceNo = value
            End Set
        End Property

        Private _channels As Channel()

        Public Property Channels() As Channel()
            Get
                Return _channels
            End Get
            Set(ByVal Value As Channel())
                _channels = Value
            End Set
        End Property

#End Region

#Region " Constructors "

        Public Sub New()
            Me.New(0, SignalLogics.Positive)
        End Sub

        Public Sub New(ByVal maxChannel As Integer, ByVal logic As SignalLogics)
            ' Zero is allowed and yields an empty channel array, which is what the parameterless
            ' constructor produces; negative values throw.
            If maxChannel < 0 Then
                Throw New ArgumentException("最大チャンネル数は0以上を指定して下さい。", "maxChannel")
            End If

            ' VB array bounds are upper indexes, so maxChannel - 1 gives exactly maxChannel
            ' elements; for example, 12 gives indexes 0 to 11.
            _channels = New Channel((maxChannel - 1)) {}
            For i As Integer = 0 To _channels.Length - 1
                _channels(i) = New Channel(logic)
            Next
        End Sub

#End Region

#Region " Public Method "

        Public Function GetChannelList(ByVal functionType As IOFunctions) As Channel()
            Dim ret As New List(Of Channel)
            ' Returns the matching channels in array order as a new array; no match gives an empty
            ' array.
            For Each ch As Channel In _channels
                If ch.IOFunction = functionType Then
                    ret.Add(ch)
                End If
            Next
            Return ret.ToArray
        End Function

#End Region

#Region " ICloneable Implements "

        Public Function Clone() As RelayInterface

            Return CType(Me.CloneableClone, RelayInterface)

        End Function

        Protected Function CloneableClone() As Object

            Dim ret As New RelayInterface
            With ret
                .InterfaceNo = Me._interfaceNo

                Dim list As Channel() = New Channel(Me._channels.Length - 1) {}
                For i As Integer = 0 To Me._channels.Length - 1
                    list(i) = Me._channels(i).Clone
                Next
                .Channels = list

            End With

            Return ret

        End Function

        Private Function ICloneableClone() As Object Implements ICloneable.Clone

            Return Me.CloneableClone

        End Function

#End Region

#Region " IComparable Implements "

        Public Function CompareTo(ByVal obj As Object) As Integer Implements IComparable.CompareTo

            ' DirectCast throws InvalidCastException for any other type, and a Nothing argument
            ' fails when its InterfaceNo is read.
            Return Me.InterfaceNo.CompareTo(DirectCast(obj, RelayInterface).InterfaceNo)

        End Function

#End Region

    End Class
End Namespace
