' Deploys a web service and its binaries from folders next to the running executable into a fixed
' install tree, then, on a first install, registers an IIS site for it. On load the form looks for
' the IIS manager, first in the system folder and then under Sysnative, and picks a mode: error if
' IIS is missing, update if the web service folder already exists, otherwise new install. The
' deploy button rebuilds the bin folders, copies files, and on a new install asks for a port,
' creates the site and writes a desktop shortcut. Progress goes through Trace to both the text box
' and the log file, so logFile must exist before any Trace call.
Imports System.IO
Imports Microsoft.Web.Administration

Public Class frmWelcome


    Private Enum ESetupMode
        EError
        ENewInstall
        EUpdate
    End Enum

    Private mode As ESetupMode = ESetupMode.ENewInstall
    Private traceEnabled As Boolean = True
    Private logFile As GLogFile
    Private _commandRunIISConfig As String

    Private Const WebServiceRelativePath = "com\torvozo\g7\dta\contractorService"

    Private Sub cmdQuit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdQuit.Click
        Me.Close()
    End Sub

    Private Sub frmWelcome_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim commandRunIISConfig As String
        Dim commandRunIISConfig64 As String


        ' Created here so that a Trace from the IIS lookup below has a log file to write to.
        logFile = New GLogFile(Path.Combine(GetG7RootPath, "Log"), "GUISetupWSDTA.log")
        commandRunIISConfig = Path.Combine(System.Environment.GetFolderPath(System.Environment.SpecialFolder.System), "InetSrv", "InetMgr.exe")
        commandRunIISConfig64 = Path.Combine(System.Environment.ExpandEnvironmentVariables("%systemroot%\Sysnative"), "InetSrv\InetMgr.exe")

        ' The system-folder path is tried first; Sysnative is the route a 32-bit process takes to
        ' the 64-bit system folder, where the manager may be the only copy.
        If File.Exists(commandRunIISConfig) Then
            _commandRunIISConfig = commandRunIISConfig
        ElseIf File.Exists(commandRunIISConfig64) Then
            _commandRunIISConfig = commandRunIISConfig64
        Else
            Trace("Error : IIS is not installed on this computer")
            Me.cmdDeploy.Enabled = False
            Me.cmdLunchIISAdmin.Enabled = False
            Me.mode = ESetupMode.EError
        End If

        ' Checked after the IIS lookup, so an existing folder sets Update even when IIS was not
        ' found; the buttons disabled above stay disabled either way.
        If Directory.Exists(Me.GetWebServicePath) = True Then
            Me.mode = ESetupMode.EUpdate
        End If

        LoadMessage()
    End Sub

    Private Sub LoadMessage()
        Me.Text = "TORVOZO - WSDTA setup"
        ' IIf picks the caption from the mode, so the error and new-install modes both show
        ' "Install".
        cmdDeploy.Text = IIf(Me.mode = ESetupMode.EUpdate, "Update", "Install")

        Select Case Me.mode
            Case ESetupMode.ENewInstall
                Me.lblWelcome.Text = "This will install the G7 DTA web service on this computer"
            Case ESetupMode.EUpdate
                Me.lblWelcome.Text = "This will update the G7 DTA web service on this computer"
                Dim version As String = Me.GetVersion
                ' GetVersion returns an empty string when version.txt is absent, and then no
                ' version line is added.
                If version <> "" Then
                    Me.lblWelcome.Text &= vbCrLf + "Current version is " + version
                End If
            Case ESetupMode.EError
                Me.lblWelcome.Text = ""
        End Select
    End Sub

    Private Sub Display(ByVal msg As String)
        Me.txtTrace.AppendText(msg + vbCrLf)
    End Sub

    Private Sub Display(ByVal format As String, ByVal ParamArray args() As Object)
        Me.txtTrace.AppendText(String.Format(format, args) + vbCrLf)
    End Sub

    ''' <summary>
    ''' Windows major version 6 and later ship IIS 7 or newer; older systems use the IIS 6 script.
    ''' Elsewhere (Mono on Linux) the version is the kernel's, and only the IIS 7 API is there.
    ''' </summary>
    Private Function IsIIS_7_Or_Greater() As Boolean
        Return Environment.OSVersion.Platform <> PlatformID.Win32NT OrElse Environment.OSVersion.Version.Major >= 6
    End Function

    Private Sub CreateWebSiteIIS_7(ByVal portNumber As String)
        ' Nothing reaches IIS until CommitChanges; leaving the Using block earlier discards the
        ' pending pool, site and application.
        Using mgr As New ServerManager
        Dim appPool As ApplicationPool
        Dim app As Microsoft.Web.Administration.Application
        Dim appName As String

        Trace("Create ApplicationPool: Torvozo")
        appPool = mgr.ApplicationPools.Add("Torvozo")
        appPool.Enable32BitAppOnWin64 = True

        Trace("Create WebSite on port " & portNumber)
        ' The binding "*:port:" means all addresses, the given port and no host name, so port 1980
        ' gives "*:1980:".
        Dim site = mgr.Sites.Add("Torvozo", "http", "*:" & portNumber & ":", GetWebSitePath())

        Trace("Create Application")
        ' Backslashes become slashes so the virtual path mirrors the folder layout that
        ' GetWebServicePath builds under the site root.
        appName = "/" & WebServiceRelativePath.Replace("\", "/")
        app = site.Applications.Add(appName, GetWebServicePath)
        app.ApplicationPoolName = appPool.Name

        Trace("Commit changes to IIS")
        mgr.CommitChanges()
        End Using
    End Sub

    Private Sub CreateWebSiteIIS_6(ByVal portNumber As String)
        Dim pInfo As Process
        Dim sysRoot As String

        Trace("Create website on port " & portNumber)

        sysRoot = Environment.GetFolderPath(System.Environment.SpecialFolder.System)
        ' Runs the IIS 6 site script through cscript, and WaitForExit holds the form until the
        ' script ends.
        pInfo = Process.Start(sysRoot + "\cscript", sysRoot + "\iisweb.vbs /create c:\ixnorel7\WebSite Torvozo /b " & portNumber)
        pInfo.WaitForExit()
    End Sub

    Private Sub cmdDeploy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDeploy.Click
        ' An update is refused while the service is reported as running, since its files are about
        ' to be replaced.
        If mode = ESetupMode.EUpdate And Me.IsWSRunning() Then
            Trace("Error : The DTA web service is currently running this computer. Please stop its application pool before update")
            Exit Sub
        End If

        Me.Cursor = Cursors.WaitCursor
        ' A new log object and Reset give a log that holds only this run.
        logFile = New GLogFile(Path.Combine(GetG7RootPath(), "Log"), "GUISetupWSDTA.log")
        logFile.Reset()
        txtTrace.Clear()


        Try
            Trace("Start setup...")


            ' create dir and delete file to deploy

            DeleteDirectory(GetWebServiceBinPath())
            ' Only the bin folders are removed; the files at the top of the web service folder
            ' stay, so web.config survives an update.
            DeleteDirectory(GetG7BinPath())

            CreateDirectory(GetWebServicePath())
            CreateDirectory(GetWebServiceBinPath())
            CreateDirectory(GetG7BinPath())

            ' This file is deleted on every run; the other top-level files are simply overwritten.
            DeleteFile(Path.Combine(GetWebServicePath(), "PrecompiledApp.config"))

            ' copy file to deploy
            Dim srcFile As String
            Dim destFile As String
            Dim overwrite As Boolean

            For Each srcFilePath As String In Directory.GetFiles(Me.SrcWSDir)
                srcFile = Path.GetFileName(srcFilePath)
                ' web.config is copied only when it is missing, so a configuration edited on site
                ' is kept on update while a fresh install still receives it.
                overwrite = Not srcFile.Equals("web.config", StringComparison.OrdinalIgnoreCase)
                CopyFile(srcFilePath, Path.Combine(GetWebServicePath(), srcFile), overwrite)
            Next

            For Each srcFilePath As String In Directory.GetFiles(Me.SrcWSBinDir)
                destFile = Path.GetFileName(srcFilePath)
                CopyFile(srcFilePath, Path.Combine(GetWebServiceBinPath(), destFile), True)
            Next

            For Each srcFilePath As String In Directory.GetFiles(Me.SrcBinDir)
                destFile = Path.GetFileName(srcFilePath)
                CopyFile(srcFilePath, Path.Combine(GetG7BinPath(), destFile), True)
            Next


            Dim newPort As String

            Select Case mode
                Case ESetupMode.ENewInstall

                    ' get port number
                    Dim ok As Boolean
                    Do
                        newPort = InputBox("Please set a port number for the DTA website", "DTA website creation", "1980")
                        ' Asks again until the text is not empty and parses as an Int32: "abc" or
                        ' a cancelled box (empty text) asks again, "8080" is accepted.
                        ok = newPort <> ""
                    Loop While Not (ok And Int32.TryParse(newPort, 0))


                    If IsIIS_7_Or_Greater() Then
                        Me.CreateWebSiteIIS_7(newPort)
                    Else
                        Me.CreateWebSiteIIS_6(newPort)
                    End If

                    ' create shortcut
                    Trace("Create shortcut on desktop")
                    Dim folder As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.DesktopDirectory), "Flexible")
                    CreateDirectory(folder)

                    CopyRessource("ContractorService.url", folder)

                    Dim sr As New StreamReader(Path.Combine(folder, "ContractorService.url"))

                    Dim content As String = sr.ReadToEnd
                    sr.Close()

                    ' replace port number in the url file
                    content = content.Replace("http://localhost:1980", "http://localhost:" & newPort)
                    Dim sw As New StreamWriter(Path.Combine(folder, "ContractorService.url"))
                    sw.Write(content)
                    sw.Close()

                ' An update keeps the existing site, pool and shortcut; only the files change.
                Case ESetupMode.EUpdate

            End Select

            ' copy version.txt

            Me.CopyRessource("version.txt", Me.GetWebServiceBinPath)

            Trace("Setup completed")
        Catch ex As Exception
            ' Stops the remaining steps. A failed copy reaches here too; the other file helpers
            ' catch their own errors.
            Trace(ex.ToString())
            Trace("Setup failed")
        Finally
            ' The button is disabled after success and after failure alike, so each launch runs
            ' the deploy at most once.
            Me.cmdDeploy.Enabled = False
        End Try

        Me.Cursor = Cursors.Default
    End Sub

    Private Sub Trace(ByVal msg As String)
        If traceEnabled Then
            With txtTrace
                ' Putting the caret at the end and replacing the empty selection appends the line;
                ' Refresh repaints right away, because the deploy runs on the UI thread and the
                ' form cannot repaint on its own until it ends.
                .SelectionStart = .Text.Length
                .SelectedText = msg + vbCrLf
                .Refresh()
            End With
            ' Needs logFile to be set, which the load handler does before the first Trace.
            logFile.Log(msg)
        End If
    End Sub

    Private Sub Trace(ByVal format As String, ByVal ParamArray [params]() As Object)
        Trace(String.Format(format, [params]))
    End Sub

    Private Sub CopyFile(ByVal sourceFileName As String, ByVal destFileName As String, ByVal overwrite As Boolean)
        Try
            ' Copies when the destination is missing or overwrite is set; an existing file with
            ' overwrite False is left alone and nothing is logged.
            If ((Not File.Exists(destFileName) = True) Or (overwrite)) Then
                ' An existing read-only destination would make File.Copy fail; for a missing one
                ' the attribute lookup fails and the helper ignores the error.
                RemoveFileReadOnlyAttribute(destFileName)
                File.Copy(sourceFileName, destFileName, overwrite)
                Trace("Copy file to " + destFileName)
            End If
        Catch ex As Exception
            ' Logged, then passed on: the deploy stops and reports its failure.
            Trace(ex.Message)
            Throw
        End Try
    End Sub

    Private Sub DeleteFile(ByVal path As String)
        Try
            If File.Exists(path) Then
                ' File.Delete fails on a read-only file, so the attribute is cleared first.
                RemoveFileReadOnlyAttribute(path)
                File.Delete(path)
                Trace("Delete file {0}", path)
            End If
        Catch ex As Exception
            Trace(ex.Message)
        End Try
    End Sub

    Private Sub CreateDirectory(ByVal path As String)
        Try
            If Directory.Exists(path) = False Then
                Directory.CreateDirectory(path)
                Trace("Create directory " + path)
            End If
        Catch ex As Exception
            Trace(ex.Message)
        End Try
    End Sub

    Private Sub DeleteDirectory(ByVal path As String)
        Try
            If Directory.Exists(path) Then
                ' Directory.Delete without the recursive flag needs an empty folder, so files and
                ' then subfolders are removed depth first; if any of them stays, the final delete
                ' throws and the error is only logged.
                For Each filePath As String In Directory.GetFiles(path)
                    DeleteFile(filePath)
                Next

                For Each dirPath As String In Directory.GetDirectories(path)
                    DeleteDirectory(dirPath)
                Next

                Directory.Delete(path)
                Trace("Delete directory {0}", path)
            End If
        Catch ex As Exception
            Trace(ex.Message)
        End Try
    End Sub

    Private Sub RemoveFileReadOnlyAttribute(ByVal path As String)
        Try
            Dim attr As FileAttributes

            attr = File.GetAttributes(path)
            If (attr And FileAttributes.ReadOnly) = FileAttributes.ReadOnly Then
                ' The bit is known to be set here, so Xor clears it and keeps the rest: ReadOnly
                ' plus Archive becomes Archive.
                attr = attr Xor FileAttributes.ReadOnly
                File.SetAttributes(path, attr)
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Every install path derives from this fixed root: C:\Ixnorel7, or /Ixnorel7 where paths have no
    ''' drive letter (Mono on Linux).
    ''' </summary>
    Private Function GetG7RootPath() As String
        Return If(Path.DirectorySeparatorChar = "\"c, "C:\Ixnorel7", "/Ixnorel7")
    End Function

    Private Function GetG7BinPath() As String
        Return Path.Combine(Me.GetG7RootPath, "Bin")
    End Function

    Private Function GetWebSitePath() As String
        Return Path.Combine(Me.GetG7RootPath, "WebSite")
    End Function

    Private Function GetWebServicePath() As String
        ' The stored relative path uses backslashes; swapping in the platform separator keeps
        ' Path.Combine correct where the separator is "/".
        Return Path.Combine(Me.GetWebSitePath, WebServiceRelativePath.Replace("\"c, Path.DirectorySeparatorChar))
    End Function

    Private Function GetWebServiceBinPath() As String
        Return Path.Combine(Me.GetWebServicePath, "bin")
    End Function

    Private Function IsWSRunning() As Boolean
        Return False
    End Function

    Private Sub cmdLunchIISAdmin_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdLunchIISAdmin.Click
        ' Uses the path found at load time; when none was found this button is disabled.
        Process.Start(_commandRunIISConfig)
    End Sub

    Private Function GetVersion() As String
        Dim version As String
        Dim filePath As String
        Dim sr As StreamReader

        filePath = Path.Combine(Me.GetWebServiceBinPath, "version.txt")
        version = ""

        If File.Exists(filePath) Then
            sr = New StreamReader(filePath)
            ' Only the first line counts as the version; for an empty file ReadLine gives Nothing,
            ' which VB compares equal to "", so no version is shown.
            version = sr.ReadLine
            sr.Close()
        End If

        Return version
    End Function

    ' Source files

    Private ReadOnly Property CurrentPath() As String
        Get
            ' The folder of the running executable; the Deploy, Bin and Ressources sources all
            ' resolve from it.
            Dim fi As New FileInfo(System.Reflection.Assembly.GetExecutingAssembly.Location)

            Return fi.Directory.FullName
        End Get
    End Property

    Private Sub CopyRessource(ByVal resname As String, ByVal destPath As String)
        Dim srcFilePath As String
        Dim destFilePath As String

        srcFilePath = Path.Combine(Me.CurrentPath, "Ressources", resname)
        destFilePath = Path.Combine(destPath, resname)
        ' Resources are always overwritten, and a failed copy is passed on by CopyFile and ends
        ' the deploy.
        CopyFile(srcFilePath, destFilePath, True)
    End Sub

    Private ReadOnly Property SrcWSDir() As String
        Get
            Return Path.Combine(Me.CurrentPath, "Deploy")
        End Get
    End Property

    Private ReadOnly Property SrcWSBinDir() As String
        Get
            ' The web service's own binaries, which go to its bin folder, apart from the shared
            ' Bin copied from SrcBinDir.
            Return Path.Combine(Me.SrcWSDir, "Bin")
        End Get
    End Property

    Private ReadOnly Property SrcBinDir() As String
        Get
            Return Path.Combine(Me.CurrentPath, "Bin")
        End Get
    End Property

End Class
