<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmConfigCamera
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmConfigCamera))
        Me.fraCapture = New System.Windows.Forms.Panel
        Me.picCapture = New System.Windows.Forms.PictureBox
        Me.cmdFormat = New System.Windows.Forms.Button
        Me.cmdSource = New System.Windows.Forms.Button
        Me.cmdClose = New System.Windows.Forms.Button
        Me.fraCapture.SuspendLayout()
        CType(Me.picCapture, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'fraCapture
        '
        Me.fraCapture.BackColor = System.Drawing.SystemColors.Control
        Me.fraCapture.Controls.Add(Me.picCapture)
        Me.fraCapture.Cursor = System.Windows.Forms.Cursors.Default
        Me.fraCapture.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraCapture.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraCapture.Location = New System.Drawing.Point(20, 8)
        Me.fraCapture.Name = "fraCapture"
        Me.fraCapture.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraCapture.Size = New System.Drawing.Size(210, 240)
        Me.fraCapture.TabIndex = 2
        '
        'picCapture
        '
        Me.picCapture.Location = New System.Drawing.Point(-55, 0)
        Me.picCapture.Name = "picCapture"
        Me.picCapture.Size = New System.Drawing.Size(320, 240)
        Me.picCapture.TabIndex = 0
        Me.picCapture.TabStop = False
        '
        'cmdFormat
        '
        Me.cmdFormat.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdFormat.Location = New System.Drawing.Point(288, 24)
        Me.cmdFormat.Name = "cmdFormat"
        Me.cmdFormat.Size = New System.Drawing.Size(80, 27)
        Me.cmdFormat.TabIndex = 6
        Me.cmdFormat.Text = "Format"
        Me.cmdFormat.UseVisualStyleBackColor = True
        '
        'cmdSource
        '
        Me.cmdSource.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdSource.Location = New System.Drawing.Point(288, 57)
        Me.cmdSource.Name = "cmdSource"
        Me.cmdSource.Size = New System.Drawing.Size(80, 27)
        Me.cmdSource.TabIndex = 7
        Me.cmdSource.Text = "Source"
        Me.cmdSource.UseVisualStyleBackColor = True
        '
        'cmdClose
        '
        Me.cmdClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdClose.Location = New System.Drawing.Point(290, 215)
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.Size = New System.Drawing.Size(80, 27)
        Me.cmdClose.TabIndex = 8
        Me.cmdClose.Text = "cmdClose"
        Me.cmdClose.UseVisualStyleBackColor = True
        '
        'frmConfigCamera
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(382, 254)
        Me.Controls.Add(Me.cmdClose)
        Me.Controls.Add(Me.cmdSource)
        Me.Controls.Add(Me.cmdFormat)
        Me.Controls.Add(Me.fraCapture)
        Me.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(398, 292)
        Me.Name = "frmConfigCamera"
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "frmConfigCamera"
        Me.fraCapture.ResumeLayout(False)
        CType(Me.picCapture, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Public WithEvents fraCapture As System.Windows.Forms.Panel
    Friend WithEvents cmdFormat As System.Windows.Forms.Button
    Friend WithEvents cmdSource As System.Windows.Forms.Button
    Friend WithEvents picCapture As System.Windows.Forms.PictureBox
    Friend WithEvents cmdClose As System.Windows.Forms.Button
End Class
