Option Strict Off
Option Explicit On

Imports GBasic.GDeclaration

''' <summary>
''' Holds state shared across the program: an initialization flag, module-level instances of the
''' data and manager classes, a cash desk type code, and the fixed cash desk type code strings. It
''' also has one helper that resets company sort orders by running updates through MDB. Except
''' MSiteProfile and CashDeskTypeCode, these references start as Nothing, so MDB must be assigned
''' before the helper is called.
''' </summary>
Module GGlobal
    Public InitOK As Boolean
    Public Const CONTROL As Short = 1

    Public FourMonth() As String

    Public MMessage As GBasic.GMMessage
    Public MSiteProfile As New GMSiteProfile
    Public MDB As GBasic.GMDB
    Public GDI As GGData
    Public MCompany As GMCompany
    Public MContractCustomer As GMContractCustomer
    Public MPayment As GMPayment
    Public MTicket As GMTicket
    Public MPrinting As GMPrinting
    Public MCashier As GMCashier
    Public MCashDesk As GMCashDesk
    Public MPlanning As GMPlanning
    Public MPriceGroup As GMPriceGroup
    Public MTicketGroup As GMTicketGroup
    Public MMoreInfo As GMMoreInfo
    Public MActionPad As GMActionPad
    Public MPaylaterLinearContract As GMPaylaterLinearContract
    Public MPaylaterNoLinearContract As GMPaylaterNoLinearContract
    Public MDataPresentation As GMDataPresentation

    Public CashDeskTypeCode As New GBasic.GBString

    ''' <summary>
    ''' Each code is a digit from 0 to 5, a hyphen and three letters.
    ''' </summary>
    Public Const CENTRAL_C As String = "0-CEN"
    Public Const AUXCENTRAL_C As String = "1-AUX"
    Public Const INTERCENTRAL_C As String = "2-INT"
    Public Const AUXINTERCENTRAL_C As String = "3-AIC"
    Public Const CASHDESK_C As String = "4-CDK"
    Public Const SLOTMACHINE_C As String = "5-SMC"
    Public Const PCCASHDESKTYPE_C As String = "CashDeskType"

    Public FType As GDevice.GDeclaration.EFieldType

    ''' <summary>Sets SortOrder to 0 on the rows of Table of each of the given companies, one statement a company.</summary>
    Public Function ResetCompaniesSortOrder(ByVal Table As String, ByVal CompanyCodes As IEnumerable(Of GBasic.GBString)) As Boolean
        ' Tracks values already handled so a repeated company code runs one update: codes A, B, A
        ' give two statements.
        Dim ResetCompanies As New List(Of String)
        For Each CompanyCode As GBasic.GBString In CompanyCodes
            If Not ResetCompanies.Contains(CompanyCode.Value) Then
                ResetCompanies.Add(CompanyCode.Value)
                ' VBtoSQLEgal is appended right after the column name, so it must supply the
                ' comparison and value. The first failed update returns False, and updates already
                ' run are not undone here.
                If Not MDB.ExecuteQuery("UPDATE " & Table & " SET SortOrder=0 WHERE CompanyCode" & CompanyCode.VBtoSQLEgal) Then Return False
            End If
        Next
        ' An empty CompanyCodes runs no statement and still returns True.
        Return True
    End Function

End Module
