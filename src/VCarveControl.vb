Partial Public Class VCarveControl
    Private myThread As System.Threading.Thread
    Private dProgressVal As Single = 0
    Private myThreadRunning As Boolean = False
    Private iFile() As GeometryEntity
    Private rFile() As GeometryEntity
    Private dirKnown As Boolean = False
    Private dirCW As Boolean = False
    Private myToolDiameter As Double = 1.0
    Private myStepLength As Double = 0.01

    Public Sub New()
        MyBase.New()
        InitializeComponent()
        dProgressVal = 0
        myThreadRunning = False
    End Sub
    Private Sub VCarveControl_Disposed(sender As Object, e As System.EventArgs) Handles Me.Disposed
    End Sub
    Friend Property ProfileData() As GeometryEntity()
        Get
            Return iFile
        End Get
        Set(value As GeometryEntity())
            iFile = value
        End Set
    End Property
    Friend Property ResultData() As GeometryEntity()
        Get
            Return rFile
        End Get
        Set(value As GeometryEntity())
            rFile = value
        End Set
    End Property
    Friend Property TaskProgress() As Single
        Get
            Return dProgressVal
        End Get
        Set(value As Single)

        End Set
    End Property
    Public Property TaskIsRunning() As Boolean
        Get
            Return myThreadRunning
        End Get
        Set(value As Boolean)

        End Set
    End Property
    Public Property ToolDiameter() As Double
        Get
            Return myToolDiameter
        End Get
        Set(value As Double)
            myToolDiameter = value
        End Set
    End Property
    Public Property StepLength() As Double
        Get
            Return myStepLength
        End Get
        Set(value As Double)
            myStepLength = value
        End Set
    End Property

    Public Sub StartTask()
        ' While the flag is set, a further call returns without starting another worker. The
        ' worker clears the flag as its last step.
        If myThreadRunning = True Then
            Exit Sub
        Else
            myThread = New System.Threading.Thread(New System.Threading.ThreadStart(AddressOf ThreadTask))
            myThread.IsBackground = True
            myThreadRunning = True
            myThread.Start()
        End If
    End Sub
    Public Sub ThreadTask()
        'This function runs on the thread
        'thus push results to 'rFile' as they are generated
        'let foreground thread reference this list for updates (update Progress percent too)
        Dim i As Integer = 0
        ' Drops the results of an earlier run. Slot 0 is never used, so c counts results from 1.
        ReDim rFile(0)
        Dim c As Integer = 0
        'clear any previous results 'rFile'
        Dim pFile(0) As dVector
        'load pFile array with pattern start vectors
        GenerateProfileVectorList(iFile, pFile)
        ' process each pattern start vector
        For i = 1 To UBound(pFile)
            If CancelOperation Then
                Exit For
            Else
                'adjust current task progress
                dProgressVal = CSng(Fix((i / UBound(pFile)) * 100))
            End If
            ' gType 4 vectors mark a break between outline groups. They become a point entity at
            ' ZeroPt in the results rather than a fitted circle.
            If pFile(i).gType = entType.Point Then
                AddObject(rFile, New GeometryEntity(entType.Point, ZeroPt, Nothing, Nothing), c)
            Else
                AddObject(rFile, FitCircleInsideProfile(iFile, pFile(i).Pt, pFile(i).dDir, CurCFG.VCarveWhichSide), c)
            End If
        Next
        'trim 'rFile' to actual number of used elements
        ReDim Preserve rFile(c)
        myThreadRunning = False
    End Sub
    Private Sub GenerateProfileVectorList(ByVal iFile() As GeometryEntity, ByRef pFile() As dVector)
        Dim mLen As Double = GetTotalLength(iFile)
        'creates a list of vectors that represent the possible pattern start points
        Dim curEnt As GeometryEntity
        Dim endEnt As GeometryEntity
        Dim curVec As New dVector(0, ZeroPt, 0)
        Dim pAng, eLen, eStep As Double, nAng As Double
        Dim nSteps, ai As Integer
        Dim pLen As Double
        Dim pStep As Double = CurCFG.VCarveStepLength
        Dim sInd As Integer = 1
        Dim cInd As Integer = 1
        Dim doArc As Boolean
        Dim aDiff As Double
        Dim pAng1 As Double
        Dim pAng2 As Double
        Dim pDir As Double = 5 * Math.PI / 180
        ReDim pFile(0)
        Dim pNdx As Integer = 0
        ' A profile of zero total length leaves pFile with only the unused slot 0, so the worker
        ' adds no results.
        If mLen = 0 Then Exit Sub
        'calculate profile start and end directions
        'add vectors to "pattern" at start of each entity
        For ai = 1 To UBound(iFile)
            If CancelOperation Then
                Exit For
            End If
            ' An end point more than 0.0001 from the next start begins a new group. The old group
            ' is closed by repeating its first vector, and a gType 4 marker follows. sInd and cInd
            ' then point at the new group's first entity and at the slot its first vector will
            ' take.
            If ai > 1 And GetDistance(curEnt.EndPt, iFile(ai).StartPt) > 0.0001 Then
                'new pattern group
                AddVector(pFile, pFile(cInd), pNdx)
                AddVector(pFile, New dVector(entType.Point, ZeroPt, 0), pNdx)
                sInd = ai
                cInd = pNdx + 1
            End If
            'set current profile entity
            curEnt = iFile(ai)
            pLen = curEnt.Length
            'available pattern start directions
            pAng = GetAngle(curEnt.StartPt, curEnt.EndPt)
            ' Start directions point 90° right of the direction of travel for side 2 and 90° left
            ' for side 3. Any other side value leaves dDir as it was.
            If CurCFG.VCarveWhichSide = 2 Then
                curVec.dDir = pAng - hPI
            ElseIf CurCFG.VCarveWhichSide = 3 Then
                curVec.dDir = pAng + hPI
            End If
            'does current entity connect to profile start ?
            If ai < UBound(iFile) Then
                If GetDistance(curEnt.EndPt, iFile(ai + 1).StartPt) > 0.0001 Then
                    endEnt = iFile(sInd)
                Else
                    endEnt = iFile(ai + 1)
                End If
            Else
                If ai > 1 Then
                    endEnt = iFile(sInd)
                Else
                    endEnt = New GeometryEntity(entType.Invalid, ZeroPt, Nothing, Nothing)
                End If
            End If
            'position pattern start points along current profile entity
            'based on 'pStep' distance
            nSteps = Math.Truncate(pLen / pStep)
            eStep = pLen / (nSteps + 1)
            If pLen < pStep Then
                'add pattern start point at center of line
                curVec.Pt = curEnt.MidPoint
                AddVector(pFile, curVec, pNdx)
            Else
                'add pattern start point(s) along line with a max step of 'pStep'
                eLen = eStep
                While eLen < pLen - 0.0002
                    curVec.Pt = GetPointOnLine(curEnt, eLen)
                    AddVector(pFile, curVec, pNdx)
                    eLen += eStep
                End While
            End If
            'create an arc that spans +/- 2.5 degrees
            'with the vector direction of the pattern start vector
            pAng1 = GetAngle(curEnt.StartPt, curEnt.EndPt)
            pAng2 = GetAngle(endEnt.StartPt, endEnt.EndPt)
            aDiff = GetAngleDiff(pAng1, pAng2)
            'decide on arc or offset line
            doArc = False
            ' A joint within the 160° to 200° band around straight adds no corner vectors. For
            ' side 2, a sweep over 200° adds a fan of directions at the shared end point. A sweep
            ' under 160° adds one extra start point 0.002 before the end. Side 3 swaps the two
            ' tests.
            If CurCFG.VCarveWhichSide = 2 Then
                If aDiff > 200 * Math.PI / 180 Then
                    'concave profile corner - arc fill
                    doArc = True
                ElseIf aDiff < 160 * Math.PI / 180 Then
                    'convex profile corner - shorten & offset tool path
                    curVec.Pt = GetPointOnLine(curEnt, curEnt.Length - 0.002)
                    AddVector(pFile, curVec, pNdx)
                End If
                ' pDir stays 5° in size and takes its sign from the side, so the fan sweeps
                ' counterclockwise for side 2 and clockwise otherwise.
                pDir = Math.Abs(pDir)
            Else
                If aDiff < 160 * Math.PI / 180 Then
                    'concave profile corner - arc fill
                    doArc = True
                ElseIf aDiff > 200 * Math.PI / 180 Then
                    'convex profile corner - shorten & offset tool path
                    curVec.Pt = GetPointOnLine(curEnt, curEnt.Length - 0.002)
                    AddVector(pFile, curVec, pNdx)
                End If
                pDir = -Math.Abs(pDir)
            End If
            ' pAng2 is moved by a full turn so the For loop can reach it in the direction of pDir.
            ' Example: pAng1 350°, pAng2 20° and a +5° step make pAng2 380°, so directions run
            ' from 350° up to 380°.
            If doArc Then
                If pDir > 0 Then
                    'positive increasing direction
                    If pAng2 < pAng1 Then pAng2 += Math.PI * 2
                Else
                    'negative increasing direction
                    If pAng2 > pAng1 Then pAng2 -= Math.PI * 2
                End If
                ' Every vector of the fan shares the corner point; only dDir changes.
                curVec.Pt = curEnt.EndPt
                'add vector to pattern array
                If CurCFG.VCarveWhichSide = 2 Then
                    'convex arc
                    For nAng = pAng1 To pAng2 Step pDir
                        curVec.dDir = nAng - hPI
                        AddVector(pFile, curVec, pNdx)
                    Next
                Else
                    'concave arc
                    For nAng = pAng1 To pAng2 Step pDir
                        curVec.dDir = nAng + hPI
                        AddVector(pFile, curVec, pNdx)
                    Next
                End If
            End If
        Next
        ' Closes the last group the same way, by repeating its first vector, then trims the unused
        ' growth slots.
        AddVector(pFile, pFile(cInd), pNdx)
        ReDim Preserve pFile(pNdx)
    End Sub
    ''' <summary>
    ''' Starts with a circle of the full tool radius whose centre lies rMax along iAngle from iPt,
    ''' so the circle passes through iPt. If no entity reaches inside it, that circle is returned.
    ''' Otherwise, centres closer to iPt along the same ray are tried, and the largest circle that
    ''' passes TestArc is kept.
    ''' </summary>
    Private Function FitCircleInsideProfile(ByVal iFile() As GeometryEntity, ByVal iPt As dPoint, ByVal iAngle As Double, ByVal profileDir As Integer) As GeometryEntity
        Dim i, c As Integer
        Dim rMax As Double = myToolDiameter / 2
        Dim rMin As Double = myToolDiameter / 2
        Dim bisL1 As New GeometryEntity(entType.Feed, iPt, Nothing, Nothing) 'bisector line from current Pt
        Dim bisL2 As New GeometryEntity(entType.Feed, iPt, Nothing, Nothing) 'bisector line from current Pt
        Dim ObjList(0) As GeometryEntity
        c = 0
        'inspect current angle 'iAngle' for obstructions
        bisL2.EndPt = GetPointAtAngle(iPt, iAngle, rMax)
        If profileDir = 2 Then
            'convex arc in 'iAngle' direction
            bisL1.EndPt = GetPointAtAngle(iPt, iAngle + hPI, rMax)
        ElseIf profileDir = 3 Then
            'concave arc in 'iAngle' direction
            bisL1.EndPt = GetPointAtAngle(iPt, iAngle - hPI, rMax)
        End If
        ' Start and end are the same point on the circle, which PointOnArc reads as a full circle.
        Dim oArc As New GeometryEntity(entType.CWArc, ToPoint(bisL2.EndPt.X + rMin, bisL2.EndPt.Y), ToPoint(bisL2.EndPt.X + rMin, bisL2.EndPt.Y), bisL2.EndPt)
        Dim Pt1 As New dPoint, Pt2 As New dPoint
        Dim bLine1 As GeometryEntity, bLine2 As GeometryEntity 'generated line objects
        Dim bistPt As dPoint
        Dim bestArc As GeometryEntity
        Dim bestRadius As Double
        For i = 1 To UBound(iFile)
            'test whether entity can cross/touch current arc
            If (GetDistance(iFile(i).StartPt, oArc.Center) - oArc.Radius) < -0.00001 Then
                'add entity to test list
                AddObject(ObjList, iFile(i), c)
            ElseIf (GetDistance(iFile(i).EndPt, oArc.Center) - oArc.Radius) < -0.00001 Then
                'add entity to test list
                AddObject(ObjList, iFile(i), c)
            Else
                'complete checks on close line object (expensive)
                If GetLAIntersect(iFile(i), oArc, Pt1, Pt2) = 1 Then
                    If PointOnLine(iFile(i), Pt1) And PointOnArc(oArc, Pt1) And
                        PointOnLine(iFile(i), Pt2) And PointOnArc(oArc, Pt2) Then
                        'add entity to test list
                        AddObject(ObjList, iFile(i), c)
                    End If
                End If
            End If
        Next
        If c = 0 Then
            Return oArc
        End If
        ReDim Preserve ObjList(c)
        'create bisector lines
        bistPt = New dPoint
        Dim bisLine As New GeometryEntity(entType.Feed, ZeroPt, ZeroPt, Nothing)
        Dim csLine As New GeometryEntity(entType.Feed, ZeroPt, ZeroPt, Nothing)
        'test each of the active objects within current circle
        For i = 1 To UBound(ObjList)
            ' bisL1 runs across the start direction at iPt. Where it meets the entity's line, the
            ' bisectors of that corner give candidate centres on bisL2.
            If CreateBisectorLines(bisL1, ObjList(i), bLine1, bLine2) Then
                'intersection of start bisector line
                'TEST POINT 1
                If LineIntersect(bisL2, bLine1, bistPt) Then
                    If PointOnLine(bisL2, bistPt) Then
                        ' The candidate radius is the distance back to iPt, so every circle still
                        ' touches the start point. It must not exceed rMax.
                        rMin = Math.Sqrt(((iPt.X - bistPt.X) ^ 2) + ((iPt.Y - bistPt.Y) ^ 2))
                        If rMin <= rMax Then
                            oArc.Center = bistPt
                            oArc.StartPt = ToPoint(bistPt.X + rMin, bistPt.Y)
                            oArc.EndPt = oArc.StartPt
                            If TestArc(ObjList, oArc) Then
                                If oArc.Radius() > bestRadius Then
                                    bestArc = oArc
                                    bestRadius = oArc.Radius()
                                End If
                            End If
                        End If
                    End If
                End If
                'intersection of end bisector line(2)
                If LineIntersect(bisL2, bLine2, bistPt) Then
                    If PointOnLine(bisL2, bistPt) Then
                        rMin = Math.Sqrt(((iPt.X - bistPt.X) ^ 2) + ((iPt.Y - bistPt.Y) ^ 2))
                        If rMin <= rMax Then
                            oArc.Center = bistPt
                            oArc.StartPt = ToPoint(bistPt.X + rMin, bistPt.Y)
                            oArc.EndPt = oArc.StartPt
                            If TestArc(ObjList, oArc) Then
                                If oArc.Radius() > bestRadius Then
                                    bestArc = oArc
                                    bestRadius = rMin
                                End If
                            End If
                        End If
                    End If
                End If
            Else
                'entities are close at start bisector line
                'no bisector line added ?
                'force major arc to closer point on line
                If LineIntersect(bisL2, ObjList(i), bistPt) Then
                    Dim midPt As dPoint = MidPoint(bisL2.StartPt, bistPt)
                    If PointOnLine(bisL2, midPt) Then
                        rMin = Math.Sqrt(((midPt.X - bisL2.StartPt.X) ^ 2) + ((midPt.Y - bisL2.StartPt.Y) ^ 2))
                        If rMin > 0 And rMin <= rMax Then
                            oArc.Center = midPt
                            oArc.StartPt = ToPoint(midPt.X + rMin, midPt.Y)
                            oArc.EndPt = oArc.StartPt
                            If TestArc(ObjList, oArc) Then
                                If oArc.Radius() > bestRadius Then
                                    bestArc = oArc
                                    bestRadius = oArc.Radius
                                End If
                            End If
                        End If
                    End If
                End If
            End If
            'intersection of bisector line between current Pt and entity end point
            csLine.StartPt = iPt
            csLine.EndPt = ObjList(i).EndPt
            bistPt = csLine.MidPoint
            bisLine.StartPt = bistPt
            ' Rotating (dx, dy) to (dy, -dx) gives the perpendicular direction. PointPerp uses the
            ' same step.
            bisLine.EndPt.X = bisLine.StartPt.X + (csLine.EndPt.Y - csLine.StartPt.Y)
            bisLine.EndPt.Y = bisLine.StartPt.Y + (csLine.StartPt.X - csLine.EndPt.X)
            If LineIntersect(bisL2, bisLine, bistPt) Then
                If PointOnLine(bisL2, bistPt) Then
                    rMin = Math.Sqrt(((iPt.X - bistPt.X) ^ 2) + ((iPt.Y - bistPt.Y) ^ 2))
                    If rMin > 0 And rMin <= rMax Then
                        oArc.Center = bistPt
                        oArc.StartPt = ToPoint(bistPt.X + rMin, bistPt.Y)
                        oArc.EndPt = oArc.StartPt
                        If TestArc(ObjList, oArc) Then
                            If oArc.Radius > bestRadius Then
                                bestArc = oArc
                                bestRadius = oArc.Radius
                            End If
                        End If
                    End If
                End If
            End If
        Next
        Return bestArc
    End Function
    ''' <summary>
    ''' Rejects the circle if any entity end point lies more than 0.00001 inside it, or if any
    ''' entity crosses it at two points on both the segment and the circle. Touching is allowed.
    ''' </summary>
    Private Function TestArc(ByVal iFile() As GeometryEntity, ByVal iArc As GeometryEntity) As Boolean
        'ensure cutter arc[iPt] does not overlap active entities
        'additional entity start/end points will have already been inspected by bisector tests
        Dim eNdx As Integer
        Dim Pt1 As New dPoint, Pt2 As New dPoint
        For eNdx = 1 To UBound(iFile)
            'test end point of entity here 
            If Math.Sqrt(((iArc.Center.X - iFile(eNdx).EndPt.X) ^ 2) + ((iArc.Center.Y - iFile(eNdx).EndPt.Y) ^ 2)) - iArc.Radius < -0.00001 Then
                Return False
            End If
        Next
        'test intersections
        For eNdx = 1 To UBound(iFile)
            If GetLAIntersect(iFile(eNdx), iArc, Pt1, Pt2) = 1 Then
                If PointOnLine(iFile(eNdx), Pt1) And PointOnArc(iArc, Pt1) And _
                        PointOnLine(iFile(eNdx), Pt2) And PointOnArc(iArc, Pt2) Then
                    Return False
                End If
            End If
        Next
        Return True
    End Function
    ''' <summary>
    ''' Arrays here are 1-based with slot 0 unused. The index is advanced first, and on overflow the
    ''' array grows with 100 spare slots. Example: index 0 on a one-slot array becomes 1, and the
    ''' array is resized to slots 0 to 101. Callers trim to the count at the end.
    ''' </summary>
    Private Sub AddObject(ByRef iFile() As GeometryEntity, ByVal gObj As GeometryEntity, ByRef iIndex As Integer)
        iIndex = iIndex + 1
        If iIndex > UBound(iFile) Then
            ReDim Preserve iFile(iIndex + 100)
        End If
        iFile(iIndex) = gObj
    End Sub
    ''' <summary>
    ''' Same growth rule as AddObject, for dVector arrays.
    ''' </summary>
    Private Sub AddVector(ByRef iFile() As dVector, ByVal gObj As dVector, ByRef iIndex As Integer)
        iIndex = iIndex + 1
        If iIndex > UBound(iFile) Then ReDim Preserve iFile(iIndex + 100)
        iFile(iIndex) = gObj
    End Sub
    ''' <summary>
    ''' Sums straight start-to-end distances, so an arc counts as its chord. The caller only tests
    ''' the total for zero.
    ''' </summary>
    Private Function GetTotalLength(ByVal iFile() As GeometryEntity) As Double
        'calculates the total length for entire file
        Dim oLen As Double = 0, ai As Integer
        For ai = 1 To UBound(iFile)
            oLen += Math.Sqrt((iFile(ai).EndPt.X - iFile(ai).StartPt.X) ^ 2 +
                        (iFile(ai).EndPt.Y - iFile(ai).StartPt.Y) ^ 2)
        Next
        Return oLen
    End Function
    ''' <summary>
    ''' Angle counterclockwise from +X, from 0 up to 2π. Coincident points return Nothing, which for
    ''' a Double is 0.
    ''' </summary>
    Private Function GetAngle(ByVal sPoint As dPoint, ByVal ePoint As dPoint) As Double
        Dim dX As Double = ePoint.X - sPoint.X
        Dim dY As Double = ePoint.Y - sPoint.Y
        If dX = 0 And dY = 0 Then
            Return Nothing
        ElseIf dY = 0 And dX > 0 Then
            Return 0
        ElseIf dX = 0 And dY > 0 Then
            Return Math.PI / 2
        ElseIf dY = 0 And dX < 0 Then
            Return Math.PI
        ElseIf dX = 0 And dY < 0 Then
            Return Math.PI * 1.5
        Else
            Dim acVal As Double = Math.Abs(Math.Atan(dY / dX))
            If dX > 0 And dY > 0 Then
                'quadrant 1 (+dY)
                Return acVal
            ElseIf dX < 0 And dY > 0 Then
                'quadrant 2 (+dY)
                Return Math.PI - acVal
            ElseIf dX < 0 And dY < 0 Then
                'quadrant 3 (-dY)
                Return acVal + Math.PI
            ElseIf dX > 0 And dY < 0 Then
                'quadrant 4 (-dY)
                Return (Math.PI * 2) - acVal
            Else
                Return acVal
            End If
        End If
    End Function
    ''' <summary>
    ''' Reverses dAngle1, then measures the counterclockwise sweep from it to dAngle2, in the range
    ''' 0 to 2π. A straight continuation gives π, a left turn more than π and a right turn less.
    ''' Example: heading π/2 then π (a left turn) gives 3π/2, and heading π/2 then 0 gives π/2.
    ''' </summary>
    Private Function GetAngleDiff(ByVal dAngle1 As Double, ByVal dAngle2 As Double) As Double
        'returns the angle in radians
        'increasing around center applied to 'dAngle1' which results in 'dAngle2'
        dAngle1 += Math.PI
        If dAngle1 > 2 * Math.PI Then dAngle1 -= 2 * Math.PI
        Dim aDiff As Double = dAngle2 - dAngle1
        If aDiff < 0 Then aDiff += Math.PI * 2
        Return aDiff
    End Function
    Private Function PointOnLine(ByVal iLine As GeometryEntity, ByVal iPt As dPoint, Optional pTol As Double = 0.0002) As Boolean
        'returns true if point is ON the line or within pTol
        'get length of line
        Dim lLen As Double = Math.Sqrt((iLine.EndPt.X - iLine.StartPt.X) ^ 2 + (iLine.EndPt.Y - iLine.StartPt.Y) ^ 2)
        'get line lengths minus Pt
        Dim dLen As Double = Math.Sqrt(((iPt.X - iLine.StartPt.X) ^ 2) + ((iPt.Y - iLine.StartPt.Y) ^ 2)) +
                Math.Sqrt(((iPt.X - iLine.EndPt.X) ^ 2) + ((iPt.Y - iLine.EndPt.Y) ^ 2))
        If Math.Abs(lLen - dLen) < pTol Then
            Return True
        Else
            Return False
        End If
    End Function
    Private Function PointOnArc(ByVal iArc As GeometryEntity, ByVal iPt As dPoint, Optional pTol As Double = 0.0002) As Boolean
        'returns true if point is ON the arc or within pTol
        Dim rPt As Double = Math.Sqrt(((iPt.X - iArc.Center.X) ^ 2) + ((iPt.Y - iArc.Center.Y) ^ 2))
        If Math.Abs(rPt - Math.Abs(iArc.Radius)) < pTol Then
            'test whether located within 'pTol' of start/end face
            If Math.Sqrt(((iPt.X - iArc.StartPt.X) ^ 2) + ((iPt.Y - iArc.StartPt.Y) ^ 2)) < pTol Then Return True
            If Math.Sqrt(((iPt.X - iArc.EndPt.X) ^ 2) + ((iPt.Y - iArc.EndPt.Y) ^ 2)) < pTol Then Return True
            Dim bAng As Double = GetAngle(iArc.Center, iArc.StartPt)
            Dim pAng As Double = GetAngle(iArc.Center, iPt)
            Dim eAng As Double = GetAngle(iArc.Center, iArc.EndPt)
            ' Equal start and end angles are read as a full circle.
            If bAng = eAng Then
                Return True
            ElseIf iArc.Type = entType.CWArc Then
                'CW arc
                If bAng > eAng Then
                    If pAng >= eAng And pAng <= bAng Then Return True
                Else
                    If pAng <= bAng Or pAng >= eAng Then Return True
                End If
            Else
                'CCW arc
                If bAng < eAng Then
                    If pAng >= bAng And pAng <= eAng Then Return True
                Else
                    If pAng <= eAng Or pAng >= bAng Then Return True
                End If
            End If
        End If
        Return False
    End Function
    Private Function GetDistance(p1 As dPoint, p2 As dPoint) As Double
        'calculate distance between supplied points
        Return Math.Sqrt(((p2.X - p1.X) ^ 2) + ((p2.Y - p1.Y) ^ 2))
    End Function
    ''' <summary>
    ''' Meets the two infinite lines and takes the far end of each, so both angles point away from
    ''' the meeting point. Returns two unit-length lines from that point: one at the mean of the two
    ''' angles, and one 90° clockwise from it. Parallel lines return False.
    ''' </summary>
    Private Function CreateBisectorLines(iObj1 As GeometryEntity, iObj2 As GeometryEntity, ByRef bLine1 As GeometryEntity, ByRef bLine2 As GeometryEntity) As Boolean
        'calc intersection of 2 supplied objects
        Dim iPt As New dPoint, lSPt As New dPoint, lEPt As New dPoint
        If LineIntersect(iObj1, iObj2, iPt) Then
            'assign points to farthest end and determine line direction
            If GetDistance(iPt, iObj1.StartPt) > GetDistance(iPt, iObj1.EndPt) Then
                'ObjLine1 should start at iObj1.Start
                lSPt = iObj1.StartPt
            Else
                'ObjLine1 should start at iObj1.End
                lSPt = iObj1.EndPt
            End If
            'assign points to farthest end and determine line direction
            If GetDistance(iPt, iObj2.StartPt) > GetDistance(iPt, iObj2.EndPt) Then
                'ObjLine2 should start at iObj2.Start
                lEPt = iObj2.StartPt
            Else
                'ObjLine2 should start at iObj2.End
                lEPt = iObj2.EndPt
            End If
            'build the bisectors of 'lSPt' to 'ipt' and 'lEPt'
            bLine1 = New GeometryEntity(entType.Feed, iPt, Nothing, Nothing)
            bLine2 = New GeometryEntity(entType.Feed, iPt, Nothing, Nothing)
            Dim dang1 As Double = GetAngle(iPt, lSPt)
            Dim dang2 As Double = GetAngle(iPt, lEPt)
            Dim dangb As Double = (dang1 + dang2) / 2
            bLine1.EndPt.X = iPt.X + Math.Cos(dangb)
            bLine1.EndPt.Y = iPt.Y + Math.Sin(dangb)
            bLine2.EndPt.X = iPt.X + Math.Cos(dangb - (Math.PI / 2))
            bLine2.EndPt.Y = iPt.Y + Math.Sin(dangb - (Math.PI / 2))
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Treats both entities as infinite lines written as A·x + B·y = C and solves them by Cramer's
    ''' rule. Whether the point lies on either segment is left to PointOnLine. Example: (0,0)-(1,0)
    ''' with (0.5,-1)-(0.5,1) gives A1=0, B1=1, C1=0, A2=-2, B2=0, C2=-1, determinant 2, point (0.5,
    ''' 0).
    ''' </summary>
    Private Function LineIntersect(iLine1 As GeometryEntity, iLine2 As GeometryEntity, ByRef iPoint As dPoint) As Boolean
        'returns intersection of supplied lines
        Dim A1, A2, B1, B2, C1, C2 As Double
        A1 = iLine1.StartPt.Y - iLine1.EndPt.Y
        A2 = iLine2.StartPt.Y - iLine2.EndPt.Y
        B1 = iLine1.EndPt.X - iLine1.StartPt.X
        B2 = iLine2.EndPt.X - iLine2.StartPt.X
        C1 = A1 * iLine1.StartPt.X + B1 * iLine1.StartPt.Y
        C2 = A2 * iLine2.StartPt.X + B2 * iLine2.StartPt.Y
        If Math.Abs(B1 * A2 - A1 * B2) < 0.000001 Then
            'lines are parallel ?
            Return False
        Else
            iPoint.X = (C1 * B2 - B1 * C2) / (B2 * A1 - A2 * B1)
            ' The y formula divides by the negated determinant and negates its numerator to match,
            ' so both coordinates come out with the same sign.
            iPoint.Y = (C1 * A2 - A1 * C2) / (B1 * A2 - A1 * B2)
            Return True
        End If
    End Function
    ''' <summary>
    ''' The line is taken as infinite, and pLen is its distance from the centre. A distance within
    ''' 0.0001 of the radius counts as a tangent, with only Pt1 set. Otherwise, the two points lie
    ''' half a chord either side of the foot. Example: radius 5 at distance 3 gives 4 each way along
    ''' the line.
    ''' </summary>
    Private Function GetLAIntersect(iLine As GeometryEntity, iArc As GeometryEntity, ByRef Pt1 As dPoint, ByRef Pt2 As dPoint) As Integer
        'returns intersects between iLine and iArc
        'returns 0 for no intersection, 2 for a tangent point, 1 for two intersect points
        Dim pPt = PointPerp(iLine, iArc.Center)
        Dim pLen As Double = Math.Sqrt(((pPt.X - iArc.Center.X) ^ 2) + ((pPt.Y - iArc.Center.Y) ^ 2))
        If pLen > iArc.Radius + 0.0001 Then
            'no intersection
            Return 0
        ElseIf Math.Abs(pLen - iArc.Radius) < 0.0001 Then
            'line tangent ?
            Pt1 = pPt
            Return 2
        Else
            'line is chord
            Dim lAng As Double = GetAngle(iLine.StartPt, iLine.EndPt)
            Dim bLen As Double = Math.Sqrt(Math.Abs(iArc.Radius ^ 2 - pLen ^ 2))
            Dim xLen As Double = Math.Cos(lAng) * bLen
            Dim yLen As Double = Math.Sin(lAng) * bLen
            Pt1 = pPt
            Pt1.X = pPt.X + xLen
            Pt1.Y = pPt.Y + yLen
            Pt2 = pPt
            Pt2.X = pPt.X - xLen
            Pt2.Y = pPt.Y - yLen
            Return 1
        End If
    End Function
    ''' <summary>
    ''' Foot of the perpendicular from pP to the infinite line through iLine.
    ''' </summary>
    Private Function PointPerp(iLine As GeometryEntity, pP As dPoint) As dPoint
        'returns a dPoint that is perpendicular to 'iLine' going thru 'pP'
        Dim perpLine As New GeometryEntity
        perpLine.StartPt = pP
        perpLine.EndPt.X = pP.X + (iLine.EndPt.Y - iLine.StartPt.Y)
        perpLine.EndPt.Y = pP.Y + (iLine.StartPt.X - iLine.EndPt.X)
        Dim footPt As New dPoint
        LineIntersect(iLine, perpLine, footPt)
        Return footPt
    End Function
    Private Function MidPoint(sPt As dPoint, ePt As dPoint) As dPoint
        'return half way point between two supplied Pts
        Return ToPoint((sPt.X + ePt.X) / 2, (sPt.Y + ePt.Y) / 2)
    End Function
    Private Function ToPoint(X As Double, Y As Double) As dPoint
        'return a new dPoint object with the supplied XY ordinates
        Return New dPoint(X, Y, 0)
    End Function
    ''' <summary>
    ''' pDist is measured from StartPt, and values past the length give points beyond EndPt.
    ''' </summary>
    Private Function GetPointOnLine(iLine As GeometryEntity, pDist As Double) As dPoint
        Dim oPt As New dPoint
        Dim lFrac As Double = pDist / Math.Sqrt((iLine.EndPt.X - iLine.StartPt.X) ^ 2 + (iLine.EndPt.Y - iLine.StartPt.Y) ^ 2)
        oPt.X = iLine.StartPt.X + ((iLine.EndPt.X - iLine.StartPt.X) * lFrac)
        oPt.Y = iLine.StartPt.Y + ((iLine.EndPt.Y - iLine.StartPt.Y) * lFrac)
        Return oPt
    End Function
    Private Function GetPointAtAngle(iPt As dPoint, iAngle As Double, iLength As Double) As dPoint
        'return a point based on iPt, iAngle and iLength values
        Return ToPoint(iPt.X + (Math.Cos(iAngle) * iLength), iPt.Y + Math.Sin(iAngle) * iLength)
    End Function
End Class
