' Saves and loads a project as a plain-text file of [SECTION] headers, "key = value" lines and
' "*TYPE" markers that each start one drawing entity. Loading parses on a background thread while
' the calling thread polls the module fields dProgressVal, myThreadRunning and CancelOperation
' every 100 ms to drive the progress window; myFilePath must be set before that thread starts. The
' parser builds post settings, a layer list in importLayers and a grown copy of gFile, and hands
' them to PosT and gFile only at the end. Saving runs on the calling thread and writes PosT,
' DXFLayers, an optional background layer, then the entities of the text objects and of gFile; on
' loading, all of these entities go into gFile.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System.Runtime.InteropServices
Imports System.IO.Ports
Imports System.Management
Imports System.IO
Imports System.IO.MemoryStream
Imports System.Text.RegularExpressions
Imports System.Threading
Imports System.Math

Module modSketchNC_ProjectReadWrite
''' <summary>
''' Whole percent from 0 to 100, written by the parsing thread and copied to the progress window by
''' the polling loop.
''' </summary>
Dim dProgressVal As Single
''' <summary>
''' Set True before the parsing thread starts and cleared by that thread as its last step; the
''' polling loop runs until it is False.
''' </summary>
Dim myThreadRunning As Boolean
''' <summary>
''' Carries the path to the parsing thread, because the thread's start routine takes no argument.
''' </summary>
Dim myFilePath As String
''' <summary>
''' Index 0 is an unnamed entry and is the fallback layer, so entities whose layer name is not found
''' get Layer = 0; loaded entities' Layer values index this array.
''' </summary>
Dim importLayers() As modDXFImport.DXFLayerType
Public Sub ReadSketchNCProjectFile(ByVal fPath As String)
    ' An empty path or a missing file returns before the progress window is shown or any state is
    ' touched.
    If fPath = "" Then Exit Sub
    If Not System.IO.File.Exists(fPath) Then Exit Sub
    Dim pTime As Single = 100 '100 msec
    Dim loopTimer As Stopwatch = New Stopwatch()
    loopTimer.Start()
    Dim oThread As New Thread(AddressOf ReadProjectFile_Thread)
    myFilePath = fPath
    frmProgress.Message = "Loading ... %"
    frmProgress.Show()
    dProgressVal = 0
    modMain.CancelOperation = False
    myThreadRunning = True
    oThread.IsBackground = True
    oThread.Start()
    ' DoEvents keeps the progress window responsive, so a cancel there can set CancelOperation;
    ' after a cancel the loop exits at once, and the thread then stops at its next line check
    ' without committing anything.
    Do
        If loopTimer.ElapsedMilliseconds > pTime Then
            frmProgress.Value = dProgressVal
            Application.DoEvents()
            loopTimer.Restart()
        End If
    Loop While myThreadRunning And Not CancelOperation
    frmProgress.Close()
End Sub
Private Sub ReadProjectFile_Thread()
    Dim gE As GeometryEntity
    Dim gTemp As GeometryEntity
    Dim sInp As String
    Dim sInp2 As String
    Dim sSect As String = ""
    Dim sLyr As String = ""
    Dim sKeyword As String
    Dim dVal As Double
    Dim bIsEntityStarted As Boolean
    Dim itemIndex As Integer
    Dim myPostS As POST_SETTINGS = New POST_SETTINGS
    Dim LINE_CNT As Integer
    Dim CURRENT_LINE As Integer = 0
    Dim NewLayer As DXFLayerType
    Dim MaxIndex As Integer
    ' Entities from the file are appended after those already in gFile rather than replacing them.
    ' They are gathered in a copy that takes gFile's place only once the whole file is read, so a
    ' repaint meanwhile draws the old drawing and a cancel leaves it as it was.
    Dim gNew() As GeometryEntity = gFile.Clone()
    ' New entities start one past the current upper bound, e.g. with UBound(gFile) = 10 the first
    ' loaded entity lands at index 11.
    MaxIndex = UBound(gFile)
    ' Settings start from defaults, so any key the file lacks keeps its default value.
    myPostS.GetDefaultSettings()
    NewLayer.Name = ""
    NewLayer.GSettings = defLayer
    ' Reset on every load, so layer indexes assigned to entities refer only to layers defined in
    ' this file.
    ReDim importLayers(0)
    ' The file is read once just to count lines; the division in the progress step is only reached
    ' inside the loop, so an empty file causes no division.
    LINE_CNT = System.IO.File.ReadAllLines(myFilePath).Count
    For Each sInp In System.IO.File.ReadAllLines(myFilePath)
        If CancelOperation Then Exit For
        CURRENT_LINE += 1
        dProgressVal = Fix(CURRENT_LINE / LINE_CNT * 100)
        ' sInp2 is trimmed and upper-cased for matching keys; text values are taken from the
        ' untouched sInp so their case and inner spacing survive.
        sInp2 = sInp.Trim.ToUpper
        If sInp2 = "" Then Continue For
        ' A line starting with "[" switches the section; the closing "]" is optional, and the
        ' header line itself then falls through the section Select without matching any key.
        If Left(sInp2, 1) = "[" Then
            sSect = Mid(sInp2, 2)
            If Right(sSect, 1) = "]" Then
                sSect = Left(sSect, Len(sSect) - 1)
            End If
        End If
        Select Case sSect
            Case "HEADER"
            Case "G-CODE SETTINGS"
                ' Only the first "=" splits key from value; if "=" is the last character the
                ' keyword is cleared so no key matches.
                itemIndex = InStr(1, sInp2, "=", CompareMethod.Binary)
                If itemIndex > 0 Then
                    sKeyword = Trim(Left(sInp2, itemIndex - 1))
                    If itemIndex < Len(sInp2) Then
                        ' Val reads the leading number, so " -1" gives -1; any non-zero value is
                        ' True, matching the writer's CInt(True) = -1.
                        dVal = Val(Trim(Mid(sInp2, itemIndex + 1)))
                    Else
                        sKeyword = ""
                    End If
                    Select Case sKeyword
                        Case "DECIMALS"
                            myPostS.Decimals = dVal
                        Case "THREE AXIS OUTPUT"
                            myPostS.ThreeAxisOutput = Not (dVal = 0)
                        Case "INCREMENTAL OUTPUT"
                            myPostS.IncrementalOutput = Not (dVal = 0)
                        Case "ARC CENTER ABSOLUTE"
                            myPostS.CenterAbsolute = Not (dVal = 0)
                        Case "ARC CENTER AS R"
                            myPostS.CenterAsR = Not (dVal = 0)
                        Case "BLOCK NUMBERING STYLE"
                            myPostS.NumStyle = dVal
                        Case "NUMBER START BLOCK"
                            myPostS.NumFirstBlock = dVal
                        Case "NUMBER BLOCK INCREMENT"
                            myPostS.NumBlockInc = dVal
                        Case "NUMBER MAX DIGITS"
                            myPostS.NumMaxDigits = dVal
                        Case "NUMBER COMMENT BLOCKS"
                            myPostS.NumComments = Not (dVal = 0)
                        Case "INSERT SPACES"
                            myPostS.AddSpaces = Not (dVal = 0)
                        Case "CUT START CODE"
                            ' Code text is taken from after the first "=" of the original line
                            ' with only leading spaces removed, so "Cut Start Code = M3 S1000"
                            ' yields "M3 S1000", and any later "=" inside the code is kept.
                            myPostS.CutStartCode = LTrim(Mid(sInp, InStr(1, sInp, "=", CompareMethod.Binary) + 1))
                        Case "CUT END CODE"
                            myPostS.CutEndCode = LTrim(Mid(sInp, InStr(1, sInp, "=", CompareMethod.Binary) + 1))
                        Case "G-CODE HEADER"
                            myPostS.GHeader = LTrim(Mid(sInp, InStr(1, sInp, "=", CompareMethod.Binary) + 1))
                        Case "G-CODE FOOTER"
                            myPostS.GFooter = LTrim(Mid(sInp, InStr(1, sInp, "=", CompareMethod.Binary) + 1))
                        Case "TOOL CHANGE CODE"
                            myPostS.ToolChangeCode = LTrim(Mid(sInp, InStr(1, sInp, "=", CompareMethod.Binary) + 1))
                    End Select
                End If
            Case "LAYER"
                itemIndex = InStr(1, sInp2, "=", CompareMethod.Binary)
                If itemIndex > 0 Then
                    sKeyword = Trim(Left(sInp2, itemIndex - 1))
                    If itemIndex < Len(sInp2) Then
                        dVal = Val(Trim(Mid(sInp2, itemIndex + 1)))
                    Else
                        sKeyword = ""
                    End If
                    Select Case sKeyword
                        Case "NAME"
                            ' Keys not handled here, such as ENABLED and COLOR, match no case and
                            ' are skipped.
                            NewLayer.Name = Trim(Mid(sInp, InStr(1, sInp, "=", CompareMethod.Binary) + 1))
                        Case "ENABLE Z STEP"
                            NewLayer.GSettings.EnableZStep = Not (dVal = 0)
                        Case "Z RETRACT"
                            NewLayer.GSettings.ZRetract = dVal
                        Case "Z APPROACH"
                            NewLayer.GSettings.ZApproach = dVal
                        Case "Z TOP OF MATERIAL"
                            NewLayer.GSettings.ZTop = dVal
                        Case "Z STEP AMOUNT"
                            NewLayer.GSettings.ZStep = dVal
                        Case "Z FINAL DEPTH"
                            NewLayer.GSettings.ZDepth = dVal
                        Case "PLUNGE FEED RATE"
                            NewLayer.GSettings.PlungeR = dVal
                        Case "CUTTING FEED RATE"
                            NewLayer.GSettings.FeedR = dVal
                            ' CUTTING FEED RATE is the last key the writer emits per layer, so it
                            ' acts as the end of a layer block; layer keys must stay in that order
                            ' or settings after it go to the next layer.
                            If NewLayer.Name <> "" Then 'if enough settings have been retrieved, assume that the layer is complete
                                Dim UB As Integer = UBound(importLayers)
                                ' Names are compared case-insensitively; a repeated name
                                ' overwrites the earlier entry, otherwise the layer is appended.
                                ' After a full pass without a match itemIndex is UB + 1.
                                For itemIndex = 0 To UB
                                    If UCase(importLayers(itemIndex).Name) = UCase(NewLayer.Name) Then Exit For
                                Next itemIndex
                                If itemIndex > UBound(importLayers) Then
                                    ReDim Preserve importLayers(UBound(importLayers) + 1)
                                    importLayers(UBound(importLayers)) = NewLayer
                                Else
                                    importLayers(itemIndex) = NewLayer
                                End If
                                'reinitialize the layer if any more layers are defined:
                                NewLayer.Enable = False
                                NewLayer.Name = ""
                                NewLayer.GSettings = modGeometryToGCode.defLayer
                            End If
                    End Select
                End If
            Case "DRAWING"
                ' A "*" marker ends the current entity: it is stored, then gE is reset from gTemp,
                ' which is never assigned, so no field carries over to the next entity.
                If Left(sInp2, 1) = "*" Then
                    If bIsEntityStarted Then
                        MaxIndex += 1
                        ' Grows by 500 spare slots at a time so the array is not resized for every
                        ' entity, e.g. MaxIndex 11 over UBound 10 gives UBound 511; the spare
                        ' slots are cut off after the loop.
                        If MaxIndex > UBound(gNew) Then ReDim Preserve gNew(MaxIndex + 500)
                        gNew(MaxIndex) = gE
                        bIsEntityStarted = False
                        gE = gTemp
                    End If
                    ' An unrecognised marker leaves bIsEntityStarted False, so the lines that
                    ' follow are not stored on their own.
                    Select Case Mid(sInp2, 2)
                        Case "LINE"
                            gE.Type = modGeometry.entType.Feed
                            bIsEntityStarted = True
                        Case "ARC_CW"
                            gE.Type = modGeometry.entType.CWArc
                            bIsEntityStarted = True
                        Case "ARC_CCW"
                            gE.Type = modGeometry.entType.CCWArc
                            bIsEntityStarted = True
                        Case "POINT"
                            gE.Type = modGeometry.entType.Point
                            bIsEntityStarted = True
                    End Select
                End If
                'parse the geometric data:
                If Left(sInp2, 5) = "LAYER" Then
                    itemIndex = InStr(1, sInp, "=", CompareMethod.Text)
                    If itemIndex > 0 Then
                        ' If "=" ends the line, sLyr keeps the name from the previous LAYER line.
                        If Len(sInp) > itemIndex Then
                            sLyr = Trim(Mid(sInp, itemIndex + 1))
                        End If
                    Else
                        sLyr = ""
                    End If
                    For itemIndex = 0 To UBound(importLayers)
                        If UCase(sLyr) = UCase(importLayers(itemIndex).Name) Then Exit For
                    Next itemIndex
                    ' An unknown or empty layer name falls back to entry 0.
                    If itemIndex <= UBound(importLayers) Then gE.Layer = itemIndex Else gE.Layer = 0
                ElseIf Left(sInp2, 5) = "START" Then
                    itemIndex = InStr(1, sInp2, "=", CompareMethod.Text)
                    If itemIndex > 0 Then
                        ' The writer emits these values as "X, Y"; the two GetValue calls fill X
                        ' and then Y from the text after "=".
                        gE.StartPt.X = GetValue(sInp2, itemIndex)
                        gE.StartPt.Y = GetValue(sInp2, itemIndex)
                    End If
                ElseIf Left(sInp2, 3) = "END" Then
                    itemIndex = InStr(1, sInp2, "=", CompareMethod.Text)
                    If itemIndex > 0 Then
                        gE.EndPt.X = GetValue(sInp2, itemIndex)
                        gE.EndPt.Y = GetValue(sInp2, itemIndex)
                    End If
                ElseIf Left(sInp2, 6) = "CENTER" Then
                    itemIndex = InStr(1, sInp2, "=", CompareMethod.Text)
                    If itemIndex > 0 Then
                        gE.Center.X = GetValue(sInp2, itemIndex)
                        gE.Center.Y = GetValue(sInp2, itemIndex)
                    End If
                End If
        End Select
    Next

    ' This stores the last entity, which has no following marker, and cuts the copy down to the
    ' entities actually read.
    If bIsEntityStarted Then
        MaxIndex += 1
        ReDim Preserve gNew(MaxIndex)
        gNew(MaxIndex) = gE
    Else
        ReDim Preserve gNew(MaxIndex)
    End If

    ' Drawing and settings are replaced as a whole only after the full file is parsed, and not
    ' after a cancel. myThreadRunning is cleared last so the polling loop closes the window only
    ' after PosT is set.
    If CancelOperation Then myThreadRunning = False : Exit Sub
    gFile = gNew
    PosT = myPostS
    myThreadRunning = False
End Sub
Public Sub WriteSketchNCProjectFile(ByVal fPath As String, Optional ByVal bSelectedOnly As Boolean = False)
    Dim fNo As Integer
    Dim i, j As Integer
    Dim gE As GeometryEntity
    ' Format passed to RegionalFormat for every coordinate; it differs from the vF format used for
    ' layer values.
    Dim DisplayFormat As String = "#####0.0##########"
    Dim pTime As Double = 100 '100 msec
    Dim loopTimer As Stopwatch = New Stopwatch()
    loopTimer.Start()
    ' Returns before the progress window is shown or any file is opened.
    If fPath = "" Then Exit Sub
    frmProgress.Message = "Saving project ... %"
    frmProgress.Show()
    fNo = FreeFile()
    ' Output mode creates the file or truncates an existing one.
    FileOpen(fNo, fPath, OpenMode.Output)
    'write data
    PrintLine(fNo, "[HEADER]")
    PrintLine(fNo, "SketchNC Project File")
    PrintLine(fNo, "")

    With PosT
        PrintLine(fNo, "[G-CODE SETTINGS]")
        PrintLine(fNo, " Decimals = " & .Decimals)
        ' Booleans are written as CInt, True as -1 and False as 0; the reader treats any non-zero
        ' value as True.
        PrintLine(fNo, " Three Axis Output = " & CInt(.ThreeAxisOutput))
        PrintLine(fNo, " Incremental Output = " & CInt(.IncrementalOutput))
        PrintLine(fNo, " Arc Center Absolute = " & CInt(.CenterAbsolute))
        PrintLine(fNo, " Arc Center As R = " & CInt(.CenterAsR))
        PrintLine(fNo, " Block Numbering Style = " & .NumStyle)
        PrintLine(fNo, " Number Comment Blocks = " & CInt(.NumComments))
        PrintLine(fNo, " Number Start Block = " & .NumFirstBlock)
        PrintLine(fNo, " Number Block Increment = " & .NumBlockInc)
        PrintLine(fNo, " Number Max Digits = " & .NumMaxDigits)
        PrintLine(fNo, " Insert Spaces = " & CInt(.AddSpaces))
        ' Code text is written after " = " as is; the reader takes everything after the first "="
        ' with leading spaces removed.
        PrintLine(fNo, " Cut Start Code = " & .CutStartCode)
        PrintLine(fNo, " Cut End Code = " & .CutEndCode)
        PrintLine(fNo, " G-Code Header = " & .GHeader)
        PrintLine(fNo, " G-Code Footer = " & .GFooter)
        PrintLine(fNo, " Tool Change Code = " & .ToolChangeCode)
        PrintLine(fNo, "")
    End With

    ' Name must stay the first key and Cutting Feed Rate the last in each layer block, because the
    ' reader commits a layer when it meets Cutting Feed Rate with a name already set.
    For i = 0 To UBound(modDXFImport.DXFLayers)
        PrintLine(fNo, "[LAYER]")
        With modDXFImport.DXFLayers(i)
            PrintLine(fNo, " Name = " & .Name)
            PrintLine(fNo, " Enabled = " & CInt(.Enable))
            PrintLine(fNo, " Color = &H" & Base10To16(modDXFImport.DXFLayers(i).Color, 8))
            PrintLine(fNo, " Enable Z Step = " & CInt(.GSettings.EnableZStep))
            PrintLine(fNo, " Z Retract = " & RegionalFormat(.GSettings.ZRetract, vF))
            PrintLine(fNo, " Z Approach = " & RegionalFormat(.GSettings.ZApproach, vF))
            PrintLine(fNo, " Z Top Of Material = " & RegionalFormat(.GSettings.ZTop, vF))
            PrintLine(fNo, " Z Step Amount = " & RegionalFormat(.GSettings.ZStep, vF))
            PrintLine(fNo, " Z Final Depth = " & RegionalFormat(.GSettings.ZDepth, vF))
            PrintLine(fNo, " Plunge Feed Rate = " & RegionalFormat(.GSettings.PlungeR, vF))
            PrintLine(fNo, " Cutting Feed Rate = " & RegionalFormat(.GSettings.FeedR, vF))
            PrintLine(fNo, "")
        End With
    Next i
    'fonts data as background layer
    If UBound(modMain.gFile) > 0 Then
        PrintLine(fNo, "[LAYER]")
        PrintLine(fNo, " Name = StickFont_Background")
        PrintLine(fNo, " Enabled = -1")
        PrintLine(fNo, " Color = &H" & Base10To16(PREFS.clDXF, 8))
        PrintLine(fNo, " Enable Z Step = 0")
        PrintLine(fNo, " Z Retract = " & RegionalFormat(defLayer.ZRetract, vF))
        PrintLine(fNo, " Z Approach = " & RegionalFormat(defLayer.ZApproach, vF))
        PrintLine(fNo, " Z Top Of Material = " & RegionalFormat(defLayer.ZTop, vF))
        PrintLine(fNo, " Z Step Amount = " & RegionalFormat(defLayer.ZStep, vF))
        PrintLine(fNo, " Z Final Depth = " & RegionalFormat(defLayer.ZDepth, vF))
        PrintLine(fNo, " Plunge Feed Rate = " & RegionalFormat(defLayer.PlungeR, vF))
        PrintLine(fNo, " Cutting Feed Rate = " & RegionalFormat(defLayer.FeedR, vF))
        PrintLine(fNo, "")
    End If

    'write the drawing data:
    PrintLine(fNo, "[DRAWING]")

    'output text objects
    For i = 1 To UBound(modStickFont.TObjects)
        For j = 1 To UBound(modStickFont.TObjects(i).gFile)
            If loopTimer.ElapsedMilliseconds > pTime Then
                ' Progress follows the object index, e.g. object 3 of 12 gives Fix(25.0) = 25.
                frmProgress.Value = Fix(i / UBound(modStickFont.TObjects) * 100)
                loopTimer.Restart()
            End If
            gE = modStickFont.TObjects(i).gFile(j)
            ' The selection filter is tested per entity, so an unselected object still has its
            ' entity loop run but writes nothing.
            If bSelectedOnly And modStickFont.TObjects(i).Selected = False Then Continue For
            Select Case gE.Type
                ' Feed and Rapid are both written as *LINE, so both load back as Feed.
                Case entType.Feed, entType.Rapid
                    PrintLine(fNo, "*LINE")
                    PrintLine(fNo, "LAYER = " & modDXFImport.DXFLayers(modStickFont.TObjects(i).Layer).Name)
                    PrintLine(fNo, "GROUP = " & i)
                    PrintLine(fNo, "COLOR = -257")
                    PrintLine(fNo, "START = " & RegionalFormat(gE.StartPt.X, DisplayFormat) & ", " & RegionalFormat(gE.StartPt.Y, DisplayFormat))
                    PrintLine(fNo, "END = " & RegionalFormat(gE.EndPt.X, DisplayFormat) & ", " & RegionalFormat(gE.EndPt.Y, DisplayFormat))
                    PrintLine(fNo, "")
                Case entType.CWArc, entType.CCWArc
                    If gE.Type = entType.CWArc Then
                        PrintLine(fNo, "*ARC_CW")
                    Else
                        PrintLine(fNo, "*ARC_CCW")
                    End If
                    PrintLine(fNo, "LAYER = " & modDXFImport.DXFLayers(modStickFont.TObjects(i).Layer).Name)
                    PrintLine(fNo, "GROUP = " & i)
                    PrintLine(fNo, "COLOR = -257")   'use the modale color
                    PrintLine(fNo, "START = " & RegionalFormat(gE.StartPt.X, DisplayFormat) & ", " & RegionalFormat(gE.StartPt.Y, DisplayFormat))
                    PrintLine(fNo, "END = " & RegionalFormat(gE.EndPt.X, DisplayFormat) & ", " & RegionalFormat(gE.EndPt.Y, DisplayFormat))
                    PrintLine(fNo, "CENTER = " & RegionalFormat(gE.Center.X, DisplayFormat) & ", " & RegionalFormat(gE.Center.Y, DisplayFormat))
                    PrintLine(fNo, "")
                ' Points carry only a start point.
                Case entType.Point
                    PrintLine(fNo, "*POINT")
                    PrintLine(fNo, "LAYER = " & modDXFImport.DXFLayers(modStickFont.TObjects(i).Layer).Name)
                    PrintLine(fNo, "GROUP = " & i)
                    PrintLine(fNo, "COLOR = -257")
                    PrintLine(fNo, "START = " & RegionalFormat(gE.StartPt.X, DisplayFormat) & ", " & RegionalFormat(gE.StartPt.Y, DisplayFormat))
                    PrintLine(fNo, "")
            End Select
        Next j
    Next i
    'output background objects
    For j = 1 To UBound(modMain.gFile)
        If loopTimer.ElapsedMilliseconds > pTime Then
            frmProgress.Value = Fix(j / UBound(modMain.gFile) * 100)
            loopTimer.Restart()
        End If
        gE = modMain.gFile(j)
        Select Case gE.Type
            Case entType.Feed, entType.Rapid
                PrintLine(fNo, "*LINE")
                PrintLine(fNo, "LAYER = StickFont_Background")
                ' Here i holds its value after the text-object loop ended, one past
                ' UBound(TObjects), so every background entity gets that same group number.
                PrintLine(fNo, "GROUP = " & i)
                PrintLine(fNo, "COLOR = -257")
                PrintLine(fNo, "START = " & RegionalFormat(gE.StartPt.X, DisplayFormat) & ", " & RegionalFormat(gE.StartPt.Y, DisplayFormat))
                PrintLine(fNo, "END = " & RegionalFormat(gE.EndPt.X, DisplayFormat) & ", " & RegionalFormat(gE.EndPt.Y, DisplayFormat))
                PrintLine(fNo, "")
            Case entType.CWArc, entType.CCWArc
                If gE.Type = entType.CWArc Then
                    PrintLine(fNo, "*ARC_CW")
                Else
                    PrintLine(fNo, "*ARC_CCW")
                End If
                PrintLine(fNo, "LAYER = StickFont_Background")
                PrintLine(fNo, "GROUP = " & i)
                PrintLine(fNo, "COLOR = -257")   'use the modale color
                PrintLine(fNo, "START = " & RegionalFormat(gE.StartPt.X, DisplayFormat) & ", " & RegionalFormat(gE.StartPt.Y, DisplayFormat))
                PrintLine(fNo, "END = " & RegionalFormat(gE.EndPt.X, DisplayFormat) & ", " & RegionalFormat(gE.EndPt.Y, DisplayFormat))
                PrintLine(fNo, "CENTER = " & RegionalFormat(gE.Center.X, DisplayFormat) & ", " & RegionalFormat(gE.Center.Y, DisplayFormat))
                PrintLine(fNo, "")
            Case entType.Point
                PrintLine(fNo, "*POINT")
                PrintLine(fNo, "LAYER = StickFont_Background")
                PrintLine(fNo, "GROUP = " & i)
                PrintLine(fNo, "COLOR = -257")
                PrintLine(fNo, "START = " & RegionalFormat(gE.StartPt.X, DisplayFormat) & ", " & RegionalFormat(gE.StartPt.Y, DisplayFormat))
                PrintLine(fNo, "")
        End Select
    Next j
    ' The file is closed before the progress window, once both entity loops have finished.
    FileClose(fNo)
    frmProgress.Close()
End Sub
End Module
