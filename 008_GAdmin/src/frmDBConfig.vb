''' <summary>
''' The DSN of a component's database for a company: its kind and its file or server database.
''' Where AllowChangeAccessLocation is given, the administrator may point an Access DSN at another
''' file; the file it left is given back in BackupLocation.
''' </summary>
Public Class frmDBConfig
    Inherits Form

    Private dsn As GDsn
    Private backup As GBString
    Friend WithEvents lblDSN As New Label With {.Left = 10, .Top = 10, .Width = 460}
    Friend WithEvents txtLocation As New TextBox With {.Left = 10, .Top = 36, .Width = 460}
    Friend WithEvents cmdSave As New Button With {.Left = 270, .Top = 96, .Width = 100, .Text = "Save"}
    Friend WithEvents cmdClose As New Button With {.Left = 370, .Top = 96, .Width = 100, .Text = "Close", .DialogResult = DialogResult.Cancel}

    Public Sub New()
        ClientSize = New Size(480, 128)
        Controls.AddRange(New Control() {lblDSN, txtLocation, cmdSave, cmdClose})
        CancelButton = cmdClose
    End Sub

    Public Sub ShowMe(ByVal id As GData.GDeclaration.EDatabaseDescriptor, ByVal CompanyCode As GBString, ByVal Component As IDatabaseConfigurator, ByVal CreateMode As GDeclaration.EDBCreateMode, ByVal AllowChangeAccessLocation As Boolean, ByVal DBTitle As String, ByRef BackupLocation As GBString)
        Text = DBTitle
        backup = BackupLocation
        dsn = Component.GetDSN(CompanyCode.Value)
        If dsn Is Nothing Then
            lblDSN.Text = Component.DSN & ": no DSN"
        ElseIf dsn.Type = GBasic.GDeclaration.EDBDriverType.EDBSQLServer Then
            lblDSN.Text = dsn.Name & ": SQL Server " & dsn.SQLServer & ", database " & dsn.SQLDatabase
        Else
            lblDSN.Text = dsn.Name & ": Access"
            txtLocation.Text = dsn.AccessDBQ
        End If
        txtLocation.ReadOnly = Not AllowChangeAccessLocation Or dsn Is Nothing OrElse dsn.Type = GBasic.GDeclaration.EDBDriverType.EDBSQLServer
        cmdSave.Enabled = Not txtLocation.ReadOnly
        ShowDialog()
    End Sub

    Private Sub cmdSave_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdSave.Click
        If backup IsNot Nothing Then backup.Value = dsn.AccessDBQ
        dsn.InitAccess(dsn.Name, txtLocation.Text)
        If dsn.Save(False) Then Close()
    End Sub
End Class
