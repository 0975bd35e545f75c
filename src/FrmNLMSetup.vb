Public Class FrmNLMSetup
    Private Sub FrmNLMSetup_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        RestoreFormPosition(Me)
        ApplyThemeColors()

        txtServerAddress.Text = LicenseManagerIP
        ActiveControl = txtServerAddress
    End Sub

    Private Sub FrmNLMSetup_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        SaveFormPosition(Me)
    End Sub

    Private Sub BtnOk_Click(sender As Object, e As EventArgs) Handles btnOk.Click
        ' An empty address makes frmNLM search the network for the server with a UDP broadcast.
        LicenseManagerIP = Trim(txtServerAddress.Text)
        SaveSetting("StickFont LM", "Settings", "License Manager IP", LicenseManagerIP)
        ' frmNLM keeps the server it found last; forgetting it makes the next request use the new
        ' address.
        frmNLM.HostName = ""
        Close()
    End Sub

    Private Sub BtnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Close()
    End Sub
End Class
