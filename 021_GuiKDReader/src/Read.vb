' Collects what a presented keycard entitles its holder to, as a list of PermissionData, and
' records a throttled reader log for the card. ReadPermissions first takes the permissions the
' access control returns for the card and notes their serial keys. On an IDENTNET370 setup it then
' adds reservations from the GDta order database that were not already matched and are not yet
' produced in the 370 database. GetReservations builds each reservation row by row:
' Find370Properties fills its ski references, and its end date comes from the sale catalogue
' (FindResaInDG) or from the 370 credit tables (CalculateEndValidityDate). The last logged card
' and its time are kept in shared fields between calls.
Imports GBasic
Imports GData
Imports GSale
Imports GSDControl
Imports GACSki370
Imports GKDLibCS
Imports GDta
Imports GACPermission
Friend Class Read
    ''' <summary>
    ''' _lastKC and _dtLastKC hold the descriptor text and time of the last reader log sent; they
    ''' persist between calls and drive the 300-second filter in ReadPermissions.
    ''' </summary>
    Private Shared _lastKC As String
    Private Shared _dtLastKC As Date
    ' ================================================================================
    Public Shared Function ReadPermissions(ByVal dc As RFDataCarrier) As List(Of PermissionData)
        ' Permissions come first in the result, then any reservation entries; the list is empty
        ' when the access control returns nothing and no reservation qualifies. lPsnrs collects
        ' the serial keys of the card's permissions so the same entitlement is not added again
        ' from reservations.
        Dim lResult As New List(Of PermissionData)
        Dim bFoundPermissionValid As Boolean = False
        Dim logReader As GReaderLog = Nothing
        Dim lPsnrs As New Dictionary(Of String, String)
        Dim pviews As PermissionResponseView = GAccessControl.CurrentAccessControl.GetKeycardPermissions(GD.CompanyCode.Value, dc)
        If Not pviews Is Nothing AndAlso Not pviews.Permissions Is Nothing Then
            For Each pview As PermissionView In pviews.Permissions
                If TypeOf (pview) Is GPermissionSkiKC Then
                    Dim pKC = DirectCast(pview, GPermissionSkiKC)
                    ' The key for a KC permission is the chip id, a dash, then the normalised
                    ' serial, e.g. chip 4711 and id "07_12_3" give "4711-7-12-3".
                    Dim upid = CStr(dc.Descriptor.ChipId) & "-" & MakePsnr(pKC.Id)
                    If Not String.IsNullOrEmpty(upid) Then
                        lPsnrs(upid) = upid
                    End If
                    ' The key is stored before this check, so a permission skipped as unknown
                    ' still keeps its matching reservation out of the result.
                    If pKC.DomainNumber = 0 Then
                        WriteTrace(GBasicCS.TraceLevel.WARNING, "Skip unknown permission: {0}", pKC.Id)
                        Continue For
                    End If
                ElseIf TypeOf (pview) Is GPermissionOcc Then
                    Dim pOcc = DirectCast(pview, GPermissionOcc)
                    ' An Occ permission's key is the bare normalised serial; MakePsnr returns
                    ' Nothing when the id does not have three parts, and then no key is stored.
                    Dim upid = MakePsnr(pOcc.Id)
                    If Not String.IsNullOrEmpty(upid) Then
                        lPsnrs(upid) = upid
                    End If
                    If pOcc.DomainNumber = 0 Then
                        WriteTrace(GBasicCS.TraceLevel.WARNING, "Skip unknown permission: {0}", pOcc.Id)
                        Continue For
                    End If
                End If
                ' Permissions of any other type reach this point with no key stored and no domain
                ' check. Only permissions issued by this company and carrying a ticket code or a
                ' code list are refreshed from the remote database before their data is prepared.
                If pview.IssuerG7CompanyCode = GD.CompanyCode.Value AndAlso (pview.TicketCode <> "" Or Not pview.TicketCodes Is Nothing) Then
                    GGACPermission.UpdatePermissionWithRemoteDatabase(pview, New DataCarrierIdView(dc.Descriptor))
                End If
                WriteTrace(GBasicCS.TraceLevel.WARNING, "Found permission: {0} <{1}> Status:{2} EndValidity:{3:d}", pview.Id, pview.Label, pview.StatusCode, pview.EndValidityDate)

                Dim pdata = PermissionData.PrepareData(dc, pview)
                lResult.Add(pdata)

                ' One valid permission is enough to make the reservation lookup below depend on
                ' both servers already being connected.
                bFoundPermissionValid = bFoundPermissionValid Or pdata.IsValid

                ' Only the first permission that is valid now, is a ski KC and belongs to a pool
                ' to save becomes the reader log; later matches are ignored.
                If logReader Is Nothing Then
                    If (pview.IsValidNow(DateTime.Now) AndAlso TypeOf pview Is GPermissionSkiKC AndAlso GGlobal.IsPoolToSave(pview.DomainNumber)) Then
                        logReader = MakeReaderLogFromPermission(dc, pview)
                    End If
                End If

            Next
        End If

        ' And binds tighter than Or, so reservations are looked up when no valid permission was
        ' found, or when the GDta and 370 servers are both connected. Example: with a valid
        ' permission and the 370 server down, the lookup is skipped; with no valid permission it
        ' is attempted after a reconnect.
        If GAccessControl.CurrentAccessControlType = GAccessControl.AccessControlTypeEnum.IDENTNET370 And InitGDtaAnd370Ok And (Not bFoundPermissionValid Or IsGDtaConnected And GGlobal.Is370Connected) Then
            ' A reconnect is tried, with a message shown, only when at least one server is down;
            ' the lookup below runs whatever the reconnect gives.
            If Not (IsGDtaConnected And GGlobal.Is370Connected) Then
                ShowMessageImmediate(MMessage.FindMessage(0, CInt(EMsgMain.msgCheckingReservation)))
                GGlobal.ReconnectServers()
            End If
            Dim pview = GetPermissionFromReservations(dc, lPsnrs)
            If Not pview Is Nothing AndAlso pview.Count > 0 Then
                lResult.AddRange(pview)

                ' Only the first reservation can produce the reader log, and only when no
                ' permission already did.
                Dim resa As Reservation = pview(0).Reservation
                If logReader Is Nothing Then
                    If (resa.IsValidNow(DateTime.Now) AndAlso GGlobal.IsPoolToSave(resa.DomainNumber)) Then
                        logReader = MakeReaderLogFromReservation(dc, resa)
                    End If
                End If
            End If
        End If

        ' A log is added when the card differs from the last logged one or more than 300 seconds
        ' have passed. On the first call _dtLastKC holds the default date, so the time test
        ' passes. Example: a card logged at 10:00:00 is skipped at 10:04:00 and logged again at
        ' 10:05:01.
        If Not logReader Is Nothing Then
            ' ici on fait un filtre, si un KC est présenté alors on log une pseudo toutes les 5 minutes
            If _lastKC <> dc.Descriptor.ToString Or (DateTime.Now.Subtract(_dtLastKC).TotalSeconds > 300) Then
                ' Card and time are updated only when a log is actually added, so the 300 seconds
                ' count from the last log, not from the last read.
                _lastKC = dc.Descriptor.ToString
                _dtLastKC = DateTime.Now
                ReaderLogManager.AddNew(logReader)
            End If
        End If

        ' Connection states are traced on every call, after any reconnect above.
        TraceGSaleConnectionStatus()
        TraceGDtaConnectionStatus()
        Trace370ConnectionStatus()
        Return lResult
    End Function
    ' ================================================================================
    Private Shared Function MakeReaderLogFromPermission(ByVal dc As RFDataCarrier, ByVal pview As PermissionView) As GReaderLog
        ' Builds a non-reservation log entry; the view must also be a GPermissionSki370, because
        ' DirectCast throws otherwise. Cash desk code "999" is used when no cash desk is
        ' configured.
        Dim rl As New GReaderLog

        Dim p = DirectCast(pview, GPermissionSki370)

        With rl
            .Reservation = False
            .CompanyCode = GD.CompanyCode.Value
            .CashDeskCode = If(Not GGlobal.CashDesk Is Nothing, CStr(GGlobal.CashDesk.Code.Value), "999")
            .ReadDate = DateTime.Now
            .IssuerControlId = pview.IssuerControlId
            .DomainNumber = pview.DomainNumber
            .CardNumber = dc.Descriptor.ToString
            .PermissionSerialNumber = pview.AccessControlPermId
            .CustomerSDRef = p.ACSkiCustomerType_SDInternalRef
            .ValiditySDRef = p.ACSkiValidity_SDInternalRef
            .Depot = pview.IsDeposit

            ' An unknown start date is stored as a null date rather than as a default value.
            If pview.IsKnownStartValididityDate Then
                .StartValidityDate.Value = pview.StartValididityDate
            Else
                .StartValidityDate.SetDateNull()
            End If
            .EndValidityDate.Value = pview.EndValidityDate
        End With

        Return rl
    End Function
    ' ================================================================================
    Private Shared Function MakeReaderLogFromReservation(ByVal dc As RFDataCarrier, ByVal resa As Reservation) As GReaderLog
        ' Fills the same fields as the permission log, taken from the reservation, with
        ' Reservation set to True.
        Dim rl As New GReaderLog

        With rl
            .Reservation = True
            .CompanyCode = GD.CompanyCode.Value
            .CashDeskCode = If(Not GGlobal.CashDesk Is Nothing, CStr(GGlobal.CashDesk.Code.Value), "999")
            .ReadDate = DateTime.Now
            .IssuerControlId = resa.IssuerControlId
            .DomainNumber = resa.DomainNumber
            .CardNumber = dc.Descriptor.ToString
            .PermissionSerialNumber = resa.PermissionSerialNumber
            .CustomerSDRef = resa.CustomerSDRef
            .ValiditySDRef = resa.ValiditySDRef
            .Depot = resa.IsDepotTicket

            .StartValidityDate.Value = resa.ValidityStartDate
            ' Deposit tickets get a null end date; GetReservations and FindResaInDG compute
            ' ValidityEndDate only for non-deposits.
            If Not resa.IsDepotTicket Then
                .EndValidityDate.Value = resa.ValidityEndDate
            Else
                .EndValidityDate.SetDateNull()
            End If
        End With

        Return rl
    End Function
    ' ================================================================================
    Private Shared Function MakePsnr(ByVal upid As String) As String
        ' Normalises an id of the form a_b_c with three integer parts into a-b-c; Integer.Parse
        ' drops leading zeros, so "007_12_03" becomes "7-12-3". Any other number of parts gives
        ' Nothing, and a non-numeric part throws FormatException.
        Dim n() As String = upid.Split("_"c)
        If n.Length <> 3 Then
            Return Nothing
        End If
        Dim skt As Integer
        Dim vct As Integer
        Dim ctnr As Integer
        ctnr = Integer.Parse(n(0))
        vct = Integer.Parse(n(1))
        skt = Integer.Parse(n(2))
        Return ctnr.ToString & "-" & vct.ToString & "-" & skt.ToString
    End Function
    ' ================================================================================
    Private Shared Function GetPermissionFromReservations(ByVal dc As RFDataCarrier, ByVal psnrs As Dictionary(Of String, String)) As List(Of PermissionData)
        Dim lResas As New List(Of Reservation)
        ' Reservations are looked up by the card number with its Luhn digit and with main order
        ' item "0".
        For Each resa As Reservation In GetReservations(dc.Descriptor.ToStringWithLuhnNumber, "0")

            ' si la reservation a déjà été trouvée via les permission 370 alors on ne la traite pas une 2eme fois
            If psnrs.ContainsKey(resa.PermissionSerialNumber) Then
                Continue For
            End If

            ' Deposit tickets never expire here; other reservations are dropped once their end
            ' date is before today, so one that ends today is kept.
            If Not resa.IsDepotTicket And resa.ValidityEndDate < Date.Today Then
                WriteTrace(GBasicCS.TraceLevel.WARNING, "Skip outdated reservation {0}", resa)
                Continue For
            End If

            ' Only reservations that have already started, and deposits, are checked against the
            ' 370 production table; a reservation that starts in the future is kept without this
            ' check.
            If resa.IsDepotTicket Or resa.ValidityStartDate <= Date.Today Then
                If IsReservationProduced(dc, resa.PermissionSerialNumber) Then
                    WriteTrace(GBasicCS.TraceLevel.WARNING, "Skip already produced reservation {0}", resa)
                    Continue For
                End If
            End If

            WriteTrace(GBasicCS.TraceLevel.WARNING, "Found reservation {0}", resa)
            lResas.Add(resa)
        Next


        Dim lPermissions As New List(Of PermissionData)
        For Each resa As Reservation In lResas

            lPermissions.Add(PermissionData.PrepareResa(dc, resa))

        Next

        Return lPermissions
    End Function
    ' ================================================================================
    Private Shared Function IsReservationProduced(ByVal dc As RFDataCarrier, ByVal psnr As String) As Boolean
        ' A reservation counts as produced when WDL has a row for this card serial and permission
        ' serial with a production date set.
        Dim sQuery As String = "SELECT ktja FROM WDL WHERE kcnr=" & CStr(dc.Descriptor.SerialNumber) & " AND psnr" & GBString.VBtoSQLEgal(psnr) & " AND prdt IS NOT NULL"
        Dim rs As GMDBResultSet = Nothing

        If Not GGSD370.ExecuteQueryWithResultNoNbr(sQuery, rs) Then
            WriteTrace(GBasicCS.TraceLevel.Error, GB.Error.ToString())
            ' A failed query returns True, so the caller leaves the reservation out.
            Return True
        End If

        Dim bResult As Boolean = Not rs.EOF
        rs.Close()

        Return bResult
    End Function
    ' ================================================================================
    Public Shared Function GetReservations(ByVal identification As String, ByVal mainOrderItemID As String) As Reservation()
        ' Returns the non-cancelled order items for the identification as an array, in query
        ' order; a failed query yields an empty array. Rows that cannot be resolved are traced and
        ' skipped, and every skip path advances the result set before looping.
        Dim lResas As New List(Of Reservation)

        Dim sQuery As String = "Select [Order].Partner_CompanyCode, [Order].Partner_Code, [Order].Contract_CompanyCode, [Order].Contract_Code," & _
                               " OrderItem.OrderItemID, OrderItem.ProductId, ACPermissionSerialNumber," & _
                               " PriceCategoryID, ProductID, ValidityStartDate, IsDepotTicket" & _
                               " FROM [Order], OrderItem, TicketItem" & _
                               " WHERE OrderItem.Order_InternalRef = [Order].InternalRef" & _
                               " AND OrderItem.OrderItemID = TicketItem.OrderItemID" & _
                               " AND IdentificationType = 1 AND IsCanceled = 0 AND Identification" & GBString.VBtoSQLEgal(identification) & _
                               " AND MainOrderItemID" & GBString.VBtoSQLEgal(mainOrderItemID)
        Dim rs As GMDBResultSet = Nothing

        If Not GGDta.ExecuteQueryWithResultNoNbr(sQuery, rs) Then
            WriteTrace(GBasicCS.TraceLevel.Error, GB.Error.ToString())
            Return New Reservation(-1) {}
        End If

        While Not rs.EOF
            Dim resa As New Reservation()

            resa.Partner_CompanyCode = GBString.ConvertFromSQL(rs.rdoColumns("Partner_CompanyCode").Value)
            resa.Partner_Code = GBString.ConvertFromSQL(rs.rdoColumns("Partner_Code").Value)
            resa.Contract_CompanyCode = GBString.ConvertFromSQL(rs.rdoColumns("Contract_CompanyCode").Value)
            resa.Contract_Code = GBString.ConvertFromSQL(rs.rdoColumns("Contract_Code").Value)
            resa.OrderItemID = GBString.ConvertFromSQL(rs.rdoColumns("OrderItemID").Value)
            resa.ProductId = GBString.ConvertFromSQL(rs.rdoColumns("ProductId").Value)
            resa.PriceCategoryID = GBString.ConvertFromSQL(rs.rdoColumns("PriceCategoryID").Value)
            resa.PermissionSerialNumber = GBString.ConvertFromSQL(rs.rdoColumns("ACPermissionSerialNumber").Value)
            resa.ValidityStartDate = GBDate.ConvertDateFromSQL(rs.rdoColumns("ValidityStartDate").Value)
            resa.IsDepotTicket = GBBoolean.ConvertFromSQL(rs.rdoColumns("IsDepotTicket").Value)

            ' When the published ticket carries all three 370 properties, the customer type and
            ' the validity must exist in the 370 tables or the row is dropped; the domain number
            ' then comes from the validity.
            Dim bHas370Properties = Find370Properties(resa)
            Dim cST As New GSDControl.GACSkiCustomerType
            Dim cSV As New GSDControl.GACSkiValidity
            If bHas370Properties Then
                If Not cST.Find(resa.CustomerSDRef) Then
                    WriteTrace(GBasicCS.TraceLevel.Error, "GACSkiCustomerType not found. Id:{0} OrderItemID:{1} CustomerSDRef:{2} ", identification, resa.OrderItemID, resa.CustomerSDRef)
                    rs.MoveNext()
                    Continue While
                Else
                    If Not cSV.Find(resa.ValiditySDRef) Then
                        WriteTrace(GBasicCS.TraceLevel.Error, "GACSkiValidity not found. Id:{0} OrderItemID:{1} ValiditySDRef:{2} ", identification, resa.OrderItemID, resa.ValiditySDRef)
                        rs.MoveNext()
                        Continue While
                    Else
                        resa.DomainNumber = cSV.SDDomainCode
                    End If
                End If
            End If

            ' ProductId must have exactly two dash-separated parts, which become the ticket code
            ' and the usage.
            Dim s() As String = resa.ProductId.Split("-"c)
            If s.Length <> 2 Then
                WriteTrace(GBasicCS.TraceLevel.Error, "Invalid ProductId in reservation.  Id:{0} OrderItemID:{1} ProductID:{2} ", identification, resa.OrderItemID, resa.ProductId)
                rs.MoveNext()
            Else
                resa.TicketCodeUsage = New GTicketCodeUsage(s(0), s(1))

                ' And does not short-circuit, so FindResaInDG runs for every row, tracing its
                ' errors and setting strSkipass and the end date even when the partner belongs to
                ' another company. Those catalogue values are kept only for this company's partner
                ' when the lookup succeeds; otherwise the 370 properties are required and their
                ' values replace them.
                If resa.Partner_CompanyCode = GD.CompanyCode.Value And FindResaInDG(resa, identification) Then
                    ' c'est ok
                Else
                    If Not bHas370Properties Then
                        rs.MoveNext()
                        Continue While
                    End If

                    ' The label joins the customer type and validity labels with a space.
                    resa.strSkipass = cST.SDLabel.Value & " " & cSV.SDLabel.Value
                    If Not resa.IsDepotTicket Then
                        resa.ValidityEndDate = CalculateEndValidityDate(resa.ValidityStartDate, cSV)
                    End If
                End If


                lResas.Add(resa)
                rs.MoveNext()
            End If
        End While

        rs.Close()

        Return lResas.ToArray()
    End Function
    ' ================================================================================
    Private Shared Function CalculateEndValidityDate(ByVal startDate As Date, ByVal ACSkiValidity As GSDControl.GACSkiValidity) As Date
        ' Derives the end date of a 370 validity from the credit record its law control points to;
        ' the record is looked up by the validity's internal ref and supplies a unit and a count.
        ' When the law is not listed or no record is found, the start date is returned unchanged.
        Dim ACSkiHourCredit As New GSDControl.GACSkiHourCredit()
        Dim ACSkiTimeCredit As New GSDControl.GACSkiTimeCredit()
        Dim ACSkiNoConsTimeCredit As New GSDControl.GACSkiNoConsTimeCredit()
        Dim ACSkiPointCredit As New GSDControl.GACSkiPointCredit()
        Dim ACSkiMultiCredit As New GSDControl.GACSkiMultiCredit()
        Dim ACSkiSectionCredit As New GSDControl.GACSkiSectionCredit()
        Dim TimeCreditFound As Boolean = False

        Dim unit As GSDControl.GDeclaration.ESDRefUnit
        Dim nb As Integer
        Select Case ACSkiValidity.SDLawControl
            Case GSDControl.GDeclaration.ELawControl.HOUR_CREDIT
                TimeCreditFound = ACSkiHourCredit.Find(ACSkiValidity.SDInternalRef)
                If TimeCreditFound Then
                    unit = ACSkiHourCredit.SDRefUnit
                    nb = ACSkiHourCredit.SDNumberOfUnit
                End If
            Case GSDControl.GDeclaration.ELawControl.TIME_CREDIT
                TimeCreditFound = ACSkiTimeCredit.Find(ACSkiValidity.SDInternalRef)
                If TimeCreditFound Then
                    unit = ACSkiTimeCredit.SDRefUnit
                    nb = ACSkiTimeCredit.SDNumberOfUnit
                End If
            Case GSDControl.GDeclaration.ELawControl.NO_CONS_TIME_CREDIT
                TimeCreditFound = ACSkiNoConsTimeCredit.Find(ACSkiValidity.SDInternalRef)
                If TimeCreditFound Then
                    unit = ACSkiNoConsTimeCredit.SDRefUnit
                    nb = ACSkiNoConsTimeCredit.SDNumberOfUnit
                End If
            Case GSDControl.GDeclaration.ELawControl.POINT_CREDIT
                TimeCreditFound = ACSkiPointCredit.Find(ACSkiValidity.SDInternalRef)
                If TimeCreditFound Then
                    unit = ACSkiPointCredit.SDRefUnit
                    nb = ACSkiPointCredit.SDNumberOfUnit
                End If
            Case GSDControl.GDeclaration.ELawControl.SECTION_CREDIT
                TimeCreditFound = ACSkiSectionCredit.Find(ACSkiValidity.SDInternalRef)
                If TimeCreditFound Then
                    unit = ACSkiSectionCredit.SDRefUnit
                    nb = ACSkiSectionCredit.SDNumberOfUnit
                End If
            Case GSDControl.GDeclaration.ELawControl.MULTI_CREDIT
                TimeCreditFound = ACSkiMultiCredit.Find(ACSkiValidity.SDInternalRef)
                If TimeCreditFound Then
                    unit = ACSkiMultiCredit.SDRefUnit
                    nb = ACSkiMultiCredit.SDNumberOfUnit
                End If
        End Select

        If Not TimeCreditFound Then
            Return startDate
        Else
            Select Case unit
                Case GSDControl.GDeclaration.ESDRefUnit.DAY
                    ' The start day counts as the first day, so 3 days starting on the 10th end on
                    ' the 12th.
                    Return startDate.AddDays(nb - 1)
                Case GSDControl.GDeclaration.ESDRefUnit.YEAR
                    ' Years add the full count with no day removed, so 1 year from the 10th of a
                    ' month ends on the 10th of that month a year later.
                    Return startDate.AddYears(nb)
                Case GSDControl.GDeclaration.ESDRefUnit.CYCLE
                    ' A cycle ends on the configured end date, whatever the start date.
                    Return GD.GDConfig.EndDate.Value
                Case Else
                    Return startDate
            End Select
        End If

    End Function
    ' ================================================================================
    Private Shared Function FindResaInDG(ByVal resa As Reservation, ByVal identification As String) As Boolean
        ' Checks the reservation against the sale catalogue: its product must be a known ticket
        ' and its price category must name a known price group. On success it sets the localised
        ' label and, for non-deposits, the end date; each failure is traced and returns False.
        Dim t As GData.GTicket = GDataProxy.GetTicket(resa.TicketCodeUsage)
        If t Is Nothing Then
            WriteTrace(GBasicCS.TraceLevel.Error, "Invalid Product in reservation.  Id:{0} OrderItemID:{1} ProductID:{2} ", identification, resa.OrderItemID, resa.ProductId)
            Return False
        End If

        ' PriceCategoryID must have two dash-separated parts, which are passed to GCodeAndCompany
        ' in reverse order, second part first.
        Dim s() As String = resa.PriceCategoryID.Split("-"c)
        If s.Length <> 2 Then
            WriteTrace(GBasicCS.TraceLevel.Error, "Invalid PriceCategoryID in reservation.  Id:{0} OrderItemID:{1} PriceCategoryID:{2} ", identification, resa.OrderItemID, resa.PriceCategoryID)
            Return False
        End If

        Dim pg As GData.GPriceGroup = GDataProxy.GetPriceGroup(New GCodeAndCompany(s(1), s(0)))
        If pg Is Nothing Then
            WriteTrace(GBasicCS.TraceLevel.Error, "Invalid PriceGroup in reservation.  Id:{0} OrderItemID:{1} PriceCategoryID:{2} ", identification, resa.OrderItemID, resa.PriceCategoryID)
            Return False
        End If

        If Not resa.IsDepotTicket Then
            Dim endDate As New GBasic.GBDate
            ' When the end date cannot be computed it falls back to the start date, giving a
            ' single-day validity, and the method still returns True.
            If t.CalculateStopValidityDateInPG(pg, New GBasic.GBDate(resa.ValidityStartDate), resa.TicketCodeUsage.Usage, endDate) Then
                resa.ValidityEndDate = endDate.Value
            Else
                WriteTrace(GBasicCS.TraceLevel.Error, "Error CalculateStopValidityDateInPG {0} {1} StartDate:{2} : {3}", pg.Code.Value, resa.TicketCodeUsage, resa.ValidityStartDate, GB.Error.ToString())
                resa.ValidityEndDate = resa.ValidityStartDate
            End If
        End If

        resa.strSkipass = GGlobal.GetLocLabel(t)

        Return True
    End Function
    ' ================================================================================
    Public Shared Function Find370Properties(ByVal resa As Reservation) As Boolean
        ' Reads the published properties for the reservation's partner, contract, product and
        ' price category, and copies the 370 consumer, validity and domain values into the
        ' reservation.
        Dim sQuery As String = "Select PKey, PValue FROM PublishedTicket, PublishedProperty WHERE PublishedTicket.CompanyCode = PublishedProperty.PublishedTicket_CompanyCode " & _
                               "AND PublishedTicket.InternalRef = PublishedProperty.PublishedTicket_InternalRef " & _
                               "AND Partner_CompanyCode" & GBString.VBtoSQLEgal(resa.Partner_CompanyCode) & _
                               " AND Partner_Code" & GBString.VBtoSQLEgal(resa.Partner_Code) & _
                               " AND Contract_CompanyCode" & GBString.VBtoSQLEgal(resa.Contract_CompanyCode) & _
                               " AND [Contract_Code]" & GBString.VBtoSQLEgal(resa.Contract_Code) & _
                               " AND ProductId" & GBString.VBtoSQLEgal(resa.ProductId) & _
                               " AND PriceCategoryID" & GBString.VBtoSQLEgal(resa.PriceCategoryID)
        Dim rs As GMDBResultSet = Nothing

        If Not GDta.GGDta.ExecuteQueryWithResultNoNbr(sQuery, rs) Then
            WriteTrace(GBasicCS.TraceLevel.Error, GB.Error.ToString())
            Return False
        End If

        While Not rs.EOF
            Dim pKey = GBasic.GBString.ConvertFromSQL(rs.rdoColumns("PKey").Value)
            Dim pValue = GBasic.GBString.ConvertFromSQL(rs.rdoColumns("PValue").Value)

            Dim iValue As Integer
            ' Non-integer values and keys other than these three are ignored; when a key appears
            ' in more than one row, the last row wins.
            If Integer.TryParse(pValue, iValue) Then
                Select Case pKey
                    Case "370-Consumer"
                        resa.CustomerSDRef = iValue
                    Case "370-Validity"
                        resa.ValiditySDRef = iValue
                    Case "370-Domain"
                        resa.IssuerControlId = iValue
                End Select
            End If

            rs.MoveNext()
        End While

        rs.Close()

        ' True only when all three values are positive; a failed query returns False without
        ' setting them.
        Return resa.CustomerSDRef > 0 And resa.ValiditySDRef > 0 And resa.IssuerControlId > 0
    End Function
    ' ================================================================================
End Class
