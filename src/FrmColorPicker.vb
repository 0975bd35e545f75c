''' <summary>
''' Shows the 256 DXFColors entries as a 16 by 16 grid and lets the user pick one or a custom color,
''' returning it through modMain.PickedColor and PickedColorValue. selColor holds the pending
''' choice: a negative value -(n+1) means palette entry n, and a non-negative value is a plain
''' color. Load sets PickedColor to -1000, so only Ok stores a real choice.
''' </summary>
Public Class FrmColorPicker
    Private selColor As Long

    Private Sub FrmColorPicker_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim bm As Bitmap
        Dim g As Graphics
        Dim br As Brush
        Dim fx As Single, fy As Single, c As Integer

        RestoreFormPosition(Me)
        ApplyThemeColors()

        bm = New Bitmap(picColors.Width, picColors.Height)
        g = Graphics.FromImage(bm)

        c = 0

        ' Cells are filled column by column, so index c equals fx * 16 + fy; the mouse handler
        ' uses the same order to map a click back to an entry.
        For fx = 0 To 15
            For fy = 0 To 15
                br = New SolidBrush(LongToColor(DXFColors(c)))
                g.FillRectangle(br, (fx * 16), (fy * 16), 16, 16)
                br.Dispose()
                c = c + 1
            Next
        Next
        g.Dispose()

        lblColor.BackColor = modColors.LongToColor(PickedColor)
        selColor = PickedColor
        modMain.PickedColor = -1000 ' only Ok picks, so the close box cancels like Cancel

        picColors.Image = bm
        picColors.Refresh()
    End Sub

    Private Sub FrmColorPicker_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        SaveFormPosition(Me)
    End Sub

    Private Sub BtnOk_Click(sender As Object, e As EventArgs) Handles btnOk.Click
        modMain.PickedColor = selColor
        If modMain.PickedColor < 0 Then
            ' A negative choice refers to the palette, so -34 becomes index 33 and its color is
            ' read from DXFColors.
            modMain.PickedColorValue = modDXFImport.DXFColors(Math.Abs(modMain.PickedColor) - 1)
        Else
            modMain.PickedColorValue = modMain.PickedColor
        End If
        Close()
    End Sub

    Private Sub BtnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        modMain.PickedColor = -1000
        Close()
    End Sub

    Private Sub BtnCustomColor_Click(sender As Object, e As EventArgs) Handles btnCustomColor.Click
        On Error GoTo Err

        Dim sA() As String
        Dim CustColors() As Integer
        Dim ColorDlgBox As ColorDialog
        Dim i As Integer, s As String

        s = GetSetting("StickFont.v3", "Preferences_Colors", "Custom Colors", "")

        sA = Split(s, ",")

        ReDim CustColors(UBound(sA))

        For i = 0 To UBound(sA)
            CustColors(i) = Val(sA(i))
        Next i

        ColorDlgBox = New ColorDialog

        ColorDlgBox.Color = lblColor.BackColor

        ' When nothing was saved, the parsed list holds no real colors, so the dialog keeps its
        ' default custom colors.
        If s <> "" Then ColorDlgBox.CustomColors = CustColors

        If ColorDlgBox.ShowDialog() = DialogResult.OK Then
            lblColor.BackColor = ColorDlgBox.Color

            selColor = ColorToLong(ColorDlgBox.Color)
            ' A custom color that matches a palette entry is stored as a reference to that entry
            ' rather than as a raw color.
            i = GetColorIndex(selColor)
            If i >= 0 Then
                selColor = 0 - (i + 1)
            End If

        End If

        CustColors = ColorDlgBox.CustomColors
        ColorDlgBox.Dispose()

        s = ""

        For i = 0 To UBound(CustColors)
            s = s & CustColors(i)
            If i < UBound(CustColors) Then s = s & ","
        Next i

        SaveSetting("StickFont.v3", "Preferences_Colors", "Custom Colors", s)

        Exit Sub
' If parsing, the dialog or saving fails, the stored custom colors are deleted, so the next open
' starts from the defaults.
Err:    DeleteSetting("StickFont.v3", "Preferences_Colors", "Custom Colors")
    End Sub

    Private Sub PicColors_MouseUp(sender As Object, e As MouseEventArgs) Handles picColors.MouseUp
        Dim c As Long
        ' A release off the 256 x 256 palette, after a drag out of the box, picks nothing.
        If e.X < 0 Or e.Y < 0 Or e.X >= 256 Or e.Y >= 256 Then Exit Sub
        ' A release at (40, 20) gives column 2 and row 1, which is index 33, stored as -34.
        c = Fix(e.X / 16) * 16 + Fix(e.Y / 16)
        lblColor.BackColor = LongToColor(DXFColors(c))
        selColor = 0 - (c + 1)
    End Sub
End Class
