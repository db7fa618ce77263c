<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class frmConfigDetail
#Region "Windows Form Designer generated code "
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
	Public WithEvents cmdTestFtp As System.Windows.Forms.Button
	Public WithEvents chkFtp As System.Windows.Forms.CheckBox
    Public WithEvents cmdSearch As System.Windows.Forms.Button
    Public WithEvents txtNetworkPath As System.Windows.Forms.TextBox
    Public WithEvents cmdOK As System.Windows.Forms.Button
    Public WithEvents cmdCancel As System.Windows.Forms.Button
	Public WithEvents optNetwork As System.Windows.Forms.RadioButton
	Public WithEvents txtUserModem As System.Windows.Forms.TextBox
	Public WithEvents txtPassword As System.Windows.Forms.TextBox
	Public WithEvents lblUserModem As System.Windows.Forms.Label
	Public WithEvents lblPassword As System.Windows.Forms.Label
	Public WithEvents fraCurrent As System.Windows.Forms.GroupBox
	Friend WithEvents fraLogin As System.Windows.Forms.GroupBox
    Public WithEvents optMail As System.Windows.Forms.RadioButton
    Public WithEvents lblNetworkPath As System.Windows.Forms.Label
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmConfigDetail))
		Me.cmdTestFtp = New System.Windows.Forms.Button()
		Me.chkFtp = New System.Windows.Forms.CheckBox()
		Me.cmdSearch = New System.Windows.Forms.Button()
		Me.txtNetworkPath = New System.Windows.Forms.TextBox()
		Me.cmdOK = New System.Windows.Forms.Button()
		Me.cmdCancel = New System.Windows.Forms.Button()
		Me.fraCurrent = New System.Windows.Forms.GroupBox()
		Me.optMail = New System.Windows.Forms.RadioButton()
		Me.optNetwork = New System.Windows.Forms.RadioButton()
		Me.txtUserModem = New System.Windows.Forms.TextBox()
		Me.txtPassword = New System.Windows.Forms.TextBox()
		Me.lblUserModem = New System.Windows.Forms.Label()
		Me.lblPassword = New System.Windows.Forms.Label()
		Me.lblNetworkPath = New System.Windows.Forms.Label()
		Me.fraLogin = New System.Windows.Forms.GroupBox()
		Me.fraCurrent.SuspendLayout()
		Me.fraLogin.SuspendLayout()
		Me.SuspendLayout()
		'
		'cmdTestFtp
		'
		Me.cmdTestFtp.BackColor = System.Drawing.SystemColors.Control
		Me.cmdTestFtp.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdTestFtp.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdTestFtp.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdTestFtp.Location = New System.Drawing.Point(181, 195)
		Me.cmdTestFtp.Name = "cmdTestFtp"
		Me.cmdTestFtp.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdTestFtp.Size = New System.Drawing.Size(79, 25)
		Me.cmdTestFtp.TabIndex = 6
		Me.cmdTestFtp.Text = "Test Ftp"
		Me.cmdTestFtp.UseVisualStyleBackColor = True
		'
		'chkFtp
		'
		Me.chkFtp.BackColor = System.Drawing.SystemColors.Control
		Me.chkFtp.Cursor = System.Windows.Forms.Cursors.Default
		Me.chkFtp.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.chkFtp.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkFtp.Location = New System.Drawing.Point(16, 195)
		Me.chkFtp.Name = "chkFtp"
		Me.chkFtp.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.chkFtp.Size = New System.Drawing.Size(156, 26)
		Me.chkFtp.TabIndex = 5
		Me.chkFtp.Text = "Transmission by FTP"
		Me.chkFtp.UseVisualStyleBackColor = False
		'
		'cmdSearch
		'
		Me.cmdSearch.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.cmdSearch.BackColor = System.Drawing.SystemColors.Control
		Me.cmdSearch.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdSearch.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdSearch.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdSearch.Location = New System.Drawing.Point(599, 154)
		Me.cmdSearch.Name = "cmdSearch"
		Me.cmdSearch.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdSearch.Size = New System.Drawing.Size(79, 25)
		Me.cmdSearch.TabIndex = 3
		Me.cmdSearch.Text = "cmdSearch"
		Me.cmdSearch.UseVisualStyleBackColor = True
		'
		'txtNetworkPath
		'
		Me.txtNetworkPath.AcceptsReturn = True
		Me.txtNetworkPath.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
			Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.txtNetworkPath.BackColor = System.Drawing.SystemColors.Window
		Me.txtNetworkPath.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtNetworkPath.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtNetworkPath.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtNetworkPath.Location = New System.Drawing.Point(181, 155)
		Me.txtNetworkPath.MaxLength = 128
		Me.txtNetworkPath.Name = "txtNetworkPath"
		Me.txtNetworkPath.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtNetworkPath.Size = New System.Drawing.Size(414, 22)
		Me.txtNetworkPath.TabIndex = 2
		'
		'cmdOK
		'
		Me.cmdOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.cmdOK.BackColor = System.Drawing.SystemColors.Control
		Me.cmdOK.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdOK.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdOK.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdOK.Location = New System.Drawing.Point(512, 386)
		Me.cmdOK.Name = "cmdOK"
		Me.cmdOK.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdOK.Size = New System.Drawing.Size(80, 27)
		Me.cmdOK.TabIndex = 9
		Me.cmdOK.Text = "cmdOK"
		Me.cmdOK.UseVisualStyleBackColor = True
		'
		'cmdCancel
		'
		Me.cmdCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
		Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
		Me.cmdCancel.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdCancel.Location = New System.Drawing.Point(598, 386)
		Me.cmdCancel.Name = "cmdCancel"
		Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdCancel.Size = New System.Drawing.Size(80, 27)
		Me.cmdCancel.TabIndex = 10
		Me.cmdCancel.Text = "cmdCancel"
		Me.cmdCancel.UseVisualStyleBackColor = True
		'
		'fraCurrent
		'
		Me.fraCurrent.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
			Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.fraCurrent.BackColor = System.Drawing.SystemColors.Control
		Me.fraCurrent.Controls.Add(Me.optMail)
		Me.fraCurrent.Controls.Add(Me.optNetwork)
		Me.fraCurrent.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.fraCurrent.Location = New System.Drawing.Point(15, 5)
		Me.fraCurrent.Name = "fraCurrent"
		Me.fraCurrent.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.fraCurrent.Size = New System.Drawing.Size(663, 106)
		Me.fraCurrent.TabIndex = 0
		Me.fraCurrent.TabStop = False
		Me.fraCurrent.Text = "fraCurrent"
		Me.fraCurrent.UseCompatibleTextRendering = True
		'
		'optMail
		'
		Me.optMail.BackColor = System.Drawing.SystemColors.Control
		Me.optMail.Cursor = System.Windows.Forms.Cursors.Default
		Me.optMail.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.optMail.ForeColor = System.Drawing.SystemColors.ControlText
		Me.optMail.Location = New System.Drawing.Point(22, 62)
		Me.optMail.Name = "optMail"
		Me.optMail.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.optMail.Size = New System.Drawing.Size(116, 18)
		Me.optMail.TabIndex = 2
		Me.optMail.Text = "optMail"
		Me.optMail.UseVisualStyleBackColor = False
		'
		'optNetwork
		'
		Me.optNetwork.BackColor = System.Drawing.SystemColors.Control
		Me.optNetwork.Cursor = System.Windows.Forms.Cursors.Default
		Me.optNetwork.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.optNetwork.ForeColor = System.Drawing.SystemColors.ControlText
		Me.optNetwork.Location = New System.Drawing.Point(22, 33)
		Me.optNetwork.Name = "optNetwork"
		Me.optNetwork.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.optNetwork.Size = New System.Drawing.Size(99, 18)
		Me.optNetwork.TabIndex = 0
		Me.optNetwork.Text = "optNetwork"
		Me.optNetwork.UseVisualStyleBackColor = False
		'
		'txtUserModem
		'
		Me.txtUserModem.AcceptsReturn = True
		Me.txtUserModem.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
			Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.txtUserModem.BackColor = System.Drawing.SystemColors.Window
		Me.txtUserModem.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtUserModem.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtUserModem.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtUserModem.Location = New System.Drawing.Point(166, 29)
		Me.txtUserModem.MaxLength = 0
		Me.txtUserModem.Name = "txtUserModem"
		Me.txtUserModem.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtUserModem.Size = New System.Drawing.Size(414, 22)
		Me.txtUserModem.TabIndex = 1
		'
		'txtPassword
		'
		Me.txtPassword.AcceptsReturn = True
		Me.txtPassword.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
			Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.txtPassword.BackColor = System.Drawing.SystemColors.Window
		Me.txtPassword.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtPassword.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtPassword.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtPassword.Location = New System.Drawing.Point(166, 59)
		Me.txtPassword.MaxLength = 0
		Me.txtPassword.Name = "txtPassword"
		Me.txtPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
		Me.txtPassword.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtPassword.Size = New System.Drawing.Size(414, 22)
		Me.txtPassword.TabIndex = 3
		'
		'lblUserModem
		'
		Me.lblUserModem.BackColor = System.Drawing.SystemColors.Control
		Me.lblUserModem.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblUserModem.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblUserModem.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblUserModem.Location = New System.Drawing.Point(19, 32)
		Me.lblUserModem.Name = "lblUserModem"
		Me.lblUserModem.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblUserModem.Size = New System.Drawing.Size(141, 17)
		Me.lblUserModem.TabIndex = 0
		Me.lblUserModem.Text = "lblUserModem :"
		'
		'lblPassword
		'
		Me.lblPassword.BackColor = System.Drawing.SystemColors.Control
		Me.lblPassword.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblPassword.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblPassword.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblPassword.Location = New System.Drawing.Point(19, 62)
		Me.lblPassword.Name = "lblPassword"
		Me.lblPassword.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblPassword.Size = New System.Drawing.Size(142, 17)
		Me.lblPassword.TabIndex = 2
		Me.lblPassword.Text = "lblPassword :"
		'
		'lblNetworkPath
		'
		Me.lblNetworkPath.BackColor = System.Drawing.SystemColors.Control
		Me.lblNetworkPath.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblNetworkPath.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblNetworkPath.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblNetworkPath.Location = New System.Drawing.Point(14, 157)
		Me.lblNetworkPath.Name = "lblNetworkPath"
		Me.lblNetworkPath.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblNetworkPath.Size = New System.Drawing.Size(158, 17)
		Me.lblNetworkPath.TabIndex = 1
		Me.lblNetworkPath.Text = "lblNetworkPath :"
		'
		'fraLogin
		'
		Me.fraLogin.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
			Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.fraLogin.Controls.Add(Me.lblUserModem)
		Me.fraLogin.Controls.Add(Me.lblPassword)
		Me.fraLogin.Controls.Add(Me.txtPassword)
		Me.fraLogin.Controls.Add(Me.txtUserModem)
		Me.fraLogin.Location = New System.Drawing.Point(15, 250)
		Me.fraLogin.Name = "fraLogin"
		Me.fraLogin.Size = New System.Drawing.Size(663, 98)
		Me.fraLogin.TabIndex = 7
		Me.fraLogin.TabStop = False
		Me.fraLogin.Text = "fraLogin"
		'
		'frmConfigDetail
		'
		Me.AcceptButton = Me.cmdOK
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.CancelButton = Me.cmdCancel
		Me.ClientSize = New System.Drawing.Size(693, 430)
		Me.Controls.Add(Me.fraLogin)
		Me.Controls.Add(Me.cmdTestFtp)
		Me.Controls.Add(Me.chkFtp)
		Me.Controls.Add(Me.cmdSearch)
		Me.Controls.Add(Me.txtNetworkPath)
		Me.Controls.Add(Me.cmdOK)
		Me.Controls.Add(Me.cmdCancel)
		Me.Controls.Add(Me.fraCurrent)
		Me.Controls.Add(Me.lblNetworkPath)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.Location = New System.Drawing.Point(3, 22)
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.MinimumSize = New System.Drawing.Size(547, 435)
		Me.Name = "frmConfigDetail"
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ShowInTaskbar = False
		Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
		Me.Text = "frmConfigDetail"
		Me.fraCurrent.ResumeLayout(False)
		Me.fraLogin.ResumeLayout(False)
		Me.fraLogin.PerformLayout()
		Me.ResumeLayout(False)
		Me.PerformLayout()

	End Sub
#End Region 
End Class
