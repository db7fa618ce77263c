' Maintains PriceGroupLinkTicket rows, which tie a main ticket (MTicket columns) to a linked
' ticket (LTicket columns, whose MinUnit is also called Usage) inside a price group, and deletes
' rows from the Package table. Each write method builds its SQL by string concatenation, runs it
' through GGlobal.MDB, and wraps the work in its own BeginTransaction/EndTransaction pair only
' when GCommit is True. On failure a write method fills GGlobal.GDI.Error with the class, method
' and key values and returns False. The read methods share the class field LinkTicketResult:
' FindFirstLinkTicket opens an ordered result and stores the price group in PriceGroupCompanyCode
' and PriceGroupCode, FindNextLinkTicket then steps through it, and InitLinkTicket turns the
' current row into the ByRef outputs.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports GBasicCS
Partial Friend Class GMTicket

    ' Declaration de variables utilise par certaines fonctions

    Public Function CopyLinkTickets(ByVal ParamTicket As GParamTicket, ByVal CopyParamTicket As GParamTicket, ByVal GCommit As Boolean) As Boolean

        ' COPIER LES CONNECTIONS D'UN MEME TICKET DANS UNE AUTRE CONSULTATION

        ' DECLARATION DE VARIABLES

        Dim LinkTicketResult As GBasic.GMDBResultSet = Nothing
        ' The boolean flags are read from the source row with SQLToVB and written back with
        ' VBtoSQL, both using GGlobal.MDB.BaseType. The row values are not pasted into the INSERT
        ' unchanged.
        Dim OnePrinting As GBasic.GBBoolean
        Dim FreeLink As GBasic.GBBoolean
        Dim QuantityDeducted As GBasic.GBBoolean
        Dim MoreInfoLink As GBasic.GBBoolean
        Dim CreateOK As Boolean
        Dim i As Short
        Dim Cpt As Integer
        Dim WString As String
        ' One instance of each flag object is reused for every copied row. SQLToVB sets it again
        ' on each pass, so no value carries over from the previous row.
        OnePrinting = New GBasic.GBBoolean
        FreeLink = New GBasic.GBBoolean
        QuantityDeducted = New GBasic.GBBoolean
        MoreInfoLink = New GBasic.GBBoolean
        ' CreateOK starts True so the SELECT still runs when GCommit is False and no transaction
        ' is begun here.
        CreateOK = True

        ' DEBUT DE LA TRANSACTION

        If GCommit Then
            ' If BeginTransaction fails, CreateOK is False. The SELECT and the loop are skipped,
            ' but EndTransaction below is still called with False.
            CreateOK = GGlobal.MDB.BeginTransaction
        End If

        ' LECTURE DES TICKETS LIES A LA CONSULTATION/TICKET

        WString = " SELECT LTicket_CompanyCode," _
        & "LTicket_Code,LTicket_MinUnit,LinkTicketType,OnePrinting,FreeLink," _
        & "QuantityDeducted,Quantity,MoreInfoLink"
        ' The source rows are chosen only by price group and main-ticket key, taken from
        ' CopyParamTicket. The CompanyCode column is not part of this filter, so the copy gathers
        ' matching links across every CompanyCode value.
        WString = WString & " FROM " _
        & "PriceGroupLinkTicket "
        ' VBtoSQLEgal is appended straight after the column name, so it supplies the comparison
        ' along with the value. Numeric MinUnit columns get an explicit "=" instead.
        WString = WString & " WHERE PriceGroup_CompanyCode" & CopyParamTicket.PriceGroup_CompanyCode.VBtoSQLEgal
        WString = WString & " AND PriceGroup_Code" & CopyParamTicket.PriceGroup_Code.VBtoSQLEgal
        WString = WString & " AND MTicket_CompanyCode" & CopyParamTicket.Ticket_CompanyCode.VBtoSQLEgal
        WString = WString & " AND MTicket_Code" & CopyParamTicket.Ticket_Code.VBtoSQLEgal
        ' Ticket_MinUnit is concatenated as a bare number, with no quoting.
        WString = WString & " AND MTicket_MinUnit=" & CopyParamTicket.Ticket_MinUnit
        If CreateOK Then
            ' Cpt receives the row count and bounds the loop below. With zero rows the loop does
            ' nothing and the method returns True.
            CreateOK = GGlobal.MDB.ExecuteQueryWithResult(WString, LinkTicketResult, Cpt)
        End If
        ' The loop only runs after the SELECT succeeds, so LinkTicketResult is an open result
        ' whenever rows are read.
        If CreateOK Then

            ' COPY DES LIAISONS

            For i = 0 To Cpt - 1
                ' Each iteration reads the current row, inserts one copy and then moves to the
                ' next row. For example, with Cpt = 3, rows 0, 1 and 2 are each copied once.
                OnePrinting.SQLToVB(LinkTicketResult.rdoColumns("OnePrinting").Value, GGlobal.MDB.BaseType)
                FreeLink.SQLToVB(LinkTicketResult.rdoColumns("FreeLink").Value, GGlobal.MDB.BaseType)
                QuantityDeducted.SQLToVB(LinkTicketResult.rdoColumns("QuantityDeducted").Value, GGlobal.MDB.BaseType)
                MoreInfoLink.SQLToVB(LinkTicketResult.rdoColumns("MoreInfoLink").Value, GGlobal.MDB.BaseType)

                ' The new row takes its key and company from ParamTicket, the target. Only the
                ' linked ticket and the link attributes come from the source row.
                WString = " INSERT INTO " _
                & "PriceGroupLinkTicket (CompanyCode,PriceGroup_CompanyCode,PriceGroup_Code," _
                & "MTicket_CompanyCode,MTicket_Code,MTicket_MinUnit,LTicket_CompanyCode,LTicket_Code,LTicket_MinUnit," _
                & "LinkTicketType,OnePrinting,FreeLink,QuantityDeducted,Quantity," _
                & "MoreInfoLink)"
                ' The price-group and main-ticket values come from ParamTicket's VBtoSQL, which
                ' formats each one as a complete SQL literal.
                WString = WString & " VALUES (" & ParamTicket.CompanyCode.VBtoSQL
                WString = WString & "," & ParamTicket.PriceGroup_CompanyCode.VBtoSQL
                WString = WString & "," & ParamTicket.PriceGroup_Code.VBtoSQL
                WString = WString & "," & ParamTicket.Ticket_CompanyCode.VBtoSQL
                WString = WString & "," & ParamTicket.Ticket_Code.VBtoSQL
                WString = WString & "," & ParamTicket.Ticket_MinUnit
                ' The linked company and code are trimmed, and each single quote is doubled before
                ' the value is wrapped in quotes. For example, a stored value O'K followed by
                ' padding becomes 'O''K' in the statement.
                WString = WString & ",'" & VB.Replace(VB.Trim(LinkTicketResult.rdoColumns("LTicket_CompanyCode").Value), "'", "''") & "'"
                WString = WString & ",'" & VB.Replace(VB.Trim(LinkTicketResult.rdoColumns("LTicket_Code").Value), "'", "''") & "'"
                ' LTicket_MinUnit, LinkTicketType and Quantity are copied as raw column values
                ' with no conversion.
                WString = WString & "," & LinkTicketResult.rdoColumns("LTicket_MinUnit").Value
                WString = WString & "," & LinkTicketResult.rdoColumns("LinkTicketType").Value
                WString = WString & "," & OnePrinting.VBtoSQL(GGlobal.MDB.BaseType)
                WString = WString & "," & FreeLink.VBtoSQL(GGlobal.MDB.BaseType)
                WString = WString & "," & QuantityDeducted.VBtoSQL(GGlobal.MDB.BaseType)
                WString = WString & "," & LinkTicketResult.rdoColumns("Quantity").Value
                WString = WString & "," & MoreInfoLink.VBtoSQL(GGlobal.MDB.BaseType)
                WString = WString & ")"
                ' CreateOK is overwritten on every insert. After the loop it reflects only whether
                ' the last attempted insert succeeded.
                CreateOK = GGlobal.MDB.ExecuteQuery(WString)
                ' MoveNext runs before the failure check, so the cursor advances even on the row
                ' whose insert failed.
                LinkTicketResult.MoveNext()
                ' The first failed insert stops the loop. For example, if the second of three
                ' inserts fails, the first stays inside the current transaction and the third is
                ' never attempted.
                If Not CreateOK Then
                    Exit For
                End If
            Next i
        End If


        ' FIN DE LA TRANSACTION

        If GCommit Then
            ' EndTransaction receives the overall success flag. This only happens when this method
            ' began the transaction.
            GGlobal.MDB.EndTransaction(CreateOK)
        End If

        ' FERMETURE DE QUERY

        If Not LinkTicketResult Is Nothing Then LinkTicketResult.Close()

        ' TRAITEMENT DES ERREURS


        If Not CreateOK Then

            ' The error block runs for any failure: the transaction start, the SELECT or an
            ' insert. Info names the target ticket (CompanyCode, Ticket_Code, Ticket_MinUnit), not
            ' the source.
            GGlobal.GDI.Error.Class = "GMTicket"
            GGlobal.GDI.Error.Method = "CopyLinkTickets"
            ' Ticket_MinUnit is concatenated as a bare number, while the other methods format it
            ' with Str.
            GGlobal.GDI.Error.Info = ParamTicket.CompanyCode.Value & " " & ParamTicket.Ticket_Code.Value & " " & ParamTicket.Ticket_MinUnit

        End If

        ' RENVOI DES VARIABLES

        CopyLinkTickets = CreateOK

    End Function


    ''' <summary>
    ''' Deletes the Package row that joins one package ticket (PTicket columns) to one simple ticket
    ''' (STicket columns). Both tickets are matched under Package.CompanyCode only;
    ''' Ticket.CompanyCode is not used.
    ''' </summary>
    Public Function UnLinkPackage(ByRef Package As GTicket, ByRef Ticket As GTicket, ByRef GCommit As Boolean) As Boolean

        ' DELIAISER LE TICKET SIMPLE ET LE FORFAIT

        ' DECLARATION DE VARIABLES

        Dim DeleteOK As Boolean
        Dim WString As String

        DeleteOK = True

        ' IMPLANTATION DE REQUETE

        WString = " DELETE FROM " _
        & "Package "
        ' The DELETE is fully built before any transaction is begun, so building the text never
        ' touches the database.
        WString = WString & " WHERE CompanyCode" & Package.CompanyCode.VBtoSQLEgal
        WString = WString & " AND PTicket_Code" & Package.Code.VBtoSQLEgal
        WString = WString & " AND PTicket_MinUnit=" & Package.MinUnit
        ' The simple ticket is matched by code and MinUnit only.
        WString = WString & " AND STicket_Code" & Ticket.Code.VBtoSQLEgal
        WString = WString & " AND STicket_MinUnit=" & Ticket.MinUnit

        ' DEBUT DE TRANSACTION

        If GCommit Then
            ' When GCommit is False, the DELETE runs inside whatever transaction the caller
            ' already has open.
            DeleteOK = GGlobal.MDB.BeginTransaction
        End If

        ' A failed BeginTransaction skips the DELETE, but EndTransaction below still receives
        ' False.
        If DeleteOK Then
            DeleteOK = GGlobal.MDB.ExecuteQuery(WString)
        End If

        ' FIN DE TRANSACTION

        If GCommit Then
            ' A DELETE that matches no row is not checked here. The result is whatever
            ' ExecuteQuery reports for that case.
            GGlobal.MDB.EndTransaction(DeleteOK)
        End If

        ' TRAITEMENT DES ERREURS


        If Not DeleteOK Then
            ' Info lists the package company, package code and MinUnit, then the simple ticket's
            ' code and MinUnit. Str puts a leading space before non-negative numbers.
            GGlobal.GDI.Error.Class = "GMTicket"
            GGlobal.GDI.Error.Method = "UnLinkPackage"
            GGlobal.GDI.Error.Info = Package.CompanyCode.Value _
            & " " & Package.Code.Value _
            & " " & Str(Package.MinUnit) _
            & " " & Ticket.Code.Value _
            & " " & Str(Ticket.MinUnit)
        End If


        ' RENVOI DES VARIABLES

        UnLinkPackage = DeleteOK

    End Function

    ''' <summary>
    ''' Inserts one link row under the price group and main ticket in ParamTicket, pointing at the
    ''' ticket in ticketKey. The row's LTicket_MinUnit column is filled from ticketKey.Usage.
    ''' </summary>
    Public Function LinkTicket(ByVal ParamTicket As GParamTicket, ByVal ticketKey As GBasic.GTicketCodeUsage, ByVal LinkTicketType As GDeclaration.ELinkTicketType, ByVal OnePrinting As GBasic.GBBoolean, ByVal FreeLink As GBasic.GBBoolean, ByVal QuantityDeducted As GBasic.GBBoolean, ByVal Quantity As Short, ByVal MoreInfoLink As GBasic.GBBoolean, ByVal SupportUsed As GBasic.GBBoolean, ByVal GCommit As Boolean) As Boolean

        ' AJOUT D'UNE LIAISON

        ' DECLARATION DE VARIABLES

        Dim AddOK As Boolean
        Dim WString As String
        AddOK = True

        ' IMPLANTATION DE REQUETE

        WString = " INSERT INTO " _
        & "PriceGroupLinkTicket (CompanyCode,PriceGroup_CompanyCode,PriceGroup_Code,"
        WString = WString & "MTicket_CompanyCode,MTicket_Code,MTicket_MinUnit,LTicket_CompanyCode,LTicket_Code,"
        WString = WString & "LTicket_MinUnit,LinkTicketType,OnePrinting,FreeLink,QuantityDeducted,Quantity,MoreInfoLink)"
        ' The column order here must match the VALUES order below. CompanyCode and the price-group
        ' and main-ticket values all come from ParamTicket.
        WString = WString & " VALUES (" & ParamTicket.CompanyCode.VBtoSQL
        WString = WString & "," & ParamTicket.PriceGroup_CompanyCode.VBtoSQL
        WString = WString & "," & ParamTicket.PriceGroup_Code.VBtoSQL
        WString = WString & "," & ParamTicket.Ticket_CompanyCode.VBtoSQL
        WString = WString & "," & ParamTicket.Ticket_Code.VBtoSQL
        WString = WString & "," & ParamTicket.Ticket_MinUnit
        ' ticketKey holds plain values, so they are formatted with the shared
        ' GBasic.GBString.VBtoSQL instead of an instance method.
        WString = WString & "," & GBasic.GBString.VBtoSQL(ticketKey.CompanyCode)
        WString = WString & "," & GBasic.GBString.VBtoSQL(ticketKey.Code)
        ' Usage and LinkTicketType are concatenated as numbers. The enum goes into the statement
        ' as its underlying value.
        WString = WString & "," & ticketKey.Usage
        WString = WString & "," & LinkTicketType
        WString = WString & "," & OnePrinting.VBtoSQL(GGlobal.MDB.BaseType)
        WString = WString & "," & FreeLink.VBtoSQL(GGlobal.MDB.BaseType)
        WString = WString & "," & QuantityDeducted.VBtoSQL(GGlobal.MDB.BaseType)
        WString = WString & "," & Quantity
        WString = WString & "," & MoreInfoLink.VBtoSQL(GGlobal.MDB.BaseType)
        WString = WString & ")"

        ' DEBUT DE TRANSACTION

        If GCommit Then
            ' When GCommit is False, the INSERT joins whatever transaction the caller already has
            ' open.
            AddOK = GGlobal.MDB.BeginTransaction
        End If

        If AddOK Then
            ' A duplicate key is not checked beforehand. Whether it fails depends entirely on
            ' ExecuteQuery and the database.
            AddOK = GGlobal.MDB.ExecuteQuery(WString)
        End If

        ' FIN DE TRANSACTION

        If GCommit Then
            ' EndTransaction receives AddOK. This only happens when this call began the
            ' transaction.
            GGlobal.MDB.EndTransaction(AddOK)
        End If

        ' TRAITEMENT DES ERREURS


        If Not AddOK Then
            ' Info lists the main ticket's company, code and MinUnit, then the linked code and
            ' usage.
            GGlobal.GDI.Error.Class = "GMTicket"
            GGlobal.GDI.Error.Method = "LinkTicket"
            GGlobal.GDI.Error.Info = ParamTicket.CompanyCode.Value _
            & " " & ParamTicket.Ticket_Code.Value _
            & " " & Str(ParamTicket.Ticket_MinUnit) _
            & " " & ticketKey.Code _
            & " " & ticketKey.Usage
        End If

        ' RENVOI DES VARIABLES

        LinkTicket = AddOK

    End Function

    ''' <summary>
    ''' Changes the attributes of one existing link without touching its key. The nine WHERE columns
    ''' give the full key that LinkTicket writes, with the linked ticket taken from LTicket.
    ''' </summary>
    Public Function UpdateLinkTicket(ByVal ParamTicket As GParamTicket, ByVal LTicket As GTicket, ByVal LinkTicketType As GDeclaration.ELinkTicketType, ByVal OnePrinting As GBasic.GBBoolean, ByVal FreeLink As GBasic.GBBoolean, ByVal QuantityDeducted As GBasic.GBBoolean, ByVal Quantity As Short, ByVal MoreInfoLink As GBasic.GBBoolean, ByVal SupportUsed As GBasic.GBBoolean, ByVal GCommit As Boolean) As Boolean


        ' MISE A JOUR D'UNE LIAISON

        ' DECLARATION DE VARIABLES


        Dim UpdateOK As Boolean
        Dim WString As String

        UpdateOK = True


        ' IMPLANTATION DE REQUETE

        WString = " UPDATE " _
        & "PriceGroupLinkTicket SET LinkTicketType=" & LinkTicketType
        ' Every attribute column is overwritten, so callers must pass the current values of any
        ' fields they do not mean to change.
        WString = WString & ", OnePrinting=" & OnePrinting.VBtoSQL(GGlobal.MDB.BaseType)
        WString = WString & ", FreeLink=" & FreeLink.VBtoSQL(GGlobal.MDB.BaseType)
        WString = WString & ", QuantityDeducted=" & QuantityDeducted.VBtoSQL(GGlobal.MDB.BaseType)
        WString = WString & ", Quantity=" & Quantity
        WString = WString & ", MoreInfoLink=" & MoreInfoLink.VBtoSQL(GGlobal.MDB.BaseType)
        ' Unlike the SELECT in CopyLinkTickets, this filter includes CompanyCode from ParamTicket.
        WString = WString & " WHERE CompanyCode" & ParamTicket.CompanyCode.VBtoSQLEgal
        WString = WString & " AND PriceGroup_CompanyCode" & ParamTicket.PriceGroup_CompanyCode.VBtoSQLEgal
        WString = WString & " AND PriceGroup_Code" & ParamTicket.PriceGroup_Code.VBtoSQLEgal
        WString = WString & " AND MTicket_CompanyCode" & ParamTicket.Ticket_CompanyCode.VBtoSQLEgal
        WString = WString & " AND MTicket_Code" & ParamTicket.Ticket_Code.VBtoSQLEgal
        WString = WString & " AND MTicket_MinUnit=" & ParamTicket.Ticket_MinUnit
        ' The linked ticket is identified through LTicket's CompanyCode, Code and MinUnit fields.
        WString = WString & " AND LTicket_CompanyCode" & LTicket.CompanyCode.VBtoSQLEgal
        WString = WString & " AND LTicket_Code" & LTicket.Code.VBtoSQLEgal
        WString = WString & " AND LTicket_MinUnit=" & LTicket.MinUnit

        ' DEBUT DE TRANSACTION

        If GCommit Then
            ' A failed BeginTransaction leaves UpdateOK False, which skips the UPDATE.
            UpdateOK = GGlobal.MDB.BeginTransaction
        End If

        If UpdateOK Then
            UpdateOK = GGlobal.MDB.ExecuteQuery(WString)
        End If

        ' FIN DE TRANSACTION

        If GCommit Then
            GGlobal.MDB.EndTransaction(UpdateOK)
        End If

        ' TRAITEMENT DES ERREURS


        If Not UpdateOK Then
            ' An UPDATE that matches no row is reported only as ExecuteQuery reports it. No row
            ' count is checked here.
            GGlobal.GDI.Error.Class = "GMTicket"
            GGlobal.GDI.Error.Method = "UpdateLinkTicket"
            GGlobal.GDI.Error.Info = ParamTicket.CompanyCode.Value _
            & " " & ParamTicket.Ticket_Code.Value _
            & " " & Str(ParamTicket.Ticket_MinUnit) _
            & " " & LTicket.Code.Value _
            & " " & Str(LTicket.MinUnit)
        End If

        ' RENVOI DES VARIABLES

        UpdateLinkTicket = UpdateOK

    End Function

    ''' <summary>
    ''' Removes the single link row that LinkTicket would create for the same ParamTicket and
    ''' ticketKey. ticketKey.Usage is matched against LTicket_MinUnit.
    ''' </summary>
    Public Function UnLinkTicket(ByVal ParamTicket As GParamTicket, ByVal ticketKey As GBasic.GTicketCodeUsage, ByVal GCommit As Boolean) As Boolean

        'Suppression d'une relation

        ' DECLARATION DE VARIABLES


        Dim DeleteOK As Boolean
        Dim WString As String


        DeleteOK = True


        ' IMPLANTATION DE REQUETE


        WString = " DELETE FROM " _
        & "PriceGroupLinkTicket "
        ' The WHERE clause covers the same nine key columns as UpdateLinkTicket, so at most one
        ' logical link is targeted.
        WString = WString & " WHERE CompanyCode" & ParamTicket.CompanyCode.VBtoSQLEgal
        WString = WString & " AND PriceGroup_CompanyCode" & ParamTicket.PriceGroup_CompanyCode.VBtoSQLEgal
        WString = WString & " AND PriceGroup_Code" & ParamTicket.PriceGroup_Code.VBtoSQLEgal
        WString = WString & " AND MTicket_CompanyCode" & ParamTicket.Ticket_CompanyCode.VBtoSQLEgal
        WString = WString & " AND MTicket_Code" & ParamTicket.Ticket_Code.VBtoSQLEgal
        WString = WString & " AND MTicket_MinUnit=" & ParamTicket.Ticket_MinUnit
        ' The shared GBString.VBtoSQLEgal formats the plain ticketKey strings the same way the
        ' instance method formats GBString fields.
        WString = WString & " AND LTicket_CompanyCode" & GBasic.GBString.VBtoSQLEgal(ticketKey.CompanyCode)
        WString = WString & " AND LTicket_Code" & GBasic.GBString.VBtoSQLEgal(ticketKey.Code)
        ' Usage is concatenated as a bare number.
        WString = WString & " AND LTicket_MinUnit=" & ticketKey.Usage

        ' DEBUT DE TRANSACTION

        If GCommit Then
            ' When GCommit is False, the DELETE runs in the caller's transaction, if one is open.
            DeleteOK = GGlobal.MDB.BeginTransaction
        End If

        If DeleteOK Then
            DeleteOK = GGlobal.MDB.ExecuteQuery(WString)
        End If

        ' FIN DE TRANSACTION

        If GCommit Then
            GGlobal.MDB.EndTransaction(DeleteOK)
        End If

        ' TRAITEMENT DES ERREURS


        If Not DeleteOK Then
            ' Usage is converted with ToString here, while LinkTicket concatenates it directly.
            GGlobal.GDI.Error.Class = "GMTicket"
            GGlobal.GDI.Error.Method = "UnLinkTicket"
            GGlobal.GDI.Error.Info = ParamTicket.CompanyCode.Value _
            & " " & ParamTicket.Ticket_Code.Value _
            & " " & Str(ParamTicket.Ticket_MinUnit) _
            & " " & ticketKey.Code _
            & " " & ticketKey.Usage.ToString
        End If

        ' RENVOI DES VARIABLES

        UnLinkTicket = DeleteOK

    End Function

    ''' <summary>
    ''' Advances the walk that FindFirstLinkTicket opened in LinkTicketResult. It returns True with
    ''' the next linked ticket, or False once the rows run out.
    ''' </summary>
    Public Function FindNextLinkTicket(ByVal MATicket As GTicket, ByRef LTicket As GTicket, ByRef LinkTicketType As GDeclaration.ELinkTicketType, ByRef OnePrinting As GBasic.GBBoolean, ByRef FreeLink As GBasic.GBBoolean, ByRef QuantityDeducted As GBasic.GBBoolean, ByRef Quantity As Short, ByRef MoreInfoLink As GBasic.GBBoolean, ByRef SupportUsed As GBasic.GBBoolean) As Boolean

        ' RAMENER UN TICKET LIES DANS PRICEGROUPLINKTICKET

        ' DECLARATION DE VARIABLES

        Dim FindOK As Boolean

        ' FindOK stays True unless the end of the result is reached or InitLinkTicket reports a
        ' failure.
        FindOK = True

        'LECTURE DU TICKET SUIVANT

        LinkTicketResult.MoveNext()
        ' MoveNext happens before the EOF test, because FindFirstLinkTicket already read the first
        ' row. For example, with 2 rows, the first call to this method reads row 2 and the second
        ' call hits EOF.
        If LinkTicketResult.EOF Then
            ' At the end the result is closed here, so the caller does not close it after a False
            ' return.
            LinkTicketResult.Close()
            FindOK = False
        End If

        ' INITIALISATION DES DONNEES

        If FindOK Then
            ' The price group comes from the fields stored by FindFirstLinkTicket. The walk
            ' therefore needs FindFirstLinkTicket to have been called and to have returned True.
            FindOK = InitLinkTicket(PriceGroupCompanyCode, PriceGroupCode, LTicket, LinkTicketType, OnePrinting, FreeLink, QuantityDeducted, Quantity, MoreInfoLink, SupportUsed)
        End If

        ' RENVOI DES VARIABLES

        FindNextLinkTicket = FindOK

    End Function

    ''' <summary>
    ''' This passes the same LinkTicketResult field that FindNextLinkTicket walks, but it does not
    ''' update the stored price group codes. Calling it during a FindFirst/FindNext walk leaves that
    ''' walk on this query's closed result.
    ''' </summary>
    Public Function FindLinkTicket(ByVal PriceGroupKey As GBasic.GCodeAndCompany, ByVal MainKey As GBasic.GTicketCodeUsage, ByVal LinkKey As GBasic.GTicketCodeUsage, ByRef LinkTicketType As GDeclaration.ELinkTicketType, ByRef OnePrinting As GBasic.GBBoolean, ByRef FreeLink As GBasic.GBBoolean, ByRef QuantityDeducted As GBasic.GBBoolean, ByRef Quantity As Short, ByRef MoreInfoLink As GBasic.GBBoolean, ByRef SupportUsed As GBasic.GBBoolean) As Boolean

        ' RAMENER UN TICKET LIE DANS PRICEGROUPLINKTICKET, dans un context de consultation

        ' DECLARATION DE VARIABLES

        Dim FindOK As Boolean
        ' LTicket is local, so only the ByRef link attributes reach the caller, not the linked
        ' ticket's own fields.
        Dim LTicket As New GTicket
        Dim Cpt As Integer
        Dim WString As String

        FindOK = True

        ' IMPLANTATION DE REQUETE

        WString = " SELECT T.CompanyCode,T.Code,T.MinUnit,T.MaxUnit,T.Type,T.Label,"
        WString = WString & "T.InsertDate,T.UpdateDate,T.ProductType_Code,T.CustomerType_Code,T.Unit_Code,"
        WString = WString & "T.ProductType_CompanyCode,T.CustomerType_CompanyCode,T.Unit_CompanyCode,T.SortOrder,"
        WString = WString & "LT.LinkTicketType,LT.OnePrinting as LTOnePrinting,LT.FreeLink,"
        WString = WString & "LT.QuantityDeducted,LT.Quantity, LT.MoreInfoLink "
        WString = WString & " FROM " _
        & "Ticket T,PriceGroupLinkTicket LT "
        ' All nine key values are given, so the query targets one link in one price group.
        WString = WString & " WHERE LT.PriceGroup_CompanyCode" & GBasic.GBString.VBtoSQLEgal(PriceGroupKey.CompanyCode)
        WString = WString & " AND LT.PriceGroup_Code" & GBasic.GBString.VBtoSQLEgal(PriceGroupKey.Code)
        WString = WString & " AND LT.MTicket_CompanyCode" & GBasic.GBString.VBtoSQLEgal(MainKey.CompanyCode)
        WString = WString & " AND LT.MTicket_Code" & GBasic.GBString.VBtoSQLEgal(MainKey.Code)
        WString = WString & " AND LT.MTicket_MinUnit=" & MainKey.Usage
        WString = WString & " AND LT.LTicket_CompanyCode" & GBasic.GBString.VBtoSQLEgal(LinkKey.CompanyCode)
        WString = WString & " AND LT.LTicket_Code" & GBasic.GBString.VBtoSQLEgal(LinkKey.Code)
        WString = WString & " AND LT.LTicket_MinUnit=" & LinkKey.Usage
        ' The join to Ticket means a link whose linked ticket has no Ticket row is not found.
        WString = WString & " AND LT.LTicket_CompanyCode=T.CompanyCode "
        WString = WString & " AND LT.LTicket_Code=T.Code "
        WString = WString & " AND LT.LTicket_MinUnit=T.MinUnit "

        ' EXECUTION DE LA REQUETE

        FindOK = GGlobal.MDB.ExecuteQueryWithResult(WString, LinkTicketResult, Cpt)

        ' RESULTAT DE LA REQUETE

        If FindOK Then
            ' With zero rows the result is closed and False is returned, the same as for a failed
            ' query.
            If Cpt = 0 Then
                ' PAS D'ENREGISTREMENT
                LinkTicketResult.Close()
                FindOK = False
            Else
                ' LECTURE

                FindOK = InitLinkTicket(New GBasic.GBString(PriceGroupKey.CompanyCode), New GBasic.GBString(PriceGroupKey.Code), LTicket, LinkTicketType, OnePrinting, FreeLink, QuantityDeducted, Quantity, MoreInfoLink, SupportUsed)
                ' The result is closed right after reading the single row. The lookup leaves
                ' nothing open.
                LinkTicketResult.Close()
            End If
        End If

        ' RENVOI DES VARIABLES

        FindLinkTicket = FindOK

    End Function

    ''' <summary>
    ''' Opens the walk over every ticket linked to MATicket in the given price group and returns the
    ''' first one. Rows come back sorted by ticket code because of the ORDER BY.
    ''' </summary>
    Public Function FindFirstLinkTicket(ByVal PGCompanyCode As GBasic.GBString, ByVal PGCode As GBasic.GBString, ByVal MATicket As GTicket, ByRef LTicket As GTicket, ByRef LinkTicketType As GDeclaration.ELinkTicketType, ByRef OnePrinting As GBasic.GBBoolean, ByRef FreeLink As GBasic.GBBoolean, ByRef QuantityDeducted As GBasic.GBBoolean, ByRef Quantity As Short, ByRef MoreInfoLink As GBasic.GBBoolean, ByRef SupportUsed As GBasic.GBBoolean) As Boolean

        ' RAMENER PREMIER TICKET LIE DANS PRICEGROUPLINKTICKET

        ' DECLARATION DE VARIABLES

        Dim FindOK As Boolean
        Dim Cpt As Integer
        Dim WString As String


        FindOK = True

        ' INITIALISATION DES VARIABLES

        PriceGroupCode.Value = PGCode.Value
        ' The price group is stored in class fields before the query runs, so FindNextLinkTicket
        ' can pass it to InitLinkTicket on later rows.
        PriceGroupCompanyCode.Value = PGCompanyCode.Value

        ' IMPLANTATION DE REQUETE

        WString = " SELECT T.CompanyCode,T.Code,T.MinUnit,T.MaxUnit,T.Type,T.Label,"
        ' Ticket columns come from T and link columns from LT. OnePrinting is aliased
        ' LTOnePrinting, the name this select list gives the link's flag.
        WString = WString & "T.InsertDate,T.UpdateDate,T.ProductType_Code,T.CustomerType_Code,T.Unit_Code,"
        WString = WString & "T.ProductType_CompanyCode,T.CustomerType_CompanyCode,T.Unit_CompanyCode,T.SortOrder,"
        WString = WString & "LT.LinkTicketType,LT.OnePrinting as LTOnePrinting,LT.FreeLink,"
        WString = WString & "LT.QuantityDeducted,LT.Quantity, LT.MoreInfoLink "
        WString = WString & " FROM " _
        & "Ticket T,PriceGroupLinkTicket LT "
        ' CompanyCode of the link table is not filtered here. The rows are selected by price group
        ' and main-ticket key only.
        WString = WString & " WHERE LT.PriceGroup_CompanyCode" & PGCompanyCode.VBtoSQLEgal
        WString = WString & " AND LT.PriceGroup_Code" & PGCode.VBtoSQLEgal
        WString = WString & " AND LT.MTicket_CompanyCode" & MATicket.CompanyCode.VBtoSQLEgal
        WString = WString & " AND LT.MTicket_Code" & MATicket.Code.VBtoSQLEgal
        WString = WString & " AND LT.MTicket_MinUnit=" & MATicket.MinUnit
        WString = WString & " AND LT.LTicket_CompanyCode=T.CompanyCode "
        WString = WString & " AND LT.LTicket_Code=T.Code "
        ' The result is sorted by linked ticket code. This fixes the order in which
        ' FindNextLinkTicket returns the rows.
        WString = WString & " AND LT.LTicket_MinUnit=T.MinUnit ORDER BY T.Code"

        ' EXECUTION DE LA REQUETE

        FindOK = GGlobal.MDB.ExecuteQueryWithResult(WString, LinkTicketResult, Cpt)

        ' RESULTAT DE LA REQUETE

        If FindOK Then
            ' With no rows the result is closed at once, and the caller must not call
            ' FindNextLinkTicket.
            If Cpt = 0 Then
                ' PAS D'ENREGISTREMENT
                LinkTicketResult.Close()
                ' When rows exist, the result is left open on purpose. It is closed only by
                ' FindNextLinkTicket on reaching the end, or by another query reusing the field.
                FindOK = False
            Else
                ' LECTURE

                FindOK = InitLinkTicket(PGCompanyCode, PGCode, LTicket, LinkTicketType, OnePrinting, FreeLink, QuantityDeducted, Quantity, MoreInfoLink, SupportUsed)
            End If
        End If

        ' RENVOI DES VARIABLES

        FindFirstLinkTicket = FindOK

    End Function

End Class
