''' <summary>A back end's start and end (GWSDTAServiceNAC, GWSDTAService370).</summary>
Public Interface IApplication
    Function Start(ByVal Settings As GSettings) As Boolean
    Sub [End]()
End Interface

''' <summary>
''' The service's start: GBasic, GData, DallaBex and GDta (their ini as the suite's folders hold
''' them), the audit-log database named by the dsn setting, the flow log, then each back end.
''' One start serves every request until End.
''' </summary>
Public NotInheritable Class GApplication
    Private Shared _applications As List(Of IApplication)
    Private Shared _isInitialized As Boolean
    Friend Shared Settings As GSettings
    Friend Shared AuditLog As GMDB
    Private Shared ReadOnly LogLock As New Object

    Private Sub New()
    End Sub

    Public Shared ReadOnly Property IsInitialized() As Boolean
        Get
            Return _isInitialized
        End Get
    End Property

    Public Shared Sub Start(ByVal Applications As List(Of IApplication), ByVal Settings As GSettings)
        GApplication.Settings = Settings
        _applications = Applications
        ArchiveLog()
        GBGlobal.GB.SetNoMsgBoxForError()
        Dim ok As Boolean = New GData.GDGlobal().GD.Init() AndAlso New DallaBex.GGCGlobal().GGC.Init(False, "GWSDTA") AndAlso GDta.GGDta.Init()
        If ok AndAlso Not String.IsNullOrEmpty(Settings.dsn) Then
            If GDsn.GetDSN(Settings.dsn) Is Nothing Then ok = GDsn.MakeDsnAccess(Settings.dsn, GBGlobal.GB.ConcatDirectoryFile(GBGlobal.GB.GPath, "DB\GWSDTAService.MDB")).Save(False)
            AuditLog = New GMDB
            ok = ok AndAlso AuditLog.Init(Settings.dsn)
        End If
        For Each application As IApplication In Applications
            ok = ok AndAlso application.Start(Settings)
        Next
        WriteLog("Start: " & If(ok, "ready", "failed, " & GBGlobal.GB.Error.ToString()))
        _isInitialized = ok
    End Sub

    Public Shared Sub [End]()
        If _applications IsNot Nothing Then
            For Each application As IApplication In _applications
                application.End()
            Next
        End If
        If AuditLog IsNot Nothing Then AuditLog.Dispose()
        AuditLog = Nothing
        _isInitialized = False
        WriteLog("End")
    End Sub

    Private Shared ReadOnly Property LogFile() As String
        Get
            If Settings Is Nothing OrElse String.IsNullOrEmpty(Settings.logPath) Then Return Nothing
            Return IO.Path.Combine(Settings.logPath, "GWSDTAService.log")
        End Get
    End Property

    ''' <summary>Writes a line to the flow log (when logPath is set).</summary>
    Friend Shared Sub WriteLog(ByVal Text As String)
        If LogFile Is Nothing Then Return
        SyncLock LogLock
            IO.Directory.CreateDirectory(Settings.logPath)
            IO.File.AppendAllText(LogFile, Now.ToString("yyyy-MM-dd HH:mm:ss.fff") & " " & Text & Environment.NewLine)
        End SyncLock
    End Sub

    ''' <summary>A log of an earlier day becomes GWSDTAService-yyyyMMdd.log; only the logArchives latest of those are kept.</summary>
    Private Shared Sub ArchiveLog()
        If LogFile Is Nothing OrElse Not IO.File.Exists(LogFile) Then Return
        Dim day As Date = IO.File.GetLastWriteTime(LogFile).Date
        If day < Today Then IO.File.Move(LogFile, IO.Path.Combine(Settings.logPath, "GWSDTAService-" & day.ToString("yyyyMMdd") & ".log"))
        Dim archives As New List(Of String)(IO.Directory.GetFiles(Settings.logPath, "GWSDTAService-*.log"))
        archives.Sort()
        For i As Integer = 0 To archives.Count - CInt(Val(Settings.logArchives)) - 1
            IO.File.Delete(archives(i))
        Next
    End Sub
End Class
