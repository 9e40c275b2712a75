Imports System.Net
Imports Midarel.SFC.Connects

Namespace Device

    ''' <summary>
    ''' 001's device search, sent to the address of the "MulticastGroup" setting (127.0.0.1 in the
    ''' test configuration), where <see cref="SearchResponder"/> answers.
    ''' </summary>
    Public Class DeviceSearchTests

        <Fact>
        Public Sub SearchReadsBothInterfacesOfTheDeviceThatAnswers()
            Using responder As New SearchResponder({0, &H1A, &H2B, &H3C, &H4D, &H5E}, IPAddress.Parse("0.0.0.0"), IPAddress.Parse("0.0.0.0"),
                                                  {0, &H1A, &H2B, &H3C, &H4D, &H5F}, IPAddress.Parse("192.168.5.20"), IPAddress.Parse("255.255.255.0"))
                Dim found As DeviceAddress = New MulticastSearcher().Execute()

                Assert.Equal("00:1a:2b:3c:4d:5e", found.Ethernet.Mac)
                Assert.Equal("00:1a:2b:3c:4d:5f", found.WiFi.Mac)
                Assert.Equal(IPAddress.Parse("255.255.255.0"), found.WiFi.Netmask)
                ' Without an Ethernet address the WiFi address is the one to use.
                Assert.Equal(IPAddress.Parse("192.168.5.20"), found.PrimaryAddress)
            End Using
        End Sub

    End Class

End Namespace
