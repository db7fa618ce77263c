Imports Microsoft.Win32

''' <summary>
''' A workstation of its own (registry folders, GDevice.ini as shipped, a new cash desk so that
''' DirectShow may be chosen) whose cameras are the stand-ins of 028 and stubs/DirectShowLib.
''' </summary>
Public Class WorkstationFixture
    Implements IDisposable

    ''' <summary>
    ''' Registry root; the entries below append a subkey and a value name to it.
    ''' </summary>
    Private Const Ixnorel As String = ".Default\Software\IXNOREL\"
    Private ReadOnly _root As String = Path.Combine(Path.GetTempPath(), "guidtest" & Guid.NewGuid().ToString("N").Substring(0, 8))
    Private ReadOnly _saved As New Dictionary(Of String, Object)

    Public Sub New()
        ' Each entry is "subkey/value"; GetDirectoryName and GetFileName split it. GENERAL paths
        ' point at _root, and NewCashDesk is set to 1.
        For Each value As String In {"GENERAL/G7Path", "GENERAL/GPath", "GENERAL/GLocalPath", "Installation/NewCashDesk"}
            Using key As RegistryKey = Registry.Users.CreateSubKey(Ixnorel & Path.GetDirectoryName(value))
                ' The old value is kept, Nothing if absent, so Dispose can restore it or delete
                ' it.
                _saved(value) = key.GetValue(Path.GetFileName(value))
                key.SetValue(Path.GetFileName(value), If(value.StartsWith("GENERAL"), _root, "1"))
            End Using
        Next
        Directory.CreateDirectory(Path.Combine(_root, "LocalIni"))
        File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "GDevice.ini"), Path.Combine(_root, "LocalIni", "GDevice.ini"))
        ' [Database] DSN is set to the folder's name, giving this run a DSN of its own, which
        ' Dispose deletes.
        Call New GBasic.GConfig(Path.Combine(_root, "LocalIni", "GDevice.ini")).WriteString("Database", "DSN", Path.GetFileName(_root))
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The device connection is closed before its DSN is deleted and its folder removed.
        Call New GDevice.GDevGlobal().GDev.DisconnectDB()
        GBasic.GDsn.GetDSN(Path.GetFileName(_root))?.Delete()
        For Each value As String In _saved.Keys
            Using key As RegistryKey = Registry.Users.CreateSubKey(Ixnorel & Path.GetDirectoryName(value))
                ' A value absent before the run is deleted; otherwise the saved one is written
                ' back.
                If _saved(value) Is Nothing Then key.DeleteValue(Path.GetFileName(value), False) Else key.SetValue(Path.GetFileName(value), _saved(value))
            End Using
        Next
        Directory.Delete(_root, True)
    End Sub

    ''' <summary>What GDevice.ini holds in [Camera]: Exist, NumDriver, DirectShow.</summary>
    Public Function SavedCamera() As String
        Dim config As New GBasic.GConfig(Path.Combine(_root, "LocalIni", "GDevice.ini"))
        Dim exist As String = "", numDriver As String = "", directShow As String = ""
        config.ReadString("Camera", "Exist", "", exist)
        config.ReadString("Camera", "NumDriver", "", numDriver)
        config.ReadString("Camera", "DirectShow", "", directShow)
        ' The three values joined by commas, each empty if missing, for example "1,0,1" for a
        ' DirectShow camera on driver 0.
        Return exist & "," & numDriver & "," & directShow
    End Function
End Class

''' <summary>The camera settings, opened as the cash desk does (New GUIDeviceGlobal().ShowPhotoDevice()).</summary>
Public Class GUIDeviceTests
    Implements IClassFixture(Of WorkstationFixture)

    Private ReadOnly _fixture As WorkstationFixture
    ''' <summary>
    ''' Shared device object used to read back what the dialog saved.
    ''' </summary>
    Private ReadOnly _gdev As GDevice.GGDevice = New GDevice.GDevGlobal().GDev

    Public Sub New(ByVal fixture As WorkstationFixture)
        _fixture = fixture
    End Sub

    Private Sub ShowPhotoDevice(ByVal ParamArray steps() As KeyValuePair(Of String, Action(Of Form)))
        ' The call that opens the dialog is handed to Drive together with the steps, each pairing
        ' a form name with what to do on it.
        Drive(Sub() Assert.True(New GUIDevice.GUIDeviceGlobal().ShowPhotoDevice()), steps)
    End Sub

    <Fact>
    Public Sub Ok_SavesADirectShowCamera_AndDeletesItWhenUnchecked()
        ' Checking the camera with DirectShow and pressing OK must save Exist 1, NumDriver 0 and
        ' DirectShow 1, and FindCamera must return a DirectShow camera.
        ShowPhotoDevice([Step]("frmPhotoDevice", Sub(f)
                                                     Find(Of CheckBox)(f, "chkCamera").Checked = True
                                                     Find(Of RadioButton)(f, "optDirectShow").Checked = True
                                                 End Sub), Press("frmPhotoDevice", "cmdOK"))
        Assert.Equal("1,0,1", _fixture.SavedCamera())
        Dim camera As GDevice.GCamera = Nothing
        Assert.True(_gdev.FindCamera(camera))
        Assert.True(camera.DirectShow)

        ' On reopening, DirectShow must still be selected; unchecking the camera and pressing OK
        ' sets Exist to 0, and FindCamera then finds none.
        ShowPhotoDevice([Step]("frmPhotoDevice", Sub(f)
                                                     Assert.True(Find(Of RadioButton)(f, "optDirectShow").Checked)
                                                     Find(Of CheckBox)(f, "chkCamera").Checked = False
                                                 End Sub), Press("frmPhotoDevice", "cmdOK"))
        Assert.StartsWith("0,", _fixture.SavedCamera())
        Assert.False(_gdev.FindCamera(camera))
    End Sub

    <Fact>
    Public Sub CancelAfterAChange_KeepsTheSavedCamera()
        ' A camera on driver 0 without DirectShow is saved first.
        Assert.True(_gdev.Init())
        _gdev.AddNewCamera(0, False)
        Assert.True(_gdev.Save())
        ' After the change, Cancel brings up another form, matched by "*", which is answered Yes;
        ' the saved settings must still be 1,0,0.
        ShowPhotoDevice([Step]("frmPhotoDevice", Sub(f) Find(Of CheckBox)(f, "chkCamera").Checked = False),
                        Press("frmPhotoDevice", "cmdCancel"),
                        [Step]("*", Sub(f) f.DialogResult = DialogResult.Yes))
        Assert.Equal("1,0,0", _fixture.SavedCamera())
        Assert.True(_gdev.FindCamera(Nothing))
    End Sub
End Class
