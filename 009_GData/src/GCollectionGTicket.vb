''' <summary>
'''Gestion d'une collection de tickets
''' </summary>
''' <remarks></remarks>
Public Class GCollectionGTicket
    Inherits GBasic.GGenericCollection(Of GData.GTicket)

End Class
