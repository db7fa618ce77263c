''' <summary>
''' The site administrator's login, as table Config of GAdmin.mdb holds it (GMADMConfig reads and
''' writes it).
''' </summary>
Public Class GADMConfig
    Public Administrator As New GBString
    Public Password As New GBString
End Class
