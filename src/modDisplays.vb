' Persists window bounds and toolbar placement in the per-user settings store, under application
' StickFont.v3 and section Display, keyed by the lowercased control name plus a suffix. Alongside
' the bounds it stores the display count and the summed width and height of all screens.
' RestoreFormPosition loads those into module fields. Both restore and save compare them with the
' current screens and fall back to built-in default positions when the display setup has changed.
' RestoreFormPosition is expected to run before SaveFormPosition for a form, since the save check
' reads the fields the restore filled.
Option Strict On
Option Explicit On
Module modDisplays
    ''' <summary>
    ''' Display layout as last saved. These are all 0 until RestoreFormPosition runs, so a save
    ''' without a prior restore sees a changed layout and stores defaults.
    ''' </summary>
    Private lastNumDisplays As Integer
    Private lastTWidth As Integer
    Private lastTHeight As Integer

    Public Sub RestoreFormPosition(ByRef myForm As Form)

        Dim key As String
        Dim fLeft As String
        Dim fTop As String
        Dim fWidth As String
        Dim fHeight As String
        Dim xMax As Integer
        Dim yMax As Integer
        Dim xT As Integer
        Dim yT As Integer
        key = myForm.Name.ToLower
        xMax = Screen.PrimaryScreen.Bounds.Width
        yMax = Screen.PrimaryScreen.Bounds.Height
        xT = 0
        yT = 0
        ' Widths and heights are summed over all screens whatever their arrangement: two 1920x1080
        ' screens give 3840 and 2160.
        For Each myScreen As Screen In Screen.AllScreens
            xT += myScreen.Bounds.Width
            yT += myScreen.Bounds.Height
        Next

        ' Val turns a non-numeric value into 0. When nothing is stored, the current values serve
        ' as defaults, so a first run sees no change.
        lastNumDisplays = CInt(Val(GetSetting("StickFont.v3", "Display", "Number of displays", Screen.AllScreens.Length.ToString)))
        lastTWidth = CInt(Val(GetSetting("StickFont.v3", "Display", "Width", xT.ToString)))
        lastTHeight = CInt(Val(GetSetting("StickFont.v3", "Display", "Height", yT.ToString)))

        fLeft = GetSetting("StickFont.v3", "Display", key & "_left", "")
        fTop = GetSetting("StickFont.v3", "Display", key & "_top", "")
        fWidth = GetSetting("StickFont.v3", "Display", key & "_width", "")
        fHeight = GetSetting("StickFont.v3", "Display", key & "_height", "")

        ' A single missing bound discards all four and takes the defaults.
        If fLeft = "" Or fTop = "" Or fWidth = "" Or fHeight = "" Then
            GetDefaultFormPosition(myForm, fLeft, fTop, fWidth, fHeight)
        End If

        ' Fewer screens than before, or any change in total width or height, replaces the saved
        ' bounds with defaults so a window is not placed where a screen no longer exists.
        If Screen.AllScreens.Length < lastNumDisplays Or xT <> lastTWidth Or yT <> lastTHeight Then GetDefaultFormPosition(myForm, fLeft, fTop, fWidth, fHeight)

        myForm.Left = CInt(fLeft)
        myForm.Top = CInt(fTop)
        myForm.Width = CInt(fWidth)
        myForm.Height = CInt(fHeight)

    End Sub
    Public Sub SaveFormPosition(ByRef myForm As Form)

        Dim key As String
        Dim fLeft As String
        Dim fTop As String
        Dim fWidth As String
        Dim fHeight As String
        Dim xMax As Integer
        Dim yMax As Integer
        Dim xT As Integer
        Dim yT As Integer
        key = myForm.Name.ToLower
        fLeft = myForm.Left.ToString
        fTop = myForm.Top.ToString
        fWidth = myForm.Width.ToString
        fHeight = myForm.Height.ToString

        xMax = Screen.PrimaryScreen.Bounds.Width
        yMax = Screen.PrimaryScreen.Bounds.Height
        xT = 0
        yT = 0
        For Each myScreen As Screen In Screen.AllScreens
            xT += myScreen.Bounds.Width
            yT += myScreen.Bounds.Height
        Next
        ' The current screen layout is stored before the checks below, so it is updated even when
        ' the bounds are not.
        SaveSetting("StickFont.v3", "Display", "Number of displays", Screen.AllScreens.Length.ToString)
        SaveSetting("StickFont.v3", "Display", "Width", xT.ToString)
        SaveSetting("StickFont.v3", "Display", "Height", yT.ToString)

        ' After a layout change, the defaults are written whatever the window state; otherwise a
        ' minimized or maximized form leaves the previously saved normal bounds untouched.
        If Screen.AllScreens.Length < lastNumDisplays Or xT <> lastTWidth Or yT <> lastTHeight Then
            GetDefaultFormPosition(myForm, fLeft, fTop, fWidth, fHeight)
        Else
            If myForm.WindowState = FormWindowState.Minimized Then Exit Sub
            If myForm.WindowState = FormWindowState.Maximized Then Exit Sub
        End If
        SaveSetting("StickFont.v3", "Display", key & "_left", fLeft)
        SaveSetting("StickFont.v3", "Display", key & "_width", fWidth)
        SaveSetting("StickFont.v3", "Display", key & "_top", fTop)
        SaveSetting("StickFont.v3", "Display", key & "_height", fHeight)

    End Sub
    Public Sub RestoreToolbarLayout(ByRef myToolStrip As ToolStrip)
        Dim key As String
        key = myToolStrip.Name.ToLower
        ' Dock is stored as its integer DockStyle value, and each key falls back to the toolbar's
        ' current value when absent.
        myToolStrip.Dock = CType(GetSetting("StickFont.v3", "Display", key & "_dock", CInt(myToolStrip.Dock).ToString), DockStyle)
        myToolStrip.Top = CInt(GetSetting("StickFont.v3", "Display", key & "_top", myToolStrip.Top.ToString))
        myToolStrip.Left = CInt(GetSetting("StickFont.v3", "Display", key & "_left", myToolStrip.Left.ToString))
    End Sub
    Public Sub SaveToolbarLayout(ByRef myToolStrip As ToolStrip)
        Dim key As String
        key = myToolStrip.Name.ToLower
        SaveSetting("StickFont.v3", "Display", key & "_dock", CInt(myToolStrip.Dock).ToString)
        SaveSetting("StickFont.v3", "Display", key & "_left", myToolStrip.Left.ToString)
        SaveSetting("StickFont.v3", "Display", key & "_top", myToolStrip.Top.ToString)
    End Sub
    Private Sub GetDefaultFormPosition(ByRef myForm As Form, ByRef fLeft As String, ByRef fTop As String, ByRef fWidth As String, ByRef fHeight As String)
        Dim xMax As Integer
        Dim yMax As Integer
        xMax = Screen.PrimaryScreen.Bounds.Width
        yMax = Screen.PrimaryScreen.Bounds.Height

        ' Four forms have fixed layouts sized from the primary screen. On 1920x1080, frmmain gets
        ' left 500, top 10, width 1415 and height 1030, and frmlayers gets height 1080 - 396 =
        ' 684.
        Select Case myForm.Name.ToLower
            Case "frmobjectproperties"
                fLeft = "10"
                fTop = "10"
                fWidth = "339"
                fHeight = "352"
            Case "frmlayers"
                fLeft = "10"
                fTop = "356"
                fWidth = "339"
                fHeight = CStr(yMax - (326 + 70))
            Case "frmedit"
                fLeft = "10"
                fTop = "10"
                fWidth = "500"
                fHeight = CStr(yMax - 50)
            Case "frmmain"
                fLeft = "500"
                fTop = "10"
                fWidth = CStr(xMax - 505)
                fHeight = CStr(yMax - 50)
            Case Else
                ' Any other form is centered on the primary screen at its current size. The
                ' division yields a Double, so a 401-wide form on a 1920-wide screen gives 759.5,
                ' which CInt in RestoreFormPosition rounds to the even 760.
                fLeft = CStr(((xMax / 2) - (myForm.Width / 2)))
                fTop = CStr(((yMax / 2) - (myForm.Height / 2)))
                fWidth = myForm.Width.ToString
                fHeight = myForm.Height.ToString
        End Select
    End Sub
End Module
