''' <summary>
''' The workstation's access control (GGSDControl.Init makes it): which products it controls, the
''' permissions it gives a ticket's barcode or finds on a keycard, and the keycards it blocks. It
''' works on the access-control database (SD370.sql), and tells the HS2 server (013_GHandShake)
''' too when GSDControl.ini's [HS2] section names one.
''' A permission id is "ctnr_vct_skt": the issuer's company id, the control number (the issuing
''' cash desk) and the permission's number.
''' </summary>
Public Class GAccessControl
    Public Enum AccessControlTypeEnum
        NONE = 0
        IDENTNET370 = 1
    End Enum

    ''' <summary>Nothing when the workstation has no access control.</summary>
    Public Shared Property CurrentAccessControl As GAccessControl
    Public Shared Property CurrentAccessControlType As AccessControlTypeEnum

    Private Shared ReadOnly Property Control() As GGSDControl
        Get
            Return New GSDGlobal().GGSDC
        End Get
    End Property

    ''' <summary>Connects the SD370 server for the company.</summary>
    Public Function Connect(ByVal CompanyCode As String) As Boolean
        Return New GSDGlobal().GGSD370.InitSD370(CompanyCode)
    End Function

    Public Function ConnectDB() As Boolean
        Return Control.ConnectDB()
    End Function

    Public Sub DisconnectDB()
        Control.DisconnectDB()
    End Sub

    ''' <summary>True when the ticket (with its usage) is controlled, whatever its price group.</summary>
    Public Shared Function IsTicketControlled(ByVal Ticket As GTicketCodeUsage) As Boolean
        If CurrentAccessControl Is Nothing Then Return False
        Return Exists("SELECT TicketCode FROM ACSkiProduct WHERE CompanyCode = @p0 AND TicketCode = @p1 AND TicketUsage = @p2", Ticket.CompanyCode, Ticket.Code, CInt(Ticket.Usage))
    End Function

    ''' <summary>True when the ticket, with its usage, is controlled in the filter's price group (or in all).</summary>
    Public Function IsProductControlled(ByVal Filter As GProductFilter) As Boolean
        Return Exists("SELECT TicketCode FROM ACSkiProduct WHERE CompanyCode = @p0 AND TicketCode = @p1 AND TicketUsage = @p2 AND (PriceGroupCode = @p3 OR PriceGroupCode = '' OR PriceGroupCode IS NULL)",
                      Filter.Ticket.CompanyCode.Value, Filter.Ticket.Code.Value, CInt(Filter.TicketUsage), Filter.PriceGroup.Code.Value)
    End Function

    Private Shared Function Exists(ByVal Sql As String, ByVal ParamArray Values() As Object) As Boolean
        Dim rs As GMDBResultSet = Nothing
        If Not Control.Query(Sql, rs, Values) Then Return False
        Dim found As Boolean = Not rs.EOF
        rs.Close()
        Return found
    End Function

    ''' <summary>
    ''' Gives the controlled tickets of a print request their permissions on a new barcode (chip
    ''' eInvisibleInterleaved2Of5, its serial made of the cash desk and the barcode's number): one
    ''' permission a ticket, valid over the request's dates (today when it has none), recorded in
    ''' the request's ticket codes. The barcode is printed where GSDControl.ini's [Barcode] says.
    ''' </summary>
    Public Function CreateBarcodePermissions(ByVal Request As GDevice.GRequest) As BarcodePermissionView
        Dim view As New BarcodePermissionView With {.Status = CreateBarcodePermissionsStatusEnum.NoPermissions}
        Dim tickets As New List(Of GDevice.GRTicketCode)
        If Request.RTicketsCodes.Count = 0 AndAlso Request.TicketCode.Value <> "" Then Request.RTicketsCodes.Add(New GDevice.GRTicketCode With {.TicketCode = Request.TicketCode.Value})
        Dim rs As GMDBResultSet = Nothing
        For Each ticket As GDevice.GRTicketCode In Request.RTicketsCodes
            If Not Control.Query("SELECT SDCustomerType, SDValidity, TicketUsage FROM ACSkiProduct WHERE CompanyCode = @p0 AND TicketCode = @p1", rs, Request.CompanyCode.Value, ticket.TicketCode) Then
                view.Status = CreateBarcodePermissionsStatusEnum.Error
                Return view
            End If
            If Not rs.EOF Then tickets.Add(ticket)
        Next
        If tickets.Count = 0 Then Return view

        view.Status = CreateBarcodePermissionsStatusEnum.Error
        Dim domain As New GACSkiDomain
        If Not domain.FindByCompanyCode(Request.CompanyCode.Value) Then
            GBGlobal.GB.Error.InitWithString("No access-control domain for company " & Request.CompanyCode.Value, GBasic.GDeclaration.EErrorLevel.ELError, "GAccessControl", "CreateBarcodePermissions")
            Return view
        End If
        Dim cashDesk As Integer = CInt(Val(Request.CashDeskCode.Value))
        Dim prefix As String = domain.SDCompanyID & "_" & cashDesk & "_"
        Dim count As Integer
        If Not Control.Query("SELECT COUNT(DISTINCT SDSerialNumber) AS N FROM ACSkiPermission WHERE SDChid = @p0 AND SDSerialNumber LIKE @p1", rs, CInt(GDevice.GDeclaration.EChipType.eInvisibleInterleaved2Of5), cashDesk.ToString("000") & "%") Then Return view
        Dim barcodeNumber As Integer = CInt(rs.rdoColumns("N").Value) + 1
        Dim serial As String = GHandShake.GGlobal.MakeSerialNumberBarCode(cashDesk, barcodeNumber)
        If Not Control.Query("SELECT COUNT(*) AS N FROM ACSkiPermission WHERE PermissionId LIKE @p0", rs, prefix & "%") Then Return view
        count = CInt(rs.rdoColumns("N").Value)
        Dim carrier As New DataCarrierIdView(GDevice.GDeclaration.EChipType.eInvisibleInterleaved2Of5, serial)
        Dim startDate As Date = If(Request.StartValidityDate.DateIsNull, Today, Request.StartValidityDate.Value)
        Dim endDate As Date = If(Request.StopValidityDate.DateIsNull, startDate, Request.StopValidityDate.Value)

        Dim mdb As GMDB = Control.MDB
        mdb.BeginTransaction()
        Dim ok As Boolean = True
        For Each ticket As GDevice.GRTicketCode In tickets
            Control.Query("SELECT SDCustomerType, SDValidity, TicketUsage FROM ACSkiProduct WHERE CompanyCode = @p0 AND TicketCode = @p1", rs, Request.CompanyCode.Value, ticket.TicketCode)
            count += 1
            Dim id As String = prefix & count
            Dim validity As New GACSkiValidity
            validity.Find(CInt(rs.rdoColumns("SDValidity").Value))
            ok = ok AndAlso mdb.ExecuteQueryWithParameters("INSERT INTO ACSkiPermission (PermissionId, SDChid, SDSerialNumber, CompanyCode, TicketCode, TicketUsage, SDCustomerType, SDValidity, StartValidityDate, EndValidityDate, IsDeposit) VALUES (@p0, @p1, @p2, @p3, @p4, @p5, @p6, @p7, @p8, @p9, 0)",
                id, carrier.ChipId, serial, Request.CompanyCode.Value, ticket.TicketCode, rs.rdoColumns("TicketUsage").Value, rs.rdoColumns("SDCustomerType").Value, validity.SDInternalRef, startDate, endDate)
            ticket.PermissionUPID = id
            ticket.PermissionSerialNumber = Control.MakePSNR(id, carrier.ToString())
            ticket.DomainNumber = validity.SDDomainCode
        Next
        mdb.EndTransaction(ok)
        If Not ok Then Return view

        Dim config As GConfig = Control.Config
        ' The barcode holds the serial number and its check digit ("chip-serial-check" less the chip).
        Dim utid As String = GHandShake.GGlobal.MakeUTIDBarCode(cashDesk, barcodeNumber)
        Dim field As New GDevice.GRField With {.FieldType = GDevice.GDeclaration.EFieldType.EFTBarCode, .Info = utid.Substring(utid.IndexOf("-"c) + 1).Replace("-", "")}
        config.ReadLong("Barcode", "XPos", 0, field.XPos)
        config.ReadLong("Barcode", "YPos", 0, field.YPos)
        config.ReadLong("Barcode", "YDim", 10, field.YDim)
        config.ReadLong("Barcode", "Style", 0, field.Style)
        config.ReadLong("Barcode", "Format", 0, field.Format)
        Dim direction As Integer
        config.ReadLong("Barcode", "WritingDirection", 1, direction)
        field.WritingDirection = CType(direction, GDevice.GDeclaration.EFieldWritingDirection)
        view.BarcodePrintData = field
        view.HumanReadableInformation = carrier.ToString()
        view.Status = CreateBarcodePermissionsStatusEnum.Created
        Return view
    End Function

    ''' <summary>
    ''' The permissions on a data carrier (a DataCarrierIdView, or a reader's card: its Descriptor's
    ''' ChipId and SerialNumber), of every issuer. They read as blocked when the access control or
    ''' the HS2 server blocks the card or the permission; a permission whose validity the access
    ''' control doesn't know reads KO. An unknown card has no permissions.
    ''' </summary>
    Public Function GetKeycardPermissions(ByVal CompanyCode As String, ByVal DataCarrier As Object) As PermissionResponseView
        Dim carrier As DataCarrierIdView = TryCast(DataCarrier, DataCarrierIdView)
        If carrier Is Nothing Then carrier = New DataCarrierIdView(DataCarrier.Descriptor)
        Dim response As New PermissionResponseView
        Dim rs As GMDBResultSet = Nothing
        If Not Control.Query("SELECT PermissionId, CompanyCode, TicketCode, TicketUsage, SDCustomerType, SDValidity, StartValidityDate, EndValidityDate, LastUseDate, IsDeposit FROM ACSkiPermission WHERE SDChid = @p0 AND SDSerialNumber = @p1 ORDER BY PermissionId", rs, carrier.ChipId, carrier.SerialNumber) Then Return response

        Dim keycard As New GACSkiBlockKeycard With {.SDChid = carrier.ChipId}
        keycard.SDSerialNumber.Value = carrier.SerialNumber
        Dim cardBlocked As Boolean = keycard.IsKeycardBlocked()
        Dim blockedPermissions As New HashSet(Of String)
        Dim answer As GHandShake.GResponseView = New GSDGlobal().GGSDHS2.Send(Sub(r) r.AddInquiryPermissions(GHandShake.GGlobal.MakeCoding(CType(carrier.ChipId, GDevice.GDeclaration.EChipType)), carrier.UTID))
        If answer IsNot Nothing AndAlso answer.HSHAnswer IsNot Nothing Then
            Dim inquiry As GHandShake.GInquiry = answer.HSHAnswer.GetFirstInquiry
            Do While inquiry IsNot Nothing
                Dim ticket As GHandShake.GTicket = inquiry.GetFirstTicket
                Do While ticket IsNot Nothing
                    If ticket.DataCarrierStatus = GHandShake.DataCarrierStatusEnum.Blocked Then cardBlocked = True
                    Dim p As GHandShake.GPermission = ticket.GetFirstPermission
                    Do While p IsNot Nothing
                        If p.IsBlocked Then blockedPermissions.Add(p.UPId)
                        p = ticket.GetNextPermission
                    Loop
                    ticket = inquiry.GetNextTicket
                Loop
                inquiry = answer.HSHAnswer.GetNextInquiry
            Loop
        End If

        Do While Not rs.EOF
            Dim view As PermissionView = PermissionView.FromRow(rs, carrier)
            If view.StatusCode = PermissionView.StatusCodeEnum.OK AndAlso (cardBlocked OrElse blockedPermissions.Contains(view.Id) OrElse blockedPermissions.Contains(view.AccessControlPermId)) Then
                view.StatusCode = PermissionView.StatusCodeEnum.Blocked
                view.StatusMsg = "Blocked"
            End If
            response.Permissions.Add(view)
            rs.MoveNext()
        Loop
        rs.Close()
        Return response
    End Function

    ''' <summary>
    ''' Blocks the data carrier from StartDate to EndDate in the access control, and on the HS2
    ''' server when there is one; Value is False when either refused.
    ''' </summary>
    Public Function BlockDataCarrier(ByVal CompanyCode As String, ByVal DataCarrier As DataCarrierIdView, ByVal StartDate As Date, ByVal EndDate As Date, ByVal Reason As String) As ValidationView
        Dim result As New ValidationView
        If Control.MDB Is Nothing AndAlso Not Control.ConnectDB() Then Return result
        result.Value = Control.MDB.ExecuteQueryWithParameters("INSERT INTO ACSkiBlockKeycard (SDChid, SDSerialNumber, StartDate, EndDate, Reason) VALUES (@p0, @p1, @p2, @p3, @p4)",
            DataCarrier.ChipId, DataCarrier.SerialNumber, StartDate, EndDate, Reason)
        If Not SendBlocking(DataCarrier, GHandShake.GGlobal.EACHS2Action.EACHS2AInsert) Then result.Value = False
        Return result
    End Function

    ''' <summary>Ends the blockings of the data carrier in the access control, and on the HS2 server when there is one; Value is False when either refused.</summary>
    Public Function UnblockDataCarrier(ByVal CompanyCode As String, ByVal DataCarrier As DataCarrierIdView) As ValidationView
        Dim result As New ValidationView
        If Control.MDB Is Nothing AndAlso Not Control.ConnectDB() Then Return result
        result.Value = Control.MDB.ExecuteQueryWithParameters("DELETE FROM ACSkiBlockKeycard WHERE SDChid = @p0 AND SDSerialNumber = @p1", DataCarrier.ChipId, DataCarrier.SerialNumber)
        If Not SendBlocking(DataCarrier, GHandShake.GGlobal.EACHS2Action.EACHS2ADelete) Then result.Value = False
        Return result
    End Function

    ''' <summary>Adds or deletes the data carrier's blocking on the HS2 server; True when there is none or it took it.</summary>
    Private Function SendBlocking(ByVal DataCarrier As DataCarrierIdView, ByVal Action As GHandShake.GGlobal.EACHS2Action) As Boolean
        Dim record As New GHandShake.GBlackListRecord With {.Action = Action,
            .BlockingType = GHandShake.GGlobal.EACHS2BlockingType.EACHS2BTDataCarrierBlocking, .BlockingReason = GHandShake.GGlobal.EACHS2BlockingReason.EACHS2BRTicketBlocked}
        record.SetCodingAndUTID(GHandShake.GGlobal.MakeCoding(CType(DataCarrier.ChipId, GDevice.GDeclaration.EChipType)), DataCarrier.UTID)
        Dim answer As GHandShake.GResponseView = New GSDGlobal().GGSDHS2.Send(Sub(r) r.AddBlacklistRecord(record))
        Return answer Is Nothing OrElse answer.Status = GHandShake.GResponseView.StatusEnum.Success
    End Function

    ''' <summary>The permission of that permission serial number (GGSDControl.MakePSNR), as GetKeycardPermissions reads it on its data carrier; Nothing when there is none.</summary>
    Public Function GetPermission(ByVal CompanyCode As String, ByVal PermissionSerialNumber As String) As PermissionView
        Dim rs As GMDBResultSet = Nothing
        If Not Control.Query("SELECT SDChid, SDSerialNumber, PermissionId FROM ACSkiPermission", rs) Then Return Nothing
        Dim carrier As DataCarrierIdView = Nothing
        Do While carrier Is Nothing AndAlso Not rs.EOF
            Dim card As New DataCarrierIdView(CInt(rs.rdoColumns("SDChid").Value), GBString.ConvertFromSQL(rs.rdoColumns("SDSerialNumber").Value))
            If Control.MakePSNR(GBString.ConvertFromSQL(rs.rdoColumns("PermissionId").Value), card.ToString()) = PermissionSerialNumber Then carrier = card
            rs.MoveNext()
        Loop
        rs.Close()
        If carrier Is Nothing Then Return Nothing
        Return GetKeycardPermissions(CompanyCode, carrier).Permissions.Find(Function(p) p.AccessControlPermId = PermissionSerialNumber)
    End Function

    ''' <summary>
    ''' The rides to invoice of the permissions of Filters (their passages at the gates, table
    ''' ACSkiRide) from StartDate to EndDate: each a GRideView of its permission on the day of the
    ''' ride. AtFirstRide gives the day of the first ride of each permission, PerUsedDay each day it
    ''' was used. CompanyCode is accepted as callers pass it (a permission id names its
    ''' issuer). A query that fails ends the list (GB.Error tells why).
    ''' </summary>
    Public Function GetRideForInvoicing(ByVal CompanyCode As String, ByVal StartDate As Date, ByVal EndDate As Date, ByVal Mode As GICRide.IRide.RideForInvoicingModeEnum, ByVal Filters As GICRide.GCollectionGRideFilter) As GICRide.GCollectionGRideView
        Dim result As New GICRide.GCollectionGRideView
        For Each f As GICRide.GRideFilter In Filters
            Dim rs As GMDBResultSet = Nothing
            If Not Control.Query("SELECT RideDate FROM ACSkiRide WHERE PermissionId = @p0 AND RideDate >= @p1 AND RideDate <= @p2 ORDER BY RideDate", rs, f.PermissionId, StartDate, EndDate) Then Exit For
            Dim lastDay As Date = Date.MinValue
            Do While Not rs.EOF
                Dim rideDate As Date = GBDate.ConvertDateFromSQL(rs.rdoColumns("RideDate").Value).Date
                If rideDate <> lastDay Then
                    result.Add(New GICRide.GRideView With {.CardSerialNumber = f.CardSerialNumber, .PermissionId = f.PermissionId, .TicketCode = f.TicketCode, .Usage = f.Usage,
                               .PriceGroupCompanyCode = f.PriceGroupCompanyCode, .PriceGroupCode = f.PriceGroupCode, .Voucher = f.Voucher, .RideDate = rideDate})
                    lastDay = rideDate
                    If Mode = GICRide.IRide.RideForInvoicingModeEnum.AtFirstRide Then Exit Do
                End If
                rs.MoveNext()
            Loop
        Next
        Return result
    End Function

    ''' <summary>The permission's number and control number out of its id "ctnr_vct_skt"; False when it is not of that form.</summary>
    Public Function DecodePermissionId(ByVal PermissionId As String, ByRef Serial As Integer, ByRef Control As Integer) As Boolean
        Dim parts() As String = If(PermissionId, "").Split("_"c)
        Serial = 0
        Control = 0
        If parts.Length <> 3 OrElse Not Integer.TryParse(parts(1), Control) OrElse Not Integer.TryParse(parts(2), Serial) Then
            Control = 0
            Return False
        End If
        Return True
    End Function
End Class

Public Enum CreateBarcodePermissionsStatusEnum
    Created = 0
    NoPermissions = 1
    [Error] = 2
End Enum

''' <summary>What CreateBarcodePermissions gives: the barcode field to print and its readable text.</summary>
Public Class BarcodePermissionView
    Public Status As CreateBarcodePermissionsStatusEnum
    Public BarcodePrintData As GDevice.GRField
    Public HumanReadableInformation As String = ""
End Class

''' <summary>Whether the access control took an order.</summary>
Public Class ValidationView
    Public Value As Boolean
End Class

''' <summary>A product as the access control knows it: ticket, usage and price group.</summary>
Public Class GProductFilter
    Public Ticket As GData.GTicket
    Public TicketUsage As Short
    Public PriceGroup As GData.GPriceGroup
End Class

''' <summary>A data carrier: chip id (GDevice EChipType) and serial number, shown "chip-serial".</summary>
Public Class DataCarrierIdView
    Public ReadOnly ChipId As Integer
    Public ReadOnly SerialNumber As String

    Public Sub New(ByVal ChipId As Integer, ByVal SerialNumber As String)
        Me.ChipId = ChipId
        Me.SerialNumber = SerialNumber.Trim()
    End Sub

    ''' <summary>A reader's descriptor of the card (its ChipId and SerialNumber).</summary>
    Public Sub New(ByVal Descriptor As Object)
        Me.New(CInt(Descriptor.ChipId), CStr(Descriptor.SerialNumber))
    End Sub

    ''' <summary>The card's UTID for the HS2 server (its full serial number with the Luhn key).</summary>
    Friend ReadOnly Property UTID() As String
        Get
            Return GHandShake.GGlobal.MakeUTID(ToString())
        End Get
    End Property

    Public Overrides Function ToString() As String
        Return ChipId & "-" & SerialNumber
    End Function
End Class

''' <summary>The permissions found on a data carrier.</summary>
Public Class PermissionResponseView
    Public ReadOnly Permissions As New List(Of PermissionView)
End Class
