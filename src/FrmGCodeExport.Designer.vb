<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmGCodeExport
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmGCodeExport))
        Me.ssTab1 = New System.Windows.Forms.TabControl()
        Me.tabOutput = New System.Windows.Forms.TabPage()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.txtNCFileExtension = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.GroupBox5 = New System.Windows.Forms.GroupBox()
        Me.ChkAddSpaces = New System.Windows.Forms.CheckBox()
        Me.txtBlockNumMaxDigits = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.txtBlockNumIncrement = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.txtStartBlockNum = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.ChkNumberComments = New System.Windows.Forms.CheckBox()
        Me.OptNum2 = New System.Windows.Forms.RadioButton()
        Me.OptNum1 = New System.Windows.Forms.RadioButton()
        Me.OptNum0 = New System.Windows.Forms.RadioButton()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.OptRCenter = New System.Windows.Forms.RadioButton()
        Me.OptIncrementalIJ = New System.Windows.Forms.RadioButton()
        Me.OptAbsoluteIJ = New System.Windows.Forms.RadioButton()
        Me.CmbDecimals = New System.Windows.Forms.ComboBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.OptIncremental = New System.Windows.Forms.RadioButton()
        Me.OptAbsolute = New System.Windows.Forms.RadioButton()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.tp2Axis = New System.Windows.Forms.TabPage()
        Me.GroupBox6 = New System.Windows.Forms.GroupBox()
        Me.txtEndCode = New System.Windows.Forms.TextBox()
        Me.lblEndCode = New System.Windows.Forms.Label()
        Me.txtStartCode = New System.Windows.Forms.TextBox()
        Me.lblStartCode = New System.Windows.Forms.Label()
        Me.GroupBox8 = New System.Windows.Forms.GroupBox()
        Me.optTwoAxis = New System.Windows.Forms.RadioButton()
        Me.optThreeAxis = New System.Windows.Forms.RadioButton()
        Me.tpHeader = New System.Windows.Forms.TabPage()
        Me.RtHeader = New System.Windows.Forms.RichTextBox()
        Me.tpFooter = New System.Windows.Forms.TabPage()
        Me.RtFooter = New System.Windows.Forms.RichTextBox()
        Me.BtnCancel = New System.Windows.Forms.Button()
        Me.BtnOk = New System.Windows.Forms.Button()
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.FileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuFileImport = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuFileExport = New System.Windows.Forms.ToolStripMenuItem()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.ssTab1.SuspendLayout()
        Me.tabOutput.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.tp2Axis.SuspendLayout()
        Me.GroupBox6.SuspendLayout()
        Me.GroupBox8.SuspendLayout()
        Me.tpHeader.SuspendLayout()
        Me.tpFooter.SuspendLayout()
        Me.MenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'ssTab1
        '
        Me.ssTab1.Controls.Add(Me.tabOutput)
        Me.ssTab1.Controls.Add(Me.tp2Axis)
        Me.ssTab1.Controls.Add(Me.tpHeader)
        Me.ssTab1.Controls.Add(Me.tpFooter)
        Me.ssTab1.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ssTab1.ItemSize = New System.Drawing.Size(120, 30)
        Me.ssTab1.Location = New System.Drawing.Point(5, 27)
        Me.ssTab1.Name = "ssTab1"
        Me.ssTab1.SelectedIndex = 0
        Me.ssTab1.Size = New System.Drawing.Size(610, 475)
        Me.ssTab1.SizeMode = System.Windows.Forms.TabSizeMode.Fixed
        Me.ssTab1.TabIndex = 0
        '
        'tabOutput
        '
        Me.tabOutput.BackColor = System.Drawing.SystemColors.Control
        Me.tabOutput.Controls.Add(Me.GroupBox1)
        Me.tabOutput.Location = New System.Drawing.Point(4, 34)
        Me.tabOutput.Name = "tabOutput"
        Me.tabOutput.Padding = New System.Windows.Forms.Padding(3)
        Me.tabOutput.Size = New System.Drawing.Size(602, 437)
        Me.tabOutput.TabIndex = 0
        Me.tabOutput.Text = "Code Settings"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.txtNCFileExtension)
        Me.GroupBox1.Controls.Add(Me.Label5)
        Me.GroupBox1.Controls.Add(Me.GroupBox5)
        Me.GroupBox1.Controls.Add(Me.GroupBox3)
        Me.GroupBox1.Controls.Add(Me.CmbDecimals)
        Me.GroupBox1.Controls.Add(Me.GroupBox2)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Location = New System.Drawing.Point(6, 6)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(586, 420)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        '
        'txtNCFileExtension
        '
        Me.txtNCFileExtension.Location = New System.Drawing.Point(210, 65)
        Me.txtNCFileExtension.MaxLength = 5
        Me.txtNCFileExtension.Name = "txtNCFileExtension"
        Me.txtNCFileExtension.Size = New System.Drawing.Size(56, 22)
        Me.txtNCFileExtension.TabIndex = 12
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(6, 65)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(146, 13)
        Me.Label5.TabIndex = 11
        Me.Label5.Text = "File extension for G-Code file"
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.ChkAddSpaces)
        Me.GroupBox5.Controls.Add(Me.txtBlockNumMaxDigits)
        Me.GroupBox5.Controls.Add(Me.Label4)
        Me.GroupBox5.Controls.Add(Me.txtBlockNumIncrement)
        Me.GroupBox5.Controls.Add(Me.Label3)
        Me.GroupBox5.Controls.Add(Me.txtStartBlockNum)
        Me.GroupBox5.Controls.Add(Me.Label2)
        Me.GroupBox5.Controls.Add(Me.ChkNumberComments)
        Me.GroupBox5.Controls.Add(Me.OptNum2)
        Me.GroupBox5.Controls.Add(Me.OptNum1)
        Me.GroupBox5.Controls.Add(Me.OptNum0)
        Me.GroupBox5.Location = New System.Drawing.Point(293, 98)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(272, 240)
        Me.GroupBox5.TabIndex = 5
        Me.GroupBox5.TabStop = False
        '
        'ChkAddSpaces
        '
        Me.ChkAddSpaces.AutoSize = True
        Me.ChkAddSpaces.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ChkAddSpaces.Location = New System.Drawing.Point(15, 107)
        Me.ChkAddSpaces.Name = "ChkAddSpaces"
        Me.ChkAddSpaces.Size = New System.Drawing.Size(215, 17)
        Me.ChkAddSpaces.TabIndex = 11
        Me.ChkAddSpaces.Text = "Insert spaces between block addresses"
        Me.ChkAddSpaces.UseVisualStyleBackColor = True
        '
        'txtBlockNumMaxDigits
        '
        Me.txtBlockNumMaxDigits.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtBlockNumMaxDigits.Location = New System.Drawing.Point(169, 195)
        Me.txtBlockNumMaxDigits.Name = "txtBlockNumMaxDigits"
        Me.txtBlockNumMaxDigits.Size = New System.Drawing.Size(84, 21)
        Me.txtBlockNumMaxDigits.TabIndex = 9
        Me.txtBlockNumMaxDigits.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(13, 198)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(123, 13)
        Me.Label4.TabIndex = 8
        Me.Label4.Text = "Block Number Max Digits"
        '
        'txtBlockNumIncrement
        '
        Me.txtBlockNumIncrement.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtBlockNumIncrement.Location = New System.Drawing.Point(169, 168)
        Me.txtBlockNumIncrement.Name = "txtBlockNumIncrement"
        Me.txtBlockNumIncrement.Size = New System.Drawing.Size(84, 21)
        Me.txtBlockNumIncrement.TabIndex = 7
        Me.txtBlockNumIncrement.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(13, 171)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(123, 13)
        Me.Label3.TabIndex = 6
        Me.Label3.Text = "Block Number Increment"
        '
        'txtStartBlockNum
        '
        Me.txtStartBlockNum.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtStartBlockNum.Location = New System.Drawing.Point(169, 141)
        Me.txtStartBlockNum.Name = "txtStartBlockNum"
        Me.txtStartBlockNum.Size = New System.Drawing.Size(84, 21)
        Me.txtStartBlockNum.TabIndex = 5
        Me.txtStartBlockNum.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(13, 144)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(98, 13)
        Me.Label2.TabIndex = 4
        Me.Label2.Text = "Start Block Number"
        '
        'ChkNumberComments
        '
        Me.ChkNumberComments.AutoSize = True
        Me.ChkNumberComments.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ChkNumberComments.Location = New System.Drawing.Point(15, 84)
        Me.ChkNumberComments.Name = "ChkNumberComments"
        Me.ChkNumberComments.Size = New System.Drawing.Size(141, 17)
        Me.ChkNumberComments.TabIndex = 3
        Me.ChkNumberComments.Text = "Number comment blocks"
        Me.ChkNumberComments.UseVisualStyleBackColor = True
        '
        'OptNum2
        '
        Me.OptNum2.AutoSize = True
        Me.OptNum2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.OptNum2.Location = New System.Drawing.Point(15, 62)
        Me.OptNum2.Name = "OptNum2"
        Me.OptNum2.Size = New System.Drawing.Size(176, 17)
        Me.OptNum2.TabIndex = 2
        Me.OptNum2.TabStop = True
        Me.OptNum2.Text = "Number tool change blocks only"
        Me.OptNum2.UseVisualStyleBackColor = True
        '
        'OptNum1
        '
        Me.OptNum1.AutoSize = True
        Me.OptNum1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.OptNum1.Location = New System.Drawing.Point(15, 40)
        Me.OptNum1.Name = "OptNum1"
        Me.OptNum1.Size = New System.Drawing.Size(107, 17)
        Me.OptNum1.TabIndex = 1
        Me.OptNum1.TabStop = True
        Me.OptNum1.Text = "Number all blocks"
        Me.OptNum1.UseVisualStyleBackColor = True
        '
        'OptNum0
        '
        Me.OptNum0.AutoSize = True
        Me.OptNum0.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.OptNum0.Location = New System.Drawing.Point(15, 18)
        Me.OptNum0.Name = "OptNum0"
        Me.OptNum0.Size = New System.Drawing.Size(109, 17)
        Me.OptNum0.TabIndex = 0
        Me.OptNum0.TabStop = True
        Me.OptNum0.Text = "No block numbers"
        Me.OptNum0.UseVisualStyleBackColor = True
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.OptRCenter)
        Me.GroupBox3.Controls.Add(Me.OptIncrementalIJ)
        Me.GroupBox3.Controls.Add(Me.OptAbsoluteIJ)
        Me.GroupBox3.Location = New System.Drawing.Point(9, 173)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(258, 85)
        Me.GroupBox3.TabIndex = 3
        Me.GroupBox3.TabStop = False
        '
        'OptRCenter
        '
        Me.OptRCenter.AutoSize = True
        Me.OptRCenter.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.OptRCenter.Location = New System.Drawing.Point(6, 62)
        Me.OptRCenter.Name = "OptRCenter"
        Me.OptRCenter.Size = New System.Drawing.Size(136, 17)
        Me.OptRCenter.TabIndex = 2
        Me.OptRCenter.TabStop = True
        Me.OptRCenter.Text = "Output R instead of I/J"
        Me.OptRCenter.UseVisualStyleBackColor = True
        '
        'OptIncrementalIJ
        '
        Me.OptIncrementalIJ.AutoSize = True
        Me.OptIncrementalIJ.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.OptIncrementalIJ.Location = New System.Drawing.Point(6, 40)
        Me.OptIncrementalIJ.Name = "OptIncrementalIJ"
        Me.OptIncrementalIJ.Size = New System.Drawing.Size(185, 17)
        Me.OptIncrementalIJ.TabIndex = 1
        Me.OptIncrementalIJ.TabStop = True
        Me.OptIncrementalIJ.Text = "Incremental I/J arc center output"
        Me.OptIncrementalIJ.UseVisualStyleBackColor = True
        '
        'OptAbsoluteIJ
        '
        Me.OptAbsoluteIJ.AutoSize = True
        Me.OptAbsoluteIJ.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.OptAbsoluteIJ.Location = New System.Drawing.Point(6, 18)
        Me.OptAbsoluteIJ.Name = "OptAbsoluteIJ"
        Me.OptAbsoluteIJ.Size = New System.Drawing.Size(170, 17)
        Me.OptAbsoluteIJ.TabIndex = 0
        Me.OptAbsoluteIJ.TabStop = True
        Me.OptAbsoluteIJ.Text = "Absolute I/J arc center output"
        Me.OptAbsoluteIJ.UseVisualStyleBackColor = True
        '
        'CmbDecimals
        '
        Me.CmbDecimals.FormattingEnabled = True
        Me.CmbDecimals.Items.AddRange(New Object() {"1", "2", "3", "4", "5"})
        Me.CmbDecimals.Location = New System.Drawing.Point(204, 31)
        Me.CmbDecimals.Name = "CmbDecimals"
        Me.CmbDecimals.Size = New System.Drawing.Size(63, 22)
        Me.CmbDecimals.TabIndex = 2
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.OptIncremental)
        Me.GroupBox2.Controls.Add(Me.OptAbsolute)
        Me.GroupBox2.Location = New System.Drawing.Point(9, 98)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(258, 65)
        Me.GroupBox2.TabIndex = 1
        Me.GroupBox2.TabStop = False
        '
        'OptIncremental
        '
        Me.OptIncremental.AutoSize = True
        Me.OptIncremental.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.OptIncremental.Location = New System.Drawing.Point(6, 40)
        Me.OptIncremental.Name = "OptIncremental"
        Me.OptIncremental.Size = New System.Drawing.Size(201, 17)
        Me.OptIncremental.TabIndex = 1
        Me.OptIncremental.TabStop = True
        Me.OptIncremental.Text = "Incremental coordinate output (G91)"
        Me.OptIncremental.UseVisualStyleBackColor = True
        '
        'OptAbsolute
        '
        Me.OptAbsolute.AutoSize = True
        Me.OptAbsolute.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.OptAbsolute.Location = New System.Drawing.Point(6, 18)
        Me.OptAbsolute.Name = "OptAbsolute"
        Me.OptAbsolute.Size = New System.Drawing.Size(186, 17)
        Me.OptAbsolute.TabIndex = 0
        Me.OptAbsolute.TabStop = True
        Me.OptAbsolute.Text = "Absolute coordinate output (G90)"
        Me.OptAbsolute.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(6, 31)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(167, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Decimal places for G-Code output"
        '
        'tp2Axis
        '
        Me.tp2Axis.BackColor = System.Drawing.SystemColors.Control
        Me.tp2Axis.Controls.Add(Me.GroupBox6)
        Me.tp2Axis.Location = New System.Drawing.Point(4, 34)
        Me.tp2Axis.Name = "tp2Axis"
        Me.tp2Axis.Size = New System.Drawing.Size(602, 437)
        Me.tp2Axis.TabIndex = 4
        Me.tp2Axis.Text = "2 Axis"
        '
        'GroupBox6
        '
        Me.GroupBox6.Controls.Add(Me.txtEndCode)
        Me.GroupBox6.Controls.Add(Me.lblEndCode)
        Me.GroupBox6.Controls.Add(Me.txtStartCode)
        Me.GroupBox6.Controls.Add(Me.lblStartCode)
        Me.GroupBox6.Controls.Add(Me.GroupBox8)
        Me.GroupBox6.Location = New System.Drawing.Point(6, 6)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.Size = New System.Drawing.Size(586, 420)
        Me.GroupBox6.TabIndex = 1
        Me.GroupBox6.TabStop = False
        '
        'txtEndCode
        '
        Me.txtEndCode.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtEndCode.Location = New System.Drawing.Point(287, 242)
        Me.txtEndCode.Multiline = True
        Me.txtEndCode.Name = "txtEndCode"
        Me.txtEndCode.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txtEndCode.Size = New System.Drawing.Size(293, 160)
        Me.txtEndCode.TabIndex = 9
        '
        'lblEndCode
        '
        Me.lblEndCode.AutoSize = True
        Me.lblEndCode.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblEndCode.Location = New System.Drawing.Point(293, 223)
        Me.lblEndCode.Name = "lblEndCode"
        Me.lblEndCode.Size = New System.Drawing.Size(89, 13)
        Me.lblEndCode.TabIndex = 8
        Me.lblEndCode.Text = "Cutting end code"
        '
        'txtStartCode
        '
        Me.txtStartCode.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtStartCode.Location = New System.Drawing.Point(287, 46)
        Me.txtStartCode.Multiline = True
        Me.txtStartCode.Name = "txtStartCode"
        Me.txtStartCode.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txtStartCode.Size = New System.Drawing.Size(293, 160)
        Me.txtStartCode.TabIndex = 7
        '
        'lblStartCode
        '
        Me.lblStartCode.AutoSize = True
        Me.lblStartCode.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblStartCode.Location = New System.Drawing.Point(293, 27)
        Me.lblStartCode.Name = "lblStartCode"
        Me.lblStartCode.Size = New System.Drawing.Size(94, 13)
        Me.lblStartCode.TabIndex = 6
        Me.lblStartCode.Text = "Cutting start code"
        '
        'GroupBox8
        '
        Me.GroupBox8.Controls.Add(Me.optTwoAxis)
        Me.GroupBox8.Controls.Add(Me.optThreeAxis)
        Me.GroupBox8.Location = New System.Drawing.Point(9, 46)
        Me.GroupBox8.Name = "GroupBox8"
        Me.GroupBox8.Size = New System.Drawing.Size(258, 65)
        Me.GroupBox8.TabIndex = 4
        Me.GroupBox8.TabStop = False
        '
        'optTwoAxis
        '
        Me.optTwoAxis.AutoSize = True
        Me.optTwoAxis.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optTwoAxis.Location = New System.Drawing.Point(6, 40)
        Me.optTwoAxis.Name = "optTwoAxis"
        Me.optTwoAxis.Size = New System.Drawing.Size(141, 17)
        Me.optTwoAxis.TabIndex = 1
        Me.optTwoAxis.TabStop = True
        Me.optTwoAxis.Text = "Two axis G-Code output"
        Me.optTwoAxis.UseVisualStyleBackColor = True
        '
        'optThreeAxis
        '
        Me.optThreeAxis.AutoSize = True
        Me.optThreeAxis.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optThreeAxis.Location = New System.Drawing.Point(6, 18)
        Me.optThreeAxis.Name = "optThreeAxis"
        Me.optThreeAxis.Size = New System.Drawing.Size(149, 17)
        Me.optThreeAxis.TabIndex = 0
        Me.optThreeAxis.TabStop = True
        Me.optThreeAxis.Text = "Three axis G-Code output"
        Me.optThreeAxis.UseVisualStyleBackColor = True
        '
        'tpHeader
        '
        Me.tpHeader.BackColor = System.Drawing.SystemColors.Control
        Me.tpHeader.Controls.Add(Me.RtHeader)
        Me.tpHeader.Location = New System.Drawing.Point(4, 34)
        Me.tpHeader.Name = "tpHeader"
        Me.tpHeader.Padding = New System.Windows.Forms.Padding(3)
        Me.tpHeader.Size = New System.Drawing.Size(602, 437)
        Me.tpHeader.TabIndex = 1
        Me.tpHeader.Text = "G-Code Header"
        '
        'RtHeader
        '
        Me.RtHeader.Dock = System.Windows.Forms.DockStyle.Fill
        Me.RtHeader.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RtHeader.HideSelection = False
        Me.RtHeader.Location = New System.Drawing.Point(3, 3)
        Me.RtHeader.Name = "RtHeader"
        Me.RtHeader.ScrollBars = System.Windows.Forms.RichTextBoxScrollBars.ForcedBoth
        Me.RtHeader.Size = New System.Drawing.Size(596, 431)
        Me.RtHeader.TabIndex = 0
        Me.RtHeader.Text = ""
        Me.RtHeader.WordWrap = False
        '
        'tpFooter
        '
        Me.tpFooter.BackColor = System.Drawing.SystemColors.Control
        Me.tpFooter.Controls.Add(Me.RtFooter)
        Me.tpFooter.Location = New System.Drawing.Point(4, 34)
        Me.tpFooter.Name = "tpFooter"
        Me.tpFooter.Padding = New System.Windows.Forms.Padding(3)
        Me.tpFooter.Size = New System.Drawing.Size(602, 437)
        Me.tpFooter.TabIndex = 2
        Me.tpFooter.Text = "G-Code Footer"
        '
        'RtFooter
        '
        Me.RtFooter.Dock = System.Windows.Forms.DockStyle.Fill
        Me.RtFooter.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RtFooter.HideSelection = False
        Me.RtFooter.Location = New System.Drawing.Point(3, 3)
        Me.RtFooter.Name = "RtFooter"
        Me.RtFooter.ScrollBars = System.Windows.Forms.RichTextBoxScrollBars.ForcedBoth
        Me.RtFooter.Size = New System.Drawing.Size(596, 431)
        Me.RtFooter.TabIndex = 1
        Me.RtFooter.Text = ""
        Me.RtFooter.WordWrap = False
        '
        'BtnCancel
        '
        Me.BtnCancel.Location = New System.Drawing.Point(381, 508)
        Me.BtnCancel.Name = "BtnCancel"
        Me.BtnCancel.Size = New System.Drawing.Size(103, 37)
        Me.BtnCancel.TabIndex = 1
        Me.BtnCancel.Text = "Cancel"
        Me.BtnCancel.UseVisualStyleBackColor = True
        '
        'BtnOk
        '
        Me.BtnOk.Location = New System.Drawing.Point(507, 508)
        Me.BtnOk.Name = "BtnOk"
        Me.BtnOk.Size = New System.Drawing.Size(103, 37)
        Me.BtnOk.TabIndex = 2
        Me.BtnOk.Text = "Ok"
        Me.BtnOk.UseVisualStyleBackColor = True
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FileToolStripMenuItem})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(620, 24)
        Me.MenuStrip1.TabIndex = 3
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'FileToolStripMenuItem
        '
        Me.FileToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuFileImport, Me.mnuFileExport})
        Me.FileToolStripMenuItem.Name = "FileToolStripMenuItem"
        Me.FileToolStripMenuItem.Size = New System.Drawing.Size(37, 20)
        Me.FileToolStripMenuItem.Text = "File"
        '
        'mnuFileImport
        '
        Me.mnuFileImport.Name = "mnuFileImport"
        Me.mnuFileImport.Size = New System.Drawing.Size(180, 22)
        Me.mnuFileImport.Text = "Import Settings"
        '
        'mnuFileExport
        '
        Me.mnuFileExport.Name = "mnuFileExport"
        Me.mnuFileExport.Size = New System.Drawing.Size(180, 22)
        Me.mnuFileExport.Text = "Export Settings"
        '
        'FrmGCodeExport
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(620, 552)
        Me.Controls.Add(Me.BtnOk)
        Me.Controls.Add(Me.BtnCancel)
        Me.Controls.Add(Me.ssTab1)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MainMenuStrip = Me.MenuStrip1
        Me.MaximumSize = New System.Drawing.Size(636, 591)
        Me.MinimumSize = New System.Drawing.Size(636, 591)
        Me.Name = "FrmGCodeExport"
        Me.Text = "StickFont G-Code Export Settings"
        Me.ssTab1.ResumeLayout(False)
        Me.tabOutput.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox5.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.tp2Axis.ResumeLayout(False)
        Me.GroupBox6.ResumeLayout(False)
        Me.GroupBox6.PerformLayout()
        Me.GroupBox8.ResumeLayout(False)
        Me.GroupBox8.PerformLayout()
        Me.tpHeader.ResumeLayout(False)
        Me.tpFooter.ResumeLayout(False)
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ssTab1 As System.Windows.Forms.TabControl
    Friend WithEvents tabOutput As System.Windows.Forms.TabPage
    Friend WithEvents tpHeader As System.Windows.Forms.TabPage
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Friend WithEvents ChkNumberComments As System.Windows.Forms.CheckBox
    Friend WithEvents OptNum2 As System.Windows.Forms.RadioButton
    Friend WithEvents OptNum1 As System.Windows.Forms.RadioButton
    Friend WithEvents OptNum0 As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents OptRCenter As System.Windows.Forms.RadioButton
    Friend WithEvents OptIncrementalIJ As System.Windows.Forms.RadioButton
    Friend WithEvents OptAbsoluteIJ As System.Windows.Forms.RadioButton
    Friend WithEvents CmbDecimals As System.Windows.Forms.ComboBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents OptIncremental As System.Windows.Forms.RadioButton
    Friend WithEvents OptAbsolute As System.Windows.Forms.RadioButton
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents RtHeader As System.Windows.Forms.RichTextBox
    Friend WithEvents tpFooter As System.Windows.Forms.TabPage
    Friend WithEvents RtFooter As System.Windows.Forms.RichTextBox
    Friend WithEvents BtnCancel As System.Windows.Forms.Button
    Friend WithEvents BtnOk As System.Windows.Forms.Button
    Friend WithEvents tp2Axis As System.Windows.Forms.TabPage
    Friend WithEvents GroupBox6 As System.Windows.Forms.GroupBox
    Friend WithEvents txtEndCode As System.Windows.Forms.TextBox
    Friend WithEvents lblEndCode As System.Windows.Forms.Label
    Friend WithEvents txtStartCode As System.Windows.Forms.TextBox
    Friend WithEvents lblStartCode As System.Windows.Forms.Label
    Friend WithEvents GroupBox8 As System.Windows.Forms.GroupBox
    Friend WithEvents optTwoAxis As System.Windows.Forms.RadioButton
    Friend WithEvents optThreeAxis As System.Windows.Forms.RadioButton
    Friend WithEvents txtBlockNumMaxDigits As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents txtBlockNumIncrement As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtStartBlockNum As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtNCFileExtension As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents ChkAddSpaces As System.Windows.Forms.CheckBox
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents FileToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFileImport As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFileExport As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
End Class
