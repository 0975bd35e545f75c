' Reads an ASCII DXF drawing as alternating group-code and value lines and turns its entities into
' GeometryEntity records appended to gFile, into the per-block lists of DXFBlocks when only the
' BLOCKS section is read, or into TObjects for text. The public load functions start a background
' worker and poll it from the UI thread every 100 ms, feeding frmProgress and calling
' Application.DoEvents so a cancel can be seen, while the worker reports back through shared
' module fields. In the worker, each complete pair updates section flags and collects the current
' entity's values in module fields. When the next entity starts (group 0) or a section ends,
' ProcessEntity turns those values into lines, arcs, points or chord chains, and AddObject stores
' them after applying the extrusion mirror and the UCS origin shift. Blocks must be read in a
' BlocksOnly pass before an INSERT can copy, scale, rotate and place their objects.
Imports System.Threading
Imports System.IO
Imports System.Math

Module modDXFImport

    Public Structure DXFLayerType
        Dim Name As String
        Dim Enable As Boolean           'True will show as Blue line
        Dim Color As Long               'Color equivalent of selected line color
        Dim GSettings As LayerData
    End Structure
    ''' <summary>
    ''' Slot 0 is the default layer. GetLayerNumber never compares it, and returns it for any name
    ''' it does not find.
    ''' </summary>
    Public DXFLayers() As DXFLayerType

    ''' <summary>
    ''' A block read from the BLOCKS section. BFile holds its objects from index 1, because the
    ''' ReDim that creates each block leaves slot 0 empty. The objects stay in block coordinates
    ''' until InsertBlock transforms them.
    ''' </summary>
    Public Structure DXFBlockType
        Dim BlockName As String
        Dim LayerName As String
        Dim BFile() As GeometryEntity
    End Structure
    Public DXFBlocks() As DXFBlockType


    Public DXFShiftX As Double
    Public DXFShiftY As Double
    Public DXFShiftCancel As Boolean

    Public DXFRotateX As Double
    Public DXFRotateY As Double
    Public DXFRotateAngle As Double
    Public DXFRotateCancel As Boolean
    Public DXFArcResolution As Double

    Private DXFHandle As Integer

    Public Sub ResetDXFHandle()
        DXFHandle = 1
    End Sub

    ''' <summary>
    ''' Leaves exactly one layer, Default, in blue with the default settings, and makes it the
    ''' active layer.
    ''' </summary>
    Public Sub InitializeLayers()
        ReDim DXFLayers(0)
        With DXFLayers(0)
            .Name = "Default"
            .Color = ColorToLong(Color.Blue)
            .Enable = True
            .GSettings = defLayer
        End With
        ActiveLayer = 0
    End Sub

    ''' <summary>
    ''' Returns True when the first line, upper-cased, contains BINARY anywhere. An empty path
    ''' returns False without opening anything, and any open or read error jumps to the close and
    ''' returns False.
    ''' </summary>
    Public Function TestForBinaryDXF(ByVal fPath As String) As Boolean
        Dim fnum As Integer
        Dim rLine As String

        If fPath = "" Then Exit Function
        On Error GoTo DoneTestingDXF

        fnum = FreeFile()
        FileOpen(fnum, fPath, OpenMode.Input)
        rLine = LineInput(fnum)
        rLine = UCase(rLine)
        If InStr(1, rLine, "BINARY") <> 0 Then TestForBinaryDXF = True

DoneTestingDXF:
        ' FileClose with no argument closes every file opened with FileOpen, not just fnum.
        FileClose()

    End Function


    ''' <summary>
    ''' Case-insensitive search that starts at index 1. With layers Default, WALLS and DOORS,
    ''' "doors" returns 2, while an unknown name, or a list holding only slot 0, returns 0.
    ''' </summary>
    Public Function GetLayerNumber(ByVal layName As String) As Integer
        Dim i As Integer

        For i = 1 To UBound(DXFLayers)
            If layName.ToUpper = DXFLayers(i).Name.ToUpper Then Return i
            ' Must be .Name (and NOT .Text) because DXFLayers is NOT a frmLayers.lvLayers.Items(n) !
        Next i
        Return 0
    End Function

    '--------------------------------------------------------------------------------------

    Public Function GetLayerNames(fPath As String, Optional clrLayers As Boolean = True) As Boolean
        Dim dTime As Double = 100
        Dim sw As New Stopwatch()
        sw.Start()

        ' The worker fills myReturnVal and clears myThreadRunning; the loop below only watches
        ' those fields.
        Dim myThread As New Thread(AddressOf GetLayerNames_Thread)

        filePath = fPath
        If clrLayers Then
            ' Clearing keeps slot 0 alone, with the default settings, so index 0 still means the
            ' default layer.
            ReDim DXFLayers(0)
            DXFLayers(0).GSettings = defLayer
        End If

        ' Get number of lines in file. 
        fSize = File.ReadAllLines(fPath).Count

        frmProgress.Message = "Reading layer names ... %"
        frmProgress.Show()
        ' Cleared before the worker starts, so a cancel from an earlier run cannot stop this one
        ' at once.
        CancelOperation = False

        myThreadRunning = True
        myThread.IsBackground = True
        myThread.Start()

        ' Wait for thread to finish..
Re_Fire:
        ' Progress and message pumping happen at most every dTime = 100 ms. DoEvents is what lets
        ' the progress form set CancelOperation while this thread spins.
        If sw.ElapsedMilliseconds > dTime Then
            frmProgress.Value = dProgressVal
            Application.DoEvents()
            sw.Restart()
        End If
        If myThreadRunning And Not CancelOperation Then GoTo Re_Fire
        myThread.Join()

        frmProgress.Close()
        ' A cancelled run returns False even when the worker had already set myReturnVal.
        Return myReturnVal And Not CancelOperation

    End Function

    ''' <summary>
    ''' Hand-off between the UI thread and the running worker. The caller sets filePath and fSize
    ''' before the start; the worker writes dProgressVal and myReturnVal, then clears
    ''' myThreadRunning. GetLayerNames and LoadDXFLayer share these fields, so their calls must not
    ''' overlap.
    ''' </summary>
    Private filePath As String
    Private fSize As Integer
    Private dProgressVal As Single

    Private myThreadRunning As Boolean
    Private myReturnVal As Boolean

    ''' <summary>
    ''' Walks the lines as code/value pairs. A code line goes through Val, so " 8" becomes "8", and
    ''' it clears the value; the next line supplies the upper-cased value. Code 2 with ENTITIES
    ''' opens the entity section and code 0 with ENDSEC closes it. Inside that section a layer value
    ''' of "0" is rewritten as DEFAULT in GrData.
    ''' </summary>
    Private Sub GetLayerNames_Thread()
        Dim EntSection As Boolean
        Dim rLine As String
        Dim fCount As Integer = 0

        Dim bCode As Boolean = True
        Dim GrCode As String = ""
        Dim GrData As String = ""

        myReturnVal = False

        CancelOperation = False
        dProgressVal = 0

        On Error GoTo ErrOut

        Dim fLines = File.ReadAllLines(filePath)

        For Each rLine In fLines
            If CancelOperation Then Exit For

            fCount += 1
            dProgressVal = Fix(fCount / fSize * 100)

            If bCode Then
                GrCode = Val(rLine.Trim)
                GrData = ""
                bCode = False
            Else
                GrData = rLine.Trim.ToUpper
                bCode = True
            End If

            ' GrCode is a string, so comparing it with a number converts it to a number first; "2"
            ' and "2.0" both match 2.
            If GrCode = 2 And GrData = "ENTITIES" Then EntSection = True
            If GrCode = 0 And GrData = "ENDSEC" Then EntSection = False

            If EntSection Then

                If GrCode = 8 And GrData <> "" Then
                    If GrData = "0" Then GrData = "DEFAULT"
                End If

            End If


        Next rLine

        ' The result is set before the running flag drops; the caller also joins the thread before
        ' reading it.
        myReturnVal = True
        myThreadRunning = False

        Exit Sub

ErrOut:
        ' On any read error, myReturnVal stays False, so the caller reports failure.
        myThreadRunning = False
    End Sub
    '--------------------------------------------------------------------------------------

    Public DXFColors() As Long

    ''' <summary>
    ''' Index of the last filled gFile slot. AddObject increments it before storing, and gFile may
    ''' be larger than gCount while a load is running.
    ''' </summary>
    Private gCount As Integer = 0
    ''' <summary>
    ''' reqLayer limits geometry to one layer, and empty means all layers. BlocksOnly reads the
    ''' BLOCKS section into DXFBlocks instead of gFile. ClrGeometry empties gFile first; otherwise
    ''' new objects go after its current contents.
    ''' </summary>
    Public Function LoadDXFLayer(ByVal fPath As String, ByVal reqLayer As String, Optional ByVal ClrGeometry As Boolean = False,
                                 Optional ByVal BlocksOnly As Boolean = False) As Boolean
        Dim dTime As Double = 100
        Dim sw As New Stopwatch()
        sw.Start()

        Dim myThread As New Thread(AddressOf LoadDXFLayer_Thread)

        filePath = fPath
        myBlocksOnly = BlocksOnly
        myReqLayer = reqLayer

        ' Leaves only slot 0, so the first object lands at index 1.
        If ClrGeometry Then ReDim gFile(0)

        ' Get number of lines in file. 
        fSize = File.ReadAllLines(fPath).Count

recount:
        With frmProgress
            ' The message follows the same priority the worker uses: a named layer first, then
            ' blocks, then all entities.
            If myReqLayer <> "" Then
                .Message = "Reading layer " & myReqLayer & " ... %"

            ElseIf myBlocksOnly Then
                .Message = "Reading blocks ... %"
            Else
                .Message = "Reading entities ... %"
            End If
            .Show()
        End With

        CancelOperation = False
        myThreadRunning = True
        myThread.IsBackground = True
        myThread.Start()

        ' Wait for thread to finish..
Re_Fire:
        If sw.ElapsedMilliseconds > dTime Then
            frmProgress.Value = dProgressVal
            Application.DoEvents()
            sw.Restart()
        End If
        ' The wait ends when the worker clears myThreadRunning or the user cancels. After a cancel
        ' the worker still ends its pass, so it is waited for; the result is then False.
        If myThreadRunning And Not CancelOperation Then GoTo Re_Fire
        myThread.Join()

        frmProgress.Close()

        Return myReturnVal And Not CancelOperation

    End Function

    ''' <summary>
    ''' Section flags and the pair state sit at module level so the worker loop, ProcessEntity and
    ''' InsertBlock all see them.
    ''' </summary>
    Private EntSection As Boolean
    Private HdrSection As Boolean
    Private TableSection As Boolean
    Private bCode As Boolean = False
    Private GrCode As String = ""
    Private GrData As String = ""

    ''' <summary>
    ''' Layer of the entity being read. It is always upper case, because values are upper-cased, and
    ''' layer 0 is stored as DEFAULT.
    ''' </summary>
    Private curLayer As String = ""
    Private Sub LoadDXFLayer_Thread()
        Dim rLine As String
        Dim fCount As Integer = 0

        myReturnVal = False

        CancelOperation = False
        dProgressVal = 0

        On Error GoTo ErrOut

        ' A point no drawing is expected to hold, so the first polyline vertex is not taken as a
        ' repeat of the previous point.
        LastP.X = -999999
        LastP.Y = -999999
        GrCode210 = 0
        GrCode220 = 0
        GrCode230 = 0
        ' Extrusion, colour, group and entity type are cleared so nothing carries over from an
        ' earlier load.
        cColor = 0
        gGroup = 0
        DXFEntType = ""
        gCount = UBound(gFile)          'after what gFile holds: LoadDXFLayer empties it first when opening, not when inserting
        bCode = True                    'start with Group code (False is a Group data line)

        ' Spline control points restart at a single slot; group 73 of each SPLINE resets the fill
        ' index.
        ReDim DXFSpline(0)
        If myBlocksOnly Then
            ' Blocks restart with an empty slot 0. Each block's group 8 appends a new slot, so
            ' slot 0 only catches objects that come before the first block.
            ReDim DXFBlocks(0)
            ReDim DXFBlocks(0).BFile(0)
        End If

        ' The lines are read here again; fSize from the caller only serves as the progress
        ' denominator.
        Dim fLines = File.ReadAllLines(filePath)

        For Each rLine In fLines
            If CancelOperation Then Exit For

            fCount += 1
            ' Progress is updated every 100 lines, because the UI thread only reads it every 100
            ' ms.
            If fCount Mod 100 = 0 Then dProgressVal = Fix(fCount / fSize * 100)

            ' Lines alternate: a code line stores GrCode and clears GrData, and the following
            ' value line fills GrData and flips bCode back to True.
            If bCode Then
                GrCode = rLine.Trim
                GrData = ""
                bCode = False
            Else
                GrData = rLine.Trim.ToUpper
                bCode = True
            End If

            ' Runs only once a value line has completed the pair; a pair whose value is empty is
            ' skipped entirely.
            If bCode And GrCode <> "" And GrData <> "" Then

                ' ENDSEC flushes the last entity of an entity section, which has no following
                ' group 0, and ends every section.
                If GrCode = 0 And GrData = "ENDSEC" Then
                    If EntSection Then ProcessEntity()
                    EntSection = False
                    TableSection = False
                    HdrSection = False
                End If

                ' An INSERT is complete when the next group 0 arrives. It is checked before the
                ' entity block below, so InsertBlock clears DXFEntType before ProcessEntity runs.
                If GrCode = 0 And DXFEntType = "INSERT" Then InsertBlock()
                ' In BlocksOnly mode only the BLOCKS section counts as an entity section, and
                ' HEADER is ignored, so that pass does not set UCSOrg.
                If GrCode = 2 And GrData = "LAYER" Then TableSection = True
                If GrCode = 2 And GrData = "HEADER" Then If myBlocksOnly = False Then HdrSection = True
                If GrCode = 2 And GrData = "ENTITIES" Then If myBlocksOnly = False Then EntSection = True
                If GrCode = 2 And GrData = "BLOCKS" Then If myBlocksOnly = True Then EntSection = True

                ' In the layer table, each group 2 sets curLayer, and ENDTAB ends the table.
                If TableSection Then
                    Select Case GrCode
                        Case 2
                            curLayer = GrData
                        Case Else
                    End Select
                    If GrCode = 0 And GrData = "ENDTAB" Then TableSection = False
                End If


                If HdrSection Then
                    ' Group 9 names a header variable, and the 10/20 pairs that follow belong to
                    ' it.
                    If GrCode = 9 Then
                        DXFEntType = GrData
                    End If

                    Select Case DXFEntType
                        Case "$UCSORG"
                            Select Case GrCode
                                Case 10
                                    ' The origin is stored negated and AddObject adds it to every
                                    ' non-block object. $UCSORG (10,5) gives UCSOrg (-10,-5), so a
                                    ' point read as (12,7) is stored as (2,2).
                                    UCSOrg.X = -Val(GrData)
                                Case 20
                                    UCSOrg.Y = -Val(GrData)
                                Case Else
                            End Select
                        Case Else
                    End Select
                End If

                If EntSection Then      ' ----------------------------------------------------------------------------'

                    If GrCode = 0 Then  ' flush any incomplete entities at the start of the next entity.
                        ProcessEntity()

                        ' -257 is what group 62 = 256 would give under the -(value + 1) rule
                        ' below. Colour 1 gives -2.
                        cColor = -257
                        DXFEntType = GrData
                        LWToggle = False
                        LWClosed = False
                    End If

                    If GrCode = 5 Then
                        EntHandle = GrData
                    End If

                    ' A VERTEX's own layer is ignored, so vertices stay on their POLYLINE's layer
                    ' for the filter.
                    If GrCode = 8 And DXFEntType <> "VERTEX" Then
                        If Trim(GrData) = "0" Then GrData = "DEFAULT"
                        curLayer = GrData
                    End If

                    If GrCode = 62 Then cColor = -(Val(GrData) + 1)

                    ' The filter comes after the type, layer and colour bookkeeping. Entities on
                    ' other layers still change type and layer, but their data pairs are dropped.
                    If myReqLayer <> "" And curLayer <> myReqLayer And Not myBlocksOnly Then Continue For

                    Select Case DXFEntType
                        Case "BLOCK"
                            ' special load of BLOCKS into DXFBlocks 
                            '   Process each geometry entity and ADD it to DXFBlocks as it is read in
                            Select Case GrCode      ' "2" BlockName, "8" starts a new block on its layer
                                ' Each group 8 of a BLOCK appends a block slot with an empty BFile
                                ' and records its layer. Group 2 then names the last slot, so the
                                ' layer must come before the name for both to land on the same
                                ' block.
                                Case 2
                                    DXFBlocks(UBound(DXFBlocks)).BlockName = GrData

                                Case 8
                                    ReDim Preserve DXFBlocks(UBound(DXFBlocks) + 1)
                                    ReDim DXFBlocks(UBound(DXFBlocks)).BFile(0)
                                    DXFBlocks(UBound(DXFBlocks)).LayerName = GrData
                                Case Else
                            End Select

                        ' SEQEND ends a POLYLINE. The last pending vertex is flushed first, then
                        ' the closing segment back to PLStartP is added when flag bit 1 was set.
                        ' A bulge left on the last vertex of an open one is dropped.
                        Case "SEQEND"
                            ProcessEntity()
                            If PLClosed Then ClosePolyLine()
                            dBulge = 0
                            FirstP = False
                            DXFEntType = ""

                        ' Coordinates only collect here; ProcessEntity emits the line when the
                        ' next entity starts, and only if it has a length.
                        Case "LINE"
                            Select Case GrCode
                                Case 1070
                                    gGroup = Val(GrData)
                                Case 10
                                    EntL.StartPt.X = Val(GrData)
                                Case 20
                                    EntL.StartPt.Y = Val(GrData)
                                Case 30
                                    EntL.StartPt.Z = Val(GrData)
                                Case 11
                                    EntL.EndPt.X = Val(GrData)
                                Case 21
                                    EntL.EndPt.Y = Val(GrData)
                                Case 31
                                    EntL.EndPt.Z = Val(GrData)
                                Case Else
                            End Select

                        Case "POINT"
                            Select Case GrCode
                                Case 1070
                                    gGroup = Val(GrData)
                                Case 10
                                    EntP.X = Val(GrData)
                                Case 20
                                    EntP.Y = Val(GrData)
                                Case 30
                                    EntP.Z = Val(GrData)
                                Case Else
                            End Select

                        ' Every POLYLINE header pair sets both flags, so the first VERTEX only
                        ' seeds the chain and records the start point for closing.
                        Case "POLYLINE"
                            FirstP = True
                            PLFirstP = True
                            Select Case GrCode
                                Case 70
                                    '1 = Closed 2 = Curve-Fit vertices have been added 4 = Spline-Fit vertices have been added
                                    Dim code As Long = CLng(Val(GrData))
                                    ' Bit test on the flag value: 9 And 1 = 1 marks the polyline
                                    ' closed, and 8 And 1 = 0 does not.
                                    If code And 1 Then PLClosed = True
                                Case Else
                            End Select
                            ' These Entity types are all combined into PLine groups of points in the DXF output
                            '   LWPolyLine, Spline, Ellipse, Circle, Arc, Polyline/Vertex

                        Case "VERTEX"
                            ' A vertex's bulge arrives after its coordinates, so it stays pending.
                            ' It bends the segment drawn when the next vertex's Y arrives, which
                            ' runs from LastP to that vertex.
                            Select Case GrCode
                                Case 1070
                                    gGroup = Val(GrData)
                                Case 42
                                    dBulge = Val(GrData)
                                Case 10
                                    EntP.X = Val(GrData)
                                Case 20
                                    ' Segments are built when Y arrives, so each vertex's X must
                                    ' already be set.
                                    EntP.Y = Val(GrData)
                                    If PLFirstP Then
                                        PLStartP = EntP
                                        PLFirstP = False
                                    End If

                                    If dBulge <> 0 Then
                                        If dBulge >= 0 Then
                                            BArc.Type = EntType.CCWArc
                                        Else
                                            BArc.Type = EntType.CWArc
                                        End If
                                        dBulge = Abs(dBulge)
                                        BArc.StartPt = LastP
                                        BArc.EndPt = EntP
                                        Dim dDist As Double = GetDistance(BArc.StartPt, BArc.EndPt)
                                        ' Radius from chord and bulge: a chord of 10 with bulge 1
                                        ' gives 2.5 * (1 + 1) = 5, a semicircle, and bulge 0.5
                                        ' gives 2.5 * (0.5 + 2) = 6.25.
                                        Dim ARad As Double = (dDist / 4) * (dBulge + (1 / dBulge))
                                        ' The bulge is the tangent of a quarter of the sweep, so a
                                        ' bulge above 1 sweeps more than 180 degrees. A negative
                                        ' radius passes that to GetArcCenterP.
                                        If dBulge > 1 Then ARad = -ARad
                                        GetArcCenterP(BArc, ARad)
                                        gObj = BArc
                                        AddObject()
                                        LastP = BArc.EndPt
                                        dBulge = 0
                                    Else
                                        ' A vertex repeating the last point adds no zero-length
                                        ' segment and is skipped.
                                        If LastP.X = EntP.X And LastP.Y = EntP.Y Then
                                            FirstP = False
                                            Continue For
                                        End If
                                        ' The first vertex only seeds LastP; segments start from
                                        ' the second vertex.
                                        If FirstP Then
                                            gObj.EndPt = EntP
                                            FirstP = False
                                        Else
                                            gObj.Type = EntType.Feed
                                            gObj.StartPt = LastP
                                            gObj.EndPt = EntP
                                            AddObject()
                                        End If
                                        LastP = EntP
                                    End If
                                Case Else
                            End Select

                        ' The first vertex (LWToggle False) fills EntL.StartPt. Each later vertex
                        ' fills EntL.EndPt, emits a line or bulge arc from StartPt, then moves
                        ' StartPt up to it.
                        Case "LWPOLYLINE"
                            Select Case GrCode
                                Case 1070
                                    gGroup = Val(GrData)
                                Case 42
                                    dBulge = Val(GrData)
                                Case 90
                                    LWPolyCount = Val(GrData)
                                Case 70
                                    ' Bit 1 of the flags marks the polyline closed; ProcessEntity
                                    ' then adds the segment back to LWStartP.
                                    If Val(GrData) And 1 Then LWClosed = True
                                Case 10
                                    If LWToggle = False Then
                                        EntL.StartPt.X = Val(GrData)
                                    Else
                                        EntL.EndPt.X = Val(GrData)
                                    End If
                                Case 20
                                    If LWToggle = False Then
                                        EntL.StartPt.Y = Val(GrData)
                                        ' Kept so a closed polyline can return to its first
                                        ' vertex.
                                        LWStartP = EntL.StartPt
                                        LWToggle = True
                                        LWVCount = 1
                                    Else
                                        EntL.EndPt.Y = Val(GrData)
                                        If dBulge = 0 Then
                                            gObj.Type = EntType.Feed
                                            gObj.StartPt = EntL.StartPt
                                            gObj.EndPt = EntL.EndPt
                                            LastP = EntL.EndPt
                                            EntL.StartPt = EntL.EndPt
                                            AddObject()
                                        Else
                                            If dBulge >= 0 Then
                                                BArc.Type = EntType.CCWArc
                                            Else
                                                BArc.Type = EntType.CWArc
                                            End If
                                            dBulge = Abs(dBulge)
                                            BArc.StartPt = EntL.StartPt
                                            BArc.EndPt = EntL.EndPt
                                            Dim dDist As Double = GetDistance(BArc.StartPt, BArc.EndPt)
                                            Dim ARad As Double = (dDist / 4) * (dBulge + (1 / dBulge))
                                            If dBulge > 1 Then ARad = -ARad
                                            GetArcCenterP(BArc, ARad)
                                            gObj = BArc
                                            AddObject()
                                            LastP = BArc.EndPt
                                            EntL.StartPt = EntL.EndPt
                                            dBulge = 0
                                        End If
                                        LWVCount += 1
                                    End If
                                Case Else
                            End Select

                        Case "SPLINE"

                            Select Case GrCode
                                Case 1070
                                    gGroup = Val(GrData)
                                Case 40
                                    ' Counts group 40 knot values only; the knots used for the
                                    ' curve are rebuilt by SplineKnots.
                                    KnotCount = KnotCount + 1
                                Case 71
                                    degree = Val(GrData)
                                Case 72
                                    KnotNum = Val(GrData)
                                Case 73
                                    LWPolyCount = Val(GrData)       ' control point count
                                    LWVCount = 0
                                Case 10
                                    DXFSpline(LWVCount).X = Val(GrData)
                                Case 20
                                    DXFSpline(LWVCount).Y = Val(GrData)
                                    ' Grows the array only while more points are due. With 4
                                    ' control points, UBound ends at 3 and LWVCount at 4.
                                    LWVCount = LWVCount + 1         ' final count 
                                    If LWVCount < LWPolyCount Then
                                        ReDim Preserve DXFSpline(LWVCount)
                                    End If
                                Case Else
                            End Select

                        Case "ELLIPSE"
                            Select Case GrCode
                                Case 1070
                                    gGroup = Val(GrData)
                                Case 10     'center pt
                                    ELCenter.X = Val(GrData)
                                Case 20
                                    ELCenter.Y = Val(GrData)
                                Case 11     'major axis vector
                                    ' Group 11 is relative to the centre, so it is made absolute;
                                    ' this needs groups 10/20 to come first.
                                    ELMajorEnd.X = ELCenter.X + Val(GrData)
                                Case 21
                                    ELMajorEnd.Y = ELCenter.Y + Val(GrData)
                                Case 40     'ratio of minor to major axis
                                    ELRatio = Val(GrData)
                                Case 41     'start angle
                                    ' The stored parameter is divided by RadCnvt and multiplied
                                    ' back before Cos and Sin, so the 3-step chord loop works in
                                    ' these units.
                                    ELStart = Val(GrData) / RadCnvt
                                Case 42     'end angle
                                    ELEnd = Val(GrData) / RadCnvt
                                Case Else
                            End Select

                            '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~
                            ' & Arc 
                            '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~

                        Case "ARC"
                            ' Arc fields reuse slots: the radius goes in EndPt.X and the start and
                            ' end angles in StartPt.X and StartPt.Y. GetArcStartEndP reads them
                            ' from there.
                            Select Case GrCode
                                Case 1070
                                    gGroup = Val(GrData)
                                Case 10
                                    EntA.Center.X = Val(GrData)
                                Case 20
                                    EntA.Center.Y = Val(GrData)
                                Case 40
                                    EntA.EndPt.X = Val(GrData)
                                Case 50
                                    EntA.StartPt.X = Val(GrData)
                                Case 51
                                    EntA.StartPt.Y = Val(GrData)
                                Case 230
                                    ' Only ARC reads the extrusion Z; AddObject tests it and then
                                    ' resets it.
                                    GrCode230 = Val(GrData)
                                Case Else
                            End Select

                        Case "CIRCLE"
                            Select Case GrCode
                                Case 1070
                                    gGroup = Val(GrData)
                                Case 10
                                    EntA.Center.X = Val(GrData)
                                Case 20
                                    EntA.Center.Y = Val(GrData)
                                Case 40
                                    ' As for ARC, the radius is kept in EndPt.X.
                                    EntA.EndPt.X = Val(GrData)
                                Case Else
                            End Select

                        Case "TEXT"
                            Select Case GrCode
                                Case 1
                                    ' Uses the raw line, so the text keeps its case and spacing
                                    ' that the upper-cased GrData would lose.
                                    tObj.Text = rLine
                                Case 10
                                    tObj.Location.X = Val(GrData)
                                Case 20
                                    tObj.Location.Y = Val(GrData)
                                Case 40
                                    tObj.Height = Val(GrData)
                                Case 50
                                    tObj.Angle = Val(GrData)
                                Case Else
                            End Select

                        Case "INSERT"
                            Select Case GrCode
                                Case 1070
                                    gGroup = Val(GrData)
                                Case 2
                                    ' Group 2 resets the placement, so an INSERT without groups
                                    ' 10, 20, 41, 42 or 50 is placed at the origin, unscaled and
                                    ' unrotated.
                                    BlockName = GrData
                                    BlockInsPt = ZeroPt
                                    BlockScale.X = 1
                                    BlockScale.Y = 1
                                    BlockRotation = 0

                                Case 10
                                    BlockInsPt.X = Val(GrData)
                                Case 20
                                    BlockInsPt.Y = Val(GrData)
                                Case 41
                                    BlockScale.X = Val(GrData)
                                Case 42
                                    BlockScale.Y = Val(GrData)
                                Case 50
                                    BlockRotation = Val(GrData)
                                Case Else

                            End Select
                        ' Other entity types leave no geometry; their pairs fall through.
                        Case Else   ' dimensions, entities and and and 
                    End Select

                End If  ' EntSection

            End If

        Next rLine

        ' This trims the spare capacity left by the 1000-entry growth, so UBound(gFile) equals the
        ' number of objects it holds.
        ReDim Preserve gFile(gCount)

        ' myReturnVal is set before the running flag drops, so the poller sees the result after it
        ' joins.
        myReturnVal = True
        myThreadRunning = False
        Exit Sub

ErrOut:
        ' On any read error, myReturnVal stays False and the gFile trim above is skipped.
        myThreadRunning = False

    End Sub

    Private myReqLayer As String
    Private myBlocksOnly As Boolean

    ''' <summary>
    ''' Negated $UCSORG point, added by AddObject to every object stored in gFile.
    ''' </summary>
    Private UCSOrg As dPoint
    ''' <summary>
    ''' Extrusion direction parts. Only 230 is ever read, and AddObject mirrors an object when X and
    ''' Y are 0 and Z is negative.
    ''' </summary>
    Private GrCode210 As Integer
    Private GrCode220 As Integer
    Private GrCode230 As Integer
    Private DXFEntType As String

    Private EntHandle As String
    Private EntP As dPoint
    ''' <summary>
    ''' Line being read. LWPOLYLINE also uses it as the current segment, whose start moves up to
    ''' each new vertex.
    ''' </summary>
    Private EntL As GeometryEntity
    ''' <summary>
    ''' ARC or CIRCLE being read, with the radius and angles stored in point slots.
    ''' </summary>
    Private EntA As GeometryEntity

    ''' <summary>
    ''' End of the last emitted segment. Polyline vertices and closing segments start from it.
    ''' </summary>
    Private LastP As dPoint
    Private FirstP As Boolean
    Private dBulge As Double
    Private BArc As GeometryEntity
    ''' <summary>
    ''' Work object filled by the parsers and read by AddObject; it keeps stale fields between
    ''' entities.
    ''' </summary>
    Private gObj As GeometryEntity
    ''' <summary>
    ''' Negated colour from group 62, -257 until set.
    ''' </summary>
    Private cColor As Integer
    Private gGroup As Integer
    Private tObj As TextObject

    Private PLFirstP As Boolean
    ''' <summary>
    ''' Set from bit 1 of the POLYLINE flags; ClosePolyLine clears it after adding the closing
    ''' segment.
    ''' </summary>
    Private PLClosed As Boolean
    Private PLStartP As dPoint

    Private LWToggle As Boolean
    Private LWClosed As Boolean
    Private LWPolyCount As Integer
    ''' <summary>
    ''' Vertices or spline control points read so far in the current entity.
    ''' </summary>
    Private LWVCount As Integer
    Private LWStartP As dPoint

    Private ELMajorEnd As dPoint
    Private ELRatio As Double
    Private ELStart As Double
    Private ELEnd As Double
    Private ELCenter As dPoint
    Private ELMajor As Double
    Private ELMinor As Double
    Private ELStep As Single
    Private ELPoint As dPoint
    Private ELAngle As Double

    Private BlockName As String
    Private BlockInsPt As dPoint
    Private BlockScale As dPoint
    Private BlockRotation As Double

    ''' <summary>
    ''' Control points of the current SPLINE, filled from index 0.
    ''' </summary>
    Private DXFSpline() As dPoint   ' can be 2D (no Z-scale) 
    Private Knots() As Double       '  Knots Dimension
    Private KnotScale As Double
    Private KnotCount As Integer
    Private KnotNum As Integer
    Private degree As Integer      ' group 71; SplineKnots and SplineCurve take the order, degree + 1
    ''' <summary>
    ''' Spline output size, set to 25 points per control point by ProcessEntity.
    ''' </summary>
    Private Sres As Integer        ' number of points to create

    ''' <summary>
    ''' Adds the closing segment from LastP back to PLStartP. It is an arc when the last vertex left
    ''' a bulge and a straight feed otherwise. PLClosed is cleared so the close happens once.
    ''' </summary>
    Private Sub ClosePolyLine()
        If dBulge <> 0 Then
            If dBulge >= 0 Then
                BArc.Type = EntType.CCWArc
            Else
                BArc.Type = EntType.CWArc
            End If
            dBulge = Abs(dBulge)
            BArc.StartPt = LastP
            BArc.EndPt = PLStartP
            Dim dDist As Double = GetDistance(BArc.StartPt, BArc.EndPt)
            Dim ARad As Double = (dDist / 4) * (dBulge + (1 / dBulge))
            If dBulge > 1 Then ARad = -ARad
            GetArcCenterP(BArc, ARad)

            gObj.Type = BArc.Type
            gObj.StartPt = BArc.StartPt
            gObj.EndPt = BArc.EndPt
            gObj.Center = BArc.Center
            dBulge = 0
        Else
            gObj.Type = EntType.Feed
            gObj.StartPt = LastP
            gObj.EndPt = PLStartP
        End If
        PLClosed = False
        AddObject()

    End Sub

    ''' <summary>
    ''' Every block whose name matches is inserted, each copying its objects from BFile index 1.
    ''' Without an earlier BlocksOnly pass, DXFBlocks holds no matching block.
    ''' </summary>
    Private Sub InsertBlock()
        Dim i As Integer
        Dim ii As Integer

        For i = 1 To UBound(DXFBlocks)
            If DXFBlocks(i).BlockName = BlockName Then
                For ii = 1 To UBound(DXFBlocks(i).BFile)
                    gObj = DXFBlocks(i).BFile(ii)
                    ' Order matters. Each block object is scaled about the origin, then rotated,
                    ' then moved to the insertion point, so scaling and rotation never act on the
                    ' insertion offset.
                    gObj = ScaleObject(gObj, ZeroPt, BlockScale)
                    ' A scale below 0 in X or in Y alone mirrors the object, so an arc turns the
                    ' other way.
                    If BlockScale.X * BlockScale.Y < 0 Then
                        If gObj.Type = EntType.CWArc Then
                            gObj.Type = EntType.CCWArc
                        ElseIf gObj.Type = EntType.CCWArc Then
                            gObj.Type = EntType.CWArc
                        End If
                    End If
                    gObj = RotateObject(ZeroPt, gObj, BlockRotation)
                    gObj = ShiftObject(gObj, BlockInsPt)
                    AddObject()
                Next
            End If
        Next

        ' Clears the type so the flush at the next group 0 finds nothing to emit for this INSERT.
        DXFEntType = ""
        BlockName = ""

    End Sub

    Private Sub ProcessEntity()

        ' Called whenever a new entity starts or a section ends. Entities gather their values over
        ' many group pairs and are only turned into geometry here. An entity on a layer other than
        ' the requested one had its data codes skipped, so it adds nothing.
        If myReqLayer <> "" And curLayer <> myReqLayer And Not myBlocksOnly Then Exit Sub
        Select Case DXFEntType      ' process last complete (or incomplete) entity before the next DXFEntType starts
            Case "POINT"
                gObj.Type = EntType.Point
                gObj.StartPt = EntP
                gObj.EndPt = EntP
                LastP = EntP
                AddObject()

            Case "LINE"
                Dim tDist As Double = GetDistance(EntL.StartPt, EntL.EndPt)
                If tDist > 0 Then
                    gObj.Type = EntType.Feed
                    gObj.StartPt = EntL.StartPt
                    gObj.EndPt = EntL.EndPt
                    LastP = EntL.EndPt
                    AddObject()
                End If

                '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~
                ' & Spline
                '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~

            Case "SPLINE"
                ' 4 control points give cv = 4 and Sres = 100 output points.
                Dim cv As Integer = LWVCount       ' Actual # of Vertices
                Sres = 25 * LWVCount          '%-of-vertexes

                ' Any degree outside 1 to 5 is replaced by 3.
                If degree < 1 Or degree > 5 Then degree = 3
                ' Holds cv + degree + 1 knots: 4 points at degree 3 need 8 knots, indices 0 to 7.
                ReDim Knots(cv + degree)

                '--------------build knots array
                SplineKnots(Knots, cv - 1, degree + 1)

                ReDim Outp(Sres)

                SplineCurve(DXFSpline, cv - 1, Knots, degree + 1, Outp, Sres)

                ' Joins consecutive output points Outp(0) to Outp(Sres - 1) into Sres - 1 feeds.
                For SResIdx As Integer = 1 To Sres - 1                 'create gObj as sres-many lines (no Spline GeometryEntity() 

                    gObj.Type = EntType.Feed
                    gObj.StartPt = Outp(SResIdx - 1)
                    gObj.EndPt = Outp(SResIdx)
                    AddObject()
                Next

                LastP = gObj.EndPt
                '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~
                ' & Ellipse
                '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~

            Case "ELLIPSE"
                'Slow version but the speed does not matter because it cycles thru the code only once.
                ELMajor = GetDistance(ELCenter, ELMajorEnd)
                ' The ellipse is traced in its own frame with the major axis along X, rotated by
                ' the major axis angle, then moved to the centre.
                ELMinor = ELMajor * ELRatio
                ELAngle = GetAngle(ELCenter, ELMajorEnd) / RadCnvt
                gObj.StartPt = ELMajorEnd
                ELPoint.X = Cos(ELStart * RadCnvt) * ELMajor
                ELPoint.Y = Sin(ELStart * RadCnvt) * ELMajor * ELRatio
                ELPoint = RotatePoint(ZeroPt, ELPoint, ELAngle)
                gObj.Type = EntType.Feed
                gObj.StartPt.X = ELCenter.X + ELPoint.X
                gObj.StartPt.Y = ELCenter.Y + ELPoint.Y
                ' The ellipse is drawn as 3-degree Feed chords, counterclockwise from ELStart, so an
                ' ELEnd below ELStart is reached past 360 degrees.
                If ELEnd < ELStart Then ELEnd = ELEnd + 360
                For ELStep = ELStart To ELEnd Step 3
                    ELPoint.X = Cos(ELStep * RadCnvt) * ELMajor
                    ELPoint.Y = Sin(ELStep * RadCnvt) * ELMajor * ELRatio
                    ELPoint = RotatePoint(ZeroPt, ELPoint, ELAngle)
                    gObj.EndPt.X = ELCenter.X + ELPoint.X
                    gObj.EndPt.Y = ELCenter.Y + ELPoint.Y
                    AddObject()
                    gObj.StartPt = gObj.EndPt
                Next ELStep
                ' The loop leaves ELStep one step past its last value. From 0 to 10, the steps are
                ' 0, 3, 6 and 9, ELStep ends at 12, which is not 13, so a final chord from 9 to 10
                ' reaches ELEnd exactly. From 0 to 9 no extra chord is added.
                If ELStep <> ELEnd + 3 Then
                    ELStep = ELEnd
                    ELPoint.X = Cos(ELStep * RadCnvt) * ELMajor
                    ELPoint.Y = Sin(ELStep * RadCnvt) * ELMajor * ELRatio
                    ELPoint = RotatePoint(ZeroPt, ELPoint, ELAngle)
                    gObj.EndPt.X = ELCenter.X + ELPoint.X
                    gObj.EndPt.Y = ELCenter.Y + ELPoint.Y
                    AddObject()
                End If

                LastP = gObj.EndPt

                '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~
                ' & LWPolyLine
                '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~

            Case "LWPOLYLINE"
                ' For a closed LWPOLYLINE the closing segment runs from the last vertex back to
                ' LWStartP. It uses the bulge still pending from the last vertex; an open one drops
                ' it, so it cannot bend the next polyline's first segment.
                If LWClosed Then
                    If dBulge = 0 Then      ' bulge = 0 thru the Polyline data
                        gObj.Type = EntType.Feed
                        gObj.StartPt = EntL.EndPt
                        gObj.EndPt = LWStartP
                        AddObject()
                    Else
                        If dBulge >= 0 Then
                            BArc.Type = EntType.CCWArc
                        Else
                            BArc.Type = EntType.CWArc
                        End If

                        dBulge = Abs(dBulge)
                        BArc.StartPt = EntL.EndPt
                        BArc.EndPt = LWStartP

                        Dim dDist As Double = GetDistance(BArc.StartPt, BArc.EndPt)
                        Dim ARad As Double = (dDist / 4) * (dBulge + (1 / dBulge))
                        If dBulge > 1 Then ARad = -ARad
                        GetArcCenterP(BArc, ARad)
                        gObj = BArc
                        AddObject()
                        LastP = BArc.EndPt
                        EntL.StartPt = EntL.EndPt
                        dBulge = 0
                    End If
                End If
                dBulge = 0

                '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~
                ' & Arc 
                '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~

            Case "ARC"
                ' Start and end points come from the angles and radius kept in EntA. The arc is
                ' always counterclockwise here, and AddObject may turn it clockwise.
                gObj = GetArcStartEndP(EntA)        ' Get Start and EndPts from angles sent in the Center of the Circle
                gObj.Type = EntType.CCWArc
                AddObject()
                LastP = gObj.EndPt


                '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~
                ' & Circle 
                '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~

            Case "CIRCLE"
                ' A full circle starts and ends at the point at radius distance to the right of
                ' the centre.
                EntA.StartPt.X = EntA.Center.X + EntA.EndPt.X   ' Start Pt ON the Circle
                EntA.StartPt.Y = EntA.Center.Y
                EntA.EndPt = EntA.StartPt
                EntA.Type = EntType.CCWArc
                gObj = EntA
                AddObject()
                LastP = gObj.EndPt


            Case "TEXT"
                ' Text takes a fixed font file from the application folder, top-left alignment and
                ' fixed scaling and spacing.
                tObj.FontName = AppPath & "\default.chr"
                tObj.Alignment = TextAlign.TopLeft
                tObj.Scaling = 50
                tObj.Spacing = 50
                tObj.vSpacing = 50
                TextObjectToGeometry(tObj)

                ' TObjects grows by one per text. tObj is then cleared so the next TEXT starts
                ' empty.
                ReDim Preserve TObjects(UBound(TObjects) + 1)
                TObjects(UBound(TObjects)) = tObj
                tObj = Nothing

        End Select

    End Sub


    Private Sub AddObject()
        ' An extrusion direction of (0,0,negative) means the entity was drawn mirrored, so X is
        ' negated, the centre's too, and the arc (only ARC reads group 230) turns clockwise.
        If GrCode210 = 0 And GrCode220 = 0 And GrCode230 < 0 Then
            gObj.StartPt.X = -gObj.StartPt.X
            gObj.EndPt.X = -gObj.EndPt.X
            gObj.Center.X = -gObj.Center.X
            If gObj.Type = EntType.CCWArc Then gObj.Type = EntType.CWArc
        End If

        ' Block objects stay in block coordinates without the UCS shift. That shift is applied
        ' when InsertBlock passes them back through here in a normal pass.
        If myBlocksOnly Then
            With DXFBlocks(UBound(DXFBlocks))
                ReDim Preserve .BFile(UBound(DXFBlocks(UBound(DXFBlocks)).BFile) + 1)
                .BFile(UBound(.BFile)) = gObj
            End With
        Else
            gObj = ShiftObject(gObj, UCSOrg)
            gCount += 1
            ' Grows in steps of 1000. With UBound 0, storing object 1 resizes gFile to 1001, and
            ' the next resize comes at object 1002.
            If gCount > UBound(gFile) Then ReDim Preserve gFile(gCount + 1000)
            gFile(gCount) = gObj
        End If

        'reset these after each entity
        GrCode230 = 0
        ' Extrusion and group belong to one entity, so they are cleared after every stored object.
        gGroup = 0
    End Sub

    ''' <summary>
    ''' Appends the given entity to the last block or to gFile, with the same 1000-slot growth as
    ''' AddObject. It applies no extrusion mirror or UCS shift and resets nothing.
    ''' </summary>
    Private Sub AddArcObject(ByVal gObj As GeometryEntity, ByVal AddToBlock As Boolean)
        If AddToBlock Then
            With DXFBlocks(UBound(DXFBlocks))
                ReDim Preserve .BFile(UBound(DXFBlocks(UBound(DXFBlocks)).BFile) + 1)
                .BFile(UBound(.BFile)) = gObj
            End With
        Else
            gCount += 1
            If gCount > UBound(gFile) Then ReDim Preserve gFile(gCount + 1000)
            gFile(gCount) = gObj
        End If

    End Sub

    ''' <summary>
    ''' Moves the start, end and centre by ShiftAmount in X and Y. Z and all other fields carry over
    ''' unchanged from gObj.
    ''' </summary>
    Private Function ShiftObject(ByVal gObj As GeometryEntity, ByVal ShiftAmount As dPoint) As GeometryEntity
        ShiftObject = gObj
        With gObj
            ShiftObject.StartPt.X = .StartPt.X + ShiftAmount.X
            ShiftObject.StartPt.Y = .StartPt.Y + ShiftAmount.Y
            ShiftObject.EndPt.X = .EndPt.X + ShiftAmount.X
            ShiftObject.EndPt.Y = .EndPt.Y + ShiftAmount.Y
            ShiftObject.Center.X = .Center.X + ShiftAmount.X
            ShiftObject.Center.Y = .Center.Y + ShiftAmount.Y
        End With
    End Function

    ''' <summary>
    ''' Reads the start angle from StartPt.X, the end angle from StartPt.Y and the radius from
    ''' EndPt.X, as the ARC parser stored them. An angle of 0 puts its point at the centre plus the
    ''' radius in X.
    ''' </summary>
    Private Function GetArcStartEndP(ByVal iArc As GeometryEntity) As GeometryEntity
        Dim XStartAng = iArc.StartPt.X * RadCnvt
        Dim YEndAng = iArc.StartPt.Y * RadCnvt
        Dim rad = iArc.EndPt.X
        GetArcStartEndP = iArc
        With GetArcStartEndP
            .StartPt = ToPoint(iArc.Center.X + Cos(XStartAng) * rad,
                               iArc.Center.Y + Sin(XStartAng) * rad)
            .EndPt = ToPoint(iArc.Center.X + Cos(YEndAng) * rad,
                             iArc.Center.Y + Sin(YEndAng) * rad)
        End With
    End Function

End Module
