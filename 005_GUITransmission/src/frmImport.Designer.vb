<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmImport
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponent()
	End Sub
	'Form overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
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
	Public WithEvents cmdImport As System.Windows.Forms.Button
	Public WithEvents CmdDelete As System.Windows.Forms.Button
	Public WithEvents CmdAdd As System.Windows.Forms.Button
	Public WithEvents ListImportin As System.Windows.Forms.ListBox
	Public WithEvents ListImportout As System.Windows.Forms.ListBox
	Public WithEvents lblImportselected As System.Windows.Forms.Label
	Public WithEvents lblImport As System.Windows.Forms.Label
	Public WithEvents fraImport As System.Windows.Forms.GroupBox
	Public WithEvents cmdCancel As System.Windows.Forms.Button
	Friend WithEvents TableLayoutPanel As System.Windows.Forms.TableLayoutPanel
	Public WithEvents cmdHelp As System.Windows.Forms.Button
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmImport))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.cmdImport = New System.Windows.Forms.Button()
        Me.fraImport = New System.Windows.Forms.GroupBox()
        Me.CmdDelete = New System.Windows.Forms.Button()
        Me.CmdAdd = New System.Windows.Forms.Button()
        Me.ListImportin = New System.Windows.Forms.ListBox()
        Me.ListImportout = New System.Windows.Forms.ListBox()
        Me.lblImportselected = New System.Windows.Forms.Label()
        Me.lblImport = New System.Windows.Forms.Label()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.cmdHelp = New System.Windows.Forms.Button()
        Me.TableLayoutPanel = New System.Windows.Forms.TableLayoutPanel()
        Me.fraImport.SuspendLayout()
        Me.TableLayoutPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'cmdImport
        '
        Me.cmdImport.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdImport.BackColor = System.Drawing.SystemColors.Control
        Me.cmdImport.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdImport.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdImport.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdImport.Location = New System.Drawing.Point(266, 278)
        Me.cmdImport.Name = "cmdImport"
        Me.cmdImport.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdImport.Size = New System.Drawing.Size(104, 27)
        Me.cmdImport.TabIndex = 9
        Me.cmdImport.Text = "Importer"
        Me.cmdImport.UseVisualStyleBackColor = True
        '
        'fraImport
        '
        Me.fraImport.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.fraImport.BackColor = System.Drawing.SystemColors.Control
        Me.fraImport.Controls.Add(Me.TableLayoutPanel)
        Me.fraImport.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraImport.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraImport.Location = New System.Drawing.Point(9, 9)
        Me.fraImport.Name = "fraImport"
        Me.fraImport.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraImport.Size = New System.Drawing.Size(535, 256)
        Me.fraImport.TabIndex = 2
        Me.fraImport.TabStop = False
        '
        'CmdDelete
        '
        Me.CmdDelete.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.CmdDelete.BackColor = System.Drawing.SystemColors.Control
        Me.CmdDelete.Cursor = System.Windows.Forms.Cursors.Default
        Me.CmdDelete.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CmdDelete.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CmdDelete.Location = New System.Drawing.Point(206, 140)
        Me.CmdDelete.Name = "CmdDelete"
        Me.CmdDelete.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CmdDelete.Size = New System.Drawing.Size(110, 27)
        Me.CmdDelete.TabIndex = 6
        Me.CmdDelete.Text = "Supprimer"
        Me.CmdDelete.UseVisualStyleBackColor = True
        '
        'CmdAdd
        '
        Me.CmdAdd.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.CmdAdd.BackColor = System.Drawing.SystemColors.Control
        Me.CmdAdd.Cursor = System.Windows.Forms.Cursors.Default
        Me.CmdAdd.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CmdAdd.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CmdAdd.Location = New System.Drawing.Point(206, 98)
        Me.CmdAdd.Name = "CmdAdd"
        Me.CmdAdd.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CmdAdd.Size = New System.Drawing.Size(110, 27)
        Me.CmdAdd.TabIndex = 5
        Me.CmdAdd.Text = "Ajouter"
        Me.CmdAdd.UseVisualStyleBackColor = True
        '
        'ListImportin
        '
        Me.ListImportin.BackColor = System.Drawing.SystemColors.Window
        Me.ListImportin.Cursor = System.Windows.Forms.Cursors.Default
        Me.ListImportin.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ListImportin.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ListImportin.ForeColor = System.Drawing.SystemColors.WindowText
        Me.ListImportin.IntegralHeight = False
        Me.ListImportin.ItemHeight = 16
        Me.ListImportin.Location = New System.Drawing.Point(331, 33)
        Me.ListImportin.Name = "ListImportin"
        Me.ListImportin.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TableLayoutPanel.SetRowSpan(Me.ListImportin, 3)
        Me.ListImportin.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.ListImportin.Size = New System.Drawing.Size(189, 199)
        Me.ListImportin.TabIndex = 4
        '
        'ListImportout
        '
        Me.ListImportout.BackColor = System.Drawing.SystemColors.Window
        Me.ListImportout.Cursor = System.Windows.Forms.Cursors.Default
        Me.ListImportout.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ListImportout.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ListImportout.ForeColor = System.Drawing.SystemColors.WindowText
        Me.ListImportout.IntegralHeight = False
        Me.ListImportout.ItemHeight = 16
        Me.ListImportout.Location = New System.Drawing.Point(3, 33)
        Me.ListImportout.Name = "ListImportout"
        Me.ListImportout.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TableLayoutPanel.SetRowSpan(Me.ListImportout, 3)
        Me.ListImportout.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.ListImportout.Size = New System.Drawing.Size(189, 199)
        Me.ListImportout.TabIndex = 3
        '
        'lblImportselected
        '
        Me.lblImportselected.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.lblImportselected.BackColor = System.Drawing.SystemColors.Control
        Me.lblImportselected.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblImportselected.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblImportselected.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblImportselected.Location = New System.Drawing.Point(331, 6)
        Me.lblImportselected.Name = "lblImportselected"
        Me.lblImportselected.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblImportselected.Size = New System.Drawing.Size(189, 17)
        Me.lblImportselected.TabIndex = 8
        Me.lblImportselected.Text = "Données selectionnées"
        '
        'lblImport
        '
        Me.lblImport.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.lblImport.BackColor = System.Drawing.SystemColors.Control
        Me.lblImport.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblImport.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblImport.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblImport.Location = New System.Drawing.Point(3, 6)
        Me.lblImport.Name = "lblImport"
        Me.lblImport.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblImport.Size = New System.Drawing.Size(185, 17)
        Me.lblImport.TabIndex = 7
        Me.lblImport.Text = "Import Disponible"
        '
        'cmdCancel
        '
        Me.cmdCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCancel.Location = New System.Drawing.Point(376, 278)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdCancel.Size = New System.Drawing.Size(80, 27)
        Me.cmdCancel.TabIndex = 1
        Me.cmdCancel.Text = "Annuler"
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
        Me.cmdHelp.Location = New System.Drawing.Point(462, 278)
        Me.cmdHelp.Name = "cmdHelp"
        Me.cmdHelp.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdHelp.Size = New System.Drawing.Size(80, 27)
        Me.cmdHelp.TabIndex = 0
        Me.cmdHelp.Text = "aide"
        Me.cmdHelp.UseVisualStyleBackColor = True
        '
        'TableLayoutPanel
        '
        Me.TableLayoutPanel.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel.ColumnCount = 3
        Me.TableLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 133.0!))
        Me.TableLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel.Controls.Add(Me.lblImport, 0, 0)
        Me.TableLayoutPanel.Controls.Add(Me.ListImportin, 2, 1)
        Me.TableLayoutPanel.Controls.Add(Me.CmdDelete, 1, 3)
        Me.TableLayoutPanel.Controls.Add(Me.lblImportselected, 2, 0)
        Me.TableLayoutPanel.Controls.Add(Me.ListImportout, 0, 1)
        Me.TableLayoutPanel.Controls.Add(Me.CmdAdd, 1, 1)
        Me.TableLayoutPanel.Location = New System.Drawing.Point(6, 15)
        Me.TableLayoutPanel.Name = "TableLayoutPanel"
        Me.TableLayoutPanel.RowCount = 4
        Me.TableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 30.0!))
        Me.TableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 9.0!))
        Me.TableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel.Size = New System.Drawing.Size(523, 235)
        Me.TableLayoutPanel.TabIndex = 9
        '
        'frmImport
        '
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(550, 317)
        Me.Controls.Add(Me.cmdImport)
        Me.Controls.Add(Me.fraImport)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdHelp)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(3, 22)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(558, 351)
        Me.Name = "frmImport"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "frmImport"
        Me.fraImport.ResumeLayout(False)
        Me.TableLayoutPanel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
#End Region 
End Class
