''' <summary>
''' Acts as the client side of a network license server, showing its progress as text drawn onto the
''' logo picture. The server host comes from LicenseManagerIP when that is set, and otherwise from a
''' UDP broadcast on ports 50001 and 50002. Each command is a text message sent over TCP to port
''' 50000, and the reply is read by polling the buffers that the DataArrival handlers fill, with
''' Application.DoEvents keeping events flowing. ServerHostName, KeySerial, EncryptedLicense and
''' tmrServerPing are shared by all operations. A caller typically runs RequestLicense, then
''' LicenseValidated, which starts the periodic refresh, and finally ReleaseLicense.
''' </summary>
Public Class frmNLM
    Public ServerHostName As String
    Public LicenseRefresh As Integer
    Public KeySerial As String
    Public strProductString As String
    Public EncryptedLicense As String
    Private UDPMessage As String
    Private TCPMessage As String
    Private picBMP As Bitmap
    Private picG As Graphics
    Private picPen As Pen
    Private picFont As Font
    Private picPos As Integer = 5
    Private picFHeight As Integer = 17
    Private Sub FrmNLM_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' picBMP is immediately reassigned to picLogo.Image, so text is drawn onto the image
        ' already shown; picLogo must have an image for Graphics.FromImage to succeed.
        picBMP = New Bitmap(picLogo.Width, picLogo.Height)
        picBMP = picLogo.Image
        picG = Graphics.FromImage(picBMP)
        picFont = New Font("Tahoma", 14, FontStyle.Bold)
        picPen = New Pen(Color.White, 1)
    End Sub

    Private Sub FrmNLM_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        tmrServerPing.Enabled = False
        WinsockTCP.Close()
        WinsockUDP.Close()
    End Sub

    Private Sub FrmNLM_Disposed(sender As Object, e As EventArgs) Handles Me.Disposed
        picBMP.Dispose()
        picFont.Dispose()
        picPen.Dispose()
    End Sub

    Private Sub TPrint(ByVal iString As String)
        If Me.Visible = True Then
            picG.DrawString(iString, picFont, Brushes.White, New Point(5, picPos))
            picPos += picFHeight
            picLogo.Image = picBMP
        End If
    End Sub

    Private Sub TmrServerPing_Tick(sender As Object, e As EventArgs) Handles tmrServerPing.Tick
        Dim strResponse As String

        ' The counter is raised before the attempt and cleared only on REFRESH_SUCCESS, so it
        ' counts the ticks since the last successful refresh.
        LicenseRefresh += 1

        If ServerHostName = "" Then ServerHostName = MySearchForLicenseServer()
        If ServerHostName <> "" Then
            strResponse = WaitForTCPMessage("NCP_LICENSE_REFRESH:" & KeySerial, 5000)
            WinsockTCP.Close()
            If strResponse = "REFRESH_SUCCESS" Then
                LicenseRefresh = 0
            End If
        End If

        ' For example, six ticks in a row without a REFRESH_SUCCESS reply bring the counter to 6,
        ' which stops the timer and resets the counter.
        If LicenseRefresh < 6 Then
            TimerEnable(tmrServerPing, 10000)
        Else
            tmrServerPing.Enabled = False
            LicenseRefresh = 0
        End If

    End Sub

    Public Sub LicenseValidated(ByVal blnValidated As Boolean)
        Dim sw As New Stopwatch

        If blnValidated = True Then
            TPrint("Validation successful")
            ' Refresh paints the message first because the busy loop below does not pump messages,
            ' so nothing would be redrawn during the one-second pause.
            Me.Refresh()
            sw.Start()
            Do While sw.ElapsedMilliseconds <= 1000
            Loop
            TimerEnable(tmrServerPing, 10000)
        Else
            ' A failed validation clears the serial, so later refresh, release and checkout
            ' messages carry an empty serial until SerialNumber is set again.
            KeySerial = ""
            tmrServerPing.Enabled = False
        End If
        Me.Hide()
    End Sub

    ''' <summary>
    ''' The setter discards its value, so the license can only be changed through requests, check-in
    ''' or release.
    ''' </summary>
    Public Property License() As String
        Get
            License = EncryptedLicense
        End Get
        Set(value As String)
        End Set
    End Property

    Public Property SerialNumber() As String
        Get
            SerialNumber = KeySerial
        End Get
        Set(value As String)
            KeySerial = value
        End Set
    End Property

    Public Property Connected() As Boolean
        Get
            Connected = tmrServerPing.Enabled
        End Get
        Set(value As Boolean)
        End Set
    End Property

    Public Property HostName() As String
        Get
            HostName = ServerHostName
        End Get
        Set(value As String)
            ServerHostName = value
        End Set
    End Property

    Public Sub RequestLicense(ByVal strProductCode As String)
        Dim strResult As String = ""

        strProductString = strProductCode

        ' Only a product code of exactly six characters triggers a request; otherwise
        ' EncryptedLicense is left unchanged, and an empty result never overwrites it either.
        If Len(strProductString) = 6 Then
            Me.Show()
            strResult = MyRequestLicense(strProductString)
        End If
        If strResult <> "" Then EncryptedLicense = strResult

    End Sub

    Private Function MyRequestLicense(ByVal strProductString As String) As String

        Dim sw As New Stopwatch
        Dim strResponse As String
        Dim strVolumeSN As String
        Dim strComputerName As String

        ' An already held license is returned without any network traffic; the two messages only
        ' show progress.
        If EncryptedLicense <> "" Then
            'We already have a license
            TPrint("Requesting license...")
            TPrint("Validating license...")
            Return EncryptedLicense
        Else
            If ServerHostName = "" Then
                ' MySearchForLicenseServer stores the host in ServerHostName itself, so only the
                ' emptiness of its result is checked here.
                strResponse = MySearchForLicenseServer()
                If strResponse = "" Then
                    Return ""
                End If
            End If

            TPrint("Requesting license...")
            strVolumeSN = GetVolumeSN()
            strComputerName = WinsockTCP.LocalHostName & " : " & WinsockTCP.LocalIP
            ' The server's reply text becomes the license string, except NO_LICENSE, which is
            ' turned into an empty result below.
            strResponse = WaitForTCPMessage("NCP_LICENSE_REQUEST: " & strProductString & ":" & strVolumeSN & ":" & strComputerName, 5000)
            WinsockTCP.Close()
            If strResponse = "" Then
                TPrint("No response from license manager...")
                sw.Restart()
                Do While sw.ElapsedMilliseconds < 1000
                    Application.DoEvents()
                Loop
            ElseIf strResponse = "NO_LICENSE" Then
                TPrint("No licenses available...")
                sw.Restart()
                Do While sw.ElapsedMilliseconds < 2000
                    Application.DoEvents()
                Loop
                strResponse = ""
            Else
                TPrint("Validating license...")
            End If
            ' This extra half-second pause follows every outcome, so each message stays visible
            ' before the form may be hidden.
            sw.Restart()
            Do While sw.ElapsedMilliseconds < 500
                Application.DoEvents()
            Loop
            Return strResponse
        End If
    End Function

    ''' <summary>
    ''' The server's reply is ignored; the refresh timer stops and the local license is cleared
    ''' regardless of the reply.
    ''' </summary>
    Public Sub ReleaseLicense()
        If ServerHostName = "" Then ServerHostName = MySearchForLicenseServer()
        If ServerHostName <> "" Then
            WaitForTCPMessage("NCP_LICENSE_RELEASE:" & KeySerial, 5000)
            WinsockTCP.Close()
        End If
        tmrServerPing.Enabled = False
        EncryptedLicense = ""

    End Sub

    Public Function CheckOutLicense(ByVal strSerial As String) As String
        ' Any runtime error jumps straight to the return, giving whatever strResponse held at that
        ' point, which is empty before a reply arrives.
        On Error GoTo Errhand
        Dim strResponse As String = ""      'Ensure failure returns an empty string

        If ServerHostName = "" Then ServerHostName = MySearchForLicenseServer()
        If ServerHostName <> "" Then
            strResponse = WaitForTCPMessage("NCP_LICENSE_CHECKOUT: " & strSerial, 5000)
            WinsockTCP.Close()
            ' A successful checkout stops the refresh pings.
            If strResponse = "CHECKOUT_SUCCESS" Then
                tmrServerPing.Enabled = False
            End If
        End If
Errhand:
        Return strResponse

    End Function

    Public Function CheckInLicense(ByVal strKeyFile As String, ByVal strSeed As String) As Boolean
        Dim strResponse As String = ""

        If ServerHostName = "" Then ServerHostName = MySearchForLicenseServer()
        If ServerHostName <> "" Then
            Dim strComputerName As String = WinsockTCP.LocalHostName & " : " & WinsockTCP.LocalIP
            strResponse = WaitForTCPMessage("NCP_LICENSE_CHECKIN: " & strKeyFile & ": " & strSeed & ": " & strComputerName, 5000)
            WinsockTCP.Close()
        End If
        ' On success the key file itself is kept as the license, and the refresh timer is started
        ' directly instead of through TimerEnable.
        If strResponse = "CHECKIN_SUCCESS" Then
            tmrServerPing.Enabled = True
            EncryptedLicense = strKeyFile
            CheckInLicense = True
        Else
            CheckInLicense = False
        End If
    End Function

    Private Function MySearchForLicenseServer() As String
        Dim sw As New Stopwatch
        Dim intTries As Integer
        Dim intIndex As Integer

        ' Either branch takes LicenseManagerIP as the host and skips the broadcast search.
        If IsValidIP(LicenseManagerIP) Then
            ServerHostName = LicenseManagerIP
            Return ServerHostName
        ElseIf LicenseManagerIP <> "" Then
            ServerHostName = LicenseManagerIP
            Return ServerHostName
        End If

        Try
            ' The socket is configured only when CtlState is 0 (closed), so a socket left in
            ' another state keeps its earlier settings.
            If WinsockUDP.CtlState = 0 Then
                WinsockUDP.Protocol = MSWinsockLib.ProtocolConstants.sckUDPProtocol
                WinsockUDP.RemoteHost = "255.255.255.255"
                WinsockUDP.RemotePort = 50002
                WinsockUDP.Bind(50001, WinsockUDP.LocalHostName)
            End If

        Catch ex As Exception
            WinsockUDP.Close()
            Return ""
        End Try

        UDPMessage = ""
        ' Up to ten broadcasts are sent, with a one-second wait after each, so an unanswered
        ' search takes about ten seconds.
        For intTries = 0 To 9
            WinsockUDP.SendData("NCP_GET_SERVER_HOSTNAME")
            TPrint("Contacting license server...")
            sw.Restart()
            Do While sw.ElapsedMilliseconds < 1000
                Application.DoEvents()
                If UDPMessage <> "" Then
                    Exit Do
                End If
            Loop
            If UDPMessage <> "" Then Exit For
        Next

        If UDPMessage <> "" Then
            TPrint("Checking server hostname...")

            ' A reply must be longer than the nine-character HOSTNAME: prefix and start with it;
            ' any other reply leaves ServerHostName as it was.
            If Len(UDPMessage) > 9 Then
                If UDPMessage.Substring(0, 9) = "HOSTNAME:" Then
                    ServerHostName = Trim$(Mid$(UDPMessage, 10))
                    ' Replies to several broadcasts are appended into one buffer, so the text is
                    ' cut at the next HOSTNAME: marker.
                    intIndex = InStr(1, ServerHostName, "HOSTNAME:", vbTextCompare)
                    If intIndex > 0 Then
                        ' InStr is 1-based, so intIndex - 1 is the length to keep; for
                        ' "srv1HOSTNAME:srv1", intIndex is 5 and the result is "srv1".
                        ServerHostName = ServerHostName.Substring(0, intIndex - 1)
                    End If
                Else
                End If
            End If
        Else
            TPrint("No response from server...")
            sw.Restart()
            Do While sw.ElapsedMilliseconds < 1000
                Application.DoEvents()
            Loop
        End If
        ' The UDP socket is closed after every search, so the next search binds it again.
        WinsockUDP.Close()
        Return ServerHostName
    End Function

    Private Function WaitForTCPMessage(ByVal strMessage As String, ByVal intTimeout As Single) As String
        Dim sw As New Stopwatch

        If ServerHostName = "" Then Return ""

        ' Any state other than closed is reset before connecting, because a fresh Connect is made
        ' for each message.
        If WinsockTCP.CtlState Then
            WinsockTCP.Close()
        End If
        WinsockTCP.Connect(ServerHostName, 50000)
        sw.Start()
        ' Waits up to three seconds for the connection. If it never connects, nothing is sent, and
        ' the full intTimeout still elapses before an empty string is returned.
        Do While sw.ElapsedMilliseconds < 3000
            Application.DoEvents()
            If WinsockTCP.CtlState = MSWinsockLib.StateConstants.sckConnected Then
                Exit Do
            End If
        Loop
        ' The buffer is cleared before sending, so an earlier reply cannot be mistaken for this
        ' one.
        TCPMessage = ""
        If WinsockTCP.CtlState = MSWinsockLib.StateConstants.sckConnected Then
            WinsockTCP.SendData(strMessage)
        End If
        sw.Restart()
        Do While sw.ElapsedMilliseconds < intTimeout
            Application.DoEvents()
            ' The wait ends as soon as any data has arrived, and the text received up to that
            ' moment is returned. Callers close the socket afterwards.
            If TCPMessage <> "" Then
                Exit Do
            End If
        Loop
        Return TCPMessage
    End Function

    Private Sub WinsockUDP_DataArrival(sender As Object, e As AxMSWinsockLib.DMSWinsockControlEvents_DataArrivalEvent) Handles WinsockUDP.DataArrival
        Dim strData As String = ""

        WinsockUDP.GetData(strData)
        ' Appending keeps data from several arrivals together; MySearchForLicenseServer clears
        ' this buffer before each search.
        UDPMessage &= strData
    End Sub

    Private Sub WinsockTCP_DataArrival(sender As Object, e As AxMSWinsockLib.DMSWinsockControlEvents_DataArrivalEvent) Handles WinsockTCP.DataArrival
        Dim strData As String = ""

        WinsockTCP.GetData(strData)
        ' Appending keeps data from several arrivals together; WaitForTCPMessage clears this
        ' buffer before sending.
        TCPMessage &= strData

    End Sub
End Class
