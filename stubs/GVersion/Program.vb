''' <summary>
''' Stand-in for GVersion.exe, the suite's version program that GAdmin runs when it activates a
''' season (GVersion.exe -admin); the program is not in the repository. It records each call, with
''' its arguments, in GLocalPath\Log\GVersion.log and changes nothing.
''' </summary>
Module Program
    Sub Main(ByVal args() As String)
        Dim log As String = IO.Path.Combine(GBasicCS.GG7.GetGLocalPath(), "Log")
        IO.Directory.CreateDirectory(log)
        IO.File.AppendAllText(IO.Path.Combine(log, "GVersion.log"), Now.ToString("yyyy-MM-dd HH:mm:ss") & " GVersion.exe " & String.Join(" ", args) & Environment.NewLine)
    End Sub
End Module
