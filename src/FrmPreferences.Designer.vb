<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmPreferences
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmPreferences))
        Me.SSTab1 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.chkMouseWheelReverse = New System.Windows.Forms.CheckBox()
        Me.lblPickDistance = New System.Windows.Forms.Label()
        Me.sldPickDistance = New System.Windows.Forms.TrackBar()
        Me.chkGraphicsSmoothing = New System.Windows.Forms.CheckBox()
        Me.lblPointMarkerSize = New System.Windows.Forms.Label()
        Me.sldPointMarkerSize = New System.Windows.Forms.TrackBar()
        Me.txtOrtho = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.txtGridY = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txtGridX = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.btnColor05 = New System.Windows.Forms.Button()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.btnColor15 = New System.Windows.Forms.Button()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.btnColor14 = New System.Windows.Forms.Button()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.btnRestoreDefaultColors = New System.Windows.Forms.Button()
        Me.btnColor13 = New System.Windows.Forms.Button()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.btnColor12 = New System.Windows.Forms.Button()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.btnColor07 = New System.Windows.Forms.Button()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.btnColor06 = New System.Windows.Forms.Button()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.btnColor03 = New System.Windows.Forms.Button()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.btnColor04 = New System.Windows.Forms.Button()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.btnColor01 = New System.Windows.Forms.Button()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.btnColor02 = New System.Windows.Forms.Button()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.btnColor00 = New System.Windows.Forms.Button()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.btnOk = New System.Windows.Forms.Button()
        Me.SSTab1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        CType(Me.sldPickDistance, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.sldPointMarkerSize, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.SuspendLayout()
        '
        'SSTab1
        '
        Me.SSTab1.Controls.Add(Me.TabPage1)
        Me.SSTab1.Controls.Add(Me.TabPage2)
        Me.SSTab1.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SSTab1.ItemSize = New System.Drawing.Size(240, 30)
        Me.SSTab1.Location = New System.Drawing.Point(5, 5)
        Me.SSTab1.Name = "SSTab1"
        Me.SSTab1.SelectedIndex = 0
        Me.SSTab1.Size = New System.Drawing.Size(485, 415)
        Me.SSTab1.SizeMode = System.Windows.Forms.TabSizeMode.Fixed
        Me.SSTab1.TabIndex = 0
        '
        'TabPage1
        '
        Me.TabPage1.BackColor = System.Drawing.SystemColors.Control
        Me.TabPage1.Controls.Add(Me.GroupBox1)
        Me.TabPage1.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TabPage1.Location = New System.Drawing.Point(4, 34)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(477, 377)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Drawing"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.chkMouseWheelReverse)
        Me.GroupBox1.Controls.Add(Me.lblPickDistance)
        Me.GroupBox1.Controls.Add(Me.sldPickDistance)
        Me.GroupBox1.Controls.Add(Me.chkGraphicsSmoothing)
        Me.GroupBox1.Controls.Add(Me.lblPointMarkerSize)
        Me.GroupBox1.Controls.Add(Me.sldPointMarkerSize)
        Me.GroupBox1.Controls.Add(Me.txtOrtho)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.txtGridY)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.txtGridX)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Location = New System.Drawing.Point(5, 5)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(467, 366)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        '
        'chkMouseWheelReverse
        '
        Me.chkMouseWheelReverse.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkMouseWheelReverse.Location = New System.Drawing.Point(259, 44)
        Me.chkMouseWheelReverse.Name = "chkMouseWheelReverse"
        Me.chkMouseWheelReverse.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.chkMouseWheelReverse.Size = New System.Drawing.Size(176, 23)
        Me.chkMouseWheelReverse.TabIndex = 16
        Me.chkMouseWheelReverse.Text = "Reverse Mouse Wheel Zoom"
        Me.chkMouseWheelReverse.UseVisualStyleBackColor = True
        '
        'lblPickDistance
        '
        Me.lblPickDistance.AutoSize = True
        Me.lblPickDistance.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPickDistance.Location = New System.Drawing.Point(37, 200)
        Me.lblPickDistance.Name = "lblPickDistance"
        Me.lblPickDistance.Size = New System.Drawing.Size(82, 13)
        Me.lblPickDistance.TabIndex = 15
        Me.lblPickDistance.Text = "Picking distance"
        '
        'sldPickDistance
        '
        Me.sldPickDistance.AutoSize = False
        Me.sldPickDistance.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.sldPickDistance.LargeChange = 1
        Me.sldPickDistance.Location = New System.Drawing.Point(176, 200)
        Me.sldPickDistance.Maximum = 20
        Me.sldPickDistance.Minimum = 2
        Me.sldPickDistance.Name = "sldPickDistance"
        Me.sldPickDistance.Size = New System.Drawing.Size(236, 35)
        Me.sldPickDistance.TabIndex = 14
        Me.sldPickDistance.TickStyle = System.Windows.Forms.TickStyle.TopLeft
        Me.sldPickDistance.Value = 2
        '
        'chkGraphicsSmoothing
        '
        Me.chkGraphicsSmoothing.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkGraphicsSmoothing.Location = New System.Drawing.Point(259, 73)
        Me.chkGraphicsSmoothing.Name = "chkGraphicsSmoothing"
        Me.chkGraphicsSmoothing.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.chkGraphicsSmoothing.Size = New System.Drawing.Size(176, 23)
        Me.chkGraphicsSmoothing.TabIndex = 13
        Me.chkGraphicsSmoothing.Text = "Enable Graphics Smoothing"
        Me.chkGraphicsSmoothing.UseVisualStyleBackColor = True
        '
        'lblPointMarkerSize
        '
        Me.lblPointMarkerSize.AutoSize = True
        Me.lblPointMarkerSize.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPointMarkerSize.Location = New System.Drawing.Point(37, 159)
        Me.lblPointMarkerSize.Name = "lblPointMarkerSize"
        Me.lblPointMarkerSize.Size = New System.Drawing.Size(102, 13)
        Me.lblPointMarkerSize.TabIndex = 12
        Me.lblPointMarkerSize.Text = "Size of point marker"
        '
        'sldPointMarkerSize
        '
        Me.sldPointMarkerSize.AutoSize = False
        Me.sldPointMarkerSize.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.sldPointMarkerSize.LargeChange = 1
        Me.sldPointMarkerSize.Location = New System.Drawing.Point(176, 159)
        Me.sldPointMarkerSize.Minimum = 2
        Me.sldPointMarkerSize.Name = "sldPointMarkerSize"
        Me.sldPointMarkerSize.Size = New System.Drawing.Size(145, 35)
        Me.sldPointMarkerSize.TabIndex = 11
        Me.sldPointMarkerSize.TickStyle = System.Windows.Forms.TickStyle.TopLeft
        Me.sldPointMarkerSize.Value = 2
        '
        'txtOrtho
        '
        Me.txtOrtho.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtOrtho.Location = New System.Drawing.Point(100, 98)
        Me.txtOrtho.Name = "txtOrtho"
        Me.txtOrtho.Size = New System.Drawing.Size(76, 21)
        Me.txtOrtho.TabIndex = 5
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(18, 101)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(65, 13)
        Me.Label3.TabIndex = 4
        Me.Label3.Text = "Ortho Angle"
        '
        'txtGridY
        '
        Me.txtGridY.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtGridY.Location = New System.Drawing.Point(100, 71)
        Me.txtGridY.Name = "txtGridY"
        Me.txtGridY.Size = New System.Drawing.Size(76, 21)
        Me.txtGridY.TabIndex = 3
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(18, 74)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(76, 13)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Y Grid Interval"
        '
        'txtGridX
        '
        Me.txtGridX.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtGridX.Location = New System.Drawing.Point(100, 44)
        Me.txtGridX.Name = "txtGridX"
        Me.txtGridX.Size = New System.Drawing.Size(76, 21)
        Me.txtGridX.TabIndex = 1
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(18, 47)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(76, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "X Grid Interval"
        '
        'TabPage2
        '
        Me.TabPage2.BackColor = System.Drawing.SystemColors.Control
        Me.TabPage2.Controls.Add(Me.GroupBox3)
        Me.TabPage2.Location = New System.Drawing.Point(4, 34)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(477, 377)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Colors"
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.btnColor05)
        Me.GroupBox3.Controls.Add(Me.Label12)
        Me.GroupBox3.Controls.Add(Me.btnColor15)
        Me.GroupBox3.Controls.Add(Me.Label22)
        Me.GroupBox3.Controls.Add(Me.btnColor14)
        Me.GroupBox3.Controls.Add(Me.Label7)
        Me.GroupBox3.Controls.Add(Me.btnRestoreDefaultColors)
        Me.GroupBox3.Controls.Add(Me.btnColor13)
        Me.GroupBox3.Controls.Add(Me.Label6)
        Me.GroupBox3.Controls.Add(Me.btnColor12)
        Me.GroupBox3.Controls.Add(Me.Label5)
        Me.GroupBox3.Controls.Add(Me.btnColor07)
        Me.GroupBox3.Controls.Add(Me.Label18)
        Me.GroupBox3.Controls.Add(Me.btnColor06)
        Me.GroupBox3.Controls.Add(Me.Label16)
        Me.GroupBox3.Controls.Add(Me.btnColor03)
        Me.GroupBox3.Controls.Add(Me.Label14)
        Me.GroupBox3.Controls.Add(Me.btnColor04)
        Me.GroupBox3.Controls.Add(Me.Label10)
        Me.GroupBox3.Controls.Add(Me.btnColor01)
        Me.GroupBox3.Controls.Add(Me.Label11)
        Me.GroupBox3.Controls.Add(Me.btnColor02)
        Me.GroupBox3.Controls.Add(Me.Label9)
        Me.GroupBox3.Controls.Add(Me.btnColor00)
        Me.GroupBox3.Controls.Add(Me.Label8)
        Me.GroupBox3.Location = New System.Drawing.Point(5, 5)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(467, 366)
        Me.GroupBox3.TabIndex = 0
        Me.GroupBox3.TabStop = False
        '
        'btnColor05
        '
        Me.btnColor05.Location = New System.Drawing.Point(141, 166)
        Me.btnColor05.Name = "btnColor05"
        Me.btnColor05.Size = New System.Drawing.Size(80, 23)
        Me.btnColor05.TabIndex = 36
        Me.btnColor05.UseVisualStyleBackColor = True
        '
        'Label12
        '
        Me.Label12.Location = New System.Drawing.Point(8, 166)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(121, 21)
        Me.Label12.TabIndex = 35
        Me.Label12.Text = "Background Drawing"
        '
        'btnColor15
        '
        Me.btnColor15.Location = New System.Drawing.Point(141, 331)
        Me.btnColor15.Name = "btnColor15"
        Me.btnColor15.Size = New System.Drawing.Size(80, 23)
        Me.btnColor15.TabIndex = 34
        Me.btnColor15.UseVisualStyleBackColor = True
        '
        'Label22
        '
        Me.Label22.Location = New System.Drawing.Point(8, 331)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(121, 21)
        Me.Label22.TabIndex = 33
        Me.Label22.Text = "Text Color"
        '
        'btnColor14
        '
        Me.btnColor14.Location = New System.Drawing.Point(141, 302)
        Me.btnColor14.Name = "btnColor14"
        Me.btnColor14.Size = New System.Drawing.Size(80, 23)
        Me.btnColor14.TabIndex = 30
        Me.btnColor14.UseVisualStyleBackColor = True
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(8, 302)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(121, 21)
        Me.Label7.TabIndex = 29
        Me.Label7.Text = "Theme Color 3"
        '
        'btnRestoreDefaultColors
        '
        Me.btnRestoreDefaultColors.Location = New System.Drawing.Point(337, 330)
        Me.btnRestoreDefaultColors.Name = "btnRestoreDefaultColors"
        Me.btnRestoreDefaultColors.Size = New System.Drawing.Size(124, 30)
        Me.btnRestoreDefaultColors.TabIndex = 28
        Me.btnRestoreDefaultColors.Text = "Restore Defaults"
        Me.btnRestoreDefaultColors.UseVisualStyleBackColor = True
        '
        'btnColor13
        '
        Me.btnColor13.Location = New System.Drawing.Point(141, 274)
        Me.btnColor13.Name = "btnColor13"
        Me.btnColor13.Size = New System.Drawing.Size(80, 23)
        Me.btnColor13.TabIndex = 27
        Me.btnColor13.UseVisualStyleBackColor = True
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(8, 274)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(121, 21)
        Me.Label6.TabIndex = 26
        Me.Label6.Text = "Theme Color 2"
        '
        'btnColor12
        '
        Me.btnColor12.Location = New System.Drawing.Point(141, 245)
        Me.btnColor12.Name = "btnColor12"
        Me.btnColor12.Size = New System.Drawing.Size(80, 23)
        Me.btnColor12.TabIndex = 25
        Me.btnColor12.UseVisualStyleBackColor = True
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(8, 245)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(121, 21)
        Me.Label5.TabIndex = 24
        Me.Label5.Text = "Theme Color 1"
        '
        'btnColor07
        '
        Me.btnColor07.Location = New System.Drawing.Point(370, 79)
        Me.btnColor07.Name = "btnColor07"
        Me.btnColor07.Size = New System.Drawing.Size(80, 23)
        Me.btnColor07.TabIndex = 23
        Me.btnColor07.UseVisualStyleBackColor = True
        '
        'Label18
        '
        Me.Label18.Location = New System.Drawing.Point(237, 79)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(121, 21)
        Me.Label18.TabIndex = 22
        Me.Label18.Text = "End Points"
        '
        'btnColor06
        '
        Me.btnColor06.Location = New System.Drawing.Point(370, 50)
        Me.btnColor06.Name = "btnColor06"
        Me.btnColor06.Size = New System.Drawing.Size(80, 23)
        Me.btnColor06.TabIndex = 19
        Me.btnColor06.UseVisualStyleBackColor = True
        '
        'Label16
        '
        Me.Label16.Location = New System.Drawing.Point(237, 50)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(121, 21)
        Me.Label16.TabIndex = 18
        Me.Label16.Text = "Start Points"
        '
        'btnColor03
        '
        Me.btnColor03.Location = New System.Drawing.Point(141, 108)
        Me.btnColor03.Name = "btnColor03"
        Me.btnColor03.Size = New System.Drawing.Size(80, 23)
        Me.btnColor03.TabIndex = 15
        Me.btnColor03.UseVisualStyleBackColor = True
        '
        'Label14
        '
        Me.Label14.Location = New System.Drawing.Point(8, 108)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(121, 21)
        Me.Label14.TabIndex = 14
        Me.Label14.Text = "Selection"
        '
        'btnColor04
        '
        Me.btnColor04.Location = New System.Drawing.Point(141, 137)
        Me.btnColor04.Name = "btnColor04"
        Me.btnColor04.Size = New System.Drawing.Size(80, 23)
        Me.btnColor04.TabIndex = 7
        Me.btnColor04.UseVisualStyleBackColor = True
        '
        'Label10
        '
        Me.Label10.Location = New System.Drawing.Point(8, 137)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(121, 21)
        Me.Label10.TabIndex = 6
        Me.Label10.Text = "Crosshair"
        '
        'btnColor01
        '
        Me.btnColor01.Location = New System.Drawing.Point(141, 50)
        Me.btnColor01.Name = "btnColor01"
        Me.btnColor01.Size = New System.Drawing.Size(80, 23)
        Me.btnColor01.TabIndex = 5
        Me.btnColor01.UseVisualStyleBackColor = True
        '
        'Label11
        '
        Me.Label11.Location = New System.Drawing.Point(8, 50)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(121, 21)
        Me.Label11.TabIndex = 4
        Me.Label11.Text = "Zero Lines"
        '
        'btnColor02
        '
        Me.btnColor02.Location = New System.Drawing.Point(141, 79)
        Me.btnColor02.Name = "btnColor02"
        Me.btnColor02.Size = New System.Drawing.Size(80, 23)
        Me.btnColor02.TabIndex = 3
        Me.btnColor02.UseVisualStyleBackColor = True
        '
        'Label9
        '
        Me.Label9.Location = New System.Drawing.Point(8, 79)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(121, 21)
        Me.Label9.TabIndex = 2
        Me.Label9.Text = "Grid Points"
        '
        'btnColor00
        '
        Me.btnColor00.Location = New System.Drawing.Point(141, 21)
        Me.btnColor00.Name = "btnColor00"
        Me.btnColor00.Size = New System.Drawing.Size(80, 23)
        Me.btnColor00.TabIndex = 1
        Me.btnColor00.UseVisualStyleBackColor = True
        '
        'Label8
        '
        Me.Label8.Location = New System.Drawing.Point(8, 21)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(121, 21)
        Me.Label8.TabIndex = 0
        Me.Label8.Text = "Background"
        '
        'btnOk
        '
        Me.btnOk.Location = New System.Drawing.Point(346, 426)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.Size = New System.Drawing.Size(135, 39)
        Me.btnOk.TabIndex = 1
        Me.btnOk.Text = "Ok"
        Me.btnOk.UseVisualStyleBackColor = True
        '
        'FrmPreferences
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(493, 477)
        Me.Controls.Add(Me.btnOk)
        Me.Controls.Add(Me.SSTab1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximumSize = New System.Drawing.Size(509, 516)
        Me.MinimumSize = New System.Drawing.Size(509, 516)
        Me.Name = "FrmPreferences"
        Me.Text = "StickFont Preferences"
        Me.SSTab1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        CType(Me.sldPickDistance, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.sldPointMarkerSize, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage2.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents SSTab1 As TabControl
    Friend WithEvents TabPage1 As TabPage
    Friend WithEvents TabPage2 As TabPage
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents txtOrtho As TextBox
    Friend WithEvents Label3 As Label
    Friend WithEvents txtGridY As TextBox
    Friend WithEvents Label2 As Label
    Friend WithEvents txtGridX As TextBox
    Friend WithEvents Label1 As Label
    Friend WithEvents GroupBox3 As GroupBox
    Friend WithEvents btnColor07 As Button
    Friend WithEvents Label18 As Label
    Friend WithEvents btnColor06 As Button
    Friend WithEvents Label16 As Label
    Friend WithEvents btnColor03 As Button
    Friend WithEvents Label14 As Label
    Friend WithEvents btnColor04 As Button
    Friend WithEvents Label10 As Label
    Friend WithEvents btnColor01 As Button
    Friend WithEvents Label11 As Label
    Friend WithEvents btnColor02 As Button
    Friend WithEvents Label9 As Label
    Friend WithEvents btnColor00 As Button
    Friend WithEvents Label8 As Label
    Friend WithEvents btnOk As Button
    Friend WithEvents btnColor13 As Button
    Friend WithEvents Label6 As Label
    Friend WithEvents btnColor12 As Button
    Friend WithEvents Label5 As Label
    Friend WithEvents btnRestoreDefaultColors As Button
    Friend WithEvents btnColor14 As Button
    Friend WithEvents Label7 As Label
    Friend WithEvents lblPointMarkerSize As Label
    Friend WithEvents sldPointMarkerSize As TrackBar
    Friend WithEvents chkGraphicsSmoothing As CheckBox
    Friend WithEvents lblPickDistance As Label
    Friend WithEvents sldPickDistance As TrackBar
    Friend WithEvents chkMouseWheelReverse As CheckBox
    Friend WithEvents btnColor15 As Button
    Friend WithEvents Label22 As Label
    Friend WithEvents btnColor05 As Button
    Friend WithEvents Label12 As Label
End Class
