''' <summary>
'''Gestion d'une collection de groupes de prix
''' </summary>
''' <remarks></remarks>
Public Class GCollectionGPriceGroup
    Inherits GBasic.GGenericCollection(Of GData.GPriceGroup)

End Class
