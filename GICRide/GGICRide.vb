''' <summary>What a ride contract says about its invoicing.</summary>
Public Interface IRide
    ''' <summary>A permission is invoiced once, at its first ride; or once for each day it is used.</summary>
    Enum RideForInvoicingModeEnum
        AtFirstRide = 0
        PerUsedDay = 1
    End Enum
End Interface

''' <summary>
''' The rides for invoicing of a company's ride (pay-per-use) contracts. Its data lie in the
''' company's invoicing database (GInvoicing: the invoiced rides and each customer's follow-up) and
''' accounting database (GAccount: the permissions sold to the contract customers), which Init opens.
''' </summary>
Public Class GGICRide
    Public Function Init(ByVal CompanyCode As GBString) As Boolean
        Return GInvoicing.GIGlobal.GI.Init(CompanyCode) AndAlso GAccount.GAGlobal.GA.Init(CompanyCode)
    End Function

    ''' <summary>
    ''' The permissions sold to a contract customer in the sale price groups of its contract: the sale
    ''' operations of the customer in accounting with their card (more-info CTNUM) and permission
    ''' (UPID). Each becomes a filter of the rides that the access control is asked for.
    ''' </summary>
    Public Function InitializeFilters(ByVal CompanyCode As GBString, ByVal ContractCustomerCode As GBString, ByVal ContractFollowup As GContractFollowup) As GCollectionGRideFilter
        Dim result As New GCollectionGRideFilter
        Dim priceGroups As New GCollectionGCodeAndCompany
        If Not ContractFollowup.Contract.GetSalePriceGroupeList(priceGroups) Then Return result
        Dim allowed As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
        For Each pg As GCodeAndCompany In priceGroups
            allowed.Add(pg.CompanyCode & "|" & pg.Code)
        Next
        Dim rs As GMDBResultSet = Nothing
        Dim sql As String = "SELECT s.CompanyCode, s.TicketCode, s.Usage, s.PriceGroupCode, s.Voucher, c.Info AS Card, p.Info AS Permission" &
            " FROM (SaleOperation s INNER JOIN SaleMoreInfo c ON c.SaleOperation_CashStateRef = s.CashState_InternalRef AND c.SaleOperation_InternalRef = s.InternalRef AND c.Code = 'CTNUM')" &
            " INNER JOIN SaleMoreInfo p ON p.SaleOperation_CashStateRef = s.CashState_InternalRef AND p.SaleOperation_InternalRef = s.InternalRef AND p.Code = 'UPID'" &
            " WHERE s.CompanyCode = @p0 AND s.ContractCustomerCode = @p1 ORDER BY s.CashState_InternalRef, s.InternalRef"
        If Not GAccount.GAGlobal.GA.MDB.ExecuteQueryWithParameters(sql, rs, 0, CompanyCode.Value, ContractCustomerCode.Value) Then Return result
        Do While Not rs.EOF
            Dim filter As New GRideFilter
            filter.PriceGroupCompanyCode = GBString.ConvertFromSQL(rs.rdoColumns("CompanyCode").Value)
            filter.PriceGroupCode = GBString.ConvertFromSQL(rs.rdoColumns("PriceGroupCode").Value)
            If allowed.Contains(filter.PriceGroupCompanyCode & "|" & filter.PriceGroupCode) Then
                filter.TicketCode = GBString.ConvertFromSQL(rs.rdoColumns("TicketCode").Value)
                filter.Usage = CShort(rs.rdoColumns("Usage").Value)
                filter.Voucher = GBString.ConvertFromSQL(rs.rdoColumns("Voucher").Value)
                filter.CardSerialNumber = GBString.ConvertFromSQL(rs.rdoColumns("Card").Value)
                filter.PermissionId = GBString.ConvertFromSQL(rs.rdoColumns("Permission").Value)
                result.Add(filter)
            End If
            rs.MoveNext()
        Loop
        Return result
    End Function
End Class

''' <summary>A permission sold under a ride contract: its card, its id and what was sold (ticket, usage, price group, voucher).</summary>
Public Class GRideFilter
    Public CardSerialNumber As String = ""
    Public PermissionId As String = ""
    Public TicketCode As String = ""
    Public Usage As Short
    Public PriceGroupCompanyCode As String = ""
    Public PriceGroupCode As String = ""
    Public Voucher As String = ""
End Class

''' <summary>A ride to invoice: the permission sold and the date of the ride.</summary>
Public Class GRideView
    Inherits GRideFilter
    Public RideDate As Date
End Class

Public Class GCollectionGRideFilter
    Inherits GGenericCollection(Of GRideFilter)
End Class

Public Class GCollectionGRideView
    Inherits GGenericCollection(Of GRideView)
End Class

''' <summary>A contract customer and its ride contract.</summary>
Public Class GContractFollowup
    Public ContractCustomer As GData.GContractCustomer
    Public Contract As GDCRide.GContract
End Class

''' <summary>
''' Up to when the rides of a contract customer were made into sales (table ShiftMakerFollowUp of
''' the invoicing database, written inside its transaction): the next run starts at LastShiftDate.
''' </summary>
Public Class GShiftMakerFollowUp
    Public CompanyCode As New GBString
    Public ContractCustomer_Code As New GBString
    Public LastShiftDate As New GBDate
    ''' <summary>True when Init found the customer's row.</summary>
    Public ExistInDB As Boolean

    Public Function Init(ByVal CompanyCode As GBString, ByVal ContractCustomerCode As GBString) As Boolean
        Dim rs As GMDBResultSet = Nothing
        Dim count As Integer
        Me.CompanyCode.Value = CompanyCode.Value
        ContractCustomer_Code.Value = ContractCustomerCode.Value
        If Not MDB.ExecuteQueryWithParameters("SELECT LastShiftDate FROM ShiftMakerFollowUp WHERE CompanyCode = @p0 AND ContractCustomer_Code = @p1", rs, count, CompanyCode.Value, ContractCustomerCode.Value) Then Return False
        ExistInDB = count > 0
        If ExistInDB Then LastShiftDate.SQLToVB(rs.rdoColumns("LastShiftDate").Value)
        Return True
    End Function

    Public Function AddNew() As Boolean
        ExistInDB = MDB.ExecuteQueryWithParameters("INSERT INTO ShiftMakerFollowUp (CompanyCode, ContractCustomer_Code, LastShiftDate) VALUES (@p0, @p1, @p2)", CompanyCode, ContractCustomer_Code, LastShiftDate)
        Return ExistInDB
    End Function

    Public Function Update() As Boolean
        Return MDB.ExecuteQueryWithParameters("UPDATE ShiftMakerFollowUp SET LastShiftDate = @p0 WHERE CompanyCode = @p1 AND ContractCustomer_Code = @p2", LastShiftDate, CompanyCode, ContractCustomer_Code)
    End Function

    Private ReadOnly Property MDB() As GMDB
        Get
            Return GInvoicing.GIGlobal.GI.MDB
        End Get
    End Property
End Class
