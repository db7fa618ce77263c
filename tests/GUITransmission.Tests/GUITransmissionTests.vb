Imports System.Reflection

''' <summary>
''' The transmission program as a person starts it: each workstation (a master and cash desk 02) is
''' set up by the example program in a registry of its own (HOME and MONO_REGISTRY_PATH), and the
''' program runs its batch switches there, without a window.
''' </summary>
Public Class GUITransmissionTests
    Private ReadOnly Bin As String = AppDomain.CurrentDomain.BaseDirectory

    Private Function Run(ByVal root As String, ByVal site As String, ByVal exe As String, ByVal args As String) As Integer
        Dim start As New ProcessStartInfo("mono", """" & Path.Combine(Bin, exe) & """ " & args) With {.UseShellExecute = False}
        Dim home As String = Path.Combine(root, site & "-home")
        Directory.CreateDirectory(home)
        start.EnvironmentVariables("HOME") = home
        start.EnvironmentVariables("MONO_REGISTRY_PATH") = Path.Combine(home, "registry")
        start.EnvironmentVariables("MONO_IOMAP") = "all"
        Using p As Process = Process.Start(start)
            Assert.True(p.WaitForExit(120000), exe & " " & args & " did not end")
            Return p.ExitCode
        End Using
    End Function

    <Fact>
    Public Sub GeneralDataSentByNetworkArriveInTheCashDeskWorkTransAndAreTakenInLocally()
        Dim root As String = Path.Combine(Path.GetTempPath(), "guitransmissiontest" & Guid.NewGuid().ToString("N").Substring(0, 8))
        Try
            For Each site As String In {"master", "02"}
                Assert.Equal(0, Run(root, site, "GUITransmissionExample.exe", """" & root & """ " & site))
            Next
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
