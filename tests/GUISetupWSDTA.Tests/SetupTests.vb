Imports System.Reflection
Imports System.Windows.Forms
Imports GUISetupWSDTA

''' <summary>
''' Runs frmWelcome as the program does (Load, then the Deploy button) against its fixed root
''' /Ixnorel7, with the source folders laid beside GUISetupWSDTA.exe and the working folder as the
''' system folder (where the IIS manager is looked for and the IIS stand-in keeps its configuration).
''' Each test removes the folders it made: /Ixnorel7, the desktop's Flexible folder, its working folder.
''' </summary>
Public Class SetupTests
    Implements IDisposable

    ''' <summary>
    ''' Rooted path without a drive letter, so it resolves on the current drive; the service is
    ''' deployed there.
    ''' </summary>
    Private Const ServicePath = "/Ixnorel7/WebSite/com/torvozo/g7/dta/contractorService"
    Private ReadOnly exeDir As String = Path.GetDirectoryName(GetType(frmWelcome).Assembly.Location)
    Private ReadOnly work As String = Path.Combine(Path.GetTempPath(), "GUISetupWSDTA.Tests")
    ''' <summary>
    ''' Only folders absent when the test starts are listed, so Dispose removes what the test
    ''' created and leaves folders that were already there.
    ''' </summary>
    Private ReadOnly made As String() = {"/Ixnorel7", Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.DesktopDirectory), "Flexible"), work}.Where(Function(d) Not Directory.Exists(d)).ToArray()

    Public Sub New()
        ' Leftovers from an earlier test are cleared, so each test starts with exactly the files
        ' written below.
        For Each d In {work, Path.Combine(exeDir, "Deploy"), Path.Combine(exeDir, "Bin"), ServicePath, "/Ixnorel7/Bin"}
            If Directory.Exists(d) Then Directory.Delete(d, True)
        Next
        Directory.CreateDirectory(Path.Combine(work, "InetSrv"))
        Environment.CurrentDirectory = work
        ' An InetMgr.exe in the working folder's InetSrv, even an empty one, is what the form
        ' looks for before offering a deploy.
        File.WriteAllText("InetSrv/InetMgr.exe", "")
        ' Release layout: Deploy holds web.config, the asmx and the service DLL, Bin holds a
        ' library, Ressources holds the version file; short contents let each copy be recognised.
        Lay("Deploy/web.config", "new")
        Lay("Deploy/ContractorService.asmx", "asmx")
        Lay("Deploy/Bin/GWSDTA.dll", "svc")
        Lay("Bin/GBasic.dll", "lib")
        Lay("Ressources/version.txt", "9.2")
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The current directory is moved off the working folder before that folder is deleted.
        Environment.CurrentDirectory = exeDir
        For Each d In made
            If Directory.Exists(d) Then Directory.Delete(d, True)
        Next
    End Sub

    Private Sub Lay(ByVal name As String, ByVal content As String)
        Dim p = Path.Combine(exeDir, name)
        Directory.CreateDirectory(Path.GetDirectoryName(p))
        File.WriteAllText(p, content)
    End Sub

    Private Shared Function Member(ByVal f As frmWelcome, ByVal name As String) As Object
        ' The form's controls are non-public properties, so they are read through reflection.
        Return GetType(frmWelcome).GetProperty(name, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f)
    End Function

    Private Shared Sub ClickDeploy(ByVal f As frmWelcome)
        ' Calls the button handler directly, with the form as sender, as a click would.
        GetType(frmWelcome).GetMethod("cmdDeploy_Click", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(f, {f, EventArgs.Empty})
    End Sub

    <Fact>
    Public Sub UpdateCopiesTheThreeFoldersAndKeepsWebConfig()
        ' An existing service folder makes the form offer Update; its web.config and an old DLL
        ' show what the update keeps and what it removes.
        Directory.CreateDirectory(ServicePath & "/bin")
        File.WriteAllText(ServicePath & "/web.config", "site")
        File.WriteAllText(ServicePath & "/bin/Old.dll", "old")
        Using f As New frmWelcome
            f.Show()
            Assert.Equal("Update", CType(Member(f, "cmdDeploy"), Button).Text)
            ClickDeploy(f)
        End Using
        ' web.config keeps the site's content, Old.dll is gone, and bin holds exactly the service
        ' DLL and version.txt.
        Assert.Equal("site", File.ReadAllText(ServicePath & "/web.config"))
        Assert.Equal("asmx", File.ReadAllText(ServicePath & "/ContractorService.asmx"))
        Assert.Equal({"GWSDTA.dll", "version.txt"}, Directory.GetFiles(ServicePath & "/bin").Select(Function(x) Path.GetFileName(x)).OrderBy(Function(x) x))
        Assert.Equal("lib", File.ReadAllText("/Ixnorel7/Bin/GBasic.dll"))
        Assert.Contains("Setup completed", File.ReadAllText("/Ixnorel7/Log/GUISetupWSDTA.log"))
    End Sub

    ''' <summary>A file that can't be copied (here the release's version.txt is missing) stops the deploy, which says it failed.</summary>
    <Fact>
    Public Sub UpdateWithAFileNotCopiedReportsFailure()
        Directory.CreateDirectory(ServicePath)
        ' Removing version.txt makes one copy fail.
        File.Delete(Path.Combine(exeDir, "Ressources/version.txt"))
        Using f As New frmWelcome
            f.Show()
            ClickDeploy(f)
        End Using
        Dim log = File.ReadAllText("/Ixnorel7/Log/GUISetupWSDTA.log")
        Assert.Contains("Setup failed", log)
        Assert.DoesNotContain("Setup completed", log)
    End Sub

    <Fact>
    Public Sub NewInstallAsksThePortAndCreatesPoolSiteAndApplication()
        ' A timer's Tick runs while the deploy waits on its port InputBox; it takes the first open
        ' form other than frmWelcome, enters 8123 and presses OK, stopping first so that no second
        ' tick answers again.
        Dim answer As New Timer With {.Interval = 200}
        ' Answers the port InputBox: the first form opened beside frmWelcome.
        AddHandler answer.Tick, Sub()
                                    For Each dlg As Form In Application.OpenForms
                                        If TypeOf dlg Is frmWelcome Then Continue For
                                        answer.Stop()
                                        dlg.Controls.OfType(Of TextBox).First().Text = "8123"
                                        dlg.Controls.OfType(Of Button).First(Function(b) b.Text = "OK").PerformClick()
                                        Exit For
                                    Next
                                End Sub
        Using f As New frmWelcome
            f.Show()
            Assert.Equal("Install", CType(Member(f, "cmdDeploy"), Button).Text)
            answer.Start()
            ClickDeploy(f)
        End Using
        ' A new install writes the IIS configuration under the working folder's InetSrv\config: a
        ' pool with 32-bit enabled, a site of the same name bound to port 8123 on every address,
        ' and the application pointed at ServicePath.
        Dim host = XDocument.Load("InetSrv/config/applicationHost.config").Root.Element("system.applicationHost")
        Assert.Equal("true", host.Element("applicationPools").Elements("add").Single(Function(p) p.@name = "Torvozo").@enable32BitAppOnWin64)
        Dim site = host.Element("sites").Elements("site").Single(Function(s) s.@name = "Torvozo")
        Assert.Equal("*:8123:", site.Element("bindings").Element("binding").@bindingInformation)
        Dim app = site.Elements("application").Single(Function(a) a.@path = "/com/torvozo/g7/dta/contractorService")
        Assert.Equal("Torvozo", app.@applicationPool)
        Assert.Equal(ServicePath, app.Element("virtualDirectory").@physicalPath)
        ' A new install copies the release web.config, unlike Update, which keeps the one already
        ' there.
        Assert.Equal("new", File.ReadAllText(ServicePath & "/web.config"))
    End Sub

    <Fact>
    Public Sub WithoutIISManagerNothingIsOffered()
        ' Without InetMgr.exe, both the deploy button and the IIS manager button stay disabled.
        File.Delete("InetSrv/InetMgr.exe")
        Using f As New frmWelcome
            f.Show()
            Assert.False(CType(Member(f, "cmdDeploy"), Button).Enabled)
            Assert.False(CType(Member(f, "cmdLunchIISAdmin"), Button).Enabled)
        End Using
    End Sub

End Class
