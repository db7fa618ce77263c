''' <summary>
''' The company's cash-state files (GPath\DB\company\day\*.ini), each checked against the sales
''' table SCashState with GGAdmin.CheckSCashState: a cash state missing from the table gets its
''' Trans Receiver, an unreadable file is listed as such.
''' </summary>
Public Class frmCSAnalyserList
    Inherits Form

    Public CompanyCode As New GBString
    Friend WithEvents lstCashStates As New ListView With {.Dock = DockStyle.Fill, .View = View.Details, .FullRowSelect = True}

    Public Sub New()
        Text = "Cash states"
        ClientSize = New Size(640, 300)
        lstCashStates.Columns.Add("File", 300)
        lstCashStates.Columns.Add("Check", 120)
        lstCashStates.Columns.Add("Status", 80)
        lstCashStates.Columns.Add("Receiver", 120)
        Controls.Add(lstCashStates)
    End Sub

    Private Sub frmCSAnalyserList_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        Dim folder As String = GB.GPath & "\DB\" & Trim(CompanyCode.Value)
        If Not IO.Directory.Exists(folder) Then Exit Sub
        For Each file As String In IO.Directory.GetFiles(folder, "*.ini", IO.SearchOption.AllDirectories)
            Dim cashState As New GConfig
            Dim status As String = "", receiver As String = ""
            cashState.Init(file)
            Dim ok As Boolean
            Try
                ok = GADMI.CheckSCashState(CompanyCode, cashState)
            Catch ex As Exception When TypeOf ex Is InvalidCastException OrElse TypeOf ex Is OverflowException
                ok = False ' a value that is not a number, such as PositionNumber=x
            End Try
            cashState.ReadString("General", "Status", "", status, False)
            cashState.ReadString("Trans", "Receiver", "", receiver, False)
            lstCashStates.Items.Add(New ListViewItem(New String() {file.Substring(folder.Length + 1), If(ok, "checked", "unreadable"), status, receiver}))
        Next
    End Sub
End Class
