' Builds and runs the SQL that writes a client's payment operations and their extra-info links,
' and reads those links back one row at a time. Every write method follows one pattern: it builds
' the statement text from the operation's fields, optionally wraps it in its own transaction, and
' runs it through GGCI. On failure it fills GGCI.Error with the class, the method and the key
' values, then returns False. The read side is a cursor kept across calls:
' FindFirstLinkClientPaymentMoreInfo opens the result set in a private field, and
' FindNextLinkClientPaymentMoreInfo advances it. Both copy the current row into the caller's ByRef
' strings through InitPaymentMoreInfo.
Option Explicit On


''' <summary>
''' The ProgId attribute registers the class for COM clients under that name, so late-bound callers
''' create it by that string.
''' </summary>
<System.Runtime.InteropServices.ProgId("GMPaymentClient_NET.GMPaymentClient")> Public Class GMPaymentClient

#Region "Methods"

#Region "Writes"

#Region "Rq"
    ''' <summary>
    ''' Holds the open result set between FindFirstLinkClientPaymentMoreInfo and
    ''' FindNextLinkClientPaymentMoreInfo, so one instance can walk only one list of links at a
    ''' time. A second FindFirst before the first walk ends reuses this same field.
    ''' </summary>
    Private LinkClientPaymentMoreInfoResult As GBasic.GMDBResultSet
#End Region

    ''' <summary>
    ''' Inserts one ClientPaymentOperation row with all eighteen columns, and the VALUES part must
    ''' keep the order of the column list. Returns True on success. When GCommit is False the caller
    ''' owns the transaction and this call only executes the statement.
    ''' </summary>
    Public Function AddNewClientPaymentOperation(ByVal ClientPaymentOperation As GClientPaymentOperation, ByVal GCommit As Boolean) As Boolean
        Dim RqAdd As String
        Dim AddNewClientPaymentOperationRet As Boolean

        AddNewClientPaymentOperationRet = True

        RqAdd = " INSERT INTO ClientPaymentOperation (CompanyCode,CashState_InternalRef,"
        RqAdd = RqAdd & "InternalRef,AccountingDate,TransactionCode,OperationType,OperationDate,"
        RqAdd = RqAdd & "PaymentTypeCode,MainCurrencyCode,Amount,Difference,CurrencyCode,"
        RqAdd = RqAdd & "CurrencyAmount,ContractCustomerCompanyCode,ContractCustomerCode,Voucher,"
        RqAdd = RqAdd & "ClientCompanyCode,ClientCode)"

        ' Most fields format themselves through VBtoSQL. InternalRef, TransactionCode and
        ' OperationType are appended as they are, so they rely on VB's default conversion of their
        ' value to text.
        RqAdd = RqAdd & " VALUES (" & ClientPaymentOperation.Companycode.VBtoSQL
        RqAdd = RqAdd & "," & ClientPaymentOperation.CashState_InternalRef.VBtoSQL
        RqAdd = RqAdd & "," & ClientPaymentOperation.InternalRef
        ' Dates go through DateTimeVBtoSQL with GGCI.BaseType, so the literal is built for the
        ' database type GGCI reports.
        RqAdd = RqAdd & "," & ClientPaymentOperation.AccountingDate.DateTimeVBtoSQL(GGCI.BaseType)
        RqAdd = RqAdd & "," & ClientPaymentOperation.TransactionCode
        RqAdd = RqAdd & "," & ClientPaymentOperation.OperationType
        RqAdd = RqAdd & "," & ClientPaymentOperation.OperationDate.DateTimeVBtoSQL(GGCI.BaseType)
        RqAdd = RqAdd & "," & ClientPaymentOperation.PaymentTypeCode.VBtoSQL
        RqAdd = RqAdd & "," & ClientPaymentOperation.MainCurrencyCode.VBtoSQL
        RqAdd = RqAdd & "," & ClientPaymentOperation.Amount.VBtoSQL
        RqAdd = RqAdd & "," & ClientPaymentOperation.Difference.VBtoSQL
        RqAdd = RqAdd & "," & ClientPaymentOperation.CurrencyCode.VBtoSQL
        RqAdd = RqAdd & "," & ClientPaymentOperation.CurrencyAmount.VBtoSQL
        RqAdd = RqAdd & "," & ClientPaymentOperation.ContractCustomerCompanyCode.VBtoSQL
        RqAdd = RqAdd & "," & ClientPaymentOperation.ContractCustomerCode.VBtoSQL
        RqAdd = RqAdd & "," & ClientPaymentOperation.Voucher.VBtoSQL
        RqAdd = RqAdd & "," & ClientPaymentOperation.ClientCompanyCode.VBtoSQL
        RqAdd = RqAdd & "," & ClientPaymentOperation.ClientCode.VBtoSQL

        RqAdd = RqAdd & ")"

        ' With GCommit set, the statement runs only if BeginTransaction succeeded. The same flag
        ' then goes to EndTransaction, so a failed insert ends the transaction with a False
        ' outcome.
        If GCommit Then AddNewClientPaymentOperationRet = GGCI.BeginTransaction()

        If AddNewClientPaymentOperationRet Then AddNewClientPaymentOperationRet = GGCI.ExecuteQuery(RqAdd)

        If GCommit Then Call GGCI.EndTransaction(AddNewClientPaymentOperationRet)

        If Not AddNewClientPaymentOperationRet Then
            GGCI.Error.Class = "GMPaymentClient"
            GGCI.Error.Method = "AddNewClientPaymentOperation"
            ' The key values go into the error info with a space after the company code but none
            ' between CashState_InternalRef and InternalRef. For example, company C1, cash state 7
            ' and reference 12 give C1 712.
            GGCI.Error.Info = ClientPaymentOperation.Companycode.Value & " " & ClientPaymentOperation.CashState_InternalRef.Value & ClientPaymentOperation.InternalRef
        End If

        AddNewClientPaymentOperation = AddNewClientPaymentOperationRet
    End Function

    ''' <summary>
    ''' Deletes the single operation identified by its three key columns: CompanyCode,
    ''' CashState_InternalRef and InternalRef. Its link rows in ClientPaymentMoreInfo stay in place;
    ''' removing them takes a separate call to DeleteAllLinkClientPaymentMoreInfo.
    ''' </summary>
    Public Function DeleteClientPaymentOperation(ByVal ClientPaymentOperation As GClientPaymentOperation, ByVal GCommit As Boolean) As Boolean
        Dim RqDelete As String
        Dim DeleteClientPaymentOperationRet As Boolean

        DeleteClientPaymentOperationRet = True

        RqDelete = "DELETE FROM ClientPaymentOperation "

        ' VBtoSQLEgal is appended straight after the column name, so it supplies the comparison
        ' operator as well as the value. InternalRef gets its = written here because it is
        ' appended as a plain number.
        RqDelete = RqDelete & " WHERE CompanyCode" & ClientPaymentOperation.Companycode.VBtoSQLEgal
        RqDelete = RqDelete & " AND CashState_InternalRef" & ClientPaymentOperation.CashState_InternalRef.VBtoSQLEgal
        RqDelete = RqDelete & " AND InternalRef=" & ClientPaymentOperation.InternalRef

        If GCommit Then DeleteClientPaymentOperationRet = GGCI.BeginTransaction()

        If DeleteClientPaymentOperationRet Then DeleteClientPaymentOperationRet = GGCI.ExecuteQuery(RqDelete)

        If GCommit Then Call GGCI.EndTransaction(DeleteClientPaymentOperationRet)

        If Not DeleteClientPaymentOperationRet Then
            GGCI.Error.Class = "GMPaymentClient"
            GGCI.Error.Method = "DeleteClientPaymentOperation"
            GGCI.Error.Info = ClientPaymentOperation.Companycode.Value & " " & ClientPaymentOperation.CashState_InternalRef.Value & ClientPaymentOperation.InternalRef
        End If

        DeleteClientPaymentOperation = DeleteClientPaymentOperationRet
    End Function

    ''' <summary>
    ''' Rewrites every non-key column of one operation. The three key columns appear only in the
    ''' WHERE clause, so this method cannot change the key of an existing row.
    ''' </summary>
    Public Function UpdateClientPaymentOperation(ByVal ClientPaymentOperation As GClientPaymentOperation, ByVal GCommit As Boolean) As Boolean
        Dim RqUpdate As String
        Dim UpdateClientPaymentOperationRet As Boolean

        UpdateClientPaymentOperationRet = True

        RqUpdate = " UPDATE ClientPaymentOperation SET"
        RqUpdate = RqUpdate & " AccountingDate = " & ClientPaymentOperation.AccountingDate.DateTimeVBtoSQL(GGCI.BaseType)
        RqUpdate = RqUpdate & ", TransactionCode = " & ClientPaymentOperation.TransactionCode
        RqUpdate = RqUpdate & ", OperationType = " & ClientPaymentOperation.OperationType
        RqUpdate = RqUpdate & ", OperationDate = " & ClientPaymentOperation.OperationDate.DateTimeVBtoSQL(GGCI.BaseType)
        RqUpdate = RqUpdate & ", PaymentTypeCode = " & ClientPaymentOperation.PaymentTypeCode.VBtoSQL
        RqUpdate = RqUpdate & ", MainCurrencyCode = " & ClientPaymentOperation.MainCurrencyCode.VBtoSQL
        RqUpdate = RqUpdate & ", Amount = " & ClientPaymentOperation.Amount.VBtoSQL
        RqUpdate = RqUpdate & ", Difference = " & ClientPaymentOperation.Difference.VBtoSQL
        RqUpdate = RqUpdate & ", CurrencyCode = " & ClientPaymentOperation.CurrencyCode.VBtoSQL
        RqUpdate = RqUpdate & ", CurrencyAmount = " & ClientPaymentOperation.CurrencyAmount.VBtoSQL
        RqUpdate = RqUpdate & ", ContractCustomerCompanyCode = " & ClientPaymentOperation.ContractCustomerCompanyCode.VBtoSQL
        RqUpdate = RqUpdate & ", ContractCustomerCode = " & ClientPaymentOperation.ContractCustomerCode.VBtoSQL
        RqUpdate = RqUpdate & ", Voucher = " & ClientPaymentOperation.Voucher.VBtoSQL
        RqUpdate = RqUpdate & ", ClientCompanyCode = " & ClientPaymentOperation.ClientCompanyCode.VBtoSQL
        RqUpdate = RqUpdate & ", ClientCode = " & ClientPaymentOperation.ClientCode.VBtoSQL

        RqUpdate = RqUpdate & " WHERE CompanyCode" & ClientPaymentOperation.Companycode.VBtoSQLEgal
        RqUpdate = RqUpdate & " AND CashState_InternalRef" & ClientPaymentOperation.CashState_InternalRef.VBtoSQLEgal
        RqUpdate = RqUpdate & " AND InternalRef=" & ClientPaymentOperation.InternalRef

        If GCommit Then UpdateClientPaymentOperationRet = GGCI.BeginTransaction()

        If UpdateClientPaymentOperationRet Then UpdateClientPaymentOperationRet = GGCI.ExecuteQuery(RqUpdate)

        If GCommit Then Call GGCI.EndTransaction(UpdateClientPaymentOperationRet)

        If Not UpdateClientPaymentOperationRet Then
            GGCI.Error.Class = "GMPaymentClient"
            GGCI.Error.Method = "UpdateClientPaymentOperation"
            GGCI.Error.Info = ClientPaymentOperation.Companycode.Value & " " & ClientPaymentOperation.CashState_InternalRef.Value & ClientPaymentOperation.InternalRef
        End If

        UpdateClientPaymentOperation = UpdateClientPaymentOperationRet
    End Function

    ''' <summary>
    ''' Removes every operation whose CompanyCode and ClientCode match the client's company code and
    ''' code. The ClientCompanyCode column is not part of this filter.
    ''' </summary>
    Public Function DeleteAllClientPaymentOperationOfClient(ByVal Client As GClient, ByVal GCommit As Boolean) As Boolean
        Dim RqDelete As String
        Dim DeleteAllClientPaymentOperationOfClientRet As Boolean

        DeleteAllClientPaymentOperationOfClientRet = True

        RqDelete = "DELETE FROM ClientPaymentOperation"

        RqDelete = RqDelete & " WHERE CompanyCode" & Client.CompanyCode.VBtoSQLEgal
        RqDelete = RqDelete & " AND ClientCode" & Client.Code.VBtoSQLEgal

        If GCommit Then DeleteAllClientPaymentOperationOfClientRet = GGCI.BeginTransaction()

        If DeleteAllClientPaymentOperationOfClientRet Then DeleteAllClientPaymentOperationOfClientRet = GGCI.ExecuteQuery(RqDelete)

        If GCommit Then Call GGCI.EndTransaction(DeleteAllClientPaymentOperationOfClientRet)

        If Not DeleteAllClientPaymentOperationOfClientRet Then
            GGCI.Error.Class = "GMPaymentClient"
            GGCI.Error.Method = "DeleteAllClientPaymentOperationOfClient"
            ' Here the error info joins company code and client code with a hyphen, for example
            ' C1-42.
            GGCI.Error.Info = Client.CompanyCode.Value & "-" & Client.Code.Value
        End If

        DeleteAllClientPaymentOperationOfClient = DeleteAllClientPaymentOperationOfClientRet
    End Function

    ''' <summary>
    ''' Inserts one ClientPaymentMoreInfo row that ties an operation to an extra-info entry
    ''' identified by MoreInfoCompanyCode and MoreInfoCode. The InternalRef parameter is the link
    ''' row's own reference, supplied by the caller. It is separate from the operation's
    ''' InternalRef, which fills ClientPaymentOperation_InternalRef.
    ''' </summary>
    Public Function LinkClientPaymentMoreInfo(ByVal ClientPaymentOperation As GClientPaymentOperation, ByVal MoreInfoCompanyCode As GBasic.GBString, ByVal MoreInfoCode As GBasic.GBString, ByVal InternalRef As Double, _
                                          ByVal Info As GBasic.GBString, ByVal GCommit As Boolean) As Boolean
        Dim LinkClientPaymentMoreInfoRet As Boolean = True
        Dim InsertRQ As String = "INSERT INTO ClientPaymentMoreInfo("
        Dim ValuesRQ As String = ""

        ' The operation's three key fields map to the columns with the ClientPaymentOperation_
        ' prefix, and CashState_InternalRef is stored as ClientPaymentOperation_CashStateRef.
        InsertRQ &= "ClientPaymentOperation_CompanyCode,ClientPaymentOperation_CashStateRef,"
        InsertRQ &= "ClientPaymentOperation_InternalRef,InternalRef,MoreInfoCompanyCode,"
        InsertRQ &= "MoreInfoCode,Info)"

        ValuesRQ = " VALUES (" & ClientPaymentOperation.Companycode.VBtoSQL
        ValuesRQ &= "," & ClientPaymentOperation.CashState_InternalRef.VBtoSQL
        ValuesRQ &= "," & ClientPaymentOperation.InternalRef
        ValuesRQ &= "," & InternalRef
        ValuesRQ &= "," & MoreInfoCompanyCode.VBtoSQL
        ValuesRQ &= "," & MoreInfoCode.VBtoSQL
        ValuesRQ &= "," & Info.VBtoSQL
        ValuesRQ &= ")"

        If GCommit Then LinkClientPaymentMoreInfoRet = GGCI.BeginTransaction()

        If LinkClientPaymentMoreInfoRet Then LinkClientPaymentMoreInfoRet = GGCI.ExecuteQuery(InsertRQ & ValuesRQ)

        If GCommit Then Call GGCI.EndTransaction(LinkClientPaymentMoreInfoRet)

        If Not LinkClientPaymentMoreInfoRet Then
            GGCI.Error.Class = "GMPaymentClient"
            GGCI.Error.Method = "LinkClientPaymentMoreInfo"
            GGCI.Error.Info = ClientPaymentOperation.Companycode.Value & " " & ClientPaymentOperation.CashState_InternalRef.Value & " " & ClientPaymentOperation.InternalRef
        End If

        Return LinkClientPaymentMoreInfoRet
    End Function

    ''' <summary>
    ''' Deletes the link between one operation and one extra-info entry, matching the operation's
    ''' three key columns and both MoreInfo codes.
    ''' </summary>
    Public Function UnLinkClientPaymentMoreInfo(ByVal ClientPaymentOperation As GClientPaymentOperation, ByVal MoreInfoCompanyCode As GBasic.GBString, ByVal MoreInfoCode As GBasic.GBString, ByVal GCommit As Boolean) As Boolean
        Dim UnLinkClientPaymentMoreInfoRet As Boolean = True
        Dim DelRQ As String = "DELETE FROM ClientPaymentMoreInfo"

        ' The operation keys use an explicit = followed by VBtoSQL. The MoreInfo codes below use
        ' VBtoSQLEgal, which brings its own operator.
        DelRQ &= " WHERE ClientPaymentOperation_CompanyCode=" & ClientPaymentOperation.Companycode.VBtoSQL
        DelRQ &= " AND ClientPaymentOperation_CashStateRef=" & ClientPaymentOperation.CashState_InternalRef.VBtoSQL
        DelRQ &= " AND ClientPaymentOperation_InternalRef=" & ClientPaymentOperation.InternalRef
        DelRQ &= " AND MoreInfoCompanyCode" & MoreInfoCompanyCode.VBtoSQLEgal
        DelRQ &= " AND MoreInfoCode" & MoreInfoCode.VBtoSQLEgal

        If GCommit Then UnLinkClientPaymentMoreInfoRet = GGCI.BeginTransaction()

        If UnLinkClientPaymentMoreInfoRet Then UnLinkClientPaymentMoreInfoRet = GGCI.ExecuteQuery(DelRQ)

        If GCommit Then Call GGCI.EndTransaction(UnLinkClientPaymentMoreInfoRet)

        If Not UnLinkClientPaymentMoreInfoRet Then
            GGCI.Error.Class = "GMPaymentClient"
            GGCI.Error.Method = "UnLinkClientPaymentMoreInfo"
            GGCI.Error.Info = ClientPaymentOperation.Companycode.Value & " " & ClientPaymentOperation.CashState_InternalRef.Value & " " & ClientPaymentOperation.InternalRef
        End If

        Return UnLinkClientPaymentMoreInfoRet
    End Function

    ''' <summary>
    ''' Removes every extra-info link of one operation, whatever its MoreInfo codes; the operation
    ''' row itself is left as it is.
    ''' </summary>
    Public Function DeleteAllLinkClientPaymentMoreInfo(ByVal ClientPaymentOperation As GClientPaymentOperation, ByVal GCommit As Boolean) As Boolean
        Dim DeleteAllLinkClientPaymentMoreInfoRet As Boolean = True
        Dim DelRQ As String = "DELETE FROM ClientPaymentMoreInfo"

        DelRQ &= " WHERE ClientPaymentOperation_CompanyCode" & ClientPaymentOperation.Companycode.VBtoSQLEgal
        DelRQ &= " AND ClientPaymentOperation_CashStateRef" & ClientPaymentOperation.CashState_InternalRef.VBtoSQLEgal
        DelRQ &= " AND ClientPaymentOperation_InternalRef=" & ClientPaymentOperation.InternalRef

        If GCommit Then DeleteAllLinkClientPaymentMoreInfoRet = GGCI.BeginTransaction()

        If DeleteAllLinkClientPaymentMoreInfoRet Then DeleteAllLinkClientPaymentMoreInfoRet = GGCI.ExecuteQuery(DelRQ)

        If GCommit Then Call GGCI.EndTransaction(DeleteAllLinkClientPaymentMoreInfoRet)

        If Not DeleteAllLinkClientPaymentMoreInfoRet Then
            GGCI.Error.Class = "GMPaymentClient"
            GGCI.Error.Method = "DeleteAllLinkClientPaymentMoreInfo"
            GGCI.Error.Info = ClientPaymentOperation.Companycode.Value & " " & ClientPaymentOperation.CashState_InternalRef.Value & " " & ClientPaymentOperation.InternalRef
        End If

        Return DeleteAllLinkClientPaymentMoreInfoRet
    End Function

    ''' <summary>
    ''' Starts a walk over the operation's extra-info links: runs the SELECT into the shared result
    ''' set and, if at least one row came back, fills the three ByRef strings from the first row.
    ''' When nothing matched it closes the result set and returns False, and
    ''' FindNextLinkClientPaymentMoreInfo must not be called. The query has no ORDER BY, so rows
    ''' come in whatever order the database returns.
    ''' </summary>
    Public Function FindFirstLinkClientPaymentMoreInfo(ByVal ClientPaymentOperation As GClientPaymentOperation, _
                                              ByRef MoreInfoCompanyCode As GBasic.GBString, ByRef MoreInfoCode As GBasic.GBString, ByRef Info As GBasic.GBString) As Boolean
        Dim FindFirstLinkClientPaymentMoreInfoRet As Boolean = True
        Dim FindRQ As String = "SELECT MoreInfoCompanyCode,MoreInfoCode,Info"
        Dim NumRecs As Integer

        FindRQ &= " FROM ClientPaymentMoreInfo "

        FindRQ &= " WHERE ClientPaymentOperation_CompanyCode" & ClientPaymentOperation.Companycode.VBtoSQLEgal
        FindRQ &= " AND ClientPaymentOperation_CashStateRef" & ClientPaymentOperation.CashState_InternalRef.VBtoSQLEgal
        FindRQ &= " AND ClientPaymentOperation_InternalRef=" & ClientPaymentOperation.InternalRef

        ' NumRecs is filled by ExecuteQueryWithResult and decides the branch below. When rows
        ' exist, the Boolean returned here stays as the method's result.
        FindFirstLinkClientPaymentMoreInfoRet = GGCI.ExecuteQueryWithResult(FindRQ, LinkClientPaymentMoreInfoResult, NumRecs)

        If NumRecs = 0 Then
            LinkClientPaymentMoreInfoResult.Close()
            FindFirstLinkClientPaymentMoreInfoRet = False
        Else
            Call InitPaymentMoreInfo(MoreInfoCompanyCode, MoreInfoCode, Info)
        End If

        Return FindFirstLinkClientPaymentMoreInfoRet
    End Function

    ''' <summary>
    ''' Advances the cursor opened by FindFirstLinkClientPaymentMoreInfo and copies the new row into
    ''' the ByRef strings. A typical loop calls FindFirst once, then FindNext until it returns
    ''' False. At that point the result set has been closed, so the loop must stop.
    ''' </summary>
    Public Function FindNextLinkClientPaymentMoreInfo( _
                                           ByRef MoreInfoCompanyCode As GBasic.GBString, ByRef MoreInfoCode As GBasic.GBString, ByRef Info As GBasic.GBString) As Boolean
        Dim FindNextLinkClientPaymentMoreInfoRet As Boolean = True

        LinkClientPaymentMoreInfoResult.MoveNext()

        ' Reaching EOF closes the result set and skips the copy, so the caller's strings keep the
        ' previous row's values.
        If LinkClientPaymentMoreInfoResult.EOF Then
            LinkClientPaymentMoreInfoResult.Close()
            FindNextLinkClientPaymentMoreInfoRet = False
        End If

        If FindNextLinkClientPaymentMoreInfoRet Then Call InitPaymentMoreInfo(MoreInfoCompanyCode, MoreInfoCode, Info)

        Return FindNextLinkClientPaymentMoreInfoRet
    End Function

    ''' <summary>
    ''' Copies the current row's three columns, looked up by name, into the caller's strings through
    ''' SQLToVB, which converts each raw column value into the GBString. It assumes the result set
    ''' is open and positioned on a row.
    ''' </summary>
    Private Sub InitPaymentMoreInfo(ByRef MoreInfoCompanyCode As GBasic.GBString, ByRef MoreInfoCode As GBasic.GBString, ByRef Info As GBasic.GBString)
        Call MoreInfoCompanyCode.SQLToVB(LinkClientPaymentMoreInfoResult.rdoColumns("MoreInfoCompanyCode").Value)
        Call MoreInfoCode.SQLToVB(LinkClientPaymentMoreInfoResult.rdoColumns("MoreInfoCode").Value)
        Call Info.SQLToVB(LinkClientPaymentMoreInfoResult.rdoColumns("Info").Value)
    End Sub
#End Region


#End Region
End Class
