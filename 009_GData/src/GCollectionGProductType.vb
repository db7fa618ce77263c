''' <summary>
'''Gestion d'une collection de types de produit
''' </summary>
''' <remarks></remarks>
Public Class GCollectionGProductType
    Inherits GBasic.GGenericCollection(Of GData.GProductType)

End Class
