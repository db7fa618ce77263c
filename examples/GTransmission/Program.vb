Imports Microsoft.Win32

''' <summary>
''' GTransmission between a master site and a cash desk, each with a data folder of its own in the
''' temporary folder (registry folders and DSNs put aside and restored at the end). On the master:
''' an accounting database (company 1) with three closed cash states of two days, the partial
''' accounting export of the first day into the transfer file, the marking of its closings; then the
''' general data (#GD: GData.MDB and GData.ini) sent by the network folder to the cash desk's
''' WorkTrans folder. On the cash desk: the general data received into its data folder.
''' </summary>
Module Program
    Private Const General As String = ".Default\Software\IXNOREL\GENERAL"
    Private ReadOnly Dsns() As String = {"GTransmission", "GAccount1", "_TMP", "GTransmissionExampleGData"}

    Function Main() As Integer
        Dim root As String = Path.Combine(Path.GetTempPath(), "gtransmission-example")
        If Directory.Exists(root) Then Directory.Delete(root, True)
        Dim saved As New Dictionary(Of String, Object)
        Using key As RegistryKey = Registry.Users.CreateSubKey(General)
            For Each name As String In {"G7Path", "GPath", "GLocalPath", "GCurrentPath"}
                saved(name) = key.GetValue(name)
            Next
        End Using
        Dim savedDsns As New List(Of GDsn)
        For Each name As String In Dsns
            Dim dsn As GDsn = GDsn.GetDSN(name)
            If dsn IsNot Nothing Then
                savedDsns.Add(dsn)
                dsn.Delete()
            End If
        Next
        Try
            Return Run(root)
        Finally
            GAccount.GAGlobal.GA.DisconnectDB()
            GTGlobal.GT.DisconnectDB()
            For Each name As String In Dsns
                GDsn.GetDSN(name)?.Delete()
            Next
            For Each dsn As GDsn In savedDsns
                dsn.Save(False)
            Next
            Using key As RegistryKey = Registry.Users.CreateSubKey(General)
                For Each name As String In saved.Keys
                    If saved(name) Is Nothing Then key.DeleteValue(name, False) Else key.SetValue(name, saved(name))
                Next
            End Using
        End Try
    End Function

    ''' <summary>Points the suite's folders at a site (G7Path is shared) and starts GBasic on it.</summary>
    Private Sub UseSite(ByVal root As String, ByVal site As String)
        Using key As RegistryKey = Registry.Users.CreateSubKey(General)
            key.SetValue("G7Path", Path.Combine(root, "g7"))
            key.SetValue("GPath", Path.Combine(root, site))
            key.SetValue("GCurrentPath", Path.Combine(root, site))
            key.SetValue("GLocalPath", Path.Combine(root, site & "-local"))
        End Using
        GBGlobal.GB.Init(False)
    End Sub

    Private Function Run(ByVal root As String) As Integer
        ' G7Path holds the model transfer file and the #GD model as the build ships them; both sites are in season 2026.
        Dim bin As String = AppDomain.CurrentDomain.BaseDirectory
        Directory.CreateDirectory(Path.Combine(root, "g7", "modeldb"))
        Directory.CreateDirectory(Path.Combine(root, "g7", "Model", "DataTransfer"))
        File.Copy(Path.Combine(bin, "modeldb", "GImportExport.mdb"), Path.Combine(root, "g7", "modeldb", "GImportExport.mdb"))
        File.Copy(Path.Combine(bin, "Model", "DataTransfer", "GD.ini"), Path.Combine(root, "g7", "Model", "DataTransfer", "GD.ini"))
        For Each site As String In {"master", "desk02"}
            Directory.CreateDirectory(Path.Combine(root, site, "INI"))
            File.WriteAllText(Path.Combine(root, site, "INI", "GSeason.ini"), "[Season]" & vbCrLf & "Code=2026" & vbCrLf)
        Next
        GBGlobal.GB.SetNoMsgBoxForError()
        UseSite(root, "master")
        Dim gt As GGTransmission = GTGlobal.GT
        If Not gt.Init() Then Return Fail("GT.Init", gt.Error)
        Dim company As New GBString("1")

        ' The accounting database: three closed cash states (closed and sent to accounting), two on the first day, one on the second, each with a sale.
        Dim ga As GAccount.GGAccount = GAccount.GAGlobal.GA
        If Not gt.InitGA(company) Then Return Fail("GT.InitGA", ga.Error)
        Dim day1 As New GBDate(New Date(2026, 12, 1)), day2 As New GBDate(New Date(2026, 12, 2))
        Dim status As Integer = GTransmission.GDeclaration.ECashStateState.ECSTS_CLOSED Or GTransmission.GDeclaration.ECashStateState.ECSTS_SEND
        For Each cs As Object() In {New Object() {"CS-1", "ANNA", day1, 1}, New Object() {"CS-2", "LEO", day1, 1}, New Object() {"CS-3", "ANNA", day2, 2}}
            If Not ga.MDB.ExecuteQueryWithParameters("INSERT INTO CashState (CompanyCode, InternalRef, UserCode, CashDeskCode, CashDeskModelCode, AccountingDate, PositionNumber, Status) VALUES (@p0, @p1, @p2, '02', 'M1', @p3, @p4, @p5)", company, cs(0), cs(1), cs(2), cs(3), status) Then Return Fail("CashState", GBGlobal.GB.Error)
            If Not ga.MDB.ExecuteQueryWithParameters("INSERT INTO SaleOperation (CashState_InternalRef, InternalRef, TicketCode, Quantity, Amount) VALUES (@p0, @p1, 'DAY', 1, 45)", cs(0), cs(0) & "-S1") Then Return Fail("SaleOperation", GBGlobal.GB.Error)
        Next
        Console.WriteLine("Accounting database " & GDsn.GetDSN(ga.DSN).AccessDBQ & ": cash states CS-1, CS-2 of " & day1.DateFormatStringDB & ", CS-3 of " & day2.DateFormatStringDB)

        ' The partial accounting export of the first day, then the marking of its closings.
        Dim result As GTransmission.GDeclaration.EFunctionReturn = gt.CreateAccountingPEBase(company, day1, day1)
        Console.WriteLine("CreateAccountingPEBase(" & day1.DateFormatStringDB & "): " & result.ToString())
        If result <> GTransmission.GDeclaration.EFunctionReturn.eOK Then Return Fail("CreateAccountingPEBase", gt.Error)
        PrintTransferFile(root)
        Dim ptd As New GPartialTransDate
        gt.FindPartialTransDate(company, GTransmission.GDeclaration.ETypeOfTransmission.ETAccountingExport, ptd)
        If Not gt.MarkAndSaveAccounting(company, ptd, day1, day1) Then Return Fail("MarkAndSaveAccounting", gt.Error)
        Dim rs As GMDBResultSet = Nothing
        Dim n As Integer
        ga.MDB.ExecuteQueryWithResult("SELECT InternalRef, BAlreadySent FROM CashState ORDER BY InternalRef", rs, n)
        Do While Not rs.EOF
            Console.WriteLine("  closing " & CStr(rs.rdoColumns("InternalRef").Value) & " marked sent: " & CBool(rs.rdoColumns("BAlreadySent").Value))
            rs.MoveNext()
        Loop
        gt.FindPartialTransDate(company, GTransmission.GDeclaration.ETypeOfTransmission.ETAccountingExport, ptd)
        Console.WriteLine("Partial transmission date saved: " & ptd.TransmissionDate.DateFormatStringDB & "; the same export again: " & gt.CreateAccountingPEBase(company, day1, day1).ToString())

        ' The general data of the master, and how the master reaches cash desk 02: its data folder.
        Dim data As GDsn = GDsn.MakeDsnAccess("GTransmissionExampleGData", Path.Combine(root, "master", "DB", "GData.MDB"))
        data.Save(False)
        Using mdb As New GMDB
            If Not mdb.Init(data.Name) OrElse Not mdb.ExecuteQueryWithParameters("INSERT INTO Company (Code, Name) VALUES (@p0, @p1)", company, "Snow valley") Then Return Fail("GData.MDB", GBGlobal.GB.Error)
        End Using
        Directory.CreateDirectory(Path.Combine(root, "master", "ini"))
        File.Copy(Path.Combine(bin, "DB", "GData.ini"), Path.Combine(root, "master", "ini", "GData.ini"))
        Dim config As New GTransmissionConfig
        config.CompanyCode.Value = "1" : config.CashDeskCode.Value = "02"
        config.Current = GTransmission.GDeclaration.ECurrentTransmission.ENetworkPath
        config.NetworkPath.Value = Path.Combine(root, "desk02")
        If Not config.AddNew(True) Then Return Fail("TransmissionConfig", gt.Error)

        ' Send #GD to cash desk 02 by the network folder.
        Dim model As New GTransmissionModel
        If Not model.Init(GBGlobal.GB.G7Path & "\Model\DataTransfer\GD.ini", "1") Then Return Fail("model", gt.Error)
        Dim found As New GTransmissionConfig
        Dim sent As Boolean = GTransmissionConfig.FindByCashDeskCode(company, New GBString("02"), found) AndAlso
            gt.TransNet.SelectDestination(found, New GData.GCashDesk) AndAlso gt.TransNet.TestSeason(True) AndAlso gt.TransNet.TestPathNotEqualGPath() AndAlso
            model.SearchLocalFiles() AndAlso model.SendNetwork()
        gt.TransNet.CloseSession()
        If Not sent Then Return Fail("send " & model.Code, gt.Error)
        Console.WriteLine("Sent " & model.Code & " (" & model.Label & ") to " & found.NetworkPath.Value & "; its WorkTrans holds: " & String.Join(", ", Directory.GetFiles(Path.Combine(root, "desk02", "WorkTrans")).Select(Function(f) Path.GetFileName(f))))

        ' On the cash desk: the package of its WorkTrans folder received into its data folder.
        UseSite(root, "desk02")
        If Not model.ReceiveLocal(Nothing, True) Then Return Fail("receive " & model.Code, gt.Error)
        Console.WriteLine("Received " & model.Code & " on cash desk 02; files that arrived:")
        For Each f As String In Directory.GetFiles(Path.Combine(root, "desk02"), "*", SearchOption.AllDirectories)
            If Not f.EndsWith("GSeason.ini") Then Console.WriteLine("  " & f.Substring(root.Length + 1) & " (" & New FileInfo(f).Length & " bytes)")
        Next
        data.InitAccess(data.Name, Path.Combine(root, "desk02", "DB", "GData.MDB"))
        data.Save(False)
        Using mdb As New GMDB
            mdb.Init(data.Name)
            mdb.ExecuteQueryWithResult("SELECT Code, Name FROM Company", rs, n)
            Console.WriteLine("  company in the cash desk's GData.MDB: " & CStr(rs.rdoColumns("Code").Value) & " " & CStr(rs.rdoColumns("Name").Value))
        End Using
        Return 0
    End Function

    ''' <summary>The rows of each table of the transfer file that holds any.</summary>
    Private Sub PrintTransferFile(ByVal root As String)
        Dim dsn As GDsn = GDsn.MakeDsnAccess("_TMP", Path.Combine(root, "g7", "Model", "PartialDataTransfer", "GImportExport.mdb"))
        dsn.Save(False)
        Using mdb As New GMDB
            mdb.Init(dsn.Name)
            For Each table As String In {"CashState", "SaleOperation", "OwnerCompany"}
                Dim rows As DataTable = Nothing
                mdb.ExecuteQueryWithResultNoNbr("SELECT * FROM " & table, rows)
                Console.WriteLine("  transfer file, " & table & ": " & rows.Rows.Count & " row(s)" & String.Concat(rows.Rows.Cast(Of DataRow)().Select(Function(r) " [" & String.Join(" ", r.ItemArray.Take(3)) & "]")))
            Next
        End Using
        dsn.Delete()
    End Sub

    Private Function Fail(ByVal what As String, ByVal e As GError) As Integer
        Console.WriteLine(what & " failed: " & e.ToString())
        Return 1
    End Function
End Module
