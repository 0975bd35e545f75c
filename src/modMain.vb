'--------------------------------------------------------------------------------
'    Component     : modMain
'    Description   : Program start-up, shared globals, helpers and the undo stack
'--------------------------------------------------------------------------------
Friend Module modMain

    ' Background drawing, 1-based; ReDim gFile(0) leaves it empty
    Public gFile() As GeometryEntity
    Public ZeroPt As dPoint
    ' Scratch entity used by the font reader
    Public ELine As GeometryEntity

    Public MsgM As String
    Public MsgR As MsgBoxResult

    ' Index into DXFLayers of the layer new text goes on
    Public ActiveLayer As Integer
    ' Path of the current project, "" when untitled
    Public ProjectName As String = ""
    ' Only SetEditFlag writes this
    Public ProjectEditFlag As Boolean
    ' Slots 1 to 30 are used
    Public RecentFiles(30) As String

    Public CancelOperation As Boolean
    Public QuietConvert As Boolean
    Public StartupCompl As Boolean
    Public AppClosing As Boolean

    Public AppPath As String = ""
    Public AppVer As String = ""
    ' Writable data folder without a trailing separator; holds the Fonts folder
    Public myDataFolder As String = ""
    Public BetaVersion As Boolean = False

    Public MouseCurrentX As Single
    Public MouseCurrentY As Single

    ' -1 to -256 are palette entries, -1000 means the picker was cancelled
    Public PickedColor As Long
    Public PickedColorValue As Long

    Public UndoStackDepth As Integer

    ' Number format shared by the displays and the writers, rebuilt from PosT.Decimals on export
    Public vF As String = "#####0.0###"
    ' Decimal separator of the user's culture
    Public dpChar As String = "."

    ' Licensing
    Public NLMEnabled As Boolean
    Public LicenseCheckedOut As Boolean
    Public NetworkLicense As Boolean
    ' Licence server address; "" searches the network for it
    Public LicenseManagerIP As String = ""
    Public LicenseFilePath As String = ""
    Public LicenseFile As String = ""
    ' Key for the hidden strings of the licence code
    Public ReadOnly eKeyStr As String = MakeKeyString()

    Enum cmdType
        CMD_NONE = 0
        CMD_NEW_TEXT
        CMD_DELETE
        CMD_LOCATION_CHANGED
        CMD_HEIGHT_CHANGED
        CMD_ANGLE_CHANGED
        CMD_FONT_CHANGED
        CMD_ALIGNMENT_CHANGED
        CMD_TEXT_ON_ARC_CHANGED
        CMD_ARC_DIRECTION_CHANGED
        CMD_ARC_RADIUS_CHANGED
        CMD_MIRROR_CHANGED
        CMD_CHARACTER_SPACING_CHANGED
        CMD_WIDTH_SCALING_CHANGED
        CMD_LINE_SPACING_CHANGED
        CMD_LAYER_CHANGED
        CMD_LAYER_ADD
        CMD_LAYER_DELETE
        CMD_LAYER_MOVE
        CMD_LAYER_RENAME
        CMD_LAYER_COLOR_CHANGED
        CMD_LAYER_SETTING_CHANGED
        CMD_LAYER_MULTI_Z_CHANGED
        CMD_GCODE_SETTING_CHANGED
        CMD_INSERT_DRAWING
        CMD_BGND_DRAWING_FLIP_HORZ
        CMD_BGND_DRAWING_FLIP_VERT
        CMD_BGND_DRAWING_SHIFT
        CMD_BGND_DRAWING_SCALE
        CMD_BGND_DRAWING_DELETE
    End Enum

    Enum CallbackActionType
        None = 0
        Refresh
        Resize
        Open_Recent_File
    End Enum

    ' Non-zero, so that GiftWrapResult.FAIL (0) stands apart
    Enum ChainDirection
        CW = 1
        CCW = 2
    End Enum

    Enum GiftWrapResult
        FAIL = 0
    End Enum

    ' Alignment codes 1 to 9, see modStickFont
    Enum TextAlign
        TopLeft = 1
    End Enum

    '===============================================================================
    '= Start-up, called from FrmMain_Load once AppPath is known                      =
    '-------------------------------------------------------------------------------
    Public Sub Main()
        Dim FontFolder As String, F As String

        ' Number formats
        vF = "#####0.0###"
        dpChar = Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator

        ' Data folder; a new Fonts folder gets the fonts that ship with the program
        myDataFolder = IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "StickFont")
        FontFolder = IO.Path.Combine(myDataFolder, "Fonts")
        If Not IO.Directory.Exists(FontFolder) Then
            IO.Directory.CreateDirectory(FontFolder)
            If IO.Directory.Exists(IO.Path.Combine(AppPath, "Fonts")) Then
                For Each F In IO.Directory.GetFiles(IO.Path.Combine(AppPath, "Fonts"), "*.chr")
                    IO.File.Copy(F, IO.Path.Combine(FontFolder, IO.Path.GetFileName(F)))
                Next
            End If
        End If
        LicenseFilePath = IO.Path.Combine(myDataFolder, "StickFont.key")

        ' Settings
        GetDefaultSettings()
        LoadProgramSettings()

        ' Empty project
        ReDim TObjects(0)
        ReDim TObjects(0).gFile(0)
        ReDim gFile(0)
        ReDim DXFBlocks(0)
        ReDim DXFBlocks(0).BFile(0)
        InitializeLayers()

        GetFontList()

        ' Licence settings
        NLMEnabled = (Val(GetSetting("StickFont LM", "Settings", "License Manager Enabled", "0")) <> 0)
        LicenseCheckedOut = (Val(GetSetting("StickFont LM", "Settings", "License Checked Out", "0")) <> 0)
        LicenseManagerIP = GetSetting("StickFont LM", "Settings", "License Manager IP", "")

        CheckLicense()
        ' Without a licence or a running trial the user may only register
        If Not Registered And Not TrialActive Then
            frmSplash.ShowDialog()
            If Not Registered And Not TrialActive Then End
        End If

        If BetaVersion And Val(GetSetting("StickFont.v3", "Startup", "BETA Message", "0")) = 0 Then
            frmBetaMessage.ShowDialog()
        End If
    End Sub

    ' 256 characters; each lies above the byte range so that no hidden string decodes to a
    ' path separator or a control character.
    Private Function MakeKeyString() As String
        Dim i As Integer, s As String = ""
        For i = 0 To 255
            s &= ChrW(&H100 + ((i * 73 + 41) Mod 256))
        Next
        Return s
    End Function

    '===============================================================================
    '= Strings, files and numbers                                                  =
    '-------------------------------------------------------------------------------
    ' File name with its extension; both separators are taken
    Public Function GetFName(ByVal fPath As String) As String
        Dim i As Integer = Math.Max(InStrRev(fPath, "\"), InStrRev(fPath, "/"))
        Return Mid(fPath, i + 1)
    End Function

    ' Extension without the dot, "" when there is none
    Public Function GetFExt(ByVal fPath As String) As String
        Dim FName As String = GetFName(fPath)
        Dim i As Integer = InStrRev(FName, ".")
        If i = 0 Then Return ""
        Return Mid(FName, i + 1)
    End Function

    Public Function ChangeFExt(ByVal fPath As String, ByVal fExt As String) As String
        Dim oExt As String = GetFExt(fPath)
        If oExt <> "" Then fPath = Left(fPath, Len(fPath) - Len(oExt) - 1)
        Return fPath & "." & fExt
    End Function

    Public Function RightStr(ByVal s As String, ByVal n As Integer) As String
        Return Right(s, n)
    End Function

    ' "ARIAL" gives "Arial"; each word starts upper case
    Public Function ProperCase(ByVal s As String) As String
        Dim c() As Char = LCase(s).ToCharArray()
        Dim i As Integer
        For i = 0 To c.Length - 1
            If i = 0 OrElse c(i - 1) = " "c Then c(i) = Char.ToUpper(c(i))
        Next
        Return New String(c)
    End Function

    ' Sorts elements 1 and up; slot 0 stays
    Public Sub SortStringArray(ByRef a() As String)
        If UBound(a) > 1 Then Array.Sort(a, 1, UBound(a), StringComparer.OrdinalIgnoreCase)
    End Sub

    ' Keeps the first of each name (ignoring case) from element 1 on; slot 0 stays
    Public Sub RemoveDuplicateStrings(ByRef a() As String)
        Dim i As Integer, n As Integer = 0, j As Integer, Found As Boolean
        For i = 1 To UBound(a)
            Found = False
            For j = 1 To n
                If String.Equals(a(j), a(i), StringComparison.OrdinalIgnoreCase) Then Found = True : Exit For
            Next
            If Not Found Then
                n += 1
                a(n) = a(i)
            End If
        Next
        ReDim Preserve a(n)
    End Sub

    ' True when s occurs more than once in a
    Public Function IsDuplicate(ByVal s As String, ByVal a() As String) As Boolean
        Dim Item As String, n As Integer = 0
        For Each Item In a
            If String.Equals(Item, s, StringComparison.OrdinalIgnoreCase) Then n += 1
        Next
        Return n > 1
    End Function

    ' Dotted IPv4 literal such as 127.0.0.1
    Public Function IsValidIP(ByVal s As String) As Boolean
        Dim Parts() As String, P As String
        If s = "" Then Return False
        Parts = Split(s, ".")
        If UBound(Parts) <> 3 Then Return False
        For Each P In Parts
            If P = "" Or Len(P) > 3 Or Not P.All(AddressOf Char.IsDigit) Then Return False
            If Val(P) > 255 Then Return False
        Next
        Return True
    End Function

    ' Every number written here is read back with Val(), so "." is always the decimal point
    Public Function RegionalFormat(ByVal dValue As Double, ByVal strFormat As String) As String
        Return dValue.ToString(strFormat, Globalization.CultureInfo.InvariantCulture)
    End Function

    ''' <summary>
    ''' Sequential number scanner. From Lp it skips whatever cannot start a number, reads an
    ''' optional sign and digits with one ".", and leaves Lp on the first character after the
    ''' number. At the end of the string it returns 0 with Lp past the end.
    ''' </summary>
    Public Function GetValue(ByVal InpStr As String, ByRef Lp As Integer) As Double
        Dim FC As String, ValA As String = "", Dot As Boolean = False
        If Lp < 1 Then Lp = 1
        Do While Lp <= Len(InpStr)
            If InStr(1, "0123456789.+-", Mid(InpStr, Lp, 1)) > 0 Then Exit Do
            Lp += 1
        Loop
        If Lp > Len(InpStr) Then Return 0
        FC = Mid(InpStr, Lp, 1)
        If FC = "+" Or FC = "-" Then ValA = FC : Lp += 1
        Do While Lp <= Len(InpStr)
            FC = Mid(InpStr, Lp, 1)
            If FC = "." Then
                If Dot Then Exit Do
                Dot = True
            ElseIf InStr(1, "0123456789", FC) = 0 Then
                Exit Do
            End If
            ValA &= FC
            Lp += 1
        Loop
        Return Val(ValA)
    End Function

    '===============================================================================
    '= Forms, timers and input                                                     =
    '-------------------------------------------------------------------------------
    ' A form counts as loaded while it is open, shown or hidden
    Public Function FormLoaded(ByVal frm As Form) As Boolean
        Return Application.OpenForms.Cast(Of Form).Contains(frm)
    End Function

    Public Sub ShowForm(ByVal frm As Form)
        If FormLoaded(frm) And frm.Visible Then
            frm.BringToFront()
            frm.Activate()
        Else
            frm.Show()
        End If
    End Sub

    Public Sub TimerEnable(ByVal tmr As Timer, ByVal Interval As Integer)
        tmr.Enabled = False
        tmr.Interval = Interval
        tmr.Enabled = True
    End Sub

    ' Mask 1 = left, 2 = right, 4 = middle
    Public Function ButtonStates(ByVal e As MouseEventArgs, ByRef bL As Boolean, ByRef bM As Boolean, ByRef bR As Boolean) As Integer
        bL = (e.Button And MouseButtons.Left) <> 0
        bR = (e.Button And MouseButtons.Right) <> 0
        bM = (e.Button And MouseButtons.Middle) <> 0
        Return If(bL, 1, 0) Or If(bR, 2, 0) Or If(bM, 4, 0)
    End Function

    ' Mask 1 = Shift, 2 = Ctrl, 4 = Alt
    Public Function KeyStates(ByRef bShift As Boolean, ByRef bCtrl As Boolean, ByRef bAlt As Boolean) As Integer
        bShift = (Control.ModifierKeys And Keys.Shift) <> 0
        bCtrl = (Control.ModifierKeys And Keys.Control) <> 0
        bAlt = (Control.ModifierKeys And Keys.Alt) <> 0
        Return If(bShift, 1, 0) Or If(bCtrl, 2, 0) Or If(bAlt, 4, 0)
    End Function

    Public Function GetFont(ByVal FontName As String, ByVal FontSize As Single, ByVal Bold As Boolean, ByVal Italic As Boolean) As Font
        Dim Style As FontStyle = FontStyle.Regular
        If Bold Then Style = Style Or FontStyle.Bold
        If Italic Then Style = Style Or FontStyle.Italic
        Return New Font(FontName, FontSize, Style)
    End Function

    ' Opens the file with its program, or runs it when it is a program
    Public Sub ShellFile(ByVal fPath As String, ByVal Args As String)
        If Not IO.File.Exists(fPath) Then
            MsgM = "Could not find the file:" & vbCrLf & fPath
            MsgR = MsgBox(MsgM, MsgBoxStyle.Exclamation, "StickFont")
            Exit Sub
        End If
        Try
            If Environment.OSVersion.Platform = PlatformID.Unix AndAlso GetFExt(fPath).ToLower <> "exe" Then
                ' Mono's shell does not open documents, so xdg-open opens them with their program
                Process.Start(New ProcessStartInfo("xdg-open", """" & fPath & """") With {.UseShellExecute = False})
            Else
                Process.Start(New ProcessStartInfo(fPath, Args) With {.UseShellExecute = True})
            End If
        Catch ex As Exception
            MsgM = "Could not open the file:" & vbCrLf & fPath & vbCrLf & vbCrLf & ex.Message
            MsgR = MsgBox(MsgM, MsgBoxStyle.Exclamation, "StickFont")
        End Try
    End Sub

    ' A 3D mouse is there when STICKFONT_3DMOUSE names its motion file
    Public Function SpaceNavigatorPluggedIn() As Boolean
        Dim MotionFile As String = Environment.GetEnvironmentVariable("STICKFONT_3DMOUSE")
        Return MotionFile <> "" AndAlso IO.File.Exists(MotionFile)
    End Function

    ' "" when the user cancels
    Public Function BrowseForFolder(ByVal Prompt As String) As String
        Using fb As New FolderBrowserDialog With {.Description = Prompt}
            If fb.ShowDialog() = DialogResult.OK Then Return fb.SelectedPath
        End Using
        Return ""
    End Function

    Public Sub AddToErrorLog(ByVal strMsg As String)
        Try
            IO.File.AppendAllText(IO.Path.Combine(myDataFolder, "StickFont Errors.log"), Format(Now, "yyyy-MM-dd HH:mm:ss") & "  " & strMsg & vbCrLf)
        Catch
        End Try
    End Sub

    '===============================================================================
    '= Fonts                                                                       =
    '-------------------------------------------------------------------------------
    ' Drops the font folders that no longer exist; slot 0 and a missing list stay as they are
    Public Sub CheckFontFolders()
        Dim i As Integer, n As Integer = 0
        If IsNothing(CurCFG.FontFolders) Then Exit Sub
        For i = 1 To UBound(CurCFG.FontFolders)
            If CurCFG.FontFolders(i) <> "" AndAlso IO.Directory.Exists(CurCFG.FontFolders(i)) Then
                n += 1
                CurCFG.FontFolders(n) = CurCFG.FontFolders(i)
            End If
        Next
        ReDim Preserve CurCFG.FontFolders(n)
    End Sub

    ' Full path of the font file of that name in the font folders, else the name unchanged
    Public Function SearchFont(ByVal FontName As String) As String
        Dim Folder As String, F As String, FName As String
        FName = Replace(GetFName(FontName).ToLower, ".chr", "")
        CheckFontFolders()
        If IsNothing(CurCFG.FontFolders) Then Return FontName
        For Each Folder In CurCFG.FontFolders
            If Folder = "" Then Continue For
            For Each F In IO.Directory.GetFiles(Folder, "*.chr")
                If Replace(GetFName(F).ToLower, ".chr", "") = FName Then Return F
            Next
        Next
        Return FontName
    End Function

    '===============================================================================
    '= Undo stack                                                                  =
    '-------------------------------------------------------------------------------
    ' An entry is the project state after its command
    Private Structure UndoEntry
        Dim Cmd As cmdType
        Dim Texts() As TextObject
        Dim Bgnd() As GeometryEntity
        Dim Layers() As DXFLayerType
        Dim Post As POST_SETTINGS
    End Structure
    Private UndoStack As New List(Of UndoEntry)
    Private UndoIndex As Integer = -1

    Public Sub ClearUndoStack()
        UndoStack.Clear()
        UndoIndex = -1
    End Sub

    ' Drops the redo entries, keeps at most UndoStackDepth entries and refreshes the menu
    Public Sub PushToUndoStack(ByVal Cmd As cmdType)
        Dim Entry As UndoEntry
        If UndoIndex < UndoStack.Count - 1 Then UndoStack.RemoveRange(UndoIndex + 1, UndoStack.Count - UndoIndex - 1)
        Entry.Cmd = Cmd
        Entry.Texts = CopyTexts(TObjects)
        Entry.Bgnd = CopyArray(gFile)
        Entry.Layers = CopyArray(DXFLayers)
        Entry.Post = PosT
        UndoStack.Add(Entry)
        Do While UndoStack.Count > 1 And UndoStack.Count > UndoStackDepth
            UndoStack.RemoveAt(0)
        Loop
        UndoIndex = UndoStack.Count - 1
        If StartupCompl Then frmMain.UpdateButtonStates()
    End Sub

    ' True when the project differs from the current entry; selection does not count
    Public Function ProjectChanged() As Boolean
        Dim Entry As UndoEntry, i As Integer
        If UndoIndex < 0 Then Return True
        Entry = UndoStack(UndoIndex)
        If Not SameGeometry(gFile, Entry.Bgnd) Then Return True
        If Not PosT.Equals(Entry.Post) Then Return True
        If Count(DXFLayers) <> Count(Entry.Layers) Or Count(TObjects) <> Count(Entry.Texts) Then Return True
        For i = 0 To Count(DXFLayers) - 1
            If Not DXFLayers(i).Equals(Entry.Layers(i)) Then Return True
        Next
        For i = 0 To Count(TObjects) - 1
            If Not SameText(TObjects(i), Entry.Texts(i)) Then Return True
        Next
        Return False
    End Function

    ' The command of the entry an undo would step back over, or -1
    Public Function CanUndo() As Integer
        If UndoIndex > 0 Then Return UndoStack(UndoIndex).Cmd
        Return -1
    End Function

    Public Function CanRedo() As Integer
        If UndoIndex >= 0 And UndoIndex < UndoStack.Count - 1 Then Return UndoStack(UndoIndex + 1).Cmd
        Return -1
    End Function

    Public Sub DoUndo()
        If CanUndo() < 0 Then Exit Sub
        UndoIndex -= 1
        RestoreEntry(UndoStack(UndoIndex))
    End Sub

    Public Sub DoRedo()
        If CanRedo() < 0 Then Exit Sub
        UndoIndex += 1
        RestoreEntry(UndoStack(UndoIndex))
    End Sub

    ' The noun of the Undo and Redo captions
    Public Function CommandTypeString(ByVal Cmd As cmdType) As String
        Select Case Cmd
            Case cmdType.CMD_NEW_TEXT : Return "New Text"
            Case cmdType.CMD_DELETE : Return "Delete"
            Case cmdType.CMD_LOCATION_CHANGED : Return "Location Change"
            Case cmdType.CMD_HEIGHT_CHANGED : Return "Height Change"
            Case cmdType.CMD_ANGLE_CHANGED : Return "Angle Change"
            Case cmdType.CMD_FONT_CHANGED : Return "Font Change"
            Case cmdType.CMD_ALIGNMENT_CHANGED : Return "Alignment Change"
            Case cmdType.CMD_TEXT_ON_ARC_CHANGED : Return "Text On Arc Change"
            Case cmdType.CMD_ARC_DIRECTION_CHANGED : Return "Arc Direction Change"
            Case cmdType.CMD_ARC_RADIUS_CHANGED : Return "Arc Radius Change"
            Case cmdType.CMD_MIRROR_CHANGED : Return "Mirror Change"
            Case cmdType.CMD_CHARACTER_SPACING_CHANGED : Return "Character Spacing Change"
            Case cmdType.CMD_WIDTH_SCALING_CHANGED : Return "Width Scaling Change"
            Case cmdType.CMD_LINE_SPACING_CHANGED : Return "Line Spacing Change"
            Case cmdType.CMD_LAYER_CHANGED : Return "Layer Change"
            Case cmdType.CMD_LAYER_ADD : Return "New Layer"
            Case cmdType.CMD_LAYER_DELETE : Return "Delete Layer"
            Case cmdType.CMD_LAYER_MOVE : Return "Move Layer"
            Case cmdType.CMD_LAYER_RENAME : Return "Rename Layer"
            Case cmdType.CMD_LAYER_COLOR_CHANGED : Return "Layer Color Change"
            Case cmdType.CMD_LAYER_SETTING_CHANGED : Return "Layer Setting Change"
            Case cmdType.CMD_LAYER_MULTI_Z_CHANGED : Return "Multiple Z Passes Change"
            Case cmdType.CMD_GCODE_SETTING_CHANGED : Return "G-Code Setting Change"
            Case cmdType.CMD_INSERT_DRAWING : Return "Insert Drawing"
            Case cmdType.CMD_BGND_DRAWING_FLIP_HORZ : Return "Background Flip Horizontal"
            Case cmdType.CMD_BGND_DRAWING_FLIP_VERT : Return "Background Flip Vertical"
            Case cmdType.CMD_BGND_DRAWING_SHIFT : Return "Background Shift"
            Case cmdType.CMD_BGND_DRAWING_SCALE : Return "Background Scale"
            Case cmdType.CMD_BGND_DRAWING_DELETE : Return "Background Delete"
        End Select
        Return ""
    End Function

    Private Sub RestoreEntry(ByVal Entry As UndoEntry)
        TObjects = CopyTexts(Entry.Texts)
        gFile = CopyArray(Entry.Bgnd)
        DXFLayers = CopyArray(Entry.Layers)
        PosT = Entry.Post
        If ActiveLayer > UBound(DXFLayers) Then ActiveLayer = UBound(DXFLayers)
        cObject = 0
    End Sub

    Private Function CopyArray(Of T)(ByVal a() As T) As T()
        If IsNothing(a) Then Return Nothing
        Return CType(a.Clone(), T())
    End Function

    ' Each text object gets its own copy of its geometry
    Private Function CopyTexts(ByVal a() As TextObject) As TextObject()
        Dim c() As TextObject = CopyArray(a), i As Integer
        If IsNothing(c) Then Return Nothing
        For i = 0 To UBound(c)
            c(i).gFile = CopyArray(c(i).gFile)
        Next
        Return c
    End Function

    Private Function Count(ByVal a As Array) As Integer
        If IsNothing(a) Then Return 0
        Return a.Length
    End Function

    Private Function SameText(ByVal a As TextObject, ByVal b As TextObject) As Boolean
        Dim ga() As GeometryEntity = a.gFile, gb() As GeometryEntity = b.gFile
        a.gFile = Nothing : b.gFile = Nothing
        a.Selected = False : b.Selected = False
        Return a.Equals(b) AndAlso SameGeometry(ga, gb)
    End Function

    Private Function SameGeometry(ByVal a() As GeometryEntity, ByVal b() As GeometryEntity) As Boolean
        Dim i As Integer, ea As GeometryEntity, eb As GeometryEntity
        If Count(a) <> Count(b) Then Return False
        For i = 0 To Count(a) - 1
            ea = a(i) : eb = b(i)
            ea.Selected = False : eb.Selected = False
            If Not ea.Equals(eb) Then Return False
        Next
        Return True
    End Function

End Module
