' Stand-in for the access-control server of the HS2 handshake (an outside server that can't be
' had here). It listens on 127.0.0.1 on the port and watches the folder that the [HS2] section of
' the given ini names (the settings GRequest.Send reads: ServerPort, Directory), and answers each
' TSData request with an HSHData answer made from it. It holds, in memory, what the requests give
' it: TSProperties, whitelisted tickets with their permissions, and blockings (a permission's on
' the ticket that holds that permission). Each inquiry about
' a held ticket is answered with the ticket and its permissions (and their Blocked state); an
' inquiry, deletion or update about something it holds nothing for gets an Error in the answer.
Imports System.Net
Imports System.Net.Sockets
Imports System.Threading

Public Class StandInServer
    Private Const MagicWord As Integer = 4098

    Private Class HeldTicket
        Public Coding As EACHS2Coding
        Public Blocked As Boolean
        Public ReadOnly Permissions As New Dictionary(Of String, GPermission)
        Public ReadOnly BlockedPermissions As New HashSet(Of String)
    End Class

    Private ReadOnly mvarPort As Integer
    Private ReadOnly mvarDirectory As String
    Private mvarListener As TcpListener
    Private mvarStop As Boolean
    Private ReadOnly mvarThreads As New List(Of Thread)
    Private ReadOnly mvarLock As New Object
    Private ReadOnly mvarTickets As New Dictionary(Of String, HeldTicket)
    Private ReadOnly mvarProperties As New Dictionary(Of String, GTSProperty)
    Private ReadOnly mvarAnswered As New HashSet(Of String)

    ''' <summary>Where each request and its outcome is told; nowhere by default.</summary>
    Public Property Log As TextWriter = TextWriter.Null

    Public Sub New(ByVal IniFile As String)
        Dim config As New GConfig(IniFile)
        mvarPort = config.HS2ServerPort
        mvarDirectory = config.HS2Directory.Value
    End Sub

    Public ReadOnly Property Port As Integer
        Get
            Return mvarPort
        End Get
    End Property

    Public ReadOnly Property Folder As String
        Get
            Return mvarDirectory
        End Get
    End Property

    ''' <summary>Listens when a port is set, watches the folder when one is set.</summary>
    Public Sub Start()
        If mvarPort > 0 Then
            mvarListener = New TcpListener(IPAddress.Loopback, mvarPort)
            mvarListener.Start()
            Run(AddressOf ListenLoop)
        End If
        If mvarDirectory <> "" Then
            Directory.CreateDirectory(mvarDirectory)
            Run(AddressOf WatchLoop)
        End If
    End Sub

    Public Sub [Stop]()
        mvarStop = True
        If mvarListener IsNot Nothing Then mvarListener.Stop()
        For Each t As Thread In mvarThreads
            t.Join(2000)
        Next
    End Sub

    Private Sub Run(ByVal Loop_ As ThreadStart)
        Dim t As New Thread(Loop_) With {.IsBackground = True}
        mvarThreads.Add(t)
        t.Start()
    End Sub

#Region "Socket: one request and one answer per connection"
    Private Sub ListenLoop()
        Do Until mvarStop
            Dim client As TcpClient
            Try
                client = mvarListener.AcceptTcpClient()
            Catch ex As Exception When TypeOf ex Is SocketException OrElse TypeOf ex Is ObjectDisposedException
                Exit Do
            End Try
            Using client
                Try
                    Serve(client.GetStream())
                Catch ex As IOException
                    Tell("socket: " & ex.Message)
                End Try
            End Using
        Loop
    End Sub

    ''' <summary>
    ''' Frame: magic word (2 bytes), telegram id (4), type (2: 0 keep-alive, 1 data), payload
    ''' length (4), all big-endian, then the payload (UTF-16LE text for data).
    ''' </summary>
    Private Sub Serve(ByVal stream As NetworkStream)
        stream.ReadTimeout = 10000
        Dim header As Byte() = ReadExactly(stream, 12)
        If header Is Nothing OrElse GetNumber(header, 0, 2) <> MagicWord Then Return
        Dim payload As Byte() = ReadExactly(stream, GetNumber(header, 8, 4))
        If payload Is Nothing Then Return

        Dim reply As Byte() = payload
        If GetNumber(header, 6, 2) = 0 Then
            Tell("socket: keep-alive")
        Else
            reply = Text.Encoding.Unicode.GetBytes(Answer(Text.Encoding.Unicode.GetString(payload), "socket"))
        End If

        Dim frame(reply.Length + 12 - 1) As Byte
        Array.Copy(header, frame, 8)
        SetNumber(frame, 8, 4, reply.Length)
        Array.Copy(reply, 0, frame, 12, reply.Length)
        stream.Write(frame, 0, frame.Length)
    End Sub

    Private Shared Function ReadExactly(ByVal stream As NetworkStream, ByVal count As Integer) As Byte()
        If count < 0 Then Return Nothing
        Dim data(count - 1) As Byte
        Dim done As Integer = 0
        Do While done < count
            Dim n As Integer = stream.Read(data, done, count - done)
            If n = 0 Then Return Nothing
            done += n
        Loop
        Return data
    End Function

    Private Shared Function GetNumber(ByVal data As Byte(), ByVal index As Integer, ByVal size As Integer) As Integer
        Dim value As Integer = 0
        For i As Integer = 0 To size - 1
            value = (value << 8) Or data(index + i)
        Next
        Return value
    End Function

    Private Shared Sub SetNumber(ByVal data As Byte(), ByVal index As Integer, ByVal size As Integer, ByVal value As Integer)
        For i As Integer = size - 1 To 0 Step -1
            data(index + i) = CByte(value And &HFF)
            value >>= 8
        Next
    End Sub
#End Region

#Region "Folder: <name>.txt is the request, <name>.err the answer"
    Private Sub WatchLoop()
        Do Until mvarStop
            Dim requests As String() = Directory.GetFiles(mvarDirectory, "*.txt")
            ' A name the client has deleted may come again (same id within the same second).
            mvarAnswered.IntersectWith(requests)
            For Each request As String In requests
                If mvarAnswered.Add(request) Then AnswerFile(request)
            Next
            Thread.Sleep(50)
        Loop
    End Sub

    Private Sub AnswerFile(ByVal request As String)
        Dim text As String
        Try
            text = File.ReadAllText(request)
        Catch ex As IOException
            mvarAnswered.Remove(request)
            Return
        End Try
        ' Written under another name first, so the client never loads half an answer.
        Dim answerFile As String = Path.ChangeExtension(request, ".err")
        File.WriteAllText(answerFile & ".part", Answer(text, "folder"))
        File.Move(answerFile & ".part", answerFile)
    End Sub
#End Region

#Region "Answer"
    ''' <summary>The HSHData answer (XML text) to a TSData request (XML text).</summary>
    Public Function Answer(ByVal RequestText As String, ByVal Via As String) As String
        SyncLock mvarLock
            Dim request As New GBXMLNode
            Dim data As New GTSData
            Dim reply As New GHSHData
            Dim inquiries As New List(Of GBXMLNode)

            If Not request.ConvertFromXMLString(RequestText) OrElse Not data.ConvertFromXMLNode(request) Then
                reply.Header.Issuer = "0"
                AddError(reply, EACHS2ErrorType.EACHS2ETCritical, EACHS2ErrorNumber.EACHS2ENSInvalidXMLRecord, "The request is not a TSData record")
                Tell(Via & ": unreadable request")
            Else
                With reply.Header
                    .Version = data.Header.Version
                    .Issuer = If(data.Header.Receiver = "", "0", data.Header.Receiver)
                    .Receiver = data.Header.Issuer
                    .Id = data.Header.Id
                End With
                TakeProperties(data, reply)
                TakeWhitelist(data, reply)
                TakeBlacklist(data, reply)
                AnswerInquiries(data, reply, inquiries)
                Tell(String.Format("{0}: request {1} from {2}: {3} properties, {4} whitelist, {5} blacklist, {6} inquiries -> {7} answered, {8} errors",
                                   Via, data.Header.Id, data.Header.Issuer, data.GetNumberOfTSProperty, data.GetNumberOfWhitelistRecord,
                                   data.GetNumberOfBlacklistRecord, data.GetNumberOfInquiry, inquiries.Count, reply.Errors.Length))
            End If

            Dim node As GBXMLNode = reply.ConvertToXMLNode()
            For Each inquiry As GBXMLNode In inquiries
                node.AddChild(inquiry)
            Next
            Return node.ConvertToXMLString()
        End SyncLock
    End Function

    Private Sub TakeProperties(ByVal data As GTSData, ByVal reply As GHSHData)
        Dim p As GTSProperty = data.GetFirstTSProperty
        Do While p IsNot Nothing
            Dim key As String = p.TType & "|" & p.Id
            Dim held As Boolean = mvarProperties.ContainsKey(key)
            Select Case p.Action
                Case EACHS2Action.EACHS2AInsert
                    If held Then
                        AddError(reply, EACHS2ErrorType.EACHS2ETWarning, EACHS2ErrorNumber.EACHS2ENWAlreadyExistingProperty, "Property " & key & " exists", p)
                    Else
                        mvarProperties(key) = p
                    End If
                Case EACHS2Action.EACHS2ADelete
                    If Not mvarProperties.Remove(key) Then AddError(reply, EACHS2ErrorType.EACHS2ETWarning, EACHS2ErrorNumber.EACHS2ENWNonExistingProperty, "No property " & key, p)
                Case Else
                    If held OrElse p.Action = EACHS2Action.EACHS2ANone Then
                        mvarProperties(key) = p
                    Else
                        AddError(reply, EACHS2ErrorType.EACHS2ETWarning, EACHS2ErrorNumber.EACHS2ENWNonExistingProperty, "No property " & key, p)
                    End If
            End Select
            p = data.GetNextTSProperty
        Loop
    End Sub

    Private Sub TakeWhitelist(ByVal data As GTSData, ByVal reply As GHSHData)
        Dim record As GWhiteListRecord = data.GetFirstWhitelistRecord
        Do While record IsNot Nothing
            If record.Action = EACHS2Action.EACHS2ADelete Then
                If Not mvarTickets.Remove(record.UTID) Then AddError(reply, EACHS2ErrorType.EACHS2ETError, EACHS2ErrorNumber.EACHS2ENEUnknownXMLElement, "No ticket " & record.UTID)
            Else
                Dim ticket As New HeldTicket With {.Coding = record.Coding}
                For Each permission As GPermission In record.Permissions
                    ticket.Permissions(permission.UPId) = permission
                Next
                mvarTickets(record.UTID) = ticket
            End If
            record = data.GetNextWhitelistRecord
        Loop
    End Sub

    ''' <summary>
    ''' A permission blocking goes to the held ticket that holds that permission (the access control
    ''' knows a permission by its id), whatever ticket the record names; any other, or one of a
    ''' permission held nowhere, to the record's ticket. A blocking of a ticket the server doesn't
    ''' hold yet makes it hold that ticket.
    ''' </summary>
    Private Sub TakeBlacklist(ByVal data As GTSData, ByVal reply As GHSHData)
        Dim record As GBlackListRecord = data.GetFirstBlacklistRecord
        Do While record IsNot Nothing
            Dim blocking As Boolean = record.Action <> EACHS2Action.EACHS2ADelete
            Dim ticket As HeldTicket = Nothing
            If record.BlockingType = EACHS2BlockingType.EACHS2BTPermissionBlocking Then ticket = mvarTickets.Values.FirstOrDefault(Function(t) t.Permissions.ContainsKey(record.UPID))
            If ticket Is Nothing AndAlso Not mvarTickets.TryGetValue(record.UTID, ticket) AndAlso blocking Then
                ticket = New HeldTicket With {.Coding = record.Coding}
                mvarTickets(record.UTID) = ticket
            End If

            If ticket Is Nothing Then
                AddError(reply, EACHS2ErrorType.EACHS2ETError, EACHS2ErrorNumber.EACHS2ENEUnknownXMLElement, "No ticket " & record.UTID)
            ElseIf record.BlockingType = EACHS2BlockingType.EACHS2BTDataCarrierBlocking Then
                ticket.Blocked = blocking
            ElseIf blocking Then
                If Not ticket.Permissions.ContainsKey(record.UPID) Then ticket.Permissions(record.UPID) = New GPermission With {.UPId = record.UPID}
                ticket.BlockedPermissions.Add(record.UPID)
            ElseIf Not ticket.BlockedPermissions.Remove(record.UPID) Then
                AddError(reply, EACHS2ErrorType.EACHS2ETError, EACHS2ErrorNumber.EACHS2ENEUnknownXMLElement, "No blocked permission " & record.UPID & " on " & record.UTID)
            End If
            record = data.GetNextBlacklistRecord
        Loop
    End Sub

    ''' <summary>
    ''' Each inquiry about a held ticket is answered with the ticket and its permissions (those the
    ''' inquiry names, or all); a ticket, permission or counters it doesn't hold give an Error.
    ''' </summary>
    Private Sub AnswerInquiries(ByVal data As GTSData, ByVal reply As GHSHData, ByVal inquiries As List(Of GBXMLNode))
        Dim inquiry As GInquiry = data.GetFirstInquiry
        Do While inquiry IsNot Nothing
            Dim ticket As HeldTicket = Nothing
            If inquiry.TType = EACHS2InquiryType.EACHS2ITCounter Then
                AddError(reply, EACHS2ErrorType.EACHS2ETError, EACHS2ErrorNumber.EACHS2ENEUnknownXMLElement, "No counters")
            ElseIf Not mvarTickets.TryGetValue(If(inquiry.UTID, ""), ticket) Then
                AddError(reply, EACHS2ErrorType.EACHS2ETError, EACHS2ErrorNumber.EACHS2ENEUnknownXMLElement, "No ticket " & inquiry.UTID)
            Else
                Dim asked As New List(Of String)
                Dim permission As GPermission = inquiry.GetFirstPermission
                Do While permission IsNot Nothing
                    If Not String.IsNullOrEmpty(permission.UPId) Then asked.Add(permission.UPId)
                    permission = inquiry.GetNextPermission
                Loop
                If asked.Count = 0 Then asked.AddRange(ticket.Permissions.Keys)

                Dim ticketNode As New GBXMLNode With {.Name = "Ticket"}
                ticketNode.AddAttribute(New GBXMLNode With {.Name = "Blocked", .Value = If(ticket.Blocked, "Yes", "No")})
                ticketNode.AddChild(New GBXMLNode With {.Name = "UTID", .Value = inquiry.UTID})
                ticketNode.AddChild(New GBXMLNode With {.Name = "Coding", .Value = CStr(CInt(ticket.Coding))})
                For Each upid As String In asked
                    If ticket.Permissions.TryGetValue(upid, permission) Then
                        Dim permissionNode As GBXMLNode = permission.ConvertToXMLNode()
                        permissionNode.AddAttribute(New GBXMLNode With {.Name = "Blocked", .Value = If(ticket.BlockedPermissions.Contains(upid), "Yes", "No")})
                        ticketNode.AddChild(permissionNode)
                    Else
                        AddError(reply, EACHS2ErrorType.EACHS2ETError, EACHS2ErrorNumber.EACHS2ENEUnknownXMLElement, "No permission " & upid & " on " & inquiry.UTID)
                    End If
                Next

                Dim answer As New GInquiry With {.TType = inquiry.TType, .OOption = inquiry.OOption, .UTID = inquiry.UTID, .Coding = ticket.Coding}
                Dim node As GBXMLNode = answer.ConvertToXMLNode()
                node.AddChild(ticketNode)
                inquiries.Add(node)
            End If
            inquiry = data.GetNextInquiry
        Loop
    End Sub

    Private Shared Sub AddError(ByVal reply As GHSHData, ByVal Type As EACHS2ErrorType, ByVal Number As EACHS2ErrorNumber, ByVal Description As String, Optional ByVal TSProperty As GTSProperty = Nothing)
        Dim err As New GHandShake.GError With {.TType = Type, .Number = Number, .Description = Description}
        If TSProperty IsNot Nothing Then err.AddTSProperty(TSProperty)
        reply.AddError(err)
    End Sub
#End Region

    Private Sub Tell(ByVal Line As String)
        Log.WriteLine(Now.ToString("HH:mm:ss") & " " & Line)
    End Sub
End Class
