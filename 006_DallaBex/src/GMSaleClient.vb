''' <summary>
''' Builds SQL text by concatenation and runs it through GGlobal.GGCI to add, change, delete and
''' read client sale operations, the info rows attached to them, the authorised info definitions and
''' the two Flex/DTA translation tables. Almost every write method follows one pattern. When GCommit
''' is True it opens and closes its own transaction around a single statement; otherwise the
''' statement runs inside whatever the caller has open. On failure it records class, method and key
''' on GGCI.Error. Readers copy columns into caller-supplied objects through private Init helpers,
''' and two FindFirst/FindNext pairs keep an open result set in instance fields between calls.
''' </summary>
<System.Runtime.InteropServices.ProgId("GMSaleClient_NET.GMSaleClient")> Public Class GMSaleClient

#Region "Members"

    ''' <summary>
    ''' Cursor shared by FindFirstLinkClientSaleMoreInfo, FindNextLinkClientSaleMoreInfo and
    ''' InitLinkMoreInfo. It is set by the First call and closed when the query finds no rows or
    ''' Next reaches EOF. A new First call replaces any walk still in progress on this instance.
    ''' </summary>
    Private LinkClientSaleMoreInfoResult As GBasic.GMDBResultSet
    ''' <summary>
    ''' Cursor with the same role for the MoreInfoAutorised walk. FindFirstMoreInfoAutorised opens
    ''' it and FindNextMoreInfoAutorised advances it. It is closed when no row is found or when the
    ''' end is reached.
    ''' </summary>
    Private MoreInfoAutorisedResult As GBasic.GMDBResultSet

#End Region

#Region "Methods"

#Region "ClientSaleOperation"

    ''' <summary>
    ''' Inserts one ClientSaleOperation row keyed by CompanyCode, CashState_InternalRef and
    ''' InternalRef. Values are appended in exactly the order of the column list, so a new column
    ''' must be added at the same position in both. Returns True only if the optional transaction
    ''' could be opened and the insert ran.
    ''' </summary>
    Public Function AddNewClientSaleOperation(ByVal ClientSaleOperation As DallaBex.GClientSaleOperation, ByVal GCommit As Boolean) As Boolean

        Dim sQuery As String
        ' Starting from success lets the statement run below when GCommit is False and no
        ' transaction is opened at all.
        AddNewClientSaleOperation = True

        sQuery = " INSERT INTO ClientSaleOperation (CompanyCode,CashState_InternalRef,InternalRef,AccountingDate," & _
                "OperationDate,OperationType,TransactionCode,NumFirstTicket,StartValidityDate,EndValidityDate," & _
                "Amount,RateTax,TicketCompanyCode,TicketCode,TicketMinUnit,TicketUsage,TicketLabel," & _
                "TicketQuantity,MainCurrencyCode,TicketPrice,NumControlTicket,PriceGroupCompanyCode," & _
                "PriceGroupCode,ContractCustomerCompanyCode,ContractCustomerCode,Voucher," & _
                "ClientCompanyCode,ClientCode,MSaleOperation_CompanyCode," & _
                "MSaleOperation_CashStateRef,MSaleOperation_InternalRef,TaxAmount," & _
                "OrderCompanyCode, OrderCode,Deposit)"

        ' Each member's VBtoSQL produces its SQL literal form, so the text between commas is ready
        ' to embed in the VALUES list.
        sQuery = sQuery & " VALUES (" & ClientSaleOperation.CompanyCode.VBtoSQL
        sQuery = sQuery & "," & ClientSaleOperation.CashState_InternalRef.VBtoSQL
        ' InternalRef, TransactionCode, NumFirstTicket and NumControlTicket are appended as they
        ' are, with no conversion helper, unlike the wrapped members around them.
        sQuery = sQuery & "," & ClientSaleOperation.InternalRef
        ' Dates go through DateTimeVBtoSQL with the connection's BaseType, so the literal format
        ' follows the database type in use.
        sQuery = sQuery & "," & ClientSaleOperation.AccountingDate.DateTimeVBtoSQL(GGlobal.GGCI.BaseType)
        sQuery = sQuery & "," & ClientSaleOperation.OperationDate.DateTimeVBtoSQL(GGlobal.GGCI.BaseType)
        ' Enum-like members are written as their integer value through CInt;
        ' FindClientSaleOperation reads them back by plain assignment from the column.
        sQuery = sQuery & "," & CInt(ClientSaleOperation.OperationType)
        sQuery = sQuery & "," & ClientSaleOperation.TransactionCode
        sQuery = sQuery & "," & ClientSaleOperation.NumFirstTicket
        sQuery = sQuery & "," & ClientSaleOperation.StartValidityDate.DateTimeVBtoSQL(GGlobal.GGCI.BaseType)
        sQuery = sQuery & "," & ClientSaleOperation.EndValidityDate.DateTimeVBtoSQL(GGlobal.GGCI.BaseType)
        sQuery = sQuery & "," & ClientSaleOperation.Amount.VBtoSQL
        sQuery = sQuery & "," & ClientSaleOperation.RateTax.VBtoSQL
        sQuery = sQuery & "," & ClientSaleOperation.TicketCompanyCode.VBtoSQL
        sQuery = sQuery & "," & ClientSaleOperation.TicketCode.VBtoSQL
        sQuery = sQuery & "," & CInt(ClientSaleOperation.TicketMinUnit)
        sQuery = sQuery & "," & CInt(ClientSaleOperation.TicketUsage)
        sQuery = sQuery & "," & ClientSaleOperation.TicketLabel.VBtoSQL
        sQuery = sQuery & "," & CInt(ClientSaleOperation.TicketQuantity)
        sQuery = sQuery & "," & ClientSaleOperation.MainCurrencyCode.VBtoSQL
        sQuery = sQuery & "," & ClientSaleOperation.TicketPrice.VBtoSQL
        sQuery = sQuery & "," & ClientSaleOperation.NumControlTicket
        sQuery = sQuery & "," & ClientSaleOperation.PriceGroupCompanyCode.VBtoSQL
        sQuery = sQuery & "," & ClientSaleOperation.PriceGroupCode.VBtoSQL
        sQuery = sQuery & "," & ClientSaleOperation.ContractCustomerCompanyCode.VBtoSQL
        sQuery = sQuery & "," & ClientSaleOperation.ContractCustomerCode.VBtoSQL
        sQuery = sQuery & "," & ClientSaleOperation.Voucher.VBtoSQL
        sQuery = sQuery & "," & ClientSaleOperation.ClientCompanyCode.VBtoSQL
        sQuery = sQuery & "," & ClientSaleOperation.ClientCode.VBtoSQL
        sQuery = sQuery & "," & ClientSaleOperation.MSaleOperation_CompanyCode.VBtoSQL
        sQuery = sQuery & "," & ClientSaleOperation.MSaleOperation_CashStateRef.VBtoSQL
        ' A zero MSaleOperation_InternalRef means no linked operation and is stored as NULL: 0
        ' produces ",NULL" while 57 produces ",57". FindClientSaleOperation maps NULL back to 0,
        ' so the value survives a round trip.
        If ClientSaleOperation.MSaleOperation_InternalRef = 0 Then
            sQuery = sQuery & ",NULL"
        Else
            sQuery = sQuery & "," & ClientSaleOperation.MSaleOperation_InternalRef
        End If
        ' A TaxAmount that DoubleIsNull reports as null is written as SQL NULL instead of a
        ' number.
        If ClientSaleOperation.TaxAmount.DoubleIsNull Then
            sQuery = sQuery & ",NULL"
        Else
            sQuery = sQuery & "," & ClientSaleOperation.TaxAmount.VBtoSQL
        End If
        sQuery = sQuery & "," & ClientSaleOperation.OrderCompanyCode.VBtoSQL
        sQuery = sQuery & "," & ClientSaleOperation.OrderCode.VBtoSQL
        ' Deposit is the only non-date member whose conversion also takes BaseType, so its SQL
        ' form depends on the database type.
        sQuery = sQuery & "," & ClientSaleOperation.Deposit.VBtoSQL(GGlobal.GGCI.BaseType)
        sQuery = sQuery & ")"

        ' Only with GCommit True does this method own a transaction. With False, nothing is begun
        ' or ended here and the caller decides when to commit.
        If GCommit Then
            AddNewClientSaleOperation = GGlobal.GGCI.BeginTransaction()
        End If
        ' If BeginTransaction failed, the insert is skipped and the False result flows into
        ' EndTransaction and the error block.
        If AddNewClientSaleOperation Then
            AddNewClientSaleOperation = GGlobal.GGCI.ExecuteQuery(sQuery)
        End If
        If GCommit Then
            ' EndTransaction receives the outcome flag, so one call closes the transaction for
            ' both the success and the failure path.
            GGlobal.GGCI.EndTransaction(AddNewClientSaleOperation)
        End If
        ' Info holds CompanyCode, a space, then CashState_InternalRef and InternalRef with no
        ' separator between them: C1, CS7 and 12 give "C1 CS712".
        If Not AddNewClientSaleOperation Then
            GGlobal.GGCI.Error.Class = "GMSaleClient"
            GGlobal.GGCI.Error.Method = "AddNewClientSaleOperation"
            GGlobal.GGCI.Error.Info = ClientSaleOperation.CompanyCode.Value & " " & ClientSaleOperation.CashState_InternalRef.Value & ClientSaleOperation.InternalRef
        End If
    End Function

    ''' <summary>
    ''' Deletes the one row identified by the three-part key. The statement targets
    ''' ClientSaleOperation only; its ClientSaleMoreInfo rows are removed through
    ''' DeleteAllLinkClientSaleMoreInfo.
    ''' </summary>
    Public Function DeleteClientSaleOperation(ByVal ClientSaleOperation As DallaBex.GClientSaleOperation, ByVal GCommit As Boolean) As Boolean

        Dim sQuery As String
        DeleteClientSaleOperation = True

        sQuery = "DELETE FROM ClientSaleOperation "
        ' VBtoSQLEgal is appended straight after the column name with no operator in between, so
        ' it supplies the comparison operator as well as the value.
        sQuery = sQuery & " WHERE CompanyCode" & ClientSaleOperation.CompanyCode.VBtoSQLEgal
        sQuery = sQuery & " AND CashState_InternalRef" & ClientSaleOperation.CashState_InternalRef.VBtoSQLEgal
        ' InternalRef is compared with a plain "=" followed by its number text.
        sQuery = sQuery & " AND InternalRef=" & ClientSaleOperation.InternalRef
        If GCommit Then
            DeleteClientSaleOperation = GGlobal.GGCI.BeginTransaction()
        End If
        If DeleteClientSaleOperation Then
            DeleteClientSaleOperation = GGlobal.GGCI.ExecuteQuery(sQuery)
        End If
        If GCommit Then
            GGlobal.GGCI.EndTransaction(DeleteClientSaleOperation)
        End If
        If Not DeleteClientSaleOperation Then
            GGlobal.GGCI.Error.Class = "GMSaleClient"
            GGlobal.GGCI.Error.Method = "DeleteClientSaleOperation"
            GGlobal.GGCI.Error.Info = ClientSaleOperation.CompanyCode.Value & " " & ClientSaleOperation.CashState_InternalRef.Value & ClientSaleOperation.InternalRef
        End If
    End Function

    ''' <summary>
    ''' Rewrites every non-key column of the row matched by the three-part key; the key columns
    ''' themselves are only used in the WHERE clause and never change. The same NULL rules as the
    ''' insert apply to MSaleOperation_InternalRef and TaxAmount.
    ''' </summary>
    Public Function UpdateClientSaleOperation(ByVal ClientSaleOperation As DallaBex.GClientSaleOperation, ByVal GCommit As Boolean) As Boolean

        Dim sQuery As String
        UpdateClientSaleOperation = True

        sQuery = " UPDATE ClientSaleOperation SET AccountingDate = " & ClientSaleOperation.AccountingDate.DateTimeVBtoSQL(GGlobal.GGCI.BaseType)
        sQuery = sQuery & ", OperationDate = " & ClientSaleOperation.OperationDate.DateTimeVBtoSQL(GGlobal.GGCI.BaseType)
        sQuery = sQuery & ", OperationType = " & CInt(ClientSaleOperation.OperationType)
        sQuery = sQuery & ", TransactionCode = " & ClientSaleOperation.TransactionCode
        sQuery = sQuery & ", NumFirstTicket = " & ClientSaleOperation.NumFirstTicket
        sQuery = sQuery & ", StartValidityDate = " & ClientSaleOperation.StartValidityDate.DateTimeVBtoSQL(GGlobal.GGCI.BaseType)
        sQuery = sQuery & ", EndValidityDate = " & ClientSaleOperation.EndValidityDate.DateTimeVBtoSQL(GGlobal.GGCI.BaseType)
        sQuery = sQuery & ", Amount = " & ClientSaleOperation.Amount.VBtoSQL
        sQuery = sQuery & ", RateTax = " & ClientSaleOperation.RateTax.VBtoSQL
        sQuery = sQuery & ", TicketCompanyCode = " & ClientSaleOperation.TicketCompanyCode.VBtoSQL
        sQuery = sQuery & ", TicketCode = " & ClientSaleOperation.TicketCode.VBtoSQL
        sQuery = sQuery & ", TicketMinUnit = " & CInt(ClientSaleOperation.TicketMinUnit)
        sQuery = sQuery & ", TicketUsage = " & CInt(ClientSaleOperation.TicketUsage)
        sQuery = sQuery & ", TicketLabel = " & ClientSaleOperation.TicketLabel.VBtoSQL
        sQuery = sQuery & ", TicketQuantity = " & CInt(ClientSaleOperation.TicketQuantity)
        sQuery = sQuery & ", MainCurrencyCode = " & ClientSaleOperation.MainCurrencyCode.VBtoSQL
        sQuery = sQuery & ", TicketPrice = " & ClientSaleOperation.TicketPrice.VBtoSQL
        sQuery = sQuery & ", NumControlTicket = " & ClientSaleOperation.NumControlTicket
        sQuery = sQuery & ", PriceGroupCompanyCode = " & ClientSaleOperation.PriceGroupCompanyCode.VBtoSQL
        sQuery = sQuery & ", PriceGroupCode = " & ClientSaleOperation.PriceGroupCode.VBtoSQL
        sQuery = sQuery & ", ContractCustomerCompanyCode = " & ClientSaleOperation.ContractCustomerCompanyCode.VBtoSQL
        sQuery = sQuery & ", ContractCustomerCode = " & ClientSaleOperation.ContractCustomerCode.VBtoSQL
        sQuery = sQuery & ", Voucher = " & ClientSaleOperation.Voucher.VBtoSQL
        sQuery = sQuery & ", ClientCompanyCode = " & ClientSaleOperation.ClientCompanyCode.VBtoSQL
        sQuery = sQuery & ", ClientCode = " & ClientSaleOperation.ClientCode.VBtoSQL
        sQuery = sQuery & ", MSaleOperation_CompanyCode = " & ClientSaleOperation.MSaleOperation_CompanyCode.VBtoSQL
        sQuery = sQuery & ", MSaleOperation_CashStateRef = " & ClientSaleOperation.MSaleOperation_CashStateRef.VBtoSQL
        ' Zero still means NULL here, keeping update, insert and FindClientSaleOperation's
        ' DBNull-to-0 mapping consistent.
        If ClientSaleOperation.MSaleOperation_InternalRef = 0 Then
            sQuery = sQuery & ", MSaleOperation_InternalRef = NULL"
        Else
            sQuery = sQuery & ", MSaleOperation_InternalRef = " & ClientSaleOperation.MSaleOperation_InternalRef
        End If
        If ClientSaleOperation.TaxAmount.DoubleIsNull Then
            sQuery = sQuery & ", TaxAmount = NULL"
        Else
            sQuery = sQuery & ", TaxAmount = " & ClientSaleOperation.TaxAmount.VBtoSQL
        End If
        sQuery = sQuery & ", OrderCompanyCode = " & ClientSaleOperation.OrderCompanyCode.VBtoSQL
        sQuery = sQuery & ", OrderCode = " & ClientSaleOperation.OrderCode.VBtoSQL
        sQuery = sQuery & ", Deposit = " & ClientSaleOperation.Deposit.VBtoSQL(GGlobal.GGCI.BaseType)
        ' The WHERE clause uses the same three key values as DeleteClientSaleOperation and
        ' FindClientSaleOperation.
        sQuery = sQuery & " WHERE CompanyCode" & ClientSaleOperation.CompanyCode.VBtoSQLEgal
        sQuery = sQuery & " AND CashState_InternalRef" & ClientSaleOperation.CashState_InternalRef.VBtoSQLEgal
        sQuery = sQuery & " AND InternalRef=" & ClientSaleOperation.InternalRef

        If GCommit Then
            UpdateClientSaleOperation = GGlobal.GGCI.BeginTransaction()
        End If
        If UpdateClientSaleOperation Then
            UpdateClientSaleOperation = GGlobal.GGCI.ExecuteQuery(sQuery)
        End If
        If GCommit Then
            GGlobal.GGCI.EndTransaction(UpdateClientSaleOperation)
        End If
        If Not UpdateClientSaleOperation Then
            GGlobal.GGCI.Error.Class = "GMSaleClient"
            GGlobal.GGCI.Error.Method = "UpdateClientSaleOperation"
            GGlobal.GGCI.Error.Info = ClientSaleOperation.CompanyCode.Value & " " & ClientSaleOperation.CashState_InternalRef.Value & ClientSaleOperation.InternalRef
        End If
    End Function

    ''' <summary>
    ''' Loads the row with the given key into the caller's ClientSaleOperation, which must already
    ''' exist because its members are filled in place. Returns False, with the object unchanged,
    ''' when the query fails or finds no row. Returns True once every column has been copied.
    ''' </summary>
    Public Function FindClientSaleOperation(ByVal CompanyCode As GBasic.GBString, _
                                            ByVal CashStateRef As GBasic.GBString, _
                                            ByVal InternalRef As Double, _
                                            ByRef ClientSaleOperation As DallaBex.GClientSaleOperation) As Boolean

        Dim sQuery As String
        Dim clientSaleOperationFound As GBasic.GMDBResultSet = Nothing

        ' The column list matches the insert's, so the reads below can find every member by name.
        sQuery = " SELECT CompanyCode,CashState_InternalRef,InternalRef,AccountingDate," & _
                "OperationDate,OperationType,TransactionCode,NumFirstTicket,StartValidityDate,EndValidityDate," & _
                "Amount,RateTax,TicketCompanyCode,TicketCode,TicketMinUnit,TicketUsage,TicketLabel," & _
                "TicketQuantity,MainCurrencyCode,TicketPrice,NumControlTicket,PriceGroupCompanyCode," & _
                "PriceGroupCode,ContractCustomerCompanyCode,ContractCustomerCode,Voucher," & _
                "ClientCompanyCode,ClientCode,MSaleOperation_CompanyCode," & _
                "MSaleOperation_CashStateRef,MSaleOperation_InternalRef,TaxAmount," & _
                "OrderCompanyCode, OrderCode,Deposit"

        sQuery = sQuery & " FROM ClientSaleOperation"
        sQuery = sQuery & " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal
        sQuery = sQuery & " AND CashState_InternalRef" & CashStateRef.VBtoSQLEgal
        sQuery = sQuery & " AND InternalRef=" & InternalRef
        ' Leaving here keeps the function result at its default False.
        If Not GGlobal.GGCI.ExecuteQueryWithResultNoNbr(sQuery, clientSaleOperationFound) Then Exit Function
        ' An empty result is closed before leaving so the cursor is not held open.
        If clientSaleOperationFound.EOF Then
            clientSaleOperationFound.Close()
            Exit Function
        End If

        With ClientSaleOperation

            ' Wrapped strings and nullable values take the raw column through SQLToVB, while dates
            ' and amounts are set through .Value and plain members by direct assignment.
            .CompanyCode.SQLToVB(clientSaleOperationFound.rdoColumns("CompanyCode").Value)
            .CashState_InternalRef.SQLToVB(clientSaleOperationFound.rdoColumns("CashState_InternalRef").Value)
            .InternalRef = clientSaleOperationFound.rdoColumns("InternalRef").Value
            .AccountingDate.Value = clientSaleOperationFound.rdoColumns("AccountingDate").Value
            .OperationDate.Value = clientSaleOperationFound.rdoColumns("OperationDate").Value
            .OperationType = clientSaleOperationFound.rdoColumns("OperationType").Value
            .TransactionCode = clientSaleOperationFound.rdoColumns("TransactionCode").Value
            .NumFirstTicket = clientSaleOperationFound.rdoColumns("NumFirstTicket").Value
            .StartValidityDate.Value = clientSaleOperationFound.rdoColumns("StartValidityDate").Value
            .EndValidityDate.Value = clientSaleOperationFound.rdoColumns("EndValidityDate").Value
            .Amount.Value = clientSaleOperationFound.rdoColumns("Amount").Value
            .RateTax.Value = clientSaleOperationFound.rdoColumns("RateTax").Value
            .TicketCompanyCode.SQLToVB(clientSaleOperationFound.rdoColumns("TicketCompanyCode").Value)
            .TicketCode.SQLToVB(clientSaleOperationFound.rdoColumns("TicketCode").Value)
            .TicketMinUnit = clientSaleOperationFound.rdoColumns("TicketMinUnit").Value
            .TicketUsage = clientSaleOperationFound.rdoColumns("TicketUsage").Value
            .TicketLabel.SQLToVB(clientSaleOperationFound.rdoColumns("TicketLabel").Value)
            .TicketQuantity = clientSaleOperationFound.rdoColumns("TicketQuantity").Value
            .MainCurrencyCode.Value = clientSaleOperationFound.rdoColumns("MainCurrencyCode").Value
            .TicketPrice.Value = clientSaleOperationFound.rdoColumns("TicketPrice").Value
            .NumControlTicket = clientSaleOperationFound.rdoColumns("NumControlTicket").Value
            .PriceGroupCompanyCode.SQLToVB(clientSaleOperationFound.rdoColumns("PriceGroupCompanyCode").Value)
            .PriceGroupCode.SQLToVB(clientSaleOperationFound.rdoColumns("PriceGroupCode").Value)
            .ContractCustomerCompanyCode.SQLToVB(clientSaleOperationFound.rdoColumns("ContractCustomerCompanyCode").Value)
            .ContractCustomerCode.SQLToVB(clientSaleOperationFound.rdoColumns("ContractCustomerCode").Value)
            .Voucher.SQLToVB(clientSaleOperationFound.rdoColumns("Voucher").Value)
            .ClientCompanyCode.SQLToVB(clientSaleOperationFound.rdoColumns("ClientCompanyCode").Value)
            .ClientCode.SQLToVB(clientSaleOperationFound.rdoColumns("ClientCode").Value)
            .MSaleOperation_CompanyCode.SQLToVB(clientSaleOperationFound.rdoColumns("MSaleOperation_CompanyCode").Value)
            .MSaleOperation_CashStateRef.SQLToVB(clientSaleOperationFound.rdoColumns("MSaleOperation_CashStateRef").Value)
            ' A NULL link becomes 0, the same sentinel that the insert and update turn back into
            ' NULL.
            If IsDBNull(clientSaleOperationFound.rdoColumns("MSaleOperation_InternalRef").Value) Then
                .MSaleOperation_InternalRef = 0
            Else
                .MSaleOperation_InternalRef = clientSaleOperationFound.rdoColumns("MSaleOperation_InternalRef").Value
            End If
            .TaxAmount.SQLToVB(clientSaleOperationFound.rdoColumns("TaxAmount").Value)
            .OrderCompanyCode.SQLToVB(clientSaleOperationFound.rdoColumns("OrderCompanyCode").Value)
            .OrderCode.SQLToVB(clientSaleOperationFound.rdoColumns("OrderCode").Value)
            ' Deposit needs BaseType to convert back, mirroring how it is written.
            .Deposit.SQLToVB(clientSaleOperationFound.rdoColumns("Deposit").Value, GGlobal.GGCI.BaseType)
        End With
        If Not clientSaleOperationFound Is Nothing Then clientSaleOperationFound.Close()
        Return True
    End Function

    ''' <summary>
    ''' Appends to the caller's list every sale operation whose client is CompanyCode/Code, newest
    ''' AccountingDate first with OperationDate breaking ties. The list must already exist and is
    ''' not cleared first. Returns the query outcome, so a successful query with no rows returns
    ''' True and adds nothing.
    ''' </summary>
    Public Function GetReportSListSaleOperations(ByVal CompanyCode As GBasic.GBString, ByVal Code As GBasic.GBString, _
                                                 ByRef RSListSaleOperations As System.Collections.Generic.List(Of DallaBex.GClientSaleOperation)) As Boolean

        Dim sQuery As String
        Dim nbRecords As Integer
        Dim reportResult As GBasic.GMDBResultSet = Nothing
        ' Created ahead of the loop so the first row has an object to fill.
        Dim saleOperation As New GClientSaleOperation
        Dim found As Boolean = False

        Try
            ' SELECT * relies on InitSaleOperation finding each column it names in the table.
            sQuery = " SELECT * FROM ClientSaleOperation"
            sQuery = sQuery & " WHERE ClientCompanyCode" & CompanyCode.VBtoSQLEgal()
            sQuery = sQuery & " AND ClientCode" & Code.VBtoSQLEgal()
            sQuery = sQuery & " ORDER BY AccountingDate DESC, OperationDate DESC "

            found = GGlobal.GGCI.ExecuteQueryWithResult(sQuery, reportResult, nbRecords)
            ' Rows are read only when the query succeeded and reported at least one record.
            If found And nbRecords > 0 Then
                While Not reportResult.EOF()
                    InitSaleOperation(reportResult, saleOperation)
                    ' The list keeps the reference, so a fresh object is made for the next row;
                    ' reusing one instance would make every entry show the last row read.
                    RSListSaleOperations.Add(saleOperation)
                    saleOperation = Nothing
                    saleOperation = New GClientSaleOperation
                    reportResult.MoveNext()
                End While
            End If
        Finally
            ' Finally closes the result set even when a row conversion throws; the exception still
            ' reaches the caller.
            If Not reportResult Is Nothing Then reportResult.Close()
        End Try
        Return found
    End Function


    '**************************************
    '*** rempli un objet SaleOperation ****
    '**************************************
    Private Sub InitSaleOperation(ByVal reportResult As GBasic.GMDBResultSet, ByRef ClientSaleOperation As GClientSaleOperation)

        ' Copies the current row into the given object using the same column mapping as
        ' FindClientSaleOperation, including the NULL-to-0 rule for MSaleOperation_InternalRef. A
        ' Nothing result set leaves the object untouched. A change to one mapping has to be
        ' repeated in the other.
        If Not reportResult Is Nothing Then
            With ClientSaleOperation
                .CompanyCode.SQLToVB(reportResult.rdoColumns("CompanyCode").Value)
                .CashState_InternalRef.SQLToVB(reportResult.rdoColumns("CashState_InternalRef").Value)
                .InternalRef = reportResult.rdoColumns("InternalRef").Value
                .AccountingDate.Value = reportResult.rdoColumns("AccountingDate").Value
                .OperationDate.Value = reportResult.rdoColumns("OperationDate").Value
                .OperationType = reportResult.rdoColumns("OperationType").Value
                .TransactionCode = reportResult.rdoColumns("TransactionCode").Value
                .NumFirstTicket = reportResult.rdoColumns("NumFirstTicket").Value
                .StartValidityDate.Value = reportResult.rdoColumns("StartValidityDate").Value
                .EndValidityDate.Value = reportResult.rdoColumns("EndValidityDate").Value
                .Amount.Value = reportResult.rdoColumns("Amount").Value
                .RateTax.Value = reportResult.rdoColumns("RateTax").Value
                .TicketCompanyCode.SQLToVB(reportResult.rdoColumns("TicketCompanyCode").Value)
                .TicketCode.SQLToVB(reportResult.rdoColumns("TicketCode").Value)
                .TicketMinUnit = reportResult.rdoColumns("TicketMinUnit").Value
                .TicketUsage = reportResult.rdoColumns("TicketUsage").Value
                .TicketLabel.SQLToVB(reportResult.rdoColumns("TicketLabel").Value)
                .TicketQuantity = reportResult.rdoColumns("TicketQuantity").Value
                .MainCurrencyCode.Value = reportResult.rdoColumns("MainCurrencyCode").Value
                .TicketPrice.Value = reportResult.rdoColumns("TicketPrice").Value
                .NumControlTicket = reportResult.rdoColumns("NumControlTicket").Value
                .PriceGroupCompanyCode.SQLToVB(reportResult.rdoColumns("PriceGroupCompanyCode").Value)
                .PriceGroupCode.SQLToVB(reportResult.rdoColumns("PriceGroupCode").Value)
                .ContractCustomerCompanyCode.SQLToVB(reportResult.rdoColumns("ContractCustomerCompanyCode").Value)
                .ContractCustomerCode.SQLToVB(reportResult.rdoColumns("ContractCustomerCode").Value)
                .Voucher.SQLToVB(reportResult.rdoColumns("Voucher").Value)
                .ClientCompanyCode.SQLToVB(reportResult.rdoColumns("ClientCompanyCode").Value)
                .ClientCode.SQLToVB(reportResult.rdoColumns("ClientCode").Value)
                .MSaleOperation_CompanyCode.SQLToVB(reportResult.rdoColumns("MSaleOperation_CompanyCode").Value)
                .MSaleOperation_CashStateRef.SQLToVB(reportResult.rdoColumns("MSaleOperation_CashStateRef").Value)
                If IsDBNull(reportResult.rdoColumns("MSaleOperation_InternalRef").Value) Then
                    .MSaleOperation_InternalRef = 0
                Else
                    .MSaleOperation_InternalRef = reportResult.rdoColumns("MSaleOperation_InternalRef").Value
                End If
                .TaxAmount.SQLToVB(reportResult.rdoColumns("TaxAmount").Value)
                .OrderCompanyCode.SQLToVB(reportResult.rdoColumns("OrderCompanyCode").Value)
                .OrderCode.SQLToVB(reportResult.rdoColumns("OrderCode").Value)
                .Deposit.SQLToVB(reportResult.rdoColumns("Deposit").Value, GGlobal.GGCI.BaseType)
            End With
        End If
    End Sub

    ''' <summary>
    ''' Deletes every operation whose CompanyCode equals the client's CompanyCode and whose
    ''' ClientCode equals the client's Code. Unlike GetReportSListSaleOperations, which filters on
    ''' ClientCompanyCode, this statement filters on the operation's own CompanyCode column.
    ''' </summary>
    Public Function DeleteAllClientSaleOperationOfClient(ByVal Client As DallaBex.GClient, ByVal GCommit As Boolean) As Boolean

        Dim sQuery As String
        DeleteAllClientSaleOperationOfClient = True

        sQuery = "DELETE FROM ClientSaleOperation "
        sQuery = sQuery & " WHERE CompanyCode" & Client.CompanyCode.VBtoSQLEgal
        sQuery = sQuery & " AND ClientCode" & Client.Code.VBtoSQLEgal
        If GCommit Then
            DeleteAllClientSaleOperationOfClient = GGlobal.GGCI.BeginTransaction()
        End If
        If DeleteAllClientSaleOperationOfClient Then
            DeleteAllClientSaleOperationOfClient = GGlobal.GGCI.ExecuteQuery(sQuery)
        End If
        If GCommit Then
            GGlobal.GGCI.EndTransaction(DeleteAllClientSaleOperationOfClient)
        End If
        If Not DeleteAllClientSaleOperationOfClient Then
            GGlobal.GGCI.Error.Class = "GMSaleClient"
            GGlobal.GGCI.Error.Method = "DeleteAllClientSaleOperationOfClient"
            ' Info joins the two codes with a hyphen, for example "C1-4711".
            GGlobal.GGCI.Error.Info = Client.CompanyCode.Value & "-" & Client.Code.Value
        End If
    End Function

#End Region

#Region "ClientSaleMoreInfo"


#Region "MI renseignées par Caisse"
    ''' <summary>
    ''' Inserts one ClientSaleMoreInfo row tied to the operation's three-part key and identified
    ''' further by MoreInfoCompanyCode, MoreInfoCode and its own InternalRef. Nothing here generates
    ''' or checks that InternalRef; the caller supplies it. Quantity and NumOrder are widened to
    ''' integers for the SQL text.
    ''' </summary>
    Public Function LinkClientSaleMoreInfo(ByVal ClientSaleOperation As GClientSaleOperation, _
                                           ByVal MoreInfoCompanyCode As GBasic.GBString, _
                                           ByVal MoreInfoCode As GBasic.GBString, _
                                           ByVal InternalRef As Double, _
                                           ByVal Info As GBasic.GBString, _
                                           ByVal Quantity As Short, _
                                           ByVal NumOrder As Short, _
                                           ByVal GCommit As Boolean) As Boolean

        LinkClientSaleMoreInfo = True

        Dim sQuery As String

        ' The first three values repeat the parent operation's key, which is how the other methods
        ' in this region find these rows.
        sQuery = " INSERT INTO ClientSaleMoreInfo("
        sQuery = sQuery & "ClientSaleOperation_CompanyCode,ClientSaleOperation_CashStateRef,"
        sQuery = sQuery & "ClientSaleOperation_InternalRef,MoreInfoCompanyCode,MoreInfoCode,"
        sQuery = sQuery & "InternalRef,Info,Quantity,NumOrder)"
        sQuery = sQuery & " VALUES (" & ClientSaleOperation.CompanyCode.VBtoSQL
        sQuery = sQuery & "," & ClientSaleOperation.CashState_InternalRef.VBtoSQL
        sQuery = sQuery & "," & ClientSaleOperation.InternalRef
        sQuery = sQuery & "," & MoreInfoCompanyCode.VBtoSQL
        sQuery = sQuery & "," & MoreInfoCode.VBtoSQL
        sQuery = sQuery & "," & InternalRef
        sQuery = sQuery & "," & Info.VBtoSQL
        sQuery = sQuery & "," & CInt(Quantity)
        sQuery = sQuery & "," & CInt(NumOrder)
        sQuery = sQuery & ")"

        If GCommit Then
            LinkClientSaleMoreInfo = GGlobal.GGCI.BeginTransaction()
        End If
        If LinkClientSaleMoreInfo Then
            LinkClientSaleMoreInfo = GGlobal.GGCI.ExecuteQuery(sQuery)
        End If
        If GCommit Then
            GGlobal.GGCI.EndTransaction(LinkClientSaleMoreInfo)
        End If
        If Not LinkClientSaleMoreInfo Then
            GGlobal.GGCI.Error.Class = "GMSaleClient"
            GGlobal.GGCI.Error.Method = "LinkClientSaleMoreInfo"
            ' Info separates all three key parts with spaces, unlike the operation methods.
            GGlobal.GGCI.Error.Info = ClientSaleOperation.CompanyCode.Value & " " & ClientSaleOperation.CashState_InternalRef.Value & " " & ClientSaleOperation.InternalRef
        End If
    End Function

    ''' <summary>
    ''' Removes the info rows of one operation that carry the given MoreInfoCompanyCode and
    ''' MoreInfoCode. InternalRef is not in the filter, so every row with that code pair under the
    ''' operation is deleted, not just one.
    ''' </summary>
    Public Function UnLinkClientSaleMoreInfo(ByVal ClientSaleOperation As GClientSaleOperation, _
                                             ByVal MoreInfoCompanyCode As GBasic.GBString, _
                                             ByVal MoreInfoCode As GBasic.GBString, _
                                             ByVal GCommit As Boolean) As Boolean

        UnLinkClientSaleMoreInfo = True

        Dim sQuery As String

        sQuery = " DELETE FROM ClientSaleMoreInfo "
        sQuery = sQuery & " WHERE ClientSaleOperation_CompanyCode" & ClientSaleOperation.CompanyCode.VBtoSQLEgal
        sQuery = sQuery & " AND ClientSaleOperation_CashStateRef" & ClientSaleOperation.CashState_InternalRef.VBtoSQLEgal
        sQuery = sQuery & " AND ClientSaleOperation_InternalRef=" & ClientSaleOperation.InternalRef
        sQuery = sQuery & " AND MoreInfoCompanyCode" & MoreInfoCompanyCode.VBtoSQLEgal
        sQuery = sQuery & " AND MoreInfoCode" & MoreInfoCode.VBtoSQLEgal

        If GCommit Then
            UnLinkClientSaleMoreInfo = GGlobal.GGCI.BeginTransaction()
        End If
        If UnLinkClientSaleMoreInfo Then
            UnLinkClientSaleMoreInfo = GGlobal.GGCI.ExecuteQuery(sQuery)
        End If
        If GCommit Then
            GGlobal.GGCI.EndTransaction(UnLinkClientSaleMoreInfo)
        End If
        If Not UnLinkClientSaleMoreInfo Then
            GGlobal.GGCI.Error.Class = "GMSaleClient"
            GGlobal.GGCI.Error.Method = "UnLinkClientSaleMoreInfo"
            GGlobal.GGCI.Error.Info = ClientSaleOperation.CompanyCode.Value & " " & ClientSaleOperation.CashState_InternalRef.Value & " " & ClientSaleOperation.InternalRef
        End If
    End Function

    ' ----- Supprime toutes les infos d'une opération de vente Client

    Public Function DeleteAllLinkClientSaleMoreInfo(ByVal ClientSaleOperation As GClientSaleOperation, ByVal GCommit As Boolean) As Boolean

        ' Clears every info row of the operation by filtering only on its three key columns. With
        ' GCommit False, this and DeleteClientSaleOperation can run in one transaction opened by
        ' the caller.
        Dim sQuery As String
        DeleteAllLinkClientSaleMoreInfo = True

        sQuery = " DELETE FROM ClientSaleMoreInfo"
        sQuery = sQuery & " WHERE ClientSaleOperation_CompanyCode" & ClientSaleOperation.CompanyCode.VBtoSQLEgal
        sQuery = sQuery & " AND ClientSaleOperation_CashStateRef" & ClientSaleOperation.CashState_InternalRef.VBtoSQLEgal
        sQuery = sQuery & " AND ClientSaleOperation_InternalRef=" & ClientSaleOperation.InternalRef
        If GCommit Then
            DeleteAllLinkClientSaleMoreInfo = GGlobal.GGCI.BeginTransaction()
        End If
        If DeleteAllLinkClientSaleMoreInfo Then
            DeleteAllLinkClientSaleMoreInfo = GGlobal.GGCI.ExecuteQuery(sQuery)
        End If
        If GCommit Then
            GGlobal.GGCI.EndTransaction(DeleteAllLinkClientSaleMoreInfo)
        End If
        If Not DeleteAllLinkClientSaleMoreInfo Then
            GGlobal.GGCI.Error.Class = "GMSaleClient"
            GGlobal.GGCI.Error.Method = "DeleteAllLinkClientSaleMoreInfo"
            GGlobal.GGCI.Error.Info = ClientSaleOperation.CompanyCode.Value & " " & ClientSaleOperation.CashState_InternalRef.Value & " " & ClientSaleOperation.InternalRef
        End If
    End Function

    ' ----- Retourne les infos d'une opération de vente Client

    Public Function FindFirstLinkClientSaleMoreInfo(ByVal ClientSaleOperation As GClientSaleOperation, _
                                                    ByRef MoreInfoCompanyCode As GBasic.GBString, _
                                                    ByRef MoreInfoCode As GBasic.GBString, _
                                                    ByRef Info As GBasic.GBString, _
                                                    ByRef Quantity As Short) As Boolean

        ' Opens the shared cursor on all info rows of the operation and returns the first through
        ' the ByRef arguments. Returns False and closes the cursor when the query fails, yields
        ' zero rows or gives no result set. After True, call FindNextLinkClientSaleMoreInfo until
        ' it returns False, which also closes the cursor. No ORDER BY is given, so row order is
        ' whatever the database returns.
        Dim sQuery As String
        Dim nbRecords As Integer
        FindFirstLinkClientSaleMoreInfo = True

        sQuery = " SELECT ClientSaleOperation_CompanyCode,ClientSaleOperation_CashStateRef," & _
                 "ClientSaleOperation_InternalRef,TransactionCode,OperationDate," & _
                 "OperationType,NumFirstTicket,MoreInfoCompanyCode,MoreInfoCode,Info," & _
                 "Quantity"
        sQuery = sQuery & " FROM ClientSaleMoreInfo "
        sQuery = sQuery & " WHERE ClientSaleOperation_CompanyCode" & ClientSaleOperation.CompanyCode.VBtoSQLEgal
        sQuery = sQuery & " AND ClientSaleOperation_CashStateRef" & ClientSaleOperation.CashState_InternalRef.VBtoSQLEgal
        sQuery = sQuery & " AND ClientSaleOperation_InternalRef=" & ClientSaleOperation.InternalRef
        ' The result set lands in the LinkClientSaleMoreInfoResult field rather than a local so
        ' FindNextLinkClientSaleMoreInfo can keep reading it.
        FindFirstLinkClientSaleMoreInfo = GGlobal.GGCI.ExecuteQueryWithResult(sQuery, LinkClientSaleMoreInfoResult, nbRecords)
        ' Any one of the three conditions counts as not found; the cursor is closed only if one
        ' was created.
        If (Not FindFirstLinkClientSaleMoreInfo) Or (nbRecords = 0) Or (LinkClientSaleMoreInfoResult Is Nothing) Then
            If Not LinkClientSaleMoreInfoResult Is Nothing Then LinkClientSaleMoreInfoResult.Close()
            FindFirstLinkClientSaleMoreInfo = False
        Else
            ' Only the four ByRef outputs are filled; the other selected columns are not read.
            InitLinkMoreInfo(MoreInfoCompanyCode, MoreInfoCode, Info, Quantity)
        End If
    End Function

    ''' <summary>
    ''' Advances the cursor opened by FindFirstLinkClientSaleMoreInfo. Call it only after First
    ''' returned True and before this method has returned False, since the cursor is used here with
    ''' no check for Nothing or closed. The ClientSaleOperation argument plays no part in the
    ''' lookup.
    ''' </summary>
    Public Function FindNextLinkClientSaleMoreInfo(ByRef ClientSaleOperation As GClientSaleOperation, _
                                                   ByRef MoreInfoCompanyCode As GBasic.GBString, _
                                                   ByRef MoreInfoCode As GBasic.GBString, _
                                                   ByRef Info As GBasic.GBString, _
                                                   ByRef Quantity As Short) As Boolean

        FindNextLinkClientSaleMoreInfo = True
        LinkClientSaleMoreInfoResult.MoveNext()
        ' At EOF the cursor is closed and the outputs keep the previous row's values.
        If LinkClientSaleMoreInfoResult.EOF Then
            LinkClientSaleMoreInfoResult.Close()
            FindNextLinkClientSaleMoreInfo = False
        End If
        If FindNextLinkClientSaleMoreInfo Then
            InitLinkMoreInfo(MoreInfoCompanyCode, MoreInfoCode, Info, Quantity)
        End If
    End Function

    ''' <summary>
    ''' Reads the current row of LinkClientSaleMoreInfoResult, so it depends on that cursor sitting
    ''' on a valid row.
    ''' </summary>
    Private Sub InitLinkMoreInfo(ByRef MoreInfoCompanyCode As GBasic.GBString, _
                                 ByRef MoreInfoCode As GBasic.GBString, _
                                 ByRef Info As GBasic.GBString, _
                                 ByRef Quantity As Short)

        MoreInfoCompanyCode.SQLToVB(LinkClientSaleMoreInfoResult.rdoColumns("MoreInfoCompanyCode").Value)
        MoreInfoCode.SQLToVB(LinkClientSaleMoreInfoResult.rdoColumns("MoreInfoCode").Value)
        Info.SQLToVB(LinkClientSaleMoreInfoResult.rdoColumns("Info").Value)
        ' Quantity is assigned from the raw column with an implicit conversion to Short.
        Quantity = LinkClientSaleMoreInfoResult.rdoColumns("Quantity").Value
    End Sub

    'MI autorisées
#End Region

#End Region

#Region "MoreInfoAutorised"
    ''' <summary>
    ''' Inserts one authorised info definition keyed by CompanyCode and Code. InfoClient is written
    ''' as its integer value and later read back with CShort.
    ''' </summary>
    Public Function AddNewMoreInfoAutorised(ByVal MoreInfoAutorised As GMoreInfoAutorised, ByVal GCommit As Boolean) As Boolean

        Dim sQuery As String
        AddNewMoreInfoAutorised = True

        sQuery = "INSERT INTO MoreInfoAutorised(CompanyCode, Code, Label,InfoClient) "
        sQuery = sQuery & " VALUES (" & MoreInfoAutorised.CompanyCode.VBtoSQL
        sQuery = sQuery & "," & MoreInfoAutorised.Code.VBtoSQL
        sQuery = sQuery & "," & MoreInfoAutorised.Label.VBtoSQL
        sQuery = sQuery & "," & CInt(MoreInfoAutorised.InfoClient)
        sQuery = sQuery & ")"
        If GCommit Then
            AddNewMoreInfoAutorised = GGlobal.GGCI.BeginTransaction()
        End If
        If AddNewMoreInfoAutorised Then
            AddNewMoreInfoAutorised = GGlobal.GGCI.ExecuteQuery(sQuery)
        End If
        If GCommit Then
            GGlobal.GGCI.EndTransaction(AddNewMoreInfoAutorised)
        End If
        If Not AddNewMoreInfoAutorised Then
            GGlobal.GGCI.Error.Class = "GMSaleClient"
            GGlobal.GGCI.Error.Method = "AddNewMoreInfoAutorised"
            GGlobal.GGCI.Error.Info = MoreInfoAutorised.CompanyCode.Value & " " & MoreInfoAutorised.Code.Value
        End If
    End Function

    ''' <summary>
    ''' Matches on CompanyCode and Code and sets them to the same values, so in effect only Label
    ''' and InfoClient change. A key cannot be renamed through this method.
    ''' </summary>
    Public Function UpdateMoreInfoAutorised(ByVal MoreInfoAutorised As GMoreInfoAutorised, ByVal GCommit As Boolean) As Boolean

        Dim sQuery As String
        UpdateMoreInfoAutorised = True

        sQuery = "UPDATE MoreInfoAutorised SET CompanyCode=" & MoreInfoAutorised.CompanyCode.VBtoSQL
        sQuery = sQuery & ", Code=" & MoreInfoAutorised.Code.VBtoSQL
        sQuery = sQuery & ", Label=" & MoreInfoAutorised.Label.VBtoSQL
        sQuery = sQuery & ", InfoClient=" & CInt(MoreInfoAutorised.InfoClient)
        sQuery = sQuery & " WHERE CompanyCode" & MoreInfoAutorised.CompanyCode.VBtoSQLEgal
        sQuery = sQuery & " AND Code" & MoreInfoAutorised.Code.VBtoSQLEgal
        If GCommit Then
            UpdateMoreInfoAutorised = GGlobal.GGCI.BeginTransaction()
        End If
        If UpdateMoreInfoAutorised Then
            UpdateMoreInfoAutorised = GGlobal.GGCI.ExecuteQuery(sQuery)
        End If
        If GCommit Then
            GGlobal.GGCI.EndTransaction(UpdateMoreInfoAutorised)
        End If
        If Not UpdateMoreInfoAutorised Then
            GGlobal.GGCI.Error.Class = "GMSaleClient"
            GGlobal.GGCI.Error.Method = "UpdateMoreInfoAutorised"
            GGlobal.GGCI.Error.Info = MoreInfoAutorised.CompanyCode.Value & " " & MoreInfoAutorised.Code.Value
        End If
    End Function

    ''' <summary>
    ''' Deletes one definition by CompanyCode and Code. The statement touches only
    ''' MoreInfoAutorised, not ClientSaleMoreInfo rows that carry the same code.
    ''' </summary>
    Public Function DeleteMoreInfoAutorised(ByVal MoreInfoAutorised As GMoreInfoAutorised, ByVal GCommit As Boolean) As Boolean

        Dim sQuery As String
        DeleteMoreInfoAutorised = True
        sQuery = "DELETE FROM MoreInfoAutorised "
        sQuery = sQuery & " WHERE CompanyCode" & MoreInfoAutorised.CompanyCode.VBtoSQLEgal
        sQuery = sQuery & " AND Code" & MoreInfoAutorised.Code.VBtoSQLEgal
        If GCommit Then
            DeleteMoreInfoAutorised = GGlobal.GGCI.BeginTransaction()
        End If
        If DeleteMoreInfoAutorised Then
            DeleteMoreInfoAutorised = GGlobal.GGCI.ExecuteQuery(sQuery)
        End If
        If GCommit Then
            GGlobal.GGCI.EndTransaction(DeleteMoreInfoAutorised)
        End If
        If Not DeleteMoreInfoAutorised Then
            GGlobal.GGCI.Error.Class = "GMSaleClient"
            GGlobal.GGCI.Error.Method = "DeleteMoreInfoAutorised"
            GGlobal.GGCI.Error.Info = MoreInfoAutorised.CompanyCode.Value & " " & MoreInfoAutorised.Code.Value
        End If
    End Function

    ''' <summary>
    ''' Removes every definition of one company in a single statement.
    ''' </summary>
    Public Function DeleteAllMoreInfoAutorised(ByVal CompanyCode As GBasic.GBString, ByVal GCommit As Boolean) As Boolean

        Dim sQuery As String
        DeleteAllMoreInfoAutorised = True

        sQuery = "DELETE FROM MoreInfoAutorised"
        sQuery = sQuery & " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal
        If GCommit Then
            DeleteAllMoreInfoAutorised = GGlobal.GGCI.BeginTransaction()
        End If
        If DeleteAllMoreInfoAutorised Then
            DeleteAllMoreInfoAutorised = GGlobal.GGCI.ExecuteQuery(sQuery)
        End If
        If GCommit Then
            GGlobal.GGCI.EndTransaction(DeleteAllMoreInfoAutorised)
        End If
        If Not DeleteAllMoreInfoAutorised Then
            GGlobal.GGCI.Error.Class = "GMSaleClient"
            GGlobal.GGCI.Error.Method = "DeleteAllMoreInfoAutorised"
            GGlobal.GGCI.Error.Info = CompanyCode.Value
        End If
    End Function

    ''' <summary>
    ''' Opens MoreInfoAutorisedResult on the definitions of CompanyCode and fills MoreInfoAutorised
    ''' from the first row. When CompanyCode's value is "", definitions of every company are
    ''' included. Zero rows closes the cursor and returns False. Any False result initialises an
    ''' error with the EFindFirstMoreInfoAutorised label. After True, walk the rest with
    ''' FindNextMoreInfoAutorised.
    ''' </summary>
    Public Function FindFirstMoreInfoAutorised(ByVal CompanyCode As GBasic.GBString, ByRef MoreInfoAutorised As GMoreInfoAutorised) As Boolean

        Dim sQuery As String
        Dim nbRecords As Integer
        sQuery = "SELECT CompanyCode,Code,Label,InfoClient FROM MoreInfoAutorised"
        ' An empty value drops the WHERE clause entirely instead of matching empty codes.
        If CompanyCode.Value <> "" Then sQuery = sQuery & " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal
        FindFirstMoreInfoAutorised = GGlobal.GGCI.ExecuteQueryWithResult(sQuery, MoreInfoAutorisedResult, nbRecords)
        If nbRecords = 0 Then
            If Not MoreInfoAutorisedResult Is Nothing Then
                MoreInfoAutorisedResult.Close()
            End If
            FindFirstMoreInfoAutorised = False
        End If
        If FindFirstMoreInfoAutorised Then
            InitMoreInfoAutorised(MoreInfoAutorisedResult, MoreInfoAutorised)
        End If
        If Not FindFirstMoreInfoAutorised Then
            ' The empty strings and the 0 leave the optional detail arguments of Error.Init blank;
            ' only domain, label, level, class and method identify the failure.
            GGlobal.GGCI.Error.Init(GGlobal.MMessage, _
                                    EGGCDomain.EGGCGMSaleClient, _
                                    ELabel.EFindFirstMoreInfoAutorised, _
                                    GBasic.GDeclaration.EErrorLevel.ELError, _
                                    "GMSaleClient", _
                                    "FindFirstMoreInfoAutorised", _
                                    "", _
                                    "", _
                                    0, _
                                    "")
        End If
    End Function

    ''' <summary>
    ''' Advances the cursor left open by FindFirstMoreInfoAutorised and fills the object from the
    ''' next row. Call it only after First returned True and before this method returns False.
    ''' Reaching EOF closes the cursor and leaves the object as it was.
    ''' </summary>
    Public Function FindNextMoreInfoAutorised(ByRef MoreInfoAutorised As GMoreInfoAutorised) As Boolean

        FindNextMoreInfoAutorised = True
        MoreInfoAutorisedResult.MoveNext()
        If MoreInfoAutorisedResult.EOF Then
            FindNextMoreInfoAutorised = False
            MoreInfoAutorisedResult.Close()
        End If
        If FindNextMoreInfoAutorised Then
            InitMoreInfoAutorised(MoreInfoAutorisedResult, MoreInfoAutorised)
        End If
    End Function

    ''' <summary>
    ''' Copies the four definition columns from the current row; InfoClient is converted with CShort
    ''' before assignment.
    ''' </summary>
    Private Sub InitMoreInfoAutorised(ByVal myResult As GBasic.GMDBResultSet, ByRef MoreInfoAutorised As GMoreInfoAutorised)

        MoreInfoAutorised.CompanyCode.SQLToVB(myResult.rdoColumns("CompanyCode").Value)
        MoreInfoAutorised.Code.SQLToVB(myResult.rdoColumns("Code").Value)
        MoreInfoAutorised.Label.SQLToVB(myResult.rdoColumns("Label").Value)
        MoreInfoAutorised.InfoClient = CShort(myResult.rdoColumns("InfoClient").Value)
    End Sub

#End Region

#End Region

    ''' <summary>
    ''' Looks up which client field an authorised info code maps to. Returns the query outcome: True
    ''' with EICNone when the code is unknown, False with EICNone when the query fails. When several
    ''' rows match, the first row's value is used.
    ''' </summary>
    Public Function FindInfoClientCorrespondToMI(ByVal CompanyCode As GBasic.GBString, _
                                                 ByVal MoreInfoCode As GBasic.GBString, _
                                                 ByRef InfoClient As GDeclaration.EInfoClient) As Boolean

        Dim sQuery As String
        Dim nbRecords As Integer
        Dim myResult As GBasic.GMDBResultSet = Nothing
        Dim bOk As Boolean = False

        sQuery = "SELECT InfoClient FROM MoreInfoAutorised"
        sQuery = sQuery & " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal
        sQuery = sQuery & " AND Code" & MoreInfoCode.VBtoSQLEgal

        bOk = GGlobal.GGCI.ExecuteQueryWithResult(sQuery, myResult, nbRecords)

        If bOk Then
            If nbRecords > 0 Then
                ' The CShort result goes into the ByRef enum through an implicit conversion.
                InfoClient = CShort(myResult.rdoColumns("InfoClient").Value)
            End If
        End If

        ' Both a failed query and an empty result fall back to EICNone, so the caller always gets
        ' a defined value.
        If Not bOk Or nbRecords = 0 Then
            InfoClient = GDeclaration.EInfoClient.EICNone
        End If

        ' The result set is closed on every path, found or not.
        If Not myResult Is Nothing Then
            myResult.Close()
        End If
        FindInfoClientCorrespondToMI = bOk
    End Function

    ''' <summary>
    ''' Collects badge numbers taken from the info text of the client's sale operations coded
    ''' 'CTNUM' that are not yet present in BadgeHisto for the company. Each value is added to the
    ''' caller's NumBadges collection as a new GBString, ordered by MI.InternalRef. Returns False
    ''' and initialises an error when the query fails or yields no rows.
    ''' </summary>
    Public Function FindAllMorenfoNumBadge(ByVal CompanyCode As GBasic.GBString, _
                                           ByVal ClientCode As GBasic.GBString, _
                                           ByRef NumBadges As Collection) As Boolean
        Dim sQuery As String
        Dim NumBadge As String
        Dim myResult As GBasic.GMDBResultSet = Nothing
        Dim nbRecords As Integer
        Dim moreInfo As New GBasic.GBString

        ' Preset to success, then overwritten by the query outcome below.
        FindAllMorenfoNumBadge = True
        ' Mid(info, instr(info, "_") + 1, len(info)) appliqué deux fois
        NumBadge = GBasicGBGlobal_definst.GB.SQLConverter.GMid(GGlobal.GGCI.BaseType, _
                                        GBasicGBGlobal_definst.GB.SQLConverter.GMid(GGlobal.GGCI.BaseType, "MI.Info", GBasicGBGlobal_definst.GB.SQLConverter.GInStr(GGlobal.GGCI.BaseType, "MI.Info", "_") & "+1", GBasicGBGlobal_definst.GB.SQLConverter.GLen(GGlobal.GGCI.BaseType, "MI.Info")), _
                                        GBasicGBGlobal_definst.GB.SQLConverter.GInStr(GGlobal.GGCI.BaseType, GBasicGBGlobal_definst.GB.SQLConverter.GMid(GGlobal.GGCI.BaseType, "MI.Info", GBasicGBGlobal_definst.GB.SQLConverter.GInStr(GGlobal.GGCI.BaseType, "MI.Info", "_") & "+1", GBasicGBGlobal_definst.GB.SQLConverter.GLen(GGlobal.GGCI.BaseType, "MI.Info")), "_") & "+1", _
                                        GBasicGBGlobal_definst.GB.SQLConverter.GLen(GGlobal.GGCI.BaseType, GBasicGBGlobal_definst.GB.SQLConverter.GMid(GGlobal.GGCI.BaseType, "MI.Info", GBasicGBGlobal_definst.GB.SQLConverter.GInStr(GGlobal.GGCI.BaseType, "MI.Info", "_") & "+1", GBasicGBGlobal_definst.GB.SQLConverter.GLen(GGlobal.GGCI.BaseType, "MI.Info"))))
        ' The NumBadge expression is built by SQLConverter for the connection's BaseType, so the
        ' text-function names suit the database. It keeps what follows the second underscore:
        ' "A_B_1234" gives "1234".
        sQuery = "SELECT " & NumBadge & " AS LLabel"
        ' Sale operations and their info rows are joined on the three operation key columns in the
        ' WHERE clause below.
        sQuery = sQuery & " FROM ClientSaleOperation AS S, ClientSaleMoreInfo AS MI"
        sQuery = sQuery & " WHERE S.CompanyCode" & CompanyCode.VBtoSQLEgal
        sQuery = sQuery & " AND S.CompanyCode=MI.ClientSaleOperation_CompanyCode"
        sQuery = sQuery & " AND S.CashState_InternalRef=MI.ClientSaleOperation_CashStateRef"
        sQuery = sQuery & " AND S.InternalRef=MI.ClientSaleOperation_InternalRef"
        ' NOT EXISTS drops any number already recorded in BadgeHisto for the company, comparing
        ' the same extracted expression with H.NumBadge.
        sQuery = sQuery & " AND NOT EXISTS (SELECT H.NumBadge FROM BadgeHisto AS H"
        sQuery = sQuery & " WHERE H.CompanyCode" & CompanyCode.VBtoSQLEgal
        sQuery = sQuery & " AND " & NumBadge & "=H.NumBadge)"
        ' The info code is a fixed literal, not a parameter, so only rows coded 'CTNUM' are
        ' considered.
        sQuery = sQuery & " AND MI.MoreInfoCode='CTNUM'"
        sQuery = sQuery & " AND S.ClientCode" & ClientCode.VBtoSQLEgal
        sQuery = sQuery & " ORDER BY MI.InternalRef"

        FindAllMorenfoNumBadge = GGlobal.GGCI.ExecuteQueryWithResult(sQuery, myResult, nbRecords)
        If FindAllMorenfoNumBadge Then
            While Not myResult.EOF
                moreInfo.SQLToVB(myResult.rdoColumns("LLabel").Value)
                ' A new GBString is created after each Add so every collection entry is a separate
                ' object.
                NumBadges.Add(moreInfo)
                moreInfo = Nothing
                moreInfo = New GBasic.GBString
                myResult.MoveNext()
            End While
        End If

        ' Zero rows is reported as failure here, unlike GetReportSListSaleOperations, where an
        ' empty result still returns True.
        If Not FindAllMorenfoNumBadge Or nbRecords = 0 Then
            FindAllMorenfoNumBadge = False
            GGlobal.GGCI.Error.Init(GGlobal.MMessage, _
                                    EGGCDomain.EGGCGMSaleClient, _
                                    ELabel.EFindAllMorenfoNumBadge, _
                                    GBasic.GDeclaration.EErrorLevel.ELError, _
                                    "GMSaleClient", _
                                    "FindAllMorenfoNumBadge", _
                                    "", _
                                    "", _
                                    0, _
                                    "")
        End If
        ' The result set is closed after the error handling, whether or not rows were read.
        If Not myResult Is Nothing Then
            myResult.Close()
        End If
    End Function

    ' ---------------------------------------------------------------------------------------------
    ' ----- Mapping des infos autorisées avec les infos Client
    ' ---------------------------------------------------------------------------------------------

    Public Function SaveInfoClient(ByVal CompanyCode As GBasic.GBString, _
                                   ByVal MICode As GBasic.GBString) As String
        ' Delegates to MapMoreInfoOnClient with the client held in GGlobal.GGCI.Client and returns
        ' the client value that the info code maps to.
        Return MapMoreInfoOnClient(CompanyCode, MICode, GGlobal.GGCI.Client)
    End Function

    ' ----- Map une information d'identification du client en fonction d'une MoreInfo -----

    Public Function MapMoreInfoOnClient(ByVal MICompanyCode As GBasic.GBString, _
                                        ByVal MICode As GBasic.GBString, _
                                        ByVal Client As DallaBex.GClient) As String

        ' Returns, as text, the client field selected by the InfoClient value of the authorised
        ' info code. Returns "" when the definition is missing, when more than one row matches, or
        ' when it maps to EICNone or to a value with no case below. For example, a code whose
        ' InfoClient is EICTown yields Client.Town.Value.
        Dim InfoCorrespondante As String = ""
        Dim sQuery As String
        Dim RS As GBasic.GMDBResultSet = Nothing
        Dim nbRecords As Integer

        sQuery = "SELECT InfoClient FROM MoreInfoAutorised"
        sQuery = sQuery & " WHERE CompanyCode" & MICompanyCode.VBtoSQLEgal
        sQuery = sQuery & " AND Code" & MICode.VBtoSQLEgal

        Dim bFind As Boolean = GGlobal.GGCI.ExecuteQueryWithResult(sQuery, RS, nbRecords)
        ' Exactly one row is required; two matching definitions are treated the same as none.
        If bFind And nbRecords = 1 Then

            ' The column is converted to Short and then cast to the enum, so the database integer
            ' directly selects the case.
            Select Case CType(CShort(RS.rdoColumns("InfoClient").Value), GDeclaration.EInfoClient)
                Case GDeclaration.EInfoClient.EICNone
                    InfoCorrespondante = ""
                Case GDeclaration.EInfoClient.EICCode
                    InfoCorrespondante = Client.Code.Value
                Case GDeclaration.EInfoClient.EICName
                    InfoCorrespondante = Client.Name.Value
                Case GDeclaration.EInfoClient.EICSurname
                    InfoCorrespondante = Client.SurName.Value
                Case GDeclaration.EInfoClient.EICBirthdayDate
                    InfoCorrespondante = Client.BirthDate.Value
                Case GDeclaration.EInfoClient.EICNationality
                    InfoCorrespondante = Client.Nationality_ListCode.Value
                    ' "*" in the nationality list code stands for no value and is returned as an
                    ' empty string; the country case below follows the same rule.
                    If InfoCorrespondante = "*" Then InfoCorrespondante = String.Empty
                Case GDeclaration.EInfoClient.EICSex
                    InfoCorrespondante = Client.Sex.Value
                Case GDeclaration.EInfoClient.EICAddress1
                    InfoCorrespondante = Client.Address1.Value
                Case GDeclaration.EInfoClient.EICAddress2
                    InfoCorrespondante = Client.Address2.Value
                Case GDeclaration.EInfoClient.EICAddress3
                    InfoCorrespondante = Client.Address3.Value
                Case GDeclaration.EInfoClient.EICAddress4
                    InfoCorrespondante = Client.Address4.Value
                Case GDeclaration.EInfoClient.EICPostCode
                    InfoCorrespondante = Client.PostCode.Value
                Case GDeclaration.EInfoClient.EICTown
                    InfoCorrespondante = Client.Town.Value
                Case GDeclaration.EInfoClient.EICCountry
                    InfoCorrespondante = Client.Country_ListCode.Value
                    If InfoCorrespondante = "*" Then InfoCorrespondante = String.Empty
                Case GDeclaration.EInfoClient.EICPhoto
                    ' The photo case returns the fixed text "Client" instead of a client field.
                    InfoCorrespondante = "Client"
                Case GDeclaration.EInfoClient.EICCardNumber
                    ' Saisie du numéro de badge en cours
                    If (Not Client.CurrentBadgeHisto Is Nothing) Then
                        InfoCorrespondante = Client.CurrentBadgeHisto.NumBadge.Value
                    End If
                Case GDeclaration.EInfoClient.EICValidCardNumber
                    ' Saisie du numéro de badge valide
                    Dim favouriteValidCardFromClient As New GBasic.GBString
                    ' Asks GGlobal.MClient for the client's valid favourite card; if none is found
                    ' the result stays empty.
                    If GGlobal.MClient.FindValidFavouriteCardFromClient(Client.CompanyCode, Client.Code, favouriteValidCardFromClient) Then
                        InfoCorrespondante = favouriteValidCardFromClient.Value
                    End If
                Case GDeclaration.EInfoClient.EICMail
                    InfoCorrespondante = Client.Mail.Value
            End Select
        End If

        ' Resets the result when the lookup failed or did not return exactly one row, matching the
        ' guard above.
        If Not bFind Or nbRecords <> 1 Then ' désactivation de la saisie si non trouvé
            InfoCorrespondante = ""
        End If
        ' The result set is closed on every path before the value is returned.
        If Not RS Is Nothing Then RS.Close()

        MapMoreInfoOnClient = InfoCorrespondante

    End Function

    ' ---------------------------------------------------------------------------------------------
    ' ----- Mapping Decl DTA Décl Flex (valable pour les listes)
    ' ---------------------------------------------------------------------------------------------

    Friend Function AddNewFlex2DTATranslation(ByVal DTATranslation As GDTATranslater, _
                                              ByVal GCommit As Boolean) As Boolean

        ' Inserts one row mapping the F-side key (FCompanyCode, FListCode, FCode) to the D-side
        ' pair DListType and DCode. Friend limits these translation methods to the same assembly.
        ' The reverse table DTA2FlexTranslation is separate and is not written here.
        Dim sQuery As String
        AddNewFlex2DTATranslation = True
        sQuery = "INSERT INTO Flex2DTATranslation(FCompanyCode, FListCode, FCode, DListType, DCode) "
        sQuery = sQuery & " VALUES (" & DTATranslation.FCompanyCode.VBtoSQL
        sQuery = sQuery & "," & DTATranslation.FListCode.VBtoSQL
        sQuery = sQuery & "," & DTATranslation.FCode.VBtoSQL
        sQuery = sQuery & "," & DTATranslation.DListType.VBtoSQL
        sQuery = sQuery & "," & DTATranslation.DCode.VBtoSQL
        sQuery = sQuery & ")"
        If GCommit Then
            AddNewFlex2DTATranslation = GGlobal.GGCI.BeginTransaction()
        End If
        If AddNewFlex2DTATranslation Then
            AddNewFlex2DTATranslation = GGlobal.GGCI.ExecuteQuery(sQuery)
        End If
        If GCommit Then
            GGlobal.GGCI.EndTransaction(AddNewFlex2DTATranslation)
        End If
        If Not AddNewFlex2DTATranslation Then
            GGlobal.GGCI.Error.Class = "GMSaleClient"
            GGlobal.GGCI.Error.Method = "AddNewFlex2DTATranslation"
            GGlobal.GGCI.Error.Info = DTATranslation.FCompanyCode.Value & " " & DTATranslation.FListCode.Value & " " & DTATranslation.FCode.Value
        End If
    End Function

    ''' <summary>
    ''' Changes only the D-side columns of the row matched by the three F-side columns, so the
    ''' F-side key itself cannot change here.
    ''' </summary>
    Friend Function UpdateFlex2DTATranslation(ByVal DTATranslation As GDTATranslater, _
                                              ByVal GCommit As Boolean) As Boolean

        Dim sQuery As String
        UpdateFlex2DTATranslation = True
        sQuery = "UPDATE Flex2DTATranslation SET DListType=" & DTATranslation.DListType.VBtoSQL
        sQuery = sQuery & ", DCode=" & DTATranslation.DCode.VBtoSQL
        sQuery = sQuery & " WHERE FCompanyCode" & DTATranslation.FCompanyCode.VBtoSQLEgal
        sQuery = sQuery & " AND FListCode" & DTATranslation.FListCode.VBtoSQLEgal
        sQuery = sQuery & " AND FCode" & DTATranslation.FCode.VBtoSQLEgal
        If GCommit Then
            UpdateFlex2DTATranslation = GGlobal.GGCI.BeginTransaction()
        End If
        If UpdateFlex2DTATranslation Then
            UpdateFlex2DTATranslation = GGlobal.GGCI.ExecuteQuery(sQuery)
        End If
        If GCommit Then
            GGlobal.GGCI.EndTransaction(UpdateFlex2DTATranslation)
        End If
        If Not UpdateFlex2DTATranslation Then
            GGlobal.GGCI.Error.Class = "GMSaleClient"
            GGlobal.GGCI.Error.Method = "UpdateFlex2DTATranslation"
            GGlobal.GGCI.Error.Info = DTATranslation.FCompanyCode.Value & " " & DTATranslation.FListCode.Value & " " & DTATranslation.FCode.Value
        End If
    End Function

    ''' <summary>
    ''' Deletes the single mapping identified by its three F-side columns.
    ''' </summary>
    Friend Function DeleteFlex2DTATranslation(ByVal DTATranslation As GDTATranslater, ByVal GCommit As Boolean) As Boolean

        Dim sQuery As String
        DeleteFlex2DTATranslation = True
        sQuery = "DELETE FROM Flex2DTATranslation "
        sQuery = sQuery & " WHERE FCompanyCode" & DTATranslation.FCompanyCode.VBtoSQLEgal
        sQuery = sQuery & " AND FListCode" & DTATranslation.FListCode.VBtoSQLEgal
        sQuery = sQuery & " AND FCode" & DTATranslation.FCode.VBtoSQLEgal
        If GCommit Then
            DeleteFlex2DTATranslation = GGlobal.GGCI.BeginTransaction()
        End If
        If DeleteFlex2DTATranslation Then
            DeleteFlex2DTATranslation = GGlobal.GGCI.ExecuteQuery(sQuery)
        End If
        If GCommit Then
            GGlobal.GGCI.EndTransaction(DeleteFlex2DTATranslation)
        End If
        If Not DeleteFlex2DTATranslation Then
            GGlobal.GGCI.Error.Class = "GMSaleClient"
            GGlobal.GGCI.Error.Method = "DeleteFlex2DTATranslation"
            GGlobal.GGCI.Error.Info = DTATranslation.FCompanyCode.Value & " " & DTATranslation.FListCode.Value & " " & DTATranslation.FCode.Value
        End If
    End Function

    ''' <summary>
    ''' Deletes every mapping of one company across all of its lists.
    ''' </summary>
    Friend Function DeleteAllFlex2DTATranslation(ByVal CompanyCode As GBasic.GBString, ByVal GCommit As Boolean) As Boolean

        Dim sQuery As String
        DeleteAllFlex2DTATranslation = True

        sQuery = "DELETE FROM Flex2DTATranslation"
        sQuery = sQuery & " WHERE FCompanyCode" & CompanyCode.VBtoSQLEgal

        If GCommit Then
            DeleteAllFlex2DTATranslation = GGlobal.GGCI.BeginTransaction()
        End If
        If DeleteAllFlex2DTATranslation Then
            DeleteAllFlex2DTATranslation = GGlobal.GGCI.ExecuteQuery(sQuery)
        End If
        If GCommit Then
            GGlobal.GGCI.EndTransaction(DeleteAllFlex2DTATranslation)
        End If
        If Not DeleteAllFlex2DTATranslation Then
            GGlobal.GGCI.Error.Class = "GMSaleClient"
            GGlobal.GGCI.Error.Method = "DeleteAllFlex2DTATranslation"
            GGlobal.GGCI.Error.Info = CompanyCode.Value
        End If
    End Function

    ''' <summary>
    ''' Reads the mapping for one F-side key through the given MyMdb connection instead of
    ''' GGlobal.GGCI, so the caller chooses the database. Returns True only when exactly one row
    ''' matches; zero or several rows return False and leave DTATranslation unchanged.
    ''' </summary>
    Friend Function FindFlex2DTATranslation(ByVal CompanyCode As GBasic.GBString, _
                                            ByVal ListCode As GBasic.GBString, _
                                            ByVal Code As GBasic.GBString, _
                                            ByRef DTATranslation As DallaBex.GDTATranslater, _
                                            ByVal MyMdb As GBasic.GMDB) As Boolean

        Dim sQuery As String
        Dim nbRecords As Integer
        Dim res As GBasic.GMDBResultSet = Nothing

        sQuery = "SELECT FCompanyCode, FListCode, FCode, DListType, DCode FROM Flex2DTATranslation"
        sQuery = sQuery & " WHERE FCompanyCode" & CompanyCode.VBtoSQLEgal
        sQuery = sQuery & " AND FListCode" & ListCode.VBtoSQLEgal
        sQuery = sQuery & " AND FCode" & Code.VBtoSQLEgal
        ' And evaluates both operands left to right, so nbRecords is tested after the query call
        ' has set it.
        If MyMdb.ExecuteQueryWithResult(sQuery, res, nbRecords) And nbRecords = 1 Then
            InitFlex2DTATranslation(res, DTATranslation)
            res.Close()
            Return True
        Else
            If Not res Is Nothing Then res.Close()
            Return False
        End If
    End Function

    ''' <summary>
    ''' Replaces the caller's collection with a new one holding every mapping of the company's list.
    ''' A successful query with no rows gives True and an empty collection. A failed query returns
    ''' False and leaves the caller's reference as it was.
    ''' </summary>
    Friend Function FindAllFlex2DTATranslation(ByVal CompanyCode As GBasic.GBString, ByVal ListCode As GBasic.GBString, _
                                               ByRef DTATranslations As GBasic.GGenericCollection(Of DallaBex.GDTATranslater)) As Boolean

        Dim sQuery As String
        Dim nbRecords As Integer
        Dim res As GBasic.GMDBResultSet = Nothing
        Dim DTATranslation As GDTATranslater

        sQuery = "SELECT FCompanyCode, FListCode, FCode, DListType, DCode FROM Flex2DTATranslation"
        sQuery = sQuery & " WHERE FCompanyCode" & CompanyCode.VBtoSQLEgal
        sQuery = sQuery & " AND FListCode" & ListCode.VBtoSQLEgal
        If GGlobal.GGCI.ExecuteQueryWithResult(sQuery, res, nbRecords) Then
            DTATranslations = New GBasic.GGenericCollection(Of DallaBex.GDTATranslater)
            Do While Not res.EOF
                ' A new object per row keeps collection entries independent of each other.
                DTATranslation = New GDTATranslater
                InitFlex2DTATranslation(res, DTATranslation)
                DTATranslations.Add(DTATranslation)
                res.MoveNext()
            Loop
            res.Close()
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Copies the five selected columns into the object; both Find methods select exactly these
    ''' names, so a column added here must be added to their SELECT lists.
    ''' </summary>
    Private Sub InitFlex2DTATranslation(ByVal res As GBasic.GMDBResultSet, ByRef DTATranslation As DallaBex.GDTATranslater)

        DTATranslation.FCompanyCode.SQLToVB(res.rdoColumns("FCompanyCode").Value)
        DTATranslation.FListCode.SQLToVB(res.rdoColumns("FListCode").Value)
        DTATranslation.FCode.SQLToVB(res.rdoColumns("FCode").Value)
        DTATranslation.DListType.SQLToVB(res.rdoColumns("DListType").Value)
        DTATranslation.DCode.SQLToVB(res.rdoColumns("DCode").Value)
    End Sub

    ' ---------------------------------------------------------------------------------------------

    Friend Function AddNewDTA2FlexTranslation(ByVal FlexTranslation As GFlexTranslater, _
                                              ByVal GCommit As Boolean) As Boolean

        ' Inserts one row of the reverse table, keyed by DListType and DCode and pointing to the
        ' F-side columns. Adding a mapping in one direction never creates the other; each table is
        ' maintained on its own.
        Dim sQuery As String
        AddNewDTA2FlexTranslation = True
        sQuery = "INSERT INTO DTA2FlexTranslation(DListType, DCode, FCompanyCode, FListCode, FCode) "
        sQuery = sQuery & " VALUES (" & FlexTranslation.DListType.VBtoSQL
        sQuery = sQuery & "," & FlexTranslation.DCode.VBtoSQL
        sQuery = sQuery & "," & FlexTranslation.FCompanyCode.VBtoSQL
        sQuery = sQuery & "," & FlexTranslation.FListCode.VBtoSQL
        sQuery = sQuery & "," & FlexTranslation.FCode.VBtoSQL
        sQuery = sQuery & ")"
        If GCommit Then
            AddNewDTA2FlexTranslation = GGlobal.GGCI.BeginTransaction()
        End If
        If AddNewDTA2FlexTranslation Then
            AddNewDTA2FlexTranslation = GGlobal.GGCI.ExecuteQuery(sQuery)
        End If
        If GCommit Then
            GGlobal.GGCI.EndTransaction(AddNewDTA2FlexTranslation)
        End If
        If Not AddNewDTA2FlexTranslation Then
            GGlobal.GGCI.Error.Class = "GMSaleClient"
            GGlobal.GGCI.Error.Method = "AddNewDTA2FlexTranslation"
            GGlobal.GGCI.Error.Info = FlexTranslation.DListType.Value & " " & FlexTranslation.DCode.Value
        End If
    End Function

    ''' <summary>
    ''' Changes only the F-side columns of the row matched by DListType and DCode, so the D-side key
    ''' stays fixed.
    ''' </summary>
    Friend Function UpdateDTA2FlexTranslation(ByVal FlexTranslation As GFlexTranslater, _
                                              ByVal GCommit As Boolean) As Boolean

        Dim sQuery As String
        UpdateDTA2FlexTranslation = True
        sQuery = "UPDATE DTA2FlexTranslation SET FCompanyCode=" & FlexTranslation.FCompanyCode.VBtoSQL
        sQuery = sQuery & ", FListCode=" & FlexTranslation.FListCode.VBtoSQL
        sQuery = sQuery & ", FCode=" & FlexTranslation.FCode.VBtoSQL
        sQuery = sQuery & " WHERE DListType" & FlexTranslation.DListType.VBtoSQLEgal
        sQuery = sQuery & " AND DCode" & FlexTranslation.DCode.VBtoSQLEgal
        If GCommit Then
            UpdateDTA2FlexTranslation = GGlobal.GGCI.BeginTransaction()
        End If
        If UpdateDTA2FlexTranslation Then
            UpdateDTA2FlexTranslation = GGlobal.GGCI.ExecuteQuery(sQuery)
        End If
        If GCommit Then
            GGlobal.GGCI.EndTransaction(UpdateDTA2FlexTranslation)
        End If
        If Not UpdateDTA2FlexTranslation Then
            GGlobal.GGCI.Error.Class = "GMSaleClient"
            GGlobal.GGCI.Error.Method = "UpdateDTA2FlexTranslation"
            GGlobal.GGCI.Error.Info = FlexTranslation.DListType.Value & " " & FlexTranslation.DCode.Value
        End If
    End Function

    ''' <summary>
    ''' Deletes the single reverse mapping identified by DListType and DCode.
    ''' </summary>
    Friend Function DeleteDTA2FlexTranslation(ByVal FlexTranslation As GFlexTranslater, ByVal GCommit As Boolean) As Boolean

        Dim sQuery As String
        DeleteDTA2FlexTranslation = True
        sQuery = "DELETE FROM DTA2FlexTranslation"
        sQuery = sQuery & " WHERE DListType" & FlexTranslation.DListType.VBtoSQLEgal
        sQuery = sQuery & " AND DCode" & FlexTranslation.DCode.VBtoSQLEgal
        If GCommit Then
            DeleteDTA2FlexTranslation = GGlobal.GGCI.BeginTransaction()
        End If
        If DeleteDTA2FlexTranslation Then
            DeleteDTA2FlexTranslation = GGlobal.GGCI.ExecuteQuery(sQuery)
        End If
        If GCommit Then
            GGlobal.GGCI.EndTransaction(DeleteDTA2FlexTranslation)
        End If
        If Not DeleteDTA2FlexTranslation Then
            GGlobal.GGCI.Error.Class = "GMSaleClient"
            GGlobal.GGCI.Error.Method = "DeleteDTA2FlexTranslation"
            GGlobal.GGCI.Error.Info = FlexTranslation.DListType.Value & " " & FlexTranslation.DCode.Value
        End If
    End Function

    ''' <summary>
    ''' Deletes every reverse mapping of one DListType. There is no company filter, because this
    ''' table's key holds no company column.
    ''' </summary>
    Friend Function DeleteAllDTA2FlexTranslation(ByVal ListType As GBasic.GBString, ByVal GCommit As Boolean) As Boolean

        Dim sQuery As String
        DeleteAllDTA2FlexTranslation = True

        sQuery = "DELETE FROM DTA2FlexTranslation"
        sQuery = sQuery & " WHERE DListType" & ListType.VBtoSQLEgal

        If GCommit Then
            DeleteAllDTA2FlexTranslation = GGlobal.GGCI.BeginTransaction()
        End If
        If DeleteAllDTA2FlexTranslation Then
            DeleteAllDTA2FlexTranslation = GGlobal.GGCI.ExecuteQuery(sQuery)
        End If
        If GCommit Then
            GGlobal.GGCI.EndTransaction(DeleteAllDTA2FlexTranslation)
        End If
        If Not DeleteAllDTA2FlexTranslation Then
            GGlobal.GGCI.Error.Class = "GMSaleClient"
            GGlobal.GGCI.Error.Method = "DeleteAllDTA2FlexTranslation"
            GGlobal.GGCI.Error.Info = ListType.Value
        End If
    End Function

    ''' <summary>
    ''' Reads the reverse mapping for one DListType and DCode through the supplied MyMdb connection.
    ''' Returns True only when exactly one row matches, filling FlexTranslation; otherwise it
    ''' returns False and closes any result set.
    ''' </summary>
    Friend Function FindDTA2FlexTranslation(ByVal ListType As GBasic.GBString, _
                                            ByVal Code As GBasic.GBString, _
                                            ByRef FlexTranslation As DallaBex.GFlexTranslater, _
                                            ByVal MyMdb As GBasic.GMDB) As Boolean

        Dim sQuery As String
        Dim nbRecords As Integer
        Dim res As GBasic.GMDBResultSet = Nothing

        sQuery = "SELECT DListType, DCode, FCompanyCode, FListCode, FCode FROM DTA2FlexTranslation"
        sQuery = sQuery & " WHERE DListType" & ListType.VBtoSQLEgal
        sQuery = sQuery & " AND DCode" & Code.VBtoSQLEgal
        ' As in FindFlex2DTATranslation, the record count is checked after the query has filled
        ' it.
        If MyMdb.ExecuteQueryWithResult(sQuery, res, nbRecords) And nbRecords = 1 Then
            InitDTA2FlexTranslation(res, FlexTranslation)
            res.Close()
            Return True
        Else
            If Not res Is Nothing Then res.Close()
            Return False
        End If
    End Function

    ''' <summary>
    ''' Builds a new collection with every reverse mapping of the list type and assigns it to the
    ''' caller's reference. An empty result still returns True. A failed query returns False without
    ''' touching the caller's collection.
    ''' </summary>
    Friend Function FindAllDTA2FlexTranslation(ByVal ListType As GBasic.GBString, ByRef FlexTranslations As GBasic.GGenericCollection(Of DallaBex.GFlexTranslater)) As Boolean

        Dim sQuery As String
        Dim nbRecords As Integer
        Dim res As GBasic.GMDBResultSet = Nothing
        Dim FlexTranslation As GFlexTranslater

        sQuery = "SELECT DListType, DCode, FCompanyCode, FListCode, FCode FROM DTA2FlexTranslation"
        sQuery = sQuery & " WHERE DListType" & ListType.VBtoSQLEgal
        If GGlobal.GGCI.ExecuteQueryWithResult(sQuery, res, nbRecords) Then
            FlexTranslations = New GBasic.GGenericCollection(Of GFlexTranslater)
            Do While Not res.EOF
                FlexTranslation = New GFlexTranslater
                InitDTA2FlexTranslation(res, FlexTranslation)
                FlexTranslations.Add(FlexTranslation)
                res.MoveNext()
            Loop
            res.Close()
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Copies the five columns selected by FindDTA2FlexTranslation and FindAllDTA2FlexTranslation
    ''' into the object.
    ''' </summary>
    Private Sub InitDTA2FlexTranslation(ByVal res As GBasic.GMDBResultSet, ByRef FlexTranslation As DallaBex.GFlexTranslater)
        FlexTranslation.DListType.SQLToVB(res.rdoColumns("DListType").Value)
        FlexTranslation.DCode.SQLToVB(res.rdoColumns("DCode").Value)
        FlexTranslation.FCompanyCode.SQLToVB(res.rdoColumns("FCompanyCode").Value)
        FlexTranslation.FListCode.SQLToVB(res.rdoColumns("FListCode").Value)
        FlexTranslation.FCode.SQLToVB(res.rdoColumns("FCode").Value)
    End Sub

#Region "enumerations and constants"

    ''' <summary>
    ''' Labels passed to Error.Init to identify which lookup failed. They take the implicit values 0
    ''' and 1 in declaration order, so reordering them changes the value that gets reported.
    ''' </summary>
    Private Enum ELabel
        EFindFirstMoreInfoAutorised
        EFindAllMorenfoNumBadge
    End Enum

#End Region

End Class
