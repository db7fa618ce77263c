' Builds the display data for one permission level read from a data carrier, or for a reservation
' tied to that carrier. PrepareData turns a PermissionView into a ticket label, a validity text, a
' last-usage text and consumption rows, and picks the wording by the level's concrete subtype. It
' then appends labels of linked tickets found through sale operations. PrepareResa fills the same
' fields from a Reservation, reads linked reservations by carrier number and order item, and
' resolves the issuer through GetCompanyIdFromPsnr. MainAndLinkTickets joins the main label with
' the linked labels for display.
Option Explicit On
Option Strict On
Imports GBasic
Imports GData
Imports GSDControl


''' <summary>
''' Plain data holder; each call to PrepareData or PrepareResa returns a fresh instance.
''' </summary>
Friend Class PermissionData
    Public strSkipass As String = ""
    Public LinkTickets As String()
    ''' <summary>
    ''' True also for a level whose start date is still in the future, not only for one valid now;
    ''' stays False on the KO and non-OK exits.
    ''' </summary>
    Public IsValid As Boolean
    Public strValidity As String = ""
    Public strLastUsage As String = ""
    Public IssuerCompanyLabel As String = ""
    ''' <summary>
    ''' Starts empty so callers can iterate without a null check, though PrepareData may replace it
    ''' with a list built from GetDisplayProperties.
    ''' </summary>
    Public Conso As New List(Of PermissionView.DisplayProperty)
    ''' <summary>
    ''' Set only by PrepareResa; stays Nothing for data built from a permission level.
    ''' </summary>
    Public Reservation As Reservation

    Public ReadOnly Property MainAndLinkTickets() As String()
        Get
            ' Nothing and an empty array both yield a one-element array; links {"A","B"} yield
            ' {main,"A","B"}.
            If LinkTickets Is Nothing OrElse LinkTickets.Length = 0 Then Return {strSkipass}
            ' The VB bound is the upper index, so this allocates Length+1 slots and keeps index 0
            ' for the main label.
            Dim res(LinkTickets.Length) As String
            res(0) = strSkipass
            LinkTickets.CopyTo(res, 1)
            Return res
        End Get
    End Property

    Private Sub AddConso(ByVal name As String, ByVal value As String)
        Conso.Add(New PermissionView.DisplayProperty(name, value))
    End Sub

    ''' <summary>
    ''' Has three exits: KO returns only the raw label and status message, other non-OK statuses
    ''' return the resolved label and status message, and OK fills every field.
    ''' </summary>
    Public Shared Function PrepareData(ByVal dc As GKDLibCS.RFDataCarrier, ByVal level As PermissionView) As PermissionData
        If level.StatusCode = PermissionView.StatusCodeEnum.KO Then
            Dim pdKO As New PermissionData
            pdKO.strSkipass = level.Label
            pdKO.strValidity = level.StatusMsg
            Return pdKO
        End If

        Dim strSkipass As String = ""

        ' Catalog label only when both codes are present, falling back to level.Label if the
        ' lookup fails; with _DisplayTicketCode, code "1234" and usage "2" give "Label (12342)".
        If Not String.IsNullOrEmpty(level.TicketCode) AndAlso Not String.IsNullOrEmpty(level.TicketCompanyCode) Then
            Dim ticket As GData.GTicket = GData.GDataProxy.GetTicket(New GBasic.GTicketCodeUsage(level.TicketCompanyCode, level.TicketCode, level.TicketUsage))
            If ticket IsNot Nothing Then
                strSkipass = GGlobal.GetLocLabel(ticket)
            Else
                strSkipass = level.Label
            End If
            If GGlobal._DisplayTicketCode Then
                strSkipass = (strSkipass & " (" & level.TicketCode & level.TicketUsage & ")")
            End If
        Else
            strSkipass = level.Label
        End If

        If level.StatusCode <> PermissionView.StatusCodeEnum.OK Then
            Dim pdKO As New PermissionData
            pdKO.strSkipass = strSkipass
            pdKO.strValidity = level.StatusMsg
            Return pdKO
        End If

        Dim pd As New PermissionData
        pd.strSkipass = strSkipass
        pd.IssuerCompanyLabel = level.IssuerCompanyLabel

        Dim strValiditysDesc As String = ""
        Dim strLastUsage As String = ""

        ''----- Manage validity
        If dc.Descriptor.ChipId = 26 And Not level.IsValid(Now) Then
            strValiditysDesc = GGlobal.MMessage.FindMessage(0, CInt(GGlobal.EMsgMain.EChipEconomyUsed))
        Else
            Dim msgValidity As GGlobal.EMsgValid
            ' A known future start date is checked first, so it reads as not yet valid even though
            ' IsValid(Now) would be false; the end date is appended in all three cases.
            If level.IsKnownStartValididityDate AndAlso level.StartValididityDate > Now Then
                msgValidity = GGlobal.EMsgValid.NotValidYet
                pd.IsValid = True
            ElseIf level.IsValid(Now) Then
                msgValidity = GGlobal.EMsgValid.Valid
                pd.IsValid = True
            Else
                msgValidity = GGlobal.EMsgValid.Expired
            End If
            strValiditysDesc = GGlobal.MMessage.FindMessage(1, CInt(msgValidity)) + " " + level.EndValidityDate.ToString("dd/MM/yyyy")
        End If

        ' Filled only when the level supports a last-use date and has one.
        If level.IsCapableLastUse AndAlso level.IsAlreadyUsed Then
            strLastUsage = GGlobal.MMessage.FindMessage(0, CInt(GGlobal.EMsgMain.ELastUsage)) + " : " + level.LastUseDate.ToString("dd/MM/yyyy")
        End If

        ''----- According to level type
        If TypeOf level Is GACSki370.GPermissionSkiTime Then
            Dim kc As GACSki370.GPermissionSkiTime = DirectCast(level, GACSki370.GPermissionSkiTime)
            If kc.IsValid(Now) Then
                ' Only while valid now: TimeType 3 with value 1 shows "valid today", TimeType 2
                ' shows an hour window, and any other type keeps the generic text.
                If kc.TimeType = 3 And kc.TimeValue = 1 Then
                    ''Day ticket : if a usage is done, the ticket is totally consumed.
                    strValiditysDesc = GGlobal.MMessage.FindMessage(0, CInt(GGlobal.EMsgMain.EValidToday))
                ElseIf kc.TimeType = 2 Then
                    ' Issue time 09:30 with TimeValue 4 prints 09:30 to 13:30; only HH:mm is
                    ' printed, so 22:00 plus 4 h shows 02:00.
                    Dim timeStart As DateTime = TimeSerial(kc.IssueTimeHour, kc.IssueTimeMinute, 0)
                    Dim timeEnd As DateTime = DateAdd(DateInterval.Hour, kc.TimeValue, timeStart)
                    strValiditysDesc = GGlobal.MMessage.FindMessage(0, CInt(GGlobal.EMsgMain.EValidTodayFromHour)) + " " + timeStart.ToString("HH:mm") + " " + GGlobal.MMessage.FindMessage(0, CInt(GGlobal.EMsgMain.EValidTodayToHour)) + " " + timeEnd.ToString("HH:mm")
                End If
            End If
        ElseIf TypeOf level Is GACSki370.GPermissionSkiLimited Then
            Dim kl As GACSki370.GPermissionSkiLimited = DirectCast(level, GACSki370.GPermissionSkiLimited)
            ' The remaining-days row is always added for this subtype.
            pd.AddConso(GGlobal.MMessage.FindMessage(0, CInt(GGlobal.EMsgMain.ERemainingDays)), kl.RemainingDays.ToString)
            If kl.SDHourByDay > 0 Then
                If kl.IsUsedThisDay(Date.Today) Then
                    ' FirstEntry is in ten-minute units: 51 gives 510 minutes, which TimeSerial
                    ' normalises to 08:30, and SDHourByDay 3 ends the window at 11:30.
                    Dim timeStart As DateTime = TimeSerial(0, kl.FirstEntry * 10, 0)
                    Dim timeEnd As DateTime = DateAdd(DateInterval.Hour, kl.SDHourByDay, timeStart)
                    strLastUsage = GGlobal.MMessage.FindMessage(0, CInt(GGlobal.EMsgMain.EUsedTodayValidFromHour)) + " " + timeStart.ToString("HH:mm") + " " + GGlobal.MMessage.FindMessage(0, CInt(GGlobal.EMsgMain.EUsedTodayValidToHour)) + " " + timeEnd.ToString("HH:mm")
                End If
            ElseIf kl.IsUsedThisDay(Date.Today) Then
                strLastUsage = GGlobal.MMessage.FindMessage(0, CInt(GGlobal.EMsgMain.EUsedToday))
            End If

        ElseIf TypeOf level Is GACSki370.GPermissionSkiSections Then
            Dim ks As GACSki370.GPermissionSkiSections = DirectCast(level, GACSki370.GPermissionSkiSections)
            For Each ds As GACSki370.GPermissionSkiSections.DataSection In ks.Sections
                ' Unnamed sections are skipped; each row reads counter plus the passages word.
                If Not String.IsNullOrEmpty(ds.SectionName) Then
                    pd.AddConso(ds.SectionName, ds.Counter & " " & GGlobal.MMessage.FindMessage(0, CInt(GGlobal.EMsgMain.EPassages)))
                End If
            Next
        ElseIf TypeOf level Is GACSki370.GPermissionSkiAreaLimited Then
            Dim ka As GACSki370.GPermissionSkiAreaLimited = DirectCast(level, GACSki370.GPermissionSkiAreaLimited)
            If ka.IsUsedThisDay(Date.Today) Then
                strLastUsage = GGlobal.MMessage.FindMessage(0, CInt(GGlobal.EMsgMain.EUsedToday))
            End If
            For Each ds As GACSki370.GPermissionSkiAreaLimited.DataSkiAreaLimited In ka.Areas
                ' Unnamed pools are skipped; each row reads day count plus the days word.
                If Not String.IsNullOrEmpty(ds.PoolName) Then
                    pd.AddConso(ds.PoolName, ds.Days & " " & GGlobal.MMessage.FindMessage(0, CInt(GGlobal.EMsgMain.EDays)))
                End If
            Next
        Else
            Dim dispProperties As PermissionView.DisplayProperty() = level.GetDisplayProperties
            If dispProperties IsNot Nothing Then
                ' A Nothing result leaves the initial empty list in place.
                pd.Conso = New List(Of PermissionView.DisplayProperty)(dispProperties)
            End If
        End If

        ' Assigned after the subtype branch so its overrides take effect.
        pd.strLastUsage = strLastUsage
        pd.strValidity = strValiditysDesc


        Dim moreInfo As New GMoreInfo
        ' Without a "UPID" more-info record, LinkTickets stays Nothing.
        If moreInfo.Find(UpgradeSupport.GD.CompanyCode, New GBasic.GBString("UPID")) Then
            Dim ops As New GSale.GCollectionGSOperation
            UpgradeSupport.GSL.FindSOperationsLinkTicketFromMoreInfo(moreInfo, New GBasic.GBString(level.Id), ops)
            Dim tickets As New List(Of String)
            For Each op As GSale.GSOperation In ops
                ' Access-controlled tickets are left out, and so are tickets the catalog lookup
                ' cannot find.
                If GAccessControl.IsTicketControlled(New GTicketCodeUsage(op.CompanyCode.Value, op.TicketCode.Value, op.Usage)) Then Continue For
                Dim ticket As GTicket = GData.GDataProxy.GetTicket(op.CompanyCode, op.TicketCode, op.Usage)
                If ticket IsNot Nothing Then
                    tickets.Add(GGlobal.GetLocLabel(ticket))
                End If
            Next
            ' May be an empty array, which MainAndLinkTickets treats like Nothing.
            pd.LinkTickets = tickets.ToArray
        End If

        Return pd
    End Function

    ''' <summary>
    ''' Always marks the data valid; the issuer label is set only when the serial number yields a
    ''' known positive company id.
    ''' </summary>
    Public Shared Function PrepareResa(ByVal dc As GKDLibCS.RFDataCarrier, ByVal resa As Reservation) As PermissionData
        Dim pd As New PermissionData
        pd.Reservation = resa

        pd.IsValid = True
        pd.strSkipass = resa.strSkipass


        ' Linked reservations are looked up by the carrier number with its Luhn digit and by the
        ' reservation's order item id.
        Dim links As Reservation() = Read.GetReservations(dc.Descriptor.ToStringWithLuhnNumber, resa.OrderItemID)

        If links IsNot Nothing AndAlso links.Length > 0 Then
            Dim tickets As New List(Of String)
            For Each r In links
                tickets.Add(r.strSkipass)
            Next
            pd.LinkTickets = tickets.ToArray
        End If
        ' A depot ticket gets the pending message; any other reservation gets "valid from" plus
        ' its start date.
        If resa.IsDepotTicket Then
            pd.strValidity = GGlobal.MMessage.FindMessage(0, CInt(GGlobal.EMsgMain.msgReservationPending))
        Else
            pd.strValidity = GGlobal.MMessage.FindMessage(0, CInt(GGlobal.EMsgMain.msgReservationValidFrom)) & " " & resa.ValidityStartDate.ToString("dd/MM/yyyy")
        End If
        Dim comp = PermissionData.GetCompanyIdFromPsnr(resa.PermissionSerialNumber)
        Dim gcompsd = New GACSkiDomain
        If comp > 0 AndAlso gcompsd.FindByCompanyID(comp) Then
            ' Formatted as "label (id)", e.g. "Domain (345)".
            pd.IssuerCompanyLabel = gcompsd.SDLabel & " (" & comp & ")"
        End If

        Return pd
    End Function

    ''' <summary>
    ''' Four dash-separated parts take the company from the second part, any other count from the
    ''' first: "12-345-6-7" gives 345 and "345-99" gives 345; blank or unparsable input gives 0.
    ''' </summary>
    Private Shared Function GetCompanyIdFromPsnr(ByVal psrn As String) As Integer
        If String.IsNullOrWhiteSpace(psrn) Then Return 0
        Dim pSplited As String() = psrn.Split("-"c)
        Dim compStr As String = If(pSplited.Length <> 4, pSplited(0), pSplited(1))
        Dim res As Integer = 0
        Integer.TryParse(compStr, res)
        Return res
    End Function
End Class
