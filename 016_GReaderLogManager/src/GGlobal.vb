' Exports reader-log records for a date window to a CSV file and emails it, as a single run with
' no user interaction. The entry point first calls Init, which builds the config, log and message
' base and computes StartDate, EndDate, the domain filter and mail recipients from the ini file.
' It then calls CheckIfAllIsOK, MakeFileCSV and InitMailParam, in that order. MakeFileCSV turns
' codes into labels through lookup methods that cache successful results in per-run dictionaries.
' Every user-visible text is fetched from the message database by an ELabel value.
Imports System.Reflection
Imports GBasic.GBGlobal
Imports GSale.GSLGlobal
Imports GData.GDGlobal
Imports GSafe.GSGlobal
Imports GSDControl.GSDGlobal

Imports GBasic
Imports GData
Imports GSDControl
Imports GSale
Imports GUI

Module GGlobal
    ''' <summary>
    ''' Shared module instances; the class reaches the data, sale and control layers only through
    ''' these.
    ''' </summary>
    Friend MyGBasic As New GBGlobal
    Friend MyGSale As New GSLGlobal
    Friend MyGData As New GData.GDGlobal
    Friend MyGSafe As New GSGlobal
    Friend MyGSDControl As New GSDGlobal

    ''' <summary>
    ''' Config is created by the GGReaderLogManager constructor, Log by Init, and MailTo/MailCc are
    ''' filled by Init from the ini file.
    ''' </summary>
    Public Config As GBasic.GConfig
    Public Log As GLogFile
    Public RLM As GGReaderLogManager
    Public MailTo As String = String.Empty
    Public MailCc As String = String.Empty

    Public Sub main()
        ' The current process is in the returned array, so an upper bound above zero means another
        ' instance is running; this one exits before any log exists.
        If UBound(Process.GetProcessesByName(Process.GetCurrentProcess.ProcessName)) > 0 Then Exit Sub

        'Creer une instance GGReaderLogManager
        RLM = New GGReaderLogManager

        ' Init must run first because it sets the dates, filter, log and message base that every
        ' later call uses.
        If Not RLM.Init Then Exit Sub
        If Not RLM.CheckIfAllIsOK Then Exit Sub

        Dim filePath As String = String.Empty
        ' filePath is filled ByRef by MakeFileCSV; mail is attempted only when at least one record
        ' was written.
        If RLM.MakeFileCSV(filePath) Then
            Dim MSMP As MSMailParam = RLM.InitMailParam(filePath)
            If (Not MSMP Is Nothing) Then
                ' The send result is not checked, so the end message below is logged either way.
                GGUI.SendToEMail(MSMP)
            End If
        End If

        Log.Log(RLM.GetMessage(GGReaderLogManager.ELabel.EEnd), True, True)

    End Sub

End Module

Public Class GGReaderLogManager
    ' Variables
    Public GlobalError As GError
    Public MMessage As New GMMessage
    Public Company As New GCompany
    ''' <summary>
    ''' Set by Init; EndDate is the last second of its day, so the window is inclusive.
    ''' </summary>
    Public StartDate, EndDate As Date
    ''' <summary>
    ''' Per-run history folder holding both log.txt and result.csv.
    ''' </summary>
    Public strDirectory As String
    ''' <summary>
    ''' Nothing means no filtering. Otherwise only listed IDs pass, so a list where nothing parsed
    ''' rejects every record.
    ''' </summary>
    Public domainsToExtract As List(Of Integer)

    ''' <summary>
    ''' Label caches keyed by code; only successful lookups are stored, so unknown codes are looked
    ''' up again on every row.
    ''' </summary>
    Private cashDesks As New Dictionary(Of String, String)
    Private SDDomains As New Dictionary(Of Integer, String)
    Private customers As New Dictionary(Of Integer, String)
    Private validities As New Dictionary(Of Integer, String)

    Public Sub New()
        ' Config is created here, so the object must be constructed before Init reads the ini
        ' file.
        GGlobal.Config = New GBasic.GConfig
        GlobalError = New GError
    End Sub

    Public Function GetMessage(ByVal code As ELabel) As String
        ' The enum value is passed as the message code, which is why ELabel numbering matters.
        Return MMessage.FindMessage(1, code)
    End Function

    Public Function Init() As Boolean
        Dim result As Boolean = True

        'Initialisation du module GData
        result = GGlobal.MyGData.GD.Init
        ' MakeFileCSV later logs this object's message and System text when data retrieval fails.
        GlobalError = GGlobal.MyGData.GD.Error

        'Initisalitation de la SBD des ventes
        If result Then result = GGlobal.MyGSale.GSL.Init
        If result Then result = GGlobal.MyGSDControl.GGSDC.Init

        'Initialisation du fichier de config
        If result Then GGlobal.Config.Init(GGlobal.MyGBasic.GB.GPath & "\ini\" & "GReaderLogManager.ini")

        'Initialisation de la fréquence
        If result Then
            Dim numberOfDays As Short = 0
            GGlobal.Config.ReadInteger("Frequency", "NumberOfDays", 1, numberOfDays)

            Dim offset As Short = 0
            GGlobal.Config.ReadInteger("Frequency", "Offset", 0, offset)

            ' A positive Offset is ignored, so the window never ends after today.
            If (offset < 0) Then
                EndDate = Today.AddDays(offset)
            Else
                EndDate = Today
            End If
            ' Example: with Offset -1 and NumberOfDays 3, a run on the 10th gives the 7th 00:00:00
            ' to the 9th 23:59:59. A value of 1 or less gives a single day.
            If (numberOfDays > 1) Then
                StartDate = EndDate.AddDays((numberOfDays - 1) * -1)
            Else
                StartDate = EndDate
            End If
            ' Turns midnight into 23:59:59 of the same day, so records read during the whole end
            ' day are included.
            EndDate = EndDate.AddDays(1).AddSeconds(-1)

            ' Mail to
            result = GGlobal.Config.ReadString("Mail", "To", "", GGlobal.MailTo)
            ' Returning here skips the log and message setup below, so a missing Mail/To stops the
            ' run.
            If Not result Then Return False

            ' Mail cc
            GGlobal.Config.ReadString("Mail", "Cc", "", GGlobal.MailCc)

            Dim domainsText As String = String.Empty
            If Not GGlobal.Config.ReadString("Domain", "Domains", "", domainsText) Then
                domainsToExtract = Nothing
            Else
                domainsToExtract = New List(Of Integer)
                ' Items that fail to parse are skipped: "12;x;15" gives 12 and 15.
                Dim items As String() = domainsText.Split(";"c)
                Dim domainID As Integer
                For Each item In items
                    If (Integer.TryParse(item, domainID)) Then
                        domainsToExtract.Add(domainID)
                    End If
                Next
            End If
        End If

        'Initialisation de la log
        If result Then
            Log = New GLogFile
            ' The folder name has minute precision plus a literal "00", so two runs in the same
            ' minute share a folder.
            strDirectory = GGlobal.MyGBasic.GB.GPath & "\History\ReaderLog\" & Now.ToString("yyyyMMddHHmm") & "00"
            Log.Init(strDirectory & "\log.txt")
        End If

        'Initialisation er mise en place de la base de message
        If result Then
            ' The message base is under G7Path, not GPath like the ini file and history folder.
            result = MMessage.Init(GGlobal.MyGBasic.GB.G7Path & "\Message\GMGReaderLogManager.mdb")
            If Not result Then GGlobal.Log.Log("Ouverture de la base de message échouée", True, True)
        End If

        GGlobal.Log.Log(Me.GetMessage(GGReaderLogManager.ELabel.EStart), True, True)
        Init = result
    End Function

    Public Function CheckIfAllIsOK() As Boolean
        ' Fills Company, whose mail settings InitMailParam uses later.
        If Not GGlobal.MyGData.GD.FindCompany(GGlobal.MyGData.GD.CompanyCode, Company) Then
            GGlobal.Log.Log(GetMessage(GGReaderLogManager.ELabel.ERRCompany), True, True)
            Return False
        End If
        If Not GGlobal.MyGBasic.GB.IsSeasonCurrent Then
            GGlobal.Log.Log(GetMessage(GGReaderLogManager.ELabel.ErrCurrentSeason), True, True)
            Return False
        End If
        Return True
    End Function


    Public Function MakeFileCSV(ByRef filePath As String) As Boolean
        filePath = strDirectory & "\result.csv"
        ' Nothing signals a retrieval error. An empty list is not an error but ends with ERRNoData
        ' after a header-only file.
        Dim items As List(Of GReaderLog) = GSale.GReaderLog.GetReaderLogByDate(StartDate, EndDate)
        If (items Is Nothing) Then
            GGlobal.Log.Log(GetMessage(GGReaderLogManager.ELabel.ERROnGetData), True, True)
            GGlobal.Log.Log(Me.GlobalError.message.Message, True, True)
            GGlobal.Log.Log(Me.GlobalError.System, True, True)
            Return False
        End If
        GGlobal.Log.Log(GetMessage(GGReaderLogManager.ELabel.lRecordNumber) & items.Count.ToString, True, True)
        ' False overwrites any existing file. AutoFlush pushes each row to disk as it is written.
        Dim sw As New IO.StreamWriter(filePath, False, System.Text.Encoding.UTF8)
        sw.AutoFlush = True

        sw.Write(MakeHeader)

        Dim dataExist As Boolean = False

        For Each rl As GReaderLog In items
            If (Not Me.domainsToExtract Is Nothing) Then
                If (Me.domainsToExtract.Contains(rl.DomainNumber)) Then
                    sw.Write(MakeLine(rl))
                    dataExist = True
                Else
                    GGlobal.Log.Log(MakeLogRejected(rl), True, True)
                End If
            Else
                sw.Write(MakeLine(rl))
                dataExist = True
            End If
        Next

        sw.Close()
        ' The CSV stays on disk even when false is returned; only the mail is skipped.
        If (dataExist) Then
            Return True
        Else
            GGlobal.Log.Log(GetMessage(GGReaderLogManager.ELabel.ERRNoData), True, True)
            Return False
        End If
    End Function

    Private Function MakeLogRejected(rl As GReaderLog) As String
        ' A deposit record reports the deposit label instead of the validity start date.
        Dim text As String = Me.GetMessage(GGReaderLogManager.ELabel.lRejected) & rl.CardNumber
        text &= ", " & Me.GetMessage(GGReaderLogManager.ELabel.lRejPermission) & rl.PermissionSerialNumber
        If (rl.Depot) Then
            text &= " " & Me.GetMessage(GGReaderLogManager.ELabel.lRejDepot)
        Else
            If (Not rl.StartValidityDate.DateIsNull) Then
                text &= " " & Me.GetMessage(GGReaderLogManager.ELabel.lRejValidity) & rl.StartValidityDate.Value.ToShortDateString
            End If
        End If
        Return text
    End Function

    Private Function MakeLine(ByVal rl As GReaderLog) As String
        Dim s As String

        ' Column order must match MakeHeader, which has 12 columns. Issuer and domain both go
        ' through GetDomainLabel.
        s = GetCsvText(GetCashDeskLabel(rl.CompanyCode, rl.CashDeskCode)) & ";"
        ' Escaped slashes and colons make the separators literal, so read dates look the same
        ' under any culture; validity dates below use ToShortDateString and follow the current
        ' culture.
        s &= rl.ReadDate.ToString("dd\/MM\/yyyy HH\:mm\:ss") & ";"
        s &= GetCsvText(GetDomainLabel(rl.IssuerControlId)) & ";"
        s &= GetCsvText(GetDomainLabel(rl.DomainNumber)) & ";"
        s &= GetCsvText(rl.CardNumber) & ";"
        s &= GetCsvText(rl.PermissionSerialNumber) & ";"

        s &= GetCsvText(GetCustomerLabel(rl.CustomerSDRef)) & ";"
        s &= GetCsvText(GetValidityLabel(rl.ValiditySDRef)) & ";"
        s &= GetCsvBoolean(rl.Depot) & ";"
        s &= GetCsvBoolean(rl.Reservation) & ";"
        ' A null date leaves the field empty but keeps the separator, so the column count stays
        ' 12.
        If rl.StartValidityDate.DateIsNull Then
            s &= ";"
        Else
            s &= rl.StartValidityDate.Value.ToShortDateString & ";"
        End If
        If rl.EndValidityDate.DateIsNull Then
            s &= vbNewLine
        Else
            s &= rl.EndValidityDate.Value.ToShortDateString & vbNewLine
        End If
        Return s
    End Function

    Private Function MakeHeader() As String
        Dim s As String

        ' Header cells come from the message base, so their text can be changed without code
        ' changes.
        s = Me.GetCsvText(GetMessage(ELabel.lCashDeskCode)) & ";"

        s &= Me.GetCsvText(GetMessage(ELabel.lReadDate)) & ";"
        s &= Me.GetCsvText(GetMessage(ELabel.lIssuer)) & ";"

        s &= Me.GetCsvText(GetMessage(ELabel.lDomain)) & ";"
        s &= Me.GetCsvText(GetMessage(ELabel.lCardNumber)) & ";"
        s &= Me.GetCsvText(GetMessage(ELabel.lPermissionNumber)) & ";"

        s &= Me.GetCsvText(GetMessage(ELabel.lCustomer)) & ";"
        s &= Me.GetCsvText(GetMessage(ELabel.lValidity)) & ";"
        s &= Me.GetCsvText(GetMessage(ELabel.lDepot)) & ";"
        s &= Me.GetCsvText(GetMessage(ELabel.lReservation)) & ";"
        s &= Me.GetCsvText(GetMessage(ELabel.lStartValidity)) & ";"
        s &= Me.GetCsvText(GetMessage(ELabel.lEndValidity)) & vbNewLine
        Return s
    End Function

    Private Function GetCsvText(ByVal s As String) As String
        ' Trims and wraps in double quotes: " A1 " becomes "A1".
        Return """" & s.Trim & """"
    End Function

    Private Function GetCsvBoolean(ByVal b As Boolean) As String
        If b Then
            ' Booleans are written as the quoted localized labels for true and false, not as
            ' True/False.
            Return """" & GetMessage(ELabel.lTrue) & """"
        End If
        Return """" & GetMessage(ELabel.lFalse) & """"
    End Function

    Private Function GetCashDeskLabel(ByVal companycode As String, ByVal code As String) As String
        ' The cache is keyed by cash desk code alone, so the company code only matters on the
        ' first lookup of each code.
        If Me.cashDesks.ContainsKey(code) Then Return Me.cashDesks(code)

        Dim cashdesk As New GData.GCashDesk
        If GGlobal.MyGData.GD.FindCashDesk(New GBasic.GBString(companycode), New GBasic.GBString(code), cashdesk) Then
            Me.cashDesks.Add(code, cashdesk.Label.Value)
            Return cashdesk.Label.Value
        Else
            ' Falls back to the raw code; this fallback is not cached.
            Return code
        End If

    End Function

    Private Function GetDomainLabel(ByVal ref As Integer) As String
        If Me.SDDomains.ContainsKey(ref) Then
            Return Me.SDDomains(ref)
        End If

        Dim sdDomain As New GSDControl.GACSkiDomain
        ' Tries the value first as a domain number, then as a company ID, and finally falls back
        ' to the number as text.
        If (sdDomain.Find(CShort(ref))) Then
            Me.SDDomains.Add(ref, sdDomain.SDLabel)
            Return sdDomain.SDLabel
        End If

        If (sdDomain.FindByCompanyID(ref)) Then
            Me.SDDomains.Add(ref, sdDomain.SDLabel)
            Return sdDomain.SDLabel
        End If

        Return ref.ToString
    End Function

    Private Function GetCustomerLabel(ByVal ref As Integer) As String
        ' Zero means no reference and shows "???" without any lookup or caching.
        If (ref = 0) Then Return "???"
        If Me.customers.ContainsKey(ref) Then
            Return Me.customers(ref)
        End If

        Dim sdCustomer As New GSDControl.GACSkiCustomerType
        If (sdCustomer.Find(ref)) Then
            Me.customers.Add(ref, sdCustomer.SDLabel.Value)
            Return sdCustomer.SDLabel.Value
        End If

        Return ref.ToString
    End Function

    Private Function GetValidityLabel(ByVal ref As Integer) As String
        ' Same pattern as GetCustomerLabel: zero gives "???", hits are cached, misses return the
        ' number as text.
        If (ref = 0) Then Return "???"

        If Me.validities.ContainsKey(ref) Then
            Return Me.validities(ref)
        End If

        Dim sdValidity As New GSDControl.GACSkiValidity
        If (sdValidity.Find(CInt(ref))) Then
            Me.validities.Add(ref, sdValidity.SDLabel.Value)
            Return sdValidity.SDLabel.Value
        End If

        Return ref.ToString
    End Function

    Public Function InitMailParam(ByVal filePath As String) As MSMailParam
        ' MSMailToList, MSMailccList, MSMailSubject, MSMailAttachmentName et MSMailMessage 
        Dim param As New MSMailParam

        ' The attachment is the CSV path built by MakeFileCSV.
        param.MSMail_AttachmentName = filePath
        param.MSMail_DeliveryNotification = False
        param.MSMail_From = Company.Mail.Value
        ' The sender comes from the company record; returning Nothing makes main skip the send.
        If String.IsNullOrEmpty(param.MSMail_From) Then
            GGlobal.Log.Log(GetMessage(GGReaderLogManager.ELabel.ERRNoSender), True, True)
            Return Nothing
        End If

        ' Concatenates the subject label, the start and end in the same fixed format as the CSV,
        ' the lTo label between them, and a closing bracket.
        Dim subject = GetMessage(GGReaderLogManager.ELabel.ESubject) & " " & Me.StartDate.ToString("dd\/MM\/yyyy HH\:mm\:ss") & GetMessage(GGReaderLogManager.ELabel.lTo) & Me.EndDate.ToString("dd\/MM\/yyyy HH\:mm\:ss") & "]"
        ' The subject text is also used as the message body.
        param.MSMail_Message = subject
        param.MSMail_Password = Company.MailServerPwd.Value
        param.MSMail_Port = Company.MailServerPort
        param.MSMail_Server = Company.MailServerName.Value
        If String.IsNullOrEmpty(param.MSMail_Server) Then
            GGlobal.Log.Log(GetMessage(GGReaderLogManager.ELabel.ERRNoServer), True, True)
            Return Nothing
        End If
        param.MSMail_SSL = Company.MailSSL.Value
        param.MSMail_Subject = subject

        param.MSMail_ToList = GGlobal.MailTo
        param.MSMail_ccList = GGlobal.MailCc
        ' Only To is required; an empty Cc list is passed through unchanged.
        If String.IsNullOrEmpty(param.MSMail_ToList) Then
            GGlobal.Log.Log(GetMessage(GGReaderLogManager.ELabel.ERRNoReceiver), True, True)
            Return Nothing
        End If

        param.MSMail_User = Company.MailServerLogin.Value

        Return param
    End Function

#Region "Enumeration"

    ''' <summary>
    ''' Values start at 1 and rise by one in declaration order, ending at lRecordNumber = 30. They
    ''' are the message database keys, so inserting or reordering members changes which text each
    ''' label fetches; new members belong at the end.
    ''' </summary>
    Public Enum ELabel
        EStart = 1
        EEnd
        ERRCompany
        ErrCurrentSeason
        ERRNoSender
        ESubject
        ERRNoServer
        ERRNoReceiver
        lCashDeskCode
        lReadDate
        lIssuer
        lDomain
        lCardNumber
        lPermissionNumber
        lCustomer
        lValidity
        lDepot
        lReservation
        lStartValidity
        lEndValidity
        lTrue
        lFalse
        ERRNoData
        ERROnGetData
        lTo
        lRejected
        lRejPermission
        lRejDepot
        lRejValidity

        lRecordNumber
    End Enum

#End Region

End Class
