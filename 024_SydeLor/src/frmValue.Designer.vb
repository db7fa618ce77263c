<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class frmValue
    Inherits System.Windows.Forms.Form

    Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing AndAlso components IsNot Nothing Then components.Dispose()
        MyBase.Dispose(Disposing)
    End Sub

    Private components As System.ComponentModel.IContainer
    Public WithEvents lvwValue As System.Windows.Forms.ListView
    Public WithEvents cmdOK As System.Windows.Forms.Button
    Public WithEvents cmdCancel As System.Windows.Forms.Button

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.lvwValue = New System.Windows.Forms.ListView
        Me.cmdOK = New System.Windows.Forms.Button
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.SuspendLayout()
        Me.lvwValue.FullRowSelect = True
        Me.lvwValue.Location = New System.Drawing.Point(12, 12)
        Me.lvwValue.Name = "lvwValue"
        Me.lvwValue.Size = New System.Drawing.Size(420, 200)
        Me.lvwValue.TabIndex = 0
        Me.lvwValue.View = System.Windows.Forms.View.Details
        Me.lvwValue.MultiSelect = False
        Me.cmdOK.Location = New System.Drawing.Point(242, 222)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(90, 28)
        Me.cmdOK.TabIndex = 1
        Me.cmdCancel.Location = New System.Drawing.Point(342, 222)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(90, 28)
        Me.cmdCancel.TabIndex = 2
        Me.AcceptButton = Me.cmdOK
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(444, 262)
        Me.Controls.Add(Me.lvwValue)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.cmdCancel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmValue"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.ResumeLayout(False)
    End Sub

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub
End Class
