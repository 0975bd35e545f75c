Partial Class frmMain
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMain))
        Me.MainMenu = New System.Windows.Forms.MenuStrip()
        Me.mnuFile = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuFileNewProject = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuFileOpenProject = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuFileOpenRecent = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuFileImportBgnd = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuFileImportDXF = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuFileImportNC = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuFileImportSketchNC = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator6 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuFileSaveProject = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuFileSaveProjectAs = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuFileSaveSelectedAs = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuFileExportAs = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuFileSaveAsDXF = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuFileSaveAsGCode = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuFileSaveAsSketchNC = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuFileExportSelectedAs = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuFileExportSelectedAsDXF = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuFileExportSelectedAsGCode = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuFileExportSelectedAsSketchNC = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator7 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuFilePrint = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator8 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuFileExit = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuEdit = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuEditUndo = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuEditRedo = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuEditInsertNewText = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuEditDuplicateSelected = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuEditSelectAll = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuEditInvertSelection = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuEditDelete = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuEditPreferences = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuEditNCExportSettings = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuEdit3DconnexionSettings = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuFonts = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuManageFonts = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuBgnd = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuBgndImportDXF = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuBgndImportNC = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuBgndImportSketchNC = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuBgndFlipHorizontal = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuBgndFlipVertical = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuBgndShift = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuBgndScaleMMtoInch = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuBgndScaleInchToMM = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuBgndDelete = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuView = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuViewZoomWindow = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuViewZoomExtents = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuViewZoomSelected = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuViewZoomIn = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuViewZoomOut = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuViewPan = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuHelp = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuHelpStickFontHelp = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuHelpReleaseNotes = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuHelpAboutStickFont = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator19 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuHelpEnableLicenseServer = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuHelpCheckOutLicense = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuHelpCheckInLicense = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuHelpLicenseManagerSettings = New System.Windows.Forms.ToolStripMenuItem()
        Me.tbContainer = New System.Windows.Forms.ToolStripContainer()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.txtString = New System.Windows.Forms.TextBox()
        Me.Pic1 = New System.Windows.Forms.PictureBox()
        Me.tbView = New System.Windows.Forms.ToolStrip()
        Me.tbViewZoomWindow = New System.Windows.Forms.ToolStripButton()
        Me.tbViewZoomExtents = New System.Windows.Forms.ToolStripButton()
        Me.tbViewZoomSelected = New System.Windows.Forms.ToolStripButton()
        Me.tbViewZoomIn = New System.Windows.Forms.ToolStripButton()
        Me.tbViewZoomOut = New System.Windows.Forms.ToolStripButton()
        Me.tbViewPan = New System.Windows.Forms.ToolStripButton()
        Me.tbEdit = New System.Windows.Forms.ToolStrip()
        Me.tbEditUndo = New System.Windows.Forms.ToolStripButton()
        Me.tbEditRedo = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator20 = New System.Windows.Forms.ToolStripSeparator()
        Me.tbEditInsert = New System.Windows.Forms.ToolStripButton()
        Me.tbEditCopy = New System.Windows.Forms.ToolStripButton()
        Me.tbEditDelete = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator21 = New System.Windows.Forms.ToolStripSeparator()
        Me.tbEditSelectAll = New System.Windows.Forms.ToolStripButton()
        Me.tbFile = New System.Windows.Forms.ToolStrip()
        Me.tbFileNew = New System.Windows.Forms.ToolStripButton()
        Me.tbFileOpen = New System.Windows.Forms.ToolStripSplitButton()
        Me.tbFileSave = New System.Windows.Forms.ToolStripButton()
        Me.tbFileSaveAs = New System.Windows.Forms.ToolStripButton()
        Me.sBar = New System.Windows.Forms.StatusStrip()
        Me.sbarEdit = New System.Windows.Forms.ToolStripStatusLabel()
        Me.sbarPos = New System.Windows.Forms.ToolStripStatusLabel()
        Me.sbarGSnap = New System.Windows.Forms.ToolStripStatusLabel()
        Me.sbarGridStatus = New System.Windows.Forms.ToolStripStatusLabel()
        Me.stMessage = New System.Windows.Forms.ToolStripStatusLabel()
        Me.tmrAction = New System.Windows.Forms.Timer(Me.components)
        Me.tmrServerPing = New System.Windows.Forms.Timer(Me.components)
        Me.tmrForceShutdown = New System.Windows.Forms.Timer(Me.components)
        Me.tmrRefresh = New System.Windows.Forms.Timer(Me.components)
        Me.MainMenu.SuspendLayout()
        Me.tbContainer.ContentPanel.SuspendLayout()
        Me.tbContainer.TopToolStripPanel.SuspendLayout()
        Me.tbContainer.SuspendLayout()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        CType(Me.Pic1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tbView.SuspendLayout()
        Me.tbEdit.SuspendLayout()
        Me.tbFile.SuspendLayout()
        Me.sBar.SuspendLayout()
        Me.SuspendLayout()
        '
        'MainMenu
        '
        Me.MainMenu.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MainMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuFile, Me.mnuEdit, Me.mnuFonts, Me.mnuBgnd, Me.mnuView, Me.mnuHelp})
        Me.MainMenu.Location = New System.Drawing.Point(0, 0)
        Me.MainMenu.Name = "MainMenu"
        Me.MainMenu.Padding = New System.Windows.Forms.Padding(7, 2, 0, 2)
        Me.MainMenu.Size = New System.Drawing.Size(1291, 25)
        Me.MainMenu.TabIndex = 6
        Me.MainMenu.Text = "MenuStrip1"
        '
        'mnuFile
        '
        Me.mnuFile.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuFileNewProject, Me.mnuFileOpenProject, Me.mnuFileOpenRecent, Me.ToolStripSeparator4, Me.mnuFileImportBgnd, Me.ToolStripSeparator6, Me.mnuFileSaveProject, Me.mnuFileSaveProjectAs, Me.mnuFileSaveSelectedAs, Me.ToolStripSeparator3, Me.mnuFileExportAs, Me.mnuFileExportSelectedAs, Me.ToolStripSeparator7, Me.mnuFilePrint, Me.ToolStripSeparator8, Me.mnuFileExit})
        Me.mnuFile.Name = "mnuFile"
        Me.mnuFile.Size = New System.Drawing.Size(39, 21)
        Me.mnuFile.Text = "File"
        '
        'mnuFileNewProject
        '
        Me.mnuFileNewProject.Image = CType(resources.GetObject("mnuFileNewProject.Image"), System.Drawing.Image)
        Me.mnuFileNewProject.Name = "mnuFileNewProject"
        Me.mnuFileNewProject.Size = New System.Drawing.Size(240, 22)
        Me.mnuFileNewProject.Tag = "Start a new StickFont project"
        Me.mnuFileNewProject.Text = "New Project"
        '
        'mnuFileOpenProject
        '
        Me.mnuFileOpenProject.Image = CType(resources.GetObject("mnuFileOpenProject.Image"), System.Drawing.Image)
        Me.mnuFileOpenProject.Name = "mnuFileOpenProject"
        Me.mnuFileOpenProject.Size = New System.Drawing.Size(240, 22)
        Me.mnuFileOpenProject.Tag = "Open an existing StickFont project"
        Me.mnuFileOpenProject.Text = "Open Project"
        '
        'mnuFileOpenRecent
        '
        Me.mnuFileOpenRecent.Image = CType(resources.GetObject("mnuFileOpenRecent.Image"), System.Drawing.Image)
        Me.mnuFileOpenRecent.Name = "mnuFileOpenRecent"
        Me.mnuFileOpenRecent.Size = New System.Drawing.Size(240, 22)
        Me.mnuFileOpenRecent.Tag = "Open a recent project"
        Me.mnuFileOpenRecent.Text = "Open Recent Project"
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(237, 6)
        '
        'mnuFileImportBgnd
        '
        Me.mnuFileImportBgnd.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuFileImportDXF, Me.mnuFileImportNC, Me.mnuFileImportSketchNC})
        Me.mnuFileImportBgnd.Image = CType(resources.GetObject("mnuFileImportBgnd.Image"), System.Drawing.Image)
        Me.mnuFileImportBgnd.Name = "mnuFileImportBgnd"
        Me.mnuFileImportBgnd.Size = New System.Drawing.Size(240, 22)
        Me.mnuFileImportBgnd.Text = "Import Background Drawing"
        '
        'mnuFileImportDXF
        '
        Me.mnuFileImportDXF.Image = CType(resources.GetObject("mnuFileImportDXF.Image"), System.Drawing.Image)
        Me.mnuFileImportDXF.Name = "mnuFileImportDXF"
        Me.mnuFileImportDXF.Size = New System.Drawing.Size(197, 22)
        Me.mnuFileImportDXF.Tag = "Import a DXF file as the background drawing"
        Me.mnuFileImportDXF.Text = "Import DXF File"
        '
        'mnuFileImportNC
        '
        Me.mnuFileImportNC.Image = CType(resources.GetObject("mnuFileImportNC.Image"), System.Drawing.Image)
        Me.mnuFileImportNC.Name = "mnuFileImportNC"
        Me.mnuFileImportNC.Size = New System.Drawing.Size(197, 22)
        Me.mnuFileImportNC.Tag = "Import an NC file as the background drawing"
        Me.mnuFileImportNC.Text = "Import G-Code File"
        '
        'mnuFileImportSketchNC
        '
        Me.mnuFileImportSketchNC.Image = CType(resources.GetObject("mnuFileImportSketchNC.Image"), System.Drawing.Image)
        Me.mnuFileImportSketchNC.Name = "mnuFileImportSketchNC"
        Me.mnuFileImportSketchNC.Size = New System.Drawing.Size(197, 22)
        Me.mnuFileImportSketchNC.Tag = "Import a SketchNC file as the background drawing"
        Me.mnuFileImportSketchNC.Text = "Import SketchNC File"
        '
        'ToolStripSeparator6
        '
        Me.ToolStripSeparator6.Name = "ToolStripSeparator6"
        Me.ToolStripSeparator6.Size = New System.Drawing.Size(237, 6)
        '
        'mnuFileSaveProject
        '
        Me.mnuFileSaveProject.Image = CType(resources.GetObject("mnuFileSaveProject.Image"), System.Drawing.Image)
        Me.mnuFileSaveProject.Name = "mnuFileSaveProject"
        Me.mnuFileSaveProject.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.S), System.Windows.Forms.Keys)
        Me.mnuFileSaveProject.Size = New System.Drawing.Size(240, 22)
        Me.mnuFileSaveProject.Tag = "Save the current project"
        Me.mnuFileSaveProject.Text = "Save Project"
        '
        'mnuFileSaveProjectAs
        '
        Me.mnuFileSaveProjectAs.Image = CType(resources.GetObject("mnuFileSaveProjectAs.Image"), System.Drawing.Image)
        Me.mnuFileSaveProjectAs.Name = "mnuFileSaveProjectAs"
        Me.mnuFileSaveProjectAs.Size = New System.Drawing.Size(240, 22)
        Me.mnuFileSaveProjectAs.Tag = "Save the current project with a new name"
        Me.mnuFileSaveProjectAs.Text = "Save Project As"
        '
        'mnuFileSaveSelectedAs
        '
        Me.mnuFileSaveSelectedAs.Image = CType(resources.GetObject("mnuFileSaveSelectedAs.Image"), System.Drawing.Image)
        Me.mnuFileSaveSelectedAs.Name = "mnuFileSaveSelectedAs"
        Me.mnuFileSaveSelectedAs.Size = New System.Drawing.Size(240, 22)
        Me.mnuFileSaveSelectedAs.Tag = "Save the selected text to a file with a new name"
        Me.mnuFileSaveSelectedAs.Text = "Save Selected As"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(237, 6)
        '
        'mnuFileExportAs
        '
        Me.mnuFileExportAs.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuFileSaveAsDXF, Me.mnuFileSaveAsGCode, Me.mnuFileSaveAsSketchNC})
        Me.mnuFileExportAs.Image = CType(resources.GetObject("mnuFileExportAs.Image"), System.Drawing.Image)
        Me.mnuFileExportAs.Name = "mnuFileExportAs"
        Me.mnuFileExportAs.Size = New System.Drawing.Size(240, 22)
        Me.mnuFileExportAs.Text = "Export As"
        '
        'mnuFileSaveAsDXF
        '
        Me.mnuFileSaveAsDXF.Image = CType(resources.GetObject("mnuFileSaveAsDXF.Image"), System.Drawing.Image)
        Me.mnuFileSaveAsDXF.Name = "mnuFileSaveAsDXF"
        Me.mnuFileSaveAsDXF.Size = New System.Drawing.Size(154, 22)
        Me.mnuFileSaveAsDXF.Tag = "Save the current project as a DXF drawing file"
        Me.mnuFileSaveAsDXF.Text = "DXF File"
        '
        'mnuFileSaveAsGCode
        '
        Me.mnuFileSaveAsGCode.Image = CType(resources.GetObject("mnuFileSaveAsGCode.Image"), System.Drawing.Image)
        Me.mnuFileSaveAsGCode.Name = "mnuFileSaveAsGCode"
        Me.mnuFileSaveAsGCode.Size = New System.Drawing.Size(154, 22)
        Me.mnuFileSaveAsGCode.Tag = "Create and save a G-Code file from the current project"
        Me.mnuFileSaveAsGCode.Text = "G-Code File"
        '
        'mnuFileSaveAsSketchNC
        '
        Me.mnuFileSaveAsSketchNC.Image = CType(resources.GetObject("mnuFileSaveAsSketchNC.Image"), System.Drawing.Image)
        Me.mnuFileSaveAsSketchNC.Name = "mnuFileSaveAsSketchNC"
        Me.mnuFileSaveAsSketchNC.Size = New System.Drawing.Size(154, 22)
        Me.mnuFileSaveAsSketchNC.Tag = "Save the current project as a SketchNC drawing file"
        Me.mnuFileSaveAsSketchNC.Text = "SketchNC File"
        '
        'mnuFileExportSelectedAs
        '
        Me.mnuFileExportSelectedAs.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuFileExportSelectedAsDXF, Me.mnuFileExportSelectedAsGCode, Me.mnuFileExportSelectedAsSketchNC})
        Me.mnuFileExportSelectedAs.Image = CType(resources.GetObject("mnuFileExportSelectedAs.Image"), System.Drawing.Image)
        Me.mnuFileExportSelectedAs.Name = "mnuFileExportSelectedAs"
        Me.mnuFileExportSelectedAs.Size = New System.Drawing.Size(240, 22)
        Me.mnuFileExportSelectedAs.Text = "Export Selected As"
        '
        'mnuFileExportSelectedAsDXF
        '
        Me.mnuFileExportSelectedAsDXF.Image = CType(resources.GetObject("mnuFileExportSelectedAsDXF.Image"), System.Drawing.Image)
        Me.mnuFileExportSelectedAsDXF.Name = "mnuFileExportSelectedAsDXF"
        Me.mnuFileExportSelectedAsDXF.Size = New System.Drawing.Size(154, 22)
        Me.mnuFileExportSelectedAsDXF.Tag = "Save the selected text to a DXF file with a new name"
        Me.mnuFileExportSelectedAsDXF.Text = "DXF File"
        '
        'mnuFileExportSelectedAsGCode
        '
        Me.mnuFileExportSelectedAsGCode.Image = CType(resources.GetObject("mnuFileExportSelectedAsGCode.Image"), System.Drawing.Image)
        Me.mnuFileExportSelectedAsGCode.Name = "mnuFileExportSelectedAsGCode"
        Me.mnuFileExportSelectedAsGCode.Size = New System.Drawing.Size(154, 22)
        Me.mnuFileExportSelectedAsGCode.Tag = "Save the selected text to a G-Code file with a new name"
        Me.mnuFileExportSelectedAsGCode.Text = "G-Code File"
        '
        'mnuFileExportSelectedAsSketchNC
        '
        Me.mnuFileExportSelectedAsSketchNC.Image = CType(resources.GetObject("mnuFileExportSelectedAsSketchNC.Image"), System.Drawing.Image)
        Me.mnuFileExportSelectedAsSketchNC.Name = "mnuFileExportSelectedAsSketchNC"
        Me.mnuFileExportSelectedAsSketchNC.Size = New System.Drawing.Size(154, 22)
        Me.mnuFileExportSelectedAsSketchNC.Tag = "Save the selected text to a SketchNC file with a new name"
        Me.mnuFileExportSelectedAsSketchNC.Text = "SketchNC File"
        '
        'ToolStripSeparator7
        '
        Me.ToolStripSeparator7.Name = "ToolStripSeparator7"
        Me.ToolStripSeparator7.Size = New System.Drawing.Size(237, 6)
        '
        'mnuFilePrint
        '
        Me.mnuFilePrint.Image = CType(resources.GetObject("mnuFilePrint.Image"), System.Drawing.Image)
        Me.mnuFilePrint.Name = "mnuFilePrint"
        Me.mnuFilePrint.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.P), System.Windows.Forms.Keys)
        Me.mnuFilePrint.Size = New System.Drawing.Size(240, 22)
        Me.mnuFilePrint.Tag = "Print the current view"
        Me.mnuFilePrint.Text = "Print"
        '
        'ToolStripSeparator8
        '
        Me.ToolStripSeparator8.Name = "ToolStripSeparator8"
        Me.ToolStripSeparator8.Size = New System.Drawing.Size(237, 6)
        '
        'mnuFileExit
        '
        Me.mnuFileExit.Name = "mnuFileExit"
        Me.mnuFileExit.Size = New System.Drawing.Size(240, 22)
        Me.mnuFileExit.Tag = "Close this application"
        Me.mnuFileExit.Text = "Exit"
        '
        'mnuEdit
        '
        Me.mnuEdit.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuEditUndo, Me.mnuEditRedo, Me.ToolStripSeparator1, Me.mnuEditInsertNewText, Me.mnuEditDuplicateSelected, Me.mnuEditSelectAll, Me.mnuEditInvertSelection, Me.mnuEditDelete, Me.ToolStripSeparator5, Me.mnuEditPreferences, Me.mnuEditNCExportSettings, Me.mnuEdit3DconnexionSettings})
        Me.mnuEdit.Name = "mnuEdit"
        Me.mnuEdit.Size = New System.Drawing.Size(42, 21)
        Me.mnuEdit.Text = "Edit"
        '
        'mnuEditUndo
        '
        Me.mnuEditUndo.Image = CType(resources.GetObject("mnuEditUndo.Image"), System.Drawing.Image)
        Me.mnuEditUndo.Name = "mnuEditUndo"
        Me.mnuEditUndo.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.Z), System.Windows.Forms.Keys)
        Me.mnuEditUndo.Size = New System.Drawing.Size(255, 22)
        Me.mnuEditUndo.Tag = "Undo the previous operation"
        Me.mnuEditUndo.Text = "Undo"
        '
        'mnuEditRedo
        '
        Me.mnuEditRedo.Image = CType(resources.GetObject("mnuEditRedo.Image"), System.Drawing.Image)
        Me.mnuEditRedo.Name = "mnuEditRedo"
        Me.mnuEditRedo.Size = New System.Drawing.Size(255, 22)
        Me.mnuEditRedo.Tag = "Redo the last undone operation"
        Me.mnuEditRedo.Text = "Redo"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(252, 6)
        '
        'mnuEditInsertNewText
        '
        Me.mnuEditInsertNewText.Image = CType(resources.GetObject("mnuEditInsertNewText.Image"), System.Drawing.Image)
        Me.mnuEditInsertNewText.Name = "mnuEditInsertNewText"
        Me.mnuEditInsertNewText.ShortcutKeys = CType((System.Windows.Forms.Keys.Shift Or System.Windows.Forms.Keys.Insert), System.Windows.Forms.Keys)
        Me.mnuEditInsertNewText.Size = New System.Drawing.Size(255, 22)
        Me.mnuEditInsertNewText.Tag = "Create a new text object and insert it into the project"
        Me.mnuEditInsertNewText.Text = "Insert New Text"
        '
        'mnuEditDuplicateSelected
        '
        Me.mnuEditDuplicateSelected.Image = CType(resources.GetObject("mnuEditDuplicateSelected.Image"), System.Drawing.Image)
        Me.mnuEditDuplicateSelected.Name = "mnuEditDuplicateSelected"
        Me.mnuEditDuplicateSelected.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.V), System.Windows.Forms.Keys)
        Me.mnuEditDuplicateSelected.Size = New System.Drawing.Size(255, 22)
        Me.mnuEditDuplicateSelected.Tag = "Create a duplicate of any selected text objects"
        Me.mnuEditDuplicateSelected.Text = "Duplicate Selected Text"
        '
        'mnuEditSelectAll
        '
        Me.mnuEditSelectAll.Image = CType(resources.GetObject("mnuEditSelectAll.Image"), System.Drawing.Image)
        Me.mnuEditSelectAll.Name = "mnuEditSelectAll"
        Me.mnuEditSelectAll.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.A), System.Windows.Forms.Keys)
        Me.mnuEditSelectAll.Size = New System.Drawing.Size(255, 22)
        Me.mnuEditSelectAll.Tag = "Select all text"
        Me.mnuEditSelectAll.Text = "Select All"
        '
        'mnuEditInvertSelection
        '
        Me.mnuEditInvertSelection.Image = CType(resources.GetObject("mnuEditInvertSelection.Image"), System.Drawing.Image)
        Me.mnuEditInvertSelection.Name = "mnuEditInvertSelection"
        Me.mnuEditInvertSelection.Size = New System.Drawing.Size(255, 22)
        Me.mnuEditInvertSelection.Tag = "Reverse the selected state of all text"
        Me.mnuEditInvertSelection.Text = "Invert Selection"
        '
        'mnuEditDelete
        '
        Me.mnuEditDelete.Image = CType(resources.GetObject("mnuEditDelete.Image"), System.Drawing.Image)
        Me.mnuEditDelete.Name = "mnuEditDelete"
        Me.mnuEditDelete.Size = New System.Drawing.Size(255, 22)
        Me.mnuEditDelete.Tag = "Delete all selected text"
        Me.mnuEditDelete.Text = "Delete"
        '
        'ToolStripSeparator5
        '
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        Me.ToolStripSeparator5.Size = New System.Drawing.Size(252, 6)
        '
        'mnuEditPreferences
        '
        Me.mnuEditPreferences.Image = CType(resources.GetObject("mnuEditPreferences.Image"), System.Drawing.Image)
        Me.mnuEditPreferences.Name = "mnuEditPreferences"
        Me.mnuEditPreferences.Size = New System.Drawing.Size(255, 22)
        Me.mnuEditPreferences.Tag = "Opens the preferences dialog window"
        Me.mnuEditPreferences.Text = "Preferences"
        '
        'mnuEditNCExportSettings
        '
        Me.mnuEditNCExportSettings.Image = CType(resources.GetObject("mnuEditNCExportSettings.Image"), System.Drawing.Image)
        Me.mnuEditNCExportSettings.Name = "mnuEditNCExportSettings"
        Me.mnuEditNCExportSettings.Size = New System.Drawing.Size(255, 22)
        Me.mnuEditNCExportSettings.Tag = "Shows the G-Code export settings dialog window"
        Me.mnuEditNCExportSettings.Text = "G-Code Export Settings"
        '
        'mnuEdit3DconnexionSettings
        '
        Me.mnuEdit3DconnexionSettings.Image = CType(resources.GetObject("mnuEdit3DconnexionSettings.Image"), System.Drawing.Image)
        Me.mnuEdit3DconnexionSettings.Name = "mnuEdit3DconnexionSettings"
        Me.mnuEdit3DconnexionSettings.Size = New System.Drawing.Size(255, 22)
        Me.mnuEdit3DconnexionSettings.Tag = "Opens the 3Dconnexion settings dialog window"
        Me.mnuEdit3DconnexionSettings.Text = "3Dconnexion Device Settings"
        '
        'mnuFonts
        '
        Me.mnuFonts.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuManageFonts})
        Me.mnuFonts.Name = "mnuFonts"
        Me.mnuFonts.Size = New System.Drawing.Size(51, 21)
        Me.mnuFonts.Text = "Fonts"
        '
        'mnuManageFonts
        '
        Me.mnuManageFonts.Name = "mnuManageFonts"
        Me.mnuManageFonts.Size = New System.Drawing.Size(159, 22)
        Me.mnuManageFonts.Tag = "Opens the font manager dialog window"
        Me.mnuManageFonts.Text = "Manage Fonts"
        '
        'mnuBgnd
        '
        Me.mnuBgnd.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuBgndImportDXF, Me.mnuBgndImportNC, Me.mnuBgndImportSketchNC, Me.ToolStripSeparator2, Me.mnuBgndFlipHorizontal, Me.mnuBgndFlipVertical, Me.mnuBgndShift, Me.mnuBgndScaleMMtoInch, Me.mnuBgndScaleInchToMM, Me.mnuBgndDelete})
        Me.mnuBgnd.Name = "mnuBgnd"
        Me.mnuBgnd.Size = New System.Drawing.Size(89, 21)
        Me.mnuBgnd.Text = "Background"
        '
        'mnuBgndImportDXF
        '
        Me.mnuBgndImportDXF.Image = CType(resources.GetObject("mnuBgndImportDXF.Image"), System.Drawing.Image)
        Me.mnuBgndImportDXF.Name = "mnuBgndImportDXF"
        Me.mnuBgndImportDXF.Size = New System.Drawing.Size(197, 22)
        Me.mnuBgndImportDXF.Tag = "Import a DXF file as the background drawing"
        Me.mnuBgndImportDXF.Text = "Import DXF File"
        '
        'mnuBgndImportNC
        '
        Me.mnuBgndImportNC.Image = CType(resources.GetObject("mnuBgndImportNC.Image"), System.Drawing.Image)
        Me.mnuBgndImportNC.Name = "mnuBgndImportNC"
        Me.mnuBgndImportNC.Size = New System.Drawing.Size(197, 22)
        Me.mnuBgndImportNC.Tag = "Import an NC file as the background drawing"
        Me.mnuBgndImportNC.Text = "Import G-Code File"
        '
        'mnuBgndImportSketchNC
        '
        Me.mnuBgndImportSketchNC.Image = CType(resources.GetObject("mnuBgndImportSketchNC.Image"), System.Drawing.Image)
        Me.mnuBgndImportSketchNC.Name = "mnuBgndImportSketchNC"
        Me.mnuBgndImportSketchNC.Size = New System.Drawing.Size(197, 22)
        Me.mnuBgndImportSketchNC.Tag = "Import a SketchNC file as the background drawing"
        Me.mnuBgndImportSketchNC.Text = "Import SketchNC File"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(194, 6)
        '
        'mnuBgndFlipHorizontal
        '
        Me.mnuBgndFlipHorizontal.Image = CType(resources.GetObject("mnuBgndFlipHorizontal.Image"), System.Drawing.Image)
        Me.mnuBgndFlipHorizontal.Name = "mnuBgndFlipHorizontal"
        Me.mnuBgndFlipHorizontal.Size = New System.Drawing.Size(197, 22)
        Me.mnuBgndFlipHorizontal.Tag = "Mirror the background drawing in the X direction"
        Me.mnuBgndFlipHorizontal.Text = "Flip Horizontal"
        '
        'mnuBgndFlipVertical
        '
        Me.mnuBgndFlipVertical.Image = CType(resources.GetObject("mnuBgndFlipVertical.Image"), System.Drawing.Image)
        Me.mnuBgndFlipVertical.Name = "mnuBgndFlipVertical"
        Me.mnuBgndFlipVertical.Size = New System.Drawing.Size(197, 22)
        Me.mnuBgndFlipVertical.Tag = "Mirror the background drawing in the Y direction"
        Me.mnuBgndFlipVertical.Text = "Flip Vertical"
        '
        'mnuBgndShift
        '
        Me.mnuBgndShift.Image = CType(resources.GetObject("mnuBgndShift.Image"), System.Drawing.Image)
        Me.mnuBgndShift.Name = "mnuBgndShift"
        Me.mnuBgndShift.Size = New System.Drawing.Size(197, 22)
        Me.mnuBgndShift.Tag = "Move the background drawing"
        Me.mnuBgndShift.Text = "Shift"
        '
        'mnuBgndScaleMMtoInch
        '
        Me.mnuBgndScaleMMtoInch.Image = CType(resources.GetObject("mnuBgndScaleMMtoInch.Image"), System.Drawing.Image)
        Me.mnuBgndScaleMMtoInch.Name = "mnuBgndScaleMMtoInch"
        Me.mnuBgndScaleMMtoInch.Size = New System.Drawing.Size(197, 22)
        Me.mnuBgndScaleMMtoInch.Tag = "Scale the background drawing from millimeters to inches"
        Me.mnuBgndScaleMMtoInch.Text = "Scale MM to Inch"
        '
        'mnuBgndScaleInchToMM
        '
        Me.mnuBgndScaleInchToMM.Image = CType(resources.GetObject("mnuBgndScaleInchToMM.Image"), System.Drawing.Image)
        Me.mnuBgndScaleInchToMM.Name = "mnuBgndScaleInchToMM"
        Me.mnuBgndScaleInchToMM.Size = New System.Drawing.Size(197, 22)
        Me.mnuBgndScaleInchToMM.Tag = "Scale the background drawing from inches to millimeters"
        Me.mnuBgndScaleInchToMM.Text = "Scale Inch to MM"
        '
        'mnuBgndDelete
        '
        Me.mnuBgndDelete.Image = CType(resources.GetObject("mnuBgndDelete.Image"), System.Drawing.Image)
        Me.mnuBgndDelete.Name = "mnuBgndDelete"
        Me.mnuBgndDelete.Size = New System.Drawing.Size(197, 22)
        Me.mnuBgndDelete.Tag = "Delete the background drawing"
        Me.mnuBgndDelete.Text = "Delete"
        '
        'mnuView
        '
        Me.mnuView.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuViewZoomWindow, Me.mnuViewZoomExtents, Me.mnuViewZoomSelected, Me.mnuViewZoomIn, Me.mnuViewZoomOut, Me.mnuViewPan})
        Me.mnuView.Name = "mnuView"
        Me.mnuView.Size = New System.Drawing.Size(47, 21)
        Me.mnuView.Text = "View"
        '
        'mnuViewZoomWindow
        '
        Me.mnuViewZoomWindow.Image = CType(resources.GetObject("mnuViewZoomWindow.Image"), System.Drawing.Image)
        Me.mnuViewZoomWindow.Name = "mnuViewZoomWindow"
        Me.mnuViewZoomWindow.ShortcutKeyDisplayString = "Z"
        Me.mnuViewZoomWindow.Size = New System.Drawing.Size(177, 22)
        Me.mnuViewZoomWindow.Tag = "Draw a rectangle around the area to zoom in to"
        Me.mnuViewZoomWindow.Text = "Zoom Window"
        '
        'mnuViewZoomExtents
        '
        Me.mnuViewZoomExtents.Image = CType(resources.GetObject("mnuViewZoomExtents.Image"), System.Drawing.Image)
        Me.mnuViewZoomExtents.Name = "mnuViewZoomExtents"
        Me.mnuViewZoomExtents.ShortcutKeyDisplayString = "X"
        Me.mnuViewZoomExtents.Size = New System.Drawing.Size(177, 22)
        Me.mnuViewZoomExtents.Tag = "Fit the entire drawing on the viewport"
        Me.mnuViewZoomExtents.Text = "Zoom Extents"
        '
        'mnuViewZoomSelected
        '
        Me.mnuViewZoomSelected.Image = CType(resources.GetObject("mnuViewZoomSelected.Image"), System.Drawing.Image)
        Me.mnuViewZoomSelected.Name = "mnuViewZoomSelected"
        Me.mnuViewZoomSelected.ShortcutKeyDisplayString = "F"
        Me.mnuViewZoomSelected.Size = New System.Drawing.Size(177, 22)
        Me.mnuViewZoomSelected.Tag = "Zoom to fit the selected entities on the viewport"
        Me.mnuViewZoomSelected.Text = "Zoom Selected"
        '
        'mnuViewZoomIn
        '
        Me.mnuViewZoomIn.Image = CType(resources.GetObject("mnuViewZoomIn.Image"), System.Drawing.Image)
        Me.mnuViewZoomIn.Name = "mnuViewZoomIn"
        Me.mnuViewZoomIn.ShortcutKeyDisplayString = "C"
        Me.mnuViewZoomIn.Size = New System.Drawing.Size(177, 22)
        Me.mnuViewZoomIn.Tag = "Enlarge the zoom magnification"
        Me.mnuViewZoomIn.Text = "Zoom In"
        '
        'mnuViewZoomOut
        '
        Me.mnuViewZoomOut.Image = CType(resources.GetObject("mnuViewZoomOut.Image"), System.Drawing.Image)
        Me.mnuViewZoomOut.Name = "mnuViewZoomOut"
        Me.mnuViewZoomOut.ShortcutKeyDisplayString = "V"
        Me.mnuViewZoomOut.Size = New System.Drawing.Size(177, 22)
        Me.mnuViewZoomOut.Tag = "Reduce the zoom magnification"
        Me.mnuViewZoomOut.Text = "Zoom Out"
        '
        'mnuViewPan
        '
        Me.mnuViewPan.Image = CType(resources.GetObject("mnuViewPan.Image"), System.Drawing.Image)
        Me.mnuViewPan.Name = "mnuViewPan"
        Me.mnuViewPan.Size = New System.Drawing.Size(177, 22)
        Me.mnuViewPan.Tag = "Move the viewport"
        Me.mnuViewPan.Text = "Pan"
        '
        'mnuHelp
        '
        Me.mnuHelp.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuHelpStickFontHelp, Me.mnuHelpReleaseNotes, Me.mnuHelpAboutStickFont, Me.ToolStripSeparator19, Me.mnuHelpEnableLicenseServer, Me.mnuHelpCheckOutLicense, Me.mnuHelpCheckInLicense, Me.mnuHelpLicenseManagerSettings})
        Me.mnuHelp.Name = "mnuHelp"
        Me.mnuHelp.Size = New System.Drawing.Size(47, 21)
        Me.mnuHelp.Text = "Help"
        '
        'mnuHelpStickFontHelp
        '
        Me.mnuHelpStickFontHelp.Image = CType(resources.GetObject("mnuHelpStickFontHelp.Image"), System.Drawing.Image)
        Me.mnuHelpStickFontHelp.Name = "mnuHelpStickFontHelp"
        Me.mnuHelpStickFontHelp.ShortcutKeys = System.Windows.Forms.Keys.F1
        Me.mnuHelpStickFontHelp.Size = New System.Drawing.Size(271, 22)
        Me.mnuHelpStickFontHelp.Tag = "Open the StickFont help document"
        Me.mnuHelpStickFontHelp.Text = "StickFont Help"
        '
        'mnuHelpReleaseNotes
        '
        Me.mnuHelpReleaseNotes.Image = CType(resources.GetObject("mnuHelpReleaseNotes.Image"), System.Drawing.Image)
        Me.mnuHelpReleaseNotes.Name = "mnuHelpReleaseNotes"
        Me.mnuHelpReleaseNotes.Size = New System.Drawing.Size(271, 22)
        Me.mnuHelpReleaseNotes.Tag = "Open the StickFont release notes document"
        Me.mnuHelpReleaseNotes.Text = "Release Notes"
        '
        'mnuHelpAboutStickFont
        '
        Me.mnuHelpAboutStickFont.Image = CType(resources.GetObject("mnuHelpAboutStickFont.Image"), System.Drawing.Image)
        Me.mnuHelpAboutStickFont.Name = "mnuHelpAboutStickFont"
        Me.mnuHelpAboutStickFont.Size = New System.Drawing.Size(271, 22)
        Me.mnuHelpAboutStickFont.Tag = "Show the StickFont information and registration dialog window"
        Me.mnuHelpAboutStickFont.Text = "About StickFont"
        '
        'ToolStripSeparator19
        '
        Me.ToolStripSeparator19.Name = "ToolStripSeparator19"
        Me.ToolStripSeparator19.Size = New System.Drawing.Size(268, 6)
        '
        'mnuHelpEnableLicenseServer
        '
        Me.mnuHelpEnableLicenseServer.Name = "mnuHelpEnableLicenseServer"
        Me.mnuHelpEnableLicenseServer.Size = New System.Drawing.Size(271, 22)
        Me.mnuHelpEnableLicenseServer.Tag = "Enable communications to a network license manager"
        Me.mnuHelpEnableLicenseServer.Text = "Enable Network License Manager"
        '
        'mnuHelpCheckOutLicense
        '
        Me.mnuHelpCheckOutLicense.Name = "mnuHelpCheckOutLicense"
        Me.mnuHelpCheckOutLicense.Size = New System.Drawing.Size(271, 22)
        Me.mnuHelpCheckOutLicense.Tag = "Check out a license from the network license manager"
        Me.mnuHelpCheckOutLicense.Text = "Check Out License"
        '
        'mnuHelpCheckInLicense
        '
        Me.mnuHelpCheckInLicense.Name = "mnuHelpCheckInLicense"
        Me.mnuHelpCheckInLicense.Size = New System.Drawing.Size(271, 22)
        Me.mnuHelpCheckInLicense.Tag = "Check in a license to the network license manager"
        Me.mnuHelpCheckInLicense.Text = "Check In License"
        '
        'mnuHelpLicenseManagerSettings
        '
        Me.mnuHelpLicenseManagerSettings.Name = "mnuHelpLicenseManagerSettings"
        Me.mnuHelpLicenseManagerSettings.Size = New System.Drawing.Size(271, 22)
        Me.mnuHelpLicenseManagerSettings.Tag = "Show the connection settings for the network license manager"
        Me.mnuHelpLicenseManagerSettings.Text = "License Manager Settings"
        '
        'tbContainer
        '
        '
        'tbContainer.ContentPanel
        '
        Me.tbContainer.ContentPanel.Controls.Add(Me.Panel1)
        Me.tbContainer.ContentPanel.Controls.Add(Me.SplitContainer1)
        Me.tbContainer.ContentPanel.Size = New System.Drawing.Size(1291, 683)
        Me.tbContainer.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tbContainer.Location = New System.Drawing.Point(0, 25)
        Me.tbContainer.Name = "tbContainer"
        Me.tbContainer.Size = New System.Drawing.Size(1291, 776)
        Me.tbContainer.TabIndex = 7
        Me.tbContainer.Text = "ToolStripContainer1"
        '
        'tbContainer.TopToolStripPanel
        '
        Me.tbContainer.TopToolStripPanel.Controls.Add(Me.tbView)
        Me.tbContainer.TopToolStripPanel.Controls.Add(Me.tbEdit)
        Me.tbContainer.TopToolStripPanel.Controls.Add(Me.tbFile)
        '
        'Panel1
        '
        Me.Panel1.Location = New System.Drawing.Point(3, 3)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(287, 652)
        Me.Panel1.TabIndex = 17
        '
        'SplitContainer1
        '
        Me.SplitContainer1.BackColor = System.Drawing.SystemColors.ControlDark
        Me.SplitContainer1.Location = New System.Drawing.Point(296, 22)
        Me.SplitContainer1.Name = "SplitContainer1"
        Me.SplitContainer1.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.txtString)
        Me.SplitContainer1.Panel1MinSize = 50
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.Pic1)
        Me.SplitContainer1.Panel2MinSize = 50
        Me.SplitContainer1.Size = New System.Drawing.Size(506, 487)
        Me.SplitContainer1.SplitterDistance = 75
        Me.SplitContainer1.SplitterWidth = 8
        Me.SplitContainer1.TabIndex = 16
        '
        'txtString
        '
        Me.txtString.BackColor = System.Drawing.Color.LightGray
        Me.txtString.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtString.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtString.Location = New System.Drawing.Point(0, 0)
        Me.txtString.Multiline = True
        Me.txtString.Name = "txtString"
        Me.txtString.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txtString.Size = New System.Drawing.Size(506, 75)
        Me.txtString.TabIndex = 14
        '
        'Pic1
        '
        Me.Pic1.BackColor = System.Drawing.Color.White
        Me.Pic1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Pic1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Pic1.Location = New System.Drawing.Point(0, 0)
        Me.Pic1.Name = "Pic1"
        Me.Pic1.Size = New System.Drawing.Size(506, 404)
        Me.Pic1.TabIndex = 15
        Me.Pic1.TabStop = False
        '
        'tbView
        '
        Me.tbView.Dock = System.Windows.Forms.DockStyle.None
        Me.tbView.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tbViewZoomWindow, Me.tbViewZoomExtents, Me.tbViewZoomSelected, Me.tbViewZoomIn, Me.tbViewZoomOut, Me.tbViewPan})
        Me.tbView.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.HorizontalStackWithOverflow
        Me.tbView.Location = New System.Drawing.Point(331, 0)
        Me.tbView.Name = "tbView"
        Me.tbView.Size = New System.Drawing.Size(180, 31)
        Me.tbView.TabIndex = 10
        Me.tbView.Text = "View"
        '
        'tbViewZoomWindow
        '
        Me.tbViewZoomWindow.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tbViewZoomWindow.Image = CType(resources.GetObject("tbViewZoomWindow.Image"), System.Drawing.Image)
        Me.tbViewZoomWindow.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tbViewZoomWindow.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbViewZoomWindow.Name = "tbViewZoomWindow"
        Me.tbViewZoomWindow.Size = New System.Drawing.Size(28, 28)
        Me.tbViewZoomWindow.Tag = ""
        Me.tbViewZoomWindow.Text = "Zoom window"
        '
        'tbViewZoomExtents
        '
        Me.tbViewZoomExtents.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tbViewZoomExtents.Image = CType(resources.GetObject("tbViewZoomExtents.Image"), System.Drawing.Image)
        Me.tbViewZoomExtents.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tbViewZoomExtents.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbViewZoomExtents.Name = "tbViewZoomExtents"
        Me.tbViewZoomExtents.Size = New System.Drawing.Size(28, 28)
        Me.tbViewZoomExtents.Tag = ""
        Me.tbViewZoomExtents.Text = "Zoom extents"
        '
        'tbViewZoomSelected
        '
        Me.tbViewZoomSelected.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tbViewZoomSelected.Image = CType(resources.GetObject("tbViewZoomSelected.Image"), System.Drawing.Image)
        Me.tbViewZoomSelected.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tbViewZoomSelected.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbViewZoomSelected.Name = "tbViewZoomSelected"
        Me.tbViewZoomSelected.Size = New System.Drawing.Size(28, 28)
        Me.tbViewZoomSelected.Tag = ""
        Me.tbViewZoomSelected.Text = "Zoom selected"
        '
        'tbViewZoomIn
        '
        Me.tbViewZoomIn.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tbViewZoomIn.Image = CType(resources.GetObject("tbViewZoomIn.Image"), System.Drawing.Image)
        Me.tbViewZoomIn.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tbViewZoomIn.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbViewZoomIn.Name = "tbViewZoomIn"
        Me.tbViewZoomIn.Size = New System.Drawing.Size(28, 28)
        Me.tbViewZoomIn.Tag = ""
        Me.tbViewZoomIn.Text = "Zoom in"
        '
        'tbViewZoomOut
        '
        Me.tbViewZoomOut.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tbViewZoomOut.Image = CType(resources.GetObject("tbViewZoomOut.Image"), System.Drawing.Image)
        Me.tbViewZoomOut.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tbViewZoomOut.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbViewZoomOut.Name = "tbViewZoomOut"
        Me.tbViewZoomOut.Size = New System.Drawing.Size(28, 28)
        Me.tbViewZoomOut.Tag = ""
        Me.tbViewZoomOut.Text = "Zoom out"
        '
        'tbViewPan
        '
        Me.tbViewPan.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tbViewPan.Image = CType(resources.GetObject("tbViewPan.Image"), System.Drawing.Image)
        Me.tbViewPan.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tbViewPan.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbViewPan.Name = "tbViewPan"
        Me.tbViewPan.Size = New System.Drawing.Size(28, 28)
        Me.tbViewPan.Tag = ""
        Me.tbViewPan.Text = "Pan"
        '
        'tbEdit
        '
        Me.tbEdit.Dock = System.Windows.Forms.DockStyle.None
        Me.tbEdit.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tbEditUndo, Me.tbEditRedo, Me.ToolStripSeparator20, Me.tbEditInsert, Me.tbEditCopy, Me.tbEditDelete, Me.ToolStripSeparator21, Me.tbEditSelectAll})
        Me.tbEdit.Location = New System.Drawing.Point(139, 0)
        Me.tbEdit.Name = "tbEdit"
        Me.tbEdit.Size = New System.Drawing.Size(192, 31)
        Me.tbEdit.TabIndex = 9
        Me.tbEdit.Text = "Edit"
        '
        'tbEditUndo
        '
        Me.tbEditUndo.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tbEditUndo.Image = CType(resources.GetObject("tbEditUndo.Image"), System.Drawing.Image)
        Me.tbEditUndo.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tbEditUndo.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbEditUndo.Name = "tbEditUndo"
        Me.tbEditUndo.Size = New System.Drawing.Size(28, 28)
        Me.tbEditUndo.Tag = ""
        Me.tbEditUndo.Text = "Undo"
        '
        'tbEditRedo
        '
        Me.tbEditRedo.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tbEditRedo.Image = CType(resources.GetObject("tbEditRedo.Image"), System.Drawing.Image)
        Me.tbEditRedo.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tbEditRedo.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbEditRedo.Name = "tbEditRedo"
        Me.tbEditRedo.Size = New System.Drawing.Size(28, 28)
        Me.tbEditRedo.Tag = ""
        Me.tbEditRedo.Text = "Redo"
        '
        'ToolStripSeparator20
        '
        Me.ToolStripSeparator20.Name = "ToolStripSeparator20"
        Me.ToolStripSeparator20.Size = New System.Drawing.Size(6, 31)
        '
        'tbEditInsert
        '
        Me.tbEditInsert.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tbEditInsert.Image = CType(resources.GetObject("tbEditInsert.Image"), System.Drawing.Image)
        Me.tbEditInsert.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tbEditInsert.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbEditInsert.Name = "tbEditInsert"
        Me.tbEditInsert.Size = New System.Drawing.Size(28, 28)
        Me.tbEditInsert.Text = "Insert new text"
        '
        'tbEditCopy
        '
        Me.tbEditCopy.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tbEditCopy.Image = CType(resources.GetObject("tbEditCopy.Image"), System.Drawing.Image)
        Me.tbEditCopy.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tbEditCopy.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbEditCopy.Name = "tbEditCopy"
        Me.tbEditCopy.Size = New System.Drawing.Size(28, 28)
        Me.tbEditCopy.Tag = ""
        Me.tbEditCopy.Text = "Duplicate selected text"
        '
        'tbEditDelete
        '
        Me.tbEditDelete.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tbEditDelete.Image = CType(resources.GetObject("tbEditDelete.Image"), System.Drawing.Image)
        Me.tbEditDelete.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tbEditDelete.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbEditDelete.Name = "tbEditDelete"
        Me.tbEditDelete.Size = New System.Drawing.Size(28, 28)
        Me.tbEditDelete.Tag = ""
        Me.tbEditDelete.Text = "Delete selected text"
        '
        'ToolStripSeparator21
        '
        Me.ToolStripSeparator21.Name = "ToolStripSeparator21"
        Me.ToolStripSeparator21.Size = New System.Drawing.Size(6, 31)
        '
        'tbEditSelectAll
        '
        Me.tbEditSelectAll.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tbEditSelectAll.Image = CType(resources.GetObject("tbEditSelectAll.Image"), System.Drawing.Image)
        Me.tbEditSelectAll.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tbEditSelectAll.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbEditSelectAll.Name = "tbEditSelectAll"
        Me.tbEditSelectAll.Size = New System.Drawing.Size(28, 28)
        Me.tbEditSelectAll.Tag = ""
        Me.tbEditSelectAll.Text = "Select all text"
        '
        'tbFile
        '
        Me.tbFile.Dock = System.Windows.Forms.DockStyle.None
        Me.tbFile.ImageScalingSize = New System.Drawing.Size(24, 24)
        Me.tbFile.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tbFileNew, Me.tbFileOpen, Me.tbFileSave, Me.tbFileSaveAs})
        Me.tbFile.Location = New System.Drawing.Point(3, 0)
        Me.tbFile.Name = "tbFile"
        Me.tbFile.Size = New System.Drawing.Size(136, 31)
        Me.tbFile.TabIndex = 8
        Me.tbFile.Text = "File"
        '
        'tbFileNew
        '
        Me.tbFileNew.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tbFileNew.Image = CType(resources.GetObject("tbFileNew.Image"), System.Drawing.Image)
        Me.tbFileNew.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tbFileNew.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbFileNew.Name = "tbFileNew"
        Me.tbFileNew.Size = New System.Drawing.Size(28, 28)
        Me.tbFileNew.Tag = ""
        Me.tbFileNew.Text = "New project"
        '
        'tbFileOpen
        '
        Me.tbFileOpen.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tbFileOpen.Image = CType(resources.GetObject("tbFileOpen.Image"), System.Drawing.Image)
        Me.tbFileOpen.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbFileOpen.Name = "tbFileOpen"
        Me.tbFileOpen.Size = New System.Drawing.Size(40, 28)
        Me.tbFileOpen.Tag = ""
        Me.tbFileOpen.Text = "Open project"
        '
        'tbFileSave
        '
        Me.tbFileSave.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tbFileSave.Image = CType(resources.GetObject("tbFileSave.Image"), System.Drawing.Image)
        Me.tbFileSave.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tbFileSave.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbFileSave.Name = "tbFileSave"
        Me.tbFileSave.Size = New System.Drawing.Size(28, 28)
        Me.tbFileSave.Tag = ""
        Me.tbFileSave.Text = "Save project"
        '
        'tbFileSaveAs
        '
        Me.tbFileSaveAs.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tbFileSaveAs.Image = CType(resources.GetObject("tbFileSaveAs.Image"), System.Drawing.Image)
        Me.tbFileSaveAs.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tbFileSaveAs.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbFileSaveAs.Name = "tbFileSaveAs"
        Me.tbFileSaveAs.Size = New System.Drawing.Size(28, 28)
        Me.tbFileSaveAs.Tag = ""
        Me.tbFileSaveAs.Text = "Save project as"
        '
        'sBar
        '
        Me.sBar.BackColor = System.Drawing.SystemColors.Control
        Me.sBar.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.sBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.sbarEdit, Me.sbarPos, Me.sbarGSnap, Me.sbarGridStatus, Me.stMessage})
        Me.sBar.Location = New System.Drawing.Point(0, 776)
        Me.sBar.Name = "sBar"
        Me.sBar.Padding = New System.Windows.Forms.Padding(1, 0, 16, 0)
        Me.sBar.Size = New System.Drawing.Size(1291, 25)
        Me.sBar.TabIndex = 12
        Me.sBar.Text = "StatusStrip1"
        '
        'sbarEdit
        '
        Me.sbarEdit.AutoSize = False
        Me.sbarEdit.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.All
        Me.sbarEdit.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.sbarEdit.Name = "sbarEdit"
        Me.sbarEdit.Size = New System.Drawing.Size(40, 20)
        Me.sbarEdit.Text = "EDIT"
        '
        'sbarPos
        '
        Me.sbarPos.AutoSize = False
        Me.sbarPos.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.All
        Me.sbarPos.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.sbarPos.Name = "sbarPos"
        Me.sbarPos.Size = New System.Drawing.Size(140, 20)
        Me.sbarPos.Text = "0.0000, 0.0000"
        Me.sbarPos.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'sbarGSnap
        '
        Me.sbarGSnap.AutoSize = False
        Me.sbarGSnap.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.All
        Me.sbarGSnap.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.sbarGSnap.Name = "sbarGSnap"
        Me.sbarGSnap.Size = New System.Drawing.Size(115, 20)
        Me.sbarGSnap.Text = "Grid Snap OFF"
        '
        'sbarGridStatus
        '
        Me.sbarGridStatus.AutoSize = False
        Me.sbarGridStatus.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.All
        Me.sbarGridStatus.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.sbarGridStatus.Name = "sbarGridStatus"
        Me.sbarGridStatus.Size = New System.Drawing.Size(115, 20)
        Me.sbarGridStatus.Text = "Show Grid OFF"
        '
        'stMessage
        '
        Me.stMessage.AutoSize = False
        Me.stMessage.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.All
        Me.stMessage.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.stMessage.Name = "stMessage"
        Me.stMessage.Size = New System.Drawing.Size(864, 20)
        Me.stMessage.Spring = True
        Me.stMessage.Text = "Message"
        Me.stMessage.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'frmMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1291, 801)
        Me.Controls.Add(Me.sBar)
        Me.Controls.Add(Me.tbContainer)
        Me.Controls.Add(Me.MainMenu)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmMain"
        Me.Text = "StickFont v3.00"
        Me.MainMenu.ResumeLayout(False)
        Me.MainMenu.PerformLayout()
        Me.tbContainer.ContentPanel.ResumeLayout(False)
        Me.tbContainer.TopToolStripPanel.ResumeLayout(False)
        Me.tbContainer.TopToolStripPanel.PerformLayout()
        Me.tbContainer.ResumeLayout(False)
        Me.tbContainer.PerformLayout()
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel1.PerformLayout()
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        CType(Me.Pic1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tbView.ResumeLayout(False)
        Me.tbView.PerformLayout()
        Me.tbEdit.ResumeLayout(False)
        Me.tbEdit.PerformLayout()
        Me.tbFile.ResumeLayout(False)
        Me.tbFile.PerformLayout()
        Me.sBar.ResumeLayout(False)
        Me.sBar.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
