Imports Microsoft.Win32

''' <summary>
''' A workstation of its own whose GSDControl.ini names the SD370 access control on an Access DSN
''' (an SQLite file): a domain of company SKI (company id 12), a day ticket controlled in every price
''' group, a season ticket controlled in WINTER only, and a keycard with one permission. GSDControl
''' is initialised once, as its callers do (New GSDGlobal().GGSDC.Init()).
''' </summary>
Public Class AccessControlFixture
    Implements IDisposable

    Private Const General As String = ".Default\Software\IXNOREL\GENERAL"
    ''' <summary>
    ''' The folder's name also serves as the DSN name, so each fixture gets a DSN of its own.
    ''' </summary>
    Public ReadOnly Root As String = Path.Combine(Path.GetTempPath(), "gsdtest" & Guid.NewGuid().ToString("N").Substring(0, 8))
    Private ReadOnly _saved As New Dictionary(Of String, Object)

    Public Sub New()
        ' CreateDirectory also makes Root, so the ini folder must exist before GSDControl.ini is
        ' written into it.
        Directory.CreateDirectory(Path.Combine(Root, "ini"))
        Using key As RegistryKey = Registry.Users.CreateSubKey(General)
            For Each name As String In {"G7Path", "GPath", "GLocalPath"}
                _saved(name) = key.GetValue(name)
                key.SetValue(name, Root)
            Next
        End Using
        ' The ini selects access control type 1 and names the DSN after Root's folder. YPos=60 is
        ' the value the barcode test reads back.
        File.WriteAllText(Path.Combine(Root, "ini", "GSDControl.ini"), String.Join(vbCrLf, {
            "[AccessControl]", "Type=1", "[Database]", "SD370=" & Path.GetFileName(Root), "[Barcode]", "XPos=10", "YPos=60"}))
        GBasic.GDsn.MakeDsnAccess(Path.GetFileName(Root), Path.Combine(Root, "DB", "SD370.MDB")).Save(False)
        Using db As New GBasic.GMDB
            Assert.True(db.Init(Path.GetFileName(Root)), GBasic.GBGlobal.GB.Error.ToString())
            ' The DAY product has an empty price group and SEASON has WINTER. The permission
            ' 12_5_1 is on chip id 3, serial 0012345678, valid from 2000 to 2100, so it is valid
            ' today.
            For Each sql As String In {
                "INSERT INTO ACSkiDomain (SDDomainCode, SDCompanyID, CompanyCode, SDLabel) VALUES (1, 12, 'SKI', 'Ski area')",
                "INSERT INTO ACSkiCustomerType (SDInternalRef, SDLabel) VALUES (3, 'Adult')",
                "INSERT INTO ACSkiValidity (SDInternalRef, SDLabel, SDDomainCode, SDLawControl) VALUES (7, 'Day', 1, 0)",
                "INSERT INTO ACSkiProduct (CompanyCode, TicketCode, TicketUsage, PriceGroupCode, SDCustomerType, SDValidity) VALUES ('SKI', 'DAY', 0, '', 3, 7)",
                "INSERT INTO ACSkiProduct (CompanyCode, TicketCode, TicketUsage, PriceGroupCode, SDCustomerType, SDValidity) VALUES ('SKI', 'SEASON', 0, 'WINTER', 3, 7)",
                "INSERT INTO ACSkiPermission (PermissionId, SDChid, SDSerialNumber, CompanyCode, TicketCode, TicketUsage, SDCustomerType, SDValidity, StartValidityDate, EndValidityDate, IsDeposit) VALUES ('12_5_1', 3, '0012345678', 'SKI', 'DAY', 0, 3, 7, '2000-01-01', '2100-01-01', 0)"}
                ' Each insert is asserted, so a schema mismatch fails here with the database's
                ' error.
                Assert.True(db.ExecuteQuery(sql), GBasic.GBGlobal.GB.Error.ToString())
            Next
        End Using
        ' Init comes last: it needs the registry, the ini and the rows above.
        Assert.True(New GSDGlobal().GGSDC.Init(), GBasic.GBGlobal.GB.Error.ToString())
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The connection is closed before its DSN is deleted.
        Call New GSDGlobal().GGSDC.DisconnectDB()
        GBasic.GDsn.GetDSN(Path.GetFileName(Root))?.Delete()
        Using key As RegistryKey = Registry.Users.CreateSubKey(General)
            For Each name As String In _saved.Keys
                If _saved(name) Is Nothing Then key.DeleteValue(name, False) Else key.SetValue(name, _saved(name))
            Next
        End Using
        Directory.Delete(Root, True)
    End Sub
End Class

Public Class AccessControlTests
    Implements IClassFixture(Of AccessControlFixture)

    ''' <summary>
    ''' The fixture is taken only so it is built before any test runs; the tests reach its state
    ''' through GAccessControl.CurrentAccessControl.
    ''' </summary>
    Public Sub New(ByVal fixture As AccessControlFixture)
    End Sub

    <Fact>
    Public Sub Keycard_BlockedReadsAsBlocked_UnknownHasNoPermissions()
        Dim control As GAccessControl = GAccessControl.CurrentAccessControl
        ' A serial with no permission row gives an empty list, not an error.
        Assert.Empty(control.GetKeycardPermissions("SKI", New DataCarrierIdView(3, "0099999999")).Permissions)

        Dim keycard As New DataCarrierIdView(3, "0012345678")
        Dim before As PermissionView = Assert.Single(control.GetKeycardPermissions("SKI", keycard).Permissions)
        Assert.Equal(PermissionView.StatusCodeEnum.OK, before.StatusCode)
        Assert.Equal("Adult Day", before.Label)
        ' Chip id 3 and permission id 12_5_1 give "3-12-5-1": the chip id comes first, and the
        ' underscores become dashes.
        Assert.Equal("3-12-5-1", before.AccessControlPermId)
        Assert.True(before.IsValid(Now))

        ' Blocks the keycard from now until tomorrow with a reason.
        Assert.True(control.BlockDataCarrier("SKI", keycard, Now, Today.AddDays(1), "Lost").Value)
        Dim after As PermissionView = Assert.Single(control.GetKeycardPermissions("SKI", keycard).Permissions)
        ' The same permission now reads as Blocked and is invalid now.
        Assert.Equal(PermissionView.StatusCodeEnum.Blocked, after.StatusCode)
        Assert.False(after.IsValid(Now))
        Dim card As New GACSkiBlockKeycard With {.SDChid = 3}
        card.SDSerialNumber.Value = "0012345678"
        ' GACSkiBlockKeycard sees the block for the blocked serial only.
        Assert.True(card.IsKeycardBlocked())
        card.SDSerialNumber.Value = "0099999999"
        Assert.False(card.IsKeycardBlocked())
    End Sub

    <Fact>
    Public Sub IsProductControlled_ByTicketUsageAndPriceGroup()
        ' DAY is controlled in any price group, because its product row has an empty price group.
        ' SEASON is controlled only in WINTER, and SWIM has no product row at all.
        Assert.True(GAccessControl.CurrentAccessControl.IsProductControlled(Product("DAY", "SUMMER")))
        Assert.True(GAccessControl.CurrentAccessControl.IsProductControlled(Product("SEASON", "WINTER")))
        Assert.False(GAccessControl.CurrentAccessControl.IsProductControlled(Product("SEASON", "SUMMER")))
        Assert.False(GAccessControl.CurrentAccessControl.IsProductControlled(Product("SWIM", "WINTER")))
    End Sub

    Private Shared Function Product(ByVal ticketCode As String, ByVal priceGroupCode As String) As GProductFilter
        Dim filter As New GProductFilter With {.Ticket = New GData.GTicket, .PriceGroup = New GData.GPriceGroup}
        filter.Ticket.CompanyCode.Value = "SKI"
        filter.Ticket.Code.Value = ticketCode
        filter.PriceGroup.Code.Value = priceGroupCode
        Return filter
    End Function

    <Fact>
    Public Sub BarcodePermissions_MadeIdDecodes_FreeTicketHasNone()
        Dim request As New GDevice.GRequest
        request.CompanyCode.Value = "SKI"
        request.CashDeskCode.Value = "7"
        request.TicketCode.Value = "DAY"
        Dim view As BarcodePermissionView = GAccessControl.CurrentAccessControl.CreateBarcodePermissions(request)
        ' The human-readable id carries cash desk 7 and serial 1, as the decode below confirms.
        Assert.Equal(CreateBarcodePermissionsStatusEnum.Created, view.Status)
        Assert.Equal("1-0070000001", view.HumanReadableInformation)
        ' YPos comes from the [Barcode] section of GSDControl.ini.
        Assert.Equal(60, view.BarcodePrintData.YPos)

        ' The created permission is added to the request's ticket codes, at index 1.
        Dim ticket As GDevice.GRTicketCode = request.RTicketsCodes.Item(1)
        Dim serial, controlNumber As Integer
        Assert.True(GAccessControl.CurrentAccessControl.DecodePermissionId(ticket.PermissionUPID, serial, controlNumber))
        Assert.Equal(7, controlNumber)
        Assert.Equal(1, serial)
        ' The serial number holds company id 12, control number 7 and serial 1.
        Assert.Equal("1-12-7-1", ticket.PermissionSerialNumber)
        ' An id without the leading part does not decode.
        Assert.False(GAccessControl.CurrentAccessControl.DecodePermissionId("12-7-1", serial, controlNumber))

        ' A new collection clears the first call's ticket code before the SWIM request.
        request.RTicketsCodes = New GDevice.GCollectionGRTicketCode
        request.TicketCode.Value = "SWIM"
        ' SWIM has no product row, so no permission is created.
        Assert.Equal(CreateBarcodePermissionsStatusEnum.NoPermissions, GAccessControl.CurrentAccessControl.CreateBarcodePermissions(request).Status)
    End Sub
End Class
