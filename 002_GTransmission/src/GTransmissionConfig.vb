''' <summary>
''' How this site reaches one cash desk (a row of TransmissionConfig in the transmission database):
''' the means (Current), the folder, FTP server or mail address (NetworkPath), whether it is FTP,
''' and the FTP login (UserModem, Password).
''' </summary>
Public Class GTransmissionConfig
    Public CompanyCode As New GBString
    Public CashDeskCode As New GBString
    Public NetworkPath As New GBString
    Public UseFTP As New GBBoolean
    Public UserModem As New GBString
    Public Password As New GBString
    ''' <summary>
    ''' Stored as the integer column CurrentTransmission: AddNew writes CInt(Current) and
    ''' FindByCashDeskCode casts that integer back to the enumeration.
    ''' </summary>
    Public Current As GDeclaration.ECurrentTransmission

    ''' <summary>
    ''' Looks up the row of a company and cash desk; no row sets an error and returns False, as does
    ''' a failed query. On success Config, created when it is Nothing, is overwritten field by
    ''' field, so a caller's existing object changes in place.
    ''' </summary>
    Public Shared Function FindByCashDeskCode(ByVal CompanyCode As GBString, ByVal CashDeskCode As GBString, ByRef Config As GTransmissionConfig) As Boolean
        Dim rs As GMDBResultSet = Nothing
        Dim n As Integer
        If Not GGlobal.GTI.ExecuteQueryWithResult("FindByCashDeskCode", "SELECT * FROM TransmissionConfig WHERE CompanyCode = @p0 AND CashDeskCode = @p1", rs, n, CompanyCode, CashDeskCode) Then Return False
        If n = 0 Then
            GGlobal.GTI.SetError("No transmission configuration for the cash desk", "FindByCashDeskCode", CompanyCode.Value & "/" & CashDeskCode.Value)
            Return False
        End If
        If Config Is Nothing Then Config = New GTransmissionConfig
        Config.CompanyCode.SQLToVB(rs.rdoColumns("CompanyCode").Value)
        Config.CashDeskCode.SQLToVB(rs.rdoColumns("CashDeskCode").Value)
        Config.NetworkPath.SQLToVB(rs.rdoColumns("NetworkPath").Value)
        Config.UseFTP.SQLToVB(rs.rdoColumns("UseFtp").Value)
        Config.UserModem.SQLToVB(rs.rdoColumns("UserModem").Value)
        Config.Password.SQLToVB(rs.rdoColumns("Password").Value)
        Config.Current = CType(CInt(rs.rdoColumns("CurrentTransmission").Value), GDeclaration.ECurrentTransmission)
        Return True
    End Function

    ''' <summary>The configuration with which the cash desk Source reaches the cash desk Destination.</summary>
    Public Shared Function FindForDestination(ByVal Source As GData.GCashDesk, ByVal Destination As GData.GCashDesk, ByRef Config As GTransmissionConfig) As Boolean
        ' The row is chosen by the destination's company and code alone, so every sending desk
        ' reaches a given desk with the same configuration.
        Return FindByCashDeskCode(Destination.CompanyCode, Destination.Code, Config)
    End Function

    ''' <summary>
    ''' With GCommit the insert runs in a transaction of its own, ended with the insert's outcome;
    ''' without it the statement runs inside whatever transaction the caller holds.
    ''' </summary>
    Public Function AddNew(ByVal GCommit As Boolean) As Boolean
        If GCommit Then GGlobal.GTI.BeginTransaction()
        Dim ok As Boolean = GGlobal.GTI.ExecuteQuery("AddNew", "INSERT INTO TransmissionConfig (CompanyCode, CashDeskCode, NetworkPath, UseFtp, UserModem, Password, CurrentTransmission) VALUES (@p0, @p1, @p2, @p3, @p4, @p5, @p6)", CompanyCode, CashDeskCode, NetworkPath, UseFTP, UserModem, Password, CInt(Current))
        If GCommit Then GGlobal.GTI.EndTransaction(ok)
        Return ok
    End Function
End Class

Public Class GCollectionGTransmissionConfig
    Inherits GGenericCollection(Of GTransmissionConfig)
End Class

''' <summary>A cash desk that can be sent to, with its label and the means of its configuration (TMethod).</summary>
Public Class GCashDeskList
    Public CashDeskCode As New GBString
    Public CashDeskLabel As New GBString
    Public TMethod As GDeclaration.ECurrentTransmission
End Class

Public Class GCollectionGCashDeskList
    Inherits GGenericCollection(Of GCashDeskList)
End Class

''' <summary>The date up to which a partial transmission of a kind (TFunction) was done for a company (PartialTransDate).</summary>
Public Class GPartialTransDate
    Public CompanyCode As New GBString
    Public TFunction As GDeclaration.ETypeOfTransmission
    Public TransmissionDate As New GBDate

    ''' <summary>
    ''' Returns False both when the query fails and when no row matches, leaving the fields as they
    ''' were; TFunction takes Kind rather than the column value.
    ''' </summary>
    Friend Function Find(ByVal Company As GBString, ByVal Kind As GDeclaration.ETypeOfTransmission) As Boolean
        Dim rs As GMDBResultSet = Nothing
        Dim n As Integer
        If Not GGlobal.GTI.ExecuteQueryWithResult("FindPartialTransDate", "SELECT CompanyCode, TFunction, TransmissionDate FROM PartialTransDate WHERE CompanyCode = @p0 AND TFunction = @p1", rs, n, Company, CInt(Kind)) OrElse n = 0 Then Return False
        CompanyCode.SQLToVB(rs.rdoColumns("CompanyCode").Value)
        TFunction = Kind
        TransmissionDate.SQLToVB(rs.rdoColumns("TransmissionDate").Value)
        Return True
    End Function

    Public Function AddNew(ByVal GCommit As Boolean) As Boolean
        Return Save("INSERT INTO PartialTransDate (TransmissionDate, CompanyCode, TFunction) VALUES (@p0, @p1, @p2)", GCommit)
    End Function

    Public Function Update(ByVal GCommit As Boolean) As Boolean
        Return Save("UPDATE PartialTransDate SET TransmissionDate = @p0 WHERE CompanyCode = @p1 AND TFunction = @p2", GCommit)
    End Function

    Private Function Save(ByVal Query As String, ByVal GCommit As Boolean) As Boolean
        If GCommit Then GGlobal.GTI.BeginTransaction()
        Dim ok As Boolean = GGlobal.GTI.ExecuteQuery("PartialTransDate", Query, TransmissionDate, CompanyCode, CInt(TFunction))
        If GCommit Then GGlobal.GTI.EndTransaction(ok)
        Return ok
    End Function
End Class

''' <summary>
''' The mail settings of a company, in the section [ConfigMail_&lt;company&gt;] of
''' GLocalPath\LocalIni\GTransmission.ini: Sender, SmtpServer, SmtpPort, SmtpLogin, SmtpPassword, UseSSL.
''' </summary>
Public Class GConfigMail
    ''' <summary>
    ''' These start empty, so an object that has not been loaded fails IsValid.
    ''' </summary>
    Public Property Sender As String = ""
    Public Property SmtpServer As String = ""
    Public Property SmtpPort As Integer
    Public Property SmtpLogin As String = ""
    Public Property SmtpPassword As String = ""
    Public Property UseSSL As Boolean

    Private Shared Function Config() As GConfig
        Return New GConfig(GBGlobal.GB.ConcatDirectoryFile(GBGlobal.GB.GLocalPath, "LocalIni\GTransmission.ini"))
    End Function

    ''' <summary>
    ''' Reads the section ConfigMail_ followed by the company code (company A1 gives ConfigMail_A1).
    ''' A missing key is read as the default given (port 25, SSL off, empty strings). The result is
    ''' always True, so only IsValid tells SelectDestination whether mail can go.
    ''' </summary>
    Public Function Load(ByVal CompanyCode As String) As Boolean
        Dim file As GConfig = Config()
        Dim section As String = "ConfigMail_" & CompanyCode
        Dim port As Integer
        file.ReadString(section, "Sender", "", _Sender)
        file.ReadString(section, "SmtpServer", "", _SmtpServer)
        file.ReadLong(section, "SmtpPort", 25, port)
        _SmtpPort = port
        file.ReadString(section, "SmtpLogin", "", _SmtpLogin)
        file.ReadString(section, "SmtpPassword", "", _SmtpPassword)
        file.ReadBoolean(section, "UseSSL", False, _UseSSL)
        Return True
    End Function

    Public Function Save(ByVal CompanyCode As String) As Boolean
        Dim file As GConfig = Config()
        Dim section As String = "ConfigMail_" & CompanyCode
        ' And is used rather than AndAlso: all six keys are written even after one fails, and the
        ' result is True only when every write succeeded. The port goes in as text, which Load
        ' reads back with ReadLong.
        Return file.WriteString(section, "Sender", Sender) And file.WriteString(section, "SmtpServer", SmtpServer) And
               file.WriteString(section, "SmtpPort", CStr(SmtpPort)) And file.WriteString(section, "SmtpLogin", SmtpLogin) And
               file.WriteString(section, "SmtpPassword", SmtpPassword) And file.WriteBoolean(section, "UseSSL", UseSSL)
    End Function

    ''' <summary>Mail can be sent when a sender and a server are set.</summary>
    Public Function IsValid() As Boolean
        ' Port and login are not checked here. An empty login makes SendToEMail send without
        ' credentials, and a port of zero leaves the SMTP client's own port.
        Return Sender <> "" AndAlso SmtpServer <> ""
    End Function
End Class
