''' <summary>
''' A print (or card-reading) request for one printer: its fields, backgrounds, ticket codes and
''' customer informations. Requests are queued in GDevice.MDB (AddNew), where the printing task
''' (GTskPrinting, GProcessDevice) and the driver keep their status (UpdateInProcess) and the one who
''' queued them waits for it (WaitingStatus).
''' </summary>
Public Class GRequest
    ''' <summary>
    ''' Key of the Request row, and Request_Id of its child rows. It is 0 until AddNew sets it to
    ''' the highest stored Id plus one, or Load reads it back. UpdateInProcess, DeleteWait and
    ''' WaitingStatus all find the stored request through it.
    ''' </summary>
    Friend Id As Integer

    Public CashDeskCode As New GBasic.GBString
    Public Code As New GBasic.GBString
    Public CompanyCode As New GBasic.GBString
    Public UserCode As New GBasic.GBString
    Public ClientCode As New GBasic.GBString
    Public TicketCode As New GBasic.GBString
    Public SerialNumber As New GBasic.GBString
    Public StartValidityDate As New GBasic.GBDate
    Public StopValidityDate As New GBasic.GBDate
    Public LocalPrinterCode As Short
    Public DistantPrinterCode As Short
    ''' <summary>
    ''' Starts at 1 for a new request; Load overwrites it with the stored value, as it does
    ''' NumberOfPrinted.
    ''' </summary>
    Public Quantity As Short = 1
    Public NumberOfPrinted As Short
    Public Status As GDeclaration.ERequestStatus
    Public RequestType As GDeclaration.ERequestType
    Public PaperSource As GDeclaration.EPaperSource
    Public IsSpecimen As Boolean
    Public EndBatch As Boolean
    Public PrintingFormatXDim As Integer
    Public PrintingFormatYDim As Integer
    Public RFields As New GCollectionGRField
    Public RBackGrounds As New GCollectionGRBackground
    Public RTicketsCodes As New GCollectionGRTicketCode
    Public RMoreInfos As New GBasic.GGenericCollection(Of GRMoreInfo)

    ''' <summary>
    ''' The customer the card is personalised for (the request's ClientCode), or Nothing when the
    ''' request names none: the card read then belongs to whoever holds its serial number.
    ''' </summary>
    Public ReadOnly Property PersoClient As GRPersoClient
        Get
            ' An empty ClientCode gives Nothing. Otherwise each read builds a new GRPersoClient,
            ' so changes made to the returned object are not kept by the request.
            If ClientCode.Value = "" Then Return Nothing
            Return New GRPersoClient With {.ClientCode = ClientCode.Value}
        End Get
    End Property

    ''' <summary>
    ''' One-based cursors shared by the FindFirst/FindNext pairs of this request: a FindFirst call
    ''' restarts its walk for every caller.
    ''' </summary>
    Private _nextField As Integer
    Private _nextBackground As Integer

    ''' <summary>Names the request in messages and files: cash desk, code and printer.</summary>
    Public Function BuildFileName() As String
        ' The name joins cash desk, code and printer code with underscores; for example, cash desk
        ' "C1", code "42" and printer 3 give "C1_42_3".
        Return CashDeskCode.Value & "_" & Code.Value & "_" & LocalPrinterCode
    End Function

#Region "Fields, backgrounds, informations"
    ''' <summary>Copies the first field into Field (the request's own stays as it is); False when there is none.</summary>
    Public Function FindFirstField(ByRef Field As GRField) As Boolean
        ' The collections are read from index 1, as Insert numbers them, so the walk restarts
        ' there.
        _nextField = 1
        Return FindNextField(Field)
    End Function

    Public Function FindNextField(ByRef Field As GRField) As Boolean
        ' With two fields, FindFirstField returns field 1 (cursor 2), FindNextField returns field
        ' 2 (cursor 3), and the next call returns False. The cursor then stays past the end until
        ' FindFirstField resets it.
        If RFields Is Nothing OrElse _nextField > RFields.Count Then Return False
        ' A caller's existing GRField is overwritten in place by CloneTo; only a Nothing argument
        ' gets a new object. Either way the request's own field is not shared.
        If Field Is Nothing Then Field = New GRField
        RFields.Item(_nextField).CloneTo(Field)
        _nextField += 1
        Return True
    End Function

    Public Function FindFirstBackground(ByRef Background As GRBackground) As Boolean
        _nextBackground = 1
        Return FindNextBackground(Background)
    End Function

    Public Function FindNextBackground(ByRef Background As GRBackground) As Boolean
        If RBackGrounds Is Nothing OrElse _nextBackground > RBackGrounds.Count Then Return False
        If Background Is Nothing Then Background = New GRBackground
        ' Only the code is copied into the caller's object, so the stored background is never
        ' handed out.
        Background.BackgroundCode = RBackGrounds.Item(_nextBackground).BackgroundCode
        _nextBackground += 1
        Return True
    End Function

    ''' <summary>The information of that company and code that the request carries, or Nothing.</summary>
    Public Function FindMoreInfo(ByVal CompanyCode As String, ByVal Code As String) As GRMoreInfo
        ' Both codes must match exactly; when two informations share them, the first added wins.
        For Each info As GRMoreInfo In RMoreInfos
            If info.CompanyCode = CompanyCode AndAlso info.Code = Code Then Return info
        Next
        Return Nothing
    End Function
#End Region

#Region "Queue (GDevice.MDB)"
    ''' <summary>Queues the request with its fields, backgrounds, ticket codes and informations.</summary>
    Public Function AddNew() As Boolean
        ' MAX(Id) and the insert run under the same shared lock, so two AddNew calls in this
        ' process cannot take the same Id.
        SyncLock GGDevice.DBLock
            Dim db As GBasic.GMDB = Database()
            If db Is Nothing Then Return False
            Dim table As DataTable = Nothing
            ' On an empty Request table MAX gives DBNull, which NullTo turns into 0, so the first
            ' request gets Id 1.
            If Not db.ExecuteQueryWithResultNoNbr("SELECT MAX(Id) AS LastId FROM Request", table) Then Return False
            Id = CInt(GPrinterType.NullTo(table.Rows(0)("LastId"), 0)) + 1
            db.BeginTransaction()
            ' With True, the fields, backgrounds and informations are written too, and all rows
            ' are in one transaction ended with Insert's outcome.
            Dim ok As Boolean = Insert(db, True)
            db.EndTransaction(ok)
            Return ok
        End SyncLock
    End Function

    ''' <summary>Stores the status, the number printed, the serial number and the ticket codes' serial numbers.</summary>
    Public Function UpdateInProcess() As Boolean
        SyncLock GGDevice.DBLock
            Dim db As GBasic.GMDB = Database()
            If db Is Nothing Then Return False
            db.BeginTransaction()
            ' The Request row and ticket rows are replaced by delete-then-insert, while fields,
            ' backgrounds and informations are left in place; Insert is therefore called with
            ' False. AndAlso skips the later steps once one fails.
            Dim ok As Boolean = db.ExecuteQuery("DELETE FROM Request WHERE Id=" & Id) AndAlso
                                db.ExecuteQuery("DELETE FROM RequestTicketCode WHERE Request_Id=" & Id) AndAlso
                                Insert(db, False)
            db.EndTransaction(ok)
            Return ok
        End SyncLock
    End Function

    ''' <summary>Removes the requests of this cash desk that are still being processed.</summary>
    Public Function DeleteInProcess(ByVal GCommit As Boolean) As Boolean
        Dim ok As Boolean = True
        ' Placing ok after AndAlso makes DeleteWait run for every matching request, even after an
        ' earlier failure. Each deletion is its own transaction.
        For Each r As GRequest In FindAll(GDeclaration.ERequestStatus.eProcessing)
            If r.CashDeskCode.Value = CashDeskCode.Value Then ok = r.DeleteWait() AndAlso ok
        Next
        Return ok
    End Function

    ''' <summary>Removes this request from the queue.</summary>
    Public Function DeleteWait() As Boolean
        SyncLock GGDevice.DBLock
            Dim db As GBasic.GMDB = Database()
            If db Is Nothing Then Return False
            db.BeginTransaction()
            Dim ok As Boolean = True
            ' Each string is a table with its key column, completed with "=" and the Id; for Id 7
            ' the second becomes "DELETE FROM RequestField WHERE Request_Id=7".
            For Each table As String In {"Request WHERE Id", "RequestField WHERE Request_Id", "RequestBackground WHERE Request_Id",
                                         "RequestTicketCode WHERE Request_Id", "RequestMoreInfo WHERE Request_Id"}
                ' Once ok is False, AndAlso skips the remaining deletes, and the transaction ends
                ' with False.
                ok = ok AndAlso db.ExecuteQuery("DELETE FROM " & table & "=" & Id)
            Next
            db.EndTransaction(ok)
            Return ok
        End SyncLock
    End Function

    ''' <summary>
    ''' Shows the wait form (header: label and printer) until the printing task has answered; True
    ''' when the request ended Eok. The request is then read back (status, serial number, tickets).
    ''' False too when the operator cancels.
    ''' </summary>
    Public Function WaitingStatus(ByVal Label As String, ByVal PrinterName As String, ByVal LocalPrinterCode As Short) As Boolean
        Dim form As New frmWaitForTicket
        ' A badge request asks the operator to put a keycard; every other request asks to insert a
        ' ticket.
        Dim mode As GDeclaration.WaitForTicketModeEnum = If(RequestType = GDeclaration.ERequestType.eGTSKBadgeOnClient,
            GDeclaration.WaitForTicketModeEnum.PutKeycard, GDeclaration.WaitForTicketModeEnum.InsertTicket)
        form.ShowWaitForm(mode, Label & " - " & PrinterName & " (" & LocalPrinterCode & ")")
        Dim current As GRequest = Nothing
        ' The stored request is polled every 100 ms. DoEvents keeps the form responsive, so a
        ' cancel is seen at the top of the next pass.
        Do
            Application.DoEvents()
            If form.UserCanceled Then Exit Do
            current = Find(Id)
            ' A request removed from the queue, for example by DeleteWait, ends the wait with
            ' False.
            If current Is Nothing Then Exit Do
            Select Case current.Status
                ' These four statuses mean the task has not answered yet; any other status is
                ' final.
                Case GDeclaration.ERequestStatus.eBeforeProcess, GDeclaration.ERequestStatus.eProcessing,
                     GDeclaration.ERequestStatus.Eprinting, GDeclaration.ERequestStatus.Eready
                    Threading.Thread.Sleep(100)
                Case Else
                    Exit Do
            End Select
        Loop
        ' The form may already be disposed if the operator closed it.
        If Not form.IsDisposed Then form.Close()
        If form.UserCanceled OrElse current Is Nothing Then Return False
        ' Only what the task and driver store through UpdateInProcess is copied back.
        ' RTicketsCodes is replaced by the loaded collection, with the permission serial numbers
        ' written there.
        Status = current.Status
        NumberOfPrinted = current.NumberOfPrinted
        SerialNumber.Value = current.SerialNumber.Value
        RTicketsCodes = current.RTicketsCodes
        Return Status = GDeclaration.ERequestStatus.Eok
    End Function

    ''' <summary>The requests of that status, oldest first, whole.</summary>
    Friend Shared Function FindAll(ByVal status As GDeclaration.ERequestStatus) As List(Of GRequest)
        ' Load orders by Id, and AddNew gives ascending Ids, so the oldest request comes first.
        Return Load("Status=" & CInt(status))
    End Function

    Friend Shared Function Find(ByVal id As Integer) As GRequest
        Dim found As List(Of GRequest) = Load("Id=" & id)
        ' Nothing when no row has that Id, or when the database can't be read.
        Return If(found.Count = 0, Nothing, found(0))
    End Function

    Private Shared Function Database() As GBasic.GMDB
        ' ConnectDB is asked on every call; Nothing, when there is no GGDevice or it can't
        ' connect, makes callers return False or an empty list.
        If GGlobal.GDevI Is Nothing OrElse Not GGlobal.GDevI.ConnectDB() Then Return Nothing
        Return GGlobal.GDevI.MDB
    End Function

    Private Shared Function Load(ByVal condition As String) As List(Of GRequest)
        Dim requests As New List(Of GRequest)
        SyncLock GGDevice.DBLock
            Dim db As GBasic.GMDB = Database()
            Dim table As DataTable = Nothing
            ' A failed query returns an empty list, just as no matching rows would.
            If db Is Nothing OrElse Not db.ExecuteQueryWithResultNoNbr("SELECT * FROM Request WHERE " & condition & " ORDER BY Id", table) Then Return requests
            For Each row As DataRow In table.Rows
                Dim r As New GRequest
                r.Id = CInt(row("Id"))
                ' Text maps DBNull to "", so missing codes read as empty strings.
                r.CashDeskCode.Value = Text(row("CashDeskCode"))
                r.Code.Value = Text(row("Code"))
                r.CompanyCode.Value = Text(row("CompanyCode"))
                r.UserCode.Value = Text(row("UserCode"))
                r.ClientCode.Value = Text(row("ClientCode"))
                r.TicketCode.Value = Text(row("TicketCode"))
                r.SerialNumber.Value = Text(row("SerialNumber"))
                ' A null date leaves the GBDate as it was constructed.
                If Not IsDBNull(row("StartValidityDate")) Then r.StartValidityDate.Value = CDate(row("StartValidityDate"))
                If Not IsDBNull(row("StopValidityDate")) Then r.StopValidityDate.Value = CDate(row("StopValidityDate"))
                r.LocalPrinterCode = CShort(row("LocalPrinterCode"))
                r.DistantPrinterCode = CShort(row("DistantPrinterCode"))
                r.Quantity = CShort(row("Quantity"))
                r.NumberOfPrinted = CShort(row("NumberOfPrinted"))
                r.Status = CInt(row("Status"))
                r.RequestType = CInt(row("RequestType"))
                r.PaperSource = CInt(row("PaperSource"))
                r.IsSpecimen = CBool(row("IsSpecimen"))
                r.EndBatch = CBool(row("EndBatch"))
                r.PrintingFormatXDim = CInt(row("PrintingFormatXDim"))
                r.PrintingFormatYDim = CInt(row("PrintingFormatYDim"))
                ' Children come back ordered by Num, which Insert writes as 1 to Count, so
                ' collection order survives the round trip.
                For Each child As DataRow In Children(db, "RequestField", r.Id)
                    r.RFields.Add(New GRField With {.FieldType = CInt(child("FieldType")), .Info = Text(child("Info")),
                        .XPos = CInt(child("XPos")), .YPos = CInt(child("YPos")), .XDim = CInt(child("XDim")), .YDim = CInt(child("YDim")),
                        .WritingDirection = CInt(child("WritingDirection")), .Style = CInt(child("Style")),
                        .Format = CInt(child("Format")), .AutoIncr = CInt(child("AutoIncr"))})
                Next
                For Each child As DataRow In Children(db, "RequestBackground", r.Id)
                    r.RBackGrounds.Add(New GRBackground With {.BackgroundCode = Text(child("BackgroundCode"))})
                Next
                For Each child As DataRow In Children(db, "RequestTicketCode", r.Id)
                    r.RTicketsCodes.Add(New GRTicketCode With {.TicketCode = Text(child("TicketCode")), .PermissionUPID = Text(child("PermissionUPID")),
                        .PermissionSerialNumber = Text(child("PermissionSerialNumber")), .DomainNumber = CInt(child("DomainNumber"))})
                Next
                For Each child As DataRow In Children(db, "RequestMoreInfo", r.Id)
                    r.RMoreInfos.Add(New GRMoreInfo With {.CompanyCode = Text(child("CompanyCode")), .Code = Text(child("Code")), .Value = Text(child("Value"))})
                Next
                requests.Add(r)
            Next
        End SyncLock
        Return requests
    End Function

    Private Shared Function Children(ByVal db As GBasic.GMDB, ByVal table As String, ByVal id As Integer) As DataRowCollection
        Dim rows As DataTable = Nothing
        ' A failed child query gives an empty table, so that collection is simply left empty.
        If Not db.ExecuteQueryWithResultNoNbr("SELECT * FROM " & table & " WHERE Request_Id=" & id & " ORDER BY Num", rows) Then rows = New DataTable
        Return rows.Rows
    End Function

    Private Shared Function Text(ByVal value As Object) As String
        Return CStr(GPrinterType.NullTo(value, ""))
    End Function

    ''' <summary>Writes the request's row and its ticket codes, and with all its fields, backgrounds and informations.</summary>
    Private Function Insert(ByVal db As GBasic.GMDB, ByVal all As Boolean) As Boolean
        ' Column names match the Request table. The columns are untyped (see Columns), so values
        ' go to InsertDataTable as they are.
        Dim request As DataTable = Columns("Id", "CashDeskCode", "Code", "CompanyCode", "UserCode", "ClientCode", "TicketCode", "SerialNumber",
            "StartValidityDate", "StopValidityDate", "LocalPrinterCode", "DistantPrinterCode", "Quantity", "NumberOfPrinted", "Status",
            "RequestType", "PaperSource", "IsSpecimen", "EndBatch", "PrintingFormatXDim", "PrintingFormatYDim")
        request.Rows.Add(Id, CashDeskCode.Value, Code.Value, CompanyCode.Value, UserCode.Value, ClientCode.Value, TicketCode.Value, SerialNumber.Value,
            StartValidityDate.Value, StopValidityDate.Value, LocalPrinterCode, DistantPrinterCode, Quantity, NumberOfPrinted, CInt(Status),
            CInt(RequestType), CInt(PaperSource), IsSpecimen, EndBatch, PrintingFormatXDim, PrintingFormatYDim)
        Dim tickets As DataTable = Columns("Request_Id", "Num", "TicketCode", "PermissionUPID", "PermissionSerialNumber", "DomainNumber")
        ' Ticket codes are written on both paths, because UpdateInProcess deletes them before
        ' calling this; Num starts at 1.
        If RTicketsCodes IsNot Nothing Then
            For i As Integer = 1 To RTicketsCodes.Count
                With RTicketsCodes.Item(i)
                    tickets.Rows.Add(Id, i, .TicketCode, .PermissionUPID, .PermissionSerialNumber, .DomainNumber)
                End With
            Next
        End If
        Dim tables As New List(Of KeyValuePair(Of String, DataTable))
        tables.Add(New KeyValuePair(Of String, DataTable)("Request", request))
        tables.Add(New KeyValuePair(Of String, DataTable)("RequestTicketCode", tickets))
        ' The all flag is False on update because those child rows were not deleted; writing them
        ' again would duplicate them.
        If all Then
            Dim fields As DataTable = Columns("Request_Id", "Num", "FieldType", "Info", "XPos", "YPos", "XDim", "YDim", "WritingDirection", "Style", "Format", "AutoIncr")
            For i As Integer = 1 To RFields.Count
                With RFields.Item(i)
                    fields.Rows.Add(Id, i, CInt(.FieldType), .Info, .XPos, .YPos, .XDim, .YDim, CInt(.WritingDirection), .Style, .Format, .AutoIncr)
                End With
            Next
            Dim backgrounds As DataTable = Columns("Request_Id", "Num", "BackgroundCode")
            For i As Integer = 1 To RBackGrounds.Count
                backgrounds.Rows.Add(Id, i, RBackGrounds.Item(i).BackgroundCode)
            Next
            Dim infos As DataTable = Columns("Request_Id", "Num", "CompanyCode", "Code", "Value")
            For i As Integer = 1 To RMoreInfos.Count
                infos.Rows.Add(Id, i, RMoreInfos.Item(i).CompanyCode, RMoreInfos.Item(i).Code, RMoreInfos.Item(i).Value)
            Next
            tables.Add(New KeyValuePair(Of String, DataTable)("RequestField", fields))
            tables.Add(New KeyValuePair(Of String, DataTable)("RequestBackground", backgrounds))
            tables.Add(New KeyValuePair(Of String, DataTable)("RequestMoreInfo", infos))
        End If
        For Each t As KeyValuePair(Of String, DataTable) In tables
            ' Tables with no rows are skipped, so a request without fields adds nothing to
            ' RequestField.
            If t.Value.Rows.Count > 0 Then db.InsertDataTable(t.Value, t.Key)
        Next
        ' InsertDataTable reports a failure in GB.Error only: the row is looked for.
        Dim check As DataTable = Nothing
        ' Only the presence of exactly one Request row with this Id decides the result.
        Return db.ExecuteQueryWithResultNoNbr("SELECT Id FROM Request WHERE Id=" & Id, check) AndAlso check.Rows.Count = 1
    End Function

    ''' <summary>
    ''' Every column is typed Object, so any value, including DBNull, can be added row by row.
    ''' </summary>
    Private Shared Function Columns(ByVal ParamArray names() As String) As DataTable
        Dim table As New DataTable
        For Each name As String In names
            table.Columns.Add(name, GetType(Object))
        Next
        Return table
    End Function
#End Region
End Class

''' <summary>The customer a card request is personalised for.</summary>
Public Class GRPersoClient
    ''' <summary>
    ''' Set only by PersoClient, from the request's ClientCode.
    ''' </summary>
    Public ClientCode As String
End Class
