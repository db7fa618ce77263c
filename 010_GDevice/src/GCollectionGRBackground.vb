''' <summary>
''' Typed collection of GRBackground items, with all behaviour inherited from GGenericCollection.
''' </summary>
Public Class GCollectionGRBackground
    Inherits GBasic.GGenericCollection(Of GRBackground)

End Class
