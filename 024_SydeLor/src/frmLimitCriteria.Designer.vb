<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class frmLimitCriteria
#Region "Windows Form Designer generated code "
	Public Sub New()
		MyBase.New()
		InitializeComponent()
	End Sub

	Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		If Disposing AndAlso components IsNot Nothing Then
			components.Dispose()
		End If
		MyBase.Dispose(Disposing)
	End Sub

	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmLimitCriteria))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
        Me.GEComboRef = New GXECombo.GECombo
        Me.GMaskYear = New GXMask.GMask
        Me.GMaskMonth = New GXMask.GMask
        Me.GMaskDay = New GXMask.GMask
        Me.GEFormatDate = New GXECombo.GECombo
        Me.GMaskVal = New GXMask.GMask
        Me.cmdCalendar = New System.Windows.Forms.Button
        Me.cmdOK = New System.Windows.Forms.Button
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.txtVal = New System.Windows.Forms.TextBox
        Me.cmdSelect = New System.Windows.Forms.Button
        Me.cmbCriteria = New System.Windows.Forms.ComboBox
        Me.GEComparison = New GXECombo.GECombo
        Me.GNumVal = New GXNumeric.GNumeric
        Me.lblVal = New System.Windows.Forms.Label
        Me.lblCriteria = New System.Windows.Forms.Label
        Me.lblComparison = New System.Windows.Forms.Label
        CType(Me.GEComboRef, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GMaskYear, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GMaskMonth, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GMaskDay, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GEFormatDate, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GMaskVal, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GEComparison, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GNumVal, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'GEComboRef
        '
        Me.GEComboRef.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GEComboRef.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.GEComboRef.BoundText = ""
        Me.GEComboRef.DatabaseName = Nothing
        Me.GEComboRef.Domain = "0"
        Me.GEComboRef.EmptyAllowed = False
        Me.GEComboRef.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GEComboRef.FontSize = 10
        Me.GEComboRef.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.GEComboRef.GEnabled = True
        Me.GEComboRef.Language = Nothing
        Me.GEComboRef.Location = New System.Drawing.Point(112, 120)
        Me.GEComboRef.Name = "GEComboRef"
        Me.GEComboRef.Size = New System.Drawing.Size(169, 24)
        Me.GEComboRef.TabIndex = 16
        Me.GEComboRef.Visible = False
        '
        'GMaskYear
        '
        Me.GMaskYear.BackColor = System.Drawing.SystemColors.Window
        Me.GMaskYear.BorderStyle = 1
        Me.GMaskYear.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GMaskYear.FontBold = False
        Me.GMaskYear.FontSize = CType(10, Short)
        Me.GMaskYear.GEnabled = True
        Me.GMaskYear.Location = New System.Drawing.Point(325, 120)
        Me.GMaskYear.Mask = "####"
        Me.GMaskYear.MaxLength = CType(4, Short)
        Me.GMaskYear.Name = "GMaskYear"
        Me.GMaskYear.PasswordChar = Nothing
        Me.GMaskYear.PromptInclude = False
        Me.GMaskYear.Size = New System.Drawing.Size(52, 23)
        Me.GMaskYear.TabIndex = 12
        Me.GMaskYear.UpperLower = True
        Me.GMaskYear.Visible = False
        '
        'GMaskMonth
        '
        Me.GMaskMonth.BackColor = System.Drawing.SystemColors.Window
        Me.GMaskMonth.BorderStyle = 1
        Me.GMaskMonth.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GMaskMonth.FontBold = False
        Me.GMaskMonth.FontSize = CType(10, Short)
        Me.GMaskMonth.GEnabled = True
        Me.GMaskMonth.Location = New System.Drawing.Point(297, 120)
        Me.GMaskMonth.Mask = "##"
        Me.GMaskMonth.MaxLength = CType(2, Short)
        Me.GMaskMonth.Name = "GMaskMonth"
        Me.GMaskMonth.PasswordChar = Nothing
        Me.GMaskMonth.PromptInclude = False
        Me.GMaskMonth.Size = New System.Drawing.Size(26, 23)
        Me.GMaskMonth.TabIndex = 10
        Me.GMaskMonth.UpperLower = True
        Me.GMaskMonth.Visible = False
        '
        'GMaskDay
        '
        Me.GMaskDay.BackColor = System.Drawing.SystemColors.Window
        Me.GMaskDay.BorderStyle = 1
        Me.GMaskDay.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GMaskDay.FontBold = False
        Me.GMaskDay.FontSize = CType(10, Short)
        Me.GMaskDay.GEnabled = True
        Me.GMaskDay.Location = New System.Drawing.Point(269, 120)
        Me.GMaskDay.Mask = "##"
        Me.GMaskDay.MaxLength = CType(2, Short)
        Me.GMaskDay.Name = "GMaskDay"
        Me.GMaskDay.PasswordChar = Nothing
        Me.GMaskDay.PromptInclude = False
        Me.GMaskDay.Size = New System.Drawing.Size(26, 23)
        Me.GMaskDay.TabIndex = 11
        Me.GMaskDay.UpperLower = True
        Me.GMaskDay.Visible = False
        '
        'GEFormatDate
        '
        Me.GEFormatDate.BoundText = ""
        Me.GEFormatDate.DatabaseName = Nothing
        Me.GEFormatDate.Domain = "0"
        Me.GEFormatDate.EmptyAllowed = False
        Me.GEFormatDate.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GEFormatDate.FontSize = 10
        Me.GEFormatDate.GEnabled = True
        Me.GEFormatDate.Language = Nothing
        Me.GEFormatDate.Location = New System.Drawing.Point(112, 119)
        Me.GEFormatDate.Name = "GEFormatDate"
        Me.GEFormatDate.Size = New System.Drawing.Size(146, 25)
        Me.GEFormatDate.TabIndex = 8
        '
        'GMaskVal
        '
        Me.GMaskVal.BackColor = System.Drawing.SystemColors.Window
        Me.GMaskVal.BorderStyle = 1
        Me.GMaskVal.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GMaskVal.FontBold = False
        Me.GMaskVal.FontSize = CType(10, Short)
        Me.GMaskVal.GEnabled = True
        Me.GMaskVal.Location = New System.Drawing.Point(269, 119)
        Me.GMaskVal.Mask = "##/##/####"
        Me.GMaskVal.MaxLength = CType(10, Short)
        Me.GMaskVal.Name = "GMaskVal"
        Me.GMaskVal.PasswordChar = Nothing
        Me.GMaskVal.PromptInclude = True
        Me.GMaskVal.Size = New System.Drawing.Size(109, 23)
        Me.GMaskVal.TabIndex = 9
        Me.GMaskVal.UpperLower = True
        Me.GMaskVal.Visible = False
        '
        'cmdCalendar
        '
        Me.cmdCalendar.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCalendar.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdCalendar.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdCalendar.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCalendar.Image = CType(resources.GetObject("cmdCalendar.Image"), System.Drawing.Image)
        Me.cmdCalendar.Location = New System.Drawing.Point(388, 118)
        Me.cmdCalendar.Name = "cmdCalendar"
        Me.cmdCalendar.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdCalendar.Size = New System.Drawing.Size(26, 26)
        Me.cmdCalendar.TabIndex = 13
        Me.cmdCalendar.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.cmdCalendar.UseVisualStyleBackColor = False
        '
        'cmdOK
        '
        Me.cmdOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdOK.BackColor = System.Drawing.SystemColors.Control
        Me.cmdOK.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdOK.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdOK.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdOK.Location = New System.Drawing.Point(364, 232)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdOK.Size = New System.Drawing.Size(80, 27)
        Me.cmdOK.TabIndex = 14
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
        Me.cmdCancel.Location = New System.Drawing.Point(450, 232)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdCancel.Size = New System.Drawing.Size(80, 27)
        Me.cmdCancel.TabIndex = 15
        Me.cmdCancel.Text = "cmdCancel"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'txtVal
        '
        Me.txtVal.AcceptsReturn = True
        Me.txtVal.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtVal.BackColor = System.Drawing.SystemColors.Window
        Me.txtVal.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtVal.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtVal.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtVal.Location = New System.Drawing.Point(112, 120)
        Me.txtVal.MaxLength = 0
        Me.txtVal.Multiline = True
        Me.txtVal.Name = "txtVal"
        Me.txtVal.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtVal.Size = New System.Drawing.Size(377, 85)
        Me.txtVal.TabIndex = 5
        '
        'cmdSelect
        '
        Me.cmdSelect.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdSelect.BackColor = System.Drawing.SystemColors.Control
        Me.cmdSelect.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdSelect.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdSelect.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdSelect.Location = New System.Drawing.Point(493, 120)
        Me.cmdSelect.Name = "cmdSelect"
        Me.cmdSelect.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdSelect.Size = New System.Drawing.Size(34, 24)
        Me.cmdSelect.TabIndex = 7
        Me.cmdSelect.Text = "..."
        Me.cmdSelect.UseVisualStyleBackColor = False
        '
        'cmbCriteria
        '
        Me.cmbCriteria.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbCriteria.BackColor = System.Drawing.SystemColors.Window
        Me.cmbCriteria.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbCriteria.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbCriteria.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbCriteria.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbCriteria.Location = New System.Drawing.Point(112, 10)
        Me.cmbCriteria.Name = "cmbCriteria"
        Me.cmbCriteria.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbCriteria.Size = New System.Drawing.Size(418, 24)
        Me.cmbCriteria.Sorted = True
        Me.cmbCriteria.TabIndex = 1
        '
        'GEComparison
        '
        Me.GEComparison.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GEComparison.BoundText = ""
        Me.GEComparison.DatabaseName = Nothing
        Me.GEComparison.Domain = "0"
        Me.GEComparison.EmptyAllowed = False
        Me.GEComparison.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GEComparison.FontSize = 10
        Me.GEComparison.GEnabled = True
        Me.GEComparison.Language = Nothing
        Me.GEComparison.Location = New System.Drawing.Point(112, 65)
        Me.GEComparison.Name = "GEComparison"
        Me.GEComparison.Size = New System.Drawing.Size(418, 24)
        Me.GEComparison.TabIndex = 3
        '
        'GNumVal
        '
        Me.GNumVal.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GNumVal.BackColor = System.Drawing.SystemColors.Window
        Me.GNumVal.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GNumVal.FontSize = CType(10, Short)
        Me.GNumVal.GAllowEmpty = False
        Me.GNumVal.GEnabled = True
        Me.GNumVal.Location = New System.Drawing.Point(112, 121)
        Me.GNumVal.Name = "GNumVal"
        Me.GNumVal.Negative = False
        Me.GNumVal.Size = New System.Drawing.Size(416, 23)
        Me.GNumVal.TabIndex = 6
        Me.GNumVal.ViewFormat = ""
        Me.GNumVal.Visible = False
        '
        'lblVal
        '
        Me.lblVal.AutoSize = True
        Me.lblVal.BackColor = System.Drawing.SystemColors.Control
        Me.lblVal.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblVal.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblVal.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblVal.Location = New System.Drawing.Point(12, 124)
        Me.lblVal.Name = "lblVal"
        Me.lblVal.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblVal.Size = New System.Drawing.Size(48, 16)
        Me.lblVal.TabIndex = 4
        Me.lblVal.Text = "lblVal :"
        '
        'lblCriteria
        '
        Me.lblCriteria.AutoSize = True
        Me.lblCriteria.BackColor = System.Drawing.SystemColors.Control
        Me.lblCriteria.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCriteria.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCriteria.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblCriteria.Location = New System.Drawing.Point(12, 14)
        Me.lblCriteria.Name = "lblCriteria"
        Me.lblCriteria.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblCriteria.Size = New System.Drawing.Size(72, 16)
        Me.lblCriteria.TabIndex = 0
        Me.lblCriteria.Text = "lblCriteria :"
        '
        'lblComparison
        '
        Me.lblComparison.AutoSize = True
        Me.lblComparison.BackColor = System.Drawing.SystemColors.Control
        Me.lblComparison.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblComparison.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblComparison.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblComparison.Location = New System.Drawing.Point(12, 69)
        Me.lblComparison.Name = "lblComparison"
        Me.lblComparison.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblComparison.Size = New System.Drawing.Size(98, 16)
        Me.lblComparison.TabIndex = 2
        Me.lblComparison.Text = "lblComparison :"
        '
        'frmLimitCriteria
        '
        Me.AcceptButton = Me.cmdOK
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(537, 271)
        Me.Controls.Add(Me.GEComboRef)
        Me.Controls.Add(Me.GMaskYear)
        Me.Controls.Add(Me.GMaskMonth)
        Me.Controls.Add(Me.GMaskDay)
        Me.Controls.Add(Me.GEFormatDate)
        Me.Controls.Add(Me.GMaskVal)
        Me.Controls.Add(Me.cmdCalendar)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.txtVal)
        Me.Controls.Add(Me.cmdSelect)
        Me.Controls.Add(Me.cmbCriteria)
        Me.Controls.Add(Me.GEComparison)
        Me.Controls.Add(Me.GNumVal)
        Me.Controls.Add(Me.lblVal)
        Me.Controls.Add(Me.lblCriteria)
        Me.Controls.Add(Me.lblComparison)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(3, 22)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(545, 305)
        Me.Name = "frmLimitCriteria"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "frmLimitCriteria"
        CType(Me.GEComboRef, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GMaskYear, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GMaskMonth, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GMaskDay, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GEFormatDate, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GMaskVal, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GEComparison, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GNumVal, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
	Public ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents GEComboRef As GXECombo.GECombo
    Public WithEvents GMaskYear As GXMask.GMask
    Public WithEvents GMaskMonth As GXMask.GMask
    Public WithEvents GMaskDay As GXMask.GMask
    Public WithEvents GEFormatDate As GXECombo.GECombo
    Public WithEvents GMaskVal As GXMask.GMask
    Public WithEvents cmdCalendar As System.Windows.Forms.Button
    Public WithEvents cmdOK As System.Windows.Forms.Button
    Public WithEvents cmdCancel As System.Windows.Forms.Button
    Public WithEvents txtVal As System.Windows.Forms.TextBox
    Public WithEvents cmdSelect As System.Windows.Forms.Button
    Public WithEvents cmbCriteria As System.Windows.Forms.ComboBox
    Public WithEvents GEComparison As GXECombo.GECombo
    Public WithEvents GNumVal As GXNumeric.GNumeric
    Public WithEvents lblVal As System.Windows.Forms.Label
    Public WithEvents lblCriteria As System.Windows.Forms.Label
    Public WithEvents lblComparison As System.Windows.Forms.Label
#End Region 
End Class
