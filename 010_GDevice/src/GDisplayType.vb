''' <summary>
''' Pairs a display type code with its label, created at construction.
''' </summary>
Public Class GDisplayType
    Public Code As GDeclaration.EDisplayType
    Public Label As GBasic.GBString
    Public Sub New()
        Label = New GBasic.GBString
    End Sub
End Class
