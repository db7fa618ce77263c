' Reads ticket data and the records that point at a ticket, using the shared database connection
' GGlobal.MDB plus, when it exists, the bed-day connection. ControlLink turns each referencing row
' into a labelled text line in the caller's collection. FindTicket and both FindTicketWithoutKey
' overloads load one ticket, joined with its ParamTicket row for a price group, into a GTicket
' through InitAllPropertiesTicket. IsExistTicket, CountOverlapTicket and FindPeriodType answer
' narrower questions about tickets. ExtractAllTicket rebuilds TmpAllTicket with one row per ticket
' per unit. Every method returns True on success, passes results back through ByRef arguments, and
' some record failure context in GGlobal.GDI.Error.
Partial Friend Class GMTicket

    ''' <summary>
    ''' Collects one readable line into Codes for each record that references Ticket: linked
    ''' price-group tickets, packages, printing formats, supports and bed-day contracts for simple
    ''' tickets, then groups for every ticket type. Each query runs only while Result is still True,
    ''' so the first failing query stops the ones after it. A True result does not mean the ticket
    ''' is unused; the caller must check whether Codes gained entries.
    ''' </summary>
    Public Function ControlLink(ByVal Ticket As GTicket, ByRef Codes As Collection) As Boolean

        Dim Ind As Short
        Dim SQLQuery As String

        Dim RS As GBasic.GMDBResultSet = Nothing
        Dim RecordAffected As Integer
        Dim Result As Boolean
        Dim Entry As String

        ' These localized labels come from the message domain and prefix each entry, so a reader
        ' can tell which kind of record an entry names.
        Dim RTicket As String = GGlobal.MMessage.FindMessage(MyDomain, Error_Renamed.ELblTicket)
        Dim RGroup As String = GGlobal.MMessage.FindMessage(MyDomain, Error_Renamed.ELblGroup)
        Dim RPackage As String = GGlobal.MMessage.FindMessage(MyDomain, Error_Renamed.ELblPackage)
        Dim RPrintingFormat As String = GGlobal.MMessage.FindMessage(MyDomain, 13)
        Dim RSupport As String = GGlobal.MMessage.FindMessage(MyDomain, Error_Renamed.ELblSupport)
        Dim RBedDay As String = GGlobal.MMessage.FindMessage(MyDomain, Error_Renamed.ElblBedDayContract)

        ' Result starts True so that the first guarded query runs. After that, each block re-tests
        ' it.
        Result = True
        '==============================================

        If Ticket.TType = GBasic.GDeclaration.ETicketType.ETTSimpleTicket Then


            '============================================================================================================
            '============================================================================================================
            '===         SimpleTicket
            '===         les tarifs liés
            '============================================================================================================
            '============================================================================================================
            If Result Then
                ' The ticket is matched on the LTicket side of PriceGroupLinkTicket, and the
                ' MTicket side of each matching row is reported.
                SQLQuery = (" SELECT MTicket_CompanyCode,MTicket_Code,MTicket_MinUnit")
                SQLQuery = SQLQuery & " FROM PriceGroupLinkTicket "
                SQLQuery = SQLQuery & " WHERE LTicket_CompanyCode" & Ticket.CompanyCode.VBtoSQLEgal()
                SQLQuery = SQLQuery & " AND LTicket_Code" & Ticket.Code.VBtoSQLEgal()
                SQLQuery = SQLQuery & " AND LTicket_MinUnit=" & CStr(Ticket.MinUnit)

                Result = GGlobal.MDB.ExecuteQueryWithResult(SQLQuery, RS, RecordAffected)
            End If

            '===
            '== pour chaque code trouvé
            For Ind = 0 To RecordAffected - 1
                ' The code and the MinUnit are joined with no separator. For example, company
                ' "C1", code "ADULT" and MinUnit 1 give "<ticket label> C1 - ADULT1".
                Entry = RTicket & " " & Trim(RS.rdoColumns("MTicket_CompanyCode").Value) & " - " & Trim(RS.rdoColumns("MTicket_Code").Value) & Trim(RS.rdoColumns("MTicket_MinUnit").Value)
                Codes.Add(Entry)
                RS.MoveNext()
            Next Ind
            ' The result set is closed only after a successful query that produced one. The same
            ' pattern follows every block below.
            If Result And Not (RS Is Nothing) Then RS.Close()

            '============================================================================================================
            '============================================================================================================
            '===         SimpleTicket
            '===         les packages liés
            '============================================================================================================
            '============================================================================================================
            If Result Then
                ' Finds packages that contain this ticket as a component (the STicket columns) and
                ' reports the package ticket code (PTicket_Code).
                SQLQuery = (" SELECT CompanyCode,PTicket_Code")
                SQLQuery = SQLQuery & " FROM Package "
                SQLQuery = SQLQuery & " WHERE CompanyCode" & Ticket.CompanyCode.VBtoSQLEgal()
                SQLQuery = SQLQuery & " AND STicket_Code" & Ticket.Code.VBtoSQLEgal()
                SQLQuery = SQLQuery & " AND STicket_MinUnit=" & CStr(Ticket.MinUnit)

                Result = GGlobal.MDB.ExecuteQueryWithResult(SQLQuery, RS, RecordAffected)
            End If

            For Ind = 0 To RecordAffected - 1
                Entry = RPackage & " " & Trim(RS.rdoColumns("CompanyCode").Value) & " - " & Trim(RS.rdoColumns("PTicket_Code").Value)
                Codes.Add(Entry)
                RS.MoveNext()
            Next Ind
            If Result And Not (RS Is Nothing) Then RS.Close()

            '============================================================================================================
            '============================================================================================================
            '===         SimpleTicket
            '===         les formats o˘ le ticket est utilisé
            '============================================================================================================
            '============================================================================================================
            If Result Then
                ' DISTINCT collapses several text fields of one printing format that all reference
                ' the ticket into a single entry.
                SQLQuery = (" SELECT DISTINCT CompanyCode,PrintingFormat_Code FROM TextField ")
                SQLQuery = SQLQuery & " WHERE Ticket_CompanyCode" & Ticket.CompanyCode.VBtoSQLEgal()
                SQLQuery = SQLQuery & " AND Ticket_Code" & Ticket.Code.VBtoSQLEgal()
                SQLQuery = SQLQuery & " AND Ticket_MinUnit=" & CStr(Ticket.MinUnit)

                Result = GGlobal.MDB.ExecuteQueryWithResult(SQLQuery, RS, RecordAffected)
            End If

            For Ind = 0 To RecordAffected - 1
                Entry = RPrintingFormat & " " & Trim(RS.rdoColumns("CompanyCode").Value) & " - " & Trim(RS.rdoColumns("PrintingFormat_Code").Value)
                Codes.Add(Entry)
                RS.MoveNext()
            Next Ind
            If Result And Not (RS Is Nothing) Then RS.Close()

            '============================================================================================================
            '============================================================================================================
            '===         SimpleTicket
            '===         les supports o˘ le ticket est utilisé
            '============================================================================================================
            '============================================================================================================
            If Result Then
                ' DISTINCT likewise lists each support once, however many rows reference the
                ' ticket.
                SQLQuery = (" SELECT DISTINCT CompanyCode,Code FROM Support ")
                SQLQuery = SQLQuery & " WHERE CompanyCode" & Ticket.CompanyCode.VBtoSQLEgal()
                SQLQuery = SQLQuery & " AND Ticket_Code" & Ticket.Code.VBtoSQLEgal()
                SQLQuery = SQLQuery & " AND Ticket_MinUnit=" & CStr(Ticket.MinUnit)

                Result = GGlobal.MDB.ExecuteQueryWithResult(SQLQuery, RS, RecordAffected)
            End If

            For Ind = 0 To RecordAffected - 1
                Entry = RSupport & " " & Trim(RS.rdoColumns("CompanyCode").Value) & " - " & Trim(RS.rdoColumns("Code").Value)
                Codes.Add(Entry)
                RS.MoveNext()
            Next Ind
            If Result And Not (RS Is Nothing) Then RS.Close()

            '============================================================================================================
            '============================================================================================================
            '===         BEDDAY
            '===         Les contrats o˘ le ticket est utilisÈ
            '============================================================================================================
            '============================================================================================================
            If Result And (Not GGlobal.GDI.GDCBedDay Is Nothing) Then
                ' This block runs only when the bed-day connection GDCBedDay is set, and it
                ' queries through that connection instead of GGlobal.MDB.
                SQLQuery = "SELECT CompanyCode, Code"
                SQLQuery = SQLQuery & " FROM Contract"
                SQLQuery = SQLQuery & " WHERE CompanyCode" & Ticket.CompanyCode.VBtoSQLEgal()
                ' Both the contract's own company and its ticket company must equal the ticket's
                ' company, so contracts of other companies are not listed.
                SQLQuery = SQLQuery & " AND Ticket_CompanyCode" & Ticket.CompanyCode.VBtoSQLEgal()
                SQLQuery = SQLQuery & " AND Ticket_Code" & Ticket.Code.VBtoSQLEgal()
                SQLQuery = SQLQuery & " AND Ticket_MinUnit=" & CStr(Ticket.MinUnit)

                Result = GGlobal.GDI.GDCBedDay.ExecuteQueryWithResult(SQLQuery, RS, RecordAffected)
                ' This loop counts from 1 rather than 0, but it still makes RecordAffected passes
                ' like the other loops.
                For Ind = 1 To RecordAffected
                    Entry = RBedDay & " " & Trim(RS.rdoColumns("CompanyCode").Value) & " - " & Trim(RS.rdoColumns("Code").Value)
                    Codes.Add(Entry)
                    RS.MoveNext()
                Next Ind
                If Result And Not (RS Is Nothing) Then RS.Close()

            End If

        End If

        '============================================================================================================
        '============================================================================================================
        '===         SimpleTicket et Package
        '===         les groupes o˘ le ticket est utilisé pour remédation
        '============================================================================================================
        '============================================================================================================
        If Result Then
            ' This query sits outside the simple-ticket test, so groups are checked for packages
            ' as well. The join on GroupType adds the group type label as a third part of each
            ' entry.
            SQLQuery = (" SELECT CompanyCode,Group_Code,GroupType.Label as GTLabel")
            SQLQuery = SQLQuery & " FROM GroupTicket,GroupType "
            SQLQuery = SQLQuery & " WHERE Ticket_CompanyCode" & Ticket.CompanyCode.VBtoSQLEgal()
            SQLQuery = SQLQuery & " AND Ticket_Code" & Ticket.Code.VBtoSQLEgal()
            SQLQuery = SQLQuery & " AND Ticket_MinUnit=" & CStr(Ticket.MinUnit)
            SQLQuery = SQLQuery & " AND Group_Type=GroupType.Code "

            Result = GGlobal.MDB.ExecuteQueryWithResult(SQLQuery, RS, RecordAffected)
        End If

        For Ind = 0 To RecordAffected - 1
            Entry = RGroup & " " & Trim(RS.rdoColumns("CompanyCode").Value) & " - " & Trim(RS.rdoColumns("Group_Code").Value) & " - " & Trim(RS.rdoColumns("GTLabel").Value)
            Codes.Add(Entry)
            RS.MoveNext()
        Next Ind
        If Result And Not (RS Is Nothing) Then RS.Close()

        ' On failure, the error context names this class and method and identifies the ticket. Str
        ' puts a leading space before a positive number, so company "C1", code "ADULT" and MinUnit
        ' 1 give "C1 ADULT  1".
        If Not Result Then
            GGlobal.GDI.Error.Class = "GMTicket"
            GGlobal.GDI.Error.Method = "ControlLink"
            GGlobal.GDI.Error.Info = Ticket.CompanyCode.Value & " " & Ticket.Code.Value & " " & Str(Ticket.MinUnit)
        End If

        ControlLink = Result
    End Function

    ''' <summary>
    ''' Loads the ticket identified exactly by company, code and MinUnit, joined to its ParamTicket
    ''' settings for the given price group. Anything other than exactly one row, whether zero or
    ''' several, is reported as an error and returns False with Ticket left unfilled. This column
    ''' list is repeated in both FindTicketWithoutKey overloads and feeds the same
    ''' InitAllPropertiesTicket, so change all three together.
    ''' </summary>
    Public Function FindTicket(ByVal PGCompanyCode As GBasic.GBString, ByVal PGCode As GBasic.GBString, ByVal CompanyCode As GBasic.GBString, ByVal Code As GBasic.GBString, ByVal MinUnit As Short, ByRef Ticket As GTicket) As Boolean

        Dim RS As GBasic.GMDBResultSet = Nothing
        Dim RecordAffected As Integer
        Dim Result As Boolean

        Dim SQLQuery As String

        '==============================================
        Result = True
        '==============================================
        SQLQuery = " SELECT Ticket.CompanyCode,Code,MinUnit,MaxUnit,Type,Label,UsedForStock,ValidityDateType,Duration,"
        SQLQuery = SQLQuery & "DurationUnit,WithoutUsage,ValidityDate,EndSeason,Printable,OnePrinting,Duplicate,PriceMode,Tax_CompanyCode,TaxCode,"
        SQLQuery = SQLQuery & "DefaultPrice,ProrataPrice,Discount,Valid,VariableSupport,InsertDate,UpdateDate,"
        SQLQuery = SQLQuery & "ProductType_CompanyCode,ProductType_Code,CustomerType_CompanyCode,CustomerType_Code,"
        SQLQuery = SQLQuery & "Unit_CompanyCode,Unit_Code,Calendar_CompanyCode,Calendar_Code,"
        SQLQuery = SQLQuery & "Calendar_Type,SaleValidityRule,Support_CompanyCode,Support_Code,"
        SQLQuery = SQLQuery & "CRetraining,CRetrainingType,CDuplicate,"
        SQLQuery = SQLQuery & "CSupport_CompanyCode,CSupport_Code,CVariableSupport,"
        SQLQuery = SQLQuery & "RefundTicket_CompanyCode,RefundTicket_Code,RefundTicket_MinUnit,"
        SQLQuery = SQLQuery & "ReloadGroupTicket_CompanyCode,ReloadGroupTicket_Code, PermissionType, PermissionNumberOfUnits,"
        SQLQuery = SQLQuery & "DuplicatePrintingFormat_Code,DuplicatePrintingFormat_CompanyCode,ExternalRef,DepositAllowed,B2CRequired,"
        SQLQuery = SQLQuery & "PaylaterContractOver_CompanyCode,PaylaterContractOver_Code,PaylaterContractOver_Type,PaylaterContractRefund_CompanyCode,"
        SQLQuery = SQLQuery & "PaylaterContractRefund_Code,PaylaterContractRefund_Type,LinkedCancelable,SortOrder,TomorrowSaleAllowed,DepositRequired"
        SQLQuery = SQLQuery & " FROM Ticket,ParamTicket"
        SQLQuery = SQLQuery & " WHERE Ticket.CompanyCode" & CompanyCode.VBtoSQLEgal()
        SQLQuery = SQLQuery & " AND Code" & Code.VBtoSQLEgal()
        ' MinUnit is a Short, and VB converts it to text implicitly when it is concatenated.
        SQLQuery = SQLQuery & " AND MinUnit=" & MinUnit
        SQLQuery = SQLQuery & " AND ParamTicket.Ticket_CompanyCode=Ticket.CompanyCode"
        SQLQuery = SQLQuery & " AND ParamTicket.Ticket_Code=Ticket.Code"
        SQLQuery = SQLQuery & " AND ParamTicket.Ticket_MinUnit=Ticket.MinUnit"
        ' VBtoSQLEgal supplies its own comparison, while here "=" is written explicitly before
        ' VBtoSQL. FindTicketWithoutKey uses the VBtoSQLEgal form for the same price-group
        ' columns.
        SQLQuery = SQLQuery & " AND ParamTicket.PriceGroup_Code=" & PGCode.VBtoSQL()
        SQLQuery = SQLQuery & " AND ParamTicket.PriceGroup_CompanyCode=" & PGCompanyCode.VBtoSQL()

        Result = GGlobal.MDB.ExecuteQueryWithResult(SQLQuery, RS, RecordAffected)

        If Result Then
            ' Exactly one row is required. A missing ParamTicket row for this price group also
            ' ends up here, because the join then returns nothing.
            If RecordAffected <> 1 Then
                ' The error info is company, code and Str(MinUnit) run together, for example
                ' "C1ADULT 1".
                GGlobal.GDI.Error.Init(GGlobal.MMessage, 5, 3, GBasic.GDeclaration.EErrorLevel.ELError, "GMTicket", "FindTicket", CompanyCode.Value & Code.Value & Str(MinUnit), "", 0, "")
                Result = False
            Else
                'Initialisation de l'objet avec le result set
                Call InitAllPropertiesTicket(RS, Ticket)
            End If
        End If

        ' The result set is closed on both the success and the failure path, as long as the query
        ' produced one.
        If Not RS Is Nothing Then RS.Close()

        FindTicket = Result

    End Function

    ''' <summary>
    ''' Looks for a ticket with the given product type, customer type and unit whose unit range
    ''' covers Usage, and returns the key of the first row in the order given by OrderByClause. For
    ''' example, Usage 3 matches a range of 1–5 but not 4–6. The ByRef outputs are written only when
    ''' a row is found; otherwise they keep the caller's values and the result is False.
    ''' </summary>
    Public Function IsExistTicket(ByVal ProductType_CompanyCode As String, ByVal ProductType_Code As String, ByVal CustomerType_CompanyCode As String, ByVal CustomerType_Code As String, ByVal Unit_CompanyCode As String, ByVal Unit_Code As String, ByVal Usage As Short, ByRef CompanyCode As String, ByRef TicketCode As String, Optional ByRef MinUnit As Short = Nothing, Optional ByRef MaxUnit As Short = Nothing) As Boolean

        Dim Result As Boolean = False
        Dim RS As GBasic.GMDBResultSet
        Dim SQLQuery As String

        ' These arguments are plain strings, so the shared GBString.VBtoSQLEgal is used instead of
        ' the instance form.
        SQLQuery = "SELECT CompanyCode, Code, MinUnit,MaxUnit FROM Ticket WHERE ProductType_CompanyCode" & GBasic.GBString.VBtoSQLEgal(ProductType_CompanyCode) & " AND ProductType_Code" & GBasic.GBString.VBtoSQLEgal(ProductType_Code) & " AND CustomerType_CompanyCode" & GBasic.GBString.VBtoSQLEgal(CustomerType_CompanyCode) & " AND CustomerType_Code" & GBasic.GBString.VBtoSQLEgal(CustomerType_Code) & " AND Unit_CompanyCode" & GBasic.GBString.VBtoSQLEgal(Unit_CompanyCode) & " AND Unit_Code" & GBasic.GBString.VBtoSQLEgal(Unit_Code) & " AND MinUnit<=" & Usage & " AND MaxUnit>=" & Usage
        SQLQuery = SQLQuery & GGlobal.GDI.OrderByClause(New GBasic.GBString(ProductType_CompanyCode), GDeclaration.EDataType.EDTProduct, "")

        RS = Nothing

        ' The NoNbr variant returns no row count, so the code below tests for rows through EOF.
        If GGlobal.MDB.ExecuteQueryWithResultNoNbr(SQLQuery, RS) = False Then
            IsExistTicket = False
            Exit Function
        End If

        ' Only the first row is read, so when several tickets match, the sort order decides which
        ' one is returned.
        If RS.EOF = False Then
            Result = True
            CompanyCode = GBasic.GBString.ConvertFromSQL(RS.rdoColumns("CompanyCode").Value)
            TicketCode = GBasic.GBString.ConvertFromSQL(RS.rdoColumns("Code").Value)
            ' MinUnit and MaxUnit are returned so the caller has the full key and range of the
            ' ticket that was found.
            MinUnit = CType(RS.rdoColumns("MinUnit").Value, Short)
            MaxUnit = CType(RS.rdoColumns("MaxUnit").Value, Short)
        End If
        RS.Close()

        IsExistTicket = Result
        Exit Function

    End Function

    ''' <summary>
    ''' Like FindTicket, except the ticket is chosen by company and code and the row whose
    ''' MinUnit–MaxUnit range contains Usage, instead of an exact MinUnit. Because exactly one row
    ''' is required, two stored ranges that both cover Usage make the lookup fail.
    ''' </summary>
    Public Function FindTicketWithoutKey(ByVal PGCompanyCode As GBasic.GBString, ByVal PGCode As GBasic.GBString, ByVal CompanyCode As GBasic.GBString, ByVal Code As GBasic.GBString, ByVal Usage As Short, ByRef Ticket As GTicket) As Boolean

        Dim RS As GBasic.GMDBResultSet = Nothing
        Dim RecordAffected As Integer
        Dim Result As Boolean

        Dim SQLQuery As String

        '==============================================
        Result = True
        '==============================================
        SQLQuery = " SELECT Ticket.CompanyCode,Code,MinUnit,MaxUnit,Type,Label,UsedForStock,ValidityDateType,Duration,"
        SQLQuery = SQLQuery & "DurationUnit,WithoutUsage,ValidityDate,EndSeason,Printable,OnePrinting,Duplicate,PriceMode,"
        SQLQuery = SQLQuery & "Tax_CompanyCode,TaxCode,DefaultPrice,ProrataPrice,Discount,Valid,VariableSupport,InsertDate,UpdateDate,"
        SQLQuery = SQLQuery & "ProductType_CompanyCode,ProductType_Code,CustomerType_CompanyCode,CustomerType_Code,"
        SQLQuery = SQLQuery & "Unit_CompanyCode,Unit_Code,Calendar_CompanyCode,Calendar_Code,"
        SQLQuery = SQLQuery & "Calendar_Type,SaleValidityRule,Support_CompanyCode,Support_Code,CRetraining,CRetrainingType,CDuplicate,"
        SQLQuery = SQLQuery & "CSupport_CompanyCode,CSupport_Code,CVariableSupport,"
        SQLQuery = SQLQuery & "RefundTicket_CompanyCode,RefundTicket_Code,RefundTicket_MinUnit,"
        SQLQuery = SQLQuery & "ReloadGroupTicket_CompanyCode,ReloadGroupTicket_Code, PermissionType, PermissionNumberOfUnits,"
        SQLQuery = SQLQuery & "DuplicatePrintingFormat_Code,DuplicatePrintingFormat_CompanyCode,ExternalRef,DepositAllowed,B2CRequired,"
        SQLQuery = SQLQuery & "PaylaterContractOver_CompanyCode,PaylaterContractOver_Code,PaylaterContractOver_Type,PaylaterContractRefund_CompanyCode,"
        SQLQuery = SQLQuery & "PaylaterContractRefund_Code,PaylaterContractRefund_Type,LinkedCancelable,SortOrder,TomorrowSaleAllowed,DepositRequired"
        SQLQuery = SQLQuery & " FROM Ticket,ParamTicket"
        SQLQuery = SQLQuery & " WHERE Ticket.CompanyCode" & CompanyCode.VBtoSQLEgal()
        SQLQuery = SQLQuery & " AND Code" & Code.VBtoSQLEgal()
        ' With Usage 4, a row with range 1–5 passes both bounds and a row with range 5–9 fails the
        ' MinUnit test.
        SQLQuery = SQLQuery & " AND MinUnit<=" & CStr(Usage)
        SQLQuery = SQLQuery & " AND MaxUnit>=" & CStr(Usage)
        SQLQuery = SQLQuery & " AND ParamTicket.Ticket_CompanyCode=Ticket.CompanyCode"
        SQLQuery = SQLQuery & " AND ParamTicket.Ticket_Code=Ticket.Code"
        SQLQuery = SQLQuery & " AND ParamTicket.Ticket_MinUnit=Ticket.MinUnit"
        ' The price group here is matched with VBtoSQLEgal on both columns, unlike the explicit
        ' "=" in FindTicket.
        SQLQuery = SQLQuery & " AND ParamTicket.PriceGroup_CompanyCode" & PGCompanyCode.VBtoSQLEgal()
        SQLQuery = SQLQuery & " AND ParamTicket.PriceGroup_Code" & PGCode.VBtoSQLEgal()
        SQLQuery = SQLQuery & GGlobal.GDI.OrderByClause(CompanyCode, GDeclaration.EDataType.EDTProduct, "Ticket")

        Result = GGlobal.MDB.ExecuteQueryWithResult(SQLQuery, RS, RecordAffected)

        If Result Then
            If RecordAffected <> 1 Then
                ' The error info is company, code and Str(Usage) run together.
                GGlobal.GDI.Error.Init(GGlobal.MMessage, 5, 3, GBasic.GDeclaration.EErrorLevel.ELError, "GMTicket", "FindTicketWithOutKey", CompanyCode.Value & Code.Value & Str(Usage), "", 0, "")
                Result = False
            Else
                'Initialisation de l'objet avec le result set
                Call InitAllPropertiesTicket(RS, Ticket)
            End If
        End If

        If Not RS Is Nothing Then RS.Close()

        FindTicketWithoutKey = Result

    End Function
    ''' <summary>
    ''' Looks up one ticket by the product type, customer type and unit it belongs to, plus a usage
    ''' within its unit range and its ParamTicket row for the price group. It uses the same column
    ''' list and the same exactly-one-row rule as the other lookups.
    ''' </summary>
    Public Function FindTicketWithoutKey(ByVal PriceGroupKey As GBasic.GCodeAndCompany, ByVal ProductTypeKey As GBasic.GCodeAndCompany, ByVal ConsumerTypeKey As GBasic.GCodeAndCompany, ByVal UnitKey As GBasic.GCodeAndCompany, ByVal Usage As Short, ByRef Ticket As GTicket) As Boolean

        Dim RS As GBasic.GMDBResultSet = Nothing
        Dim RecordAffected As Integer
        Dim Result As Boolean

        Dim SQLQuery As String

        '==============================================
        Result = True
        '==============================================
        SQLQuery = " SELECT Ticket.CompanyCode,Code,MinUnit,MaxUnit,Type,Label,UsedForStock,ValidityDateType,Duration,"
        SQLQuery = SQLQuery & "DurationUnit,WithoutUsage,ValidityDate,EndSeason,Printable,OnePrinting,Duplicate,PriceMode,"
        SQLQuery = SQLQuery & "Tax_CompanyCode,TaxCode,DefaultPrice,ProrataPrice,Discount,Valid,VariableSupport,InsertDate,UpdateDate,"
        SQLQuery = SQLQuery & "ProductType_CompanyCode,ProductType_Code,CustomerType_CompanyCode,CustomerType_Code,"
        SQLQuery = SQLQuery & "Unit_CompanyCode,Unit_Code,Calendar_CompanyCode,Calendar_Code,"
        SQLQuery = SQLQuery & "Calendar_Type,SaleValidityRule,Support_CompanyCode,Support_Code,CRetraining,CRetrainingType,CDuplicate,"
        SQLQuery = SQLQuery & "CSupport_CompanyCode,CSupport_Code,CVariableSupport,"
        SQLQuery = SQLQuery & "RefundTicket_CompanyCode,RefundTicket_Code,RefundTicket_MinUnit,"
        SQLQuery = SQLQuery & "ReloadGroupTicket_CompanyCode,ReloadGroupTicket_Code, PermissionType, PermissionNumberOfUnits,"
        SQLQuery = SQLQuery & "DuplicatePrintingFormat_Code,DuplicatePrintingFormat_CompanyCode,ExternalRef,DepositAllowed,B2CRequired,"
        SQLQuery = SQLQuery & "PaylaterContractOver_CompanyCode,PaylaterContractOver_Code,PaylaterContractOver_Type,PaylaterContractRefund_CompanyCode,"
        SQLQuery = SQLQuery & "PaylaterContractRefund_Code,PaylaterContractRefund_Type,LinkedCancelable,SortOrder,TomorrowSaleAllowed,DepositRequired"
        SQLQuery = SQLQuery & " FROM Ticket,ParamTicket"
        ' These keys carry plain strings, so the shared GBString.VBtoSQLEgal form is used.
        ' ConsumerTypeKey is compared against the CustomerType columns.
        SQLQuery = SQLQuery & " WHERE Ticket.ProductType_CompanyCode" & GBasic.GBString.VBtoSQLEgal(ProductTypeKey.CompanyCode)
        SQLQuery = SQLQuery & " AND Ticket.ProductType_Code" & GBasic.GBString.VBtoSQLEgal(ProductTypeKey.Code)
        SQLQuery = SQLQuery & " AND Ticket.CustomerType_CompanyCode" & GBasic.GBString.VBtoSQLEgal(ConsumerTypeKey.CompanyCode)
        SQLQuery = SQLQuery & " AND Ticket.CustomerType_Code" & GBasic.GBString.VBtoSQLEgal(ConsumerTypeKey.Code)
        SQLQuery = SQLQuery & " AND Ticket.Unit_CompanyCode" & GBasic.GBString.VBtoSQLEgal(UnitKey.CompanyCode)
        SQLQuery = SQLQuery & " AND Ticket.Unit_Code" & GBasic.GBString.VBtoSQLEgal(UnitKey.Code)
        SQLQuery = SQLQuery & " AND MinUnit<=" & CStr(Usage)
        SQLQuery = SQLQuery & " AND MaxUnit>=" & CStr(Usage)
        SQLQuery = SQLQuery & " AND ParamTicket.Ticket_CompanyCode=Ticket.CompanyCode"
        SQLQuery = SQLQuery & " AND ParamTicket.Ticket_Code=Ticket.Code"
        SQLQuery = SQLQuery & " AND ParamTicket.Ticket_MinUnit=Ticket.MinUnit"
        SQLQuery = SQLQuery & " AND ParamTicket.PriceGroup_CompanyCode" & GBasic.GBString.VBtoSQLEgal(PriceGroupKey.CompanyCode)
        SQLQuery = SQLQuery & " AND ParamTicket.PriceGroup_Code" & GBasic.GBString.VBtoSQLEgal(PriceGroupKey.Code)
        ' The sort clause is built for the product type's company and qualified with the Ticket
        ' table name, because both joined tables have columns with the same names.
        SQLQuery = SQLQuery & GGlobal.GDI.OrderByClause(New GBasic.GBString(ProductTypeKey.CompanyCode), GDeclaration.EDataType.EDTProduct, "Ticket")

        Result = GGlobal.MDB.ExecuteQueryWithResult(SQLQuery, RS, RecordAffected)

        If Result Then
            If RecordAffected <> 1 Then
                ' The info string joins the three codes with dashes and pads Usage to two digits,
                ' so product "P", consumer "C", unit "U" and Usage 3 give "P-C-U-03".
                GGlobal.GDI.Error.Init(GGlobal.MMessage, 5, 3, GBasic.GDeclaration.EErrorLevel.ELError, "GMTicket", "FindTicketWithOutKey", String.Format("{0}-{1}-{2}-{3}",
                                                                                                                                                            ProductTypeKey.Code,
                                                                                                                                                            ConsumerTypeKey.Code,
                                                                                                                                                            UnitKey.Code,
                                                                                                                                                            Usage.ToString("00")), "", 0, "")
                Result = False
            Else
                'Initialisation de l'objet avec le result set
                Call InitAllPropertiesTicket(RS, Ticket)
            End If
        End If

        If Not RS Is Nothing Then RS.Close()

        Return Result

    End Function


    '==========================================================================================
    ' Methode permettant de compter les tickets se recouvrant
    '==========================================================================================
    Public Function CountOverlapTicket(ByRef Ticket As GData.GTicket, ByRef Overlap As Short) As Boolean

        ' Counts the other rows with the same company and code whose MinUnit–MaxUnit range
        ' intersects the ticket's range. The ticket's own row is left out by excluding its
        ' MinUnit.
        Dim RS As GBasic.GMDBResultSet = Nothing
        Dim RecordAffected As Integer
        Dim Result As Boolean

        Dim SQLQuery As String

        '==============================================
        Result = True
        '==============================================
        SQLQuery = " SELECT Count(*) AS NBR"
        SQLQuery = SQLQuery & " FROM Ticket "
        SQLQuery = SQLQuery & " WHERE CompanyCode" & Ticket.CompanyCode.VBtoSQLEgal()
        SQLQuery = SQLQuery & " AND Code" & Ticket.Code.VBtoSQLEgal()
        ' Two ranges intersect when each one starts no later than the other one ends. With a
        ' ticket of 3–5, a row with 1–3 counts (1<=5 and 3>=3), and a row with 6–8 does not (6<=5
        ' is false).
        SQLQuery = SQLQuery & " AND ((MinUnit<=" & CStr(Ticket.MaxUnit)
        SQLQuery = SQLQuery & " AND MaxUnit>=" & CStr(Ticket.MinUnit)
        SQLQuery = SQLQuery & ") OR ( MaxUnit>=" & CStr(Ticket.MinUnit)
        SQLQuery = SQLQuery & " AND MinUnit<=" & CStr(Ticket.MaxUnit)
        SQLQuery = SQLQuery & " )) AND MinUnit <> " & CStr(Ticket.MinUnit)


        Result = GGlobal.MDB.ExecuteQueryWithResult(SQLQuery, RS, RecordAffected)


        If Result Then
            ' Count(*) always returns one row, so NBR is read without checking RecordAffected. If
            ' the query fails, Overlap keeps the caller's value.
            Overlap = RS.rdoColumns("NBR").Value
        End If

        If Not RS Is Nothing Then RS.Close()

        CountOverlapTicket = Result

    End Function


    ''' <summary>
    ''' Loads the calendar that the ticket references, by company, code and type, into a new
    ''' GCalendar, then asks that calendar for the period type covering SaleDate. The second step
    ''' runs only if the calendar was found, and PeriodType is filled only by that step.
    ''' </summary>
    Public Function FindPeriodType(ByVal Ticket As GTicket, ByVal SaleDate As GBasic.GBDate, ByRef PeriodType As GPeriodType) As Boolean

        Dim CurrentCalendar As New GCalendar
        Dim Result As Boolean

        Result = GGlobal.MPlanning.FindCalendar(Ticket.Calendar_CompanyCode, Ticket.Calendar_Code, Ticket.Calendar_Type.Value, CurrentCalendar)
        If Result Then Result = CurrentCalendar.FindPeriodType(SaleDate, PeriodType)

        FindPeriodType = Result

    End Function

    ''' <summary>
    ''' Rebuilds TmpAllTicket from scratch: first it deletes all rows, then for each ticket of the
    ''' company selection it inserts one row per unit from MinUnit to MaxUnit. For example, ticket
    ''' "SKI" with range 1–3 gives three rows, with Ticket_Usage 1, 2 and 3.
    ''' </summary>
    Public Function ExtractAllTicket(ByRef Company As GCompany, ByVal WithSuppliers As Boolean) As Boolean

        Dim i, j As Short
        Dim Result As Boolean

        Dim TicketUsage As New GBasic.GBString
        Dim TicketCode As New GBasic.GBString
        Dim CompanyC As New GBasic.GBString
        Dim SQLQuery As String

        Dim RS As GBasic.GMDBResultSet = Nothing
        Dim RecordAffected As Integer


        ' Indique que dans cette classe, tout est juste
        Result = True

        ' Vide la table temportaire

        SQLQuery = " Delete from TmpAllTicket "

        ' If clearing the temporary table fails, the method returns False before any ticket is
        ' read.
        Result = GGlobal.MDB.ExecuteQuery(SQLQuery)
        If Not Result Then
            ExtractAllTicket = False
            Exit Function
        End If

        ' Cree la requete pour la recuperation du nombre de TICKETS
        SQLQuery = " SELECT CompanyCode,Code,MinUnit,MaxUnit,Label"
        SQLQuery = SQLQuery & " FROM Ticket"
        ' Company.ConfigCodeToSQLEgal builds the company filter, and WithSuppliers is passed on to
        ' it unchanged.
        SQLQuery = SQLQuery & " WHERE CompanyCode" & Company.ConfigCodeToSQLEgal(WithSuppliers)
        SQLQuery = SQLQuery & GGlobal.GDI.OrderByClause(CompanyC, GDeclaration.EDataType.EDTProduct, "")


        ' Execute la requete qui retourne le nombre de TICKETS
        Result = GGlobal.MDB.ExecuteQueryWithResult(SQLQuery, RS, RecordAffected)

        ' Si le nombre de records retourne <> 0
        If Result Then

            ' RS moves forward one ticket per outer pass, so the inner loop reads the columns of
            ' the current ticket row.
            For i = 1 To RecordAffected

                ' The bounds come from the current row. If MinUnit is greater than MaxUnit, that
                ' ticket inserts no rows.
                For j = RS.rdoColumns("MinUnit").Value To RS.rdoColumns("MaxUnit").Value

                    ' The text stored in Ticket_Label is built with Tabul from the code with the
                    ' unit number appended (for example "SKI" and 2 give "SKI2"), using widths 7
                    ' and 26 for the two parts. Str pads with a leading space, which Trim removes.
                    TicketUsage.Value = UpgradeSupport.GBasicGBGlobal_definst.GB.Tabul(Trim(RS.rdoColumns("Code").Value) & Trim(Str(j)), 7) & UpgradeSupport.GBasicGBGlobal_definst.GB.Tabul(RS.rdoColumns("label").Value, 26)
                    ' The raw values are converted into GBString objects so that VBtoSQL can
                    ' format them as SQL literals for the insert.
                    TicketCode.SQLToVB(RS.rdoColumns("Code").Value)
                    CompanyC.SQLToVB(RS.rdoColumns("CompanyCode").Value)
                    ' insere l'enregistrement dans la table temporaire
                    SQLQuery = "Insert into TmpAllTicket (Ticket_CompanyCode,Ticket_Code,Ticket_MinUnit,Ticket_MaxUnit,Ticket_Label, Ticket_Usage) values ("
                    SQLQuery = SQLQuery & " " & CompanyC.VBtoSQL
                    SQLQuery = SQLQuery & ", " & TicketCode.VBtoSQL
                    ' MinUnit, MaxUnit and j are numeric, so they are concatenated without
                    ' quoting.
                    SQLQuery = SQLQuery & ", " & RS.rdoColumns("MinUnit").Value
                    SQLQuery = SQLQuery & ", " & RS.rdoColumns("MaxUnit").Value
                    SQLQuery = SQLQuery & ", " & TicketUsage.VBtoSQL
                    SQLQuery = SQLQuery & ", " & j
                    SQLQuery = SQLQuery & " )"

                    If Result Then
                        Result = GGlobal.MDB.ExecuteQuery(SQLQuery)
                    End If


                    ' On the first failed insert, the method closes the result set and returns
                    ' False. Nothing here undoes the rows already inserted.
                    If Not Result Then
                        ExtractAllTicket = False
                        If Not RS Is Nothing Then RS.Close()
                        Exit Function
                    End If

                Next j

                ' The cursor moves only after all units of the current ticket have been inserted.
                RS.MoveNext()

            Next i

        End If

        ' This close runs after every ticket has been processed, and also when the ticket query
        ' itself failed but still produced a result set.
        If Not RS Is Nothing Then RS.Close()

        ExtractAllTicket = Result

    End Function

End Class
