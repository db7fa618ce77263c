''' <summary>
''' Typed collection of GDevPaper items, with all behaviour inherited from GGenericCollection.
''' </summary>
Public Class GCollectionGDevPaper
    Inherits GBasic.GGenericCollection(Of GDevPaper)

End Class
