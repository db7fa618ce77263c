Imports Microsoft.Win32
Imports GTransmission
Imports TD = GTransmission.GDeclaration

''' <summary>
''' A site of its own (registry folders, season 2026, the model transfer file in G7Path) on which
''' GT.Init and GT.InitGA run once for company 1, as the transmission program does at login.
''' </summary>
Public Class SiteFixture
    Implements IDisposable

    ''' <summary>
    ''' Registry key under HKEY_USERS\.Default whose folder values the constructor records before
    ''' changing them and Dispose puts back, so the run leaves the machine's settings as it found
    ''' them.
    ''' </summary>
    Private Const General As String = ".Default\Software\IXNOREL\GENERAL"
    ''' <summary>
    ''' DSN names the fixture removes before the run and again in Dispose; any that already existed
    ''' is kept in _savedDsns and saved back at the end.
    ''' </summary>
    Private ReadOnly _dsns() As String = {"GTransmission", "GAccount1", "_TMP", "GSCashState", "GTransmissionTests"}
    ''' <summary>
    ''' Temporary root with a random eight-character suffix, so runs never share files; every site
    ''' folder and the model database are created under it.
    ''' </summary>
    Public ReadOnly Root As String = Path.Combine(Path.GetTempPath(), "gtransmissiontest" & Guid.NewGuid().ToString("N").Substring(0, 8))
    Public ReadOnly GT As GGTransmission = GTGlobal.GT
    ''' <summary>
    ''' Registry values found before the run, Nothing where a value was absent; Dispose reads this
    ''' to choose between restoring and deleting.
    ''' </summary>
    Private ReadOnly _saved As New Dictionary(Of String, Object)
    Private ReadOnly _savedDsns As New List(Of GDsn)

    Public Sub New()
        ' The four folder values are recorded before UseSite overwrites them; GetValue gives
        ' Nothing for a value that is not there.
        Using key As RegistryKey = Registry.Users.CreateSubKey(General)
            For Each name As String In {"G7Path", "GPath", "GLocalPath", "GCurrentPath"}
                _saved(name) = key.GetValue(name)
            Next
        End Using
        For Each name As String In _dsns
            Dim saved As GDsn = GDsn.GetDSN(name)
            ' An existing DSN with a test name is set aside and deleted, so the run starts without
            ' it; the kept copy is saved back in Dispose.
            If saved IsNot Nothing Then _savedDsns.Add(saved) : saved.Delete()
        Next
        ' The model transfer file is copied from the test output into g7\modeldb, the folder that
        ' UseSite points G7Path at.
        Directory.CreateDirectory(Path.Combine(Root, "g7", "modeldb"))
        File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "modeldb", "GImportExport.mdb"), Path.Combine(Root, "g7", "modeldb", "GImportExport.mdb"))
        ' UseSite has to come before GT.Init, so the registry paths, the season file and GBasic
        ' are ready when the transmission program starts.
        UseSite("site")
        ' Failures are expected back through the Error objects, so message boxes are turned off
        ' before any Init can raise one.
        GBGlobal.GB.SetNoMsgBoxForError()
        ' Init and InitGA for company 1 run once for the whole test class; if either fails, the
        ' fixture fails with the error text and so does every test.
        Assert.True(GT.Init(), GT.Error.ToString())
        Assert.True(GT.InitGA(New GBString("1")), GAccount.GAGlobal.GA.Error.ToString())
    End Sub

    ''' <summary>Points GPath (and GLocalPath) at a site folder of Root, season 2026, and starts GBasic on it.</summary>
    Public Sub UseSite(ByVal site As String)
        ' The INI folder is created first because WriteAllText does not create directories;
        ' GSeason.ini gives the season code under [Season].
        Directory.CreateDirectory(Path.Combine(Root, site, "INI"))
        File.WriteAllText(Path.Combine(Root, site, "INI", "GSeason.ini"), "[Season]" & vbCrLf & "Code=2026" & vbCrLf)
        Using key As RegistryKey = Registry.Users.CreateSubKey(General)
            ' G7Path always points at the shared g7 folder, while the three site paths follow the
            ' site argument, so switching to another site changes only the site data.
            key.SetValue("G7Path", Path.Combine(Root, "g7"))
            For Each name As String In {"GPath", "GCurrentPath", "GLocalPath"}
                key.SetValue(name, Path.Combine(Root, site))
            Next
        End Using
        ' GBasic is started again after the registry change so it reads the new paths; calling
        ' UseSite again is how a test moves between sites.
        GBGlobal.GB.Init(False)
    End Sub

    ''' <summary>The rows of a table of the transfer file.</summary>
    Public Function TransferRows(ByVal table As String) As DataTable
        Dim rows As DataTable = Nothing
        ' The GTransmissionTests DSN is pointed at the transfer file under
        ' g7\Model\PartialDataTransfer, where the export is expected to write, and saved before
        ' GMDB opens it.
        GDsn.MakeDsnAccess("GTransmissionTests", Path.Combine(Root, "g7", "Model", "PartialDataTransfer", "GImportExport.mdb")).Save(False)
        Using mdb As New GMDB
            ' AndAlso runs the query only on an open connection; if either step fails, rows stays
            ' Nothing and the assertion shows GBasic's error.
            Assert.True(mdb.Init("GTransmissionTests") AndAlso mdb.ExecuteQueryWithResultNoNbr("SELECT * FROM " & table, rows), GBGlobal.GB.Error.ToString())
        End Using
        Return rows
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Both connections are closed first, before their DSNs are deleted and their files under
        ' Root are removed.
        GT.DisconnectDB()
        GAccount.GAGlobal.GA.DisconnectDB()
        For Each name As String In _dsns
            ' ?. skips a test DSN that no longer exists; after these deletions, the DSNs found at
            ' start-up are saved back.
            GDsn.GetDSN(name)?.Delete()
        Next
        For Each dsn As GDsn In _savedDsns
            dsn.Save(False)
        Next
        Using key As RegistryKey = Registry.Users.CreateSubKey(General)
            For Each name As String In _saved.Keys
                ' A value that was absent before the run is deleted, with False meaning no error
                ' if it is already gone; otherwise the old value is written back.
                If _saved(name) Is Nothing Then key.DeleteValue(name, False) Else key.SetValue(name, _saved(name))
            Next
        End Using
        ' An IOException while removing Root is caught and ignored, so a file still held open does
        ' not fail the teardown of the test class.
        Try
            Directory.Delete(Root, True)
        Catch ex As IOException
        End Try
    End Sub
End Class

Public Class GTransmissionTests
    Implements IClassFixture(Of SiteFixture)

    Private ReadOnly _site As SiteFixture
    ''' <summary>
    ''' Company code 1, the company InitGA opened, and the one whose closings the exports below
    ''' select.
    ''' </summary>
    Private ReadOnly _company As New GBString("1")

    Public Sub New(ByVal site As SiteFixture)
        _site = site
    End Sub

    ''' <summary>A closed closing (sent to accounting) with one sale, in the accounting database of company 1.</summary>
    Private Sub AddClosing(ByVal company As String, ByVal ref As String, ByVal day As Date)
        ' The two status flags are combined with Or; in the export test, a closing with this
        ' status is copied to the transfer file.
        Dim status As Integer = TD.ECashStateState.ECSTS_CLOSED Or TD.ECashStateState.ECSTS_SEND
        Dim ga As GMDB = GAccount.GAGlobal.GA.MDB
        Assert.True(ga.ExecuteQueryWithParameters("INSERT INTO CashState (CompanyCode, InternalRef, AccountingDate, Status) VALUES (@p0, @p1, @p2, @p3)", company, ref, day, status), GBGlobal.GB.Error.ToString())
        ' The sale is linked to its closing by CashState_InternalRef; its own ref is the closing's
        ' ref plus "-S", which the export assertions look for.
        Assert.True(ga.ExecuteQueryWithParameters("INSERT INTO SaleOperation (CashState_InternalRef, InternalRef, Amount) VALUES (@p0, @p1, 45)", ref, ref & "-S"), GBGlobal.GB.Error.ToString())
    End Sub

    <Fact>
    Public Sub PartialExportCopiesTheClosingsOfItsRangeAndCompanyAndMarksThemSent()
        Dim day As New GBDate(New Date(2026, 12, 1))
        ' Three closings: A1 is in range for company 1, A2 is in range but for company 2, and A3
        ' is for company 1 but one day later. Only A1 must reach the transfer file.
        AddClosing("1", "A1", day.Value)
        AddClosing("2", "A2", day.Value)
        AddClosing("1", "A3", day.Value.AddDays(1))

        ' Start and end are the same day; eOK is the result when matching closings were copied.
        Assert.Equal(TD.EFunctionReturn.eOK, _site.GT.CreateAccountingPEBase(_company, day, day))
        Assert.Equal({"A1"}, _site.TransferRows("CashState").Rows.Cast(Of DataRow)().Select(Function(r) CStr(r("InternalRef"))))
        Assert.Equal({"A1-S"}, _site.TransferRows("SaleOperation").Rows.Cast(Of DataRow)().Select(Function(r) CStr(r("InternalRef"))))
        Dim ptd As New GPartialTransDate
        ' Marking is a separate step after the export; the assertions below check that it sets
        ' BAlreadySent and saves the transmission date.
        Assert.True(_site.GT.MarkAndSaveAccounting(_company, ptd, day, day), _site.GT.Error.ToString())

        Dim rs As GMDBResultSet = Nothing
        ' Only A1 may have BAlreadySent set: the first row is A1 and the result set ends right
        ' after it, so A2 and A3 stay unsent.
        GAccount.GAGlobal.GA.ExecuteQueryWithResult("SELECT InternalRef FROM CashState WHERE BAlreadySent <> 0", rs, 0)
        Assert.Equal("A1", CStr(rs.rdoColumns("InternalRef").Value))
        rs.MoveNext()
        Assert.True(rs.EOF)
        Dim saved As New GPartialTransDate
        ' The partial transmission date saved for company 1's accounting export is read back and
        ' must equal the day exported.
        Assert.True(_site.GT.FindPartialTransDate(_company, TD.ETypeOfTransmission.ETAccountingExport, saved))
        Assert.Equal(day.Value, saved.TransmissionDate.Value)
    End Sub

    <Fact>
    Public Sub SecondExportOfTheSameRangeFindsNothing()
        ' This test uses a different month from the other export test, so their closings, in the
        ' same shared accounting database, never fall into each other's range.
        Dim day As New GBDate(New Date(2026, 11, 1))
        AddClosing("1", "B1", day.Value)
        Assert.Equal(TD.EFunctionReturn.eOK, _site.GT.CreateAccountingPEBase(_company, day, day))
        Assert.True(_site.GT.MarkAndSaveAccounting(_company, New GPartialTransDate, day, day), _site.GT.Error.ToString())

        ' After marking, the same range has no unsent closing left, and CreateAccountingPEBase
        ' then returns eExceptionReturn instead of eOK.
        Assert.Equal(TD.EFunctionReturn.eExceptionReturn, _site.GT.CreateAccountingPEBase(_company, day, day))
    End Sub

    <Fact>
    Public Sub ModelReadFromItsIniGivesItsMenuDirectionAndModes()
        Dim ini As String = Path.Combine(_site.Root, "Model.ini")
        ' The model INI gives a code, a label with an & accelerator, menu index 3, Direction 2,
        ' three enabled options and one file pattern under [Files].
        File.WriteAllText(ini, "[Model]" & vbCrLf & "Code=#PHOT" & vbCrLf & "Label=&Photos" & vbCrLf & "MenuIndex=3" & vbCrLf & "Direction=2" & vbCrLf &
                          "EnablePlanning=1" & vbCrLf & "EnableSendNetwork=1" & vbCrLf & "UseValidation=1" & vbCrLf & "[Files]" & vbCrLf & "File1=Photos\*.jpg" & vbCrLf)
        Dim model As New GTransmissionModel
        Assert.True(model.Init(ini, "1"), _site.GT.Error.ToString())

        ' MenuLabel is expected to equal Label, accelerator included.
        Assert.Equal({"#PHOT", "&Photos", "&Photos", "3"}, {model.Code, model.Label, model.MenuLabel, CStr(model.MenuIndex)})
        Assert.Equal(GTransmissionModel.ETransmissionDirection.ETSendNetwork, model.Direction)
        ' EnableTransDisk and EnableReceiveNetwork are absent from the INI and come out False;
        ' Direction=2 read above gives ETSendNetwork.
        Assert.Equal({True, False, True, False, True}, {model.EnablePlanning, model.EnableTransDisk, model.EnableSendNetwork, model.EnableReceiveNetwork, model.UseValidation})
        ' No Photos\*.jpg file exists, so the search finds nothing and leaves "Nothing to send" as
        ' the transmission error.
        Assert.False(model.SearchLocalFiles())
        Assert.Equal("Nothing to send", _site.GT.Error.message.Message)
    End Sub

    <Fact>
    Public Sub CashStateZippedAndUnzippedKeepsItsData()
        ' A closed shift of ANNA at cash desk 02 (its own database, from GSale's schema), with one sale of 45 EUR.
        Dim day As New GBDate(New Date(2026, 12, 3))
        ' The shift database goes into the site's DB\1 folder for that day, under a name built
        ' from company, user code, model, desk and position.
        Dim folder As String = Path.Combine(_site.Root, "site", "DB", "1", "20261203")
        ' A temporary DSN on GSale.MDB in Root lets the shift be written through GMDB before the
        ' file is moved to where the shift search looks.
        Dim made As GDsn = GDsn.MakeDsnAccess("GTransmissionTests", Path.Combine(_site.Root, "GSale.MDB"))
        made.Save(False)
        Using mdb As New GMDB
            Assert.True(mdb.Init(made.Name), GBGlobal.GB.Error.ToString())
            ' The status 4 written here is checked twice later: sending must keep it and add the
            ' transmit flag, and receiving must bring it back unchanged.
            mdb.ExecuteQueryWithParameters("INSERT INTO SCashState (CompanyCode, InternalRef, UserCode, CashDeskCode, CashDeskModelCode, PositionNumber, AccountingDate, Status) VALUES ('1', 'S-9', 'ANNA', '02', 'M1', 1, @p0, 4)", day)
            mdb.ExecuteQueryWithParameters("INSERT INTO SOperation (SCashState_InternalRef, OperationType, Amount, CurrencyCode) VALUES ('S-9', @p0, 45, 'EUR')", CInt(GSale.GDeclaration.EOperation.Sale))
        End Using
        Directory.CreateDirectory(folder)
        ' The move comes after the Using block has closed the connection to the file.
        File.Move(Path.Combine(_site.Root, "GSale.MDB"), Path.Combine(folder, "1-ANNA-M1-02-1.mdb"))
        Dim gsl As GSale.GGSale = New GSale.GSLGlobal().GSL
        Dim shifts As New GSale.GCollectionGSCashState
        Dim shift As New GSale.GSCashState
        ' The shift for company 1 on that day is read back from the moved file and added to the
        ' collection that CopyCashState sends.
        Assert.True(gsl.FindFirstSCashStateWithDate(_company, day, True, "", shift))
        shifts.Add(shift)

        ' Sent to the removable drive, then received on the master (site 01).
        GBGlobal.GB.Drive = Path.Combine(_site.Root, "drive")
        ' GB.Drive names the removable drive folder; sending for desk 02 must keep the shift's
        ' original status bits and add eStatusSCashStateTransmit.
        Assert.True(_site.GT.CopyCashState(Nothing, shifts, New GBString("02"), True), _site.GT.Error.ToString())
        Assert.Equal(4 Or GSale.GDeclaration.EStatus.eStatusSCashStateTransmit, shift.Status)
        ' Exactly one package must exist, named with the company first and -CashState- in it;
        ' Single fails on none or several.
        Dim sent As String = Directory.GetFiles(Path.Combine(_site.Root, "drive"), "1*-CashState-*.g7data").Single()
        Try
            ' The package is received on a separate "master" site, so the shift is read from that
            ' site's own data; Finally switches back so later tests see the original site.
            _site.UseSite("master")
            Dim desk As String = "", wrongDesk As Boolean, wrongSeason As Boolean, wrongUser As String = ""
            Assert.True(gsl.UnZIPCashState(sent, _company, New GBString("01"), desk, wrongDesk, wrongSeason, wrongUser), GBGlobal.GB.Error.ToString())
            ' Unzipping as desk 01 must report the sending desk 02, with no desk or season
            ' mismatch and an empty wrong-user value.
            Assert.Equal({"02", "False", "False", ""}, {desk, CStr(wrongDesk), CStr(wrongSeason), wrongUser})

            ' The lookup uses company, day, user, model, desk and position 1, which shows the
            ' identity fields survived the trip.
            Assert.True(gsl.GetSCashState(_company, day, New GBString("ANNA"), New GBString("M1"), New GBString("02"), 1))
            Dim received As GSale.GSCashState = gsl.SCashState
            Assert.Equal({"S-9", "ANNA", "M1", "02", "1", "4"}, {received.InternalRef.Value, received.UserCode.Value, received.CashDeskModelCode.Value, received.CashDeskCode.Value, CStr(received.PositionNumber), CStr(received.Status)})
            Dim euro As New GData.GCurrency
            euro.Code.Value = "EUR"
            Dim turnover, turnover2 As Double
            Assert.True(gsl.CalculateTurnOver(euro, Nothing, turnover, turnover2))
            ' A EUR turnover of 45, the single sale's amount, shows the operation rows were
            ' received too.
            Assert.Equal(45.0, turnover)
            ' The shift database is disconnected before Finally switches site, so none stays open.
            gsl.DisconnectSCashState()
        Finally
            _site.UseSite("site")
        End Try
    End Sub

    <Fact>
    Public Sub SendingToAFolderThatDoesNotExistFails()
        Dim config As New GTransmissionConfig
        config.Current = TD.ECurrentTransmission.ENetworkPath
        config.NetworkPath.Value = Path.Combine(_site.Root, "nowhere")

        ' A network path that does not exist must make SelectDestination fail, with "Destination
        ' not accessible" as the message and the path itself in Error.Info.
        Assert.False(_site.GT.TransNet.SelectDestination(config, New GData.GCashDesk))
        Assert.Equal("Destination not accessible", _site.GT.Error.message.Message)
        Assert.Equal(config.NetworkPath.Value, _site.GT.Error.Info)
    End Sub

    ''' <summary>
    ''' The local servers of .ci/services: FTP (FTP_SERVER, default localhost:2121, user and password
    ''' transmission, files in FTP_FOLDER, default /tmp/enterprise-ftp) and SMTP (SMTP_SERVER, default
    ''' localhost, SMTP_PORT 2525, messages in MAIL_FOLDER/new, default /tmp/enterprise-mail). The
    ''' file's name begins with #, as every model's code does.
    ''' </summary>
    <Fact>
    Public Sub FtpAndMailDestinationsDeliverAFile()
        ' Reads a server setting from the environment and uses the given default when the variable
        ' is not set.
        Dim setting As Func(Of String, String, String) = Function(variable, value) If(Environment.GetEnvironmentVariable(variable), value)
        ' Each run uses a new file name starting with #, so earlier deliveries left in the shared
        ' server folders cannot match.
        Dim name As String = "#GT" & Guid.NewGuid().ToString("N").Substring(0, 8) & ".g7data"
        Dim local As String = Path.Combine(_site.Root, name)
        File.WriteAllText(local, "package")
        Dim ftp As New GTransmissionConfig
        ' FTP is chosen as a network path with UseFTP; NetworkPath then holds host and port, and
        ' UserModem and Password hold the login.
        ftp.CompanyCode.Value = "1" : ftp.Current = TD.ECurrentTransmission.ENetworkPath : ftp.UseFTP.Value = True
        ftp.NetworkPath.Value = setting("FTP_SERVER", "localhost:2121") : ftp.UserModem.Value = "transmission" : ftp.Password.Value = "transmission"
        Dim net As GTransNet = _site.GT.TransNet
        ' Selecting the destination, checking WorkTrans and sending are chained with AndAlso, so
        ' the first failure stops the chain and its error is shown.
        Assert.True(net.SelectDestination(ftp, New GData.GCashDesk) AndAlso net.IsDestinationOK(TD.EPathType.EPTWorkTrans, "", "") AndAlso
                    net.SendFile(TD.EPathType.EPTWorkTrans, local, name, GTransNet.ECheckCopy.ECCNone, True), _site.GT.Error.ToString())
        ' The FTP server stores the file in a WorkTrans folder under its root; the test reads it
        ' back there and deletes it.
        Dim sent As String = Path.Combine(setting("FTP_FOLDER", "/tmp/enterprise-ftp"), "WorkTrans", name)
        Assert.Equal("package", File.ReadAllText(sent))
        File.Delete(sent)

        Dim mail As GConfigMail = _site.GT.ConfigMail
        mail.Sender = "site@localhost" : mail.SmtpServer = setting("SMTP_SERVER", "localhost") : mail.SmtpPort = CInt(setting("SMTP_PORT", "2525"))
        ' Mail settings are saved for company 1 before a mail destination for that company is
        ' selected.
        Assert.True(mail.Save("1"))
        Dim address As New GTransmissionConfig
        ' For message exchange, NetworkPath holds the recipient address instead of a folder.
        address.CompanyCode.Value = "1" : address.Current = TD.ECurrentTransmission.EMessageExchange : address.NetworkPath.Value = "master@localhost"
        Assert.True(net.SelectDestination(address, New GData.GCashDesk) AndAlso net.SendFile(TD.EPathType.EPTWorkTrans, local, name, GTransNet.ECheckCopy.ECCNone, True), _site.GT.Error.ToString())
        Dim inbox As String = Path.Combine(setting("MAIL_FOLDER", "/tmp/enterprise-mail"), "new")
        ' Any message in the server's new folder that contains the file name counts as delivered.
        Assert.Contains(Directory.GetFiles(inbox), Function(f) File.ReadAllText(f).Contains(name))
        ' The session is closed only after both sends.
        net.CloseSession()
    End Sub
End Class
