Imports System.Net
Imports Microsoft.Win32
Imports GWSDTAExample

''' <summary>
''' The service served as the README serves it (GWSDTAHost, a copy of bin/GWSDTA/Debug with
''' soapTrace on), on the example's workstation (GWSDTAWorkstation) in a folder of its own; the
''' shared registry's folders, version and DSNs are put aside and restored.
''' </summary>
Public Class ServiceFixture
    Implements IDisposable

    Private Const Suite As String = ".Default\Software\IXNOREL\"
    ''' <summary>
    ''' Eight hex digits of a fresh GUID give each fixture instance its own folder, so separate runs
    ''' never share logs or site files; Dispose deletes the folder recursively.
    ''' </summary>
    Public ReadOnly Root As String = Path.Combine(Path.GetTempPath(), "gwsdtatest" & Guid.NewGuid().ToString("N").Substring(0, 8))
    Public ReadOnly Url As String
    Private ReadOnly _listener As HttpListener
    ''' <summary>
    ''' Keys are "subkey\value" names as listed in the constructor; a stored Nothing means the value
    ''' was absent, which Dispose turns into a delete rather than a write.
    ''' </summary>
    Private ReadOnly _saved As New Dictionary(Of String, Object)
    ''' <summary>
    ''' Holds only the DSNs that already existed under the workstation's names, so Dispose can save
    ''' them back after removing the test ones.
    ''' </summary>
    Private ReadOnly _savedDsns As New List(Of GDsn)

    Public Sub New()
        ' Each name is split with Path.GetDirectoryName and Path.GetFileName: "GENERAL\G7Path"
        ' opens the suite's GENERAL subkey and reads G7Path. CreateSubKey opens or creates the
        ' key, so a missing key reads as Nothing instead of failing. These reads come before
        ' Setup, so the recorded values are the ones from before the fixture ran.
        For Each name As String In {"GENERAL\G7Path", "GENERAL\GPath", "GENERAL\GLocalPath", "Installation\Version"}
            _saved(name) = Registry.Users.CreateSubKey(Suite & Path.GetDirectoryName(name)).GetValue(Path.GetFileName(name))
        Next
        ' These DSNs are only recorded here, not deleted; Dispose deletes whatever exists under
        ' these names and then re-saves the recorded copies.
        For Each name As String In GWSDTAWorkstation.Dsns
            Dim saved As GDsn = GDsn.GetDSN(name)
            If saved IsNot Nothing Then _savedDsns.Add(saved)
        Next
        GWSDTAWorkstation.Setup(Root)
        ' CopySite returns the folder the site was copied to; its web.config is edited before the
        ' host starts on it.
        Dim site As String = GWSDTAWorkstation.CopySite(Root)
        Dim config As String = Path.Combine(site, "web.config")
        ' A plain text replace of the exact attribute pair. If the file spells it any other way,
        ' nothing changes and no trace is written, so SoapTraceMasksThePassword would fail.
        IO.File.WriteAllText(config, IO.File.ReadAllText(config).Replace("""soapTrace"" value=""false""", """soapTrace"" value=""true"""))
        ' The port comes from a separate TcpListener that has already been stopped, so the host
        ' binds a number that was free a moment earlier.
        Dim port As Integer = FreePort()
        _listener = GWSDTAHost.Start(site, port)
        Url = "http://127.0.0.1:" & port & "/ContractorService.asmx"
    End Sub

    ''' <summary>
    ''' Binding to port 0 lets the OS pick an unused port, which LocalEndpoint then reports.
    ''' Assigning to FreePort sets the return value, and the listener is stopped afterwards so that
    ''' number can be bound again.
    ''' </summary>
    Public Shared Function FreePort() As Integer
        Dim free As New Sockets.TcpListener(IPAddress.Loopback, 0)
        free.Start()
        FreePort = CType(free.LocalEndpoint, IPEndPoint).Port
        free.Stop()
    End Function

    ''' <summary>Calls the web method with the body's elements, as WEB with that password (no header with Nothing); the SOAP answer.</summary>
    Public Function Soap(ByVal Method As String, ByVal Body As String, Optional ByVal Password As String = "web-secret") As String
        ' With Password Nothing the header is left out entirely, which the GetVersion and refusal
        ' tests depend on. Otherwise the contractor, client and user are fixed and the password is
        ' inserted as-is.
        Dim header As String = If(Password Is Nothing, "", "<soap:Header><AuthenticationHeader xmlns=""http://www.torvozo.com/contractor/dtaservice/v9_1/contractorheader""><ContractorId>WEBSHOP</ContractorId><ClientId>1</ClientId><UserName>WEB</UserName><Password>" & Password & "</Password></AuthenticationHeader></soap:Header>")
        Using client As New WebClient
            client.Headers("Content-Type") = "text/xml; charset=utf-8"
            ' SOAP 1.1 needs the action quoted, hence the doubled quotes around the action
            ' namespace plus the method name.
            client.Headers("SOAPAction") = """http://www.torvozo.com/contractor/dtaservice/v9/contractorservice/" & Method & """"
            Try
                ' The body element is Method & "Request" in the messages namespace. Body is
                ' spliced in as raw XML, so callers must pass well-formed elements carrying their
                ' own namespaces.
                Return client.UploadString(Url, "<soap:Envelope xmlns:soap=""http://schemas.xmlsoap.org/soap/envelope/"" xmlns:xsi=""http://www.w3.org/2001/XMLSchema-instance"">" & header &
                    "<soap:Body><" & Method & "Request xmlns=""http://www.torvozo.com/contractor/dtaservice/v9/contractormessages"">" & Body & "</" & Method & "Request></soap:Body></soap:Envelope>")
            Catch ex As WebException When ex.Response IsNot Nothing
                ' A SOAP fault arrives with an HTTP error status, which WebClient raises as a
                ' WebException. Reading its response body lets tests assert on fault text such as
                ' "Login refused". Errors with no response, such as a refused connection, still
                ' propagate.
                Return New StreamReader(ex.Response.GetResponseStream()).ReadToEnd()
            End Try
        End Using
    End Function

    ''' <summary>
    ''' The host is stopped first. Registry values are restored next, then the test DSNs are
    ''' replaced by the recorded ones, and finally Root is deleted.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        GWSDTAHost.Stop(_listener)
        For Each name As String In _saved.Keys
            Using key As RegistryKey = Registry.Users.CreateSubKey(Suite & Path.GetDirectoryName(name))
                ' Passing False to DeleteValue makes an already missing value a no-op rather than
                ' an exception.
                If _saved(name) Is Nothing Then key.DeleteValue(Path.GetFileName(name), False) Else key.SetValue(Path.GetFileName(name), _saved(name))
            End Using
        Next
        For Each name As String In GWSDTAWorkstation.Dsns
            GDsn.GetDSN(name)?.Delete()
        Next
        For Each dsn As GDsn In _savedDsns
            dsn.Save(False)
        Next
        Directory.Delete(Root, True)
    End Sub
End Class

''' <summary>
''' IClassFixture gives every test in this class one shared ServiceFixture, meaning one host and one
''' site. Bookings, blocks and log lines therefore carry over between tests, which is why the block
''' tests unblock again before they end.
''' </summary>
Public Class ContractorServiceTests
    Implements IClassFixture(Of ServiceFixture)

    Private Const Sales As String = "http://www.torvozo.com/contractor/dtaservice/v9_1/sales"
    Private ReadOnly _service As ServiceFixture
    ''' <summary>
    ''' The keycard serial sits in the common namespace and is reused as the Identification content
    ''' in the permission and block calls.
    ''' </summary>
    Private Shared ReadOnly Keycard As String = "<SerialNumber xmlns=""http://www.torvozo.com/contractor/dtaservice/v9_1/common"">" & GWSDTAWorkstation.Keycard & "</SerialNumber>"

    Public Sub New(ByVal Service As ServiceFixture)
        _service = Service
    End Sub

    ''' <summary>Books the items (product id, quantity) as one order; the answer.</summary>
    Private Function Book(ByVal ParamArray Items()() As String) As String
        Dim lines As String = ""
        For i As Integer = 0 To Items.Length - 1
            lines &= "<OrderItem xsi:type=""TicketOrderItem""><Id>" & (i + 1) & "</Id><ProductId>" & Items(i)(0) & "</ProductId><PriceListId>STAND</PriceListId><Quantity>" & Items(i)(1) & "</Quantity></OrderItem>"
        Next
        ' All items go into one order with a fixed order id. The item elements use the sales
        ' namespace, while OrderInformationItem uses a different one.
        Return _service.Soap("BookOrders", "<OrderInformations><OrderInformationItem xmlns=""http://www.torvozo.com/contractor/dtaservice/v9/sales""><OrderID xmlns=""" & Sales & """>SHOP-1</OrderID><OrderItems xmlns=""" & Sales & """>" & lines & "</OrderItems></OrderInformationItem></OrderInformations>")
    End Function

    <Fact>
    Public Sub GetVersionNeedsNoHeader()
        ' Passing Nothing omits the authentication header, so this checks that GetVersion answers
        ' without a login.
        Assert.Contains(">12.3.0</Number>", _service.Soap("GetVersion", "", Nothing))
    End Sub

    <Fact>
    Public Sub CallWithoutHeaderOrWithWrongPasswordIsRefused()
        ' A missing header and a wrong password must give the same refusal text.
        Assert.Contains("Login refused", _service.Soap("GetProductCatalog", "", Nothing))
        Assert.Contains("Login refused", _service.Soap("GetProductCatalog", "", "wrong"))
    End Sub

    <Fact>
    Public Sub RefusalIsLoggedUnderItsOperation()
        Assert.Contains("Login refused", _service.Soap("GetContractorData", "", "wrong"))
        ' The service log under Root\Log is read after the call returns; its line must name the
        ' operation and the user ahead of the exception text.
        Assert.Contains(" GetContractorData WEB: Exception Login refused", IO.File.ReadAllText(Path.Combine(_service.Root, "Log", "GWSDTAService.log")))
    End Sub

    <Fact>
    Public Sub GetProductCatalogListsTicketsAndPrices()
        Dim catalog As String = _service.Soap("GetProductCatalog", "")
        Assert.Contains("<Text>Adult day pass</Text>", catalog)
        Assert.Contains("<Text>Child day pass</Text>", catalog)
        ' By default '.' does not match a newline, so the product id and an Amount element,
        ' whatever its attributes, must appear within the same line of the answer.
        Assert.Matches("<AdditionalProductItemOfId>SAJ</AdditionalProductItemOfId>.*<Amount[^>]*>45</Amount>", catalog)
        Assert.Matches("<AdditionalProductItemOfId>SCJ</AdditionalProductItemOfId>.*<Amount[^>]*>30</Amount>", catalog)
    End Sub

    <Fact>
    Public Sub BookOrdersBooksTwoItemsAndFailsAnUnknownProduct()
        Dim answer As String = Book({"SAJ", "2"}, {"SCJ", "1"}, {"NOPE", "1"})
        ' Two of the three items must succeed.
        Assert.Equal(2, Text.RegularExpressions.Regex.Matches(answer, "<SuccessfulFlag>true</SuccessfulFlag>").Count)
        Assert.Contains("<OrderItemID>3</OrderItemID><OrderError><ErrorCode xmlns=""http://www.torvozo.com/contractor/dtaservice/v9_1/common"">1</ErrorCode><ErrorMessage xmlns=""http://www.torvozo.com/contractor/dtaservice/v9_1/common"">Unknown product NOPE</ErrorMessage><SuccessfulFlag>false</SuccessfulFlag>", answer)
    End Sub

    <Fact>
    Public Sub CancelItemsCancelsABookedItem()
        ' Group 1 captures the first ReservationNumber in the booking answer, or an empty string
        ' if there is none.
        Dim reservation As String = Text.RegularExpressions.Regex.Match(Book({"SAJ", "1"}), "<ReservationNumber>([^<]*)<").Groups(1).Value
        Dim cancel As String = "<ItemIdentifiers><ItemIdentifier><ReservationNumber xmlns=""http://www.torvozo.com/contractor/dtaservice/v9_1/contractormessages"">" & reservation & "</ReservationNumber></ItemIdentifier></ItemIdentifiers>"
        Assert.Contains("<CancelationErrorList />", _service.Soap("CancelItems", cancel))
        ' Cancelling the same reservation a second time must report it as unknown, which shows the
        ' first cancel removed it.
        Assert.Contains("Unknown reservation " & reservation, _service.Soap("CancelItems", cancel))
    End Sub

    <Fact>
    Public Sub BlockedIdentificationShowsItsPermissionBlockedUntilUnblocked()
        Dim valid As String = "<Identification>" & Keycard & "</Identification><OnlyValidOnes>true</OnlyValidOnes>"
        ' Including the closing tag keeps a longer serial with the same prefix from matching.
        Dim permission As String = ">3-12-90-1</SerialNumber>"
        Assert.Contains(permission, _service.Soap("GetPermissions", valid))
        Assert.Contains("<IdentificationErrorList />", _service.Soap("BlockIdentifications", "<BlockIdentificationCallItems><BlockIdentificationCallItem><Identification xmlns=""http://www.torvozo.com/contractor/dtaservice/v9_1/contractormessages"">" & Keycard & "</Identification></BlockIdentificationCallItem></BlockIdentificationCallItems>"))
        Assert.DoesNotContain(permission, _service.Soap("GetPermissions", valid))
        ' With OnlyValidOnes false, the blocked permission is still listed; only the valid-ones
        ' filter drops it.
        Assert.Contains(permission, _service.Soap("GetPermissions", "<Identification>" & Keycard & "</Identification><OnlyValidOnes>false</OnlyValidOnes>"))
        ' The unblock request is shaped differently from the block request: a plain
        ' Identifications list in another namespace.
        Assert.Contains("<IdentificationErrorList />", _service.Soap("UnblockIdentifications", "<Identifications><Identification xmlns=""http://www.torvozo.com/contractor/dtaservice/v9/common"">" & Keycard & "</Identification></Identifications>"))
        Assert.Contains(permission, _service.Soap("GetPermissions", valid))
    End Sub

    ''' <summary>W370 with the HS2 handshake on (for this test only), to the stand-in holding the keycard and its permission.</summary>
    <Fact>
    Public Sub BlockedPermissionIsLeftOutOfTheValidOnesUntilUnblocked()
        Dim config As New GConfig(Path.Combine(_service.Root, "ini", "GSDControl.ini"))
        config.WriteString("HS2", "ServerPort", CStr(ServiceFixture.FreePort()))
        Dim server As HS2Server.StandInServer = GWSDTAWorkstation.StartHS2(_service.Root, False)
        Try
            Dim valid As String = "<Identification>" & Keycard & "</Identification><OnlyValidOnes>true</OnlyValidOnes>"
            ' The permission serial comes from the workstation rather than a literal, unlike the
            ' identification test.
            Dim permission As String = ">" & GWSDTAWorkstation.Permission & "</SerialNumber>"
            Assert.Contains(permission, _service.Soap("GetPermissions", valid))
            Assert.Contains("<PermissionErrorList />", _service.Soap("BlockPermissions", "<BlockPermissionCallItems><BlockPermissionCallItem xmlns=""http://www.torvozo.com/contractor/dtaservice/v9/permission""><PermissionSerialNumber xmlns=""http://www.torvozo.com/contractor/dtaservice/v9_1/permission"">" & GWSDTAWorkstation.Permission & "</PermissionSerialNumber></BlockPermissionCallItem></BlockPermissionCallItems>"))
            Assert.DoesNotContain(permission, _service.Soap("GetPermissions", valid))
            Assert.Contains("<PermissionErrorList />", _service.Soap("UnblockPermissions", "<PermissionSerialNumbers><PermissionSerialNumber xmlns=""http://www.torvozo.com/contractor/dtaservice/v9/permission"">" & GWSDTAWorkstation.Permission & "</PermissionSerialNumber></PermissionSerialNumbers>"))
            Assert.Contains(permission, _service.Soap("GetPermissions", valid))
        Finally
            server.Stop()
            ' Runs even when an assertion fails, so later tests in the shared fixture run with
            ' TransmitType 0 in the HS2 section.
            config.WriteString("HS2", "TransmitType", "0")
        End Try
    End Sub

    <Fact>
    Public Sub SoapTraceMasksThePassword()
        ' The answer is ignored; only the trace file matters here.
        _service.Soap("GetContractorData", "")
        ' GWSDTA.log is the SOAP trace that the fixture's web.config edit switched on.
        Dim trace As String = IO.File.ReadAllText(Path.Combine(_service.Root, "Log", "GWSDTA.log"))
        Assert.Contains("Recv - GetContractorData", trace)
        Assert.Contains("<Password>******</Password>", trace)
        ' The fixture's default password must not appear anywhere in the trace, not merely be
        ' masked in the Password element.
        Assert.DoesNotContain("web-secret", trace)
    End Sub
End Class
