' Loads and saves a plain-text project made of bracketed sections ([LAYER], [G-CODE SETTINGS],
' [TEXT OBJECT], [DRAWING]) holding "Key = value" lines. ReadStickFontProjectFile starts a
' background worker and waits on the UI thread, polling module fields for progress and completion.
' The worker rebuilds the global layers, text objects, geometry list and post-processor settings,
' then turns each text object into geometry. WriteStickFontProjectFile emits the same section
' names and keys that the reader matches, so the two must be changed together.
Option Strict Off
Option Explicit On

Imports System.IO
Imports System.Threading

Module modStickFont_ProjectReadWrite

    ''' <summary>
    ''' Percentage from 0 to 100, written by the worker thread and read by the UI polling loop.
    ''' </summary>
    Private dProgressVal As Single
    ''' <summary>
    ''' True while the worker runs. The worker clears it on each of its exits (bad signature, normal
    ''' end, error handler), and that is what ends the UI wait loop.
    ''' </summary>
    Private myThreadRunning As Boolean
    ''' <summary>
    ''' Passes the path to the worker, because the thread entry point takes no arguments. It must be
    ''' set before the thread starts.
    ''' </summary>
    Private myFilePath As String

    ''' <summary>
    ''' Returns without doing anything on an empty path or a missing file. Otherwise it blocks the
    ''' caller until the worker finishes or the user cancels, and shows a progress form unless
    ''' QuietConvert is set.
    ''' </summary>
    Public Sub ReadStickFontProjectFile(ByVal fPath As String)

        ' Interval in milliseconds between progress form updates.
        Dim tUpdate As Single = 100
        Dim nTimer As Stopwatch

        If fPath = "" Then Exit Sub
        If File.Exists(fPath) = False Then Exit Sub

        nTimer = New Stopwatch
        nTimer.Start()

        ' The delegate has no parameters, so the path goes through myFilePath, which is assigned
        ' before td.Start.
        Dim td As New Thread(AddressOf ReadProjectFile_Thread)

        myFilePath = fPath

        If Not QuietConvert Then
            frmProgress.Message = "Loading ... %"
            frmProgress.Show()
        End If
        ' Cleared before the worker starts, so a cancel left over from an earlier operation does
        ' not stop this load at its first line.
        CancelOperation = False

        dProgressVal = 0
        ' Set before Start. If it were set after, a worker that finished at once could have its
        ' False overwritten, and the wait loop would never end.
        myThreadRunning = True
        ' A background thread does not keep the process alive if the application closes during a
        ' load.
        td.IsBackground = True

        td.Start()

        ' The UI thread polls the worker's progress every 100 ms. DoEvents keeps the progress form
        ' responsive. Cancelling ends this wait, and the worker stops reading at its next line.
        Do
            If nTimer.ElapsedMilliseconds > tUpdate Then
                If Not QuietConvert Then
                    frmProgress.Value = dProgressVal
                    Application.DoEvents()
                End If
                ' Restarting the stopwatch spaces the next form update another 100 ms out.
                nTimer.Restart()
            End If
        Loop While (myThreadRunning = True) And (CancelOperation = False)

        ' In quiet mode the form was never shown, so it is closed only if it is loaded.
        If FormLoaded(frmProgress) Then frmProgress.Close()

    End Sub

    ''' <summary>
    ''' Runs on the worker thread. It resets the text object array, the layers and the geometry list
    ''' before the signature is checked. It then parses the file line by line, using the most recent
    ''' section header to decide which key set applies.
    ''' </summary>
    Private Sub ReadProjectFile_Thread()

        Dim MyEntity As GeometryEntity

        Dim tmp As String = ""
        Dim tmp2 As String = ""
        Dim i As Integer
        Dim j As Integer
        Dim k As Integer
        Dim tmpname As String = ""
        Dim tmpvalue As String = ""
        Dim tmpblock As String = ""

        ' Settings are collected in gPosT. GetDefaultSettings supplies a value for every key the
        ' file leaves out.
        Dim gPosT As POST_SETTINGS = PosT

        gPosT.GetDefaultSettings()

        ' CurObj starts at 0, so the first [TEXT OBJECT] lands in slot 1 and slot 0 stays unused,
        ' matching the loops from 1 in the writer and the conversion below. CurLay starts at -1,
        ' so the first [LAYER] lands at index 0, matching the writer's loop from 0.
        Dim CurObj As Integer = 0
        Dim CurLay As Integer = -1

        ' Handed to every AddObject call. Its final value sizes gFile after parsing.
        Dim GeometryIndex As Integer = 0
        Dim NumLines As Integer = 1
        Dim linecount As Integer = 0

        ' Any runtime error jumps to the label at the end, which only clears myThreadRunning.
        ' Whatever was read up to the error stays loaded.
        On Error GoTo ReadProjectFile_Error

        ReDim TObjects(0)
        ReDim TObjects(0).gFile(0)

        InitializeLayers()

        ReDim gFile(0)
        GeometryIndex = 0

        ' NumLines divides the progress value. An empty file never reaches that division: the
        ' first loop below finds no lines, tmp stays empty and the signature check rejects it.
        NumLines = File.ReadAllLines(myFilePath).Count

        i = 0

        For Each tmp In File.ReadAllLines(myFilePath)
            i = i + 1
            ' The signature must appear within the first ten lines. Reaching i = 11, or the end of
            ' a shorter file with tmp on a line without it, means it was not found.
            If i > 10 Then Exit For
            If InStr(1, tmp.ToUpper, "STICKFONT") > 0 Then Exit For
        Next

        If i > 10 Or InStr(1, tmp.ToUpper, "STICKFONT") = 0 Then
            If Not QuietConvert Then
                MsgM = "Invalid File Format!" + vbNewLine + vbNewLine
                MsgBox(MsgM, MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation)
            End If
            ' Without this the UI loop would keep waiting, because the worker exits here.
            myThreadRunning = False
            Exit Sub
        End If

        ' This second pass re-reads every line, the signature line included. That line becomes a
        ' header block that matches no case, so it is skipped.
        For Each tmp In File.ReadAllLines(myFilePath)

            ' After a cancel what was read up to here stays loaded.
            If CancelOperation Then Exit For
            linecount = linecount + 1
            dProgressVal = Fix((linecount / NumLines) * 100.0)

            ' Sections and keys are matched on this trimmed upper-case copy, so they are
            ' case-insensitive. Values are taken from the original tmp where case matters.
            tmp2 = tmp.Trim.ToUpper

            If tmp2.Length > 0 Then
                ' tmpblock persists across lines, so each key line is read under the last header
                ' seen. Lines before the first header fall under an empty block and are ignored.
                If tmp2.Substring(0, 1) = "[" Then
                    ' Example: "[TEXT OBJECT]" becomes "TEXT OBJECT". An unrecognised header still
                    ' becomes the current block, so its lines match nothing below and are skipped.
                    tmpblock = Replace(tmp2, "[", "")
                    tmpblock = Replace(tmpblock, "]", "")
                    Select Case tmpblock
                        Case "TEXT OBJECT"
                            CurObj = CurObj + 1
                            ReDim Preserve TObjects(CurObj)
                            ' Each new object starts from the configured default text, so keys
                            ' missing from the file keep default values.
                            TObjects(CurObj) = CurCFG.defText
                        Case "LAYER"
                            CurLay = CurLay + 1
                            ReDim Preserve DXFLayers(CurLay)
                            ' Only the G-code settings of a new layer are seeded from defLayer.
                            ' Name, color and enable come from the keys that follow.
                            DXFLayers(CurLay).GSettings = defLayer
                    End Select
                End If
            End If

            Select Case tmpblock
                Case "TEXT OBJECT"

                    ' Text Object properties:
                    tmpname = ""
                    tmpvalue = ""
                    ' Only the first "=" splits the line, so a value may contain further "="
                    ' characters.
                    For j = 1 To Len(tmp2)
                        If Mid(tmp2, j, 1) = "=" Then
                            ' A line starting with "=" leaves tmpname empty, and the line is
                            ' ignored.
                            If j > 1 Then
                                tmpname = Trim(Left(tmp2, j - 1))
                            End If
                            If Len(tmp2) > j Then
                                ' The value is cut from the original line so its case is kept,
                                ' while the "=" position comes from the trimmed upper-case copy.
                                ' Leading blanks are dropped from both, so the two line up. j + 2
                                ' skips "=" and the one space after it: in "Name = Cut", "=" is at
                                ' 6 and Mid from 8 gives "Cut".
                                tmpvalue = Mid(tmp.TrimStart, j + 2)
                            End If
                            Exit For
                        End If
                    Next j

                    Select Case tmpname
                        Case "TEXT"
                            ' The double quotes the writer puts around the text are removed, then
                            ' the "^M" marker becomes a line break again, mirroring the writer.
                            If Len(tmpvalue) > 1 And Left(tmpvalue, 1) = Chr(34) And Right(tmpvalue, 1) = Chr(34) Then tmpvalue = Mid(tmpvalue, 2, Len(tmpvalue) - 2)
                            TObjects(CurObj).Text = Replace(tmpvalue, "^M", vbNewLine)
                        Case "FONT"
                            TObjects(CurObj).FontName = SearchFont(tmpvalue)
                        Case "HEIGHT"
                            TObjects(CurObj).Height = Val(tmpvalue)
                        Case "LAYER"
                            ' The name is turned into a layer number. The writer emits all [LAYER]
                            ' sections before the text objects, so the named layers are already in
                            ' DXFLayers when this key is read.
                            TObjects(CurObj).Layer = GetLayerNumber(tmpvalue)
                        Case "X LOCATION"
                            TObjects(CurObj).Location.X = Val(tmpvalue)
                        Case "Y LOCATION"
                            TObjects(CurObj).Location.Y = Val(tmpvalue)
                        Case "ANGLE"
                            TObjects(CurObj).Angle = Val(tmpvalue)
                        Case "ON ARC"
                            ' Any non-zero value means True. The writer stores True as CLng(True)
                            ' = -1, and Val("-1") is non-zero.
                            TObjects(CurObj).OnArc = If(Val(tmpvalue) = 0, False, True)
                        Case "ARC CCW"
                            TObjects(CurObj).CCWArc = If(Val(tmpvalue) = 0, False, True)
                        Case "ARC RADIUS"
                            TObjects(CurObj).Radius = Val(tmpvalue)
                        Case "TEXT ALIGNMENT"
                            TObjects(CurObj).Alignment = Val(tmpvalue)
                            ' The module-level tAlign is also set, so after loading it holds the
                            ' alignment of the last text object that had this key.
                            tAlign = Val(tmpvalue)
                        Case "LINE SPACING"
                            TObjects(CurObj).vSpacing = Val(tmpvalue)
                        Case "SPACING"
                            TObjects(CurObj).Spacing = Val(tmpvalue)
                        Case "SCALING"
                            TObjects(CurObj).Scaling = Val(tmpvalue)
                        Case "MIRROR"
                            TObjects(CurObj).Mirror = Val(tmpvalue)
                    End Select

                Case "LAYER"

                    ' Layer properties:
                    tmpname = ""
                    tmpvalue = ""
                    For j = 1 To Len(tmp2)
                        If Mid(tmp2, j, 1) = "=" Then
                            If j > 1 Then
                                tmpname = Trim(Left(tmp2, j - 1))
                            End If
                            If Len(tmp2) > j Then
                                tmpvalue = Mid(tmp.TrimStart, j + 2)
                            End If
                            Exit For
                        End If
                    Next j

                    Select Case tmpname
                        Case "NAME"
                            ' The name comes from the original line, so its case is kept.
                            DXFLayers(CurLay).Name = tmpvalue
                        Case "COLOR"
                            tmpvalue = tmpvalue.ToUpper
                            ' Upper-casing lets "0x" match as well as "&H". The writer always uses
                            ' "&H" with eight hex digits, so saved files take the hex branch.
                            If tmpvalue.Contains("&H") Or tmpvalue.Contains("0X") Then
                                DXFLayers(CurLay).Color = Base16To10(tmpvalue)
                            Else
                                DXFLayers(CurLay).Color = ColorRGBToLong(tmpvalue)
                            End If
                        Case "CUTTING FEED RATE"
                            DXFLayers(CurLay).GSettings.FeedR = Val(tmpvalue)
                        Case "ENABLED"
                            DXFLayers(CurLay).Enable = If(Val(tmpvalue) = 0, False, True)
                        Case "ENABLE Z STEP"
                            DXFLayers(CurLay).GSettings.EnableZStep = If(Val(tmpvalue) = 0, False, True)
                        Case "PLUNGE FEED RATE"
                            DXFLayers(CurLay).GSettings.PlungeR = Val(tmpvalue)
                        Case "Z APPROACH"
                            DXFLayers(CurLay).GSettings.ZApproach = Val(tmpvalue)
                        Case "Z FINAL DEPTH"
                            DXFLayers(CurLay).GSettings.ZDepth = Val(tmpvalue)
                        Case "Z RETRACT"
                            DXFLayers(CurLay).GSettings.ZRetract = Val(tmpvalue)
                        Case "Z STEP AMOUNT"
                            DXFLayers(CurLay).GSettings.ZStep = Val(tmpvalue)
                        Case "Z TOP OF MATERIAL"
                            DXFLayers(CurLay).GSettings.ZTop = Val(tmpvalue)
                    End Select

                Case "G-CODE SETTINGS"

                    tmpname = ""
                    tmpvalue = ""
                    ' Unlike the other sections, this one uses InStr, and the value is trimmed at
                    ' both ends. Substring(0, j - 1) is the text before "=".
                    j = InStr(tmp2, "=")
                    If j > 0 Then
                        tmpname = tmp2.Substring(0, j - 1).Trim
                        If tmp2.Length > j Then
                            tmpvalue = Mid(tmp.TrimStart, j + 2).Trim
                        End If
                    End If

                    Select Case tmpname
                        Case "DECIMALS"
                            gPosT.Decimals = Val(tmpvalue)
                        Case "NC FILE EXTENSION"
                            gPosT.NCFileExtension = tmpvalue
                        Case "THREE AXIS OUTPUT"
                            ' Under Option Strict Off, the raw string is converted to the field's
                            ' type at run time. For a field that is not a string, text that cannot
                            ' be converted raises an error and ends the load through the handler,
                            ' leaving PosT unchanged.
                            gPosT.ThreeAxisOutput = tmpvalue
                        Case "INCREMENTAL OUTPUT"
                            gPosT.IncrementalOutput = tmpvalue
                        Case "ARC CENTER ABSOLUTE"
                            gPosT.CenterAbsolute = tmpvalue
                        Case "ARC CENTER AS R"
                            gPosT.CenterAsR = tmpvalue
                        Case "BLOCK NUMBERING STYLE"
                            gPosT.NumStyle = tmpvalue
                        Case "NUMBER COMMENT BLOCKS"
                            gPosT.NumComments = tmpvalue
                        Case "NUMBER START BLOCK"
                            gPosT.NumFirstBlock = tmpvalue
                        Case "NUMBER BLOCK INCREMENT"
                            gPosT.NumBlockInc = tmpvalue
                        Case "NUMBER MAX DIGITS"
                            gPosT.NumMaxDigits = tmpvalue
                        Case "INSERT SPACES"
                            gPosT.AddSpaces = tmpvalue
                        Case "CUT START CODE"
                            gPosT.CutStartCode = tmpvalue
                        Case "CUT END CODE"
                            gPosT.CutEndCode = tmpvalue
                        Case "G-CODE HEADER"
                            gPosT.GHeader = tmpvalue
                        Case "G-CODE FOOTER"
                            gPosT.GFooter = tmpvalue
                        Case "TOOL CHANGE CODE"
                            gPosT.ToolChangeCode = tmpvalue
                    End Select

                Case "DRAWING"

                    tmpname = ""

                    ' The writer pads entity names (for example "LINE    = "), and the trim here
                    ' removes that padding from the key.
                    For j = 1 To Len(tmp2)
                        If Mid(tmp2, j, 1) = "=" Then
                            If j > 1 Then
                                tmpname = Trim(Left(tmp2, j - 1))
                            End If
                            If Len(tmp2) > j Then
                                tmpvalue = Mid(tmp, j + 2)
                            End If
                            Exit For
                        End If
                    Next j

                    Select Case tmpname
                        Case "LINE"
                            ' k is reset to 1 for each entity and passed to every GetValue call in
                            ' order: start X and Y, end X and Y, then center X and Y for arcs.
                            ' This is the same order the writer prints them.
                            k = 1
                            ' Both Rapid and Feed entities are saved as LINE, so any line comes
                            ' back as Feed.
                            MyEntity.Type = entType.Feed
                            MyEntity.StartPt.X = GetValue(tmp2, k)
                            MyEntity.StartPt.Y = GetValue(tmp2, k)
                            MyEntity.EndPt.X = GetValue(tmp2, k)
                            MyEntity.EndPt.Y = GetValue(tmp2, k)
                            AddObject(gFile, MyEntity, GeometryIndex)
                        Case "ARC_CCW"
                            k = 1
                            MyEntity.Type = entType.CCWArc
                            MyEntity.StartPt.X = GetValue(tmp2, k)
                            MyEntity.StartPt.Y = GetValue(tmp2, k)
                            MyEntity.EndPt.X = GetValue(tmp2, k)
                            MyEntity.EndPt.Y = GetValue(tmp2, k)
                            MyEntity.Center.X = GetValue(tmp2, k)
                            MyEntity.Center.Y = GetValue(tmp2, k)
                            AddObject(gFile, MyEntity, GeometryIndex)
                        Case "ARC_CW"
                            k = 1
                            MyEntity.Type = entType.CWArc
                            MyEntity.StartPt.X = GetValue(tmp2, k)
                            MyEntity.StartPt.Y = GetValue(tmp2, k)
                            MyEntity.EndPt.X = GetValue(tmp2, k)
                            MyEntity.EndPt.Y = GetValue(tmp2, k)
                            MyEntity.Center.X = GetValue(tmp2, k)
                            MyEntity.Center.Y = GetValue(tmp2, k)
                            AddObject(gFile, MyEntity, GeometryIndex)
                    End Select

            End Select

        Next tmp

        ' Shrinks gFile to the entities actually added. This also runs after a cancel, because
        ' cancelling only leaves the loop.
        ReDim Preserve gFile(GeometryIndex)

        ' PosT is replaced only after the whole file has been parsed. Keys missing from the file
        ' keep the defaults from GetDefaultSettings. An error jumps past this line and leaves PosT
        ' as it was, as does a cancel.
        If Not CancelOperation Then PosT = gPosT

        ' Convert Text Objects To Geometry:
        For i = 1 To UBound(TObjects)
            ' Starts at 1 to skip the unused slot 0. It also runs after a cancel, converting the
            ' objects read so far.
            TextObjectToGeometry(TObjects(i))
        Next i

' Normal completion falls through this label too, so success and error share the same flag clear.
ReadProjectFile_Error:

        ' Clearing this is what releases the UI thread's wait loop.
        myThreadRunning = False

        Exit Sub

    End Sub

    ''' <summary>
    ''' Returns True after a complete write. Otherwise the error handler returns the default False.
    ''' With bSelectedOnly, only selected text objects are filtered; all layers, the settings and
    ''' the whole drawing are still written.
    ''' </summary>
    Public Function WriteStickFontProjectFile(ByVal fPath As String, Optional bSelectedOnly As Boolean = False) As Boolean

        On Error GoTo Project_FileSave_Error

        Dim FNum As Integer = FreeFile()

        ' Output mode creates the file or overwrites an existing one.
        FileOpen(FNum, fPath, OpenMode.Output)

        ' The pattern keeps at least one digit on each side of the decimal point and up to five
        ' decimals. For example, 3 becomes "3.0" and 12.5 stays "12.5".
        Dim gFormat As String = "#####0.0####"

        ' The header contains STICKFONT, which the reader requires within the first ten lines.
        PrintLine(FNum, "[STICKFONT PROJECT FILE]")
        PrintLine(FNum, "")

        Dim i As Long

        ' Layers are written before text objects, so the reader can resolve each text object's
        ' layer name.
        For i = 0 To UBound(DXFLayers)
            PrintLine(FNum, "[LAYER]")
            With DXFLayers(i)
                PrintLine(FNum, "Name = " + .Name)
                PrintLine(FNum, "Color = &H" + Base10To16(.Color, 8))
                PrintLine(FNum, "Cutting Feed Rate = " + RegionalFormat(.GSettings.FeedR, vF))
                ' CLng(True) is -1, so enabled flags are saved as -1 or 0. The reader treats any
                ' non-zero value as True.
                PrintLine(FNum, "Enabled = " + CStr(CLng(.Enable)))
                PrintLine(FNum, "Enable Z Step = " + CStr(CLng(.GSettings.EnableZStep)))
                PrintLine(FNum, "Plunge Feed Rate = " + RegionalFormat(.GSettings.PlungeR, vF))
                PrintLine(FNum, "Z Approach = " + RegionalFormat(.GSettings.ZApproach, vF))
                PrintLine(FNum, "Z Final Depth = " + RegionalFormat(.GSettings.ZDepth, vF))
                PrintLine(FNum, "Z Retract = " + RegionalFormat(.GSettings.ZRetract, vF))
                PrintLine(FNum, "Z Step Amount = " + RegionalFormat(.GSettings.ZStep, vF))
                PrintLine(FNum, "Z Top Of Material = " + RegionalFormat(.GSettings.ZTop, vF))
                PrintLine(FNum, "")
            End With
        Next i

        With PosT
            PrintLine(FNum, "[G-CODE SETTINGS]")
            PrintLine(FNum, "Decimals = " + CStr(.Decimals))
            PrintLine(FNum, "NC File Extension = " + .NCFileExtension)
            ' These settings are written as whole numbers, which the reader hands back through
            ' implicit conversion.
            PrintLine(FNum, "Three Axis Output = " + CStr(CLng(.ThreeAxisOutput)))
            PrintLine(FNum, "Incremental Output = " + CStr(CLng(.IncrementalOutput)))
            PrintLine(FNum, "Arc Center Absolute = " + CStr(CLng(.CenterAbsolute)))
            PrintLine(FNum, "Arc Center As R = " + CStr(CLng(.CenterAsR)))
            PrintLine(FNum, "Block Numbering Style = " + CStr(CLng(.NumStyle)))
            PrintLine(FNum, "Number Comment Blocks = " + CStr(CLng(.NumComments)))
            PrintLine(FNum, "Number Start Block = " + CStr(CLng(.NumFirstBlock)))
            PrintLine(FNum, "Number Block Increment = " + CStr(CLng(.NumBlockInc)))
            PrintLine(FNum, "Number Max Digits = " + CStr(CLng(.NumMaxDigits)))
            PrintLine(FNum, "Insert Spaces = " + CStr(CLng(.AddSpaces)))
            PrintLine(FNum, "Cut Start Code = " + .CutStartCode)
            PrintLine(FNum, "Cut End Code = " + .CutEndCode)
            PrintLine(FNum, "G-Code Header = " + .GHeader)
            PrintLine(FNum, "G-Code Footer = " + .GFooter)
            PrintLine(FNum, "Tool Change Code = " + .ToolChangeCode)
            PrintLine(FNum, "")
        End With

        ' Slot 0 is skipped, matching the reader, which fills from slot 1.
        For i = 1 To UBound(TObjects)
            If (bSelectedOnly = False) Or (TObjects(i).Selected = True) Then
                With TObjects(i)
                    PrintLine(FNum, "[TEXT OBJECT]")
                    ' Quotes guard leading and trailing spaces, and "^M" keeps a multi-line text
                    ' on one file line. The reader reverses both.
                    PrintLine(FNum, "Text = " + Chr(34) + Replace(.Text, vbNewLine, "^M") + Chr(34))
                    ' ".chr" is appended when the stored name lacks it. The check ignores case.
                    If Right(.FontName.ToUpper, 4) = ".CHR" Then
                        PrintLine(FNum, "Font = " + GetFName(.FontName))
                    Else
                        PrintLine(FNum, "Font = " + GetFName(.FontName) + ".chr")
                    End If
                    PrintLine(FNum, "Angle = " + RegionalFormat(.Angle, "##0.000"))
                    PrintLine(FNum, "Arc CCW = " + CStr(CLng(.CCWArc)))
                    PrintLine(FNum, "Arc Radius = " + RegionalFormat(.Radius, vF))
                    PrintLine(FNum, "Height = " + RegionalFormat(.Height, vF))
                    ' The layer is saved by name, looked up through the object's layer index. The
                    ' reader maps the name back to a number.
                    PrintLine(FNum, "Layer = " + DXFLayers(.Layer).Name)
                    PrintLine(FNum, "Line Spacing = " + CStr(.vSpacing))
                    PrintLine(FNum, "Mirror = " + CStr(.Mirror))
                    PrintLine(FNum, "On Arc = " + CStr(CLng(.OnArc)))
                    PrintLine(FNum, "Scaling = " + CStr(.Scaling))
                    PrintLine(FNum, "Spacing = " + CStr(.Spacing))
                    PrintLine(FNum, "Text Alignment = " + CStr(.Alignment))
                    PrintLine(FNum, "X Location = " + RegionalFormat(.Location.X, vF))
                    PrintLine(FNum, "Y Location = " + RegionalFormat(.Location.Y, vF))
                    PrintLine(FNum, "")
                End With
            End If
        Next i

        ' UBound of 0 means only the unused slot 0 exists, so no [DRAWING] section is written.
        If UBound(gFile) > 0 Then

            Dim MyEntity As GeometryEntity

            PrintLine(FNum, "")
            PrintLine(FNum, "[DRAWING]")

            For i = 1 To UBound(gFile)

                MyEntity = gFile(i)

                Select Case MyEntity.Type

                    Case entType.Rapid, entType.Feed
                        ' Names are padded so the coordinate columns line up. The reader trims the
                        ' key before matching.
                        Print(FNum, "LINE    = ")
                        Print(FNum, RegionalFormat(MyEntity.StartPt.X, gFormat))
                        Print(FNum, ", " + RegionalFormat(MyEntity.StartPt.Y, gFormat))
                        Print(FNum, ", " + RegionalFormat(MyEntity.EndPt.X, gFormat))
                        Print(FNum, ", " + RegionalFormat(MyEntity.EndPt.Y, gFormat))
                        PrintLine(FNum, "")

                    ' The center follows the end point for arcs, giving six values per line
                    ' against four for LINE.
                    Case entType.CCWArc, entType.CWArc
                        If MyEntity.Type = entType.CWArc Then
                            Print(FNum, "ARC_CW  = ")
                        Else
                            Print(FNum, "ARC_CCW = ")
                        End If
                        Print(FNum, RegionalFormat(MyEntity.StartPt.X, gFormat))
                        Print(FNum, ", " + RegionalFormat(MyEntity.StartPt.Y, gFormat))
                        Print(FNum, ", " + RegionalFormat(MyEntity.EndPt.X, gFormat))
                        Print(FNum, ", " + RegionalFormat(MyEntity.EndPt.Y, gFormat))
                        Print(FNum, ", " + RegionalFormat(MyEntity.Center.X, gFormat))
                        Print(FNum, ", " + RegionalFormat(MyEntity.Center.Y, gFormat))
                        PrintLine(FNum, "")

                End Select

            Next i

        End If

        ' The file is closed before the UI state changes, so an error while closing still skips
        ' those changes.
        FileClose(FNum)

        ' Reached only when every write succeeded. On an error the function returns False and the
        ' edit flag, project name and recent-file list stay unchanged, as after a selection-only save.
        If bSelectedOnly Then Return True
        ' A full save marks the project unmodified, records the path as the project name, and
        ' updates the caption and the recent-file list.
        frmMain.SetEditFlag(False)

        ProjectName = fPath

        frmMain.SetCaption()
        frmMain.AddRecentFile(fPath)

        Return True

' Reached from any failing statement after On Error. No return value is set on this path, so the
' function returns False.
Project_FileSave_Error:
        ' The file is closed on a write error too, so it is not left open and locked.
        FileClose(FNum)

    End Function

End Module
