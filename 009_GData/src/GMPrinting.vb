Option Strict Off
Option Explicit On

Friend Class GMPrinting

    ''' <summary>
    ''' Several methods below declare a local variable also named MyResult, and inside those methods
    ''' the local hides this public field.
    ''' </summary>
    Public MyResult As GBasic.GMDBResultSet

    Private Advert_Result As GBasic.GMDBResultSet
    Private Background_Result As GBasic.GMDBResultSet ' Result Gbasic : pour avoir les backgrounds liées à un formattickets
    ''' <summary>
    ''' Each of these cursor fields belongs to one FindFirst/FindNext pair. FindFirst closes any
    ''' cursor still open for that entity and opens a new one positioned on the first row, FindNext
    ''' advances it, and either of them closes it and sets it to Nothing when the rows run out.
    ''' There is one field per entity, so an instance can walk only one list of each kind at a time,
    ''' and a new FindFirst call silently restarts the walk.
    ''' </summary>
    Private BarCodeField_Result As GBasic.GMDBResultSet
    Private PictureField_Result As GBasic.GMDBResultSet
    Private Support_Result As GBasic.GMDBResultSet
    Private TextField_Result As GBasic.GMDBResultSet
    Private PictureLoaded_Result As GBasic.GMDBResultSet
    Private Paper_Result As GBasic.GMDBResultSet

    ''' <summary>
    ''' The members carry no explicit values, so they are numbered from 0 in declaration order and
    ''' those numbers are what Error.Init receives as the error code. A member inserted in the
    ''' middle shifts the code of every member after it, so new entries belong at the end.
    ''' </summary>
    Private Enum Error_Renamed
        EFindFirstTextField
        EFindAdvert
        EFindPrintingFormat
        EFindSupport
        EFindBackground
        EFindPrinterType
        EfindAdvertMessage
        EFindPaper
        EFindPictureLoaded
        EFindFirstPaper

        ' des prochaines entités
    End Enum
    Private Const MyDomain As EGDDomain = EGDDomain.EGDDGMPrinting
    ' --------------------------------------------------------------------------------
    ' procedure FindBackground
    '
    ' Description : recherche facile avec une clé primaire
    '
    ' --------------------------------------------------------------------------------
    Public Function FindBackground(ByVal CompanyCode As GBasic.GBString, ByVal PrinterType_Code As Byte, ByVal Code As GBasic.GBString, ByRef Background As GBackground) As Boolean
        ' Looks up one background by its three-part key (company, printer type, code). The result
        ' is True only if the query runs and returns exactly one row. Zero rows or more than one
        ' row both raise EFindBackground through Error.Init and return False, and in that case
        ' Background is not written. If the query itself fails, False is returned without that
        ' error call.
        Dim MyFindBackground As Boolean ' valeur de retour de la fonction
        Dim result As GBasic.GMDBResultSet = Nothing
        Dim SQLQuery As String
        Dim NbrOfRows As Integer ' retourne le nombre d'enregistrements trouvés

        MyFindBackground = True

        SQLQuery = "SELECT CompanyCode, PrinterType_Code, Code, Label, InsertDate, UpdateDate "
        SQLQuery = SQLQuery & " FROM Background "
        ' VBtoSQLEgal is appended straight after the column name with no '=' before it, so it must
        ' supply the comparison as well as the quoted value. The numeric PrinterType_Code on the
        ' next line gets an explicit '=' instead. The same pattern is used throughout this class.
        SQLQuery = SQLQuery & " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal
        SQLQuery = SQLQuery & " AND PrinterType_Code=" & PrinterType_Code
        SQLQuery = SQLQuery & " AND Code" & Code.VBtoSQLEgal
        MyFindBackground = GGlobal.MDB.ExecuteQueryWithResult(SQLQuery, result, NbrOfRows)

        If MyFindBackground = True Then
            If NbrOfRows <> 1 Then
                GGlobal.GDI.Error.Init(GGlobal.MMessage, GMessageClassCode.EMCGData, Error_Renamed.EFindBackground, GBasic.GDeclaration.EErrorLevel.ELError, "GMPrinting", "FindBackground", CompanyCode.Value & " " & PrinterType_Code & " " & Code.Value)
                MyFindBackground = False
            Else

                ' InitBackground reads the current row, which is the only row because the count
                ' was checked to be exactly 1.
                InitBackground(result, Background)
            End If
        End If

        ' The result set is closed on every path, including the error path, because a key lookup
        ' copies what it needs into the caller's object and keeps nothing open, unlike the
        ' FindFirst/FindNext cursors.
        If result IsNot Nothing Then result.Close()

        FindBackground = MyFindBackground

    End Function


    ''' <summary>
    ''' Looks up one loaded picture by the same three-part key as a background (company, printer
    ''' type, code), but in the PictureLoaded table. It follows the exactly-one-row rule and reports
    ''' a miss with EFindPictureLoaded.
    ''' </summary>
    Public Function FindPictureLoaded(ByVal CompanyCode As GBasic.GBString, ByVal PrinterType_Code As Byte, ByVal Code As GBasic.GBString, ByRef PictureLoaded As GPictureLoaded) As Boolean
        Dim MyFindPictureLoaded As Boolean ' valeur de retour de la fonction
        Dim result As GBasic.GMDBResultSet = Nothing
        Dim SQLQuery As String
        Dim NbrOfRows As Integer ' retourne le nombre d'enregistrements trouvés

        MyFindPictureLoaded = True

        SQLQuery = "SELECT CompanyCode, PrinterType_Code, Code, Label, InsertDate, UpdateDate "
        SQLQuery = SQLQuery & " FROM PictureLoaded "
        SQLQuery = SQLQuery & " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal
        SQLQuery = SQLQuery & " AND PrinterType_Code=" & PrinterType_Code
        SQLQuery = SQLQuery & " AND Code" & Code.VBtoSQLEgal
        MyFindPictureLoaded = GGlobal.MDB.ExecuteQueryWithResult(SQLQuery, result, NbrOfRows)

        If MyFindPictureLoaded = True Then
            If NbrOfRows <> 1 Then
                GGlobal.GDI.Error.Init(GGlobal.MMessage, GMessageClassCode.EMCGData, Error_Renamed.EFindPictureLoaded, GBasic.GDeclaration.EErrorLevel.ELError, "GMPrinting", "FindBackground", CompanyCode.Value & " " & PrinterType_Code & " " & Code.Value)
                MyFindPictureLoaded = False
            Else
                ' InitPictureLoaded copies the six selected columns. The SELECT list above must
                ' keep every column that routine reads by name.
                InitPictureLoaded(result, PictureLoaded)
            End If
        End If

        If result IsNot Nothing Then result.Close()

        FindPictureLoaded = MyFindPictureLoaded

    End Function


    ' --------------------------------------------------------------------------------
    ' procedure FindPrinterType
    ' paramètre:  PrinterType        1 canal ouvert et positionné
    '             Code               Id de la clé primaire à trouver
    '
    ' Description : recherche facile avec une clé primaire
    '
    ' --------------------------------------------------------------------------------
    Public Function FindPrinterType(ByVal Code As Byte, ByRef PrinterType As GPrinterType) As Boolean
        ' Looks up a printer type by its single Byte code; for example, Code 3 gives "WHERE
        ' Code=3". The query has no company filter, so a printer type code identifies one row
        ' across all companies. Zero or several rows raise EFindPrinterType and return False.
        Dim MyFindPrinterType As Boolean ' valeur de retour de la fonction
        Dim result As GBasic.GMDBResultSet = Nothing
        Dim SQLQuery As String
        Dim NbrOfRows As Integer ' retourne le nombre d'enregistrements trouvés

        MyFindPrinterType = True

        ' InitPrinterType reads each of these eight columns by name, so this list and that routine
        ' must change together.
        SQLQuery = " SELECT Code, Label, PaperSource,speed,LongWord,Parity,StopBit,ConnectType "
        SQLQuery = SQLQuery & " FROM Printertype "
        SQLQuery = SQLQuery & " WHERE Code=" & Code
        MyFindPrinterType = GGlobal.MDB.ExecuteQueryWithResult(SQLQuery, result, NbrOfRows)

        If MyFindPrinterType = True Then
            If NbrOfRows <> 1 Then
                GGlobal.GDI.Error.Init(GGlobal.MMessage, GMessageClassCode.EMCGData, Error_Renamed.EFindPrinterType, GBasic.GDeclaration.EErrorLevel.ELError, "GMPrinting", "FindPrinterType", Code)
                MyFindPrinterType = False
            Else
                InitPrinterType(result, PrinterType)
            End If
        End If

        If result IsNot Nothing Then result.Close()

        FindPrinterType = MyFindPrinterType

    End Function
    ' --------------------------------------------------------------------------------
    ' procedure FindPrintingFormat
    ' paramètre:  PrintingFormat     1 canal ouvert et positionné
    '             Code               Id de la clé primaire à trouver
    '
    ' Description : recherche facile avec une clé primaire
    '
    ' --------------------------------------------------------------------------------
    Public Function FindPrintingFormat(ByVal CompanyCode As GBasic.GBString, ByVal Code As GBasic.GBString, ByRef PrintingFormat As GPrintingFormat) As Boolean
        ' Key lookup of a printing format by company and code, with the exactly-one-row rule. A
        ' miss raises EFindPrintingFormat and logs both codes.
        Dim MyFindPrintingFormat As Boolean ' valeur de retour de la fonction
        Dim result As GBasic.GMDBResultSet = Nothing
        Dim SQLQuery As String
        Dim NbrOfRows As Integer ' retourne le nombre d'enregistrements trouvés

        MyFindPrintingFormat = True

        ' The same twelve columns are selected by FindPrintingFormatByExternalRef and, with the P.
        ' prefix, by GetAllPrintingFormatForOpos, because all three feed InitPrintingFormat. A
        ' column added to that routine must be added to all three queries.
        SQLQuery = " SELECT CompanyCode,Code,Label,XDim,YDim,InsertDate,UpdateDate,PrinterType_Code,"
        SQLQuery = SQLQuery & "Support_CompanyCode,Support_Code,OPOSUsage,ExternalRef"
        SQLQuery = SQLQuery & " FROM PrintingFormat "
        SQLQuery = SQLQuery & " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal
        SQLQuery = SQLQuery & " AND Code" & Code.VBtoSQLEgal
        MyFindPrintingFormat = GGlobal.MDB.ExecuteQueryWithResult(SQLQuery, result, NbrOfRows)

        If MyFindPrintingFormat = True Then
            If NbrOfRows <> 1 Then
                GGlobal.GDI.Error.Init(GGlobal.MMessage, GMessageClassCode.EMCGData, Error_Renamed.EFindPrintingFormat, GBasic.GDeclaration.EErrorLevel.ELError, "GMPrinting", "FindPrintingFormat", CompanyCode.Value & " " & Code.Value)
                MyFindPrintingFormat = False
            Else
                InitPrintingFormat(result, PrintingFormat)
            End If
        End If

        If result IsNot Nothing Then result.Close()

        FindPrintingFormat = MyFindPrintingFormat

    End Function

    ' --------------------------------------------------------------------------------
    ' procedure FindPrintingFormatByExternalRef
    ' paramètre:  ExternalRef        Id de la clé secondaire à trouver
    '
    ' Description : recherche facile avec une clé secondaire
    '
    ' --------------------------------------------------------------------------------
    Public Function FindPrintingFormatByExternalRef(ByVal ExternalRef As GBasic.GBString) As GBasic.GGenericCollection(Of GPrintingFormat)
        ' Returns every printing format whose ExternalRef matches, with no company filter, so one
        ' reference used by two companies gives two entries. The result is Nothing if the query
        ' fails and an empty collection if it runs but matches nothing, so callers must tell these
        ' two cases apart. No error is logged here in either case.
        Dim MyFindPrintingFormat As Boolean ' valeur de retour de la fonction
        Dim result As GBasic.GMDBResultSet = Nothing
        Dim SQLQuery As String
        Dim NbrOfRows As Integer ' retourne le nombre d'enregistrements trouvés
        Dim MyFindPrintingFormats As GBasic.GGenericCollection(Of GPrintingFormat) = Nothing
        Dim MyFindPrintingFormat1 As GPrintingFormat

        MyFindPrintingFormat = True

        SQLQuery = " SELECT CompanyCode,Code,Label,XDim,YDim,InsertDate,UpdateDate,PrinterType_Code,"
        SQLQuery = SQLQuery & "Support_CompanyCode,Support_Code,OPOSUsage,ExternalRef"
        SQLQuery = SQLQuery & " FROM PrintingFormat "
        SQLQuery = SQLQuery & " WHERE ExternalRef" & ExternalRef.VBtoSQLEgal
        MyFindPrintingFormat = GGlobal.MDB.ExecuteQueryWithResult(SQLQuery, result, NbrOfRows)

        If MyFindPrintingFormat = True Then
            ' The collection is created only once the query has succeeded, which is why a failed
            ' query leaves the return value at Nothing.
            MyFindPrintingFormats = New GBasic.GGenericCollection(Of GPrintingFormat)
            While result.EOF = False
                ' A new GPrintingFormat is created for each row, filled from the current row by
                ' InitPrintingFormat, and added before MoveNext moves the cursor on. The loop ends
                ' when EOF is reached.
                MyFindPrintingFormat1 = New GPrintingFormat
                InitPrintingFormat(result, MyFindPrintingFormat1)
                MyFindPrintingFormats.Add(MyFindPrintingFormat1)
                result.MoveNext()
            End While
        End If
        If result IsNot Nothing Then result.Close()
        FindPrintingFormatByExternalRef = MyFindPrintingFormats

    End Function

    ' --------------------------------------------------------------------------------
    '   FindPrintingFormatForOPOS
    '   Recherche des tickets OPOS pour une PriceGroup et pour un TicketPrice
    ' --------------------------------------------------------------------------------
    Public Function FindPrintingFormatForOPOS(ByVal PGCompanyCode As GBasic.GBString, ByVal PGCode As GBasic.GBString, ByVal Ticket As GTicket, ByVal SaleOrCancel As EPFType, ByRef PrintingFormats As GBasic.GGenericCollection(Of GPrintingFormat)) As Boolean
        ' Gets the OPOS printing formats for a ticket in a given price group. If that price group
        ' has none, it tries once more with GDI.ReservedPriceGroup. It returns True only if at
        ' least one format is found in the end.
        Dim BResult As Boolean

        BResult = GetAllPrintingFormatForOpos(PGCompanyCode, PGCode, Ticket, SaleOrCancel, PrintingFormats)
        If BResult Then
            ' This branch is reached only when the first query ran and returned no rows. A failed
            ' first query makes BResult False, so the whole block and the fallback are skipped.
            If PrintingFormats.Count = 0 Then
                ' car il n'existe pas des tickets OPOS
                ' dans la politique tarifaire paramétrée
                BResult = GetAllPrintingFormatForOpos(PGCompanyCode, GGlobal.GDI.ReservedPriceGroup, Ticket, SaleOrCancel, PrintingFormats)
            End If
            ' The answer depends only on the final count. Example: the given price group has 0
            ' OPOS formats and the reserved one has 2, so the result is True with 2 formats. If
            ' the retry's query fails, PrintingFormats still holds the empty collection from the
            ' first call, Count is 0 and the result is False.
            BResult = (PrintingFormats.Count > 0)
        End If

        Return BResult
    End Function

    ''' <summary>
    ''' Counts printing formats per OPOS usage across the whole PrintingFormat table, with no
    ''' company filter. Example: grouped rows (Num=3, EBarCode) and (Num=1, EPaper) give
    ''' OPOSBarCodeNumber=3, OPOSPaperNumber=1 and OPOSKeyCardNumber=0.
    ''' </summary>
    Public Function CountOPOSFormat(ByRef OPOSBarCodeNumber As Integer, ByRef OPOSKeyCardNumber As Integer, ByRef OPOSPaperNumber As Integer) As Boolean
        Dim Result As GBasic.GMDBResultSet = Nothing
        Dim BResult As Boolean
        Dim SQLQuery As String
        Dim Nbr As Integer


        ' All three counters start at zero, so a usage with no PrintingFormat row
        ' reports zero.
        OPOSKeyCardNumber = 0
        OPOSPaperNumber = 0
        OPOSBarCodeNumber = 0

        ' GROUP BY returns one row per distinct OPOSUsage value, so each counter is assigned at
        ' most once. Rows for any other usage value, such as ENoUsage, are read and ignored.
        SQLQuery = " SELECT count(OPOSUsage) AS Num,OPOSUsage  FROM PrintingFormat "
        SQLQuery = SQLQuery & " GROUP BY OPOSUsage"

        BResult = GGlobal.MDB.ExecuteQueryWithResult(SQLQuery, Result, Nbr)

        ' If the query fails, the three counters stay 0 and False is returned, so a caller must
        ' check the result before treating the zeros as real counts.
        If BResult = True Then
            While Not Result.EOF
                If Result.rdoColumns("OPOSUsage").Value = EOPOSUsage.EBarCode Then
                    OPOSBarCodeNumber = Result.rdoColumns("Num").Value
                End If
                If Result.rdoColumns("OPOSUsage").Value = EOPOSUsage.EKeycard Then
                    OPOSKeyCardNumber = Result.rdoColumns("Num").Value
                End If
                If Result.rdoColumns("OPOSUsage").Value = EOPOSUsage.EPaper Then
                    OPOSPaperNumber = Result.rdoColumns("Num").Value
                End If
                Result.MoveNext()
            End While
        End If


        If Result IsNot Nothing Then Result.Close()

        Return BResult

    End Function

    ''' <summary>
    ''' Joins PrintingFormat to PriceGroupTicketPrintFormat. A format is returned when a link row
    ''' ties it to the given price group, ticket (company, code and MinUnit) and sale/cancel type,
    ''' and its OPOSUsage is not ENoUsage. It returns the query's success, not whether any rows were
    ''' found.
    ''' </summary>
    Private Function GetAllPrintingFormatForOpos(ByVal PGCompanyCode As GBasic.GBString, ByVal PGCode As GBasic.GBString, ByVal Ticket As GTicket, ByVal SaleOrCancel As EPFType, ByRef PFList As GBasic.GGenericCollection(Of GPrintingFormat)) As Boolean
        Dim BResult As Boolean
        Dim result As GBasic.GMDBResultSet = Nothing
        Dim nbrRowreturned As Integer 'nombre de ligne retourné par la requete
        Dim PF As GPrintingFormat
        Dim SQLQuery As String
        Dim PFIR As New GBasic.GBString ' Internal ref

        SQLQuery = " SELECT P.CompanyCode,P.Code,P.Label,P.XDim,P.YDim,P.InsertDate,P.UpdateDate,P.PrinterType_Code,"
        SQLQuery = SQLQuery & "P.Support_CompanyCode,P.Support_Code,P.OPOSUsage,P.ExternalRef"
        SQLQuery = SQLQuery & " FROM PrintingFormat P,PriceGroupTicketPrintFormat T"
        SQLQuery = SQLQuery & " WHERE T.PriceGroup_CompanyCode" & PGCompanyCode.VBtoSQLEgal
        SQLQuery = SQLQuery & " AND T.PriceGroup_Code" & PGCode.VBtoSQLEgal
        SQLQuery = SQLQuery & " AND T.Ticket_CompanyCode" & Ticket.CompanyCode.VBtoSQLEgal
        SQLQuery = SQLQuery & " AND T.Ticket_Code" & Ticket.Code.VBtoSQLEgal
        ' MinUnit is part of the ticket key in the link table, so the same ticket code with a
        ' different MinUnit matches other link rows.
        SQLQuery = SQLQuery & " AND T.Ticket_MinUnit=" & Ticket.MinUnit
        SQLQuery = SQLQuery & " AND T.PrintingFormat_CompanyCode=P.CompanyCode "
        SQLQuery = SQLQuery & " AND T.PrintingFormat_Code=P.Code "
        ' SaleOrCancel is joined with &, which in VB gives the enum's underlying numeric value,
        ' and that number is compared with the stored PFType.
        SQLQuery = SQLQuery & " AND T.PFType=" & SaleOrCancel
        ' This exclusion is why the fallback in FindPrintingFormatForOPOS can run: a price group
        ' linked only to formats without an OPOS usage counts as having none.
        SQLQuery = SQLQuery & " AND P.OPosUsage<>" & EOPOSUsage.ENoUsage
        BResult = GGlobal.MDB.ExecuteQueryWithResult(SQLQuery, result, nbrRowreturned)
        If BResult Then
            ' On success PFList is replaced by a new collection, even an empty one. On failure the
            ' caller's PFList is left as it was passed in, which may be Nothing.
            PFList = New GBasic.GGenericCollection(Of GPrintingFormat)
            Do While result.EOF = False
                PF = New GPrintingFormat
                InitPrintingFormat(result, PF)
                PFList.Add(PF)
                result.MoveNext()
            Loop
        Else
            ' Only a failed query is reported here. An empty result is not an error at this level
            ' and is left to the caller's fallback.
            GGlobal.GDI.Error.Init(GGlobal.MMessage, GMessageClassCode.EMCGData, Error_Renamed.EFindPrintingFormat, GBasic.GDeclaration.EErrorLevel.ELError, "GMprinting", "FindPrintingFormatForOPOS", Ticket.CompanyCode.Value & " " & Ticket.Code.Value)
        End If
        If result IsNot Nothing Then result.Close()
        GetAllPrintingFormatForOpos = BResult

    End Function

    ' --------------------------------------------------------------------------------
    ' procedure FindSupport
    ' paramètre:  Support                   1 canal ouvert et positionné
    '             Code                      Id de la clé primaire à trouver
    '             CompanyCode               Id de la clé primaire à trouver
    '
    ' Description : recherche facile avec une clé primaire
    '
    ' --------------------------------------------------------------------------------
    Public Function FindSupport(ByVal CompanyCode As GBasic.GBString, ByVal Code As GBasic.GBString, ByRef Support As GSupport) As Boolean
        ' Key lookup of a support by company and code, with the exactly-one-row rule and
        ' EFindSupport on a miss. SELECT * is used because InitSupport reads thirteen columns by
        ' name.
        Dim MyResult As Boolean ' valeur de retour de la fonction
        Dim result As GBasic.GMDBResultSet = Nothing
        Dim SQLQuery As String
        Dim NbrOfRows As Integer ' retourne le nombre d'enregistrements trouvés

        MyResult = True

        SQLQuery = "SELECT * FROM Support"
        SQLQuery = SQLQuery & " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal
        SQLQuery = SQLQuery & " AND Code" & Code.VBtoSQLEgal
        MyResult = GGlobal.MDB.ExecuteQueryWithResult(SQLQuery, result, NbrOfRows)

        If MyResult = True Then
            If NbrOfRows <> 1 Then
                GGlobal.GDI.Error.Init(GGlobal.MMessage, GMessageClassCode.EMCGData, Error_Renamed.EFindSupport, GBasic.GDeclaration.EErrorLevel.ELError, "GMPrinting", "FindSupport", CompanyCode.Value & " " & Code.Value)
                MyResult = False
            Else
                InitSupport(result, Support)
            End If
        End If

        If result IsNot Nothing Then result.Close()

        FindSupport = MyResult
    End Function

    ' --------------------------------------------------------------------------------
    ' procedure FindSupportByExternalRef
    ' paramètre: 
    '             ExternalRef               Id de la clé secondaire à trouver
    '
    ' Description : recherche facile avec une clé secondaire
    '
    ' --------------------------------------------------------------------------------
    Public Function FindSupportByExternalRef(ByVal ExternalRef As GBasic.GBString) As GBasic.GGenericCollection(Of GSupport)
        ' Returns every support whose ExternalRef matches, across all companies. The result is
        ' Nothing when the query fails and an empty collection when nothing matches, and nothing
        ' is logged in either case.
        Dim MyResult As Boolean ' valeur de retour de la fonction
        Dim result As GBasic.GMDBResultSet = Nothing
        Dim SQLQuery As String
        Dim NbrOfRows As Integer ' retourne le nombre d'enregistrements trouvés
        Dim Collection As GBasic.GGenericCollection(Of GSupport) = Nothing
        Dim Myresult1 As GSupport

        MyResult = True

        SQLQuery = "SELECT * FROM Support"
        SQLQuery = SQLQuery & " WHERE ExternalRef" & ExternalRef.VBtoSQLEgal
        MyResult = GGlobal.MDB.ExecuteQueryWithResult(SQLQuery, result, NbrOfRows)

        If MyResult = True Then
            Collection = New GBasic.GGenericCollection(Of GSupport)
            While result.EOF = False
                Myresult1 = New GSupport
                InitSupport(result, Myresult1)
                Collection.Add(Myresult1)
                result.MoveNext()
            End While
        End If
        If result IsNot Nothing Then result.Close()

        FindSupportByExternalRef = Collection
    End Function

    ' --------------------------------------------------------------------------------
    ' procedure FindFirstTextField
    ' paramètre: PrintingFormat
    '
    ' Description : ouverture d'un canal et recherche du premier enregistrement
    '               système d'une table
    '
    ' --------------------------------------------------------------------------------
    Public Function FindFirstTextField(ByVal PrintingFormat As GPrintingFormat, ByRef TextField As GTextField) As Boolean
        ' Starts a walk over the text fields of one printing format, selected by its company and
        ' code. On True, TextField holds the first row and TextField_Result stays open on it for
        ' FindNextTextField. No rows, or a failed query, return False.
        Dim MyResult As Boolean ' valeur de retour de la fonction
        MyResult = True
        Dim NbrOfRow As Integer ' retourne le nombre d'enregistrements trouvés

        Dim SQLQuery As String

        ' SELECT * is used because InitTextField reads 34 columns by name.
        SQLQuery = "SELECT * FROM TextField"
        SQLQuery = SQLQuery & " WHERE CompanyCode" & PrintingFormat.CompanyCode.VBtoSQLEgal
        SQLQuery = SQLQuery & " AND PrintingFormat_Code" & PrintingFormat.Code.VBtoSQLEgal
        ' The fields come ordered by XPos and then YPos. Example: fields at (10,5), (10,2) and
        ' (3,9) are returned as (3,9), (10,2), (10,5).
        SQLQuery = SQLQuery & " ORDER BY XPos,YPos "
        ' Any cursor left open by an earlier walk is closed first, so starting again never leaks a
        ' result set; it also abandons that earlier walk.
        If Not TextField_Result Is Nothing Then
            TextField_Result.Close()
            TextField_Result = Nothing
        End If
        MyResult = GGlobal.MDB.ExecuteQueryWithResult(SQLQuery, TextField_Result, NbrOfRow)

        ' A query that ran but found no rows is turned into False here and its cursor closed, so
        ' no open cursor is left for an empty walk.
        If NbrOfRow = 0 And MyResult Then
            TextField_Result.Close()
            TextField_Result = Nothing
            MyResult = False
        End If

        ' lecture et initialisation de l'objet
        If MyResult Then InitTextField(TextField_Result, TextField)

        ' On failure only the error context (class, method, info) is filled in; the error itself
        ' is expected to have been set by whatever failed.
        If MyResult = False Then
            GGlobal.GDI.Error.Class = "GMPrinting"
            GGlobal.GDI.Error.Method = "FindFirstTextField"
            GGlobal.GDI.Error.Info = (TextField.CompanyCode.Value & " " & TextField.InternalRef)
        End If

        FindFirstTextField = MyResult

    End Function

    ' --------------------------------------------------------------------------------
    ' procedure FindFirstBarCodeField
    ' paramètre: PrintingFormat
    '
    ' Description : ouverture d'un canal et recherche du premier enregistrement
    '               système d'une table
    '
    ' --------------------------------------------------------------------------------
    Public Function FindFirstBarCodeField(ByVal PrintingFormat As GPrintingFormat, ByRef BarCodeField As GBarCodeField) As Boolean
        ' Same first-row walk as FindFirstTextField, for bar-code fields in XPos, YPos order. The
        ' explicit list names the thirteen columns InitBarCodeField reads, so the two must stay in
        ' step.
        Dim MyResult As Boolean ' valeur de retour de la fonction
        MyResult = True
        Dim NbrOfRow As Integer ' retourne le nombre d'enregistrements trouvés
        Dim SQLQuery As String

        SQLQuery = "SELECT CompanyCode,InternalRef,Label,XPos,YPos,XDim,YDim,"
        SQLQuery = SQLQuery & "Info,InfoCode,Style,WritingDirection,Format,PrintingFormat_Code"
        SQLQuery = SQLQuery & " FROM BarCodeField"
        SQLQuery = SQLQuery & " WHERE CompanyCode" & PrintingFormat.CompanyCode.VBtoSQLEgal
        SQLQuery = SQLQuery & " AND PrintingFormat_Code" & PrintingFormat.Code.VBtoSQLEgal
        SQLQuery = SQLQuery & " ORDER BY XPos,YPos "
        If Not BarCodeField_Result Is Nothing Then
            BarCodeField_Result.Close()
            BarCodeField_Result = Nothing
        End If
        MyResult = GGlobal.MDB.ExecuteQueryWithResult(SQLQuery, BarCodeField_Result, NbrOfRow)

        If NbrOfRow = 0 And MyResult Then
            BarCodeField_Result.Close()
            BarCodeField_Result = Nothing
            MyResult = False
        End If

        If MyResult Then InitBarCodeField(BarCodeField_Result, BarCodeField)

        If MyResult = False Then
            GGlobal.GDI.Error.Class = "GMPrinting"
            GGlobal.GDI.Error.Method = "FindFirstBarCodeField"
            GGlobal.GDI.Error.Info = (BarCodeField.CompanyCode.Value & " " & BarCodeField.InternalRef)
        End If

        FindFirstBarCodeField = MyResult

    End Function
    ' --------------------------------------------------------------------------------
    ' procedure FindFirstPictureField
    ' paramètre: PrintingFormat
    '
    ' Description : ouverture d'un canal et recherche du premier enregistrement
    '               système d'une table
    '
    ' --------------------------------------------------------------------------------
    Public Function FindFirstPictureField(ByVal PrintingFormat As GPrintingFormat, ByRef PictureField As GPictureField) As Boolean
        ' Same first-row walk for picture fields. The eighteen selected columns are exactly the
        ' ones InitPictureField reads by name, including the PictureLoaded link (company, printer
        ' type code, code) and the MoreInfo pair.
        Dim MyResult As Boolean ' valeur de retour de la fonction
        MyResult = True
        Dim NbrOfRow As Integer ' retourne le nombre d'enregistrements trouvés
        Dim SQLQuery As String

        SQLQuery = "SELECT CompanyCode, InternalRef, Label, XPos, YPos, ZoomX, ZoomY,"
        SQLQuery = SQLQuery & "Path,InfoCode,Style,Rotation,Format,PrintingFormat_Code,"
        SQLQuery = SQLQuery & "PictureLoaded_CompanyCode, PictureLoaded_PrinterTypeCode,"
        SQLQuery = SQLQuery & "PictureLoaded_Code, MoreInfo_CompanyCode, MoreInfo_Code"
        SQLQuery = SQLQuery & " FROM PictureField"
        SQLQuery = SQLQuery & " WHERE CompanyCode" & PrintingFormat.CompanyCode.VBtoSQLEgal
        SQLQuery = SQLQuery & " AND PrintingFormat_Code" & PrintingFormat.Code.VBtoSQLEgal
        SQLQuery = SQLQuery & " ORDER BY XPos,YPos "
        If Not PictureField_Result Is Nothing Then
            PictureField_Result.Close()
            PictureField_Result = Nothing
        End If
        MyResult = GGlobal.MDB.ExecuteQueryWithResult(SQLQuery, PictureField_Result, NbrOfRow)

        If NbrOfRow = 0 And MyResult Then
            PictureField_Result.Close()
            PictureField_Result = Nothing
            MyResult = False
        End If

        If MyResult Then InitPictureField(PictureField_Result, PictureField)

        If MyResult = False Then
            GGlobal.GDI.Error.Class = "GMPrinting"
            GGlobal.GDI.Error.Method = "FindFirstPictureField"
            GGlobal.GDI.Error.Info = (PictureField.CompanyCode.Value & " " & PictureField.InternalRef)
        End If

        FindFirstPictureField = MyResult
    End Function

    ' --------------------------------------------------------------------------------
    ' procedure FindFirstBackground
    ' paramètre: PrintingFormat
    '               1 canal ouvert et positionné
    '
    ' Description : ouverture d'un canal et recherche du premier enregistrement
    '               système d'une table
    '
    ' --------------------------------------------------------------------------------
    Public Function FindFirstBackground(ByVal PrintingFormat As GPrintingFormat, ByRef Background As GBackground) As Boolean
        ' Starts a walk over the backgrounds linked to a printing format. It joins
        ' PrintingFormatBackground to Background on company and code and keeps only backgrounds
        ' whose PrinterType_Code equals the format's. Example: a format with printer type 2 linked
        ' to background X of type 2 and Y of type 3 returns only X. There is no ORDER BY, so the
        ' order is whatever the database returns.
        Dim MyResult As Boolean ' valeur de retour de la fonction
        MyResult = True
        Dim NbrOfRow As Integer ' retourne le nombre d'enregistrements trouvés
        Dim SQLQuery As String

        ' The previous cursor is closed before the query runs, so a failed query cannot leave an
        ' old cursor in place.
        If Not Background_Result Is Nothing Then
            Background_Result.Close()
            Background_Result = Nothing
        End If

        SQLQuery = "SELECT B.CompanyCode,B.PrinterType_Code,B.Code,B.Label,"
        SQLQuery = SQLQuery & "B.InsertDate,B.UpdateDate"
        SQLQuery = SQLQuery & " FROM Background B,PrintingFormatBackground P"
        SQLQuery = SQLQuery & " WHERE (P.CompanyCode" & PrintingFormat.CompanyCode.VBtoSQLEgal
        SQLQuery = SQLQuery & " AND B.CompanyCode=P.Background_CompanyCode And B.Code=P.Background_Code"
        SQLQuery = SQLQuery & " AND B.PrinterType_Code=" & PrintingFormat.PrinterType_Code
        SQLQuery = SQLQuery & " AND P.PrintingFormat_Code" & PrintingFormat.Code.VBtoSQLEgal
        SQLQuery = SQLQuery & ")"

        MyResult = GGlobal.MDB.ExecuteQueryWithResult(SQLQuery, Background_Result, NbrOfRow)

        ' This test does not look at MyResult, so the branch also covers a failed query when the
        ' count is still 0. The Nothing check is needed for that case, since a failed query may
        ' leave no result set to close.
        If NbrOfRow = 0 Then
            If Not Background_Result Is Nothing Then
                Background_Result.Close()
                Background_Result = Nothing
            End If
            MyResult = False
        End If

        If MyResult Then InitBackground(Background_Result, Background)

        If MyResult = False Then
            GGlobal.GDI.Error.Class = "GMPrinting"
            GGlobal.GDI.Error.Method = "FindFirstBackground"
        End If

        FindFirstBackground = MyResult

    End Function

    ' --------------------------------------------------------------------------------
    ' procedure FindFirstSupport
    ' paramètre: CompanyCode
    '           PrintingFormat
    '               1 canal ouvert et positionné himself
    '
    ' Description : ouverture d'un canal et recherche du premier enregistrement
    '               système d'une table
    '
    ' --------------------------------------------------------------------------------
    Public Function FindFirstSupport(ByVal CompanyCode As GBasic.GBString, ByRef Support As GSupport) As Boolean
        ' Starts a walk over every support of one company, with no ORDER BY. On True, Support
        ' holds the first row and Support_Result stays open for FindNextSupport.
        Dim BResult As Boolean ' valeur de retour de la fonction
        BResult = True
        Dim NbrOfRow As Integer ' retourne le nombre d'enregistrements trouvés
        Dim SQLQuery As String

        If Not Support_Result Is Nothing Then
            Support_Result.Close()
            Support_Result = Nothing
        End If

        SQLQuery = "SELECT * FROM Support"
        SQLQuery = SQLQuery & " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal
        BResult = GGlobal.MDB.ExecuteQueryWithResult(SQLQuery, Support_Result, NbrOfRow)

        ' As in FindFirstBackground, an empty result and a failed query with a count of 0 both end
        ' here, and the cursor is closed only if one exists.
        If NbrOfRow = 0 Then
            If Not Support_Result Is Nothing Then
                Support_Result.Close()
                Support_Result = Nothing
            End If
            BResult = False
        End If

        If BResult Then InitSupport(Support_Result, Support)

        If BResult = False Then
            GGlobal.GDI.Error.Class = "GMPrinting"
            GGlobal.GDI.Error.Method = "FindFirstSupport"
            GGlobal.GDI.Error.Info = (CompanyCode.Value & " " & Support.Code.Value)
        End If

        FindFirstSupport = BResult

    End Function

    ' --------------------------------------------------------------------------------
    ' procedure FindNextTextField
    ' paramètre: None
    '
    ' Description : lecture suivante
    '
    '
    ' --------------------------------------------------------------------------------
    Public Function FindNextTextField(ByVal PrintingFormat As GPrintingFormat, ByRef TextField As GTextField) As Boolean
        ' Moves the cursor opened by FindFirstTextField on by one row. It must be called only
        ' after FindFirstTextField returned True and only until a call returns False, since
        ' TextField_Result is used directly and is Nothing once a walk ends. Example: with three
        ' rows, FindFirst gives row 1, two FindNext calls give rows 2 and 3, and the third
        ' FindNext returns False and closes the cursor.
        Dim MyResult As Boolean ' valeur de retour de la fonction
        MyResult = True

        ' lecture système de l'enregistrement suivant
        TextField_Result.MoveNext()

        ' fin de fichier ?
        If TextField_Result.EOF = True Then
            ' Reaching EOF ends the walk. The cursor is released here, so the caller does not have
            ' to close it.
            MyResult = False
            TextField_Result.Close()
            TextField_Result = Nothing
        End If

        ' lecture et initialisation de l'objet
        If MyResult Then InitTextField(TextField_Result, TextField)

        FindNextTextField = MyResult

    End Function

    ' --------------------------------------------------------------------------------
    ' procedure FindNextBarCodeField
    ' paramètre: None
    '
    ' Description : lecture suivante
    '
    '
    ' --------------------------------------------------------------------------------
    Public Function FindNextBarCodeField(ByVal PrintingFormat As GPrintingFormat, ByRef BarCodeField As GBarCodeField) As Boolean
        ' Bar-code counterpart of FindNextTextField, with the same order of calls required after
        ' FindFirstBarCodeField.
        Dim MyResult As Boolean ' valeur de retour de la fonction

        MyResult = True

        ' lecture système de l'enregistrement suivant
        BarCodeField_Result.MoveNext()

        ' fin de fichier ?
        If BarCodeField_Result.EOF = True Then
            BarCodeField_Result.Close()
            BarCodeField_Result = Nothing
            MyResult = False
        End If

        If MyResult Then InitBarCodeField(BarCodeField_Result, BarCodeField)

        FindNextBarCodeField = MyResult
    End Function
    ' --------------------------------------------------------------------------------
    ' procedure FindNextPictureField
    ' paramètre: None
    '
    ' Description : lecture suivante
    '
    '
    ' --------------------------------------------------------------------------------
    Public Function FindNextPictureField(ByVal PrintingFormat As GPrintingFormat, ByRef PictureField As GPictureField) As Boolean
        ' Picture-field counterpart of FindNextTextField. At EOF it closes PictureField_Result and
        ' sets it to Nothing, and a later walk then starts again with FindFirstPictureField.
        Dim MyResult As Boolean ' valeur de retour de la fonction
        MyResult = True

        ' lecture système de l'enregistrement suivant
        PictureField_Result.MoveNext()

        ' fin de fichier ?
        If PictureField_Result.EOF = True Then
            PictureField_Result.Close()
            PictureField_Result = Nothing
            MyResult = False
        End If

        If MyResult Then InitPictureField(PictureField_Result, PictureField)

        FindNextPictureField = MyResult
    End Function
    ' --------------------------------------------------------------------------------
    ' procedure FindNextBackground
    ' paramètre: PrintingFormat
    '               1 canal ouvert et positionné
    '
    ' Description : lecture suivante
    '
    '
    ' --------------------------------------------------------------------------------
    Public Function FindNextBackground(ByVal PrintingFormat As GPrintingFormat, ByRef Background As GBackground) As Boolean
        ' Moves the background cursor on by one row. Unlike the text, bar-code and picture
        ' versions, it first checks that a cursor is open and does not move past EOF.
        Dim MyResult As Boolean ' valeur de retour de la fonction

        MyResult = True

        ' vérifie que le canal est ouvert
        If (Background_Result Is Nothing) Then
            ' Exit Function leaves straight away; the return value is also False by default, since
            ' the function name is never assigned on this path.
            MyResult = False
            Exit Function ' pas de canal ouvert et positionné
        End If

        ' lecture système de l'enregistrement suivant
        If Background_Result.EOF = False Then
            Background_Result.MoveNext()
        End If

        ' fin de fichier ?
        If Background_Result.EOF = True Then
            MyResult = False
            Background_Result.Close()
            Background_Result = Nothing
        End If

        If MyResult Then InitBackground(Background_Result, Background)

        FindNextBackground = MyResult

    End Function

    ' --------------------------------------------------------------------------------
    ' procedure FindNextSupport
    ' paramètre: PrintingFormat
    '               1 canal ouvert et positionné
    '
    ' Description : lecture suivante
    '
    '
    ' --------------------------------------------------------------------------------
    Public Function FindNextSupport(ByRef Support As GSupport) As Boolean
        ' Moves the support cursor from FindFirstSupport on by one row. It is guarded like
        ' FindNextBackground, so calling it with no open cursor just returns False.
        Dim MyResult As Boolean ' valeur de retour de la fonction

        MyResult = True

        ' vérifie que le canal est ouvert
        If Support_Result Is Nothing Then
            MyResult = False
            Exit Function ' pas de canal ouvert et positionné
        End If

        ' lecture système de l'enregistrement suivant
        If Not Support_Result.EOF Then Support_Result.MoveNext()

        ' fin de fichier ?
        If Support_Result.EOF = True Then
            MyResult = False
            Support_Result.Close()
            Support_Result = Nothing
        End If

        If MyResult Then InitSupport(Support_Result, Support)

        FindNextSupport = MyResult

    End Function

    ' --------------------------------------------------------------------------------
    '
    ' Description : lecture système de l'enregistrement correspondant
    '
    ' --------------------------------------------------------------------------------
    Friend Shared Sub InitSupport(ByVal Result As GBasic.GMDBResultSet, ByRef Support As GSupport)

        ' Fills a GSupport from the current row by column name. It is Shared, so it can be used
        ' without an instance. Duplicate is the only column converted with MDB.BaseType, the same
        ' argument AddNewSupport and UpdateSupport pass when writing it, so reading and writing
        ' use matching conversions.
        Support.CompanyCode.SQLToVB(Result.rdoColumns("CompanyCode").value)
        Support.Code.SQLToVB(Result.rdoColumns("Code").value)
        Support.Label.SQLToVB(Result.rdoColumns("Label").value) ' label
        Support.Duplicate.SQLToVB(Result.rdoColumns("Duplicate").value, MDB.BaseType)
        Support.Logo.SQLToVB(Result.rdoColumns("Logo").value)
        Support.Ticket_CompanyCode.SQLToVB(Result.rdoColumns("Ticket_CompanyCode").value)
        Support.Ticket_Code.SQLToVB(Result.rdoColumns("Ticket_Code").value)
        Support.Ticket_MinUnit.SQLToVB(Result.rdoColumns("Ticket_MinUnit").value)
        Support.InsertDate.SQLToVB(Result.rdoColumns("InsertDate").value)
        Support.UpdateDate.SQLToVB(Result.rdoColumns("UpdateDate").value)
        Support.ExternalRef.SQLToVB(Result.rdoColumns("ExternalRef").value)
        Support.SupportType_CompanyCode.SQLToVB(Result.rdoColumns("SupportType_CompanyCode").value)
        Support.SupportType_Code.SQLToVB(Result.rdoColumns("SupportType_Code").value)

    End Sub

    ' --------------------------------------------------------------------------------
    ' procedure InitTextField
    ' paramètre: Result   canal ouvert et positionné
    '            TextField  objet à initialiser
    '
    ' Description : initialisation et fixation des variables de l'objet
    '               à partir du canal
    '
    ' --------------------------------------------------------------------------------
    Private Sub InitTextField(ByVal Result As GBasic.GMDBResultSet, ByRef TextField As GTextField)

        ' Plain members such as the positions, colours and flags are assigned straight from the
        ' column value; with Option Strict Off these assignments convert implicitly. Members of
        ' the GBasic types go through SQLToVB instead. Editable also takes MDB.BaseType, matching
        ' the insert and update.
        TextField.CompanyCode.SQLToVB(Result.rdoColumns("CompanyCode").value)
        TextField.InternalRef = Result.rdoColumns("InternalRef").value
        TextField.Label.SQLToVB(Result.rdoColumns("Label").value) ' label
        TextField.XPos = Result.rdoColumns("XPos").value
        TextField.YPos = Result.rdoColumns("YPos").value
        TextField.XDim = Result.rdoColumns("XDim").value
        TextField.YDim = Result.rdoColumns("YDim").value
        TextField.FrameHeight = Result.rdoColumns("FrameHeight").value
        TextField.FrameWidth = Result.rdoColumns("FrameWidth").value
        TextField.Alignment = Result.rdoColumns("Alignment").value
        TextField.LineAlignment = Result.rdoColumns("LineAlignment").value
        TextField.Info.SQLToVB(Result.rdoColumns("Info").value)
        TextField.InfoType = Result.rdoColumns("InfoType").value
        TextField.TicketInfoType = Result.rdoColumns("TicketInfoType").value
        TextField.InfoCode = Result.rdoColumns("InfoCode").value
        TextField.FirstChar = Result.rdoColumns("FirstChar").value
        TextField.NumberOfChar = Result.rdoColumns("NumberOfChar").value
        TextField.DisplayFormat = Result.rdoColumns("DisplayFormat").value
        TextField.BackColor = Result.rdoColumns("BackColor").value
        TextField.TextColor = Result.rdoColumns("TextColor").value
        TextField.WritingDirection = Result.rdoColumns("WritingDirection").value
        TextField.Style = Result.rdoColumns("Style").value
        TextField.Font.SQLToVB(Result.rdoColumns("Font").value)
        TextField.ULCase = Result.rdoColumns("ULCase").value
        TextField.AutoIncr = Result.rdoColumns("AutoIncr").value
        TextField.Editable.SQLToVB(Result.rdoColumns("Editable").value, MDB.BaseType)
        TextField.PrintingFormat_Code.SQLToVB(Result.rdoColumns("PrintingFormat_Code").value) ' à corriger sous base access
        TextField.MoreInfo_CompanyCode.SQLToVB(Result.rdoColumns("MoreInfo_CompanyCode").value)
        TextField.MoreInfo_Code.SQLToVB(Result.rdoColumns("MoreInfo_Code").value)
        TextField.Advert_CompanyCode.SQLToVB(Result.rdoColumns("Advert_CompanyCode").value)
        TextField.Advert_Code.SQLToVB(Result.rdoColumns("Advert_Code").value)
        TextField.Ticket_CompanyCode.SQLToVB(Result.rdoColumns("Ticket_CompanyCode").value)
        TextField.Ticket_Code.SQLToVB(Result.rdoColumns("Ticket_Code").value)
        TextField.Ticket_MinUnit.SQLToVB(Result.rdoColumns("Ticket_MinUnit").value)

    End Sub

    ' --------------------------------------------------------------------------------
    ' procedure InitBarCodeField
    ' paramètre: Result   canal ouvert et positionné
    '            BarCodeField  objet à initialiser
    '
    ' Description : initialisation et fixation des variables de l'objet
    '               à partir du canal
    '
    ' --------------------------------------------------------------------------------
    Private Sub InitBarCodeField(ByVal Result As GBasic.GMDBResultSet, ByRef BarCodeField As GBarCodeField)

        ' InfoCode here goes through SQLToVB, whereas InitTextField assigns its InfoCode directly,
        ' so the two field types hold that value differently. The inserts and updates follow the
        ' same split.
        BarCodeField.CompanyCode.SQLToVB(Result.rdoColumns("CompanyCode").value)
        BarCodeField.InternalRef = Result.rdoColumns("InternalRef").value
        BarCodeField.Label.SQLToVB(Result.rdoColumns("Label").value) ' label
        BarCodeField.XPos = Result.rdoColumns("XPos").value
        BarCodeField.YPos = Result.rdoColumns("YPos").value
        BarCodeField.XDim = Result.rdoColumns("XDim").value
        BarCodeField.YDim = Result.rdoColumns("YDim").value
        BarCodeField.Info.SQLToVB(Result.rdoColumns("Info").value)
        BarCodeField.InfoCode.SQLToVB(Result.rdoColumns("InfoCode").value)
        BarCodeField.Style = Result.rdoColumns("Style").value
        BarCodeField.WritingDirection = Result.rdoColumns("WritingDirection").value
        BarCodeField.Format = Result.rdoColumns("Format").value
        BarCodeField.PrintingFormat_Code.SQLToVB(Result.rdoColumns("PrintingFormat_Code").value) ' à corriger sous base access

    End Sub
    ' --------------------------------------------------------------------------------
    ' procedure InitPictureField
    ' paramètre: Result   canal ouvert et positionné
    '            PictureField  objet à initialiser
    '
    ' Description : initialisation et fixation des variables de l'objet
    '               à partir du canal
    '
    ' --------------------------------------------------------------------------------
    Private Sub InitPictureField(ByVal Result As GBasic.GMDBResultSet, ByRef PictureField As GPictureField)

        ' The Format column is copied into the Format_Renamed member, which is the member the
        ' picture insert and update write back to Format.
        PictureField.CompanyCode.SQLToVB(Result.rdoColumns("CompanyCode").value)
        PictureField.InternalRef = Result.rdoColumns("InternalRef").value
        PictureField.Label.SQLToVB(Result.rdoColumns("Label").value) ' label
        PictureField.XPos = Result.rdoColumns("XPos").value
        PictureField.YPos = Result.rdoColumns("YPos").value
        PictureField.ZoomX = Result.rdoColumns("ZoomX").value
        PictureField.ZoomY = Result.rdoColumns("ZoomY").value
        PictureField.Path.SQLToVB(Result.rdoColumns("Path").value)
        PictureField.InfoCode.SQLToVB(Result.rdoColumns("InfoCode").value)
        PictureField.Style = Result.rdoColumns("Style").value
        PictureField.Rotation = Result.rdoColumns("Rotation").value
        PictureField.Format_Renamed = Result.rdoColumns("Format").value
        PictureField.PrintingFormat_Code.SQLToVB(Result.rdoColumns("PrintingFormat_Code").value) ' à corriger sous base access
        PictureField.PictureLoaded_Code.SQLToVB(Result.rdoColumns("PictureLoaded_Code").value)
        PictureField.PictureLoaded_CompanyCode.SQLToVB(Result.rdoColumns("PictureLoaded_CompanyCode").value)
        PictureField.PictureLoaded_PrinterTypeCode.SQLToVB(Result.rdoColumns("PictureLoaded_PrinterTypeCode").value)
        PictureField.MoreInfo_Code.SQLToVB(Result.rdoColumns("MoreInfo_Code").value)
        PictureField.MoreInfo_CompanyCode.SQLToVB(Result.rdoColumns("MoreInfo_CompanyCode").value)

    End Sub

    ' --------------------------------------------------------------------------------
    ' procedure InitBackground
    ' paramètre: Result   canal ouvert et positionné
    '            Background  objet à initialiser
    '
    ' Description : initialisation et fixation des variables de l'objet
    '               à partir du canal
    '
    ' --------------------------------------------------------------------------------
    Private Sub InitBackground(ByVal Result As GBasic.GMDBResultSet, ByRef Background As GBackground)

        ' PrinterType_Code is assigned directly as a number; the other five columns use SQLToVB.
        Background.CompanyCode.SQLToVB(Result.rdoColumns("CompanyCode").value)
        Background.PrinterType_Code = Result.rdoColumns("PrinterType_Code").value
        Background.Code.SQLToVB(Result.rdoColumns("Code").value)
        Background.Label.SQLToVB(Result.rdoColumns("Label").value) ' label
        Background.InsertDate.SQLToVB(Result.rdoColumns("InsertDate").value)
        Background.UpdateDate.SQLToVB(Result.rdoColumns("UpdateDate").value)

    End Sub

    ''' <summary>
    ''' Fills a GPictureLoaded from the current row. Its columns are the same as a background's,
    ''' because both tables share the three-part key and the label and date columns.
    ''' </summary>
    Private Sub InitPictureLoaded(ByVal Result As GBasic.GMDBResultSet, ByRef PictureLoaded As GPictureLoaded)

        PictureLoaded.CompanyCode.SQLToVB(Result.rdoColumns("CompanyCode").value)
        PictureLoaded.PrinterType_Code = Result.rdoColumns("PrinterType_Code").value
        PictureLoaded.Code.SQLToVB(Result.rdoColumns("Code").value)
        PictureLoaded.Label.SQLToVB(Result.rdoColumns("Label").value) ' label
        PictureLoaded.InsertDate.SQLToVB(Result.rdoColumns("InsertDate").value)
        PictureLoaded.UpdateDate.SQLToVB(Result.rdoColumns("UpdateDate").value)

    End Sub

    ' --------------------------------------------------------------------------------
    ' procedure InitAdvert
    ' paramètre: Result   canal ouvert et positionné
    '            Advert  objet à initialiser
    '
    ' Description : initialisation et fixation des variables de l'objet
    '               à partir du canal
    '
    ' --------------------------------------------------------------------------------
    Private Sub InitAdvert(ByVal Result As GBasic.GMDBResultSet, ByRef Advert As GAdvert)

        ' Reads only the four Advert columns; FindAdvert and FindAdvertByExternalRef select
        ' exactly these four.
        Advert.CompanyCode.SQLToVB(Result.rdoColumns("CompanyCode").value)
        Advert.Code.SQLToVB(Result.rdoColumns("Code").value)
        Advert.Label.SQLToVB(Result.rdoColumns("Label").value) ' label
        Advert.ExternalRef.SQLToVB(Result.rdoColumns("ExternalRef").value)

    End Sub

    ' --------------------------------------------------------------------------------
    ' procedure AddNewTextField
    ' paramètre: TextField      objet à initialiser
    '	         GCommit:       indique si le commit transaction est géré ici
    '
    ' --------------------------------------------------------------------------------
    Public Function AddNewTextField(ByVal TextField As GTextField, ByVal GCommit As Boolean) As Boolean
        ' Inserts one text field. The 34 columns in the list are matched by position with the 34
        ' values that follow, so a column added to one list must be added at the same place in the
        ' other. InternalRef comes from the caller's object and is not generated here.
        Dim MyResult As Boolean ' Valeur de retour
        Dim SQLQuery As String
        MyResult = True

        SQLQuery = "INSERT INTO TextField (CompanyCode,InternalRef,Label,XPos"

        SQLQuery = SQLQuery & ",YPos,XDim,YDim,FrameWidth,FrameHeight,Alignment,LineAlignment,Info,InfoType,InfoCode,FirstChar"
        SQLQuery = SQLQuery & ",NumberOfChar,DisplayFormat,BackColor,TextColor"
        SQLQuery = SQLQuery & ",WritingDirection,Style,Font,ULCase,PrintingFormat_Code,AutoIncr,Editable,TicketInfoType, MoreInfo_CompanyCode,MoreInfo_Code,Advert_CompanyCode,Advert_Code"
        SQLQuery = SQLQuery & ",Ticket_CompanyCode,Ticket_Code,Ticket_MinUnit)"
        SQLQuery = SQLQuery & " VALUES (" & TextField.CompanyCode.VBtoSQL
        SQLQuery = SQLQuery & "," & TextField.InternalRef
        SQLQuery = SQLQuery & "," & TextField.Label.VBtoSQL
        ' The six position and size values are wrapped in GBDouble so that its VBtoSQL produces
        ' their literal; UpdateTextField writes the same six columns the same way.
        SQLQuery = SQLQuery & "," & New GBasic.GBDouble(TextField.XPos).VBtoSQL

        SQLQuery = SQLQuery & "," & New GBasic.GBDouble(TextField.YPos).VBtoSQL
        SQLQuery = SQLQuery & "," & New GBasic.GBDouble(TextField.XDim).VBtoSQL
        SQLQuery = SQLQuery & "," & New GBasic.GBDouble(TextField.YDim).VBtoSQL
        SQLQuery = SQLQuery & "," & New GBasic.GBDouble(TextField.FrameWidth).VBtoSQL
        SQLQuery = SQLQuery & "," & New GBasic.GBDouble(TextField.FrameHeight).VBtoSQL
        ' Alignment, LineAlignment and InfoCode are written as integers through
        ' CInt(...).ToString, while the other numeric members are joined with &.
        SQLQuery = SQLQuery & "," & CInt(TextField.Alignment).ToString
        SQLQuery = SQLQuery & "," & CInt(TextField.LineAlignment).ToString
        SQLQuery = SQLQuery & "," & TextField.Info.VBtoSQL
        SQLQuery = SQLQuery & "," & TextField.InfoType
        SQLQuery = SQLQuery & "," & CInt(TextField.InfoCode).ToString
        SQLQuery = SQLQuery & "," & TextField.FirstChar
        SQLQuery = SQLQuery & "," & TextField.NumberOfChar
        SQLQuery = SQLQuery & "," & TextField.DisplayFormat
        SQLQuery = SQLQuery & "," & TextField.BackColor
        SQLQuery = SQLQuery & "," & TextField.TextColor
        SQLQuery = SQLQuery & "," & TextField.WritingDirection
        SQLQuery = SQLQuery & "," & TextField.Style
        SQLQuery = SQLQuery & "," & TextField.Font.VBtoSQL
        SQLQuery = SQLQuery & "," & TextField.ULCase
        SQLQuery = SQLQuery & "," & TextField.PrintingFormat_Code.VBtoSQL
        SQLQuery = SQLQuery & "," & TextField.AutoIncr
        SQLQuery = SQLQuery & "," & TextField.Editable.VBtoSQL(MDB.BaseType)
        SQLQuery = SQLQuery & "," & TextField.TicketInfoType
        SQLQuery = SQLQuery & "," & TextField.MoreInfo_CompanyCode.VBtoSQL
        SQLQuery = SQLQuery & "," & TextField.MoreInfo_Code.VBtoSQL
        SQLQuery = SQLQuery & "," & TextField.Advert_CompanyCode.VBtoSQL
        SQLQuery = SQLQuery & "," & TextField.Advert_Code.VBtoSQL
        SQLQuery = SQLQuery & "," & TextField.Ticket_CompanyCode.VBtoSQL
        SQLQuery = SQLQuery & "," & TextField.Ticket_Code.VBtoSQL
        SQLQuery = SQLQuery & "," & TextField.Ticket_MinUnit.VBtoSQL
        SQLQuery = SQLQuery & ")"


        ' With GCommit True, this method owns the transaction: it opens it, runs the statement
        ' only if opening succeeded, and hands the outcome to EndTransaction. With False, the
        ' statement runs at once inside whatever transaction the caller holds. Every write method
        ' below uses the same steps.
        If GCommit Then MyResult = GGlobal.MDB.BeginTransaction()
        If MyResult Then  ' Insertion Decription
            MyResult = GGlobal.MDB.ExecuteQuery(SQLQuery)
        End If
        If GCommit Then GGlobal.MDB.EndTransaction(MyResult)

        ' Only the error context is set here, so the error reported by the failing database call
        ' stays the one the caller sees.
        If MyResult = False Then
            GGlobal.GDI.Error.Class = "GMPrinting"
            GGlobal.GDI.Error.Method = "AddNewTextField"
            GGlobal.GDI.Error.Info = (TextField.CompanyCode.Value & " " & TextField.InternalRef)
        End If

        AddNewTextField = MyResult

    End Function

    ' --------------------------------------------------------------------------------
    ' procedure AddNewPictureField
    ' paramètre: PictureField      objet à initialiser
    '	         GCommit:       indique si le commit transaction est géré ici
    '
    ' --------------------------------------------------------------------------------
    Public Function AddNewPictureField(ByVal PictureField As GPictureField, ByVal GCommit As Boolean) As Boolean
        Dim MyResult As Boolean ' Valeur de retour
        Dim SQLQuery As String
        MyResult = True

        ' Inserts one picture field with eighteen columns matched by position. Format_Renamed is
        ' written to the Format column, and the three PictureLoaded columns tie the field to a
        ' loaded picture by company, code and printer type. The numeric positions, zooms, style
        ' and rotation are joined directly with &.
        SQLQuery = "INSERT INTO PictureField (CompanyCode, InternalRef, Label, XPos"
        SQLQuery = SQLQuery & ", YPos, ZoomX, ZoomY, Path, InfoCode, Style, Rotation, Format"
        SQLQuery = SQLQuery & ", PrintingFormat_Code"
        SQLQuery = SQLQuery & ", PictureLoaded_CompanyCode, PictureLoaded_Code, PictureLoaded_PrinterTypeCode"
        SQLQuery = SQLQuery & ", MoreInfo_CompanyCode, MoreInfo_Code)"
        SQLQuery = SQLQuery & " VALUES (" & PictureField.CompanyCode.VBtoSQL
        SQLQuery = SQLQuery & "," & PictureField.InternalRef
        SQLQuery = SQLQuery & "," & PictureField.Label.VBtoSQL
        SQLQuery = SQLQuery & "," & PictureField.XPos
        SQLQuery = SQLQuery & "," & PictureField.YPos
        SQLQuery = SQLQuery & "," & PictureField.ZoomX
        SQLQuery = SQLQuery & "," & PictureField.ZoomY
        SQLQuery = SQLQuery & "," & PictureField.Path.VBtoSQL
        SQLQuery = SQLQuery & "," & PictureField.InfoCode.VBtoSQL
        SQLQuery = SQLQuery & "," & PictureField.Style
        SQLQuery = SQLQuery & "," & PictureField.Rotation
        SQLQuery = SQLQuery & "," & PictureField.Format_Renamed
        SQLQuery = SQLQuery & "," & PictureField.PrintingFormat_Code.VBtoSQL
        SQLQuery = SQLQuery & "," & PictureField.PictureLoaded_CompanyCode.VBtoSQL
        SQLQuery = SQLQuery & "," & PictureField.PictureLoaded_Code.VBtoSQL
        SQLQuery = SQLQuery & "," & PictureField.PictureLoaded_PrinterTypeCode.VBtoSQL
        SQLQuery = SQLQuery & "," & PictureField.MoreInfo_CompanyCode.VBtoSQL
        SQLQuery = SQLQuery & "," & PictureField.MoreInfo_Code.VBtoSQL
        SQLQuery = SQLQuery & ")"


        If GCommit Then MyResult = GGlobal.MDB.BeginTransaction()
        If MyResult Then  ' Insertion Decription
            MyResult = GGlobal.MDB.ExecuteQuery(SQLQuery)
        End If
        If GCommit Then GGlobal.MDB.EndTransaction(MyResult)

        If MyResult = False Then
            GGlobal.GDI.Error.Class = "GMPrinting"
            GGlobal.GDI.Error.Method = "AddNewPictureField"
            GGlobal.GDI.Error.Info = (PictureField.CompanyCode.Value & " " & PictureField.InternalRef)
        End If

        AddNewPictureField = MyResult
    End Function
    ' --------------------------------------------------------------------------------
    ' procedure AddNewBarCodeField
    ' paramètre: BarCodeField      objet à initialiser
    '	         GCommit:       indique si le commit transaction est géré ici
    '
    ' --------------------------------------------------------------------------------
    Public Function AddNewBarCodeField(ByVal BarCodeField As GBarCodeField, ByVal GCommit As Boolean) As Boolean
        Dim MyResult As Boolean ' Valeur de retour
        Dim SQLQuery As String
        MyResult = True

        ' Inserts one bar-code field with thirteen columns matched by position with the values,
        ' keyed by CompanyCode and a caller-supplied InternalRef.
        SQLQuery = "INSERT INTO BarCodeField (CompanyCode,InternalRef,Label,XPos"
        SQLQuery = SQLQuery & ",YPos,XDim,YDim,Info,InfoCode,Style,WritingDirection,Format,PrintingFormat_Code)"
        SQLQuery = SQLQuery & " VALUES (" & BarCodeField.CompanyCode.VBtoSQL
        SQLQuery = SQLQuery & "," & BarCodeField.InternalRef
        SQLQuery = SQLQuery & "," & BarCodeField.Label.VBtoSQL
        SQLQuery = SQLQuery & "," & BarCodeField.XPos
        SQLQuery = SQLQuery & "," & BarCodeField.YPos
        SQLQuery = SQLQuery & "," & BarCodeField.XDim
        SQLQuery = SQLQuery & "," & BarCodeField.YDim
        SQLQuery = SQLQuery & "," & BarCodeField.Info.VBtoSQL
        SQLQuery = SQLQuery & "," & BarCodeField.InfoCode.VBtoSQL
        SQLQuery = SQLQuery & "," & BarCodeField.Style
        SQLQuery = SQLQuery & "," & BarCodeField.WritingDirection
        SQLQuery = SQLQuery & "," & BarCodeField.Format
        SQLQuery = SQLQuery & "," & BarCodeField.PrintingFormat_Code.VBtoSQL
        SQLQuery = SQLQuery & ")"


        If GCommit Then MyResult = GGlobal.MDB.BeginTransaction()
        If MyResult Then  ' Insertion Decription
            MyResult = GGlobal.MDB.ExecuteQuery(SQLQuery)
        End If
        If GCommit Then GGlobal.MDB.EndTransaction(MyResult)

        If MyResult = False Then
            GGlobal.GDI.Error.Class = "GMPrinting"
            GGlobal.GDI.Error.Method = "AddNewBarCodeField"
            GGlobal.GDI.Error.Info = (BarCodeField.CompanyCode.Value & " " & BarCodeField.InternalRef)
        End If

        AddNewBarCodeField = MyResult

    End Function
    ' --------------------------------------------------------------------------------
    ' procedure AddNewPrintingFormat
    ' paramètre: PrintingFormat   objet à initialiser
    '	         GCommit:           indique si le commit transaction est géré ici
    '
    ' --------------------------------------------------------------------------------
    Public Function AddNewPrintingFormat(ByVal PrintingFormat As GPrintingFormat, ByVal GCommit As Boolean) As Boolean
        Dim MyResult As Boolean ' Valeur de retour
        Dim SQLQuery As String
        MyResult = True

        ' Inserts one printing format. InsertDate and UpdateDate are taken from the object and
        ' written with DateVBtoSQL, while UpdatePrintingFormat later writes UpdateDate from the
        ' clock with DateTimeVBtoSQL.
        SQLQuery = "INSERT INTO PrintingFormat(CompanyCode,Code,Label,XDim,YDim,InsertDate,UpdateDate,"
        SQLQuery = SQLQuery & "PrinterType_Code,Support_CompanyCode,Support_Code,OPOSUsage,ExternalRef) "
        SQLQuery = SQLQuery & " VALUES (" & PrintingFormat.CompanyCode.VBtoSQL
        SQLQuery = SQLQuery & "," & PrintingFormat.Code.VBtoSQL
        SQLQuery = SQLQuery & "," & PrintingFormat.Label.VBtoSQL
        SQLQuery = SQLQuery & "," & PrintingFormat.XDim
        SQLQuery = SQLQuery & "," & PrintingFormat.YDim
        SQLQuery = SQLQuery & "," & PrintingFormat.InsertDate.DateVBtoSQL(MDB.BaseType)
        SQLQuery = SQLQuery & "," & PrintingFormat.UpdateDate.DateVBtoSQL(MDB.BaseType)
        SQLQuery = SQLQuery & "," & PrintingFormat.PrinterType_Code
        SQLQuery = SQLQuery & "," & PrintingFormat.Support_CompanyCode.VBtoSQL
        SQLQuery = SQLQuery & "," & PrintingFormat.Support_Code.VBtoSQL
        SQLQuery = SQLQuery & "," & PrintingFormat.OPOSUsage
        SQLQuery = SQLQuery & "," & PrintingFormat.ExternalRef.VBtoSQL
        SQLQuery = SQLQuery & ")"


        If GCommit Then MyResult = GGlobal.MDB.BeginTransaction()
        If MyResult Then  ' Insertion Decription
            MyResult = GGlobal.MDB.ExecuteQuery(SQLQuery)
        End If
        If GCommit Then GGlobal.MDB.EndTransaction(MyResult)

        If MyResult = False Then
            GGlobal.GDI.Error.Class = "GMPrinting"
            GGlobal.GDI.Error.Method = "AddNewPrintingFormat"
            GGlobal.GDI.Error.Info = (PrintingFormat.CompanyCode.Value & " " & PrintingFormat.Code.Value)
        End If

        AddNewPrintingFormat = MyResult
    End Function


    ' --------------------------------------------------------------------------------
    ' procedure AddNewPrintingFormatBackground
    ' paramètre: PrintingFormat        objet à initialiser
    '            Background
    '	         GCommit:           indique si le commit transaction est géré ici
    '
    ' --------------------------------------------------------------------------------
    Public Function AddNewPrintingFormatBackground(ByVal PrintingFormat As GPrintingFormat, ByVal Background As GBackground, ByVal GCommit As Boolean) As Boolean
        Dim MyResult As Boolean ' Valeur de retour
        Dim SQLQuery As String
        MyResult = True

        ' le champ LineNumber n'existe pas pour ce cas
        ' car c'est une table de correspondance
        SQLQuery = " INSERT INTO PrintingFormatbackground "
        SQLQuery = SQLQuery & " (CompanyCode, PrintingFormat_Code, "
        SQLQuery = SQLQuery & " Background_Printer, Background_CompanyCode, Background_Code) "
        SQLQuery = SQLQuery & " VALUES (" & PrintingFormat.CompanyCode.VBtoSQL
        SQLQuery = SQLQuery & ", " & PrintingFormat.Code.VBtoSQL
        SQLQuery = SQLQuery & ", " & Background.PrinterType_Code
        SQLQuery = SQLQuery & ", " & Background.CompanyCode.VBtoSQL
        SQLQuery = SQLQuery & ", " & Background.Code.VBtoSQL
        SQLQuery = SQLQuery & ")"


        If GCommit Then MyResult = GGlobal.MDB.BeginTransaction()
        If MyResult Then  ' Insertion Decription
            MyResult = GGlobal.MDB.ExecuteQuery(SQLQuery)
        End If
        If GCommit Then GGlobal.MDB.EndTransaction(MyResult)

        If MyResult = False Then
            GGlobal.GDI.Error.Class = "GMPrinting"
            GGlobal.GDI.Error.Method = "AddNewPrintingFormatBackground"
            GGlobal.GDI.Error.Info = PrintingFormat.CompanyCode.Value & " " & PrintingFormat.Code.Value & " " & Background.Code.Value & " " & Background.PrinterType_Code
        End If

        AddNewPrintingFormatBackground = MyResult
    End Function

    ' --------------------------------------------------------------------------------
    ' procedure DeleteTextField
    ' paramètre:
    '           GCommit : indique si le commit transaction et à gérer ici
    '
    ' --------------------------------------------------------------------------------
    Public Function DeleteTextField(ByVal TextField As GTextField, ByVal GCommit As Boolean) As Boolean

        ' Deletes one text field by CompanyCode and its numeric InternalRef; InternalRef alone is
        ' not used as the key. A key that matches nothing still counts as success if the statement
        ' runs.
        Dim MyResult As Boolean
        Dim SQLQuery As String

        MyResult = True

        SQLQuery = " DELETE FROM TextField "
        SQLQuery = SQLQuery & " WHERE CompanyCode" & TextField.CompanyCode.VBtoSQLEgal
        SQLQuery = SQLQuery & " AND InternalRef=" & TextField.InternalRef

        If GCommit Then MyResult = GGlobal.MDB.BeginTransaction()
        If MyResult Then
            MyResult = GGlobal.MDB.ExecuteQuery(SQLQuery)
        End If
        If GCommit Then GGlobal.MDB.EndTransaction(MyResult)

        If MyResult = False Then
            GGlobal.GDI.Error.Class = "GMPrinting"
            GGlobal.GDI.Error.Method = "DeleteTextField"
            GGlobal.GDI.Error.Info = (TextField.CompanyCode.Value & " " & TextField.InternalRef)
        End If

        DeleteTextField = MyResult

    End Function

    ' --------------------------------------------------------------------------------
    ' procedure DeleteBarCodeField
    ' paramètre:
    '           GCommit : indique si le commit transaction et à gérer ici
    '
    ' --------------------------------------------------------------------------------
    Public Function DeleteBarCodeField(ByVal BarCodeField As GBarCodeField, ByVal GCommit As Boolean) As Boolean

        ' Same two-part delete (company, InternalRef) for one bar-code field.
        Dim MyResult As Boolean
        Dim SQLQuery As String

        MyResult = True

        SQLQuery = " DELETE FROM BarCodeField "
        SQLQuery = SQLQuery & " WHERE CompanyCode" & BarCodeField.CompanyCode.VBtoSQLEgal
        SQLQuery = SQLQuery & " AND InternalRef=" & BarCodeField.InternalRef

        If GCommit Then MyResult = GGlobal.MDB.BeginTransaction()
        If MyResult Then
            MyResult = GGlobal.MDB.ExecuteQuery(SQLQuery)
        End If
        If GCommit Then GGlobal.MDB.EndTransaction(MyResult)

        If MyResult = False Then
            GGlobal.GDI.Error.Class = "GMPrinting"
            GGlobal.GDI.Error.Method = "DeleteBarCodeField"
            GGlobal.GDI.Error.Info = (BarCodeField.CompanyCode.Value & " " & BarCodeField.InternalRef)
        End If

        DeleteBarCodeField = MyResult

    End Function
    ' --------------------------------------------------------------------------------
    ' procedure DeletePictureField
    ' paramètre:
    '           GCommit : indique si le commit transaction et à gérer ici
    '
    ' --------------------------------------------------------------------------------
    Public Function DeletePictureField(ByVal PictureField As GPictureField, ByVal GCommit As Boolean) As Boolean

        ' Same two-part delete (company, InternalRef) for one picture field.
        Dim MyResult As Boolean
        Dim SQLQuery As String

        MyResult = True

        SQLQuery = " DELETE FROM PictureField "
        SQLQuery = SQLQuery & " WHERE CompanyCode" & PictureField.CompanyCode.VBtoSQLEgal
        SQLQuery = SQLQuery & " AND InternalRef=" & PictureField.InternalRef

        If GCommit Then MyResult = GGlobal.MDB.BeginTransaction()
        If MyResult Then
            MyResult = GGlobal.MDB.ExecuteQuery(SQLQuery)
        End If
        If GCommit Then GGlobal.MDB.EndTransaction(MyResult)

        If MyResult = False Then
            GGlobal.GDI.Error.Class = "GMPrinting"
            GGlobal.GDI.Error.Method = "DeletePictureField"
            GGlobal.GDI.Error.Info = (PictureField.CompanyCode.Value & " " & PictureField.InternalRef)
        End If

        DeletePictureField = MyResult

    End Function

    ' --------------------------------------------------------------------------------
    ' procedure DeletePrintingFormat
    ' paramètre:
    '           GCommit : indique si le commit transaction et à gérer ici
    '
    ' --------------------------------------------------------------------------------
    Public Function DeletePrintingFormat(ByVal PrintingFormat As GPrintingFormat, ByVal GCommit As Boolean) As Boolean
        ' Deletes a printing format together with its text, picture and bar-code fields. The child
        ' rows go first and the PrintingFormat row last, and each step runs only if the one before
        ' it succeeded. Links in PrintingFormatBackground are not touched here;
        ' DeleteAllPrintingFormatBackground removes those.
        Dim MyResult As Boolean
        Dim SQLQuery As String

        MyResult = True

        If GCommit Then MyResult = GGlobal.MDB.BeginTransaction()
        If MyResult Then
            SQLQuery = " DELETE FROM TextField "
            SQLQuery = SQLQuery & " WHERE CompanyCode" & PrintingFormat.CompanyCode.VBtoSQLEgal
            SQLQuery = SQLQuery & " AND PrintingFormat_Code" & PrintingFormat.Code.VBtoSQLEgal
            MyResult = GGlobal.MDB.ExecuteQuery(SQLQuery)
        End If
        If MyResult Then
            SQLQuery = " DELETE FROM PictureField "
            SQLQuery = SQLQuery & " WHERE CompanyCode" & PrintingFormat.CompanyCode.VBtoSQLEgal
            SQLQuery = SQLQuery & " AND PrintingFormat_Code" & PrintingFormat.Code.VBtoSQLEgal
            MyResult = GGlobal.MDB.ExecuteQuery(SQLQuery)
        End If
        If MyResult Then
            SQLQuery = " DELETE FROM BarCodeField "
            SQLQuery = SQLQuery & " WHERE CompanyCode" & PrintingFormat.CompanyCode.VBtoSQLEgal
            SQLQuery = SQLQuery & " AND PrintingFormat_Code" & PrintingFormat.Code.VBtoSQLEgal
            MyResult = GGlobal.MDB.ExecuteQuery(SQLQuery)
        End If
        If MyResult Then
            SQLQuery = " DELETE FROM PrintingFormat "
            SQLQuery = SQLQuery & " WHERE CompanyCode" & PrintingFormat.CompanyCode.VBtoSQLEgal
            SQLQuery = SQLQuery & " AND Code" & PrintingFormat.Code.VBtoSQLEgal
            MyResult = GGlobal.MDB.ExecuteQuery(SQLQuery)
        End If
        ' EndTransaction receives the combined outcome of all four deletes, so with GCommit True
        ' they end as one unit.
        If GCommit Then GGlobal.MDB.EndTransaction(MyResult)


        If MyResult = False Then
            GGlobal.GDI.Error.Class = "GMPrinting"
            GGlobal.GDI.Error.Method = "DeletePrintingFormat"
            GGlobal.GDI.Error.Info = (PrintingFormat.CompanyCode.Value & " " & PrintingFormat.Code.Value)
        End If

        DeletePrintingFormat = MyResult

    End Function

    ' --------------------------------------------------------------------------------
    ' fonction CountAllBackground
    '
    ' paramètre    :
    '
    ' valeur retour: VRAI
    '
    ' Description: compte le nombre de background associés au format imprimable
    '
    ' --------------------------------------------------------------------------------
    Public Function CountAllBackground(ByVal PrintingFormat As GPrintingFormat, ByRef Nbr As Integer) As Boolean

        ' Nbr receives the number of rows ExecuteQueryWithResult reports; the rows themselves are
        ' never read. Only link rows whose Background_Printer equals the format's printer type are
        ' counted. Example: links of printer types 2 and 3 on a format of type 2 give Nbr = 1.
        Dim MyResult As Boolean ' valeur de retour de la fonction
        Dim Result As GBasic.GMDBResultSet = Nothing
        Dim SQLQuery As String

        MyResult = True

        SQLQuery = " SELECT * FROM PrintingFormatBackground "
        SQLQuery = SQLQuery & " WHERE CompanyCode" & PrintingFormat.CompanyCode.VBtoSQLEgal
        SQLQuery = SQLQuery & " AND PrintingFormat_Code" & PrintingFormat.Code.VBtoSQLEgal
        SQLQuery = SQLQuery & " AND Background_Printer=" & PrintingFormat.PrinterType_Code
        MyResult = GGlobal.MDB.ExecuteQueryWithResult(SQLQuery, Result, Nbr)

        If MyResult = False Then
            GGlobal.GDI.Error.Class = "GMPrinting"
            GGlobal.GDI.Error.Method = "CountAllBackground"
            GGlobal.GDI.Error.Info = (PrintingFormat.CompanyCode.Value & " " & PrintingFormat.Code.Value)
        End If

        ' The result set exists only to produce the count, so it is closed at once.
        If Result IsNot Nothing Then Result.Close()

        CountAllBackground = MyResult

    End Function

    ' --------------------------------------------------------------------------------
    ' Procedure CountAllTextField
    '
    ' paramètre    :
    '
    ' valeur retour: VRAI
    '
    ' Description: compte le nombre de champs associés au format imprimable
    '
    ' --------------------------------------------------------------------------------
    Public Function CountAllTextField(ByVal PrintingFormat As GPrintingFormat, ByRef Nbr As Integer) As Boolean
        ' Counts the text fields of a printing format through the row count of a SELECT *, with
        ' the same filter DeleteAllTextField uses.
        Dim MyResult As Boolean ' valeur de retour de la fonction
        Dim Result As GBasic.GMDBResultSet = Nothing
        Dim SQLQuery As String

        MyResult = True

        SQLQuery = " SELECT * FROM TextField "
        SQLQuery = SQLQuery & " WHERE PrintingFormat_Code" & PrintingFormat.Code.VBtoSQLEgal
        SQLQuery = SQLQuery & " AND CompanyCode" & PrintingFormat.CompanyCode.VBtoSQLEgal
        MyResult = GGlobal.MDB.ExecuteQueryWithResult(SQLQuery, Result, Nbr)

        If MyResult = False Then
            GGlobal.GDI.Error.Class = "GMPrinting"
            GGlobal.GDI.Error.Method = "CountAllTextField"
            GGlobal.GDI.Error.Info = (PrintingFormat.CompanyCode.Value & " " & PrintingFormat.Code.Value)
        End If


        If Result IsNot Nothing Then Result.Close()

        CountAllTextField = MyResult

    End Function

    ' --------------------------------------------------------------------------------
    ' Procedure CountAllBarCodeField
    '
    ' paramètre    :
    '
    ' valeur retour: VRAI
    '
    ' Description: compte le nombre de champs associés au format imprimable
    '
    ' --------------------------------------------------------------------------------
    Public Function CountAllBarCodeField(ByVal PrintingFormat As GPrintingFormat, ByRef Nbr As Integer) As Boolean
        ' Counts the bar-code fields of a printing format in the same way, with the filter
        ' DeleteAllBarCodeField uses.
        Dim MyResult As Boolean ' valeur de retour de la fonction
        Dim Result As GBasic.GMDBResultSet = Nothing
        Dim SQLQuery As String

        MyResult = True

        SQLQuery = " SELECT * FROM BarCodeField "
        SQLQuery = SQLQuery & " WHERE PrintingFormat_Code" & PrintingFormat.Code.VBtoSQLEgal
        SQLQuery = SQLQuery & " AND CompanyCode" & PrintingFormat.CompanyCode.VBtoSQLEgal
        MyResult = GGlobal.MDB.ExecuteQueryWithResult(SQLQuery, Result, Nbr)

        If MyResult = False Then
            GGlobal.GDI.Error.Class = "GMPrinting"
            GGlobal.GDI.Error.Method = "CountAllBarCodeField"
            GGlobal.GDI.Error.Info = (PrintingFormat.CompanyCode.Value & " " & PrintingFormat.Code.Value)
        End If


        If Result IsNot Nothing Then Result.Close()

        CountAllBarCodeField = MyResult

    End Function

    ' --------------------------------------------------------------------------------
    ' fonction DeleteAllPrintingFormatBackground
    '
    ' paramètre    :
    '
    ' valeur retour: VRAI
    '
    ' Description: Supprime les backgrounds associés au format imprimable
    '
    ' --------------------------------------------------------------------------------
    Public Function DeleteAllPrintingFormatBackground(ByVal PrintingFormat As GPrintingFormat, ByVal GCommit As Boolean) As Boolean

        ' Removes every background link of the format whatever its printer type, unlike
        ' CountAllBackground, which counts only the format's own printer type. In the example with
        ' links of types 2 and 3, the count gives 1 but this delete removes both.
        Dim MyResult As Boolean
        Dim SQLQuery As String

        MyResult = True

        SQLQuery = " DELETE FROM PrintingFormatBackground"
        SQLQuery = SQLQuery & " WHERE CompanyCode" & PrintingFormat.CompanyCode.VBtoSQLEgal
        SQLQuery = SQLQuery & " AND PrintingFormat_Code" & PrintingFormat.Code.VBtoSQLEgal

        If GCommit Then MyResult = GGlobal.MDB.BeginTransaction()
        If MyResult Then
            MyResult = GGlobal.MDB.ExecuteQuery(SQLQuery)
        End If
        If GCommit Then GGlobal.MDB.EndTransaction(MyResult)

        If MyResult = False Then
            GGlobal.GDI.Error.Class = "GMPrinting"
            GGlobal.GDI.Error.Method = "DeleteAllPrintingFormatBackground"
            GGlobal.GDI.Error.Info = (PrintingFormat.CompanyCode.Value & " " & PrintingFormat.Code.Value)
        End If

        DeleteAllPrintingFormatBackground = MyResult

    End Function

    ' --------------------------------------------------------------------------------
    ' fonction DeleteAllTextField
    '
    ' paramètre    :
    '
    ' valeur retour: VRAI
    '
    ' Description: Supprime les champs associés au format imprimable
    '
    ' --------------------------------------------------------------------------------
    Public Function DeleteAllTextField(ByVal PrintingFormat As GPrintingFormat, ByVal GCommit As Boolean) As Boolean
        ' Deletes all text fields of one format without touching the format row; this is the first
        ' step of DeletePrintingFormat on its own.
        Dim MyResult As Boolean
        Dim SQLQuery As String

        MyResult = True

        SQLQuery = " DELETE FROM TextField"
        SQLQuery = SQLQuery & " WHERE CompanyCode" & PrintingFormat.CompanyCode.VBtoSQLEgal
        SQLQuery = SQLQuery & " AND PrintingFormat_Code" & PrintingFormat.Code.VBtoSQLEgal

        If GCommit Then MyResult = GGlobal.MDB.BeginTransaction()
        If MyResult Then
            MyResult = GGlobal.MDB.ExecuteQuery(SQLQuery)
        End If
        If GCommit Then GGlobal.MDB.EndTransaction(MyResult)

        If MyResult = False Then
            GGlobal.GDI.Error.Class = "GMPrinting"
            GGlobal.GDI.Error.Method = "DeleteAllTextField"
            GGlobal.GDI.Error.Info = (PrintingFormat.CompanyCode.Value & " " & PrintingFormat.Code.Value)
        End If

        DeleteAllTextField = MyResult

    End Function
    ' --------------------------------------------------------------------------------
    ' fonction DeleteAllBarCodeField
    '
    ' paramètre    :
    '
    ' valeur retour: VRAI
    '
    ' Description: Supprime les champs associés au format imprimable
    '
    ' --------------------------------------------------------------------------------
    Public Function DeleteAllBarCodeField(ByVal PrintingFormat As GPrintingFormat, ByVal GCommit As Boolean) As Boolean
        ' Deletes all bar-code fields of one format, leaving the format and its other fields in
        ' place.
        Dim MyResult As Boolean
        Dim SQLQuery As String

        MyResult = True

        SQLQuery = " DELETE FROM BarCodeField"
        SQLQuery = SQLQuery & " WHERE CompanyCode" & PrintingFormat.CompanyCode.VBtoSQLEgal
        SQLQuery = SQLQuery & " AND PrintingFormat_Code" & PrintingFormat.Code.VBtoSQLEgal

        If GCommit Then MyResult = GGlobal.MDB.BeginTransaction()
        If MyResult Then
            MyResult = GGlobal.MDB.ExecuteQuery(SQLQuery)
        End If
        If GCommit Then GGlobal.MDB.EndTransaction(MyResult)

        If MyResult = False Then
            GGlobal.GDI.Error.Class = "GMPrinting"
            GGlobal.GDI.Error.Method = "DeleteAllBarCodeField"
            GGlobal.GDI.Error.Info = (PrintingFormat.CompanyCode.Value & " " & PrintingFormat.Code.Value)
        End If

        DeleteAllBarCodeField = MyResult

    End Function

    ' --------------------------------------------------------------------------------
    ' fonction DeleteAllPictureField
    '
    ' paramètre    :
    '
    ' valeur retour: VRAI
    '
    ' Description: Supprime les champs associés au format imprimable
    '
    ' --------------------------------------------------------------------------------
    Public Function DeleteAllPictureField(ByVal PrintingFormat As GPrintingFormat, ByVal GCommit As Boolean) As Boolean
        ' Deletes all picture fields of one format, leaving the format and its other fields in
        ' place.
        Dim MyResult As Boolean
        Dim SQLQuery As String

        MyResult = True

        SQLQuery = "DELETE FROM PictureField"
        SQLQuery = SQLQuery & " WHERE CompanyCode" & PrintingFormat.CompanyCode.VBtoSQLEgal
        SQLQuery = SQLQuery & " AND PrintingFormat_Code" & PrintingFormat.Code.VBtoSQLEgal

        If GCommit Then MyResult = GGlobal.MDB.BeginTransaction()
        If MyResult Then
            MyResult = GGlobal.MDB.ExecuteQuery(SQLQuery)
        End If
        If GCommit Then GGlobal.MDB.EndTransaction(MyResult)

        If MyResult = False Then
            GGlobal.GDI.Error.Class = "GMPrinting"
            GGlobal.GDI.Error.Method = "DeleteAllPictureField"
            GGlobal.GDI.Error.Info = (PrintingFormat.CompanyCode.Value & " " & PrintingFormat.Code.Value)
        End If

        DeleteAllPictureField = MyResult

    End Function


    ' --------------------------------------------------------------------------------
    ' fonction DeleteAdvert
    ' Description : propose à la suppression un advert
    '             + supprime les périodes de message du Advert
    ' --------------------------------------------------------------------------------
    Public Function DeleteAdvert(ByVal Advert As GAdvert, ByVal GCommit As Boolean) As Boolean

        ' Deletes an advert's periods first and then the advert itself, both keyed by company and
        ' advert code. If the period delete fails, the advert delete is skipped, and with GCommit
        ' True both statements end together.
        Dim MyResult As Boolean
        Dim SQLQuery As String

        MyResult = True

        SQLQuery = " DELETE FROM AdvertPeriod "
        SQLQuery = SQLQuery & " WHERE CompanyCode" & Advert.CompanyCode.VBtoSQLEgal
        SQLQuery = SQLQuery & " AND Advert_Code" & Advert.Code.VBtoSQLEgal

        If GCommit Then
            MyResult = GGlobal.MDB.BeginTransaction()
        End If
        If MyResult Then
            MyResult = GGlobal.MDB.ExecuteQuery(SQLQuery)
        End If

        SQLQuery = " DELETE FROM Advert "
        SQLQuery = SQLQuery & " WHERE CompanyCode" & Advert.CompanyCode.VBtoSQLEgal
        SQLQuery = SQLQuery & " AND Code" & Advert.Code.VBtoSQLEgal

        If MyResult Then
            MyResult = GGlobal.MDB.ExecuteQuery(SQLQuery)
        End If

        If GCommit Then
            GGlobal.MDB.EndTransaction(MyResult)
        End If

        If MyResult = False Then
            GGlobal.GDI.Error.Class = "GMPrinting"
            GGlobal.GDI.Error.Method = "DeleteAdvert"
            GGlobal.GDI.Error.Info = (Advert.CompanyCode.Value & " " & Advert.Code.Value)
        End If

        DeleteAdvert = MyResult

    End Function

    ' --------------------------------------------------------------------------------
    ' fonction DeleteAllAdvertPeriod
    ' Description : propose à la suppression toutes les périodes d'un Advert
    ' --------------------------------------------------------------------------------
    Public Function DeleteAllAdvertPeriod(ByVal Advert As GAdvert, ByVal GCommit As Boolean) As Boolean

        ' Removes every period of an advert and keeps the Advert row, so the advert stays and
        ' FindAdvertMessage will then find no message for it.
        Dim MyResult As Boolean
        Dim SQLQuery As String

        MyResult = True

        SQLQuery = " DELETE FROM AdvertPeriod "
        SQLQuery = SQLQuery & " WHERE CompanyCode" & Advert.CompanyCode.VBtoSQLEgal
        SQLQuery = SQLQuery & " AND Advert_Code" & Advert.Code.VBtoSQLEgal

        If GCommit Then MyResult = GGlobal.MDB.BeginTransaction()
        If MyResult Then
            MyResult = GGlobal.MDB.ExecuteQuery(SQLQuery)
        End If
        If GCommit Then GGlobal.MDB.EndTransaction(MyResult)

        If MyResult = False Then
            GGlobal.GDI.Error.Class = "GMPrinting"
            GGlobal.GDI.Error.Method = "DeleteAllAdvertPeriod"
            GGlobal.GDI.Error.Info = (Advert.CompanyCode.Value & " " & Advert.Code.Value)
        End If

        DeleteAllAdvertPeriod = MyResult

    End Function

    ' --------------------------------------------------------------------------------
    ' fonction DeleteBackground
    '
    ' paramètre    :
    '
    ' valeur retour: VRAI
    '
    ' --------------------------------------------------------------------------------
    Public Function DeleteBackground(ByVal Background As GBackground, ByVal GCommit As Boolean) As Boolean

        ' Deletes one background by its three-part key. Link rows in PrintingFormatBackground that
        ' point to it are not removed here.
        Dim MyResult As Boolean
        Dim SQLQuery As String

        MyResult = True

        SQLQuery = " DELETE FROM Background "
        SQLQuery = SQLQuery & " WHERE (CompanyCode" & Background.CompanyCode.VBtoSQLEgal
        SQLQuery = SQLQuery & " AND PrinterType_Code = " & Background.PrinterType_Code
        SQLQuery = SQLQuery & " AND Code" & Background.Code.VBtoSQLEgal
        SQLQuery = SQLQuery & ")"

        If GCommit Then MyResult = GGlobal.MDB.BeginTransaction()
        If MyResult Then
            MyResult = GGlobal.MDB.ExecuteQuery(SQLQuery)
        End If
        If GCommit Then GGlobal.MDB.EndTransaction(MyResult)

        If MyResult = False Then
            GGlobal.GDI.Error.Class = "GMPrinting"
            GGlobal.GDI.Error.Method = "DeleteBackground"
            GGlobal.GDI.Error.Info = Background.CompanyCode.Value & " " & Background.PrinterType_Code & " " & Background.Code.Value
        End If

        DeleteBackground = MyResult

    End Function

    ''' <summary>
    ''' Deletes one loaded picture by the same three-part key as a background (company, printer
    ''' type, code).
    ''' </summary>
    Public Function DeletePictureLoaded(ByVal PictureLoaded As GPictureLoaded, ByVal GCommit As Boolean) As Boolean
        Dim MyResult As Boolean
        Dim SQLQuery As String
        MyResult = True

        SQLQuery = " DELETE FROM PictureLoaded "
        SQLQuery = SQLQuery & " WHERE (CompanyCode" & PictureLoaded.CompanyCode.VBtoSQLEgal
        SQLQuery = SQLQuery & " AND PrinterType_Code = " & PictureLoaded.PrinterType_Code
        SQLQuery = SQLQuery & " AND Code" & PictureLoaded.Code.VBtoSQLEgal
        SQLQuery = SQLQuery & ")"

        If GCommit Then MyResult = GGlobal.MDB.BeginTransaction()
        If MyResult Then
            MyResult = GGlobal.MDB.ExecuteQuery(SQLQuery)
        End If
        If GCommit Then GGlobal.MDB.EndTransaction(MyResult)

        If MyResult = False Then
            GGlobal.GDI.Error.Class = "GMPrinting"
            GGlobal.GDI.Error.Method = "DeletePictureLoaded"
            GGlobal.GDI.Error.Info = PictureLoaded.CompanyCode.Value & " " & PictureLoaded.PrinterType_Code & " " & PictureLoaded.Code.Value
        End If

        DeletePictureLoaded = MyResult

    End Function

    ' --------------------------------------------------------------------------------
    ' fonction     : DeleteSupport
    '
    ' --------------------------------------------------------------------------------
    Public Function DeleteSupport(ByVal Support As GSupport, ByVal GCommit As Boolean) As Boolean
        ' Deletes one support by company and code; other rows are not touched.
        Dim MyResult As Boolean
        Dim SQLQuery As String

        MyResult = True

        SQLQuery = " DELETE FROM Support "
        SQLQuery = SQLQuery & " WHERE CompanyCode" & Support.CompanyCode.VBtoSQLEgal
        SQLQuery = SQLQuery & " AND Code" & Support.Code.VBtoSQLEgal

        If GCommit Then MyResult = GGlobal.MDB.BeginTransaction()
        If MyResult Then
            MyResult = GGlobal.MDB.ExecuteQuery(SQLQuery)
        End If
        If GCommit Then GGlobal.MDB.EndTransaction(MyResult)

        If MyResult = False Then
            GGlobal.GDI.Error.Class = "GMPrinting"
            GGlobal.GDI.Error.Method = "DeleteSupport"
            GGlobal.GDI.Error.Info = (Support.CompanyCode.Value & " " & Support.Code.Value)
        End If

        DeleteSupport = MyResult

    End Function

    ' --------------------------------------------------------------------------------
    ' fonction DeletePrinterType
    '
    ' paramètre    :
    '
    ' valeur retour: VRAI
    '
    ' --------------------------------------------------------------------------------
    Public Function DeletePrinterType(ByVal PrinterType As GPrinterType, ByVal GCommit As Boolean) As Boolean
        ' Deletes a printer type by its numeric code only. Backgrounds, loaded pictures and
        ' printing formats that carry that code are left as they are.
        Dim MyResult As Boolean
        Dim SQLQuery As String

        MyResult = True

        SQLQuery = " DELETE FROM PrinterType "
        SQLQuery = SQLQuery & " WHERE Code=" & PrinterType.Code
        If GCommit Then MyResult = GGlobal.MDB.BeginTransaction()
        If MyResult Then
            MyResult = GGlobal.MDB.ExecuteQuery(SQLQuery)
        End If
        If GCommit Then GGlobal.MDB.EndTransaction(MyResult)

        If MyResult = False Then
            GGlobal.GDI.Error.Class = "GMPrinting"
            GGlobal.GDI.Error.Method = "DeletePrinterType"
            GGlobal.GDI.Error.Info = (PrinterType.Code)
        End If

        DeletePrinterType = MyResult

    End Function

    ' --------------------------------------------------------------------------------
    ' procedure UpdateTextField
    '	    GCommit:       indique si le commit transaction et à gérer ici
    '
    ' --------------------------------------------------------------------------------
    Public Function UpdateTextField(ByVal TextField As GTextField, ByVal GCommit As Boolean) As Boolean


        ' Rewrites every column of a text field except its key (CompanyCode, InternalRef), so the
        ' object must be fully loaded: any member left at its default overwrites the stored value.
        ' PrintingFormat_Code is in the SET list, so this can also move the field to another
        ' format of the same company.
        Dim MyResult As Boolean

        MyResult = True

        Dim SQLQuery As String
        SQLQuery = " UPDATE TextField SET "
        SQLQuery = SQLQuery & " Label =" & TextField.Label.VBtoSQL
        SQLQuery = SQLQuery & ", XPos =" & New GBasic.GBDouble(TextField.XPos).VBtoSQL
        SQLQuery = SQLQuery & ", YPos =" & New GBasic.GBDouble(TextField.YPos).VBtoSQL
        SQLQuery = SQLQuery & ", XDim =" & New GBasic.GBDouble(TextField.XDim).VBtoSQL
        SQLQuery = SQLQuery & ", YDim =" & New GBasic.GBDouble(TextField.YDim).VBtoSQL

        ' un champ est un rect, il définit donc FrameWidth et FrameHeight
        ' FrameWidth et FrameHeight sont en Metrics

        SQLQuery = SQLQuery & ", FrameWidth =" & New GBasic.GBDouble(TextField.FrameWidth).VBtoSQL
        SQLQuery = SQLQuery & ", FrameHeight =" & New GBasic.GBDouble(TextField.FrameHeight).VBtoSQL
        SQLQuery = SQLQuery & ", Alignment =" & CInt(TextField.Alignment).ToString
        SQLQuery = SQLQuery & ", LineAlignment =" & CInt(TextField.LineAlignment).ToString
        SQLQuery = SQLQuery & ", Info = " & TextField.Info.VBtoSQL
        SQLQuery = SQLQuery & ", InfoType = " & TextField.InfoType
        SQLQuery = SQLQuery & ", TicketInfoType = " & TextField.TicketInfoType
        SQLQuery = SQLQuery & ", InfoCode = " & CInt(TextField.InfoCode).ToString
        SQLQuery = SQLQuery & ", FirstChar = " & TextField.FirstChar
        SQLQuery = SQLQuery & ", NumberOfChar = " & TextField.NumberOfChar
        SQLQuery = SQLQuery & ", DisplayFormat = " & TextField.DisplayFormat
        SQLQuery = SQLQuery & ", BackColor = " & TextField.BackColor
        SQLQuery = SQLQuery & ", TextColor = " & TextField.TextColor
        SQLQuery = SQLQuery & ", WritingDirection = " & TextField.WritingDirection
        SQLQuery = SQLQuery & ", Style = " & TextField.Style
        SQLQuery = SQLQuery & ", Font = " & TextField.Font.VBtoSQL
        SQLQuery = SQLQuery & ", ULCase = " & TextField.ULCase
        SQLQuery = SQLQuery & ", PrintingFormat_Code = " & TextField.PrintingFormat_Code.VBtoSQL
        SQLQuery = SQLQuery & ", AutoIncr = " & TextField.AutoIncr
        SQLQuery = SQLQuery & ", Editable = " & TextField.Editable.VBtoSQL(MDB.BaseType)
        SQLQuery = SQLQuery & ", MoreInfo_CompanyCode = " & TextField.MoreInfo_CompanyCode.VBtoSQL
        SQLQuery = SQLQuery & ", MoreInfo_Code = " & TextField.MoreInfo_Code.VBtoSQL
        SQLQuery = SQLQuery & ", Advert_CompanyCode = " & TextField.Advert_CompanyCode.VBtoSQL
        SQLQuery = SQLQuery & ", Advert_Code = " & TextField.Advert_Code.VBtoSQL
        SQLQuery = SQLQuery & ", Ticket_CompanyCode = " & TextField.Ticket_CompanyCode.VBtoSQL
        SQLQuery = SQLQuery & ", Ticket_Code = " & TextField.Ticket_Code.VBtoSQL
        SQLQuery = SQLQuery & ", Ticket_MinUnit = " & TextField.Ticket_MinUnit.VBtoSQL

        ' The parentheses group the key conditions; the WHERE clause matches at most the one field
        ' with this company and InternalRef.
        SQLQuery = SQLQuery & " WHERE (CompanyCode" & TextField.CompanyCode.VBtoSQLEgal
        SQLQuery = SQLQuery & " AND InternalRef=" & TextField.InternalRef
        SQLQuery = SQLQuery & ")"


        If GCommit Then MyResult = GGlobal.MDB.BeginTransaction()
        If MyResult Then ' l'If MyResult est la condition qui permet de passer à la transaction
            MyResult = GGlobal.MDB.ExecuteQuery(SQLQuery)
        End If
        If GCommit Then GGlobal.MDB.EndTransaction(MyResult)

        If MyResult = False Then
            GGlobal.GDI.Error.Class = "GMPrinting"
            GGlobal.GDI.Error.Method = "UpdateTextField"
            GGlobal.GDI.Error.Info = (TextField.CompanyCode.Value & " " & TextField.InternalRef)
        End If

        UpdateTextField = MyResult

    End Function
    ' --------------------------------------------------------------------------------
    ' procedure UpdatePictureField
    '	    GCommit:       indique si le commit transaction et à gérer ici
    '
    ' --------------------------------------------------------------------------------
    Public Function UpdatePictureField(ByVal PictureField As GPictureField, ByVal GCommit As Boolean) As Boolean
        ' Rewrites all non-key columns of a picture field, including its PictureLoaded link. The
        ' key is CompanyCode plus InternalRef. Numeric values are joined directly as in
        ' AddNewPictureField.
        Dim MyResult As Boolean

        MyResult = True

        Dim SQLQuery As String
        SQLQuery = " UPDATE PictureField SET"
        SQLQuery = SQLQuery & " Label = " & PictureField.Label.VBtoSQL
        SQLQuery = SQLQuery & ", XPos = " & PictureField.XPos
        SQLQuery = SQLQuery & ", YPos = " & PictureField.YPos
        SQLQuery = SQLQuery & ", ZoomX =" & PictureField.ZoomX
        SQLQuery = SQLQuery & ", ZoomY =" & PictureField.ZoomY
        SQLQuery = SQLQuery & ", Path = " & PictureField.Path.VBtoSQL
        SQLQuery = SQLQuery & ", InfoCode = " & PictureField.InfoCode.VBtoSQL
        SQLQuery = SQLQuery & ", Style = " & PictureField.Style
        SQLQuery = SQLQuery & ", Rotation = " & PictureField.Rotation
        SQLQuery = SQLQuery & ", Format = " & PictureField.Format_Renamed
        SQLQuery = SQLQuery & ", PrintingFormat_Code = " & PictureField.PrintingFormat_Code.VBtoSQL
        SQLQuery = SQLQuery & ", PictureLoaded_CompanyCode = " & PictureField.PictureLoaded_CompanyCode.VBtoSQL
        SQLQuery = SQLQuery & ", PictureLoaded_Code = " & PictureField.PictureLoaded_Code.VBtoSQL
        SQLQuery = SQLQuery & ", PictureLoaded_PrinterTypeCode = " & PictureField.PictureLoaded_PrinterTypeCode.VBtoSQL
        SQLQuery = SQLQuery & ", MoreInfo_CompanyCode = " & PictureField.MoreInfo_CompanyCode.VBtoSQL
        SQLQuery = SQLQuery & ", MoreInfo_Code = " & PictureField.MoreInfo_Code.VBtoSQL


        SQLQuery = SQLQuery & " WHERE (CompanyCode" & PictureField.CompanyCode.VBtoSQLEgal
        SQLQuery = SQLQuery & " AND InternalRef=" & PictureField.InternalRef
        SQLQuery = SQLQuery & ")"

        If GCommit Then MyResult = GGlobal.MDB.BeginTransaction()
        If MyResult Then ' l'If MyResult est la condition qui permet de passer à la transaction
            MyResult = GGlobal.MDB.ExecuteQuery(SQLQuery)
        End If
        If GCommit Then GGlobal.MDB.EndTransaction(MyResult)

        If MyResult = False Then
            GGlobal.GDI.Error.Class = "GMPrinting"
            GGlobal.GDI.Error.Method = "UpdatePictureField"
            GGlobal.GDI.Error.Info = (PictureField.CompanyCode.Value & " " & PictureField.InternalRef)
        End If

        UpdatePictureField = MyResult

    End Function
    ' --------------------------------------------------------------------------------
    ' procedure UpdateBarCodeField
    '	    GCommit:       indique si le commit transaction et à gérer ici
    '
    ' --------------------------------------------------------------------------------
    Public Function UpdateBarCodeField(ByVal BarCodeField As GBarCodeField, ByVal GCommit As Boolean) As Boolean
        ' Rewrites all non-key columns of a bar-code field; the same thirteen columns as the
        ' insert, less the two key columns.
        Dim MyResult As Boolean
        Dim SQLQuery As String


        MyResult = True

        SQLQuery = " UPDATE BarCodeField SET"
        SQLQuery = SQLQuery & " Label = " & BarCodeField.Label.VBtoSQL
        SQLQuery = SQLQuery & ", XPos = " & BarCodeField.XPos
        SQLQuery = SQLQuery & ", YPos = " & BarCodeField.YPos
        SQLQuery = SQLQuery & ", XDim =" & BarCodeField.XDim
        SQLQuery = SQLQuery & ", YDim =" & BarCodeField.YDim

        SQLQuery = SQLQuery & ", Info = " & BarCodeField.Info.VBtoSQL
        SQLQuery = SQLQuery & ", InfoCode = " & BarCodeField.InfoCode.VBtoSQL
        SQLQuery = SQLQuery & ", Style = " & BarCodeField.Style
        SQLQuery = SQLQuery & ", WritingDirection = " & BarCodeField.WritingDirection
        SQLQuery = SQLQuery & ", Format = " & BarCodeField.Format
        SQLQuery = SQLQuery & ", PrintingFormat_Code = " & BarCodeField.PrintingFormat_Code.VBtoSQL

        SQLQuery = SQLQuery & " WHERE (CompanyCode" & BarCodeField.CompanyCode.VBtoSQLEgal
        SQLQuery = SQLQuery & " AND InternalRef = " & BarCodeField.InternalRef
        SQLQuery = SQLQuery & ")"

        If GCommit Then MyResult = GGlobal.MDB.BeginTransaction()
        If MyResult Then ' l'If MyResult est la condition qui permet de passer à la transaction
            MyResult = GGlobal.MDB.ExecuteQuery(SQLQuery)
        End If
        If GCommit Then GGlobal.MDB.EndTransaction(MyResult)

        If MyResult = False Then
            GGlobal.GDI.Error.Class = "GMPrinting"
            GGlobal.GDI.Error.Method = "UpdateBarCodeField"
            GGlobal.GDI.Error.Info = (BarCodeField.CompanyCode.Value & " " & BarCodeField.InternalRef)
        End If

        UpdateBarCodeField = MyResult

    End Function

    ' --------------------------------------------------------------------------------
    ' procedure AddNewAdvert
    '	    GCommit:       indique si le commit transaction est géré ici
    '
    ' --------------------------------------------------------------------------------
    Public Function AddNewAdvert(ByVal Advert As GAdvert, ByVal GCommit As Boolean) As Boolean
        ' Inserts one advert with four columns; its periods and messages are added separately
        ' through AddNewAdvertPeriod.
        Dim MyResult As Boolean ' Valeur de retour
        Dim SQLQuery As String
        MyResult = True


        SQLQuery = " INSERT INTO Advert (CompanyCode,Code,Label,ExternalRef)"
        SQLQuery = SQLQuery & " VALUES (" & Advert.CompanyCode.VBtoSQL
        SQLQuery = SQLQuery & "," & Advert.Code.VBtoSQL
        SQLQuery = SQLQuery & "," & Advert.Label.VBtoSQL
        SQLQuery = SQLQuery & "," & Advert.ExternalRef.VBtoSQL
        SQLQuery = SQLQuery & ")"

        If GCommit Then MyResult = GGlobal.MDB.BeginTransaction()

        If MyResult Then
            MyResult = GGlobal.MDB.ExecuteQuery(SQLQuery)
        End If

        If GCommit Then GGlobal.MDB.EndTransaction(MyResult)

        If MyResult = False Then
            GGlobal.GDI.Error.Class = "GMPrinting"
            GGlobal.GDI.Error.Method = "AddNewAdvert"
            GGlobal.GDI.Error.Info = (Advert.CompanyCode.Value & " " & Advert.Code.Value)
        End If

        AddNewAdvert = MyResult

    End Function

    ' --------------------------------------------------------------------------------
    ' procedure AddNewAdvertPeriod
    '	    GCommit:       indique si le commit transaction est géré ici
    '
    ' --------------------------------------------------------------------------------
    Public Function AddNewAdvertPeriod(ByVal Advert As GAdvert, ByVal StartDate As GBasic.GBDate, ByVal Message As GBasic.GBString, ByVal GCommit As Boolean) As Boolean
        ' Adds a dated message to an advert. The row key InternalRef is generated here by
        ' GB.InternalRef() before the insert and joined as a Double. StartDate is written with
        ' DateVBtoSQL, and FindAdvertMessage later compares it with the date it is asked about.
        Dim MyResult As Boolean ' Valeur de retour
        Dim SQLQuery As String
        Dim NewInternalRef As Double ' InternalRef

        NewInternalRef = UpgradeSupport.GBasicGBGlobal_definst.GB.InternalRef()
        MyResult = True

        SQLQuery = " INSERT INTO AdvertPeriod (CompanyCode,InternalRef,Advert_Code,StartDate,Message)"
        SQLQuery = SQLQuery & " VALUES (" & Advert.CompanyCode.VBtoSQL
        SQLQuery = SQLQuery & "," & NewInternalRef
        SQLQuery = SQLQuery & "," & Advert.Code.VBtoSQL
        SQLQuery = SQLQuery & "," & StartDate.DateVBtoSQL(MDB.BaseType)
        SQLQuery = SQLQuery & "," & Message.VBtoSQL
        SQLQuery = SQLQuery & ")"

        If GCommit Then MyResult = GGlobal.MDB.BeginTransaction()

        If MyResult Then
            MyResult = GGlobal.MDB.ExecuteQuery(SQLQuery)
        End If

        If GCommit Then GGlobal.MDB.EndTransaction(MyResult)

        If MyResult = False Then
            GGlobal.GDI.Error.Class = "GMPrinting"
            GGlobal.GDI.Error.Method = "AddNewAdvertPeriod"
            GGlobal.GDI.Error.Info = (Advert.CompanyCode.Value & " " & Advert.Code.Value)
        End If

        AddNewAdvertPeriod = MyResult

    End Function

    ' --------------------------------------------------------------------------------
    ' procedure AddNewBackground
    '	    GCommit:       indique si le commit transaction est géré ici
    '
    ' --------------------------------------------------------------------------------
    Public Function AddNewBackground(ByVal Background As GBackground, ByVal GCommit As Boolean) As Boolean

        ' Inserts one background. Both dates come from the object and are written with
        ' DateTimeVBtoSQL. On failure only the company code is put into the error info.
        Dim MyResult As Boolean ' Valeur de retour
        Dim SQLQuery As String

        MyResult = True

        SQLQuery = "INSERT INTO Background (CompanyCode,PrinterType_Code"
        SQLQuery = SQLQuery & ",Code,Label,InsertDate,UpdateDate)"
        SQLQuery = SQLQuery & " VALUES (" & Background.CompanyCode.VBtoSQL
        SQLQuery = SQLQuery & "," & Background.PrinterType_Code
        SQLQuery = SQLQuery & "," & Background.Code.VBtoSQL
        SQLQuery = SQLQuery & "," & Background.Label.VBtoSQL
        SQLQuery = SQLQuery & "," & Background.InsertDate.DateTimeVBtoSQL(MDB.BaseType)
        SQLQuery = SQLQuery & "," & Background.UpdateDate.DateTimeVBtoSQL(MDB.BaseType)
        SQLQuery = SQLQuery & ")"

        If GCommit Then MyResult = GGlobal.MDB.BeginTransaction()

        If MyResult Then
            MyResult = GGlobal.MDB.ExecuteQuery(SQLQuery)
        End If

        If GCommit Then GGlobal.MDB.EndTransaction(MyResult)

        If MyResult = False Then
            GGlobal.GDI.Error.Class = "GMPrinting"
            GGlobal.GDI.Error.Method = "AddNewBackground"
            GGlobal.GDI.Error.Info = Background.CompanyCode.Value
        End If

        AddNewBackground = MyResult

    End Function

    ''' <summary>
    ''' Inserts one loaded picture, with the same columns and date handling as AddNewBackground.
    ''' </summary>
    Public Function AddNewPictureLoaded(ByVal PictureLoaded As GPictureLoaded, ByVal GCommit As Boolean) As Boolean
        Dim MyResult As Boolean ' Valeur de retour
        Dim SQLQuery As String
        MyResult = True

        SQLQuery = "INSERT INTO PictureLoaded (CompanyCode,PrinterType_Code"
        SQLQuery = SQLQuery & ",Code,Label,InsertDate,UpdateDate)"
        SQLQuery = SQLQuery & " VALUES (" & PictureLoaded.CompanyCode.VBtoSQL
        SQLQuery = SQLQuery & "," & PictureLoaded.PrinterType_Code
        SQLQuery = SQLQuery & "," & PictureLoaded.Code.VBtoSQL
        SQLQuery = SQLQuery & "," & PictureLoaded.Label.VBtoSQL
        SQLQuery = SQLQuery & "," & PictureLoaded.InsertDate.DateTimeVBtoSQL(MDB.BaseType)
        SQLQuery = SQLQuery & "," & PictureLoaded.UpdateDate.DateTimeVBtoSQL(MDB.BaseType)
        SQLQuery = SQLQuery & ")"

        If GCommit Then MyResult = GGlobal.MDB.BeginTransaction()

        If MyResult Then
            MyResult = GGlobal.MDB.ExecuteQuery(SQLQuery)
        End If

        If GCommit Then GGlobal.MDB.EndTransaction(MyResult)

        If MyResult = False Then
            GGlobal.GDI.Error.Class = "GMPrinting"
            GGlobal.GDI.Error.Method = "AddNewPictureLoaded"
            GGlobal.GDI.Error.Info = PictureLoaded.CompanyCode.Value
        End If

        AddNewPictureLoaded = MyResult

    End Function


    ' --------------------------------------------------------------------------------
    ' fonction AddNewPrinterType
    '
    ' paramètre    :
    '
    ' valeur retour: VRAI/FAUX
    '
    ' --------------------------------------------------------------------------------
    Public Function AddNewPrinterType(ByVal PrinterType As GPrinterType, ByVal GCommit As Boolean) As Boolean
        ' Inserts a printer type under the code chosen by the caller. Parity goes through VBtoSQL,
        ' while the numeric serial settings are joined directly.
        Dim MyResult As Boolean ' Valeur de retour
        Dim SQLQuery As String
        MyResult = True

        SQLQuery = "INSERT INTO PrinterType (Code, Label, PaperSource,Speed,LongWord,Parity,StopBit,Connecttype )"
        SQLQuery = SQLQuery & " VALUES (" & PrinterType.Code
        SQLQuery = SQLQuery & "," & PrinterType.Label.VBtoSQL
        SQLQuery = SQLQuery & "," & PrinterType.PaperSource
        SQLQuery = SQLQuery & "," & PrinterType.Speed
        SQLQuery = SQLQuery & "," & PrinterType.LongWord
        SQLQuery = SQLQuery & "," & PrinterType.Parity.VBtoSQL
        SQLQuery = SQLQuery & "," & PrinterType.StopBit
        SQLQuery = SQLQuery & "," & PrinterType.ConnectType
        SQLQuery = SQLQuery & ")"


        If GCommit Then MyResult = GGlobal.MDB.BeginTransaction()

        If MyResult Then
            MyResult = GGlobal.MDB.ExecuteQuery(SQLQuery)
        End If

        If GCommit Then GGlobal.MDB.EndTransaction(MyResult)

        If MyResult = False Then
            GGlobal.GDI.Error.Class = "GMPrinting"
            GGlobal.GDI.Error.Method = "AddNewPrinterType"
            GGlobal.GDI.Error.Info = PrinterType.Code
        End If

        AddNewPrinterType = MyResult

    End Function


    ' --------------------------------------------------------------------------------
    ' procedure AddNewSupport
    '	    GCommit:       indique si le commit transaction est géré ici
    '
    ' --------------------------------------------------------------------------------
    Public Function AddNewSupport(ByVal Support As GSupport, ByVal GCommit As Boolean) As Boolean
        ' Inserts one support with thirteen columns matched by position. Duplicate is written with
        ' MDB.BaseType, like InitSupport's read of it, and both dates come from the object.
        Dim MyResult As Boolean ' Valeur de retour
        Dim SQLQuery As String
        MyResult = True

        SQLQuery = "INSERT INTO Support (CompanyCode,Code,Label,Duplicate,Logo,Ticket_CompanyCode,"
        SQLQuery = SQLQuery & "Ticket_Code,Ticket_MinUnit,SupportType_CompanyCode,SupportType_Code,InsertDate,UpdateDate,ExternalRef)"
        SQLQuery = SQLQuery & " VALUES (" & Support.CompanyCode.VBtoSQL
        SQLQuery = SQLQuery & "," & Support.Code.VBtoSQL
        SQLQuery = SQLQuery & "," & Support.Label.VBtoSQL
        SQLQuery = SQLQuery & "," & Support.Duplicate.VBtoSQL(MDB.BaseType)
        SQLQuery = SQLQuery & "," & Support.Logo.VBtoSQL
        SQLQuery = SQLQuery & "," & Support.Ticket_CompanyCode.VBtoSQL
        SQLQuery = SQLQuery & "," & Support.Ticket_Code.VBtoSQL
        SQLQuery = SQLQuery & "," & Support.Ticket_MinUnit.VBtoSQL
        SQLQuery = SQLQuery & "," & Support.SupportType_CompanyCode.VBtoSQL
        SQLQuery = SQLQuery & "," & Support.SupportType_Code.VBtoSQL
        SQLQuery = SQLQuery & "," & Support.InsertDate.DateTimeVBtoSQL(MDB.BaseType)
        SQLQuery = SQLQuery & "," & Support.UpdateDate.DateTimeVBtoSQL(MDB.BaseType)
        SQLQuery = SQLQuery & "," & Support.ExternalRef.VBtoSQL
        SQLQuery = SQLQuery & ")"

        If GCommit Then MyResult = GGlobal.MDB.BeginTransaction()

        If MyResult Then
            MyResult = GGlobal.MDB.ExecuteQuery(SQLQuery)
        End If

        If GCommit Then GGlobal.MDB.EndTransaction(MyResult)

        If MyResult = False Then
            GGlobal.GDI.Error.Class = "GMPrinting"
            GGlobal.GDI.Error.Method = "AddNewSupport"
            GGlobal.GDI.Error.Info = (Support.CompanyCode.VBtoSQL() & " " & Support.Code.VBtoSQL())
        End If

        AddNewSupport = MyResult
    End Function

    ' --------------------------------------------------------------------------------
    ' procedure AddNewRefInfo
    '
    ' --------------------------------------------------------------------------------
    Public Function AddNewRefInfo(ByVal RefInfo As GRefInfo, ByVal GCommit As Boolean) As Boolean
        ' Inserts a RefInfo row. Code and Type are joined as numbers; the label goes through the
        ' shared GBString.VBtoSQL helper, as it is not a GBString member.
        Dim MyResult As Boolean ' Valeur de retour
        Dim SQLQuery As String
        MyResult = True

        SQLQuery = "INSERT INTO RefInfo (Code,Type,Label)"
        SQLQuery = SQLQuery & " VALUES (" & RefInfo.Code
        SQLQuery = SQLQuery & "," & RefInfo.Type
        SQLQuery = SQLQuery & "," & GBasic.GBString.VBtoSQL(RefInfo.Label)
        SQLQuery = SQLQuery & ")"

        If GCommit Then MyResult = GGlobal.MDB.BeginTransaction()

        If MyResult Then
            MyResult = GGlobal.MDB.ExecuteQuery(SQLQuery)
        End If

        If GCommit Then GGlobal.MDB.EndTransaction(MyResult)

        If MyResult = False Then
            GGlobal.GDI.Error.Class = "GMPrinting"
            GGlobal.GDI.Error.Method = "AddNewRefInfo"
            GGlobal.GDI.Error.Info = (RefInfo.Code)
        End If

        AddNewRefInfo = MyResult
    End Function

    ' --------------------------------------------------------------------------------
    ' procedure UpdateAdvert
    '	    GCommit:       indique si le commit transaction est géré ici
    '
    ' --------------------------------------------------------------------------------
    Public Function UpdateAdvert(ByVal Advert As GAdvert, ByVal GCommit As Boolean) As Boolean

        ' Updates only Label and ExternalRef; the key columns (company and code) are in the WHERE
        ' clause and cannot change.
        Dim MyResult As Boolean
        MyResult = True
        Dim SQLQuery As String
        SQLQuery = " UPDATE Advert SET Label = " & Advert.Label.VBtoSQL
        SQLQuery = SQLQuery & " , ExternalRef=" & Advert.ExternalRef.VBtoSQL
        SQLQuery = SQLQuery & " WHERE CompanyCode" & Advert.CompanyCode.VBtoSQLEgal
        SQLQuery = SQLQuery & " AND Code" & Advert.Code.VBtoSQLEgal
        ' mise a jour de la table
        If GCommit Then MyResult = GGlobal.MDB.BeginTransaction()
        If MyResult Then ' l'If MyResult est la condition qui permet de passer à la transaction
            MyResult = GGlobal.MDB.ExecuteQuery(SQLQuery)
        End If
        If GCommit Then GGlobal.MDB.EndTransaction(MyResult)

        If MyResult = False Then
            GGlobal.GDI.Error.Class = "GMPrinting"
            GGlobal.GDI.Error.Method = "UpdateAdvert"
            GGlobal.GDI.Error.Info = (Advert.CompanyCode.Value & " " & Advert.Code.Value)
        End If

        UpdateAdvert = MyResult

    End Function


    ' --------------------------------------------------------------------------------
    ' procedure UpdateBackground
    '	    GCommit:       indique si le commit transaction à gérer ici
    ' --------------------------------------------------------------------------------
    Public Function UpdateBackground(ByVal Background As GBackground, ByVal GCommit As Boolean) As Boolean

        ' Updates only the label of a background and sets UpdateDate to the current time.
        ' InsertDate and the three-part key stay as they are.
        Dim MyResult As Boolean

        ' A local named Now hides the Now property inside this method, which is why the clock is
        ' read through DateAndTime.Now below.
        Dim Now As New GBasic.GBDate

        MyResult = True
        Now.Value = DateAndTime.Now

        Dim SQLQuery As String
        SQLQuery = " UPDATE Background SET "
        SQLQuery = SQLQuery & " Label=" & Background.Label.VBtoSQL
        SQLQuery = SQLQuery & ",UpdateDate=" & Now.DateTimeVBtoSQL(MDB.BaseType)
        SQLQuery = SQLQuery & " WHERE (CompanyCode" & Background.CompanyCode.VBtoSQLEgal
        SQLQuery = SQLQuery & " AND PrinterType_Code=" & Background.PrinterType_Code
        SQLQuery = SQLQuery & " AND Code" & Background.Code.VBtoSQLEgal
        SQLQuery = SQLQuery & ")"

        ' mise a jour de la table
        If GCommit Then MyResult = GGlobal.MDB.BeginTransaction()
        If MyResult Then ' l'If MyResult est la condition qui permet de passer à la transaction
            MyResult = GGlobal.MDB.ExecuteQuery(SQLQuery)
        End If
        If GCommit Then GGlobal.MDB.EndTransaction(MyResult)

        If MyResult = False Then
            GGlobal.GDI.Error.Class = "GMPrinting"
            GGlobal.GDI.Error.Method = "UpdateBackground"
            GGlobal.GDI.Error.Info = Background.CompanyCode.VBtoSQL() & " " & Background.PrinterType_Code
        End If

        UpdateBackground = MyResult
    End Function

    ''' <summary>
    ''' Same label-and-timestamp update as UpdateBackground, on the PictureLoaded table, with the
    ''' local Now again hiding the Now property.
    ''' </summary>
    Public Function UpdatePictureLoaded(ByVal PictureLoaded As GPictureLoaded, ByVal GCommit As Boolean) As Boolean
        Dim MyResult As Boolean
        Dim Now As New GBasic.GBDate
        MyResult = True
        Now.Value = DateAndTime.Now

        Dim SQLQuery As String
        SQLQuery = " UPDATE PictureLoaded SET "
        SQLQuery = SQLQuery & " Label=" & PictureLoaded.Label.VBtoSQL
        SQLQuery = SQLQuery & ",UpdateDate=" & Now.DateTimeVBtoSQL(MDB.BaseType)
        SQLQuery = SQLQuery & " WHERE (CompanyCode" & PictureLoaded.CompanyCode.VBtoSQLEgal
        SQLQuery = SQLQuery & " AND PrinterType_Code = " & PictureLoaded.PrinterType_Code
        SQLQuery = SQLQuery & " AND Code" & PictureLoaded.Code.VBtoSQLEgal
        SQLQuery = SQLQuery & ")"

        ' mise a jour de la table
        If GCommit Then MyResult = GGlobal.MDB.BeginTransaction()
        If MyResult Then ' l'If MyResult est la condition qui permet de passer à la transaction
            MyResult = GGlobal.MDB.ExecuteQuery(SQLQuery)
        End If
        If GCommit Then GGlobal.MDB.EndTransaction(MyResult)

        If MyResult = False Then
            GGlobal.GDI.Error.Class = "GMPrinting"
            GGlobal.GDI.Error.Method = "UpdatePictureLoaded"
            GGlobal.GDI.Error.Info = PictureLoaded.CompanyCode.VBtoSQL() & " " & PictureLoaded.PrinterType_Code
        End If

        UpdatePictureLoaded = MyResult

    End Function


    ' --------------------------------------------------------------------------------
    ' procedure UpdateSupport
    '	    GCommit:       indique si le commit transaction à gérer ici
    ' --------------------------------------------------------------------------------
    Public Function UpdateSupport(ByVal Support As GSupport, ByVal GCommit As Boolean) As Boolean

        ' Rewrites every non-key column of a support except InsertDate. UpdateDate comes from the
        ' clock, not from Support.UpdateDate.
        Dim MyResult As Boolean

        Dim Now As New GBasic.GBDate

        MyResult = True
        Now.Value = DateAndTime.Now

        Dim SQLQuery As String
        SQLQuery = " UPDATE Support SET "

        SQLQuery = SQLQuery & " Duplicate = " & Support.Duplicate.VBtoSQL(MDB.BaseType)
        SQLQuery = SQLQuery & ", Logo = " & Support.Logo.VBtoSQL
        SQLQuery = SQLQuery & ", Ticket_CompanyCode = " & Support.Ticket_CompanyCode.VBtoSQL
        SQLQuery = SQLQuery & ", Ticket_Code = " & Support.Ticket_Code.VBtoSQL
        SQLQuery = SQLQuery & ", Ticket_MinUnit = " & Support.Ticket_MinUnit.VBtoSQL
        SQLQuery = SQLQuery & ", Label = " & Support.Label.VBtoSQL
        SQLQuery = SQLQuery & ", SupportType_CompanyCode = " & Support.SupportType_CompanyCode.VBtoSQL
        SQLQuery = SQLQuery & ", SupportType_Code = " & Support.SupportType_Code.VBtoSQL
        SQLQuery = SQLQuery & ", UpdateDate = " & Now.DateTimeVBtoSQL(MDB.BaseType)
        SQLQuery = SQLQuery & ",ExternalRef=" & Support.ExternalRef.VBtoSQL

        SQLQuery = SQLQuery & " WHERE (CompanyCode" & Support.CompanyCode.VBtoSQLEgal
        SQLQuery = SQLQuery & " AND Code" & Support.Code.VBtoSQLEgal
        SQLQuery = SQLQuery & ")"

        ' mise a jour de la table
        If GCommit Then MyResult = GGlobal.MDB.BeginTransaction()
        If MyResult Then ' l'If MyResult est la condition qui permet de passer à la transaction
            MyResult = GGlobal.MDB.ExecuteQuery(SQLQuery)
        End If
        If GCommit Then GGlobal.MDB.EndTransaction(MyResult)

        If MyResult = False Then
            GGlobal.GDI.Error.Class = "GMPrinting"
            GGlobal.GDI.Error.Method = "UpdateSupport"
            GGlobal.GDI.Error.Info = (Support.CompanyCode.Value & " " & Support.Code.Value)
        End If

        UpdateSupport = MyResult

    End Function

    ' --------------------------------------------------------------------------------
    ' procedure UpdatePrintingFormat
    '	    GCommit:       indique si le commit transaction à gérer ici
    ' --------------------------------------------------------------------------------
    Public Function UpdatePrintingFormat(ByVal PrintingFormat As GPrintingFormat, ByVal GCommit As Boolean) As Boolean

        ' Rewrites the format's own columns, with UpdateDate taken from the clock. Its text,
        ' bar-code, picture and background rows are not touched, so changing PrinterType_Code here
        ' leaves existing background links under the old type; the background walk and count then
        ' stop finding them.
        Dim MyResult As Boolean

        Dim Now As New GBasic.GBDate

        MyResult = True
        Now.Value = DateAndTime.Now

        ' Mèj du format imprimable
        Dim SQLQuery As String
        SQLQuery = " UPDATE PrintingFormat SET "

        SQLQuery = SQLQuery & " Label=" & PrintingFormat.Label.VBtoSQL
        SQLQuery = SQLQuery & ",XDim=" & PrintingFormat.XDim
        SQLQuery = SQLQuery & ",YDim=" & PrintingFormat.YDim
        SQLQuery = SQLQuery & ",UpdateDate=" & Now.DateTimeVBtoSQL(MDB.BaseType)
        SQLQuery = SQLQuery & ",PrinterType_Code=" & PrintingFormat.PrinterType_Code
        SQLQuery = SQLQuery & ",Support_CompanyCode=" & PrintingFormat.Support_CompanyCode.VBtoSQL
        SQLQuery = SQLQuery & ",Support_Code=" & PrintingFormat.Support_Code.VBtoSQL
        SQLQuery = SQLQuery & ",OPOSUsage=" & PrintingFormat.OPOSUsage
        SQLQuery = SQLQuery & ",ExternalRef=" & PrintingFormat.ExternalRef.VBtoSQL

        SQLQuery = SQLQuery & " WHERE (CompanyCode" & PrintingFormat.CompanyCode.VBtoSQLEgal
        SQLQuery = SQLQuery & " AND Code" & PrintingFormat.Code.VBtoSQLEgal
        SQLQuery = SQLQuery & ")"

        ' mise a jour de la table
        If GCommit Then MyResult = GGlobal.MDB.BeginTransaction()
        If MyResult Then ' l'If MyResult est la condition qui permet de passer à la transaction
            MyResult = GGlobal.MDB.ExecuteQuery(SQLQuery)
        End If
        If GCommit Then GGlobal.MDB.EndTransaction(MyResult)

        If MyResult = False Then
            GGlobal.GDI.Error.Class = "GMPrinting"
            GGlobal.GDI.Error.Method = "UpdatePrintingFormat"
            GGlobal.GDI.Error.Info = (PrintingFormat.CompanyCode.VBtoSQL() & " " & PrintingFormat.Code.VBtoSQL())
        End If

        UpdatePrintingFormat = MyResult

    End Function

    ' --------------------------------------------------------------------------------
    ' fonction UpdatePrinterType
    '
    ' paramètre    :
    '
    ' valeur retour: VRAI/FAUX
    '
    ' --------------------------------------------------------------------------------
    Public Function UpdatePrinterType(ByVal PrinterType As GPrinterType, ByVal GCommit As Boolean) As Boolean
        ' Rewrites every column of a printer type except its numeric Code, which stays the key.
        Dim MyResult As Boolean

        MyResult = True

        ' Mise à jour de la ligne
        Dim SQLQuery As String
        SQLQuery = " UPDATE PrinterType SET "
        SQLQuery = SQLQuery & " Label = " & PrinterType.Label.VBtoSQL
        SQLQuery = SQLQuery & ", PaperSource = " & PrinterType.PaperSource
        SQLQuery = SQLQuery & ", Speed = " & PrinterType.Speed
        SQLQuery = SQLQuery & ", LongWord = " & PrinterType.LongWord
        SQLQuery = SQLQuery & ", Parity = " & PrinterType.Parity.VBtoSQL
        SQLQuery = SQLQuery & ", StopBit = " & PrinterType.StopBit
        SQLQuery = SQLQuery & ", ConnectType = " & PrinterType.ConnectType
        SQLQuery = SQLQuery & " WHERE Code=" & PrinterType.Code

        ' mise a jour de la table
        If GCommit Then MyResult = GGlobal.MDB.BeginTransaction()
        If MyResult Then ' l'If MyResult est la condition qui permet de passer à la transaction
            MyResult = GGlobal.MDB.ExecuteQuery(SQLQuery)
        End If
        If GCommit Then GGlobal.MDB.EndTransaction(MyResult)

        If MyResult = False Then
            GGlobal.GDI.Error.Class = "GMPrinting"
            GGlobal.GDI.Error.Method = "UpdatePrinterType"
            GGlobal.GDI.Error.Info = (PrinterType.Code)
        End If

        UpdatePrinterType = MyResult

    End Function


    ' --------------------------------------------------------------------------------
    ' procedure FindAdvert
    ' paramètre:  Advert                   1 canal ouvert et positionné
    '             Code                      Id de la clé primaire à trouver
    '             CompanyCode               Id de la clé primaire à trouver
    '
    ' Description : recherche facile avec une clé primaire
    '
    ' --------------------------------------------------------------------------------
    Public Function FindAdvert(ByVal CompanyCode As GBasic.GBString, ByVal Code As GBasic.GBString, ByRef Advert As GAdvert) As Boolean
        ' Key lookup of an advert by company and code, with the exactly-one-row rule; a miss
        ' raises EFindAdvert through Error.Init.
        Dim MyResult As Boolean ' valeur de retour de la fonction
        Dim Result As GBasic.GMDBResultSet = Nothing
        Dim SQLQuery As String
        Dim NbrOfRows As Integer ' retourne le nombre d'enregistrements trouvés

        MyResult = True

        SQLQuery = " SELECT CompanyCode,Code,Label,ExternalRef FROM Advert"
        SQLQuery = SQLQuery & " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal
        SQLQuery = SQLQuery & " AND Code" & Code.VBtoSQLEgal
        MyResult = GGlobal.MDB.ExecuteQueryWithResult(SQLQuery, Result, NbrOfRows)

        If MyResult = True Then
            If NbrOfRows <> 1 Then
                GGlobal.GDI.Error.Init(GGlobal.MMessage, 5, Error_Renamed.EFindAdvert, GBasic.GDeclaration.EErrorLevel.ELError, "GMTicket", "FindAdvert", CompanyCode.Value & Code.Value)
                MyResult = False
            Else
                InitAdvert(Result, Advert)
            End If
        End If

        If Result IsNot Nothing Then Result.Close()

        FindAdvert = MyResult
    End Function


    ' --------------------------------------------------------------------------------
    ' procedure FindAdvertByExternalRef
    ' paramètre:  Advert     
    '             ExternalRef               Id de la clé secondaire à trouver
    '
    ' Description : recherche facile avec une clé secondaire
    ' --------------------------------------------------------------------------------
    Public Function FindAdvertByExternalRef(ByVal ExternalRef As GBasic.GBString) As GBasic.GGenericCollection(Of GAdvert)
        ' Returns every advert whose ExternalRef matches, across all companies. The result is
        ' Nothing when the query fails and an empty collection when nothing matches.
        Dim MyResult As Boolean ' valeur de retour de la fonction
        Dim Result As GBasic.GMDBResultSet = Nothing
        Dim SQLQuery As String
        Dim NbrOfRows As Integer ' retourne le nombre d'enregistrements trouvés
        Dim MyAdvert As GAdvert
        Dim MyAdverts As GBasic.GGenericCollection(Of GAdvert) = Nothing

        MyResult = True

        SQLQuery = " SELECT CompanyCode,Code,Label,ExternalRef FROM Advert"
        SQLQuery = SQLQuery & " WHERE ExternalRef" & ExternalRef.VBtoSQLEgal
        MyResult = GGlobal.MDB.ExecuteQueryWithResult(SQLQuery, Result, NbrOfRows)

        If MyResult Then
            MyAdverts = New GBasic.GGenericCollection(Of GAdvert)
            While Result.EOF = False
                MyAdvert = New GAdvert
                InitAdvert(Result, MyAdvert)
                MyAdverts.Add(MyAdvert)
                Result.MoveNext()
            End While
        End If

        If Result IsNot Nothing Then Result.Close()

        FindAdvertByExternalRef = MyAdverts

    End Function
    ' --------------------------------------------------------------------------------
    ' fonction FindAdvertMessage
    ' paramètre:  Company                   1 canal ouvert et positionné himself
    '
    ' Description : recherche le message d'un ticket demo valable à une date donnée
    '
    ' --------------------------------------------------------------------------------
    Public Function FindAdvertMessage(ByVal CompanyCode As GBasic.GBString, ByVal Code As GBasic.GBString, ByVal TDate As GBasic.GBDate, ByRef Message As GBasic.GBString) As Boolean
        ' Finds the message of an advert that applies on TDate: the period with the latest
        ' StartDate on or before TDate. Example: periods starting on day 1 and day 10, asked for
        ' day 5, give the day-1 message. Two periods with that same StartDate give 2 rows and are
        ' reported as an error.
        Dim MyResult As Boolean ' valeur de retour de la fonction
        Dim Result As GBasic.GMDBResultSet = Nothing
        Dim SQLQuery As String
        Dim NbrOfRows As Integer ' retourne le nombre d'enregistrements trouvés

        MyResult = True

        SQLQuery = " SELECT Message FROM AdvertPeriod "
        SQLQuery = SQLQuery & " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal
        SQLQuery = SQLQuery & " AND Advert_Code" & Code.VBtoSQLEgal
        ' The subquery returns one date, the latest StartDate not after TDate. If TDate is before
        ' every period, MAX returns NULL, the IN test matches nothing, NbrOfRows is 0 and
        ' EfindAdvertMessage is raised.
        SQLQuery = SQLQuery & " AND StartDate IN ( SELECT MAX(StartDate) FROM AdvertPeriod "
        SQLQuery = SQLQuery & " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal
        SQLQuery = SQLQuery & " AND Advert_Code" & Code.VBtoSQLEgal
        SQLQuery = SQLQuery & " AND StartDate <= " & TDate.DateVBtoSQL(MDB.BaseType)
        SQLQuery = SQLQuery & " )"
        MyResult = GGlobal.MDB.ExecuteQueryWithResult(SQLQuery, Result, NbrOfRows)

        If MyResult = True Then
            If NbrOfRows <> 1 Then
                GGlobal.GDI.Error.Init(GGlobal.MMessage, GMessageClassCode.EMCGData, Error_Renamed.EfindAdvertMessage, GBasic.GDeclaration.EErrorLevel.ELError, "GMTicket", "FindAdvertMessage", CompanyCode.Value & Code.Value)
                MyResult = False
            Else
                ' Message is written only on a single-row match; on any failure it keeps what the
                ' caller passed in.
                Message.SQLToVB(Result.rdoColumns("Message").value)
            End If
        End If

        If Result IsNot Nothing Then Result.Close()

        FindAdvertMessage = MyResult
    End Function

    ' --------------------------------------------------------------------------------
    ' procedure AddNewPaper
    '	    GCommit:       indique si le commit transaction est géré ici

    ' Description - Permet d'ajouter une nouvelle papeterie
    '
    ' --------------------------------------------------------------------------------
    Public Function AddNewPaper(ByVal Paper As GPaper, ByVal GCommit As Boolean) As Boolean
        ' Inserts one paper row. CashDeskStock and SequentialPaper are written with MDB.BaseType,
        ' matching InitPaper's read of them, and the price is tied to a currency by company and
        ' code.
        Dim MyResult As Boolean ' Valeur de retour
        Dim SQLQuery As String
        MyResult = True

        SQLQuery = " Insert Into Paper (CompanyCode,Code,Label,Price,Currency_CompanyCode,CurrencyCode,CashDeskStock,SequentialPaper)"
        SQLQuery = SQLQuery & " values (" & Paper.CompanyCode.VBtoSQL
        SQLQuery = SQLQuery & "," & Paper.Code.VBtoSQL
        SQLQuery = SQLQuery & "," & Paper.Label.VBToSQL
        SQLQuery = SQLQuery & "," & Paper.Price.VBToSQL
        SQLQuery = SQLQuery & "," & Paper.Currency_CompanyCode.VBToSQL
        SQLQuery = SQLQuery & "," & Paper.CurrencyCode.VBToSQL
        SQLQuery = SQLQuery & "," & Paper.CashDeskStock.VBtoSQL(MDB.BaseType)
        SQLQuery = SQLQuery & "," & Paper.SequentialPaper.VBtoSQL(MDB.BaseType)
        SQLQuery = SQLQuery & ")"

        If GCommit Then MyResult = GGlobal.MDB.BeginTransaction()
        If MyResult Then  ' Insertion Decription
            MyResult = GGlobal.MDB.ExecuteQuery(SQLQuery)
        End If
        If GCommit Then GGlobal.MDB.EndTransaction(MyResult)

        If MyResult = False Then
            GGlobal.GDI.Error.Class = "GMPrinting"
            GGlobal.GDI.Error.Method = "AddNewPaper"
            GGlobal.GDI.Error.Info = (Paper.CompanyCode.Value & " " & Paper.Code.Value)
        End If

        AddNewPaper = MyResult

    End Function

    ''' <summary>
    ''' Adds one Stock row for a paper, keyed by a new InternalRef from GB.InternalRef(). StockDate
    ''' is written as a date, and the start number, end number and quantity are written as given,
    ''' without being checked against one another here.
    ''' </summary>
    Public Function LinkPaperStock(ByVal Paper As GPaper, ByVal LStockDate As GBasic.GBDate, ByVal LStartNum As Integer, ByVal LEndNum As Integer, ByVal LQuantity As Integer, ByVal GCommit As Boolean) As Boolean

        Dim MyResult As Boolean ' Valeur de retour
        Dim NewInternalRef As Double

        Dim SQLQuery As String
        MyResult = True
        NewInternalRef = UpgradeSupport.GBasicGBGlobal_definst.GB.InternalRef

        SQLQuery = " INSERT INTO Stock (CompanyCode,InternalRef,StockDate,StartNum,EndNum,Quantity,Paper_Code)"
        SQLQuery = SQLQuery & " VALUES (" & Paper.CompanyCode.VBtoSQL
        SQLQuery = SQLQuery & "," & NewInternalRef
        SQLQuery = SQLQuery & "," & LStockDate.DateVBtoSQL(MDB.BaseType)
        SQLQuery = SQLQuery & "," & LStartNum
        SQLQuery = SQLQuery & "," & LEndNum
        SQLQuery = SQLQuery & "," & LQuantity
        SQLQuery = SQLQuery & "," & Paper.Code.VBtoSQL
        SQLQuery = SQLQuery & ")"

        If GCommit Then MyResult = GGlobal.MDB.BeginTransaction()
        If MyResult Then  ' Insertion Decription
            MyResult = GGlobal.MDB.ExecuteQuery(SQLQuery)
        End If
        If GCommit Then GGlobal.MDB.EndTransaction(MyResult)

        If MyResult = False Then
            GGlobal.GDI.Error.Class = "GMPrinting"
            GGlobal.GDI.Error.Method = "LinkPaperStock"
            GGlobal.GDI.Error.Info = (Paper.CompanyCode.Value & " " & Paper.Code.Value)
        End If

        LinkPaperStock = MyResult

    End Function

    ' --------------------------------------------------------------------------------
    ' procedure UpdatePaper
    '	    GCommit:       indique si le commit transaction et à gérer ici

    ' Description : modifier une ligne de la table papeterie
    '
    ' --------------------------------------------------------------------------------
    Public Function UpdatePaper(ByVal Paper As GPaper, ByVal GCommit As Boolean) As Boolean

        ' Rewrites every non-key column of a paper; company and code stay the key.
        Dim MyResult As Boolean

        MyResult = True

        ' Mise à jour de la ligne

        Dim SQLQuery As String
        SQLQuery = " UPDATE Paper SET "
        SQLQuery = SQLQuery & " Label = " & Paper.Label.VBtoSQL
        SQLQuery = SQLQuery & ", CashDeskStock = " & Paper.CashDeskStock.VBtoSQL(MDB.BaseType)
        SQLQuery = SQLQuery & ", Price = " & Paper.Price.VBToSQL
        SQLQuery = SQLQuery & ", Currency_CompanyCode = " & Paper.Currency_CompanyCode.VBToSQL
        SQLQuery = SQLQuery & ", CurrencyCode = " & Paper.CurrencyCode.VBToSQL
        SQLQuery = SQLQuery & ", SequentialPaper = " & Paper.SequentialPaper.VBtoSQL(MDB.BaseType)
        SQLQuery = SQLQuery & " WHERE CompanyCode" & Paper.CompanyCode.VBtoSQLEgal
        SQLQuery = SQLQuery & " AND Code" & Paper.Code.VBtoSQLEgal

        If GCommit Then MyResult = GGlobal.MDB.BeginTransaction()
        If MyResult Then ' l'If MyResult est la condition qui permet de passer à la transaction
            MyResult = GGlobal.MDB.ExecuteQuery(SQLQuery)
        End If
        If GCommit Then GGlobal.MDB.EndTransaction(MyResult)

        If MyResult = False Then
            GGlobal.GDI.Error.Class = "GMPrinting"
            GGlobal.GDI.Error.Method = "UpdatePaper"
            GGlobal.GDI.Error.Info = (Paper.CompanyCode.Value & " " & Paper.Code.Value)
        End If


        UpdatePaper = MyResult

    End Function

    ' --------------------------------------------------------------------------------
    ' procedure DeletePaper
    '           GCommit : indique si le commit transaction et à gérer ici
    ' Description : supprimer une ligne d'une table papeterie
    ' --------------------------------------------------------------------------------
    Public Function DeletePaper(ByVal Paper As GPaper, ByVal GCommit As Boolean) As Boolean

        ' Deletes the Paper row only; its Stock rows are removed by DeleteLinkPaper.
        Dim MyResult As Boolean
        Dim SQLQuery As String

        MyResult = True

        SQLQuery = " DELETE FROM Paper "
        SQLQuery = SQLQuery & " WHERE CompanyCode" & Paper.CompanyCode.VBtoSQLEgal
        SQLQuery = SQLQuery & " AND Code" & Paper.Code.VBtoSQLEgal

        If GCommit Then MyResult = GGlobal.MDB.BeginTransaction()
        If MyResult Then
            MyResult = GGlobal.MDB.ExecuteQuery(SQLQuery)
        End If
        If GCommit Then GGlobal.MDB.EndTransaction(MyResult)

        If MyResult = False Then
            GGlobal.GDI.Error.Class = "GMPrinting"
            GGlobal.GDI.Error.Method = "DeletePaper"
            GGlobal.GDI.Error.Info = (Paper.CompanyCode.Value & " " & Paper.Code.Value)
        End If

        DeletePaper = MyResult

    End Function

    ''' <summary>
    ''' Deletes every Stock row of the paper, whatever its date or number range, keyed by the
    ''' paper's company and Paper_Code.
    ''' </summary>
    Public Function DeleteLinkPaper(ByVal Paper As GPaper, ByVal GCommit As Boolean) As Boolean

        Dim MyResult As Boolean ' Valeur de retour
        Dim SQLQuery As String

        MyResult = True

        SQLQuery = " DELETE FROM Stock "
        SQLQuery = SQLQuery & " WHERE CompanyCode" & Paper.CompanyCode.VBtoSQLEgal
        SQLQuery = SQLQuery & " AND Paper_Code" & Paper.Code.VBtoSQLEgal

        If GCommit Then MyResult = GGlobal.MDB.BeginTransaction()
        If MyResult Then
            MyResult = GGlobal.MDB.ExecuteQuery(SQLQuery)
        End If
        If GCommit Then GGlobal.MDB.EndTransaction(MyResult)

        If MyResult = False Then
            GGlobal.GDI.Error.Class = "GMPrinting"
            GGlobal.GDI.Error.Method = "DeleteLinkPaper"
            GGlobal.GDI.Error.Info = (Paper.CompanyCode.Value & " " & Paper.Code.Value)
        End If

        DeleteLinkPaper = MyResult

    End Function
    ' --------------------------------------------------------------------------------
    ' procedure FindPaper
    '             CompanyCode               Id de la clé primaire à trouver

    '
    ' Description : recherche facile avec une clé primaire
    '
    ' --------------------------------------------------------------------------------
    Public Function FindPaper(ByVal CompanyCode As GBasic.GBString, ByVal Code As GBasic.GBString, ByRef Paper As GPaper) As Boolean
        ' Key lookup of a paper by company and code, with the exactly-one-row rule; a miss raises
        ' EFindPaper.
        Dim MyResult As Boolean ' valeur de retour de la fonction
        Dim Result As GBasic.GMDBResultSet = Nothing
        Dim SQLQuery As String
        Dim NbrOfRows As Integer ' retourne le nombre d'enregistrements trouvés

        MyResult = True

        SQLQuery = " SELECT CompanyCode,Code,Label,Price,Currency_CompanyCode,CurrencyCode,CashDeskStock,SequentialPaper"
        SQLQuery = SQLQuery & " FROM Paper "
        SQLQuery = SQLQuery & " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal
        SQLQuery = SQLQuery & " AND Code" & Code.VBtoSQLEgal
        MyResult = GGlobal.MDB.ExecuteQueryWithResult(SQLQuery, Result, NbrOfRows)

        If MyResult = True Then
            If NbrOfRows <> 1 Then
                GGlobal.GDI.Error.Init(GGlobal.MMessage, GMessageClassCode.EMCGData, Error_Renamed.EFindPaper, GBasic.GDeclaration.EErrorLevel.ELError, "GMPrinting", "FindPaper", CompanyCode.Value & Code.Value)
                MyResult = False
            Else
                InitPaper(Result, Paper)
            End If
        End If

        If Result IsNot Nothing Then Result.Close()

        FindPaper = MyResult
    End Function

    ' --------------------------------------------------------------------------------
    ' procedure FindFirstPaper
    '             Company                   Id de la clé primaire à trouver

    '
    ' Description : recherche facile avec une clé primaire
    '
    ' --------------------------------------------------------------------------------
    Public Function FindFirstPaper(ByVal Company As GCompany, ByVal WithSuppliers As Boolean, ByRef Paper As GPaper) As Boolean
        ' Starts a walk over papers. The company filter text comes from
        ' Company.ConfigCodeToSQLEgal with the WithSuppliers flag, so which companies are included
        ' is decided by that GCompany method. Unlike the other FindFirst methods, an empty result
        ' is reported through Error.Init with EFindFirstPaper.
        Dim MyResult As Boolean ' valeur de retour de la fonction
        MyResult = True
        Dim NbrOfRow As Integer ' retourne le nombre d'enregistrements trouvés
        Dim SQLQuery As String

        If Not Paper_Result Is Nothing Then
            Paper_Result.Close()
            Paper_Result = Nothing
        End If

        SQLQuery = " SELECT CompanyCode,Code,Label,Price,Currency_CompanyCode,CurrencyCode,CashDeskStock,SequentialPaper"
        SQLQuery = SQLQuery & " FROM Paper "
        SQLQuery = SQLQuery & " WHERE CompanyCode" & Company.ConfigCodeToSQLEgal(WithSuppliers)
        MyResult = GGlobal.MDB.ExecuteQueryWithResult(SQLQuery, Paper_Result, NbrOfRow)

        ' A count of 0 covers both an empty result and a failed query that left the count at 0;
        ' the cursor is closed only if one exists.
        If NbrOfRow = 0 Then
            GGlobal.GDI.Error.Init(GGlobal.MMessage, GMessageClassCode.EMCGData, Error_Renamed.EFindFirstPaper, GBasic.GDeclaration.EErrorLevel.ELError, "GMPrinting", "FindFirstPaper", Company.Code.Value)
            If Not Paper_Result Is Nothing Then
                Paper_Result.Close()
                Paper_Result = Nothing
            End If
            MyResult = False
        End If

        ' lecture et initialisation de l'objet
        If MyResult Then InitPaper(Paper_Result, Paper)

        FindFirstPaper = MyResult

    End Function
    ' --------------------------------------------------------------------------------
    ' procedure FindNextPaper
    ' paramètre: Paper
    '
    ' Description : lecture suivante
    '
    '
    ' --------------------------------------------------------------------------------
    Public Function FindNextPaper(ByRef Paper As GPaper) As Boolean
        ' Moves the paper cursor from FindFirstPaper on by one row. It is guarded like
        ' FindNextSupport, so calling it after the walk has ended just returns False.
        Dim MyResult As Boolean ' valeur de retour de la fonction

        MyResult = True

        ' vérifie que le canal est ouvert
        If (Paper_Result Is Nothing) Then
            MyResult = False
            Exit Function ' pas de canal ouvert et positionné
        End If

        ' lecture système de l'enregistrement suivant
        If Not Paper_Result.EOF Then Paper_Result.MoveNext()

        ' fin de fichier ?
        If Paper_Result.EOF = True Then
            MyResult = False
            Paper_Result.Close()
            Paper_Result = Nothing
        End If

        ' lecture et initialisation de l'objet
        If MyResult Then InitPaper(Paper_Result, Paper)

        FindNextPaper = MyResult

    End Function

    ' --------------------------------------------------------------------------------
    ' procedure InitPaper
    ' paramètre: Result   canal ouvert et positionné
    '            Paper  objet à initialiser
    '
    ' Description : initialisation et fixation des variables de l'objet
    '               à partir du canal
    '
    ' --------------------------------------------------------------------------------
    Private Sub InitPaper(ByVal Result As GBasic.GMDBResultSet, ByRef Paper As GPaper)

        ' Fills a GPaper from the current row by column name. The two Boolean-like columns take
        ' MDB.BaseType, like the paper insert and update.
        Paper.CompanyCode.SQLToVB(Result.rdoColumns("CompanyCode").value) ' companycode
        Paper.Code.SQLToVB(Result.rdoColumns("Code").value)
        Paper.Label.SQLToVB(Result.rdoColumns("Label").value)
        Paper.CashDeskStock.SQLToVB(Result.rdoColumns("CashDeskStock").value, MDB.BaseType)
        Paper.Currency_CompanyCode.SQLToVB(Result.rdoColumns("Currency_CompanyCode").value)
        Paper.CurrencyCode.SQLToVB(Result.rdoColumns("CurrencyCode").value)
        Paper.Price.SQLToVB(Result.rdoColumns("Price").value)
        Paper.SequentialPaper.SQLToVB(Result.rdoColumns("SequentialPaper").value, MDB.BaseType)

    End Sub
    ' --------------------------------------------------------------------------------
    ' procedure InitPrinterType
    ' paramètre: Result   canal ouvert et positionné
    '            PrinterType  objet à initialiser
    '
    ' Description : initialisation et fixation des variables de l'objet
    '               à partir du canal
    '
    ' --------------------------------------------------------------------------------
    Private Sub InitPrinterType(ByVal Result As GBasic.GMDBResultSet, ByRef PrinterType As GPrinterType)

        ' Code, PaperSource, Speed, LongWord, StopBit and ConnectType are assigned directly and
        ' converted implicitly under Option Strict Off; only Label and Parity go through SQLToVB.
        PrinterType.Code = Result.rdoColumns("Code").value ' code
        PrinterType.Label.SQLToVB(Result.rdoColumns("Label").value)
        PrinterType.PaperSource = Result.rdoColumns("PaperSource").value ' Source du papier
        PrinterType.Speed = Result.rdoColumns("Speed").value
        PrinterType.LongWord = Result.rdoColumns("LongWord").value ' LongWord
        PrinterType.Parity.SQLToVB(Result.rdoColumns("Parity").value)
        PrinterType.StopBit = Result.rdoColumns("StopBit").value
        PrinterType.ConnectType = Result.rdoColumns("Connecttype").value
    End Sub
    ' --------------------------------------------------------------------------------
    ' procedure InitPrintingFormat
    ' paramètre: Result   canal ouvert et positionné
    '            PrintingFormat  objet à initialiser
    '
    ' Description : initialisation et fixation des variables de l'objet
    '               à partir du canal
    '
    ' --------------------------------------------------------------------------------
    Public Shared Sub InitPrintingFormat(ByVal Result As GBasic.GMDBResultSet, ByVal PrintingFormat As GPrintingFormat)

        ' Public and Shared, so other code can fill a GPrintingFormat from any result set that has
        ' these twelve columns. It writes into the object it is given and moves no cursor.
        PrintingFormat.CompanyCode.SQLToVB(Result.rdoColumns("CompanyCode").value) ' Add CompanyCode
        PrintingFormat.Code.SQLToVB(Result.rdoColumns("Code").value) ' code

        ' recopie des champs
        PrintingFormat.Label.SQLToVB(Result.rdoColumns("Label").value) ' label
        PrintingFormat.XDim = Result.rdoColumns("XDim").value
        PrintingFormat.YDim = Result.rdoColumns("YDim").value
        PrintingFormat.InsertDate.SQLToVB(Result.rdoColumns("InsertDate").value)
        PrintingFormat.UpdateDate.SQLToVB(Result.rdoColumns("UpdateDate").value)
        PrintingFormat.PrinterType_Code = Result.rdoColumns("PrinterType_Code").value
        PrintingFormat.Support_CompanyCode.SQLToVB(Result.rdoColumns("Support_CompanyCode").value)
        PrintingFormat.Support_Code.SQLToVB(Result.rdoColumns("Support_Code").value)
        PrintingFormat.OPOSUsage = Result.rdoColumns("OPOSUsage").value
        PrintingFormat.ExternalRef.SQLToVB(Result.rdoColumns("ExternalRef").value)
    End Sub

    ''' <summary>
    ''' Looks up one support type by company and code. It returns Nothing both when the query fails
    ''' and when no row matches, and only the no-match case is reported with InitWithString. With
    ''' several matches, the first row returned is used.
    ''' </summary>
    Public Function FindSupportType(ByVal CompanyCode As String, ByVal Code As String) As GSupportType

        Dim query As String =
            "SELECT * FROM SupportType" &
            " WHERE CompanyCode" & GBasic.GBString.VBtoSQLEgal(CompanyCode) &
            " AND Code" & GBasic.GBString.VBtoSQLEgal(Code)

        Dim supportType As GSupportType

        Dim Result As GBasic.GMDBResultSet = Nothing
        ' ExecuteQueryWithResultNoNbr gives no row count, so emptiness is tested through EOF
        ' below.
        If Not GGlobal.MDB.ExecuteQueryWithResultNoNbr(query, Result) Then Return Nothing

        supportType = Nothing
        If Result.EOF Then
            GGlobal.GDI.Error.InitWithString("SupportType not found!",
                0, Me.GetType.ToString, System.Reflection.MethodInfo.GetCurrentMethod.ToString,
                CompanyCode & " " & Code)
        Else
            supportType = InitSupportType(Result)
        End If

        Result.Close()
        Return supportType

    End Function

    ''' <summary>
    ''' Returns all support types of a company with the given media kind. The result is Nothing when
    ''' the query fails and also when no row matches, the latter being reported as an error, so this
    ''' method never returns an empty collection.
    ''' </summary>
    Public Function FindSupportTypeByKind(ByVal CompanyCode As String, ByVal Kind As GDevice.MediaKind) As GBasic.GGenericCollection(Of GSupportType)

        Dim query As String =
            "SELECT * FROM SupportType" &
            " WHERE CompanyCode" & GBasic.GBString.VBtoSQLEgal(CompanyCode) &
            " AND Kind=" & Kind.ToSQL()

        Dim supportType As GSupportType
        Dim result As GBasic.GGenericCollection(Of GSupportType)

        Dim row As GBasic.GMDBResultSet = Nothing
        If Not GGlobal.MDB.ExecuteQueryWithResultNoNbr(query, row) Then Return Nothing

        supportType = Nothing
        result = Nothing
        If row.EOF Then
            GGlobal.GDI.Error.InitWithString("SupportType not found!",
                0, Me.GetType.ToString, System.Reflection.MethodInfo.GetCurrentMethod.ToString,
                CompanyCode & " " & Kind.ToString())
        Else
            result = New GBasic.GGenericCollection(Of GSupportType)
            While Not row.EOF
                supportType = InitSupportType(row)
                result.Add(supportType)
                row.MoveNext()
            End While
        End If

        row.Close()

        Return result

    End Function

    Private Function InitSupportType(ByVal Result As GBasic.GMDBResultSet) As GSupportType

        ' Unlike the other Init routines, this builds and returns a new GSupportType instead of
        ' filling one passed in; text columns go through GBString.ConvertFromSQL and Kind through
        ' MediaKind.FromSQL.
        Dim supportType As New GSupportType

        With supportType
            .CompanyCode = GBasic.GBString.ConvertFromSQL(Result.rdoColumns("CompanyCode").value)
            .Code = GBasic.GBString.ConvertFromSQL(Result.rdoColumns("Code").value)
            .Label = GBasic.GBString.ConvertFromSQL(Result.rdoColumns("Label").value)
            .Kind = GDevice.MediaKind.FromSQL(Result.rdoColumns("Kind").value)
            .EraseLength = Result.rdoColumns("EraseLength").value
        End With

        Return supportType

    End Function


    ' Create/Update/Delete Support Type
    '----------------------------------
    Public Function AddNewSupportType(
            ByVal SupportType As GSupportType,
            ByVal coderHeatings As GCoderHeating(),
            ByVal GCommit As Boolean) As Boolean

        ' Inserts a support type and then, if coderHeatings is not Nothing, adds each of its coder
        ' heatings. All of this runs under one transaction when GCommit is True.
        Dim MyResult As Boolean = True
        Dim SQLQuery As String

        SQLQuery =
            "INSERT INTO SupportType (CompanyCode,Code,Label,Kind,EraseLength)" &
            " VALUES (" &
            GBasic.GBString.VBtoSQL(SupportType.CompanyCode) &
            "," & GBasic.GBString.VBtoSQL(SupportType.Code) &
            "," & GBasic.GBString.VBtoSQL(SupportType.Label) &
            "," & SupportType.Kind.ToSQL() &
            "," & SupportType.EraseLength.ToString() &
            ")"

        If GCommit Then MyResult = GGlobal.MDB.BeginTransaction()

        If MyResult Then
            MyResult = GGlobal.MDB.ExecuteQuery(SQLQuery)
        End If

        ' Each heating's own AddNew is called with False while this method's transaction, if any,
        ' is still open. The loop stops at the first failure, so later heatings are not added and
        ' that failure becomes the method's result.
        If MyResult AndAlso coderHeatings IsNot Nothing Then
            For Each coderHeating As GCoderHeating In coderHeatings
                MyResult = coderHeating.AddNew(False)
                If Not MyResult Then Exit For
            Next
        End If

        If GCommit Then GGlobal.MDB.EndTransaction(MyResult)

        If Not MyResult Then
            GGlobal.GDI.Error.Class = "GMPrinting"
            GGlobal.GDI.Error.Method = "AddNewSupportType"
            GGlobal.GDI.Error.Info = SupportType.CompanyCode & " " & SupportType.Code
        End If

        Return MyResult

    End Function

    Public Function UpdateSupportType(
            ByVal SupportType As GSupportType,
            ByVal coderHeatings As GCoderHeating(),
            ByVal GCommit As Boolean) As Boolean

        ' Updates a support type's label, kind and erase length, then replaces its coder heatings.
        ' Example: stored heatings A and B and a new list [C] leave only C; passing Nothing leaves
        ' none.
        Dim MyResult As Boolean = True
        Dim SQLQuery As String

        SQLQuery = " UPDATE SupportType SET "
        SQLQuery &= "  Label = " & GBasic.GBString.VBtoSQL(SupportType.Label)
        SQLQuery &= ", Kind = " & SupportType.Kind.ToSQL()
        SQLQuery &= ", EraseLength = " & SupportType.EraseLength.ToString()
        SQLQuery &= " WHERE CompanyCode" & GBasic.GBString.VBtoSQLEgal(SupportType.CompanyCode)
        SQLQuery &= " AND Code" & GBasic.GBString.VBtoSQLEgal(SupportType.Code)

        If GCommit Then MyResult = GGlobal.MDB.BeginTransaction()

        If MyResult Then
            MyResult = GGlobal.MDB.ExecuteQuery(SQLQuery)
        End If

        ' All stored heatings of this support type are deleted before the new list is added, so
        ' the list passed in becomes the full set. If this delete fails, no heating is added.
        If MyResult Then
            MyResult = Me.DeleteAllCoderHeating(SupportType.CompanyCode, SupportType.Code)
        End If

        If MyResult AndAlso coderHeatings IsNot Nothing Then
            For Each coderHeating As GCoderHeating In coderHeatings
                MyResult = coderHeating.AddNew(False)
                If Not MyResult Then Exit For
            Next
        End If

        If GCommit Then GGlobal.MDB.EndTransaction(MyResult)

        If Not MyResult Then
            GGlobal.GDI.Error.Class = "GMPrinting"
            GGlobal.GDI.Error.Method = "UpdateSupportType"
            GGlobal.GDI.Error.Info = SupportType.CompanyCode & " " & SupportType.Code
        End If

        Return MyResult

    End Function

    Public Function DeleteSupportType(ByVal SupportType As GSupportType, ByVal GCommit As Boolean) As Boolean

        ' Deletes the support type's coder heatings first and then the SupportType row, so no
        ' heating is left pointing at a removed type. If the heating delete fails, the type row is
        ' not deleted.
        Dim MyResult As Boolean = True
        Dim SQLQuery As String

        SQLQuery = " DELETE FROM SupportType "
        SQLQuery &= " WHERE CompanyCode" & GBasic.GBString.VBtoSQLEgal(SupportType.CompanyCode)
        SQLQuery &= " AND Code" & GBasic.GBString.VBtoSQLEgal(SupportType.Code)

        If GCommit Then MyResult = GGlobal.MDB.BeginTransaction()

        If MyResult Then
            MyResult = Me.DeleteAllCoderHeating(SupportType.CompanyCode, SupportType.Code)
        End If

        If MyResult Then
            MyResult = GGlobal.MDB.ExecuteQuery(SQLQuery)
        End If

        If GCommit Then GGlobal.MDB.EndTransaction(MyResult)

        If Not MyResult Then
            GGlobal.GDI.Error.Class = "GMPrinting"
            GGlobal.GDI.Error.Method = "DeleteSupportType"
            GGlobal.GDI.Error.Info = SupportType.CompanyCode & " " & SupportType.Code
        End If

        Return MyResult

    End Function


    ' Find/Create/Update/Delete Coder Heating
    '----------------------------------------
    Public Function FindCoderHeating(
            ByVal supportType As GBasic.GCodeAndCompany,
            ByVal CoderFamily As GDevice.CoderFamily,
            ByVal cashDesk As GBasic.GCodeAndCompany) As GCoderHeating

        ' Finds the heating setting for one support type, coder family and cash desk. The
        ' cash-desk part of the filter is read from the _cashDesk fields of a new GCoderHeating
        ' after the values from cashDesk have been assigned; when cashDesk is Nothing, the filter
        ' uses whatever a new GCoderHeating holds. The result is Nothing on a query failure or on
        ' no match, and only the no-match case is reported.
        Dim coderHeating As New GCoderHeating
        If cashDesk IsNot Nothing Then
            coderHeating.cashDesk_Code = cashDesk.Code
            coderHeating.CashDesk_CompanyCode = cashDesk.CompanyCode
        End If

        Dim SQLQuery As String

        SQLQuery = "SELECT * FROM CoderHeating"
        SQLQuery &= " WHERE SupportType_CompanyCode" & GBasic.GBString.VBtoSQLEgal(supportType.CompanyCode)
        SQLQuery &= " AND SupportType_Code" & GBasic.GBString.VBtoSQLEgal(supportType.Code)
        SQLQuery &= " AND CoderFamily=" & CoderFamily.ToSQL()
        SQLQuery &= " AND CashDesk_CompanyCode" & GBasic.GBString.VBtoSQLEgal(coderHeating._cashDesk_CompanyCode)
        SQLQuery &= " AND CashDesk_Code" & GBasic.GBString.VBtoSQLEgal(coderHeating._cashDesk_Code)

        Dim Result As GBasic.GMDBResultSet = Nothing
        If Not GGlobal.MDB.ExecuteQueryWithResultNoNbr(SQLQuery, Result) Then Return Nothing

        Dim resultCoderHeating As GCoderHeating = Nothing
        If Result.EOF Then
            GGlobal.GDI.Error.InitWithString("CoderHeating not found!",
                0, Me.GetType.ToString, System.Reflection.MethodInfo.GetCurrentMethod.ToString,
                supportType.CompanyCode & " " & supportType.Code & " " & CoderFamily.ToString)
        Else
            resultCoderHeating = InitCoderheating(Result)
        End If

        Result.Close()

        Return resultCoderHeating

    End Function

    Private Function DeleteAllCoderHeating(
            ByVal SupportType_CompanyCode As String,
            ByVal SupportType_Code As String) As Boolean

        ' Removes every coder heating of one support type, across all cash desks and coder
        ' families. It has no GCommit flag and sets no error context, so it runs inside whatever
        ' transaction the caller holds; UpdateSupportType and DeleteSupportType call it for that
        ' reason.
        Dim SQLQuery As String

        SQLQuery = "DELETE FROM CoderHeating"
        SQLQuery &= " WHERE SupportType_CompanyCode" & GBasic.GBString.VBtoSQLEgal(SupportType_CompanyCode)
        SQLQuery &= " AND SupportType_Code" & GBasic.GBString.VBtoSQLEgal(SupportType_Code)

        Return GGlobal.MDB.ExecuteQuery(SQLQuery)

    End Function

    Public Function FindAllCoderHeating(
            ByVal SupportType_CompanyCode As String,
            ByVal SupportType_Code As String) As GCoderHeating()

        ' Returns all heatings of a support type ordered by cash-desk company, cash-desk code and
        ' coder family. The result is Nothing on a query failure and an empty array when no row
        ' matches.
        Dim SQLQuery As String

        SQLQuery = "SELECT * FROM CoderHeating"
        SQLQuery &= " WHERE SupportType_CompanyCode" & GBasic.GBString.VBtoSQLEgal(SupportType_CompanyCode)
        SQLQuery &= " AND SupportType_Code" & GBasic.GBString.VBtoSQLEgal(SupportType_Code)
        SQLQuery &= " ORDER BY CashDesk_CompanyCode, CashDesk_Code, CoderFamily"

        Dim Result As GBasic.GMDBResultSet = Nothing
        If Not GGlobal.MDB.ExecuteQueryWithResultNoNbr(SQLQuery, Result) Then Return Nothing

        Dim resultCoderHeatings As New List(Of GCoderHeating)
        While Not Result.EOF
            resultCoderHeatings.Add(InitCoderheating(Result))
            Result.MoveNext()
        End While

        Result.Close()

        Return resultCoderHeatings.ToArray()

    End Function

    Private Function InitCoderheating(ByVal Result As GBasic.GMDBResultSet) As GCoderHeating

        ' Builds a new GCoderHeating from the current row. The cash-desk columns are written to
        ' the _cashDesk fields, the same fields the lookup, update and delete filters read, and
        ' the strobe and pressure values are assigned directly.
        Dim coderHeating As New GCoderHeating

        With coderHeating
            ._cashDesk_CompanyCode = GBasic.GBString.ConvertFromSQL(Result.rdoColumns("CashDesk_CompanyCode").value)
            ._cashDesk_Code = GBasic.GBString.ConvertFromSQL(Result.rdoColumns("CashDesk_Code").value)
            .SupportType_CompanyCode = GBasic.GBString.ConvertFromSQL(Result.rdoColumns("SupportType_CompanyCode").value)
            .SupportType_Code = GBasic.GBString.ConvertFromSQL(Result.rdoColumns("SupportType_Code").value)
            .CoderFamily = GDevice.CoderFamily.FromSQL(Result.rdoColumns("CoderFamily").value)
            .UseMetamorphosis = Result.rdoColumns("UseMetamorphosis").value
            .PrintStrobe = Result.rdoColumns("PrintStrobe").value
            .EraseStrobe = Result.rdoColumns("EraseStrobe").value
            .FastEraseStrobe = Result.rdoColumns("FastEraseStrobe").value
            .Pressure = Result.rdoColumns("Pressure").value
        End With

        Return coderHeating

    End Function

    Public Function AddNewCoderHeating(ByVal CoderHeating As GCoderHeating, ByVal GCommit As Boolean) As Boolean

        ' Inserts one coder heating. Its five-part key is the cash desk (company, code), the
        ' support type (company, code) and the coder family. UseMetamorphosis goes through
        ' GBBoolean.VBtoSQL with MDB.BaseType, and the strobe and pressure values are written with
        ' ToString.
        Dim MyResult As Boolean = True
        Dim SQLQuery As String

        SQLQuery = "INSERT INTO CoderHeating (CashDesk_CompanyCode,CashDesk_Code,SupportType_CompanyCode,SupportType_Code,CoderFamily,UseMetamorphosis,PrintStrobe,EraseStrobe,FastEraseStrobe,Pressure)"
        SQLQuery &= " VALUES ("
        SQLQuery &= GBasic.GBString.VBtoSQL(CoderHeating._cashDesk_CompanyCode)
        SQLQuery &= "," & GBasic.GBString.VBtoSQL(CoderHeating._cashDesk_Code)
        SQLQuery &= "," & GBasic.GBString.VBtoSQL(CoderHeating.SupportType_CompanyCode)
        SQLQuery &= "," & GBasic.GBString.VBtoSQL(CoderHeating.SupportType_Code)
        SQLQuery &= "," & CoderHeating.CoderFamily.ToSQL()
        SQLQuery &= "," & GBasic.GBBoolean.VBtoSQL(CoderHeating.UseMetamorphosis, MDB.BaseType)
        SQLQuery &= "," & CoderHeating.PrintStrobe.ToString()
        SQLQuery &= "," & CoderHeating.EraseStrobe.ToString()
        SQLQuery &= "," & CoderHeating.FastEraseStrobe.ToString()
        SQLQuery &= "," & CoderHeating.Pressure.ToString()
        SQLQuery &= ")"

        If GCommit Then MyResult = MDB.BeginTransaction

        If MyResult Then ' Insertion Decription
            MyResult = MDB.ExecuteQuery(SQLQuery)
        End If

        If GCommit Then
            GGlobal.MDB.EndTransaction(MyResult)
        End If

        If Not MyResult Then
            GGlobal.GDI.Error.Class = "GMPrinting"
            GGlobal.GDI.Error.Method = "AddNewCoderHeating"
            GGlobal.GDI.Error.Info = CoderHeating.SupportType_CompanyCode & " " & CoderHeating.SupportType_Code & " " & CoderHeating.CoderFamily.Value
        End If

        Return MyResult

    End Function

    Public Function UpdateCoderHeating(
            ByVal CoderHeating As GCoderHeating,
            ByVal GCommit As Boolean) As Boolean

        ' Rewrites only the metamorphosis flag, the three strobe values and the pressure; all five
        ' key parts are in the WHERE clause, so the key cannot be changed here.
        Dim MyResult As Boolean = True
        Dim SQLQuery As String

        SQLQuery = " UPDATE CoderHeating SET "
        SQLQuery &= "  UseMetamorphosis=" & GBasic.GBBoolean.VBtoSQL(CoderHeating.UseMetamorphosis, MDB.BaseType)
        SQLQuery &= ", PrintStrobe=" & CoderHeating.PrintStrobe.ToString()
        SQLQuery &= ", EraseStrobe=" & CoderHeating.EraseStrobe.ToString()
        SQLQuery &= ", FastEraseStrobe=" & CoderHeating.FastEraseStrobe.ToString()
        SQLQuery &= ", Pressure=" & CoderHeating.Pressure.ToString()
        SQLQuery &= " WHERE SupportType_CompanyCode" & GBasic.GBString.VBtoSQLEgal(CoderHeating.SupportType_CompanyCode)
        SQLQuery &= " AND SupportType_Code" & GBasic.GBString.VBtoSQLEgal(CoderHeating.SupportType_Code)
        SQLQuery &= " AND CoderFamily=" & CoderHeating.CoderFamily.ToSQL()
        SQLQuery &= " AND CashDesk_CompanyCode" & GBasic.GBString.VBtoSQLEgal(CoderHeating._cashDesk_CompanyCode)
        SQLQuery &= " AND CashDesk_Code" & GBasic.GBString.VBtoSQLEgal(CoderHeating._cashDesk_Code)

        If GCommit Then MyResult = MDB.BeginTransaction

        If MyResult Then
            MyResult = MDB.ExecuteQuery(SQLQuery)
        End If

        If GCommit Then
            GGlobal.MDB.EndTransaction(MyResult)
        End If

        If Not MyResult Then
            GGlobal.GDI.Error.Class = "GMPrinting"
            GGlobal.GDI.Error.Method = "UpdateCoderHeating"
            GGlobal.GDI.Error.Info = CoderHeating.SupportType_CompanyCode & " " & CoderHeating.SupportType_Code & " " & CoderHeating.CoderFamily.Value
        End If

        Return MyResult

    End Function

    Public Function DeleteCoderHeating(
            ByVal CoderHeating As GCoderHeating,
            ByVal GCommit As Boolean) As Boolean

        ' Deletes a single heating by its five-part key, unlike DeleteAllCoderHeating, which
        ' removes every heating of a support type.
        Dim MyResult As Boolean = True
        Dim SQLQuery As String

        SQLQuery = " DELETE FROM CoderHeating "
        SQLQuery &= " WHERE SupportType_CompanyCode" & GBasic.GBString.VBtoSQLEgal(CoderHeating.SupportType_CompanyCode)
        SQLQuery &= " AND SupportType_Code" & GBasic.GBString.VBtoSQLEgal(CoderHeating.SupportType_Code)
        SQLQuery &= " AND CoderFamily=" & CoderHeating.CoderFamily.ToSQL()
        SQLQuery &= " AND CashDesk_CompanyCode" & GBasic.GBString.VBtoSQLEgal(CoderHeating._cashDesk_CompanyCode)
        SQLQuery &= " AND CashDesk_Code" & GBasic.GBString.VBtoSQLEgal(CoderHeating._cashDesk_Code)

        If GCommit Then MyResult = GGlobal.MDB.BeginTransaction()
        If MyResult Then
            MyResult = GGlobal.MDB.ExecuteQuery(SQLQuery)
        End If
        If GCommit Then GGlobal.MDB.EndTransaction(MyResult)

        If Not MyResult Then
            GGlobal.GDI.Error.Class = "GMPrinting"
            GGlobal.GDI.Error.Method = "DeleteCoderHeating"
            GGlobal.GDI.Error.Info = CoderHeating.SupportType_CompanyCode & " " & CoderHeating.SupportType_Code & " " & CoderHeating.CoderFamily.Value
        End If

        Return MyResult

    End Function


End Class
