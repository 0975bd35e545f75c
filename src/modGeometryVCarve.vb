' Builds V-carve toolpaths from a closed profile and supplies the 2D geometry helpers the process
' relies on. GenerateVCarvePoints splits the shared VCarveProfile into chains and ranks them by
' nesting through GetChainHierarchy and ProfileTest. MergeChains then folds each first-level inner
' chain into its container, and each remaining chain goes to its own background VCarveControl
' task; the results become Feed moves with Z depths appended to the shared gFile. ChainGeometry
' reorders a range of gFile into connected chains on a worker thread, and the UI thread polls the
' module fields myThreadRunning and dProgressVal meanwhile. The remaining routines test
' containment, count and locate intersections, split crossing profiles, break arcs into straight
' steps and drop duplicate or colinear pieces; most entity arrays are read from index 1, leaving
' slot 0 unused.
#Region "Imports"

Imports System.Diagnostics
Imports System.Threading
#End Region
''' <summary>
''' The module fields below are shared between the V-carve routines, FindChain and the ChainGeometry
''' worker thread, which talk to the UI thread only through plain reads and writes of these fields.
''' </summary>
Module modGeometryVCarve
    ''' <summary>
    ''' One chain of end-to-start connected entities, plus the nesting data that GetChainHierarchy
    ''' fills in for it.
    ''' </summary>
    Structure ChainArrayStruct
        ''' <summary>
        ''' Holds GetChainDirection's result: ChainDirection.CW, ChainDirection.CCW, or
        ''' GiftWrapResult.FAIL when IsGoodProfile rejected the chain.
        ''' </summary>
        Public ChainDir As Integer
        ''' <summary>
        ''' True when the chain's direction equals CurCFG.VCarveWhichSide; in this module it is only
        ''' read for the debug listing.
        ''' </summary>
        Public OutsideCarve As Boolean
        ''' <summary>
        ''' Index of the chain with the smallest GetClosestDistanceChains result, 0 until
        ''' GetChainHierarchy has run; NearestDist holds that distance.
        ''' </summary>
        Public NearestChain As Integer
        Public NearestDist As Double
        ''' <summary>
        ''' Count of other chains for which ProfileTest reported this chain inside, so 0 marks an
        ''' outermost chain and 1 an island directly inside one container.
        ''' </summary>
        Public NestLevel As Integer
        ''' <summary>
        ''' Container indices are stored from slot 1 in the order the scan meets them, which is
        ''' ascending chain index, so slot 1 is the lowest-numbered container rather than the
        ''' innermost one.
        ''' </summary>
        Public ContainerChains() As Integer
        ''' <summary>
        ''' Entities from slot 1; a length of 1 (only slot 0) marks an empty chain, which is how
        ''' MergeChains retires a chain it has folded into another.
        ''' </summary>
        Public gFile() As GeometryEntity
    End Structure
    ''' <summary>
    ''' Percentage written by ChainGeometry_Thread and copied to the progress form by the polling
    ''' loop in ChainGeometry.
    ''' </summary>
    Dim dProgressVal As Single
    ''' <summary>
    ''' myThreadRunning is set True by ChainGeometry before the worker starts and cleared by the
    ''' worker on every exit path; ChainGeometry waits on it.
    ''' </summary>
    Dim myThreadRunning As Boolean, myThreadResult As Boolean
    Public PocketChains() As ChainArrayStruct
    ''' <summary>
    ''' Inclusive gFile index range that ChainGeometry_Thread reorders; set by ChainGeometry before
    ''' the thread is started.
    ''' </summary>
    Private myStartIndex As Integer, myEndIndex As Integer
    Private mySelectState As Boolean
    ''' <summary>
    ''' FindChain resets this to 0.0001 on every call and uses it as its end-to-start joining
    ''' tolerance.
    ''' </summary>
    Public MaxJoinDistance As Double
    ''' <summary>
    ''' Input to GenerateVCarvePoints; an entity whose start is more than 0.0001 from the previous
    ''' entity's end begins a new chain.
    ''' </summary>
    Public VCarveProfile() As GeometryEntity
    Public tPath() As GeometryEntity

    ''' <summary>
    ''' Splits VCarveProfile into chains and folds each first-level inner chain into its container. It
    ''' then runs one VCarveControl task per non-empty chain at once, waits for all of them, and
    ''' turns each result into depth-set feeds appended to gFile.
    ''' </summary>
    Public Sub GenerateVCarvePoints()
        On Error GoTo ErrHandler
        Dim ChainList() As ChainArrayStruct
        ' Chains come back from index 1, each trimmed to its entity count and with ChainDir
        ' already set.
        ChainList = SeperateChains(VCarveProfile)
        Dim ChainCount As Integer = UBound(ChainList)
        ' UBound 0 means only the unused slot 0 came back: VCarveProfile had no entities.
        If ChainCount = 0 Then Exit Sub
        ' After merging, a retired island chain has only slot 0 left, so the Length > 1 test below
        ' skips it and no task is started for it.
        MergeChains(ChainList)
        ' Sized for every chain, but filled compactly from index 1, so entries above nStarted stay
        ' Nothing.
        Dim CarveTasks(ChainCount) As VCarveControl
        Dim nConverting As Integer = 0
        Dim nStarted As Integer = 0
        Dim gIndex As Integer = 0
        Dim SW As Stopwatch, BW As Stopwatch
        Dim DoneFlag As Boolean = False
        Dim bnFile() As GeometryEntity
        Dim fProgress As Single, refDuration As Double = 100
        SW = Stopwatch.StartNew
        BW = Stopwatch.StartNew
        frmProgress.Message = "Generating V-Carve Path ... %"
        frmProgress.Show()
        ' Cleared before the tasks start, so only a cancel raised during this run skips the
        ' conversion into gFile.
        CancelOperation = False
        For n = 1 To ChainCount 'Process each chain list
            ' A chain passes only when it holds at least one entity beyond the unused slot 0.
            If ChainList(n).gFile.Length > 1 Then
                nStarted += 1
                CarveTasks(nStarted) = New VCarveControl
                CarveTasks(nStarted).ToolDiameter = CurCFG.VCarveToolDiameter
                CarveTasks(nStarted).StepLength = CurCFG.VCarveStepLength
                CarveTasks(nStarted).ProfileData = ChainList(n).gFile
                ' The polling loop below depends on each started task reporting TaskIsRunning and
                ' TaskProgress while it works.
                CarveTasks(nStarted).StartTask()
            End If
        Next
        ' From here ChainCount is the number of tasks started, which is how CarveTasks is indexed.
        ChainCount = nStarted
        ' Busy-waits on the tasks while refreshing the progress form at most every refDuration
        ' (100) ms; Application.DoEvents keeps the UI responsive. With no task started the inner
        ' loop is skipped, DoneFlag stays True and the Single division gives NaN without raising,
        ' so the loop ends after one pass.
        Do
            If SW.ElapsedMilliseconds > refDuration Then
                ' fProgress is the mean TaskProgress of all tasks from the previous pass; three
                ' tasks at 20, 50 and 80 show 50.
                frmProgress.Value = Fix(fProgress)
                Application.DoEvents()
                SW.Restart()
            End If
            ' DoneFlag stays True only when no task reports that it is still running.
            DoneFlag = True ' Check for thread terminations
            fProgress = 0
            For n = 1 To ChainCount
                If CarveTasks(n).TaskIsRunning Then DoneFlag = False
                fProgress += CarveTasks(n).TaskProgress
            Next n
            fProgress /= ChainCount
        Loop Until DoneFlag = True
        frmProgress.Close()
        ' On cancel nothing is converted and gFile receives no new geometry from this run.
        If Not CancelOperation Then
            For n = 1 To ChainCount
                ' Records the chain being converted so that the error handler can resume with the
                ' next one.
                nConverting = n
                bnFile = CalculateVCarveDepths(CarveTasks(n).ResultData, CurCFG.VCarveToolAngle)
                RemoveCoLinear(bnFile, 0.0002)
                ' Results are appended chain by chain in task order, which follows the chains'
                ' order in VCarveProfile.
                CopyGeometry(bnFile, gFile)
            Next
        End If
        BW.Stop()
        frmMain.SetStatusBarMessage("Elapsed processing time = " & Format(BW.ElapsedMilliseconds / 1000, "####0.000") & " seconds")
        Exit Sub
' An error after all tasks have finished still converts and appends the chain results not yet
' taken, skipping the one it came from, before it is logged; the elapsed-time message is not shown.
ErrHandler:
        frmProgress.Close()
        If Not CancelOperation And DoneFlag Then
            ' Runs only after polling finished without a cancel; an error raised inside this
            ' handler is not caught by it and passes to the caller.
            For n = nConverting + 1 To ChainCount
                bnFile = CalculateVCarveDepths(CarveTasks(n).ResultData, CurCFG.VCarveToolAngle)
                RemoveCoLinear(bnFile, 0.0002)
                CopyGeometry(bnFile, gFile)
            Next
        End If

        ' The error is only logged; the caller gets no signal that the path is incomplete.
        Dim msg As String = "Error in modGeometryVCarve::GenerateVCarvePoints!  " & Err.Number & ", " & Err.Description
        AddToErrorLog(msg)
    End Sub


    ''' <summary>
    ''' Reads iFile from slot 1 as runs of circle records separated by Point entities; each record
    ''' supplies a Center and an inscribed Radius. The first record of a run only sets the start
    ''' point and depth, and each later record becomes a Feed from the previous point to its own
    ''' Center, so a run of k records yields k - 1 Feeds. For a CurCFG.VCarveToolType other than 0
    ''' or 1, the start keeps its Center's Z and dDepth keeps its last value, which begins at 0.
    ''' </summary>
    Private Function CalculateVCarveDepths(iFile() As GeometryEntity, ToolAngle As Double) As GeometryEntity()
        Dim n As Integer, dDepth As Double
        Dim dRadius As Double = CurCFG.VCarveToolDiameter / 2
        ' ToolAngle is scaled by RadCnvt and halved, so the tangent is taken of half the tool's
        ' included angle.
        Dim dTanHalfAngle As Double = Math.Tan(ToolAngle * RadCnvt * 0.5)
        Dim bFirstObj As Boolean = True, gObj As GeometryEntity
        Dim dPrevPt As dPoint = New dPoint(0, 0, 0)
        ' jFile slot 0 stays unused; nEnts is the running count passed to AddObject and becomes
        ' the final upper bound below.
        Dim jFile(0) As GeometryEntity, nEnts As Integer = 0

        For n = 1 To UBound(iFile)
            gObj = iFile(n)
            ' A Point entity ends the current run, so the next record starts a new cut instead of
            ' joining the previous one.
            If gObj.Type = entType.Point Then
                bFirstObj = True
            Else
                'Calculate cutter depth for this object startpoint
                If bFirstObj Then
                    ' The run's first record gives only the starting position; the Z set below is
                    ' its depth, and nothing is emitted for it.
                    dPrevPt = iFile(n).Center
                    If CurCFG.VCarveToolType = 0 Then 'V-Bit
                        ' The V-bit depth is radius / tan(half angle): with dTanHalfAngle = 0.5,
                        ' an inscribed radius of 0.1 gives Z = -0.2.
                        dPrevPt.Z = -(gObj.Radius / dTanHalfAngle)
                    ElseIf CurCFG.VCarveToolType = 1 Then 'Ball-nose
                        ' The ball-nose depth is the sagitta of the tool sphere at that radius:
                        ' with dRadius 0.25 and a record radius of 0.15, sqrt(0.0625 - 0.0225) =
                        ' 0.2 and Z = -0.05.
                        dPrevPt.Z = -(dRadius - Math.Sqrt(dRadius ^ 2 - gObj.Radius ^ 2))
                        ' A record radius larger than the tool radius makes the square root NaN;
                        ' the depth is then clamped to the full ball radius, for example -0.25.
                        If Double.IsNaN(dPrevPt.Z) Then dPrevPt.Z = -dRadius
                    End If
                    bFirstObj = False
                Else 'Calculate cutter depth for this object end point
                    If CurCFG.VCarveToolType = 0 Then 'V-Bit
                        dDepth = -(gObj.Radius() / dTanHalfAngle)
                    ElseIf CurCFG.VCarveToolType = 1 Then 'Ball-nose
                        dDepth = -(dRadius - Math.Sqrt(dRadius ^ 2 - gObj.Radius ^ 2))
                        If Double.IsNaN(dDepth) Then dDepth = -dRadius
                    End If
                    ' The record is reused as the output move, from the previous end point to this
                    ' record's Center lowered to dDepth.
                    gObj.Type = entType.Feed
                    gObj.StartPt = dPrevPt
                    gObj.EndPt = gObj.Center
                    gObj.EndPt.Z = dDepth
                    dPrevPt = gObj.EndPt
                    ' The Center is cleared because the result is a straight Feed, not a circle.
                    gObj.Center = ZeroPt
                    AddObject(jFile, gObj, nEnts)
                End If
            End If
        Next
        ' Trims the spare capacity that AddObject may have left past nEnts.
        ReDim Preserve jFile(nEnts)

        CalculateVCarveDepths = jFile

    End Function


    ''' <summary>
    ''' Repeatedly merges neighbouring entities whose touching ends meet within 0.0001 and whose 3D
    ''' lengths add up to the straight 3D span from the first start to the second end within dTol,
    ''' meaning the shared point lies on that line. For example (0,0,0)-(1,0,-0.1) and
    ''' (1,0,-0.1)-(2,0,-0.2) give d1 = d2 ≈ 1.00499 and d3 ≈ 2.00998, so they become
    ''' (0,0,0)-(2,0,-0.2); if the second ended at Z -0.3 instead, the sums differ by about 0.0024
    ''' and both stay. Arrays with fewer than two entities are left alone.
    ''' </summary>
    Public Sub RemoveCoLinear(ByRef iFile() As GeometryEntity, dTol As Double)
        If UBound(iFile) < 2 Then Exit Sub
        Dim n As Integer, bDelFlag As Boolean, gObj1 As GeometryEntity
        Dim gObj2 As GeometryEntity, d1 As Double, d2 As Double, d3 As Double
        Dim sPct As Integer = 0, refDuration As Single = 0.5
        Dim SW As Stopwatch = New Stopwatch

        SW.Start()
        frmProgress.Message = "Remove colinear points ... %"
        frmProgress.Show()
        Do
            ' refDuration is 0.5 ms, so the progress form is refreshed on nearly every pass; sPct
            ' cycles 0 to 99 as a busy indicator, because the number of passes is not known in
            ' advance.
            If SW.ElapsedMilliseconds > refDuration Then
                frmProgress.Value = sPct
                Application.DoEvents()
                sPct += 1
                If sPct > 99 Then sPct = 0
                SW.Restart()
            End If
            bDelFlag = False
            For n = 1 To UBound(iFile) - 1
                gObj1 = iFile(n)
                gObj2 = iFile(n + 1)
                ' Only entities that actually touch are candidates, so a gap between chains is
                ' never bridged by a merge.
                If GetDistance(gObj1.EndPt, gObj2.StartPt) < 0.0001 Then
                    d1 = GetDistance3D(gObj1.StartPt, gObj1.EndPt)
                    d2 = GetDistance3D(gObj2.StartPt, gObj2.EndPt)
                    d3 = GetDistance3D(gObj1.StartPt, gObj2.EndPt)
                    If Math.Abs(d3 - (d1 + d2)) < dTol Then
                        'These lines are the same so delete this excess point
                        iFile(n).EndPt = iFile(n + 1).EndPt
                        ' The second entity is collapsed to zero length and marked, so it is
                        ' handed to DeleteSelected at the end of the pass.
                        iFile(n + 1).StartPt = iFile(n + 1).EndPt
                        iFile(n + 1).Selected = True
                        ' Skips the partner just absorbed, so each entity takes part in at most
                        ' one merge per pass; longer colinear runs shrink over further passes.
                        n += 1
                        bDelFlag = True
                    End If
                End If
            Next
            ' Marked entries are handed to DeleteSelected once per pass, after the scan, so
            ' indices stay stable while the scan runs.
            DeleteSelected(iFile)
            ' The loop ends on the first pass that merges nothing, or once fewer than two entities
            ' remain.
            If Not bDelFlag Then Exit Do
            If UBound(iFile) < 2 Then Exit Do
        Loop
        frmProgress.Close()
    End Sub


    ''' <summary>
    ''' Euclidean distance over X, Y and Z; RemoveCoLinear needs the Z term because V-carve moves
    ''' change depth along their length.
    ''' </summary>
    Private Function GetDistance3D(Pt1 As dPoint, Pt2 As dPoint) As Double
        GetDistance3D = (Math.Sqrt((Pt2.X - Pt1.X) ^ 2 + (Pt2.Y - Pt1.Y) ^ 2 + (Pt2.Z - Pt1.Z) ^ 2))
    End Function


    ''' <summary>
    ''' Cuts iFile into chains wherever an entity's start lies more than 0.0001 from the previous
    ''' entity's end; for example A (0,0)-(1,0), B (1,0)-(0,0) and C (5,5)-(6,5) give chains {A, B}
    ''' and {C}. Chains are numbered from 1 and keep the input order. With an empty iFile only slot
    ''' 0 is returned, so UBound of the result is 0.
    ''' </summary>
    Public Function SeperateChains(iFile() As GeometryEntity) As ChainArrayStruct()
        Dim ChainList(0) As ChainArrayStruct, n As Integer, nPts As Integer = 0, nLists As Integer = 0, gObj As GeometryEntity, sPt As dPoint

        ChainList(0).gFile = New GeometryEntity(0) {}
        ' sPt is unset for the first entity, which is why the distance test is only made from the
        ' second entity onward.
        For n = 1 To UBound(iFile)   'Seperate the file into chainlists
            gObj = iFile(n)
            If n = 1 Then
                ReDim Preserve ChainList(1)
                ChainList(1).gFile = New GeometryEntity(0) {}
                nLists = 1
            Else
                ' A gap closes the current chain, trims it to nPts entities and sets its direction
                ' before a new chain is opened.
                If GetDistance(gObj.StartPt, sPt) > 0.0001 Then
                    ReDim Preserve ChainList(nLists).gFile(nPts)
                    ChainList(nLists).ChainDir = GetChainDirection(ChainList(nLists).gFile)
                    nLists += 1
                    ReDim Preserve ChainList(nLists)
                    ChainList(nLists).gFile = New GeometryEntity(0) {}
                    nPts = 0
                End If
            End If
            AddObject(ChainList(nLists).gFile, gObj, nPts)
            sPt = gObj.EndPt
        Next
        ' Closes the last chain, which the loop itself never finishes.
        ReDim Preserve ChainList(nLists).gFile(nPts)
        ChainList(nLists).ChainDir = GetChainDirection(ChainList(nLists).gFile)
        ' Array.Clone is a shallow copy: the structures are copied, but their gFile and
        ' ContainerChains arrays are shared with ChainList.
        SeperateChains = CType(ChainList.Clone, ChainArrayStruct())
    End Function


    ''' <summary>
    ''' Writes each chain's hierarchy data to the debug output. It needs GetChainHierarchy to have
    ''' run first, because ContainerChains is read through its Length.
    ''' </summary>
    Public Sub ShowChainHierarchy(iChains() As ChainArrayStruct)
        Dim n As Integer, k As Integer
        Debug.Flush()
        Debug.WriteLine("--- Chain hierarchy ---")
        For n = 1 To UBound(iChains)
            Debug.WriteLine("Chain " & n & " contains " & UBound(iChains(n).gFile) & " entities")
            If iChains(n).ChainDir = ChainDirection.CW Then
                Debug.WriteLine("Chain " & n & " is clockwise")
            ElseIf iChains(n).ChainDir = ChainDirection.CCW Then
                Debug.WriteLine("Chain " & n & " is counter-clockwise")
            Else
                ' Any value other than CW or CCW, including the GiftWrapResult.FAIL that
                ' GetChainDirection returns for a rejected profile, is reported as an open chain.
                Debug.WriteLine("Chain " & n & " is an open chain")
            End If
            If iChains(n).OutsideCarve Then
                Debug.WriteLine("Chain " & n & " is an outside carve")
            Else
                Debug.WriteLine("Chain " & n & " is an inside carve")
            End If

            Debug.WriteLine("Chain " & n & " nearest neighbor is chain " & iChains(n).NearestChain)
            Debug.WriteLine("Chain " & n & " distance to nearest neighbor is " & iChains(n).NearestDist)
            Debug.WriteLine("Chain " & n & " nest level is " & iChains(n).NestLevel)
            ' A length of 1 means only the unused slot 0, so the chain has no container.
            If iChains(n).ContainerChains.Length > 1 Then
                For k = 1 To UBound(iChains(n).ContainerChains)
                    Debug.WriteLine("Chain " & n & " is contained within chain " & iChains(n).ContainerChains(k))
                Next
            Else
                Debug.WriteLine("Chain " & n & " is an outermost chain")
            End If
            Debug.WriteLine("")
        Next
    End Sub


    ''' <summary>
    ''' Recomputes the hierarchy, then appends every nest-level-1 chain to the outermost chain
    ''' listed in its ContainerChains(1) and empties it. This way each pocket and its islands reach
    ''' GenerateVCarvePoints as a single chain. Chains nested two or more levels deep stay separate.
    ''' </summary>
    Public Sub MergeChains(ByRef iChains() As ChainArrayStruct)
        Dim n As Integer, m As Integer, bFlag As Boolean
        GetChainHierarchy(iChains)
        ' The hierarchy is not recomputed inside the loop, and merged chains fail the Length test,
        ' so the second pass merges nothing and the loop runs at most twice.
        Do
            bFlag = False
            For n = 1 To UBound(iChains)
                ' Indices and nest levels all refer to the chains as they were before any merge,
                ' even though container chains grow as islands are appended.
                If iChains(n).NestLevel = 0 Then
                    For m = 1 To UBound(iChains)
                        If iChains(m).NestLevel = 1 Then
                            If iChains(m).ContainerChains(1) = n Then
                                ' Skips a chain that has already been emptied.
                                If iChains(m).gFile.Length > 1 Then
                                    CopyGeometry(iChains(m).gFile, iChains(n).gFile)
                                    iChains(m).gFile = New GeometryEntity(0) {}
                                    bFlag = True
                                End If
                            End If
                        End If
                    Next
                End If
            Next
        Loop Until Not bFlag
    End Sub


    ''' <summary>
    ''' Compares every ordered pair of chains, so the cost grows with the square of the chain count.
    ''' Example: an outer chain 1, an island 2 inside it and an island 3 inside 2 give chain 3
    ''' NestLevel 2 with containers {1, 2}, chain 2 NestLevel 1 with {1}, and chain 1 NestLevel 0.
    ''' </summary>
    Public Sub GetChainHierarchy(ByRef iChains() As ChainArrayStruct)
        Dim m As Integer = 0, n As Integer = 0, nPerimeters As Integer, dDist As Double = 0, Dir1 As Integer

        ' The reset lets the routine be called again on the same array without containers piling
        ' up; ChainDir is also recomputed here.
        For m = 1 To UBound(iChains) 'Initialise the chain data
            With iChains(m)
                .NestLevel = 0
                .ContainerChains = New Integer(0) {}
                .NearestChain = 0
                .NearestDist = 0
                Dir1 = GetChainDirection(.gFile)
                .ChainDir = Dir1
                ' OutsideCarve compares the raw direction code, so a chain that failed
                ' GetChainDirection matches only if VCarveWhichSide holds that same code.
                .OutsideCarve = (Dir1 = CurCFG.VCarveWhichSide)
            End With
        Next

        For m = 1 To UBound(iChains) 'Test each perimeter against all the other perimeters
            For n = 1 To UBound(iChains)
                If m <> n Then
                    dDist = GetClosestDistanceChains(iChains(m).gFile, iChains(n).gFile)
                    'Get the shortest distance to the next nearest chain
                    If iChains(m).NearestChain = 0 Then
                        iChains(m).NearestChain = n
                        iChains(m).NearestDist = dDist
                    Else
                        If dDist < iChains(m).NearestDist Then
                            iChains(m).NearestChain = n
                            iChains(m).NearestDist = dDist
                        End If
                    End If
                    ' ProfileTest returns 2 when chain m lies inside chain n; crossing or touching
                    ' chains (result 0) are never recorded as nested.
                    If ProfileTest(iChains(m).gFile, iChains(n).gFile) = 2 Then
                        'Bingo, a contained chain was found
                        iChains(m).NestLevel += 1
                        nPerimeters = UBound(iChains(m).ContainerChains) + 1
                        ReDim Preserve iChains(m).ContainerChains(nPerimeters)
                        iChains(m).ContainerChains(nPerimeters) = n
                    End If
                End If
            Next
        Next
    End Sub


    ''' <summary>
    ''' At each vertex, m is the angle from the direction back to the entity's start round to the
    ''' direction toward the next entity's end, normalised to 0 to 360. The two totals always add up
    ''' to 360 times the entity count, so the test amounts to asking whether the mean m exceeds 180.
    ''' A four-entity chain returns CCW when CCW_Ang exceeds 720, and an exact tie returns CW.
    ''' </summary>
    Public Function GetChainDirection(iFile() As GeometryEntity) As Integer
        'Sums the turning angles at each vertex of the closed chain.  Returns ChainDirection.CCW
        'or ChainDirection.CW, and returns 0 if a good polygon could not be formed.
        Dim n As Integer, CW_Ang As Double, CCW_Ang As Double, m As Double

        ' A profile that does not close is never measured.
        If Not IsGoodProfile(iFile) Then Return GiftWrapResult.FAIL
        For n = 1 To UBound(iFile)
            If n < UBound(iFile) Then
                m = (GetAngle(iFile(n).EndPt, iFile(n + 1).EndPt) - GetAngle(iFile(n).EndPt, iFile(n).StartPt)) / RadCnvt
                If m < 0 Then m += 360
                CCW_Ang += m
                CW_Ang += (360 - m)
            Else
                ' The last vertex wraps to the first entity's end point, because the chain is
                ' taken to be closed.
                m = (GetAngle(iFile(n).EndPt, iFile(1).EndPt) - GetAngle(iFile(n).EndPt, iFile(n).StartPt)) / RadCnvt
                If m < 0 Then m += 360
                CCW_Ang += m
                CW_Ang += (360 - m)
            End If
        Next
        If CW_Ang < CCW_Ang Then
            Return ChainDirection.CCW
        Else
            Return ChainDirection.CW
        End If
    End Function


    ''' <summary>
    ''' Grows an inclusive range around gIndex in the shared gFile while neighbouring entries
    ''' connect end to start within MaxJoinDistance. Only index order is followed, and no entity is
    ''' reversed. Example: if entries 2, 3 and 4 connect but 1 and 5 do not, gIndex 3 returns sIndex
    ''' 2 and eIndex 4.
    ''' </summary>
    Public Sub FindChain(ByVal gIndex As Integer, ByRef sIndex As Integer, ByRef eIndex As Integer)
        Dim n As Integer, IPt As dPoint, FPt As dPoint
        MaxJoinDistance = 0.0001

        IPt = gFile(gIndex).StartPt     'Initialise chaining
        FPt = gFile(gIndex).EndPt
        sIndex = gIndex
        eIndex = gIndex
        If gIndex > 1 Then
            For n = gIndex - 1 To 1 Step -1
                ' Backward walk: entry n joins only when its end meets the current chain start,
                ' and it then becomes the new chain start.
                If GetDistance(gFile(n).EndPt, IPt) > MaxJoinDistance Then
                    Exit For
                Else
                    sIndex = n
                    IPt = gFile(n).StartPt
                End If
            Next n
        End If
        ' Forward walk: entry n joins only when its start meets the current chain end.
        If gIndex < UBound(gFile) Then  'Chain from the END of the object
            For n = gIndex + 1 To UBound(gFile)
                If GetDistance(gFile(n).StartPt, FPt) > MaxJoinDistance Then
                    Exit For
                Else
                    eIndex = n
                    FPt = gFile(n).EndPt
                End If
            Next n
        End If
    End Sub


    ''' <summary>
    ''' Starts ChainGeometry_Thread over gFile(sIndex..eIndex) and blocks the caller in a DoEvents
    ''' loop, refreshing progress at most every 100 ms. It returns when the worker clears
    ''' myThreadRunning or CancelOperation is set. After a cancel, the worker may still be running
    ''' until it next checks CancelOperation.
    ''' </summary>
    Public Sub ChainGeometry(ByVal sIndex As Integer, ByVal eIndex As Integer)
        Dim SW As Stopwatch
        Dim ChainThread As Threading.Thread, refDuration As Double = 100
        SW = Stopwatch.StartNew
        ' An empty gFile returns before the progress form is shown or the thread is created.
        If UBound(gFile) = 0 Then Exit Sub
        myStartIndex = sIndex
        myEndIndex = eIndex
        ChainThread = New Threading.Thread(AddressOf ChainGeometry_Thread)
        frmProgress.Message = "Cleanup: Re-chaining drawing ... %"
        frmProgress.Show()
        dProgressVal = 0
        CancelOperation = False
        myThreadRunning = True          'Set the state of this flag
        ' A background thread does not keep the process alive if the application exits while it is
        ' still running.
        ChainThread.IsBackground = True
        ChainThread.Start()             'Start the calculation thread

        ' dProgressVal is written only by the worker; this loop copies it to the form.
        Do
            If SW.ElapsedMilliseconds > refDuration Then
                frmProgress.Value = dProgressVal
                Application.DoEvents()
                SW.Restart()
            End If
        Loop While myThreadRunning And Not CancelOperation
        frmProgress.Close()
    End Sub


    ''' <summary>
    ''' Reorders gFile(myStartIndex..myEndIndex) in place into connected chains. Point entities are
    ''' moved to the front first. Then the first unselected entity seeds a chain, and the chain
    ''' grows at both ends with the nearest unselected entity within PREFS.MaxGapDistance, reversing
    ''' an entity whenever its wrong end is the one that touches. Each entity is selected once, so
    ''' the rebuilt range holds the same number of entries, all written back with Selected cleared.
    ''' </summary>
    Public Sub ChainGeometry_Thread()
        Dim n As Integer, m As Integer, nDelta As Integer, bChainDone As Boolean
        Dim tpObj As GeometryEntity, candObj As GeometryEntity, fObj As GeometryEntity
        Dim spObj As GeometryEntity, bIndex As Integer, bFile() As GeometryEntity, dDist As Double
        Dim sDist As Double, sIndex As Integer, nObjs As Integer, tFile() As GeometryEntity
        Dim ddDist As Double, eDist As Double, eIndex As Integer
        Dim ddIndex As Integer, deDist As Double, deIndex As Integer
        Dim SW As Stopwatch
        Dim refDuration As Double = 50
        Dim fPct As Single
        SW = Stopwatch.StartNew
        On Error GoTo ErrHandler
        ' A range of one entity or fewer has nothing to reorder.
        If myStartIndex >= myEndIndex Then
            myThreadRunning = False
            Exit Sub
        End If
        ' tFile is a 0-based staging buffer, unlike gFile; nObjs counts its entries and it grows
        ' in blocks of 200.
        ReDim tFile(0)
        nObjs = 0

        ' Points are staged first and marked selected, so they never seed or join a chain.
        For n = myStartIndex To myEndIndex
            If gFile(n).Type = entType.Point Then
                tFile(nObjs) = gFile(n)
                nObjs += 1
                If nObjs > UBound(tFile) Then
                    ReDim Preserve tFile(nObjs + 200)
                End If
                gFile(n).Selected = True
            End If
        Next n
        Do
            ' When every entry is selected, the For loop leaves n at myEndIndex + 1, which the
            ' next test treats as finished.
            For n = myStartIndex To myEndIndex  'Find the first unselected start index
                If Not gFile(n).Selected Then Exit For
            Next
            If n > myEndIndex Then
                ' Writes the staged order back over the same range and clears the marks left by
                ' chaining.
                For m = 0 To nObjs - 1
                    gFile(myStartIndex + m) = tFile(m)
                    gFile(myStartIndex + m).Selected = False
                Next
                myThreadRunning = False
                Exit Sub
            End If
            ' bFile is the 0-based chain under construction: bIndex counts its entries and nDelta
            ' counts how many were prepended at the head.
            ReDim bFile(0)
            bIndex = 0
            nDelta = 0
            spObj = gFile(n)
            fObj = gFile(n)
            bFile(bIndex) = spObj
            gFile(n).Selected = True
            bIndex += 1
            If bIndex > UBound(bFile) Then
                ReDim Preserve bFile(bIndex + 200)
            End If
            bChainDone = False
            Do While Not bChainDone   'Keep chaining til we cant chain any more
                If CancelOperation Then
                    myThreadRunning = False
                    Exit Sub
                End If
                tpObj = bFile(bIndex - 1)
                bChainDone = True
                ' Index -1 makes the first unselected candidate win unconditionally; after that,
                ' only nearer ones replace it. The four searches track the head's start against
                ' candidate starts and ends, and the tail's end against candidate starts and ends.
                sDist = 1.0#
                sIndex = -1
                eDist = 1.0#
                eIndex = -1
                ddDist = 1.0#
                ddIndex = -1
                deDist = 1.0#
                deIndex = -1
                For m = myStartIndex To myEndIndex  'Search the object list for the matching object start/end point
                    candObj = gFile(m)
                    If Not candObj.Selected Then
                        'Check for joining to the chain start
                        dDist = GetDistance(spObj.StartPt, candObj.StartPt)
                        If dDist < sDist Or sIndex < 0 Then
                            sDist = dDist
                            sIndex = m
                        End If
                        dDist = GetDistance(spObj.StartPt, candObj.EndPt)
                        If dDist < eDist Or eIndex < 0 Then
                            eDist = dDist
                            eIndex = m
                        End If

                        'Check for joining to the chain end
                        dDist = GetDistance(tpObj.EndPt, candObj.StartPt)
                        If dDist < ddDist Or ddIndex < 0 Then
                            ddDist = dDist
                            ddIndex = m
                        End If
                        dDist = GetDistance(tpObj.EndPt, candObj.EndPt)
                        If dDist < deDist Or deIndex < 0 Then
                            deDist = dDist
                            deIndex = m
                        End If
                    End If
                Next
                ' At the tail, the nearer of the two candidates wins: one whose start touches is
                ' appended as it is, one whose end touches is appended reversed. For example, with
                ' the tail at (5,0), a start at (5,0.01) and an end at (5,0.005), the second
                ' candidate is reversed and appended.
                If ddDist < deDist Then  'Join to the end of the chain
                    If ddIndex >= 0 Then
                        ' The gap limit is applied only after the nearest candidate has been
                        ' chosen; a nearer candidate beyond the limit is not passed over for a
                        ' farther one.
                        If ddDist < PREFS.MaxGapDistance And Not gFile(ddIndex).Selected Then
                            bFile(bIndex) = gFile(ddIndex) 'Add this object to the temp file
                            gFile(ddIndex).Selected = True
                            bIndex += 1
                            If bIndex > UBound(bFile) Then
                                ReDim Preserve bFile(bIndex + 200)
                            End If
                            bChainDone = False
                        End If
                    End If
                Else    'Join reversed to the end of the chain
                    If deIndex >= 0 Then
                        If deDist < PREFS.MaxGapDistance And Not gFile(deIndex).Selected Then
                            bFile(bIndex) = ReverseObjDir(gFile(deIndex)) 'Add this object to the temp file
                            gFile(deIndex).Selected = True
                            bIndex += 1
                            If bIndex > UBound(bFile) Then
                                ReDim Preserve bFile(bIndex + 200)
                            End If
                            bChainDone = False
                        End If
                    End If
                End If

                ' The Selected re-check matters here because the tail step above may just have
                ' taken the same entity, for instance when the chain closes on itself.
                If sDist < eDist Then   'Join reversed to the beginning of the chain
                    If sIndex >= 0 Then
                        If sDist < PREFS.MaxGapDistance And Not gFile(sIndex).Selected Then
                            ' Shifts the whole chain one slot right so that the new head can go
                            ' into slot 0.
                            For m = bIndex To 1 Step -1
                                bFile(m) = bFile(m - 1)
                            Next
                            nDelta += 1
                            ' A candidate whose start touches the head's start is reversed, so
                            ' that its end meets the chain's start.
                            bFile(0) = ReverseObjDir(gFile(sIndex)) 'Add this object to the temp file
                            gFile(sIndex).Selected = True
                            spObj = bFile(0)
                            bIndex += 1
                            If bIndex > UBound(bFile) Then
                                ReDim Preserve bFile(bIndex + 200)
                            End If
                            bChainDone = False
                        End If
                    End If
                Else    'Join to the beginning of the chain
                    If eIndex >= 0 Then
                        If eDist < PREFS.MaxGapDistance And Not gFile(eIndex).Selected Then
                            For m = bIndex To 1 Step -1
                                bFile(m) = bFile(m - 1)
                            Next
                            nDelta += 1
                            ' A candidate whose end already meets the head's start is prepended
                            ' unchanged.
                            bFile(0) = gFile(eIndex)
                            gFile(eIndex).Selected = True
                            spObj = bFile(0)
                            bIndex += 1
                            If bIndex > UBound(bFile) Then
                                ReDim Preserve bFile(bIndex + 200)
                            End If
                            bChainDone = False
                        End If
                    End If
                End If

                ' At most every 50 ms the progress is derived from GetSelectionCount over the
                ' range: with 100 entities in range and a count of 30, dProgressVal becomes 70.
                If SW.ElapsedMilliseconds > refDuration Then
                    fPct = GetSelectionCount(myStartIndex, myEndIndex)
                    fPct = (myEndIndex - myStartIndex + 1) - fPct
                    dProgressVal = Fix(fPct / (myEndIndex - myStartIndex + 1) * 100)
                    SW.Restart()
                End If

            Loop 'Repeat until no more chain joints are possible
            ' Drops the unused capacity, so UBound(bFile) is the last chain entry.
            ReDim Preserve bFile(bIndex - 1)
            ' When entities were prepended and the chain closes on itself, it is rotated so that
            ' the original seed comes first: [P2, P1, S, A, B] with nDelta 2 is staged as S, A, B,
            ' P2, P1, which stays continuous because B's end meets P2's start.
            If nDelta > 0 And GetDistance(bFile(0).StartPt, bFile(bIndex - 1).EndPt) < PREFS.MaxGapDistance Then

                For m = nDelta To UBound(bFile)
                    tFile(nObjs) = bFile(m)
                    nObjs += 1
                    If nObjs > UBound(tFile) Then
                        ReDim Preserve tFile(nObjs + 200)
                    End If
                Next
                For m = 0 To nDelta - 1
                    tFile(nObjs) = bFile(m)
                    nObjs += 1
                    If nObjs > UBound(tFile) Then
                        ReDim Preserve tFile(nObjs + 200)
                    End If
                Next
            Else    'No re-joining necessary
                For m = 0 To UBound(bFile)
                    tFile(nObjs) = bFile(m)
                    nObjs += 1
                    If nObjs > UBound(tFile) Then
                        ReDim Preserve tFile(nObjs + 200)
                    End If
                Next
            End If

        Loop
        Exit Sub
' Any runtime error ends the worker and clears the flag so that ChainGeometry stops waiting.
' Unless the write-back had already run, the range keeps its original order along with the
' Selected marks set so far.
ErrHandler:
        myThreadRunning = False
    End Sub


    ''' <summary>
    ''' Only vertices are sampled: every start and end point of each chain is measured against the
    ''' other chain with GetClosestDistance, and the minimum is kept.
    ''' </summary>
    Public Function GetClosestDistanceChains(iFile1() As GeometryEntity, iFile2() As GeometryEntity) As Double
        'This function will return the closest distance between the two chains
        Dim n As Integer, d1 As Double

        ' An empty chain on either side gives 0, the same value as chains that touch.
        If UBound(iFile1) = 0 Or UBound(iFile2) = 0 Then Return 0

        'Search with the startpoint of iFile1 within perimeter iFile2
        GetClosestDistanceChains = GetClosestDistance(iFile2, iFile1(1).StartPt)

        For n = 1 To UBound(iFile1) 'Search with the entitypoint of iFile1 within perimeter iFile2
            d1 = GetClosestDistance(iFile2, iFile1(n).EndPt)
            If d1 < GetClosestDistanceChains Then
                GetClosestDistanceChains = d1
            End If
        Next n

        d1 = GetClosestDistance(iFile1, iFile2(1).StartPt)  'Search with the startpoint of iFile2 within perimeter iFile1
        If d1 < GetClosestDistanceChains Then
            GetClosestDistanceChains = d1
        End If

        For n = 1 To UBound(iFile2) 'Search with the entitypoint of iFile2 within perimeter iFile1
            d1 = GetClosestDistance(iFile1, iFile2(n).EndPt)
            If d1 < GetClosestDistanceChains Then
                GetClosestDistanceChains = d1
            End If
        Next n
    End Function


    ''' <summary>
    ''' Matches on X and Y separately within 0.0001, so the test region is a small square. It
    ''' returns +n when entity n's start matches, -n when its end matches, and 0 when nothing
    ''' matches; the lowest index wins, and a start is checked before the end of the same entity.
    ''' </summary>
    Public Function FindPoint(iPt As dPoint, iFile() As GeometryEntity) As Integer
        For n = 1 To UBound(iFile)
            If Math.Abs(iPt.X - iFile(n).StartPt.X) < 0.0001 And Math.Abs(iPt.Y - iFile(n).StartPt.Y) < 0.0001 Then Return n
            If Math.Abs(iPt.X - iFile(n).EndPt.X) < 0.0001 And Math.Abs(iPt.Y - iFile(n).EndPt.Y) < 0.0001 Then Return -n
        Next n
        Return 0    'No point found
    End Function


    ''' <summary>
    ''' A profile is accepted when it is made of one or more runs, each run being consecutive
    ''' entities linked end to start that return to their own start and have a non-zero total
    ''' length. For a square of four entities, the run spans entities 1 to 4 and entity 4's end
    ''' meets entity 1's start, so the result is True.
    ''' </summary>
    Public Function IsGoodProfile(iFile() As GeometryEntity) As Boolean
        'Test that a proper profile has been selected, or a line has been selected
        Dim pProfStart As dPoint, dDist As Double

        If UBound(iFile) = 0 Then Return False
        ' With one or two entities, the profile is accepted early when the ends meet, both
        ' entities have length, and an arc is involved; two straight pieces are left to the
        ' general test.
        If UBound(iFile) < 3 Then
            'Test for selected line or arc
            If GetDistance(iFile(1).StartPt, iFile(UBound(iFile)).EndPt) < 0.0001 Then
                If iFile(1).Length > 0.0001 And iFile(UBound(iFile)).Length > 0.0001 Then
                    If iFile(1).Type = entType.CWArc Or iFile(1).Type = entType.CCWArc Or iFile(UBound(iFile)).Type = entType.CWArc Or iFile(UBound(iFile)).Type = entType.CCWArc Then
                        Return True
                    End If
                End If
            End If
        End If
        Dim n As Integer, m As Integer
        'First test - check profile has start/end points the same
        n = 1
        pProfStart = iFile(1).StartPt
        ' Each pass measures one run starting at entity n. The For loop stops at the first gap,
        ' leaving m on the run's last entity, or on UBound when the run reaches the end.
        Do While n < UBound(iFile) - 1
            For m = n To UBound(iFile) - 1
                dDist += iFile(m).Length
                If GetDistance(iFile(m).EndPt, iFile(m + 1).StartPt) > 0.0001 Then Exit For
            Next m
            ' A run whose summed length is below 0.0001 is degenerate and rejects the whole
            ' profile.
            If dDist < 0.0001 Then Return False
            ' The run must end where it began; an open run rejects the profile.
            If GetDistance(pProfStart, iFile(m).EndPt) > 0.0001 Then Return False
            n = m + 1
            If n <= UBound(iFile) Then
                pProfStart = iFile(n).StartPt
            End If
            dDist = 0
        Loop
        Return True
    End Function


    ''' <summary>
    ''' Bubble sort of iPts from index 1 by distance to iPoint: nearest first when sDir is False,
    ''' farthest first when it is True. Slot 0 is never moved, and arrays with fewer than two points
    ''' are left as they are.
    ''' </summary>
    Public Sub SortPoints(ByRef iPts() As dPoint, iPoint As dPoint, sDir As Boolean)
        Dim n As Integer, nFlag As Boolean, pPt As dPoint
        nFlag = True
        If UBound(iPts) < 2 Then Exit Sub
        Do While nFlag
            nFlag = False
            For n = 1 To UBound(iPts) - 1
                ' Swaps only on a strict difference, so points at equal distance keep their order.
                If ((Not sDir And GetDistance(iPoint, iPts(n + 1)) < GetDistance(iPoint, iPts(n))) Or (sDir And GetDistance(iPoint, iPts(n + 1)) > GetDistance(iPoint, iPts(n)))) Then
                    pPt = iPts(n)
                    iPts(n) = iPts(n + 1)
                    iPts(n + 1) = pPt
                    nFlag = True
                End If
            Next n
        Loop
    End Sub


    ''' <summary>
    ''' Removes neighbouring points that are exactly equal (distance 0, no tolerance) by shifting
    ''' the tail down one place and shrinking the array. Only adjacent duplicates are found, so
    ''' callers sort the points first. Example: [_, A, A, B] becomes [_, A, B].
    ''' </summary>
    Public Sub RemoveDuplicatePoints(ByRef iPts() As dPoint)
        Dim n As Integer, m As Integer, nFlag As Boolean
        nFlag = True
        If UBound(iPts) < 2 Then Exit Sub
        Do While nFlag
            nFlag = False
            For n = 1 To UBound(iPts) - 1
                If GetDistance(iPts(n), iPts(n + 1)) = 0 Then
                    ' When the duplicate is the last element, nothing needs shifting and the ReDim
                    ' alone drops it.
                    If n + 1 < UBound(iPts) Then
                        For m = n + 1 To UBound(iPts) - 1
                            iPts(m) = iPts(m + 1)
                        Next m
                    End If
                    ReDim Preserve iPts(UBound(iPts) - 1)
                    ' The scan restarts after every removal because the array bounds have changed.
                    nFlag = True
                    Exit For
                End If
            Next n
        Loop
    End Sub


    ''' <summary>
    ''' Replaces each selected arc with straight Feed pieces from ArcToGeometry and copies
    ''' everything else with Selected cleared; the pieces keep the arc's Selected flag. The result
    ''' is rebuilt in nFile from slot 1 and then assigned to iFile.
    ''' </summary>
    Public Sub BreakArcs(ByRef iFile() As GeometryEntity, Optional aRes As Double = 0)
        Dim n As Integer, dDistToler As Double, gObj As GeometryEntity
        Dim nFile(0) As GeometryEntity,
            nObjCount As Integer = 0

        ' A zero aRes means the preference applies: ArcResolution 90 gives a tolerance of 0.01;
        ' 100 gives 0, which ArcToGeometry raises to 0.0001.
        If aRes = 0 Then
            dDistToler = (100 - PREFS.ArcResolution) / 1000
        Else
            dDistToler = aRes
        End If
        For n = 1 To UBound(iFile)
            gObj = iFile(n)
            If gObj.Selected And (gObj.Type = entType.CWArc Or gObj.Type = entType.CCWArc) Then
                ' ArcToGeometry appends after nFile's current last entry and trims it, so the
                ' count is resynchronised from its upper bound.
                ArcToGeometry(nFile, gObj, dDistToler)
                nObjCount = UBound(nFile)
            Else
                gObj.Selected = False
                nObjCount += 1
                ReDim Preserve nFile(nObjCount)
                nFile(nObjCount) = gObj
            End If
        Next n
        ReDim Preserve nFile(nObjCount)
        iFile = nFile
    End Sub


    ''' <summary>
    ''' Appends Feed chords approximating iObj after the current last entry of iFile. Each chord's
    ''' sagitta equals dResolution, clamped to 0.0001–0.1, so the step angle is 2·acos((r − s)/r).
    ''' For r = 1 and s = 0.01 that is 2·acos(0.99) ≈ 0.283 radians, about 22 steps per full turn. A
    ''' final chord to the exact arc end is added whenever the stepping stops short.
    ''' </summary>
    Public Sub ArcToGeometry(ByRef iFile() As GeometryEntity, iObj As GeometryEntity, dResolution As Double)
        Dim dStartAngle As Double, dEndAngle As Double, dAngle As Double, dAngleIncr As Double, dRadius As Double
        Dim nObjIndex As Integer, gObj As GeometryEntity

        gObj = iObj
        dRadius = gObj.Radius()
        nObjIndex = UBound(iFile)
        dStartAngle = GetAngle(gObj.Center, gObj.StartPt)
        dEndAngle = GetAngle(gObj.Center, gObj.EndPt)
        dAngle = dStartAngle
        ' A zero radius is replaced with 0.0001 so that the division below is defined.
        If dRadius = 0 Then dRadius = 0.0001
        dAngleIncr = dResolution
        If dAngleIncr < 0.0001 Then dAngleIncr = 0.0001
        If dAngleIncr > 0.1 Then dAngleIncr = 0.1
        ' Cos and Sin use the angles directly, so the step and the angles from GetAngle are
        ' handled as radians throughout.
        dAngleIncr = Math.Abs(2 * ArcCosine(((dRadius - dAngleIncr) / dRadius)))
        If dAngleIncr = 0 Then dAngleIncr = RadCnvt '1 degree
        ' The arc's end is set to its start, so the first chord begins at the arc's start point.
        gObj.EndPt = iObj.StartPt
        ' A CW arc walks downward in angle. When the start angle is not above the end angle, the
        ' sweep passes through 0: the first loop steps down to 0, then TwoPI is added and stepping
        ' continues down to the end angle.
        If gObj.Type = entType.CWArc Then
            dAngle -= dAngleIncr
            If dStartAngle <= dEndAngle Then
                Do While Not dAngle < 0
                    gObj.StartPt = gObj.EndPt
                    gObj.EndPt.X = gObj.Center.X + Math.Cos(dAngle) * dRadius
                    gObj.EndPt.Y = gObj.Center.Y + Math.Sin(dAngle) * dRadius
                    nObjIndex += 1
                    If nObjIndex > UBound(iFile) Then ReDim Preserve iFile(nObjIndex + 100)
                    iFile(nObjIndex) = gObj
                    iFile(nObjIndex).Type = entType.Feed
                    dAngle -= dAngleIncr
                Loop
                dAngle += TwoPI
            End If
            Do While Not dAngle < dEndAngle
                gObj.StartPt = gObj.EndPt
                gObj.EndPt.X = gObj.Center.X + Math.Cos(dAngle) * dRadius
                gObj.EndPt.Y = gObj.Center.Y + Math.Sin(dAngle) * dRadius
                nObjIndex += 1
                If nObjIndex > UBound(iFile) Then
                    ReDim Preserve iFile(nObjIndex + 100)
                End If
                iFile(nObjIndex) = gObj
                iFile(nObjIndex).Type = entType.Feed
                dAngle -= dAngleIncr
            Loop
        Else
            dAngle += dAngleIncr
            ' CCW mirrors the CW case: a sweep passing through TwoPI steps up to TwoPI first, then
            ' TwoPI is subtracted before continuing to the end angle.
            If dStartAngle >= dEndAngle Then
                Do While Not dAngle > TwoPI
                    gObj.StartPt = gObj.EndPt
                    gObj.EndPt.X = gObj.Center.X + Math.Cos(dAngle) * dRadius
                    gObj.EndPt.Y = gObj.Center.Y + Math.Sin(dAngle) * dRadius
                    nObjIndex += 1
                    If nObjIndex > UBound(iFile) Then
                        ReDim Preserve iFile(nObjIndex + 100)
                    End If
                    iFile(nObjIndex) = gObj
                    iFile(nObjIndex).Type = entType.Feed
                    dAngle += dAngleIncr
                Loop
                dAngle -= TwoPI
            End If
            Do While Not dAngle > dEndAngle
                gObj.StartPt = gObj.EndPt
                gObj.EndPt.X = gObj.Center.X + Math.Cos(dAngle) * dRadius
                gObj.EndPt.Y = gObj.Center.Y + Math.Sin(dAngle) * dRadius
                nObjIndex += 1
                If nObjIndex > UBound(iFile) Then
                    ReDim Preserve iFile(nObjIndex + 100)
                End If
                iFile(nObjIndex) = gObj
                iFile(nObjIndex).Type = entType.Feed
                dAngle += dAngleIncr
            Loop
        End If
        ' The closing chord is added only when the last step ended more than 0.0001 from the arc's
        ' true end.
        If GetDistance(gObj.EndPt, iObj.EndPt) > 0.0001 Then
            gObj.StartPt = gObj.EndPt
            gObj.EndPt = iObj.EndPt
            nObjIndex += 1
            If nObjIndex > UBound(iFile) Then
                ReDim Preserve iFile(nObjIndex + 100)
            End If
            iFile(nObjIndex) = gObj
            iFile(nObjIndex).Type = entType.Feed
        End If
        ' Trims the 100-entry growth blocks back to the last chord written.
        ReDim Preserve iFile(nObjIndex)
    End Sub


    ''' <summary>
    ''' Marks each later entry that duplicates an earlier one, then passes the marks to
    ''' DeleteSelected. Lines are compared to lines and arcs to arcs, never a line to an arc, all
    ''' within 0.001. Pairs are compared with n below m, so the earlier copy survives.
    ''' </summary>
    Public Sub RemoveDuplicates(ByRef iFile() As GeometryEntity)
        ' Remove duplicate objects from the same location
        Dim n As Integer, m As Integer, gObj As GeometryEntity
        Dim SW As New Stopwatch
        SW.Start()

        For n = 1 To UBound(iFile)
            gObj = iFile(n)
            For m = n To UBound(iFile)
                If Not iFile(m).Selected And Not m = n Then
                    ' Relies on the enum order: every type below CCWArc is compared as a line. A
                    ' line matches when its endpoints agree in the same order or swapped.
                    If gObj.Type < entType.CCWArc And iFile(m).Type < entType.CCWArc Then
                        'Both lines or feeds
                        If (GetDistance(gObj.StartPt, iFile(m).StartPt) < 0.001) And (GetDistance(gObj.EndPt, iFile(m).EndPt) < 0.001) Then
                            iFile(m).Selected = True
                        End If
                        If (GetDistance(gObj.StartPt, iFile(m).EndPt) < 0.001) And (GetDistance(gObj.EndPt, iFile(m).StartPt) < 0.001) Then
                            iFile(m).Selected = True
                        End If
                    ElseIf gObj.Type > entType.Feed And iFile(m).Type > entType.Feed Then
                        ' Arcs must share a centre. The same type then needs matching start and
                        ' end angles; opposite types need the angles swapped, because a CW arc
                        ' traversed backward covers the same curve as a CCW arc.
                        If GetDistance(gObj.Center, iFile(m).Center) < 0.001 Then
                            If gObj.Type = iFile(m).Type Then
                                If Math.Abs(GetAngle(gObj.Center, gObj.StartPt) - GetAngle(iFile(m).Center, iFile(m).StartPt)) < 0.001 Then
                                    If Math.Abs(GetAngle(gObj.Center, gObj.EndPt) - GetAngle(iFile(m).Center, iFile(m).EndPt)) < 0.001 Then
                                        If Math.Abs(GetSweepAngle(gObj) - GetSweepAngle(iFile(m))) < 0.001 Then
                                            If Math.Abs(GetDistance(gObj.Center, gObj.StartPt) - GetDistance(iFile(m).Center, iFile(m).StartPt)) < 0.001 Then
                                                iFile(m).Selected = True
                                            End If
                                        End If
                                    End If
                                End If
                            Else
                                ' A reversed arc's start angle is compared with the other arc's
                                ' end angle and vice versa, with sweep and radius checked as in
                                ' the same-direction case.
                                If Math.Abs(GetAngle(gObj.Center, gObj.StartPt) - GetAngle(iFile(m).Center, iFile(m).EndPt)) < 0.001 Then
                                    If Math.Abs(GetAngle(gObj.Center, gObj.EndPt) - GetAngle(iFile(m).Center, iFile(m).StartPt)) < 0.001 Then
                                        If Math.Abs(GetSweepAngle(gObj) - GetSweepAngle(iFile(m))) < 0.001 Then
                                            If Math.Abs(GetDistance(gObj.Center, gObj.StartPt) - GetDistance(iFile(m).Center, iFile(m).StartPt)) < 0.001 Then
                                                iFile(m).Selected = True
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            Next m
        Next n
        DeleteSelected(iFile)
    End Sub


    ''' <summary>
    ''' A point within 0.0001 of any vertex counts as inside. Otherwise three rays in random
    ''' directions are cast from the point, and each ray with an odd crossing count votes inside;
    ''' two or more votes out of three mean inside.
    ''' </summary>
    Public Function IsPointInsideProfile(iPt As dPoint, iFile() As GeometryEntity) As Boolean
        ' Test if the specified point is inside the perimeter defined in iFile
        ' Looks like straight line test is successful as long as we have a fairly curvy
        ' profile.  Otherwise, the SweepAngle tests fail.
        Dim n As Integer, dInsideCount As Double
        Dim dA As Double
        Dim gTestLine As New GeometryEntity(entType.Feed, iPt, iPt)

        For n = 1 To UBound(iFile)
            If GetDistance(iFile(n).StartPt, iPt) < 0.0001 Or GetDistance(iFile(n).EndPt, iPt) < 0.0001 Then Return True
        Next n

        ' Randomize seeds from the system timer, so a point on the edge of the tolerance may get
        ' different answers on different calls.
        Randomize()

        ' Each ray is a Feed from the point out to 999999 units along a random angle.
        For n = 1 To 3
            dA = Rnd() * TwoPI
            gTestLine.EndPt.X = gTestLine.StartPt.X + Math.Cos(dA) * 999999
            gTestLine.EndPt.Y = gTestLine.StartPt.Y + Math.Sin(dA) * 999999
            ' And 1 keeps the lowest bit of the crossing count, so the condition holds exactly for
            ' odd counts.
            If NumProfileIntersections(gTestLine, iFile) And 1 Then dInsideCount += 1
        Next
        ' With three rays the ratio is 0, 1/3, 2/3 or 1, so at least two odd rays are needed.
        If (dInsideCount / 3) >= 0.5 Then
            Return True
        Else
            Return False
        End If
    End Function


    ''' <summary>
    ''' Same 0.0001 vertex test that IsPointInsideProfile applies before casting rays.
    ''' </summary>
    Public Function IsPointOnVertex(iPt As dPoint, rFile() As GeometryEntity) As Boolean
        'Test if the specified point is one of the start/end vertex points of the profile
        Dim n As Integer
        For n = 1 To UBound(rFile)
            If GetDistance(rFile(n).StartPt, iPt) < 0.0001 Or GetDistance(rFile(n).EndPt, iPt) < 0.0001 Then Return True
        Next n
        Return False
    End Function


    ''' <summary>
    ''' Rapid entities count as lines, and any type other than a line or an arc is ignored; the
    ''' tolerance is 0.0002.
    ''' </summary>
    Public Function IsPointOnProfile(iPt As dPoint, iFile() As GeometryEntity) As Boolean
        ' Test if the specified point is on any line of the perimeter defined in iFile
        Dim n As Integer
        For n = 1 To UBound(iFile)
            Select Case iFile(n).Type
                Case entType.Feed, entType.Rapid
                    If PointOnLine(iFile(n), iPt, 0.0002) Then Return True
                Case entType.CWArc, entType.CCWArc
                    If PointOnArc(iFile(n), iPt, 0.0002) Then Return True
            End Select
        Next n
        Return False
    End Function


    ''' <summary>
    ''' Any crossing between the profiles is detected first. Without crossings, containment is
    ''' decided from a single start point on each side, since no point of one profile can be inside
    ''' while another is outside. The case q inside r is checked before r inside q.
    ''' </summary>
    Public Function ProfileTest(qFile() As GeometryEntity, rFile() As GeometryEntity) As Integer
        'Returns
        '   0 if the perimeters clash
        '   1 if the perimeters do not contact
        '   2 if q is inside r
        '   3 if r is inside q
        Dim n As Integer

        ' NumProfileIntersections counts touch points within its tolerance, so profiles sharing a
        ' vertex report a clash (0).
        For n = 1 To UBound(qFile) 'Test if any very first line intersects the selected profile
            If NumProfileIntersections(qFile(n), rFile) > 0 Then
                Return 0
            End If
        Next n
        If IsPointInsideProfile(qFile(1).StartPt, rFile) Then
            Return 2
        ElseIf IsPointInsideProfile(rFile(1).StartPt, qFile) Then
            Return 3
        Else
            Return 1
        End If
    End Function


    ''' <summary>
    ''' Counts crossings between one entity and every profile entity. Line against line needs the
    ''' profile segment's ends on opposite sides of gObj, then the intersection on both segments
    ''' within 0.0001. Line or arc against an arc uses GetLAIntersect or GetAAIntersect at 0.0002.
    ''' When gObj is an arc, Rapid profile entities are not tested.
    ''' </summary>
    Public Function NumProfileIntersections(gObj As GeometryEntity, iFile() As GeometryEntity) As Integer
        'This function will return the number of intersections between the profile and object gObj
        Dim pPt1 As dPoint, pPt2 As dPoint
        Dim gLine1 As GeometryEntity, gLine2 As GeometryEntity
        Dim gArc1 As GeometryEntity, gArc2 As GeometryEntity
        Dim nSects As Integer = 0, n As Integer, nIntersects As Integer = 0

        If UBound(iFile) < 1 Then Return 0

        Select Case gObj.Type
            Case entType.Feed, entType.Rapid
                gLine1 = gObj
                For n = 1 To UBound(iFile)
                    Select Case iFile(n).Type
                        Case entType.Feed, entType.Rapid
                            'Test if line intersects the selected profile
                            gLine2 = iFile(n)
                            ' The side test is a cheap reject: if both ends lie on the same side,
                            ' the segments cannot cross.
                            If Not (IsLeft(gLine1, gLine2.StartPt) = IsLeft(gLine1, gLine2.EndPt)) Then
                                LineIntersect(gLine1, gLine2, pPt1)
                                If PointOnLine(gLine1, pPt1, 0.0001) And PointOnLine(gLine2, pPt1, 0.0001) Then nIntersects += 1
                            End If
                        Case entType.CWArc, entType.CCWArc
                            gArc1 = iFile(n)
                            nSects = GetLAIntersect(gLine1, gArc1, pPt1, pPt2)
                            ' As the handling shows, a result of 1 carries two candidate points
                            ' and each is checked separately, while 2 carries one point in pPt1.
                            If nSects = 1 Then
                                If PointOnLine(gLine1, pPt1, 0.0002) And PointOnArc(gArc1, pPt1, 0.0002) Then nIntersects += 1
                                If PointOnLine(gLine1, pPt2, 0.0002) And PointOnArc(gArc1, pPt2, 0.0002) Then nIntersects += 1
                            ElseIf nSects = 2 Then
                                If PointOnLine(gLine1, pPt1, 0.0002) And PointOnArc(gArc1, pPt1, 0.0002) Then
                                    nIntersects += 1
                                End If
                            End If
                    End Select
                Next
            Case entType.CWArc, entType.CCWArc
                gArc1 = gObj
                For n = 1 To UBound(iFile)
                    Select Case iFile(n).Type
                        ' Only Feed entities are tested against an arc gObj here; Rapid entities
                        ' fall through this Select.
                        Case entType.Feed
                            gLine1 = iFile(n)
                            nSects = GetLAIntersect(gLine1, gArc1, pPt1, pPt2)
                            If nSects = 1 Then
                                If PointOnLine(gLine1, pPt1, 0.0002) And PointOnArc(gArc1, pPt1, 0.0002) Then nIntersects += 1
                                If PointOnLine(gLine1, pPt2, 0.0002) And PointOnArc(gArc1, pPt2, 0.0002) Then nIntersects += 1
                            ElseIf nSects = 2 Then
                                If PointOnLine(gLine1, pPt1, 0.0002) And PointOnArc(gArc1, pPt1, 0.0002) Then
                                    nIntersects += 1
                                End If
                            End If
                        Case entType.CWArc, entType.CCWArc
                            gArc2 = iFile(n)
                            nSects = GetAAIntersect(gArc1, gArc2, pPt1, pPt2)
                            If nSects = 1 Then
                                If PointOnArc(gArc1, pPt1, 0.0002) And PointOnArc(gArc2, pPt1, 0.0002) Then   'make sure Pt1 is on both arcs
                                    nIntersects += 1
                                End If
                                If PointOnArc(gArc1, pPt2, 0.0002) And PointOnArc(gArc2, pPt2, 0.0002) Then
                                    nIntersects += 1
                                End If
                            ElseIf nSects = 2 Then
                                If PointOnArc(gArc1, pPt1, 0.0002) And PointOnArc(gArc2, pPt1, 0.0002) Then 'make sure Pt1 is on both arcs
                                    nIntersects += 1
                                End If
                            End If
                    End Select
                Next
        End Select

        Return nIntersects
    End Function


    ''' <summary>
    ''' Collects the points where the line iObj meets the profile. Only the profile entity is
    ''' checked for containing the point, so iObj acts as its whole unbounded line. The points are
    ''' stored from index 1, sorted by distance from iObj's start as SortPoints orders them for
    ''' sDir, and copied into rPts.
    ''' </summary>
    Public Function GetProfileIntersections(iObj As GeometryEntity, iFile() As GeometryEntity, ByRef rPts() As dPoint, sDir As Boolean) As Integer
        'This function will return the number of intersections between the profile and object gObj
        Dim Pt1 As dPoint, Pt2 As dPoint, gLine1 As GeometryEntity, gArc1 As GeometryEntity
        Dim nSects As Integer, n As Integer, nIntersects As Integer = 0, pPts(0) As dPoint

        If UBound(iFile) < 1 Then Return 0

        For n = 1 To UBound(iFile)
            Select Case iFile(n).Type
                Case entType.Feed, entType.Rapid
                    'Test if line intersects the selected profile
                    gLine1 = iFile(n)
                    ' The profile segment must straddle iObj's line; parallel or one-sided
                    ' segments add nothing.
                    If Not (IsLeft(iObj, gLine1.StartPt) = IsLeft(iObj, gLine1.EndPt)) Then
                        LineIntersect(iObj, gLine1, Pt1)
                        ' Line crossings are stored without the duplicate check that the arc
                        ' points receive below.
                        If PointOnLine(gLine1, Pt1, 0.0001) Then
                            nIntersects += 1
                            ReDim Preserve pPts(nIntersects)
                            pPts(nIntersects) = Pt1
                        End If
                    End If
                Case entType.CWArc, entType.CCWArc
                    gArc1 = iFile(n)
                    nSects = GetLAIntersect(iObj, gArc1, Pt1, Pt2)
                    If nSects = 1 Then
                        If PointOnArc(gArc1, Pt1, 0.0002) Then
                            ' An arc point within 0.0005 of the last stored point is taken as the
                            ' same crossing found on the neighbouring entity. Only the last stored
                            ' point is compared, and the first one found is always kept.
                            If nIntersects = 0 OrElse GetDistance(Pt1, pPts(nIntersects)) > 0.0005 Then
                                nIntersects += 1
                                ReDim Preserve pPts(nIntersects)
                                pPts(nIntersects) = Pt1
                            End If
                        End If
                        If PointOnArc(gArc1, Pt2, 0.0002) Then
                            If nIntersects = 0 OrElse GetDistance(Pt2, pPts(nIntersects)) > 0.0005 Then
                                nIntersects += 1
                                ReDim Preserve pPts(nIntersects)
                                pPts(nIntersects) = Pt2
                            End If
                        End If
                    ElseIf nSects = 2 Then
                        ' Let's ignore tangent point touches, shouldn't affect the operation for now
                    End If
            End Select
        Next
        ' Slot 0 of pPts is never filled, and SortPoints leaves it untouched.
        SortPoints(pPts, iObj.StartPt, sDir)
        ' rPts gets a copy, so later sorting or edits by the caller do not affect pPts.
        rPts = pPts.Clone()

        Return nIntersects
    End Function


    ''' <summary>
    ''' Counts genuine intersection points between two entities within dChop (0.00005) and orders
    ''' them in Pt1 and Pt2. With one point, Pt1 holds it; with two, Pt1 is the one met first along
    ''' the arc from its start, unless Pt1 sits on the arc's end. A Rapid second entity, or an arc
    ''' paired with a Rapid, gives 0.
    ''' </summary>
    Public Function NumObjectIntersections(gObj1 As GeometryEntity, gObj2 As GeometryEntity, ByRef Pt1 As dPoint, ByRef Pt2 As dPoint) As Integer
        'This function will return the number of intersections between the two objects

        Dim nIntersects As Integer, nSects As Integer, pTemp As dPoint, dChop As Double = 0.00005

        Select Case gObj1.Type
            Case entType.Feed, entType.Rapid
                Select Case gObj2.Type
                    ' Against a line, LineIntersect's result gates the check, and both segments
                    ' must contain the point.
                    Case entType.Feed
                        'Test if line intersects the selected profile
                        If LineIntersect(gObj1, gObj2, Pt1) Then
                            If PointOnLine(gObj1, Pt1, dChop) And PointOnLine(gObj2, Pt1, dChop) Then nIntersects += 1
                        End If
                    Case entType.CCWArc, entType.CWArc
                        nSects = GetLAIntersect(gObj1, gObj2, Pt1, Pt2)
                        ' Both candidates from GetLAIntersect are checked, so nIntersects can
                        ' reach 2 here.
                        If nSects = 1 Then
                            If PointOnLine(gObj1, Pt1, dChop) And PointOnArc(gObj2, Pt1, dChop) Then nIntersects += 1
                            If PointOnLine(gObj1, Pt2, dChop) And PointOnArc(gObj2, Pt2, dChop) Then nIntersects += 1
                            ' When only the second candidate is real, swapping moves it into Pt1
                            ' so callers can always read Pt1.
                            If nIntersects = 1 Then
                                If PointOnLine(gObj1, Pt2, dChop) And PointOnArc(gObj2, Pt2, dChop) Then
                                    pTemp = Pt1
                                    Pt1 = Pt2
                                    Pt2 = pTemp
                                End If
                            ElseIf nIntersects = 2 Then
                                ' A point on the arc's end is moved to Pt2; otherwise the point
                                ' with the smaller sweep from the arc start, per GetSweepAngle2,
                                ' is put first.
                                If GetDistance(gObj2.EndPt, Pt1) < dChop Then
                                    pTemp = Pt1
                                    Pt1 = Pt2
                                    Pt2 = pTemp
                                ElseIf GetSweepAngle2(gObj2, Pt2) < GetSweepAngle2(gObj2, Pt1) Then
                                    pTemp = Pt1
                                    Pt1 = Pt2
                                    Pt2 = pTemp
                                End If
                            End If
                        ElseIf nSects = 2 Then
                            If PointOnLine(gObj1, Pt1, dChop) And PointOnArc(gObj2, Pt1, dChop) Then nIntersects += 1
                        End If
                End Select
            Case entType.CWArc, entType.CCWArc
                Select Case gObj2.Type
                    Case entType.Feed
                        nSects = GetLAIntersect(gObj2, gObj1, Pt1, Pt2)
                        If nSects = 1 Then
                            If PointOnLine(gObj2, Pt1, dChop) And PointOnArc(gObj1, Pt1, dChop) Then nIntersects += 1
                            If PointOnLine(gObj2, Pt2, dChop) And PointOnArc(gObj1, Pt2, dChop) Then nIntersects += 1
                            If nIntersects = 1 Then
                                If PointOnLine(gObj2, Pt2, dChop) And PointOnArc(gObj1, Pt2, dChop) Then
                                    pTemp = Pt1
                                    Pt1 = Pt2
                                    Pt2 = pTemp
                                End If
                            ElseIf nIntersects = 2 Then
                                If GetDistance(gObj1.EndPt, Pt1) < 0.0001 Then
                                    pTemp = Pt1
                                    Pt1 = Pt2
                                    Pt2 = pTemp
                                ElseIf GetSweepAngle2(gObj1, Pt2) < GetSweepAngle2(gObj1, Pt1) Then
                                    pTemp = Pt1
                                    Pt1 = Pt2
                                    Pt2 = pTemp
                                End If
                            End If
                        ElseIf nSects = 2 Then
                            If PointOnLine(gObj2, Pt1, dChop) And PointOnArc(gObj1, Pt1, dChop) Then nIntersects += 1
                        End If
                    Case entType.CWArc, entType.CCWArc
                        nSects = GetAAIntersect(gObj1, gObj2, Pt1, Pt2)
                        If nSects = 1 Then
                            If PointOnArc(gObj1, Pt1, dChop) And PointOnArc(gObj2, Pt1, dChop) Then nIntersects += 1
                            If PointOnArc(gObj1, Pt2, dChop) And PointOnArc(gObj2, Pt2, dChop) Then nIntersects += 1
                            If nIntersects = 1 Then
                                If PointOnArc(gObj1, Pt2, dChop) And PointOnArc(gObj2, Pt2, dChop) Then
                                    pTemp = Pt1
                                    Pt1 = Pt2
                                    Pt2 = pTemp
                                End If
                            ElseIf nIntersects = 2 Then
                                If GetDistance(gObj1.EndPt, Pt1) < dChop Then
                                    pTemp = Pt1
                                    Pt1 = Pt2
                                    Pt2 = pTemp
                                ElseIf GetSweepAngle2(gObj1, Pt2) < GetSweepAngle2(gObj1, Pt1) Then
                                    pTemp = Pt1
                                    Pt1 = Pt2
                                    Pt2 = pTemp
                                End If
                            End If
                        ElseIf nSects = 2 Then
                            If PointOnArc(gObj1, Pt1, dChop) And PointOnArc(gObj2, Pt1, dChop) Then nIntersects += 1
                        End If
                End Select
        End Select

        Return nIntersects
    End Function


    ''' <summary>
    ''' Clears Selected on both profiles and proceeds only if ProfileTest reports a crossing. Each
    ''' profile is split at the crossings, and pieces are then marked for DeleteSelected by whether
    ''' both ends lie inside the other profile. Mode 1 deletes the inside pieces of both profiles.
    ''' Mode 2 keeps iFile's inside pieces and jFile's inside pieces. Mode 3 deletes iFile's inside
    ''' pieces and keeps jFile's inside pieces.
    ''' </summary>
    Public Sub JoinProfiles(ByRef iFile() As GeometryEntity, ByRef jFile() As GeometryEntity, bJoin As Integer)
        'Given two line-chained profiles in iFile and jFile, we intersect the lines and
        'remove any objects within the profile that share the same space.  If bJoin is 1,
        'combine the two profiles, if bJoin is 2, then subtract profile jFile = jFile - iFile
        Dim n As Integer, pPt As dPoint, bINFlag As Boolean, bOUTFlag As Boolean

        ' Both profiles must close; otherwise nothing is changed, not even the Selected flags.
        If Not IsGoodProfile(iFile) Or Not IsGoodProfile(jFile) Then Exit Sub

        For n = 1 To UBound(iFile)
            iFile(n).Selected = False
        Next
        For n = 1 To UBound(jFile)
            jFile(n).Selected = False
        Next
        ' Non-crossing profiles (results 1, 2 and 3) leave both arrays untouched apart from the
        ' cleared marks.
        If ProfileTest(iFile, jFile) > 0 Then Exit Sub

        'Split all the objects in iFile with the objects in jFile
        SplitProfiles(iFile, jFile)

        'Test for objects in iFile falling inside or outside of jFile
        bINFlag = IsPointInsideProfile(iFile(1).StartPt, jFile)
        ' Each entity is classified by both of its end points; a piece counts as inside only when
        ' both are inside.
        bOUTFlag = IsPointInsideProfile(iFile(1).EndPt, jFile)
        Select Case bJoin
            Case 1, 3 'Join
                iFile(1).Selected = bINFlag And bOUTFlag
            Case 2 'Subtract
                iFile(1).Selected = Not (bINFlag And bOUTFlag)
        End Select
        For n = 2 To UBound(iFile)
            ' Reusing the previous end result assumes that each entity starts where the one before
            ' it ends, which holds for a line-chained profile.
            bINFlag = bOUTFlag
            bOUTFlag = IsPointInsideProfile(iFile(n).EndPt, jFile)
            Select Case bJoin
                Case 1, 3 'Join
                    iFile(n).Selected = (bINFlag And bOUTFlag)
                Case 2 'Subtract
                    iFile(n).Selected = Not (bINFlag And bOUTFlag)
            End Select
        Next
        For n = 1 To UBound(iFile)
            Select Case bJoin
                Case 1, 3     'Join
                    ' After splitting, many pieces end on the other profile's vertices, which
                    ' IsPointInsideProfile always reports as inside. When both ends are such
                    ' vertices, the piece's midpoint decides instead.
                    If IsPointOnVertex(iFile(n).StartPt, jFile) And IsPointOnVertex(iFile(n).EndPt, jFile) Then
                        pPt = iFile(n).MidPoint
                        iFile(n).Selected = IsPointInsideProfile(pPt, jFile)
                    End If
                Case 2 'Subtract
                    If IsPointOnVertex(iFile(n).StartPt, jFile) And IsPointOnVertex(iFile(n).EndPt, jFile) Then
                        pPt = iFile(n).MidPoint
                        iFile(n).Selected = Not IsPointInsideProfile(pPt, jFile)
                    End If
            End Select
        Next

        ' The same classification is repeated for jFile against the already trimmed iFile.
        bINFlag = IsPointInsideProfile(jFile(1).StartPt, iFile)
        bOUTFlag = IsPointInsideProfile(jFile(1).EndPt, iFile)
        ' Mode 3 groups with subtract here but with join for iFile above; that is what makes its
        ' result differ from modes 1 and 2.
        Select Case bJoin
            Case 1 'Join
                jFile(1).Selected = bINFlag And bOUTFlag
            Case 2, 3 'Subtract
                jFile(1).Selected = Not (bINFlag And bOUTFlag)
        End Select

        For n = 2 To UBound(jFile)
            bINFlag = bOUTFlag
            bOUTFlag = IsPointInsideProfile(jFile(n).EndPt, iFile)
            Select Case bJoin
                Case 1 'Join
                    jFile(n).Selected = (bINFlag And bOUTFlag)
                Case 2, 3 'Subtract
                    jFile(n).Selected = Not (bINFlag And bOUTFlag)
            End Select
        Next
        For n = 1 To UBound(jFile)
            Select Case bJoin
                Case 1 'Join
                    If IsPointOnVertex(jFile(n).StartPt, iFile) And IsPointOnVertex(jFile(n).EndPt, iFile) Then
                        pPt = jFile(n).MidPoint
                        jFile(n).Selected = IsPointInsideProfile(pPt, iFile)
                    End If
                Case 2, 3 'Subtract
                    If IsPointOnVertex(jFile(n).StartPt, iFile) And IsPointOnVertex(jFile(n).EndPt, iFile) Then
                        pPt = jFile(n).MidPoint
                        jFile(n).Selected = Not IsPointInsideProfile(pPt, iFile)
                    End If
            End Select
        Next
        ' Deletion waits until both profiles are classified, because jFile was tested against
        ' iFile with its marked pieces still in place.
        DeleteSelected(iFile)
        DeleteSelected(jFile)
    End Sub


    ''' <summary>
    ''' Shortens gObj1 so that it ends at its intersection with gObj2 and returns the remainder in
    ''' nObj. nObj is copied from gObj1 before any change, so it keeps the original end. When two
    ''' intersections exist, the one at gObj1's start is skipped; otherwise the one nearer the start
    ''' is chosen, by distance for a line and by sweep from the start for an arc.
    ''' </summary>
    Private Sub SplitTwoObjects(ByRef gObj1 As GeometryEntity, ByRef gObj2 As GeometryEntity, ByRef nObj As GeometryEntity)
        'Takes two profile objects as input, splits gObj1, adds the new object to nObj
        Dim pPt1 As dPoint, pPt2 As dPoint, nSects As Integer
        Dim gLine1 As GeometryEntity
        Dim gArc1 As GeometryEntity, dChop As Double = 0.00005

        ' nObj still holds the original end point; only its start is moved to the cut below.
        nObj = gObj1
        Select Case gObj1.Type
            Case entType.Feed, entType.Rapid
                Select Case gObj2.Type
                    Case entType.Feed, entType.Rapid
                        ' For two lines, LineIntersect's result decides whether a cut is made at
                        ' all.
                        If LineIntersect(gObj1, gObj2, pPt1) Then
                            gObj1.EndPt = pPt1
                            nObj.StartPt = gObj1.EndPt
                        End If
                    Case entType.CWArc, entType.CCWArc
                        gLine1 = gObj1
                        gArc1 = gObj2
                        nSects = GetLAIntersect(gLine1, gArc1, pPt1, pPt2)
                        If nSects = 1 Then
                            If PointOnLine(gLine1, pPt1, dChop) And PointOnArc(gArc1, pPt1, dChop) And
                                PointOnLine(gLine1, pPt2, dChop) And PointOnArc(gArc1, pPt2, dChop) Then
                                ' A candidate lying on the line's start would produce a
                                ' zero-length piece, so the other candidate is used.
                                If GetDistance(gLine1.StartPt, pPt1) < dChop Then
                                    gObj1.EndPt = pPt2
                                ElseIf GetDistance(gLine1.StartPt, pPt2) < dChop Then
                                    gObj1.EndPt = pPt1
                                Else
                                    ' Neither point is at the start, so the nearer one is cut
                                    ' first; the farther crossing is left for a later split of
                                    ' nObj.
                                    If GetDistance(gObj1.StartPt, pPt1) < GetDistance(gObj1.StartPt, pPt2) Then
                                        gObj1.EndPt = pPt1
                                    Else
                                        gObj1.EndPt = pPt2
                                    End If
                                End If
                            ElseIf PointOnLine(gLine1, pPt1, dChop) And PointOnArc(gArc1, pPt1, dChop) Then
                                gObj1.EndPt = pPt1
                            ElseIf PointOnLine(gLine1, pPt2, dChop) And PointOnArc(gArc1, pPt2, dChop) Then
                                gObj1.EndPt = pPt2
                            End If
                            nObj.StartPt = gObj1.EndPt
                        ElseIf nSects = 2 Then
                            If PointOnLine(gLine1, pPt1, dChop) And PointOnArc(gArc1, pPt1, dChop) Then
                                gObj1.EndPt = pPt1
                            End If
                            nObj.StartPt = gObj1.EndPt
                        End If
                End Select
            Case entType.CWArc, entType.CCWArc
                Select Case gObj2.Type
                    Case entType.Feed, entType.Rapid
                        gArc1 = gObj1
                        gLine1 = gObj2
                        nSects = GetLAIntersect(gLine1, gArc1, pPt1, pPt2)
                        If nSects = 1 Then
                            If PointOnArc(gArc1, pPt1, dChop) And PointOnLine(gLine1, pPt1, dChop) And
                                PointOnArc(gArc1, pPt2, dChop) And PointOnLine(gLine1, pPt2, dChop) Then
                                If GetDistance(gArc1.StartPt, pPt1) < dChop Then
                                    gObj1.EndPt = pPt2
                                ElseIf GetDistance(gArc1.StartPt, pPt2) < dChop Then
                                    gObj1.EndPt = pPt1
                                Else
                                    ' Along an arc the order follows the sweep from its start, not
                                    ' the straight-line distance.
                                    If GetSweepAngle2(gArc1, pPt1) < GetSweepAngle2(gArc1, pPt2) Then
                                        gObj1.EndPt = pPt1
                                    Else
                                        gObj1.EndPt = pPt2
                                    End If

                                End If
                            ElseIf PointOnArc(gArc1, pPt1, dChop) And PointOnLine(gLine1, pPt1, dChop) Then
                                gObj1.EndPt = pPt1
                            ElseIf PointOnArc(gArc1, pPt2, dChop) And PointOnLine(gLine1, pPt2, dChop) Then
                                gObj1.EndPt = pPt2
                            End If
                            nObj.StartPt = gObj1.EndPt
                        ElseIf nSects = 2 Then
                            If PointOnArc(gArc1, pPt1, dChop) And PointOnLine(gLine1, pPt1, dChop) Then
                                gObj1.EndPt = pPt1
                            End If
                            nObj.StartPt = gObj1.EndPt
                        End If
                    Case entType.CWArc, entType.CCWArc
                        gArc1 = gObj1
                        nSects = GetAAIntersect(gArc1, gObj2, pPt1, pPt2)
                        If nSects = 1 Then
                            ' Only the ends of gArc1 are checked to rule out zero-length pieces,
                            ' including its end point, because an arc can cross another arc at
                            ' both of its ends.
                            If PointOnArc(gArc1, pPt1, dChop) And PointOnArc(gArc1, pPt2, dChop) Then
                                If GetDistance(gArc1.StartPt, pPt1) < dChop Then
                                    gObj1.EndPt = pPt2
                                ElseIf GetDistance(gArc1.StartPt, pPt2) < dChop Then
                                    gObj1.EndPt = pPt1
                                ElseIf GetDistance(gArc1.EndPt, pPt1) < dChop Then
                                    gObj1.EndPt = pPt2
                                ElseIf GetDistance(gArc1.EndPt, pPt2) < dChop Then
                                    gObj1.EndPt = pPt1
                                Else
                                    If GetSweepAngle2(gArc1, pPt1) < GetSweepAngle2(gArc1, pPt2) Then
                                        gObj1.EndPt = pPt1
                                    Else
                                        gObj1.EndPt = pPt2
                                    End If
                                End If
                            ElseIf PointOnArc(gArc1, pPt1, dChop) Then
                                gObj1.EndPt = pPt1
                            Else
                                gObj1.EndPt = pPt2
                            End If
                            nObj.StartPt = gObj1.EndPt
                        ElseIf nSects = 2 Then
                            If PointOnArc(gArc1, pPt1, dChop) Then
                                gObj1.EndPt = pPt1
                            End If
                            nObj.StartPt = gObj1.EndPt
                        End If
                End Select
        End Select
    End Sub


    ''' <summary>
    ''' Splits each iFile entity at its interior crossings with jFile, then each jFile entity at its
    ''' crossings with iFile, so both profiles end up broken at every shared crossing point. It only
    ''' acts when both profiles close and ProfileTest reports a crossing. Progress runs from 0 to 50
    ''' in the first phase and 50 to 100 in the second.
    ''' </summary>
    Public Sub SplitProfiles(ByRef iFile() As GeometryEntity, ByRef jFile() As GeometryEntity)
        'For each object in iFile, split any other objects that fall within its bounds.
        Dim n As Integer, m As Integer, pPt1 As dPoint, pPt2 As dPoint, nObj As GeometryEntity
        Dim iStartCount As Integer, jStartCount As Integer
        Dim refDuration As Single = 100
        Dim SW As Stopwatch
        SW = Stopwatch.StartNew()

        If Not IsGoodProfile(iFile) Or Not IsGoodProfile(jFile) Then Exit Sub
        iStartCount = UBound(iFile)
        jStartCount = UBound(jFile)
        For n = 1 To UBound(iFile)
            iFile(n).Selected = False
        Next
        For n = 1 To UBound(jFile)
            jFile(n).Selected = False
        Next
        ' Only crossing profiles (result 0) are split; nested or separate ones are returned
        ' unchanged.
        If ProfileTest(iFile, jFile) > 0 Then Exit Sub
        frmProgress.Message = "Split profiles ... %"
        frmProgress.Show()
        n = 1
        Do
            For m = 1 To UBound(jFile)
                ' The split is repeated for the same n against the later m, because iFile(n) has
                ' just been shortened and its remainder now sits in the inserted entity.
                Select Case NumObjectIntersections(iFile(n), jFile(m), pPt1, pPt2)
                    Case 1
                        ' A crossing within 0.0001 of either end needs no split and would only
                        ' create a zero-length piece.
                        If GetDistance(iFile(n).StartPt, pPt1) > 0.0001 And GetDistance(iFile(n).EndPt, pPt1) > 0.0001 Then
                            SplitTwoObjects(iFile(n), jFile(m), nObj)
                            InsertObject(iFile, nObj, n)
                        End If
                    Case 2  'Two intersections between iFile(n) and jFile(m)
                        If GetDistance(iFile(n).StartPt, pPt1) < 0.0001 Then
                            If GetDistance(iFile(n).EndPt, pPt1) > 0.0001 And GetDistance(iFile(n).EndPt, pPt2) > 0.0001 Then
                                SplitTwoObjects(iFile(n), jFile(m), nObj)
                                InsertObject(iFile, nObj, n)
                            End If
                        ElseIf GetDistance(iFile(n).StartPt, pPt2) < 0.0001 Then
                            If GetDistance(iFile(n).EndPt, pPt1) > 0.0001 And GetDistance(iFile(n).EndPt, pPt2) > 0.0001 Then
                                SplitTwoObjects(iFile(n), jFile(m), nObj)
                                InsertObject(iFile, nObj, n)
                            End If
                        Else
                            If GetDistance(iFile(n).StartPt, pPt1) > 0.0001 And GetDistance(iFile(n).StartPt, pPt2) > 0.0001 Then
                                If GetDistance(iFile(n).EndPt, pPt1) > 0.0001 And GetDistance(iFile(n).EndPt, pPt2) > 0.0001 Then
                                    SplitTwoObjects(iFile(n), jFile(m), nObj)
                                    InsertObject(iFile, nObj, n)
                                End If
                            End If
                        End If
                End Select
            Next
            n += 1
            If n > UBound(iFile) Then Exit Do
            ' Stops once the array has grown past five times its starting size, which bounds the
            ' work if splits keep producing new crossings.
            If UBound(iFile) > iStartCount * 5 Then
                Exit Do
            End If
            If SW.ElapsedMilliseconds > refDuration Then
                frmProgress.Value = Fix(n / UBound(iFile) * 50)
                SW.Restart()
            End If
        Loop
        ' The second phase mirrors the first for jFile, but its two-point case checks only that
        ' neither crossing sits on jFile(m)'s end.
        m = 1
        Do
            For n = 1 To UBound(iFile)
                Select Case NumObjectIntersections(jFile(m), iFile(n), pPt1, pPt2)
                    Case 1
                        If GetDistance(jFile(m).EndPt, pPt1) > 0.0001 And GetDistance(jFile(m).StartPt, pPt1) > 0.0001 Then
                            SplitTwoObjects(jFile(m), iFile(n), nObj)
                            InsertObject(jFile, nObj, m)
                        End If
                    Case 2  'Two intersections between iFile(n) and jFile(m)
                        If GetDistance(jFile(m).EndPt, pPt1) > 0.0001 And GetDistance(jFile(m).EndPt, pPt2) > 0.0001 Then
                            SplitTwoObjects(jFile(m), iFile(n), nObj)
                            InsertObject(jFile, nObj, m)
                        End If
                End Select
            Next
            m += 1
            If m > UBound(jFile) Then Exit Do
            If UBound(jFile) > jStartCount * 5 Then
                Exit Do
            End If
            If SW.ElapsedMilliseconds > refDuration Then
                frmProgress.Value = 50 + Fix(n / (UBound(iFile) + 1) * 50)
                SW.Restart()
            End If
        Loop
        frmProgress.Close()
    End Sub


    ''' <summary>
    ''' Splits every entity at its interior crossings with any other entity of the same array. After
    ''' each split, the shortened iFile(m) is scanned again from the first entity, because its new
    ''' end may change which crossings remain. The whole routine gives up after 15 seconds, leaving
    ''' the splits made so far.
    ''' </summary>
    Public Sub SplitGeometry(ByRef iFile() As GeometryEntity)
        'For each object in iFile, split any other objects that fall within its bounds.
        Dim pPt1 As dPoint, pPt2 As dPoint, n As Integer, m As Integer, nSects As Integer, nObj As GeometryEntity
        Dim gObj1 As GeometryEntity, SW As New Stopwatch, dChop As Double = 0.00005
        SW.Start()

        If UBound(iFile) = 0 Then Exit Sub
        ' UnSelectAll runs first, so marks left by earlier steps do not carry into later ones.
        UnSelectAll(iFile)

        m = 1
        Do
            gObj1 = iFile(m)
            For n = 1 To UBound(iFile)
                If Not n = m Then
                    ' A cancel only ends the current inner scan; the outer loop still advances
                    ' through the remaining entities, each scan stopping at its first candidate.
                    If CancelOperation Then Exit For
                    ' Pairs linked end to start in either direction are skipped, because their
                    ' shared point would count as an intersection and split nothing useful.
                    If GetDistance(gObj1.EndPt, iFile(n).StartPt) > dChop And GetDistance(gObj1.StartPt, iFile(n).EndPt) > dChop Then
                        nSects = NumObjectIntersections(gObj1, iFile(n), pPt1, pPt2)
                        Select Case nSects
                            Case 1  'One intersection between iFile(n) and iFile(m)
                                If GetDistance(gObj1.StartPt, pPt1) > dChop And GetDistance(gObj1.EndPt, pPt1) > dChop Then
                                    SplitTwoObjects(iFile(m), iFile(n), nObj)
                                    InsertObject(iFile, nObj, m)
                                    m = m - 1 'Re-split the original object iFile(m) against the remaining objects
                                    Exit For 'Re-try and split the original object iFile(m) with the updated file
                                End If
                            Case 2  'Two intersections between iFile(n) and iFile(m)

                                If GetDistance(gObj1.StartPt, pPt1) < dChop Then
                                    If GetDistance(gObj1.EndPt, pPt1) > dChop And GetDistance(gObj1.EndPt, pPt2) > dChop Then
                                        SplitTwoObjects(iFile(m), iFile(n), nObj)
                                        InsertObject(iFile, nObj, m)
                                        m = m - 1 'Re-split the original object iFile(m) against the remaining objects
                                        Exit For 'Re-try and split the original object iFile(m) with the updated file
                                    End If
                                ElseIf GetDistance(gObj1.StartPt, pPt2) < dChop Then
                                    If GetDistance(gObj1.EndPt, pPt1) > dChop And GetDistance(gObj1.EndPt, pPt2) > dChop Then
                                        SplitTwoObjects(iFile(m), iFile(n), nObj)
                                        InsertObject(iFile, nObj, m)
                                        m = m - 1 'Re-split the original object iFile(m) against the remaining objects
                                        Exit For 'Re-try and split the original object iFile(m) with the updated file
                                    End If
                                Else
                                    ' And binds tighter than Or, so the split happens when the
                                    ' start is clear of both points or the end is clear of both
                                    ' points.
                                    If GetDistance(gObj1.StartPt, pPt1) > dChop And GetDistance(gObj1.StartPt, pPt2) > dChop Or
                                        GetDistance(gObj1.EndPt, pPt1) > dChop And GetDistance(gObj1.EndPt, pPt2) > dChop Then
                                        SplitTwoObjects(iFile(m), iFile(n), nObj)
                                        InsertObject(iFile, nObj, m)
                                        m = m - 1 'Re-split the original object iFile(m) against the remaining objects
                                        Exit For 'Re-try and split the original object iFile(m) with the updated file
                                    End If
                                End If
                        End Select
                    End If
                End If
            Next n
            m += 1
            ' Exit Sub returns at once, without a final pass, once the 15-second limit is reached.
            If SW.ElapsedMilliseconds > 15000 Then Exit Sub
        Loop Until m > UBound(iFile)
    End Sub

End Module
