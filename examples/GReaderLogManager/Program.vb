''' <summary>
''' Runs the reader-log export (GReaderLogManager.exe, beside this program) on a workstation of its
''' own (Workstation: reader-log rows of three days and two domains; the ini set to the last two
''' days before today and domain 1, or no Domains key with --all-domains; mail to the local SMTP
''' server), then prints the CSV file and the log that the batch wrote and the file in which the
''' SMTP server saved its mail (MAIL_FOLDER, default /tmp/enterprise-mail, in new/).
''' </summary>
Module Program
    Function Main(ByVal args() As String) As Integer
        Dim root As String = Path.Combine(Path.GetTempPath(), "greaderlogmanager-example")
        If Directory.Exists(root) Then Directory.Delete(root, True)
        Dim mailFolder As String = Path.Combine(If(Environment.GetEnvironmentVariable("MAIL_FOLDER"), "/tmp/enterprise-mail"), "new")
        Dim before As New HashSet(Of String)(If(Directory.Exists(mailFolder), Directory.GetFiles(mailFolder), New String() {}))
        Dim domains As String = If(args.Contains("--all-domains"), Nothing, "1")
        Using station As New Workstation(root, domains, 2, -1, "office@ski.example", "gates@ski.example")
            Console.WriteLine("Workstation " & root & ": reader log of " & Today.AddDays(-3).ToString("yyyy-MM-dd") & " to " & Today.AddDays(-1).ToString("yyyy-MM-dd") & ", domains 1 and 2; ini: NumberOfDays=2, Offset=-1, " & If(domains Is Nothing, "no Domains key", "Domains=" & domains))
            Dim batch As New ProcessStartInfo("mono", """" & Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "GReaderLogManager.exe") & """") With {.UseShellExecute = False}
            Using run As Process = Process.Start(batch)
                run.WaitForExit()
                Console.WriteLine("GReaderLogManager.exe ended with " & run.ExitCode)
            End Using
            Dim history As String = Path.Combine(root, "History", "ReaderLog")
            For Each file As String In If(Directory.Exists(history), Directory.GetFiles(history, "*", SearchOption.AllDirectories), New String() {})
                Console.WriteLine(file & ":")
                Console.WriteLine(IO.File.ReadAllText(file).TrimEnd())
            Next
        End Using
        Threading.Thread.Sleep(500)
        Dim mails As String() = If(Directory.Exists(mailFolder), Directory.GetFiles(mailFolder).Where(Function(f) Not before.Contains(f)).ToArray(), New String() {})
        For Each mail As String In mails
            Console.WriteLine("Mail saved by the SMTP server: " & mail)
            For Each line As String In File.ReadAllLines(mail).Where(Function(l) l.StartsWith("To:") OrElse l.StartsWith("Cc:") OrElse l.StartsWith("Subject:") OrElse l.Contains("filename="))
                Console.WriteLine("  " & line.Trim())
            Next
        Next
        Return If(mails.Length > 0, 0, 1)
    End Function
End Module
