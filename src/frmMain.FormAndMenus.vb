' Runs the main editor window: it embeds the text-settings and layers forms in a side panel,
' restores saved positions and toolbars, and handles command-line conversion, which ends the
' process before the window appears. The Shown handler finishes startup in a fixed order: it
' resets the viewport, connects the motion device, seeds the undo stack, sets the license menu
' states and then loads any files named on the command line. Menu and toolbar clicks go to
' project, edit and background commands based on the sender's Name, and mouse-enter handlers show
' the item's Tag in the status bar. The text objects live in TObjects, counted from index 1.
' Layout work and opening a recent file are deferred through SetCallbackAction.
Imports TDxInput
Imports System.Math
Imports System.Drawing.Printing
Imports System.IO
Imports System.Security.Cryptography
Imports System.Threading.Thread
Imports System.ComponentModel
Imports System.Drawing.Drawing2D


Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    '''     String to be used as a parameter in a CallBack
    ''' </summary>
    Public CallBackParameter As String = ""
#Region " 3D Connexion Support "

    ''' <summary>
    ''' WithEvents lets Handles clauses bind to this object's events. It is assigned only in the
    ''' Shown handler, and only when the device is plugged in; otherwise it stays Nothing.
    ''' </summary>
    Private WithEvents Sensor As Sensor

#End Region



#Region " Main Form "
    ''' <summary>
    ''' Flag used to prevent triggering ConvertString when the value of controls are changed
    ''' programmatically instead of triggered by the user; UpdateInhibit sets it together with
    ''' FrmTextSettings.UpdateInhibit, the flag ConvertString checks
    ''' </summary>
    ''' <remarks></remarks>
    Public myUpdateInhibit As Boolean = False

    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Updates are inhibited first so that controls changed by Main and the layout restore do not
    ''' trigger a conversion. The flag stays set until the Shown handler clears it.
    ''' </summary>
    Private Sub FrmMain_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        AppPath = Path.GetDirectoryName(Application.ExecutablePath)

        UpdateInhibit(True)

        Main()
        ' A successful quiet conversion ends the process here with End. That skips the rest of
        ' loading, the Shown handler and the FormClosing handler, so no settings or layout are
        ' saved.
        If CheckCommandLine() Then
            End
        End If

        RestoreFormPosition(Me)

        ' A Form can only be added to another control's Controls collection once TopLevel is
        ' False. The borderless, normal state makes both forms look like panels inside Panel1.
        FrmTextSettings.TopLevel = False
        FrmTextSettings.FormBorderStyle = FormBorderStyle.None
        FrmTextSettings.WindowState = FormWindowState.Normal
        Panel1.Controls.Add(FrmTextSettings)

        frmLayers.TopLevel = False
        frmLayers.FormBorderStyle = FormBorderStyle.None
        frmLayers.WindowState = FormWindowState.Normal
        Panel1.Controls.Add(frmLayers)

        RestoreToolbarLayout(tbEdit)
        RestoreToolbarLayout(tbView)
        RestoreToolbarLayout(tbFile)

        ApplyThemeColors()
    End Sub
    ''' <summary>
    ''' Handles a batch conversion requested as -QUIETCONVERT (case-insensitive) file [output].
    ''' Example: -quietconvert "a.stk" reads a.stk and writes it beside itself with its extension
    ''' swapped for PosT.NCFileExtension; a third argument replaces that output path. Double quotes
    ''' are removed from both paths. If the switch is given without a filename, nothing is converted
    ''' but True is still returned, so the application exits. Any runtime error jumps to the
    ''' handler, returns False and lets normal startup continue.
    ''' </summary>
    Private Function CheckCommandLine() As Boolean
        Dim CLine() As String
        Dim i As Integer
        Dim tmpString As String = ""

        ReDim CLine(0)

        i = My.Application.CommandLineArgs.Count

        On Error GoTo ErrorHandler

        ' Check if we requested a silent batch convert
        If i = 0 Then
            Return False
        End If
        ' Sizing the array to the argument count makes UBound equal count minus 1. For example,
        ' three arguments give UBound 2, so both the filename check and the output-path check
        ' pass.
        ReDim CLine(i - 1)

        My.Application.CommandLineArgs.CopyTo(CLine, 0)

        ' Verify we have the appropriate startup parameters
        If CLine(0).ToUpper = "-QUIETCONVERT" Then
            QuietConvert = True

            ' This must be a filename and possibly an NC output file
            If UBound(CLine) > 0 Then
                tmpString = Replace(CLine(1), Chr(34), "")
            End If

            If tmpString <> "" Then
                ReadStickFontProjectFile(tmpString)

                If UBound(CLine) > 1 Then
                    tmpString = Replace(CLine(2), Chr(34), "")
                Else
                    tmpString = ChangeFExt(tmpString, PosT.NCFileExtension)
                End If
                SaveProjectAsGCode(tmpString, False)
            End If
        End If

        Return QuietConvert

ErrorHandler:
        Return False

    End Function
    ''' <summary>
    ''' The order matters: the viewport is reset before the sub-forms are shown, and UpdateInhibit
    ''' is cleared only after StartupCompl is set. Files from the command line are therefore loaded
    ''' with updates enabled.
    ''' </summary>
    Private Sub FrmMain_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown
        Dim CmdLine As String

        ZeroPt.X = 0
        ZeroPt.Y = 0
        ResetViewport(VP, Pic1)

        FrmTextSettings.Show()
        frmLayers.Show()

        FrmTextSettings.UpdateFontList()

        SetCaption()

        ' The device objects are created only when one is detected, and SpaceNavigatorEnabled
        ' records that for the rest of the program.
        If SpaceNavigatorPluggedIn() Then
            ' Setup SpaceMouse support
            Device = New Device()
            Sensor = Device.Sensor
            Keyboard = Device.Keyboard()
            Device.Connect()
            SpaceNavigatorEnabled = True
        End If

        ' Initialize undo stack depth
        UndoStackDepth = 21
        ' The depth is set before clearing. The stack is then seeded with a CMD_NONE entry, and
        ' the edit flag is cleared so the fresh project does not start out marked as changed.
        ClearUndoStack()
        PushToUndoStack(cmdType.CMD_NONE)
        SetEditFlag(False)

        FrmTextSettings.DisableSettings()
        UpdateButtonStates()

        ' Make sure the current recent files list is displayed
        GetRecentFiles()

        StartupCompl = True
        UpdateInhibit(False)

        SetGridSnapStatus(CurCFG.SnapOn)
        SetGridStatus(CurCFG.GridON)


        SetStatusBarMessage("")

        ' The check-out and check-in items can only be used when NLMEnabled is set. Check-in
        ' always starts unchecked.
        mnuHelpEnableLicenseServer.Checked = NLMEnabled
        mnuHelpCheckOutLicense.Checked = LicenseCheckedOut
        mnuHelpCheckOutLicense.Enabled = NLMEnabled
        mnuHelpCheckInLicense.Checked = False
        mnuHelpCheckInLicense.Enabled = NLMEnabled

        ' Set the callback procedure to force a Windowstate check
        SetCallbackAction(CallbackActionType.Resize, "", 100)

        ' Show the splash screen while running a trial
        If TrialActive Then
            frmSplash.ShowDialog()
        End If

        ' Load any files specified as parameters
        For Each CmdLine In My.Application.CommandLineArgs
            CmdLine = Replace(CmdLine, Chr(34), "")
            LoadProject(CmdLine, GetFExt(CmdLine), False)
        Next

        ' The splitter distance is restored after the files load. It is followed by a second
        ' deferred resize with a larger value than the first (250 instead of 100).
        SplitContainer1.SplitterDistance = CurCFG.SplitterDistance

        ' Set the callback procedure to force a Windowstate check
        SetCallbackAction(CallbackActionType.Resize, "", 250)
    End Sub
    ''' <summary>
    ''' Yes saves and then lets the close continue, and No discards the changes. Cancel sets
    ''' e.Cancel and returns before any settings or layout are saved.
    ''' </summary>
    Private Sub FrmMain_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing

        ' A dirty project should be saved before exiting
        If ProjectEditFlag Then
            ' Query how to save unsaved changes
            MsgM = "The project has changed!" & vbCrLf
            MsgM = MsgM & "Do you want to save the project?"
            MsgR = MsgBox(MsgM, MsgBoxStyle.YesNoCancel + MsgBoxStyle.Exclamation + MsgBoxStyle.MsgBoxSetForeground, "StickFont")
            If MsgR = vbYes Then
                SaveProject()
            End If

            ' Cancel requested ?
            If MsgR = vbCancel Then
                e.Cancel = True
                Exit Sub
            End If

        End If

        CurCFG.SplitterDistance = SplitContainer1.SplitterDistance
        SaveFormPosition(Me)
        SaveProgramSettings()
        SaveToolbarLayout(tbFile)
        SaveToolbarLayout(tbEdit)
        SaveToolbarLayout(tbView)

        ' Release the license if running a Network License that is still checked out
        If NetworkLicense And Not LicenseCheckedOut Then
            frmNLM.ReleaseLicense()
        End If

        ' Make sure all dialogs are closed before closing the application
        Do
            For Each SecondaryForm As Form In Application.OpenForms
                If SecondaryForm.Name <> "frmMain" Then
                    If FormLoaded(SecondaryForm) Then
                        SecondaryForm.Close()
                        Exit For
                    End If
                End If
            Next
        Loop Until Application.OpenForms.Count = 1

    End Sub
    ''' <summary>
    ''' Escape only sets CancelOperation. Any code that is running must check that flag itself.
    ''' </summary>
    Private Sub FrmMain_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Me.KeyDown
        ' <ESC>?
        If e.KeyCode = System.Windows.Forms.Keys.Escape Then
            ' Set the flag to cancel the Operation
            CancelOperation = True
        End If
    End Sub

    Private Sub FrmMain_Resize(sender As Object, e As EventArgs) Handles MyBase.Resize
        Form_Resize()
    End Sub
    ''' <summary>
    ''' Skipped while any callback action is pending, including the deferred resize, so moving the
    ''' splitter during that time does not start a second layout pass.
    ''' </summary>
    Private Sub SplitContainer1_SplitterMoved(sender As Object, e As SplitterEventArgs) Handles SplitContainer1.SplitterMoved
        ' Are we currently doing a Form_Resize ?
        ' if so skip this procedure
        If CallBackAction <> CallbackActionType.NONE Then Exit Sub

        Form_Resize()
    End Sub
    ''' <summary>
    ''' Lays out the panels from the current form size and rebuilds the view bitmap. Example: with
    ''' FrmTextSettings 300 wide, Panel1 is 303 wide, SplitContainer1 starts at 308 and is the form
    ''' width minus 328 wide. frmLayers sits 10 pixels below the settings form and fills the rest of
    ''' the panel height.
    ''' </summary>
    Sub Form_Resize()

        ' Nothing is laid out or redrawn while the window is minimized.
        If WindowState = FormWindowState.Minimized Then
            Exit Sub
        End If

        ' The maximized position is saved as soon as the window is maximized, as well as when it
        ' closes.
        If WindowState = FormWindowState.Maximized Then
            ' Save maximized form position
            SaveFormPosition(Me)

        End If

        With Panel1
            .Top = 1
            .Left = 1

            .Width = FrmTextSettings.Width + 3

            .Height = tbContainer.ContentPanel.Height - .Top - 30
        End With

        With SplitContainer1
            .Top = 1
            .Left = Panel1.Width + 5
            .Width = Me.Width - .Left - 20
            .Height = tbContainer.ContentPanel.Height - .Top - 30
        End With

        With FrmTextSettings
            .Top = 2
            .Left = 2
        End With

        With frmLayers
            .Left = 2
            .Width = FrmTextSettings.Width
            .Top = FrmTextSettings.Top + FrmTextSettings.Height + 10
            .Height = Panel1.Height - .Top
        End With

        ' Reset the bitmap size
        ViewBMP = New Bitmap(Pic1.Width, Pic1.Height)

        ' Recompute scale factors
        SetScale(VP, Pic1)
        DrawViewport(VP, Pic1, Nothing)


    End Sub
    ''' <summary>
    ''' Builds the title from the assembly version. Example: version 2.5 gives "v2.05", because the
    ''' minor number is padded to two digits, and a beta adds " BETA " and the revision. AppVer
    ''' keeps only this version part; the project name, or " - Untitled" when ProjectName is empty,
    ''' goes only into the window caption.
    ''' </summary>
    Sub SetCaption()

        Dim Major As Integer = My.Application.Info.Version.Major
        Dim Minor As Integer = My.Application.Info.Version.Minor
        Dim Build As Integer = My.Application.Info.Version.Build
        Dim Revision As Integer = My.Application.Info.Version.Revision

        Dim mytitle As String
        mytitle = "StickFont v" & Major & "."
        mytitle = mytitle & Format(Minor, "00")
        If BetaVersion Then
            mytitle = mytitle & " BETA " & Revision
        End If
        AppVer = mytitle ' this returns only the version portion

        If ProjectName = "" Then
            mytitle = mytitle & " - Untitled"
        Else
            mytitle = mytitle & " - " & ProjectName
        End If
        Me.Text = mytitle

    End Sub
    Sub SetStatusBarMessage(ByVal strMsg As String)
        stMessage.Text = strMsg
        sBar.Refresh()
    End Sub
    ''' <summary>
    ''' CanUndo and CanRedo return a command type, and a negative value means there is nothing to
    ''' undo or redo. Otherwise the menu and toolbar texts name the command through
    ''' CommandTypeString.
    ''' </summary>
    Sub UpdateButtonStates()
        Dim UndoVerb As cmdType
        Dim RedoVerb As cmdType
        ' Update the Undo Button status
        UndoVerb = CanUndo()
        RedoVerb = CanRedo()
        If UndoVerb >= 0 Then
            mnuEditUndo.Enabled = True
            tbEditUndo.Enabled = True
            mnuEditUndo.Text = "Undo " & CommandTypeString(UndoVerb)
            tbEditUndo.Text = "Undo " & CommandTypeString(UndoVerb)
        Else
            mnuEditUndo.Enabled = False
            tbEditUndo.Enabled = False
            mnuEditUndo.Text = "Can't Undo"
            tbEditUndo.Text = "Can't Undo"
        End If

        ' Update the Redo Button status
        mnuEditRedo.Enabled = RedoVerb >= 0
        tbEditRedo.Enabled = RedoVerb >= 0
        If CanRedo() >= 0 Then
            mnuEditRedo.Text = "Redo " & CommandTypeString(RedoVerb)
            tbEditRedo.Text = "Redo " & CommandTypeString(RedoVerb)
        Else
            mnuEditRedo.Text = "Can't Redo"
            tbEditRedo.Text = "Can't Redo"
        End If
    End Sub
    ''' <summary>
    ''' Compacts TObjects in place, starting at index 1, and keeps the unselected objects in order.
    ''' Example: with five objects and 2 and 4 selected, objects 1, 3 and 5 move to slots 1 to 3,
    ''' the array is cut to UBound 3, and the message reads "Deleted 2 text objects".
    ''' </summary>
    Private Sub DeleteText()
        ' Delete Selected text object
        Dim ObjCtr As Long
        Dim NewCtr As Long
        Dim UB As Long
        Dim NewUB As Long
        Dim DelCount As Long

        ' Eliminate all selected objects
        NewCtr = 1
        UB = UBound(TObjects)
        For ObjCtr = 1 To UBound(TObjects)
            If TObjects(ObjCtr).Selected = False Then
                If ObjCtr <> NewCtr Then
                    TObjects(NewCtr) = TObjects(ObjCtr)
                End If
                NewCtr += 1
            End If
        Next ObjCtr

        ReDim Preserve TObjects(NewCtr - 1)

        DrawViewport(VP, Pic1, Nothing)
        FrmTextSettings.DisableSettings()

        ' Has project changed since Insert ?
        If ProjectChanged() Then
            PushToUndoStack(cmdType.CMD_DELETE)
            SetEditFlag(True)
        End If

        NewUB = UBound(TObjects)
        DelCount = UB - NewUB

        If (DelCount) = 1 Then
            MsgM = "Deleted 1 text object"
        Else
            MsgM = "Deleted " & (DelCount) & " text objects"
        End If
        stMessage.Text = MsgM
        sBar.Refresh()

    End Sub
    ''' <summary>
    ''' Uses the same in-place compaction as DeleteText. Because of Trim, text made only of
    ''' whitespace also counts as empty and is removed.
    ''' </summary>
    Private Sub DeleteEmptyText()
        ' Delete text objects that don't have a Text value
        Dim ObjCtr As Long
        Dim NewCtr As Long
        Dim UB As Long

        ' Eliminate all empty objects
        NewCtr = 1
        UB = UBound(TObjects)
        For ObjCtr = 1 To UBound(TObjects)
            If Trim(TObjects(ObjCtr).Text) <> "" Then
                If ObjCtr <> NewCtr Then
                    TObjects(NewCtr) = TObjects(ObjCtr)
                End If
                NewCtr += 1
            End If
        Next ObjCtr

        ReDim Preserve TObjects(NewCtr - 1)

        DrawViewport(VP, Pic1, Nothing)
        FrmTextSettings.DisableSettings()

        ' The edit flag is set only when an empty text was removed, and no undo entry is pushed.
        If NewCtr - 1 < UB Then SetEditFlag(True)
    End Sub
    ''' <summary>
    ''' Keeps this form's flag and the one on FrmTextSettings equal. ConvertString reads the
    ''' FrmTextSettings flag.
    ''' </summary>
    Private Sub UpdateInhibit(newValue As Boolean)
        myUpdateInhibit = newValue
        FrmTextSettings.UpdateInhibit = newValue
    End Sub

    ''' <summary>
    ''' Chooses the action from sender.Name by late binding, so renaming a menu item in the designer
    ''' silently disconnects its case. The NC import and export entries use the post-processor's
    ''' extension in upper case as the file type.
    ''' </summary>
    Private Sub FileMenu_Click(sender As Object, e As EventArgs) Handles mnuFileExit.Click,
        mnuFileExportSelectedAsDXF.Click,
        mnuFileExportSelectedAsGCode.Click,
        mnuFileExportSelectedAsSketchNC.Click,
        mnuFileImportDXF.Click,
        mnuFileImportNC.Click,
        mnuFileImportSketchNC.Click,
        mnuFileNewProject.Click,
        mnuFileOpenProject.Click,
        mnuFilePrint.Click,
        mnuFileSaveAsDXF.Click,
        mnuFileSaveAsGCode.Click,
        mnuFileSaveAsSketchNC.Click,
        mnuFileSaveProject.Click,
        mnuFileSaveProjectAs.Click,
        mnuFileSaveSelectedAs.Click
        ' Which submenu was clicked
        Select Case sender.Name
            Case "mnuFileNewProject"
                NewProject()
            Case "mnuFileOpenProject"
                MnuOpenProject("STK", False)
            Case "mnuFileSaveProject"
                SaveProject()
            Case "mnuFileSaveProjectAs"
                SaveProjectAs("STK")
            Case "mnuFileSaveSelectedAs"
                SaveSelectedAs("STK")
            Case "mnuFileImportDXF"
                MnuOpenProject("DXF", True)
            Case "mnuFileImportNC"
                MnuOpenProject(PosT.NCFileExtension.ToUpper, True)
            Case "mnuFileImportSketchNC"
                MnuOpenProject("SNC", True)
            Case "mnuFileExportSelectedAsDXF"
                SaveSelectedAs("DXF")
            Case "mnuFileExportSelectedAsGCode"
                SaveSelectedAs(PosT.NCFileExtension.ToUpper)
            Case "mnuFileExportSelectedAsSketchNC"
                SaveSelectedAs("SNC")
            Case "mnuFileSaveAsDXF"
                SaveProjectAs("DXF")
            Case "mnuFileSaveAsGCode"
                SaveProjectAs(PosT.NCFileExtension.ToUpper)
            Case "mnuFileSaveAsSketchNC"
                SaveProjectAs("SNC")
            Case "mnuFilePrint"
                FrmPrintPreview.ShowDialog()
            Case "mnuFileExit"
                Me.Close()

        End Select

    End Sub
    ''' <summary>
    ''' Shows the hovered item's Tag as status-bar help. mnuFileOpenRecent is included here but has
    ''' no click case, because its items go to the recent-file handler.
    ''' </summary>
    Private Sub FileMenu_MouseEnter(sender As Object, e As EventArgs) Handles mnuFileExit.MouseEnter,
        mnuFileExportSelectedAsDXF.MouseEnter,
        mnuFileExportSelectedAsGCode.MouseEnter,
        mnuFileExportSelectedAsSketchNC.MouseEnter,
        mnuFileImportDXF.MouseEnter,
        mnuFileImportNC.MouseEnter,
        mnuFileImportSketchNC.MouseEnter,
        mnuFileNewProject.MouseEnter,
        mnuFileOpenProject.MouseEnter,
        mnuFileOpenRecent.MouseEnter,
        mnuFilePrint.MouseEnter,
        mnuFileSaveAsDXF.MouseEnter,
        mnuFileSaveAsGCode.MouseEnter,
        mnuFileSaveAsSketchNC.MouseEnter,
        mnuFileSaveProject.MouseEnter,
        mnuFileSaveProjectAs.MouseEnter,
        mnuFileSaveSelectedAs.MouseEnter
        stMessage.Text = sender.Tag
    End Sub
    ''' <summary>
    ''' tbFileOpen is bound through ButtonClick, so only its main button part opens a project; its
    ''' drop-down items reach the recent-file handler.
    ''' </summary>
    Private Sub FileToolbar_Click(sender As Object, e As EventArgs) Handles tbFileNew.Click,
        tbFileOpen.ButtonClick,
        tbFileSave.Click,
        tbFileSaveAs.Click
        ' Which submenu was clicked
        Select Case sender.Name
            Case "tbFileNew"
                NewProject()
            Case "tbFileOpen"
                MnuOpenProject("STK", False)
            Case "tbFileSave"
                SaveProject()
            Case "tbFileSaveAs"
                SaveProjectAs("STK")
        End Select

    End Sub
    ''' <summary>
    ''' The clicked item's Text is used directly as the file path. The open is deferred 10 units
    ''' through the callback, and all three drop-downs are closed now.
    ''' </summary>
    Private Sub MnuOpenRecentDrawing_DropDownItemClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles tbFileOpen.DropDownItemClicked,
        mnuFileOpenRecent.DropDownItemClicked
        Dim NewFile As String

        NewFile = e.ClickedItem.Text

        ' Make sure to exit from all menus, something happens where the mouse event isn't
        ' processed when the dropdown behaviour isn't completely released
        SetCallbackAction(CallbackActionType.OPEN_RECENT_FILE, NewFile, 10)

        mnuFile.DropDown.Close()
        mnuFileOpenRecent.DropDown.Close()
        tbFileOpen.DropDown.Close()

    End Sub

    ''' <summary>
    ''' The preferences, NC export and device setup forms open through ShowForm; the other items run
    ''' editing commands directly.
    ''' </summary>
    Private Sub EditMenu_Click(sender As Object, e As EventArgs) Handles mnuEdit3DconnexionSettings.Click,
        mnuEditDelete.Click,
        mnuEditDuplicateSelected.Click,
        mnuEditInsertNewText.Click,
        mnuEditInvertSelection.Click,
        mnuEditNCExportSettings.Click,
        mnuEditPreferences.Click,
        mnuEditRedo.Click,
        mnuEditSelectAll.Click,
        mnuEditUndo.Click
        Select Case sender.Name
            Case "mnuEditUndo"
                MnuUndo()
            Case "mnuEditRedo"
                MnuRedo()
            Case "mnuEditInsertNewText"
                NewText()
            Case "mnuEditDuplicateSelected"
                DuplicateText()
            Case "mnuEditDelete"
                DeleteText()
            Case "mnuEditSelectAll"
                CMDSelectAll()
            Case "mnuEditInvertSelection"
                CMDSelectionInvert()
            Case "mnuEditPreferences"
                ShowForm(FrmPreferences)
            Case "mnuEditNCExportSettings"
                ShowForm(FrmGCodeExport)
            Case "mnuEdit3DconnexionSettings"
                ShowForm(frm3DConnexionSetup)
        End Select

    End Sub
    Private Sub EditMenu_MouseEnter(sender As Object, e As EventArgs) Handles mnuEdit3DconnexionSettings.MouseEnter,
        mnuEditDelete.MouseEnter,
        mnuEditDuplicateSelected.MouseEnter,
        mnuEditInsertNewText.MouseEnter,
        mnuEditInvertSelection.MouseEnter,
        mnuEditNCExportSettings.MouseEnter,
        mnuEditPreferences.MouseEnter,
        mnuEditRedo.MouseEnter,
        mnuEditSelectAll.MouseEnter,
        mnuEditUndo.MouseEnter
        stMessage.Text = sender.Tag
    End Sub
    ''' <summary>
    ''' The toolbar's copy button runs DuplicateText, which is the same command as Duplicate
    ''' Selected on the menu. There is no toolbar case for inverting the selection.
    ''' </summary>
    Private Sub EditToolbar_Click(sender As Object, e As EventArgs) Handles tbEditCopy.Click,
        tbEditDelete.Click,
        tbEditInsert.Click,
        tbEditRedo.Click,
        tbEditSelectAll.Click,
        tbEditUndo.Click
        Select Case sender.Name
            Case "tbEditUndo"
                MnuUndo()
            Case "tbEditRedo"
                MnuRedo()
            Case "tbEditInsert"
                NewText()
            Case "tbEditCopy"
                DuplicateText()
            Case "tbEditDelete"
                DeleteText()
            Case "tbEditSelectAll"
                CMDSelectAll()
        End Select
    End Sub

    Private Sub FontsMenu_Click(sender As Object, e As EventArgs) Handles mnuManageFonts.Click
        ' Which submenu was clicked
        Select Case sender.name
            Case "mnuManageFonts"
                ShowForm(FrmFontManager)
        End Select

    End Sub
    Private Sub FontsMenu_MouseEnter(sender As Object, e As EventArgs) Handles mnuManageFonts.MouseEnter
        stMessage.Text = sender.Tag
    End Sub

    ''' <summary>
    ''' The background import items call MnuOpenProject with the same arguments as the File menu
    ''' import items, so both menus follow the same code path. The remaining items run background
    ''' transformations.
    ''' </summary>
    Private Sub BackgroundMenu_Click(sender As Object, e As EventArgs) Handles mnuBgndDelete.Click,
        mnuBgndFlipHorizontal.Click,
        mnuBgndFlipVertical.Click,
        mnuBgndImportDXF.Click,
        mnuBgndImportNC.Click,
        mnuBgndImportSketchNC.Click,
        mnuBgndScaleInchToMM.Click,
        mnuBgndScaleMMtoInch.Click,
        mnuBgndShift.Click
        ' Which submenu was clicked
        Select Case sender.name
            Case "mnuBgndImportDXF"
                MnuOpenProject("DXF", True)
            Case "mnuBgndImportNC"
                MnuOpenProject(PosT.NCFileExtension.ToUpper, True)
            Case "mnuBgndImportSketchNC"
                MnuOpenProject("SNC", True)
            Case "mnuBgndFlipHorizontal"
                CMDBgndFlipHorizontal()
            Case "mnuBgndFlipVertical"
                CMDBgndFlipVertical()
            Case "mnuBgndShift"
                CMDBgndShift()
            Case "mnuBgndScaleMMtoInch"
                CMDBgndScaleMMtoInch()
            Case "mnuBgndScaleInchToMM"
                CMDBgndScaleInchtoMM()
            Case "mnuBgndDelete"
                CMDBgndDelete()
        End Select
    End Sub
    ''' <summary>
    ''' Like the other MouseEnter handlers, it shows the item's Tag in the status bar.
    ''' </summary>
    Private Sub BackgroundMenu_MouseEnter(sender As Object, e As EventArgs) Handles mnuBgndDelete.MouseEnter,
        mnuBgndFlipHorizontal.MouseEnter,
        mnuBgndFlipVertical.MouseEnter,
        mnuBgndImportDXF.MouseEnter,
        mnuBgndImportNC.MouseEnter,
        mnuBgndImportSketchNC.MouseEnter,
        mnuBgndScaleInchToMM.MouseEnter,
        mnuBgndScaleMMtoInch.MouseEnter,
        mnuBgndShift.MouseEnter
        stMessage.Text = sender.Tag
    End Sub

#End Region

End Class
