''' <summary>
''' The service's settings (web.config appSettings): dsn, the DSN of its database (the audit log,
''' schema GWSDTAService.sql); logPath, the folder of its flow log GWSDTAService.log; logFlow, "true" to
''' write a line a call there; logArchives, how many earlier days of that log are kept.
''' </summary>
Public Class GSettings
    Public dsn As String
    Public logArchives As String
    Public logFlow As String
    Public logPath As String
End Class
