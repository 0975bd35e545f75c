''' <summary>
''' Turns text into stroke geometry using single-line fonts stored as .chr files, and writes glyph
''' geometry back out in that file's line format. LoadCharacters fills the shared CFont table with
''' one definition string per character code. CharToGeometry parses one entry into line and arc
''' entities and leaves that glyph's scaled width in the shared charWidth. StringToGeometry reads
''' charWidth straight after each CharToGeometry call to advance along a straight baseline or around
''' an arc. TextObjectToGeometry sits on top: it reloads the font when CharSetName differs, splits
''' multi-line text and stores the result in the TextObject's gFile. Geometry arrays keep index 0 as
''' an empty slot, and every transform walks from 1 to UBound.
''' </summary>
Module modStickFont
''' <summary>
''' Upper-cased full path of the font last loaded into CFont, or empty after a failed load;
''' TextObjectToGeometry compares a text's FontName against it to decide whether to reload.
''' </summary>
Public CharSetName As String = ""
''' <summary>
''' Re-entry guard for TextObjectToGeometry, needed because the layout loops call
''' Application.DoEvents, which can let UI events start another conversion while one is running.
''' </summary>
Public TextConverting As Boolean = False
Public cObject As Integer = 0
Public NewTextCount As Integer = 0
Public TObjects() As TextObject
Public tAlign As Integer = 2
Public FontFiles() As String
''' <summary>
''' CFont holds the raw glyph definition per character code (0 to 256); CellWidth is the unscaled
''' width read from the front of the last parsed glyph.
''' </summary>
Private CFont(256) As String, CellWidth As Integer
''' <summary>
''' Per-glyph results left by CharToGeometryV1/V2: charWidth is CellWidth times the height scale,
''' and CharMinY/CharMaxY are the Y range of the glyph's entities.
''' </summary>
Private charWidth As Double, CharHeight As Double, CharMinY As Double, CharMaxY As Double
Private CharNextX As Double

    ''' <summary>
    ''' Builds FontFiles from every *.chr file in the configured font folders, slot 0 staying empty,
    ''' with names upper-cased, stripped of ".CHR" and then passed to ProperCase.
    ''' </summary>
    Public Sub GetFontList()
        Dim ind As Integer = 0, Folder As String, F As String, FName As String
        ReDim FontFiles(0)
        ' With no configured folders (upper bound 0), the Fonts folder under myDataFolder is added
        ' at index 1, so there is always at least one place to look.
        If UBound(CurCFG.FontFolders) = 0 Then
            ReDim CurCFG.FontFolders(1)
            CurCFG.FontFolders(1) = IO.Path.Combine(myDataFolder, "Fonts")
        End If
        CheckFontFolders()
        For Each Folder In CurCFG.FontFolders
            If Folder = "" Then Continue For
            For Each F In System.IO.Directory.GetFiles(Folder, "*.chr")
                ind = ind + 1
                ReDim Preserve FontFiles(ind)
                FName = Replace(GetFName(F).ToUpper, ".CHR", "")
                FontFiles(ind) = ProperCase(FName)
            Next
        Next
        ' The same font name can turn up in several folders, so the list is passed to
        ' RemoveDuplicateStrings and then SortStringArray.
        RemoveDuplicateStrings(FontFiles)
        SortStringArray(FontFiles)
    End Sub
    ''' <summary>
    ''' Converts a whole TextObject and stores the result in its gFile; single-line text goes
    ''' straight to StringToGeometry, while text containing vbCr is laid out line by line and
    ''' gathered into eFile.
    ''' </summary>
    Public Sub TextObjectToGeometry(ByRef tObject As TextObject)
        Dim ll As Long, LineText() As String, mLine As String, X As Double, Y As Double, r As Double
        Dim oExtents As dExtents, gPt As dPoint, mFile() As GeometryEntity, eFile(0) As GeometryEntity
        ' A call arriving while another conversion is in progress returns at once and leaves
        ' tObject unchanged.
        If TextConverting = True Then
            Exit Sub
        Else
            TextConverting = True
        End If
        If tObject.FontName.ToUpper <> CharSetName.ToUpper Then LoadCharacters(tObject.FontName)
        If InStr(tObject.Text, vbCr) = 0 Then
            tObject.gFile = StringToGeometry(tObject)
        Else
            ll = 0
            ' Splitting on vbCr and then removing vbLf from each piece handles both CR and CRLF
            ' line ends.
            LineText = Split(tObject.Text, vbCr)
            X = tObject.Location.X : Y = tObject.Location.Y : r = tObject.Radius
            For Each mLine In LineText
                Application.DoEvents()
                ' Cancelling only leaves the loop, so the lines built so far are still stored and
                ' TextConverting is still reset below.
                If CancelOperation = True Then Exit For
                ' TextObject is a structure, so this is a copy. Changing its Text, Location and Radius
                ' leaves tObject alone, though gFile still refers to the same array.
                Dim lineObj As TextObject = tObject
                lineObj.Text = Replace(mLine, vbLf, "")
                lineObj.Location = ToPoint(X, Y)
                lineObj.Radius = r
                mFile = StringToGeometry(lineObj)
                CopyGeometry(mFile, eFile)
                ll += 1
                If tObject.OnArc = True Then
                    If tObject.CCWArc = True Then
                        ' Line pitch is Height*(vSpacing/50+0.5): Height 10 with vSpacing 50 gives
                        ' 15, and vSpacing 0 gives 5. On an arc, each further line moves outward
                        ' for CCW text and inward otherwise.
                        r = tObject.Radius + (ll * ((tObject.Height * ((tObject.vSpacing / 50) + 0.5))))
                    Else
                        r = tObject.Radius - (ll * ((tObject.Height * ((tObject.vSpacing / 50) + 0.5))))
                    End If
                Else
                    ' Straight lines step along Angle+270, at right angles to the baseline; with
                    ' Angle 0 the cosine is 0 and the sine is -1, so the second line sits one
                    ' pitch lower in Y.
                    X = tObject.Location.X + (Math.Cos((tObject.Angle + 270) * RadCnvt) * ((ll) * ((tObject.Height * ((tObject.vSpacing / 50) + 0.5)))))
                    Y = tObject.Location.Y + (Math.Sin((tObject.Angle + 270) * RadCnvt) * ((ll) * ((tObject.Height * ((tObject.vSpacing / 50) + 0.5)))))
                End If
            Next mLine
            ' StringToGeometry already aligned each line by itself; here the whole block is moved
            ' again in Y so the stack, not just its first line, meets Location for the vertical
            ' part of the alignment.
            If tObject.OnArc = False Then
                Select Case tObject.Alignment
                Case 2, 8
                    oExtents = GetExtents(eFile)
                    gPt.X = 0
                    ' Moves the block so the midpoint of its Y extents lands on Location.Y; case 5
                    ' does the same in X as well.
                    gPt.Y = tObject.Location.Y - ((oExtents.pP.Y + oExtents.mP.Y) / 2)
                    ShiftGeometry(eFile, gPt)
                Case 5
                    oExtents = GetExtents(eFile)
                    gPt.X = tObject.Location.X - ((oExtents.pP.X + oExtents.mP.X) / 2)
                    gPt.Y = tObject.Location.Y - ((oExtents.pP.Y + oExtents.mP.Y) / 2)
                    ShiftGeometry(eFile, gPt)
                Case 3, 6, 9
                    oExtents = GetExtents(eFile)
                    gPt.X = 0
                    ' For alignments 3, 6 and 9 the block is moved so its mP.Y lies on Location.Y.
                    gPt.Y = tObject.Location.Y - oExtents.mP.Y
                    ShiftGeometry(eFile, gPt)
                End Select
            End If
            tObject.gFile = eFile
        End If
        TextConverting = False
    End Sub

    ''' <summary>
    ''' Lays out one line of text and returns its geometry, working in three modes: a straight
    ''' baseline, clockwise around an arc or counter-clockwise around an arc.
    ''' </summary>
    Public Function StringToGeometry(ByRef tObj As TextObject) As GeometryEntity()

        Dim mChar As String, ePoint As dPoint, eFile(0) As GeometryEntity, nFile(0) As GeometryEntity, gExt As modGeometry.dExtents
        Dim mNdx As Integer, mCharAngle As Double, offSet As Double, mArad As Double, mGlyphAngle As Double, txtScale As Double
        Dim vPt As dPoint, lineLen As Double, mVector As dVector, lineAng As Double, arcAng As Double, TempFile() As GeometryEntity

        ' On any runtime error the message is shown and whatever geometry was built up to that
        ' point is returned.
        On Error GoTo bye

        ' offSet is the advance per glyph as a multiple of its width: Spacing 50 gives 0.1+0.9 =
        ' 1.0, and Spacing 0 gives 0.1, packing glyphs tightly.
        offSet = 0.1 + (tObj.Spacing / 55.55555)
        ' Scaling 50 gives a factor of 1.0; Scaling 100 doubles the size.
        txtScale = tObj.Scaling / 50
        lineLen = 0
        If tObj.OnArc = False Then
            CharNextX = 0 : ePoint.X = 0 : ePoint.Y = 0
            For mNdx = 1 To Len(tObj.Text)
                Application.DoEvents()
                If CancelOperation = True Then Exit For
                ' CharToGeometry must come before the use of charWidth below, since it sets that
                ' module field for the glyph it has just built.
                eFile = CharToGeometry(Mid(tObj.Text, mNdx, 1), tObj.Height)
                TranslateChar(eFile, ePoint, 0)
                CopyGeometry(eFile, nFile)
                ' Line length is the last glyph's start plus its own full width, so trailing
                ' spacing is not counted.
                If mNdx = Len(tObj.Text) Then lineLen = ePoint.X + charWidth
                ePoint.X += (charWidth * offSet)
            Next
            lineLen = lineLen * txtScale
            ' The straight-line path passes txtScale and 1 as the two factors, whereas the arc
            ' paths below pass txtScale for both.
            ScaleGeometry(nFile, ZeroPt, txtScale, 1)
            Select Case tObj.Mirror
            Case 1 'mirror in X
                MirrorGeometryX(nFile)
                ' Mirroring in X about 0 flips the text into negative X, so it is shifted back by
                ' lineLen to occupy 0..lineLen again; the Y mirror is shifted up by Height in the
                ' same way.
                vPt.X = lineLen : vPt.Y = 0
                ShiftGeometry(nFile, vPt)
            Case 2 'mirror in Y
                MirrorGeometryY(nFile, 0)
                vPt.X = 0 : vPt.Y = tObj.Height
                ShiftGeometry(nFile, vPt)
            End Select
            ' Alignment is a 3×3 grid: 1–3, 4–6 and 7–9 put X at the start, middle and end of the
            ' line, and 1/4/7, 2/5/8 and 3/6/9 move Y by -Height, -Height/2 and 0. For example,
            ' lineLen 30, Height 10, case 5 and Location (100,50) give a shift of (85,45).
            Select Case tObj.Alignment
            Case 1
                vPt.X = 0 : vPt.Y = -(tObj.Height)
            Case 2
                vPt.X = 0 : vPt.Y = -(tObj.Height / 2)
            Case 3
                vPt.X = 0 : vPt.Y = 0
            Case 4
                vPt.X = -(lineLen / 2) : vPt.Y = -(tObj.Height)
            Case 5
                vPt.X = -(lineLen / 2) : vPt.Y = -(tObj.Height / 2)
            Case 6
                vPt.X = -(lineLen / 2) : vPt.Y = 0
            Case 7
                vPt.X = -lineLen : vPt.Y = -(tObj.Height)
            Case 8
                vPt.X = -lineLen : vPt.Y = -(tObj.Height / 2)
            Case 9
                vPt.X = -lineLen : vPt.Y = 0
            End Select
            vPt.X += tObj.Location.X : vPt.Y += tObj.Location.Y
            ShiftGeometry(nFile, vPt)
            ePoint.X = tObj.Location.X : ePoint.Y = tObj.Location.Y
            ' Rotation happens last, about Location, so the aligned anchor point stays fixed
            ' whatever the angle.
            RotateGeometry(nFile, ePoint, tObj.Angle)
        Else
            ' Clockwise arc text is placed at increasing distance around the circle through
            ' decreasing angles, starting at 0°, with Location later used as the arc centre.
            If tObj.CCWArc = False Then
                Select Case tObj.Alignment
                Case 1, 4, 7
                    ' mArad is the radius of the glyph baseline chosen from the alignment row:
                    ' Radius-Height, Radius-Height/2 or Radius itself.
                    mArad = tObj.Radius - tObj.Height
                Case 2, 5, 8
                    mArad = tObj.Radius - (tObj.Height / 2)
                Case 3, 6, 9
                    mArad = tObj.Radius
                End Select
                mCharAngle = 0
                For mNdx = 1 To Len(tObj.Text)
                    Application.DoEvents()
                    If CancelOperation = True Then Exit For
                    ' Each glyph is turned to mCharAngle-90 so its baseline lies on the tangent,
                    ' and it is moved back by half its width so its middle falls on the radial
                    ' line at mCharAngle.
                    mGlyphAngle = mCharAngle - 90
                    eFile = CharToGeometry(Mid(tObj.Text, mNdx, 1), tObj.Height)
                    ePoint.X = (Math.Cos((mCharAngle) * RadCnvt) * mArad)
                    ePoint.Y = (Math.Sin((mCharAngle) * RadCnvt) * mArad)
                    ePoint.X -= (Math.Cos((mGlyphAngle) * RadCnvt) * (charWidth / 2))
                    ePoint.Y -= (Math.Sin((mGlyphAngle) * RadCnvt) * (charWidth / 2))
                    TranslateChar(eFile, ePoint, mGlyphAngle)
                    CopyGeometry(eFile, nFile)
                    ' The next angle comes from the actual start point just used, minus the angle
                    ' GetInsideAngle gives for a chord of charWidth*offSet on radius mArad;
                    ' lineLen adds the same angles from the second glyph on, as a span in degrees.
                    mCharAngle = (GetAngle(ePoint.X, ePoint.Y) / RadCnvt)
                    mCharAngle -= (GetInsideAngle(mArad, mArad, (charWidth * offSet)) / RadCnvt)
                    If mNdx > 1 Then lineLen += GetInsideAngle(mArad, mArad, (charWidth * offSet)) / RadCnvt
                    If mNdx < Len(tObj.Text) Then
                        ' The next character is built ahead of time only so that charWidth holds
                        ' its width, letting half of that width be subtracted before its turn; the
                        ' loop then builds it again at the top.
                        eFile = CharToGeometry(Mid(tObj.Text, (mNdx + 1), 1), tObj.Height)
                        mCharAngle -= (GetInsideAngle(mArad, mArad, (charWidth * 0.5)) / RadCnvt)
                    End If
                Next
                ' A single character has no span, so it is centred or end-aligned on Angle
                ' exactly.
                If Len(tObj.Text) = 1 Then
                    lineLen = 0
                End If
                Select Case tObj.Alignment
                Case 1, 2, 3
                    lineAng = tObj.Angle
                Case 4, 5, 6
                    ' The text runs clockwise from 0°, so adding half or all of the span moves its
                    ' middle or its end onto Angle.
                    lineAng = tObj.Angle + (lineLen / 2)
                Case 7, 8, 9
                    lineAng = tObj.Angle + lineLen
                End Select
                ePoint.X = 0 : ePoint.Y = 0
                RotateGeometry(nFile, ePoint, lineAng)
                ' Scaling after the layout scales the radius as well as the glyphs, so txtScale 2
                ' doubles the arc radius.
                ScaleGeometry(nFile, ZeroPt, txtScale, txtScale)
                Select Case tObj.Mirror
                Case 1
                    MirrorGeometryX(nFile)
                Case 2
                    MirrorGeometryY(nFile, 0)
                End Select
                vPt.X = tObj.Location.X : vPt.Y = tObj.Location.Y
                ShiftGeometry(nFile, vPt)
            Else
                Select Case tObj.Alignment
                Case 1, 4, 7
                    mArad = tObj.Radius + tObj.Height
                Case 2, 5, 8
                    mArad = tObj.Radius + (tObj.Height / 2)
                Case 3, 6, 9
                    mArad = tObj.Radius
                End Select
                mCharAngle = 0
                For mNdx = 1 To Len(tObj.Text)
                    Application.DoEvents()
                    If CancelOperation = True Then Exit For
                    mGlyphAngle = mCharAngle + 90
                    ' Only the first glyph is built here; each later glyph is the one built ahead
                    ' of time below, whose charWidth is already current.
                    If mNdx = 1 Then eFile = CharToGeometry(Mid(tObj.Text, mNdx, 1), tObj.Height)
                    mVector.Pt.X = (Math.Cos((mCharAngle) * RadCnvt) * mArad)
                    mVector.Pt.Y = (Math.Sin((mCharAngle) * RadCnvt) * mArad)
                    ' The offset direction mGlyphAngle-180 points back along the baseline, so the
                    ' glyph starts half a width before the radial line.
                    ePoint.X = mVector.Pt.X + (Math.Cos((mGlyphAngle - 180) * RadCnvt) * (charWidth / 2))
                    ePoint.Y = mVector.Pt.Y + (Math.Sin((mGlyphAngle - 180) * RadCnvt) * (charWidth / 2))
                    TranslateChar(eFile, ePoint, mGlyphAngle)
                    CopyGeometry(eFile, nFile)
                    mCharAngle = (GetAngle(ePoint.X, ePoint.Y) / RadCnvt)
                    mCharAngle += (GetInsideAngle(mArad, mArad, (charWidth * offSet)) / RadCnvt)
                    If mNdx > 1 Then lineLen += GetInsideAngle(mArad, mArad, (charWidth * offSet)) / RadCnvt
                    If mNdx < Len(tObj.Text) Then
                        eFile = CharToGeometry(Mid(tObj.Text, (mNdx + 1), 1), tObj.Height)
                        mCharAngle += (GetInsideAngle(mArad, mArad, (charWidth * 0.5)) / RadCnvt)
                    End If
                Next
                Select Case tObj.Alignment
                Case 1, 2, 3
                    lineAng = tObj.Angle
                Case 4, 5, 6
                    ' This text runs counter-clockwise, so the span is subtracted to bring its
                    ' middle or end to Angle.
                    lineAng = tObj.Angle - (lineLen / 2)
                Case 7, 8, 9
                    lineAng = tObj.Angle - lineLen
                End Select
                ePoint.X = 0 : ePoint.Y = 0
                RotateGeometry(nFile, ePoint, lineAng)
                ScaleGeometry(nFile, ZeroPt, txtScale, txtScale)
                Select Case tObj.Mirror
                Case 1
                    MirrorGeometryX(nFile)
                Case 2
                    MirrorGeometryY(nFile, 0)
                End Select
                vPt.X = tObj.Location.X : vPt.Y = tObj.Location.Y
                ShiftGeometry(nFile, vPt)
            End If
        End If
        ' Returning here keeps the normal path from falling into the error handler below.
        Return nFile

bye:
        MsgM = "Error in StringToGeometry " & vbNewLine
        MsgM &= Err.Description
        MsgR = MsgBox(MsgM, MsgBoxStyle.Exclamation)
        Return nFile
    End Function
    ''' <summary>
    ''' Chooses the parser from the stored definition: a definition containing "S" uses
    ''' CharToGeometryV2 (S/L/AC/AW tokens), and any other uses CharToGeometryV1 (plain number
    ''' lists).
    ''' </summary>
    Public Function CharToGeometry(nChar As String, sHeight As Double) As GeometryEntity()
        Dim iFile(0) As GeometryEntity, mChar As String
        If nChar = "" Then Return iFile
        If Len(nChar) = 1 Then mChar = nChar Else mChar = Left(nChar, 1)
        ' Characters outside codes 1–255 are not looked up in CFont, so the test below runs on the
        ' character itself.
        If AscW(mChar) > 0 And AscW(mChar) < 256 Then mChar = CFont(AscW(mChar))
        If InStr(1, mChar, "S") <> 0 Then
            CharToGeometryV2(iFile, nChar, sHeight)
        Else
            CharToGeometryV1(iFile, nChar, sHeight)
        End If
        Return iFile
    End Function
    ''' <summary>
    ''' Parses a definition made of numbers only: cell width first, then polylines, where each
    ''' stroke opens with four values (start and end) and each further pair extends it from the
    ''' previous end.
    ''' </summary>
    Private Sub CharToGeometryV1(ByRef iFile() As GeometryEntity, nChar As String, sHeight As Double)
        Dim mChar As String, eNdx As Integer, sNdx As Integer, eScale As Double, cHeight As Double
        Dim ePenDown As Boolean

        On Error GoTo bye

        ReDim iFile(0) : sNdx = 0
        ' Glyph coordinates are in units where 21 is the full height: sHeight 10.5 gives eScale
        ' 0.5, so a cell width of 16 becomes charWidth 8.
        eScale = sHeight / 21
        ' The 9999 and -9999 starting values let the first endpoint set both limits.
        CharMinY = 9999 : CharMaxY = -9999
        CellWidth = 0 : charWidth = 0
        If nChar = "" Then Exit Sub
        If Len(nChar) = 1 Then mChar = nChar Else mChar = Left(nChar, 1)
        If Asc(mChar) >= 0 And Asc(mChar) < 256 Then
            mChar = CFont(Asc(mChar))
            eNdx = 1
            ePenDown = True
            ' Each GetValue call reads the next number from mChar and moves eNdx past it, which is
            ' what lets this loop end.
            CellWidth = GetValue(mChar, eNdx)
            charWidth = CellWidth * eScale
            CharHeight = cHeight
            Do While eNdx < Len(mChar)
                If ePenDown = True Then
                    ELine.StartPt.X = GetValue(mChar, eNdx) * eScale
                    ELine.StartPt.Y = GetValue(mChar, eNdx) * eScale
                    ELine.EndPt.X = GetValue(mChar, eNdx) * eScale
                    ELine.EndPt.Y = GetValue(mChar, eNdx) * eScale
                    sNdx += 1
                    ReDim Preserve iFile(sNdx)
                    iFile(sNdx).StartPt = ELine.StartPt
                    iFile(sNdx).EndPt = ELine.EndPt
                    If ELine.StartPt.Y < CharMinY Then CharMinY = ELine.StartPt.Y
                    If ELine.StartPt.Y > CharMaxY Then CharMaxY = ELine.StartPt.Y
                    If ELine.EndPt.Y < CharMinY Then CharMinY = ELine.EndPt.Y
                    If ELine.EndPt.Y > CharMaxY Then CharMaxY = ELine.EndPt.Y
                    ePenDown = False
                Else
                    ELine.StartPt = ELine.EndPt
                    ELine.EndPt.X = GetValue(mChar, eNdx) * eScale
                    ELine.EndPt.Y = GetValue(mChar, eNdx) * eScale
                    sNdx += 1
                    ReDim Preserve iFile(sNdx)
                    iFile(sNdx).StartPt = ELine.StartPt
                    iFile(sNdx).EndPt = ELine.EndPt
                    If ELine.StartPt.Y < CharMinY Then CharMinY = ELine.StartPt.Y
                    If ELine.StartPt.Y > CharMaxY Then CharMaxY = ELine.StartPt.Y
                    If ELine.EndPt.Y < CharMinY Then CharMinY = ELine.EndPt.Y
                    If ELine.EndPt.Y > CharMaxY Then CharMaxY = ELine.EndPt.Y
                End If
                ' A ";" at the current position lifts the pen, so the next read starts a new
                ' stroke with four values.
                If Mid(mChar, eNdx, 1) = ";" Then ePenDown = True
            Loop
        End If
        Exit Sub
bye:
        MsgM = "Error in CharToGeometryV1 " & vbNewLine
        MsgM &= Err.Description
        MsgR = MsgBox(MsgM, MsgBoxStyle.Exclamation)
    End Sub
    ''' <summary>
    ''' Parses the token form that GeometryToChar writes: "S x,y" moves the pen, "L x,y" adds a Feed
    ''' line, and "AC"/"AW" add a clockwise/counter-clockwise arc ending at x,y with centre cx,cy.
    ''' </summary>
    Private Sub CharToGeometryV2(ByRef iFile() As GeometryEntity, nChar As String, sHeight As Double)
        Dim mChar As String, eNdx As Integer, sNdx As Integer, eScale As Double, cHeight As Double
        Dim nEnt As GeometryEntity

        On Error GoTo bye

        ReDim iFile(0) : sNdx = 0
        eScale = sHeight / 21
        CharMinY = 9999 : CharMaxY = -9999
        CellWidth = 0 : charWidth = 0
        If nChar = "" Then Exit Sub
        If Len(nChar) = 1 Then mChar = nChar Else mChar = Left(nChar, 1)
        If AscW(mChar) > 0 And AscW(mChar) < 256 Then
            ' Trim removes the space left after the code when a "NCHR_" line was loaded, so the
            ' width is the first value read.
            mChar = Trim(CFont(AscW(mChar)))
            eNdx = 1
            Dim ePenDown As Boolean = True
            CellWidth = GetValue(mChar, eNdx)
            charWidth = CellWidth * eScale
            CharHeight = cHeight
            Do While eNdx < Len(mChar)
                If Mid(mChar, eNdx, 1) = "S" Then
                    nEnt.StartPt.X = GetValue(mChar, eNdx) * eScale
                    nEnt.StartPt.Y = GetValue(mChar, eNdx) * eScale
                    ' A move sets the end point too, since each L or arc token starts from the
                    ' previous EndPt.
                    nEnt.EndPt = nEnt.StartPt
                End If
                If Mid(mChar, eNdx, 1) = "L" Then
                    nEnt.Type = entType.Feed
                    nEnt.StartPt = nEnt.EndPt
                    nEnt.EndPt.X = GetValue(mChar, eNdx) * eScale
                    nEnt.EndPt.Y = GetValue(mChar, eNdx) * eScale
                    sNdx += 1
                    ReDim Preserve iFile(sNdx)
                    iFile(sNdx) = nEnt
                    ' Y limits for both lines and arcs come from the box GetArcBBox writes into
                    ' ELine, so an arc's bulge can count as well as its endpoints.
                    GetArcBBox(nEnt, ELine.StartPt, ELine.EndPt)
                    If ELine.StartPt.Y < CharMinY Then CharMinY = ELine.StartPt.Y
                    If ELine.StartPt.Y > CharMaxY Then CharMaxY = ELine.StartPt.Y
                    If ELine.EndPt.Y < CharMinY Then CharMinY = ELine.EndPt.Y
                    If ELine.EndPt.Y > CharMaxY Then CharMaxY = ELine.EndPt.Y
                End If
                If Mid(mChar, eNdx, 2) = "AC" Or Mid(mChar, eNdx, 2) = "AW" Then
                    If Mid(mChar, eNdx, 2) = "AC" Then nEnt.Type = entType.CWArc Else nEnt.Type = entType.CCWArc
                    nEnt.StartPt = nEnt.EndPt
                    nEnt.EndPt.X = GetValue(mChar, eNdx) * eScale
                    nEnt.EndPt.Y = GetValue(mChar, eNdx) * eScale
                    nEnt.Center.X = GetValue(mChar, eNdx) * eScale
                    nEnt.Center.Y = GetValue(mChar, eNdx) * eScale
                    sNdx += 1
                    ReDim Preserve iFile(sNdx)
                    iFile(sNdx) = nEnt
                    GetArcBBox(nEnt, ELine.StartPt, ELine.EndPt)
                    If ELine.StartPt.Y < CharMinY Then CharMinY = ELine.StartPt.Y
                    If ELine.StartPt.Y > CharMaxY Then CharMaxY = ELine.StartPt.Y
                    If ELine.EndPt.Y < CharMinY Then CharMinY = ELine.EndPt.Y
                    If ELine.EndPt.Y > CharMaxY Then CharMaxY = ELine.EndPt.Y
                End If
                ' The scan advances one character at a time, so token letters are found wherever
                ' GetValue has left eNdx.
                eNdx += 1
            Loop
        End If
        Exit Sub
bye:
        MsgM = "Error in CharToGeometryV2 " & vbNewLine
        MsgM &= Err.Description
        MsgR = MsgBox(MsgM, MsgBoxStyle.Exclamation)
    End Sub
    ''' <summary>
    ''' Moves a glyph to sPoint and then, unless tAngle is 0, rotates it by tAngle about that same
    ''' point, so its origin stays put while it turns.
    ''' </summary>
    Private Sub TranslateChar(ByRef iFile() As GeometryEntity, sPoint As dPoint, tAngle As Double)
        Dim mNdx As Integer, cPt As dPoint

        For mNdx = 1 To UBound(iFile)
            With iFile(mNdx)
                .StartPt.X += sPoint.X : .StartPt.Y += sPoint.Y
                .EndPt.X += sPoint.X : .EndPt.Y += sPoint.Y
                .Center.X += sPoint.X : .Center.Y += sPoint.Y
            End With
        Next
        If tAngle = 0 Then Exit Sub
        cPt.X = sPoint.X : cPt.Y = sPoint.Y
        For mNdx = 1 To UBound(iFile)
            iFile(mNdx).StartPt = RotatePoint(cPt, iFile(mNdx).StartPt, tAngle)
            iFile(mNdx).EndPt = RotatePoint(cPt, iFile(mNdx).EndPt, tAngle)
            iFile(mNdx).Center = RotatePoint(cPt, iFile(mNdx).Center, tAngle)
        Next
    End Sub
    ''' <summary>
    ''' Places a glyph centred on a vector's point: it shifts left by half the width and rotates by
    ''' the vector direction (converted by RadCnvt) less 90 degrees.
    ''' </summary>
    Private Sub TranslateCharVector(ByRef iFile() As GeometryEntity, iVector As dVector, charWidth As Double)
        Dim mNdx As Integer, midWidth As Double = (charWidth / 2), tAngle As Double
        For mNdx = 1 To UBound(iFile)
            With iFile(mNdx)
                .StartPt.X += iVector.Pt.X - midWidth : .StartPt.Y += iVector.Pt.Y
                .EndPt.X += iVector.Pt.X - midWidth : .EndPt.Y += iVector.Pt.Y
                .Center.X += iVector.Pt.X - midWidth : .Center.Y += iVector.Pt.Y
            End With
        Next
        tAngle = (iVector.dDir / RadCnvt) - 90
        For mNdx = 1 To UBound(iFile)
            iFile(mNdx).StartPt = RotatePoint(iVector.Pt, iFile(mNdx).StartPt, tAngle)
            iFile(mNdx).EndPt = RotatePoint(iVector.Pt, iFile(mNdx).EndPt, tAngle)
            iFile(mNdx).Center = RotatePoint(iVector.Pt, iFile(mNdx).Center, tAngle)
        Next
    End Sub
    ''' <summary>
    ''' Rotates the start, end and centre of every entity about rCenter; lines carry a centre too
    ''' and it moves along harmlessly.
    ''' </summary>
    Private Sub RotateGeometry(ByRef iFile() As GeometryEntity, rCenter As dPoint, Rangle As Double)
        Dim mNdx As Integer
        For mNdx = 1 To UBound(iFile)
            With iFile(mNdx)
                .StartPt = RotatePoint(rCenter, .StartPt, Rangle)
                .EndPt = RotatePoint(rCenter, .EndPt, Rangle)
                .Center = RotatePoint(rCenter, .Center, Rangle)
            End With
        Next
    End Sub
    Private Sub ShiftGeometry(ByRef iFile() As GeometryEntity, sShift As dPoint)
        Dim mNdx As Integer
        For mNdx = 1 To UBound(iFile)
            With iFile(mNdx)
                .StartPt.X += sShift.X : .StartPt.Y += sShift.Y
                .EndPt.X += sShift.X : .EndPt.Y += sShift.Y
                .Center.X += sShift.X : .Center.Y += sShift.Y
            End With
        Next
    End Sub
    ''' <summary>
    ''' Reflects about X = 0; arcs (Type above 1) also have their centre reflected and their
    ''' direction swapped, since a reflection reverses the sense of turning.
    ''' </summary>
    Private Sub MirrorGeometryX(ByRef iFile() As GeometryEntity)
        Dim mNdx As Integer
        For mNdx = 1 To UBound(iFile)
            With iFile(mNdx)
                .StartPt.X = -.StartPt.X
                .EndPt.X = -.EndPt.X
                If .Type > 1 Then
                    .Center.X = -.Center.X
                    If .Type = entType.CWArc Then .Type = entType.CCWArc Else .Type = entType.CWArc
                End If
            End With
        Next
    End Sub
    ''' <summary>
    ''' Reflects about the line Y = yMirrorPoint with y' = 2m - y: with m = 5, a point at Y 2 goes
    ''' to 8.
    ''' </summary>
    Private Sub MirrorGeometryY(ByRef iFile() As GeometryEntity, yMirrorPoint As Double)
        Dim mNdx As Integer
        For mNdx = 1 To UBound(iFile)
            With iFile(mNdx)
                .StartPt.Y = (yMirrorPoint * 2) - .StartPt.Y
                .EndPt.Y = (yMirrorPoint * 2) - .EndPt.Y
                If .Type > 1 Then
                    .Center.Y = (yMirrorPoint * 2) - .Center.Y
                    If .Type = entType.CWArc Then .Type = entType.CCWArc Else .Type = entType.CWArc
                End If
            End With
        Next
    End Sub
    ''' <summary>
    ''' Writes geometry as one "NCHR_" font line that LoadCharacters and CharToGeometryV2 can read
    ''' back: a two-digit hex code, the width, then S/L/AC/AW tokens.
    ''' </summary>
    Public Function GeometryToChar(iFile() As GeometryEntity, CharCode As Integer) As String
        Dim mNdx As Integer, nChar As String, lPoint As dPoint, nElement As GeometryEntity

        ' The -99,-99 starting point makes the first entity open with an "S" move, except one that
        ' starts exactly there.
        lPoint.X = -99 : lPoint.Y = -99

        nChar = "NCHR_"
        ' Codes below 16 get a leading zero, so 10 becomes "0A" and the loader's fixed
        ' two-character hex read still works.
        If CharCode < 16 Then
            nChar &= "0" & Hex(CharCode) & " "
        Else
            nChar &= Hex(CharCode) & " "
        End If
        ' The width written is the module's charWidth, the value left by the most recent
        ' CharToGeometry call, not a width measured from iFile.
        nChar &= Format(charWidth, "##0.000")
        If UBound(iFile) = 0 Then
            nChar &= ";"
            Return nChar
        End If
        For mNdx = 1 To UBound(iFile)
            nElement = iFile(mNdx)
            ' An "S" move is written only when an entity does not start where the previous one
            ' ended, so connected strokes share one move.
            If lPoint.X <> nElement.StartPt.X Or lPoint.Y <> nElement.StartPt.Y Then
                nChar &= "; S"
                nChar &= VFormat(nElement.StartPt.X) & ","
                nChar &= VFormat(nElement.StartPt.Y) & " "
            Else
                nChar &= " "
            End If
            If nElement.Type < 2 Then
                nChar &= "L" & VFormat(nElement.EndPt.X) & ","
                nChar &= VFormat(nElement.EndPt.Y)
            Else
                If nElement.Type = entType.CWArc Then nChar &= "AC" Else nChar &= "AW"
                nChar &= VFormat(nElement.EndPt.X) & ","
                nChar &= VFormat(nElement.EndPt.Y) & " "
                nChar &= VFormat(nElement.Center.X) & ","
                nChar &= VFormat(nElement.Center.Y)
            End If
            lPoint = nElement.EndPt
        Next
        Return nChar
    End Function
    ''' <summary>
    ''' Formats with up to four decimals and drops a trailing ".0", so 3 becomes "3" and 2.5 stays
    ''' "2.5".
    ''' </summary>
    Public Function VFormat(anyVal) As String
        Dim newVal As String = RegionalFormat(CDbl(anyVal), "###0.0###")
        If Right(newVal, 2) = ".0" Then newVal = Left(newVal, Len(newVal) - 2)
        Return newVal
    End Function
    ''' <summary>
    ''' Loads glyph definitions from strFontPath, or, when that file does not exist, from the first
    ''' font folder holding a .chr file of the same name, falling back to default.chr under
    ''' AppPath\Fonts.
    ''' </summary>
    Public Sub LoadCharacters(strFontPath As String)
        Dim eNdx As Integer, fcLine As String, sFile As String, FN As String = "", lPath As String = ""
        On Error GoTo bye
        CheckFontFolders()
        If Not System.IO.File.Exists(strFontPath) Then
            FN = GetFName(strFontPath).ToLower
            FN = Replace(FN, ".chr", "")
            For Each sFolder As String In CurCFG.FontFolders
                sFile = sFolder & IO.Path.DirectorySeparatorChar & FN & ".chr"
                If Not System.IO.File.Exists(sFile) Then Continue For
                lPath = sFile
                Exit For
            Next
            If lPath = "" Then lPath = IO.Path.Combine(AppPath, "Fonts", "default.chr")
        Else
            lPath = strFontPath
        End If
        ' CFont is not cleared first, so any code the new file does not define keeps its entry
        ' from the previous font.
        For Each fcLine In System.IO.File.ReadAllLines(lPath)
            If Left(fcLine, 4) = "CHR_" Then
                ' "CHR_" lines carry the hex code in characters 5–6 and the definition from 7 on;
                ' "NCHR_" lines are shifted one place right.
                eNdx = Val("&H" & Mid(fcLine, 5, 2))
                If eNdx >= 0 And eNdx <= 255 Then CFont(eNdx) = Mid(fcLine, 7)
            Else
                If Left(fcLine, 5) = "NCHR_" Then
                    eNdx = Val("&H" & Mid(fcLine, 6, 2))
                    If eNdx >= 0 And eNdx <= 255 Then CFont(eNdx) = Mid(fcLine, 8)
                End If
            End If
        Next
        CharSetName = lPath.ToUpper
        Exit Sub
bye:
        ' On failure all 257 entries are cleared, and CharSetName with them, so the next text
        ' loads its font again instead of taking the cleared glyphs for the last font.
        For eNdx = 0 To 256 : CFont(eNdx) = "" : Next
        CharSetName = ""
    End Sub

    ''' <summary>
    ''' A text item and its generated geometry: Alignment uses the 1–9 grid, Scaling, Spacing and
    ''' vSpacing use 50 as their reference value, and on arcs Location is the arc centre.
    ''' </summary>
    Structure TextObject
        Dim Text As String
        Dim gFile() As GeometryEntity
        Dim Alignment As Integer
        Dim Angle As Double
        Dim CCWArc As Boolean
        Dim FontName As String
        Dim Height As Double
        Dim Layer As Integer
        Dim Location As dPoint
        Dim Mirror As Integer
        Dim OnArc As Boolean
        Dim Radius As Double
        Dim Scaling As Integer
        Dim Selected As Boolean
        Dim Spacing As Integer
        Dim vSpacing As Integer
        ''' <summary>
        ''' Extents are measured from gFile, so they reflect the last conversion and not later edits
        ''' to Text or the other fields.
        ''' </summary>
        Function Extents() As dExtents
            Return GetExtents(gFile)
        End Function
    End Structure

End Module
