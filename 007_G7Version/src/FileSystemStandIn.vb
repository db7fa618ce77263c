' Stand-ins for members of Microsoft.VisualBasic's FileSystem that this program's jobs need and that
' Mono's run-time library does otherwise than Windows. On Windows each one is the member itself.
' - Dir: a pattern such as "folder\*.INI" matches the names whatever their case (GAdmin.ini,
'   GAdmin.mdb, GDrvDTA.Ini...), where file names are case sensitive (Linux), through GBasic's GetFiles.
' - FileOpen (Input), LineInput, EOF, FileClose: a file that begins with a byte-order mark is read
'   in that encoding (GTransmission.ini is Unicode), as on Windows.
Friend Module FileSystemStandIn
    Private ReadOnly OnWindows As Boolean = IO.Path.DirectorySeparatorChar = "\"c
    Private mvarFound As New Queue(Of String)
    Private ReadOnly mvarReaders As New Dictionary(Of Integer, IO.StreamReader)

    ''' <summary>The first file of the folder that fits the pattern, "" when none; Dir() gives the next ones.</summary>
    Function Dir(ByVal PathName As String, Optional ByVal Attributes As FileAttribute = FileAttribute.Normal) As String
        If OnWindows Then Return FileSystem.Dir(PathName, Attributes)
        Dim p As String = PathName.Replace("\"c, "/"c)
        mvarFound = New Queue(Of String)(Array.ConvertAll(GBasic.GGBasic.GetFiles(IO.Path.GetDirectoryName(p), IO.Path.GetFileName(p)), Function(f) IO.Path.GetFileName(f)))
        Return Dir()
    End Function

    Function Dir() As String
        If OnWindows Then Return FileSystem.Dir()
        Return If(mvarFound.Count = 0, "", mvarFound.Dequeue())
    End Function

    Sub FileOpen(ByVal FileNumber As Integer, ByVal FileName As String, ByVal Mode As OpenMode)
        If OnWindows Then
            FileSystem.FileOpen(FileNumber, FileName, Mode)
        Else
            mvarReaders(FileNumber) = New IO.StreamReader(FileName.Replace("\"c, "/"c), Text.Encoding.Default, True)
        End If
    End Sub

    Function LineInput(ByVal FileNumber As Integer) As String
        If OnWindows Then Return FileSystem.LineInput(FileNumber)
        Return mvarReaders(FileNumber).ReadLine()
    End Function

    Function EOF(ByVal FileNumber As Integer) As Boolean
        If OnWindows Then Return FileSystem.EOF(FileNumber)
        Return mvarReaders(FileNumber).EndOfStream
    End Function

    Sub FileClose(ByVal FileNumber As Integer)
        If OnWindows Then
            FileSystem.FileClose(FileNumber)
        ElseIf mvarReaders.ContainsKey(FileNumber) Then
            mvarReaders(FileNumber).Dispose()
            mvarReaders.Remove(FileNumber)
        End If
    End Sub
End Module
