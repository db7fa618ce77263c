''' <summary>A background (pre-printed form or logo stored in the printer) of a print request.</summary>
Public Class GRBackground
    Public BackgroundCode As String = ""
End Class
