' Handles the main form's commands: view and help menu and toolbar clicks, status-bar hints, the
' grid toggles, the recent-files list, text creation and duplication, background drawing edits,
' undo and redo, and new, open and save of projects. Most commands change shared state (TObjects,
' gFile, cObject, the configuration in CurCFG) and then call DrawViewport to redraw. Edits that
' change the project push an undo state and set the edit flag, but only when ProjectChanged
' reports a difference. The recent-file routines share the RecentFiles array, using slots 1 to 30,
' and keep the menus and the stored settings in step through UpdateRecentFiles. SaveProject and
' SaveProjectAs leave MsgR at vbCancel when saving fails or is cancelled, and the save prompts in
' NewProject, MnuOpenProject and OpenRecentDrawing check that value.
Imports System.IO

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    '--------------------------------------------------------------------------
    '   This handles all buttons and menu items in the View Menu

    Private Sub ViewMenu_Click(sender As Object, e As System.EventArgs) _
        Handles mnuViewZoomWindow.Click, _
                mnuViewZoomExtents.Click, _
                mnuViewZoomSelected.Click, _
                mnuViewZoomIn.Click, _
                mnuViewZoomOut.Click, _
                mnuViewPan.Click

        ' The branch is chosen by matching the sender's Name string, so renaming a menu item
        ' without changing its Case string leaves that item doing nothing.
        Select Case sender.Name

            Case Is = "mnuViewZoomWindow"
                MnuZoomWindow()
            Case Is = "mnuViewZoomExtents"
                ' The Boolean picks the mode for ZoomWindowExtents: False for the extents item and
                ' True for the zoom-selected item.
                ZoomWindowExtents(VP, Pic1, False)
            Case Is = "mnuViewZoomSelected"
                ZoomWindowExtents(VP, Pic1, True)
            Case Is = "mnuViewZoomIn"
                ' Zoom in uses a factor of 1.1 and zoom out uses 1/1.1, about 0.909, so one step
                ' in and one step out return to the same scale (1.1 × 0.909 ≈ 1).
                ZoomIn(1.1, 0, 0)
            Case Is = "mnuViewZoomOut"
                ZoomIn(1 / 1.1, 0, 0)
            Case Is = "mnuViewPan"
                MnuPan()

        End Select
    End Sub

    Private Sub ViewMenu_MouseEnter(sender As Object, e As EventArgs) _
        Handles mnuViewZoomWindow.MouseEnter, _
                mnuViewZoomExtents.MouseEnter, _
                mnuViewZoomSelected.MouseEnter, _
                mnuViewZoomIn.MouseEnter, _
                mnuViewZoomOut.MouseEnter, _
                mnuViewPan.MouseEnter

        ' Each item's Tag holds its hint text, which is shown in the status bar while the pointer
        ' is over the item.
        stMessage.Text = CStr(sender.Tag)

    End Sub

    Private Sub MnuViewToolbar_Click(sender As Object, e As EventArgs) _
        Handles tbViewZoomWindow.Click, _
                tbViewZoomExtents.Click, _
                tbViewZoomSelected.Click, _
                tbViewZoomIn.Click, _
                tbViewZoomOut.Click, _
                tbViewPan.Click

        ' The toolbar buttons repeat the View menu actions, matched by their own "tb" names.
        Select Case sender.Name

            Case Is = "tbViewZoomWindow"
                MnuZoomWindow()
            Case Is = "tbViewZoomExtents"
                ZoomWindowExtents(VP, Pic1, False)
            Case Is = "tbViewZoomSelected"
                ZoomWindowExtents(VP, Pic1, True)
            Case Is = "tbViewZoomIn"
                ZoomIn(1.1, 0, 0)
            Case Is = "tbViewZoomOut"
                ZoomIn(1 / 1.1, 0, 0)
            Case Is = "tbViewPan"
                MnuPan()

        End Select
    End Sub

    '--------------------------------------------------------------------------
    '   This handles all buttons and menu items in the Help Menu

    '   Process the Help Menu clicks...
    Private Sub HelpMenu_Click(sender As Object, e As System.EventArgs) _
        Handles mnuHelpStickFontHelp.Click, _
                mnuHelpReleaseNotes.Click, _
                mnuHelpAboutStickFont.Click, _
                 mnuHelpEnableLicenseServer.Click, _
                    mnuHelpCheckOutLicense.Click, _
                    mnuHelpCheckInLicense.Click, _
                    mnuHelpLicenseManagerSettings.Click

        ' The mix of "Case Is =" and plain "Case" forms makes no difference; both compare the name
        ' for equality.
        Select Case sender.Name
            Case Is = "mnuHelpStickFontHelp"
                MnuHelpShowHelp()
            Case Is = "mnuHelpReleaseNotes"
                MnuHelpShowReleaseNotes()
            Case Is = "mnuHelpAboutStickFont"
                frmSplash.ShowDialog()

            Case "mnuHelpEnableLicenseServer"
                MnuEnableLicenseServer()

            Case "mnuHelpCheckOutLicense"
                MnuCheckOutLicense()

            Case "mnuHelpCheckInLicense"
                MnuCheckInLicense()

            Case "mnuHelpLicenseManagerSettings"
                FrmNLMSetup.ShowDialog()

        End Select
    End Sub

    Private Sub HelpMenu_MouseEnter(sender As Object, e As EventArgs) _
        Handles mnuHelpStickFontHelp.MouseEnter, _
            mnuHelpReleaseNotes.MouseEnter, _
            mnuHelpAboutStickFont.MouseEnter, _
             mnuHelpEnableLicenseServer.MouseEnter, _
             mnuHelpCheckOutLicense.MouseEnter, _
             mnuHelpCheckInLicense.MouseEnter, _
             mnuHelpLicenseManagerSettings.MouseEnter

        stMessage.Text = CStr(sender.Tag)

    End Sub

    '--------------------------------------------------------------------------
    '   This sets some callback actions...

    Private Sub SetCallbackAction(iAction As CallbackActionType, iParameter As String, iDelay As Integer)
        ' The timer is stopped before the interval and action change, so a tick that is already
        ' pending cannot run with half-updated values. Re-enabling it then starts a new delay of
        ' iDelay milliseconds.
        tmrAction.Enabled = False
        tmrAction.Interval = iDelay
        CallBackAction = iAction
        CallBackParameter = iParameter
        tmrAction.Enabled = True

    End Sub

    Private Sub TmrAction_Tick(sender As Object, e As EventArgs) Handles tmrAction.Tick
        ' The timer acts as a one-shot: it turns itself off first, so each SetCallbackAction call
        ' leads to one action at most.
        tmrAction.Enabled = False

        Select Case CallBackAction

            Case Is = CallbackActionType.Refresh
                DrawViewport(VP, Pic1)

            Case Is = CallbackActionType.Resize
                ' After the form is laid out again, the splitter is restored to the distance
                ' stored in the configuration.
                Form_Resize()
                SplitContainer1.SplitterDistance = CurCFG.SplitterDistance

            Case Is = CallbackActionType.Open_Recent_File
                OpenRecentDrawing(CallBackParameter)

        End Select

        ' The action is reset to None, so a stray later tick does nothing.
        CallBackAction = CallbackActionType.None

    End Sub

    Private Sub TxtString_TextChanged(sender As Object, e As EventArgs) Handles txtString.TextChanged

        '-------------------------------------------------------------------------
        '   This checks if the typing is fast enough that we don't
        '   need to calculate font data on every keystroke.  If so,
        '   we'll wait until the typing is done before generating
        '   the new display

        If TextConverting Then
            ' A conversion is already running, so it is asked to cancel, and tmrRefresh is started
            ' so that the text is converted again once typing pauses.
            CancelOperation = True
            TimerEnable(tmrRefresh, 500)
        Else
            FrmTextSettings.ConvertString()
        End If
    End Sub

    Private Sub tmrRefresh_Tick(sender As Object, e As EventArgs) Handles tmrRefresh.Tick
        ' The refresh timer is one-shot as well: it turns itself off and then converts the final
        ' text a single time.
        tmrRefresh.Enabled = False
        FrmTextSettings.ConvertString()
    End Sub

    '--------------------------------------------------------------------------
    '   This inverts all selections... (TAB)

    Private Sub CMDSelectionInvert()

        Dim i As Integer

        ' cObject ends as the highest index that is selected after the inversion, or 0 if none is.
        ' For example, with objects 1 to 3 and only 2 selected, objects 1 and 3 become selected
        ' and cObject = 3.
        cObject = 0
        ' Text objects are numbered from 1; slot 0 of TObjects is not used as an object.
        For i = 1 To UBound(TObjects)
            TObjects(i).Selected = Not TObjects(i).Selected
            If TObjects(i).Selected Then cObject = i
        Next i

        ' As in CMDSelectAll, the last selected object becomes the current one for the settings
        ' form; with nothing selected the form is disabled.
        If cObject > 0 Then FrmTextSettings.EnableSettings() Else FrmTextSettings.DisableSettings()

        DrawViewport(VP, Pic1)

        Return

    End Sub

    '--------------------------------------------------------------------------
    '   Select all entities in all text objects

    Private Sub CMDSelectAll()
        Dim n As Integer
        Dim i As Integer

        '-------------------------------------------------------------------------
        '   If there are no text objects, then there's nothing to select

        If UBound(TObjects) = 0 Then Return

        '-------------------------------------------------------------------------
        '   Set all objects in all text settings to the "selected" state

        For i = 1 To UBound(TObjects)
            TObjects(i).Selected = True
        Next

        ' The last object becomes the current one, whose settings the settings form shows.
        cObject = UBound(TObjects)

        FrmTextSettings.EnableSettings()

        '--------------------------------------------------------------------------
        '   This redraws the screen

        DrawViewport(VP, Pic1)

        '--------------------------------------------------------------------------
        '   Count the number of selected entities and display it in the status bar

        n = GetSelectionCount()
        ' With no selected entities, the status message is left unchanged.
        If n = 1 Then
            stMessage.Text = "1 entity was selected"
        ElseIf n > 1 Then
            stMessage.Text = CStr(n) & " entities were selected"
        End If

        sBar.Refresh()

    End Sub

    Private Sub GetRecentFiles()

        Dim i As Integer
        Dim n As Integer
        Dim fPath As String

        ' n is the next slot to fill, and it only advances for settings that are present, so
        ' stored entries are packed from slot 1.
        n = 1
        For i = 1 To 30
            ' Keys File01 to File30 are read from the "Recent Files" section of the VB application
            ' settings; Format(i, "00") gives two digits, e.g. 7 → "File07".
            fPath = GetSetting("StickFont.v3", "Recent Files", "File" & Format(i, "00"), "")
            If Not (IsNothing(fPath)) Then
                RecentFiles(n) = fPath
                n = n + 1
            Else
                RecentFiles(n) = ""
            End If
        Next

        UpdateRecentFiles()

    End Sub

    Private Sub UpdateRecentFiles()
        Dim i As Integer

        ' Both the File menu list and the toolbar Open drop-down are rebuilt from scratch, so they
        ' always match RecentFiles.
        mnuFileOpenRecent.DropDownItems.Clear()
        tbFileOpen.DropDownItems.Clear()

        For i = 0 To 30
            ' Blank slots get no menu entry, so the lists show only real paths.
            If RecentFiles(i) <> "" Then
                mnuFileOpenRecent.DropDownItems.Add(RecentFiles(i))
                tbFileOpen.DropDownItems.Add(RecentFiles(i))
            End If
        Next

        ' Each rebuild also writes the list back to the settings, so every change to RecentFiles
        ' that goes through here is stored.
        SaveRecentFiles()

    End Sub

    Private Sub SaveRecentFiles()

        Dim i As Integer
        Dim n As Integer

        n = 1
        For i = 1 To 30
            ' Blank strings are not Nothing, so they are written too. This lets cleared slots
            ' overwrite old stored paths under the same key numbers.
            If Not (IsNothing(RecentFiles(i))) Then
                SaveSetting("StickFont.v3", "Recent Files", "File" & Format(n, "00"), RecentFiles(i))
                n = n + 1
            End If
        Next

    End Sub

    Private Sub ClearRecentFiles()
        Dim i As Integer

        For i = 1 To 30
            ' Blanking every slot and saving replaces all 30 stored keys with empty values.
            RecentFiles(i) = ""
        Next

        mnuFileOpenRecent.DropDownItems.Clear()
        tbFileOpen.DropDownItems.Clear()
        SaveRecentFiles()

    End Sub

    Sub AddRecentFile(fPath As String)

        Dim i As Integer
        Dim q As Integer
        ' The new list is built in a separate array of 31 slots (0 to 30) and then replaces
        ' RecentFiles as a whole.
        Dim rFiles(30) As String

        For i = 1 To 30
            rFiles(i) = ""
        Next
        ' The added path always goes to slot 1, at the top of the list.
        rFiles(1) = fPath

        q = 1
        ' Old entries follow in their order, skipping any that match the new path regardless of
        ' case, so a reopened file moves to the top and is not listed twice. For example, [A, B,
        ' C] plus b gives [b, A, C]. Reading stops before the last slot, so at most 29 older
        ' entries are kept.
        For i = 1 To UBound(RecentFiles) - 1
            If RecentFiles(i).ToUpper <> fPath.ToUpper Then
                q = q + 1
                rFiles(q) = RecentFiles(i)
            End If
        Next
        RecentFiles = rFiles
        UpdateRecentFiles()

    End Sub

    Private Sub RemoveRecentFile(fPath As String)
        Dim i As Integer
        Dim n As Integer

        For i = 1 To UBound(RecentFiles)
            ' Matching ignores case, as in AddRecentFile.
            If RecentFiles(i).ToUpper = fPath.ToUpper Then Exit For
        Next i

        ' When no entry matches, the For loop ends with i one past the upper bound, so nothing is
        ' removed.
        If i > UBound(RecentFiles) Then Return

        If i < UBound(RecentFiles) Then
            ' Later entries move up by one to close the gap. For example, removing B from [A, B,
            ' C] gives [A, C, C] before the last slot is blanked.
            For n = i To UBound(RecentFiles) - 1
                RecentFiles(n) = RecentFiles(n + 1)
            Next
        End If

        RecentFiles(UBound(RecentFiles)) = ""
        UpdateRecentFiles()

    End Sub

    Private Sub SbarGSnap_Click(sender As Object, e As EventArgs) Handles sbarGSnap.Click

        ' Snap is switched to the opposite state, and the status-bar indicator is updated to
        ' match.
        If CurCFG.SnapOn Then
            CurCFG.SnapOn = False
        Else
            CurCFG.SnapOn = True
        End If

        SetGridSnapStatus(CurCFG.SnapOn)

    End Sub

    Private Sub SbarGridStatus_Click(sender As Object, e As EventArgs) Handles sbarGridStatus.Click

        If CurCFG.GridON Then
            CurCFG.GridON = False
        Else
            CurCFG.GridON = True
        End If

        ' Unlike snap, the grid is visible, so the view is redrawn at once.
        SetGridStatus(CurCFG.GridON)
        DrawViewport(VP, Pic1)

    End Sub

    Private Sub MnuHelpShowHelp()
        ' The help and release-notes files are looked up in the Manuals folder under AppPath and
        ' opened through ShellFile.
        ShellFile(IO.Path.Combine(AppPath, "Manuals", "StickFont Help.chm"), "")
    End Sub
    Private Sub MnuHelpShowReleaseNotes()
        ShellFile(IO.Path.Combine(AppPath, "Manuals", "Release Notes.txt"), "")
    End Sub


    '--------------------------------------------------------------------------
    '   This contains routines to handle the edit menu commands...

    Private Sub NewText()
        ' Everything else is deselected, so the new object is the only selection and becomes
        ' cObject.
        UnSelectAll()

        ' The new object is added at the end of TObjects, one past the current upper bound, with
        ' an empty geometry list.
        cObject = UBound(TObjects) + 1
        ReDim Preserve TObjects(cObject)

        ReDim TObjects(cObject).gFile(0)
        TObjects(cObject).Selected = True
        TObjects(cObject).Layer = ActiveLayer
        TObjects(cObject).FontName = CharSetName

        ' All the default settings are written between UpdateInhibit(True) and
        ' UpdateInhibit(False). After that, one ConvertString call builds the text with the
        ' defaults.
        UpdateInhibit(True)

        txtString.ReadOnly = False
        txtString.Enabled = True
        NewTextCount += 1
        ' Setting the text raises TxtString_TextChanged, which may start a conversion before the
        ' defaults below are applied; the ConvertString call after the block converts again with
        ' the final settings.
        txtString.Text = "New Text " & CStr(NewTextCount)

        With FrmTextSettings
            .gbTextSettings.Enabled = True
            .txtHeight.Text = "1.0"
            .txtXLoc.Text = "0.0"
            .txtYloc.Text = "0.0"
            .txtAngle.Text = "0.0"
            .chkTextOnArc.Checked = False
            .chkArcCCW.Checked = False
            .txtArcRadius.Text = "1.0"
            .optAlign2.Checked = True
            ' tAlign is set directly along with the optAlign2 button.
            tAlign = 3
            .Slider1.Value = 50
            .lblSpacing.Text = "Character Spacing:  50"
            .Slider2.Value = 50
            .lblScaling.Text = "Width Scaling:  50"
            .Slider3.Value = 50
            .lblvSpacing.Text = "Line Spacing:  50"
            .optNoMirror.Checked = True
        End With

        FrmTextSettings.UpdateLabels()
        UpdateInhibit(False)
        FrmTextSettings.ConvertString()
        SetEditFlag(True)

        ' The new object is recorded as an undo step of the new-text kind.
        PushToUndoStack(cmdType.CMD_NEW_TEXT)

        Return

    End Sub

    Private Sub DuplicateText()

        Dim i As Long
        Dim n As Long
        Dim m As Long

        ' The count is taken before the loop, so copies appended during the loop are not visited
        ' and copied again.
        n = UBound(TObjects)

        m = 0
        For i = 1 To n
            If TObjects(i).Selected Then
                ReDim Preserve TObjects(UBound(TObjects) + 1)
                ' The copy goes to the end of the array and is left selected, while the original
                ' is deselected. For example, with 3 objects and only 2 selected, object 4 is
                ' added and selected, and object 2 is deselected.
                TObjects(UBound(TObjects)) = TObjects(i)
                TObjects(UBound(TObjects)).Selected = True
                TObjects(i).Selected = False
                ' The copy of the current object becomes the current one for the settings form.
                If i = cObject Then cObject = UBound(TObjects)
                m += 1
            End If
        Next

        DrawViewport(VP, Pic1)

        ' The copies are an edit, undone as new text.
        If ProjectChanged() Then
            PushToUndoStack(cmdType.CMD_NEW_TEXT)
            SetEditFlag(True)
        End If

        ' When nothing was selected, m stays 0 and the message reads "Created 0 new objects".
        If m = 1 Then
            MsgM = "Created 1 new object"
        Else
            MsgM = "Created " & CStr(m) & " new objects"
        End If

        stMessage.Text = MsgM
        sBar.Refresh()

    End Sub

    '--------------------------------------------------------------------------
    '   Background Drawing Commands...

    Private Sub CMDBgndFlipHorizontal()

        ' The line given for mirroring runs from (0,0) to (0,100), along the Y axis, which flips
        ' the background drawing left to right.
        MirrorGeometry(gFile, New GeometryEntity(entType.Feed, ToPoint(0, 0), ToPoint(0, 100), Nothing))
        DrawViewport(VP, Pic1)

        '-------------------------------------------------------------------------
        '   This saves the current state to the undo stack...

        If ProjectChanged() Then
            PushToUndoStack(cmdType.CMD_BGND_DRAWING_FLIP_HORZ)
            SetEditFlag(True)
        End If
        Return

    End Sub

    Private Sub CMDBgndFlipVertical()

        ' Here the line runs from (0,0) to (100,0), along the X axis, which flips the drawing top
        ' to bottom.
        MirrorGeometry(gFile, New GeometryEntity(entType.Feed, ToPoint(0, 0), ToPoint(100, 0), Nothing))
        DrawViewport(VP, Pic1)

        If ProjectChanged() Then
            PushToUndoStack(cmdType.CMD_BGND_DRAWING_FLIP_VERT)
            SetEditFlag(True)
        End If
        Return

    End Sub

    Private Sub CMDBgndShift()

        Dim xa As String
        Dim ya As String
        Dim Delta As dPoint

        xa = InputBox("Enter X shift amount", "StickFont", "0")
        ' InputBox returns an empty string on Cancel, so either prompt can abort the shift before
        ' anything changes.
        If xa = "" Then Return
        ya = InputBox("Enter Y shift amount", "StickFont", "0")
        If ya = "" Then Return

        ' Val reads the leading number of the text, so "2.5mm" gives 2.5 and text with no leading
        ' number gives 0.
        Delta = ToPoint(Val(xa), Val(ya))
        ShiftGeometry(gFile, Delta)
        DrawViewport(VP, Pic1)

        If ProjectChanged() Then
            PushToUndoStack(cmdType.CMD_BGND_DRAWING_SHIFT)
            SetEditFlag(True)
        End If

        Return

    End Sub

    Private Sub CMDBgndScaleMMtoInch()


        ' Coordinates are divided by 25.4 about the origin, so a point at (25.4, 50.8) mm becomes
        ' (1, 2) inches.
        ScaleGeometry(gFile, ZeroPt, 1 / 25.4, 1 / 25.4)
        DrawViewport(VP, Pic1)

        If ProjectChanged() Then
            PushToUndoStack(cmdType.CMD_BGND_DRAWING_SCALE)
            SetEditFlag(True)
        End If

        Return

    End Sub

    Private Sub CMDBgndScaleInchtoMM()
        ' This is the inverse of the previous scale: (1, 2) inches becomes (25.4, 50.8).
        ScaleGeometry(gFile, ZeroPt, 25.4, 25.4)
        DrawViewport(VP, Pic1)

        If ProjectChanged() Then
            PushToUndoStack(cmdType.CMD_BGND_DRAWING_SCALE)
            SetEditFlag(True)
        End If

        Return

    End Sub

    Private Sub CMDBgndDelete()

        '-------------------------------------------------------------------------
        '   Erase background drawing and redraw screen

        ReDim gFile(0)
        DrawViewport(VP, Pic1)
        If ProjectChanged() Then
            PushToUndoStack(cmdType.CMD_BGND_DRAWING_DELETE)
            SetEditFlag(True)
        End If

        Return

    End Sub

    '-------------------------------------------------------------------------
    '   These are undo/redo commands

    Private Sub MnuUndo()
        Dim i As Integer

        '-------------------------------------------------------------------------
        '   If the undo stack is empty, then exit

        If CanUndo() < 0 Then Return

        '-------------------------------------------------------------------------
        '   Recall last saved state from the undo stack

        DoUndo()

        '-------------------------------------------------------------------------
        '   This reconstructs the screen

        For i = 1 To UBound(TObjects)
            TextObjectToGeometry(TObjects(i))
        Next i

        UpdateButtonStates()

        FrmTextSettings.EnableSettings()
        FrmTextSettings.DisableSettings()
        frmLayers.DisplayLayers()
        frmLayers.DisplayLayerSettings()

        If FormLoaded(FrmGCodeExport) Then
            FrmGCodeExport.UpdateDisplay()
        End If
        DrawViewport(VP, Pic1)
        ' No object is current after an undo.
        cObject = 0

        Return

    End Sub

    Private Sub MnuRedo()
        Dim i As Integer

        '-------------------------------------------------------------------------
        '   If the redo stack is empty, then exit

        If CanRedo() < 0 Then Return

        '-------------------------------------------------------------------------
        '   Recall last saved state from the redo stack

        DoRedo()

        '-------------------------------------------------------------------------
        '   This reconstructs the screen

        For i = 1 To UBound(TObjects)
            TextObjectToGeometry(TObjects(i))
        Next i

        UpdateButtonStates()

        FrmTextSettings.EnableSettings()
        FrmTextSettings.DisableSettings()
        frmLayers.DisplayLayers()
        frmLayers.DisplayLayerSettings()

        If FormLoaded(FrmGCodeExport) Then
            FrmGCodeExport.UpdateDisplay()
        End If
        DrawViewport(VP, Pic1)
        ' No object is current after a redo either.
        cObject = 0

        Return

    End Sub

    '--------------------------------------------------------------------------
    '   This creates a new project

    Private Sub NewProject()

        ' MsgR starts as vbOK, so when there is no prompt the check below lets the new project go
        ' ahead.
        MsgR = vbOK

        If ProjectEditFlag Then
            '-------------------------------------------------------------------------
            '   If the editflag is true, then the file must be saved before closing

            MsgM = "The project has changed!" & vbCrLf
            MsgM = MsgM & "Do you want to save the project?"
            MsgR = MsgBox(MsgM, vbExclamation + vbYesNoCancel + vbDefaultButton1 + vbMsgBoxSetForeground, "StickFont")
            If MsgR = vbYes Then SaveProject()
            ' SaveProject sets MsgR to vbCancel when the save fails or its dialog is cancelled, so
            ' this check also stops the new project in those cases.
            If MsgR = vbCancel Then Return
        End If

        If MsgR <> vbCancel Then

            '-------------------------------------------------------------------------
            '   This just erases all geometry or text from the active project

            ClearDrawing(VP, Pic1)

            '-------------------------------------------------------------------------
            '   Set the project name to "" and erase all layer data

            cObject = 0
            With FrmTextSettings
                If .cmbFonts.Items.Count > 0 Then
                    .cmbFonts.SelectedIndex = 0
                End If
                If .cmbLayer.Items.Count > 0 Then
                    .cmbLayer.SelectedIndex = 0
                End If
                .DisableSettings()
            End With

            ' Layers are reset and both layer views are redrawn to match.
            InitializeLayers()
            frmLayers.DisplayLayers()
            frmLayers.DisplayLayerSettings()

            ReDim gFile(0)

            ' The undo history is cleared and a CMD_NONE state is pushed as the starting point of
            ' the empty project.
            ClearUndoStack()
            PushToUndoStack(cmdType.CMD_NONE)

            '-------------------------------------------------------------------------
            '   This refreshes all the key form elements

            stMessage.Text = ""
            sBar.Refresh()
            ProjectName = ""
            SetCaption()

            SetEditFlag(False)

            UpdateButtonStates()

        End If

    End Sub

    Private Sub MnuOpenProject(reqType As String, bInsert As Boolean)

        ' Inserting adds to the current project instead of replacing it, so the prompt to save is
        ' skipped when bInsert is True.
        If ProjectEditFlag And Not bInsert Then
            '-------------------------------------------------------------------------
            '   If the editflag is true, then the file must be saved before closing

            MsgM = "The project has changed!" & vbCrLf
            MsgM = MsgM & "Do you want to save the project?"
            MsgR = MsgBox(MsgM, vbExclamation + vbYesNoCancel + vbDefaultButton1 + vbMsgBoxSetForeground, "StickFont")
            If MsgR = vbYes Then SaveProject()
            ' As in NewProject, a failed or cancelled save leaves MsgR at vbCancel, and the open
            ' does not go ahead.
            If MsgR = vbCancel Then Return
        End If

        OpenProject(reqType, bInsert)

    End Sub


    Private Sub OpenRecentDrawing(ByVal fPath As String)

        ' MsgR starts as vbOK, so the cancel checks only stop the open when the prompt or
        ' SaveProject set vbCancel.
        MsgR = vbOK

        '-------------------------------------------------------------------------
        '   Check if the existing project needs to be saved first

        If ProjectEditFlag Then
            MsgM = "The project has changed!" & vbCrLf
            MsgM = MsgM & "Do you want to save the project?"
            MsgR = MsgBox(MsgM, vbExclamation + vbYesNoCancel + vbDefaultButton1 + vbMsgBoxSetForeground, "StickFont")

            If MsgR = vbYes Then
                SaveProject()
            End If

            If MsgR = vbCancel Then Return

        End If

        '-------------------------------------------------------------------------
        '   Exit without saving if that is desired...

        If MsgR = vbCancel Then Return

        '-------------------------------------------------------------------------
        '   Check if the requested file exists...

        If Not File.Exists(fPath) Then
            MsgM = "File does not exist:" & vbCrLf & fPath
            MsgR = MsgBox(MsgM, vbExclamation, "StickFont")
            ' A missing file is taken off the recent-files list, which updates both menus and the
            ' stored settings.
            RemoveRecentFile(fPath)
            Return
        End If

        '-------------------------------------------------------------------------
        '   Open a new file of the indicated type

        Dim fExt As String = GetFExt(fPath).ToUpper

        LoadProject(fPath, fExt, False)
    End Sub

    Private Sub SaveProject()

        If ProjectName = "" Then
            ' A project with no name yet is sent to Save As, with the StickFont project type
            ' chosen in the dialog.
            SaveProjectAs("STK")
        Else

            If WriteProject(ProjectName, False) Then
                stMessage.Text = "Project was saved"
            Else
                MsgM = "Error writing file!"
                MsgR = MsgBox(MsgM, vbExclamation, "StickFont")
                ' MsgR is set to vbCancel after the error message, so a caller that checks MsgR
                ' stops its close or open.
                MsgR = vbCancel
            End If
        End If

        Return

    End Sub

    Private Sub SaveProjectAs(reqType As String)

        Dim sd As New SaveFileDialog       'File SaveAs dialog form
        Dim Filter As String
        Dim mExt As String

        ' The G-code filter uses the post-processor's NC file extension, in lower case.
        mExt = PosT.NCFileExtension.ToLower
        Filter = "StickFont Project File (*.stk)|*.stk|"
        Filter = Filter & "SketchNC Drawing File (*.snc)|*.snc|"
        Filter = Filter & "DXF Drawing File (*.dxf)|*.dxf|"
        Filter = Filter & "G-Code File (*." & mExt & ")|*." & mExt & "|"
        Filter = Filter & "All Files (*.*)|*.*"

        sd.Filter = Filter
        sd.Title = "Save File"
        sd.FileName = ""

        ' FilterIndex counts from 1 in the order the filters were added. A reqType that matches
        ' none of the cases leaves the dialog's default selection.
        Select Case reqType
            Case "STK"
                sd.FilterIndex = 1
            Case "SNC"
                sd.FilterIndex = 2
            Case "DXF"
                sd.FilterIndex = 3
            ' This case matches the post-processor's extension in upper case, so reqType must be
            ' given in upper case to select the G-code filter.
            Case PosT.NCFileExtension.ToUpper
                sd.FilterIndex = 4
        End Select

        If sd.ShowDialog() = DialogResult.OK Then

            ' The file name chosen in the dialog is passed to WriteProject.
            If WriteProject(sd.FileName, False) Then
                stMessage.Text = "Project was saved"
            Else

                MsgM = "Error writing file!"
                MsgR = MsgBox(MsgM, vbExclamation, "StickFont")
                MsgR = vbCancel
            End If

        Else
            ' Closing the dialog without OK sets MsgR to vbCancel, as a failed write does.
            MsgR = vbCancel
        End If
        sd.Dispose()

        Return

    End Sub

End Class
