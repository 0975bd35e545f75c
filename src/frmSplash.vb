Public Class frmSplash
    Private Sub FrmSplash_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ApplyThemeColors()
    End Sub

    ' The dialog is hidden, not unloaded, when it closes, so the state is read again each time it
    ' is shown (at start, after a trial check, and from Help > About).
    Private Sub FrmSplash_VisibleChanged(sender As Object, e As EventArgs) Handles MyBase.VisibleChanged
        If Visible Then ShowLicenseState()
    End Sub

    ' Version as the main window caption gives it, and the licence or trial state
    Private Sub ShowLicenseState()
        Dim mytitle As String

        mytitle = "StickFont v" & My.Application.Info.Version.Major & "."
        mytitle = mytitle & Format(My.Application.Info.Version.Minor, "00")
        If BetaVersion Then
            mytitle = mytitle & " BETA " & My.Application.Info.Version.Revision
        End If
        lblVersion.Text = mytitle

        If Registered Then
            lblLicense.Text = "Licensed to " & UserName
        ElseIf TrialActive Then
            If DaysLeft = 1 Then
                MsgM = "Trial version: 1 day left."
            Else
                MsgM = "Trial version: " & DaysLeft & " days left."
            End If
            lblLicense.Text = MsgM & vbCrLf & "Enter your name and key to register."
        ElseIf KeyError Then
            lblLicense.Text = "The licence information could not be verified." & vbCrLf & "Enter your name and key to register."
        Else
            lblLicense.Text = "The trial period has ended." & vbCrLf & "Enter your name and key to go on using StickFont."
        End If

        txtName.Enabled = Not Registered
        txtKey.Enabled = Not Registered
        cmd1.Enabled = Not Registered
        ' Without a licence or a running trial the user may only register or leave; Main then
        ' ends the program.
        cmd2.Enabled = Registered Or TrialActive
        cmd3.Enabled = Not cmd2.Enabled
    End Sub

    ' Register
    Private Sub Cmd1_Click(sender As Object, e As EventArgs) Handles cmd1.Click
        If LicenseRegister(Trim(txtName.Text), Trim(txtKey.Text)) Then
            txtKey.Text = ""
            ShowLicenseState()
        Else
            MsgM = "The name and key were not accepted." & vbCrLf & vbCrLf
            MsgM = MsgM & "Please enter your name and key exactly as you received them."
            MsgBox(MsgM, MsgBoxStyle.Exclamation, "StickFont")
        End If
    End Sub

    ' Continue
    Private Sub Cmd2_Click(sender As Object, e As EventArgs) Handles cmd2.Click
        Close()
    End Sub

    ' Exit
    Private Sub Cmd3_Click(sender As Object, e As EventArgs) Handles cmd3.Click
        Close()
    End Sub
End Class
