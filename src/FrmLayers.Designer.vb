<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmLayers
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmLayers))
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.lblFeedRate = New System.Windows.Forms.Label()
        Me.txtFeedRate = New System.Windows.Forms.TextBox()
        Me.lblPlungeRate = New System.Windows.Forms.Label()
        Me.txtPlungeRate = New System.Windows.Forms.TextBox()
        Me.lblZDepth = New System.Windows.Forms.Label()
        Me.txtZDepth = New System.Windows.Forms.TextBox()
        Me.lblZStep = New System.Windows.Forms.Label()
        Me.txtZStep = New System.Windows.Forms.TextBox()
        Me.lblZTop = New System.Windows.Forms.Label()
        Me.txtZTop = New System.Windows.Forms.TextBox()
        Me.lblZApproach = New System.Windows.Forms.Label()
        Me.txtZApproach = New System.Windows.Forms.TextBox()
        Me.lblZRetract = New System.Windows.Forms.Label()
        Me.txtZRetract = New System.Windows.Forms.TextBox()
        Me.lblLayerColor = New System.Windows.Forms.Label()
        Me.chkEnableZStep = New System.Windows.Forms.CheckBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.lvLayers = New System.Windows.Forms.ListView()
        Me.ColumnName = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.btnNewLayer = New System.Windows.Forms.ToolStripButton()
        Me.btnDeleteLayer = New System.Windows.Forms.ToolStripButton()
        Me.btnRenameLayer = New System.Windows.Forms.ToolStripButton()
        Me.btnMoveUp = New System.Windows.Forms.ToolStripButton()
        Me.btnMoveDown = New System.Windows.Forms.ToolStripButton()
        Me.btnCopyLayer = New System.Windows.Forms.ToolStripButton()
        Me.btnPasteLayer = New System.Windows.Forms.ToolStripButton()
        Me.GroupBox1.SuspendLayout()
        Me.ToolStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.lblFeedRate)
        Me.GroupBox1.Controls.Add(Me.txtFeedRate)
        Me.GroupBox1.Controls.Add(Me.lblPlungeRate)
        Me.GroupBox1.Controls.Add(Me.txtPlungeRate)
        Me.GroupBox1.Controls.Add(Me.lblZDepth)
        Me.GroupBox1.Controls.Add(Me.txtZDepth)
        Me.GroupBox1.Controls.Add(Me.lblZStep)
        Me.GroupBox1.Controls.Add(Me.txtZStep)
        Me.GroupBox1.Controls.Add(Me.lblZTop)
        Me.GroupBox1.Controls.Add(Me.txtZTop)
        Me.GroupBox1.Controls.Add(Me.lblZApproach)
        Me.GroupBox1.Controls.Add(Me.txtZApproach)
        Me.GroupBox1.Controls.Add(Me.lblZRetract)
        Me.GroupBox1.Controls.Add(Me.txtZRetract)
        Me.GroupBox1.Controls.Add(Me.lblLayerColor)
        Me.GroupBox1.Controls.Add(Me.chkEnableZStep)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Location = New System.Drawing.Point(5, 163)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(248, 229)
        Me.GroupBox1.TabIndex = 8
        Me.GroupBox1.TabStop = False
        '
        'lblFeedRate
        '
        Me.lblFeedRate.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFeedRate.Location = New System.Drawing.Point(7, 200)
        Me.lblFeedRate.Name = "lblFeedRate"
        Me.lblFeedRate.Size = New System.Drawing.Size(115, 21)
        Me.lblFeedRate.TabIndex = 16
        Me.lblFeedRate.Text = "Feed Rate"
        '
        'txtFeedRate
        '
        Me.txtFeedRate.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtFeedRate.Location = New System.Drawing.Point(128, 200)
        Me.txtFeedRate.Name = "txtFeedRate"
        Me.txtFeedRate.Size = New System.Drawing.Size(107, 21)
        Me.txtFeedRate.TabIndex = 15
        Me.txtFeedRate.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lblPlungeRate
        '
        Me.lblPlungeRate.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPlungeRate.Location = New System.Drawing.Point(7, 177)
        Me.lblPlungeRate.Name = "lblPlungeRate"
        Me.lblPlungeRate.Size = New System.Drawing.Size(115, 21)
        Me.lblPlungeRate.TabIndex = 14
        Me.lblPlungeRate.Text = "Plunge Feed Rate"
        '
        'txtPlungeRate
        '
        Me.txtPlungeRate.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtPlungeRate.Location = New System.Drawing.Point(128, 177)
        Me.txtPlungeRate.Name = "txtPlungeRate"
        Me.txtPlungeRate.Size = New System.Drawing.Size(107, 21)
        Me.txtPlungeRate.TabIndex = 13
        Me.txtPlungeRate.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lblZDepth
        '
        Me.lblZDepth.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblZDepth.Location = New System.Drawing.Point(7, 154)
        Me.lblZDepth.Name = "lblZDepth"
        Me.lblZDepth.Size = New System.Drawing.Size(115, 21)
        Me.lblZDepth.TabIndex = 12
        Me.lblZDepth.Text = "Z Final Depth"
        '
        'txtZDepth
        '
        Me.txtZDepth.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtZDepth.Location = New System.Drawing.Point(128, 154)
        Me.txtZDepth.Name = "txtZDepth"
        Me.txtZDepth.Size = New System.Drawing.Size(107, 21)
        Me.txtZDepth.TabIndex = 11
        Me.txtZDepth.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lblZStep
        '
        Me.lblZStep.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblZStep.Location = New System.Drawing.Point(7, 131)
        Me.lblZStep.Name = "lblZStep"
        Me.lblZStep.Size = New System.Drawing.Size(115, 21)
        Me.lblZStep.TabIndex = 10
        Me.lblZStep.Text = "Z Step Amount"
        '
        'txtZStep
        '
        Me.txtZStep.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtZStep.Location = New System.Drawing.Point(128, 131)
        Me.txtZStep.Name = "txtZStep"
        Me.txtZStep.Size = New System.Drawing.Size(107, 21)
        Me.txtZStep.TabIndex = 9
        Me.txtZStep.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lblZTop
        '
        Me.lblZTop.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblZTop.Location = New System.Drawing.Point(7, 108)
        Me.lblZTop.Name = "lblZTop"
        Me.lblZTop.Size = New System.Drawing.Size(115, 21)
        Me.lblZTop.TabIndex = 8
        Me.lblZTop.Text = "Z Top of Material"
        '
        'txtZTop
        '
        Me.txtZTop.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtZTop.Location = New System.Drawing.Point(128, 108)
        Me.txtZTop.Name = "txtZTop"
        Me.txtZTop.Size = New System.Drawing.Size(107, 21)
        Me.txtZTop.TabIndex = 7
        Me.txtZTop.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lblZApproach
        '
        Me.lblZApproach.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblZApproach.Location = New System.Drawing.Point(7, 85)
        Me.lblZApproach.Name = "lblZApproach"
        Me.lblZApproach.Size = New System.Drawing.Size(115, 21)
        Me.lblZApproach.TabIndex = 6
        Me.lblZApproach.Text = "Z Approach"
        '
        'txtZApproach
        '
        Me.txtZApproach.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtZApproach.Location = New System.Drawing.Point(128, 85)
        Me.txtZApproach.Name = "txtZApproach"
        Me.txtZApproach.Size = New System.Drawing.Size(107, 21)
        Me.txtZApproach.TabIndex = 5
        Me.txtZApproach.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lblZRetract
        '
        Me.lblZRetract.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblZRetract.Location = New System.Drawing.Point(7, 62)
        Me.lblZRetract.Name = "lblZRetract"
        Me.lblZRetract.Size = New System.Drawing.Size(115, 21)
        Me.lblZRetract.TabIndex = 4
        Me.lblZRetract.Text = "Z Retract"
        '
        'txtZRetract
        '
        Me.txtZRetract.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtZRetract.Location = New System.Drawing.Point(128, 62)
        Me.txtZRetract.Name = "txtZRetract"
        Me.txtZRetract.Size = New System.Drawing.Size(107, 21)
        Me.txtZRetract.TabIndex = 3
        Me.txtZRetract.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lblLayerColor
        '
        Me.lblLayerColor.BackColor = System.Drawing.Color.White
        Me.lblLayerColor.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblLayerColor.Location = New System.Drawing.Point(128, 16)
        Me.lblLayerColor.Name = "lblLayerColor"
        Me.lblLayerColor.Size = New System.Drawing.Size(107, 20)
        Me.lblLayerColor.TabIndex = 2
        '
        'chkEnableZStep
        '
        Me.chkEnableZStep.AutoSize = True
        Me.chkEnableZStep.Location = New System.Drawing.Point(94, 39)
        Me.chkEnableZStep.Name = "chkEnableZStep"
        Me.chkEnableZStep.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.chkEnableZStep.Size = New System.Drawing.Size(141, 17)
        Me.chkEnableZStep.TabIndex = 1
        Me.chkEnableZStep.Text = "Create multiple Z passes"
        Me.chkEnableZStep.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(10, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(112, 19)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Layer Color"
        '
        'Timer1
        '
        '
        'lvLayers
        '
        Me.lvLayers.CheckBoxes = True
        Me.lvLayers.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnName})
        Me.lvLayers.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lvLayers.FullRowSelect = True
        Me.lvLayers.GridLines = True
        Me.lvLayers.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.lvLayers.HideSelection = False
        Me.lvLayers.Location = New System.Drawing.Point(5, 28)
        Me.lvLayers.MultiSelect = False
        Me.lvLayers.Name = "lvLayers"
        Me.lvLayers.ShowGroups = False
        Me.lvLayers.Size = New System.Drawing.Size(253, 129)
        Me.lvLayers.TabIndex = 9
        Me.lvLayers.UseCompatibleStateImageBehavior = False
        Me.lvLayers.View = System.Windows.Forms.View.Details
        '
        'ColumnName
        '
        Me.ColumnName.Text = "Layer Name"
        '
        'ToolStrip1
        '
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.btnNewLayer, Me.btnDeleteLayer, Me.btnRenameLayer, Me.btnMoveUp, Me.btnMoveDown, Me.btnCopyLayer, Me.btnPasteLayer})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(265, 25)
        Me.ToolStrip1.TabIndex = 10
        Me.ToolStrip1.Text = "ToolStrip1"
        '
        'btnNewLayer
        '
        Me.btnNewLayer.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnNewLayer.Image = CType(resources.GetObject("btnNewLayer.Image"), System.Drawing.Image)
        Me.btnNewLayer.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.btnNewLayer.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnNewLayer.Name = "btnNewLayer"
        Me.btnNewLayer.Size = New System.Drawing.Size(23, 22)
        Me.btnNewLayer.Text = "New Layer"
        '
        'btnDeleteLayer
        '
        Me.btnDeleteLayer.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnDeleteLayer.Image = CType(resources.GetObject("btnDeleteLayer.Image"), System.Drawing.Image)
        Me.btnDeleteLayer.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnDeleteLayer.Name = "btnDeleteLayer"
        Me.btnDeleteLayer.Size = New System.Drawing.Size(23, 22)
        Me.btnDeleteLayer.Text = "Delete Layer"
        '
        'btnRenameLayer
        '
        Me.btnRenameLayer.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnRenameLayer.Image = CType(resources.GetObject("btnRenameLayer.Image"), System.Drawing.Image)
        Me.btnRenameLayer.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnRenameLayer.Name = "btnRenameLayer"
        Me.btnRenameLayer.Size = New System.Drawing.Size(23, 22)
        Me.btnRenameLayer.Text = "Rename Layer"
        '
        'btnMoveUp
        '
        Me.btnMoveUp.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnMoveUp.Image = CType(resources.GetObject("btnMoveUp.Image"), System.Drawing.Image)
        Me.btnMoveUp.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnMoveUp.Name = "btnMoveUp"
        Me.btnMoveUp.Size = New System.Drawing.Size(23, 22)
        Me.btnMoveUp.Text = "Move Layer Up"
        '
        'btnMoveDown
        '
        Me.btnMoveDown.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnMoveDown.Image = CType(resources.GetObject("btnMoveDown.Image"), System.Drawing.Image)
        Me.btnMoveDown.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnMoveDown.Name = "btnMoveDown"
        Me.btnMoveDown.Size = New System.Drawing.Size(23, 22)
        Me.btnMoveDown.Text = "Move Layer Down"
        '
        'btnCopyLayer
        '
        Me.btnCopyLayer.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnCopyLayer.Image = CType(resources.GetObject("btnCopyLayer.Image"), System.Drawing.Image)
        Me.btnCopyLayer.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnCopyLayer.Name = "btnCopyLayer"
        Me.btnCopyLayer.Size = New System.Drawing.Size(23, 22)
        Me.btnCopyLayer.Text = "Copy Layer Settings"
        '
        'btnPasteLayer
        '
        Me.btnPasteLayer.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnPasteLayer.Image = CType(resources.GetObject("btnPasteLayer.Image"), System.Drawing.Image)
        Me.btnPasteLayer.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnPasteLayer.Name = "btnPasteLayer"
        Me.btnPasteLayer.Size = New System.Drawing.Size(23, 22)
        Me.btnPasteLayer.Text = "Paste Layer Settings"
        '
        'FrmLayers
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(265, 397)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Controls.Add(Me.lvLayers)
        Me.Controls.Add(Me.GroupBox1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "FrmLayers"
        Me.Text = "Layers"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents lblFeedRate As System.Windows.Forms.Label
    Friend WithEvents txtFeedRate As System.Windows.Forms.TextBox
    Friend WithEvents lblPlungeRate As System.Windows.Forms.Label
    Friend WithEvents txtPlungeRate As System.Windows.Forms.TextBox
    Friend WithEvents lblZDepth As System.Windows.Forms.Label
    Friend WithEvents txtZDepth As System.Windows.Forms.TextBox
    Friend WithEvents lblZStep As System.Windows.Forms.Label
    Friend WithEvents txtZStep As System.Windows.Forms.TextBox
    Friend WithEvents lblZTop As System.Windows.Forms.Label
    Friend WithEvents txtZTop As System.Windows.Forms.TextBox
    Friend WithEvents lblZApproach As System.Windows.Forms.Label
    Friend WithEvents txtZApproach As System.Windows.Forms.TextBox
    Friend WithEvents lblZRetract As System.Windows.Forms.Label
    Friend WithEvents txtZRetract As System.Windows.Forms.TextBox
    Friend WithEvents lblLayerColor As System.Windows.Forms.Label
    Friend WithEvents chkEnableZStep As System.Windows.Forms.CheckBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents lvLayers As System.Windows.Forms.ListView
    Friend WithEvents ColumnName As System.Windows.Forms.ColumnHeader
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents btnNewLayer As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnDeleteLayer As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnRenameLayer As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnMoveUp As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnMoveDown As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnCopyLayer As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnPasteLayer As System.Windows.Forms.ToolStripButton
End Class
