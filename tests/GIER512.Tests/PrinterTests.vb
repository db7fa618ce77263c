Imports Microsoft.Win32

''' <summary>
''' A workstation of its own with one printer of the type whose driver is GIER512.GGIER512, on COM1
''' (the stand-in printer of stubs/MSCommLib, in the spool folder of the workstation), GIER512.ini
''' as shipped, no access control, and a photo PHOTO1.JPG under GLocalPath\PRINT\PHOTO.
''' </summary>
Public Class PrinterFixture
    Implements IDisposable

    ''' <summary>
    ''' The same per-user registry key as the device fixture; its three path values are replaced and
    ''' then restored.
    ''' </summary>
    Private Const General As String = ".Default\Software\IXNOREL\GENERAL"
    Public ReadOnly Root As String = Path.Combine(Path.GetTempPath(), "iertest" & Guid.NewGuid().ToString("N").Substring(0, 8))
    ''' <summary>
    ''' The spool subfolder for COM1, where the printer's frames and status.txt are kept.
    ''' </summary>
    Public ReadOnly Folder As String = Path.Combine(Root, "Spool", "COM1")
    Private ReadOnly _saved As New Dictionary(Of String, Object)

    Public Sub New()
        Directory.CreateDirectory(Path.Combine(Root, "LocalIni"))
        Directory.CreateDirectory(Path.Combine(Root, "PRINT", "PHOTO"))
        Environment.SetEnvironmentVariable("GDEVICE_SPOOL", Path.Combine(Root, "Spool"))
        Using key As RegistryKey = Registry.Users.CreateSubKey(General)
            For Each name As String In {"G7Path", "GPath", "GLocalPath"}
                _saved(name) = key.GetValue(name)
                key.SetValue(name, Root)
            Next
        End Using
        ' GIER512.ini is copied unchanged from the folder the tests run from.
        File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "GIER512.ini"), Path.Combine(Root, "LocalIni", "GIER512.ini"))
        ' Type=2 matches the PrinterType row inserted below with Code 2, which names the
        ' GIER512.GGIER512 driver.
        File.WriteAllText(Path.Combine(Root, "LocalIni", "GDevice.ini"), String.Join(vbCrLf, {
            "[Database]", "DSN=" & Path.GetFileName(Root), "[Device]", "NumberOfPrinter=1", "[Printer1]", "Name=IER512", "Type=2", "Param=COM1,9600,N,8,1"}))
        ' An Access DSN named after Root is created, pointing at DB\GDevice.MDB.
        GBasic.GDsn.MakeDsnAccess(Path.GetFileName(Root), Path.Combine(Root, "DB", "GDevice.MDB")).Save(False)
        Using db As New GBasic.GMDB
            Assert.True(db.Init(Path.GetFileName(Root)))
            ' The row must exist before GDev.Init, so that printer type 2 resolves to its driver.
            Assert.True(db.ExecuteQuery("INSERT INTO PrinterType (Code, Label, Driver) VALUES (2, 'IER 512', 'GIER512.GGIER512')"))
        End Using
        Assert.True(New GDevGlobal().GDev.Init(), GBasic.GBGlobal.GB.Error.ToString())
        ' A small JPEG saved as PHOTO1.JPG; the picture field in NewRequest refers to it by the
        ' name PHOTO1.
        Using photo As New Drawing.Bitmap(16, 16)
            photo.Save(Path.Combine(Root, "PRINT", "PHOTO", "PHOTO1.JPG"), Drawing.Imaging.ImageFormat.Jpeg)
        End Using
    End Sub

    ''' <summary>Empties the printer's folder; the printer answers the status bytes given (none: ready).</summary>
    Public Sub Reset(ByVal ParamArray statusBytes As Integer())
        ' Recreating the folder ensures Frames sees only the files written by the current test.
        If Directory.Exists(Folder) Then Directory.Delete(Folder, True)
        Directory.CreateDirectory(Folder)
        ' One status per line, answered in order. When there is no file, the printer reports
        ' ready.
        If statusBytes.Length > 0 Then File.WriteAllLines(Path.Combine(Folder, "status.txt"), statusBytes.Select(Function(b) CStr(b)))
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Call New GDevGlobal().GDev.DisconnectDB()
        GBasic.GDsn.GetDSN(Path.GetFileName(Root))?.Delete()
        Using key As RegistryKey = Registry.Users.CreateSubKey(General)
            For Each name As String In _saved.Keys
                ' Passing False to DeleteValue makes a value that was never there not raise an
                ' error.
                If _saved(name) Is Nothing Then key.DeleteValue(name, False) Else key.SetValue(name, _saved(name))
            Next
        End Using
        Directory.Delete(Root, True)
    End Sub
End Class

Public Class PrinterTests
    Implements IClassFixture(Of PrinterFixture)

    Private ReadOnly _fixture As PrinterFixture

    Public Sub New(ByVal fixture As PrinterFixture)
        _fixture = fixture
    End Sub

    ''' <summary>
    ''' Each call uses a new Code, so every test adds a new request record. Printer code 1 is
    ''' [Printer1] in GDevice.ini.
    ''' </summary>
    Private Shared Function NewRequest() As GRequest
        Dim request As New GRequest
        request.CashDeskCode.Value = "C1"
        request.Code.Value = "T" & Guid.NewGuid().ToString("N").Substring(0, 6)
        request.LocalPrinterCode = 1
        request.RFields.Add(New GRField With {.FieldType = GDeclaration.EFieldType.eString, .Info = "TEXT", .XPos = 10, .YPos = 20, .XDim = 2, .YDim = 2, .WritingDirection = 1})
        request.RFields.Add(New GRField With {.FieldType = GDeclaration.EFieldType.EFTBarCode, .Info = "1234", .XPos = 10, .YPos = 40, .YDim = 8, .WritingDirection = 1, .Format = 2})
        request.RFields.Add(New GRField With {.FieldType = GDeclaration.EFieldType.EFTPictureClient, .Info = "PHOTO1", .XPos = 10, .YPos = 60, .XDim = 4, .YDim = 4})
        ' The request must be stored with AddNew before ProcessRequest can run it.
        Assert.True(request.AddNew())
        Return request
    End Function

    Private Function Frames() As String()
        ' Code page 28591 maps each byte to the character of the same value, so binary bytes such
        ' as the PCX header compare as characters. Files are ordered by name.
        Return Directory.GetFiles(_fixture.Folder, "*-frame.prn").OrderBy(Function(f) f).Select(Function(f) Text.Encoding.GetEncoding(28591).GetString(File.ReadAllBytes(f))).ToArray()
    End Function

    <Fact>
    Public Sub Edit_SendsThePhotoThenOneTicketFrame()
        _fixture.Reset()
        Dim request As GRequest = NewRequest()
        ' One ticket is printed. Two frames are sent: the photo first, then the ticket.
        Assert.Equal(GDeclaration.ERequestStatus.Eok, GProcessDevice.ProcessRequest(request))
        Assert.Equal(1S, request.NumberOfPrinted)

        Dim sent As String() = Frames()
        Assert.Equal(2, sent.Length)
        ' The photo, as a 32 x 32 PCX (header 0A 05 01 01) stored in slot 10, then the ticket.
        Assert.StartsWith(ChrW(2) & "^bmx10" & ChrW(&HA) & ChrW(5) & ChrW(1) & ChrW(1), sent(0))
        ' Positions are multiplied by 8: XPos 10 gives t0080, and YPos 20, 40 and 60 give j160,
        ' j320 and j480. XDim 2 and YDim 2 give u0202.
        Assert.Equal(ChrW(2) & "^K1^t0080^j160^u0202TEXT" & vbCrLf & "^t0080^j320^a08NI1234^G" & vbCrLf & "^t0080^j480^bmp010" & vbCrLf & "^," & ChrW(3), sent(1))
    End Sub

    <Fact>
    Public Sub GetStatus_MapsReadyPrintingAndOutOfPaper()
        ' The driver is built directly on printer 1 rather than through ProcessRequest.
        Dim driver As New GIER512.GGIER512(GPrinter.GetPrinter(1))
        Assert.True(driver.Init(True, ""))
        _fixture.Reset()
        Assert.Equal(GDeclaration.ERequestStatus.Eready, driver.GetStatus())
        ' A printing printer is asked again until it answers otherwise: here out of paper.
        _fixture.Reset(18, 18, 6)
        Assert.Equal(GDeclaration.ERequestStatus.EprintingError, driver.GetStatus())
        ' Only the last status is left in status.txt, which shows that each answer read is removed
        ' from the file.
        Assert.Equal("6", File.ReadAllText(Path.Combine(_fixture.Folder, "status.txt")).Trim())
        ' Disposed at the end, because this driver instance was not created through
        ' GProcessDevice.
        driver.Dispose()
    End Sub

    <Fact>
    Public Sub Edit_PrinterOutOfPaperAfterTheSend_LeavesTheRequestInError()
        ' The printer is ready before the send and out of paper after it.
        _fixture.Reset(0, 6)
        Dim request As GRequest = NewRequest()
        Assert.Equal(GDeclaration.ERequestStatus.EprintingError, GProcessDevice.ProcessRequest(request))
        ' The error is stored on the request as well as returned by ProcessRequest.
        Assert.Equal(GDeclaration.ERequestStatus.EprintingError, request.Status)
        ' The ticket sent counts as printed, so a later try starts after it.
        Assert.Equal(1S, request.NumberOfPrinted)
    End Sub
End Class
