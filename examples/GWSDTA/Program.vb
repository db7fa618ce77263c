Imports System.Threading

''' <summary>
''' Serves the DTA contractor web service (a copy of bin/GWSDTA/Debug in the folder) on 127.0.0.1
''' with GWSDTAHost, on the workstation that GWSDTAWorkstation sets up in the folder given. The
''' folder must be HOME, where Mono keeps the DSNs, with MONO_REGISTRY_PATH set, so that its
''' registry is its own. With --hs2 (W370) or --nac, the HS2 stand-in runs here too.
''' Arguments: folder [port, default 8030] [site folder] [--hs2 | --nac].
''' </summary>
Module Program
    Function Main(ByVal args() As String) As Integer
        Dim hs2 As String = Array.Find(args, Function(a) a = "--hs2" OrElse a = "--nac")
        args = Array.FindAll(args, Function(a) Not a.StartsWith("--"))
        Dim root As String = Path.GetFullPath(args(0))
        If String.IsNullOrEmpty(Environment.GetEnvironmentVariable("MONO_REGISTRY_PATH")) OrElse Path.GetFullPath(Environment.GetFolderPath(Environment.SpecialFolder.Personal)) <> root Then
            Console.WriteLine("Run with HOME=" & root & " and MONO_REGISTRY_PATH set: the workstation's folders and DSNs go to a registry of its own.")
            Return 1
        End If
        Dim port As Integer = If(args.Length > 1, CInt(args(1)), 8030)
        GWSDTAWorkstation.Setup(root)
        Dim site As String = GWSDTAWorkstation.CopySite(root, If(args.Length > 2, args(2), Nothing))
        If hs2 IsNot Nothing Then GWSDTAWorkstation.StartHS2(root, hs2 = "--nac").Log = Console.Out
        GWSDTAHost.Start(site, port)
        Console.WriteLine("Serving " & site & " at http://127.0.0.1:" & port & "/ContractorService.asmx")
        Thread.Sleep(Timeout.Infinite)
        Return 0
    End Function
End Module
