Imports Microsoft.Win32

''' <summary>
''' A workstation of its own (registry folders, GData.ini, GPicture.ini and GDevice.ini as shipped,
''' with the Video for Windows stand-in camera and two card printers, printer type 1 in colour and
''' type 2 in black and white) on which GGPicture.Init runs once, as its callers do.
''' </summary>
Public Class PictureFixture
    Implements IDisposable

    ''' <summary>
    ''' Registry key whose three path values the constructor points at Root and Dispose puts back,
    ''' so the constructor and Dispose must name the same key.
    ''' </summary>
    Private Const General As String = ".Default\Software\IXNOREL\GENERAL"
    ''' <summary>
    ''' DSN names the run takes over: a DSN already saved under any of these names is kept in
    ''' _savedDsns and deleted first. Index 0 becomes GData's database in GData.ini, and index 1
    ''' becomes the device database in GDevice.ini and the PrinterType rows.
    ''' </summary>
    Private ReadOnly _dsns() As String = {"GPictureTests", "GPictureTestsDevice", "GSafe", "GDCBlock", "GDCRide", "GDCBedDay", "GDCReservation", "GDCComm"}
    ''' <summary>
    ''' An eight-character random suffix keeps runs from sharing or reusing a folder, so the
    ''' File.Copy calls below never find their target already there.
    ''' </summary>
    Public ReadOnly Root As String = Path.Combine(Path.GetTempPath(), "gptest" & Guid.NewGuid().ToString("N").Substring(0, 8))
    ''' <summary>
    ''' Built when the field initialises, before the constructor body redirects the registry;
    ''' GP.Init is called only at the end of the constructor, once the registry, ini files and DSNs
    ''' are in place.
    ''' </summary>
    Public ReadOnly GP As GGPicture = New GPGlobal().GP
    ''' <summary>
    ''' Earlier registry values, Nothing where a value was absent, so Dispose can delete a value
    ''' rather than write an empty one.
    ''' </summary>
    Private ReadOnly _saved As New Dictionary(Of String, Object)
    Private ReadOnly _savedDsns As New List(Of GBasic.GDsn)

    Public Sub New()
        Using key As RegistryKey = Registry.Users.CreateSubKey(General)
            For Each name As String In {"G7Path", "GPath", "GLocalPath"}
                _saved(name) = key.GetValue(name)
                key.SetValue(name, Root)
            Next
        End Using
        For Each name As String In _dsns
            Dim saved As GBasic.GDsn = GBasic.GDsn.GetDSN(name)
            ' In a single-line If, both statements after the colon belong to Then, so the DSN is
            ' kept and deleted only when it exists.
            If saved IsNot Nothing Then _savedDsns.Add(saved) : saved.Delete()
        Next
        Dim here As String = AppDomain.CurrentDomain.BaseDirectory
        Directory.CreateDirectory(Path.Combine(Root, "ini"))
        Directory.CreateDirectory(Path.Combine(Root, "LocalIni"))
        Directory.CreateDirectory(Path.Combine(Root, "Model", "ActionPad"))
        File.Copy(Path.Combine(here, "DB", "GData.ini"), Path.Combine(Root, "ini", "GData.ini"))
        Call New GBasic.GConfig(Path.Combine(Root, "ini", "GData.ini")).WriteString("Database", "GData", _dsns(0))
        File.Copy(Path.Combine(here, "GPicture.ini"), Path.Combine(Root, "ini", "GPicture.ini"))
        File.Copy(Path.Combine(here, "GDevice.ini"), Path.Combine(Root, "LocalIni", "GDevice.ini"))
        Dim config As New GBasic.GConfig(Path.Combine(Root, "LocalIni", "GDevice.ini"))
        config.WriteString("Database", "DSN", _dsns(1))
        ' Two printers; each printer's code is also its Type, so Printer1 is type 1 and Printer2
        ' is type 2, and each gets a connection folder of its own under Root.
        config.WriteString("Device", "NumberOfPrinter", "2")
        config.WriteString("Camera", "Exist", "1")
        For Each code As String In {"1", "2"}
            config.WriteString("Printer" & code, "Type", code)
            config.WriteString("Printer" & code, "Connection", Path.Combine(Root, "Printer" & code))
        Next
        GBasic.GDsn.MakeDsnAccess(_dsns(1), Path.Combine(Root, "DB", "GDevice.MDB")).Save(False)
        Using db As New GBasic.GMDB
            Assert.True(db.Init(_dsns(1)))
            Dim types As New DataTable
            types.Columns.Add("Code", GetType(Object))
            types.Columns.Add("PictureType", GetType(Object))
            ' This row and the next map printer type 1 to a colour bitmap and type 2 to a
            ' black-and-white one. That split is what the capture test checks pixel by pixel.
            types.Rows.Add(1, CInt(GDevice.GDeclaration.EPictureType.EPictureTypeBmpColor))
            types.Rows.Add(2, CInt(GDevice.GDeclaration.EPictureType.EPictureTypeBmpNB))
            db.InsertDataTable(types, "PrinterType")
        End Using
        ' Errors are kept rather than shown in a message box, so a failing Init cannot block an
        ' unattended run and its error text reaches the assert message.
        GBasic.GBGlobal.GB.SetNoMsgBoxForError()
        Assert.True(GP.Init(), GBasic.GBGlobal.GB.Error.ToString())
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Both database connections are closed before the DSNs they use are deleted.
        Call New GData.GDGlobal().GD.DisconnectDB()
        Call New GDevice.GDevGlobal().GDev.DisconnectDB()
        ' Test DSNs are deleted before the saved ones are saved again, because they share names;
        ' the reverse order would delete the restored ones.
        For Each name As String In _dsns
            GBasic.GDsn.GetDSN(name)?.Delete()
        Next
        For Each dsn As GBasic.GDsn In _savedDsns
            dsn.Save(False)
        Next
        Using key As RegistryKey = Registry.Users.CreateSubKey(General)
            For Each name As String In _saved.Keys
                ' DeleteValue with False does not throw when the value is already missing.
                If _saved(name) Is Nothing Then key.DeleteValue(name, False) Else key.SetValue(name, _saved(name))
            Next
        End Using
        Directory.Delete(Root, True)
    End Sub
End Class

Public Class GPictureTests
    Implements IClassFixture(Of PictureFixture)

    Private ReadOnly _fixture As PictureFixture

    Public Sub New(ByVal fixture As PictureFixture)
        _fixture = fixture
    End Sub

    ''' <summary>
    ''' Opens GP.Show modally on a throwaway host form inside Drive, whose steps run while the
    ''' dialog is open. The result is caught by the lambda and returned after the host is disposed.
    ''' </summary>
    Private Function Show(ByVal printer As Short, ByVal file As String, ByVal ParamArray steps() As KeyValuePair(Of String, Action(Of Form))) As EGPShowResult
        Dim result As EGPShowResult
        Using host As New Form
            Drive(Sub() result = _fixture.GP.Show(host, "Photo", printer, False, file), steps)
        End Using
        Return result
    End Function

    <Fact>
    Public Sub Capture_BlackAndWhitePrinterShowsTwoColours_ColourPrinterTheCapture()
        ' Printer 2 is the black-and-white type, and printer 1 is the colour type.
        For Each printer As Short In {1S, 2S}
            Dim shown As Bitmap = Nothing, taken As Bitmap = Nothing
            Show(printer, Path.Combine(_fixture.Root, "unused.jpg"), Press("frmPhoto", "cmdCapture"),
                 [Step]("frmPhoto", Sub(f)
                                        shown = Find(Of PictureBox)(f, "picShow").Image
                                        taken = Find(Of PictureBox)(f, "picControl").Image
                                    End Sub), Press("frmPhoto", "cmdCancelOperation"))
            ' The captured image is 210 by 240, whatever the printer.
            Assert.Equal(New Size(210, 240), taken.Size)
            ' Every pixel of picShow is checked. For printer 2, each must be pure black or white;
            ' for printer 1, each must equal the same pixel of the capture, so both images must be
            ' the same size or GetPixel throws.
            For y As Integer = 0 To shown.Height - 1
                For x As Integer = 0 To shown.Width - 1
                    Dim pixel As Integer = shown.GetPixel(x, y).ToArgb()
                    If printer = 2 Then
                        Assert.Contains(pixel, {Color.Black.ToArgb(), Color.White.ToArgb()})
                    Else
                        Assert.Equal(taken.GetPixel(x, y).ToArgb(), pixel)
                    End If
                Next
            Next
        Next
    End Sub

    <Fact>
    Public Sub Ok_WritesTheJpeg_CancelWritesNothing()
        Dim file As String = Path.Combine(_fixture.Root, "PHOTO", "ok.jpg")
        ' OK after a capture returns EGPOK and writes a JPEG at the capture's 210 by 240.
        Assert.Equal(EGPShowResult.EGPOK, Show(1, file, Press("frmPhoto", "cmdCapture"), Press("frmPhoto", "cmdOk")))
        ' Using disposes the image, which releases the lock Image.FromFile holds on the file.
        Using written As Image = Image.FromFile(file)
            Assert.Equal(Imaging.ImageFormat.Jpeg, written.RawFormat)
            Assert.Equal(New Size(210, 240), written.Size)
        End Using

        file = Path.Combine(_fixture.Root, "PHOTO", "cancel.jpg")
        Assert.Equal(EGPShowResult.EGPCancel, Show(1, file, Press("frmPhoto", "cmdCapture"), Press("frmPhoto", "cmdCancel")))
        ' Cancel returns EGPCancel and leaves no file at the given path.
        Assert.False(IO.File.Exists(file))
    End Sub

    <Fact>
    Public Sub PrepareToEdit_CopiesToThePrintersPhotoFolder()
        Dim source As String = Path.Combine(_fixture.Root, "source.jpg")
        ' Three arbitrary bytes, not a real JPEG, show that PrepareToEdit copies the file byte for
        ' byte without decoding it.
        IO.File.WriteAllBytes(source, New Byte() {1, 2, 3})
        Assert.True(_fixture.GP.PrepareToEdit(GDevice.GPrinter.GetPrinter(2), source, "123"))
        ' The copy lands at <printer 2's Connection>\PRINT\PHOTO\<id>.jpg, with the id "123" as
        ' the file name.
        Assert.Equal(New Byte() {1, 2, 3}, IO.File.ReadAllBytes(Path.Combine(_fixture.Root, "Printer2", "PRINT", "PHOTO", "123.jpg")))
    End Sub
End Class
