' Previews the current viewport as a page-shaped image and lets the user change printer settings,
' print it, or save the preview as a BMP. On load it finds the default printer and fills the
' shared AppPrintSettings with its colour, orientation and paper size in inches. Form_Resize fits
' the preview box to the page shape, gives it a new PrintBMP, rescales pVP with SetPreviewScale
' and draws with PrintViewport. Printing follows the same path at page size in hundredths of an
' inch, then calls Form_Resize to return to the on-screen layout.
Imports System.Drawing.Printing

Public Class FrmPrintPreview
    Private pVP As dViewport
    Private WithEvents myDoc As PrintDocument
    Private myPageSettings As PageSettings
    Private myPrinterSettings As PrinterSettings

    Private DefaultPaperSize As dPoint

    Private Sub FrmPrintPreview_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        RestoreFormPosition(Me)
        ApplyThemeColors()

        myPageSettings = New PageSettings
        myPrinterSettings = New PrinterSettings

        ' Each installed printer is tried in turn until one reports IsDefaultPrinter; if none
        ' does, AppPrintSettings is left as it was and myPageSettings stays a fresh PageSettings.
        For Each strPrinter As String In PrinterSettings.InstalledPrinters
            myPrinterSettings.PrinterName = strPrinter
            If myPrinterSettings.IsDefaultPrinter Then
                myPageSettings = myPrinterSettings.DefaultPageSettings
                With AppPrintSettings
                    .PrinterName = strPrinter
                    .Color = myPageSettings.Color
                    .numCopies = 1
                    If myPageSettings.Landscape Then
                        ' Orientation 2 means landscape and 1 means portrait, matching how
                        ' PageSettings.Landscape is set from it later.
                        .Orientation = 2
                        ' PaperSize is in hundredths of an inch, so dividing by 100 gives inches,
                        ' e.g. 850 x 1100 becomes 8.5 x 11. PageSize keeps the paper upright, as
                        ' printer setup does; the preview and the print turn it for Landscape.
                        .PageSize.X = myPageSettings.PaperSize.Width / 100
                        .PageSize.Y = myPageSettings.PaperSize.Height / 100
                    Else
                        .Orientation = 1
                        .PageSize.X = myPageSettings.PaperSize.Width / 100
                        .PageSize.Y = myPageSettings.PaperSize.Height / 100
                    End If
                End With
                DefaultPaperSize = AppPrintSettings.PageSize
                Exit For
            End If
        Next

        pVP = Nothing
        pVP = VP
        SetScale(pVP, picPreview)
    End Sub

    Private Sub FrmPrintPreview_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        SaveFormPosition(Me)
    End Sub

    Private Sub FrmPrintPreview_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown
        Form_Resize()
    End Sub

    Private Sub FrmPrintPreview_Resize(sender As Object, e As EventArgs) Handles MyBase.Resize
        Form_Resize()
    End Sub

    Private Sub Form_Resize()
        Dim idy, idx, iLeft, iTop As Integer
        Dim pRatio As Double
        Dim OldBMP As Bitmap

        ' A zero page side would make the ratio below divide by zero, so layout waits until a page
        ' size is known.
        If WindowState = FormWindowState.Minimized Then Exit Sub
        If Me.Visible = False Then Exit Sub
        If (AppPrintSettings.PageSize.X = 0) Or (AppPrintSettings.PageSize.Y = 0) Then Exit Sub

        ' pRatio is the width-to-height ratio of the page as shown, so landscape swaps the sides:
        ' 8.5 x 11 gives 0.773 upright and 1.294 turned.
        If AppPrintSettings.Orientation = 1 Then
            pRatio = AppPrintSettings.PageSize.X / AppPrintSettings.PageSize.Y
        Else
            If AppPrintSettings.Orientation = 2 Then
                pRatio = AppPrintSettings.PageSize.Y / AppPrintSettings.PageSize.X
            End If
        End If
        ' The box starts at the form width less 40 px, and its height follows from pRatio; if that
        ' is taller than the room above the status bar, the height is capped and the width
        ' recomputed, e.g. width 840 gives 800 x 1035, and with sBar.Top at 600 this becomes 429 x
        ' 555.
        idx = Me.Width - 40
        idy = idx / pRatio
        If idy > sBar.Top - 45 Then
            idy = sBar.Top - 45
            idx = idy * pRatio
        End If
        ' An unchanged width means the width limit won, so the box sits at the left and is centred
        ' vertically; otherwise it is centred horizontally below the top margin.
        If idx = Me.Width - 40 Then
            iLeft = 5
            iTop = ((sBar.Top + 40) / 2) - (idy / 2)
        Else
            iLeft = (Me.Width / 2) - ((idx / 2) + 7)
            iTop = 45
        End If
        ' Boxes 100 px tall or less are not applied, so a very small window keeps the previous
        ' size.
        If idy > 100 Then
            picPreview.Left = iLeft
            picPreview.Width = idx
            picPreview.Top = iTop
            picPreview.Height = idy
        End If
        picPreview.Refresh()

        OldBMP = PrintBMP
        PrintBMP = New Bitmap(picPreview.Width, picPreview.Height)
        SetPreviewScale()

        PrintViewport(pVP, picPreview, Nothing)
        ' The earlier bitmap is released once the box shows the new one.
        If Not IsNothing(OldBMP) And picPreview.Image IsNot OldBMP Then OldBMP.Dispose()
    End Sub

    ''' <summary>
    ''' Grows one side of the viewport so its shape matches the box, keeps the centre CP, then
    ''' derives the edges, Scale (pixels per unit), PixelScale (units per pixel) and the pixel
    ''' centre; e.g. a 100 x 50 viewport in a 400 x 400 box keeps width 100, gets height 100, Scale
    ''' 4 and PixelScale 0.25.
    ''' </summary>
    Private Sub SetPreviewScale()
        ' Any failure resets the viewport to the box and logs the error, not showing it.
        On Error GoTo Err_Handler

        pVP = VP

        pVP.pxWidth = picPreview.Width
        pVP.pxHeight = picPreview.Height

        Dim dblRatio As Double
        Dim vpWidth As Single = pVP.Width
        Dim vpHeight As Single = pVP.Height

        If vpWidth / vpHeight < pVP.pxWidth / pVP.pxHeight Then
            dblRatio = picPreview.Width / picPreview.Height
            pVP.Height = vpHeight
            pVP.Width = vpHeight * dblRatio
        Else
            dblRatio = picPreview.Height / picPreview.Width
            pVP.Width = vpWidth
            pVP.Height = vpWidth * dblRatio
        End If

        pVP.Left = pVP.CP.X - pVP.Width * 0.5
        pVP.Top = pVP.CP.Y - pVP.Height * 0.5
        pVP.Right = pVP.Left + pVP.Width
        pVP.Bottom = pVP.Top + pVP.Height
        pVP.pxWidth = picPreview.Width
        pVP.pxHeight = picPreview.Height
        pVP.Scale = picPreview.Width / pVP.Width
        pVP.PixelScale = pVP.Width / pVP.pxWidth
        pVP.VP.X = picPreview.Width * 0.5
        pVP.VP.Y = picPreview.Height * 0.5

        Exit Sub

Err_Handler:
        Dim strErr As String

        Call ResetViewport(pVP, picPreview)
        strErr = "Error in frmPrintPreview::SetPreviewScale!  " & Err.Number & ", " & Err.Description
        AddToErrorLog(strErr)
    End Sub

    Private Sub BtnPrinterSetup_Click(sender As Object, e As EventArgs) Handles btnPrinterSetup.Click

        ' The flag is cleared before the dialog so that only a True set during this dialog skips
        ' applying the settings.
        CancelOperation = False

        frmPrinterSetup.ShowDialog()

        If CancelOperation = True Then
            Exit Sub
        End If

        With myPrinterSettings
            .PrinterName = AppPrintSettings.PrinterName
            .Copies = AppPrintSettings.numCopies
        End With

        With myPageSettings
            .Color = AppPrintSettings.Color
            ' Margins are in hundredths of an inch, so 50 is half an inch on every side.
            .Margins = New Margins(50, 50, 50, 50)
            If AppPrintSettings.Orientation = 2 Then
                .Landscape = True
            Else
                .Landscape = False
            End If
        End With

        ' The orientation may have changed, so the preview box is laid out again.
        Form_Resize()
    End Sub


    Private Sub BtnPrint_Click(sender As Object, e As EventArgs) Handles btnPrint.Click
        ' myDoc is declared WithEvents, so each new document's PrintPage is handled by
        ' myDoc_PrintPage; HasMorePages is never set, so one page prints.
        myDoc = New Printing.PrintDocument

        With myPrinterSettings
            .PrinterName = AppPrintSettings.PrinterName
            .Copies = AppPrintSettings.numCopies
        End With

        With myPageSettings
            .Color = AppPrintSettings.Color
            If AppPrintSettings.Orientation = 2 Then
                .Landscape = True
            Else
                .Landscape = False
            End If
            .Margins = New Margins(50, 50, 50, 50)
        End With

        myDoc.DefaultPageSettings = myPageSettings
        myDoc.PrinterSettings = myPrinterSettings

        myDoc.Print()

    End Sub

    ''' <summary>
    ''' The box is resized to the page in hundredths of an inch, e.g. 850 x 1100 for upright letter
    ''' or 1100 x 850 turned, so the viewport is scaled to the print page before drawing into
    ''' e.Graphics.
    ''' </summary>
    Private Sub myDoc_PrintPage(sender As Object, e As Drawing.Printing.PrintPageEventArgs) Handles myDoc.PrintPage

        If AppPrintSettings.Orientation = 1 Then
            picPreview.Width = AppPrintSettings.PageSize.X * 100
            picPreview.Height = AppPrintSettings.PageSize.Y * 100
        Else
            picPreview.Width = AppPrintSettings.PageSize.Y * 100
            picPreview.Height = AppPrintSettings.PageSize.X * 100
        End If
        picPreview.Refresh()

        PrintBMP = New Bitmap(picPreview.Width, picPreview.Height)
        SetPreviewScale()

        PrintViewport(pVP, picPreview, e.Graphics)

        ' Form_Resize restores the on-screen box size and preview after printing.
        Form_Resize()
    End Sub


    Private Sub BtnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click
        Dim dlgOutput As New SaveFileDialog
        Dim strFilter, strSaveFileName As String

        On Error GoTo Err_Handler

        strFilter = "Bitmap Image File (*.bmp)|*.bmp|"
        strFilter = strFilter & "All Files (*.*)|*.*"
        dlgOutput.Filter = strFilter
        dlgOutput.FileName = ""
        dlgOutput.Title = "Save As"
        If dlgOutput.ShowDialog = Windows.Forms.DialogResult.OK Then
            strSaveFileName = dlgOutput.FileName
            ' The file is always written in BMP format, even under the All Files filter; if the
            ' box has no image, the error goes to the log.
            picPreview.Image.Save(strSaveFileName, Imaging.ImageFormat.Bmp)
        End If

        Exit Sub

Err_Handler:
        Dim strErr As String

        strErr = "Error in frmPrintPreview::btnSave_Click!  " & Err.Number & ", " & Err.Description
        AddToErrorLog(strErr)
    End Sub

    Private Sub BtnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Close()
    End Sub
End Class
