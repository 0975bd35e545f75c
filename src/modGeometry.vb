''' <summary>
''' Stores and edits 2D drawing geometry held in 1-based arrays of GeometryEntity records (lines,
''' arcs and points), and most loops skip slot 0. Many routines act on the gFile and TObjects arrays
''' directly, while overloads taking iFile ByRef do the same work on a caller's array. GetAngle
''' supplies radian directions in [0, 2π), and the sweep, arc-point, span-test and closest-distance
''' routines build on it; RotatePoint, RotateGeometry and RotateObject take degrees instead.
''' Intersection helpers return small codes that the fillet, join, trim, tangent-circle and
''' window-select routines branch on. WindowSelect writes the normalized window to SectionM and
''' SectionP, and PointInBoundary and GetLBIntersect read it, so that window must be set before they
''' run.
''' </summary>
Module modGeometry

    ''' <summary>
    ''' Box of the whole drawing, written by GetExtents (the Sub form) and GetTextExtents. mP holds
    ''' the minimum X and Y and pP the maximum.
    ''' </summary>
    Public gExtents As dExtents
    Public vExtents As dExtents
    Public eiObj As GeometryEntity

    ''' <summary>
    ''' RadCnvt turns degrees into radians when multiplied; RotatePoint and RotateObject multiply by
    ''' it, and DeselectLinesBeforeArcFit divides by it to get degrees back. hPI, PI, PIh and TwoPI
    ''' are the exact values GetAngle returns for axis-aligned directions, and GetArcBBox tests them
    ''' as the four extreme points of a circle.
    ''' </summary>
    Public Const RadCnvt As Double = 0.0174532925199433
    Public Const hPI As Double = 1.5707963267949
    Public Const PI As Double = 3.14159265358979
    Public Const PIh As Double = 4.71238898038469
    Public Const TwoPI As Double = 6.28318530717959

    ''' <summary>
    ''' Much of the module tests Type &lt; 2 to mean a straight segment (Rapid or Feed) and Type
    ''' &gt; 1 to mean an arc, so Rapid = 0, Feed = 1, CWArc = 2 and CCWArc = 3 must keep their
    ''' order. Point (4) also passes the Type &gt; 1 test.
    ''' </summary>
    Public Enum entType
        Rapid
        Feed
        CWArc
        CCWArc
        Point
        VCarve = 98
        Invalid = 99
    End Enum

    ''' <summary>
    ''' Lower-left (SectionM) and upper-right (SectionP) corners of the current selection window.
    ''' WindowSelect sets them after sorting its bounds, and PointInBoundary and GetLBIntersect test
    ''' against them.
    ''' </summary>
    Public SectionM As dPoint
    Public SectionP As dPoint

    ''' <summary>
    ''' Appends to gFile by growing it one slot per call. Existing entries, including slot 0, are
    ''' preserved, so new entities always land after the current upper bound.
    ''' </summary>
    Public Sub AddObject(ByVal gObj As GeometryEntity)

        Dim ubnd As Integer = UBound(gFile) + 1
        ReDim Preserve gFile(ubnd)
        gFile(ubnd) = gObj

    End Sub

    ''' <summary>
    ''' iIndex is the caller's last used slot. It is advanced first, and the array grows only when
    ''' that passes its upper bound, so a caller may presize the array and trim it afterward, as
    ''' BreakArc does. Example: iIndex 3 on an array with upper bound 5 writes slot 4 without a
    ''' resize.
    ''' </summary>
    Public Sub AddObject(ByRef iFile() As GeometryEntity, ByVal gObj As GeometryEntity, ByRef iIndex As Integer)

        iIndex += 1
        If iIndex > UBound(iFile) Then ReDim Preserve iFile(iIndex)
        iFile(iIndex) = gObj

    End Sub

    ''' <summary>
    ''' Compacts TObjects in place. Each unselected entry slides down to strtDex in its original
    ''' order, and the array is then cut to the number kept. Example: Selected flags False, True,
    ''' False in slots 1 to 3 move slot 3 into slot 2 and leave UBound 2. Slot 0 is never examined
    ''' or removed.
    ''' </summary>
    Public Sub DeleteSelected()

        Dim i As Integer
        Dim strtDex As Integer = 1
        For i = 1 To UBound(TObjects)
            If TObjects(i).Selected = False Then
                If i <> strtDex Then TObjects(strtDex) = TObjects(i)
                strtDex += 1
            End If
        Next i
        ReDim Preserve TObjects(strtDex - 1)

    End Sub

    ''' <summary>
    ''' The same order-keeping compaction as the TObjects form, applied to the caller's array. Slot
    ''' 0 is kept whatever its Selected flag.
    ''' </summary>
    Public Sub DeleteSelected(ByRef iFile() As GeometryEntity)

        Dim i As Integer
        Dim strtDex As Integer = 1
        For i = 1 To UBound(iFile)
            If iFile(i).Selected = False Then
                If i <> strtDex Then iFile(strtDex) = iFile(i)
                strtDex += 1
            End If
        Next i
        ReDim Preserve iFile(strtDex - 1)

    End Sub

    ''' <summary>
    ''' Puts gObj directly after position Index, shifting every entry above Index up one slot.
    ''' Example: with ubnd 4 and Index 2, slots 3 and 4 move to 4 and 5 and gObj lands in slot 3;
    ''' the entry at Index itself never moves. An Index equal to the old upper bound simply appends.
    ''' </summary>
    Public Sub InsertObject(ByRef iFile() As GeometryEntity, ByVal gObj As GeometryEntity, ByVal Index As Integer)

        Dim i As Integer
        Dim ubnd As Integer = UBound(iFile)
        ReDim Preserve iFile(ubnd + 1)
        If Index = ubnd Then
            iFile(ubnd + 1) = gObj
        Else
            For i = ubnd To Index Step -1
                iFile(i + 1) = iFile(i)
            Next i
            iFile(Index + 1) = gObj
        End If

    End Sub

    ''' <summary>
    ''' Moves every TObjects entry on layer fromIndex to layer toIndex. Selection flags are not
    ''' consulted or changed.
    ''' </summary>
    Public Sub ChangeLayer(ByVal fromIndex As Integer, ByVal toIndex As Integer)

        Dim i As Integer
        For i = 1 To UBound(TObjects)
            If TObjects(i).Layer = fromIndex Then TObjects(i).Layer = toIndex
        Next i

    End Sub

    Public Sub SelectLayer(ByVal lyrNumber As Integer)

        Dim i As Integer
        For i = 1 To UBound(TObjects)
            If TObjects(i).Layer = lyrNumber Then TObjects(i).Selected = True
        Next i

    End Sub

    Public Sub UnselectLayer(ByVal iLayerNum As Integer)

        Dim i As Integer
        For i = 1 To UBound(TObjects)
            If TObjects(i).Layer = iLayerNum Then TObjects(i).Selected = False
        Next i

    End Sub

    Public Sub SelectAll(ByRef iFile() As GeometryEntity)

        Dim i As Integer
        For i = 1 To UBound(iFile)
            iFile(i).Selected = True
        Next i

    End Sub

    Public Sub UnSelectAll()

        Dim i As Integer
        For i = 1 To UBound(TObjects)
            TObjects(i).Selected = False
        Next i

    End Sub

    Public Sub UnSelectAll(ByRef iFile() As GeometryEntity)

        Dim i As Integer
        For i = 1 To UBound(iFile)
            iFile(i).Selected = False
        Next i

    End Sub

    ''' <summary>
    ''' Counts selected gFile entries from slot 1. gFile must already be allocated, because UBound
    ''' is taken on it with no check first.
    ''' </summary>
    Public Function SelectionCount() As Integer

        Dim i As Integer
        Dim nSel As Integer = 0
        For i = 1 To UBound(gFile)
            If gFile(i).Selected = True Then nSel += 1
        Next i
        Return nSel

    End Function

    Public Function GetSelectionCount() As Integer

        ' An unallocated TObjects counts as zero selected, so UBound is never taken on Nothing.
        If IsNothing(TObjects) Then Return 0
        Dim i As Integer
        Dim nSel As Integer = 0
        For i = 1 To UBound(TObjects)
            If TObjects(i).Selected = True Then nSel += 1
        Next i
        Return nSel

    End Function

    Public Function GetSelectionCount(ByVal iFile() As GeometryEntity) As Integer

        Dim i As Integer
        Dim nSel As Integer = 0
        For i = 1 To UBound(iFile)
            If iFile(i).Selected = True Then nSel += 1
        Next i
        Return nSel

    End Function

    ''' <summary>
    ''' Clamps both indices into 1..UBound(gFile) and then counts the entries in that range whose
    ''' Selected flag is False. Example: with UBound 10, sIndex 0 and eIndex 15 become 1 and 10. If
    ''' sIndex ends above eIndex, the loop runs zero times and the result is 0.
    ''' </summary>
    Public Function GetSelectionCount(ByVal sIndex As Integer, ByVal eIndex As Integer) As Integer

        If sIndex < 1 Then sIndex = 1
        If sIndex > UBound(gFile) Then sIndex = UBound(gFile)
        If eIndex < 1 Then eIndex = 1
        If eIndex > UBound(gFile) Then eIndex = UBound(gFile)
        Dim i As Integer
        Dim nSel As Integer = 0
        For i = sIndex To eIndex
            If gFile(i).Selected = False Then nSel += 1
        Next i
        Return nSel

    End Function

    Public Sub PointToXY(ByVal iPt As dPoint, ByRef X As Double, ByRef Y As Double)

        X = iPt.X
        Y = iPt.Y

    End Sub

    Public Function ToPoint(ByVal X As Double, ByVal Y As Double) As dPoint

        Dim pPoint As dPoint
        pPoint.X = X
        pPoint.Y = Y
        Return pPoint

    End Function

    ''' <summary>
    ''' Single overload for callers holding Single values; the coordinates widen to Double in the
    ''' returned point.
    ''' </summary>
    Public Function ToPoint(ByVal X As Single, ByVal Y As Single) As dPoint

        Dim pPoint As dPoint
        pPoint.X = X
        pPoint.Y = Y
        Return pPoint

    End Function

    ''' <summary>
    ''' Writes one entity as a type tag followed by its coordinates, each followed by ", ". L marks
    ''' Rapid and Feed (start, end), AC marks CWArc and AW marks CCWArc (start, end, center), and P
    ''' marks Point (start). Any other type gives an empty string. ClipStringToGeometry reads this
    ''' format back, and a Rapid comes back as Feed.
    ''' </summary>
    Public Function ClipGeometryToString(ByVal gObj As GeometryEntity) As String

        Dim rStr As String = ""
        Dim fmtstr As String = "###0.0######"
        Select Case gObj.Type
            Case entType.Rapid, entType.Feed
                rStr = "L"
                rStr &= modMain.RegionalFormat(gObj.StartPt.X, fmtstr) & ", "
                rStr &= modMain.RegionalFormat(gObj.StartPt.Y, fmtstr) & ", "
                rStr &= modMain.RegionalFormat(gObj.EndPt.X, fmtstr) & ", "
                rStr &= modMain.RegionalFormat(gObj.EndPt.Y, fmtstr) & ", "
            Case entType.CWArc, entType.CCWArc
                If gObj.Type = entType.CWArc Then
                    rStr = "AC"
                Else
                    rStr = "AW"
                End If
                rStr &= modMain.RegionalFormat(gObj.StartPt.X, fmtstr) & ", "
                rStr &= modMain.RegionalFormat(gObj.StartPt.Y, fmtstr) & ", "
                rStr &= modMain.RegionalFormat(gObj.EndPt.X, fmtstr) & ", "
                rStr &= modMain.RegionalFormat(gObj.EndPt.Y, fmtstr) & ", "
                rStr &= modMain.RegionalFormat(gObj.Center.X, fmtstr) & ", "
                rStr &= modMain.RegionalFormat(gObj.Center.Y, fmtstr) & ", "
            Case entType.Point
                rStr = "P"
                rStr &= modMain.RegionalFormat(gObj.StartPt.X, fmtstr) & ", "
                rStr &= modMain.RegionalFormat(gObj.StartPt.Y, fmtstr) & ", "
        End Select
        Return rStr

    End Function

    ''' <summary>
    ''' Reads text in the ClipGeometryToString format. Number scanning starts at character 2 after a
    ''' one-letter tag and at 3 after a two-letter tag, and the code relies on GetValue moving
    ''' sIndex past each field so the fields are read in order. Any tag other than L or P is parsed
    ''' as an arc with six values. Its Type stays at the default (Rapid) unless the tag is AC or AW.
    ''' </summary>
    Public Function ClipStringToGeometry(ByVal gStr As String) As GeometryEntity

        Dim sIndex As Integer
        Dim ge As GeometryEntity
        If Left(gStr, 1) = "L" Then
            sIndex = 2
            ge.Type = entType.Feed
            ge.StartPt.X = modMain.GetValue(gStr, sIndex)
            ge.StartPt.Y = modMain.GetValue(gStr, sIndex)
            ge.EndPt.X = modMain.GetValue(gStr, sIndex)
            ge.EndPt.Y = modMain.GetValue(gStr, sIndex)
        ElseIf Left(gStr, 1) = "P" Then
            sIndex = 2
            ge.Type = entType.Point
            ge.StartPt.X = modMain.GetValue(gStr, sIndex)
            ge.StartPt.Y = modMain.GetValue(gStr, sIndex)
        Else
            sIndex = 3
            If Left(gStr, 2) = "AC" Then
                ge.Type = entType.CWArc
            ElseIf Left(gStr, 2) = "AW" Then
                ge.Type = entType.CCWArc
            End If
            ge.StartPt.X = modMain.GetValue(gStr, sIndex)
            ge.StartPt.Y = modMain.GetValue(gStr, sIndex)
            ge.EndPt.X = modMain.GetValue(gStr, sIndex)
            ge.EndPt.Y = modMain.GetValue(gStr, sIndex)
            ge.Center.X = modMain.GetValue(gStr, sIndex)
            ge.Center.Y = modMain.GetValue(gStr, sIndex)
        End If
        Return ge

    End Function

    ''' <summary>
    ''' Accepts the text only if four numbers can be read one after another. Each read is judged by
    ''' whether GetValue moved sIndex, and an unchanged index returns False at once. Scanning starts
    ''' at character 1, so the type tag itself is not checked, and an arc string passes after only
    ''' its first four fields.
    ''' </summary>
    Public Function ClipStringOK(ByVal gStr As String) As Boolean

        Dim rVal As Double
        Dim sIndex1 As Integer = 1
        Dim sIndex As Integer = 1
        rVal = modMain.GetValue(gStr, sIndex)
        If sIndex = sIndex1 Then Return False

        sIndex1 = sIndex
        rVal = modMain.GetValue(gStr, sIndex)
        If sIndex = sIndex1 Then Return False

        sIndex1 = sIndex
        rVal = modMain.GetValue(gStr, sIndex)
        If sIndex = sIndex1 Then Return False

        sIndex1 = sIndex
        rVal = modMain.GetValue(gStr, sIndex)
        If sIndex = sIndex1 Then Return False

        Return True

    End Function

    ''' <summary>
    ''' Computes acos through acos(x) = PI/2 - atan(x / sqrt(1 - x²)). Any |op1| of 1 or more
    ''' returns 0, including -1, where acos would be PI. BreakArc and WindowSelectArc replace that 0
    ''' with one degree. Example: 0.5 gives 1.0472, which is 60 degrees.
    ''' </summary>
    Public Function ArcCosine(ByVal op1 As Double) As Double

        If Math.Abs(op1) >= 1 Then Return 0
        Return Math.Atan(-op1 / Math.Sqrt(1 - Math.Pow(op1, 2))) + hPI

    End Function

    ''' <summary>
    ''' Direction of (DeltaX, DeltaY) in radians within [0, 2π), measured counterclockwise from +X.
    ''' Axis-aligned cases are answered before the division, so Atan never divides by a zero DeltaX,
    ''' and the zero vector gives 0. Otherwise |atan(dy/dx)| is placed in the right quadrant.
    ''' Example: (-1, -1) gives bAngle π/4, and the third-quadrant branch returns 5π/4.
    ''' </summary>
    Public Function GetAngle(ByVal DeltaX As Double, ByVal DeltaY As Double) As Double

        If DeltaX = 0 And DeltaY = 0 Then Return 0
        If DeltaY = 0 And DeltaX > 0 Then Return 0
        If DeltaX = 0 And DeltaY > 0 Then Return hPI
        If DeltaY = 0 And DeltaX < 0 Then Return PI
        If DeltaX = 0 And DeltaY < 0 Then Return PIh
        Dim bAngle As Double = Math.Abs(Math.Atan(DeltaY / DeltaX))
        If DeltaX > 0 And DeltaY > 0 Then
            Return bAngle
        ElseIf DeltaX < 0 And DeltaY > 0 Then
            Return PI - bAngle
        ElseIf DeltaX < 0 And DeltaY < 0 Then
            Return bAngle + PI
        ElseIf DeltaX > 0 And DeltaY < 0 Then
            Return TwoPI - bAngle
        End If
        Return bAngle

    End Function

    Public Function GetAngle(ByVal sPoint As dPoint, ByVal ePoint As dPoint) As Double

        Return GetAngle(ePoint.X - sPoint.X, ePoint.Y - sPoint.Y)

    End Function

    ''' <summary>
    ''' Angle at iPt2, turning counterclockwise from the ray toward iPt1 to the ray toward iPt3,
    ''' wrapped into [0, 2π). Example: iPt1 (0,0), iPt2 (1,0), iPt3 (2,0) give 0 − π = −π, which
    ''' wraps to π, so a straight run reads π (180 degrees).
    ''' </summary>
    Public Function GetRelAngle(ByVal iPt1 As dPoint, ByVal iPt2 As dPoint, ByVal iPt3 As dPoint) As Double

        Dim rAngle As Double = GetAngle(iPt2, iPt3) - GetAngle(iPt2, iPt1)
        If rAngle < 0 Then rAngle += TwoPI
        Return rAngle

    End Function

    ''' <summary>
    ''' Measures the angle at iPtE from the ray back to iPtS to the ray toward iPoint, and reports
    ''' True when it is π or more. Example: segment (0,0)-(1,0) and iPoint (2,1) give π/4 − π =
    ''' −3π/4, which wraps to 5π/4, so True: the point is left of travel. A collinear point beyond
    ''' iPtE gives exactly π and also counts as left.
    ''' </summary>
    Public Function IsLeft(ByVal iPtS As dPoint, ByVal iPtE As dPoint, ByVal iPoint As dPoint) As Boolean

        Dim rAngle As Double = GetAngle(iPtE, iPoint) - GetAngle(iPtE, iPtS)
        If rAngle < 0 Then rAngle += TwoPI
        Return rAngle >= PI

    End Function

    ''' <summary>
    ''' The same left-of-travel test, with the segment taken from iLine's StartPt and EndPt.
    ''' </summary>
    Public Function IsLeft(ByVal iLine As GeometryEntity, ByVal iPoint As dPoint) As Boolean

        Dim rAngle As Double = GetAngle(iLine.EndPt, iPoint) - GetAngle(iLine.EndPt, iLine.StartPt)
        If rAngle < 0 Then rAngle += TwoPI
        Return rAngle >= PI

    End Function

    ''' <summary>
    ''' Swaps the ends and flips CW and CCW, so an arc traces the same points backward around the
    ''' same Center. Lines and points only swap ends.
    ''' </summary>
    Public Function ReverseObjDir(ByVal iObj As GeometryEntity) As GeometryEntity

        Dim rObj As GeometryEntity = iObj
        Dim sPt As dPoint = rObj.StartPt
        rObj.StartPt = rObj.EndPt
        rObj.EndPt = sPt
        If rObj.Type = entType.CWArc Then
            rObj.Type = entType.CCWArc
        ElseIf rObj.Type = entType.CCWArc Then
            rObj.Type = entType.CWArc
        End If
        Return rObj

    End Function

    ''' <summary>
    ''' Reflects every entry from slot 1 across the infinite line through iLine. Each point is
    ''' turned 180 degrees about its foot on that line, which puts it the same distance away on the
    ''' other side. Selection is ignored, and Center is reflected for every type. Arc directions
    ''' flip because a reflection reverses orientation.
    ''' </summary>
    Public Sub MirrorGeometry(ByRef iFile() As GeometryEntity, ByVal iLine As GeometryEntity)

        Dim i As Integer
        Dim pP As dPoint
        Dim gObj As GeometryEntity

        For i = 1 To UBound(iFile)
            gObj = iFile(i)
            pP = PointPerp(iLine, gObj.StartPt)
            gObj.StartPt = RotatePoint(pP, gObj.StartPt, 180)
            pP = PointPerp(iLine, gObj.EndPt)
            gObj.EndPt = RotatePoint(pP, gObj.EndPt, 180)
            pP = PointPerp(iLine, gObj.Center)
            gObj.Center = RotatePoint(pP, gObj.Center, 180)
            If gObj.Type = entType.CWArc Then
                gObj.Type = entType.CCWArc
            ElseIf gObj.Type = entType.CCWArc Then
                gObj.Type = entType.CWArc
            End If
            iFile(i) = gObj
        Next i

    End Sub

    ''' <summary>
    ''' Translates every entry from slot 1 by sShift. Center moves only for arcs, so lines and
    ''' points keep whatever Center they already held.
    ''' </summary>
    Public Sub ShiftGeometry(ByRef iFile() As GeometryEntity, ByVal sShift As dPoint)

        Dim i As Integer
        Dim gObj As GeometryEntity
        For i = 1 To UBound(iFile)
            gObj = iFile(i)
            gObj.StartPt.X += sShift.X
            gObj.StartPt.Y += sShift.Y
            gObj.EndPt.X += sShift.X
            gObj.EndPt.Y += sShift.Y
            If gObj.Type = entType.CWArc Or gObj.Type = entType.CCWArc Then
                gObj.Center.X += sShift.X
                gObj.Center.Y += sShift.Y
            End If
            iFile(i) = gObj
        Next i

    End Sub

    ''' <summary>
    ''' Turns only selected entries about rCenter by Rangle degrees. With CopyGeometry False each
    ''' one is replaced in place; with True a rotated, unselected copy is appended and the original
    ''' stays. The For bound is fixed when the loop starts, so copies appended during the loop are
    ''' not visited again.
    ''' </summary>
    Public Sub RotateGeometry(ByRef iFile() As GeometryEntity, ByVal rCenter As dPoint, ByVal Rangle As Double, Optional ByVal CopyGeometry As Boolean = False)

        Dim i As Integer
        Dim iIndex As Integer
        Dim gObj As GeometryEntity
        For i = 1 To UBound(iFile)
            gObj = iFile(i)
            If gObj.Selected = True Then
                gObj.StartPt = RotatePoint(rCenter, gObj.StartPt, Rangle)
                gObj.EndPt = RotatePoint(rCenter, gObj.EndPt, Rangle)
                gObj.Center = RotatePoint(rCenter, gObj.Center, Rangle)
                If CopyGeometry = True Then
                    iIndex = UBound(iFile) + 1
                    ReDim Preserve iFile(iIndex)
                    iFile(iIndex) = gObj
                    iFile(iIndex).Selected = False
                Else
                    iFile(i) = gObj
                End If
            End If
        Next i

    End Sub

    ''' <summary>
    ''' Scales every entity about sPoint and writes a new array back into iFile. Lines keep their
    ''' Type, and so do arcs when xScale = yScale. An arc under unequal factors has no circular
    ''' image, so it is first broken into Feed segments within ROUND of the arc and those are
    ''' scaled. Points are scaled as lines are; other Types are not copied into the result. Example:
    ''' xScale 2 and yScale 1 about (0,0) send (1,1) to (2,1).
    ''' </summary>
    Public Sub ScaleGeometry(ByRef iFile() As GeometryEntity, ByVal sPoint As dPoint, ByVal xScale As Double, ByVal yScale As Double)

        Dim i As Integer
        Const ROUND As Double = 0.0005
        Dim ptOld As Integer = 0
        Dim ptNew() As GeometryEntity
        ReDim ptNew(0)
        Dim npCount As Integer = 0
        Dim gObj As GeometryEntity
        For i = 1 To UBound(iFile)
            gObj = iFile(i)
            Select Case gObj.Type
                Case entType.Rapid, entType.Feed, entType.Point
                    gObj.StartPt.X = sPoint.X + (gObj.StartPt.X - sPoint.X) * xScale
                    gObj.StartPt.Y = sPoint.Y + (gObj.StartPt.Y - sPoint.Y) * yScale
                    gObj.EndPt.X = sPoint.X + (gObj.EndPt.X - sPoint.X) * xScale
                    gObj.EndPt.Y = sPoint.Y + (gObj.EndPt.Y - sPoint.Y) * yScale
                    AddObject(ptNew, gObj, npCount)
                Case entType.CWArc, entType.CCWArc
                    ' The factors are compared exactly, so any difference at all sends the arc
                    ' down the segment path.
                    If xScale = yScale Then
                        gObj.StartPt.X = sPoint.X + (gObj.StartPt.X - sPoint.X) * xScale
                        gObj.StartPt.Y = sPoint.Y + (gObj.StartPt.Y - sPoint.Y) * yScale
                        gObj.EndPt.X = sPoint.X + (gObj.EndPt.X - sPoint.X) * xScale
                        gObj.EndPt.Y = sPoint.Y + (gObj.EndPt.Y - sPoint.Y) * yScale
                        gObj.Center.X = sPoint.X + (gObj.Center.X - sPoint.X) * xScale
                        gObj.Center.Y = sPoint.Y + (gObj.Center.Y - sPoint.Y) * yScale
                        AddObject(ptNew, gObj, npCount)
                    Else
                        ' ptOld records the last filled slot before BreakArc appends. BreakArc
                        ' trims ptNew to its last written slot, so UBound gives the new count, and
                        ' the Do loop scales exactly the slots from ptOld + 1 to npCount that
                        ' BreakArc just added.
                        ptOld = npCount
                        BreakArc(ptNew, gObj, ROUND)
                        npCount = UBound(ptNew)
                        Do
                            ptOld += 1
                            With ptNew(ptOld)
                                .StartPt.X = sPoint.X + (.StartPt.X - sPoint.X) * xScale
                                .StartPt.Y = sPoint.Y + (.StartPt.Y - sPoint.Y) * yScale
                                .EndPt.X = sPoint.X + (.EndPt.X - sPoint.X) * xScale
                                .EndPt.Y = sPoint.Y + (.EndPt.Y - sPoint.Y) * yScale
                            End With
                        Loop Until ptOld = npCount
                    End If
            End Select
        Next i
        ' Trims spare capacity, then hands the caller a copy of the new array; slot 0 of the
        ' result is a default entity.
        ReDim Preserve ptNew(npCount)
        iFile = ptNew.Clone

    End Sub

    ''' <summary>
    ''' Appends Feed segments approximating gObj after iFile's current last slot. The angular step
    ''' is the one whose chord stays within dResolution of the curve, 2·acos((r − d)/r). Example: r
    ''' = 1 and d = 0.0005 give about 0.0632 rad, so a half circle takes about 50 segments. When
    ''' ArcCosine returns 0 the step becomes one degree.
    ''' </summary>
    Public Sub BreakArc(ByRef iFile() As GeometryEntity, ByVal gObj As GeometryEntity, ByVal dResolution As Double)

        Dim iIndex As Integer
        Dim Pstep As Single
        Dim cDistance As Double
        Dim iAngle As Single
        Dim sAngle As Single
        Dim eAngle As Single
        Dim sSweep As Double = 0
        Dim totSweep As Double = 0
        Dim sRadius As Double
        Dim eRadius As Double
        Dim cRadius As Single
        Dim tObj As GeometryEntity

        tObj = gObj
        iIndex = UBound(iFile)
        sRadius = Math.Sqrt(Math.Pow(gObj.StartPt.X - gObj.Center.X, 2) + Math.Pow(gObj.StartPt.Y - gObj.Center.Y, 2))
        eRadius = Math.Sqrt(Math.Pow(gObj.EndPt.X - gObj.Center.X, 2) + Math.Pow(gObj.EndPt.Y - gObj.Center.Y, 2))
        ' Difference between the end and start radii. The loop blends the radius linearly across
        ' the sweep, so an arc whose EndPt lies off its start circle becomes a spiral that still
        ' reaches both ends.
        cRadius = eRadius - sRadius
        sAngle = GetAngle(gObj.Center, gObj.StartPt)
        eAngle = GetAngle(gObj.Center, gObj.EndPt)
        ' Equal start and end angles are read as a full turn. Otherwise the sweep follows the
        ' arc's direction and wraps across 0. Example: a CW arc from 0.5 to 1.0 rad sweeps 2π −
        ' 0.5, about 5.78.
        If sAngle = eAngle Then
            totSweep = TwoPI
        ElseIf gObj.Type = entType.CWArc Then
            If sAngle > eAngle Then
                totSweep = sAngle - eAngle
            Else
                totSweep = TwoPI - (eAngle - sAngle)
            End If
        ElseIf gObj.Type = entType.CCWArc Then
            If sAngle < eAngle Then
                totSweep = eAngle - sAngle
            Else
                totSweep = TwoPI - (sAngle - eAngle)
            End If
        End If

        Pstep = Math.Abs(2 * ArcCosine((sRadius - dResolution) / sRadius))
        If Pstep = 0 Then Pstep = 0.017453292F
        ' A negative step makes iAngle run clockwise, while sSweep keeps adding the step's
        ' magnitude.
        If gObj.Type = entType.CWArc Then Pstep = -Pstep
        iAngle = sAngle

        ' Every piece is a Feed with Center set to ZeroPt. Layer and Selected come from gObj
        ' through the copy made at the start.
        tObj.Type = entType.Feed
        tObj.Center = ZeroPt
        ' sSweep counts swept angle, not length. The loop stops once the swept angle reaches
        ' totSweep, and the closing segment below then runs from the last computed point to EndPt.
        Do While sSweep < totSweep
            cDistance = sRadius + cRadius * (sSweep / totSweep)
            tObj.EndPt.X = gObj.Center.X + (Math.Cos(iAngle) * cDistance)
            tObj.EndPt.Y = gObj.Center.Y + (Math.Sin(iAngle) * cDistance)
            sSweep += Math.Abs(Pstep)
            iAngle += Pstep
            AddObject(iFile, tObj, iIndex)
            tObj.StartPt = tObj.EndPt
        Loop

        tObj.EndPt = gObj.EndPt
        AddObject(iFile, tObj, iIndex)
        ' Trims iFile to the last written slot, dropping any presized capacity past it.
        ReDim Preserve iFile(iIndex)

    End Sub

    ''' <summary>
    ''' Moves every endpoint lying within 0.0001 of iPt1 to iPt2. Lines just take the new point.
    ''' Arcs keep their radius and side: the radius is negated when the sweep exceeds π, and
    ''' GetArcCenterP reads that sign to keep the long arc long. A Point reaches Case Else and, when
    ''' its EndPt equals StartPt as the constructor sets, is moved whole in the end branch.
    ''' </summary>
    Public Sub MovePoint(ByRef iFile() As GeometryEntity, ByVal iPt1 As dPoint, ByVal iPt2 As dPoint)

        Dim pP1 As dPoint = iPt1
        Dim pP2 As dPoint = iPt2

        Dim i As Integer
        Dim rad As Double
        For i = 1 To UBound(iFile)
            If GetDistance(iFile(i).StartPt, pP1) < 0.0001 Then
                Select Case iFile(i).Type
                    Case entType.Rapid, entType.Feed
                        iFile(i).StartPt = pP2
                    Case Else
                        ' A zero chord (full circle) is skipped here; the end branch below moves
                        ' both ends together instead.
                        If GetDistance(iFile(i).StartPt, iFile(i).EndPt) > 0 Then
                            rad = GetDistance(iFile(i).Center, iFile(i).StartPt)
                            ' The radius and its long/short sign are read before StartPt changes,
                            ' because both come from the arc as it stood.
                            If GetSweepAngle(iFile(i)) > PI Then rad = -rad
                            iFile(i).StartPt = pP2
                            GetArcCenterP(iFile(i), rad)
                        End If
                End Select
            End If
            If GetDistance(iFile(i).EndPt, pP1) < 0.0001 Then
                Select Case iFile(i).Type
                    Case entType.Rapid, entType.Feed
                        iFile(i).EndPt = pP2
                    Case Else
                        ' The end branch runs after the start branch, so an arc with both ends at
                        ' iPt1 has already been refitted once before this step.
                        rad = GetDistance(iFile(i).Center, iFile(i).StartPt)
                        If GetDistance(iFile(i).StartPt, iFile(i).EndPt) > 0 Then
                            If GetSweepAngle(iFile(i)) > PI Then rad = -rad
                            iFile(i).EndPt = pP2
                            GetArcCenterP(iFile(i), rad)
                        Else
                            iFile(i).StartPt = pP2
                            iFile(i).EndPt = pP2
                        End If
                End Select
            End If
        Next i

    End Sub

    ''' <summary>
    ''' Snaps gFile(lIndex)'s end onto the start of the next entry, so the two connect. Arcs keep
    ''' their radius and their long or short side as in MovePoint, and a full circle is left
    ''' unchanged. The last entry has no successor, so the call returns at once.
    ''' </summary>
    Public Sub MoveEndPoint(ByVal lIndex As Integer)

        If lIndex >= UBound(gFile) Then Exit Sub
        Dim rad As Double
        Select Case gFile(lIndex).Type
            Case entType.Rapid, entType.Feed
                gFile(lIndex).EndPt = gFile(lIndex + 1).StartPt
            Case Else
                rad = GetDistance(gFile(lIndex).Center, gFile(lIndex).StartPt)
                If GetDistance(gFile(lIndex).StartPt, gFile(lIndex).EndPt) > 0 Then
                    If GetSweepAngle(gFile(lIndex)) > PI Then rad = -rad
                    gFile(lIndex).EndPt = gFile(lIndex + 1).StartPt
                    GetArcCenterP(gFile(lIndex), rad)
                End If
        End Select

    End Sub

    ''' <summary>
    ''' 2D rotation of p about c by Angle degrees, counterclockwise for positive values. Example: c
    ''' (0,0), p (1,0) and 90 give (0,1), up to rounding.
    ''' </summary>
    Public Function RotatePoint(ByVal c As dPoint, ByVal p As dPoint, ByVal Angle As Double) As dPoint

        Dim rPoint As dPoint
        Dim rAngle As Double = Angle * RadCnvt
        rPoint.X = c.X + ((p.X - c.X) * Math.Cos(rAngle) - (p.Y - c.Y) * Math.Sin(rAngle))
        rPoint.Y = c.Y + ((p.X - c.X) * Math.Sin(rAngle) + (p.Y - c.Y) * Math.Cos(rAngle))
        Return rPoint

    End Function

    ''' <summary>
    ''' Offsets iPt by iLength along iAngle. The angle is in radians here, unlike RotatePoint.
    ''' </summary>
    Public Function GetPointAtAngle(ByVal iPt As dPoint, ByVal iAngle As Double, ByVal iLength As Double) As dPoint

        Dim tPoint As dPoint = ToPoint(iPt.X, iPt.Y)
        tPoint.X += Math.Cos(iAngle) * iLength
        tPoint.Y += Math.Sin(iAngle) * iLength
        Return tPoint

    End Function

    ''' <summary>
    ''' Interpolates from StartPt by the fraction pDist / length. Values beyond the length
    ''' extrapolate past EndPt, and negative ones go behind StartPt. A zero-length line makes
    ''' dFactor infinite or NaN; the two point-based forms below return the start point in that
    ''' case.
    ''' </summary>
    Public Function GetPointOnLine(ByVal iLine As GeometryEntity, ByVal pDist As Double) As dPoint

        Dim dFactor As Double = pDist / GetDistance(iLine.StartPt, iLine.EndPt)
        Dim rPoint As dPoint
        rPoint.X = iLine.StartPt.X + ((iLine.EndPt.X - iLine.StartPt.X) * dFactor)
        rPoint.Y = iLine.StartPt.Y + ((iLine.EndPt.Y - iLine.StartPt.Y) * dFactor)
        Return rPoint

    End Function

    ''' <summary>
    ''' The same interpolation between two points, returning startP for a zero-length span. Example:
    ''' (0,0) to (4,0) with pDist 1 gives (1,0).
    ''' </summary>
    Public Function GetPointOnLine2(ByVal startP As dPoint, ByVal endP As dPoint, ByVal pDist As Double) As dPoint

        Dim dFactor As Double
        Dim lDist As Double = GetDistance(startP, endP)
        Dim rPoint As dPoint
        If lDist > 0 Then
            dFactor = pDist / lDist
            rPoint.X = startP.X + ((endP.X - startP.X) * dFactor)
            rPoint.Y = startP.Y + ((endP.Y - startP.Y) * dFactor)
        Else
            rPoint = startP
        End If
        Return rPoint

    End Function

    ''' <summary>
    ''' Gives the same result as GetPointOnLine2, with the same zero-length guard.
    ''' </summary>
    Public Function GetPointOnLine(ByVal sPt As dPoint, ByVal ePt As dPoint, ByVal pDist As Double) As dPoint

        Dim dFactor As Double
        Dim lDist As Double = GetDistance(sPt, ePt)
        Dim rPoint As dPoint
        If lDist > 0 Then
            dFactor = pDist / lDist
            rPoint.X = sPt.X + ((ePt.X - sPt.X) * dFactor)
            rPoint.Y = sPt.Y + ((ePt.Y - sPt.Y) * dFactor)
        Else
            rPoint = sPt
        End If
        Return rPoint

    End Function

    ''' <summary>
    ''' Point at iAngle radians on the circle through the arc's StartPt, whatever the arc's sweep.
    ''' </summary>
    Public Function GetPointOnCircle(ByVal iArc As GeometryEntity, ByVal iAngle As Double) As dPoint

        Dim pPoint As dPoint
        pPoint.X = iArc.Center.X + (Math.Cos(iAngle) * iArc.Radius)
        pPoint.Y = iArc.Center.Y + (Math.Sin(iAngle) * iArc.Radius)
        Return pPoint

    End Function

    Public Function GetPointOnCircle(ByVal iArc As GeometryEntity, ByVal iAngle As Double, ByVal iRadius As Double) As dPoint

        Return ToPoint(iArc.Center.X + (Math.Cos(iAngle) * iRadius), iArc.Center.Y + (Math.Sin(iAngle) * iRadius))

    End Function

    ''' <summary>
    ''' Turns an arc length into an angle, pDist / radius, and steps from the start angle,
    ''' subtracting for CW arcs and adding otherwise. Example: radius 2 and pDist π give a quarter
    ''' turn from the start point. The result is not clamped to the arc's sweep.
    ''' </summary>
    Public Function GetPointOnArc(ByVal iArc As GeometryEntity, ByVal pDist As Double) As dPoint

        Dim uAngle As Double = GetAngle(iArc.Center, iArc.StartPt)
        Dim pAngle As Double
        If iArc.Type = entType.CWArc Then
            pAngle = uAngle - pDist / iArc.Radius
        Else
            pAngle = uAngle + pDist / iArc.Radius
        End If
        Dim rPoint As dPoint
        rPoint.X = iArc.Center.X + (Math.Cos(pAngle) * iArc.Radius)
        rPoint.Y = iArc.Center.Y + (Math.Sin(pAngle) * iArc.Radius)
        Return rPoint

    End Function

    ''' <summary>
    ''' The same walk along the arc, with the radius measured directly from Center to StartPt.
    ''' </summary>
    Public Function GetPointOnArc2(ByVal gObj As GeometryEntity, ByVal pDist As Double) As dPoint

        Dim uAngle As Double = GetAngle(gObj.Center, gObj.StartPt)
        Dim pAngle As Double
        Dim rad As Double = GetDistance(gObj.Center, gObj.StartPt)
        If gObj.Type = entType.CWArc Then
            pAngle = uAngle - pDist / rad
        Else
            pAngle = uAngle + pDist / rad
        End If
        Dim rPoint As dPoint
        rPoint.X = gObj.Center.X + (Math.Cos(pAngle) * rad)
        rPoint.Y = gObj.Center.Y + (Math.Sin(pAngle) * rad)
        Return rPoint

    End Function

    Public Function GetPointOnProfile(ByVal iFile() As GeometryEntity, ByVal iDist As Double) As dVector

        Dim i As Integer
        Dim mDist As Double = 0
        Dim oDist, pAngle As Double
        Dim pVector As dVector
        Dim gObj As GeometryEntity

        For i = 1 To UBound(iFile)
            gObj = iFile(i)
            oDist = GetObjectLength(gObj)
            mDist += oDist
            ' The tolerance lets a distance that lands on a joint stop at the entity ending there.
            If iDist - mDist < 0.0001 Then Exit For
        Next i

        ' Past the chain's end the loop runs out with gObj holding the last entity, and the excess
        ' extends the point beyond that entity's end.
        If iDist > mDist Then
            oDist += Math.Abs(iDist - mDist)
            Select Case gObj.Type
                Case entType.Rapid, entType.Feed
                    pVector.Pt = GetPointOnLine2(gObj.StartPt, gObj.EndPt, oDist)
                    pAngle = GetAngle(gObj.StartPt, gObj.EndPt) + hPI
                Case entType.CWArc
                    pVector.Pt = GetPointOnArc2(gObj, oDist)
                    pAngle = GetAngle(gObj.Center, pVector.Pt)
                Case entType.CCWArc
                    pVector.Pt = GetPointOnArc2(gObj, oDist)
                    pAngle = GetAngle(gObj.Center, pVector.Pt) + PI
            End Select
            If pAngle > TwoPI Then pAngle -= TwoPI
            pVector.dDir = pAngle
            pVector.gType = gObj.Type
            Return pVector
        Else
            oDist -= Math.Abs(iDist - mDist)
            Select Case gObj.Type
                Case entType.Rapid, entType.Feed
                    pVector.Pt = GetPointOnLine2(gObj.StartPt, gObj.EndPt, oDist)
                    pAngle = GetAngle(gObj.StartPt, gObj.EndPt) + hPI
                Case entType.CWArc
                    pVector.Pt = GetPointOnArc2(gObj, oDist)
                    pAngle = GetAngle(gObj.Center, pVector.Pt)
                Case entType.CCWArc
                    pVector.Pt = GetPointOnArc2(gObj, oDist)
                    pAngle = GetAngle(gObj.Center, pVector.Pt) + PI
            End Select
            If pAngle > TwoPI Then pAngle -= TwoPI
            pVector.gType = gObj.Type
            pVector.dDir = pAngle
            Return pVector
        End If

    End Function

    ''' <summary>
    ''' Foot of the perpendicular from pP to the infinite line through iLine. pLine starts at pP and
    ''' runs along iLine's direction turned 90 degrees, and LineIntersect meets the two. Example:
    ''' iLine (0,0)-(2,0) and pP (1,3) give pLine to (1,1) and the foot (1,0). For a zero-length
    ''' iLine the intersection fails and the default (0,0) point comes back.
    ''' </summary>
    Public Function PointPerp(ByVal iLine As GeometryEntity, ByVal pP As dPoint) As dPoint

        Dim pLine As GeometryEntity
        pLine.StartPt = pP
        pLine.EndPt.X = pP.X + (iLine.EndPt.Y - iLine.StartPt.Y)
        pLine.EndPt.Y = pP.Y + (iLine.StartPt.X - iLine.EndPt.X)
        Dim pPoint As dPoint
        LineIntersect(iLine, pLine, pPoint)
        Return pPoint

    End Function

    ''' <summary>
    ''' Center of the circle through three points, found where the perpendicular bisectors of
    ''' sPt–mPt and mPt–ePt meet. Each bisector starts at a chord midpoint and runs along the chord
    ''' turned 90 degrees. The result carries sPt, ePt and that center, but its Type is Rapid, so
    ''' the caller sets the arc direction. For collinear points GetArcCenterP with radius 5000
    ''' places the center, taking the branch used for non-CW types.
    ''' </summary>
    Public Function GetArc3Point(ByVal sPt As dPoint, ByVal mPt As dPoint, ByVal ePt As dPoint) As GeometryEntity

        Dim aLine As GeometryEntity
        aLine.StartPt.X = (sPt.X + mPt.X) / 2
        aLine.StartPt.Y = (sPt.Y + mPt.Y) / 2
        aLine.EndPt.X = aLine.StartPt.X + (mPt.Y - sPt.Y)
        aLine.EndPt.Y = aLine.StartPt.Y + (sPt.X - mPt.X)
        Dim bLine As GeometryEntity
        bLine.StartPt.X = (mPt.X + ePt.X) / 2
        bLine.StartPt.Y = (mPt.Y + ePt.Y) / 2
        bLine.EndPt.X = bLine.StartPt.X + (ePt.Y - mPt.Y)
        bLine.EndPt.Y = bLine.StartPt.Y + (mPt.X - ePt.X)
        Dim rObj As GeometryEntity
        If LineIntersect(aLine, bLine, rObj.Center) Then
            rObj.StartPt = sPt
            rObj.EndPt = ePt
            rObj.Type = entType.Rapid
        Else
            rObj.StartPt = sPt
            rObj.EndPt = ePt
            rObj.Type = entType.Rapid
            GetArcCenterP(rObj, 5000)
        End If
        Return rObj

    End Function

    ''' <summary>
    ''' The same bisector construction using gObj's own ends, writing only its Center. In the
    ''' collinear case gObj's Type decides which side GetArcCenterP picks.
    ''' </summary>
    Public Sub GetGArc3Point(ByRef gObj As GeometryEntity, ByVal mPt As dPoint)

        Dim aLine As GeometryEntity
        aLine.StartPt.X = (gObj.StartPt.X + mPt.X) / 2
        aLine.StartPt.Y = (gObj.StartPt.Y + mPt.Y) / 2
        aLine.EndPt.X = aLine.StartPt.X + (mPt.Y - gObj.StartPt.Y)
        aLine.EndPt.Y = aLine.StartPt.Y + (gObj.StartPt.X - mPt.X)
        Dim bLine As GeometryEntity
        bLine.StartPt.X = (mPt.X + gObj.EndPt.X) / 2
        bLine.StartPt.Y = (mPt.Y + gObj.EndPt.Y) / 2
        bLine.EndPt.X = bLine.StartPt.X + (gObj.EndPt.Y - mPt.Y)
        bLine.EndPt.Y = bLine.StartPt.Y + (mPt.X - gObj.EndPt.X)
        If Not LineIntersect(aLine, bLine, gObj.Center) Then
            GetArcCenterP(gObj, 5000)
        End If

    End Sub

    Public Function GetLineMidPoint(ByVal gObj As GeometryEntity) As dPoint

        Dim rPoint As dPoint
        rPoint.X = (gObj.StartPt.X + gObj.EndPt.X) / 2
        rPoint.Y = (gObj.StartPt.Y + gObj.EndPt.Y) / 2
        Return rPoint

    End Function

    Public Function GetLineMidPoint(ByVal sPt As dPoint, ByVal ePt As dPoint) As dPoint

        Dim rPoint As dPoint
        rPoint.X = (sPt.X + ePt.X) / 2
        rPoint.Y = (sPt.Y + ePt.Y) / 2
        Return rPoint

    End Function

    ''' <summary>
    ''' Goes from the start angle by half the sweep, backward for CW arcs, at the start radius.
    ''' Example: a CCW arc about the origin from (1,0) to (0,1) sweeps π/2, so the mid angle is π/4
    ''' and the point is about (0.707, 0.707).
    ''' </summary>
    Public Function GetArcMidPoint(ByVal gObj As GeometryEntity) As dPoint

        Dim rPoint As dPoint
        Dim mAngle As Double
        If gObj.Type = entType.CWArc Then
            mAngle = GetAngle(gObj.Center, gObj.StartPt) - GetSweepAngle(gObj) / 2
        Else
            mAngle = GetAngle(gObj.Center, gObj.StartPt) + GetSweepAngle(gObj) / 2
        End If
        Dim radius As Double = GetDistance(gObj.Center, gObj.StartPt)
        rPoint.X = gObj.Center.X + Math.Cos(mAngle) * radius
        rPoint.Y = gObj.Center.Y + Math.Sin(mAngle) * radius
        Return rPoint

    End Function

    ''' <summary>
    ''' Builds an arc from iArc's end to ptEnd whose center lies on the line from iArc.EndPt through
    ''' iArc.Center, so both arcs share that radial line and meet tangentially. The center is where
    ''' that line crosses the perpendicular bisector of the new chord. The direction is kept when
    ''' both centers lie on the same side of the chord and flipped otherwise, so travel continues
    ''' smoothly. Parallel lines leave a default entity.
    ''' </summary>
    Public Function GetArcMatchDirectionAtStart(ByVal ptEnd As dPoint, ByVal iArc As GeometryEntity) As GeometryEntity

        Dim aLine As GeometryEntity
        aLine.StartPt = iArc.EndPt
        aLine.EndPt = iArc.Center
        Dim bLine As GeometryEntity
        bLine.StartPt.X = (iArc.EndPt.X + ptEnd.X) / 2
        bLine.StartPt.Y = (iArc.EndPt.Y + ptEnd.Y) / 2
        bLine.EndPt.X = bLine.StartPt.X + (ptEnd.Y - iArc.EndPt.Y)
        bLine.EndPt.Y = bLine.StartPt.Y + (iArc.EndPt.X - ptEnd.X)
        Dim rObj As GeometryEntity
        If LineIntersect(aLine, bLine, rObj.Center) Then
            rObj.StartPt = iArc.EndPt
            rObj.EndPt = ptEnd
            If IsLeft(iArc.EndPt, ptEnd, iArc.Center) = IsLeft(iArc.EndPt, ptEnd, rObj.Center) Then
                rObj.Type = iArc.Type
            Else
                If iArc.Type = entType.CWArc Then
                    rObj.Type = entType.CCWArc
                Else
                    rObj.Type = entType.CWArc
                End If
            End If
        End If

        Return rObj

    End Function

    ''' <summary>
    ''' Seeds the box with the two endpoints, then adds Center ± Radius for each axis direction (0,
    ''' π/2, π, 3π/2) that CheckSweep finds inside the arc. Example: a CCW arc about the origin from
    ''' (1,0) to (-1,0) passes π/2, so the box is (-1,0)-(1,1).
    ''' </summary>
    Public Function GetArcBBox(ByVal iArc As GeometryEntity) As dExtents

        Dim bExtnt As dExtents
        bExtnt.mP = iArc.StartPt
        bExtnt.pP = iArc.StartPt
        Dim tPt As dPoint = iArc.EndPt
        CheckPointExtents(tPt, bExtnt)

        If CheckSweep(iArc, 0) Then
            tPt.X = iArc.Center.X + iArc.Radius
            tPt.Y = iArc.Center.Y
            CheckPointExtents(tPt, bExtnt)
        End If
        If CheckSweep(iArc, hPI) Then
            tPt.X = iArc.Center.X
            tPt.Y = iArc.Center.Y + iArc.Radius
            CheckPointExtents(tPt, bExtnt)
        End If
        If CheckSweep(iArc, PI) Then
            tPt.X = iArc.Center.X - iArc.Radius
            tPt.Y = iArc.Center.Y
            CheckPointExtents(tPt, bExtnt)
        End If
        If CheckSweep(iArc, PIh) Then
            tPt.X = iArc.Center.X
            tPt.Y = iArc.Center.Y - iArc.Radius
            CheckPointExtents(tPt, bExtnt)
        End If
        Return bExtnt

    End Function

    ''' <summary>
    ''' The same box, with its corners also passed back through eM and eP.
    ''' </summary>
    Public Function GetArcBBox(ByVal iArc As GeometryEntity, ByRef eM As dPoint, ByRef eP As dPoint) As dExtents

        Dim bExtnt As dExtents
        bExtnt.mP = iArc.StartPt
        bExtnt.pP = iArc.StartPt
        Dim tPt As dPoint = iArc.EndPt
        CheckPointExtents(tPt, bExtnt)

        If CheckSweep(iArc, 0) Then
            tPt.X = iArc.Center.X + iArc.Radius
            tPt.Y = iArc.Center.Y
            CheckPointExtents(tPt, bExtnt)
        End If
        If CheckSweep(iArc, hPI) Then
            tPt.X = iArc.Center.X
            tPt.Y = iArc.Center.Y + iArc.Radius
            CheckPointExtents(tPt, bExtnt)
        End If
        If CheckSweep(iArc, PI) Then
            tPt.X = iArc.Center.X - iArc.Radius
            tPt.Y = iArc.Center.Y
            CheckPointExtents(tPt, bExtnt)
        End If
        If CheckSweep(iArc, PIh) Then
            tPt.X = iArc.Center.X
            tPt.Y = iArc.Center.Y - iArc.Radius
            CheckPointExtents(tPt, bExtnt)
        End If
        eM = bExtnt.mP
        eP = bExtnt.pP
        Return bExtnt

    End Function

    ''' <summary>
    ''' Whether direction iAngle lies within the arc's span, ends included. A CW arc covers eAngle
    ''' up to sAngle, and when sAngle is not above eAngle that span wraps through 0; CCW mirrors
    ''' this. Example: CW from π/2 to 0 covers [0, π/2]. With equal start and end angles the Or
    ''' branch holds for every iAngle, so a full circle matches all directions.
    ''' </summary>
    Public Function CheckSweep(ByVal iArc As GeometryEntity, ByVal iAngle As Double) As Boolean

        Dim sAngle As Double = GetAngle(iArc.Center, iArc.StartPt)
        Dim eAngle As Double = GetAngle(iArc.Center, iArc.EndPt)
        If iArc.Type = entType.CWArc Then
            If sAngle > eAngle Then
                If iAngle >= eAngle And iAngle <= sAngle Then Return True
            Else
                If iAngle <= sAngle Or iAngle >= eAngle Then Return True
            End If
        Else
            If sAngle < eAngle Then
                If iAngle >= sAngle And iAngle <= eAngle Then Return True
            Else
                If iAngle <= eAngle Or iAngle >= sAngle Then Return True
            End If
        End If
        Return False

    End Function

    ''' <summary>
    ''' Widens iExtents to cover iPt, with mP holding the minimums and pP the maximums. It never
    ''' shrinks the box, so callers must seed it with a real point first.
    ''' </summary>
    Public Sub CheckPointExtents(ByVal iPt As dPoint, ByRef iExtents As dExtents)

        If iPt.X < iExtents.mP.X Then iExtents.mP.X = iPt.X
        If iPt.X > iExtents.pP.X Then iExtents.pP.X = iPt.X
        If iPt.Y < iExtents.mP.Y Then iExtents.mP.Y = iPt.Y
        If iPt.Y > iExtents.pP.Y Then iExtents.pP.Y = iPt.Y

    End Sub

    ''' <summary>
    ''' Angle travelled from start to end in the arc's direction, in (0, 2π]. Equal angles mean a
    ''' full circle, 2π. Example: CW from π/2 to 0 gives π/2, while CW from 0 to π/2 gives 2π − π/2
    ''' = 3π/2. Non-arc types return 0 unless their two angles happen to coincide.
    ''' </summary>
    Public Function GetSweepAngle(ByVal gObj As GeometryEntity) As Double

        Dim rAngle As Double
        Dim sAngle As Double = GetAngle(gObj.Center, gObj.StartPt)
        Dim eAngle As Double = GetAngle(gObj.Center, gObj.EndPt)
        If sAngle = eAngle Then
            rAngle = TwoPI
        ElseIf gObj.Type = entType.CWArc Then
            If sAngle > eAngle Then
                rAngle = sAngle - eAngle
            Else
                rAngle = TwoPI - (eAngle - sAngle)
            End If
        ElseIf gObj.Type = entType.CCWArc Then
            If sAngle < eAngle Then
                rAngle = eAngle - sAngle
            Else
                rAngle = TwoPI - (sAngle - eAngle)
            End If
        End If
        Return rAngle

    End Function

    ''' <summary>
    ''' The same sweep, but only arc types get a value, and the start and end angles are handed back
    ''' through the optional ByRef arguments.
    ''' </summary>
    Public Function GetSweepAngle(ByVal gObj As GeometryEntity, Optional ByRef StartAngle As Double = 0, Optional ByRef EndAngle As Double = 0) As Double

        Dim rAngle As Double = 0
        Dim sAngle As Double = GetAngle(gObj.Center, gObj.StartPt)
        Dim eAngle As Double = GetAngle(gObj.Center, gObj.EndPt)
        Select Case gObj.Type
            Case entType.CWArc, entType.CCWArc
                If sAngle = eAngle Then
                    rAngle = TwoPI
                ElseIf gObj.Type = entType.CWArc Then
                    If sAngle > eAngle Then
                        rAngle = sAngle - eAngle
                    Else
                        rAngle = TwoPI - (eAngle - sAngle)
                    End If
                ElseIf gObj.Type = entType.CCWArc Then
                    If sAngle < eAngle Then
                        rAngle = eAngle - sAngle
                    Else
                        rAngle = TwoPI - (sAngle - eAngle)
                    End If
                End If
        End Select
        StartAngle = sAngle
        EndAngle = eAngle
        Return rAngle

    End Function

    ''' <summary>
    ''' Sweep from the arc's start to an arbitrary point iPt in the arc's direction; the fillet,
    ''' join and trim code compares these values to order points along an arc. A point at exactly
    ''' the start angle returns 2π, not 0.
    ''' </summary>
    Public Function GetSweepAngle2(ByVal iArc As GeometryEntity, ByVal iPt As dPoint) As Double

        Dim rAngle As Double
        Dim sAngle As Double = GetAngle(iArc.Center, iArc.StartPt)
        Dim eAngle As Double = GetAngle(iArc.Center, iPt)
        If sAngle = eAngle Then
            rAngle = TwoPI
        ElseIf iArc.Type = entType.CWArc Then
            If sAngle > eAngle Then
                rAngle = sAngle - eAngle
            Else
                rAngle = TwoPI - (eAngle - sAngle)
            End If
        ElseIf iArc.Type = entType.CCWArc Then
            If sAngle < eAngle Then
                rAngle = eAngle - sAngle
            Else
                rAngle = TwoPI - (sAngle - eAngle)
            End If
        End If
        Return rAngle

    End Function

    ''' <summary>
    ''' Tangent heading at the start: the radial angle minus π/2 for CW travel and plus π/2
    ''' otherwise, wrapped into [0, 2π). Example: a CCW arc whose start lies due east of the center
    ''' heads π/2, due north.
    ''' </summary>
    Public Function GetArcDirectionAtStart(ByVal gObj As GeometryEntity) As Double

        Dim Direction As Double
        If gObj.Type = entType.CWArc Then
            Direction = (GetAngle(gObj.Center, gObj.StartPt) - hPI)
            If Direction < 0 Then Direction += TwoPI
        Else
            Direction = (GetAngle(gObj.Center, gObj.StartPt) + hPI)
            If Direction >= TwoPI Then Direction -= TwoPI
        End If
        Return Direction

    End Function

    ''' <summary>
    ''' The same tangent heading, taken at EndPt.
    ''' </summary>
    Public Function GetArcDirectionAtEnd(ByVal gObj As GeometryEntity) As Double

        Dim Direction As Double
        If gObj.Type = entType.CWArc Then
            Direction = (GetAngle(gObj.Center, gObj.EndPt) - hPI)
            If Direction < 0 Then Direction += TwoPI
        Else
            Direction = (GetAngle(gObj.Center, gObj.EndPt) + hPI)
            If Direction >= TwoPI Then Direction -= TwoPI
        End If
        Return Direction

    End Function

    ''' <summary>
    ''' Lines use endpoint distance; arcs use the GetSweepAngle rule times the Center–StartPt
    ''' radius. Points and every other type measure 0.
    ''' </summary>
    Public Function GetObjectLength(ByVal gObj As GeometryEntity) As Double

        Dim sAngle As Double
        Dim eAngle As Double
        Dim sweep As Double
        Select Case gObj.Type
            Case entType.Rapid, entType.Feed
                Return Math.Sqrt(Math.Pow(gObj.EndPt.X - gObj.StartPt.X, 2) + Math.Pow(gObj.EndPt.Y - gObj.StartPt.Y, 2))
            Case entType.CWArc, entType.CCWArc
                sAngle = GetAngle(gObj.Center, gObj.StartPt)
                eAngle = GetAngle(gObj.Center, gObj.EndPt)
                If sAngle = eAngle Then
                    sweep = TwoPI
                ElseIf gObj.Type = entType.CWArc Then
                    If sAngle > eAngle Then
                        sweep = sAngle - eAngle
                    Else
                        sweep = TwoPI - (eAngle - sAngle)
                    End If
                ElseIf gObj.Type = entType.CCWArc Then
                    If sAngle < eAngle Then
                        sweep = eAngle - sAngle
                    Else
                        sweep = TwoPI - (sAngle - eAngle)
                    End If
                End If
                Return sweep * GetDistance(gObj.Center, gObj.StartPt)
            Case Else
                Return 0
        End Select

    End Function

    ''' <summary>
    ''' Angle opposite side L3 by the half-angle rule tan(C/2) = sqrt((s − L1)(s − L2) / (s(s −
    ''' L3))), with s the half perimeter. Example: sides 3, 4, 5 give s = 6, f2 = 6 and f1 = 6, so
    ''' 2·atan(1) = π/2. A flat triangle, where one side equals the sum of the others within 0.0001,
    ''' returns 0, as does any non-positive factor.
    ''' </summary>
    Public Function GetInsideAngle(ByVal L1, ByVal L2, ByVal L3) As Double

        If Math.Abs(L1 - (L2 + L3)) < 0.0001 Or _
           Math.Abs(L2 - (L1 + L3)) < 0.0001 Or _
           Math.Abs(L3 - (L1 + L2)) < 0.0001 Then Return 0

        Dim hPeri As Double = (L1 + L2 + L3) / 2

        Dim f2 As Double = (hPeri - L1) * (hPeri - L2)
        Dim f1 As Double = hPeri * (hPeri - L3)
        If f2 > 0 And f1 > 0 Then
            Return Math.Atan(Math.Sqrt(f2 / f1)) * 2
        Else
            Return 0
        End If

    End Function

    ''' <summary>
    ''' A point is on the segment when its distances to the two ends add up to the segment length
    ''' within pTol; any point off the segment makes the sum longer. Example: segment (0,0)-(4,0)
    ''' and point (2, 0.01) add about 0.00005 and pass the 0.0002 default.
    ''' </summary>
    Public Function PointOnLine(ByVal iLine As GeometryEntity, ByVal iPt As dPoint, Optional ByVal pTol As Double = 0.0002) As Boolean

        Dim pLength As Double = GetDistance(iLine.StartPt, iLine.EndPt)
        Dim testLength As Double = GetDistance(iLine.StartPt, iPt) + GetDistance(iLine.EndPt, iPt)
        If Math.Abs(pLength - testLength) < pTol Then
            Return True
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' First requires the distance to Center to match the radius within pTol. Points within pTol of
    ''' either end are accepted at once; otherwise the CheckSweep span rule is applied to the
    ''' point's angle. Equal start and end angles accept any point on the circle.
    ''' </summary>
    Public Function PointOnArc(ByVal iArc As GeometryEntity, ByVal iPt As dPoint, Optional ByVal pTol As Double = 0.0002) As Boolean

        Dim sAngle, tAngle, eAngle As Double
        Dim dist As Double = GetDistance(iArc.Center, iPt)
        If Math.Abs(dist - Math.Abs(iArc.Radius)) < pTol Then
            If GetDistance(iArc.StartPt, iPt) < pTol Then Return True
            If GetDistance(iArc.EndPt, iPt) < pTol Then Return True
            sAngle = GetAngle(iArc.Center, iArc.StartPt)
            tAngle = GetAngle(iArc.Center, iPt)
            eAngle = GetAngle(iArc.Center, iArc.EndPt)
            If sAngle = eAngle Then Return True
            If iArc.Type = entType.CWArc Then
                If sAngle > eAngle Then
                    If tAngle >= eAngle And tAngle <= sAngle Then Return True
                Else
                    If tAngle <= sAngle Or tAngle >= eAngle Then Return True
                End If
            Else
                If sAngle < eAngle Then
                    If tAngle >= sAngle And tAngle <= eAngle Then Return True
                Else
                    If tAngle <= eAngle Or tAngle >= sAngle Then Return True
                End If
            End If
        End If
        Return False

    End Function

    Public Function GetDistance(ByVal p1 As dPoint, ByVal p2 As dPoint) As Double

        Return Math.Sqrt(Math.Pow(p2.X - p1.X, 2) + Math.Pow(p2.Y - p1.Y, 2))

    End Function

    ''' <summary>
    ''' Returns the index of the TObjects entry owning the line or arc sub-entity nearest pPoint,
    ''' but only if that distance is at most PREFS.PickDistance divided by VP.Scale; otherwise −1.
    ''' Because of &lt;=, ties go to the later entry. With no sub-entities at all, lDist stays −1
    ''' and 0 is returned.
    ''' </summary>
    Public Function FindPickObject(ByVal pPoint As dPoint) As Integer

        Dim i, j As Integer
        Dim lDist As Double = -1
        Dim gDist As Double = 0
        Dim gObj As GeometryEntity
        Dim tIndex As Integer = 0

        For i = 1 To UBound(TObjects)
            For j = 1 To UBound(TObjects(i).gFile)
                gObj = TObjects(i).gFile(j)
                Select Case gObj.Type
                    Case entType.Rapid, entType.Feed
                        gDist = GetClosestDistL(gObj, pPoint)
                    Case entType.CWArc, entType.CCWArc
                        gDist = GetClosestDistA(gObj, pPoint)
                End Select
                If lDist < 0 Then
                    lDist = gDist
                    tIndex = i
                Else
                    If gDist <= lDist Then
                        lDist = gDist
                        tIndex = i
                    End If
                End If
            Next j
        Next i

        If lDist <= PREFS.PickDistance / VP.Scale Then
            Return tIndex
        Else
            Return -1
        End If

    End Function

    ''' <summary>
    ''' Index of the gFile entry nearest pPoint, considering only selected entries unless
    ''' SelectedOnly is False. Points use straight distance, and lines and arcs their
    ''' closest-distance helpers. nearDist receives the winning distance, or −1 alongside index −1
    ''' when nothing qualified. Ties go to the later entry.
    ''' </summary>
    Public Function FindNearestObject(ByVal pPoint As dPoint, Optional ByRef nearDist As Double = 0, Optional ByVal SelectedOnly As Boolean = True) As Integer

        Dim i As Integer
        Dim lDist As Double = -1
        Dim gDist As Double = 0
        Dim gObj As GeometryEntity
        Dim tIndex As Integer = -1

        For i = 1 To UBound(gFile)
            If SelectedOnly = False Or gFile(i).Selected = True Then
                gObj = gFile(i)
                Select Case gObj.Type
                    Case entType.Point
                        gDist = GetDistance(gObj.StartPt, pPoint)
                    Case entType.Rapid, entType.Feed
                        gDist = GetClosestDistL(gObj, pPoint)
                    Case entType.CWArc, entType.CCWArc
                        gDist = GetClosestDistA(gObj, pPoint)
                End Select
                If lDist < 0 Then
                    lDist = gDist
                    tIndex = i
                Else
                    If gDist <= lDist Then
                        lDist = gDist
                        tIndex = i
                    End If
                End If
            End If
        Next

        nearDist = lDist
        Return tIndex

    End Function

    ''' <summary>
    ''' Removes the inclusive range StartIndex..EndIndex from gFile by copying the tail down and
    ''' shrinking. Example: with UBound 10 and range 3..5, slots 6 to 10 move to 3 to 7 and the new
    ''' UBound is 10 − 2 − 1 = 7.
    ''' </summary>
    Public Sub DeleteGeometry(ByVal StartIndex As Integer, ByVal EndIndex As Integer)

        Dim i As Integer
        Dim nIndex As Integer = 0
        For i = EndIndex + 1 To UBound(gFile)
            gFile(StartIndex + nIndex) = gFile(i)
            nIndex += 1
        Next i
        ReDim Preserve gFile(UBound(gFile) - (EndIndex - StartIndex) - 1)

    End Sub

    ''' <summary>
    ''' Smallest distance from iPt to the lines and arcs in iFile, seeded from entry 1. An array
    ''' with nothing past slot 0 returns 0.
    ''' </summary>
    Public Function GetClosestDistance(ByVal iFile() As GeometryEntity, ByVal iPt As dPoint) As Double

        Dim i As Integer
        Dim pDist As Double = 0
        Dim cDist As Double

        If UBound(iFile) > 0 Then
            Select Case iFile(1).Type
                Case entType.Rapid, entType.Feed
                    pDist = GetClosestDistL(iFile(1), iPt)
                Case entType.CWArc, entType.CCWArc
                    pDist = GetClosestDistA(iFile(1), iPt)
            End Select
        Else
            Return 0
        End If
        If UBound(iFile) > 1 Then
            For i = 2 To UBound(iFile)
                Select Case iFile(i).Type
                    Case entType.Rapid, entType.Feed
                        cDist = GetClosestDistL(iFile(i), iPt)
                    Case entType.CWArc, entType.CCWArc
                        cDist = GetClosestDistA(iFile(i), iPt)
                End Select
                If cDist < pDist Then pDist = cDist
            Next i
        End If
        Return pDist

    End Function

    ''' <summary>
    ''' For a line, the perpendicular distance when the foot falls on the segment, else the distance
    ''' to the nearer end. For an arc, |distance to center − radius| when the point's direction lies
    ''' within the sweep (the CheckSweep rule), else the nearer end. Other types give 0.
    ''' GetClosestDistL and GetClosestDistA are these two halves on their own.
    ''' </summary>
    Public Function GetClosestDistObject(ByVal gObj As GeometryEntity, ByVal iPt As dPoint) As Double

        Dim dPt As dPoint
        Dim sDist, eDist As Double
        Dim pDist As Double = 0
        Dim lObj As GeometryEntity
        Dim uAngle, tAngle, lAngle As Double

        Select Case gObj.Type
            Case entType.Rapid, entType.Feed
                lObj = gObj
                dPt = PointPerp(lObj, iPt)
                If PointOnLine(lObj, dPt) Then
                    pDist = GetDistance(iPt, dPt)
                Else
                    sDist = GetDistance(gObj.StartPt, iPt)
                    eDist = GetDistance(gObj.EndPt, iPt)
                    If sDist <= eDist Then
                        pDist = sDist
                    Else
                        pDist = eDist
                    End If
                End If
            Case entType.CWArc, entType.CCWArc
                uAngle = GetAngle(gObj.Center, gObj.StartPt)
                tAngle = GetAngle(gObj.Center, iPt)
                lAngle = GetAngle(gObj.Center, gObj.EndPt)
                If uAngle = lAngle Then Return Math.Abs(GetDistance(gObj.Center, iPt) - GetDistance(gObj.Center, gObj.StartPt))
                If gObj.Type = entType.CWArc Then
                    If uAngle > lAngle Then
                        If tAngle >= lAngle And tAngle <= uAngle Then Return Math.Abs(GetDistance(gObj.Center, iPt) - GetDistance(gObj.Center, gObj.StartPt))
                    Else
                        If tAngle <= uAngle Or tAngle >= lAngle Then Return Math.Abs(GetDistance(gObj.Center, iPt) - GetDistance(gObj.Center, gObj.StartPt))
                    End If
                Else
                    If uAngle < lAngle Then
                        If tAngle >= uAngle And tAngle <= lAngle Then Return Math.Abs(GetDistance(gObj.Center, iPt) - GetDistance(gObj.Center, gObj.StartPt))
                    Else
                        If tAngle <= lAngle Or tAngle >= uAngle Then Return Math.Abs(GetDistance(gObj.Center, iPt) - GetDistance(gObj.Center, gObj.StartPt))
                    End If
                End If
                sDist = GetDistance(gObj.StartPt, iPt)
                eDist = GetDistance(gObj.EndPt, iPt)
                If sDist <= eDist Then
                    pDist = sDist
                Else
                    pDist = eDist
                End If
        End Select
        Return pDist

    End Function

    ''' <summary>
    ''' The line half of GetClosestDistObject: perpendicular distance when the foot lies on the
    ''' segment, otherwise the nearer endpoint.
    ''' </summary>
    Public Function GetClosestDistL(ByVal iLine As GeometryEntity, ByVal dP As dPoint) As Double

        Dim pDist As Double
        Dim dPt As dPoint = PointPerp(iLine, dP)
        Dim sDist, eDist As Double

        If PointOnLine(iLine, dPt) Then
            pDist = GetDistance(dP, dPt)
        Else
            sDist = GetDistance(iLine.StartPt, dP)
            eDist = GetDistance(iLine.EndPt, dP)
            If sDist <= eDist Then
                pDist = sDist
            Else
                pDist = eDist
            End If
        End If
        Return pDist

    End Function

    ''' <summary>
    ''' The arc half. Example: an arc of radius 5 about the origin whose span includes angle 0 gives
    ''' 3 for the point (8,0); outside the span, the nearer endpoint's distance is returned.
    ''' </summary>
    Public Function GetClosestDistA(ByVal gObj As GeometryEntity, ByVal dP As dPoint) As Double

        Dim uAngle As Double = GetAngle(gObj.Center, gObj.StartPt)
        Dim tAngle As Double = GetAngle(gObj.Center, dP)
        Dim lAngle As Double = GetAngle(gObj.Center, gObj.EndPt)
        If uAngle = lAngle Then Return Math.Abs(GetDistance(gObj.Center, dP) - GetDistance(gObj.Center, gObj.StartPt))
        If gObj.Type = entType.CWArc Then
            If uAngle > lAngle Then
                If tAngle >= lAngle And tAngle <= uAngle Then Return Math.Abs(GetDistance(gObj.Center, dP) - GetDistance(gObj.Center, gObj.StartPt))
            Else
                If tAngle <= uAngle Or tAngle >= lAngle Then Return Math.Abs(GetDistance(gObj.Center, dP) - GetDistance(gObj.Center, gObj.StartPt))
            End If
        Else
            If uAngle < lAngle Then
                If tAngle >= uAngle And tAngle <= lAngle Then Return Math.Abs(GetDistance(gObj.Center, dP) - GetDistance(gObj.Center, gObj.StartPt))
            Else
                If tAngle <= lAngle Or tAngle >= uAngle Then Return Math.Abs(GetDistance(gObj.Center, dP) - GetDistance(gObj.Center, gObj.StartPt))
            End If
        End If
        Dim sD As Double = GetDistance(gObj.StartPt, dP)
        Dim eD As Double = GetDistance(gObj.EndPt, dP)
        If sD <= eD Then
            Return sD
        Else
            Return eD
        End If

    End Function

    ''' <summary>
    ''' Distance from the midpoint of chord dl to gObj's circle, measured along the chord's
    ''' perpendicular bisector, taking the nearer of its two crossings. When dl's ends lie on the
    ''' arc this is the sagitta. Example: radius 5 and a chord 8 long sit 3 from the center, so the
    ''' result is 5 − 3 = 2. A tangent touch or a miss gives 0.
    ''' </summary>
    Public Function GetChordalDistance(ByVal gObj As GeometryEntity, ByVal dl As GeometryEntity) As Double

        Dim PPrep As GeometryEntity
        PPrep.StartPt.X = (dl.StartPt.X + dl.EndPt.X) / 2
        PPrep.StartPt.Y = (dl.StartPt.Y + dl.EndPt.Y) / 2
        PPrep.EndPt.X = PPrep.StartPt.X + (dl.EndPt.Y - dl.StartPt.Y)
        PPrep.EndPt.Y = PPrep.StartPt.Y + (dl.StartPt.X - dl.EndPt.X)
        Dim I1, I2 As dPoint
        Dim iInt As Integer = GetLAIntersect(PPrep, gObj, I1, I2)
        Dim d1, d2 As Double
        If iInt = 1 Then
            d1 = GetDistance(PPrep.StartPt, I1)
            d2 = GetDistance(PPrep.StartPt, I2)
            If d1 < d2 Then
                Return d1
            Else
                Return d2
            End If
        ElseIf iInt = 2 Then
            Return 0
        Else
            Return 0
        End If

    End Function

    ''' <summary>
    ''' Meets the infinite lines through both segments by Cramer's rule on A·x + B·y = C forms,
    ''' without checking segment bounds. A determinant under 1e-6 in magnitude counts as parallel:
    ''' False is returned and iPoint is left as it was. Example: (0,0)-(2,2) and (0,2)-(2,0) give
    ''' determinant 8 and meet at (1,1).
    ''' </summary>
    Public Function LineIntersect(ByVal iLine1 As GeometryEntity, ByVal iLine2 As GeometryEntity, ByRef iPoint As dPoint) As Boolean

        Dim A1 As Double = iLine1.StartPt.Y - iLine1.EndPt.Y
        Dim B1 As Double = iLine2.StartPt.Y - iLine2.EndPt.Y
        Dim A2 As Double = iLine1.EndPt.X - iLine1.StartPt.X
        Dim B2 As Double = iLine2.EndPt.X - iLine2.StartPt.X
        Dim C1 As Double = A1 * iLine1.StartPt.X + A2 * iLine1.StartPt.Y
        Dim C2 As Double = B1 * iLine2.StartPt.X + B2 * iLine2.StartPt.Y
        If Math.Abs(A2 * B1 - A1 * B2) < 0.000001 Then Return False
        iPoint.X = (C1 * B2 - A2 * C2) / (B2 * A1 - B1 * A2)
        iPoint.Y = (C1 * B1 - A1 * C2) / (A2 * B1 - A1 * B2)
        Return True

    End Function

    ''' <summary>
    ''' Meets the infinite line with the arc's full circle, ignoring its sweep. Code 0 means the
    ''' line misses by more than 0.0001. Code 2 means a tangent touch, with only I1 set, at the foot
    ''' point. Code 1 means two crossings, placed sqrt(r² − d²) either way along the line from the
    ''' foot. Example: radius 5 about the origin and the line y = 3 from left to right give I1 (4,3)
    ''' and I2 (-4,3).
    ''' </summary>
    Public Function GetLAIntersect(ByVal iLine As GeometryEntity, ByVal iArc As GeometryEntity, ByRef I1 As dPoint, ByRef I2 As dPoint) As Integer

        Dim RPoint As dPoint
        Dim lDist As Double
        Dim tLen As Double

        RPoint = PointPerp(iLine, iArc.Center)
        lDist = GetDistance(iArc.Center, RPoint)
        If lDist > iArc.Radius + 0.0001 Then
            Return 0
        ElseIf Math.Abs(lDist - iArc.Radius) < 0.0001 Then
            I1 = RPoint
            Return 2
        Else
            Dim lAngle As Double = GetAngle(iLine.StartPt, iLine.EndPt)
            tLen = (Math.Sqrt(Math.Abs(iArc.Radius ^ 2 - Math.Pow(lDist, 2))))
            Dim aX As Double = Math.Cos(lAngle) * tLen
            Dim aY As Double = Math.Sin(lAngle) * tLen
            I1 = RPoint
            I1.X = RPoint.X + aX
            I1.Y = RPoint.Y + aY
            I2 = RPoint
            I2.X = RPoint.X - aX
            I2.Y = RPoint.Y - aY
            Return 1
        End If

    End Function

    ''' <summary>
    ''' Dispatches on the picked pair, using Type &lt; 2 for a line and Type &gt; 1 for an arc, and
    ''' a line–arc pair in either order reaches FilletLineArc with the line first. fObj must already
    ''' be the fillet circle: each helper returns False unless fObj touches both entities
    ''' tangentially within 0.0001. If no branch applies, False is returned.
    ''' </summary>
    Public Function FilletObjects(ByRef gObj1 As GeometryEntity, ByVal pPt1 As dPoint, _
                                  ByRef gObj2 As GeometryEntity, ByVal pPt2 As dPoint, _
                                  ByRef fObj As GeometryEntity) As Boolean

        Dim rValue As Boolean
        If gObj1.Type < 2 And gObj2.Type < 2 Then
            rValue = FilletLineLine(gObj1, pPt1, gObj2, pPt2, fObj)
        ElseIf (gObj1.Type < 2) = (gObj2.Type > 1) Then
            If gObj1.Type < 2 Then
                rValue = FilletLineArc(gObj1, pPt1, gObj2, pPt2, fObj)
            Else
                rValue = FilletLineArc(gObj2, pPt2, gObj1, pPt1, fObj)
            End If
        ElseIf gObj1.Type > 1 And gObj2.Type > 1 Then
            rValue = FilletArcArc(gObj1, pPt1, gObj2, pPt2, fObj)
        End If
        Return rValue

    End Function

    ''' <summary>
    ''' The tangent points R1 and R2 are where fObj touches each line (code 2). The corner op1 of
    ''' the two infinite lines decides which end moves. If the corner lies on the segment, the end
    ''' on the far side of the pick is moved, so the picked part stays. Otherwise the end nearer the
    ''' corner moves. fObj then runs from R1 to R2.
    ''' </summary>
    Public Function FilletLineLine(ByRef gObj1 As GeometryEntity, ByVal pPt1 As dPoint, _
                                   ByRef gObj2 As GeometryEntity, ByVal pPt2 As dPoint, _
                                   ByRef fObj As GeometryEntity) As Boolean

        Dim rInt As Integer
        Dim FI1, FI2 As dPoint
        rInt = GetLAIntersect(gObj1, fObj, FI1, FI2)
        Dim R1 As dPoint
        If rInt = 2 Then
            R1 = FI1
        Else
            Return False
        End If
        rInt = GetLAIntersect(gObj2, fObj, FI1, FI2)
        Dim R2 As dPoint
        If rInt = 2 Then
            R2 = FI1
        Else
            Return False
        End If
        ' These copies hold the original geometry for the side tests, since gObj1 and gObj2 are
        ' ByRef and change below.
        Dim gO1 As GeometryEntity = gObj1
        Dim gO2 As GeometryEntity = gObj2
        Dim op1 As dPoint
        If LineIntersect(gO1, gO2, op1) = False Then Return False

        If PointOnLine(gO1, op1, 0.0002) Then
            If GetDistance(gO1.StartPt, pPt1) < GetDistance(gO1.StartPt, op1) Then
                gObj1.EndPt = R1
            Else
                gObj1.StartPt = R1
            End If
        Else
            If (GetDistance(gO1.StartPt, op1) < GetDistance(gO1.EndPt, op1)) Then
                gObj1.StartPt = R1
            Else
                gObj1.EndPt = R1
            End If
        End If
        fObj.StartPt = R1
        If PointOnLine(gO2, op1, 0.0002) Then
            If (GetDistance(gO2.StartPt, pPt2) < GetDistance(gO2.StartPt, op1)) Then
                gObj2.EndPt = R2
            Else
                gObj2.StartPt = R2
            End If
        Else
            If (GetDistance(gO2.StartPt, op1) < GetDistance(gO2.EndPt, op1)) Then
                gObj2.StartPt = R2
            Else
                gObj2.EndPt = R2
            End If
        End If
        fObj.EndPt = R2
        ' An arc from R1 to R2 in fObj's current direction could go the long way round, so a sweep
        ' over π flips the direction to take the short side.
        If GetSweepAngle(fObj) > PI Then
            If fObj.Type = entType.CWArc Then
                fObj.Type = entType.CCWArc
            Else
                fObj.Type = entType.CWArc
            End If
        End If
        Return True

    End Function

    ''' <summary>
    ''' Works like FilletLineLine, but the arc's tangent point comes from GetAAIntersect code 2. The
    ''' corner op1 is where the line crosses the arc's circle, and of two crossings the one nearer
    ''' the fillet center is used. The arc end to move is chosen by sweep from its start: a pick
    ''' before the corner keeps the start portion. With no crossing on the arc, a pick in the first
    ''' half of the sweep moves StartPt.
    ''' </summary>
    Public Function FilletLineArc(ByRef gObj1 As GeometryEntity, ByVal pPt1 As dPoint, _
                                  ByRef gObj2 As GeometryEntity, ByVal pPt2 As dPoint, _
                                  ByRef fObj As GeometryEntity) As Boolean

        Dim rInt As Integer
        Dim FI1, FI2 As dPoint
        rInt = GetLAIntersect(gObj1, fObj, FI1, FI2)
        Dim R1 As dPoint
        If rInt = 2 Then
            R1 = FI1
        Else
            Return False
        End If
        rInt = GetAAIntersect(gObj2, fObj, FI1, FI2)
        Dim R2 As dPoint
        If rInt = 2 Then
            R2 = FI1
        Else
            Return False
        End If
        Dim gO1 As GeometryEntity = gObj1
        Dim gO2 As GeometryEntity = gObj2
        Dim op1 As dPoint
        ' rInt now holds the line–circle code, and the tests below read rInt > 0 as op1 being a
        ' real crossing.
        rInt = GetLAIntersect(gO1, gO2, op1, FI2)
        If rInt = 1 Then
            If GetDistance(fObj.Center, FI2) < GetDistance(fObj.Center, op1) Then op1 = FI2
        End If

        If rInt > 0 And PointOnLine(gO1, op1, 0.0002) Then
            If GetDistance(gO1.StartPt, pPt1) < GetDistance(gO1.StartPt, op1) Then
                gObj1.EndPt = R1
            Else
                gObj1.StartPt = R1
            End If
        Else
            ' Without a usable corner, the line end nearer the pick is the one moved.
            If (GetDistance(gO1.StartPt, pPt1) < GetDistance(gO1.EndPt, pPt1)) Then
                gObj1.StartPt = R1
            Else
                gObj1.EndPt = R1
            End If
        End If
        fObj.StartPt = R1

        If rInt > 0 And PointOnArc(gO2, op1, 0.0002) Then
            If (GetSweepAngle2(gO2, pPt2) < GetSweepAngle2(gO2, op1)) Then
                gObj2.EndPt = R2
            Else
                gObj2.StartPt = R2
            End If
        Else
            If (GetSweepAngle2(gO2, pPt2) < GetSweepAngle(gObj2) / 2) Then
                gObj2.StartPt = R2
            Else
                gObj2.EndPt = R2
            End If
        End If
        fObj.EndPt = R2

        If GetSweepAngle(fObj) > PI Then
            If fObj.Type = entType.CWArc Then
                fObj.Type = entType.CCWArc
            Else
                fObj.Type = entType.CWArc
            End If
        End If
        Return True

    End Function

    ''' <summary>
    ''' The arc–arc form. Both tangent points come from GetAAIntersect code 2, and the corner is the
    ''' crossing of the two circles nearer the fillet center. Each arc's moved end is chosen by the
    ''' same sweep comparisons as in FilletLineArc.
    ''' </summary>
    Public Function FilletArcArc(ByRef gObj1 As GeometryEntity, ByVal pPt1 As dPoint, _
                                 ByRef gObj2 As GeometryEntity, ByVal pPt2 As dPoint, _
                                 ByRef fObj As GeometryEntity) As Boolean

        Dim rInt As Integer
        Dim FI1, FI2 As dPoint
        rInt = GetAAIntersect(gObj1, fObj, FI1, FI2)
        Dim R1 As dPoint
        If rInt = 2 Then
            R1 = FI1
        Else
            Return False
        End If
        rInt = GetAAIntersect(gObj2, fObj, FI1, FI2)
        Dim R2 As dPoint
        If rInt = 2 Then
            R2 = FI1
        Else
            Return False
        End If
        Dim gO1 As GeometryEntity = gObj1
        Dim gO2 As GeometryEntity = gObj2
        Dim op1 As dPoint
        rInt = GetAAIntersect(gO1, gO2, op1, FI2)
        If rInt = 1 Then
            If GetDistance(fObj.Center, FI2) < GetDistance(fObj.Center, op1) Then op1 = FI2
        End If
        If rInt > 0 And PointOnArc(gO1, op1, 0.0002) Then
            If GetSweepAngle2(gO1, pPt1) < GetSweepAngle2(gO1, op1) Then
                gObj1.EndPt = R1
            Else
                gObj1.StartPt = R1
            End If
        Else
            If GetSweepAngle2(gO1, pPt1) < GetSweepAngle(gObj1) / 2 Then
                gObj1.StartPt = R1
            Else
                gObj1.EndPt = R1
            End If
        End If
        fObj.StartPt = R1

        If rInt > 0 And PointOnArc(gO2, op1, 0.0002) Then
            If GetSweepAngle2(gO2, pPt2) < GetSweepAngle2(gO2, op1) Then
                gObj2.EndPt = R2
            Else
                gObj2.StartPt = R2
            End If
        Else
            If GetSweepAngle2(gO2, pPt2) < GetSweepAngle(gObj2) / 2 Then
                gObj2.StartPt = R2
            Else
                gObj2.EndPt = R2
            End If
        End If
        fObj.EndPt = R2

        If GetSweepAngle(fObj) > PI Then
            If fObj.Type = entType.CWArc Then
                fObj.Type = entType.CCWArc
            Else
                fObj.Type = entType.CWArc
            End If
        End If
        Return True

    End Function

    ''' <summary>
    ''' Dispatches the same way as FilletObjects and returns how many circles of radius dRadius,
    ''' tangent to both entities, were placed in tObj(1..n).
    ''' </summary>
    Public Function GetCircleTanTanRadius(ByVal gObj1 As GeometryEntity, ByVal gObj2 As GeometryEntity, ByVal dRadius As Double, ByRef tObj() As GeometryEntity) As Integer

        Dim rInt As Integer
        If gObj1.Type < 2 And gObj2.Type < 2 Then
            rInt = GetCircleTanTanRadiusLL(gObj1, gObj2, dRadius, tObj)
        ElseIf (gObj1.Type < 2) = (gObj2.Type > 1) Then
            If gObj1.Type < 2 Then
                rInt = GetCircleTanTanRadiusLA(gObj1, gObj2, dRadius, tObj)
            Else
                rInt = GetCircleTanTanRadiusLA(gObj2, gObj1, dRadius, tObj)
            End If
        ElseIf gObj1.Type > 1 And gObj2.Type > 1 Then
            rInt = GetCircleTanTanRadiusAA(gObj1, gObj2, dRadius, tObj)
        End If
        Return rInt

    End Function

    ''' <summary>
    ''' Centers of circles tangent to two lines lie on copies of the lines offset by ±dRadius, so
    ''' the four pairings of offsets give up to four centers; parallel pairs add none. Example: the
    ''' x and y axes with radius 1 give centers at (±1, ±1).
    ''' </summary>
    Public Function GetCircleTanTanRadiusLL(ByVal gObj1 As GeometryEntity, ByVal gObj2 As GeometryEntity, ByVal dRadius As Double, ByRef tObj() As GeometryEntity) As Integer

        ReDim tObj(0)
        Dim lObj1, lObj2, lObj3, lObj4 As GeometryEntity
        lObj1 = OffsetLine(gObj1, dRadius)
        lObj2 = OffsetLine(gObj1, -dRadius)
        lObj3 = OffsetLine(gObj2, dRadius)
        lObj4 = OffsetLine(gObj2, -dRadius)
        Dim tPt As dPoint
        If LineIntersect(lObj1, lObj3, tPt) Then
            ReDim Preserve tObj(UBound(tObj) + 1)
            tObj(UBound(tObj)) = CreateCircle(tPt, dRadius)
        End If
        If LineIntersect(lObj1, lObj4, tPt) Then
            ReDim Preserve tObj(UBound(tObj) + 1)
            tObj(UBound(tObj)) = CreateCircle(tPt, dRadius)
        End If
        If LineIntersect(lObj2, lObj3, tPt) Then
            ReDim Preserve tObj(UBound(tObj) + 1)
            tObj(UBound(tObj)) = CreateCircle(tPt, dRadius)
        End If
        If LineIntersect(lObj2, lObj4, tPt) Then
            ReDim Preserve tObj(UBound(tObj) + 1)
            tObj(UBound(tObj)) = CreateCircle(tPt, dRadius)
        End If
        Return UBound(tObj)

    End Function

    ''' <summary>
    ''' Tangent centers must lie both on a line offset by dRadius and on a ring concentric with the
    ''' arc, and AddTangentCircles adds one circle per meeting point. Only the full circle is used,
    ''' so the arc's sweep is ignored.
    ''' </summary>
    Public Function GetCircleTanTanRadiusLA(ByVal gObj1 As GeometryEntity, ByVal gObj2 As GeometryEntity, ByVal dRadius As Double, ByRef tObj() As GeometryEntity) As Integer

        ReDim tObj(0)
        Dim I1, I2 As dPoint
        Dim iLine, iRing As GeometryEntity
        ' A line that misses the circle admits only circles outside it on the arc's side: the line
        ' is offset toward the center and paired with a ring of radius arcRadius + dRadius.
        ' Otherwise both sides and both arcRadius ± dRadius rings are tried, the inner ring only
        ' while arcRadius > dRadius.
        Dim footPt As dPoint = PointPerp(gObj1, gObj2.Center)
        Dim lineDist As Double = GetDistance(gObj2.Center, footPt)
        Dim arcRadius As Double = GetDistance(gObj2.Center, gObj2.StartPt)
        If lineDist > arcRadius Then
            ' IsLeft is True when the center lies left of the line's travel, which is the side a
            ' positive OffsetLine distance moves toward.
            If IsLeft(gObj1.StartPt, gObj1.EndPt, gObj2.Center) Then
                iLine = OffsetLine(gObj1, dRadius)
            Else
                iLine = OffsetLine(gObj1, -dRadius)
            End If
            iRing = CreateCircle(gObj2.Center, arcRadius + dRadius)
            AddTangentCircles(tObj, iRing, iLine, I1, I2, dRadius)
        Else
            iRing = CreateCircle(gObj2.Center, arcRadius + dRadius)
            iLine = OffsetLine(gObj1, dRadius)
            AddTangentCircles(tObj, iRing, iLine, I1, I2, dRadius)
            iLine = OffsetLine(gObj1, -dRadius)
            AddTangentCircles(tObj, iRing, iLine, I1, I2, dRadius)
            If arcRadius - dRadius > 0 Then
                iRing = CreateCircle(gObj2.Center, arcRadius - dRadius)
                iLine = OffsetLine(gObj1, dRadius)
                AddTangentCircles(tObj, iRing, iLine, I1, I2, dRadius)
                iLine = OffsetLine(gObj1, -dRadius)
                AddTangentCircles(tObj, iRing, iLine, I1, I2, dRadius)
            End If
        End If
        Return UBound(tObj)

    End Function

    ''' <summary>
    ''' Adds a circle of dRadius at each point where oLine meets the ring oRing: two for a crossing,
    ''' one for a tangent touch. iPt1 and iPt2 are scratch values, and the caller's copies do not
    ''' change.
    ''' </summary>
    Private Sub AddTangentCircles(ByRef tObj() As GeometryEntity, ByVal oRing As GeometryEntity, ByVal oLine As GeometryEntity, ByVal iPt1 As dPoint, ByVal iPt2 As dPoint, ByVal dRadius As Double)

        ' GetLAIntersect reports two crossings as code 1 and a tangent touch as code 2, which is
        ' why code 1 adds two circles here.
        Dim rInt As Integer = GetLAIntersect(oLine, oRing, iPt1, iPt2)
        If rInt = 1 Then
            ReDim Preserve tObj(UBound(tObj) + 1)
            tObj(UBound(tObj)) = CreateCircle(iPt1, dRadius)
            ReDim Preserve tObj(UBound(tObj) + 1)
            tObj(UBound(tObj)) = CreateCircle(iPt2, dRadius)
        ElseIf rInt = 2 Then
            ReDim Preserve tObj(UBound(tObj) + 1)
            tObj(UBound(tObj)) = CreateCircle(iPt1, dRadius)
        End If

    End Sub

    ''' <summary>
    ''' Centers tangent to two circles lie on rings of radius r ± dRadius about each center. All
    ''' four sign pairings are tried, any ring without a positive radius is skipped, and each
    ''' crossing becomes a circle. Example: unit circles at (0,0) and (4,0) with dRadius 1 give
    ''' rings of radius 2 touching at (2,0); only the +,+ pairing has two positive rings, so one
    ''' circle is added there.
    ''' </summary>
    Public Function GetCircleTanTanRadiusAA(ByVal gObj1 As GeometryEntity, ByVal gObj2 As GeometryEntity, ByVal dRadius As Double, ByRef tObj() As GeometryEntity) As Integer

        ReDim tObj(0)
        Dim iObj1 As GeometryEntity = gObj1
        Dim iObj2 As GeometryEntity = gObj2
        Dim R1 As Double = iObj1.Radius + dRadius
        Dim R2 As Double = iObj2.Radius + dRadius
        Dim e1, e2 As dPoint
        Dim rInt As Integer
        If R1 > 0 And R2 > 0 Then
            rInt = GetAAIntersect(CreateCircle(iObj1.Center, R1), CreateCircle(iObj2.Center, R2), e1, e2)
            If rInt = 1 Then
                ReDim Preserve tObj(UBound(tObj) + 1)
                tObj(UBound(tObj)) = CreateCircle(e1, dRadius)
                ReDim Preserve tObj(UBound(tObj) + 1)
                tObj(UBound(tObj)) = CreateCircle(e2, dRadius)
            ElseIf rInt = 2 Then
                ReDim Preserve tObj(UBound(tObj) + 1)
                tObj(UBound(tObj)) = CreateCircle(e1, dRadius)
            End If
        End If

        iObj1 = gObj1
        R1 = iObj1.Radius - dRadius
        iObj2 = gObj2
        R2 = iObj2.Radius + dRadius
        If R1 > 0 And R2 > 0 Then
            rInt = GetAAIntersect(CreateCircle(iObj1.Center, R1), CreateCircle(iObj2.Center, R2), e1, e2)
            If rInt = 1 Then
                ReDim Preserve tObj(UBound(tObj) + 1)
                tObj(UBound(tObj)) = CreateCircle(e1, dRadius)
                ReDim Preserve tObj(UBound(tObj) + 1)
                tObj(UBound(tObj)) = CreateCircle(e2, dRadius)
            ElseIf rInt = 2 Then
                ReDim Preserve tObj(UBound(tObj) + 1)
                tObj(UBound(tObj)) = CreateCircle(e1, dRadius)
            End If
        End If

        iObj1 = gObj1
        R1 = iObj1.Radius + dRadius
        iObj2 = gObj2
        R2 = iObj2.Radius - dRadius
        If R1 > 0 And R2 > 0 Then
            rInt = GetAAIntersect(CreateCircle(iObj1.Center, R1), CreateCircle(iObj2.Center, R2), e1, e2)
            If rInt = 1 Then
                ReDim Preserve tObj(UBound(tObj) + 1)
                tObj(UBound(tObj)) = CreateCircle(e1, dRadius)
                ReDim Preserve tObj(UBound(tObj) + 1)
                tObj(UBound(tObj)) = CreateCircle(e2, dRadius)
            ElseIf rInt = 2 Then
                ReDim Preserve tObj(UBound(tObj) + 1)
                tObj(UBound(tObj)) = CreateCircle(e1, dRadius)
            End If
        End If

        iObj1 = gObj1
        R1 = iObj1.Radius - dRadius
        iObj2 = gObj2
        R2 = iObj2.Radius - dRadius
        If R1 > 0 And R2 > 0 Then
            rInt = GetAAIntersect(CreateCircle(iObj1.Center, R1), CreateCircle(iObj2.Center, R2), e1, e2)
            If rInt = 1 Then
                ReDim Preserve tObj(UBound(tObj) + 1)
                tObj(UBound(tObj)) = CreateCircle(e1, dRadius)
                ReDim Preserve tObj(UBound(tObj) + 1)
                tObj(UBound(tObj)) = CreateCircle(e2, dRadius)
            ElseIf rInt = 2 Then
                ReDim Preserve tObj(UBound(tObj) + 1)
                tObj(UBound(tObj)) = CreateCircle(e1, dRadius)
            End If
        End If
        Return UBound(tObj)

    End Function

    Public Function GetCircleTangent3(ByVal gObj1 As GeometryEntity, ByVal gObj2 As GeometryEntity, ByVal gObj3 As GeometryEntity, ByRef tObj() As GeometryEntity) As Integer

        ReDim tObj(0)
        If gObj1.Type = entType.Point Or gObj2.Type = entType.Point Or gObj3.Type = entType.Point Then Return 0

        Dim LCount, ACount As Integer
        If gObj1.Type < 2 Then LCount += 1 Else ACount += 1
        If gObj2.Type < 2 Then LCount += 1 Else ACount += 1
        If gObj3.Type < 2 Then LCount += 1 Else ACount += 1

        Select Case LCount
            Case 3
                Dim bl1, bl2 As GeometryEntity
                If CreateBisectorLine2(gObj1, gObj2, bl1) Then
                    If CreateBisectorLine2(gObj2, gObj3, bl2) Then
                        Dim cP As dPoint
                        If LineIntersect(bl1, bl2, cP) Then
                            Dim iTan As GeometryEntity
                            Dim cRad As Double = GetDistance(cP, PointPerp(gObj1, cP))
                            ' The circle is stored as a CWArc whose start and end are both the
                            ' point at angle 0, which the sweep code reads as a full circle.
                            iTan = New GeometryEntity(entType.CWArc, ToPoint(cP.X + cRad, cP.Y), ToPoint(cP.X + cRad, cP.Y), cP)
                            ReDim tObj(1)
                            tObj(1) = iTan
                            Return 1
                        Else
                            Return -1
                        End If
                    End If
                End If
                Return -1
            Case 2
                Dim iBisect As GeometryEntity
                Dim linePts As GeometryEntity
                Dim vLine1 As GeometryEntity
                Dim cArc, ALine1, ALine2 As GeometryEntity
                Dim BL1, BL2 As GeometryEntity
                Dim iPt, iPt2 As dPoint
                Dim iInt As Integer
                Dim bisectFound As Boolean
                ' The arc's place among the three arguments decides which two entities form the
                ' line pair; the bisector of that pair carries the candidate centers.
                If gObj1.Type > 1 Then
                    bisectFound = CreateBisectorLine2(gObj2, gObj3, iBisect)
                    cArc = gObj1
                    linePts = gObj2
                    vLine1 = gObj3
                ElseIf gObj2.Type > 1 Then
                    bisectFound = CreateBisectorLine2(gObj1, gObj3, iBisect)
                    cArc = gObj2
                    linePts = gObj1
                    vLine1 = gObj3
                ElseIf gObj3.Type > 1 Then
                    bisectFound = CreateBisectorLine2(gObj1, gObj2, iBisect)
                    cArc = gObj3
                    linePts = gObj1
                    vLine1 = gObj2
                End If
                ' ALine1 and ALine2 run parallel to the two lines and touch the arc's circle on
                ' the side away from each line, taking the crossing farther from the foot point.
                ALine1.StartPt = PointPerp(linePts, cArc.Center)
                ALine1.EndPt = cArc.Center
                iInt = GetLAIntersect(ALine1, cArc, iPt, iPt2)
                If GetDistance(ALine1.StartPt, iPt2) > GetDistance(ALine1.StartPt, iPt) Then
                    ALine1.StartPt = iPt2
                Else
                    ALine1.StartPt = iPt
                End If
                ALine1.EndPt.X = ALine1.StartPt.X + (linePts.EndPt.X - linePts.StartPt.X)
                ALine1.EndPt.Y = ALine1.StartPt.Y + (linePts.EndPt.Y - linePts.StartPt.Y)

                ALine2.StartPt = PointPerp(vLine1, cArc.Center)
                ALine2.EndPt = cArc.Center
                iInt = GetLAIntersect(ALine2, cArc, iPt, iPt2)
                If GetDistance(ALine2.StartPt, iPt2) > GetDistance(ALine2.StartPt, iPt) Then
                    ALine2.StartPt = iPt2
                Else
                    ALine2.StartPt = iPt
                End If
                ALine2.EndPt.X = ALine2.StartPt.X + (vLine1.EndPt.X - vLine1.StartPt.X)
                ALine2.EndPt.Y = ALine2.StartPt.Y + (vLine1.EndPt.Y - vLine1.StartPt.Y)

                ' BL1 joins the corner of the two lines to the corner of those parallels. Radii
                ' drawn from the arc's center to where BL1 meets the circle cross the bisector at
                ' the two candidate centers.
                LineIntersect(linePts, vLine1, BL1.StartPt)
                LineIntersect(ALine1, ALine2, BL1.EndPt)

                iInt = GetLAIntersect(BL1, cArc, iPt, iPt2)
                BL1.StartPt = cArc.Center
                BL1.EndPt = iPt
                BL2.StartPt = cArc.Center
                BL2.EndPt = iPt2
                LineIntersect(iBisect, BL1, iPt)
                LineIntersect(iBisect, BL2, iPt2)

                Dim iTan1 As dPoint = iPt
                Dim iTan2 As dPoint = iPt2
                Dim OTan As GeometryEntity
                Dim tRad As Double
                tRad = GetDistance(iTan1, PointPerp(linePts, iTan1))
                OTan = New GeometryEntity(entType.CWArc, ToPoint(iTan1.X + tRad, iTan1.Y), ToPoint(iTan1.X + tRad, iTan1.Y), iTan1)
                ReDim tObj(2)
                tObj(1) = OTan
                tRad = GetDistance(iTan2, PointPerp(linePts, iTan2))
                OTan = New GeometryEntity(entType.CWArc, ToPoint(iTan2.X + tRad, iTan2.Y), ToPoint(iTan2.X + tRad, iTan2.Y), iTan2)
                tObj(2) = OTan
                Return 2
            Case 1
                Return 0
            Case 0
                Return 0
        End Select
        Return 0

    End Function

    ''' <summary>
    ''' Unit-length line from pVertex along the plain mean of the angles to iPt1 and iPt2. The
    ''' angles are averaged as they are, so directions on either side of 0 average toward the
    ''' opposite side: 0.1 and 6.0 rad give 3.05 rad.
    ''' </summary>
    Public Function CreateBisectorLine(ByVal iPt1 As dPoint, ByVal pVertex As dPoint, ByVal iPt2 As dPoint) As GeometryEntity

        Dim bisectLine As GeometryEntity
        bisectLine.StartPt = pVertex
        Dim angle1 As Double = GetAngle(pVertex, iPt1)
        Dim angle2 As Double = GetAngle(pVertex, iPt2)
        Dim iAngle As Double = (angle1 + angle2) / 2
        bisectLine.EndPt.X = bisectLine.StartPt.X + Math.Cos(iAngle)
        bisectLine.EndPt.Y = bisectLine.StartPt.Y + Math.Sin(iAngle)
        Return bisectLine

    End Function

    ''' <summary>
    ''' Bisects the corner of two lines using, on each, the end farther from their intersection, so
    ''' the bisector runs between the segments' bodies. Parallel lines return False and leave bLine
    ''' as it was.
    ''' </summary>
    Public Function CreateBisectorLine2(ByVal iObj1 As GeometryEntity, ByVal iObj2 As GeometryEntity, ByRef bLine As GeometryEntity) As Boolean

        Dim Obj1 As GeometryEntity = iObj1
        Dim Obj2 As GeometryEntity = iObj2
        Dim iIntercept As dPoint
        If LineIntersect(Obj1, Obj2, iIntercept) Then
            Dim I1, I2 As dPoint
            If GetDistance(iIntercept, Obj1.StartPt) > GetDistance(iIntercept, Obj1.EndPt) Then
                I1 = Obj1.StartPt
            Else
                I1 = Obj1.EndPt
            End If
            If GetDistance(iIntercept, Obj2.StartPt) > GetDistance(iIntercept, Obj2.EndPt) Then
                I2 = Obj2.StartPt
            Else
                I2 = Obj2.EndPt
            End If
            bLine = CreateBisectorLine(I1, iIntercept, I2)
            Return True
        End If
        Return False

    End Function

    ''' <summary>
    ''' Uses the same far-end choice and produces both bisectors of the crossing: bLine1 along the
    ''' mean angle and bLine2 turned −90 degrees from it, each a unit-length Feed line starting at
    ''' the intersection.
    ''' </summary>
    Public Function CreateBisectorLines(ByVal iObj1 As GeometryEntity, ByVal iObj2 As GeometryEntity, ByRef bLine1 As GeometryEntity, ByRef bLine2 As GeometryEntity) As Boolean

        Dim iIntercept As dPoint
        If LineIntersect(iObj1, iObj2, iIntercept) Then
            Dim I1, I2 As dPoint
            If GetDistance(iIntercept, iObj1.StartPt) > GetDistance(iIntercept, iObj1.EndPt) Then
                I1 = iObj1.StartPt
            Else
                I1 = iObj1.EndPt
            End If
            If GetDistance(iIntercept, iObj2.StartPt) > GetDistance(iIntercept, iObj2.EndPt) Then
                I2 = iObj2.StartPt
            Else
                I2 = iObj2.EndPt
            End If
            bLine1 = New GeometryEntity(entType.Feed, iIntercept, Nothing, Nothing)
            bLine2 = New GeometryEntity(entType.Feed, iIntercept, Nothing, Nothing)
            Dim angle1 As Double = GetAngle(iIntercept, I1)
            Dim angle2 As Double = GetAngle(iIntercept, I2)
            Dim iAngle As Double = (angle1 + angle2) / 2
            bLine1.EndPt.X = iIntercept.X + Math.Cos(iAngle)
            bLine1.EndPt.Y = iIntercept.Y + Math.Sin(iAngle)
            bLine2.EndPt.X = iIntercept.X + Math.Cos(iAngle - hPI)
            bLine2.EndPt.Y = iIntercept.Y + Math.Sin(iAngle - hPI)
            Return True
        End If
        Return False

    End Function

    ''' <summary>
    ''' dAngle is in radians; the result's Type stays at the default, Rapid.
    ''' </summary>
    Public Function CreateLineAtAngle(ByVal sPt As dPoint, ByVal dAngle As Double, ByVal dLength As Double) As GeometryEntity

        Dim createLine As GeometryEntity
        createLine.StartPt = sPt
        createLine.EndPt.X = sPt.X + (Math.Cos(dAngle) * dLength)
        createLine.EndPt.Y = sPt.Y + (Math.Sin(dAngle) * dLength)
        Return createLine

    End Function

    ''' <summary>
    ''' A full circle is a CWArc whose start and end coincide at the point dRadius east of the
    ''' center; the equal angles make the sweep code treat it as 2π. A negative dRadius puts that
    ''' point west, and Radius() still measures its distance.
    ''' </summary>
    Public Function CreateCircle(ByVal cPt As dPoint, ByVal dRadius As Double) As GeometryEntity

        Dim rCircle As GeometryEntity
        rCircle.Type = entType.CWArc
        rCircle.Center = cPt
        rCircle.StartPt = cPt
        rCircle.StartPt.X = cPt.X + dRadius
        rCircle.EndPt = cPt
        rCircle.EndPt.X = cPt.X + dRadius
        Return rCircle

    End Function

    ''' <summary>
    ''' Returns the candidate in tObj(1..n) whose center is nearest iPt. An array with only slot 0
    ''' returns a default entity, and ties keep the earlier entry because the test is strict.
    ''' </summary>
    Public Function GetNearestCircle(ByVal iPt As dPoint, ByVal tObj() As GeometryEntity) As GeometryEntity

        If UBound(tObj) = 0 Then Return Nothing
        Dim i As Integer
        Dim rDist As Double
        Dim cIndex As Integer = 1
        rDist = GetDistance(iPt, tObj(1).Center)
        For i = 1 To UBound(tObj)
            If GetDistance(iPt, tObj(i).Center) < rDist Then
                cIndex = i
                rDist = GetDistance(iPt, tObj(i).Center)
            End If
        Next i
        Return tObj(cIndex)

    End Function

    ''' <summary>
    ''' Tangent points on the arc's circle for lines through p. The tangent length is sqrt(d² − r²),
    ''' and the two tangents sit atan(r / length) either side of the direction to the center.
    ''' Example: p (0,0), center (5,0) and r 3 give length 4, an offset of about 36.87 degrees and
    ''' T1 ≈ (3.2, 2.4). A point inside returns False; a point on the circle also returns False,
    ''' with T1 = T2 = p.
    ''' </summary>
    Public Function GetLATangent(ByVal iArc As GeometryEntity, ByVal p As dPoint, ByRef T1 As dPoint, ByRef T2 As dPoint) As Boolean

        Dim dist As Double = GetDistance(p, iArc.Center)
        Dim r As Double = Math.Abs(iArc.Radius)
        If dist < r Then
            Return False
        ElseIf dist = r Then
            T1 = p
            T2 = T1
            Return False
        Else
            If r = 0 Then
                T1 = iArc.Center
                T2 = T1
                Return False
            Else
                Dim tan As Double = Math.Sqrt(Math.Pow(dist, 2) - Math.Pow(r, 2))
                Dim iAngle As Double = Math.Atan(r / tan)
                Dim cAngle As Double = GetAngle(p, iArc.Center)
                Dim tX, tY As Double
                tX = Math.Cos(cAngle + iAngle) * tan
                tY = Math.Sin(cAngle + iAngle) * tan
                T1.X = tX + p.X
                T1.Y = tY + p.Y
                tX = Math.Cos(cAngle - iAngle) * tan
                tY = Math.Sin(cAngle - iAngle) * tan
                T2.X = tX + p.X
                T2.Y = tY + p.Y
                Return True
            End If
        End If

    End Function

    ''' <summary>
    ''' Outer tangent lines of two circles. With equal radii the line of centers is offset by the
    ''' radius to each side. Otherwise a line from the smaller center, sqrt(d² − (R − r)²) long, is
    ''' aimed atan((R − r) / that length) either side of the line of centers, then offset by the
    ''' smaller radius so it touches both circles. A zero radius, shared centers or one circle
    ''' inside the other return False.
    ''' </summary>
    Public Function GetAATangentO(ByVal iArc1 As GeometryEntity, ByVal iArc2 As GeometryEntity, ByRef oLine1 As GeometryEntity, ByRef oLine2 As GeometryEntity) As Boolean

        Dim dist As Double = GetDistance(iArc1.Center, iArc2.Center)
        If iArc1.Radius = 0 Or iArc2.Radius = 0 Or dist = 0 Then Return False
        If iArc1.Radius > iArc2.Radius + dist Or iArc2.Radius > iArc1.Radius + dist Then Return False

        If iArc1.Radius = iArc2.Radius Then
            oLine1.StartPt = iArc1.Center
            oLine1.EndPt = iArc2.Center
            oLine2.StartPt = iArc1.Center
            oLine2.EndPt = iArc2.Center
            oLine1 = OffsetLine(oLine1, iArc1.Radius)
            oLine2 = OffsetLine(oLine2, iArc1.Radius * -1)
            Return True
        End If

        Dim iAngle, top, bottom, tAngle As Double
        If iArc1.Radius < iArc2.Radius Then
            oLine1.StartPt = iArc1.Center
            oLine2.StartPt = iArc1.Center
            iAngle = GetAngle(iArc1.Center, iArc2.Center)
            top = iArc2.Radius - iArc1.Radius
            bottom = Math.Sqrt(Math.Pow(dist, 2) - Math.Pow(top, 2))
            tAngle = Math.Atan(top / bottom)
            oLine1.EndPt.X = (Math.Cos(iAngle + tAngle) * bottom) + iArc1.Center.X
            oLine1.EndPt.Y = (Math.Sin(iAngle + tAngle) * bottom) + iArc1.Center.Y
            oLine2.EndPt.X = (Math.Cos(iAngle - tAngle) * bottom) + iArc1.Center.X
            oLine2.EndPt.Y = (Math.Sin(iAngle - tAngle) * bottom) + iArc1.Center.Y
            oLine1 = OffsetLine(oLine1, iArc1.Radius)
            oLine2 = OffsetLine(oLine2, iArc1.Radius * -1)
        Else
            oLine1.StartPt = iArc2.Center
            oLine2.StartPt = iArc2.Center
            iAngle = GetAngle(iArc2.Center, iArc1.Center)
            top = iArc1.Radius - iArc2.Radius
            bottom = Math.Sqrt(Math.Pow(dist, 2) - Math.Pow(top, 2))
            tAngle = Math.Atan(top / bottom)
            oLine1.EndPt.X = (Math.Cos(iAngle + tAngle) * bottom) + iArc2.Center.X
            oLine1.EndPt.Y = (Math.Sin(iAngle + tAngle) * bottom) + iArc2.Center.Y
            oLine2.EndPt.X = (Math.Cos(iAngle - tAngle) * bottom) + iArc2.Center.X
            oLine2.EndPt.Y = (Math.Sin(iAngle - tAngle) * bottom) + iArc2.Center.Y
            oLine1 = OffsetLine(oLine1, iArc2.Radius)
            oLine2 = OffsetLine(oLine2, iArc2.Radius * -1)
        End If
        Return True

    End Function

    ''' <summary>
    ''' Inner tangent lines, which cross between the circles. The construction uses R + r in place
    ''' of R − r, starts from iArc1's center, and works only when the circles are apart (d &gt; r1 +
    ''' r2).
    ''' </summary>
    Public Function GetAATangentI(ByVal iArc1 As GeometryEntity, ByVal iArc2 As GeometryEntity, ByRef oLine1 As GeometryEntity, ByRef oLine2 As GeometryEntity) As Boolean

        Dim dist As Double = GetDistance(iArc1.Center, iArc2.Center)
        If iArc1.Radius = 0 Or iArc2.Radius = 0 Or dist = 0 Then Return False
        If dist <= iArc1.Radius + iArc2.Radius Then Return False
        Dim iAngle As Double = GetAngle(iArc1.Center, iArc2.Center)
        Dim top As Double = iArc2.Radius + iArc1.Radius
        Dim bottom As Double = Math.Sqrt(Math.Pow(dist, 2) - Math.Pow(top, 2))
        Dim tAngle As Double = Math.Atan(top / bottom)
        oLine1.StartPt = iArc1.Center
        oLine2.StartPt = iArc1.Center
        oLine1.EndPt.X = (Math.Cos(iAngle - tAngle) * bottom) + iArc1.Center.X
        oLine1.EndPt.Y = (Math.Sin(iAngle - tAngle) * bottom) + iArc1.Center.Y
        oLine2.EndPt.X = (Math.Cos(iAngle + tAngle) * bottom) + iArc1.Center.X
        oLine2.EndPt.Y = (Math.Sin(iAngle + tAngle) * bottom) + iArc1.Center.Y
        oLine1 = OffsetLine(oLine1, iArc1.Radius)
        oLine2 = OffsetLine(oLine2, iArc1.Radius * -1)
        Return True

    End Function

    ''' <summary>
    ''' Meets two full circles. Code 0 means the circles are apart, one lies inside the other
    ''' (including internal tangency within 0.0001), or they are concentric. Code 2 means external
    ''' tangency, with only I1 set, at the touch point. Code 1 puts I1 and I2 on opposite sides of
    ''' the line of centers.
    ''' </summary>
    Public Function GetAAIntersect(ByVal iArc1 As GeometryEntity, ByVal iArc2 As GeometryEntity, ByRef I1 As dPoint, ByRef I2 As dPoint) As Integer

        Dim cDist As Double = GetDistance(iArc1.Center, iArc2.Center)
        Dim r1 As Double = iArc1.Radius
        Dim r2 As Double = iArc2.Radius
        Dim tot, dif As Double
        Dim chordDist, halfChord, cLen As Double
        Dim chordMid As dPoint

        tot = r1 + r2
        dif = Math.Abs(r1 - r2)
        If cDist > tot Then
            Return 0
        ElseIf cDist - dif < 0.0001 Then
            Return 0
        ElseIf cDist = 0 And r1 = r2 Then
            Return 0
        End If

        ' chordDist is the distance from iArc1's center to the common chord along
        ' the line of centers, a = (r1² - r2² + d²) / 2d. Example: r1 = 5, r2 = 5, d = 6 gives a =
        ' 3, and halfChord is 4.
        chordDist = (r1 * r1 - r2 * r2 + cDist * cDist) / (2 * cDist)
        ' When |a| reaches r1, as at external tangency, halfChord stays 0 rather than taking Sqrt of a
        ' negative.
        If Math.Abs(r1) > Math.Abs(chordDist) Then
            halfChord = Math.Sqrt(r1 * r1 - chordDist * chordDist)
        End If
        chordMid.X = iArc1.Center.X + (chordDist / cDist * (iArc2.Center.X - iArc1.Center.X))
        chordMid.Y = iArc1.Center.Y + (chordDist / cDist * (iArc2.Center.Y - iArc1.Center.Y))
        ' Tangency is tested after chordMid is known, because at external tangency that midpoint
        ' is the touch point.
        If Math.Abs(cDist - (r1 + r2)) < 0.0001 Then
            I1 = chordMid
            Return 2
        End If
        cLen = halfChord / cDist
        I1.X = chordMid.X + (cLen * (iArc2.Center.Y - iArc1.Center.Y))
        I1.Y = chordMid.Y - (cLen * (iArc2.Center.X - iArc1.Center.X))
        I2.X = chordMid.X - (cLen * (iArc2.Center.Y - iArc1.Center.Y))
        I2.Y = chordMid.Y + (cLen * (iArc2.Center.X - iArc1.Center.X))

        Return 1

    End Function

    ''' <summary>
    ''' Appends sFile(1..n) after dFile's current last slot, growing dFile 200 slots ahead at a time
    ''' so it is not resized for every entry, then trims it to the last written slot. dFile must
    ''' already be allocated; its slot 0 and existing entries are kept.
    ''' </summary>
    Public Sub CopyGeometry(ByVal sFile() As GeometryEntity, ByRef dFile() As GeometryEntity)

        Dim i As Integer
        Dim eCount As Integer = UBound(dFile)
        For i = 1 To UBound(sFile)
            eCount += 1
            If eCount > UBound(dFile) Then
                ReDim Preserve dFile(eCount + 200)
            End If
            dFile(eCount) = sFile(i)
        Next i
        ReDim Preserve dFile(eCount)

    End Sub

    ''' <summary>
    ''' Replaces dFile with an array sized to the selected count and fills slots 1..n in their
    ''' original order. The old contents of dFile are discarded, and slot 0 is a default entity.
    ''' </summary>
    Public Sub CopySelected(ByVal SFile() As GeometryEntity, ByRef dFile() As GeometryEntity)

        Dim cIndex As Integer = 0
        ReDim dFile(GetSelectionCount(SFile))
        For i = 1 To UBound(SFile)
            If SFile(i).Selected = True Then
                cIndex += 1
                dFile(cIndex) = SFile(i)
            End If
        Next i

    End Sub

    ''' <summary>
    ''' Sets gExtents to the box of every sub-entity of TObjects, or only of selected entries. The
    ''' first qualifying entry seeds the box from its first entity's StartPt, or ZeroPt if it has
    ''' none, because CheckPointExtents only widens a box. If nothing qualifies, gExtents collapses
    ''' to ZeroPt. Arcs add their GetArcBBox corners.
    ''' </summary>
    Public Sub GetTextExtents(Optional ByVal SelectedOnly As Boolean = False)

        Dim i, j As Integer
        Dim bExtnt, aExtnt As dExtents
        Dim tObj As TextObject
        Dim gObj As GeometryEntity

        If IsNothing(TObjects) Then Exit Sub
        For i = 1 To UBound(TObjects)
            If SelectedOnly = False Or TObjects(i).Selected = True Then Exit For
        Next i

        If i <= UBound(TObjects) Then
            If UBound(TObjects(i).gFile) > 0 Then
                bExtnt.mP = TObjects(i).gFile(1).StartPt
            Else
                bExtnt.mP = ZeroPt
            End If
        Else
            gExtents.mP = ZeroPt
            gExtents.pP = ZeroPt
            Exit Sub
        End If
        bExtnt.pP = bExtnt.mP

        For i = 1 To UBound(TObjects)
            tObj = TObjects(i)
            If SelectedOnly = False Or tObj.Selected = True Then
                For j = 1 To UBound(tObj.gFile)
                    gObj = tObj.gFile(j)
                    Select Case gObj.Type
                        Case entType.Rapid, entType.Feed
                            CheckPointExtents(gObj.StartPt, bExtnt)
                            CheckPointExtents(gObj.EndPt, bExtnt)
                        Case entType.CWArc, entType.CCWArc
                            aExtnt = GetArcBBox(gObj)
                            CheckPointExtents(aExtnt.mP, bExtnt)
                            CheckPointExtents(aExtnt.pP, bExtnt)
                        Case entType.Point
                            CheckPointExtents(gObj.StartPt, bExtnt)
                    End Select
                Next j
            End If
        Next i
        gExtents.mP = bExtnt.mP
        gExtents.pP = bExtnt.pP

    End Sub

    ''' <summary>
    ''' The same box for gFile, stored in gExtents and seeded from the first qualifying StartPt. If
    ''' no entry qualifies, the seed stays at the default (0,0) point; an array with only slot 0
    ''' seeds from slot 0.
    ''' </summary>
    Public Sub GetExtents(Optional ByVal SelectedOnly As Boolean = False)

        Dim i As Integer
        Dim bExtnt, aExtnt As dExtents
        Dim gObj As GeometryEntity

        If UBound(gFile) > 0 Then
            For i = 1 To UBound(gFile)
                If SelectedOnly = False Or gFile(i).Selected = True Then
                    bExtnt.mP = gFile(i).StartPt
                    Exit For
                End If
            Next i
        Else
            bExtnt.mP = gFile(0).StartPt
        End If
        bExtnt.pP = bExtnt.mP

        For i = 1 To UBound(gFile)
            gObj = gFile(i)
            If SelectedOnly = False Or gFile(i).Selected = True Then
                Select Case gObj.Type
                    Case entType.Rapid, entType.Feed
                        CheckPointExtents(gObj.StartPt, bExtnt)
                        CheckPointExtents(gObj.EndPt, bExtnt)
                    Case entType.CWArc, entType.CCWArc
                        aExtnt = GetArcBBox(gObj)
                        CheckPointExtents(aExtnt.mP, bExtnt)
                        CheckPointExtents(aExtnt.pP, bExtnt)
                    Case entType.Point
                        CheckPointExtents(gObj.StartPt, bExtnt)
                End Select
            End If
        Next i
        gExtents.mP = bExtnt.mP
        gExtents.pP = bExtnt.pP

    End Sub

    ''' <summary>
    ''' The array form returns the box instead of writing gExtents, with the same seeding rules.
    ''' </summary>
    Public Function GetExtents(ByVal iFile() As GeometryEntity, Optional ByVal SelectedOnly As Boolean = False) As dExtents

        Dim i As Integer
        Dim bExtnt, aExtnt As dExtents
        Dim gObj As GeometryEntity

        If UBound(iFile) > 0 Then
            For i = 1 To UBound(iFile)
                If SelectedOnly = False Or iFile(i).Selected = True Then
                    bExtnt.mP = iFile(i).StartPt
                    Exit For
                End If
            Next i
        Else
            bExtnt.mP = iFile(0).StartPt
        End If
        bExtnt.pP = bExtnt.mP

        For i = 1 To UBound(iFile)
            gObj = iFile(i)
            If SelectedOnly = False Or iFile(i).Selected = True Then
                Select Case gObj.Type
                    Case entType.Rapid, entType.Feed
                        CheckPointExtents(gObj.StartPt, bExtnt)
                        CheckPointExtents(gObj.EndPt, bExtnt)
                    Case entType.CWArc, entType.CCWArc
                        aExtnt = GetArcBBox(gObj)
                        CheckPointExtents(aExtnt.mP, bExtnt)
                        CheckPointExtents(aExtnt.pP, bExtnt)
                    Case entType.Point
                        CheckPointExtents(gObj.StartPt, bExtnt)
                End Select
            End If
        Next i
        Return bExtnt

    End Function

    ''' <summary>
    ''' Box at RotateAngle degrees. A copy is rotated about the centre of its axis-aligned box, the
    ''' axis-aligned box of the rotated copy is taken, and its four corners are turned back by
    ''' −RotateAngle. Clone copies the array of structures, so the caller's entries are untouched.
    ''' RotateGeometry turns only entries marked Selected, so the box turns with the geometry only
    ''' for those.
    ''' </summary>
    Public Function GetRotatedExtents(ByVal iFile() As GeometryEntity, ByVal RotateAngle As Double) As dRExtents

        Dim sFile() As GeometryEntity = iFile.Clone
        Dim bExtnt As dExtents = GetExtents(sFile)
        Dim RExtnt As dRExtents
        Dim cP As dPoint = ToPoint((bExtnt.mP.X + bExtnt.pP.X) / 2, (bExtnt.mP.Y + bExtnt.pP.Y) / 2)
        RotateGeometry(sFile, cP, RotateAngle)
        bExtnt = GetExtents(sFile)
        RExtnt.lL = bExtnt.mP
        RExtnt.uR = bExtnt.pP
        RExtnt.lR = ToPoint(bExtnt.pP.X, bExtnt.mP.Y)
        RExtnt.uL = ToPoint(bExtnt.mP.X, bExtnt.pP.Y)

        RExtnt.lL = RotatePoint(cP, RExtnt.lL, -RotateAngle)
        RExtnt.lR = RotatePoint(cP, RExtnt.lR, -RotateAngle)
        RExtnt.uL = RotatePoint(cP, RExtnt.uL, -RotateAngle)
        RExtnt.uR = RotatePoint(cP, RExtnt.uR, -RotateAngle)
        Return RExtnt

    End Function

    ''' <summary>
    ''' Appends the box at iAngle degrees to gFile as four Feed lines running lL, uL, uR, lR and
    ''' back to lL, and returns its area. The box comes from GetRotatedExtents with −iAngle.
    ''' </summary>
    Public Function CreateBoundingRectangle(ByVal iFile() As GeometryEntity, ByVal iAngle As Double) As Double

        Dim rExtents As dRExtents = GetRotatedExtents(iFile, -iAngle)
        Dim rGeo As GeometryEntity
        rGeo.Type = entType.Feed

        rGeo.StartPt = rExtents.lL
        rGeo.EndPt = rExtents.uL
        AddObject(rGeo)

        rGeo.StartPt = rExtents.uL
        rGeo.EndPt = rExtents.uR
        AddObject(rGeo)

        rGeo.StartPt = rExtents.uR
        rGeo.EndPt = rExtents.lR
        AddObject(rGeo)

        rGeo.StartPt = rExtents.lR
        rGeo.EndPt = rExtents.lL
        AddObject(rGeo)

        Dim boxHeight As Double = GetDistance(rExtents.lL, rExtents.uL)
        Dim boxWidth As Double = GetDistance(rExtents.lL, rExtents.lR)
        Dim boxArea As Double = boxHeight * boxWidth
        Return boxArea

    End Function

    ''' <summary>
    ''' Searches for the box angle with the least area, first in whole degrees 0 to 90, since a box
    ''' repeats every 90 degrees, then in 0.001-degree steps within one degree either side. The
    ''' winning box is drawn into gFile and its area returned. Each step clones and rotates the
    ''' whole array, and the fine pass makes about 2001 such calls.
    ''' </summary>
    Public Function CreateMinimumBoundingRectangle(ByVal iFile() As GeometryEntity, ByRef iAngle As Double) As Double

        Dim rExtents As dRExtents
        Dim boxHeight As Double
        Dim boxWidth As Double
        Dim boxArea As Double
        Dim rGeo As GeometryEntity
        Dim bestFirst As Boolean = True
        Dim bestAngle As Double = 0
        Dim bestArea As Double

        Dim i As Double
        For i = 0 To 90
            rExtents = GetRotatedExtents(iFile, -i)
            boxHeight = GetDistance(rExtents.lL, rExtents.uL)
            boxWidth = GetDistance(rExtents.lL, rExtents.lR)
            boxArea = boxHeight * boxWidth
            If bestFirst = True Or boxArea < bestArea Then
                bestArea = boxArea
                bestAngle = i
                bestFirst = False
            End If
        Next i
        ' bestFirst is reset, so the fine pass keeps its own minimum from its first step onward.
        bestFirst = True
        For i = bestAngle - 1 To bestAngle + 1 Step 0.001
            rExtents = GetRotatedExtents(iFile, -i)
            boxHeight = GetDistance(rExtents.lL, rExtents.uL)
            boxWidth = GetDistance(rExtents.lL, rExtents.lR)
            boxArea = boxHeight * boxWidth
            If bestFirst = True Or boxArea < bestArea Then
                bestArea = boxArea
                bestAngle = i
                bestFirst = False
            End If
        Next i
        rExtents = GetRotatedExtents(iFile, -bestAngle)

        rGeo.Type = entType.Feed
        rGeo.StartPt = rExtents.lL
        rGeo.EndPt = rExtents.uL
        AddObject(rGeo)
        rGeo.StartPt = rExtents.uL
        rGeo.EndPt = rExtents.uR
        AddObject(rGeo)
        rGeo.StartPt = rExtents.uR
        rGeo.EndPt = rExtents.lR
        AddObject(rGeo)
        rGeo.StartPt = rExtents.lR
        rGeo.EndPt = rExtents.lL
        AddObject(rGeo)

        boxHeight = GetDistance(rExtents.lL, rExtents.uL)
        boxWidth = GetDistance(rExtents.lL, rExtents.lR)
        boxArea = boxHeight * boxWidth
        Return boxArea

    End Function

    ''' <summary>
    ''' Cuts an entity at the point nearest iPt. gObj keeps the part from its start to the cut, and
    ''' newObj, a copy, takes the part from the cut to the end. Lines cut at the perpendicular foot,
    ''' which must lie on the segment; arcs cut on the circle in iPt's direction, which must fall
    ''' within the sweep. Otherwise False is returned, gObj is unchanged and newObj is a plain copy.
    ''' </summary>
    Public Function SplitObject(ByRef gObj As GeometryEntity, ByRef newObj As GeometryEntity, ByVal iPt As dPoint) As Boolean

        newObj = gObj

        Select Case gObj.Type
            Case entType.Rapid, entType.Feed
                Dim lObj As GeometryEntity = gObj
                Dim iPt2 As dPoint = PointPerp(lObj, iPt)
                If PointOnLine(lObj, iPt2, 0.0002) Then
                    gObj.EndPt = iPt2
                    newObj.StartPt = iPt2
                    Return True
                End If
            Case entType.CWArc, entType.CCWArc
                If CheckSweep(gObj, GetAngle(gObj.Center, iPt)) Then
                    Dim iPt2 As dPoint = GetPointOnCircle(gObj, GetAngle(gObj.Center, iPt))
                    gObj.EndPt = iPt2
                    newObj.StartPt = iPt2
                    Return True
                End If
        End Select
        Return False

    End Function

    ''' <summary>
    ''' Dispatches like FilletObjects. ppt3 is used only by the arc helpers to choose between two
    ''' crossings.
    ''' </summary>
    Public Sub JoinObjects(ByRef gObj1 As GeometryEntity, ByVal pPt1 As dPoint, _
                                  ByRef gObj2 As GeometryEntity, ByVal pPt2 As dPoint, _
                                  ByVal ppt3 As dPoint)

        If gObj1.Type < 2 And gObj2.Type < 2 Then
            JoinLines(gObj1, pPt1, gObj2, pPt2)
        ElseIf (gObj1.Type < 2) = (gObj2.Type > 1) Then
            If gObj1.Type < 2 Then
                JoinLineArc(gObj1, pPt1, gObj2, pPt2, ppt3)
            Else
                JoinLineArc(gObj2, pPt2, gObj1, pPt1, ppt3)
            End If
        ElseIf gObj1.Type > 1 And gObj2.Type > 1 Then
            JoinArcs(gObj1, pPt1, gObj2, pPt2, ppt3)
        End If

    End Sub

    ''' <summary>
    ''' Extends or trims both lines to the corner of their infinite lines. On each line, if the
    ''' corner lies on the segment, the end away from the pick moves, so the picked part stays;
    ''' otherwise the end nearer the corner moves. Parallel lines are left unchanged.
    ''' </summary>
    Public Sub JoinLines(ByRef gObj1 As GeometryEntity, ByVal pPt1 As dPoint, _
                    ByRef gObj2 As GeometryEntity, ByVal pPt2 As dPoint)

        Dim gO1 As GeometryEntity
        gO1.StartPt = gObj1.StartPt
        gO1.EndPt = gObj1.EndPt
        Dim gO2 As GeometryEntity
        gO2.StartPt = gObj2.StartPt
        gO2.EndPt = gObj2.EndPt
        Dim op1 As dPoint
        If LineIntersect(gO1, gO2, op1) = False Then Exit Sub
        If PointOnLine(gO1, op1, 0.0002) Then
            If (GetDistance(gO1.StartPt, pPt1) < GetDistance(gO1.StartPt, op1)) Then
                gObj1.EndPt = op1
            Else
                gObj1.StartPt = op1
            End If
        Else
            If (GetDistance(gO1.StartPt, op1) < GetDistance(gO1.EndPt, op1)) Then
                gObj1.StartPt = op1
            Else
                gObj1.EndPt = op1
            End If
        End If
        If PointOnLine(gO2, op1, 0.0002) Then
            If (GetDistance(gO2.StartPt, pPt2) < GetDistance(gO2.StartPt, op1)) Then
                gObj2.EndPt = op1
            Else
                gObj2.StartPt = op1
            End If
        Else
            If (GetDistance(gO2.StartPt, op1) < GetDistance(gO2.EndPt, op1)) Then
                gObj2.StartPt = op1
            Else
                gObj2.EndPt = op1
            End If
        End If

    End Sub

    ''' <summary>
    ''' At a tangent touch only the line moves, by the JoinLines corner rule. With two crossings,
    ''' the one nearer ppt3 is used: the line end nearer the pick moves to it, and the arc's StartPt
    ''' moves if the pick is in the first half of the sweep, else its EndPt. A full circle keeps its
    ''' ends. A miss leaves both unchanged.
    ''' </summary>
    Private Sub JoinLineArc(ByRef gObj1 As GeometryEntity, ByVal pPt1 As dPoint, _
                            ByRef gObj2 As GeometryEntity, ByVal pPt2 As dPoint, _
                            ByVal ppt3 As dPoint)

        Dim gO1 As GeometryEntity = gObj1
        Dim gO2 As GeometryEntity = gObj2
        Dim op1, op2 As dPoint
        Dim rInt As Integer = GetLAIntersect(gO1, gO2, op1, op2)
        If rInt = 0 Then Exit Sub
        If rInt = 2 Then
            If PointOnLine(gO1, op1, 0.0002) Then
                If (GetDistance(gO1.StartPt, pPt1) < GetDistance(gO1.StartPt, op1)) Then
                    gObj1.EndPt = op1
                Else
                    gObj1.StartPt = op1
                End If
            Else
                If (GetDistance(gO1.StartPt, op1) < GetDistance(gO1.EndPt, op1)) Then
                    gObj1.StartPt = op1
                Else
                    gObj1.EndPt = op1
                End If
            End If
        Else
            Dim iPt As dPoint
            If GetDistance(gO1.StartPt, pPt1) < GetDistance(gO1.EndPt, pPt1) Then
                If GetDistance(ppt3, op1) < GetDistance(ppt3, op2) Then
                    gObj1.StartPt = op1
                    iPt = op1
                Else
                    gObj1.StartPt = op2
                    iPt = op2
                End If
            Else
                If GetDistance(ppt3, op1) < GetDistance(ppt3, op2) Then
                    gObj1.EndPt = op1
                    iPt = op1
                Else
                    gObj1.EndPt = op2
                    iPt = op2
                End If
            End If
            If GetDistance(gO2.StartPt, gO2.EndPt) = 0 Then Exit Sub
            If GetSweepAngle2(gO2, pPt2) < GetSweepAngle2(gO2, gO2.EndPt) / 2 Then
                gObj2.StartPt = iPt
            Else
                gObj2.EndPt = iPt
            End If
        End If

    End Sub

    ''' <summary>
    ''' Moves one end of each arc to a common crossing of their circles: the touch point at
    ''' tangency, otherwise the crossing nearer ppt3. For each arc a pick in the first half of its
    ''' sweep moves StartPt, otherwise EndPt.
    ''' </summary>
    Private Sub JoinArcs(ByRef gObj1 As GeometryEntity, ByVal pPt1 As dPoint, _
                            ByRef gObj2 As GeometryEntity, ByVal pPt2 As dPoint, _
                            ByVal ppt3 As dPoint)

        Dim gO1 As GeometryEntity = gObj1
        Dim gO2 As GeometryEntity = gObj2
        Dim op1, op2 As dPoint
        Dim rInt As Integer = GetAAIntersect(gO1, gO2, op1, op2)
        If rInt = 0 Then Exit Sub

        Dim flipStart As Boolean = False
        Dim flipEnd As Boolean = False
        If GetSweepAngle2(gO1, pPt1) < GetSweepAngle(gObj1) / 2 Then flipStart = True
        If GetSweepAngle2(gO2, pPt2) < GetSweepAngle(gObj2) / 2 Then flipEnd = True
        If rInt = 2 Then
            If flipStart Then
                gObj1.StartPt = op1
            Else
                gObj1.EndPt = op1
            End If
            If flipEnd Then
                gObj2.StartPt = op1
            Else
                gObj2.EndPt = op1
            End If
        Else
            If GetDistance(ppt3, op1) < GetDistance(ppt3, op2) Then
                If flipStart Then
                    gObj1.StartPt = op1
                Else
                    gObj1.EndPt = op1
                End If
                If flipEnd Then
                    gObj2.StartPt = op1
                Else
                    gObj2.EndPt = op1
                End If
            Else
                If flipStart Then
                    gObj1.StartPt = op2
                Else
                    gObj1.EndPt = op2
                End If
                If flipEnd Then
                    gObj2.StartPt = op2
                Else
                    gObj2.EndPt = op2
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Moves the end of gObj2 nearer the corner of the two infinite lines onto that corner. gObj1
    ''' is only the boundary and does not change. Both are treated as straight lines whatever their
    ''' Type.
    ''' </summary>
    Public Sub ExtendEntity(ByVal gObj1 As GeometryEntity, ByRef gObj2 As GeometryEntity)

        Dim lObj1 As GeometryEntity
        lObj1.StartPt = gObj1.StartPt
        lObj1.EndPt = gObj1.EndPt
        Dim lObj2 As GeometryEntity
        lObj2.StartPt = gObj2.StartPt
        lObj2.EndPt = gObj2.EndPt
        Dim op1 As dPoint
        If LineIntersect(lObj1, lObj2, op1) = False Then Exit Sub
        If GetDistance(lObj2.StartPt, op1) < GetDistance(lObj2.EndPt, op1) Then
            gObj2.StartPt = op1
        Else
            gObj2.EndPt = op1
        End If

    End Sub

    ''' <summary>
    ''' Trims gObj2 where gObj1 crosses it, with pPt2 marking the part to remove. Crossings must lie
    ''' on both entities within 0.0002. True is returned only when a pick between two crossings
    ''' splits gObj2: gObj2 keeps the part up to the first crossing and newObj gets the part after
    ''' the second. One-sided trims still change gObj2 but end at the final False, so False alone
    ''' does not mean nothing changed.
    ''' </summary>
    Public Function TrimObject(ByRef gObj1 As GeometryEntity, ByRef gObj2 As GeometryEntity, ByRef newObj As GeometryEntity, ByVal pPt2 As dPoint) As Boolean

        Dim lObj1, lObj2 As GeometryEntity
        Dim gObj3, gObj4 As GeometryEntity
        Dim op1, op2 As dPoint
        Dim rInt As Integer
        Dim op1OnBoth, op2OnBoth As Boolean
        Dim Ang1, Ang2, pAngle As Double
        Dim flipped As Boolean

        If gObj1.Type < 2 And gObj2.Type < 2 Then
            lObj1 = gObj1
            lObj2 = gObj2
            If LineIntersect(lObj1, lObj2, op2) = False Then Return False
            If PointOnLine(lObj2, op2, 0.0002) = False Then Return False
            ' The end whose side of the corner holds the pick, measured from StartPt, is the one
            ' that moves.
            If GetDistance(lObj2.StartPt, pPt2) < GetDistance(lObj2.StartPt, op2) Then
                gObj2.StartPt = op2
            Else
                gObj2.EndPt = op2
            End If
        ElseIf (gObj1.Type < 2) = (gObj2.Type > 1) Then
            If gObj1.Type < 2 Then
                lObj1 = gObj1
                gObj3 = gObj2
            Else
                lObj1 = gObj2
                gObj3 = gObj1
            End If
            rInt = GetLAIntersect(lObj1, gObj3, op1, op2)
            If rInt <> 1 Then Return False
            ' Here gObj2 is the line, so positions are compared as distances from its own ends.
            If gObj2.Type < 2 Then
                op1OnBoth = PointOnLine(lObj1, op1, 0.0002) And PointOnArc(gObj3, op1, 0.0002)
                op2OnBoth = PointOnLine(lObj1, op2, 0.0002) And PointOnArc(gObj3, op2, 0.0002)
                If op1OnBoth = False And op2OnBoth = False Then
                    Return False
                ElseIf op1OnBoth = True And op2OnBoth = False Then
                    If GetDistance(lObj1.StartPt, pPt2) < GetDistance(lObj1.StartPt, op1) Then
                        gObj2.StartPt = op1
                    Else
                        gObj2.EndPt = op1
                    End If
                ElseIf op1OnBoth = False And op2OnBoth = True Then
                    If GetDistance(lObj1.EndPt, pPt2) < GetDistance(lObj1.EndPt, op2) Then
                        gObj2.EndPt = op2
                    Else
                        gObj2.StartPt = op2
                    End If
                Else
                    ' With both crossings on the line, a pick nearer StartPt than both trims the
                    ' start to the nearer crossing, likewise at the end, and a pick in between
                    ' removes the middle span.
                    If (GetDistance(lObj1.StartPt, pPt2) < GetDistance(lObj1.StartPt, op1)) And _
                       (GetDistance(lObj1.StartPt, pPt2) < GetDistance(lObj1.StartPt, op2)) Then
                        If GetDistance(lObj1.StartPt, op1) < GetDistance(lObj1.StartPt, op2) Then
                            gObj2.StartPt = op1
                        Else
                            gObj2.StartPt = op2
                        End If
                    ElseIf (GetDistance(lObj1.EndPt, pPt2) < GetDistance(lObj1.EndPt, op1)) And _
                           (GetDistance(lObj1.EndPt, pPt2) < GetDistance(lObj1.EndPt, op2)) Then
                        If GetDistance(lObj1.EndPt, op1) < GetDistance(lObj1.EndPt, op2) Then
                            gObj2.EndPt = op1
                        Else
                            gObj2.EndPt = op2
                        End If
                    Else
                        If GetDistance(lObj1.StartPt, op1) < GetDistance(lObj1.StartPt, op2) Then
                            newObj = gObj2
                            gObj2.EndPt = op1
                            newObj.StartPt = op2
                        Else
                            newObj = gObj2
                            gObj2.EndPt = op2
                            newObj.StartPt = op1
                        End If
                        Return True
                    End If
                End If
            Else
                ' Here gObj2 is the arc, and positions are compared as sweeps from its start. For
                ' the same comparison, CW and CCW arcs move opposite ends.
                op1OnBoth = PointOnArc(gObj3, op1, 0.0002) And PointOnLine(lObj1, op1, 0.0002)
                op2OnBoth = PointOnArc(gObj3, op2, 0.0002) And PointOnLine(lObj1, op2, 0.0002)
                If op1OnBoth = False And op2OnBoth = False Then
                    Return False
                ElseIf op1OnBoth = True And op2OnBoth = False Then
                    If GetDistance(gObj3.StartPt, gObj3.EndPt) = 0 Then Return False
                    If gObj3.Type = entType.CWArc Then
                        If GetSweepAngle2(gObj3, pPt2) < GetSweepAngle2(gObj3, op1) Then
                            gObj2.StartPt = op1
                        Else
                            gObj2.EndPt = op1
                        End If
                    Else
                        If GetSweepAngle2(gObj3, pPt2) < GetSweepAngle2(gObj3, op1) Then
                            gObj2.EndPt = op1
                        Else
                            gObj2.StartPt = op1
                        End If
                    End If
                ElseIf op1OnBoth = False And op2OnBoth = True Then
                    If GetDistance(gObj3.StartPt, gObj3.EndPt) = 0 Then Return False
                    If gObj3.Type = entType.CWArc Then
                        If GetSweepAngle2(gObj3, pPt2) < GetSweepAngle2(gObj3, op2) Then
                            gObj2.StartPt = op2
                        Else
                            gObj2.EndPt = op2
                        End If
                    Else
                        If GetSweepAngle2(gObj3, pPt2) < GetSweepAngle2(gObj3, op2) Then
                            gObj2.EndPt = op2
                        Else
                            gObj2.StartPt = op2
                        End If
                    End If
                Else
                    Ang1 = GetSweepAngle2(gObj3, op1)
                    Ang2 = GetSweepAngle2(gObj3, op2)
                    pAngle = GetSweepAngle2(gObj3, pPt2)
                    ' A closed circle has no ends to keep, so the two crossings become its new
                    ' start and end, ordered so the remaining arc is the part without the pick.
                    If GetDistance(gObj3.StartPt, gObj3.EndPt) < 0.001 Then
                        flipped = False
                        If Ang1 < Ang2 Then
                            If pAngle > Ang1 And pAngle < Ang2 Then
                                flipped = False
                            Else
                                flipped = True
                            End If
                        Else
                            If pAngle > Ang2 And pAngle < Ang1 Then
                                flipped = True
                            Else
                                flipped = False
                            End If
                        End If
                        If flipped = True Then
                            gObj2.StartPt = op1
                            gObj2.EndPt = op2
                        Else
                            gObj2.StartPt = op2
                            gObj2.EndPt = op1
                        End If
                    Else
                        ' On an open arc, a pick before the first crossing trims the start and one
                        ' after the second trims the end; a pick between them splits the arc
                        ' around the middle span.
                        If Ang1 < Ang2 Then
                            If pAngle < Ang1 Then
                                gObj2.StartPt = op1
                            ElseIf pAngle > Ang2 Then
                                gObj2.EndPt = op2
                            Else
                                If Ang1 < Ang2 Then
                                    newObj = gObj2
                                    gObj2.EndPt = op1
                                    newObj.StartPt = op2
                                Else
                                    newObj = gObj2
                                    gObj2.EndPt = op2
                                    newObj.StartPt = op1
                                End If
                                Return True
                            End If
                        Else
                            If pAngle < Ang2 Then
                                gObj2.StartPt = op2
                            ElseIf pAngle > Ang1 Then
                                gObj2.EndPt = op1
                            Else
                                If Ang1 < Ang2 Then
                                    newObj = gObj2
                                    gObj2.EndPt = op1
                                    newObj.StartPt = op2
                                Else
                                    newObj = gObj2
                                    gObj2.EndPt = op2
                                    newObj.StartPt = op1
                                End If
                                Return True
                            End If
                        End If
                    End If
                End If
            End If
        ElseIf gObj1.Type > 1 And gObj2.Type > 1 Then
            ' Both entities are arcs. The rules match the line–arc case, with gObj4 standing for
            ' gObj2's geometry.
            gObj3 = gObj1
            gObj4 = gObj2
            rInt = GetAAIntersect(gObj3, gObj4, op1, op2)
            If rInt <> 1 Then Return False
            op1OnBoth = PointOnArc(gObj3, op1, 0.0002) And PointOnArc(gObj4, op1, 0.0002)
            op2OnBoth = PointOnArc(gObj3, op2, 0.0002) And PointOnArc(gObj4, op2, 0.0002)
            If op1OnBoth = False And op2OnBoth = False Then
                Return False
            ElseIf op1OnBoth = True And op2OnBoth = False Then
                If GetDistance(gObj4.StartPt, gObj4.EndPt) = 0 Then Return False
                If gObj4.Type = entType.CWArc Then
                    If GetSweepAngle2(gObj4, pPt2) < GetSweepAngle2(gObj4, op1) Then
                        gObj2.StartPt = op1
                    Else
                        gObj2.EndPt = op1
                    End If
                Else
                    If GetSweepAngle2(gObj4, pPt2) < GetSweepAngle2(gObj4, op1) Then
                        gObj2.EndPt = op1
                    Else
                        gObj2.StartPt = op1
                    End If
                End If
            ElseIf op1OnBoth = False And op2OnBoth = True Then
                If GetDistance(gObj4.StartPt, gObj4.EndPt) = 0 Then Return False
                If gObj4.Type = entType.CWArc Then
                    If GetSweepAngle2(gObj4, pPt2) < GetSweepAngle2(gObj4, op2) Then
                        gObj2.StartPt = op2
                    Else
                        gObj2.EndPt = op2
                    End If
                Else
                    If GetSweepAngle2(gObj4, pPt2) < GetSweepAngle2(gObj4, op2) Then
                        gObj2.EndPt = op2
                    Else
                        gObj2.StartPt = op2
                    End If
                End If
            Else
                Ang1 = GetSweepAngle2(gObj4, op1)
                Ang2 = GetSweepAngle2(gObj4, op2)
                pAngle = GetSweepAngle2(gObj4, pPt2)
                If GetDistance(gObj4.StartPt, gObj4.EndPt) < 0.001 Then
                    flipped = False
                    If Ang1 < Ang2 Then
                        If pAngle > Ang1 And pAngle < Ang2 Then
                            flipped = False
                        Else
                            flipped = True
                        End If
                    Else
                        If pAngle > Ang2 And pAngle < Ang1 Then
                            flipped = True
                        Else
                            flipped = False
                        End If
                    End If
                    If flipped = True Then
                        gObj2.StartPt = op1
                        gObj2.EndPt = op2
                    Else
                        gObj2.StartPt = op2
                        gObj2.EndPt = op1
                    End If
                Else
                    If Ang1 < Ang2 Then
                        If pAngle < Ang1 Then
                            gObj2.StartPt = op1
                        ElseIf pAngle > Ang2 Then
                            gObj2.EndPt = op2
                        Else
                            If Ang1 < Ang2 Then
                                newObj = gObj2
                                gObj2.EndPt = op1
                                newObj.StartPt = op2
                            Else
                                newObj = gObj2
                                gObj2.EndPt = op2
                                newObj.StartPt = op1
                            End If
                            Return True
                        End If
                    Else
                        If pAngle < Ang2 Then
                            gObj2.StartPt = op2
                        ElseIf pAngle > Ang1 Then
                            gObj2.EndPt = op1
                        Else
                            If Ang1 < Ang2 Then
                                newObj = gObj2
                                gObj2.EndPt = op1
                                newObj.StartPt = op2
                            Else
                                newObj = gObj2
                                gObj2.EndPt = op2
                                newObj.StartPt = op1
                            End If
                            Return True
                        End If
                    End If
                End If
            End If
        End If
        Return False

    End Function

    ''' <summary>
    ''' Sorts the bounds into SectionM and SectionP and sets selState on every entity the window
    ''' catches, returning the last index changed (0 if none). Dragging right to left (bndLeft &gt;
    ''' bndRight) means crossing selection, where any touch counts. Otherwise a line needs both ends
    ''' inside and an arc every sampled chord inside. Points count when inside or on the edge.
    ''' </summary>
    Public Function WindowSelect(ByVal bndLeft As Double, ByVal bndBottom As Double, ByVal bndRight As Single, ByVal bndTop As Single, ByVal selState As Boolean) As Integer

        Dim i, lastSel As Integer
        Dim gObj, wObj As GeometryEntity
        Dim iPt1, iPt2 As dPoint
        Dim bFlip As Boolean

        If bndLeft > bndRight Then
            SectionM.X = bndRight
            SectionP.X = bndLeft
            bFlip = True
        Else
            SectionM.X = bndLeft
            SectionP.X = bndRight
            bFlip = False
        End If

        If bndBottom > bndTop Then
            SectionM.Y = bndTop
            SectionP.Y = bndBottom
        Else
            SectionM.Y = bndBottom
            SectionP.Y = bndTop
        End If

        For i = 1 To UBound(gFile)
            gObj = gFile(i)
            Select Case gObj.Type
                Case entType.Point
                    If PointInBoundary(gObj.StartPt) Then
                        gFile(i).Selected = selState
                        lastSel = i
                    End If
                Case entType.Rapid, entType.Feed
                    wObj.StartPt = gObj.StartPt
                    wObj.EndPt = gObj.EndPt
                    Dim rInt As Integer = GetLBIntersect(wObj, iPt1, iPt2)
                    ' Code 3 means both ends strictly inside. Crossing mode accepts any code above
                    ' 0, which covers one end inside or an edge crossing.
                    If (bFlip = False And rInt = 3) Or (bFlip = True And rInt > 0) Then
                        gFile(i).Selected = selState
                        lastSel = i
                    End If
                Case entType.CWArc, entType.CCWArc
                    WindowSelectArc(gFile(i), i, bFlip, selState, lastSel)
            End Select
        Next i
        Return lastSel

    End Function

    ''' <summary>
    ''' Walks the arc as chords at most 0.002 off the curve, using the chord-step rule from
    ''' BreakArc, and classifies each chord against the window. In window mode the first chord not
    ''' fully inside ends the test unselected. In crossing mode the first chord touching the window
    ''' selects the arc. If no chord decides, a last chord to EndPt does. A zero radius is replaced
    ''' by 0.0021.
    ''' </summary>
    Private Sub WindowSelectArc(ByRef gObj As GeometryEntity, ByVal gIndex As Integer, ByVal selCrossing As Boolean, ByVal selState As Boolean, ByRef LastSel As Integer)

        Dim sAngle As Double = GetAngle(gObj.Center, gObj.StartPt)
        Dim eAngle As Double = GetAngle(gObj.Center, gObj.EndPt)
        Dim dAngle As Double = sAngle
        Dim StepAngle As Double
        Dim rInt As Integer
        Dim rObj As GeometryEntity
        Dim arcPt As dPoint
        Dim iPt1, iPt2 As dPoint
        Dim pRadius As Double = GetDistance(gObj.Center, gObj.StartPt)
        If pRadius = 0 Then pRadius = 0.0021
        StepAngle = Math.Abs(2 * ArcCosine((pRadius - 0.002) / pRadius))
        If StepAngle = 0 Then StepAngle = RadCnvt
        rObj.StartPt = gObj.StartPt
        If gObj.Type = entType.CWArc Then
            ' An arc that crosses angle 0 is walked in two runs: CW goes down to 0 and resumes
            ' from 2π, CCW goes up to 2π and resumes from 0. Equal start and end angles take both
            ' runs, a full turn.
            If sAngle <= eAngle Then
                Do While dAngle >= 0
                    arcPt.X = gObj.Center.X + Math.Cos(dAngle) * pRadius
                    arcPt.Y = gObj.Center.Y + Math.Sin(dAngle) * pRadius
                    rObj.EndPt = arcPt
                    rInt = GetLBIntersect(rObj, iPt1, iPt2)
                    If selCrossing = False And rInt <> 3 Then Exit Sub
                    If selCrossing = True And rInt > 0 Then
                        gObj.Selected = selState
                        LastSel = gIndex
                        Exit Sub
                    End If
                    rObj.StartPt = rObj.EndPt
                    dAngle -= StepAngle
                Loop
                dAngle = TwoPI
            End If
            Do While dAngle >= eAngle
                arcPt.X = gObj.Center.X + Math.Cos(dAngle) * pRadius
                arcPt.Y = gObj.Center.Y + Math.Sin(dAngle) * pRadius
                rObj.EndPt = arcPt
                rInt = GetLBIntersect(rObj, iPt1, iPt2)
                If selCrossing = False And rInt <> 3 Then Exit Sub
                If selCrossing = True And rInt > 0 Then
                    gObj.Selected = selState
                    LastSel = gIndex
                    Exit Sub
                End If
                rObj.StartPt = rObj.EndPt
                dAngle -= StepAngle
            Loop
        Else
            If sAngle >= eAngle Then
                Do While dAngle <= TwoPI
                    arcPt.X = gObj.Center.X + Math.Cos(dAngle) * pRadius
                    arcPt.Y = gObj.Center.Y + Math.Sin(dAngle) * pRadius
                    rObj.EndPt = arcPt
                    rInt = GetLBIntersect(rObj, iPt1, iPt2)
                    If selCrossing = False And rInt <> 3 Then Exit Sub
                    If selCrossing = True And rInt > 0 Then
                        gObj.Selected = selState
                        LastSel = gIndex
                        Exit Sub
                    End If
                    rObj.StartPt = rObj.EndPt
                    dAngle += StepAngle
                Loop
                dAngle = 0
            End If
            Do While dAngle <= eAngle
                arcPt.X = gObj.Center.X + Math.Cos(dAngle) * pRadius
                arcPt.Y = gObj.Center.Y + Math.Sin(dAngle) * pRadius
                rObj.EndPt = arcPt
                rInt = GetLBIntersect(rObj, iPt1, iPt2)
                If selCrossing = False And rInt <> 3 Then Exit Sub
                If selCrossing = True And rInt > 0 Then
                    gObj.Selected = selState
                    LastSel = gIndex
                    Exit Sub
                End If
                rObj.StartPt = rObj.EndPt
                dAngle += StepAngle
            Loop
        End If
        rObj.EndPt = gObj.EndPt
        rInt = GetLBIntersect(rObj, iPt1, iPt2)
        If selCrossing = True Then
            If rInt > 0 Then
                gObj.Selected = selState
                LastSel = gIndex
            End If
        Else
            If rInt = 3 Then
                gObj.Selected = selState
                LastSel = gIndex
            End If
        End If

    End Sub

    ''' <summary>
    ''' Inclusive test against the current SectionM–SectionP window.
    ''' </summary>
    Private Function PointInBoundary(ByVal Pt1 As dPoint) As Boolean

        If Pt1.X < SectionM.X Or Pt1.X > SectionP.X Then Return False
        If Pt1.Y < SectionM.Y Or Pt1.Y > SectionP.Y Then Return False
        Return True

    End Function

    ''' <summary>
    ''' Classifies a segment against the window. StartPt strictly inside adds 1 and EndPt strictly
    ''' inside adds 2, so 3 means fully inside. The left, top, right and bottom edges are then
    ''' tested in turn, keeping crossings that lie on both within 0.0002. A single crossing sets
    ''' only I1; two or more set I1 and I2 ordered from StartPt. Example: a segment passing straight
    ''' through with both ends outside returns 4.
    ''' </summary>
    Public Function GetLBIntersect(ByVal iObj As GeometryEntity, ByRef I1 As dPoint, ByRef I2 As dPoint) As Integer

        Dim iPts(4) As dPoint
        Dim iLine As GeometryEntity
        Dim ePtC As Integer = 0
        Dim wPtC As Integer = 0
        Dim tPt As dPoint

        tPt = iObj.StartPt
        If tPt.X > SectionM.X And tPt.X < SectionP.X And tPt.Y > SectionM.Y And tPt.Y < SectionP.Y Then ePtC += 1
        wPtC = ePtC
        ePtC = 0
        tPt = iObj.EndPt
        If tPt.X > SectionM.X And tPt.X < SectionP.X And tPt.Y > SectionM.Y And tPt.Y < SectionP.Y Then ePtC += 1
        wPtC += (ePtC * 2)
        ePtC = 0

        iLine.StartPt = SectionM
        iLine.EndPt.X = SectionM.X
        iLine.EndPt.Y = SectionP.Y
        If LineIntersect(iObj, iLine, tPt) Then
            If PointOnLine(iObj, tPt, 0.0002) And PointOnLine(iLine, tPt, 0.0002) Then
                iPts(ePtC) = tPt
                ePtC += 1
            End If
        End If

        iLine.StartPt = iLine.EndPt
        iLine.EndPt = SectionP
        If LineIntersect(iObj, iLine, tPt) Then
            If PointOnLine(iObj, tPt, 0.0002) And PointOnLine(iLine, tPt, 0.0002) Then
                iPts(ePtC) = tPt
                ePtC += 1
            End If
        End If

        iLine.StartPt = iLine.EndPt
        iLine.EndPt.Y = SectionM.Y
        If LineIntersect(iObj, iLine, tPt) Then
            If PointOnLine(iObj, tPt, 0.0002) And PointOnLine(iLine, tPt, 0.0002) Then
                iPts(ePtC) = tPt
                ePtC += 1
            End If
        End If

        iLine.StartPt = iLine.EndPt
        iLine.EndPt = SectionM
        If LineIntersect(iObj, iLine, tPt) Then
            If PointOnLine(iObj, tPt, 0.0002) And PointOnLine(iLine, tPt, 0.0002) Then
                iPts(ePtC) = tPt
                ePtC += 1
            End If
        End If

        If ePtC = 0 Then
            Return wPtC
        ElseIf ePtC = 1 Then
            I1 = iPts(0)
            Return wPtC
        Else
            ' Two crossings with neither end inside mean the segment passes through the window,
            ' which code 4 marks.
            If wPtC = 0 Then wPtC = 4
            If GetDistance(iObj.StartPt, iPts(0)) < GetDistance(iObj.StartPt, iPts(1)) Then
                I1 = iPts(0)
                I2 = iPts(1)
            Else
                I1 = iPts(1)
                I2 = iPts(0)
            End If
            Return wPtC
        End If

    End Function

    ''' <summary>
    ''' Places the Center so the arc from StartPt to EndPt has radius |dRadius|, on the chord's
    ''' perpendicular bisector at sqrt(r² − h²) from its midpoint, h being half the chord. cCenter,
    ''' right of StartPt→EndPt, is chosen for a CW arc with dRadius ≥ 0 or a CCW arc with dRadius
    ''' &lt; 0, giving the short arc; the opposite sign gives the long arc. Example: ends (0,0) and
    ''' (6,0) with radius 5 give centers (3,-4) and (3,4).
    ''' </summary>
    Public Function GetArcCenterP(ByRef iArc As GeometryEntity, ByVal dRadius As Double) As Boolean

        Dim cPt As dPoint
        cPt.X = (iArc.StartPt.X + iArc.EndPt.X) / 2
        cPt.Y = (iArc.StartPt.Y + iArc.EndPt.Y) / 2
        Dim mLen As Double = Math.Sqrt(Math.Pow(iArc.StartPt.X - iArc.EndPt.X, 2) + Math.Pow(iArc.StartPt.Y - iArc.EndPt.Y, 2)) / 2
        Dim PPt, cCenter, iCenter As dPoint
        ' No circle of this radius reaches both ends, so the center falls back to the chord
        ' midpoint. Coinciding ends put it at StartPt and return False.
        If mLen > Math.Abs(dRadius) Then
            iArc.Center = cPt
            Return True
        End If
        If mLen < 0.000001 Then
            iArc.Center = iArc.StartPt
            Return False
        End If
        PPt.X = cPt.X + (iArc.EndPt.Y - iArc.StartPt.Y)
        PPt.Y = cPt.Y + (iArc.StartPt.X - iArc.EndPt.X)
        Dim pLen As Double = Math.Sqrt(Math.Abs(Math.Pow(dRadius, 2) - (Math.Pow(mLen, 2))))
        Dim aLen As Double
        aLen = Math.Sqrt(Math.Pow(PPt.X - cPt.X, 2) + Math.Pow(PPt.Y - cPt.Y, 2))
        cCenter.X = cPt.X + pLen * (PPt.X - cPt.X) / aLen
        cCenter.Y = cPt.Y + pLen * (PPt.Y - cPt.Y) / aLen
        iCenter.X = cPt.X - pLen * (PPt.X - cPt.X) / aLen
        iCenter.Y = cPt.Y - pLen * (PPt.Y - cPt.Y) / aLen
        If (dRadius >= 0 And iArc.Type = entType.CWArc) Or _
           (dRadius < 0 And iArc.Type = entType.CCWArc) Then
            iArc.Center = cCenter
        Else
            iArc.Center = iCenter
        End If
        Return True

    End Function

    ''' <summary>
    ''' Applies RotatePoint's formula, in degrees, to the start, end and center of one entity. Type,
    ''' Layer and Selected are carried over unchanged.
    ''' </summary>
    Public Function RotateObject(ByVal c As dPoint, ByVal gObj As GeometryEntity, ByVal Angle As Double) As GeometryEntity

        Dim rObj As GeometryEntity = gObj
        Dim rad As Double = Angle * RadCnvt
        Dim cos As Double = Math.Cos(rad)
        Dim sin As Double = Math.Sin(rad)
        rObj.StartPt.X = c.X + ((gObj.StartPt.X - c.X) * cos - (gObj.StartPt.Y - c.Y) * sin)
        rObj.StartPt.Y = c.Y + ((gObj.StartPt.X - c.X) * sin + (gObj.StartPt.Y - c.Y) * cos)
        rObj.EndPt.X = c.X + ((gObj.EndPt.X - c.X) * cos - (gObj.EndPt.Y - c.Y) * sin)
        rObj.EndPt.Y = c.Y + ((gObj.EndPt.X - c.X) * sin + (gObj.EndPt.Y - c.Y) * cos)
        rObj.Center.X = c.X + ((gObj.Center.X - c.X) * cos - (gObj.Center.Y - c.Y) * sin)
        rObj.Center.Y = c.Y + ((gObj.Center.X - c.X) * sin + (gObj.Center.Y - c.Y) * cos)
        Return rObj

    End Function

    ''' <summary>
    ''' Scales about cP with separate factors: sFactor.X applies to X and sFactor.Y to Y.
    ''' </summary>
    Public Function ScalePoint2(ByVal iPoint As dPoint, ByVal cP As dPoint, ByVal sFactor As dPoint) As dPoint

        Dim rPoint As dPoint
        rPoint.X = cP.X + ((iPoint.X - cP.X) * sFactor.X)
        rPoint.Y = cP.Y + ((iPoint.Y - cP.Y) * sFactor.Y)
        Return rPoint

    End Function

    ''' <summary>
    ''' Scales start, end and center alike. An arc stays circular only when both factors are equal;
    ''' ScaleGeometry breaks arcs into segments for unequal factors.
    ''' </summary>
    Public Function ScaleObject(ByVal gObj As GeometryEntity, ByVal ScalePt As dPoint, ByVal ScaleFactor As dPoint) As GeometryEntity

        Dim tObj As GeometryEntity = gObj
        tObj.StartPt = ScalePoint2(gObj.StartPt, ScalePt, ScaleFactor)
        tObj.EndPt = ScalePoint2(gObj.EndPt, ScalePt, ScaleFactor)
        tObj.Center = ScalePoint2(gObj.Center, ScalePt, ScaleFactor)
        Return tObj

    End Function

    ''' <summary>
    ''' For each entity i in rStart..rEnd, reads the turn in degrees at the joints after i and after
    ''' i + 1, where 180 is straight. When both bend more than 45 degrees from straight, entity i +
    ''' 1, or rStart when wrapping, is deselected. Example: (0,0)-(1,0) then (1,0)-(1,1) turns 270,
    ''' 90 off straight. A closed chain requires rStart's StartPt to equal rEnd's EndPt exactly, and
    ''' ranges under three entities are skipped.
    ''' </summary>
    Public Sub DeselectLinesBeforeArcFit(ByVal rStart As Integer, ByVal rEnd As Integer)

        If rEnd - rStart < 2 Then Exit Sub
        Dim i As Integer
        Dim cAngle1, cAngle2 As Double
        For i = rStart To rEnd
            ' Joints that wrap past rEnd are tested only on a closed chain; else they read straight.
            cAngle1 = 180 : cAngle2 = 180
            If i < rEnd - 1 Then
                cAngle1 = GetRelAngle(gFile(i).StartPt, gFile(i).EndPt, gFile(i + 1).EndPt) / RadCnvt
                cAngle2 = GetRelAngle(gFile(i + 1).StartPt, gFile(i + 1).EndPt, gFile(i + 2).EndPt) / RadCnvt
            ElseIf i < rEnd Then
                If GetDistance(gFile(rStart).StartPt, gFile(rEnd).EndPt) = 0 Then
                    cAngle1 = GetRelAngle(gFile(i).StartPt, gFile(i).EndPt, gFile(i + 1).EndPt) / RadCnvt
                    cAngle2 = GetRelAngle(gFile(i + 1).StartPt, gFile(i + 1).EndPt, gFile(rStart).EndPt) / RadCnvt
                End If
            Else
                If GetDistance(gFile(rStart).StartPt, gFile(rEnd).EndPt) = 0 Then
                    cAngle1 = GetRelAngle(gFile(i).StartPt, gFile(i).EndPt, gFile(rStart).EndPt) / RadCnvt
                    cAngle2 = GetRelAngle(gFile(rStart).StartPt, gFile(rStart).EndPt, gFile(rStart + 1).EndPt) / RadCnvt
                End If
            End If
            If Math.Abs(cAngle1 - 180) > 45 And Math.Abs(cAngle2 - 180) > 45 Then
                If i < rEnd Then
                    gFile(i + 1).Selected = False
                Else
                    gFile(rStart).Selected = False
                End If
            End If
        Next i

    End Sub

    ''' <summary>
    ''' Bubble sort ascending over slots 1..UBound, repeating passes until one makes no swap. Slot 0
    ''' is ignored, and arrays with at most one entry from slot 1 return unchanged.
    ''' </summary>
    Private Sub SortValArray(ByRef dList() As Double)

        If UBound(dList) < 2 Then Exit Sub

        Dim goneThrough As Boolean
        Dim temp As Double
        Dim i As Integer

        Do
            goneThrough = False
            For i = 1 To UBound(dList) - 1
                If dList(i + 1) < dList(i) Then
                    temp = dList(i)
                    dList(i) = dList(i + 1)
                    dList(i + 1) = temp
                    goneThrough = True
                End If
            Next i
        Loop Until goneThrough = False

    End Sub

    ''' <summary>
    ''' Fits a Feed line through dPts(1..UBound); slot 0 is not used.
    ''' </summary>
    Public Function ObjBestFit(ByVal dPts() As dPoint) As GeometryEntity

        Dim tObj As GeometryEntity = CreateBestFitLine(dPts, 1, UBound(dPts))
        tObj.Type = entType.Feed
        Return tObj

    End Function

    ''' <summary>
    ''' Least-squares line through dPts(sIndex..eIndex), clipped to the points' extent. When the X
    ''' spread exceeds the Y spread it fits y on x across x_min..x_max; otherwise it fits x on y
    ''' across y_min..y_max, which keeps steep data well defined. Identical X values give a vertical
    ''' line at the mean X. Example: (0,0), (1,1) and (2,2) give slope 1, intercept 0 and the line
    ''' (0,0)-(2,2).
    ''' </summary>
    Public Function CreateBestFitLine(ByRef dPts() As dPoint, ByVal sIndex As Integer, ByVal eIndex As Integer) As GeometryEntity

        Dim n As Integer

        Dim x_avg, y_avg,
        x_min, y_min,
        x_max, y_max As Double

        Dim SumN, SumD, A, B, tX, tY As Double

        Dim i As Integer

        Dim eObj As GeometryEntity

        x_avg = 0.0
        y_avg = 0.0
        n = 0

        For i = sIndex To eIndex
            If i = sIndex Or dPts(i).X < x_min Then x_min = dPts(i).X
            If i = sIndex Or dPts(i).X > x_max Then x_max = dPts(i).X
            x_avg += dPts(i).X
            If i = sIndex Or dPts(i).Y < y_min Then y_min = dPts(i).Y
            If i = sIndex Or dPts(i).Y > y_max Then y_max = dPts(i).Y
            y_avg += dPts(i).Y
            n += 1
        Next i

        x_avg /= n
        y_avg /= n

        If x_min = x_max Then
            eObj.StartPt.X = x_avg
            eObj.StartPt.Y = y_min
            eObj.EndPt.X = x_avg
            eObj.EndPt.Y = y_max
        ElseIf (Math.Abs(x_max - x_min)) > (Math.Abs(y_max - y_min)) Then
            SumN = 0.0
            SumD = 0.0

            For i = sIndex To eIndex
                tX = dPts(i).X - x_avg
                tY = dPts(i).Y - y_avg
                SumN += tX * tY
                SumD += tX * tX
            Next i
            A = SumN / SumD
            B = y_avg - A * x_avg

            eObj.StartPt.X = x_min
            eObj.StartPt.Y = x_min * A + B
            eObj.EndPt.X = x_max
            eObj.EndPt.Y = x_max * A + B
        Else
            SumN = 0.0
            SumD = 0.0

            For i = sIndex To eIndex
                tY = dPts(i).Y - y_avg
                tX = dPts(i).X - x_avg
                SumN += tY * tX
                SumD += tY * tY
            Next i
            A = SumN / SumD
            B = x_avg - A * y_avg

            eObj.StartPt.Y = y_min
            eObj.StartPt.X = y_min * A + B
            eObj.EndPt.Y = y_max
            eObj.EndPt.X = y_max * A + B
        End If
        Return eObj

    End Function

    ''' <summary>
    ''' Shifts the line sideways by offDist along its left normal, heading + π/2, so positive
    ''' distances move it left of StartPt→EndPt travel. Example: (0,0)-(1,0) offset by 2 becomes
    ''' (0,2)-(1,2). A zero-length line has heading 0 and moves along +Y.
    ''' </summary>
    Public Function OffsetLine(ByVal iLine As GeometryEntity, ByVal offDist As Double) As GeometryEntity

        Dim aX, aY, tAngle As Double
        Dim oLine As GeometryEntity = iLine

        tAngle = GetAngle(iLine.StartPt, iLine.EndPt) + hPI
        aX = Math.Cos(tAngle) * offDist
        aY = Math.Sin(tAngle) * offDist
        oLine.StartPt.X = iLine.StartPt.X + aX
        oLine.StartPt.Y = iLine.StartPt.Y + aY
        oLine.EndPt.X = iLine.EndPt.X + aX
        oLine.EndPt.Y = iLine.EndPt.Y + aY
        Return oLine

    End Function

    ''' <summary>
    ''' No routine in this module reads Z, and points built by ToPoint, RotatePoint and similar
    ''' routines start with Z at 0.
    ''' </summary>
    Public Structure dPoint
        Public X As Double
        Public Y As Double
        Public Z As Double
        Public Sub New(ByVal iX As Double, ByVal iY As Double, Optional ByVal iZ As Double = 0)
            X = iX
            Y = iY
            Z = iZ
        End Sub
    End Structure

    Public Structure sPoint
        Public X As Single
        Public Y As Single
        Public Z As Single
        Public Sub New(ByVal iX As Single, ByVal iY As Single, Optional ByVal iZ As Single = 0)
            X = iX
            Y = iY
            Z = iZ
        End Sub
    End Structure

    ''' <summary>
    ''' Result of GetPointOnProfile: the point, a left-normal direction in radians, and the Type of
    ''' the entity it lies on, stored as an Integer.
    ''' </summary>
    Public Structure dVector
        Public gType As Integer
        Public Pt As dPoint
        Public dDir As Double
        Public Sub New(ByVal iType As Integer, ByVal iPt As dPoint, ByVal iDir As Double)
            gType = iType
            Pt = iPt
            dDir = iDir
        End Sub
    End Structure

    ''' <summary>
    ''' One drawing element. Lines use StartPt and EndPt. Arcs also use Center, take their radius
    ''' from Center to StartPt and their direction from Type, and a full circle has StartPt equal to
    ''' EndPt. Points keep EndPt equal to StartPt.
    ''' </summary>
    Public Structure GeometryEntity
        Public Type As entType
        Public StartPt As dPoint
        Public EndPt As dPoint
        Public Center As dPoint
        Public Layer As Integer
        Public Selected As Boolean
        ''' <summary>
        ''' Sets only the fields iType uses, copying StartPt into EndPt for a Point. Layer keeps its
        ''' default, and Selected starts False.
        ''' </summary>
        Public Sub New(ByVal iType As entType, ByVal iStartPt As dPoint, Optional ByVal iEndPt As dPoint = Nothing, Optional ByVal iCenter As dPoint = Nothing)
            Type = iType
            StartPt = iStartPt
            Select Case iType
                Case entType.Rapid, entType.Feed
                    EndPt = iEndPt
                Case entType.CWArc, entType.CCWArc
                    EndPt = iEndPt
                    Center = iCenter
                Case entType.Point
                    EndPt = iStartPt
            End Select
            Selected = False
        End Sub

        ''' <summary>
        ''' Declared without a return type, so it returns an Object holding the Double. It measures
        ''' from Center to StartPt only, so an arc whose EndPt sits at another distance still
        ''' reports the start radius.
        ''' </summary>
        Public Function Radius()

            Return Math.Sqrt(Math.Pow(Center.X - StartPt.X, 2) + Math.Pow(Center.Y - StartPt.Y, 2))

        End Function

        ''' <summary>
        ''' Sweep by the GetSweepAngle rule times Radius(). Points and Invalid give 0, and any other
        ''' type, such as VCarve, reaches the final Return 0.
        ''' </summary>
        Public Function Length()

            Dim sAngle, eAngle, sweep As Double
            Select Case Type
                Case entType.Point, entType.Invalid
                    Return 0
                Case entType.Rapid, entType.Feed
                    Return Math.Sqrt(Math.Pow(EndPt.X - StartPt.X, 2) + Math.Pow(EndPt.Y - StartPt.Y, 2))
                Case entType.CWArc, entType.CCWArc
                    sAngle = GetAngle(Center, StartPt)
                    eAngle = GetAngle(Center, EndPt)
                    sweep = 0
                    If sAngle = eAngle Then
                        sweep = TwoPI
                    ElseIf Type = entType.CWArc Then
                        If sAngle > eAngle Then
                            sweep = sAngle - eAngle
                        Else
                            sweep = TwoPI - (eAngle - sAngle)
                        End If
                    ElseIf Type = entType.CCWArc Then
                        If sAngle < eAngle Then
                            sweep = eAngle - sAngle
                        Else
                            sweep = TwoPI - (sAngle - eAngle)
                        End If
                    End If
                    Return sweep * Radius()
            End Select
            Return 0

        End Function

        Public Function MidPoint() As dPoint

            Dim rPoint As dPoint
            Dim rad, sAngle, eAngle, sweep, mAngle As Double

            Select Case Type
                Case entType.Point
                    rPoint = StartPt
                Case entType.Rapid, entType.Feed
                    rPoint = ToPoint((StartPt.X + EndPt.X) / 2, (StartPt.Y + EndPt.Y) / 2)
                Case entType.CWArc, entType.CCWArc
                    rad = Math.Sqrt(Math.Pow(Center.X - StartPt.X, 2) + Math.Pow(Center.Y - StartPt.Y, 2))
                    sAngle = GetAngle(Center, StartPt)
                    eAngle = GetAngle(Center, EndPt)
                    ' A full circle has no span between distinct ends, so its midpoint is taken
                    ' opposite the start, at start angle + π.
                    If sAngle = eAngle Then
                        mAngle = sAngle + PI
                    ElseIf Type = entType.CWArc Then
                        If sAngle > eAngle Then
                            sweep = sAngle - eAngle
                        Else
                            sweep = TwoPI - (eAngle - sAngle)
                        End If
                        mAngle = sAngle - sweep / 2
                    ElseIf Type = entType.CCWArc Then
                        If sAngle < eAngle Then
                            sweep = eAngle - sAngle
                        Else
                            sweep = TwoPI - (sAngle - eAngle)
                        End If
                        mAngle = sAngle + sweep / 2
                    End If
                    rPoint = ToPoint(Center.X + (Math.Cos(mAngle) * rad), Center.Y + (Math.Sin(mAngle) * rad))
            End Select
            Return rPoint

        End Function

    End Structure

    ''' <summary>
    ''' mP is the minimum-X/Y corner and pP the maximum, as CheckPointExtents maintains them.
    ''' </summary>
    Public Structure dExtents
        Public mP As dPoint
        Public pP As dPoint
    End Structure

    ''' <summary>
    ''' Four corners of a possibly rotated box. They are named lower/upper and left/right by their
    ''' places before GetRotatedExtents turned them back.
    ''' </summary>
    Public Structure dRExtents
        Public lL As dPoint
        Public lR As dPoint
        Public uL As dPoint
        Public uR As dPoint
    End Structure

End Module
