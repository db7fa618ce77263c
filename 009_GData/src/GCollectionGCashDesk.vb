''' <summary>
''' Typed collection of GCashDesk items; all of its behaviour comes from GGenericCollection.
''' </summary>
Public Class GCollectionGCashDesk
    Inherits GBasic.GGenericCollection(Of GData.GCashDesk)

End Class
