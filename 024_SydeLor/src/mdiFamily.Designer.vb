<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class mdiFamily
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
	Public WithEvents picOrder As System.Windows.Forms.PictureBox
	Public WithEvents chkMailing As System.Windows.Forms.CheckBox
	Public WithEvents cmdDelete As System.Windows.Forms.Button
	Public WithEvents cmdAdd As System.Windows.Forms.Button
	Public WithEvents cmdOpen As System.Windows.Forms.Button
	Public WithEvents TDBGrid1 As C1.Win.C1TrueDBGrid.C1TrueDBGrid
	Public WithEvents fraMember As System.Windows.Forms.GroupBox
	Public WithEvents lblCode As System.Windows.Forms.Label
	Public WithEvents lblCodeValue As System.Windows.Forms.Label
	Public WithEvents fraId As System.Windows.Forms.GroupBox
	Public WithEvents cmdOK As System.Windows.Forms.Button
	Public WithEvents cmdCancel As System.Windows.Forms.Button
	Public WithEvents cmdHelp As System.Windows.Forms.Button
	Public WithEvents mskLabel As GXMask.GMask
    Public WithEvents GcboType As GXCombo.GCombo
	Public WithEvents Picture1 As System.Windows.Forms.PictureBox
	Public WithEvents lblFRef As System.Windows.Forms.Label
	Public WithEvents lblFRefValue As System.Windows.Forms.Label
	Public WithEvents fraExternalRef As System.Windows.Forms.GroupBox
	Public WithEvents lblFType As System.Windows.Forms.Label
    Friend WithEvents cmdClient As System.Windows.Forms.Button
    Friend WithEvents cmdNewCli As System.Windows.Forms.Button
    Public WithEvents picMember As System.Windows.Forms.PictureBox
    Friend WithEvents chkCommercialMailing As System.Windows.Forms.CheckBox
    Friend WithEvents chkThirdPartMailing As System.Windows.Forms.CheckBox
    Friend WithEvents grpMailing As System.Windows.Forms.GroupBox
    Public WithEvents lblLabel As System.Windows.Forms.Label
    Public frmMain As System.Windows.Forms.Form
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(mdiFamily))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.picOrder = New System.Windows.Forms.PictureBox
        Me.chkMailing = New System.Windows.Forms.CheckBox
        Me.fraMember = New System.Windows.Forms.GroupBox
        Me.cmdNewCli = New System.Windows.Forms.Button
        Me.picMember = New System.Windows.Forms.PictureBox
        Me.cmdClient = New System.Windows.Forms.Button
        Me.cmdDelete = New System.Windows.Forms.Button
        Me.cmdAdd = New System.Windows.Forms.Button
        Me.cmdOpen = New System.Windows.Forms.Button
        Me.TDBGrid1 = New C1.Win.C1TrueDBGrid.C1TrueDBGrid
        Me.fraId = New System.Windows.Forms.GroupBox
        Me.lblCode = New System.Windows.Forms.Label
        Me.lblCodeValue = New System.Windows.Forms.Label
        Me.cmdOK = New System.Windows.Forms.Button
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.cmdHelp = New System.Windows.Forms.Button
        Me.mskLabel = New GXMask.GMask
        Me.GcboType = New GXCombo.GCombo
        Me.fraExternalRef = New System.Windows.Forms.GroupBox
        Me.Picture1 = New System.Windows.Forms.PictureBox
        Me.lblFRef = New System.Windows.Forms.Label
        Me.lblFRefValue = New System.Windows.Forms.Label
        Me.lblFType = New System.Windows.Forms.Label
        Me.lblLabel = New System.Windows.Forms.Label
        Me.chkCommercialMailing = New System.Windows.Forms.CheckBox
        Me.chkThirdPartMailing = New System.Windows.Forms.CheckBox
        Me.grpMailing = New System.Windows.Forms.GroupBox
        CType(Me.picOrder, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.fraMember.SuspendLayout()
        CType(Me.picMember, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TDBGrid1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.fraId.SuspendLayout()
        CType(Me.mskLabel, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GcboType, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.fraExternalRef.SuspendLayout()
        CType(Me.Picture1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpMailing.SuspendLayout()
        Me.SuspendLayout()
        '
        'picOrder
        '
        Me.picOrder.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
        Me.picOrder.BackColor = System.Drawing.SystemColors.Control
        Me.picOrder.Cursor = System.Windows.Forms.Cursors.Default
        Me.picOrder.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.picOrder.ForeColor = System.Drawing.SystemColors.WindowText
        Me.picOrder.Image = CType(resources.GetObject("picOrder.Image"), System.Drawing.Image)
        Me.picOrder.Location = New System.Drawing.Point(513, 10)
        Me.picOrder.Name = "picOrder"
        Me.picOrder.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.picOrder.Size = New System.Drawing.Size(33, 33)
        Me.picOrder.TabIndex = 6
        Me.picOrder.TabStop = False
        '
        'chkMailing
        '
        Me.chkMailing.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
        Me.chkMailing.AutoSize = True
        Me.chkMailing.BackColor = System.Drawing.SystemColors.Control
        Me.chkMailing.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkMailing.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkMailing.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkMailing.Location = New System.Drawing.Point(277, 16)
        Me.chkMailing.Name = "chkMailing"
        Me.chkMailing.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkMailing.Size = New System.Drawing.Size(115, 17)
        Me.chkMailing.TabIndex = 11
        Me.chkMailing.Text = "Newletter autorisé"
        Me.chkMailing.UseVisualStyleBackColor = False
        '
        'fraMember
        '
        Me.fraMember.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.fraMember.BackColor = System.Drawing.SystemColors.Control
        Me.fraMember.Controls.Add(Me.cmdNewCli)
        Me.fraMember.Controls.Add(Me.picMember)
        Me.fraMember.Controls.Add(Me.cmdClient)
        Me.fraMember.Controls.Add(Me.cmdDelete)
        Me.fraMember.Controls.Add(Me.cmdAdd)
        Me.fraMember.Controls.Add(Me.cmdOpen)
        Me.fraMember.Controls.Add(Me.TDBGrid1)
        Me.fraMember.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraMember.Location = New System.Drawing.Point(18, 168)
        Me.fraMember.Name = "fraMember"
        Me.fraMember.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraMember.Size = New System.Drawing.Size(777, 314)
        Me.fraMember.TabIndex = 12
        Me.fraMember.TabStop = False
        Me.fraMember.Text = "Membre"
        Me.fraMember.UseCompatibleTextRendering = True
        '
        'cmdNewCli
        '
        Me.cmdNewCli.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdNewCli.BackColor = System.Drawing.SystemColors.Control
        Me.cmdNewCli.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdNewCli.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdNewCli.Location = New System.Drawing.Point(650, 271)
        Me.cmdNewCli.Name = "cmdNewCli"
        Me.cmdNewCli.Size = New System.Drawing.Size(100, 27)
        Me.cmdNewCli.TabIndex = 18
        Me.cmdNewCli.Text = "cmdNew"
        Me.cmdNewCli.UseVisualStyleBackColor = True
        '
        'picMember
        '
        Me.picMember.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
        Me.picMember.BackColor = System.Drawing.SystemColors.Control
        Me.picMember.Cursor = System.Windows.Forms.Cursors.Default
        Me.picMember.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.picMember.ForeColor = System.Drawing.SystemColors.WindowText
        Me.picMember.Location = New System.Drawing.Point(738, 10)
        Me.picMember.Name = "picMember"
        Me.picMember.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.picMember.Size = New System.Drawing.Size(33, 33)
        Me.picMember.TabIndex = 20
        Me.picMember.TabStop = False
        Me.picMember.Visible = False
        '
        'cmdClient
        '
        Me.cmdClient.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdClient.BackColor = System.Drawing.SystemColors.Control
        Me.cmdClient.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdClient.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdClient.Location = New System.Drawing.Point(544, 271)
        Me.cmdClient.Name = "cmdClient"
        Me.cmdClient.Size = New System.Drawing.Size(100, 27)
        Me.cmdClient.TabIndex = 17
        Me.cmdClient.Text = "cmdClient"
        Me.cmdClient.UseVisualStyleBackColor = True
        '
        'cmdDelete
        '
        Me.cmdDelete.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdDelete.BackColor = System.Drawing.SystemColors.Control
        Me.cmdDelete.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdDelete.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdDelete.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdDelete.Location = New System.Drawing.Point(441, 271)
        Me.cmdDelete.Name = "cmdDelete"
        Me.cmdDelete.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdDelete.Size = New System.Drawing.Size(97, 27)
        Me.cmdDelete.TabIndex = 16
        Me.cmdDelete.Text = "cmdDelete"
        Me.cmdDelete.UseVisualStyleBackColor = True
        '
        'cmdAdd
        '
        Me.cmdAdd.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdAdd.BackColor = System.Drawing.SystemColors.Control
        Me.cmdAdd.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdAdd.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdAdd.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdAdd.Location = New System.Drawing.Point(338, 271)
        Me.cmdAdd.Name = "cmdAdd"
        Me.cmdAdd.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdAdd.Size = New System.Drawing.Size(97, 27)
        Me.cmdAdd.TabIndex = 15
        Me.cmdAdd.Text = "cmdAdd"
        Me.cmdAdd.UseVisualStyleBackColor = True
        '
        'cmdOpen
        '
        Me.cmdOpen.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdOpen.BackColor = System.Drawing.SystemColors.Control
        Me.cmdOpen.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdOpen.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdOpen.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdOpen.Location = New System.Drawing.Point(235, 271)
        Me.cmdOpen.Name = "cmdOpen"
        Me.cmdOpen.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdOpen.Size = New System.Drawing.Size(97, 27)
        Me.cmdOpen.TabIndex = 14
        Me.cmdOpen.Text = "cmdOpen"
        Me.cmdOpen.UseVisualStyleBackColor = True
        '
        'TDBGrid1
        '
        Me.TDBGrid1.AllowColMove = False
        Me.TDBGrid1.AllowFilter = False
        Me.TDBGrid1.AllowSort = False
        Me.TDBGrid1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TDBGrid1.CaptionHeight = 17
        Me.TDBGrid1.FetchRowStyles = True
        Me.TDBGrid1.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TDBGrid1.GroupByCaption = "Drag a column header here to group by that column"
        Me.TDBGrid1.Images.Add(CType(resources.GetObject("TDBGrid1.Images"), System.Drawing.Image))
        Me.TDBGrid1.Location = New System.Drawing.Point(27, 27)
        Me.TDBGrid1.MarqueeStyle = C1.Win.C1TrueDBGrid.MarqueeEnum.FloatingEditor
        Me.TDBGrid1.MultiSelect = C1.Win.C1TrueDBGrid.MultiSelectEnum.Simple
        Me.TDBGrid1.Name = "TDBGrid1"
        Me.TDBGrid1.PreviewInfo.Location = New System.Drawing.Point(0, 0)
        Me.TDBGrid1.PreviewInfo.Size = New System.Drawing.Size(0, 0)
        Me.TDBGrid1.PreviewInfo.ZoomFactor = 75
        Me.TDBGrid1.PrintInfo.PageSettings = CType(resources.GetObject("TDBGrid1.PrintInfo.PageSettings"), System.Drawing.Printing.PageSettings)
        Me.TDBGrid1.Size = New System.Drawing.Size(723, 229)
        Me.TDBGrid1.TabIndex = 13
        Me.TDBGrid1.PropBag = resources.GetString("TDBGrid1.PropBag")
        '
        'fraId
        '
        Me.fraId.BackColor = System.Drawing.SystemColors.Control
        Me.fraId.Controls.Add(Me.lblCode)
        Me.fraId.Controls.Add(Me.lblCodeValue)
        Me.fraId.Font = New System.Drawing.Font("Tahoma", 8.0!)
        Me.fraId.Location = New System.Drawing.Point(18, 0)
        Me.fraId.Name = "fraId"
        Me.fraId.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraId.Size = New System.Drawing.Size(219, 46)
        Me.fraId.TabIndex = 0
        Me.fraId.TabStop = False
        Me.fraId.Text = "Identification"
        Me.fraId.UseCompatibleTextRendering = True
        '
        'lblCode
        '
        Me.lblCode.AutoSize = True
        Me.lblCode.BackColor = System.Drawing.SystemColors.Control
        Me.lblCode.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCode.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCode.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblCode.Location = New System.Drawing.Point(15, 19)
        Me.lblCode.Name = "lblCode"
        Me.lblCode.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblCode.Size = New System.Drawing.Size(46, 16)
        Me.lblCode.TabIndex = 1
        Me.lblCode.Text = "Code :"
        '
        'lblCodeValue
        '
        Me.lblCodeValue.AutoSize = True
        Me.lblCodeValue.BackColor = System.Drawing.SystemColors.Control
        Me.lblCodeValue.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCodeValue.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCodeValue.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.lblCodeValue.Location = New System.Drawing.Point(78, 20)
        Me.lblCodeValue.Name = "lblCodeValue"
        Me.lblCodeValue.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblCodeValue.Size = New System.Drawing.Size(104, 16)
        Me.lblCodeValue.TabIndex = 2
        Me.lblCodeValue.Text = "lblCodeValue"
        '
        'cmdOK
        '
        Me.cmdOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdOK.BackColor = System.Drawing.SystemColors.Control
        Me.cmdOK.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdOK.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdOK.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdOK.Location = New System.Drawing.Point(543, 494)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdOK.Size = New System.Drawing.Size(80, 27)
        Me.cmdOK.TabIndex = 17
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
        Me.cmdCancel.Location = New System.Drawing.Point(629, 494)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdCancel.Size = New System.Drawing.Size(80, 27)
        Me.cmdCancel.TabIndex = 18
        Me.cmdCancel.Text = "cmdCancel"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'cmdHelp
        '
        Me.cmdHelp.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdHelp.BackColor = System.Drawing.SystemColors.Control
        Me.cmdHelp.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdHelp.Enabled = False
        Me.cmdHelp.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdHelp.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdHelp.Location = New System.Drawing.Point(715, 494)
        Me.cmdHelp.Name = "cmdHelp"
        Me.cmdHelp.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdHelp.Size = New System.Drawing.Size(80, 27)
        Me.cmdHelp.TabIndex = 19
        Me.cmdHelp.Text = "cmdHelp"
        Me.cmdHelp.UseVisualStyleBackColor = True
        '
        'mskLabel
        '
        Me.mskLabel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.mskLabel.BackColor = System.Drawing.SystemColors.Window
        Me.mskLabel.BorderStyle = CType(1, Short)
        Me.mskLabel.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.mskLabel.FontBold = False
        Me.mskLabel.FontSize = CType(10, Short)
        Me.mskLabel.GEnabled = True
        Me.mskLabel.Location = New System.Drawing.Point(150, 60)
        Me.mskLabel.Mask = Nothing
        Me.mskLabel.MaxLength = CType(64, Short)
        Me.mskLabel.Name = "mskLabel"
        Me.mskLabel.PasswordChar = Nothing
        Me.mskLabel.PromptInclude = False
        Me.mskLabel.Size = New System.Drawing.Size(645, 23)
        Me.mskLabel.TabIndex = 8
        Me.mskLabel.UpperLower = True
        '
        'GcboType
        '
        Me.GcboType.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GcboType.BackColor = System.Drawing.SystemColors.Window
        Me.GcboType.BoundColumn = Nothing
        Me.GcboType.BoundText = ""
        Me.GcboType.DSN = Nothing
        Me.GcboType.FontSize = CType(10, Short)
        Me.GcboType.GEnabled = True
        Me.GcboType.ListField = Nothing
        Me.GcboType.Location = New System.Drawing.Point(150, 94)
        Me.GcboType.Mask = Nothing
        Me.GcboType.MaxLength = CType(0, Short)
        Me.GcboType.Name = "GcboType"
        Me.GcboType.SelectedIndex = -1
        Me.GcboType.Size = New System.Drawing.Size(295, 24)
        Me.GcboType.SQL = Nothing
        Me.GcboType.TabIndex = 10
        Me.GcboType.Tabul = True
        Me.GcboType.TextProportion = 0.25
        Me.GcboType.UpperLower = False
        Me.GcboType.VisibleText = True
        '
        'fraExternalRef
        '
        Me.fraExternalRef.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.fraExternalRef.BackColor = System.Drawing.SystemColors.Control
        Me.fraExternalRef.Controls.Add(Me.picOrder)
        Me.fraExternalRef.Controls.Add(Me.Picture1)
        Me.fraExternalRef.Controls.Add(Me.lblFRef)
        Me.fraExternalRef.Controls.Add(Me.lblFRefValue)
        Me.fraExternalRef.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraExternalRef.Location = New System.Drawing.Point(243, 0)
        Me.fraExternalRef.Name = "fraExternalRef"
        Me.fraExternalRef.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraExternalRef.Size = New System.Drawing.Size(552, 46)
        Me.fraExternalRef.TabIndex = 3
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
        Me.Picture1.TabIndex = 21
        Me.Picture1.TabStop = False
        '
        'lblFRef
        '
        Me.lblFRef.AutoSize = True
        Me.lblFRef.BackColor = System.Drawing.SystemColors.Control
        Me.lblFRef.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblFRef.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFRef.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblFRef.Location = New System.Drawing.Point(16, 19)
        Me.lblFRef.Name = "lblFRef"
        Me.lblFRef.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblFRef.Size = New System.Drawing.Size(122, 16)
        Me.lblFRef.TabIndex = 4
        Me.lblFRef.Text = "Référence externe :"
        '
        'lblFRefValue
        '
        Me.lblFRefValue.AutoSize = True
        Me.lblFRefValue.BackColor = System.Drawing.SystemColors.Control
        Me.lblFRefValue.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblFRefValue.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFRefValue.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.lblFRefValue.Location = New System.Drawing.Point(155, 20)
        Me.lblFRefValue.Name = "lblFRefValue"
        Me.lblFRefValue.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblFRefValue.Size = New System.Drawing.Size(104, 16)
        Me.lblFRefValue.TabIndex = 5
        Me.lblFRefValue.Text = "lblFRefValue"
        '
        'lblFType
        '
        Me.lblFType.AutoSize = True
        Me.lblFType.BackColor = System.Drawing.SystemColors.Control
        Me.lblFType.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblFType.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFType.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblFType.Location = New System.Drawing.Point(33, 100)
        Me.lblFType.Name = "lblFType"
        Me.lblFType.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblFType.Size = New System.Drawing.Size(86, 13)
        Me.lblFType.TabIndex = 9
        Me.lblFType.Text = "Type de famille :"
        '
        'lblLabel
        '
        Me.lblLabel.AutoSize = True
        Me.lblLabel.BackColor = System.Drawing.SystemColors.Control
        Me.lblLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblLabel.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblLabel.Location = New System.Drawing.Point(33, 65)
        Me.lblLabel.Name = "lblLabel"
        Me.lblLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblLabel.Size = New System.Drawing.Size(43, 13)
        Me.lblLabel.TabIndex = 7
        Me.lblLabel.Text = "Libellé :"
        '
        'chkCommercialMailing
        '
        Me.chkCommercialMailing.AutoSize = True
        Me.chkCommercialMailing.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkCommercialMailing.Location = New System.Drawing.Point(18, 16)
        Me.chkCommercialMailing.Name = "chkCommercialMailing"
        Me.chkCommercialMailing.Size = New System.Drawing.Size(115, 17)
        Me.chkCommercialMailing.TabIndex = 21
        Me.chkCommercialMailing.Text = "Commercial Mailing"
        Me.chkCommercialMailing.UseVisualStyleBackColor = True
        '
        'chkThirdPartMailing
        '
        Me.chkThirdPartMailing.AutoSize = True
        Me.chkThirdPartMailing.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkThirdPartMailing.Location = New System.Drawing.Point(544, 16)
        Me.chkThirdPartMailing.Name = "chkThirdPartMailing"
        Me.chkThirdPartMailing.Size = New System.Drawing.Size(108, 17)
        Me.chkThirdPartMailing.TabIndex = 22
        Me.chkThirdPartMailing.Text = "Third Part Mailing"
        Me.chkThirdPartMailing.UseVisualStyleBackColor = True
        '
        'grpMailing
        '
        Me.grpMailing.Controls.Add(Me.chkThirdPartMailing)
        Me.grpMailing.Controls.Add(Me.chkCommercialMailing)
        Me.grpMailing.Controls.Add(Me.chkMailing)
        Me.grpMailing.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grpMailing.Location = New System.Drawing.Point(18, 129)
        Me.grpMailing.Name = "grpMailing"
        Me.grpMailing.Size = New System.Drawing.Size(777, 39)
        Me.grpMailing.TabIndex = 23
        Me.grpMailing.TabStop = False
        Me.grpMailing.Text = "Mailing"
        '
        'mdiFamily
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 16)
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(807, 533)
        Me.Controls.Add(Me.grpMailing)
        Me.Controls.Add(Me.fraMember)
        Me.Controls.Add(Me.fraId)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdHelp)
        Me.Controls.Add(Me.mskLabel)
        Me.Controls.Add(Me.GcboType)
        Me.Controls.Add(Me.fraExternalRef)
        Me.Controls.Add(Me.lblFType)
        Me.Controls.Add(Me.lblLabel)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(4, 23)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(815, 553)
        Me.Name = "mdiFamily"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "mdiFamily"
        CType(Me.picOrder, System.ComponentModel.ISupportInitialize).EndInit()
        Me.fraMember.ResumeLayout(False)
        CType(Me.picMember, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TDBGrid1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.fraId.ResumeLayout(False)
        Me.fraId.PerformLayout()
        CType(Me.mskLabel, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GcboType, System.ComponentModel.ISupportInitialize).EndInit()
        Me.fraExternalRef.ResumeLayout(False)
        Me.fraExternalRef.PerformLayout()
        CType(Me.Picture1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpMailing.ResumeLayout(False)
        Me.grpMailing.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
#End Region
End Class
