''' <summary>
'''Gestion d'une collection de modes de paiement
''' </summary>
''' <remarks></remarks>
Public Class GCollectionGPaymentType
    Inherits GBasic.GGenericCollection(Of GData.GPaymentType)

End Class
