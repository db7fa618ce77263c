''' <summary>
''' Sets up the kiosk's workstation (KDReaderWorkstation) in the folder given; with "sqlserver" after
''' it the DTA database is the MariaDB database GDta (the kiosk looks for reservations only on a SQL
''' Server DSN). The folder must be HOME, where Mono keeps the DSNs, with MONO_REGISTRY_PATH set, so
''' that the workstation's registry is its own; the kiosk then runs with the same settings.
''' </summary>
Module Program
    Function Main(ByVal args() As String) As Integer
        Dim root As String = Path.GetFullPath(args(0))
        If String.IsNullOrEmpty(Environment.GetEnvironmentVariable("MONO_REGISTRY_PATH")) OrElse Path.GetFullPath(Environment.GetFolderPath(Environment.SpecialFolder.Personal)) <> root Then
            Console.WriteLine("Run with HOME=" & root & " and MONO_REGISTRY_PATH set: the workstation's folders and DSNs go to a registry of its own.")
            Return 1
        End If
        KDReaderWorkstation.Setup(root, Array.IndexOf(args, "sqlserver") > 0)
        Console.WriteLine("Keycard {0}: {1}", KDReaderWorkstation.Card, KDReaderWorkstation.CardNumber)
        Console.WriteLine("Put it on the reader: echo {0} > {1}", KDReaderWorkstation.Card, KDReaderWorkstation.CardFile)
        Return 0
    End Function
End Module
