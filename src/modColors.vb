' Converts colors between System.Drawing.Color, packed 24-bit Long values laid out as R*65536 +
' G*256 + B, "&hRRGGBB&" hex strings and lettered R/G/B text, and applies the user's theme colors
' to the main window and any open dialogs. The conversion functions share that one packing, so a
' Long built by ColorToLong or ColorRGBToLong splits back into the same components through
' ColorToRGB, LongToColor or SameColor. GetColorIndex uses SameColor to match a packed color
' against the DXFColors entries 0 to 255. ApplyThemeColors reads four PREFS theme values in turn,
' converts each with LongToColor and assigns it to controls, touching a dialog only when
' FormLoaded reports it.
Option Explicit On

Imports System.Math

Module modColors

#Region "ColorConversion"
    'http://www.vbforums.com/showthread.php?281700-Convert-Color-to-HEX
    Public Function ColorToHex(ByVal iColor As Color) As String

        Dim loString As String

        ' Builds "&h", then two hex digits each for red, green and blue, then a trailing "&";
        ' R=255, G=8, B=0 gives "&hFF0800&". Alpha is dropped.
        ColorToHex = "&h"

        ' Hex returns a single digit for values below 16, so a leading zero keeps every component
        ' exactly two digits wide; without it R=8, G=255 and R=143, G=15 would both start "&h8FF".
        loString = Hex(iColor.R)
        If (loString.Length = 2) Then
            ColorToHex = ColorToHex & loString
        Else
            ColorToHex = ColorToHex & "0" & loString
        End If

        loString = Hex(iColor.G)
        If (loString.Length = 2) Then
            ColorToHex = ColorToHex & loString
        Else
            ColorToHex = ColorToHex & "0" & loString
        End If

        loString = Hex(iColor.B)
        If (loString.Length = 2) Then
            ColorToHex = ColorToHex & loString
        Else
            ColorToHex = ColorToHex & "0" & loString
        End If

        ColorToHex = ColorToHex & "&"

    End Function
    'Get dialog color as long value
    Public Function ColorToLong(ByVal iColor As Color) As Long

        ' The function's return variable starts at 0, so the three sums put R in bits 16-23, G in
        ' bits 8-15 and B in bits 0-7; R=1, G=2, B=3 gives 65536 + 512 + 3 = 66051. Alpha is
        ' ignored and the result never exceeds 16777215.
        ColorToLong = ColorToLong + (CLng(iColor.R) * 65536)
        ColorToLong = ColorToLong + (CLng(iColor.G) * 256)
        ColorToLong = ColorToLong + (CLng(iColor.B))

    End Function
    'Get Dialog RGB Values
    Public Sub ColorToRGB(ByVal iColor As Color, ByRef iR As Integer, ByRef iG As Integer, ByRef iB As Integer)

        ' Byte components widen into the Integer outputs; alpha is not returned.
        iR = iColor.R
        iG = iColor.G
        iB = iColor.B

    End Sub
    'Get RGB Values
    Public Sub ColorToRGB(ByVal iColor As Long, ByRef iR As Integer, ByRef iG As Integer, ByRef iB As Integer)

        ' Each mask keeps one byte and the division shifts it down; the masked value is an exact
        ' multiple of the divisor, so CInt receives a whole number and nothing is rounded. For
        ' 66051: 65536/65536 = 1, 512/256 = 2, B = 3. Bits above the low 24 are discarded.
        iR = CInt((iColor And &HFF0000) / CDbl(65536))
        iG = CInt((iColor And &HFF00&) / CDbl(256))
        iB = CInt((iColor And &HFF))

    End Sub
    'Compare 2 colors
    Public Function SameColor(ByVal iColor1 As Long, ByVal iColor2 As Long) As Boolean

        ' Both values pass through ColorToRGB, so only their low 24 bits are compared; &H1000005
        ' and &H5 count as the same color.
        Dim R1 As Integer 'Red component
        Dim G1 As Integer 'Green component
        Dim B1 As Integer 'Blue component
        Dim R2 As Integer 'Red component
        Dim G2 As Integer 'Green component
        Dim B2 As Integer 'Blue component

        'Get object color
        Call ColorToRGB(iColor1, R1, G1, B1)
        Call ColorToRGB(iColor2, R2, G2, B2)

        'Compare colors
        If (R1 = R2) And (G1 = G2) And (B1 = B2) Then
            SameColor = True
        Else
            SameColor = False
        End If

    End Function
    'Get color from double
    Public Function DoubleToColor(ByVal iValue As Double) As Color

        Dim loR As Integer
        Dim loG As Integer
        Dim loB As Integer

        Dim loLongColor As Long

        ' CLng rounds to the nearest whole number with halves going to the even neighbour, so
        ' 255.5 becomes 256 (green 1, blue 0); a Double outside the Long range raises
        ' OverflowException before any split.
        loLongColor = CLng(iValue)

        ' Same byte split as ColorToRGB; Color.FromArgb with three arguments produces a fully
        ' opaque color.
        loR = CInt((loLongColor And &HFF0000) / CDbl(65536))
        loG = CInt((loLongColor And &HFF00&) / CDbl(256))
        loB = CInt((loLongColor And &HFF))

        DoubleToColor = Color.FromArgb(loR, loG, loB)

    End Function
    'Get color from long
    Public Function LongToColor(ByVal iValue As Long) As Color

        Dim loR As Integer
        Dim loG As Integer
        Dim loB As Integer

        Dim loLongColor As Long

        ' Same split as DoubleToColor without the rounding step; 16711680 (&HFF0000) gives opaque
        ' pure red.
        loLongColor = iValue

        loR = CInt((loLongColor And &HFF0000) / CDbl(65536))
        loG = CInt((loLongColor And &HFF00&) / CDbl(256))
        loB = CInt((loLongColor And &HFF))

        LongToColor = Color.FromArgb(loR, loG, loB)

    End Function
    Public Function HexToColor(ByVal iString As String) As Color
        Dim lcV As Double
        Dim R As Integer
        Dim G As Integer
        Dim B As Integer

        ' Val reads the leading numeric part of the string and understands the &H prefix; text it
        ' cannot read yields 0, so the result is black rather than an error.
        lcV = Val(iString)

        ' Any bits of the parsed value above the low 24 are masked away here, just as in
        ' LongToColor.
        R = CInt((CLng(lcV) And &HFF0000) / CDbl(65536))
        G = CInt((CLng(lcV) And &HFF00&) / CDbl(256))
        B = CInt((CLng(lcV) And &HFF))

        HexToColor = Color.FromArgb(R, G, B)
    End Function
    Public Function GetColorIndex(ByVal iColor As Long) As Long

        Dim loCIndex As Long

        ' This 0 never survives: the loop either stores the matching index or the check below
        ' replaces it with -1.
        GetColorIndex = 0

        For loCIndex = 0 To 255
            ' Linear search in index order, so when several DXFColors entries match, the lowest
            ' index is returned.
            If (SameColor(iColor, DXFColors(CInt(loCIndex)))) Then
                GetColorIndex = loCIndex
                Exit For
            End If
        Next loCIndex

        ' Exit For leaves loCIndex at the match (at most 255); only a loop that ran to completion
        ' leaves it at 256, which signals no match.
        If (loCIndex > 255) Then
            GetColorIndex = -1
        End If

    End Function

    Public Function ColorRGBToLong(ByVal iString As String) As Long
        Dim lcK As Integer, lcR As Double, lcG As Double, lcB As Double, lcS As String
        ' Upper-casing lets lower-case letters match too. InStr gives the 1-based position of the
        ' first occurrence of each letter, or 0 when absent, in which case that component stays 0;
        ' otherwise the value GetValue returns for that position is clamped to 0..255.
        lcS = iString.ToUpper
        lcR = 0 : lcG = 0 : lcB = 0
        lcK = InStr(lcS, "R") : If lcK > 0 Then lcR = GetValue(lcS, lcK)
        If lcR < 0 Then lcR = 0
        If lcR > 255 Then lcR = 255

        lcK = InStr(lcS, "G") : If lcK > 0 Then lcG = GetValue(lcS, lcK)
        If lcG < 0 Then lcG = 0
        If lcG > 255 Then lcG = 255

        lcK = InStr(lcS, "B") : If lcK > 0 Then lcB = GetValue(lcS, lcK)
        If lcB < 0 Then lcB = 0
        If lcB > 255 Then lcB = 255

        ' Packs like ColorToLong, but the components are Double, so each addition is converted
        ' back to Long on assignment. If GetValue returns 255, 128 and 0, the result is 16711680 +
        ' 32768 = 16744448.
        ColorRGBToLong = 0
        ColorRGBToLong += lcR * 65536
        ColorRGBToLong += lcG * 256
        ColorRGBToLong += lcB
    End Function

#End Region

#Region "ChangeColors"
#Region "New"
    Public Sub ApplyThemeColors()
        ' One lcColor is reused for four passes in a fixed order: clThemeColor1 for form and tool
        ' strip container backgrounds, clThemeColor2 for menus, toolbars, buttons, sliders and
        ' status bars, clThemeColor3 for tab pages, clThemeTextColor for fore colors. frmMain is
        ' changed unconditionally; any other form not loaded at the time of the call is left
        ' untouched.
        Dim lcColor As Color

        'Edit Frame
        lcColor = LongToColor(PREFS.clThemeColor1)
        ' All four edge panels of the tool strip container are set as well as the container
        ' itself, so docked toolbars sit on the same background on every side.
        With frmMain
            .tbContainer.BackColor = lcColor
            .tbContainer.TopToolStripPanel.BackColor = lcColor
            .tbContainer.LeftToolStripPanel.BackColor = lcColor
            .tbContainer.RightToolStripPanel.BackColor = lcColor
            .tbContainer.BottomToolStripPanel.BackColor = lcColor
        End With

        'Dialogs without panels
        If FormLoaded(FrmColorPicker) Then FrmColorPicker.BackColor = lcColor
        If FormLoaded(frmSplash) Then frmSplash.BackColor = lcColor
        If FormLoaded(FrmPrintPreview) Then FrmPrintPreview.BackColor = lcColor
        If FormLoaded(frmPrinterSetup) Then frmPrinterSetup.BackColor = lcColor
        If FormLoaded(FrmGCodeExport) Then FrmGCodeExport.BackColor = lcColor
        If FormLoaded(frmLayers) Then frmLayers.BackColor = lcColor
        If FormLoaded(frmProgress) Then frmProgress.BackColor = lcColor
        If FormLoaded(FrmNLMSetup) Then FrmNLMSetup.BackColor = lcColor
        If FormLoaded(FrmFontManager) Then FrmFontManager.BackColor = lcColor
        If FormLoaded(FrmTextSettings) Then FrmTextSettings.BackColor = lcColor
        If FormLoaded(frm3DConnexionSetup) Then frm3DConnexionSetup.BackColor = lcColor

        'Dialogs with panels and frames...nasty
        If FormLoaded(FrmPreferences) Then
            ' btnRestoreDefaultColors takes the background color, unlike btnOk on the same form,
            ' which gets the button color in the next pass.
            With FrmPreferences
                .BackColor = lcColor
                .btnRestoreDefaultColors.BackColor = lcColor
            End With
        End If

        'UI Color
        lcColor = LongToColor(PREFS.clThemeColor2)
        With frmMain
            .MainMenu.BackColor = lcColor
            .tbFile.BackColor = lcColor
            .tbEdit.BackColor = lcColor
            .tbView.BackColor = lcColor
            .sBar.BackColor = lcColor
            ' Because this follows the sBar assignment, any color SetEditFlag sets on frmMain with
            ' the current ProjectEditFlag overrides the theme color.
            .SetEditFlag(ProjectEditFlag)
        End With

        If FormLoaded(FrmGCodeExport) Then
            With FrmGCodeExport
                ' MainMenuStrip must be assigned on FrmGCodeExport; if it is Nothing this property
                ' access throws NullReferenceException.
                .MainMenuStrip.BackColor = lcColor
                .BtnCancel.BackColor = lcColor
                .BtnOk.BackColor = lcColor
            End With
        End If

        If FormLoaded(FrmPreferences) Then
            With FrmPreferences
                .sldPickDistance.BackColor = lcColor
                .sldPointMarkerSize.BackColor = lcColor
                .btnOk.BackColor = lcColor
            End With
        End If

        If FormLoaded(frm3DConnexionSetup) Then
            With frm3DConnexionSetup
                .sldAxis1.BackColor = lcColor
                .sldAxis2.BackColor = lcColor
                .sldAxis3.BackColor = lcColor
                .sldAxis4.BackColor = lcColor
                .sldAxis5.BackColor = lcColor
                .btnApply.BackColor = lcColor
                .btnCancel.BackColor = lcColor
                .btnDefaults.BackColor = lcColor
                .btnOk.BackColor = lcColor
            End With
        End If

        If FormLoaded(frmLayers) Then
            frmLayers.ToolStrip1.BackColor = lcColor
        End If

        If FormLoaded(FrmTextSettings) Then
            With FrmTextSettings
                .Slider1.BackColor = lcColor
                .Slider2.BackColor = lcColor
                .Slider3.BackColor = lcColor
            End With
        End If

        If FormLoaded(FrmFontManager) Then
            With FrmFontManager
                .MenuStrip1.BackColor = lcColor
                .StatusStrip1.BackColor = lcColor
            End With
        End If

        If FormLoaded(FrmColorPicker) Then
            With FrmColorPicker
                .btnCancel.BackColor = lcColor
                .btnCustomColor.BackColor = lcColor
                .btnOk.BackColor = lcColor
            End With
        End If

        If FormLoaded(frmSplash) Then
            With frmSplash
                .cmd1.BackColor = lcColor
                .cmd2.BackColor = lcColor
                .cmd3.BackColor = lcColor
            End With
        End If

        If FormLoaded(FrmNLMSetup) Then
            With FrmNLMSetup
                .btnCancel.BackColor = lcColor
                .btnOk.BackColor = lcColor
            End With
        End If

        If FormLoaded(frmPrinterSetup) Then
            With frmPrinterSetup
                .btnOk.BackColor = lcColor
                .btnCancel.BackColor = lcColor
            End With
        End If

        If FormLoaded(FrmPrintPreview) Then
            With FrmPrintPreview
                .btnPrint.BackColor = lcColor
                .btnPrinterSetup.BackColor = lcColor
                .btnSave.BackColor = lcColor
                .btnCancel.BackColor = lcColor
                .sBar.BackColor = lcColor
            End With
        End If

        If FormLoaded(frmProgress) Then
            With frmProgress
                .btnCancel.BackColor = lcColor
            End With
        End If

        'Line and Border
        lcColor = LongToColor(PREFS.clThemeColor3)
        ' Indexed access needs SSTab1 to have at least two pages and FrmGCodeExport.ssTab1 at
        ' least four; a missing page throws ArgumentOutOfRangeException.
        If FormLoaded(FrmPreferences) Then
            With FrmPreferences
                .SSTab1.TabPages(0).BackColor = lcColor
                .SSTab1.TabPages(1).BackColor = lcColor
            End With
        End If

        If FormLoaded(FrmGCodeExport) Then
            With FrmGCodeExport
                .ssTab1.TabPages(0).BackColor = lcColor
                .ssTab1.TabPages(1).BackColor = lcColor
                .ssTab1.TabPages(2).BackColor = lcColor
                .ssTab1.TabPages(3).BackColor = lcColor
            End With
        End If

        'Text and Pen
        lcColor = LongToColor(PREFS.clThemeTextColor)
        With frmMain
            .MainMenu.ForeColor = lcColor
            .sBar.ForeColor = lcColor
        End With

        ' ForeColor is an ambient property in Windows Forms, so child controls that have not set
        ' their own ForeColor follow the form-level value set here and below.
        If FormLoaded(FrmFontManager) Then
            With FrmFontManager
                .ForeColor = lcColor
                ' As in the button pass, MainMenuStrip must be assigned on FrmFontManager or this
                ' access throws NullReferenceException.
                .MainMenuStrip.ForeColor = lcColor
                .StatusStrip1.ForeColor = lcColor
            End With
        End If

        If FormLoaded(FrmGCodeExport) Then
            With FrmGCodeExport
                .ForeColor = lcColor
                .MainMenuStrip.ForeColor = lcColor
            End With
        End If

        If FormLoaded(frmLayers) Then frmLayers.ForeColor = lcColor
        If FormLoaded(FrmColorPicker) Then FrmColorPicker.ForeColor = lcColor
        If FormLoaded(FrmNLMSetup) Then FrmNLMSetup.ForeColor = lcColor
        If FormLoaded(FrmPreferences) Then FrmPreferences.ForeColor = lcColor
        If FormLoaded(frmPrinterSetup) Then frmPrinterSetup.ForeColor = lcColor
        If FormLoaded(FrmPrintPreview) Then FrmPrintPreview.ForeColor = lcColor
        If FormLoaded(frmProgress) Then frmProgress.ForeColor = lcColor
        If FormLoaded(frmSplash) Then frmSplash.ForeColor = lcColor

    End Sub
#End Region
#Region "Old"
    Public Sub ApplyThemeColors_old()
        ' Same four-pass order as ApplyThemeColors but a different control set: frmMain.sBar is
        ' reset to the system control color instead of a theme color, and frmLayers labels receive
        ' the text color one by one instead of through the form's ForeColor.
        Dim lcColor As Color

        'Edit Frame
        lcColor = LongToColor(PREFS.clThemeColor1)
        With frmMain
            .tbContainer.BackColor = lcColor
            .tbContainer.TopToolStripPanel.BackColor = lcColor
            .tbContainer.LeftToolStripPanel.BackColor = lcColor
            .tbContainer.RightToolStripPanel.BackColor = lcColor
            .tbContainer.BottomToolStripPanel.BackColor = lcColor
            .sBar.BackColor = System.Drawing.SystemColors.Control
        End With
        If FormLoaded(FrmGCodeExport) Then FrmGCodeExport.BackColor = lcColor
        If FormLoaded(FrmNLMSetup) Then FrmNLMSetup.BackColor = lcColor
        If FormLoaded(FrmPreferences) Then FrmPreferences.BackColor = lcColor
        If FormLoaded(FrmFontManager) Then FrmFontManager.BackColor = lcColor
        If FormLoaded(FrmTextSettings) Then
            With FrmTextSettings
                .BackColor = lcColor
            End With
        End If
        If FormLoaded(frmLayers) Then
            With frmLayers
                .BackColor = lcColor
            End With
        End If

        'Button Frame
        lcColor = LongToColor(PREFS.clThemeColor2)
        With frmMain
            .MainMenu.BackColor = lcColor
            .tbFile.BackColor = lcColor
            .tbEdit.BackColor = lcColor
            .tbView.BackColor = lcColor
        End With
        If FormLoaded(frmLayers) Then
            With frmLayers
                .ToolStrip1.BackColor = lcColor
                .GroupBox1.BackColor = lcColor
            End With
        End If
        If FormLoaded(FrmFontManager) Then FrmFontManager.MenuStrip1.BackColor = lcColor

        'Line and Border
        lcColor = LongToColor(PREFS.clThemeColor3)
        If FormLoaded((frmMain)) Then
            With frmMain
            End With
        End If
        ' Here the text settings group box and its sliders take the line and border color, whereas
        ' ApplyThemeColors gives the sliders the button color.
        If FormLoaded(FrmTextSettings) Then
            With FrmTextSettings
                .gbTextSettings.BackColor = lcColor
                .Slider1.BackColor = lcColor
                .Slider2.BackColor = lcColor
                .Slider3.BackColor = lcColor
            End With
        End If
        If FormLoaded(FrmPreferences) Then
            FrmPreferences.SSTab1.TabPages(0).BackColor = lcColor
            FrmPreferences.SSTab1.TabPages(1).BackColor = lcColor
        End If
        ' Five tab pages are indexed, so ssTab1 needs at least five pages or the indexer throws
        ' ArgumentOutOfRangeException.
        If FormLoaded(FrmGCodeExport) Then
            FrmGCodeExport.ssTab1.TabPages(0).BackColor = lcColor
            FrmGCodeExport.ssTab1.TabPages(1).BackColor = lcColor
            FrmGCodeExport.ssTab1.TabPages(2).BackColor = lcColor
            FrmGCodeExport.ssTab1.TabPages(3).BackColor = lcColor
            FrmGCodeExport.ssTab1.TabPages(4).BackColor = lcColor
        End If

        'Text and Pen
        lcColor = LongToColor(PREFS.clThemeTextColor)
        With frmMain
            .MainMenu.ForeColor = lcColor
        End With

        'Dialogs with panels and frames...nasty
        If FormLoaded(FrmTextSettings) Then
            With FrmTextSettings
                .gbTextSettings.ForeColor = lcColor
            End With
        End If

        'Dialogs without panels
        If FormLoaded(frmLayers) Then
            ' Each label and the check box is listed explicitly, so a control added to frmLayers
            ' keeps its own fore color under this routine until it is added here.
            With frmLayers
                .Label1.ForeColor = lcColor
                .chkEnableZStep.ForeColor = lcColor
                .lblZRetract.ForeColor = lcColor
                .lblZApproach.ForeColor = lcColor
                .lblZTop.ForeColor = lcColor
                .lblZStep.ForeColor = lcColor
                .lblZDepth.ForeColor = lcColor
                .lblPlungeRate.ForeColor = lcColor
                .lblFeedRate.ForeColor = lcColor
            End With
        End If

    End Sub

#End Region
#End Region

End Module
