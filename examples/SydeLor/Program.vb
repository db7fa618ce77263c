
''' <summary>
''' The host's part of SydeLor, the customer screens (the cash desk program is not in the
''' repository): a workstation of its own (a folder in the temporary folder) with company 1, the
''' cashier ANNA, two customers with a card each, a card printer whose reader is the stand-in of
''' stubs/GDeviceHosts, and the access control on (its SD370 database); then GWGC.Init and
''' ShowClient, the customer list. With --script the windows are worked as a person would: a
''' customer searched by name, the sheet opened, the mailing box changed and saved, a card created
''' and blocked; then what the databases hold is printed. Without it the windows stay for a person.
''' </summary>
Module Program
    Private ReadOnly Dsns() As String = {"DallaBex", "DallaBexLocal", "GData", "GSafe", "GDevice", "GGQuery", "GCard", "SD370", "GDCBlock", "GDCRide", "GDCBedDay", "GDCReservation", "GDCComm"}
    Private Const NewCard As String = "3-4002000777"

    Function Main(ByVal args() As String) As Integer
        Dim root As String = Path.Combine(Path.GetTempPath(), "sydelor-example")
        If Directory.Exists(root) Then Directory.Delete(root, True)
        Environment.SetEnvironmentVariable("GDEVICE_SPOOL", Path.Combine(root, "Spool"))
        Dim workstation As New PutAside(root, {"G7Path", "GPath", "GLocalPath"}, Dsns)
        Try
            Return Run(root, args.Contains("--script"))
        Finally
            Call New SydeLor.GWGCGlobal().GWGC.DisconnectAll()
            Call New GData.GDGlobal().GD.DisconnectDB()
            Call New GDevice.GDevGlobal().GDev.DisconnectDB()
            workstation.Dispose()
        End Try
    End Function

    Private Function Run(ByVal root As String, ByVal script As Boolean) As Integer
        ' The settings as shipped: GData.ini, DallaBex.ini, SydeLor.ini, GDevice.ini with the card
        ' printer, GSDControl.ini with the access control on; the model database.
        Dim bin As String = AppDomain.CurrentDomain.BaseDirectory
        For Each folder As String In {"ini", "LocalIni", "ModelDB", Path.Combine("Model", "ActionPad")}
            Directory.CreateDirectory(Path.Combine(root, folder))
        Next
        File.Copy(Path.Combine(bin, "DB", "GData.ini"), Path.Combine(root, "ini", "GData.ini"))
        File.Copy(Path.Combine(bin, "GSDControl.ini"), Path.Combine(root, "ini", "GSDControl.ini"))
        Call New GConfig(Path.Combine(root, "ini", "GSDControl.ini")).WriteInteger("AccessControl", "Type", 1)
        For Each name As String In {"DallaBex.ini", "SydeLor.ini", "GDevice.ini"}
            File.Copy(Path.Combine(bin, name), Path.Combine(root, "LocalIni", name))
        Next
        File.Copy(Path.Combine(bin, "ModelDB", "DallaBex.mdb"), Path.Combine(root, "ModelDB", "DallaBex.mdb"))
        ' The forms' pictures, blank placeholders here.
        Directory.CreateDirectory(Path.Combine(root, "Picture"))
        For Each picture As String In Directory.GetFiles(Path.Combine(bin, "Picture"))
            File.Copy(picture, Path.Combine(root, "Picture", Path.GetFileName(picture)))
        Next
        Dim device As New GConfig(Path.Combine(root, "LocalIni", "GDevice.ini"))
        device.WriteInteger("Device", "NumberOfPrinter", 1)
        device.WriteInteger("Printer1", "Type", CShort(GDevice.GDeclaration.EPrinterType.Other))
        device.WriteString("Printer1", "Name", "CardPrinter")
        device.WriteInteger("Device", "NumberOfCompany", 1)
        device.WriteString("Company1", "Company", "1")
        device.WriteString("Company1", "CARD", "1," & CInt(GDevice.GDeclaration.EPaperSource.ePrintedCardProductionList))
        GDsn.MakeDsnAccess("GDevice", Path.Combine(root, "DB", "GDevice.MDB")).Save(False)
        Using db As New GMDB
            If Not db.Init("GDevice") Then Return Fail("GDevice.MDB")
            db.ExecuteQueryWithParameters("INSERT INTO PrinterType (Code, Label, Driver) VALUES (@p0, @p1, @p2)", CInt(GDevice.GDeclaration.EPrinterType.Other), "Stand-in card printer", "GDeviceHosts.StandInPrinter")
        End Using

        ' The host's data: company 1 with its services, the cashier ANNA and the card support.
        GBGlobal.GB.SetNoMsgBoxForError()
        Dim gd As GData.GGData = New GData.GDGlobal().GD
        If Not gd.Init() OrElse Not gd.RepairServices() Then Return Fail("GD.Init")
        Dim company As New GData.GCompany
        company.Code.Value = "1" : company.Name.Value = "Ski area"
        If Not company.AddNew(True) OrElse Not company.Init(True) Then Return Fail("company")
        Dim cashier As New GData.GCashier
        cashier.CompanyCode.Value = "1" : cashier.Code.Value = "ANNA" : cashier.Name.Value = "Anna"
        cashier.Profile_CompanyCode.Value = "1" : cashier.Profile_Code.Value = "AA" : cashier.Valid.Value = True
        If Not cashier.AddNew(True) Then Return Fail("cashier")
        Dim support As New GData.GSupport
        support.CompanyCode.Value = "1" : support.Code.Value = "CARD" : support.Label.Value = "Card"
        If Not support.AddNew(True) Then Return Fail("support")
        If Not (New GDevice.GDevGlobal()).GDev.Init() Then Return Fail("GDevice.Init")

        ' SydeLor's Init, then the session of the cash desk: company, cash desk, cashier.
        Dim gwgc As SydeLor.GSydeLor = New SydeLor.GWGCGlobal().GWGC
        If Not gwgc.Init() Then Return Fail("GWGC.Init")
        Dim ggc As DallaBex.GDallaBex = New DallaBex.GGCGlobal().GGC
        ggc.CompanyCode.Value = "1" : ggc.CashDeskCode.Value = "01" : ggc.UserCode.Value = "ANNA"
        ggc.CConfig.CardSystemCode.Value = CStr(CInt(GGCardSystem.GDeclaration.ECardSystem.ECSSell))
        For Each customer As String() In {New String() {"010000001", "Martin", "Anna", "3-4002000111"}, New String() {"010000002", "Durand", "Paul", "3-4002000222"}}
            Dim client As New DallaBex.GClient
            client.CompanyCode.Value = "1" : client.Code.Value = customer(0) : client.Name.Value = customer(1) : client.SurName.Value = customer(2)
            client.CardQuantity = DallaBex.GDeclaration.ECardQuantity.ECQMoreCard
            Dim card As New DallaBex.GBadgeHisto
            card.CompanyCode.Value = "1" : card.Client_Code.Value = customer(0) : card.NumBadge.Value = customer(3)
            card.Valid.Value = True : card.DeliveryDate.Value = Today : card.EndValidityDate.Value = Today.AddYears(1)
            card.CardSystemCode = GGCardSystem.GDeclaration.ECardSystem.ECSSell
            If Not client.AddNew(True) OrElse Not card.AddNew(True) Then Return Fail("customer " & customer(0))
        Next
        ggc.LastClientCode = 2

        If script Then Steps(root)
        gwgc.ShowClient(AddressOf Console.WriteLine, ggc.CompanyCode, True, True, True, True, True, True, New GBString, DallaBex.GDeclaration.ECallMode.ECMSearch)

        Console.WriteLine("The customer database holds:")
        Using db As New GMDB
            Dim rs As GMDBResultSet = Nothing
            db.Init(ggc.DSN)
            db.ExecuteQueryWithParameters("SELECT Code, Name, SurName, Mailing FROM Client ORDER BY Code", rs, 0)
            Do While Not rs.EOF
                Console.WriteLine("  customer " & rs.rdoColumns("Code").Value & " " & rs.rdoColumns("Name").Value & " " & rs.rdoColumns("SurName").Value & ", mailing " & CBool(rs.rdoColumns("Mailing").Value))
                rs.MoveNext()
            Loop
            db.ExecuteQueryWithParameters("SELECT Client_Code, NumBadge, Valid, CauseDate FROM BadgeHisto ORDER BY Client_Code, NumBadge", rs, 0)
            Do While Not rs.EOF
                Console.WriteLine("  card " & rs.rdoColumns("NumBadge").Value & " of " & rs.rdoColumns("Client_Code").Value & ", valid " & CBool(rs.rdoColumns("Valid").Value) & If(IsDBNull(rs.rdoColumns("CauseDate").Value), "", ", blocked on " & CDate(rs.rdoColumns("CauseDate").Value).ToString("yyyy-MM-dd HH:mm")))
                rs.MoveNext()
            Loop
        End Using
        Console.WriteLine("The access control blocks:")
        Using db As New GMDB
            Dim rs As GMDBResultSet = Nothing
            db.Init("SD370")
            db.ExecuteQueryWithParameters("SELECT SDChid, SDSerialNumber, Reason FROM ACSkiBlockKeycard", rs, 0)
            Do While Not rs.EOF
                Console.WriteLine("  keycard " & rs.rdoColumns("SDChid").Value & "-" & rs.rdoColumns("SDSerialNumber").Value)
                rs.MoveNext()
            Loop
        End Using
        Return 0
    End Function

    ''' <summary>What a person does in the windows, each step on the window of its name once it is on top.</summary>
    Private Sub Steps(ByVal root As String)
        Dim script As New Script
        script.Add("frmClientList", Sub(f)
                                        Find(f, "GMaskName").Text = "Durand"
                                        Click(f, "cmdFind")
                                        Console.WriteLine("Search Durand: " & Grid(f).VisibleRows & " customer(s), first " & Grid(f).Columns(0).Text & " " & Grid(f).Columns(1).Text)
                                        Click(f, "cmdOpen")
                                    End Sub)
        script.Add("mdiClient", Sub(f)
                                    Dim mailing As CheckBox = Find(f, "chkMailing")
                                    Console.WriteLine("Sheet " & f.Text & ": " & Find(f, "mskName").Text & " " & Find(f, "mskSurname").Text & ", mailing " & mailing.Checked)
                                    mailing.CheckState = If(mailing.Checked, CheckState.Unchecked, CheckState.Checked)
                                    Click(f, "cmdOK")
                                End Sub)
        script.Add("frmClientList", Sub(f)
                                        ' The card that the printer's reader will find.
                                        Dim folder As String = Path.Combine(root, "Spool", "CardPrinter")
                                        Directory.CreateDirectory(folder)
                                        File.WriteAllText(Path.Combine(folder, "card.txt"), NewCard)
                                        Click(f, "cmdOpen")
                                    End Sub)
        script.Add("mdiClient", Sub(f)
                                    CType(Find(f, "SSTab"), TabControl).SelectedIndex = 2
                                    Click(f, "cmdCreate")
                                End Sub)
        script.Add("frmBadgeUpdate", Sub(f)
                                         Find(f, "mskEndDate").Text = New GBDate(Today.AddYears(1)).DateFormatString
                                         Click(f, "cmdOK")
                                     End Sub)
        script.Add("mdiClient", Sub(f)
                                    Console.WriteLine("Cards of the sheet: " & Grid(f, "TDBGridHisto").VisibleRows & ", current " & Grid(f, "TDBGridHisto").Columns(2).Text)
                                    Click(f, "cmdBlock")
                                End Sub)
        script.Add("frmBadgeBlocked", Sub(f) Click(f, "cmdOK"))
        ' Block the card in the access control as well.
        script.Add("MessageBoxForm", Sub(f) f.DialogResult = DialogResult.Yes)
        script.Add("mdiClient", Sub(f) Click(f, "cmdCancel"))
        script.Add("frmClientList", Sub(f) Click(f, "cmdClose"))
    End Sub

    Private Function Find(ByVal f As Form, ByVal name As String) As Control
        Return f.Controls.Find(name, True)(0)
    End Function

    Private Function Grid(ByVal f As Form, Optional ByVal name As String = "TDBGrid1") As C1.Win.C1TrueDBGrid.C1TrueDBGrid
        Return CType(Find(f, name), C1.Win.C1TrueDBGrid.C1TrueDBGrid)
    End Function

    Private Sub Click(ByVal f As Form, ByVal name As String)
        CType(Find(f, name), Button).PerformClick()
    End Sub

    ''' <summary>
    ''' Runs each step on the window named for it once that window is the last one open; a step
    ''' runs from the window's messages, so a dialog it opens lets the next steps run.
    ''' </summary>
    Private Class Script
        Private ReadOnly Pending As New Queue(Of KeyValuePair(Of String, Action(Of Form)))
        Private WithEvents Clock As New Timer With {.Interval = 500}

        Public Sub Add(ByVal window As String, ByVal act As Action(Of Form))
            Pending.Enqueue(New KeyValuePair(Of String, Action(Of Form))(window, act))
            Clock.Start()
        End Sub

        Private Sub Clock_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles Clock.Tick
            Dim top As Form = Nothing
            For Each f As Form In Application.OpenForms
                If f.Visible Then top = f
            Next
            If Pending.Count = 0 Then Clock.Stop() : Return
            If top Is Nothing OrElse (top.Name <> Pending.Peek().Key AndAlso top.GetType().Name <> Pending.Peek().Key) Then Return
            Dim act As Action(Of Form) = Pending.Dequeue().Value
            top.BeginInvoke(act, top)
        End Sub
    End Class

    Private Function Fail(ByVal what As String) As Integer
        Console.WriteLine(what & " failed: " & GBGlobal.GB.Error.ToString())
        Return 1
    End Function
End Module
