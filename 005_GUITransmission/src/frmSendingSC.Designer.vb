Partial Class frmSendingSC
#Region "Windows Form Designer generated code "
	Public Sub New()
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponent()
	End Sub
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
	Public WithEvents cmdSending As System.Windows.Forms.Button
	Public WithEvents cmdClose As System.Windows.Forms.Button
    Public WithEvents picSendingSC As System.Windows.Forms.PictureBox
    Public WithEvents picSale As System.Windows.Forms.PictureBox
    Public WithEvents lstCashDesk As System.Windows.Forms.ListBox
    Public WithEvents lblDestination As System.Windows.Forms.Label
    Public WithEvents fraDestination As System.Windows.Forms.GroupBox
    Public WithEvents List As C1.Win.C1TrueDBGrid.C1TrueDBGrid
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSendingSC))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.cmdHelp = New System.Windows.Forms.Button
        Me.cmdSending = New System.Windows.Forms.Button
        Me.cmdClose = New System.Windows.Forms.Button
        Me.fraDestination = New System.Windows.Forms.GroupBox
        Me.picSendingSC = New System.Windows.Forms.PictureBox
        Me.picSale = New System.Windows.Forms.PictureBox
        Me.lstCashDesk = New System.Windows.Forms.ListBox
        Me.lblDestination = New System.Windows.Forms.Label
        Me.List = New C1.Win.C1TrueDBGrid.C1TrueDBGrid
        Me.fraDestination.SuspendLayout()
        CType(Me.picSendingSC, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picSale, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.List, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'cmdHelp
        '
        Me.cmdHelp.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdHelp.BackColor = System.Drawing.SystemColors.Control
        Me.cmdHelp.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdHelp.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdHelp.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdHelp.Location = New System.Drawing.Point(506, 405)
        Me.cmdHelp.Name = "cmdHelp"
        Me.cmdHelp.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdHelp.Size = New System.Drawing.Size(80, 27)
        Me.cmdHelp.TabIndex = 5
        Me.cmdHelp.Text = "A&ide"
        Me.cmdHelp.UseVisualStyleBackColor = True
        '
        'cmdSending
        '
        Me.cmdSending.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdSending.BackColor = System.Drawing.SystemColors.Control
        Me.cmdSending.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdSending.Enabled = False
        Me.cmdSending.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdSending.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdSending.Location = New System.Drawing.Point(334, 405)
        Me.cmdSending.Name = "cmdSending"
        Me.cmdSending.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdSending.Size = New System.Drawing.Size(80, 27)
        Me.cmdSending.TabIndex = 4
        Me.cmdSending.Text = "&Envoi"
        Me.cmdSending.UseVisualStyleBackColor = True
        '
        'cmdClose
        '
        Me.cmdClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdClose.BackColor = System.Drawing.SystemColors.Control
        Me.cmdClose.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdClose.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdClose.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdClose.Location = New System.Drawing.Point(420, 405)
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdClose.Size = New System.Drawing.Size(80, 27)
        Me.cmdClose.TabIndex = 3
        Me.cmdClose.Text = "&Annuler"
        Me.cmdClose.UseVisualStyleBackColor = True
        '
        'fraDestination
        '
        Me.fraDestination.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.fraDestination.BackColor = System.Drawing.SystemColors.Control
        Me.fraDestination.Controls.Add(Me.picSendingSC)
        Me.fraDestination.Controls.Add(Me.picSale)
        Me.fraDestination.Controls.Add(Me.lstCashDesk)
        Me.fraDestination.Controls.Add(Me.lblDestination)
        Me.fraDestination.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraDestination.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraDestination.Location = New System.Drawing.Point(14, 7)
        Me.fraDestination.Name = "fraDestination"
        Me.fraDestination.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraDestination.Size = New System.Drawing.Size(572, 149)
        Me.fraDestination.TabIndex = 0
        Me.fraDestination.TabStop = False
        '
        'picSendingSC
        '
        Me.picSendingSC.Cursor = System.Windows.Forms.Cursors.Default
        Me.picSendingSC.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.picSendingSC.ForeColor = System.Drawing.SystemColors.WindowText
        Me.picSendingSC.Image = CType(resources.GetObject("picSendingSC.Image"), System.Drawing.Image)
        Me.picSendingSC.Location = New System.Drawing.Point(30, 50)
        Me.picSendingSC.Name = "picSendingSC"
        Me.picSendingSC.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.picSendingSC.Size = New System.Drawing.Size(32, 32)
        Me.picSendingSC.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.picSendingSC.TabIndex = 8
        Me.picSendingSC.TabStop = False
        '
        'picSale
        '
        Me.picSale.Cursor = System.Windows.Forms.Cursors.Default
        Me.picSale.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.picSale.ForeColor = System.Drawing.SystemColors.WindowText
        Me.picSale.Image = CType(resources.GetObject("picSale.Image"), System.Drawing.Image)
        Me.picSale.Location = New System.Drawing.Point(66, 50)
        Me.picSale.Name = "picSale"
        Me.picSale.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.picSale.Size = New System.Drawing.Size(32, 32)
        Me.picSale.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.picSale.TabIndex = 7
        Me.picSale.TabStop = False
        '
        'lstCashDesk
        '
        Me.lstCashDesk.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lstCashDesk.BackColor = System.Drawing.SystemColors.Window
        Me.lstCashDesk.Cursor = System.Windows.Forms.Cursors.Default
        Me.lstCashDesk.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstCashDesk.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lstCashDesk.ItemHeight = 16
        Me.lstCashDesk.Location = New System.Drawing.Point(157, 22)
        Me.lstCashDesk.Name = "lstCashDesk"
        Me.lstCashDesk.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lstCashDesk.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.lstCashDesk.Size = New System.Drawing.Size(373, 100)
        Me.lstCashDesk.TabIndex = 1
        '
        'lblDestination
        '
        Me.lblDestination.AutoSize = True
        Me.lblDestination.BackColor = System.Drawing.SystemColors.Control
        Me.lblDestination.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblDestination.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDestination.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblDestination.Location = New System.Drawing.Point(29, 22)
        Me.lblDestination.Name = "lblDestination"
        Me.lblDestination.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblDestination.Size = New System.Drawing.Size(80, 16)
        Me.lblDestination.TabIndex = 2
        Me.lblDestination.Text = "Destination :"
        '
        'List
        '
        Me.List.AllowColMove = False
        Me.List.AllowColSelect = False
        Me.List.AllowFilter = False
        Me.List.AllowRowSelect = False
        Me.List.AllowSort = False
        Me.List.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.List.CaptionHeight = 17
        Me.List.ExtendRightColumn = True
        Me.List.FetchRowStyles = True
        Me.List.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.List.GroupByCaption = "Drag a column header here to group by that column"
        Me.List.Images.Add(CType(resources.GetObject("List.Images"), System.Drawing.Image))
        Me.List.Location = New System.Drawing.Point(14, 168)
        Me.List.MarqueeStyle = C1.Win.C1TrueDBGrid.MarqueeEnum.FloatingEditor
        Me.List.MultiSelect = C1.Win.C1TrueDBGrid.MultiSelectEnum.Simple
        Me.List.Name = "List"
        Me.List.PreviewInfo.Location = New System.Drawing.Point(0, 0)
        Me.List.PreviewInfo.Size = New System.Drawing.Size(0, 0)
        Me.List.PreviewInfo.ZoomFactor = 75
        Me.List.PrintInfo.PageSettings = CType(resources.GetObject("List.PrintInfo.PageSettings"), System.Drawing.Printing.PageSettings)
        Me.List.RowHeight = 15
        Me.List.Size = New System.Drawing.Size(572, 225)
        Me.List.TabIndex = 6
        Me.List.PropBag = resources.GetString("List.PropBag")
        '
        'frmSendingSC
        '
        Me.AcceptButton = Me.cmdSending
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 16)
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton = Me.cmdClose
        Me.ClientSize = New System.Drawing.Size(598, 442)
        Me.Controls.Add(Me.cmdHelp)
        Me.Controls.Add(Me.cmdSending)
        Me.Controls.Add(Me.cmdClose)
        Me.Controls.Add(Me.fraDestination)
        Me.Controls.Add(Me.List)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(3, 22)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(606, 476)
        Me.Name = "frmSendingSC"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Emission des configurations de vente"
        Me.fraDestination.ResumeLayout(False)
        Me.fraDestination.PerformLayout()
        CType(Me.picSendingSC, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picSale, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.List, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
#End Region 
End Class
