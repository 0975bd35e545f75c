'--------------------------------------------------------------------------------
'    Component     : modLicense
'    Description   : Module containing StickFont licensing information
'--------------------------------------------------------------------------------
Module modLicense

    ' Valid product codes
    Public Enum prodCode
        ''' <summary>
        ''' Each value is compared with PCode after DeconstructKey, and every check in this module
        ''' accepts StickFont only.
        ''' </summary>
        NCPlot = 4
        StickFont = 5
        StickFontEditor = 6
        SketchNC = 7
    End Enum

    '===============================================================================
    '= Public license registration function                                        =
    '-------------------------------------------------------------------------------
    '= Usage: LicenseRegister(strUserName,strUserKey)                              =
    '-------------------------------------------------------------------------------
    Public Function LicenseRegister(ByVal strUserName As String, ByVal strUserKey As String) As Boolean

        Dim i As Integer, strKey As String, K As String, C As String, n As String, Cn As String

        n = "" : Cn = ""

        ' Any runtime error below jumps to LSerr, so the caller gets False instead of an
        ' exception.
        On Error GoTo LSerr
        ' The user ID embedded in the key must equal the ID derived from the entered name, which
        ' ties each key to one user name.
        i = GetUserID(strUserName)                   ' Get User ID
        strKey = StripKey(strUserKey)                ' Strip key
        ' On success DeconstructKey fills the shared fields PCode, PType, MajorVer, MinorVer,
        ' KeyID and UserID, which the tests below read.
        If DeconstructKey(strKey) = True Then
            ' Registering a valid license
            If UserID = i Then
                ' A full license needs PType 1 or 2 and a major version equal to the running
                ' application's major version.
                If (PCode = prodCode.StickFont) And (MajorVer = My.Application.Info.Version.Major) And (PType > 0) And (PType < 3) Then
                    ' Register full license
                    UserName = strUserName
                    ' Puts dashes after the 4th and 8th characters of the key, e.g. "ABCDEFGHIJKL"
                    ' becomes "ABCD-EFGH-IJKL". CheckLicense later reads the first 14 characters
                    ' back as the key and the rest as the user name.
                    strKey = Left$(strKey, 4) + "-" + Mid$(strKey, 5, 4) + "-" + Mid$(strKey, 9)
                    n = strKey & UserName
                    ' K holds one character for each character of n and is built from the volume
                    ' serial number, so the saved text decodes only with the same volume's key.
                    K = GetEncryptKey(GetVolumeSN, Len(n))
                    C = ""
                    For i = 1 To Len(n)
                        ' Each character is XORed with its key character and written as two
                        ' lowercase hex digits, e.g. &H41 Xor &H03 gives "42", and a result of &HA
                        ' is padded to "0a".
                        Cn = Hex(AscW(Mid(n, i, 1)) Xor AscW(Mid(K, i, 1)))
                        If Len(Cn) = 1 Then Cn = "0" & Cn
                        C = C + LCase$(Cn)
                        ' Pairs are separated by single spaces, so m characters become 3m-1
                        ' characters of text, which CheckLicense reverses with (length+1)/3.
                        If i < Len(n) Then C = C & " "
                    Next
                    SaveKeyFile(C)
                    ' Sanitize the hack
                    C = Space$(Len(C))
                    K = Space$(Len(K))
                    n = Space$(Len(n))
                    Cn = Space$(Len(Cn))
                    Registered = True
                    TrialActive = False
                    KeyError = False
                    Return True
                ElseIf (PCode = prodCode.StickFont) And (MajorVer = My.Application.Info.Version.Major) And (PType = 3) Then
                    ' Register trial license
                    If TrialActive = True Then
                        ' This message is shown when a trial key is entered while a trial is
                        ' already running, and nothing is saved.
                        MsgM = USTR("8b c6 86 9d 8e cb 2d 53 bf d2 8e ca eb de b3 b1 dc ca ed dd ae 8b d3 2e fe 5b f6 aa d7 da bf da ff")
                        MsgBox(MsgM, MsgBoxStyle.Exclamation, "StickFont")
                        Exit Function
                    End If
                    ' TrialResets counts the trial restarts that remain, and at zero the trial key
                    ' is refused.
                    If TrialResets < 1 Then
                        MsgM = USTR("10 b8 b6 da 31 4e 3a 7e 48 2c d7 c6 36 cc 4e 3a ac cb 9b 9d 8e de 33 56 b1 c9 c0 0b ed")
                        MsgBox(MsgM, MsgBoxStyle.Exclamation, "StickFont")
                        Exit Function
                    End If
                    ' Starts a new 15-day period from today and uses up one reset before the trial
                    ' data is saved.
                    DaysLeft = 15
                    TrialResets = TrialResets - 1
                    InstallDate = Today
                    Registered = False
                    KeyError = False
                    TrialActive = True
                    SaveTrialInfo("StickFont.v3")
                    Return True
                End If
            End If
        End If
' Reached by falling through when any check fails, as well as through the error jump, so every
' unaccepted key returns False.
LSerr:
        Return False

    End Function

    '===============================================================================
    '= Public license testing function                                              =
    '-------------------------------------------------------------------------------
    '= Usage: LicenseTest(strUserName,strUserKey)                                  =
    '-------------------------------------------------------------------------------
    Public Function LicenseTest(ByVal strUserName As String, ByVal strUserKey As String) As Boolean

        Dim i As Integer, S As String

        ' These copies keep the shared key fields as they were before DeconstructKey overwrites
        ' them.
        Dim A1 As Integer = PCode
        Dim A2 As Integer = PType
        Dim A3 As Integer = MajorVer
        Dim A4 As Integer = MinorVer
        Dim A5 As Double = KeyID
        Dim A6 As Double = UserID

        On Error GoTo LSerr
        i = GetUserID(strUserName)                  ' Get User ID
        S = StripKey(strUserKey)                    ' Strip key
        If DeconstructKey(S) = True Then
            If UserID = i Then
                ' This is True only when the given name and key decode to exactly the fields
                ' already loaded, i.e. the pair matches the current license.
                If ((A1 = PCode) And (A2 = PType) And (A3 = MajorVer) And (A4 = MinorVer) And (A5 = KeyID) And (A6 = UserID)) Then
                    Return True
                End If
            End If
        End If
        ' When there is no match, the earlier field values are put back so that the test leaves
        ' the loaded license unchanged.
        PCode = A1 : PType = A2 : MajorVer = A3 : MinorVer = A4 : KeyID = A5 : UserID = A6
LSerr:
        Return False

    End Function

    '===============================================================================
    '= Public license checking sub                                                  =
    '-------------------------------------------------------------------------------
    '= Usage: CheckLicense()                                                       =
    '-------------------------------------------------------------------------------
    Public Sub CheckLicense()

        Dim S As String, strKey As String, strFile As String = ""

        ' Check for license file
        If System.IO.File.Exists(LicenseFilePath) Then
            strFile = System.IO.File.ReadAllText(LicenseFilePath)
            ' A license file shorter than 45 characters is treated as unusable, and it is deleted.
            If Len(strFile) < 45 Then
                LicenseCheckedOut = False
                System.IO.File.Delete(LicenseFilePath)
                strFile = ""
            End If
        End If

        ' Get key from license file, if any
        If strFile <> "" Then

            If Len(strFile) < 45 Then Exit Sub

            Dim i As Integer, j As Integer, n As Integer, L As Integer

            ' Generate the unlocking key
            L = (Len(strFile) + 1) / 3
            SNKey = GetEncryptKey(GetVolumeSN, L)

            ' Retrieve a license file
            S = ""
            For i = 1 To L
                ' The hex pairs start at positions 1, 4, 7 and so on. Each pair is parsed and
                ' XORed with the same volume-derived key character that LicenseRegister used.
                n = Base16To10(UCase(Mid(strFile, (i * 3) - 2, 2)))
                S += ChrW(n Xor AscW(Mid(SNKey, i, 1)))
            Next
            SNKey = Space(Len(SNKey))
            ' The layout matches what LicenseRegister writes: the dashed 14-character key comes
            ' first and the user name follows.
            UserName = Mid(S, 15)
            strKey = StripKey(Left(S, 14))
            j = GetUserID(UserName)
            If DeconstructKey(strKey) = True Then
                If UserID = j Then
                    If (PCode = prodCode.StickFont) And (MajorVer = My.Application.Info.Version.Major) And (PType > 0) And (PType < 3) Then
                        LicenseFile = strFile
                        Registered = True
                        strKey = Space$(Len(strKey))
                        Exit Sub
                    End If
                End If

            End If

            ' Invalid stored license
            LicenseCheckedOut = False
            System.IO.File.Delete(LicenseFilePath)
            strFile = ""
            strKey = Space$(Len(strKey))
        End If

        ' Check network server
        If NLMEnabled = True Then
            ' The text the server returns uses the same encoded format as the local file, and it
            ' is decoded with this machine's volume key.
            frmNLM.RequestLicense("050300")

            ' Get key from license file, if any
            strFile = frmNLM.License
            If strFile <> "" Then
                If Len(strFile) < 45 Then Exit Sub
                Dim i As Integer, j As Integer, n As Integer, L As Integer

                ' Generate the unlocking key
                L = (Len(strFile) + 1) / 3
                SNKey = GetEncryptKey(GetVolumeSN, L)

                ' Retrieve a license file
                S = ""
                For i = 1 To L
                    n = Base16To10(UCase(Mid(strFile, (i * 3) - 2, 2)))
                    S = S & ChrW(n Xor AscW(Mid(SNKey, i, 1)))
                Next
                SNKey = Space(Len(SNKey))
                UserName = Mid(S, 15)
                ' Here, unlike the local file path, the 14 characters go to DeconstructKey without
                ' StripKey.
                strKey = Left(S, 14)
                j = GetUserID(UserName)

                If DeconstructKey(strKey) And (UserID = j) Then

                    If (PCode = prodCode.StickFont) And (MajorVer = My.Application.Info.Version.Major) And (PType > 0) And (PType < 3) Then

                        ' Valid network license
                        frmNLM.SerialNumber = GenerateSerial()
                        ' After the server is told the license is valid, frmMain's server ping
                        ' timer is started.
                        frmNLM.LicenseValidated(True)
                        LicenseFile = strFile
                        NetworkLicense = True
                        Registered = True
                        frmMain.tmrServerPing.Enabled = True
                        strKey = Space$(Len(strKey))
                        Exit Sub

                    End If

                Else
                    ' Any failed decode or user ID mismatch is reported back to the server as a
                    ' rejected license.
                    frmNLM.LicenseValidated(False)
                End If
                strKey = Space$(Len(strKey))
            Else
                frmNLM.LicenseValidated(False)
            End If
        End If

        ' See that we have a trial license
        If CheckTrialLicense("StickFont.v3") Then

            ' Retrieve trial information
            If GetTrialInfo("StickFont.v3") = False Then
                MsgM = "Could not verify the validity of your license information!" & vbCrLf & vbCrLf
                MsgBox(MsgM, MsgBoxStyle.Exclamation, "StickFont")
                Registered = False
                TrialActive = False
                KeyError = True
                Exit Sub
            End If

            ' See if this is a new version or not
            If My.Application.Info.Version.Revision <= TrialRevision Then

                ' Same Version --
                ' Check for system date modification
                Dim LVal As Integer
                LVal = DaysLeft
                ' DaysLeft is InstallDate plus 15 days minus today, so a trial installed 10 days
                ' ago gives 5.
                DaysLeft = DateDiff(DateInterval.Day, Today, DateAdd(DateInterval.Day, 15, InstallDate))
                ' A count that went up since the last run, or one above 15, means the date moved
                ' backwards. For example, a stored 5 that is now 7 is refused.
                If (LVal < DaysLeft) Or (LVal > 15) Or (DaysLeft > 15) Then
                    MsgM = "The system date has been modified since this application was last run!" & vbCrLf
                    MsgM = MsgM & "Please correct the system date and re-start this application"
                    MsgBox(MsgM, MsgBoxStyle.Exclamation, "StickFont")
                    Registered = False
                    TrialActive = False
                    KeyError = True
                    Exit Sub
                End If

                ' Check days left
                If DaysLeft <= 0 Then

                    ' Trial has expired
                    TrialActive = False
                    Registered = False
                    KeyError = False
                    ' Save trial information
                    SaveTrialInfo("StickFont.v3")
                    Exit Sub
                End If
                Registered = False
                TrialActive = True
                KeyError = False
                ' Save trial information
                SaveTrialInfo("StickFont.v3")
                Exit Sub
            End If
        End If

        ' Reset trial information
        DaysLeft = 15
        TrialResets = 2
        TrialRevision = My.Application.Info.Version.Revision
        Registered = False
        KeyError = False
        TrialActive = True
        InstallDate = Today
        SaveTrialInfo("StickFont.v3")

    End Sub

End Module
