' Lets the user edit G-code output settings on a staged POST_SETTINGS value, tempPost, which is
' filled from PosT on load and written back to PosT only when OK is pressed. Each control handler
' changes one field of tempPost and calls DisplaySettings to bring every control back into line
' with it. The InhibitRefresh flag stops handlers from reacting while DisplaySettings itself sets
' control values. Header and footer edits start Timer1, and its tick rebuilds both rich text boxes
' as colored RTF through a temporary file. Settings can also be imported from, or exported to, a
' sectioned key = value text file.
Imports System.IO

Public Class FrmGCodeExport

    ''' <summary>
    ''' True while DisplaySettings is loading controls, so handlers that would write back into
    ''' tempPost or call DisplaySettings again exit at once.
    ''' </summary>
    Private InhibitRefresh As Boolean
    ''' <summary>
    ''' Set by Timer1_Tick just before a rich text box is recolored, so the TextChanged raised by
    ''' loading the new RTF clears the flag instead of restarting the timer.
    ''' </summary>
    Private InhibitColorize As Boolean
    ''' <summary>
    ''' The settings being edited; PosT only receives them in BtnOk_Click.
    ''' </summary>
    Private tempPost As POST_SETTINGS = Nothing

    Private Sub FrmGCodeExport_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Call RestoreFormPosition(Me)
        Call ApplyThemeColors()
        ' The items hold 1 to 5 in order, so item index = decimals - 1, a mapping that
        ' DisplaySettings and the CmbDecimals handlers depend on.
        ssTab1.SelectedTab = tabOutput
        'Setup the decimals combobox
        With CmbDecimals.Items
            .Clear()
            .Add("1")
            .Add("2")
            .Add("3")
            .Add("4")
            .Add("5")
        End With
        Call tempPost.GetDefaultSettings()
        tempPost = PosT
        Call GetAddressColors()
        Call DisplaySettings()
        Call ApplyThemeColors()
    End Sub

    Private Sub FrmGCodeExport_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown
        ' Colorizing runs here rather than in Load, after DisplaySettings has already filled both
        ' boxes with plain blue text.
        Call ColorizeProgram(RtHeader)
        Call ColorizeProgram(RtFooter)
    End Sub

    Private Sub FrmGCodeExport_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        Call SaveFormPosition(Me)
    End Sub

    Public Sub UpdateDisplay()
        ' Replaces any staged edits with the current PosT values and redraws the controls.
        tempPost = PosT
        Call DisplaySettings()
    End Sub

    Private Sub DisplaySettings()

        Dim i As Integer
        Dim fmt As String

        ' Every control assignment below would otherwise fire its Click or TextChanged handler,
        ' which would write back into tempPost and call this method again.
        InhibitRefresh = True

        With tempPost
            InhibitRefresh = True
            ' Stored values outside 1..5 are clamped for display only; for example 0 shows as item
            ' "1" (index 0) and 7 shows as item "5" (index 4). tempPost.Decimals itself is left
            ' unchanged.
            i = .Decimals
            If i < 1 Then i = 1
            If i > 5 Then i = 5
            CmbDecimals.SelectedIndex = i - 1
            fmt = "#####0.0"
            ' For i = 3 this gives "#####0.0" & "00" = "#####0.000", that is, i digits after the
            ' point.
            If i > 1 Then fmt = fmt & StrDup(i - 1, "0")
            txtNCFileExtension.Text = .NCFileExtension
            If .ThreeAxisOutput Then
                optThreeAxis.Checked = True
            Else
                optTwoAxis.Checked = True
            End If
            If .IncrementalOutput Then
                OptIncremental.Checked = True
            Else
                OptAbsolute.Checked = True
            End If
            If .CenterAsR Then
                OptRCenter.Checked = True
            Else
                ' CenterAbsolute only selects between the two I/J options when CenterAsR is False;
                ' if R is chosen, its value is ignored here.
                If .CenterAbsolute Then
                    OptAbsoluteIJ.Checked = True
                Else
                    OptIncrementalIJ.Checked = True
                End If
            End If
            Select Case .NumStyle
            Case 0 : OptNum0.Checked = True
            Case 1 : OptNum1.Checked = True
            Case 2 : OptNum2.Checked = True
            End Select
            If .NumComments Then
                ChkNumberComments.Checked = True
            Else
                ChkNumberComments.Checked = False
            End If
            If .AddSpaces Then
                ChkAddSpaces.Checked = True
            Else
                ChkAddSpaces.Checked = False
            End If
            txtStartBlockNum.Text = .NumFirstBlock
            txtBlockNumIncrement.Text = .NumBlockInc
            txtBlockNumMaxDigits.Text = .NumMaxDigits
            ' In three-axis mode the start and end code boxes are cleared and disabled. Because
            ' InhibitRefresh is True, their TextChanged handlers exit and tempPost.CutStartCode
            ' and CutEndCode keep their stored text.
            If .ThreeAxisOutput Then
                lblStartCode.Enabled = False
                txtStartCode.Text = ""
                txtStartCode.Enabled = False
                lblEndCode.Enabled = False
                txtEndCode.Text = ""
                txtEndCode.Enabled = False
            Else
                lblStartCode.Enabled = True
                txtStartCode.Enabled = True
                ' Multi-line code is stored on one line with "^M" marking each line break; it is
                ' expanded to CRLF for editing, and the TextChanged handlers reverse this.
                txtStartCode.Text = Replace(.CutStartCode, "^M", vbCrLf)
                lblEndCode.Enabled = True
                txtEndCode.Enabled = True
                txtEndCode.Text = Replace(.CutEndCode, "^M", vbCrLf)
            End If
            'Display in Courier New Bold
            Me.RtHeader.Font = GetFont("Courier New", 12, True, False)
            Me.RtHeader.ForeColor = Color.Blue
            Me.RtHeader.Text = Replace(.GHeader, "^M", vbCrLf)

            Me.RtFooter.Font = GetFont("Courier New", 12, True, False)
            Me.RtFooter.ForeColor = Color.Blue
            Me.RtFooter.Text = Replace(.GFooter, "^M", vbCrLf)

        End With

        InhibitRefresh = False

    End Sub

    Private Sub BtnOk_Click(sender As Object, e As EventArgs) Handles BtnOk.Click
        ' The staged settings become the live settings, and the layer form is redrawn from them.
        PosT = tempPost
        Call frmLayers.DisplayLayers()
        Call frmLayers.DisplayLayerSettings()
        ' An undo entry is pushed and the edit flag set only when ProjectChanged reports a change.
        If ProjectChanged() Then
            Call PushToUndoStack(cmdType.CMD_GCODE_SETTING_CHANGED)
            Call frmMain.SetEditFlag(True)
        End If
        Me.Close()
    End Sub

    Private Sub BtnCancel_Click(sender As Object, e As EventArgs) Handles BtnCancel.Click
        ' Closes without assigning tempPost to PosT and without pushing an undo entry.
        Me.Close()
    End Sub

    Private Sub ChkNumberComments_Click(sender As Object, e As EventArgs) Handles ChkNumberComments.Click
        If InhibitRefresh Then Exit Sub
        tempPost.NumComments = Me.ChkNumberComments.Checked
        ' Calling DisplaySettings after each single-field change keeps every control in line with
        ' tempPost; the option handlers below follow the same pattern.
        Call DisplaySettings()
    End Sub

    Private Sub ChkAddSpaces_Click(sender As Object, e As EventArgs) Handles ChkAddSpaces.Click
        If InhibitRefresh Then Exit Sub
        tempPost.AddSpaces = Me.ChkAddSpaces.Checked
        Call DisplaySettings()
    End Sub

    Private Sub OptNum0_Click(sender As Object, e As EventArgs) Handles OptNum0.Click
        If InhibitRefresh Then Exit Sub
        tempPost.NumStyle = 0
        Call DisplaySettings()
    End Sub

    Private Sub OptNum1_Click(sender As Object, e As EventArgs) Handles OptNum1.Click
        If InhibitRefresh Then Exit Sub
        tempPost.NumStyle = 1
        Call DisplaySettings()
    End Sub

    Private Sub OptNum2_Click(sender As Object, e As EventArgs) Handles OptNum2.Click
        If InhibitRefresh Then Exit Sub
        tempPost.NumStyle = 2
        Call DisplaySettings()
    End Sub

    Private Sub CmbDecimals_Click(sender As Object, e As EventArgs) Handles CmbDecimals.Click
        If InhibitRefresh Then Exit Sub
        ' The selected index maps back to a decimal count, so index 2 gives 3 decimals. Both the
        ' Click and SelectedIndexChanged events apply the same update.
        tempPost.Decimals = CmbDecimals.SelectedIndex + 1
        Call DisplaySettings()
    End Sub

    Private Sub CmbDecimals_SelectedIndexChanged(sender As Object, e As EventArgs) Handles CmbDecimals.SelectedIndexChanged
        If InhibitRefresh Then Exit Sub
        tempPost.Decimals = CmbDecimals.SelectedIndex + 1
        Call DisplaySettings()
    End Sub

    Private Sub OptAbsolute_Click(sender As Object, e As EventArgs) Handles OptAbsolute.Click
        If InhibitRefresh Then Exit Sub
        tempPost.IncrementalOutput = False
        Call DisplaySettings()
    End Sub

    Private Sub OptIncremental_Click(sender As Object, e As EventArgs) Handles OptIncremental.Click
        If InhibitRefresh Then Exit Sub
        tempPost.IncrementalOutput = True
        Call DisplaySettings()
    End Sub

    Private Sub OptRCenter_Click(sender As Object, e As EventArgs) Handles OptRCenter.Click
        If InhibitRefresh Then Exit Sub
        tempPost.CenterAsR = True
        Call DisplaySettings()
    End Sub

    Private Sub OptAbsoluteIJ_Click(sender As Object, e As EventArgs) Handles OptAbsoluteIJ.Click
        If InhibitRefresh Then Exit Sub
        ' The two I/J options are stored as CenterAsR = False, with CenterAbsolute choosing
        ' between absolute and incremental centers.
        tempPost.CenterAsR = False
        tempPost.CenterAbsolute = True
        Call DisplaySettings()
    End Sub

    Private Sub OptIncrementalIJ_Click(sender As Object, e As EventArgs) Handles OptIncrementalIJ.Click
        If InhibitRefresh Then Exit Sub
        tempPost.CenterAsR = False
        tempPost.CenterAbsolute = False
        Call DisplaySettings()
    End Sub

    Private Sub OptThreeAxis_Click(sender As Object, e As EventArgs) Handles optThreeAxis.Click
        If InhibitRefresh Then Exit Sub
        tempPost.ThreeAxisOutput = True
        ' DisplaySettings then enables or disables the start and end code boxes to match the new
        ' mode.
        Call DisplaySettings()
    End Sub

    Private Sub OptTwoAxis_Click(sender As Object, e As EventArgs) Handles optTwoAxis.Click
        If InhibitRefresh Then Exit Sub
        tempPost.ThreeAxisOutput = False
        Call DisplaySettings()
    End Sub

    Private Sub RtHeader_KeyPress(sender As Object, e As KeyPressEventArgs) Handles RtHeader.KeyPress
        ' Typed letters are forced to upper case before they reach the box; pasted text is not
        ' affected by this.
        e.KeyChar = UCase(e.KeyChar)

    End Sub

    Private Sub RtHeader_TextChanged(sender As Object, e As EventArgs) Handles RtHeader.TextChanged
        Dim str As String
        If InhibitRefresh Then Exit Sub
        ' The rich text box separates lines with LF, so CRs are dropped and each LF becomes "^M"
        ' to give the single-line stored form.
        str = Replace(Me.RtHeader.Text, vbCr, "")
        tempPost.GHeader = Replace(str, vbLf, "^M")
        ' A change caused by recoloring only clears the flag. A change the user typed restarts
        ' Timer1 with 1000, so recoloring waits for a pause in typing.
        If InhibitColorize Then
            InhibitColorize = False
        Else
            Call TimerEnable(Me.Timer1, 1000)
        End If
    End Sub

    Private Sub RtFooter_KeyPress(sender As Object, e As KeyPressEventArgs) Handles RtFooter.KeyPress
        e.KeyChar = UCase(e.KeyChar)

    End Sub

    Private Sub RtFooter_TextChanged(sender As Object, e As EventArgs) Handles RtFooter.TextChanged
        Dim str As String
        If InhibitRefresh Then Exit Sub
        str = Replace(Me.RtFooter.Text, vbCr, "")
        tempPost.GFooter = Replace(str, vbLf, "^M")
        If InhibitColorize Then
            InhibitColorize = False
        Else
            Call TimerEnable(Me.Timer1, 1000)
        End If
    End Sub

    Private Sub TxtStartCode_TextChanged(sender As Object, e As EventArgs) Handles txtStartCode.TextChanged
        If InhibitRefresh Then Exit Sub
        ' A plain TextBox separates lines with CRLF, so the whole pair is replaced by "^M" here.
        tempPost.CutStartCode = Replace(Me.txtStartCode.Text, vbCrLf, "^M")
    End Sub

    Private Sub TxtStartCode_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtStartCode.KeyPress
        e.KeyChar = UCase(e.KeyChar)
    End Sub

    Private Sub TxtEndCode_TextChanged(sender As Object, e As EventArgs) Handles txtEndCode.TextChanged
        If InhibitRefresh Then Exit Sub
        tempPost.CutEndCode = Replace(Me.txtEndCode.Text, vbCrLf, "^M")
    End Sub

    Private Sub TxtEndCode_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtEndCode.KeyPress
        e.KeyChar = UCase(e.KeyChar)
    End Sub

    Private Sub TxtStartBlockNum_TextChanged(sender As Object, e As EventArgs) Handles txtStartBlockNum.TextChanged

        Dim i As Integer

        ' These handlers do not check InhibitRefresh, so DisplaySettings writing the box also
        ' writes the same value back. Val reads up to the first non-numeric character, so "12A"
        ' gives 12, and empty or non-numeric text gives 0, which is ignored and leaves the last
        ' positive value in place.
        i = Val(Me.txtStartBlockNum.Text)
        If (i > 0) Then
            tempPost.NumFirstBlock = i
        End If

    End Sub

    Private Sub TxtBlockNumIncrement_TextChanged(sender As Object, e As EventArgs) Handles txtBlockNumIncrement.TextChanged

        Dim i As Integer

        i = Val(Me.txtBlockNumIncrement.Text)
        If (i > 0) Then
            tempPost.NumBlockInc = i
        End If

    End Sub

    Private Sub TxtBlockNumMaxDigits_TextChanged(sender As Object, e As EventArgs) Handles txtBlockNumMaxDigits.TextChanged

        Dim i As Integer

        i = Val(Me.txtBlockNumMaxDigits.Text)
        If (i > 0) Then
            tempPost.NumMaxDigits = i
        End If

    End Sub

    Private Sub TxtNCFileExtension_Validated(sender As Object, e As EventArgs) Handles txtNCFileExtension.Validated

        Dim strExt As String

        strExt = Me.txtNCFileExtension.Text.ToUpper
        ' These three extensions are refused and the earlier value is kept, but the box still
        ' shows the refused text until DisplaySettings runs again.
        Select Case strExt
        Case "STK", "SNC", "DXF"
            Exit Sub
        Case Else
        End Select
        tempPost.NCFileExtension = Me.txtNCFileExtension.Text.ToUpper
    End Sub

    Private Sub TxtNCFileExtension_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtNCFileExtension.KeyPress

        Dim str As String
        'Stop displaying the ding when a key is pressed
        str = UCase(e.KeyChar)

        ' Enter is swallowed so the box does not beep; other control characters such as Backspace
        ' pass through unchanged.
        If str = vbCr Then
            e.Handled = True
            Exit Sub
        End If
        If AscW(str) < 32 Then Exit Sub 'Allow control characters
        ' Characters that cannot appear in file names, plus the comma, are blocked as they are
        ' typed.
        If InStr("\/:*?<>|,", str) > 0 Then
            e.Handled = True
            Exit Sub
        End If

    End Sub

    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick
        ' The flag is set again before each box is recolored because the TextChanged of the first
        ' box resets it to False.
        InhibitColorize = True
        Call ColorizeProgram(RtHeader)
        InhibitColorize = True
        Call ColorizeProgram(RtFooter)
        Timer1.Enabled = False
    End Sub


    ''' <summary>
    ''' Rebuilds the whole box as RTF in a temporary file, with each line passed through
    ''' ColorizeLine, then loads the result through the Rtf property and restores the caret offset.
    ''' Progress is shown in frmMain's status bar.
    ''' </summary>
    Public Sub ColorizeProgram(ByRef iRTB As RichTextBox)
        Dim strArray() As String
        Dim strHeader As String
        Dim i As Integer
        Dim iLinesDone As Integer
        Dim FileNum As Integer
        Dim TempFile As String
        Dim iLineNumber As Integer
        Dim iSelStart As Integer
        Dim NumChars As Integer
        Dim NumLines As Integer
        Dim iPercent As Integer
        Dim charCount As Integer


        strArray = iRTB.Lines
        iSelStart = iRTB.SelectionStart
        charCount = 0
        frmMain.stMessage.Text = "Coloring Program...  0%"
        frmMain.sBar.Refresh()
        FileNum = FreeFile()
        TempFile = System.IO.Path.GetTempFileName()
        FileOpen(FileNum, TempFile, OpenMode.Output)
        ' Both font table entries name the box's current font; f1 is used only by the closing
        ' paragraph.
        Print(FileNum, "{\rtf1\ansi\ansicpg1252\deff0\deflang1033")
        Print(FileNum, "{\fonttbl{\f0\fnil\fcharset0 ")
        Print(FileNum, iRTB.Font.Name & ";}")
        Print(FileNum, "{\f1\fnil\fcharset0 ")
        PrintLine(FileNum, iRTB.Font.Name & ";}}")
        ' The color table begins with an empty entry (RTF index 0 = auto color), so editColors(i)
        ' becomes \cf i for i = 1 to 30.
        Print(FileNum, "{\colortbl ;")

        For i = 1 To 30
            ' Each color is split by masks into its three bytes; for example &HFF8000 gives red =
            ' &HFF0000 / &H10000 = 255, green = &H8000 / &H100 = 128, blue = 0.
            strHeader = "\red" & (editColors(i) And &HFF0000) / &H10000
            strHeader = strHeader & "\green" & (editColors(i) And &HFF00&) / &H100
            strHeader = strHeader & "\blue" & (editColors(i) And &HFF&)
            Print(FileNum, strHeader & ";")
        Next i
        PrintLine(FileNum, "}")
        Print(FileNum, "\viewkind4\uc1\pard")
        If (iRTB.Font.Bold) Then Print(FileNum, "\b")
        If (iRTB.Font.Italic) Then Print(FileNum, "\i")
        Print(FileNum, "\f0\fs")
        ' RTF font sizes are counted in half points, so a 12 point font is written as \fs24.
        PrintLine(FileNum, Trim(Fix(iRTB.Font.Size * 2)))

        NumChars = iRTB.TextLength
        ' The backward scan finds the last non-empty line so that trailing blank lines are not
        ' written. If every line is empty, iLineNumber stays at the upper bound and all lines are
        ' written. An empty box gives -1, and both loops are skipped.
        iLineNumber = UBound(strArray, 1)
        NumLines = UBound(strArray, 1)
        For i = NumLines To 0 Step -1
            If strArray(i) <> "" Then
                iLineNumber = i
                Exit For
            End If
        Next i

        For i = 0 To iLineNumber
            If i < UBound(strArray, 1) Then
                PrintLine(FileNum, ColorizeLine(strArray(i)) & "\par")
            Else
                Print(FileNum, ColorizeLine(strArray(i)) & "\par")
            End If
            ' Each line adds 2 for its line break, so the percentage is only an estimate; it is
            ' refreshed once every 200 lines to keep status bar updates rare.
            charCount = charCount + strArray(i).Length + 2
            iLinesDone = iLinesDone + 1
            If iLinesDone Mod 200 = 0 Then
                iPercent = CInt(Fix((charCount / NumChars) * 100))
                frmMain.stMessage.Text = "Coloring Program...  " & iPercent & "%"
                frmMain.sBar.Refresh()
            End If
        Next i
        frmMain.stMessage.Text = "Coloring Complete, Loading..."
        frmMain.sBar.Refresh()

        PrintLine(FileNum, "\f1\fs20\cf0\par")
        PrintLine(FileNum, "}")
        FileClose(FileNum)

        ' Loading the RTF replaces the text and raises TextChanged, which is why Timer1_Tick sets
        ' InhibitColorize first.
        iRTB.Rtf = File.ReadAllText(TempFile)
        File.Delete(TempFile)
        ' The caret is restored by character offset, since recoloring changes the formatting of
        ' the lines.
        iRTB.SelectionStart = iSelStart
        frmMain.stMessage.Text = ""
        frmMain.sBar.Refresh()

    End Sub

    Private Sub mnuFileImport_Click(sender As Object, e As System.EventArgs) Handles mnuFileImport.Click
        Dim fDialog As New OpenFileDialog
        Dim strFilter As String
        Dim strFilename As String
        Dim strLine As String
        Dim strTemp As String
        Dim varI As Double
        Dim strSection As String = ""
        Dim strKeyword As String
        Dim intPos As Integer
        Dim LineCount As Integer = 0
        Dim strT As String

        On Error GoTo ErrorHandler

        strFilter = "SketchNC Settings Files (*.ini;*.snc)|*.ini;*.snc|"
        strFilter = strFilter & "All Files (*.*)|*.*"
        fDialog.Filter = strFilter
        fDialog.Title = "Open G-Code Output Settings"
        If fDialog.ShowDialog() <> System.Windows.Forms.DialogResult.OK Then Exit Sub
        strFilename = fDialog.FileName
        Dim lines() As String = File.ReadAllLines(strFilename, System.Text.Encoding.Default)

        ' Lines are matched on a trimmed, upper-cased copy, so section and key names are not case
        ' sensitive; for example "[G-Code Settings]" becomes section "G-CODE SETTINGS".
        For Each line In lines
            strLine = line
            strTemp = strLine.Trim.ToUpper
            If (strTemp = "") Then Continue For
            If (strTemp.Substring(0, 1) = "[") Then
                strSection = Mid(strTemp, 2)
                If RightStr(strSection, 1) = "]" Then
                    strSection = strSection.Substring(0, Len(strSection) - 1)
                End If
            End If
            ' Keys outside the G-code settings section are ignored, as are lines that come before
            ' any section header.
            If strSection <> "G-CODE SETTINGS" Then Continue For
            intPos = InStr(1, strTemp, "=")
            If (intPos > 0) Then
                strKeyword = Trim(strTemp.Substring(0, intPos - 1))
                ' A key with nothing after "=" is blanked, so the Select below matches nothing and
                ' the field is left unchanged.
                If intPos < Len(strTemp) Then
                    varI = Val(Trim(Mid(strTemp, intPos + 1)))
                Else
                    strKeyword = ""
                End If
                Select Case strKeyword
                Case "DECIMALS"
                    tempPost.Decimals = varI
                Case "DEFAULT FILE EXTENSION"
                    tempPost.NCFileExtension = Trim(Mid(strTemp, intPos + 1))
                Case "THREE AXIS OUTPUT"
                    ' Flags are True for any non-zero value, so the -1 written by export for True
                    ' reads back as True.
                    tempPost.ThreeAxisOutput = varI <> 0
                Case "INCREMENTAL OUTPUT"
                    tempPost.IncrementalOutput = varI <> 0
                Case "ARC CENTER ABSOLUTE"
                    tempPost.CenterAbsolute = varI <> 0
                Case "ARC CENTER AS R"
                    tempPost.CenterAsR = varI <> 0
                Case "BLOCK NUMBERING STYLE"
                    tempPost.NumStyle = varI
                Case "NUMBER START BLOCK"
                    tempPost.NumFirstBlock = varI
                Case "NUMBER BLOCK INCREMENT"
                    tempPost.NumBlockInc = varI
                Case "NUMBER MAX DIGITS"
                    tempPost.NumMaxDigits = varI
                Case "NUMBER COMMENT BLOCKS"
                    tempPost.NumComments = varI <> 0
                Case "INSERT SPACES"
                    tempPost.AddSpaces = varI <> 0
                Case "CUT START CODE"
                    ' Code text is taken from the original line rather than the upper-cased copy,
                    ' so its case is kept. Only the text after the first "=" is used, with leading
                    ' spaces removed, and "^M" markers stay in their stored form.
                    tempPost.CutStartCode = LTrim(Mid(strLine, InStr(1, strLine, "=") + 1))
                Case "CUT END CODE"
                    tempPost.CutEndCode = LTrim(Mid(strLine, InStr(1, strLine, "=") + 1))
                Case "G-CODE HEADER"
                    tempPost.GHeader = LTrim(Mid(strLine, InStr(1, strLine, "=") + 1))
                Case "G-CODE FOOTER"
                    tempPost.GFooter = LTrim(Mid(strLine, InStr(1, strLine, "=") + 1))
                Case "TOOL CHANGE CODE"
                    tempPost.ToolChangeCode = LTrim(Mid(strLine, InStr(1, strLine, "=") + 1))
                End Select
            End If
        Next

        ' Settings that were read are applied to tempPost only; they reach PosT only if OK is
        ' pressed.
        Call DisplaySettings()
        Call ColorizeProgram(RtHeader)
        Call ColorizeProgram(RtFooter)
        Exit Sub

' Errors are logged and reported. Values read before the error stay in tempPost and are displayed.
ErrorHandler:
        strT = "Error in frmGCodeExport::mnuFileImport_Click!  " & Err.Number & ", " & Err.Description
        Call AddToErrorLog(strT)
        MsgM = "Error reading file!"
        MsgR = MsgBox(MsgM, MsgBoxStyle.Exclamation, "StickFont")
        Call DisplaySettings()

    End Sub

    Private Sub mnuFileExport_Click(sender As Object, e As EventArgs) Handles mnuFileExport.Click
        Dim fDialog As New SaveFileDialog
        Dim strFilter As String
        Dim strFilename As String
        Dim numFile As Integer
        Dim strT As String

        On Error GoTo ErrorHandler

        strFilter = "SketchNC Settings Files (*.ini)|*.ini|"
        strFilter = strFilter & "All Files (*.*)|*.*"
        fDialog.Filter = strFilter
        fDialog.Title = "Save G-Code Output Settings"
        fDialog.FileName = ""
        If fDialog.ShowDialog() <> System.Windows.Forms.DialogResult.OK Then Exit Sub
        numFile = FreeFile()
        strFilename = fDialog.FileName
        FileOpen(numFile, strFilename, OpenMode.Output)

        With tempPost
            PrintLine(numFile, "[G-Code Settings]")
            ' Keys are written with a leading space and spaces around "="; the import routine
            ' trims both away.
            PrintLine(numFile, " Decimals = " & .Decimals)
            PrintLine(numFile, " Default File Extension = " & .NCFileExtension)
            ' CLng writes True as -1 and False as 0, which the import routine reads back with its
            ' non-zero test.
            PrintLine(numFile, " Three Axis Output = " & CLng(.ThreeAxisOutput))
            PrintLine(numFile, " Incremental Output = " & CLng(.IncrementalOutput))
            PrintLine(numFile, " Arc Center Absolute = " & CLng(.CenterAbsolute))
            PrintLine(numFile, " Arc Center As R = " & CLng(.CenterAsR))
            PrintLine(numFile, " Block Numbering Style = " & CLng(.NumStyle))
            PrintLine(numFile, " Number Comment Blocks = " & CLng(.NumComments))
            PrintLine(numFile, " Number Start Block = " & CLng(.NumFirstBlock))
            PrintLine(numFile, " Number Block Increment = " & CLng(.NumBlockInc))
            PrintLine(numFile, " Number Max Digits = " & CLng(.NumMaxDigits))
            PrintLine(numFile, " Insert Spaces = " & CLng(.AddSpaces))
            ' Code fields are written in their "^M" form, so each one stays on a single line of
            ' the file.
            PrintLine(numFile, " Cut Start Code = " & .CutStartCode)
            PrintLine(numFile, " Cut End Code = " & .CutEndCode)
            PrintLine(numFile, " G-Code Header = " & .GHeader)
            PrintLine(numFile, " G-Code Footer = " & .GFooter)
            PrintLine(numFile, " Tool Change Code = " & .ToolChangeCode)
            PrintLine(numFile, "")
        End With

        FileClose(numFile)
        Exit Sub

ErrorHandler:
        strT = "Error in frmGCodeExport::mnuFileExport_Click!  " & Err.Number & ", " & Err.Description
        Call AddToErrorLog(strT)
        ' The file is closed here too, so an error while writing does not leave the file number
        ' open.
        FileClose(numFile)
        MsgM = "Error writing file!"
        MsgR = MsgBox(MsgM, MsgBoxStyle.Exclamation, "StickFont")

    End Sub

End Class
