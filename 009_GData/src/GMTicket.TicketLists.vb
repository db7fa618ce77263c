' Loads ticket records from the Ticket table, alone or joined with ParamTicket on the CompanyCode,
' Code and MinUnit key, into GTicket objects. Some methods fill a collection or list in one pass
' and close their own result set. The FindFirst/FindNext pairs instead keep a cursor in
' TicketResult between calls: a FindFirst method opens it and loads the first row, and each
' FindNext call advances it and closes it at the end. Two private initialisers map a row onto a
' ticket, InitTicket for the short column list and InitAllPropertiesTicket for the long one, so
' each query must select every column its initialiser reads. GetTypeOfTicket resolves a ticket's
' group code from GroupTicket.
Option Strict Off
Option Explicit On

Partial Friend Class GMTicket


    ''' <summary>
    ''' Returns every ticket whose label matches Label and that has a ParamTicket row for
    ''' PriceGroupCode, with all properties loaded. CompanyCode does not filter rows; it is used
    ''' only to build the ordering clause.
    ''' </summary>
    Public Function FindTicketListWithLabel(ByVal CompanyCode As GBasic.GBString, ByVal PriceGroupCode As GBasic.GBString, ByVal Label As GBasic.GBString, ByRef ticketList As GCollectionGTicket) As Boolean
        '************************************************************
        ' Purpose: find all tickets for a given price group and label
        ' Inputs:
        '   PriceGroupCode
        '   Label
        ' Outputs:
        '   ticketList
        ' Initialize the results collection
        '************************************************************
        Dim mdrTic As GBasic.GMDBResultSet = Nothing
        Dim query As String

        FindTicketListWithLabel = True

        ' The collection is replaced before the query runs, so if the query fails the caller gets
        ' an empty collection, not its previous contents.
        ticketList = New GCollectionGTicket

        ' Search the tickets
        query = " SELECT Ticket.CompanyCode,Code,MinUnit,MaxUnit,Type,Label,UsedForStock,ValidityDateType,Duration,DurationUnit,"
        query = query & "WithoutUsage,ValidityDate,EndSeason,Printable,OnePrinting,Duplicate,PriceMode,Tax_CompanyCode,TaxCode,"
        query = query & "DefaultPrice,ProrataPrice,Discount,Valid,VariableSupport,InsertDate,UpdateDate,"
        query = query & "ProductType_CompanyCode,ProductType_Code,CustomerType_CompanyCode,CustomerType_Code,"
        query = query & "Unit_CompanyCode,Unit_Code,Calendar_CompanyCode,Calendar_Code,"
        query = query & "Calendar_Type,SaleValidityRule,Support_CompanyCode,Support_Code,CRetraining,CRetrainingType,"
        query = query & "CDuplicate,CSupport_CompanyCode,CSupport_Code,CVariableSupport,"
        query = query & "RefundTicket_CompanyCode,RefundTicket_Code,RefundTicket_MinUnit,"
        query = query & "ReloadGroupTicket_CompanyCode,ReloadGroupTicket_Code,PermissionType,PermissionNumberOfUnits,"
        query = query & "DuplicatePrintingFormat_Code,DuplicatePrintingFormat_CompanyCode,ExternalRef,DepositAllowed,B2CRequired,"
        query = query & "PaylaterContractOver_CompanyCode,PaylaterContractOver_Code,PaylaterContractOver_Type,PaylaterContractRefund_CompanyCode,"
        query = query & "PaylaterContractRefund_Code,PaylaterContractRefund_Type,LinkedCancelable,SortOrder,TomorrowSaleAllowed,DepositRequired"
        query = query & " FROM Ticket,ParamTicket "

        ' VBtoSQLEgal returns the comparison fragment that follows the column name, so the label
        ' and price group conditions are built from the GBString values.
        query = query & " WHERE Ticket.Label" & Label.VBtoSQLEgal

        query = query & " AND ParamTicket.PriceGroup_Code" & PriceGroupCode.VBtoSQLEgal


        ' These three conditions join each ticket to its ParamTicket rows on the full ticket key.
        ' A ticket with several ParamTicket rows for the same price group comes back once per row.
        query = query & " AND ParamTicket.Ticket_CompanyCode=Ticket.CompanyCode"
        query = query & " AND ParamTicket.Ticket_Code=Ticket.Code"
        query = query & " AND ParamTicket.Ticket_MinUnit=Ticket.MinUnit"

        ' The ordering clause is appended last so that it ends the statement. The "Ticket"
        ' argument matches the qualified Ticket.CompanyCode in the select list of this two-table
        ' query.
        query = query & GGlobal.GDI.OrderByClause(CompanyCode, GDeclaration.EDataType.EDTProduct, "Ticket")

        ' This variant returns no row count. A query that succeeds with no matching rows therefore
        ' returns True with an empty collection.
        FindTicketListWithLabel = GGlobal.MDB.ExecuteQueryWithResultNoNbr(query, mdrTic)

        If FindTicketListWithLabel Then
            Do While Not mdrTic.EOF
                ' A Dim with As New inside the loop body runs on every pass, so each row is loaded
                ' into a separate GTicket. Reusing one object would leave every entry pointing at
                ' the last row.
                Dim Ticket As New GData.GTicket

                InitAllPropertiesTicket(mdrTic, Ticket)

                ticketList.Add(Ticket)

                mdrTic.MoveNext()
            Loop
        End If

        ' The result set is closed whether or not any rows were read. The Nothing check covers a
        ' query that left mdrTic unassigned.
        If mdrTic IsNot Nothing Then mdrTic.Close()
    End Function

    ''' <summary>
    ''' Opens the TicketResult cursor on the tickets of Company, with WithSuppliers passed to
    ''' ConfigCodeToSQLEgal to build the company condition, and loads the first row through
    ''' InitTicket. A True result must come before any FindNextTicket call, which reads the same
    ''' cursor.
    ''' </summary>
    Public Function FindFirstTicket(ByRef Company As GData.GCompany, ByVal WithSuppliers As Boolean, ByRef Ticket As GData.GTicket) As Boolean
        '************************************************************
        'Purpose: Initializes the result set and finds first instance of the Ticket object
        'Inputs:  Company
        'Outputs: Ticket
        '************************************************************

        Dim nbrOfRows As Integer
        Dim query As String

        FindFirstTicket = True

        ' Search the Tickets
        query = "SELECT CompanyCode,Code,MinUnit,MaxUnit,Type,Label,InsertDate,UpdateDate,ProductType_CompanyCode,"
        query = query & "ProductType_Code,CustomerType_CompanyCode,CustomerType_Code,Unit_CompanyCode,Unit_Code,UsedForStock,SortOrder"
        query = query & " FROM Ticket"

        query = query & " WHERE CompanyCode" & Company.ConfigCodeToSQLEgal(WithSuppliers)

        query = query & GGlobal.GDI.OrderByClause(Company.Code, GDeclaration.EDataType.EDTProduct, "")

        ' When zero rows come back, the cursor is closed at once and False is returned. The caller
        ' must not then call FindNextTicket on the closed cursor.
        FindFirstTicket = GGlobal.MDB.ExecuteQueryWithResult(query, TicketResult, nbrOfRows)

        If nbrOfRows = 0 Then       ' When no fields were returned
            If TicketResult IsNot Nothing Then
                TicketResult.Close()
            End If
            FindFirstTicket = False
        End If

        ' Initialize the properties 
        If FindFirstTicket Then InitTicket(TicketResult, Ticket)

        ' On failure the class, method and company code are written to GGlobal.GDI.Error, so the
        ' caller can report where the lookup failed.
        If Not FindFirstTicket Then
            GGlobal.GDI.Error.Class = "GMTicket"
            GGlobal.GDI.Error.Method = "FindFirstTicket"
            GGlobal.GDI.Error.Info = Company.Code.Value
        End If

        Return FindFirstTicket
    End Function

    ''' <summary>
    ''' Opens TicketResult on every ticket, with no WHERE clause. The incoming Ticket's CompanyCode
    ''' is read only to build the ordering, so the caller must set it before the call; the rest of
    ''' Ticket is overwritten with the first row.
    ''' </summary>
    Public Function FindFirstTicketAllCompanies(ByRef Ticket As GData.GTicket) As Boolean
        '************************************************************
        'Purpose: Initializes the result set and finds first instance of the Ticket object
        'Inputs:  no input
        'Outputs: Ticket
        '************************************************************

        Dim nbrOfRows As Integer
        Dim query As String

        FindFirstTicketAllCompanies = True

        ' Search the Tickets
        query = "SELECT CompanyCode,Code,MinUnit,MaxUnit,Type,Label,InsertDate,UpdateDate,ProductType_CompanyCode,"
        query = query & "ProductType_Code,CustomerType_CompanyCode,CustomerType_Code,Unit_CompanyCode,Unit_Code,UsedForStock,SortOrder"
        query = query & " FROM Ticket"
        query = query & GGlobal.GDI.OrderByClause(Ticket.CompanyCode, GDeclaration.EDataType.EDTProduct, "")

        ' As in FindFirstTicket, a zero row count closes the cursor and turns the result into
        ' False.
        FindFirstTicketAllCompanies = GGlobal.MDB.ExecuteQueryWithResult(query, TicketResult, nbrOfRows)

        If nbrOfRows = 0 Then       ' When no fields were returned
            If TicketResult IsNot Nothing Then
                TicketResult.Close()
            End If
            FindFirstTicketAllCompanies = False
        End If

        ' Initialize the properties 
        If FindFirstTicketAllCompanies Then InitTicket(TicketResult, Ticket)

        If Not FindFirstTicketAllCompanies Then
            GGlobal.GDI.Error.Class = "GMTicket"
            GGlobal.GDI.Error.Method = "FindFirstTicketAllCompanies"
            ' Info is left empty because no company restricts this query.
            GGlobal.GDI.Error.Info = ""
        End If

    End Function

    ''' <summary>
    ''' Advances the cursor opened by FindFirstTicket or FindFirstTicketAllCompanies and loads the
    ''' short column set. For example, with three rows, FindFirst loads row 1, two FindNext calls
    ''' load rows 2 and 3, and a third call returns False, closes the cursor and leaves Ticket
    ''' unchanged.
    ''' </summary>
    Public Function FindNextTicket(ByRef Ticket As GData.GTicket) As Boolean
        '************************************************************
        ' Purpose: Gets next instance of the Ticket object
        '
        ' Inputs:  None
        ' Outputs: Ticket
        '************************************************************

        FindNextTicket = True

        ' Set the current object to the next one 
        TicketResult.MoveNext()

        ' Check for error conditions:
        If TicketResult.EOF Then
            FindNextTicket = False
            ' Closing here ends the cursor's lifetime, so any further FindNext call needs a new
            ' FindFirst call first.
            TicketResult.Close()
        End If

        ' Initialize the properties 
        If FindNextTicket Then InitTicket(TicketResult, Ticket)

        Return FindNextTicket
    End Function

    ''' <summary>
    ''' Opens TicketResult on the tickets of Company that have at least one ParamTicket row, loading
    ''' all properties through InitAllPropertiesTicket. ExternalRef appears only among the selected
    ''' columns and is not filtered on. A ticket with several ParamTicket rows is returned once per
    ''' row.
    ''' </summary>
    Public Function FindFirstTicketWithExternalRef(ByVal Company As GData.GCompany, ByVal WithSuppliers As Boolean, ByRef Ticket As GData.GTicket) As Boolean
        '************************************************************
        'Purpose: Initializes the result set and finds first instance of the Ticket object
        'Inputs:  Company
        'Outputs: Ticket
        '************************************************************

        Dim nbrOfRows As Integer
        Dim query As String

        FindFirstTicketWithExternalRef = True

        ' Search the Tickets
        query = " SELECT Ticket.CompanyCode,Code,MinUnit,MaxUnit,Type,Label,UsedForStock,ValidityDateType,Duration,DurationUnit,"
        query = query & "WithoutUsage,ValidityDate,EndSeason,Printable,OnePrinting,Duplicate,PriceMode,Tax_CompanyCode,TaxCode,"
        query = query & "DefaultPrice,ProrataPrice,Discount,Valid,VariableSupport,InsertDate,UpdateDate,"
        query = query & "ProductType_CompanyCode,ProductType_Code,CustomerType_CompanyCode,CustomerType_Code,"
        query = query & "Unit_CompanyCode,Unit_Code,Calendar_CompanyCode,Calendar_Code,"
        query = query & "Calendar_Type,SaleValidityRule,Support_CompanyCode,Support_Code,CRetraining,CRetrainingType,"
        query = query & "CDuplicate,CSupport_CompanyCode,CSupport_Code,CVariableSupport,"
        query = query & "RefundTicket_CompanyCode,RefundTicket_Code,RefundTicket_MinUnit,"
        query = query & "ReloadGroupTicket_CompanyCode,ReloadGroupTicket_Code,PermissionType,PermissionNumberOfUnits,"
        query = query & "DuplicatePrintingFormat_Code,DuplicatePrintingFormat_CompanyCode,ExternalRef,DepositAllowed,B2CRequired,"
        query = query & "PaylaterContractOver_CompanyCode,PaylaterContractOver_Code,PaylaterContractOver_Type,PaylaterContractRefund_CompanyCode,"
        query = query & "PaylaterContractRefund_Code,PaylaterContractRefund_Type,LinkedCancelable,SortOrder,TomorrowSaleAllowed,DepositRequired"
        query = query & " FROM Ticket, ParamTicket "
        ' The company condition is qualified with Ticket because the statement reads two tables.
        query = query & " WHERE Ticket.CompanyCode" & Company.ConfigCodeToSQLEgal(WithSuppliers)

		query = query & " AND ParamTicket.Ticket_CompanyCode=Ticket.CompanyCode"
		query = query & " AND ParamTicket.Ticket_Code=Ticket.Code"
		query = query & " AND ParamTicket.Ticket_MinUnit=Ticket.MinUnit"

		query = query & GGlobal.GDI.OrderByClause(Company.Code, GDeclaration.EDataType.EDTProduct, "Ticket")

		' This call replaces the shared TicketResult. Starting it while another FindFirst/FindNext
		' sequence is in progress ends that sequence.
		FindFirstTicketWithExternalRef = GGlobal.MDB.ExecuteQueryWithResult(query, TicketResult, nbrOfRows)

        If nbrOfRows = 0 Then       ' When no fields were returned
            If TicketResult IsNot Nothing Then
                TicketResult.Close()
            End If
            FindFirstTicketWithExternalRef = False
        End If

        ' Initialize the properties 
        If FindFirstTicketWithExternalRef Then InitAllPropertiesTicket(TicketResult, Ticket)

        ' The error context records the company code, as in FindFirstTicket.
        If Not FindFirstTicketWithExternalRef Then
            GGlobal.GDI.Error.Class = "GMTicket"
            GGlobal.GDI.Error.Method = "FindFirstTicket"
            GGlobal.GDI.Error.Info = Company.Code.Value
        End If

    End Function

    ''' <summary>
    ''' Continues the cursor from FindFirstTicketWithExternalRef using the full initialiser. After
    ''' FindFirstTicket it would read columns that the short query never selected. At EOF it closes
    ''' the cursor and returns False without touching Ticket.
    ''' </summary>
    Public Function FindNextTicketWithExternalRef(ByRef Ticket As GData.GTicket) As Boolean
        '************************************************************
        ' Purpose: Gets next instance of the Ticket usager object
        '
        ' Inputs:  None
        ' Outputs: Ticket
        '************************************************************
        FindNextTicketWithExternalRef = True
        ' Set the current object to the next one 
        TicketResult.MoveNext()
        ' Check for error conditions:
        If TicketResult.EOF Then
            FindNextTicketWithExternalRef = False
            TicketResult.Close()
        End If
        ' Initialize the properties 
        If FindNextTicketWithExternalRef Then InitAllPropertiesTicket(TicketResult, Ticket)
    End Function

    ''' <summary>
    ''' Appends to Tickets every ticket of CompanyCode that matches the optional product type,
    ''' customer type, unit and usage filters, loading the short property set. Tickets must already
    ''' exist; it is added to, not cleared.
    ''' </summary>
    Public Function FindAllTickets(ByVal CompanyCode As GBasic.GBString, ByVal ProductType_CompanyCode As GBasic.GBString, ByVal ProductType_Code As GBasic.GBString, ByVal CustomerType_CompanyCode As GBasic.GBString, ByVal CustomerType_Code As GBasic.GBString, ByVal Unit_CompanyCode As GBasic.GBString, ByVal Unit_Code As GBasic.GBString, ByVal Usage As Short, ByRef Tickets As List(Of GData.GTicket)) As Boolean
        'purpose: Return a list of Tickets for one selection criteria
        Dim mdr As GBasic.GMDBResultSet = Nothing
        Dim query As String
        Dim nbrRows As Integer

        Dim nTicket As New GData.GTicket
        Try
            ' SELECT * supplies every column that InitTicket reads.
            query = "SELECT * FROM Ticket"


            query = query & " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal
            'optional criteria

            If ProductType_CompanyCode IsNot Nothing AndAlso Not String.IsNullOrEmpty(ProductType_CompanyCode.Value) Then
                ' Each optional criterion filters only when both its company code and its code are
                ' non-empty. A code given without its company code, or the reverse, is ignored.
                If ProductType_Code IsNot Nothing AndAlso Not String.IsNullOrEmpty(ProductType_Code.Value) Then
                    query = query & " AND ProductType_CompanyCode" & ProductType_CompanyCode.VBtoSQLEgal
                    query = query & " AND ProductType_Code" & ProductType_Code.VBtoSQLEgal
                End If
            End If
            If CustomerType_CompanyCode IsNot Nothing AndAlso Not String.IsNullOrEmpty(CustomerType_CompanyCode.Value) Then
                If CustomerType_Code IsNot Nothing AndAlso Not String.IsNullOrEmpty(CustomerType_Code.Value) Then
                    query = query & " AND CustomerType_CompanyCode" & CustomerType_CompanyCode.VBtoSQLEgal
                    query = query & " AND CustomerType_Code" & CustomerType_Code.VBtoSQLEgal
                End If
            End If
            If Unit_CompanyCode IsNot Nothing AndAlso Not String.IsNullOrEmpty(Unit_CompanyCode.Value) Then
                If Unit_Code IsNot Nothing AndAlso Not String.IsNullOrEmpty(Unit_Code.Value) Then
                    query = query & " AND Unit_CompanyCode" & Unit_CompanyCode.VBtoSQLEgal
                    query = query & " AND Unit_Code" & Unit_Code.VBtoSQLEgal
                End If
            End If
            ' A positive Usage keeps tickets whose unit range contains it. For example, Usage 3
            ' keeps MinUnit 1 to MaxUnit 5 but drops MinUnit 4 to MaxUnit 6. Zero or a negative
            ' value applies no range filter.
            If (Usage > 0) Then
                query = query & " AND MinUnit<=" & CStr(Usage)
                query = query & " AND MaxUnit>=" & CStr(Usage)

            End If

            query = query & GGlobal.GDI.OrderByClause(CompanyCode, GDeclaration.EDataType.EDTProduct, "")

            ' The row count is not checked, so a successful query with no rows returns True and
            ' adds nothing.
            FindAllTickets = GGlobal.MDB.ExecuteQueryWithResult(query, mdr, nbrRows)

            If FindAllTickets Then
                Do While Not mdr.EOF
                    InitTicket(mdr, nTicket)

                    Tickets.Add(nTicket)

                    ' A fresh GTicket is created after each Add so that the next row does not
                    ' overwrite an object already in the list.
                    nTicket = Nothing
                    nTicket = New GData.GTicket

                    mdr.MoveNext()
                Loop



            End If


            Return FindAllTickets
        Finally
            ' The Finally block closes the result set after the Return, and also when an exception
            ' leaves the Try block.
            If mdr IsNot Nothing Then
                mdr.Close()
            End If
        End Try

    End Function


    ''' <summary>
    ''' Copies one row of the long column list into Ticket. Every column named here must appear in
    ''' the calling query's select list; otherwise the lookup fails. Typed GBasic fields convert
    ''' through SQLToVB, while plain properties take the raw value, relying on Option Strict Off for
    ''' the implicit conversion.
    ''' </summary>
    Private Sub InitAllPropertiesTicket(ByVal ticketResult As GBasic.GMDBResultSet, ByRef Ticket As GData.GTicket)
        '************************************************************
        'Purpose: Populates the passed Ticket object with the values
        '       from the result set
        'Inputs:  TicketResult
        'Outputs: Ticket
        '************************************************************

        Ticket.CompanyCode.SQLToVB(ticketResult.rdoColumns("CompanyCode").Value)
        Ticket.Code.SQLToVB(ticketResult.rdoColumns("Code").Value)
        Ticket.MinUnit = ticketResult.rdoColumns("MinUnit").Value
        Ticket.MaxUnit = ticketResult.rdoColumns("MaxUnit").Value
        Ticket.TType = ticketResult.rdoColumns("Type").Value
        Ticket.ValidityDateType = ticketResult.rdoColumns("ValidityDateType").Value
        Ticket.ValidityDate.SQLToVB(ticketResult.rdoColumns("ValidityDate").Value)
        ' The boolean and price fields pass GGlobal.MDB.BaseType so that SQLToVB can interpret the
        ' stored value according to the database type in use.
        Ticket.EndSeason.SQLToVB(ticketResult.rdoColumns("EndSeason").Value, GGlobal.MDB.BaseType)
        Ticket.Duration.SQLToVB(ticketResult.rdoColumns("Duration").Value)
        Ticket.DurationUnit = ticketResult.rdoColumns("DurationUnit").Value
        Ticket.WithoutUsage.SQLToVB(ticketResult.rdoColumns("WithoutUsage").Value, GGlobal.MDB.BaseType)
        Ticket.Printable.SQLToVB(ticketResult.rdoColumns("Printable").Value, GGlobal.MDB.BaseType)
        Ticket.OnePrinting.SQLToVB(ticketResult.rdoColumns("OnePrinting").Value, GGlobal.MDB.BaseType)
        Ticket.Duplicate.SQLToVB(ticketResult.rdoColumns("Duplicate").Value, GGlobal.MDB.BaseType)
        Ticket.PriceMode = ticketResult.rdoColumns("PriceMode").Value
        Ticket.Tax_CompanyCode.SQLToVB(ticketResult.rdoColumns("Tax_CompanyCode").Value)
        Ticket.TaxCode.SQLToVB(ticketResult.rdoColumns("TaxCode").Value)
        Ticket.DefaultPrice.SQLToVB(ticketResult.rdoColumns("DefaultPrice").Value, GGlobal.MDB.BaseType)
        Ticket.ProrataPrice.SQLToVB(ticketResult.rdoColumns("ProrataPrice").Value, GGlobal.MDB.BaseType)
        Ticket.Discount.SQLToVB(ticketResult.rdoColumns("Discount").Value, GGlobal.MDB.BaseType)
        Ticket.Valid.SQLToVB(ticketResult.rdoColumns("Valid").Value, GGlobal.MDB.BaseType)
        Ticket.VariableSupport.SQLToVB(ticketResult.rdoColumns("VariableSupport").Value, GGlobal.MDB.BaseType)
        Ticket.Label.SQLToVB(ticketResult.rdoColumns("Label").Value)
        Ticket.InsertDate.SQLToVB(ticketResult.rdoColumns("InsertDate").Value)
        Ticket.UpdateDate.SQLToVB(ticketResult.rdoColumns("UpdateDate").Value)
        Ticket.ProductType_CompanyCode.SQLToVB(ticketResult.rdoColumns("ProductType_CompanyCode").Value)
        Ticket.ProductType_Code.SQLToVB(ticketResult.rdoColumns("ProductType_Code").Value)
        Ticket.CustomerType_CompanyCode.SQLToVB(ticketResult.rdoColumns("CustomerType_CompanyCode").Value)
        Ticket.CustomerType_Code.SQLToVB(ticketResult.rdoColumns("CustomerType_Code").Value)
        Ticket.Unit_CompanyCode.SQLToVB(ticketResult.rdoColumns("Unit_CompanyCode").Value)
        Ticket.Unit_Code.SQLToVB(ticketResult.rdoColumns("Unit_Code").Value)
        Ticket.Calendar_CompanyCode.SQLToVB(ticketResult.rdoColumns("Calendar_CompanyCode").Value)
        Ticket.Calendar_Code.SQLToVB(ticketResult.rdoColumns("Calendar_Code").Value)
        Ticket.Calendar_Type.SQLToVB(ticketResult.rdoColumns("Calendar_Type").Value)
        Ticket.SaleValidityRule = ticketResult.rdoColumns("SaleValidityRule").Value
        Ticket.Support_CompanyCode.SQLToVB(ticketResult.rdoColumns("Support_CompanyCode").Value)
        Ticket.Support_Code.SQLToVB(ticketResult.rdoColumns("Support_Code").Value)
        Ticket.CRetraining.SQLToVB(ticketResult.rdoColumns("CRetraining").Value, GGlobal.MDB.BaseType)
        Ticket.CRetrainingType = ticketResult.rdoColumns("CRetrainingType").Value
        Ticket.CDuplicate.SQLToVB(ticketResult.rdoColumns("CDuplicate").Value, GGlobal.MDB.BaseType)
        Ticket.CSupport_CompanyCode.SQLToVB(ticketResult.rdoColumns("CSupport_CompanyCode").Value)
        Ticket.CSupport_Code.SQLToVB(ticketResult.rdoColumns("CSupport_Code").Value)
        Ticket.CVariableSupport.SQLToVB(ticketResult.rdoColumns("CVariableSupport").Value, GGlobal.MDB.BaseType)
        Ticket.RefundTicket_CompanyCode.SQLToVB(ticketResult.rdoColumns("RefundTicket_CompanyCode").Value)
        Ticket.RefundTicket_Code.SQLToVB(ticketResult.rdoColumns("RefundTicket_Code").Value)
        Ticket.RefundTicket_MinUnit.SQLToVB(ticketResult.rdoColumns("RefundTicket_MinUnit").Value)
        Ticket.ReloadGroupTicket_CompanyCode.SQLToVB(ticketResult.rdoColumns("ReloadGroupTicket_CompanyCode").Value)
        Ticket.ReloadGroupTicket_Code.SQLToVB(ticketResult.rdoColumns("ReloadGroupTicket_Code").Value)
        ' Only PermissionType maps DBNull to 0 before assignment. The other directly assigned
        ' columns receive the raw value unchanged.
        Ticket.PermissionType = IIf(IsDBNull(ticketResult.rdoColumns("PermissionType").Value), 0, ticketResult.rdoColumns("PermissionType").Value)
        Ticket.PermissionNumberOfUnits.SQLToVB(ticketResult.rdoColumns("PermissionNumberOfUnits").Value)
        Ticket.DuplicatePrintingFormat_Code.SQLToVB(ticketResult.rdoColumns("DuplicatePrintingFormat_Code").Value)
        Ticket.DuplicatePrintingFormat_CompanyCode.SQLToVB(ticketResult.rdoColumns("DuplicatePrintingFormat_CompanyCode").Value)
        Ticket.ExternalRef.SQLToVB(ticketResult.rdoColumns("ExternalRef").Value)
        Ticket.DepositAllowed.SQLToVB(ticketResult.rdoColumns("DepositAllowed").Value)
        Ticket.B2CRequired.SQLToVB(ticketResult.rdoColumns("B2CRequired").Value)
        Ticket.PaylaterContractOver_CompanyCode.SQLToVB(ticketResult.rdoColumns("PaylaterContractOver_CompanyCode").Value)
        Ticket.PaylaterContractOver_Code.SQLToVB(ticketResult.rdoColumns("PaylaterContractOver_Code").Value)
        Ticket.PaylaterContractOver_Type = ticketResult.rdoColumns("PaylaterContractOver_Type").Value
        Ticket.PaylaterContractRefund_CompanyCode.SQLToVB(ticketResult.rdoColumns("PaylaterContractRefund_CompanyCode").Value)
        Ticket.PaylaterContractRefund_Code.SQLToVB(ticketResult.rdoColumns("PaylaterContractRefund_Code").Value)
        Ticket.PaylaterContractRefund_Type = ticketResult.rdoColumns("PaylaterContractRefund_Type").Value
        Ticket.LinkedCancelable.SQLToVB(ticketResult.rdoColumns("LinkedCancelable").Value)
        Ticket.TomorrowSaleAllowed.SQLToVB(ticketResult.rdoColumns("TomorrowSaleAllowed").Value)
        Ticket.DepositRequired.SQLToVB(ticketResult.rdoColumns("DepositRequired").Value)
        Ticket.SortOrder = ticketResult.rdoColumns("SortOrder").Value
        Ticket.UsedForStock.SQLToVB(ticketResult.rdoColumns("UsedForStock").Value)
    End Sub

    ''' <summary>
    ''' Copies the short column list, which FindFirstTicket, FindFirstTicketAllCompanies and
    ''' FindAllTickets all select, into Ticket. Calling it on the long query also works, because
    ''' these columns are a subset of that list.
    ''' </summary>
    Private Sub InitTicket(ByVal ticketResult As GBasic.GMDBResultSet, ByRef Ticket As GData.GTicket)
        '************************************************************
        'Purpose: Populates the passed Ticket object with the values
        '       from the result set
        'Inputs:  TicketResult
        'Outputs: Ticket
        '************************************************************

        Ticket.CompanyCode.SQLToVB(ticketResult.rdoColumns("CompanyCode").Value)
        Ticket.Code.SQLToVB(ticketResult.rdoColumns("Code").Value)
        Ticket.MinUnit = ticketResult.rdoColumns("MinUnit").Value
        Ticket.MaxUnit = ticketResult.rdoColumns("MaxUnit").Value
        Ticket.TType = ticketResult.rdoColumns("Type").Value
        Ticket.Label.SQLToVB(ticketResult.rdoColumns("Label").Value)
        Ticket.InsertDate.SQLToVB(ticketResult.rdoColumns("InsertDate").Value)
        Ticket.UpdateDate.SQLToVB(ticketResult.rdoColumns("UpdateDate").Value)
        Ticket.ProductType_CompanyCode.SQLToVB(ticketResult.rdoColumns("ProductType_CompanyCode").Value)
        Ticket.ProductType_Code.SQLToVB(ticketResult.rdoColumns("ProductType_Code").Value)
        Ticket.CustomerType_CompanyCode.SQLToVB(ticketResult.rdoColumns("CustomerType_CompanyCode").Value)
        Ticket.CustomerType_Code.SQLToVB(ticketResult.rdoColumns("CustomerType_Code").Value)
        Ticket.Unit_CompanyCode.SQLToVB(ticketResult.rdoColumns("Unit_CompanyCode").Value)
        Ticket.Unit_Code.SQLToVB(ticketResult.rdoColumns("Unit_Code").Value)
        Ticket.UsedForStock.SQLToVB(ticketResult.rdoColumns("UsedForStock").Value)
        Ticket.SortOrder = ticketResult.rdoColumns("SortOrder").Value

    End Sub

    ''' <summary>
    ''' Looks up the GroupTicket row for the ticket's full key whose Group_Type is the code returned
    ''' for EGTCTYPE. On success it writes that row's Group_Code into TicketGroupCode.
    ''' </summary>
    Public Function GetTypeOfTicket(ByRef TicketGroupCode As GBasic.GBString, ByVal Ticket As GData.GTicket) As Boolean

        Dim mdr As GBasic.GMDBResultSet = Nothing
        Dim query As String
        Dim nbrRows As Integer

        query = "SELECT Group_Code"
        query &= " FROM GroupTicket"
        query &= " WHERE Ticket_CompanyCode" & Ticket.CompanyCode.VBtoSQLEgal
        ' The group type value comes from GetGroupTypeCode and is not a literal, so the condition
        ' follows whatever code that lookup returns.
        query &= " AND Group_Type" & GGlobal.GDI.GetGroupTypeCode(GDeclaration.EGroupTypeCode.EGTCTYPE).VBtoSQLEgal
        query &= " AND Ticket_Code" & Ticket.Code.VBtoSQLEgal
        query &= " AND Ticket_MinUnit=" & CStr(Ticket.MinUnit)

        GetTypeOfTicket = GGlobal.MDB.ExecuteQueryWithResult(query, mdr, nbrRows)
        ' Success needs exactly one row. With zero rows, or two rows for the same ticket, the
        ' result is False and TicketGroupCode keeps its previous value.
        GetTypeOfTicket = GetTypeOfTicket And nbrRows = 1

        If GetTypeOfTicket Then
            TicketGroupCode.SQLToVB(mdr.rdoColumns("Group_Code"))
        End If

        ' The result set is closed on every path, including when the row count made the lookup
        ' fail.
        If mdr IsNot Nothing Then mdr.Close()

        Return GetTypeOfTicket

    End Function
End Class
