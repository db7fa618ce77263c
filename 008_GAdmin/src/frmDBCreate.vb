''' <summary>
''' Creates the site's databases that are missing: each Access DSN of [DSN] in GAdmin.ini whose
''' file does not exist is made under GPath\DB from its module's schema (GBasic creates a missing
''' database when it opens it). The administrator's login is asked.
''' </summary>
Public Class frmDBCreate
    Inherits Form

    Friend WithEvents lstDatabases As New ListBox With {.Left = 10, .Top = 10, .Width = 460, .Height = 150}
    Friend WithEvents cmdCreate As New Button With {.Left = 270, .Top = 198, .Width = 100, .Text = "Create"}
    Friend WithEvents cmdClose As New Button With {.Left = 370, .Top = 198, .Width = 100, .Text = "Close", .DialogResult = DialogResult.Cancel}

    Public Sub New()
        Text = "Databases"
        ClientSize = New Size(480, 230)
        Controls.AddRange(New Control() {lstDatabases, cmdCreate, cmdClose})
        CancelButton = cmdClose
    End Sub

    ''' <summary>
    ''' FillList runs even when ShowForm is False, so such a call only rebuilds the list and does
    ''' not open the dialog. Creation happens only from the Create button.
    ''' </summary>
    Public Sub ShowMe(ByVal CompanyCode As GBString, ByVal ShowForm As Boolean, ByVal DSNName As String, ByRef SharedPath As GBString, ByVal DBName As String, ByRef Title As GBString, ByVal CreateMode As GDeclaration.EDBCreateMode, ByVal Job As GBasic.GDeclaration.EDBJob, ByRef NewTransfert As GBBoolean)
        FillList()
        If ShowForm Then ShowDialog()
    End Sub

    ''' <summary>
    ''' Maps each DSN named as a value in [DSN] of the local GAdmin.ini to its Access file. Names
    ''' that Find cannot resolve, or whose driver is not ADO Access, are skipped. The DSN name is
    ''' the key, so a DSN listed twice appears once.
    ''' </summary>
    Private Function Databases() As Dictionary(Of String, String)
        Dim result As New Dictionary(Of String, String)
        Dim num As Short, names() As String = Nothing, values() As String = Nothing
        Dim adminIni As New GConfig
        adminIni.Init(GB.GLocalPath & "\Admin\GAdmin.ini")
        If adminIni.ReadSection("DSN", num, names, values) Then
            ' num comes from ReadSection. When the section is empty, num is 0 and the loop body
            ' never runs.
            For i As Integer = 0 To num - 1
                Dim dsn As New GDsn
                If dsn.Find(values(i)) AndAlso dsn.Type = GBasic.GDeclaration.EDBDriverType.EDDriverADOAccess Then result(values(i)) = dsn.AccessDBQ
            Next
        End If
        Return result
    End Function

    Private Sub FillList()
        lstDatabases.Items.Clear()
        For Each database As KeyValuePair(Of String, String) In Databases()
            ' Existence is tested on the LocalPath form of the DSN's file, so an entry reads like
            ' "name: file (missing)" until that file exists.
            lstDatabases.Items.Add(database.Key & ": " & database.Value & If(IO.File.Exists(GGBasic.LocalPath(database.Value)), "", " (missing)"))
        Next
    End Sub

    ''' <summary>
    ''' Init is called for every Access DSN, including those whose file already exists. A failure
    ''' shows GB.Error and the loop goes on to the next DSN. Dispose frees each database before the
    ''' next opens. The list is then rebuilt so that created files lose their "(missing)" mark.
    ''' </summary>
    Private Sub cmdCreate_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdCreate.Click
        For Each database As KeyValuePair(Of String, String) In Databases()
            Dim mdb As New GMDB
            If Not mdb.Init(database.Key) Then MsgBox(GB.Error.ToString, MsgBoxStyle.Exclamation, Text)
            mdb.Dispose()
        Next
        FillList()
    End Sub
End Class
