''' <summary>The HS2 back end's start: the handshake client (013_GHandShake, GHandshake.ini).</summary>
Public Class GApplication
    Implements GWSDTAService.IApplication

    Public Shared Function GetApplication() As GWSDTAService.IApplication
        Return New GApplication
    End Function

    Public Function Start(ByVal Settings As GWSDTAService.GSettings) As Boolean Implements GWSDTAService.IApplication.Start
        ' Start's result is the handshake client's Init result.
        Return GGHandShake.Init()
    End Function

    ''' <summary>
    ''' Nothing to release here.
    ''' </summary>
    Public Sub [End]() Implements GWSDTAService.IApplication.End
    End Sub
End Class
