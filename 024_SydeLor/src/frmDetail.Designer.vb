<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class frmDetail
    Inherits System.Windows.Forms.Form

    Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing AndAlso components IsNot Nothing Then components.Dispose()
        MyBase.Dispose(Disposing)
    End Sub

    Private components As System.ComponentModel.IContainer
    Public WithEvents lvwDetail As System.Windows.Forms.ListView
    Public WithEvents cmdClose As System.Windows.Forms.Button

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.lvwDetail = New System.Windows.Forms.ListView
        Me.cmdClose = New System.Windows.Forms.Button
        Me.SuspendLayout()
        Me.lvwDetail.FullRowSelect = True
        Me.lvwDetail.Location = New System.Drawing.Point(12, 12)
        Me.lvwDetail.Name = "lvwDetail"
        Me.lvwDetail.Size = New System.Drawing.Size(420, 200)
        Me.lvwDetail.TabIndex = 0
        Me.lvwDetail.View = System.Windows.Forms.View.Details
        Me.cmdClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdClose.Location = New System.Drawing.Point(342, 222)
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.Size = New System.Drawing.Size(90, 28)
        Me.cmdClose.TabIndex = 1
        Me.AcceptButton = Me.cmdClose
        Me.CancelButton = Me.cmdClose
        Me.ClientSize = New System.Drawing.Size(444, 262)
        Me.Controls.Add(Me.lvwDetail)
        Me.Controls.Add(Me.cmdClose)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmDetail"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.ResumeLayout(False)
    End Sub

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub
End Class
