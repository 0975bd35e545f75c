''' <summary>
''' Centers itself on the primary screen when loaded. Ok closes it and, if the box is checked,
''' records the choice under the Startup settings.
''' </summary>
Public Class frmBetaMessage
    Private Sub FrmBetaMessage_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim scrWidth As Integer
        Dim scrHeight As Integer

        scrWidth = Screen.PrimaryScreen.Bounds.Width
        scrHeight = Screen.PrimaryScreen.Bounds.Height
        Left = (scrWidth / 2) - (Width / 2)
        Top = (scrHeight / 2) - (Height / 2)
    End Sub

    Private Sub BtnOk_Click(sender As Object, e As EventArgs) Handles btnOk.Click
        If chkDontShow.Checked = True Then
            ' The stored "-1" is the only value written here.
            SaveSetting("StickFont.v3", "Startup", "BETA Message", "-1")
        End If
        Close()
    End Sub
End Class
