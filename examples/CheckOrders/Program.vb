''' <summary>
''' Sets up the order check's workstation (CheckOrdersWorkstation) in the folder given, on Access
''' DSNs or, with "sqlserver", on the MariaDB databases DallaBex and GDta. With "newrun" it only
''' writes the position files of the web service's new run. The folder must be HOME, where Mono
''' keeps the DSNs (HKEY_CURRENT_USER), with MONO_REGISTRY_PATH (HKEY_USERS) set, so that the
''' workstation's registry is its own; the tool then runs with the same settings.
''' </summary>
Module Program
    Function Main(ByVal args() As String) As Integer
        Dim root As String = Path.GetFullPath(args(0))
        If String.IsNullOrEmpty(Environment.GetEnvironmentVariable("MONO_REGISTRY_PATH")) OrElse Path.GetFullPath(Environment.GetFolderPath(Environment.SpecialFolder.Personal)) <> root Then
            Console.WriteLine("Run with HOME=" & root & " and MONO_REGISTRY_PATH set: the workstation's folders and DSNs go to a registry of its own.")
            Return 1
        End If
        If Array.IndexOf(args, "newrun") > 0 Then
            CheckOrdersWorkstation.NewRun(root)
        Else
            CheckOrdersWorkstation.Setup(root, Array.IndexOf(args, "sqlserver") > 0, "DallaBex", "GDta")
            Console.WriteLine("Orders without a sale line: " & String.Join(", ", CheckOrdersWorkstation.Unpaid) & "; paid: " & CheckOrdersWorkstation.Paid)
        End If
        Console.WriteLine("Position files in " & CheckOrdersWorkstation.PositionFolder(root) & ":")
        For Each file As String In Directory.GetFiles(CheckOrdersWorkstation.PositionFolder(root))
            Console.WriteLine("  " & Path.GetFileName(file))
        Next
        Return 0
    End Function
End Module
