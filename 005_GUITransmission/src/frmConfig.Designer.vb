Imports VB = Microsoft.VisualBasic
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmConfig
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponent()
		' Mono scales the form as it loads, before Load, and its TabControl gives its pages their new width at
		' once: their right-anchored controls would follow it before being scaled themselves and end past the
		' page's right edge, so the pages lay out after the scaling (as mdiOrder's, 024).
		For Each page As System.Windows.Forms.TabPage In SSTab1.TabPages
			page.SuspendLayout()
		Next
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
	Public WithEvents List As C1.Win.C1TrueDBGrid.C1TrueDBGrid
	Public WithEvents cmdPrint As System.Windows.Forms.Button
	Public WithEvents cmdOpen As System.Windows.Forms.Button
	Public WithEvents tabCashDesks As System.Windows.Forms.TabPage
	Public WithEvents lblPathPict As System.Windows.Forms.Label
	Public WithEvents lblFloppyDisk As System.Windows.Forms.Label
	Public WithEvents mskLogo As System.Windows.Forms.TextBox
	Public WithEvents cmdSearch As System.Windows.Forms.Button
	Public WithEvents cmdSearchFloppyDisk As System.Windows.Forms.Button
	Public WithEvents mskFloppyDisk As System.Windows.Forms.TextBox
	Public WithEvents tabConfigUI As System.Windows.Forms.TabPage
	Public WithEvents SSTab1 As System.Windows.Forms.TabControl
	Public WithEvents cmdCancel As System.Windows.Forms.Button
	Public WithEvents cmdOK As System.Windows.Forms.Button
	Public WithEvents cmdHelp As System.Windows.Forms.Button
	Friend WithEvents tabConfigMail As System.Windows.Forms.TabPage
	Friend WithEvents txtSmtpPassword As System.Windows.Forms.TextBox
	Friend WithEvents txtSmtpLogin As System.Windows.Forms.TextBox
	Friend WithEvents txtSmtpServer As System.Windows.Forms.TextBox
	Friend WithEvents txtMailSender As System.Windows.Forms.TextBox
	Friend WithEvents lblSmtpPassword As System.Windows.Forms.Label
	Friend WithEvents lblSmtpLogin As System.Windows.Forms.Label
	Friend WithEvents lblSmtpPort As System.Windows.Forms.Label
	Friend WithEvents lblSmtpServer As System.Windows.Forms.Label
	Friend WithEvents lblMailSender As System.Windows.Forms.Label
	Friend WithEvents chkSSL As System.Windows.Forms.CheckBox
	Friend WithEvents gnumSmtpPort As GXNumeric.GNumeric
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmConfig))
        Me.SSTab1 = New System.Windows.Forms.TabControl
        Me.tabCashDesks = New System.Windows.Forms.TabPage
        Me.List = New C1.Win.C1TrueDBGrid.C1TrueDBGrid
        Me.cmdPrint = New System.Windows.Forms.Button
        Me.cmdOpen = New System.Windows.Forms.Button
        Me.tabConfigMail = New System.Windows.Forms.TabPage
        Me.chkSSL = New System.Windows.Forms.CheckBox
        Me.gnumSmtpPort = New GXNumeric.GNumeric
        Me.txtSmtpPassword = New System.Windows.Forms.TextBox
        Me.txtSmtpLogin = New System.Windows.Forms.TextBox
        Me.txtSmtpServer = New System.Windows.Forms.TextBox
        Me.txtMailSender = New System.Windows.Forms.TextBox
        Me.lblSmtpPassword = New System.Windows.Forms.Label
        Me.lblSmtpLogin = New System.Windows.Forms.Label
        Me.lblSmtpPort = New System.Windows.Forms.Label
        Me.lblSmtpServer = New System.Windows.Forms.Label
        Me.lblMailSender = New System.Windows.Forms.Label
        Me.tabConfigUI = New System.Windows.Forms.TabPage
        Me.lblPathPict = New System.Windows.Forms.Label
        Me.lblFloppyDisk = New System.Windows.Forms.Label
        Me.mskLogo = New System.Windows.Forms.TextBox
        Me.cmdSearch = New System.Windows.Forms.Button
        Me.cmdSearchFloppyDisk = New System.Windows.Forms.Button
        Me.mskFloppyDisk = New System.Windows.Forms.TextBox
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.cmdOK = New System.Windows.Forms.Button
        Me.cmdHelp = New System.Windows.Forms.Button
        Me.SSTab1.SuspendLayout()
        Me.tabCashDesks.SuspendLayout()
        CType(Me.List, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabConfigMail.SuspendLayout()
        CType(Me.gnumSmtpPort, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabConfigUI.SuspendLayout()
        Me.SuspendLayout()
        '
        'SSTab1
        '
        Me.SSTab1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.SSTab1.Controls.Add(Me.tabCashDesks)
        Me.SSTab1.Controls.Add(Me.tabConfigMail)
        Me.SSTab1.Controls.Add(Me.tabConfigUI)
        Me.SSTab1.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SSTab1.ItemSize = New System.Drawing.Size(42, 18)
        Me.SSTab1.Location = New System.Drawing.Point(11, 9)
        Me.SSTab1.Name = "SSTab1"
        Me.SSTab1.SelectedIndex = 0
        Me.SSTab1.Size = New System.Drawing.Size(692, 312)
        Me.SSTab1.TabIndex = 0
        '
        'tabCashDesks
        '
        Me.tabCashDesks.BackColor = System.Drawing.SystemColors.Control
        Me.tabCashDesks.Controls.Add(Me.List)
        Me.tabCashDesks.Controls.Add(Me.cmdPrint)
        Me.tabCashDesks.Controls.Add(Me.cmdOpen)
        Me.tabCashDesks.Location = New System.Drawing.Point(4, 22)
        Me.tabCashDesks.Name = "tabCashDesks"
        Me.tabCashDesks.Size = New System.Drawing.Size(684, 286)
        Me.tabCashDesks.TabIndex = 0
        Me.tabCashDesks.Text = "Config CashDesks"
        '
        'List
        '
        Me.List.AllowColMove = False
        Me.List.AllowColSelect = False
        Me.List.AllowFilter = False
        Me.List.AllowRowSelect = False
        Me.List.AllowRowSizing = C1.Win.C1TrueDBGrid.RowSizingEnum.None
        Me.List.AllowSort = False
        Me.List.AllowUpdate = False
        Me.List.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.List.CaptionHeight = 17
        Me.List.ExtendRightColumn = True
        Me.List.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.List.GroupByCaption = "Drag a column header here to group by that column"
        Me.List.Images.Add(CType(resources.GetObject("List.Images"), System.Drawing.Image))
        Me.List.Location = New System.Drawing.Point(3, 8)
        Me.List.MarqueeStyle = C1.Win.C1TrueDBGrid.MarqueeEnum.HighlightRow
        Me.List.MultiSelect = C1.Win.C1TrueDBGrid.MultiSelectEnum.Simple
        Me.List.Name = "List"
        Me.List.PreviewInfo.Location = New System.Drawing.Point(0, 0)
        Me.List.PreviewInfo.Size = New System.Drawing.Size(0, 0)
        Me.List.PreviewInfo.ZoomFactor = 75
        Me.List.PrintInfo.PageSettings = CType(resources.GetObject("List.PrintInfo.PageSettings"), System.Drawing.Printing.PageSettings)
        Me.List.RecordSelectors = False
        Me.List.RowHeight = 15
        Me.List.Size = New System.Drawing.Size(678, 242)
        Me.List.TabIndex = 11
        Me.List.PropBag = resources.GetString("List.PropBag")
        '
        'cmdPrint
        '
        Me.cmdPrint.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdPrint.BackColor = System.Drawing.SystemColors.Control
        Me.cmdPrint.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdPrint.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdPrint.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdPrint.Location = New System.Drawing.Point(601, 256)
        Me.cmdPrint.Name = "cmdPrint"
        Me.cmdPrint.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdPrint.Size = New System.Drawing.Size(80, 27)
        Me.cmdPrint.TabIndex = 13
        Me.cmdPrint.Text = "cmdPrint"
        Me.cmdPrint.UseVisualStyleBackColor = True
        '
        'cmdOpen
        '
        Me.cmdOpen.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdOpen.BackColor = System.Drawing.SystemColors.Control
        Me.cmdOpen.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdOpen.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdOpen.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdOpen.Location = New System.Drawing.Point(515, 256)
        Me.cmdOpen.Name = "cmdOpen"
        Me.cmdOpen.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdOpen.Size = New System.Drawing.Size(80, 27)
        Me.cmdOpen.TabIndex = 12
        Me.cmdOpen.Text = "cmdOpen"
        Me.cmdOpen.UseVisualStyleBackColor = True
        '
        'tabConfigMail
        '
        Me.tabConfigMail.BackColor = System.Drawing.SystemColors.Control
        Me.tabConfigMail.Controls.Add(Me.chkSSL)
        Me.tabConfigMail.Controls.Add(Me.gnumSmtpPort)
        Me.tabConfigMail.Controls.Add(Me.txtSmtpPassword)
        Me.tabConfigMail.Controls.Add(Me.txtSmtpLogin)
        Me.tabConfigMail.Controls.Add(Me.txtSmtpServer)
        Me.tabConfigMail.Controls.Add(Me.txtMailSender)
        Me.tabConfigMail.Controls.Add(Me.lblSmtpPassword)
        Me.tabConfigMail.Controls.Add(Me.lblSmtpLogin)
        Me.tabConfigMail.Controls.Add(Me.lblSmtpPort)
        Me.tabConfigMail.Controls.Add(Me.lblSmtpServer)
        Me.tabConfigMail.Controls.Add(Me.lblMailSender)
        Me.tabConfigMail.Location = New System.Drawing.Point(4, 22)
        Me.tabConfigMail.Name = "tabConfigMail"
        Me.tabConfigMail.Padding = New System.Windows.Forms.Padding(3)
        Me.tabConfigMail.Size = New System.Drawing.Size(684, 286)
        Me.tabConfigMail.TabIndex = 2
        Me.tabConfigMail.Text = "ConfigMail"
        '
        'chkSSL
        '
        Me.chkSSL.AutoSize = True
        Me.chkSSL.Location = New System.Drawing.Point(232, 86)
        Me.chkSSL.Name = "chkSSL"
        Me.chkSSL.Size = New System.Drawing.Size(68, 20)
        Me.chkSSL.TabIndex = 10
        Me.chkSSL.Text = "chkSSL"
        Me.chkSSL.UseVisualStyleBackColor = True
        '
        'gnumSmtpPort
        '
        Me.gnumSmtpPort.BackColor = System.Drawing.SystemColors.Window
        Me.gnumSmtpPort.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.gnumSmtpPort.FontSize = CType(10, Short)
        Me.gnumSmtpPort.GAllowEmpty = False
        Me.gnumSmtpPort.GEnabled = True
        Me.gnumSmtpPort.Location = New System.Drawing.Point(176, 85)
        Me.gnumSmtpPort.Name = "gnumSmtpPort"
        Me.gnumSmtpPort.Negative = False
        Me.gnumSmtpPort.Size = New System.Drawing.Size(50, 23)
        Me.gnumSmtpPort.TabIndex = 5
        Me.gnumSmtpPort.ViewFormat = ""
        '
        'txtSmtpPassword
        '
        Me.txtSmtpPassword.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtSmtpPassword.Location = New System.Drawing.Point(176, 146)
        Me.txtSmtpPassword.Name = "txtSmtpPassword"
        Me.txtSmtpPassword.Size = New System.Drawing.Size(502, 23)
        Me.txtSmtpPassword.TabIndex = 9
        Me.txtSmtpPassword.UseSystemPasswordChar = True
        '
        'txtSmtpLogin
        '
        Me.txtSmtpLogin.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtSmtpLogin.Location = New System.Drawing.Point(176, 115)
        Me.txtSmtpLogin.Name = "txtSmtpLogin"
        Me.txtSmtpLogin.Size = New System.Drawing.Size(502, 23)
        Me.txtSmtpLogin.TabIndex = 7
        '
        'txtSmtpServer
        '
        Me.txtSmtpServer.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtSmtpServer.Location = New System.Drawing.Point(176, 54)
        Me.txtSmtpServer.Name = "txtSmtpServer"
        Me.txtSmtpServer.Size = New System.Drawing.Size(502, 23)
        Me.txtSmtpServer.TabIndex = 3
        '
        'txtMailSender
        '
        Me.txtMailSender.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtMailSender.Location = New System.Drawing.Point(176, 23)
        Me.txtMailSender.Name = "txtMailSender"
        Me.txtMailSender.Size = New System.Drawing.Size(502, 23)
        Me.txtMailSender.TabIndex = 1
        '
        'lblSmtpPassword
        '
        Me.lblSmtpPassword.AutoSize = True
        Me.lblSmtpPassword.Location = New System.Drawing.Point(30, 149)
        Me.lblSmtpPassword.Name = "lblSmtpPassword"
        Me.lblSmtpPassword.Size = New System.Drawing.Size(63, 16)
        Me.lblSmtpPassword.TabIndex = 8
        Me.lblSmtpPassword.Text = "Password"
        '
        'lblSmtpLogin
        '
        Me.lblSmtpLogin.AutoSize = True
        Me.lblSmtpLogin.Location = New System.Drawing.Point(30, 118)
        Me.lblSmtpLogin.Name = "lblSmtpLogin"
        Me.lblSmtpLogin.Size = New System.Drawing.Size(38, 16)
        Me.lblSmtpLogin.TabIndex = 6
        Me.lblSmtpLogin.Text = "Login"
        '
        'lblSmtpPort
        '
        Me.lblSmtpPort.AutoSize = True
        Me.lblSmtpPort.Location = New System.Drawing.Point(30, 91)
        Me.lblSmtpPort.Name = "lblSmtpPort"
        Me.lblSmtpPort.Size = New System.Drawing.Size(77, 16)
        Me.lblSmtpPort.TabIndex = 4
        Me.lblSmtpPort.Text = "STMP Port :"
        '
        'lblSmtpServer
        '
        Me.lblSmtpServer.AutoSize = True
        Me.lblSmtpServer.Location = New System.Drawing.Point(30, 57)
        Me.lblSmtpServer.Name = "lblSmtpServer"
        Me.lblSmtpServer.Size = New System.Drawing.Size(92, 16)
        Me.lblSmtpServer.TabIndex = 2
        Me.lblSmtpServer.Text = "STMP Server :"
        '
        'lblMailSender
        '
        Me.lblMailSender.AutoSize = True
        Me.lblMailSender.Location = New System.Drawing.Point(30, 26)
        Me.lblMailSender.Name = "lblMailSender"
        Me.lblMailSender.Size = New System.Drawing.Size(58, 16)
        Me.lblMailSender.TabIndex = 0
        Me.lblMailSender.Text = "Sender :"
        '
        'tabConfigUI
        '
        Me.tabConfigUI.BackColor = System.Drawing.SystemColors.Control
        Me.tabConfigUI.Controls.Add(Me.lblPathPict)
        Me.tabConfigUI.Controls.Add(Me.lblFloppyDisk)
        Me.tabConfigUI.Controls.Add(Me.mskLogo)
        Me.tabConfigUI.Controls.Add(Me.cmdSearch)
        Me.tabConfigUI.Controls.Add(Me.cmdSearchFloppyDisk)
        Me.tabConfigUI.Controls.Add(Me.mskFloppyDisk)
        Me.tabConfigUI.Location = New System.Drawing.Point(4, 22)
        Me.tabConfigUI.Name = "tabConfigUI"
        Me.tabConfigUI.Size = New System.Drawing.Size(684, 286)
        Me.tabConfigUI.TabIndex = 1
        Me.tabConfigUI.Text = "ConfigUI"
        '
        'lblPathPict
        '
        Me.lblPathPict.AutoSize = True
        Me.lblPathPict.BackColor = System.Drawing.SystemColors.Control
        Me.lblPathPict.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblPathPict.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPathPict.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblPathPict.Location = New System.Drawing.Point(57, 67)
        Me.lblPathPict.Name = "lblPathPict"
        Me.lblPathPict.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblPathPict.Size = New System.Drawing.Size(44, 16)
        Me.lblPathPict.TabIndex = 0
        Me.lblPathPict.Text = "Image"
        '
        'lblFloppyDisk
        '
        Me.lblFloppyDisk.AutoSize = True
        Me.lblFloppyDisk.BackColor = System.Drawing.SystemColors.Control
        Me.lblFloppyDisk.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblFloppyDisk.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFloppyDisk.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblFloppyDisk.Location = New System.Drawing.Point(58, 144)
        Me.lblFloppyDisk.Name = "lblFloppyDisk"
        Me.lblFloppyDisk.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblFloppyDisk.Size = New System.Drawing.Size(71, 16)
        Me.lblFloppyDisk.TabIndex = 3
        Me.lblFloppyDisk.Text = "Floppy disk"
        '
        'mskLogo
        '
        Me.mskLogo.AcceptsReturn = True
        Me.mskLogo.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.mskLogo.BackColor = System.Drawing.SystemColors.Window
        Me.mskLogo.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.mskLogo.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.mskLogo.ForeColor = System.Drawing.SystemColors.WindowText
        Me.mskLogo.Location = New System.Drawing.Point(55, 93)
        Me.mskLogo.MaxLength = 128
        Me.mskLogo.Name = "mskLogo"
        Me.mskLogo.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.mskLogo.Size = New System.Drawing.Size(379, 22)
        Me.mskLogo.TabIndex = 1
        '
        'cmdSearch
        '
        Me.cmdSearch.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdSearch.BackColor = System.Drawing.SystemColors.Control
        Me.cmdSearch.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdSearch.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdSearch.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdSearch.Location = New System.Drawing.Point(441, 91)
        Me.cmdSearch.Name = "cmdSearch"
        Me.cmdSearch.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdSearch.Size = New System.Drawing.Size(92, 27)
        Me.cmdSearch.TabIndex = 2
        Me.cmdSearch.Text = "Parcourir ..."
        Me.cmdSearch.UseVisualStyleBackColor = True
        '
        'cmdSearchFloppyDisk
        '
        Me.cmdSearchFloppyDisk.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdSearchFloppyDisk.BackColor = System.Drawing.SystemColors.Control
        Me.cmdSearchFloppyDisk.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdSearchFloppyDisk.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdSearchFloppyDisk.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdSearchFloppyDisk.Location = New System.Drawing.Point(439, 169)
        Me.cmdSearchFloppyDisk.Name = "cmdSearchFloppyDisk"
        Me.cmdSearchFloppyDisk.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdSearchFloppyDisk.Size = New System.Drawing.Size(92, 27)
        Me.cmdSearchFloppyDisk.TabIndex = 5
        Me.cmdSearchFloppyDisk.Text = "Browse ..."
        Me.cmdSearchFloppyDisk.UseVisualStyleBackColor = True
        '
        'mskFloppyDisk
        '
        Me.mskFloppyDisk.AcceptsReturn = True
        Me.mskFloppyDisk.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.mskFloppyDisk.BackColor = System.Drawing.SystemColors.Window
        Me.mskFloppyDisk.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.mskFloppyDisk.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.mskFloppyDisk.ForeColor = System.Drawing.SystemColors.WindowText
        Me.mskFloppyDisk.Location = New System.Drawing.Point(56, 171)
        Me.mskFloppyDisk.MaxLength = 128
        Me.mskFloppyDisk.Name = "mskFloppyDisk"
        Me.mskFloppyDisk.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.mskFloppyDisk.Size = New System.Drawing.Size(377, 22)
        Me.mskFloppyDisk.TabIndex = 4
        '
        'cmdCancel
        '
        Me.cmdCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCancel.Location = New System.Drawing.Point(537, 331)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdCancel.Size = New System.Drawing.Size(80, 27)
        Me.cmdCancel.TabIndex = 5
        Me.cmdCancel.Text = "&Annuler"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'cmdOK
        '
        Me.cmdOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdOK.BackColor = System.Drawing.SystemColors.Control
        Me.cmdOK.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdOK.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdOK.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdOK.Location = New System.Drawing.Point(451, 331)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdOK.Size = New System.Drawing.Size(80, 27)
        Me.cmdOK.TabIndex = 4
        Me.cmdOK.Text = "&OK"
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'cmdHelp
        '
        Me.cmdHelp.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdHelp.BackColor = System.Drawing.SystemColors.Control
        Me.cmdHelp.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdHelp.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdHelp.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdHelp.Location = New System.Drawing.Point(623, 331)
        Me.cmdHelp.Name = "cmdHelp"
        Me.cmdHelp.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdHelp.Size = New System.Drawing.Size(80, 27)
        Me.cmdHelp.TabIndex = 6
        Me.cmdHelp.Text = "A&ide"
        Me.cmdHelp.UseVisualStyleBackColor = True
        '
        'frmConfig
        '
        Me.AcceptButton = Me.cmdOpen
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 16)
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(714, 377)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.cmdHelp)
        Me.Controls.Add(Me.SSTab1)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.Location = New System.Drawing.Point(3, 22)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(722, 404)
        Me.Name = "frmConfig"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "frmConfig"
        Me.SSTab1.ResumeLayout(False)
        Me.tabCashDesks.ResumeLayout(False)
        CType(Me.List, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tabConfigMail.ResumeLayout(False)
        Me.tabConfigMail.PerformLayout()
        CType(Me.gnumSmtpPort, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tabConfigUI.ResumeLayout(False)
        Me.tabConfigUI.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
#End Region 
End Class
