''' <summary>
''' Edits the shared PREFS settings live while the dialog is open. Nothing is committed on OK, which
''' only closes the form. Load copies PREFS into the text boxes, check boxes, sliders and colour
''' swatches. Each control's handler then writes its value straight back to PREFS and, for settings
''' that affect drawing, redraws frmMain.Pic1 through DrawViewport. The colour buttons share one
''' handler that works with FrmColorPicker through PickedColor and PickedColorValue. The selected
''' tab and the form position are saved when the form closes and restored on the next Load.
''' </summary>
Public Class FrmPreferences

    Private Sub FrmPreferences_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        RestoreFormPosition(Me)
        ApplyThemeColors()
        txtGridX.Text = RegionalFormat(PREFS.GridX, vF)
        txtGridY.Text = RegionalFormat(PREFS.GridY, vF)
        txtOrtho.Text = RegionalFormat(PREFS.OrthoAngle, vF)
        chkGraphicsSmoothing.Checked = PREFS.EnableViewSmoothing
        chkMouseWheelReverse.Checked = PREFS.MouseWheelDir
        ' Assigning the slider values here raises their ValueChanged handlers when a value differs
        ' from the current one, and those handlers refresh the caption labels.
        sldPointMarkerSize.Value = PREFS.PointMarkerSize
        sldPickDistance.Value = PREFS.PickDistance
        btnColor00.BackColor = LongToColor(PREFS.clBackColor)
        btnColor01.BackColor = LongToColor(PREFS.clZeroColor)
        btnColor02.BackColor = LongToColor(PREFS.clGrid)
        btnColor03.BackColor = LongToColor(PREFS.clSelected)
        btnColor04.BackColor = LongToColor(PREFS.clCrossHair)
        btnColor05.BackColor = LongToColor(PREFS.clDXF)
        btnColor06.BackColor = LongToColor(PREFS.clStartPoints)
        btnColor07.BackColor = LongToColor(PREFS.clEndPoints)
        btnColor12.BackColor = LongToColor(PREFS.clThemeColor1)
        btnColor13.BackColor = LongToColor(PREFS.clThemeColor2)
        btnColor14.BackColor = LongToColor(PREFS.clThemeColor3)
        btnColor15.BackColor = LongToColor(PREFS.clThemeTextColor)
        'Retreive the previous state of the panels from the regestry database
        SSTab1.SelectedIndex = CInt(Val(GetSetting("StickFont.v3", "General", "Preferences Tab", "0")))
    End Sub

    Private Sub FrmPreferences_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        SaveFormPosition(Me)
        ' Pairs with the GetSetting call in Load, using the same application, section and key
        ' strings.
        SaveSetting("StickFont.v3", "General", "Preferences Tab", CStr(SSTab1.SelectedIndex))
    End Sub

    Private Sub BtnOk_Click(sender As Object, e As EventArgs) Handles btnOk.Click
        Close()
    End Sub

    Private Sub TxtGridX_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txtGridX.Validating
        ' Runs when focus leaves the box rather than on every keystroke, so a redraw happens once
        ' per edit. Val reads only the leading number, so "2.5mm" gives 2.5 and text that is not a
        ' number gives 0.
        PREFS.GridX = Val(txtGridX.Text)
        With frmMain
            DrawViewport(VP, .Pic1, Nothing)
        End With
    End Sub

    Private Sub TxtGridY_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txtGridY.Validating
        PREFS.GridY = Val(txtGridY.Text)
        With frmMain
            DrawViewport(VP, .Pic1, Nothing)
        End With
    End Sub

    Private Sub TxtOrtho_TextChanged(sender As Object, e As EventArgs) Handles txtOrtho.TextChanged
        ' Unlike the grid boxes, this updates PREFS on every keystroke and triggers no redraw.
        PREFS.OrthoAngle = Val(txtOrtho.Text)
    End Sub


    Private Sub ChkGraphicsSmoothing_CheckedChanged(sender As Object, e As EventArgs) Handles chkGraphicsSmoothing.CheckedChanged
        PREFS.EnableViewSmoothing = chkGraphicsSmoothing.Checked
        With frmMain
            DrawViewport(VP, .Pic1, Nothing)
        End With
    End Sub

    Private Sub ChkMouseWheelReverse_CheckedChanged(sender As Object, e As EventArgs) Handles chkMouseWheelReverse.CheckedChanged
        PREFS.MouseWheelDir = chkMouseWheelReverse.Checked
    End Sub

    Private Sub SldPointMarkerSize_ValueChanged(sender As Object, e As EventArgs) Handles sldPointMarkerSize.ValueChanged
        If Not IsHandleCreated Then Exit Sub ' Mono raises this from the designer's Minimum, before Load
        PREFS.PointMarkerSize = sldPointMarkerSize.Value
        lblPointMarkerSize.Text = "Size of point marker" & vbCrLf & "= " & PREFS.PointMarkerSize
        With frmMain
            DrawViewport(VP, .Pic1, Nothing)
        End With
    End Sub

    Private Sub SldPickDistance_ValueChanged(sender As Object, e As EventArgs) Handles sldPickDistance.ValueChanged
        ' Same guard as the point-marker slider, so PREFS is not overwritten before Load has
        ' copied the stored value in.
        If Not IsHandleCreated Then Exit Sub
        PREFS.PickDistance = sldPickDistance.Value
        lblPickDistance.Text = "Picking distance" & vbCrLf & "= " & PREFS.PickDistance
    End Sub

    Private Sub BtnColor_Click(sender As Object, e As EventArgs) Handles btnColor00.Click, btnColor01.Click, btnColor02.Click, btnColor03.Click, btnColor04.Click, btnColor05.Click, btnColor06.Click, btnColor07.Click, btnColor12.Click, btnColor13.Click, btnColor14.Click, btnColor15.Click
        ' Seeds the picker with the swatch's current colour. The result comes back through the
        ' shared PickedColor and PickedColorValue variables, not through a return value.
        PickedColor = ColorToLong(sender.BackColor)
        FrmColorPicker.ShowDialog()
        ' If PickedColor holds -1000 after the dialog closes, the swatch and PREFS are left
        ' unchanged.
        If PickedColor = -1000 Then Exit Sub
        Dim v As Long = PickedColorValue
        sender.backcolor = LongToColor(v)
        ' Dispatches on the control's Name, so a renamed button would still change its swatch but
        ' no longer update PREFS.
        Select Case sender.Name
            Case "btnColor00" : PREFS.clBackColor = v
            Case "btnColor01" : PREFS.clZeroColor = v
            Case "btnColor02" : PREFS.clGrid = v
            Case "btnColor03" : PREFS.clSelected = v
            Case "btnColor04" : PREFS.clCrossHair = v
            Case "btnColor05" : PREFS.clDXF = v
            Case "btnColor06" : PREFS.clStartPoints = v
            Case "btnColor07" : PREFS.clEndPoints = v
            ' Theme colours repaint this form through ApplyThemeColors and leave before the
            ' viewport redraw, because they do not affect the drawing.
            Case "btnColor12", "btnColor13", "btnColor14", "btnColor15"
                Select Case sender.Name
                    Case "btnColor12" : PREFS.clThemeColor1 = v
                    Case "btnColor13" : PREFS.clThemeColor2 = v
                    Case "btnColor14" : PREFS.clThemeColor3 = v
                    Case "btnColor15" : PREFS.clThemeTextColor = v
                End Select
                ApplyThemeColors()
                Exit Sub
        End Select
        With frmMain
            DrawViewport(VP, .Pic1, Nothing)
        End With
    End Sub

    Private Sub BtnRestoreDefaultColors_Click(sender As Object, e As EventArgs) Handles btnRestoreDefaultColors.Click
        ' Each swatch is then reloaded from PREFS. Only the theme is reapplied here; frmMain's
        ' viewport is not redrawn by this handler.
        GetDefaultColorSettings()
        btnColor00.BackColor = LongToColor(PREFS.clBackColor)
        btnColor01.BackColor = LongToColor(PREFS.clZeroColor)
        btnColor02.BackColor = LongToColor(PREFS.clGrid)
        btnColor03.BackColor = LongToColor(PREFS.clSelected)
        btnColor04.BackColor = LongToColor(PREFS.clCrossHair)
        btnColor05.BackColor = LongToColor(PREFS.clDXF)
        btnColor06.BackColor = LongToColor(PREFS.clStartPoints)
        btnColor07.BackColor = LongToColor(PREFS.clEndPoints)
        btnColor12.BackColor = LongToColor(PREFS.clThemeColor1)
        btnColor13.BackColor = LongToColor(PREFS.clThemeColor2)
        btnColor14.BackColor = LongToColor(PREFS.clThemeColor3)
        btnColor15.BackColor = LongToColor(PREFS.clThemeTextColor)
        ApplyThemeColors()
    End Sub

End Class
