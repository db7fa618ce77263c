''' <summary>
'''Gestion d'une collection de composants de contrats
''' </summary>
''' <remarks></remarks>
Public Class GCollectionGAbstractGDCComponent
    Inherits GBasic.GGenericCollection(Of GData.GAbstractGDCComponent)

End Class
