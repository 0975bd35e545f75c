Imports System.Drawing
Imports System.Windows.Forms

Public Class PrintTests

    ' Width over height of the preview box
    Private Shared Function BoxRatio(f As FrmPrintPreview) As Double
        Return f.picPreview.Width / f.picPreview.Height
    End Function

    <Fact>
    Public Sub PreviewPageFollowsOrientationAndSetupCancelKeepsIt()
        Dim f As New FrmPrintPreview()

        ' The preview's Load takes the default printer's settings, if there is one; the test
        ' sets its own afterwards. A resize makes the preview lay out its page box again.
        f.Show()
        AppPrintSettings.PageSize = New dPoint(8.5, 11, 0)
        AppPrintSettings.Orientation = 1
        AppPrintSettings.numCopies = 3
        f.Size = New Size(640, 520)
        Assert.InRange(BoxRatio(f), 8.5 / 11 - 0.01, 8.5 / 11 + 0.01)

        ' Landscape: the same 8.5 x 11 paper, width and height switched in the box
        AppPrintSettings.Orientation = 2
        f.Width = 641
        Assert.InRange(BoxRatio(f), 11 / 8.5 - 0.01, 11 / 8.5 + 0.01)
        Assert.True(f.picPreview.Height > 100)

        ' Setup, then Cancel in the printer dialog: the settings and the page box stay. The
        ' timer clicks Cancel once the dialog's own message loop runs.
        Dim tmrCancel As Timer = ClickLater(Of FrmPrintPreview)("Cancel")
        f.btnPrinterSetup.PerformClick()
        tmrCancel.Dispose()
        Assert.True(CancelOperation)
        Assert.Equal(2, AppPrintSettings.Orientation)
        Assert.Equal(3, AppPrintSettings.numCopies)
        Assert.Equal(8.5, AppPrintSettings.PageSize.X)
        Assert.InRange(BoxRatio(f), 11 / 8.5 - 0.01, 11 / 8.5 + 0.01)

        f.Dispose()
    End Sub

End Class
