Partial Class frmMain
    Inherits System.Windows.Forms.Form

    Friend WithEvents mnuEditNCExportSettings As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuBgndImportSketchNC As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFileSaveSelectedAs As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFileExportAs As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFileSaveAsDXF As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFileSaveAsGCode As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFileSaveAsSketchNC As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFileExportSelectedAs As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFileExportSelectedAsDXF As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFileExportSelectedAsGCode As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFileExportSelectedAsSketchNC As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFileImportBgnd As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFileImportDXF As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFileImportNC As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFileImportSketchNC As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuEditInvertSelection As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tmrRefresh As System.Windows.Forms.Timer
End Class
