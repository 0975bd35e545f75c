<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmNLM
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmNLM))
        Me.picLogo = New System.Windows.Forms.PictureBox()
        Me.WinsockUDP = New AxMSWinsockLib.AxWinsock()
        Me.WinsockTCP = New AxMSWinsockLib.AxWinsock()
        Me.tmrServerPing = New System.Windows.Forms.Timer(Me.components)
        CType(Me.picLogo, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.WinsockUDP, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.WinsockTCP, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'picLogo
        '
        Me.picLogo.Image = CType(resources.GetObject("picLogo.Image"), System.Drawing.Image)
        Me.picLogo.Location = New System.Drawing.Point(0, 0)
        Me.picLogo.Name = "picLogo"
        Me.picLogo.Size = New System.Drawing.Size(500, 341)
        Me.picLogo.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.picLogo.TabIndex = 1
        Me.picLogo.TabStop = False
        '
        'WinsockUDP
        '
        Me.WinsockUDP.Enabled = True
        Me.WinsockUDP.Location = New System.Drawing.Point(402, 301)
        Me.WinsockUDP.Name = "WinsockUDP"
        Me.WinsockUDP.OcxState = CType(resources.GetObject("WinsockUDP.OcxState"), System.Windows.Forms.AxHost.State)
        Me.WinsockUDP.Size = New System.Drawing.Size(28, 28)
        Me.WinsockUDP.TabIndex = 4
        '
        'WinsockTCP
        '
        Me.WinsockTCP.Enabled = True
        Me.WinsockTCP.Location = New System.Drawing.Point(445, 301)
        Me.WinsockTCP.Name = "WinsockTCP"
        Me.WinsockTCP.OcxState = CType(resources.GetObject("WinsockTCP.OcxState"), System.Windows.Forms.AxHost.State)
        Me.WinsockTCP.Size = New System.Drawing.Size(28, 28)
        Me.WinsockTCP.TabIndex = 3
        '
        'tmrServerPing
        '
        Me.tmrServerPing.Interval = 10000
        '
        'frmNLM
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(500, 341)
        Me.Controls.Add(Me.WinsockUDP)
        Me.Controls.Add(Me.WinsockTCP)
        Me.Controls.Add(Me.picLogo)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "frmNLM"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "frmNLM"
        Me.TopMost = True
        CType(Me.picLogo, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.WinsockUDP, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.WinsockTCP, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents picLogo As System.Windows.Forms.PictureBox
    Friend WithEvents WinsockUDP As AxMSWinsockLib.AxWinsock
    Friend WithEvents WinsockTCP As AxMSWinsockLib.AxWinsock
    Friend WithEvents tmrServerPing As System.Windows.Forms.Timer
End Class
