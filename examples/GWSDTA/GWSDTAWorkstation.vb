Imports Microsoft.Win32

''' <summary>
''' A workstation for the DTA contractor web service in the folder Root: the suite's registry
''' folders point at it; GData.ini, DallaBex.ini, GDta.ini, GSDControl.ini (the SD370 access
''' control) and GHandshake.ini as shipped, every database an Access DSN to Root/DB (made when
''' missing). The data: company 1 with two day tickets priced in its price group STAND; the web
''' login WEB (password web-secret) of cash desk 90 and contract WEB; the reseller WEBSHOP as a
''' partner of the DTA database; a keycard 3-0012345678 with a day permission in the access control.
''' The site runs from a copy in Root; the HS2 handshake is turned on by StartHS2.
''' </summary>
Public Class GWSDTAWorkstation
    Private Const General As String = ".Default\Software\IXNOREL\GENERAL"
    Public Const Keycard As String = "3-0012345678"
    ''' <summary>The keycard's permission (its serial number, GGSDControl.MakePSNR).</summary>
    Public Const Permission As String = "3-12-90-1"
    ''' <summary>The DSNs of the service's databases, all made again on Root/DB.</summary>
    Public Shared ReadOnly Dsns() As String = {"GData", "GSafe", "GDevice", "GSale", "GGQuery", "GDCBlock", "GDCRide", "GDCBedDay", "GDCReservation", "GDCComm", "DallaBex", "DallaBexLocal", "GDta", "SD370", "GWSDTAService"}

    Public Shared Sub Setup(ByVal Root As String)
        Using key As RegistryKey = Registry.Users.CreateSubKey(General)
            For Each name As String In {"G7Path", "GPath", "GLocalPath"}
                key.SetValue(name, Root)
            Next
        End Using
        Using key As RegistryKey = Registry.Users.CreateSubKey(".Default\Software\IXNOREL\Installation")
            key.SetValue("Version", "12.3.0")
        End Using
        If Directory.Exists(Path.Combine(Root, "DB")) Then Directory.Delete(Path.Combine(Root, "DB"), True)
        Dim bin As String = AppDomain.CurrentDomain.BaseDirectory
        For Each folder As String In {"ini", "LocalIni", "ModelDB", Path.Combine("Model", "ActionPad")}
            Directory.CreateDirectory(Path.Combine(Root, folder))
        Next
        File.Copy(Path.Combine(bin, "DB", "GData.ini"), Path.Combine(Root, "ini", "GData.ini"), True)
        File.Copy(Path.Combine(bin, "GDta.ini"), Path.Combine(Root, "ini", "GDta.ini"), True)
        File.Copy(Path.Combine(bin, "GSDControl.ini"), Path.Combine(Root, "ini", "GSDControl.ini"), True)
        File.Copy(Path.Combine(bin, "DallaBex.ini"), Path.Combine(Root, "LocalIni", "DallaBex.ini"), True)
        File.Copy(Path.Combine(bin, "GHandshake.ini"), Path.Combine(Root, "LocalIni", "GHandshake.ini"), True)
        File.Copy(Path.Combine(bin, "ModelDB", "DallaBex.mdb"), Path.Combine(Root, "ModelDB", "DallaBex.mdb"), True)
        Call New GConfig(Path.Combine(Root, "ini", "GSDControl.ini")).WriteString("AccessControl", "Type", "1")
        For Each dsn As String In Dsns
            GDsn.GetDSN(dsn)?.Delete()
        Next
        GBGlobal.GB.SetNoMsgBoxForError()

        ' GData: company 1 (with its currency 978, calendar STAND and price group STAND), two day tickets priced there.
        Dim gd As GData.GGData = New GData.GDGlobal().GD
        Check(gd.Init() AndAlso gd.RepairServices())
        Dim company As New GData.GCompany
        company.Code.Value = "1" : company.Name.Value = "Ski area"
        Check(company.AddNew(True) AndAlso company.Init(True))
        Dim product As New GData.GProductType With {.SortOrder = 1}
        product.CompanyCode.Value = "1" : product.Code.Value = "S" : product.Label.Value = "Ski lifts"
        Dim unit As New GData.GUnit With {.RefUnit = GData.GDeclaration.ERefUnit.ERUDay}
        unit.CompanyCode.Value = "1" : unit.Code.Value = "J" : unit.Label.Value = "Day" : unit.NumberOfRefUnit.Value = 1
        Check(product.AddNew(True) AndAlso unit.AddNew(True))
        Dim calendar As New GData.GCalendar
        Check(gd.FindCalendar(company.Code, New GBString("STAND"), GData.GDeclaration.ECalendarType.ECATPrice, calendar))
        For Each entry As Object() In {New Object() {"A", "Adult", 45.0}, New Object() {"C", "Child", 30.0}}
            Dim customer As New GData.GCustomerType With {.SortOrder = 1}
            customer.CompanyCode.Value = "1" : customer.Code.Value = entry(0) : customer.Label.Value = entry(1)
            Dim ticket As New GData.GTicket With {.MinUnit = 1, .MaxUnit = 1, .TType = GBasic.GDeclaration.ETicketType.ETTSimpleTicket, .PriceMode = GData.GDeclaration.ETicketPriceMode.ETPMAutomaticPrice}
            ticket.CompanyCode.Value = "1" : ticket.Label.Value = entry(1) & " day pass"
            ticket.ProductType_CompanyCode.Value = "1" : ticket.ProductType_Code.Value = "S"
            ticket.CustomerType_CompanyCode.Value = "1" : ticket.CustomerType_Code.Value = entry(0)
            ticket.Unit_CompanyCode.Value = "1" : ticket.Unit_Code.Value = "J"
            Check(customer.AddNew(True) AndAlso ticket.AddNew(True))
            Dim price As New GData.GPrice With {.Ticket_MinUnit = 1, .PeriodType_CalType = GData.GDeclaration.ECalendarType.ECATPrice}
            price.CompanyCode.Value = "1" : price.PriceGroup_CompanyCode.Value = "1" : price.PriceGroup_Code.Value = "STAND"
            price.Ticket_CompanyCode.Value = "1" : price.Ticket_Code.Value = ticket.Code.Value
            price.PeriodType_CompanyCode.Value = "1" : price.PeriodType_cal.Value = "STAND" : price.PeriodType_Code.Value = calendar.PeriodType_Code.Value
            price.TCurrency_CompanyCode.Value = "1" : price.TCurrency_Code.Value = "978"
            price.Price.Value = entry(2)
            Check(price.AddNew(True))
        Next
        gd.DisconnectDB()

        ' DallaBex: the reseller's web login; GDta: the reseller as a partner, its contract.
        Dim ggc As DallaBex.GDallaBex = New DallaBex.GGCGlobal().GGC
        Check(ggc.Init(False, "GWSDTAExample"))
        Dim login As New DallaBex.GWebLogin
        login.CompanyCode.Value = "1" : login.User.Value = "WEB" : login.Password.Value = "web-secret"
        login.CashDeskNumber.Value = "90" : login.DefaultContractCode.Value = "WEB"
        Check(login.AddNew(True))
        ggc.DisconnectDB()
        Check(GDta.GGDta.Init())
        Using dta As New GMDB
            Check(dta.Init("GDta") AndAlso dta.ExecuteQuery("INSERT INTO Partner (CompanyCode, Code, CashDeskCode, UserCode) VALUES ('1', 'WEBSHOP', '90', 'WEB')") AndAlso
                  dta.ExecuteQuery("INSERT INTO Contract (CompanyCode, Code, CashDeskModelCode) VALUES ('1', 'WEB', 'INTERNET')"))
        End Using

        ' The access control: a domain of company 1, a controlled ticket and a keycard with a day permission.
        Dim control As GSDControl.GGSDControl = New GSDControl.GSDGlobal().GGSDC
        Check(control.Init())
        Using sd As New GMDB
            Check(sd.Init("SD370") AndAlso
                  sd.ExecuteQuery("INSERT INTO ACSkiDomain (SDDomainCode, SDCompanyID, CompanyCode, SDLabel) VALUES (1, 12, '1', 'Ski area')") AndAlso
                  sd.ExecuteQuery("INSERT INTO ACSkiCustomerType (SDInternalRef, SDLabel) VALUES (3, 'Adult')") AndAlso
                  sd.ExecuteQuery("INSERT INTO ACSkiValidity (SDInternalRef, SDLabel, SDDomainCode, SDLawControl) VALUES (7, 'Day', 1, 0)") AndAlso
                  sd.ExecuteQueryWithParameters("INSERT INTO ACSkiPermission (PermissionId, SDChid, SDSerialNumber, CompanyCode, TicketCode, TicketUsage, SDCustomerType, SDValidity, StartValidityDate, EndValidityDate, IsDeposit) VALUES ('12_90_1', 3, '0012345678', '1', 'DAY', 0, 3, 7, @p0, @p1, 0)", Today, Today.AddDays(6)))
        End Using
        control.DisconnectDB()
    End Sub

    ''' <summary>
    ''' The site (the service as built, bin/GWSDTA/Debug, or the folder given) copied to Root/Site,
    ''' its flow log (web.config's logPath) in Root/Log; the copy's folder.
    ''' </summary>
    Public Shared Function CopySite(ByVal Root As String, Optional ByVal Site As String = Nothing) As String
        Site = Path.GetFullPath(If(Site, Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "GWSDTA", "Debug")))
        Dim copy As String = Path.Combine(Root, "Site")
        For Each file As String In Directory.GetFiles(Site, "*", SearchOption.AllDirectories)
            Dim target As String = Path.Combine(copy, file.Substring(Site.Length + 1))
            Directory.CreateDirectory(Path.GetDirectoryName(target))
            IO.File.Copy(file, target, True)
        Next
        Dim config As New Xml.XmlDocument
        config.Load(Path.Combine(copy, "web.config"))
        DirectCast(config.SelectSingleNode("/configuration/appSettings/add[@key='logPath']"), Xml.XmlElement).SetAttribute("value", Path.Combine(Root, "Log"))
        config.Save(Path.Combine(copy, "web.config"))
        Return copy
    End Function

    ''' <summary>
    ''' Turns GSDControl.ini's HS2 handshake on (by socket, on its [HS2] settings) and starts the HS2
    ''' stand-in there, holding the keycard with its permission as the access control's server would.
    ''' With Nac, that server is the whole access control ([AccessControl] Type 0: the NAC back end).
    ''' </summary>
    Public Shared Function StartHS2(ByVal Root As String, ByVal Nac As Boolean) As HS2Server.StandInServer
        Dim ini As String = Path.Combine(Root, "ini", "GSDControl.ini")
        Dim config As New GConfig(ini)
        config.WriteString("HS2", "TransmitType", CStr(CInt(GHandShake.GGlobal.EACHS2TransmitType.EACHS2TTSocket)))
        If Nac Then config.WriteString("AccessControl", "Type", "0")
        Dim server As New HS2Server.StandInServer(ini)
        server.Start()
        Dim record As New GHandShake.GWhiteListRecord With {.Action = GHandShake.GGlobal.EACHS2Action.EACHS2AInsert}
        record.SetCodingAndUTID(Keycard)
        record.AddPermission(New GHandShake.GPermission With {.UPId = Permission})
        Dim request As New GHandShake.GRequest(config.HS2IssuerID, config.HS2ReceiverID)
        request.AddWhitelistRecord(record)
        Check(request.Send(config).Status = GHandShake.GResponseView.StatusEnum.Success)
        Return server
    End Function

    Private Shared Sub Check(ByVal ok As Boolean)
        If Not ok Then Throw New InvalidOperationException(GBGlobal.GB.Error.ToString())
    End Sub
End Class
