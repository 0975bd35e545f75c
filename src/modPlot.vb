Imports System.Drawing.Drawing2D

Module modPlot
    Public VP As dViewport                                                          'global ViewPort structure
    Public PlotTriggered As Boolean                                                 'flag to indicate a long plot operation is underway
    Public RoughDraw As Boolean = False                                             'flag to indicate low resolution drawing for speed
    ''' <summary>
    ''' Set by DrawViewport, PrintViewport and ResetViewport; while it is set, calls to them return
    ''' at once.
    ''' </summary>
    Public Plotting As Boolean                                                      'used by plot driver to queue users if needed
    Public pColor As Long                                                           'general Longcolor for drawing things
    Public SelActive As Boolean                                                     'flag indicates mouse point selection active
    Public selStart As Boolean                                                      'flag indicates start of mouse point selection
    Public selCorner As sPoint                                                      'global point used for object selection window
    Public ViewBMP As Bitmap                                                        'global Bitmap for displaying plot items
    Public PrintBMP As Bitmap                                                       'global Bitmap used for printing/clipboard actions
    Public savedBMP As Bitmap
    Public tmpBMP As Bitmap
    Public savedGFX As Graphics
    Public savedVP As dViewport
    Public MousePos As dPoint
    Public LastMX As Single
    Public LastMY As Single                                                         'globals for Viewport panning
    Public PanActive As Boolean
    Public PanStart As dPoint
    Public PanCorner As dPoint
    Public StartZoom As Boolean
    Public ZoomActive As Boolean                                                    'globals for Viewport zoom windowing
    Public ZoomCorner As sPoint
    Public ZoomWidth As Single
    Public ZoomHeight As Single
    Public Dragging As Boolean                                                      'flag that indicates mouse drag in process
    Public DragStart As dPoint
    Public DragObject As Long                                                       'index of selected TextObject being dragged
    Public DragObjectStart As dPoint                                                'original TextObject location at start of a drag
    Public DragShift As dPoint                                                      'distance object is being moved
    ''' <summary>
    ''' DrawViewport clears this when it shows a partial drawing, and again at every exit.
    ''' </summary>
    Public MouseDragging As Boolean                                                 'indicates mouse is in motion


    ''' <summary>
    ''' Each array keeps only element 0, which the drawing loops skip because they start at 1.
    ''' ZoomWindowExtents must run last: with TObjects at upper bound 0, it resets and redraws the
    ''' default view.
    ''' </summary>
    Public Sub ClearDrawing(ByRef VP As dViewport, ByRef Pic1 As PictureBox)        'reset all drawing variables to empty
        ReDim TObjects(0)                                                           'start new drawing
        ReDim TObjects(0).gFile(0)                                                  'start a new text object here
        ReDim gFile(0)                                                              'reset geometry structure
        InitializeLayers()                                                          'reset layer structure
        ReDim DXFBlocks(0)                                                          'reset DXF Blocks structure
        ReDim DXFBlocks(0).BFile(0)
        WorkZeroPt = ZeroPt                                                         'reset output zero (x, y) reference point
        ZoomWindowExtents(VP, Pic1)                                                 'reset VP.VP and VP.Scale values
    End Sub

    ''' <summary>
    ''' Returns without change while Plotting is set. Otherwise it replaces ViewBMP with a blank
    ''' bitmap the size of Pic1 and sets a view centred on the origin whose shorter side spans 20
    ''' units. Example: 800 x 600 gives Left -13.33, Width 26.67, Top -10, Height 20 and Scale 30
    ''' pixels per unit.
    ''' </summary>
    Public Sub ResetViewport(ByRef VP As dViewport, ByRef Pic1 As PictureBox)

        If Plotting = True Then Exit Sub                                            'wait until this routine is reentrant safe before leaving
        ViewBMP = New Bitmap(Pic1.Width, Pic1.Height)                               'clear display Bitmap
        Dim gDraw As Graphics = Graphics.FromImage(ViewBMP)                         'In memory Bitmap for drawing
        Plotting = True                                                             'flag plotting active to prevent multiple calls here
        If PREFS.EnableViewSmoothing Then
            gDraw.SmoothingMode = SmoothingMode.AntiAlias                           'use smoothing if ON
        Else
            gDraw.SmoothingMode = SmoothingMode.None
        End If
        gDraw.Clear(LongToColor(PREFS.clBackColor))                                 'clear with background color
        gDraw.Dispose()

        If Pic1.Width >= Pic1.Height Then                                           'calculate new viewport
            Dim rr As Double = CDbl(Pic1.Width) / CDbl(Pic1.Height)
            VP.Top = -10
            VP.Height = 20
            VP.Left = -10 * rr
            VP.Width = 20 * rr
            VP.Right = VP.Left + VP.Width
            VP.Bottom = VP.Top + VP.Height
            VP.Scale = CDbl(Pic1.Height) / 20
            VP.PixelScale = 20 / CDbl(Pic1.Height)
        Else
            Dim rr As Double = CDbl(Pic1.Height) / CDbl(Pic1.Width)
            VP.Left = -10
            VP.Width = 20
            VP.Top = -10 * rr
            VP.Height = 20 * rr
            VP.Right = VP.Left + VP.Width
            VP.Bottom = VP.Top + VP.Height
            VP.Scale = CDbl(Pic1.Width) / 20
            VP.PixelScale = 20 / CDbl(Pic1.Width)
        End If
        ' With both corners at ZeroPt, the axis lines in DrawViewport span 100 units either side
        ' of it.
        gExtents.mP = ZeroPt                                                        'reset geometry extents around zero point
        gExtents.pP = ZeroPt

        VP.CP.X = 0
        VP.CP.Y = 0                                                                 'clear Viewport CP
        VP.pxWidth = Pic1.Width                                                     'set updated pixel values
        VP.pxHeight = Pic1.Height
        VP.VP.X = CDbl(Pic1.Width) / 2                                              'reset viewport center to the new pic size
        VP.VP.Y = CDbl(Pic1.Height) / 2
        Pic1.Image = ViewBMP                                                        'new Image for Pic1
        Pic1.Refresh()                                                              'update Pic1
        Plotting = False                                                            'clear plotting flag so other calls can run
    End Sub


    ''' <summary>
    ''' Returns an unscaled copy of img at the same size, or a blank 100 x 100 bitmap when img is
    ''' Nothing.
    ''' </summary>
    Public Function CloneImage(ByVal img As System.Drawing.Image) As System.Drawing.Image
        Dim bmp As New Bitmap(100, 100)
        If IsNothing(img) = False Then
            bmp = New Bitmap(img.Width, img.Height)
            Dim g As Graphics = Graphics.FromImage(bmp)
            g.DrawImageUnscaled(img, 0, 0)
        End If
        Return bmp
    End Function

    Public Sub DrawViewport(VP As dViewport, ByRef Pic1 As PictureBox, Optional g As Graphics = Nothing)
        ' A call made while Plotting is set, before startup completes or while the application
        ' closes returns without drawing. The request is dropped, not queued. Both exit paths
        ' below must clear Plotting, or every later call would return here.
        If Plotting = True Or StartupCompl = False Or AppClosing = True Then Exit Sub   'wait until this routine is reentrant safe before leaving
        Plotting = True                                                             'flag plotting active to prevent multiple calls here
        ' A supplied Graphics receives the drawing, but Pic1 is still given ViewBMP at the end.
        ' Only a Graphics made here is disposed at the end, with the pen.
        Dim gOwn As Boolean = IsNothing(g)
        If IsNothing(g) = True Then g = Graphics.FromImage(ViewBMP)                 'use in memory Bitmap unless printing
        Dim pPen As New Pen(Color.Black, 1)                                         'set General pen thickness
        If PREFS.EnableViewSmoothing Then
            g.SmoothingMode = SmoothingMode.AntiAlias                               'use smoothing if ON
        Else
            g.SmoothingMode = SmoothingMode.None
        End If

        Dim i, j As Integer
        Dim lx1, ly1 As Single                                                      'screen coord values
        Dim pObj As GeometryEntity
        Dim tObj As TextObject
        Dim gX1, gY1 As Single
        Dim gX2, gY2 As Single                                                      'graphic pixel values
        Dim GridX, GridY As Single
        Dim Xmin, Xmax As Single
        Dim Ymin, Ymax As Single
        Dim j1, i1 As Single
        Dim RoughTimer As New Stopwatch                                             'watch timer
        PlotTriggered = True                                                        'assume drawing takes a while (default value)

        ' Any runtime error in the drawing jumps to ExitDraw. That path shows whatever was drawn
        ' so far and clears the same flags as a normal finish.
        On Error GoTo ExitDraw                                                      'jump out of loop if there is an error

        ' The loop normally runs once. If a pass takes more than 200 ms while MouseDragging is
        ' set, the partial bitmap is shown, MouseDragging is cleared and the whole drawing
        ' restarts from the background clear. The restarted pass does not restart again unless
        ' MouseDragging is set anew, so it ends at Exit Do.
        Do
            RoughTimer.Start()                                                      'start the timer
            Dim ThresholdMilliseconds As Single = 200                               'when viewing change display resolution beyond this

            g.Clear(LongToColor(PREFS.clBackColor))                                 'clear with background color

            If CurCFG.GridON = True Then                                            'show gridlines
                pPen.Color = LongToColor(PREFS.clGrid)                              'use Longcolor for grid lines
                pPen.Width = 2
                ' A negative or zero spacing is corrected in PREFS itself, not just for this draw.
                PREFS.GridX = Math.Abs(PREFS.GridX)                                 'dbl neg value possible in registry
                If PREFS.GridX = 0 Then PREFS.GridX = 1
                GridX = CSng(PREFS.GridX)
                PREFS.GridY = Math.Abs(PREFS.GridY)
                If PREFS.GridY = 0 Then PREFS.GridY = 1
                GridY = CSng(PREFS.GridY)

                ' Doubles the spacing until dots are at least 20 pixels apart. Example: GridX =
                ' 0.1 at Scale 30 gives 3, 6, 12, then 24 pixels, so the drawn spacing is 0.8. The
                ' zero check above keeps this loop from spinning on 0 * 2.
                Do Until GridX * VP.Scale >= 20                                     'increase GridX if too close together
                    GridX = GridX * 2
                Loop
                Do Until GridY * VP.Scale >= 20
                    GridY = GridY * 2                                               'increase GridY if too close together
                Loop
                If GridX <= 0 Or GridY <= 0 Then
                    GoTo PlotGridDone
                End If
                ' Starts one grid step below the left edge, on a multiple of GridX. Example: Left
                ' = -13.3 and GridX = 0.8 give Fix(-16.625) = -16, so Xmin = -12.8 - 0.8 = -13.6.
                Xmin = Fix(VP.Left / GridX) * GridX - GridX                         'get coordinate of viewing area first X gridline below left edge
                ' The upper bound is the truncated right edge plus one unit, not a grid multiple.
                ' Dots are placed at Xmin plus whole GridX steps.
                Xmax = Fix(VP.Left + VP.Width) + 1                                  'get coordinate of viewing area last X gridline above right edge
                Ymin = Fix(VP.Top / GridY) * GridY - GridY                          'get coordinate of viewing area first Y gridline below top edge
                Ymax = Fix(VP.Top + VP.Height) + 1                                  'get coordinate of viewing area last Y gridline above bottom edge
                For i1 = Xmin To Xmax Step GridX                                    'draw gridlines
                    For j1 = Ymin To Ymax Step GridY
                        GrTranslate(VP, i1, j1, lx1, ly1)
                        ' Each grid point is a 1-pixel diagonal stroke drawn with the width-2 pen,
                        ' which gives a small dot.
                        g.DrawLine(pPen, lx1, ly1, lx1 + 1, ly1 + 1)
                    Next j1
                Next i1
            End If
PlotGridDone:
            pPen.Width = 1                                                          'set General pen thickness

            pPen.DashStyle = System.Drawing.Drawing2D.DashStyle.Custom
            pPen.DashPattern = New Single() {4, 4, 4, 4}
            pPen.Color = LongToColor(PREFS.clZeroColor)                             'draw X = 0, Y = 0
            ' The axis lines reach 100 geometry units beyond the geometry extents on each side.
            GrTranslate(VP, gExtents.mP.X - 100, 0.0, gX1, gY1, gExtents.pP.X + 100, 0.0, gX2, gY2)
            g.DrawLine(pPen, gX1, gY1, gX2, gY2)
            GrTranslate(VP, 0.0, gExtents.pP.Y + 100, gX1, gY1, 0.0, gExtents.mP.Y - 100, gX2, gY2)
            g.DrawLine(pPen, gX1, gY1, gX2, gY2)
            pPen.DashStyle = System.Drawing.Drawing2D.DashStyle.Dot
            ' A work-zero line is drawn only when its coordinate is nonzero, because a zero value
            ' would lie on the dashed axis already drawn.
            If WorkZeroPt.Y <> 0.0 Then                                             'draw zero output reference point
                GrTranslate(VP, WorkZeroPt.X - 100, WorkZeroPt.Y, gX1, gY1, WorkZeroPt.X + 100, WorkZeroPt.Y, gX2, gY2)
                g.DrawLine(pPen, gX1, gY1, gX2, gY2)
            End If
            If WorkZeroPt.X <> 0.0 Then                                             'draw zero output reference point
                GrTranslate(VP, WorkZeroPt.X, WorkZeroPt.Y - 100, gX1, gY1, WorkZeroPt.X, WorkZeroPt.Y + 100, gX2, gY2)
                g.DrawLine(pPen, gX1, gY1, gX2, gY2)
            End If
            ' The pen is shared, so its dash style must return to Solid before any geometry is
            ' drawn with it.
            pPen.DashStyle = System.Drawing.Drawing2D.DashStyle.Solid

            pPen.Color = LongToColor(PREFS.clDXF)                                   'draw DXF/DWG geometry file
            pPen.Width = 1
            For i = 1 To UBound(gFile)                                              'for each geometry element
                pObj = gFile(i)                                                     'get selected element for plotting
                If pObj.Type = entType.Point Then                                   'test point first to avoid geometry errors
                    GrDrawPoint(VP, g, pObj, pPen)
                Else
                    ' Relies on every straight entity type having a lower entType value than
                    ' CWArc. Any type at or above CWArc goes to the arc routine.
                    If pObj.Type < entType.CWArc Then                               'line segment
                        GrTranslate(VP, pObj.StartPt, lx1, ly1, pObj.EndPt, gX2, gY2)
                        g.DrawLine(pPen, lx1, ly1, gX2, gY2)
                    Else
                        GrDrawArc(VP, g, pObj, pPen)
                        If pObj.Selected = True And CurCFG.ViewArcCenters = True Then DrawArcCenter(VP, g, pObj, pPen) 'special handling for arcs
                    End If
                End If
            Next i

            '!!!!!!! Find any TextObjects in the current window
            For j = 1 To UBound(TObjects)                                           'for each text object
                tObj = TObjects(j)                                                  'get object for plotting
                ' Only text objects are filtered by layer; the gFile geometry above is drawn
                ' whatever its layer. Index 0 of TObjects is never drawn.
                If DXFLayers(tObj.Layer).Enable = True Then
                    If tObj.Selected = True Then                                    'if selected then use thicker pen and different color
                        pPen.Color = LongToColor(PREFS.clCrossHair)                 'color for marker
                        pPen.Width = 2
                        ' The marker is a 20-pixel cross at Location, plus DragShift while
                        ' dragging. The pen is then left at width 2 in clSelected for the object's
                        ' geometry.
                        If Dragging = True Then
                            GrTranslate(VP, ToPoint(tObj.Location.X + DragShift.X, tObj.Location.Y + DragShift.Y), lx1, ly1)
                        Else
                            GrTranslate(VP, tObj.Location, lx1, ly1)
                        End If
                        g.DrawLine(pPen, lx1 - 10, ly1, lx1 + 10, ly1)
                        g.DrawLine(pPen, lx1, ly1 - 10, lx1, ly1 + 10)
                        pPen.Color = LongToColor(PREFS.clSelected)                  'color for selected text object
                    Else
                        pPen.Color = LongToColor(DXFLayers(tObj.Layer).Color)       'set layer color for drawing
                        pPen.Width = 1
                    End If
                    For i = 1 To UBound(tObj.gFile)                                 'for each geometry element in the object
                        pObj = tObj.gFile(i)                                        'get selected element for plotting
                        ' The shift is added to each entity of the selected object as it is drawn,
                        ' using the same DragShift as the location marker above.
                        If Dragging = True And tObj.Selected = True Then            '-----------drag active on this object
                            pObj.StartPt.X += DragShift.X
                            pObj.StartPt.Y += DragShift.Y
                            pObj.EndPt.X += DragShift.X
                            pObj.EndPt.Y += DragShift.Y                             'shift X,Y for dragging these objects
                            pObj.Center.X += DragShift.X
                            pObj.Center.Y += DragShift.Y
                        End If
                        Select Case pObj.Type                                       'handle differently by type
                            Case entType.Point                                      'Point marker
                            Case entType.Rapid, entType.Feed                        'Rapid, Feed
                                GrTranslate(VP, pObj.StartPt, lx1, ly1, pObj.EndPt, gX2, gY2)
                                g.DrawLine(pPen, lx1, ly1, gX2, gY2)
                            Case entType.CWArc, entType.CCWArc
                                GrDrawArc(VP, g, pObj, pPen)
                                If pObj.Selected = True And CurCFG.ViewArcCenters = True Then DrawArcCenter(VP, g, pObj, pPen) 'special handling for arcs
                        End Select

                        ' The timer is only checked between text-object entities, so the grid,
                        ' axes and plain geometry never trigger the early display. Past 200 ms the
                        ' timer restarts and PlotTriggered is cleared even when no drag is active.
                        If RoughTimer.ElapsedMilliseconds > ThresholdMilliseconds Then   'draw must be taking a long time so flag it, update display, and restart
                            ' Exit For leaves only the current object's entity loop. The remaining
                            ' text objects are still visited.
                            If AppClosing = True Then Exit For
                            RoughTimer.Restart()
                            PlotTriggered = False
                            If MouseDragging = True Then
                                Pic1.Image = ViewBMP
                                Pic1.Refresh()
                                MouseDragging = False
                                GoTo ContinueDraw
                            End If
                        End If
                    Next i
                End If
            Next j
            Exit Do
ContinueDraw:
        Loop

        Pic1.Image = ViewBMP                                                        'show current drawing
        Pic1.Refresh()                                                              'update Pic1
        ' savedBMP refers to the same Bitmap as ViewBMP, not a copy. DrawEntity clones it before
        ' drawing.
        savedBMP = ViewBMP
        MouseDragging = False                                                       'abort any drag attempt on this pass
        PlotTriggered = False
        Plotting = False
        pPen.Dispose()
        If gOwn Then g.Dispose()
        Exit Sub
ExitDraw:
        Debug.WriteLine(Err.Number & ", " & Err.Description)
        Pic1.Image = ViewBMP                                                        'show current drawing
        Pic1.Refresh()                                                              'update Pic1
        savedBMP = ViewBMP
        MouseDragging = False                                                       'abort any drag attempt on this pass
        PlotTriggered = False
        Plotting = False
        pPen.Dispose()
        If gOwn Then g.Dispose()
    End Sub


    ''' <summary>
    ''' Draws the same layers as DrawViewport, but onto PrintBMP. There is no timer restart, no
    ''' selection marker, no drag shift and no arc centres, and arcs use fixed 5-degree steps. With
    ''' AppPrintSettings.Color off, everything is black on white. Pic1 is left showing PrintBMP
    ''' until the next DrawViewport.
    ''' </summary>
    Public Sub PrintViewport(VP As dViewport, ByRef Pic1 As PictureBox, Optional g As Graphics = Nothing)
        If Plotting = True Or StartupCompl = False Or AppClosing = True Then Exit Sub   'wait until this routine is reentrant safe before leaving
        Plotting = True                                                             'flag plotting active to prevent multiple calls here
        ' PrintBMP must already exist when no Graphics is passed. Only a Graphics made here is
        ' disposed at the end, with the pen.
        Dim gOwn As Boolean = IsNothing(g)
        If IsNothing(g) = True Then g = Graphics.FromImage(PrintBMP)                'use in memory Bitmap unless printing
        Dim pPen As New Pen(Color.Black, 1)                                         'set General pen thickness
        If PREFS.EnableViewSmoothing Then
            g.SmoothingMode = SmoothingMode.AntiAlias                               'use smoothing if ON
        Else
            g.SmoothingMode = SmoothingMode.None
        End If

        Dim i, j As Integer
        Dim lx1, ly1 As Single                                                      'screen coord values
        Dim pObj As GeometryEntity
        Dim tObj As TextObject
        Dim gX1, gY1 As Single
        Dim gX2, gY2 As Single                                                      'graphic pixel values
        Dim GridX, GridY As Single
        Dim Xmin, Xmax As Single
        Dim Ymin, Ymax As Single
        Dim j1, i1 As Single
        PlotTriggered = True                                                        'assume drawing takes a while (default value)

        On Error GoTo ExitDraw                                                      'jump out of loop if there is an error

        If AppPrintSettings.Color Then                                              'print using color settings
            g.Clear(LongToColor(PREFS.clBackColor))                                 'clear with background color
        Else
            g.Clear(Color.White)                                                    'no background color so clear white
        End If

        If CurCFG.GridON = True Then                                                'show gridlines
            If AppPrintSettings.Color Then                                          'print using color settings
                pPen.Color = LongToColor(PREFS.clGrid)                              'use Longcolor for grid lines
            Else
                pPen.Color = Color.Black                                            'use black for gridlines
            End If
            pPen.Width = 2
            PREFS.GridX = Math.Abs(PREFS.GridX)                                     'dbl neg value possible in registry
            If PREFS.GridX = 0 Then PREFS.GridX = 1
            GridX = CSng(PREFS.GridX)
            PREFS.GridY = Math.Abs(PREFS.GridY)
            If PREFS.GridY = 0 Then PREFS.GridY = 1
            GridY = CSng(PREFS.GridY)

            Do Until GridX * VP.Scale >= 20                                         'increase GridX if too close together
                GridX = GridX * 2
            Loop
            Do Until GridY * VP.Scale >= 20
                GridY = GridY * 2                                                   'increase GridY if too close together
            Loop
            If GridX <= 0 Or GridY <= 0 Then
                GoTo PlotGridDone
            End If
            Xmin = Fix(VP.Left / GridX) * GridX - GridX                             'get coordinate of viewing area first X gridline below left edge
            Xmax = Fix(VP.Left + VP.Width) + 1                                      'get coordinate of viewing area last X gridline above right edge
            Ymin = Fix(VP.Top / GridY) * GridY - GridY                              'get coordinate of viewing area first Y gridline below top edge
            Ymax = Fix(VP.Top + VP.Height) + 1                                      'get coordinate of viewing area last Y gridline above bottom edge
            For i1 = Xmin To Xmax Step GridX                                        'draw gridlines
                For j1 = Ymin To Ymax Step GridY
                    GrTranslate(VP, i1, j1, lx1, ly1)
                    g.DrawLine(pPen, lx1, ly1, lx1 + 1, ly1 + 1)
                Next j1
            Next i1
        End If
PlotGridDone:
        pPen.Width = 1                                                              'set General pen thickness

        pPen.DashStyle = System.Drawing.Drawing2D.DashStyle.Custom
        pPen.DashPattern = New Single() {4, 4, 4, 4}
        If AppPrintSettings.Color Then                                              'print using color settings
            pPen.Color = LongToColor(PREFS.clZeroColor)                             'draw X = 0, Y = 0
        Else
            pPen.Color = Color.Black                                                'use black for Zero lines
        End If

        GrTranslate(VP, gExtents.mP.X - 100, 0.0, gX1, gY1, gExtents.pP.X + 100, 0.0, gX2, gY2)
        g.DrawLine(pPen, gX1, gY1, gX2, gY2)
        GrTranslate(VP, 0.0, gExtents.pP.Y + 100, gX1, gY1, 0.0, gExtents.mP.Y - 100, gX2, gY2)
        g.DrawLine(pPen, gX1, gY1, gX2, gY2)
        pPen.DashStyle = System.Drawing.Drawing2D.DashStyle.Dot
        If WorkZeroPt.Y <> 0.0 Then                                                 'draw zero output reference point
            GrTranslate(VP, WorkZeroPt.X - 100, WorkZeroPt.Y, gX1, gY1, WorkZeroPt.X + 100, WorkZeroPt.Y, gX2, gY2)
            g.DrawLine(pPen, gX1, gY1, gX2, gY2)
        End If
        If WorkZeroPt.X <> 0.0 Then                                                 'draw zero output reference point
            GrTranslate(VP, WorkZeroPt.X, WorkZeroPt.Y - 100, gX1, gY1, WorkZeroPt.X, WorkZeroPt.Y + 100, gX2, gY2)
            g.DrawLine(pPen, gX1, gY1, gX2, gY2)
        End If
        pPen.DashStyle = System.Drawing.Drawing2D.DashStyle.Solid
        If AppPrintSettings.Color Then                                              'print using color settings
            pPen.Color = LongToColor(PREFS.clDXF)                                   'draw DXF/DWG geometry file
        Else
            pPen.Color = Color.Black                                                'black for main drawing entities
        End If

        pPen.Width = 1
        For i = 1 To UBound(gFile)                                                  'for each geometry element
            pObj = gFile(i)                                                         'get selected element for plotting
            If pObj.Type = entType.Point Then                                       'test point first to avoid geometry errors
                GrDrawPoint(VP, g, pObj, pPen)
            Else
                If pObj.Type < entType.CWArc Then                                   'line segment
                    GrTranslate(VP, pObj.StartPt, lx1, ly1, pObj.EndPt, gX2, gY2)
                    g.DrawLine(pPen, lx1, ly1, gX2, gY2)
                Else
                    GrPrintArc(VP, g, pObj, pPen)
                End If
            End If
        Next i

        '!!!!!!! Find any TextObjects in the current window
        For j = 1 To UBound(TObjects)                                               'for each text object
            tObj = TObjects(j)                                                      'get object for plotting
            If DXFLayers(tObj.Layer).Enable = True Then
                If AppPrintSettings.Color Then                                      'print using color settings
                    pPen.Color = LongToColor(DXFLayers(tObj.Layer).Color)           'set layer color for printing
                Else
                    pPen.Color = Color.Black                                        'black all the way
                End If

                pPen.Width = 1
                For i = 1 To UBound(tObj.gFile)                                     'for each geometry element
                    pObj = tObj.gFile(i)                                            'get selected element for plotting
                    Select Case pObj.Type                                           'handle differently by type
                        Case entType.Point                                          'Point marker
                        Case entType.Rapid, entType.Feed                            'Rapid, Feed
                            GrTranslate(VP, pObj.StartPt, lx1, ly1, pObj.EndPt, gX2, gY2)
                            g.DrawLine(pPen, lx1, ly1, gX2, gY2)
                        Case entType.CWArc, entType.CCWArc
                            GrPrintArc(VP, g, pObj, pPen)
                    End Select
                Next i
            End If
        Next j

        Pic1.Image = PrintBMP                                                       'show current drawing
        Pic1.Refresh()                                                              'update Pic1
        Plotting = False
        pPen.Dispose()
        If gOwn Then g.Dispose()
        Exit Sub

ExitDraw:                                                                           'jump out of loop if there is an error
        Pic1.Image = PrintBMP                                                       'show current drawing
        Pic1.Refresh()                                                              'update Pic1
        Plotting = False
        pPen.Dispose()
        If gOwn Then g.Dispose()

    End Sub

    ''' <summary>
    ''' Overlays one entity on the last drawn image, always through frmMain.Pic1. It draws on a
    ''' clone of savedBMP and then makes the clone savedBMP, so successive calls stack up until the
    ''' next DrawViewport replaces savedBMP. savedBMP must already be set. The pColor parameter
    ''' hides the module-level pColor.
    ''' </summary>
    Public Sub DrawEntity(VP As dViewport, gObj As GeometryEntity, pColor As Long)      'used to display a single item on the current plot
        Dim tBMP As Bitmap = savedBMP.Clone                                         'in memory Bitmap for drawing
        Dim g As Graphics = Graphics.FromImage(tBMP)
        Dim pPen As New Pen(LongToColor(pColor), 1)                                 'set draw pen thickness and color
        Dim gX1, gY1 As Single
        Dim gX2, gY2 As Single                                                      'graphic pixel values

        If gObj.Type = entType.Point Then
            GrDrawPoint(VP, g, gObj, pPen)
        ElseIf gObj.Type < entType.CWArc Then                                       'line segment
            GrTranslate(VP, gObj.StartPt, gX1, gY1, gObj.EndPt, gX2, gY2)
            g.DrawLine(pPen, gX1, gY1, gX2, gY2)
        Else
            GrDrawArc(VP, g, gObj, pPen)
            If gObj.Selected = True And CurCFG.ViewArcCenters = True Then DrawArcCenter(VP, g, gObj, pPen)      'special handling for arcs
        End If

        frmMain.Pic1.Image = tBMP                                                   'show updated drawing
        frmMain.Pic1.Refresh()                                                      'update Pic1
        g.Dispose()
        pPen.Dispose()
        If savedBMP IsNot ViewBMP Then savedBMP.Dispose()                           'an earlier overlay's clone
        savedBMP = tBMP
    End Sub


    ''' <summary>
    ''' Draws a 4-pixel square at the arc centre. The caller's pen width is set to 1 and stays so
    ''' for whatever the caller draws next. An error skips the marker without notice.
    ''' </summary>
    Public Sub DrawArcCenter(VP As dViewport, g As Graphics, gObj As GeometryEntity, pPen As Pen)
        Dim lx, ly As Single
        Dim rx1, ry1 As Single
        On Error GoTo ExitDraw
        GrTranslate(VP, gObj.Center, lx, ly)                                        'get screen center coordinates
        rx1 = lx - 2
        ry1 = ly - 2
        pPen.Width = 1
        g.DrawRectangle(pPen, rx1, ry1, 4, 4)                                       'show center marker
ExitDraw:
    End Sub


    ''' <summary>
    ''' Draws the same 4-pixel square as DrawArcCenter, at any given point.
    ''' </summary>
    Public Sub DrawPointMarker(VP As dViewport, g As Graphics, iPt As dPoint, pPen As Pen)
        Dim lx, ly As Single
        Dim rx1, ry1 As Single
        On Error GoTo ExitDraw
        GrTranslate(VP, iPt, lx, ly)                                                'get screen center coordinates
        rx1 = lx - 2
        ry1 = ly - 2
        pPen.Width = 1
        g.DrawRectangle(pPen, rx1, ry1, 4, 4)                                       'show center marker
ExitDraw:
    End Sub


    ''' <summary>
    ''' Marks an entity's StartPt with a box and a cross of PointMarkerSize half-width. It then
    ''' draws an arrowhead at the entity's midpoint pointing along its direction. Point entities get
    ''' only the start marker, and selected entities get a 2-pixel outline. Example: PointMarkerSize
    ''' 4 gives an 8-pixel box and arrowhead offsets of 6 pixels.
    ''' </summary>
    Private Sub DrawChainStart(VP As dViewport, g As Graphics, gObj As GeometryEntity, pPen As Pen)
        Dim lx, ly As Single
        Dim X, Y As Single
        Dim gPt, ePt, tPt As dPoint
        Dim rx1, ry1 As Single
        Dim rx2, ry2 As Single
        Dim vAngle As Single
        Dim Radius As Single
        Dim bx As Integer = PREFS.PointMarkerSize
        Dim fSize As Integer = bx * 2
        Dim ePSize As Integer = bx * 1.5

        On Error GoTo ExitDraw
        Select Case gObj.Selected
            Case True
                pPen.Width = 2
            Case False
                pPen.Width = 1
        End Select

        GrTranslate(VP, gObj.StartPt, lx, ly)                                       'get screen center coordinates
        rx1 = lx - bx
        ry1 = ly - bx
        rx2 = lx + bx
        ry2 = ly + bx
        g.DrawRectangle(pPen, rx1, ry1, fSize, fSize)                               'show center marker
        g.DrawLine(pPen, rx1, ly, rx2, ly)                                          'draw cross hairs
        g.DrawLine(pPen, lx, ry1, lx, ry2)

        Select Case gObj.Type
            Case entType.Rapid, entType.Feed                                        'pt1 is chain end
                ' For lines, the reference point comes from StartPt and the arrow sits at the
                ' midpoint of the segment.
                PointToXY(gObj.StartPt, rx1, ry1)
                X = (gObj.StartPt.X + gObj.EndPt.X) / 2                             'find center point between end points
                Y = (gObj.StartPt.Y + gObj.EndPt.Y) / 2                             'part of an arc or circle
            Case entType.CWArc, entType.CCWArc
                If gObj.Type = entType.CWArc Then                                   'find angle of end point halfway around
                    ' vAngle is the start angle moved half the sweep in the arc's direction.
                    ' With Radius, the distance from Center below, it gives the arc's midpoint.
                    vAngle = GetAngle(gObj.Center, gObj.StartPt) - GetSweepAngle(gObj) / 2   'return is from center to start point
                Else
                    vAngle = GetAngle(gObj.Center, gObj.StartPt) + GetSweepAngle(gObj) / 2   'return is from center to start point
                End If
                Radius = GetDistance(gObj.Center, gObj.StartPt)                      'returns distance from center to start point
                X = gObj.Center.X + Math.Cos(vAngle) * Radius                        'return to center point around angle
                Y = gObj.Center.Y + Math.Sin(vAngle) * Radius
                ' rx1 and ry1 become a point one radius away along the tangent, behind the
                ' direction of travel. The angle from this point to the midpoint is therefore the
                ' travel direction.
                If gObj.Type = entType.CWArc Then
                    rx1 = X + (gObj.Center.Y - Y)
                    ry1 = Y + (X - gObj.Center.X)
                Else
                    rx1 = X + (Y - gObj.Center.Y)
                    ry1 = Y + (gObj.Center.X - X)
                End If
            Case entType.Point
                Exit Sub
        End Select
        ' The direction is in degrees, as RotatePoint is given degrees here.
        vAngle = GetAngle(X - rx1, Y - ry1) / RadCnvt                                   'get angle in degrees
        gPt.X = X
        gPt.Y = Y
        ' The arrowhead leg ends sit ePSize pixels back and to each side of the midpoint. They are
        ' converted to geometry units by Scale, then turned to the travel direction.
        ePt.X = X - ePSize / VP.Scale
        ePt.Y = Y + ePSize / VP.Scale                                               'get screen coords for arrowhead tip
        tPt.X = X - ePSize / VP.Scale
        tPt.Y = Y - ePSize / VP.Scale
        ePt = RotatePoint(gPt, ePt, vAngle)
        tPt = RotatePoint(gPt, tPt, vAngle)
        pPen.Width = 2                                                              'use thick lines
        GrTranslate(VP, gPt, rx1, ry1, ePt, rx2, ry2)
        g.DrawLine(pPen, rx1, ry1, rx2, ry2)
        GrTranslate(VP, tPt, rx2, ry2)
        g.DrawLine(pPen, rx1, ry1, rx2, ry2)
ExitDraw:
    End Sub


    ''' <summary>
    ''' Marks a point with a 6-pixel square and a 10-pixel cross at a fixed screen size, whatever
    ''' the zoom. It sets the shared pen's width to 1.
    ''' </summary>
    Public Sub GrDrawPoint(VP As dViewport, g As Graphics, gObj As GeometryEntity, pPen As Pen)
        Dim lx, ly As Single
        Dim rx1, ry1 As Single
        Dim rx2, ry2 As Single
        On Error GoTo ExitDraw
        pPen.Width = 1
        GrTranslate(VP, gObj.StartPt, lx, ly)                                       'get screen center coordinates
        rx1 = lx - 3
        ry1 = ly - 3
        g.DrawRectangle(pPen, rx1, ry1, 6, 6)                                       'show point marker

        rx1 = lx - 5
        ry1 = ly - 5
        rx2 = lx + 5
        ry2 = ly + 5
        g.DrawLine(pPen, rx1, ly, rx2, ly)                                          'draw cross hairs
        g.DrawLine(pPen, lx, ry1, lx, ry2)
ExitDraw:
    End Sub


    ''' <summary>
    ''' Draws a CW or CCW arc, or a spiral when the end radii differ, as straight segments. It also
    ''' rewrites the RoughDraw global on every call.
    ''' </summary>
    Public Sub GrDrawArc(VP As dViewport, g As Graphics, gObj As GeometryEntity, pPen As Pen)

        Dim rSP, rEP, rArc, sArc As Single                                          'radial angles
        Dim tArc As Double = 0
        Dim vArc As Double = 0
        Dim bArc As dPoint
        Dim vx1, vy1 As Single                                                      'viewport values
        Dim vx2, vy2 As Single
        Dim rSD, rED As Double                                                      'start and end radius
        Dim rRadius As Single                                                       'start and end radius delta
        Dim nRadius As Double                                                       'new radius
        rSD = Math.Sqrt((gObj.StartPt.X - gObj.Center.X) ^ 2 + (gObj.StartPt.Y - gObj.Center.Y) ^ 2)    'original StartPt radius
        rED = Math.Sqrt((gObj.EndPt.X - gObj.Center.X) ^ 2 + (gObj.EndPt.Y - gObj.Center.Y) ^ 2)        'original EndPt radius
        rRadius = CSng(rED - rSD)                                                   'radius delta

        rSP = CSng(GetAngle(gObj.Center, gObj.StartPt))                             'start and end point angles
        rEP = CSng(GetAngle(gObj.Center, gObj.EndPt))
        ' Equal start and end angles are drawn as a full circle. Otherwise the sweep is measured
        ' in the arc's direction with wrap-around: a CW arc from 90 to 0 degrees sweeps 90, and a
        ' CCW arc from 350 to 10 degrees sweeps 20. A type other than CWArc or CCWArc leaves vArc
        ' at 0, so only the closing chord from StartPt to EndPt is drawn.
        If rSP = rEP Then
            vArc = TwoPI                                                            'full 360 circle case
        Else
            If gObj.Type = entType.CWArc Then
                If rSP > rEP Then
                    vArc = rSP - rEP                                                '1 > 2
                Else
                    vArc = TwoPI - (rEP - rSP)
                End If
            ElseIf gObj.Type = entType.CCWArc Then
                If rSP < rEP Then
                    vArc = rEP - rSP                                                '1 < 2
                Else
                    vArc = TwoPI - (rSP - rEP)
                End If
            End If
        End If

        ' Step angle whose chord bulges half a pixel from the true arc: 2 * acos((r - PixelScale /
        ' 2) / r). Example: r = 10 units at PixelScale 0.0333 gives about 0.115 rad (6.6 degrees),
        ' roughly 55 segments for a full circle. The step gets smaller as the radius or the zoom
        ' grows.
        sArc = CSng(Math.Abs(2 * ArcCosine((rSD - VP.PixelScale * 0.5) / rSD)))     'angle of 1 pixel rotation
        ' A zero step would never advance tArc, so the loop would not end. This happens when the
        ' radius is so large that the ratio rounds to 1, and one degree is used instead.
        If sArc = 0 Then sArc = RadCnvt                                                '1 degree when pixel angle is <= 0 value

        ' While panning, steps are 1.5 times longer and RoughDraw is set. Every arc drawn rewrites
        ' RoughDraw, so the flag reflects the last arc.
        If PanActive Then
            sArc *= 1.5                                                             'rougher drawing when panning
            RoughDraw = True                                                        'flag gross accuracy
        Else
            RoughDraw = False
        End If
        ' tArc adds Math.Abs(sArc), so it counts the swept angle in either direction while rArc
        ' decreases for CW arcs.
        If gObj.Type = entType.CWArc Then                                           'CW arcs are drawn with negtive angles
            sArc = -sArc
        End If

        GrTranslate(VP, gObj.StartPt, vx1, vy1)                                     'plot starting point
        rArc = rSP
        Do Until tArc >= vArc                                                       'plot arc path around to endpoint
            ' The radius moves linearly from the start radius to the end radius over the sweep. An
            ' arc whose end points sit at different distances from Center therefore still lands on
            ' both of them.
            nRadius = rSD + rRadius * (tArc / vArc)                                 'step new radius smoothly over time
            bArc.X = gObj.Center.X + Math.Cos(rArc) * nRadius
            bArc.Y = gObj.Center.Y + Math.Sin(rArc) * nRadius                       'get rotating arc point
            tArc += Math.Abs(sArc)                                                  'count down steps
            GrTranslate(VP, bArc, vx2, vy2)                                         'translate from geometry to screen
            g.DrawLine(pPen, vx1, vy1, vx2, vy2)                                    'add line segment to arc
            rArc = rArc + sArc
            vx1 = vx2
            vy1 = vy2
        Loop
        ' The stepped loop can stop short of the end angle or pass it. This last segment always
        ' closes onto the exact EndPt.
        GrTranslate(VP, gObj.EndPt, vx2, vy2)                                       'draw end pt
        g.DrawLine(pPen, vx1, vy1, vx2, vy2)

    End Sub

    Public Sub GrPrintArc(VP As dViewport, g As Graphics, gObj As GeometryEntity, pPen As Pen)

        Dim rSP, rEP, rArc, sArc As Single                                          'radial angles
        Dim tArc As Double = 0
        Dim vArc As Double = 0
        Dim bArc As dPoint
        Dim vx1, vy1 As Single                                                      'viewport values
        Dim vx2, vy2 As Single
        Dim rSD, rED As Double                                                      'start and end radius
        Dim rRadius As Single                                                       'start and end radius delta
        Dim nRadius As Double                                                       'new radius
        rSD = Math.Sqrt((gObj.StartPt.X - gObj.Center.X) ^ 2 + (gObj.StartPt.Y - gObj.Center.Y) ^ 2)    'original StartPt radius
        rED = Math.Sqrt((gObj.EndPt.X - gObj.Center.X) ^ 2 + (gObj.EndPt.Y - gObj.Center.Y) ^ 2)        'original EndPt radius
        rRadius = CSng(rED - rSD)                                                   'radius delta

        rSP = CSng(GetAngle(gObj.Center, gObj.StartPt))                             'start and end point angles
        rEP = CSng(GetAngle(gObj.Center, gObj.EndPt))
        If rSP = rEP Then
            vArc = TwoPI                                                            'full 360 circle case
        Else
            If gObj.Type = entType.CWArc Then
                If rSP > rEP Then
                    vArc = rSP - rEP                                                '1 > 2
                Else
                    vArc = TwoPI - (rEP - rSP)
                End If
            ElseIf gObj.Type = entType.CCWArc Then
                If rSP < rEP Then
                    vArc = rEP - rSP                                                '1 < 2
                Else
                    vArc = TwoPI - (rSP - rEP)
                End If
            End If
        End If
        ' Fixed 5-degree steps give 72 segments for a full circle whatever the zoom, unlike the
        ' pixel-based step in GrDrawArc.
        sArc = 5 * RadCnvt                                                             '5 degree increments for smooth printed plot

        RoughDraw = False                                                           'clear gross accuracy flag
        If gObj.Type = entType.CWArc Then                                           'CW arcs are drawn with negtive angles
            sArc = -sArc
        End If

        GrTranslate(VP, gObj.StartPt, vx1, vy1)                                     'plot starting point
        rArc = rSP
        Do Until tArc >= vArc                                                       'plot arc path around to endpoint
            nRadius = rSD + rRadius * (tArc / vArc)                                 'step new radius smoothly over time
            bArc.X = gObj.Center.X + Math.Cos(rArc) * nRadius
            bArc.Y = gObj.Center.Y + Math.Sin(rArc) * nRadius                       'get rotating arc point
            tArc += Math.Abs(sArc)                                                  'count down steps
            GrTranslate(VP, bArc, vx2, vy2)                                         'translate from geometry to screen
            g.DrawLine(pPen, vx1, vy1, vx2, vy2)                                    'add line segment to arc
            rArc = rArc + sArc
            vx1 = vx2
            vy1 = vy2
        Loop
        GrTranslate(VP, gObj.EndPt, vx2, vy2)                                       'draw end pt
        g.DrawLine(pPen, vx1, vy1, vx2, vy2)

    End Sub


    ''' <summary>
    ''' Draws an elliptical arc in 3-degree steps, from the angle of StartPt to the angle of EndPt
    ''' around Center. The X radius is Radius * rRatio and the Y radius is Radius. The first and
    ''' last segments join the true StartPt and EndPt.
    ''' </summary>
    Public Sub GrDrawEllipse(VP As dViewport, g As Graphics, gObj As GeometryEntity, pPen As Pen, rRatio As Single)
        Dim rSP, rEP, rArc As Single                                                'radial angles
        Dim vx1, vy1 As Single                                                      'viewport values
        Dim vx2, vy2 As Single
        Dim rX, rY As Single                                                        'radius for X, Y
        Dim rStep As Single                                                         'current step value
        Dim gRadius, sRadius As Single                                              'major, minor axis lengths
        Dim dRadius As Double                                                       'radius of the geometry element

        rSP = CSng(GetAngle(gObj.Center, gObj.StartPt))                             'start and end point angles
        rEP = CSng(GetAngle(gObj.Center, gObj.EndPt))
        rArc = rSP
        dRadius = CDbl(gObj.Radius)                                                 'get radius of the element
        ' A zero radius becomes 0.00001 so a curve is still traced.
        If dRadius = 0 Then dRadius = 0.00001
        ' A radius above 5000 returns without drawing anything.
        If dRadius > 5000 Then Exit Sub                                             'unreasonable radius, so bail
        gRadius = CSng(dRadius)                                                     'get smaller radius for sine
        sRadius = CSng(dRadius * rRatio)                                            'get larger radius for cosine

        rStep = RadCnvt * 3                                                            'draw in 3 degree increments
        GrTranslate(VP, gObj.StartPt, vx1, vy1)                                     'plot starting point
        If gObj.Type = entType.CWArc Then
            ' A CW arc whose start angle is not above its end angle crosses 0. It steps down to 0,
            ' then continues from 2 * pi down to the end angle, so equal angles draw a full turn.
            If rSP <= rEP Then
                Do Until rArc < 0
                    rX = CSng(gObj.Center.X + Math.Cos(rArc) * sRadius)
                    rY = CSng(gObj.Center.Y + Math.Sin(rArc) * gRadius)             'get rotating arc point
                    GrTranslate(VP, rX, rY, vx2, vy2)                               'translate from geometry to screen
                    g.DrawLine(pPen, vx1, vy1, vx2, vy2)                            'add line segment to arc
                    rArc = rArc - rStep
                    vx1 = vx2
                    vy1 = vy2
                Loop
                rArc = CSng(Math.PI + Math.PI)
            End If
            Do Until rArc < rEP                                                     'plot arc path around to endpoint
                rX = CSng(gObj.Center.X + Math.Cos(rArc) * sRadius)
                rY = CSng(gObj.Center.Y + Math.Sin(rArc) * gRadius)                 'get rotating arc point
                GrTranslate(VP, rX, rY, vx2, vy2)                                   'translate from geometry to screen
                g.DrawLine(pPen, vx1, vy1, vx2, vy2)                                'add line segment to arc
                rArc = rArc - rStep
                vx1 = vx2
                vy1 = vy2
            Loop
        Else
            ' The CCW case mirrors this, stepping up to 2 * pi and then from 0 up to the end
            ' angle.
            If rSP >= rEP Then
                Do Until rArc > TwoPI
                    rX = CSng(gObj.Center.X + Math.Cos(rArc) * sRadius)
                    rY = CSng(gObj.Center.Y + Math.Sin(rArc) * gRadius)             'get rotating arc point
                    GrTranslate(VP, rX, rY, vx2, vy2)                               'translate from geometry to screen
                    g.DrawLine(pPen, vx1, vy1, vx2, vy2)                            'add line segment to arc
                    rArc = rArc + rStep
                    vx1 = vx2
                    vy1 = vy2
                Loop
                rArc = 0
            End If
            Do Until rArc > rEP
                rX = CSng(gObj.Center.X + Math.Cos(rArc) * sRadius)
                rY = CSng(gObj.Center.Y + Math.Sin(rArc) * gRadius)                 'get rotating arc point
                GrTranslate(VP, rX, rY, vx2, vy2)                                   'translate from geometry to screen
                g.DrawLine(pPen, vx1, vy1, vx2, vy2)                                'add line segment to arc
                rArc = rArc + rStep
                vx1 = vx2
                vy1 = vy2
            Loop
        End If
        GrTranslate(VP, gObj.EndPt, vx2, vy2)                                       'draw end pt
        g.DrawLine(pPen, vx1, vy1, vx2, vy2)

    End Sub


    ''' <summary>
    ''' Maps a geometry point to pixels with Y flipped, so geometry Y grows upward on screen. The
    ''' row is (2 * CP.Y - y - Top) * Scale, which equals (Bottom - y) * Scale only while Top = CP.Y
    ''' - Height / 2. Every routine that moves the view must keep CP and Top in step. Example: CP.Y
    ''' = 0, Top = -10, Height = 20 and Scale = 30 put y = 5 at row 150 and y = -10 at row 600.
    ''' </summary>
    Public Sub GrTranslate(VP As dViewport, tP As dPoint, ByRef grx As Single, ByRef gry As Single)
        Dim xPt As dPoint
        xPt.X = tP.X - VP.Left                                                      'XPt is screen translation of iX, iY
        xPt.Y = VP.CP.Y * 2 - tP.Y - VP.Top

        grx = CSng(xPt.X * VP.Scale)
        gry = CSng(xPt.Y * VP.Scale)
        With vExtents
            ' A zero sum of the four vExtents bounds is read as "no extents yet", so the next
            ' translated point seeds all four. Every translation widens these pixel extents,
            ' including grid dots and axis lines.
            If (.mP.X + .mP.Y + .pP.X + .pP.Y) = 0 Then
                .mP.X = grx                                                         'reset extents on first pass
                .pP.X = grx
                .mP.Y = gry
                .pP.Y = gry
            Else
                If grx < .mP.X Then .mP.X = grx                                     'update viewport extents
                If grx > .pP.X Then .pP.X = grx
                If gry < .mP.Y Then .mP.Y = gry
                If gry > .pP.Y Then .pP.Y = gry
            End If
        End With
    End Sub


    Public Sub GrTranslate(VP As dViewport, iX As Double, iY As Double, ByRef grx As Single, ByRef gry As Single)
        Dim xPt As dPoint
        xPt.X = iX - VP.Left                                                        'XPt is screen translation of iX, iY
        xPt.Y = VP.CP.Y * 2 - iY - VP.Top

        grx = CSng(xPt.X * VP.Scale)
        gry = CSng(xPt.Y * VP.Scale)
        With vExtents
            If (.mP.X + .mP.Y + .pP.X + .pP.Y) = 0 Then
                .mP.X = grx                                                         'reset extents on first pass
                .pP.X = grx
                .mP.Y = gry
                .pP.Y = gry
            Else
                If grx < .mP.X Then .mP.X = grx                                     'update viewport extents
                If grx > .pP.X Then .pP.X = grx
                If gry < .mP.Y Then .mP.Y = gry
                If gry > .pP.Y Then .pP.Y = gry
            End If
        End With
    End Sub

    ''' <summary>
    ''' Two-point form; both points update vExtents exactly as in the single-point form.
    ''' </summary>
    Public Sub GrTranslate(VP As dViewport, Pt1 As dPoint, ByRef grX1 As Single, ByRef grY1 As Single, Pt2 As dPoint, ByRef grX2 As Single, ByRef grY2 As Single)
        Dim xPt As dPoint
        xPt.X = Pt1.X - VP.Left                                                     'XPt is screen translation of iX, iY
        xPt.Y = VP.CP.Y * 2 - Pt1.Y - VP.Top
        grX1 = CSng(xPt.X * VP.Scale)
        grY1 = CSng(xPt.Y * VP.Scale)
        With vExtents
            If (.mP.X + .mP.Y + .pP.X + .pP.Y) = 0 Then
                .mP.X = grX1                                                        'reset extents on first pass
                .pP.X = grX1
                .mP.Y = grY1
                .pP.Y = grY1
            Else
                If grX1 < .mP.X Then .mP.X = grX1                                   'update extents
                If grX1 > .pP.X Then .pP.X = grX1
                If grY1 < .mP.Y Then .mP.Y = grY1
                If grY1 > .pP.Y Then .pP.Y = grY1
            End If
        End With

        xPt.X = Pt2.X - VP.Left                                                     'XPt is screen translation of iX, iY
        xPt.Y = VP.CP.Y * 2 - Pt2.Y - VP.Top
        grX2 = CSng(xPt.X * VP.Scale)                                               'get scale of the second point
        grY2 = CSng(xPt.Y * VP.Scale)
        With vExtents
            If (.mP.X + .mP.Y + .pP.X + .pP.Y) = 0 Then
                .mP.X = grX2                                                        'reset extents on first pass
                .pP.X = grX2
                .mP.Y = grY2
                .pP.Y = grY2
            Else
                If grX2 < .mP.X Then .mP.X = grX2                                   'update extents
                If grX2 > .pP.X Then .pP.X = grX2
                If grY2 < .mP.Y Then .mP.Y = grY2
                If grY2 > .pP.Y Then .pP.Y = grY2
            End If
        End With

        Exit Sub
    End Sub

    Public Sub GrTranslate(VP As dViewport, Pt1 As dPoint, ByRef grX1 As Single, ByRef grY1 As Single, iX2 As Double, iY2 As Double, ByRef grX2 As Single, ByRef grY2 As Single)
        Dim xPt As dPoint
        xPt.X = Pt1.X - VP.Left                                                     'XPt is screen translation of iX, iY
        xPt.Y = VP.CP.Y * 2 - Pt1.Y - VP.Top
        grX1 = CSng(xPt.X * VP.Scale)
        grY1 = CSng(xPt.Y * VP.Scale)
        With vExtents
            If (.mP.X + .mP.Y + .pP.X + .pP.Y) = 0 Then
                .mP.X = grX1                                                        'reset extents on first pass
                .pP.X = grX1
                .mP.Y = grY1
                .pP.Y = grY1
            Else
                If grX1 < .mP.X Then .mP.X = grX1                                   'update extents
                If grX1 > .pP.X Then .pP.X = grX1
                If grY1 < .mP.Y Then .mP.Y = grY1
                If grY1 > .pP.Y Then .pP.Y = grY1
            End If
        End With

        xPt.X = iX2 - VP.Left                                                       'XPt is screen translation of iX, iY
        xPt.Y = VP.CP.Y * 2 - iY2 - VP.Top
        grX2 = CSng(xPt.X * VP.Scale)                                               'get scale of the second point
        grY2 = CSng(xPt.Y * VP.Scale)
        With vExtents
            If (.mP.X + .mP.Y + .pP.X + .pP.Y) = 0 Then
                .mP.X = grX2                                                        'reset extents on first pass
                .pP.X = grX2
                .mP.Y = grY2
                .pP.Y = grY2
            Else
                If grX2 < .mP.X Then .mP.X = grX2                                   'update extents
                If grX2 > .pP.X Then .pP.X = grX2
                If grY2 < .mP.Y Then .mP.Y = grY2
                If grY2 > .pP.Y Then .pP.Y = grY2
            End If
        End With

        Exit Sub
    End Sub


    Public Sub GrTranslate(VP As dViewport, iX1 As Double, iY1 As Double, ByRef grX1 As Single, ByRef grY1 As Single, iX2 As Double, iY2 As Double, ByRef grX2 As Single, ByRef grY2 As Single)
        'General graphics translate for two points
        Dim xPt As dPoint

        xPt.X = iX1 - VP.Left                                                       'XPt is screen translation of iX, iY
        xPt.Y = VP.CP.Y * 2 - iY1 - VP.Top

        grX1 = CSng(xPt.X * VP.Scale)
        grY1 = CSng(xPt.Y * VP.Scale)
        With vExtents
            If (.mP.X + .mP.Y + .pP.X + .pP.Y) = 0 Then
                .mP.X = grX1                                                        'reset extents on first pass
                .pP.X = grX1
                .mP.Y = grY1
                .pP.Y = grY1
            Else
                If grX1 < .mP.X Then .mP.X = grX1                                   'update extents
                If grX1 > .pP.X Then .pP.X = grX1
                If grY1 < .mP.Y Then .mP.Y = grY1
                If grY1 > .pP.Y Then .pP.Y = grY1
            End If
        End With

        xPt.X = iX2 - VP.Left                                                       'XPt is screen translation of iX, iY
        xPt.Y = VP.CP.Y * 2 - iY2 - VP.Top

        grX2 = CSng(xPt.X * VP.Scale)                                               'get scale of the second point
        grY2 = CSng(xPt.Y * VP.Scale)
        With vExtents
            If (.mP.X + .mP.Y + .pP.X + .pP.Y) = 0 Then
                .mP.X = grX2                                                        'reset extents on first pass
                .pP.X = grX2
                .mP.Y = grY2
                .pP.Y = grY2
            Else
                If grX2 < .mP.X Then .mP.X = grX2                                   'update extents
                If grX2 > .pP.X Then .pP.X = grX2
                If grY2 < .mP.Y Then .mP.Y = grY2
                If grY2 > .pP.Y Then .pP.Y = grY2
            End If
        End With
        Exit Sub
    End Sub

    ''' <summary>
    ''' Fits the view around the text objects' extents with a 2% border, then redraws. With no text
    ''' objects it falls back to the default view. SelectedOnly fits only the selection, and uses
    ''' all objects when nothing is selected.
    ''' </summary>
    Public Sub ZoomWindowExtents(ByRef VP As dViewport, ByRef Pic1 As PictureBox, Optional SelectedOnly As Boolean = False)
        ' The Nothing test must come before UBound, which cannot be read from a Nothing array.
        If IsNothing(TObjects) = True Then                                          'no objects loaded so reset the Viewport
            ResetViewport(VP, Pic1)
            DrawViewport(VP, Pic1)
            Exit Sub
        End If
        If UBound(TObjects) = 0 Then                                                'No objects loaded so reset the Viewport
            ResetViewport(VP, Pic1)
            DrawViewport(VP, Pic1)
            Exit Sub
        End If

        '!!!!!!!  Find the Extents of all of the objects in the gFile structure
        If SelectedOnly = False Or GetSelectionCount() = 0 Then GetTextExtents(False) Else GetTextExtents(True)
        'get global extents for all objects

        VP.pxWidth = Pic1.Width                                                     'set updated pixel values
        VP.pxHeight = Pic1.Height
        VP.VP.X = CDbl(Pic1.Width) / 2                                              'reset viewport center to the new pic size
        VP.VP.Y = CDbl(Pic1.Height) / 2

        Dim tS As Double
        Dim rS1, rS2 As Double
        rS1 = Math.Abs(gExtents.pP.X - gExtents.mP.X) * 1.02                        'find the scale changes to fill the big box (2% border)
        rS2 = Math.Abs(gExtents.pP.Y - gExtents.mP.Y) * 1.02                        'find the scale changes to fill the big box (2% border)
        ' Uses the smaller of the two fits. Example: extents of 100 x 50 in an 800 x 600 box give
        ' a height fit of 600 / 51 = 11.76. Since 102 * 11.76 exceeds 800, the scale becomes 800 /
        ' 102 = 7.84 and the view is 102 x 76.5 units. A zero-height extent gives an infinite
        ' height scale, which the width test then replaces.
        tS = Pic1.Height / rS2                                                      'set scale to max height
        If rS1 * tS > Pic1.Width Then tS = Pic1.Width / rS1                         'if too wide then reset scale to max width
        VP.Height = CSng(Pic1.Height / tS)                                          'set viewer height to Pic1 pixel height at calculated rS
        VP.Width = CSng(Pic1.Width / tS)                                            'set viewer width to Pic1 pixel width at calculated rS

        ' CP is set first and Left and Top are derived from it, which keeps Top = CP.Y - Height /
        ' 2 as GrTranslate requires.
        VP.CP.X = CSng((gExtents.mP.X + gExtents.pP.X) / 2)                         'set viewport center from scaled extents
        VP.CP.Y = CSng((gExtents.mP.Y + gExtents.pP.Y) / 2)                         'set viewport center from scaled extents
        VP.Left = VP.CP.X - VP.Width / 2                                            'set viewport left and top coords
        VP.Right = VP.Left + VP.Width                                               'set viewport right edge coord
        VP.Top = VP.CP.Y - VP.Height / 2
        VP.Bottom = VP.Top + VP.Height
        VP.Scale = CSng(tS)                                                         'set viewport scale

        ' Geometry units per pixel, the reciprocal of Scale.
        VP.PixelScale = VP.Width / VP.pxWidth                                       'pixel scale for geometry conditioning
        ShowExtents(gExtents)
        DrawViewport(VP, Pic1)
    End Sub


    ''' <summary>
    ''' Writes the extents to the status bar through the shared MsgM string. Sizes use absolute
    ''' differences, so swapped bounds still show as positive.
    ''' </summary>
    Public Sub ShowExtents(iExtents As dExtents)
        MsgM = ""
        MsgM = MsgM & "(-X = " & RegionalFormat(iExtents.mP.X, vF)
        MsgM = MsgM & ", +X = " & RegionalFormat(iExtents.pP.X, vF)
        MsgM = MsgM & ", -Y = " & RegionalFormat(iExtents.mP.Y, vF)
        MsgM = MsgM & ", +Y = " & RegionalFormat(iExtents.pP.Y, vF)
        MsgM = MsgM & ") Width, Height = " & RegionalFormat(Math.Abs(iExtents.pP.X - iExtents.mP.X), vF)
        MsgM = MsgM & ", " & RegionalFormat(Math.Abs(iExtents.pP.Y - iExtents.mP.Y), vF)
        frmMain.SetStatusBarMessage(MsgM)
    End Sub

    ''' <summary>
    ''' Zooms to a window whose minimum corner is (ZoomCX, ZoomCY); CP is that corner plus half the
    ''' window. The window's limiting side fills the box, and the other side is widened to the box's
    ''' aspect ratio. Example: a 10 x 10 window in an 800 x 600 box becomes 13.33 x 10 units at
    ''' Scale 60. Errors fall back to ResetViewport.
    ''' </summary>
    Public Sub SetScale(ByRef VP As dViewport, Pic1 As PictureBox, ZoomCX As Single, ZoomCY As Single, ZoomW As Single, ZoomH As Single)
        On Error GoTo ResetView
        ' A zero-size window leaves the view unchanged. A single zero side becomes 0.001 so that
        ' the ratio test below can divide.
        If ZoomW = 0 And ZoomH = 0 Then Exit Sub
        If ZoomW = 0 Then ZoomW = 0.001
        If ZoomH = 0 Then ZoomH = 0.001
        Dim rr As Double
        If ZoomW / ZoomH < VP.pxWidth / VP.pxHeight Then
            rr = CDbl(Pic1.Width) / CDbl(Pic1.Height)
            VP.Height = ZoomH
            VP.Width = CSng(ZoomH * rr)
        Else
            rr = CDbl(Pic1.Height) / CDbl(Pic1.Width)
            VP.Width = ZoomW
            VP.Height = CSng(ZoomW * rr)
        End If
        VP.CP.X = CSng(ZoomCX + ZoomW * 0.5)
        VP.CP.Y = CSng(ZoomCY + ZoomH * 0.5)
        VP.Left = CSng(VP.CP.X - VP.Width * 0.5)
        VP.Top = CSng(VP.CP.Y - VP.Height * 0.5)
        VP.Right = VP.Left + VP.Width
        VP.Bottom = VP.Top + VP.Height
        VP.pxWidth = Pic1.Width
        VP.pxHeight = Pic1.Height
        VP.Scale = CSng(Pic1.Width) / VP.Width
        VP.PixelScale = VP.Width / VP.pxWidth
        VP.VP.X = CSng(Pic1.Width * 0.5)
        VP.VP.Y = CSng(Pic1.Height * 0.5)
        Exit Sub
ResetView:
        ResetViewport(VP, Pic1)
    End Sub

    ''' <summary>
    ''' Refits the current Width and Height to the box's aspect ratio about the existing CP, using
    ''' the same side rule as above. Errors fall back to ResetViewport.
    ''' </summary>
    Public Sub SetScale(ByRef VP As dViewport, Pic1 As PictureBox)
        Dim rr As Double
        On Error GoTo ResetView
        Dim ZoomW As Single = VP.Width
        Dim ZoomH As Single = VP.Height
        If ZoomW / ZoomH < VP.pxWidth / VP.pxHeight Then
            rr = CDbl(Pic1.Width) / CDbl(Pic1.Height)
            VP.Height = ZoomH
            VP.Width = CSng(ZoomH * rr)
        Else
            rr = CDbl(Pic1.Height) / CDbl(Pic1.Width)
            VP.Width = ZoomW
            VP.Height = CSng(ZoomW * rr)
        End If
        VP.Left = CSng(VP.CP.X - VP.Width * 0.5)
        VP.Top = CSng(VP.CP.Y - VP.Height * 0.5)
        VP.Right = VP.Left + VP.Width
        VP.Bottom = VP.Top + VP.Height
        VP.pxWidth = Pic1.Width
        VP.pxHeight = Pic1.Height
        VP.Scale = CSng(Pic1.Width) / VP.Width
        VP.PixelScale = VP.Width / VP.pxWidth
        VP.VP.X = CSng(Pic1.Width * 0.5)
        VP.VP.Y = CSng(Pic1.Height * 0.5)
        Exit Sub
ResetView:
        ResetViewport(VP, Pic1)
    End Sub


    ''' <summary>
    ''' Divides the view size by zFactor, so values above 1 zoom in. (X, Y) keeps its proportional
    ''' place in the view. When either coordinate is 0 the zoom is about CP instead, so a point
    ''' lying on an axis also zooms about the centre. Errors fall back to ResetViewport.
    ''' </summary>
    Public Sub CalcZoom(ByRef VP As dViewport, Pic1 As PictureBox, zFactor As Single, Optional X As Single = 0, Optional Y As Single = 0)
        On Error GoTo ResetView
        Dim kPt As New dPoint
        Dim tWidth As Double = VP.Width / zFactor
        Dim tHeight As Double = VP.Height / zFactor
        ' Example: Left = 0, Width = 10 and X = 2.5 give 0.25. At zFactor 2 the new Width is 5 and
        ' Left = 2.5 - 1.25 = 1.25, leaving X a quarter of the way across.
        kPt.X = (X - VP.Left) / VP.Width
        kPt.Y = (Y - VP.Top) / VP.Height                                            'find steady point (X, Y) proportion of width and height
        ' Size limits come from the extents' diagonal. The minimum is diagonal / 200, but not
        ' below 0.02. The maximum is diagonal * 20, capped at 16383, and is also 16383 when the
        ' diagonal is 0. Example: a diagonal of 100 allows 0.5 to 2000 units. A zFactor of 0 gives
        ' an infinite size, which the upper limit cuts back.
        Dim bx As Double = GetDistance(gExtents.mP, gExtents.pP) * 20
        Dim sx As Double = GetDistance(gExtents.mP, gExtents.pP) / 200
        If bx > 16383 Then bx = 16383
        If bx = 0 Then bx = 16383
        If sx < 0.02 Then sx = 0.02
        If tWidth < sx Then                                                         'if scale is out of bounds then adjust back to limit
            tWidth = sx
            ' Clamping one side rescales the other by the view's existing aspect ratio, read
            ' before Width and Height are replaced.
            tHeight = (VP.Height / VP.Width) * tWidth
        End If
        If tWidth > bx Then
            tWidth = bx
            tHeight = VP.Height / VP.Width * tWidth
        End If
        If tHeight < sx Then
            tHeight = sx
            tWidth = VP.Width / VP.Height * tHeight
        End If
        If tHeight > bx Then
            tHeight = bx
            tWidth = VP.Width / VP.Height * tHeight
        End If
        VP.Width = CSng(tWidth)                                                     'use new scale values
        VP.Height = CSng(tHeight)
        If X <> 0 And Y <> 0 Then
            VP.Left = CSng(X - tWidth * kPt.X)                                      'rescale keeping (X, Y) the same
            VP.Top = CSng(Y - tHeight * kPt.Y)
        Else
            VP.Left = CSng(VP.CP.X - tWidth * 0.5)                                  'rescale to center
            VP.Top = CSng(VP.CP.Y - tHeight * 0.5)
        End If
        VP.Right = VP.Left + VP.Width
        VP.Bottom = VP.Top + VP.Height

        VP.pxWidth = Pic1.Width                                                     'set updated pixel values
        VP.pxHeight = Pic1.Height
        VP.Scale = CSng(Pic1.Width) / VP.Width
        VP.PixelScale = VP.Width / VP.pxWidth

        ' CP is recomputed from the new Left and Top so the GrTranslate Y mapping stays
        ' consistent.
        VP.CP.X = VP.Left + VP.Width / 2
        VP.CP.Y = VP.Top + VP.Height / 2
        VP.VP.X = CSng(Pic1.Width / 2)                                              'reset viewport center to the new pic size
        VP.VP.Y = CSng(Pic1.Height / 2)
        Exit Sub
ResetView:
        ResetViewport(VP, Pic1)
    End Sub

    ''' <summary>
    ''' Left, Right, Top and Bottom are geometry coordinates, not pixels, since GrTranslate
    ''' subtracts Left from X before scaling. Top is the smallest visible geometry Y and maps to the
    ''' bottom pixel row.
    ''' </summary>
    Public Structure dViewport
        Public Left As Single           'left screen coord
        Public Right As Single          'right screen coord
        Public Top As Single            'top screen coord
        Public Bottom As Single         'bottom screen coord
        Public Width As Single          'width of the viewport in geometry units
        Public Height As Single         'height of the viewport in geometry units
        Public pxWidth As Single        'pixel width of the display area
        Public pxHeight As Single       'pixel height of the display area
        ''' <summary>
        ''' Scale and PixelScale are reciprocals and must be updated together whenever Width
        ''' changes.
        ''' </summary>
        Public Scale As Single          'pixels per geometry unit
        Public PixelScale As Single     'geometry units per screen pixel
        ''' <summary>
        ''' CP is the geometry centre; VP is the pixel centre of the box.
        ''' </summary>
        Public CP As sPoint             'center point
        Public VP As sPoint             'screen center point
    End Structure


End Module
