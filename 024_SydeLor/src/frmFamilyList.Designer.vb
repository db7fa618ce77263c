<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class frmFamilyList
#Region "Windows Form Designer generated code "
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(Disposing)
    End Sub

	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmFamilyList))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.cmdClean = New System.Windows.Forms.Button
        Me.cmdList = New System.Windows.Forms.Button
        Me.framSelect = New System.Windows.Forms.GroupBox
        Me.mskSurname = New GXMask.GMask
        Me.lblSurname = New System.Windows.Forms.Label
        Me.mskClientCode = New GXMask.GMask
        Me.mskClientName = New GXMask.GMask
        Me.mskFamilyCode = New GXMask.GMask
        Me.mskLabel = New GXMask.GMask
        Me.mskCRef = New GXMask.GMask
        Me.mskFRef = New GXMask.GMask
        Me.GcboType = New GXCombo.GCombo
        Me.lblFRef = New System.Windows.Forms.Label
        Me.lblCRef = New System.Windows.Forms.Label
        Me.lblName = New System.Windows.Forms.Label
        Me.lblClientCode = New System.Windows.Forms.Label
        Me.lblType = New System.Windows.Forms.Label
        Me.lblLabel = New System.Windows.Forms.Label
        Me.lblFamilyCode = New System.Windows.Forms.Label
        Me.cmdPrint = New System.Windows.Forms.Button
        Me.cmdDelete = New System.Windows.Forms.Button
        Me.cmdNew = New System.Windows.Forms.Button
        Me.cmdClose = New System.Windows.Forms.Button
        Me.cmdOpen = New System.Windows.Forms.Button
        Me.TDBGrid1 = New C1.Win.C1TrueDBGrid.C1TrueDBGrid
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.TableLayoutPanel2 = New System.Windows.Forms.TableLayoutPanel
        Me.Panel3 = New System.Windows.Forms.Panel
        Me.Panel4 = New System.Windows.Forms.Panel
        Me.TableLayoutPanel3 = New System.Windows.Forms.TableLayoutPanel
        Me.Panel5 = New System.Windows.Forms.Panel
        Me.Panel6 = New System.Windows.Forms.Panel
        Me.framSelect.SuspendLayout()
        CType(Me.mskSurname, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.mskClientCode, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.mskClientName, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.mskFamilyCode, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.mskLabel, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.mskCRef, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.mskFRef, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GcboType, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TDBGrid1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.TableLayoutPanel2.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.Panel4.SuspendLayout()
        Me.TableLayoutPanel3.SuspendLayout()
        Me.Panel5.SuspendLayout()
        Me.Panel6.SuspendLayout()
        Me.SuspendLayout()
        '
        'cmdClean
        '
        Me.cmdClean.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdClean.BackColor = System.Drawing.SystemColors.Control
        Me.cmdClean.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdClean.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdClean.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdClean.Location = New System.Drawing.Point(687, 93)
        Me.cmdClean.Name = "cmdClean"
        Me.cmdClean.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdClean.Size = New System.Drawing.Size(73, 24)
        Me.cmdClean.TabIndex = 16
        Me.cmdClean.Text = "Effacer"
        Me.cmdClean.UseVisualStyleBackColor = True
        '
        'cmdList
        '
        Me.cmdList.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdList.BackColor = System.Drawing.SystemColors.Control
        Me.cmdList.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdList.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdList.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdList.Location = New System.Drawing.Point(600, 93)
        Me.cmdList.Name = "cmdList"
        Me.cmdList.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdList.Size = New System.Drawing.Size(73, 24)
        Me.cmdList.TabIndex = 15
        Me.cmdList.Text = "Lister"
        Me.cmdList.UseVisualStyleBackColor = True
        '
        'framSelect
        '
        Me.framSelect.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.framSelect.BackColor = System.Drawing.SystemColors.Control
        Me.framSelect.Controls.Add(Me.TableLayoutPanel3)
        Me.framSelect.Controls.Add(Me.TableLayoutPanel2)
        Me.framSelect.Controls.Add(Me.TableLayoutPanel1)
        Me.framSelect.Controls.Add(Me.cmdClean)
        Me.framSelect.Controls.Add(Me.cmdList)
        Me.framSelect.Controls.Add(Me.mskClientCode)
        Me.framSelect.Controls.Add(Me.mskFamilyCode)
        Me.framSelect.Controls.Add(Me.lblClientCode)
        Me.framSelect.Controls.Add(Me.lblFamilyCode)
        Me.framSelect.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.framSelect.Location = New System.Drawing.Point(11, 0)
        Me.framSelect.Name = "framSelect"
        Me.framSelect.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.framSelect.Size = New System.Drawing.Size(767, 128)
        Me.framSelect.TabIndex = 0
        Me.framSelect.TabStop = False
        Me.framSelect.Text = "framSelect"
        Me.framSelect.UseCompatibleTextRendering = True
        '
        'mskSurname
        '
        Me.mskSurname.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.mskSurname.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.mskSurname.BorderStyle = CType(1, Short)
        Me.mskSurname.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.mskSurname.FontBold = False
        Me.mskSurname.FontSize = CType(8, Short)
        Me.mskSurname.GEnabled = True
        Me.mskSurname.Location = New System.Drawing.Point(60, 2)
        Me.mskSurname.Mask = Nothing
        Me.mskSurname.MaxLength = CType(32, Short)
        Me.mskSurname.Name = "mskSurname"
        Me.mskSurname.PasswordChar = ""
        Me.mskSurname.PromptInclude = False
        Me.mskSurname.Size = New System.Drawing.Size(209, 20)
        Me.mskSurname.TabIndex = 16
        Me.mskSurname.UpperLower = True
        '
        'lblSurname
        '
        Me.lblSurname.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.lblSurname.AutoSize = True
        Me.lblSurname.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSurname.Location = New System.Drawing.Point(10, 6)
        Me.lblSurname.Name = "lblSurname"
        Me.lblSurname.Size = New System.Drawing.Size(50, 13)
        Me.lblSurname.TabIndex = 15
        Me.lblSurname.Text = "Prénom :"
        '
        'mskClientCode
        '
        Me.mskClientCode.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.mskClientCode.BorderStyle = CType(1, Short)
        Me.mskClientCode.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.mskClientCode.FontBold = False
        Me.mskClientCode.FontSize = CType(8, Short)
        Me.mskClientCode.GEnabled = True
        Me.mskClientCode.Location = New System.Drawing.Point(82, 57)
        Me.mskClientCode.Mask = Nothing
        Me.mskClientCode.MaxLength = CType(9, Short)
        Me.mskClientCode.Name = "mskClientCode"
        Me.mskClientCode.PasswordChar = ""
        Me.mskClientCode.PromptInclude = False
        Me.mskClientCode.Size = New System.Drawing.Size(77, 20)
        Me.mskClientCode.TabIndex = 8
        Me.mskClientCode.UpperLower = True
        '
        'mskClientName
        '
        Me.mskClientName.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.mskClientName.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.mskClientName.BorderStyle = CType(1, Short)
        Me.mskClientName.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.mskClientName.FontBold = False
        Me.mskClientName.FontSize = CType(8, Short)
        Me.mskClientName.GEnabled = True
        Me.mskClientName.Location = New System.Drawing.Point(42, 2)
        Me.mskClientName.Mask = Nothing
        Me.mskClientName.MaxLength = CType(32, Short)
        Me.mskClientName.Name = "mskClientName"
        Me.mskClientName.PasswordChar = ""
        Me.mskClientName.PromptInclude = False
        Me.mskClientName.Size = New System.Drawing.Size(272, 20)
        Me.mskClientName.TabIndex = 10
        Me.mskClientName.UpperLower = True
        '
        'mskFamilyCode
        '
        Me.mskFamilyCode.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.mskFamilyCode.BorderStyle = CType(1, Short)
        Me.mskFamilyCode.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.mskFamilyCode.FontBold = False
        Me.mskFamilyCode.FontSize = CType(8, Short)
        Me.mskFamilyCode.GEnabled = True
        Me.mskFamilyCode.Location = New System.Drawing.Point(82, 19)
        Me.mskFamilyCode.Mask = Nothing
        Me.mskFamilyCode.MaxLength = CType(9, Short)
        Me.mskFamilyCode.Name = "mskFamilyCode"
        Me.mskFamilyCode.PasswordChar = ""
        Me.mskFamilyCode.PromptInclude = False
        Me.mskFamilyCode.Size = New System.Drawing.Size(77, 20)
        Me.mskFamilyCode.TabIndex = 2
        Me.mskFamilyCode.UpperLower = True
        '
        'mskLabel
        '
        Me.mskLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.mskLabel.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.mskLabel.BorderStyle = CType(1, Short)
        Me.mskLabel.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.mskLabel.FontBold = False
        Me.mskLabel.FontSize = CType(8, Short)
        Me.mskLabel.GEnabled = True
        Me.mskLabel.Location = New System.Drawing.Point(42, 4)
        Me.mskLabel.Mask = Nothing
        Me.mskLabel.MaxLength = CType(32, Short)
        Me.mskLabel.Name = "mskLabel"
        Me.mskLabel.PasswordChar = ""
        Me.mskLabel.PromptInclude = False
        Me.mskLabel.Size = New System.Drawing.Size(295, 20)
        Me.mskLabel.TabIndex = 4
        Me.mskLabel.UpperLower = True
        '
        'mskCRef
        '
        Me.mskCRef.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.mskCRef.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.mskCRef.BorderStyle = CType(1, Short)
        Me.mskCRef.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.mskCRef.FontBold = False
        Me.mskCRef.FontSize = CType(8, Short)
        Me.mskCRef.GEnabled = True
        Me.mskCRef.Location = New System.Drawing.Point(76, 3)
        Me.mskCRef.Mask = Nothing
        Me.mskCRef.MaxLength = CType(15, Short)
        Me.mskCRef.Name = "mskCRef"
        Me.mskCRef.PasswordChar = ""
        Me.mskCRef.PromptInclude = False
        Me.mskCRef.Size = New System.Drawing.Size(206, 20)
        Me.mskCRef.TabIndex = 14
        Me.mskCRef.UpperLower = True
        '
        'mskFRef
        '
        Me.mskFRef.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.mskFRef.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.mskFRef.BorderStyle = CType(1, Short)
        Me.mskFRef.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.mskFRef.FontBold = False
        Me.mskFRef.FontSize = CType(8, Short)
        Me.mskFRef.GEnabled = True
        Me.mskFRef.Location = New System.Drawing.Point(75, 3)
        Me.mskFRef.Mask = Nothing
        Me.mskFRef.MaxLength = CType(15, Short)
        Me.mskFRef.Name = "mskFRef"
        Me.mskFRef.PasswordChar = ""
        Me.mskFRef.PromptInclude = False
        Me.mskFRef.Size = New System.Drawing.Size(207, 20)
        Me.mskFRef.TabIndex = 12
        Me.mskFRef.UpperLower = True
        '
        'GcboType
        '
        Me.GcboType.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GcboType.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.GcboType.BoundColumn = Nothing
        Me.GcboType.BoundText = ""
        Me.GcboType.DSN = Nothing
        Me.GcboType.FontSize = CType(8, Short)
        Me.GcboType.GEnabled = True
        Me.GcboType.ListField = Nothing
        Me.GcboType.Location = New System.Drawing.Point(41, 4)
        Me.GcboType.Mask = Nothing
        Me.GcboType.MaxLength = CType(0, Short)
        Me.GcboType.Name = "GcboType"
        Me.GcboType.SelectedIndex = -1
        Me.GcboType.Size = New System.Drawing.Size(207, 21)
        Me.GcboType.SQL = Nothing
        Me.GcboType.TabIndex = 6
        Me.GcboType.Tabul = True
        Me.GcboType.TextProportion = 0.25
        Me.GcboType.UpperLower = False
        Me.GcboType.VisibleText = False
        '
        'lblFRef
        '
        Me.lblFRef.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.lblFRef.AutoSize = True
        Me.lblFRef.BackColor = System.Drawing.SystemColors.Control
        Me.lblFRef.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblFRef.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFRef.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblFRef.Location = New System.Drawing.Point(4, 7)
        Me.lblFRef.Name = "lblFRef"
        Me.lblFRef.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblFRef.Size = New System.Drawing.Size(68, 13)
        Me.lblFRef.TabIndex = 11
        Me.lblFRef.Text = "Réf. famille :"
        '
        'lblCRef
        '
        Me.lblCRef.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.lblCRef.AutoSize = True
        Me.lblCRef.BackColor = System.Drawing.SystemColors.Control
        Me.lblCRef.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCRef.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCRef.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblCRef.Location = New System.Drawing.Point(4, 7)
        Me.lblCRef.Name = "lblCRef"
        Me.lblCRef.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblCRef.Size = New System.Drawing.Size(63, 13)
        Me.lblCRef.TabIndex = 13
        Me.lblCRef.Text = "Réf. client :"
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
        Me.lblName.Size = New System.Drawing.Size(35, 13)
        Me.lblName.TabIndex = 9
        Me.lblName.Text = "Nom :"
        '
        'lblClientCode
        '
        Me.lblClientCode.AutoSize = True
        Me.lblClientCode.BackColor = System.Drawing.SystemColors.Control
        Me.lblClientCode.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblClientCode.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblClientCode.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblClientCode.Location = New System.Drawing.Point(11, 61)
        Me.lblClientCode.Name = "lblClientCode"
        Me.lblClientCode.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblClientCode.Size = New System.Drawing.Size(45, 13)
        Me.lblClientCode.TabIndex = 7
        Me.lblClientCode.Text = "Client :"
        '
        'lblType
        '
        Me.lblType.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.lblType.AutoSize = True
        Me.lblType.BackColor = System.Drawing.SystemColors.Control
        Me.lblType.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblType.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblType.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblType.Location = New System.Drawing.Point(4, 8)
        Me.lblType.Name = "lblType"
        Me.lblType.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblType.Size = New System.Drawing.Size(38, 13)
        Me.lblType.TabIndex = 5
        Me.lblType.Text = "Type :"
        '
        'lblLabel
        '
        Me.lblLabel.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.lblLabel.AutoSize = True
        Me.lblLabel.BackColor = System.Drawing.SystemColors.Control
        Me.lblLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblLabel.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblLabel.Location = New System.Drawing.Point(2, 8)
        Me.lblLabel.Name = "lblLabel"
        Me.lblLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblLabel.Size = New System.Drawing.Size(43, 13)
        Me.lblLabel.TabIndex = 3
        Me.lblLabel.Text = "Libellé :"
        '
        'lblFamilyCode
        '
        Me.lblFamilyCode.AutoSize = True
        Me.lblFamilyCode.BackColor = System.Drawing.SystemColors.Control
        Me.lblFamilyCode.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblFamilyCode.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFamilyCode.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblFamilyCode.Location = New System.Drawing.Point(11, 22)
        Me.lblFamilyCode.Name = "lblFamilyCode"
        Me.lblFamilyCode.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblFamilyCode.Size = New System.Drawing.Size(53, 13)
        Me.lblFamilyCode.TabIndex = 1
        Me.lblFamilyCode.Text = "Famille :"
        '
        'cmdPrint
        '
        Me.cmdPrint.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdPrint.BackColor = System.Drawing.SystemColors.Control
        Me.cmdPrint.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdPrint.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdPrint.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdPrint.Location = New System.Drawing.Point(560, 497)
        Me.cmdPrint.Name = "cmdPrint"
        Me.cmdPrint.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdPrint.Size = New System.Drawing.Size(106, 26)
        Me.cmdPrint.TabIndex = 21
        Me.cmdPrint.Text = "cmdPrint"
        Me.cmdPrint.UseVisualStyleBackColor = True
        '
        'cmdDelete
        '
        Me.cmdDelete.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdDelete.BackColor = System.Drawing.SystemColors.Control
        Me.cmdDelete.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdDelete.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdDelete.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdDelete.Location = New System.Drawing.Point(448, 497)
        Me.cmdDelete.Name = "cmdDelete"
        Me.cmdDelete.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdDelete.Size = New System.Drawing.Size(106, 26)
        Me.cmdDelete.TabIndex = 20
        Me.cmdDelete.Text = "cmdDelete"
        Me.cmdDelete.UseVisualStyleBackColor = True
        '
        'cmdNew
        '
        Me.cmdNew.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdNew.BackColor = System.Drawing.SystemColors.Control
        Me.cmdNew.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdNew.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdNew.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdNew.Location = New System.Drawing.Point(336, 497)
        Me.cmdNew.Name = "cmdNew"
        Me.cmdNew.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdNew.Size = New System.Drawing.Size(106, 26)
        Me.cmdNew.TabIndex = 19
        Me.cmdNew.Text = "cmdNew"
        Me.cmdNew.UseVisualStyleBackColor = True
        '
        'cmdClose
        '
        Me.cmdClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdClose.BackColor = System.Drawing.SystemColors.Control
        Me.cmdClose.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdClose.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdClose.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdClose.Location = New System.Drawing.Point(672, 497)
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdClose.Size = New System.Drawing.Size(106, 26)
        Me.cmdClose.TabIndex = 22
        Me.cmdClose.Text = "cmdClose"
        Me.cmdClose.UseVisualStyleBackColor = True
        '
        'cmdOpen
        '
        Me.cmdOpen.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdOpen.BackColor = System.Drawing.SystemColors.Control
        Me.cmdOpen.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdOpen.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdOpen.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdOpen.Location = New System.Drawing.Point(224, 497)
        Me.cmdOpen.Name = "cmdOpen"
        Me.cmdOpen.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdOpen.Size = New System.Drawing.Size(106, 26)
        Me.cmdOpen.TabIndex = 18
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
        Me.TDBGrid1.ExtendRightColumn = True
        Me.TDBGrid1.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TDBGrid1.GroupByCaption = "Drag a column header here to group by that column"
        Me.TDBGrid1.Images.Add(CType(resources.GetObject("TDBGrid1.Images"), System.Drawing.Image))
        Me.TDBGrid1.Location = New System.Drawing.Point(11, 134)
        Me.TDBGrid1.MarqueeStyle = C1.Win.C1TrueDBGrid.MarqueeEnum.FloatingEditor
        Me.TDBGrid1.MultiSelect = C1.Win.C1TrueDBGrid.MultiSelectEnum.Simple
        Me.TDBGrid1.Name = "TDBGrid1"
        Me.TDBGrid1.PreviewInfo.Location = New System.Drawing.Point(0, 0)
        Me.TDBGrid1.PreviewInfo.Size = New System.Drawing.Size(0, 0)
        Me.TDBGrid1.PreviewInfo.ZoomFactor = 75
        Me.TDBGrid1.PrintInfo.PageSettings = CType(resources.GetObject("TDBGrid1.PrintInfo.PageSettings"), System.Drawing.Printing.PageSettings)
        Me.TDBGrid1.Size = New System.Drawing.Size(767, 355)
        Me.TDBGrid1.TabIndex = 17
        Me.TDBGrid1.PropBag = resources.GetString("TDBGrid1.PropBag")
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 57.69881!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 42.30119!))
        Me.TableLayoutPanel1.Controls.Add(Me.Panel1, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.Panel2, 1, 0)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(164, 11)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(599, 35)
        Me.TableLayoutPanel1.TabIndex = 23
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.mskLabel)
        Me.Panel1.Controls.Add(Me.lblLabel)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(3, 3)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(339, 29)
        Me.Panel1.TabIndex = 0
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.GcboType)
        Me.Panel2.Controls.Add(Me.lblType)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel2.Location = New System.Drawing.Point(348, 3)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(248, 29)
        Me.Panel2.TabIndex = 1
        '
        'TableLayoutPanel2
        '
        Me.TableLayoutPanel2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel2.ColumnCount = 2
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 54.13153!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 45.86847!))
        Me.TableLayoutPanel2.Controls.Add(Me.Panel3, 0, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.Panel4, 1, 0)
        Me.TableLayoutPanel2.Location = New System.Drawing.Point(164, 52)
        Me.TableLayoutPanel2.Name = "TableLayoutPanel2"
        Me.TableLayoutPanel2.RowCount = 1
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel2.Size = New System.Drawing.Size(601, 31)
        Me.TableLayoutPanel2.TabIndex = 23
        '
        'Panel3
        '
        Me.Panel3.Controls.Add(Me.mskClientName)
        Me.Panel3.Controls.Add(Me.lblName)
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel3.Location = New System.Drawing.Point(3, 3)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(319, 25)
        Me.Panel3.TabIndex = 0
        '
        'Panel4
        '
        Me.Panel4.Controls.Add(Me.mskSurname)
        Me.Panel4.Controls.Add(Me.lblSurname)
        Me.Panel4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel4.Location = New System.Drawing.Point(328, 3)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(270, 25)
        Me.Panel4.TabIndex = 1
        '
        'TableLayoutPanel3
        '
        Me.TableLayoutPanel3.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel3.ColumnCount = 2
        Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel3.Controls.Add(Me.Panel5, 0, 0)
        Me.TableLayoutPanel3.Controls.Add(Me.Panel6, 1, 0)
        Me.TableLayoutPanel3.Location = New System.Drawing.Point(4, 89)
        Me.TableLayoutPanel3.Name = "TableLayoutPanel3"
        Me.TableLayoutPanel3.RowCount = 1
        Me.TableLayoutPanel3.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel3.Size = New System.Drawing.Size(582, 33)
        Me.TableLayoutPanel3.TabIndex = 23
        '
        'Panel5
        '
        Me.Panel5.Controls.Add(Me.mskFRef)
        Me.Panel5.Controls.Add(Me.lblFRef)
        Me.Panel5.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel5.Location = New System.Drawing.Point(3, 3)
        Me.Panel5.Name = "Panel5"
        Me.Panel5.Size = New System.Drawing.Size(285, 27)
        Me.Panel5.TabIndex = 0
        '
        'Panel6
        '
        Me.Panel6.Controls.Add(Me.mskCRef)
        Me.Panel6.Controls.Add(Me.lblCRef)
        Me.Panel6.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel6.Location = New System.Drawing.Point(294, 3)
        Me.Panel6.Name = "Panel6"
        Me.Panel6.Size = New System.Drawing.Size(285, 27)
        Me.Panel6.TabIndex = 1
        '
        'frmFamilyList
        '
        Me.AcceptButton = Me.cmdOpen
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 16)
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton = Me.cmdClose
        Me.ClientSize = New System.Drawing.Size(788, 535)
        Me.Controls.Add(Me.framSelect)
        Me.Controls.Add(Me.cmdPrint)
        Me.Controls.Add(Me.cmdDelete)
        Me.Controls.Add(Me.cmdNew)
        Me.Controls.Add(Me.cmdClose)
        Me.Controls.Add(Me.cmdOpen)
        Me.Controls.Add(Me.TDBGrid1)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(3, 22)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(788, 569)
        Me.Name = "frmFamilyList"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Famille - Liste"
        Me.framSelect.ResumeLayout(False)
        Me.framSelect.PerformLayout()
        CType(Me.mskSurname, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.mskClientCode, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.mskClientName, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.mskFamilyCode, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.mskLabel, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.mskCRef, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.mskFRef, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GcboType, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TDBGrid1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.TableLayoutPanel2.ResumeLayout(False)
        Me.Panel3.ResumeLayout(False)
        Me.Panel3.PerformLayout()
        Me.Panel4.ResumeLayout(False)
        Me.Panel4.PerformLayout()
        Me.TableLayoutPanel3.ResumeLayout(False)
        Me.Panel5.ResumeLayout(False)
        Me.Panel5.PerformLayout()
        Me.Panel6.ResumeLayout(False)
        Me.Panel6.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Dim components As System.ComponentModel.IContainer
    Public ToolTip1 As System.Windows.Forms.ToolTip
	Public WithEvents cmdClean As System.Windows.Forms.Button
	Public WithEvents cmdList As System.Windows.Forms.Button
    Public WithEvents mskClientCode As GXMask.GMask
    Public WithEvents mskClientName As GXMask.GMask
    Public WithEvents mskFamilyCode As GXMask.GMask
    Public WithEvents mskLabel As GXMask.GMask
    Public WithEvents mskCRef As GXMask.GMask
    Public WithEvents mskFRef As GXMask.GMask
    Public WithEvents GcboType As GXCombo.GCombo
    Public WithEvents lblFRef As System.Windows.Forms.Label
	Public WithEvents lblCRef As System.Windows.Forms.Label
	Public WithEvents lblName As System.Windows.Forms.Label
	Public WithEvents lblClientCode As System.Windows.Forms.Label
	Public WithEvents lblType As System.Windows.Forms.Label
	Public WithEvents lblLabel As System.Windows.Forms.Label
	Public WithEvents lblFamilyCode As System.Windows.Forms.Label
	Public WithEvents framSelect As System.Windows.Forms.GroupBox
	Public WithEvents cmdPrint As System.Windows.Forms.Button
	Public WithEvents cmdDelete As System.Windows.Forms.Button
	Public WithEvents cmdNew As System.Windows.Forms.Button
	Public WithEvents cmdClose As System.Windows.Forms.Button
	Public WithEvents cmdOpen As System.Windows.Forms.Button
    Public WithEvents mskSurname As GXMask.GMask
    Friend WithEvents lblSurname As System.Windows.Forms.Label
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents TableLayoutPanel2 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents TableLayoutPanel3 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Panel5 As System.Windows.Forms.Panel
    Friend WithEvents Panel6 As System.Windows.Forms.Panel
    Public WithEvents TDBGrid1 As C1.Win.C1TrueDBGrid.C1TrueDBGrid
#End Region
End Class
