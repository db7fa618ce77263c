' Maintains the per-price-group settings of tickets held in the PriceGroupTicketMoreInfo and
' PriceGroupTicketPrintFormat tables, and fills a linked ticket from the current LinkTicketResult
' row plus its price parameters. Each write method builds one SQL statement by string
' concatenation, renders values with the GBasic wrappers' VBtoSQL and VBtoSQLEgal helpers, runs it
' through MDB and returns success as a Boolean. When the GCommit argument is True the method opens
' and ends its own transaction around its statements; when False it opens none and leaves
' transaction control to the caller, so several calls can be grouped together. On failure every
' write method fills GDI.Error with the class, a method label and key values before returning
' False.
Imports GBasic
Partial Class GMTicket

    ''' <summary>
    ''' Copies the linked ticket's columns from the row LinkTicketResult currently points to into
    ''' Ticket and the ByRef flags, then completes Ticket from its GParamTicket record. The record
    ''' is searched first under the given price group (PGCompanyCode, PGCode) and, failing that,
    ''' under GDI.ReservedPriceGroup with the ticket's own company as price group company. Returns
    ''' False only when neither lookup finds a record; Ticket then keeps the row values but none of
    ''' the parameter values. The result set is not advanced here, so the caller moves between rows.
    ''' </summary>
    Private Function InitLinkTicket(ByVal PGCompanyCode As GBasic.GBString, _
                                    ByVal PGCode As GBasic.GBString, _
                                    ByRef Ticket As GTicket, _
                                    ByRef LinkTicketType As GDeclaration.ELinkTicketType, _
                                    ByRef OnePrinting As GBasic.GBBoolean, _
                                    ByRef FreeLink As GBasic.GBBoolean, _
                                    ByRef QuantityDeducted As GBasic.GBBoolean, _
                                    ByRef Quantity As Short, _
                                    ByRef MoreInfoLink As GBasic.GBBoolean, _
                                    ByRef SupportUsed As GBasic.GBBoolean) As Boolean

        ' New per call; FindParamTicket fills it and its fields are copied into Ticket below.
        Dim ParamTicket As GParamTicket = New GParamTicket
        Dim FindTicket As Boolean
        Dim NoError As Boolean

        NoError = True

        ' LinkTicketResult is a result set held by the class; it must already sit on a
        ' linked-ticket row before this is called, since every column read below uses the current
        ' row.
        With LinkTicketResult

            ' Wrapper-typed fields convert the database value through SQLToVB, while plain fields
            ' such as MinUnit, MaxUnit, TType and SortOrder take the column value directly.
            Ticket.CompanyCode.SQLToVB(.rdoColumns("CompanyCode").Value)
            Ticket.Code.SQLToVB(.rdoColumns("Code").Value)
            Ticket.MinUnit = .rdoColumns("MinUnit").Value
            Ticket.MaxUnit = .rdoColumns("MaxUnit").Value
            Ticket.TType = .rdoColumns("Type").Value
            Ticket.Label.SQLToVB(.rdoColumns("Label").Value)
            Ticket.InsertDate.SQLToVB(.rdoColumns("InsertDate").Value)
            Ticket.UpdateDate.SQLToVB(.rdoColumns("UpdateDate").Value)
            Ticket.ProductType_Code.SQLToVB(.rdoColumns("ProductType_Code").Value)
            Ticket.CustomerType_Code.SQLToVB(.rdoColumns("CustomerType_Code").Value)
            Ticket.Unit_Code.SQLToVB(.rdoColumns("Unit_Code").Value)
            Ticket.ProductType_CompanyCode.SQLToVB(.rdoColumns("ProductType_CompanyCode").Value)
            Ticket.CustomerType_CompanyCode.SQLToVB(.rdoColumns("CustomerType_CompanyCode").Value)
            Ticket.Unit_CompanyCode.SQLToVB(.rdoColumns("Unit_CompanyCode").Value)
            Ticket.SortOrder = .rdoColumns("SortOrder").Value
            LinkTicketType = .rdoColumns("LinkTicketType").Value
            ' Boolean columns pass MDB.BaseType, so the conversion depends on the database type in
            ' use.
            OnePrinting.SQLToVB(.rdoColumns("LTOnePrinting").Value, MDB.BaseType)
            FreeLink.SQLToVB(.rdoColumns("FreeLink").Value, MDB.BaseType)
            QuantityDeducted.SQLToVB(.rdoColumns("QuantityDeducted").Value, MDB.BaseType)
            Quantity = .rdoColumns("Quantity").Value
            MoreInfoLink.SQLToVB(.rdoColumns("MoreInfoLink").Value, MDB.BaseType)

            'Lire la structure ParamTicket du forfait lie
            FindTicket = MTicket.FindParamTicket(PGCompanyCode, PGCode, Ticket.CompanyCode, Ticket.Code, Ticket.MinUnit, ParamTicket)

            ' Fallback when the linked ticket has no parameters in the caller's price group.
            ' Example: the lookup under (PGCompanyCode, PGCode) misses, then (Ticket.CompanyCode,
            ' ReservedPriceGroup) is tried; only if that also misses does NoError become False.
            If Not FindTicket Then
                FindTicket = MTicket.FindParamTicket(Ticket.CompanyCode, GDI.ReservedPriceGroup, Ticket.CompanyCode, Ticket.Code, Ticket.MinUnit, ParamTicket)
                If Not FindTicket Then
                    NoError = False
                End If
            End If

            If NoError Then

                ' Wrapper fields are copied through .Value, so Ticket keeps its own wrapper
                ' instances and only their contents change; enum and plain fields are assigned
                ' directly.
                Ticket.ValidityDateType = ParamTicket.ValidityDateType
                Ticket.Duration.Value = ParamTicket.Duration.Value
                Ticket.DurationUnit = ParamTicket.DurationUnit
                Ticket.WithoutUsage.Value = ParamTicket.WithoutUsage.Value
                Ticket.Printable.Value = ParamTicket.Printable.Value
                Ticket.ValidityDate.Value = ParamTicket.ValidityDate.Value
                Ticket.EndSeason.Value = ParamTicket.EndSeason.Value
                ' Ticket.OnePrinting comes from the parameter record and is separate from the
                ' OnePrinting ByRef flag, which was read from the link row's LTOnePrinting column.
                Ticket.OnePrinting.Value = ParamTicket.OnePrinting.Value
                Ticket.Duplicate.Value = ParamTicket.Duplicate.Value
                Ticket.PriceMode = ParamTicket.PriceMode

                Ticket.Tax_CompanyCode.Value = ParamTicket.Tax_CompanyCode.Value
                Ticket.TaxCode.Value = ParamTicket.TaxCode.Value
                Ticket.DefaultPrice.Value = ParamTicket.DefaultPrice.Value
                Ticket.ProrataPrice.Value = ParamTicket.ProrataPrice.Value
                Ticket.Discount.Value = ParamTicket.Discount.Value
                Ticket.Valid.Value = ParamTicket.Valid.Value
                Ticket.Calendar_CompanyCode.Value = ParamTicket.Calendar_CompanyCode.Value
                Ticket.Calendar_Code.Value = ParamTicket.Calendar_Code.Value
                Ticket.Calendar_Type.Value = ParamTicket.Calendar_Type.Value

                Ticket.Support_CompanyCode.Value = ParamTicket.Support_CompanyCode.Value
                Ticket.Support_Code.Value = ParamTicket.Support_Code.Value
                Ticket.VariableSupport.Value = ParamTicket.VariableSupport.Value
                Ticket.CRetraining.Value = ParamTicket.CRetraining.Value
                Ticket.CDuplicate.Value = ParamTicket.CDuplicate.Value
                Ticket.CSupport_CompanyCode.Value = ParamTicket.CSupport_CompanyCode.Value
                Ticket.CSupport_Code.Value = ParamTicket.CSupport_Code.Value
                Ticket.CVariableSupport.Value = ParamTicket.CVariableSupport.Value

                Ticket.ReloadGroupTicket_CompanyCode = ParamTicket.ReloadGroupTicket_CompanyCode
                Ticket.ReloadGroupTicket_Code = ParamTicket.ReloadGroupTicket_Code
                Ticket.PermissionType = ParamTicket.PermissionType
                Ticket.PermissionNumberOfUnits = ParamTicket.PermissionNumberOfUnits

                Ticket.DuplicatePrintingFormat_Code = ParamTicket.DuplicatePrintingFormat_Code
                Ticket.DuplicatePrintingFormat_CompanyCode = ParamTicket.DuplicatePrintingFormat_CompanyCode

                Ticket.DepositAllowed.Value = ParamTicket.DepositAllowed.Value
                Ticket.B2CRequired.Value = ParamTicket.B2CRequired.Value

                Ticket.PaylaterContractOver_CompanyCode.Value = ParamTicket.PaylaterContractOver_CompanyCode.Value
                Ticket.PaylaterContractOver_Code.Value = ParamTicket.PaylaterContractOver_Code.Value
                Ticket.PaylaterContractOver_Type = ParamTicket.PaylaterContractOver_Type

                Ticket.PaylaterContractRefund_CompanyCode.Value = ParamTicket.PaylaterContractRefund_CompanyCode.Value
                Ticket.PaylaterContractRefund_Code.Value = ParamTicket.PaylaterContractRefund_Code.Value
                Ticket.PaylaterContractRefund_Type = ParamTicket.PaylaterContractRefund_Type

                Ticket.LinkedCancelable.Value = ParamTicket.LinkedCancelable.Value
                Ticket.TomorrowSaleAllowed.Value = ParamTicket.TomorrowSaleAllowed.Value

                Ticket.DepositRequired.Value = ParamTicket.DepositRequired.Value

            End If

        End With

        ' True when a parameter record was found under either price group.
        InitLinkTicket = NoError

    End Function

    ''' <summary>
    ''' Removes every more-info link of the ticket key (company, code, MinUnit) in all price groups
    ''' and for all CompanyCode values, since the WHERE clause filters on the ticket columns only;
    ''' DeleteAllMoreInfos is the variant limited to one price group.
    ''' </summary>
    Friend Function DeleteAllMIForTicket(ByVal Ticket As GTicket, _
                                         ByVal Gcommit As Boolean) As Boolean


        Dim NoError As Boolean
        Dim SQLQuery As String

        ' NoError carries the outcome through every step; each later step runs only while it is
        ' still True.
        NoError = True

        ' Demarrer une transaction
        If Gcommit Then
            ' With Gcommit False no transaction is opened here, and the caller decides when the
            ' work is ended.
            NoError = MDB.BeginTransaction()
        End If

        ' Supprimer les liens avec les MI
        If NoError Then

            SQLQuery = " DELETE FROM PriceGroupTicketMoreInfo "
            ' VBtoSQLEgal supplies the comparison operator together with the rendered value, which
            ' is why it follows the column name with no '=' of its own; the numeric MinUnit gets
            ' an explicit '='.
            SQLQuery = SQLQuery & " WHERE Ticket_CompanyCode" & Ticket.CompanyCode.VBtoSQLEgal
            SQLQuery = SQLQuery & " AND Ticket_Code" & Ticket.Code.VBtoSQLEgal
            SQLQuery = SQLQuery & " AND Ticket_MinUnit=" & Ticket.MinUnit
            NoError = MDB.ExecuteQuery(SQLQuery)

        End If

        ' Terminer la transaction
        If Gcommit Then
            ' Called whether or not the delete succeeded, passing the outcome flag so the
            ' transaction is ended according to it.
            MDB.EndTransaction(NoError)
        End If

        ' Traitement des erreurs 
        If Not NoError Then
            GDI.Error.Class = "GMTicket"
            GDI.Error.Method = "DeleteAllMoreInfos"
            ' Str puts a leading space before a non-negative number, so codes C1 and T1 with
            ' MinUnit 3 give "C1 T1  3" with two spaces.
            GDI.Error.Info = Ticket.CompanyCode.Value & " " & Ticket.Code.Value & " " & Str(Ticket.MinUnit)
        End If

        DeleteAllMIForTicket = NoError

    End Function

    ''' <summary>
    ''' Removes the more-info links of one price-group ticket setting: unlike DeleteAllMIForTicket,
    ''' the WHERE also requires CompanyCode and both price group columns to match the ParamTicket,
    ''' so other price groups keep their links.
    ''' </summary>
    Public Function DeleteAllMoreInfos(ByVal ParamTicket As GParamTicket, _
                                       ByVal GCommit As Boolean) As Boolean

        Dim NoError As Boolean
        Dim SQLQuery As String

        NoError = True

        ' Demarrer une transaction
        If GCommit Then
            NoError = MDB.BeginTransaction()
        End If

        ' Supprimer les liens avec les MI
        If NoError Then

            SQLQuery = " DELETE FROM PriceGroupTicketMoreInfo "
            SQLQuery = SQLQuery & " WHERE CompanyCode" & ParamTicket.CompanyCode.VBtoSQLEgal
            SQLQuery = SQLQuery & " AND PriceGroup_CompanyCode" & ParamTicket.PriceGroup_CompanyCode.VBtoSQLEgal
            SQLQuery = SQLQuery & " AND PriceGroup_Code" & ParamTicket.PriceGroup_Code.VBtoSQLEgal
            SQLQuery = SQLQuery & " AND Ticket_CompanyCode" & ParamTicket.Ticket_CompanyCode.VBtoSQLEgal
            SQLQuery = SQLQuery & " AND Ticket_Code" & ParamTicket.Ticket_Code.VBtoSQLEgal
            SQLQuery = SQLQuery & " AND Ticket_MinUnit=" & ParamTicket.Ticket_MinUnit
            NoError = MDB.ExecuteQuery(SQLQuery)

        End If

        ' Terminer la transaction
        If GCommit Then
            MDB.EndTransaction(NoError)
        End If

        ' Traitement des erreurs 
        If Not NoError Then
            GDI.Error.Class = "GMTicket"
            GDI.Error.Method = "DeleteAllMoreInfos"
            GDI.Error.Info = ParamTicket.CompanyCode.Value & " " & ParamTicket.Ticket_Code.Value & " " & Str(ParamTicket.Ticket_MinUnit)
        End If

        DeleteAllMoreInfos = NoError

    End Function

    ''' <summary>
    ''' Copies the more-info links of the source setting CopyParamTicket onto the target
    ''' ParamTicket. The source links are read in one SELECT, then each row is inserted again with
    ''' the target's company, price group and ticket key, keeping the MoreInfo code and the link
    ''' attributes. Nothing is deleted from the target first. Stops at the first failed insert, and
    ''' with GCommit True all inserts of this call are ended in one transaction.
    ''' </summary>
    Public Function CopyMoreInfos(ByVal ParamTicket As GParamTicket, _
                                  ByVal CopyParamTicket As GParamTicket, _
                                  ByVal GCommit As Boolean) As Boolean

        ' Starts as Nothing so the Close at the end can be skipped when no SELECT ran.
        Dim Results As GMDBResultSet = Nothing
        Dim Rows As Integer
        Dim NoError As Boolean
        Dim SQLQuery As String
        Dim Store As GBasic.GBBoolean = New GBasic.GBBoolean
        Dim Obligatory As GBasic.GBBoolean = New GBasic.GBBoolean
        Dim StartDate As GBasic.GBDate = New GBasic.GBDate
        Dim EndDate As GBasic.GBDate = New GBasic.GBDate
        Dim Use As Short
        Dim Order As Short
        Dim ApplyForAll As GBasic.GBBoolean = New GBasic.GBBoolean
        Dim i As Short

        NoError = True

        'Demarrer une transaction
        If GCommit Then
            NoError = MDB.BeginTransaction()
        End If

        'Lecture des liens avec les MI
        If NoError Then

            ' Use is bracketed because it is a reserved word in SQL.
            SQLQuery = " SELECT MoreInfo_CompanyCode, MoreInfo_Code,Store,Obligatory,StartDate,EndDate,[Use],MIOrder,ApplyForAll "
            SQLQuery = SQLQuery & " FROM PriceGroupTicketMoreInfo "
            SQLQuery = SQLQuery & " WHERE PriceGroup_CompanyCode" & CopyParamTicket.PriceGroup_CompanyCode.VBtoSQLEgal
            SQLQuery = SQLQuery & " AND PriceGroup_Code" & CopyParamTicket.PriceGroup_Code.VBtoSQLEgal
            SQLQuery = SQLQuery & " AND Ticket_CompanyCode" & CopyParamTicket.Ticket_CompanyCode.VBtoSQLEgal
            SQLQuery = SQLQuery & " AND Ticket_Code" & CopyParamTicket.Ticket_Code.VBtoSQLEgal
            SQLQuery = SQLQuery & " AND Ticket_MinUnit=" & CopyParamTicket.Ticket_MinUnit
            If NoError Then NoError = MDB.ExecuteQueryWithResult(SQLQuery, Results, Rows)

        End If

        If NoError Then
            With Results
                ' Rows comes from ExecuteQueryWithResult; the loop reads the current row and calls
                ' MoveNext itself, so it relies on the result set starting at its first row. With
                ' Rows = 0 the body never runs and the method succeeds without inserting anything.
                For i = 0 To Rows - 1
                    Store.SQLToVB(.rdoColumns("Store").Value, MDB.BaseType)
                    Obligatory.SQLToVB(.rdoColumns("Obligatory").Value, MDB.BaseType)
                    StartDate.SQLToVB(.rdoColumns("StartDate").Value)
                    EndDate.SQLToVB(.rdoColumns("EndDate").Value)
                    Order = .rdoColumns("MIOrder").Value
                    ApplyForAll.SQLToVB(.rdoColumns("ApplyForAll").Value, MDB.BaseType)

                    Use = .rdoColumns("Use").Value
                    ' The copied Use is raised to the target's MinUnit when lower. Example: source
                    ' Use 1 with target Ticket_MinUnit 3 gives Use 3; source Use 5 stays 5.
                    If Use < ParamTicket.Ticket_MinUnit Then Use = ParamTicket.Ticket_MinUnit

                    SQLQuery = " INSERT INTO PriceGroupTicketMoreInfo (CompanyCode,PriceGroup_CompanyCode,PriceGroup_Code,"
                    SQLQuery = SQLQuery & "MoreInfo_CompanyCode,MoreInfo_Code,Ticket_CompanyCode,Ticket_Code,Ticket_MinUnit,Store,"
                    SQLQuery = SQLQuery & "Obligatory,StartDate,EndDate,[Use],MIOrder,ApplyForAll) "
                    SQLQuery = SQLQuery & " VALUES (" & ParamTicket.CompanyCode.VBtoSQL
                    SQLQuery = SQLQuery & "," & ParamTicket.PriceGroup_CompanyCode.VBtoSQL
                    SQLQuery = SQLQuery & "," & ParamTicket.PriceGroup_Code.VBtoSQL
                    ' The MoreInfo codes come straight from the result set, so they are trimmed
                    ' and their single quotes doubled by hand before quoting, where the other
                    ' values use the wrappers' VBtoSQL.
                    SQLQuery = SQLQuery & ",'" & Replace(Trim(.rdoColumns("MoreInfo_CompanyCode").Value), "'", "''") & "'"
                    SQLQuery = SQLQuery & ",'" & Replace(Trim(.rdoColumns("MoreInfo_Code").Value), "'", "''") & "'"
                    SQLQuery = SQLQuery & "," & ParamTicket.Ticket_CompanyCode.VBtoSQL
                    SQLQuery = SQLQuery & "," & ParamTicket.Ticket_Code.VBtoSQL
                    SQLQuery = SQLQuery & "," & ParamTicket.Ticket_MinUnit
                    SQLQuery = SQLQuery & "," & Store.VBtoSQL(MDB.BaseType)
                    SQLQuery = SQLQuery & "," & Obligatory.VBtoSQL(MDB.BaseType)
                    SQLQuery = SQLQuery & "," & StartDate.DateVBtoSQL(MDB.BaseType)
                    SQLQuery = SQLQuery & "," & EndDate.DateVBtoSQL(MDB.BaseType)
                    SQLQuery = SQLQuery & "," & Use
                    SQLQuery = SQLQuery & "," & Order
                    SQLQuery = SQLQuery & "," & ApplyForAll.VBtoSQL(MDB.BaseType)
                    SQLQuery = SQLQuery & ")"
                    ' The row is advanced before the error check, and the loop is left on the
                    ' first failed insert, so later rows are not attempted.
                    If NoError Then NoError = MDB.ExecuteQuery(SQLQuery)
                    .MoveNext()
                    If Not NoError Then Exit For
                Next i
            End With
        End If

        'Terminer la transaction
        If GCommit Then
            ' With GCommit True every insert of this call falls in the same transaction, so the
            ' single outcome flag covers all of them together.
            MDB.EndTransaction(NoError)
        End If

        ' Closed after the transaction ends; skipped while Results is still Nothing, for example
        ' when BeginTransaction failed and no SELECT ran.
        If Results IsNot Nothing Then Results.Close()

        'Traitement des erreurs 
        If Not NoError Then
            GDI.Error.Class = "GMTicket"
            GDI.Error.Method = "CopyMoreInfos"
            ' No Str here, so MinUnit is concatenated without the leading space the other methods
            ' produce.
            GDI.Error.Info = ParamTicket.CompanyCode.Value & " " & ParamTicket.Ticket_Code.Value & " " & ParamTicket.Ticket_MinUnit
        End If

        CopyMoreInfos = NoError

    End Function

    ''' <summary>
    ''' Inserts one more-info link for the price-group ticket setting with the given attributes. The
    ''' value list must follow the column list order, which here puts [Use] and MIOrder before the
    ''' dates, unlike the INSERT in CopyMoreInfos. The statement is built before any transaction
    ''' opens, so with GCommit True only the single insert lies inside it.
    ''' </summary>
    Public Function LinkMoreInfo(ByVal ParamTicket As GParamTicket, _
                                 ByVal MoreInfoKey As GBasic.GCodeAndCompany, _
                                 ByVal Store As GBasic.GBBoolean, _
                                 ByVal Obligatory As GBasic.GBBoolean, _
                                 ByVal StartDate As GBasic.GBDate, _
                                 ByVal EndDate As GBasic.GBDate, _
                                 ByVal Use As Short, _
                                 ByVal Order As Short, _
                                 ByVal ApplyForAll As GBasic.GBBoolean, _
                                 ByVal GCommit As Boolean) As Boolean

        Dim NoError As Boolean
        Dim SQLQuery As String

        NoError = True

        SQLQuery = "INSERT INTO PriceGroupTicketMoreInfo (CompanyCode,PriceGroup_CompanyCode,PriceGroup_Code,"
        SQLQuery = SQLQuery & "MoreInfo_CompanyCode,MoreInfo_Code,Ticket_CompanyCode,Ticket_Code,Ticket_MinUnit,Store,Obligatory,[Use],"
        SQLQuery = SQLQuery & "MIOrder,StartDate,EndDate,ApplyForAll) "
        SQLQuery = SQLQuery & " VALUES (" & ParamTicket.CompanyCode.VBtoSQL
        SQLQuery = SQLQuery & "," & ParamTicket.PriceGroup_CompanyCode.VBtoSQL
        SQLQuery = SQLQuery & "," & ParamTicket.PriceGroup_Code.VBtoSQL
        ' MoreInfoKey carries plain strings, so the shared GBString.VBtoSQL helper renders them in
        ' place of an instance method.
        SQLQuery = SQLQuery & "," & GBasic.GBString.VBtoSQL(MoreInfoKey.CompanyCode)
        SQLQuery = SQLQuery & "," & GBasic.GBString.VBtoSQL(MoreInfoKey.Code)
        SQLQuery = SQLQuery & "," & ParamTicket.Ticket_CompanyCode.VBtoSQL
        SQLQuery = SQLQuery & "," & ParamTicket.Ticket_Code.VBtoSQL
        SQLQuery = SQLQuery & "," & ParamTicket.Ticket_MinUnit
        SQLQuery = SQLQuery & "," & Store.VBtoSQL(MDB.BaseType)
        SQLQuery = SQLQuery & "," & Obligatory.VBtoSQL(MDB.BaseType)
        SQLQuery = SQLQuery & "," & Use
        SQLQuery = SQLQuery & "," & Order
        SQLQuery = SQLQuery & "," & StartDate.DateVBtoSQL(MDB.BaseType)
        SQLQuery = SQLQuery & "," & EndDate.DateVBtoSQL(MDB.BaseType)
        SQLQuery = SQLQuery & "," & ApplyForAll.VBtoSQL(MDB.BaseType)
        SQLQuery = SQLQuery & ")"

        If GCommit Then NoError = MDB.BeginTransaction()
        If NoError Then NoError = MDB.ExecuteQuery(SQLQuery)
        If GCommit Then MDB.EndTransaction(NoError)

        If Not NoError Then
            GDI.Error.Class = "GMTicket"
            GDI.Error.Method = "LinkMoreInfo"
            GDI.Error.Info = ParamTicket.CompanyCode.Value & " " & ParamTicket.Ticket_Code.Value & " " & Str(ParamTicket.Ticket_MinUnit) & " " & MoreInfoKey.Code
        End If

        LinkMoreInfo = NoError

    End Function

    ''' <summary>
    ''' Rewrites the attributes (Store, Obligatory, dates, Use, order, ApplyForAll) of an existing
    ''' link, located by the ParamTicket key columns and the more-info code in the WHERE clause. The
    ''' key columns are not changed, so pointing a setting at a different more-info takes
    ''' UnLinkMoreInfo followed by LinkMoreInfo.
    ''' </summary>
    Public Function UpdateLinkMoreInfo(ByVal ParamTicket As GParamTicket, _
                                       ByVal MoreInfo As GMoreInfo, _
                                       ByVal Store As GBasic.GBBoolean, _
                                       ByVal Obligatory As GBasic.GBBoolean, _
                                       ByVal StartDate As GBasic.GBDate, _
                                       ByVal EndDate As GBasic.GBDate, _
                                       ByVal Use As Short, _
                                       ByVal Order As Short, _
                                       ByVal ApplyForAll As GBasic.GBBoolean, _
                                       ByVal GCommit As Boolean) As Boolean
        Dim NoError As Boolean
        Dim SQLQuery As String

        NoError = True

        SQLQuery = " UPDATE PriceGroupTicketMoreInfo SET Store=" & Store.VBtoSQL(MDB.BaseType)
        SQLQuery = SQLQuery & ", Obligatory=" & Obligatory.VBtoSQL(MDB.BaseType)
        SQLQuery = SQLQuery & ", StartDate= " & StartDate.DateVBtoSQL(MDB.BaseType)
        SQLQuery = SQLQuery & ", EndDate=" & EndDate.DateVBtoSQL(MDB.BaseType)
        SQLQuery = SQLQuery & ", [Use]=" & Use
        SQLQuery = SQLQuery & ", MIOrder=" & Order
        SQLQuery = SQLQuery & ", ApplyForAll=" & ApplyForAll.VBtoSQL(MDB.BaseType)
        SQLQuery = SQLQuery & " WHERE CompanyCode" & ParamTicket.CompanyCode.VBtoSQLEgal
        SQLQuery = SQLQuery & " AND PriceGroup_Code" & ParamTicket.PriceGroup_Code.VBtoSQLEgal
        SQLQuery = SQLQuery & " AND Ticket_Code" & ParamTicket.Ticket_Code.VBtoSQLEgal
        SQLQuery = SQLQuery & " AND Ticket_MinUnit=" & ParamTicket.Ticket_MinUnit
        SQLQuery = SQLQuery & " AND MoreInfo_Code" & MoreInfo.Code.VBtoSQLEgal

        ' Same optional-transaction pattern as LinkMoreInfo: BeginTransaction only when GCommit is
        ' True, the update only if that succeeded, then EndTransaction with the outcome.
        If GCommit Then NoError = MDB.BeginTransaction()
        If NoError Then NoError = MDB.ExecuteQuery(SQLQuery)
        If GCommit Then MDB.EndTransaction(NoError)

        If Not NoError Then
            GDI.Error.Class = "GMTicket"
            GDI.Error.Method = "UpdateLinkMoreInfo"
            GDI.Error.Info = ParamTicket.CompanyCode.Value & " " & ParamTicket.Ticket_Code.Value & " " & Str(ParamTicket.Ticket_MinUnit) & " " & MoreInfo.Code.Value
        End If

        UpdateLinkMoreInfo = NoError
    End Function

    ''' <summary>
    ''' Deletes a single more-info link, identified by the ParamTicket key columns and both parts of
    ''' MoreInfoKey. When requested, the transaction wraps only this delete and is opened after the
    ''' statement text is complete.
    ''' </summary>
    Public Function UnLinkMoreInfo(ByVal ParamTicket As GParamTicket, _
                                   ByVal MoreInfoKey As GBasic.GCodeAndCompany, _
                                   ByVal GCommit As Boolean) As Boolean

        Dim NoError As Boolean
        Dim SQLQuery As String

        NoError = True

        ' Supprimer les liens avec les MI
        If NoError Then

            SQLQuery = " DELETE FROM PriceGroupTicketMoreInfo "
            SQLQuery = SQLQuery & " WHERE CompanyCode" & ParamTicket.CompanyCode.VBtoSQLEgal
            SQLQuery = SQLQuery & " AND PriceGroup_Code" & ParamTicket.PriceGroup_Code.VBtoSQLEgal
            SQLQuery = SQLQuery & " AND Ticket_Code" & ParamTicket.Ticket_Code.VBtoSQLEgal
            SQLQuery = SQLQuery & " AND Ticket_MinUnit=" & ParamTicket.Ticket_MinUnit
            SQLQuery = SQLQuery & " AND MoreInfo_CompanyCode" & GBasic.GBString.VBtoSQLEgal(MoreInfoKey.CompanyCode)
            SQLQuery = SQLQuery & " AND MoreInfo_Code" & GBasic.GBString.VBtoSQLEgal(MoreInfoKey.Code)
            If GCommit Then NoError = MDB.BeginTransaction()
            If NoError Then NoError = MDB.ExecuteQuery(SQLQuery)
            If GCommit Then MDB.EndTransaction(NoError)

        End If

        ' Traitement des erreurs 
        If Not NoError Then
            GDI.Error.Class = "GMTicket"
            GDI.Error.Method = "UnLinkMoreInfo"
            ' MoreInfoKey.Code is appended so the error names the link that failed.
            GDI.Error.Info = ParamTicket.CompanyCode.Value & " " & ParamTicket.Ticket_Code.Value & " " & Str(ParamTicket.Ticket_MinUnit) & " " & MoreInfoKey.Code
        End If

        UnLinkMoreInfo = NoError

    End Function

    ''' <summary>
    ''' Same shape as DeleteAllMIForTicket, but on PriceGroupTicketPrintFormat: removes every
    ''' printing format link of the ticket key across all price groups and all format types.
    ''' </summary>
    Friend Function DeleteAllPrintMaskForTicket(ByVal Ticket As GTicket, _
                                                ByVal gcommit As Boolean) As Boolean

        Dim NoError As Boolean
        Dim SQLQuery As String

        NoError = True

        'Demarrer une transaction
        If gcommit Then
            NoError = MDB.BeginTransaction()
        End If

        'Supprimer les liens avec les formats d'impresssions
        If NoError Then
            SQLQuery = " DELETE FROM PriceGroupTicketPrintFormat "
            SQLQuery = SQLQuery & " WHERE Ticket_CompanyCode" & Ticket.CompanyCode.VBtoSQLEgal
            SQLQuery = SQLQuery & " AND Ticket_Code" & Ticket.Code.VBtoSQLEgal
            SQLQuery = SQLQuery & " AND Ticket_MinUnit=" & Ticket.MinUnit
            NoError = MDB.ExecuteQuery(SQLQuery)
        End If

        'Terminer la transaction
        If gcommit Then
            MDB.EndTransaction(NoError)
        End If

        'Traitement des erreurs 
        If Not NoError Then
            GDI.Error.Class = "GMTicket"
            GDI.Error.Method = "DeleteAllPrintMaskForTicket"
            GDI.Error.Info = Ticket.CompanyCode.Value & " " & Ticket.Code.Value & " " & Str(Ticket.MinUnit)
        End If

        DeleteAllPrintMaskForTicket = NoError

    End Function

    ''' <summary>
    ''' Removes the printing format links of one price-group ticket setting, restricted to a single
    ''' FormatType, so links of other format types survive.
    ''' </summary>
    Public Function DeleteAllPrintingFormats(ByVal ParamTicket As GParamTicket, _
                                             ByVal FormatType As GDeclaration.EPFType, _
                                             ByVal GCommit As Boolean) As Boolean

        Dim NoError As Boolean
        Dim SQLQuery As String

        NoError = True

        'Demarrer une transaction
        If GCommit Then
            NoError = MDB.BeginTransaction()
        End If

        'Supprimer les liens avec les formats d'impresssions
        If NoError Then

            SQLQuery = " DELETE FROM PriceGroupTicketPrintFormat "
            SQLQuery = SQLQuery & " WHERE PriceGroup_CompanyCode" & ParamTicket.PriceGroup_CompanyCode.VBtoSQLEgal
            SQLQuery = SQLQuery & " AND PriceGroup_Code" & ParamTicket.PriceGroup_Code.VBtoSQLEgal
            SQLQuery = SQLQuery & " AND Ticket_CompanyCode" & ParamTicket.Ticket_CompanyCode.VBtoSQLEgal
            SQLQuery = SQLQuery & " AND Ticket_Code" & ParamTicket.Ticket_Code.VBtoSQLEgal
            SQLQuery = SQLQuery & " AND Ticket_MinUnit=" & ParamTicket.Ticket_MinUnit
            ' The enum is concatenated as its numeric value, which is what PFType is compared
            ' against.
            SQLQuery = SQLQuery & " AND PFType=" & FormatType

            NoError = MDB.ExecuteQuery(SQLQuery)

        End If

        'Terminer la transaction
        If GCommit Then
            MDB.EndTransaction(NoError)
        End If

        'Traitement des erreurs 
        If Not NoError Then
            GDI.Error.Class = "GMTicket"
            GDI.Error.Method = "DeleteAllPrintingFormats"
            GDI.Error.Info = ParamTicket.CompanyCode.Value & " " & ParamTicket.Ticket_Code.Value & " " & Str(ParamTicket.Ticket_MinUnit)
        End If

        DeleteAllPrintingFormats = NoError

    End Function

End Class
