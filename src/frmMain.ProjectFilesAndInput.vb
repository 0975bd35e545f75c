' Runs the main form's file dialogs, saves and loads drawings by file extension, and turns canvas
' input from keyboard, mouse, wheel and a motion sensor into zoom, pan, selection and text
' dragging. On open, OpenProject takes a file name and passes it to LoadProject, which clears the
' current drawing unless inserting, calls the reader for the extension, then resets or extends
' undo, caption and layer panels. On save, SaveSelectedAs passes the chosen name to WriteProject,
' which picks a writer the same way. The mouse handlers share form-level flags (ZoomActive,
' StartZoom, PanActive, Dragging): MouseDown sets them, MouseMove previews while any is set, and
' MouseUp finishes and clears them. Zoom and pan helpers change the viewport VP, and savedVP keeps
' a copy taken before a pan or sensor move.
Option Strict Off
Option Explicit On
Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Asks for a file name and writes only the selected objects. reqType only preselects the
    ''' dialog filter: indices are 1-based, with 1 for .stk, 2 for .snc, 3 for .dxf and 4 for the
    ''' G-code extension. An unmatched reqType keeps the dialog's default index. Cancelling the
    ''' dialog writes nothing. Any runtime error leaves MsgR set to vbCancel.
    ''' </summary>
    Private Sub SaveSelectedAs(ByVal reqType As String)
        Dim MyDialog As New System.Windows.Forms.SaveFileDialog
        Dim Filter As String = ""
        ' The G-code extension comes from the post-processor settings, so the filter follows it;
        ' an extension of "NC" gives the pattern "*.nc".
        Dim fExt As String = PosT.NCFileExtension.ToLower
        On Error GoTo ErrHandler
        ' Returns before the dialog is shown when nothing is selected, so WriteProject is never
        ' called with an empty selection.
        If GetSelectionCount() = 0 Then
            MsgBox("Nothing is selected!", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "StickFont")
            Exit Sub
        End If

        Filter = Filter & "StickFont Project File (*.stk)|*.stk|"
        Filter = Filter & "SketchNC Drawing File (*.snc)|*.snc|"
        Filter = Filter & "DXF Drawing File (*.dxf)|*.dxf|"
        Filter = Filter & "G-Code File (*." & fExt & ")|*." & fExt & "|"
        Filter = Filter & "All drawing types (*.stk;*.snc;*.dxf;*." & fExt & ")|*.stk;*.snc;*.dxf;*." & fExt & "|"
        Filter = Filter & "All Files (*.*)|*.*"

        MyDialog.Filter = Filter
        MyDialog.Title = "Save File"
        MyDialog.FileName = ""
        Select Case reqType
            Case "STK"
                MyDialog.FilterIndex = 1
            Case "SNC"
                MyDialog.FilterIndex = 2
            Case "DXF"
                MyDialog.FilterIndex = 3
            ' Select Case takes the first matching case, so if the configured extension equals
            ' STK, SNC or DXF, the earlier index wins.
            Case PosT.NCFileExtension.ToUpper
                MyDialog.FilterIndex = 4
        End Select

        If MyDialog.ShowDialog = System.Windows.Forms.DialogResult.OK Then
            ' bSelectedOnly is True here, so even a .stk save leaves ProjectName, the edit flag
            ' and the undo stack untouched.
            If WriteProject(MyDialog.FileName, True) Then
                stMessage.Text = "Drawing was saved"
            Else
                MsgM = "Error writing file!"
                MsgR = MsgBox(MsgM, MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "StickFont")
                ' MsgR ends as vbCancel whatever button closed the message, so code that reads
                ' MsgR afterwards sees a cancelled save.
                MsgR = vbCancel
            End If
        End If
        ' Returning here keeps the normal path from falling into ErrHandler and overwriting MsgR.
        Return
ErrHandler:
        MsgR = vbCancel
    End Sub

    ''' <summary>
    ''' Shows a save dialog limited to .ini settings files, with All Files as the second choice; an
    ''' error sets MsgR to vbCancel.
    ''' </summary>
    Private Sub SaveShortcutsAs()
        Dim MyDialogK As New SaveFileDialog
        Dim Filter As String
        On Error GoTo ErrHandler
        Filter = "StickFont Settings Files (*.ini)|*.ini|"
        Filter = Filter & "All Files (*.*)|*.*"

        MyDialogK.Filter = Filter
        MyDialogK.Title = "Save Keyboard Shortcuts"
        MyDialogK.FileName = ""

        If MyDialogK.ShowDialog = DialogResult.OK Then
        End If
        Exit Sub
ErrHandler:
        MsgR = vbCancel
    End Sub

    ''' <summary>
    ''' Same dialog setup as SaveShortcutsAs, for opening; errors end the sub without any message or
    ''' MsgR change.
    ''' </summary>
    Private Sub OpenShortcuts()
        Dim MyDialogK As New OpenFileDialog
        Dim Filter As String
        On Error GoTo ErrHandler
        Filter = "StickFont Settings Files (*.ini)|*.ini|"
        Filter = Filter & "All Files (*.*)|*.*"

        MyDialogK.Filter = Filter
        MyDialogK.Title = "Open Keyboard Shortcuts"

        If MyDialogK.ShowDialog = DialogResult.OK Then
        End If
        Exit Sub
ErrHandler:
    End Sub

    ''' <summary>
    ''' Returns True once a writer has been called without a runtime error. Only the .stk writer's
    ''' result is checked, so True for .snc, .dxf or G-code means only that no error was raised. On
    ''' error, a progress form that is still open is closed, the error number and description are
    ''' logged, and False is returned.
    ''' </summary>
    Private Function WriteProject(fPath As String, Optional bSelectedOnly As Boolean = False) As Boolean
        Dim eStr As String
        Dim fExt As String
        On Error GoTo ErrHandler
        ' The writer is chosen from the typed file name's extension, not from the dialog filter.
        ' An extension that matches no case writes nothing and returns False, as does a project
        ' file that could not be written.
        fExt = GetFExt(fPath).ToUpper
        Select Case fExt
            Case "STK"
                ' The .stk and .snc writers get the path passed through ChangeFExt, while
                ' ProjectName below stores fPath as given.
                If Not WriteStickFontProjectFile(ChangeFExt(fPath, "stk"), bSelectedOnly) Then Return False
            Case "SNC"
                WriteSketchNCProjectFile(ChangeFExt(fPath, "snc"), bSelectedOnly)
            Case "DXF"
                SaveDXFFile(fPath, bSelectedOnly)
            Case PosT.NCFileExtension.ToUpper
                SaveProjectAsGCode(fPath, bSelectedOnly)
            Case Else
                Return False

        End Select
        ' Only a full .stk save makes the file the current project: it sets the name, caption and
        ' recent list, clears the edit flag, and reseeds undo with a CMD_NONE entry. Other formats
        ' and selection-only saves act as exports.
        If fExt = "STK" And (Not bSelectedOnly) Then
            ProjectName = fPath
            SetCaption()
            AddRecentFile(fPath)
            SetEditFlag(False)
            ClearUndoStack()
            PushToUndoStack(cmdType.CMD_NONE)
        End If
        Return True
ErrHandler:
        If FormLoaded(frmProgress) Then frmProgress.Close()
        eStr = "Error in frmMain_WriteProject:  " & Err.Number & " - " & Err.Description
        AddToErrorLog(eStr)
        Return False
    End Function

    ''' <summary>
    ''' Returns the chosen .chr path, starting in the Fonts folder under AppPath. On cancel the
    ''' return value is never assigned, so the function returns Nothing. On error it returns "".
    ''' String.IsNullOrEmpty covers both cases.
    ''' </summary>
    Public Function BrowseForFont() As String
        Dim MyDialog As New OpenFileDialog
        Dim Filter As String
        On Error GoTo ErrHandler
        Filter = "Single Stroke Font Files (*.chr)|*.chr|"
        Filter = Filter & "All Files (*.*)|*.*"

        MyDialog.Filter = Filter
        MyDialog.Title = "Open A Font File"
        MyDialog.InitialDirectory = IO.Path.Combine(AppPath, "Fonts")

        If MyDialog.ShowDialog = System.Windows.Forms.DialogResult.OK Then
            BrowseForFont = MyDialog.FileName
            Exit Function
        End If

        Exit Function
ErrHandler:
        BrowseForFont = ""

    End Function

    ''' <summary>
    ''' Builds the same filter list as SaveSelectedAs, and reqType preselects the filter the same
    ''' way. The file type passed on comes from the chosen file's extension, not from the filter.
    ''' For an insert, an undo entry is pushed only when ProjectChanged reports a change.
    ''' </summary>
    Private Sub OpenProject(reqType As String, bInsert As Boolean)
        Dim MyDialog As New OpenFileDialog
        Dim Filter As String = ""
        Dim ftypeStr As String
        Dim fExt As String = PosT.NCFileExtension.ToLower
        On Error GoTo ErrHandler
        Filter = Filter & "StickFont Project File (*.stk)|*.stk|"
        Filter = Filter & "SketchNC Drawing File (*.snc)|*.snc|"
        Filter = Filter & "DXF Drawing Files (*.dxf)|*.dxf|"
        Filter = Filter & "G-Code Files (*." & fExt & ")|*." & fExt & "|"
        Filter = Filter & "All drawing types (*.stk;*.snc;*.dxf;*." & fExt & ")|*.stk;*.snc;*.dxf;*." & fExt & "|"
        Filter = Filter & "All Files (*.*)|*.*"

        MyDialog.Filter = Filter
        MyDialog.Title = "Open A Drawing File"
        Select Case reqType
            Case "STK"
                MyDialog.FilterIndex = 1
            Case "SNC"
                MyDialog.FilterIndex = 2
            Case "DXF"
                MyDialog.FilterIndex = 3
            Case PosT.NCFileExtension.ToUpper
                MyDialog.FilterIndex = 4
        End Select

        If MyDialog.ShowDialog = System.Windows.Forms.DialogResult.OK Then
            ' Upper-casing lets names such as "part.Dxf" match the upper-case cases in
            ' LoadProject.
            ftypeStr = UCase(GetFExt(MyDialog.FileName))
            If bInsert Then
                LoadProject(MyDialog.FileName, ftypeStr, bInsert)
                If ProjectChanged() Then
                    PushToUndoStack(cmdType.CMD_INSERT_DRAWING)
                    SetEditFlag(True)
                End If
            Else
                LoadProject(MyDialog.FileName, ftypeStr, bInsert)
            End If

        End If
        Exit Sub
ErrHandler:
    End Sub

    ''' <summary>
    ''' A missing file shows a message and returns before anything is cleared. For a full load, each
    ''' case clears its part of the state before reading. Afterwards, an insert adds an undo entry
    ''' if something changed, while a full load resets the active layer, the undo stack, the caption
    ''' and the edit flag. Both then recompute extents, zoom to fit and refresh the side panels. An
    ''' fType that matches no case reads nothing but still runs these after-load steps.
    ''' </summary>
    Private Sub LoadProject(fPath As String, fType As String, bInsert As Boolean)
        Dim eStr As String
        On Error GoTo ErrHandler
        If Not System.IO.File.Exists(fPath) Then
            MsgM = "Could not open drawing!" & vbCrLf & vbCrLf
            MsgBox(MsgM, MsgBoxStyle.Exclamation)
            Exit Sub
        End If
        ' A cancel left over from an earlier operation is not taken for a cancel of this load.
        CancelOperation = False

        Select Case fType.ToUpper

            Case "STK"
                If Not bInsert Then
                    ' Arrays are reset to a single element at index 0. The loops over TObjects and
                    ' gFile start at 1, so slot 0 is never treated as an object.
                    ReDim TObjects(0)
                    ReDim TObjects(0).gFile(0)
                    InitializeLayers()
                    ReDim gFile(0)
                    ' The emptied view is zoomed and repainted before reading starts, so the old
                    ' drawing is gone from screen while the file loads.
                    ZoomWindowExtents(VP, Pic1, False)
                    stMessage.Text = ""
                    Me.Refresh()
                End If
                ReadStickFontProjectFile(fPath)

            Case "SNC"
                If Not bInsert Then
                    ClearDrawing(VP, Pic1)
                    ZoomWindowExtents(VP, Pic1, False)
                    stMessage.Text = ""
                    Me.Refresh()
                End If
                ReadSketchNCProjectFile(fPath)

            Case "DXF"
                If Not bInsert Then
                    ReDim gFile(0)
                    ZoomWindowExtents(VP, Pic1, False)
                    stMessage.Text = ""
                    Me.Refresh()
                End If
                ' LoadDXFFile clears the drawing itself for a full load. Its Boolean result is not
                ' checked here, so the after-load steps run even when it returns False.
                LoadDXFFile(fPath, bInsert)

            ' A literal "NC" is accepted alongside the configured extension, so .nc files load
            ' even when the post-processor writes another extension.
            Case "NC", PosT.NCFileExtension.ToUpper
                If Not bInsert Then
                    ClearDrawing(VP, Pic1)
                    ZoomWindowExtents(VP, Pic1, False)
                    stMessage.Text = ""
                    Me.Refresh()
                End If
                GCodeToGeometry(gFile, fPath)
        End Select
        If bInsert Then
            If ProjectChanged() Then
                PushToUndoStack(cmdType.CMD_INSERT_DRAWING)
                SetEditFlag(True)
            End If

        Else
            ActiveLayer = 0
            ClearUndoStack()
            PushToUndoStack(cmdType.CMD_NONE)
            UpdateButtonStates()
            ' A cancelled load holds only part of the file, so it is not made the project's file
            ' (Save would overwrite the file with that part); the project stays untitled.
            If CancelOperation Then ProjectName = "" Else ProjectName = fPath
            SetCaption()
            AddRecentFile(fPath)
            SetEditFlag(False)
        End If
        ' Extents are recomputed after inserts too, so the zoom fits the combined drawing.
        GetExtents(False)
        ZoomWindowExtents(VP, Pic1, False)

        frmLayers.DisplayLayers()
        frmLayers.DisplayLayerSettings()
        FrmTextSettings.DisableSettings()
        If FormLoaded(FrmGCodeExport) Then FrmGCodeExport.UpdateDisplay()
        ' Resize is scheduled through the callback mechanism with the value 250 rather than run at
        ' once.
        SetCallbackAction(CallbackActionType.Resize, "", 250)
        Exit Sub
' Errors are only logged; there is no message, and whatever was loaded before the error stays in
' place.
ErrHandler:
        eStr = "Error in frmMain_LoadProject:  " & Err.Number & " - " & Err.Description
        AddToErrorLog(eStr)
    End Sub

    ''' <summary>
    ''' Returns False for a missing or binary DXF without touching the drawing. Otherwise it reads
    ''' the file in two LoadDXFLayer passes on the same path, first with (Not bInsert, True) and
    ''' then with (False, False). A cancel seen after either pass clears the whole drawing and
    ''' returns False, even when inserting.
    ''' </summary>
    Public Function LoadDXFFile(ByVal fPath As String, Optional bInsert As Boolean = False) As Boolean
        Dim eStr As String
        On Error GoTo ErrHandler
        If System.IO.File.Exists(fPath) = False Then
            Return False
        End If
        ' A binary DXF is refused with a message that names the path.
        If TestForBinaryDXF(fPath) Then
            MsgM = "The file """ & fPath & """" & vbCrLf
            MsgM = MsgM & "is a binary DXF file and cannot be loaded by StickFont"
            MsgR = MsgBox(MsgM, MsgBoxStyle.Exclamation, "StickFont")
            Return False
        End If
        If Not bInsert Then
            ClearDrawing(VP, Pic1)
            stMessage.Text = ""
        End If
        ' LoadProject resets CancelOperation before calling here. A caller that does not reset it,
        ' and leaves it True, gets False at this point, before any reading.
        If CancelOperation = True Then Return False
        LoadDXFLayer(fPath, "", Not bInsert, True)
        If CancelOperation = True Then
            ClearDrawing(VP, Pic1)
            stMessage.Text = ""
            Return False
        End If
        LoadDXFLayer(fPath, "", False, False)
        ' The block table is reset to one empty entry after the second pass, so block data read
        ' from this file is not kept for the next load.
        ReDim DXFBlocks(0)
        ReDim DXFBlocks(0).BFile(0)
        If CancelOperation = True Then
            ClearDrawing(VP, Pic1)
            stMessage.Text = ""
            Return False
        End If
        Return True
ErrHandler:
        eStr = "Error in frmMain_LoadDXFFile:  " & Err.Number & " - " & Err.Description
        AddToErrorLog(eStr)
        Return False
    End Function

    ''' <summary>
    ''' Zooms about the last pointer position in drawing units. The factors 1.1 and 10/11 multiply
    ''' to exactly 1, so zooming in once and then out once returns to the same scale.
    ''' </summary>
    Private Sub MnuZoomIn()
        MouseDragging = Plotting
        ZoomIn(1.1, MouseCurrentX, MouseCurrentY)
    End Sub
    Private Sub MnuZoomOut()
        MouseDragging = Plotting
        ZoomIn(10 / 11, MouseCurrentX, MouseCurrentY)
    End Sub
    ''' <summary>
    ''' Toggles zoom-window mode and always ends pan mode. Turning the mode off also drops a pending
    ''' corner (StartZoom). The prompt text is set in both directions. A left press then records the
    ''' first corner, and the left release zooms.
    ''' </summary>
    Private Sub MnuZoomWindow()
        PanActive = False
        If Not ZoomActive Then
            Pic1.Cursor = Cursors.Cross
            ZoomActive = True
        Else
            Pic1.Cursor = Cursors.Default
            ZoomActive = False
            StartZoom = False
        End If
        stMessage.Text = "Drag a window around the desired view area"
        sBar.Refresh()
    End Sub

    ''' <summary>
    ''' sBar.Refresh repaints the status bar at once, without waiting for the next paint cycle.
    ''' </summary>
    Public Sub SetGridSnapStatus(bStatus As Boolean)
        If bStatus = True Then
            sbarGSnap.Text = "Grid Snap ON"
        Else
            sbarGSnap.Text = "Grid Snap OFF"
        End If
        sBar.Refresh()
    End Sub

    Public Sub SetGridStatus(bStatus As Boolean)
        If bStatus = True Then
            sbarGridStatus.Text = "Show Grid ON"
        Else
            sbarGridStatus.Text = "Show Grid OFF"
        End If
        sBar.Refresh()
    End Sub

    ''' <summary>
    ''' Each sensor event applies pan and zoom first, then redraws with the updated VP.
    ''' </summary>
    Private Sub Sensor_Input() Handles Sensor.SensorInput
        SensorCheck()
        DrawViewport(VP, Pic1, Nothing)
    End Sub

    ''' <summary>
    ''' SPNConfig entries 1, 2 and 5 map a sensor axis to pan X, pan Y and zoom; each has its own
    ''' speed and reverse flag. Pan offsets are scaled by the viewport's pixel size, so the same
    ''' push moves the view by the same number of pixels at any zoom. MouseDragging is set whenever
    ''' the sensor reports any rotation or translation, and it is never cleared here.
    ''' </summary>
    Public Sub SensorCheck()
        Dim DTrans As TDxInput.Vector3D
        Dim DRot As TDxInput.AngleAxis
        Dim rtmp As Double
        Dim dX As Single
        Dim dY As Single
        Dim DZ As Single

        Dim dChangeX As Single
        Dim dChangeY As Single

        DTrans = Sensor.Translation
        DRot = Sensor.Rotation

        rtmp = GetSensorValue(SPNConfig(1).Axis, False)  ' get the X-translation value 
        ' With Speed 250, a raw value of 1000 gives 1000 × 250/250000 = 1, so dX equals one
        ' VP.pxWidth.
        dX = rtmp * (SPNConfig(1).Speed / 250000) * VP.pxWidth
        If SPNConfig(1).Reversed = True Then dX = -dX ' Invert if axis is reversed.

        rtmp = GetSensorValue(SPNConfig(2).Axis, False)  ' get the Y-translation value 
        dY = rtmp * (SPNConfig(2).Speed / 250000) * VP.pxHeight
        If SPNConfig(2).Reversed = True Then dY = -dY


        ' savedVP keeps the viewport as it was before this event's move and zoom.
        savedVP = VP
        ' A tenth of the scaled sensor offset is passed on as a drag of that many pixels. For
        ' example, dX 20 moves the view as a 2 px drag to the right.
        dChangeX = dX * 0.1
        dChangeY = dY * 0.1
        VP = MoveViewport(VP, dChangeX, dChangeY)

        ' Zoom in/out
        rtmp = GetSensorValue(SPNConfig(5).Axis, False)  ' get the Z-translation value 
        ' With Speed 50, a raw value of 1000 gives DZ = 1000 × 50/500000 = 0.1, so the zoom factor
        ' becomes 1.1.
        DZ = rtmp * (SPNConfig(5).Speed / 500000)

        If SPNConfig(5).Reversed = True Then DZ = -DZ
        ' A zero reading gives a factor of 1, which means no zoom; negative readings give factors
        ' below 1.
        DZ = 1 + DZ

        CalcZoom(VP, Pic1, DZ, 0, 0)

        If DRot.Angle <> 0 Or DTrans.Length <> 0 Then MouseDragging = True

    End Sub

    ''' <summary>
    ''' Indexes 0 to 2 return a component of the rotation axis, and 3 to 5 a component of the
    ''' translation. With isRotation, the rotation component is multiplied by the angle and the
    ''' translation component by the vector length. Any other index returns the Double default 0.
    ''' SensorCheck always passes False, so it receives raw components.
    ''' </summary>
    Private Function GetSensorValue(Index As Integer, Optional isRotation As Boolean = False) As Double
        Dim DTrans As TDxInput.Vector3D
        Dim DRot As TDxInput.AngleAxis
        DTrans = Sensor.Translation
        DRot = Sensor.Rotation

        Select Case Index
            Case 0 ' Rotation Around X axis
                GetSensorValue = DRot.X
                If isRotation Then
                    GetSensorValue = GetSensorValue * DRot.Angle
                End If
            Case 1 ' Rotation Around Y axis
                GetSensorValue = DRot.Y
                If isRotation Then
                    GetSensorValue = GetSensorValue * DRot.Angle
                End If
            Case 2 ' Rotation Around Z axis
                GetSensorValue = DRot.Z
                If isRotation Then
                    GetSensorValue = GetSensorValue * DRot.Angle
                End If
            Case 3 ' Translation Along X axis
                GetSensorValue = DTrans.X
                If isRotation Then
                    GetSensorValue = GetSensorValue * DTrans.Length
                End If
            Case 4 ' Translation Along Y axis
                GetSensorValue = DTrans.Y
                If isRotation Then
                    GetSensorValue = GetSensorValue * DTrans.Length
                End If
            Case 5 ' Translation Along Z axis
                GetSensorValue = DTrans.Z
                If isRotation Then
                    GetSensorValue = GetSensorValue * DTrans.Length
                End If

        End Select

    End Function
    ''' <summary>
    ''' KeyData must equal Keys.Delete exactly, so Delete with a modifier does not call DeleteText.
    ''' The Control test is a bit mask, so Ctrl+Shift+C also copies. Copying gathers each geometry
    ''' item of every selected object as one line, and the clipboard is replaced only when at least
    ''' one line was produced.
    ''' </summary>
    Private Sub Pic1_KeyDown(sender As Object, e As KeyEventArgs) Handles Pic1.KeyDown

        If e.KeyData = Keys.Delete Then DeleteText()
        If (CInt(e.KeyData) And Keys.Control) > 0 Then
            Select Case e.KeyCode

                Case Keys.C
                    Dim s As String
                    Dim i As Integer
                    Dim j As Integer
                    s = ""
                    For i = 1 To UBound(TObjects)
                        If TObjects(i).Selected = True Then
                            For j = 1 To UBound(TObjects(i).gFile)
                                s = s & ClipGeometryToString(TObjects(i).gFile(j)) + vbCrLf
                            Next
                        End If
                    Next
                    If s <> "" Then
                        Clipboard.Clear()
                        Clipboard.SetText(s)
                    End If
            End Select
        End If

    End Sub

    ''' <summary>
    ''' Single-letter shortcuts work in either case because of UCase. Ctrl+C arrives as the control
    ''' character 3, not 'C', so copying does not also zoom in. F and X both fit the drawing to the
    ''' window, passing True and False to ZoomWindowExtents. S and G toggle snap and grid; only the
    ''' grid toggle also redraws.
    ''' </summary>
    Private Sub Pic1_KeyPress(sender As Object, e As KeyPressEventArgs) Handles Pic1.KeyPress
        Select Case UCase(e.KeyChar)
            Case "C"c
                MnuZoomIn()
            Case "V"c
                MnuZoomOut()
            Case "X"c
                ZoomWindowExtents(VP, Pic1, False)
            Case "Z"c
                MnuZoomWindow()
            Case "F"c
                ZoomWindowExtents(VP, Pic1, True)
            Case "P"c
                MnuPan()
            Case "S"c
                If CurCFG.SnapOn Then
                    CurCFG.SnapOn = False
                Else
                    CurCFG.SnapOn = True
                End If
                SetGridSnapStatus(CurCFG.SnapOn)
            Case "G"c
                If CurCFG.GridON Then
                    CurCFG.GridON = False
                Else
                    CurCFG.GridON = True
                End If
                SetGridStatus(CurCFG.GridON)
                DrawViewport(VP, Pic1)
        End Select
    End Sub

    Private Sub Pic1_DoubleClick(sender As Object, e As EventArgs) Handles Pic1.DoubleClick
        ZoomWindowExtents(VP, Pic1, False)
    End Sub

    ''' <summary>
    ''' Branches are tried in order: start a zoom-window corner, restart a pan already in progress,
    ''' start a pan with the middle button, or start dragging a selected object. Focus is taken so
    ''' that Pic1 receives the keyboard shortcuts. A click on an unselected object or on empty space
    ''' does nothing here; selection is done in MouseUp.
    ''' </summary>
    Private Sub Pic1_MouseDown(sender As Object, e As MouseEventArgs) Handles Pic1.MouseDown
        Dim x As Single, y As Single
        Dim bStates As Integer
        Dim bL As Boolean
        Dim bM As Boolean
        Dim bR As Boolean
        Dim bShift As Boolean
        Dim bCtrl As Boolean
        Dim bAlt As Boolean
        Dim kStates As Integer
        bStates = ButtonStates(e, bL, bM, bR)
        kStates = KeyStates(bShift, bCtrl, bAlt)
        Pic1.Focus()
        GetDrawingPos(e.X, e.Y, x, y)

        If (bL = True) And (ZoomActive = True) And (PanActive = False) Then
            StartZoom = True
            ZoomCorner.X = e.X
            ZoomCorner.Y = e.Y
            Exit Sub

        ElseIf (PanActive = True) And ((bM = True) Or (bL = True)) Then
            PanStart.X = e.X
            PanStart.Y = e.Y
            PanCorner.X = VP.Left
            PanCorner.Y = VP.Top
            savedVP = VP
            Exit Sub

        ElseIf (bM = True) And (ZoomActive = False) Then
            PanActive = True
            PanStart.X = e.X
            PanStart.Y = e.Y
            PanCorner.X = VP.Left
            PanCorner.Y = VP.Top
            savedVP = VP
            Pic1.Cursor = Cursors.Hand
            stMessage.Text = "Drag the mouse to pan"
            sBar.Refresh()
        ElseIf (bL = True) And (kStates = 0) Then
            Dim PickPt As dPoint, indx As Integer
            PickPt = ToPoint(x, y)
            indx = FindPickObject(PickPt)
            If indx > 0 Then
                ' A drag starts only on an already selected object, with DragShift at zero.
                ' MouseUp adds the final DragShift to every selected object, not just the picked
                ' one.
                If TObjects(indx).Selected = True Then
                    Dragging = True
                    DragStart = PickPt
                    DragShift.X = 0
                    DragShift.Y = 0
                    DragObject = indx
                    stMessage.Text = "Drag the mouse to move the selected text"
                    sBar.Refresh()
                Else
                    Exit Sub
                End If
            Else
                Exit Sub
            End If
        End If
    End Sub

    ''' <summary>
    ''' Converts the pointer to drawing units for the status bar and stores it for the menu zoom
    ''' commands. The Y text is left-padded to 10 characters: "12.5000" has 7, so 3 spaces are
    ''' added. The command preview is drawn only while a zoom, selection, pan or drag is in
    ''' progress.
    ''' </summary>
    Private Sub Pic1_MouseMove(sender As Object, e As MouseEventArgs) Handles Pic1.MouseMove
        Dim x As Single
        Dim y As Single

        Dim bL As Boolean
        Dim bM As Boolean
        Dim bR As Boolean
        Dim bShift As Boolean
        Dim bCtrl As Boolean
        Dim bAlt As Boolean
        Dim s1 As String
        Dim s2 As String
        Dim bStates As Integer
        Dim kStates As Integer
        bStates = ButtonStates(e, bL, bM, bR)
        kStates = KeyStates(bShift, bCtrl, bAlt)

        ' Show coordinates
        If (LastMX = e.X) And (LastMY = e.Y) Then Exit Sub ' Status bar causes repaint of Pic1 so...    
        GetDrawingPos(e.X, e.Y, x, y)
        MouseCurrentX = x
        MouseCurrentY = y
        s1 = RegionalFormat(x, "###0.0000")
        s2 = RegionalFormat(y, "###0.0000")
        sbarPos.Text = s1 & ", " & Space(10 - s2.Length) & s2

        sBar.Refresh()


        ' mouse movement

        If StartZoom Or selStart Or PanActive Or Dragging Then DrawCommandPreview(e.X, e.Y, bStates, kStates)
        LastMX = e.X
        LastMY = e.Y
    End Sub

    ''' <summary>
    ''' Checked in order: finish a drag, finish a zoom window, end a pan, otherwise treat the
    ''' release as a selection click.
    ''' </summary>
    Private Sub Pic1_MouseUp(sender As Object, e As MouseEventArgs) Handles Pic1.MouseUp

        Dim i As Integer
        Dim s As Integer
        Dim x As Single
        Dim y As Single
        Dim x2 As Single
        Dim y2 As Single
        Dim bL As Boolean
        Dim bM As Boolean
        Dim bR As Boolean
        Dim bShift As Boolean
        Dim bCtrl As Boolean
        Dim bAlt As Boolean
        Dim bStates As Integer
        Dim kStates As Integer
        Dim indx As Integer
        Dim PP As dPoint
        Dim newx As Double
        Dim newy As Double

        bStates = ButtonStates(e, bL, bM, bR)
        kStates = KeyStates(bShift, bCtrl, bAlt)


        GetDrawingPos(e.X, e.Y, x, y)

        ' Each selected object is moved by the same shift, snapped to the grid if snap is on, and
        ' its geometry regenerated. The settings boxes show DragObject's location when exactly one
        ' object is selected, and cObject's otherwise. The undo entry is pushed after the redraw.
        If (bL = True) And Dragging Then
            Dragging = False
            For i = 1 To UBound(TObjects)
                If TObjects(i).Selected = True Then
                    newx = TObjects(i).Location.X + DragShift.X
                    newy = TObjects(i).Location.Y + DragShift.Y
                    Call SnapToGrid(newx, newy)
                    TObjects(i).Location.X = newx
                    TObjects(i).Location.Y = newy
                    Call TextObjectToGeometry(TObjects(i))
                End If
            Next
            UpdateInhibit(True)
            If GetSelectionCount() = 1 Then
                FrmTextSettings.txtXLoc.Text = RegionalFormat(TObjects(DragObject).Location.X, vF)
                FrmTextSettings.txtYloc.Text = RegionalFormat(TObjects(DragObject).Location.Y, vF)
            Else
                FrmTextSettings.txtXLoc.Text = RegionalFormat(TObjects(cObject).Location.X, vF)
                FrmTextSettings.txtYloc.Text = RegionalFormat(TObjects(cObject).Location.Y, vF)
            End If
            UpdateInhibit(False)
            DragShift.X = 0
            DragShift.Y = 0
            DrawViewport(VP, Pic1, Nothing)
            PushToUndoStack(cmdType.CMD_LOCATION_CHANGED)
        ElseIf StartZoom And (bStates And 1) Then
            ZoomActive = False
            StartZoom = False
            Pic1.Cursor = Cursors.Default
            GetDrawingPos(ZoomCorner.X, ZoomCorner.Y, x, y)
            GetDrawingPos(e.X, e.Y, x2, y2)
            ZoomWindow(x, y, x2, y2)
        ElseIf PanActive Then
            PanActive = False
            Pic1.Cursor = Cursors.Default
            stMessage.Text = ""
            sBar.Refresh()
            If Math.Sqrt((VP.Left - PanCorner.X) ^ 2 + (VP.Top - PanCorner.Y) ^ 2) < (5 / VP.Scale) Then
            End If
            If RoughDraw Then SetCallbackAction(CallbackActionType.Refresh, "", 50)

        Else


            ' A click without Shift or Ctrl (kStates And 3 is 0) first clears the other
            ' selections, while Shift or Ctrl keeps them. The picked object's selection is then
            ' toggled and it becomes cObject. A plain click on empty space clears the selection,
            ' resets cObject to 0 and removes empty text objects; a modified click on empty space
            ' does nothing.
            If bL = True Then
                s = GetSelectionCount()
                PP = ToPoint(x, y)
                indx = FindPickObject(PP)
                If indx > 0 Then
                    If (kStates And 3) = 0 Then UnSelectAll()
                    cObject = indx
                    If TObjects(cObject).Selected = True Then
                        TObjects(cObject).Selected = False
                    Else
                        TObjects(cObject).Selected = True
                    End If
                    ShowExtents(TObjects(cObject).Extents)
                    FrmTextSettings.EnableSettings()
                    DrawViewport(VP, Pic1, Nothing)
                    Exit Sub
                Else
                    If kStates Then Exit Sub
                    UnSelectAll()
                    cObject = 0
                    DeleteEmptyText()
                    DrawViewport(VP, Pic1, Nothing)
                End If
            End If
        End If
    End Sub

    Private Sub Pic1_MouseLeave(sender As Object, e As EventArgs) Handles Pic1.MouseLeave
        Pic1.Cursor = Cursors.Default
    End Sub

    Private Sub Pic1_MouseWheel(sender As Object, e As MouseEventArgs) Handles Pic1.MouseWheel

        'Zoom in or zoom out the region around the MouseWheel point

        Dim numberOfTextLinesToMove As Integer = e.Delta / SystemInformation.MouseWheelScrollDelta
        Dim mousePositionX As Single
        Dim mousePositionY As Single
        Dim zoomdir As Single

        GetDrawingPos(e.X, e.Y, mousePositionX, mousePositionY)
        ' Delta is divided by the system step (120) and converted to Integer. A full notch of 120
        ' gives 1, while a partial delta such as 40 rounds to 0 and takes the Else branch.
        ' PREFS.MouseWheelDir swaps the two factors. The zoom is centred on the pointer's own
        ' position, not on the stored MouseCurrent values.
        If numberOfTextLinesToMove > 0 Then
            If PREFS.MouseWheelDir Then
                zoomdir = 10 / 11
            Else
                zoomdir = 1.1
            End If
            ZoomIn(zoomdir, mousePositionX, mousePositionY)
        Else
            If PREFS.MouseWheelDir Then
                zoomdir = 1.1
            Else
                zoomdir = 10 / 11
            End If
            ZoomIn(zoomdir, mousePositionX, mousePositionY)
        End If

    End Sub

End Class
