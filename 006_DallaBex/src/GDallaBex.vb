' Fronts the client database. New creates the shared managers in GGlobal. Init or
' InitFromWebService then reads DallaBex.ini and the site profile and opens the GMDB held in MDB.
' After that, most public methods forward to those managers or run SQL through MDB's wrappers,
' which clear the connection flag and raise ServerStatusChanged on error number 10. Other routines
' copy GData reference rows into tmp tables, derive the last used codes per two-character
' cash-desk prefix, renumber clients and merge correction orders. The nested GMCommuteDB moves the
' active DSN between the server and a local Access database, and pushes local rows back in one
' transaction.
Imports GBasic
Imports GData
Imports GSale
Imports System.Windows.Forms

Public Class GDallaBex
    Implements IServerManager, IDatabaseConfigurator
    ''' <summary>
    ''' InitBase and InitFromWebService bind this to the GBasic global error object, and the query
    ''' wrappers read its ErrNumber after a failed call. It stays Nothing until one of those two has
    ''' run.
    ''' </summary>
    Public [Error] As GError
    ''' <summary>
    ''' Message identifiers inside the EGGCGDallaBex domain. Init looks up ERessourceName to fill
    ''' the server name, and FindLastCode passes EFindLastCode to Error.Init when its last ini read
    ''' fails.
    ''' </summary>
    Private Enum EGDallaBex
        EFindLastCode
        ERessourceName
    End Enum
    ''' <summary>
    ''' Name of the local-database DSN, read by InitBase from LocalDatabase/DallaBexLocal. IsLocalDB
    ''' compares it with DSN, and GMCommuteDB copies it into _DSN to run on the local copy.
    ''' </summary>
    Public LocalDSN As String
    ''' <summary>
    ''' Holds a pathless GConfig from construction until InitBase replaces it with one bound to
    ''' LocalIni\DallaBex.ini. The Last*Code and GClientPhotoPath setters and GMCommuteDB write
    ''' through whichever instance is current at the time.
    ''' </summary>
    Private Config As GBasic.GConfig
    Public MMessage As GMMessage
    Private _GClientPhotoPath As String
    Public MDataBaseName As String
    ''' <summary>
    ''' FindLastCode and RenumClient write these four fields directly, which skips the ini write
    ''' done by the matching property setters. Client and family codes are Integer, while order and
    ''' payment-order codes are Double.
    ''' </summary>
    Private _LastFamilyCode As Integer
    Private _LastClientCode As Integer
    Private _LastOrderCode As Double
    Private _LastPayOrderCode As Double
    Public LastOperation As GSOperation
    Public UserCode As GBString
    Public CashDeskCode As GBString
    Public CompanyCode As GBString
    Public CDMCode As GBString
    Public Client As GClient
    Public Order As GOrder
    Public Family As GFamily
    Public PayOrder As GPaymentOrder
    Public EditSOOrderList As New GCollectionGSOOrder
    Public ReEditSOOrderList As New GCollectionGSOOrder
    Public CancelOrderList As New GCollectionGOrder
    Public EncashPaymentOrderList As New GCollectionGPaymentOrder
    Public CancelPaymentOrderList As New GCollectionGPaymentOrder
    Public CConfig As GCConfig
    Public DelPrintClient As Boolean
    Public DelPrintOrder As Boolean
    Public DelPrintPay As Boolean
    Public OpenClient As Boolean
    Public OpenOrder As Boolean
    Public OpenPay As Boolean
    Public AllowUpd As Boolean
    Public AllowUpdLoyalty As Boolean
    Public AllowBlock As Boolean
    Public AllowDelete As Boolean
    Public AllowCreate As Boolean
    Public AllowClone As Boolean
    Public ByQuery As Boolean
    Public NoMsg As Boolean
	Public collCautions As Collection
	Public NumTicketControl As Integer

    ''' <summary>
    ''' Executable name stored by Init on its first full run and returned by CallingExe.
    ''' </summary>
    Private mvarCallingExe As String

    ' Member variables needed for CommuteDB
    Private MCommuteDB As New GMCommuteDB
    ''' <summary>
    ''' The live connection. ConnectDB replaces it and DisconnectDB disposes and clears it.
    ''' GMCommuteDB briefly points GGCI.MDB at another connection so that manager calls run against
    ''' that database instead.
    ''' </summary>
    Friend MDB As GMDB

    ''' <summary>
    ''' Photo folder used outside local mode. It comes from the ini or the site profile in InitBase,
    ''' or is the local folder when the profile has no enabled item. SetGClientPhotoPath copies it
    ''' into _GClientPhotoPath.
    ''' </summary>
    Private _normalPhotoPath As String
    ''' <summary>
    ''' Name of the active DSN. It is Friend so that GMCommuteDB can switch it between the server
    ''' and local names before reconnecting; ConnectDB reads it through the DSN property.
    ''' </summary>
    Friend _DSN As String

    ''' <summary>
    ''' Setting stores the value and writes it as text to Parameter/LastClientCode. FindLastCode
    ''' later takes the larger of that key and the highest client code in the database, so a value
    ''' set here keeps new codes above codes no longer present in the table.
    ''' </summary>
    Public Property LastClientCode() As Integer
        Get
            Return _LastClientCode
        End Get
        Set(ByVal value As Integer)
            _LastClientCode = value
            Config.WriteString("Parameter", "LastClientCode", CStr(_LastClientCode))
        End Set
    End Property

    ''' <summary>
    ''' Persisted the same way, but FindLastCode takes the family code from the Family table alone
    ''' and does not read this key back.
    ''' </summary>
    Public Property LastFamilyCode() As Integer
        Get
            Return _LastFamilyCode
        End Get
        Set(ByVal value As Integer)
            _LastFamilyCode = value
            Config.WriteString("Parameter", "LastFamilyCode", CStr(_LastFamilyCode))
        End Set
    End Property

    ''' <summary>
    ''' Both order-code setters persist to the Parameter section. FindLastCode compares each key
    ''' with the maximum found across the four matching work tables and keeps the larger.
    ''' </summary>
    Public Property LastOrderCode() As Double
        Get
            Return _LastOrderCode
        End Get
        Set(ByVal value As Double)
            _LastOrderCode = value
            Config.WriteString("Parameter", "LastOrderCode", CStr(_LastOrderCode))
        End Set
    End Property

    Public Property LastPayOrderCode() As Double
        Get
            Return _LastPayOrderCode
        End Get
        Set(ByVal value As Double)
            _LastPayOrderCode = value
            Config.WriteString("Parameter", "LastPayOrderCode", CStr(_LastPayOrderCode))
        End Set
    End Property

    ''' <summary>
    ''' The setter writes the path to Parameter/GClientPhotoPath. The path in use, however, is
    ''' normally assigned by SetGClientPhotoPath straight into the field, which writes nothing to
    ''' the ini.
    ''' </summary>
    Public Property GClientPhotoPath() As String
        Get
            Return _GClientPhotoPath
        End Get
        Set(ByVal value As String)
            _GClientPhotoPath = value
            Config.WriteString("Parameter", "GClientPhotoPath", _GClientPhotoPath)
        End Set
    End Property

    ''' <summary>
    ''' Same value as GClientPhotoPath. ResetClients and RenumClient read it through GGCI to find
    ''' the client .jpg files, which are named by client code.
    ''' </summary>
    Public ReadOnly Property PathPhoto() As String
        Get
            Return _GClientPhotoPath
        End Get
    End Property

#Region "Convenience fonction of DB class"

    ''' <summary>
    ''' Both commute calls delegate to the nested GMCommuteDB. Only CommuteFromLocal uses frmMain,
    ''' to show transfer progress.
    ''' </summary>
    Public Function CommuteToLocal(ByRef CompanyCode As GBString, ByRef frmMain As Object) As Boolean
        Return MCommuteDB.CommuteToLocal(CompanyCode, frmMain)
    End Function

    Public Function CommuteFromLocal(ByRef CompanyCode As GBString, ByRef frmMain As Object) As Boolean
        Return MCommuteDB.CommuteFromLocal(CompanyCode, frmMain)
    End Function

    ''' <summary>
    ''' The comparison is trimmed and case-insensitive, so "DallaBexLocal " and "dallabexlocal"
    ''' match. It turns True after CommuteToLocal sets _DSN to LocalDSN, or when the ini gives both
    ''' entries the same name.
    ''' </summary>
    Public Function IsLocalDB() As Boolean
        Return UCase(Trim(LocalDSN)) = UCase(Trim(DSN))
    End Function

    Public Function CallingExe() As String
        Return mvarCallingExe
    End Function

    ''' <summary>
    ''' Init does its work only while InitOk is False, so clearing it makes the next Init run again.
    ''' InitBase keeps its own per-instance flag, so that second run does not reread the ini.
    ''' </summary>
    Public Sub FalseInitOK()
        GGlobal.InitOk = False
    End Sub

    ''' <summary>
    ''' Each wrapper in this region forwards to MDB. When the call fails with ErrNumber 10, it
    ''' clears the connected flag, whose setter raises ServerStatusChanged once; other failures
    ''' leave IsConnected unchanged. ConnectDB must have set MDB first. Code that calls a GMDB
    ''' directly, as GMCommuteDB and FindLastClientCodeInDB do, skips this check.
    ''' </summary>
    Public Function BeginTransaction() As Boolean
        BeginTransaction = MDB.BeginTransaction()
        If Not BeginTransaction And [Error].ErrNumber = 10 Then
            Me._isConnectedWithEvt = False
        End If
    End Function

    ''' <summary>
    ''' Callers in this class pass the success flag accumulated over all steps since
    ''' BeginTransaction, so one failed step decides the outcome of the whole group.
    ''' </summary>
    Public Function EndTransaction(ByRef result As Boolean) As Boolean
        EndTransaction = MDB.EndTransaction(result)
        If Not EndTransaction And [Error].ErrNumber = 10 Then
            Me._isConnectedWithEvt = False
        End If
    End Function

    Public Function ExecuteQueryWithResult(ByVal Query As String, ByRef result As GMDBResultSet, ByRef nbr As Integer) As Boolean
        ExecuteQueryWithResult = MDB.ExecuteQueryWithResult(Query, result, nbr)
        If Not ExecuteQueryWithResult And [Error].ErrNumber = 10 Then
            Me._isConnectedWithEvt = False
        End If
    End Function

    Public Function ExecuteQueryWithResultNoNbr(ByVal Query As String, ByRef result As GMDBResultSet) As Boolean
        ExecuteQueryWithResultNoNbr = MDB.ExecuteQueryWithResultNoNbr(Query, result)
        If Not ExecuteQueryWithResultNoNbr And [Error].ErrNumber = 10 Then
            Me._isConnectedWithEvt = False
        End If
    End Function

	''' <summary>
	''' Friend overload that fills a DataTable instead of a GMDBResultSet, with the same disconnect
	''' check.
	''' </summary>
	Friend Function ExecuteQueryWithResultNoNbr(ByVal query As String, ByRef dt As System.Data.DataTable) As Boolean
		ExecuteQueryWithResultNoNbr = MDB.ExecuteQueryWithResultNoNbr(query, dt)
		If Not ExecuteQueryWithResultNoNbr And [Error].ErrNumber = 10 Then
			Me._isConnectedWithEvt = False
		End If
	End Function

	Public Function ExecuteQuery(ByVal Query As String) As Boolean
		ExecuteQuery = MDB.ExecuteQuery(Query)
		If Not ExecuteQuery And [Error].ErrNumber = 10 Then
			Me._isConnectedWithEvt = False
		End If
	End Function

	Friend Function UpdateBlob(ByVal tableName As String, ByVal fieldName As String, ByVal whereClause As String, ByVal filePath As String) As Boolean
		UpdateBlob = MDB.UpdateBlob(tableName, fieldName, whereClause, filePath)
		If Not UpdateBlob And [Error].ErrNumber = 10 Then
			Me._isConnectedWithEvt = False
		End If
	End Function
#End Region

#Region "Client Information"

	''' <summary>
	''' The finders in this region forward to the MClient and MFamily managers created in
	''' Class_Initialize_Renamed. Overloads that take MyMDB run against that caller's connection
	''' instead of MDB. FindFirst/FindNext pairs are used as a loop: FindFirst fills the object,
	''' then FindNext is called with the same object until it returns False, as the GMCommuteDB
	''' transfers do.
	''' </summary>
	Public Function FindClient(ByVal CompanyCode As GBasic.GBString, ByVal Code As GBasic.GBString,
	ByRef Client As GClient) As Boolean

		Return MClient.FindClient(CompanyCode, Code, Client)

	End Function
	Public Function FindClient(ByVal CompanyCode As GBasic.GBString, ByVal Code As GBasic.GBString,
	ByRef Client As GClient, ByVal MyMDB As GBasic.GMDB) As Boolean

		Return MClient.FindClient(CompanyCode, Code, Client, MyMDB)

	End Function

	Public Function FindClientFromRef(ByRef CompanyCode As GBasic.GBString, ByRef Ref As GBasic.GBString, ByRef Client As GClient) As Boolean
		Return MClient.FindClientFromRef(CompanyCode, Ref, Client)
	End Function

	Public Function FindAllClientPerModificationDate(ByVal CompanyCode As String, ByVal lastModifDate As DateTime, MyMDB As GBasic.GMDB) As List(Of GClient)
		Return MClient.FindAllClientPerModificationDate(CompanyCode, lastModifDate, MyMDB)
	End Function

	''' <summary>
	''' Same search, run on this instance's MDB.
	''' </summary>
	Public Function FindAllClientPerModificationDate(ByVal CompanyCode As String, ByVal lastModifDate As DateTime) As List(Of GClient)
		Return MClient.FindAllClientPerModificationDate(CompanyCode, lastModifDate, MDB)
	End Function

	Public Function FindAllClientPerNameSurnameBirthdateMail(ByVal CompanyCode As String, ByVal Name As String,
															ByVal surname As String,
															ByVal Birthdate As DateTime, ByVal Mail As String, MyMDB As GMDB) As List(Of GClient)
		Return MClient.FindAllClientPerNameSurnameBirthdateMail(CompanyCode, Name, surname, Birthdate, Mail, MyMDB)
	End Function

    Public Function FindFamilyFromRef(ByRef CompanyCode As GBasic.GBString, ByRef Ref As GBasic.GBString, ByRef Family As GFamily) As Boolean
        Return MFamily.FindFamilyFromRef(CompanyCode, Ref, Family)
    End Function

    Public Function FindFamily(ByRef CompanyCode As GBasic.GBString, ByRef Code As GBasic.GBString, ByRef Family As GFamily) As Boolean
        Return MFamily.FindFamily(CompanyCode, Code, Family)
    End Function

    Public Function FindMember(ByRef CompanyCode As GBasic.GBString, ByRef Family_Code As GBasic.GBString, ByRef Client_Code As GBasic.GBString, ByRef Member As GMember) As Boolean
        Return MFamily.FindMember(CompanyCode, Family_Code, Client_Code, Member)
    End Function

    Public Function FindFirstMember(ByRef CompanyCode As GBasic.GBString, ByRef Family_Code As GBasic.GBString, ByRef Member As GMember) As Boolean
        Return MFamily.FindFirstMember(CompanyCode, Family_Code, Member)
    End Function

    Public Function FindNextMember(ByRef Member As GMember) As Boolean
        Return MFamily.FindNextMember(Member)
    End Function

    Public Function FindOneFamilyChef(ByRef CompanyCode As GBasic.GBString, ByRef Family_Code As GBasic.GBString, Optional ByRef Client As GClient = Nothing) As Boolean
        Return MFamily.FindOneFamilyChef(CompanyCode, Family_Code, Client)
    End Function

    Public Function FindFamilyChef(ByRef CompanyCode As GBasic.GBString, ByRef FamilyCode As GBasic.GBString, ByRef Member As GMember) As Boolean
        Return MFamily.FindFamilyChef(CompanyCode, FamilyCode, Member)
    End Function

    Public Function FindFamilyFromClient(ByRef CompanyCode As GBasic.GBString, ByRef ClientCode As GBasic.GBString, ByRef Family As GFamily) As Boolean
        Return MFamily.FindFamilyFromClient(CompanyCode, ClientCode, Family)
    End Function

    ''' <summary>
    ''' Fills the table with favourite badges that corresponds to the specified filters, sort directions and family basic client.
    ''' </summary>
    ''' <param name="CompanyCode">The code of the company.</param>
    ''' <param name="filtersFromString">Filters, where each value is filter string and key is a relevant field name.</param>
    ''' <param name="filtersFromInfoList">Filters, where each value is a code of list item and key is a relevant field name.</param>
    ''' <param name="filtersFromTimePeriod">Filters, where each value is the time period and key is a relevant field name.</param>
    ''' <param name="sortDirections">The sort directions of the specified columns.</param>
    ''' <param name="familyCodeAndCompany">The family basic client of the limited request.</param>
    ''' <param name="isMilesAccountLimitation">True if a limitation for miles account must be added, false otherwise.</param>
    ''' <param name="table">The table to be filled.</param>
    ''' <returns>True if the table has been updated, false on error.</returns>
    Public Function UpdateFavouriteBadgesTable(ByRef CompanyCode As GBasic.GBString, _
                                               ByVal filtersFromString As Dictionary(Of String, GBasic.GBString), _
                                               ByVal filtersFromInfoList As Dictionary(Of String, GBasic.GBString), _
                                               ByVal filtersFromTimePeriod As Dictionary(Of String, GBasic.GBTimePeriod), _
                                               ByVal sortDirections As Dictionary(Of String, GBasic.GDeclaration.ESortDirection), _
                                               ByVal familyCodeAndCompany As GBasic.GCodeAndCompany, _
                                               ByVal isMilesAccountLimitation As Boolean, _
                                               ByRef table As DataTable) _
                                               As Boolean
        Return GGlobal.MClient.UpdateFavouriteBadgesTable(CompanyCode, _
                                                          filtersFromString, _
                                                          filtersFromInfoList, _
                                                          filtersFromTimePeriod, _
                                                          sortDirections, _
                                                          familyCodeAndCompany, _
                                                          isMilesAccountLimitation, _
                                                          table)
    End Function
    ''' <summary>
    ''' Fills the table with B2C families that corresponds to the specified filters, sort directions and family basic client.
    ''' </summary>
    ''' <param name="CompanyCode">The code of the company.</param>
    ''' <param name="filtersFromString">Filters, where each value is filter string and key is a relevant field name.</param>
    ''' <param name="filtersFromInfoList">Filters, where each value is a code of list item and key is a relevant field name.</param>
    ''' <param name="filtersFromTimePeriod">Filters, where each value is the time period and key is a relevant field name.</param>
    ''' <param name="sortDirections">The sort directions of the specified columns.</param>
    ''' <param name="familyCodeAndCompany">The family basic client of the limited request.</param>
    ''' <param name="table">The table to be filled.</param>
    ''' <returns>True if the table has been updated, false on error.</returns>
    Public Function UpdateB2CCustomerFamiliesTable(ByRef CompanyCode As GBasic.GBString, _
                              ByVal filtersFromString As Dictionary(Of String, GBasic.GBString), _
                              ByVal filtersFromInfoList As Dictionary(Of String, GBasic.GBString), _
                              ByVal filtersFromTimePeriod As Dictionary(Of String, GBasic.GBTimePeriod), _
                              ByVal sortDirections As Dictionary(Of String, GBasic.GDeclaration.ESortDirection), _
                              ByVal familyCodeAndCompany As GBasic.GCodeAndCompany, _
                              ByRef table As DataTable) _
                              As Boolean
        Return GGlobal.MClient.UpdateB2CCustomerFamiliesTable(CompanyCode, _
                                                          filtersFromString, _
                                                          filtersFromInfoList, _
                                                          filtersFromTimePeriod, _
                                                          sortDirections, _
                                                          familyCodeAndCompany, _
                                                          table)
    End Function

	Public Function FindFavouriteBadgeHisto(ByVal Client_CompanyCode As GBasic.GBString, ByVal Client_Code As GBasic.GBString, _
	  ByRef BadgeHisto As GBadgeHisto) As Boolean

		Return MClient.FindFavouriteBadgeHisto(Client_CompanyCode, Client_Code, BadgeHisto)
	End Function

	Public Function FindFavouriteBadgeHisto(ByVal Client_CompanyCode As GBasic.GBString, ByVal Client_Code As GBasic.GBString, _
	ByRef BadgeHisto As GBadgeHisto, ByVal MyMDB As GBasic.GMDB) As Boolean

		Return MClient.FindFavouriteBadgeHisto(Client_CompanyCode, Client_Code, BadgeHisto, MyMDB)
	End Function

    Public Function FindFirstBadgeHisto(ByRef CompanyCode As GBasic.GBString, ByRef Client_Code As GBasic.GBString _
        , ByRef BadgeHisto As GBadgeHisto) As Boolean

		Return MClient.FindFirstBadgeHisto(CompanyCode, Client_Code, BadgeHisto)

	End Function

	Public Function FindNextBadgeHisto(ByRef BadgeHisto As GBadgeHisto) As Boolean

		Return MClient.FindNextBadgeHisto(BadgeHisto)

	End Function

	Public Function FindLastBadgeHistoBlocked(ByRef CompanyCode As GBasic.GBString, ByRef ClientCode As GBasic.GBString _
	   , ByRef BadgeHisto As GBadgeHisto) As Boolean

		Return MClient.FindLastBadgeHistoBlocked(CompanyCode, ClientCode, BadgeHisto)

	End Function

	Public Function FindBadgeHisto(ByRef CompanyCode As GBasic.GBString, ByRef InternalRef As GBasic.GBString _
	, ByRef BadgeHisto As GBadgeHisto) As Boolean

		Return MClient.FindBadgeHisto(CompanyCode, InternalRef, BadgeHisto)

	End Function

	Public Function FindBadgeHistoFromClientAndSerialNumber(ByRef CompanyCode As GBasic.GBString, ByRef SerialNumber As GBasic.GBString, _
	ByRef Client_Code As GBasic.GBString, ByVal IsValid As Boolean, ByRef BadgeHisto As GBadgeHisto) As Boolean

		Return MClient.FindBadgeHistoFromClientAndSerialNumber(CompanyCode, SerialNumber, Client_Code, IsValid, BadgeHisto)

	End Function

    ''' <summary>
    ''' Passes Nothing as the client code so the search matches on serial number alone, then copies
    ''' the client code of the found badge into the caller's Client_Code. That copy runs even when
    ''' Result is False, so Client_Code must not be Nothing and its value is meaningful only when
    ''' True is returned.
    ''' </summary>
    Public Function FindClientFromSerialNumber(ByRef CompanyCode As GBasic.GBString, ByRef SerialNumber As GBasic.GBString, _
        ByRef Client_Code As GBasic.GBString, ByRef IsValid As Boolean) As Boolean

        Dim BH As New GBadgeHisto
        Dim Result As Boolean

        Result = MClient.FindBadgeHistoFromClientAndSerialNumber(CompanyCode, SerialNumber, Nothing, IsValid, BH)
        Client_Code.Value = BH.Client_Code.Value
        Return Result

    End Function

    ''' <summary>
    ''' Same lookup as FindClientFromSerialNumber, but it hands back the whole badge history record
    ''' instead of only the client code.
    ''' </summary>
    Public Function FindBadgeHistoFromSerialNumber(ByVal CompanyCode As GBasic.GBString, ByVal SerialNumber As GBasic.GBString, _
    ByVal IsValid As Boolean, ByRef BadgeHisto As GBadgeHisto) As Boolean

        Return MClient.FindBadgeHistoFromClientAndSerialNumber(CompanyCode, SerialNumber, Nothing, IsValid, BadgeHisto)

    End Function

    Public Function FindSerialNumberFromClient(ByVal CompanyCode As GBasic.GBString, ByVal Client_Code As GBasic.GBString, _
    ByVal OnValidOnly As Boolean, ByRef SerialNumber As GBasic.GBString) As Boolean

		Return MClient.FindSerialNumberFromClient(CompanyCode, Client_Code, OnValidOnly, SerialNumber)

	End Function

	Public Function FindClientFromOperationDate(ByRef CompanyCode As GBasic.GBString, ByRef NumBadge As GBasic.GBString, _
		   ByRef OperationDate As GBasic.GBDate, ByRef Client_Code As GBasic.GBString) As Boolean

		Return MClient.FindClientFromOperationDate(CompanyCode, NumBadge, OperationDate, Client_Code)

	End Function

	Public Function BadgeBlocked(ByRef CompanyCode As GBasic.GBString, ByRef SerialNumber As GBasic.GBString,
	ByRef CauseDate As GBasic.GBDate, ByRef CauseLabel As GBasic.GBString, ByRef Manual As GBasic.GBBoolean, ByRef GCommit As Boolean, Optional ByVal CashState_InternalRef As GBasic.GBString = Nothing) As Boolean

		Return MClient.BadgeBlocked(CompanyCode, SerialNumber, CauseDate, CauseLabel, Manual, GCommit, CashState_InternalRef)

	End Function

	Public Function DeleteAllPicture(ByRef GCommit As Boolean) As Boolean

		Return MClient.DeleteAllPicture(GCommit)

	End Function

	Public Function IsClone(ByRef CompanyCode As GBasic.GBString, ByRef ClientCode As GBasic.GBString, ByRef SerialNumber As GBasic.GBString) As Boolean
		Return MClient.IsClone(CompanyCode, ClientCode, SerialNumber)
	End Function

    Public Function IsFamilyChef(ByRef CompanyCode As GBasic.GBString, ByRef FamilyCode As GBasic.GBString, ByRef ClientCode As GBasic.GBString) As Boolean
        Return MFamily.IsFamilyChef(CompanyCode, FamilyCode, ClientCode)
    End Function

	'
	' Reset all client's info leaving
	' just references (company + code)
	'
	Public Function ResetClients(ByRef All As Boolean) As Boolean
		' Empties the transaction tables listed below. With All it also empties the criteria,
		' limit, report, badge, member, family and client tables, deletes the client photos and
		' removes the ini Parameter section. The two tmp tables are emptied in either case. All
		' deletes share one transaction and stop at the first failed DELETE.
		Dim SQLStr As String
		Dim Tables As New Collection
		Dim BFile As New GBasicFile
		Dim Result As Boolean

		'---------------------
		' Begin Transaction
		Result = BeginTransaction()

		' A failed BeginTransaction skips every delete but still reaches EndTransaction, with
		' Result False.
		If Result Then
			' Delete PaymentOrder part
			Tables.Add("SMICurrentOrder")
			Tables.Add("SMICancelOrder")
			Tables.Add("SMIEditOrder")
			Tables.Add("SMIArchiveOrder")
			Tables.Add("SOCurrentOrder")
			Tables.Add("SOCancelOrder")
			Tables.Add("SOEditOrder")
			Tables.Add("SOArchiveOrder")
			Tables.Add("CurrentOrder")
			Tables.Add("CancelOrder")
			Tables.Add("EditOrder")
			Tables.Add("ArchiveOrder")
			Tables.Add("CurrentPaymentOrder")
			Tables.Add("CancelPaymentOrder")
			Tables.Add("EncashPaymentOrder")
			Tables.Add("ArchivePaymentOrder")
			Tables.Add("ClientPaymentMoreInfo")
			Tables.Add("ClientSaleMoreInfo")
			Tables.Add("ClientPaymentOperation")
			Tables.Add("ClientSaleOperation")

			' The collection order is the DELETE order, so Client is emptied last, after
			' BadgeHisto, Member and Family.
			If All Then
				Tables.Add("RefCriteria")
				Tables.Add("CriteriaType")
				Tables.Add("Limit")
				Tables.Add("LimitCriteria")
				Tables.Add("ReportCriteria")
				Tables.Add("Report")
				Tables.Add("BadgeHisto")
				Tables.Add("Member")
				Tables.Add("Family")
				Tables.Add("Client")
			End If

			' Temp table tmpInfoLabel have to be cleared
			Tables.Add("tmpInfoLabel")

			' Temp table tmpUnitValue have to be cleared
			Tables.Add("tmpUnitValues")

			' Each table gets an unfiltered DELETE, so the rows of every company go, not only
			' those of CompanyCode.
			For Each STable As String In Tables

				SQLStr = "DELETE FROM " & STable

				Result = ExecuteQuery(SQLStr)
				If Not Result Then
					Exit For
				End If
			Next
		End If

		' Photo files and the ini section are removed before EndTransaction and outside the
		' database transaction, so ending it with False does not restore them. A DeleteSection
		' failure still turns Result False.
		If Result Then
			If All Then
				' Photo deletion
				BFile.Path = GGCI.PathPhoto & "\*.jpg"
				BFile.Delete()

				' Parameters deletion
				Result = Config.DeleteSection("Parameter")
			End If
		End If

		EndTransaction(Result)
		Return Result

	End Function

    ''' <summary>
    ''' Gives each client of CompanyCode whose code has a different two-character prefix a new code
    ''' under this cash desk's prefix, numbered after the highest code already using that prefix.
    ''' All code changes run in one transaction. On failure, each NewCode.jpg recorded so far is
    ''' renamed back to OldCode.jpg.
    ''' </summary>
    Public Function RenumClient(ByRef Clients As Collection) As Boolean

        Dim SQLStr As String
        Dim RS As GMDBResultSet = Nothing
        Dim RS1 As GMDBResultSet = Nothing
        Dim NBR As Integer
        Dim Client As GClient = Nothing
        Dim OldCode As New GBString
        Dim NewCode As New GBString
        Dim Val As New GBString
        Dim CList As String(,) = Nothing
        Dim ItemN, ItemNumeric As Integer
        Dim Result As Boolean

        ' The wait cursor stays until EndTransaction has run.
        Cursor.Current = Cursors.WaitCursor

        '---------------------
        ' Begin Transaction
        Result = BeginTransaction()

        ' Chercher le dernier Code Client
        SQLStr = "SELECT Max(Code) AS MCode"
        SQLStr = SQLStr & " FROM Client"
        ' Highest code across all companies whose first two characters equal CashDeskCode; this
        ' query has no CompanyCode filter.
        SQLStr = SQLStr & " WHERE LEFT(Code,2)" & CashDeskCode.VBtoSQLEgal
        Result = ExecuteQueryWithResult(SQLStr, RS1, NBR)
        ' Right(...,7) keeps the seven-digit number after the prefix: "010000041" gives "0000041",
        ' converted to 41. When no client matches, ItemNumeric stays 0 and numbering starts at 1.
        If Result And NBR > 0 AndAlso Not IsDBNull(RS1.rdoColumns("MCode").Value) Then
            ItemNumeric = Right(Trim(RS1.rdoColumns("MCode").Value), 7)
        End If
        If Not RS1 Is Nothing Then RS1.Close() : RS1 = Nothing

        If Result Then

            ' Selects clients of this company outside the prefix, ordered by the numeric
            ' expression that SQLConverter.GCLng builds for the current BaseType.
            SQLStr = "SELECT CompanyCode,Code"
            SQLStr = SQLStr & " FROM Client"
            SQLStr = SQLStr & " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal
            SQLStr = SQLStr & " AND LEFT(Code,2)" & CashDeskCode.VBtoSQLDiff
            SQLStr = SQLStr & " ORDER BY " & UpgradeSupport.GBasicGBGlobal_definst.GB.SQLConverter.GCLng(BaseType, "Code")

            Result = ExecuteQueryWithResult(SQLStr, RS, NBR)

        End If

        If Result Then

            ' One column per returned client. Row 0 keeps the old code and row 1 the new code of
            ' each successful change, for the photo renaming done on failure.
            ReDim CList(1, NBR - 1)

            ' A placeholder client with code and name "TMP" is added inside the transaction before
            ' any code change and deleted after the loop. If that delete fails, the whole
            ' renumbering ends with False.
            Client = New GClient

            Val.Value = "TMP"
            Client.CompanyCode.Value = CompanyCode.Value
            Client.Code.Value = Val.Value
            Client.Name.Value = Val.Value
            Result = Client.AddNew(False)

            ' The loop stops at the first failed ChangeClientCode, which leaves Result False for
            ' EndTransaction.
            ItemNumeric = ItemNumeric + 1
            While Not RS.EOF And Result

                OldCode.SQLToVB(RS.rdoColumns("Code"))
                ' The number is padded to seven digits after the prefix: prefix "01" and
                ' ItemNumeric 42 give "010000042", the layout that Right(...,7) reads back.
                NewCode.Value = CashDeskCode.Value & ItemNumeric.ToString("000000#")

                Result = GMClient.ChangeClientCode(CompanyCode, OldCode, NewCode, True)
                If Result Then
                    CList(0, ItemN) = OldCode.Value ' Save new and old code for photos
                    CList(1, ItemN) = NewCode.Value
                    ItemN = ItemN + 1
                End If
                ' ItemNumeric goes up after every row, so on exit it is one past the last code
                ' handed out.
                ItemNumeric = ItemNumeric + 1
                RS.MoveNext()
            End While
        End If

        If Result Then
            Result = Client.Delete(False)

        End If

        EndTransaction(Result)
        Cursor.Current = Cursors.Default

        If Result Then
            ' Written to the field, not the property, so the ini keeps its older LastClientCode.
            ' Example: a highest prefix code of 41 and two renumbered clients give codes 42 and 43
            ' and leave _LastClientCode at 44.
            _LastClientCode = ItemNumeric
        Else
            ' Manage photos
            For ItemNumeric = 0 To ItemN - 1
                Rename(GGCI.PathPhoto & "\" & CList(1, ItemNumeric) & ".jpg", GGCI.PathPhoto & "\" & CList(0, ItemNumeric) & ".jpg")
            Next
        End If

        If Not RS Is Nothing Then RS.Close() : RS = Nothing

        RenumClient = Result

    End Function

    ''' <summary>
    ''' Rebuilds the label rows of tmpInfoLabel in three stages (configured info lists, cash-desk
    ''' models, B2B customers) and stops at the first stage that returns False.
    ''' </summary>
    Public Function CopyInfoLabel(ByVal companyCode As GBString) As Boolean

        Dim Result As Boolean = True

        Result = CopyInfolist(companyCode)

        If Result Then
            Result = CopyCashDeskModel()
        End If

        If Result Then
            Result = CopyB2BCustomer()
        End If

        Return Result

    End Function

    ''' <summary>
    ''' Copies each configured info list, and the CTYPE list of companyCode, from the GData
    ''' InfoListItem table into tmpInfoLabel. Each copy overwrites Result, so the return reflects
    ''' the last list actually copied, and is True when none is configured.
    ''' </summary>
    Public Function CopyInfolist(ByVal companyCode As GBString) As Boolean

        Dim SQLStr As String
        Dim Result As Boolean = True

        ' Only the list rows of companyCode are cleared, while each list is copied under its own
        ' configured company code. Rows of other companies stay, and SearchItemList's existence
        ' check keeps their items from being inserted twice.
        SQLStr = "DELETE FROM tmpInfoLabel WHERE InfoType=" & GDeclaration.EInfoLabelType.EILTList & " AND CompanyCode" & companyCode.VBtoSQLEgal
        ExecuteQuery(SQLStr)

        ' Each list is copied only when its code in GGCI.CConfig is non-empty; these settings are
        ' read from the global instance, not from Me.
        If GGlobal.GGCI.CConfig.InfoListCountry.Value <> "" Then
            Result = SearchItemList(GGlobal.GGCI.CConfig.InfoListCountry, GGlobal.GGCI.CConfig.ILCountry_CompanyCode)
        End If

        If GGlobal.GGCI.CConfig.InfoListNationality.Value <> "" Then
            Result = SearchItemList(GGlobal.GGCI.CConfig.InfoListNationality, GGlobal.GGCI.CConfig.ILNationality_CompanyCode)
        End If

        If GGlobal.GGCI.CConfig.InfoListIdentity.Value <> "" Then
            Result = SearchItemList(GGlobal.GGCI.CConfig.InfoListIdentity, GGlobal.GGCI.CConfig.ILIdentity_CompanyCode)
        End If

        If GGlobal.GGCI.CConfig.InfoListCause.Value <> "" Then
            Result = SearchItemList(GGlobal.GGCI.CConfig.InfoListCause, GGlobal.GGCI.CConfig.ILCause_CompanyCode)
        End If

        If GGlobal.GGCI.CConfig.InfoListHeading.Value <> "" Then
            Result = SearchItemList(GGlobal.GGCI.CConfig.InfoListHeading, GGlobal.GGCI.CConfig.ILHeading_CompanyCode)
        End If

		' The CTYPE list is read under companyCode itself, whenever a company code is given.
		If companyCode IsNot Nothing AndAlso Not String.IsNullOrEmpty(companyCode.Value) Then
			Result = SearchItemList(New GBasic.GBString("CTYPE"), companyCode)
		End If

		If GGlobal.GGCI.CConfig.OrderCancelReasonList.Value <> "" Then
			Result = SearchItemList(GGlobal.GGCI.CConfig.OrderCancelReasonList, GGlobal.GGCI.CConfig.OCancelReason_CompanyCode)
		End If

		If GGlobal.GGCI.CConfig.OrderSourceList.Value <> "" Then
			Result = SearchItemList(GGlobal.GGCI.CConfig.OrderSourceList, GGlobal.GGCI.CConfig.OSource_CompanyCode)
		End If

		If GGlobal.GGCI.CConfig.OrderStatusList.Value <> "" Then
			Result = SearchItemList(GGlobal.GGCI.CConfig.OrderStatusList, GGlobal.GGCI.CConfig.OStatus_CompanyCode)
		End If

		If GGlobal.GGCI.CConfig.FamilyTypeList.Value <> "" Then
			Result = SearchItemList(GGlobal.GGCI.CConfig.FamilyTypeList, GGlobal.GGCI.CConfig.FamilyType_CompanyCode)
		End If

		If GGlobal.GGCI.CConfig.FamilyLinkList.Value <> "" Then
			Result = SearchItemList(GGlobal.GGCI.CConfig.FamilyLinkList, GGlobal.GGCI.CConfig.FamilyLink_CompanyCode)
		End If

        Return Result

    End Function

    ' Function to call when an application read
    ' the configuration
    Public Function CopyUnitValues() As Boolean

        ' Rebuilds tmpUnitValues from the Unit table read through the GData connection. Result
        ' ends as the outcome of the last INSERT, or of the SELECT when it returns no row.
        Dim SQLStr As String
        Dim RS As GMDBResultSet = Nothing
        Dim nbr As Integer
        Dim BStr As New GBString
        Dim Code As New GBString
        Dim UnitValue As New GBDouble
        Dim Result As Boolean = True

        ' Forces a full garbage collection and waits for finalizers before the copy. The same pair
        ' opens CopyCashDeskModel, CopyB2BCustomer and CopyCurrency.
        System.GC.Collect()
        System.GC.WaitForPendingFinalizers()

        SQLStr = "DELETE FROM tmpUnitValues"
        Result = ExecuteQuery(SQLStr)

        ' Test if base table TCurrency and TUnit have been filled
        SQLStr = "SELECT CompanyCode,Code,RefUnit,NumberOfRefUnit"
        SQLStr = SQLStr & " FROM Unit"
        ' Read through GD rather than MDB, so the source rows come from the GData connection while
        ' the inserts below go through this class's wrappers.
        Result = UpgradeSupport.GDataGDGlobal_definst.GD.ExecuteQueryWithResult(SQLStr, RS, nbr)

        While Result AndAlso Not RS.EOF

            BStr.SQLToVB(RS.rdoColumns("CompanyCode").Value)
            Code.SQLToVB(RS.rdoColumns("Code").Value)
            UnitValue.SQLToVB(RS.rdoColumns("NumberOfRefUnit"))

            SQLStr = "INSERT INTO tmpUnitValues (CompanyCode,Code,RefUnit,NumberOfRefUnit)"
            SQLStr = SQLStr & " VALUES (" & BStr.VBtoSQL
            SQLStr = SQLStr & "," & Code.VBtoSQL
            ' RefUnit is concatenated as the raw column value, without the SQL formatting that
            ' VBtoSQL gives the other three values.
            SQLStr = SQLStr & "," & RS.rdoColumns("RefUnit").Value
            SQLStr = SQLStr & "," & UnitValue.VBtoSQL
            SQLStr = SQLStr & ")"
            Result = ExecuteQuery(SQLStr)
            If Not Result Then
                Result = 0
            End If

            RS.MoveNext()
        End While
        If Not RS Is Nothing Then RS.Close() : RS = Nothing

        CopyUnitValues = Result

    End Function

    ''' <summary>
    ''' Replaces every cash-desk-model row of tmpInfoLabel with the CashDeskModel table read through
    ''' GData, inserting InfoList_Code ' '. It then makes sure a default row with CompanyCode ' '
    ''' and Code '*' exists.
    ''' </summary>
    Private Function CopyCashDeskModel() As Boolean

        Dim SQLStr As String
        Dim RS As GMDBResultSet = Nothing
        Dim RS1 As GMDBResultSet = Nothing
        Dim nbr As Integer
        Dim CompCode As New GBString
        Dim CashDeskCode As New GBString
        Dim CashDeskLabel As New GBString
        Dim Result As Boolean = True

        System.GC.Collect()
        System.GC.WaitForPendingFinalizers()

        ' This DELETE has no company filter, unlike the one in CopyInfolist, so models of every
        ' company are replaced.
        SQLStr = "DELETE FROM tmpInfoLabel WHERE InfoType=" & GDeclaration.EInfoLabelType.EILTCashDeskModel
        ExecuteQuery(SQLStr)

        SQLStr = "SELECT CompanyCode,Code,Label"
        SQLStr = SQLStr & " FROM CashDeskModel"
        Result = UpgradeSupport.GDataGDGlobal_definst.GD.ExecuteQueryWithResult(SQLStr, RS, nbr)

        While Result AndAlso Not RS.EOF

            CompCode.SQLToVB(RS.rdoColumns("CompanyCode").Value)
            CashDeskCode.SQLToVB(RS.rdoColumns("Code").Value)
            CashDeskLabel.SQLToVB(RS.rdoColumns("Label"))

            SQLStr = "INSERT INTO tmpInfoLabel (InfoType,CompanyCode,InfoList_Code,Code,Label)"
            SQLStr = SQLStr & " VALUES (" & GDeclaration.EInfoLabelType.EILTCashDeskModel
            SQLStr = SQLStr & "," & CompCode.VBtoSQL
            SQLStr = SQLStr & ",' '"
            SQLStr = SQLStr & "," & CashDeskCode.VBtoSQL
            SQLStr = SQLStr & "," & CashDeskLabel.VBtoSQL
            SQLStr = SQLStr & ")"
            Result = ExecuteQuery(SQLStr)

            RS.MoveNext()
        End While
        If Not RS Is Nothing Then RS.Close() : RS = Nothing

        ' look for default data (CompanyCode=' ' and Code='*')
        SQLStr = "SELECT * FROM tmpInfoLabel "
        SQLStr = SQLStr & " WHERE CompanyCode=' '"
        SQLStr = SQLStr & " AND Code='*'"
        SQLStr = SQLStr & " AND InfoType=" & GDeclaration.EInfoLabelType.EILTCashDeskModel
        Result = ExecuteQueryWithResult(SQLStr, RS1, nbr)
        ' Any count other than exactly one closes RS1 here and inserts another default row. With
        ' exactly one, RS1 is closed after the If.
        If Result And Not nbr = 1 Then

            RS1.Close() : RS1 = Nothing

            SQLStr = "INSERT INTO tmpInfoLabel (InfoType,CompanyCode,InfoList_Code,Code,Label)"
            SQLStr = SQLStr & " VALUES (" & GDeclaration.EInfoLabelType.EILTCashDeskModel & ",' ',' ','*','')"
            Result = ExecuteQuery(SQLStr)

        End If
        If Not RS1 Is Nothing Then RS1.Close()

        Return Result

    End Function

    ''' <summary>
    ''' Mirrors every ContractCustomer into both tmpInfoLabel, as B2B-customer rows, and
    ''' tmpCodeLabel, after making sure tmpCodeLabel exists. It then adds one default row to each
    ''' table.
    ''' </summary>
    Private Function CopyB2BCustomer() As Boolean

        Dim SQLStr As String
        Dim RS As GMDBResultSet = Nothing
        Dim RS1 As GMDBResultSet = Nothing
        Dim nbr As Integer
        Dim CompCode As New GBString
        Dim ContractCustomerCode As New GBString
        Dim ContractCustomerCodeLabel As New GBString
        Dim Result As Boolean = True

        ' When tmpCodeLabel can be neither found nor created, Exit Function returns the Boolean
        ' default, False, and nothing is copied.
        If Not Test_tmpCodeLabel() Then Exit Function

        System.GC.Collect()
        System.GC.WaitForPendingFinalizers()

        SQLStr = "DELETE FROM tmpInfoLabel WHERE InfoType=" & GDeclaration.EInfoLabelType.EILTB2BCustomer
        ExecuteQuery(SQLStr)

        ' tmpCodeLabel holds only these customers, so it is emptied whole.
        SQLStr = "DELETE FROM tmpCodeLabel"
        ExecuteQuery(SQLStr)

        SQLStr = "SELECT CompanyCode,Code,Name"
        SQLStr = SQLStr & " FROM ContractCustomer"
        Result = UpgradeSupport.GDataGDGlobal_definst.GD.ExecuteQueryWithResult(SQLStr, RS, nbr)

        While Result AndAlso Not RS.EOF

            CompCode.SQLToVB(RS.rdoColumns("CompanyCode").Value)
            ContractCustomerCode.SQLToVB(RS.rdoColumns("Code").Value)
            ContractCustomerCodeLabel.SQLToVB(RS.rdoColumns("Name"))

            SQLStr = "INSERT INTO tmpInfoLabel (InfoType,CompanyCode,InfoList_Code,Code,Label)"
            SQLStr = SQLStr & " VALUES (" & GDeclaration.EInfoLabelType.EILTB2BCustomer
            SQLStr = SQLStr & "," & CompCode.VBtoSQL
            SQLStr = SQLStr & ",' '"
            SQLStr = SQLStr & "," & ContractCustomerCode.VBtoSQL
            SQLStr = SQLStr & "," & ContractCustomerCodeLabel.VBtoSQL
            SQLStr = SQLStr & ")"
            Result = ExecuteQuery(SQLStr)

            ' The same code and label also go to tmpCodeLabel. Its primary key on CompanyCode and
            ' Code, set up by Test_tmpCodeLabel, rejects a repeated pair. Result keeps only the
            ' last statement's outcome.
            SQLStr = "INSERT INTO tmpCodeLabel (CompanyCode,Code,Label)"
            SQLStr = SQLStr & " VALUES (" & CompCode.VBtoSQL
            SQLStr = SQLStr & "," & ContractCustomerCode.VBtoSQL
            SQLStr = SQLStr & "," & ContractCustomerCodeLabel.VBtoSQL
            SQLStr = SQLStr & ")"
            Result = ExecuteQuery(SQLStr)

            RS.MoveNext()
        End While
        If Not RS Is Nothing Then RS.Close() : RS = Nothing

        ' look for default data (CompanyCode=' ' and Code='*')
        SQLStr = "SELECT * FROM tmpInfoLabel "
        SQLStr = SQLStr & " WHERE CompanyCode=' '"
        ' This default row uses Code ' ', not '*' as the other copies do, and the tmpCodeLabel
        ' default below matches it.
        SQLStr = SQLStr & " AND Code=' '"
        SQLStr = SQLStr & " AND InfoType=" & GDeclaration.EInfoLabelType.EILTB2BCustomer
        Result = ExecuteQueryWithResult(SQLStr, RS1, nbr)
        If Result And Not nbr = 1 Then

            RS1.Close() : RS1 = Nothing

            SQLStr = "INSERT INTO tmpInfoLabel (InfoType,CompanyCode,InfoList_Code,Code,Label)"
            SQLStr = SQLStr & " VALUES (" & GDeclaration.EInfoLabelType.EILTB2BCustomer & ",' ',' ',' ','')"
            Result = ExecuteQuery(SQLStr)

            SQLStr = "INSERT INTO tmpCodeLabel (CompanyCode,Code,Label) VALUES (' ',' ','')"
            Result = ExecuteQuery(SQLStr)

        End If

        If Not RS1 Is Nothing Then RS1.Close()

        Return Result

    End Function

    ''' <summary>
    ''' Rebuilds tmpCurrency from TCurrency read through GData, putting a space before CodeAlpha for
    ''' currencies flagged WithBlank. It then makes sure a default row '*', built from
    ''' GD.MainCurrency, exists. Init calls it once GData has a company code.
    ''' </summary>
    Private Function CopyCurrency() As Boolean

        Dim SQLStr As String
        Dim RS As GMDBResultSet = Nothing
        Dim RS1 As GMDBResultSet = Nothing
        Dim nbr As Integer
        Dim CompCode As New GBString
        Dim CurrCode As New GBString
        Dim CodeAlpha As New GBString
        Dim Format As New GBString
        Dim WithBlank As New GBBoolean
        Dim Result As Boolean = True

        System.GC.Collect()
        System.GC.WaitForPendingFinalizers()

        SQLStr = "SELECT CompanyCode,Code,CodeAlpha,Format,WithBlank"
        SQLStr = SQLStr & " FROM TCurrency"
        Result = UpgradeSupport.GDataGDGlobal_definst.GD.ExecuteQueryWithResult(SQLStr, RS, nbr)
		' A failed source query returns before tmpCurrency is cleared, so the previous rows stay.
		If Not Result Then Return False

		ExecuteQuery("DELETE FROM tmpCurrency")

		While Result And Not RS.EOF

			CompCode.SQLToVB(RS.rdoColumns("CompanyCode").Value)
			CurrCode.SQLToVB(RS.rdoColumns("Code").Value)
			CodeAlpha.SQLToVB(RS.rdoColumns("CodeAlpha"))
			Format.SQLToVB(RS.rdoColumns("Format"))
			WithBlank.SQLToVB(RS.rdoColumns("WithBlank"))

			' Example: WithBlank True and CodeAlpha "EUR" store " EUR".
			If WithBlank.Value Then CodeAlpha.Value = " " & CodeAlpha.Value

			SQLStr = "INSERT INTO tmpCurrency (CompanyCode,Code,CodeAlpha,Format)"
			SQLStr = SQLStr & " VALUES (" & CompCode.VBtoSQL
			SQLStr = SQLStr & "," & CurrCode.VBtoSQL
			SQLStr = SQLStr & "," & CodeAlpha.VBtoSQL
			SQLStr = SQLStr & "," & Format.VBtoSQL
			SQLStr = SQLStr & ")"
			Result = ExecuteQuery(SQLStr)

			RS.MoveNext()
		End While

		If Not RS Is Nothing Then RS.Close() : RS = Nothing


		' look for default data (CompanyCode=' ' and Code='*')
		SQLStr = "SELECT * FROM tmpCurrency "
		SQLStr = SQLStr & " WHERE CompanyCode=' '"
		SQLStr = SQLStr & " AND Code='*'"

		Result = ExecuteQueryWithResult(SQLStr, RS1, nbr)
		If Result And Not nbr = 1 Then

			RS1.Close() : RS1 = Nothing

			SQLStr = "INSERT INTO tmpCurrency (CompanyCode,Code,CodeAlpha,Format)"
			SQLStr = SQLStr & " VALUES (' ','*'"
			' The default row applies the same WithBlank rule to the main currency and takes its
			' CFormat.
			If UpgradeSupport.GDataGDGlobal_definst.GD.MainCurrency.WithBlank.Value Then
				SQLStr = SQLStr & "," & New GBasic.GBString(" " & UpgradeSupport.GDataGDGlobal_definst.GD.MainCurrency.CodeAlpha.Value).VBtoSQL
			Else
				SQLStr = SQLStr & "," & UpgradeSupport.GDataGDGlobal_definst.GD.MainCurrency.CodeAlpha.VBtoSQL
			End If
			SQLStr = SQLStr & "," & UpgradeSupport.GDataGDGlobal_definst.GD.MainCurrency.CFormat.VBtoSQL
			SQLStr = SQLStr & ")"

			Result = ExecuteQuery(SQLStr)

		End If

		If Not RS1 Is Nothing Then RS1.Close()

		Return Result

	End Function

	''' <summary>
	''' Deletes the families of companyCode whose code starts with GGCI's cash-desk code and whose
	''' Empty flag is true. The query is built and run on GGlobal.GGCI, not on Me.
	''' </summary>
	Public Function ClearEmptyFamilies(ByVal companyCode As GBasic.GBString) As Boolean
		Dim query As String = "DELETE FROM Family WHERE CompanyCode" & companyCode.VBtoSQLEgal
		' The '*' wildcard is appended to the cash-desk code, and the result goes through
		' TranslateLikeCriteria(False) to build the LIKE operand.
		query &= " AND Code LIKE " & New GBasic.GBString(GGlobal.GGCI.CashDeskCode.Value & "*").TranslateLikeCriteria(False)
		' The true value is formatted for GGCI's BaseType.
		query &= " AND Empty=" & New GBasic.GBBoolean(True).VBtoSQL(GGlobal.GGCI.BaseType)

		Return GGlobal.GGCI.ExecuteQuery(query)
	End Function

	''' <summary>
	''' Copies the items of one info list from InfoListItem, read through GData, into tmpInfoLabel,
	''' skipping items already present. It then adds the list's default row (CompanyCode ' ', Code
	''' '*', empty label) unless exactly one already exists. Result keeps the outcome of the last
	''' query or insert.
	''' </summary>
	Private Function SearchItemList(ByVal Code As GBasic.GBString, ByVal CompanyCode As GBasic.GBString) As Boolean

		Dim SQLStr As String
		Dim RS As GMDBResultSet = Nothing
		Dim RS1 As GMDBResultSet = Nothing
		Dim nbr As Integer
		Dim InfoCode As New GBString
		Dim ItemCode As New GBString
		Dim Label As New GBString
		Dim CompCode As New GBString
		Dim Result As Boolean = True


		' Get items
		SQLStr = "SELECT CompanyCode,Infolist_Code,Code,Label"
		SQLStr = SQLStr & " FROM InfoListItem "
		SQLStr = SQLStr & " WHERE Infolist_Code" & Code.VBtoSQLEgal
		SQLStr = SQLStr & " AND CompanyCode" & CompanyCode.VBtoSQLEgal
		' Filtered by list code and by the company code configured for that list, which can differ
		' from the caller's company.
		Result = UpgradeSupport.GDataGDGlobal_definst.GD.ExecuteQueryWithResult(SQLStr, RS, nbr)

		While Result AndAlso Not RS.EOF

			CompCode.SQLToVB(RS.rdoColumns("Companycode"))
			InfoCode.SQLToVB(RS.rdoColumns("InfoList_Code"))
			ItemCode.SQLToVB(RS.rdoColumns("Code"))
			Label.SQLToVB(RS.rdoColumns("Label"))

			SQLStr = "SELECT InfoType,CompanyCode,InfoList_Code,Code,Label"
			SQLStr = SQLStr & " FROM tmpInfoLabel "
			SQLStr = SQLStr & " WHERE CompanyCode" & CompCode.VBtoSQLEgal
			SQLStr = SQLStr & " AND InfoList_Code" & InfoCode.VBtoSQLEgal
			SQLStr = SQLStr & " AND Code" & ItemCode.VBtoSQLEgal
			SQLStr = SQLStr & " AND InfoType=" & GDeclaration.EInfoLabelType.EILTList
			' nbr is reused for this check; the outer loop tests only RS.EOF, so the outer count
			' is not needed any more.
			Result = ExecuteQueryWithResult(SQLStr, RS1, nbr)
			' An item is inserted only when the lookup succeeds and does not find exactly one
			' matching row. A failed lookup skips the insert and sets Result False, which ends the
			' loop. Example: item "FR" already present once gives no insert.
			If Result And Not nbr = 1 Then

				SQLStr = "INSERT INTO tmpInfoLabel (InfoType,CompanyCode,InfoList_Code,Code,Label)"
				SQLStr = SQLStr & " VALUES (" & GDeclaration.EInfoLabelType.EILTList
				SQLStr = SQLStr & "," & CompCode.VBtoSQL
				SQLStr = SQLStr & "," & InfoCode.VBtoSQL
				SQLStr = SQLStr & "," & ItemCode.VBtoSQL
				SQLStr = SQLStr & "," & Label.VBtoSQL
				SQLStr = SQLStr & ")"
				Result = ExecuteQuery(SQLStr)

			End If
			' RS1 is closed for each item, so the next lookup starts from Nothing.
			If Not RS1 Is Nothing Then RS1.Close() : RS1 = Nothing
			RS.MoveNext()
		End While
		If Not RS Is Nothing Then RS.Close() : RS = Nothing


		' look for default data (CompanyCode=' ' and Code='*')
		SQLStr = "SELECT * FROM tmpInfoLabel "
		SQLStr = SQLStr & " WHERE CompanyCode=' '"
		SQLStr = SQLStr & " AND InfoList_Code" & Code.VBtoSQLEgal
		SQLStr = SQLStr & " AND Code='*'"
		SQLStr = SQLStr & " AND InfoType=" & GDeclaration.EInfoLabelType.EILTList

		Result = ExecuteQueryWithResult(SQLStr, RS1, nbr)
		If Result And Not nbr = 1 Then

			RS1.Close() : RS1 = Nothing

			SQLStr = "INSERT INTO tmpInfoLabel (InfoType,CompanyCode,InfoList_Code,Code,Label)"
			SQLStr = SQLStr & " VALUES ( " & GDeclaration.EInfoLabelType.EILTList & ",' ',"
			SQLStr = SQLStr & Code.VBtoSQL & ",'*', '')"

			Result = ExecuteQuery(SQLStr)

		End If

		If Not RS1 Is Nothing Then RS1.Close()

		Return Result

	End Function

    ''' <summary>
    ''' Looks the client up on the global instance, and fills the edit values only when that
    ''' instance is connected and the client exists.
    ''' </summary>
    Public Sub UpdateClientInfoToEdit(ByRef CompanyCode As GBasic.GBString, ByRef ClientCode As GBasic.GBString)
        Dim Client As New GClient

        If GGlobal.GGCI.IsConnected Then
            If GGlobal.GGCI.FindClient(CompanyCode, ClientCode, Client) Then
                UpdateClientInfoToEdit(Client)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Collects client fields under fixed keys such as "ClientNameToEdit" and hands them to GData
    ''' through SetAllClientValues. The birth date goes as an ISO 8601 string.
    ''' </summary>
    Public Sub UpdateClientInfoToEdit(ByVal Client As GClient)
        Dim EditList As GBasic.GGenericCollection(Of String) = New GBasic.GGenericCollection(Of String)
        EditList.Add(Client.Name.Value, "ClientNameToEdit")
        EditList.Add(Client.SurName.Value, "ClientSurnameToEdit")
        EditList.Add(Client.Identity_ListCode.Value, "ClientGuaranteeTypeToEdit")
        EditList.Add(Client.IdentityNum.Value, "ClientGuaranteeToEdit")
        EditList.Add(Client.ClientType.Value, "ClientTypeListToEdit")
        EditList.Add(Client.Address1.Value, "ClientAddress1")
        EditList.Add(Client.Address2.Value, "ClientAddress2")
        EditList.Add(Client.Address3.Value, "ClientAddress3")
        EditList.Add(Client.Address4.Value, "ClientAddress4")
        EditList.Add(Client.Town.Value, "ClientCity")
        EditList.Add(Client.PostCode.Value, "ClientZipCode")
        EditList.Add(Client.BirthDate.ConvertToISO8601DateTime, "ClientBirthDate")
        ' The title, nationality and country labels come from tmpInfoLabel. They are added only
        ' while GGCI is connected and the code is not "*", the default item code written by
        ' SearchItemList.
        If GGlobal.GGCI.IsConnected Then
            If Client.Heading_ListCode.Value <> "*" Then
                EditList.Add(GetHeadingLabel(Client.Heading_ListCode), "ClientTitle")
            End If
            If Client.Nationality_ListCode.Value <> "*" Then
                EditList.Add(GetNationalityLabel(Client.Nationality_ListCode), "ClientNationality")
            End If
            If Client.Country_ListCode.Value <> "*" Then
                EditList.Add(GetCountryLabel(Client.Country_ListCode), "ClientCountry")
            End If
        End If
        UpgradeSupport.GDataGDGlobal_definst.GD.SetAllClientValues(EditList)
    End Sub

    ''' <summary>
    ''' Reads a heading item's label from tmpInfoLabel, using the heading list and company
    ''' configured in CConfig. An empty code or a missing row gives "". The nationality and country
    ''' lookups below follow the same steps with their own CConfig entries, and none of the three
    ''' filters on InfoType.
    ''' </summary>
    Public Function GetHeadingLabel(ByVal Code As GBasic.GBString) As String
        Dim RS As GMDBResultSet
        Dim HeadingLabel As GBasic.GBString
        Dim nbr As Integer
        Dim Sql As String

        If Code.Value = "" Then
            Return ""
        End If

        RS = Nothing
        HeadingLabel = New GBasic.GBString
        Sql = "SELECT Label FROM tmpInfoLabel"
        Sql = Sql & " WHERE CompanyCode" & CConfig.ILHeading_CompanyCode.VBtoSQLEgal
        Sql = Sql & " AND InfoList_Code" & CConfig.InfoListHeading.VBtoSQLEgal
        Sql = Sql & " AND Code" & Code.VBtoSQLEgal

        If ExecuteQueryWithResult(Sql, RS, nbr) Then
            ' Only the first returned row is read.
            If nbr > 0 Then
                HeadingLabel.SQLToVB(RS.rdoColumns("Label").Value)
                RS.Close()
                Return HeadingLabel.Value
            End If
        End If
        If Not RS Is Nothing Then RS.Close()

        Return ""
    End Function

    Public Function GetNationalityLabel(ByVal Code As GBasic.GBString) As String
        Dim RS As GMDBResultSet
        Dim NationalityLabel As GBasic.GBString
        Dim nbr As Integer
        Dim Sql As String

        If Code.Value = "" Then
            Return ""
        End If

        RS = Nothing
        NationalityLabel = New GBasic.GBString
        Sql = "SELECT Label FROM tmpInfoLabel"
        Sql = Sql & " WHERE CompanyCode" & CConfig.ILNationality_CompanyCode.VBtoSQLEgal
        Sql = Sql & " AND InfoList_Code" & CConfig.InfoListNationality.VBtoSQLEgal
        Sql = Sql & " AND Code" & Code.VBtoSQLEgal

        If ExecuteQueryWithResult(Sql, RS, nbr) Then
            If nbr > 0 Then
                NationalityLabel.SQLToVB(RS.rdoColumns("Label").Value)
                RS.Close()
                Return NationalityLabel.Value
            End If
        End If
        If Not RS Is Nothing Then RS.Close()

        Return ""
    End Function

    Public Function GetCountryLabel(ByVal Code As GBasic.GBString) As String
        Dim RS As GMDBResultSet
        Dim CountryLabel As GBasic.GBString
        Dim nbr As Integer
        Dim Sql As String

        If Code.Value = "" Then
            Return ""
        End If

        RS = Nothing
        CountryLabel = New GBasic.GBString
        Sql = "SELECT Label FROM tmpInfoLabel"
        Sql = Sql & " WHERE CompanyCode" & CConfig.ILCountry_CompanyCode.VBtoSQLEgal
        Sql = Sql & " AND InfoList_Code" & CConfig.InfoListCountry.VBtoSQLEgal
        Sql = Sql & " AND Code" & Code.VBtoSQLEgal

        If ExecuteQueryWithResult(Sql, RS, nbr) Then
            If nbr > 0 Then
                CountryLabel.SQLToVB(RS.rdoColumns("Label").Value)
                RS.Close()
                Return CountryLabel.Value
            End If
        End If
        If Not RS Is Nothing Then RS.Close()

        Return ""

    End Function

    ''' <summary>
    ''' Copies four badge fields into GData's edit values. Each is assigned by Value, so GData keeps
    ''' its own objects.
    ''' </summary>
    Public Sub UpdateBadgeHistoInfoToEdit(ByRef BadgeHisto As GBadgeHisto)

        UpgradeSupport.GDataGDGlobal_definst.GD.LoyaltyContractCodeToEdit.Value = BadgeHisto.ContractCode.Value
        UpgradeSupport.GDataGDGlobal_definst.GD.LoyaltyCardCreationToEdit.Value = BadgeHisto.CreationDate.Value
        UpgradeSupport.GDataGDGlobal_definst.GD.LoyaltyCardDeliveryToEdit.Value = BadgeHisto.DeliveryDate.Value
        UpgradeSupport.GDataGDGlobal_definst.GD.LoyaltyCardExpirationToEdit.Value = BadgeHisto.EndValidityDate.Value

    End Sub

#End Region

#Region "Method on G7XLocked object from GSale and GData : must be created because GLib binaries are optimized and do not execute code in release mode"

    ''' <summary>
    ''' The three lookups turn a work-table enum into the table name used by the order,
    ''' payment-order and sale-order managers. FindLastOrderCodeInDB, CalculateSaleBalance and
    ''' CalculatePaymentBalance build their FROM clauses through the same managers.
    ''' </summary>
    Public Function GetOrderTableName(ByRef WorkTable As GDeclaration.EOrderWorkTable) As String

        Return GGlobal.MOrder.GetTableName(WorkTable)

    End Function

    Public Function GetPaymentTableName(ByRef WorkTable As GDeclaration.EPaymentOrderWorkTable) As String

        Return GGlobal.MPaymentOrder.GetTableName(WorkTable)

    End Function

    Public Function GetSaleOrderTableName(ByRef WorkTable As GDeclaration.EOrderWorkTable) As String

        Return GGlobal.MSOOrder.GetTableName(WorkTable)

    End Function

    ''' <summary>
    ''' Per-instance cache of InfoListItemIsEmpty answers keyed by list code. It is created on first
    ''' use and dropped by ResetInfoListItemIsEmpty.
    ''' </summary>
    Private isListItemEmpty As Dictionary(Of String, Boolean)
    ''' <summary>
    ''' Answers whether tmpInfoLabel holds no info-list rows for Code, querying once per code until
    ''' the cache is reset; CopyInfolist does not clear it. After SearchItemList has run for a list,
    ''' the list's '*' default row alone makes the count at least 1, so the answer is False.
    ''' </summary>
    Public Function InfoListItemIsEmpty(ByRef Code As GBString) As Boolean
        Dim RS As GMDBResultSet
        Dim nbr As Integer
        Dim Sql As String
        Dim Result As Boolean

        If isListItemEmpty Is Nothing Then
            isListItemEmpty = New Dictionary(Of String, Boolean)
        End If
        If Not isListItemEmpty.ContainsKey(Code.Value) Then
            RS = Nothing
            Sql = "SELECT COUNT(*) AS NBR FROM tmpInfoLabel"
            Sql = Sql & " WHERE InfoList_Code" & Code.VBtoSQLEgal
            Sql = Sql & " AND InfoType=" & GDeclaration.EInfoLabelType.EILTList
            ' A failed count leaves Result False, and that False is cached. A successful query
            ' that returns no row leaves Result True.
            Result = ExecuteQueryWithResult(Sql, RS, nbr)
            If Result Then
                If nbr > 0 Then
                    If (RS.rdoColumns("NBR").Value = 0) Then
                        Result = True
                    Else
                        Result = False
                    End If
                End If
            End If
            If Not RS Is Nothing Then
                RS.Close()
            End If
            isListItemEmpty.Add(Code.Value, Result)
        End If
        Return isListItemEmpty(Code.Value)
    End Function

    ''' <summary>
    ''' Clearing the dictionary makes the next call for each code query the table again.
    ''' </summary>
    Public Sub ResetInfoListItemIsEmpty()
        isListItemEmpty = Nothing
    End Sub

	''' <summary>
	''' Sums Amount over the client's sale-order rows in the chosen work table whose EndValidityDate
	''' is on or before ArchiveDate. A failed query or no matching row gives a GBDouble set to null,
	''' not 0. Example: rows of 10 and 15 before the date and one of 5 after it give 25.
	''' </summary>
	Public Function CalculateSaleBalance(ByRef Client As GClient, ByRef BalWorkTable As GDeclaration.EOrderWorkTable _
	  , ByRef ArchiveDate As GBasic.GBDate) As GBasic.GBDouble

		Dim SQLStr As String
		Dim RS As GMDBResultSet = Nothing
		Dim nbr As Integer
		Dim Balance As New GBasic.GBDouble
		Dim Result As Boolean = True

		SQLStr = "SELECT SUM(Amount) AS Balance "
		SQLStr = SQLStr & " FROM " & GGlobal.MSOOrder.GetTableName(BalWorkTable)
		SQLStr = SQLStr & " WHERE ClientCompanyCode" & Client.CompanyCode.VBtoSQLEgal
		SQLStr = SQLStr & " AND Client_Code" & Client.Code.VBtoSQLEgal
		' VALIDATE DATE
		SQLStr = SQLStr & " AND EndValidityDate <= " & ArchiveDate.DateTimeVBtoSQL(BaseType)

		Result = ExecuteQueryWithResult(SQLStr, RS, nbr)
		If Result And Not RS Is Nothing And Not IsDBNull(RS.rdoColumns("Balance").Value) Then
			Balance.Value = RS.rdoColumns("Balance").Value
		Else
			Balance.SetNull()
		End If
		If Not RS Is Nothing Then RS.Close() : RS = Nothing

		Return Balance

	End Function

	''' <summary>
	''' Same sum over payment orders, matched on CompanyCode rather than ClientCompanyCode and dated
	''' by EncashDate.
	''' </summary>
	Public Function CalculatePaymentBalance(ByRef Client As GClient, ByRef BalWorkTable As GDeclaration.EPaymentOrderWorkTable _
	 , ByRef ArchiveDate As GBasic.GBDate) As GBasic.GBDouble

		Dim SQLStr As String
		Dim RS As GMDBResultSet = Nothing
		Dim nbr As Integer
		Dim Balance As New GBasic.GBDouble
		Dim Result As Boolean = True

		SQLStr = "SELECT SUM(Amount) AS Balance "
		SQLStr = SQLStr & " FROM " & GGlobal.MPaymentOrder.GetTableName(BalWorkTable)
		SQLStr = SQLStr & " WHERE CompanyCode" & Client.CompanyCode.VBtoSQLEgal
		SQLStr = SQLStr & " AND Client_Code" & Client.Code.VBtoSQLEgal
		' VALIDATE DATE
		SQLStr = SQLStr & " AND EncashDate <= " & ArchiveDate.DateTimeVBtoSQL(BaseType)

		Result = ExecuteQueryWithResult(SQLStr, RS, nbr)
		If Result And Not RS Is Nothing And Not IsDBNull(RS.rdoColumns("Balance").Value) Then
			Balance.Value = RS.rdoColumns("Balance").Value
		Else
			Balance.SetNull()
		End If
		If Not RS Is Nothing Then RS.Close() : RS = Nothing

		Return Balance

    End Function

	''' <summary>
	''' These methods forward to the sale-client, order, payment-order and limit-criteria managers
	''' in GGlobal, with their arguments unchanged.
	''' </summary>
	Public Function DeleteAllMoreInfoAutorised(ByRef CompanyCode As GBasic.GBString, ByRef GCommit As Boolean) As Boolean

		Return GGlobal.MSaleClient.DeleteAllMoreInfoAutorised(CompanyCode, GCommit)

	End Function

	Public Function FindFirstMoreInfoAutorised(ByVal CompanyCode As GBasic.GBString, ByRef MoreInfoAutorised As GMoreInfoAutorised) As Boolean

		Return GGlobal.MSaleClient.FindFirstMoreInfoAutorised(CompanyCode, MoreInfoAutorised)

	End Function

	Public Function FindNextMoreInfoAutorised(ByRef MoreInfoAutorised As GMoreInfoAutorised) As Boolean

		Return GGlobal.MSaleClient.FindNextMoreInfoAutorised(MoreInfoAutorised)

	End Function

	Public Function FindInfoClientCorrespondToMI(ByRef CompanyCode As GBasic.GBString, ByRef MoreInfoCode As GBasic.GBString, ByRef InfoClient As GDeclaration.EInfoClient) As Boolean

		Return GGlobal.MSaleClient.FindInfoClientCorrespondToMI(CompanyCode, MoreInfoCode, InfoClient)

	End Function
	Public Function GetOrderTotal(ByRef Client As GClient, ByRef Edited As Boolean, ByRef Amount As GBasic.GBDouble) As Boolean
		Return GGlobal.MOrder.GetOrderTotal(Client, Edited, Amount)
	End Function
	Public Function GetPaymentTotal(ByRef Client As GClient, ByRef Encashed As Boolean, ByRef Amount As GBasic.GBDouble) As Boolean
		Return GGlobal.MPaymentOrder.GetPaymentTotal(Client, Encashed, Amount)
	End Function

	Public Function FindAllMorenfoNumBadge(ByRef CompanyCode As GBasic.GBString, ByRef ClientCode As GBasic.GBString, ByRef NumBadges As Collection) As Boolean

		Return GGlobal.MSaleClient.FindAllMorenfoNumBadge(CompanyCode, ClientCode, NumBadges)

	End Function

	Public Function SaveInfoClient(ByRef CompanyCode As GBasic.GBString, ByRef MICode As GBasic.GBString) As String
		Return GGlobal.MSaleClient.SaveInfoClient(CompanyCode, MICode)
	End Function

	Public Function MapMoreInfoOnClient(ByVal MICompanyCode As GBString, ByVal MICode As GBString, ByVal Client As GClient) As String
		Return GGlobal.MSaleClient.MapMoreInfoOnClient(MICompanyCode, MICode, Client)
	End Function

	Public Function DeleteAllCriteriaFromLimit(ByRef Limit As GLimit, ByRef GCommit As Boolean) As Boolean

		Return GGlobal.MLimitCriteria.DeleteAllCriteriaFromLimit(Limit, GCommit)

	End Function

	Public Function AddNewLimitCriteria(ByRef LimitCriteria As GLimitCriteria, ByRef GCommit As Boolean) As Boolean

		Return GGlobal.MLimitCriteria.AddNew(LimitCriteria, GCommit)

	End Function

	Public Function FindClientSaleOperation(ByVal CompanyCode As GBasic.GBString, ByVal CashStateRef As GBasic.GBString, ByVal InternalRef As Double, ByRef ClientSaleOperation As GClientSaleOperation) As Boolean
		Return GGlobal.MSaleClient.FindClientSaleOperation(CompanyCode, CashStateRef, InternalRef, ClientSaleOperation)
	End Function

	Public Function GetReportSListSaleOperations(ByVal CompanyCode As GBasic.GBString, ByVal Code As GBasic.GBString, ByRef ListSaleOperations As System.Collections.Generic.List(Of GClientSaleOperation)) As Boolean
		Return GGlobal.MSaleClient.GetReportSListSaleOperations(CompanyCode, Code, ListSaleOperations)
	End Function

	Public Function FindAllFlex2DTATranslation(ByVal CompanyCode As GBasic.GBString, ByVal ListCode As GBasic.GBString, ByRef DTATranslations As GGenericCollection(Of GDTATranslater)) As Boolean
		Return GGlobal.MSaleClient.FindAllFlex2DTATranslation(CompanyCode, ListCode, DTATranslations)
	End Function

	Public Function DeleteAllFlex2DTATranslation(ByVal CompanyCode As GBasic.GBString, ByVal GCommit As Boolean) As Boolean
		Return GGlobal.MSaleClient.DeleteAllFlex2DTATranslation(CompanyCode, GCommit)
	End Function

	Public Function FindAllDTA2FlexTranslation(ByVal ListType As GBasic.GBString, ByRef FlexTranslations As GGenericCollection(Of GFlexTranslater)) As Boolean
		Return GGlobal.MSaleClient.FindAllDTA2FlexTranslation(ListType, FlexTranslations)
	End Function

	Public Function DeleteAllDTA2FlexTranslation(ByVal ListType As GBasic.GBString, ByVal GCommit As Boolean) As Boolean
		Return GGlobal.MSaleClient.DeleteAllDTA2FlexTranslation(ListType, GCommit)
	End Function

    ''' <summary>
    ''' Prepares the shared libraries and reads connection settings once per instance. It binds
    ''' [Error], initializes GBasic and GData, opens DallaBex.ini and reads the DSN names and photo
    ''' path. In server mode it lets this cash desk's site profile override them. Init and GetDSN
    ''' call it.
    ''' </summary>
    Private Function InitBase() As Boolean
        ' Static in an instance method keeps one flag per GDallaBex object. A failed run leaves it
        ' False, so the next call retries.
        Static isBaseInit As Boolean

        If isBaseInit Then
            Return True
        End If
        ' Bound first, so Init's error messages and the wrappers' ErrNumber checks read GBasic's
        ' error object.
        [Error] = UpgradeSupport.GBasicGBGlobal_definst.GB.Error

        ' GBasic is initialized before GData, and both before the ini is opened, since the ini
        ' path is built from GB.GLocalPath.
        If Not UpgradeSupport.GBasicGBGlobal_definst.GB.Init(True) Then Return False
        If Not UpgradeSupport.GDataGDGlobal_definst.GD.Init() Then Return False
        ' Read from LocalIni\DallaBex.ini under GLocalPath. The last-code properties also write to
        ' this file.
        Config = New GBasic.GConfig(UpgradeSupport.GBasicGBGlobal_definst.GB.ConcatDirectoryFile(UpgradeSupport.GBasicGBGlobal_definst.GB.GLocalPath, "LocalIni\DallaBex.ini"))

        ' Defaults are DSN "DallaBex", local DSN "DallaBexLocal" and photos under
        ' GPath\Photo\Client.
        Config.ReadString("Database", "DallaBex", "DallaBex", Me._DSN, False)
        Config.ReadString("LocalDatabase", "DallaBexLocal", "DallaBexLocal", Me.LocalDSN, False)
        Config.ReadString("Database", "GClientPhotoPath", UpgradeSupport.GBasicGBGlobal_definst.GB.ConcatDirectoryFile(UpgradeSupport.GBasicGBGlobal_definst.GB.GPath, "Photo\Client"), Me._normalPhotoPath, False)

        ' get the photopath for cash desk
        If Not Me.IsLocalDB() Then
            ' Server mode only: the profile of the current cash desk chooses between the SQL
            ' Server database and a local Access file.
            Dim siteProfile As GData.GSiteProfile = GData.GSiteProfile.FindProfileOfCurrentCashDesk()
            If siteProfile IsNot Nothing Then
                Dim profileItem As GData.GSiteProfileItem = siteProfile.FindItem(GData.GDeclaration.EDatabaseDescriptor.EDDDallaBex)
                ' An enabled DallaBex item in the site profile makes the profile's photo path and
                ' server apply. With no profile at all, the ini values stay.
                If (profileItem IsNot Nothing) AndAlso profileItem.Enabled Then
                    Me._normalPhotoPath = siteProfile.CRMPhotoPath
                    ' The DSN keeps its ini name but is saved as SQL Server on the profile's
                    ' server, with database "DallaBex".
                    Dim ServerDsn As GBasic.GDsn = GBasic.GDsn.MakeDsnSQLServer(Me._DSN, profileItem.ServerName, Me.SQLServerDBName)
                    ' A failed Save aborts InitBase before the flag is set.
                    If Not ServerDsn.Save(False) Then Return False
                Else
                    ' Profile found, but its DallaBex item is missing or disabled: an Access file
                    ' under GPath\DB is used, and photos go to the local photo folder.
                    Const CDBName As String = "DallaBex.mdb"
                    Dim ModelDB As String = IO.Path.Combine(UpgradeSupport.GBasicGBGlobal_definst.GB.G7Path, "ModelDB\" & CDBName)
                    Dim DataBase As String = IO.Path.Combine(UpgradeSupport.GBasicGBGlobal_definst.GB.GPath, "DB\" & CDBName)
                    ' An existing file is kept, so data written by earlier runs survives; only a
                    ' missing file is copied from the ModelDB template.
                    If Not IO.File.Exists(DataBase) Then
                        IO.File.Copy(ModelDB, DataBase)
                    End If
                    Dim AccessDsn As GBasic.GDsn = GBasic.GDsn.MakeDsnAccess(Me._DSN, DataBase)
                    If Not AccessDsn.Save(False) Then Return False
                    Me._normalPhotoPath = Me.MCommuteDB.GClientPhotoPathLocal
                End If
            End If
        End If
        ' Reached only after every step above has succeeded.
        isBaseInit = True
        Return True
    End Function

    ''' <summary>
    ''' Init the class by web service with a specified DSN and the company code.
    ''' </summary>
    ''' <param name="DSN">The DSN.</param>
	''' <param name="companyCode">The company code.</param>
    ''' <returns>True if the init has successfull passed, false on error.</returns>
    Public Function InitFromWebService(ByVal DSN As String, ByVal companyCode As String) As Boolean
		Static isInit As Boolean
		Dim Found As Boolean
		Dim BStr As New GBString
		Dim BStr1 As New GBString
		Dim BFile As New GBasicFile
		Dim MyDsn As New GBasic.GDsn

		If isInit Then
			Return True
		End If

		' A Nothing or empty DSN argument falls back to the name "DallaBex".
		If String.IsNullOrEmpty(DSN) Then
			_DSN = "DallaBex"
		Else
			_DSN = DSN
		End If

        [Error] = UpgradeSupport.GBasicGBGlobal_definst.GB.Error

        ' Unlike Init, this path does not call InitBase, so DallaBex.ini is not read and Config
        ' keeps its pathless instance.
        If Not UpgradeSupport.GBasicGBGlobal_definst.GB.InitFromWebService() Then Return False

        ' Inside this function DSN names the parameter, not the DSN property. This lookup uses
        ' _DSN, the same name ConnectDB reads through the property.
        Found = MyDsn.Find(_DSN, GBasic.GDeclaration.EDBDriverType.EDBSQLServer)
        ' The DSN must exist as a SQL Server DSN with a server name. Otherwise no connection is
        ' attempted and False is returned.
        If String.IsNullOrEmpty(MyDsn.SQLServer) Then Found = False

        If Found Then
            'copy the db sqlserver
            Found = ConnectDB()
        End If

        ' CConfig is loaded for the given company only once the connection is up, and InitOk is
        ' raised only when every step has succeeded.
        If Found And IsConnected Then
            Found = CConfig.Find(New GBasic.GBString(companyCode))
        End If

        If Found Then
            GGlobal.InitOk = True
        End If
        Return Found
    End Function
    ''' <summary>
    ''' Full initialization for desktop callers. It runs only while GGlobal.InitOk is False and
    ''' otherwise returns True at once. Order: base and ini, optional query library, message
    ''' database, main connection, cash-desk configuration and last codes, local database, photo
    ''' path, then criteria and currency copies. InitOk becomes True only when Result survives to
    ''' the end.
    ''' </summary>
    Public Function Init(ByRef initByQuery As Boolean, ByRef CallingExe As String) As Boolean
        Dim Found As Boolean
        Dim BStr As New GBString
        Dim BStr1 As New GBString
        Dim BFile As New GBasicFile
        Dim MyDsn As New GBasic.GDsn
        Dim DBaseType As GBasic.GDeclaration.EDBDriverType
        Dim Result As Boolean = True

        If Not GGlobal.InitOk Then

            mvarCallingExe = CallingExe

            ByQuery = initByQuery

            ' An InitBase failure is reported and stops Init before anything else runs.
            If Not InitBase() Then
                UpgradeSupport.GBasicGBGlobal_definst.GB.ErrorInitMessage(UpgradeSupport.GBasicGBGlobal_definst.GB.Error.ToString, Me.GetType.Name, System.Reflection.MethodBase.GetCurrentMethod.Name, "")
                Return False
            End If

            If initByQuery Then
                Result = UpgradeSupport.GGQueryGGQGlobal_definst.GGQ.Init()
            Else
                Result = True
            End If
            If Result Then
                ' Get message in correct language
                Result = Config.ReadString("Database", "Message", "", MDataBaseName, False)
                ' The message database name read from the ini is taken as relative to G7Path.
                MDataBaseName = UpgradeSupport.GBasicGBGlobal_definst.GB.ConcatDirectoryFile(UpgradeSupport.GBasicGBGlobal_definst.GB.G7Path, MDataBaseName)
                If Not Result Then UpgradeSupport.GBasicGBGlobal_definst.GB.ErrorInitMessage(GGBasic.MessageForInit(GGBasic.EInitMessages.EIMCannotInitFromIniFile) & " " & "DallaBex.ini", Me.GetType.Name, System.Reflection.MethodBase.GetCurrentMethod.Name, "")

                If Result Then
                    Result = MMessage.Init(MDataBaseName)
                    If Not Result Then UpgradeSupport.GBasicGBGlobal_definst.GB.ErrorInitMessage(GGBasic.MessageForInit(GGBasic.EInitMessages.EIMessage) & " " & "DallaBex", Me.GetType.Name, System.Reflection.MethodBase.GetCurrentMethod.Name, "")
                End If
                If Result Then
                    ' The server name that Name returns comes from this message resource and is
                    ' shared by all instances.
                    _serverName = Me.MMessage.FindMessage(EGGCDomain.EGGCGDallaBex, EGDallaBex.ERessourceName)
                End If
            End If

            If Result Then
                ' DSN here is the property, filled by InitBase from the ini or the site profile.
                Result = MyDsn.Find(DSN, GBasic.GDeclaration.EDBDriverType.EDDriverADOAccess)
                If Not Result Then
                    ' A missing DSN is created as Access on GPath\DB\DallaBex.MDB.
                    MyDsn.InitAccess(DSN, UpgradeSupport.GBasicGBGlobal_definst.GB.ConcatDirectoryFile(UpgradeSupport.GBasicGBGlobal_definst.GB.GPath, "DB\DallaBex.MDB"))
                    Result = MyDsn.AddNew(False)
                End If

                ' Connect to the database
                If Result Then
                    Result = ConnectDB()
                End If
                ' A failed connection is reported, but Result is set back to True, so Init carries
                ' on disconnected. The later steps that need the database test IsConnected and are
                ' skipped.
                If Not Result Then
                    If Not Result Then UpgradeSupport.GBasicGBGlobal_definst.GB.ErrorInitMessage(GGBasic.MessageForInit(GGBasic.EInitMessages.EIMCannotInitFromIniFile) & " " & "DallaBex", Me.GetType.Name, System.Reflection.MethodBase.GetCurrentMethod.Name, "")
                    Result = True
                End If
            End If

            ' Check if cashdesk parameters are already fullfill
            If Result And IsConnected Then
                ' Result depends on FindLastCode and the schema checks, not on whether CConfig
                ' found a row.
                Found = CConfig.Find()
                Result = FindLastCode()
                ' Order and payment-order tables of an older database get their contract columns.
                If Result Then Result = GGlobal.MOrder.IsDBUpToDate() AndAlso GGlobal.MPaymentOrder.IsDBUpToDate()
            End If

            If Result Then

                '=======================================
                ' Local database checkout
                '=======================================

                Found = MyDsn.Find(LocalDSN, DBaseType)
                If Not Found Then
                    ' A missing local DSN is created as Access on GLocalPath\LocalDB\DallaBex.MDB,
                    ' the file MakeLocalDB fills.
                    MyDsn.InitAccess(LocalDSN, UpgradeSupport.GBasicGBGlobal_definst.GB.ConcatDirectoryFile(UpgradeSupport.GBasicGBGlobal_definst.GB.GLocalPath, "LocalDB\DallaBex.MDB"))
                    Found = MyDsn.AddNew(False)
                End If

                ' If data base is external ==> activate self remote db
                If Not IsLocalDB() And IsConnected Then
                    ' In server mode with a connection, the local Access file is copied again from
                    ' the template on each full Init. The outcome goes into Found and does not
                    ' stop Init.
                    Found = MCommuteDB.MakeLocalDB()
                End If
            End If

            ' The photo path is set outside the IsConnected test, so it is also set when Init
            ' carries on disconnected.
            If Result Then SetGClientPhotoPath()
            If IsConnected Then
                ' Initialization of GData Ref Criteria and Limit
                If Result Then
                    Result = GGlobal.MRefCriteria.InitRefCriteria()
                    If Not Result Then UpgradeSupport.GBasicGBGlobal_definst.GB.ErrorInitMessage("Error during Criteria copy", Me.GetType.Name, System.Reflection.MethodBase.GetCurrentMethod.Name, "")
                End If

                ' Currency copy for the company
                If Result And UpgradeSupport.GDataGDGlobal_definst.GD.CompanyCode.Value <> "" Then
                    ' The currency copy runs only when GData already knows a company code.
                    Result = CopyCurrency()
                    ' A currency copy failure is logged to DallaBex.log and leaves InitOk False,
                    ' so a later Init runs again.
                    If Not Result Then
                        Dim LogFile As New GLogFile
                        LogFile.Init("DallaBex.log")
                        LogFile.Log(UpgradeSupport.GBasicGBGlobal_definst.GB.Error.ToString, False, True)
                        LogFile.CloseLog()
                        UpgradeSupport.GBasicGBGlobal_definst.GB.ErrorInitMessage("Error during currency copy", Me.GetType.Name, System.Reflection.MethodBase.GetCurrentMethod.Name, "")
                    End If
                End If
            End If
            If Result Then
                GGlobal.InitOk = True
            End If
        End If

		Return Result

	End Function

	''' <summary>
	''' Without a connection argument, the search runs on MDB.
	''' </summary>
	Public Function FindLastClientCodeInDB(ByVal CashDeskCode As GBasic.GBString, ByRef LastCode As Integer) As Boolean
		Return FindLastClientCodeInDB(CashDeskCode, LastCode, MDB)
	End Function

	''' <summary>
	''' Finds the highest client code matching the cash-desk LIKE pattern and returns its number
	''' after the two-character prefix; LastCode is 0 when nothing matches. The query runs straight
	''' on MyMDB, so no disconnect check applies.
	''' </summary>
	Public Function FindLastClientCodeInDB(ByVal CashDeskCode As GBasic.GBString, ByRef LastCode As Integer, ByVal MyMDB As GBasic.GMDB) As Boolean

		Dim SQLStr As String
		Dim RS As GMDBResultSet = Nothing
		Dim NBR As Integer
		Dim Result As Boolean

		LastCode = 0

		' Chercher le dernier Code Client
		SQLStr = "SELECT MAX(Code) AS CCode"
		SQLStr = SQLStr & " FROM Client"
		SQLStr = SQLStr & " WHERE Code LIKE " & CashDeskCode.TranslateLikeCriteria(True)
		Result = MyMDB.ExecuteQueryWithResult(SQLStr, RS, NBR)
		If Result Then
			If NBR = 1 And Not IsDBNull(RS.rdoColumns("CCode").Value) Then
				' Mid from position 3 drops the prefix: "010000041" becomes "0000041", converted
				' implicitly to 41, so the remainder must be numeric.
				LastCode = Mid(RS.rdoColumns("CCode").Value, 3)
			End If
			RS.Close()
		End If

		Return Result

	End Function
    ''' <summary>
    ''' Takes the highest order code under this cash desk across the archive, cancel, current and
    ''' edit tables. Each call resets its own code to 0 first, but only the last call's success,
    ''' that of the edit table, is returned. Example: 12, 0, 15 and 9 give 15.
    ''' </summary>
    Public Function FindLastOrderCodeInDB(ByVal CashDeskCode As GBasic.GBString, ByRef LastCode As Long) As Boolean
        Dim ArchiveCode As Long = 0
        Dim CancelCode As Long = 0
        Dim CurrentCode As Long = 0
        Dim EditCode As Long = 0
        Dim Result As Boolean

        Result = FindLastOrderCodeInDB(CashDeskCode, GDeclaration.EOrderWorkTable.EOWTArchive, ArchiveCode)
        Result = FindLastOrderCodeInDB(CashDeskCode, GDeclaration.EOrderWorkTable.EOWTCancel, CancelCode)
        Result = FindLastOrderCodeInDB(CashDeskCode, GDeclaration.EOrderWorkTable.EOWTCurrent, CurrentCode)
        Result = FindLastOrderCodeInDB(CashDeskCode, GDeclaration.EOrderWorkTable.EOWTEdit, EditCode)

        LastCode = FindMaxCode(ArchiveCode, CancelCode, CurrentCode, EditCode)
        Return Result
    End Function

    ''' <summary>
    ''' Single-table version: MAX(Code) of the chosen order work table, trimmed before the prefix is
    ''' cut.
    ''' </summary>
    Public Function FindLastOrderCodeInDB(ByVal CashDeskCode As GBasic.GBString, ByVal WorkTable As GDeclaration.EOrderWorkTable, ByRef LastCode As Long) As Boolean

        Dim SQLStr As String
        Dim RS As GMDBResultSet = Nothing
        Dim NBR As Integer
        Dim Result As Boolean

        LastCode = 0

        ' Chercher le dernier Code Order
        SQLStr = "SELECT MAX(Code) AS CCode"
        SQLStr = SQLStr & " FROM " & GGlobal.MOrder.GetTableName(WorkTable)
        SQLStr = SQLStr & " WHERE Code LIKE " & CashDeskCode.TranslateLikeCriteria(True)

        Result = ExecuteQueryWithResult(SQLStr, RS, NBR)
        If Result Then
            If NBR = 1 And Not IsDBNull(RS.rdoColumns("CCode").Value) Then
                LastCode = Mid(Trim(RS.rdoColumns("CCode").Value), 3)
            End If
            RS.Close()
        End If

        FindLastOrderCodeInDB = Result

    End Function

    ''' <summary>
    ''' Payment-order counterpart over the archive, cancel, current and encash tables. The returned
    ''' success is that of the encash table.
    ''' </summary>
    Public Function FindLastPaymentOrderCodeInDB(ByVal CashDeskCode As GBasic.GBString, ByRef LastCode As Long) As Boolean

        Dim ArchiveCode As Long = 0
        Dim CancelCode As Long = 0
        Dim CurrentCode As Long = 0
        Dim EncashCode As Long = 0
        Dim Result As Boolean

        Result = FindLastPaymentOrderCodeInDB(CashDeskCode, GDeclaration.EPaymentOrderWorkTable.EPOWTArchive, ArchiveCode)
        Result = FindLastPaymentOrderCodeInDB(CashDeskCode, GDeclaration.EPaymentOrderWorkTable.EPOWTCancel, CancelCode)
        Result = FindLastPaymentOrderCodeInDB(CashDeskCode, GDeclaration.EPaymentOrderWorkTable.EPOWTCurrent, CurrentCode)
        Result = FindLastPaymentOrderCodeInDB(CashDeskCode, GDeclaration.EPaymentOrderWorkTable.EPOWTEncash, EncashCode)

        LastCode = FindMaxCode(ArchiveCode, CancelCode, CurrentCode, EncashCode)
        Return Result
    End Function

    Public Function FindLastPaymentOrderCodeInDB(ByVal CashDeskCode As GBasic.GBString, ByVal WorkTable As GDeclaration.EPaymentOrderWorkTable, ByRef LastCode As Long) As Boolean

        Dim SQLStr As String
        Dim RS As GMDBResultSet = Nothing
        Dim NBR As Integer
        Dim Result As Boolean

        LastCode = 0

        ' Chercher le dernier Code PayOrder
        SQLStr = "SELECT MAX(Code) AS CCode"
        SQLStr = SQLStr & " FROM " & GGlobal.MPaymentOrder.GetTableName(WorkTable)
        SQLStr = SQLStr & " WHERE Code LIKE " & CashDeskCode.TranslateLikeCriteria(True)

        Result = ExecuteQueryWithResult(SQLStr, RS, NBR)
        If Result Then
            If NBR = 1 And Not IsDBNull(RS.rdoColumns("CCode").Value) Then
                LastCode = Mid(Trim(RS.rdoColumns("CCode").Value), 3)
            End If
            RS.Close()
        End If

        FindLastPaymentOrderCodeInDB = Result

    End Function

    ''' <summary>
    ''' Same steps on the Family table.
    ''' </summary>
    Public Function FindLastFamilyCodeInDB(ByVal CashDeskCode As GBasic.GBString, ByRef LastCode As Integer) As Boolean

        Dim SQLStr As String
        Dim RS As GMDBResultSet = Nothing
        Dim nbr As Integer
        Dim Result As Boolean

        LastCode = 0

        SQLStr = "SELECT MAX(Code) AS CCode"
        SQLStr = SQLStr & " FROM Family"
        SQLStr = SQLStr & " WHERE Code LIKE " & CashDeskCode.TranslateLikeCriteria(True)

        Result = ExecuteQueryWithResult(SQLStr, RS, nbr)
        If Result Then
            If nbr = 1 And Not IsDBNull(RS.rdoColumns("CCode").Value) Then
                LastCode = Mid(Trim(RS.rdoColumns("CCode").Value), 3)
            End If
            RS.Close()
        End If

        Return Result

    End Function

    ''' <summary>
    ''' Called by Init. It finds this cash desk's code through the lock key, then sets the four
    ''' last-code fields from the database. For clients, orders and payment orders it keeps the
    ''' larger of the database value and the ini Parameter key. Each step overwrites Result, which
    ''' ends as the outcome of the last ini read.
    ''' </summary>
    Private Function FindLastCode() As Boolean

        Dim SQLStr As String
        Dim RS As GMDBResultSet = Nothing
        Dim OClientCode, POrderCode, OOrderCancelCode, OOrderArchivCode As Double
        Dim NBR, LastClient, LastOrder As Integer
        Dim Key As New GBString
        Dim Result As Boolean

        ' Recherche du dernier code caisse
        Result = UpgradeSupport.GBasicGBGlobal_definst.GB.LockKey(Key)
        ' The CashDesk row whose Lockkey matches the key from GB.LockKey gives the code. When no
        ' row matches, CashDeskCode keeps its previous value, and the LIKE filters below use it.
        If Result Then
            SQLStr = "SELECT Code FROM CashDesk WHERE Lockkey" & Key.VBtoSQLEgal
            Result = UpgradeSupport.GDataGDGlobal_definst.GD.ExecuteQueryWithResult(SQLStr, RS, NBR)
        End If

        If Result And NBR > 0 Then
            CashDeskCode.Value = Trim(RS.rdoColumns("Code").Value)
        End If
        If Not RS Is Nothing Then RS.Close()

        ' Chercher le dernier Code Famille
        SQLStr = "SELECT MAX(Code) AS FCode FROM Family"
        SQLStr = SQLStr & " WHERE Code LIKE " & CashDeskCode.TranslateLikeCriteria(True)
        Result = ExecuteQueryWithResult(SQLStr, RS, NBR)
        If Result And NBR > 0 Then
            If Not IsDBNull(RS.rdoColumns("FCode").Value) Then
				' Family codes take only the database maximum; the ini key is not consulted.
				_LastFamilyCode = Mid(RS.rdoColumns("FCode").Value, 3)
			End If
		End If
		If Not RS Is Nothing Then RS.Close()

		' Chercher le dernier Code Client
		OClientCode = 0 : POrderCode = 0 : OOrderCancelCode = 0 : OOrderArchivCode = 0
		SQLStr = "SELECT MAX(Code) AS CCode FROM Client"
		SQLStr = SQLStr & " WHERE Code LIKE " & CashDeskCode.TranslateLikeCriteria(True)
		Result = ExecuteQueryWithResult(SQLStr, RS, NBR)
		If Result And NBR > 0 Then
			If Not IsDBNull(RS.rdoColumns("CCode").Value) Then
				OClientCode = Mid(RS.rdoColumns("CCode").Value, 3)
			End If
		End If
		' Example: a database maximum of 40 and an ini LastClientCode of 45 give 45, so a code
		' handed out earlier is not handed out again.
		Result = Config.ReadLong("parameter", "LastClientCode", 0, LastClient)
		POrderCode = LastClient
		_LastClientCode = IIf(OClientCode >= POrderCode, OClientCode, POrderCode)
		If Not RS Is Nothing Then RS.Close()

		' Chercher le dernier Code Order
		OClientCode = 0 : POrderCode = 0 : OOrderCancelCode = 0 : OOrderArchivCode = 0
		SQLStr = "SELECT MAX(Code) AS OCode FROM CurrentOrder"
		SQLStr = SQLStr & " WHERE Code LIKE " & CashDeskCode.TranslateLikeCriteria(True)
		Result = ExecuteQueryWithResult(SQLStr, RS, NBR)
		If Result And NBR > 0 Then
			If Not IsDBNull(RS.rdoColumns("OCode").Value) Then
				OClientCode = Mid(RS.rdoColumns("OCode").Value, 3)
			End If
		End If
		If Not RS Is Nothing Then RS.Close()
		SQLStr = "SELECT MAX(Code) AS OCode FROM EditOrder"
		SQLStr = SQLStr & " WHERE Code LIKE " & CashDeskCode.TranslateLikeCriteria(True)
		Result = ExecuteQueryWithResult(SQLStr, RS, NBR)
		If Result And NBR > 0 Then
			If Not IsDBNull(RS.rdoColumns("OCode").Value) Then
				POrderCode = Mid(RS.rdoColumns("OCode").Value, 3)
			End If
		End If
		If Not RS Is Nothing Then RS.Close()
		SQLStr = "SELECT MAX(Code) AS OCode FROM CancelOrder"
		SQLStr = SQLStr & " WHERE Code LIKE " & CashDeskCode.TranslateLikeCriteria(True)
		Result = ExecuteQueryWithResult(SQLStr, RS, NBR)
		If Result And NBR > 0 Then
			If Not IsDBNull(RS.rdoColumns("OCode").Value) Then
				OOrderCancelCode = Mid(RS.rdoColumns("OCode").Value, 3)
			End If
		End If
		If Not RS Is Nothing Then RS.Close()
		SQLStr = "SELECT MAX(Code) AS OCode FROM ArchiveOrder"
		SQLStr = SQLStr & " WHERE Code LIKE " & CashDeskCode.TranslateLikeCriteria(True)
		Result = ExecuteQueryWithResult(SQLStr, RS, NBR)
		If Result And NBR > 0 Then
			If Not IsDBNull(RS.rdoColumns("OCode").Value) Then
				OOrderArchivCode = Mid(RS.rdoColumns("OCode").Value, 3)
			End If
		End If
		' The order maximum combines CurrentOrder, EditOrder, CancelOrder and ArchiveOrder. The
		' four variables are reused from the client step and reset to 0 before each group.
		_LastOrderCode = FindMaxCode(OClientCode, POrderCode, OOrderCancelCode, OOrderArchivCode)
		Result = Config.ReadLong("parameter", "LastOrderCode", 0, LastOrder)
		OClientCode = LastOrder
		_LastOrderCode = IIf(OClientCode >= _LastOrderCode, OClientCode, _LastOrderCode)
		If Not RS Is Nothing Then RS.Close()

		' Chercher le dernier Code PayOrder
		OClientCode = 0 : POrderCode = 0 : OOrderCancelCode = 0 : OOrderArchivCode = 0
		SQLStr = "SELECT MAX(Code) AS PCode FROM CurrentPaymentOrder"
		SQLStr = SQLStr & " WHERE Code LIKE " & CashDeskCode.TranslateLikeCriteria(True)
		Result = ExecuteQueryWithResult(SQLStr, RS, NBR)
		If Result And NBR > 0 Then
			If Not IsDBNull(RS.rdoColumns("PCode").Value) Then
				OClientCode = Mid(RS.rdoColumns("PCode").Value, 3)
			End If
		End If
		If Not RS Is Nothing Then RS.Close()
		SQLStr = "SELECT MAX(Code) AS PCode FROM EncashPaymentOrder"
		SQLStr = SQLStr & " WHERE Code LIKE " & CashDeskCode.TranslateLikeCriteria(True)
		Result = ExecuteQueryWithResult(SQLStr, RS, NBR)
		If Result And NBR > 0 Then
			If Not IsDBNull(RS.rdoColumns("PCode").Value) Then
				POrderCode = Mid(RS.rdoColumns("PCode").Value, 3)
			End If
		End If
		If Not RS Is Nothing Then RS.Close()
		SQLStr = "SELECT MAX(Code) AS PCode FROM CancelPaymentOrder"
		SQLStr = SQLStr & " WHERE Code LIKE " & CashDeskCode.TranslateLikeCriteria(True)
		Result = ExecuteQueryWithResult(SQLStr, RS, NBR)
		If Result And NBR > 0 Then
			If Not IsDBNull(RS.rdoColumns("PCode").Value) Then
				OOrderCancelCode = Mid(RS.rdoColumns("PCode").Value, 3)
			End If
		End If
		If Not RS Is Nothing Then RS.Close()
		SQLStr = "SELECT MAX(Code) AS PCode FROM ArchivePaymentOrder"
		SQLStr = SQLStr & " WHERE Code LIKE " & CashDeskCode.TranslateLikeCriteria(True)
		Result = ExecuteQueryWithResult(SQLStr, RS, NBR)
		If Result And NBR > 0 Then
			If Not IsDBNull(RS.rdoColumns("PCode").Value) Then
				OOrderArchivCode = Mid(RS.rdoColumns("PCode").Value, 3)
			End If
		End If
		_LastPayOrderCode = FindMaxCode(OClientCode, POrderCode, OOrderCancelCode, OOrderArchivCode)
		' LastOrder is reused for the payment-order key, and this read's outcome becomes the
		' function's result.
		Result = Config.ReadLong("parameter", "LastPayOrderCode", 0, LastOrder)
		OClientCode = LastOrder
		_LastPayOrderCode = IIf(OClientCode >= _LastPayOrderCode, OClientCode, _LastPayOrderCode)

		' The critical error is raised only when a cash-desk code is known and the last ini read
		' failed.
		If CashDeskCode.Value <> "" Then
			If Not Result Then GGlobal.GGCI.Error.Init(MMessage, EGGCDomain.EGGCGDallaBex, EGDallaBex.EFindLastCode, GBasic.GDeclaration.EErrorLevel.Critical, "GDallaBex", "FindLastCode", "", "", 0, "")
		End If
        If Not RS Is Nothing Then RS.Close()

        Return Result

    End Function
    ''' <summary>
    ''' Returns the largest of the four values; they are passed by reference but not changed.
    ''' </summary>
    Private Function FindMaxCode(ByRef MaxCode1 As Double, ByRef MaxCode2 As Double, ByRef MaxCode3 As Double, ByRef MaxCode4 As Double) As Double
        Return Math.Max(MaxCode1, Math.Max(MaxCode2, Math.Max(MaxCode3, MaxCode4)))
    End Function

    ''' <summary>
    ''' Splits at the first comma: "A,B,C" gives "A" and "B,C". Without a comma, val1 and val2 keep
    ''' whatever they held.
    ''' </summary>
    Public Sub separeVal(ByRef Val_Renamed As String, ByRef val1 As String, ByRef val2 As String)
        Dim commaPosition As Integer

        commaPosition = InStr(Val_Renamed, ",")
        If commaPosition > 0 Then
            val1 = Mid(Val_Renamed, 1, commaPosition - 1)
            val2 = Mid(Val_Renamed, commaPosition + 1, Len(Val_Renamed))
        End If
    End Sub

    ''' <summary>
    ''' Runs from New. It creates Config and the message object, and puts a fresh manager of each
    ''' kind into GGlobal, so building another GDallaBex replaces the managers that every existing
    ''' instance reaches through GGlobal.
    ''' </summary>
    Private Sub Class_Initialize_Renamed()
        Config = New GBasic.GConfig
        GGlobal.MMessage = New GMMessage
        MMessage = GGlobal.MMessage
        GGlobal.MClient = New GMClient
        GGlobal.MSaleClient = New GMSaleClient
        GGlobal.MPaymentClient = New GMPaymentClient
        UserCode = New GBString
        CashDeskCode = New GBString
        CompanyCode = New GBString
        CDMCode = New GBString
        CConfig = New GCConfig
        Client = Nothing
        Order = Nothing
        Family = Nothing
        PayOrder = Nothing
        GGlobal.MOrder = New GMOrder
        GGlobal.MPaymentOrder = New GMPaymentOrder
		GGlobal.MSOOrder = New GMSOOrder
		GGlobal.MSMIOrder = New GMSMIOrder
		GGlobal.MFamily = New GMFamily
        GGlobal.MRefCriteria = New GMRefCriteria

		GGlobal.MLimit = New GMLimit
		GGlobal.MLimitCriteria = New GMLimitCriteria
	End Sub

	Public Sub New()
		Class_Initialize_Renamed()
	End Sub

	''' <summary>
	''' Active DSN name. ConnectDB and GetDSN use it, and GMCommuteDB changes it through _DSN.
	''' </summary>
	Public ReadOnly Property DSN() As String Implements GBasic.IDatabaseConfigurator.DSN
		Get
			Return _DSN
		End Get
	End Property

    ''' <summary>
    ''' Falls back to the Access driver type while no connection exists, so SQL built before
    ''' ConnectDB is formatted for Access.
    ''' </summary>
    Public ReadOnly Property BaseType() As GBasic.GDeclaration.EDBDriverType Implements GBasic.IDatabaseConfigurator.BaseType
        Get
            If Not MDB Is Nothing Then
                Return MDB.BaseType
            End If
            Return GBasic.GDeclaration.EDBDriverType.EDDriverADOAccess
        End Get
    End Property

	''' <summary>
	''' Without a connection, the query is returned unchanged.
	''' </summary>
	Public Function MakeQueryUnicode(query As String) As String Implements GBasic.IDatabaseConfigurator.MakeQueryUnicode
		If Not MDB Is Nothing Then
			Return MDB.MakeQueryUnicode(query)
		End If
		Return query
	End Function

	Public Function ConnectDB() As Boolean Implements GBasic.IServerManager.ConnectDB
		' A new GMDB is made on every call, and any previous one is disposed here. Reconnect
		' disposes it first through DisconnectDB.
		If Not MDB Is Nothing Then MDB.Dispose()
		' The new GMDB becomes current before its Init is tried, so after a failed connect MDB
		' holds that object and IsConnected is False.
		MDB = New GBasic.GMDB()

		ConnectDB = MDB.Init(DSN, GBasic.GDeclaration.EDBJob.EDBJClient, True, False)
		Me._isConnectedWithEvt = ConnectDB
	End Function

	''' <summary>
	''' Initializes a caller's GMDB on the same DSN; it does not touch MDB or the connected flag.
	''' </summary>
	Public Function ConnectDB(ByVal MyMDB As GMDB) As Boolean
		ConnectDB = MyMDB.Init(DSN, GBasic.GDeclaration.EDBJob.EDBJClient, True, False)
	End Function

	''' <summary>
	''' With MDB cleared, BaseType falls back to Access and MakeQueryUnicode passes queries through,
	''' until the next ConnectDB.
	''' </summary>
	Public Sub DisconnectDB() Implements GBasic.IServerManager.DisconnectDB
		If Not MDB Is Nothing Then
			MDB.Dispose()
			MDB = Nothing
		End If
		Me._isConnectedWithEvt = False
	End Sub

	''' <summary>
	''' Shared across instances; Init fills it from the message database.
	''' </summary>
	Private Shared _serverName As String = String.Empty

    ''' <summary>
    ''' Raised by the _isConnectedWithEvt setter, and only when the flag actually changes.
    ''' </summary>
    Public Event ServerStatusChanged()

    Private __isConnected As Boolean = False

    ''' <summary>
    ''' Reflects the last connect, disconnect, wrapper failure with error 10, or TestConnection with
    ''' UpdateStatus; the server is not probed here.
    ''' </summary>
    Public ReadOnly Property IsConnected() As Boolean Implements GBasic.IServerManager.IsConnected
        Get
            Return Me._isConnectedWithEvt
        End Get
    End Property

    Private Property _isConnectedWithEvt() As Boolean
        Get
            Return Me.__isConnected
        End Get
        Set(ByVal value As Boolean)
            ' Setting the same value again raises nothing, so several wrapper failures in a row
            ' notify only once.
            If value <> Me.__isConnected Then
                Me.__isConnected = value
                RaiseEvent ServerStatusChanged()
            End If
        End Set
    End Property

    Public ReadOnly Property Name() As String Implements GBasic.IServerManager.Name
        Get
            Return _serverName
        End Get
    End Property

    ''' <summary>
    ''' Disposes the current connection before opening a new one on DSN.
    ''' </summary>
    Public Function Reconnect() As Boolean Implements GBasic.IServerManager.Reconnect
        Me.DisconnectDB()
        Return Me.ConnectDB()
    End Function

    ''' <summary>
    ''' Checks that this instance has an MDB, but then tests the connection of GGlobal.GGCI. With
    ''' UpdateStatus True, the result is stored in the flag, raising ServerStatusChanged if it
    ''' changed. No MDB gives False.
    ''' </summary>
    Public Function TestConnection(ByVal UpdateStatus As Boolean) As Boolean
        Dim connectionOK As Boolean = False
        If Not MDB Is Nothing Then
            connectionOK = GGlobal.GGCI.MDB.TestConnection()
        End If
        If UpdateStatus Then
            Me._isConnectedWithEvt = connectionOK
        End If
        Return connectionOK
    End Function

    Public ReadOnly Property JobType() As GBasic.GDeclaration.EDBJob Implements GBasic.IServerManager.JobType
        Get
            Return GBasic.GDeclaration.EDBJob.EDBJClient
        End Get
    End Property

    ''' <summary>
    ''' Runs InitBase first, so the DSN name from the ini or profile is known even before Init.
    ''' Returns Nothing if that fails.
    ''' </summary>
    Public Function GetDSN(ByVal CompanyCode As String) As GBasic.GDsn Implements GBasic.IDatabaseConfigurator.GetDSN
        If Not Me.InitBase Then
            Return Nothing
        End If
        Return GBasic.GDsn.GetDSN(Me.DSN)
    End Function

    ''' <summary>
    ''' Fixed script file names reported through IDatabaseConfigurator.
    ''' </summary>
    Public ReadOnly Property DataTransfertScriptName() As String Implements GBasic.IDatabaseConfigurator.DataTransfertScriptName
		Get
			Return "CDallaBex.G7"
		End Get
	End Property

	Public ReadOnly Property ScriptName() As String Implements GBasic.IDatabaseConfigurator.ScriptName
		Get
			Return "CDallaBex.JPA"
		End Get
	End Property

	Public ReadOnly Property SQLServerDBName(ByVal CompanyCode As String) As String Implements GBasic.IDatabaseConfigurator.SQLServerDBName
		Get
			' Always "DallaBex": neither company nor season changes the database name.
			Return Me.SQLServerDBName
		End Get
	End Property

    ''' <summary>
    ''' Company and season are ignored; the file name is "DallaBex", the same as the database name.
    ''' </summary>
    Public ReadOnly Property SQLServerFileName(ByVal CompanyCode As String, ByVal SeasonCode As String) As String Implements GBasic.IDatabaseConfigurator.SQLServerFileName
        Get
            Return Me.SQLServerDBName
        End Get
    End Property

    Private ReadOnly Property SQLServerDBName() As String
        Get
            Return "DallaBex"
        End Get
    End Property

#Region "Photo Management"

    ''' <summary>
    ''' Always True. PhotoPath gets and sets _normalPhotoPath, not the path that SetGClientPhotoPath
    ''' makes current.
    ''' </summary>
    Public ReadOnly Property HasPhotoPath() As Boolean Implements GBasic.IPhotoPath.HasPhotoPath
        Get
            Return True
        End Get
    End Property

    Public Property PhotoPath() As String Implements GBasic.IPhotoPath.PhotoPath
        Get
            Return _normalPhotoPath
        End Get
        Set(ByVal value As String)
            _normalPhotoPath = value
        End Set
    End Property

#End Region

#End Region

#Region "Pad Management"

    ''' <summary>
    ''' The pad methods forward filters, sort directions and paging to the client, order and family
    ''' managers, which fill table and report counts through the ByRef arguments.
    ''' </summary>
    Public Function UpdateClientsPadTable(ByVal companyCode As GBasic.GBString, _
                                          ByVal filtersFromString As Dictionary(Of String, GBasic.GBString), _
                                          ByVal filtersFromInfoList As Dictionary(Of String, GBasic.GBString), _
                                          ByVal filtersFromTimePeriod As Dictionary(Of String, GBasic.GBTimePeriod), _
                                          ByVal sortDirections As Dictionary(Of String, GBasic.GDeclaration.ESortDirection), _
                                          ByVal currentPageNumber As Integer, _
                                          ByRef table As DataTable, _
                                          ByRef filteredObjectsNumber As Integer, _
                                          ByVal familyCodeAndCompany As GBasic.GCodeAndCompany, _
                                          ByVal isMilesAccountLimitation As Boolean) As Boolean
        Return GGlobal.MClient.UpdateObjectsPadTable(companyCode, _
                                                     filtersFromString, _
                                                     filtersFromInfoList, _
                                                     filtersFromTimePeriod, _
                                                     sortDirections, _
                                                     currentPageNumber, _
                                                     table, _
                                                     filteredObjectsNumber, _
                                                     familyCodeAndCompany, _
                                                     isMilesAccountLimitation)
    End Function

    Public Function GetTotalClientsNumber(ByVal companyCode As GBasic.GBString, _
                                          ByVal familyCodeAndCompany As GBasic.GCodeAndCompany, _
                                          ByVal isMilesAccountLimitation As Boolean) As Integer
        Return GGlobal.MClient.GetTotalObjectsNumber(companyCode, _
                                                     familyCodeAndCompany, _
                                                     isMilesAccountLimitation)
    End Function

    Public Function GetClientsPadPage(ByVal companyCode As GBasic.GBString, _
                                      ByVal filtersFromString As Dictionary(Of String, GBasic.GBString), _
                                      ByVal filtersFromInfoList As Dictionary(Of String, GBasic.GBString), _
                                      ByVal filtersFromTimePeriod As Dictionary(Of String, GBasic.GBTimePeriod), _
                                      ByVal sortDirections As Dictionary(Of String, GBasic.GDeclaration.ESortDirection), _
                                      ByVal familyCodeAndCompany As GBasic.GCodeAndCompany, _
                                      ByVal isMilesAccountLimitation As Boolean, _
                                      ByVal id As String) As Integer
        Return GGlobal.MClient.GetObjectsPadPage(companyCode, _
                                                 filtersFromString, _
                                                 filtersFromInfoList, _
                                                 filtersFromTimePeriod, _
                                                 sortDirections, _
                                                 familyCodeAndCompany, _
                                                 isMilesAccountLimitation, _
                                                 id)
    End Function

    Public Function UpdateOrdersPadTable(ByVal companyCode As GBasic.GBString, _
                                         ByVal filtersFromString As Dictionary(Of String, GBasic.GBString), _
                                         ByVal filtersFromInfoList As Dictionary(Of String, GBasic.GBString), _
                                         ByVal filtersFromTimePeriod As Dictionary(Of String, GBasic.GBTimePeriod), _
                                         ByVal sortDirections As Dictionary(Of String, GBasic.GDeclaration.ESortDirection), _
                                         ByVal currentPageNumber As Integer, _
                                         ByRef table As DataTable, _
                                         ByRef filteredObjectsNumber As Integer) As Boolean
        Return GGlobal.MOrder.UpdateOrdersPadTable(companyCode, _
                                                   filtersFromString, _
                                                   filtersFromInfoList, _
                                                   filtersFromTimePeriod, _
                                                   sortDirections, _
                                                   currentPageNumber, _
                                                   table, _
                                                   filteredObjectsNumber)
    End Function
    Public Function GetTotalOrdersNumber(ByVal companyCode As GBasic.GBString) As Integer
        Return GGlobal.MOrder.GetTotalObjectsNumber(companyCode)
    End Function
    Public Function GetOrdersPadPage(ByVal companyCode As GBasic.GBString, _
                                     ByVal filtersFromString As Dictionary(Of String, GBasic.GBString), _
                                     ByVal filtersFromInfoList As Dictionary(Of String, GBasic.GBString), _
                                     ByVal filtersFromTimePeriod As Dictionary(Of String, GBasic.GBTimePeriod), _
                                     ByVal sortDirections As Dictionary(Of String, GBasic.GDeclaration.ESortDirection), _
                                     ByVal id As String) As Integer
        Return GGlobal.MOrder.GetObjectsPadPage(companyCode, _
                                                 filtersFromString, _
                                                 filtersFromInfoList, _
                                                 filtersFromTimePeriod, _
                                                 sortDirections, _
                                                 id)
    End Function

	Public Function UpdateOrdersTableForB2CCustomer(ByVal companyCode As GBasic.GBString, _
													 ByVal client As GClient, _
													 ByRef table As DataTable) As Boolean
		Return GGlobal.MOrder.UpdateOrdersTableForB2CCustomer(companyCode, _
													   client, _
																  table)
	End Function

	Public Function UpdateFamiliesPadTable(ByVal companyCode As GBasic.GBString, _
                                           ByVal filtersFromString As Dictionary(Of String, GBasic.GBString), _
                                           ByVal filtersFromInfoList As Dictionary(Of String, GBasic.GBString), _
                                           ByVal sortDirections As Dictionary(Of String, GBasic.GDeclaration.ESortDirection), _
                                           ByVal currentPageNumber As Integer, _
                                           ByRef table As DataTable, _
                                           ByRef filteredObjectsNumber As Integer) As Boolean
        Return GGlobal.MFamily.UpdateObjectsPadTable(companyCode, _
                                                     filtersFromString, _
                                                     filtersFromInfoList, _
                                                     sortDirections, _
                                                     currentPageNumber, _
                                                     table, _
                                                     filteredObjectsNumber)
    End Function
    Public Function GetTotalFamiliesNumber(ByVal companyCode As GBasic.GBString) As Integer
        Return GGlobal.MFamily.GetTotalObjectsNumber(companyCode)
    End Function
    Public Function GetFamiliesPadPage(ByVal companyCode As GBasic.GBString, _
                                       ByVal filtersFromString As Dictionary(Of String, GBasic.GBString), _
                                       ByVal filtersFromInfoList As Dictionary(Of String, GBasic.GBString), _
                                       ByVal sortDirections As Dictionary(Of String, GBasic.GDeclaration.ESortDirection), _
                                       ByVal id As String) As Integer
        Return GGlobal.MFamily.GetObjectsPadPage(companyCode, _
                                                   filtersFromString, _
                                                   filtersFromInfoList, _
                                                   sortDirections, _
                                                   id)
    End Function


#End Region

#Region "Order Management "

    ''' <summary>
    ''' "Produced" orders are read from the edit work table and current ones from the current table,
    ''' both matched by Ref.
    ''' </summary>
    Public Function GetProducedOrdersFromRef(ByVal CompanyCode As GBString, ByVal Ref As GBString) As System.Collections.Generic.List(Of GOrder)
        Return GGlobal.MOrder.GetAllFromRef(GDeclaration.EOrderWorkTable.EOWTEdit, CompanyCode, Ref)
    End Function

    Public Function GetCurrentOrdersFromRef(ByVal CompanyCode As GBString, ByVal Ref As GBString) As System.Collections.Generic.List(Of GOrder)
        Return GGlobal.MOrder.GetAllFromRef(GDeclaration.EOrderWorkTable.EOWTCurrent, CompanyCode, Ref)
    End Function

#End Region

#Region "Photo Management"

    ''' <summary>
    ''' Sets the photo path of GGlobal.GGCI: the local photo folder in local mode, otherwise this
    ''' instance's _normalPhotoPath. Init and both commute paths call it after the DSN changes.
    ''' </summary>
    Friend Sub SetGClientPhotoPath()
        Dim Photopath As String = ""

        If GGlobal.GGCI.IsLocalDB Then
            GGlobal.GGCI._GClientPhotoPath = MCommuteDB.GClientPhotoPathLocal
        Else
            GGlobal.GGCI._GClientPhotoPath = _normalPhotoPath
        End If

    End Sub

#End Region

#Region "Special Behavior"
    ''' <summary>
    ''' Makes sure tmpCodeLabel exists. A successful SELECT means it does; otherwise the table is
    ''' created and given a primary key on CompanyCode and Code. Returns False when creation fails.
    ''' </summary>
    Private Function Test_tmpCodeLabel() As Boolean
        Dim RS As GMDBResultSet = Nothing
        Dim nbr As Integer = 0
        Dim result As Boolean = False
        Dim query As String

        ' Any failure of this probe, not only a missing table, leads to the CREATE attempt. The
        ' probe goes through the wrapper, so error 10 also clears IsConnected.
        result = ExecuteQueryWithResultNoNbr("SELECT * FROM tmpCodeLabel", RS)
        If Not RS Is Nothing Then RS.Close() : RS = Nothing

        If result Then
            Test_tmpCodeLabel = True
            Exit Function
        End If

        ' Unicode SQL Server gets nchar/nvarchar columns and every other case, Access included,
        ' gets char/varchar. Codes hold at most 5 characters and labels 64.
        If Me.BaseType = GBasic.GDeclaration.EDBDriverType.EDBSQLServer AndAlso Me.MDB.IsSQLServerUnicode Then
            query = "CREATE TABLE tmpCodeLabel ( CompanyCode nchar(5) not null, Code nchar(5) not null, Label nvarchar(64) not null)"
        Else
            query = "CREATE TABLE tmpCodeLabel ( CompanyCode char(5) not null, Code char(5) not null, Label varchar(64) not null)"
        End If

        result = ExecuteQuery(query)
        If result Then
            query = "ALTER TABLE TmpCodeLabel ADD CONSTRAINT CodeLabel_PK PRIMARY KEY (CompanyCode,Code)"
            result = ExecuteQuery(query)
        End If
        Test_tmpCodeLabel = result

    End Function

#End Region

#Region "Recurrent Order"

    ''' <summary>
    ''' For each external reference of orders cancelled from DTA in the current table, merges all
    ''' current orders carrying that reference. MergeOrders' outcome does not reach the caller, so
    ''' this returns True even when a merge stops partway.
    ''' </summary>
    Public Function CompactOrderOfDTA(ByVal CompCode As GBasic.GBString) As Boolean
        Dim origRefs As System.Collections.Generic.List(Of GBasic.GBString)
        origRefs = GGlobal.MOrder.FindExternalRefOfCancelledOrderFromDTA(GDeclaration.EOrderWorkTable.EOWTCurrent, CompCode)

        If origRefs Is Nothing OrElse origRefs.Count = 0 Then
            Return True
        End If

        For Each oRef As GBasic.GBString In origRefs
            Dim orders As System.Collections.Generic.List(Of GOrder)
            orders = GGlobal.MOrder.GetAllFromRef(GDeclaration.EOrderWorkTable.EOWTCurrent, CompCode, oRef)

            MergeOrders(orders)
        Next

        Return True
    End Function

    ''' <summary>
    ''' Folds correction orders into their original order. The order with a positive total is the
    ''' original, and the other totals are summed into rest. If the corrections cancel the whole
    ''' original, or it has no lines, every order goes to Cancel. Otherwise each correction's lines
    ''' are applied to the original lines, the correction is cancelled, and UpdateOrigOrder rewrites
    ''' the original. Returns False when no order is positive or a line cannot be matched.
    ''' </summary>
    Private Function MergeOrders(ByVal orders As System.Collections.Generic.List(Of GOrder)) As Boolean
        Dim origOrd As GOrder = Nothing
        Dim rest As Double = 0

        If orders Is Nothing OrElse orders.Count = 0 Then
            Return True
        End If

        ' If several totals are positive, the last one wins. The earlier positive orders then go
        ' through the merge loop like corrections, although their totals were left out of rest.
        For Each ord As GOrder In orders
            If ord.TotalAmount.Value > 0 Then
                origOrd = ord
            Else
                rest = rest + ord.TotalAmount.Value
            End If
        Next

        If origOrd Is Nothing Then
            Return False
        End If

        Dim orderLines As System.Collections.Generic.List(Of GSOOrder)
        orderLines = GGlobal.MSOOrder.GetAllSOOrderFromOrder(origOrd)

        ' Example: an original of 100 with corrections of -60 and -40 gives rest -100; its
        ' absolute value equals 100, so all three orders are cancelled. With a single -30
        ' correction, the lines are merged instead.
        If Not (Not origOrd Is Nothing AndAlso Math.Abs(rest) <> origOrd.TotalAmount.Value AndAlso Not orderLines Is Nothing) OrElse orderLines.Count = 0 Then
            For Each ord As GOrder In orders
                ord.Transfer(GDeclaration.EOrderWorkTable.EOWTCancel, False)
            Next
            Return True
        End If

        ' Each correction is cancelled as soon as its lines merge. If a later one fails, the
        ' earlier transfers have already been issued and the original order is not updated.
        For Each ord As GOrder In orders
            If ord.Code.Value = origOrd.Code.Value Then
                Continue For
            End If

            Dim linesPerFamily As System.Collections.Generic.List(Of GSOOrder)
            linesPerFamily = GGlobal.MSOOrder.GetAllSOOrderFromOrder(ord)

            If MergeSoOrders(orderLines, linesPerFamily) Then
                ord.Transfer(GDeclaration.EOrderWorkTable.EOWTCancel, False)
            Else
                Return False
            End If
        Next
        Return UpdateOrigOrder(origOrd, orderLines)
    End Function

    Private Function MergeSoOrders(ByRef origSoOrds As System.Collections.Generic.List(Of GSOOrder), ByVal soOrds As System.Collections.Generic.List(Of GSOOrder)) As Boolean
        If soOrds Is Nothing OrElse soOrds.Count = 0 Then
            Return True
        End If

        For Each ord As GSOOrder In soOrds
            If Not ChangeOriginalSoOrder(ord, origSoOrds) Then
                Return False
            End If
        Next

        Return True
    End Function

    ''' <summary>
    ''' Applies one correction line to the first original line with the same client, ticket code,
    ''' ticket min unit and price group. The quantity is added only when the original holds at least
    ''' the correction's absolute quantity: 5 with -3 gives 2, while 2 with -3 fails. A correction
    ''' with no matching line also fails.
    ''' </summary>
    Private Function ChangeOriginalSoOrder(ByVal correction As GSOOrder, ByRef origSoOrds As System.Collections.Generic.List(Of GSOOrder)) As Boolean
        For Each ord As GSOOrder In origSoOrds
            If ord.Client_Code.Value = correction.Client_Code.Value AndAlso _
                ord.TicketCode.Value = correction.TicketCode.Value AndAlso _
                ord.TicketMinUnit = correction.TicketMinUnit AndAlso _
                ord.PriceGroupCode.Value = correction.PriceGroupCode.Value Then

                ' A positive correction passes the same test, so 5 with +3 gives 8.
                If ord.Quantity >= Math.Abs(correction.Quantity) Then
                    ord.Quantity += correction.Quantity
                    Return True
                Else
                    Return False
                End If
            End If
        Next

        Return False
    End Function

    ''' <summary>
    ''' Recomputes each original line as Quantity times TicketPrice, updates lines with a positive
    ''' quantity and deletes the rest, then sets the order total to the sum. Example: lines of 3 ×
    ''' 10 and 0 give a total of 30 and one deleted line. A sum of 0 moves the order to Cancel
    ''' instead.
    ''' </summary>
    Private Function UpdateOrigOrder(ByVal ord As GOrder, ByVal soOrd As System.Collections.Generic.List(Of GSOOrder)) As Boolean
        Dim totalAmount As Double = 0

        For Each line As GSOOrder In soOrd
            If line.Quantity > 0 Then
                line.Amount.Value = line.Quantity * line.TicketPrice.Value
                line.Update(False)
                totalAmount += line.Amount.Value
            Else
                line.Delete(False)
            End If
        Next

        If totalAmount > 0 Then
            ord.TotalAmount.Value = totalAmount
            Return ord.Update(False)
        Else
            Return ord.Transfer(GDeclaration.EOrderWorkTable.EOWTCancel, False)
        End If
    End Function

#End Region

#Region "Class to Commute DB"
    ''' <summary>
    ''' Switches the main DSN between the server database and the local Access copy, and on the way
    ''' back pushes local rows to the server. It works on GGlobal.GGCI and temporarily swaps
    ''' GGCI.MDB so that the shared managers read from one connection and write to another.
    ''' </summary>
    Private Class GMCommuteDB

        ''' <summary>
        ''' TransfertDataFromLocal sets these fields for one transfer; frmMain, localMDB and
        ''' CompanyCode are cleared again at its end.
        ''' </summary>
        Private frmMain As Object
        Private localMDB As GBasic.GMDB
        Private stdMDB As GBasic.GMDB
        Private CompanyCode As GBasic.GBString

        ''' <summary>
        ''' Fixed local photo folder under GLocalPath. It is the photo path in local mode and the
        ''' source of client photos during a transfer.
        ''' </summary>
        Public ReadOnly Property GClientPhotoPathLocal() As String
            Get
                Return UpgradeSupport.GBasicGBGlobal_definst.GB.ConcatDirectoryFile(UpgradeSupport.GBasicGBGlobal_definst.GB.GLocalPath, "Photo\Client")
            End Get
        End Property

        ''' <summary>
        ''' Saves the server DSN under LocalDataBase/DallaBex, makes the local DSN both the
        ''' Database/DallaBex entry and the active _DSN, then reconnects. The reconnect's result is
        ''' not returned, so True only means the ini writes succeeded. The photo path is not changed
        ''' here.
        ''' </summary>
        Public Function CommuteToLocal(ByVal CompanyCode As GBasic.GBString, ByRef frmMain As Object) As Boolean
            Dim Result As Boolean = True

            If Result Then
                Result = GGlobal.GGCI.Config.WriteString("LocalDataBase", "DallaBex", GGlobal.GGCI.DSN)
            End If

            If Result Then
                Result = GGlobal.GGCI.Config.WriteString("Database", "DallaBex", GGlobal.GGCI.LocalDSN)
                GGlobal.GGCI._DSN = GGlobal.GGCI.LocalDSN
            End If

            ' Eventually StandLocalAccess (transfert from server so local should be updtated)
            If Result Then
                GGlobal.GGCI.DisconnectDB()
                GGlobal.GGCI.ConnectDB()
            End If

            Return Result
        End Function

        ''' <summary>
        ''' Returns to the server. It reads the server DSN saved under LocalDatabase/DallaBex
        ''' (default "DallaBex"), connects to it, copies the local data up and writes that DSN back
        ''' as the main entry. It then backs up the local file and rebuilds it from the template. A
        ''' failure in any of the first steps switches back to the local DSN and reconnects.
        ''' </summary>
        Public Function CommuteFromLocal(ByRef CompanyCode As GBasic.GBString, ByRef frmMain As Object) As Boolean
            Dim Result As Boolean
            Dim R1 As Boolean
            Dim DSN As String = ""
            Dim BFile As New GBasic.GBasicFile
            Dim MyDsn As New GBasic.GDsn
            Dim DBaseType As GBasic.GDeclaration.EDBDriverType

            Result = True

            If Result Then
                Result = GGlobal.GGCI.Config.ReadString("LocalDatabase", "DallaBex", "DallaBex", DSN, False)
            End If

            If Result Then
                GGlobal.GGCI._DSN = DSN
                GGlobal.GGCI.DisconnectDB()
                ' Called with _DSN already holding the server name, so the photo path is chosen
                ' for that DSN before any photos are copied.
                GGlobal.GGCI.SetGClientPhotoPath()
                If Result Then
                    Result = MyDsn.Find(DSN, DBaseType)
                End If
                If Result Then
                    Result = GGlobal.GGCI.ConnectDB()
                End If
            End If

            If Result Then
                Result = Me.TransfertDataFromLocal(CompanyCode, frmMain)
            End If

            If Result Then
                R1 = GGlobal.GGCI.Config.WriteString("Database", "DallaBex", DSN)
                GGlobal.GGCI._DSN = DSN
            End If

            If Result Then
                BFile.Path = UpgradeSupport.GBasicGBGlobal_definst.GB.GLocalPath & "\LocalDB\DallaBex.MDB"
                ' The backup is named "DallaBex " followed by the current time as yyyyMMddHHmmss
                ' and ".BAK". The rename and rebuild outcomes go into R1 and do not change Result.
                R1 = BFile.Rename("DallaBex " & Now.ToString("yyyyMMddHHmmss") & ".BAK")
                R1 = Me.MakeLocalDB()
            End If

            If Not Result Then
                GGlobal.GGCI._DSN = GGlobal.GGCI.LocalDSN
                GGlobal.GGCI.DisconnectDB()
                R1 = GGlobal.GGCI.ConnectDB()
                GGlobal.GGCI.SetGClientPhotoPath()
            End If

            Return Result
        End Function

        ''' <summary>
        ''' Copies the model Access file over LocalDB\DallaBex.MDB, opens it through LocalDSN,
        ''' writes the cash-desk configuration into it and copies the authorised more-info rows from
        ''' the server. The result covers only the file copy, the local connection and the
        ''' configuration write.
        ''' </summary>
        Public Function MakeLocalDB() As Boolean
            Dim R1 As Boolean
            Dim R2 As Boolean
            Dim BFile As New GBasic.GBasicFile
            Dim MyMDB As New GBasic.GMDB
            Dim originalMDB As GBasic.GMDB
            Dim BStr As New GBasic.GBString
            Dim MoreInfoAut As New GMoreInfoAutorised
            Dim Result As Boolean

            ' Create the base
            BFile.Path = UpgradeSupport.GBasicGBGlobal_definst.GB.G7Path & "\ModelDB\DallaBex.MDB"
            Result = BFile.Copy(UpgradeSupport.GBasicGBGlobal_definst.GB.GLocalPath & "\LocalDB\DallaBex.MDB", True)

            '------------------------------------------------
            ' Copy the connection object
            originalMDB = GGlobal.GGCI.MDB

            ' Copy the data (Config)
            If Result Then
                Result = MyMDB.Init(GGlobal.GGCI.LocalDSN)
            End If

            If Result Then
                ' Copy the data (Config)
                GGlobal.GGCI.MDB = MyMDB
                ' While MDB points to the local file, CConfig.Update writes the configuration
                ' there; the original connection is restored right after.
                Result = GGlobal.GGCI.CConfig.Update(BStr)
                ' Restaurer la base
                GGlobal.GGCI.MDB = originalMDB
            End If

            ' Copy the data user database
            If Result Then

                ' Browser les objects
                R1 = GGlobal.MSaleClient.FindFirstMoreInfoAutorised(BStr, MoreInfoAut)
                ' Copy and add them in local base
                GGlobal.GGCI.MDB = MyMDB
                ' The first row is read with the server connection in place, then GGCI.MDB points
                ' to the local file for AddNew and FindNext. The AddNew results go into R2 and do
                ' not affect Result.
                While R1
                    R2 = MoreInfoAut.AddNew(True)
                    R1 = GGlobal.MSaleClient.FindNextMoreInfoAutorised(MoreInfoAut)
                End While
                ' Restore the original MDB
                GGlobal.GGCI.MDB = originalMDB
            End If
            ' The local connection is disposed only after GGCI.MDB has been set back to the
            ' original.
            MyMDB.Dispose()

            Return Result

        End Function

        ''' <summary>
        ''' Copies every entity kind of the company from the local database to the server in one
        ''' server transaction and stops at the first failure. The order is clients, badge
        ''' histories, families, members, payment orders, orders, sale orders, then SMI orders, each
        ''' over its work tables.
        ''' </summary>
        Private Function TransfertDataFromLocal(ByRef pCompanyCode As GBasic.GBString, ByRef pfrmMain As Object) As Boolean

            Dim Result As Boolean

            localMDB = New GBasic.GMDB
            frmMain = pfrmMain
            stdMDB = GGlobal.GGCI.MDB
            CompanyCode = pCompanyCode
            Result = localMDB.Init(GGlobal.GGCI.LocalDSN)

            ' Called straight on stdMDB, so transaction failures here do not clear IsConnected.
            stdMDB.BeginTransaction()

            ' Transfert GClient
            If Result Then
                Result = Me.TransfertClientFromLocal()
            End If

            ' Transfert GBadgeHisto
            If Result Then
                Result = Me.TransfertBadgeHistoFromLocal()
            End If

            ' Transfert GFamily
            If Result Then
                Result = Me.TransfertFamilyFromLocal()
            End If

            ' Transfert GMember
            If Result Then
                Result = Me.TransfertMemberFromLocal()
            End If

            ' Transfert GPaymentOrder
            If Result Then
                Result = Me.TransfertPaymentOrderFromLocal(GDeclaration.EPaymentOrderWorkTable.EPOWTCurrent)
            End If
            If Result Then
                Result = Me.TransfertPaymentOrderFromLocal(GDeclaration.EPaymentOrderWorkTable.EPOWTEncash)
            End If
            If Result Then
                Result = Me.TransfertPaymentOrderFromLocal(GDeclaration.EPaymentOrderWorkTable.EPOWTCancel)
            End If
            If Result Then
                Result = Me.TransfertPaymentOrderFromLocal(GDeclaration.EPaymentOrderWorkTable.EPOWTArchive)
            End If

            ' Transfert GOrder
            If Result Then
                Result = Me.TransfertOrderFromLocal(GDeclaration.EOrderWorkTable.EOWTCurrent)
            End If
            If Result Then
                Result = Me.TransfertOrderFromLocal(GDeclaration.EOrderWorkTable.EOWTEdit)
            End If
            If Result Then
                Result = Me.TransfertOrderFromLocal(GDeclaration.EOrderWorkTable.EOWTCancel)
            End If
            If Result Then
                Result = Me.TransfertOrderFromLocal(GDeclaration.EOrderWorkTable.EOWTArchive)
            End If

            ' Transfert GSOOrder
            If Result Then
                Result = Me.TransfertSOOrderFromLocal(GDeclaration.EOrderWorkTable.EOWTCurrent)
            End If
            If Result Then
                Result = Me.TransfertSOOrderFromLocal(GDeclaration.EOrderWorkTable.EOWTEdit)
            End If
            If Result Then
                Result = Me.TransfertSOOrderFromLocal(GDeclaration.EOrderWorkTable.EOWTCancel)
            End If
            If Result Then
                Result = Me.TransfertSOOrderFromLocal(GDeclaration.EOrderWorkTable.EOWTArchive)
            End If

            ' Transfert GSMIOrder
            If Result Then
                Result = Me.TransfertSMIOrderFromLocal(GDeclaration.EOrderWorkTable.EOWTCurrent)
            End If
            If Result Then
                Result = Me.TransfertSMIOrderFromLocal(GDeclaration.EOrderWorkTable.EOWTEdit)
            End If
            If Result Then
                Result = Me.TransfertSMIOrderFromLocal(GDeclaration.EOrderWorkTable.EOWTCancel)
            End If
            If Result Then
                Result = Me.TransfertSMIOrderFromLocal(GDeclaration.EOrderWorkTable.EOWTArchive)
            End If

            ' The accumulated Result decides how the server transaction ends. The status text is
            ' then cleared and the local connection disposed.
            stdMDB.EndTransaction(Result)
            Me.DisplayStatus(frmMain, "")
            frmMain = Nothing
            localMDB.Dispose()
            localMDB = Nothing
            CompanyCode = Nothing

            Return Result

        End Function

        ''' <summary>
        ''' Each transfer swaps in the local connection only for FindFirst; AddNew and FindNext then
        ''' run with the server connection in GGCI.MDB. The first failed AddNew stops the loop and
        ''' becomes the return value.
        ''' </summary>
        Private Function TransfertClientFromLocal() As Boolean
            Dim Client As New GClient
            Dim BFile As New GBasic.GBasicFile
            Dim BDir As New GBasic.GDirectory
            Dim Found, Result As Boolean

            Result = True

            GGlobal.GGCI.MDB = localMDB
            Found = GGlobal.MClient.FindFirstClient(CompanyCode, Client)
            GGlobal.GGCI.MDB = stdMDB

            While Found
                DisplayStatus(frmMain, "Client : " & Client.Code.Value)
                Result = Client.AddNew(False)
                If Not Result Then Exit While

                ' A client's photo is copied from the local folder to the current photo path when
                ' the file exists. The copy outcome lands in Found and is overwritten by FindNext,
                ' so a failed copy does not stop the transfer.
                BFile.Path = Me.GClientPhotoPathLocal & "\" & Client.Code.Value & ".jpg"
                'if exist
                If Dir(BFile.Path) <> "" Then
                    Found = BFile.Copy(GGlobal.GGCI._GClientPhotoPath & "\" & Client.Code.Value & ".jpg", True)
                End If
                Found = GGlobal.MClient.FindNextClient(Client)
            End While

            Return Result

        End Function

        Private Function TransfertFamilyFromLocal() As Boolean
            Dim Family As New GFamily
            Dim Found, Result As Boolean

            Result = True

            GGlobal.GGCI.MDB = localMDB
            Found = GGlobal.MFamily.FindFirstFamily(CompanyCode, Family)
            GGlobal.GGCI.MDB = stdMDB

            While Found
                DisplayStatus(frmMain, "Family : " & Family.Code.Value)
                Result = Family.AddNew(False)
                If Not Result Then Exit While
                Found = GGlobal.MFamily.FindNextFamily(Family)
            End While

            Return Result

        End Function

        Private Function TransfertMemberFromLocal() As Boolean
            Dim Member As New GMember
            Dim BStr As New GBasic.GBString
            Dim Found, Result As Boolean

            Result = True

            GGlobal.GGCI.MDB = localMDB
            Found = GGlobal.MFamily.FindFirstMember(CompanyCode, BStr, Member)
            GGlobal.GGCI.MDB = stdMDB
            While Found
                DisplayStatus(frmMain, "Member : " & Member.Family_Code.Value)
                Result = Member.AddNew(False)
                If Not Result Then Exit While
                Found = GGlobal.MFamily.FindNextMember(Member)
            End While

            Return Result

        End Function

        Private Function TransfertBadgeHistoFromLocal() As Boolean
            Dim BadgeHisto As New GBadgeHisto
            Dim BStr As New GBasic.GBString
            Dim Found, Result As Boolean

            Result = True

            GGlobal.GGCI.MDB = localMDB
            Found = GGlobal.MClient.FindFirstBadgeHisto(CompanyCode, BStr, BadgeHisto)
            GGlobal.GGCI.MDB = stdMDB
            While Found
                DisplayStatus(frmMain, "BadgeHisto : " & BadgeHisto.InternalRef.Value)
                Result = BadgeHisto.AddNew(False)
                If Not Result Then Exit While
                Found = GGlobal.MClient.FindNextBadgeHisto(BadgeHisto)
            End While

            Return Result

        End Function

        Private Function TransfertPaymentOrderFromLocal(ByRef WorkTable As GDeclaration.EPaymentOrderWorkTable) As Boolean
            Dim PaymentOrder As New GPaymentOrder
            Dim Found, Result As Boolean

            Result = True

            GGlobal.GGCI.MDB = localMDB
            Found = GGlobal.MPaymentOrder.FindFirstPaymentOrder(CompanyCode, WorkTable, PaymentOrder)
            GGlobal.GGCI.MDB = stdMDB
            While Found
                DisplayStatus(frmMain, "PaymentOrder : " & PaymentOrder.Code.Value)
                Result = PaymentOrder.AddNew(False)
                If Not Result Then Exit While
                Found = GGlobal.MPaymentOrder.FindNextPaymentOrder(PaymentOrder)
            End While

            Return Result

        End Function

        Private Function TransfertOrderFromLocal(ByRef WorkTable As GDeclaration.EOrderWorkTable) As Boolean
            Dim Order As New GOrder
            Dim Found, Result As Boolean

            Result = True

            GGlobal.GGCI.MDB = localMDB
            Found = GGlobal.MOrder.FindFirstOrder(CompanyCode, WorkTable, Order)
            GGlobal.GGCI.MDB = stdMDB
            While Found
                DisplayStatus(frmMain, "Order : " & Order.Code.Value)
                Result = Order.AddNew(False)
                If Not Result Then Exit While
                Found = GGlobal.MOrder.FindNextOrder(Order)
            End While

            Return Result

        End Function


        Private Function TransfertSOOrderFromLocal(ByRef WorkTable As GDeclaration.EOrderWorkTable) As Boolean
            Dim SOOrder As New GSOOrder
            Dim Found, Result As Boolean

            Result = True

            GGlobal.GGCI.MDB = localMDB
            Found = GGlobal.MSOOrder.FindFirstSOOrder(CompanyCode, WorkTable, SOOrder)
            GGlobal.GGCI.MDB = stdMDB
            While Found
                DisplayStatus(frmMain, "SOOrder : " & SOOrder.InternalRef)
                Result = SOOrder.AddNew(False)
                If Not Result Then Exit While
                Found = GGlobal.MSOOrder.FindNextSOOrder(SOOrder)
            End While

            Return Result

        End Function


        Private Function TransfertSMIOrderFromLocal(ByRef WorkTable As GDeclaration.EOrderWorkTable) As Boolean
            Dim SMIOrder As New GSMIOrder
            Dim Found, Result As Boolean

            Result = True

            GGlobal.GGCI.MDB = localMDB
            Found = GGlobal.MSMIOrder.FindFirstSMIOrder(CompanyCode, WorkTable, SMIOrder)
            GGlobal.GGCI.MDB = stdMDB
            While Found
                DisplayStatus(frmMain, "SMIOrder : " & SMIOrder.InternalRef)
                Result = SMIOrder.AddNew(False)
                If Not Result Then Exit While
                Found = GGlobal.MSMIOrder.FindNextSMIOrder(SMIOrder)
            End While

            Return Result

        End Function

        ''' <summary>
        ''' Late-bound call on frmMain. On Error Resume Next drops any error, including a Nothing
        ''' form or a form without DisplayStatus.
        ''' </summary>
        Private Sub DisplayStatus(ByVal frmMain As Object, ByVal Status As String)
            On Error Resume Next
            frmMain.DisplayStatus(Status)
            On Error GoTo 0
        End Sub

    End Class
#End Region

End Class
