Imports System.Drawing.Printing

''' <summary>
''' Printer setup, shown modally by the print preview. OK copies the printer, copies, colour,
''' orientation and the printer's paper size into AppPrintSettings. Cancel, or closing the window,
''' sets CancelOperation and leaves AppPrintSettings as it was.
''' </summary>
Public Class frmPrinterSetup
    ' Set only by OK, so any other way of closing counts as Cancel.
    Private bAccepted As Boolean

    Private Sub FrmPrinterSetup_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim strDefault As String

        RestoreFormPosition(Me)
        ApplyThemeColors()
        bAccepted = False

        cboPrinter.Items.Clear()
        For Each strPrinter As String In PrinterSettings.InstalledPrinters
            cboPrinter.Items.Add(strPrinter)
        Next

        ' The printer in use is chosen, else the system default, else the first in the list. A
        ' new PrinterSettings starts on the default printer.
        If AppPrintSettings.PrinterName <> "" Then cboPrinter.SelectedIndex = cboPrinter.Items.IndexOf(AppPrintSettings.PrinterName)
        If cboPrinter.SelectedIndex < 0 Then
            strDefault = New PrinterSettings().PrinterName
            cboPrinter.SelectedIndex = cboPrinter.Items.IndexOf(strDefault)
        End If
        If cboPrinter.SelectedIndex < 0 And cboPrinter.Items.Count > 0 Then cboPrinter.SelectedIndex = 0
        If cboPrinter.Items.Count = 0 Then lblPaper.Text = "No printer is installed."

        ' Copies outside the box's range 1 to 99 are brought inside it.
        nudCopies.Value = Math.Min(Math.Max(AppPrintSettings.numCopies, nudCopies.Minimum), nudCopies.Maximum)
        chkColor.Checked = AppPrintSettings.Color
        If AppPrintSettings.Orientation = 2 Then
            optLandscape.Checked = True
        Else
            optPortrait.Checked = True
        End If
    End Sub

    Private Sub FrmPrinterSetup_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        SaveFormPosition(Me)
        If bAccepted = False Then CancelOperation = True
    End Sub

    Private Sub CboPrinter_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboPrinter.SelectedIndexChanged
        Dim myPaper As PaperSize

        ' Shows the paper the chosen printer uses, e.g. "Paper: A4, 8.27 x 11.69 in".
        myPaper = PrinterPaper(cboPrinter.Text)
        If IsNothing(myPaper) Then
            lblPaper.Text = "Paper: unknown"
        Else
            lblPaper.Text = "Paper: " & myPaper.PaperName & ", " & RegionalFormat(myPaper.Width / 100, "0.0#") & " x " & RegionalFormat(myPaper.Height / 100, "0.0#") & " in"
        End If
    End Sub

    Private Sub BtnOk_Click(sender As Object, e As EventArgs) Handles btnOk.Click
        Dim myPaper As PaperSize

        If cboPrinter.SelectedIndex < 0 Then
            MsgM = "No printer is installed."
            MsgBox(MsgM, MsgBoxStyle.Exclamation, "StickFont")
            Exit Sub
        End If

        myPaper = PrinterPaper(cboPrinter.Text)

        With AppPrintSettings
            .PrinterName = cboPrinter.Text
            .numCopies = nudCopies.Value
            .Color = chkColor.Checked
            If optLandscape.Checked Then
                .Orientation = 2
            Else
                .Orientation = 1
            End If
            ' PaperSize is in hundredths of an inch, so 827 x 1169 becomes 8.27 x 11.69. PageSize
            ' keeps the paper's own width and height in either orientation; the preview and the
            ' print switch them for Landscape. A paper of unknown size keeps the old PageSize.
            If Not IsNothing(myPaper) Then
                .PageSize = New dPoint(myPaper.Width / 100, myPaper.Height / 100, 0)
            End If
        End With

        bAccepted = True
        Close()
    End Sub

    Private Sub BtnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        ' FormClosing sets CancelOperation, as for every close but OK
        Close()
    End Sub

    ''' <summary>
    ''' The default paper of the named printer, or Nothing when it has none with a size.
    ''' </summary>
    Private Function PrinterPaper(strPrinter As String) As PaperSize
        Dim myPrinter As New PrinterSettings
        Dim myPaper As PaperSize

        On Error GoTo Err_Handler

        myPrinter.PrinterName = strPrinter
        myPaper = myPrinter.DefaultPageSettings.PaperSize
        If myPaper.Width <= 0 Or myPaper.Height <= 0 Then Return Nothing
        Return myPaper

Err_Handler:
        AddToErrorLog("Error in frmPrinterSetup::PrinterPaper!  " & Err.Number & ", " & Err.Description)
        Return Nothing
    End Function
End Class
