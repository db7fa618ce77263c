' Reads and writes the ProductType and CustomerType tables, and reads Ticket rows, through the MDB
' database object, building each SQL statement as text from the G-typed values. Write methods take
' a GCommit flag: when True the method opens and ends its own transaction, otherwise its
' statements run inside whatever transaction the caller holds. Failures come back as False, with
' GDI.Error filled with the class, the method and the key involved. Each FindFirst and FindNext
' pair shares an open result set kept in a field, so FindFirst must run before FindNext. The sort
' order updates first reset the rows of the listed companies to 0 and then number the rows in list
' order.
Imports GCls
Imports GDeclaration
Imports GBasic
Partial Friend Class GMTicket
    Private LinkTicketResult As GMDBResultSet
    Private PriceGroupCode As New GBString
    Private PriceGroupCompanyCode As New GBString
    Private TicketResult As GMDBResultSet
    ''' <summary>
    ''' Open cursor shared by FindFirstProductType and FindNextProductType. It is set to Nothing
    ''' when no row is found or when the rows run out, and is closed before a new
    ''' FindFirstProductType query.
    ''' </summary>
    Private ProductTypeResult As GMDBResultSet
    ''' <summary>
    ''' Open cursor shared by FindFirstCustomerType and FindNextCustomerType, kept the same way as
    ''' ProductTypeResult.
    ''' </summary>
    Private CustomerTypeResult As GMDBResultSet
    Private UnitResult As GMDBResultSet
    Private Const MyDomain As EGDDomain = EGDDomain.EGDDGMTicket

    '****************************************************************************************
    '
    'Class to manage Tickets
    '
    '****************************************************************************************

    '*************************************************************************************
    'GFunction: AddNewProductType
    'Description: Add a new ProductType
    'Inputs: ProductType
    'Outputs:
    'Returns:
    'Assumptions:
    'All Calls To Functions In Order Of Appearance
    '*************************************************************************************
    Public Function AddNewProductType(ByVal ProductType As GProductType, ByVal GCommit As Boolean) As Boolean
        ' Flag stays True when GCommit is False, so the insert then runs in the caller's
        ' transaction without opening one here.
        Dim Flag As Boolean = True
        Dim Query As String = " INSERT INTO ProductType (CompanyCode,Code,Label,InsertDate,UpdateDate,ExternalRef,SortOrder)"
        ' Each VBtoSQL call renders the field as a SQL literal. The values must stay in the same
        ' order as the column list above.
        Query &= " VALUES (" & ProductType.CompanyCode.VBtoSQL
        Query &= "," & ProductType.Code.VBtoSQL
        Query &= "," & ProductType.Label.VBtoSQL
        ' Dates are formatted for MDB.BaseType, so the literal matches the kind of database in
        ' use.
        Query &= "," & ProductType.InsertDate.DateTimeVBtoSQL(MDB.BaseType)
        Query &= "," & ProductType.UpdateDate.DateTimeVBtoSQL(MDB.BaseType)
        Query &= "," & ProductType.ExternalRef.VBtoSQL
        ' SortOrder is numeric and is appended without quotes.
        Query &= "," & ProductType.SortOrder
        Query &= ")"
        ' The insert runs only if the transaction opened. Flag is then passed to EndTransaction,
        ' so the result of the insert decides how the transaction ends.
        If GCommit Then Flag = MDB.BeginTransaction
        If Flag Then Flag = MDB.ExecuteQuery(Query)
        If GCommit Then MDB.EndTransaction(Flag)
        ' The key goes into GDI.Error.Info so the caller can report which row failed.
        If Not Flag Then
            GDI.Error.Class = "GMTicket"
            GDI.Error.Method = "AddNewProductType"
            GDI.Error.Info = ProductType.CompanyCode.Value & " " & ProductType.Code.Value
        End If
        Return Flag
    End Function

    '*************************************************************************************
    'GFunction: UpdateProductType
    'Description: Update an exisiting ProductType
    'Inputs: ProductType
    'Outputs:
    'Returns:
    'Assumptions:
    'All Calls To Functions In Order Of Appearance
    '*************************************************************************************
    Public Function UpdateProductType(ByVal ProductType As GProductType, ByVal GCommit As Boolean) As Boolean
        Dim Flag As Boolean = True
        Dim Query As String = " UPDATE ProductType SET "

        ' CompanyCode and Code form the key and are used only in the WHERE clause. InsertDate is
        ' never rewritten.
        Query &= " Label=" & ProductType.Label.VBtoSQL
        Query &= ",UpdateDate = " & ProductType.UpdateDate.DateTimeVBtoSQL(MDB.BaseType)
        Query &= ",ExternalRef=" & ProductType.ExternalRef.VBtoSQL
        Query &= ",SortOrder=" & ProductType.SortOrder
        ' VBtoSQLEgal supplies the comparison operator together with the value, which is why no
        ' "=" follows the column name.
        Query &= " WHERE CompanyCode" & ProductType.CompanyCode.VBtoSQLEgal
        Query &= " AND Code" & ProductType.Code.VBtoSQLEgal

        If GCommit Then Flag = MDB.BeginTransaction
        If Flag Then
            Flag = MDB.ExecuteQuery(Query)
        End If
        If GCommit Then MDB.EndTransaction(Flag)
        If Not Flag Then
            GDI.Error.Class = "GMTicket"
            GDI.Error.Method = "UpdateProductType"
            GDI.Error.Info = ProductType.CompanyCode.Value & " " & ProductType.Code.Value
        End If
        Return Flag
    End Function

    '*************************************************************************************
    'Function: UpdateProductTypeSortOrder
    'Description: Update ProductType sort order
    'Inputs: ProductType
    'Outputs:
    'Returns:
    'Assumptions:
    '*************************************************************************************
    Public Function UpdateProductTypeSortOrder _
        (ByVal ProductTypes As List(Of GProductType), ByVal GCommit As Boolean) As Boolean
        ' Flag starts False, so the method returns False when the reset fails and none of the
        ' renumbering runs.
        Dim Flag As Boolean = False
        Dim Query As String
        ' Numbers start at 1 and run across the whole list in list order, whatever the company of
        ' each item. Example: a list A, B, C gives A=1, B=2, C=3.
        Dim SortOrder As Long = 1
        Dim CompanyCode As New GBString

        ' The reset sets SortOrder to 0 on the ProductType rows of the listed companies only. With
        ' GCommit True it runs in the same transaction as the renumbering, so a later failure here
        ' brings back the previous order.
        If ResetListedSortOrder("ProductType", ProductTypes.Select(Function(ProductType) ProductType.CompanyCode), GCommit) Then
            Flag = True
            For Each ProductType As GProductType In ProductTypes
                Query = "UPDATE ProductType SET"
                Query &= " SortOrder=" & SortOrder
                Query &= " WHERE CompanyCode" & ProductType.CompanyCode.VBtoSQLEgal
                Query &= " AND Code" & ProductType.Code.VBtoSQLEgal

                If Flag Then Flag = MDB.ExecuteQuery(Query)

                ' This increments even for the last item, so after three items SortOrder is 4,
                ' which is the value the trailing update gives to the unlisted rows.
                SortOrder = SortOrder + 1
                ' Only the company of the last item processed is kept, which is why the trailing
                ' update covers that one company.
                CompanyCode.Value = ProductType.CompanyCode.Value
                If Not Flag Then
                    GDI.Error.Class = "GMTicket"
                    GDI.Error.Method = "UpdateProductTypeSortOrder"
                    GDI.Error.Info = ProductType.CompanyCode.Value & " " & ProductType.Code.Value
                    Exit For
                End If
            Next
            ' Rows of that company that were left out of the list are still at 0 after the reset,
            ' and they all get the next number. Example: after three listed items are numbered,
            ' every remaining row gets 4, so those rows tie and follow the listed ones. Unlisted
            ' rows of other listed companies keep 0.
            If Flag Then
                Query = "UPDATE ProductType SET"
                Query &= " SortOrder=" & SortOrder
                Query &= " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal
                Query &= " AND SortOrder=0"
                Flag = MDB.ExecuteQuery(Query)
                If Not Flag Then
                    GDI.Error.Class = "GMTicket"
                    GDI.Error.Method = "UpdateProductTypeSortOrder"
                    GDI.Error.Info = CompanyCode.Value
                End If
            End If
            ' This ends the transaction that ResetListedSortOrder opened when GCommit is True.
            ' When the reset fails, ResetListedSortOrder has already ended it and this line is not
            ' reached.
            If GCommit Then MDB.EndTransaction(Flag)
        End If
        Return Flag
    End Function

    '*************************************************************************************
    'Function: ResetListedSortOrder
    'Description: Open the transaction when GCommit is True and reset the sort order of the
    ' rows of Table of the listed companies. On failure the transaction is ended.
    'Inputs: Table, CompanyCodes
    'Outputs:
    'Returns:
    'Assumptions:
    '*************************************************************************************
    Private Function ResetListedSortOrder _
        (ByVal Table As String, ByVal CompanyCodes As IEnumerable(Of GBString), ByVal GCommit As Boolean) As Boolean
        ' On success the transaction opened here is left open, and the caller must end it after
        ' its own statements. Only on failure is it ended here.
        Dim Flag As Boolean = True
        If GCommit Then Flag = MDB.BeginTransaction
        If Flag Then Flag = ResetCompaniesSortOrder(Table, CompanyCodes)
        If Not Flag Then
            If GCommit Then MDB.EndTransaction(Flag)
            GDI.Error.Class = "GMTicket"
            GDI.Error.Method = "ResetListedSortOrder"
            GDI.Error.Info = Table
        End If
        Return Flag
    End Function

    '*************************************************************************************
    'Function: DeleteProductType
    'Description: Delete a ProductType
    'Inputs: ProductType
    'Outputs: ProductType
    'Returns:
    'Assumptions:
    '*************************************************************************************
    Public Function DeleteProductType(ByVal ProductType As GProductType, ByVal GCommit As Boolean) As Boolean
        Dim Flag As Boolean = True
        Dim Query As String
        If GCommit Then Flag = MDB.BeginTransaction
        ' Localized labels of the type are deleted first, inside the transaction opened above. If
        ' that step fails, the row delete is skipped.
        If Flag Then Flag = MLocalizedLabel.DeleteAll(ProductType.CompanyCode, ProductType.Code, 0, _
            ELocalizationObjectType.EProductType, False)
        ' The query is built even when Flag is already False, but it only runs when Flag is still
        ' True.
        Query = "DELETE FROM ProductType"
        Query &= " WHERE CompanyCode" & ProductType.CompanyCode.VBtoSQLEgal
        Query &= " AND Code" & ProductType.Code.VBtoSQLEgal

        If Flag Then Flag = MDB.ExecuteQuery(Query)

        ' Both deletes share one EndTransaction call, so with GCommit True they succeed or fail
        ' together.
        If GCommit Then MDB.EndTransaction(Flag)
        If Not Flag Then
            GDI.Error.Class = "GMTicket"
            GDI.Error.Method = "DeleteProductType"
            GDI.Error.Info = ProductType.CompanyCode.Value & " " & ProductType.Code.Value
        End If
        Return Flag
    End Function

    '*************************************************************************************
    'Procedure: ResetProductTypeSortOrder
    'Description: reset the sort order for every ProductType
    'Inputs:
    'Outputs:
    'Returns:
    'Assumptions:
    '*************************************************************************************
    Public Function ResetProductTypeSortOrder(ByVal GCommit As Boolean) As Boolean
        Dim Flag As Boolean = True
        ' There is no WHERE clause, so every ProductType row of every company goes back to 0.
        Dim Query As String = "UPDATE ProductType SET"
        Query &= " SortOrder=0"
        If GCommit Then Flag = MDB.BeginTransaction
        If Flag Then Flag = MDB.ExecuteQuery(Query)
        If GCommit Then MDB.EndTransaction(Flag)
        If Not Flag Then
            GDI.Error.Class = "GMTicket"
            GDI.Error.Method = "ResetProductTypeSortOrder"
            GDI.Error.Info = String.Empty
        End If
        Return Flag
    End Function

    '*************************************************************************************
    'GFunction: FindProductType
    'Description: Find a ProductType
    'Inputs: CompanyCode, ProductTypeCode
    'Outputs:
    'Returns: True if found
    'Assumptions:
    'All Calls To Functions In Order Of Appearance
    '*************************************************************************************
    Public Function FindProductType _
        (ByVal CompanyCode As GBasic.GBString, ByVal Code As GBasic.GBString, _
        ByRef ProductType As GProductType) As Boolean

        Dim Flag As Boolean
        Dim RSet As GMDBResultSet = Nothing
        Dim NumRows As Integer
        Flag = True
        Dim Query As String

        Query = " SELECT CompanyCode,Code,Label,InsertDate,UpdateDate,ExternalRef,SortOrder FROM ProductType "
        Query &= " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal
        Query &= " AND Code" & Code.VBtoSQLEgal

        Flag = MDB.ExecuteQueryWithResult(Query, RSet, NumRows)
        If Flag Then
            ' Both zero rows and more than one row count as not found. An info-level error is
            ' recorded and ProductType is left untouched.
            If NumRows <> 1 Then
                GDI.Error.Init _
                                               (MMessage, EMErrorMessage.EMErrorSearchField, 0, EErrorLevel.EInfo, _
                                                    "GMTicket", "FindProductType", CompanyCode.Value & " " & Code.Value, "", 0, "")
                Flag = False
            Else
                InitProductTypeFromResultSet(RSet, ProductType)
            End If
        End If

        ' The result set is closed on every path that created it, found or not.
        If RSet IsNot Nothing Then RSet.Close()
        Return Flag
    End Function

    ''' <summary>
    ''' Matches ExternalRef across all companies. Returns Nothing when the query fails, and an empty
    ''' collection when no row matches.
    ''' </summary>
    Public Function FindProductTypeByExternalRef _
        (ByVal ExternalRef As GBasic.GBString) As GGenericCollection(Of GProductType)

        Dim Flag As Boolean
        Dim RSet As GMDBResultSet = Nothing
        Dim NumRows As Integer
        Dim ProductType As GGenericCollection(Of GProductType) = Nothing
        ProductType = Nothing

        Flag = True
        Dim Query As String

        Query = " SELECT CompanyCode,Code,Label,InsertDate,UpdateDate,ExternalRef,SortOrder FROM ProductType "
        Query &= " WHERE ExternalRef" & ExternalRef.VBtoSQLEgal

        Flag = MDB.ExecuteQueryWithResult(Query, RSet, NumRows)
        If Flag Then
            ProductType = New GGenericCollection(Of GProductType)
            While Not RSet.EOF
                ' A new object is made for each row so that the collection entries do not share
                ' one instance.
                Dim pProductType As New GProductType
                InitProductTypeFromResultSet(RSet, pProductType)
                ProductType.Add(pProductType, Nothing, Nothing, Nothing)
                RSet.MoveNext()
            End While
        End If

        If RSet IsNot Nothing Then RSet.Close()
        Return ProductType
    End Function

    '*************************************************************************************
    'GFunction: FindFirstProductType
    'Description: Find First ProductType of a Company
    'Inputs: Company
    'Outputs: ProductType
    'Returns: True if found
    'Assumptions:
    '*************************************************************************************
    Public Function FindFirstProductType _
        (ByRef Company As GCompany, ByVal WithSuppliers As Boolean, ByRef ProductType As GProductType) As Boolean
        Dim Flag As Boolean = True
        Dim NumRows As Integer
        Dim Query As String

        Query = " SELECT CompanyCode,Code,Label,InsertDate,UpdateDate,ExternalRef,SortOrder FROM ProductType "
        ' ConfigCodeToSQLEgal builds the condition on CompanyCode from the company, and
        ' WithSuppliers is passed on to it unchanged.
        Query &= " WHERE CompanyCode" & Company.ConfigCodeToSQLEgal(WithSuppliers)
        ' The ordering comes from GDI.OrderByClause for this company and the product category data
        ' type, so FindNext returns rows in that order.
        Query &= GDI.OrderByClause(Company.Code, EDataType.EDTProductCategory, "")
        ' A cursor left open by an earlier enumeration is closed before the new query replaces it.
        If ProductTypeResult IsNot Nothing Then ProductTypeResult.Close()
        ProductTypeResult = Nothing
        Flag = MDB.ExecuteQueryWithResult(Query, ProductTypeResult, NumRows)
        ' With no rows the cursor is released at once, so FindNextProductType must not be called
        ' after this returns False.
        If NumRows = 0 Then
            If ProductTypeResult IsNot Nothing Then ProductTypeResult.Close()
            ProductTypeResult = Nothing
            Flag = False
        End If
        ' On success the cursor stays open on the first row, and FindNextProductType moves on from
        ' there.
        If Flag Then _
            InitProductTypeFromResultSet(ProductTypeResult, ProductType)
        If Not Flag Then
            GDI.Error.Class = "GMTicket"
            GDI.Error.Method = "FindFirstProductType"
            GDI.Error.Info = Company.Code.Value
        End If
        Return Flag
    End Function

    '*************************************************************************************
    'GFunction: FindNextProductType
    'Description: Find next ProductType
    'Inputs:
    'Outputs: ProductType
    'Returns: True if found
    'Assumptions: FindFirstProductType must be called before
    '*************************************************************************************
    Public Function FindNextProductType(ByRef ProductType As GProductType) As Boolean
        Dim Flag As Boolean = True
        ' Moves first and reads afterwards, because FindFirstProductType has already consumed the
        ' current row. ProductTypeResult must not be Nothing here.
        ProductTypeResult.MoveNext()
        ' At the end the cursor is closed and cleared. Calling again afterwards needs a new
        ' FindFirstProductType.
        If ProductTypeResult.EOF Then
            Flag = False
            ProductTypeResult.Close()
            ProductTypeResult = Nothing
        End If
        If Flag Then _
            InitProductTypeFromResultSet _
            (ProductTypeResult, ProductType)
        Return Flag
    End Function

    '*************************************************************************************
    'Function: FindAllProductTypes
    'Description: Find all the ProductType corresponding to criteria
    'Inputs:
    'Outputs: ProductTypes
    'Returns: True if found
    'Assumptions:
    '
    '*************************************************************************************
    Public Function FindAllProductTypes _
        (ByVal CompanyCode As GBasic.GBString, ByRef ProductTypes As List(Of GProductType)) As Boolean
        Dim Flag As Boolean
        Dim RSet As GMDBResultSet = Nothing
        Dim NumRows As Integer
        Flag = True
        Dim Query As String
        Dim pProductType As New GProductType
        Try
            ' SELECT * works because InitProductTypeFromResultSet reads the columns by name, not
            ' by position.
            Query = " SELECT * FROM ProductType "
            Query &= " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal
            Query &= GDI.OrderByClause(CompanyCode, EDataType.EDTProductCategory, "")

            Flag = MDB.ExecuteQueryWithResult(Query, RSet, NumRows)

            If Flag Then
                While Not RSet.EOF
                    ' After each Add a fresh GProductType is created, so every list entry is a
                    ' separate object.
                    InitProductTypeFromResultSet(RSet, pProductType)
                    ProductTypes.Add(pProductType)
                    pProductType = Nothing
                    pProductType = New GProductType
                    RSet.MoveNext()
                End While
            End If
            ' Returns True even when no row matches. Rows are appended to the caller's list, which
            ' must already exist and is not cleared here.
            FindAllProductTypes = Flag
        Finally
            ' Finally closes the result set even if reading a row throws.
            If RSet IsNot Nothing Then RSet.Close()
        End Try

    End Function
    '*************************************************************************************
    'Procedure: InitProductTypeFromResultSet
    'Description: Init a ProductType from the current record of a result set
    'Inputs: ProductTypeResult
    'Outputs: ProductType
    'Returns:
    'Assumptions:
    ' call the selection
    '*************************************************************************************
    Private Sub InitProductTypeFromResultSet _
        (ByRef ProductTypeResult As GMDBResultSet, ByRef ProductType As GProductType)
        ' Fills the object in place from the current record. Any query passed in must select these
        ' seven columns by these names.
        ProductType.CompanyCode.SQLToVB(ProductTypeResult.rdoColumns("CompanyCode").Value)
        ProductType.Code.SQLToVB(ProductTypeResult.rdoColumns("Code").Value)
        ProductType.Label.SQLToVB(ProductTypeResult.rdoColumns("Label").Value)
        ProductType.InsertDate.SQLToVB(ProductTypeResult.rdoColumns("InsertDate").Value)
        ProductType.UpdateDate.SQLToVB(ProductTypeResult.rdoColumns("UpdateDate").Value)
        ProductType.ExternalRef.SQLToVB(ProductTypeResult.rdoColumns("ExternalRef").Value)
        ProductType.SortOrder = ProductTypeResult.rdoColumns("SortOrder").Value
    End Sub

    '*************************************************************************************
    'GFunction: GetAllTicketsFromCategory
    'Description: Get All the Tickets reference given Category (select)
    'Inputs:
    'Outputs:
    'Returns:
    'Assumptions:
    ' used for Category tables completion !!!!
    '*************************************************************************************
    Public Function GetAllTicketsFromCategory(ByVal Unit As GUnit) As GCollectionGTicket
        ' The filter begins with " AND" because it is appended after the join conditions of the
        ' shared query. The company code is matched both for the ticket itself and for the Unit
        ' reference.
        Dim Filter As String = ""
        Filter &= " AND Ticket.CompanyCode" & Unit.CompanyCode.VBtoSQLEgal
        Filter &= " AND Ticket.Unit_CompanyCode" & Unit.CompanyCode.VBtoSQLEgal
        Filter &= " AND Ticket.Unit_Code" & Unit.Code.VBtoSQLEgal
        Return GetAllTicketsFromCategory(Filter)
    End Function

    '*************************************************************************************
    'GFunction: GetAllTicketsFromCategory
    'Description: Get All the Tickets reference given Category (select)
    'Inputs:
    'Outputs:
    'Returns:
    'Assumptions:
    ' used for Category tables completion !!!!
    '*************************************************************************************
    Public Function GetAllTicketsFromCategory(ByVal CustomerType As GCustomerType) As GCollectionGTicket
        Dim Filter As String = ""

        ' Matches tickets of this company that refer to this CustomerType through its company and
        ' code.
        Filter &= " AND Ticket.CompanyCode" & CustomerType.CompanyCode.VBtoSQLEgal
        Filter &= " AND Ticket.CustomerType_CompanyCode" & CustomerType.CompanyCode.VBtoSQLEgal
        Filter &= " AND Ticket.CustomerType_Code" & CustomerType.Code.VBtoSQLEgal
        Return GetAllTicketsFromCategory(Filter)
    End Function

    '*************************************************************************************
    'GFunction: GetAllTicketsFromCategory
    'Description: Get All the Tickets reference given Category (select)
    'Inputs:
    'Outputs:
    'Returns:
    'Assumptions:
    ' used for Category tables completion !!!!
    '*************************************************************************************
    Public Function GetAllTicketsFromCategory(ByVal ProductType As GProductType) As GCollectionGTicket
        Dim Filter As String = ""
        ' Matches tickets of this company that refer to this ProductType through its company and
        ' code.
        Filter &= " AND Ticket.CompanyCode" & ProductType.CompanyCode.VBtoSQLEgal
        Filter &= " AND Ticket.ProductType_CompanyCode" & ProductType.CompanyCode.VBtoSQLEgal
        Filter &= " AND Ticket.ProductType_Code" & ProductType.Code.VBtoSQLEgal
        Return GetAllTicketsFromCategory(Filter)
    End Function

    '*************************************************************************************
    'GFunction: GetAllTicketsFromCategory
    'Description: Get All the Tickets associated to a given validity
    'Inputs:
    'Outputs:
    'Returns:
    'Assumptions:
    '*************************************************************************************
    Public Function GetAllTicketsFromCategory(ByVal Validity As GValidity) As GCollectionGTicket
        Dim Filter As String = ""

        ' A validity is matched through the Unit reference columns, using its code. MinUnit must
        ' also equal Validity.Usage, so only tickets of that usage are returned.
        Filter &= " AND Ticket.CompanyCode" & Validity.CompanyCode.VBtoSQLEgal
        Filter &= " AND Ticket.Unit_CompanyCode" & Validity.CompanyCode.VBtoSQLEgal
        Filter &= " AND Ticket.Unit_Code" & Validity.Code.VBtoSQLEgal
        Filter &= " AND Ticket.MinUnit=" & Validity.Usage

        Return GetAllTicketsFromCategory(Filter)
    End Function


    '*************************************************************************************
    'GFunction: GetAllTicketsFromCategory
    'Description: Get All the Tickets for given Criteria
    'Inputs:
    'Outputs:
    'Returns:
    'Assumptions:
    '*************************************************************************************
    Private Function GetAllTicketsFromCategory(ByVal filter As String) As GCollectionGTicket
        Dim Flag As Boolean = True
        Dim Query As String
        Dim RSet As GMDBResultSet = Nothing
        Dim Collection As New GCollectionGTicket
        Dim Ticket As GTicket

        Query = " SELECT Ticket.CompanyCode,Code,MinUnit,MaxUnit,Type,Label,UsedForStock,ValidityDateType,Duration,"
        Query &= "DurationUnit,WithoutUsage,ValidityDate,EndSeason,Printable,OnePrinting,Duplicate,PriceMode,Tax_CompanyCode,TaxCode,"
        Query &= "DefaultPrice,ProrataPrice,Discount,Valid,VariableSupport,InsertDate,UpdateDate,"
        Query &= "ProductType_CompanyCode,ProductType_Code,CustomerType_CompanyCode,CustomerType_Code,"
        Query &= "Unit_CompanyCode,Unit_Code,Calendar_CompanyCode,Calendar_Code,"
        Query &= "Calendar_Type,SaleValidityRule,Support_CompanyCode,Support_Code,"
        Query &= "CRetraining,CRetrainingType,CDuplicate,"
        Query &= "CSupport_CompanyCode,CSupport_Code,CVariableSupport,"
        Query &= "RefundTicket_CompanyCode,RefundTicket_Code,RefundTicket_MinUnit,"
        Query &= "ReloadGroupTicket_CompanyCode,ReloadGroupTicket_Code, PermissionType, PermissionNumberOfUnits,"
        Query &= "DuplicatePrintingFormat_Code,DuplicatePrintingFormat_CompanyCode,ExternalRef,DepositAllowed,B2CRequired,"
        Query &= "PaylaterContractOver_CompanyCode,PaylaterContractOver_Code,PaylaterContractOver_Type,PaylaterContractRefund_CompanyCode,"
        Query &= "PaylaterContractRefund_Code,PaylaterContractRefund_Type,LinkedCancelable,SortOrder,TomorrowSaleAllowed,DepositRequired"
        Query &= " FROM Ticket, ParamTicket"
        ' The three-part key (CompanyCode, Code, MinUnit) joins each ticket to its ParamTicket
        ' rows. Only rows for GDI.ReservedPriceGroup count, so a ticket without such a row is left
        ' out.
        Query &= " WHERE ParamTicket.Ticket_CompanyCode=Ticket.CompanyCode"
        Query &= " AND ParamTicket.Ticket_Code=Ticket.Code"
        Query &= " AND ParamTicket.Ticket_MinUnit=Ticket.MinUnit"
        Query &= " AND ParamTicket.PriceGroup_Code=" & GDI.ReservedPriceGroup.VBtoSQL

        ' The filter text comes from the public overloads and extends the WHERE clause.
        Query &= filter

        Query &= " ORDER BY Code, MinUnit"

        ' This variant returns no row count. When the query fails, the empty collection is still
        ' returned, so callers cannot tell a failure from no match.
        Flag = MDB.ExecuteQueryWithResultNoNbr(Query, RSet)
        If Flag Then
            While Not RSet.EOF
                ' A new GTicket is made for each row, filled by InitAllPropertiesTicket from the
                ' current record.
                Ticket = New GTicket
                InitAllPropertiesTicket(RSet, Ticket)
                Collection.Add(Ticket, Nothing, Nothing, Nothing)
                RSet.MoveNext()
            End While
        End If
        If RSet IsNot Nothing Then RSet.Close()
        Return Collection
    End Function


    '*************************************************************************************
    'GFunction: AddNewCustomerType
    'Description: Add a new CustumerType
    'Inputs: CustomerType
    'Outputs:
    'Returns:
    'Assumptions:
    'All Calls To Functions In Order Of Appearance
    '*************************************************************************************
    Public Function AddNewCustomerType _
        (ByVal CustomerType As GCustomerType, ByVal GCommit As Boolean) As Boolean

        Dim Flag As Boolean = True
        Dim Query As String = " INSERT INTO CustomerType (CompanyCode,Code,Label,AgeMin,AgeMax,InsertDate,UpdateDate,ExternalRef,SortOrder)"
        Query &= " VALUES (" & CustomerType.CompanyCode.VBtoSQL
        Query &= "," & CustomerType.Code.VBtoSQL
        Query &= "," & CustomerType.Label.VBtoSQL
        ' -1 marks an unset age and is stored as NULL. Example: AgeMin 12 and AgeMax -1 append
        ' ",12,NULL".
        If CustomerType.AgeMin <> -1 Then
            Query &= "," & CustomerType.AgeMin
        Else
            Query &= ",NULL"
        End If
        If CustomerType.AgeMax <> -1 Then
            Query &= "," & CustomerType.AgeMax
        Else
            Query &= ",NULL"
        End If
        Query &= "," & CustomerType.InsertDate.DateTimeVBtoSQL(MDB.BaseType)
        Query &= "," & CustomerType.UpdateDate.DateTimeVBtoSQL(MDB.BaseType)
        Query &= "," & CustomerType.ExternalRef.VBtoSQL
        Query &= "," & CustomerType.SortOrder
        Query &= ")"
        If GCommit Then Flag = MDB.BeginTransaction
        If Flag Then Flag = MDB.ExecuteQuery(Query)
        If GCommit Then MDB.EndTransaction(Flag)
        If Not Flag Then
            GDI.Error.Class = "GMTicket"
            GDI.Error.Method = "AddNewCustomerType"
            GDI.Error.Info = CustomerType.CompanyCode.Value & " " & CustomerType.Code.Value
        End If
        Return Flag
    End Function

    '*************************************************************************************
    'Function: UpdateCustomerType
    'Description: Update CustomerType
    'Inputs: CustomerType
    'Outputs:
    'Returns:
    'Assumptions:
    '*************************************************************************************
    Public Function UpdateCustomerType _
        (ByVal CustomerType As GCustomerType, ByVal GCommit As Boolean) As Boolean
        Dim Flag As Boolean = True
        Dim Query As String = " UPDATE CustomerType SET "

        Query &= " Label=" & CustomerType.Label.VBtoSQL
        Query &= ",UpdateDate = " & CustomerType.UpdateDate.DateTimeVBtoSQL(MDB.BaseType)
        ' The same -1 convention applies: -1 writes NULL, so an update can also clear an age that
        ' was stored earlier.
        If CustomerType.AgeMin <> -1 Then
            Query &= ",AgeMin= " & CustomerType.AgeMin
        Else
            Query &= ",AgeMin=NULL"
        End If
        If CustomerType.AgeMax <> -1 Then
            Query &= ",AgeMax= " & CustomerType.AgeMax
        Else
            Query &= ",AgeMax= NULL"
        End If
        Query &= ",ExternalRef=" & CustomerType.ExternalRef.VBtoSQL
        Query &= ",SortOrder=" & CustomerType.SortOrder
        ' The key columns appear only in the WHERE clause, so the code of a CustomerType cannot be
        ' changed through this method.
        Query &= " WHERE CompanyCode" & CustomerType.CompanyCode.VBtoSQLEgal
        Query &= " AND Code" & CustomerType.Code.VBtoSQLEgal

        If GCommit Then Flag = MDB.BeginTransaction
        If Flag Then
            Flag = MDB.ExecuteQuery(Query)
        End If
        If GCommit Then MDB.EndTransaction(Flag)
        If Not Flag Then
            GDI.Error.Class = "GMTicket"
            GDI.Error.Method = "UpdateCustomerType"
            GDI.Error.Info = CustomerType.CompanyCode.Value & " " & CustomerType.Code.Value
        End If
        Return Flag
    End Function

    '*************************************************************************************
    'Function: UpdateCustomerTypeSortOrder
    'Description: Update CustomerType sort order
    'Inputs: CustomerType
    'Outputs:
    'Returns:
    'Assumptions:
    '*************************************************************************************
    Public Function UpdateCustomerTypeSortOrder _
        (ByVal CustomerTypes As List(Of GCustomerType), ByVal GCommit As Boolean) As Boolean
        Dim Flag As Boolean = False
        Dim Query As String
        Dim SortOrder As Long = 1
        Dim CompanyCode As New GBString
        ' This follows the same reset-then-renumber order as UpdateProductTypeSortOrder. The
        ' CustomerType rows of the listed companies go to 0 first, in the same transaction when
        ' GCommit is True.
        If ResetListedSortOrder("CustomerType", CustomerTypes.Select(Function(CustomerType) CustomerType.CompanyCode), GCommit) Then
            ' The transaction opened by ResetListedSortOrder stays open for the whole loop when
            ' GCommit is True.
            Flag = True
            For Each CustomerType As GCustomerType In CustomerTypes
                Query = "UPDATE CustomerType SET"
                Query &= " SortOrder=" & SortOrder
                Query &= " WHERE CompanyCode" & CustomerType.CompanyCode.VBtoSQLEgal
                Query &= " AND Code" & CustomerType.Code.VBtoSQLEgal

                If Flag Then Flag = MDB.ExecuteQuery(Query)

                ' Only the last item's company is kept for the trailing update, in the same way as
                ' for product types.
                CompanyCode.Value = CustomerType.CompanyCode.Value
                SortOrder = SortOrder + 1
                If Not Flag Then
                    GDI.Error.Class = "GMTicket"
                    GDI.Error.Method = "UpdateCustomerTypeSortOrder"
                    GDI.Error.Info = CustomerType.CompanyCode.Value & " " & CustomerType.Code.Value
                    Exit For
                End If
            Next
            If Flag Then
                Query = "UPDATE CustomerType SET"
                ' Unlisted rows of the last item's company all get this one next number, so they
                ' tie after the listed ones. Unlisted rows of other listed companies keep 0.
                Query &= " SortOrder=" & SortOrder
                Query &= " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal
                Query &= " AND SortOrder=0"
                Flag = MDB.ExecuteQuery(Query)
                If Not Flag Then
                    GDI.Error.Class = "GMTicket"
                    GDI.Error.Method = "UpdateCustomerTypeSortOrder"
                    GDI.Error.Info = CompanyCode.Value
                End If
            End If
            ' This ends the transaction that the reset opened. It is skipped when the reset fails,
            ' because the reset has already ended it.
            If GCommit Then MDB.EndTransaction(Flag)
        End If
        Return Flag
    End Function

    '*************************************************************************************
    'Function: DeleteCustomerType
    'Description: Delete a CustomerType
    'Inputs: CustomerType
    'Outputs:
    'Returns:
    'Assumptions:
    '*************************************************************************************
    Public Function DeleteCustomerType(ByRef CustomerType As GCustomerType, ByRef GCommit As Boolean) As Boolean
        Dim Flag As Boolean = True
        If GCommit Then Flag = MDB.BeginTransaction

        ' Labels are removed before the row and inside the same transaction. A failure here skips
        ' the row delete.
        If Flag Then Flag = MLocalizedLabel.DeleteAll(CustomerType.CompanyCode, CustomerType.Code, 0, _
            ELocalizationObjectType.ECustomerType, False)
        Dim Query As String = " DELETE FROM CustomerType "
        Query &= " WHERE CompanyCode" & CustomerType.CompanyCode.VBtoSQLEgal
        Query &= " AND Code" & CustomerType.Code.VBtoSQLEgal

        If Flag Then Flag = MDB.ExecuteQuery(Query)

        ' With GCommit True, the label delete and the row delete end together in one
        ' EndTransaction call.
        If GCommit Then MDB.EndTransaction(Flag)
        If Not Flag Then
            GDI.Error.Class = "GMTicket"
            GDI.Error.Method = "DeleteCustomerType"
            GDI.Error.Info = CustomerType.CompanyCode.Value & " " & CustomerType.Code.Value
        End If
        Return Flag
    End Function

    '*************************************************************************************
    'Procedure: ResetCustomerTypeSortOrder
    'Description: reset the sort order for every CustomerType
    'Inputs:
    'Outputs:
    'Returns:
    'Assumptions:
    '*************************************************************************************
    Public Function ResetCustomerTypeSortOrder(ByVal GCommit As Boolean) As Boolean
        Dim Flag As Boolean = True
        ' There is no WHERE clause, so this sets 0 on the CustomerType rows of all companies.
        Dim Query As String = "UPDATE CustomerType SET"
        Query &= " SortOrder=0"
        If GCommit Then Flag = MDB.BeginTransaction
        If Flag Then Flag = MDB.ExecuteQuery(Query)
        If GCommit Then MDB.EndTransaction(Flag)
        If Not Flag Then
            GDI.Error.Class = "GMTicket"
            GDI.Error.Method = "ResetCustomerTypeSortOrder"
            GDI.Error.Info = String.Empty
        End If
        Return Flag
    End Function

    '*************************************************************************************
    'GFunction: FindCustomerType
    'Description: Find a CustomerType
    'Inputs: CompanyCode, CustomerTypeCode
    'Outputs:
    'Returns: True if found
    'Assumptions:
    'All Calls To Functions In Order Of Appearance
    '*************************************************************************************
    Public Function FindCustomerType _
        (ByVal CompanyCode As GBasic.GBString, ByVal Code As GBasic.GBString, _
        ByRef CustomerType As GCustomerType) As Boolean

        Dim Flag As Boolean
        Dim RSet As GMDBResultSet = Nothing
        Dim NumRows As Integer
        Flag = True
        Dim Query As String

        Query = " SELECT CompanyCode,Code,Label,AgeMin,AgeMax,InsertDate,UpdateDate,ExternalRef,SortOrder"
        Query &= " FROM CustomerType "
        Query &= " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal
        Query &= " AND Code" & Code.VBtoSQLEgal

        Flag = MDB.ExecuteQueryWithResult(Query, RSet, NumRows)
        If Flag Then
            ' Zero rows and duplicates both return False with an info-level error, and
            ' CustomerType is left unchanged.
            If NumRows <> 1 Then
                GDI.Error.Init _
                                               (MMessage, EMErrorMessage.EMErrorSearchField, 1, EErrorLevel.EInfo, _
                                                    "GMTicket", "FindCustomerType", CompanyCode.Value & Code.Value, "", 0, "")
                Flag = False
            Else
                InitCustomerTypeFromResultSet(RSet, CustomerType)
            End If
        End If

        If RSet IsNot Nothing Then RSet.Close()
        Return Flag
    End Function

    ''' <summary>
    ''' Matches ExternalRef across all companies. Returns Nothing when the query fails, and an empty
    ''' collection when nothing matches.
    ''' </summary>
    Public Function FindCustomerTypeByExternalRef _
         (ByVal ExternalRef As GBasic.GBString) As GGenericCollection(Of GCustomerType)

        Dim CustomerType As GGenericCollection(Of GCustomerType) = Nothing
        Dim Flag As Boolean
        Dim RSet As GMDBResultSet = Nothing
        Dim NumRows As Integer
        Flag = True
        Dim Query As String

        Query = " SELECT CompanyCode,Code,Label,AgeMin,AgeMax,InsertDate,UpdateDate,ExternalRef,SortOrder"
        Query &= " FROM CustomerType "
        Query &= " WHERE ExternalRef" & ExternalRef.VBtoSQLEgal

        Flag = MDB.ExecuteQueryWithResult(Query, RSet, NumRows)
        If Flag Then
            CustomerType = New GGenericCollection(Of GCustomerType)
            While Not RSet.EOF
                ' A new object per row keeps the collection entries independent.
                Dim pCustomerType As New GCustomerType
                InitCustomerTypeFromResultSet(RSet, pCustomerType)
                CustomerType.Add(pCustomerType, Nothing, Nothing, Nothing)
                RSet.MoveNext()
            End While
        End If

        If RSet IsNot Nothing Then RSet.Close()
        Return CustomerType
    End Function

    '*************************************************************************************
    'GFunction: FindFirstCustomerType
    'Description: Find First CustomerType of a Company
    'Inputs: Company
    'Outputs: CustomerType
    'Returns: True if found
    'Assumptions:
    '*************************************************************************************
    Public Function FindFirstCustomerType _
        (ByVal Company As GCompany, ByVal WithSuppliers As Boolean, ByRef CustomerType As GCustomerType) As Boolean
        Dim Flag As Boolean = True
        Dim NumRows As Integer
        Dim Query As String

        Query = " SELECT CompanyCode,Code,Label,AgeMin,AgeMax,InsertDate,UpdateDate,ExternalRef,SortOrder"
        Query &= " FROM CustomerType "
        Query &= " WHERE CompanyCode" & Company.ConfigCodeToSQLEgal(WithSuppliers)
        ' The ordering uses the consumer category data type for this company, which sets the order
        ' FindNextCustomerType follows.
        Query &= GDI.OrderByClause(Company.Code, EDataType.EDTConsumerCategory, "")
        ' A cursor left from an earlier enumeration is closed before being replaced.
        If CustomerTypeResult IsNot Nothing Then CustomerTypeResult.Close()
        CustomerTypeResult = Nothing
        Flag = MDB.ExecuteQueryWithResult(Query, CustomerTypeResult, NumRows)
        ' With no rows the cursor is released, so FindNextCustomerType must not follow a False
        ' result.
        If NumRows = 0 Then
            If CustomerTypeResult IsNot Nothing Then CustomerTypeResult.Close()
            CustomerTypeResult = Nothing
            Flag = False
        End If
        If Flag Then _
            InitCustomerTypeFromResultSet(CustomerTypeResult, CustomerType)
        If Not Flag Then
            GDI.Error.Class = "GMTicket"
            GDI.Error.Method = "FindFirstCustomerType"
            GDI.Error.Info = Company.Code.Value
        End If
        Return Flag
    End Function

    '*************************************************************************************
    'GFunction: FindNextCustomerType
    'Description: Find next CustomerType
    'Inputs:
    'Outputs: CustomerType
    'Returns: True if found
    'Assumptions: FindFirstCustomerType must be called before
    '*************************************************************************************
    Public Function FindNextCustomerType(ByRef CustomerType As GCustomerType) As Boolean
        Dim Flag As Boolean = True
        ' Moves before reading, since the current row was already returned. CustomerTypeResult
        ' must still be open.
        CustomerTypeResult.MoveNext()
        ' Reaching the end closes and clears the cursor, so a new FindFirstCustomerType is needed
        ' before another call.
        If CustomerTypeResult.EOF Then
            Flag = False
            CustomerTypeResult.Close()
            CustomerTypeResult = Nothing
        End If
        If Flag Then _
            InitCustomerTypeFromResultSet _
            (CustomerTypeResult, CustomerType)
        Return Flag
    End Function

    '*************************************************************************************
    'Function: FindAllCustomerTypes
    'Description: Find all the CustomerType corresponding to criteria
    'Inputs:
    'Outputs: CustomerTypes
    'Returns: True if found
    'Assumptions:
    '
    '*************************************************************************************
    Public Function FindAllCustomerTypes _
        (ByVal CompanyCode As GBasic.GBString, ByRef CustomerTypes As List(Of GCustomerType)) As Boolean
        Dim CustomerType As New GCustomerType
        Dim Flag As Boolean
        Dim RSet As GMDBResultSet = Nothing
        Dim NumRows As Integer
        Flag = True
        Dim Query As String
        Try
            Query = " SELECT * FROM CustomerType "
            Query &= " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal
            Query &= GDI.OrderByClause(CompanyCode, EDataType.EDTConsumerCategory, "")

            Flag = MDB.ExecuteQueryWithResult(Query, RSet, NumRows)

            If Flag Then
                While Not RSet.EOF
                    ' Reading by column name lets SELECT * work, and a fresh GCustomerType is
                    ' created after each Add.
                    InitCustomerTypeFromResultSet(RSet, CustomerType)
                    CustomerTypes.Add(CustomerType)
                    CustomerType = Nothing
                    CustomerType = New GCustomerType
                    RSet.MoveNext()
                End While
            End If
            ' True is returned even with no rows. The caller's list is appended to and not
            ' cleared.
            FindAllCustomerTypes = Flag
        Finally
            ' The result set is closed in Finally, so it is released even when a row fails to
            ' load.
            If RSet IsNot Nothing Then RSet.Close()
        End Try

    End Function
End Class
