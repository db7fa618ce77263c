''' <summary>
'''Gestion d'une collection de périodes
''' </summary>
''' <remarks></remarks>
Public Class GCollectionGPeriod
    Inherits GBasic.GGenericCollection(Of GData.GPeriod)

End Class
