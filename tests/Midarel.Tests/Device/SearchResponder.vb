Imports System.Net
Imports System.Net.Sockets
Imports System.Threading

Namespace Device

    ''' <summary>
    ''' A plain device-search server on 127.0.0.1:31048 (no Debian package answers this protocol):
    ''' to the search request FF 10 48 01 00 it replies, to the sender, 33 bytes: the request, then
    ''' the Ethernet MAC, address and mask, then the WiFi MAC, address and mask.
    ''' </summary>
    Public NotInheritable Class SearchResponder
        Implements IDisposable

        Private ReadOnly _socket As New Socket(AddressFamily.InterNetwork, SocketType.Dgram, ProtocolType.Udp)
        Private ReadOnly _thread As Thread
        Private ReadOnly _reply As New List(Of Byte)

        Public Sub New(ByVal ethernetMac As Byte(), ByVal ethernet As IPAddress, ByVal ethernetMask As IPAddress,
                       ByVal wifiMac As Byte(), ByVal wifi As IPAddress, ByVal wifiMask As IPAddress)
            _reply.AddRange({&HFF, &H10, &H48, &H1, &H0})
            For Each part As Byte() In {ethernetMac, ethernet.GetAddressBytes(), ethernetMask.GetAddressBytes(), wifiMac, wifi.GetAddressBytes(), wifiMask.GetAddressBytes()}
                _reply.AddRange(part)
            Next
            ' The searcher binds the same port for itself, so both sockets reuse the address.
            _socket.SetSocketOption(SocketOptionLevel.Socket, SocketOptionName.ReuseAddress, True)
            _socket.Bind(New IPEndPoint(IPAddress.Loopback, 31048))
            _thread = New Thread(AddressOf Answer) With {.IsBackground = True}
            _thread.Start()
        End Sub

        Private Sub Answer()
            Dim buffer(63) As Byte
            Try
                Do
                    Dim sender As EndPoint = New IPEndPoint(IPAddress.Any, 0)
                    Dim count As Integer = _socket.ReceiveFrom(buffer, sender)
                    If count = 5 AndAlso buffer.Take(5).SequenceEqual(_reply.Take(5)) Then
                        _socket.SendTo(_reply.ToArray(), sender)
                    End If
                Loop
            Catch ex As SocketException
                ' closed
            Catch ex As ObjectDisposedException
                ' closed
            End Try
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            _socket.Close()
            _thread.Join(5000)
        End Sub

    End Class

End Namespace
