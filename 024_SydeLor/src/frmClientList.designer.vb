Partial Class frmClientList
    Inherits System.Windows.Forms.Form

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmClientList))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.chkExternalRef = New System.Windows.Forms.CheckBox
        Me.fraSel = New System.Windows.Forms.Panel
        Me.TableLayoutPanel4 = New System.Windows.Forms.TableLayoutPanel
        Me.TableLayoutPanel3 = New System.Windows.Forms.TableLayoutPanel
        Me.TableLayoutPanel2 = New System.Windows.Forms.TableLayoutPanel
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel
        Me.Panel8 = New System.Windows.Forms.Panel
        Me.GMaskCRef = New GXMask.GMask
        Me.lblCRef = New System.Windows.Forms.Label
        Me.Panel9 = New System.Windows.Forms.Panel
        Me.GMaskFRef = New GXMask.GMask
        Me.lblFRef = New System.Windows.Forms.Label
        Me.Panel10 = New System.Windows.Forms.Panel
        Me.GMaskNum = New GXMask.GMask
        Me.lblNumCard = New System.Windows.Forms.Label
        Me.Panel6 = New System.Windows.Forms.Panel
        Me.GComboCCCode = New GXCombo.GCombo
        Me.lblCCCode = New System.Windows.Forms.Label
        Me.Panel7 = New System.Windows.Forms.Panel
        Me.GComboCType = New GXCombo.GCombo
        Me.lblCType = New System.Windows.Forms.Label
        Me.Panel3 = New System.Windows.Forms.Panel
        Me.GMaskPostCode = New GXMask.GMask
        Me.lblPostCode = New System.Windows.Forms.Label
        Me.Panel4 = New System.Windows.Forms.Panel
        Me.GMaskTown = New GXMask.GMask
        Me.lblTown = New System.Windows.Forms.Label
        Me.Panel5 = New System.Windows.Forms.Panel
        Me.GComboListcountry = New GXCombo.GCombo
        Me.lblCountry = New System.Windows.Forms.Label
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.GMaskName = New GXMask.GMask
        Me.lblName = New System.Windows.Forms.Label
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.GMaskSurname = New GXMask.GMask
        Me.lblSurname = New System.Windows.Forms.Label
        Me.cmdOpenBadge = New System.Windows.Forms.Button
        Me.TDBGrid1 = New C1.Win.C1TrueDBGrid.C1TrueDBGrid
        Me.cmdOpen = New System.Windows.Forms.Button
        Me.cmdClose = New System.Windows.Forms.Button
        Me.cmdNew = New System.Windows.Forms.Button
        Me.cmdDelete = New System.Windows.Forms.Button
        Me.cmdPrint = New System.Windows.Forms.Button
        Me.cmdOneClick = New System.Windows.Forms.Button
        Me.framSelect = New System.Windows.Forms.GroupBox
        Me.cmdClean = New System.Windows.Forms.Button
        Me.cmdFind = New System.Windows.Forms.Button
        Me.GSelLimit = New GXSelector.GSelector
        Me.lblAdvanced = New System.Windows.Forms.Label
        Me.Panel11 = New System.Windows.Forms.Panel
        Me.TableLayoutPanel5 = New System.Windows.Forms.TableLayoutPanel
        Me.TableLayoutPanel6 = New System.Windows.Forms.TableLayoutPanel
        Me.TableLayoutPanel7 = New System.Windows.Forms.TableLayoutPanel
        Me.TableLayoutPanel8 = New System.Windows.Forms.TableLayoutPanel
        Me.GMaskCode = New GXMask.GMask
        Me.lblCode = New System.Windows.Forms.Label
        Me.fraSel.SuspendLayout()
        Me.Panel8.SuspendLayout()
        CType(Me.GMaskCRef, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel9.SuspendLayout()
        CType(Me.GMaskFRef, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel10.SuspendLayout()
        CType(Me.GMaskNum, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel6.SuspendLayout()
        CType(Me.GComboCCCode, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel7.SuspendLayout()
        CType(Me.GComboCType, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel3.SuspendLayout()
        CType(Me.GMaskPostCode, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel4.SuspendLayout()
        CType(Me.GMaskTown, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel5.SuspendLayout()
        CType(Me.GComboListcountry, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        CType(Me.GMaskName, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel2.SuspendLayout()
        CType(Me.GMaskSurname, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TDBGrid1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.framSelect.SuspendLayout()
        CType(Me.GSelLimit, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel11.SuspendLayout()
        Me.TableLayoutPanel5.SuspendLayout()
        Me.TableLayoutPanel6.SuspendLayout()
        Me.TableLayoutPanel7.SuspendLayout()
        Me.TableLayoutPanel8.SuspendLayout()
        CType(Me.GMaskCode, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'chkExternalRef
        '
        Me.chkExternalRef.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkExternalRef.Appearance = System.Windows.Forms.Appearance.Button
        Me.chkExternalRef.BackColor = System.Drawing.SystemColors.Control
        Me.chkExternalRef.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkExternalRef.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkExternalRef.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkExternalRef.Location = New System.Drawing.Point(782, 474)
        Me.chkExternalRef.Name = "chkExternalRef"
        Me.chkExternalRef.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkExternalRef.Size = New System.Drawing.Size(7, 16)
        Me.chkExternalRef.TabIndex = 36
        Me.chkExternalRef.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.chkExternalRef.UseVisualStyleBackColor = False
        Me.chkExternalRef.Visible = False
        '
        'fraSel
        '
        Me.fraSel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.fraSel.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.fraSel.Controls.Add(Me.TableLayoutPanel4)
        Me.fraSel.Controls.Add(Me.TableLayoutPanel3)
        Me.fraSel.Controls.Add(Me.TableLayoutPanel2)
        Me.fraSel.Controls.Add(Me.TableLayoutPanel1)
        Me.fraSel.Cursor = System.Windows.Forms.Cursors.Default
        Me.fraSel.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraSel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraSel.Location = New System.Drawing.Point(5, 12)
        Me.fraSel.Name = "fraSel"
        Me.fraSel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraSel.Size = New System.Drawing.Size(764, 127)
        Me.fraSel.TabIndex = 13
        '
        'TableLayoutPanel4
        '
        Me.TableLayoutPanel4.ColumnCount = 3
        Me.TableLayoutPanel4.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 30.40629!))
        Me.TableLayoutPanel4.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 27.52294!))
        Me.TableLayoutPanel4.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 42.0!))
        Me.TableLayoutPanel4.Location = New System.Drawing.Point(1, 92)
        Me.TableLayoutPanel4.Name = "TableLayoutPanel4"
        Me.TableLayoutPanel4.RowCount = 1
        Me.TableLayoutPanel4.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel4.Size = New System.Drawing.Size(763, 32)
        Me.TableLayoutPanel4.TabIndex = 37
        '
        'TableLayoutPanel3
        '
        Me.TableLayoutPanel3.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel3.ColumnCount = 2
        Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 58.84666!))
        Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 41.15334!))
        Me.TableLayoutPanel3.Location = New System.Drawing.Point(0, 59)
        Me.TableLayoutPanel3.Name = "TableLayoutPanel3"
        Me.TableLayoutPanel3.RowCount = 1
        Me.TableLayoutPanel3.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel3.Size = New System.Drawing.Size(763, 32)
        Me.TableLayoutPanel3.TabIndex = 37
        '
        'TableLayoutPanel2
        '
        Me.TableLayoutPanel2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel2.ColumnCount = 3
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 36.69725!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 38.40105!))
        Me.TableLayoutPanel2.Location = New System.Drawing.Point(1, 27)
        Me.TableLayoutPanel2.Name = "TableLayoutPanel2"
        Me.TableLayoutPanel2.RowCount = 1
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel2.Size = New System.Drawing.Size(763, 32)
        Me.TableLayoutPanel2.TabIndex = 37
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.59022!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 49.40978!))
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(171, 2)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(593, 30)
        Me.TableLayoutPanel1.TabIndex = 37
        '
        'Panel8
        '
        Me.Panel8.Controls.Add(Me.GMaskCRef)
        Me.Panel8.Controls.Add(Me.lblCRef)
        Me.Panel8.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel8.Location = New System.Drawing.Point(3, 3)
        Me.Panel8.Name = "Panel8"
        Me.Panel8.Size = New System.Drawing.Size(226, 26)
        Me.Panel8.TabIndex = 0
        '
        'GMaskCRef
        '
        Me.GMaskCRef.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GMaskCRef.BackColor = System.Drawing.SystemColors.Window
        Me.GMaskCRef.BorderStyle = 1
        Me.GMaskCRef.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GMaskCRef.FontBold = False
        Me.GMaskCRef.FontSize = 8
        Me.GMaskCRef.ForeColor = System.Drawing.Color.FromArgb(CType(CType(10, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.GMaskCRef.GEnabled = True
        Me.GMaskCRef.Location = New System.Drawing.Point(96, 3)
        Me.GMaskCRef.Mask = Nothing
        Me.GMaskCRef.MaxLength = 127
        Me.GMaskCRef.Name = "GMaskCRef"
        Me.GMaskCRef.PasswordChar = ""
        Me.GMaskCRef.PromptInclude = False
        Me.GMaskCRef.Size = New System.Drawing.Size(128, 20)
        Me.GMaskCRef.TabIndex = 21
        Me.GMaskCRef.UpperLower = True
        '
        'lblCRef
        '
        Me.lblCRef.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.lblCRef.AutoSize = True
        Me.lblCRef.BackColor = System.Drawing.SystemColors.Control
        Me.lblCRef.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCRef.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCRef.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblCRef.Location = New System.Drawing.Point(2, 7)
        Me.lblCRef.Name = "lblCRef"
        Me.lblCRef.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblCRef.Size = New System.Drawing.Size(63, 13)
        Me.lblCRef.TabIndex = 28
        Me.lblCRef.Text = "Ref. client :"
        '
        'Panel9
        '
        Me.Panel9.Controls.Add(Me.GMaskFRef)
        Me.Panel9.Controls.Add(Me.lblFRef)
        Me.Panel9.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel9.Location = New System.Drawing.Point(235, 3)
        Me.Panel9.Name = "Panel9"
        Me.Panel9.Size = New System.Drawing.Size(204, 26)
        Me.Panel9.TabIndex = 1
        '
        'GMaskFRef
        '
        Me.GMaskFRef.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GMaskFRef.BackColor = System.Drawing.SystemColors.Window
        Me.GMaskFRef.BorderStyle = 1
        Me.GMaskFRef.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GMaskFRef.FontBold = False
        Me.GMaskFRef.FontSize = 8
        Me.GMaskFRef.ForeColor = System.Drawing.Color.FromArgb(CType(CType(10, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.GMaskFRef.GEnabled = True
        Me.GMaskFRef.Location = New System.Drawing.Point(73, 3)
        Me.GMaskFRef.Mask = Nothing
        Me.GMaskFRef.MaxLength = 15
        Me.GMaskFRef.Name = "GMaskFRef"
        Me.GMaskFRef.PasswordChar = ""
        Me.GMaskFRef.PromptInclude = False
        Me.GMaskFRef.Size = New System.Drawing.Size(129, 20)
        Me.GMaskFRef.TabIndex = 22
        Me.GMaskFRef.UpperLower = True
        '
        'lblFRef
        '
        Me.lblFRef.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.lblFRef.AutoSize = True
        Me.lblFRef.BackColor = System.Drawing.SystemColors.Control
        Me.lblFRef.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblFRef.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFRef.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblFRef.Location = New System.Drawing.Point(3, 7)
        Me.lblFRef.Name = "lblFRef"
        Me.lblFRef.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblFRef.Size = New System.Drawing.Size(68, 13)
        Me.lblFRef.TabIndex = 27
        Me.lblFRef.Text = "Ref. famille :"
        '
        'Panel10
        '
        Me.Panel10.Controls.Add(Me.GMaskNum)
        Me.Panel10.Controls.Add(Me.lblNumCard)
        Me.Panel10.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel10.Location = New System.Drawing.Point(445, 3)
        Me.Panel10.Name = "Panel10"
        Me.Panel10.Size = New System.Drawing.Size(315, 26)
        Me.Panel10.TabIndex = 2
        '
        'GMaskNum
        '
        Me.GMaskNum.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GMaskNum.BackColor = System.Drawing.SystemColors.Window
        Me.GMaskNum.BorderStyle = 1
        Me.GMaskNum.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GMaskNum.FontBold = False
        Me.GMaskNum.FontSize = 8
        Me.GMaskNum.ForeColor = System.Drawing.Color.FromArgb(CType(CType(10, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.GMaskNum.GEnabled = True
        Me.GMaskNum.Location = New System.Drawing.Point(60, 3)
        Me.GMaskNum.Mask = Nothing
        Me.GMaskNum.MaxLength = 32
        Me.GMaskNum.Name = "GMaskNum"
        Me.GMaskNum.PasswordChar = ""
        Me.GMaskNum.PromptInclude = False
        Me.GMaskNum.Size = New System.Drawing.Size(253, 20)
        Me.GMaskNum.TabIndex = 23
        Me.GMaskNum.UpperLower = True
        '
        'lblNumCard
        '
        Me.lblNumCard.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.lblNumCard.AutoSize = True
        Me.lblNumCard.BackColor = System.Drawing.SystemColors.Control
        Me.lblNumCard.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblNumCard.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblNumCard.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblNumCard.Location = New System.Drawing.Point(5, 7)
        Me.lblNumCard.Name = "lblNumCard"
        Me.lblNumCard.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblNumCard.Size = New System.Drawing.Size(54, 13)
        Me.lblNumCard.TabIndex = 26
        Me.lblNumCard.Text = "N° carte :"
        '
        'Panel6
        '
        Me.Panel6.Controls.Add(Me.GComboCCCode)
        Me.Panel6.Controls.Add(Me.lblCCCode)
        Me.Panel6.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel6.Location = New System.Drawing.Point(3, 3)
        Me.Panel6.Name = "Panel6"
        Me.Panel6.Size = New System.Drawing.Size(443, 26)
        Me.Panel6.TabIndex = 0
        '
        'GComboCCCode
        '
        Me.GComboCCCode.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GComboCCCode.BackColor = System.Drawing.SystemColors.Window
        Me.GComboCCCode.BoundColumn = Nothing
        Me.GComboCCCode.BoundText = ""
        Me.GComboCCCode.DSN = Nothing
        Me.GComboCCCode.FontSize = 8
        Me.GComboCCCode.GEnabled = True
        Me.GComboCCCode.ListField = Nothing
        Me.GComboCCCode.Location = New System.Drawing.Point(97, 2)
        Me.GComboCCCode.Mask = Nothing
        Me.GComboCCCode.MaxLength = 0
        Me.GComboCCCode.Name = "GComboCCCode"
        Me.GComboCCCode.SelectedIndex = -1
        Me.GComboCCCode.Size = New System.Drawing.Size(343, 22)
        Me.GComboCCCode.SQL = Nothing
        Me.GComboCCCode.TabIndex = 15
        Me.GComboCCCode.Tabul = True
        Me.GComboCCCode.TextProportion = 0.19
        Me.GComboCCCode.UpperLower = False
        Me.GComboCCCode.VisibleText = True
        '
        'lblCCCode
        '
        Me.lblCCCode.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.lblCCCode.AutoSize = True
        Me.lblCCCode.BackColor = System.Drawing.SystemColors.Control
        Me.lblCCCode.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCCCode.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCCCode.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblCCCode.Location = New System.Drawing.Point(3, 7)
        Me.lblCCCode.Name = "lblCCCode"
        Me.lblCCCode.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblCCCode.Size = New System.Drawing.Size(51, 13)
        Me.lblCCCode.TabIndex = 30
        Me.lblCCCode.Text = "Compte :"
        '
        'Panel7
        '
        Me.Panel7.Controls.Add(Me.GComboCType)
        Me.Panel7.Controls.Add(Me.lblCType)
        Me.Panel7.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel7.Location = New System.Drawing.Point(452, 3)
        Me.Panel7.Name = "Panel7"
        Me.Panel7.Size = New System.Drawing.Size(308, 26)
        Me.Panel7.TabIndex = 1
        '
        'GComboCType
        '
        Me.GComboCType.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GComboCType.BackColor = System.Drawing.SystemColors.Window
        Me.GComboCType.BoundColumn = Nothing
        Me.GComboCType.BoundText = ""
        Me.GComboCType.DSN = Nothing
        Me.GComboCType.FontSize = 8
        Me.GComboCType.GEnabled = True
        Me.GComboCType.ListField = Nothing
        Me.GComboCType.Location = New System.Drawing.Point(54, 2)
        Me.GComboCType.Mask = Nothing
        Me.GComboCType.MaxLength = 0
        Me.GComboCType.Name = "GComboCType"
        Me.GComboCType.SelectedIndex = -1
        Me.GComboCType.Size = New System.Drawing.Size(253, 22)
        Me.GComboCType.SQL = Nothing
        Me.GComboCType.TabIndex = 14
        Me.GComboCType.Tabul = True
        Me.GComboCType.TextProportion = 0.21
        Me.GComboCType.UpperLower = False
        Me.GComboCType.VisibleText = True
        '
        'lblCType
        '
        Me.lblCType.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.lblCType.AutoSize = True
        Me.lblCType.BackColor = System.Drawing.SystemColors.Control
        Me.lblCType.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCType.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCType.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblCType.Location = New System.Drawing.Point(3, 7)
        Me.lblCType.Name = "lblCType"
        Me.lblCType.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblCType.Size = New System.Drawing.Size(38, 13)
        Me.lblCType.TabIndex = 29
        Me.lblCType.Text = "Type :"
        '
        'Panel3
        '
        Me.Panel3.Controls.Add(Me.GMaskPostCode)
        Me.Panel3.Controls.Add(Me.lblPostCode)
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel3.Location = New System.Drawing.Point(3, 3)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(184, 26)
        Me.Panel3.TabIndex = 0
        '
        'GMaskPostCode
        '
        Me.GMaskPostCode.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GMaskPostCode.BackColor = System.Drawing.SystemColors.Window
        Me.GMaskPostCode.BorderStyle = 1
        Me.GMaskPostCode.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GMaskPostCode.FontBold = False
        Me.GMaskPostCode.FontSize = 8
        Me.GMaskPostCode.ForeColor = System.Drawing.Color.FromArgb(CType(CType(10, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.GMaskPostCode.GEnabled = True
        Me.GMaskPostCode.Location = New System.Drawing.Point(96, 3)
        Me.GMaskPostCode.Mask = Nothing
        Me.GMaskPostCode.MaxLength = 10
        Me.GMaskPostCode.Name = "GMaskPostCode"
        Me.GMaskPostCode.PasswordChar = ""
        Me.GMaskPostCode.PromptInclude = False
        Me.GMaskPostCode.Size = New System.Drawing.Size(86, 20)
        Me.GMaskPostCode.TabIndex = 24
        Me.GMaskPostCode.UpperLower = True
        '
        'lblPostCode
        '
        Me.lblPostCode.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.lblPostCode.AutoSize = True
        Me.lblPostCode.BackColor = System.Drawing.SystemColors.Control
        Me.lblPostCode.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblPostCode.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPostCode.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblPostCode.Location = New System.Drawing.Point(2, 7)
        Me.lblPostCode.Name = "lblPostCode"
        Me.lblPostCode.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblPostCode.Size = New System.Drawing.Size(64, 13)
        Me.lblPostCode.TabIndex = 25
        Me.lblPostCode.Text = "Code Postal"
        '
        'Panel4
        '
        Me.Panel4.Controls.Add(Me.GMaskTown)
        Me.Panel4.Controls.Add(Me.lblTown)
        Me.Panel4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel4.Location = New System.Drawing.Point(193, 3)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(273, 26)
        Me.Panel4.TabIndex = 1
        '
        'GMaskTown
        '
        Me.GMaskTown.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GMaskTown.BackColor = System.Drawing.SystemColors.Window
        Me.GMaskTown.BorderStyle = 1
        Me.GMaskTown.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GMaskTown.FontBold = False
        Me.GMaskTown.FontSize = 8
        Me.GMaskTown.ForeColor = System.Drawing.Color.FromArgb(CType(CType(10, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.GMaskTown.GEnabled = True
        Me.GMaskTown.Location = New System.Drawing.Point(41, 3)
        Me.GMaskTown.Mask = Nothing
        Me.GMaskTown.MaxLength = 32
        Me.GMaskTown.Name = "GMaskTown"
        Me.GMaskTown.PasswordChar = ""
        Me.GMaskTown.PromptInclude = False
        Me.GMaskTown.Size = New System.Drawing.Size(229, 20)
        Me.GMaskTown.TabIndex = 17
        Me.GMaskTown.UpperLower = True
        '
        'lblTown
        '
        Me.lblTown.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.lblTown.AutoSize = True
        Me.lblTown.BackColor = System.Drawing.SystemColors.Control
        Me.lblTown.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblTown.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTown.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblTown.Location = New System.Drawing.Point(2, 7)
        Me.lblTown.Name = "lblTown"
        Me.lblTown.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblTown.Size = New System.Drawing.Size(25, 13)
        Me.lblTown.TabIndex = 35
        Me.lblTown.Text = "Ville"
        '
        'Panel5
        '
        Me.Panel5.Controls.Add(Me.GComboListcountry)
        Me.Panel5.Controls.Add(Me.lblCountry)
        Me.Panel5.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel5.Location = New System.Drawing.Point(472, 3)
        Me.Panel5.Name = "Panel5"
        Me.Panel5.Size = New System.Drawing.Size(288, 26)
        Me.Panel5.TabIndex = 2
        '
        'GComboListcountry
        '
        Me.GComboListcountry.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GComboListcountry.BackColor = System.Drawing.SystemColors.Window
        Me.GComboListcountry.BoundColumn = Nothing
        Me.GComboListcountry.BoundText = ""
        Me.GComboListcountry.DSN = Nothing
        Me.GComboListcountry.FontSize = 8
        Me.GComboListcountry.GEnabled = True
        Me.GComboListcountry.ListField = Nothing
        Me.GComboListcountry.Location = New System.Drawing.Point(58, 2)
        Me.GComboListcountry.Mask = Nothing
        Me.GComboListcountry.MaxLength = 15
        Me.GComboListcountry.Name = "GComboListcountry"
        Me.GComboListcountry.SelectedIndex = -1
        Me.GComboListcountry.Size = New System.Drawing.Size(228, 22)
        Me.GComboListcountry.SQL = Nothing
        Me.GComboListcountry.TabIndex = 16
        Me.GComboListcountry.Tabul = True
        Me.GComboListcountry.TextProportion = 0.16
        Me.GComboListcountry.UpperLower = True
        Me.GComboListcountry.VisibleText = False
        '
        'lblCountry
        '
        Me.lblCountry.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.lblCountry.AutoSize = True
        Me.lblCountry.BackColor = System.Drawing.SystemColors.Control
        Me.lblCountry.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCountry.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCountry.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblCountry.Location = New System.Drawing.Point(2, 7)
        Me.lblCountry.Name = "lblCountry"
        Me.lblCountry.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblCountry.Size = New System.Drawing.Size(30, 13)
        Me.lblCountry.TabIndex = 31
        Me.lblCountry.Text = "Pays"
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.GMaskName)
        Me.Panel1.Controls.Add(Me.lblName)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(3, 3)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(294, 24)
        Me.Panel1.TabIndex = 0
        '
        'GMaskName
        '
        Me.GMaskName.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GMaskName.BackColor = System.Drawing.SystemColors.Window
        Me.GMaskName.BorderStyle = 1
        Me.GMaskName.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GMaskName.FontBold = False
        Me.GMaskName.FontSize = 8
        Me.GMaskName.ForeColor = System.Drawing.Color.FromArgb(CType(CType(10, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.GMaskName.GEnabled = True
        Me.GMaskName.Location = New System.Drawing.Point(42, 2)
        Me.GMaskName.Mask = Nothing
        Me.GMaskName.MaxLength = 32
        Me.GMaskName.Name = "GMaskName"
        Me.GMaskName.PasswordChar = ""
        Me.GMaskName.PromptInclude = False
        Me.GMaskName.Size = New System.Drawing.Size(249, 20)
        Me.GMaskName.TabIndex = 19
        Me.GMaskName.UpperLower = True
        '
        'lblName
        '
        Me.lblName.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.lblName.AutoSize = True
        Me.lblName.BackColor = System.Drawing.SystemColors.Control
        Me.lblName.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblName.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblName.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblName.Location = New System.Drawing.Point(3, 6)
        Me.lblName.Name = "lblName"
        Me.lblName.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblName.Size = New System.Drawing.Size(28, 13)
        Me.lblName.TabIndex = 33
        Me.lblName.Text = "Nom"
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.GMaskSurname)
        Me.Panel2.Controls.Add(Me.lblSurname)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel2.Location = New System.Drawing.Point(303, 3)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(287, 24)
        Me.Panel2.TabIndex = 1
        '
        'GMaskSurname
        '
        Me.GMaskSurname.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GMaskSurname.BackColor = System.Drawing.SystemColors.Window
        Me.GMaskSurname.BorderStyle = 1
        Me.GMaskSurname.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GMaskSurname.FontBold = False
        Me.GMaskSurname.FontSize = 8
        Me.GMaskSurname.ForeColor = System.Drawing.Color.FromArgb(CType(CType(10, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.GMaskSurname.GEnabled = True
        Me.GMaskSurname.Location = New System.Drawing.Point(57, 2)
        Me.GMaskSurname.Mask = Nothing
        Me.GMaskSurname.MaxLength = 32
        Me.GMaskSurname.Name = "GMaskSurname"
        Me.GMaskSurname.PasswordChar = ""
        Me.GMaskSurname.PromptInclude = False
        Me.GMaskSurname.Size = New System.Drawing.Size(228, 20)
        Me.GMaskSurname.TabIndex = 18
        Me.GMaskSurname.UpperLower = True
        '
        'lblSurname
        '
        Me.lblSurname.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.lblSurname.AutoSize = True
        Me.lblSurname.BackColor = System.Drawing.SystemColors.Control
        Me.lblSurname.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblSurname.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSurname.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblSurname.Location = New System.Drawing.Point(2, 6)
        Me.lblSurname.Name = "lblSurname"
        Me.lblSurname.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblSurname.Size = New System.Drawing.Size(43, 13)
        Me.lblSurname.TabIndex = 34
        Me.lblSurname.Text = "Prenom"
        '
        'cmdOpenBadge
        '
        Me.cmdOpenBadge.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdOpenBadge.BackColor = System.Drawing.SystemColors.Control
        Me.cmdOpenBadge.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdOpenBadge.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdOpenBadge.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdOpenBadge.Location = New System.Drawing.Point(266, 496)
        Me.cmdOpenBadge.Name = "cmdOpenBadge"
        Me.cmdOpenBadge.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdOpenBadge.Size = New System.Drawing.Size(103, 27)
        Me.cmdOpenBadge.TabIndex = 6
        Me.cmdOpenBadge.Text = "cmdOpenBadge"
        Me.cmdOpenBadge.UseVisualStyleBackColor = True
        '
        'TDBGrid1
        '
        Me.TDBGrid1.AllowColMove = False
        Me.TDBGrid1.AllowFilter = False
        Me.TDBGrid1.AllowSort = False
        Me.TDBGrid1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TDBGrid1.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TDBGrid1.GroupByCaption = "Drag a column header here to group by that column"
        Me.TDBGrid1.Images.Add(CType(resources.GetObject("TDBGrid1.Images"), System.Drawing.Image))
        Me.TDBGrid1.Location = New System.Drawing.Point(7, 179)
        Me.TDBGrid1.MarqueeStyle = C1.Win.C1TrueDBGrid.MarqueeEnum.FloatingEditor
        Me.TDBGrid1.MultiSelect = C1.Win.C1TrueDBGrid.MultiSelectEnum.Simple
        Me.TDBGrid1.Name = "TDBGrid1"
        Me.TDBGrid1.PreviewInfo.Location = New System.Drawing.Point(0, 0)
        Me.TDBGrid1.PreviewInfo.Size = New System.Drawing.Size(0, 0)
        Me.TDBGrid1.PreviewInfo.ZoomFactor = 75
        Me.TDBGrid1.PrintInfo.PageSettings = CType(resources.GetObject("TDBGrid1.PrintInfo.PageSettings"), System.Drawing.Printing.PageSettings)
        Me.TDBGrid1.Size = New System.Drawing.Size(774, 311)
        Me.TDBGrid1.TabIndex = 4
        Me.TDBGrid1.PropBag = resources.GetString("TDBGrid1.PropBag")
        '
        'cmdOpen
        '
        Me.cmdOpen.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdOpen.BackColor = System.Drawing.SystemColors.Control
        Me.cmdOpen.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdOpen.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdOpen.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdOpen.Location = New System.Drawing.Point(164, 496)
        Me.cmdOpen.Name = "cmdOpen"
        Me.cmdOpen.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdOpen.Size = New System.Drawing.Size(96, 27)
        Me.cmdOpen.TabIndex = 5
        Me.cmdOpen.Text = "cmdOpen"
        Me.cmdOpen.UseVisualStyleBackColor = True
        '
        'cmdClose
        '
        Me.cmdClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdClose.BackColor = System.Drawing.SystemColors.Control
        Me.cmdClose.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdClose.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdClose.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdClose.Location = New System.Drawing.Point(684, 496)
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdClose.Size = New System.Drawing.Size(97, 27)
        Me.cmdClose.TabIndex = 10
        Me.cmdClose.Text = "cmdClose"
        Me.cmdClose.UseVisualStyleBackColor = True
        '
        'cmdNew
        '
        Me.cmdNew.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdNew.BackColor = System.Drawing.SystemColors.Control
        Me.cmdNew.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdNew.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdNew.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdNew.Location = New System.Drawing.Point(375, 496)
        Me.cmdNew.Name = "cmdNew"
        Me.cmdNew.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdNew.Size = New System.Drawing.Size(97, 27)
        Me.cmdNew.TabIndex = 7
        Me.cmdNew.Text = "cmdNew"
        Me.cmdNew.UseVisualStyleBackColor = True
        '
        'cmdDelete
        '
        Me.cmdDelete.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdDelete.BackColor = System.Drawing.SystemColors.Control
        Me.cmdDelete.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdDelete.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdDelete.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdDelete.Location = New System.Drawing.Point(478, 496)
        Me.cmdDelete.Name = "cmdDelete"
        Me.cmdDelete.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdDelete.Size = New System.Drawing.Size(97, 27)
        Me.cmdDelete.TabIndex = 8
        Me.cmdDelete.Text = "cmdDelete"
        Me.cmdDelete.UseVisualStyleBackColor = True
        '
        'cmdPrint
        '
        Me.cmdPrint.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdPrint.BackColor = System.Drawing.SystemColors.Control
        Me.cmdPrint.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdPrint.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdPrint.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdPrint.Location = New System.Drawing.Point(581, 496)
        Me.cmdPrint.Name = "cmdPrint"
        Me.cmdPrint.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdPrint.Size = New System.Drawing.Size(97, 27)
        Me.cmdPrint.TabIndex = 9
        Me.cmdPrint.Text = "cmdPrint"
        Me.cmdPrint.UseVisualStyleBackColor = True
        '
        'cmdOneClick
        '
        Me.cmdOneClick.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdOneClick.BackColor = System.Drawing.SystemColors.Control
        Me.cmdOneClick.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdOneClick.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdOneClick.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdOneClick.Location = New System.Drawing.Point(8, 496)
        Me.cmdOneClick.Name = "cmdOneClick"
        Me.cmdOneClick.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdOneClick.Size = New System.Drawing.Size(667, 27)
        Me.cmdOneClick.TabIndex = 11
        Me.cmdOneClick.Text = "cmdMailingTag"
        Me.cmdOneClick.UseVisualStyleBackColor = True
        Me.cmdOneClick.Visible = False
        '
        'framSelect
        '
        Me.framSelect.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.framSelect.BackColor = System.Drawing.SystemColors.Control
        Me.framSelect.Controls.Add(Me.cmdClean)
        Me.framSelect.Controls.Add(Me.cmdFind)
        Me.framSelect.Controls.Add(Me.GSelLimit)
        Me.framSelect.Controls.Add(Me.lblAdvanced)
        Me.framSelect.Controls.Add(Me.Panel11)
        Me.framSelect.Controls.Add(Me.fraSel)
        Me.framSelect.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.framSelect.ForeColor = System.Drawing.SystemColors.ControlText
        Me.framSelect.Location = New System.Drawing.Point(7, 0)
        Me.framSelect.Name = "framSelect"
        Me.framSelect.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.framSelect.Size = New System.Drawing.Size(774, 173)
        Me.framSelect.TabIndex = 0
        Me.framSelect.TabStop = False
        Me.framSelect.Text = "Selection"
        '
        'cmdClean
        '
        Me.cmdClean.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdClean.BackColor = System.Drawing.SystemColors.Control
        Me.cmdClean.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdClean.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdClean.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdClean.Location = New System.Drawing.Point(694, 145)
        Me.cmdClean.Name = "cmdClean"
        Me.cmdClean.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdClean.Size = New System.Drawing.Size(74, 22)
        Me.cmdClean.TabIndex = 3
        Me.cmdClean.Text = "Clean"
        Me.cmdClean.UseVisualStyleBackColor = True
        '
        'cmdFind
        '
        Me.cmdFind.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdFind.BackColor = System.Drawing.SystemColors.Control
        Me.cmdFind.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdFind.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdFind.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdFind.Location = New System.Drawing.Point(614, 145)
        Me.cmdFind.Name = "cmdFind"
        Me.cmdFind.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdFind.Size = New System.Drawing.Size(74, 22)
        Me.cmdFind.TabIndex = 2
        Me.cmdFind.Text = "Find"
        Me.cmdFind.UseVisualStyleBackColor = True
        '
        'GSelLimit
        '
        Me.GSelLimit.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GSelLimit.BackColor = System.Drawing.SystemColors.Window
        Me.GSelLimit.ButtonCaption = "..."
        Me.GSelLimit.ButtonEnabled = True
        Me.GSelLimit.ButtonFont = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GSelLimit.ButtonPicture = Nothing
        Me.GSelLimit.ButtonProportion = 10
        Me.GSelLimit.ButtonVisible = True
        Me.GSelLimit.Code = ""
        Me.GSelLimit.CodeField = Nothing
        Me.GSelLimit.CodeProportion = 17
        Me.GSelLimit.CodeUpperLower = False
        Me.GSelLimit.CodeVisible = True
        Me.GSelLimit.DSN = Nothing
        Me.GSelLimit.LabelField = Nothing
        Me.GSelLimit.Location = New System.Drawing.Point(105, 145)
        Me.GSelLimit.Mask = Nothing
        Me.GSelLimit.MaxLength = 5
        Me.GSelLimit.Name = "GSelLimit"
        Me.GSelLimit.Size = New System.Drawing.Size(388, 22)
        Me.GSelLimit.SQL = Nothing
        Me.GSelLimit.TabIndex = 1
        Me.GSelLimit.Tabul = False
        '
        'lblAdvanced
        '
        Me.lblAdvanced.AutoSize = True
        Me.lblAdvanced.BackColor = System.Drawing.SystemColors.Control
        Me.lblAdvanced.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblAdvanced.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblAdvanced.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblAdvanced.Location = New System.Drawing.Point(11, 150)
        Me.lblAdvanced.Name = "lblAdvanced"
        Me.lblAdvanced.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblAdvanced.Size = New System.Drawing.Size(95, 13)
        Me.lblAdvanced.TabIndex = 12
        Me.lblAdvanced.Text = "Critères avancés :"
        '
        'Panel11
        '
        Me.Panel11.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel11.Controls.Add(Me.TableLayoutPanel5)
        Me.Panel11.Controls.Add(Me.TableLayoutPanel6)
        Me.Panel11.Controls.Add(Me.TableLayoutPanel7)
        Me.Panel11.Controls.Add(Me.TableLayoutPanel8)
        Me.Panel11.Controls.Add(Me.GMaskCode)
        Me.Panel11.Controls.Add(Me.lblCode)
        Me.Panel11.Cursor = System.Windows.Forms.Cursors.Default
        Me.Panel11.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Panel11.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Panel11.Location = New System.Drawing.Point(5, 12)
        Me.Panel11.Name = "Panel11"
        Me.Panel11.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Panel11.Size = New System.Drawing.Size(764, 129)
        Me.Panel11.TabIndex = 13
        '
        'TableLayoutPanel5
        '
        Me.TableLayoutPanel5.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel5.ColumnCount = 3
        Me.TableLayoutPanel5.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 30.40629!))
        Me.TableLayoutPanel5.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 27.52294!))
        Me.TableLayoutPanel5.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 42.0!))
        Me.TableLayoutPanel5.Controls.Add(Me.Panel10, 2, 0)
        Me.TableLayoutPanel5.Controls.Add(Me.Panel9, 1, 0)
        Me.TableLayoutPanel5.Controls.Add(Me.Panel8, 0, 0)
        Me.TableLayoutPanel5.Location = New System.Drawing.Point(1, 96)
        Me.TableLayoutPanel5.Name = "TableLayoutPanel5"
        Me.TableLayoutPanel5.RowCount = 1
        Me.TableLayoutPanel5.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel5.Size = New System.Drawing.Size(763, 32)
        Me.TableLayoutPanel5.TabIndex = 37
        '
        'TableLayoutPanel6
        '
        Me.TableLayoutPanel6.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel6.ColumnCount = 2
        Me.TableLayoutPanel6.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 58.84666!))
        Me.TableLayoutPanel6.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 41.15334!))
        Me.TableLayoutPanel6.Controls.Add(Me.Panel7, 1, 0)
        Me.TableLayoutPanel6.Controls.Add(Me.Panel6, 0, 0)
        Me.TableLayoutPanel6.Location = New System.Drawing.Point(0, 64)
        Me.TableLayoutPanel6.Name = "TableLayoutPanel6"
        Me.TableLayoutPanel6.RowCount = 1
        Me.TableLayoutPanel6.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel6.Size = New System.Drawing.Size(763, 32)
        Me.TableLayoutPanel6.TabIndex = 37
        '
        'TableLayoutPanel7
        '
        Me.TableLayoutPanel7.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel7.ColumnCount = 3
        Me.TableLayoutPanel7.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.TableLayoutPanel7.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 36.69725!))
        Me.TableLayoutPanel7.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 38.40105!))
        Me.TableLayoutPanel7.Controls.Add(Me.Panel5, 2, 0)
        Me.TableLayoutPanel7.Controls.Add(Me.Panel4, 1, 0)
        Me.TableLayoutPanel7.Controls.Add(Me.Panel3, 0, 0)
        Me.TableLayoutPanel7.Location = New System.Drawing.Point(1, 32)
        Me.TableLayoutPanel7.Name = "TableLayoutPanel7"
        Me.TableLayoutPanel7.RowCount = 1
        Me.TableLayoutPanel7.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel7.Size = New System.Drawing.Size(763, 32)
        Me.TableLayoutPanel7.TabIndex = 37
        '
        'TableLayoutPanel8
        '
        Me.TableLayoutPanel8.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel8.ColumnCount = 2
        Me.TableLayoutPanel8.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.59022!))
        Me.TableLayoutPanel8.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 49.40978!))
        Me.TableLayoutPanel8.Controls.Add(Me.Panel2, 1, 0)
        Me.TableLayoutPanel8.Controls.Add(Me.Panel1, 0, 0)
        Me.TableLayoutPanel8.Location = New System.Drawing.Point(171, 2)
        Me.TableLayoutPanel8.Name = "TableLayoutPanel8"
        Me.TableLayoutPanel8.RowCount = 1
        Me.TableLayoutPanel8.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel8.Size = New System.Drawing.Size(593, 30)
        Me.TableLayoutPanel8.TabIndex = 37
        '
        'GMaskCode
        '
        Me.GMaskCode.BackColor = System.Drawing.SystemColors.Window
        Me.GMaskCode.BorderStyle = 1
        Me.GMaskCode.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GMaskCode.FontBold = False
        Me.GMaskCode.FontSize = 8
        Me.GMaskCode.ForeColor = System.Drawing.Color.FromArgb(CType(CType(10, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.GMaskCode.GEnabled = True
        Me.GMaskCode.Location = New System.Drawing.Point(100, 7)
        Me.GMaskCode.Mask = Nothing
        Me.GMaskCode.MaxLength = 9
        Me.GMaskCode.Name = "GMaskCode"
        Me.GMaskCode.PasswordChar = ""
        Me.GMaskCode.PromptInclude = False
        Me.GMaskCode.Size = New System.Drawing.Size(71, 20)
        Me.GMaskCode.TabIndex = 20
        Me.GMaskCode.UpperLower = True
        '
        'lblCode
        '
        Me.lblCode.AutoSize = True
        Me.lblCode.BackColor = System.Drawing.SystemColors.Control
        Me.lblCode.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCode.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCode.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblCode.Location = New System.Drawing.Point(6, 11)
        Me.lblCode.Name = "lblCode"
        Me.lblCode.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblCode.Size = New System.Drawing.Size(32, 13)
        Me.lblCode.TabIndex = 32
        Me.lblCode.Text = "Code"
        '
        'frmClientList
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 16)
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton = Me.cmdClose
        Me.ClientSize = New System.Drawing.Size(788, 542)
        Me.Controls.Add(Me.chkExternalRef)
        Me.Controls.Add(Me.cmdOpenBadge)
        Me.Controls.Add(Me.cmdOpen)
        Me.Controls.Add(Me.cmdClose)
        Me.Controls.Add(Me.cmdNew)
        Me.Controls.Add(Me.cmdDelete)
        Me.Controls.Add(Me.cmdPrint)
        Me.Controls.Add(Me.cmdOneClick)
        Me.Controls.Add(Me.framSelect)
        Me.Controls.Add(Me.TDBGrid1)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.Location = New System.Drawing.Point(3, 22)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(796, 569)
        Me.Name = "frmClientList"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "admin"
        Me.fraSel.ResumeLayout(False)
        Me.Panel8.ResumeLayout(False)
        Me.Panel8.PerformLayout()
        CType(Me.GMaskCRef, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel9.ResumeLayout(False)
        Me.Panel9.PerformLayout()
        CType(Me.GMaskFRef, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel10.ResumeLayout(False)
        Me.Panel10.PerformLayout()
        CType(Me.GMaskNum, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel6.ResumeLayout(False)
        Me.Panel6.PerformLayout()
        CType(Me.GComboCCCode, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel7.ResumeLayout(False)
        Me.Panel7.PerformLayout()
        CType(Me.GComboCType, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel3.ResumeLayout(False)
        Me.Panel3.PerformLayout()
        CType(Me.GMaskPostCode, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel4.ResumeLayout(False)
        Me.Panel4.PerformLayout()
        CType(Me.GMaskTown, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel5.ResumeLayout(False)
        Me.Panel5.PerformLayout()
        CType(Me.GComboListcountry, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        CType(Me.GMaskName, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        CType(Me.GMaskSurname, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TDBGrid1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.framSelect.ResumeLayout(False)
        Me.framSelect.PerformLayout()
        CType(Me.GSelLimit, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel11.ResumeLayout(False)
        Me.Panel11.PerformLayout()
        Me.TableLayoutPanel5.ResumeLayout(False)
        Me.TableLayoutPanel6.ResumeLayout(False)
        Me.TableLayoutPanel7.ResumeLayout(False)
        Me.TableLayoutPanel8.ResumeLayout(False)
        CType(Me.GMaskCode, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
End Class
