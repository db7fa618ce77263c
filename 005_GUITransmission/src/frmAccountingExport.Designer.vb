<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class frmAccountingExport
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
	Public WithEvents cmdSend As System.Windows.Forms.Button
	Public WithEvents GMskEndDate As GXMask.GMask
	Public WithEvents GMskStartDate As GXMask.GMask
	Public WithEvents Image1 As System.Windows.Forms.PictureBox
	Public WithEvents lblEndDate As System.Windows.Forms.Label
	Public WithEvents lblStartDate As System.Windows.Forms.Label
	Public WithEvents FrameDate As System.Windows.Forms.GroupBox
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmAccountingExport))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.CmdHelp = New System.Windows.Forms.Button()
        Me.CmdClose = New System.Windows.Forms.Button()
        Me.cmdSend = New System.Windows.Forms.Button()
        Me.FrameDate = New System.Windows.Forms.GroupBox()
        Me.GMskEndDate = New GXMask.GMask()
        Me.GMskStartDate = New GXMask.GMask()
        Me.Image1 = New System.Windows.Forms.PictureBox()
        Me.lblEndDate = New System.Windows.Forms.Label()
        Me.lblStartDate = New System.Windows.Forms.Label()
        Me.FrameDate.SuspendLayout()
        CType(Me.GMskEndDate, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GMskStartDate, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Image1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'CmdHelp
        '
        Me.CmdHelp.BackColor = System.Drawing.SystemColors.Control
        Me.CmdHelp.Cursor = System.Windows.Forms.Cursors.Default
        Me.CmdHelp.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CmdHelp.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CmdHelp.Location = New System.Drawing.Point(493, 120)
        Me.CmdHelp.Name = "CmdHelp"
        Me.CmdHelp.RightToLeft = System.Windows.Forms.RightToLeft.No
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
        Me.CmdClose.Location = New System.Drawing.Point(407, 120)
        Me.CmdClose.Name = "CmdClose"
        Me.CmdClose.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CmdClose.Size = New System.Drawing.Size(80, 27)
        Me.CmdClose.TabIndex = 6
        Me.CmdClose.Text = "Fermer"
        Me.CmdClose.UseVisualStyleBackColor = True
        '
        'cmdSend
        '
        Me.cmdSend.BackColor = System.Drawing.SystemColors.Control
        Me.cmdSend.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdSend.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdSend.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdSend.Location = New System.Drawing.Point(321, 120)
        Me.cmdSend.Name = "cmdSend"
        Me.cmdSend.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdSend.Size = New System.Drawing.Size(80, 27)
        Me.cmdSend.TabIndex = 5
        Me.cmdSend.Text = "Envoi"
        Me.cmdSend.UseVisualStyleBackColor = True
        '
        'FrameDate
        '
        Me.FrameDate.BackColor = System.Drawing.SystemColors.Control
        Me.FrameDate.Controls.Add(Me.GMskEndDate)
        Me.FrameDate.Controls.Add(Me.GMskStartDate)
        Me.FrameDate.Controls.Add(Me.Image1)
        Me.FrameDate.Controls.Add(Me.lblEndDate)
        Me.FrameDate.Controls.Add(Me.lblStartDate)
        Me.FrameDate.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FrameDate.ForeColor = System.Drawing.SystemColors.ControlText
        Me.FrameDate.Location = New System.Drawing.Point(12, 12)
        Me.FrameDate.Name = "FrameDate"
        Me.FrameDate.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.FrameDate.Size = New System.Drawing.Size(561, 81)
        Me.FrameDate.TabIndex = 0
        Me.FrameDate.TabStop = False
        Me.FrameDate.Text = "Date d'application"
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
        Me.GMskEndDate.MaxLength = CType(0, Short)
        Me.GMskEndDate.Name = "GMskEndDate"
        Me.GMskEndDate.PasswordChar = Nothing
        Me.GMskEndDate.PromptInclude = True
        Me.GMskEndDate.Size = New System.Drawing.Size(97, 23)
        Me.GMskEndDate.TabIndex = 4
        Me.GMskEndDate.UpperLower = True
        '
        'GMskStartDate
        '
        Me.GMskStartDate.BackColor = System.Drawing.SystemColors.Window
        Me.GMskStartDate.BorderStyle = CType(1, Short)
        Me.GMskStartDate.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GMskStartDate.FontBold = False
        Me.GMskStartDate.FontSize = CType(10, Short)
        Me.GMskStartDate.GEnabled = True
        Me.GMskStartDate.Location = New System.Drawing.Point(129, 32)
        Me.GMskStartDate.Mask = "##/##/####"
        Me.GMskStartDate.MaxLength = CType(0, Short)
        Me.GMskStartDate.Name = "GMskStartDate"
        Me.GMskStartDate.PasswordChar = Nothing
        Me.GMskStartDate.PromptInclude = True
        Me.GMskStartDate.Size = New System.Drawing.Size(109, 23)
        Me.GMskStartDate.TabIndex = 2
        Me.GMskStartDate.UpperLower = True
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
        'lblEndDate
        '
        Me.lblEndDate.BackColor = System.Drawing.SystemColors.Control
        Me.lblEndDate.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblEndDate.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblEndDate.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblEndDate.Location = New System.Drawing.Point(228, 36)
        Me.lblEndDate.Name = "lblEndDate"
        Me.lblEndDate.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblEndDate.Size = New System.Drawing.Size(121, 17)
        Me.lblEndDate.TabIndex = 3
        Me.lblEndDate.Text = "Fin :"
        Me.lblEndDate.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblStartDate
        '
        Me.lblStartDate.BackColor = System.Drawing.SystemColors.Control
        Me.lblStartDate.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblStartDate.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblStartDate.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblStartDate.Location = New System.Drawing.Point(6, 35)
        Me.lblStartDate.Name = "lblStartDate"
        Me.lblStartDate.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblStartDate.Size = New System.Drawing.Size(105, 17)
        Me.lblStartDate.TabIndex = 1
        Me.lblStartDate.Text = "Début :"
        Me.lblStartDate.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'frmAccountingExport
        '
        Me.AcceptButton = Me.cmdSend
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton = Me.CmdClose
        Me.ClientSize = New System.Drawing.Size(585, 162)
        Me.Controls.Add(Me.CmdHelp)
        Me.Controls.Add(Me.CmdClose)
        Me.Controls.Add(Me.cmdSend)
        Me.Controls.Add(Me.FrameDate)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(3, 22)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmAccountingExport"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Private Sub UpdateContext()"
        Me.FrameDate.ResumeLayout(False)
        Me.FrameDate.PerformLayout()
        CType(Me.GMskEndDate, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GMskStartDate, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Image1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
#End Region 
End Class
