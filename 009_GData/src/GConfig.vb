''' <summary>
''' Holds the configuration record as public fields: the main currency, the default term and cash
''' payment modes and a blocking reason, each referenced by a company code and a code pair, plus
''' flags and a start and end date. Find creates a fresh instance for GData.GMConfig.Find to fill
''' and returns Nothing when that lookup fails, so callers must test for Nothing. Update passes this
''' instance and the commit flag to GMConfig and returns its result.
''' </summary>
Public Class GConfig

#Region "Configuration data"


    Public MainCurrency_CompanyCode As New GBasic.GBString 'Maj le 27/02/2002
    Public MainCurrency_Code As New GBasic.GBString

    'Maj le 12/10/2004 : ajout des modes de reglement par defaut
    Public TermPayment_CompanyCode As New GBasic.GBString
    Public TermPayment_Code As New GBasic.GBString

    Public CashPayment_CompanyCode As New GBasic.GBString
    Public CashPayment_Code As New GBasic.GBString

    Public UseControlTicketNumber As New GBasic.GBBoolean '17/07/2003
    Public NewFontsCodingUnit As New GBasic.GBBoolean '30/10/2003

    'Maj 10/03/2006 - Reason. Begin.
    Public BlockingReason_CompanyCode As New GBasic.GBString
    Public BlockingReason_Code As New GBasic.GBString
    'Maj 10/03/2006 - Reason. End.

    '15/12/2006
    Public StartDate As New GBasic.GBDate
    Public EndDate As New GBasic.GBDate

    '23/01/2007
    Public SaleProfileWithInventory As New GBasic.GBBoolean

#End Region

    Public Shared Function Find() As GConfig
        Dim AConfig As New GConfig

        If GData.GMConfig.Find(AConfig) Then
            Find = AConfig
        Else
            Find = Nothing
        End If
    End Function

    Public Function Update(ByVal Gcommit As Boolean) As Boolean
        Update = GData.GMConfig.Update(Me, Gcommit)
    End Function


End Class
