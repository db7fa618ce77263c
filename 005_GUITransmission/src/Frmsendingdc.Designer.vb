Partial Class frmSendingDC
#Region "Windows Form Designer generated code "
	Public Sub New()
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponent()
	End Sub
	'Form overrides dispose to clean up the component list.
	Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		If Disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(Disposing)
	End Sub
	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
	Public ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents lstCashDesk As System.Windows.Forms.ListBox
    Public WithEvents picSendingDC As System.Windows.Forms.PictureBox
    Public WithEvents picDevice As System.Windows.Forms.PictureBox
    Public WithEvents cmdClose As System.Windows.Forms.Button
    Public WithEvents cmdSending As System.Windows.Forms.Button
    Public WithEvents cmdHelp As System.Windows.Forms.Button
    Public WithEvents lblDestination As System.Windows.Forms.Label
#End Region
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSendingDC))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.lstCashDesk = New System.Windows.Forms.ListBox()
        Me.picSendingDC = New System.Windows.Forms.PictureBox()
        Me.picDevice = New System.Windows.Forms.PictureBox()
        Me.cmdClose = New System.Windows.Forms.Button()
        Me.cmdSending = New System.Windows.Forms.Button()
        Me.cmdHelp = New System.Windows.Forms.Button()
        Me.lblDestination = New System.Windows.Forms.Label()
        CType(Me.picSendingDC, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picDevice, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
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
        Me.lstCashDesk.Location = New System.Drawing.Point(105, 13)
        Me.lstCashDesk.Name = "lstCashDesk"
        Me.lstCashDesk.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lstCashDesk.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.lstCashDesk.Size = New System.Drawing.Size(433, 196)
        Me.lstCashDesk.TabIndex = 1
        '
        'picSendingDC
        '
        Me.picSendingDC.Cursor = System.Windows.Forms.Cursors.Default
        Me.picSendingDC.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.picSendingDC.ForeColor = System.Drawing.SystemColors.WindowText
        Me.picSendingDC.Image = CType(resources.GetObject("picSendingDC.Image"), System.Drawing.Image)
        Me.picSendingDC.Location = New System.Drawing.Point(13, 40)
        Me.picSendingDC.Name = "picSendingDC"
        Me.picSendingDC.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.picSendingDC.Size = New System.Drawing.Size(32, 32)
        Me.picSendingDC.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.picSendingDC.TabIndex = 6
        Me.picSendingDC.TabStop = False
        '
        'picDevice
        '
        Me.picDevice.Cursor = System.Windows.Forms.Cursors.Default
        Me.picDevice.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.picDevice.ForeColor = System.Drawing.SystemColors.WindowText
        Me.picDevice.Image = CType(resources.GetObject("picDevice.Image"), System.Drawing.Image)
        Me.picDevice.Location = New System.Drawing.Point(49, 41)
        Me.picDevice.Name = "picDevice"
        Me.picDevice.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.picDevice.Size = New System.Drawing.Size(32, 32)
        Me.picDevice.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.picDevice.TabIndex = 4
        Me.picDevice.TabStop = False
        '
        'cmdClose
        '
        Me.cmdClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdClose.BackColor = System.Drawing.SystemColors.Control
        Me.cmdClose.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdClose.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdClose.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdClose.Location = New System.Drawing.Point(372, 228)
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdClose.Size = New System.Drawing.Size(80, 27)
        Me.cmdClose.TabIndex = 3
        Me.cmdClose.Text = "&Fermer"
        Me.cmdClose.UseVisualStyleBackColor = True
        '
        'cmdSending
        '
        Me.cmdSending.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdSending.BackColor = System.Drawing.SystemColors.Control
        Me.cmdSending.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdSending.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdSending.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdSending.Location = New System.Drawing.Point(286, 228)
        Me.cmdSending.Name = "cmdSending"
        Me.cmdSending.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdSending.Size = New System.Drawing.Size(80, 27)
        Me.cmdSending.TabIndex = 2
        Me.cmdSending.Text = "&Envoi"
        Me.cmdSending.UseVisualStyleBackColor = True
        '
        'cmdHelp
        '
        Me.cmdHelp.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdHelp.BackColor = System.Drawing.SystemColors.Control
        Me.cmdHelp.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdHelp.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdHelp.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdHelp.Location = New System.Drawing.Point(458, 228)
        Me.cmdHelp.Name = "cmdHelp"
        Me.cmdHelp.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdHelp.Size = New System.Drawing.Size(80, 27)
        Me.cmdHelp.TabIndex = 5
        Me.cmdHelp.Text = "A&ide"
        Me.cmdHelp.UseVisualStyleBackColor = True
        '
        'lblDestination
        '
        Me.lblDestination.AutoSize = True
        Me.lblDestination.BackColor = System.Drawing.SystemColors.Control
        Me.lblDestination.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblDestination.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDestination.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblDestination.Location = New System.Drawing.Point(10, 13)
        Me.lblDestination.Name = "lblDestination"
        Me.lblDestination.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblDestination.Size = New System.Drawing.Size(80, 16)
        Me.lblDestination.TabIndex = 0
        Me.lblDestination.Text = "Destination :"
        '
        'frmSendingDC
        '
        Me.AcceptButton = Me.cmdSending
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 16)
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton = Me.cmdClose
        Me.ClientSize = New System.Drawing.Size(546, 266)
        Me.Controls.Add(Me.lstCashDesk)
        Me.Controls.Add(Me.picSendingDC)
        Me.Controls.Add(Me.picDevice)
        Me.Controls.Add(Me.cmdClose)
        Me.Controls.Add(Me.cmdSending)
        Me.Controls.Add(Me.cmdHelp)
        Me.Controls.Add(Me.lblDestination)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(3, 22)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(554, 300)
        Me.Name = "frmSendingDC"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Emission de la configuration des périphériques"
        CType(Me.picSendingDC, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picDevice, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
