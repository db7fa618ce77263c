' Stand-in for the access-control server of the HS2 handshake: the console program that runs
' StandInServer on the settings of the ini it is given, until it is stopped.
Imports System.Threading

Module Program
    Sub Main(ByVal args As String())
        If args.Length < 1 Then
            Console.Error.WriteLine("usage: HS2Server.exe <ini file with [HS2] ServerPort and Directory>")
            Environment.Exit(2)
        End If
        Dim server As New StandInServer(args(0)) With {.Log = Console.Out}
        server.Start()
        Console.WriteLine("HS2 stand-in: port {0} on 127.0.0.1, folder {1}", server.Port, server.Folder)
        Thread.Sleep(Timeout.Infinite)
    End Sub
End Module
