''' <summary>
''' Runs the pay-per-use invoicing batch (GRideShiftMaker.exe, beside this program) on its
''' workstation (RideWorkstation, set up in the folder given when it holds none yet), with the
''' arguments that follow the folder (accdate=, startdate=), then prints
''' the sale operations of the shifts the run closed, the invoiced rides (the new ones marked) and the
''' file in which the SMTP server saved its mail (MAIL_FOLDER, default /tmp/enterprise-mail, in new/).
''' The folder must be HOME, where Mono keeps the DSNs, with MONO_REGISTRY_PATH set, so that the
''' workstation's registry is its own. A second run finds the rides invoiced and makes nothing new.
''' </summary>
Module Program
    Function Main(ByVal args() As String) As Integer
        Dim root As String = Path.GetFullPath(args(0))
        If String.IsNullOrEmpty(Environment.GetEnvironmentVariable("MONO_REGISTRY_PATH")) OrElse Path.GetFullPath(Environment.GetFolderPath(Environment.SpecialFolder.Personal)) <> root Then
            Console.WriteLine("Run with HOME=" & root & " and MONO_REGISTRY_PATH set: the workstation's folders and DSNs go to a registry of its own.")
            Return 1
        End If
        If Not File.Exists(Path.Combine(root, "ini", "GUIInvoicing.ini")) Then
            RideWorkstation.Setup(root)
            Console.WriteLine("Workstation " & root & ": customer HOTEL (contract PPU, per used day) with cards " & String.Join(" and ", RideWorkstation.Cards.Select(Function(c) c(1) & " (" & c(0) & ")")) & "; five rides on " & Today.AddDays(-2).ToString("yyyy-MM-dd") & " and " & Today.AddDays(-1).ToString("yyyy-MM-dd"))
        End If
        Dim shifts As String = Path.Combine(root, "DB", "1")
        Dim before As New HashSet(Of String)(Directory.GetFiles(shifts, "1-AUTO-*.mdb", SearchOption.AllDirectories))
        Dim ridesBefore As List(Of String) = InvoicedRides()
        Dim mailFolder As String = Path.Combine(If(Environment.GetEnvironmentVariable("MAIL_FOLDER"), "/tmp/enterprise-mail"), "new")
        Dim mailsBefore As New HashSet(Of String)(If(Directory.Exists(mailFolder), Directory.GetFiles(mailFolder), New String() {}))

        Using run As Process = Process.Start(New ProcessStartInfo("mono", """" & Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "GRideShiftMaker.exe") & """ " & String.Join(" ", args.Skip(1))) With {.UseShellExecute = False})
            run.WaitForExit()
            Console.WriteLine("GRideShiftMaker.exe ended with " & run.ExitCode)
        End Using
        For Each shift As String In Directory.GetFiles(shifts, "1-AUTO-*.mdb", SearchOption.AllDirectories).Where(Function(f) Not before.Contains(f))
            Console.WriteLine("Shift closed: " & shift)
            Using db As GMDB = GSale.GGSale.OpenCashState(shift)
                Dim rs As GMDBResultSet = Nothing
                db.ExecuteQueryWithResult("SELECT * FROM SOperation ORDER BY InternalRef", rs, 0)
                If rs.EOF Then Console.WriteLine("  no operation")
                Do While Not rs.EOF
                    Console.WriteLine(String.Format("  {0,3} {1,-11} transaction {2}: {3} {4}", rs.rdoColumns("InternalRef").Value, CType(CInt(rs.rdoColumns("OperationType").Value), GSale.GDeclaration.EOperation), rs.rdoColumns("TransactionCode").Value, rs.rdoColumns("Label").Value, rs.rdoColumns("Amount").Value))
                    rs.MoveNext()
                Loop
            End Using
        Next
        Console.WriteLine("Invoiced rides (card, permission, ride date):")
        For Each ride As String In InvoicedRides()
            Console.WriteLine(If(ridesBefore.Contains(ride), "      ", "  new ") & ride)
        Next
        Dim log As String = Directory.GetFiles(Path.Combine(root, "History", "InvoiceRide"), "log.txt", SearchOption.AllDirectories).OrderBy(Function(f) File.GetLastWriteTime(f)).Last()
        Console.WriteLine("Log: " & log)
        Threading.Thread.Sleep(500)
        For Each mail As String In If(Directory.Exists(mailFolder), Directory.GetFiles(mailFolder), New String() {}).Where(Function(f) Not mailsBefore.Contains(f))
            Console.WriteLine("Mail saved by the SMTP server: " & mail)
            For Each line As String In File.ReadAllLines(mail).Where(Function(l) l.StartsWith("To:") OrElse l.StartsWith("Subject:") OrElse l.Contains("filename="))
                Console.WriteLine("  " & line.Trim())
            Next
        Next
        Return 0
    End Function

    ''' <summary>The invoiced rides of company 1's invoicing database (DSN GInvoicing1).</summary>
    Private Function InvoicedRides() As List(Of String)
        Dim rides As New List(Of String)
        If GDsn.GetDSN("GInvoicing1") Is Nothing Then Return rides
        Using db As New GMDB
            Dim rs As GMDBResultSet = Nothing
            If db.Init("GInvoicing1") AndAlso db.ExecuteQueryWithResult("SELECT SerialNumber, PermissionId, RideDate FROM InvoiceRide ORDER BY SerialNumber, RideDate", rs, 0) Then
                Do While Not rs.EOF
                    rides.Add(rs.rdoColumns("SerialNumber").Value & " " & rs.rdoColumns("PermissionId").Value & " " & GBDate.ConvertDateFromSQL(rs.rdoColumns("RideDate").Value).ToString("yyyy-MM-dd HH:mm"))
                    rs.MoveNext()
                Loop
            End If
        End Using
        Return rides
    End Function
End Module
