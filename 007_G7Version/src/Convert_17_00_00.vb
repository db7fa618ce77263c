' Runs the version 17 conversion, which copies the admin database from the install directory's
' Admin folder into the Admin folder under GCurrentPath. It then renames the install copy with a
' .backup suffix. The copy is skipped when GCurrentPath is the install directory itself. It is
' also skipped when this machine's cash desk has type 1-AUX or 3-AIC, but in that case the install
' copy is still renamed. Copy must run before backup because the backup renames the file the copy
' reads. If the copy throws, the install copy is left untouched.
Option Explicit On
Imports GBasic

Module Convert_17_00_00
    Public Sub Conversion_17_00_00()
        UpdateGAdmin()
    End Sub

#Region "GADMIN update moved to GAdmin share"
    'Admin directory (path: GPath) is on non-default working directory
    'Copy GAdmin from "Install directory\Admin" to GPath\Admin (if needed and possible)
    '<install dir>\Admin\GAdmin.mdb -> <GPath>\Admin\GAdmin.mdb
    '<install dir>\Admin\GAdmin.mdb -> <install dir>\Admin\GAdmin.mdb.backup
    Private Sub UpdateGAdmin()
        ' The comparison ignores case. When both paths match, source and target are the same file,
        ' so nothing is copied and no backup is made, which keeps the only copy under its own
        ' name.
        If GLocalPath.Equals(GCurrentPath, StringComparison.OrdinalIgnoreCase) Then
            WriteLog("V17 Skip copy of GAdmin because GCurrentPath=GLocalPath")
            Exit Sub
        ElseIf IsCentralAux() Then
            WriteLog("V17 Skip copy of GAdmin on Central Aux.")
            BackupGAdmin()
            Exit Sub
        End If

        ' A failed copy exits before BackupGAdmin, so the install database is not renamed away
        ' while no working copy exists.
        Try
            CopyGAdmin()
        Catch ex As Exception
            WriteLog("V17 Copy GAdmin Error: " & ex.ToString())
            Exit Sub
        End Try

        BackupGAdmin()
    End Sub


    'Rename <install dir>\Admin\GAdmin.mdb to <install dir>\Admin\GAdmin.mdb.backup
    Private Sub BackupGAdmin()
        Dim gAdminInstallPath As String = IO.Path.Combine(GLocalPath, "Admin", "GAdmin.mdb")
        Dim gAdminInstallPathBackup As String = gAdminInstallPath & ".backup"
        Try
            If IO.File.Exists(gAdminInstallPath) Then
                ' File.Move throws if the .backup file already exists. The error is only logged,
                ' and the original stays in place.
                IO.File.Move(gAdminInstallPath, gAdminInstallPathBackup)
                WriteLog("V17 GAdmin backup to {0}", gAdminInstallPathBackup)
            End If
        Catch ex As Exception
            WriteLog("V17 Backup GAdmin Error: " & ex.ToString())
        End Try
    End Sub

    'Copy GAdmin from <install dir>\Admin to GPath\Admin
    Private Sub CopyGAdmin()
        Dim gAdminPath As String = IO.Path.Combine(GCurrentPath, "Admin")
        Dim gAdminPathFile As String = IO.Path.Combine(gAdminPath, "GAdmin.mdb")
        ' An existing target is never overwritten. The caller still goes on to rename the install
        ' copy.
        If IO.File.Exists(gAdminPathFile) Then Exit Sub
        Dim gAdminInstallPath As String = IO.Path.Combine(GLocalPath, "Admin", "GAdmin.mdb")
        If IO.File.Exists(gAdminInstallPath) Then
            IO.Directory.CreateDirectory(gAdminPath)
            IO.File.Copy(gAdminInstallPath, gAdminPathFile, False)
            WriteLog("V17 GAdmin successfully copied to {0}", gAdminPathFile)
        End If
    End Sub


    Private Function IsCentralAux() As Boolean
        Dim f As New GVMDBDAO
        ' If GData.mdb cannot be opened, the machine is treated as not Central Aux.
        If Not f.Init(IO.Path.Combine(GPath, "DB", "GData.mdb")) Then Return False

        Dim Central As String = Nothing
        Using f
            Dim rs As DAO.Recordset = Nothing
            Dim count As Integer
            ' Single quotes in the lock key are doubled so the value stays inside the SQL string
            ' literal.
            Dim Query As String = "SELECT CashDeskType_Code FROM CashDesk WHERE LockKey='" & Replace(GB.GetLockKey, "'", "''") & "'"
            If f.ExecuteQueryWithResult(Query, rs, count) Then
                ' Only the first matching row is read. With no row, Central becomes empty, which
                ' matches neither code.
                If count > 0 Then
                    Central = GBasic.GBString.ConvertFromSQL(rs.Fields("CashDeskType_Code").Value)
                Else
                    Central = String.Empty
                End If
                rs.Close()
            End If
        End Using

        ' If the query fails, Central stays Nothing. In VB, Nothing compares equal to an empty
        ' string, so the result is False.
        Return Central = "1-AUX" Or Central = "3-AIC"
    End Function
#End Region
End Module
