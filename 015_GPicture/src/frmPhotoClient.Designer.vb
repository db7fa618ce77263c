<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPhotoClient
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(Disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
    Public ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents cmdCapture As System.Windows.Forms.Button
    Public WithEvents cmdOK As System.Windows.Forms.Button
    Public WithEvents cmdCancel As System.Windows.Forms.Button
    Public WithEvents pctPhoto As System.Windows.Forms.PictureBox
    Public WithEvents fraCapture As System.Windows.Forms.Panel
    Friend WithEvents picDisplay As System.Windows.Forms.PictureBox
    Friend WithEvents picCapture As System.Windows.Forms.PictureBox
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmPhotoClient))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.cmdCapture = New System.Windows.Forms.Button
        Me.cmdOK = New System.Windows.Forms.Button
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.pctPhoto = New System.Windows.Forms.PictureBox
        Me.fraCapture = New System.Windows.Forms.Panel
        Me.picCapture = New System.Windows.Forms.PictureBox
        Me.picDisplay = New System.Windows.Forms.PictureBox
        CType(Me.pctPhoto, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.fraCapture.SuspendLayout()
        CType(Me.picCapture, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picDisplay, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'cmdCapture
        '
        Me.cmdCapture.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCapture.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdCapture.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdCapture.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCapture.Location = New System.Drawing.Point(286, 121)
        Me.cmdCapture.Name = "cmdCapture"
        Me.cmdCapture.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdCapture.Size = New System.Drawing.Size(118, 27)
        Me.cmdCapture.TabIndex = 3
        Me.cmdCapture.Text = "cmdCapture >"
        Me.cmdCapture.UseVisualStyleBackColor = True
        '
        'cmdOK
        '
        Me.cmdOK.BackColor = System.Drawing.SystemColors.Control
        Me.cmdOK.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdOK.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdOK.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdOK.Location = New System.Drawing.Point(509, 294)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdOK.Size = New System.Drawing.Size(80, 27)
        Me.cmdOK.TabIndex = 2
        Me.cmdOK.Text = "cmdOK"
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCancel.Location = New System.Drawing.Point(595, 294)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdCancel.Size = New System.Drawing.Size(80, 27)
        Me.cmdCancel.TabIndex = 1
        Me.cmdCancel.Text = "cmdCancel"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'pctPhoto
        '
        Me.pctPhoto.BackColor = System.Drawing.SystemColors.Control
        Me.pctPhoto.Cursor = System.Windows.Forms.Cursors.Default
        Me.pctPhoto.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.pctPhoto.ForeColor = System.Drawing.SystemColors.WindowText
        Me.pctPhoto.Image = CType(resources.GetObject("pctPhoto.Image"), System.Drawing.Image)
        Me.pctPhoto.Location = New System.Drawing.Point(329, 30)
        Me.pctPhoto.Name = "pctPhoto"
        Me.pctPhoto.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.pctPhoto.Size = New System.Drawing.Size(32, 32)
        Me.pctPhoto.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.pctPhoto.TabIndex = 0
        Me.pctPhoto.TabStop = False
        '
        'fraCapture
        '
        Me.fraCapture.BackColor = System.Drawing.SystemColors.Control
        Me.fraCapture.Controls.Add(Me.picCapture)
        Me.fraCapture.Cursor = System.Windows.Forms.Cursors.Default
        Me.fraCapture.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraCapture.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraCapture.Location = New System.Drawing.Point(16, 16)
        Me.fraCapture.Name = "fraCapture"
        Me.fraCapture.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraCapture.Size = New System.Drawing.Size(210, 240)
        Me.fraCapture.TabIndex = 5
        '
        'picCapture
        '
        Me.picCapture.Location = New System.Drawing.Point(-55, 0)
        Me.picCapture.Name = "picCapture"
        Me.picCapture.Size = New System.Drawing.Size(320, 240)
        Me.picCapture.TabIndex = 0
        Me.picCapture.TabStop = False
        '
        'picDisplay
        '
        Me.picDisplay.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.picDisplay.Location = New System.Drawing.Point(465, 16)
        Me.picDisplay.Name = "picDisplay"
        Me.picDisplay.Size = New System.Drawing.Size(210, 240)
        Me.picDisplay.TabIndex = 6
        Me.picDisplay.TabStop = False
        '
        'frmPhotoClient
        '
        Me.AcceptButton = Me.cmdCapture
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(690, 333)
        Me.Controls.Add(Me.picDisplay)
        Me.Controls.Add(Me.fraCapture)
        Me.Controls.Add(Me.cmdCapture)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.pctPhoto)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(3, 23)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmPhotoClient"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "frmPhotoClient"
        CType(Me.pctPhoto, System.ComponentModel.ISupportInitialize).EndInit()
        Me.fraCapture.ResumeLayout(False)
        CType(Me.picCapture, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picDisplay, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
