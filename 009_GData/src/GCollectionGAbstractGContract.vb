''' <summary>
'''Gestion d'une collection de contrats
''' </summary>
''' <remarks></remarks>
Public Class GCollectionGAbstractGContract
    Inherits GBasic.GGenericCollection(Of GData.GAbstractGContract)

End Class
