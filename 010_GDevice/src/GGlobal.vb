''' <summary>The one GGDevice of the process, made by the first GDevGlobal.</summary>
Public Module GGlobal
    Public GDevI As GGDevice
End Module
