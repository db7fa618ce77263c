''' <summary>
'''Gestion d'une collection d'informations complémentaires
''' </summary>
''' <remarks></remarks>
Public Class GCollectionGMoreInfo
    Inherits GBasic.GGenericCollection(Of GData.GMoreInfo)

End Class
