<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSendingMulti
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponent()
	End Sub
	'Form overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		If Disposing then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(Disposing)
	End Sub
	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
	Public ToolTip1 As System.Windows.Forms.ToolTip
	Public WithEvents cmdPlanning As System.Windows.Forms.Button
	Public WithEvents chkSelectModem As System.Windows.Forms.CheckBox
	Public WithEvents chkSelectNetwork As System.Windows.Forms.CheckBox
	Public WithEvents lstCashDesk As System.Windows.Forms.ListBox
	Public WithEvents picGD As System.Windows.Forms.PictureBox
	Public WithEvents cmdHelp As System.Windows.Forms.Button
	Public WithEvents cmdSending As System.Windows.Forms.Button
	Public WithEvents cmdClose As System.Windows.Forms.Button
	Public WithEvents chkSelectMail As System.Windows.Forms.CheckBox
	Public WithEvents lblDestination As System.Windows.Forms.Label
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
Me.components = New System.ComponentModel.Container()
Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSendingMulti))
Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
Me.cmdPlanning = New System.Windows.Forms.Button
Me.chkSelectModem = New System.Windows.Forms.CheckBox
Me.chkSelectNetwork = New System.Windows.Forms.CheckBox
Me.lstCashDesk = New System.Windows.Forms.ListBox
Me.picGD = New System.Windows.Forms.PictureBox
Me.cmdHelp = New System.Windows.Forms.Button
Me.cmdSending = New System.Windows.Forms.Button
Me.cmdClose = New System.Windows.Forms.Button
Me.lblDestination = New System.Windows.Forms.Label
Me.chkSelectMail = New System.Windows.Forms.CheckBox
CType(Me.picGD, System.ComponentModel.ISupportInitialize).BeginInit()
Me.SuspendLayout()
Me.AcceptButton = Me.cmdSending
Me.AutoScaleBaseSize = New System.Drawing.Size(6, 16)
Me.BackColor = System.Drawing.SystemColors.Control
Me.CancelButton = Me.cmdClose
Me.ClientSize = New System.Drawing.Size(560, 358)
Me.Controls.Add(Me.chkSelectMail)
Me.Controls.Add(Me.cmdPlanning)
Me.Controls.Add(Me.chkSelectModem)
Me.Controls.Add(Me.chkSelectNetwork)
Me.Controls.Add(Me.lstCashDesk)
Me.Controls.Add(Me.picGD)
Me.Controls.Add(Me.cmdHelp)
Me.Controls.Add(Me.cmdSending)
Me.Controls.Add(Me.cmdClose)
Me.Controls.Add(Me.lblDestination)
Me.Cursor = System.Windows.Forms.Cursors.Default
Me.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
Me.Location = New System.Drawing.Point(3, 22)
Me.MaximizeBox = False
Me.MinimizeBox = False
Me.MinimumSize = New System.Drawing.Size(568, 392)
Me.Name = "frmSendingMulti"
Me.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.ShowInTaskbar = False
Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
Me.Text = "frmSendingMulti"
Me.cmdPlanning.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
Me.cmdPlanning.BackColor = System.Drawing.SystemColors.Control
Me.cmdPlanning.Cursor = System.Windows.Forms.Cursors.Default
Me.cmdPlanning.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.cmdPlanning.ForeColor = System.Drawing.SystemColors.ControlText
Me.cmdPlanning.Location = New System.Drawing.Point(246, 315)
Me.cmdPlanning.Name = "cmdPlanning"
Me.cmdPlanning.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.cmdPlanning.Size = New System.Drawing.Size(130, 27)
Me.cmdPlanning.TabIndex = 7
Me.cmdPlanning.Text = "Planning"
Me.cmdPlanning.UseVisualStyleBackColor = True
Me.chkSelectModem.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
Me.chkSelectModem.BackColor = System.Drawing.SystemColors.Control
Me.chkSelectModem.Checked = True
Me.chkSelectModem.CheckState = System.Windows.Forms.CheckState.Checked
Me.chkSelectModem.Cursor = System.Windows.Forms.Cursors.Default
Me.chkSelectModem.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.chkSelectModem.ForeColor = System.Drawing.SystemColors.ControlText
Me.chkSelectModem.Location = New System.Drawing.Point(105, 243)
Me.chkSelectModem.Name = "chkSelectModem"
Me.chkSelectModem.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.chkSelectModem.Size = New System.Drawing.Size(329, 17)
Me.chkSelectModem.TabIndex = 4
Me.chkSelectModem.Text = "Modem"
Me.chkSelectModem.UseVisualStyleBackColor = False
Me.chkSelectNetwork.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
Me.chkSelectNetwork.BackColor = System.Drawing.SystemColors.Control
Me.chkSelectNetwork.Checked = True
Me.chkSelectNetwork.CheckState = System.Windows.Forms.CheckState.Checked
Me.chkSelectNetwork.Cursor = System.Windows.Forms.Cursors.Default
Me.chkSelectNetwork.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.chkSelectNetwork.ForeColor = System.Drawing.SystemColors.ControlText
Me.chkSelectNetwork.Location = New System.Drawing.Point(105, 216)
Me.chkSelectNetwork.Name = "chkSelectNetwork"
Me.chkSelectNetwork.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.chkSelectNetwork.Size = New System.Drawing.Size(329, 17)
Me.chkSelectNetwork.TabIndex = 3
Me.chkSelectNetwork.Text = "Réseau"
Me.chkSelectNetwork.UseVisualStyleBackColor = False
Me.lstCashDesk.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
Me.lstCashDesk.BackColor = System.Drawing.SystemColors.Window
Me.lstCashDesk.Cursor = System.Windows.Forms.Cursors.Default
Me.lstCashDesk.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.lstCashDesk.ForeColor = System.Drawing.SystemColors.WindowText
Me.lstCashDesk.ItemHeight = 16
Me.lstCashDesk.Location = New System.Drawing.Point(105, 9)
Me.lstCashDesk.Name = "lstCashDesk"
Me.lstCashDesk.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.lstCashDesk.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
Me.lstCashDesk.Size = New System.Drawing.Size(443, 196)
Me.lstCashDesk.TabIndex = 1
Me.picGD.Cursor = System.Windows.Forms.Cursors.Default
Me.picGD.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.picGD.ForeColor = System.Drawing.SystemColors.WindowText
Me.picGD.Image = CType(resources.GetObject("picGD.Image"), System.Drawing.Image)
Me.picGD.Location = New System.Drawing.Point(12, 27)
Me.picGD.Name = "picGD"
Me.picGD.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.picGD.Size = New System.Drawing.Size(32, 32)
Me.picGD.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
Me.picGD.TabIndex = 3
Me.picGD.TabStop = False
Me.cmdHelp.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
Me.cmdHelp.BackColor = System.Drawing.SystemColors.Control
Me.cmdHelp.Cursor = System.Windows.Forms.Cursors.Default
Me.cmdHelp.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.cmdHelp.ForeColor = System.Drawing.SystemColors.ControlText
Me.cmdHelp.Location = New System.Drawing.Point(468, 315)
Me.cmdHelp.Name = "cmdHelp"
Me.cmdHelp.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.cmdHelp.Size = New System.Drawing.Size(80, 27)
Me.cmdHelp.TabIndex = 2
Me.cmdHelp.Text = "A&ide"
Me.cmdHelp.UseVisualStyleBackColor = True
Me.cmdHelp.Visible = False
Me.cmdSending.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
Me.cmdSending.BackColor = System.Drawing.SystemColors.Control
Me.cmdSending.Cursor = System.Windows.Forms.Cursors.Default
Me.cmdSending.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.cmdSending.ForeColor = System.Drawing.SystemColors.ControlText
Me.cmdSending.Location = New System.Drawing.Point(160, 315)
Me.cmdSending.Name = "cmdSending"
Me.cmdSending.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.cmdSending.Size = New System.Drawing.Size(80, 27)
Me.cmdSending.TabIndex = 6
Me.cmdSending.Text = "&Envoi"
Me.cmdSending.UseVisualStyleBackColor = True
Me.cmdClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
Me.cmdClose.BackColor = System.Drawing.SystemColors.Control
Me.cmdClose.Cursor = System.Windows.Forms.Cursors.Default
Me.cmdClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
Me.cmdClose.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.cmdClose.ForeColor = System.Drawing.SystemColors.ControlText
Me.cmdClose.Location = New System.Drawing.Point(382, 315)
Me.cmdClose.Name = "cmdClose"
Me.cmdClose.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.cmdClose.Size = New System.Drawing.Size(80, 27)
Me.cmdClose.TabIndex = 8
Me.cmdClose.Text = "&Fermer"
Me.cmdClose.UseVisualStyleBackColor = True
Me.lblDestination.AutoSize = True
Me.lblDestination.BackColor = System.Drawing.SystemColors.Control
Me.lblDestination.Cursor = System.Windows.Forms.Cursors.Default
Me.lblDestination.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.lblDestination.ForeColor = System.Drawing.SystemColors.ControlText
Me.lblDestination.Location = New System.Drawing.Point(8, 8)
Me.lblDestination.Name = "lblDestination"
Me.lblDestination.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.lblDestination.Size = New System.Drawing.Size(80, 16)
Me.lblDestination.TabIndex = 0
Me.lblDestination.Text = "Destination :"
Me.chkSelectMail.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
Me.chkSelectMail.BackColor = System.Drawing.SystemColors.Control
Me.chkSelectMail.Checked = True
Me.chkSelectMail.CheckState = System.Windows.Forms.CheckState.Checked
Me.chkSelectMail.Cursor = System.Windows.Forms.Cursors.Default
Me.chkSelectMail.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.chkSelectMail.ForeColor = System.Drawing.SystemColors.ControlText
Me.chkSelectMail.Location = New System.Drawing.Point(105, 270)
Me.chkSelectMail.Name = "chkSelectMail"
Me.chkSelectMail.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.chkSelectMail.Size = New System.Drawing.Size(329, 17)
Me.chkSelectMail.TabIndex = 5
Me.chkSelectMail.Text = "Mail"
Me.chkSelectMail.UseVisualStyleBackColor = False
CType(Me.picGD, System.ComponentModel.ISupportInitialize).EndInit()
Me.ResumeLayout(False)
Me.PerformLayout

End Sub
#End Region 
End Class
