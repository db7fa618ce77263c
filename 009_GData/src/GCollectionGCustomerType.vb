''' <summary>
'''Gestion d'une collection de types de clients
''' </summary>
''' <remarks></remarks>
Public Class GCollectionGCustomerType
    Inherits GBasic.GGenericCollection(Of GData.GCustomerType)

End Class
