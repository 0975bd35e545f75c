' Writes the geometry of enabled text objects to a G-code file, wrapped in a block-numbered header
' and footer. SaveProjectAsGCode validates each layer, then walks layer indices in order and hands
' each object's entity array to GeometryToGCode for a single pass at final depth, or to
' GeometryToGCodeZStep when step-down and three-axis output are both on. GeometryToGCodeZStep
' splits the array into continuous chains and has GeometryToGCodeMultipleZStep cut each chain at
' every depth. Module state links the calls: GLayer must be set before each conversion,
' BlockNumber is the running N counter advanced by BlockNum and AddBlockNum, and ToolPos carries
' the tool position between chains for incremental output. The remaining functions reformat G-code
' text by removing or adding spaces and stripping parenthesised comments.
Option Explicit On
Imports System.IO

Module modGeometryToGCode
    ''' <summary>
    ''' Post-processor settings read by every output routine. GetDefaultSettings fills it with the
    ''' default values.
    ''' </summary>
    Public PosT As POST_SETTINGS
    ''' <summary>
    ''' Subtracted from the X and Y of each entity's start, end and centre before output, so
    ''' coordinates are relative to work zero. A zero component leaves that axis as it is, and Z is
    ''' never shifted.
    ''' </summary>
    Public WorkZeroPt As dPoint
    ''' <summary>
    ''' Settings of the layer being converted. SaveProjectAsGCode assigns it before each object, and
    ''' the conversion functions read their Z heights and rates from it.
    ''' </summary>
    Public GLayer As LayerData
    Public defLayer As LayerData
    ''' <summary>
    ''' Last block number issued. BlockNum and AddBlockNum add NumBlockInc before using it, so an
    ''' export seeds it one increment below NumFirstBlock.
    ''' </summary>
    Public BlockNumber As Integer
    Private dProgressVal As Single = 0
    ' The tool position incremental output has told the machine, carried from one chain and text
    ' object to the next. Each export starts it at 0,0,0.
    Private ToolPos As dPoint

    ''' <summary>
    ''' Writes the whole export to fPath, or returns at once if the path is empty. With
    ''' bSelectedOnly, only selected objects are written.
    ''' </summary>
    Public Sub SaveProjectAsGCode(fPath As String, Optional bSelectedOnly As Boolean = False)
        If fPath = "" Then Exit Sub
        ' Every layer with text to export must pass ValidateGCodeSettings, or no file is written.
        For i As Integer = 1 To UBound(TObjects)
            If DXFLayers(TObjects(i).Layer).Enable And (bSelectedOnly = False Or TObjects(i).Selected) Then
                If Not ValidateGCodeSettings(TObjects(i).Layer) Then Exit Sub
            End If
        Next
        ' The progress window and its updates appear only when QuietConvert is off. The conversion
        ' itself runs the same either way.
        If QuietConvert = False Then
            frmProgress.Message = "Saving ... %"
            frmProgress.Show()
        End If
        dProgressVal = 0
        CancelOperation = False
        Dim u As Integer, sComment As String, Layer As Integer = 0, lNum As Integer, fnum As Integer = FreeFile(), sCode As String
        ' Progress is refreshed at most every 100 ms, which keeps the cost of DoEvents small on
        ' large projects.
        Dim dRate = 100.0!
        Dim sw = New Stopwatch
        sw.Start()
        FileOpen(fnum, fPath, OpenMode.Output)
        ' Example: with NumFirstBlock 1 and NumBlockInc 1 the counter starts at 0, so the first
        ' numbered line is N1.
        BlockNumber = PosT.NumFirstBlock - PosT.NumBlockInc
        ToolPos = Nothing
        ' Header text uses ^M as a line break. NumberBlocks splits it and numbers each line before
        ' it is written.
        PrintLine(fnum, NumberBlocks(PosT.GHeader))
        ' Objects are scanned once for each layer index from 0 to UBound(DXFLayers). The output is
        ' therefore grouped by ascending layer number, while objects keep their array order within
        ' a layer.
        Do
            For u = 1 To UBound(TObjects)
                ' Cancelling leaves only this inner loop. The outer loop still steps through the
                ' remaining layers, each of which exits at once, and the footer is still written
                ' before the file is closed.
                If CancelOperation = True Then Exit For
                If sw.ElapsedMilliseconds > dRate Then
                    ' Percent within the current layer pass. Example: object 25 of 100 shows 25,
                    ' and the count restarts for each layer.
                    dProgressVal = Fix((u / UBound(TObjects)) * 100)
                    If QuietConvert = False Then
                        frmProgress.Value = dProgressVal
                        ' DoEvents lets the progress window process events, including whatever
                        ' sets CancelOperation, while the export runs.
                        Application.DoEvents()
                    End If
                    sw.Restart()
                End If
                If (TObjects(u).Layer = Layer And (bSelectedOnly = False Or TObjects(u).Selected = True)) Then
                    lNum = TObjects(u).Layer
                    If DXFLayers(lNum).Enable = True Then
                        GLayer = DXFLayers(lNum).GSettings
                        ' Line breaks become ^M and parentheses square brackets, so the text stays
                        ' inside one comment line. It is cut to 100 characters, and the star rows
                        ' match its length.
                        sComment = Replace(Replace(Replace(TObjects(u).Text, vbCrLf, "^M"), "(", "["), ")", "]")
                        If sComment.Length > 100 Then sComment = sComment.Substring(0, 100)
                        ' Print adds no line break, so the block number and the comment that
                        ' follows share one line. Comment lines take numbers only when NumComments
                        ' is set.
                        If PosT.NumComments = True Then Print(fnum, BlockNum)
                        PrintLine(fnum, "( " & StrDup(sComment.Length, "*") & " )")
                        If PosT.NumComments = True Then Print(fnum, BlockNum)
                        PrintLine(fnum, "( " & sComment & " )")
                        If PosT.NumComments = True Then Print(fnum, BlockNum)
                        PrintLine(fnum, "( " & StrDup(sComment.Length, "*") & " )")
                        ' Step-down passes are used only in three-axis output. In two-axis mode,
                        ' or with step-down off, the object is cut once.
                        If GLayer.EnableZStep = True And PosT.ThreeAxisOutput = True Then
                            sCode = GeometryToGCodeZStep(TObjects(u).gFile)
                        Else
                            sCode = GeometryToGCode(TObjects(u).gFile)
                        End If
                        If PosT.AddSpaces = True Then sCode = AddSpaces(sCode)
                        ' Print is used because the converted text already ends with the line
                        ' break written by PrintLine into the temporary file.
                        Print(fnum, sCode)
                    End If
                End If
            Next u
            Layer = Layer + 1
            If Layer > UBound(DXFLayers) Then Exit Do
        Loop
        PrintLine(fnum, NumberBlocks(PosT.GFooter))
        FileClose(fnum)
        If FormLoaded(frmProgress) = True Then frmProgress.Close()
    End Sub

    ''' <summary>
    ''' Converts one entity array, indexed from 1, into G-code lines in a single pass at
    ''' GLayer.ZDepth. It starts from ToolPos and stores the final tool position back into it, so
    ''' the next object's incremental moves continue from there.
    ''' </summary>
    Public Function GeometryToGCode(iFile() As GeometryEntity) As String
        Dim i As Integer, FeedRate As Single, LastEndPt As dPoint, ArcPt As dPoint, EndString As String, PtString As String
        Dim aStr1 As String, ToolPt As dPoint, DecimalPathX As String, DecimalPathY As String, e As GeometryEntity
        Dim dRate = 100.0
        Dim sw = New Stopwatch
        sw.Start()
        On Error GoTo lError
        ' Holds the last motion code written (0 rapid, 1 to 3 feed and arcs). A G word is written
        ' only when the code changes, because the code stays in effect on the machine.
        Dim CurrentGCode As Single = 0
        ' The sentinel LastEndPt is far from any real geometry, so the first entity always gets
        ' a positioning move.
        LastEndPt.X = -999999
        LastEndPt.Y = -999999
        LastEndPt.Z = -999999
        ToolPt = ToolPos
        DecimalPathY = ""
        DecimalPathX = ""
        ' Example: Decimals 4 gives "#####0.0###", which prints at least one and at most four
        ' decimals. Decimals of 1 or less gives exactly one decimal.
        vF = "#####0.0"
        If PosT.Decimals > 1 Then
            vF = vF & StrDup(PosT.Decimals - 1, "#")
        End If
        ' The output is built in a temporary file, returned as one string, and the file deleted.
        Dim fPath As String = Path.GetTempFileName
        Dim fnum As Integer = FreeFile()
        FileOpen(fnum, fPath, OpenMode.Output)
        For i = 1 To UBound(iFile)
            If sw.ElapsedMilliseconds > dRate Then
                If QuietConvert = False Then
                    frmProgress.Value = Fix((i / UBound(iFile)) * 100)
                End If
                sw.Restart()
            End If
            e = iFile(i)
            If WorkZeroPt.X <> 0 Then
                e.StartPt.X = e.StartPt.X - WorkZeroPt.X
                e.EndPt.X = e.EndPt.X - WorkZeroPt.X
                e.Center.X = e.Center.X - WorkZeroPt.X
            End If
            If WorkZeroPt.Y <> 0 Then
                e.StartPt.Y = e.StartPt.Y - WorkZeroPt.Y
                e.EndPt.Y = e.EndPt.Y - WorkZeroPt.Y
                e.Center.Y = e.Center.Y - WorkZeroPt.Y
            End If
            PtString = ""
            ' An empty string always receives a block number, so each entity's output starts on a
            ' numbered line.
            AddBlockNum(PtString)
            ' A positioning move is needed only when this entity does not start within 0.0001 of
            ' where the last one ended. Contiguous entities flow on without lifting the tool.
            If GetDistance(LastEndPt, e.StartPt) > 0.0001 Then
                ' Three-axis positioning retracts to ZRetract, rapids to the start, optionally
                ' drops to ZApproach, then feeds down to ZDepth at the plunge rate.
                If PosT.ThreeAxisOutput = True Then
                    If PosT.IncrementalOutput = True Then
                        ' In incremental mode each delta is taken from the formatted text, and
                        ' that rounded value is added to ToolPt. Rounding error is then absorbed
                        ' by the next delta instead of building up over many moves.
                        aStr1 = RegionalFormat(GLayer.ZRetract - ToolPt.Z, vF)
                        PtString = PtString & "G00Z" & aStr1 & vbCrLf
                        ToolPt.Z = ToolPt.Z + Val(aStr1)
                        DecimalPathX = RegionalFormat(e.StartPt.X - ToolPt.X, vF)
                        DecimalPathY = RegionalFormat(e.StartPt.Y - ToolPt.Y, vF)
                        AddBlockNum(PtString)
                        PtString = PtString & "X" & DecimalPathX & "Y" & DecimalPathY & vbCrLf
                        ToolPt.X = ToolPt.X + Val(DecimalPathX)
                        ToolPt.Y = ToolPt.Y + Val(DecimalPathY)
                        ' The approach move is written only when ZApproach lies strictly between
                        ' ZDepth and ZRetract. Otherwise the tool feeds straight from the retract
                        ' height.
                        If GLayer.ZApproach < GLayer.ZRetract And GLayer.ZApproach > GLayer.ZDepth Then
                            aStr1 = RegionalFormat(GLayer.ZApproach - ToolPt.Z, vF)
                            AddBlockNum(PtString)
                            PtString = PtString & "Z" & aStr1 & vbCrLf
                            ToolPt.Z = ToolPt.Z + Val(aStr1)
                        End If
                        aStr1 = RegionalFormat(GLayer.ZDepth - ToolPt.Z, vF)
                        AddBlockNum(PtString)
                        PtString = PtString & "G01Z" & aStr1
                        ToolPt.Z = ToolPt.Z + Val(aStr1)
                    Else
                        ' In absolute mode the heights are written as given, and ToolPt is not
                        ' updated because absolute words do not depend on it.
                        PtString = PtString & "G00Z" & RegionalFormat(GLayer.ZRetract, vF) & vbCrLf
                        AddBlockNum(PtString)
                        PtString = PtString & "X" & RegionalFormat(e.StartPt.X, vF)
                        PtString = PtString & "Y" & RegionalFormat(e.StartPt.Y, vF) & vbCrLf
                        If GLayer.ZApproach < GLayer.ZRetract And GLayer.ZApproach > GLayer.ZDepth Then
                            AddBlockNum(PtString)
                            PtString = PtString & "Z" & RegionalFormat(GLayer.ZApproach, vF) & vbCrLf
                        End If
                        AddBlockNum(PtString)
                        PtString = PtString & "G01Z" & RegionalFormat(GLayer.ZDepth, vF)
                    End If
                    ' The plunge sets F to PlungeR. The first cutting move then finds FeedRate
                    ' different from FeedR and writes the cutting feed.
                    FeedRate = GLayer.PlungeR
                    PtString = PtString & "F" & RegionalFormat(FeedRate, vF) & vbCrLf
                    AddBlockNum(PtString)
                    ' The plunge is a G01 move, so the next linear entity need not repeat G01.
                    CurrentGCode = 1
                Else
                    ' Two-axis output has no Z moves. The user's CutEndCode and CutStartCode
                    ' surround the rapid move, with ^M turned into line breaks, and the mode
                    ' resets to 0 so the next cut writes its G word.
                    PtString = PtString & Replace(PosT.CutEndCode, "^M", vbCrLf)
                    If PosT.IncrementalOutput = True Then
                        DecimalPathX = RegionalFormat(e.StartPt.X - ToolPt.X, vF)
                        DecimalPathY = RegionalFormat(e.StartPt.Y - ToolPt.Y, vF)
                        PtString = PtString & "G00X" & DecimalPathX & "Y" & DecimalPathY & vbCrLf
                        ToolPt.X = ToolPt.X + Val(DecimalPathX)
                        ToolPt.Y = ToolPt.Y + Val(DecimalPathY)
                    Else
                        PtString = PtString & "G00X" & RegionalFormat(e.StartPt.X, vF)
                        PtString = PtString & "Y" & RegionalFormat(e.StartPt.Y, vF) & vbCrLf
                    End If
                    PtString = PtString & Replace(PosT.CutStartCode, "^M", vbCrLf)
                    AddBlockNum(PtString)
                    CurrentGCode = 0
                End If
            End If
            ' Rapid-type entities are cut with G01 as well. Only positioning moves produced above
            ' use G00.
            If e.Type = entType.Rapid Or e.Type = entType.Feed Then
                If CurrentGCode <> 1 Then PtString = PtString & "G01"
                CurrentGCode = 1
            ElseIf e.Type = entType.CWArc Then
                If CurrentGCode <> 2 Then PtString = PtString & "G02"
                CurrentGCode = 2
            ElseIf e.Type = entType.CCWArc Then
                If CurrentGCode <> 3 Then PtString = PtString & "G03"
                CurrentGCode = 3
            ElseIf e.Type = entType.Point Then
                If CurrentGCode <> 1 Then PtString = PtString & "G01"
                CurrentGCode = 1
            End If
            ' An arc whose start equals its end is a full circle, which one R word cannot
            ' describe. It is split into a first half ending at the diametrically opposite point,
            ' while the general code below writes the second half back to the start.
            If (e.Type = entType.CWArc Or e.Type = entType.CCWArc) And PosT.CenterAsR = True Then
                If GetDistance(e.StartPt, e.EndPt) = 0 Then
                    ' The opposite point lies at the start angle plus PI on the same circle.
                    ArcPt = GetPointOnCircle(e, GetAngle(e.Center, e.StartPt) + PI)
                    If PosT.IncrementalOutput = True Then
                        DecimalPathX = RegionalFormat(ArcPt.X - ToolPt.X, vF)
                        DecimalPathY = RegionalFormat(ArcPt.Y - ToolPt.Y, vF)
                        PtString = PtString & "X" & DecimalPathX & "Y" & DecimalPathY
                        ToolPt.X = ToolPt.X + Val(DecimalPathX)
                        ToolPt.Y = ToolPt.Y + Val(DecimalPathY)
                    Else
                        PtString = PtString & "X" & RegionalFormat(ArcPt.X, vF)
                        PtString = PtString & "Y" & RegionalFormat(ArcPt.Y, vF)
                    End If
                    ' A negative R selects the arc longer than a half circle, so it is written
                    ' when the sweep exceeds PI.
                    If GetSweepAngle(e) > PI Then
                        PtString = PtString & "R-"
                    Else
                        PtString = PtString & "R"
                    End If
                    PtString = PtString & RegionalFormat(GetDistance(e.Center, e.StartPt), vF)
                    If FeedRate <> GLayer.FeedR Then
                        FeedRate = GLayer.FeedR
                        PtString = PtString & "F" & RegionalFormat(FeedRate, vF)
                    End If
                    PtString = PtString & vbCrLf
                    AddBlockNum(PtString)
                End If
            End If
            ' Point entities produce only the positioning and plunge, with no XY move, and LastEndPt
            ' is left unchanged.
            If e.Type = entType.Point Then
            Else
                ' Incremental output writes the end point as a delta from the tracked tool
                ' position, while absolute output writes it as is.
                If PosT.IncrementalOutput = True Then
                    DecimalPathX = RegionalFormat(e.EndPt.X - ToolPt.X, vF)
                    DecimalPathY = RegionalFormat(e.EndPt.Y - ToolPt.Y, vF)
                    PtString = PtString & "X" & DecimalPathX & "Y" & DecimalPathY
                    ToolPt.X = ToolPt.X + Val(DecimalPathX)
                    ToolPt.Y = ToolPt.Y + Val(DecimalPathY)
                Else
                    PtString = PtString & "X" & RegionalFormat(e.EndPt.X, vF)
                    PtString = PtString & "Y" & RegionalFormat(e.EndPt.Y, vF)
                End If
                If e.Type = entType.CWArc Or e.Type = entType.CCWArc Then
                    If PosT.CenterAsR = True Then
                        If GetSweepAngle(e) > PI Then
                            PtString = PtString & "R-"
                        Else
                            PtString = PtString & "R"
                        End If
                        PtString = PtString & RegionalFormat(GetDistance(e.Center, e.StartPt), vF)
                    Else
                        ' Example for relative centres: start (10,0) with centre (0,0) gives I-10
                        ' J0. With CenterAbsolute the centre is written as it stands, after the
                        ' work-zero shift.
                        If PosT.CenterAbsolute = True Then
                            DecimalPathX = RegionalFormat(e.Center.X, vF)
                            DecimalPathY = RegionalFormat(e.Center.Y, vF)
                            PtString = PtString & "I" & DecimalPathX & "J" & DecimalPathY
                        Else
                            DecimalPathX = RegionalFormat(e.Center.X - e.StartPt.X, vF)
                            DecimalPathY = RegionalFormat(e.Center.Y - e.StartPt.Y, vF)
                            PtString = PtString & "I" & DecimalPathX & "J" & DecimalPathY
                        End If
                    End If
                End If
                ' F is written only when it changes, so after the plunge it appears once on the
                ' first cut and then stays in effect.
                If FeedRate <> GLayer.FeedR Then
                    FeedRate = GLayer.FeedR
                    PtString = PtString & "F" & RegionalFormat(FeedRate, vF)
                End If
                ' Only a moving entity updates LastEndPt, and the gap check at the top of the loop
                ' compares the next start with it.
                LastEndPt = e.EndPt
            End If
            PrintLine(fnum, PtString)
            PtString = ""
        Next i
        ' Two-axis output ends with no retract. Any lifting is left to CutEndCode at the next
        ' positioning move.
        If PosT.ThreeAxisOutput = True Then
            If PosT.IncrementalOutput = True Then
                aStr1 = RegionalFormat(GLayer.ZRetract - ToolPt.Z, vF)
                PrintLine(fnum, BlockNum() & "G00Z" & aStr1)
                ToolPt.Z = ToolPt.Z + Val(aStr1)
            Else
                PrintLine(fnum, BlockNum() & "G00Z" & RegionalFormat(GLayer.ZRetract, vF))
            End If
        End If
        ' Storing the position lets the next object's incremental deltas start from where this one
        ' left the tool.
        ToolPos = ToolPt
        FileClose(fnum)
        EndString = File.ReadAllText(fPath)
        File.Delete(fPath)
        Return EndString
' On error the function closes and deletes its own file, leaving the caller's open, and returns
' Nothing.
lError:
        If QuietConvert = False Then
            MsgM = "Error in GeometryToGCode!" & vbCrLf
            MsgM = MsgM & Err.Description
            MsgR = MsgBox(MsgM, MsgBoxStyle.Exclamation, "StickFont")
        End If
        If fnum > 0 Then FileClose(fnum) : File.Delete(fPath)
    End Function

    ''' <summary>
    ''' Splits the entity array into chains whose entities meet within 0.0001 and cuts each chain
    ''' fully at all depths before starting the next. Example: if entities 1 to 3 connect and 4
    ''' stands apart, the chains are [1,2,3] and [4]. The outputs are joined in order.
    ''' </summary>
    Public Function GeometryToGCodeZStep(iFile() As GeometryEntity) As String
        Dim i As Integer, Sn As Integer
        Dim vFile() As GeometryEntity
        Dim fPath As String = Path.GetTempFileName
        Dim fnum As Integer = FreeFile()
        FileOpen(fnum, fPath, OpenMode.Output)
        ' Index 0 stays unused so that each chain is indexed from 1, as
        ' GeometryToGCodeMultipleZStep expects.
        ReDim vFile(0)
        ' A single-entity array is already one chain, so it is passed on whole and the temporary
        ' file is discarded.
        If UBound(iFile) = 1 Then
            Dim s As String = GeometryToGCodeMultipleZStep(iFile)
            FileClose(fnum)
            File.Delete(fPath)
            Return s
        End If
        For i = 1 To UBound(iFile)
            Sn = Sn + 1
            ReDim Preserve vFile(Sn)
            vFile(Sn) = iFile(i)
            If i < UBound(iFile) Then
                ' A gap before the next entity closes the current chain. Its output is written and
                ' a new chain begins with the next entity.
                If GetDistance(iFile(i).EndPt, iFile(i + 1).StartPt) > 0.0001 Then
                    Print(fnum, GeometryToGCodeMultipleZStep(vFile))
                    Sn = 0 : ReDim vFile(0)
                End If
            End If
        Next i
        ' The last chain never meets a following gap, so it is flushed here.
        If UBound(vFile) > 0 Then
            Print(fnum, GeometryToGCodeMultipleZStep(vFile))
        End If
        FileClose(fnum)
        GeometryToGCodeZStep = File.ReadAllText(fPath)
        File.Delete(fPath)
    End Function

    ''' <summary>
    ''' Cuts one continuous chain at every depth before the caller moves on. PassLayer is a copy of the
    ''' layer settings whose ZDepth holds the current pass depth, so GLayer.ZDepth stays the final
    ''' depth.
    ''' </summary>
    Public Function GeometryToGCodeMultipleZStep(pFile() As GeometryEntity) As String
        On Error GoTo lError
        ' ToolPt here is the tool position the machine has been told, starting where the chain
        ' before left it (ToolPos). Incremental deltas are measured from it.
        Dim i As Integer, ToolPt As dPoint, FeedRate As Single
        Dim PassLayer As LayerData, e As GeometryEntity, c As dPoint, LastEndPt As dPoint, CurrentGCode As Single = 0
        ToolPt = ToolPos
        Dim DecimalPathX As String, DecimalPathY As String, workString As String
        Dim EndString As String = "", tString As String = ""
        vF = "#####0.0"
        If PosT.Decimals > 1 Then
            vF = vF & StrDup(PosT.Decimals - 1, "#")
        End If
        Dim fPath As String = Path.GetTempFileName
        Dim fnum As Integer = FreeFile()
        FileOpen(fnum, fPath, OpenMode.Output)
        PassLayer = GLayer
        ' Example: ZTop 0, ZStep 0.5 and ZDepth -1.2 give passes at -0.5, -1.0 and then -1.2,
        ' because a step below ZDepth is clamped to it.
        PassLayer.ZDepth = GLayer.ZTop - GLayer.ZStep
        If PassLayer.ZDepth < GLayer.ZDepth Then PassLayer.ZDepth = GLayer.ZDepth
        ' The far-off sentinel forces a retract and positioning move before the first entity of
        ' the first pass.
        LastEndPt.X = -999999
        LastEndPt.Y = -999999
        LastEndPt.Z = -999999
        Do
            For i = 1 To UBound(pFile)
                e = pFile(i)
                If WorkZeroPt.X <> 0 Then
                    e.StartPt.X = e.StartPt.X - WorkZeroPt.X
                    e.EndPt.X = e.EndPt.X - WorkZeroPt.X
                    e.Center.X = e.Center.X - WorkZeroPt.X
                End If
                If WorkZeroPt.Y <> 0 Then
                    e.StartPt.Y = e.StartPt.Y - WorkZeroPt.Y
                    e.EndPt.Y = e.EndPt.Y - WorkZeroPt.Y
                    e.Center.Y = e.Center.Y - WorkZeroPt.Y
                End If
                tString = ""
                AddBlockNum(tString)
                ' LastEndPt carries the last end point across passes. For a closed chain the last end
                ' meets the first start, so the next pass neither retracts nor repositions; the
                ' tool just feeds down at the check below.
                If GetDistance(LastEndPt, e.StartPt) > 0.0001 Then
                    If PosT.IncrementalOutput = True Then
                        workString = RegionalFormat(PassLayer.ZRetract - ToolPt.Z, vF)
                        tString = tString & "G00Z" & workString & vbCrLf
                        ToolPt.Z = ToolPt.Z + Val(workString)
                        ' After a rapid the G01 mode no longer holds, so resetting the code makes
                        ' the plunge write G01 again.
                        CurrentGCode = 0
                        DecimalPathX = RegionalFormat(e.StartPt.X - ToolPt.X, vF)
                        DecimalPathY = RegionalFormat(e.StartPt.Y - ToolPt.Y, vF)
                        AddBlockNum(tString)
                        tString = tString & "X" & DecimalPathX & "Y" & DecimalPathY & vbCrLf
                        ToolPt.X = ToolPt.X + Val(DecimalPathX)
                        ToolPt.Y = ToolPt.Y + Val(DecimalPathY)
                        If PassLayer.ZApproach < PassLayer.ZRetract And PassLayer.ZApproach > PassLayer.ZDepth Then
                            workString = RegionalFormat(PassLayer.ZApproach - ToolPt.Z, vF)
                            AddBlockNum(tString)
                            tString = tString & "Z" & workString & vbCrLf
                            ToolPt.Z = ToolPt.Z + Val(workString)
                        End If
                    Else
                        tString = tString & "G00Z" & RegionalFormat(PassLayer.ZRetract, vF) & vbCrLf
                        ' ToolPt.Z is tracked in absolute mode too, because the plunge check below
                        ' compares it with the pass depth.
                        ToolPt.Z = PassLayer.ZRetract
                        CurrentGCode = 0 : AddBlockNum(tString)
                        tString = tString & "X" & RegionalFormat(e.StartPt.X, vF)
                        tString = tString & "Y" & RegionalFormat(e.StartPt.Y, vF) & vbCrLf
                        If PassLayer.ZApproach < PassLayer.ZRetract And PassLayer.ZApproach > PassLayer.ZDepth Then
                            AddBlockNum(tString)
                            tString = tString & "Z" & RegionalFormat(PassLayer.ZApproach, vF) & vbCrLf
                            ToolPt.Z = PassLayer.ZApproach
                        End If
                    End If
                End If
                ' Example: on a closed chain's second pass ToolPt.Z is still -0.5 while the pass
                ' depth is -1.0, so the tool feeds down 0.5 at PlungeR without retracting. Within
                ' one pass the height already matches, so no plunge is repeated.
                If Math.Abs(ToolPt.Z - PassLayer.ZDepth) > 0.001 Then
                    If PosT.IncrementalOutput = True Then
                        workString = RegionalFormat(PassLayer.ZDepth - ToolPt.Z, vF)
                        AddBlockNum(tString)
                        If CurrentGCode <> 1 Then tString = tString & "G01" : CurrentGCode = 1
                        tString = tString & "Z" & workString
                        ToolPt.Z = ToolPt.Z + Val(workString)
                        ' The plunge sets F to PlungeR. The next cutting move then sees FeedRate
                        ' differ from FeedR and restores the cutting feed.
                        FeedRate = PassLayer.PlungeR
                        tString = tString & "F" & RegionalFormat(FeedRate, vF) & vbCrLf
                        AddBlockNum(tString)
                    Else
                        AddBlockNum(tString)
                        If CurrentGCode <> 1 Then tString = tString & "G01" : CurrentGCode = 1
                        tString = tString & "Z" & RegionalFormat(PassLayer.ZDepth, vF)
                        ToolPt.Z = PassLayer.ZDepth
                        FeedRate = PassLayer.PlungeR
                        tString = tString & "F" & RegionalFormat(FeedRate, vF) & vbCrLf
                        AddBlockNum(tString)
                    End If
                End If
                If e.Type = entType.Rapid Or e.Type = entType.Feed Then
                    If CurrentGCode <> 1 Then tString = tString & "G01"
                    CurrentGCode = 1
                ElseIf e.Type = entType.CWArc Then
                    If CurrentGCode <> 2 Then tString = tString & "G02"
                    CurrentGCode = 2
                ElseIf e.Type = entType.CCWArc Then
                    If CurrentGCode <> 3 Then tString = tString & "G03"
                    CurrentGCode = 3
                End If
                ' Any type above Feed takes the arc branches here, Point included.
                If (e.Type > entType.Feed) And PosT.CenterAsR = True Then
                    If GetDistance(e.StartPt, e.EndPt) = 0 Then
                        c = GetPointOnCircle(e, GetAngle(e.Center, e.StartPt) + PI)
                        If PosT.IncrementalOutput = True Then
                            DecimalPathX = RegionalFormat(c.X - ToolPt.X, vF)
                            DecimalPathY = RegionalFormat(c.Y - ToolPt.Y, vF)
                            tString = tString & "X" & DecimalPathX & "Y" & DecimalPathY
                            ToolPt.X = ToolPt.X + Val(DecimalPathX)
                            ToolPt.Y = ToolPt.Y + Val(DecimalPathY)
                        Else
                            tString = tString & "X" & RegionalFormat(c.X, vF)
                            tString = tString & "Y" & RegionalFormat(c.Y, vF)
                        End If
                        If GetSweepAngle(e) > PI Then
                            tString = tString & "R-" & RegionalFormat(GetDistance(e.Center, e.StartPt), vF)
                        Else
                            tString = tString & "R" & RegionalFormat(GetDistance(e.Center, e.StartPt), vF)
                        End If
                        ' PassLayer is a copy of GLayer that differs only in ZDepth, so either
                        ' FeedR gives the same rate.
                        If FeedRate <> GLayer.FeedR Then
                            FeedRate = GLayer.FeedR
                            tString = tString & "F" & RegionalFormat(FeedRate, vF)
                        End If
                        tString = tString & vbCrLf
                        AddBlockNum(tString)
                    End If
                End If
                If PosT.IncrementalOutput = True Then
                    DecimalPathX = RegionalFormat(e.EndPt.X - ToolPt.X, vF)
                    DecimalPathY = RegionalFormat(e.EndPt.Y - ToolPt.Y, vF)
                    tString = tString & "X" & DecimalPathX & "Y" & DecimalPathY
                    ToolPt.X = ToolPt.X + Val(DecimalPathX)
                    ToolPt.Y = ToolPt.Y + Val(DecimalPathY)
                Else
                    tString = tString & "X" & RegionalFormat(e.EndPt.X, vF)
                    tString = tString & "Y" & RegionalFormat(e.EndPt.Y, vF)
                End If
                If e.Type > entType.Feed Then
                    If PosT.CenterAsR = True Then
                        If GetSweepAngle(e) > PI Then
                            tString = tString & "R-" & RegionalFormat(GetDistance(e.Center, e.StartPt), vF)
                        Else
                            tString = tString & "R" & RegionalFormat(GetDistance(e.Center, e.StartPt), vF)
                        End If
                    Else
                        If PosT.CenterAbsolute = True Then
                            DecimalPathX = RegionalFormat(e.Center.X, vF)
                            DecimalPathY = RegionalFormat(e.Center.Y, vF)
                            tString = tString & "I" & DecimalPathX & "J" & DecimalPathY
                        Else
                            DecimalPathX = RegionalFormat(e.Center.X - e.StartPt.X, vF)
                            DecimalPathY = RegionalFormat(e.Center.Y - e.StartPt.Y, vF)
                            tString = tString & "I" & DecimalPathX & "J" & DecimalPathY
                        End If
                    End If
                End If
                If FeedRate <> PassLayer.FeedR Then
                    FeedRate = PassLayer.FeedR
                    tString = tString & "F" & RegionalFormat(FeedRate, vF)
                End If
                ' Setting LastEndPt for every entity, across passes as well, is what lets a closed
                ' chain continue into the next pass without repositioning.
                LastEndPt = e.EndPt
                PrintLine(fnum, tString)
                tString = ""
            Next i
            ' The loop ends only after a pass at the final depth. It relies on ZStep being above
            ' zero, which SaveProjectAsGCode has ValidateGCodeSettings check for three-axis
            ' output; with a zero step the pass depth never reaches ZDepth.
            If PassLayer.ZDepth <= GLayer.ZDepth Then Exit Do
            ' Each pass steps down by ZStep from the previous pass, clamped so it never goes below
            ' the final depth.
            PassLayer.ZDepth = PassLayer.ZDepth - GLayer.ZStep
            If PassLayer.ZDepth < GLayer.ZDepth Then PassLayer.ZDepth = GLayer.ZDepth
        Loop
        ' Unlike GeometryToGCode, the closing retract does not test ThreeAxisOutput.
        ' SaveProjectAsGCode reaches this code only with three-axis output on.
        If PosT.IncrementalOutput = True Then
            workString = RegionalFormat(PassLayer.ZRetract - ToolPt.Z, vF)
            PrintLine(fnum, BlockNum() & "G00Z" & workString)
            ToolPt.Z = ToolPt.Z + Val(workString)
        Else
            PrintLine(fnum, BlockNum() & "G00Z" & RegionalFormat(PassLayer.ZRetract, vF))
        End If
        ' The retracted position is passed on, so the next chain's first incremental retract comes
        ' out as zero.
        ToolPos = ToolPt
        FileClose(fnum)
        EndString = File.ReadAllText(fPath)
        File.Delete(fPath)
        Return EndString
lError:
        If QuietConvert = False Then
            MsgM = "Error in GeometryToGCodeMultipleZStep!" & vbCrLf
            MsgM = MsgM & Err.Description
            MsgR = MsgBox(MsgM, MsgBoxStyle.Exclamation, "StickFont")
        End If
        If fnum > 0 Then FileClose(fnum) : File.Delete(fPath)
    End Function

    ''' <summary>
    ''' Returns the next block word, such as "N12", or an empty string when NumStyle is not 1. In
    ''' that case the counter does not move.
    ''' </summary>
    Public Function BlockNum() As String
        Select Case PosT.NumStyle
            Case 1
                BlockNumber = BlockNumber + PosT.NumBlockInc
                Dim myNumber As String = CStr(BlockNumber)
                ' Example: with NumMaxDigits 4 and step 1, the number after N9999 would be 10000,
                ' which has five digits. The counter restarts at NumFirstBlock, so the next word
                ' is N1.
                If myNumber.Length > PosT.NumMaxDigits Then
                    BlockNumber = PosT.NumFirstBlock
                    myNumber = CStr(BlockNumber)
                End If
                Return "N" & myNumber
            Case Else
                Return ""
        End Select
    End Function

    ''' <summary>
    ''' Adds a block number only at the start of a line, meaning an empty string or one ending in a
    ''' line feed. Elsewhere it does nothing, so callers can call it freely without placing numbers
    ''' in the middle of a line.
    ''' </summary>
    Public Sub AddBlockNum(ByRef iString As String)
        If iString.Length > 0 Then
            If Right(iString, 1) <> vbLf Then Exit Sub
        End If
        ' With numbering off the string and the counter are left unchanged.
        Select Case PosT.NumStyle
            Case 1
                BlockNumber = BlockNumber + PosT.NumBlockInc
                Dim myNumber As String = CStr(BlockNumber)
                If myNumber.Length > PosT.NumMaxDigits Then
                    BlockNumber = PosT.NumFirstBlock
                    myNumber = CStr(BlockNumber)
                End If
                iString = iString & "N" & myNumber
        End Select
    End Sub

    ''' <summary>
    ''' In three-axis mode the order must be ZDepth ≤ ZApproach ≤ ZRetract. With step-down enabled,
    ''' ZTop must also be at or below both. Only the first rule broken is reported (not in quiet
    ''' mode), and the answer is then False.
    ''' </summary>
    Public Function ValidateGCodeSettings(iLayer As Integer) As Boolean
        Dim lSettings As LayerData = DXFLayers(iLayer).GSettings
        If PosT.ThreeAxisOutput = True Then
            ' Equal heights pass these checks. Only a strict reversal of the order counts as an
            ' error.
            If lSettings.ZDepth > lSettings.ZApproach Then GoTo Err1
            If lSettings.ZDepth > lSettings.ZRetract Then GoTo Err1
            If lSettings.ZApproach > lSettings.ZRetract Then GoTo Err1
            If lSettings.EnableZStep = True Then
                If lSettings.ZStep <= 0 Then
                    If QuietConvert = False Then MsgBox("Z Step value must be greater than zero", MsgBoxStyle.Exclamation, "StickFont")
                    Return False
                End If
                If lSettings.ZTop > lSettings.ZApproach Then GoTo Err1
                If lSettings.ZTop > lSettings.ZRetract Then GoTo Err1
            End If
            ' The plunge rate is checked only for three-axis output, since two-axis output writes
            ' no plunge.
            If lSettings.PlungeR <= 0 Then
                If QuietConvert = False Then MsgBox("The plunge rate must be greater than zero", MsgBoxStyle.Exclamation, "StickFont")
                Return False
            End If
        End If
        ' The feed rate is checked in both modes, because every cutting move may write it.
        If lSettings.FeedR <= 0 Then
            If QuietConvert = False Then MsgBox("The feedrate must be greater than zero", MsgBoxStyle.Exclamation, "StickFont")
            Return False
        End If
        Return True
Err1:
        If QuietConvert = False Then MsgBox("The Z axis settings are out of order", MsgBoxStyle.Exclamation, "StickFont")
        Return False
    End Function

    ''' <summary>
    ''' Reformats every line of a block of text separately and rejoins the lines with CRLF, so the
    ''' line count stays the same.
    ''' </summary>
    Public Function AddSpaces(ast As String) As String
        Dim s1() As String : s1 = Split(ast, vbCrLf)
        For u As Integer = LBound(s1) To UBound(s1)
            s1(u) = AddSpacesToLine(s1(u))
        Next u
        Return Join(s1, vbCrLf)
    End Function

    ''' <summary>
    ''' Strips whitespace outside comments, then puts one space before each letter and before each
    ''' "(". Example: "N10G00Z5" becomes "N10 G00 Z5". Text inside parentheses is left as it is.
    ''' </summary>
    Public Function AddSpacesToLine(ast As String) As String
        Dim s1 As String, s2 As String, s3 As String, bInComment As Boolean = False
        s1 = RemoveSpaces(ast)
        ' Lines of fewer than two characters cannot need a separator, so they are returned after
        ' stripping.
        If Len(s1) < 2 Then Return s1
        s2 = ""
        For u As Integer = 1 To Len(s1)
            s3 = Mid(s1, u, 1)
            If s3 = "(" Then
                bInComment = True
                ' A space is inserted even at the very start of the line. The final LTrim removes
                ' it again.
                If Right(s2, 1) <> " " Then s2 = s2 & " "
            Else
                ' The first ")" ends the comment region before the letter test. Letters after it
                ' are spaced again, and the ")" itself never gets a space.
                If s3 = ")" Then bInComment = False
                If bInComment = False Then
                    Select Case UCase(s3)
                        Case "A" To "Z"
                            If Right(s2, 1) <> " " Then s2 = s2 & " "
                    End Select
                End If
            End If
            s2 = s2 & s3
        Next u
        s2 = LTrim(s2)
        Return s2
    End Function

    ''' <summary>
    ''' Removes every character below code 33, meaning spaces, tabs and control characters, except
    ''' between "(" and the next ")". Comment text keeps its spacing.
    ''' </summary>
    Public Function RemoveSpaces(ast As String) As String
        Dim s1 As String, s2 As String, s3 As String, bInComment As Boolean, u As Integer
        s1 = ast
        s2 = ""
        u = 1
        Do
            If u > Len(s1) Then Exit Do
            s3 = Mid(s1, u, 1)
            If bInComment = False Then
                If AscW(s3) < 33 Then s3 = ""
                If s3 = "(" Then bInComment = True
            End If
            u = u + 1
            s2 = s2 & s3
            ' The comment ends only after the ")" has been appended, so the closing bracket is
            ' kept.
            If bInComment = True Then
                If s3 = ")" Then bInComment = False
            End If
        Loop
        Return s2
    End Function

    ''' <summary>
    ''' Drops each parenthesised comment, together with its brackets, and counts nested openings so
    ''' that an inner ")" does not end the outer comment. Example: "G00(a(b)c)X1" gives "G00X1".
    ''' </summary>
    Public Function RemoveComments(ast As String) As String
        Dim s1 As String, s2 As String, s3 As String, bInComment As Boolean, u As Int16, nests As Int16, aNests As Int16
        s1 = ast
        s2 = ""
        u = 1
        Do
            If u > Len(s1) Then Exit Do
            s3 = Mid(s1, u, 1)
            If s3 = "(" Then
                If bInComment = False Then
                    nests = 1
                    aNests = 0
                    bInComment = True
                Else
                    nests = nests + 1
                End If
            End If
            u = u + 1
            ' The closing ")" is tested only after this append. While the comment is still open
            ' the bracket is therefore dropped, and the comment ends just after it.
            If bInComment = False Then s2 = s2 & s3
            If s3 = ")" Then
                aNests = aNests + 1
                If aNests = nests Then bInComment = False
            End If
        Loop
        Return s2
    End Function

    ''' <summary>
    ''' Prepares header or footer text: ^M becomes a line break and each line gets a block number. A
    ''' line that is blank or holds only a comment is numbered only when NumComments is set.
    ''' Example: "G21^M(mm)" with NumComments off gives "N1G21" and "(mm)".
    ''' </summary>
    Private Function NumberBlocks(iString As String) As String
        Dim s1 As String, s2() As String, i As Integer
        ' Whitespace-only text yields nothing, so no block number is used up.
        If iString.Trim = "" Then Return ""
        s1 = Replace(iString, "^M", vbCrLf)
        s2 = Split(s1, vbCrLf)
        For i = 0 To UBound(s2)
            s1 = RemoveComments(s2(i)).Trim
            If s1.Length = 0 Then
                If (PosT.NumComments = True) Then s2(i) = BlockNum() & s2(i)
            Else
                s2(i) = BlockNum() & s2(i)
            End If
            ' Each line is spaced on its own, so for example "N1G21" becomes "N1 G21".
            If (PosT.AddSpaces = True) Then s2(i) = AddSpacesToLine(s2(i))
        Next i
        Return Join(s2, vbCrLf)
    End Function

    Public Structure POST_SETTINGS
        ''' <summary>
        ''' Maximum number of decimals written. The format always shows at least one.
        ''' </summary>
        Public Decimals As Integer
        Public NCFileExtension As String
        Public ThreeAxisOutput As Boolean
        ''' <summary>
        ''' Makes positioning and cutting moves relative to the tracked tool position instead of
        ''' writing absolute coordinates.
        ''' </summary>
        Public IncrementalOutput As Boolean
        Public CenterAbsolute As Boolean
        Public CenterAsR As Boolean
        ''' <summary>
        ''' CutStartCode and CutEndCode are used only in two-axis output, around each rapid move to
        ''' a new start. ^M in them becomes a line break.
        ''' </summary>
        Public CutStartCode As String
        Public CutEndCode As String
        Public GHeader As String
        Public GFooter As String
        Public ToolChangeCode As String
        ''' <summary>
        ''' A value of 1 turns on block numbers, and any other value turns them off.
        ''' </summary>
        Public NumStyle As Integer
        Public NumComments As Boolean
        ''' <summary>
        ''' The largest number of digits a block number may have before it restarts at
        ''' NumFirstBlock.
        ''' </summary>
        Public NumMaxDigits As Integer
        Public NumFirstBlock As Integer
        Public NumBlockInc As Integer
        Public AddSpaces As Boolean

        ''' <summary>
        ''' Defaults to four decimals, absolute three-axis output, arc centres as I/J offsets from
        ''' the start, and block numbers from N1 in steps of 1 up to four digits, with spaces added.
        ''' </summary>
        Public Sub GetDefaultSettings()
            Decimals = 4
            NCFileExtension = "NC"
            ThreeAxisOutput = True
            IncrementalOutput = False
            CenterAbsolute = False
            CenterAsR = False
            CutStartCode = ""
            CutEndCode = ""
            GHeader = ""
            GFooter = ""
            ToolChangeCode = "(G-Code Output by StickFont)^M"
            NumStyle = 1
            NumComments = True
            NumMaxDigits = 4
            NumFirstBlock = 1
            NumBlockInc = 1
            AddSpaces = True
        End Sub
    End Structure

    ''' <summary>
    ''' Cutting heights and rates for one layer. The Z order that the output relies on is enforced
    ''' by ValidateGCodeSettings.
    ''' </summary>
    Public Structure LayerData
        Public EnableZStep As Boolean
        Public ZRetract As Double
        Public ZApproach As Double
        ''' <summary>
        ''' The height the first step-down pass is measured from. It is used only when EnableZStep
        ''' is set.
        ''' </summary>
        Public ZTop As Double
        ''' <summary>
        ''' Depth removed per pass in step-down mode. It must be above zero, which validation
        ''' checks.
        ''' </summary>
        Public ZStep As Double
        Public ZDepth As Double
        Public PlungeR As Double
        Public FeedR As Double
        Public WorkZeroPt As dPoint
    End Structure

End Module
