Partial Class frmSendingAD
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
	Public WithEvents cmdHelp As System.Windows.Forms.Button
	Public WithEvents cmdClose As System.Windows.Forms.Button
	Public WithEvents chkAllSelect As System.Windows.Forms.CheckBox
	Public WithEvents cmdTransmit As System.Windows.Forms.Button
	Friend WithEvents fpCalendar1 As AxCalObjXLib.AxfpCalendar
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSendingAD))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.cmdHelp = New System.Windows.Forms.Button()
        Me.cmdClose = New System.Windows.Forms.Button()
        Me.chkAllSelect = New System.Windows.Forms.CheckBox()
        Me.fpCalendar1 = New AxCalObjXLib.AxfpCalendar()
        Me.cmdTransmit = New System.Windows.Forms.Button()
        CType(Me.fpCalendar1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'cmdHelp
        '
        Me.cmdHelp.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdHelp.BackColor = System.Drawing.SystemColors.Control
        Me.cmdHelp.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdHelp.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdHelp.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdHelp.Location = New System.Drawing.Point(511, 298)
        Me.cmdHelp.Name = "cmdHelp"
        Me.cmdHelp.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdHelp.Size = New System.Drawing.Size(80, 27)
        Me.cmdHelp.TabIndex = 6
        Me.cmdHelp.Text = "A&ide"
        Me.cmdHelp.UseVisualStyleBackColor = True
        '
        'cmdClose
        '
        Me.cmdClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdClose.BackColor = System.Drawing.SystemColors.Control
        Me.cmdClose.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdClose.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdClose.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdClose.Location = New System.Drawing.Point(425, 298)
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdClose.Size = New System.Drawing.Size(80, 27)
        Me.cmdClose.TabIndex = 5
        Me.cmdClose.Text = "Fermer"
        Me.cmdClose.UseVisualStyleBackColor = True
        '
        'chkAllSelect
        '
        Me.chkAllSelect.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.chkAllSelect.BackColor = System.Drawing.SystemColors.Control
        Me.chkAllSelect.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkAllSelect.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkAllSelect.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkAllSelect.Location = New System.Drawing.Point(6, 291)
        Me.chkAllSelect.Name = "chkAllSelect"
        Me.chkAllSelect.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkAllSelect.Size = New System.Drawing.Size(265, 40)
        Me.chkAllSelect.TabIndex = 1
        Me.chkAllSelect.Text = "Tout &sélectionner"
        Me.chkAllSelect.UseVisualStyleBackColor = False
        '
        'fpCalendar1
        '
        Me.fpCalendar1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.fpCalendar1.Location = New System.Drawing.Point(6, 7)
        Me.fpCalendar1.Name = "fpCalendar1"
        Me.fpCalendar1.OcxState = CType(resources.GetObject("fpCalendar1.OcxState"), System.Windows.Forms.AxHost.State)
        Me.fpCalendar1.Size = New System.Drawing.Size(585, 274)
        Me.fpCalendar1.TabIndex = 7
        '
        'cmdTransmit
        '
        Me.cmdTransmit.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdTransmit.BackColor = System.Drawing.SystemColors.Control
        Me.cmdTransmit.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdTransmit.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdTransmit.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdTransmit.Image = CType(resources.GetObject("cmdTransmit.Image"), System.Drawing.Image)
        Me.cmdTransmit.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.cmdTransmit.Location = New System.Drawing.Point(277, 298)
        Me.cmdTransmit.Name = "cmdTransmit"
        Me.cmdTransmit.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdTransmit.Size = New System.Drawing.Size(142, 27)
        Me.cmdTransmit.TabIndex = 8
        Me.cmdTransmit.Text = "&Transmettre"
        Me.cmdTransmit.UseVisualStyleBackColor = True
        '
        'frmSendingAD
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 16)
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton = Me.cmdClose
        Me.ClientSize = New System.Drawing.Size(596, 335)
        Me.Controls.Add(Me.cmdTransmit)
        Me.Controls.Add(Me.fpCalendar1)
        Me.Controls.Add(Me.cmdHelp)
        Me.Controls.Add(Me.cmdClose)
        Me.Controls.Add(Me.chkAllSelect)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(3, 22)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(604, 369)
        Me.Name = "frmSendingAD"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Emission des Données Comptables"
        CType(Me.fpCalendar1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
#End Region 
End Class
