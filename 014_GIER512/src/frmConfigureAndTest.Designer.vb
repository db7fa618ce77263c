<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmConfigureAndTest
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
	Public WithEvents cmdSendBinary As System.Windows.Forms.Button
	Public WithEvents cmdTest As System.Windows.Forms.Button
	Public WithEvents lstTest As System.Windows.Forms.ListBox
	Public WithEvents frmTest As System.Windows.Forms.GroupBox
	Public WithEvents cmdQuit As System.Windows.Forms.Button
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
Me.components = New System.ComponentModel.Container
Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmConfigureAndTest))
Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
Me.cmdSendBinary = New System.Windows.Forms.Button
Me.frmTest = New System.Windows.Forms.GroupBox
Me.cmdTest = New System.Windows.Forms.Button
Me.lstTest = New System.Windows.Forms.ListBox
Me.cmdQuit = New System.Windows.Forms.Button
Me.frmTest.SuspendLayout()
Me.SuspendLayout()
'
'cmdSendBinary
'
Me.cmdSendBinary.BackColor = System.Drawing.SystemColors.Control
Me.cmdSendBinary.Cursor = System.Windows.Forms.Cursors.Default
Me.cmdSendBinary.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.cmdSendBinary.ForeColor = System.Drawing.SystemColors.ControlText
Me.cmdSendBinary.Location = New System.Drawing.Point(90, 152)
Me.cmdSendBinary.Name = "cmdSendBinary"
Me.cmdSendBinary.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.cmdSendBinary.Size = New System.Drawing.Size(177, 27)
Me.cmdSendBinary.TabIndex = 2
Me.cmdSendBinary.Text = "cmdSendBinary"
Me.cmdSendBinary.UseVisualStyleBackColor = True
'
'frmTest
'
Me.frmTest.BackColor = System.Drawing.SystemColors.Control
Me.frmTest.Controls.Add(Me.cmdTest)
Me.frmTest.Controls.Add(Me.lstTest)
Me.frmTest.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.frmTest.ForeColor = System.Drawing.SystemColors.ControlText
Me.frmTest.Location = New System.Drawing.Point(8, 8)
Me.frmTest.Name = "frmTest"
Me.frmTest.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.frmTest.Size = New System.Drawing.Size(345, 121)
Me.frmTest.TabIndex = 4
Me.frmTest.TabStop = False
Me.frmTest.Text = "frmTest"
'
'cmdTest
'
Me.cmdTest.BackColor = System.Drawing.SystemColors.Control
Me.cmdTest.Cursor = System.Windows.Forms.Cursors.Default
Me.cmdTest.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.cmdTest.ForeColor = System.Drawing.SystemColors.ControlText
Me.cmdTest.Location = New System.Drawing.Point(232, 42)
Me.cmdTest.Name = "cmdTest"
Me.cmdTest.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.cmdTest.Size = New System.Drawing.Size(97, 33)
Me.cmdTest.TabIndex = 1
Me.cmdTest.Text = "cmdTest"
Me.cmdTest.UseVisualStyleBackColor = True
'
'lstTest
'
Me.lstTest.BackColor = System.Drawing.SystemColors.Window
Me.lstTest.Cursor = System.Windows.Forms.Cursors.Default
Me.lstTest.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.lstTest.ForeColor = System.Drawing.SystemColors.WindowText
Me.lstTest.ItemHeight = 16
Me.lstTest.Location = New System.Drawing.Point(16, 24)
Me.lstTest.Name = "lstTest"
Me.lstTest.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.lstTest.Size = New System.Drawing.Size(201, 68)
Me.lstTest.TabIndex = 0
'
'cmdQuit
'
Me.cmdQuit.BackColor = System.Drawing.SystemColors.Control
Me.cmdQuit.Cursor = System.Windows.Forms.Cursors.Default
Me.cmdQuit.DialogResult = System.Windows.Forms.DialogResult.Cancel
Me.cmdQuit.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.cmdQuit.ForeColor = System.Drawing.SystemColors.ControlText
Me.cmdQuit.Location = New System.Drawing.Point(273, 152)
Me.cmdQuit.Name = "cmdQuit"
Me.cmdQuit.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.cmdQuit.Size = New System.Drawing.Size(80, 27)
Me.cmdQuit.TabIndex = 3
Me.cmdQuit.Text = "cmdQuit"
Me.cmdQuit.UseVisualStyleBackColor = True
'
'frmConfigureAndTest
'
Me.AcceptButton = Me.cmdTest
Me.BackColor = System.Drawing.SystemColors.Control
Me.CancelButton = Me.cmdQuit
Me.ClientSize = New System.Drawing.Size(362, 189)
Me.Controls.Add(Me.cmdSendBinary)
Me.Controls.Add(Me.frmTest)
Me.Controls.Add(Me.cmdQuit)
Me.Cursor = System.Windows.Forms.Cursors.Default
Me.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
Me.Location = New System.Drawing.Point(3, 22)
Me.MaximizeBox = False
Me.MinimizeBox = False
Me.Name = "frmConfigureAndTest"
Me.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
Me.Text = "frmConfigureAndTest"
Me.frmTest.ResumeLayout(False)
Me.ResumeLayout(False)

End Sub
#End Region 
End Class
