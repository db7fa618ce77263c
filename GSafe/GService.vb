''' <summary>A service (a task that rights are given for; table Service).</summary>
Public Class GService
    Public Code As New GBasic.GBString
    Public Label As New GBasic.GBString
    Public Flag As New GBasic.GBString

    Private Shared ReadOnly Property GSA() As GGSafe
        Get
            ' GSGlobal holds one GGSafe for the process, so every service uses the same
            ' connection.
            Return New GSGlobal().GSA
        End Get
    End Property

    ''' <summary>
    ''' Only the current row is read; callers such as FindProfile advance the result set themselves.
    ''' </summary>
    Friend Shared Function FromResult(ByVal rs As GBasic.GMDBResultSet) As GService
        Dim service As New GService
        service.Code.SQLToVB(rs.rdoColumns("Code").Value)
        service.Label.SQLToVB(rs.rdoColumns("Label").Value)
        service.Flag.SQLToVB(rs.rdoColumns("Flag").Value)
        Return service
    End Function

    Public Function AddNew() As Boolean
        ' Commit is False, so the insert joins any transaction the caller has open.
        Return GSA.Execute(False, "INSERT INTO Service (Code, Label, Flag) VALUES (@p0, @p1, @p2)", Code, Label, Flag)
    End Function

    Public Function Update() As Boolean
        ' Code, the key, is the last value because it maps to @p2 in the WHERE clause; Update
        ' never changes it.
        Return GSA.Execute(False, "UPDATE Service SET Label = @p0, Flag = @p1 WHERE Code = @p2", Label, Flag, Code)
    End Function
End Class
