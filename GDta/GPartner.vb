''' <summary>A partner of the DTA database (Partner): the cash desk and user its orders are sold under.</summary>
Public Class GPartner
    Public CashDeskCode As New GBString
    Public UserCode As New GBString

    ''' <summary>Reads the partner Code of company CompanyCode; False when there is none or the query fails.</summary>
    Public Function Find(ByVal CompanyCode As GBString, ByVal Code As GBString) As Boolean
        Dim rs As GMDBResultSet = Nothing
        Dim count As Integer
        If Not GGDta.ExecuteQueryWithParameters("SELECT CashDeskCode, UserCode FROM Partner WHERE CompanyCode = @p0 AND Code = @p1", rs, count, CompanyCode, Code) OrElse count = 0 Then Return False
        CashDeskCode.SQLToVB(rs.rdoColumns("CashDeskCode"))
        UserCode.SQLToVB(rs.rdoColumns("UserCode"))
        Return True
    End Function
End Class
