<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmBadgeUpdate
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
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
	Public WithEvents cmdUpdateCard As System.Windows.Forms.Button
	Public WithEvents mskContractCode As GXMask.GMask
	Public WithEvents cmdCalendarDelivery As System.Windows.Forms.Button
	Public WithEvents cboContract As System.Windows.Forms.ComboBox
    Public WithEvents cboCardType As System.Windows.Forms.ComboBox
    Public WithEvents cboCardSystem As System.Windows.Forms.ComboBox
	Public WithEvents cmdCalendarEndDate As System.Windows.Forms.Button
	Public WithEvents picBadge As System.Windows.Forms.PictureBox
	Public WithEvents cmdCancel As System.Windows.Forms.Button
	Public WithEvents cmdOK As System.Windows.Forms.Button
	Public WithEvents mskEndDate As GXMask.GMask
	Public WithEvents mskDeliveryDate As GXMask.GMask
    Public WithEvents lblDelivery As System.Windows.Forms.Label
    Public WithEvents lblContract As System.Windows.Forms.Label
    Public WithEvents lblCardType As System.Windows.Forms.Label
    Public WithEvents lblCardSystem As System.Windows.Forms.Label
    Public WithEvents lblFavourite As System.Windows.Forms.Label
    Friend WithEvents chkBoxFavourite As System.Windows.Forms.CheckBox
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmBadgeUpdate))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.cmdUpdateCard = New System.Windows.Forms.Button
        Me.mskContractCode = New GXMask.GMask
        Me.cmdCalendarDelivery = New System.Windows.Forms.Button
        Me.cboContract = New System.Windows.Forms.ComboBox
        Me.cboCardType = New System.Windows.Forms.ComboBox
        Me.cboCardSystem = New System.Windows.Forms.ComboBox
        Me.cmdCalendarEndDate = New System.Windows.Forms.Button
        Me.picBadge = New System.Windows.Forms.PictureBox
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.cmdOK = New System.Windows.Forms.Button
        Me.mskEndDate = New GXMask.GMask
        Me.mskDeliveryDate = New GXMask.GMask
        Me.lblDelivery = New System.Windows.Forms.Label
        Me.lblContract = New System.Windows.Forms.Label
        Me.lblCardType = New System.Windows.Forms.Label
        Me.lblCardSystem = New System.Windows.Forms.Label
        Me.lblEndDate = New System.Windows.Forms.Label
        Me.lblFavourite = New System.Windows.Forms.Label
        Me.chkBoxFavourite = New System.Windows.Forms.CheckBox
        Me.cmdClient = New System.Windows.Forms.Button
        CType(Me.mskContractCode, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picBadge, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.mskEndDate, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.mskDeliveryDate, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'cmdUpdateCard
        '
        Me.cmdUpdateCard.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdUpdateCard.BackColor = System.Drawing.SystemColors.Control
        Me.cmdUpdateCard.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdUpdateCard.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdUpdateCard.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdUpdateCard.Location = New System.Drawing.Point(346, 200)
        Me.cmdUpdateCard.Name = "cmdUpdateCard"
        Me.cmdUpdateCard.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdUpdateCard.Size = New System.Drawing.Size(105, 27)
        Me.cmdUpdateCard.TabIndex = 17
        Me.cmdUpdateCard.Text = "OK et  refaire carte"
        Me.cmdUpdateCard.UseVisualStyleBackColor = True
        '
        'mskContractCode
        '
        Me.mskContractCode.BackColor = System.Drawing.SystemColors.Window
        Me.mskContractCode.BorderStyle = CType(1, Short)
        Me.mskContractCode.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.mskContractCode.FontBold = False
        Me.mskContractCode.FontSize = CType(10, Short)
        Me.mskContractCode.GEnabled = True
        Me.mskContractCode.Location = New System.Drawing.Point(179, 73)
        Me.mskContractCode.Mask = Nothing
        Me.mskContractCode.MaxLength = CType(0, Short)
        Me.mskContractCode.Name = "mskContractCode"
        Me.mskContractCode.PasswordChar = Nothing
        Me.mskContractCode.PromptInclude = False
        Me.mskContractCode.Size = New System.Drawing.Size(83, 23)
        Me.mskContractCode.TabIndex = 5
        Me.mskContractCode.UpperLower = False
        '
        'cmdCalendarDelivery
        '
        Me.cmdCalendarDelivery.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCalendarDelivery.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdCalendarDelivery.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdCalendarDelivery.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCalendarDelivery.Image = CType(resources.GetObject("cmdCalendarDelivery.Image"), System.Drawing.Image)
        Me.cmdCalendarDelivery.Location = New System.Drawing.Point(275, 129)
        Me.cmdCalendarDelivery.Name = "cmdCalendarDelivery"
        Me.cmdCalendarDelivery.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdCalendarDelivery.Size = New System.Drawing.Size(26, 26)
        Me.cmdCalendarDelivery.TabIndex = 13
        Me.cmdCalendarDelivery.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.cmdCalendarDelivery.UseVisualStyleBackColor = True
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
        Me.cboContract.Location = New System.Drawing.Point(268, 72)
        Me.cboContract.Name = "cboContract"
        Me.cboContract.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cboContract.Size = New System.Drawing.Size(223, 24)
        Me.cboContract.TabIndex = 6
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
        Me.cboCardType.Location = New System.Drawing.Point(179, 42)
        Me.cboCardType.Name = "cboCardType"
        Me.cboCardType.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cboCardType.Size = New System.Drawing.Size(312, 24)
        Me.cboCardType.TabIndex = 3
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
        Me.cboCardSystem.Location = New System.Drawing.Point(179, 12)
        Me.cboCardSystem.Name = "cboCardSystem"
        Me.cboCardSystem.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cboCardSystem.Size = New System.Drawing.Size(312, 24)
        Me.cboCardSystem.TabIndex = 1
        '
        'cmdCalendarEndDate
        '
        Me.cmdCalendarEndDate.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCalendarEndDate.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdCalendarEndDate.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdCalendarEndDate.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCalendarEndDate.Image = CType(resources.GetObject("cmdCalendarEndDate.Image"), System.Drawing.Image)
        Me.cmdCalendarEndDate.Location = New System.Drawing.Point(276, 100)
        Me.cmdCalendarEndDate.Name = "cmdCalendarEndDate"
        Me.cmdCalendarEndDate.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdCalendarEndDate.Size = New System.Drawing.Size(26, 26)
        Me.cmdCalendarEndDate.TabIndex = 10
        Me.cmdCalendarEndDate.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.cmdCalendarEndDate.UseVisualStyleBackColor = True
        '
        'picBadge
        '
        Me.picBadge.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.picBadge.BackColor = System.Drawing.SystemColors.Control
        Me.picBadge.Cursor = System.Windows.Forms.Cursors.Default
        Me.picBadge.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.picBadge.ForeColor = System.Drawing.SystemColors.WindowText
        Me.picBadge.Image = CType(resources.GetObject("picBadge.Image"), System.Drawing.Image)
        Me.picBadge.Location = New System.Drawing.Point(504, 8)
        Me.picBadge.Name = "picBadge"
        Me.picBadge.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.picBadge.Size = New System.Drawing.Size(33, 33)
        Me.picBadge.TabIndex = 0
        Me.picBadge.TabStop = False
        '
        'cmdCancel
        '
        Me.cmdCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCancel.Location = New System.Drawing.Point(457, 200)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdCancel.Size = New System.Drawing.Size(80, 27)
        Me.cmdCancel.TabIndex = 18
        Me.cmdCancel.Text = "Annuler"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'cmdOK
        '
        Me.cmdOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdOK.BackColor = System.Drawing.SystemColors.Control
        Me.cmdOK.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdOK.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdOK.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdOK.Location = New System.Drawing.Point(260, 200)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdOK.Size = New System.Drawing.Size(80, 27)
        Me.cmdOK.TabIndex = 16
        Me.cmdOK.Text = "OK"
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'mskEndDate
        '
        Me.mskEndDate.BackColor = System.Drawing.SystemColors.Window
        Me.mskEndDate.BorderStyle = CType(1, Short)
        Me.mskEndDate.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.mskEndDate.FontBold = False
        Me.mskEndDate.FontSize = CType(10, Short)
        Me.mskEndDate.GEnabled = True
        Me.mskEndDate.Location = New System.Drawing.Point(179, 102)
        Me.mskEndDate.Mask = "##/##/####"
        Me.mskEndDate.MaxLength = CType(0, Short)
        Me.mskEndDate.Name = "mskEndDate"
        Me.mskEndDate.PasswordChar = Nothing
        Me.mskEndDate.PromptInclude = True
        Me.mskEndDate.Size = New System.Drawing.Size(90, 23)
        Me.mskEndDate.TabIndex = 9
        Me.mskEndDate.UpperLower = True
        '
        'mskDeliveryDate
        '
        Me.mskDeliveryDate.BackColor = System.Drawing.SystemColors.Window
        Me.mskDeliveryDate.BorderStyle = CType(1, Short)
        Me.mskDeliveryDate.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.mskDeliveryDate.FontBold = False
        Me.mskDeliveryDate.FontSize = CType(10, Short)
        Me.mskDeliveryDate.GEnabled = True
        Me.mskDeliveryDate.Location = New System.Drawing.Point(179, 131)
        Me.mskDeliveryDate.Mask = "##/##/####"
        Me.mskDeliveryDate.MaxLength = CType(0, Short)
        Me.mskDeliveryDate.Name = "mskDeliveryDate"
        Me.mskDeliveryDate.PasswordChar = Nothing
        Me.mskDeliveryDate.PromptInclude = True
        Me.mskDeliveryDate.Size = New System.Drawing.Size(90, 23)
        Me.mskDeliveryDate.TabIndex = 12
        Me.mskDeliveryDate.UpperLower = True
        '
        'lblDelivery
        '
        Me.lblDelivery.AutoSize = True
        Me.lblDelivery.BackColor = System.Drawing.SystemColors.Control
        Me.lblDelivery.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblDelivery.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDelivery.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblDelivery.Location = New System.Drawing.Point(12, 134)
        Me.lblDelivery.Name = "lblDelivery"
        Me.lblDelivery.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblDelivery.Size = New System.Drawing.Size(59, 16)
        Me.lblDelivery.TabIndex = 11
        Me.lblDelivery.Text = "Remise :"
        '
        'lblContract
        '
        Me.lblContract.BackColor = System.Drawing.SystemColors.Control
        Me.lblContract.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblContract.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblContract.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblContract.Location = New System.Drawing.Point(12, 76)
        Me.lblContract.Name = "lblContract"
        Me.lblContract.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblContract.Size = New System.Drawing.Size(161, 17)
        Me.lblContract.TabIndex = 4
        Me.lblContract.Text = "Contract"
        '
        'lblCardType
        '
        Me.lblCardType.BackColor = System.Drawing.SystemColors.Control
        Me.lblCardType.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCardType.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCardType.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblCardType.Location = New System.Drawing.Point(12, 46)
        Me.lblCardType.Name = "lblCardType"
        Me.lblCardType.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblCardType.Size = New System.Drawing.Size(161, 17)
        Me.lblCardType.TabIndex = 2
        Me.lblCardType.Text = "Card Type"
        '
        'lblCardSystem
        '
        Me.lblCardSystem.BackColor = System.Drawing.SystemColors.Control
        Me.lblCardSystem.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCardSystem.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCardSystem.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblCardSystem.Location = New System.Drawing.Point(12, 16)
        Me.lblCardSystem.Name = "lblCardSystem"
        Me.lblCardSystem.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblCardSystem.Size = New System.Drawing.Size(161, 17)
        Me.lblCardSystem.TabIndex = 0
        Me.lblCardSystem.Text = "Card System"
        '
        'lblEndDate
        '
        Me.lblEndDate.AutoSize = True
        Me.lblEndDate.BackColor = System.Drawing.SystemColors.Control
        Me.lblEndDate.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblEndDate.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblEndDate.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblEndDate.Location = New System.Drawing.Point(12, 105)
        Me.lblEndDate.Name = "lblEndDate"
        Me.lblEndDate.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblEndDate.Size = New System.Drawing.Size(96, 16)
        Me.lblEndDate.TabIndex = 8
        Me.lblEndDate.Text = "Fin de validité :"
        '
        'lblFavourite
        '
        Me.lblFavourite.AutoSize = True
        Me.lblFavourite.BackColor = System.Drawing.SystemColors.Control
        Me.lblFavourite.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblFavourite.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFavourite.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblFavourite.Location = New System.Drawing.Point(12, 162)
        Me.lblFavourite.Name = "lblFavourite"
        Me.lblFavourite.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblFavourite.Size = New System.Drawing.Size(85, 16)
        Me.lblFavourite.TabIndex = 14
        Me.lblFavourite.Text = "Préférences :"
        '
        'chkBoxFavourite
        '
        Me.chkBoxFavourite.AutoSize = True
        Me.chkBoxFavourite.Location = New System.Drawing.Point(179, 160)
        Me.chkBoxFavourite.Name = "chkBoxFavourite"
        Me.chkBoxFavourite.Size = New System.Drawing.Size(103, 20)
        Me.chkBoxFavourite.TabIndex = 15
        Me.chkBoxFavourite.Text = "carte favorite"
        Me.chkBoxFavourite.UseVisualStyleBackColor = True
        '
        'cmdClient
        '
        Me.cmdClient.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdClient.BackColor = System.Drawing.SystemColors.Control
        Me.cmdClient.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdClient.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdClient.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdClient.Image = CType(resources.GetObject("cmdClient.Image"), System.Drawing.Image)
        Me.cmdClient.Location = New System.Drawing.Point(497, 68)
        Me.cmdClient.Name = "cmdClient"
        Me.cmdClient.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdClient.Size = New System.Drawing.Size(37, 33)
        Me.cmdClient.TabIndex = 7
        Me.cmdClient.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.cmdClient.UseVisualStyleBackColor = True
        '
        'frmBadgeUpdate
        '
        Me.AcceptButton = Me.cmdUpdateCard
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(546, 239)
        Me.Controls.Add(Me.cmdClient)
        Me.Controls.Add(Me.chkBoxFavourite)
        Me.Controls.Add(Me.lblFavourite)
        Me.Controls.Add(Me.cmdUpdateCard)
        Me.Controls.Add(Me.mskContractCode)
        Me.Controls.Add(Me.cmdCalendarDelivery)
        Me.Controls.Add(Me.cboContract)
        Me.Controls.Add(Me.cboCardType)
        Me.Controls.Add(Me.cboCardSystem)
        Me.Controls.Add(Me.cmdCalendarEndDate)
        Me.Controls.Add(Me.picBadge)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.mskEndDate)
        Me.Controls.Add(Me.mskDeliveryDate)
        Me.Controls.Add(Me.lblDelivery)
        Me.Controls.Add(Me.lblContract)
        Me.Controls.Add(Me.lblCardType)
        Me.Controls.Add(Me.lblCardSystem)
        Me.Controls.Add(Me.lblEndDate)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(3, 22)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(554, 273)
        Me.Name = "frmBadgeUpdate"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        CType(Me.mskContractCode, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picBadge, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.mskEndDate, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.mskDeliveryDate, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

	End Sub
    Public WithEvents lblEndDate As System.Windows.Forms.Label
    Public WithEvents cmdClient As System.Windows.Forms.Button
#End Region
End Class
