' Reads and writes order rows kept in four work tables (current, cancelled, edited, archived)
' through GGlobal.GGCI, and serves a filtered, sorted, paged list of orders, quotes and payments.
' Every read selects the GetFieldList columns and copies them into a GOrder with InitWithResult,
' and inserts and updates write the same columns. Write methods take GCommit: True wraps the work
' in its own transaction, and False leaves that to the caller, which is how Transfer and the
' delete helpers chain several steps under one transaction. FindFirstOrder and FindNextOrder share
' the instance cursor result. The list side builds a per-company view, then cuts 50-row pages from
' it.
Imports System.Reflection
Imports System.Text
Imports System.Globalization
Imports DallaBex.GDeclaration

''' <summary>
''' An instance keeps state only in result, so each loop over FindFirstOrder and FindNextOrder needs
''' an instance of its own. The view flag CreateViewDone is shared by all instances.
''' </summary>
Public Class GMOrder
    ''' <summary>
    ''' Open cursor shared by FindFirstOrder and FindNextOrder. FindFirstOrder fills it and leaves
    ''' it open after loading the first row, and FindNextOrder advances it and closes it at the end.
    ''' The other finders use local result sets and never touch it.
    ''' </summary>
    Private result As GBasic.GMDBResultSet


    ''' <summary>
    ''' Status of orders
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum StatusEnum
        ''' <summary>
        ''' Orders still waiting for delivery. GetTableNames and the view read these from the
        ''' current order table and the current payment table, and GetStatusLabel gives the text
        ''' written into the view's StatusLabel column.
        ''' </summary>
        Pending ' "Order: delivery pending" / "Contre remboursement: en attente de livraison"
        ''' <summary>
        ''' Orders whose delivery is done. They come from the edited order table and the encashed
        ''' payment table, for both the view and UpdateOrdersTableForB2CCustomer.
        ''' </summary>
        Closed ' "Order: delivery done" / "Contre remboursement: livraison effectuée"
    End Enum

    ''' <summary>
    ''' Type of objects
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum TypeEnum
        Order
        ''' <summary>
        ''' Rows from the payment tables. Its name, through ToString, is also the first piece of the
        ''' Id built in the view, so renaming the member changes every payment Id.
        ''' </summary>
        OrderPayment
        ''' <summary>
        ''' Order rows whose IsQuote column is true. Ordinary order branches in the view require
        ''' IsQuote false, so a row is shown as an order or as a quote, never both.
        ''' </summary>
        Quote
    End Enum

    ''' <summary>
    ''' Process-wide flag read and set by TestView. It becomes True on the first successful probe of
    ''' the view. After that, TestView reports the view as ready and CreateOrdersView no longer
    ''' drops and rebuilds it. Because the flag is Shared, one value covers the whole process and
    ''' every company code at once.
    ''' </summary>
    Private Shared CreateViewDone As Boolean = False

#Region "IsDBUpToDate"
    'Return false if DB is not up to date
    Public Function IsDBUpToDate() As Boolean
        ' Checks whether the order tables carry the contract customer columns and adds them when
        ' they do not. The probe runs against CurrentOrder only, and its outcome decides for every
        ' work table. The result is True when the probe succeeds or every ALTER succeeds. It is
        ' False at the first ALTER that fails, and the tables reached before it stay altered.
        Dim _result As GBasic.GMDBResultSet = Nothing
        Dim _query As String
        Dim _nbr As Integer = Nothing
        Dim _ok As Boolean

        '--------------------------------------------
        '   Teste si la DB contient ContractCustomer_Code pour la Table Current
        '--------------------------------------------
        _query = "SELECT top 1 ContractCustomer_Code FROM CurrentOrder"
        ' The SELECT fails when ContractCustomer_Code does not exist, so the boolean result of the
        ' query is the up-to-date signal, not the row count. An empty CurrentOrder table still
        ' counts as up to date.
        _ok = GGlobal.GGCI.ExecuteQueryWithResult(_query, _result, _nbr)
        ' Closed before branching, so the probe leaves no open result set whatever its outcome.
        If _result IsNot Nothing Then _result.Close()

        If _ok Then Return True

        ' Reflection on an enum type returns one static literal field per member, plus the
        ' instance field that holds the underlying value. IsLiteral keeps only the members, so the
        ' loop visits each EOrderWorkTable member once.
        For Each _WorkTableInfo As FieldInfo In GetType(EOrderWorkTable).GetFields
            If _WorkTableInfo.IsLiteral Then
                ' GetValue receives Nothing because enum members are static fields. The boxed
                ' value is cast back to the enum so GetTableName can map it.
                Dim _WorkTable As EOrderWorkTable = CType(_WorkTableInfo.GetValue(Nothing), EOrderWorkTable)

                'Add the missing columns
                _query = "ALTER TABLE " & GetTableName(_WorkTable)
                ' The three columns are added as NULL-able, so existing rows remain valid without
                ' a default. Their types and lengths must suit what InitWithResult reads and what
                ' the INSERT and UPDATE statements write.
                _query = _query & " ADD ContractCustomer_Code Char(5) NULL,ContractCustomer_CompanyCode Char(5) NULL,Voucher Varchar(32) NULL"

                _ok = GGlobal.GGCI.ExecuteQuery(_query)
                ' Stops at the first failed ALTER, and later tables in the enum are not attempted.
                If Not _ok Then Return False

            End If
        Next _WorkTableInfo

        Return True


    End Function
#End Region

#Region "Find orders"

    'Find from ref
    Public Function FindFromRef(ByVal WorkTable As EOrderWorkTable, ByVal CompanyCode As GBasic.GBString, ByVal Ref As GBasic.GBString, ByRef Order As GOrder) As Boolean
        ' Loads the single order whose ExternalRef matches within the company. Order must already
        ' be an instance, because InitWithResult writes into its fields rather than creating one.
        ' When nothing matches, or when several rows match, the result is False and Order is left
        ' as it was.
        Dim _ok As Boolean
        Dim _query As String
        Dim _result As GBasic.GMDBResultSet = Nothing
        Dim _nbr As Integer

        _query = "SELECT " & GetFieldList()
        _query = _query & " FROM " & GetTableName(WorkTable)
        ' VBtoSQLEgal supplies both the comparison and the SQL literal. That is why it follows the
        ' column name directly, with no '=' of its own.
        _query = _query & " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal
        _query = _query & " AND ExternalRef" & Ref.VBtoSQLEgal

        _ok = GGlobal.GGCI.ExecuteQueryWithResult(_query, _result, _nbr)
        ' Exactly one row is required. An ExternalRef used by two orders of the same company, the
        ' case FindExternalRefOfCancelledOrderFromDTA looks for, makes this lookup fail instead of
        ' picking one.
        _ok = _ok And _nbr = 1
        If _ok Then
            'Init
            InitWithResult(_result, Order)
            ' WorkTable is not a column, so it is set from the argument. Update, Delete and
            ' Transfer later use it to choose the table.
            Order.WorkTable = WorkTable
        End If

        ' The result set is closed on success and on failure alike, after InitWithResult has read
        ' the row.
        If _result IsNot Nothing Then _result.Close()

        Return _ok
    End Function

    Friend Function FindExternalRefOfCancelledOrderFromDTA(ByVal WorkTable As EOrderWorkTable, ByVal CompanyCode As GBasic.GBString) As List(Of GBasic.GBString)
        ' Returns the ExternalRef values that occur more than once among the company's orders in
        ' the given table, each listed once. It returns Nothing rather than an empty list when the
        ' query fails or no reference is duplicated, so callers must test for Nothing.
        Dim result As GBasic.GMDBResultSet = Nothing
        Dim sql As String
        Dim resultNbr As Integer
        Dim externalRefs As List(Of GBasic.GBString)
        Dim currentExternalRef As GBasic.GBString

        sql = "SELECT ExternalRef FROM " & GetTableName(WorkTable)

        sql &= " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal
        sql &= " GROUP BY ExternalRef"
        ' Example: rows with ExternalRef A, A and B group into A with count 2 and B with count 1,
        ' so only A is returned. Rows whose ExternalRef is NULL are not counted by
        ' COUNT(ExternalRef).
        sql &= " HAVING COUNT(ExternalRef) > 1"

        If Not GGlobal.GGCI.ExecuteQueryWithResult(sql, result, resultNbr) OrElse resultNbr = 0 Then
            Return Nothing
        End If

        externalRefs = New List(Of GBasic.GBString)

        ' Each reference is read into a new GBString, so the list entries do not share one object.
        While result.EOF = False
            currentExternalRef = New GBasic.GBString
            currentExternalRef.SQLToVB(result.rdoColumns("ExternalRef").Value)
            externalRefs.Add(currentExternalRef)
            result.MoveNext()
        End While

        result.Close()

        Return externalRefs
    End Function

    'Get all from ref
    Friend Function GetAllFromRef(ByVal WorkTable As EOrderWorkTable, ByVal CompanyCode As GBasic.GBString, ByVal Ref As GBasic.GBString) As List(Of GOrder)
        ' Loads every order of the company with the given ExternalRef, in the order the database
        ' returns them, each tagged with WorkTable. It returns Nothing when the query fails or
        ' finds no row, so a returned list always holds at least one order.
        Dim _result As GBasic.GMDBResultSet = Nothing
        Dim _query As String
        Dim _Order As GOrder

        _query = "SELECT " & GetFieldList()
        _query = _query & " FROM " & GetTableName(WorkTable)
        _query = _query & " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal
        _query = _query & " AND ExternalRef" & Ref.VBtoSQLEgal

        Dim _nbr As Integer

        If Not GGlobal.GGCI.ExecuteQueryWithResult(_query, _result, _nbr) OrElse _nbr = 0 Then Return Nothing

        Dim orders As New List(Of GOrder)

        While _result.EOF = False
            _Order = New GOrder

            'Init
            InitWithResult(_result, _Order)
            _Order.WorkTable = WorkTable

            orders.Add(_Order)

            _result.MoveNext()
        End While

        If _result IsNot Nothing Then _result.Close()
        Return orders
    End Function

    'Find one order
    Public Function Find(ByVal WorkTable As EOrderWorkTable, ByVal CompanyCode As GBasic.GBString, ByVal Code As GBasic.GBString, ByRef Order As GOrder) As Boolean
        ' Loads the order identified by company and Code, the same key that Update and Delete use
        ' in their WHERE clauses. Like FindFromRef, it needs an existing Order instance and
        ' succeeds only when exactly one row matches.
        Dim _ok As Boolean
        Dim _query As String
        Dim _result As GBasic.GMDBResultSet = Nothing
        Dim _nbr As Integer

        _query = "SELECT " & GetFieldList()
        _query = _query & " FROM " & GetTableName(WorkTable)
        _query = _query & " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal
        _query = _query & " AND Code" & Code.VBtoSQLEgal

        _ok = GGlobal.GGCI.ExecuteQueryWithResult(_query, _result, _nbr)
        _ok = _ok And _nbr = 1
        If _ok Then
            'Init
            InitWithResult(_result, Order)
            Order.WorkTable = WorkTable
        End If

        If _result IsNot Nothing Then _result.Close()
        Return _ok
    End Function

    'Find first order
    Public Function FindFirstOrder(ByVal CompanyCode As GBasic.GBString, ByVal WorkTable As EOrderWorkTable, ByRef Order As GOrder) As Boolean
        ' Starts an iteration over every order of the company in the given table. On success the
        ' first row is loaded and the cursor stays open in Me.result for FindNextOrder. With no
        ' rows, the cursor is closed and False is returned.
        Dim _ok As Boolean
        Dim _query As String
        Dim _nbr As Integer

        _query = "SELECT " & GetFieldList()
        _query = _query & " FROM " & GetTableName(WorkTable)
        _query = _query & " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal

        ' The cursor is kept in the instance field rather than a local so that FindNextOrder can
        ' continue from it. A new FindFirstOrder replaces the reference held there.
        _ok = GGlobal.GGCI.ExecuteQueryWithResult(_query, Me.result, _nbr)
        If (_nbr = 0) And (Me.result IsNot Nothing) Then
            Me.result.Close()
            _ok = False
        End If
        If _ok Then
            'Init
            InitWithResult(Me.result, Order)
            ' WorkTable is set only here. FindNextOrder does not assign it, so later orders keep
            ' whatever WorkTable they already carry.
            Order.WorkTable = WorkTable
        End If

        Return _ok
    End Function

    'Find next order
    Public Function FindNextOrder(ByRef Order As GOrder) As Boolean
        ' Moves the cursor opened by FindFirstOrder one row on and loads that row. Example with
        ' three rows: FindFirstOrder loads row 1, and the next two calls load rows 2 and 3 and
        ' return True. The third call reaches EOF, closes the cursor and returns False. Call it
        ' only after a successful FindFirstOrder, and not again once it has returned False.
        Dim _ok As Boolean = True

        Me.result.MoveNext()
        ' EOF is tested after MoveNext, so the position that set EOF is never read.
        If Me.result.EOF Then
            _ok = False
            Me.result.Close()
        End If


        If _ok Then InitWithResult(Me.result, Order)

        Return _ok
    End Function

    'Get all orders of a client
    Friend Function GetAllOrders(ByVal Client As GClient, ByVal WorkTable As EOrderWorkTable) As Collection
        ' Returns every order of the client in the table as a VB Collection, each tagged with
        ' WorkTable. Nothing means the query failed, and an empty Collection means the client has
        ' no orders there. The Client object supplies both the company and the client code.
        Dim _ok As Boolean
        Dim _query As String
        Dim _Order As GOrder
        Dim _result As GBasic.GMDBResultSet = Nothing
        Dim _nbr As Integer
        Dim _Orders As Collection = Nothing

        _query = "SELECT " & GetFieldList()
        _query = _query & " FROM " & GGlobal.MOrder.GetTableName(WorkTable)
        _query = _query & " WHERE CompanyCode" & Client.CompanyCode.VBtoSQLEgal
        _query = _query & " AND Client_Code" & Client.Code.VBtoSQLEgal

        _ok = GGlobal.GGCI.ExecuteQueryWithResult(_query, _result, _nbr)

        If _ok Then
            _Orders = New Collection

            While Not _result.EOF
                _Order = New GOrder

                'Init
                InitWithResult(_result, _Order)
                _Order.WorkTable = WorkTable

                'Add to collection
                _Orders.Add(_Order)

                _result.MoveNext()
            End While
        End If

        Return _Orders

    End Function

    'Get all orders of a client with order date <= ArchiveDate 
    Friend Function GetAllOrders(ByVal Client As GClient, ByVal WorkTable As EOrderWorkTable, ByVal ArchiveDate As GBasic.GBDate) As Collection
        ' Same as the overload above, but limited to orders dated on or before ArchiveDate.
        ' TransferAllFromClient and the dated DeleteAllFromClient use the same inclusive
        ' condition, so all three select the same set of rows.
        Dim _ok As Boolean
        Dim _query As String
        Dim _Order As GOrder
        Dim _result As GBasic.GMDBResultSet = Nothing
        Dim _nbr As Integer
        Dim _Orders As Collection = Nothing

        _query = "SELECT " & GetFieldList()
        _query = _query & " FROM " & GGlobal.MOrder.GetTableName(WorkTable)
        _query = _query & " WHERE CompanyCode" & Client.CompanyCode.VBtoSQLEgal
        _query = _query & " AND Client_Code" & Client.Code.VBtoSQLEgal
        ' DateVBtoSQL renders the date as a literal for the database type in BaseType, so the same
        ' code serves each supported driver.
        _query = _query & " AND OrderDate <=" & ArchiveDate.DateVBtoSQL(GGlobal.GGCI.BaseType)

        _ok = GGlobal.GGCI.ExecuteQueryWithResult(_query, _result, _nbr)

        If _ok Then
            _Orders = New Collection

            While Not _result.EOF
                _Order = New GOrder

                'Init
                InitWithResult(_result, _Order)
                _Order.WorkTable = WorkTable

                'Add to collection
                _Orders.Add(_Order)

                _result.MoveNext()
            End While
        End If

        Return _Orders

    End Function


    'Initwith result
    Private Sub InitWithResult(ByVal result As GBasic.GMDBResultSet, ByRef Order As GOrder)
        ' Copies the row at the current cursor position into Order, using the column names listed
        ' in GetFieldList. Most fields go through SQLToVB. The three timestamp columns are tested
        ' for DBNull and set with SetDateTimeNull. OrderDate, SendToHome, TotalAmount and
        ' InternalStatus are assigned directly from Value.
        Order.CompanyCode.SQLToVB(result.rdoColumns("CompanyCode"))
        Order.Code.SQLToVB(result.rdoColumns("Code"))
        Order.Client_Code.SQLToVB(result.rdoColumns("Client_Code"))
        Order.OrderDate.Value = result.rdoColumns("OrderDate").Value
        Order.OrderSource_ListCode.SQLToVB(result.rdoColumns("OrderSource_ListCode"))
        Order.SendToHome.Value = result.rdoColumns("SendToHome").Value
        Order.SaleCashDeskModel.SQLToVB(result.rdoColumns("SaleCashDeskModel"))
        Order.Address1.SQLToVB(result.rdoColumns("Address1"))
        Order.Address2.SQLToVB(result.rdoColumns("Address2"))
        Order.Address3.SQLToVB(result.rdoColumns("Address3"))
        Order.PostCode.SQLToVB(result.rdoColumns("PostCode"))
        Order.Town.SQLToVB(result.rdoColumns("Town"))
        Order.Country_ListCode.SQLToVB(result.rdoColumns("Country_ListCode"))
        Order.ExpectedSaleDate.SQLToVB(result.rdoColumns("ExpectedSaleDate"))
        ' A NULL timestamp becomes the GBDate null marker instead of being assigned. An order that
        ' was never edited or cancelled therefore keeps a recognisable empty date.
        If IsDBNull(result.rdoColumns("EditionDate").Value) Then
            Order.EditionDate.SetDateTimeNull()
        Else
            Order.EditionDate.Value = result.rdoColumns("EditionDate").Value
        End If
        If IsDBNull(result.rdoColumns("InsertDate").Value) Then
            Order.InsertDate.SetDateTimeNull()
        Else
            Order.InsertDate.Value = result.rdoColumns("InsertDate").Value
        End If
        If IsDBNull(result.rdoColumns("CancelDate").Value) Then
            Order.CancelDate.SetDateTimeNull()
        Else
            Order.CancelDate.Value = result.rdoColumns("CancelDate").Value
        End If
        Order.CancelReason_ListCode.SQLToVB(result.rdoColumns("CancelReason_ListCode"))
        Order.TotalAmount.Value = result.rdoColumns("TotalAmount").Value
        Order.ExternalRef.SQLToVB(result.rdoColumns("ExternalRef"))
        Order.Comment.SQLToVB(result.rdoColumns("Comment"))
        Order.Status_ListCode.SQLToVB(result.rdoColumns("Status_ListCode"))
        Order.InternalStatus = result.rdoColumns("InternalStatus").Value
        Order.ContractCustomer_Code.SQLToVB(result.rdoColumns("ContractCustomer_Code").Value)
        Order.ContractCustomer_CompanyCode.SQLToVB(result.rdoColumns("ContractCustomer_CompanyCode").Value)
        Order.Voucher.SQLToVB(result.rdoColumns("Voucher").Value)
        Order.IsQuote.SQLToVB(result.rdoColumns("IsQuote").Value)
        Order.ExpiryDate.SQLToVB(result.rdoColumns("ExpiryDate").Value)
    End Sub

    'Get field list
    Private Function GetFieldList() As String
        ' The column order here is a contract. AddNewIntoWorkTable writes its VALUES in exactly
        ' this order, and TransferAllFromClient uses this list on both sides of INSERT ... SELECT.
        ' A new column has to be added here, in InitWithResult, and at the same position in the
        ' INSERT values, and usually also in Update. The list holds 28 columns.
        Dim _fields As String

        _fields = "CompanyCode,Code,Client_Code,OrderDate,OrderSource_ListCode,SendToHome"
        _fields = _fields & ",SaleCashDeskModel,Address1,Address2,Address3,PostCode,Town,Country_ListCode"
        _fields = _fields & ",ExpectedSaleDate,EditionDate,InsertDate,CancelDate,CancelReason_ListCode"
        _fields = _fields & ",TotalAmount,ExternalRef,Comment,Status_ListCode,InternalStatus"
        _fields = _fields & ",ContractCustomer_Code,ContractCustomer_CompanyCode,Voucher,IsQuote,ExpiryDate"

        Return _fields
    End Function

    'Get table name
    Public Function GetTableName(ByVal WorkTable As EOrderWorkTable) As String
        ' Maps a work table to its table name. Any value outside the four named members falls back
        ' to CurrentOrder, so an unexpected value reads from and writes to the current table
        ' instead of failing.
        Select Case WorkTable
            Case EOrderWorkTable.EOWTCurrent : Return "CurrentOrder"
            Case EOrderWorkTable.EOWTCancel : Return "CancelOrder"
            Case EOrderWorkTable.EOWTEdit : Return "EditOrder"
            Case EOrderWorkTable.EOWTArchive : Return "ArchiveOrder"
            Case Else : Return "CurrentOrder"
        End Select
    End Function

#End Region

#Region "Add orders"

    'Add a new order
    Public Function AddNew(ByRef Order As GOrder, ByRef GCommit As Boolean) As Boolean
        ' Inserts into the table named by the order's own WorkTable, so that field must be set
        ' before calling.
        Return AddNewIntoWorkTable(Order.WorkTable, Order, GCommit)
    End Function

    'Add a new order
    Private Function AddNewIntoWorkTable(ByVal WorkTable As EOrderWorkTable, ByVal Order As GOrder, ByVal GCommit As Boolean) As Boolean
        ' Writes the order as a new row of WorkTable, optionally inside its own transaction. The
        ' target table is the argument, not Order.WorkTable, which this method leaves unchanged.
        Dim _ok As Boolean = True
        Dim _query As String

        ' Before the statement is built, the list codes go through SetAllListCodes, and the next
        ' line raises InternalStatus by the numeric value of WorkTable. The stored InternalStatus
        ' therefore depends on the target table, and TransferAllFromClient later finds rows by
        ' InternalStatus equal to a table value.
        SetAllListCodes(Order)

        'Compute internal status
        Order.InternalStatus = Order.InternalStatus + WorkTable

        ' Entering the edit table stamps EditionDate with the current time, and entering the
        ' cancel table stamps CancelDate. The other tables keep the dates already on the order.
        ' The stamps are set before the INSERT text is built, so they are the values written.
        Select Case WorkTable
            Case EOrderWorkTable.EOWTEdit : Order.EditionDate.Value = Now
            Case EOrderWorkTable.EOWTCancel : Order.CancelDate.Value = Now
        End Select


        ' The statement names its columns with GetFieldList, so each value appended below must sit
        ' at the same position as its column there.
        _query = "INSERT INTO " & GetTableName(WorkTable)
        _query = _query & "(" & GetFieldList()
        _query = _query & ") VALUES (" & Order.CompanyCode.VBtoSQL()
        _query = _query & "," & Order.Code.VBtoSQL()
        _query = _query & "," & Order.Client_Code.VBtoSQL()
        _query = _query & "," & Order.OrderDate.DateVBtoSQL(GGlobal.GGCI.BaseType)
        _query = _query & "," & Order.OrderSource_ListCode.VBtoSQL()
        _query = _query & "," & Order.SendToHome.VBtoSQL(GGlobal.GGCI.BaseType)
        ' SendToHome decides which of two column groups carries data. When the order is sent home,
        ' SaleCashDeskModel is stored as '*' and the address columns come from the order.
        ' Otherwise the cash desk model is stored, the five address text columns are empty and
        ' Country_ListCode is '*'. The values still follow GetFieldList: SaleCashDeskModel first,
        ' then the six address columns.
        If Order.SendToHome.Value Then
            _query &= ", '*'"
            _query = _query & "," & Order.Address1.VBtoSQL()
            _query = _query & "," & Order.Address2.VBtoSQL()
            _query = _query & "," & Order.Address3.VBtoSQL()
            _query = _query & "," & Order.PostCode.VBtoSQL()
            _query = _query & "," & Order.Town.VBtoSQL()
            _query = _query & "," & Order.Country_ListCode.VBtoSQL()
        Else
            _query = _query & "," & Order.SaleCashDeskModel.VBtoSQL()
            _query &= ", ''"
            _query &= ", ''"
            _query &= ", ''"
            _query &= ", ''"
            _query &= ", ''"
            _query &= ", '*'"
        End If
        ' ExpectedSaleDate is written as a date. The three timestamps below are written as
        ' date-times, so their time of day is kept.
        _query = _query & "," & Order.ExpectedSaleDate.DateVBtoSQL(GGlobal.GGCI.BaseType)
        _query = _query & "," & Order.EditionDate.DateTimeVBtoSQL(GGlobal.GGCI.BaseType)
        _query = _query & "," & Order.InsertDate.DateTimeVBtoSQL(GGlobal.GGCI.BaseType)
        _query = _query & "," & Order.CancelDate.DateTimeVBtoSQL(GGlobal.GGCI.BaseType)
        _query = _query & "," & Order.CancelReason_ListCode.VBtoSQL()
        _query = _query & "," & Order.TotalAmount.VBtoSQL()
        _query = _query & "," & Order.ExternalRef.VBtoSQL()
        _query = _query & "," & Order.Comment.VBtoSQL()
        _query = _query & "," & Order.Status_ListCode.VBtoSQL()
        ' InternalStatus is an integer and is concatenated without quotes.
        _query = _query & "," & Order.InternalStatus
        _query = _query & "," & Order.ContractCustomer_Code.VBtoSQL()
        _query = _query & "," & Order.ContractCustomer_CompanyCode.VBtoSQL()
        _query = _query & "," & Order.Voucher.VBtoSQL()
        _query = _query & "," & Order.IsQuote.VBtoSQL(GGlobal.GGCI.BaseType)
        _query = _query & "," & Order.ExpiryDate.DateVBtoSQL(GGlobal.GGCI.BaseType)
        _query = _query & ")"

        'Begin transaction
        If GCommit Then
            ' A failed BeginTransaction leaves _ok False, which skips the INSERT.
            _ok = GGlobal.GGCI.BeginTransaction()
        End If

        If _ok Then _ok = GGlobal.GGCI.ExecuteQuery(_query)

        'End transaction
        If GCommit Then
            ' EndTransaction receives the outcome, so a failed INSERT ends the transaction as a
            ' failure. When GCommit is False, nothing is begun or ended here and the caller's
            ' transaction decides.
            GGlobal.GGCI.EndTransaction(_ok)
        End If

        Return _ok
    End Function
#End Region

#Region "Update order"

    'Update one order
    Public Function Update(ByVal Order As GOrder, ByVal GCommit As Boolean) As Boolean
        ' Rewrites every stored column of the order except the key (CompanyCode, Code) and the
        ' three timestamps EditionDate, InsertDate and CancelDate, which keep their database
        ' values. The table comes from Order.WorkTable, so an order found by one of the finders is
        ' written back to the table it was read from.
        Dim _ok As Boolean = True
        Dim _query As String

        SetAllListCodes(Order)

        _query = "UPDATE " & GetTableName(Order.WorkTable)
        _query = _query & " SET Client_Code=" & Order.Client_Code.VBtoSQL()
        _query = _query & ",OrderDate=" & Order.OrderDate.DateVBtoSQL(GGlobal.GGCI.BaseType)
        _query = _query & ",OrderSource_ListCode=" & Order.OrderSource_ListCode.VBtoSQL()
        _query = _query & ",SendToHome=" & Order.SendToHome.VBtoSQL(GGlobal.GGCI.BaseType)
        ' Follows the same SendToHome rule as the INSERT. Switching an order from home delivery to
        ' cash desk empties its address columns in the database and sets its country to '*'.
        If Order.SendToHome.Value Then
            _query &= ",SaleCashDeskModel='*'"
            _query = _query & ",Address1=" & Order.Address1.VBtoSQL()
            _query = _query & ",Address2=" & Order.Address2.VBtoSQL()
            _query = _query & ",Address3=" & Order.Address3.VBtoSQL()
            _query = _query & ",PostCode=" & Order.PostCode.VBtoSQL()
            _query = _query & ",Town=" & Order.Town.VBtoSQL()
            _query = _query & ",Country_ListCode=" & Order.Country_ListCode.VBtoSQL()
        Else
            _query = _query & ",SaleCashDeskModel=" & Order.SaleCashDeskModel.VBtoSQL()
            _query &= ",Address1=''"
            _query &= ",Address2=''"
            _query &= ",Address3=''"
            _query &= ",PostCode=''"
            _query &= ",Town=''"
            _query &= ",Country_ListCode='*'"
        End If
        _query = _query & ",ExpectedSaleDate=" & Order.ExpectedSaleDate.DateVBtoSQL(GGlobal.GGCI.BaseType)
        _query = _query & ",CancelReason_ListCode=" & Order.CancelReason_ListCode.VBtoSQL()
        _query = _query & ",TotalAmount=" & Order.TotalAmount.VBtoSQL()
        _query = _query & ",ExternalRef=" & Order.ExternalRef.VBtoSQL()
        _query = _query & ",Comment=" & Order.Comment.VBtoSQL()
        _query = _query & ",Status_ListCode=" & Order.Status_ListCode.VBtoSQL()
        ' Written as held on the object. Unlike AddNewIntoWorkTable, Update adds nothing to it.
        _query = _query & ",InternalStatus=" & Order.InternalStatus
        _query = _query & ",ContractCustomer_Code=" & Order.ContractCustomer_Code.VBtoSQL()
        _query = _query & ",ContractCustomer_CompanyCode=" & Order.ContractCustomer_CompanyCode.VBtoSQL()
        _query = _query & ",Voucher=" & Order.Voucher.VBtoSQL()
        _query = _query & ",IsQuote=" & Order.IsQuote.VBtoSQL(GGlobal.GGCI.BaseType)
        _query = _query & ",ExpiryDate=" & Order.ExpiryDate.DateVBtoSQL(GGlobal.GGCI.BaseType)
        ' Company and Code identify the row, so Update cannot change them.
        _query = _query & " WHERE CompanyCode" & Order.CompanyCode.VBtoSQLEgal
        _query = _query & " AND Code" & Order.Code.VBtoSQLEgal

        'Begin transaction
        If GCommit Then
            _ok = GGlobal.GGCI.BeginTransaction()
        End If

        If _ok Then _ok = GGlobal.GGCI.ExecuteQuery(_query)

        'End transaction
        If GCommit Then
            GGlobal.GGCI.EndTransaction(_ok)
        End If

        Update = _ok
    End Function

#End Region

#Region "Delete orders"

    'Delete one order
    Private Function Delete(ByVal Order As GOrder, ByVal GCommit As Boolean) As Boolean
        ' Removes the single order row identified by company and Code from Order.WorkTable. It is
        ' Private, and is reached through DeleteAllOrder, which removes the order's dependent
        ' objects first, and through Transfer.
        Dim _ok As Boolean = True
        Dim _query As String

        _query = "DELETE FROM " & GetTableName(Order.WorkTable)
        _query = _query & " WHERE CompanyCode" & Order.CompanyCode.VBtoSQLEgal
        _query = _query & " AND Code" & Order.Code.VBtoSQLEgal

        'Begin transaction
        If GCommit Then
            GGlobal.GGCI.BeginTransaction()
        End If

        If _ok Then _ok = GGlobal.GGCI.ExecuteQuery(_query)

        'End transaction
        If GCommit Then
            GGlobal.GGCI.EndTransaction(_ok)
        End If

        Delete = _ok
    End Function

#End Region

#Region "Transfer orders"

    'Transfer an order from one work table to another
    Public Function Transfer(ByRef Order As GOrder, ByRef NewWorkTable As EOrderWorkTable, ByRef GCommit As Boolean) As Boolean
        ' Moves an order to NewWorkTable in three steps: insert a copy there, move its settlements
        ' with GGlobal.MSOOrder, then delete the original. Each step runs only if the previous one
        ' succeeded. The inner calls receive False, so with GCommit True one transaction covers
        ' all three. The delete uses Order.WorkTable, which the insert does not change, so it
        ' removes the row from the old table. When Transfer returns, Order.WorkTable still names
        ' the old table.
        Dim _ok As Boolean = True

        'Begin transaction
        If GCommit Then
            _ok = GGlobal.GGCI.BeginTransaction()
        End If

        'Create the new order (Add new) into the new work table
        If _ok Then _ok = Me.AddNewIntoWorkTable(NewWorkTable, Order, False)

        'Transfer order's SO and Cash settlements
        If _ok Then _ok = GGlobal.MSOOrder.TransferAllFromOrder(Order, NewWorkTable, False)

        'Delete old order
        If _ok Then _ok = Me.Delete(Order, False)

        'End transaction
        If GCommit Then
            ' With GCommit False the three steps have no transaction of their own here. A failure
            ' part-way leaves the earlier steps in place unless the caller's transaction is ended
            ' as a failure.
            GGlobal.GGCI.EndTransaction(_ok)
        End If

        Transfer = _ok
    End Function

    'Transfer All order from a client
    Public Function TransferAllFromClient(ByVal Client As GClient, ByVal ArchiveDate As GBasic.GBDate, ByVal SaleSourceTable As EOrderWorkTable, ByVal SaleDestinationTable As EOrderWorkTable, ByVal GCommit As Boolean) As Boolean
        ' Moves every order of the client dated on or before ArchiveDate from SaleSourceTable to
        ' SaleDestinationTable in four steps: bulk copy, restamp, settlement transfer, delete.
        ' Each step runs only if the previous ones succeeded. With GCommit True, all four share
        ' one transaction.
        Dim _ok As Boolean = True
        Dim _query As String

        'Begin transaction
        If GCommit Then
            _ok = GGlobal.GGCI.BeginTransaction()
        End If

        If _ok Then
            'Copie order-customer settlement and order-pre order settlement into destination table
            _query = "INSERT INTO " & GGlobal.MOrder.GetTableName(SaleDestinationTable) & " (" & Me.GetFieldList & ")"
            _query = _query & " SELECT " & Me.GetFieldList
            _query = _query & " FROM " & GGlobal.MOrder.GetTableName(SaleSourceTable)
            _query = _query & " WHERE CompanyCode" & Client.CompanyCode.VBtoSQLEgal
            _query = _query & " AND Client_Code" & Client.Code.VBtoSQLEgal
            _query = _query & " AND OrderDate <=" & ArchiveDate.DateVBtoSQL(GGlobal.GGCI.BaseType)

            _ok = GGlobal.GGCI.ExecuteQuery(_query)

            ' Copied rows are found by InternalStatus equal to the source table value; they are
            ' switched to the destination value and get InsertDate set to now. The statement is
            ' keyed on InternalStatus only, so it applies to every destination row still carrying
            ' the source value, not only this client's rows. Unlike AddNewIntoWorkTable, the value
            ' is replaced rather than increased.
            _query = "UPDATE " & GGlobal.MOrder.GetTableName(SaleDestinationTable)
            _query = _query & " SET InsertDate=" & GBasic.GBDate.DateVBtoSQL(Now(), GGlobal.GGCI.BaseType)
            _query = _query & ",InternalStatus=" & SaleDestinationTable
            _query = _query & " WHERE InternalStatus=" & SaleSourceTable

            If _ok Then _ok = GGlobal.GGCI.ExecuteQuery(_query)
        End If

        ' Settlements are moved only after the order rows are in place in the destination table.
        If _ok Then
            'Transfer SO and Cash settlements 
            _ok = GGlobal.MSOOrder.TransferAllFromClient(Client, SaleSourceTable, SaleDestinationTable, ArchiveDate, False)
        End If

        ' The dated overload repeats the client and OrderDate <= ArchiveDate conditions, so it
        ' deletes the same rows the INSERT selected.
        If _ok Then
            'Delete orders from old table
            _ok = Me.DeleteAllFromClient(Client, SaleSourceTable, ArchiveDate, False)
        End If

        'End transaction
        If GCommit Then
            GGlobal.GGCI.EndTransaction(_ok)
        End If

        Return _ok
    End Function

    'Delete All order from a client
    Public Function DeleteAllFromClient(ByVal Client As GClient, ByVal OldWorkTable As EOrderWorkTable, ByVal GCommit As Boolean) As Boolean
        ' Deletes every order of the client from the table, whatever its date. The two overloads
        ' differ only by the ArchiveDate argument, so passing a date selects the dated version.
        Dim _ok As Boolean = True
        Dim _query As String

        _query = "DELETE FROM " & GetTableName(OldWorkTable)
        _query = _query & " WHERE CompanyCode" & Client.CompanyCode.VBtoSQLEgal
        _query = _query & " AND Client_Code" & Client.Code.VBtoSQLEgal

        'Begin transaction
        If GCommit Then
            _ok = GGlobal.GGCI.BeginTransaction()
        End If

        If _ok Then _ok = GGlobal.GGCI.ExecuteQuery(_query)

        'End transaction
        If GCommit Then
            GGlobal.GGCI.EndTransaction(_ok)
        End If

        Return _ok
    End Function

    'Delete All order from a client with order date <= ArchiveDate 
    Public Function DeleteAllFromClient(ByVal Client As GClient, ByVal OldWorkTable As EOrderWorkTable, ByVal ArchiveDate As GBasic.GBDate, ByVal GCommit As Boolean) As Boolean
        ' Deletes the client's orders dated on or before ArchiveDate. Later orders stay in the
        ' table.
        Dim _ok As Boolean = True
        Dim _query As String

        _query = "DELETE FROM " & GetTableName(OldWorkTable)
        _query = _query & " WHERE CompanyCode" & Client.CompanyCode.VBtoSQLEgal
        _query = _query & " AND Client_Code" & Client.Code.VBtoSQLEgal
        _query = _query & " AND OrderDate <= " & ArchiveDate.DateVBtoSQL(GGlobal.GGCI.BaseType)

        'Begin transaction
        If GCommit Then
            _ok = GGlobal.GGCI.BeginTransaction()
        End If

        If _ok Then _ok = GGlobal.GGCI.ExecuteQuery(_query)

        'End transaction
        If GCommit Then
            GGlobal.GGCI.EndTransaction(_ok)
        End If

        Return _ok
    End Function

#End Region

#Region "Delete Order"

    'Delete all objects of an order
    Public Function DeleteAllOrder(ByRef Order As GOrder, ByRef GCommit As Boolean) As Boolean
        ' Deletes an order together with the objects attached to it. The dependent SO objects go
        ' first and the order row last, so a failure in the SO step leaves the order in place.
        ' With GCommit True, both steps share one transaction.
        Dim _ok As Boolean = True

        If GCommit Then _ok = GGlobal.GGCI.BeginTransaction()

        'Delete all SO objects
        If _ok Then _ok = Me.DeleteAllSOOrder(Order, False)

        'Delete order
        If _ok Then _ok = Delete(Order, False)

        If GCommit Then GGlobal.GGCI.EndTransaction(_ok)

        Return _ok
    End Function

    'Delete all SO objects
    Public Function DeleteAllSOOrder(ByRef Order As GOrder, ByRef GCommit As Boolean) As Boolean
        ' Deletes the order's MSMIOrder objects, then its MSOOrder objects, the second only if the
        ' first succeeded. Passing False keeps both inside the transaction opened here or by
        ' DeleteAllOrder.
        Dim _ok As Boolean = True

        If GCommit Then _ok = GGlobal.GGCI.BeginTransaction()

        'Delete SO MIClient
        If _ok Then _ok = GGlobal.MSMIOrder.DeleteAllFromOrder(Order, False)

        'Delete SO payments
        If _ok Then _ok = GGlobal.MSOOrder.DeleteAllFromOrder(Order, False)

        If GCommit Then GGlobal.GGCI.EndTransaction(_ok)

        Return _ok
    End Function

#End Region

    ''' <summary>
    ''' Calcul du montant des orders d'un client
    ''' </summary>
    ''' <param name="Client">Client</param>
    ''' <param name="Edited">Oui si les factures à calculer sont dans EditOrder. Non s'ils sont dans CurrentOrder.</param>
    ''' <param name="Amount">Valeur du débit en DB pour le client</param>
    ''' <returns>true si aucune erreur. False en cas de probleme.</returns>
    ''' <remarks></remarks>
    Public Function GetOrderTotal(ByVal Client As GClient, ByVal Edited As Boolean, ByRef Amount As GBasic.GBDouble) As Boolean
        ' Amount is created if it is Nothing, then reset to 0. SUM over no rows returns NULL,
        ' which leaves it at 0. Rows are selected by the client's company and code, and quotes
        ' are included.
        If Amount Is Nothing Then Amount = New GBasic.GBDouble()
        ' Reset before the query, so a failed query returns False with Amount still at 0.
        Amount.Value = 0

        'Exécution de la requete sql
        Dim _query As String = "SELECT SUM(TotalAmount)" & " FROM " & IIf(Edited = True, GGlobal.GGCI.GetOrderTableName(EOrderWorkTable.EOWTEdit), GGlobal.GGCI.GetOrderTableName(EOrderWorkTable.EOWTCurrent))

        _query += " WHERE Client_Code" & Client.Code.VBtoSQLEgal()
        _query += " AND CompanyCode" & Client.CompanyCode.VBtoSQLEgal()

        'Création du résultset
        Dim _dataTable As New DataTable()
        ' The query fills a DataTable, and its boolean result is what the method returns, whether
        ' or not a sum was found.
        Dim _ok As Boolean = GGlobal.GGCI.ExecuteQueryWithResultNoNbr(_query, _dataTable)
        ' Both guards are needed. The Rows.Count test covers a table left empty, and the DBNull
        ' test covers a client with no orders. Example: orders of 10.5 and 4.5 give Amount 15.
        If (_dataTable.Rows.Count > 0) AndAlso (Not TypeOf (_dataTable.Rows(0)(0)) Is DBNull) Then
            Amount.Value = CDbl(_dataTable.Rows(0)(0))
        End If

        Return _ok
    End Function

    ''' <summary>
    ''' Passes the five list-code fields through GGlobal.SetListCode before an INSERT or UPDATE, so
    ''' both write paths store the codes in the same form.
    ''' </summary>
    Private Sub SetAllListCodes(ByRef Order As GOrder)
        GGlobal.SetListCode(Order.OrderSource_ListCode)
        GGlobal.SetListCode(Order.Country_ListCode)
        GGlobal.SetListCode(Order.Status_ListCode)
        GGlobal.SetListCode(Order.CancelReason_ListCode)
        GGlobal.SetListCode(Order.SaleCashDeskModel)
    End Sub

    ''' <summary>
    ''' Gives the order and payment table names for a status. A value other than Pending or Closed
    ''' leaves both outputs as they were.
    ''' </summary>
    Private Sub GetTableNames(ByVal sStatus As GMOrder.StatusEnum, ByRef order As String, ByRef orderPayment As String)
        Select Case sStatus
            Case GMOrder.StatusEnum.Pending
                order = "CurrentOrder"
                orderPayment = "CurrentPaymentOrder"
            Case GMOrder.StatusEnum.Closed
                order = "EditOrder"
                orderPayment = "EncashPaymentOrder"
        End Select
    End Sub


    ''' <summary>
    ''' Each member's position is the message number passed to GGlobal.MMessage.FindMessage for this
    ''' class's domain. Inserting, removing or reordering members changes which text every later
    ''' member shows, so new entries belong at the end.
    ''' </summary>
    Private Enum LocalizationEnum
        EPendingStatus
        EClosedStatus
        ECancelledStatus
        EOrder
        EPayment
        EColumnStatus
        EColumnType
        EColumnOrderDate
        EColumnOrderCode
        EColumnClientName
        EColumnClientCode
        EColumnExternalReference
        EColumnAmount
        EColumnDeliveryDate
        EColumnLocation
        EColumnRejection
        EColumnB2BCustomer
        EQuote
    End Enum
    ''' <summary>
    ''' Shared, so the shared label methods can call it. The enum converts to its integer for the
    ''' lookup.
    ''' </summary>
    Private Shared Function FindMessage(ByVal localizationNumber As LocalizationEnum) As String
        Return GGlobal.MMessage.FindMessage(EGGCDomain.EGGCGMOrder, localizationNumber)
    End Function

    ''' <summary>
    ''' Fills table with one page of up to 50 rows from the orders view, and sets
    ''' filteredObjectsNumber to the number of rows that pass the filters. With no filter at all it
    ''' returns the view's columns and no rows. A negative currentPageNumber returns every filtered
    ''' row at once. Column captions are translated in every case.
    ''' </summary>
    Public Function UpdateOrdersPadTable(ByVal companyCode As GBasic.GBString, _
                                         ByVal filtersFromString As Dictionary(Of String, GBasic.GBString), _
                                         ByVal filtersFromInfoList As Dictionary(Of String, GBasic.GBString), _
                                         ByVal filtersFromTimePeriod As Dictionary(Of String, GBasic.GBTimePeriod), _
                                         ByVal sortDirections As Dictionary(Of String, GBasic.GDeclaration.ESortDirection), _
                                         ByVal currentPageNumber As Integer, _
                                         ByRef table As DataTable, _
                                         ByRef filteredObjectsNumber As Integer) As Boolean

        ' BuildObjectsPadRequest replaces these builders through ByRef. If it returns False they
        ' stay empty, and the paging branch below reads that as a request for all rows.
        Dim selectClause As New System.Text.StringBuilder
        Dim orderByClause As New System.Text.StringBuilder
        Dim reverseOrderByClause As New System.Text.StringBuilder
        Dim whereClause As New System.Text.StringBuilder

        '-----------------------------------
        ' Build ORDER clause for a pad request
        '-----------------------------------
        BuildObjectsPadRequest(companyCode, _
                               filtersFromString, _
                               filtersFromInfoList, _
                               filtersFromTimePeriod, _
                               sortDirections, _
                               selectClause, orderByClause, reverseOrderByClause, whereClause)

        Dim viewTableName As String = GetOrdersViewTableName(companyCode)
        '-----------------------------------
        ' Get the number of filtered objects
        '-----------------------------------
        If ExistAtLeastOneFilter(filtersFromString, _
                                 filtersFromInfoList, _
                                 filtersFromTimePeriod) Then
            ' The count uses the full WHERE clause, so it covers exactly the rows that the page
            ' queries below draw from.
            Dim getFilteredCountClause As New System.Text.StringBuilder("SELECT COUNT(*) FROM " & viewTableName & " ")
            getFilteredCountClause.Append(whereClause.ToString)

            Dim tempTable As DataTable = Nothing
            If GGlobal.GGCI.ExecuteQueryWithResultNoNbr(getFilteredCountClause.ToString, tempTable) Then
                ' If the count query fails, filteredObjectsNumber keeps the value the caller
                ' passed in.
                filteredObjectsNumber = tempTable.Rows(0)(0)
            End If

            '-----------------------------------
            ' Get the number of pages
            '-----------------------------------
            Dim lastPageNumber As Integer = 0
            ' The page count rounds up. 120 rows give 120 \ 50 = 2 with remainder 20, so 3 pages,
            ' and 100 rows give exactly 2. 0 rows still give 1 page, so page 1 stays valid.
            If filteredObjectsNumber = 0 Then
                lastPageNumber = 1
            Else
                If filteredObjectsNumber Mod 50 = 0 Then
                    lastPageNumber = filteredObjectsNumber \ 50
                Else
                    lastPageNumber = filteredObjectsNumber \ 50 + 1
                End If
            End If

            '-----------------------------------
            ' From clause to get requested page
            '-----------------------------------
            Dim fromClause As New System.Text.StringBuilder
            ' Paging is skipped when the caller asks for all rows with a negative page number. It
            ' is also skipped when whereClause is empty, which happens only if
            ' BuildObjectsPadRequest returned early.
            If whereClause.Length = 0 OrElse currentPageNumber < 0 Then
                '-----------------------------------
                ' All pages -> Unactivate paging
                '-----------------------------------
                fromClause.Append(" FROM " & viewTableName)

            ElseIf currentPageNumber = 1 Then
                '-----------------------------------
                ' Request the first page -> special request cause " top with ties" sql extension does not work in this context
                '-----------------------------------
                fromClause.Append(" FROM (")

                ' Page 1 is the first 50 rows in sort order. The subquery is aliased back to the
                ' view name, so the outer SELECT, WHERE and ORDER BY, which qualify columns with
                ' that name, work on it unchanged.
                fromClause.Append("SELECT TOP ")
                fromClause.Append((50).ToString)

                fromClause.Append(" o.* FROM " & viewTableName & " AS o")
                If whereClause.Length > 0 Then
                    Dim correctedWhereClause As New System.Text.StringBuilder(whereClause.ToString)
                    ' Inside the subquery the view is aliased o, so each viewTableName. qualifier
                    ' in the copied clause is rewritten to o. to bind to that alias.
                    correctedWhereClause.Replace(viewTableName & ".", "o.")
                    fromClause.Append(correctedWhereClause.ToString)
                End If

                Dim correctedOrderByClause As New System.Text.StringBuilder(orderByClause.ToString)
                correctedOrderByClause.Replace(viewTableName & ".", "o.")
                fromClause.Append(correctedOrderByClause.ToString)

                fromClause.Append(") AS " & viewTableName)

            ElseIf currentPageNumber = lastPageNumber Then
                '-----------------------------------
                ' Request the last page -> special request cause " top with ties" sql extension does not work in this context
                '-----------------------------------
                Dim remainingObjectsNumber As Integer = filteredObjectsNumber - (lastPageNumber - 1) * 50
                ' A remainder of 0 is treated as a full page of 50.
                If remainingObjectsNumber = 0 Then remainingObjectsNumber = 50

                ' The last page takes only the rows left after the full pages, read from the end
                ' in reverse order. Example: 120 rows give 3 pages and 120 - 2 * 50 = 20 rows, the
                ' last 20, while 100 rows give 2 pages and 50 rows. The outer ORDER BY puts them
                ' back in forward order.
                fromClause.Append(" FROM (")

                fromClause.Append("SELECT TOP ")
                fromClause.Append(remainingObjectsNumber.ToString)

                fromClause.Append(" o.* FROM " & viewTableName & " AS o")
                If whereClause.Length > 0 Then
                    Dim correctedWhereClause As New System.Text.StringBuilder(whereClause.ToString)
                    correctedWhereClause.Replace(viewTableName & ".", "o.")
                    fromClause.Append(correctedWhereClause.ToString)
                End If

                Dim correctedReverseOrderByClause As New System.Text.StringBuilder(reverseOrderByClause.ToString)
                correctedReverseOrderByClause.Replace(viewTableName & ".", "o.")
                fromClause.Append(correctedReverseOrderByClause.ToString)

                fromClause.Append(") AS " & viewTableName)

            Else
                ' Middle pages use two nested TOP queries and count from whichever end is nearer.
                ' lastPageNumber / 2 is a real division: with 7 pages the midpoint is 3.5, so
                ' pages 4 to 6 count from the end and pages 2 and 3 from the start.
                If currentPageNumber > (lastPageNumber / 2) Then
                    '-----------------------------------
                    ' Request a middle page close to the end -> special request cause " top with ties" sql extension does not work in this context
                    '-----------------------------------
                    Dim remainingObjectsNumber As Integer = filteredObjectsNumber - (currentPageNumber - 1) * 50

                    ' Example near the end: 320 rows, page 5. The inner query takes the last 320 -
                    ' 4 * 50 = 120 rows, positions 320 down to 201, in reverse order. The middle
                    ' query reads them forward and keeps the first 50, positions 201 to 250, which
                    ' is page 5.
                    fromClause.Append(" FROM (")

                    ' Top 50
                    fromClause.Append("SELECT TOP ")
                    fromClause.Append(50)

                    fromClause.Append(" o1.* FROM (" & "SELECT TOP ")
                    fromClause.Append(remainingObjectsNumber.ToString)

                    fromClause.Append(" o2.* FROM " & viewTableName & " AS o2")
                    If whereClause.Length > 0 Then
                        Dim correctedWhereClause As New System.Text.StringBuilder(whereClause.ToString)
                        correctedWhereClause.Replace(viewTableName & ".", "o2.")
                        fromClause.Append(correctedWhereClause.ToString)
                    End If

                    Dim correctedReverseOrderByClause As New System.Text.StringBuilder(reverseOrderByClause.ToString)
                    correctedReverseOrderByClause.Replace(viewTableName & ".", "o2.")
                    fromClause.Append(correctedReverseOrderByClause.ToString)

                    ' The middle alias o1 needs its own copies of the WHERE and ORDER BY, with
                    ' viewTableName. rewritten to o1., just as the inner copies use o2.
                    fromClause.Append(") AS o1 ")

                    If whereClause.Length > 0 Then
                        Dim correctedWhereClause As New System.Text.StringBuilder(whereClause.ToString)
                        correctedWhereClause.Replace(viewTableName & ".", "o1.")
                        fromClause.Append(correctedWhereClause.ToString)
                    End If

                    Dim correctedOrderByClause As New System.Text.StringBuilder(orderByClause.ToString)
                    correctedOrderByClause.Replace(viewTableName & ".", "o1.")
                    fromClause.Append(correctedOrderByClause.ToString)

                    fromClause.Append(") AS " & viewTableName)
                Else
                    '-----------------------------------
                    ' Request a middle page close to the beginning -> special request cause " top with ties" sql extension does not work in this context
                    '-----------------------------------
                    Dim remainingObjectsNumber As Integer = currentPageNumber * 50

                    ' Example near the start: page 3. The inner query takes the first 3 * 50 = 150
                    ' rows in forward order. The middle query reads them in reverse and keeps 50,
                    ' positions 150 down to 101, and the outer ORDER BY returns them as positions
                    ' 101 to 150.
                    fromClause.Append(" FROM (")

                    ' Top 50
                    fromClause.Append("SELECT TOP ")
                    fromClause.Append(50)

                    fromClause.Append(" o1.* FROM (" & "SELECT TOP ")
                    fromClause.Append(remainingObjectsNumber.ToString)

                    fromClause.Append(" o2.* FROM " & viewTableName & " AS o2")
                    If whereClause.Length > 0 Then
                        Dim correctedWhereClause As New System.Text.StringBuilder(whereClause.ToString)
                        correctedWhereClause.Replace(viewTableName & ".", "o2.")
                        fromClause.Append(correctedWhereClause.ToString)
                    End If

                    Dim correctedOrderByClause As New System.Text.StringBuilder(orderByClause.ToString)
                    correctedOrderByClause.Replace(viewTableName & ".", "o2.")
                    fromClause.Append(correctedOrderByClause.ToString)

                    fromClause.Append(") AS o1 ")

                    If whereClause.Length > 0 Then
                        Dim correctedWhereClause As New System.Text.StringBuilder(whereClause.ToString)
                        correctedWhereClause.Replace(viewTableName & ".", "o1.")
                        fromClause.Append(correctedWhereClause.ToString)
                    End If

                    Dim correctedReverseOrderByClause As New System.Text.StringBuilder(reverseOrderByClause.ToString)
                    correctedReverseOrderByClause.Replace(viewTableName & ".", "o1.")
                    fromClause.Append(correctedReverseOrderByClause.ToString)

                    fromClause.Append(") AS " & viewTableName)
                End If
            End If

            '-----------------------------------
            ' Request the pad
            '-----------------------------------
            If Not GGlobal.GGCI.ExecuteQueryWithResultNoNbr(selectClause.ToString & fromClause.ToString & whereClause.ToString & orderByClause.ToString, table) Then
                ' Whichever FROM was built is wrapped with the full SELECT, WHERE and ORDER BY, so
                ' every branch returns its rows in the same forward order.
                Return False
            End If

        Else
            '-----------------------------------
            ' No filter; return empty table
            '-----------------------------------
            filteredObjectsNumber = 0
            ' WHERE 1=2 matches nothing, so the query yields an empty table that still has the
            ' SELECT columns, which the caption loop below needs.
            Dim emptyResultclause As String = selectClause.ToString & " FROM " & viewTableName & " WHERE 1=2"
            If Not GGlobal.GGCI.ExecuteQueryWithResultNoNbr(emptyResultclause, table) Then
                Return False
            End If
        End If

        '-----------------------------------
        ' Translate the column titles
        '-----------------------------------
        For Each column As DataColumn In table.Columns
            ' Captions are set for the 13 columns of the SELECT list. Id and OrderCode both
            ' receive the order-code caption.
            Select Case column.ColumnName
                Case "Id" : column.Caption = FindMessage(LocalizationEnum.EColumnOrderCode)
                Case "StatusLabel" : column.Caption = FindMessage(LocalizationEnum.EColumnStatus)
                Case "ClientName" : column.Caption = FindMessage(LocalizationEnum.EColumnClientName)
                Case "ClientCode" : column.Caption = FindMessage(LocalizationEnum.EColumnClientCode)
                Case "B2BCustomerLabel" : column.Caption = FindMessage(LocalizationEnum.EColumnB2BCustomer)
                Case "TypeLabel" : column.Caption = FindMessage(LocalizationEnum.EColumnType)
                Case "OrderDate" : column.Caption = FindMessage(LocalizationEnum.EColumnOrderDate)
                Case "OrderCode" : column.Caption = FindMessage(LocalizationEnum.EColumnOrderCode)
                Case "ExternalReference" : column.Caption = FindMessage(LocalizationEnum.EColumnExternalReference)
                Case "DeliveryDate" : column.Caption = FindMessage(LocalizationEnum.EColumnDeliveryDate)
                Case "LocationLabel" : column.Caption = FindMessage(LocalizationEnum.EColumnLocation)
                Case "RejectionLabel" : column.Caption = FindMessage(LocalizationEnum.EColumnRejection)
                Case "Amount" : column.Caption = FindMessage(LocalizationEnum.EColumnAmount)
            End Select
        Next column

        Return True
    End Function

    ''' <summary>
    ''' Returns the status label
    ''' </summary>
    ''' <param name="status">the status</param>
    ''' <returns>The status label</returns>
    ''' <remarks></remarks>
    Public Shared Function GetStatusLabel(ByVal status As StatusEnum) As String
        ' Returns the localized text for a status, or Nothing for a value outside the enum.
        ' CreateOrdersView and UpdateOrdersTableForB2CCustomer write this text into their SQL as a
        ' literal.
        Select Case status
            Case StatusEnum.Pending
                Return FindMessage(LocalizationEnum.EPendingStatus)
            Case StatusEnum.Closed
                Return FindMessage(LocalizationEnum.EClosedStatus)
        End Select

        Return Nothing
    End Function

    ''' <summary>
    ''' Returns the type label
    ''' </summary>
    ''' <param name="type">the type</param>
    ''' <returns>The type label</returns>
    ''' <remarks></remarks>
    Public Shared Function GetTypeLabel(ByVal type As TypeEnum) As String
        ' Follows the same pattern for types and returns Nothing for an unknown value.
        Select Case type
            Case TypeEnum.Order
                Return FindMessage(LocalizationEnum.EOrder)
            Case TypeEnum.OrderPayment
                Return FindMessage(LocalizationEnum.EPayment)
            Case TypeEnum.Quote
                Return FindMessage(LocalizationEnum.EQuote)
        End Select

        Return Nothing
    End Function

    ''' <summary>
    ''' Decides whether CreateOrdersView may skip rebuilding the view. A failed probe means the view
    ''' is missing, and the method returns False. A successful probe returns True only when
    ''' CreateViewDone is already set. The first success sets the flag but still returns False, so
    ''' each process rebuilds the view once and reuses it afterwards.
    ''' </summary>
    Private Function TestView(ByVal CompanyCode As GBasic.GBString) As Boolean
        Dim _table As DataTable = Nothing
        Dim _query As String = _
            "SELECT TOP 1 * " & _
            "FROM " & Me.GetOrdersViewTableName(CompanyCode)

        If GGlobal.GGCI.ExecuteQueryWithResultNoNbr(_query, _table) Then
            'View exists and was already checked -> Return True
            If GMOrder.CreateViewDone Then Return True
            GMOrder.CreateViewDone = True
        End If

        'The view must be created
        Return False
    End Function

    ''' <summary>
    ''' Builds the per-company view behind the order list. For each of Pending and Closed, six
    ''' SELECTs joined by UNION cover orders, quotes and payments of external and physical clients,
    ''' twelve in all. Because UNION matches columns by position, every SELECT must yield the same
    ''' 18 columns in the same order. Unless TestView reports the view ready, it is dropped and
    ''' created again. Status and type labels are written in as literals, so they show the language
    ''' current when the view was created.
    ''' </summary>
    Private Function CreateOrdersView(ByVal companyCode As GBasic.GBString, _
                                      ByVal filtersFromInfoList As Dictionary(Of String, GBasic.GBString)) As Boolean
        ' Sets the order of the two status groups in the UNION. Each branch below picks its table
        ' with a Closed-or-other test, so a new status would need its own table choices there.
        Dim allStatus As StatusEnum() = _
            New StatusEnum() {StatusEnum.Pending, StatusEnum.Closed}

        ' Test orders view
        If TestView(companyCode) Then Return True

        Dim regionalInfo As CultureInfo = New CultureInfo(CultureInfo.CurrentCulture.Name, True)
        Dim dateInfos As DateTimeFormatInfo = regionalInfo.DateTimeFormat
        Dim dateFormat As String = dateInfos.ShortDatePattern

        ' Then create the view
        Dim startDate As New GBasic.GBDate()
        startDate.SetDateNull()

        Dim unionClause As New StringBuilder()
        ' The company record is read once for all branches and only chooses the B2BCustomerLabel
        ' format. It is looked up from the global GD.CompanyCode, and when it is Nothing the
        ' label-first format is used.
        Dim _company As GData.GCompany = GData.GDataProxy.GetCompany(UpgradeSupport.GDataGDGlobal_definst.GD.CompanyCode)
        For Each status As StatusEnum In allStatus
            ' Status groups are separated by UNION. Each group is wrapped in parentheses, opened
            ' here and closed after its last payment branch.
            If unionClause.Length > 0 Then unionClause.Append(" UNION ")
            unionClause.Append("(")

            'Clause to fetch all External client orders into the view
            unionClause.Append("(")

            unionClause.Append("SELECT ")
            ' Every row of this group gets the same StatusLabel literal, because the status
            ' follows from which table is read, not from a column.
            unionClause.Append(GBasic.GBString.VBtoSQL(GMOrder.GetStatusLabel(status)) & " AS StatusLabel")
            unionClause.Append(", B.Code As B2BCustomer")

            ' Example with code C1 and label Shop: the name ordering gives 'C1 Shop' and the other
            ' format gives 'Shop (C1)'. LTRIM and RTRIM strip padding first.
            If (_company IsNot Nothing) AndAlso (_company.B2BOrderBy = GData.GDeclaration.EOrderContractCustomer.ECCName) Then
                unionClause.Append(", LTRIM(RTRIM(B.Code)) + ' ' + LTRIM(RTRIM(B.Label)) As B2BCustomerLabel")
            Else
                unionClause.Append(", LTRIM(RTRIM(B.Label)) + ' (' + LTRIM(RTRIM(B.Code)) + ')' As B2BCustomerLabel")
            End If
            unionClause.Append(", " & GBasic.GBString.VBtoSQL(GMOrder.GetTypeLabel(TypeEnum.Order)) & " AS TypeLabel")
            unionClause.Append(", O.OrderDate AS OrderDate, O.Code AS OrderCode")
            ' The Id starts as a literal here. FormatId joins the type name, the status name and
            ' two fragments that close the literal and append RTRIM(O.CompanyCode) and
            ' RTRIM(O.Code). The column therefore holds fixed type and status text followed by
            ' each row's trimmed company and code. Type and status keep Ids apart across the
            ' twelve branches, and GetObjectsPadPage finds a row by this Id.
            unionClause.Append(", '" & _
                               GBasic.GGBasic.FormatId(New GBasic.GBString(TypeEnum.Order.ToString), _
                                                New GBasic.GBString(status.ToString), _
                                                New GBasic.GBString("' + RTRIM(O.CompanyCode) + '"), _
                                                New GBasic.GBString("' + RTRIM(O.Code)")) & " AS Id")
            ' ClientName is built from C.Name and C.Surname through the driver-specific null
            ' replacement of SQLConverter, so the same expression serves each database type.
            unionClause.Append(", " & UpgradeSupport.GBasicGBGlobal_definst.GB.SQLConverter.GReplaceNull(GGlobal.GGCI.BaseType, "LTRIM(RTRIM(C.Surname))", "ClientName", "LTRIM(RTRIM(C.Name)) + ' ' + ", " "))
            unionClause.Append(", C.Code AS ClientCode, O.ExternalRef AS ExternalReference")
            ' Amount is display text: TotalAmount formatted with the currency's R.Format,
            ' converted to a string and followed by R.CodeAlpha. DecimalAmount, next, carries the
            ' raw number, which sorting and the page lookup use.
            unionClause.Append(", " & UpgradeSupport.GBasicGBGlobal_definst.GB.SQLConverter.GCStr(GGlobal.GGCI.BaseType, UpgradeSupport.GBasicGBGlobal_definst.GB.SQLConverter.GFormatDouble(GGlobal.GGCI.BaseType, "O.TotalAmount", UpgradeSupport.GBasicGBGlobal_definst.GB.SQLConverter.GTrim(GGlobal.GGCI.BaseType, "R.Format"))) & " + R.CodeAlpha AS Amount")
            unionClause.Append(", O.TotalAmount AS DecimalAmount")
            unionClause.Append(", O.CompanyCode, " & UpgradeSupport.GBasicGBGlobal_definst.GB.SQLConverter.GReplaceDateNullByNull(GGlobal.GGCI.BaseType, "O.ExpectedSaleDate", "DeliveryDate"))
            unionClause.Append(", S.Code AS Location, S.Label AS LocationLabel")

            If Not GGlobal.GGCI.InfoListItemIsEmpty(GGlobal.GGCI.CConfig.OrderStatusList) Then
                '-----------------------------------
                ' There is at least a status with specific label in config
                '-----------------------------------
                unionClause.Append(", I.Code AS Rejection, I.Label AS RejectionLabel")

                unionClause.Append(" FROM ")
                ' Closed reads the edit table and Pending reads the current table.
                unionClause.Append(GGlobal.GGCI.GetOrderTableName(IIf(status = StatusEnum.Closed, EOrderWorkTable.EOWTEdit, EOrderWorkTable.EOWTCurrent)))
                unionClause.Append(" AS O, Client AS C, tmpInfoLabel AS I, tmpInfoLabel AS S, tmpCurrency AS R, tmpCodeLabel AS B")

                unionClause.Append(" WHERE I.InfoType=" & GBasic.GDeclaration.EConfigInfos.ECIStatus)
                unionClause.Append(" AND ((O.CompanyCode=I.CompanyCode")
                unionClause.Append(" AND O.Status_ListCode=I.Code AND I.InfoList_Code" & GGlobal.GGCI.CConfig.OrderStatusList.VBtoSQLEgal & ")")
                ' A status entry may belong to the order's own company, or have a blank company
                ' code and apply to all companies. Both forms are accepted.
                unionClause.Append(" OR (RTRIM(I.CompanyCode)=''")
                unionClause.Append(" AND O.Status_ListCode=I.Code AND I.InfoList_Code" & GGlobal.GGCI.CConfig.OrderStatusList.VBtoSQLEgal & "))")
                unionClause.Append(" AND O.CompanyCode" & companyCode.VBtoSQLEgal)
            Else
                '-----------------------------------
                ' Any status in config
                '-----------------------------------
                unionClause.Append(", NULL AS Rejection, NULL AS RejectionLabel")

                unionClause.Append(" FROM ")
                unionClause.Append(GGlobal.GGCI.GetOrderTableName(IIf(status = StatusEnum.Closed, EOrderWorkTable.EOWTEdit, EOrderWorkTable.EOWTCurrent)))
                unionClause.Append(" AS O, Client AS C, tmpInfoLabel AS S, tmpCurrency AS R, tmpCodeLabel AS B")

                ' Without I, the WHERE starts directly with the company filter, so the conditions
                ' appended next can all begin with AND.
                unionClause.Append(" WHERE O.CompanyCode" & companyCode.VBtoSQLEgal)
            End If

            unionClause.Append(" AND O.CompanyCode=C.CompanyCode AND O.Client_Code=C.Code")
            ' Order branches join only currency rows with a blank company code, while the payment
            ' branches join each payment's own currency.
            unionClause.Append(" AND RTRIM(R.CompanyCode)=''")
            unionClause.Append(" AND S.InfoType=" & GBasic.GDeclaration.EConfigInfos.ECICashDeskModel)
            ' Location is the cash desk model entry, either company-specific or shared. Orders
            ' sent home store '*' as SaleCashDeskModel, so they appear in the view only when
            ' tmpInfoLabel has a cash desk model entry with that code.
            unionClause.Append(" AND ((O.CompanyCode=S.CompanyCode AND O.SaleCashDeskModel=S.Code)")
            unionClause.Append(" OR (RTRIM(S.CompanyCode)='' AND O.SaleCashDeskModel=S.Code))")
            ' An external client has both contract customer columns set. B is then joined on them
            ' to supply the B2B code and label.
            unionClause.Append(" AND NOT C.ContractCustomer_CompanyCode IS NULL AND NOT C.ContractCustomer_Code IS NULL")
            unionClause.Append(" AND C.ContractCustomer_CompanyCode = B.CompanyCode AND C.ContractCustomer_Code = B.Code")
            ' IsQuote false keeps quotes out of the order branches. The quote branches below use
            ' true.
            unionClause.Append(" AND O.IsQuote=" & New GBasic.GBBoolean(False).VBtoSQL(GGlobal.GGCI.BaseType))

            'Close the subclause
            unionClause.Append(")")

            '---------------------------------
            'Clause to fetch all Physical client orders into the view
            '---------------------------------
            unionClause.Append(" UNION ")

            unionClause.Append("(")

            unionClause.Append("SELECT ")
            unionClause.Append(GBasic.GBString.VBtoSQL(GMOrder.GetStatusLabel(status)) & " AS StatusLabel")
            ' Physical branches fill the B2B columns with empty strings to keep the column layout.
            unionClause.Append(", '' As B2BCustomer, '' AS B2BCustomerLabel")
            unionClause.Append(", " & GBasic.GBString.VBtoSQL(GMOrder.GetTypeLabel(TypeEnum.Order)) & " AS TypeLabel")
            unionClause.Append(", O.OrderDate AS OrderDate, O.Code AS OrderCode")
            unionClause.Append(", '" & _
                               GBasic.GGBasic.FormatId(New GBasic.GBString(TypeEnum.Order.ToString), _
                                                New GBasic.GBString(status.ToString), _
                                                New GBasic.GBString("' + RTRIM(O.CompanyCode) + '"), _
                                                New GBasic.GBString("' + RTRIM(O.Code)")) & " AS Id")
            unionClause.Append(", " & UpgradeSupport.GBasicGBGlobal_definst.GB.SQLConverter.GReplaceNull(GGlobal.GGCI.BaseType, "LTRIM(RTRIM(C.Surname))", "ClientName", "LTRIM(RTRIM(C.Name)) + ' ' + ", " "))
            unionClause.Append(", C.Code AS ClientCode, O.ExternalRef AS ExternalReference")
            unionClause.Append(", " & UpgradeSupport.GBasicGBGlobal_definst.GB.SQLConverter.GCStr(GGlobal.GGCI.BaseType, UpgradeSupport.GBasicGBGlobal_definst.GB.SQLConverter.GFormatDouble(GGlobal.GGCI.BaseType, "O.TotalAmount", UpgradeSupport.GBasicGBGlobal_definst.GB.SQLConverter.GTrim(GGlobal.GGCI.BaseType, "R.Format"))) & " + R.CodeAlpha AS Amount")
            unionClause.Append(", O.TotalAmount AS DecimalAmount")
            unionClause.Append(", O.CompanyCode, " & UpgradeSupport.GBasicGBGlobal_definst.GB.SQLConverter.GReplaceDateNullByNull(GGlobal.GGCI.BaseType, "O.ExpectedSaleDate", "DeliveryDate"))
            unionClause.Append(", S.Code AS Location, S.Label AS LocationLabel")

            If Not GGlobal.GGCI.InfoListItemIsEmpty(GGlobal.GGCI.CConfig.OrderStatusList) Then
                '-----------------------------------
                ' There is at least a status with specific label in config
                '-----------------------------------
                unionClause.Append(", I.Code AS Rejection, I.Label AS RejectionLabel")

                unionClause.Append(" FROM ")
                unionClause.Append(GGlobal.GGCI.GetOrderTableName(IIf(status = StatusEnum.Closed, EOrderWorkTable.EOWTEdit, EOrderWorkTable.EOWTCurrent)))
                unionClause.Append(" AS O, Client AS C, tmpInfoLabel AS I, tmpInfoLabel AS S, tmpCurrency AS R, tmpCodeLabel AS B")

                unionClause.Append(" WHERE I.InfoType=" & GBasic.GDeclaration.EConfigInfos.ECIStatus)
                unionClause.Append(" AND ((O.CompanyCode=I.CompanyCode")
                unionClause.Append(" AND O.Status_ListCode=I.Code AND I.InfoList_Code" & GGlobal.GGCI.CConfig.OrderStatusList.VBtoSQLEgal & ")")
                unionClause.Append(" OR (RTRIM(I.CompanyCode)=''")
                unionClause.Append(" AND O.Status_ListCode=I.Code AND I.InfoList_Code" & GGlobal.GGCI.CConfig.OrderStatusList.VBtoSQLEgal & "))")
                unionClause.Append(" AND O.CompanyCode" & companyCode.VBtoSQLEgal)
            Else
                '-----------------------------------
                ' Any status in config
                '-----------------------------------
                unionClause.Append(", NULL AS Rejection, NULL AS RejectionLabel")

                unionClause.Append(" FROM ")
                unionClause.Append(GGlobal.GGCI.GetOrderTableName(IIf(status = StatusEnum.Closed, EOrderWorkTable.EOWTEdit, EOrderWorkTable.EOWTCurrent)))
                unionClause.Append(" AS O, Client AS C, tmpInfoLabel AS S, tmpCurrency AS R, tmpCodeLabel AS B")

                unionClause.Append(" WHERE O.CompanyCode" & companyCode.VBtoSQLEgal)
            End If

            unionClause.Append(" AND O.CompanyCode=C.CompanyCode AND O.Client_Code=C.Code")
            unionClause.Append(" AND RTRIM(R.CompanyCode)=''")
            unionClause.Append(" AND S.InfoType=" & GBasic.GDeclaration.EConfigInfos.ECICashDeskModel)
            unionClause.Append(" AND ((O.CompanyCode=S.CompanyCode AND O.SaleCashDeskModel=S.Code)")
            unionClause.Append(" OR (RTRIM(S.CompanyCode)='' AND O.SaleCashDeskModel=S.Code))")
            ' Physical clients have both contract customer columns NULL. tmpCodeLabel is still
            ' joined, limited to its row with blank company and code, so these branches return
            ' rows only when such a row exists.
            unionClause.Append(" AND C.ContractCustomer_CompanyCode IS NULL AND C.ContractCustomer_Code IS NULL AND B.CompanyCode='' AND B.Code=''")
            unionClause.Append(" AND O.IsQuote=" & New GBasic.GBBoolean(False).VBtoSQL(GGlobal.GGCI.BaseType))

            'Close the subclause
            unionClause.Append(")")

            'Clause to fetch all External quotes into the view
            unionClause.Append(" UNION ")

            unionClause.Append("(")
            unionClause.Append("SELECT ")
            unionClause.Append(GBasic.GBString.VBtoSQL(GMOrder.GetStatusLabel(status)) & " AS StatusLabel")
            unionClause.Append(", B.Code As B2BCustomer")
            If (_company IsNot Nothing) AndAlso (_company.B2BOrderBy = GData.GDeclaration.EOrderContractCustomer.ECCName) Then
                unionClause.Append(", LTRIM(RTRIM(B.Code)) + ' ' + LTRIM(RTRIM(B.Label)) As B2BCustomerLabel")
            Else
                unionClause.Append(", LTRIM(RTRIM(B.Label)) + ' (' + LTRIM(RTRIM(B.Code)) + ')' As B2BCustomerLabel")
            End If
            ' The quote branches repeat the order branches with the quote type label and the quote
            ' Id prefix.
            unionClause.Append(", " & GBasic.GBString.VBtoSQL(GMOrder.GetTypeLabel(TypeEnum.Quote)) & " AS TypeLabel")
            unionClause.Append(", O.OrderDate AS OrderDate, O.Code AS OrderCode")
            unionClause.Append(", '" & _
                               GBasic.GGBasic.FormatId(New GBasic.GBString(TypeEnum.Quote.ToString), _
                                                New GBasic.GBString(status.ToString), _
                                                New GBasic.GBString("' + RTRIM(O.CompanyCode) + '"), _
                                                New GBasic.GBString("' + RTRIM(O.Code)")) & " AS Id")
            unionClause.Append(", " & UpgradeSupport.GBasicGBGlobal_definst.GB.SQLConverter.GReplaceNull(GGlobal.GGCI.BaseType, "LTRIM(RTRIM(C.Surname))", "ClientName", "LTRIM(RTRIM(C.Name)) + ' ' + ", " "))
            unionClause.Append(", C.Code AS ClientCode, O.ExternalRef AS ExternalReference")
            unionClause.Append(", " & UpgradeSupport.GBasicGBGlobal_definst.GB.SQLConverter.GCStr(GGlobal.GGCI.BaseType, UpgradeSupport.GBasicGBGlobal_definst.GB.SQLConverter.GFormatDouble(GGlobal.GGCI.BaseType, "O.TotalAmount", UpgradeSupport.GBasicGBGlobal_definst.GB.SQLConverter.GTrim(GGlobal.GGCI.BaseType, "R.Format"))) & " + R.CodeAlpha AS Amount")
            unionClause.Append(", O.TotalAmount AS DecimalAmount")
            unionClause.Append(", O.CompanyCode, " & UpgradeSupport.GBasicGBGlobal_definst.GB.SQLConverter.GReplaceDateNullByNull(GGlobal.GGCI.BaseType, "O.ExpectedSaleDate", "DeliveryDate"))
            unionClause.Append(", S.Code AS Location, S.Label AS LocationLabel")

            If Not GGlobal.GGCI.InfoListItemIsEmpty(GGlobal.GGCI.CConfig.OrderStatusList) Then
                '-----------------------------------
                ' There is at least a status with specific label in config
                '-----------------------------------
                unionClause.Append(", I.Code AS Rejection, I.Label AS RejectionLabel")

                unionClause.Append(" FROM ")
                unionClause.Append(GGlobal.GGCI.GetOrderTableName(IIf(status = StatusEnum.Closed, EOrderWorkTable.EOWTEdit, EOrderWorkTable.EOWTCurrent)))
                unionClause.Append(" AS O, Client AS C, tmpInfoLabel AS I, tmpInfoLabel AS S, tmpCurrency AS R, tmpCodeLabel AS B")

                unionClause.Append(" WHERE I.InfoType=" & GBasic.GDeclaration.EConfigInfos.ECIStatus)
                unionClause.Append(" AND ((O.CompanyCode=I.CompanyCode")
                unionClause.Append(" AND O.Status_ListCode=I.Code AND I.InfoList_Code" & GGlobal.GGCI.CConfig.OrderStatusList.VBtoSQLEgal & ")")
                unionClause.Append(" OR (RTRIM(I.CompanyCode)=''")
                unionClause.Append(" AND O.Status_ListCode=I.Code AND I.InfoList_Code" & GGlobal.GGCI.CConfig.OrderStatusList.VBtoSQLEgal & "))")
                unionClause.Append(" AND O.CompanyCode" & companyCode.VBtoSQLEgal)
            Else
                '-----------------------------------
                ' Any status in config
                '-----------------------------------
                unionClause.Append(", NULL AS Rejection, NULL AS RejectionLabel")

                unionClause.Append(" FROM ")
                unionClause.Append(GGlobal.GGCI.GetOrderTableName(IIf(status = StatusEnum.Closed, EOrderWorkTable.EOWTEdit, EOrderWorkTable.EOWTCurrent)))
                unionClause.Append(" AS O, Client AS C, tmpInfoLabel AS S, tmpCurrency AS R, tmpCodeLabel AS B")

                unionClause.Append(" WHERE O.CompanyCode" & companyCode.VBtoSQLEgal)
            End If

            unionClause.Append(" AND O.CompanyCode=C.CompanyCode AND O.Client_Code=C.Code")
            unionClause.Append(" AND RTRIM(R.CompanyCode)=''")
            unionClause.Append(" AND S.InfoType=" & GBasic.GDeclaration.EConfigInfos.ECICashDeskModel)
            unionClause.Append(" AND ((O.CompanyCode=S.CompanyCode AND O.SaleCashDeskModel=S.Code)")
            unionClause.Append(" OR (RTRIM(S.CompanyCode)='' AND O.SaleCashDeskModel=S.Code))")
            unionClause.Append(" AND NOT C.ContractCustomer_CompanyCode IS NULL AND NOT C.ContractCustomer_Code IS NULL")
            unionClause.Append(" AND C.ContractCustomer_CompanyCode = B.CompanyCode AND C.ContractCustomer_Code = B.Code")
            unionClause.Append(" AND O.IsQuote=" & New GBasic.GBBoolean(True).VBtoSQL(GGlobal.GGCI.BaseType))

            'Close the subclause
            unionClause.Append(")")

            'Clause to fetch all Physical quotes into the view
            unionClause.Append(" UNION ")

            unionClause.Append("(")
            unionClause.Append("SELECT ")
            unionClause.Append(GBasic.GBString.VBtoSQL(GMOrder.GetStatusLabel(status)) & " AS StatusLabel")
            unionClause.Append(", '' As B2BCustomer, '' AS B2BCustomerLabel")
            unionClause.Append(", " & GBasic.GBString.VBtoSQL(GMOrder.GetTypeLabel(TypeEnum.Quote)) & " AS TypeLabel")
            unionClause.Append(", O.OrderDate AS OrderDate, O.Code AS OrderCode")
            unionClause.Append(", '" & _
                               GBasic.GGBasic.FormatId(New GBasic.GBString(TypeEnum.Quote.ToString), _
                                                New GBasic.GBString(status.ToString), _
                                                New GBasic.GBString("' + RTRIM(O.CompanyCode) + '"), _
                                                New GBasic.GBString("' + RTRIM(O.Code)")) & " AS Id")
            unionClause.Append(", " & UpgradeSupport.GBasicGBGlobal_definst.GB.SQLConverter.GReplaceNull(GGlobal.GGCI.BaseType, "LTRIM(RTRIM(C.Surname))", "ClientName", "LTRIM(RTRIM(C.Name)) + ' ' + ", " "))
            unionClause.Append(", C.Code AS ClientCode, O.ExternalRef AS ExternalReference")
            unionClause.Append(", " & UpgradeSupport.GBasicGBGlobal_definst.GB.SQLConverter.GCStr(GGlobal.GGCI.BaseType, UpgradeSupport.GBasicGBGlobal_definst.GB.SQLConverter.GFormatDouble(GGlobal.GGCI.BaseType, "O.TotalAmount", UpgradeSupport.GBasicGBGlobal_definst.GB.SQLConverter.GTrim(GGlobal.GGCI.BaseType, "R.Format"))) & " + R.CodeAlpha AS Amount")
            unionClause.Append(", O.TotalAmount AS DecimalAmount")
            unionClause.Append(", O.CompanyCode, " & UpgradeSupport.GBasicGBGlobal_definst.GB.SQLConverter.GReplaceDateNullByNull(GGlobal.GGCI.BaseType, "O.ExpectedSaleDate", "DeliveryDate"))
            unionClause.Append(", S.Code AS Location, S.Label AS LocationLabel")

            If Not GGlobal.GGCI.InfoListItemIsEmpty(GGlobal.GGCI.CConfig.OrderStatusList) Then
                '-----------------------------------
                ' There is at least a status with specific label in config
                '-----------------------------------
                unionClause.Append(", I.Code AS Rejection, I.Label AS RejectionLabel")

                unionClause.Append(" FROM ")
                unionClause.Append(GGlobal.GGCI.GetOrderTableName(IIf(status = StatusEnum.Closed, EOrderWorkTable.EOWTEdit, EOrderWorkTable.EOWTCurrent)))
                unionClause.Append(" AS O, Client AS C, tmpInfoLabel AS I, tmpInfoLabel AS S, tmpCurrency AS R, tmpCodeLabel AS B")

                unionClause.Append(" WHERE I.InfoType=" & GBasic.GDeclaration.EConfigInfos.ECIStatus)
                unionClause.Append(" AND ((O.CompanyCode=I.CompanyCode")
                unionClause.Append(" AND O.Status_ListCode=I.Code AND I.InfoList_Code" & GGlobal.GGCI.CConfig.OrderStatusList.VBtoSQLEgal & ")")
                unionClause.Append(" OR (RTRIM(I.CompanyCode)=''")
                unionClause.Append(" AND O.Status_ListCode=I.Code AND I.InfoList_Code" & GGlobal.GGCI.CConfig.OrderStatusList.VBtoSQLEgal & "))")
                unionClause.Append(" AND O.CompanyCode" & companyCode.VBtoSQLEgal)
            Else
                '-----------------------------------
                ' Any status in config
                '-----------------------------------
                unionClause.Append(", NULL AS Rejection, NULL AS RejectionLabel")

                unionClause.Append(" FROM ")
                unionClause.Append(GGlobal.GGCI.GetOrderTableName(IIf(status = StatusEnum.Closed, EOrderWorkTable.EOWTEdit, EOrderWorkTable.EOWTCurrent)))
                unionClause.Append(" AS O, Client AS C, tmpInfoLabel AS S, tmpCurrency AS R, tmpCodeLabel AS B")

                unionClause.Append(" WHERE O.CompanyCode" & companyCode.VBtoSQLEgal)
            End If

            unionClause.Append(" AND O.CompanyCode=C.CompanyCode AND O.Client_Code=C.Code")
            unionClause.Append(" AND RTRIM(R.CompanyCode)=''")
            unionClause.Append(" AND S.InfoType=" & GBasic.GDeclaration.EConfigInfos.ECICashDeskModel)
            unionClause.Append(" AND ((O.CompanyCode=S.CompanyCode AND O.SaleCashDeskModel=S.Code)")
            unionClause.Append(" OR (RTRIM(S.CompanyCode)='' AND O.SaleCashDeskModel=S.Code))")
            unionClause.Append(" AND C.ContractCustomer_CompanyCode IS NULL AND C.ContractCustomer_Code IS NULL AND B.CompanyCode='' AND B.Code=''")
            unionClause.Append(" AND O.IsQuote=" & New GBasic.GBBoolean(True).VBtoSQL(GGlobal.GGCI.BaseType))

            'Close the subclause
            unionClause.Append(")")

            'Clause to fetch all external pre orders into the view
            unionClause.Append(" UNION ")

            unionClause.Append("(")
            unionClause.Append("SELECT ")
            unionClause.Append(GBasic.GBString.VBtoSQL(GMOrder.GetStatusLabel(status)) & " AS StatusLabel")
            unionClause.Append(", B.Code As B2BCustomer")
            If (_company IsNot Nothing) AndAlso (_company.B2BOrderBy = GData.GDeclaration.EOrderContractCustomer.ECCName) Then
                unionClause.Append(", LTRIM(RTRIM(B.Code)) + ' ' + LTRIM(RTRIM(B.Label)) As B2BCustomerLabel")
            Else
                unionClause.Append(", LTRIM(RTRIM(B.Label)) + ' (' + LTRIM(RTRIM(B.Code)) + ')' As B2BCustomerLabel")
            End If
            unionClause.Append(", " & GBasic.GBString.VBtoSQL(GMOrder.GetTypeLabel(TypeEnum.OrderPayment)) & " AS TypeLabel")
            ' Payment branches read the payment tables. PaymentDate fills OrderDate, the payment
            ' Code fills OrderCode, and CurrencyAmount fills both amount columns, so payments sort
            ' and filter with orders on the same columns.
            unionClause.Append(", P.PaymentDate AS OrderDate, P.Code AS OrderCode")
            unionClause.Append(", '" & _
                               GBasic.GGBasic.FormatId(New GBasic.GBString(TypeEnum.OrderPayment.ToString), _
                                                New GBasic.GBString(status.ToString), _
                                                New GBasic.GBString("' + RTRIM(P.CompanyCode) + '"), _
                                                New GBasic.GBString("' + RTRIM(P.Code)")) & " AS Id")
            unionClause.Append(", " & UpgradeSupport.GBasicGBGlobal_definst.GB.SQLConverter.GReplaceNull(GGlobal.GGCI.BaseType, "LTRIM(RTRIM(C.Surname))", "ClientName", "LTRIM(RTRIM(C.Name)) + ' ' + ", " "))
            unionClause.Append(", C.Code AS ClientCode, P.ExternalRef AS ExternalReference")
            unionClause.Append(", " & UpgradeSupport.GBasicGBGlobal_definst.GB.SQLConverter.GCStr(GGlobal.GGCI.BaseType, UpgradeSupport.GBasicGBGlobal_definst.GB.SQLConverter.GFormatDouble(GGlobal.GGCI.BaseType, "P.CurrencyAmount", UpgradeSupport.GBasicGBGlobal_definst.GB.SQLConverter.GTrim(GGlobal.GGCI.BaseType, "R.Format"))) & " + R.CodeAlpha AS Amount")
            unionClause.Append(", P.CurrencyAmount AS DecimalAmount")
            ' Payments have no delivery, location or rejection, so those five columns are NULL to
            ' keep the 18-column layout.
            unionClause.Append(", P.CompanyCode, NULL AS DeliveryDate, NULL AS Location, NULL AS LocationLabel, NULL AS Rejection, NULL AS RejectionLabel")

            unionClause.Append(" FROM ")
            ' Closed reads the encashed payment table and Pending reads the current payment table.
            unionClause.Append(GGlobal.GGCI.GetPaymentTableName(IIf(status = StatusEnum.Closed, EPaymentOrderWorkTable.EPOWTEncash, EPaymentOrderWorkTable.EPOWTCurrent)))
            unionClause.Append(" AS P, Client AS C, tmpCurrency AS R, tmpCodeLabel AS B")

            ' Payment branches have no status or cash desk joins, so the configured status list
            ' does not affect them.
            unionClause.Append(" WHERE P.CompanyCode" & companyCode.VBtoSQLEgal)
            unionClause.Append(" AND P.CompanyCode=C.CompanyCode")
            unionClause.Append(" AND P.Client_Code=C.Code")
            unionClause.Append(" AND P.Currency_CompanyCode=R.CompanyCode")
            unionClause.Append(" AND P.CurrencyCode=R.Code")
            unionClause.Append(" AND NOT C.ContractCustomer_CompanyCode IS NULL AND NOT C.ContractCustomer_Code IS NULL")
            unionClause.Append(" AND C.ContractCustomer_CompanyCode = B.CompanyCode AND C.ContractCustomer_Code = B.Code")

            'Close the subclause
            unionClause.Append(")")

            'Clause to fetch all physical pre orders into the view
            unionClause.Append(" UNION ")

            unionClause.Append("(")
            unionClause.Append("SELECT ")
            unionClause.Append(GBasic.GBString.VBtoSQL(GMOrder.GetStatusLabel(status)) & " AS StatusLabel")
            unionClause.Append(", '' As B2BCustomer, '' AS B2BCustomerLabel")
            unionClause.Append(", " & GBasic.GBString.VBtoSQL(GMOrder.GetTypeLabel(TypeEnum.OrderPayment)) & " AS TypeLabel")
            unionClause.Append(", P.PaymentDate AS OrderDate, P.Code AS OrderCode")
            unionClause.Append(", '" & _
                               GBasic.GGBasic.FormatId(New GBasic.GBString(TypeEnum.OrderPayment.ToString), _
                                                New GBasic.GBString(status.ToString), _
                                                New GBasic.GBString("' + RTRIM(P.CompanyCode) + '"), _
                                                New GBasic.GBString("' + RTRIM(P.Code)")) & " AS Id")
            unionClause.Append(", " & UpgradeSupport.GBasicGBGlobal_definst.GB.SQLConverter.GReplaceNull(GGlobal.GGCI.BaseType, "LTRIM(RTRIM(C.Surname))", "ClientName", "LTRIM(RTRIM(C.Name)) + ' ' + ", " "))
            unionClause.Append(", C.Code AS ClientCode, P.ExternalRef AS ExternalReference")
            unionClause.Append(", " & UpgradeSupport.GBasicGBGlobal_definst.GB.SQLConverter.GCStr(GGlobal.GGCI.BaseType, UpgradeSupport.GBasicGBGlobal_definst.GB.SQLConverter.GFormatDouble(GGlobal.GGCI.BaseType, "P.CurrencyAmount", UpgradeSupport.GBasicGBGlobal_definst.GB.SQLConverter.GTrim(GGlobal.GGCI.BaseType, "R.Format"))) & " + R.CodeAlpha AS Amount")
            unionClause.Append(", P.CurrencyAmount AS DecimalAmount")
            unionClause.Append(", P.CompanyCode, NULL AS DeliveryDate, NULL AS Location, NULL AS LocationLabel, NULL AS Rejection, NULL AS RejectionLabel")

            unionClause.Append(" FROM ")
            unionClause.Append(GGlobal.GGCI.GetPaymentTableName(IIf(status = StatusEnum.Closed, EPaymentOrderWorkTable.EPOWTEncash, EPaymentOrderWorkTable.EPOWTCurrent)))
            unionClause.Append(" AS P, Client AS C, tmpCurrency AS R, tmpCodeLabel AS B")

            unionClause.Append(" WHERE P.CompanyCode" & companyCode.VBtoSQLEgal)
            unionClause.Append(" AND P.CompanyCode=C.CompanyCode")
            unionClause.Append(" AND P.Client_Code=C.Code")
            unionClause.Append(" AND P.Currency_CompanyCode=R.CompanyCode")
            unionClause.Append(" AND P.CurrencyCode=R.Code")
            unionClause.Append(" AND C.ContractCustomer_CompanyCode IS NULL AND C.ContractCustomer_Code IS NULL AND B.CompanyCode='' AND B.Code=''")

            'Close the subclause
            unionClause.Append(")")

            'Close the UnionClause
            unionClause.Append(")")
        Next status

        Dim viewTableName As String = GetOrdersViewTableName(companyCode)
        ' The drop result is ignored, so a view that does not exist yet does not stop its
        ' creation. Access uses DROP TABLE and SQL Server uses DROP VIEW.
        If GGlobal.GGCI.BaseType = GBasic.GDeclaration.EDBDriverType.EDDriverADOAccess Then
            GGlobal.GGCI.ExecuteQuery("DROP TABLE " & viewTableName)
        ElseIf GGlobal.GGCI.BaseType = GBasic.GDeclaration.EDBDriverType.EDBSQLServer Then
            GGlobal.GGCI.ExecuteQuery("DROP VIEW " & viewTableName)
        End If

        ' The unions are wrapped as CREATE VIEW name AS ( ... ) after the drop above, so the
        ' statement creates the view under that name again.
        unionClause.Insert(0, "CREATE VIEW " & viewTableName & " AS (")
        unionClause.Append(")")

        ' On failure the view can be missing, because the drop has already run. The next TestView
        ' probe then fails and creation is attempted again.
        If Not GGlobal.GGCI.ExecuteQuery(unionClause.ToString) Then Return False

        Return True
    End Function

    ''' <summary>
    ''' Counts the company's rows in the four order and payment tables and adds up each count that
    ''' succeeds; a failed query adds nothing. It counts raw rows without the joins and IsQuote
    ''' split that the view applies, so the total can differ from the number of rows the view shows.
    ''' </summary>
    Public Function GetTotalObjectsNumber(ByVal companyCode As GBasic.GBString) As Integer
        Dim orderResult As GBasic.GMDBResultSet = Nothing
        Dim totalObjectsNumber As Integer = 0

        If GGlobal.GGCI.ExecuteQueryWithResultNoNbr("SELECT COUNT(*) FROM CurrentOrder WHERE CompanyCode" & companyCode.VBtoSQLEgal, orderResult) Then
            ' MoveFirst positions on the single COUNT row before it is read. The reference is then
            ' dropped, so the next query fills the variable afresh.
            orderResult.MoveFirst()
            totalObjectsNumber += orderResult.rdoColumns(0).Value
            orderResult = Nothing
        End If

        If GGlobal.GGCI.ExecuteQueryWithResultNoNbr("SELECT COUNT(*) FROM EditOrder WHERE CompanyCode" & companyCode.VBtoSQLEgal, orderResult) Then
            orderResult.MoveFirst()
            totalObjectsNumber += orderResult.rdoColumns(0).Value
            orderResult = Nothing
        End If

        If GGlobal.GGCI.ExecuteQueryWithResultNoNbr("SELECT COUNT(*) FROM CurrentPaymentOrder WHERE CompanyCode" & companyCode.VBtoSQLEgal, orderResult) Then
            orderResult.MoveFirst()
            totalObjectsNumber += orderResult.rdoColumns(0).Value
            orderResult = Nothing
        End If

        If GGlobal.GGCI.ExecuteQueryWithResultNoNbr("SELECT COUNT(*) FROM EncashPaymentOrder WHERE CompanyCode" & companyCode.VBtoSQLEgal, orderResult) Then
            orderResult.MoveFirst()
            totalObjectsNumber += orderResult.rdoColumns(0).Value
            orderResult = Nothing
        End If

        Return totalObjectsNumber
    End Function

    ''' <summary>
    ''' Returns the 1-based page, at 50 rows a page under the given filters and sort, that holds the
    ''' object whose Id is objectId. It returns -1 when the Id is empty, is not found exactly once,
    ''' or the position query fails. The object's own sort values are read first. Then the rows that
    ''' sort before it or equal it are counted, and the count becomes a page number.
    ''' </summary>
    Public Function GetObjectsPadPage(ByVal companyCode As GBasic.GBString, _
                                      ByVal filtersFromString As Dictionary(Of String, GBasic.GBString), _
                                      ByVal filtersFromInfoList As Dictionary(Of String, GBasic.GBString), _
                                      ByVal filtersFromTimePeriod As Dictionary(Of String, GBasic.GBTimePeriod), _
                                      ByVal sortDirections As Dictionary(Of String, GBasic.GDeclaration.ESortDirection), _
                                      ByVal objectId As String) As Integer

        If String.IsNullOrEmpty(objectId) Then Return -1
        Dim selectClause As New System.Text.StringBuilder
        Dim orderByClause As New System.Text.StringBuilder
        Dim reverseOrderByClause As New System.Text.StringBuilder
        Dim whereClause As New System.Text.StringBuilder

        '-----------------------------------
        ' Build pad request ORDER clause
        '-----------------------------------
        BuildObjectsPadRequest(companyCode, _
                               filtersFromString, _
                               filtersFromInfoList, _
                               filtersFromTimePeriod, _
                               sortDirections, _
                               selectClause, orderByClause, reverseOrderByClause, whereClause)

        Dim viewTable As String = GetOrdersViewTableName(companyCode)

        '-----------------------------------
        ' Then create the FROM clause
        ' No top for the first page cause the order identifier is needed 
        '-----------------------------------

        Dim fromClause As New System.Text.StringBuilder(" FROM " & viewTable)

        '-----------------------------------
        ' Get the order's info
        '-----------------------------------
        Dim result As GBasic.GMDBResultSet = Nothing
        ' This lookup ignores the filters, so the object's values are read even when the filters
        ' exclude it. orderFindClause below handles that case.
        Dim getOrderInfoClause As New System.Text.StringBuilder("SELECT * FROM " & viewTable & " WHERE " & viewTable & ".Id " & New GBasic.GBString(objectId).VBtoSQLEgal())
        Dim rowsNb As Integer = -1

        Dim order_Id As New GBasic.GBString
        Dim orderStatusLabel As New GBasic.GBString
        Dim clientName As New GBasic.GBString
        Dim clientCode As New GBasic.GBString
        Dim b2bCustomerLabel As New GBasic.GBString
        Dim typeLabel As New GBasic.GBString
        Dim orderDate As New GBasic.GBDate
        Dim orderCode As New GBasic.GBString
        Dim externalReference As New GBasic.GBString
        Dim deliveryDate As New GBasic.GBDate
        Dim locationLabel As New GBasic.GBString
        Dim rejectionLabel As New GBasic.GBString
        Dim amount As New GBasic.GBDouble
        Dim companyCode_ As New GBasic.GBString

        ' Anything but exactly one row returns -1.
        If GGlobal.GGCI.ExecuteQueryWithResult(getOrderInfoClause.ToString, result, rowsNb) AndAlso rowsNb = 1 Then
            order_Id.SQLToVB(result.rdoColumns("Id"))
            orderStatusLabel.SQLToVB(result.rdoColumns("StatusLabel"))
            clientName.SQLToVB(result.rdoColumns("ClientName"))
            clientCode.SQLToVB(result.rdoColumns("ClientCode"))
            b2bCustomerLabel.SQLToVB(result.rdoColumns("B2BCustomerLabel"))
            typeLabel.SQLToVB(result.rdoColumns("TypeLabel"))
            If IsDBNull(result.rdoColumns("OrderDate").Value) Then
                orderDate.SetDateTimeNull()
            Else
                orderDate.Value = result.rdoColumns("OrderDate").Value
            End If
            orderCode.SQLToVB(result.rdoColumns("OrderCode"))
            externalReference.SQLToVB(result.rdoColumns("ExternalReference"))
            If IsDBNull(result.rdoColumns("DeliveryDate").Value) Then
                deliveryDate.SetDateTimeNull()
            Else
                deliveryDate.Value = result.rdoColumns("DeliveryDate").Value
            End If
            locationLabel.SQLToVB(result.rdoColumns("LocationLabel"))
            GGlobal.SetListCode(locationLabel)
            rejectionLabel.SQLToVB(result.rdoColumns("RejectionLabel"))
            GGlobal.SetListCode(rejectionLabel)
            amount.SQLToVB(result.rdoColumns("DecimalAmount"))
            companyCode_.SQLToVB(result.rdoColumns("CompanyCode"))
        Else
            Return -1
        End If

        If result IsNot Nothing Then result.Close()

        '-----------------------------------
        ' Create order find clause
        ' No delivery clause
        '-----------------------------------
        Dim orderFindClause As New System.Text.StringBuilder("(SELECT COUNT(*) FROM " & viewTable)
        If whereClause.Length > 0 Then
            orderFindClause.Insert(0, " AND ")
            orderFindClause.Append(whereClause.ToString & " AND ")
        Else
            orderFindClause.Insert(0, " WHERE ")
            orderFindClause.Append(" WHERE ")
        End If
        orderFindClause.Append("Id" & New GBasic.GBString(objectId).VBtoSQLEgal & ")=1")

        '-----------------------------------
        ' Then create the pad request
        '-----------------------------------
        Dim getPadPageNumberClause As New System.Text.StringBuilder()
        Dim subWhereClause As New System.Text.StringBuilder()
        Dim subWhereClause2 As New System.Text.StringBuilder()

        ' For sort fields f1 and f2 with the object's values v1 and v2, the loop builds f1 < v1 OR
        ' (f1 = v1 AND f2 < v2), using > for a descending field. This selects the rows that sort
        ' strictly before the object on the sort fields. subWhereClause collects the equalities of
        ' the fields seen so far, and subWhereClause2 holds the growing OR chain.
        If sortDirections IsNot Nothing AndAlso sortDirections.Count > 0 Then
            For Each sortedField As String In sortDirections.Keys
                If subWhereClause.Length > 0 Then
                    subWhereClause.Append(" AND ")
                End If

                Dim valueField As String = viewTable & "." & sortedField & ""

                Dim valueString As GBasic.GBString = Nothing
                Dim valueDate As GBasic.GBDate = Nothing
                Dim valueNumber As String = Nothing
                ' Each sort field takes its comparison value from the object row read above, so
                ' sort keys must be among these column names.
                Select Case sortedField
                    Case "Id" : valueString = order_Id
                    Case "StatusLabel" : valueString = orderStatusLabel
                    Case "ClientName" : valueString = clientName
                    Case "ClientCode" : valueString = clientCode
                    Case "B2BCustomerLabel" : valueString = b2bCustomerLabel
                    Case "TypeLabel" : valueString = typeLabel
                    Case "OrderDate" : valueDate = orderDate
                    Case "OrderCode" : valueString = orderCode
                    Case "ExternalReference" : valueString = externalReference
                    Case "DeliveryDate" : valueDate = deliveryDate
                    Case "LocationLabel" : valueString = locationLabel
                    Case "RejectionLabel" : valueString = rejectionLabel
                    ' The list sorts by the number DecimalAmount, not by the text Amount.
                    Case "Amount" : valueField = viewTable & ".DecimalAmount" : valueNumber = amount.VBtoSQL()
                End Select

                ' String values go through TranslateLikeCriteria. A one-character result is put in
                ' quotes before it is used as a literal.
                Dim stringValue As String = If(valueString IsNot Nothing, valueString.TranslateLikeCriteria(False), Nothing)
                If stringValue IsNot Nothing AndAlso stringValue.Length = 1 Then
                    stringValue = "'" & stringValue & "'"
                End If

                ' The literal is the string value if there is one, otherwise the amount for
                ' Amount, otherwise the date rendered for the current database type.
                Dim subValueClause As String = _
                    valueField + _
                    IIf(sortDirections.Item(sortedField) = GBasic.GDeclaration.ESortDirection.Ascending, "<", ">") + _
                    If(stringValue IsNot Nothing, stringValue, If(valueNumber, valueDate.DateTimeVBtoSQL(GGlobal.GGCI.BaseType)))

                If subWhereClause2.Length > 0 Then
                    subValueClause = " OR (" & subWhereClause.ToString() & subValueClause & ")"
                End If
                subWhereClause2.Append(subValueClause)

                subWhereClause.Append(valueField.ToString & If(valueString IsNot Nothing, valueString.VBtoSQLEgal, "=" & If(valueNumber, valueDate.DateTimeVBtoSQL(GGlobal.GGCI.BaseType))))
            Next sortedField
        End If
        ' The trailing AND lets the tie-break term below follow the equalities.
        If subWhereClause.Length > 0 Then
            subWhereClause.Append(" AND")
        End If

        ' or (t1.Id = '' and t1.CompanyCode+t1.Code < '20100807SOME1')
        If subWhereClause2.Length > 0 Then
            ' The final OR term covers rows equal to the object on every sort field. Among those,
            ' rows whose company-and-code key is less than or equal to the object's own key are
            ' also counted, in line with the ascending tie-break that BuildObjectsPadRequest puts
            ' last in ORDER BY. Using <= makes the object count itself, so the count is its
            ' 1-based position. With no sort fields nothing is added and every filtered row is
            ' counted.
            subWhereClause2.Append(" OR (" & subWhereClause.ToString())
            subWhereClause2.Append(" '" + GBasic.GGBasic.FormatId(New GBasic.GBString("' + RTRIM(" & viewTable & ".CompanyCode) + '"), _
                                                                  New GBasic.GBString("' + RTRIM(" & viewTable & ".OrderCode)")) & " <= " & _
                                      New GBasic.GBString(GBasic.GGBasic.FormatId(companyCode_, orderCode)).TranslateLikeCriteria(False) & ")")
            ' The before-or-equal condition is ANDed onto the filters, so only filtered rows are
            ' counted.
            If whereClause.Length > 0 Then
                whereClause.Append(" AND (" & subWhereClause2.ToString() & ")")
            Else
                whereClause.Append(subWhereClause2.ToString())
            End If
        End If

        ' The query returns the Ids at or before the object, so its row count is the object's
        ' position.
        getPadPageNumberClause.Append("SELECT " & viewTable & ".Id " & fromClause.ToString & whereClause.ToString & orderFindClause.ToString)
        Dim rowsNumber As Integer = -1
        Dim result_ As GBasic.GMDBResultSet = Nothing
        Dim padPageNumber As Integer = -1
        If GGlobal.GGCI.ExecuteQueryWithResult(getPadPageNumberClause.ToString, result_, rowsNumber) Then
            ' Position to page: 120 gives 120 \ 50 = 2 with remainder 20, so page 3, and 100 gives
            ' page 2. Positions 1 to 50 give page 1, and so do 0 rows, the case where the filters
            ' exclude the object.
            If rowsNumber = 0 Then
                padPageNumber = 1
            ElseIf rowsNumber Mod 50 = 0 Then
                padPageNumber = rowsNumber \ 50
            Else
                padPageNumber = rowsNumber \ 50 + 1
            End If
            Return padPageNumber
        End If
        If result_ IsNot Nothing Then result_.Close()

        ' Reached only when the position query fails, so padPageNumber is still -1.
        Return padPageNumber
    End Function

    ''' <summary>
    ''' Prepares the shared parts of a list query. It ensures the view exists, then returns through
    ''' ByRef the SELECT list, the ORDER BY, the same ORDER BY with every direction reversed, and
    ''' the WHERE clause. When the view cannot be created it returns False and leaves the four
    ''' builders untouched. Every clause qualifies columns with the view name, which the callers
    ''' rewrite to their subquery aliases.
    ''' </summary>
    Private Function BuildObjectsPadRequest(ByVal companyCode As GBasic.GBString, _
                                            ByVal filtersFromString As Dictionary(Of String, GBasic.GBString), _
                                            ByVal filtersFromInfoList As Dictionary(Of String, GBasic.GBString), _
                                            ByVal filtersFromTimePeriod As Dictionary(Of String, GBasic.GBTimePeriod), _
                                            ByVal sortDirections As Dictionary(Of String, GBasic.GDeclaration.ESortDirection), _
                                            ByRef selectClause As System.Text.StringBuilder, _
                                            ByRef orderByClause As System.Text.StringBuilder, _
                                            ByRef reverseOrderByClause As System.Text.StringBuilder, _
                                            ByRef whereClause As System.Text.StringBuilder) As Boolean
        ' Create (if needed) the view
        If Not Me.CreateOrdersView(companyCode, _
                                   filtersFromInfoList) Then
            Return False
        End If

        Dim viewTableName As String = GetOrdersViewTableName(companyCode)

        '-----------------------------------
        ' SELECT clause to request the requested page
        '-----------------------------------
        selectClause = New System.Text.StringBuilder("SELECT " & viewTableName & ".Id, " & viewTableName & ".StatusLabel,")
        selectClause.Append(viewTableName & ".ClientName," & viewTableName & ".ClientCode,")
        selectClause.Append(viewTableName & ".B2BCustomerLabel," & viewTableName & ".TypeLabel,")
        selectClause.Append(viewTableName & ".OrderDate," & viewTableName & ".OrderCode," & viewTableName & ".ExternalReference,")
        selectClause.Append(viewTableName & ".DeliveryDate," & viewTableName & ".LocationLabel," & viewTableName & ".RejectionLabel,")
        selectClause.Append(viewTableName & ".Amount")

        '-----------------------------------
        ' Then create the ORDER BY clause
        '-----------------------------------
        orderByClause = New System.Text.StringBuilder
        reverseOrderByClause = New System.Text.StringBuilder

        ' sortDirections must not be Nothing here. Fields are appended in the order the dictionary
        ' yields its keys, and that order sets sort precedence. GetObjectsPadPage walks the same
        ' keys, so its position count follows the same precedence.
        For Each sortedField As String In sortDirections.Keys
            If orderByClause.Length > 0 Then
                orderByClause.Append(", ")
            End If
            If reverseOrderByClause.Length > 0 Then
                reverseOrderByClause.Append(", ")
            End If

            ' Amount is text in the view, so the numeric DecimalAmount is sorted instead.
            If sortedField = "Amount" Then
                orderByClause.Append(viewTableName & ".DecimalAmount")
                reverseOrderByClause.Append(viewTableName & ".DecimalAmount")
            Else
                orderByClause.Append(viewTableName & "." & sortedField & "")
                reverseOrderByClause.Append(viewTableName & "." & sortedField & "")
            End If

            ' The reverse clause gets the opposite direction for each field, and the nested TOP
            ' queries use it to read rows from the end.
            If sortDirections.Item(sortedField) = GBasic.GDeclaration.ESortDirection.Descending Then
                orderByClause.Append(" DESC")
                reverseOrderByClause.Append(" ASC")
            Else
                orderByClause.Append(" ASC")
                reverseOrderByClause.Append(" DESC")

            End If
        Next sortedField

        If orderByClause.Length > 0 Then
            orderByClause.Append(", ")
        End If

        If reverseOrderByClause.Length > 0 Then
            reverseOrderByClause.Append(", ")
        End If

        ' After the user's sort fields, the trimmed company-and-order-code key breaks ties:
        ' ascending in the forward clause and descending in the reverse one. Tied rows are
        ' therefore visited in mirrored order, and slices taken from either end line up.
        orderByClause.Append("RTRIM(" & viewTableName & ".CompanyCode) + RTRIM(" & viewTableName & ".OrderCode) ASC")
        reverseOrderByClause.Append("RTRIM(" & viewTableName & ".CompanyCode) + RTRIM(" & viewTableName & ".OrderCode) DESC")

        orderByClause.Insert(0, " ORDER BY ")
        reverseOrderByClause.Insert(0, " ORDER BY ")

        '-----------------------------------
        ' Build pad request WHERE clause
        '-----------------------------------
        Dim whereClauseSQL As New System.Text.StringBuilder()

        '-----------------------------------
        ' A) From field filters
        '-----------------------------------
        If filtersFromString IsNot Nothing AndAlso filtersFromString.Count > 0 Then
            For Each field As String In filtersFromString.Keys
                If whereClauseSQL.Length > 0 Then
                    whereClauseSQL.Append(" AND ")
                End If

                Dim value As GBasic.GBString = filtersFromString.Item(field)
                ' For Amount, '*' is appended to the value before TranslateLikeCriteria turns it
                ' into a LIKE pattern. The change is written into the GBString held by the
                ' caller's dictionary.
                If field = "Amount" Then
                    value.Value = value.Value & "*"
                End If

                ' Each string filter becomes a LIKE test on its view column, and all filters are
                ' joined with AND.
                whereClauseSQL.Append(viewTableName & "." & field & " LIKE " & value.TranslateLikeCriteria(False))

            Next field
        End If

        '-----------------------------------
        ' B) From info list filters
        '-----------------------------------
        If filtersFromInfoList IsNot Nothing AndAlso filtersFromInfoList.Count > 0 Then
            For Each field As String In filtersFromInfoList.Keys
                If whereClauseSQL.Length > 0 Then
                    whereClauseSQL.Append(" AND ")
                End If

                Dim value As New GBasic.GBString()
                ' For the three label fields, the filter holds an Id. GetChildCodeFromId extracts
                ' the code, which is compared with the matching code column (Location, Rejection
                ' or B2BCustomer) rather than with the label. Other info-list fields compare the
                ' column named by the key directly with the value.
                If field = "LocationLabel" Then
                    whereClauseSQL.Append(viewTableName & ".Location")
                    value.Value = GBasic.GGBasic.GetChildCodeFromId(filtersFromInfoList.Item(field).Value).Value
                ElseIf field = "RejectionLabel" Then
                    whereClauseSQL.Append(viewTableName & ".Rejection")
                    value.Value = GBasic.GGBasic.GetChildCodeFromId(filtersFromInfoList.Item(field).Value).Value
                ElseIf field = "B2BCustomerLabel" Then
                    whereClauseSQL.Append(viewTableName & ".B2BCustomer")
                    value.Value = GBasic.GGBasic.GetChildCodeFromId(filtersFromInfoList.Item(field).Value).Value
                Else
                    whereClauseSQL.Append(viewTableName & "." & field)
                    value.Value = filtersFromInfoList.Item(field).Value
                End If

                If field = "LocationLabel" OrElse field = "RejectionLabel" Then
                    GGlobal.SetListCode(value)
                ElseIf field = "B2BCustomerLabel" Then
                    ' An empty B2B code becomes a single space, so the equality still has a
                    ' non-empty literal.
                    If String.IsNullOrEmpty(value.Value) Then
                        value.Value = " "
                    End If
                End If

                whereClauseSQL.Append(value.VBtoSQLEgal())

            Next field
        End If

        '-----------------------------------
        ' C) From time period filters
        '-----------------------------------
        If filtersFromTimePeriod IsNot Nothing AndAlso filtersFromTimePeriod.Count > 0 Then
            For Each field As String In filtersFromTimePeriod.Keys
                If whereClauseSQL.Length > 0 Then
                    whereClauseSQL.Append(" AND ")
                End If

                whereClauseSQL.Append("(")

                ' A time-period filter keeps rows whose field lies between StartDate and EndDate,
                ' both ends included.
                whereClauseSQL.Append(viewTableName & "." & field & " ")
                whereClauseSQL.Append(">=")
                whereClauseSQL.Append(filtersFromTimePeriod.Item(field).StartDate.DateVBtoSQL(GGlobal.GGCI.BaseType))

                whereClauseSQL.Append(" AND " & viewTableName & "." & field & " ")
                whereClauseSQL.Append("<=")
                whereClauseSQL.Append(filtersFromTimePeriod.Item(field).EndDate.DateVBtoSQL(GGlobal.GGCI.BaseType))

                whereClauseSQL.Append(")")

            Next field
        End If

        ' All filters are wrapped as AND ( ... ) so they attach to the company condition built
        ' next.
        If whereClauseSQL.Length > 0 Then
            whereClauseSQL.Insert(0, " AND (")
            whereClauseSQL.Append(")")
        End If

        ' The WHERE always starts with the company filter, so it is never empty when this method
        ' returns True.
        whereClause = New System.Text.StringBuilder(" WHERE " & viewTableName & ".CompanyCode ")
        whereClause.Append(companyCode.VBtoSQLEgal())
        whereClause.Append(whereClauseSQL.ToString())

        Return True
    End Function

    ''' <summary>
    ''' Builds the account statement of one client: pending and closed orders as debits, pending and
    ''' encashed payments as credits, ordered by date. Quotes are left out of both order SELECTs.
    ''' Every SELECT yields Status, MyDate, Type, Identifier, Debit and Credit in that order, as
    ''' UNION requires. The company comes from companyCode, not from the client object.
    ''' </summary>
    Public Function UpdateOrdersTableForB2CCustomer(ByVal companyCode As GBasic.GBString, ByVal client As GClient, ByRef table As DataTable) As Boolean

        '-----------------------------------
        ' Initialize the query
        '-----------------------------------
        Dim _query As String = "("

        '-----------------------------------
        ' First SELECT with pending orders
        '-----------------------------------
        _query &= "SELECT "
        _query &= GBasic.GBString.VBtoSQL(GMOrder.GetStatusLabel(StatusEnum.Pending)) & " AS Status"
        _query &= ", OrderDate AS MyDate"
        _query &= ", " & GBasic.GBString.VBtoSQL(GMOrder.GetTypeLabel(TypeEnum.Order)) & " AS Type"
        ' Orders put TotalAmount in Debit and 0.0 in Credit, and payments do the reverse with
        ' their Amount column. Summing the two columns gives the client's debit and credit.
        _query &= ", Code AS Identifier, TotalAmount AS Debit, 0.0 AS Credit"
        _query &= " FROM " & GGlobal.GGCI.GetOrderTableName(EOrderWorkTable.EOWTCurrent)
        _query &= " WHERE CompanyCode" & companyCode.VBtoSQLEgal()
        _query &= " AND Client_Code" & client.Code.VBtoSQLEgal()
        _query &= " AND IsQuote=" & New GBasic.GBBoolean(False).VBtoSQL(GGlobal.GGCI.BaseType)


        'Next Select with closed order
        _query &= ") UNION ("
        _query &= "SELECT "
        _query &= GBasic.GBString.VBtoSQL(GMOrder.GetStatusLabel(StatusEnum.Closed)) & " AS Status"
        _query &= ", OrderDate AS MyDate"
        _query &= ", " & GBasic.GBString.VBtoSQL(GMOrder.GetTypeLabel(TypeEnum.Order)) & " AS Type"
        _query &= ", Code AS Identifier, TotalAmount AS Debit, 0.0 AS Credit"
        _query &= " FROM " & GGlobal.GGCI.GetOrderTableName(EOrderWorkTable.EOWTEdit)
        _query &= " WHERE CompanyCode" & companyCode.VBtoSQLEgal()
        _query &= " AND Client_Code" & client.Code.VBtoSQLEgal()
        _query &= " AND IsQuote=" & New GBasic.GBBoolean(False).VBtoSQL(GGlobal.GGCI.BaseType)

        'Next SELECT with not encash payments
        _query &= ") UNION ("
        _query &= "SELECT "
        _query &= GBasic.GBString.VBtoSQL(GMOrder.GetStatusLabel(StatusEnum.Pending)) & " AS Status"
        _query &= ", PaymentDate AS MyDate"
        _query &= ", " & GBasic.GBString.VBtoSQL(GMOrder.GetTypeLabel(TypeEnum.OrderPayment)) & " AS Type"
        _query &= ", Code AS Identifier, 0.0 AS Debit, Amount AS Credit"
        _query &= " FROM " & GGlobal.GGCI.GetPaymentTableName(EPaymentOrderWorkTable.EPOWTCurrent)
        _query &= " WHERE CompanyCode" & companyCode.VBtoSQLEgal()
        _query &= " AND Client_Code" & client.Code.VBtoSQLEgal()

        'Next SELECT with encash payments
        _query &= ") UNION ("
        _query &= "SELECT "
        _query &= GBasic.GBString.VBtoSQL(GMOrder.GetStatusLabel(StatusEnum.Closed)) & " AS Status"
        _query &= ", PaymentDate AS MyDate"
        _query &= ", " & GBasic.GBString.VBtoSQL(GMOrder.GetTypeLabel(TypeEnum.OrderPayment)) & " AS Type"
        _query &= ", Code AS Identifier, 0.0 AS Debit, Amount AS Credit"
        _query &= " FROM " & GGlobal.GGCI.GetPaymentTableName(EPaymentOrderWorkTable.EPOWTEncash)
        _query &= " WHERE CompanyCode" & companyCode.VBtoSQLEgal()
        _query &= " AND Client_Code" & client.Code.VBtoSQLEgal()

        'Close the Union clause
        _query &= ")"

        ' This ORDER BY follows the last parenthesis, so it sorts the whole union by MyDate. Rows
        ' with the same date come in whatever order the database gives.
        _query &= " ORDER BY MyDate"

        Return GGlobal.GGCI.ExecuteQueryWithResultNoNbr(_query, table)
    End Function

    Private Function GetOrdersViewTableName(ByVal companyCode As GBasic.GBString) As String
        ' One view per company and cash desk: company C1 on cash desk D2 gives OrdersViewC1D2.
        Return "OrdersView" & companyCode.Value & GGlobal.GGCI.CashDeskCode.Value
    End Function

    ''' <summary>
    ''' Tells UpdateOrdersPadTable whether to query at all. A string filter counts when its value is
    ''' non-empty, and an Amount filter always counts because '*' is appended to it first, again in
    ''' the caller's dictionary. Info-list filters are reduced to codes as in
    ''' BuildObjectsPadRequest. A B2BCustomerLabel filter always counts, because an empty code
    ''' becomes a space. Any time-period entry counts, and the first hit stops the search.
    ''' </summary>
    Public Function ExistAtLeastOneFilter(ByVal filtersFromString As Dictionary(Of String, GBasic.GBString), _
                                          ByVal filtersFromInfoList As Dictionary(Of String, GBasic.GBString), _
                                          ByVal filtersFromTimePeriod As Dictionary(Of String, GBasic.GBTimePeriod)) As Boolean

        Dim atLeastOneFilter As Boolean = False

        If Not atLeastOneFilter AndAlso filtersFromString IsNot Nothing AndAlso filtersFromString.Count > 0 Then
            For Each field As String In filtersFromString.Keys
                Dim filter As GBasic.GBString = filtersFromString.Item(field)
                If field = "Amount" Then
                    filter.Value = filter.Value & "*"
                End If

                atLeastOneFilter = Not String.IsNullOrEmpty(filtersFromString.Item(field).Value) OrElse Not String.IsNullOrEmpty(filter.Value)

                If atLeastOneFilter Then
                    Exit For

                End If
            Next field
        End If

        'Processing elements to filter from infolist
        If Not atLeastOneFilter AndAlso filtersFromInfoList IsNot Nothing AndAlso filtersFromInfoList.Count > 0 Then
            For Each field As String In filtersFromInfoList.Keys
                Dim filter As New GBasic.GBString

                If field = "LocationLabel" Then
                    filter.Value = GBasic.GGBasic.GetChildCodeFromId(filtersFromInfoList.Item(field).Value).Value
                ElseIf field = "RejectionLabel" Then
                    filter.Value = GBasic.GGBasic.GetChildCodeFromId(filtersFromInfoList.Item(field).Value).Value
                ElseIf field = "B2BCustomerLabel" Then
                    filter.Value = GBasic.GGBasic.GetChildCodeFromId(filtersFromInfoList.Item(field).Value).Value
                Else
                    filter.Value = filtersFromInfoList.Item(field).Value
                End If

                If field = "LocationLabel" OrElse field = "RejectionLabel" Then
                    GGlobal.SetListCode(filter)
                ElseIf field = "B2BCustomerLabel" Then
                    If String.IsNullOrEmpty(filter.Value) Then
                        filter.Value = " "
                    End If
                End If

                atLeastOneFilter = Not String.IsNullOrEmpty(filter.Value)

                If atLeastOneFilter Then
                    Exit For

                End If
            Next field
        End If

        'Processing elements to filter from time period
        If filtersFromTimePeriod IsNot Nothing AndAlso filtersFromTimePeriod.Count > 0 Then
            ' Time periods are not inspected: one key is enough to count as a filter.
            For Each field As String In filtersFromTimePeriod.Keys
                atLeastOneFilter = True
                If atLeastOneFilter Then
                    Exit For
                End If
            Next field
        End If

        'Return True If at lease one of the filters criterias
        Return atLeastOneFilter
    End Function
End Class
