''' <summary>
'''Gestion d'une collection d'unités
''' </summary>
''' <remarks></remarks>
Public Class GCollectionGUnit
    Inherits GBasic.GGenericCollection(Of GData.GUnit)

End Class
