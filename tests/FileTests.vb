' Project files, export and import through the program's own readers and writers.
Public Class FileTests
    Implements IDisposable

    Private ReadOnly Dir As String = IO.Path.Combine(IO.Path.GetTempPath(), "FileTests" & Guid.NewGuid().ToString("N"))

    Public Sub Dispose() Implements IDisposable.Dispose
        If IO.Directory.Exists(Dir) Then IO.Directory.Delete(Dir, True)
    End Sub

    ' An empty project set up as Main() does, with the fonts that are copied beside the tests
    Private Sub NewProject()
        IO.Directory.CreateDirectory(Dir)
        EmptyProject(AppDomain.CurrentDomain.BaseDirectory)
    End Sub

    ' "AB" on layer Default, "OC" selected on layer Engrave, and a background line and arc
    Private Sub MakeProject()
        NewProject()
        ReDim Preserve DXFLayers(1)
        DXFLayers(1) = DXFLayers(0) : DXFLayers(1).Name = "Engrave"
        For Each s In {"AB", "OC"}
            ReDim Preserve TObjects(UBound(TObjects) + 1)
            TObjects(UBound(TObjects)) = CurCFG.defText
            With TObjects(UBound(TObjects))
                .Text = s : .FontName = "default" : .Height = 10 : .Selected = (s = "OC")
                .Layer = UBound(TObjects) - 1 : .Location = ToPoint(0, 20 * UBound(TObjects))
            End With
            TextObjectToGeometry(TObjects(UBound(TObjects)))
        Next
        gFile = {Nothing, New GeometryEntity(entType.Feed, ToPoint(0, 0), ToPoint(10, 0)),
                 New GeometryEntity(entType.CCWArc, ToPoint(10, 0), ToPoint(0, 10), ToPoint(0, 0))}
    End Sub

    Private Function F(name As String) As String
        Return IO.Path.Combine(Dir, name)
    End Function

    <Fact>
    Public Sub ProjectWriteReadAndSaveSelected()
        MakeProject()
        Dim nOC As Integer = UBound(TObjects(2).gFile)
        ProjectName = F("old.stk")
        Assert.True(WriteStickFontProjectFile(F("sel.stk"), True))
        ' Saving the selection must not make that file the project
        Assert.Equal(F("old.stk"), ProjectName)
        ' All selected: the writer as a full save uses it, without the main window's title and list
        TObjects(1).Selected = True
        ' ... under a locale with a decimal comma, as the reader reads a decimal point
        Dim cc = Threading.Thread.CurrentThread.CurrentCulture
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("de-DE")
        Assert.True(WriteStickFontProjectFile(F("all.stk"), True))
        Threading.Thread.CurrentThread.CurrentCulture = cc
        NewProject()
        ReadStickFontProjectFile(F("all.stk"))
        Assert.Equal(2, UBound(TObjects))
        Assert.Equal("OC", TObjects(2).Text)
        Assert.Equal("Engrave", DXFLayers(TObjects(2).Layer).Name)
        Assert.Equal(nOC, UBound(TObjects(2).gFile))
        Assert.Equal(2, UBound(gFile))
        Assert.Equal(entType.CCWArc, gFile(2).Type)
        Assert.Equal(10.0, gFile(1).EndPt.X)
        ReadStickFontProjectFile(F("sel.stk"))
        Assert.Equal(1, UBound(TObjects))
        Assert.Equal("OC", TObjects(1).Text)
        ' A short file without the project signature is refused
        IO.File.WriteAllLines(F("bad.stk"), {"[TEXT OBJECT]", "Text = ""X"""})
        QuietConvert = True
        ReadStickFontProjectFile(F("bad.stk"))
        QuietConvert = False
        Assert.Equal(0, UBound(TObjects))
    End Sub

    <Fact>
    Public Sub DXFExportImport()
        MakeProject()
        Dim n As Integer = UBound(TObjects(1).gFile) + UBound(TObjects(2).gFile) + UBound(gFile)
        Dim nTmp As Integer = IO.Directory.GetFiles(IO.Path.GetTempPath()).Length
        SaveDXFFile(F("all.dxf"))
        SaveDXFFile(F("sel.dxf"), True)
        ' The exports leave no temp files behind
        Assert.Equal(nTmp, IO.Directory.GetFiles(IO.Path.GetTempPath()).Length)
        Assert.True(LoadDXFLayer(F("all.dxf"), "", True))
        Assert.Equal(n, UBound(gFile))
        ' A second file read gets nothing left over from the first
        Assert.True(LoadDXFLayer(F("sel.dxf"), "", True))
        Assert.Equal(UBound(TObjects(2).gFile) + 2, UBound(gFile))
        Assert.Equal(10.0, gFile(UBound(gFile)).EndPt.Y, 9)
        ' Background › Import DXF File keeps the drawing there and adds the file's entities after it
        ' ... also after a cancelled load left CancelOperation set
        Dim was = gFile.Clone()
        CancelOperation = True
        Dim tmr = ClickLater(Of frmMain)("Open", F("sel.dxf"))
        Global.StickFont.My.MyProject.Forms.frmMain.mnuFileImportDXF.PerformClick()
        tmr.Dispose()
        Assert.Equal(2 * UBound(was), UBound(gFile))
        Assert.Equal(was(1).StartPt, gFile(1).StartPt)
        Assert.Equal(was(UBound(was)).EndPt, gFile(UBound(gFile)).EndPt)
        ' One layer alone: the entities on the other layers add nothing
        Assert.True(LoadDXFLayer(F("all.dxf"), "ENGRAVE", True))
        Assert.Equal(UBound(TObjects(2).gFile), UBound(gFile))
        ' Arc and circle centres keep all their decimals, also after a G-code export with 3
        Dim c As dPoint = ToPoint(40.123456789, 10.987654321)
        gFile = {Nothing, New GeometryEntity(entType.CCWArc, ToPoint(c.X + 5, c.Y), ToPoint(c.X - 5, c.Y), c),
                 New GeometryEntity(entType.CWArc, ToPoint(c.X + 5, c.Y), ToPoint(c.X + 5, c.Y), c)}
        PosT.Decimals = 3
        SaveProjectAsGCode(F("d3.nc"))
        SaveDXFFile(F("arcs.dxf"))
        Assert.True(LoadDXFLayer(F("arcs.dxf"), "", True))
        For Each e In {gFile(UBound(gFile) - 1), gFile(UBound(gFile))}
            Assert.Equal(c.X, e.Center.X, 9) : Assert.Equal(c.Y, e.Center.Y, 9)
        Next
        Assert.Equal(c.X - 5, gFile(UBound(gFile) - 1).EndPt.X, 9)
    End Sub

    <Fact>
    Public Sub GCodeMultipleZPassesReadBack()
        MakeProject()
        With DXFLayers(1).GSettings
            .EnableZStep = True : .ZTop = 0 : .ZStep = 0.1 : .ZDepth = -0.25
        End With
        DXFLayers(0).Enable = False : TObjects(2).Text = "(O)C"
        SaveProjectAsGCode(F("oc.nc"))
        Dim t As String = IO.File.ReadAllText(F("oc.nc"))
        Assert.Contains("( [O]C )", t)   ' parentheses in the text would end the comment early
        Assert.DoesNotContain("( AB )", t)
        Dim n As Integer = Split(t, "Z-0.1 F").Length - 1   ' one plunge per chain and pass
        Assert.True(n > 0)
        Assert.Equal(n, Split(t, "Z-0.2 F").Length - 1) : Assert.Equal(n, Split(t, "Z-0.25 F").Length - 1)
        Dim g(0) As GeometryEntity
        GCodeToGeometry(g, F("oc.nc"))
        ' At each depth every cut of the text comes back on the text's own points
        For Each z In {-0.1, -0.2, -0.25}
            Dim cuts = g.Where(Function(e) e.StartPt.Z = z And e.EndPt.Z = z).ToList()
            cuts.Insert(0, Nothing)
            Assert.Equal(UBound(TObjects(2).gFile), cuts.Count - 1)
            Dim textExt = TObjects(2).Extents(), cutsExt = GetExtents(cuts.ToArray())
            Assert.Equal(textExt.mP.X, cutsExt.mP.X, 3) : Assert.Equal(textExt.pP.Y, cutsExt.pP.Y, 3)
        Next
        ' Arcs by I and J keep their centres: a 270 degree arc and a full circle
        IO.File.WriteAllText(F("arcs.nc"), "G00X10Y0" & vbCrLf & "G02X0Y10I-10J0" & vbCrLf & "G03X0Y10I0J-5" & vbCrLf)
        ReDim g(0)
        GCodeToGeometry(g, F("arcs.nc"))
        Assert.True(GetDistance(g(1).Center, ToPoint(0, 0)) < 0.000001)
        Assert.Equal(ToPoint(0, 5), g(2).Center)
        ' A text with no geometry (a project read that stopped early) is left out; the save goes on
        DXFLayers(0).Enable = True : TObjects(1).gFile = Nothing
        SaveProjectAsGCode(F("ab.nc"))
        Assert.Contains("( [O]C )", IO.File.ReadAllText(F("ab.nc")))
        ' Multiple Z passes with a Z step of 0 stop the export before it writes anything (on a
        ' thread of its own, so an export that never ends fails rather than hangs)
        DXFLayers(1).GSettings.ZStep = 0
        Dim t0 As New Threading.Thread(Sub() SaveProjectAsGCode(F("z0.nc"))) With {.IsBackground = True}
        t0.Start()
        Assert.True(t0.Join(10000))
        Assert.False(IO.File.Exists(F("z0.nc")))
        ' Two-axis output makes no Z passes and no Z moves: the layer panel greys the box there
        PosT.ThreeAxisOutput = False
        t0 = New Threading.Thread(Sub() SaveProjectAsGCode(F("z2.nc"))) With {.IsBackground = True}
        t0.Start()
        Assert.True(t0.Join(10000))
        Assert.DoesNotContain("Z", IO.File.ReadAllText(F("z2.nc")))
    End Sub

    <Fact>
    Public Sub IncrementalGCodeReadsBackLikeAbsolute()
        MakeProject()
        With DXFLayers(1).GSettings
            .EnableZStep = True : .ZTop = 0 : .ZStep = 0.1 : .ZDepth = -0.25
        End With
        SaveProjectAsGCode(F("abs.nc"))
        PosT.IncrementalOutput = True : PosT.GHeader = "G91"
        ' Also where the regional settings use a decimal comma
        Dim ci = Threading.Thread.CurrentThread.CurrentCulture
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("de-DE")
        SaveProjectAsGCode(F("inc.nc"))
        Threading.Thread.CurrentThread.CurrentCulture = ci
        Dim a(0) As GeometryEntity, b(0) As GeometryEntity
        GCodeToGeometry(a, F("abs.nc"))
        GCodeToGeometry(b, F("inc.nc"))
        ' Every move of both texts, on one and on several passes, ends where the absolute one does
        Assert.Equal(UBound(a), UBound(b))
        For i = 1 To UBound(a)
            Assert.InRange(b(i).EndPt.X - a(i).EndPt.X, -0.001, 0.001)
            Assert.InRange(b(i).EndPt.Y - a(i).EndPt.Y, -0.001, 0.001)
            Assert.InRange(b(i).EndPt.Z - a(i).EndPt.Z, -0.001, 0.001)
        Next
    End Sub

    <Fact>
    Public Sub SketchNCWriteReadAndExportSelected()
        MakeProject()
        Dim nOC As Integer = UBound(TObjects(2).gFile)
        ' Written under a locale with a decimal comma, read back with a decimal point
        Dim cc = Threading.Thread.CurrentThread.CurrentCulture
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("de-DE")
        WriteSketchNCProjectFile(F("all.snc"))
        WriteSketchNCProjectFile(F("sel.snc"), True)
        Threading.Thread.CurrentThread.CurrentCulture = cc
        ReDim gFile(0)
        ReadSketchNCProjectFile(F("all.snc"))
        Assert.Equal(UBound(TObjects(1).gFile) + nOC + 2, UBound(gFile))
        ReDim gFile(0)
        ReadSketchNCProjectFile(F("sel.snc"))
        Assert.Equal(nOC + 2, UBound(gFile))
        Assert.Equal(entType.CCWArc, gFile(nOC + 2).Type)
        Assert.Equal(10.0, gFile(nOC + 2).EndPt.Y)
    End Sub

    <Fact>
    Public Sub DXFImportSplineAndText()
        NewProject()
        IO.File.WriteAllLines(F("st.dxf"), Split(
            "0|SECTION|2|ENTITIES|0|SPLINE|8|0|70|8|71|3|72|8|73|4|10|0|20|0|10|10|20|20|10|20|20|-5|10|30|20|10|" &
            "0|TEXT|8|0|10|5|20|40|40|10|50|90|1|Hi 2|0|TEXT|8|0|10|50|20|0|40|5|1|lo|0|ENDSEC|0|EOF", "|"))
        Assert.True(LoadDXFLayer(F("st.dxf"), "", True))
        ' 25 points per control point, from the first to the last in short steps
        Assert.Equal(99, UBound(gFile))
        Assert.Equal(ToPoint(0, 0), gFile(1).StartPt)
        Assert.Equal(ToPoint(30, 10), gFile(99).EndPt)
        For i = 1 To 99
            Assert.InRange(GetDistance(gFile(i).StartPt, gFile(i).EndPt), 0.1, 1)
        Next
        ' Cubic and clamped, it is the Bezier curve of its points: (15, 6.875) at the middle
        Dim m = gFile(50)
        Assert.InRange(GetDistance(ToPoint((m.StartPt.X + m.EndPt.X) / 2, (m.StartPt.Y + m.EndPt.Y) / 2), ToPoint(15, 6.875)), 0, 0.01)
        Assert.Equal(2, UBound(TObjects))
        Assert.Equal("Hi 2", TObjects(1).Text)
        Assert.Equal(90.0, TObjects(1).Angle)
        Assert.Equal(0.0, TObjects(2).Angle)
        ' The text's own geometry, not the background's
        Dim t = TObjects(1).Extents()
        ' Top left at (5, 40), turned 90 degrees: it runs up from there, 10 wide
        Assert.InRange(t.mP.X, 4.99, 6) : Assert.InRange(t.pP.X, 14, 15.01) : Assert.InRange(t.mP.Y, 39.99, 41)
        Assert.True(t.pP.Y > 60)
        SaveProjectAsGCode(F("t.nc"))
        Assert.Contains("( Hi 2 )", IO.File.ReadAllText(F("t.nc")))
        ' An open polyline ending on a bulge, a straight one, a mirrored arc, a block of a line and
        ' an arc scaled by 2 in X and turned 90 degrees, then by -1 in X, a degree 2 spline and an
        ' elliptical arc across angle 0
        IO.File.WriteAllLines(F("e.dxf"), Split("0|SECTION|2|BLOCKS|0|BLOCK|8|0|2|B|0|LINE|8|0|10|0|20|0|11|10|21|0|" &
            "0|ARC|8|0|10|0|20|0|40|10|50|0|51|90|0|ENDBLK|0|ENDSEC|0|SECTION|2|ENTITIES|" &
            "0|LWPOLYLINE|8|0|10|0|20|5|10|10|20|5|42|1|0|LWPOLYLINE|8|0|10|0|20|10|10|10|20|10|" &
            "0|ARC|8|0|10|50|20|0|40|10|50|0|51|90|230|-1|0|INSERT|8|0|2|B|41|2|50|90|0|INSERT|8|0|2|B|41|-1|" &
            "0|SPLINE|8|0|71|2|73|3|10|0|20|0|10|10|20|20|10|20|20|0|" &
            "0|ELLIPSE|8|0|10|0|20|-50|11|10|21|0|40|0.5|41|4.712389|42|1.570796|0|ENDSEC|0|EOF", "|"))
        Assert.True(LoadDXFLayer(F("e.dxf"), "", True, True))
        Assert.True(LoadDXFLayer(F("e.dxf"), ""))
        Assert.Equal(entType.Feed, gFile(2).Type)
        Assert.Equal(-50.0, gFile(3).Center.X) : Assert.Equal(entType.CWArc, gFile(3).Type)
        Assert.Equal(20.0, gFile(4).EndPt.Y, 9) : Assert.Equal(entType.CWArc, gFile(7).Type)
        Assert.InRange(GetDistance(gFile(7 + 37).EndPt, ToPoint(10, 10)), 0, 0.01)
        Assert.Contains(gFile, Function(e) GetDistance(e.EndPt, ToPoint(10, -50)) < 0.001)
    End Sub

    <Fact>
    Public Sub BackgroundFlipShiftScale()
        NewProject()
        gFile = {Nothing, New GeometryEntity(entType.CCWArc, ToPoint(25.4, 0), ToPoint(0, 25.4), ToPoint(0, 0))}
        ' The mirror lines and factors of the Background menu's commands
        MirrorGeometry(gFile, New GeometryEntity(entType.Feed, ToPoint(0, 0), ToPoint(0, 100), Nothing))
        Assert.Equal(-25.4, gFile(1).StartPt.X, 9) : Assert.Equal(0.0, gFile(1).StartPt.Y, 9)
        Assert.Equal(entType.CWArc, gFile(1).Type)
        MirrorGeometry(gFile, New GeometryEntity(entType.Feed, ToPoint(0, 0), ToPoint(100, 0), Nothing))
        Assert.Equal(0.0, gFile(1).EndPt.X, 9) : Assert.Equal(-25.4, gFile(1).EndPt.Y, 9)
        Assert.Equal(entType.CCWArc, gFile(1).Type)
        ShiftGeometry(gFile, ToPoint(25.4, 25.4))
        ScaleGeometry(gFile, ZeroPt, 1 / 25.4, 1 / 25.4)
        Assert.Equal(0.0, gFile(1).StartPt.X, 9) : Assert.Equal(1.0, gFile(1).StartPt.Y, 9)
        Assert.Equal(1.0, gFile(1).Center.X, 9) : Assert.Equal(0.0, gFile(1).EndPt.Y, 9)
        ScaleGeometry(gFile, ZeroPt, 25.4, 25.4)
        Assert.Equal(25.4, gFile(1).Center.X, 9)
        ' Points are scaled with the rest
        gFile = {Nothing, New GeometryEntity(entType.Point, ToPoint(25.4, 50.8))}
        ScaleGeometry(gFile, ZeroPt, 1 / 25.4, 1 / 25.4)
        Assert.Equal(1, UBound(gFile))
        Assert.Equal(1.0, gFile(1).StartPt.X, 9) : Assert.Equal(2.0, gFile(1).StartPt.Y, 9)
    End Sub

End Class
