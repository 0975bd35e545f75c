'------------------------------------------------------------------------------
' Stand-in for the MS Winsock ActiveX control (MSWINSCK.OCX, seen through
' AxMSWinsockLib and MSWinsockLib), which is a Windows COM control and is not
' here. frmNLM talks to the licence server with it. This does the same work over
' System.Net.Sockets, with only the members frmNLM and its designer use:
'   UDP: Bind, then SendData to RemoteHost:RemotePort (255.255.255.255 is a
'        broadcast); datagrams that come back raise DataArrival.
'   TCP: Connect (returns at once; CtlState turns sckConnected or sckError),
'        SendData; what the server sends back raises DataArrival.
' GetData hands over what has arrived. DataArrival is raised on the thread that
' made the control, through its SynchronizationContext, so a caller that waits
' with Application.DoEvents sees it. The control shows nothing on the form.
' It is a plain Control: an AxHost cannot be shown under Mono.
'------------------------------------------------------------------------------
Imports System.Net
Imports System.Net.Sockets
Imports System.Threading

Namespace Global.AxMSWinsockLib

    ' Passed with DataArrival; the data itself is read with GetData
    Public Class DMSWinsockControlEvents_DataArrivalEvent
        Inherits EventArgs
    End Class

    Public Class AxWinsock
        Inherits Control
        Implements System.ComponentModel.ISupportInitialize

        Public Event DataArrival(sender As Object, e As DMSWinsockControlEvents_DataArrivalEvent)

        ' Text goes over the wire in the system's code page, as the control sends it
        Private Shared ReadOnly myEncoding As System.Text.Encoding = System.Text.Encoding.Default

        Private ReadOnly myLock As New Object
        Private mySocket As Socket
        Private myState As MSWinsockLib.StateConstants = MSWinsockLib.StateConstants.sckClosed
        ' Every Bind, Connect and Close starts a new session; a worker of an older one stays quiet
        Private mySession As Integer
        Private ReadOnly myData As New System.Text.StringBuilder
        Private myContext As SynchronizationContext

        Public Sub New()
            ' Like the ActiveX control, nothing of it is seen at run time
            Visible = False
            myContext = SynchronizationContext.Current
        End Sub

        ' Saved state of the ActiveX control; the stand-in keeps none
        Public Property OcxState As AxHost.State

        Public Property Protocol As MSWinsockLib.ProtocolConstants = MSWinsockLib.ProtocolConstants.sckTCPProtocol
        Public Property RemoteHost As String = ""
        Public Property RemotePort As Integer

        Public ReadOnly Property CtlState As MSWinsockLib.StateConstants
            Get
                Return myState
            End Get
        End Property

        Public ReadOnly Property LocalHostName As String
            Get
                Return Dns.GetHostName()
            End Get
        End Property

        ' First IPv4 address of this machine's name
        Public ReadOnly Property LocalIP As String
            Get
                Try
                    For Each A As IPAddress In Dns.GetHostAddresses(Dns.GetHostName())
                        If A.AddressFamily = AddressFamily.InterNetwork Then Return A.ToString
                    Next
                Catch ex As SocketException
                End Try
                Return IPAddress.Loopback.ToString
            End Get
        End Property

        '===============================================================================
        '= UDP: opens LocalPort. An IP literal binds that address only; a host name     =
        '= stands for this machine, so all of its addresses are bound                   =
        '-------------------------------------------------------------------------------
        Public Sub Bind(ByVal LocalPort As Integer, ByVal LocalHost As String)
            Dim A As IPAddress = Nothing
            Dim S As Socket

            If myState <> MSWinsockLib.StateConstants.sckClosed Then
                Throw New InvalidOperationException("Invalid operation at current state")
            End If
            If Not IPAddress.TryParse(LocalHost, A) Then A = IPAddress.Any

            S = New Socket(AddressFamily.InterNetwork, SocketType.Dgram, ProtocolType.Udp)
            Try
                S.EnableBroadcast = True
                S.Bind(New IPEndPoint(A, LocalPort))
            Catch
                S.Close()
                Throw
            End Try

            Dim Session As Integer = NewSession(S, MSWinsockLib.StateConstants.sckOpen)
            StartWorker(Sub() Receive(S, Session))
        End Sub

        '===============================================================================
        '= TCP: starts connecting and returns at once                                  =
        '-------------------------------------------------------------------------------
        Public Sub Connect(ByVal Host As String, ByVal Port As Integer)
            Dim S As Socket

            If myState <> MSWinsockLib.StateConstants.sckClosed Then
                Throw New InvalidOperationException("Invalid operation at current state")
            End If
            RemoteHost = Host
            RemotePort = Port

            S = New Socket(AddressFamily.InterNetwork, SocketType.Stream, ProtocolType.Tcp)
            Dim Session As Integer = NewSession(S, MSWinsockLib.StateConstants.sckConnecting)
            StartWorker(Sub()
                            Try
                                S.Connect(New IPEndPoint(ResolveHost(Host), Port))
                            Catch ex As Exception
                                SetState(Session, MSWinsockLib.StateConstants.sckError)
                                Return
                            End Try
                            If SetState(Session, MSWinsockLib.StateConstants.sckConnected) Then Receive(S, Session)
                        End Sub)
        End Sub

        ' UDP sends a datagram to RemoteHost:RemotePort, TCP sends on the connection
        Public Sub SendData(ByVal Data As String)
            Dim Bytes() As Byte = myEncoding.GetBytes(Data)

            If myState = MSWinsockLib.StateConstants.sckOpen Then
                mySocket.SendTo(Bytes, New IPEndPoint(ResolveHost(RemoteHost), RemotePort))
            ElseIf myState = MSWinsockLib.StateConstants.sckConnected Then
                mySocket.Send(Bytes)
            Else
                Throw New InvalidOperationException("Wrong protocol or connection state for the requested transaction or request")
            End If
        End Sub

        ' Everything that has arrived and not been read yet
        Public Sub GetData(ByRef Data As String)
            SyncLock myLock
                Data = myData.ToString
                myData.Clear()
            End SyncLock
        End Sub

        Public Sub Close()
            Dim S As Socket

            SyncLock myLock
                mySession += 1
                S = mySocket
                mySocket = Nothing
                myState = MSWinsockLib.StateConstants.sckClosed
                myData.Clear()
            End SyncLock
            If S IsNot Nothing Then S.Close()
        End Sub

        Public Sub BeginInit() Implements System.ComponentModel.ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements System.ComponentModel.ISupportInitialize.EndInit
        End Sub

        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing Then Close()
            MyBase.Dispose(disposing)
        End Sub

        '-------------------------------------------------------------------------------
        Private Function NewSession(ByVal S As Socket, ByVal State As MSWinsockLib.StateConstants) As Integer
            ' The caller's thread is the one DataArrival is raised on
            If SynchronizationContext.Current IsNot Nothing Then myContext = SynchronizationContext.Current
            SyncLock myLock
                mySession += 1
                mySocket = S
                myState = State
                myData.Clear()
                Return mySession
            End SyncLock
        End Function

        ' False when the session has been closed meanwhile
        Private Function SetState(ByVal Session As Integer, ByVal State As MSWinsockLib.StateConstants) As Boolean
            SyncLock myLock
                If Session <> mySession Then Return False
                myState = State
                Return True
            End SyncLock
        End Function

        Private Shared Sub StartWorker(ByVal Work As ThreadStart)
            Dim T As New Thread(Work)
            T.IsBackground = True
            T.Start()
        End Sub

        Private Shared Function ResolveHost(ByVal Host As String) As IPAddress
            Dim A As IPAddress = Nothing
            If IPAddress.TryParse(Host, A) Then Return A
            For Each A In Dns.GetHostAddresses(Host)
                If A.AddressFamily = AddressFamily.InterNetwork Then Return A
            Next
            Throw New SocketException(SocketError.HostNotFound)
        End Function

        ' Runs on a worker thread until the socket is closed
        Private Sub Receive(ByVal S As Socket, ByVal Session As Integer)
            Dim Buffer(8191) As Byte
            Dim n As Integer
            Dim From As EndPoint = New IPEndPoint(IPAddress.Any, 0)

            Do
                Try
                    If S.SocketType = SocketType.Dgram Then
                        n = S.ReceiveFrom(Buffer, From)
                    Else
                        n = S.Receive(Buffer)
                    End If
                Catch ex As Exception
                    ' Close ends the wait this way too; then the session is over and this is quiet
                    SetState(Session, MSWinsockLib.StateConstants.sckError)
                    Return
                End Try

                If n = 0 And S.SocketType = SocketType.Stream Then
                    ' The other end has closed the connection
                    SetState(Session, MSWinsockLib.StateConstants.sckClosing)
                    Return
                End If

                SyncLock myLock
                    If Session <> mySession Then Return
                    myData.Append(myEncoding.GetString(Buffer, 0, n))
                End SyncLock

                If myContext Is Nothing Then
                    RaiseDataArrival(Session)
                Else
                    myContext.Post(AddressOf RaiseDataArrival, Session)
                End If
            Loop
        End Sub

        Private Sub RaiseDataArrival(ByVal Session As Object)
            SyncLock myLock
                ' Closed meanwhile, or an earlier event has read it already
                If Session <> mySession Or myData.Length = 0 Then Return
            End SyncLock
            RaiseEvent DataArrival(Me, New DMSWinsockControlEvents_DataArrivalEvent)
        End Sub

    End Class

End Namespace

Namespace Global.MSWinsockLib

    Public Enum ProtocolConstants
        sckTCPProtocol = 0
        sckUDPProtocol = 1
    End Enum

    Public Enum StateConstants
        sckClosed = 0
        sckOpen = 1
        sckConnecting = 6
        sckConnected = 7
        sckClosing = 8
        sckError = 9
    End Enum

End Namespace
