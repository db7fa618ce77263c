Imports Microsoft.Win32

''' <summary>
''' A workstation of its own (registry folders, GDevice.ini, GDevice.MDB, spool folder), on which
''' GDevice is initialised once as its callers do (New GDevGlobal().GDev.Init()).
''' </summary>
Public Class DeviceFixture
    Implements IDisposable

    ''' <summary>
    ''' Both the constructor and Dispose open this HKEY_USERS subkey, so Dispose writes back exactly
    ''' the three values the constructor replaced.
    ''' </summary>
    Private Const General As String = ".Default\Software\IXNOREL\GENERAL"
    ''' <summary>
    ''' The random eight-hex-digit suffix keeps separate runs from sharing a folder. The folder's
    ''' file name also serves as the DSN name in GDevice.ini and in Dispose.
    ''' </summary>
    Public ReadOnly Root As String = Path.Combine(Path.GetTempPath(), "gdtest" & Guid.NewGuid().ToString("N").Substring(0, 8))
    ''' <summary>
    ''' Holds the previous registry value for each name. A value that was absent is stored as
    ''' Nothing, so Dispose deletes it instead of writing it back.
    ''' </summary>
    Private ReadOnly _saved As New Dictionary(Of String, Object)

    Public Sub New()
        Directory.CreateDirectory(Path.Combine(Root, "LocalIni"))
        ' Device output goes under Root\Spool, which is where the cash drawer test looks for its
        ' job.
        Environment.SetEnvironmentVariable("GDEVICE_SPOOL", Path.Combine(Root, "Spool"))
        Using key As RegistryKey = Registry.Users.CreateSubKey(General)
            For Each name As String In {"G7Path", "GPath", "GLocalPath"}
                ' Saved before it is overwritten; GetValue gives Nothing when the value does not
                ' exist yet.
                _saved(name) = key.GetValue(name)
                key.SetValue(name, Root)
            Next
        End Using
        ' Each support line holds a device code and then a tray number. As the tests read them,
        ' DAY=1,1 gives printer 1 with STANDARD and SEASON=2,18 gives printer 2 with FRONT.
        ' LOST=9,1 points at a printer that is not declared, and BAD=1,99 uses a tray that is not
        ' known.
        File.WriteAllText(Path.Combine(Root, "LocalIni", "GDevice.ini"), String.Join(vbCrLf, {
            "[Database]", "DSN=" & Path.GetFileName(Root),
            "[Device]", "NumberOfPrinter=2", "NumberOfReader=1", "NumberOfCompany=1",
            "[Printer1]", "Name=Ticket", "[Printer2]", "Name=Cards", "[Reader1]", "Name=Gate",
            "[Company1]", "Company=SKI", "DAY=1,1", "SEASON=2,18", "LOST=9,1",
            "[CancelCompany1]", "Company=SKI", "DAY=2,18",
            "[ViewCompany1]", "Company=SKI", "DAY=1,18", "BAD=1,99",
            "[CashDrawer]", "UseCashDrawer=1", "PrinterName=Drawer", "PulseLength=300"}))
        ' If Init fails, the assertion message shows the global error text, so a broken fixture
        ' tells why.
        Assert.True(New GDevGlobal().GDev.Init(), GBasic.GBGlobal.GB.Error.ToString())
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Disconnecting first releases the database before its DSN and the folder that holds it
        ' are removed.
        Call New GDevGlobal().GDev.DisconnectDB()
        ' The null-conditional call covers the case where GetDSN finds no DSN by that name.
        GBasic.GDsn.GetDSN(Path.GetFileName(Root))?.Delete()
        Using key As RegistryKey = Registry.Users.CreateSubKey(General)
            For Each name As String In _saved.Keys
                ' Passing False to DeleteValue makes a value that is already gone not raise an
                ' error.
                If _saved(name) Is Nothing Then key.DeleteValue(name, False) Else key.SetValue(name, _saved(name))
            Next
        End Using
        Directory.Delete(Root, True)
    End Sub
End Class

''' <summary>
''' xUnit builds one DeviceFixture for all tests of this class. Taking it in the constructor ensures
''' it is initialised before any test runs, even though the tests never use it.
''' </summary>
Public Class DeviceTests
    Implements IClassFixture(Of DeviceFixture)

    Public Sub New(ByVal fixture As DeviceFixture)
    End Sub

    <Fact>
    Public Sub Supports_MapCompanyAndSupportToPrinterAndTray()
        ' The support is looked up by company, support name and kind; DAY resolves to printer 1 on
        ' the STANDARD tray.
        Dim day As GDSupport = GDSupport.Find("SKI", "DAY", GDeclaration.SupportTypeEnum.EPrintSupport)
        Assert.Equal(1S, day.PrinterCode)
        Assert.Equal("Ticket", day.Printer.PrinterName)
        Assert.Equal(GDeclaration.EPaperSource.STANDARD, day.PaperSource)
        Assert.Equal(GDeclaration.EPaperSource.FRONT, GDSupport.Find("SKI", "SEASON", GDeclaration.SupportTypeEnum.EPrintSupport).PaperSource)

        ' The same DAY name in [CancelCompany1] is a separate mapping, here to printer 2 on the
        ' FRONT tray.
        Dim cancel As GDSupport = GDSupport.Find("SKI", "DAY", GDeclaration.SupportTypeEnum.ECancelSupport)
        Assert.Equal(2S, cancel.PrinterCode)
        Assert.Equal(GDeclaration.EPaperSource.FRONT, cancel.PaperSource)
        Assert.False(GDSupport.CancelSupportsNeedToBeUpdated)

        ' A support on an unknown printer is left out; an unknown support or company finds nothing.
        Assert.Null(GDSupport.Find("SKI", "LOST", GDeclaration.SupportTypeEnum.EPrintSupport))
        ' NONE is not listed for SKI at all.
        Assert.Null(GDSupport.Find("SKI", "NONE", GDeclaration.SupportTypeEnum.EPrintSupport))
        ' XX is not a configured company.
        Assert.Null(GDSupport.Find("XX", "DAY", GDeclaration.SupportTypeEnum.EPrintSupport))
    End Sub

    <Fact>
    Public Sub ViewSupports_MapCompanyAndSupportToReaderAndTray()
        ' View supports map to readers rather than printers: DAY=1,18 gives reader 1, named Gate,
        ' on the FRONT tray.
        Dim day As GDSupportView = GDSupportView.Find("SKI", "DAY")
        Assert.Equal(1S, day.ReaderCode)
        Assert.Equal("Gate", day.Reader.Name)
        Assert.Equal(GDeclaration.EPaperSource.FRONT, day.PaperSource)
        ' A support on an unknown tray is left out.
        Assert.Null(GDSupportView.Find("SKI", "BAD"))
        Assert.Null(GDSupportView.Find("SKI", "NONE"))
    End Sub

    <Fact>
    Public Sub SerialNumber_CheckDigit_ChipIdAndSerialExtractedBack()
        ' The result has the form chip id, serial and check digit joined by dashes; eRF_Flexspace
        ' gives chip id 2.
        Dim full As String = GGDevice.MakeSerialNumberWithCheckDigit(GDeclaration.EChipType.eRF_Flexspace, "0010000042")
        Assert.Equal("2-0010000042-" & GBasicCS.Tool.LuhnCheck("2", "0010000042"), full)

        Dim chip As GDeclaration.EChipType
        Dim serial As String = Nothing
        Assert.True(GGDevice.ExtractChipIdAndSerialNumber(full, chip, serial))
        Assert.Equal(GDeclaration.EChipType.eRF_Flexspace, chip)
        Assert.Equal("0010000042", serial)
        ' A number with only a chip id and a serial, and no check digit, is also accepted; chip id
        ' 1 gives eInvisibleInterleaved2Of5.
        Assert.True(GGDevice.ExtractChipIdAndSerialNumber("1-0040012345", chip, serial))
        Assert.Equal(GDeclaration.EChipType.eInvisibleInterleaved2Of5, chip)

        ' A wrong check digit, or no chip id, is refused.
        Dim wrong As String = full.Substring(0, full.Length - 1) & ((CInt(full.Substring(full.Length - 1)) + 1) Mod 10)
        Assert.False(GGDevice.ExtractChipIdAndSerialNumber(wrong, chip, serial))
        Assert.False(GGDevice.ExtractChipIdAndSerialNumber("0010000042", chip, serial))
    End Sub

    <Fact>
    Public Sub PrinterSource_KnownAndUnknown()
        ' A known tray gives a PrinterSource object whose Value is that tray.
        Dim front As PrinterSource = PrinterSource.GetKnownPrinterSource(GDeclaration.EPaperSource.FRONT)
        Assert.Equal(GDeclaration.EPaperSource.FRONT, front.Value)
        ' Assert.Same shows that repeated lookups of the same tray give back one shared instance.
        Assert.Same(front, PrinterSource.GetKnownPrinterSource(GDeclaration.EPaperSource.FRONT))
        ' 99 is not a member of EPaperSource, so the lookup gives Nothing.
        Assert.Null(PrinterSource.GetKnownPrinterSource(CType(99, GDeclaration.EPaperSource)))
    End Sub

    <Fact>
    Public Sub CashDrawer_SendsPulseToConfiguredPrinter()
        ' OpenCashDrawer uses the [CashDrawer] section: the printer named Drawer and a pulse
        ' length of 300.
        Assert.True(GCashDrawer.CashDrawer.OpenCashDrawer())
        Dim jobs() As String = Directory.GetFiles(Winspool.Spooler.PrinterFolder("Drawer"), "*.prn")
        ' File names are sorted so the last one is taken as the newest job.
        Array.Sort(jobs)
        ' ESC p, drawer 0, on-time 300 ms / 2 = 150 (a byte of 128-159 is the ANSI code page's), off-time 0.
        Assert.Equal(New Byte() {&H1B, AscW("p"c), 0, 150, 0}, File.ReadAllBytes(jobs(jobs.Length - 1)))
    End Sub
End Class
