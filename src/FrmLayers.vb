''' <summary>
''' Shows the project's layers in a checked list and edits them: it adds, deletes, renames, reorders
''' and enables layers, sets their color and copies or pastes their machining settings. Layer state
''' lives in the shared DXFLayers array and the ActiveLayer index, and DisplayLayers rebuilds the
''' list from them after every change. Layer edits that move geometry use ChangeLayer to renumber
''' objects, then ProjectChanged decides whether an undo entry is pushed. The UpdateInhibit and
''' InhibitRefresh flags stop the form's own control updates from being read back as user edits.
''' </summary>
Public Class frmLayers
    ''' <summary>
    ''' Set while DisplayLayers writes Checked values, because LvLayers_ItemChecked toggles Enable
    ''' and would flip each layer that the redisplay touches.
    ''' </summary>
    Dim UpdateInhibit As Boolean
    ''' <summary>
    ''' Set while DisplayLayerSettings fills the text boxes, so their TextChanged handlers do not
    ''' store the freshly formatted text back into the layer.
    ''' </summary>
    Dim InhibitRefresh As Boolean
    ''' <summary>
    ''' Holds the settings taken by Copy until Paste writes them into the active layer.
    ''' </summary>
    Dim ClipLayer As LayerData

    Private Sub FrmLayers_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        RestoreFormPosition(Me)     ' position the form
        ApplyThemeColors()          ' apply the theme colors
        InitializeLayers()
        DisplayLayers()
    End Sub

    Private Sub FrmLayers_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        SaveFormPosition(Me)
    End Sub

    Private Sub FrmLayers_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        GridResize()
    End Sub

    Private Sub GridResize()
        ' Everything is sized from the tool strip width, less a 10 pixel margin, so the list and
        ' the settings box stay as wide as the form.
        Dim EditWidth As Integer = ToolStrip1.Width - 10
        Dim EditHeight As Integer = Me.Height

        GroupBox1.Width = EditWidth
        ' The settings box is pinned to the bottom of the form, and the list below fills the space
        ' that is left above it.
        GroupBox1.Top = EditHeight - GroupBox1.Height

        lblLayerColor.Width = EditWidth - lblLayerColor.Left - 10
        txtZRetract.Width = lblLayerColor.Width
        txtZApproach.Width = lblLayerColor.Width
        txtZTop.Width = lblLayerColor.Width
        txtZStep.Width = lblLayerColor.Width
        txtZDepth.Width = lblLayerColor.Width
        txtPlungeRate.Width = lblLayerColor.Width
        txtFeedRate.Width = lblLayerColor.Width
        ' Right-aligns the check box with the text boxes above it.
        chkEnableZStep.Left = lblLayerColor.Left + lblLayerColor.Width - chkEnableZStep.Width

        With lvLayers
            .Left = 5
            .Width = EditWidth
            ' Stops the list 5 pixels above the settings box, so it grows and shrinks with the
            ' form height.
            .Height = GroupBox1.Top - lvLayers.Top - 5
            .Columns(0).Width = EditWidth - 5
        End With

    End Sub


    ''' <summary>
    ''' Syncs the list with DXFLayers while reusing existing rows, in three cases: same count
    ''' (update in place), too few rows (update, then append) and too many rows (update, then trim
    ''' from the end).
    ''' </summary>
    Public Sub DisplayLayers()
        Dim LayerNum As Integer
        Dim tLV As ListViewItem
        Dim Count As Integer
        Dim ColorData As Integer

        ' Without this, each Checked assignment below would raise ItemChecked and toggle the
        ' layer's Enable flag.
        UpdateInhibit = True ' inhibit event cascade
        Count = 0

        ' first see if the list box is correct
        ' if it is not then delete everything and re-write it
        If lvLayers.Items.Count = (UBound(DXFLayers) + 1) Then

            ' now update the names that might be different
            ' in case the list is the same, but the layers changed
            For LayerNum = 0 To UBound(DXFLayers)

                With lvLayers.Items(LayerNum)
                    ' Count always equals the item's index, so each tag reads "LYR" followed by
                    ' its position.
                    .Tag = "LYR" & Count
                    .Checked = DXFLayers(LayerNum).Enable
                    .Text = DXFLayers(LayerNum).Name
                    ColorData = DXFLayers(LayerNum).Color                       ' get the color number
                    ' A negative color selects an entry from the DXFColors table by its absolute
                    ' value minus one, so -3 reads DXFColors(2); zero or positive values are used
                    ' directly as a color.
                    If ColorData < 0 Then
                        .SubItems(0).BackColor = LongToColor(DXFColors(Math.Abs(ColorData) - 1))
                    Else
                        .SubItems(0).BackColor = LongToColor(ColorData)
                    End If
                    ' The active layer's row is highlighted teal and all other rows are reset to
                    ' white.
                    If LayerNum = ActiveLayer Then
                        .BackColor = Color.FromArgb(0, 128, 128)
                    Else
                        .BackColor = Color.White
                    End If
                    Count = Count + 1
                End With
            Next LayerNum
        ElseIf lvLayers.Items.Count < (UBound(DXFLayers) + 1) Then

            ' count is too small, update existing entries, then add the new layers
            For LayerNum = 1 To lvLayers.Items.Count
                ' This loop counts from 1, so the item and layer index is LayerNum - 1.
                With lvLayers.Items(LayerNum - 1)
                    .Tag = "LYR" & Count
                    .Checked = DXFLayers(LayerNum - 1).Enable
                    .Text = DXFLayers(LayerNum - 1).Name
                    ColorData = DXFLayers(LayerNum - 1).Color                   ' get the color number
                    If ColorData < 0 Then
                        .SubItems(0).BackColor = LongToColor(DXFColors(Math.Abs(ColorData) - 1))
                    Else
                        .SubItems(0).BackColor = LongToColor(ColorData)
                    End If
                    ' Compares with ActiveLayer + 1 because the counter here is one higher than
                    ' the index.
                    If LayerNum = ActiveLayer + 1 Then
                        .BackColor = Color.FromArgb(0, 128, 128)
                    Else
                        .BackColor = Color.White
                    End If
                    Count = Count + 1
                End With
            Next LayerNum

            ' now add the new layers
            For LayerNum = LayerNum - 1 To UBound(DXFLayers)

                ' add the layer name 
                tLV = lvLayers.Items.Add(DXFLayers(LayerNum).Name)
                With tLV
                    .Tag = "LYR" & Count
                    .Checked = DXFLayers(LayerNum).Enable
                    ' New items need a subitem before SubItems(0) can be colored below, as the
                    ' other branches assume one exists.
                    .SubItems.Add("")                                               ' add color swatch
                    ColorData = DXFLayers(LayerNum).Color                           ' get the color number
                    If ColorData < 0 Then
                        .SubItems(0).BackColor = LongToColor(DXFColors(Math.Abs(ColorData) - 1))
                    Else
                        .SubItems(0).BackColor = LongToColor(ColorData)
                    End If
                    If LayerNum = ActiveLayer Then
                        .BackColor = Color.FromArgb(0, 128, 128)
                    Else
                        .BackColor = Color.White
                    End If
                    Count = Count + 1
                End With
            Next LayerNum
        Else

            ' count is too large, delete excess objects in list
            ' then update everthing that was left 
            For LayerNum = 0 To UBound(DXFLayers)
                ' The list is longer than DXFLayers here, so every layer index has a row to
                ' update.
                With lvLayers.Items(LayerNum)
                    .Tag = "LYR" & Count
                    .Checked = DXFLayers(LayerNum).Enable
                    .Text = DXFLayers(LayerNum).Name
                    ColorData = DXFLayers(LayerNum).Color                       ' get the color number
                    If ColorData < 0 Then
                        .SubItems(0).BackColor = LongToColor(DXFColors(Math.Abs(ColorData) - 1))
                    Else
                        .SubItems(0).BackColor = LongToColor(ColorData)
                    End If
                    If LayerNum = ActiveLayer Then
                        .BackColor = Color.FromArgb(0, 128, 128)
                    Else
                        .BackColor = Color.White
                    End If
                    Count = Count + 1
                End With
            Next LayerNum

            ' now delete the remaining entries
            For LayerNum = lvLayers.Items.Count To UBound(DXFLayers) + 2 Step -1
                lvLayers.Items(LayerNum - 1).Remove()
            Next
        End If


        ' update the layer list in the Text Settings menu
        FrmTextSettings.UpdateLayerList()

        ' Refreshes the settings box, since the active layer may have changed or been clamped.
        DisplayLayerSettings()
        GridResize()
        UpdateInhibit = False
    End Sub

    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        ' Disabled first so that each tick redisplays just once.
        Timer1.Enabled = False
        DisplayLayers()
    End Sub

    Private Sub LvLayers_ItemChecked(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckedEventArgs) Handles lvLayers.ItemChecked
        ' Ignores the checks that DisplayLayers writes itself.
        If UpdateInhibit = True Then Return
        Dim Num As Integer = GetLayerNumber(e.Item.Text)
        ' The active layer cannot be turned off; any other layer is toggled, and turning it off
        ' also unselects its objects so hidden geometry is not left selected.
        If Not (Num = ActiveLayer) Then
            DXFLayers(Num).Enable = Not DXFLayers(Num).Enable
            If DXFLayers(Num).Enable = False Then UnselectLayer(Num)
        Else
            DXFLayers(Num).Enable = True
        End If
        frmMain.SetEditFlag(True)
        DrawViewport(VP, frmMain.Pic1, Nothing)
        ' Restarting the timer with a 1 ms interval runs DisplayLayers after this event returns,
        ' so the check box is rewritten (for example back to checked on the active layer) outside
        ' the ListView's own check handling.
        Timer1.Enabled = False
        Timer1.Interval = 1
        Timer1.Enabled = True
    End Sub

    Private Sub LvLayers_MouseClick(sender As Object, e As MouseEventArgs) Handles lvLayers.MouseClick
        Dim EnableFlag As Boolean

        If UpdateInhibit = True Then Return

        If lvLayers.SelectedItems.Count > 0 Then
            ' Clicking a row makes that layer active, and an active layer is always enabled.
            ActiveLayer = GetLayerNumber(lvLayers.SelectedItems(0).Text)
            EnableFlag = DXFLayers(ActiveLayer).Enable
            DXFLayers(ActiveLayer).Enable = True
        End If

        ' Redraws only when the clicked layer was hidden before; if nothing was selected,
        ' EnableFlag stays False and the view is redrawn anyway.
        If Not (EnableFlag = True) Then
            DrawViewport(VP, frmMain.Pic1, Nothing)
        End If
        Timer1.Enabled = False
        Timer1.Interval = 1
        Timer1.Enabled = True
    End Sub


    Private Sub BtnNewLayer_Click(sender As Object, e As EventArgs) Handles btnNewLayer.Click
        ' InputBox returns an empty string on Cancel, which the empty check below treats as no
        ' name.
        Dim LayerName As String = InputBox("Enter the new layer name", "StickFont")
        Dim LayerNum As Integer

        LayerName = Trim(LayerName)         ' strip leading and trailing blanks
        If LayerName = "" Then          ' if no text, just exit
            Exit Sub
        End If

        ' check if name already exists, if so just exit
        For LayerNum = 0 To UBound(DXFLayers)
            ' Names are compared without regard to case, so "Cut" and "CUT" count as the same
            ' layer.
            If UCase(DXFLayers(LayerNum).Name) = UCase(LayerName) Then Exit For
        Next LayerNum

        ' now if we got all the way to the end, can add the new layer
        If LayerNum > UBound(DXFLayers) Then
            ReDim Preserve DXFLayers(UBound(DXFLayers) + 1)
            DXFLayers(UBound(DXFLayers)).Name = LayerName
            DXFLayers(UBound(DXFLayers)).Enable = True
            ' New layers start with the defLayer machining settings.
            DXFLayers(UBound(DXFLayers)).GSettings = defLayer

            DisplayLayers()
            ' An undo entry is pushed and the edit flag set only when ProjectChanged reports a
            ' difference.
            If ProjectChanged() Then
                PushToUndoStack(cmdType.CMD_LAYER_ADD)
                frmMain.SetEditFlag(True)
            End If
        End If
    End Sub

    Private Sub BtnDeleteLayer_Click(sender As Object, e As EventArgs) Handles btnDeleteLayer.Click
        Dim Num As Integer
        Dim First As Integer
        Dim Last As Integer

        MsgM = "Delete layer:" & vbCrLf &
            """" & DXFLayers(ActiveLayer).Name & """"
        MsgR = MsgBox(MsgM, vbQuestion + vbYesNo, "Delete Layer?")
        If MsgR <> vbYes Then Exit Sub

        ' first check if any geoemtry is on this layer, if so delete it
        UnSelectAll()
        SelectLayer(ActiveLayer)
        DeleteSelected()
        FrmTextSettings.DisableSettings()

        ' The array always keeps at least one layer, so deleting the only layer resets it to
        ' "Default" and enabled instead of removing it.
        If UBound(DXFLayers) = 0 Then       ' deleting last layer
            ' set the default values
            DXFLayers(0).Name = "Default"
            DXFLayers(0).Enable = True
        Else

            ' remove this layer and renumber the layers
            If ActiveLayer = UBound(DXFLayers) Then
                ReDim Preserve DXFLayers(UBound(DXFLayers) - 1)
            Else
                ' Shifts each later layer down one slot, moving its objects first: with layers 0
                ' to 3 and layer 1 deleted, layer 2 becomes 1, layer 3 becomes 2 and the array
                ' shrinks to 0 to 2.
                First = ActiveLayer
                Last = UBound(DXFLayers) - 1
                For Num = First To Last
                    ' renumber layers
                    ChangeLayer(Num + 1, Num)

                    ' copy layer data
                    DXFLayers(Num) = DXFLayers(Num + 1)
                Next
                ReDim Preserve DXFLayers(UBound(DXFLayers) - 1)
            End If
        End If

        If ProjectChanged() Then
            PushToUndoStack(cmdType.CMD_LAYER_DELETE)
            frmMain.SetEditFlag(True)
        End If
        ' The layer above the deleted one becomes active, clamped to 0 when the first layer was
        ' deleted.
        ActiveLayer -= 1
        If ActiveLayer < 0 Then ActiveLayer = 0
        DisplayLayers()

        ' now update layer display
        DrawViewport(VP, frmMain.Pic1, Nothing)
    End Sub

    Private Sub BtnRenameLayer_Click(sender As Object, e As EventArgs) Handles btnRenameLayer.Click
        Dim LayerName As String = InputBox("Enter the new name for layer """ & DXFLayers(ActiveLayer).Name & """", "StickFont", "")
        Dim LayerNum As Integer

        ' Cancel or an empty entry leaves the name unchanged; unlike a new layer name, this one is
        ' not trimmed.
        If LayerName = "" Then Exit Sub            ' exit with no data
        ' Layers are looked up by name, so as for a new layer, the name of another layer is refused.
        For LayerNum = 0 To UBound(DXFLayers)
            ' The active layer is skipped, so a layer can be renamed to a change of case of its
            ' own name.
            If LayerNum <> ActiveLayer And UCase(DXFLayers(LayerNum).Name) = UCase(LayerName) Then Exit Sub
        Next LayerNum
        DXFLayers(ActiveLayer).Name = LayerName
        DisplayLayers()
        If ProjectChanged() Then
            PushToUndoStack(cmdType.CMD_LAYER_RENAME)
            frmMain.SetEditFlag(True)
        End If
    End Sub

    Private Sub BtnMoveDown_Click(sender As Object, e As EventArgs) Handles btnMoveDown.Click
        Dim Temp As DXFLayerType

        ' The last layer has nowhere to move down to.
        If ActiveLayer = UBound(DXFLayers) Then Exit Sub    ' cannot move a layer down
        Temp = DXFLayers(ActiveLayer + 1)
        DXFLayers(ActiveLayer + 1) = DXFLayers(ActiveLayer)
        DXFLayers(ActiveLayer) = Temp
        ' Objects are swapped through the temporary number -1 so the two layers never merge: with
        ' ActiveLayer 1, layer 2 goes to -1, layer 1 to 2, then -1 to 1.
        ChangeLayer(ActiveLayer + 1, -1)
        ChangeLayer(ActiveLayer, ActiveLayer + 1)
        ChangeLayer(-1, ActiveLayer)
        ' The active index follows the moved layer, so repeated clicks keep moving the same layer.
        ActiveLayer += 1
        DisplayLayers()
        If ProjectChanged() Then
            PushToUndoStack(cmdType.CMD_LAYER_MOVE)
            frmMain.SetEditFlag(True)
        End If
    End Sub

    Private Sub BtnMoveUp_Click(sender As Object, e As EventArgs) Handles btnMoveUp.Click
        Dim Temp As DXFLayerType

        ' The first layer has nowhere to move up to.
        If ActiveLayer = 0 Then Exit Sub
        Temp = DXFLayers(ActiveLayer - 1)
        DXFLayers(ActiveLayer - 1) = DXFLayers(ActiveLayer)
        DXFLayers(ActiveLayer) = Temp
        ' Same three-step swap as moving down, through -1, toward the lower index.
        ChangeLayer(ActiveLayer - 1, -1)
        ChangeLayer(ActiveLayer, ActiveLayer - 1)
        ChangeLayer(-1, ActiveLayer)
        ActiveLayer -= 1
        DisplayLayers()
        If ProjectChanged() Then
            PushToUndoStack(cmdType.CMD_LAYER_MOVE)
            frmMain.SetEditFlag(True)
        End If
    End Sub

    Private Sub BtnCopyLayer_Click(sender As Object, e As EventArgs) Handles btnCopyLayer.Click
        ' Only the machining settings are copied; name, color and enable state stay with the
        ' layer.
        ClipLayer = DXFLayers(ActiveLayer).GSettings
    End Sub

    Private Sub BtnPasteLayer_Click(sender As Object, e As EventArgs) Handles btnPasteLayer.Click
        ' Overwrites all of the active layer's machining settings with the clipboard ones.
        DXFLayers(ActiveLayer).GSettings = ClipLayer

        DisplayLayers()
        If ProjectChanged() Then
            PushToUndoStack(cmdType.CMD_LAYER_SETTING_CHANGED)
            frmMain.SetEditFlag(True)
        End If
    End Sub


    ''' <summary>
    ''' Fills the settings box from the active layer and enables only the fields that apply to the
    ''' current output mode.
    ''' </summary>
    Public Sub DisplayLayerSettings()
        Dim L As LayerData
        Dim FS As String
        Dim Digits As Integer
        Dim ColorData As Long

        InhibitRefresh = True ' inhibit event cascade

        ' Clamps ActiveLayer after a delete or a shorter array so the index reads a valid layer.
        If ActiveLayer > UBound(DXFLayers) Then ActiveLayer = UBound(DXFLayers)

        L = DXFLayers(ActiveLayer).GSettings                ' get the layer settings
        ColorData = DXFLayers(ActiveLayer).Color            ' get the color number
        If ColorData < 0 Then
            lblLayerColor.BackColor = LongToColor(DXFColors(Math.Abs(ColorData) - 1))
        Else
            lblLayerColor.BackColor = LongToColor(ColorData)
        End If

        Digits = PosT.Decimals                          ' get length format
        ' Digits is clamped to 1 through 5; one zero is always shown after the point and each
        ' further digit adds a zero, so 3 gives "#####0.000".
        If Digits < 1 Then Digits = 1                   ' clamp to reasonable values
        If Digits > 5 Then Digits = 5
        FS = "#####0.0"
        If Digits > 1 Then FS = FS & StrDup(Digits - 1, "0")

        If L.EnableZStep = True Then
            chkEnableZStep.Checked = True
        Else
            chkEnableZStep.Checked = False
        End If
        chkEnableZStep.Enabled = PosT.ThreeAxisOutput

        ' Z heights and plunge rate are shown only for three-axis output, and blanked otherwise.
        If PosT.ThreeAxisOutput = True Then
            txtZRetract.Text = RegionalFormat(L.ZRetract, FS)
            txtZApproach.Text = RegionalFormat(L.ZApproach, FS)
            txtZDepth.Text = RegionalFormat(L.ZDepth, FS)
            txtPlungeRate.Text = RegionalFormat(L.PlungeR, FS)
        Else
            txtZRetract.Text = ""
            txtZApproach.Text = ""
            txtZDepth.Text = ""
            txtPlungeRate.Text = ""
        End If

        ' if multi-Z is disabled, clear the values and
        ' select it they'll output anyway
        lblZTop.Enabled = PosT.ThreeAxisOutput And L.EnableZStep
        txtZTop.Enabled = PosT.ThreeAxisOutput And L.EnableZStep
        lblZStep.Enabled = PosT.ThreeAxisOutput And L.EnableZStep
        txtZStep.Enabled = PosT.ThreeAxisOutput And L.EnableZStep
        ' Z top and Z step stay blank unless both three-axis output and Z step are on.
        If txtZTop.Enabled = False Then
            txtZTop.Text = ""
            txtZStep.Text = ""
        Else
            txtZTop.Text = RegionalFormat(L.ZTop, FS)
            txtZStep.Text = RegionalFormat(L.ZStep, FS)
        End If

        ' disable Z retract, approach, depth when 2 axis output
        lblZRetract.Enabled = PosT.ThreeAxisOutput
        txtZRetract.Enabled = PosT.ThreeAxisOutput
        lblZApproach.Enabled = PosT.ThreeAxisOutput
        txtZApproach.Enabled = PosT.ThreeAxisOutput
        lblZDepth.Enabled = PosT.ThreeAxisOutput
        txtZDepth.Enabled = PosT.ThreeAxisOutput
        lblPlungeRate.Enabled = PosT.ThreeAxisOutput
        txtPlungeRate.Enabled = PosT.ThreeAxisOutput

        ' Feed rate is shown in every mode.
        txtFeedRate.Text = RegionalFormat(L.FeedR, FS)
        InhibitRefresh = False
    End Sub

    Private Sub LblLayerColor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblLayerColor.Click
        ' Any error from the picker or the color conversion exits quietly through the handler
        ' below.
        On Error GoTo ErrorHandler
        ' Seeds the picker with the current layer color.
        PickedColor = ColorToLong(lblLayerColor.BackColor)
        FrmColorPicker.ShowDialog()
        ' The picker sets PickedColor to -1000 when no color was picked, so the layer keeps its
        ' old color.
        If PickedColor = -1000 Then Exit Sub      ' if no color picked, exit
        lblLayerColor.BackColor = LongToColor(PickedColorValue)
        DXFLayers(ActiveLayer).Color = PickedColorValue
        DrawViewport(VP, frmMain.Pic1, Nothing)
        If ProjectChanged() Then
            PushToUndoStack(cmdType.CMD_LAYER_COLOR_CHANGED)
            frmMain.SetEditFlag(True)
        End If

' Reached either by an error or by falling through after a successful change; either way the
' routine just exits.
ErrorHandler:
        Exit Sub
    End Sub

    Private Sub ChkEnableZStep_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkEnableZStep.Click
        ' Ignores the change DisplayLayerSettings makes while it fills the form.
        If InhibitRefresh = True Then Return ' no need to be triggered by multiple events.
        DXFLayers(ActiveLayer).GSettings.EnableZStep = chkEnableZStep.Checked
        ' Redisplaying enables or blanks the Z top and Z step fields to match the new setting.
        DisplayLayerSettings()
        If ProjectChanged() Then
            PushToUndoStack(cmdType.CMD_LAYER_MULTI_Z_CHANGED)
            frmMain.SetEditFlag(True)
        End If
    End Sub

    Private Sub TxtFeedRate_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtFeedRate.TextChanged
        If InhibitRefresh = True Then Return ' no need to be triggered by multiple events.
        ' Val reads the leading number and stops at the first character it cannot use, so "12abc"
        ' stores 12 and empty text stores 0.
        DXFLayers(ActiveLayer).GSettings.FeedR = Val(txtFeedRate.Text)
    End Sub

    Private Sub TxtFeedRate_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtFeedRate.KeyPress
        ' Marks Enter as handled so the key is not passed on to the text box.
        If e.KeyChar = vbCr Then e.Handled = True
    End Sub

    ''' <summary>
    ''' Runs when focus leaves the box: the value is reformatted from the stored number, and one
    ''' undo entry covers the whole edit, not each keystroke.
    ''' </summary>
    Private Sub TxtFeedRate_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtFeedRate.Validating
        DisplayLayerSettings()
        If ProjectChanged() Then
            PushToUndoStack(cmdType.CMD_LAYER_SETTING_CHANGED)
            frmMain.SetEditFlag(True)
        End If
    End Sub

    Private Sub TxtPlungeRate_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtPlungeRate.TextChanged
        If InhibitRefresh = True Then Return ' no need to be triggered by multiple events.
        ' Stored on each keystroke; the text is reformatted only when validating.
        DXFLayers(ActiveLayer).GSettings.PlungeR = Val(txtPlungeRate.Text)
    End Sub

    Private Sub TxtPlungeRate_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtPlungeRate.KeyPress
        ' Marks Enter as handled so the key is not passed on to the text box.
        If e.KeyChar = vbCr Then e.Handled = True
    End Sub

    Private Sub TxtPlungeRate_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtPlungeRate.Validating
        ' Reformats the entry, then records one undo step if the project changed.
        DisplayLayerSettings()
        If ProjectChanged() Then
            PushToUndoStack(cmdType.CMD_LAYER_SETTING_CHANGED)
            frmMain.SetEditFlag(True)
        End If
    End Sub

    Private Sub TxtZStep_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtZStep.TextChanged
        If InhibitRefresh = True Then Return ' no need to be triggered by multiple events.
        ' Stored as typed; Val gives 0 for text with no leading number.
        DXFLayers(ActiveLayer).GSettings.ZStep = Val(txtZStep.Text)
    End Sub

    Private Sub TxtZStep_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtZStep.KeyPress
        If e.KeyChar = vbCr Then e.Handled = True
    End Sub

    Private Sub TxtZStep_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtZStep.Validating
        ' Reformats the entry, then records one undo step if the project changed.
        DisplayLayerSettings()
        If ProjectChanged() Then
            PushToUndoStack(cmdType.CMD_LAYER_SETTING_CHANGED)
            frmMain.SetEditFlag(True)
        End If
    End Sub


    Private Sub TxtZTop_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtZTop.TextChanged
        If InhibitRefresh = True Then Return ' no need to be triggered by multiple events.
        ' Stored as typed; Val gives 0 for text with no leading number.
        DXFLayers(ActiveLayer).GSettings.ZTop = Val(txtZTop.Text)
    End Sub

    Private Sub TxtZTop_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtZTop.KeyPress
        If e.KeyChar = vbCr Then e.Handled = True
    End Sub

    Private Sub TxtZTop_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtZTop.Validating
        ' Reformats the entry, then records one undo step if the project changed.
        DisplayLayerSettings()
        If ProjectChanged() Then
            PushToUndoStack(cmdType.CMD_LAYER_SETTING_CHANGED)
            frmMain.SetEditFlag(True)
        End If
    End Sub


    Private Sub TxtZApproach_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtZApproach.TextChanged
        If InhibitRefresh = True Then Return ' no need to be triggered by multiple events.
        ' Stored as typed; Val gives 0 for text with no leading number.
        DXFLayers(ActiveLayer).GSettings.ZApproach = Val(txtZApproach.Text)
    End Sub

    Private Sub TxtZApproach_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtZApproach.KeyPress
        If e.KeyChar = vbCr Then e.Handled = True
    End Sub

    Private Sub TxtZApproach_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtZApproach.Validating
        ' Reformats the entry, then records one undo step if the project changed.
        DisplayLayerSettings()
        If ProjectChanged() Then
            PushToUndoStack(cmdType.CMD_LAYER_SETTING_CHANGED)
            frmMain.SetEditFlag(True)
        End If
    End Sub


    Private Sub TxtZDepth_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtZDepth.TextChanged
        If InhibitRefresh = True Then Return ' no need to be triggered by multiple events.
        ' Stored as typed; Val gives 0 for text with no leading number.
        DXFLayers(ActiveLayer).GSettings.ZDepth = Val(txtZDepth.Text)
    End Sub

    Private Sub TxtZDepth_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtZDepth.KeyPress
        If e.KeyChar = vbCr Then e.Handled = True
    End Sub

    Private Sub TxtZDepth_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtZDepth.Validating
        ' Reformats the entry, then records one undo step if the project changed.
        DisplayLayerSettings()
        If ProjectChanged() Then
            PushToUndoStack(cmdType.CMD_LAYER_SETTING_CHANGED)
            frmMain.SetEditFlag(True)
        End If
    End Sub


    Private Sub TxtZRetract_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtZRetract.TextChanged
        If InhibitRefresh = True Then Return ' no need to be triggered by multiple events.
        ' Stored as typed; Val gives 0 for text with no leading number.
        DXFLayers(ActiveLayer).GSettings.ZRetract = Val(txtZRetract.Text)
    End Sub

    Private Sub TxtZRetract_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtZRetract.KeyPress
        If e.KeyChar = vbCr Then e.Handled = True
    End Sub

    Private Sub TxtZRetract_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtZRetract.Validating
        ' Reformats the entry, then records one undo step if the project changed.
        DisplayLayerSettings()
        If ProjectChanged() Then
            PushToUndoStack(cmdType.CMD_LAYER_SETTING_CHANGED)
            frmMain.SetEditFlag(True)
        End If
    End Sub

End Class
