Partial Class frmConnect
#Region "Code généré par le Concepteur Windows Form "
    Inherits System.Windows.Forms.Form

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
    Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(Disposing)
    End Sub

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmConnect))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.fraUser = New System.Windows.Forms.GroupBox()
        Me.mskUserCode = New GXMask.GMask()
        Me.mskPassword = New GXMask.GMask()
        Me.lblPassword = New System.Windows.Forms.Label()
        Me.lblUserCode = New System.Windows.Forms.Label()
        Me.GComboExp = New GXCombo.GCombo()
        Me.lblCompanyCode = New System.Windows.Forms.Label()
        Me.fraUser.SuspendLayout()
        CType(Me.mskUserCode, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.mskPassword, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GComboExp, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'cmdCancel
        '
        Me.cmdCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCancel.Location = New System.Drawing.Point(281, 168)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdCancel.Size = New System.Drawing.Size(80, 27)
        Me.cmdCancel.TabIndex = 8
        Me.cmdCancel.Text = "&Annuler"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'cmdOK
        '
        Me.cmdOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdOK.BackColor = System.Drawing.SystemColors.Control
        Me.cmdOK.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdOK.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdOK.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdOK.Location = New System.Drawing.Point(195, 168)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdOK.Size = New System.Drawing.Size(80, 27)
        Me.cmdOK.TabIndex = 7
        Me.cmdOK.Text = "&OK"
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'fraUser
        '
        Me.fraUser.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.fraUser.BackColor = System.Drawing.SystemColors.Control
        Me.fraUser.Controls.Add(Me.mskUserCode)
        Me.fraUser.Controls.Add(Me.mskPassword)
        Me.fraUser.Controls.Add(Me.lblPassword)
        Me.fraUser.Controls.Add(Me.lblUserCode)
        Me.fraUser.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraUser.Location = New System.Drawing.Point(9, 52)
        Me.fraUser.Name = "fraUser"
        Me.fraUser.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraUser.Size = New System.Drawing.Size(352, 100)
        Me.fraUser.TabIndex = 2
        Me.fraUser.TabStop = False
        Me.fraUser.Text = "Frame1"
        Me.fraUser.UseCompatibleTextRendering = True
        '
        'mskUserCode
        '
        Me.mskUserCode.BackColor = System.Drawing.SystemColors.Window
        Me.mskUserCode.BorderStyle = CType(1, Short)
        Me.mskUserCode.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.mskUserCode.FontBold = False
        Me.mskUserCode.FontSize = CType(10, Short)
        Me.mskUserCode.GEnabled = True
        Me.mskUserCode.Location = New System.Drawing.Point(116, 18)
        Me.mskUserCode.Mask = Nothing
        Me.mskUserCode.MaxLength = CType(5, Short)
        Me.mskUserCode.Name = "mskUserCode"
        Me.mskUserCode.PasswordChar = Nothing
        Me.mskUserCode.PromptInclude = False
        Me.mskUserCode.Size = New System.Drawing.Size(60, 23)
        Me.mskUserCode.TabIndex = 3
        Me.mskUserCode.UpperLower = False
        '
        'mskPassword
        '
        Me.mskPassword.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.mskPassword.BackColor = System.Drawing.SystemColors.Window
        Me.mskPassword.BorderStyle = CType(1, Short)
        Me.mskPassword.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.mskPassword.FontBold = False
        Me.mskPassword.FontSize = CType(10, Short)
        Me.mskPassword.GEnabled = True
        Me.mskPassword.Location = New System.Drawing.Point(116, 57)
        Me.mskPassword.Mask = Nothing
        Me.mskPassword.MaxLength = CType(12, Short)
        Me.mskPassword.Name = "mskPassword"
        Me.mskPassword.PasswordChar = "*"
        Me.mskPassword.PromptInclude = False
        Me.mskPassword.Size = New System.Drawing.Size(155, 23)
        Me.mskPassword.TabIndex = 4
        Me.mskPassword.UpperLower = True
        '
        'lblPassword
        '
        Me.lblPassword.AutoSize = True
        Me.lblPassword.BackColor = System.Drawing.SystemColors.Control
        Me.lblPassword.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblPassword.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPassword.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblPassword.Location = New System.Drawing.Point(8, 60)
        Me.lblPassword.Name = "lblPassword"
        Me.lblPassword.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblPassword.Size = New System.Drawing.Size(93, 16)
        Me.lblPassword.TabIndex = 6
        Me.lblPassword.Text = "&Mot de passe :"
        '
        'lblUserCode
        '
        Me.lblUserCode.AutoSize = True
        Me.lblUserCode.BackColor = System.Drawing.SystemColors.Control
        Me.lblUserCode.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblUserCode.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblUserCode.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblUserCode.Location = New System.Drawing.Point(8, 21)
        Me.lblUserCode.Name = "lblUserCode"
        Me.lblUserCode.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblUserCode.Size = New System.Drawing.Size(106, 16)
        Me.lblUserCode.TabIndex = 5
        Me.lblUserCode.Text = "Code &utilisateur :"
        '
        'GComboExp
        '
        Me.GComboExp.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GComboExp.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.GComboExp.BoundColumn = Nothing
        Me.GComboExp.BoundText = ""
        Me.GComboExp.DSN = Nothing
        Me.GComboExp.FontSize = CType(10, Short)
        Me.GComboExp.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.GComboExp.GEnabled = True
        Me.GComboExp.ListField = Nothing
        Me.GComboExp.Location = New System.Drawing.Point(124, 12)
        Me.GComboExp.Mask = Nothing
        Me.GComboExp.MaxLength = CType(0, Short)
        Me.GComboExp.Name = "GComboExp"
        Me.GComboExp.SelectedIndex = -1
        Me.GComboExp.Size = New System.Drawing.Size(237, 24)
        Me.GComboExp.SQL = Nothing
        Me.GComboExp.TabIndex = 1
        Me.GComboExp.Tabul = False
        Me.GComboExp.TextProportion = 0.25R
        Me.GComboExp.UpperLower = True
        Me.GComboExp.VisibleText = True
        '
        'lblCompanyCode
        '
        Me.lblCompanyCode.AutoSize = True
        Me.lblCompanyCode.BackColor = System.Drawing.SystemColors.Control
        Me.lblCompanyCode.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCompanyCode.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCompanyCode.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblCompanyCode.Location = New System.Drawing.Point(15, 15)
        Me.lblCompanyCode.Name = "lblCompanyCode"
        Me.lblCompanyCode.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblCompanyCode.Size = New System.Drawing.Size(105, 16)
        Me.lblCompanyCode.TabIndex = 0
        Me.lblCompanyCode.Text = "Code &exploitant :"
        '
        'frmConnect
        '
        Me.AcceptButton = Me.cmdOK
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(370, 207)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.fraUser)
        Me.Controls.Add(Me.GComboExp)
        Me.Controls.Add(Me.lblCompanyCode)
        Me.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(3, 22)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(376, 239)
        Me.Name = "frmConnect"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Connection"
        Me.fraUser.ResumeLayout(False)
        Me.fraUser.PerformLayout()
        CType(Me.mskUserCode, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.mskPassword, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GComboExp, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Public ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents cmdCancel As System.Windows.Forms.Button
    Public WithEvents cmdOK As System.Windows.Forms.Button
    Public WithEvents mskUserCode As GXMask.GMask
    Public WithEvents mskPassword As GXMask.GMask
    Public WithEvents lblPassword As System.Windows.Forms.Label
    Public WithEvents lblUserCode As System.Windows.Forms.Label
    Public WithEvents fraUser As System.Windows.Forms.GroupBox
    Public WithEvents GComboExp As GXCombo.GCombo
    Public WithEvents lblCompanyCode As System.Windows.Forms.Label
#End Region 
End Class
