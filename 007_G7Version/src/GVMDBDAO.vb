Friend Class GVMDBDAO
    Inherits GBasic.GMDBDAO
    ''' <summary>
    ''' Every trace goes to the base handler first, and Verbose (debug) traces are also logged with base,
    ''' method, query and status.
    ''' </summary>
    Public Overrides Sub OnTrace(ByVal level As GBasicCS.TraceLevel, ByVal BaseName As String, ByVal Method As String, ByVal executionTime As Double, ByVal status As String, ByVal query As String)
        MyBase.OnTrace(level, BaseName, Method, executionTime, status, query)

        If level = GBasicCS.TraceLevel.Verbose Then
            WriteLog("[" & BaseName & "] " & Method & " " & query & vbCrLf & status & vbCrLf)
        End If
    End Sub
End Class
