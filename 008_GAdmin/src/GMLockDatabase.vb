''' <summary>
''' Releases what a stopped program left locked: the accounting database of the current company
''' and a day's cash states.
''' </summary>
Public Class GMLockDatabase
    ''' <summary>Closes and reopens the accounting database, which drops its open transactions.</summary>
    Public Function UnLockAccount() As Boolean
        GAccountGAGlobal_definst.GA.DisconnectDB()
        Return GAccountGAGlobal_definst.GA.ConnectDB()
    End Function

    ''' <summary>Closes the sales databases and removes the lock files (.ldb) of the company's
    ''' cash states of that day, GPath\DB\company\yyyyMMdd.</summary>
    Public Function UnLockCashState(ByRef companyCode As GBString, ByRef d As GBDate) As Boolean
        Dim folder As String = GB.GPath & "\DB\" & Trim(companyCode.Value) & "\" & Format(d.Value, "yyyyMMdd")
        GSL.DisconnectDB()
        If IO.Directory.Exists(folder) Then
            For Each f As String In IO.Directory.GetFiles(folder, "*.ldb")
                GGlobal.DeleteFile(f)
            Next
        End If
        Return GSL.ConnectDB()
    End Function
End Class
