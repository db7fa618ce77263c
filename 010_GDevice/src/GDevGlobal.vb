''' <summary>
''' Creates the shared GGDevice on construction if missing, and exposes it through GDev.
''' </summary>
Public Class GDevGlobal
    Public ReadOnly Property GDev() As GGDevice
        Get
            Return GGlobal.GDevI
        End Get
    End Property

    Public Sub New()
        If GGlobal.GDevI Is Nothing Then GGlobal.GDevI = New GGDevice
    End Sub
End Class
