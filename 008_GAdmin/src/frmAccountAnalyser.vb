''' <summary>
''' The cash states loaded into the company's accounting database (table CashState of GAccount).
''' </summary>
Public Class frmAccountAnalyser
    Inherits Form

    ''' <summary>
    ''' Set this before the form is shown, because Load passes it to InitGA and nothing else
    ''' supplies the company.
    ''' </summary>
    Public CompanyCode As New GBString
    Friend WithEvents grdCashStates As New DataGridView With {.Dock = DockStyle.Fill, .ReadOnly = True, .AllowUserToAddRows = False, .AllowUserToDeleteRows = False}

    Public Sub New()
        Text = "Accounting"
        ClientSize = New Size(640, 300)
        Controls.Add(grdCashStates)
    End Sub

    Private Sub frmAccountAnalyser_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        Dim table As New DataTable
        ' AndAlso runs the query only after InitGA succeeds. If either step fails, the grid stays
        ' empty and no message appears. Rows come back sorted by accounting date.
        If GADMI.InitGA(CompanyCode) AndAlso GAccountGAGlobal_definst.GA.MDB.ExecuteQueryWithResultNoNbr("SELECT UserCode, CashDeskCode, CashDeskModelCode, AccountingDate, InternalRef FROM CashState ORDER BY AccountingDate", table) Then
            grdCashStates.DataSource = table
        End If
    End Sub
End Class
