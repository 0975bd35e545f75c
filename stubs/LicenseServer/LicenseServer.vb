'------------------------------------------------------------------------------
' Stand-in for the network licence manager, the server that hands out the
' program's network licences and that frmNLM talks to. It speaks the same
' messages on this machine but holds no licence, so it ALWAYS refuses: it never
' grants a request, a check-out, a check-in, a refresh or a release.
'   UDP 50002  NCP_GET_SERVER_HOSTNAME    -> HOSTNAME:<this host's name>
'   TCP 50000  NCP_LICENSE_REQUEST: ...   -> NO_LICENSE
'              NCP_LICENSE_CHECKOUT: ...  -> CHECKOUT_NOT_ALLOWED
'              NCP_LICENSE_CHECKIN: ...   -> CHECKIN_NOT_ALLOWED
'              NCP_LICENSE_REFRESH:...    -> NO_LICENSE
'              NCP_LICENSE_RELEASE:...    -> NO_LICENSE
' One TCP connection carries one request; the answer is sent and the connection
' closed. Each request is written to the console as one line.
' Run:  mono LicenseServer.exe      (Ctrl+C stops it)
'------------------------------------------------------------------------------
Imports System.Net
Imports System.Net.Sockets
Imports System.Threading

Public Module modLicenseServer

    Public Const TCPPort As Integer = 50000
    Public Const UDPPort As Integer = 50002

    ' The program's Winsock sends text in the system's code page
    Private ReadOnly myEncoding As Text.Encoding = Text.Encoding.Default
    Private ReadOnly myLock As New Object
    Private Started As Boolean

    Sub Main()
        StartServer()
        Console.WriteLine("License server stand-in on " & Dns.GetHostName() & ", UDP port " & UDPPort & ", TCP port " & TCPPort & ". It grants no licence. Ctrl+C stops it.")
        Thread.Sleep(Timeout.Infinite)
    End Sub

    '===============================================================================
    '= Opens both ports and answers on background threads; a second call does       =
    '= nothing                                                                       =
    '-------------------------------------------------------------------------------
    Public Sub StartServer()
        SyncLock myLock
            If Started Then Exit Sub

            Dim U As New UdpClient(New IPEndPoint(IPAddress.Any, UDPPort))
            Dim L As New TcpListener(IPAddress.Any, TCPPort)
            L.Server.SetSocketOption(SocketOptionLevel.Socket, SocketOptionName.ReuseAddress, True)
            L.Start()
            Started = True

            StartWorker(Sub() ServeUDP(U))
            StartWorker(Sub() ServeTCP(L))
        End SyncLock
    End Sub

    ' The answer to one TCP request; "" = none
    Public Function Answer(ByVal Request As String) As String
        If Request.StartsWith("NCP_LICENSE_REQUEST:") Then Return "NO_LICENSE"
        If Request.StartsWith("NCP_LICENSE_CHECKOUT:") Then Return "CHECKOUT_NOT_ALLOWED"
        If Request.StartsWith("NCP_LICENSE_CHECKIN:") Then Return "CHECKIN_NOT_ALLOWED"
        ' Nothing was ever handed out, so there is nothing to refresh or release
        If Request.StartsWith("NCP_LICENSE_REFRESH:") Then Return "NO_LICENSE"
        If Request.StartsWith("NCP_LICENSE_RELEASE:") Then Return "NO_LICENSE"
        Return ""
    End Function

    Private Sub ServeUDP(ByVal U As UdpClient)
        Dim From As IPEndPoint = Nothing
        Dim Request As String, Reply As String

        Do
            Try
                Request = myEncoding.GetString(U.Receive(From))
            Catch ex As SocketException
                Continue Do
            End Try
            Reply = ""
            If Request.Trim = "NCP_GET_SERVER_HOSTNAME" Then Reply = "HOSTNAME:" & Dns.GetHostName()
            Log("UDP", From, Request, Reply)
            If Reply <> "" Then
                Dim Bytes() As Byte = myEncoding.GetBytes(Reply)
                U.Send(Bytes, Bytes.Length, From)
            End If
        Loop
    End Sub

    Private Sub ServeTCP(ByVal L As TcpListener)
        Do
            Dim C As TcpClient = L.AcceptTcpClient()
            StartWorker(Sub() ServeClient(C))
        Loop
    End Sub

    Private Sub ServeClient(ByVal C As TcpClient)
        Dim Buffer(8191) As Byte
        Dim n As Integer
        Dim Request As String = "", Reply As String
        Dim From As IPEndPoint = C.Client.RemoteEndPoint

        Try
            C.ReceiveTimeout = 5000
            Dim Stream As NetworkStream = C.GetStream()
            ' A request comes as one message; take what arrives with it
            Do
                n = Stream.Read(Buffer, 0, Buffer.Length)
                Request &= myEncoding.GetString(Buffer, 0, n)
            Loop While n > 0 And Stream.DataAvailable
            Reply = Answer(Request)
            Log("TCP", From, Request, Reply)
            If Reply <> "" Then
                Dim Bytes() As Byte = myEncoding.GetBytes(Reply)
                Stream.Write(Bytes, 0, Bytes.Length)
            End If
        Catch ex As Exception
            Log("TCP", From, Request, "(" & ex.Message & ")")
        Finally
            C.Close()
        End Try
    End Sub

    Private Sub Log(ByVal Kind As String, ByVal From As IPEndPoint, ByVal Request As String, ByVal Reply As String)
        If Reply = "" Then Reply = "(no answer)"
        Console.WriteLine(Now.ToString("HH:mm:ss") & "  " & Kind & " from " & From.Address.ToString & "  " & Request & "  ->  " & Reply)
    End Sub

    Private Sub StartWorker(ByVal Work As ThreadStart)
        Dim T As New Thread(Work)
        T.IsBackground = True
        T.Start()
    End Sub

End Module
