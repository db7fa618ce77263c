''' <summary>
''' The permissions as the access control's server holds them (its database, GSDControl's DSN). The
''' data carrier is GSDControl's DataCarrierIdView.
''' </summary>
Public Class GGACPermission
    ''' <summary>
    ''' Brings a permission read on a card up to date with the server: its end of validity and last
    ''' use. False when the server holds no such permission on that data carrier.
    ''' </summary>
    Public Shared Function UpdatePermissionWithRemoteDatabase(ByVal Permission As PermissionView, ByVal DataCarrier As DataCarrierIdView) As Boolean
        Dim rs As GMDBResultSet = Nothing
        If Not New GSDGlobal().GGSDC.Query("SELECT EndValidityDate, LastUseDate FROM ACSkiPermission WHERE PermissionId = @p0 AND SDChid = @p1 AND SDSerialNumber = @p2", rs, Permission.Id, DataCarrier.ChipId, DataCarrier.SerialNumber) OrElse rs.EOF Then Return False
        Permission.EndValidityDate = CDate(rs.rdoColumns("EndValidityDate").Value)
        Permission.IsAlreadyUsed = Not IsDBNull(rs.rdoColumns("LastUseDate").Value)
        If Permission.IsAlreadyUsed Then Permission.LastUseDate = CDate(rs.rdoColumns("LastUseDate").Value)
        rs.Close()
        Return True
    End Function
End Class
