' Reads and writes GSOOrder rows stored in one of four tables chosen by an EOrderWorkTable value,
' building each SQL statement as text and sending it through GGCI. Lookups fill a caller-supplied
' GSOOrder through InitWithResult. The FindFirst methods leave their open result set in the shared
' field result, and the matching FindNext method steps through it, so a FindFirst call must come
' first. Every SELECT adds the work table as a constant column, which lets a loaded object carry
' the table that Update, AddNew and Delete later target. Write methods take GCommit: true wraps
' the work in its own GGCI transaction, while composite operations pass false to inner calls so
' that all their steps share one transaction.
Imports GBasic
Imports GDeclaration
Imports GData
Imports System.Collections.Generic

Public Class GMSOOrder
    ''' <summary>
    ''' Cursor shared between each FindFirst method and its FindNext partner. A new FindFirst call
    ''' replaces it, so two iterations on one GMSOOrder instance cannot be interleaved. Methods that
    ''' declare their own local result leave it untouched.
    ''' </summary>
    Dim result As GMDBResultSet

    ''' <summary>
    ''' Opens a cursor on the rows of one company with a given ExternalRef and loads the first into
    ''' SOOrder. Further matches can be read with FindNextSOOrder or FindNextSOOrderFromOrder, since
    ''' the cursor stays in the field result.
    ''' </summary>
    Public Function FindFromExternalRef(ByVal CompanyCode As GBString, ByVal ExternalRef As GBString, ByVal WorkTable As EOrderWorkTable, ByRef SOOrder As GSOOrder) As Boolean
        Dim err As Integer
        Dim sql As String
        Dim Send As Boolean
        sql = "SELECT " & GetFieldList()
        ' The work table is selected as a constant column, because the tables themselves have no
        ' such column. InitWithResult reads it back into SOOrder.WorkTable.
        sql = sql & "," & CStr(WorkTable) & " as WorkTable"
        sql = sql & " FROM " & GetTableName(WorkTable)
        ' No operator is written after the column name, so VBtoSQLEgal must supply the comparison
        ' as well as the literal.
        sql = sql & " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal
        sql = sql & " AND ExternalRef" & ExternalRef.VBtoSQLEgal

        Send = GGCI.ExecuteQueryWithResult(sql, result, err)
        If Send Then
            ' A zero err is treated as no matching row. The cursor is then closed and the call
            ' reports False even though the query itself ran.
            If err <> 0 Then
                InitWithResult(result, SOOrder)
            Else
                result.Close()
                Send = False
            End If
        End If

        FindFromExternalRef = Send

    End Function

    ''' <summary>
    ''' Collects every GSOOrder of the order, ordered by InsertNum, by driving
    ''' FindFirstSOOrderFromOrder and then FindNextSOOrderFromOrder until it returns False. Returns
    ''' Nothing, not an empty list, when the order has no rows.
    ''' </summary>
    Friend Function GetAllSOOrderFromOrder(order As GOrder) As List(Of GSOOrder)
        Dim soorder As GSOOrder

        soorder = New GSOOrder
        If (FindFirstSOOrderFromOrder(order, soorder)) Then
            Dim listsoorder As List(Of GSOOrder)

            listsoorder = New List(Of GSOOrder)
            listsoorder.Add(soorder)
            ' A fresh object is needed for each row because InitWithResult overwrites the fields
            ' of the object it is given. Reusing one instance would leave every list entry
            ' pointing at the last row. It also keeps the nullable fields of one row from carrying
            ' over to the next.
            soorder = New GSOOrder
            Do While (FindNextSOOrderFromOrder(soorder))
                listsoorder.Add(soorder)
                soorder = New GSOOrder
            Loop
            Return listsoorder
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Starts the cursor over all rows linked to the order, sorted by InsertNum, and loads the
    ''' first row. The table searched is the one named by Order.WorkTable.
    ''' </summary>
    Public Function FindFirstSOOrderFromOrder(ByVal Order As GOrder, ByRef SOOrder As GSOOrder) As Boolean
        Dim err As Integer
        Dim sql As String
        Dim Send As Boolean
        sql = "SELECT " & GetFieldList()
        sql = sql & "," & CStr(Order.WorkTable) & " as WorkTable"
        sql = sql & " FROM " & GetTableName(Order.WorkTable)
        sql = sql & " WHERE Order_CompanyCode" & Order.CompanyCode.VBtoSQLEgal
        sql = sql & " AND Order_Code" & Order.Code.VBtoSQLEgal
        sql = sql & " ORDER BY InsertNum"

        Send = GGCI.ExecuteQueryWithResult(sql, result, err)
        If Send Then
            If err <> 0 Then
                InitWithResult(result, SOOrder)
            Else
                result.Close()
                Send = False
            End If
        End If

        FindFirstSOOrderFromOrder = Send

    End Function

    ''' <summary>
    ''' Continues the cursor opened by FindFirstSOOrderFromOrder. It must only follow a call that
    ''' returned True, because the cursor is closed once it runs out of rows.
    ''' </summary>
    Public Function FindNextSOOrderFromOrder(ByRef SOOrder As GSOOrder) As Boolean
        FindNextSOOrderFromOrder = FindNextSOOrderInResult(result, SOOrder)
    End Function

    ''' <summary>
    ''' Advances the cursor before reading, since the FindFirst call has already consumed the
    ''' current row. At EOF it closes the cursor and returns False, leaving SOOrder unchanged.
    ''' </summary>
    Private Function FindNextSOOrderInResult(ByVal result As GMDBResultSet, ByRef SOOrder As GSOOrder) As Boolean

        Dim Send As Boolean

        Send = True
        result.MoveNext()
        If result.EOF Then
            result.Close()
            Send = False
        End If

        If Send Then
            InitWithResult(result, SOOrder)
        End If

        FindNextSOOrderInResult = Send

    End Function
    ''' <summary>
    ''' Starts a cursor over every row of one company in the given work table and loads the first.
    ''' Unlike the other FindFirst methods, it tests that result is not Nothing before closing on a
    ''' zero err.
    ''' </summary>
    Public Function FindFirstSOOrder(ByVal CompanyCode As GBString, ByVal WorkTable As EOrderWorkTable, ByRef SOOrder As GSOOrder) As Boolean
        Dim err As Integer
        Dim sql As String
        Dim Send As Boolean
        sql = "SELECT " & GetFieldList()
        sql = sql & "," & CStr(WorkTable) & " as WorkTable"
        sql = sql & " FROM " & GetTableName(WorkTable)
        sql = sql & " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal

        Send = GGCI.ExecuteQueryWithResult(sql, result, err)
        If (err = 0) And (Not result Is Nothing) Then
            result.Close()
            Send = False
        End If

        If Send Then
            InitWithResult(result, SOOrder)
            ' Repeats the value InitWithResult has already read from the constant WorkTable
            ' column.
            SOOrder.WorkTable = WorkTable

        End If

        FindFirstSOOrder = Send

    End Function

    ''' <summary>
    ''' Continues the cursor opened by FindFirstSOOrder or FindFromExternalRef. The same rules apply
    ''' as for FindNextSOOrderFromOrder.
    ''' </summary>
    Public Function FindNextSOOrder(ByRef SOOrder As GSOOrder) As Boolean
        FindNextSOOrder = FindNextSOOrderInResult(result, SOOrder)
    End Function

    ''' <summary>
    ''' Copies every field of Model, WorkTable included, into NewObject. For the wrapped members it
    ''' assigns .Value into NewObject's existing members rather than replacing them, so NewObject
    ''' must already hold initialised members, for example a New GSOOrder. The two objects then
    ''' share no wrapper instances.
    ''' </summary>
    Public Sub Clone(ByVal Model As GSOOrder, ByRef NewObject As GSOOrder)
        NewObject.CompanyCode.Value = Model.CompanyCode.Value
        NewObject.InternalRef = Model.InternalRef
        NewObject.OrderCompanyCode.Value = Model.OrderCompanyCode.Value
        NewObject.Order_Code.Value = Model.Order_Code.Value
        NewObject.SCashState_InternalRef.Value = Model.SCashState_InternalRef.Value
        NewObject.CashDeskCode.Value = Model.CashDeskCode.Value
        NewObject.CashDeskModelCode.Value = Model.CashDeskModelCode.Value
        NewObject.UserCode.Value = Model.UserCode.Value
        NewObject.InsertDate.Value = Model.InsertDate.Value
        NewObject.TicketCompanyCode.Value = Model.TicketCompanyCode.Value
        NewObject.TicketCode.Value = Model.TicketCode.Value
        NewObject.TicketMinUnit = Model.TicketMinUnit
        NewObject.TicketUsage = Model.TicketUsage
        NewObject.TicketLabel.Value = Model.TicketLabel.Value
        NewObject.Quantity = Model.Quantity
        NewObject.MainCurrencyCode.Value = Model.MainCurrencyCode.Value
        NewObject.TicketPrice.Value = Model.TicketPrice.Value
        NewObject.Amount.Value = Model.Amount.Value
        NewObject.TaxRate.Value = Model.TaxRate.Value
        NewObject.PriceGroupCode.Value = Model.PriceGroupCode.Value
        NewObject.ClientCompanyCode.Value = Model.ClientCompanyCode.Value
        NewObject.Client_Code.Value = Model.Client_Code.Value
        NewObject.StartValidityDate.Value = Model.StartValidityDate.Value
        NewObject.EndValidityDate.Value = Model.EndValidityDate.Value
        NewObject.NumFirstTicket = Model.NumFirstTicket
        NewObject.NumControlTicket = Model.NumControlTicket
        NewObject.LinkQuantity = Model.LinkQuantity
        NewObject.NumberOfUnit = Model.NumberOfUnit
        NewObject.RealNumberOfPrinted = Model.RealNumberOfPrinted
        NewObject.MainInternalRef = Model.MainInternalRef
        NewObject.ExternalRef.Value = Model.ExternalRef.Value
        NewObject.MainExternalRef.Value = Model.MainExternalRef.Value
        NewObject.InsertNum = Model.InsertNum
        NewObject.Deposit.Value = Model.Deposit.Value
        NewObject.WorkTable = Model.WorkTable

    End Sub
    ''' <summary>
    ''' Fills SOOrder from the cursor's current row, looking columns up by name, so the SELECT
    ''' column order does not matter here. Wrapped members convert through SQLToVB, while plain
    ''' members are assigned the raw column value.
    ''' </summary>
    Private Sub InitWithResult(ByVal result As GMDBResultSet, ByRef SOOrder As GSOOrder)
        SOOrder.CompanyCode.SQLToVB(result.rdoColumns("CompanyCode"))
        SOOrder.InternalRef = result.rdoColumns("InternalRef").Value
        SOOrder.OrderCompanyCode.SQLToVB(result.rdoColumns("Order_CompanyCode"))
        SOOrder.Order_Code.SQLToVB(result.rdoColumns("Order_Code"))
        SOOrder.SCashState_InternalRef.SQLToVB(result.rdoColumns("SCashState_InternalRef"))
        SOOrder.CashDeskCode.SQLToVB(result.rdoColumns("CashDeskCode"))
        SOOrder.CashDeskModelCode.SQLToVB(result.rdoColumns("CashDeskModelCode"))
        SOOrder.UserCode.SQLToVB(result.rdoColumns("UserCode"))
        SOOrder.InsertDate.Value = result.rdoColumns("InsertDate").Value
        SOOrder.TicketCompanyCode.SQLToVB(result.rdoColumns("TicketCompanyCode"))
        SOOrder.TicketCode.SQLToVB(result.rdoColumns("TicketCode"))
        SOOrder.TicketMinUnit = result.rdoColumns("TicketMinUnit").Value
        SOOrder.TicketUsage = result.rdoColumns("TicketUsage").Value
        SOOrder.TicketLabel.SQLToVB(result.rdoColumns("TicketLabel"))
        SOOrder.Quantity = result.rdoColumns("Quantity").Value
        SOOrder.MainCurrencyCode.SQLToVB(result.rdoColumns("MainCurrencyCode"))
        SOOrder.TicketPrice.Value = result.rdoColumns("TicketPrice").Value
        SOOrder.Amount.Value = result.rdoColumns("Amount").Value
        SOOrder.TaxRate.Value = result.rdoColumns("TaxRate").Value
        SOOrder.PriceGroupCode.SQLToVB(result.rdoColumns("PriceGroupCode"))
        SOOrder.ClientCompanyCode.SQLToVB(result.rdoColumns("ClientCompanyCode"))
        SOOrder.Client_Code.SQLToVB(result.rdoColumns("Client_Code"))
        SOOrder.StartValidityDate.Value = result.rdoColumns("StartValidityDate").Value
        SOOrder.EndValidityDate.Value = result.rdoColumns("EndValidityDate").Value
        SOOrder.ExternalRef.SQLToVB(result.rdoColumns("ExternalRef"))
        SOOrder.MainExternalRef.SQLToVB(result.rdoColumns("MainExternalRef"))
        ' These six columns may be NULL. When one is NULL the member keeps whatever value SOOrder
        ' already had, which is why callers pass a new object for each row.
        If Not IsDBNull(result.rdoColumns("NumFirstTicket").Value) Then SOOrder.NumFirstTicket = result.rdoColumns("NumFirstTicket").Value
        If Not IsDBNull(result.rdoColumns("NumControlTicket").Value) Then SOOrder.NumControlTicket = result.rdoColumns("NumControlTicket").Value
        If Not IsDBNull(result.rdoColumns("LinkQuantity").Value) Then SOOrder.LinkQuantity = result.rdoColumns("LinkQuantity").Value
        If Not IsDBNull(result.rdoColumns("NumberOfUnit").Value) Then SOOrder.NumberOfUnit = result.rdoColumns("NumberOfUnit").Value
        If Not IsDBNull(result.rdoColumns("RealNumberOfPrinted").Value) Then SOOrder.RealNumberOfPrinted = result.rdoColumns("RealNumberOfPrinted").Value
        If Not IsDBNull(result.rdoColumns("MainInternalRef").Value) Then SOOrder.MainInternalRef = result.rdoColumns("MainInternalRef").Value
        SOOrder.InsertNum = result.rdoColumns("InsertNum").Value
        SOOrder.Deposit.Value = result.rdoColumns("Deposit").Value
        ' Read from the constant column added to each SELECT, not from stored data.
        SOOrder.WorkTable = result.rdoColumns("WorkTable").Value

    End Sub
    ''' <summary>
    ''' Supplies the 34 stored columns shared by SELECT, INSERT and INSERT...SELECT.
    ''' AddNewIntoWorkTable writes its VALUES in exactly this order, so a column added here must be
    ''' added there at the same position. WorkTable is deliberately absent, so the list can copy
    ''' rows between tables.
    ''' </summary>
    Private Function GetFieldList() As String
        Dim sql As String
        sql = "Companycode,InternalRef,Order_CompanyCode,Order_Code,SCashState_InternalRef,CashDeskCode,"
        sql = sql & "CashDeskModelCode,UserCode,InsertDate,TicketCompanyCode,TicketCode,"
        sql = sql & "TicketMinUnit,TicketUsage,TicketLabel,Quantity,MainCurrencyCode,TicketPrice,"
        sql = sql & "Amount,TaxRate,PriceGroupCode,ClientCompanyCode,Client_Code,StartValidityDate,"
        sql = sql & "EndValidityDate,NumFirstTicket,NumControlTicket,LinkQuantity,NumberOfUnit,"
        sql = sql & "RealNumberOfPrinted,MainInternalRef,ExternalRef,MainExternalRef,InsertNum,Deposit"
        GetFieldList = sql
    End Function

    ''' <summary>
    ''' Loads the single row matching the order and the given InternalRef. It uses a local result,
    ''' so an iteration in progress in the shared cursor is not disturbed. The cursor is always
    ''' closed before returning.
    ''' </summary>
    Public Function FindSOOrderFromOrder(ByVal Order As GOrder, ByVal InternalRef As GBDouble, ByRef SOOrder As GSOOrder) As Boolean
        Dim err As Integer
        Dim sql As String
        Dim Found As Boolean
        Dim result As GMDBResultSet = Nothing

        FindSOOrderFromOrder = True
        sql = "SELECT " & GetFieldList()
        sql = sql & "," & CStr(Order.WorkTable) & " as WorkTable"
        sql = sql & " FROM " & GetTableName(Order.WorkTable)
        sql = sql & " WHERE Order_CompanyCode" & Order.CompanyCode.VBtoSQLEgal
        sql = sql & " AND InternalRef=" & InternalRef.VBtoSQL
        sql = sql & " AND Order_Code" & Order.Code.VBtoSQLEgal

        Found = GGCI.ExecuteQueryWithResult(sql, result, err)
        ' The call succeeds only when err is exactly 1. Both zero rows and any other err value
        ' report False, leaving SOOrder unchanged.
        Found = Found And err = 1
        If Found Then InitWithResult(result, SOOrder)

        If Not result Is Nothing Then result.Close()

        FindSOOrderFromOrder = Found

    End Function
    ''' <summary>
    ''' Inserts into the table named by SOOrder.WorkTable. To insert into another table,
    ''' AddNewIntoWorkTable is used with an explicit table, as Transfer does.
    ''' </summary>
    Public Function AddNew(ByVal SOOrder As GSOOrder, ByVal GCommit As Boolean) As Boolean
        AddNew = AddNewIntoWorkTable(SOOrder.WorkTable, SOOrder, GCommit)
    End Function

    ''' <summary>
    ''' Builds one INSERT whose VALUES follow GetFieldList position by position. Wrapped members
    ''' render their own SQL literals, and the dates and Deposit are formatted according to
    ''' GGCI.BaseType. Plain numeric members are concatenated as they stand.
    ''' </summary>
    Private Function AddNewIntoWorkTable(ByVal WorkTable As EOrderWorkTable, ByVal SOOrder As GSOOrder, ByVal GCommit As Boolean) As Boolean
        Dim Send As Boolean
        Dim sql As String
        Send = True

        sql = "INSERT INTO " & GetTableName(WorkTable)
        sql = sql & " (" & GetFieldList()
        sql = sql & ") VALUES (" & SOOrder.CompanyCode.VBtoSQL
        sql = sql & "," & SOOrder.InternalRef
        sql = sql & "," & SOOrder.OrderCompanyCode.VBtoSQL
        sql = sql & "," & SOOrder.Order_Code.VBtoSQL
        sql = sql & "," & SOOrder.SCashState_InternalRef.VBtoSQL
        sql = sql & "," & SOOrder.CashDeskCode.VBtoSQL
        sql = sql & "," & SOOrder.CashDeskModelCode.VBtoSQL
        sql = sql & "," & SOOrder.UserCode.VBtoSQL
        sql = sql & "," & SOOrder.InsertDate.DateTimeVBtoSQL(GGCI.BaseType)
        sql = sql & "," & SOOrder.TicketCompanyCode.VBtoSQL
        sql = sql & "," & SOOrder.TicketCode.VBtoSQL
        sql = sql & "," & SOOrder.TicketMinUnit
        sql = sql & "," & SOOrder.TicketUsage
        sql = sql & "," & SOOrder.TicketLabel.VBtoSQL
        sql = sql & "," & SOOrder.Quantity
        sql = sql & "," & SOOrder.MainCurrencyCode.VBtoSQL
        sql = sql & "," & SOOrder.TicketPrice.VBtoSQL
        sql = sql & "," & SOOrder.Amount.VBtoSQL
        sql = sql & "," & SOOrder.TaxRate.VBtoSQL
        sql = sql & "," & SOOrder.PriceGroupCode.VBtoSQL
        sql = sql & "," & SOOrder.ClientCompanyCode.VBtoSQL
        sql = sql & "," & SOOrder.Client_Code.VBtoSQL
        sql = sql & "," & SOOrder.StartValidityDate.DateTimeVBtoSQL(GGCI.BaseType)
        sql = sql & "," & SOOrder.EndValidityDate.DateTimeVBtoSQL(GGCI.BaseType)
        sql = sql & "," & SOOrder.NumFirstTicket
        sql = sql & "," & SOOrder.NumControlTicket
        sql = sql & "," & SOOrder.LinkQuantity
        sql = sql & "," & SOOrder.NumberOfUnit
        sql = sql & "," & SOOrder.RealNumberOfPrinted
        sql = sql & "," & SOOrder.MainInternalRef
        sql = sql & "," & SOOrder.ExternalRef.VBtoSQL
        sql = sql & "," & SOOrder.MainExternalRef.VBtoSQL
        sql = sql & "," & SOOrder.InsertNum
        sql = sql & "," & SOOrder.Deposit.VBtoSQL(GGCI.BaseType)
        sql = sql & ")"
        ' When GCommit is true, a failed BeginTransaction skips the statement, and EndTransaction
        ' receives the final success flag. When it is false, the statement runs inside whatever
        ' transaction the caller has open.
        If GCommit Then Send = GGCI.BeginTransaction()
        If Send Then Send = GGCI.ExecuteQuery(sql)
        If GCommit Then GGCI.EndTransaction(Send)
        AddNewIntoWorkTable = Send
    End Function
    ''' <summary>
    ''' Maps each work table to its physical table name. Any other value gives an empty string,
    ''' which would leave the statement without a table name.
    ''' </summary>
    Public Function GetTableName(ByVal WorkTable As EOrderWorkTable) As String
        Select Case (WorkTable)
            Case EOrderWorkTable.EOWTCurrent
                Return "SOCurrentOrder"
            Case EOrderWorkTable.EOWTCancel
                Return "SOCancelOrder"
            Case EOrderWorkTable.EOWTEdit
                Return "SOEditOrder"
            Case EOrderWorkTable.EOWTArchive
                Return "SOArchiveOrder"
        End Select
        Return ""
    End Function

    ''' <summary>
    ''' Rewrites every non-key column of the row identified by CompanyCode and InternalRef, in the
    ''' table named by SOOrder.WorkTable. Order_CompanyCode and Order_Code are not in the SET list,
    ''' so Update cannot move a row to another order.
    ''' </summary>
    Public Function Update(ByVal SOOrder As GSOOrder, ByVal GCommit As Boolean) As Boolean
        Dim Send As Boolean
        Dim sql As String
        Send = True

        sql = "UPDATE " & GetTableName(SOOrder.WorkTable)
        sql = sql & " SET SCashState_InternalRef=" & SOOrder.SCashState_InternalRef.VBtoSQL
        sql = sql & ",CashDeskCode=" & SOOrder.CashDeskCode.VBtoSQL
        sql = sql & ",CashDeskModelCode=" & SOOrder.CashDeskModelCode.VBtoSQL
        sql = sql & ",UserCode=" & SOOrder.UserCode.VBtoSQL
        sql = sql & ",InsertDate=" & SOOrder.InsertDate.DateTimeVBtoSQL(GGCI.BaseType)
        sql = sql & ",TicketCompanyCode=" & SOOrder.TicketCompanyCode.VBtoSQL
        sql = sql & ",TicketCode=" & SOOrder.TicketCode.VBtoSQL
        sql = sql & ",TicketMinUnit=" & SOOrder.TicketMinUnit
        sql = sql & ",TicketUsage=" & SOOrder.TicketUsage
        sql = sql & ",TicketLabel=" & SOOrder.TicketLabel.VBtoSQL
        sql = sql & ",Quantity=" & SOOrder.Quantity
        sql = sql & ",MainCurrencyCode=" & SOOrder.MainCurrencyCode.VBtoSQL
        sql = sql & ",TicketPrice=" & SOOrder.TicketPrice.VBtoSQL
        sql = sql & ",Amount=" & SOOrder.Amount.VBtoSQL
        sql = sql & ",TaxRate=" & SOOrder.TaxRate.VBtoSQL
        sql = sql & ",PriceGroupCode=" & SOOrder.PriceGroupCode.VBtoSQL
        sql = sql & ",ClientCompanyCode=" & SOOrder.ClientCompanyCode.VBtoSQL
        sql = sql & ",Client_Code=" & SOOrder.Client_Code.VBtoSQL
        sql = sql & ",StartValidityDate=" & SOOrder.StartValidityDate.DateTimeVBtoSQL(GGCI.BaseType)
        sql = sql & ",EndValidityDate=" & SOOrder.EndValidityDate.DateTimeVBtoSQL(GGCI.BaseType)
        sql = sql & ",NumFirstTicket=" & SOOrder.NumFirstTicket
        sql = sql & ",NumControlTicket=" & SOOrder.NumControlTicket
        sql = sql & ",LinkQuantity=" & SOOrder.LinkQuantity
        sql = sql & ",NumberOfUnit=" & SOOrder.NumberOfUnit
        sql = sql & ",RealNumberOfPrinted=" & SOOrder.RealNumberOfPrinted
        sql = sql & ",MainInternalRef=" & SOOrder.MainInternalRef
        sql = sql & ",ExternalRef=" & SOOrder.ExternalRef.VBtoSQL
        sql = sql & ",MainExternalRef=" & SOOrder.MainExternalRef.VBtoSQL
        sql = sql & ",InsertNum=" & SOOrder.InsertNum
        sql = sql & ",Deposit=" & SOOrder.Deposit.VBtoSQL(GGCI.BaseType)

        sql = sql & " WHERE CompanyCode" & SOOrder.CompanyCode.VBtoSQLEgal
        sql = sql & " AND InternalRef=" & SOOrder.InternalRef
        If GCommit Then Send = GGCI.BeginTransaction()
        If Send Then Send = GGCI.ExecuteQuery(sql)
        If GCommit Then GGCI.EndTransaction(Send)
        Update = Send
    End Function
    ''' <summary>
    ''' Removes only the row itself. Its MSMIOrder rows are removed by DeleteSOOrder, which calls
    ''' this after deleting them.
    ''' </summary>
    Private Function Delete(ByVal SOOrder As GSOOrder, ByVal GCommit As Boolean) As Boolean
        Dim Send As Boolean
        Dim sql As String
        Send = True

        sql = "DELETE FROM " & GetTableName(SOOrder.WorkTable)
        sql = sql & " WHERE CompanyCode" & SOOrder.CompanyCode.VBtoSQLEgal
        sql = sql & " AND InternalRef=" & SOOrder.InternalRef
        If GCommit Then Send = GGCI.BeginTransaction()
        If Send Then Send = GGCI.ExecuteQuery(sql)
        If GCommit Then GGCI.EndTransaction(Send)
        Delete = Send
    End Function

    ''' <summary>
    ''' Deletes every row of the order from the table named by Order.WorkTable. TransferAllFromOrder
    ''' relies on this still being the source table when it cleans up after copying.
    ''' </summary>
    Public Function DeleteAllFromOrder(ByVal Order As GOrder, ByVal GCommit As Boolean) As Boolean
        Dim Send As Boolean
        Dim sql As String
        Send = True
        sql = "DELETE FROM " & GetTableName(Order.WorkTable)
        sql = sql & " WHERE Order_CompanyCode" & Order.CompanyCode.VBtoSQLEgal
        sql = sql & " AND Order_Code" & Order.Code.VBtoSQLEgal
        If GCommit Then Send = GGCI.BeginTransaction()
        If Send Then Send = GGCI.ExecuteQuery(sql)
        If GCommit Then GGCI.EndTransaction(Send)
        DeleteAllFromOrder = Send
    End Function

    ''' <summary>
    ''' Deletes rows by client rather than by order, from the table the caller names, with no check
    ''' against any order's work table.
    ''' </summary>
    Public Function DeleteAllFromClient(ByVal Client As GClient, ByVal OldWorkTable As EOrderWorkTable, ByVal GCommit As Boolean) As Boolean
        Dim Send As Boolean
        Dim sql As String
        Send = True
        sql = "DELETE FROM " & GetTableName(OldWorkTable)
        sql = sql & " WHERE ClientCompanyCode" & Client.CompanyCode.VBtoSQLEgal
        sql = sql & " AND Client_Code" & Client.Code.VBtoSQLEgal
        If GCommit Then Send = GGCI.BeginTransaction()
        If Send Then Send = GGCI.ExecuteQuery(sql)
        If GCommit Then GGCI.EndTransaction(Send)
        DeleteAllFromClient = Send
    End Function

    ''' <summary>
    ''' Moves all rows of the order to NewWorkTable in three steps: copy them with INSERT...SELECT,
    ''' move the related MSMIOrder rows, and then delete the originals. Copying must come before
    ''' deleting, or the rows would be lost. With GCommit true, the three steps commit or roll back
    ''' together.
    ''' </summary>
    Public Function TransferAllFromOrder(ByVal Order As GOrder, ByVal NewWorkTable As EOrderWorkTable, ByVal GCommit As Boolean) As Boolean
        Dim Send As Boolean
        Dim sql As String
        Send = True
        If GCommit Then Send = GGCI.BeginTransaction()
        If Send Then
            ' Both column lists come from GetFieldList, so source and target columns line up by
            ' position.
            sql = "INSERT INTO " & GetTableName(NewWorkTable) & " (" & GetFieldList() & ")"
            sql = sql & " SELECT " & GetFieldList()
            sql = sql & " FROM " & GetTableName(Order.WorkTable)
            sql = sql & " WHERE Order_CompanyCode" & Order.CompanyCode.VBtoSQLEgal
            sql = sql & " AND Order_Code" & Order.Code.VBtoSQLEgal
            Send = GGCI.ExecuteQuery(sql)
        End If
        If Send Then Send = MSMIOrder.TransferAllFromOrder(Order, NewWorkTable, False)
        If Send Then Send = DeleteAllFromOrder(Order, False)
        If GCommit Then GGCI.EndTransaction(Send)
        TransferAllFromOrder = Send
    End Function

    ''' <summary>
    ''' Moves one row to NewWorkTable. It first moves the MSMIOrder rows, then deletes the row from
    ''' the table named by SOOrder.WorkTable, and then inserts it into NewWorkTable. Delete runs
    ''' before the insert while SOOrder.WorkTable still names the old table. The object's WorkTable
    ''' member is not changed here.
    ''' </summary>
    Public Function Transfer(ByVal SOOrder As GSOOrder, ByVal NewWorkTable As EOrderWorkTable, ByVal GCommit As Boolean) As Boolean
        Dim Send As Boolean
        Send = True
        If GCommit Then Send = GGCI.BeginTransaction()
        If Send Then Send = MSMIOrder.TransferAllFromSOOrder(SOOrder, NewWorkTable, False)
        If Send Then Send = Delete(SOOrder, False)
        If Send Then Send = AddNewIntoWorkTable(NewWorkTable, SOOrder, False)
        If GCommit Then GGCI.EndTransaction(Send)

        Transfer = Send
    End Function
    ''' <summary>
    ''' Transfers every order that GGlobal.MOrder.GetAllOrders returns for the client, old table and
    ''' ArchiveDate. Each order gets its own transaction when GCommit is true. The loop stops at the
    ''' first failure and returns False, while orders already moved stay moved. An empty collection
    ''' returns True.
    ''' </summary>
    Public Function TransferAllFromClient(ByVal Client As GClient, ByVal OldWorkTable As EOrderWorkTable, ByVal NewWorkTable As EOrderWorkTable, _
                                    ByVal ArchiveDate As GBDate, ByVal GCommit As Boolean) As Boolean
        Dim Orders As Collection
        Dim Order As GOrder
        Orders = GGlobal.MOrder.GetAllOrders(Client, OldWorkTable, ArchiveDate)
        For Each Order In Orders
            If Not TransferAllFromOrder(Order, NewWorkTable, GCommit) Then Return False
        Next Order

        TransferAllFromClient = True
    End Function
    ''' <summary>
    ''' Counts the order's rows into nbr, leaving nbr untouched when the query fails. With
    ''' OnlyNotEdited, the filter compares the two columns Quantity and RealNumberOfPrinted with
    ''' each other, so only rows whose printed count differs from their quantity are counted.
    ''' </summary>
    Public Function CountSOOrderFromOrder(ByVal Order As GOrder, ByRef nbr As Integer, Optional ByVal OnlyNotEdited As Boolean = False) As Boolean
        Dim err As Integer
        Dim sql As String
        Dim Send As Boolean
        Dim result As GMDBResultSet = Nothing
        sql = "SELECT Count(InternalRef) as nbr"
        sql = sql & " FROM " & GetTableName(Order.WorkTable)
        sql = sql & " WHERE Order_CompanyCode" & Order.CompanyCode.VBtoSQLEgal
        sql = sql & " AND Order_Code" & Order.Code.VBtoSQLEgal
        If OnlyNotEdited Then
            sql = sql & " AND Quantity<>" & "RealNumberOfPrinted"
        End If
        Send = GGCI.ExecuteQueryWithResultNoNbr(sql, result)
        If Send Then
            nbr = result.rdoColumns("nbr").Value
        End If
        If Not result Is Nothing Then result.Close()
        CountSOOrderFromOrder = Send
    End Function

    ''' <summary>
    ''' Deletes one row together with its MSMIOrder rows, children first. Both deletes run under one
    ''' transaction when GCommit is true.
    ''' </summary>
    Public Function DeleteSOOrder(ByVal SOOrder As GSOOrder, ByVal GCommit As Boolean) As Boolean
        Dim Send As Boolean
        Send = True
        If GCommit Then Send = GGCI.BeginTransaction()
        If Send Then Send = MSMIOrder.DeleteAllFromSOOrder(SOOrder, False)
        If Send Then Send = Delete(SOOrder, False)
        If GCommit Then GGCI.EndTransaction(Send)
        DeleteSOOrder = Send
    End Function

    ''' <summary>
    ''' Sums Amount over the order's rows into TotalAmount. SQL returns NULL for a SUM over no rows,
    ''' so an order with no rows yields NULL, which is turned into 0. For example, rows of 12.5 and
    ''' 7.5 give 20, and no rows give 0.
    ''' </summary>
    Public Function CalculateTotalAmountFromOrder(ByVal Order As GOrder, ByRef TotalAmount As GBDouble) As Boolean
        Dim err As Integer
        Dim sql As String
        Dim Send As Boolean
        Dim result As GMDBResultSet = Nothing
        sql = "SELECT Sum(Amount) AS TotalAmount"
        sql = sql & " FROM " & GetTableName(Order.WorkTable)
        sql = sql & " WHERE Order_CompanyCode" & Order.CompanyCode.VBtoSQLEgal
        sql = sql & " AND Order_Code" & Order.Code.VBtoSQLEgal
        Send = GGCI.ExecuteQueryWithResultNoNbr(sql, result)
        If Send Then
            TotalAmount.SQLToVB(result.rdoColumns("TotalAmount"))
            If TotalAmount.DoubleIsNull Then TotalAmount.Value = 0
        End If
        If Not result Is Nothing Then result.Close()
        CalculateTotalAmountFromOrder = Send
    End Function

End Class
