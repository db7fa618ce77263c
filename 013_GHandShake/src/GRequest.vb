' Builds one handshake request, sends it and returns a GResponseView describing the outcome. The
' constructors set the header, and the Add methods append inquiries, properties and list records
' to the shared HS2TSData. Send then converts HS2TSData to XML and sends it one of two ways. The
' file path drops an XML file into the configured directory and polls for an answer file. The
' socket path goes through GSocket. Either way the answer is parsed into GHSHData, and the first
' error in it can downgrade a successful transmission. Save and Load write and read the same XML,
' so a request can be stored and sent later.
Option Strict On

Imports GBasic
Imports GBasic.GDeclaration

Public Class GRequest

#Region "Données d'instances privées"
   ''' <summary>
   ''' Single payload owned by this request. Every Add method appends to it, and Send, Save and
   ''' LoadFromFile all serialise or fill this same object, so calls accumulate until the request is
   ''' sent.
   ''' </summary>
   Private HS2TSData As New GTSData


#End Region

#Region "Constructeurs, destructeur..."

   Public Sub New()

   End Sub

   ''' <summary>
   ''' Uses trame number 0, so requests built this way all carry header Id 0.
   ''' </summary>
   Public Sub New(ByVal Issuer As Integer, ByVal Receiver As Integer)
      Me.New(Issuer, Receiver, 0)
   End Sub

   ''' <summary>
   ''' Issuer and receiver are stored as decimal strings in the header; the trame number becomes the
   ''' header Id, which SendByFile also puts into the file name.
   ''' </summary>
   Public Sub New(ByVal Issuer As Integer, ByVal Receiver As Integer, ByVal TrameNumber As Integer)
      With HS2TSData.Header
         .Issuer = Issuer.ToString()
         .Receiver = Receiver.ToString()
         .Id = TrameNumber
      End With
   End Sub
#End Region


   Public Overrides Function ToString() As String
      'Permet d'avoir une info d'état dans le debugger et le watch
      If HS2TSData Is Nothing Then Return Me.GetType.ToString()
      Return HS2TSData.ToString
   End Function

   Public Sub AddInquiryPermissions(coding As EACHS2Coding, ByVal UTID As String, Optional ByVal InquiryOptions As EACHS2InquiryOption = EACHS2InquiryOption.EACHS2IOAll)
      AddInquiryPermissions(coding, UTID, InquiryOptions, EACHS2InquiryPermissionStatus.None)
   End Sub
   ''' <summary>
   ''' The shorter overload forwards here with status None; the permission status is set only for
   ''' this inquiry type.
   ''' </summary>
   Public Sub AddInquiryPermissions(coding As EACHS2Coding, ByVal UTID As String, ByVal InquiryOptions As EACHS2InquiryOption, ByVal status As EACHS2InquiryPermissionStatus)
      Dim Inquiry As New GInquiry

      With Inquiry
         .TType = EACHS2InquiryType.EACHS2ITPermissions
         .UTID = UTID
         .Coding = coding
         .OOption = InquiryOptions
         .PermissionStatus = status
      End With

      HS2TSData.AddInquiry(Inquiry)

   End Sub
   Public Sub AddInquiryTicketUsage(coding As EACHS2Coding, ByVal UTID As String, Optional ByVal InquiryOptions As EACHS2InquiryOption = EACHS2InquiryOption.EACHS2IOAll)
      Dim Inquiry As New GInquiry

      With Inquiry
         .TType = EACHS2InquiryType.EACHS2ITTicketUsage
         .UTID = UTID
         .Coding = coding
         .OOption = InquiryOptions
      End With

      HS2TSData.AddInquiry(Inquiry)
   End Sub
   ''' <summary>
   ''' Tagged with the same ticket-usage type as AddInquiryTicketUsage; the only difference is the
   ''' single permission carrying the given UPID.
   ''' </summary>
   Public Sub AddInquiryPermissionUsage(coding As EACHS2Coding, ByVal UTID As String, ByVal UPID As String, Optional ByVal InquiryOptions As EACHS2InquiryOption = EACHS2InquiryOption.EACHS2IOAll)
      Dim Inquiry As New GInquiry
      Dim Permission As GPermission

      With Inquiry
         .TType = EACHS2InquiryType.EACHS2ITTicketUsage
         .UTID = UTID
         .Coding = coding
         .OOption = InquiryOptions
         Permission = New GPermission
         Permission.UPId = UPID
         .AddPermission(Permission)
      End With

      HS2TSData.AddInquiry(Inquiry)
   End Sub
   ''' <summary>
   ''' Unlike the other Add methods, the caller picks the inquiry type, and exactly one permission
   ''' with the UPID is always attached.
   ''' </summary>
   Public Sub AddInquiryCredit(TType As GGlobal.EACHS2InquiryType, coding As EACHS2Coding, ByVal UTID As String, ByVal UPID As String, Optional ByVal InquiryOptions As EACHS2InquiryOption = EACHS2InquiryOption.EACHS2IOAll)
      Dim Inquiry As New GInquiry
      Dim Permission As New GPermission

      With Inquiry
         .TType = TType
         .UTID = UTID
         .Coding = coding
         .OOption = InquiryOptions
         Permission.UPId = UPID
         .AddPermission(Permission)
      End With

      HS2TSData.AddInquiry(Inquiry)
   End Sub
   ''' <summary>
   ''' Only type and options are set; UTID and coding keep the defaults of a new GInquiry.
   ''' </summary>
   Public Sub AddInquiryCounter(ByVal InquiryOptions As EACHS2InquiryOption)
      Dim Inquiry As New GInquiry

      Inquiry.TType = EACHS2InquiryType.EACHS2ITCounter
      Inquiry.OOption = InquiryOptions

      HS2TSData.AddInquiry(Inquiry)

   End Sub
   ''' <summary>
   ''' From, TTo and UPID are all optional; each one left as Nothing gives an open bound or no
   ''' permission filter.
   ''' </summary>
   Public Sub AddInquiryTransactions(coding As EACHS2Coding, ByVal UTID As String, Optional ByVal InquiryOptions As EACHS2InquiryOption = EACHS2InquiryOption.EACHS2IOAll, Optional ByVal From As GBasic.GBDate = Nothing, Optional ByVal TTo As GBasic.GBDate = Nothing, Optional ByVal UPID As String = Nothing)

      Dim Inquiry As New GInquiry


      With Inquiry
         .TType = EACHS2InquiryType.EACHS2ITTransactions
         .UTID = UTID
         .Coding = coding
         .OOption = InquiryOptions
         ' Copies the date value into the inquiry's own From object rather than replacing it; a
         ' missing bound is stored as a null date so the inquiry still carries the field.
         If From IsNot Nothing Then
            .From.Value = From.Value
         Else
            .From.SetDateTimeNull()
         End If
         If TTo IsNot Nothing Then
            .TTo.Value = TTo.Value
         Else
            .TTo.SetDateTimeNull()
         End If
         ' Only Nothing skips the permission; an empty string still adds one with an empty UPId.
         If UPID IsNot Nothing Then
            Dim Permission As New GPermission
            Permission.UPId = UPID
            .AddPermission(Permission)
         End If
      End With

      HS2TSData.AddInquiry(Inquiry)

   End Sub
   ''' <summary>
   ''' The property kind passed as Property_Renamed ends up in the TType field of GTSProperty.
   ''' </summary>
   Public Sub AddTSProperty(ByVal Action As GGlobal.EACHS2Action, ByVal Property_Renamed As String, ByVal Id As String, ByVal Name As String)
      Dim TSProperty As New GTSProperty

      With TSProperty
         .Action = Action
         .TType = Property_Renamed
         .Id = Id
         .Name = Name
      End With

      HS2TSData.AddTSProperty(TSProperty)
   End Sub

   Public Sub AddBlacklistRecord(ByVal BlacklistRecord As GBlackListRecord)
      HS2TSData.AddBlacklistRecord(BlacklistRecord)
   End Sub

   Public Sub AddWhitelistRecord(ByVal WhitelistRecord As GWhiteListRecord)
      HS2TSData.AddWhitelistRecord(WhitelistRecord)
   End Sub

   ''' <summary>
   ''' True when at least one of the four collections is non-empty, e.g. zero inquiries but one
   ''' blacklist record gives True. The Or operator does not short-circuit, so all four counts are
   ''' read every time.
   ''' </summary>
   Public Function NeedToSend() As Boolean
      Return Not (HS2TSData.GetNumberOfTSProperty() = 0) Or Not (HS2TSData.GetNumberOfBlacklistRecord()) = 0 Or Not (HS2TSData.GetNumberOfInquiry()) = 0 Or Not (HS2TSData.GetNumberOfWhitelistRecord() = 0)
   End Function

   Public Function Send(ByVal HS2Config As GConfig) As GResponseView
      Return Send(HS2Config, GGlobal.SocketReadTimeOut)
   End Function

   ''' <summary>
   ''' A timeout of zero or below falls back to the global socket read timeout. That value also
   ''' bounds the polling in directory mode.
   ''' </summary>
   Public Function Send(ByVal HS2Config As GConfig, ByVal receiveTimeout As Integer) As GResponseView
      If receiveTimeout <= 0 Then
         receiveTimeout = GGlobal.SocketReadTimeOut
      End If

      Dim response As GResponseView

      Dim chrono As New System.Diagnostics.Stopwatch
      chrono.Start()

      ' The directory transmit type selects the file exchange; every other transmit type goes over
      ' TCP.
      If HS2Config.HS2TransmitType = GGlobal.EACHS2TransmitType.EACHS2TTDirectory Then
         response = SendByFile(HS2Config, receiveTimeout)
      Else
         response = SendBySocket(HS2Config, receiveTimeout)
      End If

      ' The elapsed time covers serialising, transmitting and parsing the answer, and it is
      ' recorded even when the transport failed.
      chrono.Stop()
      response.ElapsedMilliSeconds = chrono.ElapsedMilliseconds

      If response.Status = GResponseView.StatusEnum.Success Then
         If response.HSHAnswer.ErrorsOnly.Length > 0 Then
            Dim err As GError = response.HSHAnswer.ErrorsOnly(0)
            ' Only the first error in the answer is examined. When the request contains a
            ' ticket-usage inquiry and that error is the internal-error number, the status stays
            ' Success, as the French comment explains.
            If HS2TSData.ContainsTicketUsageInquiry And err.Number = EACHS2ErrorNumber.EACHS2ENSHSHInternalError Then
               'Dans ce cas le ShopPOS traite l'erreur comme un Unauthorised ticket mais du coup la demande de validation est marqué errone
               '=> Cela la classe en attente alors qu'elle a un traitement... On remet tout à ok.
            Else
               response.Status = GResponseView.StatusEnum.ErrorsInResponse
               ' A fresh GError is built from the answer's error description and number, and the
               ' raw response is attached as context, so callers see ErrorsInResponse together
               ' with a populated GBError.
               response.GBError = New GBasic.GError
               response.GBError.InitWithString(err.Description, EErrorLevel.Critical, Me.GetType.Name, System.Reflection.MethodInfo.GetCurrentMethod.Name, response.StrResponse, , err.Number)
            End If
         End If
      End If

      Return response
   End Function
   ''' <summary>
   ''' Status starts as TransmissionError so every early return reports a failure. On those returns
   ''' GBError is taken from the global error object, which the failing GBasic call is expected to
   ''' have filled.
   ''' </summary>
   Private Function SendByFile(ByVal HS2Config As GConfig, ByVal receiveTimeout As Integer) As GResponseView
      Dim response As New GResponseView
      response.Status = GResponseView.StatusEnum.TransmissionError
      Dim HS2Dir As New GDirectory
      HS2Dir.Root = HS2Config.HS2Directory.Value
      If Not HS2Dir.IsAccessible Then
         response.GBError = GBasicGBGlobal_definst.GB.Error
         Return response
      End If


      Dim rootNode As GBXMLNode = HS2TSData.ConvertToXMLNode()
      response.StrSend = rootNode.ConvertToXMLString
      ' Name pattern "Import--<header Id>-<yyyy-MM-dd-HH-mm-ss>" inside the configured directory.
      ' The extension is added afterwards.
      Dim tFilename As String = System.IO.Path.Combine(HS2Config.HS2Directory.Value, "Import--" + HS2TSData.Header.Id.ToString + "-" + Microsoft.VisualBasic.Now.ToString("yyyy-MM-dd-HH-mm-ss"))
      If Not rootNode.Save(tFilename + ".g7") Then
         response.GBError = GBasicGBGlobal_definst.GB.Error
         Return response
      End If
      ' The file is saved as .g7 and then renamed to .txt, so the .txt name only appears once the
      ' whole content has been written.
      Rename(tFilename + ".g7", tFilename + ".txt")

      Dim AnswerRootNode As New GBXMLNode
      ' The answer is expected in a file with the same base name and the .err extension; see
      ' WaitForAnswerFile.
      If Not WaitForAnswerFile(tFilename, AnswerRootNode, receiveTimeout) Then
         response.GBError = GBasicGBGlobal_definst.GB.Error
         Return response
      End If
      Dim HSHAnswer As New GHSHData
      If Not HSHAnswer.ConvertFromXMLNode(AnswerRootNode) Then
         response.GBError = GBasicGBGlobal_definst.GB.Error
         Return response
      End If

      response.StrResponse = AnswerRootNode.ConvertToXMLString
      response.HSHAnswer = HSHAnswer

      ' Both the answer and the request file are removed only after a successful parse; on earlier
      ' failures they stay in the directory.
      Dim file As New GBasicFile
      file.Path = tFilename + ".err"
      If file.IsAccessible Then
         file.Delete()
      End If
      file.Path = tFilename + ".txt"
      If file.IsAccessible Then
         file.Delete()
      End If

      response.Status = GResponseView.StatusEnum.Success
      Return response
   End Function

   ''' <summary>
   ''' Polls every 10 ms for "&lt;filename&gt;.err" until timeout milliseconds have passed, measured
   ''' with the wall clock. It returns False on timeout or when loading the file fails. For example,
   ''' a timeout of 5000 allows roughly 500 checks.
   ''' </summary>
   Private Function WaitForAnswerFile(ByVal filename As String, ByRef AnswerRootNode As GBXMLNode, ByVal timeout As Integer) As Boolean
      Dim start As Date = Microsoft.VisualBasic.Now
      Dim success As Boolean = False

      Do While Now.Subtract(start).TotalMilliseconds < timeout
         If Dir(filename + ".err") <> "" Then
            success = True
            Exit Do
         End If
         System.Threading.Thread.Sleep(10)
      Loop

      If success Then
         ' Creates the node if the caller passed Nothing; because the parameter is ByRef, the
         ' caller receives the new instance.
         If AnswerRootNode Is Nothing Then AnswerRootNode = New GBXMLNode
         success = AnswerRootNode.Load(filename + ".err")
      End If

      Return success
   End Function

   ''' <summary>
   ''' Same status convention as SendByFile. On a transport failure GSocket fills GBError itself
   ''' through the ByRef argument, while parse failures take the global error.
   ''' </summary>
   Private Function SendBySocket(ByVal HS2Config As GConfig, ByVal receiveTimeout As Integer) As GResponseView
      Dim response As New GResponseView
      response.Status = GResponseView.StatusEnum.TransmissionError

      Dim rootNode As GBXMLNode = HS2TSData.ConvertToXMLNode()
      response.StrSend = rootNode.ConvertToXMLString

      Dim sock As New GSocket
      ' StrSend goes out and StrResponse is filled by reference, so the raw answer text is kept
      ' even when parsing fails later.
      If Not sock.SendAndReceive(HS2Config.HS2ServerName.Value, HS2Config.HS2ServerPort, response.StrSend, response.StrResponse, response.GBError, receiveTimeout) Then
         Return response
      End If

      Dim AnswerRootNode As New GBXMLNode
      If Not AnswerRootNode.ConvertFromXMLString(response.StrResponse) Then
         response.GBError = GBasicGBGlobal_definst.GB.Error
         Return response
      End If

      Dim HSHAnswer As New GHSHData
      If Not HSHAnswer.ConvertFromXMLNode(AnswerRootNode) Then
         response.GBError = GBasicGBGlobal_definst.GB.Error
         Return response
      End If
      response.HSHAnswer = HSHAnswer

      response.Status = GResponseView.StatusEnum.Success
      Return response

   End Function

   ''' <summary>
   ''' Sends a request with only the configured issuer and receiver in its header and no inquiries,
   ''' to check that the other side answers.
   ''' </summary>
   <Obsolete("GRequest.Test is obsolete: use GGlobal.IsAlive instead")>
   Public Shared Function Test(ByVal HS2Config As GConfig) As GResponseView
      Dim Request As New GRequest(HS2Config.HS2IssuerID, HS2Config.HS2ReceiverID)

      Return Request.Send(HS2Config)
   End Function

   ''' <summary>
   ''' Writes the same XML that Send would transmit, using File.WriteAllText's default UTF-8
   ''' encoding. On failure the exception message goes into the global error and False is returned.
   ''' </summary>
   Public Function Save(ByVal filename As String) As Boolean
      Dim rootNode As GBXMLNode = HS2TSData.ConvertToXMLNode()
      Dim xmlstr As String = rootNode.ConvertToXMLString()

      Try
         System.IO.File.WriteAllText(filename, xmlstr)
      Catch ex As Exception
         GBasicGBGlobal_definst.GB.Error.InitWithString(ex.Message, EErrorLevel.Critical, Me.GetType.Name, System.Reflection.MethodInfo.GetCurrentMethod.Name, filename)
         Return False
      End Try

      Return True
   End Function

   ''' <summary>
   ''' Returns Nothing whenever reading or parsing fails; the parameterless constructor leaves the
   ''' header to be filled from the file.
   ''' </summary>
   Public Shared Function Load(ByVal filename As String) As GRequest
      Dim Request As GRequest = New GRequest()
      If Not Request.LoadFromFile(filename) Then
         Return Nothing
      End If

      Return Request
   End Function

   ''' <summary>
   ''' Read exceptions are swallowed without setting any error, so callers only learn that loading
   ''' failed, not why.
   ''' </summary>
   Private Function LoadFromFile(ByVal filename As String) As Boolean
      Dim tXML As String = Nothing
      Try
         tXML = System.IO.File.ReadAllText(filename)
      Catch ex As Exception
         Return False
      End Try

      Dim rootNode As GBXMLNode = New GBXMLNode()
      If Not rootNode.ConvertFromXMLString(tXML) Then
         Return False
      End If

      If Not HS2TSData.ConvertFromXMLNode(rootNode) Then
         Return False
      End If

      Return True
   End Function

End Class
