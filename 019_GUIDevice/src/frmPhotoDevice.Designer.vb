Option Explicit On
Option Strict Off

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPhotoDevice
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		If m_vb6FormDefInstance Is Nothing Then
			If m_InitializingDefInstance Then
				m_vb6FormDefInstance = Me
			Else
				Try 
					'For the start-up form, the first instance created is the default instance.
					If System.Reflection.Assembly.GetExecutingAssembly.EntryPoint.DeclaringType Is Me.GetType Then
						m_vb6FormDefInstance = Me
					End If
				Catch
				End Try
			End If
		End If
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
	Public WithEvents cmdConfig As System.Windows.Forms.Button
	Public WithEvents Picture1 As System.Windows.Forms.PictureBox
	Public WithEvents cmdOK As System.Windows.Forms.Button
	Public WithEvents cmdCancel As System.Windows.Forms.Button
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmPhotoDevice))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.cmdHelp = New System.Windows.Forms.Button
        Me.cmdConfig = New System.Windows.Forms.Button
        Me.Picture1 = New System.Windows.Forms.PictureBox
        Me.cmdOK = New System.Windows.Forms.Button
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.chkCamera = New System.Windows.Forms.CheckBox
        Me.fraCamera = New System.Windows.Forms.GroupBox
        Me.optDirectShow = New System.Windows.Forms.RadioButton
        Me.optVideoForWindows = New System.Windows.Forms.RadioButton
        Me.lblMode = New System.Windows.Forms.Label
        Me.lblCamera = New System.Windows.Forms.Label
        Me.cboDriver = New System.Windows.Forms.ComboBox
        CType(Me.Picture1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.fraCamera.SuspendLayout()
        Me.SuspendLayout()
        '
        'cmdHelp
        '
        Me.cmdHelp.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdHelp.BackColor = System.Drawing.SystemColors.Control
        Me.cmdHelp.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdHelp.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdHelp.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdHelp.Location = New System.Drawing.Point(546, 156)
        Me.cmdHelp.Name = "cmdHelp"
        Me.cmdHelp.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdHelp.Size = New System.Drawing.Size(80, 27)
        Me.cmdHelp.TabIndex = 4
        Me.cmdHelp.Text = "cmdHelp"
        Me.cmdHelp.UseVisualStyleBackColor = True
        '
        'cmdConfig
        '
        Me.cmdConfig.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdConfig.BackColor = System.Drawing.SystemColors.Control
        Me.cmdConfig.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdConfig.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdConfig.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdConfig.Location = New System.Drawing.Point(465, 25)
        Me.cmdConfig.Name = "cmdConfig"
        Me.cmdConfig.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdConfig.Size = New System.Drawing.Size(80, 27)
        Me.cmdConfig.TabIndex = 2
        Me.cmdConfig.Text = "Configurer"
        Me.cmdConfig.UseVisualStyleBackColor = True
        '
        'Picture1
        '
        Me.Picture1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Picture1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Picture1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Picture1.Image = CType(resources.GetObject("Picture1.Image"), System.Drawing.Image)
        Me.Picture1.Location = New System.Drawing.Point(584, 12)
        Me.Picture1.Name = "Picture1"
        Me.Picture1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Picture1.Size = New System.Drawing.Size(32, 32)
        Me.Picture1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.Picture1.TabIndex = 8
        Me.Picture1.TabStop = False
        '
        'cmdOK
        '
        Me.cmdOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdOK.BackColor = System.Drawing.SystemColors.Control
        Me.cmdOK.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdOK.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdOK.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdOK.Location = New System.Drawing.Point(374, 156)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdOK.Size = New System.Drawing.Size(80, 27)
        Me.cmdOK.TabIndex = 2
        Me.cmdOK.Text = "cmdOK"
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
        Me.cmdCancel.Location = New System.Drawing.Point(460, 156)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdCancel.Size = New System.Drawing.Size(80, 27)
        Me.cmdCancel.TabIndex = 3
        Me.cmdCancel.Text = "cmdCancel"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'chkCamera
        '
        Me.chkCamera.BackColor = System.Drawing.SystemColors.Control
        Me.chkCamera.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkCamera.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkCamera.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkCamera.Location = New System.Drawing.Point(18, 15)
        Me.chkCamera.Name = "chkCamera"
        Me.chkCamera.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkCamera.Size = New System.Drawing.Size(113, 20)
        Me.chkCamera.TabIndex = 0
        Me.chkCamera.Text = "chkCamera"
        Me.chkCamera.UseVisualStyleBackColor = False
        '
        'fraCamera
        '
        Me.fraCamera.Controls.Add(Me.optDirectShow)
        Me.fraCamera.Controls.Add(Me.optVideoForWindows)
        Me.fraCamera.Controls.Add(Me.lblMode)
        Me.fraCamera.Controls.Add(Me.lblCamera)
        Me.fraCamera.Controls.Add(Me.cboDriver)
        Me.fraCamera.Controls.Add(Me.cmdConfig)
        Me.fraCamera.Location = New System.Drawing.Point(12, 25)
        Me.fraCamera.Name = "fraCamera"
        Me.fraCamera.Size = New System.Drawing.Size(551, 107)
        Me.fraCamera.TabIndex = 1
        Me.fraCamera.TabStop = False
        '
        'optDirectShow
        '
        Me.optDirectShow.AutoSize = True
        Me.optDirectShow.Location = New System.Drawing.Point(308, 61)
        Me.optDirectShow.Name = "optDirectShow"
        Me.optDirectShow.Size = New System.Drawing.Size(91, 20)
        Me.optDirectShow.TabIndex = 5
        Me.optDirectShow.TabStop = True
        Me.optDirectShow.Text = "DirectShow"
        Me.optDirectShow.UseVisualStyleBackColor = True
        '
        'optVideoForWindows
        '
        Me.optVideoForWindows.AutoSize = True
        Me.optVideoForWindows.Location = New System.Drawing.Point(96, 61)
        Me.optVideoForWindows.Name = "optVideoForWindows"
        Me.optVideoForWindows.Size = New System.Drawing.Size(137, 20)
        Me.optVideoForWindows.TabIndex = 4
        Me.optVideoForWindows.TabStop = True
        Me.optVideoForWindows.Text = "Video For Windows"
        Me.optVideoForWindows.UseVisualStyleBackColor = True
        '
        'lblMode
        '
        Me.lblMode.AutoSize = True
        Me.lblMode.Location = New System.Drawing.Point(6, 63)
        Me.lblMode.Name = "lblMode"
        Me.lblMode.Size = New System.Drawing.Size(48, 16)
        Me.lblMode.TabIndex = 3
        Me.lblMode.Text = "Mode :"
        '
        'lblCamera
        '
        Me.lblCamera.AutoSize = True
        Me.lblCamera.Location = New System.Drawing.Point(6, 28)
        Me.lblCamera.Name = "lblCamera"
        Me.lblCamera.Size = New System.Drawing.Size(62, 16)
        Me.lblCamera.TabIndex = 0
        Me.lblCamera.Text = "Camera :"
        '
        'cboDriver
        '
        Me.cboDriver.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboDriver.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboDriver.FormattingEnabled = True
        Me.cboDriver.Location = New System.Drawing.Point(96, 25)
        Me.cboDriver.Name = "cboDriver"
        Me.cboDriver.Size = New System.Drawing.Size(351, 24)
        Me.cboDriver.TabIndex = 1
        '
        'frmPhotoDevice
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 16)
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(631, 201)
        Me.Controls.Add(Me.chkCamera)
        Me.Controls.Add(Me.fraCamera)
        Me.Controls.Add(Me.cmdHelp)
        Me.Controls.Add(Me.Picture1)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.cmdCancel)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(191, 134)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(453, 153)
        Me.Name = "frmPhotoDevice"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "frmPhotoDevice"
        CType(Me.Picture1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.fraCamera.ResumeLayout(False)
        Me.fraCamera.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
	Friend WithEvents fraCamera As System.Windows.Forms.GroupBox
	Friend WithEvents cboDriver As System.Windows.Forms.ComboBox
	Friend WithEvents optDirectShow As System.Windows.Forms.RadioButton
	Friend WithEvents optVideoForWindows As System.Windows.Forms.RadioButton
	Friend WithEvents lblMode As System.Windows.Forms.Label
	Friend WithEvents lblCamera As System.Windows.Forms.Label
    Public WithEvents chkCamera As System.Windows.Forms.CheckBox
#End Region 
End Class
