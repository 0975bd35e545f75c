''' <summary>
''' Edits SPNConfig(1 to 5): pan left/right, pan up/down, spin, tilt and zoom. Each row picks the
''' device axis (0 to 5, the cases of frmMain.GetSensorValue), the Speed and the Reversed flag. The
''' controls hold the values being edited; SPNConfig only changes on Apply or Ok, so Cancel drops
''' what was not applied. The values are saved with the other settings at exit.
''' </summary>
Public Class frm3DConnexionSetup

    Private Sub Frm3DConnexionSetup_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        RestoreFormPosition(Me)
        ApplyThemeColors()
        ShowSettings()
    End Sub

    Private Sub Frm3DConnexionSetup_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        SaveFormPosition(Me)
    End Sub

    ' The controls of one motion row, 1 to 5 as in SPNConfig
    Private Function AxisBox(i As Integer) As ComboBox
        Return {cboAxis1, cboAxis2, cboAxis3, cboAxis4, cboAxis5}(i - 1)
    End Function

    Private Function SpeedSlider(i As Integer) As TrackBar
        Return {sldAxis1, sldAxis2, sldAxis3, sldAxis4, sldAxis5}(i - 1)
    End Function

    Private Function ReversedBox(i As Integer) As CheckBox
        Return {chkReversed1, chkReversed2, chkReversed3, chkReversed4, chkReversed5}(i - 1)
    End Function

    ' Fills the controls from SPNConfig
    Private Sub ShowSettings()
        For i As Integer = 1 To 5
            ' An axis number outside 0 to 5 shows no choice; Apply then keeps it as it is.
            If SPNConfig(i).Axis >= 0 And SPNConfig(i).Axis <= 5 Then
                AxisBox(i).SelectedIndex = SPNConfig(i).Axis
            Else
                AxisBox(i).SelectedIndex = -1
            End If
            ' Setting a Value outside the slider's range throws, so a stored speed is held to it.
            With SpeedSlider(i)
                .Value = Math.Max(.Minimum, Math.Min(.Maximum, SPNConfig(i).Speed))
            End With
            ReversedBox(i).Checked = SPNConfig(i).Reversed
        Next
        ShowSpeeds()
    End Sub

    ' Writes the controls to SPNConfig
    Private Sub ApplySettings()
        For i As Integer = 1 To 5
            If AxisBox(i).SelectedIndex >= 0 Then SPNConfig(i).Axis = AxisBox(i).SelectedIndex
            SPNConfig(i).Speed = SpeedSlider(i).Value
            SPNConfig(i).Reversed = ReversedBox(i).Checked
        Next
    End Sub

    Private Sub ShowSpeeds()
        lblSpeed1.Text = CStr(sldAxis1.Value)
        lblSpeed2.Text = CStr(sldAxis2.Value)
        lblSpeed3.Text = CStr(sldAxis3.Value)
        lblSpeed4.Text = CStr(sldAxis4.Value)
        lblSpeed5.Text = CStr(sldAxis5.Value)
    End Sub

    Private Sub SldAxis_ValueChanged(sender As Object, e As EventArgs) Handles sldAxis1.ValueChanged, sldAxis2.ValueChanged, sldAxis3.ValueChanged, sldAxis4.ValueChanged, sldAxis5.ValueChanged
        ShowSpeeds()
    End Sub

    Private Sub BtnDefaults_Click(sender As Object, e As EventArgs) Handles btnDefaults.Click
        ' GetDefault3DconnexionSettings writes SPNConfig itself: the defaults are shown in the
        ' controls and SPNConfig is put back, so they take effect only on Apply or Ok.
        Dim Saved() As SpaceNavigatorType = CType(SPNConfig.Clone(), SpaceNavigatorType())
        GetDefault3DconnexionSettings()
        ShowSettings()
        Array.Copy(Saved, SPNConfig, Saved.Length)
    End Sub

    Private Sub BtnApply_Click(sender As Object, e As EventArgs) Handles btnApply.Click
        ApplySettings()
    End Sub

    Private Sub BtnOk_Click(sender As Object, e As EventArgs) Handles btnOk.Click
        ApplySettings()
        Close()
    End Sub

    Private Sub BtnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Close()
    End Sub

End Class
