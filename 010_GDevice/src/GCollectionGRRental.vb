''' <summary>
''' Typed collection of GRRental items, with all behaviour inherited from GGenericCollection.
''' </summary>
Public Class GCollectionGRRental
    Inherits GBasic.GGenericCollection(Of GRRental)

End Class
