' GSD.MDBTable: the context an import error is raised in (the bridge it came over, the section,
' the command, and the format layout), written here from their callers in 012_WelbeLor. The
' callers only hand these on to throwErrorMessageFromCode, which puts them on the GResException.

Partial Public Module MDBTable

    ''' <summary>The bridge (connection) the failing data came over.</summary>
    Public Class GBridge
    End Class

    ''' <summary>The section the failing data belongs to.</summary>
    Public Class GSDSectionCD
    End Class

    ''' <summary>The command that was running.</summary>
    Public Class GCmd
    End Class

    ''' <summary>The format layout of the data, where there is one.</summary>
    Public Class FormatLayout
    End Class

End Module
