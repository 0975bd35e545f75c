' Writes the drawing as a DXF text file, in three parts: a fixed header with a one-entry layer
' table, then an ENTITIES section, then the end-of-file markers. SaveDXFFile walks the objects on
' enabled layers. For each object, GeometryToDXF turns its geometry array into POINT, LINE, CIRCLE
' or ARC records and returns them as text built in a temporary file. The module-level DXFHandle
' counter is shared between the two: SaveDXFFile resets it to 1 and GeometryToDXF uses up one
' value per array slot, so handles stay distinct across the whole file.
Option Strict On
Option Explicit On
Module modDXFExport
    ''' <summary>
    ''' Next entity handle, written in hexadecimal after group code 5, so handle 26 appears as 1A.
    ''' </summary>
    Private DXFHandle As Integer
    Public Sub SaveDXFFile(ByVal fPath As String, Optional ByVal bSelectedOnly As Boolean = False)
        Dim i As Integer
        Dim fNum As Integer
        ' An empty path returns without creating a file.
        If fPath = "" Then Exit Sub
        fNum = FreeFile()
        FileOpen(fNum, fPath, OpenMode.Output)
        ' Must be reset before any GeometryToDXF call, since that function continues counting from
        ' whatever value it finds.
        DXFHandle = 1
        PrintLine(fNum, "0")
        PrintLine(fNum, "SECTION")
        PrintLine(fNum, "2")
        PrintLine(fNum, "TABLES")
        PrintLine(fNum, "0")
        PrintLine(fNum, "TABLE")
        PrintLine(fNum, "2")
        PrintLine(fNum, "LAYER")
        PrintLine(fNum, "70")
        PrintLine(fNum, "0")
        PrintLine(fNum, "0")
        PrintLine(fNum, "LAYER")
        PrintLine(fNum, "2")
        PrintLine(fNum, "LAYER_NAME")
        PrintLine(fNum, "70")
        PrintLine(fNum, "0")
        PrintLine(fNum, "62")
        PrintLine(fNum, "1")
        PrintLine(fNum, "6")
        PrintLine(fNum, "CONTINUOUS")
        PrintLine(fNum, "0")
        PrintLine(fNum, "ENDTAB")
        PrintLine(fNum, "0")
        PrintLine(fNum, "ENDSEC")
        PrintLine(fNum, " 0")
        PrintLine(fNum, "SECTION")
        PrintLine(fNum, " 2")
        PrintLine(fNum, "ENTITIES")
        ' Slot 0 of TObjects is never written. The layer filter and the selection filter both
        ' apply per object, and GeometryToDXF is called without bSelectedOnly, so every entity of
        ' an object that passes is written.
        For i = 1 To UBound(TObjects)
            If DXFLayers(TObjects(i).Layer).Enable Then
                If bSelectedOnly = False Or TObjects(i).Selected Then
                    ' Print rather than PrintLine, because the returned text already ends with the
                    ' newline of its last PrintLine.
                    Print(fNum, GeometryToDXF(TObjects(i).gFile, DXFLayers(TObjects(i).Layer).Name))
                End If
            End If
        Next
        ' The background geometry in gFile goes out under its own layer name after all objects,
        ' whatever the layer enable flags or selection.
        Print(fNum, GeometryToDXF(gFile, "StickFont_Background"))

        '**********************
        '* Write End Of File. *
        '**********************
        PrintLine(fNum, " 0")
        PrintLine(fNum, "ENDSEC")
        PrintLine(fNum, " 0")
        PrintLine(fNum, "EOF")
        PrintLine(fNum, "")
        FileClose(fNum)
    End Sub
    ''' <summary>
    ''' Entities go to a new temp file whose text is returned, and the file is deleted. Any error
    ''' jumps to eH, which returns the text written so far.
    ''' </summary>
    Public Function GeometryToDXF(ByVal iFile() As GeometryEntity, ByVal LayerName As String, Optional ByVal bSelectedOnly As Boolean = False) As String
        On Error GoTo eH
        Dim gObj As GeometryEntity
        Dim i As Integer
        ' At least one digit on each side of the decimal point and up to twelve after it, so a
        ' whole number still carries a trailing .0.
        Dim mFormat As String = "######0.0###########"
        Dim fNum As Integer
        Dim tmp As String
        Dim sa As Double
        Dim ea As Double
        fNum = FreeFile()
        ' GetTempFileName creates the file empty, so the read at the end succeeds even when no
        ' entity is written.
        tmp = System.IO.Path.GetTempFileName
        FileOpen(fNum, tmp, OpenMode.Output)
        '*************
        '* Geometry  *
        '*************
        For i = 1 To UBound(iFile)
            gObj = iFile(i)
            If bSelectedOnly = False Or gObj.Selected Then
                Select Case gObj.Type
                    Case entType.Point
                        PrintLine(fNum, " 0")
                        PrintLine(fNum, "POINT")
                        PrintLine(fNum, " 8")
                        PrintLine(fNum, LayerName)
                        PrintLine(fNum, " 5")
                        PrintLine(fNum, Hex(DXFHandle))
                        PrintLine(fNum, " 10")
                        PrintLine(fNum, RegionalFormat(gObj.StartPt.X, mFormat))
                        PrintLine(fNum, " 20")
                        PrintLine(fNum, RegionalFormat(gObj.StartPt.Y, mFormat))
                        PrintLine(fNum, " 30")
                        ' Z is always written as 0.0, so every entity lies in the XY plane.
                        PrintLine(fNum, "0.0")
                    Case entType.Rapid, entType.Feed
                        PrintLine(fNum, " 0")
                        PrintLine(fNum, "LINE")
                        PrintLine(fNum, " 8")
                        PrintLine(fNum, LayerName)
                        PrintLine(fNum, " 5")
                        PrintLine(fNum, Hex(DXFHandle))
                        PrintLine(fNum, " 10")
                        PrintLine(fNum, RegionalFormat(gObj.StartPt.X, mFormat))
                        PrintLine(fNum, " 20")
                        PrintLine(fNum, RegionalFormat(gObj.StartPt.Y, mFormat))
                        PrintLine(fNum, " 30")
                        PrintLine(fNum, "0.0")
                        PrintLine(fNum, " 11")
                        PrintLine(fNum, RegionalFormat(gObj.EndPt.X, mFormat))
                        PrintLine(fNum, " 21")
                        PrintLine(fNum, RegionalFormat(gObj.EndPt.Y, mFormat))
                        PrintLine(fNum, " 31")
                        PrintLine(fNum, "0.0")
                    Case entType.CWArc, entType.CCWArc
                        ' Start and end must match exactly to count as a full circle, with the
                        ' radius taken as the center-to-start distance; any rounding difference
                        ' between the two points sends the entity to the ARC branch instead.
                        If gObj.StartPt.X = gObj.EndPt.X And gObj.StartPt.Y = gObj.EndPt.Y Then
                            PrintLine(fNum, " 0")
                            PrintLine(fNum, "CIRCLE")
                            PrintLine(fNum, " 8")
                            PrintLine(fNum, LayerName)
                            PrintLine(fNum, " 5")
                            PrintLine(fNum, Hex(DXFHandle))
                            PrintLine(fNum, " 10")
                            PrintLine(fNum, RegionalFormat(gObj.Center.X, mFormat))
                            PrintLine(fNum, " 20")
                            PrintLine(fNum, RegionalFormat(gObj.Center.Y, mFormat))
                            PrintLine(fNum, " 30")
                            PrintLine(fNum, "0.0")
                            PrintLine(fNum, " 40")
                            PrintLine(fNum, RegionalFormat(GetDistance(gObj.Center, gObj.StartPt), mFormat))
                        Else
                            PrintLine(fNum, " 0")
                            PrintLine(fNum, "ARC")
                            PrintLine(fNum, " 8")
                            PrintLine(fNum, LayerName)
                            PrintLine(fNum, " 5")
                            PrintLine(fNum, Hex(DXFHandle))
                            ' Both angles are GetAngle's result divided by RadCnvt, measured from
                            ' the center to each endpoint.
                            sa = GetAngle(gObj.Center, gObj.StartPt) / RadCnvt
                            ea = GetAngle(gObj.Center, gObj.EndPt) / RadCnvt
                            PrintLine(fNum, " 10")
                            PrintLine(fNum, RegionalFormat(gObj.Center.X, mFormat))
                            PrintLine(fNum, " 20")
                            PrintLine(fNum, RegionalFormat(gObj.Center.Y, mFormat))
                            PrintLine(fNum, " 30")
                            PrintLine(fNum, "0.0")
                            PrintLine(fNum, " 40")
                            PrintLine(fNum, RegionalFormat(GetDistance(gObj.Center, gObj.StartPt), mFormat))
                            ' DXF arcs run counterclockwise from group 50 to group 51, so a
                            ' clockwise arc is written with its angles swapped: a clockwise arc
                            ' from 90 to 0 becomes 50 = 0 and 51 = 90, the same quarter traced the
                            ' other way.
                            If gObj.Type = entType.CCWArc Then
                                PrintLine(fNum, " 50")
                                PrintLine(fNum, RegionalFormat(sa, mFormat))
                                PrintLine(fNum, " 51")
                                PrintLine(fNum, RegionalFormat(ea, mFormat))
                            Else
                                PrintLine(fNum, " 50")
                                PrintLine(fNum, RegionalFormat(ea, mFormat))
                                PrintLine(fNum, " 51")
                                PrintLine(fNum, RegionalFormat(sa, mFormat))
                            End If
                        End If
                End Select
            End If
            ' Counted for every slot, including unselected or skipped ones, so handles can jump
            ' but never repeat within one export.
            DXFHandle += 1
        Next

' The normal path also reaches this label, so the file is closed and deleted on both paths.
eH:     FileClose(fNum)
        ' Reading happens only after FileClose, so all buffered output is in the returned text.
        GeometryToDXF = System.IO.File.ReadAllText(tmp)
        System.IO.File.Delete(tmp)
    End Function
End Module
