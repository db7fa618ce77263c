''' <summary>
''' One read of a card at an access-control reader (table ReaderLog of the sales database): where
''' and when it was read, the domain and issuer of the permission, the card and the permission, and
''' the permission's customer type, validity and dates.
''' </summary>
Public Class GReaderLog
    Public CompanyCode As String
    Public CashDeskCode As String
    Public ReadDate As Date
    Public IssuerControlId As Integer
    Public DomainNumber As Integer
    Public CardNumber As String
    Public PermissionSerialNumber As String
    Public CustomerSDRef As Integer
    Public ValiditySDRef As Integer
    Public Depot As Boolean
    Public Reservation As Boolean
    Public StartValidityDate As New GBasic.GBDate
    Public EndValidityDate As New GBasic.GBDate

    ''' <summary>Writes the read into the sales database; False when it can't (GB.Error tells why). GCommit is kept for the callers' form: each read is one statement.</summary>
    Public Function AddNew(ByVal GCommit As Boolean) As Boolean
        Dim rs As GBasic.GMDBResultSet = Nothing
        Return New GSLGlobal().GSL.Query("INSERT INTO ReaderLog (CompanyCode, CashDeskCode, ReadDate, IssuerControlId, DomainNumber, CardNumber, PermissionSerialNumber, CustomerSDRef, ValiditySDRef, Depot, Reservation, StartValidityDate, EndValidityDate) VALUES (@p0, @p1, @p2, @p3, @p4, @p5, @p6, @p7, @p8, @p9, @p10, @p11, @p12)",
            rs, CompanyCode, CashDeskCode, ReadDate, IssuerControlId, DomainNumber, CardNumber, PermissionSerialNumber, CustomerSDRef, ValiditySDRef, Depot, Reservation, StartValidityDate, EndValidityDate)
    End Function

    ''' <summary>The reads from StartDate to EndDate (both included), in read order; Nothing when the query fails (GB.Error tells why).</summary>
    Public Shared Function GetReaderLogByDate(ByVal StartDate As Date, ByVal EndDate As Date) As List(Of GReaderLog)
        Dim rs As GBasic.GMDBResultSet = Nothing
        If Not New GSLGlobal().GSL.Query("SELECT CompanyCode, CashDeskCode, ReadDate, IssuerControlId, DomainNumber, CardNumber, PermissionSerialNumber, CustomerSDRef, ValiditySDRef, Depot, Reservation, StartValidityDate, EndValidityDate FROM ReaderLog WHERE ReadDate >= @p0 AND ReadDate <= @p1 ORDER BY ReadDate", rs, StartDate, EndDate) Then Return Nothing
        Dim items As New List(Of GReaderLog)
        Do While Not rs.EOF
            Dim rl As New GReaderLog
            rl.CompanyCode = GBasic.GBString.ConvertFromSQL(rs.rdoColumns("CompanyCode").Value)
            rl.CashDeskCode = GBasic.GBString.ConvertFromSQL(rs.rdoColumns("CashDeskCode").Value)
            rl.ReadDate = GBasic.GBDate.ConvertDateFromSQL(rs.rdoColumns("ReadDate").Value)
            rl.IssuerControlId = CInt(rs.rdoColumns("IssuerControlId").Value)
            rl.DomainNumber = CInt(rs.rdoColumns("DomainNumber").Value)
            rl.CardNumber = GBasic.GBString.ConvertFromSQL(rs.rdoColumns("CardNumber").Value)
            rl.PermissionSerialNumber = GBasic.GBString.ConvertFromSQL(rs.rdoColumns("PermissionSerialNumber").Value)
            rl.CustomerSDRef = CInt(rs.rdoColumns("CustomerSDRef").Value)
            rl.ValiditySDRef = CInt(rs.rdoColumns("ValiditySDRef").Value)
            rl.Depot = CBool(rs.rdoColumns("Depot").Value)
            rl.Reservation = CBool(rs.rdoColumns("Reservation").Value)
            rl.StartValidityDate.SQLToVB(rs.rdoColumns("StartValidityDate").Value)
            rl.EndValidityDate.SQLToVB(rs.rdoColumns("EndValidityDate").Value)
            items.Add(rl)
            rs.MoveNext()
        Loop
        rs.Close()
        Return items
    End Function
End Class
