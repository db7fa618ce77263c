''' <summary>
'''Gestion d'une collection de contrats de paiement à terme
''' </summary>
''' <remarks></remarks>
Public Class GCollectionGAbstractGPaylaterContract
    Inherits GBasic.GGenericCollection(Of GData.GAbstractGPaylaterContract)

End Class
