Imports System.Drawing
Imports System.IO
Imports System.Windows.Forms

Public Class ViewportTests

    Private Shared Function Line(x1 As Double, y1 As Double, x2 As Double, y2 As Double) As GeometryEntity
        ' Builds a straight feed move from x1,y1 to x2,y2.
        Return New GeometryEntity(entType.Feed, New dPoint(x1, y1), New dPoint(x2, y2))
    End Function

    Private Shared Function Text(layer As Integer, ParamArray g() As GeometryEntity) As TextObject
        Dim t As New TextObject
        ' The entities go in slots 1 to g.Length and slot 0 stays empty, matching the program's
        ' arrays that count from 1.
        ReDim t.gFile(g.Length)
        For i As Integer = 0 To g.Length - 1
            t.gFile(i + 1) = g(i)
        Next
        t.Layer = layer
        Return t
    End Function

    <Fact>
    Public Sub ZoomWindowAndZoomInOutKeepTheirPoints()
        Dim pic As New PictureBox With {.Size = New Size(800, 600)}
        Dim v As dViewport
        v.pxWidth = 800 : v.pxHeight = 600
        gExtents.mP = New dPoint(0, 0) : gExtents.pP = New dPoint(100, 100)

        ' A 10 x 10 window fills the height and is widened to the box's shape
        SetScale(v, pic, 0, 0, 10, 10)
        ' The 10-unit height fills 600 px, giving 60 px a unit; 800 px / 60 widens the view to
        ' 13.333 units, with its centre still at y 5.
        Assert.Equal(60.0!, v.Scale, 3)
        Assert.Equal(13.333!, v.Width, 2)
        Assert.Equal(5.0!, v.CP.Y, 3)
        Assert.Equal(0.0!, v.Top, 3)

        ' Zoom in at (2.5, 4) and out again: the point keeps its place and the scale comes back
        Dim left0 As Single = v.Left, width0 As Single = v.Width
        ' Factor 1.1 takes the scale from 60 to 66; the share of the view lying left of x 2.5 must
        ' not change.
        CalcZoom(v, pic, 1.1, 2.5, 4)
        Assert.Equal(66.0!, v.Scale, 2)
        Assert.Equal((2.5 - left0) / width0, (2.5 - v.Left) / v.Width, 4)
        ' 10/11 undoes 1.1 exactly (66 x 10 / 11 = 60), so Left returns to its first value.
        CalcZoom(v, pic, 10 / 11, 2.5, 4)
        Assert.Equal(60.0!, v.Scale, 2)
        Assert.Equal(left0, v.Left, 3)
    End Sub

    <Fact>
    Public Sub ExtentsOfAllOrOfSelectedText()
        ' Slot 0 of TObjects is left unused.
        ReDim TObjects(2)
        TObjects(1) = Text(0, Line(0, 0, 4, 1))
        TObjects(2) = Text(0, Line(10, -2, 12, 3))
        TObjects(2).Selected = True
        ' With False every text counts: x runs from 0 to 12 and y from -2 to 3, the y range taken
        ' from the second text.
        GetTextExtents(False)
        Assert.Equal(0.0, gExtents.mP.X) : Assert.Equal(-2.0, gExtents.mP.Y)
        Assert.Equal(12.0, gExtents.pP.X) : Assert.Equal(3.0, gExtents.pP.Y)
        ' With True only the selected second text counts, so the minimum x becomes 10.
        GetTextExtents(True)
        Assert.Equal(10.0, gExtents.mP.X) : Assert.Equal(-2.0, gExtents.mP.Y)
    End Sub

    <Fact>
    Public Sub GridSnapRoundsToTheNearestStep()
        CurCFG.SnapOn = True
        PREFS.GridX = 10 : PREFS.GridY = 0.25
        Dim x As Single = 17, y As Single = 0.3
        ' The values round to the nearest grid step: 17 / 10 = 1.7 gives 20, and 0.3 / 0.25 = 1.2
        ' gives 0.25.
        SnapToGrid(x, y)
        Assert.Equal(20.0!, x) : Assert.Equal(0.25!, y)
        x = -17 : y = 0.4
        ' Negative values round the same way, -1.7 steps giving -20; 0.4 / 0.25 = 1.6 gives 0.5.
        SnapToGrid(x, y)
        Assert.Equal(-20.0!, x) : Assert.Equal(0.5!, y)
        CurCFG.SnapOn = False
        x = 17
        ' With snapping off, the value passes through unchanged.
        SnapToGrid(x, y)
        Assert.Equal(17.0!, x)
    End Sub

    <Fact>
    Public Sub ClipboardTextOfGeometryReadsBack()
        Dim s As String = ClipGeometryToString(Line(1, 2, 3.5, -4))
        ' The format is the type letter, then each coordinate with at least one decimal, each
        ' followed by ", ".
        Assert.Equal("L1.0, 2.0, 3.5, -4.0, ", s)
        ' The arguments are the start, end and centre: a quarter circle from (1,0) to (0,1) about
        ' the origin.
        Dim arc As New GeometryEntity(entType.CCWArc, New dPoint(1, 0), New dPoint(0, 1), New dPoint(0, 0))
        Dim back As GeometryEntity = ClipStringToGeometry(ClipGeometryToString(arc))
        Assert.Equal(entType.CCWArc, back.Type)
        Assert.Equal(1.0, back.EndPt.Y) : Assert.Equal(0.0, back.Center.X)
    End Sub

    <Fact>
    Public Sub LayersMoveAndDeleteThroughThePanel()
        ' The form is shown before the layers are set, so DisplayLayers has to fill the list
        ' again.
        Dim f As New frmLayers()
        f.Show()
        ReDim DXFLayers(1)
        DXFLayers(0).Name = "Default" : DXFLayers(0).Enable = True
        DXFLayers(1).Name = "Engrave" : DXFLayers(1).Enable = True : DXFLayers(1).GSettings.FeedR = 40
        ReDim TObjects(2)
        TObjects(1) = Text(0, Line(0, 0, 1, 1))
        TObjects(2) = Text(1, Line(5, 0, 6, 1))
        ' Engrave, at index 1, is the layer that gets moved.
        ActiveLayer = 1
        f.DisplayLayers()

        ' Move up: the layer and its text go to index 0 together
        f.btnMoveUp.PerformClick()
        Assert.Equal("Engrave", DXFLayers(0).Name)
        ' Each text's Layer index is rewritten when the layers swap places, so each text stays
        ' with its own layer.
        Assert.Equal(0, TObjects(2).Layer)
        Assert.Equal(1, TObjects(1).Layer)
        Assert.Equal("Engrave", f.lvLayers.Items(0).Text)

        ' Copy and paste the machining settings onto the other layer
        f.btnCopyLayer.PerformClick()
        ' After the move, Default sits at index 1, so the paste goes onto it.
        ActiveLayer = 1
        f.btnPasteLayer.PerformClick()
        Assert.Equal(40.0, DXFLayers(1).GSettings.FeedR)

        ' Renaming "Default" to the other layer's name, in another case, leaves both names
        Dim tmrName As New Timer With {.Interval = 300}
        AddHandler tmrName.Tick, Sub()
                                     ' The rename box is taken to be the one visible form other
                                     ' than the layers panel.
                                     Dim box As Form = Application.OpenForms.OfType(Of Form)().FirstOrDefault(Function(x) x.Visible AndAlso x IsNot f)
                                     If box Is Nothing Then Exit Sub
                                     tmrName.Stop()
                                     ' The new name differs from "Engrave" only in case.
                                     box.Controls.OfType(Of TextBox)().First().Text = "engrave"
                                     box.AcceptButton.PerformClick()
                                 End Sub
        tmrName.Start()
        f.btnRenameLayer.PerformClick()
        tmrName.Dispose()
        ' The rename is refused, which shows that names are compared without regard to case.
        Assert.Equal("Default", DXFLayers(1).Name)

        ' Delete "Engrave" with its text; the text panel no longer shows the deleted text
        ActiveLayer = 0
        ' The current text is the one on Engrave, so the panel is showing a text that is about to
        ' be deleted.
        cObject = 2
        Global.StickFont.My.MyProject.Forms.FrmTextSettings.EnableSettings()
        ' Answers Yes in the confirmation box once its message loop runs.
        Dim tmr As Timer = ClickLater(Of frmLayers)("Yes")
        f.btnDeleteLayer.PerformClick()
        tmr.Dispose()
        Assert.Equal(0, UBound(DXFLayers))
        Assert.Equal("Default", DXFLayers(0).Name)
        Assert.Equal(1, UBound(TObjects))
        Assert.False(Global.StickFont.My.MyProject.Forms.frmMain.txtString.Enabled)
        f.Dispose()
    End Sub

    <Fact>
    Public Sub PreferencesOpenWithTheStoredPickDistanceAndMarkerSize()
        ' The values are set before the form is built, and the next asserts show that building it
        ' leaves them unchanged.
        PREFS.PickDistance = 8 : PREFS.PointMarkerSize = 3
        Dim f As New FrmPreferences()
        Assert.Equal(8, PREFS.PickDistance)
        Assert.Equal(3, PREFS.PointMarkerSize)
        f.Show()
        Assert.Equal(8, f.sldPickDistance.Value)
        f.sldPickDistance.Value = 11
        ' Moving the slider writes to PREFS at once, with no Ok.
        Assert.Equal(11, PREFS.PickDistance)
        f.Close()
        f.Dispose()
    End Sub

    <Fact>
    Public Sub ColorPickerPicksOnlyOnOk()
        LoadProgramSettings()   ' fills the palette
        PickedColorValue = 0
        PickedColor = &H123456
        Dim f As New FrmColorPicker()
        f.Show()
        f.Close()               ' as the window's close box does
        ' Closing without Ok sets PickedColor to -1000.
        Assert.Equal(-1000L, PickedColor)
        PickedColor = &H123456
        f = New FrmColorPicker()
        f.Show()
        ' A press on the palette released off it, after a drag, picks nothing
        GetType(Control).GetMethod("OnMouseUp", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(f.picColors, {New MouseEventArgs(MouseButtons.Left, 1, 300, 20, 0)})
        f.btnOk.PerformClick()
        ' Ok copies PickedColor, still unchanged by the off-palette release, into
        ' PickedColorValue.
        Assert.Equal(&H123456L, PickedColorValue)
    End Sub

    <Fact>
    Public Sub GCodeExportSettingsChangeTheOutputAndRoundTrip()
        Dim arc As New GeometryEntity(entType.CCWArc, New dPoint(1, 0), New dPoint(0, 1), New dPoint(0, 0))
        Dim g(1) As GeometryEntity
        g(1) = arc
        ' These layer values reach the output: a retract of 1 gives the opening Z1.0 and a feed
        ' rate of 25 gives F25.0.
        GLayer.ZRetract = 1 : GLayer.ZApproach = 0.25 : GLayer.ZDepth = 0 : GLayer.PlungeR = 5 : GLayer.FeedR = 25
        PosT.GetDefaultSettings()
        InitializeLayers()
        QuietConvert = True

        ' Two decimals, R instead of I/J, block numbers from 10 by 5, in the dialog, then Ok
        Dim f As New FrmGCodeExport()
        f.Show()
        f.CmbDecimals.SelectedIndex = 1
        f.OptRCenter.PerformClick()
        f.OptNum1.PerformClick()
        f.txtStartBlockNum.Text = "10"
        f.txtBlockNumIncrement.Text = "5"
        f.BtnOk.PerformClick()
        Assert.Equal(2, PosT.Decimals)
        ' The counter starts one increment before the first block (10 - 5 = 5), so the first block
        ' written is N10.
        BlockNumber = PosT.NumFirstBlock - PosT.NumBlockInc
        Dim nc As String = GeometryToGCode(g)
        Assert.StartsWith("N10G00Z1.0", nc)
        Assert.Contains("G03X0.0Y1.0R1.0F25.0", nc)

        ' Export the settings file, change the dialog, import the file: the settings come back
        Dim ini As String = Path.Combine(Path.GetTempPath(), "viewport_gcode_settings.ini")
        File.Delete(ini)
        ' The header holds a backslash and braces, which the header box must show as they are.
        PosT.GHeader = "(C:\CNC\{A})"
        f = New FrmGCodeExport()
        f.Show()
        Dim tmr As Timer = ClickLater(Of FrmGCodeExport)("Save", ini)
        f.mnuFileExport.PerformClick()
        tmr.Dispose()
        Assert.Contains("Decimals = 2", File.ReadAllText(ini))
        ' These changes come after the export, so the import has to undo them; the asserts after
        ' Ok show decimals, R centres and block numbers coming back.
        f.CmbDecimals.SelectedIndex = 4
        f.OptIncrementalIJ.PerformClick()
        tmr = ClickLater(Of FrmGCodeExport)("Open", ini)
        f.mnuFileImport.PerformClick()
        tmr.Dispose()
        ' The coloured header box shows the header as it is
        Assert.Contains("(C:\CNC\{A})", f.RtHeader.Text)
        f.BtnOk.PerformClick()
        Assert.Equal(2, PosT.Decimals)
        Assert.True(PosT.CenterAsR)
        Assert.Equal(10, PosT.NumFirstBlock)
        File.Delete(ini)
        ' Restores the defaults, because later tests share these globals.
        PosT.GetDefaultSettings()
        QuietConvert = False
    End Sub

End Class
