Option Strict Off
Option Explicit On

''' <summary>
''' The extra information (more-info code and value) of one ticket line of an order, the line
''' whose InternalRef mdiOrder gives; the line is in one of the order work tables.
''' </summary>
Friend Class frmDetail
    Inherits System.Windows.Forms.Form

    Public InternalRef As New GBasic.GBString

    Private Sub frmDetail_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Dim Domain As Integer = GDeclaration.ESydeLorDomain.EGWGCDfrmDetail
        Dim Mdb As New GBasic.GMDB
        Dim rs As GBasic.GMDBResultSet = Nothing
        Dim Count As Integer
        Dim Req As String = ""

        ' Messages 0 to 3 of the form's domain give the title, the two column headers and the
        ' close button.
        Text = MMessage.FindMessage(Domain, 0)
        lvwDetail.Columns.Add(MMessage.FindMessage(Domain, 1), 150)
        lvwDetail.Columns.Add(MMessage.FindMessage(Domain, 2), 250)
        cmdClose.Text = MMessage.FindMessage(Domain, 3)

        ' The same SELECT is built once for each of the four tables, and all of them share @p0 and
        ' @p1. UNION ALL keeps every row, so a line found in two tables is listed twice.
        For Each Table As String In {"SMICurrentOrder", "SMIEditOrder", "SMICancelOrder", "SMIArchiveOrder"}
            ' The separator goes only between SELECTs, never before the first.
            If Req <> "" Then Req = Req & " UNION ALL "
            Req = Req & "SELECT MoreInfoCode, Info, NumOrder FROM " & Table & " WHERE CompanyCode=@p0 AND SOOrder_InternalRef=@p1"
        Next
        ' ORDER BY NumOrder sorts the whole union. If Init or the query fails, the list stays
        ' empty and no message is shown.
        If Mdb.Init(GGC.DSN) AndAlso Mdb.ExecuteQueryWithParameters(Req & " ORDER BY NumOrder", rs, Count, GGC.CompanyCode, Val(InternalRef.Value)) Then
            Do While Not rs.EOF
                lvwDetail.Items.Add(GBasic.GBString.ConvertFromSQL(rs.rdoColumns("MoreInfoCode").Value)).SubItems.Add(GBasic.GBString.ConvertFromSQL(rs.rdoColumns("Info").Value))
                rs.MoveNext()
            Loop
            rs.Close()
        End If
        Mdb.Dispose()
    End Sub

    Private Sub cmdClose_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdClose.Click
        Close()
    End Sub

End Class
