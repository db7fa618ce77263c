Option Strict Off
Option Explicit On
Partial Class mdiOrder
#Region "Windows Form Designer generated code "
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
    Public WithEvents cmdCancel As System.Windows.Forms.Button
    Public WithEvents cmdOK As System.Windows.Forms.Button
    Public WithEvents lblStatus As System.Windows.Forms.Label
    Public WithEvents lblSource As System.Windows.Forms.Label
    Public WithEvents lblExternaRef As System.Windows.Forms.Label
    Public WithEvents lblComment As System.Windows.Forms.Label
    Public WithEvents GcboStatus As GXCombo.GCombo
    Public WithEvents mskExternalRef As GXMask.GMask
    Public WithEvents GcboSource As GXCombo.GCombo
    Public WithEvents mskOrderDate As GXMask.GMask
    Public WithEvents lblEditDate As System.Windows.Forms.Label
    Public WithEvents lblCreateDateValue As System.Windows.Forms.Label
    Public WithEvents lblCreateDate As System.Windows.Forms.Label
    Public WithEvents lblOrderDate As System.Windows.Forms.Label
    Public WithEvents lblEditDateValue As System.Windows.Forms.Label
    Public WithEvents fraOrder As System.Windows.Forms.GroupBox
    Public WithEvents mskCancelDate As GXMask.GMask
    Public WithEvents GcboReason As GXCombo.GCombo
    Public WithEvents lblReason As System.Windows.Forms.Label
    Public WithEvents lblCancelDate As System.Windows.Forms.Label
    Public WithEvents fraCancel As System.Windows.Forms.GroupBox
    Public WithEvents GcboSaleCDM As GXCombo.GCombo
    Public WithEvents mskSaleDate As GXMask.GMask
    Public WithEvents lblSaleCDM As System.Windows.Forms.Label
    Public WithEvents lblSaleDate As System.Windows.Forms.Label
    Public WithEvents fraSale As System.Windows.Forms.GroupBox
    Public WithEvents chkSend As System.Windows.Forms.CheckBox
    Public WithEvents mskComment As System.Windows.Forms.TextBox
    Public WithEvents _SSTab1_TabPage0 As System.Windows.Forms.TabPage
    Public WithEvents GcboCountry As GXCombo.GCombo
    Public WithEvents mskAdd1 As GXMask.GMask
    Public WithEvents mskAdd2 As GXMask.GMask
    Public WithEvents mskAdd3 As GXMask.GMask
    Public WithEvents mskPostCode As GXMask.GMask
    Public WithEvents mskCity As GXMask.GMask
    Public WithEvents lblPostCode As System.Windows.Forms.Label
    Public WithEvents lblCity As System.Windows.Forms.Label
    Public WithEvents lblCountry As System.Windows.Forms.Label
    Public WithEvents fraAddress As System.Windows.Forms.GroupBox
    Public WithEvents _SSTab1_TabPage1 As System.Windows.Forms.TabPage
    Public WithEvents lblTVAValue As System.Windows.Forms.Label
    Public WithEvents lblTVA As System.Windows.Forms.Label
    Public WithEvents lblTHValue As System.Windows.Forms.Label
    Public WithEvents lblTTCValue As System.Windows.Forms.Label
    Public WithEvents lblHT As System.Windows.Forms.Label
    Public WithEvents lblTTC As System.Windows.Forms.Label
    Public WithEvents GEcboTaxCrit As GXECombo.GECombo
    Public WithEvents GcboTax As GXCombo.GCombo
    Public WithEvents GEcboStartCrit As GXECombo.GECombo
    Public WithEvents mskStartDate As GXMask.GMask
    Public WithEvents TList As C1.Win.C1TrueDBGrid.C1TrueDBGrid
    Public WithEvents cmdModify As System.Windows.Forms.Button
    Public WithEvents cmdClean As System.Windows.Forms.Button
    Public WithEvents cmdList As System.Windows.Forms.Button
    Public WithEvents cmdPayment As System.Windows.Forms.Button
    Public WithEvents _SSTab1_TabPage2 As System.Windows.Forms.TabPage
    Public WithEvents SSTab1 As System.Windows.Forms.TabControl
    Public WithEvents picOrder As System.Windows.Forms.PictureBox
    Public WithEvents lblInternalStatus As System.Windows.Forms.Label
    Public WithEvents lblClientValue As System.Windows.Forms.Label
    Public WithEvents lblClient As System.Windows.Forms.Label
    Public WithEvents lblCodeValue As System.Windows.Forms.Label
    Public WithEvents lblCode As System.Windows.Forms.Label

    Friend WithEvents lblB2B As System.Windows.Forms.Label
    Friend WithEvents lblB2BValue As System.Windows.Forms.Label
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents TableLayoutPanel2 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents TableLayoutPanel3 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Panel5 As System.Windows.Forms.Panel
    Friend WithEvents Panel6 As System.Windows.Forms.Panel
    Friend WithEvents Panel7 As System.Windows.Forms.Panel
    Friend WithEvents TableLayoutPanel4 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Panel8 As System.Windows.Forms.Panel
    Public WithEvents fraId As System.Windows.Forms.GroupBox
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(mdiOrder))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.cmdHelp = New System.Windows.Forms.Button
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.cmdOK = New System.Windows.Forms.Button
        Me.SSTab1 = New System.Windows.Forms.TabControl
        Me._SSTab1_TabPage0 = New System.Windows.Forms.TabPage
        Me.TableLayoutPanel2 = New System.Windows.Forms.TableLayoutPanel
        Me.Panel3 = New System.Windows.Forms.Panel
        Me.mskComment = New System.Windows.Forms.TextBox
        Me.lblComment = New System.Windows.Forms.Label
        Me.Panel4 = New System.Windows.Forms.Panel
        Me.chkSend = New System.Windows.Forms.CheckBox
        Me.fraSale = New System.Windows.Forms.GroupBox
        Me.GcboSaleCDM = New GXCombo.GCombo
        Me.mskSaleDate = New GXMask.GMask
        Me.lblSaleCDM = New System.Windows.Forms.Label
        Me.lblSaleDate = New System.Windows.Forms.Label
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.GcboSource = New GXCombo.GCombo
        Me.lblSource = New System.Windows.Forms.Label
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.GcboStatus = New GXCombo.GCombo
        Me.lblStatus = New System.Windows.Forms.Label
        Me.fraOrder = New System.Windows.Forms.GroupBox
        Me.mskOrderDate = New GXMask.GMask
        Me.lblEditDate = New System.Windows.Forms.Label
        Me.lblCreateDateValue = New System.Windows.Forms.Label
        Me.lblCreateDate = New System.Windows.Forms.Label
        Me.lblOrderDate = New System.Windows.Forms.Label
        Me.lblEditDateValue = New System.Windows.Forms.Label
        Me.fraCancel = New System.Windows.Forms.GroupBox
        Me.mskCancelDate = New GXMask.GMask
        Me.GcboReason = New GXCombo.GCombo
        Me.lblReason = New System.Windows.Forms.Label
        Me.lblCancelDate = New System.Windows.Forms.Label
        Me.lblExternaRef = New System.Windows.Forms.Label
        Me.mskExternalRef = New GXMask.GMask
        Me._SSTab1_TabPage1 = New System.Windows.Forms.TabPage
        Me.fraAddress = New System.Windows.Forms.GroupBox
        Me.TableLayoutPanel3 = New System.Windows.Forms.TableLayoutPanel
        Me.Panel5 = New System.Windows.Forms.Panel
        Me.mskPostCode = New GXMask.GMask
        Me.lblPostCode = New System.Windows.Forms.Label
        Me.Panel6 = New System.Windows.Forms.Panel
        Me.mskCity = New GXMask.GMask
        Me.lblCity = New System.Windows.Forms.Label
        Me.Panel7 = New System.Windows.Forms.Panel
        Me.GcboCountry = New GXCombo.GCombo
        Me.lblCountry = New System.Windows.Forms.Label
        Me.mskAdd1 = New GXMask.GMask
        Me.mskAdd2 = New GXMask.GMask
        Me.mskAdd3 = New GXMask.GMask
        Me._SSTab1_TabPage2 = New System.Windows.Forms.TabPage
        Me.lblTVAValue = New System.Windows.Forms.Label
        Me.lblTVA = New System.Windows.Forms.Label
        Me.lblTHValue = New System.Windows.Forms.Label
        Me.lblTTCValue = New System.Windows.Forms.Label
        Me.lblHT = New System.Windows.Forms.Label
        Me.lblTTC = New System.Windows.Forms.Label
        Me.GEcboTaxCrit = New GXECombo.GECombo
        Me.GcboTax = New GXCombo.GCombo
        Me.GEcboStartCrit = New GXECombo.GECombo
        Me.mskStartDate = New GXMask.GMask
        Me.TList = New C1.Win.C1TrueDBGrid.C1TrueDBGrid
        Me.cmdModify = New System.Windows.Forms.Button
        Me.cmdClean = New System.Windows.Forms.Button
        Me.cmdList = New System.Windows.Forms.Button
        Me.cmdPayment = New System.Windows.Forms.Button
        Me.fraId = New System.Windows.Forms.GroupBox
        Me.lblB2BValue = New System.Windows.Forms.Label
        Me.lblB2B = New System.Windows.Forms.Label
        Me.picOrder = New System.Windows.Forms.PictureBox
        Me.lblInternalStatus = New System.Windows.Forms.Label
        Me.lblClientValue = New System.Windows.Forms.Label
        Me.lblClient = New System.Windows.Forms.Label
        Me.lblCodeValue = New System.Windows.Forms.Label
        Me.lblCode = New System.Windows.Forms.Label
        Me.TableLayoutPanel4 = New System.Windows.Forms.TableLayoutPanel
        Me.Panel8 = New System.Windows.Forms.Panel
        Me.SSTab1.SuspendLayout()
        Me._SSTab1_TabPage0.SuspendLayout()
        Me.TableLayoutPanel2.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.Panel4.SuspendLayout()
        Me.fraSale.SuspendLayout()
        CType(Me.GcboSaleCDM, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.mskSaleDate, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.Panel1.SuspendLayout()
        CType(Me.GcboSource, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel2.SuspendLayout()
        CType(Me.GcboStatus, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.fraOrder.SuspendLayout()
        CType(Me.mskOrderDate, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.fraCancel.SuspendLayout()
        CType(Me.mskCancelDate, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GcboReason, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.mskExternalRef, System.ComponentModel.ISupportInitialize).BeginInit()
        Me._SSTab1_TabPage1.SuspendLayout()
        Me.fraAddress.SuspendLayout()
        Me.TableLayoutPanel3.SuspendLayout()
        Me.Panel5.SuspendLayout()
        CType(Me.mskPostCode, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel6.SuspendLayout()
        CType(Me.mskCity, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel7.SuspendLayout()
        CType(Me.GcboCountry, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.mskAdd1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.mskAdd2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.mskAdd3, System.ComponentModel.ISupportInitialize).BeginInit()
        Me._SSTab1_TabPage2.SuspendLayout()
        CType(Me.GEcboTaxCrit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GcboTax, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GEcboStartCrit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.mskStartDate, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TList, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.fraId.SuspendLayout()
        CType(Me.picOrder, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TableLayoutPanel4.SuspendLayout()
        Me.Panel8.SuspendLayout()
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
        Me.cmdHelp.Location = New System.Drawing.Point(715, 480)
        Me.cmdHelp.Name = "cmdHelp"
        Me.cmdHelp.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdHelp.Size = New System.Drawing.Size(80, 27)
        Me.cmdHelp.TabIndex = 60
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
        Me.cmdCancel.Location = New System.Drawing.Point(629, 480)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdCancel.Size = New System.Drawing.Size(80, 27)
        Me.cmdCancel.TabIndex = 58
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
        Me.cmdOK.Location = New System.Drawing.Point(543, 480)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdOK.Size = New System.Drawing.Size(80, 27)
        Me.cmdOK.TabIndex = 56
        Me.cmdOK.Text = "cmdOK"
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'SSTab1
        '
        Me.SSTab1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SSTab1.Controls.Add(Me._SSTab1_TabPage0)
        Me.SSTab1.Controls.Add(Me._SSTab1_TabPage1)
        Me.SSTab1.Controls.Add(Me._SSTab1_TabPage2)
        Me.SSTab1.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SSTab1.ItemSize = New System.Drawing.Size(42, 18)
        Me.SSTab1.Location = New System.Drawing.Point(12, 74)
        Me.SSTab1.Name = "SSTab1"
        Me.SSTab1.SelectedIndex = 2
        Me.SSTab1.Size = New System.Drawing.Size(783, 400)
        Me.SSTab1.TabIndex = 5
        '
        '_SSTab1_TabPage0
        '
        Me._SSTab1_TabPage0.Controls.Add(Me.TableLayoutPanel4)
        Me._SSTab1_TabPage0.Controls.Add(Me.TableLayoutPanel2)
        Me._SSTab1_TabPage0.Controls.Add(Me.TableLayoutPanel1)
        Me._SSTab1_TabPage0.Location = New System.Drawing.Point(4, 22)
        Me._SSTab1_TabPage0.Name = "_SSTab1_TabPage0"
        Me._SSTab1_TabPage0.Size = New System.Drawing.Size(775, 374)
        Me._SSTab1_TabPage0.TabIndex = 0
        Me._SSTab1_TabPage0.Text = "Caractéristiques"
        '
        'TableLayoutPanel2
        '
        Me.TableLayoutPanel2.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel2.ColumnCount = 1
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel2.Controls.Add(Me.Panel3, 0, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.Panel4, 0, 1)
        Me.TableLayoutPanel2.Location = New System.Drawing.Point(12, 208)
        Me.TableLayoutPanel2.Name = "TableLayoutPanel2"
        Me.TableLayoutPanel2.RowCount = 2
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 100.0!))
        Me.TableLayoutPanel2.Size = New System.Drawing.Size(750, 163)
        Me.TableLayoutPanel2.TabIndex = 33
        '
        'Panel3
        '
        Me.Panel3.Controls.Add(Me.mskComment)
        Me.Panel3.Controls.Add(Me.lblComment)
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel3.Location = New System.Drawing.Point(3, 3)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(744, 57)
        Me.Panel3.TabIndex = 0
        '
        'mskComment
        '
        Me.mskComment.AcceptsReturn = True
        Me.mskComment.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.mskComment.BackColor = System.Drawing.SystemColors.Window
        Me.mskComment.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.mskComment.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.mskComment.ForeColor = System.Drawing.SystemColors.WindowText
        Me.mskComment.Location = New System.Drawing.Point(132, 2)
        Me.mskComment.MaxLength = 255
        Me.mskComment.Multiline = True
        Me.mskComment.Name = "mskComment"
        Me.mskComment.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.mskComment.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.mskComment.Size = New System.Drawing.Size(605, 52)
        Me.mskComment.TabIndex = 25
        '
        'lblComment
        '
        Me.lblComment.AutoSize = True
        Me.lblComment.BackColor = System.Drawing.SystemColors.Control
        Me.lblComment.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblComment.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblComment.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblComment.Location = New System.Drawing.Point(1, 3)
        Me.lblComment.Name = "lblComment"
        Me.lblComment.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblComment.Size = New System.Drawing.Size(94, 16)
        Me.lblComment.TabIndex = 24
        Me.lblComment.Text = "Commentaire :"
        '
        'Panel4
        '
        Me.Panel4.Controls.Add(Me.chkSend)
        Me.Panel4.Controls.Add(Me.fraSale)
        Me.Panel4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel4.Location = New System.Drawing.Point(3, 66)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(744, 94)
        Me.Panel4.TabIndex = 1
        '
        'chkSend
        '
        Me.chkSend.BackColor = System.Drawing.SystemColors.Control
        Me.chkSend.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkSend.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkSend.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkSend.Location = New System.Drawing.Point(3, 68)
        Me.chkSend.Name = "chkSend"
        Me.chkSend.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkSend.Size = New System.Drawing.Size(172, 22)
        Me.chkSend.TabIndex = 31
        Me.chkSend.Text = "Envoi à domicile"
        Me.chkSend.UseVisualStyleBackColor = False
        '
        'fraSale
        '
        Me.fraSale.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.fraSale.BackColor = System.Drawing.SystemColors.Control
        Me.fraSale.Controls.Add(Me.GcboSaleCDM)
        Me.fraSale.Controls.Add(Me.mskSaleDate)
        Me.fraSale.Controls.Add(Me.lblSaleCDM)
        Me.fraSale.Controls.Add(Me.lblSaleDate)
        Me.fraSale.Font = New System.Drawing.Font("Tahoma", 9.75!)
        Me.fraSale.Location = New System.Drawing.Point(3, 4)
        Me.fraSale.Name = "fraSale"
        Me.fraSale.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraSale.Size = New System.Drawing.Size(739, 58)
        Me.fraSale.TabIndex = 26
        Me.fraSale.TabStop = False
        Me.fraSale.Text = "Retrait des titres"
        Me.fraSale.UseCompatibleTextRendering = True
        '
        'GcboSaleCDM
        '
        Me.GcboSaleCDM.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GcboSaleCDM.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.GcboSaleCDM.BoundColumn = Nothing
        Me.GcboSaleCDM.BoundText = ""
        Me.GcboSaleCDM.DSN = Nothing
        Me.GcboSaleCDM.FontSize = CType(10, Short)
        Me.GcboSaleCDM.GEnabled = True
        Me.GcboSaleCDM.ListField = Nothing
        Me.GcboSaleCDM.Location = New System.Drawing.Point(399, 21)
        Me.GcboSaleCDM.Mask = Nothing
        Me.GcboSaleCDM.MaxLength = CType(0, Short)
        Me.GcboSaleCDM.Name = "GcboSaleCDM"
        Me.GcboSaleCDM.SelectedIndex = -1
        Me.GcboSaleCDM.Size = New System.Drawing.Size(335, 24)
        Me.GcboSaleCDM.SQL = Nothing
        Me.GcboSaleCDM.TabIndex = 30
        Me.GcboSaleCDM.Tabul = True
        Me.GcboSaleCDM.TextProportion = 0.2
        Me.GcboSaleCDM.UpperLower = False
        Me.GcboSaleCDM.VisibleText = True
        '
        'mskSaleDate
        '
        Me.mskSaleDate.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.mskSaleDate.BorderStyle = CType(1, Short)
        Me.mskSaleDate.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.mskSaleDate.FontBold = False
        Me.mskSaleDate.FontSize = CType(10, Short)
        Me.mskSaleDate.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.mskSaleDate.GEnabled = True
        Me.mskSaleDate.Location = New System.Drawing.Point(129, 22)
        Me.mskSaleDate.Mask = "##/##/####"
        Me.mskSaleDate.MaxLength = CType(0, Short)
        Me.mskSaleDate.Name = "mskSaleDate"
        Me.mskSaleDate.PasswordChar = ""
        Me.mskSaleDate.PromptInclude = True
        Me.mskSaleDate.Size = New System.Drawing.Size(109, 23)
        Me.mskSaleDate.TabIndex = 28
        Me.mskSaleDate.UpperLower = True
        '
        'lblSaleCDM
        '
        Me.lblSaleCDM.AutoSize = True
        Me.lblSaleCDM.BackColor = System.Drawing.SystemColors.Control
        Me.lblSaleCDM.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblSaleCDM.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSaleCDM.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblSaleCDM.Location = New System.Drawing.Point(276, 25)
        Me.lblSaleCDM.Name = "lblSaleCDM"
        Me.lblSaleCDM.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblSaleCDM.Size = New System.Drawing.Size(98, 16)
        Me.lblSaleCDM.TabIndex = 29
        Me.lblSaleCDM.Text = "Point de vente :"
        '
        'lblSaleDate
        '
        Me.lblSaleDate.AutoSize = True
        Me.lblSaleDate.BackColor = System.Drawing.SystemColors.Control
        Me.lblSaleDate.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblSaleDate.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSaleDate.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblSaleDate.Location = New System.Drawing.Point(27, 25)
        Me.lblSaleDate.Name = "lblSaleDate"
        Me.lblSaleDate.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblSaleDate.Size = New System.Drawing.Size(79, 16)
        Me.lblSaleDate.TabIndex = 27
        Me.lblSaleDate.Text = "A retirer le :"
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.Panel1, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.fraOrder, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.Panel2, 1, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.fraCancel, 1, 1)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(12, 7)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 2
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 46.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(750, 168)
        Me.TableLayoutPanel1.TabIndex = 32
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.GcboSource)
        Me.Panel1.Controls.Add(Me.lblSource)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(3, 3)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(369, 40)
        Me.Panel1.TabIndex = 0
        '
        'GcboSource
        '
        Me.GcboSource.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GcboSource.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.GcboSource.BoundColumn = Nothing
        Me.GcboSource.BoundText = ""
        Me.GcboSource.DSN = Nothing
        Me.GcboSource.FontSize = CType(10, Short)
        Me.GcboSource.GEnabled = True
        Me.GcboSource.ListField = Nothing
        Me.GcboSource.Location = New System.Drawing.Point(163, 8)
        Me.GcboSource.Mask = Nothing
        Me.GcboSource.MaxLength = CType(0, Short)
        Me.GcboSource.Name = "GcboSource"
        Me.GcboSource.SelectedIndex = -1
        Me.GcboSource.Size = New System.Drawing.Size(203, 24)
        Me.GcboSource.SQL = Nothing
        Me.GcboSource.TabIndex = 7
        Me.GcboSource.Tabul = True
        Me.GcboSource.TextProportion = 0.16
        Me.GcboSource.UpperLower = True
        Me.GcboSource.VisibleText = False
        '
        'lblSource
        '
        Me.lblSource.AutoSize = True
        Me.lblSource.BackColor = System.Drawing.SystemColors.Control
        Me.lblSource.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblSource.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSource.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblSource.Location = New System.Drawing.Point(4, 12)
        Me.lblSource.Name = "lblSource"
        Me.lblSource.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblSource.Size = New System.Drawing.Size(156, 16)
        Me.lblSource.TabIndex = 6
        Me.lblSource.Text = "Source de la commande :"
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.GcboStatus)
        Me.Panel2.Controls.Add(Me.lblStatus)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel2.Location = New System.Drawing.Point(378, 3)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(369, 40)
        Me.Panel2.TabIndex = 1
        '
        'GcboStatus
        '
        Me.GcboStatus.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GcboStatus.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.GcboStatus.BoundColumn = Nothing
        Me.GcboStatus.BoundText = ""
        Me.GcboStatus.DSN = Nothing
        Me.GcboStatus.FontSize = CType(10, Short)
        Me.GcboStatus.GEnabled = True
        Me.GcboStatus.ListField = Nothing
        Me.GcboStatus.Location = New System.Drawing.Point(151, 8)
        Me.GcboStatus.Mask = Nothing
        Me.GcboStatus.MaxLength = CType(0, Short)
        Me.GcboStatus.Name = "GcboStatus"
        Me.GcboStatus.SelectedIndex = -1
        Me.GcboStatus.Size = New System.Drawing.Size(211, 24)
        Me.GcboStatus.SQL = Nothing
        Me.GcboStatus.TabIndex = 9
        Me.GcboStatus.Tabul = True
        Me.GcboStatus.TextProportion = 0.16
        Me.GcboStatus.UpperLower = True
        Me.GcboStatus.VisibleText = False
        '
        'lblStatus
        '
        Me.lblStatus.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.lblStatus.AutoSize = True
        Me.lblStatus.BackColor = System.Drawing.SystemColors.Control
        Me.lblStatus.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblStatus.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblStatus.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblStatus.Location = New System.Drawing.Point(4, 12)
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblStatus.Size = New System.Drawing.Size(146, 16)
        Me.lblStatus.TabIndex = 8
        Me.lblStatus.Text = "Rejet de la commande :"
        '
        'fraOrder
        '
        Me.fraOrder.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.fraOrder.BackColor = System.Drawing.SystemColors.Control
        Me.fraOrder.Controls.Add(Me.mskOrderDate)
        Me.fraOrder.Controls.Add(Me.lblEditDate)
        Me.fraOrder.Controls.Add(Me.lblCreateDateValue)
        Me.fraOrder.Controls.Add(Me.lblCreateDate)
        Me.fraOrder.Controls.Add(Me.lblOrderDate)
        Me.fraOrder.Controls.Add(Me.lblEditDateValue)
        Me.fraOrder.Font = New System.Drawing.Font("Tahoma", 9.75!)
        Me.fraOrder.Location = New System.Drawing.Point(3, 49)
        Me.fraOrder.Name = "fraOrder"
        Me.fraOrder.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraOrder.Size = New System.Drawing.Size(369, 111)
        Me.fraOrder.TabIndex = 10
        Me.fraOrder.TabStop = False
        Me.fraOrder.Text = "Commande"
        Me.fraOrder.UseCompatibleTextRendering = True
        '
        'mskOrderDate
        '
        Me.mskOrderDate.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.mskOrderDate.BorderStyle = CType(1, Short)
        Me.mskOrderDate.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.mskOrderDate.FontBold = False
        Me.mskOrderDate.FontSize = CType(10, Short)
        Me.mskOrderDate.GEnabled = True
        Me.mskOrderDate.Location = New System.Drawing.Point(163, 52)
        Me.mskOrderDate.Mask = "##/##/####"
        Me.mskOrderDate.MaxLength = CType(0, Short)
        Me.mskOrderDate.Name = "mskOrderDate"
        Me.mskOrderDate.PasswordChar = ""
        Me.mskOrderDate.PromptInclude = True
        Me.mskOrderDate.Size = New System.Drawing.Size(103, 23)
        Me.mskOrderDate.TabIndex = 14
        Me.mskOrderDate.UpperLower = True
        '
        'lblEditDate
        '
        Me.lblEditDate.AutoSize = True
        Me.lblEditDate.BackColor = System.Drawing.SystemColors.Control
        Me.lblEditDate.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblEditDate.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblEditDate.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblEditDate.Location = New System.Drawing.Point(27, 86)
        Me.lblEditDate.Name = "lblEditDate"
        Me.lblEditDate.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblEditDate.Size = New System.Drawing.Size(66, 16)
        Me.lblEditDate.TabIndex = 15
        Me.lblEditDate.Text = "Editée le :"
        '
        'lblCreateDateValue
        '
        Me.lblCreateDateValue.AutoSize = True
        Me.lblCreateDateValue.BackColor = System.Drawing.SystemColors.Control
        Me.lblCreateDateValue.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCreateDateValue.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCreateDateValue.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblCreateDateValue.Location = New System.Drawing.Point(160, 25)
        Me.lblCreateDateValue.Name = "lblCreateDateValue"
        Me.lblCreateDateValue.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblCreateDateValue.Size = New System.Drawing.Size(152, 16)
        Me.lblCreateDateValue.TabIndex = 12
        Me.lblCreateDateValue.Text = "lblCreateDateValue"
        '
        'lblCreateDate
        '
        Me.lblCreateDate.AutoSize = True
        Me.lblCreateDate.BackColor = System.Drawing.SystemColors.Control
        Me.lblCreateDate.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCreateDate.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCreateDate.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblCreateDate.Location = New System.Drawing.Point(27, 24)
        Me.lblCreateDate.Name = "lblCreateDate"
        Me.lblCreateDate.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblCreateDate.Size = New System.Drawing.Size(96, 16)
        Me.lblCreateDate.TabIndex = 11
        Me.lblCreateDate.Text = "Enregistrée le :"
        '
        'lblOrderDate
        '
        Me.lblOrderDate.AutoSize = True
        Me.lblOrderDate.BackColor = System.Drawing.SystemColors.Control
        Me.lblOrderDate.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblOrderDate.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblOrderDate.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblOrderDate.Location = New System.Drawing.Point(27, 55)
        Me.lblOrderDate.Name = "lblOrderDate"
        Me.lblOrderDate.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblOrderDate.Size = New System.Drawing.Size(103, 16)
        Me.lblOrderDate.TabIndex = 13
        Me.lblOrderDate.Text = "Commandée le :"
        '
        'lblEditDateValue
        '
        Me.lblEditDateValue.AutoSize = True
        Me.lblEditDateValue.BackColor = System.Drawing.SystemColors.Control
        Me.lblEditDateValue.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblEditDateValue.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblEditDateValue.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.lblEditDateValue.Location = New System.Drawing.Point(160, 87)
        Me.lblEditDateValue.Name = "lblEditDateValue"
        Me.lblEditDateValue.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblEditDateValue.Size = New System.Drawing.Size(136, 16)
        Me.lblEditDateValue.TabIndex = 16
        Me.lblEditDateValue.Text = "lblEditDateValue"
        '
        'fraCancel
        '
        Me.fraCancel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.fraCancel.BackColor = System.Drawing.SystemColors.Control
        Me.fraCancel.Controls.Add(Me.mskCancelDate)
        Me.fraCancel.Controls.Add(Me.GcboReason)
        Me.fraCancel.Controls.Add(Me.lblReason)
        Me.fraCancel.Controls.Add(Me.lblCancelDate)
        Me.fraCancel.Font = New System.Drawing.Font("Tahoma", 9.75!)
        Me.fraCancel.Location = New System.Drawing.Point(378, 49)
        Me.fraCancel.Name = "fraCancel"
        Me.fraCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraCancel.Size = New System.Drawing.Size(369, 111)
        Me.fraCancel.TabIndex = 17
        Me.fraCancel.TabStop = False
        Me.fraCancel.Text = "Annulation"
        Me.fraCancel.UseCompatibleTextRendering = True
        '
        'mskCancelDate
        '
        Me.mskCancelDate.BackColor = System.Drawing.SystemColors.Window
        Me.mskCancelDate.BorderStyle = CType(1, Short)
        Me.mskCancelDate.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.mskCancelDate.FontBold = False
        Me.mskCancelDate.FontSize = CType(10, Short)
        Me.mskCancelDate.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.mskCancelDate.GEnabled = True
        Me.mskCancelDate.Location = New System.Drawing.Point(151, 27)
        Me.mskCancelDate.Mask = "##/##/####"
        Me.mskCancelDate.MaxLength = CType(0, Short)
        Me.mskCancelDate.Name = "mskCancelDate"
        Me.mskCancelDate.PasswordChar = ""
        Me.mskCancelDate.PromptInclude = True
        Me.mskCancelDate.Size = New System.Drawing.Size(109, 23)
        Me.mskCancelDate.TabIndex = 19
        Me.mskCancelDate.UpperLower = True
        '
        'GcboReason
        '
        Me.GcboReason.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GcboReason.BackColor = System.Drawing.SystemColors.Window
        Me.GcboReason.BoundColumn = Nothing
        Me.GcboReason.BoundText = ""
        Me.GcboReason.DSN = Nothing
        Me.GcboReason.FontSize = CType(10, Short)
        Me.GcboReason.GEnabled = True
        Me.GcboReason.ListField = Nothing
        Me.GcboReason.Location = New System.Drawing.Point(151, 67)
        Me.GcboReason.Mask = Nothing
        Me.GcboReason.MaxLength = CType(0, Short)
        Me.GcboReason.Name = "GcboReason"
        Me.GcboReason.SelectedIndex = -1
        Me.GcboReason.Size = New System.Drawing.Size(211, 24)
        Me.GcboReason.SQL = Nothing
        Me.GcboReason.TabIndex = 21
        Me.GcboReason.Tabul = True
        Me.GcboReason.TextProportion = 0.16
        Me.GcboReason.UpperLower = True
        Me.GcboReason.VisibleText = False
        '
        'lblReason
        '
        Me.lblReason.AutoSize = True
        Me.lblReason.BackColor = System.Drawing.SystemColors.Control
        Me.lblReason.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblReason.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblReason.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblReason.Location = New System.Drawing.Point(12, 71)
        Me.lblReason.Name = "lblReason"
        Me.lblReason.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblReason.Size = New System.Drawing.Size(51, 16)
        Me.lblReason.TabIndex = 20
        Me.lblReason.Text = "Motifs :"
        '
        'lblCancelDate
        '
        Me.lblCancelDate.AutoSize = True
        Me.lblCancelDate.BackColor = System.Drawing.SystemColors.Control
        Me.lblCancelDate.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCancelDate.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCancelDate.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblCancelDate.Location = New System.Drawing.Point(12, 30)
        Me.lblCancelDate.Name = "lblCancelDate"
        Me.lblCancelDate.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblCancelDate.Size = New System.Drawing.Size(77, 16)
        Me.lblCancelDate.TabIndex = 18
        Me.lblCancelDate.Text = "Annulée le :"
        '
        'lblExternaRef
        '
        Me.lblExternaRef.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.lblExternaRef.AutoSize = True
        Me.lblExternaRef.BackColor = System.Drawing.SystemColors.Control
        Me.lblExternaRef.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblExternaRef.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblExternaRef.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblExternaRef.Location = New System.Drawing.Point(1, 6)
        Me.lblExternaRef.Name = "lblExternaRef"
        Me.lblExternaRef.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblExternaRef.Size = New System.Drawing.Size(122, 16)
        Me.lblExternaRef.TabIndex = 22
        Me.lblExternaRef.Text = "Référence externe :"
        '
        'mskExternalRef
        '
        Me.mskExternalRef.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.mskExternalRef.BackColor = System.Drawing.SystemColors.Window
        Me.mskExternalRef.BorderStyle = CType(1, Short)
        Me.mskExternalRef.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.mskExternalRef.FontBold = False
        Me.mskExternalRef.FontSize = CType(10, Short)
        Me.mskExternalRef.GEnabled = True
        Me.mskExternalRef.Location = New System.Drawing.Point(132, 3)
        Me.mskExternalRef.Mask = Nothing
        Me.mskExternalRef.MaxLength = CType(64, Short)
        Me.mskExternalRef.Name = "mskExternalRef"
        Me.mskExternalRef.PasswordChar = ""
        Me.mskExternalRef.PromptInclude = False
        Me.mskExternalRef.Size = New System.Drawing.Size(234, 23)
        Me.mskExternalRef.TabIndex = 23
        Me.mskExternalRef.UpperLower = True
        '
        '_SSTab1_TabPage1
        '
        Me._SSTab1_TabPage1.Controls.Add(Me.fraAddress)
        Me._SSTab1_TabPage1.Location = New System.Drawing.Point(4, 22)
        Me._SSTab1_TabPage1.Name = "_SSTab1_TabPage1"
        Me._SSTab1_TabPage1.Size = New System.Drawing.Size(775, 374)
        Me._SSTab1_TabPage1.TabIndex = 1
        Me._SSTab1_TabPage1.Text = "Adresse à domicile"
        '
        'fraAddress
        '
        Me.fraAddress.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.fraAddress.BackColor = System.Drawing.SystemColors.Control
        Me.fraAddress.Controls.Add(Me.TableLayoutPanel3)
        Me.fraAddress.Controls.Add(Me.mskAdd1)
        Me.fraAddress.Controls.Add(Me.mskAdd2)
        Me.fraAddress.Controls.Add(Me.mskAdd3)
        Me.fraAddress.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraAddress.Location = New System.Drawing.Point(30, 24)
        Me.fraAddress.Name = "fraAddress"
        Me.fraAddress.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraAddress.Size = New System.Drawing.Size(714, 174)
        Me.fraAddress.TabIndex = 32
        Me.fraAddress.TabStop = False
        Me.fraAddress.Text = "Adresse"
        Me.fraAddress.UseCompatibleTextRendering = True
        '
        'TableLayoutPanel3
        '
        Me.TableLayoutPanel3.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel3.ColumnCount = 3
        Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 27.78582!))
        Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 36.17945!))
        Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 36.03473!))
        Me.TableLayoutPanel3.Controls.Add(Me.Panel5, 0, 0)
        Me.TableLayoutPanel3.Controls.Add(Me.Panel6, 1, 0)
        Me.TableLayoutPanel3.Controls.Add(Me.Panel7, 2, 0)
        Me.TableLayoutPanel3.Location = New System.Drawing.Point(10, 132)
        Me.TableLayoutPanel3.Name = "TableLayoutPanel3"
        Me.TableLayoutPanel3.RowCount = 1
        Me.TableLayoutPanel3.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel3.Size = New System.Drawing.Size(691, 34)
        Me.TableLayoutPanel3.TabIndex = 33
        '
        'Panel5
        '
        Me.Panel5.Controls.Add(Me.mskPostCode)
        Me.Panel5.Controls.Add(Me.lblPostCode)
        Me.Panel5.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel5.Location = New System.Drawing.Point(3, 3)
        Me.Panel5.Name = "Panel5"
        Me.Panel5.Size = New System.Drawing.Size(186, 28)
        Me.Panel5.TabIndex = 0
        '
        'mskPostCode
        '
        Me.mskPostCode.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.mskPostCode.BackColor = System.Drawing.SystemColors.Window
        Me.mskPostCode.BorderStyle = CType(1, Short)
        Me.mskPostCode.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.mskPostCode.FontBold = False
        Me.mskPostCode.FontSize = CType(10, Short)
        Me.mskPostCode.GEnabled = True
        Me.mskPostCode.Location = New System.Drawing.Point(94, 3)
        Me.mskPostCode.Mask = Nothing
        Me.mskPostCode.MaxLength = CType(10, Short)
        Me.mskPostCode.Name = "mskPostCode"
        Me.mskPostCode.PasswordChar = ""
        Me.mskPostCode.PromptInclude = False
        Me.mskPostCode.Size = New System.Drawing.Size(89, 23)
        Me.mskPostCode.TabIndex = 37
        Me.mskPostCode.UpperLower = True
        '
        'lblPostCode
        '
        Me.lblPostCode.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.lblPostCode.AutoSize = True
        Me.lblPostCode.BackColor = System.Drawing.SystemColors.Control
        Me.lblPostCode.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblPostCode.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPostCode.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblPostCode.Location = New System.Drawing.Point(5, 6)
        Me.lblPostCode.Name = "lblPostCode"
        Me.lblPostCode.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblPostCode.Size = New System.Drawing.Size(88, 16)
        Me.lblPostCode.TabIndex = 36
        Me.lblPostCode.Text = "Code Postal : "
        '
        'Panel6
        '
        Me.Panel6.Controls.Add(Me.mskCity)
        Me.Panel6.Controls.Add(Me.lblCity)
        Me.Panel6.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel6.Location = New System.Drawing.Point(195, 3)
        Me.Panel6.Name = "Panel6"
        Me.Panel6.Size = New System.Drawing.Size(244, 28)
        Me.Panel6.TabIndex = 1
        '
        'mskCity
        '
        Me.mskCity.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.mskCity.BackColor = System.Drawing.SystemColors.Window
        Me.mskCity.BorderStyle = CType(1, Short)
        Me.mskCity.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.mskCity.FontBold = False
        Me.mskCity.FontSize = CType(10, Short)
        Me.mskCity.GEnabled = True
        Me.mskCity.Location = New System.Drawing.Point(51, 3)
        Me.mskCity.Mask = Nothing
        Me.mskCity.MaxLength = CType(32, Short)
        Me.mskCity.Name = "mskCity"
        Me.mskCity.PasswordChar = ""
        Me.mskCity.PromptInclude = False
        Me.mskCity.Size = New System.Drawing.Size(190, 23)
        Me.mskCity.TabIndex = 39
        Me.mskCity.UpperLower = True
        '
        'lblCity
        '
        Me.lblCity.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.lblCity.AutoSize = True
        Me.lblCity.BackColor = System.Drawing.SystemColors.Control
        Me.lblCity.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCity.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCity.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblCity.Location = New System.Drawing.Point(4, 6)
        Me.lblCity.Name = "lblCity"
        Me.lblCity.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblCity.Size = New System.Drawing.Size(41, 16)
        Me.lblCity.TabIndex = 38
        Me.lblCity.Text = "Ville :"
        '
        'Panel7
        '
        Me.Panel7.Controls.Add(Me.GcboCountry)
        Me.Panel7.Controls.Add(Me.lblCountry)
        Me.Panel7.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel7.Location = New System.Drawing.Point(445, 3)
        Me.Panel7.Name = "Panel7"
        Me.Panel7.Size = New System.Drawing.Size(243, 28)
        Me.Panel7.TabIndex = 2
        '
        'GcboCountry
        '
        Me.GcboCountry.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GcboCountry.BackColor = System.Drawing.SystemColors.Window
        Me.GcboCountry.BoundColumn = Nothing
        Me.GcboCountry.BoundText = ""
        Me.GcboCountry.DSN = Nothing
        Me.GcboCountry.FontSize = CType(10, Short)
        Me.GcboCountry.GEnabled = True
        Me.GcboCountry.ListField = Nothing
        Me.GcboCountry.Location = New System.Drawing.Point(52, 2)
        Me.GcboCountry.Mask = Nothing
        Me.GcboCountry.MaxLength = CType(0, Short)
        Me.GcboCountry.Name = "GcboCountry"
        Me.GcboCountry.SelectedIndex = -1
        Me.GcboCountry.Size = New System.Drawing.Size(187, 24)
        Me.GcboCountry.SQL = Nothing
        Me.GcboCountry.TabIndex = 41
        Me.GcboCountry.Tabul = True
        Me.GcboCountry.TextProportion = 0.16
        Me.GcboCountry.UpperLower = True
        Me.GcboCountry.VisibleText = False
        '
        'lblCountry
        '
        Me.lblCountry.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.lblCountry.AutoSize = True
        Me.lblCountry.BackColor = System.Drawing.SystemColors.Control
        Me.lblCountry.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCountry.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCountry.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblCountry.Location = New System.Drawing.Point(6, 6)
        Me.lblCountry.Name = "lblCountry"
        Me.lblCountry.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblCountry.Size = New System.Drawing.Size(43, 16)
        Me.lblCountry.TabIndex = 40
        Me.lblCountry.Text = "Pays :"
        '
        'mskAdd1
        '
        Me.mskAdd1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.mskAdd1.BackColor = System.Drawing.SystemColors.Window
        Me.mskAdd1.BorderStyle = CType(1, Short)
        Me.mskAdd1.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.mskAdd1.FontBold = False
        Me.mskAdd1.FontSize = CType(10, Short)
        Me.mskAdd1.GEnabled = True
        Me.mskAdd1.Location = New System.Drawing.Point(20, 27)
        Me.mskAdd1.Mask = Nothing
        Me.mskAdd1.MaxLength = CType(50, Short)
        Me.mskAdd1.Name = "mskAdd1"
        Me.mskAdd1.PasswordChar = ""
        Me.mskAdd1.PromptInclude = False
        Me.mskAdd1.Size = New System.Drawing.Size(674, 23)
        Me.mskAdd1.TabIndex = 33
        Me.mskAdd1.UpperLower = True
        '
        'mskAdd2
        '
        Me.mskAdd2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.mskAdd2.BackColor = System.Drawing.SystemColors.Window
        Me.mskAdd2.BorderStyle = CType(1, Short)
        Me.mskAdd2.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.mskAdd2.FontBold = False
        Me.mskAdd2.FontSize = CType(10, Short)
        Me.mskAdd2.GEnabled = True
        Me.mskAdd2.Location = New System.Drawing.Point(20, 63)
        Me.mskAdd2.Mask = Nothing
        Me.mskAdd2.MaxLength = CType(50, Short)
        Me.mskAdd2.Name = "mskAdd2"
        Me.mskAdd2.PasswordChar = ""
        Me.mskAdd2.PromptInclude = False
        Me.mskAdd2.Size = New System.Drawing.Size(674, 23)
        Me.mskAdd2.TabIndex = 34
        Me.mskAdd2.UpperLower = True
        '
        'mskAdd3
        '
        Me.mskAdd3.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.mskAdd3.BackColor = System.Drawing.SystemColors.Window
        Me.mskAdd3.BorderStyle = CType(1, Short)
        Me.mskAdd3.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.mskAdd3.FontBold = False
        Me.mskAdd3.FontSize = CType(10, Short)
        Me.mskAdd3.GEnabled = True
        Me.mskAdd3.Location = New System.Drawing.Point(20, 99)
        Me.mskAdd3.Mask = Nothing
        Me.mskAdd3.MaxLength = CType(50, Short)
        Me.mskAdd3.Name = "mskAdd3"
        Me.mskAdd3.PasswordChar = ""
        Me.mskAdd3.PromptInclude = False
        Me.mskAdd3.Size = New System.Drawing.Size(674, 23)
        Me.mskAdd3.TabIndex = 35
        Me.mskAdd3.UpperLower = True
        '
        '_SSTab1_TabPage2
        '
        Me._SSTab1_TabPage2.Controls.Add(Me.lblTVAValue)
        Me._SSTab1_TabPage2.Controls.Add(Me.lblTVA)
        Me._SSTab1_TabPage2.Controls.Add(Me.lblTHValue)
        Me._SSTab1_TabPage2.Controls.Add(Me.lblTTCValue)
        Me._SSTab1_TabPage2.Controls.Add(Me.lblHT)
        Me._SSTab1_TabPage2.Controls.Add(Me.lblTTC)
        Me._SSTab1_TabPage2.Controls.Add(Me.GEcboTaxCrit)
        Me._SSTab1_TabPage2.Controls.Add(Me.GcboTax)
        Me._SSTab1_TabPage2.Controls.Add(Me.GEcboStartCrit)
        Me._SSTab1_TabPage2.Controls.Add(Me.mskStartDate)
        Me._SSTab1_TabPage2.Controls.Add(Me.TList)
        Me._SSTab1_TabPage2.Controls.Add(Me.cmdModify)
        Me._SSTab1_TabPage2.Controls.Add(Me.cmdClean)
        Me._SSTab1_TabPage2.Controls.Add(Me.cmdList)
        Me._SSTab1_TabPage2.Controls.Add(Me.cmdPayment)
        Me._SSTab1_TabPage2.Location = New System.Drawing.Point(4, 22)
        Me._SSTab1_TabPage2.Name = "_SSTab1_TabPage2"
        Me._SSTab1_TabPage2.Size = New System.Drawing.Size(775, 374)
        Me._SSTab1_TabPage2.TabIndex = 2
        Me._SSTab1_TabPage2.Text = "Titres"
        '
        'lblTVAValue
        '
        Me.lblTVAValue.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblTVAValue.BackColor = System.Drawing.SystemColors.Control
        Me.lblTVAValue.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblTVAValue.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTVAValue.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblTVAValue.Location = New System.Drawing.Point(638, 308)
        Me.lblTVAValue.Name = "lblTVAValue"
        Me.lblTVAValue.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblTVAValue.Size = New System.Drawing.Size(119, 16)
        Me.lblTVAValue.TabIndex = 53
        Me.lblTVAValue.Text = "Label1"
        Me.lblTVAValue.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblTVA
        '
        Me.lblTVA.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblTVA.AutoSize = True
        Me.lblTVA.BackColor = System.Drawing.SystemColors.Control
        Me.lblTVA.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblTVA.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTVA.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblTVA.Location = New System.Drawing.Point(517, 308)
        Me.lblTVA.Name = "lblTVA"
        Me.lblTVA.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblTVA.Size = New System.Drawing.Size(76, 13)
        Me.lblTVA.TabIndex = 52
        Me.lblTVA.Text = "Montant TVA :"
        '
        'lblTHValue
        '
        Me.lblTHValue.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblTHValue.BackColor = System.Drawing.SystemColors.Control
        Me.lblTHValue.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblTHValue.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTHValue.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblTHValue.Location = New System.Drawing.Point(638, 292)
        Me.lblTHValue.Name = "lblTHValue"
        Me.lblTHValue.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblTHValue.Size = New System.Drawing.Size(119, 16)
        Me.lblTHValue.TabIndex = 51
        Me.lblTHValue.Text = "Label1"
        Me.lblTHValue.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblTTCValue
        '
        Me.lblTTCValue.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblTTCValue.BackColor = System.Drawing.SystemColors.Control
        Me.lblTTCValue.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblTTCValue.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTTCValue.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.lblTTCValue.Location = New System.Drawing.Point(638, 332)
        Me.lblTTCValue.Name = "lblTTCValue"
        Me.lblTTCValue.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblTTCValue.Size = New System.Drawing.Size(119, 18)
        Me.lblTTCValue.TabIndex = 55
        Me.lblTTCValue.Text = "Label1"
        Me.lblTTCValue.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblHT
        '
        Me.lblHT.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblHT.AutoSize = True
        Me.lblHT.BackColor = System.Drawing.SystemColors.Control
        Me.lblHT.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblHT.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblHT.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblHT.Location = New System.Drawing.Point(517, 292)
        Me.lblHT.Name = "lblHT"
        Me.lblHT.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblHT.Size = New System.Drawing.Size(70, 13)
        Me.lblHT.TabIndex = 50
        Me.lblHT.Text = "Montant HT :"
        '
        'lblTTC
        '
        Me.lblTTC.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblTTC.AutoSize = True
        Me.lblTTC.BackColor = System.Drawing.SystemColors.Control
        Me.lblTTC.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblTTC.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTTC.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblTTC.Location = New System.Drawing.Point(517, 332)
        Me.lblTTC.Name = "lblTTC"
        Me.lblTTC.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblTTC.Size = New System.Drawing.Size(91, 16)
        Me.lblTTC.TabIndex = 54
        Me.lblTTC.Text = "Montant TTC :"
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
        Me.GEcboTaxCrit.Location = New System.Drawing.Point(528, 35)
        Me.GEcboTaxCrit.Name = "GEcboTaxCrit"
        Me.GEcboTaxCrit.Size = New System.Drawing.Size(40, 24)
        Me.GEcboTaxCrit.TabIndex = 44
        '
        'GcboTax
        '
        Me.GcboTax.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.GcboTax.BoundColumn = Nothing
        Me.GcboTax.BoundText = ""
        Me.GcboTax.DSN = Nothing
        Me.GcboTax.FontSize = CType(10, Short)
        Me.GcboTax.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.GcboTax.GEnabled = True
        Me.GcboTax.ListField = Nothing
        Me.GcboTax.Location = New System.Drawing.Point(570, 35)
        Me.GcboTax.Mask = Nothing
        Me.GcboTax.MaxLength = CType(0, Short)
        Me.GcboTax.Name = "GcboTax"
        Me.GcboTax.SelectedIndex = -1
        Me.GcboTax.Size = New System.Drawing.Size(66, 24)
        Me.GcboTax.SQL = Nothing
        Me.GcboTax.TabIndex = 45
        Me.GcboTax.Tabul = True
        Me.GcboTax.TextProportion = 0.25
        Me.GcboTax.UpperLower = False
        Me.GcboTax.VisibleText = False
        '
        'GEcboStartCrit
        '
        Me.GEcboStartCrit.BoundText = ""
        Me.GEcboStartCrit.DatabaseName = Nothing
        Me.GEcboStartCrit.Domain = "0"
        Me.GEcboStartCrit.EmptyAllowed = False
        Me.GEcboStartCrit.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GEcboStartCrit.FontSize = 10
        Me.GEcboStartCrit.GEnabled = True
        Me.GEcboStartCrit.Language = Nothing
        Me.GEcboStartCrit.Location = New System.Drawing.Point(18, 35)
        Me.GEcboStartCrit.Name = "GEcboStartCrit"
        Me.GEcboStartCrit.Size = New System.Drawing.Size(40, 24)
        Me.GEcboStartCrit.TabIndex = 42
        '
        'mskStartDate
        '
        Me.mskStartDate.BackColor = System.Drawing.SystemColors.Window
        Me.mskStartDate.BorderStyle = CType(1, Short)
        Me.mskStartDate.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.mskStartDate.FontBold = False
        Me.mskStartDate.FontSize = CType(10, Short)
        Me.mskStartDate.GEnabled = True
        Me.mskStartDate.Location = New System.Drawing.Point(60, 35)
        Me.mskStartDate.Mask = "##/##/####"
        Me.mskStartDate.MaxLength = CType(0, Short)
        Me.mskStartDate.Name = "mskStartDate"
        Me.mskStartDate.PasswordChar = ""
        Me.mskStartDate.PromptInclude = True
        Me.mskStartDate.Size = New System.Drawing.Size(103, 23)
        Me.mskStartDate.TabIndex = 43
        Me.mskStartDate.UpperLower = True
        '
        'TList
        '
        Me.TList.AllowColMove = False
        Me.TList.AllowFilter = False
        Me.TList.AllowSort = False
        Me.TList.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TList.CaptionHeight = 17
        Me.TList.GroupByCaption = "Drag a column header here to group by that column"
        Me.TList.Images.Add(CType(resources.GetObject("TList.Images"), System.Drawing.Image))
        Me.TList.Location = New System.Drawing.Point(17, 78)
        Me.TList.MarqueeStyle = C1.Win.C1TrueDBGrid.MarqueeEnum.FloatingEditor
        Me.TList.MultiSelect = C1.Win.C1TrueDBGrid.MultiSelectEnum.Simple
        Me.TList.Name = "TList"
        Me.TList.PreviewInfo.Location = New System.Drawing.Point(0, 0)
        Me.TList.PreviewInfo.Size = New System.Drawing.Size(0, 0)
        Me.TList.PreviewInfo.ZoomFactor = 75
        Me.TList.PrintInfo.PageSettings = CType(resources.GetObject("TList.PrintInfo.PageSettings"), System.Drawing.Printing.PageSettings)
        Me.TList.RowHeight = 15
        Me.TList.Size = New System.Drawing.Size(740, 194)
        Me.TList.TabIndex = 48
        Me.TList.PropBag = resources.GetString("TList.PropBag")
        '
        'cmdModify
        '
        Me.cmdModify.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdModify.BackColor = System.Drawing.SystemColors.Control
        Me.cmdModify.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdModify.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdModify.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdModify.Location = New System.Drawing.Point(190, 308)
        Me.cmdModify.Name = "cmdModify"
        Me.cmdModify.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdModify.Size = New System.Drawing.Size(82, 27)
        Me.cmdModify.TabIndex = 49
        Me.cmdModify.Text = "cmdModify"
        Me.cmdModify.UseVisualStyleBackColor = True
        '
        'cmdClean
        '
        Me.cmdClean.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdClean.BackColor = System.Drawing.SystemColors.Control
        Me.cmdClean.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdClean.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdClean.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdClean.Location = New System.Drawing.Point(684, 48)
        Me.cmdClean.Name = "cmdClean"
        Me.cmdClean.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdClean.Size = New System.Drawing.Size(73, 22)
        ' Room for the caption's line under Mono, as the customer sheet's List and Clean have.
        Me.cmdClean.Padding = New System.Windows.Forms.Padding(0, -2, 0, -2)
        Me.cmdClean.TabIndex = 47
        Me.cmdClean.Text = "Effacer"
        Me.cmdClean.UseVisualStyleBackColor = True
        '
        'cmdList
        '
        Me.cmdList.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdList.BackColor = System.Drawing.SystemColors.Control
        Me.cmdList.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdList.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdList.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdList.Location = New System.Drawing.Point(684, 24)
        Me.cmdList.Name = "cmdList"
        Me.cmdList.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdList.Size = New System.Drawing.Size(73, 22)
        Me.cmdList.Padding = New System.Windows.Forms.Padding(0, -2, 0, -2)
        Me.cmdList.TabIndex = 46
        Me.cmdList.Text = "Lister"
        Me.cmdList.UseVisualStyleBackColor = True
        '
        'cmdPayment
        '
        Me.cmdPayment.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdPayment.BackColor = System.Drawing.SystemColors.Control
        Me.cmdPayment.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdPayment.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdPayment.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdPayment.Image = CType(resources.GetObject("cmdPayment.Image"), System.Drawing.Image)
        Me.cmdPayment.Location = New System.Drawing.Point(278, 303)
        Me.cmdPayment.Name = "cmdPayment"
        Me.cmdPayment.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdPayment.Size = New System.Drawing.Size(50, 37)
        Me.cmdPayment.TabIndex = 61
        Me.cmdPayment.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.cmdPayment.UseVisualStyleBackColor = True
        '
        'fraId
        '
        Me.fraId.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.fraId.BackColor = System.Drawing.SystemColors.Control
        Me.fraId.Controls.Add(Me.lblB2BValue)
        Me.fraId.Controls.Add(Me.lblB2B)
        Me.fraId.Controls.Add(Me.picOrder)
        Me.fraId.Controls.Add(Me.lblInternalStatus)
        Me.fraId.Controls.Add(Me.lblClientValue)
        Me.fraId.Controls.Add(Me.lblClient)
        Me.fraId.Controls.Add(Me.lblCodeValue)
        Me.fraId.Controls.Add(Me.lblCode)
        Me.fraId.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraId.Location = New System.Drawing.Point(12, 0)
        Me.fraId.Name = "fraId"
        Me.fraId.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraId.Size = New System.Drawing.Size(783, 68)
        Me.fraId.TabIndex = 0
        Me.fraId.TabStop = False
        Me.fraId.Text = "Identification"
        Me.fraId.UseCompatibleTextRendering = True
        '
        'lblB2BValue
        '
        Me.lblB2BValue.AutoSize = True
        Me.lblB2BValue.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblB2BValue.ForeColor = System.Drawing.Color.Blue
        Me.lblB2BValue.Location = New System.Drawing.Point(144, 42)
        Me.lblB2BValue.Name = "lblB2BValue"
        Me.lblB2BValue.Size = New System.Drawing.Size(96, 16)
        Me.lblB2BValue.TabIndex = 61
        Me.lblB2BValue.Text = "lblB2BValue"
        '
        'lblB2B
        '
        Me.lblB2B.AutoSize = True
        Me.lblB2B.Location = New System.Drawing.Point(31, 41)
        Me.lblB2B.Name = "lblB2B"
        Me.lblB2B.Size = New System.Drawing.Size(38, 16)
        Me.lblB2B.TabIndex = 60
        Me.lblB2B.Text = "B2B :"
        '
        'picOrder
        '
        Me.picOrder.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.picOrder.BackColor = System.Drawing.SystemColors.Control
        Me.picOrder.Cursor = System.Windows.Forms.Cursors.Default
        Me.picOrder.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.picOrder.ForeColor = System.Drawing.SystemColors.WindowText
        Me.picOrder.Image = CType(resources.GetObject("picOrder.Image"), System.Drawing.Image)
        Me.picOrder.Location = New System.Drawing.Point(744, 21)
        Me.picOrder.Name = "picOrder"
        Me.picOrder.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.picOrder.Size = New System.Drawing.Size(33, 33)
        Me.picOrder.TabIndex = 57
        Me.picOrder.TabStop = False
        '
        'lblInternalStatus
        '
        Me.lblInternalStatus.AutoSize = True
        Me.lblInternalStatus.BackColor = System.Drawing.SystemColors.Control
        Me.lblInternalStatus.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblInternalStatus.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblInternalStatus.ForeColor = System.Drawing.Color.Blue
        Me.lblInternalStatus.Location = New System.Drawing.Point(531, 42)
        Me.lblInternalStatus.Name = "lblInternalStatus"
        Me.lblInternalStatus.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblInternalStatus.Size = New System.Drawing.Size(144, 16)
        Me.lblInternalStatus.TabIndex = 59
        Me.lblInternalStatus.Text = "lblInternalStatus"
        Me.lblInternalStatus.Visible = False
        '
        'lblClientValue
        '
        Me.lblClientValue.AutoSize = True
        Me.lblClientValue.BackColor = System.Drawing.SystemColors.Control
        Me.lblClientValue.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblClientValue.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblClientValue.ForeColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.lblClientValue.Location = New System.Drawing.Point(288, 21)
        Me.lblClientValue.Name = "lblClientValue"
        Me.lblClientValue.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblClientValue.Size = New System.Drawing.Size(120, 16)
        Me.lblClientValue.TabIndex = 4
        Me.lblClientValue.Text = "lblClientValue"
        '
        'lblClient
        '
        Me.lblClient.AutoSize = True
        Me.lblClient.BackColor = System.Drawing.SystemColors.Control
        Me.lblClient.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblClient.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblClient.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblClient.Location = New System.Drawing.Point(240, 20)
        Me.lblClient.Name = "lblClient"
        Me.lblClient.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblClient.Size = New System.Drawing.Size(49, 16)
        Me.lblClient.TabIndex = 3
        Me.lblClient.Text = "Client :"
        '
        'lblCodeValue
        '
        Me.lblCodeValue.AutoSize = True
        Me.lblCodeValue.BackColor = System.Drawing.SystemColors.Control
        Me.lblCodeValue.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCodeValue.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCodeValue.ForeColor = System.Drawing.Color.Blue
        Me.lblCodeValue.Location = New System.Drawing.Point(78, 21)
        Me.lblCodeValue.Name = "lblCodeValue"
        Me.lblCodeValue.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblCodeValue.Size = New System.Drawing.Size(104, 16)
        Me.lblCodeValue.TabIndex = 2
        Me.lblCodeValue.Text = "lblCodeValue"
        '
        'lblCode
        '
        Me.lblCode.AutoSize = True
        Me.lblCode.BackColor = System.Drawing.SystemColors.Control
        Me.lblCode.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCode.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCode.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblCode.Location = New System.Drawing.Point(30, 20)
        Me.lblCode.Name = "lblCode"
        Me.lblCode.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblCode.Size = New System.Drawing.Size(46, 16)
        Me.lblCode.TabIndex = 1
        Me.lblCode.Text = "Code :"
        '
        'TableLayoutPanel4
        '
        Me.TableLayoutPanel4.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel4.ColumnCount = 2
        Me.TableLayoutPanel4.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel4.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel4.Controls.Add(Me.Panel8, 0, 0)
        Me.TableLayoutPanel4.Location = New System.Drawing.Point(12, 173)
        Me.TableLayoutPanel4.Name = "TableLayoutPanel4"
        Me.TableLayoutPanel4.RowCount = 1
        Me.TableLayoutPanel4.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel4.Size = New System.Drawing.Size(750, 34)
        Me.TableLayoutPanel4.TabIndex = 34
        '
        'Panel8
        '
        Me.Panel8.Controls.Add(Me.mskExternalRef)
        Me.Panel8.Controls.Add(Me.lblExternaRef)
        Me.Panel8.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel8.Location = New System.Drawing.Point(3, 3)
        Me.Panel8.Name = "Panel8"
        Me.Panel8.Size = New System.Drawing.Size(369, 28)
        Me.Panel8.TabIndex = 0
        '
        'mdiOrder
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 16)
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(807, 519)
        Me.Controls.Add(Me.cmdHelp)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.SSTab1)
        Me.Controls.Add(Me.fraId)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(3, 22)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(815, 553)
        Me.Name = "mdiOrder"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "mdiOrder"
        Me.SSTab1.ResumeLayout(False)
        Me._SSTab1_TabPage0.ResumeLayout(False)
        Me.TableLayoutPanel2.ResumeLayout(False)
        Me.Panel3.ResumeLayout(False)
        Me.Panel3.PerformLayout()
        Me.Panel4.ResumeLayout(False)
        Me.fraSale.ResumeLayout(False)
        Me.fraSale.PerformLayout()
        CType(Me.GcboSaleCDM, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.mskSaleDate, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        CType(Me.GcboSource, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        CType(Me.GcboStatus, System.ComponentModel.ISupportInitialize).EndInit()
        Me.fraOrder.ResumeLayout(False)
        Me.fraOrder.PerformLayout()
        CType(Me.mskOrderDate, System.ComponentModel.ISupportInitialize).EndInit()
        Me.fraCancel.ResumeLayout(False)
        Me.fraCancel.PerformLayout()
        CType(Me.mskCancelDate, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GcboReason, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.mskExternalRef, System.ComponentModel.ISupportInitialize).EndInit()
        Me._SSTab1_TabPage1.ResumeLayout(False)
        Me.fraAddress.ResumeLayout(False)
        Me.TableLayoutPanel3.ResumeLayout(False)
        Me.Panel5.ResumeLayout(False)
        Me.Panel5.PerformLayout()
        CType(Me.mskPostCode, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel6.ResumeLayout(False)
        Me.Panel6.PerformLayout()
        CType(Me.mskCity, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel7.ResumeLayout(False)
        Me.Panel7.PerformLayout()
        CType(Me.GcboCountry, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.mskAdd1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.mskAdd2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.mskAdd3, System.ComponentModel.ISupportInitialize).EndInit()
        Me._SSTab1_TabPage2.ResumeLayout(False)
        Me._SSTab1_TabPage2.PerformLayout()
        CType(Me.GEcboTaxCrit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GcboTax, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GEcboStartCrit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.mskStartDate, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TList, System.ComponentModel.ISupportInitialize).EndInit()
        Me.fraId.ResumeLayout(False)
        Me.fraId.PerformLayout()
        CType(Me.picOrder, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TableLayoutPanel4.ResumeLayout(False)
        Me.Panel8.ResumeLayout(False)
        Me.Panel8.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
#End Region 
End Class
