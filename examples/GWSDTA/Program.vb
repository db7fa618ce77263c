Imports System.Threading

''' <summary>
''' Serves the DTA contractor web service (bin/GWSDTA/Debug) on 127.0.0.1 with GWSDTAHost, on the
''' workstation that GWSDTAWorkstation sets up in the folder given. The folder must be HOME, where
''' Mono keeps the DSNs, with MONO_REGISTRY_PATH set, so that its registry is its own.
''' Arguments: folder [port, default 8030] [site folder].
''' </summary>
Module Program
    Function Main(ByVal args() As String) As Integer
        Dim root As String = Path.GetFullPath(args(0))
        If String.IsNullOrEmpty(Environment.GetEnvironmentVariable("MONO_REGISTRY_PATH")) OrElse Path.GetFullPath(Environment.GetFolderPath(Environment.SpecialFolder.Personal)) <> root Then
            Console.WriteLine("Run with HOME=" & root & " and MONO_REGISTRY_PATH set: the workstation's folders and DSNs go to a registry of its own.")
            Return 1
        End If
        Dim port As Integer = If(args.Length > 1, CInt(args(1)), 8030)
        Dim site As String = Path.GetFullPath(If(args.Length > 2, args(2), Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "GWSDTA", "Debug")))
        GWSDTAWorkstation.Setup(root)
        GWSDTAHost.Start(site, port)
        Console.WriteLine("Serving " & site & " at http://127.0.0.1:" & port & "/ContractorService.asmx")
        Thread.Sleep(Timeout.Infinite)
        Return 0
    End Function
End Module
