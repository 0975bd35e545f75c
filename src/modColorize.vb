Module modColorize

    Private Const AlphaString = "ABCDEFGHIJKLMNOPQRSTUVWXYZ"

    ''' <summary>
    ''' Index 0 is never filled. Slots 1 to 68 line up with RTF color numbers, because \colortbl
    ''' starts with an empty default entry.
    ''' </summary>
    Public editColors() As Long = New Long(68) {}

    ''' <summary>
    ''' Must run before ColorizeProgram, or every color-table entry is written as 0, which is black.
    ''' </summary>
    Public Sub GetAddressColors()

        Dim i As Integer
        Dim lColorList() As Integer = {255, 255, 255, 4227200, 4227200, 57311, 16744448, 4227200, 255, 255,
                                       255, 32768, 8388608, 51712, 33023, 32768, 32768, 32768, 8388608, 8388608,
                                       255, 255, 255, 255, 255, 16711680, 8355711, 8388863, 8388863, 0,
                                       16711680, 255, 65280, 16744448, 255, 65280, 16744448, 255, 16711680, 65280,
                                       16744448, 65280, 16744448, 255, 65280, 16744448, 255, 65280, 16744448, 65280,
                                       16744448, 65280, 16744512, 255, 65280, 16744448, 8388863, 65535, 8388608, 16711680,
                                       65280, 16744512, 65280, 16744448, 65280, 16744448, 65280, 16744448}

        For i = 1 To 68
            editColors(i) = lColorList(i - 1)
        Next

    End Sub

    ''' <summary>
    ''' Builds a whole RTF document in a temp file, with one \par per source line, then loads it
    ''' back into the box.
    ''' </summary>
    Public Sub ColorizeProgram(ByRef iRTB As RichTextBox)

        Dim TempFilename1, TempFilename2, Tstring As String
        Dim FileHandle As Integer
        Dim i, Plen As Integer
        Dim Perc, LineCount, CharCount As Integer

        CharCount = 0
        frmMain.stMessage.Text = "Coloring Program...  0%"

        'Create temp files
        TempFilename1 = System.IO.Path.GetTempFileName()	   ' Hold unformatted program
        iRTB.SaveFile(TempFilename1, RichTextBoxStreamType.PlainText)

        FileHandle = FreeFile()
        TempFilename2 = System.IO.Path.GetTempFileName     'hold colorized program

        'Open file for output
        FileOpen(FileHandle, TempFilename2, OpenMode.Output)

        'Write RTF header
        Print(FileHandle, "{\rtf1\ansi\ansicpg1252\deff0\deflang1033")
        Print(FileHandle, "{\fonttbl{\f0\fnil\fcharset0 ")
        Print(FileHandle, iRTB.Font.Name & ";}")
        Print(FileHandle, "{\f1\fnil\fcharset0 ")
        PrintLine(FileHandle, iRTB.Font.Name & ";}}")

        'Write Colortable
        Print(FileHandle, "{\colortbl ;")
        ' Only slots 1 to 30 go into the table: 1 to 26 for letters A to Z, 27 for bracket and
        ' semicolon comments, 28 for comparators and # [ ], 29 for keywords and a leading /, 30
        ' for symbols.
        For i = 1 To 30
            ' The high byte is read as red, so 16744448 (&HFF8000) gives red 255, green 128, blue
            ' 0.
            Tstring = "\red" & (editColors(i) And &HFF0000) / 65536
            Tstring = Tstring & "\green" & (editColors(i) And &HFF00) / 256
            Tstring = Tstring & "\blue" & (editColors(i) And &HFF)
            Print(FileHandle, Tstring & ";")
        Next
        PrintLine(FileHandle, "}")

        'Write fonts
        Print(FileHandle, "\viewkind4\uc1\pard")
        If iRTB.Font.Bold Then Print(FileHandle, "\b")
        If iRTB.Font.Italic Then Print(FileHandle, "\i")
        Print(FileHandle, "\f0\fs")
        ' \fs counts half-points, so a 10.5 pt font becomes 21.
        PrintLine(FileHandle, Trim(Fix(iRTB.Font.Size * 2)))

        'Now open rtb, read a line, colorize and write it to the file
        Plen = FileLen(TempFilename1)
        For Each TempStr As String In IO.File.ReadAllLines(TempFilename1)
            PrintLine(FileHandle, ColorizeLine(TempStr) & "\par")
            ' Adds 2 for the line break that ReadAllLines drops, so the percentage is only an
            ' estimate. An empty file never enters the loop, so a Plen of 0 is never divided by.
            CharCount = CharCount + TempStr.Length + 2
            LineCount = LineCount + 1
            If (LineCount Mod 200) = 0 Then
                Perc = Int((CharCount / Plen) * 100)
                frmMain.stMessage.Text = "Coloring Program...  " & Perc & "%"
            End If
        Next

        frmMain.stMessage.Text = "Coloring Complete, Loading..."

        'Write RTF trailer
        PrintLine(FileHandle, "\f1\fs20\cf0\par")
        PrintLine(FileHandle, "}")

        'Close file
        FileClose(FileHandle)
        iRTB.Rtf = IO.File.ReadAllText(TempFilename2)

        'Kill temp files
        IO.File.Delete(TempFilename1)
        IO.File.Delete(TempFilename2)
        frmMain.stMessage.Text = ""

    End Sub

    ''' <summary>
    ''' Matching is done on the uppercased copy bst, while output is taken from ast, so the original
    ''' case is kept.
    ''' </summary>
    Public Function ColorizeLine(ByVal ast As String) As String
        Dim bst, tstr As String
        Dim pos1 As Integer
        Dim ftmp, lastColor As Integer
        Dim CastChar As String
        Dim InBrackets As Boolean

        InBrackets = False
        ' Four blanks after the line keep the reserved word tests below from matching a shorter
        ' tail, such as a last N inside ROUND. They add nothing to the output.
        bst = UCase(ast) & Space(4)
        tstr = ""
        ftmp = -1
        pos1 = 1
NextChar:

        If pos1 > Len(bst) Then Return tstr
        CastChar = Mid(bst, pos1, 1)
        ' Inside a comment every character is copied as is (\, { and } escaped) until ")". A ";"
        ' comment has no closer, so it runs to the end of the line.
        If InBrackets Then
            If InStr("\{}", CastChar) > 0 Then tstr = tstr & "\"
            tstr = tstr & Mid(ast, pos1, 1)
            pos1 = pos1 + 1
            If CastChar = ")" Then InBrackets = False
            GoTo NextChar
        End If

        'comment or macro define
        If CastChar = "/" And tstr = "" Then
            ' tstr is empty only at the first character of the line.
            tstr = tstr & "\cf29 " & CastChar
            pos1 = pos1 + 1
            GoTo NextChar
        End If

        If InStr(1, AlphaString, CastChar) Then
            '5 character reserved words

            If InStr(1, "WHILE|ROUND|POPEN|PCLOS|DPRNT|BPRNT|SETVN", Mid(bst, pos1, 5)) Then
                ' Longer words are tried first, so a word such as WHILE is not split into WH and a
                ' variable.
                tstr = tstr & "\cf29 " & Mid(ast, pos1, 5)
                lastColor = 29
                pos1 = pos1 + 5
                GoTo NextChar
            End If

            '4 character reserved words
            If InStr(1, "GOTO|THEN|ATAN|ACOS|ASIN|SQRT", Mid(bst, pos1, 4)) Then
                tstr = tstr & "\cf29 " & Mid(ast, pos1, 4)
                lastColor = 29
                pos1 = pos1 + 4
                GoTo NextChar
            End If

            ' 3 character reserved words
            If InStr(1, "END|XOR|MOD|AND|SIN|COS|TAN|ATN|SQR|ABS|BIN|BCD|RND|FIX|FUP|EXP", Mid(bst, pos1, 3)) Then
                tstr = tstr & "\cf29 " & Mid(ast, pos1, 3)
                lastColor = 29
                pos1 = pos1 + 3
                GoTo NextChar
            End If


            ' 2 character reserved words
            If InStr(1, "IF|DO|OR|LN|TH|WH", Mid(bst, pos1, 2)) Then
                tstr = tstr & "\cf29 " & Mid(ast, pos1, 2)
                lastColor = 29
                pos1 = pos1 + 2
                GoTo NextChar
            End If

            ' Comparators
            If InStr(1, "EQ|NE|LT|GT|LE|GE", Mid(bst, pos1, 2)) Then
                If ftmp <> 28 Then tstr = (tstr & "\cf28 " & Mid(ast, pos1, 2))
                lastColor = 28
                pos1 = pos1 + 2
                GoTo NextChar
            End If

            ' Ok, must be a variable name then
            If Not InBrackets Then
                ' A is 65, so letters map to colors 1 to 26. lastColor holds the last color emitted, so a
                ' run of the same letter gets only one \cf.
                ftmp = AscW(CastChar) - 64
                If ftmp <> lastColor Then
                    tstr = tstr & "\cf" & ftmp & " "
                    lastColor = ftmp
                End If
                tstr = tstr & Mid(ast, pos1, 1)
                pos1 = pos1 + 1
                GoTo NextChar
            End If
        End If

        If Not InBrackets Then
            If CastChar = "(" Then
                tstr = tstr & "\cf27 "
                lastColor = 27
                InBrackets = True
                GoTo AddCast
            End If

            ' Like "/", a ";" opens a comment only as the first character of the line.
            If CastChar = ";" And tstr = "" Then
                tstr = tstr & "\cf27 "
                InBrackets = True
                GoTo AddCast
            End If

            If CastChar = "#" Or CastChar = "[" Or CastChar = "]" Then
                If ftmp <> 28 Then tstr = tstr & "\cf28 "
                lastColor = 28
                GoTo AddCast
            End If

            Select Case AscW(CastChar)
                ' Characters not listed here, such as digits, space, . + - * / and =, keep
                ' whatever color is current.
                Case 33, 34, 36 To 39, 44, 58 To 60, 62 To 64, 92, 95, 96, 124, 126
                    ftmp = 30
                    If ftmp <> lastColor Then
                        tstr = tstr & "\cf30 "
                        lastColor = ftmp
                    End If
            End Select
        End If

AddCast:
        ' \, { and } are RTF control characters, so each is written after a backslash.
        If InStr("\{}", CastChar) > 0 Then tstr = tstr & "\"
        tstr = tstr & Mid(ast, pos1, 1)
        pos1 = pos1 + 1
        GoTo NextChar
    End Function

    ''' <summary>
    ''' Writes a color table with a single entry, so \cf1 is always iColor.
    ''' </summary>
    Public Sub SetFontColor(ByVal iRTB As RichTextBox, ByVal iColor As Long)
        Dim tStart As String
        Dim Tend As String
        Dim newRTF As String

        ''Create a dummy with the font colorized to iColor

        newRTF = iRTB.Text ' use this as the base
        ' Remove any reserved characters that would break the RTF
        '   - this translates { to [, } to ] and \ to \\
        newRTF = Replace(newRTF, "{", "[")
        newRTF = Replace(newRTF, "}", "]")
        newRTF = Replace(newRTF, "\", "\\")

        'Write RTF header
        tStart = "{\rtf1\ansi\ansicpg1252\deff0\deflang1033{\fonttbl{\f0\fnil\fcharset0 " & iRTB.Font.Name & ";}"
        tStart = tStart & "{\f1\fnil\fcharset0 " & iRTB.Font.Name & ";}}" & vbCrLf
        'Write Colortable
        tStart = tStart & "{\colortbl ;"
        tStart = tStart & "\red" & (iColor And &HFF0000) / 65536
        tStart = tStart & "\green" & (iColor And &HFF00) / 256
        tStart = tStart & "\blue" & (iColor And &HFF)
        tStart = tStart & ";}" & vbCrLf


        'Write fonts
        tStart = tStart & "\viewkind4\uc1\pard"
        If iRTB.Font.Bold Then tStart = tStart & "\b"
        If iRTB.Font.Italic Then tStart = tStart & "\i"
        tStart = tStart & "\f0\fs"
        tStart = tStart & Trim(Fix(iRTB.Font.Size * 2)) & vbCrLf

        tStart = tStart & "\cf1 "
        'Write RTF trailer
        Tend = "\f1\fs20\cf0\par" & vbCrLf & "}" & vbCrLf
        ' Each line feed becomes an RTF \par break. The CR added before it only lays out the RTF
        ' source.
        newRTF = Replace(newRTF, vbLf, vbCrLf & "\par ")
        iRTB.Rtf = tStart & newRTF & Tend

    End Sub

End Module
