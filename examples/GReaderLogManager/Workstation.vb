Imports Microsoft.Win32

''' <summary>
''' A workstation of its own for the reader-log export, in the folder Root: the suite's registry
''' folders point at it and the DSNs the batch opens are put aside (both restored by Dispose);
''' GData.ini and GSDControl.ini as shipped (the SD370 kind), GReaderLogManager.ini as shipped set to
''' the window, domains and recipients given. It holds company 1 (its mail settings point at the
''' local SMTP server: SMTP_SERVER, default localhost; SMTP_PORT, default 2525) with cash desk 05
''' "Main gate", the access-control labels (domains 1 "Ski area" of operator 12 and 2 "North valley"
''' of operator 34, customer type 3 "Adult", validities 7 "Day" and 8 "Season") and, in the sales
''' database, four reader-log rows: one three days ago, two (domains 1 and 2) two days ago, one
''' yesterday.
''' </summary>
Public Class Workstation
    Implements IDisposable

    Private Const General As String = ".Default\Software\IXNOREL\GENERAL"
    Private ReadOnly _dsns() As String = {"GData", "GSafe", "GDevice", "GSale", "SD370", "GDCBlock", "GDCRide", "GDCBedDay", "GDCReservation", "GDCComm"}
    Private ReadOnly _saved As New Dictionary(Of String, Object)
    Private ReadOnly _savedDsns As New List(Of GDsn)
    Public ReadOnly Root As String

    Public Sub New(ByVal Root As String, ByVal Domains As String, ByVal NumberOfDays As Integer, ByVal Offset As Integer, ByVal MailTo As String, ByVal MailCc As String)
        Me.Root = Root
        Using key As RegistryKey = Registry.Users.CreateSubKey(General)
            For Each name As String In {"G7Path", "GPath", "GLocalPath", "GCurrentPath"}
                _saved(name) = key.GetValue(name)
                key.SetValue(name, Root)
            Next
        End Using
        For Each name As String In _dsns
            Dim dsn As GDsn = GDsn.GetDSN(name)
            If dsn IsNot Nothing Then _savedDsns.Add(dsn) : dsn.Delete()
        Next
        Dim bin As String = AppDomain.CurrentDomain.BaseDirectory
        For Each folder As String In {"ini", Path.Combine("Model", "ActionPad")}
            Directory.CreateDirectory(Path.Combine(Root, folder))
        Next
        File.Copy(Path.Combine(bin, "DB", "GData.ini"), Path.Combine(Root, "ini", "GData.ini"))
        File.Copy(Path.Combine(bin, "GSDControl.ini"), Path.Combine(Root, "ini", "GSDControl.ini"))
        Call New GConfig(Path.Combine(Root, "ini", "GSDControl.ini")).WriteString("AccessControl", "Type", "1")
        File.Copy(Path.Combine(bin, "GReaderLogManager.ini"), Path.Combine(Root, "ini", "GReaderLogManager.ini"))
        Dim ini As New GConfig(Path.Combine(Root, "ini", "GReaderLogManager.ini"))
        ini.WriteString("Frequency", "NumberOfDays", CStr(NumberOfDays))
        ini.WriteString("Frequency", "Offset", CStr(Offset))
        If Domains IsNot Nothing Then ini.WriteString("Domain", "Domains", Domains)
        ini.WriteString("Mail", "To", MailTo)
        ini.WriteString("Mail", "Cc", MailCc)

        GBGlobal.GB.SetNoMsgBoxForError()
        Dim gd As GData.GGData = New GData.GDGlobal().GD
        Check(gd.Init(), "GD.Init")
        Dim company As New GData.GCompany
        company.Code.Value = "1" : company.Name.Value = "Ski area"
        company.Mail.Value = "readerlog@ski.example"
        company.MailServerName.Value = If(Environment.GetEnvironmentVariable("SMTP_SERVER"), "localhost")
        company.MailServerPort = CInt(If(Environment.GetEnvironmentVariable("SMTP_PORT"), "2525"))
        Check(company.AddNew(True), "company")
        Check(gd.FindCompany(company.Code, company), "FindCompany")
        Dim cashDesk As New GData.GCashDesk
        cashDesk.CompanyCode.Value = "1" : cashDesk.Code.Value = "05" : cashDesk.Label.Value = "Main gate"
        Check(cashDesk.AddNew(True), "cash desk")

        Dim control As GSDControl.GGSDControl = New GSDControl.GSDGlobal().GGSDC
        Check(control.Init(), "GGSDC.Init")
        Using db As New GMDB
            Check(db.Init("SD370"), "SD370")
            db.ExecuteQuery("INSERT INTO ACSkiDomain (SDDomainCode, SDCompanyID, CompanyCode, SDLabel) VALUES (1, 12, '1', 'Ski area')")
            db.ExecuteQuery("INSERT INTO ACSkiDomain (SDDomainCode, SDCompanyID, CompanyCode, SDLabel) VALUES (2, 34, '', 'North valley')")
            db.ExecuteQuery("INSERT INTO ACSkiCustomerType (SDInternalRef, SDLabel) VALUES (3, 'Adult')")
            db.ExecuteQuery("INSERT INTO ACSkiValidity (SDInternalRef, SDLabel, SDDomainCode, SDLawControl) VALUES (7, 'Day', 1, 0)")
            db.ExecuteQuery("INSERT INTO ACSkiValidity (SDInternalRef, SDLabel, SDDomainCode, SDLawControl) VALUES (8, 'Season', 1, 0)")
        End Using

        Dim sale As GSale.GGSale = New GSale.GSLGlobal().GSL
        Check(sale.Init(), "GSL.Init")
        Using db As New GMDB
            Check(db.Init("GSale"), "GSale")
            ' Read date, issuer, domain, card, permission, customer type, validity, depot, reservation, validity start and end.
            For Each row As Object() In {
                New Object() {Today.AddDays(-3).AddHours(10.25), 12, 1, "3-0012345678", "3-12-345-6", 3, 7, False, False, Today.AddDays(-3), Today.AddDays(-3)},
                New Object() {Today.AddDays(-2).AddHours(9.5), 12, 1, "3-0012345679", "3-12-346-1", 3, 8, False, False, Today.AddDays(-30), Today.AddDays(100)},
                New Object() {Today.AddDays(-2).AddHours(11), 34, 2, "3-0087654321", "3-34-17-2", 3, 7, False, False, Today.AddDays(-2), Today.AddDays(-2)},
                New Object() {Today.AddDays(-1).AddHours(14.75), 34, 1, "3-0012345680", "3-34-18-9", 3, 7, True, True, Today.AddDays(-1), Nothing}}
                Check(db.ExecuteQueryWithParameters("INSERT INTO ReaderLog (CompanyCode, CashDeskCode, ReadDate, IssuerControlId, DomainNumber, CardNumber, PermissionSerialNumber, CustomerSDRef, ValiditySDRef, Depot, Reservation, StartValidityDate, EndValidityDate) VALUES ('1', '05', @p0, @p1, @p2, @p3, @p4, @p5, @p6, @p7, @p8, @p9, @p10)", row), "ReaderLog")
            Next
        End Using
    End Sub

    Private Shared Sub Check(ByVal ok As Boolean, ByVal what As String)
        If Not ok Then Throw New InvalidOperationException(what & " failed: " & GBGlobal.GB.Error.ToString())
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Call New GData.GDGlobal().GD.DisconnectDB()
        Call New GSDControl.GSDGlobal().GGSDC.DisconnectDB()
        Call New GSale.GSLGlobal().GSL.DisconnectDB()
        Call New GSafe.GSGlobal().GSA.DisconnectDB()
        For Each name As String In _dsns
            GDsn.GetDSN(name)?.Delete()
        Next
        For Each dsn As GDsn In _savedDsns
            dsn.Save(False)
        Next
        Using key As RegistryKey = Registry.Users.CreateSubKey(General)
            For Each name As String In _saved.Keys
                If _saved(name) Is Nothing Then key.DeleteValue(name, False) Else key.SetValue(name, _saved(name))
            Next
        End Using
    End Sub
End Class
