''' <summary>A customer information (GData MoreInfo) carried by a print request, e.g. the client's photo file.</summary>
Public Class GRMoreInfo
    Public CompanyCode As String = ""
    Public Code As String = ""
    Public Value As String = ""
End Class
