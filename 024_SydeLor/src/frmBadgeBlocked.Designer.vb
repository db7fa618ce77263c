Partial Class frmBadgeBlocked
#Region "Windows Form Designer generated code "
    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(Disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmBadgeBlocked))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.mskBlockHour = New GXMask.GMask()
        Me.cmdDay = New System.Windows.Forms.Button()
        Me.picBlock = New System.Windows.Forms.PictureBox()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.cboBlockLabel = New GXCombo.GCombo()
        Me.mskBlockCard = New GXMask.GMask()
        Me.mskBlockDate = New GXMask.GMask()
        Me.lblBlockCard = New System.Windows.Forms.Label()
        Me.lblBlockLabel = New System.Windows.Forms.Label()
        Me.lblBlockDate = New System.Windows.Forms.Label()
        CType(Me.mskBlockHour, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picBlock, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cboBlockLabel, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.mskBlockCard, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.mskBlockDate, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'mskBlockHour
        '
        Me.mskBlockHour.BackColor = System.Drawing.SystemColors.Window
        Me.mskBlockHour.BorderStyle = CType(1, Short)
        Me.mskBlockHour.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.mskBlockHour.FontBold = False
        Me.mskBlockHour.FontSize = CType(10, Short)
        Me.mskBlockHour.GEnabled = True
        Me.mskBlockHour.Location = New System.Drawing.Point(228, 7)
        Me.mskBlockHour.Mask = "##:##:##"
        Me.mskBlockHour.MaxLength = CType(0, Short)
        Me.mskBlockHour.Name = "mskBlockHour"
        Me.mskBlockHour.PasswordChar = Nothing
        Me.mskBlockHour.PromptInclude = True
        Me.mskBlockHour.Size = New System.Drawing.Size(76, 23)
        Me.mskBlockHour.TabIndex = 2
        Me.mskBlockHour.UpperLower = True
        '
        'cmdDay
        '
        Me.cmdDay.BackColor = System.Drawing.SystemColors.Control
        Me.cmdDay.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdDay.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdDay.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdDay.Image = CType(resources.GetObject("cmdDay.Image"), System.Drawing.Image)
        Me.cmdDay.Location = New System.Drawing.Point(311, 7)
        Me.cmdDay.Name = "cmdDay"
        Me.cmdDay.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdDay.Size = New System.Drawing.Size(26, 26)
        Me.cmdDay.TabIndex = 3
        Me.cmdDay.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.cmdDay.UseVisualStyleBackColor = True
        '
        'picBlock
        '
        Me.picBlock.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.picBlock.BackColor = System.Drawing.SystemColors.Control
        Me.picBlock.Cursor = System.Windows.Forms.Cursors.Default
        Me.picBlock.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.picBlock.ForeColor = System.Drawing.SystemColors.WindowText
        Me.picBlock.Image = CType(resources.GetObject("picBlock.Image"), System.Drawing.Image)
        Me.picBlock.Location = New System.Drawing.Point(368, 2)
        Me.picBlock.Name = "picBlock"
        Me.picBlock.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.picBlock.Size = New System.Drawing.Size(33, 33)
        Me.picBlock.TabIndex = 10
        Me.picBlock.TabStop = False
        '
        'cmdOK
        '
        Me.cmdOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdOK.BackColor = System.Drawing.SystemColors.Control
        Me.cmdOK.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdOK.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdOK.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdOK.Location = New System.Drawing.Point(235, 117)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdOK.Size = New System.Drawing.Size(80, 27)
        Me.cmdOK.TabIndex = 8
        Me.cmdOK.Text = "OK"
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
        Me.cmdCancel.Location = New System.Drawing.Point(321, 117)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdCancel.Size = New System.Drawing.Size(80, 27)
        Me.cmdCancel.TabIndex = 9
        Me.cmdCancel.Text = "Annuler"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'cboBlockLabel
        '
        Me.cboBlockLabel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboBlockLabel.BackColor = System.Drawing.SystemColors.Window
        Me.cboBlockLabel.BoundColumn = Nothing
        Me.cboBlockLabel.BoundText = ""
        Me.cboBlockLabel.DSN = Nothing
        Me.cboBlockLabel.FontSize = CType(10, Short)
        Me.cboBlockLabel.GEnabled = True
        Me.cboBlockLabel.ListField = Nothing
        Me.cboBlockLabel.Location = New System.Drawing.Point(130, 39)
        Me.cboBlockLabel.Mask = Nothing
        Me.cboBlockLabel.MaxLength = CType(0, Short)
        Me.cboBlockLabel.Name = "cboBlockLabel"
        Me.cboBlockLabel.SelectedIndex = -1
        Me.cboBlockLabel.Size = New System.Drawing.Size(271, 24)
        Me.cboBlockLabel.SQL = Nothing
        Me.cboBlockLabel.TabIndex = 5
        Me.cboBlockLabel.Tabul = True
        Me.cboBlockLabel.TextProportion = 0.16R
        Me.cboBlockLabel.UpperLower = True
        Me.cboBlockLabel.VisibleText = False
        '
        'mskBlockCard
        '
        Me.mskBlockCard.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.mskBlockCard.BackColor = System.Drawing.SystemColors.Window
        Me.mskBlockCard.BorderStyle = CType(1, Short)
        Me.mskBlockCard.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.mskBlockCard.FontBold = False
        Me.mskBlockCard.FontSize = CType(10, Short)
        Me.mskBlockCard.GEnabled = False
        Me.mskBlockCard.Location = New System.Drawing.Point(130, 73)
        Me.mskBlockCard.Mask = Nothing
        Me.mskBlockCard.MaxLength = CType(32, Short)
        Me.mskBlockCard.Name = "mskBlockCard"
        Me.mskBlockCard.PasswordChar = Nothing
        Me.mskBlockCard.PromptInclude = False
        Me.mskBlockCard.Size = New System.Drawing.Size(271, 23)
        Me.mskBlockCard.TabIndex = 7
        Me.mskBlockCard.UpperLower = True
        '
        'mskBlockDate
        '
        Me.mskBlockDate.BackColor = System.Drawing.SystemColors.Window
        Me.mskBlockDate.BorderStyle = CType(1, Short)
        Me.mskBlockDate.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.mskBlockDate.FontBold = False
        Me.mskBlockDate.FontSize = CType(10, Short)
        Me.mskBlockDate.GEnabled = True
        Me.mskBlockDate.Location = New System.Drawing.Point(130, 7)
        Me.mskBlockDate.Mask = "##/##/####"
        Me.mskBlockDate.MaxLength = CType(0, Short)
        Me.mskBlockDate.Name = "mskBlockDate"
        Me.mskBlockDate.PasswordChar = Nothing
        Me.mskBlockDate.PromptInclude = True
        Me.mskBlockDate.Size = New System.Drawing.Size(90, 23)
        Me.mskBlockDate.TabIndex = 1
        Me.mskBlockDate.UpperLower = True
        '
        'lblBlockCard
        '
        Me.lblBlockCard.AutoSize = True
        Me.lblBlockCard.BackColor = System.Drawing.SystemColors.Control
        Me.lblBlockCard.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblBlockCard.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblBlockCard.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblBlockCard.Location = New System.Drawing.Point(14, 76)
        Me.lblBlockCard.Name = "lblBlockCard"
        Me.lblBlockCard.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblBlockCard.Size = New System.Drawing.Size(82, 16)
        Me.lblBlockCard.TabIndex = 6
        Me.lblBlockCard.Text = "N° de carte :"
        '
        'lblBlockLabel
        '
        Me.lblBlockLabel.AutoSize = True
        Me.lblBlockLabel.BackColor = System.Drawing.SystemColors.Control
        Me.lblBlockLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblBlockLabel.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblBlockLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblBlockLabel.Location = New System.Drawing.Point(14, 43)
        Me.lblBlockLabel.Name = "lblBlockLabel"
        Me.lblBlockLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblBlockLabel.Size = New System.Drawing.Size(111, 16)
        Me.lblBlockLabel.TabIndex = 4
        Me.lblBlockLabel.Text = "Motif du blocage :"
        '
        'lblBlockDate
        '
        Me.lblBlockDate.AutoSize = True
        Me.lblBlockDate.BackColor = System.Drawing.SystemColors.Control
        Me.lblBlockDate.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblBlockDate.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblBlockDate.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblBlockDate.Location = New System.Drawing.Point(14, 10)
        Me.lblBlockDate.Name = "lblBlockDate"
        Me.lblBlockDate.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblBlockDate.Size = New System.Drawing.Size(109, 16)
        Me.lblBlockDate.TabIndex = 0
        Me.lblBlockDate.Text = "Date du blocage :"
        '
        'frmBadgeBlocked
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 16)
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(413, 154)
        Me.Controls.Add(Me.mskBlockHour)
        Me.Controls.Add(Me.cmdDay)
        Me.Controls.Add(Me.picBlock)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cboBlockLabel)
        Me.Controls.Add(Me.mskBlockCard)
        Me.Controls.Add(Me.mskBlockDate)
        Me.Controls.Add(Me.lblBlockCard)
        Me.Controls.Add(Me.lblBlockLabel)
        Me.Controls.Add(Me.lblBlockDate)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(3, 22)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(421, 188)
        Me.Name = "frmBadgeBlocked"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Blocage de la carte"
        CType(Me.mskBlockHour, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picBlock, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cboBlockLabel, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.mskBlockCard, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.mskBlockDate, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
	Public ToolTip1 As System.Windows.Forms.ToolTip
	Public WithEvents mskBlockHour As GXMask.GMask
	Public WithEvents cmdDay As System.Windows.Forms.Button
	Public WithEvents picBlock As System.Windows.Forms.PictureBox
	Public WithEvents cmdOK As System.Windows.Forms.Button
	Public WithEvents cmdCancel As System.Windows.Forms.Button
	Public WithEvents cboBlockLabel As GXCombo.GCombo
	Public WithEvents mskBlockCard As GXMask.GMask
	Public WithEvents mskBlockDate As GXMask.GMask
	Public WithEvents lblBlockCard As System.Windows.Forms.Label
	Public WithEvents lblBlockLabel As System.Windows.Forms.Label
	Public WithEvents lblBlockDate As System.Windows.Forms.Label
#End Region
End Class
