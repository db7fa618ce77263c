''' <summary>One web call: the web method it is for, the login of its SOAP header, its audit log.</summary>
Public Interface ISession
    Sub Open(ByVal Service As GDta.GDeclaration.EContractorService, Optional ByVal Header As AuthenticationHeader = Nothing)
    Sub AddNewAuditLog(ByVal LogType As GDta.GDeclaration.ELogType, ByVal Exception As Exception)
    Sub Close()
    ReadOnly Property ControlType() As GDta.GDeclaration.EControlType
End Interface

''' <summary>
''' A session of the service. A web session has no workstation, so no lock key: Open logs the
''' header in as the suite's web logins do (DallaBex's WebLogin: ClientId is the company, UserName
''' and Password its web user), and the contractor (ContractorId) must be a partner of the company
''' in the DTA database (GDta's Partner). The orders it books are sold under the web user's cash
''' desk and default contract.
''' </summary>
Public Class GSession
    Implements ISession

    Private _service As GDta.GDeclaration.EContractorService
    Private _started As Date
    Public Header As AuthenticationHeader
    Public ReadOnly CompanyCode As New GBString
    Public ReadOnly WebLogin As New DallaBex.GWebLogin
    Public ReadOnly Partner As New GDta.GPartner

    Public Sub Open(ByVal Service As GDta.GDeclaration.EContractorService, Optional ByVal Header As AuthenticationHeader = Nothing) Implements ISession.Open
        _service = Service
        _started = Now
        Me.Header = Header
        If Header Is Nothing Then Return
        CompanyCode.Value = If(Header.ClientId, "")
        If Not (WebLogin.Load(CompanyCode.Value, If(Header.UserName, "")) AndAlso WebLogin.Password.Value = If(Header.Password, "") AndAlso
                Partner.Find(CompanyCode, New GBString(If(Header.ContractorId, "")))) Then
            Throw New UnauthorizedAccessException("Login refused: contractor " & Header.ContractorId & ", client " & Header.ClientId & ", user " & Header.UserName)
        End If
    End Sub

    ''' <summary>W370 where the suite's access control is the SD370 server (GSDControl.ini), else NAC (the HS2 handshake).</summary>
    Public ReadOnly Property ControlType() As GDta.GDeclaration.EControlType Implements ISession.ControlType
        Get
            If GSDControl.GAccessControl.CurrentAccessControlType = GSDControl.GAccessControl.AccessControlTypeEnum.IDENTNET370 Then Return GDta.GDeclaration.EControlType.W370
            Return GDta.GDeclaration.EControlType.NAC
        End Get
    End Property

    ''' <summary>Records the failure of the call in the audit log (the dsn database) and the flow log.</summary>
    Public Sub AddNewAuditLog(ByVal LogType As GDta.GDeclaration.ELogType, ByVal Exception As Exception) Implements ISession.AddNewAuditLog
        Dim h As AuthenticationHeader = If(Header, New AuthenticationHeader)
        If GApplication.AuditLog IsNot Nothing Then
            GApplication.AuditLog.ExecuteQueryWithParameters("INSERT INTO AuditLog (LogDate, Service, LogType, ContractorId, ClientId, UserName, Message) VALUES (@p0, @p1, @p2, @p3, @p4, @p5, @p6)",
                Now, _service.ToString(), CInt(LogType), h.ContractorId, h.ClientId, h.UserName, Exception.Message)
        End If
        GApplication.WriteLog(_service.ToString() & " " & h.UserName & ": " & LogType.ToString() & " " & Exception.Message)
    End Sub

    Public Sub Close() Implements ISession.Close
        If Val(GApplication.Settings?.logFlow) <> 0 OrElse String.Equals(GApplication.Settings?.logFlow, "true", StringComparison.OrdinalIgnoreCase) Then
            GApplication.WriteLog(_service.ToString() & " " & If(Header Is Nothing, "", Header.UserName) & " " & CLng((Now - _started).TotalMilliseconds) & " ms")
        End If
    End Sub
End Class
