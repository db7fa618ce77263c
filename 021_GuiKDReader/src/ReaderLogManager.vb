' Sends reader log entries to the GSale server and keeps the ones that cannot be sent in a pending
' list mirrored to an XML file, so they survive a restart. Init must run first: it creates the
' folder, reloads the file and retries its entries. AddNew queues an entry only when the server is
' found disconnected, and RetryPending later sends the queue and then rewrites or deletes the
' file.
Imports System.IO
Imports System.Xml.Serialization
Imports GBasic
Imports GSale

Public Class ReaderLogManager
    ''' <summary>
    ''' Entries are held in arrival order; LoadPending replaces the whole list.
    ''' </summary>
    Private Shared _pendingRecords As New List(Of GReaderLog)

    Private Shared ReadOnly Property SaveFolder() As String
        Get
            Return Path.Combine(GB.GPath, "GUIKDReader")
        End Get
    End Property

    Private Shared ReadOnly Property SaveFilename() As String
        Get
            Return Path.Combine(SaveFolder, "ReaderLog.xml")
        End Get
    End Property

    Public Shared Function Init() As Boolean
        Try
            Directory.CreateDirectory(SaveFolder)
        Catch ex As Exception
            GB.Error.InitWithStringAndLog(GBasicCS.TraceLevel.Error, ex.Message, "ReaderLogManager", "Init", SaveFolder, "")
            Return False
        End Try

        If Not File.Exists(SaveFilename) Then
            Return True
        End If

        Try
            LoadPending()
        Catch ex As Exception
            WriteTrace(GBasicCS.TraceLevel.Error, "Error loading <{0}> : {1}", SaveFilename, ex)
            GB.Error.InitWithStringAndLog(GBasicCS.TraceLevel.Error, ex.Message, "ReaderLogManager", "Init", SaveFilename, "")
            Return False
        End Try

        RetryPending()

        Return True
    End Function

    Private Shared Sub AddPending(ByVal readerLog As GReaderLog)
        _pendingRecords.Add(readerLog)
        ' The whole list is rewritten on each addition.
        SavePending()
    End Sub

    Private Shared Sub SavePending()
        WriteTrace(GBasicCS.TraceLevel.VERBOSE, "SavePending records count={0}", _pendingRecords.Count)


        Try
            ' An empty list deletes the file instead of writing an empty document, so a missing
            ' file means nothing is pending.
            If _pendingRecords.Count = 0 Then
                File.Delete(SaveFilename)
                Return
            End If

            Dim readerSerializer As New XmlSerializer(GetType(List(Of GReaderLog)))
            Using streamWriter As New FileStream(SaveFilename, FileMode.Create)
                readerSerializer.Serialize(streamWriter, _pendingRecords)
                streamWriter.Close()
            End Using
        Catch ex As Exception
            ' Save errors are shown, not thrown, and the entries stay in memory.
            ShowError("Error saving pending records to {0} : {1}", SaveFilename, ex.Message)
        End Try
    End Sub

    Private Shared Sub LoadPending()
        ' The list is emptied before reading, so if deserialisation throws it stays empty and the
        ' next save replaces or deletes the unreadable file.
        _pendingRecords = New List(Of GReaderLog)

        If Not File.Exists(SaveFilename) Then
            Return
        End If

        Using streamReader As New FileStream(SaveFilename, FileMode.Open)
            Dim structureSerializer As New XmlSerializer(GetType(List(Of GReaderLog)))
            Dim readerLogs As List(Of GReaderLog) = DirectCast(structureSerializer.Deserialize(streamReader), List(Of GReaderLog))
            streamReader.Close()

            If Not readerLogs Is Nothing Then _pendingRecords = readerLogs
        End Using
    End Sub

    Public Shared Sub AddNew(ByVal readerLog As GReaderLog)
        If Not IsGSaleConnected Then
            AddPending(readerLog)
            Return
        End If

        ' After a failed send the entry is queued only if the connection was lost; a failure while
        ' still connected is traced and the entry is dropped.
        If Not readerLog.AddNew(True) Then
            If Not IsGSaleConnected Then
                AddPending(readerLog)
                TraceGSaleConnectionStatus()
            Else
                WriteTrace(GBasicCS.TraceLevel.Error, "Cannot save reader log : " & GB.Error.ToString())
            End If
        End If
    End Sub

    Public Shared Sub RetryPending()
        If Not IsGSaleConnected Then
            Return
        End If

        If _pendingRecords.Count = 0 Then
            Return
        End If

        Dim countInit As Integer = _pendingRecords.Count
        ' A snapshot is iterated so entries can be removed from the live list. Entries that fail
        ' while still connected are dropped, as in AddNew; a disconnection stops the loop and
        ' keeps the rest for the next retry.
        For Each record As GReaderLog In _pendingRecords.ToArray()
            If record.AddNew(True) Then
                _pendingRecords.Remove(record)
            Else
                If Not IsGSaleConnected Then
                    TraceGSaleConnectionStatus()
                    Exit For
                End If
                _pendingRecords.Remove(record)
                WriteTrace(GBasicCS.TraceLevel.Error, "Cannot save reader log : " & GB.Error.ToString())
            End If
        Next

        Dim countEnd As Integer = _pendingRecords.Count

        WriteTrace(GBasicCS.TraceLevel.INFO, "RetryPending records saved={0} remaining={1}", countInit - countEnd, countEnd)
        ' The file is rewritten or deleted to match the entries that remain.
        SavePending()
    End Sub
End Class
