<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmSendPartCust
#Region "Windows Form Designer generated code "
	Public Sub New()
		MyBase.New()
		InitializeComponent()
	End Sub

	Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		If Disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(Disposing)
	End Sub

	Private components As System.ComponentModel.IContainer

	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmSendPartCust))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.Picture1 = New System.Windows.Forms.PictureBox()
        Me.CmdHelp = New System.Windows.Forms.Button()
        Me.CmdClose = New System.Windows.Forms.Button()
        Me.cmdSending = New System.Windows.Forms.Button()
        Me.picSendingExport = New System.Windows.Forms.PictureBox()
        Me.lstCashDesk = New System.Windows.Forms.ListBox()
        Me.lblDestination = New System.Windows.Forms.Label()
        CType(Me.Picture1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picSendingExport, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Picture1
        '
        Me.Picture1.BackColor = System.Drawing.SystemColors.Control
        Me.Picture1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Picture1.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Picture1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Picture1.Image = CType(resources.GetObject("Picture1.Image"), System.Drawing.Image)
        Me.Picture1.Location = New System.Drawing.Point(53, 60)
        Me.Picture1.Name = "Picture1"
        Me.Picture1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Picture1.Size = New System.Drawing.Size(32, 32)
        Me.Picture1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.Picture1.TabIndex = 5
        Me.Picture1.TabStop = False
        '
        'CmdHelp
        '
        Me.CmdHelp.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CmdHelp.BackColor = System.Drawing.SystemColors.Control
        Me.CmdHelp.Cursor = System.Windows.Forms.Cursors.Default
        Me.CmdHelp.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CmdHelp.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CmdHelp.Location = New System.Drawing.Point(490, 229)
        Me.CmdHelp.Name = "CmdHelp"
        Me.CmdHelp.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CmdHelp.Size = New System.Drawing.Size(80, 27)
        Me.CmdHelp.TabIndex = 4
        Me.CmdHelp.Text = "Aide"
        Me.CmdHelp.UseVisualStyleBackColor = True
        '
        'CmdClose
        '
        Me.CmdClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CmdClose.BackColor = System.Drawing.SystemColors.Control
        Me.CmdClose.Cursor = System.Windows.Forms.Cursors.Default
        Me.CmdClose.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CmdClose.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CmdClose.Location = New System.Drawing.Point(404, 229)
        Me.CmdClose.Name = "CmdClose"
        Me.CmdClose.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CmdClose.Size = New System.Drawing.Size(80, 27)
        Me.CmdClose.TabIndex = 3
        Me.CmdClose.Text = "Fermer"
        Me.CmdClose.UseVisualStyleBackColor = True
        '
        'cmdSending
        '
        Me.cmdSending.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdSending.BackColor = System.Drawing.SystemColors.Control
        Me.cmdSending.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdSending.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdSending.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdSending.Location = New System.Drawing.Point(318, 229)
        Me.cmdSending.Name = "cmdSending"
        Me.cmdSending.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdSending.Size = New System.Drawing.Size(80, 27)
        Me.cmdSending.TabIndex = 2
        Me.cmdSending.Text = "Envoyer"
        Me.cmdSending.UseVisualStyleBackColor = True
        '
        'picSendingExport
        '
        Me.picSendingExport.BackColor = System.Drawing.SystemColors.Control
        Me.picSendingExport.Cursor = System.Windows.Forms.Cursors.Default
        Me.picSendingExport.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.picSendingExport.ForeColor = System.Drawing.SystemColors.WindowText
        Me.picSendingExport.Image = CType(resources.GetObject("picSendingExport.Image"), System.Drawing.Image)
        Me.picSendingExport.Location = New System.Drawing.Point(15, 60)
        Me.picSendingExport.Name = "picSendingExport"
        Me.picSendingExport.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.picSendingExport.Size = New System.Drawing.Size(32, 32)
        Me.picSendingExport.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.picSendingExport.TabIndex = 1
        Me.picSendingExport.TabStop = False
        '
        'lstCashDesk
        '
        Me.lstCashDesk.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lstCashDesk.BackColor = System.Drawing.SystemColors.Window
        Me.lstCashDesk.Cursor = System.Windows.Forms.Cursors.Default
        Me.lstCashDesk.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstCashDesk.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lstCashDesk.ItemHeight = 16
        Me.lstCashDesk.Location = New System.Drawing.Point(117, 12)
        Me.lstCashDesk.Name = "lstCashDesk"
        Me.lstCashDesk.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lstCashDesk.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.lstCashDesk.Size = New System.Drawing.Size(453, 196)
        Me.lstCashDesk.TabIndex = 0
        '
        'lblDestination
        '
        Me.lblDestination.BackColor = System.Drawing.SystemColors.Control
        Me.lblDestination.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblDestination.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDestination.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblDestination.Location = New System.Drawing.Point(13, 12)
        Me.lblDestination.Name = "lblDestination"
        Me.lblDestination.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblDestination.Size = New System.Drawing.Size(89, 25)
        Me.lblDestination.TabIndex = 6
        Me.lblDestination.Text = "Label1"
        '
        'FrmSendPartCust
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 16)
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(586, 271)
        Me.Controls.Add(Me.Picture1)
        Me.Controls.Add(Me.CmdHelp)
        Me.Controls.Add(Me.CmdClose)
        Me.Controls.Add(Me.cmdSending)
        Me.Controls.Add(Me.picSendingExport)
        Me.Controls.Add(Me.lstCashDesk)
        Me.Controls.Add(Me.lblDestination)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(4, 23)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(594, 305)
        Me.Name = "FrmSendPartCust"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Form1"
        CType(Me.Picture1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picSendingExport, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Public ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents Picture1 As System.Windows.Forms.PictureBox
    Public WithEvents CmdHelp As System.Windows.Forms.Button
    Public WithEvents CmdClose As System.Windows.Forms.Button
	Public WithEvents cmdSending As System.Windows.Forms.Button
	Public WithEvents picSendingExport As System.Windows.Forms.PictureBox
	Public WithEvents lstCashDesk As System.Windows.Forms.ListBox
	Public WithEvents lblDestination As System.Windows.Forms.Label
#End Region 
End Class
