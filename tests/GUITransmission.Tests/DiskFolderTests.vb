Imports System.Reflection
Imports System.Windows.Forms
Imports GBasic
Imports GUITransmission
Imports GUITransmission.UpgradeSupport

''' <summary>
''' The disk is a folder, as the folder dialog gives it (no separator at its end): what the
''' transmission window sends to the disk goes into it, is read back from it, and its cleaning
''' empties it. On the workstation of WorkstationTests (GData starts once a process).
''' </summary>
Partial Public Class WorkstationTests
    ''' <summary>Runs job in the transmission window, the main window as Sub Main makes it; the folder dialog is answered OK, each message Yes. Gives the messages' texts.</summary>
    Private Shared Function InTheWindow(ByVal job As Action(Of frmTransmission)) As List(Of String)
        Dim texts As New List(Of String)
        GGlobal.GTrans = New GTransGlobal
        Using frm As New frmTransmission, timer As New Timer With {.Interval = 200}
            AddHandler timer.Tick, Sub()
                                       For Each f As Form In Application.OpenForms.Cast(Of Form)().Where(Function(x) x.Modal AndAlso x.Tag Is Nothing).ToArray()
                                           f.Tag = "answered"
                                           If f.GetType().Name <> "MessageBoxForm" Then f.DialogResult = DialogResult.OK : Continue For
                                           texts.Add(CStr(f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f)))
                                           f.DialogResult = DialogResult.Yes
                                       Next
                                   End Sub
            timer.Start()
            GGlobal.MDIMainWindow = frm
            frm.Show()
            job(frm)
        End Using
        GGlobal.MDIMainWindow = Nothing
        Return texts
    End Function

    <Fact>
    Public Sub DeviceConfigurationGoesIntoTheDiskFolderAndIsReceivedFromIt()
        Dim disk As String = Path.Combine(_site.Root, "floppy")
        Directory.CreateDirectory(disk)
        Dim ini As String = Path.Combine(_site.Root, "02-local", "LocalIni", "2026", "GDevice.ini")
        Directory.CreateDirectory(Path.GetDirectoryName(ini))
        File.WriteAllText(ini, "[Ixnorel]" & vbCrLf & "Version=17.0.0" & vbCrLf)
        GBGlobal.GB.Drive = disk
        InTheWindow(Sub(frm) frm.mnuDCToDisk.PerformClick())
        Assert.Equal({"Device.zip"}, Directory.GetFiles(disk).Select(Function(f) Path.GetFileName(f)))

        File.Delete(ini)
        InTheWindow(Sub(frm) frm.mnuReceptionDeviceConfig.PerformClick())
        Assert.Equal("[Ixnorel]" & vbCrLf & "Version=17.0.0" & vbCrLf, File.ReadAllText(ini))
    End Sub

    <Fact>
    Public Sub AccountingDataReceivedFromTheDiskFolderAreListedAndCleanedAway()
        ' Cash desk 02's shift of 3 December is copied to the disk, beside another file.
        Dim disk As String = Path.Combine(_site.Root, "disk")
        Directory.CreateDirectory(disk)
        File.WriteAllText(Path.Combine(disk, "note.txt"), "")
        Dim gsl As GSale.GGSale = GSaleGSLGlobal_definst.GSL
        Assert.True(gsl.CreateCurrentSCashState(New GBString("1"), New GBString("ANNA"), New GBString("M1"), New GBString("02")))
        Assert.True(gsl.StopCashDesk(New GBDate(New Date(2026, 12, 3))))
        Assert.True(GGlobal.GetBatchSCashState("20261203-1-ANNA-M1-02-1"))
        Dim chosen As New GSale.GCollectionGSCashState
        chosen.Add(gsl.SCashState)
        GBGlobal.GB.Drive = disk
        Assert.True(GTransmissionGTGlobal_definst.GT.CopyCashState(Nothing, chosen, New GBString("02"), True))

        ' On the master: Reception, accounting data, disk; the cleaning question is answered Yes.
        Directory.CreateDirectory(Path.Combine(_site.Root, "master", "ini"))
        File.WriteAllText(Path.Combine(_site.Root, "master", "ini", "GSeason.ini"), "[Season]" & vbCrLf & "Code=2026" & vbCrLf)
        _site.UseSite("master")
        GGlobal.UI.CashDesk.Code.Value = "01"
        Try
            GBGlobal.GB.Drive = disk
            Dim texts As List(Of String) = InTheWindow(Sub(frm) frm.mnuReceptionAccountDataDisk.PerformClick())
            Assert.True(File.Exists(Path.Combine(_site.Root, "master", "DB", "1", "20261203", "1-ANNA-M1-02-1.mdb")))
            Assert.Contains(texts, Function(t) t.Contains("note.txt") AndAlso t.Contains("1-CashState--2026-20261203-1-ANNA-M1-02-1.g7data"))
            Assert.Empty(Directory.GetFiles(disk))
        Finally
            GGlobal.UI.CashDesk = New GData.GCashDesk
            _site.UseSite("02")
        End Try
    End Sub

    <Fact>
    Public Sub PartialGeneralDataCommandsRunOnTheDatabasesOfTheirFolders()
        ' The set Snow of the partial export (to the disk folder) and of the partial import: both
        ' command files copy GPath's DBSnow.mdb to a name given without a folder, the import's also
        ' deletes GPath's DBSnowOld.mdb and G7Path's Snow.mdb (named Old\Snow), and logs that path;
        ' both end with an empty line.
        ' The set Ice's command lacks its "=": its export fails and writes no archive.
        Dim transfer As String = Path.Combine(_site.Root, "g7", "Model", "PartialDataTransfer")
        Directory.CreateDirectory(transfer)
        File.WriteAllText(Path.Combine(transfer, "ExpSnow.txt"), "SYSTEM=COPY DBSnow DBSnowOut" & vbCrLf & "==+" & vbCrLf & vbCrLf, System.Text.Encoding.Unicode)
        File.WriteAllText(Path.Combine(transfer, "ExpIce.txt"), "DBSnow DELETE FROM Ice" & vbCrLf & "==" & vbCrLf, System.Text.Encoding.Unicode)
        File.WriteAllText(Path.Combine(transfer, "ImpSnow.txt"), "SYSTEM=KILL DBSnowOld" & vbCrLf & "==" & vbCrLf & "SYSTEM=KILL Old\Snow" & vbCrLf & "==" & vbCrLf & "SYSTEM=COPY DBSnow DBSnowIn" & vbCrLf & "==" & vbCrLf & vbCrLf)
        File.WriteAllText(Path.Combine(_site.Root, "02-local", "LocalIni", "GExport.ini"), "[French]" & vbCrLf & "Snow=ExpSnow.txt" & vbCrLf & "Ice=ExpIce.txt" & vbCrLf)
        File.WriteAllText(Path.Combine(_site.Root, "02-local", "LocalIni", "GImport.ini"), "[French]" & vbCrLf & "Snow=ImpSnow.txt" & vbCrLf)
        File.WriteAllText(Path.Combine(_site.Root, "02", "DBSnowOld.mdb"), "snow")
        File.WriteAllText(Path.Combine(_site.Root, "02", "DBSnow.mdb"), "snow")
        File.WriteAllText(Path.Combine(_site.Root, "g7", "Snow.mdb"), "snow")
        GBGlobal.GB.Drive = Path.Combine(_site.Root, "disk")
        Directory.CreateDirectory(GBGlobal.GB.Drive)
        InTheWindow(Sub(frm)
                        Using export As New frmExport With {.TransmisionType = GDeclaration.ETypeWindow.ETWDisk}
                            export.Show()
                            export.ListExportOut.SelectedIndex = 1
                            export.cmdAdd.PerformClick()
                            export.cmdSend.PerformClick()
                        End Using
                        Assert.False(File.Exists(Path.Combine(GBGlobal.GB.Drive, "GImportExport.zip")))
                        Using export As New frmExport With {.TransmisionType = GDeclaration.ETypeWindow.ETWDisk}
                            export.Show()
                            export.ListExportOut.SelectedIndex = 0
                            export.cmdAdd.PerformClick()
                            export.cmdSend.PerformClick()
                        End Using
                        ' The import from the disk offers the sets that the archive's comment names; Snow is chosen.
                        Using import As New frmImport With {.TransmisionType = GDeclaration.ETypeImport.ETYDisk}
                            import.Show()
                            import.ListImportout.SelectedIndex = 0
                            import.CmdAdd.PerformClick()
                            import.cmdImport.PerformClick()
                        End Using
                    End Sub)
        Assert.False(File.Exists(Path.Combine(_site.Root, "02", "DBSnowOld.mdb")))
        Assert.False(File.Exists(Path.Combine(_site.Root, "g7", "Snow.mdb")))
        Assert.Contains("Kill " & GBGlobal.GB.G7Path & "\Snow.mdb", File.ReadAllText(Path.Combine(transfer, "ImpSnow.log")))
        Assert.Equal("snow", File.ReadAllText(Path.Combine(_site.Root, "02", "DBSnowOut.mdb")))
        Assert.Equal("snow", File.ReadAllText(Path.Combine(_site.Root, "02", "DBSnowIn.mdb")))
    End Sub
End Class
