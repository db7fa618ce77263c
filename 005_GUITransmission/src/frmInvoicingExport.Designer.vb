<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmInvoicingExport
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponent()
	End Sub
	'Form overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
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
	Public WithEvents CmdHelp As System.Windows.Forms.Button
	Public WithEvents CmdClose As System.Windows.Forms.Button
	Public WithEvents CmdSend As System.Windows.Forms.Button
	Public WithEvents GMskStartDate As GXMask.GMask
	Public WithEvents GMskEndDate As GXMask.GMask
	Public WithEvents Image1 As System.Windows.Forms.PictureBox
	Public WithEvents LblEndDate As System.Windows.Forms.Label
	Public WithEvents LblStartDate As System.Windows.Forms.Label
	Public WithEvents FrameDate As System.Windows.Forms.GroupBox
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container()
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmInvoicingExport))
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
		Me.CmdHelp = New System.Windows.Forms.Button
		Me.CmdClose = New System.Windows.Forms.Button
		Me.CmdSend = New System.Windows.Forms.Button
		Me.FrameDate = New System.Windows.Forms.GroupBox
		Me.GMskStartDate = New GXMask.GMask
		Me.GMskEndDate = New GXMask.GMask
		Me.Image1 = New System.Windows.Forms.PictureBox
		Me.LblEndDate = New System.Windows.Forms.Label
		Me.LblStartDate = New System.Windows.Forms.Label
		Me.FrameDate.SuspendLayout()
		CType(Me.GMskStartDate, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.GMskEndDate, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.Image1, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.SuspendLayout()
		'
		'CmdHelp
		'
		Me.CmdHelp.BackColor = System.Drawing.SystemColors.Control
		Me.CmdHelp.Cursor = System.Windows.Forms.Cursors.Default
		Me.CmdHelp.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.CmdHelp.ForeColor = System.Drawing.SystemColors.ControlText
		Me.CmdHelp.Location = New System.Drawing.Point(493, 114)
		Me.CmdHelp.Name = "CmdHelp"
		Me.CmdHelp.Size = New System.Drawing.Size(80, 27)
		Me.CmdHelp.TabIndex = 7
		Me.CmdHelp.Text = "Aide"
		Me.CmdHelp.UseVisualStyleBackColor = True
		'
		'CmdClose
		'
		Me.CmdClose.BackColor = System.Drawing.SystemColors.Control
		Me.CmdClose.Cursor = System.Windows.Forms.Cursors.Default
		Me.CmdClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
		Me.CmdClose.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.CmdClose.ForeColor = System.Drawing.SystemColors.ControlText
		Me.CmdClose.Location = New System.Drawing.Point(407, 114)
		Me.CmdClose.Name = "CmdClose"
		Me.CmdClose.Size = New System.Drawing.Size(80, 27)
		Me.CmdClose.TabIndex = 6
		Me.CmdClose.Text = "Fermer"
		Me.CmdClose.UseVisualStyleBackColor = True
		'
		'CmdSend
		'
		Me.CmdSend.BackColor = System.Drawing.SystemColors.Control
		Me.CmdSend.Cursor = System.Windows.Forms.Cursors.Default
		Me.CmdSend.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.CmdSend.ForeColor = System.Drawing.SystemColors.ControlText
		Me.CmdSend.Location = New System.Drawing.Point(291, 114)
		Me.CmdSend.Name = "CmdSend"
		Me.CmdSend.Size = New System.Drawing.Size(110, 27)
		Me.CmdSend.TabIndex = 5
		Me.CmdSend.Text = "Envoi"
		Me.CmdSend.UseVisualStyleBackColor = True
		'
		'FrameDate
		'
		Me.FrameDate.BackColor = System.Drawing.SystemColors.Control
		Me.FrameDate.Controls.Add(Me.GMskStartDate)
		Me.FrameDate.Controls.Add(Me.GMskEndDate)
		Me.FrameDate.Controls.Add(Me.Image1)
		Me.FrameDate.Controls.Add(Me.LblEndDate)
		Me.FrameDate.Controls.Add(Me.LblStartDate)
		Me.FrameDate.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.FrameDate.Location = New System.Drawing.Point(12, 12)
		Me.FrameDate.Name = "FrameDate"
		Me.FrameDate.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.FrameDate.Size = New System.Drawing.Size(561, 81)
		Me.FrameDate.TabIndex = 0
		Me.FrameDate.TabStop = False
		Me.FrameDate.Text = "Date d'application"
		Me.FrameDate.UseCompatibleTextRendering = True
		'
		'GMskStartDate
		'
		Me.GMskStartDate.BackColor = System.Drawing.SystemColors.Window
		Me.GMskStartDate.BorderStyle = CType(1, Short)
		Me.GMskStartDate.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.GMskStartDate.FontBold = False
		Me.GMskStartDate.FontSize = CType(10, Short)
		Me.GMskStartDate.GEnabled = True
		Me.GMskStartDate.Location = New System.Drawing.Point(120, 32)
		Me.GMskStartDate.Mask = "##/##/####"
		Me.GMskStartDate.MaxLength = CType(10, Short)
		Me.GMskStartDate.Name = "GMskStartDate"
		Me.GMskStartDate.PasswordChar = Nothing
		Me.GMskStartDate.PromptInclude = True
		Me.GMskStartDate.Size = New System.Drawing.Size(89, 23)
		Me.GMskStartDate.TabIndex = 2
		Me.GMskStartDate.UpperLower = True
		'
		'GMskEndDate
		'
		Me.GMskEndDate.BackColor = System.Drawing.SystemColors.Window
		Me.GMskEndDate.BorderStyle = CType(1, Short)
		Me.GMskEndDate.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.GMskEndDate.FontBold = False
		Me.GMskEndDate.FontSize = CType(10, Short)
		Me.GMskEndDate.GEnabled = True
		Me.GMskEndDate.Location = New System.Drawing.Point(360, 32)
		Me.GMskEndDate.Mask = "##/##/####"
		Me.GMskEndDate.MaxLength = CType(10, Short)
		Me.GMskEndDate.Name = "GMskEndDate"
		Me.GMskEndDate.PasswordChar = Nothing
		Me.GMskEndDate.PromptInclude = True
		Me.GMskEndDate.Size = New System.Drawing.Size(97, 23)
		Me.GMskEndDate.TabIndex = 4
		Me.GMskEndDate.UpperLower = True
		'
		'Image1
		'
		Me.Image1.Cursor = System.Windows.Forms.Cursors.Default
		Me.Image1.Image = CType(resources.GetObject("Image1.Image"), System.Drawing.Image)
		Me.Image1.Location = New System.Drawing.Point(504, 24)
		Me.Image1.Name = "Image1"
		Me.Image1.Size = New System.Drawing.Size(32, 32)
		Me.Image1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
		Me.Image1.TabIndex = 5
		Me.Image1.TabStop = False
		'
		'LblEndDate
		'
		Me.LblEndDate.BackColor = System.Drawing.SystemColors.Control
		Me.LblEndDate.Cursor = System.Windows.Forms.Cursors.Default
		Me.LblEndDate.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.LblEndDate.ForeColor = System.Drawing.SystemColors.ControlText
		Me.LblEndDate.Location = New System.Drawing.Point(231, 35)
		Me.LblEndDate.Name = "LblEndDate"
		Me.LblEndDate.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.LblEndDate.Size = New System.Drawing.Size(121, 17)
		Me.LblEndDate.TabIndex = 3
		Me.LblEndDate.Text = "Fin :"
		Me.LblEndDate.TextAlign = System.Drawing.ContentAlignment.TopRight
		'
		'LblStartDate
		'
		Me.LblStartDate.BackColor = System.Drawing.SystemColors.Control
		Me.LblStartDate.Cursor = System.Windows.Forms.Cursors.Default
		Me.LblStartDate.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.LblStartDate.ForeColor = System.Drawing.SystemColors.ControlText
		Me.LblStartDate.Location = New System.Drawing.Point(7, 35)
		Me.LblStartDate.Name = "LblStartDate"
		Me.LblStartDate.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.LblStartDate.Size = New System.Drawing.Size(105, 17)
		Me.LblStartDate.TabIndex = 1
		Me.LblStartDate.Text = "Début :"
		Me.LblStartDate.TextAlign = System.Drawing.ContentAlignment.TopRight
		'
		'frmInvoicingExport
		'
		Me.AcceptButton = Me.CmdSend
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.CancelButton = Me.CmdClose
		Me.ClientSize = New System.Drawing.Size(588, 153)
		Me.Controls.Add(Me.CmdHelp)
		Me.Controls.Add(Me.CmdClose)
		Me.Controls.Add(Me.CmdSend)
		Me.Controls.Add(Me.FrameDate)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.Location = New System.Drawing.Point(3, 22)
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "frmInvoicingExport"
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ShowInTaskbar = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.Text = "Période de l'émission partielle"
		Me.FrameDate.ResumeLayout(False)
		Me.FrameDate.PerformLayout()
		CType(Me.GMskStartDate, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.GMskEndDate, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.Image1, System.ComponentModel.ISupportInitialize).EndInit()
		Me.ResumeLayout(False)

	End Sub
#End Region 
End Class
