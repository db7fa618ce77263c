<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class frmWebLogin
    Inherits System.Windows.Forms.Form

    Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing AndAlso components IsNot Nothing Then components.Dispose()
        MyBase.Dispose(Disposing)
    End Sub

    Private components As System.ComponentModel.IContainer
    Public WithEvents lblUser As System.Windows.Forms.Label
    Public WithEvents lblPassword As System.Windows.Forms.Label
    Public WithEvents lblCashDesk As System.Windows.Forms.Label
    Public WithEvents lblContract As System.Windows.Forms.Label
    Public WithEvents txtUser As System.Windows.Forms.TextBox
    Public WithEvents txtPassword As System.Windows.Forms.TextBox
    Public WithEvents txtCashDesk As System.Windows.Forms.TextBox
    Public WithEvents txtContract As System.Windows.Forms.TextBox
    Public WithEvents chkMiles As System.Windows.Forms.CheckBox
    Public WithEvents cmdOK As System.Windows.Forms.Button
    Public WithEvents cmdCancel As System.Windows.Forms.Button

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.lblUser = New System.Windows.Forms.Label
        Me.lblPassword = New System.Windows.Forms.Label
        Me.lblCashDesk = New System.Windows.Forms.Label
        Me.lblContract = New System.Windows.Forms.Label
        Me.txtUser = New System.Windows.Forms.TextBox
        Me.txtPassword = New System.Windows.Forms.TextBox
        Me.txtCashDesk = New System.Windows.Forms.TextBox
        Me.txtContract = New System.Windows.Forms.TextBox
        Me.chkMiles = New System.Windows.Forms.CheckBox
        Me.cmdOK = New System.Windows.Forms.Button
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.SuspendLayout()
        Dim Row As Integer = 0
        For Each Pair As Object() In {New Object() {Me.lblUser, Me.txtUser, "User"}, New Object() {Me.lblPassword, Me.txtPassword, "Password"},
                                      New Object() {Me.lblCashDesk, Me.txtCashDesk, "CashDesk"}, New Object() {Me.lblContract, Me.txtContract, "Contract"}}
            Dim Caption As System.Windows.Forms.Label = Pair(0)
            Dim Field As System.Windows.Forms.TextBox = Pair(1)
            Caption.Name = "lbl" & Pair(2)
            Caption.Location = New System.Drawing.Point(12, 16 + Row * 30)
            Caption.Size = New System.Drawing.Size(130, 20)
            Field.Name = "txt" & Pair(2)
            Field.Location = New System.Drawing.Point(150, 12 + Row * 30)
            Field.Size = New System.Drawing.Size(170, 23)
            Field.TabIndex = Row
            Me.Controls.Add(Caption)
            Me.Controls.Add(Field)
            Row += 1
        Next
        Me.txtPassword.UseSystemPasswordChar = True
        Me.chkMiles.Location = New System.Drawing.Point(150, 132)
        Me.chkMiles.Name = "chkMiles"
        Me.chkMiles.Size = New System.Drawing.Size(170, 24)
        Me.chkMiles.TabIndex = 4
        Me.cmdOK.Location = New System.Drawing.Point(130, 168)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(90, 28)
        Me.cmdOK.TabIndex = 5
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Location = New System.Drawing.Point(230, 168)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(90, 28)
        Me.cmdCancel.TabIndex = 6
        Me.AcceptButton = Me.cmdOK
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(334, 210)
        Me.Controls.Add(Me.chkMiles)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.cmdCancel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmWebLogin"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.ResumeLayout(False)
    End Sub
End Class
