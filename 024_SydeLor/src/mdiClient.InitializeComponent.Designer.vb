Partial Friend Class mdiClient
	Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container()
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(mdiClient))
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
		Me.picICOClient = New System.Windows.Forms.PictureBox
		Me.fraExternalRef = New System.Windows.Forms.GroupBox
		Me.Picture1 = New System.Windows.Forms.PictureBox
		Me.lblCRef = New System.Windows.Forms.Label
		Me.lblCRefValue = New System.Windows.Forms.Label
		Me.fraCode = New System.Windows.Forms.GroupBox
		Me.picContract = New System.Windows.Forms.PictureBox
		Me.lblCode = New System.Windows.Forms.Label
		Me.lblCodeValue = New System.Windows.Forms.Label
		Me.cmdOK = New System.Windows.Forms.Button
		Me.cmdCancel = New System.Windows.Forms.Button
		Me.cmdHelp = New System.Windows.Forms.Button
		Me.SSTab = New System.Windows.Forms.TabControl
		Me._SSTab_TabPage0 = New System.Windows.Forms.TabPage
		Me.fraCaracteristiques = New System.Windows.Forms.Panel
		Me.grpMailing = New System.Windows.Forms.GroupBox
		Me.chkThirdPartMailing = New System.Windows.Forms.CheckBox
		Me.chkCommercialMailing = New System.Windows.Forms.CheckBox
		Me.chkMailing = New System.Windows.Forms.CheckBox
		Me.fraSexe = New System.Windows.Forms.GroupBox
		Me.optMasculin = New System.Windows.Forms.RadioButton
		Me.optFeminin = New System.Windows.Forms.RadioButton
		Me.Panel13 = New System.Windows.Forms.Panel
		Me.cmdCapture = New System.Windows.Forms.Button
		Me.picClient = New System.Windows.Forms.PictureBox
		Me.TableLayoutPanel2 = New System.Windows.Forms.TableLayoutPanel
		Me.Panel5 = New System.Windows.Forms.Panel
		Me.mskTel = New GXMask.GMask
		Me.lblTel = New System.Windows.Forms.Label
		Me.Panel16 = New System.Windows.Forms.Panel
		Me.GComboHeading = New GXCombo.GCombo
		Me.lblHeading = New System.Windows.Forms.Label
		Me.Panel6 = New System.Windows.Forms.Panel
		Me.mskMobil = New GXMask.GMask
		Me.lblMobil = New System.Windows.Forms.Label
		Me.Panel17 = New System.Windows.Forms.Panel
		Me.lblBirthDate = New System.Windows.Forms.Label
		Me.mskBirthDate = New GXMask.GMask
		Me.Panel7 = New System.Windows.Forms.Panel
		Me.mskFax = New GXMask.GMask
		Me.lblFax = New System.Windows.Forms.Label
		Me.Panel15 = New System.Windows.Forms.Panel
		Me.lblNationality = New System.Windows.Forms.Label
		Me.GComboNationality = New GXCombo.GCombo
		Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel
		Me.Panel1 = New System.Windows.Forms.Panel
		Me.GComboCC = New GXCombo.GCombo
		Me.lblCC = New System.Windows.Forms.Label
		Me.Panel2 = New System.Windows.Forms.Panel
		Me.GComboCType = New GXCombo.GCombo
		Me.lblCustomerType = New System.Windows.Forms.Label
		Me.Panel4 = New System.Windows.Forms.Panel
		Me.mskSurname = New GXMask.GMask
		Me.lblSurname = New System.Windows.Forms.Label
		Me.Panel3 = New System.Windows.Forms.Panel
		Me.mskName = New GXMask.GMask
		Me.lblName = New System.Windows.Forms.Label
		Me.fraAd = New System.Windows.Forms.GroupBox
		Me.TableLayoutPanel4 = New System.Windows.Forms.TableLayoutPanel
		Me.Panel8 = New System.Windows.Forms.Panel
		Me.mskPost = New GXMask.GMask
		Me.lblPost = New System.Windows.Forms.Label
		Me.Panel9 = New System.Windows.Forms.Panel
		Me.mskTown = New GXMask.GMask
		Me.lblTown = New System.Windows.Forms.Label
		Me.Panel10 = New System.Windows.Forms.Panel
		Me.GComboCountry = New GXCombo.GCombo
		Me.lblCountry = New System.Windows.Forms.Label
		Me.mskAd1 = New GXMask.GMask
		Me.mskAd2 = New GXMask.GMask
		Me.mskAd3 = New GXMask.GMask
		Me.chkNPAI = New System.Windows.Forms.CheckBox
		Me.mskAd4 = New GXMask.GMask
		Me.mskMail = New GXMask.GMask
		Me.lblMail = New System.Windows.Forms.Label
		Me._SSTab_TabPage1 = New System.Windows.Forms.TabPage
		Me.fraIdentity = New System.Windows.Forms.GroupBox
		Me.TableLayoutPanel5 = New System.Windows.Forms.TableLayoutPanel
		Me.Panel11 = New System.Windows.Forms.Panel
		Me.GComboIdentity = New GXCombo.GCombo
		Me.lblIdentityType = New System.Windows.Forms.Label
		Me.Panel12 = New System.Windows.Forms.Panel
		Me.GMaskIdentityNum = New GXMask.GMask
		Me.lblIdentityNum = New System.Windows.Forms.Label
		Me.mskComment = New System.Windows.Forms.TextBox
		Me.lblComment = New System.Windows.Forms.Label
		Me._SSTab_TabPage2 = New System.Windows.Forms.TabPage
		Me.TDBGridHisto = New C1.Win.C1TrueDBGrid.C1TrueDBGrid
		Me.optMoreCard = New System.Windows.Forms.RadioButton
		Me.optOneCard = New System.Windows.Forms.RadioButton
		Me.FlowLayoutPanelCards = New System.Windows.Forms.FlowLayoutPanel
		Me.cmdDelete = New System.Windows.Forms.Button
		Me.cmdBlock = New System.Windows.Forms.Button
		Me.cmdUpdate = New System.Windows.Forms.Button
		Me.cmdAllocate = New System.Windows.Forms.Button
		Me.cmdCreate = New System.Windows.Forms.Button
		Me.cmdClone = New System.Windows.Forms.Button
		Me._SSTab_TabPage3 = New System.Windows.Forms.TabPage
		Me.cmdSendPhotoControl = New System.Windows.Forms.Button
		Me.lblTTC = New System.Windows.Forms.Label
		Me.lblHT = New System.Windows.Forms.Label
		Me.lblTTCValue = New System.Windows.Forms.Label
		Me.lblTHValue = New System.Windows.Forms.Label
		Me.lblTVA = New System.Windows.Forms.Label
		Me.lblTVAValue = New System.Windows.Forms.Label
		Me.lblAccDate = New System.Windows.Forms.Label
		Me.lblOpeDate = New System.Windows.Forms.Label
		Me.lblNumCard = New System.Windows.Forms.Label
		Me.GEcboTaxCrit = New GXECombo.GECombo
		Me.GComboTax = New GXCombo.GCombo
		Me.GEcboAccCrit = New GXECombo.GECombo
		Me.mskOpeDate = New GXMask.GMask
		Me.mskAccDate = New GXMask.GMask
		Me.TDBGridSale = New C1.Win.C1TrueDBGrid.C1TrueDBGrid
		Me.GEcboOpeCrit = New GXECombo.GECombo
		Me.cmdList = New System.Windows.Forms.Button
		Me.cmdClean = New System.Windows.Forms.Button
		Me.cboNumBadge = New AxMSComctlLib.AxImageCombo
		Me.ImageList1 = New AxMSComctlLib.AxImageList
		Me._SSTab_TabPage4 = New System.Windows.Forms.TabPage
		Me.WebBrowser1 = New System.Windows.Forms.WebBrowser
		Me.lblSerialNum = New System.Windows.Forms.Label
		Me.lblNumCtrl = New System.Windows.Forms.Label
		Me.lblCashdesk = New System.Windows.Forms.Label
		Me.mskCashdesk = New GXMask.GMask
		Me.fraPeriod = New System.Windows.Forms.GroupBox
		Me.cmdUsing = New System.Windows.Forms.Button
		Me.cmdPeriod = New System.Windows.Forms.Button
		Me.mskDateDeb = New GXMask.GMask
		Me.mskDateEnd = New GXMask.GMask
		Me.lblDeb = New System.Windows.Forms.Label
		Me.lblEnd = New System.Windows.Forms.Label
		Me.cmdConso = New System.Windows.Forms.Button
		Me.mskNumCtrl = New GXMask.GMask
		Me.cboNumCard = New AxMSComctlLib.AxImageCombo
		Me._SSTab_TabPage5 = New System.Windows.Forms.TabPage
		Me.lblMOpeDate = New System.Windows.Forms.Label
		Me.TDBGridMiles = New C1.Win.C1TrueDBGrid.C1TrueDBGrid
		Me.lblMiles = New System.Windows.Forms.Label
		Me.lblMilesValue = New System.Windows.Forms.Label
		Me.mskMOpeDate = New GXMask.GMask
		Me.GEcboMOpeCrit = New GXECombo.GECombo
		Me.cmdMList = New System.Windows.Forms.Button
		Me.cmdMClean = New System.Windows.Forms.Button
		Me.ImgListBlocking = New System.Windows.Forms.ImageList(Me.components)
		Me.ImgListFavourite = New System.Windows.Forms.ImageList(Me.components)
		CType(Me.picICOClient, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.fraExternalRef.SuspendLayout()
		CType(Me.Picture1, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.fraCode.SuspendLayout()
		CType(Me.picContract, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.SSTab.SuspendLayout()
		Me._SSTab_TabPage0.SuspendLayout()
		Me.fraCaracteristiques.SuspendLayout()
		Me.grpMailing.SuspendLayout()
		Me.fraSexe.SuspendLayout()
		Me.Panel13.SuspendLayout()
		CType(Me.picClient, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.TableLayoutPanel2.SuspendLayout()
		Me.Panel5.SuspendLayout()
		CType(Me.mskTel, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.Panel16.SuspendLayout()
		CType(Me.GComboHeading, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.Panel6.SuspendLayout()
		CType(Me.mskMobil, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.Panel17.SuspendLayout()
		CType(Me.mskBirthDate, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.Panel7.SuspendLayout()
		CType(Me.mskFax, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.Panel15.SuspendLayout()
		CType(Me.GComboNationality, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.TableLayoutPanel1.SuspendLayout()
		Me.Panel1.SuspendLayout()
		CType(Me.GComboCC, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.Panel2.SuspendLayout()
		CType(Me.GComboCType, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.Panel4.SuspendLayout()
		CType(Me.mskSurname, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.Panel3.SuspendLayout()
		CType(Me.mskName, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.fraAd.SuspendLayout()
		Me.TableLayoutPanel4.SuspendLayout()
		Me.Panel8.SuspendLayout()
		CType(Me.mskPost, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.Panel9.SuspendLayout()
		CType(Me.mskTown, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.Panel10.SuspendLayout()
		CType(Me.GComboCountry, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.mskAd1, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.mskAd2, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.mskAd3, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.mskAd4, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.mskMail, System.ComponentModel.ISupportInitialize).BeginInit()
		Me._SSTab_TabPage1.SuspendLayout()
		Me.fraIdentity.SuspendLayout()
		Me.TableLayoutPanel5.SuspendLayout()
		Me.Panel11.SuspendLayout()
		CType(Me.GComboIdentity, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.Panel12.SuspendLayout()
		CType(Me.GMaskIdentityNum, System.ComponentModel.ISupportInitialize).BeginInit()
		Me._SSTab_TabPage2.SuspendLayout()
		CType(Me.TDBGridHisto, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.FlowLayoutPanelCards.SuspendLayout()
		Me._SSTab_TabPage3.SuspendLayout()
		CType(Me.GEcboTaxCrit, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.GComboTax, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.GEcboAccCrit, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.mskOpeDate, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.mskAccDate, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.TDBGridSale, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.GEcboOpeCrit, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.cboNumBadge, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.ImageList1, System.ComponentModel.ISupportInitialize).BeginInit()
		Me._SSTab_TabPage4.SuspendLayout()
		CType(Me.mskCashdesk, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.fraPeriod.SuspendLayout()
		CType(Me.mskDateDeb, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.mskDateEnd, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.mskNumCtrl, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.cboNumCard, System.ComponentModel.ISupportInitialize).BeginInit()
		Me._SSTab_TabPage5.SuspendLayout()
		CType(Me.TDBGridMiles, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.mskMOpeDate, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.GEcboMOpeCrit, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.SuspendLayout()
		'
		'picICOClient
		'
		Me.picICOClient.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.picICOClient.BackColor = System.Drawing.SystemColors.Control
		Me.picICOClient.Cursor = System.Windows.Forms.Cursors.Default
		Me.picICOClient.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.picICOClient.ForeColor = System.Drawing.SystemColors.WindowText
		Me.picICOClient.Image = CType(resources.GetObject("picICOClient.Image"), System.Drawing.Image)
		Me.picICOClient.Location = New System.Drawing.Point(753, 11)
		Me.picICOClient.Name = "picICOClient"
		Me.picICOClient.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.picICOClient.Size = New System.Drawing.Size(33, 33)
		Me.picICOClient.TabIndex = 96
		Me.picICOClient.TabStop = False
		'
		'fraExternalRef
		'
		Me.fraExternalRef.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.fraExternalRef.BackColor = System.Drawing.SystemColors.Control
		Me.fraExternalRef.Controls.Add(Me.Picture1)
		Me.fraExternalRef.Controls.Add(Me.lblCRef)
		Me.fraExternalRef.Controls.Add(Me.lblCRefValue)
		Me.fraExternalRef.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.fraExternalRef.Location = New System.Drawing.Point(288, 0)
		Me.fraExternalRef.Name = "fraExternalRef"
		Me.fraExternalRef.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.fraExternalRef.Size = New System.Drawing.Size(504, 47)
		Me.fraExternalRef.TabIndex = 1
		Me.fraExternalRef.TabStop = False
		Me.fraExternalRef.UseCompatibleTextRendering = True
		'
		'Picture1
		'
		Me.Picture1.BackColor = System.Drawing.SystemColors.Control
		Me.Picture1.Cursor = System.Windows.Forms.Cursors.Default
		Me.Picture1.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Picture1.ForeColor = System.Drawing.SystemColors.WindowText
		Me.Picture1.Location = New System.Drawing.Point(728, 12)
		Me.Picture1.Name = "Picture1"
		Me.Picture1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Picture1.Size = New System.Drawing.Size(33, 31)
		Me.Picture1.TabIndex = 95
		Me.Picture1.TabStop = False
		'
		'lblCRef
		'
		Me.lblCRef.AutoSize = True
		Me.lblCRef.BackColor = System.Drawing.SystemColors.Control
		Me.lblCRef.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblCRef.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblCRef.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblCRef.Location = New System.Drawing.Point(26, 20)
		Me.lblCRef.Name = "lblCRef"
		Me.lblCRef.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblCRef.Size = New System.Drawing.Size(105, 13)
		Me.lblCRef.TabIndex = 0
		Me.lblCRef.Text = "Référence externe :"
		'
		'lblCRefValue
		'
		Me.lblCRefValue.AutoSize = True
		Me.lblCRefValue.BackColor = System.Drawing.SystemColors.Control
		Me.lblCRefValue.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblCRefValue.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblCRefValue.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.lblCRefValue.Location = New System.Drawing.Point(158, 21)
		Me.lblCRefValue.Name = "lblCRefValue"
		Me.lblCRefValue.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblCRefValue.Size = New System.Drawing.Size(91, 14)
		Me.lblCRefValue.TabIndex = 1
		Me.lblCRefValue.Text = "lblCRefValue"
		'
		'fraCode
		'
		Me.fraCode.BackColor = System.Drawing.SystemColors.Control
		Me.fraCode.Controls.Add(Me.picContract)
		Me.fraCode.Controls.Add(Me.lblCode)
		Me.fraCode.Controls.Add(Me.lblCodeValue)
		Me.fraCode.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.fraCode.Location = New System.Drawing.Point(9, 0)
		Me.fraCode.Name = "fraCode"
		Me.fraCode.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.fraCode.Size = New System.Drawing.Size(274, 47)
		Me.fraCode.TabIndex = 0
		Me.fraCode.TabStop = False
		Me.fraCode.Text = "Identification"
		Me.fraCode.UseCompatibleTextRendering = True
		'
		'picContract
		'
		Me.picContract.BackColor = System.Drawing.SystemColors.Control
		Me.picContract.Cursor = System.Windows.Forms.Cursors.Default
		Me.picContract.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.picContract.ForeColor = System.Drawing.SystemColors.WindowText
		Me.picContract.Location = New System.Drawing.Point(728, 12)
		Me.picContract.Name = "picContract"
		Me.picContract.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.picContract.Size = New System.Drawing.Size(33, 31)
		Me.picContract.TabIndex = 91
		Me.picContract.TabStop = False
		'
		'lblCode
		'
		Me.lblCode.AutoSize = True
		Me.lblCode.BackColor = System.Drawing.SystemColors.Control
		Me.lblCode.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblCode.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblCode.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblCode.Location = New System.Drawing.Point(40, 21)
		Me.lblCode.Name = "lblCode"
		Me.lblCode.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblCode.Size = New System.Drawing.Size(39, 13)
		Me.lblCode.TabIndex = 0
		Me.lblCode.Text = "Code :"
		'
		'lblCodeValue
		'
		Me.lblCodeValue.AutoSize = True
		Me.lblCodeValue.BackColor = System.Drawing.SystemColors.Control
		Me.lblCodeValue.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblCodeValue.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblCodeValue.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.lblCodeValue.Location = New System.Drawing.Point(89, 21)
		Me.lblCodeValue.Name = "lblCodeValue"
		Me.lblCodeValue.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblCodeValue.Size = New System.Drawing.Size(91, 14)
		Me.lblCodeValue.TabIndex = 1
		Me.lblCodeValue.Text = "lblCodeValue"
		'
		'cmdOK
		'
		Me.cmdOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.cmdOK.BackColor = System.Drawing.SystemColors.Control
		Me.cmdOK.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdOK.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdOK.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdOK.Location = New System.Drawing.Point(541, 523)
		Me.cmdOK.Name = "cmdOK"
		Me.cmdOK.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdOK.Size = New System.Drawing.Size(80, 27)
		Me.cmdOK.TabIndex = 3
		Me.cmdOK.Text = "cmdOK"
		Me.cmdOK.UseVisualStyleBackColor = True
		'
		'cmdCancel
		'
		Me.cmdCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
		Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
		Me.cmdCancel.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdCancel.Location = New System.Drawing.Point(628, 523)
		Me.cmdCancel.Name = "cmdCancel"
		Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdCancel.Size = New System.Drawing.Size(80, 27)
		Me.cmdCancel.TabIndex = 4
		Me.cmdCancel.Text = "cmdCancel"
		Me.cmdCancel.UseVisualStyleBackColor = True
		'
		'cmdHelp
		'
		Me.cmdHelp.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.cmdHelp.BackColor = System.Drawing.SystemColors.Control
		Me.cmdHelp.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdHelp.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdHelp.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdHelp.Location = New System.Drawing.Point(715, 523)
		Me.cmdHelp.Name = "cmdHelp"
		Me.cmdHelp.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdHelp.Size = New System.Drawing.Size(80, 27)
		Me.cmdHelp.TabIndex = 5
		Me.cmdHelp.Text = "cmdHelp"
		Me.cmdHelp.UseVisualStyleBackColor = True
		'
		'SSTab
		'
		Me.SSTab.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.SSTab.Controls.Add(Me._SSTab_TabPage0)
		Me.SSTab.Controls.Add(Me._SSTab_TabPage1)
		Me.SSTab.Controls.Add(Me._SSTab_TabPage2)
		Me.SSTab.Controls.Add(Me._SSTab_TabPage3)
		Me.SSTab.Controls.Add(Me._SSTab_TabPage4)
		Me.SSTab.Controls.Add(Me._SSTab_TabPage5)
		Me.SSTab.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.SSTab.ItemSize = New System.Drawing.Size(42, 18)
		Me.SSTab.Location = New System.Drawing.Point(8, 56)
		Me.SSTab.Name = "SSTab"
		Me.SSTab.SelectedIndex = 0
		Me.SSTab.Size = New System.Drawing.Size(788, 461)
		Me.SSTab.TabIndex = 2
		'
		'_SSTab_TabPage0
		'
		Me._SSTab_TabPage0.BackColor = System.Drawing.SystemColors.Control
		Me._SSTab_TabPage0.Controls.Add(Me.fraCaracteristiques)
		Me._SSTab_TabPage0.Location = New System.Drawing.Point(4, 22)
		Me._SSTab_TabPage0.Name = "_SSTab_TabPage0"
		Me._SSTab_TabPage0.Size = New System.Drawing.Size(780, 435)
		Me._SSTab_TabPage0.TabIndex = 0
		Me._SSTab_TabPage0.Text = "&1- Caractéristiques"
		'
		'fraCaracteristiques
		'
		Me.fraCaracteristiques.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.fraCaracteristiques.BackColor = System.Drawing.SystemColors.Control
		Me.fraCaracteristiques.Controls.Add(Me.grpMailing)
		Me.fraCaracteristiques.Controls.Add(Me.fraSexe)
		Me.fraCaracteristiques.Controls.Add(Me.Panel13)
		Me.fraCaracteristiques.Controls.Add(Me.TableLayoutPanel2)
		Me.fraCaracteristiques.Controls.Add(Me.TableLayoutPanel1)
		Me.fraCaracteristiques.Controls.Add(Me.fraAd)
		Me.fraCaracteristiques.Controls.Add(Me.mskMail)
		Me.fraCaracteristiques.Controls.Add(Me.lblMail)
		Me.fraCaracteristiques.Cursor = System.Windows.Forms.Cursors.Default
		Me.fraCaracteristiques.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.fraCaracteristiques.ForeColor = System.Drawing.SystemColors.ControlText
		Me.fraCaracteristiques.Location = New System.Drawing.Point(3, 6)
		Me.fraCaracteristiques.Margin = New System.Windows.Forms.Padding(0)
		Me.fraCaracteristiques.Name = "fraCaracteristiques"
		Me.fraCaracteristiques.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.fraCaracteristiques.Size = New System.Drawing.Size(773, 418)
		Me.fraCaracteristiques.TabIndex = 0
		Me.fraCaracteristiques.Text = "Frame1"
		'
		'grpMailing
		'
		Me.grpMailing.Controls.Add(Me.chkThirdPartMailing)
		Me.grpMailing.Controls.Add(Me.chkCommercialMailing)
		Me.grpMailing.Controls.Add(Me.chkMailing)
		Me.grpMailing.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.grpMailing.Location = New System.Drawing.Point(3, 165)
		Me.grpMailing.Name = "grpMailing"
		Me.grpMailing.Size = New System.Drawing.Size(589, 48)
		Me.grpMailing.TabIndex = 8
		Me.grpMailing.TabStop = False
		Me.grpMailing.Text = "Mailing"
		'
		'chkThirdPartMailing
		'
		Me.chkThirdPartMailing.AutoSize = True
		Me.chkThirdPartMailing.Location = New System.Drawing.Point(363, 20)
		Me.chkThirdPartMailing.Name = "chkThirdPartMailing"
		Me.chkThirdPartMailing.Size = New System.Drawing.Size(151, 17)
		Me.chkThirdPartMailing.TabIndex = 4
		Me.chkThirdPartMailing.Text = "Communication a des tiers"
		Me.chkThirdPartMailing.UseVisualStyleBackColor = True
		'
		'chkCommercialMailing
		'
		Me.chkCommercialMailing.AutoSize = True
		Me.chkCommercialMailing.Location = New System.Drawing.Point(173, 20)
		Me.chkCommercialMailing.Name = "chkCommercialMailing"
		Me.chkCommercialMailing.Size = New System.Drawing.Size(176, 17)
		Me.chkCommercialMailing.TabIndex = 3
		Me.chkCommercialMailing.Text = "Offres commerciales autorisées"
		Me.chkCommercialMailing.UseVisualStyleBackColor = True
		'
		'chkMailing
		'
		Me.chkMailing.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.chkMailing.AutoSize = True
		Me.chkMailing.BackColor = System.Drawing.SystemColors.Control
		Me.chkMailing.Cursor = System.Windows.Forms.Cursors.Default
		Me.chkMailing.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.chkMailing.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkMailing.Location = New System.Drawing.Point(3, 20)
		Me.chkMailing.Name = "chkMailing"
		Me.chkMailing.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.chkMailing.Size = New System.Drawing.Size(140, 17)
		Me.chkMailing.TabIndex = 2
		Me.chkMailing.Text = "Informations autorisées"
		Me.chkMailing.UseVisualStyleBackColor = False
		'
		'fraSexe
		'
		Me.fraSexe.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.fraSexe.BackColor = System.Drawing.SystemColors.Control
		Me.fraSexe.Controls.Add(Me.optMasculin)
		Me.fraSexe.Controls.Add(Me.optFeminin)
		Me.fraSexe.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.fraSexe.Location = New System.Drawing.Point(605, 122)
		Me.fraSexe.Name = "fraSexe"
		Me.fraSexe.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.fraSexe.Size = New System.Drawing.Size(160, 39)
		Me.fraSexe.TabIndex = 3
		Me.fraSexe.TabStop = False
		Me.fraSexe.Text = "Genre"
		Me.fraSexe.UseCompatibleTextRendering = True
		'
		'optMasculin
		'
		Me.optMasculin.BackColor = System.Drawing.SystemColors.Control
		Me.optMasculin.Cursor = System.Windows.Forms.Cursors.Default
		Me.optMasculin.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.optMasculin.ForeColor = System.Drawing.SystemColors.ControlText
		Me.optMasculin.Location = New System.Drawing.Point(87, 18)
		Me.optMasculin.Name = "optMasculin"
		Me.optMasculin.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.optMasculin.Size = New System.Drawing.Size(69, 16)
		Me.optMasculin.TabIndex = 1
		Me.optMasculin.TabStop = True
		Me.optMasculin.Text = "&Masculin"
		Me.optMasculin.UseVisualStyleBackColor = False
		'
		'optFeminin
		'
		Me.optFeminin.BackColor = System.Drawing.SystemColors.Control
		Me.optFeminin.Cursor = System.Windows.Forms.Cursors.Default
		Me.optFeminin.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.optFeminin.ForeColor = System.Drawing.SystemColors.ControlText
		Me.optFeminin.Location = New System.Drawing.Point(8, 18)
		Me.optFeminin.Name = "optFeminin"
		Me.optFeminin.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.optFeminin.Size = New System.Drawing.Size(67, 16)
		Me.optFeminin.TabIndex = 0
		Me.optFeminin.TabStop = True
		Me.optFeminin.Text = "&Féminin"
		Me.optFeminin.UseVisualStyleBackColor = False
		'
		'Panel13
		'
		Me.Panel13.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.Panel13.Controls.Add(Me.cmdCapture)
		Me.Panel13.Controls.Add(Me.picClient)
		Me.Panel13.Location = New System.Drawing.Point(604, 179)
		Me.Panel13.Name = "Panel13"
		Me.Panel13.Size = New System.Drawing.Size(165, 230)
		Me.Panel13.TabIndex = 7
		'
		'cmdCapture
		'
		Me.cmdCapture.BackColor = System.Drawing.SystemColors.Control
		Me.cmdCapture.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdCapture.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdCapture.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdCapture.Location = New System.Drawing.Point(1, 200)
		Me.cmdCapture.Name = "cmdCapture"
		Me.cmdCapture.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdCapture.Size = New System.Drawing.Size(160, 27)
		Me.cmdCapture.TabIndex = 0
		Me.cmdCapture.Text = "cmdCapture"
		Me.cmdCapture.UseVisualStyleBackColor = True
		'
		'picClient
		'
		Me.picClient.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.picClient.Cursor = System.Windows.Forms.Cursors.Default
		Me.picClient.Location = New System.Drawing.Point(1, 0)
		Me.picClient.Name = "picClient"
		Me.picClient.Size = New System.Drawing.Size(160, 183)
		Me.picClient.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
		Me.picClient.TabIndex = 43
		Me.picClient.TabStop = False
		'
		'TableLayoutPanel2
		'
		Me.TableLayoutPanel2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.TableLayoutPanel2.ColumnCount = 3
		Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.0!))
		Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.0!))
		Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 34.0!))
		Me.TableLayoutPanel2.Controls.Add(Me.Panel5, 0, 1)
		Me.TableLayoutPanel2.Controls.Add(Me.Panel16, 2, 0)
		Me.TableLayoutPanel2.Controls.Add(Me.Panel6, 1, 1)
		Me.TableLayoutPanel2.Controls.Add(Me.Panel17, 0, 0)
		Me.TableLayoutPanel2.Controls.Add(Me.Panel7, 2, 1)
		Me.TableLayoutPanel2.Controls.Add(Me.Panel15, 1, 0)
		Me.TableLayoutPanel2.Location = New System.Drawing.Point(3, 55)
		Me.TableLayoutPanel2.Margin = New System.Windows.Forms.Padding(0)
		Me.TableLayoutPanel2.Name = "TableLayoutPanel2"
		Me.TableLayoutPanel2.RowCount = 2
		Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
		Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
		Me.TableLayoutPanel2.Size = New System.Drawing.Size(767, 57)
		Me.TableLayoutPanel2.TabIndex = 1
		'
		'Panel5
		'
		Me.Panel5.Controls.Add(Me.mskTel)
		Me.Panel5.Controls.Add(Me.lblTel)
		Me.Panel5.Dock = System.Windows.Forms.DockStyle.Fill
		Me.Panel5.Location = New System.Drawing.Point(0, 28)
		Me.Panel5.Margin = New System.Windows.Forms.Padding(0)
		Me.Panel5.Name = "Panel5"
		Me.Panel5.Size = New System.Drawing.Size(253, 29)
		Me.Panel5.TabIndex = 3
		'
		'mskTel
		'
		Me.mskTel.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.mskTel.BackColor = System.Drawing.SystemColors.Window
		Me.mskTel.BorderStyle = CType(1, Short)
		Me.mskTel.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.mskTel.FontBold = False
		Me.mskTel.FontSize = CType(8, Short)
		Me.mskTel.GEnabled = True
		Me.mskTel.Location = New System.Drawing.Point(62, 3)
		Me.mskTel.Mask = Nothing
		Me.mskTel.MaxLength = CType(64, Short)
		Me.mskTel.Name = "mskTel"
		Me.mskTel.PasswordChar = ""
		Me.mskTel.PromptInclude = False
		Me.mskTel.Size = New System.Drawing.Size(188, 20)
		Me.mskTel.TabIndex = 1
		Me.mskTel.UpperLower = True
		'
		'lblTel
		'
		Me.lblTel.AutoSize = True
		Me.lblTel.BackColor = System.Drawing.SystemColors.Control
		Me.lblTel.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblTel.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblTel.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblTel.Location = New System.Drawing.Point(1, 6)
		Me.lblTel.Name = "lblTel"
		Me.lblTel.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblTel.Size = New System.Drawing.Size(28, 13)
		Me.lblTel.TabIndex = 0
		Me.lblTel.Text = "Tel :"
		'
		'Panel16
		'
		Me.Panel16.Controls.Add(Me.GComboHeading)
		Me.Panel16.Controls.Add(Me.lblHeading)
		Me.Panel16.Dock = System.Windows.Forms.DockStyle.Fill
		Me.Panel16.Location = New System.Drawing.Point(506, 0)
		Me.Panel16.Margin = New System.Windows.Forms.Padding(0)
		Me.Panel16.Name = "Panel16"
		Me.Panel16.Size = New System.Drawing.Size(261, 28)
		Me.Panel16.TabIndex = 2
		'
		'GComboHeading
		'
		Me.GComboHeading.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.GComboHeading.BackColor = System.Drawing.SystemColors.Window
		Me.GComboHeading.BoundColumn = Nothing
		Me.GComboHeading.BoundText = ""
		Me.GComboHeading.DSN = Nothing
		Me.GComboHeading.FontSize = CType(8, Short)
		Me.GComboHeading.GEnabled = True
		Me.GComboHeading.ListField = Nothing
		Me.GComboHeading.Location = New System.Drawing.Point(62, 3)
		Me.GComboHeading.Margin = New System.Windows.Forms.Padding(0)
		Me.GComboHeading.Mask = Nothing
		Me.GComboHeading.MaxLength = CType(5, Short)
		Me.GComboHeading.Name = "GComboHeading"
		Me.GComboHeading.SelectedIndex = -1
		Me.GComboHeading.Size = New System.Drawing.Size(194, 25)
		Me.GComboHeading.SQL = Nothing
		Me.GComboHeading.TabIndex = 1
		Me.GComboHeading.Tabul = True
		Me.GComboHeading.TextProportion = 0.28
		Me.GComboHeading.UpperLower = False
		Me.GComboHeading.VisibleText = True
		'
		'lblHeading
		'
		Me.lblHeading.AutoSize = True
		Me.lblHeading.BackColor = System.Drawing.SystemColors.Control
		Me.lblHeading.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblHeading.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblHeading.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblHeading.Location = New System.Drawing.Point(1, 6)
		Me.lblHeading.Name = "lblHeading"
		Me.lblHeading.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblHeading.Size = New System.Drawing.Size(48, 13)
		Me.lblHeading.TabIndex = 0
		Me.lblHeading.Text = "Intitulé :"
		'
		'Panel6
		'
		Me.Panel6.Controls.Add(Me.mskMobil)
		Me.Panel6.Controls.Add(Me.lblMobil)
		Me.Panel6.Dock = System.Windows.Forms.DockStyle.Fill
		Me.Panel6.Location = New System.Drawing.Point(253, 28)
		Me.Panel6.Margin = New System.Windows.Forms.Padding(0)
		Me.Panel6.Name = "Panel6"
		Me.Panel6.Size = New System.Drawing.Size(253, 29)
		Me.Panel6.TabIndex = 4
		'
		'mskMobil
		'
		Me.mskMobil.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.mskMobil.BackColor = System.Drawing.SystemColors.Window
		Me.mskMobil.BorderStyle = CType(1, Short)
		Me.mskMobil.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.mskMobil.FontBold = False
		Me.mskMobil.FontSize = CType(8, Short)
		Me.mskMobil.GEnabled = True
		Me.mskMobil.Location = New System.Drawing.Point(89, 3)
		Me.mskMobil.Mask = Nothing
		Me.mskMobil.MaxLength = CType(64, Short)
		Me.mskMobil.Name = "mskMobil"
		Me.mskMobil.PasswordChar = ""
		Me.mskMobil.PromptInclude = False
		Me.mskMobil.Size = New System.Drawing.Size(159, 20)
		Me.mskMobil.TabIndex = 1
		Me.mskMobil.UpperLower = True
		'
		'lblMobil
		'
		Me.lblMobil.AutoSize = True
		Me.lblMobil.BackColor = System.Drawing.SystemColors.Control
		Me.lblMobil.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblMobil.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblMobil.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblMobil.Location = New System.Drawing.Point(3, 6)
		Me.lblMobil.Name = "lblMobil"
		Me.lblMobil.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblMobil.Size = New System.Drawing.Size(71, 13)
		Me.lblMobil.TabIndex = 0
		Me.lblMobil.Text = "Tel portable :"
		'
		'Panel17
		'
		Me.Panel17.Controls.Add(Me.lblBirthDate)
		Me.Panel17.Controls.Add(Me.mskBirthDate)
		Me.Panel17.Dock = System.Windows.Forms.DockStyle.Fill
		Me.Panel17.Location = New System.Drawing.Point(0, 0)
		Me.Panel17.Margin = New System.Windows.Forms.Padding(0)
		Me.Panel17.Name = "Panel17"
		Me.Panel17.Size = New System.Drawing.Size(253, 28)
		Me.Panel17.TabIndex = 0
		'
		'lblBirthDate
		'
		Me.lblBirthDate.AutoSize = True
		Me.lblBirthDate.BackColor = System.Drawing.SystemColors.Control
		Me.lblBirthDate.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblBirthDate.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblBirthDate.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblBirthDate.Location = New System.Drawing.Point(1, 6)
		Me.lblBirthDate.Name = "lblBirthDate"
		Me.lblBirthDate.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblBirthDate.Size = New System.Drawing.Size(102, 13)
		Me.lblBirthDate.TabIndex = 0
		Me.lblBirthDate.Text = "Date de naissance :"
		'
		'mskBirthDate
		'
		Me.mskBirthDate.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.mskBirthDate.BackColor = System.Drawing.SystemColors.Window
		Me.mskBirthDate.BorderStyle = CType(1, Short)
		Me.mskBirthDate.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.mskBirthDate.FontBold = False
		Me.mskBirthDate.FontSize = CType(8, Short)
		Me.mskBirthDate.GEnabled = True
		Me.mskBirthDate.Location = New System.Drawing.Point(141, 3)
		Me.mskBirthDate.Mask = "##/##/####"
		Me.mskBirthDate.MaxLength = CType(32, Short)
		Me.mskBirthDate.Name = "mskBirthDate"
		Me.mskBirthDate.PasswordChar = ""
		Me.mskBirthDate.PromptInclude = True
		Me.mskBirthDate.Size = New System.Drawing.Size(109, 20)
		Me.mskBirthDate.TabIndex = 1
		Me.mskBirthDate.UpperLower = True
		'
		'Panel7
		'
		Me.Panel7.Controls.Add(Me.mskFax)
		Me.Panel7.Controls.Add(Me.lblFax)
		Me.Panel7.Dock = System.Windows.Forms.DockStyle.Fill
		Me.Panel7.Location = New System.Drawing.Point(506, 28)
		Me.Panel7.Margin = New System.Windows.Forms.Padding(0)
		Me.Panel7.Name = "Panel7"
		Me.Panel7.Size = New System.Drawing.Size(261, 29)
		Me.Panel7.TabIndex = 5
		'
		'mskFax
		'
		Me.mskFax.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.mskFax.BackColor = System.Drawing.SystemColors.Window
		Me.mskFax.BorderStyle = CType(1, Short)
		Me.mskFax.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.mskFax.FontBold = False
		Me.mskFax.FontSize = CType(8, Short)
		Me.mskFax.GEnabled = True
		Me.mskFax.Location = New System.Drawing.Point(62, 3)
		Me.mskFax.Mask = Nothing
		Me.mskFax.MaxLength = CType(20, Short)
		Me.mskFax.Name = "mskFax"
		Me.mskFax.PasswordChar = ""
		Me.mskFax.PromptInclude = False
		Me.mskFax.Size = New System.Drawing.Size(194, 20)
		Me.mskFax.TabIndex = 1
		Me.mskFax.UpperLower = True
		'
		'lblFax
		'
		Me.lblFax.AutoSize = True
		Me.lblFax.BackColor = System.Drawing.SystemColors.Control
		Me.lblFax.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblFax.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblFax.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblFax.Location = New System.Drawing.Point(1, 6)
		Me.lblFax.Name = "lblFax"
		Me.lblFax.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblFax.Size = New System.Drawing.Size(32, 13)
		Me.lblFax.TabIndex = 0
		Me.lblFax.Text = "Fax :"
		'
		'Panel15
		'
		Me.Panel15.Controls.Add(Me.lblNationality)
		Me.Panel15.Controls.Add(Me.GComboNationality)
		Me.Panel15.Dock = System.Windows.Forms.DockStyle.Fill
		Me.Panel15.Location = New System.Drawing.Point(253, 0)
		Me.Panel15.Margin = New System.Windows.Forms.Padding(0)
		Me.Panel15.Name = "Panel15"
		Me.Panel15.Size = New System.Drawing.Size(253, 28)
		Me.Panel15.TabIndex = 1
		'
		'lblNationality
		'
		Me.lblNationality.AutoSize = True
		Me.lblNationality.BackColor = System.Drawing.SystemColors.Control
		Me.lblNationality.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblNationality.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblNationality.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblNationality.Location = New System.Drawing.Point(3, 6)
		Me.lblNationality.Name = "lblNationality"
		Me.lblNationality.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblNationality.Size = New System.Drawing.Size(65, 13)
		Me.lblNationality.TabIndex = 0
		Me.lblNationality.Text = "Nationalité :"
		'
		'GComboNationality
		'
		Me.GComboNationality.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.GComboNationality.BackColor = System.Drawing.SystemColors.Window
		Me.GComboNationality.BoundColumn = Nothing
		Me.GComboNationality.BoundText = ""
		Me.GComboNationality.DSN = Nothing
		Me.GComboNationality.FontSize = CType(8, Short)
		Me.GComboNationality.GEnabled = True
		Me.GComboNationality.ListField = Nothing
		Me.GComboNationality.Location = New System.Drawing.Point(89, 3)
		Me.GComboNationality.Mask = Nothing
		Me.GComboNationality.MaxLength = CType(0, Short)
		Me.GComboNationality.Name = "GComboNationality"
		Me.GComboNationality.SelectedIndex = -1
		Me.GComboNationality.Size = New System.Drawing.Size(159, 25)
		Me.GComboNationality.SQL = Nothing
		Me.GComboNationality.TabIndex = 1
		Me.GComboNationality.Tabul = True
		Me.GComboNationality.TextProportion = 0.16
		Me.GComboNationality.UpperLower = True
		Me.GComboNationality.VisibleText = False
		'
		'TableLayoutPanel1
		'
		Me.TableLayoutPanel1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.TableLayoutPanel1.ColumnCount = 2
		Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
		Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
		Me.TableLayoutPanel1.Controls.Add(Me.Panel1, 0, 0)
		Me.TableLayoutPanel1.Controls.Add(Me.Panel2, 1, 0)
		Me.TableLayoutPanel1.Controls.Add(Me.Panel4, 1, 1)
		Me.TableLayoutPanel1.Controls.Add(Me.Panel3, 0, 1)
		Me.TableLayoutPanel1.Location = New System.Drawing.Point(3, 0)
		Me.TableLayoutPanel1.Margin = New System.Windows.Forms.Padding(0)
		Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
		Me.TableLayoutPanel1.RowCount = 2
		Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
		Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
		Me.TableLayoutPanel1.Size = New System.Drawing.Size(767, 57)
		Me.TableLayoutPanel1.TabIndex = 0
		'
		'Panel1
		'
		Me.Panel1.Controls.Add(Me.GComboCC)
		Me.Panel1.Controls.Add(Me.lblCC)
		Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
		Me.Panel1.Location = New System.Drawing.Point(0, 0)
		Me.Panel1.Margin = New System.Windows.Forms.Padding(0)
		Me.Panel1.Name = "Panel1"
		Me.Panel1.Size = New System.Drawing.Size(383, 28)
		Me.Panel1.TabIndex = 0
		'
		'GComboCC
		'
		Me.GComboCC.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.GComboCC.BackColor = System.Drawing.SystemColors.Window
		Me.GComboCC.BoundColumn = Nothing
		Me.GComboCC.BoundText = ""
		Me.GComboCC.DSN = Nothing
		Me.GComboCC.FontSize = CType(10, Short)
		Me.GComboCC.GEnabled = True
		Me.GComboCC.ListField = Nothing
		Me.GComboCC.Location = New System.Drawing.Point(122, 2)
		Me.GComboCC.Mask = Nothing
		Me.GComboCC.MaxLength = CType(5, Short)
		Me.GComboCC.Name = "GComboCC"
		Me.GComboCC.SelectedIndex = -1
		Me.GComboCC.Size = New System.Drawing.Size(259, 24)
		Me.GComboCC.SQL = Nothing
		Me.GComboCC.TabIndex = 1
		Me.GComboCC.Tabul = True
		Me.GComboCC.TextProportion = 0.2
		Me.GComboCC.UpperLower = False
		Me.GComboCC.VisibleText = True
		'
		'lblCC
		'
		Me.lblCC.AutoSize = True
		Me.lblCC.BackColor = System.Drawing.SystemColors.Control
		Me.lblCC.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblCC.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblCC.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblCC.Location = New System.Drawing.Point(1, 6)
		Me.lblCC.Name = "lblCC"
		Me.lblCC.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblCC.Size = New System.Drawing.Size(96, 13)
		Me.lblCC.TabIndex = 0
		Me.lblCC.Text = "Client en Compte :"
		'
		'Panel2
		'
		Me.Panel2.Controls.Add(Me.GComboCType)
		Me.Panel2.Controls.Add(Me.lblCustomerType)
		Me.Panel2.Dock = System.Windows.Forms.DockStyle.Fill
		Me.Panel2.Location = New System.Drawing.Point(383, 0)
		Me.Panel2.Margin = New System.Windows.Forms.Padding(0)
		Me.Panel2.Name = "Panel2"
		Me.Panel2.Size = New System.Drawing.Size(384, 28)
		Me.Panel2.TabIndex = 1
		'
		'GComboCType
		'
		Me.GComboCType.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.GComboCType.BackColor = System.Drawing.SystemColors.Window
		Me.GComboCType.BoundColumn = Nothing
		Me.GComboCType.BoundText = ""
		Me.GComboCType.DSN = Nothing
		Me.GComboCType.FontSize = CType(10, Short)
		Me.GComboCType.GEnabled = True
		Me.GComboCType.ListField = Nothing
		Me.GComboCType.Location = New System.Drawing.Point(84, 2)
		Me.GComboCType.Mask = Nothing
		Me.GComboCType.MaxLength = CType(5, Short)
		Me.GComboCType.Name = "GComboCType"
		Me.GComboCType.SelectedIndex = -1
		Me.GComboCType.Size = New System.Drawing.Size(295, 24)
		Me.GComboCType.SQL = Nothing
		Me.GComboCType.TabIndex = 1
		Me.GComboCType.Tabul = True
		Me.GComboCType.TextProportion = 0.2
		Me.GComboCType.UpperLower = False
		Me.GComboCType.VisibleText = True
		'
		'lblCustomerType
		'
		Me.lblCustomerType.AutoSize = True
		Me.lblCustomerType.BackColor = System.Drawing.SystemColors.Control
		Me.lblCustomerType.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblCustomerType.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblCustomerType.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblCustomerType.Location = New System.Drawing.Point(3, 6)
		Me.lblCustomerType.Name = "lblCustomerType"
		Me.lblCustomerType.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblCustomerType.Size = New System.Drawing.Size(38, 13)
		Me.lblCustomerType.TabIndex = 0
		Me.lblCustomerType.Text = "Type :"
		'
		'Panel4
		'
		Me.Panel4.Controls.Add(Me.mskSurname)
		Me.Panel4.Controls.Add(Me.lblSurname)
		Me.Panel4.Dock = System.Windows.Forms.DockStyle.Fill
		Me.Panel4.Location = New System.Drawing.Point(383, 28)
		Me.Panel4.Margin = New System.Windows.Forms.Padding(0)
		Me.Panel4.Name = "Panel4"
		Me.Panel4.Size = New System.Drawing.Size(384, 29)
		Me.Panel4.TabIndex = 3
		'
		'mskSurname
		'
		Me.mskSurname.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.mskSurname.BackColor = System.Drawing.SystemColors.Window
		Me.mskSurname.BorderStyle = CType(1, Short)
		Me.mskSurname.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.mskSurname.FontBold = False
		Me.mskSurname.FontSize = CType(8, Short)
		Me.mskSurname.GEnabled = True
		Me.mskSurname.Location = New System.Drawing.Point(84, 3)
		Me.mskSurname.Mask = Nothing
		Me.mskSurname.MaxLength = CType(64, Short)
		Me.mskSurname.Name = "mskSurname"
		Me.mskSurname.PasswordChar = ""
		Me.mskSurname.PromptInclude = False
		Me.mskSurname.Size = New System.Drawing.Size(295, 20)
		Me.mskSurname.TabIndex = 1
		Me.mskSurname.UpperLower = True
		'
		'lblSurname
		'
		Me.lblSurname.AutoSize = True
		Me.lblSurname.BackColor = System.Drawing.SystemColors.Control
		Me.lblSurname.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblSurname.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblSurname.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblSurname.Location = New System.Drawing.Point(3, 6)
		Me.lblSurname.Name = "lblSurname"
		Me.lblSurname.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblSurname.Size = New System.Drawing.Size(57, 13)
		Me.lblSurname.TabIndex = 0
		Me.lblSurname.Text = "Prénom :"
		'
		'Panel3
		'
		Me.Panel3.Controls.Add(Me.mskName)
		Me.Panel3.Controls.Add(Me.lblName)
		Me.Panel3.Dock = System.Windows.Forms.DockStyle.Fill
		Me.Panel3.Location = New System.Drawing.Point(0, 28)
		Me.Panel3.Margin = New System.Windows.Forms.Padding(0)
		Me.Panel3.Name = "Panel3"
		Me.Panel3.Size = New System.Drawing.Size(383, 29)
		Me.Panel3.TabIndex = 2
		'
		'mskName
		'
		Me.mskName.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.mskName.BackColor = System.Drawing.SystemColors.Window
		Me.mskName.BorderStyle = CType(1, Short)
		Me.mskName.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.mskName.FontBold = False
		Me.mskName.FontSize = CType(8, Short)
		Me.mskName.GEnabled = True
		Me.mskName.Location = New System.Drawing.Point(62, 3)
		Me.mskName.Mask = Nothing
		Me.mskName.MaxLength = CType(64, Short)
		Me.mskName.Name = "mskName"
		Me.mskName.PasswordChar = ""
		Me.mskName.PromptInclude = False
		Me.mskName.Size = New System.Drawing.Size(319, 20)
		Me.mskName.TabIndex = 1
		Me.mskName.UpperLower = True
		'
		'lblName
		'
		Me.lblName.AutoSize = True
		Me.lblName.BackColor = System.Drawing.SystemColors.Control
		Me.lblName.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblName.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblName.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblName.Location = New System.Drawing.Point(1, 6)
		Me.lblName.Name = "lblName"
		Me.lblName.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblName.Size = New System.Drawing.Size(38, 13)
		Me.lblName.TabIndex = 0
		Me.lblName.Text = "Nom :"
		'
		'fraAd
		'
		Me.fraAd.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.fraAd.BackColor = System.Drawing.SystemColors.Control
		Me.fraAd.Controls.Add(Me.TableLayoutPanel4)
		Me.fraAd.Controls.Add(Me.mskAd1)
		Me.fraAd.Controls.Add(Me.mskAd2)
		Me.fraAd.Controls.Add(Me.mskAd3)
		Me.fraAd.Controls.Add(Me.chkNPAI)
		Me.fraAd.Controls.Add(Me.mskAd4)
		Me.fraAd.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.fraAd.Location = New System.Drawing.Point(3, 219)
		Me.fraAd.Name = "fraAd"
		Me.fraAd.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.fraAd.Size = New System.Drawing.Size(592, 204)
		Me.fraAd.TabIndex = 4
		Me.fraAd.TabStop = False
		Me.fraAd.Text = "Adresse"
		Me.fraAd.UseCompatibleTextRendering = True
		'
		'TableLayoutPanel4
		'
		Me.TableLayoutPanel4.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.TableLayoutPanel4.ColumnCount = 3
		Me.TableLayoutPanel4.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 31.24685!))
		Me.TableLayoutPanel4.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.64244!))
		Me.TableLayoutPanel4.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 35.11071!))
		Me.TableLayoutPanel4.Controls.Add(Me.Panel8, 0, 0)
		Me.TableLayoutPanel4.Controls.Add(Me.Panel9, 1, 0)
		Me.TableLayoutPanel4.Controls.Add(Me.Panel10, 2, 0)
		Me.TableLayoutPanel4.Location = New System.Drawing.Point(2, 161)
		Me.TableLayoutPanel4.Name = "TableLayoutPanel4"
		Me.TableLayoutPanel4.RowCount = 1
		Me.TableLayoutPanel4.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
		Me.TableLayoutPanel4.Size = New System.Drawing.Size(585, 31)
		Me.TableLayoutPanel4.TabIndex = 5
		'
		'Panel8
		'
		Me.Panel8.Controls.Add(Me.mskPost)
		Me.Panel8.Controls.Add(Me.lblPost)
		Me.Panel8.Dock = System.Windows.Forms.DockStyle.Fill
		Me.Panel8.Location = New System.Drawing.Point(0, 0)
		Me.Panel8.Margin = New System.Windows.Forms.Padding(0)
		Me.Panel8.Name = "Panel8"
		Me.Panel8.Size = New System.Drawing.Size(182, 31)
		Me.Panel8.TabIndex = 0
		'
		'mskPost
		'
		Me.mskPost.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.mskPost.BackColor = System.Drawing.SystemColors.Window
		Me.mskPost.BorderStyle = CType(1, Short)
		Me.mskPost.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.mskPost.FontBold = False
		Me.mskPost.FontSize = CType(8, Short)
		Me.mskPost.GEnabled = True
		Me.mskPost.Location = New System.Drawing.Point(93, 4)
		Me.mskPost.Mask = Nothing
		Me.mskPost.MaxLength = CType(16, Short)
		Me.mskPost.Name = "mskPost"
		Me.mskPost.PasswordChar = ""
		Me.mskPost.PromptInclude = False
		Me.mskPost.Size = New System.Drawing.Size(88, 20)
		Me.mskPost.TabIndex = 1
		Me.mskPost.UpperLower = True
		'
		'lblPost
		'
		Me.lblPost.Anchor = System.Windows.Forms.AnchorStyles.Left
		Me.lblPost.AutoSize = True
		Me.lblPost.BackColor = System.Drawing.SystemColors.Control
		Me.lblPost.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblPost.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblPost.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblPost.Location = New System.Drawing.Point(-1, 7)
		Me.lblPost.Name = "lblPost"
		Me.lblPost.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblPost.Size = New System.Drawing.Size(76, 13)
		Me.lblPost.TabIndex = 0
		Me.lblPost.Text = "Code Postal    "
		'
		'Panel9
		'
		Me.Panel9.Controls.Add(Me.mskTown)
		Me.Panel9.Controls.Add(Me.lblTown)
		Me.Panel9.Dock = System.Windows.Forms.DockStyle.Fill
		Me.Panel9.Location = New System.Drawing.Point(182, 0)
		Me.Panel9.Margin = New System.Windows.Forms.Padding(0)
		Me.Panel9.Name = "Panel9"
		Me.Panel9.Size = New System.Drawing.Size(196, 31)
		Me.Panel9.TabIndex = 1
		'
		'mskTown
		'
		Me.mskTown.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.mskTown.BackColor = System.Drawing.SystemColors.Window
		Me.mskTown.BorderStyle = CType(1, Short)
		Me.mskTown.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.mskTown.FontBold = False
		Me.mskTown.FontSize = CType(8, Short)
		Me.mskTown.GEnabled = True
		Me.mskTown.Location = New System.Drawing.Point(43, 4)
		Me.mskTown.Mask = Nothing
		Me.mskTown.MaxLength = CType(64, Short)
		Me.mskTown.Name = "mskTown"
		Me.mskTown.PasswordChar = ""
		Me.mskTown.PromptInclude = False
		Me.mskTown.Size = New System.Drawing.Size(153, 20)
		Me.mskTown.TabIndex = 1
		Me.mskTown.UpperLower = True
		'
		'lblTown
		'
		Me.lblTown.Anchor = System.Windows.Forms.AnchorStyles.Left
		Me.lblTown.AutoSize = True
		Me.lblTown.BackColor = System.Drawing.SystemColors.Control
		Me.lblTown.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblTown.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblTown.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblTown.Location = New System.Drawing.Point(5, 7)
		Me.lblTown.Name = "lblTown"
		Me.lblTown.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblTown.Size = New System.Drawing.Size(25, 13)
		Me.lblTown.TabIndex = 0
		Me.lblTown.Text = "Ville"
		'
		'Panel10
		'
		Me.Panel10.Controls.Add(Me.GComboCountry)
		Me.Panel10.Controls.Add(Me.lblCountry)
		Me.Panel10.Dock = System.Windows.Forms.DockStyle.Fill
		Me.Panel10.Location = New System.Drawing.Point(378, 0)
		Me.Panel10.Margin = New System.Windows.Forms.Padding(0)
		Me.Panel10.Name = "Panel10"
		Me.Panel10.Size = New System.Drawing.Size(207, 31)
		Me.Panel10.TabIndex = 2
		'
		'GComboCountry
		'
		Me.GComboCountry.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.GComboCountry.BackColor = System.Drawing.SystemColors.Window
		Me.GComboCountry.BoundColumn = Nothing
		Me.GComboCountry.BoundText = ""
		Me.GComboCountry.DSN = Nothing
		Me.GComboCountry.FontSize = CType(8, Short)
		Me.GComboCountry.GEnabled = True
		Me.GComboCountry.ListField = Nothing
		Me.GComboCountry.Location = New System.Drawing.Point(47, 3)
		Me.GComboCountry.Mask = Nothing
		Me.GComboCountry.MaxLength = CType(0, Short)
		Me.GComboCountry.Name = "GComboCountry"
		Me.GComboCountry.SelectedIndex = -1
		Me.GComboCountry.Size = New System.Drawing.Size(159, 24)
		Me.GComboCountry.SQL = Nothing
		Me.GComboCountry.TabIndex = 1
		Me.GComboCountry.Tabul = True
		Me.GComboCountry.TextProportion = 0.16
		Me.GComboCountry.UpperLower = True
		Me.GComboCountry.VisibleText = False
		'
		'lblCountry
		'
		Me.lblCountry.Anchor = System.Windows.Forms.AnchorStyles.Left
		Me.lblCountry.AutoSize = True
		Me.lblCountry.BackColor = System.Drawing.SystemColors.Control
		Me.lblCountry.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblCountry.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblCountry.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblCountry.Location = New System.Drawing.Point(5, 7)
		Me.lblCountry.Name = "lblCountry"
		Me.lblCountry.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblCountry.Size = New System.Drawing.Size(30, 13)
		Me.lblCountry.TabIndex = 0
		Me.lblCountry.Text = "Pays"
		'
		'mskAd1
		'
		Me.mskAd1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.mskAd1.BackColor = System.Drawing.SystemColors.Window
		Me.mskAd1.BorderStyle = CType(1, Short)
		Me.mskAd1.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.mskAd1.FontBold = False
		Me.mskAd1.FontSize = CType(8, Short)
		Me.mskAd1.GEnabled = True
		Me.mskAd1.Location = New System.Drawing.Point(4, 45)
		Me.mskAd1.Mask = Nothing
		Me.mskAd1.MaxLength = CType(64, Short)
		Me.mskAd1.Name = "mskAd1"
		Me.mskAd1.PasswordChar = ""
		Me.mskAd1.PromptInclude = False
		Me.mskAd1.Size = New System.Drawing.Size(582, 20)
		Me.mskAd1.TabIndex = 1
		Me.mskAd1.UpperLower = True
		'
		'mskAd2
		'
		Me.mskAd2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.mskAd2.BackColor = System.Drawing.SystemColors.Window
		Me.mskAd2.BorderStyle = CType(1, Short)
		Me.mskAd2.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.mskAd2.FontBold = False
		Me.mskAd2.FontSize = CType(8, Short)
		Me.mskAd2.GEnabled = True
		Me.mskAd2.Location = New System.Drawing.Point(4, 74)
		Me.mskAd2.Mask = Nothing
		Me.mskAd2.MaxLength = CType(64, Short)
		Me.mskAd2.Name = "mskAd2"
		Me.mskAd2.PasswordChar = ""
		Me.mskAd2.PromptInclude = False
		Me.mskAd2.Size = New System.Drawing.Size(582, 20)
		Me.mskAd2.TabIndex = 2
		Me.mskAd2.UpperLower = True
		'
		'mskAd3
		'
		Me.mskAd3.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.mskAd3.BackColor = System.Drawing.SystemColors.Window
		Me.mskAd3.BorderStyle = CType(1, Short)
		Me.mskAd3.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.mskAd3.FontBold = False
		Me.mskAd3.FontSize = CType(8, Short)
		Me.mskAd3.GEnabled = True
		Me.mskAd3.Location = New System.Drawing.Point(4, 103)
		Me.mskAd3.Mask = Nothing
		Me.mskAd3.MaxLength = CType(64, Short)
		Me.mskAd3.Name = "mskAd3"
		Me.mskAd3.PasswordChar = ""
		Me.mskAd3.PromptInclude = False
		Me.mskAd3.Size = New System.Drawing.Size(582, 20)
		Me.mskAd3.TabIndex = 3
		Me.mskAd3.UpperLower = True
		'
		'chkNPAI
		'
		Me.chkNPAI.BackColor = System.Drawing.SystemColors.Control
		Me.chkNPAI.Cursor = System.Windows.Forms.Cursors.Default
		Me.chkNPAI.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.chkNPAI.ForeColor = System.Drawing.Color.Black
		Me.chkNPAI.Location = New System.Drawing.Point(4, 17)
		Me.chkNPAI.Name = "chkNPAI"
		Me.chkNPAI.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.chkNPAI.Size = New System.Drawing.Size(160, 22)
		Me.chkNPAI.TabIndex = 0
		Me.chkNPAI.Text = "Adresse erronée"
		Me.chkNPAI.UseVisualStyleBackColor = False
		'
		'mskAd4
		'
		Me.mskAd4.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.mskAd4.BackColor = System.Drawing.SystemColors.Window
		Me.mskAd4.BorderStyle = CType(1, Short)
		Me.mskAd4.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.mskAd4.FontBold = False
		Me.mskAd4.FontSize = CType(8, Short)
		Me.mskAd4.GEnabled = True
		Me.mskAd4.Location = New System.Drawing.Point(4, 132)
		Me.mskAd4.Mask = Nothing
		Me.mskAd4.MaxLength = CType(64, Short)
		Me.mskAd4.Name = "mskAd4"
		Me.mskAd4.PasswordChar = ""
		Me.mskAd4.PromptInclude = False
		Me.mskAd4.Size = New System.Drawing.Size(582, 20)
		Me.mskAd4.TabIndex = 4
		Me.mskAd4.UpperLower = True
		'
		'mskMail
		'
		Me.mskMail.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.mskMail.BackColor = System.Drawing.SystemColors.Window
		Me.mskMail.BorderStyle = CType(1, Short)
		Me.mskMail.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.mskMail.FontBold = False
		Me.mskMail.FontSize = CType(8, Short)
		Me.mskMail.GEnabled = True
		Me.mskMail.Location = New System.Drawing.Point(65, 136)
		Me.mskMail.Mask = Nothing
		Me.mskMail.MaxLength = CType(64, Short)
		Me.mskMail.Name = "mskMail"
		Me.mskMail.PasswordChar = ""
		Me.mskMail.PromptInclude = False
		Me.mskMail.Size = New System.Drawing.Size(534, 20)
		Me.mskMail.TabIndex = 1
		Me.mskMail.UpperLower = True
		'
		'lblMail
		'
		Me.lblMail.AutoSize = True
		Me.lblMail.BackColor = System.Drawing.SystemColors.Control
		Me.lblMail.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblMail.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblMail.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblMail.Location = New System.Drawing.Point(4, 138)
		Me.lblMail.Name = "lblMail"
		Me.lblMail.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblMail.Size = New System.Drawing.Size(32, 13)
		Me.lblMail.TabIndex = 0
		Me.lblMail.Text = "Mail :"
		'
		'_SSTab_TabPage1
		'
		Me._SSTab_TabPage1.BackColor = System.Drawing.SystemColors.Control
		Me._SSTab_TabPage1.Controls.Add(Me.fraIdentity)
		Me._SSTab_TabPage1.Controls.Add(Me.mskComment)
		Me._SSTab_TabPage1.Controls.Add(Me.lblComment)
		Me._SSTab_TabPage1.Location = New System.Drawing.Point(4, 22)
		Me._SSTab_TabPage1.Name = "_SSTab_TabPage1"
		Me._SSTab_TabPage1.Size = New System.Drawing.Size(780, 435)
		Me._SSTab_TabPage1.TabIndex = 1
		Me._SSTab_TabPage1.Text = "&2- Garantie"
		'
		'fraIdentity
		'
		Me.fraIdentity.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.fraIdentity.BackColor = System.Drawing.SystemColors.Control
		Me.fraIdentity.Controls.Add(Me.TableLayoutPanel5)
		Me.fraIdentity.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.fraIdentity.Location = New System.Drawing.Point(19, 14)
		Me.fraIdentity.Name = "fraIdentity"
		Me.fraIdentity.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.fraIdentity.Size = New System.Drawing.Size(787, 64)
		Me.fraIdentity.TabIndex = 43
		Me.fraIdentity.TabStop = False
		Me.fraIdentity.Text = "Pièce d'identité"
		Me.fraIdentity.UseCompatibleTextRendering = True
		'
		'TableLayoutPanel5
		'
		Me.TableLayoutPanel5.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.TableLayoutPanel5.ColumnCount = 2
		Me.TableLayoutPanel5.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 52.50697!))
		Me.TableLayoutPanel5.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 47.49303!))
		Me.TableLayoutPanel5.Controls.Add(Me.Panel11, 0, 0)
		Me.TableLayoutPanel5.Controls.Add(Me.Panel12, 1, 0)
		Me.TableLayoutPanel5.Location = New System.Drawing.Point(5, 22)
		Me.TableLayoutPanel5.Name = "TableLayoutPanel5"
		Me.TableLayoutPanel5.RowCount = 1
		Me.TableLayoutPanel5.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
		Me.TableLayoutPanel5.Size = New System.Drawing.Size(750, 31)
		Me.TableLayoutPanel5.TabIndex = 44
		'
		'Panel11
		'
		Me.Panel11.Controls.Add(Me.GComboIdentity)
		Me.Panel11.Controls.Add(Me.lblIdentityType)
		Me.Panel11.Dock = System.Windows.Forms.DockStyle.Fill
		Me.Panel11.Location = New System.Drawing.Point(3, 3)
		Me.Panel11.Name = "Panel11"
		Me.Panel11.Size = New System.Drawing.Size(387, 25)
		Me.Panel11.TabIndex = 0
		'
		'GComboIdentity
		'
		Me.GComboIdentity.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.GComboIdentity.BackColor = System.Drawing.SystemColors.Window
		Me.GComboIdentity.BoundColumn = Nothing
		Me.GComboIdentity.BoundText = ""
		Me.GComboIdentity.DSN = Nothing
		Me.GComboIdentity.FontSize = CType(10, Short)
		Me.GComboIdentity.GEnabled = True
		Me.GComboIdentity.ListField = Nothing
		Me.GComboIdentity.Location = New System.Drawing.Point(60, 0)
		Me.GComboIdentity.Mask = Nothing
		Me.GComboIdentity.MaxLength = CType(0, Short)
		Me.GComboIdentity.Name = "GComboIdentity"
		Me.GComboIdentity.SelectedIndex = -1
		Me.GComboIdentity.Size = New System.Drawing.Size(324, 24)
		Me.GComboIdentity.SQL = Nothing
		Me.GComboIdentity.TabIndex = 45
		Me.GComboIdentity.Tabul = True
		Me.GComboIdentity.TextProportion = 0.2
		Me.GComboIdentity.UpperLower = False
		Me.GComboIdentity.VisibleText = True
		'
		'lblIdentityType
		'
		Me.lblIdentityType.Anchor = System.Windows.Forms.AnchorStyles.Left
		Me.lblIdentityType.AutoSize = True
		Me.lblIdentityType.BackColor = System.Drawing.SystemColors.Control
		Me.lblIdentityType.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblIdentityType.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblIdentityType.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblIdentityType.Location = New System.Drawing.Point(4, 4)
		Me.lblIdentityType.Name = "lblIdentityType"
		Me.lblIdentityType.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblIdentityType.Size = New System.Drawing.Size(36, 16)
		Me.lblIdentityType.TabIndex = 44
		Me.lblIdentityType.Text = "Type"
		'
		'Panel12
		'
		Me.Panel12.Controls.Add(Me.GMaskIdentityNum)
		Me.Panel12.Controls.Add(Me.lblIdentityNum)
		Me.Panel12.Dock = System.Windows.Forms.DockStyle.Fill
		Me.Panel12.Location = New System.Drawing.Point(396, 3)
		Me.Panel12.Name = "Panel12"
		Me.Panel12.Size = New System.Drawing.Size(351, 25)
		Me.Panel12.TabIndex = 1
		'
		'GMaskIdentityNum
		'
		Me.GMaskIdentityNum.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.GMaskIdentityNum.BackColor = System.Drawing.SystemColors.Window
		Me.GMaskIdentityNum.BorderStyle = CType(1, Short)
		Me.GMaskIdentityNum.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.GMaskIdentityNum.FontBold = False
		Me.GMaskIdentityNum.FontSize = CType(10, Short)
		Me.GMaskIdentityNum.GEnabled = True
		Me.GMaskIdentityNum.Location = New System.Drawing.Point(66, 1)
		Me.GMaskIdentityNum.Mask = Nothing
		Me.GMaskIdentityNum.MaxLength = CType(0, Short)
		Me.GMaskIdentityNum.Name = "GMaskIdentityNum"
		Me.GMaskIdentityNum.PasswordChar = ""
		Me.GMaskIdentityNum.PromptInclude = False
		Me.GMaskIdentityNum.Size = New System.Drawing.Size(281, 23)
		Me.GMaskIdentityNum.TabIndex = 47
		Me.GMaskIdentityNum.UpperLower = True
		'
		'lblIdentityNum
		'
		Me.lblIdentityNum.Anchor = System.Windows.Forms.AnchorStyles.Left
		Me.lblIdentityNum.AutoSize = True
		Me.lblIdentityNum.BackColor = System.Drawing.SystemColors.Control
		Me.lblIdentityNum.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblIdentityNum.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblIdentityNum.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblIdentityNum.Location = New System.Drawing.Point(4, 4)
		Me.lblIdentityNum.Name = "lblIdentityNum"
		Me.lblIdentityNum.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblIdentityNum.Size = New System.Drawing.Size(53, 16)
		Me.lblIdentityNum.TabIndex = 46
		Me.lblIdentityNum.Text = "Numéro"
		'
		'mskComment
		'
		Me.mskComment.AcceptsReturn = True
		Me.mskComment.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.mskComment.BackColor = System.Drawing.SystemColors.Window
		Me.mskComment.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.mskComment.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.mskComment.ForeColor = System.Drawing.SystemColors.WindowText
		Me.mskComment.Location = New System.Drawing.Point(129, 84)
		Me.mskComment.MaxLength = 128
		Me.mskComment.Multiline = True
		Me.mskComment.Name = "mskComment"
		Me.mskComment.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.mskComment.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
		Me.mskComment.Size = New System.Drawing.Size(645, 93)
		Me.mskComment.TabIndex = 6
		'
		'lblComment
		'
		Me.lblComment.AutoSize = True
		Me.lblComment.BackColor = System.Drawing.SystemColors.Control
		Me.lblComment.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblComment.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblComment.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblComment.Location = New System.Drawing.Point(29, 86)
		Me.lblComment.Name = "lblComment"
		Me.lblComment.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblComment.Size = New System.Drawing.Size(94, 16)
		Me.lblComment.TabIndex = 5
		Me.lblComment.Text = "Commentaire :"
		'
		'_SSTab_TabPage2
		'
		Me._SSTab_TabPage2.BackColor = System.Drawing.SystemColors.Control
		Me._SSTab_TabPage2.Controls.Add(Me.TDBGridHisto)
		Me._SSTab_TabPage2.Controls.Add(Me.optMoreCard)
		Me._SSTab_TabPage2.Controls.Add(Me.optOneCard)
		Me._SSTab_TabPage2.Controls.Add(Me.FlowLayoutPanelCards)
		Me._SSTab_TabPage2.Location = New System.Drawing.Point(4, 22)
		Me._SSTab_TabPage2.Name = "_SSTab_TabPage2"
		Me._SSTab_TabPage2.Size = New System.Drawing.Size(780, 435)
		Me._SSTab_TabPage2.TabIndex = 2
		Me._SSTab_TabPage2.Text = "&3- Carte"
		'
		'TDBGridHisto
		'
		Me.TDBGridHisto.AllowColMove = False
		Me.TDBGridHisto.AllowColSelect = False
		Me.TDBGridHisto.AllowFilter = False
		Me.TDBGridHisto.AllowRowSizing = C1.Win.C1TrueDBGrid.RowSizingEnum.None
		Me.TDBGridHisto.AllowSort = False
		Me.TDBGridHisto.AllowUpdate = False
		Me.TDBGridHisto.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.TDBGridHisto.CaptionHeight = 17
		Me.TDBGridHisto.ExtendRightColumn = True
		Me.TDBGridHisto.FetchRowStyles = True
		Me.TDBGridHisto.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.TDBGridHisto.GroupByCaption = "Drag a column header here to group by that column"
		Me.TDBGridHisto.Images.Add(CType(resources.GetObject("TDBGridHisto.Images"), System.Drawing.Image))
		Me.TDBGridHisto.Location = New System.Drawing.Point(10, 49)
		Me.TDBGridHisto.MarqueeStyle = C1.Win.C1TrueDBGrid.MarqueeEnum.HighlightRow
		Me.TDBGridHisto.MultiSelect = C1.Win.C1TrueDBGrid.MultiSelectEnum.None
		Me.TDBGridHisto.Name = "TDBGridHisto"
		Me.TDBGridHisto.PreviewInfo.Location = New System.Drawing.Point(0, 0)
		Me.TDBGridHisto.PreviewInfo.Size = New System.Drawing.Size(0, 0)
		Me.TDBGridHisto.PreviewInfo.ZoomFactor = 75.0R
		Me.TDBGridHisto.PrintInfo.PageSettings = CType(resources.GetObject("TDBGridHisto.PrintInfo.PageSettings"), System.Drawing.Printing.PageSettings)
		Me.TDBGridHisto.RecordSelectors = False
		Me.TDBGridHisto.RowHeight = 15
		Me.TDBGridHisto.Size = New System.Drawing.Size(764, 294)
		Me.TDBGridHisto.TabIndex = 2
		Me.TDBGridHisto.PropBag = resources.GetString("TDBGridHisto.PropBag")
		'
		'optMoreCard
		'
		Me.optMoreCard.BackColor = System.Drawing.SystemColors.Control
		Me.optMoreCard.Cursor = System.Windows.Forms.Cursors.Default
		Me.optMoreCard.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.optMoreCard.ForeColor = System.Drawing.SystemColors.ControlText
		Me.optMoreCard.Location = New System.Drawing.Point(263, 18)
		Me.optMoreCard.Name = "optMoreCard"
		Me.optMoreCard.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.optMoreCard.Size = New System.Drawing.Size(197, 25)
		Me.optMoreCard.TabIndex = 1
		Me.optMoreCard.Text = "several cards allowed"
		Me.optMoreCard.UseVisualStyleBackColor = False
		'
		'optOneCard
		'
		Me.optOneCard.BackColor = System.Drawing.SystemColors.Control
		Me.optOneCard.Checked = True
		Me.optOneCard.Cursor = System.Windows.Forms.Cursors.Default
		Me.optOneCard.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.optOneCard.ForeColor = System.Drawing.SystemColors.ControlText
		Me.optOneCard.Location = New System.Drawing.Point(10, 16)
		Me.optOneCard.Name = "optOneCard"
		Me.optOneCard.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.optOneCard.Size = New System.Drawing.Size(174, 27)
		Me.optOneCard.TabIndex = 0
		Me.optOneCard.TabStop = True
		Me.optOneCard.Text = "one card allowed"
		Me.optOneCard.UseVisualStyleBackColor = False
		'
		'FlowLayoutPanelCards
		'
		Me.FlowLayoutPanelCards.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.FlowLayoutPanelCards.Controls.Add(Me.cmdDelete)
		Me.FlowLayoutPanelCards.Controls.Add(Me.cmdBlock)
		Me.FlowLayoutPanelCards.Controls.Add(Me.cmdUpdate)
		Me.FlowLayoutPanelCards.Controls.Add(Me.cmdAllocate)
		Me.FlowLayoutPanelCards.Controls.Add(Me.cmdCreate)
		Me.FlowLayoutPanelCards.Controls.Add(Me.cmdClone)
		Me.FlowLayoutPanelCards.Location = New System.Drawing.Point(19, 375)
		Me.FlowLayoutPanelCards.Name = "FlowLayoutPanelCards"
		Me.FlowLayoutPanelCards.RightToLeft = System.Windows.Forms.RightToLeft.Yes
		Me.FlowLayoutPanelCards.Size = New System.Drawing.Size(764, 32)
		Me.FlowLayoutPanelCards.TabIndex = 3
		'
		'cmdDelete
		'
		Me.cmdDelete.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.cmdDelete.BackColor = System.Drawing.SystemColors.Control
		Me.cmdDelete.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdDelete.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdDelete.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdDelete.Location = New System.Drawing.Point(649, 3)
		Me.cmdDelete.Name = "cmdDelete"
		Me.cmdDelete.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdDelete.Size = New System.Drawing.Size(112, 27)
		Me.cmdDelete.TabIndex = 5
		Me.cmdDelete.Text = "cmdDelete"
		Me.cmdDelete.UseVisualStyleBackColor = True
		'
		'cmdBlock
		'
		Me.cmdBlock.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.cmdBlock.BackColor = System.Drawing.SystemColors.Control
		Me.cmdBlock.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdBlock.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdBlock.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdBlock.Location = New System.Drawing.Point(531, 3)
		Me.cmdBlock.Name = "cmdBlock"
		Me.cmdBlock.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdBlock.Size = New System.Drawing.Size(112, 27)
		Me.cmdBlock.TabIndex = 4
		Me.cmdBlock.Text = "cmdBlock"
		Me.cmdBlock.UseVisualStyleBackColor = True
		'
		'cmdUpdate
		'
		Me.cmdUpdate.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.cmdUpdate.BackColor = System.Drawing.SystemColors.Control
		Me.cmdUpdate.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdUpdate.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdUpdate.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdUpdate.Location = New System.Drawing.Point(413, 3)
		Me.cmdUpdate.Name = "cmdUpdate"
		Me.cmdUpdate.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdUpdate.Size = New System.Drawing.Size(112, 27)
		Me.cmdUpdate.TabIndex = 3
		Me.cmdUpdate.Text = "cmdUpdate"
		Me.cmdUpdate.UseVisualStyleBackColor = True
		'
		'cmdAllocate
		'
		Me.cmdAllocate.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.cmdAllocate.BackColor = System.Drawing.SystemColors.Control
		Me.cmdAllocate.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdAllocate.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdAllocate.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdAllocate.Location = New System.Drawing.Point(295, 3)
		Me.cmdAllocate.Name = "cmdAllocate"
		Me.cmdAllocate.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdAllocate.Size = New System.Drawing.Size(112, 27)
		Me.cmdAllocate.TabIndex = 2
		Me.cmdAllocate.Text = "cmdAllocate"
		Me.cmdAllocate.UseVisualStyleBackColor = True
		'
		'cmdCreate
		'
		Me.cmdCreate.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.cmdCreate.BackColor = System.Drawing.SystemColors.Control
		Me.cmdCreate.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdCreate.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdCreate.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdCreate.Location = New System.Drawing.Point(177, 3)
		Me.cmdCreate.Name = "cmdCreate"
		Me.cmdCreate.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdCreate.Size = New System.Drawing.Size(112, 27)
		Me.cmdCreate.TabIndex = 1
		Me.cmdCreate.Text = "cmdCreate"
		Me.cmdCreate.UseVisualStyleBackColor = True
		'
		'cmdClone
		'
		Me.cmdClone.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.cmdClone.BackColor = System.Drawing.SystemColors.Control
		Me.cmdClone.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdClone.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdClone.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdClone.Location = New System.Drawing.Point(59, 3)
		Me.cmdClone.Name = "cmdClone"
		Me.cmdClone.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdClone.Size = New System.Drawing.Size(112, 27)
		Me.cmdClone.TabIndex = 0
		Me.cmdClone.Text = "cmdClone"
		Me.cmdClone.UseVisualStyleBackColor = True
		'
		'_SSTab_TabPage3
		'
		Me._SSTab_TabPage3.BackColor = System.Drawing.SystemColors.Control
		Me._SSTab_TabPage3.Controls.Add(Me.cmdSendPhotoControl)
		Me._SSTab_TabPage3.Controls.Add(Me.lblTTC)
		Me._SSTab_TabPage3.Controls.Add(Me.lblHT)
		Me._SSTab_TabPage3.Controls.Add(Me.lblTTCValue)
		Me._SSTab_TabPage3.Controls.Add(Me.lblTHValue)
		Me._SSTab_TabPage3.Controls.Add(Me.lblTVA)
		Me._SSTab_TabPage3.Controls.Add(Me.lblTVAValue)
		Me._SSTab_TabPage3.Controls.Add(Me.lblAccDate)
		Me._SSTab_TabPage3.Controls.Add(Me.lblOpeDate)
		Me._SSTab_TabPage3.Controls.Add(Me.lblNumCard)
		Me._SSTab_TabPage3.Controls.Add(Me.GEcboTaxCrit)
		Me._SSTab_TabPage3.Controls.Add(Me.GComboTax)
		Me._SSTab_TabPage3.Controls.Add(Me.GEcboAccCrit)
		Me._SSTab_TabPage3.Controls.Add(Me.mskOpeDate)
		Me._SSTab_TabPage3.Controls.Add(Me.mskAccDate)
		Me._SSTab_TabPage3.Controls.Add(Me.TDBGridSale)
		Me._SSTab_TabPage3.Controls.Add(Me.GEcboOpeCrit)
		Me._SSTab_TabPage3.Controls.Add(Me.cmdList)
		Me._SSTab_TabPage3.Controls.Add(Me.cmdClean)
		Me._SSTab_TabPage3.Controls.Add(Me.cboNumBadge)
		Me._SSTab_TabPage3.Controls.Add(Me.ImageList1)
		Me._SSTab_TabPage3.Location = New System.Drawing.Point(4, 22)
		Me._SSTab_TabPage3.Name = "_SSTab_TabPage3"
		Me._SSTab_TabPage3.Size = New System.Drawing.Size(780, 435)
		Me._SSTab_TabPage3.TabIndex = 3
		Me._SSTab_TabPage3.Text = "&4- Ventes"
		'
		'cmdSendPhotoControl
		'
		Me.cmdSendPhotoControl.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
		Me.cmdSendPhotoControl.BackColor = System.Drawing.SystemColors.Control
		Me.cmdSendPhotoControl.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdSendPhotoControl.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdSendPhotoControl.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdSendPhotoControl.Location = New System.Drawing.Point(22, 402)
		Me.cmdSendPhotoControl.Name = "cmdSendPhotoControl"
		Me.cmdSendPhotoControl.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdSendPhotoControl.Size = New System.Drawing.Size(249, 27)
		Me.cmdSendPhotoControl.TabIndex = 75
		Me.cmdSendPhotoControl.Text = "cmdSendPhotoControl"
		Me.cmdSendPhotoControl.UseVisualStyleBackColor = True
		'
		'lblTTC
		'
		Me.lblTTC.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.lblTTC.AutoSize = True
		Me.lblTTC.BackColor = System.Drawing.SystemColors.Control
		Me.lblTTC.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblTTC.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblTTC.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblTTC.Location = New System.Drawing.Point(559, 413)
		Me.lblTTC.Name = "lblTTC"
		Me.lblTTC.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblTTC.Size = New System.Drawing.Size(91, 16)
		Me.lblTTC.TabIndex = 71
		Me.lblTTC.Text = "Montant TTC :"
		'
		'lblHT
		'
		Me.lblHT.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.lblHT.AutoSize = True
		Me.lblHT.BackColor = System.Drawing.SystemColors.Control
		Me.lblHT.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblHT.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblHT.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblHT.Location = New System.Drawing.Point(559, 381)
		Me.lblHT.Name = "lblHT"
		Me.lblHT.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblHT.Size = New System.Drawing.Size(70, 13)
		Me.lblHT.TabIndex = 67
		Me.lblHT.Text = "Montant HT :"
		'
		'lblTTCValue
		'
		Me.lblTTCValue.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.lblTTCValue.AutoSize = True
		Me.lblTTCValue.BackColor = System.Drawing.SystemColors.Control
		Me.lblTTCValue.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblTTCValue.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblTTCValue.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
		Me.lblTTCValue.Location = New System.Drawing.Point(711, 413)
		Me.lblTTCValue.Name = "lblTTCValue"
		Me.lblTTCValue.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblTTCValue.Size = New System.Drawing.Size(56, 16)
		Me.lblTTCValue.TabIndex = 72
		Me.lblTTCValue.Text = "Label1"
		Me.lblTTCValue.TextAlign = System.Drawing.ContentAlignment.TopRight
		'
		'lblTHValue
		'
		Me.lblTHValue.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.lblTHValue.AutoSize = True
		Me.lblTHValue.BackColor = System.Drawing.SystemColors.Control
		Me.lblTHValue.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblTHValue.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblTHValue.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblTHValue.Location = New System.Drawing.Point(718, 381)
		Me.lblTHValue.Name = "lblTHValue"
		Me.lblTHValue.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblTHValue.Size = New System.Drawing.Size(49, 14)
		Me.lblTHValue.TabIndex = 68
		Me.lblTHValue.Text = "Label1"
		Me.lblTHValue.TextAlign = System.Drawing.ContentAlignment.TopRight
		'
		'lblTVA
		'
		Me.lblTVA.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.lblTVA.AutoSize = True
		Me.lblTVA.BackColor = System.Drawing.SystemColors.Control
		Me.lblTVA.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblTVA.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblTVA.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblTVA.Location = New System.Drawing.Point(559, 397)
		Me.lblTVA.Name = "lblTVA"
		Me.lblTVA.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblTVA.Size = New System.Drawing.Size(76, 13)
		Me.lblTVA.TabIndex = 69
		Me.lblTVA.Text = "Montant TVA :"
		'
		'lblTVAValue
		'
		Me.lblTVAValue.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.lblTVAValue.AutoSize = True
		Me.lblTVAValue.BackColor = System.Drawing.SystemColors.Control
		Me.lblTVAValue.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblTVAValue.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblTVAValue.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblTVAValue.Location = New System.Drawing.Point(718, 397)
		Me.lblTVAValue.Name = "lblTVAValue"
		Me.lblTVAValue.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblTVAValue.Size = New System.Drawing.Size(49, 14)
		Me.lblTVAValue.TabIndex = 70
		Me.lblTVAValue.Text = "Label1"
		Me.lblTVAValue.TextAlign = System.Drawing.ContentAlignment.TopRight
		'
		'lblAccDate
		'
		Me.lblAccDate.AutoSize = True
		Me.lblAccDate.BackColor = System.Drawing.SystemColors.Control
		Me.lblAccDate.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblAccDate.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblAccDate.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblAccDate.Location = New System.Drawing.Point(21, 93)
		Me.lblAccDate.Name = "lblAccDate"
		Me.lblAccDate.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblAccDate.Size = New System.Drawing.Size(57, 13)
		Me.lblAccDate.TabIndex = 56
		Me.lblAccDate.Text = "lblAccDate"
		Me.lblAccDate.Visible = False
		'
		'lblOpeDate
		'
		Me.lblOpeDate.AutoSize = True
		Me.lblOpeDate.BackColor = System.Drawing.SystemColors.Control
		Me.lblOpeDate.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblOpeDate.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblOpeDate.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblOpeDate.Location = New System.Drawing.Point(177, 93)
		Me.lblOpeDate.Name = "lblOpeDate"
		Me.lblOpeDate.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblOpeDate.Size = New System.Drawing.Size(60, 13)
		Me.lblOpeDate.TabIndex = 59
		Me.lblOpeDate.Text = "lblOpeDate"
		Me.lblOpeDate.Visible = False
		'
		'lblNumCard
		'
		Me.lblNumCard.AutoSize = True
		Me.lblNumCard.BackColor = System.Drawing.SystemColors.Control
		Me.lblNumCard.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblNumCard.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblNumCard.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblNumCard.Location = New System.Drawing.Point(16, 20)
		Me.lblNumCard.Name = "lblNumCard"
		Me.lblNumCard.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblNumCard.Size = New System.Drawing.Size(113, 16)
		Me.lblNumCard.TabIndex = 54
		Me.lblNumCard.Text = "Numéro de carte :"
		'
		'GEcboTaxCrit
		'
		Me.GEcboTaxCrit.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
		Me.GEcboTaxCrit.BoundText = ""
		Me.GEcboTaxCrit.DatabaseName = Nothing
		Me.GEcboTaxCrit.Domain = "0"
		Me.GEcboTaxCrit.EmptyAllowed = False
		Me.GEcboTaxCrit.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.GEcboTaxCrit.FontSize = 10
		Me.GEcboTaxCrit.GEnabled = True
		Me.GEcboTaxCrit.Language = Nothing
		Me.GEcboTaxCrit.Location = New System.Drawing.Point(530, 64)
		Me.GEcboTaxCrit.Name = "GEcboTaxCrit"
		Me.GEcboTaxCrit.Size = New System.Drawing.Size(40, 26)
		Me.GEcboTaxCrit.TabIndex = 62
		'
		'GComboTax
		'
		Me.GComboTax.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
		Me.GComboTax.BoundColumn = Nothing
		Me.GComboTax.BoundText = ""
		Me.GComboTax.DSN = Nothing
		Me.GComboTax.FontSize = CType(10, Short)
		Me.GComboTax.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
		Me.GComboTax.GEnabled = True
		Me.GComboTax.ListField = Nothing
		Me.GComboTax.Location = New System.Drawing.Point(572, 64)
		Me.GComboTax.Mask = Nothing
		Me.GComboTax.MaxLength = CType(0, Short)
		Me.GComboTax.Name = "GComboTax"
		Me.GComboTax.SelectedIndex = -1
		Me.GComboTax.Size = New System.Drawing.Size(66, 27)
		Me.GComboTax.SQL = Nothing
		Me.GComboTax.TabIndex = 63
		Me.GComboTax.Tabul = True
		Me.GComboTax.TextProportion = 0.25
		Me.GComboTax.UpperLower = False
		Me.GComboTax.VisibleText = False
		'
		'GEcboAccCrit
		'
		Me.GEcboAccCrit.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
		Me.GEcboAccCrit.BoundText = ""
		Me.GEcboAccCrit.DatabaseName = Nothing
		Me.GEcboAccCrit.Domain = "0"
		Me.GEcboAccCrit.EmptyAllowed = False
		Me.GEcboAccCrit.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.GEcboAccCrit.FontSize = 10
		Me.GEcboAccCrit.GEnabled = True
		Me.GEcboAccCrit.Language = Nothing
		Me.GEcboAccCrit.Location = New System.Drawing.Point(22, 64)
		Me.GEcboAccCrit.Name = "GEcboAccCrit"
		Me.GEcboAccCrit.Size = New System.Drawing.Size(40, 26)
		Me.GEcboAccCrit.TabIndex = 57
		'
		'mskOpeDate
		'
		Me.mskOpeDate.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
		Me.mskOpeDate.BorderStyle = CType(1, Short)
		Me.mskOpeDate.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.mskOpeDate.FontBold = False
		Me.mskOpeDate.FontSize = CType(10, Short)
		Me.mskOpeDate.GEnabled = True
		Me.mskOpeDate.Location = New System.Drawing.Point(220, 64)
		Me.mskOpeDate.Mask = "##/##/####"
		Me.mskOpeDate.MaxLength = CType(0, Short)
		Me.mskOpeDate.Name = "mskOpeDate"
		Me.mskOpeDate.PasswordChar = ""
		Me.mskOpeDate.PromptInclude = True
		Me.mskOpeDate.Size = New System.Drawing.Size(103, 23)
		Me.mskOpeDate.TabIndex = 61
		Me.mskOpeDate.UpperLower = True
		'
		'mskAccDate
		'
		Me.mskAccDate.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
		Me.mskAccDate.BorderStyle = CType(1, Short)
		Me.mskAccDate.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.mskAccDate.FontBold = False
		Me.mskAccDate.FontSize = CType(10, Short)
		Me.mskAccDate.GEnabled = True
		Me.mskAccDate.Location = New System.Drawing.Point(64, 64)
		Me.mskAccDate.Mask = "##/##/####"
		Me.mskAccDate.MaxLength = CType(0, Short)
		Me.mskAccDate.Name = "mskAccDate"
		Me.mskAccDate.PasswordChar = ""
		Me.mskAccDate.PromptInclude = True
		Me.mskAccDate.Size = New System.Drawing.Size(103, 23)
		Me.mskAccDate.TabIndex = 58
		Me.mskAccDate.UpperLower = True
		'
		'TDBGridSale
		'
		Me.TDBGridSale.AllowColMove = False
		Me.TDBGridSale.AllowFilter = False
		Me.TDBGridSale.AllowSort = False
		Me.TDBGridSale.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.TDBGridSale.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.TDBGridSale.GroupByCaption = "Drag a column header here to group by that column"
		Me.TDBGridSale.Images.Add(CType(resources.GetObject("TDBGridSale.Images"), System.Drawing.Image))
		Me.TDBGridSale.Location = New System.Drawing.Point(19, 108)
		Me.TDBGridSale.MarqueeStyle = C1.Win.C1TrueDBGrid.MarqueeEnum.FloatingEditor
		Me.TDBGridSale.MultiSelect = C1.Win.C1TrueDBGrid.MultiSelectEnum.Simple
		Me.TDBGridSale.Name = "TDBGridSale"
		Me.TDBGridSale.PreviewInfo.Location = New System.Drawing.Point(0, 0)
		Me.TDBGridSale.PreviewInfo.Size = New System.Drawing.Size(0, 0)
		Me.TDBGridSale.PreviewInfo.ZoomFactor = 75.0R
		Me.TDBGridSale.PrintInfo.PageSettings = CType(resources.GetObject("TDBGridSale.PrintInfo.PageSettings"), System.Drawing.Printing.PageSettings)
		Me.TDBGridSale.RowHeight = 15
		Me.TDBGridSale.Size = New System.Drawing.Size(750, 261)
		Me.TDBGridSale.TabIndex = 66
		Me.TDBGridSale.PropBag = resources.GetString("TDBGridSale.PropBag")
		'
		'GEcboOpeCrit
		'
		Me.GEcboOpeCrit.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
		Me.GEcboOpeCrit.BoundText = ""
		Me.GEcboOpeCrit.DatabaseName = Nothing
		Me.GEcboOpeCrit.Domain = "0"
		Me.GEcboOpeCrit.EmptyAllowed = False
		Me.GEcboOpeCrit.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.GEcboOpeCrit.FontSize = 10
		Me.GEcboOpeCrit.GEnabled = True
		Me.GEcboOpeCrit.Language = Nothing
		Me.GEcboOpeCrit.Location = New System.Drawing.Point(178, 64)
		Me.GEcboOpeCrit.Name = "GEcboOpeCrit"
		Me.GEcboOpeCrit.Size = New System.Drawing.Size(40, 26)
		Me.GEcboOpeCrit.TabIndex = 60
		'
		'cmdList
		'
		Me.cmdList.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.cmdList.BackColor = System.Drawing.SystemColors.Control
		Me.cmdList.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdList.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdList.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdList.Location = New System.Drawing.Point(696, 56)
		Me.cmdList.Name = "cmdList"
		Me.cmdList.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdList.Size = New System.Drawing.Size(73, 22)
		' Mono keeps 4 pixels inside each side of a button for its caption and draws no line that does not
		' fit whole there: the padding gives the caption's line its room in 22 pixels.
		Me.cmdList.Padding = New System.Windows.Forms.Padding(0, -2, 0, -2)
		Me.cmdList.TabIndex = 64
		Me.cmdList.Text = "Lister"
		Me.cmdList.UseVisualStyleBackColor = True
		'
		'cmdClean
		'
		Me.cmdClean.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.cmdClean.BackColor = System.Drawing.SystemColors.Control
		Me.cmdClean.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdClean.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdClean.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdClean.Location = New System.Drawing.Point(696, 80)
		Me.cmdClean.Name = "cmdClean"
		Me.cmdClean.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdClean.Size = New System.Drawing.Size(73, 22)
		Me.cmdClean.Padding = New System.Windows.Forms.Padding(0, -2, 0, -2)
		Me.cmdClean.TabIndex = 65
		Me.cmdClean.Text = "Effacer"
		Me.cmdClean.UseVisualStyleBackColor = True
		'
		'cboNumBadge
		'
		Me.cboNumBadge.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.cboNumBadge.Location = New System.Drawing.Point(130, 16)
		Me.cboNumBadge.Name = "cboNumBadge"
		Me.cboNumBadge.OcxState = CType(resources.GetObject("cboNumBadge.OcxState"), System.Windows.Forms.AxHost.State)
		Me.cboNumBadge.Size = New System.Drawing.Size(311, 22)
		Me.cboNumBadge.TabIndex = 55
		'
		'ImageList1
		'
		Me.ImageList1.Enabled = True
		Me.ImageList1.Location = New System.Drawing.Point(14, 338)
		Me.ImageList1.Name = "ImageList1"
		Me.ImageList1.OcxState = CType(resources.GetObject("ImageList1.OcxState"), System.Windows.Forms.AxHost.State)
		Me.ImageList1.Size = New System.Drawing.Size(38, 38)
		Me.ImageList1.TabIndex = 74
		'
		'_SSTab_TabPage4
		'
		Me._SSTab_TabPage4.BackColor = System.Drawing.SystemColors.Control
		Me._SSTab_TabPage4.Controls.Add(Me.WebBrowser1)
		Me._SSTab_TabPage4.Controls.Add(Me.lblSerialNum)
		Me._SSTab_TabPage4.Controls.Add(Me.lblNumCtrl)
		Me._SSTab_TabPage4.Controls.Add(Me.lblCashdesk)
		Me._SSTab_TabPage4.Controls.Add(Me.mskCashdesk)
		Me._SSTab_TabPage4.Controls.Add(Me.fraPeriod)
		Me._SSTab_TabPage4.Controls.Add(Me.cmdConso)
		Me._SSTab_TabPage4.Controls.Add(Me.mskNumCtrl)
		Me._SSTab_TabPage4.Controls.Add(Me.cboNumCard)
		Me._SSTab_TabPage4.Location = New System.Drawing.Point(4, 22)
		Me._SSTab_TabPage4.Name = "_SSTab_TabPage4"
		Me._SSTab_TabPage4.Size = New System.Drawing.Size(780, 435)
		Me._SSTab_TabPage4.TabIndex = 4
		Me._SSTab_TabPage4.Text = "5- Consommation"
		'
		'WebBrowser1
		'
		Me.WebBrowser1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.WebBrowser1.Location = New System.Drawing.Point(31, 121)
		Me.WebBrowser1.MinimumSize = New System.Drawing.Size(20, 20)
		Me.WebBrowser1.Name = "WebBrowser1"
		Me.WebBrowser1.Size = New System.Drawing.Size(739, 267)
		Me.WebBrowser1.TabIndex = 87
		Me.WebBrowser1.Visible = False
		'
		'lblSerialNum
		'
		Me.lblSerialNum.AutoSize = True
		Me.lblSerialNum.BackColor = System.Drawing.SystemColors.Control
		Me.lblSerialNum.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblSerialNum.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblSerialNum.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblSerialNum.Location = New System.Drawing.Point(31, 19)
		Me.lblSerialNum.Name = "lblSerialNum"
		Me.lblSerialNum.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblSerialNum.Size = New System.Drawing.Size(82, 16)
		Me.lblSerialNum.TabIndex = 73
		Me.lblSerialNum.Text = "N° de carte :"
		'
		'lblNumCtrl
		'
		Me.lblNumCtrl.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.lblNumCtrl.AutoSize = True
		Me.lblNumCtrl.BackColor = System.Drawing.SystemColors.Control
		Me.lblNumCtrl.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblNumCtrl.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblNumCtrl.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblNumCtrl.Location = New System.Drawing.Point(435, 19)
		Me.lblNumCtrl.Name = "lblNumCtrl"
		Me.lblNumCtrl.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblNumCtrl.Size = New System.Drawing.Size(99, 16)
		Me.lblNumCtrl.TabIndex = 75
		Me.lblNumCtrl.Text = "N° de contrôle :"
		'
		'lblCashdesk
		'
		Me.lblCashdesk.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.lblCashdesk.AutoSize = True
		Me.lblCashdesk.BackColor = System.Drawing.SystemColors.Control
		Me.lblCashdesk.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblCashdesk.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblCashdesk.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblCashdesk.Location = New System.Drawing.Point(643, 19)
		Me.lblCashdesk.Name = "lblCashdesk"
		Me.lblCashdesk.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblCashdesk.Size = New System.Drawing.Size(88, 16)
		Me.lblCashdesk.TabIndex = 77
		Me.lblCashdesk.Text = "N° de caisse :"
		'
		'mskCashdesk
		'
		Me.mskCashdesk.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.mskCashdesk.BackColor = System.Drawing.SystemColors.Window
		Me.mskCashdesk.BorderStyle = CType(1, Short)
		Me.mskCashdesk.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.mskCashdesk.FontBold = False
		Me.mskCashdesk.FontSize = CType(10, Short)
		Me.mskCashdesk.GEnabled = True
		Me.mskCashdesk.Location = New System.Drawing.Point(734, 16)
		Me.mskCashdesk.Mask = "99"
		Me.mskCashdesk.MaxLength = CType(2, Short)
		Me.mskCashdesk.Name = "mskCashdesk"
		Me.mskCashdesk.PasswordChar = ""
		Me.mskCashdesk.PromptInclude = False
		Me.mskCashdesk.Size = New System.Drawing.Size(36, 23)
		Me.mskCashdesk.TabIndex = 78
		Me.mskCashdesk.UpperLower = True
		'
		'fraPeriod
		'
		Me.fraPeriod.BackColor = System.Drawing.SystemColors.Control
		Me.fraPeriod.Controls.Add(Me.cmdUsing)
		Me.fraPeriod.Controls.Add(Me.cmdPeriod)
		Me.fraPeriod.Controls.Add(Me.mskDateDeb)
		Me.fraPeriod.Controls.Add(Me.mskDateEnd)
		Me.fraPeriod.Controls.Add(Me.lblDeb)
		Me.fraPeriod.Controls.Add(Me.lblEnd)
		Me.fraPeriod.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.fraPeriod.Location = New System.Drawing.Point(31, 47)
		Me.fraPeriod.Name = "fraPeriod"
		Me.fraPeriod.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.fraPeriod.Size = New System.Drawing.Size(433, 52)
		Me.fraPeriod.TabIndex = 79
		Me.fraPeriod.TabStop = False
		Me.fraPeriod.Text = "Période de consultation"
		Me.fraPeriod.UseCompatibleTextRendering = True
		'
		'cmdUsing
		'
		Me.cmdUsing.BackColor = System.Drawing.SystemColors.Control
		Me.cmdUsing.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdUsing.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdUsing.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdUsing.Image = CType(resources.GetObject("cmdUsing.Image"), System.Drawing.Image)
		Me.cmdUsing.Location = New System.Drawing.Point(18, 19)
		Me.cmdUsing.Name = "cmdUsing"
		Me.cmdUsing.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdUsing.Size = New System.Drawing.Size(26, 26)
		Me.cmdUsing.TabIndex = 80
		Me.cmdUsing.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.cmdUsing.UseVisualStyleBackColor = True
		'
		'cmdPeriod
		'
		Me.cmdPeriod.BackColor = System.Drawing.SystemColors.Control
		Me.cmdPeriod.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdPeriod.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdPeriod.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdPeriod.Image = CType(resources.GetObject("cmdPeriod.Image"), System.Drawing.Image)
		Me.cmdPeriod.Location = New System.Drawing.Point(60, 19)
		Me.cmdPeriod.Name = "cmdPeriod"
		Me.cmdPeriod.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdPeriod.Size = New System.Drawing.Size(26, 26)
		Me.cmdPeriod.TabIndex = 81
		Me.cmdPeriod.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.cmdPeriod.UseVisualStyleBackColor = True
		'
		'mskDateDeb
		'
		Me.mskDateDeb.BackColor = System.Drawing.SystemColors.Window
		Me.mskDateDeb.BorderStyle = CType(1, Short)
		Me.mskDateDeb.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.mskDateDeb.FontBold = False
		Me.mskDateDeb.FontSize = CType(10, Short)
		Me.mskDateDeb.GEnabled = True
		Me.mskDateDeb.Location = New System.Drawing.Point(148, 21)
		Me.mskDateDeb.Mask = "##/##/####"
		Me.mskDateDeb.MaxLength = CType(0, Short)
		Me.mskDateDeb.Name = "mskDateDeb"
		Me.mskDateDeb.PasswordChar = ""
		Me.mskDateDeb.PromptInclude = True
		Me.mskDateDeb.Size = New System.Drawing.Size(109, 23)
		Me.mskDateDeb.TabIndex = 83
		Me.mskDateDeb.UpperLower = True
		'
		'mskDateEnd
		'
		Me.mskDateEnd.BackColor = System.Drawing.SystemColors.Window
		Me.mskDateEnd.BorderStyle = CType(1, Short)
		Me.mskDateEnd.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.mskDateEnd.FontBold = False
		Me.mskDateEnd.FontSize = CType(10, Short)
		Me.mskDateEnd.GEnabled = True
		Me.mskDateEnd.Location = New System.Drawing.Point(309, 21)
		Me.mskDateEnd.Mask = "##/##/####"
		Me.mskDateEnd.MaxLength = CType(0, Short)
		Me.mskDateEnd.Name = "mskDateEnd"
		Me.mskDateEnd.PasswordChar = ""
		Me.mskDateEnd.PromptInclude = True
		Me.mskDateEnd.Size = New System.Drawing.Size(109, 23)
		Me.mskDateEnd.TabIndex = 85
		Me.mskDateEnd.UpperLower = True
		'
		'lblDeb
		'
		Me.lblDeb.BackColor = System.Drawing.SystemColors.Control
		Me.lblDeb.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblDeb.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblDeb.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblDeb.Location = New System.Drawing.Point(96, 24)
		Me.lblDeb.Name = "lblDeb"
		Me.lblDeb.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblDeb.Size = New System.Drawing.Size(45, 17)
		Me.lblDeb.TabIndex = 82
		Me.lblDeb.Text = "Début :"
		'
		'lblEnd
		'
		Me.lblEnd.AutoSize = True
		Me.lblEnd.BackColor = System.Drawing.SystemColors.Control
		Me.lblEnd.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblEnd.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblEnd.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblEnd.Location = New System.Drawing.Point(273, 24)
		Me.lblEnd.Name = "lblEnd"
		Me.lblEnd.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblEnd.Size = New System.Drawing.Size(34, 16)
		Me.lblEnd.TabIndex = 84
		Me.lblEnd.Text = "Fin :"
		'
		'cmdConso
		'
		Me.cmdConso.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.cmdConso.BackColor = System.Drawing.SystemColors.Control
		Me.cmdConso.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdConso.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdConso.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdConso.Location = New System.Drawing.Point(550, 68)
		Me.cmdConso.Name = "cmdConso"
		Me.cmdConso.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdConso.Size = New System.Drawing.Size(219, 27)
		Me.cmdConso.TabIndex = 86
		Me.cmdConso.Text = "&Etat de la consommation"
		Me.cmdConso.UseVisualStyleBackColor = True
		'
		'mskNumCtrl
		'
		Me.mskNumCtrl.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.mskNumCtrl.BackColor = System.Drawing.SystemColors.Window
		Me.mskNumCtrl.BorderStyle = CType(1, Short)
		Me.mskNumCtrl.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.mskNumCtrl.FontBold = False
		Me.mskNumCtrl.FontSize = CType(10, Short)
		Me.mskNumCtrl.GEnabled = True
		Me.mskNumCtrl.Location = New System.Drawing.Point(534, 16)
		Me.mskNumCtrl.Mask = "999999"
		Me.mskNumCtrl.MaxLength = CType(6, Short)
		Me.mskNumCtrl.Name = "mskNumCtrl"
		Me.mskNumCtrl.PasswordChar = ""
		Me.mskNumCtrl.PromptInclude = False
		Me.mskNumCtrl.Size = New System.Drawing.Size(86, 23)
		Me.mskNumCtrl.TabIndex = 76
		Me.mskNumCtrl.UpperLower = True
		'
		'cboNumCard
		'
		Me.cboNumCard.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.cboNumCard.Location = New System.Drawing.Point(116, 15)
		Me.cboNumCard.Name = "cboNumCard"
		Me.cboNumCard.OcxState = CType(resources.GetObject("cboNumCard.OcxState"), System.Windows.Forms.AxHost.State)
		Me.cboNumCard.Size = New System.Drawing.Size(309, 22)
		Me.cboNumCard.TabIndex = 74
		'
		'_SSTab_TabPage5
		'
		Me._SSTab_TabPage5.BackColor = System.Drawing.SystemColors.Control
		Me._SSTab_TabPage5.Controls.Add(Me.lblMOpeDate)
		Me._SSTab_TabPage5.Controls.Add(Me.TDBGridMiles)
		Me._SSTab_TabPage5.Controls.Add(Me.lblMiles)
		Me._SSTab_TabPage5.Controls.Add(Me.lblMilesValue)
		Me._SSTab_TabPage5.Controls.Add(Me.mskMOpeDate)
		Me._SSTab_TabPage5.Controls.Add(Me.GEcboMOpeCrit)
		Me._SSTab_TabPage5.Controls.Add(Me.cmdMList)
		Me._SSTab_TabPage5.Controls.Add(Me.cmdMClean)
		Me._SSTab_TabPage5.Location = New System.Drawing.Point(4, 22)
		Me._SSTab_TabPage5.Name = "_SSTab_TabPage5"
		Me._SSTab_TabPage5.Size = New System.Drawing.Size(780, 435)
		Me._SSTab_TabPage5.TabIndex = 5
		Me._SSTab_TabPage5.Text = "6- Miles"
		'
		'lblMOpeDate
		'
		Me.lblMOpeDate.AutoSize = True
		Me.lblMOpeDate.BackColor = System.Drawing.SystemColors.Control
		Me.lblMOpeDate.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblMOpeDate.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblMOpeDate.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblMOpeDate.Location = New System.Drawing.Point(177, 53)
		Me.lblMOpeDate.Name = "lblMOpeDate"
		Me.lblMOpeDate.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblMOpeDate.Size = New System.Drawing.Size(68, 13)
		Me.lblMOpeDate.TabIndex = 2
		Me.lblMOpeDate.Text = "lblMOpeDate"
		Me.lblMOpeDate.Visible = False
		'
		'TDBGridMiles
		'
		Me.TDBGridMiles.AllowColMove = False
		Me.TDBGridMiles.AllowFilter = False
		Me.TDBGridMiles.AllowSort = False
		Me.TDBGridMiles.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.TDBGridMiles.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.TDBGridMiles.GroupByCaption = "Drag a column header here to group by that column"
		Me.TDBGridMiles.Images.Add(CType(resources.GetObject("TDBGridMiles.Images"), System.Drawing.Image))
		Me.TDBGridMiles.Location = New System.Drawing.Point(22, 76)
		Me.TDBGridMiles.MarqueeStyle = C1.Win.C1TrueDBGrid.MarqueeEnum.FloatingEditor
		Me.TDBGridMiles.MultiSelect = C1.Win.C1TrueDBGrid.MultiSelectEnum.Simple
		Me.TDBGridMiles.Name = "TDBGridMiles"
		Me.TDBGridMiles.PreviewInfo.Location = New System.Drawing.Point(0, 0)
		Me.TDBGridMiles.PreviewInfo.Size = New System.Drawing.Size(0, 0)
		Me.TDBGridMiles.PreviewInfo.ZoomFactor = 75.0R
		Me.TDBGridMiles.PrintInfo.PageSettings = CType(resources.GetObject("TDBGridMiles.PrintInfo.PageSettings"), System.Drawing.Printing.PageSettings)
		Me.TDBGridMiles.RowHeight = 15
		Me.TDBGridMiles.Size = New System.Drawing.Size(746, 341)
		Me.TDBGridMiles.TabIndex = 5
		Me.TDBGridMiles.PropBag = resources.GetString("TDBGridMiles.PropBag")
		'
		'lblMiles
		'
		Me.lblMiles.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.lblMiles.AutoSize = True
		Me.lblMiles.BackColor = System.Drawing.SystemColors.Control
		Me.lblMiles.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblMiles.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblMiles.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblMiles.Location = New System.Drawing.Point(388, 420)
		Me.lblMiles.Name = "lblMiles"
		Me.lblMiles.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblMiles.Size = New System.Drawing.Size(46, 16)
		Me.lblMiles.TabIndex = 6
		Me.lblMiles.Text = "Total :"
		'
		'lblMilesValue
		'
		Me.lblMilesValue.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.lblMilesValue.AutoSize = True
		Me.lblMilesValue.BackColor = System.Drawing.SystemColors.Control
		Me.lblMilesValue.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblMilesValue.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblMilesValue.ForeColor = System.Drawing.Color.Black
		Me.lblMilesValue.Location = New System.Drawing.Point(734, 420)
		Me.lblMilesValue.Name = "lblMilesValue"
		Me.lblMilesValue.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblMilesValue.Size = New System.Drawing.Size(39, 16)
		Me.lblMilesValue.TabIndex = 7
		Me.lblMilesValue.Text = "total"
		Me.lblMilesValue.TextAlign = System.Drawing.ContentAlignment.TopRight
		'
		'mskMOpeDate
		'
		Me.mskMOpeDate.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
		Me.mskMOpeDate.BorderStyle = CType(1, Short)
		Me.mskMOpeDate.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.mskMOpeDate.FontBold = False
		Me.mskMOpeDate.FontSize = CType(10, Short)
		Me.mskMOpeDate.GEnabled = True
		Me.mskMOpeDate.Location = New System.Drawing.Point(68, 47)
		Me.mskMOpeDate.Mask = "##/##/####"
		Me.mskMOpeDate.MaxLength = CType(0, Short)
		Me.mskMOpeDate.Name = "mskMOpeDate"
		Me.mskMOpeDate.PasswordChar = ""
		Me.mskMOpeDate.PromptInclude = True
		Me.mskMOpeDate.Size = New System.Drawing.Size(103, 23)
		Me.mskMOpeDate.TabIndex = 1
		Me.mskMOpeDate.UpperLower = True
		'
		'GEcboMOpeCrit
		'
		Me.GEcboMOpeCrit.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
		Me.GEcboMOpeCrit.BoundText = ""
		Me.GEcboMOpeCrit.DatabaseName = Nothing
		Me.GEcboMOpeCrit.Domain = "0"
		Me.GEcboMOpeCrit.EmptyAllowed = False
		Me.GEcboMOpeCrit.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.GEcboMOpeCrit.FontSize = 10
		Me.GEcboMOpeCrit.GEnabled = True
		Me.GEcboMOpeCrit.Language = Nothing
		Me.GEcboMOpeCrit.Location = New System.Drawing.Point(22, 47)
		Me.GEcboMOpeCrit.Name = "GEcboMOpeCrit"
		Me.GEcboMOpeCrit.Size = New System.Drawing.Size(40, 23)
		Me.GEcboMOpeCrit.TabIndex = 0
		'
		'cmdMList
		'
		Me.cmdMList.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.cmdMList.BackColor = System.Drawing.SystemColors.Control
		Me.cmdMList.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdMList.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdMList.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdMList.Location = New System.Drawing.Point(695, 19)
		Me.cmdMList.Name = "cmdMList"
		Me.cmdMList.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdMList.Size = New System.Drawing.Size(73, 22)
		' Room for the caption's line under Mono, as cmdList's.
		Me.cmdMList.Padding = New System.Windows.Forms.Padding(0, -2, 0, -2)
		Me.cmdMList.TabIndex = 3
		Me.cmdMList.Text = "Lister"
		Me.cmdMList.UseVisualStyleBackColor = True
		'
		'cmdMClean
		'
		Me.cmdMClean.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.cmdMClean.BackColor = System.Drawing.SystemColors.Control
		Me.cmdMClean.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdMClean.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdMClean.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdMClean.Location = New System.Drawing.Point(695, 48)
		Me.cmdMClean.Name = "cmdMClean"
		Me.cmdMClean.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdMClean.Size = New System.Drawing.Size(73, 22)
		Me.cmdMClean.Padding = New System.Windows.Forms.Padding(0, -2, 0, -2)
		Me.cmdMClean.TabIndex = 4
		Me.cmdMClean.Text = "Effacer"
		Me.cmdMClean.UseVisualStyleBackColor = True
		'
		'ImgListBlocking
		'
		' Placeholder: the list's images are not in the repository (its resx is missing); 3 blank images stand in.
		Me.ImgListBlocking.Images.AddRange(System.Linq.Enumerable.Repeat(Of System.Drawing.Image)(New System.Drawing.Bitmap(16, 16), 3).ToArray())
		Me.ImgListBlocking.TransparentColor = System.Drawing.Color.Transparent
		Me.ImgListBlocking.Images.SetKeyName(0, "")
		Me.ImgListBlocking.Images.SetKeyName(1, "")
		Me.ImgListBlocking.Images.SetKeyName(2, "")
		'
		'ImgListFavourite
		'
		' Placeholder: the list's images are not in the repository (its resx is missing); 1 blank image stands in.
		Me.ImgListFavourite.Images.AddRange(System.Linq.Enumerable.Repeat(Of System.Drawing.Image)(New System.Drawing.Bitmap(16, 16), 1).ToArray())
		Me.ImgListFavourite.TransparentColor = System.Drawing.Color.Transparent
		Me.ImgListFavourite.Images.SetKeyName(0, "SetAsFavorite.png")
		'
		'mdiClient
		'
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.CancelButton = Me.cmdCancel
		Me.ClientSize = New System.Drawing.Size(802, 560)
		Me.Controls.Add(Me.picICOClient)
		Me.Controls.Add(Me.fraExternalRef)
		Me.Controls.Add(Me.fraCode)
		Me.Controls.Add(Me.cmdOK)
		Me.Controls.Add(Me.cmdCancel)
		Me.Controls.Add(Me.cmdHelp)
		Me.Controls.Add(Me.SSTab)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.Location = New System.Drawing.Point(3, 22)
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.MinimumSize = New System.Drawing.Size(815, 560)
		Me.Name = "mdiClient"
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ShowInTaskbar = False
		Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.Text = "frmClient"
		CType(Me.picICOClient, System.ComponentModel.ISupportInitialize).EndInit()
		Me.fraExternalRef.ResumeLayout(False)
		Me.fraExternalRef.PerformLayout()
		CType(Me.Picture1, System.ComponentModel.ISupportInitialize).EndInit()
		Me.fraCode.ResumeLayout(False)
		Me.fraCode.PerformLayout()
		CType(Me.picContract, System.ComponentModel.ISupportInitialize).EndInit()
		Me.SSTab.ResumeLayout(False)
		Me._SSTab_TabPage0.ResumeLayout(False)
		Me.fraCaracteristiques.ResumeLayout(False)
		Me.fraCaracteristiques.PerformLayout()
		Me.grpMailing.ResumeLayout(False)
		Me.grpMailing.PerformLayout()
		Me.fraSexe.ResumeLayout(False)
		Me.Panel13.ResumeLayout(False)
		CType(Me.picClient, System.ComponentModel.ISupportInitialize).EndInit()
		Me.TableLayoutPanel2.ResumeLayout(False)
		Me.Panel5.ResumeLayout(False)
		Me.Panel5.PerformLayout()
		CType(Me.mskTel, System.ComponentModel.ISupportInitialize).EndInit()
		Me.Panel16.ResumeLayout(False)
		Me.Panel16.PerformLayout()
		CType(Me.GComboHeading, System.ComponentModel.ISupportInitialize).EndInit()
		Me.Panel6.ResumeLayout(False)
		Me.Panel6.PerformLayout()
		CType(Me.mskMobil, System.ComponentModel.ISupportInitialize).EndInit()
		Me.Panel17.ResumeLayout(False)
		Me.Panel17.PerformLayout()
		CType(Me.mskBirthDate, System.ComponentModel.ISupportInitialize).EndInit()
		Me.Panel7.ResumeLayout(False)
		Me.Panel7.PerformLayout()
		CType(Me.mskFax, System.ComponentModel.ISupportInitialize).EndInit()
		Me.Panel15.ResumeLayout(False)
		Me.Panel15.PerformLayout()
		CType(Me.GComboNationality, System.ComponentModel.ISupportInitialize).EndInit()
		Me.TableLayoutPanel1.ResumeLayout(False)
		Me.Panel1.ResumeLayout(False)
		Me.Panel1.PerformLayout()
		CType(Me.GComboCC, System.ComponentModel.ISupportInitialize).EndInit()
		Me.Panel2.ResumeLayout(False)
		Me.Panel2.PerformLayout()
		CType(Me.GComboCType, System.ComponentModel.ISupportInitialize).EndInit()
		Me.Panel4.ResumeLayout(False)
		Me.Panel4.PerformLayout()
		CType(Me.mskSurname, System.ComponentModel.ISupportInitialize).EndInit()
		Me.Panel3.ResumeLayout(False)
		Me.Panel3.PerformLayout()
		CType(Me.mskName, System.ComponentModel.ISupportInitialize).EndInit()
		Me.fraAd.ResumeLayout(False)
		Me.TableLayoutPanel4.ResumeLayout(False)
		Me.Panel8.ResumeLayout(False)
		Me.Panel8.PerformLayout()
		CType(Me.mskPost, System.ComponentModel.ISupportInitialize).EndInit()
		Me.Panel9.ResumeLayout(False)
		Me.Panel9.PerformLayout()
		CType(Me.mskTown, System.ComponentModel.ISupportInitialize).EndInit()
		Me.Panel10.ResumeLayout(False)
		Me.Panel10.PerformLayout()
		CType(Me.GComboCountry, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.mskAd1, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.mskAd2, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.mskAd3, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.mskAd4, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.mskMail, System.ComponentModel.ISupportInitialize).EndInit()
		Me._SSTab_TabPage1.ResumeLayout(False)
		Me._SSTab_TabPage1.PerformLayout()
		Me.fraIdentity.ResumeLayout(False)
		Me.TableLayoutPanel5.ResumeLayout(False)
		Me.Panel11.ResumeLayout(False)
		Me.Panel11.PerformLayout()
		CType(Me.GComboIdentity, System.ComponentModel.ISupportInitialize).EndInit()
		Me.Panel12.ResumeLayout(False)
		Me.Panel12.PerformLayout()
		CType(Me.GMaskIdentityNum, System.ComponentModel.ISupportInitialize).EndInit()
		Me._SSTab_TabPage2.ResumeLayout(False)
		CType(Me.TDBGridHisto, System.ComponentModel.ISupportInitialize).EndInit()
		Me.FlowLayoutPanelCards.ResumeLayout(False)
		Me._SSTab_TabPage3.ResumeLayout(False)
		Me._SSTab_TabPage3.PerformLayout()
		CType(Me.GEcboTaxCrit, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.GComboTax, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.GEcboAccCrit, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.mskOpeDate, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.mskAccDate, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.TDBGridSale, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.GEcboOpeCrit, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.cboNumBadge, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.ImageList1, System.ComponentModel.ISupportInitialize).EndInit()
		Me._SSTab_TabPage4.ResumeLayout(False)
		Me._SSTab_TabPage4.PerformLayout()
		CType(Me.mskCashdesk, System.ComponentModel.ISupportInitialize).EndInit()
		Me.fraPeriod.ResumeLayout(False)
		Me.fraPeriod.PerformLayout()
		CType(Me.mskDateDeb, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.mskDateEnd, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.mskNumCtrl, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.cboNumCard, System.ComponentModel.ISupportInitialize).EndInit()
		Me._SSTab_TabPage5.ResumeLayout(False)
		Me._SSTab_TabPage5.PerformLayout()
		CType(Me.TDBGridMiles, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.mskMOpeDate, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.GEcboMOpeCrit, System.ComponentModel.ISupportInitialize).EndInit()
		Me.ResumeLayout(False)

	End Sub
#End Region
End Class
