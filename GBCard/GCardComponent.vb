''' <summary>
''' A card type that a card system offers (a row of CardComponent in the card database): its type
''' and name; queries about it (its contracts) run on the card database.
''' </summary>
Public Class GCardComponent
    Public CardSystemCode As GGCardSystem.GDeclaration.ECardSystem
    Public CardType As GData.GDeclaration.ECardType
    Public Label As New GBasic.GBString

    Public Function GetCardType() As GData.GDeclaration.ECardType
        Return CardType
    End Function

    Public Function GetCardTypeName() As String
        Return Label.Value
    End Function

    ''' <summary>Runs a query on the card database (e.g. the management models of this type).</summary>
    Public Function ExecuteQueryWithResult(ByVal Query As String, ByRef Result As GBasic.GMDBResultSet, ByRef Count As Integer) As Boolean
        Return GGCardSystem.GGCardSystem.ExecuteQueryWithResult(Query, Result, Count)
    End Function
End Class

''' <summary>Card components, numbered from 1.</summary>
Public Class GCollectionCardComponent
    Inherits GBasic.GGenericCollection(Of GCardComponent)
End Class

''' <summary>
''' A company's management model (contract) of a card type (a row of ManagementModel): the miles
''' a new card starts with, its end of validity and its price group.
''' </summary>
Public Class GCardManagementModel
    Public CompanyCode As New GBasic.GBString
    Public Code As New GBasic.GBString
    Public Label As New GBasic.GBString
    Public CardType As GData.GDeclaration.ECardType
    Public EndValidityDate As New GBasic.GBDate
    Public EndDateLocked As Boolean
    Public PriceGroupCode As New GBasic.GBString
    Public InitialAmount As Integer

    ''' <summary>The miles a new card of this model is given.</summary>
    Public Function GetInitialAmount() As Integer
        Return InitialAmount
    End Function
End Class

''' <summary>The management model of a loyalty (miles) card.</summary>
Public Class GLoyaltyManagementModel
    Inherits GCardManagementModel

    ''' <summary>
    ''' The end of validity the model gives its cards: False when it gives none. Enabled says
    ''' whether the date may still be changed on the card.
    ''' </summary>
    Public Function GetEndValidityDate(ByRef EndDate As Date, ByRef Enabled As Boolean) As Boolean
        If EndValidityDate.DateIsNull Then Return False
        EndDate = EndValidityDate.Value
        Enabled = Not EndDateLocked
        Return True
    End Function

    ''' <summary>The price group of the tickets its cards are privileged for.</summary>
    Public Function GetPrivilegedPriceGroup() As String
        Return PriceGroupCode.Value
    End Function
End Class
