Partial Class frmPaymentOrderList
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
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmPaymentOrderList))
        Me.fraSelect = New System.Windows.Forms.GroupBox
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.mskPayCode = New GXMask.GMask
        Me.lblPayCode = New System.Windows.Forms.Label
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.GcboCurrency = New GXComboBox.GComboBox
        Me.lblCurrency = New System.Windows.Forms.Label
        Me.cmdList = New System.Windows.Forms.Button
        Me.cmdClean = New System.Windows.Forms.Button
        Me.fraSel = New System.Windows.Forms.Panel
        Me.TableLayoutPanel4 = New System.Windows.Forms.TableLayoutPanel
        Me.Panel6 = New System.Windows.Forms.Panel
        Me.mskAmount = New GXNumeric.GNumeric
        Me.lblAmount = New System.Windows.Forms.Label
        Me.Panel5 = New System.Windows.Forms.Panel
        Me.mskClientName = New GXMask.GMask
        Me.lblName = New System.Windows.Forms.Label
        Me.TableLayoutPanel3 = New System.Windows.Forms.TableLayoutPanel
        Me.Panel3 = New System.Windows.Forms.Panel
        Me.GcboPayType = New GXComboBox.GComboBox
        Me.lblPaymentType = New System.Windows.Forms.Label
        Me.Panel4 = New System.Windows.Forms.Panel
        Me.mskRef = New GXMask.GMask
        Me.lblRef = New System.Windows.Forms.Label
        Me.mskPayDate = New GXMask.GMask
        Me.GEcboPayCrit = New GXECombo.GECombo
        Me.mskClientCode = New GXMask.GMask
        Me.lblPayment = New System.Windows.Forms.Label
        Me.lblClient = New System.Windows.Forms.Label
        Me.GSelLimit = New GXSelector.GSelector
        Me.lblAdvanced = New System.Windows.Forms.Label
        Me.cmdOrder = New System.Windows.Forms.Button
        Me.cmdBalance = New System.Windows.Forms.Button
        Me.optCurrent = New System.Windows.Forms.RadioButton
        Me.optCancel = New System.Windows.Forms.RadioButton
        Me.optEncash = New System.Windows.Forms.RadioButton
        Me.optArchive = New System.Windows.Forms.RadioButton
        Me.cmdOpen = New System.Windows.Forms.Button
        Me.cmdClose = New System.Windows.Forms.Button
        Me.cmdNew = New System.Windows.Forms.Button
        Me.cmdDelete = New System.Windows.Forms.Button
        Me.cmdPrint = New System.Windows.Forms.Button
        Me.cmdEncash = New System.Windows.Forms.Button
        Me.TDBGrid1 = New C1.Win.C1TrueDBGrid.C1TrueDBGrid
        Me.lblTurnover = New System.Windows.Forms.Label
        Me.lblTurnoverValue = New System.Windows.Forms.Label
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.TableLayoutPanel2 = New System.Windows.Forms.TableLayoutPanel
        Me.fraSelect.SuspendLayout()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.Panel1.SuspendLayout()
        CType(Me.mskPayCode, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel2.SuspendLayout()
        CType(Me.GcboCurrency, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.fraSel.SuspendLayout()
        Me.TableLayoutPanel4.SuspendLayout()
        Me.Panel6.SuspendLayout()
        CType(Me.mskAmount, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel5.SuspendLayout()
        CType(Me.mskClientName, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TableLayoutPanel3.SuspendLayout()
        Me.Panel3.SuspendLayout()
        CType(Me.GcboPayType, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel4.SuspendLayout()
        CType(Me.mskRef, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.mskPayDate, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GEcboPayCrit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.mskClientCode, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GSelLimit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TDBGrid1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TableLayoutPanel2.SuspendLayout()
        Me.SuspendLayout()
        '
        'fraSelect
        '
        Me.fraSelect.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.fraSelect.BackColor = System.Drawing.SystemColors.Control
        Me.fraSelect.Controls.Add(Me.TableLayoutPanel1)
        Me.fraSelect.Controls.Add(Me.cmdList)
        Me.fraSelect.Controls.Add(Me.cmdClean)
        Me.fraSelect.Controls.Add(Me.fraSel)
        Me.fraSelect.Controls.Add(Me.GSelLimit)
        Me.fraSelect.Controls.Add(Me.lblAdvanced)
        Me.fraSelect.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraSelect.Location = New System.Drawing.Point(5, 0)
        Me.fraSelect.Name = "fraSelect"
        Me.fraSelect.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraSelect.Size = New System.Drawing.Size(777, 140)
        Me.fraSelect.TabIndex = 0
        Me.fraSelect.TabStop = False
        Me.fraSelect.Text = "Critères de sélection"
        Me.fraSelect.UseCompatibleTextRendering = True
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 55.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 45.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.Panel1, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.Panel2, 1, 0)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(266, 12)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(505, 33)
        Me.TableLayoutPanel1.TabIndex = 38
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.mskPayCode)
        Me.Panel1.Controls.Add(Me.lblPayCode)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(3, 3)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(271, 27)
        Me.Panel1.TabIndex = 0
        '
        'mskPayCode
        '
        Me.mskPayCode.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.mskPayCode.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.mskPayCode.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.mskPayCode.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.mskPayCode.FontBold = False
        Me.mskPayCode.FontSize = 10
        Me.mskPayCode.GEnabled = True
        Me.mskPayCode.Location = New System.Drawing.Point(35, 2)
        Me.mskPayCode.Mask = Nothing
        Me.mskPayCode.MaxLength = 32
        Me.mskPayCode.Name = "mskPayCode"
        Me.mskPayCode.PasswordChar = ""
        Me.mskPayCode.PromptInclude = False
        Me.mskPayCode.Size = New System.Drawing.Size(233, 23)
        Me.mskPayCode.TabIndex = 6
        Me.mskPayCode.UpperLower = True
        '
        'lblPayCode
        '
        Me.lblPayCode.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.lblPayCode.AutoSize = True
        Me.lblPayCode.BackColor = System.Drawing.SystemColors.Control
        Me.lblPayCode.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblPayCode.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPayCode.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblPayCode.Location = New System.Drawing.Point(3, 7)
        Me.lblPayCode.Name = "lblPayCode"
        Me.lblPayCode.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblPayCode.Size = New System.Drawing.Size(26, 13)
        Me.lblPayCode.TabIndex = 5
        Me.lblPayCode.Text = "N° :"
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.GcboCurrency)
        Me.Panel2.Controls.Add(Me.lblCurrency)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel2.Location = New System.Drawing.Point(280, 3)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(222, 27)
        Me.Panel2.TabIndex = 1
        '
        'GcboCurrency
        '
        Me.GcboCurrency.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GcboCurrency.BackColor = System.Drawing.SystemColors.Window
        Me.GcboCurrency.FontSize = 10
        Me.GcboCurrency.GEnabled = True
        Me.GcboCurrency.Location = New System.Drawing.Point(60, 1)
        Me.GcboCurrency.Mask = Nothing
        Me.GcboCurrency.MaxLength = 0
        Me.GcboCurrency.Name = "GcboCurrency"
        Me.GcboCurrency.SelectedIndex = -1
        Me.GcboCurrency.SelectedItem = Nothing
        Me.GcboCurrency.Size = New System.Drawing.Size(157, 25)
        Me.GcboCurrency.TabIndex = 8
        Me.GcboCurrency.Tabul = True
        Me.GcboCurrency.TextProportion = 0.16
        Me.GcboCurrency.UpperLower = False
        Me.GcboCurrency.VisibleText = False
        '
        'lblCurrency
        '
        Me.lblCurrency.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.lblCurrency.AutoSize = True
        Me.lblCurrency.BackColor = System.Drawing.SystemColors.Control
        Me.lblCurrency.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCurrency.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCurrency.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblCurrency.Location = New System.Drawing.Point(4, 7)
        Me.lblCurrency.Name = "lblCurrency"
        Me.lblCurrency.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblCurrency.Size = New System.Drawing.Size(46, 13)
        Me.lblCurrency.TabIndex = 7
        Me.lblCurrency.Text = "Devise :"
        '
        'cmdList
        '
        Me.cmdList.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdList.BackColor = System.Drawing.SystemColors.Control
        Me.cmdList.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdList.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdList.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdList.Location = New System.Drawing.Point(614, 113)
        Me.cmdList.Name = "cmdList"
        Me.cmdList.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdList.Size = New System.Drawing.Size(73, 22)
        Me.cmdList.TabIndex = 21
        Me.cmdList.Text = "Lister"
        Me.cmdList.UseVisualStyleBackColor = True
        '
        'cmdClean
        '
        Me.cmdClean.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdClean.BackColor = System.Drawing.SystemColors.Control
        Me.cmdClean.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdClean.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdClean.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdClean.Location = New System.Drawing.Point(692, 113)
        Me.cmdClean.Name = "cmdClean"
        Me.cmdClean.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdClean.Size = New System.Drawing.Size(73, 22)
        Me.cmdClean.TabIndex = 22
        Me.cmdClean.Text = "Effacer"
        Me.cmdClean.UseVisualStyleBackColor = True
        '
        'fraSel
        '
        Me.fraSel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.fraSel.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.fraSel.Controls.Add(Me.TableLayoutPanel4)
        Me.fraSel.Controls.Add(Me.TableLayoutPanel3)
        Me.fraSel.Controls.Add(Me.mskPayDate)
        Me.fraSel.Controls.Add(Me.GEcboPayCrit)
        Me.fraSel.Controls.Add(Me.mskClientCode)
        Me.fraSel.Controls.Add(Me.lblPayment)
        Me.fraSel.Controls.Add(Me.lblClient)
        Me.fraSel.Cursor = System.Windows.Forms.Cursors.Default
        Me.fraSel.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraSel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraSel.Location = New System.Drawing.Point(4, 12)
        Me.fraSel.Name = "fraSel"
        Me.fraSel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraSel.Size = New System.Drawing.Size(769, 97)
        Me.fraSel.TabIndex = 1
        '
        'TableLayoutPanel4
        '
        Me.TableLayoutPanel4.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel4.ColumnCount = 2
        Me.TableLayoutPanel4.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 57.92253!))
        Me.TableLayoutPanel4.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 42.07747!))
        Me.TableLayoutPanel4.Controls.Add(Me.Panel6, 1, 0)
        Me.TableLayoutPanel4.Controls.Add(Me.Panel5, 0, 0)
        Me.TableLayoutPanel4.Location = New System.Drawing.Point(189, 62)
        Me.TableLayoutPanel4.Name = "TableLayoutPanel4"
        Me.TableLayoutPanel4.RowCount = 1
        Me.TableLayoutPanel4.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel4.Size = New System.Drawing.Size(576, 33)
        Me.TableLayoutPanel4.TabIndex = 39
        '
        'Panel6
        '
        Me.Panel6.Controls.Add(Me.mskAmount)
        Me.Panel6.Controls.Add(Me.lblAmount)
        Me.Panel6.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel6.Location = New System.Drawing.Point(336, 3)
        Me.Panel6.Name = "Panel6"
        Me.Panel6.Size = New System.Drawing.Size(237, 27)
        Me.Panel6.TabIndex = 40
        '
        'mskAmount
        '
        Me.mskAmount.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.mskAmount.BackColor = System.Drawing.SystemColors.Window
        Me.mskAmount.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.mskAmount.FontSize = 10
        Me.mskAmount.ForeColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.mskAmount.GAllowEmpty = False
        Me.mskAmount.GEnabled = True
        Me.mskAmount.Location = New System.Drawing.Point(63, 2)
        Me.mskAmount.Name = "mskAmount"
        Me.mskAmount.Negative = True
        Me.mskAmount.Size = New System.Drawing.Size(171, 23)
        Me.mskAmount.TabIndex = 18
        Me.mskAmount.ViewFormat = ""
        '
        'lblAmount
        '
        Me.lblAmount.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.lblAmount.AutoSize = True
        Me.lblAmount.BackColor = System.Drawing.SystemColors.Control
        Me.lblAmount.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblAmount.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblAmount.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblAmount.Location = New System.Drawing.Point(7, 7)
        Me.lblAmount.Name = "lblAmount"
        Me.lblAmount.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblAmount.Size = New System.Drawing.Size(54, 13)
        Me.lblAmount.TabIndex = 17
        Me.lblAmount.Text = "Montant :"
        '
        'Panel5
        '
        Me.Panel5.Controls.Add(Me.mskClientName)
        Me.Panel5.Controls.Add(Me.lblName)
        Me.Panel5.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel5.Location = New System.Drawing.Point(3, 3)
        Me.Panel5.Name = "Panel5"
        Me.Panel5.Size = New System.Drawing.Size(327, 27)
        Me.Panel5.TabIndex = 0
        '
        'mskClientName
        '
        Me.mskClientName.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.mskClientName.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.mskClientName.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.mskClientName.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.mskClientName.FontBold = False
        Me.mskClientName.FontSize = 10
        Me.mskClientName.GEnabled = True
        Me.mskClientName.Location = New System.Drawing.Point(47, 2)
        Me.mskClientName.Mask = Nothing
        Me.mskClientName.MaxLength = 0
        Me.mskClientName.Name = "mskClientName"
        Me.mskClientName.PasswordChar = ""
        Me.mskClientName.PromptInclude = False
        Me.mskClientName.Size = New System.Drawing.Size(274, 23)
        Me.mskClientName.TabIndex = 16
        Me.mskClientName.UpperLower = True
        '
        'lblName
        '
        Me.lblName.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.lblName.AutoSize = True
        Me.lblName.BackColor = System.Drawing.SystemColors.Control
        Me.lblName.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblName.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblName.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblName.Location = New System.Drawing.Point(6, 7)
        Me.lblName.Name = "lblName"
        Me.lblName.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblName.Size = New System.Drawing.Size(35, 13)
        Me.lblName.TabIndex = 15
        Me.lblName.Text = "Nom :"
        '
        'TableLayoutPanel3
        '
        Me.TableLayoutPanel3.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel3.ColumnCount = 2
        Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel3.Controls.Add(Me.Panel3, 0, 0)
        Me.TableLayoutPanel3.Controls.Add(Me.Panel4, 1, 0)
        Me.TableLayoutPanel3.Location = New System.Drawing.Point(1, 30)
        Me.TableLayoutPanel3.Name = "TableLayoutPanel3"
        Me.TableLayoutPanel3.RowCount = 1
        Me.TableLayoutPanel3.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel3.Size = New System.Drawing.Size(765, 33)
        Me.TableLayoutPanel3.TabIndex = 39
        '
        'Panel3
        '
        Me.Panel3.Controls.Add(Me.GcboPayType)
        Me.Panel3.Controls.Add(Me.lblPaymentType)
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel3.Location = New System.Drawing.Point(3, 3)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(376, 27)
        Me.Panel3.TabIndex = 0
        '
        'GcboPayType
        '
        Me.GcboPayType.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GcboPayType.BackColor = System.Drawing.SystemColors.Window
        Me.GcboPayType.FontSize = 10
        Me.GcboPayType.GEnabled = True
        Me.GcboPayType.Location = New System.Drawing.Point(91, 2)
        Me.GcboPayType.Mask = Nothing
        Me.GcboPayType.MaxLength = 0
        Me.GcboPayType.Name = "GcboPayType"
        Me.GcboPayType.SelectedIndex = -1
        Me.GcboPayType.SelectedItem = Nothing
        Me.GcboPayType.Size = New System.Drawing.Size(223, 24)
        Me.GcboPayType.TabIndex = 10
        Me.GcboPayType.Tabul = True
        Me.GcboPayType.TextProportion = 0.25
        Me.GcboPayType.UpperLower = False
        Me.GcboPayType.VisibleText = False
        '
        'lblPaymentType
        '
        Me.lblPaymentType.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.lblPaymentType.AutoSize = True
        Me.lblPaymentType.BackColor = System.Drawing.SystemColors.Control
        Me.lblPaymentType.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblPaymentType.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPaymentType.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblPaymentType.Location = New System.Drawing.Point(-2, 7)
        Me.lblPaymentType.Name = "lblPaymentType"
        Me.lblPaymentType.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblPaymentType.Size = New System.Drawing.Size(40, 13)
        Me.lblPaymentType.TabIndex = 9
        Me.lblPaymentType.Text = "Mode :"
        '
        'Panel4
        '
        Me.Panel4.Controls.Add(Me.mskRef)
        Me.Panel4.Controls.Add(Me.lblRef)
        Me.Panel4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel4.Location = New System.Drawing.Point(385, 3)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(377, 27)
        Me.Panel4.TabIndex = 1
        '
        'mskRef
        '
        Me.mskRef.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.mskRef.BackColor = System.Drawing.SystemColors.Window
        Me.mskRef.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.mskRef.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.mskRef.FontBold = False
        Me.mskRef.FontSize = 10
        Me.mskRef.GEnabled = True
        Me.mskRef.Location = New System.Drawing.Point(74, 2)
        Me.mskRef.Mask = Nothing
        Me.mskRef.MaxLength = 32
        Me.mskRef.Name = "mskRef"
        Me.mskRef.PasswordChar = ""
        Me.mskRef.PromptInclude = False
        Me.mskRef.Size = New System.Drawing.Size(299, 23)
        Me.mskRef.TabIndex = 12
        Me.mskRef.UpperLower = True
        '
        'lblRef
        '
        Me.lblRef.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.lblRef.AutoSize = True
        Me.lblRef.BackColor = System.Drawing.SystemColors.Control
        Me.lblRef.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblRef.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblRef.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblRef.Location = New System.Drawing.Point(4, 7)
        Me.lblRef.Name = "lblRef"
        Me.lblRef.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblRef.Size = New System.Drawing.Size(64, 13)
        Me.lblRef.TabIndex = 11
        Me.lblRef.Text = "Référence :"
        '
        'mskPayDate
        '
        Me.mskPayDate.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.mskPayDate.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.mskPayDate.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.mskPayDate.FontBold = False
        Me.mskPayDate.FontSize = 10
        Me.mskPayDate.GEnabled = True
        Me.mskPayDate.Location = New System.Drawing.Point(141, 6)
        Me.mskPayDate.Mask = "##/##/####"
        Me.mskPayDate.MaxLength = 0
        Me.mskPayDate.Name = "mskPayDate"
        Me.mskPayDate.PasswordChar = ""
        Me.mskPayDate.PromptInclude = True
        Me.mskPayDate.Size = New System.Drawing.Size(103, 23)
        Me.mskPayDate.TabIndex = 4
        Me.mskPayDate.UpperLower = True
        '
        'GEcboPayCrit
        '
        Me.GEcboPayCrit.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.GEcboPayCrit.BoundText = ""
        Me.GEcboPayCrit.DatabaseName = Nothing
        Me.GEcboPayCrit.Domain = "0"
        Me.GEcboPayCrit.EmptyAllowed = False
        Me.GEcboPayCrit.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GEcboPayCrit.FontSize = 10
        Me.GEcboPayCrit.GEnabled = True
        Me.GEcboPayCrit.Language = Nothing
        Me.GEcboPayCrit.Location = New System.Drawing.Point(95, 5)
        Me.GEcboPayCrit.Name = "GEcboPayCrit"
        Me.GEcboPayCrit.Size = New System.Drawing.Size(40, 24)
        Me.GEcboPayCrit.TabIndex = 3
        '
        'mskClientCode
        '
        Me.mskClientCode.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.mskClientCode.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.mskClientCode.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.mskClientCode.FontBold = False
        Me.mskClientCode.FontSize = 10
        Me.mskClientCode.GEnabled = True
        Me.mskClientCode.Location = New System.Drawing.Point(95, 67)
        Me.mskClientCode.Mask = Nothing
        Me.mskClientCode.MaxLength = 9
        Me.mskClientCode.Name = "mskClientCode"
        Me.mskClientCode.PasswordChar = ""
        Me.mskClientCode.PromptInclude = False
        Me.mskClientCode.Size = New System.Drawing.Size(91, 23)
        Me.mskClientCode.TabIndex = 14
        Me.mskClientCode.UpperLower = True
        '
        'lblPayment
        '
        Me.lblPayment.AutoSize = True
        Me.lblPayment.BackColor = System.Drawing.SystemColors.Control
        Me.lblPayment.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblPayment.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPayment.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblPayment.Location = New System.Drawing.Point(3, 11)
        Me.lblPayment.Name = "lblPayment"
        Me.lblPayment.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblPayment.Size = New System.Drawing.Size(75, 13)
        Me.lblPayment.TabIndex = 2
        Me.lblPayment.Text = "Règlement :"
        '
        'lblClient
        '
        Me.lblClient.AutoSize = True
        Me.lblClient.BackColor = System.Drawing.SystemColors.Control
        Me.lblClient.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblClient.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblClient.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblClient.Location = New System.Drawing.Point(2, 72)
        Me.lblClient.Name = "lblClient"
        Me.lblClient.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblClient.Size = New System.Drawing.Size(42, 13)
        Me.lblClient.TabIndex = 13
        Me.lblClient.Text = "Cient :"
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
        Me.GSelLimit.CodeProportion = 19
        Me.GSelLimit.CodeUpperLower = False
        Me.GSelLimit.CodeVisible = True
        Me.GSelLimit.DSN = Nothing
        Me.GSelLimit.LabelField = Nothing
        Me.GSelLimit.Location = New System.Drawing.Point(99, 113)
        Me.GSelLimit.Mask = Nothing
        Me.GSelLimit.MaxLength = 5
        Me.GSelLimit.Name = "GSelLimit"
        Me.GSelLimit.Size = New System.Drawing.Size(417, 22)
        Me.GSelLimit.SQL = Nothing
        Me.GSelLimit.TabIndex = 20
        Me.GSelLimit.Tabul = False
        '
        'lblAdvanced
        '
        Me.lblAdvanced.AutoSize = True
        Me.lblAdvanced.BackColor = System.Drawing.SystemColors.Control
        Me.lblAdvanced.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblAdvanced.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblAdvanced.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblAdvanced.Location = New System.Drawing.Point(6, 118)
        Me.lblAdvanced.Name = "lblAdvanced"
        Me.lblAdvanced.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblAdvanced.Size = New System.Drawing.Size(95, 13)
        Me.lblAdvanced.TabIndex = 19
        Me.lblAdvanced.Text = "Critères avancés :"
        '
        'cmdOrder
        '
        Me.cmdOrder.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdOrder.BackColor = System.Drawing.SystemColors.Control
        Me.cmdOrder.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdOrder.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdOrder.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdOrder.Image = CType(resources.GetObject("cmdOrder.Image"), System.Drawing.Image)
        Me.cmdOrder.Location = New System.Drawing.Point(391, 502)
        Me.cmdOrder.Name = "cmdOrder"
        Me.cmdOrder.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdOrder.Size = New System.Drawing.Size(50, 27)
        Me.cmdOrder.TabIndex = 37
        Me.cmdOrder.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.cmdOrder.UseVisualStyleBackColor = True
        '
        'cmdBalance
        '
        Me.cmdBalance.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdBalance.BackColor = System.Drawing.SystemColors.Control
        Me.cmdBalance.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdBalance.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdBalance.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdBalance.Image = CType(resources.GetObject("cmdBalance.Image"), System.Drawing.Image)
        Me.cmdBalance.Location = New System.Drawing.Point(447, 502)
        Me.cmdBalance.Name = "cmdBalance"
        Me.cmdBalance.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdBalance.Size = New System.Drawing.Size(50, 27)
        Me.cmdBalance.TabIndex = 36
        Me.cmdBalance.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.cmdBalance.UseVisualStyleBackColor = True
        '
        'optCurrent
        '
        Me.optCurrent.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.optCurrent.BackColor = System.Drawing.SystemColors.Control
        Me.optCurrent.Cursor = System.Windows.Forms.Cursors.Default
        Me.optCurrent.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optCurrent.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optCurrent.Location = New System.Drawing.Point(3, 3)
        Me.optCurrent.Name = "optCurrent"
        Me.optCurrent.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.optCurrent.Size = New System.Drawing.Size(139, 23)
        Me.optCurrent.TabIndex = 23
        Me.optCurrent.TabStop = True
        Me.optCurrent.Text = "Courant(s)"
        Me.optCurrent.UseVisualStyleBackColor = False
        '
        'optCancel
        '
        Me.optCancel.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.optCancel.BackColor = System.Drawing.SystemColors.Control
        Me.optCancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.optCancel.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optCancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optCancel.Location = New System.Drawing.Point(391, 3)
        Me.optCancel.Name = "optCancel"
        Me.optCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.optCancel.Size = New System.Drawing.Size(139, 23)
        Me.optCancel.TabIndex = 25
        Me.optCancel.TabStop = True
        Me.optCancel.Text = "Annulé(s)"
        Me.optCancel.UseVisualStyleBackColor = False
        '
        'optEncash
        '
        Me.optEncash.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.optEncash.BackColor = System.Drawing.SystemColors.Control
        Me.optEncash.Cursor = System.Windows.Forms.Cursors.Default
        Me.optEncash.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optEncash.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optEncash.Location = New System.Drawing.Point(197, 3)
        Me.optEncash.Name = "optEncash"
        Me.optEncash.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.optEncash.Size = New System.Drawing.Size(139, 23)
        Me.optEncash.TabIndex = 24
        Me.optEncash.TabStop = True
        Me.optEncash.Text = "Encaissé(s)"
        Me.optEncash.UseVisualStyleBackColor = False
        '
        'optArchive
        '
        Me.optArchive.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.optArchive.BackColor = System.Drawing.SystemColors.Control
        Me.optArchive.Cursor = System.Windows.Forms.Cursors.Default
        Me.optArchive.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optArchive.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optArchive.Location = New System.Drawing.Point(585, 3)
        Me.optArchive.Name = "optArchive"
        Me.optArchive.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.optArchive.Size = New System.Drawing.Size(139, 23)
        Me.optArchive.TabIndex = 26
        Me.optArchive.TabStop = True
        Me.optArchive.Text = "Archivé(s)"
        Me.optArchive.UseVisualStyleBackColor = False
        '
        'cmdOpen
        '
        Me.cmdOpen.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdOpen.BackColor = System.Drawing.SystemColors.Control
        Me.cmdOpen.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdOpen.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdOpen.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdOpen.Location = New System.Drawing.Point(106, 502)
        Me.cmdOpen.Name = "cmdOpen"
        Me.cmdOpen.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdOpen.Size = New System.Drawing.Size(89, 27)
        Me.cmdOpen.TabIndex = 28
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
        Me.cmdClose.Location = New System.Drawing.Point(693, 502)
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdClose.Size = New System.Drawing.Size(89, 27)
        Me.cmdClose.TabIndex = 33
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
        Me.cmdNew.Location = New System.Drawing.Point(201, 502)
        Me.cmdNew.Name = "cmdNew"
        Me.cmdNew.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdNew.Size = New System.Drawing.Size(89, 27)
        Me.cmdNew.TabIndex = 29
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
        Me.cmdDelete.Location = New System.Drawing.Point(503, 502)
        Me.cmdDelete.Name = "cmdDelete"
        Me.cmdDelete.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdDelete.Size = New System.Drawing.Size(89, 27)
        Me.cmdDelete.TabIndex = 31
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
        Me.cmdPrint.Location = New System.Drawing.Point(598, 502)
        Me.cmdPrint.Name = "cmdPrint"
        Me.cmdPrint.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdPrint.Size = New System.Drawing.Size(89, 27)
        Me.cmdPrint.TabIndex = 32
        Me.cmdPrint.Text = "cmdPrint"
        Me.cmdPrint.UseVisualStyleBackColor = True
        '
        'cmdEncash
        '
        Me.cmdEncash.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdEncash.BackColor = System.Drawing.SystemColors.Control
        Me.cmdEncash.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdEncash.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdEncash.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdEncash.Location = New System.Drawing.Point(296, 502)
        Me.cmdEncash.Name = "cmdEncash"
        Me.cmdEncash.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdEncash.Size = New System.Drawing.Size(89, 27)
        Me.cmdEncash.TabIndex = 30
        Me.cmdEncash.Text = "cmdEncash"
        Me.cmdEncash.UseVisualStyleBackColor = True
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
        Me.TDBGrid1.Location = New System.Drawing.Point(5, 176)
        Me.TDBGrid1.MarqueeStyle = C1.Win.C1TrueDBGrid.MarqueeEnum.FloatingEditor
        Me.TDBGrid1.MultiSelect = C1.Win.C1TrueDBGrid.MultiSelectEnum.Simple
        Me.TDBGrid1.Name = "TDBGrid1"
        Me.TDBGrid1.PreviewInfo.Location = New System.Drawing.Point(0, 0)
        Me.TDBGrid1.PreviewInfo.Size = New System.Drawing.Size(0, 0)
        Me.TDBGrid1.PreviewInfo.ZoomFactor = 75.0R
        Me.TDBGrid1.PrintInfo.PageSettings = CType(resources.GetObject("TDBGrid1.PrintInfo.PageSettings"), System.Drawing.Printing.PageSettings)
        Me.TDBGrid1.Size = New System.Drawing.Size(777, 295)
        Me.TDBGrid1.TabIndex = 27
        Me.TDBGrid1.PropBag = resources.GetString("TDBGrid1.PropBag")
        '
        'lblTurnover
        '
        Me.lblTurnover.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblTurnover.AutoSize = True
        Me.lblTurnover.BackColor = System.Drawing.SystemColors.Control
        Me.lblTurnover.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblTurnover.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTurnover.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblTurnover.Location = New System.Drawing.Point(470, 476)
        Me.lblTurnover.Name = "lblTurnover"
        Me.lblTurnover.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblTurnover.Size = New System.Drawing.Size(138, 16)
        Me.lblTurnover.TabIndex = 35
        Me.lblTurnover.Text = "Total des règlements :"
        '
        'lblTurnoverValue
        '
        Me.lblTurnoverValue.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblTurnoverValue.BackColor = System.Drawing.SystemColors.Control
        Me.lblTurnoverValue.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblTurnoverValue.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTurnoverValue.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.lblTurnoverValue.Location = New System.Drawing.Point(608, 476)
        Me.lblTurnoverValue.Name = "lblTurnoverValue"
        Me.lblTurnoverValue.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblTurnoverValue.Size = New System.Drawing.Size(179, 16)
        Me.lblTurnoverValue.TabIndex = 34
        Me.lblTurnoverValue.Text = "lblCAValue"
        Me.lblTurnoverValue.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'TableLayoutPanel2
        '
        Me.TableLayoutPanel2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel2.ColumnCount = 4
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.TableLayoutPanel2.Controls.Add(Me.optCurrent, 0, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.optEncash, 1, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.optCancel, 2, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.optArchive, 3, 0)
        Me.TableLayoutPanel2.Location = New System.Drawing.Point(5, 146)
        Me.TableLayoutPanel2.Name = "TableLayoutPanel2"
        Me.TableLayoutPanel2.RowCount = 1
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel2.Size = New System.Drawing.Size(777, 29)
        Me.TableLayoutPanel2.TabIndex = 38
        '
        'frmPaymentOrderList
        '
        Me.AcceptButton = Me.cmdOpen
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 16)
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton = Me.cmdClose
        Me.ClientSize = New System.Drawing.Size(788, 535)
        Me.Controls.Add(Me.TableLayoutPanel2)
        Me.Controls.Add(Me.fraSelect)
        Me.Controls.Add(Me.cmdOrder)
        Me.Controls.Add(Me.cmdBalance)
        Me.Controls.Add(Me.cmdOpen)
        Me.Controls.Add(Me.cmdClose)
        Me.Controls.Add(Me.cmdNew)
        Me.Controls.Add(Me.cmdDelete)
        Me.Controls.Add(Me.cmdPrint)
        Me.Controls.Add(Me.cmdEncash)
        Me.Controls.Add(Me.TDBGrid1)
        Me.Controls.Add(Me.lblTurnover)
        Me.Controls.Add(Me.lblTurnoverValue)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.Location = New System.Drawing.Point(3, 22)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(765, 523)
        Me.Name = "frmPaymentOrderList"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
        Me.Text = "frmPaymentOrderList"
        Me.fraSelect.ResumeLayout(False)
        Me.fraSelect.PerformLayout()
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        CType(Me.mskPayCode, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        CType(Me.GcboCurrency, System.ComponentModel.ISupportInitialize).EndInit()
        Me.fraSel.ResumeLayout(False)
        Me.fraSel.PerformLayout()
        Me.TableLayoutPanel4.ResumeLayout(False)
        Me.Panel6.ResumeLayout(False)
        Me.Panel6.PerformLayout()
        CType(Me.mskAmount, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel5.ResumeLayout(False)
        Me.Panel5.PerformLayout()
        CType(Me.mskClientName, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TableLayoutPanel3.ResumeLayout(False)
        Me.Panel3.ResumeLayout(False)
        Me.Panel3.PerformLayout()
        CType(Me.GcboPayType, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel4.ResumeLayout(False)
        Me.Panel4.PerformLayout()
        CType(Me.mskRef, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.mskPayDate, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GEcboPayCrit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.mskClientCode, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GSelLimit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TDBGrid1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TableLayoutPanel2.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
#End Region 
	Public WithEvents cmdList As System.Windows.Forms.Button
    Public WithEvents cmdClean As System.Windows.Forms.Button
    Public WithEvents mskPayDate As GXMask.GMask
    Public WithEvents GEcboPayCrit As GXECombo.GECombo
    Public WithEvents GcboPayType As GXComboBox.GComboBox
    Public WithEvents GcboCurrency As GXComboBox.GComboBox
    Public WithEvents mskRef As GXMask.GMask
    Public WithEvents mskAmount As GXNumeric.GNumeric
    Public WithEvents mskClientCode As GXMask.GMask
    Public WithEvents mskClientName As GXMask.GMask
    Public WithEvents mskPayCode As GXMask.GMask
    Public WithEvents lblPayment As System.Windows.Forms.Label
    Public WithEvents lblPaymentType As System.Windows.Forms.Label
    Public WithEvents lblCurrency As System.Windows.Forms.Label
    Public WithEvents lblRef As System.Windows.Forms.Label
    Public WithEvents lblAmount As System.Windows.Forms.Label
    Public WithEvents lblClient As System.Windows.Forms.Label
    Public WithEvents lblName As System.Windows.Forms.Label
    Public WithEvents lblPayCode As System.Windows.Forms.Label
    Public WithEvents fraSel As System.Windows.Forms.Panel
    Public WithEvents GSelLimit As GXSelector.GSelector
    Public WithEvents lblAdvanced As System.Windows.Forms.Label
    Public WithEvents fraSelect As System.Windows.Forms.GroupBox
    Public WithEvents cmdOrder As System.Windows.Forms.Button
    Public WithEvents cmdBalance As System.Windows.Forms.Button
    Public WithEvents optCurrent As System.Windows.Forms.RadioButton
    Public WithEvents optCancel As System.Windows.Forms.RadioButton
    Public WithEvents optEncash As System.Windows.Forms.RadioButton
    Public WithEvents optArchive As System.Windows.Forms.RadioButton
    Public WithEvents cmdOpen As System.Windows.Forms.Button
    Public WithEvents cmdClose As System.Windows.Forms.Button
    Public WithEvents cmdNew As System.Windows.Forms.Button
    Public WithEvents cmdDelete As System.Windows.Forms.Button
    Public WithEvents cmdPrint As System.Windows.Forms.Button
    Public WithEvents cmdEncash As System.Windows.Forms.Button
    Public WithEvents TDBGrid1 As C1.Win.C1TrueDBGrid.C1TrueDBGrid
    Public WithEvents lblTurnover As System.Windows.Forms.Label
    Public WithEvents lblTurnoverValue As System.Windows.Forms.Label
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents TableLayoutPanel2 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents TableLayoutPanel4 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Panel6 As System.Windows.Forms.Panel
    Friend WithEvents Panel5 As System.Windows.Forms.Panel
    Friend WithEvents TableLayoutPanel3 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
	Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
End Class
