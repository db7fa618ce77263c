' Reads, inserts, deletes and moves rows tied to sales orders (the SMI tables) and to payment
' orders (the PMI tables), picking the physical table from a work-table enum. Reading works like a
' cursor: a FindFirst method runs a query into the shared Result field and fills the first row,
' then the matching FindNext method advances that same result set until it reaches EOF and closes
' it. Every write builds its SQL text by concatenation and runs it through GGlobal.GGCI, opening a
' transaction only when GCommit is True. Combined operations pass False to the inner calls so that
' one outer transaction covers every step. Transfers copy rows into the target table with
' INSERT…SELECT and then delete them from the source table.
Imports VB = Microsoft.VisualBasic
Imports System.Runtime.InteropServices

<ProgId("GMSMIOrder_NET.GMSMIOrder")> _
Public Class GMSMIOrder
    ''' <summary>
    ''' Cursor shared by both FindFirst/FindNext pairs, so only one enumeration can run at a time. A
    ''' new FindFirst call replaces it, and a FindNext call is only meaningful after a FindFirst
    ''' that returned True.
    ''' </summary>
    Private Result As GBasic.GMDBResultSet

    'Retrouver les SMIOrder du SOOrder dont il est question
    Public Function FindFirstSMIOrderFromSOOrder(ByVal SOOrder As GSOOrder, ByRef SMIOrder As GSMIOrder) As Boolean
        Dim SQLQuery As String
        Dim RecordsAffected As Integer
        Dim FindFirstSMIOrderFromSOOrderRet As Boolean

        ' The work-table value is selected as a literal column because the stored field list has
        ' no WorkTable. For a value n, every row comes back with WorkTable = n, which
        ' InitWithResult then reads.
        SQLQuery = "SELECT " & GetFieldList() & "," & CInt(SOOrder.WorkTable) & " as WorkTable"
        SQLQuery = SQLQuery & " FROM " & GetTableName(SOOrder.WorkTable)
        ' VBtoSQLEgal must supply both the comparison operator and the literal, since no "=" is
        ' written here. The numeric InternalRef on the next line is compared with an explicit "="
        ' instead.
        SQLQuery = SQLQuery & " WHERE CompanyCode" & SOOrder.CompanyCode.VBtoSQLEgal()
        SQLQuery = SQLQuery & " AND SOOrder_InternalRef=" & SOOrder.InternalRef
        ' Sorting by NumOrder makes the following FindNextSMIOrderFromSOOrder calls return the
        ' rows in NumOrder sequence.
        SQLQuery = SQLQuery & " ORDER BY NumOrder"
        FindFirstSMIOrderFromSOOrderRet = GGlobal.GGCI.ExecuteQueryWithResult(SQLQuery, Result, RecordsAffected)

        ' When the query succeeds but matches nothing, the result set is closed here and False is
        ' returned, so the caller must not call FindNext.
        If FindFirstSMIOrderFromSOOrderRet Then
            If RecordsAffected <> 0 Then
                InitWithResult(Result, SMIOrder)
            Else
                Result.Close()
                FindFirstSMIOrderFromSOOrderRet = False
            End If
        End If

        FindFirstSMIOrderFromSOOrder = FindFirstSMIOrderFromSOOrderRet
    End Function

    Public Function FindNextSMIOrderFromSOOrder(ByRef SMIOrder As GSMIOrder) As Boolean
        FindNextSMIOrderFromSOOrder = FindNextSMIOrderInResult(Result, SMIOrder)
    End Function

    'Retrouver tous les SMIOrder de la classification
    Public Function FindFirstSMIOrder(ByVal CompanyCode As GBasic.GBString, ByVal WorkTable As GDeclaration.EOrderWorkTable, ByRef SMIOrder As GSMIOrder) As Boolean
        Dim SQLQuery As String
        Dim RecordsAffected As Integer
        Dim FindFirstSMIOrderRet As Boolean

        ' No ORDER BY is used, so unlike the sales-order search, the row order is left to the
        ' database.
        SQLQuery = "SELECT " & GetFieldList() & "," & CInt(WorkTable) & " as WorkTable"
        SQLQuery = SQLQuery & " FROM " & GetTableName(WorkTable)
        SQLQuery = SQLQuery & " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal()
        FindFirstSMIOrderRet = GGlobal.GGCI.ExecuteQueryWithResult(SQLQuery, Result, RecordsAffected)

        ' The row count is checked before the query outcome, so a zero count closes Result and
        ' forces False either way.
        If RecordsAffected = 0 Then
            Result.Close()
            FindFirstSMIOrderRet = False
        End If

        If FindFirstSMIOrderRet Then
            InitWithResult(Result, SMIOrder)
            ' Re-assigns the same value that InitWithResult already read from the literal
            ' WorkTable column.
            SMIOrder.WorkTable = WorkTable
        End If

        FindFirstSMIOrder = FindFirstSMIOrderRet
    End Function


    Public Function FindNextSMIOrder(ByRef SMIOrder As GSMIOrder) As Boolean
        FindNextSMIOrder = FindNextSMIOrderInResult(Result, SMIOrder)
    End Function

    ''' <summary>
    ''' The Result parameter hides the field of the same name; callers pass that field, so moving
    ''' through it here advances the shared cursor.
    ''' </summary>
    Private Function FindNextSMIOrderInResult(ByVal Result As GBasic.GMDBResultSet, ByRef SMIOrder As GSMIOrder) As Boolean
        Dim FindNextSMIOrderInResultRet As Boolean

        FindNextSMIOrderInResultRet = True

        'Lecture du record
        Result.MoveNext()

        ' Reaching the end closes the result set right away, so a caller that loops until False
        ' leaves nothing open.
        If Result.EOF Then
            Result.Close()
            FindNextSMIOrderInResultRet = False
        End If

        If FindNextSMIOrderInResultRet Then
            InitWithResult(Result, SMIOrder)
        End If

        FindNextSMIOrderInResult = FindNextSMIOrderInResultRet
    End Function

    ''' <summary>
    ''' Copies the current row into SMIOrder. The GBString members convert their column through
    ''' SQLToVB, and the numeric members take the raw Value. The row must include a WorkTable
    ''' column, which only the two Find queries add.
    ''' </summary>
    Private Sub InitWithResult(ByVal Result As GBasic.GMDBResultSet, ByRef SMIOrder As GSMIOrder)
        SMIOrder.Companycode.SQLToVB(Result.rdoColumns("CompanyCode"))
        SMIOrder.SOOrder_InternalRef = Result.rdoColumns("SOOrder_InternalRef").Value
        SMIOrder.InternalRef = Result.rdoColumns("InternalRef").Value
        SMIOrder.Order_Code.SQLToVB(Result.rdoColumns("Order_Code"))
        SMIOrder.MoreInfoCompanyCode.SQLToVB(Result.rdoColumns("MoreInfoCompanyCode"))
        SMIOrder.MoreInfoCode.SQLToVB(Result.rdoColumns("MoreInfoCode"))
        SMIOrder.Info.SQLToVB(Result.rdoColumns("Info"))
        SMIOrder.NumOrder = Result.rdoColumns("NumOrder").Value
        SMIOrder.WorkTable = Result.rdoColumns("WorkTable").Value
    End Sub

    ''' <summary>
    ''' One column list is shared by the SELECTs, the INSERT and both sides of the INSERT…SELECT
    ''' transfers. The VALUES order in AddNew must follow this order exactly.
    ''' </summary>
    Private Function GetFieldList() As String
        GetFieldList = "CompanyCode,SOOrder_InternalRef,InternalRef,Order_Code,MoreInfoCompanyCode,MoreInfoCode,Info,NumOrder"
    End Function


    ''' <summary>
    ''' Inserts one row into the table chosen by SMIOrder.WorkTable. String members go through
    ''' VBtoSQL, while the numeric ones (SOOrder_InternalRef, InternalRef, NumOrder) are appended
    ''' unquoted.
    ''' </summary>
    Public Function AddNew(ByVal SMIOrder As GSMIOrder, ByVal GCommit As Boolean) As Boolean
        Dim SQLQuery As String
        Dim AddNewRet As Boolean

        AddNewRet = True

        'Constitude de la commande SQL
        SQLQuery = "INSERT INTO " & GetTableName(SMIOrder.WorkTable)
        SQLQuery = SQLQuery & "(" & GetFieldList()
        SQLQuery = SQLQuery & ") VALUES (" & SMIOrder.Companycode.VBtoSQL()
        SQLQuery = SQLQuery & "," & SMIOrder.SOOrder_InternalRef
        SQLQuery = SQLQuery & "," & SMIOrder.InternalRef
        SQLQuery = SQLQuery & "," & SMIOrder.Order_Code.VBtoSQL()
        SQLQuery = SQLQuery & "," & SMIOrder.MoreInfoCompanyCode.VBtoSQL()
        SQLQuery = SQLQuery & "," & SMIOrder.MoreInfoCode.VBtoSQL()
        SQLQuery = SQLQuery & "," & SMIOrder.Info.VBtoSQL()
        SQLQuery = SQLQuery & "," & SMIOrder.NumOrder
        SQLQuery = SQLQuery & ")"

        ' Shared transaction pattern: only when GCommit is True is a transaction begun and later
        ' ended with the final flag. The query is skipped if BeginTransaction fails, and
        ' EndTransaction is still called with False in that case.
        If GCommit Then
            AddNewRet = GGlobal.GGCI.BeginTransaction()
        End If
        If AddNewRet Then AddNewRet = GGlobal.GGCI.ExecuteQuery(SQLQuery)
        If GCommit Then
            GGlobal.GGCI.EndTransaction(AddNewRet)
        End If
        AddNew = AddNewRet
    End Function

    ''' <summary>
    ''' Any value other than Cancel, Edit or Archive, including the current-order value, falls
    ''' through to SMICurrentOrder.
    ''' </summary>
    Public Function GetTableName(ByVal WorkTable As GDeclaration.EOrderWorkTable) As String
        Select Case WorkTable
            Case GDeclaration.EOrderWorkTable.EOWTCancel : Return "SMICancelOrder"
            Case GDeclaration.EOrderWorkTable.EOWTEdit : Return "SMIEditOrder"
            Case GDeclaration.EOrderWorkTable.EOWTArchive : Return "SMIArchiveOrder"
        End Select
        Return "SMICurrentOrder"
    End Function


    ''' <summary>
    ''' Removes every row of the sales order's work table that matches its company and internal
    ''' reference.
    ''' </summary>
    Public Function DeleteAllFromSOOrder(ByVal SOOrder As GSOOrder, ByVal GCommit As Boolean) As Boolean
        Dim SQLQuery As String
        Dim DeleteAllFromSOOrderRet As Boolean

        DeleteAllFromSOOrderRet = True

        'Constitude de la commande SQL
        SQLQuery = "DELETE FROM " & GetTableName(SOOrder.WorkTable)
        SQLQuery = SQLQuery & " WHERE CompanyCode" & SOOrder.CompanyCode.VBtoSQLEgal()
        SQLQuery = SQLQuery & " AND SOOrder_InternalRef=" & SOOrder.InternalRef

        If GCommit Then
            DeleteAllFromSOOrderRet = GGlobal.GGCI.BeginTransaction()
        End If
        If DeleteAllFromSOOrderRet Then DeleteAllFromSOOrderRet = GGlobal.GGCI.ExecuteQuery(SQLQuery)
        If GCommit Then
            GGlobal.GGCI.EndTransaction(DeleteAllFromSOOrderRet)
        End If

        'Retour de la fonction
        DeleteAllFromSOOrder = DeleteAllFromSOOrderRet
    End Function


    ''' <summary>
    ''' Rows are matched by company and Order_Code, not by SOOrder_InternalRef, and the table comes
    ''' from Order.WorkTable.
    ''' </summary>
    Public Function DeleteAllFromOrder(ByVal Order As GOrder, ByVal GCommit As Boolean) As Boolean
        Dim SQLQuery As String
        Dim DeleteAllFromOrderRet As Boolean


        DeleteAllFromOrderRet = True

        'Constitude de la commande SQL
        SQLQuery = "DELETE FROM " & GetTableName(Order.WorkTable)
        SQLQuery = SQLQuery & " WHERE CompanyCode" & Order.CompanyCode.VBtoSQLEgal()
        SQLQuery = SQLQuery & " AND Order_Code" & Order.Code.VBtoSQLEgal()

        If GCommit Then
            DeleteAllFromOrderRet = GGlobal.GGCI.BeginTransaction()
        End If
        If DeleteAllFromOrderRet Then DeleteAllFromOrderRet = GGlobal.GGCI.ExecuteQuery(SQLQuery)
        If GCommit Then
            GGlobal.GGCI.EndTransaction(DeleteAllFromOrderRet)
        End If

        'Retour de la fonction
        DeleteAllFromOrder = DeleteAllFromOrderRet
    End Function


    ''' <summary>
    ''' Each order is deleted from its own WorkTable table with GCommit False, so no transaction is
    ''' opened here. After the first failure, the loop keeps running but skips the remaining deletes
    ''' and returns False.
    ''' </summary>
    Public Function DeleteAllFromClient(ByVal Orders As Collection, ByVal OldWorkTable As GDeclaration.EOrderWorkTable, ByVal GCommit As Boolean) As Boolean
        Dim Order As GOrder
        Dim DeleteAllFromClientRet As Boolean

        DeleteAllFromClientRet = True

        For Each Order In Orders
            If DeleteAllFromClientRet Then DeleteAllFromClientRet = DeleteAllFromOrder(Order, False)
        Next Order

        DeleteAllFromClient = DeleteAllFromClientRet
    End Function


    ''' <summary>
    ''' Moves one order's rows from the table of Order.WorkTable to the table of NewWorkTable. The
    ''' move is a copy followed by a delete, both inside one transaction when GCommit is True.
    ''' </summary>
    Public Function TransferAllFromOrder(ByVal Order As GOrder, ByVal NewWorkTable As GDeclaration.EOrderWorkTable, ByVal GCommit As Boolean) As Boolean
        Dim SQLQuery As String
        Dim TransferAllFromOrderRet As Boolean

        TransferAllFromOrderRet = True

        If GCommit Then
            TransferAllFromOrderRet = GGlobal.GGCI.BeginTransaction()
        End If

        'Transfert des records
        SQLQuery = "INSERT INTO " & GetTableName(NewWorkTable) & " (" & GetFieldList() & ")"
        SQLQuery = SQLQuery & " SELECT " & GetFieldList()
        SQLQuery = SQLQuery & " FROM " & GetTableName(Order.WorkTable)
        SQLQuery = SQLQuery & " WHERE CompanyCode" & Order.CompanyCode.VBtoSQLEgal()
        SQLQuery = SQLQuery & " AND Order_Code" & Order.Code.VBtoSQLEgal()

        ' The copy runs only if BeginTransaction succeeded or no transaction was requested.
        If TransferAllFromOrderRet Then TransferAllFromOrderRet = GGlobal.GGCI.ExecuteQuery(SQLQuery)
        ' The delete reads Order.WorkTable, which is still the source table, and passes False so
        ' it joins the transaction opened above.
        If TransferAllFromOrderRet Then TransferAllFromOrderRet = DeleteAllFromOrder(Order, False)

        If GCommit Then
            GGlobal.GGCI.EndTransaction(TransferAllFromOrderRet)
        End If
        TransferAllFromOrder = TransferAllFromOrderRet
    End Function


    Public Function TransferAllFromSOOrder(ByVal SOOrder As GSOOrder, ByVal NewWorkTable As GDeclaration.EOrderWorkTable, ByVal GCommit As Boolean) As Boolean
        Dim SQLQuery As String
        Dim TransferAllFromSOOrderRet As Boolean

        TransferAllFromSOOrderRet = True

        If GCommit Then
            TransferAllFromSOOrderRet = GGlobal.GGCI.BeginTransaction()
        End If

        'Transfert des records
        SQLQuery = "INSERT INTO " & GetTableName(NewWorkTable) & " (" & GetFieldList() & ")"
        SQLQuery = SQLQuery & " SELECT " & GetFieldList()
        SQLQuery = SQLQuery & " FROM " & GetTableName(SOOrder.WorkTable)
        SQLQuery = SQLQuery & " WHERE CompanyCode" & SOOrder.CompanyCode.VBtoSQLEgal()
        SQLQuery = SQLQuery & " AND SOOrder_InternalRef=" & SOOrder.InternalRef
        If TransferAllFromSOOrderRet Then TransferAllFromSOOrderRet = GGlobal.GGCI.ExecuteQuery(SQLQuery)
        If TransferAllFromSOOrderRet Then TransferAllFromSOOrderRet = DeleteAllFromSOOrder(SOOrder, False)

        If GCommit Then
            GGlobal.GGCI.EndTransaction(TransferAllFromSOOrderRet)
        End If
        TransferAllFromSOOrder = TransferAllFromSOOrderRet
    End Function


    ''' <summary>
    ''' Runs a transfer for every order and then a delete pass over the same orders, all under one
    ''' optional transaction. The transfers never change Order.WorkTable, so the delete pass targets
    ''' the same source tables the transfers have already emptied.
    ''' </summary>
    Public Function TransferAllFromClient(ByVal Orders As Collection, ByVal OldWorkTable As GDeclaration.EOrderWorkTable, ByVal NewWorkTable As GDeclaration.EOrderWorkTable, ByVal GCommit As Boolean) As Boolean
        Dim Order As GOrder
        Dim TransferAllFromClientRet As Boolean

        TransferAllFromClientRet = True

        If GCommit Then
            TransferAllFromClientRet = GGlobal.GGCI.BeginTransaction()
        End If

        For Each Order In Orders
            ' After one order fails, the remaining orders are skipped and the delete pass below
            ' does not run.
            If TransferAllFromClientRet Then TransferAllFromClientRet = TransferAllFromOrder(Order, NewWorkTable, False)
        Next Order

        If TransferAllFromClientRet Then TransferAllFromClientRet = DeleteAllFromClient(Orders, OldWorkTable, False)

        If GCommit Then
            GGlobal.GGCI.EndTransaction(TransferAllFromClientRet)
        End If

        TransferAllFromClient = TransferAllFromClientRet
    End Function

    ''' <summary>
    ''' The payment-side column list puts Payment_Code where the sales side has SOOrder_InternalRef
    ''' and Order_Code. It has seven columns against eight.
    ''' </summary>
    Private Function GetPMIFieldList() As String
        GetPMIFieldList = "CompanyCode,Payment_Code,InternalRef,MoreInfoCompanyCode,MoreInfoCode,Info,NumOrder"
    End Function

    ''' <summary>
    ''' Maps the payment work-table enum to its table name; Cancel, Encash and Archive have their
    ''' own tables and every other value uses PMICurrent.
    ''' </summary>
    Public Function GetPMITableName(ByVal WorkTable As GDeclaration.EPaymentOrderWorkTable) As String
        Select Case WorkTable
            Case GDeclaration.EPaymentOrderWorkTable.EPOWTCancel : Return "PMICancel"
            Case GDeclaration.EPaymentOrderWorkTable.EPOWTEncash : Return "PMIEncash"
            Case GDeclaration.EPaymentOrderWorkTable.EPOWTArchive : Return "PMIArchive"
        End Select
        Return "PMICurrent"
    End Function

    ''' <summary>
    ''' Follows the same pattern as AddNew but for payment rows; the VALUES order must match
    ''' GetPMIFieldList.
    ''' </summary>
    Public Function AddNewPMI(ByVal PMIOrder As GPMIOrder, ByVal GCommit As Boolean) As Boolean
        Dim SQLQuery As String
        Dim AddNewPMIRet As Boolean

        AddNewPMIRet = True

        'Constitude de la commande SQL
        SQLQuery = "INSERT INTO " & GetPMITableName(PMIOrder.WorkTable)
        SQLQuery = SQLQuery & "(" & GetPMIFieldList()
        SQLQuery = SQLQuery & ") VALUES (" & PMIOrder.Companycode.VBtoSQL()
        SQLQuery = SQLQuery & "," & PMIOrder.Payment_Code.VBtoSQL()
        SQLQuery = SQLQuery & "," & PMIOrder.InternalRef
        SQLQuery = SQLQuery & "," & PMIOrder.MoreInfoCompanyCode.VBtoSQL()
        SQLQuery = SQLQuery & "," & PMIOrder.MoreInfoCode.VBtoSQL()
        SQLQuery = SQLQuery & "," & PMIOrder.Info.VBtoSQL()
        SQLQuery = SQLQuery & "," & PMIOrder.NumOrder
        SQLQuery = SQLQuery & ")"

        If GCommit Then
            AddNewPMIRet = GGlobal.GGCI.BeginTransaction()
        End If
        If AddNewPMIRet Then AddNewPMIRet = GGlobal.GGCI.ExecuteQuery(SQLQuery)
        If GCommit Then
            GGlobal.GGCI.EndTransaction(AddNewPMIRet)
        End If
        AddNewPMI = AddNewPMIRet
    End Function

    ''' <summary>
    ''' Deletes every PMI row for the payment's company and code from the table of
    ''' Payment.WorkTable, with the optional transaction.
    ''' </summary>
    Public Function DeleteAllPMIFromPayment(ByVal Payment As GPaymentOrder, ByVal GCommit As Boolean) As Boolean
        Dim SQLQuery As String
        Dim DeleteAllPMIFromPaymentRet As Boolean


        DeleteAllPMIFromPaymentRet = True

        'Constitude de la commande SQL
        SQLQuery = "DELETE FROM " & GetPMITableName(Payment.WorkTable)
        SQLQuery = SQLQuery & " WHERE CompanyCode" & Payment.CompanyCode.VBtoSQLEgal()
        SQLQuery = SQLQuery & " AND Payment_Code" & Payment.Code.VBtoSQLEgal()

        If GCommit Then
            DeleteAllPMIFromPaymentRet = GGlobal.GGCI.BeginTransaction()
        End If
        If DeleteAllPMIFromPaymentRet Then DeleteAllPMIFromPaymentRet = GGlobal.GGCI.ExecuteQuery(SQLQuery)
        If GCommit Then
            GGlobal.GGCI.EndTransaction(DeleteAllPMIFromPaymentRet)
        End If

        'Retour de la fonction
        DeleteAllPMIFromPayment = DeleteAllPMIFromPaymentRet
    End Function

    ''' <summary>
    ''' Copies the payment's rows into the table of NewWorkTable, then deletes them from the table
    ''' of Payment.WorkTable with GCommit False, so both steps share the optional transaction.
    ''' </summary>
    Public Function TransferAllPMIFromPayment(ByVal Payment As GPaymentOrder, ByVal NewWorkTable As GDeclaration.EPaymentOrderWorkTable, ByVal GCommit As Boolean) As Boolean
        Dim SQLQuery As String
        Dim TransferAllPMIFromPaymentRet As Boolean

        TransferAllPMIFromPaymentRet = True

        If GCommit Then
            TransferAllPMIFromPaymentRet = GGlobal.GGCI.BeginTransaction()
        End If

        'Transfert des records
        SQLQuery = "INSERT INTO " & GetPMITableName(NewWorkTable) & " (" & GetPMIFieldList() & ")"
        SQLQuery = SQLQuery & " SELECT " & GetPMIFieldList()
        SQLQuery = SQLQuery & " FROM " & GetPMITableName(Payment.WorkTable)
        SQLQuery = SQLQuery & " WHERE CompanyCode" & Payment.CompanyCode.VBtoSQLEgal()
        SQLQuery = SQLQuery & " AND Payment_Code" & Payment.Code.VBtoSQLEgal()

        If TransferAllPMIFromPaymentRet Then TransferAllPMIFromPaymentRet = GGlobal.GGCI.ExecuteQuery(SQLQuery)
        If TransferAllPMIFromPaymentRet Then TransferAllPMIFromPaymentRet = DeleteAllPMIFromPayment(Payment, False)

        If GCommit Then
            GGlobal.GGCI.EndTransaction(TransferAllPMIFromPaymentRet)
        End If
        TransferAllPMIFromPayment = TransferAllPMIFromPaymentRet
    End Function

End Class
