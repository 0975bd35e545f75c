''' <summary>
''' Edits the properties of text objects and keeps the current object in TObjects and the viewport
''' in step with the controls. EnableSettings fills the controls from TObjects(cObject). Each change
''' handler then does one of two things: with more than one object selected it sends a single
''' property to ApplyMultipleSettings, and it calls ConvertString, which rewrites every property of
''' the current object from the controls, re-renders it and redraws the view. Validating handlers,
''' and the mirror and alignment handlers directly, push an undo entry and set the edit flag only
''' when ProjectChanged reports a difference. The shared UpdateInhibit flag is raised while code
''' fills the controls, so their change events write nothing back.
''' </summary>
Public Class FrmTextSettings
    ''' <summary>
    ''' While True, every change, validating and apply routine here returns at once. Code that loads
    ''' controls sets it first so that a half-filled form is never written into an object or
    ''' recorded for undo.
    ''' </summary>
    Public UpdateInhibit As Boolean = False

    Private Sub FrmTextSettings_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' The flag is left True here; it stays so until EnableSettings, DisableSettings or
        ' UpdateLayerList clears it.
        UpdateInhibit = True

        ' Layers are built only when DXFLayers is still unset, so UpdateLayerList later has an
        ' array to take UBound of.
        If IsNothing(DXFLayers) Then InitializeLayers()

        ApplyThemeColors()

    End Sub

    ''' <summary>
    ''' FontFiles is read from index 1 (slot 0 is skipped), so combo index = FontFiles index - 1. If
    ''' the current name matches FontFiles(3), SelectedIndex becomes 2; with no match the first item
    ''' is picked, and an empty list leaves nothing selected.
    ''' </summary>
    Public Sub UpdateFontList()
        Dim I As Integer
        Dim currentFont As String, idx As Integer

        ' An empty selection is compared as "default", so a font named that is picked when nothing
        ' was selected before.
        ' The box's text is read, as in ConvertString, since a key pressed in it clears
        ' SelectedItem under Mono.
        currentFont = cmbFonts.Text
        idx = 0

        If currentFont = "" Then currentFont = "default"

        'Reload the list of fonts
        cmbFonts.Items.Clear()

        For I = 1 To UBound(FontFiles)
            cmbFonts.Items.Add(FontFiles(I))
            ' The match ignores case and the loop does not stop, so if two entries match, the
            ' later one is kept.
            If FontFiles(I).ToUpper = currentFont.ToUpper Then idx = I
        Next I

        'Retain the current selection
        If idx > 0 Then
            cmbFonts.SelectedIndex = idx - 1
        Else
            If cmbFonts.Items.Count > 0 Then cmbFonts.SelectedIndex = 0
        End If

    End Sub

    ''' <summary>
    ''' DXFLayers is read from index 0, so each combo index equals its layer index; ConvertString
    ''' stores that index as the object's layer and EnableSettings selects it back.
    ''' </summary>
    Public Sub UpdateLayerList()
        Dim i As Integer
        Dim cLayer As String

        UpdateInhibit = True

        ' The box's text is read, as in ConvertString.
        cLayer = cmbLayer.Text

        cmbLayer.Items.Clear()

        For i = 0 To UBound(DXFLayers)
            cmbLayer.Items.Add(DXFLayers(i).Name)
        Next

        'Attempt to maintain the current selection
        For i = 0 To cmbLayer.Items.Count - 1
            ' Names are compared by their displayed text, ignoring case; the first match wins.
            If cmbLayer.GetItemText(cmbLayer.Items(i)).ToUpper = cLayer.ToUpper Then
                cmbLayer.SelectedIndex = i
                Exit For
            End If
        Next

        'If an existing selection is not found, default to the first layer
        If i > cmbLayer.Items.Count - 1 Then
            If cmbLayer.Items.Count = 0 Then
                ' With no layers at all, one placeholder entry is added but not selected.
                cmbLayer.Items.Add("Deafult")
            Else
                cmbLayer.SelectedIndex = 0
            End If
        End If

        UpdateInhibit = False

    End Sub

    ''' <summary>
    ''' Blanks the main string box and resets every control to neutral values (sliders 50,
    ''' optAlign2, no mirror) under UpdateInhibit, so no object is rewritten. Disabling the group
    ''' box keeps the user out until EnableSettings runs.
    ''' </summary>
    Public Sub DisableSettings()

        UpdateInhibit = True

        frmMain.txtString.Text = ""
        frmMain.txtString.Enabled = False
        frmMain.txtString.ReadOnly = True

        gbTextSettings.Enabled = False
        txtHeight.Text = ""

        txtXLoc.Text = ""
        txtYloc.Text = ""
        txtAngle.Text = ""
        chkTextOnArc.Checked = False
        chkArcCCW.Checked = False

        txtArcRadius.Text = ""

        optAlign2.Checked = True

        optNoMirror.Checked = True

        Slider1.Value = 50
        lblSpacing.Text = "Character Spacing:  50"

        Slider2.Value = 50
        lblScaling.Text = "Width Scaling:  50"

        Slider3.Value = 50
        lblvSpacing.Text = "Line Spacing:  50"

        UpdateInhibit = False

    End Sub

    ''' <summary>
    ''' Precondition: cObject indexes a valid entry of TObjects. Each control assignment below would
    ''' fire its change handler, and ConvertString would then write a half-loaded object back; the
    ''' inhibit flag prevents this until every control is filled.
    ''' </summary>
    Public Sub EnableSettings()
        Dim curText As TextObject
        'Enable and display the settings for the current object

        UpdateInhibit = True

        gbTextSettings.Enabled = True

        'Enable the string entry field
        frmMain.txtString.Enabled = True

        'Make it accessible
        curText = TObjects(cObject)

        ' GetIndexFromFontName returns a 1-based FontFiles index, or 0 when nothing matches;
        ' subtracting 1 gives the combo index, and 0 becomes -1, which leaves no font selected.
        cmbFonts.SelectedIndex = GetIndexFromFontName(curText.FontName) - 1
        ' A layer index past the end of the list falls back to the first layer; e.g. Layer 3 with
        ' two items shows item 0.
        If cmbLayer.Items.Count > curText.Layer Then
            cmbLayer.SelectedIndex = curText.Layer
        Else
            cmbLayer.SelectedIndex = 0
        End If
        frmMain.txtString.ReadOnly = False
        frmMain.txtString.Text = curText.Text

        txtHeight.Text = RegionalFormat(curText.Height, vF)

        txtXLoc.Text = RegionalFormat((curText.Location.X), vF)
        txtYloc.Text = RegionalFormat((curText.Location.Y), vF)
        ' Height and location use the vF format, while the angle is always shown with three
        ' decimals.
        txtAngle.Text = RegionalFormat((curText.Angle), "##0.000")
        chkTextOnArc.Checked = curText.OnArc
        chkArcCCW.Checked = curText.CCWArc

        txtArcRadius.Text = RegionalFormat(curText.Radius, vF)

        ' Alignment codes 1 to 9 map to optAlign0 to optAlign8, the same mapping
        ' OptAlign_CheckedChanged and ConvertString use; any other code leaves the earlier option
        ' checked.
        Select Case curText.Alignment
            Case 1 : optAlign0.Checked = True
            Case 2 : optAlign1.Checked = True
            Case 3 : optAlign2.Checked = True
            Case 4 : optAlign3.Checked = True
            Case 5 : optAlign4.Checked = True
            Case 6 : optAlign5.Checked = True
            Case 7 : optAlign6.Checked = True
            Case 8 : optAlign7.Checked = True
            Case 9 : optAlign8.Checked = True
        End Select

        Slider1.Value = curText.Spacing
        lblSpacing.Text = "Character Spacing:  " & CStr(curText.Spacing)

        Slider2.Value = curText.Scaling
        lblScaling.Text = "Width Scaling:  " & CStr(curText.Scaling)

        Slider3.Value = curText.vSpacing
        lblvSpacing.Text = "Line Spacing:  " & CStr(curText.vSpacing)

        ' Mirror codes are 0 none, 1 X, 2 Y; any other value is shown as none.
        If curText.Mirror = 1 Then
            optMirrorX.Checked = True
        ElseIf curText.Mirror = 2 Then
            optMirrorY.Checked = True
        Else
            optNoMirror.Checked = True
        End If

        ' Called explicitly because the inhibited CheckedChanged handler did not run, so the
        ' labels and arc controls must be set here to match OnArc.
        UpdateLabels()

        UpdateInhibit = False

    End Sub

    ''' <summary>
    ''' Returns the 1-based FontFiles index whose name equals the file name without ".chr", or 0 for
    ''' an empty path or no match. If GetFName yields "Simplex.CHR", lowering and removing ".chr"
    ''' gives "simplex", which matches an entry "Simplex".
    ''' </summary>
    Private Function GetIndexFromFontName(fPath As String) As Integer
        Dim FontBaseName As String
        Dim I As Long

        If fPath = "" Then
            ' A null string was passed in. Use the default
            GetIndexFromFontName = 0
            Exit Function
        End If

        'Get rid of the extension so we don't have to match it
        FontBaseName = GetFName(fPath).ToLower
        ' Replace compares case-sensitively by default, which is why the name is lowered first; it
        ' removes ".chr" wherever it occurs, not only at the end.
        FontBaseName = Replace(FontBaseName, ".chr", "")

        'Return index of matching name
        For I = 1 To UBound(FontFiles)
            If FontFiles(CInt(I)).ToLower = FontBaseName Then
                GetIndexFromFontName = CInt(I)
                Exit Function
            End If
        Next I

        'No match was found
        GetIndexFromFontName = 0
    End Function

    ''' <summary>
    ''' UBound(FontFiles) = 0 means no font has been loaded past slot 0, so there is nothing to
    ''' apply.
    ''' </summary>
    Private Sub CmbFonts_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbFonts.SelectedIndexChanged
        'Make the change if the object has been rendered
        If UBound(FontFiles) = 0 Then Exit Sub
        If Not Visible Or UpdateInhibit = True Then Exit Sub

        If GetSelectionCount() > 1 Then
            ApplyMultipleSettings("Font", Convert.ToString(cmbFonts.SelectedItem))
        Else
            ConvertString()
        End If

    End Sub

    ''' <summary>
    ''' Validating runs as focus leaves the box; an undo entry is recorded only if ProjectChanged
    ''' finds a difference, so leaving an unchanged box records nothing.
    ''' </summary>
    Private Sub CmbFonts_Validating(sender As Object, e As EventArgs) Handles cmbFonts.Validating
        If Not Visible Or UpdateInhibit = True Then Exit Sub

        If ProjectChanged() Then
            PushToUndoStack(cmdType.CMD_FONT_CHANGED)
            frmMain.SetEditFlag(True)
        End If
    End Sub

    Private Sub CmbLayer_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbLayer.SelectedIndexChanged
        If Not Visible Or UpdateInhibit = True Then Exit Sub

        'Make the change if the object has been rendered
        If GetSelectionCount() > 1 Then
            ' The layer is passed as its index in text form; ApplyMultipleSettings turns it back
            ' into a number with Val.
            ApplyMultipleSettings("Layer", CStr(cmbLayer.SelectedIndex))
        Else
            ConvertString()
        End If
    End Sub

    Private Sub CmbLayer_Validating(sender As Object, e As EventArgs) Handles cmbLayer.Validating
        If Not Visible Or UpdateInhibit = True Then Exit Sub

        If ProjectChanged() Then
            PushToUndoStack(cmdType.CMD_LAYER_CHANGED)
            frmMain.SetEditFlag(True)
        End If
    End Sub

    Private Sub TxtHeight_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtHeight.KeyPress
        ' Enter (character 13) is marked handled, so the single-line box does not act on it.
        If e.KeyChar = Chr(13) Then e.Handled = True
    End Sub

    Private Sub TxtHeight_TextChanged(sender As Object, e As EventArgs) Handles txtHeight.TextChanged
        If Not Visible Or UpdateInhibit = True Then Exit Sub
        'Make the change if the object has been rendered
        If GetSelectionCount() > 1 Then ApplyMultipleSettings("Height", txtHeight.Text)
        ConvertString()
    End Sub

    Private Sub TxtHeight_Validating(sender As Object, e As EventArgs) Handles txtHeight.Validating
        If Not Visible Or UpdateInhibit = True Then Exit Sub

        'Make the change if the object has been rendered
        If ProjectChanged() Then
            PushToUndoStack(cmdType.CMD_HEIGHT_CHANGED)
            frmMain.SetEditFlag(True)
        End If

    End Sub

    Private Sub TxtXloc_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtXLoc.KeyPress
        If e.KeyChar = Chr(13) Then e.Handled = True
    End Sub

    Private Sub TxtXLoc_TextChanged(sender As Object, e As EventArgs) Handles txtXLoc.TextChanged
        If Not Visible Or UpdateInhibit = True Then Exit Sub

        'Make the change if the object has been rendered
        If GetSelectionCount() > 1 Then ApplyMultipleSettings("XLocation", txtXLoc.Text)
        ConvertString()
    End Sub

    Private Sub TxtXloc_Validating(sender As Object, e As EventArgs) Handles txtXLoc.Validating
        If Not Visible Or UpdateInhibit = True Then Exit Sub

        If ProjectChanged() Then
            PushToUndoStack(cmdType.CMD_LOCATION_CHANGED)
            frmMain.SetEditFlag(True)
        End If
    End Sub

    Private Sub TxtYloc_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtYloc.KeyPress
        If e.KeyChar = Chr(13) Then e.Handled = True
    End Sub

    Private Sub TxtYloc_TextChanged(sender As Object, e As EventArgs) Handles txtYloc.TextChanged
        If Not Visible Or UpdateInhibit = True Then Exit Sub
        'Make the change if the object has been rendered
        If GetSelectionCount() > 1 Then ApplyMultipleSettings("YLocation", txtYloc.Text)
        ConvertString()
    End Sub

    Private Sub TxtYloc_Validating(sender As Object, e As EventArgs) Handles txtYloc.Validating
        If Not Visible Or UpdateInhibit = True Then Exit Sub

        If ProjectChanged() Then
            PushToUndoStack(cmdType.CMD_LOCATION_CHANGED)
            frmMain.SetEditFlag(True)
        End If
    End Sub

    Private Sub TxtAngle_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtAngle.KeyPress
        If e.KeyChar = Chr(13) Then e.Handled = True
    End Sub

    Private Sub TxtAngle_TextChanged(sender As Object, e As EventArgs) Handles txtAngle.TextChanged
        If Not Visible Or UpdateInhibit = True Then Exit Sub
        'Make the change if the object has been rendered
        If GetSelectionCount() > 1 Then ApplyMultipleSettings("Angle", txtAngle.Text)
        ConvertString()
    End Sub

    Private Sub TxtAngle_Validating(sender As Object, e As EventArgs) Handles txtAngle.Validating
        If Not Visible Or UpdateInhibit = True Then Exit Sub

        If ProjectChanged() Then
            PushToUndoStack(cmdType.CMD_ANGLE_CHANGED)
            frmMain.SetEditFlag(True)
        End If
    End Sub

    Private Sub ChkTextOnArc_CheckedChanged(sender As Object, e As EventArgs) Handles chkTextOnArc.CheckedChanged
        If Not Visible Or UpdateInhibit = True Then Exit Sub
        UpdateLabels()
        'Make the change if the object has been rendered
        If GetSelectionCount() > 1 Then ApplyMultipleSettings("OnArc", Val(chkTextOnArc.Checked))
        ConvertString()
    End Sub

    Private Sub ChkTextOnArc_Validating(sender As Object, e As EventArgs) Handles chkTextOnArc.Validating
        If Not Visible Or UpdateInhibit = True Then Exit Sub

        If ProjectChanged() Then
            PushToUndoStack(cmdType.CMD_TEXT_ON_ARC_CHANGED)
            frmMain.SetEditFlag(True)
        End If
    End Sub

    Private Sub ChkArcCCW_CheckedChanged(sender As Object, e As EventArgs) Handles chkArcCCW.CheckedChanged
        If Not Visible Or UpdateInhibit = True Then Exit Sub
        UpdateLabels()
        'Make the change if the object has been rendered
        If GetSelectionCount() > 1 Then ApplyMultipleSettings("ArcCCW", Val(chkArcCCW.Checked))
        ConvertString()
    End Sub

    Private Sub ChkArcCCW_Validating(sender As Object, e As EventArgs) Handles chkArcCCW.Validating
        If Not Visible Or UpdateInhibit = True Then Exit Sub

        If ProjectChanged() Then
            PushToUndoStack(cmdType.CMD_ARC_DIRECTION_CHANGED)
            frmMain.SetEditFlag(True)
        End If
    End Sub

    Private Sub TxtArcRadius_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtArcRadius.KeyPress
        If e.KeyChar = Chr(13) Then e.Handled = True
    End Sub

    Private Sub TxtArcRadius_TextChanged(sender As Object, e As EventArgs) Handles txtArcRadius.TextChanged
        If Not Visible Or UpdateInhibit = True Then Exit Sub
        If GetSelectionCount() > 1 Then ApplyMultipleSettings("Radius", txtArcRadius.Text)
        ConvertString()
    End Sub

    Private Sub TxtArcRadius_Validating(sender As Object, e As EventArgs) Handles txtArcRadius.Validating
        If Not Visible Or UpdateInhibit = True Then Exit Sub

        If ProjectChanged() Then
            PushToUndoStack(cmdType.CMD_ARC_RADIUS_CHANGED)
            frmMain.SetEditFlag(True)
        End If
    End Sub

    ''' <summary>
    ''' Clicking the label moves focus to the slider so the keyboard can adjust it; a double click
    ''' sets 50, which raises ValueChanged and so applies like a user change.
    ''' </summary>
    Private Sub LblSpacing_Click(sender As Object, e As EventArgs) Handles lblSpacing.Click
        Slider1.Focus()
    End Sub

    Private Sub LblSpacing_DoubleClick(sender As Object, e As EventArgs) Handles lblSpacing.DoubleClick
        'Reset slider when label is clicked
        Slider1.Value = 50
    End Sub

    Private Sub Slider1_ValueChanged(sender As Object, e As EventArgs) Handles Slider1.ValueChanged
        If Not Visible Or UpdateInhibit = True Then Exit Sub
        lblSpacing.Text = "Character Spacing:  " & CStr(Slider1.Value)
        'Make the change if the object has been rendered
        If GetSelectionCount() > 1 Then ApplyMultipleSettings("Spacing", Slider1.Value)
        ConvertString()
    End Sub

    Private Sub Slider1_Validating(sender As Object, e As EventArgs) Handles Slider1.Validating
        If Not Visible Or UpdateInhibit = True Then Exit Sub

        If ProjectChanged() Then
            PushToUndoStack(cmdType.CMD_CHARACTER_SPACING_CHANGED)
            frmMain.SetEditFlag(True)
        End If
    End Sub

    Private Sub LblScaling_Click(sender As Object, e As EventArgs) Handles lblScaling.Click
        Slider2.Focus()
    End Sub

    Private Sub LblScaling_DoubleClick(sender As Object, e As EventArgs) Handles lblScaling.DoubleClick
        'Reset slider when label is clicked
        Slider2.Value = 50
    End Sub

    Private Sub Slider2_ValueChanged(sender As Object, e As EventArgs) Handles Slider2.ValueChanged
        If Not Visible Or UpdateInhibit = True Then Exit Sub
        lblScaling.Text = "Width Scaling:  " & CStr(Slider2.Value)
        'Make the change if the object has been rendered
        If GetSelectionCount() > 1 Then ApplyMultipleSettings("wScaling", Slider2.Value)
        ConvertString()
    End Sub

    Private Sub Slider2_Validating(sender As Object, e As EventArgs) Handles Slider2.Validating
        If Not Visible Or UpdateInhibit = True Then Exit Sub

        If ProjectChanged() Then
            PushToUndoStack(cmdType.CMD_WIDTH_SCALING_CHANGED)
            frmMain.SetEditFlag(True)
        End If
    End Sub

    Private Sub LblvSpacing_Click(sender As Object, e As EventArgs) Handles lblvSpacing.Click
        Slider3.Focus()
    End Sub

    Private Sub LblvSpacing_DoubleClick(sender As Object, e As EventArgs) Handles lblvSpacing.DoubleClick
        'Reset slider when label is clicked
        Slider3.Value = 50
    End Sub

    Private Sub Slider3_ValueChanged(sender As Object, e As EventArgs) Handles Slider3.ValueChanged
        If Not Visible Or UpdateInhibit = True Then Exit Sub
        lblvSpacing.Text = "Line Spacing:  " & CStr(Slider3.Value)
        'Make the change if the object has been rendered
        If GetSelectionCount() > 1 Then ApplyMultipleSettings("vSpacing", Slider3.Value)
        ConvertString()
    End Sub

    Private Sub Slider3_Validating(sender As Object, e As EventArgs) Handles Slider3.Validating
        If Not Visible Or UpdateInhibit = True Then Exit Sub

        If ProjectChanged() Then
            PushToUndoStack(cmdType.CMD_LINE_SPACING_CHANGED)
            frmMain.SetEditFlag(True)
        End If
    End Sub

    ''' <summary>
    ''' The mirror and alignment options push their undo entry here, right after rendering, rather
    ''' than in a Validating handler.
    ''' </summary>
    Private Sub OptNoMirror_CheckedChanged(sender As Object, e As EventArgs) Handles optNoMirror.CheckedChanged
        If Not Visible Or UpdateInhibit = True Then Exit Sub
        'Make the change if the object has been rendered
        If GetSelectionCount() > 1 Then ApplyMultipleSettings("Mirror", 0)
        ConvertString()

        If ProjectChanged() Then
            PushToUndoStack(cmdType.CMD_MIRROR_CHANGED)
            frmMain.SetEditFlag(True)
        End If

    End Sub

    Private Sub OptMirrorX_CheckedChanged(sender As Object, e As EventArgs) Handles optMirrorX.CheckedChanged
        If Not Visible Or UpdateInhibit = True Then Exit Sub
        'Make the change if the object has been rendered
        If GetSelectionCount() > 1 Then ApplyMultipleSettings("Mirror", 1)
        ConvertString()
        If ProjectChanged() Then
            PushToUndoStack(cmdType.CMD_MIRROR_CHANGED)
            frmMain.SetEditFlag(True)
        End If

    End Sub
    Private Sub OptMirrorY_CheckedChanged(sender As Object, e As EventArgs) Handles optMirrorY.CheckedChanged
        If Not Visible Or UpdateInhibit = True Then Exit Sub
        'Make the change if the object has been rendered
        If GetSelectionCount() > 1 Then ApplyMultipleSettings("Mirror", 2)
        ConvertString()

        If ProjectChanged() Then
            PushToUndoStack(cmdType.CMD_MIRROR_CHANGED)
            frmMain.SetEditFlag(True)
        End If
    End Sub

    ''' <summary>
    ''' sender.Name is read late-bound to learn which of the nine options raised the event. tAlign
    ''' is shared with ApplyMultipleSettings, whose ALIGN case reads tAlign rather than its
    ''' newValue, so it must be set before that call.
    ''' </summary>
    Private Sub OptAlign_CheckedChanged(sender As Object, e As EventArgs) Handles optAlign0.CheckedChanged, optAlign1.CheckedChanged, optAlign2.CheckedChanged, optAlign3.CheckedChanged, optAlign4.CheckedChanged, optAlign5.CheckedChanged, optAlign6.CheckedChanged, optAlign7.CheckedChanged, optAlign8.CheckedChanged
        If Not Visible Or UpdateInhibit = True Then Exit Sub

        Select Case sender.Name
            Case "optAlign0" : tAlign = 1
            Case "optAlign1" : tAlign = 2
            Case "optAlign2" : tAlign = 3
            Case "optAlign3" : tAlign = 4
            Case "optAlign4" : tAlign = 5
            Case "optAlign5" : tAlign = 6
            Case "optAlign6" : tAlign = 7
            Case "optAlign7" : tAlign = 8
            Case "optAlign8" : tAlign = 9
        End Select

        'Make the change if the object has been rendered
        If GetSelectionCount() > 1 Then ApplyMultipleSettings("Align", tAlign)
        ConvertString()

        If ProjectChanged() Then
            PushToUndoStack(cmdType.CMD_ALIGNMENT_CHANGED)
            frmMain.SetEditFlag(True)
        End If
    End Sub

    ''' <summary>
    ''' On an arc, X and Y give the arc center and the angle is the start angle; the radius and
    ''' direction controls are enabled only then.
    ''' </summary>
    Public Sub UpdateLabels()
        'Change X label if arc is selected
        Dim bOnArc As Boolean = chkTextOnArc.Checked

        If bOnArc Then
            lblXLocation.Text = "Text X Center"
            lblYLocation.Text = "Text Y Center"
            lblTextAngle.Text = "Text Start Angle"
        Else
            lblXLocation.Text = "Text X Location"
            lblYLocation.Text = "Text Y Location"
            lblTextAngle.Text = "Text At Angle"
        End If

        chkArcCCW.Enabled = bOnArc
        txtArcRadius.Enabled = bOnArc
        lblArcRadius.Enabled = bOnArc

    End Sub

    ''' <summary>
    ''' Sets one property, named case-insensitively, on every selected entry of TObjects from index
    ''' 1 upward, regenerates each one's geometry, then redraws once and sets the edit flag. An
    ''' unknown name changes no property, but the selected objects are still regenerated.
    ''' </summary>
    Public Sub ApplyMultipleSettings(strSetting As String, newValue As String)
        Dim tmpObj As Integer
        Dim I As Integer

        'This sub applies a change to all selected objects

        If Not Visible Or UpdateInhibit = True Then Exit Sub

        ' cObject is saved and restored around the loop, so the current object is the same
        ' afterwards whatever the calls inside do to it.
        tmpObj = cObject

        For I = 1 To UBound(TObjects)
            With TObjects(I)
                If .Selected = True Then
                    Select Case UCase(strSetting)
                        Case "FONT" : .FontName = newValue
                        ' Numeric settings go through Val, so "2.5" gives 2.5 and non-numeric text
                        ' gives 0.
                        Case "HEIGHT" : .Height = Val(newValue)
                        Case "XLOCATION" : .Location.X = Val(newValue)
                        Case "YLOCATION" : .Location.Y = Val(newValue)
                        Case "ANGLE" : .Angle = Val(newValue)
                        Case "RADIUS" : .Radius = Val(newValue)
                        Case "ONARC" : .OnArc = newValue
                        Case "ARCCCW" : .CCWArc = newValue
                        ' newValue is ignored here; the caller must set tAlign first.
                        Case "ALIGN" : .Alignment = tAlign
                        Case "MIRROR" : .Mirror = Val(newValue)
                        Case "SPACING" : .Spacing = Val(newValue)
                        Case "WSCALING" : .Scaling = Val(newValue)
                        Case "VSPACING" : .vSpacing = Val(newValue)
                        Case "LAYER" : .Layer = Val(newValue)
                    End Select
                    TextObjectToGeometry(TObjects(I))
                End If
            End With
        Next I

        cObject = tmpObj

        DrawViewport(VP, frmMain.Pic1, Nothing)

        frmMain.SetEditFlag(True)

    End Sub
    ''' <summary>
    ''' Does nothing until startup has completed. Otherwise it copies every control into the current
    ''' object, renders its glyph geometry, stores it back into TObjects(cObject) and redraws unless
    ''' the render was cancelled.
    ''' </summary>
    Public Sub ConvertString()
        Dim curText As TextObject
        'This sub converts the specified char string into graphic objects
        curText = Nothing

        If StartupCompl = False Then Exit Sub

        If Not Me.Visible Or UpdateInhibit = True Then Exit Sub
        ' Cleared before rendering so the check before redrawing sees only a cancel raised during
        ' this render.
        CancelOperation = False

        ' The status bar is refreshed at once so the message shows while rendering blocks the UI
        ' thread.
        frmMain.stMessage.Text = "Rendering text..."
        frmMain.sBar.Refresh()

        ' curText is taken from TObjects only when cObject is within the array's bounds.
        If UBound(TObjects) > 0 Then
            If cObject <= UBound(TObjects) Then
                curText = TObjects(cObject)
            End If
        End If
        ' Every property of the current object is rewritten from the form controls. Any control
        ' that was not loaded from this object would overwrite its value.
        ' The font and layer are read from the text each box shows: under Mono a key pressed in
        ' the box (Enter after a pick with the arrow keys) clears SelectedIndex but not the text.
        curText.FontName = cmbFonts.Text
        ' FindStringExact ignores case and returns -1 when the shown text is not in the list.
        curText.Layer = cmbLayer.FindStringExact(cmbLayer.Text)
        ' Joining Lines with vbNewLine stores line breaks as CR LF whatever the box holds.
        curText.Text = Join(frmMain.txtString.Lines, vbNewLine)
        curText.Height = Val(txtHeight.Text)
        curText.Location.X = Val(txtXLoc.Text)
        curText.Location.Y = Val(txtYloc.Text)
        curText.OnArc = chkTextOnArc.Checked
        curText.CCWArc = chkArcCCW.Checked
        curText.Radius = Val(txtArcRadius.Text)
        curText.Angle = Val(txtAngle.Text)

        ' The first checked option wins; when none of optAlign0 to optAlign7 is checked, the code
        ' is 9.
        If optAlign0.Checked = True Then
            tAlign = 1
        ElseIf optAlign1.Checked = True Then
            tAlign = 2
        ElseIf optAlign2.Checked = True Then
            tAlign = 3
        ElseIf optAlign3.Checked = True Then
            tAlign = 4
        ElseIf optAlign4.Checked = True Then
            tAlign = 5
        ElseIf optAlign5.Checked = True Then
            tAlign = 6
        ElseIf optAlign6.Checked = True Then
            tAlign = 7
        ElseIf optAlign7.Checked = True Then
            tAlign = 8
        Else
            tAlign = 9
        End If

        curText.Alignment = tAlign

        If optMirrorX.Checked = True Then
            curText.Mirror = 1
        ElseIf optMirrorY.Checked = True Then
            curText.Mirror = 2
        Else
            curText.Mirror = 0
        End If

        curText.Spacing = Slider1.Value
        curText.Scaling = Slider2.Value
        curText.vSpacing = Slider3.Value

        'Render the string
        If frmMain.txtString.Text = "" Then
            ReDim curText.gFile(0)
        Else
            TextObjectToGeometry(curText)
        End If

        ' The edited object is written back into TObjects, so the changes made through curText
        ' reach the array.
        TObjects(cObject) = curText

        ' The viewport is redrawn only when the render was not cancelled, but the status text is
        ' cleared either way.
        If Not CancelOperation Then DrawViewport(VP, frmMain.Pic1, Nothing)

        frmMain.stMessage.Text = ""
        frmMain.sBar.Refresh()

    End Sub

End Class
