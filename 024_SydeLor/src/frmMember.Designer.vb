<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class frmMember
#Region "Windows Form Designer generated code "
	Public Sub New()
		MyBase.New()
		InitializeComponent()
	End Sub
	Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		If Disposing AndAlso components IsNot Nothing Then
			components.Dispose()
		End If
		MyBase.Dispose(Disposing)
	End Sub
	Private components As System.ComponentModel.IContainer
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMember))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
        Me.cmdHelp = New System.Windows.Forms.Button
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.cmdOK = New System.Windows.Forms.Button
        Me.chkFamilyChef = New System.Windows.Forms.CheckBox
        Me.cmdClient = New System.Windows.Forms.Button
        Me.txtClientCode = New System.Windows.Forms.TextBox
        Me.txtClientName = New System.Windows.Forms.TextBox
        Me.GcboLink = New GXCombo.GCombo
        Me.lblMLink = New System.Windows.Forms.Label
        Me.lblClient = New System.Windows.Forms.Label
        CType(Me.GcboLink, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'cmdHelp
        '
        Me.cmdHelp.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdHelp.BackColor = System.Drawing.SystemColors.Control
        Me.cmdHelp.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdHelp.Enabled = False
        Me.cmdHelp.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdHelp.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdHelp.Location = New System.Drawing.Point(423, 179)
        Me.cmdHelp.Name = "cmdHelp"
        Me.cmdHelp.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdHelp.Size = New System.Drawing.Size(80, 27)
        Me.cmdHelp.TabIndex = 9
        Me.cmdHelp.Text = "cmdHelp"
        Me.cmdHelp.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCancel.Location = New System.Drawing.Point(337, 179)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdCancel.Size = New System.Drawing.Size(80, 27)
        Me.cmdCancel.TabIndex = 8
        Me.cmdCancel.Text = "cmdCancel"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'cmdOK
        '
        Me.cmdOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdOK.BackColor = System.Drawing.SystemColors.Control
        Me.cmdOK.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdOK.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdOK.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdOK.Location = New System.Drawing.Point(251, 179)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdOK.Size = New System.Drawing.Size(80, 27)
        Me.cmdOK.TabIndex = 7
        Me.cmdOK.Text = "cmdOK"
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'chkFamilyChef
        '
        Me.chkFamilyChef.BackColor = System.Drawing.SystemColors.Control
        Me.chkFamilyChef.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkFamilyChef.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkFamilyChef.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkFamilyChef.Location = New System.Drawing.Point(22, 142)
        Me.chkFamilyChef.Name = "chkFamilyChef"
        Me.chkFamilyChef.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkFamilyChef.Size = New System.Drawing.Size(181, 22)
        Me.chkFamilyChef.TabIndex = 6
        Me.chkFamilyChef.Text = "Chef de famille"
        Me.chkFamilyChef.UseVisualStyleBackColor = False
        '
        'cmdClient
        '
        Me.cmdClient.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdClient.BackColor = System.Drawing.SystemColors.Control
        Me.cmdClient.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdClient.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdClient.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdClient.Image = CType(resources.GetObject("cmdClient.Image"), System.Drawing.Image)
        Me.cmdClient.Location = New System.Drawing.Point(464, 34)
        Me.cmdClient.Name = "cmdClient"
        Me.cmdClient.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdClient.Size = New System.Drawing.Size(37, 33)
        Me.cmdClient.TabIndex = 3
        Me.cmdClient.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.cmdClient.UseVisualStyleBackColor = True
        '
        'txtClientCode
        '
        Me.txtClientCode.AcceptsReturn = True
        Me.txtClientCode.BackColor = System.Drawing.SystemColors.Window
        Me.txtClientCode.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtClientCode.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtClientCode.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtClientCode.Location = New System.Drawing.Point(22, 40)
        Me.txtClientCode.MaxLength = 9
        Me.txtClientCode.Name = "txtClientCode"
        Me.txtClientCode.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtClientCode.Size = New System.Drawing.Size(83, 22)
        Me.txtClientCode.TabIndex = 1
        Me.txtClientCode.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtClientName
        '
        Me.txtClientName.AcceptsReturn = True
        Me.txtClientName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtClientName.BackColor = System.Drawing.SystemColors.Control
        Me.txtClientName.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtClientName.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtClientName.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtClientName.Location = New System.Drawing.Point(111, 40)
        Me.txtClientName.MaxLength = 0
        Me.txtClientName.Name = "txtClientName"
        Me.txtClientName.ReadOnly = True
        Me.txtClientName.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtClientName.Size = New System.Drawing.Size(327, 22)
        Me.txtClientName.TabIndex = 2
        '
        'GcboLink
        '
        Me.GcboLink.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GcboLink.BackColor = System.Drawing.SystemColors.Window
        Me.GcboLink.BoundColumn = Nothing
        Me.GcboLink.BoundText = ""
        Me.GcboLink.DSN = Nothing
        Me.GcboLink.FontSize = CType(10, Short)
        Me.GcboLink.GEnabled = True
        Me.GcboLink.ListField = Nothing
        Me.GcboLink.Location = New System.Drawing.Point(22, 100)
        Me.GcboLink.Mask = Nothing
        Me.GcboLink.MaxLength = CType(0, Short)
        Me.GcboLink.Name = "GcboLink"
        Me.GcboLink.SelectedIndex = -1
        Me.GcboLink.Size = New System.Drawing.Size(416, 25)
        Me.GcboLink.SQL = Nothing
        Me.GcboLink.TabIndex = 5
        Me.GcboLink.Tabul = True
        Me.GcboLink.TextProportion = 0.2
        Me.GcboLink.UpperLower = False
        Me.GcboLink.VisibleText = True
        '
        'lblMLink
        '
        Me.lblMLink.AutoSize = True
        Me.lblMLink.BackColor = System.Drawing.SystemColors.Control
        Me.lblMLink.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblMLink.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMLink.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblMLink.Location = New System.Drawing.Point(19, 81)
        Me.lblMLink.Name = "lblMLink"
        Me.lblMLink.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblMLink.Size = New System.Drawing.Size(103, 16)
        Me.lblMLink.TabIndex = 4
        Me.lblMLink.Text = "Lien de filiation :"
        '
        'lblClient
        '
        Me.lblClient.AutoSize = True
        Me.lblClient.BackColor = System.Drawing.SystemColors.Control
        Me.lblClient.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblClient.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblClient.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblClient.Location = New System.Drawing.Point(19, 18)
        Me.lblClient.Name = "lblClient"
        Me.lblClient.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblClient.Size = New System.Drawing.Size(53, 16)
        Me.lblClient.TabIndex = 0
        Me.lblClient.Text = "Client : "
        '
        'frmMember
        '
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(515, 218)
        Me.Controls.Add(Me.cmdHelp)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.chkFamilyChef)
        Me.Controls.Add(Me.cmdClient)
        Me.Controls.Add(Me.txtClientCode)
        Me.Controls.Add(Me.txtClientName)
        Me.Controls.Add(Me.GcboLink)
        Me.Controls.Add(Me.lblMLink)
        Me.Controls.Add(Me.lblClient)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(3, 22)
        Me.MaximizeBox = False
        Me.MaximumSize = New System.Drawing.Size(523, 252)
        Me.MinimizeBox = False
        Me.Name = "frmMember"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "frmMember"
        CType(Me.GcboLink, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Public WithEvents cmdHelp As System.Windows.Forms.Button
    Public WithEvents cmdCancel As System.Windows.Forms.Button
    Public WithEvents cmdOK As System.Windows.Forms.Button
    Public WithEvents chkFamilyChef As System.Windows.Forms.CheckBox
    Public WithEvents cmdClient As System.Windows.Forms.Button
    Public WithEvents txtClientCode As System.Windows.Forms.TextBox
    Public WithEvents txtClientName As System.Windows.Forms.TextBox
    Public WithEvents GcboLink As GXCombo.GCombo
    Public WithEvents lblMLink As System.Windows.Forms.Label
    Public WithEvents lblClient As System.Windows.Forms.Label
    Public ToolTip1 As System.Windows.Forms.ToolTip
#End Region
End Class
