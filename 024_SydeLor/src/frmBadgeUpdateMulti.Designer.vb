<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmBadgeUpdateMulti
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
	Public WithEvents cboCardType As System.Windows.Forms.ComboBox
	Public WithEvents cboCardSystem As System.Windows.Forms.ComboBox
	Public WithEvents Picture1 As System.Windows.Forms.PictureBox
	Public WithEvents cmdOK As System.Windows.Forms.Button
	Public WithEvents cmdCancel As System.Windows.Forms.Button
	Public WithEvents cmdCalendarEndDate As System.Windows.Forms.Button
	Public WithEvents cboContract As System.Windows.Forms.ComboBox
	Public WithEvents cmdCalendarDelivery As System.Windows.Forms.Button
	Public WithEvents mskContractCode As GXMask.GMask
	Public WithEvents mskEndDate As GXMask.GMask
	Public WithEvents mskDeliveryDate As GXMask.GMask
	Public WithEvents mskClientName As GXMask.GMask
	Public WithEvents GcmbTicket As GXCombo.GCombo
	Public WithEvents GTicketQuantity As GXNumeric.GNumeric
	Public WithEvents lblQuantity As System.Windows.Forms.Label
	Public WithEvents lblTicket As System.Windows.Forms.Label
	Public WithEvents lblClientName As System.Windows.Forms.Label
	Public WithEvents lblEndDate As System.Windows.Forms.Label
	Public WithEvents lblCardSystem As System.Windows.Forms.Label
	Public WithEvents lblCardType As System.Windows.Forms.Label
	Public WithEvents lblContract As System.Windows.Forms.Label
	Public WithEvents lblDelivery As System.Windows.Forms.Label
	'WARNING: The following Windows Form Designer procedure can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> _
	Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmBadgeUpdateMulti))
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
		Me.cboCardType = New System.Windows.Forms.ComboBox
		Me.cboCardSystem = New System.Windows.Forms.ComboBox
		Me.Picture1 = New System.Windows.Forms.PictureBox
		Me.cmdOK = New System.Windows.Forms.Button
		Me.cmdCancel = New System.Windows.Forms.Button
		Me.cmdCalendarEndDate = New System.Windows.Forms.Button
		Me.cboContract = New System.Windows.Forms.ComboBox
		Me.cmdCalendarDelivery = New System.Windows.Forms.Button
		Me.mskContractCode = New GXMask.GMask
		Me.mskEndDate = New GXMask.GMask
		Me.mskDeliveryDate = New GXMask.GMask
		Me.mskClientName = New GXMask.GMask
		Me.GcmbTicket = New GXCombo.GCombo
		Me.GTicketQuantity = New GXNumeric.GNumeric
		Me.lblQuantity = New System.Windows.Forms.Label
		Me.lblTicket = New System.Windows.Forms.Label
		Me.lblClientName = New System.Windows.Forms.Label
		Me.lblEndDate = New System.Windows.Forms.Label
		Me.lblCardSystem = New System.Windows.Forms.Label
		Me.lblCardType = New System.Windows.Forms.Label
		Me.lblContract = New System.Windows.Forms.Label
		Me.lblDelivery = New System.Windows.Forms.Label
		CType(Me.Picture1, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.mskContractCode, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.mskEndDate, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.mskDeliveryDate, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.mskClientName, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.GcmbTicket, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.GTicketQuantity, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.SuspendLayout()
		'
		'cboCardType
		'
		Me.cboCardType.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
					Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.cboCardType.BackColor = System.Drawing.SystemColors.Window
		Me.cboCardType.Cursor = System.Windows.Forms.Cursors.Default
		Me.cboCardType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.cboCardType.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cboCardType.ForeColor = System.Drawing.SystemColors.WindowText
		Me.cboCardType.Location = New System.Drawing.Point(147, 46)
		Me.cboCardType.Name = "cboCardType"
		Me.cboCardType.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cboCardType.Size = New System.Drawing.Size(315, 24)
		Me.cboCardType.TabIndex = 22
		'
		'cboCardSystem
		'
		Me.cboCardSystem.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
					Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.cboCardSystem.BackColor = System.Drawing.SystemColors.Window
		Me.cboCardSystem.Cursor = System.Windows.Forms.Cursors.Default
		Me.cboCardSystem.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.cboCardSystem.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cboCardSystem.ForeColor = System.Drawing.SystemColors.WindowText
		Me.cboCardSystem.Location = New System.Drawing.Point(147, 11)
		Me.cboCardSystem.Name = "cboCardSystem"
		Me.cboCardSystem.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cboCardSystem.Size = New System.Drawing.Size(315, 24)
		Me.cboCardSystem.TabIndex = 21
		'
		'Picture1
		'
		Me.Picture1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.Picture1.BackColor = System.Drawing.SystemColors.Control
		Me.Picture1.Cursor = System.Windows.Forms.Cursors.Default
		Me.Picture1.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Picture1.ForeColor = System.Drawing.SystemColors.WindowText
		Me.Picture1.Image = CType(resources.GetObject("Picture1.Image"), System.Drawing.Image)
		Me.Picture1.Location = New System.Drawing.Point(495, 6)
		Me.Picture1.Name = "Picture1"
		Me.Picture1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Picture1.Size = New System.Drawing.Size(33, 33)
		Me.Picture1.TabIndex = 20
		Me.Picture1.TabStop = False
		'
		'cmdOK
		'
		Me.cmdOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.cmdOK.BackColor = System.Drawing.SystemColors.Control
		Me.cmdOK.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdOK.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdOK.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdOK.Location = New System.Drawing.Point(362, 303)
		Me.cmdOK.Name = "cmdOK"
		Me.cmdOK.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdOK.Size = New System.Drawing.Size(80, 27)
		Me.cmdOK.TabIndex = 16
		Me.cmdOK.Text = "OK"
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
		Me.cmdCancel.Location = New System.Drawing.Point(448, 303)
		Me.cmdCancel.Name = "cmdCancel"
		Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdCancel.Size = New System.Drawing.Size(80, 27)
		Me.cmdCancel.TabIndex = 17
		Me.cmdCancel.Text = "Annuler"
		Me.cmdCancel.UseVisualStyleBackColor = True
		'
		'cmdCalendarEndDate
		'
		Me.cmdCalendarEndDate.BackColor = System.Drawing.SystemColors.Control
		Me.cmdCalendarEndDate.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdCalendarEndDate.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdCalendarEndDate.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdCalendarEndDate.Image = CType(resources.GetObject("cmdCalendarEndDate.Image"), System.Drawing.Image)
		Me.cmdCalendarEndDate.Location = New System.Drawing.Point(242, 222)
		Me.cmdCalendarEndDate.Name = "cmdCalendarEndDate"
		Me.cmdCalendarEndDate.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdCalendarEndDate.Size = New System.Drawing.Size(26, 26)
		Me.cmdCalendarEndDate.TabIndex = 11
		Me.cmdCalendarEndDate.TabStop = False
		Me.cmdCalendarEndDate.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.cmdCalendarEndDate.UseVisualStyleBackColor = True
		'
		'cboContract
		'
		Me.cboContract.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
					Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.cboContract.BackColor = System.Drawing.SystemColors.Window
		Me.cboContract.Cursor = System.Windows.Forms.Cursors.Default
		Me.cboContract.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.cboContract.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cboContract.ForeColor = System.Drawing.SystemColors.WindowText
		Me.cboContract.Location = New System.Drawing.Point(216, 80)
		Me.cboContract.Name = "cboContract"
		Me.cboContract.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cboContract.Size = New System.Drawing.Size(246, 24)
		Me.cboContract.TabIndex = 2
		Me.cboContract.TabStop = False
		'
		'cmdCalendarDelivery
		'
		Me.cmdCalendarDelivery.BackColor = System.Drawing.SystemColors.Control
		Me.cmdCalendarDelivery.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdCalendarDelivery.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdCalendarDelivery.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdCalendarDelivery.Image = CType(resources.GetObject("cmdCalendarDelivery.Image"), System.Drawing.Image)
		Me.cmdCalendarDelivery.Location = New System.Drawing.Point(242, 253)
		Me.cmdCalendarDelivery.Name = "cmdCalendarDelivery"
		Me.cmdCalendarDelivery.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdCalendarDelivery.Size = New System.Drawing.Size(26, 26)
		Me.cmdCalendarDelivery.TabIndex = 14
		Me.cmdCalendarDelivery.TabStop = False
		Me.cmdCalendarDelivery.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.cmdCalendarDelivery.UseVisualStyleBackColor = True
		'
		'mskContractCode
		'
		Me.mskContractCode.BackColor = System.Drawing.SystemColors.Window
		Me.mskContractCode.BorderStyle = 1
		Me.mskContractCode.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.mskContractCode.FontBold = False
		Me.mskContractCode.FontSize = 10
		Me.mskContractCode.GEnabled = True
		Me.mskContractCode.Location = New System.Drawing.Point(147, 80)
		Me.mskContractCode.Mask = Nothing
		Me.mskContractCode.MaxLength = 5
		Me.mskContractCode.Name = "mskContractCode"
		Me.mskContractCode.PasswordChar = Nothing
		Me.mskContractCode.PromptInclude = False
		Me.mskContractCode.Size = New System.Drawing.Size(66, 23)
		Me.mskContractCode.TabIndex = 1
		Me.mskContractCode.UpperLower = False
		'
		'mskEndDate
		'
		Me.mskEndDate.BackColor = System.Drawing.SystemColors.Window
		Me.mskEndDate.BorderStyle = 1
		Me.mskEndDate.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.mskEndDate.FontBold = False
		Me.mskEndDate.FontSize = 10
		Me.mskEndDate.GEnabled = True
		Me.mskEndDate.Location = New System.Drawing.Point(147, 224)
		Me.mskEndDate.Mask = "##/##/####"
		Me.mskEndDate.MaxLength = 0
		Me.mskEndDate.Name = "mskEndDate"
		Me.mskEndDate.PasswordChar = Nothing
		Me.mskEndDate.PromptInclude = True
		Me.mskEndDate.Size = New System.Drawing.Size(90, 23)
		Me.mskEndDate.TabIndex = 10
		Me.mskEndDate.UpperLower = True
		'
		'mskDeliveryDate
		'
		Me.mskDeliveryDate.BackColor = System.Drawing.SystemColors.Window
		Me.mskDeliveryDate.BorderStyle = 1
		Me.mskDeliveryDate.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.mskDeliveryDate.FontBold = False
		Me.mskDeliveryDate.FontSize = 10
		Me.mskDeliveryDate.GEnabled = True
		Me.mskDeliveryDate.Location = New System.Drawing.Point(147, 255)
		Me.mskDeliveryDate.Mask = "##/##/####"
		Me.mskDeliveryDate.MaxLength = 0
		Me.mskDeliveryDate.Name = "mskDeliveryDate"
		Me.mskDeliveryDate.PasswordChar = Nothing
		Me.mskDeliveryDate.PromptInclude = True
		Me.mskDeliveryDate.Size = New System.Drawing.Size(90, 23)
		Me.mskDeliveryDate.TabIndex = 13
		Me.mskDeliveryDate.UpperLower = True
		'
		'mskClientName
		'
		Me.mskClientName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
					Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.mskClientName.BackColor = System.Drawing.SystemColors.Window
		Me.mskClientName.BorderStyle = 1
		Me.mskClientName.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.mskClientName.FontBold = False
		Me.mskClientName.FontSize = 10
		Me.mskClientName.GEnabled = True
		Me.mskClientName.Location = New System.Drawing.Point(147, 148)
		Me.mskClientName.Mask = Nothing
		Me.mskClientName.MaxLength = 32
		Me.mskClientName.Name = "mskClientName"
		Me.mskClientName.PasswordChar = Nothing
		Me.mskClientName.PromptInclude = False
		Me.mskClientName.Size = New System.Drawing.Size(315, 23)
		Me.mskClientName.TabIndex = 6
		Me.mskClientName.UpperLower = True
		'
		'GcmbTicket
		'
		Me.GcmbTicket.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
					Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.GcmbTicket.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
		Me.GcmbTicket.BoundColumn = Nothing
		Me.GcmbTicket.BoundText = ""
		Me.GcmbTicket.DSN = Nothing
		Me.GcmbTicket.FontSize = 10
		Me.GcmbTicket.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
		Me.GcmbTicket.GEnabled = True
		Me.GcmbTicket.ListField = Nothing
		Me.GcmbTicket.Location = New System.Drawing.Point(147, 109)
		Me.GcmbTicket.Mask = Nothing
		Me.GcmbTicket.MaxLength = 5
		Me.GcmbTicket.Name = "GcmbTicket"
		Me.GcmbTicket.SelectedIndex = -1
		Me.GcmbTicket.Size = New System.Drawing.Size(315, 25)
		Me.GcmbTicket.SQL = Nothing
		Me.GcmbTicket.TabIndex = 4
		Me.GcmbTicket.Tabul = False
		Me.GcmbTicket.TextProportion = 0.21
		Me.GcmbTicket.UpperLower = False
		Me.GcmbTicket.VisibleText = True
		'
		'GTicketQuantity
		'
		Me.GTicketQuantity.BackColor = System.Drawing.SystemColors.Window
		Me.GTicketQuantity.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.GTicketQuantity.FontSize = 10
		Me.GTicketQuantity.GAllowEmpty = False
		Me.GTicketQuantity.GEnabled = True
		Me.GTicketQuantity.Location = New System.Drawing.Point(147, 179)
		Me.GTicketQuantity.Name = "GTicketQuantity"
		Me.GTicketQuantity.Negative = False
		Me.GTicketQuantity.Size = New System.Drawing.Size(63, 23)
		Me.GTicketQuantity.TabIndex = 8
		Me.GTicketQuantity.ViewFormat = ""
		'
		'lblQuantity
		'
		Me.lblQuantity.AutoSize = True
		Me.lblQuantity.BackColor = System.Drawing.Color.Transparent
		Me.lblQuantity.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblQuantity.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblQuantity.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblQuantity.Location = New System.Drawing.Point(11, 182)
		Me.lblQuantity.Name = "lblQuantity"
		Me.lblQuantity.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblQuantity.Size = New System.Drawing.Size(77, 16)
		Me.lblQuantity.TabIndex = 7
		Me.lblQuantity.Text = "lblQuantity :"
		'
		'lblTicket
		'
		Me.lblTicket.AutoSize = True
		Me.lblTicket.BackColor = System.Drawing.SystemColors.Control
		Me.lblTicket.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblTicket.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblTicket.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblTicket.Location = New System.Drawing.Point(11, 113)
		Me.lblTicket.Name = "lblTicket"
		Me.lblTicket.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblTicket.Size = New System.Drawing.Size(64, 16)
		Me.lblTicket.TabIndex = 3
		Me.lblTicket.Text = "lblTicket :"
		'
		'lblClientName
		'
		Me.lblClientName.AutoSize = True
		Me.lblClientName.BackColor = System.Drawing.SystemColors.Control
		Me.lblClientName.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblClientName.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblClientName.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblClientName.Location = New System.Drawing.Point(11, 151)
		Me.lblClientName.Name = "lblClientName"
		Me.lblClientName.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblClientName.Size = New System.Drawing.Size(95, 16)
		Me.lblClientName.TabIndex = 5
		Me.lblClientName.Text = "lblClientName :"
		'
		'lblEndDate
		'
		Me.lblEndDate.AutoSize = True
		Me.lblEndDate.BackColor = System.Drawing.SystemColors.Control
		Me.lblEndDate.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblEndDate.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblEndDate.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblEndDate.Location = New System.Drawing.Point(11, 227)
		Me.lblEndDate.Name = "lblEndDate"
		Me.lblEndDate.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblEndDate.Size = New System.Drawing.Size(77, 16)
		Me.lblEndDate.TabIndex = 9
		Me.lblEndDate.Text = "lblEndDate :"
		'
		'lblCardSystem
		'
		Me.lblCardSystem.BackColor = System.Drawing.SystemColors.Control
		Me.lblCardSystem.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblCardSystem.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblCardSystem.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblCardSystem.Location = New System.Drawing.Point(11, 15)
		Me.lblCardSystem.Name = "lblCardSystem"
		Me.lblCardSystem.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblCardSystem.Size = New System.Drawing.Size(161, 17)
		Me.lblCardSystem.TabIndex = 19
		Me.lblCardSystem.Text = "lblCardSystem :"
		'
		'lblCardType
		'
		Me.lblCardType.BackColor = System.Drawing.SystemColors.Control
		Me.lblCardType.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblCardType.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblCardType.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblCardType.Location = New System.Drawing.Point(11, 50)
		Me.lblCardType.Name = "lblCardType"
		Me.lblCardType.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblCardType.Size = New System.Drawing.Size(161, 17)
		Me.lblCardType.TabIndex = 18
		Me.lblCardType.Text = "lblCardType :"
		'
		'lblContract
		'
		Me.lblContract.BackColor = System.Drawing.SystemColors.Control
		Me.lblContract.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblContract.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblContract.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblContract.Location = New System.Drawing.Point(11, 83)
		Me.lblContract.Name = "lblContract"
		Me.lblContract.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblContract.Size = New System.Drawing.Size(161, 17)
		Me.lblContract.TabIndex = 0
		Me.lblContract.Text = "lblContract :"
		'
		'lblDelivery
		'
		Me.lblDelivery.AutoSize = True
		Me.lblDelivery.BackColor = System.Drawing.SystemColors.Control
		Me.lblDelivery.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblDelivery.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblDelivery.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblDelivery.Location = New System.Drawing.Point(11, 258)
		Me.lblDelivery.Name = "lblDelivery"
		Me.lblDelivery.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblDelivery.Size = New System.Drawing.Size(75, 16)
		Me.lblDelivery.TabIndex = 12
		Me.lblDelivery.Text = "lblDelivery :"
		'
		'frmBadgeUpdateMulti
		'
		Me.AcceptButton = Me.cmdOK
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.CancelButton = Me.cmdCancel
		Me.ClientSize = New System.Drawing.Size(540, 342)
		Me.Controls.Add(Me.cboCardType)
		Me.Controls.Add(Me.cboCardSystem)
		Me.Controls.Add(Me.Picture1)
		Me.Controls.Add(Me.cmdOK)
		Me.Controls.Add(Me.cmdCancel)
		Me.Controls.Add(Me.cmdCalendarEndDate)
		Me.Controls.Add(Me.cboContract)
		Me.Controls.Add(Me.cmdCalendarDelivery)
		Me.Controls.Add(Me.mskContractCode)
		Me.Controls.Add(Me.mskEndDate)
		Me.Controls.Add(Me.mskDeliveryDate)
		Me.Controls.Add(Me.mskClientName)
		Me.Controls.Add(Me.GcmbTicket)
		Me.Controls.Add(Me.GTicketQuantity)
		Me.Controls.Add(Me.lblQuantity)
		Me.Controls.Add(Me.lblTicket)
		Me.Controls.Add(Me.lblClientName)
		Me.Controls.Add(Me.lblEndDate)
		Me.Controls.Add(Me.lblDelivery)
		Me.Controls.Add(Me.lblCardSystem)
		Me.Controls.Add(Me.lblCardType)
		Me.Controls.Add(Me.lblContract)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.Location = New System.Drawing.Point(3, 22)
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.MinimumSize = New System.Drawing.Size(548, 376)
		Me.Name = "frmBadgeUpdateMulti"
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.Text = "frmBadgeUpdateMulti"
		CType(Me.Picture1, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.mskContractCode, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.mskEndDate, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.mskDeliveryDate, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.mskClientName, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.GcmbTicket, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.GTicketQuantity, System.ComponentModel.ISupportInitialize).EndInit()
		Me.ResumeLayout(False)
		Me.PerformLayout()

	End Sub
#End Region 
End Class
