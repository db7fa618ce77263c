Imports Microsoft.Win32

''' <summary>
''' The camera screens of the cash desk on a workstation of its own (a folder in the temporary
''' folder) whose camera is the Video for Windows stand-in of 028: GUIDevice's camera settings,
''' where Test and OK are pressed, then GPicture's photo dialog for a colour card printer and for a
''' black-and-white one, where Capture and OK are pressed. Prints the camera that GDevice saved and
''' the JPEG files written. With --show nothing is pressed: each dialog waits for a person.
''' </summary>
Module Program
    ''' <summary>
    ''' Registry key under HKEY_USERS\.Default whose G7Path, GPath and GLocalPath values Main points
    ''' at the work folder for the run and restores in the Finally block.
    ''' </summary>
    Private Const General As String = ".Default\Software\IXNOREL\GENERAL"
    ''' <summary>
    ''' DSNs removed before the run so the run makes its own, and removed again afterwards; any that
    ''' existed before are kept in savedDsns and saved back.
    ''' </summary>
    Private ReadOnly Dsns() As String = {"CameraExample", "GSafe", "GDevice", "GDCBlock", "GDCRide", "GDCBedDay", "GDCReservation", "GDCComm"}
    ''' <summary>
    ''' Pairs of form name and action, run by NextStep strictly in the order enqueued; each step
    ''' must be queued before the blocking call that opens its dialog, because that call does not
    ''' return until the dialog closes.
    ''' </summary>
    Private ReadOnly Steps As New Queue(Of KeyValuePair(Of String, Action(Of Form)))
    ''' <summary>
    ''' When true the robot timer is never started, so queued steps are never run.
    ''' </summary>
    Private Show As Boolean

    <STAThread>
    Function Main(ByVal args() As String) As Integer
        ' The flag counts wherever it appears among the arguments.
        Show = Array.IndexOf(args, "--show") >= 0
        Dim root As String = Path.Combine(Path.GetTempPath(), "camera-example")
        ' A leftover folder would make the File.Copy calls in Run fail, since they do not
        ' overwrite.
        If Directory.Exists(root) Then Directory.Delete(root, True)
        ' Keeps Nothing for a value that did not exist, so the Finally block deletes it instead of
        ' leaving it pointing at the deleted work folder.
        Dim saved As New Dictionary(Of String, Object)
        Using key As RegistryKey = Registry.Users.CreateSubKey(General)
            For Each name As String In {"G7Path", "GPath", "GLocalPath"}
                saved(name) = key.GetValue(name)
                key.SetValue(name, root)
            Next
        End Using
        Dim savedDsns As New List(Of GBasic.GDsn)
        For Each name As String In Dsns
            Dim dsn As GBasic.GDsn = GBasic.GDsn.GetDSN(name)
            ' The DSN object stays in memory after Delete, which is what lets the Finally block
            ' save it back later.
            If dsn IsNot Nothing Then savedDsns.Add(dsn) : dsn.Delete()
        Next
        Try
            Dim host As New Form With {.Text = "Cash desk", .Size = New Size(300, 120)}
            ' Stays 1 unless Run returns a result.
            Dim result As Integer = 1
            ' Run is started from Shown so the message loop is already running, which the timer
            ' and BeginInvoke in NextStep depend on; closing host then ends Application.Run.
            AddHandler host.Shown, Sub()
                                       result = Run(host, root)
                                       host.Close()
                                   End Sub
            Application.Run(host)
            Return result
        Finally
            ' Connections are closed before the DSNs they use are deleted.
            Call New GData.GDGlobal().GD.DisconnectDB()
            Call New GDevice.GDevGlobal().GDev.DisconnectDB()
            For Each name As String In Dsns
                ' Deletes the DSNs the run created, including any with a saved DSN's name, before
                ' the saved ones are written back.
                GBasic.GDsn.GetDSN(name)?.Delete()
            Next
            For Each dsn As GBasic.GDsn In savedDsns
                dsn.Save(False)
            Next
            Using key As RegistryKey = Registry.Users.CreateSubKey(General)
                For Each name As String In saved.Keys
                    ' DeleteValue with False does not throw when the value is already missing.
                    If saved(name) Is Nothing Then key.DeleteValue(name, False) Else key.SetValue(name, saved(name))
                Next
            End Using
        End Try
    End Function

    Private Function Run(ByVal host As Form, ByVal root As String) As Integer
        ' GData.ini and GPicture.ini as shipped; GDevice.ini as shipped with two card printers, whose
        ' types in GDevice.MDB print in colour and in black and white; no camera yet.
        Dim here As String = AppDomain.CurrentDomain.BaseDirectory
        Directory.CreateDirectory(Path.Combine(root, "ini"))
        Directory.CreateDirectory(Path.Combine(root, "LocalIni"))
        Directory.CreateDirectory(Path.Combine(root, "Model", "ActionPad"))
        File.Copy(Path.Combine(here, "DB", "GData.ini"), Path.Combine(root, "ini", "GData.ini"))
        ' CameraExample is listed in Dsns, so the DSN GData makes under that name is cleaned up as
        ' well.
        Call New GBasic.GConfig(Path.Combine(root, "ini", "GData.ini")).WriteString("Database", "GData", "CameraExample")
        File.Copy(Path.Combine(here, "GPicture.ini"), Path.Combine(root, "ini", "GPicture.ini"))
        Dim ini As String = Path.Combine(root, "LocalIni", "GDevice.ini")
        File.Copy(Path.Combine(here, "GDevice.ini"), ini)
        Dim config As New GBasic.GConfig(ini)
        config.WriteInteger("Device", "NumberOfPrinter", 2)
        ' Each entry is the printer number, its name and its type code; the type codes 1 and 2
        ' match the Code column of the rows added to PrinterType below.
        For Each printer As String() In {New String() {"1", "ColourCards", "1"}, New String() {"2", "MonoCards", "2"}}
            config.WriteString("Printer" & printer(0), "Name", printer(1))
            config.WriteString("Printer" & printer(0), "Type", printer(2))
            config.WriteString("Printer" & printer(0), "Connection", Path.Combine(root, printer(1)))
        Next
        GBasic.GDsn.MakeDsnAccess("GDevice", Path.Combine(root, "DB", "GDevice.MDB")).Save(False)
        Using db As New GBasic.GMDB
            If Not db.Init("GDevice") Then Return Fail("GDevice.MDB")
            Dim types As New DataTable
            For Each column As String In {"Code", "Label", "PictureType"}
                types.Columns.Add(column, GetType(Object))
            Next
            ' PictureType maps type 1 to colour bitmaps and type 2 to black-and-white ones, so
            ' printer 1 gets colour and printer 2 black and white.
            types.Rows.Add(1, "Colour card printer", CInt(GDevice.GDeclaration.EPictureType.EPictureTypeBmpColor))
            types.Rows.Add(2, "Black-and-white card printer", CInt(GDevice.GDeclaration.EPictureType.EPictureTypeBmpNB))
            db.InsertDataTable(types, "PrinterType")
        End Using
        GBasic.GBGlobal.GB.SetNoMsgBoxForError()

        ' One step at most runs per 700 ms tick, which gives each dialog time to open before it is
        ' acted on.
        Dim robot As New Timer With {.Interval = 700}
        AddHandler robot.Tick, AddressOf NextStep
        If Not Show Then robot.Start()

        ' The camera settings: turn the camera on, Test (its preview window), then OK.
        Steps.Enqueue(Pair("frmPhotoDevice", Sub(f) CType(f.Controls.Find("chkCamera", True)(0), CheckBox).Checked = True))
        ' cmdConfig opens frmConfigCamera, whose step runs only once that form is visible.
        Steps.Enqueue(Pair("frmPhotoDevice", Sub(f) Press(f, "cmdConfig")))
        Steps.Enqueue(Pair("frmConfigCamera", Sub(f)
                                                   Console.WriteLine("Test: """ & f.Text & """, preview of " & Describe(f.Controls.Find("picCapture", True)(0)) & ", Format and Source buttons: " & f.Controls.Find("cmdFormat", True)(0).Visible)
                                                   Press(f, "cmdClose")
                                               End Sub))
        Steps.Enqueue(Pair("frmPhotoDevice", Sub(f) Press(f, "cmdOK")))
        ' Blocks until frmPhotoDevice closes; the four steps queued above are run by the timer
        ' meanwhile.
        If Not New GUIDevice.GUIDeviceGlobal().ShowPhotoDevice() Then Return Fail("ShowPhotoDevice")
        ' ReadString fills these through its last argument, with an empty default when the key is
        ' missing.
        Dim exist As String = "", numDriver As String = "", directShow As String = ""
        Dim saved As New GBasic.GConfig(ini)
        saved.ReadString("Camera", "Exist", "", exist)
        saved.ReadString("Camera", "NumDriver", "", numDriver)
        saved.ReadString("Camera", "DirectShow", "", directShow)
        Console.WriteLine("GDevice.ini [Camera] Exist=" & exist & " NumDriver=" & numDriver & " DirectShow=" & directShow)

        ' The photo for each printer: Capture, then OK.
        Dim gp As GPicture.GGPicture = New GPicture.GPGlobal().GP
        If Not gp.Init() Then Return Fail("GGPicture.Init")
        ' code serves both as the printer number written to GDevice.ini and as the type code in
        ' PrinterType.
        For code As Short = 1 To 2
            Dim file As String = Path.Combine(root, "PHOTO", "customer" & code & ".jpg")
            ' Two steps are queued before each gp.Show blocks, so each photo dialog gets its own
            ' Capture and OK.
            Steps.Enqueue(Pair("frmPhoto", Sub(f) Press(f, "cmdCapture")))
            Steps.Enqueue(Pair("frmPhoto", Sub(f)
                                               Console.WriteLine("Shown for printing: " & Describe(f.Controls.Find("picShow", True)(0)))
                                               Press(f, "cmdOk")
                                           End Sub))
            Dim result As GPicture.GDeclaration.EGPShowResult = gp.Show(host, "Photo for " & GDevice.GPrinter.GetPrinter(code).PrinterName, code, True, file)
            Dim written As String = "no file"
            If IO.File.Exists(file) Then
                ' Disposing the image releases the lock Image.FromFile holds on the file.
                Using photo As Image = Image.FromFile(file)
                    written = file & " (" & New FileInfo(file).Length & " bytes, JPEG " & photo.Width & "x" & photo.Height & ")"
                End Using
            End If
            Console.WriteLine("Printer " & GDevice.GPrinter.GetPrinter(code).PrinterName & ": " & result.ToString() & ", " & written)
        Next
        ' No more ticks once every dialog has been handled.
        robot.Stop()
        Return 0
    End Function

    Private Function Pair(ByVal form As String, ByVal action As Action(Of Form)) As KeyValuePair(Of String, Action(Of Form))
        Return New KeyValuePair(Of String, Action(Of Form))(form, action)
    End Function

    ''' <summary>Runs the next step once its dialog is open; a button that opens a dialog is pressed after the tick.</summary>
    Private Sub NextStep(ByVal sender As Object, ByVal e As EventArgs)
        If Steps.Count = 0 Then Return
        For Each f As Form In Application.OpenForms
            ' Only the head of the queue is checked; if its form is not open and visible yet, the
            ' step waits for a later tick.
            If f.Name = Steps.Peek().Key AndAlso f.Visible Then
                Dim action As Action(Of Form) = Steps.Dequeue().Value
                ' Dequeuing before the action runs keeps a later tick from running the same step
                ' twice.
                f.BeginInvoke(Sub() action(f))
                Return
            End If
        Next
    End Sub

    Private Sub Press(ByVal f As Form, ByVal button As String)
        ' The search covers nested containers; a missing button makes index 0 throw.
        CType(f.Controls.Find(button, True)(0), Button).PerformClick()
    End Sub

    ''' <summary>A picture box's image: its size and its number of colours; without an image, the box's size.</summary>
    Private Function Describe(ByVal picture As Control) As String
        ' Assumes the control is a PictureBox whose image is a Bitmap or Nothing.
        Dim image As Bitmap = CType(CType(picture, PictureBox).Image, Bitmap)
        If image Is Nothing Then Return picture.Width & "x" & picture.Height & " (live)"
        ' Counts distinct ARGB values; for example a 2x1 image with one black and one white pixel
        ' gives "2x1, 2 colour(s)".
        Dim colours As New HashSet(Of Integer)
        For y As Integer = 0 To image.Height - 1
            For x As Integer = 0 To image.Width - 1
                colours.Add(image.GetPixel(x, y).ToArgb())
            Next
        Next
        Return image.Width & "x" & image.Height & ", " & colours.Count & " colour(s)"
    End Function

    Private Function Fail(ByVal what As String) As Integer
        ' The 1 returned becomes Run's result and so the exit code of Main.
        Console.WriteLine(what & " failed: " & GBasic.GBGlobal.GB.Error.ToString())
        Return 1
    End Function
End Module
