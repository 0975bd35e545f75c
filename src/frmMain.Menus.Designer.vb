Partial Class frmMain
    Inherits System.Windows.Forms.Form

    Friend WithEvents MainMenu As System.Windows.Forms.MenuStrip
    Friend WithEvents mnuFile As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFileNewProject As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFileOpenProject As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFileOpenRecent As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator6 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuFileSaveProject As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFileSaveProjectAs As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator7 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuFilePrint As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator8 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuFileExit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuEdit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuEditUndo As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuEditRedo As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuEditInsertNewText As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuEditDuplicateSelected As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuEditDelete As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuEditSelectAll As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator5 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuEditPreferences As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuEdit3DconnexionSettings As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuView As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuViewZoomWindow As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuViewZoomExtents As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuViewZoomSelected As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuViewZoomIn As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuViewZoomOut As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuViewPan As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuHelp As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuHelpStickFontHelp As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuHelpReleaseNotes As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuHelpAboutStickFont As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator19 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuHelpEnableLicenseServer As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuHelpCheckOutLicense As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuHelpCheckInLicense As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuHelpLicenseManagerSettings As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tbContainer As System.Windows.Forms.ToolStripContainer
    Friend WithEvents tbFile As System.Windows.Forms.ToolStrip
    Friend WithEvents tbFileNew As System.Windows.Forms.ToolStripButton
End Class
