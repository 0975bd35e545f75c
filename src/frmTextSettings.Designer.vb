<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmTextSettings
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
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmTextSettings))
        Me.gbTextSettings = New System.Windows.Forms.GroupBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.cmbLayer = New System.Windows.Forms.ComboBox()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.optAlign8 = New System.Windows.Forms.RadioButton()
        Me.optAlign5 = New System.Windows.Forms.RadioButton()
        Me.optAlign2 = New System.Windows.Forms.RadioButton()
        Me.optAlign7 = New System.Windows.Forms.RadioButton()
        Me.optAlign4 = New System.Windows.Forms.RadioButton()
        Me.optAlign1 = New System.Windows.Forms.RadioButton()
        Me.optAlign6 = New System.Windows.Forms.RadioButton()
        Me.optAlign3 = New System.Windows.Forms.RadioButton()
        Me.optAlign0 = New System.Windows.Forms.RadioButton()
        Me.Slider3 = New System.Windows.Forms.TrackBar()
        Me.Slider2 = New System.Windows.Forms.TrackBar()
        Me.lblTextAlignment = New System.Windows.Forms.Label()
        Me.optMirrorY = New System.Windows.Forms.RadioButton()
        Me.optMirrorX = New System.Windows.Forms.RadioButton()
        Me.optNoMirror = New System.Windows.Forms.RadioButton()
        Me.lblvSpacing = New System.Windows.Forms.Label()
        Me.lblScaling = New System.Windows.Forms.Label()
        Me.lblSpacing = New System.Windows.Forms.Label()
        Me.lblArcRadius = New System.Windows.Forms.Label()
        Me.lblTextAngle = New System.Windows.Forms.Label()
        Me.lblYLocation = New System.Windows.Forms.Label()
        Me.lblXLocation = New System.Windows.Forms.Label()
        Me.Slider1 = New System.Windows.Forms.TrackBar()
        Me.chkArcCCW = New System.Windows.Forms.CheckBox()
        Me.txtArcRadius = New System.Windows.Forms.TextBox()
        Me.chkTextOnArc = New System.Windows.Forms.CheckBox()
        Me.txtAngle = New System.Windows.Forms.TextBox()
        Me.txtYloc = New System.Windows.Forms.TextBox()
        Me.txtXLoc = New System.Windows.Forms.TextBox()
        Me.txtHeight = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.cmbFonts = New System.Windows.Forms.ComboBox()
        Me.gbTextSettings.SuspendLayout()
        Me.Panel1.SuspendLayout()
        CType(Me.Slider3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Slider2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Slider1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'gbTextSettings
        '
        Me.gbTextSettings.Controls.Add(Me.Label3)
        Me.gbTextSettings.Controls.Add(Me.cmbLayer)
        Me.gbTextSettings.Controls.Add(Me.Panel1)
        Me.gbTextSettings.Controls.Add(Me.Slider3)
        Me.gbTextSettings.Controls.Add(Me.Slider2)
        Me.gbTextSettings.Controls.Add(Me.lblTextAlignment)
        Me.gbTextSettings.Controls.Add(Me.optMirrorY)
        Me.gbTextSettings.Controls.Add(Me.optMirrorX)
        Me.gbTextSettings.Controls.Add(Me.optNoMirror)
        Me.gbTextSettings.Controls.Add(Me.lblvSpacing)
        Me.gbTextSettings.Controls.Add(Me.lblScaling)
        Me.gbTextSettings.Controls.Add(Me.lblSpacing)
        Me.gbTextSettings.Controls.Add(Me.lblArcRadius)
        Me.gbTextSettings.Controls.Add(Me.lblTextAngle)
        Me.gbTextSettings.Controls.Add(Me.lblYLocation)
        Me.gbTextSettings.Controls.Add(Me.lblXLocation)
        Me.gbTextSettings.Controls.Add(Me.Slider1)
        Me.gbTextSettings.Controls.Add(Me.chkArcCCW)
        Me.gbTextSettings.Controls.Add(Me.txtArcRadius)
        Me.gbTextSettings.Controls.Add(Me.chkTextOnArc)
        Me.gbTextSettings.Controls.Add(Me.txtAngle)
        Me.gbTextSettings.Controls.Add(Me.txtYloc)
        Me.gbTextSettings.Controls.Add(Me.txtXLoc)
        Me.gbTextSettings.Controls.Add(Me.txtHeight)
        Me.gbTextSettings.Controls.Add(Me.Label2)
        Me.gbTextSettings.Controls.Add(Me.Label1)
        Me.gbTextSettings.Controls.Add(Me.cmbFonts)
        Me.gbTextSettings.Enabled = False
        Me.gbTextSettings.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.gbTextSettings.Location = New System.Drawing.Point(2, 2)
        Me.gbTextSettings.Name = "gbTextSettings"
        Me.gbTextSettings.Size = New System.Drawing.Size(266, 476)
        Me.gbTextSettings.TabIndex = 16
        Me.gbTextSettings.TabStop = False
        Me.gbTextSettings.Text = "Text Settings"
        '
        'Label3
        '
        Me.Label3.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(6, 48)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(43, 19)
        Me.Label3.TabIndex = 38
        Me.Label3.Text = "Layer"
        '
        'cmbLayer
        '
        Me.cmbLayer.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbLayer.FormattingEnabled = True
        Me.cmbLayer.Location = New System.Drawing.Point(55, 48)
        Me.cmbLayer.Name = "cmbLayer"
        Me.cmbLayer.Size = New System.Drawing.Size(201, 24)
        Me.cmbLayer.TabIndex = 37
        '
        'Panel1
        '
        Me.Panel1.BackgroundImage = CType(resources.GetObject("Panel1.BackgroundImage"), System.Drawing.Image)
        Me.Panel1.Controls.Add(Me.optAlign8)
        Me.Panel1.Controls.Add(Me.optAlign5)
        Me.Panel1.Controls.Add(Me.optAlign2)
        Me.Panel1.Controls.Add(Me.optAlign7)
        Me.Panel1.Controls.Add(Me.optAlign4)
        Me.Panel1.Controls.Add(Me.optAlign1)
        Me.Panel1.Controls.Add(Me.optAlign6)
        Me.Panel1.Controls.Add(Me.optAlign3)
        Me.Panel1.Controls.Add(Me.optAlign0)
        Me.Panel1.Location = New System.Drawing.Point(165, 408)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(80, 60)
        Me.Panel1.TabIndex = 36
        '
        'optAlign8
        '
        Me.optAlign8.AutoSize = True
        Me.optAlign8.Location = New System.Drawing.Point(66, 47)
        Me.optAlign8.Name = "optAlign8"
        Me.optAlign8.Size = New System.Drawing.Size(14, 13)
        Me.optAlign8.TabIndex = 42
        Me.optAlign8.TabStop = True
        Me.optAlign8.UseVisualStyleBackColor = True
        '
        'optAlign5
        '
        Me.optAlign5.AutoSize = True
        Me.optAlign5.Location = New System.Drawing.Point(33, 47)
        Me.optAlign5.Name = "optAlign5"
        Me.optAlign5.Size = New System.Drawing.Size(14, 13)
        Me.optAlign5.TabIndex = 41
        Me.optAlign5.TabStop = True
        Me.optAlign5.UseVisualStyleBackColor = True
        '
        'optAlign2
        '
        Me.optAlign2.AutoSize = True
        Me.optAlign2.Location = New System.Drawing.Point(0, 47)
        Me.optAlign2.Name = "optAlign2"
        Me.optAlign2.Size = New System.Drawing.Size(14, 13)
        Me.optAlign2.TabIndex = 40
        Me.optAlign2.TabStop = True
        Me.optAlign2.UseVisualStyleBackColor = True
        '
        'optAlign7
        '
        Me.optAlign7.AutoSize = True
        Me.optAlign7.Location = New System.Drawing.Point(66, 24)
        Me.optAlign7.Name = "optAlign7"
        Me.optAlign7.Size = New System.Drawing.Size(14, 13)
        Me.optAlign7.TabIndex = 39
        Me.optAlign7.TabStop = True
        Me.optAlign7.UseVisualStyleBackColor = True
        '
        'optAlign4
        '
        Me.optAlign4.AutoSize = True
        Me.optAlign4.Location = New System.Drawing.Point(33, 24)
        Me.optAlign4.Name = "optAlign4"
        Me.optAlign4.Size = New System.Drawing.Size(14, 13)
        Me.optAlign4.TabIndex = 38
        Me.optAlign4.TabStop = True
        Me.optAlign4.UseVisualStyleBackColor = True
        '
        'optAlign1
        '
        Me.optAlign1.AutoSize = True
        Me.optAlign1.Location = New System.Drawing.Point(0, 24)
        Me.optAlign1.Name = "optAlign1"
        Me.optAlign1.Size = New System.Drawing.Size(14, 13)
        Me.optAlign1.TabIndex = 37
        Me.optAlign1.TabStop = True
        Me.optAlign1.UseVisualStyleBackColor = True
        '
        'optAlign6
        '
        Me.optAlign6.AutoSize = True
        Me.optAlign6.Location = New System.Drawing.Point(66, 1)
        Me.optAlign6.Name = "optAlign6"
        Me.optAlign6.Size = New System.Drawing.Size(14, 13)
        Me.optAlign6.TabIndex = 36
        Me.optAlign6.TabStop = True
        Me.optAlign6.UseVisualStyleBackColor = True
        '
        'optAlign3
        '
        Me.optAlign3.AutoSize = True
        Me.optAlign3.Location = New System.Drawing.Point(33, 0)
        Me.optAlign3.Name = "optAlign3"
        Me.optAlign3.Size = New System.Drawing.Size(14, 13)
        Me.optAlign3.TabIndex = 35
        Me.optAlign3.TabStop = True
        Me.optAlign3.UseVisualStyleBackColor = True
        '
        'optAlign0
        '
        Me.optAlign0.AutoSize = True
        Me.optAlign0.Location = New System.Drawing.Point(0, 1)
        Me.optAlign0.Name = "optAlign0"
        Me.optAlign0.Size = New System.Drawing.Size(14, 13)
        Me.optAlign0.TabIndex = 34
        Me.optAlign0.TabStop = True
        Me.optAlign0.UseVisualStyleBackColor = True
        '
        'Slider3
        '
        Me.Slider3.AutoSize = False
        Me.Slider3.Location = New System.Drawing.Point(6, 355)
        Me.Slider3.Maximum = 100
        Me.Slider3.Name = "Slider3"
        Me.Slider3.Size = New System.Drawing.Size(250, 25)
        Me.Slider3.TabIndex = 35
        Me.Slider3.TickFrequency = 5
        Me.Slider3.Value = 50
        '
        'Slider2
        '
        Me.Slider2.AutoSize = False
        Me.Slider2.Location = New System.Drawing.Point(6, 306)
        Me.Slider2.Maximum = 100
        Me.Slider2.Name = "Slider2"
        Me.Slider2.Size = New System.Drawing.Size(250, 25)
        Me.Slider2.TabIndex = 34
        Me.Slider2.TickFrequency = 5
        Me.Slider2.Value = 50
        '
        'lblTextAlignment
        '
        Me.lblTextAlignment.AutoSize = True
        Me.lblTextAlignment.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTextAlignment.Location = New System.Drawing.Point(167, 391)
        Me.lblTextAlignment.Name = "lblTextAlignment"
        Me.lblTextAlignment.Size = New System.Drawing.Size(79, 13)
        Me.lblTextAlignment.TabIndex = 24
        Me.lblTextAlignment.Text = "Text Alignment"
        '
        'optMirrorY
        '
        Me.optMirrorY.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optMirrorY.Location = New System.Drawing.Point(12, 434)
        Me.optMirrorY.Name = "optMirrorY"
        Me.optMirrorY.Size = New System.Drawing.Size(100, 18)
        Me.optMirrorY.TabIndex = 22
        Me.optMirrorY.TabStop = True
        Me.optMirrorY.Text = "Mirror Y"
        Me.optMirrorY.UseVisualStyleBackColor = True
        '
        'optMirrorX
        '
        Me.optMirrorX.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optMirrorX.Location = New System.Drawing.Point(12, 410)
        Me.optMirrorX.Name = "optMirrorX"
        Me.optMirrorX.Size = New System.Drawing.Size(100, 18)
        Me.optMirrorX.TabIndex = 21
        Me.optMirrorX.TabStop = True
        Me.optMirrorX.Text = "Mirror X"
        Me.optMirrorX.UseVisualStyleBackColor = True
        '
        'optNoMirror
        '
        Me.optNoMirror.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optNoMirror.Location = New System.Drawing.Point(12, 386)
        Me.optNoMirror.Name = "optNoMirror"
        Me.optNoMirror.Size = New System.Drawing.Size(100, 18)
        Me.optNoMirror.TabIndex = 20
        Me.optNoMirror.TabStop = True
        Me.optNoMirror.Text = "No mirror"
        Me.optNoMirror.UseVisualStyleBackColor = True
        '
        'lblvSpacing
        '
        Me.lblvSpacing.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblvSpacing.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblvSpacing.Location = New System.Drawing.Point(6, 334)
        Me.lblvSpacing.Name = "lblvSpacing"
        Me.lblvSpacing.Size = New System.Drawing.Size(250, 18)
        Me.lblvSpacing.TabIndex = 19
        Me.lblvSpacing.Text = "Line Spacing"
        Me.lblvSpacing.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblScaling
        '
        Me.lblScaling.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblScaling.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblScaling.Location = New System.Drawing.Point(6, 285)
        Me.lblScaling.Name = "lblScaling"
        Me.lblScaling.Size = New System.Drawing.Size(250, 18)
        Me.lblScaling.TabIndex = 17
        Me.lblScaling.Text = "Width Scaling"
        Me.lblScaling.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblSpacing
        '
        Me.lblSpacing.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblSpacing.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSpacing.Location = New System.Drawing.Point(7, 236)
        Me.lblSpacing.Name = "lblSpacing"
        Me.lblSpacing.Size = New System.Drawing.Size(250, 18)
        Me.lblSpacing.TabIndex = 15
        Me.lblSpacing.Text = "Character Spacing"
        Me.lblSpacing.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblArcRadius
        '
        Me.lblArcRadius.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblArcRadius.Location = New System.Drawing.Point(9, 211)
        Me.lblArcRadius.Name = "lblArcRadius"
        Me.lblArcRadius.Size = New System.Drawing.Size(100, 18)
        Me.lblArcRadius.TabIndex = 14
        Me.lblArcRadius.Text = "Arc Radius"
        '
        'lblTextAngle
        '
        Me.lblTextAngle.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTextAngle.Location = New System.Drawing.Point(6, 147)
        Me.lblTextAngle.Name = "lblTextAngle"
        Me.lblTextAngle.Size = New System.Drawing.Size(100, 18)
        Me.lblTextAngle.TabIndex = 13
        Me.lblTextAngle.Text = "Text At Angle"
        '
        'lblYLocation
        '
        Me.lblYLocation.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblYLocation.Location = New System.Drawing.Point(6, 123)
        Me.lblYLocation.Name = "lblYLocation"
        Me.lblYLocation.Size = New System.Drawing.Size(100, 18)
        Me.lblYLocation.TabIndex = 12
        Me.lblYLocation.Text = "Text Y Location"
        '
        'lblXLocation
        '
        Me.lblXLocation.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblXLocation.Location = New System.Drawing.Point(6, 99)
        Me.lblXLocation.Name = "lblXLocation"
        Me.lblXLocation.Size = New System.Drawing.Size(100, 18)
        Me.lblXLocation.TabIndex = 11
        Me.lblXLocation.Text = "Text X Location"
        '
        'Slider1
        '
        Me.Slider1.AutoSize = False
        Me.Slider1.BackColor = System.Drawing.SystemColors.Control
        Me.Slider1.Location = New System.Drawing.Point(6, 257)
        Me.Slider1.Maximum = 100
        Me.Slider1.Name = "Slider1"
        Me.Slider1.Size = New System.Drawing.Size(250, 25)
        Me.Slider1.TabIndex = 10
        Me.Slider1.TickFrequency = 5
        Me.Slider1.Value = 50
        '
        'chkArcCCW
        '
        Me.chkArcCCW.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkArcCCW.Location = New System.Drawing.Point(9, 191)
        Me.chkArcCCW.Name = "chkArcCCW"
        Me.chkArcCCW.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.chkArcCCW.Size = New System.Drawing.Size(247, 18)
        Me.chkArcCCW.TabIndex = 9
        Me.chkArcCCW.Text = "Counter Clockwise Arc"
        Me.chkArcCCW.UseVisualStyleBackColor = True
        '
        'txtArcRadius
        '
        Me.txtArcRadius.Location = New System.Drawing.Point(147, 211)
        Me.txtArcRadius.Name = "txtArcRadius"
        Me.txtArcRadius.Size = New System.Drawing.Size(109, 22)
        Me.txtArcRadius.TabIndex = 8
        '
        'chkTextOnArc
        '
        Me.chkTextOnArc.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkTextOnArc.Location = New System.Drawing.Point(9, 171)
        Me.chkTextOnArc.Name = "chkTextOnArc"
        Me.chkTextOnArc.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.chkTextOnArc.Size = New System.Drawing.Size(247, 18)
        Me.chkTextOnArc.TabIndex = 7
        Me.chkTextOnArc.Text = "Text On Arc"
        Me.chkTextOnArc.UseVisualStyleBackColor = True
        '
        'txtAngle
        '
        Me.txtAngle.Location = New System.Drawing.Point(147, 147)
        Me.txtAngle.Name = "txtAngle"
        Me.txtAngle.Size = New System.Drawing.Size(109, 22)
        Me.txtAngle.TabIndex = 6
        '
        'txtYloc
        '
        Me.txtYloc.Location = New System.Drawing.Point(147, 123)
        Me.txtYloc.Name = "txtYloc"
        Me.txtYloc.Size = New System.Drawing.Size(109, 22)
        Me.txtYloc.TabIndex = 5
        '
        'txtXLoc
        '
        Me.txtXLoc.Location = New System.Drawing.Point(147, 99)
        Me.txtXLoc.Name = "txtXLoc"
        Me.txtXLoc.Size = New System.Drawing.Size(109, 22)
        Me.txtXLoc.TabIndex = 4
        '
        'txtHeight
        '
        Me.txtHeight.Location = New System.Drawing.Point(147, 75)
        Me.txtHeight.Name = "txtHeight"
        Me.txtHeight.Size = New System.Drawing.Size(109, 22)
        Me.txtHeight.TabIndex = 3
        '
        'Label2
        '
        Me.Label2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(6, 75)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(100, 18)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Text Height"
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(6, 21)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(43, 19)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Font"
        '
        'cmbFonts
        '
        Me.cmbFonts.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbFonts.FormattingEnabled = True
        Me.cmbFonts.Location = New System.Drawing.Point(55, 21)
        Me.cmbFonts.Name = "cmbFonts"
        Me.cmbFonts.Size = New System.Drawing.Size(201, 24)
        Me.cmbFonts.TabIndex = 0
        '
        'FrmTextSettings
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(271, 480)
        Me.Controls.Add(Me.gbTextSettings)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "FrmTextSettings"
        Me.Text = "Text Settings"
        Me.gbTextSettings.ResumeLayout(False)
        Me.gbTextSettings.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        CType(Me.Slider3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Slider2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Slider1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents gbTextSettings As GroupBox
    Friend WithEvents Panel1 As Panel
    Friend WithEvents optAlign8 As RadioButton
    Friend WithEvents optAlign5 As RadioButton
    Friend WithEvents optAlign2 As RadioButton
    Friend WithEvents optAlign7 As RadioButton
    Friend WithEvents optAlign4 As RadioButton
    Friend WithEvents optAlign1 As RadioButton
    Friend WithEvents optAlign6 As RadioButton
    Friend WithEvents optAlign3 As RadioButton
    Friend WithEvents optAlign0 As RadioButton
    Friend WithEvents Slider3 As TrackBar
    Friend WithEvents Slider2 As TrackBar
    Friend WithEvents lblTextAlignment As Label
    Friend WithEvents optMirrorY As RadioButton
    Friend WithEvents optMirrorX As RadioButton
    Friend WithEvents optNoMirror As RadioButton
    Friend WithEvents lblvSpacing As Label
    Friend WithEvents lblScaling As Label
    Friend WithEvents lblSpacing As Label
    Friend WithEvents lblArcRadius As Label
    Friend WithEvents lblTextAngle As Label
    Friend WithEvents lblYLocation As Label
    Friend WithEvents lblXLocation As Label
    Friend WithEvents Slider1 As TrackBar
    Friend WithEvents chkArcCCW As CheckBox
    Friend WithEvents txtArcRadius As TextBox
    Friend WithEvents chkTextOnArc As CheckBox
    Friend WithEvents txtAngle As TextBox
    Friend WithEvents txtYloc As TextBox
    Friend WithEvents txtXLoc As TextBox
    Friend WithEvents txtHeight As TextBox
    Friend WithEvents Label2 As Label
    Friend WithEvents Label1 As Label
    Friend WithEvents cmbFonts As ComboBox
    Friend WithEvents Label3 As Label
    Friend WithEvents cmbLayer As ComboBox
End Class
