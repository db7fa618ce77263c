' Detects incoming transfer data held in a file named "#GD.g7data", either already in the
' WorkTrans folder under GB.GPath or at the root of a ready removable drive, and imports it by
' running GuiTransmission.exe. The removable-drive check copies the file into WorkTrans and
' records the drive root in _lastDrive, which WaitDriveIsRemoved then polls for. ReceiveData
' closes the database connections before the external program runs and reopens them afterwards.
' The checks log exceptions and report False rather than throwing.
Imports System.IO

Public Class Trans

    Private Shared _lastDrive As String

    ''' <summary>
    ''' Only a non-empty receive file counts; a zero-length file is treated as no data.
    ''' </summary>
    Public Shared Function IsDataToReceiveWorktrans() As Boolean
        Try
            Dim dirWorkTrans As String = Path.Combine(GB.GPath, "WorkTrans")
            Dim receiveFile As String = Path.Combine(dirWorkTrans, "#GD.g7data")
            If Directory.Exists(dirWorkTrans) AndAlso File.Exists(receiveFile) Then
                Dim fInfo As FileInfo = New FileInfo(receiveFile)
                Return (fInfo.Length > 0)
            End If
        Catch ex As Exception
            GGlobal.WriteTrace(GBasicCS.TraceLevel.Error, "Error Checking Data To Receive: " & ex.ToString)
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Stops at the first removable drive holding a non-empty file. If WorkTrans already has a
    ''' receive file, File.Copy without overwrite throws, and that is logged and reported as False.
    ''' </summary>
    Public Shared Function IsDataToReceiveRemovable() As Boolean
        Try
            Dim dirWorkTrans As String = Path.Combine(GB.GPath, "WorkTrans")
            Dim receiveFile As String = Path.Combine(dirWorkTrans, "#GD.g7data")
            Dim drives As DriveInfo() = DriveInfo.GetDrives()
            For Each drvInfo As DriveInfo In drives
                If drvInfo.DriveType = DriveType.Removable AndAlso drvInfo.IsReady Then
                    Dim transFile As String = Path.Combine(drvInfo.RootDirectory.FullName, "#GD.g7data")
                    If File.Exists(transFile) Then
                        Dim fInfo As FileInfo = New FileInfo(transFile)
                        If fInfo.Length > 0 Then
                            Directory.CreateDirectory(dirWorkTrans)
                            File.Copy(transFile, receiveFile)
                            _lastDrive = drvInfo.RootDirectory.FullName
                            Return True
                        End If
                    End If
                End If
            Next

        Catch ex As Exception
            GGlobal.WriteTrace(GBasicCS.TraceLevel.Error, "Error Checking Data To Receive (Removable): " & ex.ToString)
        End Try
        Return False
    End Function

    ''' <summary>
    ''' The timeout is in seconds, and the drive list is polled every 500 ms. Returns as soon as the
    ''' recorded root is no longer listed, on any exception, or after the timeout. If no drive was
    ''' recorded, nothing matches and it returns at once.
    ''' </summary>
    Public Shared Sub WaitDriveIsRemoved(ByVal timeout As Integer)
        Dim d As DateTime = DateTime.Now
        Do
            Try
                Dim drives As DriveInfo() = DriveInfo.GetDrives()
                Dim drvRemoved As Boolean = True
                For Each drvInfo As DriveInfo In drives
                    If drvInfo.RootDirectory.FullName.Equals(_lastDrive) Then
                        drvRemoved = False
                        Exit For
                    End If
                Next
                If drvRemoved Then
                    Exit Do
                Else
                    Threading.Thread.Sleep(500)
                End If
            Catch
                Exit Do
            End Try
        Loop While (DateTime.Now.Subtract(d).TotalSeconds < timeout)
    End Sub

    Public Shared Sub ReceiveData()
        DisconnectDatabases()
        GGlobal.WriteTrace(GBasicCS.TraceLevel.Verbose, "ReceiveData: Start")
        Try
            Using p As Process = Process.Start(Path.Combine(GBasic.GGBasic.GetExePath(), "GuiTransmission.exe"), "Auto:#GD,Recv,Local")
                ' Waits at most 30 seconds; after that the method goes on while the process may
                ' still be running.
                p.WaitForExit(30000)
            End Using
            GGlobal.WriteTrace(GBasicCS.TraceLevel.Verbose, "ReceiveData: Done")
        Catch ex As Exception
            GGlobal.WriteTrace(GBasicCS.TraceLevel.Error, "Error ReceiveData: " & ex.ToString)
        End Try
        ' Reconnection is attempted even when starting or waiting for the process failed, so the
        ' databases are not left disconnected.
        If Not ReconnectDatabases() Then
            GGlobal.WriteTrace(GBasicCS.TraceLevel.Error, "Error ReceiveData: database reconnect failed")
        End If
    End Sub

    Private Shared Sub DisconnectDatabases()
        GD.DisconnectDB()
        GGSDC.DisconnectDB()
        If GSDControl.GAccessControl.CurrentAccessControl IsNot Nothing Then
            GSDControl.GAccessControl.CurrentAccessControl.DisconnectDB()
        End If
    End Sub

    ''' <summary>
    ''' Stops at the first connection that fails, so the connections after it are not attempted; the
    ''' access control connection is skipped when none is current.
    ''' </summary>
    Private Shared Function ReconnectDatabases() As Boolean
        If GD.ConnectDB() = False Then
            Return False
        End If
        If GGSDC.ConnectDB() = False Then
            Return False
        End If
        If GSDControl.GAccessControl.CurrentAccessControl IsNot Nothing Then
            If GSDControl.GAccessControl.CurrentAccessControl.ConnectDB() = False Then
                Return False
            End If
        End If
        Return True
    End Function

End Class
