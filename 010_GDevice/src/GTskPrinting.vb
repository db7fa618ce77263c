''' <summary>
''' The printing task: works through the requests waiting in GDevice.MDB (GProcessDevice) until
''' none is left. Started by whoever has just queued a request (GRequest.AddNew).
''' </summary>
Public Class GTskPrinting
    Private Shared _task As Threading.Thread
    Private Shared ReadOnly _lock As New Object

    ''' <summary>Starts the task unless it is running; it ends when no request is waiting.</summary>
    Public Shared Sub StartTskPrinting()
        SyncLock _lock
            If _task IsNot Nothing Then Return
            _task = New Threading.Thread(AddressOf Run)
            _task.IsBackground = True
            _task.Name = "GTskPrinting"
            _task.Start()
        End SyncLock
    End Sub

    Private Shared Sub Run()
        ' The task ends under the lock, so a request queued meanwhile starts a new task.
        Do
            SyncLock _lock
                If GProcessDevice.ProcessWaitingRequests() = 0 Then
                    _task = Nothing
                    Return
                End If
            End SyncLock
        Loop
    End Sub
End Class
