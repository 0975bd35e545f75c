Imports System.Windows.Forms

' The program's modules share globals, so the tests run one at a time
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Sets up the globals as Main() does, with a font folder of its own holding a small test font:
''' "A" in the token form (a vertical stroke and a top bar), "B" in the plain form and "C" an arc.
''' </summary>
Friend Module TestSetup
    Public ReadOnly Folder As String = IO.Path.Combine(IO.Path.GetTempPath(), "StickFontTests")

    Public Sub InitProject()
        IO.Directory.CreateDirectory(IO.Path.Combine(Folder, "Fonts"))
        IO.File.WriteAllLines(IO.Path.Combine(Folder, "Fonts", "default.chr"), {
            "NCHR_20 10;",
            "NCHR_41 10; S0,0 L0,21 L10,21",
            "CHR_42 10 0,0,0,21,10,21;5,0,5,10",
            "NCHR_43 10; S0,0 AC10,0 5,0"})
        EmptyProject(Folder)
        CharSetName = ""
    End Sub

    ' An empty project as Main() makes it, with the fonts of FontHome\Fonts
    Public Sub EmptyProject(ByVal FontHome As String)
        AppPath = FontHome
        myDataFolder = FontHome
        QuietConvert = True
        CancelOperation = False
        GetDefaultSettings()
        ReDim TObjects(0)
        ReDim TObjects(0).gFile(0)
        ReDim gFile(0)
        ReDim DXFBlocks(0)
        ReDim DXFBlocks(0).BFile(0)
        InitializeLayers()
        GetFontList()
    End Sub

    ' Once a modal dialog opened over the form of type T runs its message loop, this types fileName
    ' into its name box (a file dialog) and clicks its button of that text
    Public Function ClickLater(Of T As Form)(buttonText As String, Optional fileName As String = "") As Timer
        ' Mono's file dialog opens in the Desktop folder and stops on a message box where that is missing
        IO.Directory.CreateDirectory(Environment.GetFolderPath(Environment.SpecialFolder.Desktop))
        Dim tmr As New Timer With {.Interval = 300}
        AddHandler tmr.Tick, Sub(s, e)
                                 For Each frm As Form In Application.OpenForms.OfType(Of Form)().ToList()
                                     If Not frm.Visible OrElse frm.GetType() = GetType(T) Then Continue For
                                     Dim all As New List(Of Control)
                                     Dim todo As New Queue(Of Control)({frm})
                                     Do While todo.Count > 0
                                         Dim c As Control = todo.Dequeue()
                                         all.Add(c)
                                         For Each k As Control In c.Controls : todo.Enqueue(k) : Next
                                     Loop
                                     For Each cb As ComboBox In all.OfType(Of ComboBox)()
                                         If fileName <> "" And cb.DropDownStyle = ComboBoxStyle.DropDown Then cb.Text = fileName
                                     Next
                                     For Each b As Button In all.OfType(Of Button)()
                                         If b.Text.Replace("&", "") = buttonText Then tmr.Stop() : b.PerformClick() : Exit Sub
                                     Next
                                 Next
                             End Sub
        tmr.Start()
        Return tmr
    End Function

    Public Function NewText(ByVal Text As String) As TextObject
        Dim t As TextObject = CurCFG.defText
        t.Text = Text
        t.FontName = "default"
        TextObjectToGeometry(t)
        Return t
    End Function
End Module

Public Class MainTests

    <Fact>
    Public Sub GetValueScansNumbersInSequence()
        Dim s As String = "10; 1.5,-2 L3"
        Dim i As Integer = 1
        Assert.Equal(10.0, GetValue(s, i))
        Assert.Equal(";", Mid(s, i, 1))
        Assert.Equal(1.5, GetValue(s, i))
        Assert.Equal(-2.0, GetValue(s, i))
        Assert.Equal(" ", Mid(s, i, 1))
        Assert.Equal(3.0, GetValue(s, i))
        Assert.Equal(0.0, GetValue(s, i))
        Assert.True(i > Len(s))
    End Sub

    <Fact>
    Public Sub RegionalFormatWritesAPointInAnyCulture()
        Dim Saved As Globalization.CultureInfo = Threading.Thread.CurrentThread.CurrentCulture
        Try
            Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("de-DE")
            Assert.Equal("1.5", RegionalFormat(1.5, "#####0.0###"))
        Finally
            Threading.Thread.CurrentThread.CurrentCulture = Saved
        End Try
    End Sub

    <Fact>
    Public Sub FontReaderReadsBothForms()
        InitProject()
        LoadCharacters("default")
        ' Token form: pen moves with S, lines with L, at 21 units to the text height
        Dim a() As GeometryEntity = CharToGeometry("A", 21)
        Assert.Equal(2, UBound(a))
        Assert.Equal(entType.Feed, a(2).Type)
        Assert.Equal(New dPoint(0, 21), a(2).StartPt)
        Assert.Equal(New dPoint(10, 21), a(2).EndPt)
        ' Plain form: a stroke reads start and end, then chains; ";" starts a new stroke
        Dim b() As GeometryEntity = CharToGeometry("B", 42)
        Assert.Equal(3, UBound(b))
        Assert.Equal(New dPoint(0, 42), b(2).StartPt)
        Assert.Equal(New dPoint(20, 42), b(2).EndPt)
        Assert.Equal(New dPoint(10, 0), b(3).StartPt)
        Assert.Equal(New dPoint(10, 20), b(3).EndPt)
        ' Arcs: end point, then centre
        Dim c() As GeometryEntity = CharToGeometry("C", 21)
        Assert.Equal(entType.CWArc, c(1).Type)
        Assert.Equal(New dPoint(5, 0), c(1).Center)
    End Sub

    <Fact>
    Public Sub InsertedTextIsDrawnAndSaved()
        InitProject()
        ' Edit > Insert New Text: one object with the default settings and its geometry
        ReDim Preserve TObjects(1)
        TObjects(1) = NewText("AB")
        Assert.Equal(5, UBound(TObjects(1).gFile))
        Dim Path As String = IO.Path.Combine(Folder, "text.stk")
        WriteStickFontProjectFile(Path, False)
        ReDim TObjects(0)
        ReadStickFontProjectFile(Path)
        Assert.Equal(1, UBound(TObjects))
        Assert.Equal("AB", TObjects(1).Text)
    End Sub

    <Fact>
    Public Sub EditMenuDuplicatesInvertsDeletesAndSelectsAll()
        InitProject()
        ReDim Preserve TObjects(2)
        TObjects(1) = NewText("A")
        TObjects(2) = NewText("B")
        TObjects(1).Selected = True
        Dim f As New frmMain()
        ' The text settings panel's lists, as FrmMain_Shown and the layers panel fill them
        Global.StickFont.My.MyProject.Forms.FrmTextSettings.UpdateFontList()
        Global.StickFont.My.MyProject.Forms.FrmTextSettings.UpdateLayerList()
        UndoStackDepth = 21
        ClearUndoStack()
        PushToUndoStack(cmdType.CMD_NONE)
        f.SetEditFlag(False)
        ' The copy takes over the selection, is an edit and can be undone
        f.mnuEditDuplicateSelected.PerformClick()
        Assert.Equal(3, UBound(TObjects))
        Assert.Equal("A", TObjects(3).Text)
        Assert.Equal({False, False, True}, TObjects.Skip(1).Select(Function(t) t.Selected))
        Assert.True(ProjectEditFlag)
        Assert.Equal(cmdType.CMD_NEW_TEXT, CType(CanUndo(), cmdType))
        f.mnuEditInvertSelection.PerformClick()
        Assert.Equal({True, True, False}, TObjects.Skip(1).Select(Function(t) t.Selected))
        f.mnuEditDelete.PerformClick()
        Assert.Equal(1, UBound(TObjects))
        Assert.False(TObjects(1).Selected)
        f.mnuEditSelectAll.PerformClick()
        Assert.True(TObjects(1).Selected)
    End Sub

    ' Two texts AB and CD, CD selected and current, the settings panel shown on CD
    Private Function PanelOnSecondOf(ByVal One As String, ByVal Two As String) As frmMain
        InitProject()
        ReDim Preserve TObjects(2)
        TObjects(1) = NewText(One)
        TObjects(2) = NewText(Two)
        TObjects(2).Selected = True
        cObject = 2
        Dim f As New frmMain()
        With Global.StickFont.My.MyProject.Forms.FrmTextSettings
            .UpdateFontList()
            .UpdateLayerList()
            .Show()
            .EnableSettings()
        End With
        StartupCompl = True
        Return f
    End Function

    <Fact>
    Public Sub AfterInvertSelectionThePanelEditsTheSelection()
        Dim f As frmMain = PanelOnSecondOf("AB", "CD")
        Dim p As FrmTextSettings = Global.StickFont.My.MyProject.Forms.FrmTextSettings
        f.mnuEditInvertSelection.PerformClick()
        p.txtHeight.Text = "2"
        Assert.Equal(2.0, TObjects(1).Height)
        Assert.Equal(1.0, TObjects(2).Height)
        ' With nothing left selected the panel is disabled
        f.mnuEditSelectAll.PerformClick()
        f.mnuEditInvertSelection.PerformClick()
        Assert.False(p.gbTextSettings.Enabled)
        StartupCompl = False
        p.Hide()
    End Sub

    <Fact>
    Public Sub AfterDuplicateThePanelEditsTheCopy()
        Dim f As frmMain = PanelOnSecondOf("AB", "CD")
        Dim p As FrmTextSettings = Global.StickFont.My.MyProject.Forms.FrmTextSettings
        f.mnuEditDuplicateSelected.PerformClick()
        p.txtYloc.Text = "6"
        Assert.Equal(0.0, TObjects(2).Location.Y)
        Assert.Equal(6.0, TObjects(3).Location.Y)
        StartupCompl = False
        p.Hide()
    End Sub

    <Fact>
    Public Sub ClickOnEmptySpaceMarksTheProjectChangedOnlyWhenItRemovesEmptyText()
        InitProject()
        Dim Path As String = IO.Path.Combine(Folder, "empty.stk")
        WriteStickFontProjectFile(Path, False)
        Dim f As New frmMain()
        f.SetEditFlag(False)
        Dim tmr As Timer = ClickLater(Of frmMain)("Open", Path)
        f.mnuFileOpenProject.PerformClick()
        tmr.Dispose()
        Assert.Equal(Path, ProjectName)
        ' A left click on empty viewport space
        Dim MouseUp As Reflection.MethodInfo = GetType(Control).GetMethod("OnMouseUp", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        MouseUp.Invoke(f.Pic1, {New MouseEventArgs(MouseButtons.Left, 1, 10, 10, 0)})
        Assert.False(ProjectEditFlag)
        ' An empty text is removed by the click, and that is an edit
        ReDim Preserve TObjects(1)
        TObjects(1) = NewText("")
        MouseUp.Invoke(f.Pic1, {New MouseEventArgs(MouseButtons.Left, 1, 10, 10, 0)})
        Assert.Equal(0, UBound(TObjects))
        Assert.True(ProjectEditFlag)
    End Sub

    <Fact>
    Public Sub LinesOfTextOnAnArcLieOnTheirOwnCircles()
        InitProject()
        Dim t As TextObject = CurCFG.defText
        t.Text = "A" & vbCrLf & "A"
        t.FontName = "default"
        t.OnArc = True
        t.Radius = 10
        TextObjectToGeometry(t)
        Dim r() As Double = t.gFile.Skip(1).Select(Function(e) Math.Sqrt(e.StartPt.X ^ 2 + e.StartPt.Y ^ 2)).ToArray()
        ' Line 1 stands on radius 10, line 2 one line pitch (1.5 x height) inside it
        Assert.Equal(10.0, r.Take(2).Min(), 1)
        Assert.Equal(8.5, r.Skip(2).Min(), 1)
        ' Width scaling 100 doubles counter-clockwise text about the centre, as it does clockwise
        t.Text = "A" : t.CCWArc = True
        TextObjectToGeometry(t)
        Dim r50 As Double = t.gFile.Skip(1).Max(Function(e) e.StartPt.X ^ 2 + e.StartPt.Y ^ 2)
        t.Scaling = 100
        TextObjectToGeometry(t)
        Assert.Equal(4 * r50, t.gFile.Skip(1).Max(Function(e) e.StartPt.X ^ 2 + e.StartPt.Y ^ 2), 6)
    End Sub

    <Fact>
    Public Sub MirrorYTurnsEveryLineUpsideDown()
        InitProject()
        Dim One As TextObject = CurCFG.defText, Two As TextObject
        One.Mirror = 2
        One.Text = "A"
        One.FontName = "default"
        Two = One
        Two.Text = "A" & vbCrLf & "A"
        TextObjectToGeometry(One)
        TextObjectToGeometry(Two)
        ' Mirrored, the bar of "A" lies at the foot of its stroke, as in one-line text
        For Each g() As GeometryEntity In {One.gFile, Two.gFile}
            For k As Integer = 1 To UBound(g) Step 2
                Assert.Equal(Math.Min(g(k).StartPt.Y, g(k).EndPt.Y), g(k + 1).StartPt.Y, 6)
            Next
        Next
    End Sub

    <Fact>
    Public Sub UndoStackKeepsStatesAfterEachCommand()
        InitProject()
        UndoStackDepth = 3
        ClearUndoStack()
        PushToUndoStack(cmdType.CMD_NONE)
        Assert.Equal(-1, CanUndo())

        ReDim Preserve TObjects(1)
        TObjects(1) = NewText("A")
        Assert.True(ProjectChanged())
        PushToUndoStack(cmdType.CMD_NEW_TEXT)
        ' Selection is not an edit, a change inside the geometry is
        TObjects(1).Selected = True
        Assert.False(ProjectChanged())
        TObjects(1).gFile(1).StartPt.X += 1
        Assert.True(ProjectChanged())
        TObjects(1).gFile(1).StartPt.X -= 1

        TObjects(1).Height = 2
        PushToUndoStack(cmdType.CMD_HEIGHT_CHANGED)
        Assert.Equal(cmdType.CMD_HEIGHT_CHANGED, CType(CanUndo(), cmdType))
        DoUndo()
        Assert.Equal(1.0, TObjects(1).Height)
        Assert.Equal(cmdType.CMD_HEIGHT_CHANGED, CType(CanRedo(), cmdType))
        DoRedo()
        Assert.Equal(2.0, TObjects(1).Height)

        ' A new command drops the redo entries
        DoUndo()
        ReDim gFile(1)
        PushToUndoStack(cmdType.CMD_BGND_DRAWING_SHIFT)
        Assert.Equal(-1, CanRedo())

        ' Only UndoStackDepth states are kept
        ReDim gFile(2)
        PushToUndoStack(cmdType.CMD_BGND_DRAWING_SHIFT)
        DoUndo()
        DoUndo()
        Assert.Equal(-1, CanUndo())
        Assert.Equal(1, UBound(TObjects))
    End Sub

    <Fact>
    Public Sub QuietConvertWritesGCodeAndEnds()
        InitProject()
        ReDim Preserve TObjects(1)
        TObjects(1) = NewText("AB")
        Dim Project As String = IO.Path.Combine(Folder, "quiet.stk")
        Dim Output As String = IO.Path.Combine(Folder, "quiet out.nc")
        WriteStickFontProjectFile(Project, False)
        If IO.File.Exists(Output) Then IO.File.Delete(Output)

        ' The program as a user runs it, with a home of its own
        Dim Home As String = IO.Path.Combine(Folder, "home")
        If IO.Directory.Exists(Home) Then IO.Directory.Delete(Home, True)
        Dim Exe As String = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "StickFont.exe")
        Dim psi As New ProcessStartInfo("mono", """" & Exe & """ -QUIETCONVERT """ & Project & """ """ & Output & """") With {.UseShellExecute = False}
        psi.EnvironmentVariables("HOME") = Home
        Dim Watch As Stopwatch = Stopwatch.StartNew()
        Using p As Process = Process.Start(psi)
            Dim Converted As Boolean = p.WaitForExit(90000)
            If Not Converted Then p.Kill()
            Assert.True(Converted)
        End Using
        Dim GCode As String = IO.File.ReadAllText(Output)
        Assert.Contains("G01 Z0.0 F5.0", GCode)
        Assert.Contains("F25.0", GCode)

        ' Without the switch the program opens the file and stays open
        psi.Arguments = """" & Exe & """ """ & Project & """"
        Using p As Process = Process.Start(psi)
            Dim Ended As Boolean = p.WaitForExit(CInt(Watch.ElapsedMilliseconds) + 3000)
            If Not Ended Then p.Kill()
            Assert.False(Ended)
        End Using
    End Sub

    <Fact>
    Public Sub ZoomWindowOutlineReleasesTheOneItReplaces()
        InitProject()
        Dim f As New frmMain()
        ResetViewport(VP, f.Pic1)
        savedBMP = ViewBMP
        StartZoom = True
        f.DrawCommandPreview(10, 10, 1, 0)
        Dim First As Drawing.Image = f.Pic1.Image
        ' The next move's outline replaces it, and the first image is released
        f.DrawCommandPreview(20, 20, 1, 0)
        StartZoom = False
        Assert.Throws(Of ArgumentException)(Function() First.Width)
    End Sub

    <Fact>
    Public Sub SaveAsWithANameNoWriterTakesIsNotReportedSaved()
        InitProject()
        Dim Path As String = IO.Path.Combine(Folder, "notes.txt")
        If IO.File.Exists(Path) Then IO.File.Delete(Path)
        Dim f As New frmMain()
        Dim tmr As Timer = ClickLater(Of frmMain)("Save", Path)
        Dim tmrOk As Timer = ClickLater(Of frmMain)("OK")
        f.mnuFileSaveProjectAs.PerformClick()
        tmr.Dispose()
        tmrOk.Dispose()
        Assert.False(IO.File.Exists(Path))
        Assert.NotEqual("Project was saved", f.stMessage.Text)
    End Sub

End Class
