Imports Microsoft.Win32

''' <summary>
''' The IER 512 driver on a workstation of its own (a folder in the temporary folder): one printer
''' of the type whose driver is GIER512.GGIER512, on COM1 (the stand-in printer of stubs/MSCommLib),
''' and the access control of GSDControl, which controls the ticket DAY. A request with a text field
''' and a barcode is printed; the driver adds the access-control barcode. With the argument test it
''' then does the device setup program's part: the driver's configure-and-test form, on the same
''' printer. Prints the frames the printer received.
''' </summary>
Module Program
    Private Const General As String = ".Default\Software\IXNOREL\GENERAL"
    Private ReadOnly Dsns As String() = {"GIER512Example", "GIER512ExampleSD370"}

    Function Main(ByVal args() As String) As Integer
        Dim root As String = Path.Combine(Path.GetTempPath(), "gier512-example")
        If Directory.Exists(root) Then Directory.Delete(root, True)
        Environment.SetEnvironmentVariable("GDEVICE_SPOOL", Path.Combine(root, "Spool"))
        Dim saved As New Dictionary(Of String, Object)
        Using key As RegistryKey = Registry.Users.CreateSubKey(General)
            For Each name As String In {"G7Path", "GPath", "GLocalPath"}
                saved(name) = key.GetValue(name)
                key.SetValue(name, root)
            Next
        End Using
        Try
            Return Run(root, args.Contains("test"))
        Finally
            Using key As RegistryKey = Registry.Users.CreateSubKey(General)
                For Each name As String In saved.Keys
                    If saved(name) Is Nothing Then key.DeleteValue(name, False) Else key.SetValue(name, saved(name))
                Next
            End Using
            Call New GDevGlobal().GDev.DisconnectDB()
            Call New GSDControl.GSDGlobal().GGSDC.DisconnectDB()
            For Each dsn As String In Dsns
                GBasic.GDsn.GetDSN(dsn)?.Delete()
            Next
        End Try
    End Function

    Private Function Run(ByVal root As String, ByVal test As Boolean) As Integer
        Dim program As String = AppDomain.CurrentDomain.BaseDirectory
        ' GDevice.ini as shipped with the IER 512 printer on COM1 for company SKI's support DAY; GIER512.ini
        ' as shipped, printing the readable text of the access-control barcode.
        Directory.CreateDirectory(Path.Combine(root, "LocalIni"))
        Dim ini As String = Path.Combine(root, "LocalIni", "GDevice.ini")
        File.Copy(Path.Combine(program, "GDevice.ini"), ini)
        File.Copy(Path.Combine(program, "GIER512.ini"), Path.Combine(root, "LocalIni", "GIER512.ini"))
        Call New GBasic.GConfig(Path.Combine(root, "LocalIni", "GIER512.ini")).WriteString("Param", "TextForSDBarCodeControl", "1")
        Dim config As New GBasic.GConfig(ini)
        config.WriteString("Database", "DSN", Dsns(0))
        config.WriteInteger("Device", "NumberOfPrinter", 1)
        config.WriteInteger("Printer1", "Type", CShort(GDeclaration.EPrinterType.Other))
        config.WriteString("Printer1", "Name", "IER512")
        config.WriteString("Printer1", "Param", "COM1,9600,N,8,1")
        config.WriteInteger("Device", "NumberOfCompany", 1)
        config.WriteString("Company1", "Company", "SKI")
        config.WriteString("Company1", "DAY", "1," & CInt(GDeclaration.EPaperSource.STANDARD))

        ' The printer type, as the installation puts it in GDevice.MDB.
        GBasic.GDsn.MakeDsnAccess(Dsns(0), Path.Combine(root, "DB", "GDevice.MDB")).Save(False)
        Using db As New GBasic.GMDB
            If Not db.Init(Dsns(0)) Then Return Fail("GDevice.MDB")
            db.ExecuteQueryWithParameters("INSERT INTO PrinterType (Code, Label, Driver) VALUES (@p0, @p1, @p2)", CInt(GDeclaration.EPrinterType.Other), "IER 512", "GIER512.GGIER512")
        End Using

        ' The access control (GSDControl.ini as shipped, the SD370 kind): ticket DAY of SKI is controlled.
        Directory.CreateDirectory(Path.Combine(root, "ini"))
        Dim sdIni As String = Path.Combine(root, "ini", "GSDControl.ini")
        File.Copy(Path.Combine(program, "GSDControl.ini"), sdIni)
        Dim sdConfig As New GBasic.GConfig(sdIni)
        sdConfig.WriteString("AccessControl", "Type", CStr(CInt(GSDControl.GAccessControl.AccessControlTypeEnum.IDENTNET370)))
        sdConfig.WriteString("Database", "SD370", Dsns(1))
        GBasic.GDsn.MakeDsnAccess(Dsns(1), Path.Combine(root, "DB", "SD370.MDB")).Save(False)
        Using db As New GBasic.GMDB
            If Not db.Init(Dsns(1)) Then Return Fail("SD370.MDB")
            db.ExecuteQuery("INSERT INTO ACSkiDomain (SDDomainCode, SDCompanyID, CompanyCode, SDLabel) VALUES (1, 12, 'SKI', 'Ski area')")
            db.ExecuteQuery("INSERT INTO ACSkiCustomerType (SDInternalRef, SDLabel) VALUES (3, 'Adult')")
            db.ExecuteQuery("INSERT INTO ACSkiValidity (SDInternalRef, SDLabel, SDDomainCode, SDLawControl) VALUES (7, 'Day', 1, 0)")
            db.ExecuteQuery("INSERT INTO ACSkiProduct (CompanyCode, TicketCode, TicketUsage, PriceGroupCode, SDCustomerType, SDValidity) VALUES ('SKI', 'DAY', 0, '', 3, 7)")
        End Using

        Dim gdev As GGDevice = New GDevGlobal().GDev
        If Not gdev.Init() Then Return Fail("GDevice.Init")
        Dim support As GDSupport = GDSupport.Find("SKI", "DAY", GDeclaration.SupportTypeEnum.EPrintSupport)
        If support Is Nothing Then Return Fail("support SKI DAY")
        Console.WriteLine("Support SKI/DAY -> printer " & support.PrinterCode & " (" & support.Printer.PrinterName & ", " & support.Printer.Param & ")")

        Dim request As New GRequest
        request.CashDeskCode.Value = "12"
        request.CompanyCode.Value = "SKI"
        request.Code.Value = "DAY-0001"
        request.TicketCode.Value = "DAY"
        request.LocalPrinterCode = support.PrinterCode
        request.PaperSource = support.PaperSource
        request.Quantity = 1
        request.RFields.Add(New GRField With {.FieldType = GDeclaration.EFieldType.eString, .Info = "Forfait journée", .XPos = 10, .YPos = 20, .XDim = 2, .YDim = 2, .WritingDirection = 1})
        request.RFields.Add(New GRField With {.FieldType = GDeclaration.EFieldType.EFTBarCode, .Info = "1234567890", .XPos = 10, .YPos = 40, .YDim = 8, .WritingDirection = 1, .Format = 2})
        request.RBackGrounds.Add(New GRBackground With {.BackgroundCode = "3"})
        If Not request.AddNew() Then Return Fail("GRequest.AddNew")
        GTskPrinting.StartTskPrinting()
        Dim printed As Boolean = request.WaitingStatus("DAY", support.Printer.PrinterName, support.PrinterCode)
        Console.WriteLine("Request " & request.BuildFileName() & ": " & request.Status.ToString() & ", " & request.NumberOfPrinted & " printed")
        If test Then
            Dim driver As New GIER512.GGIER512(support.Printer)
            If Not driver.Init(False, "") Then Return Fail("GGIER512.Init")
            driver.ConfigureAndTest(True)
            driver.Dispose()
        End If

        Console.WriteLine("The printer received:")
        Dim frames As String() = Directory.GetFiles(Path.Combine(root, "Spool", "COM1"), "*.prn")
        Array.Sort(frames, StringComparer.Ordinal) ' <nnnn>-frame.prn: in the order of their numbers, as sent
        For Each frame As String In frames
            Console.WriteLine("--- " & Path.GetFileName(frame))
            For Each b As Byte In File.ReadAllBytes(frame)
                Console.Write(If(b = 10 OrElse b = 13 OrElse (b >= 32 AndAlso b < 127), ChrW(b), "<" & b.ToString("X2") & ">"))
            Next
            Console.WriteLine()
        Next
        Return If(printed, 0, 1)
    End Function

    Private Function Fail(ByVal what As String) As Integer
        Console.WriteLine(what & " failed: " & GBasic.GBGlobal.GB.Error.ToString())
        Return 1
    End Function
End Module
