Imports System.Net
Imports System.Net.Sockets
Imports Xunit

''' <summary>
''' Part 001's SOAP client against the licence service's stand-in on this machine.
''' </summary>
Public Class LicenceServiceClientTests

    <Fact>
    Public Sub Service1SendsTheOperationAndReadsTheRefusal()
        Using service As New LicenceStandIn.LicenceService(freePort())
            Dim client As New BA_Launcher.raldador.Service1 With {.Url = service.Url}

            Dim registered = client.checkBetfairRegistration2("someone")
            Dim promoAccepted = client.usePromoCode("client-1", "CODE")

            Assert.Equal("false", registered)
            Assert.False(promoAccepted)
            Assert.Equal("checkBetfairRegistration2", service.Requests(0).Key)
            Assert.Equal("someone", service.Requests(0).Value("userName"))
            Assert.Equal("CODE", service.Requests(1).Value("promoCode"))
        End Using
    End Sub

    Private Shared Function freePort() As Integer
        Dim probe As New TcpListener(IPAddress.Loopback, 0)
        probe.Start()
        Dim port = CType(probe.LocalEndpoint, IPEndPoint).Port
        probe.Stop()
        Return port
    End Function
End Class
