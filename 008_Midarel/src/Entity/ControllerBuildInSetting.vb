Namespace Entity
    ''' <summary>
    ''' 増設コントローラー組込設定。The controller body's own I/O: three built-in I/O interfaces of two
    ''' channels, one built-in pulse interface whose channels pair with those of IOInterface(0), and
    ''' pulse interfaces shaped like the pulse interfaces of a server of the same system type (read
    ''' in place of the server's on Japanese touch screens).
    ''' </summary>
    Public Class ControllerBuildInSetting
        Implements ICloneable

#Region " Public Property "

        ''' <summary>組込I/Oインターフェース</summary>
        Public Property IOInterface() As RelayInterface()

        ''' <summary>組込I/Oのパルス入力インターフェース</summary>
        Public Property IOInterfacePulse() As RelayInterface()

        ''' <summary>本体パルス入力インターフェース</summary>
        Public Property PulseInterface() As RelayInterface()

#End Region

#Region " Constructors "

        ''' <summary>
        ''' XmlSerializer uses this constructor; the arrays it builds are replaced by the loaded
        ''' ones.
        ''' </summary>
        Public Sub New()
            Me.New(SystemTypes.WebBased)
        End Sub

        Public Sub New(ByVal system As SystemTypes)
            ' Built-in channels use positive logic, as ServerSetting's built-in I/O does.
            Me.IOInterface = CreateInterfaces(3, 2, SignalLogics.Positive)
            Me.IOInterfacePulse = CreateInterfaces(1, 2, SignalLogics.Positive)

            ' Same count, channel count and logic as a server's pulse interfaces of this system
            ' type.
            Dim server As New ServerSetting(0, system)
            Me.PulseInterface = CreateInterfaces(server.PulseInterface.Length, _
                    server.PulseInterface(0).Channels.Length, server.PulseInterface(0).Channels(0).SignalLogic)
        End Sub

        ''' <summary>
        ''' Creates count interfaces numbered from 1, each with channels channels of the logic.
        ''' </summary>
        Private Shared Function CreateInterfaces(ByVal count As Integer, ByVal channels As Integer, ByVal logic As SignalLogics) As RelayInterface()
            Dim result As RelayInterface() = New RelayInterface(count - 1) {}
            For i As Integer = 0 To result.Length - 1
                result(i) = New RelayInterface(channels, logic)
                result(i).InterfaceNo = i + 1
            Next
            Return result
        End Function

#End Region

#Region " ICloneable Implements "

        Public Function Clone() As ControllerBuildInSetting
            Return DirectCast(Me.CloneableClone(), ControllerBuildInSetting)
        End Function

        ''' <summary>
        ''' Every interface is cloned, so the copy shares no RelayInterface with this instance.
        ''' </summary>
        Protected Function CloneableClone() As Object Implements ICloneable.Clone
            Return New ControllerBuildInSetting() With {.IOInterface = CloneInterfaces(Me.IOInterface), _
                                                        .IOInterfacePulse = CloneInterfaces(Me.IOInterfacePulse), _
                                                        .PulseInterface = CloneInterfaces(Me.PulseInterface)}
        End Function

        Private Shared Function CloneInterfaces(ByVal source As RelayInterface()) As RelayInterface()
            Dim result As RelayInterface() = New RelayInterface(source.Length - 1) {}
            For i As Integer = 0 To source.Length - 1
                result(i) = source(i).Clone
            Next
            Return result
        End Function

#End Region

    End Class
End Namespace
