Imports System.Windows.Forms
Imports Microsoft.Win32
Imports GBasic
Imports GUITransmission
Imports GUITransmission.UpgradeSupport
Imports TD = GTransmission.GDeclaration

''' <summary>
''' Cash desk 02 set up by the example, and the program started on it in this process as Sub Main
''' starts it (the suite's folders and the DSNs it makes put aside and restored). Without a lock key the
''' workstation has no cash desk and only the administrator logs in: the tests begin behind the
''' login, with company 1 and, where a job needs it, the cash desk.
''' </summary>
Public Class WorkstationFixture
    Implements IDisposable

    Private Const General As String = ".Default\Software\IXNOREL\GENERAL"
    Private ReadOnly _dsns() As String = {"GData", "GSafe", "GDevice", "GTransmission", "DallaBex", "DallaBexLocal", "GDCBlock", "GDCRide", "GDCBedDay", "GDCComm", "GDCReservation", "GSCashState"}
    Public ReadOnly Root As String = Path.Combine(Path.GetTempPath(), "guitransmissionsite" & Guid.NewGuid().ToString("N").Substring(0, 8))
    Private ReadOnly _saved As New Dictionary(Of String, Object)
    Private ReadOnly _savedDsns As New List(Of GDsn)

    Public Sub New()
        Dim home As String = Path.Combine(Root, "02-home")
        Dim info As New ProcessStartInfo("mono", "GUITransmissionExample.exe """ & Root & """ 02") With {.UseShellExecute = False, .WorkingDirectory = AppDomain.CurrentDomain.BaseDirectory}
        info.EnvironmentVariables("HOME") = home
        info.EnvironmentVariables("MONO_REGISTRY_PATH") = Path.Combine(home, "registry")
        Using example As Process = Process.Start(info)
            example.WaitForExit()
            Assert.Equal(0, example.ExitCode)
        End Using
        Using key As RegistryKey = Registry.Users.CreateSubKey(General)
            For Each name As String In {"G7Path", "GPath", "GLocalPath", "GCurrentPath"}
                _saved(name) = key.GetValue(name)
            Next
            key.SetValue("G7Path", Path.Combine(Root, "g7"))
        End Using
        For Each name As String In _dsns
            Dim saved As GDsn = GDsn.GetDSN(name)
            If saved IsNot Nothing Then _savedDsns.Add(saved) : saved.Delete()
        Next
        Try
            UseSite("02")
            GGlobal.UI = New GGUITransmission
            Assert.True(GGlobal.UI.Init())
            GGlobal.UI.Company.Code.Value = "1"
            Assert.True(GDataGDGlobal_definst.GD.FindCompany(GGlobal.UI.Company.Code, GGlobal.UI.Company))
        Catch
            Dispose()
            Throw
        End Try
    End Sub

    ''' <summary>Points the suite's folders at a site of Root (02 or master) and starts GBasic on it.</summary>
    Public Sub UseSite(ByVal site As String)
        Using key As RegistryKey = Registry.Users.CreateSubKey(General)
            key.SetValue("GPath", Path.Combine(Root, site))
            key.SetValue("GCurrentPath", Path.Combine(Root, site))
            key.SetValue("GLocalPath", Path.Combine(Root, site & "-local"))
        End Using
        GBGlobal.GB.Init(False)
    End Sub

    ''' <summary>
    ''' ANNA's shifts at cash desk 02 closed on First and the day after; cash desk 01, its master for the
    ''' accounting data, is reached through the master's folder; cash desk 02 is chosen.
    ''' </summary>
    Public Sub CloseTwoShiftsForTheMaster(ByVal First As Date)
        Dim gsl As GSale.GGSale = GSaleGSLGlobal_definst.GSL
        Dim one As New GBString("1")
        For Each day As Date In {First, First.AddDays(1)}
            Assert.True(gsl.CreateCurrentSCashState(one, New GBString("ANNA"), New GBString("M1"), New GBString("02")))
            Assert.True(gsl.StopCashDesk(New GBDate(day)))
        Next
        Using mdb As New GMDB
            Assert.True(mdb.Init("GData") AndAlso mdb.ExecuteQueryWithParameters("INSERT INTO Transmission (CompanyCode, Code, TFunction, Master_CompanyCode, Master_Code) VALUES (@p0, @p1, @p2, @p0, @p3)", "1", "02", CInt(GData.GDeclaration.ETransmissionDirection.ETDexport), "01"))
        End Using
        Dim master As New GTransmission.GTransmissionConfig
        master.CompanyCode.Value = "1" : master.CashDeskCode.Value = "01"
        master.Current = TD.ECurrentTransmission.ENetworkPath
        master.NetworkPath.Value = Path.Combine(Root, "master")
        Assert.True(master.AddNew(True))
        Directory.CreateDirectory(Path.Combine(Root, "master", "ini"))
        File.WriteAllText(Path.Combine(Root, "master", "ini", "GSeason.ini"), "[Season]" & vbCrLf & "Code=2026" & vbCrLf)
        Assert.True(GDataGDGlobal_definst.GD.FindCashDesk(one, New GBString("02"), GGlobal.UI.CashDesk))
    End Sub

    ''' <summary>Runs show; each message box that opens meanwhile is answered OK. Gives how many opened.</summary>
    Public Shared Function Answering(ByVal show As Action) As Integer
        Dim boxes As New HashSet(Of Form)
        Using timer As New Timer With {.Interval = 200}
            AddHandler timer.Tick, Sub()
                                       For Each f As Form In Application.OpenForms.Cast(Of Form)().Where(Function(x) x.GetType().Name = "MessageBoxForm").ToArray()
                                           If boxes.Add(f) Then f.DialogResult = DialogResult.OK
                                       Next
                                   End Sub
            timer.Start()
            show()
        End Using
        Return boxes.Count
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        GDataGDGlobal_definst.GD.DisconnectDB()
        GTransmissionGTGlobal_definst.GT.DisconnectDB()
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
        Try
            Directory.Delete(Root, True)
        Catch ex As IOException
        End Try
    End Sub
End Class

Public Class WorkstationTests
    Implements IClassFixture(Of WorkstationFixture)

    Private ReadOnly _site As WorkstationFixture

    Public Sub New(ByVal site As WorkstationFixture)
        _site = site
    End Sub

    <Fact>
    Public Sub LoginRefusesTheCashierWithoutTheRight()
        ' LEO has no profile with the right STransmission. Without the workstation's lock key,
        ' GD.Connect refuses every cashier before the right is read (ANNA too); the built-in
        ' administrator logs in.
        Dim login As Func(Of String, DialogResult) =
            Function(user)
                Using frm As New frmConnect
                    AddHandler frm.Shown, Sub()
                                              frm.mskUserCode.Text = user
                                              frm.mskPassword.Text = If(user = "ADMIN", "dictionnaire", "snow")
                                              frm.cmdOK.PerformClick()
                                              If frm.Visible Then frm.Close()
                                          End Sub
                    Return frm.ShowDialog()
                End Using
            End Function
        Dim result As DialogResult
        Assert.Equal(1, WorkstationFixture.Answering(Sub() result = login("LEO")))
        Assert.Equal(DialogResult.Cancel, result)
        Assert.False(GGlobal.bConnectAdmin)
        Assert.Equal(0, WorkstationFixture.Answering(Sub() result = login("ADMIN")))
        Assert.Equal(DialogResult.OK, result)
        GGlobal.bConnectAdmin = False
    End Sub

    <Fact>
    Public Sub UserModelBecomesAMenuItemOfSendingAndReception()
        Dim folder As String = Path.Combine(_site.Root, "02-local", "Transmission", "UserModel")
        Directory.CreateDirectory(folder)
        File.WriteAllText(Path.Combine(folder, "Snow.ini"), "[Model]" & vbCrLf & "Code=#SNOW" & vbCrLf & "Label=&Snow report" & vbCrLf & "MenuIndex=9" & vbCrLf & "Direction=2" & vbCrLf & "[Files]" & vbCrLf & "File1=ini\GData.ini" & vbCrLf)
        GGlobal.GTrans = New GTransGlobal
        Using frm As New frmTransmission
            frm.Show()
            Assert.Contains("&Snow report", frm.mnuSending.MenuItems.Cast(Of MenuItem)().Select(Function(m) m.Text))
            Assert.Contains("&Snow report", frm.mnuReception.MenuItems.Cast(Of MenuItem)().Select(Function(m) m.Text))
        End Using
    End Sub

    <Fact>
    Public Sub AccountingDataOfAChosenDayAreSentToTheMasterAndReceivedThere()
        _site.CloseTwoShiftsForTheMaster(New Date(2026, 12, 1))
        Try
            ' As ConnectBatch runs AUTO:#CASH,SEND,NETWORK,20261201-1-ANNA-M1-02-1.
            GGlobal.bBatchMode = True
            GGlobal.GTrans = New GTransGlobal
            GGlobal.GTrans.LoadTransmissionModels()
            Assert.True(GGlobal.GetBatchSCashState("20261201-1-ANNA-M1-02-1"))
            Dim chosen As New GSale.GCollectionGSCashState
            chosen.Add(GSaleGSLGlobal_definst.GSL.SCashState)
            Call New GBatchTrans().InitModel("#CASH", TD.ETransDir.ETransDirSend, TD.ETransMode.ETransModeNetwork, chosen)
            Dim workTrans As String = Path.Combine(_site.Root, "master", "WorkTrans")
            Assert.Equal({"1-CashState-01-2026-20261201-1-ANNA-M1-02-1.g7data"}, Directory.GetFiles(workTrans).Select(Function(f) Path.GetFileName(f)))
            ' Sent again, the transmitted shift is left out: nothing to send, and the session closes.
            Call New GBatchTrans().InitModel("#CASH", TD.ETransDir.ETransDirSend, TD.ETransMode.ETransModeNetwork, chosen)
            Assert.False(GTransmissionGTGlobal_definst.GT.TransNet.IsDestinationOK(TD.EPathType.EPTWorkTrans, "", ""))

            ' On the master: Reception, accounting data, local folder.
            _site.UseSite("master")
            GGlobal.UI.CashDesk.Code.Value = "01"
            Assert.Equal(1, WorkstationFixture.Answering(AddressOf GGlobal.GTrans.ReceiveAccountDataLocal))
            Assert.True(File.Exists(Path.Combine(_site.Root, "master", "DB", "1", "20261201", "1-ANNA-M1-02-1.mdb")))
            Assert.False(Directory.Exists(Path.Combine(_site.Root, "master", "DB", "1", "20261202")))
            Assert.Empty(Directory.GetFiles(workTrans))
        Finally
            GGlobal.bBatchMode = False
            GGlobal.UI.CashDesk = New GData.GCashDesk
            _site.UseSite("02")
        End Try
    End Sub
    <Fact>
    Public Sub PartialCustomerExportAndImportKeepACustomer()
        ' Cash desk 02 exports the customers of the period to a disk (a folder here); the master
        ' takes the disk in, into its DallaBex database as the program's start there makes it.
        Dim disk As String = Path.Combine(_site.Root, "disk") & Path.DirectorySeparatorChar
        Directory.CreateDirectory(disk)
        Using mdb As New GMDB
            Assert.True(mdb.Init("DallaBex") AndAlso mdb.ExecuteQueryWithParameters("INSERT INTO Client (CompanyCode, Code, Name, InsertDate, UpdateDate) VALUES (@p0, @p1, @p2, @p3, @p3)", "1", "C42", "Frost", Date.Now.AddHours(-1)))
        End Using
        GGlobal.GTrans = New GTransGlobal
        ' The period's Send is pressed; the disk's folder dialog and the messages are answered OK.
        Using frm As New frmTransmission, timer As New Timer With {.Interval = 300}
            AddHandler timer.Tick, Sub()
                                       For Each f As Form In Application.OpenForms.Cast(Of Form)().Where(Function(x) x IsNot frm).ToArray()
                                           If f.GetType().Name <> "FrmPartialDate" Then
                                               f.DialogResult = DialogResult.OK
                                           ElseIf f.Tag Is Nothing Then
                                               f.Tag = "sent" : f.BeginInvoke(New Action(AddressOf DirectCast(f.Controls.Find("CmdSend", True)(0), Button).PerformClick))
                                           End If
                                       Next
                                   End Sub
            timer.Start()
            frm.Show()
            GBGlobal.GB.Drive = disk
            frm.mnuSndPartCustDK_Click(Nothing, Nothing)
            Assert.True(File.Exists(disk & "client.zip"))

            _site.UseSite("master")
            Dim master As String = Path.Combine(_site.Root, "master", "DB", "DallaBex.MDB")
            Directory.CreateDirectory(Path.GetDirectoryName(master))
            File.Copy(Path.Combine(_site.Root, "g7", "modeldb", "DallaBex.mdb"), master, True)
            Assert.True(GDsn.MakeDsnAccess("DallaBex", master).Save(False))
            GBGlobal.GB.Drive = disk
            frm.mnuRcvPartCustDK_Click(Nothing, Nothing)
        End Using
        Try
            Using mdb As New GMDB
                Dim rs As GMDBResultSet = Nothing
                Assert.True(mdb.Init("DallaBex") AndAlso mdb.ExecuteQueryWithParameters("SELECT Name FROM Client WHERE Code = @p0", rs, 0, "C42"))
                Assert.Equal("Frost", CStr(rs.rdoColumns("Name").Value))
                Assert.True(mdb.ExecuteQueryWithParameters("DELETE FROM Client WHERE Code = @p0", "C42"))
            End Using
            ' The same file in the local transfer folder (partial customer import, local) brings the
            ' deleted customer back.
            GBGlobal.GB.DeleteAllDirectory(GBGlobal.GB.Temp & "\geski7")
            Directory.CreateDirectory(Path.Combine(_site.Root, "g7", "worktrans"))
            File.Copy(disk & "client.zip", Path.Combine(_site.Root, "g7", "worktrans", "client.zip"))
            GGlobal.GTrans = New GTransGlobal
            Using frm As New frmTransmission
                frm.Show()
                WorkstationFixture.Answering(Sub() frm.mnuRcvPartCustLoc_Click(Nothing, Nothing))
            End Using
            Using mdb As New GMDB
                Dim rs As GMDBResultSet = Nothing
                Assert.True(mdb.Init("DallaBex") AndAlso mdb.ExecuteQueryWithParameters("SELECT Name FROM Client WHERE Code = @p0", rs, 0, "C42"))
                Assert.Equal("Frost", CStr(rs.rdoColumns("Name").Value))
            End Using
            ' A master whose Client table lacks a column that the merge sets: the import fails.
            Using mdb As New GMDB
                Assert.True(mdb.Init("DallaBex") AndAlso mdb.ExecuteQuery("ALTER TABLE Client DROP COLUMN CExternalRef"))
            End Using
            GGlobal.GTrans = New GTransGlobal
            Using frm As New frmTransmission
                frm.Show()
                Dim merged As Boolean = True
                WorkstationFixture.Answering(Sub() merged = frm.Impcli2())
                Assert.False(merged)
            End Using
        Finally
            _site.UseSite("02")
            ' The reception unzipped the disk's customers into the temporary folder.
            GBGlobal.GB.DeleteAllDirectory(GBGlobal.GB.Temp & "\geski7")
        End Try
    End Sub
End Class
