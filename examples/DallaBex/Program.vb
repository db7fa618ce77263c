''' <summary>
''' DallaBex on a workstation of its own (a folder in the temporary folder): GGC.Init, two
''' customers, a family with the first as its head, a card each, a miles credit, an order with two
''' lines and a payment order; a customer found by name and by card; a card blocked; the order and
''' payment totals and the balance; the switch to the local database and back. A second customer
''' of a code and a customer without a name are refused. With the argument "sqlserver" DallaBex's
''' DSN is a SQL Server DSN (the MariaDB database DallaBex); without it, the Access DSN that
''' GGC.Init makes (an SQLite file).
''' </summary>
Module Program
    Private ReadOnly Dsns() As String = {"DallaBex", "DallaBexLocal", "GData", "GSafe", "GDevice", "GDCBlock", "GDCRide", "GDCBedDay", "GDCReservation", "GDCComm"}

    Function Main(ByVal args() As String) As Integer
        Dim root As String = Path.Combine(Path.GetTempPath(), "dallabex-example")
        If Directory.Exists(root) Then Directory.Delete(root, True)
        Dim workstation As New PutAside(root, {"G7Path", "GPath", "GLocalPath"}, Dsns)
        Try
            Return Run(root, args.Length > 0 AndAlso args(0).Equals("sqlserver", StringComparison.OrdinalIgnoreCase))
        Finally
            Call New GGCGlobal().GGC.DisconnectDB()
            Call New GData.GDGlobal().GD.DisconnectDB()
            workstation.Dispose()
        End Try
    End Function

    Private Function Run(ByVal root As String, ByVal sqlServer As Boolean) As Integer
        ' GData.ini and DallaBex.ini as shipped, the model database (G7Path/ModelDB), no action pads.
        Dim bin As String = AppDomain.CurrentDomain.BaseDirectory
        For Each folder As String In {"ini", "LocalIni", "ModelDB", Path.Combine("Model", "ActionPad")}
            Directory.CreateDirectory(Path.Combine(root, folder))
        Next
        File.Copy(Path.Combine(bin, "DB", "GData.ini"), Path.Combine(root, "ini", "GData.ini"))
        File.Copy(Path.Combine(bin, "DallaBex.ini"), Path.Combine(root, "LocalIni", "DallaBex.ini"))
        File.Copy(Path.Combine(bin, "ModelDB", "DallaBex.mdb"), Path.Combine(root, "ModelDB", "DallaBex.mdb"))
        ' The database on the server is named like its schema, DallaBex (made from DallaBex.sql when missing).
        If sqlServer Then GDsn.MakeDsnSQLServer("DallaBex", "(local)", "DallaBex").Save(False)

        GBGlobal.GB.SetNoMsgBoxForError()
        Dim ggc As GDallaBex = New GGCGlobal().GGC
        If Not ggc.Init(False, "DallaBexExample") Then Return Fail("GGC.Init")
        Console.WriteLine("GGC.Init: " & If(sqlServer, "SQL Server DSN, MariaDB database DallaBex", "Access DSN, " & GDsn.GetDSN(ggc.DSN).AccessDBQ) & "; local copy " & GDsn.GetDSN(ggc.LocalDSN).AccessDBQ)
        Dim company As New GBString("1")

        ' Two customers, a family with the first as its head and the second as a member.
        Dim anna As GClient = NewClient("010000001", "Martin", "Anna")
        Dim leo As GClient = NewClient("010000002", "Martin", "Leo")
        If Not anna.AddNew(True) OrElse Not leo.AddNew(True) Then Return Fail("customers")
        ' A second customer of Anna's code: the table's key refuses it, and Anna is still found.
        Dim added As Boolean = NewClient(anna.Code.Value, "Other", "Anna").AddNew(True)
        Dim first As New GClient
        Console.WriteLine("Second customer " & anna.Code.Value & ", AddNew: " & added & If(added, "", " (" & GBGlobal.GB.Error.ToString() & ")") & "; found: " & ggc.FindClient(company, anna.Code, first) & " " & first.Name.Value & " " & first.SurName.Value)
        Dim family As New GFamily
        family.CompanyCode.Value = "1" : family.Code.Value = "010000001" : family.Label.Value = "Martin"
        If Not family.AddNew(True) Then Return Fail("family")
        For Each client As GClient In {anna, leo}
            Dim member As New GMember
            member.CompanyCode.Value = "1" : member.Family_Code.Value = family.Code.Value : member.Client_Code.Value = client.Code.Value
            member.FamilyChef.Value = client Is anna
            If Not member.AddNew(True) Then Return Fail("member " & client.Code.Value)
        Next
        Dim head As New GClient
        ggc.FindOneFamilyChef(company, family.Code, head)
        Console.WriteLine("Family " & family.Code.Value & ": head " & head.Code.Value & " " & head.SurName.Value & ", Leo is head: " & ggc.IsFamilyChef(company, family.Code, leo.Code))

        ' A card each, and a miles credit for Anna.
        For Each card As String() In {New String() {anna.Code.Value, "100200300400"}, New String() {leo.Code.Value, "100200300401"}}
            Dim badge As New GBadgeHisto
            badge.CompanyCode.Value = "1" : badge.Client_Code.Value = card(0) : badge.NumBadge.Value = card(1)
            badge.Valid.Value = True : badge.DeliveryDate.Value = Today : badge.EndValidityDate.Value = Today.AddYears(1)
            If Not badge.AddNew(True) Then Return Fail("card " & card(1))
        Next
        Dim cashier As New GData.GCashier
        cashier.CompanyCode.Value = "1" : cashier.Code.Value = "ANNA"
        If Not New GMileHisto(anna, cashier, "Welcome miles", 150).Add(True) Then Return Fail("miles")
        Console.WriteLine("Miles of " & anna.Code.Value & ": " & anna.GetMilesAmount())

        ' An order with two lines, its total from the lines, and a payment order.
        Dim order As New GOrder
        order.CompanyCode.Value = "1" : order.Code.Value = "010000001" : order.Client_Code.Value = anna.Code.Value
        order.OrderDate.Value = Today : order.ExpectedSaleDate.Value = Today.AddDays(3)
        If Not order.AddNew(True) Then Return Fail("order")
        For Each line As Object() In {New Object() {"Adult day pass", 2, 45.0}, New Object() {"Child day pass", 1, 30.0}}
            Dim sale As New GSOOrder
            sale.CompanyCode.Value = "1" : sale.InternalRef = GBGlobal.GB.InternalRef()
            sale.OrderCompanyCode.Value = "1" : sale.Order_Code.Value = order.Code.Value
            sale.ClientCompanyCode.Value = "1" : sale.Client_Code.Value = anna.Code.Value
            sale.TicketLabel.Value = line(0) : sale.Quantity = line(1) : sale.TicketPrice.Value = line(2) : sale.Amount.Value = line(1) * line(2)
            sale.EndValidityDate.Value = Today.AddDays(3)
            If Not sale.AddNew(True) Then Return Fail("order line")
        Next
        Dim total As New GBDouble
        If Not order.CalculateTotalAmount(total) Then Return Fail("CalculateTotalAmount")
        order.TotalAmount.Value = total.Value
        If Not order.Update(True) Then Return Fail("order update")
        Dim payment As New GPaymentOrder
        payment.CompanyCode.Value = "1" : payment.Code.Value = "010000001" : payment.Client_Code.Value = anna.Code.Value
        payment.Amount.Value = 50 : payment.PaymentDate.Value = Today
        If Not payment.AddNew(True) Then Return Fail("payment order")

        ' A customer by name and by card serial number; Leo's card blocked.
        Using mdb As New GMDB
            mdb.Init(ggc.DSN)
            For Each found As GClient In ggc.FindAllClientPerNameSurnameBirthdateMail("1", "Martin", "Leo", Nothing, "", mdb)
                Console.WriteLine("Found by name Martin Leo: " & found.Code.Value)
            Next
        End Using
        Dim owner As New GBString
        ggc.FindClientFromSerialNumber(company, New GBString("100200300400"), owner, True)
        Console.WriteLine("Card 100200300400 belongs to " & owner.Value)
        If Not ggc.BadgeBlocked(company, New GBString("100200300401"), New GBDate(Today), New GBString("LOST"), New GBBoolean(True), True) Then Return Fail("BadgeBlocked")
        Dim blocked As New GBadgeHisto
        Console.WriteLine("Card 100200300401 blocked: " & ggc.FindLastBadgeHistoBlocked(company, leo.Code, blocked) & " (" & blocked.Cause_ListCode.Value & ")" & ", still valid: " & ggc.FindBadgeHistoFromSerialNumber(company, New GBString("100200300401"), True, New GBadgeHisto))

        ' Totals and balance.
        Dim orderTotal As New GBDouble, paymentTotal As New GBDouble
        ggc.GetOrderTotal(anna, False, orderTotal)
        ggc.GetPaymentTotal(anna, False, paymentTotal)
        Dim balance As GBDouble = ggc.CalculateSaleBalance(anna, DallaBex.GDeclaration.EOrderWorkTable.EOWTCurrent, New GBDate(Today.AddDays(7)))
        Console.WriteLine("Order total " & orderTotal.Value & ", payment total " & paymentTotal.Value & ", sale balance " & balance.Value)

        ' Offline: a customer created in the local database comes back to the server.
        If Not ggc.CommuteToLocal(company, Nothing) Then Return Fail("CommuteToLocal")
        Console.WriteLine("Commuted to the local database: " & ggc.IsLocalDB())
        If Not NewClient("990000001", "Offline", "Eva").AddNew(True) Then Return Fail("offline customer")
        If Not ggc.CommuteFromLocal(company, Nothing) Then Return Fail("CommuteFromLocal")
        Dim back As New GClient
        Console.WriteLine("Back on the server (local: " & ggc.IsLocalDB() & "), offline customer there: " & ggc.FindClient(company, New GBString("990000001"), back) & " " & back.Name.Value & " " & back.SurName.Value)

        ' A customer without the mandatory name is refused.
        Dim nameless As GClient = NewClient("010000003", "", "Nobody")
        Dim refused As Boolean = Not nameless.AddNew(True)
        Console.WriteLine("Customer without a name refused: " & refused & " (" & GBGlobal.GB.Error.ToString() & ")")
        Return If(refused, 0, 1)
    End Function

    Private Function NewClient(ByVal code As String, ByVal name As String, ByVal surname As String) As GClient
        Dim client As New GClient
        client.CompanyCode.Value = "1" : client.Code.Value = code : client.Name.Value = name : client.SurName.Value = surname
        Return client
    End Function

    Private Function Fail(ByVal what As String) As Integer
        Console.WriteLine(what & " failed: " & GBGlobal.GB.Error.ToString())
        Return 1
    End Function
End Module
