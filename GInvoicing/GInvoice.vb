Imports System.Reflection

''' <summary>
''' An invoice of the invoicing database (a row of Invoice: each field is the column of its name).
''' Only the fields that the batch 017 writes for its adjustment invoice are here.
''' </summary>
Public Class GInvoice
    Public CompanyCode As New GBString
    Public Code As New GBString
    Public ContractCustomer_CompanyCode As New GBString
    Public ContractCustomer_Code As New GBString
    Public CurrencyCode As New GBString
    Public Comment As New GBString
    Public EDComment As New GBString
    Public PPComment As New GBString
    Public ExternalRef As New GBString
    Public Group_CompanyCode As New GBString
    Public Group_Code As New GBString
    Public Group_Type As New GBString
    Public IType As GDeclaration.EInvoiceType
    Public Status As GDeclaration.EInvoiceStatus
    Public IDateMode As GDeclaration.EIDateMode
    Public DetailPresentation As GDeclaration.EIDetailPresentation
    Public TotalsPresentation As GDeclaration.EITotalsPresentation
    Public Rollup As GDeclaration.EIRollup
    Public CreationDate As New GBDate
    Public StartDate As New GBDate
    Public EndDate As New GBDate
    Public ValidationDate As New GBDate
    Public PaymentDate As New GBDate
    Public IrrecoverableDate As New GBDate
    Public Adjustment As New GBBoolean
    Public Edit As New GBBoolean
    Public Irrecoverable As New GBBoolean
    Public IsAlreadySent As New GBBoolean
    Public LimitVoucher As New GBBoolean
    Public MoreInfo As New GBBoolean
    Public PriceGroup As New GBBoolean
    Public SaveSaleAmount As New GBBoolean
    Public AdjustmentAmount As New GBDouble
    Public ContractDiscount As New GBDouble
    Public ExtraDiscount As New GBDouble
    Public CreditAmount As New GBDouble
    Public CreditAmountRest As New GBDouble
    Public DetailAmount As New GBDouble
    Public InformationAmount As New GBDouble
    Public InvoiceAmount As New GBDouble
    Public InvoiceAmountTotal As New GBDouble
    Public PartialPayment As New GBDouble
    Public PaymentAmountRest As New GBDouble
    Public PaymentAmountTotal As New GBDouble
    Public SaleAmount As New GBDouble
    Public SalePayDetailAmount As New GBDouble
    Public TaxAmount As New GBDouble
    Public TaxInformationAmount As New GBDouble
    Public TermPayDetailAmount As New GBDouble

    Friend Shared ReadOnly Columns As FieldInfo() = GetType(GInvoice).GetFields()

    ''' <summary>The value of each column, in the order of Columns (an enum as its number).</summary>
    Friend Function Values() As Object()
        Return Array.ConvertAll(Columns, Function(f) If(f.FieldType.IsEnum, CInt(f.GetValue(Me)), f.GetValue(Me)))
    End Function

    Friend Sub Read(ByVal Result As GMDBResultSet)
        For Each f As FieldInfo In Columns
            Dim v As Object = Result.rdoColumns(f.Name).Value
            If f.FieldType.IsEnum Then
                f.SetValue(Me, [Enum].ToObject(f.FieldType, If(IsDBNull(v), 0, CInt(v))))
            Else
                Dim field As Object = f.GetValue(Me)
                field.SQLToVB(v)
            End If
        Next
    End Sub
End Class

''' <summary>
''' A ride invoiced (a row of InvoiceRide): the card and permission of the ride, and its date (null
''' when the permission is invoiced once, at its first ride), tied to a line of an invoice.
''' </summary>
Public Class GInvoiceRide
    Public CompanyCode As New GBString
    Public Invoice_Code As New GBString
    Public InvoiceDetail_Num As Integer
    Public PermissionId As New GBString
    Public SerialNumber As New GBString
    Public RideDate As New GBDate

    Public Function AddNew() As Boolean
        Return GIGlobal.GI.MDB.ExecuteQueryWithParameters("INSERT INTO InvoiceRide (CompanyCode, Invoice_Code, InvoiceDetail_Num, PermissionId, SerialNumber, RideDate) VALUES (@p0, @p1, @p2, @p3, @p4, @p5)",
                                                          CompanyCode, Invoice_Code, InvoiceDetail_Num, PermissionId, SerialNumber, RideDate)
    End Function

    ''' <summary>Finds the invoiced ride of a card and permission on a date (a null date: the ride invoiced at the first ride).</summary>
    Public Function FindFromRide(ByVal RideDate As GBDate, ByVal SerialNumber As GBString, ByVal PermissionId As GBString) As Boolean
        Dim rs As GMDBResultSet = Nothing
        Dim count As Integer
        Dim sql As String = "SELECT * FROM InvoiceRide WHERE SerialNumber = @p0 AND PermissionId = @p1 AND " & If(RideDate.DateIsNull, "RideDate IS NULL", "RideDate = @p2")
        If Not GIGlobal.GI.MDB.ExecuteQueryWithParameters(sql, rs, count, SerialNumber, PermissionId, RideDate) OrElse count = 0 Then Return False
        Read(rs)
        Return True
    End Function

    Friend Sub Read(ByVal Result As GMDBResultSet)
        CompanyCode.SQLToVB(Result.rdoColumns("CompanyCode").Value)
        Invoice_Code.SQLToVB(Result.rdoColumns("Invoice_Code").Value)
        InvoiceDetail_Num = CInt(Result.rdoColumns("InvoiceDetail_Num").Value)
        PermissionId.SQLToVB(Result.rdoColumns("PermissionId").Value)
        SerialNumber.SQLToVB(Result.rdoColumns("SerialNumber").Value)
        RideDate.SQLToVB(Result.rdoColumns("RideDate").Value)
    End Sub
End Class

''' <summary>The invoicing library's enums (only the members that the parts use).</summary>
Public Module GDeclaration
    Public Enum EInvoiceType
        AdjustmentContract
    End Enum

    Public Enum EInvoiceStatus
        Validated
    End Enum

    Public Enum EIDateMode
        Invoice
    End Enum

    Public Enum EIDetailPresentation
        ByPease
    End Enum

    Public Enum EITotalsPresentation
        Compact
    End Enum

    Public Enum EIRollup
        F
    End Enum
End Module
