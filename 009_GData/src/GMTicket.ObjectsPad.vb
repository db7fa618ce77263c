' Builds and pages the ticket list for a company and cash desk, 50 rows per page.
' BuildObjectsPadRequest first recreates a per-company, per-cash-desk SQL view through
' CreateTicketsView. It then returns SELECT, WHERE, ORDER BY and reversed ORDER BY fragments, all
' prefixed with the view name. UpdateObjectsPadTable counts the filtered rows and wraps the view
' in nested TOP subqueries to fetch one page. GetObjectsPadPage counts the rows that sort at or
' before a given ticket to find that ticket's page. Both public paths rebuild the view on every
' call, so the view always reflects the latest limitedIds.
Imports System.Text
Imports GBasic

Partial Friend Class GMTicket

#Region "Methods - Fill pad table"

    ''' <summary>
    ''' Fills table with one 50-row page of the filtered, sorted tickets and returns the filtered
    ''' count through filteredObjectsNumber. Returns False only when the page query or the
    ''' empty-schema query fails. A negative currentPageNumber disables paging and returns every
    ''' matching row.
    ''' </summary>
    Public Overloads Function UpdateObjectsPadTable(ByVal companyCode As GBString, ByVal cashDeskCode As GBString, ByVal filtersFromString As Dictionary(Of String, GBString), ByVal filtersFromInfoList As Dictionary(Of String, GBString), ByVal filtersFromStartDouble As Dictionary(Of String, GBDouble), ByVal filtersFromEndDouble As Dictionary(Of String, GBDouble), ByVal sortDirections As Dictionary(Of String, GBasic.GDeclaration.ESortDirection), ByVal currentPageNumber As Integer, ByRef table As DataTable, ByRef filteredObjectsNumber As Integer, ByVal limitedIds As GCollectionGBString) As Boolean
        Dim selectClause As New StringBuilder
        Dim orderByClause As New StringBuilder
        Dim reverseOrderByClause As New StringBuilder
        Dim whereClause As New StringBuilder
        Dim tableName As String
        Dim idx As Integer

        ' The Boolean result is ignored. If the view cannot be created, the builders keep their
        ' empty state and the queries below run against whatever object already has that name.
        BuildObjectsPadRequest(companyCode, cashDeskCode, filtersFromString, filtersFromInfoList, filtersFromStartDouble, filtersFromEndDouble, sortDirections, limitedIds, True, selectClause, orderByClause, reverseOrderByClause, whereClause)
        tableName = GetTicketsViewTableName(companyCode, cashDeskCode)

        ' Without a filter or a limited id set, no rows are loaded at all; only the column layout
        ' is returned in the Else branch.
        If Me.ExistAtLeastOneFilter(filtersFromString, filtersFromInfoList, filtersFromStartDouble, filtersFromEndDouble) OrElse limitedIds IsNot Nothing Then
            Dim query As StringBuilder
            Dim rst As DataTable

            filteredObjectsNumber = 0
            ' Uses the same WHERE as the page query, so the count and the page sizes agree.
            query = New StringBuilder("SELECT COUNT(*) FROM " & tableName & " " & whereClause.ToString)
            rst = Nothing
            ' When the count fails, filteredObjectsNumber stays 0, which leads to a single page.
            If GGlobal.MDB.ExecuteQueryWithResultNoNbr(query.ToString, rst) Then
                filteredObjectsNumber = CType(rst.Rows(0).Item(0), Integer)
            End If

            Dim pagesNumber As Integer
            pagesNumber = 0

            ' Page number estimation
            If filteredObjectsNumber = 0 Then
                pagesNumber = 1
            Else
                ' Ceiling division by the page size: 120 rows gives 120 \ 50 + 1 = 3 pages, and
                ' 100 rows gives exactly 2.
                If filteredObjectsNumber Mod 50 = 0 Then
                    pagesNumber = filteredObjectsNumber \ 50
                Else
                    pagesNumber = filteredObjectsNumber \ 50 + 1
                End If
            End If

            Dim clause As New StringBuilder

            ' The WHERE clause normally starts with the company test, so this branch mainly serves
            ' currentPageNumber < 0, which reads the whole view unpaged.
            If whereClause.Length = 0 OrElse currentPageNumber < 0 Then
                clause.Append(" FROM " & tableName)

            ElseIf currentPageNumber = 1 Then
                ' Pre-estimate page number = 1
                clause.Append(" FROM (SELECT TOP ")
                ' On the first page, the first 50 rows in forward order are already the page.
                clause.Append(50.ToString)
                clause.Append(" c.* FROM " & tableName & " AS c")

                If whereClause.Length > 0 Then
                    Dim temp As StringBuilder
                    temp = New StringBuilder(whereClause.ToString)
                    ' The fragments refer to columns as "<view>.", so they are rewritten to the
                    ' inner alias to bind inside the subquery.
                    temp.Replace(tableName & ".", "c.")
                    clause.Append(temp.ToString)
                End If

                Dim temp2 As StringBuilder
                temp2 = New StringBuilder(orderByClause.ToString)
                temp2.Replace(tableName & ".", "c.")
                clause.Append(temp2.ToString)

                ' Aliasing the derived table with the view name lets the outer SELECT, WHERE and
                ' ORDER BY keep their "<view>." prefixes unchanged.
                clause.Append(") AS " & tableName)
            ElseIf currentPageNumber = pagesNumber Then
                ' Pre-estimate page number = last one
                idx = filteredObjectsNumber - (pagesNumber - 1) * 50
                If idx = 0 Then
                    idx = 50
                End If
                clause.Append(" FROM (SELECT TOP " & idx.ToString & " c.* FROM " & tableName & " AS c")

                If whereClause.Length > 0 Then
                    Dim temp As StringBuilder
                    temp = New StringBuilder(whereClause.ToString)
                    temp.Replace(tableName & ".", "c.")
                    clause.Append(temp.ToString)
                End If

                Dim temp2 As StringBuilder
                ' Reverse order makes TOP pick the rows from the end of the list; the outer ORDER
                ' BY restores forward order.
                temp2 = New StringBuilder(reverseOrderByClause.ToString)
                temp2.Replace(tableName & ".", "c.")
                clause.Append(temp2.ToString)

                clause.Append(") AS " & tableName)

            ElseIf currentPageNumber > pagesNumber / 2 Then
                ' Pre-estimate page number = middle, but greater than the middle page
                idx = filteredObjectsNumber - (currentPageNumber - 1) * 50

                ' Upper half (pagesNumber / 2 is a floating division, so for 5 pages, page 3 > 2.5
                ' lands here). With 500 rows, page 7 gives idx = 500 - 6 * 50 = 200. The inner
                ' query takes the last 200 rows (301 to 500) in reverse order. The middle query
                ' takes the first 50 of those in forward order, which is rows 301 to 350.
                clause.Append(" FROM (SELECT TOP ")
                clause.Append(50)
                clause.Append(" c1.* FROM (SELECT TOP ")
                clause.Append(idx.ToString)
                clause.Append(" c2.* FROM " & tableName & " AS c2")

                If whereClause.Length > 0 Then
                    Dim temp As StringBuilder
                    temp = New StringBuilder(whereClause.ToString)
                    temp.Replace(tableName & ".", "c2.")
                    clause.Append(temp.ToString)
                End If

                Dim temp3 As StringBuilder
                temp3 = New StringBuilder(reverseOrderByClause.ToString)
                temp3.Replace(tableName & ".", "c2.")
                clause.Append(temp3.ToString)
                ' The innermost result is aliased c1, so the middle query rewrites its fragments
                ' to c1 and reapplies the filters and forward order to it.
                clause.Append(") AS c1 ")

                If whereClause.Length > 0 Then
                    Dim temp As StringBuilder
                    temp = New StringBuilder(whereClause.ToString)
                    temp.Replace(tableName & ".", "c1.")
                    clause.Append(temp.ToString)
                End If

                Dim temp2 As StringBuilder
                temp2 = New StringBuilder(orderByClause.ToString)
                temp2.Replace(tableName & ".", "c1.")
                clause.Append(temp2.ToString)

                clause.Append(") AS " & tableName)
            Else
                ' Pre-estimate page number = middle, but lower than the middle page
                idx = currentPageNumber * 50

                ' Lower half. Page 3 gives idx = 150: the inner query takes rows 1 to 150 in
                ' forward order, and the middle query takes the last 50 of them in reverse order
                ' (rows 101 to 150).
                clause.Append(" FROM (SELECT TOP ")
                clause.Append(50)
                clause.Append(" c1.* FROM (SELECT TOP ")
                clause.Append(idx.ToString)
                clause.Append(" c2.* FROM " & tableName & " AS c2")

                If whereClause.Length > 0 Then
                    Dim temp As StringBuilder
                    temp = New StringBuilder(whereClause.ToString)
                    temp.Replace(tableName & ".", "c2.")
                    clause.Append(temp.ToString)
                End If

                Dim temp3 As StringBuilder
                temp3 = New StringBuilder(orderByClause.ToString)
                temp3.Replace(tableName & ".", "c2.")
                clause.Append(temp3.ToString)
                clause.Append(") AS c1 ")

                If whereClause.Length > 0 Then
                    Dim temp As StringBuilder
                    temp = New StringBuilder(whereClause.ToString)
                    temp.Replace(tableName & ".", "c1.")
                    clause.Append(temp.ToString)
                End If

                Dim temp2 As StringBuilder
                temp2 = New StringBuilder(reverseOrderByClause.ToString)
                temp2.Replace(tableName & ".", "c1.")
                clause.Append(temp2.ToString)

                clause.Append(") AS " & tableName)
            End If

            ' Retreive data
            If Not GGlobal.MDB.ExecuteQueryWithResultNoNbr(selectClause.ToString _
                                                                & clause.ToString _
                                                                & whereClause.ToString _
                                                                & orderByClause.ToString, table) Then
                ' The outer query reapplies the filters and the forward ORDER BY to the selected
                ' page. On failure, filteredObjectsNumber keeps the count already computed.
                Return False
            End If
        Else
            filteredObjectsNumber = 0
            Dim queryString As String
            ' "1=2" matches nothing, so the result has the pad's columns but no rows, and the
            ' caption loop below still works.
            queryString = selectClause.ToString & " FROM " & tableName & " WHERE 1=2"
            If Not GGlobal.MDB.ExecuteQueryWithResultNoNbr(queryString, table) Then
                Return False
            End If
        End If

        ' Set columns captions thanks to GMessage
        For Each column As DataColumn In table.Columns
            ' Columns not listed here, such as Id, keep their column name as the caption.
            Select Case column.ColumnName
                Case "Name"
                    column.Caption = GGlobal.MMessage.FindMessage(MyDomain, Error_Renamed.EColumnLabel)
                Case "MyCode"
                    column.Caption = GGlobal.MMessage.FindMessage(MyDomain, Error_Renamed.EColumnCode)
                Case "MyCompanyCode"
                    column.Caption = GGlobal.MMessage.FindMessage(MyDomain, Error_Renamed.EColumnCompanyCode)
                Case "Ticket_Usage"
                    column.Caption = GGlobal.MMessage.FindMessage(MyDomain, Error_Renamed.EColumnUsage)
                Case "ProductCategoryLabel"
                    column.Caption = GGlobal.MMessage.FindMessage(MyDomain, Error_Renamed.EColumnProductCategoryLabel)
                Case "CustomerCategoryLabel"
                    column.Caption = GGlobal.MMessage.FindMessage(MyDomain, Error_Renamed.EColumnConsumerCategoryLabel)
                Case "ValidityCategoryLabel"
                    column.Caption = GGlobal.MMessage.FindMessage(MyDomain, Error_Renamed.EColumnValidityCategoryLabel)
            End Select
        Next column

        Return True
    End Function

    ''' <summary>
    ''' Counts TmpAllTicket rows of the company directly, ignoring the view, its filters and the
    ''' cash desk. Returns 0 when the query fails.
    ''' </summary>
    Public Function GetTotalObjectsNumber(ByVal companyCode As GBString) As Integer
        Dim query As String
        Dim rst As DataTable

        rst = Nothing
        query = "SELECT COUNT(*) FROM TmpAllTicket WHERE Ticket_CompanyCode" & companyCode.VBtoSQLEgal
        If GGlobal.MDB.ExecuteQueryWithResultNoNbr(query, rst) Then
            Return CType(rst.Rows(0).Item(0), Integer)
        End If

        Return 0
    End Function

    ''' <summary>
    ''' Returns the 1-based page, at 50 rows per page, on which objectId appears under the given
    ''' filters and sort. Returns -1 when objectId is empty, when its row is not found exactly once,
    ''' or when the position query fails.
    ''' </summary>
    Public Function GetObjectsPadPage(ByVal companyCode As GBString, ByVal cashDeskCode As GBString, ByVal filtersFromString As Dictionary(Of String, GBString), ByVal filtersFromInfoList As Dictionary(Of String, GBString), ByVal filtersFromStartDouble As Dictionary(Of String, GBDouble), ByVal filtersFromEndDouble As Dictionary(Of String, GBDouble), ByVal sortDirections As Dictionary(Of String, GBasic.GDeclaration.ESortDirection), ByVal objectId As String, ByVal limitedIds As GCollectionGBString) As Integer
        If String.IsNullOrEmpty(objectId) Then
            Return -1
        End If

        Dim selectClause As New StringBuilder
        Dim orderByClause As New StringBuilder
        Dim reverseOrderByClause As New StringBuilder
        Dim whereClause As New StringBuilder
        Dim fromClause As StringBuilder
        Dim tableName As String

        ' Recreating the view and clauses here keeps the position consistent with the list that
        ' UpdateObjectsPadTable would build from the same arguments.
        BuildObjectsPadRequest(companyCode, cashDeskCode, filtersFromString, filtersFromInfoList, filtersFromStartDouble, filtersFromEndDouble, sortDirections, limitedIds, True, selectClause, orderByClause, reverseOrderByClause, whereClause)
        tableName = GetTicketsViewTableName(companyCode, cashDeskCode)
        fromClause = New StringBuilder(" FROM " & tableName)

        ' Retreive information about the currently selected object
        Dim objectQuery As String
        Dim newRst As GBasic.GMDBResultSet
        newRst = Nothing
        Dim criteriaUsage As Short
        ' Loads the ticket's own column values, which become the bounds of the "sorts before"
        ' condition below.
        objectQuery = "SELECT * FROM " & tableName & " WHERE " & tableName & ".Id " & New GBString(objectId).VBtoSQLEgal
        Dim maxResultNumber As Integer
        Dim idxId As Integer
        Dim idxName As Integer
        Dim idxCode As Integer
        Dim idxCompanyCode As Integer
        Dim idxTicket_Usage As Integer
        Dim idxProductCategoryLabel As Integer
        Dim idxCustomerCategoryLabel As Integer
        Dim idxValidityCategoryLabel As Integer

        maxResultNumber = -1
        Dim idValue As New GBString
        Dim nameValue As New GBString
        Dim codeValue As New GBString
        Dim companyValue As New GBString
        Dim ticket_usageValue As Short
        Dim productCategoryLabelValue As New GBString
        Dim customerCategoryLabelValue As New GBString
        Dim validityCategoryLabelValue As New GBString

        ' maxResultNumber comes back as the row count, so zero or duplicate Ids are rejected.
        If GGlobal.MDB.ExecuteQueryWithResult(objectQuery, newRst, maxResultNumber) AndAlso maxResultNumber = 1 Then
            idValue.SQLToVB(newRst.rdoColumns("Id"))
            nameValue.SQLToVB(newRst.rdoColumns("Name"))
            codeValue.SQLToVB(newRst.rdoColumns("MyCode"))
            companyValue.SQLToVB(newRst.rdoColumns("MyCompanyCode"))
            ' Ticket_Usage is read as a raw value into a Short, not through SQLToVB like the text
            ' columns.
            ticket_usageValue = newRst.rdoColumns("Ticket_Usage").Value
            productCategoryLabelValue.SQLToVB(newRst.rdoColumns("ProductCategoryLabel"))
            customerCategoryLabelValue.SQLToVB(newRst.rdoColumns("CustomerCategoryLabel"))
            validityCategoryLabelValue.SQLToVB(newRst.rdoColumns("ValidityCategoryLabel"))
        Else
            Return -1
        End If

        If newRst IsNot Nothing Then newRst.Close()

        ' Retreive the position of the object in the result set
        Dim minResultNumber As New StringBuilder("(SELECT COUNT(*) FROM " & tableName)
        ' This builds a correlated test "(SELECT COUNT(*) ... Id = objectId) = 1" that is true
        ' only if the ticket itself passes the filters. It uses whereClause before that clause is
        ' extended below, so the order of these steps matters.
        If whereClause.Length > 0 Then
            minResultNumber.Insert(0, " AND ")
            minResultNumber.Append(whereClause.ToString & " AND ")
        Else
            minResultNumber.Insert(0, " WHERE ")
            minResultNumber.Append(" WHERE ")
        End If
        minResultNumber.Append("Id" & New GBString(objectId).VBtoSQLEgal & ")=1")

        Dim positionQuery As New StringBuilder

        Dim fileNameCriteriaInClauseClause As New StringBuilder
        Dim additionalOrderClause As New StringBuilder
        ' Builds a lexicographic "comes before" condition over the sort keys in dictionary order.
        ' With Name ascending, then MyCode descending, the result is: Name < n OR (Name = n AND
        ' MyCode > c) OR (Name = n AND MyCode = c AND Id <= id). The equality prefix grows by one
        ' key per iteration.
        If sortDirections IsNot Nothing AndAlso sortDirections.Count > 0 Then
            For Each key As String In sortDirections.Keys
                Dim str1 As String
                Dim str2 As String

                If fileNameCriteriaInClauseClause.Length > 0 Then
                    fileNameCriteriaInClauseClause.Append(" AND ")
                End If
                ' The column reference must match the one used in ORDER BY so the comparison
                ' follows the same ordering.
                str1 = tableName & "." & key & ""

                Dim criteria As New GBString
                Select Case key
                    Case "Name"
                        criteria = nameValue
                    Case "MyCode"
                        criteria = codeValue
                    Case "MyCompanyCode"
                        criteria = companyValue
                    Case "Ticket_Usage"
                        ' Only for Ticket_Usage is the numeric criteriaUsage set; the comparison
                        ' falls back to it only when temp is Nothing.
                        criteriaUsage = ticket_usageValue
                    Case "ProductCategoryLabel"
                        criteria = productCategoryLabelValue
                    Case "CustomerCategoryLabel"
                        criteria = customerCategoryLabelValue
                    Case "ValidityCategoryLabel"
                        criteria = validityCategoryLabelValue
                End Select
                Dim temp As String
                temp = IIf(Not criteria Is Nothing, criteria.TranslateLikeCriteria(False), Nothing)
                ' A one-character result is wrapped in quotes so it is compared as a string
                ' literal.
                If Not temp Is Nothing AndAlso temp.Length = 1 Then
                    temp = "'" & temp & "'"
                End If

                ' "<" for ascending and ">" for descending select the rows placed before the
                ' ticket in the list order.
                str2 = str1 + IIf(sortDirections(key) = GBasic.GDeclaration.ESortDirection.Ascending, "<", ">") + IIf(Not temp Is Nothing, temp, criteriaUsage)
                If additionalOrderClause.Length > 0 Then
                    ' From the second key on, each term is ANDed with the equalities of all
                    ' earlier keys and ORed onto the condition.
                    str2 = " OR (" & fileNameCriteriaInClauseClause.ToString & str2 & ")"
                End If
                additionalOrderClause.Append(str2)
                fileNameCriteriaInClauseClause.Append(str1.ToString & criteria.VBtoSQLEgal)
            Next key
        End If

        If fileNameCriteriaInClauseClause.Length > 0 Then
            fileNameCriteriaInClauseClause.Append(" AND")
        End If

        If additionalOrderClause.Length > 0 Then
            additionalOrderClause.Append(" OR ")
        End If
        additionalOrderClause.Append("(" & fileNameCriteriaInClauseClause.ToString)
        ' The final term breaks ties on the view's Id with "<=", also without sort keys. This
        ' matches the trailing Id ASC of every ORDER BY, so the count includes the ticket itself
        ' and gives its 1-based position.
        additionalOrderClause.Append(" " & tableName & ".Id <= " & idValue.TranslateLikeCriteria(False) & ")")

        ' The position condition is ANDed after the filters, so only filtered rows that sort at or
        ' before the ticket are counted.
        If whereClause.Length > 0 Then
            whereClause.Append(" AND (" + additionalOrderClause.ToString + ")")
        Else
            whereClause.Append(additionalOrderClause.ToString)
        End If

        ' minResultNumber begins with " AND " or " WHERE " as needed, so it appends directly after
        ' the combined WHERE.
        positionQuery.Append("SELECT " & tableName & ".Id " & fromClause.ToString & whereClause.ToString & minResultNumber.ToString)

        Dim idx As Integer
        Dim rst As GBasic.GMDBResultSet

        idx = -1
        rst = Nothing
        Dim maxRes As Integer
        maxRes = -1
        ' maxRes receives the number of matching rows, which is the ticket's 1-based position.
        ' Zero (the ticket is filtered out) maps to page 1.
        If GGlobal.MDB.ExecuteQueryWithResult(positionQuery.ToString, rst, maxRes) Then
            If rst IsNot Nothing Then rst.Close()
            If maxRes = 0 Then
                Return 1
            End If

            ' Ceiling division by the page size: position 100 is on page 2, and position 120 is on
            ' page 120 \ 50 + 1 = 3.
            If maxRes Mod 50 = 0 Then
                Return maxRes \ 50
            End If

            Return maxRes \ 50 + 1
        End If

        If rst IsNot Nothing Then rst.Close()
        Return idx
    End Function

    ''' <summary>
    ''' Fills the ByRef builders with SQL fragments that all refer to the view by name. ORDER BY and
    ''' reverse ORDER BY each start with " ORDER BY ", and WHERE starts with " WHERE " and the
    ''' company test. Returns False only when view creation fails.
    ''' </summary>
    Private Function BuildObjectsPadRequest(ByVal companyCode As GBString, ByVal cashDeskCode As GBString, ByVal filtersFromString As Dictionary(Of String, GBString), ByVal filtersFromInfoList As Dictionary(Of String, GBString), ByVal filtersFromStartDouble As Dictionary(Of String, GBDouble), ByVal filtersFromEndDouble As Dictionary(Of String, GBDouble), ByVal sortDirections As Dictionary(Of String, GBasic.GDeclaration.ESortDirection), ByVal limitedIds As GCollectionGBString, ByVal createView As Boolean, ByRef selectClause As StringBuilder, ByRef orderByClause As StringBuilder, ByRef reverseOrderByClause As StringBuilder, ByRef whereClause As StringBuilder) As Boolean
        Dim tableName As String
        Dim additionalClause As StringBuilder
        Dim company As GData.GCompany

        ' Build the tickets view
        If createView AndAlso Not Me.CreateTicketsView(companyCode, cashDeskCode, limitedIds) Then
            ' An early return leaves every ByRef builder as the caller passed it.
            Return False
        End If

        tableName = Me.GetTicketsViewTableName(companyCode, cashDeskCode)

        ' Estimate my select clause
        selectClause = New StringBuilder("SELECT " & tableName & ".Id," & tableName & ".Name,")
        company = GData.GDataProxy.GetCompany(companyCode)
        ' The MyCompanyCode column is selected only for companies flagged IsOtherConfigSuppliers,
        ' so the returned table's columns vary by company.
        If company IsNot Nothing AndAlso company.IsOtherConfigSuppliers Then
            selectClause.Append(tableName & ".MyCompanyCode,")
        End If
        selectClause.Append(tableName & ".MyCode," & tableName & ".Ticket_Usage,")
        selectClause.Append(tableName & ".ProductCategoryLabel," & tableName & ".CustomerCategoryLabel," & tableName & ".ValidityCategoryLabel")

        ' Fill some variables with the current ordering policy
        orderByClause = New StringBuilder
        reverseOrderByClause = New StringBuilder
        ' sortDirections is enumerated without a Nothing check, so callers must pass a dictionary,
        ' even an empty one.
        For Each _key As String In sortDirections.Keys
            If orderByClause.Length > 0 Then
                orderByClause.Append(", ")
            End If
            If reverseOrderByClause.Length > 0 Then
                reverseOrderByClause.Append(", ")
            End If

            orderByClause.Append(tableName & "." & _key & "")
            reverseOrderByClause.Append(tableName & "." & _key & "")
            If sortDirections(_key) = GBasic.GDeclaration.ESortDirection.Descending Then
                orderByClause.Append(" DESC")
                reverseOrderByClause.Append(" ASC")
            Else
                orderByClause.Append(" ASC")
                reverseOrderByClause.Append(" DESC")
            End If
        Next _key
        If orderByClause.Length > 0 Then
            orderByClause.Append(", ")
        End If
        If reverseOrderByClause.Length > 0 Then
            reverseOrderByClause.Append(", ")
        End If
        ' Id is always the last sort key, ascending, and descending in the reversed clause. This
        ' gives a total order, so TOP paging and the position count do not skip or repeat rows
        ' with equal keys.
        orderByClause.Append(tableName & ".Id ASC")
        reverseOrderByClause.Append(tableName & ".Id DESC")
        orderByClause.Insert(0, " ORDER BY ")
        reverseOrderByClause.Insert(0, " ORDER BY ")

        ' Estimate the request concerning the filters
        additionalClause = New StringBuilder
        If filtersFromString IsNot Nothing AndAlso filtersFromString.Count > 0 Then
            For Each filterKey As String In filtersFromString.Keys
                If additionalClause.Length > 0 Then
                    additionalClause.Append(" AND ")
                End If
                ' Text filters use LIKE with the pattern produced by TranslateLikeCriteria, joined
                ' with AND.
                additionalClause.Append("" & tableName & "." & filterKey & " LIKE " & filtersFromString.Item(filterKey).TranslateLikeCriteria(False))
            Next filterKey
        End If
        If filtersFromInfoList IsNot Nothing AndAlso filtersFromInfoList.Count > 0 Then
            Dim filterKey As String
            For Each keyNm As String In filtersFromInfoList.Keys
                filterKey = keyNm
                If additionalClause.Length > 0 Then
                    additionalClause.Append(" AND ")
                End If
                Dim filterValue As New GBString
                ' The three label filters are matched on the underlying code column, and
                ' GetChildCodeFromId turns the supplied id into that code.
                If filterKey = "ProductCategoryLabel" Then
                    additionalClause.Append("" & tableName & ".ProductType_Code")
                    filterValue.Value = GGBasic.GetChildCodeFromId(filtersFromInfoList(filterKey).Value).Value
                ElseIf filterKey = "CustomerCategoryLabel" Then
                    additionalClause.Append("" & tableName & ".CustomerType_Code")
                    filterValue.Value = GGBasic.GetChildCodeFromId(filtersFromInfoList(filterKey).Value).Value
                ElseIf filterKey = "ValidityCategoryLabel" Then
                    additionalClause.Append("" & tableName & ".Unit_Code")
                    filterValue.Value = GGBasic.GetChildCodeFromId(filtersFromInfoList(filterKey).Value).Value
                Else
                    additionalClause.Append("" & tableName & "." & filterKey)
                    filterValue.Value = filtersFromInfoList(filterKey).Value
                End If
                If filterKey = "ProductCategoryLabel" OrElse filterKey = "CustomerCategoryLabel" OrElse filterKey = "ValidityCategoryLabel" Then
                    ' An empty code for a label filter is replaced by a single space before
                    ' building the equality.
                    If String.IsNullOrEmpty(filterValue.Value) Then
                        filterValue.Value = " "
                    End If
                End If

                additionalClause.Append(filterValue.VBtoSQLEgal)
            Next keyNm
        End If
        If filtersFromStartDouble IsNot Nothing AndAlso filtersFromStartDouble.Count > 0 Then
            For Each filterKey As String In filtersFromStartDouble.Keys
                If additionalClause.Length > 0 Then
                    additionalClause.Append(" AND ")
                End If
                ' A start bound with a matching end bound becomes "(col >= a AND col <= b)";
                ' without an end bound it is only "(col >= a)".
                additionalClause.Append("(" & tableName & "." & filterKey & " >= " & filtersFromStartDouble.Item(filterKey).VBtoSQL)
                If filtersFromEndDouble IsNot Nothing AndAlso filtersFromEndDouble.ContainsKey(filterKey) Then
                    additionalClause.Append(" AND " & tableName & "." & filterKey & " <= " & filtersFromEndDouble.Item(filterKey).VBtoSQL)
                End If
                additionalClause.Append(")")
            Next filterKey
        End If
        If filtersFromEndDouble IsNot Nothing AndAlso filtersFromEndDouble.Count > 0 Then
            For Each filterKey As String In filtersFromEndDouble.Keys
                ' End bounds already paired with a start bound are skipped, so each range appears
                ' once.
                If filtersFromStartDouble IsNot Nothing AndAlso filtersFromStartDouble.ContainsKey(filterKey) Then
                    Continue For
                End If
                If additionalClause.Length > 0 Then
                    additionalClause.Append(" AND ")
                End If
                additionalClause.Append("" & tableName & "." & filterKey & " <= " & filtersFromEndDouble.Item(filterKey).VBtoSQL)
            Next filterKey
        End If
        If additionalClause.Length > 0 Then
            ' The filter block is wrapped as " AND (...)" so it can follow the company test
            ' directly.
            additionalClause.Insert(0, " AND (")
            additionalClause.Append(")")
        End If

        ' Put everything together
        whereClause = New StringBuilder(" WHERE " & tableName & ".MyCompanyCode ")
        whereClause.Append(companyCode.VBtoSQLEgal)
        whereClause.Append(additionalClause.ToString)

        Return True
    End Function

    ''' <summary>
    ''' Recreates the view named by GetTicketsViewTableName. It joins TmpAllTicket to Ticket and to
    ''' the product, customer and validity tables for the company's labels. It optionally restricts
    ''' the rows to limitedIds, and returns False only when CREATE VIEW fails.
    ''' </summary>
    Private Function CreateTicketsView(ByVal companyCode As GBString, ByVal cashDeskCode As GBString, ByVal limitedIds As GCollectionGBString) As Boolean
        Dim createString As New StringBuilder
        Dim selectClause As New StringBuilder
        Dim fromClause As New StringBuilder
        Dim whereClause As New StringBuilder
        Dim additionalConditions As New StringBuilder

        ' Applying custom filters if requested
        If limitedIds IsNot Nothing Then
            ' Nothing means no restriction. A non-empty set restricts the composite Id to its
            ' values, and an empty set adds "1=2", which yields an empty view.
            If limitedIds.Count > 0 Then
                For Each _value As GBString In limitedIds
                    If additionalConditions.Length > 0 Then
                        additionalConditions.Append(", ")
                    End If
                    additionalConditions.Append(_value.VBtoSQL)
                Next _value
                ' The Id expression is the same as the one selected below, so the IN list compares
                ' against exactly the Id column of the view.
                additionalConditions.Insert(0, "'" & GBasic.GGBasic.FormatId(New GBString("' & RTRIM(t.CompanyCode) & '"), New GBString("' & RTRIM(t.Code) & '"), New GBString("' & tmp.Ticket_Usage")) & " IN (")
                additionalConditions.Append(")")
            Else
                additionalConditions.Append("1=2")
            End If

            additionalConditions.Insert(0, " AND ")
        End If

        ' Estimating the select clause
        selectClause.Append("SELECT ")
        ' The GBString arguments are SQL concatenation fragments, so FormatId's output becomes a
        ' per-row expression built from company code, ticket code and usage.
        selectClause.Append("'" & GBasic.GGBasic.FormatId(New GBString("' & RTRIM(t.CompanyCode) & '"), New GBString("' & RTRIM(t.Code) & '"), New GBString("' & tmp.Ticket_Usage")) & " AS Id, ")
        selectClause.Append("t.Label AS Name, RTRIM(t.CompanyCode) AS MyCompanyCode, RTRIM(t.Code) AS MyCode, tmp.Ticket_Usage, ")
        selectClause.Append("t.ProductType_CompanyCode, t.ProductType_Code, pt.Label AS ProductCategoryLabel, ") 'product category and label
        selectClause.Append("t.CustomerType_CompanyCode, t.CustomerType_Code, ct.Label AS CustomerCategoryLabel, ") 'customer category and label
        selectClause.Append("t.Unit_CompanyCode, t.Unit_Code, u.Label AS ValidityCategoryLabel") 'validity category and label

        ' Estimating the from clause
        fromClause.Append(" FROM TmpAllTicket AS tmp, Ticket AS t, ProductType AS pt, CustomerType AS ct, Unit AS u")

        ' Estimating the where clause
        whereClause.Append(" WHERE t.CompanyCode " & companyCode.VBtoSQLEgal)
        ' TmpAllTicket supplies the ticket rows and their usage; it is matched to Ticket on
        ' company, code and MinUnit.
        whereClause.Append(" AND tmp.Ticket_CompanyCode=t.CompanyCode AND tmp.Ticket_Code=t.Code AND tmp.Ticket_MinUnit=t.MinUnit")
        whereClause.Append(" AND (t.ProductType_CompanyCode=pt.CompanyCode AND t.ProductType_Code=pt.Code)")
        whereClause.Append(" AND (t.CustomerType_CompanyCode=ct.CompanyCode AND t.CustomerType_Code=ct.Code)")
        whereClause.Append(" AND (t.Unit_CompanyCode=u.CompanyCode AND t.Unit_Code=u.Code)")
        If additionalConditions.Length > 0 Then
            whereClause.Append(additionalConditions)
        End If

        ' Create the view
        Dim tableName As String
        tableName = Me.GetTicketsViewTableName(companyCode, cashDeskCode)
        ' Whatever already exists under the name is dropped first. The DROP result is not checked,
        ' so a missing object does not stop creation, and other driver types drop nothing.
        If GGlobal.MDB.BaseType = GBasic.GDeclaration.EDBDriverType.EDDriverADOAccess Then
            GGlobal.MDB.ExecuteQuery("DROP TABLE " & tableName)
        ElseIf GGlobal.MDB.BaseType = GBasic.GDeclaration.EDBDriverType.EDBSQLServer Then
            GGlobal.MDB.ExecuteQuery("DROP VIEW " & tableName)
        End If
        ' The view is built on each call, so filters and limitedIds are the only things that
        ' change between calls with the same company and cash desk.
        createString = New StringBuilder("CREATE VIEW " & tableName & " AS ")
        createString.Append("(" & selectClause.ToString & fromClause.ToString & whereClause.ToString & ")")
        If Not GGlobal.MDB.ExecuteQuery(createString.ToString) Then
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' The name is unique per company and cash desk: company "C1" and desk "D2" give
    ''' "TicketsViewC1_D2".
    ''' </summary>
    Private Function GetTicketsViewTableName(ByVal companyCode As GBString, ByVal cashDeskCode As GBString) As String
        GetTicketsViewTableName = "TicketsView" & companyCode.Value & "_" & cashDeskCode.Value
    End Function

#End Region

End Class
