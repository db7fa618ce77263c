Imports Microsoft.Win32

''' <summary>
''' GSDControl on a workstation of its own (a folder in the temporary folder): GSDControl.ini as
''' shipped with the SD370 kind, its database on an Access DSN (an SQLite file) holding a domain,
''' a controlled day ticket and a keycard with one permission, and the HS2 stand-in server
''' (stubs/HS2Server) started here on port 47198. Creates the barcode permissions of a ticket
''' request, asks the keycard's permissions, blocks it and asks again.
''' </summary>
Module Program
    ''' <summary>
    ''' Registry key under HKEY_USERS\.Default whose G7Path, GPath and GLocalPath values Main points
    ''' at the example folder for the run and puts back afterwards.
    ''' </summary>
    Private Const General As String = ".Default\Software\IXNOREL\GENERAL"
    ''' <summary>
    ''' The same name goes into the ini's Database/SD370 entry and is used to create the Access DSN
    ''' in Run, so the two must stay equal for the control to reach the database.
    ''' </summary>
    Private Const Dsn As String = "GSDControlExample"
    ''' <summary>
    ''' One keycard is shared by the permission row inserted in Run, both Show queries and the
    ''' block, so all of them refer to the same data carrier.
    ''' </summary>
    Private ReadOnly Keycard As New DataCarrierIdView(GDevice.GDeclaration.EChipType.eRF_ChipV4150Keycard, "0012345678")

    Function Main() As Integer
        Dim root As String = Path.Combine(Path.GetTempPath(), "gsdcontrol-example")
        ' A leftover folder from an earlier run is removed first, because File.Copy below does not
        ' overwrite and would throw on an existing GSDControl.ini.
        If Directory.Exists(root) Then Directory.Delete(root, True)
        ' Keeps each registry value as it was before the run; Nothing means the value did not
        ' exist, and the Finally block then deletes it rather than writing it back.
        Dim saved As New Dictionary(Of String, Object)
        Using key As RegistryKey = Registry.Users.CreateSubKey(General)
            For Each name As String In {"G7Path", "GPath", "GLocalPath"}
                saved(name) = key.GetValue(name)
                key.SetValue(name, root)
            Next
        End Using
        ' Starts as Nothing so the Finally block stops the server only if it was actually created.
        Dim server As HS2Server.StandInServer = Nothing
        Try
            Directory.CreateDirectory(Path.Combine(root, "ini"))
            Dim ini As String = Path.Combine(root, "ini", "GSDControl.ini")
            File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "GSDControl.ini"), ini)
            Dim config As New GBasic.GConfig(ini)
            ' The ini holds the access-control type as the enum's integer value written as text.
            config.WriteString("AccessControl", "Type", CStr(CInt(GAccessControl.AccessControlTypeEnum.IDENTNET370)))
            config.WriteString("Database", "SD370", Dsn)
            config.WriteString("HS2", "TransmitType", "2")
            config.WriteString("HS2", "ServerPort", "47198")
            ' The server is given the ini path only after the HS2 entries are written, so it
            ' receives the finished file.
            server = New HS2Server.StandInServer(ini) With {.Log = Console.Out}
            server.Start()
            ' Run's exit code is returned only after the Finally block has stopped the server,
            ' restored the registry and removed the DSN.
            Return Run(root)
        Finally
            If server IsNot Nothing Then server.Stop()
            Using key As RegistryKey = Registry.Users.CreateSubKey(General)
                For Each name As String In saved.Keys
                    ' DeleteValue is passed False so that a value which is already missing does
                    ' not raise an error.
                    If saved(name) Is Nothing Then key.DeleteValue(name, False) Else key.SetValue(name, saved(name))
                Next
            End Using
            ' The control's database is disconnected before its DSN is deleted on the next line.
            Call New GSDGlobal().GGSDC.DisconnectDB()
            ' The ?. skips Delete when no DSN of that name exists, for example when Run failed
            ' before creating it.
            GBasic.GDsn.GetDSN(Dsn)?.Delete()
        End Try
    End Function

    Private Function Run(ByVal root As String) As Integer
        ' The access-control database, as the SD370 server holds it: a domain of company SKI, a
        ' controlled day ticket, and a keycard with a day permission (as the card coder wrote it).
        GBasic.GDsn.MakeDsnAccess(Dsn, Path.Combine(root, "DB", "SD370.MDB")).Save(False)
        Using db As New GBasic.GMDB
            ' Fail prints the global error and returns exit code 1.
            If Not db.Init(Dsn) Then Return Fail("SD370.MDB")
            db.ExecuteQuery("INSERT INTO ACSkiDomain (SDDomainCode, SDCompanyID, CompanyCode, SDLabel) VALUES (1, 12, 'SKI', 'Ski area')")
            db.ExecuteQuery("INSERT INTO ACSkiCustomerType (SDInternalRef, SDLabel) VALUES (3, 'Adult')")
            db.ExecuteQuery("INSERT INTO ACSkiValidity (SDInternalRef, SDLabel, SDDomainCode, SDLawControl) VALUES (7, 'Day', 1, 0)")
            db.ExecuteQuery("INSERT INTO ACSkiProduct (CompanyCode, TicketCode, TicketUsage, PriceGroupCode, SDCustomerType, SDValidity) VALUES ('SKI', 'DAY', 0, '', 3, 7)")
            ' Parameters bind in order, and @p2 is used twice, so the permission starts and ends
            ' today: a one-day permission.
            db.ExecuteQueryWithParameters("INSERT INTO ACSkiPermission (PermissionId, SDChid, SDSerialNumber, CompanyCode, TicketCode, TicketUsage, SDCustomerType, SDValidity, StartValidityDate, EndValidityDate, IsDeposit) VALUES ('12_5_1', @p0, @p1, 'SKI', 'DAY', 0, 3, 7, @p2, @p2, 0)",
                Keycard.ChipId, Keycard.SerialNumber, Today)
        End Using

        ' Initialised only after the database rows exist and the DSN is saved.
        Dim control As GGSDControl = New GSDGlobal().GGSDC
        If Not control.Init() Then Return Fail("GGSDC.Init")
        Console.WriteLine("Access control: {0} ({1})", GAccessControl.CurrentAccessControlType, control.bSDControl)

        Dim request As New GDevice.GRequest
        request.CompanyCode.Value = "SKI"
        request.CashDeskCode.Value = "5"
        request.TicketCode.Value = "DAY"
        ' The loop below reads the tickets that this call leaves in request.RTicketsCodes.
        Dim barcode As BarcodePermissionView = GAccessControl.CurrentAccessControl.CreateBarcodePermissions(request)
        Console.WriteLine("Barcode permissions: {0}, barcode {1} at {2},{3}, data carrier {4}", barcode.Status, barcode.BarcodePrintData.Info,
                          barcode.BarcodePrintData.XPos, barcode.BarcodePrintData.YPos, barcode.HumanReadableInformation)
        Dim serial, controlNumber As Integer
        For Each ticket As GDevice.GRTicketCode In request.RTicketsCodes
            GAccessControl.CurrentAccessControl.DecodePermissionId(ticket.PermissionUPID, serial, controlNumber)
            Console.WriteLine("  ticket {0}: permission {1} (number {2}, control {3}), serial number {4}, domain {5}", ticket.TicketCode, ticket.PermissionUPID, serial, controlNumber, ticket.PermissionSerialNumber, ticket.DomainNumber)
        Next

        Show("Keycard " & Keycard.ToString())
        ' The block runs from now until 30 days after today, with the reason "Lost".
        Dim blocked As ValidationView = GAccessControl.CurrentAccessControl.BlockDataCarrier("SKI", Keycard, Now, Today.AddDays(30), "Lost")
        Console.WriteLine("Blocked: {0}", blocked.Value)
        Show("Keycard " & Keycard.ToString() & " again")
        ' Exit code 0 only when the block succeeded, otherwise 1, the same code Fail returns.
        Return If(blocked.Value, 0, 1)
    End Function

    Private Sub Show(ByVal title As String)
        ' Every call asks about company SKI and the module's keycard; the title only labels the
        ' output.
        Dim answer As PermissionResponseView = GAccessControl.CurrentAccessControl.GetKeycardPermissions("SKI", Keycard)
        Console.WriteLine("{0}: {1} permission(s)", title, answer.Permissions.Count)
        For Each p As PermissionView In answer.Permissions
            ' Validity is checked against the moment of printing, so the second Show can differ
            ' from the first once the block has taken effect.
            Console.WriteLine("  {0} ({1}) {2}, ticket {3}/{4}, issuer {5}, domain {6}, {7:d} to {8:d}: {9} {10}, valid today {11}",
                              p.Id, p.AccessControlPermId, p.Label, p.TicketCompanyCode, p.TicketCode, p.IssuerCompanyLabel, p.DomainNumber,
                              p.StartValididityDate, p.EndValidityDate, p.StatusCode, p.StatusMsg, p.IsValid(Now))
        Next
    End Sub

    Private Function Fail(ByVal what As String) As Integer
        Console.WriteLine(what & " failed: " & GBasic.GBGlobal.GB.Error.ToString())
        Return 1
    End Function
End Module
