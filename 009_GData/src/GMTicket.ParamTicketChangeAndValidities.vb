' Reads and writes ticket parameter rows and validity rows by building SQL text through string
' concatenation and running it on the shared GGlobal.MDB connection. Each writing method takes a
' GCommit flag. When it is true, the method opens its own transaction and ends it with its final
' success flag. When it is false, the method runs inside whatever transaction the caller already
' holds. Most writers report failure both by returning False and by filling GGlobal.GDI.Error with
' the class, the method and key values. The readers build GValidity objects through the private
' InitWithResult and close their result set before returning.
Imports GBasic
Imports GData.GDeclaration

Partial Friend Class GMTicket
    ''' <summary>
    ''' Overwrites every non-key column of one ParamTicket row. The row is found by a six-part key:
    ''' company, price group company and code, ticket company and code, and minimum unit. String and
    ''' nullable-looking values are rendered by VBtoSQL, some overloads of which take the database
    ''' type GGlobal.MDB.BaseType. Enum-like integers such as ValidityDateType, PriceMode and
    ''' PermissionType are concatenated as raw numbers.
    ''' </summary>
    Public Function UpdateParamTicket(ByVal ParamTicket As GParamTicket, ByVal GCommit As Boolean) As Boolean
        Dim lResult As Boolean = True

        Dim lQuery As String = "UPDATE ParamTicket SET "

        lQuery &= " ValidityDateType=" & ParamTicket.ValidityDateType
        lQuery &= ", Duration=" & ParamTicket.Duration.VBtoSQL
        lQuery &= ", DurationUnit=" & ParamTicket.DurationUnit
        lQuery &= ", WithoutUsage=" & ParamTicket.WithoutUsage.VBtoSQL(GGlobal.MDB.BaseType)
        lQuery &= ", ValidityDate=" & ParamTicket.ValidityDate.DateVBtoSQL(GGlobal.MDB.BaseType)
        lQuery &= ", EndSeason=" & ParamTicket.EndSeason.VBtoSQL(GGlobal.MDB.BaseType)
        lQuery &= ", Printable=" & ParamTicket.Printable.VBtoSQL(GGlobal.MDB.BaseType)
        lQuery &= ", OnePrinting=" & ParamTicket.OnePrinting.VBtoSQL(GGlobal.MDB.BaseType)
        lQuery &= ", Duplicate=" & ParamTicket.Duplicate.VBtoSQL(GGlobal.MDB.BaseType)
        lQuery &= ", PriceMode=" & ParamTicket.PriceMode
        lQuery &= ", Tax_CompanyCode=" & ParamTicket.Tax_CompanyCode.VBtoSQL
        lQuery &= ", TaxCode=" & ParamTicket.TaxCode.VBtoSQL
        lQuery &= ", DefaultPrice=" & ParamTicket.DefaultPrice.VBtoSQL(GGlobal.MDB.BaseType)
        lQuery &= ", ProrataPrice=" & ParamTicket.ProrataPrice.VBtoSQL(GGlobal.MDB.BaseType)
        lQuery &= ", Discount=" & ParamTicket.Discount.VBtoSQL(GGlobal.MDB.BaseType)
        lQuery &= ", Valid=" & ParamTicket.Valid.VBtoSQL(GGlobal.MDB.BaseType)
        lQuery &= ", VariableSupport=" & ParamTicket.VariableSupport.VBtoSQL(GGlobal.MDB.BaseType)
        lQuery &= ", Calendar_CompanyCode=" & ParamTicket.Calendar_CompanyCode.VBtoSQL
        lQuery &= ", Calendar_Code=" & ParamTicket.Calendar_Code.VBtoSQL
        lQuery &= ", Calendar_Type=" & ParamTicket.Calendar_Type.VBtoSQL
        lQuery &= ", SaleValidityRule=" & ParamTicket.SaleValidityRule
        lQuery &= ", Support_CompanyCode=" & ParamTicket.Support_CompanyCode.VBtoSQL
        lQuery &= ", Support_Code=" & ParamTicket.Support_Code.VBtoSQL
        lQuery &= ", CRetraining=" & ParamTicket.CRetraining.VBtoSQL(GGlobal.MDB.BaseType)
        lQuery &= ", CRetrainingType =" & ParamTicket.CRetrainingType
        lQuery &= ", CDuplicate=" & ParamTicket.CDuplicate.VBtoSQL(GGlobal.MDB.BaseType)
        lQuery &= ", CSupport_CompanyCode=" & ParamTicket.CSupport_CompanyCode.VBtoSQL
        lQuery &= ", CSupport_Code=" & ParamTicket.CSupport_Code.VBtoSQL
        lQuery &= ", CVariableSupport=" & ParamTicket.CVariableSupport.VBtoSQL(GGlobal.MDB.BaseType)
        lQuery &= ", RefundTicket_CompanyCode=" & ParamTicket.RefundTicket_CompanyCode.VBtoSQL
        lQuery &= ", RefundTicket_Code=" & ParamTicket.RefundTicket_Code.VBtoSQL
        lQuery &= ", RefundTicket_MinUnit=" & ParamTicket.RefundTicket_MinUnit.VBtoSQL
        lQuery &= ", ReloadGroupTicket_CompanyCode=" & ParamTicket.ReloadGroupTicket_CompanyCode.VBtoSQL
        lQuery &= ", ReloadGroupTicket_Code=" & ParamTicket.ReloadGroupTicket_Code.VBtoSQL
        lQuery &= ", PermissionType=" & ParamTicket.PermissionType
        lQuery &= ", PermissionNumberOfUnits=" & ParamTicket.PermissionNumberOfUnits.VBtoSQL
        lQuery &= ", DuplicatePrintingFormat_Code=" & ParamTicket.DuplicatePrintingFormat_Code.VBtoSQL
        lQuery &= ", DuplicatePrintingFormat_CompanyCode=" & ParamTicket.DuplicatePrintingFormat_CompanyCode.VBtoSQL
        lQuery &= ", ExternalRef=" & ParamTicket.ExternalRef.VBtoSQL
        lQuery &= ", DepositAllowed=" & ParamTicket.DepositAllowed.VBtoSQL(GGlobal.MDB.BaseType)
        lQuery &= ", B2CRequired=" & ParamTicket.B2CRequired.VBtoSQL(GGlobal.MDB.BaseType)

        lQuery &= ", PaylaterContractOver_CompanyCode=" & ParamTicket.PaylaterContractOver_CompanyCode.VBtoSQL
        lQuery &= ", PaylaterContractOver_Code=" & ParamTicket.PaylaterContractOver_Code.VBtoSQL
        lQuery &= ", PaylaterContractOver_Type=" & ParamTicket.PaylaterContractOver_Type

        lQuery &= ", PaylaterContractRefund_CompanyCode=" & ParamTicket.PaylaterContractRefund_CompanyCode.VBtoSQL
        lQuery &= ", PaylaterContractRefund_Code=" & ParamTicket.PaylaterContractRefund_Code.VBtoSQL
        lQuery &= ", PaylaterContractRefund_Type=" & ParamTicket.PaylaterContractRefund_Type

        lQuery &= ", LinkedCancelable=" & ParamTicket.LinkedCancelable.VBtoSQL(GGlobal.MDB.BaseType)
        lQuery &= ", TomorrowSaleAllowed=" & ParamTicket.TomorrowSaleAllowed.VBtoSQL(GGlobal.MDB.BaseType)
        lQuery &= ", DepositRequired=" & ParamTicket.DepositRequired.VBtoSQL(GGlobal.MDB.BaseType)

        ' VBtoSQLEgal follows the column name directly with no operator, so it supplies the
        ' comparison itself. Ticket_MinUnit is a plain number and therefore needs the explicit "="
        ' written here.
        lQuery &= " WHERE CompanyCode" & ParamTicket.CompanyCode.VBtoSQLEgal
        lQuery &= " AND PriceGroup_CompanyCode" & ParamTicket.PriceGroup_CompanyCode.VBtoSQLEgal
        lQuery &= " AND PriceGroup_Code" & ParamTicket.PriceGroup_Code.VBtoSQLEgal
        lQuery &= " AND Ticket_CompanyCode" & ParamTicket.Ticket_CompanyCode.VBtoSQLEgal
        lQuery &= " AND Ticket_Code" & ParamTicket.Ticket_Code.VBtoSQLEgal
        lQuery &= " AND Ticket_MinUnit=" & ParamTicket.Ticket_MinUnit

        ' If BeginTransaction fails, the UPDATE is skipped, lResult stays False, and
        ' EndTransaction is still called with that False value.
        If GCommit Then
            lResult = GGlobal.MDB.BeginTransaction()
        End If

        If lResult Then
            lResult = GGlobal.MDB.ExecuteQuery(lQuery)
        End If

        If GCommit Then
            GGlobal.MDB.EndTransaction(lResult)
        End If

        ' The error info joins the company, the price group code, the ticket code and the unit.
        ' Str adds a leading space to non-negative numbers, so unit 2 appears after two spaces, as
        ' in "C PG T  2".
        If Not lResult Then
            GGlobal.GDI.Error.Class = "GMParamTicket"
            GGlobal.GDI.Error.Method = "UpdateParamTicket"
            GGlobal.GDI.Error.Info = ParamTicket.CompanyCode.Value & " " & ParamTicket.PriceGroup_Code.Value _
                & " " & ParamTicket.Ticket_Code.Value _
                & " " & Str(ParamTicket.Ticket_MinUnit)
        End If

        Return lResult

    End Function

    ''' <summary>
    ''' Removes the dependent rows first: print formats, supports, extra info and links. It then
    ''' removes the ParamTicket row itself. Each step runs only if every earlier one succeeded, so
    ''' the first failure stops the chain. EndTransaction then receives False when GCommit is set;
    ''' without GCommit, deletions already done are left to the caller's transaction.
    ''' </summary>
    Public Function DeleteParamTicket(ByVal ParamTicket As GParamTicket, ByVal GCommit As Boolean) As Boolean
        Dim lResult As Boolean = True
        Dim lQuery As String

        If GCommit Then
            lResult = GGlobal.MDB.BeginTransaction()
        End If

        If lResult Then

            ' The dependent tables are matched on the five price group and ticket columns only.
            ' Unlike ParamTicket, they have no CompanyCode condition.
            lQuery = "DELETE FROM PriceGroupTicketPrintFormat"
            lQuery &= " WHERE PriceGroup_CompanyCode" & ParamTicket.PriceGroup_CompanyCode.VBtoSQLEgal
            lQuery &= " AND PriceGroup_Code" & ParamTicket.PriceGroup_Code.VBtoSQLEgal
            lQuery &= " AND Ticket_CompanyCode" & ParamTicket.Ticket_CompanyCode.VBtoSQLEgal
            lQuery &= " AND Ticket_Code" & ParamTicket.Ticket_Code.VBtoSQLEgal
            lQuery &= " AND Ticket_MinUnit=" & ParamTicket.Ticket_MinUnit

            lResult = GGlobal.MDB.ExecuteQuery(lQuery)

        End If

        If lResult Then

            lQuery = " DELETE FROM PriceGroupTicketSupport "
            lQuery &= " WHERE PriceGroup_CompanyCode" & ParamTicket.PriceGroup_CompanyCode.VBtoSQLEgal
            lQuery &= " AND PriceGroup_Code" & ParamTicket.PriceGroup_Code.VBtoSQLEgal
            lQuery &= " AND Ticket_CompanyCode" & ParamTicket.Ticket_CompanyCode.VBtoSQLEgal
            lQuery &= " AND Ticket_Code" & ParamTicket.Ticket_Code.VBtoSQLEgal
            lQuery &= " AND Ticket_MinUnit=" & ParamTicket.Ticket_MinUnit

            lResult = GGlobal.MDB.ExecuteQuery(lQuery)

        End If

        If lResult Then

            lQuery = "DELETE FROM PriceGroupTicketMoreInfo"
            lQuery &= " WHERE PriceGroup_CompanyCode" & ParamTicket.PriceGroup_CompanyCode.VBtoSQLEgal
            lQuery &= " AND PriceGroup_Code" & ParamTicket.PriceGroup_Code.VBtoSQLEgal
            lQuery &= " AND Ticket_CompanyCode" & ParamTicket.Ticket_CompanyCode.VBtoSQLEgal
            lQuery &= " AND Ticket_Code" & ParamTicket.Ticket_Code.VBtoSQLEgal
            lQuery &= " AND Ticket_MinUnit=" & ParamTicket.Ticket_MinUnit

            lResult = GGlobal.MDB.ExecuteQuery(lQuery)

        End If

        If lResult Then

            ' In PriceGroupLinkTicket this ticket is matched through the MTicket_ columns, so only
            ' links whose M side is this ticket are removed.
            lQuery = "DELETE FROM PriceGroupLinkTicket"
            lQuery &= " WHERE PriceGroup_CompanyCode" & ParamTicket.PriceGroup_CompanyCode.VBtoSQLEgal
            lQuery &= " AND PriceGroup_Code" & ParamTicket.PriceGroup_Code.VBtoSQLEgal
            lQuery &= " AND MTicket_CompanyCode" & ParamTicket.Ticket_CompanyCode.VBtoSQLEgal
            lQuery &= " AND MTicket_Code" & ParamTicket.Ticket_Code.VBtoSQLEgal
            lQuery &= " AND MTicket_MinUnit=" & ParamTicket.Ticket_MinUnit

            lResult = GGlobal.MDB.ExecuteQuery(lQuery)

        End If

        If lResult Then

            ' The ParamTicket row itself is deleted last, using the same six-part key as
            ' UpdateParamTicket.
            lQuery = "DELETE FROM ParamTicket"
            lQuery &= " WHERE CompanyCode" & ParamTicket.CompanyCode.VBtoSQLEgal
            lQuery &= " AND PriceGroup_CompanyCode" & ParamTicket.PriceGroup_CompanyCode.VBtoSQLEgal
            lQuery &= " AND PriceGroup_Code" & ParamTicket.PriceGroup_Code.VBtoSQLEgal
            lQuery &= " AND Ticket_CompanyCode" & ParamTicket.Ticket_CompanyCode.VBtoSQLEgal
            lQuery &= " AND Ticket_Code" & ParamTicket.Ticket_Code.VBtoSQLEgal
            lQuery &= " AND Ticket_MinUnit=" & ParamTicket.Ticket_MinUnit

            lResult = GGlobal.MDB.ExecuteQuery(lQuery)

        End If

        If GCommit Then
            GGlobal.MDB.EndTransaction(lResult)
        End If

        If Not lResult Then
            GGlobal.GDI.Error.Class = "GMParamTicket"
            GGlobal.GDI.Error.Method = "DeleteParamTicket"
            GGlobal.GDI.Error.Info = ParamTicket.CompanyCode.Value & " " & ParamTicket.PriceGroup_Code.Value _
                & " " & ParamTicket.Ticket_Code.Value _
                & " " & Str(ParamTicket.Ticket_MinUnit)
        End If

        DeleteParamTicket = lResult

    End Function

    ''' <summary>
    ''' Inserts one Validity row with all six columns. Text fields go through VBtoSQL, while Usage
    ''' and SortOrder are written as raw numbers. A failed insert returns False, with the company,
    ''' code and usage recorded in the error info.
    ''' </summary>
    Public Function AddNewValidity(ByVal Validity As GValidity, ByVal GCommit As Boolean) As Boolean
        Dim lResult As Boolean = True

        Dim lQuery As String = "INSERT INTO Validity (CompanyCode,Code,Label,Usage,ExternalRef,SortOrder)"
        lQuery &= " VALUES (" & Validity.CompanyCode.VBtoSQL
        lQuery &= "," & Validity.Code.VBtoSQL
        lQuery &= "," & Validity.Label.VBtoSQL
        lQuery &= "," & Validity.Usage
        lQuery &= "," & Validity.ExternalRef.VBtoSQL
        lQuery &= "," & Validity.SortOrder
        lQuery &= ")"

        If GCommit Then
            lResult = GGlobal.MDB.BeginTransaction()
        End If

        If lResult Then
            lResult = GGlobal.MDB.ExecuteQuery(lQuery)
        End If

        If GCommit Then
            GGlobal.MDB.EndTransaction(lResult)
        End If

        If Not lResult Then
            GGlobal.GDI.Error.Class = "GMTicket"
            GGlobal.GDI.Error.Method = "AddNewValidity"
            GGlobal.GDI.Error.Info = Validity.CompanyCode.Value & " " & Validity.Code.Value & " " & Validity.Usage
        End If

        Return lResult
    End Function

    Public Function UpdateValidity(ByVal Validity As GValidity, ByVal GCommit As Boolean) As Boolean
        Dim lResult As Boolean = True

        ' Only Label, ExternalRef and SortOrder are changed. CompanyCode, Code and Usage form the
        ' key in the WHERE clause, so changing any of them takes a delete plus an insert instead.
        Dim lQuery As String = "UPDATE Validity SET Label=" & Validity.Label.VBtoSQL
        lQuery &= ",ExternalRef=" & Validity.ExternalRef.VBtoSQL
        lQuery &= ",SortOrder=" & Validity.SortOrder
        lQuery &= " WHERE CompanyCode" & Validity.CompanyCode.VBtoSQLEgal
        lQuery &= " AND Code" & Validity.Code.VBtoSQLEgal
        lQuery &= " AND Usage=" & Validity.Usage

        If GCommit Then
            lResult = GGlobal.MDB.BeginTransaction()
        End If

        If lResult Then
            lResult = GGlobal.MDB.ExecuteQuery(lQuery)
        End If

        If GCommit Then
            GGlobal.MDB.EndTransaction(lResult)
        End If

        If Not lResult Then
            GGlobal.GDI.Error.Class = "GMTicket"
            GGlobal.GDI.Error.Method = "UpdateValidity"
            GGlobal.GDI.Error.Info = Validity.CompanyCode.Value & " " & Validity.Code.Value & " " & Validity.Usage
        End If

        Return lResult
    End Function

    ''' <summary>
    ''' Renumbers validities by their position in the list, starting at 1. The reset and the
    ''' renumbering run in the same transaction.
    ''' </summary>
    Public Function UpdateValiditySortOrder(ByVal Validities As List(Of GValidity), ByVal GCommit As Boolean) As Boolean
        Dim lResult As Boolean = False
        Dim lQuery As String

        ' Positions start at 1, so the first validity in the list gets SortOrder 1.
        Dim lIndex As Long = 1
        ' Ends up holding the company of the last validity processed. The catch-up update after
        ' the loop uses it.
        Dim lCompanyCode As GBString = New GBString

        ' The reset zeroes every row of the listed companies, so after this step any validity of
        ' those companies missing from the list still has SortOrder 0.
        lResult = True

        If GCommit Then
            ' With GCommit the reset and the renumbering share one transaction.
            lResult = GGlobal.MDB.BeginTransaction
        End If

        If lResult Then
            ' Passes the company code of every list entry, duplicates included, so each listed
            ' company is reset before renumbering.
            lResult = GGlobal.ResetCompaniesSortOrder("Validity", Validities.Select(Function(Validity) Validity.CompanyCode))
        End If

            ' Each entry gets its 1-based list position. For example, entries A, B and C become 1,
            ' 2 and 3, and lIndex finishes at 4. Once lResult is False, queries are still built
            ' but not executed. The first failing entry records its company and code, then the
            ' loop exits.
            For Each lValidity As GValidity In Validities
                lQuery = "UPDATE Validity SET"
                lQuery &= " SortOrder=" & lIndex
                lQuery &= " WHERE CompanyCode" & lValidity.CompanyCode.VBtoSQLEgal
                lQuery &= " AND Code" & lValidity.Code.VBtoSQLEgal
                lQuery &= " AND Usage=" & lValidity.Usage

                If lResult Then
                    lResult = GGlobal.MDB.ExecuteQuery(lQuery)
                End If

                lIndex = lIndex + 1
                lCompanyCode.Value = lValidity.CompanyCode.Value
                If Not lResult Then
                    GGlobal.GDI.Error.Class = "GMTicket"
                    GGlobal.GDI.Error.Method = "UpdateValiditySortOrder"
                    GGlobal.GDI.Error.Info = lValidity.CompanyCode.Value & " " & lValidity.Code.Value
                    Exit For
                End If
            Next

            ' Rows of the last company that the reset left at 0 all receive the next free index.
            ' With three listed entries, those unlisted rows get 4 and sort after the list. Only
            ' lCompanyCode's company is touched by this statement.
            If lResult Then

                lQuery = "UPDATE Validity SET"
                lQuery &= " SortOrder=" & lIndex
                lQuery &= " WHERE CompanyCode" & lCompanyCode.VBtoSQLEgal
                lQuery &= " AND SortOrder=0"

                lResult = GGlobal.MDB.ExecuteQuery(lQuery)
                If Not lResult Then
                    GGlobal.GDI.Error.Class = "GMTicket"
                    GGlobal.GDI.Error.Method = "UpdateValiditySortOrder"
                    GGlobal.GDI.Error.Info = lCompanyCode.Value

                End If
            End If

            ' The transaction is ended with the combined outcome of the reset, the renumbering and
            ' the catch-up step.
            If GCommit Then
                GGlobal.MDB.EndTransaction(lResult)
            End If

        UpdateValiditySortOrder = lResult
    End Function

    ''' <summary>
    ''' First removes the validity's localized labels through MLocalizedLabel.DeleteAll, passing its
    ''' own commit flag as False. The labels therefore share this method's transaction when GCommit
    ''' is set. The Validity row is deleted only if the label removal succeeded.
    ''' </summary>
    Public Function DeleteValidity(ByVal Validity As GValidity, ByVal GCommit As Boolean) As Boolean
        Dim lResult As Boolean = True

        If GCommit Then
            lResult = GGlobal.MDB.BeginTransaction()
        End If

        If lResult Then
            lResult = MLocalizedLabel.DeleteAll(Validity.CompanyCode, Validity.Code, Validity.Usage, ELocalizationObjectType.EValidity, False)
        End If

        Dim lQuery As String

        lQuery = "DELETE FROM Validity"
        lQuery &= " WHERE CompanyCode" & Validity.CompanyCode.VBtoSQLEgal
        lQuery &= " AND Code" & Validity.Code.VBtoSQLEgal
        lQuery &= " AND Usage=" & Validity.Usage

        If lResult Then
            lResult = GGlobal.MDB.ExecuteQuery(lQuery)
        End If

        If GCommit Then
            GGlobal.MDB.EndTransaction(lResult)
        End If

        If Not lResult Then
            GGlobal.GDI.Error.Class = "GMTicket"
            GGlobal.GDI.Error.Method = "DeleteUnit"
            GGlobal.GDI.Error.Info = Validity.CompanyCode.Value & " " & Validity.Code.Value & " " & Validity.Usage
        End If

        Return lResult
    End Function

    ''' <summary>
    ''' Has no WHERE clause, so it zeroes SortOrder for the validities of every company. The reset
    ''' used by UpdateValiditySortOrder works per company instead.
    ''' </summary>
    Public Function ResetValiditySortOrder(ByVal GCommit As Boolean) As Boolean
        Dim lResult As Boolean = True
        Dim lQuery As String

        lQuery = "UPDATE Validity SET"
        lQuery &= " SortOrder=0"

        If GCommit Then
            lResult = GGlobal.MDB.BeginTransaction
        End If

        If lResult Then
            lResult = GGlobal.MDB.ExecuteQuery(lQuery)
        End If

        If GCommit Then
            GGlobal.MDB.EndTransaction(lResult)
        End If

        If Not lResult Then
            GGlobal.GDI.Error.Class = "GMTicket"
            GGlobal.GDI.Error.Method = "ResetValiditySortOrder"
            GGlobal.GDI.Error.Info = String.Empty
        End If

        ResetValiditySortOrder = lResult
    End Function

    ''' <summary>
    ''' Succeeds only when exactly one row matches company, code and usage. Zero or several rows
    ''' raise a critical "Validity not found" error and return False, leaving Validity unchanged. A
    ''' failed query returns False without that message. The caller must pass an existing GValidity,
    ''' because InitWithResult fills its members in place.
    ''' </summary>
    Public Function FindValidity(ByVal CompanyCode As GBString, ByVal Code As GBString, ByVal Usage As Integer, ByRef Validity As GValidity) As Boolean
        Dim lMDBResultSet As GMDBResultSet = Nothing

        Dim lRows As Integer
        Dim lQuery As String

        lQuery = " SELECT CompanyCode,Code,Label,Usage,ExternalRef,SortOrder"
        lQuery &= " FROM Validity"
        lQuery &= " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal
        lQuery &= " AND Code" & Code.VBtoSQLEgal
        lQuery &= " AND Usage=" & Usage

        Dim lResult As Boolean = GGlobal.MDB.ExecuteQueryWithResult(lQuery, lMDBResultSet, lRows)

        If lResult Then
            If lRows <> 1 Then
                GGlobal.GDI.Error.InitWithString("Validity not found", EErrorLevel.Critical, "GMTicket")
                lResult = False
            Else
                InitWithResult(lMDBResultSet, Validity)
            End If
        End If

        ' The result set is closed on every path. It is checked for Nothing because a failed query
        ' may not have produced one.
        If lMDBResultSet IsNot Nothing Then
            lMDBResultSet.Close()
        End If

        Return lResult
    End Function

    ''' <summary>
    ''' Returns Nothing when the query fails, and an empty collection when it runs but no row
    ''' matches, so callers can tell the two cases apart. Matches are not limited to one company or
    ''' usage.
    ''' </summary>
    Public Function FindValidityByExternalRef(ByVal ExternalRef As GBasic.GBString) As GBasic.GGenericCollection(Of GValidity)
        Dim lMDBResultSet As GMDBResultSet = Nothing
        Dim lCollection As GGenericCollection(Of GValidity) = Nothing
        Dim lRows As Integer
        Dim lQuery As String

        lQuery = " SELECT CompanyCode,Code,Label,Usage,ExternalRef,SortOrder"
        lQuery &= " FROM Validity"
        lQuery &= " WHERE ExternalRef" & ExternalRef.VBtoSQLEgal

        Dim lResult As Boolean = GGlobal.MDB.ExecuteQueryWithResult(lQuery, lMDBResultSet, lRows)

        If lResult Then

            lCollection = New GGenericCollection(Of GValidity)

            While Not lMDBResultSet.EOF
                Dim lValidity = New GValidity
                InitWithResult(lMDBResultSet, lValidity)
                lCollection.Add(lValidity)
                lMDBResultSet.MoveNext()
            End While

        End If

        If lMDBResultSet IsNot Nothing Then
            lMDBResultSet.Close()
        End If

        Return lCollection

    End Function

    ''' <summary>
    ''' Appends to the caller's list rather than replacing it. Validities must already exist, and
    ''' any earlier contents are kept. Row order comes from the clause that GDI.OrderByClause builds
    ''' for this company's validity category.
    ''' </summary>
    Public Function FindAllValidities(ByVal CompanyCode As GBString, ByRef Validities As List(Of GValidity)) As Boolean
        Dim lMDBResultSet As GMDBResultSet = Nothing
        Dim lResult As Boolean
        Dim lRows As Integer
        Dim lValidity As New GValidity
        Dim lQuery As String

        Try
            ' SELECT * is enough here because InitWithResult reads the columns by name, not by
            ' position.
            lQuery = " SELECT * FROM Validity "
            lQuery &= " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal
            ' The Try/Finally closes the result set even if building the query, reading a row or
            ' adding to the list throws.
            lQuery &= GGlobal.GDI.OrderByClause(CompanyCode, EDataType.EDTValidityCategory, String.Empty)

            lResult = GGlobal.MDB.ExecuteQueryWithResult(lQuery, lMDBResultSet, lRows)
            If lResult Then
                While Not lMDBResultSet.EOF
                    InitWithResult(lMDBResultSet, lValidity)
                    Validities.Add(lValidity)
                    ' A new GValidity is created after each Add because the list keeps the
                    ' reference. Refilling the same object would make every entry show the last
                    ' row read.
                    lValidity = Nothing
                    lValidity = New GValidity
                    lMDBResultSet.MoveNext()

                End While
            End If

            Return lResult
        Finally
            If lMDBResultSet IsNot Nothing Then
                lMDBResultSet.Close()
            End If
        End Try

    End Function

    ''' <summary>
    ''' Deletes by CompanyCode and Code only, so every Usage of that code is removed at once. Unlike
    ''' DeleteValidity, it leaves the localized labels in place.
    ''' </summary>
    Public Function DeleteValidities(ByVal CompanyCode As GBString, ByVal Code As GBString, ByVal GCommit As Boolean) As Boolean
        Dim lResult As Boolean = True
        Dim lQuery As String

        If GCommit Then
            lResult = GGlobal.MDB.BeginTransaction()
        End If

        If lResult Then
            lQuery = "DELETE FROM Validity"
            lQuery &= " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal
            lQuery &= " AND Code" & Code.VBtoSQLEgal

            lResult = GGlobal.MDB.ExecuteQuery(lQuery)
        End If

        If GCommit Then
            GGlobal.MDB.EndTransaction(lResult)
        End If

        Return lResult
    End Function

    ''' <summary>
    ''' Copies the current row's six columns into Validity. Text columns go through SQLToVB on the
    ''' existing GBString members, while Usage and SortOrder are assigned straight from the column
    ''' values. It does not move the cursor, so callers step through rows with MoveNext themselves.
    ''' </summary>
    Private Sub InitWithResult(ByVal result As GMDBResultSet, ByRef Validity As GValidity)
        With Validity
            .CompanyCode.SQLToVB(result.rdoColumns("CompanyCode").Value)
            .Code.SQLToVB(result.rdoColumns("Code").Value)
            .Label.SQLToVB(result.rdoColumns("Label").Value)
            .Usage = result.rdoColumns("Usage").Value
            .ExternalRef.SQLToVB(result.rdoColumns("ExternalRef").Value)
            .SortOrder = result.rdoColumns("SortOrder").Value
        End With
    End Sub

End Class
