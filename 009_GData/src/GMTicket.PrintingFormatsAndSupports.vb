' Maintains the rows that link a ticket within a price group to printing formats
' (PriceGroupTicketPrintFormat) and to supports (PriceGroupTicketSupport), and loads one
' ParamTicket row. The Copy methods read every link row of a source key and insert it again under
' a target key. The Link methods insert a single row, and the FindLink methods report whether an
' exact link exists. FindPrintingFormat runs a chain of lookups through TicketPrintingFormat, each
' looser than the last, and stops at the first hit. When GCommit is True, a writing method opens
' and ends its own transaction on GGlobal.MDB; otherwise the caller owns it. Failures are reported
' by filling GGlobal.GDI.Error.
Imports GData.GDeclaration

Partial Friend Class GMTicket

    ''' <summary>
    ''' Copies every printing-format link of the ticket described by CopyParamTicket onto the ticket
    ''' described by ParamTicket. The source is matched on price group, ticket code and MinUnit
    ''' only. Each copy gets ParamTicket's CompanyCode and keys, while the format codes and PFType
    ''' come from the source row. It returns True when there are no rows to copy.
    ''' </summary>
    Public Function CopyPrintingFormats(ByVal ParamTicket As GParamTicket, ByVal CopyParamTicket As GParamTicket, ByVal GCommit As Boolean) As Boolean

        Dim Rs As GBasic.GMDBResultSet = Nothing
        Dim I As Short
        Dim ReturnValue As Boolean

        'Initialisation
        ReturnValue = True

        ' With GCommit set, a failed BeginTransaction leaves ReturnValue False, so the select and
        ' the loop are skipped. EndTransaction below is still called, with False.
        If GCommit Then
            ReturnValue = GGlobal.MDB.BeginTransaction()
        End If

        Dim SelectQuery As String

        SelectQuery = " SELECT PrintingFormat_CompanyCode,PrintingFormat_Code,PFType"
        SelectQuery = SelectQuery & " FROM PriceGroupTicketPrintFormat "
        ' VBtoSQLEgal supplies the comparison that follows the column name, so no "=" is written
        ' here. Ticket_MinUnit is numeric and gets an explicit "=".
        SelectQuery = SelectQuery & " WHERE PriceGroup_CompanyCode" & CopyParamTicket.PriceGroup_CompanyCode.VBtoSQLEgal
        SelectQuery = SelectQuery & " AND PriceGroup_Code" & CopyParamTicket.PriceGroup_Code.VBtoSQLEgal
        SelectQuery = SelectQuery & " AND Ticket_CompanyCode" & CopyParamTicket.Ticket_CompanyCode.VBtoSQLEgal
        SelectQuery = SelectQuery & " AND Ticket_Code" & CopyParamTicket.Ticket_Code.VBtoSQLEgal
        SelectQuery = SelectQuery & " AND Ticket_MinUnit=" & CStr(CopyParamTicket.Ticket_MinUnit)

        Dim NbrOfRow As Integer

        ' NbrOfRow receives the row count and bounds the copy loop. A count of zero runs no
        ' iteration.
        If ReturnValue Then ReturnValue = GGlobal.MDB.ExecuteQueryWithResult(SelectQuery, Rs, NbrOfRow)

        If ReturnValue Then
            For I = 0 To NbrOfRow - 1

                Dim InsertQuery As String

                InsertQuery = " INSERT INTO PriceGroupTicketPrintFormat "
                InsertQuery = InsertQuery & "(CompanyCode,PriceGroup_CompanyCode,PriceGroup_Code,Ticket_CompanyCode,"
                InsertQuery = InsertQuery & "Ticket_Code,Ticket_MinUnit,PrintingFormat_CompanyCode,PrintingFormat_Code,PFType)"
                InsertQuery = InsertQuery & " VALUES (" & ParamTicket.CompanyCode.VBtoSQL
                InsertQuery = InsertQuery & "," & ParamTicket.PriceGroup_CompanyCode.VBtoSQL
                InsertQuery = InsertQuery & "," & ParamTicket.PriceGroup_Code.VBtoSQL
                InsertQuery = InsertQuery & "," & ParamTicket.Ticket_CompanyCode.VBtoSQL
                InsertQuery = InsertQuery & "," & ParamTicket.Ticket_Code.VBtoSQL
                InsertQuery = InsertQuery & "," & CStr(ParamTicket.Ticket_MinUnit)
                ' Values read from the result set are trimmed and each single quote is doubled
                ' before the value is wrapped in quotes. For example, O'Neil becomes 'O''Neil',
                ' which keeps the literal intact in the INSERT text.
                InsertQuery = InsertQuery & ",'" & Replace(Trim(Rs.rdoColumns("PrintingFormat_CompanyCode").Value), "'", "''") & "'"
                InsertQuery = InsertQuery & ",'" & Replace(Trim(Rs.rdoColumns("PrintingFormat_Code").Value), "'", "''") & "'"
                ' PFType is numeric, so it is concatenated without quotes.
                InsertQuery = InsertQuery & "," & Rs.rdoColumns("PFType").Value
                InsertQuery = InsertQuery & ")"

                ReturnValue = GGlobal.MDB.ExecuteQuery(InsertQuery)

                ' The cursor moves before the failure check, so a failed insert still advances Rs.
                ' That does not matter, because the loop then exits.
                Rs.MoveNext()

                ' The first failed insert stops the copy. The failure flag then reaches
                ' EndTransaction, together with any rows already inserted in this transaction.
                If Not ReturnValue Then Exit For

            Next I
        End If

        ' The outcome flag is handed to EndTransaction only when this method opened the
        ' transaction. Otherwise the caller decides.
        If GCommit Then
            GGlobal.MDB.EndTransaction(ReturnValue)
        End If

        ' Rs is Nothing when the select never ran, for example after a failed BeginTransaction.
        If Not Rs Is Nothing Then Rs.Close()

        ' Only Class, Method and Info are set here. Any other error details are left as the
        ' failing database call left them.
        If Not ReturnValue Then
            With GGlobal.GDI.Error
                .Class = "GMTicket"
                .Method = "CopyPrintingFormats"
                .Info = ParamTicket.CompanyCode.Value & " " & ParamTicket.Ticket_Code.Value & " " & CStr(ParamTicket.Ticket_MinUnit)
            End With
        End If

        'On retourne le code d'erreur
        CopyPrintingFormats = ReturnValue
    End Function

    ''' <summary>
    ''' Inserts one link between the ticket in ParamTicket and the given printing format for the
    ''' given format type. No check for an existing identical row is made here;
    ''' FindLinkPrintingFormat is the method that tests for one.
    ''' </summary>
    Public Function LinkPrintingFormat(ByVal ParamTicket As GParamTicket, ByVal FormatType As EPFType, ByVal PrintingFormatCompanyCode As GBasic.GBString, ByVal PrintingFormatCode As GBasic.GBString, ByVal GCommit As Boolean) As Boolean

        Dim ReturnValue As Boolean

        'Initialisation
        ReturnValue = True

        Dim InsertQuery As String

        InsertQuery = " INSERT INTO PriceGroupTicketPrintFormat "
        InsertQuery = InsertQuery & "(CompanyCode,PriceGroup_CompanyCode,PriceGroup_Code,Ticket_CompanyCode,Ticket_Code,Ticket_MinUnit,"
        InsertQuery = InsertQuery & "PrintingFormat_CompanyCode,PrintingFormat_Code,PFType) VALUES (" & ParamTicket.CompanyCode.VBtoSQL
        InsertQuery = InsertQuery & "," & ParamTicket.PriceGroup_CompanyCode.VBtoSQL
        InsertQuery = InsertQuery & "," & ParamTicket.PriceGroup_Code.VBtoSQL
        InsertQuery = InsertQuery & "," & ParamTicket.Ticket_CompanyCode.VBtoSQL
        InsertQuery = InsertQuery & "," & ParamTicket.Ticket_Code.VBtoSQL
        InsertQuery = InsertQuery & "," & CStr(ParamTicket.Ticket_MinUnit)
        InsertQuery = InsertQuery & "," & PrintingFormatCompanyCode.VBtoSQL
        InsertQuery = InsertQuery & "," & PrintingFormatCode.VBtoSQL
        ' CStr on an enum value yields its number as text, so PFType is stored as an integer.
        InsertQuery = InsertQuery & "," & CStr(FormatType)
        InsertQuery = InsertQuery & ")"

        ' The query text is built before the transaction opens, so only the INSERT runs inside it.
        ' If BeginTransaction fails, the INSERT is skipped.
        If GCommit Then ReturnValue = GGlobal.MDB.BeginTransaction()
        If ReturnValue Then ReturnValue = GGlobal.MDB.ExecuteQuery(InsertQuery)
        If GCommit Then GGlobal.MDB.EndTransaction(ReturnValue)

        If Not ReturnValue Then
            With GGlobal.GDI.Error
                .Class = "GMTicket"
                .Method = "LinkPrintingFormat"
                ' Str puts a leading space before positive numbers, so the MinUnit in Info is
                ' preceded by two spaces.
                .Info = ParamTicket.CompanyCode.Value & " " & ParamTicket.Ticket_Code.Value & " " & Str(ParamTicket.Ticket_MinUnit) & " " & PrintingFormatCode.Value
            End With
        End If

        'On retourne le code d'erreur
        LinkPrintingFormat = ReturnValue
    End Function

    ''' <summary>
    ''' Finds the printing format for a ticket by trying six lookups in order, each looser than the
    ''' last, and stopping at the first one that returns a row. Only the last attempt decides the
    ''' result when all earlier ones miss. PrinterTypeCode is passed through by reference and is not
    ''' changed by these calls.
    ''' </summary>
    Public Function FindPrintingFormat(ByVal PGCompanyCode As GBasic.GBString, ByVal PGCode As GBasic.GBString, ByVal Ticket As GTicket, ByVal SupportCompanyCode As GBasic.GBString, ByVal SupportCode As GBasic.GBString, ByRef PrinterTypeCode As GDevice.GDeclaration.EPrinterType, ByRef FormatType As EPFType, ByRef PrintingFormat As GPrintingFormat) As Boolean

        'Initialisation
        Dim ReturnValue As Boolean

        ReturnValue = True

        ' Attempt 1 uses the exact support and the caller's printer type. If the caller's
        ' SupportCode already equals the undefined support, the support company filter is dropped
        ' inside TicketPrintingFormat.
        If Not TicketPrintingFormat(PGCompanyCode, PGCode, Ticket, SupportCompanyCode, SupportCode, PrinterTypeCode, FormatType, PrintingFormat) Then
            ' Attempt 2 uses the undefined support code with the same printer type. The support
            ' company may be Nothing here because TicketPrintingFormat skips the company filter
            ' when the code equals UndefinedSupport.
            If Not TicketPrintingFormat(PGCompanyCode, PGCode, Ticket, Nothing, GGlobal.GDI.UndefinedSupport, PrinterTypeCode, FormatType, PrintingFormat) Then
                ' Attempt 3 keeps the exact support but filters on printer type 0 instead of the
                ' caller's type.
                If Not TicketPrintingFormat(PGCompanyCode, PGCode, Ticket, SupportCompanyCode, SupportCode, 0, FormatType, PrintingFormat) Then
                    ' Attempt 4 keeps the exact support, and -1 removes the printer type filter
                    ' altogether.
                    If Not TicketPrintingFormat(PGCompanyCode, PGCode, Ticket, SupportCompanyCode, SupportCode, -1, FormatType, PrintingFormat) Then
                        ' Attempt 5 uses the undefined support code and no printer type filter.
                        If Not TicketPrintingFormat(PGCompanyCode, PGCode, Ticket, Nothing, GGlobal.GDI.UndefinedSupport, -1, FormatType, PrintingFormat) Then
                            ' Attempt 6 passes Nothing as the support code, which removes every
                            ' support filter. Any format linked to the ticket with this PFType
                            ' matches, and its outcome is the method's result.
                            ReturnValue = TicketPrintingFormat(PGCompanyCode, PGCode, Ticket, Nothing, Nothing, -1, FormatType, PrintingFormat)
                        End If
                    End If
                End If
            End If
        End If

        'On retourne le code d'erreur
        FindPrintingFormat = ReturnValue
    End Function

    ''' <summary>
    ''' Reports whether a link row exists for exactly this ticket, format type and printing format.
    ''' It returns True only if the query succeeds and finds at least one row.
    ''' </summary>
    Public Function FindLinkPrintingFormat(ByVal ParamTicket As GParamTicket, ByVal FormatType As EPFType, ByVal PrintingFormatCompanyCode As GBasic.GBString, ByVal PrintingFormatCode As GBasic.GBString) As Boolean

        'Initialisation
        Dim ReturnValue As Boolean
        Dim Rs As GBasic.GMDBResultSet = Nothing
        Dim NbrOfRow As Integer
        Dim SelectQuery As String

        ' Try/Finally has no Catch, so an exception from the query still propagates, but the
        ' result set is closed first.
        Try

            SelectQuery = " SELECT PrintingFormat_Code"
            SelectQuery = SelectQuery & " FROM PriceGroupTicketPrintFormat"
            SelectQuery = SelectQuery & " WHERE PriceGroup_CompanyCode" & ParamTicket.PriceGroup_CompanyCode.VBtoSQLEgal
            SelectQuery = SelectQuery & " AND PriceGroup_Code" & ParamTicket.PriceGroup_Code.VBtoSQLEgal
            SelectQuery = SelectQuery & " AND Ticket_CompanyCode" & ParamTicket.Ticket_CompanyCode.VBtoSQLEgal
            SelectQuery = SelectQuery & " AND Ticket_Code" & ParamTicket.Ticket_Code.VBtoSQLEgal
            SelectQuery = SelectQuery & " AND Ticket_MinUnit=" & CStr(ParamTicket.Ticket_MinUnit)
            SelectQuery = SelectQuery & " AND PFType=" & CStr(FormatType)
            SelectQuery = SelectQuery & " AND PrintingFormat_CompanyCode" & PrintingFormatCompanyCode.VBtoSQLEgal
            SelectQuery = SelectQuery & " AND PrintingFormat_Code" & PrintingFormatCode.VBtoSQLEgal

            ReturnValue = GGlobal.MDB.ExecuteQueryWithResult(SelectQuery, Rs, NbrOfRow)
            ' A query that runs successfully but returns zero rows yields False, the same as a
            ' failed query.
            If ReturnValue Then ReturnValue = ReturnValue And NbrOfRow > 0

            FindLinkPrintingFormat = ReturnValue

        Finally
            If Not Rs Is Nothing Then
                Rs.Close()
            End If
        End Try

    End Function

    ''' <summary>
    ''' Runs one lookup for FindPrintingFormat. It joins PrintingFormat to the ticket's link rows on
    ''' company and code, filters by price group, ticket, MinUnit and PFType, and adds optional
    ''' printer type and support filters. It fills PrintingFormat from the result when at least one
    ''' row matches.
    ''' </summary>
    Private Function TicketPrintingFormat(ByVal PGCompanyCode As GBasic.GBString, ByVal PGCode As GBasic.GBString, ByVal Ticket As GTicket, ByVal SupportCompanyCode As GBasic.GBString, ByVal SupportCode As GBasic.GBString, ByRef PrinterTypeCode As GDevice.GDeclaration.EPrinterType, ByRef FormatType As EPFType, ByRef PrintingFormat As GPrintingFormat) As Boolean

        'Initialisation
        Dim ReturnValue As Boolean
        Dim Rs As GBasic.GMDBResultSet = Nothing
        Dim NbrOfRow As Integer

        'Recherche d'un formulaire associé
        Dim SelectQuery As String

        SelectQuery = "SELECT P.* FROM PrintingFormat P,PriceGroupTicketPrintFormat T"
        SelectQuery = SelectQuery & " WHERE T.PriceGroup_CompanyCode" & PGCompanyCode.VBtoSQLEgal
        SelectQuery = SelectQuery & " AND T.PriceGroup_Code" & PGCode.VBtoSQLEgal
        SelectQuery = SelectQuery & " AND T.Ticket_CompanyCode" & Ticket.CompanyCode.VBtoSQLEgal
        SelectQuery = SelectQuery & " AND T.Ticket_Code" & Ticket.Code.VBtoSQLEgal
        SelectQuery = SelectQuery & " AND T.Ticket_MinUnit=" & CStr(Ticket.MinUnit)
        SelectQuery = SelectQuery & " AND T.PrintingFormat_CompanyCode=P.CompanyCode "
        SelectQuery = SelectQuery & " AND T.PrintingFormat_Code=P.Code "
        SelectQuery = SelectQuery & " AND T.PFType=" & CStr(FormatType)
        ' -1 means no printer type filter. Any other value, including 0, adds one.
        If PrinterTypeCode <> -1 Then
            'we use the same form for A4 and other printer.
            If PrinterTypeCode = GDevice.GDeclaration.EPrinterType.A4 Or PrinterTypeCode = GDevice.GDeclaration.EPrinterType.Other Then
                ' A4 and Other share forms: asking for either accepts formats stored with either
                ' printer type. For example, a request for Other also matches a format stored as
                ' A4.
                SelectQuery = SelectQuery & " AND (P.PrinterType_Code=" & CStr(GDevice.GDeclaration.EPrinterType.A4) & " OR P.PrinterType_Code=" & CStr(GDevice.GDeclaration.EPrinterType.Other) & ")"
            Else
                ' Every other printer type must match exactly.
                SelectQuery = SelectQuery & " AND P.PrinterType_Code=" & CStr(PrinterTypeCode)
            End If
        End If
        ' A Nothing SupportCode skips both support conditions. This is how the last fallback of
        ' FindPrintingFormat matches any support.
        If Not SupportCode Is Nothing Then
            ' Values are compared rather than references. The company condition is added only for
            ' a real support, so the undefined support matches on its code alone and
            ' SupportCompanyCode is not read.
            If SupportCode.Value <> GGlobal.GDI.UndefinedSupport.Value Then SelectQuery = SelectQuery & " AND P.Support_CompanyCode" & SupportCompanyCode.VBtoSQLEgal
            SelectQuery = SelectQuery & " AND P.Support_Code" & SupportCode.VBtoSQLEgal
        End If
        ' The ordering decides which matching format comes first in the result set handed to
        ' InitPrintingFormat: lowest PrinterType_Code, then lowest Support_Code.
        SelectQuery = SelectQuery & " ORDER BY PrinterType_Code, Support_Code"

        ReturnValue = GGlobal.MDB.ExecuteQueryWithResult(SelectQuery, Rs, NbrOfRow)
        ' A successful query with zero rows counts as a miss, so FindPrintingFormat moves on to
        ' its next attempt.
        ReturnValue = ReturnValue And NbrOfRow > 0

        If ReturnValue Then
            GMPrinting.InitPrintingFormat(Rs, PrintingFormat)
        Else
            ' Each miss initialises the shared error object, tagged with the public method name
            ' FindPrintingFormat and the requested printer type. Within one FindPrintingFormat
            ' call, misses before the final attempt also pass through here.
            GGlobal.GDI.Error.Init(GGlobal.MMessage, 5, 5, GBasic.GDeclaration.EErrorLevel.ELError, "GMTicket", "FindPrintingFormat", Ticket.CompanyCode.Value & " " & Ticket.Code.Value & " " & CStr(PrinterTypeCode), "", 0, "")
        End If

        If Not Rs Is Nothing Then Rs.Close()

        'On retourne le code d'erreur
        TicketPrintingFormat = ReturnValue
    End Function

    ''' <summary>
    ''' Removes every support link of the ticket, whatever its company, price group or support type.
    ''' The filter uses only the ticket's company, code and MinUnit.
    ''' </summary>
    Friend Function DeleteAllMediaForTicket(ByVal Ticket As GTicket, ByVal GCommit As Boolean) As Boolean

        Dim ReturnValue As Boolean

        'Initialisation
        ReturnValue = True

        If GCommit Then ReturnValue = GGlobal.MDB.BeginTransaction()

        If ReturnValue Then

            Dim DeleteQuery As String

            ' Deleting zero rows is not treated as a failure here. ReturnValue is simply what
            ' ExecuteQuery returns.
            DeleteQuery = " DELETE FROM PriceGroupTicketSupport "
            DeleteQuery = DeleteQuery & " WHERE Ticket_CompanyCode" & Ticket.CompanyCode.VBtoSQLEgal
            DeleteQuery = DeleteQuery & " AND Ticket_Code" & Ticket.Code.VBtoSQLEgal
            DeleteQuery = DeleteQuery & " AND Ticket_MinUnit=" & CStr(Ticket.MinUnit)

            ReturnValue = GGlobal.MDB.ExecuteQuery(DeleteQuery)
        End If

        If GCommit Then GGlobal.MDB.EndTransaction(ReturnValue)

        If Not ReturnValue Then
            With GGlobal.GDI.Error
                .Class = "GMTicket"
                .Method = "DeleteAllMediaForTicket"
                .Info = Ticket.CompanyCode.Value & " " & Ticket.Code.Value & " " & Str(Ticket.MinUnit)
            End With
        End If

        DeleteAllMediaForTicket = ReturnValue
    End Function

    ''' <summary>
    ''' Removes this ticket's support links of one support type within one company and price group,
    ''' leaving links of other types untouched.
    ''' </summary>
    Public Function DeleteAllSupports(ByVal ParamTicket As GParamTicket, ByVal SupportType As ETicketSupportType, ByVal GCommit As Boolean) As Boolean

        Dim ReturnValue As Boolean

        'Initialisation
        ReturnValue = True

        If GCommit Then ReturnValue = GGlobal.MDB.BeginTransaction()

        If ReturnValue Then

            Dim DeleteQuery As String

            DeleteQuery = " DELETE FROM PriceGroupTicketSupport "
            ' Unlike DeleteAllMediaForTicket, the filter also includes CompanyCode and the price
            ' group, so other price groups keep their links.
            DeleteQuery = DeleteQuery & " WHERE CompanyCode" & ParamTicket.CompanyCode.VBtoSQLEgal
            DeleteQuery = DeleteQuery & " AND PriceGroup_CompanyCode" & ParamTicket.PriceGroup_CompanyCode.VBtoSQLEgal
            DeleteQuery = DeleteQuery & " AND PriceGroup_Code" & ParamTicket.PriceGroup_Code.VBtoSQLEgal
            DeleteQuery = DeleteQuery & " AND Ticket_CompanyCode" & ParamTicket.Ticket_CompanyCode.VBtoSQLEgal
            DeleteQuery = DeleteQuery & " AND Ticket_Code" & ParamTicket.Ticket_Code.VBtoSQLEgal
            DeleteQuery = DeleteQuery & " AND Ticket_MinUnit=" & CStr(ParamTicket.Ticket_MinUnit)
            DeleteQuery = DeleteQuery & " AND TicketSupportType=" & CStr(SupportType)

            ReturnValue = GGlobal.MDB.ExecuteQuery(DeleteQuery)
        End If

        If GCommit Then GGlobal.MDB.EndTransaction(ReturnValue)

        If Not ReturnValue Then
            With GGlobal.GDI.Error
                .Class = "GMTicket"
                .Method = "DeleteAllSupports"
                .Info = ParamTicket.CompanyCode.Value & " " & ParamTicket.Ticket_Code.Value & " " & Str(ParamTicket.Ticket_MinUnit)
            End With
        End If

        'On retourne le code d'erreur
        DeleteAllSupports = ReturnValue

    End Function

    ''' <summary>
    ''' Copies every support link, of every TicketSupportType, from the ticket in CopyParamTicket to
    ''' the ticket in ParamTicket. It follows the same select, loop and insert pattern as
    ''' CopyPrintingFormats, with the same transaction and error handling.
    ''' </summary>
    Public Function CopySupports(ByVal ParamTicket As GParamTicket, ByVal CopyParamTicket As GParamTicket, ByVal GCommit As Boolean) As Boolean

        Dim Rs As GBasic.GMDBResultSet = Nothing
        Dim I As Short
        Dim ReturnValue As Boolean

        'Initialisation
        ReturnValue = True

        If GCommit Then
            ReturnValue = GGlobal.MDB.BeginTransaction()
        End If

        'Copie du support de base de l'article
        Dim SelectQuery As String

        ' The source is matched without its CompanyCode, and TicketSupportType is carried over
        ' unchanged.
        SelectQuery = " SELECT Support_CompanyCode,Support_Code,TicketSupportType"
        SelectQuery = SelectQuery & " FROM PriceGroupTicketSupport "
        SelectQuery = SelectQuery & " WHERE PriceGroup_CompanyCode" & CopyParamTicket.PriceGroup_CompanyCode.VBtoSQLEgal
        SelectQuery = SelectQuery & " AND PriceGroup_Code" & CopyParamTicket.PriceGroup_Code.VBtoSQLEgal
        SelectQuery = SelectQuery & " AND Ticket_CompanyCode" & CopyParamTicket.Ticket_CompanyCode.VBtoSQLEgal
        SelectQuery = SelectQuery & " AND Ticket_Code" & CopyParamTicket.Ticket_Code.VBtoSQLEgal
        SelectQuery = SelectQuery & " AND Ticket_MinUnit=" & CStr(CopyParamTicket.Ticket_MinUnit)

        Dim NbrOfRow As Integer

        ' Skipped when BeginTransaction failed. Rs then stays Nothing and the loop does not run.
        If ReturnValue Then ReturnValue = GGlobal.MDB.ExecuteQueryWithResult(SelectQuery, Rs, NbrOfRow)

        If ReturnValue Then
            For I = 0 To NbrOfRow - 1

                Dim InsertQuery As String

                InsertQuery = " INSERT INTO PriceGroupTicketSupport "
                InsertQuery = InsertQuery & "(CompanyCode,PriceGroup_CompanyCode,PriceGroup_Code,Ticket_CompanyCode,"
                InsertQuery = InsertQuery & "Ticket_Code,Ticket_MinUnit,Support_CompanyCode,Support_Code,TicketSupportType)"
                InsertQuery = InsertQuery & " VALUES (" & ParamTicket.CompanyCode.VBtoSQL
                InsertQuery = InsertQuery & "," & ParamTicket.PriceGroup_CompanyCode.VBtoSQL
                InsertQuery = InsertQuery & "," & ParamTicket.PriceGroup_Code.VBtoSQL
                InsertQuery = InsertQuery & "," & ParamTicket.Ticket_CompanyCode.VBtoSQL
                InsertQuery = InsertQuery & "," & ParamTicket.Ticket_Code.VBtoSQL
                InsertQuery = InsertQuery & "," & CStr(ParamTicket.Ticket_MinUnit)
                ' Text values are trimmed and have single quotes doubled before being quoted, the
                ' same way as in CopyPrintingFormats.
                InsertQuery = InsertQuery & ",'" & Replace(Trim(Rs.rdoColumns("Support_CompanyCode").Value), "'", "''") & "'"
                InsertQuery = InsertQuery & ",'" & Replace(Trim(Rs.rdoColumns("Support_Code").Value), "'", "''") & "'"
                InsertQuery = InsertQuery & "," & Rs.rdoColumns("TicketSupportType").Value
                InsertQuery = InsertQuery & ")"

                ReturnValue = GGlobal.MDB.ExecuteQuery(InsertQuery)

                ' The cursor advances before the failure check, and the first failed insert ends
                ' the loop.
                Rs.MoveNext()

                If Not ReturnValue Then Exit For

            Next I
        End If

        If GCommit Then
            GGlobal.MDB.EndTransaction(ReturnValue)
        End If

        If Not Rs Is Nothing Then Rs.Close()

        If Not ReturnValue Then
            With GGlobal.GDI.Error
                .Class = "GMTicket"
                .Method = "CopySupports"
                .Info = ParamTicket.CompanyCode.Value & " " & ParamTicket.Ticket_Code.Value & " " & CStr(ParamTicket.Ticket_MinUnit)
            End With
        End If

        'On retourne le code d'erreur
        CopySupports = ReturnValue
    End Function

    ''' <summary>
    ''' Inserts one support link of the given type for the ticket in ParamTicket. The query is built
    ''' first, and only the INSERT runs inside the optional transaction.
    ''' </summary>
    Public Function LinkSupport(ByVal ParamTicket As GParamTicket, ByVal SupportType As ETicketSupportType, ByVal SupportCompanyCode As GBasic.GBString, ByVal SupportCode As GBasic.GBString, ByVal GCommit As Boolean) As Boolean

        Dim ReturnValue As Boolean

        'Initialisation
        ReturnValue = True

        Dim InsertQuery As String

        InsertQuery = " INSERT INTO PriceGroupTicketSupport "
        InsertQuery = InsertQuery & "(CompanyCode,PriceGroup_CompanyCode,PriceGroup_Code,Ticket_CompanyCode,Ticket_Code,Ticket_MinUnit,Support_CompanyCode,"
        InsertQuery = InsertQuery & "Support_Code,TicketSupportType) VALUES (" & ParamTicket.CompanyCode.VBtoSQL
        InsertQuery = InsertQuery & "," & ParamTicket.PriceGroup_CompanyCode.VBtoSQL
        InsertQuery = InsertQuery & "," & ParamTicket.PriceGroup_Code.VBtoSQL
        InsertQuery = InsertQuery & "," & ParamTicket.Ticket_CompanyCode.VBtoSQL
        InsertQuery = InsertQuery & "," & ParamTicket.Ticket_Code.VBtoSQL
        InsertQuery = InsertQuery & "," & CStr(ParamTicket.Ticket_MinUnit)
        InsertQuery = InsertQuery & "," & SupportCompanyCode.VBtoSQL
        InsertQuery = InsertQuery & "," & SupportCode.VBtoSQL
        InsertQuery = InsertQuery & "," & CStr(SupportType)
        InsertQuery = InsertQuery & ")"

        ' With GCommit set, a failed BeginTransaction skips the INSERT and is passed on as False
        ' to EndTransaction.
        If GCommit Then ReturnValue = GGlobal.MDB.BeginTransaction()
        If ReturnValue Then ReturnValue = GGlobal.MDB.ExecuteQuery(InsertQuery)
        If GCommit Then GGlobal.MDB.EndTransaction(ReturnValue)

        If Not ReturnValue Then
            With GGlobal.GDI.Error
                .Class = "GMTicket"
                .Method = "LinkSupport"
                .Info = ParamTicket.CompanyCode.Value & " " & ParamTicket.Ticket_Code.Value & " " & Str(ParamTicket.Ticket_MinUnit) & " " & SupportCode.Value
            End With
        End If

        'On retourne le code d'erreur
        LinkSupport = ReturnValue
    End Function

    ''' <summary>
    ''' Appends to Supports the Support rows linked to the ticket for one support type, sorted by
    ''' support code then company. Supports must already be a list; entries it already holds are
    ''' kept. An empty match still returns True with nothing added.
    ''' </summary>
    Public Function FindAllSupports(ByVal ParamTicket As GParamTicket, ByVal SupportType As ETicketSupportType, ByRef Supports As List(Of GSupport)) As Boolean

        'Initialisation
        Dim ReturnValue As Boolean
        Dim Rs As GBasic.GMDBResultSet = Nothing
        ' A fresh GSupport is created for every row because the list stores references. Filling
        ' the same instance again would make every entry the same object.
        Dim Support As New GSupport

        Try
            Dim SelectQuery As String

            ' The ticket filter here does not include ParamTicket.CompanyCode, so links stored
            ' under any CompanyCode for this price group and ticket are returned.
            SelectQuery = "SELECT S.*"
            SelectQuery = SelectQuery & " FROM PriceGroupTicketSupport AS TS, Support AS S"
            SelectQuery = SelectQuery & " WHERE TS.Ticket_CompanyCode " & ParamTicket.Ticket_CompanyCode.VBtoSQLEgal
            SelectQuery = SelectQuery & " AND TS.PriceGroup_CompanyCode " & ParamTicket.PriceGroup_CompanyCode.VBtoSQLEgal
            SelectQuery = SelectQuery & " AND TS.PriceGroup_Code " & ParamTicket.PriceGroup_Code.VBtoSQLEgal
            SelectQuery = SelectQuery & " AND TS.Ticket_Code " & ParamTicket.Ticket_Code.VBtoSQLEgal
            SelectQuery = SelectQuery & " AND TS.Ticket_MinUnit=" & CStr(ParamTicket.Ticket_MinUnit)
            SelectQuery = SelectQuery & " AND TS.TicketSupportType=" & CStr(SupportType)
            SelectQuery = SelectQuery & " AND S.CompanyCode = TS.Support_CompanyCode AND S.Code = TS.Support_Code"
            SelectQuery = SelectQuery & " ORDER BY S.Code, S.CompanyCode"

            ReturnValue = GGlobal.MDB.ExecuteQueryWithResultNoNbr(SelectQuery, Rs)

            If ReturnValue Then
                ' This query variant returns no row count, so the loop runs until EOF instead of
                ' counting rows.
                While Not Rs.EOF
                    GMPrinting.InitSupport(Rs, Support)

                    Supports.Add(Support)
                    ' The instance just added now belongs to the list, so the loop moves on to a
                    ' new object before reading the next row.
                    Support = Nothing
                    Support = New GSupport

                    Rs.MoveNext()
                End While
            End If

            'On retourne le code d'erreur
            FindAllSupports = ReturnValue
        Finally
            If Not Rs Is Nothing Then
                Rs.Close()
            End If
        End Try
    End Function

    ''' <summary>
    ''' Reports whether this exact support is linked to the ticket for the given support type. The
    ''' join to Support means a link whose support row is absent from Support is not found.
    ''' </summary>
    Public Function FindLinkSupport(ByVal ParamTicket As GParamTicket, ByVal SupportType As ETicketSupportType, ByVal SupportCompanyCode As GBasic.GBString, ByVal SupportCode As GBasic.GBString) As Boolean

        'Initialisation
        Dim ReturnValue As Boolean
        Dim Rs As GBasic.GMDBResultSet = Nothing
        Dim NbrOfRow As Integer

        Try
            Dim SelectQuery As String

            ' Only existence matters, so a single column is selected and the rows are never read.
            SelectQuery = "SELECT S.Code"
            SelectQuery = SelectQuery & " FROM PriceGroupTicketSupport AS TS, Support AS S"
            SelectQuery = SelectQuery & " WHERE TS.Ticket_CompanyCode " & ParamTicket.Ticket_CompanyCode.VBtoSQLEgal
            SelectQuery = SelectQuery & " AND TS.PriceGroup_CompanyCode " & ParamTicket.PriceGroup_CompanyCode.VBtoSQLEgal
            SelectQuery = SelectQuery & " AND TS.PriceGroup_Code " & ParamTicket.PriceGroup_Code.VBtoSQLEgal
            SelectQuery = SelectQuery & " AND TS.Ticket_Code " & ParamTicket.Ticket_Code.VBtoSQLEgal
            SelectQuery = SelectQuery & " AND TS.Ticket_MinUnit=" & CStr(ParamTicket.Ticket_MinUnit)
            SelectQuery = SelectQuery & " AND TS.TicketSupportType=" & CStr(SupportType)
            SelectQuery = SelectQuery & " AND TS.Support_CompanyCode" & SupportCompanyCode.VBtoSQLEgal
            SelectQuery = SelectQuery & " AND TS.Support_Code" & SupportCode.VBtoSQLEgal
            SelectQuery = SelectQuery & " AND S.CompanyCode = TS.Support_CompanyCode"
            SelectQuery = SelectQuery & " AND S.Code = TS.Support_Code"
            SelectQuery = SelectQuery & " ORDER BY S.Code, S.CompanyCode"

            ReturnValue = GGlobal.MDB.ExecuteQueryWithResult(SelectQuery, Rs, NbrOfRow)
            ' True requires both a successful query and at least one matching row.
            If ReturnValue Then ReturnValue = ReturnValue And NbrOfRow > 0

            'On retourne le code d'erreur
            FindLinkSupport = ReturnValue
        Finally
            If Not Rs Is Nothing Then
                Rs.Close()
            End If
        End Try
    End Function

    ''' <summary>
    ''' Loads the ParamTicket row for one price group, ticket and MinUnit into ParamTicket. It
    ''' succeeds only when exactly one row matches.
    ''' </summary>
    Public Function FindParamTicket(ByVal PGCompanyCode As GBasic.GBString, ByVal PriceGroupCode As GBasic.GBString, ByVal Ticket_CompanyCode As GBasic.GBString, ByVal TicketCode As GBasic.GBString, ByVal MinUnit As Short, ByRef ParamTicket As GParamTicket) As Boolean

        'Initialisation
        Dim ReturnValue As Boolean
        Dim Rs As GBasic.GMDBResultSet = Nothing
        Dim NbrOfRow As Integer

        'Go
        ReturnValue = True


        Dim SelectQuery As String
        ' Every column listed must be one that InitParamTicket reads from the result set, so
        ' adding a field there means adding it here too.
        SelectQuery = " SELECT CompanyCode,PriceGroup_CompanyCode,PriceGroup_Code,Ticket_CompanyCode,Ticket_Code,Ticket_MinUnit,ValidityDateType,Duration,"
        SelectQuery = SelectQuery & "DurationUnit,WithoutUsage,ValidityDate,EndSeason,Printable,OnePrinting,Duplicate,PriceMode,"
        SelectQuery = SelectQuery & "Tax_CompanyCode,TaxCode,DefaultPrice,ProrataPrice,Discount,Valid,VariableSupport,"
        SelectQuery = SelectQuery & "Calendar_CompanyCode,Calendar_Code,Calendar_Type,SaleValidityRule,"

        SelectQuery = SelectQuery & "Support_CompanyCode,Support_Code,CRetraining,CRetrainingType,CDuplicate,"
        SelectQuery = SelectQuery & "CSupport_CompanyCode,CSupport_Code,CVariableSupport,"

        SelectQuery = SelectQuery & "RefundTicket_CompanyCode,RefundTicket_Code,RefundTicket_MinUnit,"
        SelectQuery = SelectQuery & "ReloadGroupTicket_CompanyCode,ReloadGroupTicket_Code, PermissionType, PermissionNumberOfUnits,"
        SelectQuery = SelectQuery & "DuplicatePrintingFormat_Code,DuplicatePrintingFormat_CompanyCode,ExternalRef,DepositAllowed,B2CRequired,"
        SelectQuery = SelectQuery & "PaylaterContractOver_CompanyCode,PaylaterContractOver_Code,PaylaterContractOver_Type,PaylaterContractRefund_CompanyCode,"
        SelectQuery = SelectQuery & "PaylaterContractRefund_Code,PaylaterContractRefund_Type,LinkedCancelable,TomorrowSaleAllowed,DepositRequired"

        SelectQuery = SelectQuery & " FROM ParamTicket"
        SelectQuery = SelectQuery & " WHERE PriceGroup_CompanyCode" & PGCompanyCode.VBtoSQLEgal
        SelectQuery = SelectQuery & " AND PriceGroup_Code" & PriceGroupCode.VBtoSQLEgal
        SelectQuery = SelectQuery & " AND Ticket_CompanyCode" & Ticket_CompanyCode.VBtoSQLEgal
        SelectQuery = SelectQuery & " AND Ticket_Code" & TicketCode.VBtoSQLEgal
        SelectQuery = SelectQuery & " AND Ticket_MinUnit=" & CStr(MinUnit)

        ReturnValue = GGlobal.MDB.ExecuteQueryWithResult(SelectQuery, Rs, NbrOfRow)

        If ReturnValue Then
            ' Both zero rows and duplicates are errors. The error is tagged with class
            ' "GMParamTicket", and its Info joins the keys without separators except the space Str
            ' puts before MinUnit.
            If NbrOfRow <> 1 Then
                GGlobal.GDI.Error.Init(GGlobal.MMessage, 5, 7, GBasic.GDeclaration.EErrorLevel.ELError, "GMParamTicket", "FindParamTicket", PGCompanyCode.Value & PriceGroupCode.Value & TicketCode.Value & Str(MinUnit), "", 0, "")
                ReturnValue = False
            Else
                InitParamTicket(Rs, ParamTicket)
            End If
        End If

        If Not Rs Is Nothing Then Rs.Close()

        FindParamTicket = ReturnValue
    End Function

End Class
