''' <summary>
'''Gestion d'une collection de clients de contrats
''' </summary>
''' <remarks></remarks>
Public Class GCollectionGContractCustomer
    Inherits GBasic.GGenericCollection(Of GData.GContractCustomer)

End Class
