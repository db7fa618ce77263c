<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmOrderList
    Inherits System.Windows.Forms.Form

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    Public ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents cmdClean As System.Windows.Forms.Button
    Public WithEvents cmdList As System.Windows.Forms.Button
    Public WithEvents GcboStatus As GXCombo.GCombo
    Public WithEvents GEcboSendToHome As GXECombo.GECombo
    Public WithEvents mskClientCode As GXMask.GMask
    Public WithEvents mskClientName As GXMask.GMask
    Public WithEvents mskOrderDate As GXMask.GMask
    Public WithEvents GEcboOrderCrit As GXECombo.GECombo
    Public WithEvents mskOrderCode As GXMask.GMask
    Public WithEvents GEcboBeforeCrit As GXECombo.GECombo
    Public WithEvents mskBeforeDate As GXMask.GMask
    Public WithEvents GcboSaleCDM As GXCombo.GCombo
    Public WithEvents lblName As System.Windows.Forms.Label
    Public WithEvents lblOrderCode As System.Windows.Forms.Label
    Public WithEvents lblOrderRoot As System.Windows.Forms.Label
    Public WithEvents lblSaleCDM As System.Windows.Forms.Label
    Public WithEvents lblOrder As System.Windows.Forms.Label
    Public WithEvents lblBefore As System.Windows.Forms.Label
    Public WithEvents lblClient As System.Windows.Forms.Label
    Public WithEvents fraSel As System.Windows.Forms.Panel
    Public WithEvents GSelLimit As GXSelector.GSelector
    Public WithEvents lblAdvanced As System.Windows.Forms.Label
    Public WithEvents fraSelect As System.Windows.Forms.GroupBox
    Public WithEvents cmdPayment As System.Windows.Forms.Button
    Public WithEvents cmdBalance As System.Windows.Forms.Button
    Public WithEvents optArchive As System.Windows.Forms.RadioButton
    Public WithEvents optEdit As System.Windows.Forms.RadioButton
    Public WithEvents optCancel As System.Windows.Forms.RadioButton
    Public WithEvents optCurrent As System.Windows.Forms.RadioButton
    Public WithEvents cmdPrint As System.Windows.Forms.Button
    Public WithEvents cmdDelete As System.Windows.Forms.Button
    Public WithEvents cmdNew As System.Windows.Forms.Button
    Public WithEvents cmdClose As System.Windows.Forms.Button
    Public WithEvents cmdOpen As System.Windows.Forms.Button
    Public WithEvents TDBGrid1 As C1.Win.C1TrueDBGrid.C1TrueDBGrid
    Public WithEvents cmdEdit As System.Windows.Forms.Button
    Public WithEvents lblTurnoverValue As System.Windows.Forms.Label
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents TableLayoutPanel2 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents TableLayoutPanel3 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents TableLayoutPanel4 As System.Windows.Forms.TableLayoutPanel
    Public WithEvents optOrder As System.Windows.Forms.RadioButton
    Public WithEvents OptQuote As System.Windows.Forms.RadioButton
    Public WithEvents lblTurnover As System.Windows.Forms.Label
    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
    Me.components = New System.ComponentModel.Container()
    Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmOrderList))
    Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
    Me.fraSelect = New System.Windows.Forms.GroupBox()
    Me.cmdClean = New System.Windows.Forms.Button()
    Me.cmdList = New System.Windows.Forms.Button()
    Me.fraSel = New System.Windows.Forms.Panel()
    Me.TableLayoutPanel3 = New System.Windows.Forms.TableLayoutPanel()
    Me.Panel3 = New System.Windows.Forms.Panel()
    Me.mskClientName = New GXMask.GMask()
    Me.lblName = New System.Windows.Forms.Label()
    Me.GEcboSendToHome = New GXECombo.GECombo()
    Me.TableLayoutPanel2 = New System.Windows.Forms.TableLayoutPanel()
    Me.Panel1 = New System.Windows.Forms.Panel()
    Me.mskOrderCode = New GXMask.GMask()
    Me.lblOrderCode = New System.Windows.Forms.Label()
    Me.Panel2 = New System.Windows.Forms.Panel()
    Me.GcboStatus = New GXCombo.GCombo()
    Me.lblOrderRoot = New System.Windows.Forms.Label()
    Me.mskClientCode = New GXMask.GMask()
    Me.mskOrderDate = New GXMask.GMask()
    Me.GEcboOrderCrit = New GXECombo.GECombo()
    Me.GEcboBeforeCrit = New GXECombo.GECombo()
    Me.mskBeforeDate = New GXMask.GMask()
    Me.GcboSaleCDM = New GXCombo.GCombo()
    Me.lblSaleCDM = New System.Windows.Forms.Label()
    Me.lblOrder = New System.Windows.Forms.Label()
    Me.lblBefore = New System.Windows.Forms.Label()
    Me.lblClient = New System.Windows.Forms.Label()
    Me.GSelLimit = New GXSelector.GSelector()
    Me.lblAdvanced = New System.Windows.Forms.Label()
    Me.cmdPayment = New System.Windows.Forms.Button()
    Me.cmdBalance = New System.Windows.Forms.Button()
    Me.optArchive = New System.Windows.Forms.RadioButton()
    Me.optEdit = New System.Windows.Forms.RadioButton()
    Me.optCancel = New System.Windows.Forms.RadioButton()
    Me.optCurrent = New System.Windows.Forms.RadioButton()
    Me.cmdPrint = New System.Windows.Forms.Button()
    Me.cmdDelete = New System.Windows.Forms.Button()
    Me.cmdNew = New System.Windows.Forms.Button()
    Me.cmdClose = New System.Windows.Forms.Button()
    Me.cmdOpen = New System.Windows.Forms.Button()
    Me.TDBGrid1 = New C1.Win.C1TrueDBGrid.C1TrueDBGrid()
    Me.cmdEdit = New System.Windows.Forms.Button()
    Me.lblTurnoverValue = New System.Windows.Forms.Label()
    Me.lblTurnover = New System.Windows.Forms.Label()
    Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
    Me.TableLayoutPanel4 = New System.Windows.Forms.TableLayoutPanel()
    Me.optOrder = New System.Windows.Forms.RadioButton()
    Me.OptQuote = New System.Windows.Forms.RadioButton()
    Me.fraSelect.SuspendLayout()
    Me.fraSel.SuspendLayout()
    Me.TableLayoutPanel3.SuspendLayout()
    Me.Panel3.SuspendLayout()
    CType(Me.mskClientName, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.GEcboSendToHome, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.TableLayoutPanel2.SuspendLayout()
    Me.Panel1.SuspendLayout()
    CType(Me.mskOrderCode, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.Panel2.SuspendLayout()
    CType(Me.GcboStatus, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.mskClientCode, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.mskOrderDate, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.GEcboOrderCrit, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.GEcboBeforeCrit, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.mskBeforeDate, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.GcboSaleCDM, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.GSelLimit, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.TDBGrid1, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.TableLayoutPanel1.SuspendLayout()
    Me.TableLayoutPanel4.SuspendLayout()
    Me.SuspendLayout()
    '
    'fraSelect
    '
    Me.fraSelect.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.fraSelect.BackColor = System.Drawing.SystemColors.Control
    Me.fraSelect.Controls.Add(Me.cmdClean)
    Me.fraSelect.Controls.Add(Me.cmdList)
    Me.fraSelect.Controls.Add(Me.fraSel)
    Me.fraSelect.Controls.Add(Me.GSelLimit)
    Me.fraSelect.Controls.Add(Me.lblAdvanced)
    Me.fraSelect.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.fraSelect.Location = New System.Drawing.Point(7, 0)
    Me.fraSelect.Name = "fraSelect"
    Me.fraSelect.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.fraSelect.Size = New System.Drawing.Size(839, 156)
    Me.fraSelect.TabIndex = 0
    Me.fraSelect.TabStop = False
    Me.fraSelect.Text = "Critères de sélection"
    Me.fraSelect.UseCompatibleTextRendering = True
    '
    'cmdClean
    '
    Me.cmdClean.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.cmdClean.BackColor = System.Drawing.SystemColors.Control
    Me.cmdClean.Cursor = System.Windows.Forms.Cursors.Default
    Me.cmdClean.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.cmdClean.ForeColor = System.Drawing.SystemColors.ControlText
    Me.cmdClean.Location = New System.Drawing.Point(760, 116)
    Me.cmdClean.Name = "cmdClean"
    Me.cmdClean.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.cmdClean.Size = New System.Drawing.Size(73, 22)
    Me.cmdClean.TabIndex = 22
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
    Me.cmdList.Location = New System.Drawing.Point(673, 116)
    Me.cmdList.Name = "cmdList"
    Me.cmdList.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.cmdList.Size = New System.Drawing.Size(73, 22)
    Me.cmdList.TabIndex = 21
    Me.cmdList.Text = "Lister"
    Me.cmdList.UseVisualStyleBackColor = True
    '
    'fraSel
    '
    Me.fraSel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.fraSel.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(128, Byte), Integer))
    Me.fraSel.Controls.Add(Me.TableLayoutPanel3)
    Me.fraSel.Controls.Add(Me.TableLayoutPanel2)
    Me.fraSel.Controls.Add(Me.mskClientCode)
    Me.fraSel.Controls.Add(Me.mskOrderDate)
    Me.fraSel.Controls.Add(Me.GEcboOrderCrit)
    Me.fraSel.Controls.Add(Me.GEcboBeforeCrit)
    Me.fraSel.Controls.Add(Me.mskBeforeDate)
    Me.fraSel.Controls.Add(Me.GcboSaleCDM)
    Me.fraSel.Controls.Add(Me.lblSaleCDM)
    Me.fraSel.Controls.Add(Me.lblOrder)
    Me.fraSel.Controls.Add(Me.lblBefore)
    Me.fraSel.Controls.Add(Me.lblClient)
    Me.fraSel.Cursor = System.Windows.Forms.Cursors.Default
    Me.fraSel.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.fraSel.ForeColor = System.Drawing.SystemColors.ControlText
    Me.fraSel.Location = New System.Drawing.Point(4, 12)
    Me.fraSel.Name = "fraSel"
    Me.fraSel.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.fraSel.Size = New System.Drawing.Size(833, 98)
    Me.fraSel.TabIndex = 1
    '
    'TableLayoutPanel3
    '
    Me.TableLayoutPanel3.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.TableLayoutPanel3.ColumnCount = 2
    Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 69.05901!))
    Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 30.94099!))
    Me.TableLayoutPanel3.Controls.Add(Me.Panel3, 0, 0)
    Me.TableLayoutPanel3.Controls.Add(Me.GEcboSendToHome, 1, 0)
    Me.TableLayoutPanel3.Location = New System.Drawing.Point(208, 61)
    Me.TableLayoutPanel3.Name = "TableLayoutPanel3"
    Me.TableLayoutPanel3.RowCount = 1
    Me.TableLayoutPanel3.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
    Me.TableLayoutPanel3.Size = New System.Drawing.Size(618, 30)
    Me.TableLayoutPanel3.TabIndex = 39
    '
    'Panel3
    '
    Me.Panel3.Controls.Add(Me.mskClientName)
    Me.Panel3.Controls.Add(Me.lblName)
    Me.Panel3.Dock = System.Windows.Forms.DockStyle.Fill
    Me.Panel3.Location = New System.Drawing.Point(3, 3)
    Me.Panel3.Name = "Panel3"
    Me.Panel3.Size = New System.Drawing.Size(420, 24)
    Me.Panel3.TabIndex = 0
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
    Me.mskClientName.Location = New System.Drawing.Point(43, 1)
    Me.mskClientName.Mask = Nothing
    Me.mskClientName.MaxLength = CType(0, Short)
    Me.mskClientName.Name = "mskClientName"
    Me.mskClientName.PasswordChar = ""
    Me.mskClientName.PromptInclude = False
    Me.mskClientName.Size = New System.Drawing.Size(374, 20)
    Me.mskClientName.TabIndex = 17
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
    Me.lblName.Location = New System.Drawing.Point(3, 5)
    Me.lblName.Name = "lblName"
    Me.lblName.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.lblName.Size = New System.Drawing.Size(35, 13)
    Me.lblName.TabIndex = 16
    Me.lblName.Text = "Nom :"
    '
    'GEcboSendToHome
    '
    Me.GEcboSendToHome.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.GEcboSendToHome.BoundText = ""
    Me.GEcboSendToHome.DatabaseName = Nothing
    Me.GEcboSendToHome.Domain = "0"
    Me.GEcboSendToHome.EmptyAllowed = True
    Me.GEcboSendToHome.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.GEcboSendToHome.FontSize = 8
    Me.GEcboSendToHome.GEnabled = True
    Me.GEcboSendToHome.Language = Nothing
    Me.GEcboSendToHome.Location = New System.Drawing.Point(429, 4)
    Me.GEcboSendToHome.Name = "GEcboSendToHome"
    Me.GEcboSendToHome.Size = New System.Drawing.Size(186, 22)
    Me.GEcboSendToHome.TabIndex = 18
    '
    'TableLayoutPanel2
    '
    Me.TableLayoutPanel2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.TableLayoutPanel2.ColumnCount = 2
    Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 52.0!))
    Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 48.0!))
    Me.TableLayoutPanel2.Controls.Add(Me.Panel1, 0, 0)
    Me.TableLayoutPanel2.Controls.Add(Me.Panel2, 1, 0)
    Me.TableLayoutPanel2.Location = New System.Drawing.Point(256, 0)
    Me.TableLayoutPanel2.Name = "TableLayoutPanel2"
    Me.TableLayoutPanel2.RowCount = 1
    Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
    Me.TableLayoutPanel2.Size = New System.Drawing.Size(573, 33)
    Me.TableLayoutPanel2.TabIndex = 39
    '
    'Panel1
    '
    Me.Panel1.Controls.Add(Me.mskOrderCode)
    Me.Panel1.Controls.Add(Me.lblOrderCode)
    Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
    Me.Panel1.Location = New System.Drawing.Point(3, 3)
    Me.Panel1.Name = "Panel1"
    Me.Panel1.Size = New System.Drawing.Size(291, 27)
    Me.Panel1.TabIndex = 0
    '
    'mskOrderCode
    '
    Me.mskOrderCode.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.mskOrderCode.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
    Me.mskOrderCode.BorderStyle = CType(1, Short)
    Me.mskOrderCode.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.mskOrderCode.FontBold = False
    Me.mskOrderCode.FontSize = CType(8, Short)
    Me.mskOrderCode.GEnabled = True
    Me.mskOrderCode.Location = New System.Drawing.Point(38, 4)
    Me.mskOrderCode.Mask = Nothing
    Me.mskOrderCode.MaxLength = CType(14, Short)
    Me.mskOrderCode.Name = "mskOrderCode"
    Me.mskOrderCode.PasswordChar = ""
    Me.mskOrderCode.PromptInclude = False
    Me.mskOrderCode.Size = New System.Drawing.Size(250, 20)
    Me.mskOrderCode.TabIndex = 6
    Me.mskOrderCode.UpperLower = True
    '
    'lblOrderCode
    '
    Me.lblOrderCode.Anchor = System.Windows.Forms.AnchorStyles.Left
    Me.lblOrderCode.AutoSize = True
    Me.lblOrderCode.BackColor = System.Drawing.SystemColors.Control
    Me.lblOrderCode.Cursor = System.Windows.Forms.Cursors.Default
    Me.lblOrderCode.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.lblOrderCode.ForeColor = System.Drawing.SystemColors.ControlText
    Me.lblOrderCode.Location = New System.Drawing.Point(6, 8)
    Me.lblOrderCode.Name = "lblOrderCode"
    Me.lblOrderCode.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.lblOrderCode.Size = New System.Drawing.Size(26, 13)
    Me.lblOrderCode.TabIndex = 5
    Me.lblOrderCode.Text = "N° :"
    '
    'Panel2
    '
    Me.Panel2.Controls.Add(Me.GcboStatus)
    Me.Panel2.Controls.Add(Me.lblOrderRoot)
    Me.Panel2.Dock = System.Windows.Forms.DockStyle.Fill
    Me.Panel2.Location = New System.Drawing.Point(300, 3)
    Me.Panel2.Name = "Panel2"
    Me.Panel2.Size = New System.Drawing.Size(270, 27)
    Me.Panel2.TabIndex = 1
    '
    'GcboStatus
    '
    Me.GcboStatus.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.GcboStatus.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
    Me.GcboStatus.BoundColumn = Nothing
    Me.GcboStatus.BoundText = ""
    Me.GcboStatus.DSN = Nothing
    Me.GcboStatus.FontSize = CType(8, Short)
    Me.GcboStatus.GEnabled = True
    Me.GcboStatus.ListField = Nothing
    Me.GcboStatus.Location = New System.Drawing.Point(59, 2)
    Me.GcboStatus.Mask = Nothing
    Me.GcboStatus.MaxLength = CType(0, Short)
    Me.GcboStatus.Name = "GcboStatus"
    Me.GcboStatus.SelectedIndex = -1
    Me.GcboStatus.Size = New System.Drawing.Size(209, 22)
    Me.GcboStatus.SQL = Nothing
    Me.GcboStatus.TabIndex = 8
    Me.GcboStatus.Tabul = True
    Me.GcboStatus.TextProportion = 0.16R
    Me.GcboStatus.UpperLower = True
    Me.GcboStatus.VisibleText = False
    '
    'lblOrderRoot
    '
    Me.lblOrderRoot.Anchor = System.Windows.Forms.AnchorStyles.Left
    Me.lblOrderRoot.AutoSize = True
    Me.lblOrderRoot.BackColor = System.Drawing.SystemColors.Control
    Me.lblOrderRoot.Cursor = System.Windows.Forms.Cursors.Default
    Me.lblOrderRoot.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.lblOrderRoot.ForeColor = System.Drawing.SystemColors.ControlText
    Me.lblOrderRoot.Location = New System.Drawing.Point(5, 7)
    Me.lblOrderRoot.Name = "lblOrderRoot"
    Me.lblOrderRoot.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.lblOrderRoot.Size = New System.Drawing.Size(40, 13)
    Me.lblOrderRoot.TabIndex = 7
    Me.lblOrderRoot.Text = "Rejet :"
    '
    'mskClientCode
    '
    Me.mskClientCode.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer))
    Me.mskClientCode.BorderStyle = CType(1, Short)
    Me.mskClientCode.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.mskClientCode.FontBold = False
    Me.mskClientCode.FontSize = CType(8, Short)
    Me.mskClientCode.GEnabled = True
    Me.mskClientCode.Location = New System.Drawing.Point(98, 65)
    Me.mskClientCode.Mask = Nothing
    Me.mskClientCode.MaxLength = CType(9, Short)
    Me.mskClientCode.Name = "mskClientCode"
    Me.mskClientCode.PasswordChar = ""
    Me.mskClientCode.PromptInclude = False
    Me.mskClientCode.Size = New System.Drawing.Size(102, 20)
    Me.mskClientCode.TabIndex = 15
    Me.mskClientCode.UpperLower = True
    '
    'mskOrderDate
    '
    Me.mskOrderDate.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
    Me.mskOrderDate.BorderStyle = CType(1, Short)
    Me.mskOrderDate.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.mskOrderDate.FontBold = False
    Me.mskOrderDate.FontSize = CType(8, Short)
    Me.mskOrderDate.GEnabled = True
    Me.mskOrderDate.Location = New System.Drawing.Point(145, 6)
    Me.mskOrderDate.Mask = "##/##/####"
    Me.mskOrderDate.MaxLength = CType(0, Short)
    Me.mskOrderDate.Name = "mskOrderDate"
    Me.mskOrderDate.PasswordChar = ""
    Me.mskOrderDate.PromptInclude = True
    Me.mskOrderDate.Size = New System.Drawing.Size(103, 20)
    Me.mskOrderDate.TabIndex = 4
    Me.mskOrderDate.UpperLower = True
    '
    'GEcboOrderCrit
    '
    Me.GEcboOrderCrit.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
    Me.GEcboOrderCrit.BoundText = ""
    Me.GEcboOrderCrit.DatabaseName = Nothing
    Me.GEcboOrderCrit.Domain = "0"
    Me.GEcboOrderCrit.EmptyAllowed = False
    Me.GEcboOrderCrit.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.GEcboOrderCrit.FontSize = 8
    Me.GEcboOrderCrit.GEnabled = True
    Me.GEcboOrderCrit.Language = Nothing
    Me.GEcboOrderCrit.Location = New System.Drawing.Point(98, 5)
    Me.GEcboOrderCrit.Name = "GEcboOrderCrit"
    Me.GEcboOrderCrit.Size = New System.Drawing.Size(40, 22)
    Me.GEcboOrderCrit.TabIndex = 3
    '
    'GEcboBeforeCrit
    '
    Me.GEcboBeforeCrit.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
    Me.GEcboBeforeCrit.BoundText = ""
    Me.GEcboBeforeCrit.DatabaseName = Nothing
    Me.GEcboBeforeCrit.Domain = "0"
    Me.GEcboBeforeCrit.EmptyAllowed = False
    Me.GEcboBeforeCrit.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.GEcboBeforeCrit.FontSize = 8
    Me.GEcboBeforeCrit.GEnabled = True
    Me.GEcboBeforeCrit.Language = Nothing
    Me.GEcboBeforeCrit.Location = New System.Drawing.Point(98, 35)
    Me.GEcboBeforeCrit.Name = "GEcboBeforeCrit"
    Me.GEcboBeforeCrit.Size = New System.Drawing.Size(40, 22)
    Me.GEcboBeforeCrit.TabIndex = 10
    '
    'mskBeforeDate
    '
    Me.mskBeforeDate.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
    Me.mskBeforeDate.BorderStyle = CType(1, Short)
    Me.mskBeforeDate.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.mskBeforeDate.FontBold = False
    Me.mskBeforeDate.FontSize = CType(8, Short)
    Me.mskBeforeDate.GEnabled = True
    Me.mskBeforeDate.Location = New System.Drawing.Point(145, 36)
    Me.mskBeforeDate.Mask = "##/##/####"
    Me.mskBeforeDate.MaxLength = CType(0, Short)
    Me.mskBeforeDate.Name = "mskBeforeDate"
    Me.mskBeforeDate.PasswordChar = ""
    Me.mskBeforeDate.PromptInclude = True
    Me.mskBeforeDate.Size = New System.Drawing.Size(103, 20)
    Me.mskBeforeDate.TabIndex = 11
    Me.mskBeforeDate.UpperLower = True
    '
    'GcboSaleCDM
    '
    Me.GcboSaleCDM.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.GcboSaleCDM.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
    Me.GcboSaleCDM.BoundColumn = Nothing
    Me.GcboSaleCDM.BoundText = ""
    Me.GcboSaleCDM.DSN = Nothing
    Me.GcboSaleCDM.FontSize = CType(8, Short)
    Me.GcboSaleCDM.GEnabled = True
    Me.GcboSaleCDM.ListField = Nothing
    Me.GcboSaleCDM.Location = New System.Drawing.Point(346, 35)
    Me.GcboSaleCDM.Mask = Nothing
    Me.GcboSaleCDM.MaxLength = CType(0, Short)
    Me.GcboSaleCDM.Name = "GcboSaleCDM"
    Me.GcboSaleCDM.SelectedIndex = -1
    Me.GcboSaleCDM.Size = New System.Drawing.Size(478, 22)
    Me.GcboSaleCDM.SQL = Nothing
    Me.GcboSaleCDM.TabIndex = 13
    Me.GcboSaleCDM.Tabul = True
    Me.GcboSaleCDM.TextProportion = 0.2R
    Me.GcboSaleCDM.UpperLower = False
    Me.GcboSaleCDM.VisibleText = True
    '
    'lblSaleCDM
    '
    Me.lblSaleCDM.AutoSize = True
    Me.lblSaleCDM.BackColor = System.Drawing.SystemColors.Control
    Me.lblSaleCDM.Cursor = System.Windows.Forms.Cursors.Default
    Me.lblSaleCDM.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.lblSaleCDM.ForeColor = System.Drawing.SystemColors.ControlText
    Me.lblSaleCDM.Location = New System.Drawing.Point(256, 40)
    Me.lblSaleCDM.Name = "lblSaleCDM"
    Me.lblSaleCDM.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.lblSaleCDM.Size = New System.Drawing.Size(84, 13)
    Me.lblSaleCDM.TabIndex = 12
    Me.lblSaleCDM.Text = "Point de vente :"
    '
    'lblOrder
    '
    Me.lblOrder.AutoSize = True
    Me.lblOrder.BackColor = System.Drawing.SystemColors.Control
    Me.lblOrder.Cursor = System.Windows.Forms.Cursors.Default
    Me.lblOrder.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.lblOrder.ForeColor = System.Drawing.SystemColors.ControlText
    Me.lblOrder.Location = New System.Drawing.Point(3, 11)
    Me.lblOrder.Name = "lblOrder"
    Me.lblOrder.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.lblOrder.Size = New System.Drawing.Size(77, 13)
    Me.lblOrder.TabIndex = 2
    Me.lblOrder.Text = "Commande :"
    '
    'lblBefore
    '
    Me.lblBefore.AutoSize = True
    Me.lblBefore.BackColor = System.Drawing.SystemColors.Control
    Me.lblBefore.Cursor = System.Windows.Forms.Cursors.Default
    Me.lblBefore.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.lblBefore.ForeColor = System.Drawing.SystemColors.ControlText
    Me.lblBefore.Location = New System.Drawing.Point(3, 40)
    Me.lblBefore.Name = "lblBefore"
    Me.lblBefore.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.lblBefore.Size = New System.Drawing.Size(53, 13)
    Me.lblBefore.TabIndex = 9
    Me.lblBefore.Text = "Retrait :"
    '
    'lblClient
    '
    Me.lblClient.AutoSize = True
    Me.lblClient.BackColor = System.Drawing.SystemColors.Control
    Me.lblClient.Cursor = System.Windows.Forms.Cursors.Default
    Me.lblClient.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.lblClient.ForeColor = System.Drawing.SystemColors.ControlText
    Me.lblClient.Location = New System.Drawing.Point(3, 69)
    Me.lblClient.Name = "lblClient"
    Me.lblClient.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.lblClient.Size = New System.Drawing.Size(45, 13)
    Me.lblClient.TabIndex = 14
    Me.lblClient.Text = "Client :"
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
    Me.GSelLimit.ButtonProportion = 10.0R
    Me.GSelLimit.ButtonVisible = True
    Me.GSelLimit.Code = ""
    Me.GSelLimit.CodeField = Nothing
    Me.GSelLimit.CodeProportion = 19.0R
    Me.GSelLimit.CodeUpperLower = False
    Me.GSelLimit.CodeVisible = True
    Me.GSelLimit.DSN = Nothing
    Me.GSelLimit.LabelField = Nothing
    Me.GSelLimit.Location = New System.Drawing.Point(102, 116)
    Me.GSelLimit.Mask = Nothing
    Me.GSelLimit.MaxLength = CType(5, Short)
    Me.GSelLimit.Name = "GSelLimit"
    Me.GSelLimit.Size = New System.Drawing.Size(466, 22)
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
    Me.lblAdvanced.Location = New System.Drawing.Point(7, 121)
    Me.lblAdvanced.Name = "lblAdvanced"
    Me.lblAdvanced.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.lblAdvanced.Size = New System.Drawing.Size(95, 13)
    Me.lblAdvanced.TabIndex = 19
    Me.lblAdvanced.Text = "Critères avancés :"
    '
    'cmdPayment
    '
    Me.cmdPayment.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.cmdPayment.BackColor = System.Drawing.SystemColors.Control
    Me.cmdPayment.Cursor = System.Windows.Forms.Cursors.Default
    Me.cmdPayment.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.cmdPayment.ForeColor = System.Drawing.SystemColors.ControlText
    Me.cmdPayment.Image = CType(resources.GetObject("cmdPayment.Image"), System.Drawing.Image)
    Me.cmdPayment.Location = New System.Drawing.Point(455, 553)
    Me.cmdPayment.Name = "cmdPayment"
    Me.cmdPayment.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.cmdPayment.Size = New System.Drawing.Size(50, 27)
    Me.cmdPayment.TabIndex = 37
    Me.cmdPayment.TextAlign = System.Drawing.ContentAlignment.BottomCenter
    Me.cmdPayment.UseVisualStyleBackColor = True
    '
    'cmdBalance
    '
    Me.cmdBalance.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.cmdBalance.BackColor = System.Drawing.SystemColors.Control
    Me.cmdBalance.Cursor = System.Windows.Forms.Cursors.Default
    Me.cmdBalance.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.cmdBalance.ForeColor = System.Drawing.SystemColors.ControlText
    Me.cmdBalance.Image = CType(resources.GetObject("cmdBalance.Image"), System.Drawing.Image)
    Me.cmdBalance.Location = New System.Drawing.Point(511, 553)
    Me.cmdBalance.Name = "cmdBalance"
    Me.cmdBalance.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.cmdBalance.Size = New System.Drawing.Size(50, 27)
    Me.cmdBalance.TabIndex = 36
    Me.cmdBalance.TextAlign = System.Drawing.ContentAlignment.BottomCenter
    Me.cmdBalance.UseVisualStyleBackColor = True
    '
    'optArchive
    '
    Me.optArchive.Anchor = System.Windows.Forms.AnchorStyles.Left
    Me.optArchive.BackColor = System.Drawing.SystemColors.Control
    Me.optArchive.Cursor = System.Windows.Forms.Cursors.Default
    Me.optArchive.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.optArchive.ForeColor = System.Drawing.SystemColors.ControlText
    Me.optArchive.Location = New System.Drawing.Point(630, 3)
    Me.optArchive.Name = "optArchive"
    Me.optArchive.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.optArchive.Size = New System.Drawing.Size(139, 23)
    Me.optArchive.TabIndex = 26
    Me.optArchive.TabStop = True
    Me.optArchive.Text = "Archivée(s)"
    Me.optArchive.UseVisualStyleBackColor = False
    '
    'optEdit
    '
    Me.optEdit.Anchor = System.Windows.Forms.AnchorStyles.Left
    Me.optEdit.BackColor = System.Drawing.SystemColors.Control
    Me.optEdit.Cursor = System.Windows.Forms.Cursors.Default
    Me.optEdit.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.optEdit.ForeColor = System.Drawing.SystemColors.ControlText
    Me.optEdit.Location = New System.Drawing.Point(212, 3)
    Me.optEdit.Name = "optEdit"
    Me.optEdit.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.optEdit.Size = New System.Drawing.Size(139, 23)
    Me.optEdit.TabIndex = 24
    Me.optEdit.TabStop = True
    Me.optEdit.Text = "Editée(s)"
    Me.optEdit.UseVisualStyleBackColor = False
    '
    'optCancel
    '
    Me.optCancel.Anchor = System.Windows.Forms.AnchorStyles.Left
    Me.optCancel.BackColor = System.Drawing.SystemColors.Control
    Me.optCancel.Cursor = System.Windows.Forms.Cursors.Default
    Me.optCancel.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.optCancel.ForeColor = System.Drawing.SystemColors.ControlText
    Me.optCancel.Location = New System.Drawing.Point(421, 3)
    Me.optCancel.Name = "optCancel"
    Me.optCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.optCancel.Size = New System.Drawing.Size(139, 23)
    Me.optCancel.TabIndex = 25
    Me.optCancel.TabStop = True
    Me.optCancel.Text = "Annulée(s)"
    Me.optCancel.UseVisualStyleBackColor = False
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
    Me.optCurrent.Size = New System.Drawing.Size(133, 23)
    Me.optCurrent.TabIndex = 23
    Me.optCurrent.TabStop = True
    Me.optCurrent.Text = "Courante(s)"
    Me.optCurrent.UseVisualStyleBackColor = False
    '
    'cmdPrint
    '
    Me.cmdPrint.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.cmdPrint.BackColor = System.Drawing.SystemColors.Control
    Me.cmdPrint.Cursor = System.Windows.Forms.Cursors.Default
    Me.cmdPrint.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.cmdPrint.ForeColor = System.Drawing.SystemColors.ControlText
    Me.cmdPrint.Location = New System.Drawing.Point(662, 553)
    Me.cmdPrint.Name = "cmdPrint"
    Me.cmdPrint.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.cmdPrint.Size = New System.Drawing.Size(89, 27)
    Me.cmdPrint.TabIndex = 32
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
    Me.cmdDelete.Location = New System.Drawing.Point(567, 553)
    Me.cmdDelete.Name = "cmdDelete"
    Me.cmdDelete.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.cmdDelete.Size = New System.Drawing.Size(89, 27)
    Me.cmdDelete.TabIndex = 31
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
    Me.cmdNew.Location = New System.Drawing.Point(263, 553)
    Me.cmdNew.Name = "cmdNew"
    Me.cmdNew.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.cmdNew.Size = New System.Drawing.Size(89, 27)
    Me.cmdNew.TabIndex = 29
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
    Me.cmdClose.Location = New System.Drawing.Point(757, 553)
    Me.cmdClose.Name = "cmdClose"
    Me.cmdClose.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.cmdClose.Size = New System.Drawing.Size(89, 27)
    Me.cmdClose.TabIndex = 33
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
    Me.cmdOpen.Location = New System.Drawing.Point(168, 553)
    Me.cmdOpen.Name = "cmdOpen"
    Me.cmdOpen.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.cmdOpen.Size = New System.Drawing.Size(89, 27)
    Me.cmdOpen.TabIndex = 28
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
    Me.TDBGrid1.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.TDBGrid1.GroupByCaption = "Drag a column header here to group by that column"
    Me.TDBGrid1.Images.Add(CType(resources.GetObject("TDBGrid1.Images"), System.Drawing.Image))
    Me.TDBGrid1.Location = New System.Drawing.Point(7, 217)
    Me.TDBGrid1.MarqueeStyle = C1.Win.C1TrueDBGrid.MarqueeEnum.FloatingEditor
    Me.TDBGrid1.MultiSelect = C1.Win.C1TrueDBGrid.MultiSelectEnum.Simple
    Me.TDBGrid1.Name = "TDBGrid1"
    Me.TDBGrid1.PreviewInfo.Location = New System.Drawing.Point(0, 0)
    Me.TDBGrid1.PreviewInfo.Size = New System.Drawing.Size(0, 0)
    Me.TDBGrid1.PreviewInfo.ZoomFactor = 75.0R
    Me.TDBGrid1.PrintInfo.PageSettings = CType(resources.GetObject("TDBGrid1.PrintInfo.PageSettings"), System.Drawing.Printing.PageSettings)
    Me.TDBGrid1.Size = New System.Drawing.Size(839, 313)
    Me.TDBGrid1.TabIndex = 27
    Me.TDBGrid1.PropBag = resources.GetString("TDBGrid1.PropBag")
    '
    'cmdEdit
    '
    Me.cmdEdit.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.cmdEdit.BackColor = System.Drawing.SystemColors.Control
    Me.cmdEdit.Cursor = System.Windows.Forms.Cursors.Default
    Me.cmdEdit.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.cmdEdit.ForeColor = System.Drawing.SystemColors.ControlText
    Me.cmdEdit.Location = New System.Drawing.Point(358, 553)
    Me.cmdEdit.Name = "cmdEdit"
    Me.cmdEdit.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.cmdEdit.Size = New System.Drawing.Size(89, 27)
    Me.cmdEdit.TabIndex = 30
    Me.cmdEdit.Text = "cmdEdit"
    Me.cmdEdit.UseVisualStyleBackColor = True
    '
    'lblTurnoverValue
    '
    Me.lblTurnoverValue.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.lblTurnoverValue.BackColor = System.Drawing.SystemColors.Control
    Me.lblTurnoverValue.Cursor = System.Windows.Forms.Cursors.Default
    Me.lblTurnoverValue.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.lblTurnoverValue.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
    Me.lblTurnoverValue.Location = New System.Drawing.Point(680, 533)
    Me.lblTurnoverValue.Name = "lblTurnoverValue"
    Me.lblTurnoverValue.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.lblTurnoverValue.Size = New System.Drawing.Size(166, 16)
    Me.lblTurnoverValue.TabIndex = 35
    Me.lblTurnoverValue.Text = "lblCAValue"
    Me.lblTurnoverValue.TextAlign = System.Drawing.ContentAlignment.MiddleRight
    '
    'lblTurnover
    '
    Me.lblTurnover.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.lblTurnover.AutoSize = True
    Me.lblTurnover.BackColor = System.Drawing.SystemColors.Control
    Me.lblTurnover.Cursor = System.Windows.Forms.Cursors.Default
    Me.lblTurnover.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.lblTurnover.ForeColor = System.Drawing.SystemColors.ControlText
    Me.lblTurnover.Location = New System.Drawing.Point(535, 533)
    Me.lblTurnover.Name = "lblTurnover"
    Me.lblTurnover.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.lblTurnover.Size = New System.Drawing.Size(143, 16)
    Me.lblTurnover.TabIndex = 34
    Me.lblTurnover.Text = "Total des commandes :"
    '
    'TableLayoutPanel1
    '
    Me.TableLayoutPanel1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.TableLayoutPanel1.ColumnCount = 4
    Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
    Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
    Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
    Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
    Me.TableLayoutPanel1.Controls.Add(Me.optCurrent, 0, 0)
    Me.TableLayoutPanel1.Controls.Add(Me.optCancel, 2, 0)
    Me.TableLayoutPanel1.Controls.Add(Me.optArchive, 3, 0)
    Me.TableLayoutPanel1.Controls.Add(Me.optEdit, 1, 0)
    Me.TableLayoutPanel1.Location = New System.Drawing.Point(7, 181)
    Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
    Me.TableLayoutPanel1.RowCount = 1
    Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
    Me.TableLayoutPanel1.Size = New System.Drawing.Size(839, 29)
    Me.TableLayoutPanel1.TabIndex = 38
    '
    'TableLayoutPanel4
    '
    Me.TableLayoutPanel4.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.TableLayoutPanel4.ColumnCount = 2
    Me.TableLayoutPanel4.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
    Me.TableLayoutPanel4.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
    Me.TableLayoutPanel4.Controls.Add(Me.optOrder, 0, 0)
    Me.TableLayoutPanel4.Controls.Add(Me.OptQuote, 1, 0)
    Me.TableLayoutPanel4.Location = New System.Drawing.Point(7, 145)
    Me.TableLayoutPanel4.Name = "TableLayoutPanel4"
    Me.TableLayoutPanel4.RowCount = 1
    Me.TableLayoutPanel4.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
    Me.TableLayoutPanel4.Size = New System.Drawing.Size(839, 29)
    Me.TableLayoutPanel4.TabIndex = 39
    '
    'optOrder
    '
    Me.optOrder.Anchor = System.Windows.Forms.AnchorStyles.Left
    Me.optOrder.BackColor = System.Drawing.SystemColors.Control
    Me.optOrder.Cursor = System.Windows.Forms.Cursors.Default
    Me.optOrder.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.optOrder.ForeColor = System.Drawing.SystemColors.ControlText
    Me.optOrder.Location = New System.Drawing.Point(3, 3)
    Me.optOrder.Name = "optOrder"
    Me.optOrder.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.optOrder.Size = New System.Drawing.Size(133, 23)
    Me.optOrder.TabIndex = 23
    Me.optOrder.TabStop = True
    Me.optOrder.Text = "Commandes"
    Me.optOrder.UseVisualStyleBackColor = False
    '
    'OptQuote
    '
    Me.OptQuote.Anchor = System.Windows.Forms.AnchorStyles.Left
    Me.OptQuote.BackColor = System.Drawing.SystemColors.Control
    Me.OptQuote.Cursor = System.Windows.Forms.Cursors.Default
    Me.OptQuote.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.OptQuote.ForeColor = System.Drawing.SystemColors.ControlText
    Me.OptQuote.Location = New System.Drawing.Point(422, 3)
    Me.OptQuote.Name = "OptQuote"
    Me.OptQuote.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.OptQuote.Size = New System.Drawing.Size(139, 23)
    Me.OptQuote.TabIndex = 24
    Me.OptQuote.TabStop = True
    Me.OptQuote.Text = "Devis"
    Me.OptQuote.UseVisualStyleBackColor = False
    '
    'frmOrderList
    '
    Me.AcceptButton = Me.cmdOpen
    Me.AutoScaleBaseSize = New System.Drawing.Size(6, 16)
    Me.BackColor = System.Drawing.SystemColors.Control
    Me.CancelButton = Me.cmdClose
    Me.ClientSize = New System.Drawing.Size(852, 592)
    Me.Controls.Add(Me.TableLayoutPanel4)
    Me.Controls.Add(Me.TableLayoutPanel1)
    Me.Controls.Add(Me.fraSelect)
    Me.Controls.Add(Me.cmdPayment)
    Me.Controls.Add(Me.cmdBalance)
    Me.Controls.Add(Me.cmdPrint)
    Me.Controls.Add(Me.cmdDelete)
    Me.Controls.Add(Me.cmdNew)
    Me.Controls.Add(Me.cmdClose)
    Me.Controls.Add(Me.cmdOpen)
    Me.Controls.Add(Me.TDBGrid1)
    Me.Controls.Add(Me.cmdEdit)
    Me.Controls.Add(Me.lblTurnoverValue)
    Me.Controls.Add(Me.lblTurnover)
    Me.Cursor = System.Windows.Forms.Cursors.Default
    Me.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
    Me.KeyPreview = True
    Me.Location = New System.Drawing.Point(3, 22)
    Me.MinimizeBox = False
    Me.MinimumSize = New System.Drawing.Size(788, 569)
    Me.Name = "frmOrderList"
    Me.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.ShowInTaskbar = False
    Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
    Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
    Me.Text = "frmOrderList"
    Me.fraSelect.ResumeLayout(False)
    Me.fraSelect.PerformLayout()
    Me.fraSel.ResumeLayout(False)
    Me.fraSel.PerformLayout()
    Me.TableLayoutPanel3.ResumeLayout(False)
    Me.Panel3.ResumeLayout(False)
    Me.Panel3.PerformLayout()
    CType(Me.mskClientName, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.GEcboSendToHome, System.ComponentModel.ISupportInitialize).EndInit()
    Me.TableLayoutPanel2.ResumeLayout(False)
    Me.Panel1.ResumeLayout(False)
    Me.Panel1.PerformLayout()
    CType(Me.mskOrderCode, System.ComponentModel.ISupportInitialize).EndInit()
    Me.Panel2.ResumeLayout(False)
    Me.Panel2.PerformLayout()
    CType(Me.GcboStatus, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.mskClientCode, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.mskOrderDate, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.GEcboOrderCrit, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.GEcboBeforeCrit, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.mskBeforeDate, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.GcboSaleCDM, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.GSelLimit, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.TDBGrid1, System.ComponentModel.ISupportInitialize).EndInit()
    Me.TableLayoutPanel1.ResumeLayout(False)
    Me.TableLayoutPanel4.ResumeLayout(False)
    Me.ResumeLayout(False)
    Me.PerformLayout()

  End Sub
End Class
