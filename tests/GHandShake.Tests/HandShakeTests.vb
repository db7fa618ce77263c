Imports System.Net
Imports System.Net.Sockets
Imports System.Threading.Tasks
Imports GDevice.GDeclaration

''' <summary>
''' The HS2 client as a program joins it: requests built with GRequest and sent with Send, by socket
''' and through the folder, to the stand-in server (started here on a free 127.0.0.1 port).
''' </summary>
Public Class HandShakeTests
    Implements IDisposable

    ''' <summary>
    ''' Chip id 3 followed by a ten-digit serial, with no check digit; MakeUTID adds one.
    ''' </summary>
    Private Const Card As String = "3-0012345678"

    Private Shared Function FreePort() As Integer
        ' Port 0 lets the operating system pick a free port. The listener is stopped again at once
        ' so the server can bind that port.
        Dim listener As New TcpListener(IPAddress.Loopback, 0)
        listener.Start()
        FreePort = CType(listener.LocalEndpoint, IPEndPoint).Port
        listener.Stop()
    End Function

    ''' <summary>The folders and files a test made in the temporary folder; Dispose removes them.</summary>
    Private ReadOnly made As New List(Of String)

    ''' <summary>An ini with the [HS2] settings that Send and the stand-in read.</summary>
    Private Function Settings(ByVal transmitType As EACHS2TransmitType) As GBasic.GConfig
        ' Each call makes a new folder and records it in made, so Dispose removes it.
        Dim root As String = Path.Combine(Path.GetTempPath(), "hs2test" & Guid.NewGuid().ToString("N").Substring(0, 8))
        Directory.CreateDirectory(root)
        made.Add(root)
        ' TransmitType is written as the enum's integer value. Directory is the exchange folder
        ' used when transmitting through the folder.
        File.WriteAllText(Path.Combine(root, "GHandShake.ini"), String.Join(vbCrLf, {"[HS2]", "TransmitType=" & CInt(transmitType),
            "ServerName=127.0.0.1", "ServerPort=" & FreePort(), "Directory=" & Path.Combine(root, "Exchange"), "IssuerID=1", "ReceiverID=2"}))
        ' The server gets config.Filename, so the client and the server read the same ini.
        Return New GBasic.GConfig(Path.Combine(root, "GHandShake.ini"))
    End Function

    ''' <summary>
    ''' The server started by the last Send call, or Nothing if Send was never called.
    ''' </summary>
    Private server As HS2Server.StandInServer

    ''' <summary>Starts the stand-in on the settings, sends the request; Dispose stops the stand-in.</summary>
    Private Function Send(ByVal request As GRequest, ByVal config As GBasic.GConfig) As GResponseView
        ' The server is started before the request goes out, so it is already listening or
        ' watching the folder when the request arrives.
        server = New HS2Server.StandInServer(config.Filename)
        server.Start()
        Return request.Send(config, 5000)
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The null-conditional call covers tests that never start a server.
        server?.Stop()
        For Each p As String In made
            ' made holds both folders (from Settings) and single files (the temp files), so both
            ' cases are handled.
            If Directory.Exists(p) Then Directory.Delete(p, True) Else File.Delete(p)
        Next
    End Sub

    <Fact>
    Public Sub RequestSurvivesSaveThenLoad()
        Dim request As New GRequest(1, 2, 7)
        request.AddInquiryPermissions(MakeCoding(Card), MakeUTID(Card), EACHS2InquiryOption.EACHS2IOSuppressRawData, EACHS2InquiryPermissionStatus.Valid)
        request.AddInquiryTransactions(MakeCoding(Card), MakeUTID(Card), , New GBasic.GBDate(#12/1/2026 8:00:00 AM#), New GBasic.GBDate(#12/2/2026#), "1-12-345")
        request.AddTSProperty(EACHS2Action.EACHS2AInsert, "Product", "SKI1", "Day pass")
        Dim blocking As New GBlackListRecord With {.Action = EACHS2Action.EACHS2ADelete, .BlockingType = EACHS2BlockingType.EACHS2BTPermissionBlocking,
                                                   .BlockingReason = EACHS2BlockingReason.EACHS2BRTicketWasStolen, .UPID = "1-12-345"}
        blocking.SetCodingAndUTID(MakeCoding(Card), MakeUTID(Card))
        request.AddBlacklistRecord(blocking)

        ' GetTempFileName creates empty files; they are tracked in made so Dispose deletes them.
        Dim first As String = Path.GetTempFileName(), second As String = Path.GetTempFileName()
        made.AddRange({first, second})
        Assert.True(request.Save(first))
        Dim loaded As GRequest = GRequest.Load(first)
        Assert.NotNull(loaded)
        Assert.True(loaded.Save(second))
        ' Save, Load, then Save again gives identical text, which shows that loading keeps
        ' everything Save writes.
        Assert.Equal(File.ReadAllText(first), File.ReadAllText(second))
        ' Dates are written in ISO form, without a time zone offset.
        Assert.Contains("From=""2026-12-01T08:00:00""", File.ReadAllText(second))
        ' The enum is written as its numeric value.
        Assert.Contains("<BlockingReason>1</BlockingReason>", File.ReadAllText(second))
    End Sub

    ''' <summary>
    ''' 12-byte big-endian header (magic 4098, telegram id, type 1, length) then the UTF-16LE text;
    ''' a server that closes the connection without answering gives an error, not an endless read.
    ''' </summary>
    <Fact>
    Public Sub SocketFrameHasTheProtocolHeader()
        ' The test itself listens on a free port, so it can capture the raw bytes the client
        ' sends.
        Dim listener As New TcpListener(IPAddress.Loopback, 0)
        listener.Start()
        Dim received As Task(Of Byte()) = Task.Run(Function()
                                                        Using client As TcpClient = listener.AcceptTcpClient(), stream As NetworkStream = client.GetStream()
                                                            ' 12 header bytes plus 8 bytes of text: "<a/>" is 4
                                                            ' characters at 2 bytes each in UTF-16LE.
                                                            Dim frame(12 + 8 - 1) As Byte, done As Integer = 0
                                                            ' A single Read may return fewer bytes than asked
                                                            ' for, so reading repeats until the frame is full.
                                                            Do While done < frame.Length
                                                                done += stream.Read(frame, done, frame.Length - done)
                                                            Loop
                                                            ' Leaving the Using block closes the connection
                                                            ' without any answer, which is the case the client
                                                            ' must report as an error.
                                                            Return frame
                                                        End Using
                                                    End Function)
        Dim answer As String = Nothing, err As GBasic.GError = Nothing
        ' SendAndReceive runs on its own task, so a read that never ends shows up as a failed Wait
        ' instead of a hung test.
        Dim sending As Task(Of Boolean) = Task.Run(Function() New GSocket().SendAndReceive("127.0.0.1", CType(listener.LocalEndpoint, IPEndPoint).Port, "<a/>", answer, err, 5000))
        ' 10000 leaves room beyond the 5000 passed to SendAndReceive.
        Assert.True(sending.Wait(10000), "the read never ends")
        listener.Stop()

        Dim f As Byte() = received.Result
        Assert.Equal(New Byte() {&H10, &H2}, f.Take(2).ToArray())
        ' The telegram id is big-endian, so its four bytes are reversed before BitConverter reads
        ' them as little-endian.
        Assert.True(BitConverter.ToInt32(f.Skip(2).Take(4).Reverse().ToArray(), 0) > 0)
        ' Bytes 0 1 are the type; the four length bytes 0 0 0 8 give the text length in bytes, not
        ' characters.
        Assert.Equal(New Byte() {0, 1, 0, 0, 0, 8}, f.Skip(6).Take(6).ToArray())
        Assert.Equal("<a/>", Text.Encoding.Unicode.GetString(f, 12, 8))
        Assert.False(sending.Result)
        Assert.Contains("connection closed", err.message.Message)
    End Sub

    <Fact>
    Public Sub AnswerWithErrorsGivesErrorsInResponse()
        ' This test sends through the exchange folder, not by socket.
        Dim config As GBasic.GConfig = Settings(EACHS2TransmitType.EACHS2TTDirectory)
        Dim request As New GRequest(1, 2, 3)
        request.AddInquiryPermissions(MakeCoding(Card), MakeUTID(Card))

        Dim response As GResponseView = Send(request, config)

        ' No ticket was whitelisted, so the server answers the inquiry with an error.
        Assert.Equal(GResponseView.StatusEnum.ErrorsInResponse, response.Status)
        Dim errors As GHandShake.GError() = response.HSHAnswer.Errors
        Assert.Single(errors)
        Assert.Equal("No ticket " & MakeUTID(Card), errors(0).Description)
        ' GBError carries the first answer error's description and number.
        Assert.Equal(errors(0).Description, response.GBError.message.Message)
        Assert.Equal(CInt(errors(0).Number), response.GBError.ErrNumber)
        ' When the exchange ends, the folder holds neither the request file nor the answer file.
        Assert.Empty(Directory.GetFiles(config.HS2Directory.Value))
    End Sub

    <Fact>
    Public Sub MakeCodingAndUTIDOfKnownInputs()
        Assert.Equal(EACHS2Coding.EACHS2CRadioFrequencyRF_ChipV4150Keycard, MakeCoding(Card))
        Assert.Equal(EACHS2Coding.EACHS2CRadioFrequencyGemC240_Technology, MakeCoding(EChipType.GEM_C240))
        Assert.Equal(EACHS2Coding.EACHS2CNoCoding, MakeCoding("x-0012345678"))
        ' The check digit 6 is appended to the card number.
        Assert.Equal("3-0012345678-6", MakeUTID(Card))
        Assert.Equal(MakeUTID(Card), MakeUTID(EChipType.eRF_ChipV4150Keycard, "0012345678"))
        ' The first number padded to 3 digits and the second padded to 7 make the serial: 012 and
        ' 0000345 give 0120000345. Chip id 1 and the check digit 4 are added around it.
        Assert.Equal("1-0120000345-4", MakeUTIDBarCode(12, 345))
        Assert.Equal("0120000345", MakeSerialNumberBarCode("1-0120000345-4"))
        ' This mode is global, so Finally switches it back even if an assertion fails, and later
        ' tests are not affected.
        SetUTIDModeSerialNumberOnly(True)
        Try
            ' In this mode the UTID is the bare serial, without the chip id or the check digit.
            Assert.Equal("0012345678", MakeUTID("3-0012345678-6"))
            Assert.Equal("0120000345", MakeUTIDBarCode(12, 345))
        Finally
            SetUTIDModeSerialNumberOnly(False)
        End Try
    End Sub

    ''' <summary>A whitelisted permission, asked back from the server by socket, read with GetG7*.</summary>
    <Fact>
    Public Sub PermissionGivesItsG7Values()
        Dim config As GBasic.GConfig = Settings(EACHS2TransmitType.EACHS2TTSocket)
        ' The parts of UPId come back later: 12 as the cash desk code and 345 as the ticket id.
        Dim permission As New GPermission With {.UPId = "7-12-345"}
        permission.AddTSProperty(New GTSProperty("Product", "SKI1"))
        permission.AddTSProperty(New GTSProperty("Price_Group", "ADULT"))
        ' _NONE_ is read back as an empty code, while the getter still returns True.
        permission.AddTSProperty(New GTSProperty("B2B_Customer", "_NONE_"))
        permission.AddTSProperty(New GTSProperty("B2C_Customer", "C42"))
        permission.AddTSProperty(New GTSProperty("Additional_Attribute-Color", "red"))
        Dim validity As New GTSProperty("VALIDITY", "V")
        validity.From.Value = #12/20/2026 8:00:00 AM#
        validity.TTo.Value = #12/27/2026 5:00:00 PM#
        permission.AddTSProperty(validity)
        Dim record As New GWhiteListRecord With {.Action = EACHS2Action.EACHS2AInsert}
        ' The coding and the UTID are both derived from the card number.
        record.SetCodingAndUTID(Card)
        record.AddPermission(permission)
        Dim request As New GRequest(1, 2, 4)
        request.AddWhitelistRecord(record)
        ' The permission is whitelisted and then asked for in the same request, so the server's
        ' answer contains it.
        request.AddInquiryPermissions(MakeCoding(Card), MakeUTID(Card))

        Dim response As GResponseView = Send(request, config)

        Assert.Equal(GResponseView.StatusEnum.Success, response.Status)
        Dim answered As GPermission = response.HSHAnswer.GetInquiry(EACHS2InquiryType.EACHS2ITPermissions).GetFirstTicket().GetFirstPermission()
        Dim code As String = Nothing, from As Date, until As Date
        Assert.Equal("SKI1", answered.GetG7TicketCode())
        Assert.Equal("ADULT", answered.GetG7PriceGroupCode())
        Assert.True(answered.GetG7ContractCustomerCode(code))
        Assert.Equal("", code)
        Assert.True(answered.GetG7B2CCustomerCode(code))
        Assert.Equal("C42", code)
        Assert.True(answered.GetG7Validity(from, until))
        Assert.Equal(#12/27/2026 5:00:00 PM#, until)
        ' The Additional_Attribute- prefix is stripped from the property name, leaving the code
        ' Color.
        Assert.Equal("Color", answered.GetMoreInfoProperties("SKI")(0).Code)
        Assert.Equal(345, answered.GetG7TicketId())
        Assert.Equal("12", answered.GetG7CashDeskCode())
        ' The server is still running here, so IsAlive on its port succeeds.
        Assert.Equal(GResponseView.StatusEnum.Success, IsAlive("127.0.0.1", config.HS2ServerPort).Status)
    End Sub

    ''' <summary>A credit value the answer leaves out is unknown (-1), not 0.</summary>
    <Fact>
    Public Sub MissingCreditValuesReadAsUnknown()
        Dim node As New GBasic.GBXMLNode
        ' Points gives only Purchased, Days gives only Used, and Time gives neither.
        Assert.True(node.ConvertFromXMLString("<Permission><UPID>1-2-3</UPID><Points Purchased=""5""/><Days Used=""1""/><Time/></Permission>"))
        Dim permission As New GPermission
        Assert.True(permission.ConvertFromXMLNode(node))
        Assert.Equal(-1, permission.Points.Used)
        Assert.Equal(-1, permission.Days.Purchased)
        Assert.Equal(-1, permission.Time.Used)
    End Sub

    ''' <summary>A node written without its optional parts (an empty text, name or receiver, no inquiry error) converts back.</summary>
    <Fact>
    Public Sub NodesWithoutOptionalPartsConvertBothWays()
        ' Each object is written with only its required fields set and then read back.
        Assert.True(New GInquiryError().ConvertFromXMLNode(New GInquiryError With {.No = 3}.ConvertToXMLNode()))
        Assert.True(New GLocation().ConvertFromXMLNode(New GLocation With {.Id = 4}.ConvertToXMLNode()))
        Assert.True(New GHeader().ConvertFromXMLNode(New GHeader With {.Version = "1", .Issuer = "1"}.ConvertToXMLNode()))
        ' A permission with no InquiryError must still produce a node.
        Assert.NotNull(New GPermission With {.UPId = "1-2-3", .InquiryError = Nothing}.ConvertToXMLNode())
    End Sub

    <Fact>
    Public Sub NothingListeningGivesTransmissionError()
        Dim config As GBasic.GConfig = Settings(EACHS2TransmitType.EACHS2TTSocket)
        Dim request As New GRequest(1, 2)
        request.AddInquiryCounter(EACHS2InquiryOption.EACHS2IOAll)

        ' No server was started, so nothing listens on the port that FreePort picked.
        Dim response As GResponseView = request.Send(config, 2000)

        Assert.Equal(GResponseView.StatusEnum.TransmissionError, response.Status)
        Assert.NotNull(response.GBError)
        Assert.Null(response.HSHAnswer)
        ' IsAlive fails the same way when nothing is listening.
        Assert.Equal(GResponseView.StatusEnum.TransmissionError, IsAlive("127.0.0.1", config.HS2ServerPort).Status)
    End Sub
End Class
