''' <summary>
''' Typed collection of GCashier items; all of its behaviour comes from GGenericCollection.
''' </summary>
Public Class GCollectionGCashier
    Inherits GBasic.GGenericCollection(Of GData.GCashier)

End Class
