' Finds a device by sending the inherited Data payload to the configured address on RemotePort and
' waiting up to ten seconds for a single reply. Only a reply of exactly ReceiveLength bytes
' becomes a DeviceAddress; a timeout or any other length gives Nothing.
Imports System.Net
Imports System.Net.Sockets

Namespace SFC.Connects
    Public Class MulticastSearcher : Inherits DeviceSearcher

        ' The group comes from the "MulticastGroup" app setting, 224.0.0.1 when it is not set. A
        ' unicast address there (127.0.0.1 for a device on this machine) gets the search without
        ' any group being joined.
        Private Shared ReadOnly Multicast As String = If(VALRIVIA.Framework.Util.AppUtils.GetAppSetting("MulticastGroup"), "224.0.0.1")

        Public Sub New()

        End Sub

        Public Overrides Function Execute() As DeviceAddress
            Dim udp = New UdpClient()

            Dim multicastIP = System.Net.IPAddress.Parse(MulticastSearcher.Multicast)
            Dim isGroup As Boolean = multicastIP.GetAddressBytes()(0) >= 224

            Try
                Using listen = New UdpClient(New IPEndPoint(IPAddress.Any, RemotePort))
                    If isGroup Then udp.JoinMulticastGroup(multicastIP)
                    udp.MulticastLoopback = True
                    If isGroup Then listen.JoinMulticastGroup(IPAddress.Parse(MulticastSearcher.Multicast))

                    udp.Send(Data, Data.Length, New IPEndPoint(IPAddress.Parse(MulticastSearcher.Multicast), RemotePort)) '组播发送

                    Dim remote As New IPEndPoint(IPAddress.Any, 0)
                    ' Ten-second receive limit; when it expires a SocketException is raised and
                    ' caught below, and Execute returns Nothing.
                    udp.Client.ReceiveTimeout = 10000

                    Try
                        Dim buffer = udp.Receive(remote)

                        If buffer.Length = ReceiveLength Then
                            Return New DeviceAddress(buffer)
                        End If
                    Catch ex As SocketException
                        'socket 超时
                    End Try
                End Using
            Finally
                ' Finally drops the group even when a found device returns early from inside the
                ' Using.
                If isGroup Then udp.DropMulticastGroup(multicastIP)
            End Try

            Return Nothing
        End Function
    End Class
End Namespace
