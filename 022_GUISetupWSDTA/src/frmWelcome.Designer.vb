<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmWelcome
    Inherits System.Windows.Forms.Form

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmWelcome))
        Me.cmdQuit = New System.Windows.Forms.Button()
        Me.cmdDeploy = New System.Windows.Forms.Button()
        Me.lblWelcome = New System.Windows.Forms.Label()
        Me.txtTrace = New System.Windows.Forms.TextBox()
        Me.cmdLunchIISAdmin = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'cmdQuit
        '
        Me.cmdQuit.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdQuit.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdQuit.Image = CType(resources.GetObject("cmdQuit.Image"), System.Drawing.Image)
        Me.cmdQuit.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.cmdQuit.Location = New System.Drawing.Point(642, 388)
        Me.cmdQuit.Name = "cmdQuit"
        Me.cmdQuit.Size = New System.Drawing.Size(91, 53)
        Me.cmdQuit.TabIndex = 4
        Me.cmdQuit.Text = "Exit"
        Me.cmdQuit.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.cmdQuit.UseVisualStyleBackColor = True
        '
        'cmdDeploy
        '
        Me.cmdDeploy.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdDeploy.Image = CType(resources.GetObject("cmdDeploy.Image"), System.Drawing.Image)
        Me.cmdDeploy.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.cmdDeploy.Location = New System.Drawing.Point(542, 388)
        Me.cmdDeploy.Name = "cmdDeploy"
        Me.cmdDeploy.Size = New System.Drawing.Size(91, 53)
        Me.cmdDeploy.TabIndex = 3
        Me.cmdDeploy.Text = "Deploy"
        Me.cmdDeploy.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.cmdDeploy.UseVisualStyleBackColor = True
        '
        'lblWelcome
        '
        Me.lblWelcome.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblWelcome.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblWelcome.Location = New System.Drawing.Point(15, 3)
        Me.lblWelcome.Name = "lblWelcome"
        Me.lblWelcome.Size = New System.Drawing.Size(718, 44)
        Me.lblWelcome.TabIndex = 0
        Me.lblWelcome.Text = "Welcome to G7 web service DTA setup"
        '
        'txtTrace
        '
        Me.txtTrace.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtTrace.Location = New System.Drawing.Point(15, 46)
        Me.txtTrace.Multiline = True
        Me.txtTrace.Name = "txtTrace"
        Me.txtTrace.ReadOnly = True
        Me.txtTrace.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtTrace.Size = New System.Drawing.Size(718, 326)
        Me.txtTrace.TabIndex = 1
        '
        'cmdLunchIISAdmin
        '
        Me.cmdLunchIISAdmin.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdLunchIISAdmin.Image = CType(resources.GetObject("cmdLunchIISAdmin.Image"), System.Drawing.Image)
        Me.cmdLunchIISAdmin.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.cmdLunchIISAdmin.Location = New System.Drawing.Point(442, 388)
        Me.cmdLunchIISAdmin.Name = "cmdLunchIISAdmin"
        Me.cmdLunchIISAdmin.Size = New System.Drawing.Size(91, 53)
        Me.cmdLunchIISAdmin.TabIndex = 2
        Me.cmdLunchIISAdmin.Text = "Admin IIS"
        Me.cmdLunchIISAdmin.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.cmdLunchIISAdmin.UseVisualStyleBackColor = True
        '
        'frmWelcome
        '
        Me.AcceptButton = Me.cmdDeploy
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.cmdQuit
        Me.ClientSize = New System.Drawing.Size(742, 453)
        Me.Controls.Add(Me.txtTrace)
        Me.Controls.Add(Me.lblWelcome)
        Me.Controls.Add(Me.cmdLunchIISAdmin)
        Me.Controls.Add(Me.cmdDeploy)
        Me.Controls.Add(Me.cmdQuit)
        Me.Name = "frmWelcome"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "frmWelcome"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents cmdQuit As System.Windows.Forms.Button
    Friend WithEvents cmdDeploy As System.Windows.Forms.Button
    Friend WithEvents lblWelcome As System.Windows.Forms.Label
    Friend WithEvents txtTrace As System.Windows.Forms.TextBox
    Friend WithEvents cmdLunchIISAdmin As System.Windows.Forms.Button

End Class
