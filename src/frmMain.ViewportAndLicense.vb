Imports StickFont.modGeometry
Imports StickFont.modConfiguration
Imports StickFont.modColors
Imports StickFont.modPlot
Imports StickFont.modSnaps
Imports System.Drawing.Drawing2D
Imports System.IO
Imports System.Xml.Serialization
Imports System.Drawing
Imports StickFont.frmNLM
Imports StickFont.modLicenseSecurity
Imports StickFont.modMain

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    Public Sub DrawCommandPreview(ByVal X As Single, ByVal Y As Single, ByVal Button As Integer, ByVal Shift As Integer)

        'Access and function:   Public
        '
        'This routine handles the redraw of the command outline formed by the current position of the cursor and
        'the first clicked point.   It destroys the original lines and redraws them as the user moves the mouse.
        'In this way, only minimal redraws are required, without having to redraw the whole screen, and the user
        'can see clearly what she is doing.

        '***************WINDOW USERCONTROL VERSION *********************************

        Dim eX, eY As Single


        'The XOR drawing mode doesn't work properly on VB pictureboxes.   A different approach
        'is required.   First we make a copy of the underlying image to a temp bitmap.   Then
        'draw the outlines on this.   Finally display the temp bitmap, leaving the original
        'untouched

        tmpBMP = CloneImage(savedBMP)
        ' Outlines are drawn only on the clone, so savedBMP stays unmarked and each mouse move
        ' starts again from the clean image.
        Dim gcTemp As Graphics = Graphics.FromImage(tmpBMP)

        Dim pn As New Pen(LongToColor(PREFS.clSelected), 1)


        'Convert the [X,Y] screen coordinates into drawing coordinates and
        'place the values into the named variables

        GetDrawingPos(X, Y, eX, eY)


        'Draw the outline rectangle directly using the Screen coordinates
        'If the zoom corner is above and to the right of the Zoom Start
        'corner, then swap the left/right coordinates so that the rectangle drawn is positive
        'Otherwise the rectangle would have negative width/height and would not be displayed.


        Dim xLeft As Single         'left drawing rectangle coordinate
        Dim yTop As Single          'left uppper coordinate
        ' A zoom preview takes priority over selection, pan and drag.
        If StartZoom = True Then
            If X > ZoomCorner.X Then
                xLeft = ZoomCorner.X
            Else
                xLeft = X
            End If

            If Y > ZoomCorner.Y Then
                yTop = ZoomCorner.Y
            Else
                yTop = Y
            End If
            ' xLeft and yTop are the smaller corner values, and the size uses Abs. For example,
            ' ZoomCorner (100,50) with the cursor at (40,80) gives a rectangle at (40,50) that is
            ' 60 by 30.
            gcTemp.DrawRectangle(pn, xLeft, yTop, Math.Abs(X - ZoomCorner.X), Math.Abs(Y - ZoomCorner.Y))

            ' The outline shown by the last move is a clone of its own; it is released here.
            If Pic1.Image IsNot savedBMP And Pic1.Image IsNot ViewBMP Then Pic1.Image.Dispose()
            Pic1.Image = tmpBMP
            Pic1.Refresh()

            tmpBMP = Nothing

        Else

            If selStart = True Then
                ' The pen is solid only when the cursor is below and to the right of selCorner on
                ' both axes; any other direction gives a dotted outline.
                If X > selCorner.X And Y > selCorner.Y Then
                    pn.DashStyle = DashStyle.Solid
                Else
                    pn.DashStyle = DashStyle.Dot
                End If

                'Draw the outline rectangle directly using the Screen coordinates
                'If the zoom corner is above and to the right of the Zoom Start
                'corner, then swap the left/right coordinates so that the rectangle drawn is positive
                'Otherwise the rectangle would have negative width/height and would not be displayed.

                If X > selCorner.X Then
                    xLeft = selCorner.X
                Else
                    xLeft = X
                End If

                If Y > selCorner.Y Then
                    yTop = selCorner.Y
                Else
                    yTop = Y
                End If
                gcTemp.DrawRectangle(pn, xLeft, yTop, Math.Abs(X - selCorner.X), Math.Abs(Y - selCorner.Y))

                If Pic1.Image IsNot savedBMP And Pic1.Image IsNot ViewBMP Then Pic1.Image.Dispose()
                Pic1.Image = tmpBMP
                Pic1.Refresh()

                tmpBMP = Nothing
            Else

                'we are not drawing a zoom rectangle
                'See if we are doing a pan operation
                If PanActive = True And Button > 0 Then
                    MouseDragging = True
                    ' The offset is always taken from PanStart, the point where the drag began.
                    VP = MoveViewport(VP, CSng(X - PanStart.X), CSng(Y - PanStart.Y))
                    DrawViewport(VP, Pic1)
                    gcTemp.Dispose()
                    pn.Dispose()
                    tmpBMP.Dispose()
                    tmpBMP = Nothing
                    Exit Sub
                End If

                'see if we are moving an object

                If Button And 1 And Dragging Then

                    'draw a new outline
                    DragShift.X = eX - DragStart.X
                    DragShift.Y = eY - DragStart.Y

                    ' Keep UpdateInhibit(True) and UpdateInhibit(False) paired around the text box
                    ' writes.
                    UpdateInhibit(True)
                    ' The boxes show the object's location plus the drag shift; TObjects itself is
                    ' not changed here.
                    FrmTextSettings.txtXLoc.Text = RegionalFormat(TObjects(CInt(DragObject)).Location.X + DragShift.X, vF)
                    FrmTextSettings.txtYloc.Text = RegionalFormat(TObjects(CInt(DragObject)).Location.Y + DragShift.Y, vF)
                    UpdateInhibit(False)

                    DrawViewport(VP, Pic1)
                    SetEditFlag(True)
                    tmpBMP.Dispose()
                    tmpBMP = Nothing
                Else

                    'must be a standard click operation, perform the mouse click action
                    SnapToGrid(eX, eY)

                    If Pic1.Image IsNot savedBMP And Pic1.Image IsNot ViewBMP Then Pic1.Image.Dispose()
                    Pic1.Image = tmpBMP
                    Pic1.Refresh()

                    tmpBMP = Nothing
                End If
            End If
        End If
        gcTemp.Dispose()
        pn.Dispose()

    End Sub


    Public Sub MnuPan()

        'Access and function:   Public
        '
        'This is the handler for the pan button click.   If pan is active
        'we toggle it off, otherwise we enable pan.   Pan cannot be active
        'if any other mouse function has been activated

        'toggle pan
        If PanActive Then
            ' Pan can always be turned off; it can only be turned on when no zoom window is
            ' active.
            Pic1.Cursor = Cursors.Default
            PanActive = False
            stMessage.Text = ""
            sBar.Refresh()
            Exit Sub
        End If

        'if we are drawing a zoom window or pan is active return now
        If ZoomActive Then Exit Sub

        'activate pan if allowed
        Pic1.Cursor = Cursors.Hand
        PanActive = True
        stMessage.Text = "Click and drag the viewport to pan"
        sBar.Refresh()

    End Sub


    Private Function MoveViewport(ByVal iView As dViewport, ByVal iX As Single, ByVal iY As Single) As dViewport

        'Access and function:   Private
        '
        'This routine performs the viewport move when the user clicks and drags
        'the viewport.   The key here is that while this function can only move a viewport
        'from where it was at the start of the drag, it lets the user see the viewport move
        'in real time so the action is more intuitive.

        MoveViewport = iView
        With MoveViewport

            ' Both offsets are measured from savedVP, the viewport at drag start, so each mouse
            ' move recomputes the whole pan rather than adding to the last one. Left subtracts and
            ' Top adds because of the screen Y flip: with Scale 2, a 40 px drag right moves Left
            ' 20 units left.
            .Left = savedVP.Left - iX / iView.Scale
            ' Right and Bottom are rebuilt from the unchanged Width and Height, so panning never
            ' changes the viewport size.
            .Right = .Left + .Width
            .Top = savedVP.Top + iY / iView.Scale
            .Bottom = .Top + .Height

            .CP.X = .Left + .Width / 2
            .CP.Y = .Top + .Height / 2
        End With

    End Function


    Private Sub ZoomWindow(ByVal x1 As Single, ByVal y1 As Single, ByVal x2 As Single, ByVal y2 As Single)

        'Access and function:   Private
        '
        'This routine performs the zoom when the user defines the
        'window with the mouse.   It's important to check for a zero
        'sized window as this will cause an error when the viewport
        'is displayed due to attempting to divide by zero.

        Dim pC As dPoint
        Dim w, h As Single

        w = Math.Abs(x2 - x1)
        h = Math.Abs(y2 - y1)

        ' A click without a drag gives zero width or height and leaves the viewport unchanged.
        If w = 0 Or h = 0 Then Exit Sub

        'calculate the window start point
        If x2 > x1 Then
            ' pC becomes the lower corner on each axis, whichever order the points were given in.
            pC.X = x1
        Else
            pC.X = x2
        End If

        If y2 > y1 Then
            pC.Y = y1
        Else
            pC.Y = y2
        End If


        SetScale(VP, Pic1, pC.X, pC.Y, w, h)

        DrawViewport(VP, Pic1)

    End Sub


    Private Sub ZoomIn(ByVal zFactor As Single, Optional ByVal X As Single = 0, Optional ByVal Y As Single = 0)

        'Access and function:   Private
        '
        'This routine zooms the viewport by the given factor
        'and redraws it.

        'We work out the new view from the current viewport, so that zooming
        'is center-based rather than zooming to the top-left section
        'of the current viewport.

        CalcZoom(VP, Pic1, zFactor, X, Y)
        DrawViewport(VP, Pic1)

    End Sub


    ''' <summary>
    ''' The Single positions passed by callers are converted to Integer here, so fractional pixels
    ''' are rounded.
    ''' </summary>
    Private Sub GetDrawingPos(ByVal X As Integer, ByVal Y As Integer, ByRef dX As Single, ByRef dY As Single)

        'Access and function:   Private
        '
        'This routine gets the correct drawing coordinates for by translating the
        'screen coordinates [X, Y] to the logical equivalent. This routine
        'uses no API functions and does all the calculations directly.

        dX = VP.Left + X / VP.Scale
        ' Screen Y grows downward and drawing Y grows upward, so Y is measured down from the top
        ' edge VP.Top + VP.Height. For example, with Top 0, Height 100, Scale 2 and Y = 40, dY is
        ' 100 - 20 = 80.
        dY = VP.Top + (VP.Height) - Y / VP.Scale

    End Sub


    Public Sub SetEditFlag(ByVal newVal As Boolean)

        'Access and function:   Public
        '
        'This routine sets the global edit flag and alters
        'the status bar message.

        ProjectEditFlag = newVal
        If newVal Then
            sbarEdit.Text = "EDIT"
        Else
            sbarEdit.Text = ""
        End If
        sBar.Refresh()
    End Sub


    Private Sub TmrForceShutdown_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles tmrForceShutdown.Tick

        'Access and function:   Private
        '
        'This routine is activated when StickFont must shut down after the
        'user has been asked to save work. It clears the edit flag, stops
        'the timer and closes the form.

        SetEditFlag(False)

        ' The timer is stopped before Close so that a later tick cannot call Close a second time.
        tmrForceShutdown.Enabled = False

        Me.Close()

    End Sub


    Private Sub TmrServerPing_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles tmrServerPing.Tick

        'Access and function:   Private
        '
        'If the user is using a networked version of StickFont,
        'the program regularly checks the server to ensure that the connection
        'is still alive.   If the server cannot be contacted the program will
        'trigger an alert to the user before shutting down.

        'If there is no tracked connection then we must shut down

        If frmNLM.Connected = False Then

            ' The ping timer is stopped before the modal message box, because a Windows Forms
            ' timer keeps ticking while MsgBox runs its message loop and would show the alert
            ' again.
            tmrServerPing.Enabled = False

            MsgM = "StickFont has lost contact with the license server and must shut down" & vbCrLf & vbCrLf
            MsgM = MsgM & "Please save your work before it closes down"
            MsgBox(MsgM, vbExclamation, "StickFont")

            SaveProjectAs("STK")

            ' Disabling before setting the interval restarts the countdown. Me.Close then runs
            ' about 100 ms after SaveProjectAs returns, from the shutdown timer's tick rather than
            ' inside this handler.
            tmrForceShutdown.Enabled = False
            tmrForceShutdown.Interval = 100
            tmrForceShutdown.Enabled = True

            Exit Sub
        End If

    End Sub


    Private Sub MnuEnableLicenseServer()

        'Access and function:   Private
        '
        'Enables License server

        If NLMEnabled Then
            NLMEnabled = False
        Else
            NLMEnabled = True
        End If


        ' Both menu items and the check in/out entries follow NLMEnabled after the toggle.
        mnuHelpEnableLicenseServer.Checked = NLMEnabled

        'Enable / disable other check in/out routines
        mnuHelpCheckOutLicense.Enabled = NLMEnabled
        mnuHelpCheckInLicense.Enabled = NLMEnabled

        ' CLng(True) is -1 in Visual Basic, so the registry value is -1 when enabled and 0 when
        ' disabled.
        SaveSetting("StickFont LM", "Settings", "License Manager Enabled", CLng(NLMEnabled))

    End Sub


    Private Sub MnuCheckOutLicense()

        'Access and function:   Private
        '
        'Check out the network license from the server
        '
        'When the check out succeeds the license is saved to the
        'local key file and the server ping is stopped.

        'Check if license is already checked out
        If LicenseCheckedOut = True Then
            MsgM = "License is already checked out!"
            MsgBox(MsgM, vbExclamation, "StickFont")
            Exit Sub
        End If


        If Registered = False Then
            MsgM = "No license to check out!"
            MsgBox(MsgM, vbExclamation, "StickFont")
            Exit Sub
        End If

        Dim result As String = frmNLM.CheckOutLicense(GenerateSerial)

        ' Only the exact string "CHECKOUT_SUCCESS" counts as checked out. The setting is written
        ' on every path, so a failed attempt stores False.
        LicenseCheckedOut = (result = "CHECKOUT_SUCCESS")
        mnuHelpCheckOutLicense.Checked = LicenseCheckedOut

        SaveSetting("StickFont LM", "Settings", "License Checked Out", CLng(LicenseCheckedOut))

        If result = "CHECKOUT_SUCCESS" Then

            'Rewrite license file only if the check out was successful
            SaveKeyFile(frmNLM.License)

            'Disable license serverm menu click and server ping 
            'if license has been checked out
            mnuHelpEnableLicenseServer.Enabled = False
            ' While the licence is checked out there is no server ping, so losing the server
            ' cannot force a shutdown. A successful check-in turns the ping back on.
            tmrServerPing.Enabled = False

            MsgM = "License Check Out Succeeded!"
            MsgBox(MsgM, vbInformation, "StickFont")

        ElseIf result = "CHECKOUT_NOT_ALLOWED" Then

            MsgM = "License Check Out Prohibited by License Manager!"
            MsgBox(MsgM, vbExclamation, "StickFont")
        Else

            MsgM = "License Check Out Failed!"
            MsgBox(MsgM, vbInformation, "StickFont")
        End If

    End Sub


    <System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining Or System.Runtime.CompilerServices.MethodImplOptions.NoOptimization)>
    Private Sub MnuCheckInLicense()

        'Access and function:   Private
        '
        'Check in the network license to the server

        'Check if license file exists
        If Dir(LicenseFilePath) = "" Then
            MsgM = "No License to Check In!"
            MsgBox(MsgM, vbExclamation, "StickFont")
            Exit Sub
        End If

        Dim code As String = File.ReadAllText(LicenseFilePath)
        Dim serial As String = GetVolumeSN()
        Dim res As Boolean

        ' SerialNumber is assigned before CheckInLicense is called; keep this order.
        frmNLM.SerialNumber = GenerateSerial
        res = frmNLM.CheckInLicense(code, serial)

        ' On failure LicenseCheckedOut and its saved setting are left as they were.
        If res = True Then
            LicenseCheckedOut = False
            mnuHelpCheckOutLicense.Checked = LicenseCheckedOut

            SaveSetting("StickFont LM", "Settings", "License Checked Out", CLng(LicenseCheckedOut))
        End If

        If res = False Then
            MsgM = "License Check In Failed!"
            MsgBox(MsgM, vbInformation, "StickFont")
        Else
            'delete the license file
            If Dir(LicenseFilePath) <> "" Then
                File.Delete(LicenseFilePath)
            End If
            mnuHelpEnableLicenseServer.Enabled = True

            'Enable server check if the program is checked in
            TimerEnable(tmrServerPing, 1000 * 10)

            NetworkLicense = True

            MsgM = "License Check In Succeeded!"
            MsgBox(MsgM, vbInformation, "StickFont")
        End If

    End Sub


    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub
End Class
