''' <summary>The SD370 back end's start: the suite's access control (GSDControl, on GSDControl.ini).</summary>
Public Class GApplication
    Implements GWSDTAService.IApplication

    Public Shared Function GetApplication() As GWSDTAService.IApplication
        Return New GApplication
    End Function

    Public Function Start(ByVal Settings As GWSDTAService.GSettings) As Boolean Implements GWSDTAService.IApplication.Start
        Return New GSDGlobal().GGSDC.Init()
    End Function

    Public Sub [End]() Implements GWSDTAService.IApplication.End
        Call New GSDGlobal().GGSDC.DisconnectDB()
    End Sub
End Class
