<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSendingExport
#Region "Code généré par le Concepteur Windows Form "
    <System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
        MyBase.New()
        'Cet appel est requis par la Création de formulaires Windows.
        InitializeComponent()
    End Sub
    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
    Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(Disposing)
    End Sub
    'Requise par la Création de formulaires Windows
    Private components As System.ComponentModel.IContainer
    'REMARQUE : la procédure suivante est requise par la Création de formulaires Windows
    'Elle peut être modifiée à l'aide du Concepteur de formulaires Windows.
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    Public ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents lstCashDesk As System.Windows.Forms.ListBox
    Public WithEvents picSendingExport As System.Windows.Forms.PictureBox
    Public WithEvents picGD As System.Windows.Forms.PictureBox
    Public WithEvents cmdClose As System.Windows.Forms.Button
    Public WithEvents cmdSending As System.Windows.Forms.Button
    Public WithEvents cmdHelp As System.Windows.Forms.Button
    Public WithEvents lblDestination As System.Windows.Forms.Label
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSendingExport))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.lstCashDesk = New System.Windows.Forms.ListBox()
        Me.picSendingExport = New System.Windows.Forms.PictureBox()
        Me.picGD = New System.Windows.Forms.PictureBox()
        Me.cmdClose = New System.Windows.Forms.Button()
        Me.cmdSending = New System.Windows.Forms.Button()
        Me.cmdHelp = New System.Windows.Forms.Button()
        Me.lblDestination = New System.Windows.Forms.Label()
        CType(Me.picSendingExport, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picGD, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lstCashDesk
        '
        Me.lstCashDesk.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lstCashDesk.BackColor = System.Drawing.SystemColors.Window
        Me.lstCashDesk.Cursor = System.Windows.Forms.Cursors.Default
        Me.lstCashDesk.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstCashDesk.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lstCashDesk.ItemHeight = 16
        Me.lstCashDesk.Location = New System.Drawing.Point(112, 13)
        Me.lstCashDesk.Name = "lstCashDesk"
        Me.lstCashDesk.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lstCashDesk.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.lstCashDesk.Size = New System.Drawing.Size(453, 276)
        Me.lstCashDesk.TabIndex = 5
        '
        'picSendingExport
        '
        Me.picSendingExport.Cursor = System.Windows.Forms.Cursors.Default
        Me.picSendingExport.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.picSendingExport.ForeColor = System.Drawing.SystemColors.WindowText
        Me.picSendingExport.Image = CType(resources.GetObject("picSendingExport.Image"), System.Drawing.Image)
        Me.picSendingExport.Location = New System.Drawing.Point(17, 46)
        Me.picSendingExport.Name = "picSendingExport"
        Me.picSendingExport.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.picSendingExport.Size = New System.Drawing.Size(32, 32)
        Me.picSendingExport.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.picSendingExport.TabIndex = 4
        Me.picSendingExport.TabStop = False
        '
        'picGD
        '
        Me.picGD.Cursor = System.Windows.Forms.Cursors.Default
        Me.picGD.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.picGD.ForeColor = System.Drawing.SystemColors.WindowText
        Me.picGD.Image = CType(resources.GetObject("picGD.Image"), System.Drawing.Image)
        Me.picGD.Location = New System.Drawing.Point(53, 46)
        Me.picGD.Name = "picGD"
        Me.picGD.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.picGD.Size = New System.Drawing.Size(32, 32)
        Me.picGD.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.picGD.TabIndex = 3
        Me.picGD.TabStop = False
        '
        'cmdClose
        '
        Me.cmdClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdClose.BackColor = System.Drawing.SystemColors.Control
        Me.cmdClose.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdClose.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdClose.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdClose.Location = New System.Drawing.Point(399, 307)
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdClose.Size = New System.Drawing.Size(80, 27)
        Me.cmdClose.TabIndex = 2
        Me.cmdClose.Text = "&Fermer"
        Me.cmdClose.UseVisualStyleBackColor = True
        '
        'cmdSending
        '
        Me.cmdSending.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdSending.BackColor = System.Drawing.SystemColors.Control
        Me.cmdSending.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdSending.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdSending.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdSending.Location = New System.Drawing.Point(313, 307)
        Me.cmdSending.Name = "cmdSending"
        Me.cmdSending.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdSending.Size = New System.Drawing.Size(80, 27)
        Me.cmdSending.TabIndex = 1
        Me.cmdSending.Text = "&Envoi"
        Me.cmdSending.UseVisualStyleBackColor = True
        '
        'cmdHelp
        '
        Me.cmdHelp.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdHelp.BackColor = System.Drawing.SystemColors.Control
        Me.cmdHelp.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdHelp.Enabled = False
        Me.cmdHelp.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdHelp.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdHelp.Location = New System.Drawing.Point(485, 307)
        Me.cmdHelp.Name = "cmdHelp"
        Me.cmdHelp.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdHelp.Size = New System.Drawing.Size(80, 27)
        Me.cmdHelp.TabIndex = 0
        Me.cmdHelp.Text = "A&ide"
        Me.cmdHelp.UseVisualStyleBackColor = True
        '
        'lblDestination
        '
        Me.lblDestination.AutoSize = True
        Me.lblDestination.BackColor = System.Drawing.SystemColors.Control
        Me.lblDestination.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblDestination.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDestination.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblDestination.Location = New System.Drawing.Point(17, 11)
        Me.lblDestination.Name = "lblDestination"
        Me.lblDestination.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblDestination.Size = New System.Drawing.Size(80, 16)
        Me.lblDestination.TabIndex = 6
        Me.lblDestination.Text = "Destination :"
        '
        'frmSendingExport
        '
        Me.AcceptButton = Me.cmdSending
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 16)
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton = Me.cmdClose
        Me.ClientSize = New System.Drawing.Size(579, 344)
        Me.Controls.Add(Me.lstCashDesk)
        Me.Controls.Add(Me.picSendingExport)
        Me.Controls.Add(Me.picGD)
        Me.Controls.Add(Me.cmdClose)
        Me.Controls.Add(Me.cmdSending)
        Me.Controls.Add(Me.cmdHelp)
        Me.Controls.Add(Me.lblDestination)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(3, 22)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(587, 378)
        Me.Name = "frmSendingExport"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Transmission des exports"
        CType(Me.picSendingExport, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picGD, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
#End Region
End Class
