''' <summary>
'''Gestion d'une collection de devises
''' </summary>
''' <remarks></remarks>
Public Class GCollectionGCurrency
    Inherits GBasic.GGenericCollection(Of GData.GCurrency)

End Class
