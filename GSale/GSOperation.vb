''' <summary>
''' One sale operation at a cash desk, as the customer layer reads it (GDallaBex.LastOperation,
''' the miles a sale gives in GMileHisto): its reference, date, cash state, ticket and transaction,
''' kind, company and contract customer.
''' </summary>
Public Class GSOperation
    Public InternalRef As Double
    Public OperationDate As New GBasic.GBDate
    Public SCashState_InternalRef As New GBasic.GBString
    Public TicketLabel As New GBasic.GBString
    Public TransactionCode As Integer
    ''' <summary>Its kind, and the company and contract customer it was made for (024's customer list).</summary>
    Public OperationType As GDeclaration.EOperation
    Public CompanyCode As New GBasic.GBString
    Public ContractCustomerCode As New GBasic.GBString
    ''' <summary>The ticket sold, with its usage (021's link tickets).</summary>
    Public TicketCode As New GBasic.GBString
    Public Usage As Short
    ''' <summary>What the sale, payment or transaction of a shift holds (017's automatic shift).</summary>
    Public Label As New GBasic.GBString
    Public Quantity As Integer
    Public Amount As New GBasic.GBDouble
    Public Amountlabel As New GBasic.GBString
    Public MainCurrencyCode As New GBasic.GBString
    Public CurrencyCode As New GBasic.GBString
    Public CurrencyAmount As New GBasic.GBDouble
    Public TicketCompanyCode As New GBasic.GBString
    Public TicketMinUnit As Short
    Public TicketPrice As New GBasic.GBDouble
    Public CurrencyTicketPrice As New GBasic.GBDouble
    Public PriceGroupCode As New GBasic.GBString
    Public TaxRate As New GBasic.GBDouble
    Public StartValidityDate As New GBasic.GBDate
    Public EndValidityDate As New GBasic.GBDate
    Public NumControlTicket As Integer
    Public NumFirstTicket As Integer
    Public Voucher As New GBasic.GBString
    Public PaymentTypeCode As New GBasic.GBString

    ''' <summary>The columns of SOperation in a shift's database: the fields of the same name.</summary>
    Friend Shared ReadOnly Columns() As String = {"CompanyCode", "InternalRef", "SCashState_InternalRef", "OperationType", "TransactionCode", "OperationDate", "TicketLabel", "ContractCustomerCode",
        "TicketCode", "Usage", "Label", "Quantity", "Amount", "Amountlabel", "MainCurrencyCode", "CurrencyCode", "CurrencyAmount", "TicketCompanyCode", "TicketMinUnit", "TicketPrice",
        "CurrencyTicketPrice", "PriceGroupCode", "TaxRate", "StartValidityDate", "EndValidityDate", "NumControlTicket", "NumFirstTicket", "Voucher", "PaymentTypeCode"}

    Friend Function Values() As Object()
        Return Array.ConvertAll(Columns, Function(c) As Object
                                             Dim v As Object = GetType(GSOperation).GetField(c).GetValue(Me)
                                             Return If(TypeOf v Is [Enum], CInt(v), v)
                                         End Function)
    End Function

    Friend Sub Read(ByVal Result As GBasic.GMDBResultSet)
        For Each c As String In Columns
            Dim f As Reflection.FieldInfo = GetType(GSOperation).GetField(c)
            Dim v As Object = Result.rdoColumns(c).Value
            If f.FieldType.IsClass Then
                Dim field As Object = f.GetValue(Me)
                field.SQLToVB(v)
            Else
                f.SetValue(Me, If(IsDBNull(v), Activator.CreateInstance(f.FieldType), If(f.FieldType.IsEnum, [Enum].ToObject(f.FieldType, CInt(v)), Convert.ChangeType(v, f.FieldType))))
            End If
        Next
    End Sub

    ''' <summary>
    ''' The label of a transaction: its number and the contract customer it is for (an object with
    ''' Code and Name, e.g. GData's GContractCustomer), then the voucher when one is given. The two
    ''' flags are accepted as callers pass them.
    ''' </summary>
    Public Sub MakeTransactionLabel(ByVal Flag1 As Boolean, ByVal Flag2 As Boolean, ByVal ContractCustomer As Object, Optional ByVal Voucher As GBasic.GBString = Nothing)
        Label.Value = "Transaction " & TransactionCode & " - " & ContractCustomer.Code.Value & " " & ContractCustomer.Name.Value
        If Voucher IsNot Nothing AndAlso Voucher.Value <> "" Then Label.Value &= " - " & Voucher.Value
    End Sub

    ''' <summary>Writes the operation again into the open shift (GGSale.AddNewUpdateSOperation, one transaction); GCommit is kept for the callers' form.</summary>
    Public Function Update(ByVal GCommit As Boolean) As Boolean
        Return New GSLGlobal().GSL.AddNewUpdateSOperation(Me)
    End Function

    ''' <summary>Adds a more info to the operation in the open shift (table SOperationMoreInfo).</summary>
    Public Function AddNewSSaleMoreInfo(ByVal MoreInfo As GSSaleMoreInfo) As Boolean
        Return New GSLGlobal().GSL.ExecuteInCashState("INSERT INTO SOperationMoreInfo (CompanyCode, SOperation_InternalRef, MoreInfo_CompanyCode, MoreInfo_Code, Value, NumOrder, Quantity, Store) VALUES (@p0, @p1, @p0, @p2, @p3, @p4, @p5, @p6)",
                                                      CompanyCode, InternalRef, MoreInfo.Code, MoreInfo.Info, MoreInfo.NumOrder, MoreInfo.Quantity, MoreInfo.Store)
    End Function
End Class

''' <summary>A more info of a sale (e.g. CTNUM the card, UPID the permission): its code and value, and its order, quantity and whether it is stored.</summary>
Public Class GSSaleMoreInfo
    Public Code As New GBasic.GBString
    Public Info As New GBasic.GBString
    Public NumOrder As Integer
    Public Quantity As Integer
    Public Store As New GBasic.GBBoolean
End Class

Public Class GCollectionGSOperation
    Inherits GBasic.GGenericCollection(Of GSOperation)
End Class
