''' <summary>A contract of the DTA database (Contract): the cash-desk model its orders are sold under.</summary>
Public Class GContract
    Public CashDeskModelCode As New GBString

    ''' <summary>Reads the contract Code of company CompanyCode; False when there is none or the query fails.</summary>
    Public Function Find(ByVal CompanyCode As GBString, ByVal Code As GBString) As Boolean
        Dim rs As GMDBResultSet = Nothing
        Dim count As Integer
        If Not GGDta.ExecuteQueryWithParameters("SELECT CashDeskModelCode FROM Contract WHERE CompanyCode = @p0 AND Code = @p1", rs, count, CompanyCode, Code) OrElse count = 0 Then Return False
        CashDeskModelCode.SQLToVB(rs.rdoColumns("CashDeskModelCode"))
        Return True
    End Function
End Class
