' Stand-ins for members of Microsoft.VisualBasic's FileSystem that this program calls with paths
' written as on Windows (gdata.mdb for DB\GData.MDB, ModelDB for modeldb): where file names are case
' sensitive (Linux), each path is first found whatever its letter case, through GBasic's LocalPath.
' On Windows each one is the member itself.
Friend Module FileSystemStandIn
    Function Dir(ByVal PathName As String, Optional ByVal Attributes As FileAttribute = FileAttribute.Normal) As String
        Return FileSystem.Dir(GBasic.GGBasic.LocalPath(PathName), Attributes)
    End Function

    Function Dir() As String
        Return FileSystem.Dir()
    End Function

    Function FileLen(ByVal PathName As String) As Long
        Return FileSystem.FileLen(GBasic.GGBasic.LocalPath(PathName))
    End Function

    Sub FileCopy(ByVal Source As String, ByVal Destination As String)
        FileSystem.FileCopy(GBasic.GGBasic.LocalPath(Source), GBasic.GGBasic.LocalPath(Destination))
    End Sub
End Module
