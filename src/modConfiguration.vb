''' <summary>
''' Holds the program's user preferences, per-session configuration, printer settings and 3D mouse
''' axis mapping as module-level values, and moves them between memory and the per-user settings
''' store used by GetSetting and SaveSetting. GetDefaultSettings fills in baseline values.
''' LoadProgramSettings then overwrites only the keys it finds non-empty, so calling the defaults
''' before loading leaves missing keys at their defaults rather than at zero or Nothing.
''' SaveProgramSettings writes the same sections and key names back, turning Booleans into numbers
''' and colors into "&amp;H" hex text that the loader parses again. The routines also fill the
''' post-processor values in PosT and the machining defaults in defLayer.
''' </summary>
Module modConfiguration

    Public SpaceNavigatorEnabled As Boolean

    ''' <summary>
    ''' Declared with upper bound 5, so indices 0 to 5 exist. Every sub here uses only 1 to 5, one
    ''' slot per motion (pan left-right, pan up-down, spin, tilt and zoom, following the labels in
    ''' LoadProgramSettings), and slot 0 is never touched in this module.
    ''' </summary>
    Public SPNConfig(5) As SpaceNavigatorType

    ''' <summary>
    ''' One motion's mapping: Axis picks the device axis number, Speed holds a scale value and
    ''' Reversed flips direction. No range is checked for any of them in this module.
    ''' </summary>
    Structure SpaceNavigatorType
        Dim Axis As Integer
        Dim Speed As Integer
        Dim Reversed As Boolean
    End Structure

    ' Any Preferences the User can change are in this structure
    ' Only changed with the mnuEditPreferences - frmPreferences
    Public PREFS As PREFS_TYPE

    ''' <summary>
    ''' The cl fields hold colors as Long numbers, written as hex literals in the defaults, for
    ''' example &amp;HFF0000. ArcResolution, ArcFitTolerance and MaxGapDistance are neither reset,
    ''' loaded nor saved here. MouseWheelDir is loaded and saved but gets no value in
    ''' GetDefaultSettings.
    ''' </summary>
    Structure PREFS_TYPE
        Dim GridX As Double
        Dim GridY As Double
        Dim OrthoAngle As Double
        Dim ArcResolution As Double
        Dim ArcFitTolerance As Double
        Dim PointMarkerSize As Integer
        Dim MaxGapDistance As Double
        Dim PickDistance As Integer
        Dim EnableViewSmoothing As Boolean
        Dim MouseWheelDir As Boolean
        Dim clBackColor As Long
        Dim clZeroColor As Long
        Dim clGrid As Long
        Dim clSelected As Long
        Dim clCrossHair As Long
        Dim clDXF As Long
        Dim clStartPoints As Long
        Dim clEndPoints As Long
        Dim clThemeColor1 As Long
        Dim clThemeColor2 As Long
        Dim clThemeColor3 As Long
        Dim clThemeTextColor As Long
        Dim FanucATAN As Boolean
    End Structure

    'CurCFG stores configuration for current instance of the program (GridON, SnapOn, FontFolders, ...)
    Public CurCFG As CFG_TYPE
    ''' <summary>
    ''' FontFolders round-trips through one stored string, and defText is the starting text record
    ''' set in GetDefaultSettings. The VCarve fields get no default, load or save in this module.
    ''' </summary>
    Structure CFG_TYPE
        Dim GridON As Boolean
        Dim SnapOn As Boolean
        Dim SplitterDistance As Integer
        Dim ViewArcCenters As Boolean
        Dim FontFolders() As String
        Dim defText As TextObject

        Dim VCarveToolType As Integer
        Dim VCarveToolAngle As Double
        Dim VCarveToolDiameter As Double
        Dim VCarveStepLength As Double
        Dim VCarveWhichSide As Integer

    End Structure

    ''' <summary>
    ''' Only Orientation, Color and numCopies are stored and read back. PrinterName and PageSize get
    ''' their values from GetDefaultSettings alone.
    ''' </summary>
    Public AppPrintSettings As AppPrinterSettingsType
    Structure AppPrinterSettingsType
        ' Name of the printer
        Dim PrinterName As String

        ' 1= Portrait, 2= Landscape
        Dim Orientation As Integer

        ' Print color or mono chrome
        Dim Color As Boolean

        ' Number of copies
        Dim numCopies As Integer

        ' Page Size. Height and Width must be switched if the Orientation is Landscape
        Dim PageSize As dPoint
    End Structure

    ' Set the values back to the default, used from the "reset to default" button
    Sub GetDefaultSettings()

        ' Colors are set by their own sub, which can also be called alone to reset only the
        ' colors.
        Call GetDefaultColorSettings()

        ' Only these PREFS fields are reset. The other non-color fields keep whatever they held
        ' before.
        With PREFS
            .GridX = 0.1
            .GridY = 0.1
            .OrthoAngle = 30
            .EnableViewSmoothing = False
            .PointMarkerSize = 3
            .PickDistance = 8
            .FanucATAN = False
        End With

        With CurCFG
            .GridON = True
            .SnapOn = True
            .ViewArcCenters = False
            ' ReDim with bound 1 creates two slots: slot 0 stays Nothing and only slot 1 gets the
            ' Fonts folder under myDataFolder. When saved, Join writes an empty piece for slot 0
            ' followed by the "^M" separator and the path, and Split on load gives back an empty
            ' first entry, so the path stays at index 1.
            ReDim .FontFolders(1)
            .FontFolders(1) = IO.Path.Combine(myDataFolder, "Fonts")

            ' Scaling, Spacing and vSpacing all start at 50, and Height and Radius at 1. FontName
            ' starts empty.
            With .defText
                .Layer = 0
                .Alignment = 3
                .Angle = 0
                .CCWArc = False
                .FontName = ""
                .Height = 1
                .Mirror = 0
                .OnArc = False
                .Radius = 1
                .Scaling = 50
                .Spacing = 50
                .Text = "New Text 1"
                .vSpacing = 50
                .Location = ToPoint(0, 0)
            End With
        End With

        'Default Settings

        'G-Code Post Pro Settings
        With PosT
            ' Output starts with four decimals, the NC file extension and three-axis absolute
            ' moves, with CenterAbsolute and CenterAsR both off. The tool change text ends in the
            ' literal two characters ^M, the same marker used to join font folders.
            .Decimals = 4
            .NCFileExtension = "NC"
            .ThreeAxisOutput = True
            .IncrementalOutput = False
            .CenterAbsolute = False
            .CenterAsR = False
            .CutStartCode = ""
            .CutEndCode = ""
            .GHeader = ""
            .GFooter = ""
            .ToolChangeCode = "(G-Code Output by StickFont)^M"

            ' Block numbering starts at 1, steps by 1 and allows up to 4 digits, with comments
            ' numbered too.
            .NumStyle = 1
            .NumComments = True
            .NumMaxDigits = 4
            .NumFirstBlock = 1
            .NumBlockInc = 1

            .AddSpaces = True
        End With


        'CAM Layer Information (Machining Parameters)
        'Fanuc Style
        With defLayer
            ' The Z heights run down from ZRetract 1 through ZApproach 0.25 and ZTop 0.1 to ZDepth
            ' 0. ZStep 0.1 is set, but EnableZStep is False.
            .EnableZStep = False
            .ZRetract = 1
            .ZApproach = 0.25
            .ZTop = 0.1
            .ZStep = 0.1
            .ZDepth = 0
            .PlungeR = 5
            .FeedR = 25
        End With

        'Setup Default Printer Type
        With AppPrintSettings
            .PrinterName = ""
            .Color = False ' No Color on the plotter
            .numCopies = 1 ' Only one copy of the print
            .Orientation = 1 ' Portrait, Long side up/down
            ' The 8.5 by 11 size is given as width then height, which fits the portrait
            ' Orientation 1 set just above.
            .PageSize = New dPoint(8.5, 11, 0)
        End With

    End Sub

    ''' <summary>
    ''' These Long values are also what LoadProgramSettings keeps for any color key that is missing
    ''' or empty, because each load step assigns only non-empty text. Crosshair and start points
    ''' share &amp;HFF00, and theme colors 2 and 3 share one value.
    ''' </summary>
    Sub GetDefaultColorSettings()
        With PREFS
            .clBackColor = &HFFFFFF
            .clZeroColor = &H3F3F3F
            .clGrid = &H7F7F7F
            .clSelected = &HFF0000
            .clCrossHair = &HFF00
            .clDXF = &HB0B0B0
            .clStartPoints = &HFF00
            .clEndPoints = &HBFBFBF
            .clThemeColor1 = &HCACAB7
            .clThemeColor2 = &HE6E6D8
            .clThemeColor3 = &HE6E6D8
            .clThemeTextColor = &H0
        End With
    End Sub

    ''' <summary>
    ''' Sets all five slots to speed 50 and reverses only the two pan slots. LoadProgramSettings
    ''' does not fall back to these values. It passes its own default string per key (axes 3, 4, 1,
    ''' 0 and 5, speed 20, not reversed), so the values set here last only until the next load.
    ''' </summary>
    Sub GetDefault3DconnexionSettings()

        With SPNConfig(1)
            .Reversed = True
            .Speed = 50
            .Axis = 3
        End With
        With SPNConfig(2)
            .Reversed = True
            .Speed = 50
            .Axis = 5
        End With
        With SPNConfig(3)
            .Reversed = False
            .Speed = 50
            .Axis = 1
        End With
        With SPNConfig(4)
            .Reversed = False
            .Speed = 50
            .Axis = 0
        End With
        With SPNConfig(5)
            .Reversed = False
            .Speed = 50
            .Axis = 4
        End With

    End Sub

    ''' <summary>
    ''' Reads each section key by key with "" as the fallback and assigns only when the result is
    ''' non-empty, so a value already in a field, such as one set by GetDefaultSettings, survives a
    ''' missing key. Booleans come back through Val(...) &lt;&gt; 0, so "-1" as written by
    ''' SaveProgramSettings gives True. At the end, DXFColors is replaced on every call by a fixed
    ''' table of "&amp;H" color strings, which stay as text here.
    ''' </summary>
    Sub LoadProgramSettings()
        Dim strSection As String
        Dim strTemp As String


        'Load Preferences Information
        'Drawing Functions
        strSection = "Preferences_Drawing"

        ' Val reads leading numeric text, always with a period as the decimal point, and returns 0
        ' when the text starts with no digit. For example, "0.25" gives 0.25, "12px" gives 12 and
        ' "abc" gives 0 rather than raising an error.
        strTemp = GetSetting("StickFont.v3", strSection, "Grid X", "")
        If strTemp <> "" Then PREFS.GridX = Val(strTemp)
        strTemp = GetSetting("StickFont.v3", strSection, "Grid Y", "")
        If strTemp <> "" Then PREFS.GridY = Val(strTemp)
        strTemp = GetSetting("StickFont.v3", strSection, "Ortho angle", "")
        If strTemp <> "" Then PREFS.OrthoAngle = Val(strTemp)
        strTemp = GetSetting("StickFont.v3", strSection, "Graphics Smoothing", "")
        If strTemp <> "" Then PREFS.EnableViewSmoothing = (Val(strTemp) <> 0)
        strTemp = GetSetting("StickFont.v3", strSection, "Point marker size", "")
        ' Val returns a Double, and assigning it to this Integer field rounds it, so "3.6" becomes
        ' 4.
        If strTemp <> "" Then PREFS.PointMarkerSize = Val(strTemp)
        strTemp = GetSetting("StickFont.v3", strSection, "Picking distance", "")
        If strTemp <> "" Then PREFS.PickDistance = Val(strTemp)
        strTemp = GetSetting("StickFont.v3", strSection, "Mouse Wheel Reverse", "")
        If strTemp <> "" Then PREFS.MouseWheelDir = (Val(strTemp) <> 0)

        'Preference Colors
        strSection = "Preferences_Colors"

        ' The stored text carries the "&H" prefix added in SaveProgramSettings, and the whole
        ' string, prefix included, goes to Base16To10 to become the Long color.
        strTemp = GetSetting("StickFont.v3", strSection, "Background color", "")
        If strTemp <> "" Then PREFS.clBackColor = Base16To10(strTemp)
        strTemp = GetSetting("StickFont.v3", strSection, "Zero lines color", "")
        If strTemp <> "" Then PREFS.clZeroColor = Base16To10(strTemp)
        strTemp = GetSetting("StickFont.v3", strSection, "Selection color", "")
        If strTemp <> "" Then PREFS.clSelected = Base16To10(strTemp)
        strTemp = GetSetting("StickFont.v3", strSection, "Start points color", "")
        If strTemp <> "" Then PREFS.clStartPoints = Base16To10(strTemp)
        strTemp = GetSetting("StickFont.v3", strSection, "Grid color", "")
        If strTemp <> "" Then PREFS.clGrid = Base16To10(strTemp)
        strTemp = GetSetting("StickFont.v3", strSection, "Crosshair color", "")
        If strTemp <> "" Then PREFS.clCrossHair = Base16To10(strTemp)
        strTemp = GetSetting("StickFont.v3", strSection, "End points color", "")
        If strTemp <> "" Then PREFS.clEndPoints = Base16To10(strTemp)
        strTemp = GetSetting("StickFont.v3", strSection, "Background DXF color", "")
        If strTemp <> "" Then PREFS.clDXF = Base16To10(strTemp)

        strTemp = GetSetting("StickFont.v3", strSection, "Theme color 1", "")
        If strTemp <> "" Then PREFS.clThemeColor1 = Base16To10(strTemp)
        strTemp = GetSetting("StickFont.v3", strSection, "Theme color 2", "")
        If strTemp <> "" Then PREFS.clThemeColor2 = Base16To10(strTemp)
        strTemp = GetSetting("StickFont.v3", strSection, "Theme color 3", "")
        If strTemp <> "" Then PREFS.clThemeColor3 = Base16To10(strTemp)
        strTemp = GetSetting("StickFont.v3", strSection, "Theme text color", "")
        If strTemp <> "" Then PREFS.clThemeTextColor = Base16To10(strTemp)

        'Printer
        strSection = "Printer"

        ' Orientation is taken as stored, with no check that it is 1 or 2, and PageSize is not
        ' swapped to match it here.
        strTemp = GetSetting("StickFont.v3", strSection, "Orientation", "")
        If strTemp <> "" Then AppPrintSettings.Orientation = Val(strTemp)
        strTemp = GetSetting("StickFont.v3", strSection, "Color", "")
        If strTemp <> "" Then AppPrintSettings.Color = (Val(strTemp) <> 0)
        strTemp = GetSetting("StickFont.v3", strSection, "Copies", "")
        If strTemp <> "" Then AppPrintSettings.numCopies = Val(strTemp)


        'Load Program Configuration
        'Viewport
        strSection = "Viewport"

        ' The viewport flags use the same nonzero-means-True test. Splitter distance is restored
        ' as a plain number without any check against the window.
        strTemp = GetSetting("StickFont.v3", strSection, "Grid on", "")
        If strTemp <> "" Then CurCFG.GridON = (Val(strTemp) <> 0)
        strTemp = GetSetting("StickFont.v3", strSection, "Snap on", "")
        If strTemp <> "" Then CurCFG.SnapOn = (Val(strTemp) <> 0)
        strTemp = GetSetting("StickFont.v3", strSection, "Splitter distance", "")
        If strTemp <> "" Then CurCFG.SplitterDistance = Val(strTemp)
        strTemp = GetSetting("StickFont.v3", strSection, "View arc centers", "")
        If strTemp <> "" Then CurCFG.ViewArcCenters = (Val(strTemp) <> 0)

        'Fonts
        strSection = "Fonts"

        ' The folder list is one string with the literal "^M" between entries. The non-empty guard
        ' keeps the list from GetDefaultSettings when nothing was saved, and Split of non-empty
        ' text always gives at least one element.
        strTemp = GetSetting("StickFont.v3", strSection, "Font Folders", "")
        If strTemp <> "" Then
            CurCFG.FontFolders = Split(strTemp, "^M")
            'Make sure the path name for each Font is still correct
            CheckFontFolders()
        End If

        'G-Code Post Pro Settings
        strSection = "G-Code Settings"

        ' Text fields such as Cut Start Code are assigned only when non-empty, so a value saved as
        ' "" leaves the default from before loading, unlike Tool Change Code below.
        strTemp = GetSetting("StickFont.v3", strSection, "Decimals", "")
        If strTemp <> "" Then PosT.Decimals = Val(strTemp)
        strTemp = GetSetting("StickFont.v3", strSection, "Three Axis Output", "")
        If strTemp <> "" Then PosT.ThreeAxisOutput = (Val(strTemp) <> 0)
        strTemp = GetSetting("StickFont.v3", strSection, "Incremental Output", "")
        If strTemp <> "" Then PosT.IncrementalOutput = (Val(strTemp) <> 0)
        strTemp = GetSetting("StickFont.v3", strSection, "Center Absolute", "")
        If strTemp <> "" Then PosT.CenterAbsolute = (Val(strTemp) <> 0)
        strTemp = GetSetting("StickFont.v3", strSection, "Center As R", "")
        If strTemp <> "" Then PosT.CenterAsR = (Val(strTemp) <> 0)
        strTemp = GetSetting("StickFont.v3", strSection, "Cut Start Code", "")
        If strTemp <> "" Then PosT.CutStartCode = strTemp
        strTemp = GetSetting("StickFont.v3", strSection, "Cut End Code", "")
        If strTemp <> "" Then PosT.CutEndCode = strTemp
        strTemp = GetSetting("StickFont.v3", strSection, "Header", "")
        If strTemp <> "" Then PosT.GHeader = strTemp
        strTemp = GetSetting("StickFont.v3", strSection, "Footer", "")
        If strTemp <> "" Then PosT.GFooter = strTemp
        strTemp = GetSetting("StickFont.v3", strSection, "Tool Change Code", PosT.ToolChangeCode)
        ' A missing key keeps the earlier value, for example the default tool change line set in
        ' GetDefaultSettings, while a stored empty string clears it as it was saved.
        PosT.ToolChangeCode = strTemp

        ' Numbering values are whole numbers passed through Val, so stored text such as "10" sets
        ' the block increment to 10.
        strTemp = GetSetting("StickFont.v3", strSection, "Number Style", "")
        If strTemp <> "" Then PosT.NumStyle = Val(strTemp)
        strTemp = GetSetting("StickFont.v3", strSection, "Number Comments", "")
        If strTemp <> "" Then PosT.NumComments = (Val(strTemp) <> 0)
        strTemp = GetSetting("StickFont.v3", strSection, "Number Max Digits", "")
        If strTemp <> "" Then PosT.NumMaxDigits = Val(strTemp)
        strTemp = GetSetting("StickFont.v3", strSection, "Number First Block", "")
        If strTemp <> "" Then PosT.NumFirstBlock = Val(strTemp)
        strTemp = GetSetting("StickFont.v3", strSection, "Number Block Increment", "")
        If strTemp <> "" Then PosT.NumBlockInc = Val(strTemp)
        strTemp = GetSetting("StickFont.v3", strSection, "Add Spaces", "")
        If strTemp <> "" Then PosT.AddSpaces = (Val(strTemp) <> 0)

        'Setup 3Dconnexion SpaceNavigator
        strSection = "3Dconnexion"
        'PAN LR
        SPNConfig(1).Axis = Val(GetSetting("StickFont.v3", strSection, "Pan LR Axis", "3"))
        ' The 3Dconnexion keys each pass a real fallback string instead of "" and are always
        ' assigned. The Reversed text goes through CLng, which, unlike Val, raises
        ' InvalidCastException for text that is not a number. The "-1" or "0" written by
        ' SaveProgramSettings converts cleanly.
        SPNConfig(1).Speed = Val(GetSetting("StickFont.v3", strSection, "Pan LR Speed", "20"))
        SPNConfig(1).Reversed = (CLng(GetSetting("StickFont.v3", strSection, "Pan LR Reversed", "0")) <> 0)
        'PAN UD
        SPNConfig(2).Axis = Val(GetSetting("StickFont.v3", strSection, "Pan UD Axis", "4"))
        SPNConfig(2).Speed = Val(GetSetting("StickFont.v3", strSection, "Pan UD Speed", "20"))
        SPNConfig(2).Reversed = (CLng(GetSetting("StickFont.v3", strSection, "Pan UD Reversed", "0")) <> 0)
        'SPIN
        SPNConfig(3).Axis = Val(GetSetting("StickFont.v3", strSection, "Spin Axis", "1"))
        SPNConfig(3).Speed = Val(GetSetting("StickFont.v3", strSection, "Spin Speed", "20"))
        SPNConfig(3).Reversed = (CLng(GetSetting("StickFont.v3", strSection, "Spin Reversed", "0")) <> 0)
        'TILT
        SPNConfig(4).Axis = Val(GetSetting("StickFont.v3", strSection, "Tilt Axis", "0"))
        SPNConfig(4).Speed = Val(GetSetting("StickFont.v3", strSection, "Tilt Speed", "20"))
        SPNConfig(4).Reversed = (CLng(GetSetting("StickFont.v3", strSection, "Tilt Reversed", "0")) <> 0)
        'ZOOM
        SPNConfig(5).Axis = Val(GetSetting("StickFont.v3", strSection, "Zoom Axis", "5"))
        SPNConfig(5).Speed = Val(GetSetting("StickFont.v3", strSection, "Zoom Speed", "20"))
        SPNConfig(5).Reversed = (CLng(GetSetting("StickFont.v3", strSection, "Zoom Reversed", "0")) <> 0)

        'Extra Classes
        'ColorBook
        DXFColors = {"&H000000", "&HFF0000", "&HFFFF00", "&H00FF00", "&H00FFFF", "&H0000FF", "&HFF00FF", "&HFFFFFF",
            "&H414141", "&H808080", "&HFF0000", "&HFFAAAA", "&HBD0000", "&HBD7E7E",
            "&H810000", "&H815656", "&H680000", "&H684545", "&H4F0000", "&H4F3535",
            "&HFF3F00", "&HFFBFAA", "&HBD2E00", "&HBD8D7E", "&H811F00", "&H816056",
            "&H681900", "&H684E45", "&H4F1300", "&H4F3B35", "&HFF7F00", "&HFFD4AA",
            "&HBD5E00", "&HBD9D7E", "&H814000", "&H816B56", "&H683400", "&H685645",
            "&H4F2700", "&H4F4235", "&HFFBF00", "&HFFEAAA", "&HBD8D00", "&HBDAD7E",
            "&H816000", "&H817656", "&H684E00", "&H685F45", "&H4F3B00", "&H4F4935",
            "&HFFFF00", "&HFFFFAA", "&HBDBD00", "&HBDBD7E", "&H818100", "&H818156",
            "&H686800", "&H686845", "&H4F4F00", "&H4F4F35", "&HBFFF00", "&HEAFFAA",
            "&H8DBD00", "&HADBD7E", "&H608100", "&H768156", "&H4E6800", "&H5F6845",
            "&H3B4F00", "&H494F35", "&H7FFF00", "&HD4FFAA", "&H5EBD00", "&H9DBD7E",
            "&H408100", "&H6B8156", "&H346800", "&H566845", "&H274F00", "&H424F35",
            "&H3FFF00", "&HBFFFAA", "&H2EBD00", "&H8DBD7E", "&H1F8100", "&H608156",
            "&H196800", "&H4E6845", "&H134F00", "&H3B4F35", "&H00FF00", "&HAAFFAA",
            "&H00BD00", "&H7EBD7E", "&H008100", "&H568156", "&H006800", "&H456845",
            "&H004F00", "&H354F35", "&H00FF3F", "&HAAFFBF", "&H00BD2E", "&H7EBD8D",
            "&H00811F", "&H568160", "&H006819", "&H45684E", "&H004F13", "&H354F3B",
            "&H00FF7F", "&HAAFFD4", "&H00BD5E", "&H7EBD9D", "&H008140", "&H56816B",
            "&H006834", "&H456856", "&H004F27", "&H354F42", "&H00FFBF", "&HAAFFEA",
            "&H00BD8D", "&H7EBDAD", "&H008160", "&H568176", "&H00684E", "&H45685F",
            "&H004F3B", "&H354F49", "&H00FFFF", "&HAAFFFF", "&H00BDBD", "&H7EBDBD",
            "&H008181", "&H568181", "&H006868", "&H456868", "&H004F4F", "&H354F4F",
            "&H00BFFF", "&HAAEAFF", "&H008DBD", "&H7EADBD", "&H006081", "&H567681",
            "&H004E68", "&H455F68", "&H003B4F", "&H35494F", "&H007FFF", "&HAAD4FF",
            "&H005EBD", "&H7E9DBD", "&H004081", "&H566B81", "&H003468", "&H455668",
            "&H00274F", "&H35424F", "&H003FFF", "&HAABFFF", "&H002EBD", "&H7E8DBD",
            "&H001F81", "&H566081", "&H001968", "&H454E68", "&H00134F", "&H353B4F",
            "&H0000FF", "&HAAAAFF", "&H0000BD", "&H7E7EBD", "&H000081", "&H565681",
            "&H000068", "&H454568", "&H00004F", "&H35354F", "&H3F00FF", "&HBFAAFF",
            "&H2E00BD", "&H8D7EBD", "&H1F0081", "&H605681", "&H190068", "&H4E4568",
            "&H13004F", "&H3B354F", "&H7F00FF", "&HD4AAFF", "&H5E00BD", "&H9D7EBD",
            "&H400081", "&H6B5681", "&H340068", "&H564568", "&H27004F", "&H42354F",
            "&HBF00FF", "&HEAAAFF", "&H8D00BD", "&HAD7EBD", "&H600081", "&H765681",
            "&H4E0068", "&H5F4568", "&H3B004F", "&H49354F", "&HFF00FF", "&HFFAAFF",
            "&HBD00BD", "&HBD7EBD", "&H810081", "&H815681", "&H680068", "&H684568",
            "&H4F004F", "&H4F354F", "&HFF00BF", "&HFFAAEA", "&HBD008D", "&HBD7EAD",
            "&H810060", "&H815676", "&H68004E", "&H68455F", "&H4F003B", "&H4F3549",
            "&HFF007F", "&HFFAAD4", "&HBD005E", "&HBD7E9D", "&H810040", "&H81566B",
            "&H680034", "&H684556", "&H4F0027", "&H4F3542", "&HFF003F", "&HFFAABF",
            "&HBD002E", "&HBD7E8D", "&H81001F", "&H815660", "&H680019", "&H68454E",
            "&H4F0013", "&H4F353B", "&H333333", "&H505050", "&H696969", "&H828282",
            "&HBEBEBE", "&HFFFFFF"}

    End Sub

    ''' <summary>
    ''' Writes the same section and key names that LoadProgramSettings reads, so a key renamed here
    ''' must also be renamed there or its value falls back on the next load. Booleans go out as
    ''' CLng, -1 for True and 0 for False, and Integer fields are turned into text by implicit
    ''' conversion to SaveSetting's String argument.
    ''' </summary>
    Sub SaveProgramSettings()
        Dim strSection As String

        'Save Preference Information
        'Drawing Functions
        strSection = "Preferences_Drawing"

        ' The pattern ####0.0#### asks for at least one digit on each side of the decimal point
        ' and at most five decimals. The loader reads the text back with Val, which accepts only a
        ' period as the decimal separator.
        SaveSetting("StickFont.v3", strSection, "Grid X", RegionalFormat(PREFS.GridX, "####0.0####"))
        SaveSetting("StickFont.v3", strSection, "Grid Y", RegionalFormat(PREFS.GridY, "####0.0####"))
        SaveSetting("StickFont.v3", strSection, "Ortho angle", RegionalFormat(PREFS.OrthoAngle, "####0.0####"))
        ' CLng(True) is -1, so an enabled option is stored as "-1", and the loader's Val(...) <> 0
        ' test turns it back into True.
        SaveSetting("StickFont.v3", strSection, "Graphics Smoothing", CLng(PREFS.EnableViewSmoothing))
        SaveSetting("StickFont.v3", strSection, "Point marker size", PREFS.PointMarkerSize)
        SaveSetting("StickFont.v3", strSection, "Picking distance", PREFS.PickDistance)
        SaveSetting("StickFont.v3", strSection, "Mouse Wheel Reverse", CLng(PREFS.MouseWheelDir))

        'Preference Colors
        strSection = "Preferences_Colors"

        ' Each color is written as "&H" followed by Base10To16 of the Long with 8 as its second
        ' argument. LoadProgramSettings hands that whole text to Base16To10.
        SaveSetting("StickFont.v3", strSection, "Background color", "&H" & Base10To16(PREFS.clBackColor, 8))
        SaveSetting("StickFont.v3", strSection, "Zero lines color", "&H" & Base10To16(PREFS.clZeroColor, 8))
        SaveSetting("StickFont.v3", strSection, "Selection color", "&H" & Base10To16(PREFS.clSelected, 8))
        SaveSetting("StickFont.v3", strSection, "Start points color", "&H" & Base10To16(PREFS.clStartPoints, 8))
        SaveSetting("StickFont.v3", strSection, "Grid color", "&H" & Base10To16(PREFS.clGrid, 8))
        SaveSetting("StickFont.v3", strSection, "Crosshair color", "&H" & Base10To16(PREFS.clCrossHair, 8))
        SaveSetting("StickFont.v3", strSection, "End points color", "&H" & Base10To16(PREFS.clEndPoints, 8))
        SaveSetting("StickFont.v3", strSection, "Background DXF color", "&H" & Base10To16(PREFS.clDXF, 8))
        'Save Program Theme Colors
        SaveSetting("StickFont.v3", strSection, "Theme color 1", "&H" & Base10To16(PREFS.clThemeColor1, 8))
        SaveSetting("StickFont.v3", strSection, "Theme color 2", "&H" & Base10To16(PREFS.clThemeColor2, 8))
        SaveSetting("StickFont.v3", strSection, "Theme color 3", "&H" & Base10To16(PREFS.clThemeColor3, 8))
        SaveSetting("StickFont.v3", strSection, "Theme text color", "&H" & Base10To16(PREFS.clThemeTextColor, 8))

        'Printer
        strSection = "Printer"

        SaveSetting("StickFont.v3", strSection, "Orientation", AppPrintSettings.Orientation)
        SaveSetting("StickFont.v3", strSection, "Color", CLng(AppPrintSettings.Color))
        SaveSetting("StickFont.v3", strSection, "Copies", AppPrintSettings.numCopies)


        'Save Program Configuration
        'Viewport
        strSection = "Viewport"

        ' Viewport flags are saved as -1 or 0, and the splitter distance is saved as its Integer
        ' text.
        SaveSetting("StickFont.v3", strSection, "Grid on", CLng(CurCFG.GridON))
        SaveSetting("StickFont.v3", strSection, "Snap on", CLng(CurCFG.SnapOn))
        SaveSetting("StickFont.v3", strSection, "Splitter distance", CurCFG.SplitterDistance)
        SaveSetting("StickFont.v3", strSection, "View arc centers", CLng(CurCFG.ViewArcCenters))

        'Text Fonts
        strSection = "Fonts"

        ' Join puts the literal "^M" between folders and writes a Nothing slot, such as index 0
        ' from GetDefaultSettings, as an empty piece. This keeps the index positions when Split
        ' runs on load.
        SaveSetting("StickFont.v3", strSection, "Font Folders", Join(CurCFG.FontFolders, "^M"))

        'G-Code Post Pro Settings
        strSection = "G-Code Settings"

        SaveSetting("StickFont.v3", strSection, "Decimals", PosT.Decimals)
        SaveSetting("StickFont.v3", strSection, "Three Axis Output", CLng(PosT.ThreeAxisOutput))
        SaveSetting("StickFont.v3", strSection, "Incremental Output", CLng(PosT.IncrementalOutput))
        SaveSetting("StickFont.v3", strSection, "Center Absolute", CLng(PosT.CenterAbsolute))
        SaveSetting("StickFont.v3", strSection, "Center As R", CLng(PosT.CenterAsR))
        ' String fields in a structure start as Nothing. Each one is replaced by "" in PosT itself
        ' before saving, so this sub also changes those fields. On the next load, the empty text
        ' is skipped for the cut start, cut end, header and footer keys, but Tool Change Code is
        ' read back as "" unconditionally.
        If IsNothing(PosT.CutStartCode) Then PosT.CutStartCode = ""
        SaveSetting("StickFont.v3", strSection, "Cut Start Code", PosT.CutStartCode)
        If IsNothing(PosT.CutEndCode) Then PosT.CutEndCode = ""
        SaveSetting("StickFont.v3", strSection, "Cut End Code", PosT.CutEndCode)
        If IsNothing(PosT.GHeader) Then PosT.GHeader = ""
        SaveSetting("StickFont.v3", strSection, "Header", PosT.GHeader)
        If IsNothing(PosT.GFooter) Then PosT.GFooter = ""
        SaveSetting("StickFont.v3", strSection, "Footer", PosT.GFooter)
        If IsNothing(PosT.ToolChangeCode) Then PosT.ToolChangeCode = ""
        SaveSetting("StickFont.v3", strSection, "Tool Change Code", PosT.ToolChangeCode)

        ' The numbering values go out as plain numbers that the loader reads with Val.
        SaveSetting("StickFont.v3", strSection, "Number Style", PosT.NumStyle)
        SaveSetting("StickFont.v3", strSection, "Number Comments", CLng(PosT.NumComments))
        SaveSetting("StickFont.v3", strSection, "Number Max Digits", PosT.NumMaxDigits)
        SaveSetting("StickFont.v3", strSection, "Number First Block", PosT.NumFirstBlock)
        SaveSetting("StickFont.v3", strSection, "Number Block Increment", PosT.NumBlockInc)
        SaveSetting("StickFont.v3", strSection, "Add Spaces", CLng(PosT.AddSpaces))

        'Setup 3Dconnexion SpaceNavigator
        strSection = "3Dconnexion"
        'PAN LR
        SaveSetting("StickFont.v3", strSection, "Pan LR Axis", SPNConfig(1).Axis)
        ' The axis, speed and Reversed keys match the names in the 3Dconnexion section of
        ' LoadProgramSettings. Reversed is written as -1 or 0, which CLng reads back without
        ' error.
        SaveSetting("StickFont.v3", strSection, "Pan LR Speed", SPNConfig(1).Speed)
        SaveSetting("StickFont.v3", strSection, "Pan LR Reversed", CLng(SPNConfig(1).Reversed))
        'PAN UD
        SaveSetting("StickFont.v3", strSection, "Pan UD Axis", SPNConfig(2).Axis)
        SaveSetting("StickFont.v3", strSection, "Pan UD Speed", SPNConfig(2).Speed)
        SaveSetting("StickFont.v3", strSection, "Pan UD Reversed", CLng(SPNConfig(2).Reversed))
        'SPIN
        SaveSetting("StickFont.v3", strSection, "Spin Axis", SPNConfig(3).Axis)
        SaveSetting("StickFont.v3", strSection, "Spin Speed", SPNConfig(3).Speed)
        SaveSetting("StickFont.v3", strSection, "Spin Reversed", CLng(SPNConfig(3).Reversed))
        'TILT
        SaveSetting("StickFont.v3", strSection, "Tilt Axis", SPNConfig(4).Axis)
        SaveSetting("StickFont.v3", strSection, "Tilt Speed", SPNConfig(4).Speed)
        SaveSetting("StickFont.v3", strSection, "Tilt Reversed", CLng(SPNConfig(4).Reversed))
        'ZOOM
        SaveSetting("StickFont.v3", strSection, "Zoom Axis", SPNConfig(5).Axis)
        SaveSetting("StickFont.v3", strSection, "Zoom Speed", SPNConfig(5).Speed)
        SaveSetting("StickFont.v3", strSection, "Zoom Reversed", CLng(SPNConfig(5).Reversed))

    End Sub

End Module
