Imports System.Reflection

''' <summary>
''' The transmission program as a person starts it: each workstation (a master and cash desk 02) is
''' set up by the example program in a registry of its own (HOME and MONO_REGISTRY_PATH), and the
''' program runs its batch switches there, without a window.
''' </summary>
Public Class GUITransmissionTests
    Private ReadOnly Bin As String = AppDomain.CurrentDomain.BaseDirectory

    Private Function Start(ByVal root As String, ByVal site As String, ByVal exe As String, ByVal args As String) As Process
        Dim info As New ProcessStartInfo("mono", """" & Path.Combine(Bin, exe) & """ " & args) With {.UseShellExecute = False}
        Dim home As String = Path.Combine(root, site & "-home")
        Directory.CreateDirectory(home)
        info.EnvironmentVariables("HOME") = home
        info.EnvironmentVariables("MONO_REGISTRY_PATH") = Path.Combine(home, "registry")
        info.EnvironmentVariables("MONO_IOMAP") = "all"
        Return Process.Start(info)
    End Function

    Private Function Run(ByVal root As String, ByVal site As String, ByVal exe As String, ByVal args As String) As Integer
        Using p As Process = Start(root, site, exe, args)
            Assert.True(p.WaitForExit(120000), exe & " " & args & " did not end")
            Return p.ExitCode
        End Using
    End Function

    ''' <summary>The program shows a message and waits for a person (it has not ended after 15 s); it is then ended.</summary>
    Private Sub WaitsOnAMessage(ByVal root As String, ByVal site As String, ByVal args As String)
        Using p As Process = Start(root, site, "GUITransmission.exe", args)
            Dim waits As Boolean = Not p.WaitForExit(15000)
            If waits Then p.Kill()
            Assert.True(waits, args & " ended without a message")
        End Using
    End Sub

    Private Function NewSites() As String
        Dim root As String = Path.Combine(Path.GetTempPath(), "guitransmissiontest" & Guid.NewGuid().ToString("N").Substring(0, 8))
        For Each site As String In {"master", "02"}
            Assert.Equal(0, Run(root, site, "GUITransmissionExample.exe", """" & root & """ " & site))
        Next
        Return root
    End Function

    <Fact>
    Public Sub GeneralDataSentByNetworkArriveInTheCashDeskWorkTransAndAreTakenInLocally()
        Dim root As String = NewSites()
        Try
            Dim package As String = Path.Combine(root, "02", "WorkTrans", "#GD.g7data")
            Run(root, "master", "GUITransmission.exe", "AUTO:#GD,SEND,NETWORK")
            Assert.True(File.Exists(package))

            Dim data As String = Path.Combine(root, "02", "DB", "GData.MDB")
            Dim before As Date = File.GetLastWriteTimeUtc(data)
            Threading.Thread.Sleep(1100)
            Run(root, "02", "GUITransmission.exe", "AUTO:#GD,RECV,LOCAL")
            Assert.False(File.Exists(package))
            Assert.True(File.GetLastWriteTimeUtc(data) > before)
        Finally
            Directory.Delete(root, True)
        End Try
    End Sub

    <Fact>
    Public Sub EachSwitchOfTheCommandLineRunsItsJob()
        Dim root As String = NewSites()
        Try
            Dim package As String = Path.Combine(root, "02", "WorkTrans", "#GD.g7data")
            Assert.Equal(0, Run(root, "master", "GUITransmission.exe", "COMPANY:9 AUTO:#GD,SEND,NETWORK"))
            Assert.False(File.Exists(package))
            Assert.Contains("<9>", File.ReadAllText(Path.Combine(root, "master-local", "Log", "GTransmission.log")))

            Dim planning As String = Path.Combine(root, "planning.ini")
            File.WriteAllText(planning, "[Planning]" & vbCrLf & "Lines=1" & vbCrLf & "[Line1]" & vbCrLf & "Model=#GD" & vbCrLf & "Direction=0" & vbCrLf & "CashDesks=02" & vbCrLf)
            Assert.Equal(0, Run(root, "master", "GUITransmission.exe", "COMPANY:1 BATCH:" & planning))
            Assert.True(File.Exists(package))

            ' Without a lock key the cash desk has no master to take a file from: FILE shows so and
            ' waits. SHOWERROR shows the error of a receive that AUTO alone only logs.
            WaitsOnAMessage(root, "02", "FILE:" & package)
            Assert.True(File.Exists(package))
            Assert.Equal(0, Run(root, "02", "GUITransmission.exe", "AUTO:#GD,RECV,LOCAL"))
            WaitsOnAMessage(root, "02", "SHOWERROR AUTO:#GD,RECV,LOCAL")

            ' RECOVER finds each database of a complete cash desk whatever the letter case of its
            ' name and restores none; a missing one is announced before all are restored.
            Dim db As String = Path.Combine(root, "02", "DB")
            Dim files As Func(Of String()) = Function() Directory.GetFiles(db).Select(Function(f) Path.GetFileName(f) & " " & New FileInfo(f).Length).OrderBy(Function(f) f).ToArray()
            Dim before As String() = files()
            Assert.Equal(0, Run(root, "02", "GUITransmission.exe", "RECOVER AUTO:#GD,RECV,LOCAL"))
            Assert.Equal(before, files())
            File.Delete(Path.Combine(db, "GSafe.MDB"))
            WaitsOnAMessage(root, "02", "RECOVER AUTO:#GD,RECV,LOCAL")
        Finally
            Directory.Delete(root, True)
        End Try
    End Sub

    <Fact>
    Public Sub AutoSwitchGivesModelDirectionModeAndCashState()
        Dim program As Type = Assembly.LoadFrom(Path.Combine(Bin, "GUITransmission.exe")).GetType("GUITransmission.GGlobal")
        Dim auto As MethodInfo = program.GetMethod("ProcessCommandLineAuto", BindingFlags.NonPublic Or BindingFlags.Static)
        Dim field As Func(Of String, Object) = Function(name) program.GetField(name, BindingFlags.NonPublic Or BindingFlags.Static).GetValue(Nothing)

        Assert.True(CBool(auto.Invoke(Nothing, {"#cash,send,network,20261201-1-ANNA-M1-02-1"})))
        Assert.Equal({"#CASH", "ETransDirSend", "ETransModeNetwork", "20261201-1-ANNA-M1-02-1"}, {field("BatchTransModel"), field("BatchTransDir").ToString(), field("BatchTransMode").ToString(), field("BatchTransCashState")})
        Assert.True(CBool(auto.Invoke(Nothing, {"#GD,RECV,LOCAL"})))
        Assert.Equal({"ETransDirReception", "ETModeLocImport"}, {field("BatchTransDir").ToString(), field("BatchTransMode").ToString()})
        Assert.False(CBool(auto.Invoke(Nothing, {"#GART,CHECK"})))
        Assert.False(CBool(auto.Invoke(Nothing, {"#GD,SEND,MODEM"})))
    End Sub
End Class
