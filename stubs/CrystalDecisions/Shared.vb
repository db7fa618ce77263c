' Stand-in for the Crystal Reports shared types (CrystalDecisions.Shared): connection and logon
' settings, page margins and the kinds that GUI's GReportDoc reads. They only carry values.
Namespace [Shared]
    Public Enum ConnectionInfoType
        CRQE = 1
        MDB = 2
    End Enum

    Public Enum ReportObjectKind
        TextObject = 2
        SubreportObject = 5
    End Enum

    Public Enum SortFieldType
        RecordSortField = 0
        GroupSortField = 1
    End Enum

    Public Enum SortDirection
        DescendingOrder = 0
        AscendingOrder = 1
    End Enum

    Public Enum ExportFormatType
        PortableDocFormat = 5
    End Enum

    Public Class ConnectionInfo
        Public Property ServerName As String = ""
        Public Property DatabaseName As String = ""
        Public Property UserID As String = ""
        Public Property Password As String = ""
        Public Property Type As ConnectionInfoType = ConnectionInfoType.CRQE
        Public Property AllowCustomConnection As Boolean
    End Class

    Public Class TableLogOnInfo
        Public Property ConnectionInfo As New ConnectionInfo
    End Class

    Public Structure PageMargins
        Public leftMargin, topMargin, rightMargin, bottomMargin As Integer
    End Structure
End Namespace
