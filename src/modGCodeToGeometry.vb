Module modGCodeToGeometry
    '
    '14 Nov 2013*************************************************************************************
    '
    'Routines to convert G-Code to geometry
    '
    '
    'Altered 16 Aug 2012
    'This is an EXPERIMENTAL piece of code to import G-Code (rs274NGC) files to Geometry
    'I don't think it should be applied to public releases of StickFont tho
    '
    'First add some G-Code interpret.
    Public Structure SubInfo
        Dim Path As String 'Path to sub program
        Dim Fn As Integer 'Freefile #
        Dim Fp As Integer 'file pointer
        Dim pNum As Integer 'Parameter number (0=none, 1-26 for A-Z)
        Dim RepCnt As Integer 'Repeat Count
        Dim RepPntr As Integer 'File pointer at start par repeat
        Dim LocVar() As String
        Dim KeepLocals As Boolean
        Dim WhileP() As Integer  'Pointer to While Loops
        Dim WhileS() As String   'Pointer to While condition
    End Structure
    '24 subroutines with
    'temp storage for local variables,
    'pointer back to main file & file pointer
    'Max 20 nested subs

    Public Subs() As SubInfo
    Public Fixp As SubInfo
    'Temp holder for fixp
    Public MTSub As SubInfo
    'subInfo Type (see above)

    Public Group00 As Short 'Current G00 (move) group
    Public Group02 As Short
    '28/8/15


    Public G90Mode As Boolean
    Public EType As Short 'Last entity type
    Public MType As Short 'Last MCode (2 or 30)
    Private LastPoint As modGeometry.dPoint

    'For progress readout
    Private lCnt As Integer
    Private lSize As Integer

    Public Sub GCodeToGeometry(ByRef GFile() As modGeometry.GeometryEntity,
                               fPath As String)
        Dim tEntity As modGeometry.GeometryEntity
        Dim bPoint As modGeometry.dPoint

        Dim tFN As Integer
        Dim eCnt As Integer = UBound(GFile)
        Dim pDelay As Double = 100
        Dim tWatch As New Stopwatch
        tWatch.Start()

        ' Any runtime error closes the file and the progress form, trims GFile to the entities
        ' read so far and shows the error text.
        On Error GoTo DoErr
        'Open the file
        lSize = System.IO.File.ReadAllLines(fPath).Count
        lCnt = 0
        frmProgress.Message = "Importing G-Code file ... %"
        frmProgress.Show()

        tFN = FreeFile()
        FileOpen(tFN, fPath, OpenMode.Input)
        G90Mode = True
        Group02 = 17 '28/8/2015
        Group00 = 0 'each file starts in G0 at the origin
        LastPoint = ZeroPt

        'Get first copy of file
        If GetNextBlock(tFN, tEntity) Then
            ' The first block with coordinates is not stored; it only sets the starting position,
            ' also when it is an arc.
            If EType = 0 Or EType = 1 Then
                tEntity.StartPt = tEntity.EndPt
                bPoint = tEntity.EndPt
            End If
            If EType = 2 Or EType = 3 Then bPoint = tEntity.EndPt
            Do While Not EOF(tFN)
                ' Progress is updated at most once every 100 ms.
                If tWatch.ElapsedMilliseconds > pDelay Then
                    frmProgress.Value = Fix(lCnt / lSize * 100)
                    tWatch.Restart()
                End If
                ' GetNextBlock overwrites only the axes named in the block, so presetting all
                ' three points to the last end point carries the other axes forward.
                tEntity.StartPt = bPoint
                tEntity.Center = bPoint
                tEntity.EndPt = bPoint
                If Not GetNextBlock(tFN, tEntity) Then Exit Do
                bPoint = tEntity.EndPt
                tEntity.Type = EType ' set G01, G02 or G03
                'We have a group start, save the last point
                If Group00 > 0 Then
                    ' Reached only when Group00 is not 0, so G00 rapid moves are never stored;
                    ' they only advance bPoint, which becomes the start of the next stored entity.
                    eCnt = eCnt + 1
                    ' The array grows 200 slots at a time; the spare slots are trimmed at the end.
                    If eCnt > UBound(GFile) Then
                        ReDim Preserve GFile(eCnt + 200)
                    End If
                    GFile(eCnt) = tEntity
                End If
            Loop
        End If
        FileClose(tFN)
        ReDim Preserve GFile(eCnt)
        frmProgress.Close()
        Exit Sub
DoErr:
        FileClose(tFN)
        ReDim Preserve GFile(eCnt)
        If FormLoaded(frmProgress) Then
            frmProgress.Close()
        End If
        MsgBox("Error!" & vbCrLf & Err.Description,
                MsgBoxStyle.Exclamation)

    End Sub

    ''' <summary>
    ''' Reads lines until one gives a move or arc and fills eObj. Returns False at end of file or on
    ''' M2/M30. Modal state lives in module fields and carries over between calls.
    ''' </summary>
    Public Function GetNextBlock(Fn As Short, ByRef eObj As modGeometry.GeometryEntity) As Boolean
        'Gets the start & end point values (& arc center/rad if present)
        'Values from Group00 to EType At start or end of a group
        'Values from eObj.Type=EType during group
        'Values from PosX to PosT for current position
        Dim Done As Boolean = False
        Dim sAst As String
        Dim sCnt As Short
        Dim iX As Short
        Dim iY As Short
        Dim iZ As Short
        Dim tDist As Double
        Dim tVal As Double
        'Read in G-Code block from file
        While Not EOF(Fn)
            sAst = LineInput(Fn)
            lCnt = lCnt + 1
            ' Spaces are stripped, so Mid from just after a letter yields its number. Example: "G1
            ' X10.5 Y2" becomes "G1X10.5Y2", and Val of "10.5Y2" gives 10.5.
            sAst = Replace(sAst.ToUpper, " ", "")
            'Remove all spaces & set uppercase
            '
            If InStr(1, sAst, "(", CompareMethod.Text) Then sAst = RemoveComments(sAst)
            If sAst = "" Then Continue While
            'Remove anything inside ()
            'Check for G words
            sCnt = InStr(1, sAst, "G", CompareMethod.Text)
            While sCnt > 0
                EType = GetValue(sAst, sCnt + 1)
                Select Case EType
                    Case 0, 1, 2, 3 'Move, cut/close, CW arc, CCW arc
                        Group00 = EType
                    Case 17
                        Group02 = 17 '28/8/2015
                    Case 18
                        Group02 = 18
                    Case 19
                        Group02 = 19
                    Case 90
                        G90Mode = True 'Absolute co-ordinate Mode
                    Case 91
                        G90Mode = False 'Incremental co-ordinate Mode
                End Select
                ' Every G word on the line is read; the last motion code 0 to 3 sets the mode for
                ' this and later blocks.
                sCnt = InStr(sCnt + 1, sAst, "G", CompareMethod.Text)
            End While
            '
            'Check for M type codes
            sCnt = InStr(1, sAst, "M", CompareMethod.Text)
            ' M2 or M30 ends the import at once, even if the same line also carries coordinates.
            While sCnt > 0
                MType = GetValue(sAst, sCnt + 1)
                If MType = 2 Then 'End of NC
                    GetNextBlock = False
                    Exit Function
                ElseIf MType = 30 Then
                    GetNextBlock = False
                    Exit Function
                End If
                sCnt = InStr(sCnt + 1, sAst, "M", CompareMethod.Text)
            End While
            '
            'Now have code set for last group start
            '
            '19/4/16
            'Added abs incremental processing
            '
            If Group00 = 2 Or Group00 = 3 Then
                'For arc, get end pnt & center
                eObj.Type = Group00
                iX = InStr(1, sAst, "X", CompareMethod.Text)
                If iX > 0 Then
                    If G90Mode Then
                        eObj.EndPt.X = Val(Mid(sAst, iX + 1))
                    Else
                        ' In incremental mode (G91) the value is an offset from LastPoint, not
                        ' from the start point of eObj.
                        eObj.EndPt.X = LastPoint.X + Val(Mid(sAst, iX + 1))
                    End If
                End If
                iY = InStr(1, sAst, "Y", CompareMethod.Text)
                If iY > 0 Then
                    If G90Mode Then
                        eObj.EndPt.Y = Val(Mid(sAst, iY + 1))
                    Else
                        eObj.EndPt.Y = LastPoint.Y + Val(Mid(sAst, iY + 1))
                    End If
                End If
                iZ = InStr(1, sAst, "Z", CompareMethod.Text)
                If iZ > 0 Then
                    If G90Mode Then
                        eObj.EndPt.Z = Val(Mid(sAst, iZ + 1))
                    Else
                        eObj.EndPt.Z = LastPoint.Z + Val(Mid(sAst, iZ + 1))
                    End If
                End If
                ' An arc line with no X, Y or Z is skipped and the next line is read.
                If iX = 0 And iY = 0 And iZ = 0 Then Continue While
                'Add the radius method
                sCnt = InStr(1, sAst, "R", CompareMethod.Text)
                If sCnt > 0 Then
                    tVal = Val(Mid(sAst, sCnt + 1))
                    tDist = GetDistance(eObj.StartPt, eObj.EndPt) / 2
                    ' A radius shorter than half the chord has no centre, so it is replaced by
                    ' half the chord. Example: start (0,0), end (10,0), R3 gives tDist 5, so 5 is
                    ' used.
                    If Math.Abs(tVal) < tDist Then tVal = tDist
                    GetArcCenterP(eObj, tVal)
                Else
                    sCnt = InStr(1, sAst, "I", CompareMethod.Text)
                    If sCnt > 0 Then
                        ' With CenterAbsolute set, I, J and K are the centre itself; otherwise
                        ' they are offsets from the start point. Example: start X5 with I3 gives
                        ' centre X8.
                        If PosT.CenterAbsolute Then
                            eObj.Center.X = Val(Mid(sAst, sCnt + 1))
                        Else
                            eObj.Center.X = eObj.StartPt.X + Val(Mid(sAst, sCnt + 1))
                        End If
                    End If
                    sCnt = InStr(1, sAst, "J", CompareMethod.Text)
                    If sCnt > 0 Then
                        If PosT.CenterAbsolute Then
                            eObj.Center.Y = Val(Mid(sAst, sCnt + 1))
                        Else
                            eObj.Center.Y = eObj.StartPt.Y + Val(Mid(sAst, sCnt + 1))
                        End If
                    End If
                    sCnt = InStr(1, sAst, "K", CompareMethod.Text)
                    If sCnt > 0 Then
                        If PosT.CenterAbsolute Then
                            eObj.Center.Z = Val(Mid(sAst, sCnt + 1))
                        Else
                            eObj.Center.Z = eObj.StartPt.Z + Val(Mid(sAst, sCnt + 1))
                        End If
                    End If
                    tVal = GetDistance(eObj.StartPt, eObj.Center)
                    ' The radius is capped at 5000 before the centre is recomputed from it.
                    If tVal > 5000 Then tVal = 5000
                    ' A negative radius keeps the centre that I and J give for an arc over 180 degrees.
                    If GetSweepAngle(eObj) > Math.PI Then tVal = -tVal
                    'I have a false arc ?
                    If GetDistance(eObj.StartPt, eObj.EndPt) > 0 Then GetArcCenterP(eObj, tVal)
                End If
                LastPoint = eObj.EndPt
            Else 'Must be a move Or line / close (G00,01)
                iX = InStr(1, sAst, "X", CompareMethod.Text)
                If iX > 0 Then
                    If G90Mode Then
                        eObj.EndPt.X = Val(Mid(sAst, iX + 1))
                    Else
                        eObj.EndPt.X = LastPoint.X + Val(Mid(sAst, iX + 1))
                    End If
                End If
                iY = InStr(1, sAst, "Y", CompareMethod.Text)
                If iY > 0 Then
                    If G90Mode Then
                        eObj.EndPt.Y = Val(Mid(sAst, iY + 1))
                    Else
                        eObj.EndPt.Y = LastPoint.Y + Val(Mid(sAst, iY + 1))
                    End If
                End If
                iZ = InStr(1, sAst, "Z", CompareMethod.Text)
                If iZ > 0 Then
                    If G90Mode Then
                        eObj.EndPt.Z = Val(Mid(sAst, iZ + 1))
                    Else
                        eObj.EndPt.Z = LastPoint.Z + Val(Mid(sAst, iZ + 1))
                    End If
                End If
                LastPoint = eObj.EndPt
                If iX = 0 And iY = 0 And iZ = 0 Then Continue While
            End If
            ' A block is returned only once it holds at least one axis word; EType then holds the
            ' current motion mode.
            EType = Group00
            Done = True
            Exit While
        End While
        Return Done
    End Function

    ''' <summary>
    ''' Drops everything inside parentheses, counting nested pairs. Example: "G1(A(B)C)X5" gives
    ''' "G1X5". An unclosed "(" drops the rest of the line.
    ''' </summary>
    Public Function RemoveComments(ast As String) As String
        Dim sText As String = ast
        Dim sResult As String = ""
        Dim InComment As Boolean
        Dim SOpen As Short
        Dim SClose As Short
        Dim i As Short = 1
        While i <= Len(sText)
            Dim sChar As String = Mid(sText, i, 1)
            If sChar = "(" Then
                If Not InComment Then
                    SOpen = 1 'Reset open count for this string
                    SClose = 0 'and close count
                    InComment = True 'Start of string to drop
                Else
                    SOpen += 1 'Add to nested open counter
                End If
            End If

            i = i + 1 'Move to next character
            If Not InComment Then sResult += sChar

            If sChar = ")" Then
                SClose += 1 'Add to nested close counter
                If SClose = SOpen Then InComment = False
            End If
        End While
        Return sResult
    End Function

End Module
