' Holds an info code, reference type and label, and saves a new entry through
' GGlobal.MPrinting.AddNewRefInfo with the commit flag.
Option Explicit On

Imports GBasic.GGlobal
Imports GBasic.GDeclaration
Imports GBasic.GGlobalError

Friend Class GRefInfo

    Public Code As EInfoCode
    Public Type As ERefInfoType
    Public Label As String

    Public Function AddNew(ByRef GCommit As Boolean) As Boolean
        AddNew = GGlobal.MPrinting.AddNewRefInfo(Me, GCommit)
    End Function

End Class
