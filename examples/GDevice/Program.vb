Imports Microsoft.Win32

''' <summary>
''' GDevice on a workstation of its own (a folder in the temporary folder): one ticket printer
''' (the stand-in of stubs/GDeviceHosts), company SKI whose support DAY prints on it, and the cash
''' drawer on the same printer. Prints what the printer received.
''' </summary>
Module Program
    ''' <summary>
    ''' Per-user key under HKEY_USERS\.Default where the folder settings live. The example points
    ''' them at its own folder and restores them at the end.
    ''' </summary>
    Private Const General As String = ".Default\Software\IXNOREL\GENERAL"
    Private Const Dsn As String = "GDeviceExample"

    Function Main() As Integer
        Dim root As String = Path.Combine(Path.GetTempPath(), "gdevice-example")
        ' Each run starts from an empty folder, so leftovers from an earlier run cannot change the
        ' result.
        If Directory.Exists(root) Then Directory.Delete(root, True)
        ' The variable is set for this process only and names the Spool folder inside root.
        Environment.SetEnvironmentVariable("GDEVICE_SPOOL", Path.Combine(root, "Spool"))
        Dim saved As New Dictionary(Of String, Object)
        Using key As RegistryKey = Registry.Users.CreateSubKey(General)
            For Each name As String In {"G7Path", "GPath", "GLocalPath"}
                ' GetValue returns Nothing for an absent value, and that Nothing is kept so the
                ' restore step can tell absent from set.
                saved(name) = key.GetValue(name)
                key.SetValue(name, root)
            Next
        End Using
        Try
            Return Run(root)
        Finally
            Using key As RegistryKey = Registry.Users.CreateSubKey(General)
                For Each name As String In saved.Keys
                    ' Values that were absent before are deleted (False: no error if already
                    ' gone), and the others are written back as they were.
                    If saved(name) Is Nothing Then key.DeleteValue(name, False) Else key.SetValue(name, saved(name))
                Next
            End Using
            Call New GDevGlobal().GDev.DisconnectDB()
            ' ?. skips Delete when GetDSN finds no DSN of that name, which happens if Run failed
            ' before saving it.
            GBasic.GDsn.GetDSN(Dsn)?.Delete()
        End Try
    End Function

    Private Function Run(ByVal root As String) As Integer
        ' The workstation's settings: GDevice.ini as shipped, with a printer, a company and the drawer.
        Directory.CreateDirectory(Path.Combine(root, "LocalIni"))
        Dim ini As String = Path.Combine(root, "LocalIni", "GDevice.ini")
        File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "GDevice.ini"), ini)
        Dim config As New GBasic.GConfig(ini)
        config.WriteString("Database", "DSN", Dsn)
        config.WriteInteger("Device", "NumberOfPrinter", 1)
        ' Printer 1's type matches the Code of the PrinterType row inserted below. This is what
        ' links the ini's printer to that row's driver.
        config.WriteInteger("Printer1", "Type", CShort(GDeclaration.EPrinterType.Other))
        config.WriteString("Printer1", "Name", "TicketPrinter")
        config.WriteInteger("Device", "NumberOfCompany", 1)
        config.WriteString("Company1", "Company", "SKI")
        ' The DAY value is printer number 1, then a comma and the paper source. GDSupport.Find
        ' later returns both as PrinterCode and PaperSource.
        config.WriteString("Company1", "DAY", "1," & CInt(GDeclaration.EPaperSource.STANDARD))
        config.WriteString("CancelCompany1", "Company", "SKI")
        config.WriteString("CashDrawer", "UseCashDrawer", "1")
        ' The drawer names the same printer as Printer1, so opening it goes through the ticket
        ' printer.
        config.WriteString("CashDrawer", "PrinterName", "TicketPrinter")

        ' The printer type, as the installation puts it in GDevice.MDB.
        GBasic.GDsn.MakeDsnAccess(Dsn, Path.Combine(root, "DB", "GDevice.MDB")).Save(False)
        Using db As New GBasic.GMDB
            If Not db.Init(Dsn) Then Return Fail("GDevice.MDB")
            Dim types As New DataTable
            ' Object columns let the one row mix an integer code with text.
            For Each column As String In {"Code", "Label", "Driver"}
                types.Columns.Add(column, GetType(Object))
            Next
            types.Rows.Add(CInt(GDeclaration.EPrinterType.Other), "Stand-in ticket printer", "GDeviceHosts.StandInPrinter")
            db.InsertDataTable(types, "PrinterType")
        End Using

        Dim gdev As GGDevice = New GDevGlobal().GDev
        ' Init must come after the ini and GDevice.MDB are in place, since it reads both.
        If Not gdev.Init() Then Return Fail("GDevice.Init")
        Console.WriteLine("GDevice: " & gdev.Config.Filename)

        ' Find returns Nothing when no company and support of these codes exist, and Run then
        ' stops with an error.
        Dim support As GDSupport = GDSupport.Find("SKI", "DAY", GDeclaration.SupportTypeEnum.EPrintSupport)
        If support Is Nothing Then Return Fail("support SKI DAY")
        Console.WriteLine("Support SKI/DAY -> printer " & support.PrinterCode & " (" & support.Printer.PrinterName & "), tray " & support.PaperSource.ToString())

        Dim request As New GRequest
        request.CashDeskCode.Value = "C1"
        request.CompanyCode.Value = "SKI"
        request.Code.Value = "DAY-0001"
        ' The request takes its printer and tray from the support found above, so it prints where
        ' DAY is configured.
        request.LocalPrinterCode = support.PrinterCode
        request.PaperSource = support.PaperSource
        request.Quantity = 1
        request.RFields.Add(New GRField With {.FieldType = GDeclaration.EFieldType.eString, .Info = "Day pass", .XPos = 10, .YPos = 20})
        request.RFields.Add(New GRField With {.FieldType = GDeclaration.EFieldType.eExpirationDate, .Info = "Valid until 15/12/2026", .XPos = 10, .YPos = 40})
        request.RBackGrounds.Add(New GRBackground With {.BackgroundCode = "3"})
        If Not request.AddNew() Then Return Fail("GRequest.AddNew")
        GTskPrinting.StartTskPrinting()
        ' WaitingStatus's result decides the exit code. Status and NumberOfPrinted are printed
        ' either way.
        Dim printed As Boolean = request.WaitingStatus("DAY", support.Printer.PrinterName, support.PrinterCode)
        Console.WriteLine("Request " & request.BuildFileName() & ": " & request.Status.ToString() & ", " & request.NumberOfPrinted & " printed")

        Console.WriteLine("Cash drawer opened: " & GCashDrawer.CashDrawer.OpenCashDrawer())

        Console.WriteLine("The printer received:")
        ' Only .prn files in the printer's folder are listed. Each one is a job that the printer
        ' received.
        For Each job As String In Directory.GetFiles(Winspool.Spooler.PrinterFolder("TicketPrinter"), "*.prn")
            Console.WriteLine("--- " & Path.GetFileName(job))
            For Each b As Byte In File.ReadAllBytes(job)
                ' Line feed (10), carriage return (13) and bytes 32 to 126 print as characters,
                ' and any other byte as two hex digits in angle brackets. For example, byte 27
                ' prints as <1B>.
                Console.Write(If(b = 10 OrElse b = 13 OrElse (b >= 32 AndAlso b < 127), ChrW(b), "<" & b.ToString("X2") & ">"))
            Next
            Console.WriteLine()
        Next
        Return If(printed, 0, 1)
    End Function

    ''' <summary>
    ''' Fail prints the step and GB.Error, and its 1 becomes Main's exit code through Run.
    ''' </summary>
    Private Function Fail(ByVal what As String) As Integer
        Console.WriteLine(what & " failed: " & GBasic.GBGlobal.GB.Error.ToString())
        Return 1
    End Function
End Module
