''' <summary>
'''Gestion d'une collection des sociétés
''' </summary>
''' <remarks></remarks>
Public Class GCollectionGCompany
    Inherits GBasic.GGenericCollection(Of GData.GCompany)

End Class
