Imports System.Windows.Forms

''' <summary>
''' The README's example with its argument test: after its print it opens the driver's
''' configure-and-test form, as the device setup program does. The example runs in an application
''' domain of its own, as in a process of its own: the device layer starts once in a domain.
''' </summary>
Public Class ConfigureAndTestExampleTests
    <Fact>
    Public Sub TheExampleOpensTheTestFormAndAChosenTestReachesThePrinter()
        Dim folder As String = Path.Combine(Path.GetTempPath(), "gier512-example")
        Dim domain As AppDomain = AppDomain.CreateDomain("GIER512Example", Nothing, AppDomain.CurrentDomain.SetupInformation)
        Try
            domain.DoCallBack(AddressOf RunTheExampleAndSendTheThirdTest)
            Assert.Equal(0, domain.GetData("result"))
            Dim frames As String() = Directory.GetFiles(Path.Combine(folder, "Spool", "COM1"), "*-frame.prn").OrderBy(Function(f) f).ToArray()
            Assert.Equal(ChrW(2) & "^?03^," & ChrW(3), File.ReadAllText(frames.Last()))
        Finally
            AppDomain.Unload(domain)
            Directory.Delete(folder, True)
        End Try
    End Sub

    ''' <summary>Runs the example with test; in the form, the third stored test is chosen and sent, then the form is quit.</summary>
    Private Shared Sub RunTheExampleAndSendTheThirdTest()
        Using timer As New Timer With {.Interval = 200}
            AddHandler timer.Tick, Sub()
                                       Dim form As Form = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) f.Name = "frmConfigureAndTest" AndAlso f.Visible)
                                       If form Is Nothing Then Return
                                       timer.Stop()
                                       DirectCast(form.Controls.Find("lstTest", True)(0), ListBox).SelectedIndex = 2
                                       DirectCast(form.Controls.Find("cmdTest", True)(0), Button).PerformClick()
                                       DirectCast(form.Controls.Find("cmdQuit", True)(0), Button).PerformClick()
                                   End Sub
            timer.Start()
            AppDomain.CurrentDomain.SetData("result", Reflection.Assembly.Load("GIER512Example").EntryPoint.Invoke(Nothing, {New String() {"test"}}))
        End Using
    End Sub
End Class
