Imports Microsoft.Win32

''' <summary>
''' A workstation of its own for the card-reader kiosk (021), in the folder Root: the suite's registry
''' folders point at it; GData.ini, GSDControl.ini (the SD370 kind), GDta.ini and GUIKDReader.ini as
''' shipped, the kiosk's reads of domain 1 logged and its welcome picture the blank placeholder;
''' GDevice.ini with one key detector on COM3 (the reader stand-in of stubs/TorvoZo.Oss.Devices,
''' whose card.txt is CardFile). It holds company 1; in the access-control database, the keycard
''' 3-12345678 with two permissions (a day pass for today, a pass of passages in two sections) and no
''' produced reservation; in the DTA database (an Access DSN, or with sqlServer the MariaDB database
''' GDta), one web reservation of a 3-day pass from today for that card.
''' </summary>
Public Class KDReaderWorkstation
    ''' <summary>
    ''' The key under HKEY_USERS whose path values Setup points at the root. CreateSubKey opens the
    ''' key if it already exists and creates it otherwise, so a fresh registry works as well as one
    ''' that is in use.
    ''' </summary>
    Private Const General As String = ".Default\Software\IXNOREL\GENERAL"
    ''' <summary>
    ''' The chip type 3 and serial 12345678 with a space between them, as written into CardFile.
    ''' These are the same pair that CardNumber builds its descriptor from and that the SD370
    ''' permissions store as SDChid 3 and SDSerialNumber '12345678'.
    ''' </summary>
    Public Const Card As String = "3 12345678"
    ''' <summary>
    ''' Stored as ACPermissionSerialNumber on the web reservation's TicketItem row in GDta, next to
    ''' the card number.
    ''' </summary>
    Public Const ReservationSerialNumber As String = "3-12-90-1"

    Public Shared ReadOnly Property CardNumber() As String
        Get
            ' Built anew on each read from chip 3 and serial 12345678. Its text is what the
            ' TicketItem row stores as Identification, and what Program prints next to Card.
            Return New GKDLibCS.DataCarrierDescriptor(3, 12345678UL).ToStringWithLuhnNumber()
        End Get
    End Property

    Public Shared ReadOnly Property CardFile() As String
        Get
            ' When GDEVICE_SPOOL is set, it replaces the temporary folder's GDeviceSpool as the
            ' spool root. The COM3 subfolder is the port that Setup writes into Printer1's Param.
            Return Path.Combine(If(Environment.GetEnvironmentVariable("GDEVICE_SPOOL"), Path.Combine(Path.GetTempPath(), "GDeviceSpool")), "COM3", "card.txt")
        End Get
    End Property

    ''' <summary>
    ''' Runs in this order: registry paths, folders, copied ini files, ini edits, the GDta DSN, and
    ''' then the suite's data through its objects and GMDB. Any failed Check throws
    ''' InvalidOperationException out of Setup. Everything written before that point stays in place.
    ''' </summary>
    Public Shared Sub Setup(ByVal root As String, ByVal sqlServer As Boolean)
        Using key As RegistryKey = Registry.Users.CreateSubKey(General)
            For Each name As String In {"G7Path", "GPath", "GLocalPath", "GCurrentPath"}
                ' All four path values get the same root, so every folder the suite resolves
                ' through them lands under it.
                key.SetValue(name, root)
            Next
        End Using
        ' Shipped files are taken from the folder the program runs from and copied under the root
        ' with overwrite on, so a second run refreshes them.
        Dim bin As String = AppDomain.CurrentDomain.BaseDirectory
        Dim report As String = Path.Combine("DesignReport", "GuiKDReader")
        For Each folder As String In {"ini", "LocalIni", Path.Combine("Model", "ActionPad"), report, "Pictures"}
            Directory.CreateDirectory(Path.Combine(root, folder))
        Next
        ' GData.ini sits under DB in the program folder. Only its file name is kept, so it lands
        ' directly in root\ini like the other three.
        For Each file As String In {Path.Combine("DB", "GData.ini"), "GSDControl.ini", "GDta.ini", "GUIKDReader.ini"}
            IO.File.Copy(Path.Combine(bin, file), Path.Combine(root, "ini", Path.GetFileName(file)), True)
        Next
        ' GDevice.ini goes to LocalIni, not ini. The GConfig for devices below opens it there.
        IO.File.Copy(Path.Combine(bin, "GDevice.ini"), Path.Combine(root, "LocalIni", "GDevice.ini"), True)
        IO.File.Copy(Path.Combine(bin, report, "GuiKDReaderReport.txt"), Path.Combine(root, report, "GuiKDReaderReport.txt"), True)
        IO.File.Copy(Path.Combine(bin, "Pictures", "Welcome.png"), Path.Combine(root, "Pictures", "Welcome.png"), True)
        Dim kiosk As New GConfig(Path.Combine(root, "ini", "GUIKDReader.ini"))
        ' The Param keys are written into the copy under the root, never into the shipped file.
        kiosk.WriteString("Param", "PicturePath", Path.Combine(root, "Pictures"))
        kiosk.WriteString("Param", "SavePools", "1")
        kiosk.WriteString("Param", "Welcome1", "Welcome! Put your card on the reader.")
        ' Call is needed because a VB statement cannot start with New. This sets AccessControl
        ' Type to 1 in the copied GSDControl.ini.
        Call New GConfig(Path.Combine(root, "ini", "GSDControl.ini")).WriteString("AccessControl", "Type", "1")
        Dim devices As New GConfig(Path.Combine(root, "LocalIni", "GDevice.ini"))
        devices.WriteInteger("Device", "NumberOfPrinter", 1)
        ' Printer1 is the only printer, since NumberOfPrinter is 1. Its Param is serial notation:
        ' COM3 at 19200 baud, no parity, 8 data bits, 1 stop bit.
        devices.WriteInteger("Printer1", "Type", CShort(GDevice.GDeclaration.EPrinterType.EPrinterKeyDetector))
        devices.WriteString("Printer1", "Name", "KeyDetector")
        devices.WriteString("Printer1", "Param", "COM3,19200,N,8,1")
        ' The DSN is named GDta either way. With sqlServer it points at the database GDta on
        ' "(local)"; otherwise it points at the Access file root\DB\GDta.MDB.
        If sqlServer Then
            GDsn.MakeDsnSQLServer("GDta", "(local)", "GDta").Save(False)
        Else
            GDsn.MakeDsnAccess("GDta", Path.Combine(root, "DB", "GDta.MDB")).Save(False)
        End If

        ' Called before the first Init. From here on every call is wrapped in Check, which turns a
        ' False result into an exception carrying GB.Error's text.
        GBGlobal.GB.SetNoMsgBoxForError()
        Dim gd As GData.GGData = New GData.GDGlobal().GD
        Check(gd.Init())
        Dim company As New GData.GCompany
        company.Code.Value = "1" : company.Name.Value = "Ski area"
        Check(company.AddNew(True))
        ' With AndAlso, GSale's Init runs only after GSDControl's has succeeded. Either failing
        ' makes Check throw.
        Check(New GSDControl.GSDGlobal().GGSDC.Init() AndAlso New GSale.GSLGlobal().GSL.Init())
        Dim today As Date = Date.Today
        Using db As New GMDB
            ' The SD370 rows: domain 1 with SDCompanyID 12, customer type 3, validities 7, 8 and
            ' 11, a credit for validity 8, and two counters (Glacier 4, Valley 2) for permission
            ' 12_5_2.
            Check(db.Init("SD370"))
            For Each sql As String In {
                "INSERT INTO ACSkiDomain (SDDomainCode, SDCompanyID, CompanyCode, SDLabel) VALUES (1, 12, '1', 'Ski area')",
                "INSERT INTO ACSkiCustomerType (SDInternalRef, SDLabel) VALUES (3, 'Adult')",
                "INSERT INTO ACSkiValidity (SDInternalRef, SDLabel, SDDomainCode, SDLawControl) VALUES (7, 'Day', 1, 0)",
                "INSERT INTO ACSkiValidity (SDInternalRef, SDLabel, SDDomainCode, SDLawControl) VALUES (8, '3 days', 1, 2)",
                "INSERT INTO ACSkiValidity (SDInternalRef, SDLabel, SDDomainCode, SDLawControl) VALUES (11, 'Sections', 1, 5)",
                "INSERT INTO ACSkiCredit (SDLawControl, SDInternalRef, SDRefUnit, SDNumberOfUnit) VALUES (2, 8, 0, 3)",
                "INSERT INTO SupportedChipType (CompanyCode, ChipType) VALUES ('1', 3)",
                "INSERT INTO ACSkiPermissionCounter (PermissionId, SDName, SDCounter) VALUES ('12_5_2', 'Glacier', 4)",
                "INSERT INTO ACSkiPermissionCounter (PermissionId, SDName, SDCounter) VALUES ('12_5_2', 'Valley', 2)"}
                Check(db.ExecuteQuery(sql))
            Next
            ' The parameters are @p0 id, @p1 ticket code, @p2 validity, @p3 start, @p4 end and @p5
            ' last use. Both rows share chip 3, serial '12345678' and customer type 3.
            Const Permission As String = "INSERT INTO ACSkiPermission (PermissionId, SDChid, SDSerialNumber, CompanyCode, TicketCode, TicketUsage, SDCustomerType, SDValidity, StartValidityDate, EndValidityDate, LastUseDate, IsDeposit) VALUES (@p0, 3, '12345678', '1', @p1, 0, 3, @p2, @p3, @p4, @p5, 0)"
            ' 12_5_1 (DAY, validity 7) runs from today to today and has never been used. 12_5_2
            ' (SECT, validity 11) runs from ten days ago to a hundred days ahead and was last used
            ' yesterday at 10:00.
            Check(db.ExecuteQueryWithParameters(Permission, "12_5_1", "DAY", 7, today, today, DBNull.Value) AndAlso
                  db.ExecuteQueryWithParameters(Permission, "12_5_2", "SECT", 11, today.AddDays(-10), today.AddDays(100), today.AddDays(-1).AddHours(10)))
        End Using
        Using db As New GMDB
            Check(db.Init("GDta"))
            ' Each entry is a table plus its key column. Concatenation gives, for example, "DELETE
            ' FROM OrderItem WHERE OrderItemID = 21", so earlier rows with reference 21 are
            ' removed before the inserts below.
            For Each table As String In {"OrderItem WHERE OrderItemID", "TicketItem WHERE OrderItemID", "[Order] WHERE InternalRef", "PublishedTicket WHERE InternalRef", "PublishedProperty WHERE PublishedTicket_InternalRef"}
                Check(db.ExecuteQuery("DELETE FROM " & table & " = 21"))
            Next
            ' @p0 appears twice in the Order insert and binds today to both dates. The ticket item
            ' ties CardNumber and ReservationSerialNumber to order item 21 of product 1-DAY3.
            Check(db.ExecuteQueryWithParameters("INSERT INTO [Order] (InternalRef, Partner_CompanyCode, Partner_Code, Contract_CompanyCode, Contract_Code, OrderDate, InsertDate, ConfirmationNumber, DeliveryMode) VALUES (21, '1', 'WEBSHOP', '1', 'WEB', @p0, @p0, 'WEB-2001', 0)", today) AndAlso
                  db.ExecuteQueryWithParameters("INSERT INTO OrderItem (OrderItemID, Order_InternalRef, ProductId, PriceCategoryID, ValidityStartDate, IsCanceled, MainOrderItemID) VALUES (21, 21, '1-DAY3', '1-ADULT', @p0, 0, 0)", today) AndAlso
                  db.ExecuteQueryWithParameters("INSERT INTO TicketItem (OrderItemID, IdentificationType, Identification, ACPermissionSerialNumber, IsDepotTicket) VALUES (21, 1, @p0, @p1, 0)", CardNumber, ReservationSerialNumber) AndAlso
                  db.ExecuteQuery("INSERT INTO PublishedTicket (CompanyCode, InternalRef, Partner_CompanyCode, Partner_Code, Contract_CompanyCode, Contract_Code, ProductId, PriceCategoryID) VALUES ('1', 21, '1', 'WEBSHOP', '1', 'WEB', '1-DAY3', '1-ADULT')"))
            ' Consumer 3, validity 8 and domain 12 are the same numbers as the customer type, the
            ' 3-day validity and the SDCompanyID inserted into SD370 above.
            For Each [property] As String() In {New String() {"370-Consumer", "3"}, New String() {"370-Validity", "8"}, New String() {"370-Domain", "12"}}
                Check(db.ExecuteQueryWithParameters("INSERT INTO PublishedProperty (PublishedTicket_CompanyCode, PublishedTicket_InternalRef, PKey, PValue) VALUES ('1', 21, @p0, @p1)", [property](0), [property](1)))
            Next
        End Using
    End Sub

    Private Shared Sub Check(ByVal ok As Boolean)
        ' Setup has no Catch, so this exception ends Setup and reaches its caller.
        If Not ok Then Throw New InvalidOperationException(GBGlobal.GB.Error.ToString())
    End Sub
End Class
