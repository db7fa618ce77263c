''' <summary>
''' Typed collection of GRField items, with all behaviour inherited from GGenericCollection.
''' </summary>
Public Class GCollectionGRField
    Inherits GBasic.GGenericCollection(Of GRField)

End Class
