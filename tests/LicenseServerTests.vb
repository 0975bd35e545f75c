Imports System.Diagnostics

' The Winsock stand-in and frmNLM against the licence-server stand-in, which refuses everything.
Public Class LicenseServerTests

    <Fact>
    Public Sub ServerRefusesRequestAndCheckOut()
        LicenseServer.modLicenseServer.StartServer()

        ' A licence request over the Winsock stand-in
        Dim Tcp As New AxMSWinsockLib.AxWinsock
        Dim Reply As String = ""
        AddHandler Tcp.DataArrival, Sub(s, e)
                                        Dim d As String = ""
                                        Tcp.GetData(d)
                                        Reply &= d
                                    End Sub
        PlainContext()
        Tcp.Connect("127.0.0.1", 50000)
        WaitFor(Function() Tcp.CtlState = MSWinsockLib.StateConstants.sckConnected)
        Tcp.SendData("NCP_LICENSE_REQUEST: 050300:1234:test : 127.0.0.1")
        WaitFor(Function() Reply <> "")
        Tcp.Close()
        Assert.Equal("NO_LICENSE", Reply)
        Assert.Equal(MSWinsockLib.StateConstants.sckClosed, Tcp.CtlState)

        ' Check-out and check-in through the program's own frmNLM
        LicenseManagerIP = "127.0.0.1"
        Try
            Dim f As New frmNLM
            PlainContext()
            Assert.Equal("CHECKOUT_NOT_ALLOWED", f.CheckOutLicense("1234"))
            Assert.False(f.CheckInLicense("00 11 22", "1234"))
        Finally
            LicenseManagerIP = ""
        End Try
    End Sub

    <Fact>
    Public Sub ServerAnswersDiscovery()
        LicenseServer.modLicenseServer.StartServer()

        ' Sent to this machine only: a broadcast would leave it
        Dim Udp As New AxMSWinsockLib.AxWinsock
        Dim Reply As String = ""
        AddHandler Udp.DataArrival, Sub(s, e)
                                        Dim d As String = ""
                                        Udp.GetData(d)
                                        Reply &= d
                                    End Sub
        Udp.Protocol = MSWinsockLib.ProtocolConstants.sckUDPProtocol
        Udp.RemoteHost = "127.0.0.1"
        Udp.RemotePort = 50002
        PlainContext()
        Udp.Bind(0, Udp.LocalHostName)
        Udp.SendData("NCP_GET_SERVER_HOSTNAME")
        WaitFor(Function() Reply <> "")
        Udp.Close()
        Assert.Equal("HOSTNAME:" & Net.Dns.GetHostName(), Reply)
    End Sub

    ' Windows Forms under Mono posts to the thread that first made a control, which under xunit
    ' is not this one; with a plain context DataArrival comes on the thread pool instead.
    Private Shared Sub PlainContext()
        Threading.SynchronizationContext.SetSynchronizationContext(New Threading.SynchronizationContext)
    End Sub

    ' Polls as frmNLM does, so that DataArrival can run
    Private Shared Sub WaitFor(ByVal Done As Func(Of Boolean))
        Dim sw As Stopwatch = Stopwatch.StartNew()
        Do While Not Done() And sw.ElapsedMilliseconds < 5000
            System.Windows.Forms.Application.DoEvents()
        Loop
    End Sub

End Class
