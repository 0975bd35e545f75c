'------------------------------------------------------------------------------
' Stand-in for ttf_to_chr.exe, the outside converter from a TrueType font to a
' .chr font that the font manager starts (FrmFontManager, File > Convert True
' Type Font to CHR Font) as  ttf_to_chr.exe -PATH="<font folder>".
' The user picks a font installed on this machine; Convert writes
' <font folder>/<font name in lower case>.chr with the outlines of the printable
' characters 0x20-0x7E, flattened to straight lines, in the token form the
' program's font reader reads ("NCHR_hh width; S x,y L x,y ..."): 21 units are
' the cap height, y = 0 is the baseline, the width is the glyph's advance.
'------------------------------------------------------------------------------
Imports System.Drawing.Drawing2D
Imports System.Globalization

Module modConvert
    ' Folder the font is written to, from -PATH="<folder>" on the command line
    Public FontFolder As String = ""

    <STAThread()>
    Public Sub Main()
        Dim Arg As String
        For Each Arg In Environment.GetCommandLineArgs().Skip(1)
            If Arg.ToUpper.StartsWith("-PATH=") Then FontFolder = Arg.Substring(6).Trim(""""c)
        Next
        ' Without -PATH the font goes to the current folder
        If FontFolder = "" Then FontFolder = Environment.CurrentDirectory
        Application.EnableVisualStyles()
        Application.Run(New frmConvert)
    End Sub

    ' Regular when the font has it, else the first style it has
    Public Function UsableStyle(ByVal Family As FontFamily) As FontStyle
        Dim Style As FontStyle
        For Each Style In {FontStyle.Regular, FontStyle.Bold, FontStyle.Italic, FontStyle.Bold Or FontStyle.Italic}
            If Family.IsStyleAvailable(Style) Then Return Style
        Next
        Return FontStyle.Regular
    End Function

    ' <folder>/<font name in lower case>.chr, the name the program looks the font up by
    Public Function FontFileName(ByVal Family As FontFamily, ByVal FolderPath As String) As String
        Dim FName As String = Family.Name.ToLower, c As Char
        For Each c In IO.Path.GetInvalidFileNameChars
            FName = FName.Replace(c, "_"c)
        Next
        Return IO.Path.Combine(FolderPath, FName & ".chr")
    End Function

    ''' <summary>
    ''' Writes the font file FName: one line "NCHR_hh width; S x,y L x,y ..." per character
    ''' 0x20-0x7E. The outline comes from GraphicsPath.AddString, flattened to straight lines and
    ''' scaled so that the capital H is 21 high with its foot on y = 0. A character with no
    ''' outline (the space) is written as "NCHR_hh width;".
    ''' </summary>
    Public Sub ConvertFont(ByVal Family As FontFamily, ByVal FName As String)
        Const EmSize As Single = 1000, Flatness As Single = 1.5
        Dim Style As FontStyle = UsableStyle(Family)
        Dim Fmt As StringFormat = CType(StringFormat.GenericTypographic.Clone, StringFormat)
        Dim Baseline As Single, CapHeight As Single, Scale As Double, Code As Integer
        Dim Lines As New List(Of String), Line As String
        ' Trailing spaces are measured too, so the space gets its advance
        Fmt.FormatFlags = Fmt.FormatFlags Or StringFormatFlags.MeasureTrailingSpaces
        ' The capital H stands on the baseline and reaches the cap height
        Using hPath As New GraphicsPath
            hPath.AddString("H", Family, Style, EmSize, PointF.Empty, Fmt)
            Dim hBox As RectangleF = hPath.GetBounds
            Baseline = hBox.Bottom : CapHeight = hBox.Height
        End Using
        ' A font without an H (symbols) takes the baseline from its ascent and 70% of the em
        ' as cap height
        If CapHeight <= 0 Then
            Baseline = EmSize * Family.GetCellAscent(Style) / Family.GetEmHeight(Style)
            CapHeight = EmSize * 0.7
        End If
        Scale = 21 / CapHeight
        Using bmp As New Bitmap(1, 1), gr As Graphics = Graphics.FromImage(bmp), fnt As New Font(Family, EmSize, Style, GraphicsUnit.Pixel)
            gr.PageUnit = GraphicsUnit.Pixel
            For Code = &H20 To &H7E
                Line = "NCHR_" & Hex(Code) & " " & Num(gr.MeasureString(ChrW(Code), fnt, PointF.Empty, Fmt).Width * Scale)
                Using gPath As New GraphicsPath
                    gPath.AddString(ChrW(Code), Family, Style, EmSize, PointF.Empty, Fmt)
                    If gPath.PointCount > 0 Then gPath.Flatten(New Matrix, Flatness)
                    Line &= Strokes(gPath, Baseline, Scale)
                End Using
                Lines.Add(Line)
            Next
        End Using
        IO.File.WriteAllLines(FName, Lines)
    End Sub

    ' The figures of a flattened path as "; S x,y L x,y ..."; a closed figure ends on its
    ' start point. A path with no figure gives ";".
    Private Function Strokes(ByVal gPath As GraphicsPath, ByVal Baseline As Single, ByVal Scale As Double) As String
        Dim Pts() As PointF, Types() As Byte, i As Integer, nPts As Integer = 0
        Dim Result As String = "", Figure As String = "", First As String = "", Last As String = "", P As String
        If gPath.PointCount = 0 Then Return ";"
        Pts = gPath.PathPoints : Types = gPath.PathTypes
        For i = 0 To Pts.Length - 1
            ' Path y runs down from the top of the line; font y runs up from the baseline
            P = Num(Pts(i).X * Scale) & "," & Num((Baseline - Pts(i).Y) * Scale)
            If (Types(i) And PathPointType.PathTypeMask) = PathPointType.Start Then
                If nPts > 1 Then Result &= Figure
                Figure = "; S" & P : First = P : Last = P : nPts = 1
            ElseIf P <> Last Then
                Figure &= " L" & P : Last = P : nPts += 1
            End If
            If (Types(i) And PathPointType.CloseSubpath) <> 0 AndAlso Last <> First Then
                Figure &= " L" & First : Last = First : nPts += 1
            End If
        Next
        If nPts > 1 Then Result &= Figure
        If Result = "" Then Result = ";"
        Return Result
    End Function

    ' Up to three decimals with "." as the decimal point, as the font reader reads them
    Private Function Num(ByVal Value As Double) As String
        If Math.Abs(Value) < 0.0005 Then Return "0"
        Return Value.ToString("0.###", CultureInfo.InvariantCulture)
    End Function
End Module

Public Class frmConvert
    Inherits System.Windows.Forms.Form

    ' Installed font families in the order of lstFonts
    Private Families As New List(Of FontFamily)

    Public Sub New()
        InitializeComponent()
    End Sub

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    Private components As System.ComponentModel.IContainer
    Friend WithEvents lblFont As System.Windows.Forms.Label
    Friend WithEvents lstFonts As System.Windows.Forms.ListBox
    Friend WithEvents picPreview As System.Windows.Forms.PictureBox
    Friend WithEvents lblFolder As System.Windows.Forms.Label
    Friend WithEvents btnConvert As System.Windows.Forms.Button
    Friend WithEvents btnClose As System.Windows.Forms.Button

    Private Sub InitializeComponent()
        Me.lblFont = New System.Windows.Forms.Label()
        Me.lstFonts = New System.Windows.Forms.ListBox()
        Me.picPreview = New System.Windows.Forms.PictureBox()
        Me.lblFolder = New System.Windows.Forms.Label()
        Me.btnConvert = New System.Windows.Forms.Button()
        Me.btnClose = New System.Windows.Forms.Button()
        CType(Me.picPreview, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lblFont
        '
        Me.lblFont.AutoSize = True
        Me.lblFont.Location = New System.Drawing.Point(12, 12)
        Me.lblFont.Name = "lblFont"
        Me.lblFont.Text = "TrueType font:"
        '
        'lstFonts
        '
        Me.lstFonts.IntegralHeight = False
        Me.lstFonts.Location = New System.Drawing.Point(12, 32)
        Me.lstFonts.Name = "lstFonts"
        Me.lstFonts.Size = New System.Drawing.Size(396, 200)
        Me.lstFonts.TabIndex = 0
        '
        'picPreview
        '
        Me.picPreview.BackColor = System.Drawing.Color.White
        Me.picPreview.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.picPreview.Location = New System.Drawing.Point(12, 240)
        Me.picPreview.Name = "picPreview"
        Me.picPreview.Size = New System.Drawing.Size(396, 56)
        '
        'lblFolder
        '
        Me.lblFolder.AutoEllipsis = True
        Me.lblFolder.Location = New System.Drawing.Point(12, 304)
        Me.lblFolder.Name = "lblFolder"
        Me.lblFolder.Size = New System.Drawing.Size(396, 20)
        '
        'btnConvert
        '
        Me.btnConvert.Location = New System.Drawing.Point(232, 332)
        Me.btnConvert.Name = "btnConvert"
        Me.btnConvert.Size = New System.Drawing.Size(85, 26)
        Me.btnConvert.TabIndex = 1
        Me.btnConvert.Text = "Convert"
        '
        'btnClose
        '
        Me.btnClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnClose.Location = New System.Drawing.Point(323, 332)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(85, 26)
        Me.btnClose.TabIndex = 2
        Me.btnClose.Text = "Close"
        '
        'frmConvert
        '
        Me.AcceptButton = Me.btnConvert
        Me.CancelButton = Me.btnClose
        Me.ClientSize = New System.Drawing.Size(420, 370)
        Me.Controls.Add(Me.lblFont)
        Me.Controls.Add(Me.lstFonts)
        Me.Controls.Add(Me.picPreview)
        Me.Controls.Add(Me.lblFolder)
        Me.Controls.Add(Me.btnConvert)
        Me.Controls.Add(Me.btnClose)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmConvert"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Convert TrueType Font to CHR Font"
        CType(Me.picPreview, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub

    Private Sub FrmConvert_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim Family As FontFamily
        lblFolder.Text = "Save in: " & FontFolder
        ' The collection names a family once for each of its font files, so each name is
        ' listed once
        For Each Family In New Text.InstalledFontCollection().Families
            If Not Families.Any(Function(f) f.Name = Family.Name) Then Families.Add(Family)
        Next
        Families = Families.OrderBy(Function(f) f.Name).ToList
        For Each Family In Families
            lstFonts.Items.Add(Family.Name)
        Next
        If lstFonts.Items.Count > 0 Then lstFonts.SelectedIndex = 0
        btnConvert.Enabled = (lstFonts.Items.Count > 0)
    End Sub

    Private Sub LstFonts_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lstFonts.SelectedIndexChanged
        picPreview.Invalidate()
    End Sub

    Private Sub PicPreview_Paint(sender As Object, e As PaintEventArgs) Handles picPreview.Paint
        If lstFonts.SelectedIndex < 0 Then Exit Sub
        Dim Family As FontFamily = Families(lstFonts.SelectedIndex)
        Using fnt As New Font(Family, 28, UsableStyle(Family), GraphicsUnit.Pixel)
            e.Graphics.DrawString("AaBbCc 0123 ?!&", fnt, Brushes.Black, 4, 8)
        End Using
    End Sub

    Private Sub BtnConvert_Click(sender As Object, e As EventArgs) Handles btnConvert.Click
        If lstFonts.SelectedIndex < 0 Then Exit Sub
        Dim Family As FontFamily = Families(lstFonts.SelectedIndex)
        Dim FName As String = FontFileName(Family, FontFolder)
        If IO.File.Exists(FName) Then
            If MsgBox("The font file already exists:" & vbCrLf & FName & vbCrLf & vbCrLf & "Replace it?", MsgBoxStyle.Question Or MsgBoxStyle.YesNo, "ttf_to_chr") <> MsgBoxResult.Yes Then Exit Sub
        End If
        Try
            Cursor = Cursors.WaitCursor
            ConvertFont(Family, FName)
            Cursor = Cursors.Default
            MsgBox("The font was saved as:" & vbCrLf & FName, MsgBoxStyle.Information, "ttf_to_chr")
        Catch ex As Exception
            Cursor = Cursors.Default
            MsgBox("Could not convert the font:" & vbCrLf & ex.Message, MsgBoxStyle.Exclamation, "ttf_to_chr")
        End Try
    End Sub

    Private Sub BtnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        Close()
    End Sub
End Class
