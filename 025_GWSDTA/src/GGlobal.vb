' Builds the backend from application settings and hands each request a new session and a matching
' service. Application_Start reads the settings, may turn on SOAP tracing, and starts the shared
' application with the NAC and 370 implementations. GetService starts the application on first
' use, and Application_End shuts it down.
Imports GWSDTA.GWSDTA

Public Module GGlobal
    Public Sub Application_Start()
        Dim Settings As New GWSDTAService.GSettings
        With Settings
            .dsn = System.Configuration.ConfigurationManager.AppSettings("dsn")
            .logArchives = System.Configuration.ConfigurationManager.AppSettings("logArchives")
            .logFlow = System.Configuration.ConfigurationManager.AppSettings("logFlow")
            .logPath = System.Configuration.ConfigurationManager.AppSettings("logPath")
        End With

        ' Boolean.TryParse fails on a missing or non-boolean value, so tracing turns on only when
        ' the setting parses as True, in any letter case.
        Dim soapTrace As String = System.Configuration.ConfigurationManager.AppSettings("soapTrace")
        Dim soapTraceActivated As Boolean
        If System.Boolean.TryParse(soapTrace, soapTraceActivated) AndAlso soapTraceActivated Then
            WebServiceTraceExtension.RegisterWebServiceTraceExtension()
        End If

        Dim Applications As New System.Collections.Generic.List(Of GWSDTAService.IApplication)
        With Applications
            .Add(GWSDTAServiceNAC.GApplication.GetApplication())
            .Add(GWSDTAService370.GApplication.GetApplication())
        End With

        Call GWSDTAService.GApplication.Start(Applications, Settings)
    End Sub

    Public Sub Application_End()
        Call GWSDTAService.GApplication.End()
    End Sub

    Public Function GetSession() As GWSDTAService.ISession
        Return New GWSDTAService.GSession()
    End Function

    Public Function GetService(ByVal session As GWSDTAService.ISession) As GWSDTAService.IContractorService
        ' Locking on a string literal makes every caller wait on the same interned object, so the
        ' start check, the start call and the service choice run one thread at a time.
        SyncLock "GetService"
            If (Not GWSDTAService.GApplication.IsInitialized) Then Call Application_Start()

            If (Not GWSDTAService.GApplication.IsInitialized) Then
                Throw New System.Exception("System not initialized")
            ElseIf (session.ControlType = GDta.GDeclaration.EControlType.W370) Then
                Return New GWSDTAService370.GService(session)
            Else
                Return New GWSDTAServiceNAC.GService(session)
            End If
        End SyncLock
    End Function
End Module
