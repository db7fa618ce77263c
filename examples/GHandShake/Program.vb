' Example of the HS2 handshake client: builds a request with a permission inquiry and a blacklist
' record, sends it by socket and then through the shared folder, and prints each answer. It runs on
' a workstation of its own (the suite's folders point at a folder in the temporary folder, with
' GHandshake.ini as shipped, and are restored at the end); the [HS2] settings come from the ini
' given (HS2.ini by default), which the stand-in server reads too.
Imports Microsoft.Win32

Module Program
    Private Const General As String = ".Default\Software\IXNOREL\GENERAL"
    ' A keycard with a V4150 chip (chip id 3) and its serial number, and one of its permissions.
    Private Const Card As String = "3-0012345678"
    Private Const Permission As String = "1-12-345"

    Function Main(ByVal args As String()) As Integer
        Dim ini As String = Path.GetFullPath(If(args.Length > 0, args(0), Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "HS2.ini")))
        Dim root As String = Path.Combine(Path.GetTempPath(), "ghandshake-example")
        Directory.CreateDirectory(Path.Combine(root, "LocalIni"))
        File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "GHandshake.ini"), Path.Combine(root, "LocalIni", "GHandshake.ini"), True)
        Dim saved As New Dictionary(Of String, Object)
        Using key As RegistryKey = Registry.Users.CreateSubKey(General)
            For Each name As String In {"G7Path", "GPath", "GLocalPath"}
                saved(name) = key.GetValue(name)
                key.SetValue(name, root)
            Next
        End Using
        Try
            Return Run(ini, root)
        Finally
            Using key As RegistryKey = Registry.Users.CreateSubKey(General)
                For Each name As String In saved.Keys
                    If saved(name) Is Nothing Then key.DeleteValue(name, False) Else key.SetValue(name, saved(name))
                Next
            End Using
        End Try
    End Function

    Private Function Run(ByVal ini As String, ByVal root As String) As Integer
        Console.WriteLine("GGHandShake.Init: {0} (read timeout {1} ms)", GGHandShake.Init(), SocketReadTimeOut)

        Dim socketConfig As New GBasic.GConfig(ini)
        Dim bySocket As GResponseView = MakeRequest(socketConfig, 1).Send(socketConfig)
        Show("socket", bySocket)

        ' The same settings, sent through the folder instead (a copy of the ini with TransmitType 1).
        Dim folderIni As String = Path.Combine(root, "HS2-folder.ini")
        File.Copy(ini, folderIni, True)
        Dim folderConfig As New GBasic.GConfig(folderIni)
        folderConfig.WriteString("HS2", "TransmitType", CStr(CInt(EACHS2TransmitType.EACHS2TTDirectory)))
        Dim byFolder As GResponseView = MakeRequest(folderConfig, 2).Send(folderConfig)
        Show("folder", byFolder)

        Return If(bySocket.Status = GResponseView.StatusEnum.Success AndAlso byFolder.Status = GResponseView.StatusEnum.Success, 0, 1)
    End Function

    Private Function MakeRequest(ByVal config As GBasic.GConfig, ByVal trame As Integer) As GRequest
        Dim request As New GRequest(config.HS2IssuerID, config.HS2ReceiverID, trame)
        Dim coding As EACHS2Coding = MakeCoding(Card)
        Dim utid As String = MakeUTID(Card)

        Dim blocking As New GBlackListRecord With {.Action = EACHS2Action.EACHS2AInsert, .UPID = Permission,
            .BlockingType = EACHS2BlockingType.EACHS2BTPermissionBlocking, .BlockingReason = EACHS2BlockingReason.EACHS2BRTicketWasLost}
        blocking.SetCodingAndUTID(coding, utid)
        request.AddBlacklistRecord(blocking)
        request.AddInquiryPermissions(coding, utid)
        Return request
    End Function

    Private Sub Show(ByVal via As String, ByVal response As GResponseView)
        Console.WriteLine("{0}: {1} ({2} ms)", via, response.Status, response.ElapsedMilliSeconds)
        If response.GBError IsNot Nothing Then Console.WriteLine("  error: {0}", response.GBError.message.Message)
        If response.HSHAnswer Is Nothing Then Return

        Dim inquiry As GInquiry = response.HSHAnswer.GetFirstInquiry
        Do While inquiry IsNot Nothing
            Console.WriteLine("  {0} (coding {1})", inquiry, inquiry.Coding)
            Dim ticket As GTicket = inquiry.GetFirstTicket
            Do While ticket IsNot Nothing
                Console.WriteLine("    ticket {0}: {1}", ticket.UTID, ticket.DataCarrierStatus)
                Dim p As GPermission = ticket.GetFirstPermission
                Do While p IsNot Nothing
                    Console.WriteLine("      permission {0}: cash desk {1}, ticket {2}, blocked {3}", p.UPId, p.GetG7CashDeskCode, p.GetG7TicketId, p.IsBlocked)
                    p = ticket.GetNextPermission
                Loop
                ticket = inquiry.GetNextTicket
            Loop
            inquiry = response.HSHAnswer.GetNextInquiry
        Loop
        For Each e As GHandShake.GError In response.HSHAnswer.Errors
            Console.WriteLine("  error {0} {1}: {2}", e.TType, CInt(e.Number), e.Description)
        Next
    End Sub
End Module
