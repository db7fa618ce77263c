<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmExport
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
	Public WithEvents cmdDelete As System.Windows.Forms.Button
	Public WithEvents cmdAdd As System.Windows.Forms.Button
	Public WithEvents ListExportIn As System.Windows.Forms.ListBox
	Public WithEvents ListExportOut As System.Windows.Forms.ListBox
	Public WithEvents lblExportSelect As System.Windows.Forms.Label
	Public WithEvents lblExport As System.Windows.Forms.Label
    Public WithEvents fraExport As System.Windows.Forms.GroupBox
    Public WithEvents cmdHelp As System.Windows.Forms.Button
    Public WithEvents cmdClose As System.Windows.Forms.Button
    Friend WithEvents TableLayoutPanel As System.Windows.Forms.TableLayoutPanel
    Public WithEvents cmdSend As System.Windows.Forms.Button
    'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmExport))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.fraExport = New System.Windows.Forms.GroupBox()
        Me.cmdDelete = New System.Windows.Forms.Button()
        Me.cmdAdd = New System.Windows.Forms.Button()
        Me.ListExportIn = New System.Windows.Forms.ListBox()
        Me.ListExportOut = New System.Windows.Forms.ListBox()
        Me.lblExportSelect = New System.Windows.Forms.Label()
        Me.lblExport = New System.Windows.Forms.Label()
        Me.cmdHelp = New System.Windows.Forms.Button()
        Me.cmdClose = New System.Windows.Forms.Button()
        Me.cmdSend = New System.Windows.Forms.Button()
        Me.TableLayoutPanel = New System.Windows.Forms.TableLayoutPanel()
        Me.fraExport.SuspendLayout()
        Me.TableLayoutPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'fraExport
        '
        Me.fraExport.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.fraExport.BackColor = System.Drawing.SystemColors.Control
        Me.fraExport.Controls.Add(Me.TableLayoutPanel)
        Me.fraExport.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraExport.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraExport.Location = New System.Drawing.Point(8, 3)
        Me.fraExport.Name = "fraExport"
        Me.fraExport.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraExport.Size = New System.Drawing.Size(553, 269)
        Me.fraExport.TabIndex = 3
        Me.fraExport.TabStop = False
        '
        'cmdDelete
        '
        Me.cmdDelete.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.cmdDelete.BackColor = System.Drawing.SystemColors.Control
        Me.cmdDelete.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdDelete.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdDelete.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdDelete.Location = New System.Drawing.Point(220, 140)
        Me.cmdDelete.Name = "cmdDelete"
        Me.cmdDelete.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdDelete.Size = New System.Drawing.Size(100, 27)
        Me.cmdDelete.TabIndex = 9
        Me.cmdDelete.Text = "Supprimer"
        Me.cmdDelete.UseVisualStyleBackColor = True
        '
        'cmdAdd
        '
        Me.cmdAdd.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.cmdAdd.BackColor = System.Drawing.SystemColors.Control
        Me.cmdAdd.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdAdd.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdAdd.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdAdd.Location = New System.Drawing.Point(220, 98)
        Me.cmdAdd.Name = "cmdAdd"
        Me.cmdAdd.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdAdd.Size = New System.Drawing.Size(100, 27)
        Me.cmdAdd.TabIndex = 8
        Me.cmdAdd.Text = "Ajouter"
        Me.cmdAdd.UseVisualStyleBackColor = True
        '
        'ListExportIn
        '
        Me.ListExportIn.BackColor = System.Drawing.SystemColors.Window
        Me.ListExportIn.Cursor = System.Windows.Forms.Cursors.Default
        Me.ListExportIn.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ListExportIn.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ListExportIn.ForeColor = System.Drawing.SystemColors.WindowText
        Me.ListExportIn.IntegralHeight = False
        Me.ListExportIn.ItemHeight = 16
        Me.ListExportIn.Location = New System.Drawing.Point(340, 33)
        Me.ListExportIn.Name = "ListExportIn"
        Me.ListExportIn.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TableLayoutPanel.SetRowSpan(Me.ListExportIn, 3)
        Me.ListExportIn.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.ListExportIn.Size = New System.Drawing.Size(198, 199)
        Me.ListExportIn.TabIndex = 5
        '
        'ListExportOut
        '
        Me.ListExportOut.BackColor = System.Drawing.SystemColors.Window
        Me.ListExportOut.Cursor = System.Windows.Forms.Cursors.Default
        Me.ListExportOut.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ListExportOut.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ListExportOut.ForeColor = System.Drawing.SystemColors.WindowText
        Me.ListExportOut.IntegralHeight = False
        Me.ListExportOut.ItemHeight = 16
        Me.ListExportOut.Location = New System.Drawing.Point(3, 33)
        Me.ListExportOut.Name = "ListExportOut"
        Me.ListExportOut.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TableLayoutPanel.SetRowSpan(Me.ListExportOut, 3)
        Me.ListExportOut.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.ListExportOut.Size = New System.Drawing.Size(198, 199)
        Me.ListExportOut.TabIndex = 4
        '
        'lblExportSelect
        '
        Me.lblExportSelect.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.lblExportSelect.BackColor = System.Drawing.SystemColors.Control
        Me.lblExportSelect.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblExportSelect.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblExportSelect.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblExportSelect.Location = New System.Drawing.Point(340, 2)
        Me.lblExportSelect.Name = "lblExportSelect"
        Me.lblExportSelect.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblExportSelect.Size = New System.Drawing.Size(198, 25)
        Me.lblExportSelect.TabIndex = 7
        Me.lblExportSelect.Text = "Données à exporter"
        '
        'lblExport
        '
        Me.lblExport.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.lblExport.BackColor = System.Drawing.SystemColors.Control
        Me.lblExport.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblExport.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblExport.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblExport.Location = New System.Drawing.Point(3, 6)
        Me.lblExport.Name = "lblExport"
        Me.lblExport.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblExport.Size = New System.Drawing.Size(185, 17)
        Me.lblExport.TabIndex = 6
        Me.lblExport.Text = "Exports disponibles"
        '
        'cmdHelp
        '
        Me.cmdHelp.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdHelp.BackColor = System.Drawing.SystemColors.Control
        Me.cmdHelp.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdHelp.Enabled = False
        Me.cmdHelp.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdHelp.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdHelp.Location = New System.Drawing.Point(479, 286)
        Me.cmdHelp.Name = "cmdHelp"
        Me.cmdHelp.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdHelp.Size = New System.Drawing.Size(80, 27)
        Me.cmdHelp.TabIndex = 2
        Me.cmdHelp.Text = "Help"
        Me.cmdHelp.UseVisualStyleBackColor = True
        '
        'cmdClose
        '
        Me.cmdClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdClose.BackColor = System.Drawing.SystemColors.Control
        Me.cmdClose.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdClose.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdClose.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdClose.Location = New System.Drawing.Point(393, 286)
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdClose.Size = New System.Drawing.Size(80, 27)
        Me.cmdClose.TabIndex = 1
        Me.cmdClose.Text = "cmdClose"
        Me.cmdClose.UseVisualStyleBackColor = True
        '
        'cmdSend
        '
        Me.cmdSend.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdSend.BackColor = System.Drawing.SystemColors.Control
        Me.cmdSend.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdSend.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdSend.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdSend.Location = New System.Drawing.Point(277, 286)
        Me.cmdSend.Name = "cmdSend"
        Me.cmdSend.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdSend.Size = New System.Drawing.Size(110, 27)
        Me.cmdSend.TabIndex = 0
        Me.cmdSend.Text = "cmdSend"
        Me.cmdSend.UseVisualStyleBackColor = True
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
        Me.TableLayoutPanel.Controls.Add(Me.lblExport, 0, 0)
        Me.TableLayoutPanel.Controls.Add(Me.ListExportIn, 2, 1)
        Me.TableLayoutPanel.Controls.Add(Me.cmdDelete, 1, 3)
        Me.TableLayoutPanel.Controls.Add(Me.lblExportSelect, 2, 0)
        Me.TableLayoutPanel.Controls.Add(Me.ListExportOut, 0, 1)
        Me.TableLayoutPanel.Controls.Add(Me.cmdAdd, 1, 1)
        Me.TableLayoutPanel.Location = New System.Drawing.Point(6, 22)
        Me.TableLayoutPanel.Name = "TableLayoutPanel"
        Me.TableLayoutPanel.RowCount = 4
        Me.TableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 30.0!))
        Me.TableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 9.0!))
        Me.TableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel.Size = New System.Drawing.Size(541, 235)
        Me.TableLayoutPanel.TabIndex = 10
        '
        'frmExport
        '
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton = Me.cmdClose
        Me.ClientSize = New System.Drawing.Size(570, 326)
        Me.Controls.Add(Me.fraExport)
        Me.Controls.Add(Me.cmdHelp)
        Me.Controls.Add(Me.cmdClose)
        Me.Controls.Add(Me.cmdSend)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(3, 22)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(578, 360)
        Me.Name = "frmExport"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Export des donnees"
        Me.fraExport.ResumeLayout(False)
        Me.TableLayoutPanel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
#End Region 
End Class
