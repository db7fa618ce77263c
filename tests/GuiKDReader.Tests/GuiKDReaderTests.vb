Imports Microsoft.Win32
Imports GuiKDReader
Imports GuiKDReaderExample
Imports GKDLibCS

''' <summary>
''' The example's workstation (KDReaderWorkstation, the DTA database on an Access DSN) in a folder of
''' its own, the shared registry's folders and DSNs put aside and restored, with the databases
''' connected as the kiosk connects them.
''' </summary>
Public Class KDReaderFixture
    Implements IDisposable

    Private Const General As String = ".Default\Software\IXNOREL\GENERAL"
    ''' <summary>
    ''' These DSNs are deleted before Setup and re-saved from _savedDsns in Dispose.
    ''' </summary>
    Private ReadOnly _dsns() As String = {"GData", "GSafe", "GDevice", "GSale", "SD370", "GDta", "GDCBlock", "GDCRide", "GDCBedDay", "GDCReservation", "GDCComm"}
    Public ReadOnly Root As String = Path.Combine(Path.GetTempPath(), "guikdreadertest" & Guid.NewGuid().ToString("N").Substring(0, 8))
    ''' <summary>
    ''' Chip 3, number 12345678. The WDL insert uses the same number as kcnr, and the reader log
    ''' card "3-12345678" matches it.
    ''' </summary>
    Public ReadOnly Card As New RFDataCarrier(New DataCarrierDescriptor(3, 12345678UL))
    Private ReadOnly _saved As New Dictionary(Of String, Object)
    Private ReadOnly _savedDsns As New List(Of GDsn)

    Public Sub New()
        Using key As RegistryKey = Registry.Users.CreateSubKey(General)
            For Each name As String In {"G7Path", "GPath", "GLocalPath", "GCurrentPath"}
                _saved(name) = key.GetValue(name)
            Next
        End Using
        For Each name As String In _dsns
            Dim saved As GDsn = GDsn.GetDSN(name)
            ' Unlike the service fixture, existing DSNs are deleted at once, so only the test
            ' definitions exist while the tests run.
            If saved IsNot Nothing Then _savedDsns.Add(saved) : saved.Delete()
        Next
        KDReaderWorkstation.Setup(Root, False)
        ' AndAlso stops at the first failed init. GB.Error then explains that failure in the
        ' assertion message.
        Assert.True(New GSale.GSLGlobal().GSL.ConnectDB() AndAlso GDta.GGDta.Init() AndAlso New GSDControl.GSDGlobal().GGSD370.InitSD370("1"), GBGlobal.GB.Error.ToString())
        GGlobal.InitGDtaAnd370Ok = True
    End Sub

    Public Sub Execute(ByVal dsn As String, ByVal sql As String, ByVal ParamArray values() As Object)
        Using db As New GMDB
            Assert.True(db.Init(dsn) AndAlso db.ExecuteQueryWithParameters(sql, values), GBGlobal.GB.Error.ToString())
        End Using
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The three connections are closed before their DSNs are deleted and the old ones saved
        ' back.
        Call New GData.GDGlobal().GD.DisconnectDB()
        Call New GSDControl.GSDGlobal().GGSDC.DisconnectDB()
        Call New GSale.GSLGlobal().GSL.DisconnectDB()
        For Each name As String In _dsns
            GDsn.GetDSN(name)?.Delete()
        Next
        For Each saved As GDsn In _savedDsns
            saved.Save(False)
        Next
        Using key As RegistryKey = Registry.Users.CreateSubKey(General)
            For Each name As String In _saved.Keys
                If _saved(name) Is Nothing Then key.DeleteValue(name, False) Else key.SetValue(name, _saved(name))
            Next
        End Using
        Directory.Delete(Root, True)
    End Sub
End Class

''' <summary>
''' All tests share one fixture, so rows inserted by one test stay for the others.
''' ProducedReservationIsNotShown removes its WDL row itself.
''' </summary>
Public Class GuiKDReaderTests
    Implements IClassFixture(Of KDReaderFixture)

    Private ReadOnly _fixture As KDReaderFixture

    Public Sub New(ByVal fixture As KDReaderFixture)
        _fixture = fixture
    End Sub

    ''' <summary>
    ''' Asks the current access control for the card's permissions under company "1" and converts
    ''' each view for display.
    ''' </summary>
    Private Function Permissions(ByVal card As RFDataCarrier) As List(Of PermissionData)
        Dim result As New List(Of PermissionData)
        For Each view As GSDControl.PermissionView In GSDControl.GAccessControl.CurrentAccessControl.GetKeycardPermissions("1", card).Permissions
            result.Add(PermissionData.PrepareData(card, view))
        Next
        Return result
    End Function

    <Fact>
    Public Sub PermissionDataOfDayPointsAndSections()
        _fixture.Execute("SD370", "INSERT INTO ACSkiValidity (SDInternalRef, SDLabel, SDDomainCode, SDLawControl) VALUES (9, 'Points', 1, 4)")
        _fixture.Execute("SD370", "INSERT INTO ACSkiCredit (SDLawControl, SDInternalRef, SDRefUnit, SDNumberOfUnit) VALUES (4, 9, 0, 10)")
        ' Validity 9 ("Points", law control 4, a credit of 10 units) is attached to a permission
        ' on chip 3, serial 555, valid only today.
        _fixture.Execute("SD370", "INSERT INTO ACSkiPermission (PermissionId, SDChid, SDSerialNumber, CompanyCode, TicketCode, TicketUsage, SDCustomerType, SDValidity, StartValidityDate, EndValidityDate, IsDeposit) VALUES ('12_5_3', 3, '555', '1', 'PTS', 0, 3, 9, @p0, @p0, 0)", Today)
        Dim onCard As List(Of PermissionData) = Permissions(_fixture.Card)
        ' The fixture card's first two permissions are expected in order: the day pass, then the
        ' sections permission.
        Dim day As PermissionData = onCard(0), sections As PermissionData = onCard(1)
        Dim points As PermissionData = Permissions(New RFDataCarrier(New DataCarrierDescriptor(3, 555UL)))(0)
        Assert.Equal({"Adult Day", "0.13"}, {day.strSkipass, day.strValidity})
        Assert.True(day.IsValid AndAlso points.IsValid AndAlso sections.IsValid)
        ' The 10 units of the credit row appear as "10 day".
        Assert.Equal({"Points", "10 day"}, {points.Conso(0).Name, points.Conso(0).Value})
        Assert.Equal({"Glacier 4 0.12", "Valley 2 0.12"}, sections.Conso.ConvertAll(Function(c) c.Name & " " & c.Value).ToArray())
        ' The last usage is expected to be yesterday, formatted dd/MM/yyyy.
        Assert.Equal("0.9 : " & Today.AddDays(-1).ToString("dd/MM/yyyy"), sections.strLastUsage)
    End Sub

    <Fact>
    Public Sub EndOfValidityOfReservation()
        Dim resa As Reservation = Read.GetReservations(_fixture.Card.Descriptor.ToStringWithLuhnNumber(), "0")(0)
        Assert.Equal({"Adult 3 days", KDReaderWorkstation.ReservationSerialNumber}, {resa.strSkipass, resa.PermissionSerialNumber})
        Assert.Equal(Today.AddDays(2), resa.ValidityEndDate)
    End Sub

    <Fact>
    Public Sub ProducedReservationIsNotShown()
        ' Three permissions before the WDL row is added; afterwards the reservation drops out and
        ' two remain.
        Assert.Equal(3, Read.ReadPermissions(_fixture.Card).Count)
        _fixture.Execute("SD370", "INSERT INTO WDL (ktja, kcnr, psnr, prdt) VALUES (1, 12345678, @p0, @p1)", KDReaderWorkstation.ReservationSerialNumber, Now)
        Dim shown As List(Of PermissionData) = Read.ReadPermissions(_fixture.Card)
        ' The row is deleted before asserting, so a failure does not leave it for other tests.
        _fixture.Execute("SD370", "DELETE FROM WDL")
        Assert.Equal({"Adult Day", "Adult Sections"}, shown.ConvertAll(Function(p) p.strSkipass).ToArray())
    End Sub

    <Fact>
    Public Sub ReaderLogIsQueuedWhileSalesDatabaseIsDown()
        Dim sale As GSale.GGSale = New GSale.GSLGlobal().GSL
        Dim queue As String = Path.Combine(_fixture.Root, "GUIKDReader", "ReaderLog.xml")
        Assert.True(ReaderLogManager.Init())
        ' The logger is initialised while the database is up; disconnecting afterwards forces
        ' AddNew to write the XML queue under Root.
        sale.DisconnectDB()
        ReaderLogManager.AddNew(New GSale.GReaderLog With {.CompanyCode = "1", .CashDeskCode = "999", .ReadDate = Now, .CardNumber = "3-12345678", .PermissionSerialNumber = "3-12-5-1"})
        Assert.True(File.Exists(queue))
        Assert.True(sale.ConnectDB())
        ' After reconnecting, RetryPending must send the queued entry and remove the queue file.
        ReaderLogManager.RetryPending()
        Assert.False(File.Exists(queue))
        Dim rs As GMDBResultSet = Nothing
        Using db As New GMDB
            Assert.True(db.Init("GSale") AndAlso db.ExecuteQueryWithResultNoNbr("SELECT PermissionSerialNumber FROM ReaderLog", rs))
        End Using
        Assert.Equal("3-12-5-1", GBString.ConvertFromSQL(rs.rdoColumns(0).Value))
    End Sub

    <Fact>
    Public Sub ReportFillsPlaceholders()
        ' The template path is relative to the test's working directory.
        Dim report As New ReportBuilder(Path.Combine("DesignReport", "GuiKDReader", "GuiKDReaderReport.txt"))
        Dim text As String = report.MakeReport(_fixture.Card, Permissions(_fixture.Card).GetRange(0, 1))
        Assert.Contains("Card " & _fixture.Card.Descriptor.ToStringWithLuhnNumber() & vbCrLf & "Adult Day" & vbCrLf & "Ski area" & vbCrLf & "0.13" & vbCrLf, text)
        ' No '{' left means every placeholder in the template was replaced.
        Assert.DoesNotContain("{", text)
    End Sub
End Class
