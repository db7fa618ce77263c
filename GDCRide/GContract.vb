''' <summary>
''' A ride (pay-per-use) contract: a row of Contract in GDCRide.MDB, with how its rides are invoiced
''' (InvoiceMode) and, for each of its sale price groups, the price group that values the rides
''' (ContractPriceGroupLink: IPriceGroup the sale price group, RPriceGroup the valorisation one).
''' </summary>
Public Class GContract
    Inherits GDCBlock.GDCContract

    Public Sub New(ByVal Component As GDCBlock.GDCComponent)
        MyBase.New(Component)
    End Sub

    ''' <summary>The column InvoiceMode of the contract: a value of GICRide's IRide.RideForInvoicingModeEnum (0 at the first ride, 1 per used day).</summary>
    Public ReadOnly Property InvoiceMode() As Integer
        Get
            Dim rs As GBasic.GMDBResultSet = Query("SELECT InvoiceMode FROM Contract WHERE CompanyCode = @p0 AND Code = @p1", CompanyCode.Value, Code.Value)
            If rs Is Nothing OrElse rs.EOF OrElse IsDBNull(rs.rdoColumns("InvoiceMode").Value) Then Return 0
            Return CInt(rs.rdoColumns("InvoiceMode").Value)
        End Get
    End Property

    ''' <summary>The price group that values the rides of a sale price group of the contract; Nothing when the contract links none to it.</summary>
    Public Function ValorisationPriceGroup(ByVal SalePriceGroupCompanyCode As GBasic.GBString, ByVal SalePriceGroupCode As GBasic.GBString) As GBasic.GCodeAndCompany
        Dim rs As GBasic.GMDBResultSet = Query("SELECT RPriceGroup_CompanyCode, RPriceGroup_Code FROM ContractPriceGroupLink WHERE CompanyCode = @p0 AND Contract_Code = @p1 AND IPriceGroup_CompanyCode = @p2 AND IPriceGroup_Code = @p3",
                                               CompanyCode.Value, Code.Value, SalePriceGroupCompanyCode.Value, SalePriceGroupCode.Value)
        If rs Is Nothing OrElse rs.EOF Then Return Nothing
        Return New GBasic.GCodeAndCompany(GBasic.GBString.ConvertFromSQL(rs.rdoColumns("RPriceGroup_Code").Value), GBasic.GBString.ConvertFromSQL(rs.rdoColumns("RPriceGroup_CompanyCode").Value))
    End Function

    ''' <summary>Runs a query on the component's database (its DSN); Nothing when it fails.</summary>
    Private Function Query(ByVal Sql As String, ByVal ParamArray Values() As Object) As GBasic.GMDBResultSet
        Dim rs As GBasic.GMDBResultSet = Nothing
        Using db As New GBasic.GMDB
            If Not db.Init(Component.DSN) OrElse Not db.ExecuteQueryWithParameters(Sql, rs, 0, Values) Then Return Nothing
        End Using
        Return rs
    End Function
End Class

''' <summary>A sale price group of a ride contract with the price group that values its rides (the batch 017 declares one and uses none of its members).</summary>
Public Class GContractSalePriceGroup
End Class
