''' <summary>Entry point of the card library: the one GGCard of the process.</summary>
Public Class GCGlobal
    Private Shared ReadOnly mvarGC As New GGCard

    Public ReadOnly Property GC() As GGCard
        Get
            Return mvarGC
        End Get
    End Property
End Class

''' <summary>
''' The cards' types and management models, read from the card database of GGCardSystem (DSN GCard).
''' </summary>
Public Class GGCard
    ''' <summary>Makes sure the card database is there (GGCardSystem.Init).</summary>
    Public Function Init() As Boolean
        Return New GGCardSystem.GCSGlobal().GGCS.Init()
    End Function

    ''' <summary>Nothing stays connected between calls.</summary>
    Public Sub DisconnectDB()
    End Sub

    ''' <summary>The name of a card type, "" when no card system offers it.</summary>
    Public Function GetCardTypeLabel(ByVal CardType As GData.GDeclaration.ECardType) As String
        Dim rs As GBasic.GMDBResultSet = Nothing
        If GGCardSystem.GGCardSystem.ExecuteQueryWithResult("SELECT Label FROM CardComponent WHERE CardType=@p0 ORDER BY CardSystemCode", rs, 0, CInt(CardType)) AndAlso Not rs.EOF Then
            Dim label As New GBasic.GBString
            label.SQLToVB(rs.rdoColumns("Label").Value)
            Return label.Value
        End If
        Return ""
    End Function

    ''' <summary>The card types a card system offers, by type; False when it offers none.</summary>
    Public Function GetAllCardComponents(ByVal CardSystem As GGCardSystem.GDeclaration.ECardSystem, ByRef Components As GBCard.GCollectionCardComponent) As Boolean
        Dim rs As GBasic.GMDBResultSet = Nothing
        Components = New GBCard.GCollectionCardComponent
        If Not GGCardSystem.GGCardSystem.ExecuteQueryWithResult("SELECT CardType, Label FROM CardComponent WHERE CardSystemCode=@p0 ORDER BY CardType", rs, 0, CInt(CardSystem)) Then Return False
        Do While Not rs.EOF
            Dim component As New GBCard.GCardComponent With {.CardSystemCode = CardSystem, .CardType = CType(CInt(rs.rdoColumns("CardType").Value), GData.GDeclaration.ECardType)}
            component.Label.SQLToVB(rs.rdoColumns("Label").Value)
            Components.Add(component)
            rs.MoveNext()
        Loop
        Return Components.Count > 0
    End Function

    ''' <summary>The company's management model of that card type and contract code; False when there is none.</summary>
    Public Function FindManagementModel(ByVal CompanyCode As String, ByVal CardType As GData.GDeclaration.ECardType, ByVal ContractCode As String, ByRef Model As GBCard.GCardManagementModel) As Boolean
        Dim rs As GBasic.GMDBResultSet = Nothing
        If Not GGCardSystem.GGCardSystem.ExecuteQueryWithResult("SELECT Code, Label, EndValidityDate, EndDateLocked, PriceGroupCode, InitialAmount FROM ManagementModel WHERE CompanyCode=@p0 AND CardType=@p1 AND Code=@p2", rs, 0, CompanyCode, CInt(CardType), ContractCode) OrElse rs.EOF Then Return False
        Dim found As New GBCard.GLoyaltyManagementModel With {.CardType = CardType}
        found.CompanyCode.Value = CompanyCode
        found.Code.SQLToVB(rs.rdoColumns("Code").Value)
        found.Label.SQLToVB(rs.rdoColumns("Label").Value)
        found.EndValidityDate.SQLToVB(rs.rdoColumns("EndValidityDate").Value)
        found.EndDateLocked = Not IsDBNull(rs.rdoColumns("EndDateLocked").Value) AndAlso CBool(rs.rdoColumns("EndDateLocked").Value)
        found.PriceGroupCode.SQLToVB(rs.rdoColumns("PriceGroupCode").Value)
        found.InitialAmount = If(IsDBNull(rs.rdoColumns("InitialAmount").Value), 0, CInt(rs.rdoColumns("InitialAmount").Value))
        Model = found
        Return True
    End Function
End Class
