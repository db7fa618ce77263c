''' <summary>Entry point of the card-system library: the one GGCardSystem of the process.</summary>
Public Class GCSGlobal
    Private Shared ReadOnly mvarGGCS As New GGCardSystem

    Public ReadOnly Property GGCS() As GGCardSystem
        Get
            Return mvarGGCS
        End Get
    End Property
End Class

''' <summary>
''' The card systems, kept in the card database (DSN GCard, an Access database GPath\DB\GCard.MDB
''' made from GCard.sql when the DSN is missing). Each call opens and closes its own connection.
''' </summary>
Public Class GGCardSystem
    Public Const DSNName As String = "GCard"

    ''' <summary>Makes the DSN GCard when it is missing and checks that the database opens.</summary>
    Public Function Init() As Boolean
        Dim dsn As New GBasic.GDsn
        If Not dsn.Find(DSNName) Then
            Dim gb As GBasic.GGBasic = GBasic.GBGlobal.GB
            dsn.InitAccess(DSNName, gb.ConcatDirectoryFile(gb.GPath, "DB\GCard.MDB"))
            If Not dsn.AddNew(False) Then Return False
        End If
        Using db As New GBasic.GMDB
            Return db.Init(DSNName)
        End Using
    End Function

    ''' <summary>Nothing stays connected between calls.</summary>
    Public Sub DisconnectDB()
    End Sub

    ''' <summary>Runs a query on the card database.</summary>
    Public Shared Function ExecuteQueryWithResult(ByVal Query As String, ByRef Result As GBasic.GMDBResultSet, ByRef Count As Integer, ByVal ParamArray Values() As Object) As Boolean
        Using db As New GBasic.GMDB
            Return db.Init(DSNName) AndAlso db.ExecuteQueryWithParameters(Query, Result, Count, Values)
        End Using
    End Function

    ''' <summary>The card system of that code; False when there is none.</summary>
    Public Function GetCardSystemComponent(ByVal Code As GDeclaration.ECardSystem, ByRef CardSystem As GCardSystem) As Boolean
        Dim list As GCollectionGCardSystem = Load(" WHERE Code=@p0", CInt(Code))
        If list.Count = 0 Then Return False
        CardSystem = list(1)
        Return True
    End Function

    ''' <summary>The card systems of that Type (all when Type is Nothing), by code. CompanyCode, Filter1 and Filter2 narrow nothing: the systems are the site's.</summary>
    Public Function MakeCardSystemFilteredList(ByVal CompanyCode As GBasic.GBString, ByVal Filter1 As Object, ByVal Type As GBasic.GBInteger, ByVal Filter2 As Object, ByRef CardSystems As GCollectionGCardSystem) As Boolean
        If Type Is Nothing Then
            CardSystems = Load("")
        Else
            CardSystems = Load(" WHERE Type=@p0", Type.Value)
        End If
        Return True
    End Function

    ''' <summary>The card systems other than Excluded.</summary>
    Public Function MakeCardSystemList(ByVal Excluded As GDeclaration.ECardSystem) As GCollectionGCardSystem
        Return Load(" WHERE Code<>@p0", CInt(Excluded))
    End Function

    Private Function Load(ByVal Where As String, ByVal ParamArray Values() As Object) As GCollectionGCardSystem
        Dim list As New GCollectionGCardSystem
        Dim rs As GBasic.GMDBResultSet = Nothing
        If ExecuteQueryWithResult("SELECT Code, Label, Type, WriteClientId, NeedsTskPrinting, DefaultEndValidity, DefaultCardType FROM CardSystem" & Where & " ORDER BY Code", rs, 0, Values) Then
            Do While Not rs.EOF
                Dim cs As New GCardSystem
                cs.Code = CType(CInt(rs.rdoColumns("Code").Value), GDeclaration.ECardSystem)
                cs.Label.SQLToVB(rs.rdoColumns("Label").Value)
                cs.WriteClientId.SQLToVB(rs.rdoColumns("WriteClientId").Value)
                cs.TskPrinting = CBool(If(IsDBNull(rs.rdoColumns("NeedsTskPrinting").Value), False, rs.rdoColumns("NeedsTskPrinting").Value))
                cs.DefaultEndValidity.SQLToVB(rs.rdoColumns("DefaultEndValidity").Value)
                cs.DefaultCardType = CType(CInt(If(IsDBNull(rs.rdoColumns("DefaultCardType").Value), 0, rs.rdoColumns("DefaultCardType").Value)), GData.GDeclaration.ECardType)
                list.Add(cs)
                rs.MoveNext()
            Loop
        End If
        Return list
    End Function
End Class

''' <summary>A card system: its code and label, what its cards need and its defaults.</summary>
Public Class GCardSystem
    Public Code As GDeclaration.ECardSystem
    Public Label As New GBasic.GBString
    ''' <summary>The system writes the customer's id on the card: a changed card must be made again.</summary>
    Public WriteClientId As New GBasic.GBBoolean
    Public DefaultEndValidity As New GBasic.GBDate
    Public DefaultCardType As GData.GDeclaration.ECardType
    Friend TskPrinting As Boolean

    ''' <summary>Its cards are made (or read) by the printing task of GDevice.</summary>
    Public Function NeedsGTSKPrinting() As Boolean
        Return TskPrinting
    End Function

    ''' <summary>The default contract (code and label) of a card type of this system; False when the system has no such type.</summary>
    Public Function FindCardTypeInfos(ByVal CardType As GData.GDeclaration.ECardType, ByRef ContractCode As GBasic.GBString, ByRef ContractLabel As GBasic.GBString) As Boolean
        Dim rs As GBasic.GMDBResultSet = Nothing
        If Not GGCardSystem.ExecuteQueryWithResult("SELECT ContractCode, ContractLabel FROM CardComponent WHERE CardSystemCode=@p0 AND CardType=@p1", rs, 0, CInt(Code), CInt(CardType)) OrElse rs.EOF Then Return False
        ContractCode.SQLToVB(rs.rdoColumns("ContractCode").Value)
        ContractLabel.SQLToVB(rs.rdoColumns("ContractLabel").Value)
        Return True
    End Function
End Class

''' <summary>Card systems, numbered from 1.</summary>
Public Class GCollectionGCardSystem
    Inherits GBasic.GGenericCollection(Of GCardSystem)
End Class

''' <summary>The card-system library's enums.</summary>
Public Module GDeclaration
    ''' <summary>The card system a card belongs to (CardSystemCode of BadgeHisto, Code of CardSystem); none given by default.</summary>
    Public Enum ECardSystem
        GCardSystemNoSpecifed = 0
        ECSSell = 1
        ECSIntegraTM = 2
        China = 3
    End Enum
End Module
