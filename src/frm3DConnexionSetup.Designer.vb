<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frm3DConnexionSetup
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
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
        Me.lblMotion1 = New System.Windows.Forms.Label()
        Me.cboAxis1 = New System.Windows.Forms.ComboBox()
        Me.sldAxis1 = New System.Windows.Forms.TrackBar()
        Me.lblSpeed1 = New System.Windows.Forms.Label()
        Me.chkReversed1 = New System.Windows.Forms.CheckBox()
        Me.lblMotion2 = New System.Windows.Forms.Label()
        Me.cboAxis2 = New System.Windows.Forms.ComboBox()
        Me.sldAxis2 = New System.Windows.Forms.TrackBar()
        Me.lblSpeed2 = New System.Windows.Forms.Label()
        Me.chkReversed2 = New System.Windows.Forms.CheckBox()
        Me.lblMotion3 = New System.Windows.Forms.Label()
        Me.cboAxis3 = New System.Windows.Forms.ComboBox()
        Me.sldAxis3 = New System.Windows.Forms.TrackBar()
        Me.lblSpeed3 = New System.Windows.Forms.Label()
        Me.chkReversed3 = New System.Windows.Forms.CheckBox()
        Me.lblMotion4 = New System.Windows.Forms.Label()
        Me.cboAxis4 = New System.Windows.Forms.ComboBox()
        Me.sldAxis4 = New System.Windows.Forms.TrackBar()
        Me.lblSpeed4 = New System.Windows.Forms.Label()
        Me.chkReversed4 = New System.Windows.Forms.CheckBox()
        Me.lblMotion5 = New System.Windows.Forms.Label()
        Me.cboAxis5 = New System.Windows.Forms.ComboBox()
        Me.sldAxis5 = New System.Windows.Forms.TrackBar()
        Me.lblSpeed5 = New System.Windows.Forms.Label()
        Me.chkReversed5 = New System.Windows.Forms.CheckBox()
        Me.lblHeadMotion = New System.Windows.Forms.Label()
        Me.lblHeadAxis = New System.Windows.Forms.Label()
        Me.lblHeadSpeed = New System.Windows.Forms.Label()
        Me.lblHeadReversed = New System.Windows.Forms.Label()
        Me.btnDefaults = New System.Windows.Forms.Button()
        Me.btnApply = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnOk = New System.Windows.Forms.Button()
        CType(Me.sldAxis1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.sldAxis2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.sldAxis3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.sldAxis4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.sldAxis5, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lblHeadMotion
        '
        Me.lblHeadMotion.AutoSize = True
        Me.lblHeadMotion.Location = New System.Drawing.Point(12, 12)
        Me.lblHeadMotion.Name = "lblHeadMotion"
        Me.lblHeadMotion.TabIndex = 0
        Me.lblHeadMotion.Text = "Motion"
        '
        'lblHeadAxis
        '
        Me.lblHeadAxis.AutoSize = True
        Me.lblHeadAxis.Location = New System.Drawing.Point(118, 12)
        Me.lblHeadAxis.Name = "lblHeadAxis"
        Me.lblHeadAxis.TabIndex = 1
        Me.lblHeadAxis.Text = "Device axis"
        '
        'lblHeadSpeed
        '
        Me.lblHeadSpeed.AutoSize = True
        Me.lblHeadSpeed.Location = New System.Drawing.Point(254, 12)
        Me.lblHeadSpeed.Name = "lblHeadSpeed"
        Me.lblHeadSpeed.TabIndex = 2
        Me.lblHeadSpeed.Text = "Speed"
        '
        'lblHeadReversed
        '
        Me.lblHeadReversed.AutoSize = True
        Me.lblHeadReversed.Location = New System.Drawing.Point(504, 12)
        Me.lblHeadReversed.Name = "lblHeadReversed"
        Me.lblHeadReversed.TabIndex = 3
        Me.lblHeadReversed.Text = "Direction"
        '
        'lblMotion1
        '
        Me.lblMotion1.Location = New System.Drawing.Point(12, 43)
        Me.lblMotion1.Name = "lblMotion1"
        Me.lblMotion1.Size = New System.Drawing.Size(100, 21)
        Me.lblMotion1.TabIndex = 4
        Me.lblMotion1.Text = "Pan left/right"
        '
        'cboAxis1
        '
        Me.cboAxis1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboAxis1.FormattingEnabled = True
        Me.cboAxis1.Items.AddRange(New Object() {"Rotation X", "Rotation Y", "Rotation Z", "Translation X", "Translation Y", "Translation Z"})
        Me.cboAxis1.Location = New System.Drawing.Point(118, 40)
        Me.cboAxis1.Name = "cboAxis1"
        Me.cboAxis1.Size = New System.Drawing.Size(120, 21)
        Me.cboAxis1.TabIndex = 5
        '
        'sldAxis1
        '
        Me.sldAxis1.AutoSize = False
        Me.sldAxis1.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.sldAxis1.LargeChange = 10
        Me.sldAxis1.Location = New System.Drawing.Point(248, 36)
        Me.sldAxis1.Maximum = 100
        Me.sldAxis1.Name = "sldAxis1"
        Me.sldAxis1.Size = New System.Drawing.Size(200, 35)
        Me.sldAxis1.SmallChange = 1
        Me.sldAxis1.TabIndex = 6
        Me.sldAxis1.TickFrequency = 10
        Me.sldAxis1.TickStyle = System.Windows.Forms.TickStyle.TopLeft
        '
        'lblSpeed1
        '
        Me.lblSpeed1.Location = New System.Drawing.Point(452, 43)
        Me.lblSpeed1.Name = "lblSpeed1"
        Me.lblSpeed1.Size = New System.Drawing.Size(46, 21)
        Me.lblSpeed1.TabIndex = 7
        Me.lblSpeed1.Text = "0"
        '
        'chkReversed1
        '
        Me.chkReversed1.AutoSize = True
        Me.chkReversed1.Location = New System.Drawing.Point(504, 42)
        Me.chkReversed1.Name = "chkReversed1"
        Me.chkReversed1.Size = New System.Drawing.Size(72, 17)
        Me.chkReversed1.TabIndex = 8
        Me.chkReversed1.Text = "Reversed"
        Me.chkReversed1.UseVisualStyleBackColor = True
        '
        'lblMotion2
        '
        Me.lblMotion2.Location = New System.Drawing.Point(12, 91)
        Me.lblMotion2.Name = "lblMotion2"
        Me.lblMotion2.Size = New System.Drawing.Size(100, 21)
        Me.lblMotion2.TabIndex = 9
        Me.lblMotion2.Text = "Pan up/down"
        '
        'cboAxis2
        '
        Me.cboAxis2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboAxis2.FormattingEnabled = True
        Me.cboAxis2.Items.AddRange(New Object() {"Rotation X", "Rotation Y", "Rotation Z", "Translation X", "Translation Y", "Translation Z"})
        Me.cboAxis2.Location = New System.Drawing.Point(118, 88)
        Me.cboAxis2.Name = "cboAxis2"
        Me.cboAxis2.Size = New System.Drawing.Size(120, 21)
        Me.cboAxis2.TabIndex = 10
        '
        'sldAxis2
        '
        Me.sldAxis2.AutoSize = False
        Me.sldAxis2.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.sldAxis2.LargeChange = 10
        Me.sldAxis2.Location = New System.Drawing.Point(248, 84)
        Me.sldAxis2.Maximum = 100
        Me.sldAxis2.Name = "sldAxis2"
        Me.sldAxis2.Size = New System.Drawing.Size(200, 35)
        Me.sldAxis2.SmallChange = 1
        Me.sldAxis2.TabIndex = 11
        Me.sldAxis2.TickFrequency = 10
        Me.sldAxis2.TickStyle = System.Windows.Forms.TickStyle.TopLeft
        '
        'lblSpeed2
        '
        Me.lblSpeed2.Location = New System.Drawing.Point(452, 91)
        Me.lblSpeed2.Name = "lblSpeed2"
        Me.lblSpeed2.Size = New System.Drawing.Size(46, 21)
        Me.lblSpeed2.TabIndex = 12
        Me.lblSpeed2.Text = "0"
        '
        'chkReversed2
        '
        Me.chkReversed2.AutoSize = True
        Me.chkReversed2.Location = New System.Drawing.Point(504, 90)
        Me.chkReversed2.Name = "chkReversed2"
        Me.chkReversed2.Size = New System.Drawing.Size(72, 17)
        Me.chkReversed2.TabIndex = 13
        Me.chkReversed2.Text = "Reversed"
        Me.chkReversed2.UseVisualStyleBackColor = True
        '
        'lblMotion3
        '
        Me.lblMotion3.Location = New System.Drawing.Point(12, 139)
        Me.lblMotion3.Name = "lblMotion3"
        Me.lblMotion3.Size = New System.Drawing.Size(100, 21)
        Me.lblMotion3.TabIndex = 14
        Me.lblMotion3.Text = "Spin"
        '
        'cboAxis3
        '
        Me.cboAxis3.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboAxis3.FormattingEnabled = True
        Me.cboAxis3.Items.AddRange(New Object() {"Rotation X", "Rotation Y", "Rotation Z", "Translation X", "Translation Y", "Translation Z"})
        Me.cboAxis3.Location = New System.Drawing.Point(118, 136)
        Me.cboAxis3.Name = "cboAxis3"
        Me.cboAxis3.Size = New System.Drawing.Size(120, 21)
        Me.cboAxis3.TabIndex = 15
        '
        'sldAxis3
        '
        Me.sldAxis3.AutoSize = False
        Me.sldAxis3.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.sldAxis3.LargeChange = 10
        Me.sldAxis3.Location = New System.Drawing.Point(248, 132)
        Me.sldAxis3.Maximum = 100
        Me.sldAxis3.Name = "sldAxis3"
        Me.sldAxis3.Size = New System.Drawing.Size(200, 35)
        Me.sldAxis3.SmallChange = 1
        Me.sldAxis3.TabIndex = 16
        Me.sldAxis3.TickFrequency = 10
        Me.sldAxis3.TickStyle = System.Windows.Forms.TickStyle.TopLeft
        '
        'lblSpeed3
        '
        Me.lblSpeed3.Location = New System.Drawing.Point(452, 139)
        Me.lblSpeed3.Name = "lblSpeed3"
        Me.lblSpeed3.Size = New System.Drawing.Size(46, 21)
        Me.lblSpeed3.TabIndex = 17
        Me.lblSpeed3.Text = "0"
        '
        'chkReversed3
        '
        Me.chkReversed3.AutoSize = True
        Me.chkReversed3.Location = New System.Drawing.Point(504, 138)
        Me.chkReversed3.Name = "chkReversed3"
        Me.chkReversed3.Size = New System.Drawing.Size(72, 17)
        Me.chkReversed3.TabIndex = 18
        Me.chkReversed3.Text = "Reversed"
        Me.chkReversed3.UseVisualStyleBackColor = True
        '
        'lblMotion4
        '
        Me.lblMotion4.Location = New System.Drawing.Point(12, 187)
        Me.lblMotion4.Name = "lblMotion4"
        Me.lblMotion4.Size = New System.Drawing.Size(100, 21)
        Me.lblMotion4.TabIndex = 19
        Me.lblMotion4.Text = "Tilt"
        '
        'cboAxis4
        '
        Me.cboAxis4.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboAxis4.FormattingEnabled = True
        Me.cboAxis4.Items.AddRange(New Object() {"Rotation X", "Rotation Y", "Rotation Z", "Translation X", "Translation Y", "Translation Z"})
        Me.cboAxis4.Location = New System.Drawing.Point(118, 184)
        Me.cboAxis4.Name = "cboAxis4"
        Me.cboAxis4.Size = New System.Drawing.Size(120, 21)
        Me.cboAxis4.TabIndex = 20
        '
        'sldAxis4
        '
        Me.sldAxis4.AutoSize = False
        Me.sldAxis4.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.sldAxis4.LargeChange = 10
        Me.sldAxis4.Location = New System.Drawing.Point(248, 180)
        Me.sldAxis4.Maximum = 100
        Me.sldAxis4.Name = "sldAxis4"
        Me.sldAxis4.Size = New System.Drawing.Size(200, 35)
        Me.sldAxis4.SmallChange = 1
        Me.sldAxis4.TabIndex = 21
        Me.sldAxis4.TickFrequency = 10
        Me.sldAxis4.TickStyle = System.Windows.Forms.TickStyle.TopLeft
        '
        'lblSpeed4
        '
        Me.lblSpeed4.Location = New System.Drawing.Point(452, 187)
        Me.lblSpeed4.Name = "lblSpeed4"
        Me.lblSpeed4.Size = New System.Drawing.Size(46, 21)
        Me.lblSpeed4.TabIndex = 22
        Me.lblSpeed4.Text = "0"
        '
        'chkReversed4
        '
        Me.chkReversed4.AutoSize = True
        Me.chkReversed4.Location = New System.Drawing.Point(504, 186)
        Me.chkReversed4.Name = "chkReversed4"
        Me.chkReversed4.Size = New System.Drawing.Size(72, 17)
        Me.chkReversed4.TabIndex = 23
        Me.chkReversed4.Text = "Reversed"
        Me.chkReversed4.UseVisualStyleBackColor = True
        '
        'lblMotion5
        '
        Me.lblMotion5.Location = New System.Drawing.Point(12, 235)
        Me.lblMotion5.Name = "lblMotion5"
        Me.lblMotion5.Size = New System.Drawing.Size(100, 21)
        Me.lblMotion5.TabIndex = 24
        Me.lblMotion5.Text = "Zoom"
        '
        'cboAxis5
        '
        Me.cboAxis5.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboAxis5.FormattingEnabled = True
        Me.cboAxis5.Items.AddRange(New Object() {"Rotation X", "Rotation Y", "Rotation Z", "Translation X", "Translation Y", "Translation Z"})
        Me.cboAxis5.Location = New System.Drawing.Point(118, 232)
        Me.cboAxis5.Name = "cboAxis5"
        Me.cboAxis5.Size = New System.Drawing.Size(120, 21)
        Me.cboAxis5.TabIndex = 25
        '
        'sldAxis5
        '
        Me.sldAxis5.AutoSize = False
        Me.sldAxis5.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.sldAxis5.LargeChange = 10
        Me.sldAxis5.Location = New System.Drawing.Point(248, 228)
        Me.sldAxis5.Maximum = 100
        Me.sldAxis5.Name = "sldAxis5"
        Me.sldAxis5.Size = New System.Drawing.Size(200, 35)
        Me.sldAxis5.SmallChange = 1
        Me.sldAxis5.TabIndex = 26
        Me.sldAxis5.TickFrequency = 10
        Me.sldAxis5.TickStyle = System.Windows.Forms.TickStyle.TopLeft
        '
        'lblSpeed5
        '
        Me.lblSpeed5.Location = New System.Drawing.Point(452, 235)
        Me.lblSpeed5.Name = "lblSpeed5"
        Me.lblSpeed5.Size = New System.Drawing.Size(46, 21)
        Me.lblSpeed5.TabIndex = 27
        Me.lblSpeed5.Text = "0"
        '
        'chkReversed5
        '
        Me.chkReversed5.AutoSize = True
        Me.chkReversed5.Location = New System.Drawing.Point(504, 234)
        Me.chkReversed5.Name = "chkReversed5"
        Me.chkReversed5.Size = New System.Drawing.Size(72, 17)
        Me.chkReversed5.TabIndex = 28
        Me.chkReversed5.Text = "Reversed"
        Me.chkReversed5.UseVisualStyleBackColor = True
        '
        'btnDefaults
        '
        Me.btnDefaults.Location = New System.Drawing.Point(12, 290)
        Me.btnDefaults.Name = "btnDefaults"
        Me.btnDefaults.Size = New System.Drawing.Size(100, 34)
        Me.btnDefaults.TabIndex = 29
        Me.btnDefaults.Text = "Defaults"
        Me.btnDefaults.UseVisualStyleBackColor = True
        '
        'btnApply
        '
        Me.btnApply.Location = New System.Drawing.Point(244, 290)
        Me.btnApply.Name = "btnApply"
        Me.btnApply.Size = New System.Drawing.Size(100, 34)
        Me.btnApply.TabIndex = 30
        Me.btnApply.Text = "Apply"
        Me.btnApply.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(350, 290)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(100, 34)
        Me.btnCancel.TabIndex = 31
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnOk
        '
        Me.btnOk.Location = New System.Drawing.Point(456, 290)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.Size = New System.Drawing.Size(100, 34)
        Me.btnOk.TabIndex = 32
        Me.btnOk.Text = "Ok"
        Me.btnOk.UseVisualStyleBackColor = True
        '
        'frm3DConnexionSetup
        '
        Me.AcceptButton = Me.btnOk
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(568, 336)
        Me.Controls.Add(Me.btnOk)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnApply)
        Me.Controls.Add(Me.btnDefaults)
        Me.Controls.Add(Me.lblHeadReversed)
        Me.Controls.Add(Me.lblHeadSpeed)
        Me.Controls.Add(Me.lblHeadAxis)
        Me.Controls.Add(Me.lblHeadMotion)
        Me.Controls.Add(Me.chkReversed5)
        Me.Controls.Add(Me.lblSpeed5)
        Me.Controls.Add(Me.sldAxis5)
        Me.Controls.Add(Me.cboAxis5)
        Me.Controls.Add(Me.lblMotion5)
        Me.Controls.Add(Me.chkReversed4)
        Me.Controls.Add(Me.lblSpeed4)
        Me.Controls.Add(Me.sldAxis4)
        Me.Controls.Add(Me.cboAxis4)
        Me.Controls.Add(Me.lblMotion4)
        Me.Controls.Add(Me.chkReversed3)
        Me.Controls.Add(Me.lblSpeed3)
        Me.Controls.Add(Me.sldAxis3)
        Me.Controls.Add(Me.cboAxis3)
        Me.Controls.Add(Me.lblMotion3)
        Me.Controls.Add(Me.chkReversed2)
        Me.Controls.Add(Me.lblSpeed2)
        Me.Controls.Add(Me.sldAxis2)
        Me.Controls.Add(Me.cboAxis2)
        Me.Controls.Add(Me.lblMotion2)
        Me.Controls.Add(Me.chkReversed1)
        Me.Controls.Add(Me.lblSpeed1)
        Me.Controls.Add(Me.sldAxis1)
        Me.Controls.Add(Me.cboAxis1)
        Me.Controls.Add(Me.lblMotion1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frm3DConnexionSetup"
        Me.ShowInTaskbar = False
        Me.Text = "3Dconnexion Device Settings"
        CType(Me.sldAxis1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.sldAxis2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.sldAxis3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.sldAxis4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.sldAxis5, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents lblMotion1 As Label
    Friend WithEvents cboAxis1 As ComboBox
    Friend WithEvents sldAxis1 As TrackBar
    Friend WithEvents lblSpeed1 As Label
    Friend WithEvents chkReversed1 As CheckBox
    Friend WithEvents lblMotion2 As Label
    Friend WithEvents cboAxis2 As ComboBox
    Friend WithEvents sldAxis2 As TrackBar
    Friend WithEvents lblSpeed2 As Label
    Friend WithEvents chkReversed2 As CheckBox
    Friend WithEvents lblMotion3 As Label
    Friend WithEvents cboAxis3 As ComboBox
    Friend WithEvents sldAxis3 As TrackBar
    Friend WithEvents lblSpeed3 As Label
    Friend WithEvents chkReversed3 As CheckBox
    Friend WithEvents lblMotion4 As Label
    Friend WithEvents cboAxis4 As ComboBox
    Friend WithEvents sldAxis4 As TrackBar
    Friend WithEvents lblSpeed4 As Label
    Friend WithEvents chkReversed4 As CheckBox
    Friend WithEvents lblMotion5 As Label
    Friend WithEvents cboAxis5 As ComboBox
    Friend WithEvents sldAxis5 As TrackBar
    Friend WithEvents lblSpeed5 As Label
    Friend WithEvents chkReversed5 As CheckBox
    Friend WithEvents lblHeadMotion As Label
    Friend WithEvents lblHeadAxis As Label
    Friend WithEvents lblHeadSpeed As Label
    Friend WithEvents lblHeadReversed As Label
    Friend WithEvents btnDefaults As Button
    Friend WithEvents btnApply As Button
    Friend WithEvents btnCancel As Button
    Friend WithEvents btnOk As Button
End Class
