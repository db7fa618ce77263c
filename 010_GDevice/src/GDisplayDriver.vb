''' <summary>
''' Base for display drivers: each subclass implements Init, Clear, two-line Display and Dispose,
''' while the constructor stores the GDisplay whose properties the driver uses.
''' </summary>
Public MustInherit Class GDisplayDriver
    Implements IDisposable

    Public m_Display As GDisplay  '  Contient les propriétés de l'afficheurs

    Public MustOverride Function Init() As Boolean 'Init le display
    Public MustOverride Sub Dispose() Implements IDisposable.Dispose
    Public MustOverride Function Clear() As Boolean
    Public MustOverride Function Display(ByVal Line1 As String, ByVal Line2 As String) As Boolean

    Public Sub New(ByVal Display As GDisplay)
        m_Display = Display
    End Sub
End Class
