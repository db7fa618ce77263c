' Stand-ins for members of Microsoft.VisualBasic's FileSystem that this program calls with paths
' written as on Windows (gdata.mdb for DB\GData.MDB, ModelDB for modeldb): where file names are case
' sensitive (Linux), each path is first found whatever its letter case, through GBasic's LocalPath,
' and Dir's pattern (*.ini, *.mdb) fits the names whatever their case, through GBasic's GetFiles, as
' on Windows. 008_GAdmin builds this file too, for its Dir. On Windows each one does what the member does.
Friend Module FileSystemStandIn
    Private mvarFound As New Queue(Of String)

    ''' <summary>The first file of the folder that fits the name or pattern, "" when none; Dir() gives the next ones.</summary>
    Function Dir(ByVal PathName As String, Optional ByVal Attributes As FileAttribute = FileAttribute.Normal) As String
        Dim p As String = PathName.Replace("\"c, "/"c)
        mvarFound = New Queue(Of String)(Array.ConvertAll(GBasic.GGBasic.GetFiles(IO.Path.GetDirectoryName(p), IO.Path.GetFileName(p)), Function(f) IO.Path.GetFileName(f)))
        Return Dir()
    End Function

    Function Dir() As String
        Return If(mvarFound.Count = 0, "", mvarFound.Dequeue())
    End Function

    Function FileLen(ByVal PathName As String) As Long
        Return FileSystem.FileLen(GBasic.GGBasic.LocalPath(PathName))
    End Function

    Sub FileCopy(ByVal Source As String, ByVal Destination As String)
        FileSystem.FileCopy(GBasic.GGBasic.LocalPath(Source), GBasic.GGBasic.LocalPath(Destination))
    End Sub
End Module
