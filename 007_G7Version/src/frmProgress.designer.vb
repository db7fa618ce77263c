<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmProgress
	Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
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
	Public WithEvents lblConvert As System.Windows.Forms.Label
	Public WithEvents lblWait As System.Windows.Forms.Label
	Public WithEvents lblProgress As System.Windows.Forms.Label
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmProgress))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.lblConvert = New System.Windows.Forms.Label
        Me.lblWait = New System.Windows.Forms.Label
        Me.lblProgress = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'lblConvert
        '
        Me.lblConvert.BackColor = System.Drawing.SystemColors.Control
        Me.lblConvert.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblConvert.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblConvert.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblConvert.Location = New System.Drawing.Point(8, 120)
        Me.lblConvert.Name = "lblConvert"
        Me.lblConvert.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblConvert.Size = New System.Drawing.Size(529, 25)
        Me.lblConvert.TabIndex = 2
        Me.lblConvert.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'lblWait
        '
        Me.lblWait.BackColor = System.Drawing.SystemColors.Control
        Me.lblWait.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblWait.Font = New System.Drawing.Font("Tahoma", 18.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblWait.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblWait.Location = New System.Drawing.Point(8, 72)
        Me.lblWait.Name = "lblWait"
        Me.lblWait.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblWait.Size = New System.Drawing.Size(529, 25)
        Me.lblWait.TabIndex = 1
        Me.lblWait.Text = "Veuillez patienter..."
        Me.lblWait.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'lblProgress
        '
        Me.lblProgress.AutoSize = True
        Me.lblProgress.BackColor = System.Drawing.SystemColors.Control
        Me.lblProgress.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblProgress.Font = New System.Drawing.Font("Tahoma", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblProgress.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.lblProgress.Location = New System.Drawing.Point(11, 9)
        Me.lblProgress.Name = "lblProgress"
        Me.lblProgress.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblProgress.Size = New System.Drawing.Size(465, 23)
        Me.lblProgress.TabIndex = 0
        Me.lblProgress.Text = "Création / Conversion des bases de données en cours."
        Me.lblProgress.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'frmProgress
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(546, 165)
        Me.Controls.Add(Me.lblConvert)
        Me.Controls.Add(Me.lblWait)
        Me.Controls.Add(Me.lblProgress)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(3, 19)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmProgress"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Flexible - © TORVOZO France S.A. 1999-"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
#End Region 
End Class
