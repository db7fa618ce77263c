<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class mdiPaymentOrder
#Region "Windows Form Designer generated code "
	Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		If Disposing AndAlso components IsNot Nothing Then
			components.Dispose()
		End If
		MyBase.Dispose(Disposing)
	End Sub
	Private components As System.ComponentModel.IContainer
	Public ToolTip1 As System.Windows.Forms.ToolTip
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(mdiPaymentOrder))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.fraPayment = New System.Windows.Forms.GroupBox
        Me.TableLayoutPanel3 = New System.Windows.Forms.TableLayoutPanel
        Me.Panel7 = New System.Windows.Forms.Panel
        Me.mskRef = New GXMask.GMask
        Me.lblExternalRef = New System.Windows.Forms.Label
        Me.TableLayoutPanel2 = New System.Windows.Forms.TableLayoutPanel
        Me.Panel3 = New System.Windows.Forms.Panel
        Me.GcboPayType = New GXComboBox.GComboBox
        Me.lblPayType = New System.Windows.Forms.Label
        Me.Panel4 = New System.Windows.Forms.Panel
        Me.GcboCurrency = New GXComboBox.GComboBox
        Me.lblCurrency = New System.Windows.Forms.Label
        Me.Panel5 = New System.Windows.Forms.Panel
        Me.fraCancel = New System.Windows.Forms.GroupBox
        Me.mskCancelDate = New GXMask.GMask
        Me.GcboReason = New GXCombo.GCombo
        Me.lblCancelDate = New System.Windows.Forms.Label
        Me.lblReason = New System.Windows.Forms.Label
        Me.lblEncashDate = New System.Windows.Forms.Label
        Me.mskEncashDate = New GXMask.GMask
        Me.Panel6 = New System.Windows.Forms.Panel
        Me.lblCreateDateValue = New System.Windows.Forms.Label
        Me.lblCreateDate = New System.Windows.Forms.Label
        Me.mskPayDate = New GXMask.GMask
        Me.lblPayDate = New System.Windows.Forms.Label
        Me.mskEndDate = New GXMask.GMask
        Me.lblEndDate = New System.Windows.Forms.Label
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.mskComment = New System.Windows.Forms.TextBox
        Me.lblComment = New System.Windows.Forms.Label
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.lblAmount = New System.Windows.Forms.Label
        Me.mskAmount = New GXNumeric.GNumeric
        Me.Panel8 = New System.Windows.Forms.Panel
        Me.cmdMinus = New System.Windows.Forms.Button
        Me.cmdPlus = New System.Windows.Forms.Button
        Me.lblAmountMainCur = New System.Windows.Forms.Label
        Me.cmdOK = New System.Windows.Forms.Button
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.cmdHelp = New System.Windows.Forms.Button
        Me.fraId = New System.Windows.Forms.GroupBox
        Me.lblB2BValue = New System.Windows.Forms.Label
        Me.lblB2B = New System.Windows.Forms.Label
        Me.picPay = New System.Windows.Forms.PictureBox
        Me.lblCode = New System.Windows.Forms.Label
        Me.lblCodeValue = New System.Windows.Forms.Label
        Me.lblClient = New System.Windows.Forms.Label
        Me.lblClientValue = New System.Windows.Forms.Label
        Me.lblInternalStatus = New System.Windows.Forms.Label
        Me.fraPayment.SuspendLayout()
        Me.TableLayoutPanel3.SuspendLayout()
        Me.Panel7.SuspendLayout()
        CType(Me.mskRef, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TableLayoutPanel2.SuspendLayout()
        Me.Panel3.SuspendLayout()
        CType(Me.GcboPayType, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel4.SuspendLayout()
        CType(Me.GcboCurrency, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel5.SuspendLayout()
        Me.fraCancel.SuspendLayout()
        CType(Me.mskCancelDate, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GcboReason, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.mskEncashDate, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel6.SuspendLayout()
        CType(Me.mskPayDate, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.mskEndDate, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        CType(Me.mskAmount, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel8.SuspendLayout()
        Me.fraId.SuspendLayout()
        CType(Me.picPay, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'fraPayment
        '
        Me.fraPayment.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.fraPayment.BackColor = System.Drawing.SystemColors.Control
        Me.fraPayment.Controls.Add(Me.TableLayoutPanel3)
        Me.fraPayment.Controls.Add(Me.TableLayoutPanel2)
        Me.fraPayment.Controls.Add(Me.TableLayoutPanel1)
        Me.fraPayment.Font = New System.Drawing.Font("Tahoma", 9.75!)
        Me.fraPayment.Location = New System.Drawing.Point(12, 67)
        Me.fraPayment.Name = "fraPayment"
        Me.fraPayment.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraPayment.Size = New System.Drawing.Size(783, 407)
        Me.fraPayment.TabIndex = 7
        Me.fraPayment.TabStop = False
        Me.fraPayment.Text = "Règlement"
        Me.fraPayment.UseCompatibleTextRendering = True
        '
        'TableLayoutPanel3
        '
        Me.TableLayoutPanel3.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel3.ColumnCount = 2
        Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel3.Controls.Add(Me.Panel7, 0, 0)
        Me.TableLayoutPanel3.Location = New System.Drawing.Point(10, 223)
        Me.TableLayoutPanel3.Name = "TableLayoutPanel3"
        Me.TableLayoutPanel3.RowCount = 1
        Me.TableLayoutPanel3.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel3.Size = New System.Drawing.Size(763, 34)
        Me.TableLayoutPanel3.TabIndex = 34
        '
        'Panel7
        '
        Me.Panel7.Controls.Add(Me.mskRef)
        Me.Panel7.Controls.Add(Me.lblExternalRef)
        Me.Panel7.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel7.Location = New System.Drawing.Point(3, 3)
        Me.Panel7.Name = "Panel7"
        Me.Panel7.Size = New System.Drawing.Size(375, 28)
        Me.Panel7.TabIndex = 0
        '
        'mskRef
        '
        Me.mskRef.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.mskRef.BackColor = System.Drawing.SystemColors.Window
        Me.mskRef.BorderStyle = CType(1, Short)
        Me.mskRef.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.mskRef.FontBold = False
        Me.mskRef.FontSize = CType(10, Short)
        Me.mskRef.GEnabled = True
        Me.mskRef.Location = New System.Drawing.Point(144, 2)
        Me.mskRef.Mask = Nothing
        Me.mskRef.MaxLength = CType(32, Short)
        Me.mskRef.Name = "mskRef"
        Me.mskRef.PasswordChar = Nothing
        Me.mskRef.PromptInclude = False
        Me.mskRef.Size = New System.Drawing.Size(227, 23)
        Me.mskRef.TabIndex = 26
        Me.mskRef.UpperLower = True
        '
        'lblExternalRef
        '
        Me.lblExternalRef.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.lblExternalRef.AutoSize = True
        Me.lblExternalRef.BackColor = System.Drawing.SystemColors.Control
        Me.lblExternalRef.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblExternalRef.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblExternalRef.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblExternalRef.Location = New System.Drawing.Point(3, 5)
        Me.lblExternalRef.Name = "lblExternalRef"
        Me.lblExternalRef.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblExternalRef.Size = New System.Drawing.Size(75, 16)
        Me.lblExternalRef.TabIndex = 25
        Me.lblExternalRef.Text = "Référence :"
        '
        'TableLayoutPanel2
        '
        Me.TableLayoutPanel2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel2.ColumnCount = 2
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel2.Controls.Add(Me.Panel3, 0, 1)
        Me.TableLayoutPanel2.Controls.Add(Me.Panel4, 1, 1)
        Me.TableLayoutPanel2.Controls.Add(Me.Panel5, 1, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.Panel6, 0, 0)
        Me.TableLayoutPanel2.Location = New System.Drawing.Point(10, 17)
        Me.TableLayoutPanel2.Name = "TableLayoutPanel2"
        Me.TableLayoutPanel2.RowCount = 2
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 34.0!))
        Me.TableLayoutPanel2.Size = New System.Drawing.Size(763, 195)
        Me.TableLayoutPanel2.TabIndex = 33
        '
        'Panel3
        '
        Me.Panel3.Controls.Add(Me.GcboPayType)
        Me.Panel3.Controls.Add(Me.lblPayType)
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel3.Location = New System.Drawing.Point(3, 164)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(375, 28)
        Me.Panel3.TabIndex = 0
        '
        'GcboPayType
        '
        Me.GcboPayType.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GcboPayType.BackColor = System.Drawing.SystemColors.Window
        Me.GcboPayType.FontSize = CType(10, Short)
        Me.GcboPayType.GEnabled = True
        Me.GcboPayType.Location = New System.Drawing.Point(144, 2)
        Me.GcboPayType.Mask = Nothing
        Me.GcboPayType.MaxLength = CType(0, Short)
        Me.GcboPayType.Name = "GcboPayType"
        Me.GcboPayType.SelectedIndex = -1
        Me.GcboPayType.SelectedItem = Nothing
        Me.GcboPayType.Size = New System.Drawing.Size(227, 24)
        Me.GcboPayType.TabIndex = 22
        Me.GcboPayType.Tabul = True
        Me.GcboPayType.TextProportion = 0.16
        Me.GcboPayType.UpperLower = False
        Me.GcboPayType.VisibleText = False
        '
        'lblPayType
        '
        Me.lblPayType.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.lblPayType.AutoSize = True
        Me.lblPayType.BackColor = System.Drawing.SystemColors.Control
        Me.lblPayType.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblPayType.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPayType.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblPayType.Location = New System.Drawing.Point(2, 6)
        Me.lblPayType.Name = "lblPayType"
        Me.lblPayType.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblPayType.Size = New System.Drawing.Size(128, 16)
        Me.lblPayType.TabIndex = 21
        Me.lblPayType.Text = "Mode de règlement :"
        '
        'Panel4
        '
        Me.Panel4.Controls.Add(Me.GcboCurrency)
        Me.Panel4.Controls.Add(Me.lblCurrency)
        Me.Panel4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel4.Location = New System.Drawing.Point(384, 164)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(376, 28)
        Me.Panel4.TabIndex = 1
        '
        'GcboCurrency
        '
        Me.GcboCurrency.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GcboCurrency.BackColor = System.Drawing.SystemColors.Window
        Me.GcboCurrency.FontSize = CType(10, Short)
        Me.GcboCurrency.GEnabled = True
        Me.GcboCurrency.Location = New System.Drawing.Point(137, 2)
        Me.GcboCurrency.Mask = Nothing
        Me.GcboCurrency.MaxLength = CType(0, Short)
        Me.GcboCurrency.Name = "GcboCurrency"
        Me.GcboCurrency.SelectedIndex = -1
        Me.GcboCurrency.SelectedItem = Nothing
        Me.GcboCurrency.Size = New System.Drawing.Size(222, 24)
        Me.GcboCurrency.TabIndex = 24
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
        Me.lblCurrency.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCurrency.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblCurrency.Location = New System.Drawing.Point(11, 6)
        Me.lblCurrency.Name = "lblCurrency"
        Me.lblCurrency.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblCurrency.Size = New System.Drawing.Size(54, 16)
        Me.lblCurrency.TabIndex = 23
        Me.lblCurrency.Text = "Devise :"
        '
        'Panel5
        '
        Me.Panel5.Controls.Add(Me.fraCancel)
        Me.Panel5.Controls.Add(Me.mskEncashDate)
        Me.Panel5.Controls.Add(Me.lblEncashDate)
        Me.Panel5.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel5.Location = New System.Drawing.Point(384, 3)
        Me.Panel5.Name = "Panel5"
        Me.Panel5.Size = New System.Drawing.Size(376, 155)
        Me.Panel5.TabIndex = 2
        '
        'fraCancel
        '
        Me.fraCancel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.fraCancel.BackColor = System.Drawing.SystemColors.Control
        Me.fraCancel.Controls.Add(Me.mskCancelDate)
        Me.fraCancel.Controls.Add(Me.GcboReason)
        Me.fraCancel.Controls.Add(Me.lblCancelDate)
        Me.fraCancel.Controls.Add(Me.lblReason)
        Me.fraCancel.Font = New System.Drawing.Font("Tahoma", 9.75!)
        Me.fraCancel.Location = New System.Drawing.Point(3, 3)
        Me.fraCancel.Name = "fraCancel"
        Me.fraCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraCancel.Size = New System.Drawing.Size(370, 102)
        Me.fraCancel.TabIndex = 10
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
        Me.mskCancelDate.Location = New System.Drawing.Point(134, 24)
        Me.mskCancelDate.Mask = "##/##/####"
        Me.mskCancelDate.MaxLength = CType(0, Short)
        Me.mskCancelDate.Name = "mskCancelDate"
        Me.mskCancelDate.PasswordChar = Nothing
        Me.mskCancelDate.PromptInclude = True
        Me.mskCancelDate.Size = New System.Drawing.Size(98, 23)
        Me.mskCancelDate.TabIndex = 12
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
        Me.GcboReason.Location = New System.Drawing.Point(134, 66)
        Me.GcboReason.Mask = Nothing
        Me.GcboReason.MaxLength = CType(0, Short)
        Me.GcboReason.Name = "GcboReason"
        Me.GcboReason.SelectedIndex = -1
        Me.GcboReason.Size = New System.Drawing.Size(222, 24)
        Me.GcboReason.SQL = Nothing
        Me.GcboReason.TabIndex = 16
        Me.GcboReason.Tabul = True
        Me.GcboReason.TextProportion = 0.16
        Me.GcboReason.UpperLower = True
        Me.GcboReason.VisibleText = False
        '
        'lblCancelDate
        '
        Me.lblCancelDate.AutoSize = True
        Me.lblCancelDate.BackColor = System.Drawing.SystemColors.Control
        Me.lblCancelDate.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCancelDate.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCancelDate.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblCancelDate.Location = New System.Drawing.Point(8, 24)
        Me.lblCancelDate.Name = "lblCancelDate"
        Me.lblCancelDate.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblCancelDate.Size = New System.Drawing.Size(77, 16)
        Me.lblCancelDate.TabIndex = 11
        Me.lblCancelDate.Text = "Annulée le :"
        '
        'lblReason
        '
        Me.lblReason.AutoSize = True
        Me.lblReason.BackColor = System.Drawing.SystemColors.Control
        Me.lblReason.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblReason.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblReason.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblReason.Location = New System.Drawing.Point(8, 70)
        Me.lblReason.Name = "lblReason"
        Me.lblReason.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblReason.Size = New System.Drawing.Size(51, 16)
        Me.lblReason.TabIndex = 15
        Me.lblReason.Text = "Motifs :"
        '
        'lblEncashDate
        '
        Me.lblEncashDate.AutoSize = True
        Me.lblEncashDate.BackColor = System.Drawing.SystemColors.Control
        Me.lblEncashDate.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblEncashDate.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblEncashDate.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblEncashDate.Location = New System.Drawing.Point(11, 121)
        Me.lblEncashDate.Name = "lblEncashDate"
        Me.lblEncashDate.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblEncashDate.Size = New System.Drawing.Size(80, 16)
        Me.lblEncashDate.TabIndex = 19
        Me.lblEncashDate.Text = "Encaissé le :"
        '
        'mskEncashDate
        '
        Me.mskEncashDate.BackColor = System.Drawing.SystemColors.Window
        Me.mskEncashDate.BorderStyle = CType(1, Short)
        Me.mskEncashDate.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.mskEncashDate.FontBold = False
        Me.mskEncashDate.FontSize = CType(10, Short)
        Me.mskEncashDate.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.mskEncashDate.GEnabled = True
        Me.mskEncashDate.Location = New System.Drawing.Point(137, 115)
        Me.mskEncashDate.Mask = "##/##/####"
        Me.mskEncashDate.MaxLength = CType(0, Short)
        Me.mskEncashDate.Name = "mskEncashDate"
        Me.mskEncashDate.PasswordChar = Nothing
        Me.mskEncashDate.PromptInclude = True
        Me.mskEncashDate.Size = New System.Drawing.Size(98, 23)
        Me.mskEncashDate.TabIndex = 20
        Me.mskEncashDate.UpperLower = True
        '
        'Panel6
        '
        Me.Panel6.Controls.Add(Me.lblCreateDateValue)
        Me.Panel6.Controls.Add(Me.lblCreateDate)
        Me.Panel6.Controls.Add(Me.mskPayDate)
        Me.Panel6.Controls.Add(Me.lblPayDate)
        Me.Panel6.Controls.Add(Me.mskEndDate)
        Me.Panel6.Controls.Add(Me.lblEndDate)
        Me.Panel6.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel6.Location = New System.Drawing.Point(3, 3)
        Me.Panel6.Name = "Panel6"
        Me.Panel6.Size = New System.Drawing.Size(375, 155)
        Me.Panel6.TabIndex = 3
        '
        'lblCreateDateValue
        '
        Me.lblCreateDateValue.AutoSize = True
        Me.lblCreateDateValue.BackColor = System.Drawing.SystemColors.Control
        Me.lblCreateDateValue.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCreateDateValue.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCreateDateValue.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblCreateDateValue.Location = New System.Drawing.Point(144, 24)
        Me.lblCreateDateValue.Name = "lblCreateDateValue"
        Me.lblCreateDateValue.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblCreateDateValue.Size = New System.Drawing.Size(152, 16)
        Me.lblCreateDateValue.TabIndex = 9
        Me.lblCreateDateValue.Text = "lblCreateDateValue"
        '
        'lblCreateDate
        '
        Me.lblCreateDate.AutoSize = True
        Me.lblCreateDate.BackColor = System.Drawing.SystemColors.Control
        Me.lblCreateDate.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCreateDate.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCreateDate.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblCreateDate.Location = New System.Drawing.Point(2, 24)
        Me.lblCreateDate.Name = "lblCreateDate"
        Me.lblCreateDate.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblCreateDate.Size = New System.Drawing.Size(89, 16)
        Me.lblCreateDate.TabIndex = 8
        Me.lblCreateDate.Text = "Enregistré le :"
        '
        'mskPayDate
        '
        Me.mskPayDate.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.mskPayDate.BorderStyle = CType(1, Short)
        Me.mskPayDate.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.mskPayDate.FontBold = False
        Me.mskPayDate.FontSize = CType(10, Short)
        Me.mskPayDate.GEnabled = True
        Me.mskPayDate.Location = New System.Drawing.Point(144, 67)
        Me.mskPayDate.Mask = "##/##/####"
        Me.mskPayDate.MaxLength = CType(0, Short)
        Me.mskPayDate.Name = "mskPayDate"
        Me.mskPayDate.PasswordChar = Nothing
        Me.mskPayDate.PromptInclude = True
        Me.mskPayDate.Size = New System.Drawing.Size(103, 23)
        Me.mskPayDate.TabIndex = 14
        Me.mskPayDate.UpperLower = True
        '
        'lblPayDate
        '
        Me.lblPayDate.AutoSize = True
        Me.lblPayDate.BackColor = System.Drawing.SystemColors.Control
        Me.lblPayDate.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblPayDate.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPayDate.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblPayDate.Location = New System.Drawing.Point(2, 70)
        Me.lblPayDate.Name = "lblPayDate"
        Me.lblPayDate.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblPayDate.Size = New System.Drawing.Size(63, 16)
        Me.lblPayDate.TabIndex = 13
        Me.lblPayDate.Text = "Réglé le :"
        '
        'mskEndDate
        '
        Me.mskEndDate.BackColor = System.Drawing.SystemColors.Window
        Me.mskEndDate.BorderStyle = CType(1, Short)
        Me.mskEndDate.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.mskEndDate.FontBold = False
        Me.mskEndDate.FontSize = CType(10, Short)
        Me.mskEndDate.GEnabled = True
        Me.mskEndDate.Location = New System.Drawing.Point(144, 118)
        Me.mskEndDate.Mask = "##/##/####"
        Me.mskEndDate.MaxLength = CType(0, Short)
        Me.mskEndDate.Name = "mskEndDate"
        Me.mskEndDate.PasswordChar = Nothing
        Me.mskEndDate.PromptInclude = True
        Me.mskEndDate.Size = New System.Drawing.Size(103, 23)
        Me.mskEndDate.TabIndex = 18
        Me.mskEndDate.UpperLower = True
        '
        'lblEndDate
        '
        Me.lblEndDate.AutoSize = True
        Me.lblEndDate.BackColor = System.Drawing.SystemColors.Control
        Me.lblEndDate.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblEndDate.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblEndDate.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblEndDate.Location = New System.Drawing.Point(2, 121)
        Me.lblEndDate.Name = "lblEndDate"
        Me.lblEndDate.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblEndDate.Size = New System.Drawing.Size(96, 16)
        Me.lblEndDate.TabIndex = 17
        Me.lblEndDate.Text = "Fin de validité :"
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.Panel1, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.Panel2, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.Panel8, 1, 1)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(10, 269)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 2
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 45.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(763, 122)
        Me.TableLayoutPanel1.TabIndex = 33
        '
        'Panel1
        '
        Me.TableLayoutPanel1.SetColumnSpan(Me.Panel1, 2)
        Me.Panel1.Controls.Add(Me.mskComment)
        Me.Panel1.Controls.Add(Me.lblComment)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(3, 3)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(757, 71)
        Me.Panel1.TabIndex = 0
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
        Me.mskComment.Location = New System.Drawing.Point(144, 3)
        Me.mskComment.MaxLength = 255
        Me.mskComment.Multiline = True
        Me.mskComment.Name = "mskComment"
        Me.mskComment.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.mskComment.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.mskComment.Size = New System.Drawing.Size(596, 62)
        Me.mskComment.TabIndex = 28
        '
        'lblComment
        '
        Me.lblComment.AutoSize = True
        Me.lblComment.BackColor = System.Drawing.SystemColors.Control
        Me.lblComment.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblComment.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblComment.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblComment.Location = New System.Drawing.Point(2, 3)
        Me.lblComment.Name = "lblComment"
        Me.lblComment.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblComment.Size = New System.Drawing.Size(94, 16)
        Me.lblComment.TabIndex = 27
        Me.lblComment.Text = "Commentaire :"
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.lblAmount)
        Me.Panel2.Controls.Add(Me.mskAmount)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel2.Location = New System.Drawing.Point(3, 80)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(375, 39)
        Me.Panel2.TabIndex = 1
        '
        'lblAmount
        '
        Me.lblAmount.AutoSize = True
        Me.lblAmount.BackColor = System.Drawing.SystemColors.Control
        Me.lblAmount.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblAmount.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblAmount.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.lblAmount.Location = New System.Drawing.Point(2, 11)
        Me.lblAmount.Name = "lblAmount"
        Me.lblAmount.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblAmount.Size = New System.Drawing.Size(63, 16)
        Me.lblAmount.TabIndex = 29
        Me.lblAmount.Text = "Montant :"
        '
        'mskAmount
        '
        Me.mskAmount.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.mskAmount.BackColor = System.Drawing.SystemColors.Window
        Me.mskAmount.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.mskAmount.FontSize = CType(10, Short)
        Me.mskAmount.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.mskAmount.GAllowEmpty = False
        Me.mskAmount.GEnabled = True
        Me.mskAmount.Location = New System.Drawing.Point(144, 8)
        Me.mskAmount.Name = "mskAmount"
        Me.mskAmount.Negative = True
        Me.mskAmount.Size = New System.Drawing.Size(227, 23)
        Me.mskAmount.TabIndex = 33
        Me.mskAmount.ViewFormat = ""
        '
        'Panel8
        '
        Me.Panel8.Controls.Add(Me.cmdMinus)
        Me.Panel8.Controls.Add(Me.cmdPlus)
        Me.Panel8.Controls.Add(Me.lblAmountMainCur)
        Me.Panel8.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel8.Location = New System.Drawing.Point(384, 80)
        Me.Panel8.Name = "Panel8"
        Me.Panel8.Size = New System.Drawing.Size(376, 39)
        Me.Panel8.TabIndex = 2
        '
        'cmdMinus
        '
        Me.cmdMinus.BackColor = System.Drawing.SystemColors.Control
        Me.cmdMinus.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdMinus.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdMinus.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdMinus.Location = New System.Drawing.Point(121, 21)
        Me.cmdMinus.Name = "cmdMinus"
        Me.cmdMinus.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdMinus.Size = New System.Drawing.Size(16, 16)
        Me.cmdMinus.TabIndex = 35
        Me.cmdMinus.Text = "-"
        Me.cmdMinus.UseVisualStyleBackColor = True
        '
        'cmdPlus
        '
        Me.cmdPlus.BackColor = System.Drawing.SystemColors.Control
        Me.cmdPlus.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdPlus.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdPlus.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdPlus.Location = New System.Drawing.Point(121, 3)
        Me.cmdPlus.Name = "cmdPlus"
        Me.cmdPlus.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdPlus.Size = New System.Drawing.Size(16, 16)
        Me.cmdPlus.TabIndex = 34
        Me.cmdPlus.Text = "+"
        Me.cmdPlus.UseVisualStyleBackColor = True
        '
        'lblAmountMainCur
        '
        Me.lblAmountMainCur.AutoSize = True
        Me.lblAmountMainCur.BackColor = System.Drawing.SystemColors.Control
        Me.lblAmountMainCur.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblAmountMainCur.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblAmountMainCur.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.lblAmountMainCur.Location = New System.Drawing.Point(7, 11)
        Me.lblAmountMainCur.Name = "lblAmountMainCur"
        Me.lblAmountMainCur.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblAmountMainCur.Size = New System.Drawing.Size(104, 16)
        Me.lblAmountMainCur.TabIndex = 36
        Me.lblAmountMainCur.Text = "AmountMainCurr"
        Me.lblAmountMainCur.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.lblAmountMainCur.Visible = False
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
        Me.cmdOK.TabIndex = 30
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
        Me.cmdCancel.Location = New System.Drawing.Point(629, 480)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdCancel.Size = New System.Drawing.Size(80, 27)
        Me.cmdCancel.TabIndex = 31
        Me.cmdCancel.Text = "cmdCancel"
        Me.cmdCancel.UseVisualStyleBackColor = True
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
        Me.cmdHelp.TabIndex = 32
        Me.cmdHelp.Text = "cmdHelp"
        Me.cmdHelp.UseVisualStyleBackColor = True
        '
        'fraId
        '
        Me.fraId.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.fraId.BackColor = System.Drawing.SystemColors.Control
        Me.fraId.Controls.Add(Me.lblB2BValue)
        Me.fraId.Controls.Add(Me.lblB2B)
        Me.fraId.Controls.Add(Me.picPay)
        Me.fraId.Controls.Add(Me.lblCode)
        Me.fraId.Controls.Add(Me.lblCodeValue)
        Me.fraId.Controls.Add(Me.lblClient)
        Me.fraId.Controls.Add(Me.lblClientValue)
        Me.fraId.Controls.Add(Me.lblInternalStatus)
        Me.fraId.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraId.Location = New System.Drawing.Point(12, 0)
        Me.fraId.Name = "fraId"
        Me.fraId.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraId.Size = New System.Drawing.Size(783, 61)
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
        Me.lblB2BValue.Location = New System.Drawing.Point(144, 37)
        Me.lblB2BValue.Name = "lblB2BValue"
        Me.lblB2BValue.Size = New System.Drawing.Size(96, 16)
        Me.lblB2BValue.TabIndex = 8
        Me.lblB2BValue.Text = "lblB2BValue"
        '
        'lblB2B
        '
        Me.lblB2B.AutoSize = True
        Me.lblB2B.Location = New System.Drawing.Point(31, 37)
        Me.lblB2B.Name = "lblB2B"
        Me.lblB2B.Size = New System.Drawing.Size(34, 16)
        Me.lblB2B.TabIndex = 7
        Me.lblB2B.Text = "B2B:"
        '
        'picPay
        '
        Me.picPay.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.picPay.BackColor = System.Drawing.SystemColors.Control
        Me.picPay.Cursor = System.Windows.Forms.Cursors.Default
        Me.picPay.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.picPay.ForeColor = System.Drawing.SystemColors.WindowText
        Me.picPay.Image = CType(resources.GetObject("picPay.Image"), System.Drawing.Image)
        Me.picPay.Location = New System.Drawing.Point(744, 20)
        Me.picPay.Name = "picPay"
        Me.picPay.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.picPay.Size = New System.Drawing.Size(33, 33)
        Me.picPay.TabIndex = 6
        Me.picPay.TabStop = False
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
        'lblCodeValue
        '
        Me.lblCodeValue.AutoSize = True
        Me.lblCodeValue.BackColor = System.Drawing.SystemColors.Control
        Me.lblCodeValue.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCodeValue.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCodeValue.ForeColor = System.Drawing.Color.Blue
        Me.lblCodeValue.Location = New System.Drawing.Point(78, 20)
        Me.lblCodeValue.Name = "lblCodeValue"
        Me.lblCodeValue.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblCodeValue.Size = New System.Drawing.Size(104, 16)
        Me.lblCodeValue.TabIndex = 2
        Me.lblCodeValue.Text = "lblCodeValue"
        '
        'lblClient
        '
        Me.lblClient.AutoSize = True
        Me.lblClient.BackColor = System.Drawing.SystemColors.Control
        Me.lblClient.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblClient.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblClient.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblClient.Location = New System.Drawing.Point(297, 20)
        Me.lblClient.Name = "lblClient"
        Me.lblClient.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblClient.Size = New System.Drawing.Size(49, 16)
        Me.lblClient.TabIndex = 4
        Me.lblClient.Text = "Client :"
        '
        'lblClientValue
        '
        Me.lblClientValue.AutoSize = True
        Me.lblClientValue.BackColor = System.Drawing.SystemColors.Control
        Me.lblClientValue.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblClientValue.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblClientValue.ForeColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.lblClientValue.Location = New System.Drawing.Point(345, 20)
        Me.lblClientValue.Name = "lblClientValue"
        Me.lblClientValue.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblClientValue.Size = New System.Drawing.Size(120, 16)
        Me.lblClientValue.TabIndex = 5
        Me.lblClientValue.Text = "lblClientValue"
        '
        'lblInternalStatus
        '
        Me.lblInternalStatus.AutoSize = True
        Me.lblInternalStatus.BackColor = System.Drawing.SystemColors.Control
        Me.lblInternalStatus.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblInternalStatus.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblInternalStatus.ForeColor = System.Drawing.Color.Blue
        Me.lblInternalStatus.Location = New System.Drawing.Point(555, 37)
        Me.lblInternalStatus.Name = "lblInternalStatus"
        Me.lblInternalStatus.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblInternalStatus.Size = New System.Drawing.Size(144, 16)
        Me.lblInternalStatus.TabIndex = 3
        Me.lblInternalStatus.Text = "lblInternalStatus"
        Me.lblInternalStatus.Visible = False
        '
        'mdiPaymentOrder
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 16)
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(807, 519)
        Me.Controls.Add(Me.fraPayment)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdHelp)
        Me.Controls.Add(Me.fraId)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(3, 22)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(815, 553)
        Me.Name = "mdiPaymentOrder"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "mdiPaymentOrder"
        Me.fraPayment.ResumeLayout(False)
        Me.TableLayoutPanel3.ResumeLayout(False)
        Me.Panel7.ResumeLayout(False)
        Me.Panel7.PerformLayout()
        CType(Me.mskRef, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TableLayoutPanel2.ResumeLayout(False)
        Me.Panel3.ResumeLayout(False)
        Me.Panel3.PerformLayout()
        CType(Me.GcboPayType, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel4.ResumeLayout(False)
        Me.Panel4.PerformLayout()
        CType(Me.GcboCurrency, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel5.ResumeLayout(False)
        Me.Panel5.PerformLayout()
        Me.fraCancel.ResumeLayout(False)
        Me.fraCancel.PerformLayout()
        CType(Me.mskCancelDate, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GcboReason, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.mskEncashDate, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel6.ResumeLayout(False)
        Me.Panel6.PerformLayout()
        CType(Me.mskPayDate, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.mskEndDate, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        CType(Me.mskAmount, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel8.ResumeLayout(False)
        Me.Panel8.PerformLayout()
        Me.fraId.ResumeLayout(False)
        Me.fraId.PerformLayout()
        CType(Me.picPay, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
	Public WithEvents mskComment As System.Windows.Forms.TextBox
	Public WithEvents mskCancelDate As GXMask.GMask
    Public WithEvents GcboReason As GXCombo.GCombo
	Public WithEvents lblCancelDate As System.Windows.Forms.Label
	Public WithEvents lblReason As System.Windows.Forms.Label
	Public WithEvents fraCancel As System.Windows.Forms.GroupBox
	Public WithEvents cmdMinus As System.Windows.Forms.Button
	Public WithEvents cmdPlus As System.Windows.Forms.Button
	Public WithEvents mskPayDate As GXMask.GMask
	Public WithEvents mskEncashDate As GXMask.GMask
	Public WithEvents mskEndDate As GXMask.GMask
	Public WithEvents GcboPayType As GXComboBox.GComboBox
	Public WithEvents GcboCurrency As GXComboBox.GComboBox
	Public WithEvents mskRef As GXMask.GMask
	Public WithEvents mskAmount As GXNumeric.GNumeric
	Public WithEvents lblAmountMainCur As System.Windows.Forms.Label
	Public WithEvents lblAmount As System.Windows.Forms.Label
	Public WithEvents lblCurrency As System.Windows.Forms.Label
	Public WithEvents lblPayType As System.Windows.Forms.Label
	Public WithEvents lblComment As System.Windows.Forms.Label
	Public WithEvents lblExternalRef As System.Windows.Forms.Label
	Public WithEvents lblEndDate As System.Windows.Forms.Label
	Public WithEvents lblPayDate As System.Windows.Forms.Label
	Public WithEvents lblCreateDate As System.Windows.Forms.Label
	Public WithEvents lblCreateDateValue As System.Windows.Forms.Label
	Public WithEvents lblEncashDate As System.Windows.Forms.Label
	Public WithEvents fraPayment As System.Windows.Forms.GroupBox
	Public WithEvents cmdOK As System.Windows.Forms.Button
	Public WithEvents cmdCancel As System.Windows.Forms.Button
	Public WithEvents cmdHelp As System.Windows.Forms.Button
    Public WithEvents picPay As System.Windows.Forms.PictureBox
    Public WithEvents lblCode As System.Windows.Forms.Label
	Public WithEvents lblCodeValue As System.Windows.Forms.Label
	Public WithEvents lblClient As System.Windows.Forms.Label
    Public WithEvents lblClientValue As System.Windows.Forms.Label
    Public WithEvents lblInternalStatus As System.Windows.Forms.Label
	Friend WithEvents lblB2B As System.Windows.Forms.Label
	Friend WithEvents lblB2BValue As System.Windows.Forms.Label
	Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
	Friend WithEvents Panel1 As System.Windows.Forms.Panel
	Friend WithEvents Panel2 As System.Windows.Forms.Panel
	Friend WithEvents TableLayoutPanel2 As System.Windows.Forms.TableLayoutPanel
	Friend WithEvents Panel3 As System.Windows.Forms.Panel
	Friend WithEvents Panel4 As System.Windows.Forms.Panel
	Friend WithEvents Panel5 As System.Windows.Forms.Panel
	Friend WithEvents Panel6 As System.Windows.Forms.Panel
	Friend WithEvents TableLayoutPanel3 As System.Windows.Forms.TableLayoutPanel
	Friend WithEvents Panel7 As System.Windows.Forms.Panel
	Friend WithEvents Panel8 As System.Windows.Forms.Panel
	Public WithEvents fraId As System.Windows.Forms.GroupBox
#End Region
End Class
