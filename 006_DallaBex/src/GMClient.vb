' Reads and writes clients and the records tied to them: card history (BadgeHisto), mile movements
' (MileHisto), family membership, orders, payments and photos. Each method builds SQL text by
' concatenation, runs it through GGCI or a given GMDB, and maps result rows onto GClient,
' GBadgeHisto or GMileHisto objects through the private Init routines. Most lookups open, read and
' close a result set in one call. The FindFirst/FindNext pairs instead keep a cursor open in the
' ClientResult and HistoResult fields between calls. The objects-pad methods rebuild a per-company
' view, then page through it 50 rows at a time.
Imports GBasic

Public Class GMClient

    ''' <summary>
    ''' Cursor shared by FindFirstBadgeHisto and FindNextBadgeHisto. The first method opens it and
    ''' loads row one, and each later call advances it. It is closed only when the first query finds
    ''' no rows or when FindNextBadgeHisto reaches EOF. A caller that stops enumerating early leaves
    ''' the field holding an open result set until the next FindFirstBadgeHisto call.
    ''' </summary>
    Private HistoResult As GMDBResultSet
    ''' <summary>
    ''' Cursor shared by FindFirstClient and FindNextClient, handled the same way as HistoResult.
    ''' Only one client enumeration can run per GMClient instance, because a second FindFirstClient
    ''' call reuses this field and the two enumerations cannot advance independently.
    ''' </summary>
    Private ClientResult As GMDBResultSet

    ''' <summary>
    ''' Returns the Family_Code of the client's Member row. A value comes back only when exactly one
    ''' membership row matches company and client. Zero rows, several rows or a failed query all
    ''' give Nothing, so a caller cannot tell "no family" apart from "query failed".
    ''' </summary>
    Public Function WhatIsFamily(ByVal CompanyCode As GBString, ByVal ClientCode As GBString) As GBString

        Dim res As GMDBResultSet = Nothing
        Dim strSQL As String
        Dim NumberRows As Integer
        Dim ReturnValue As New GBString

        strSQL = "SELECT Family_Code FROM [Member]"
        ' No "=" is written before VBtoSQLEgal anywhere in this class. The method returns the
        ' comparison operator together with the formatted literal, and that text is appended
        ' straight after the column name. The same pattern builds every key condition in this
        ' class.
        strSQL = strSQL & " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal
        strSQL = strSQL & " AND Client_Code" & ClientCode.VBtoSQLEgal

        ' And, unlike AndAlso, evaluates both operands, left to right. The query therefore runs
        ' and fills NumberRows before the count is compared. The branch is taken only for exactly
        ' one row, so a client with two Member rows is treated like a client with none.
        If GGCI.ExecuteQueryWithResult(strSQL, res, NumberRows) And NumberRows = 1 Then
            ' The value goes into a freshly created GBString, so the caller receives its own
            ' object rather than one shared with the result set.
            ReturnValue.SQLToVB(res.rdoColumns("Family_Code").Value)
            WhatIsFamily = ReturnValue
        Else
            If Not NumberRows = 0 Then
                res.Close()
            End If
            WhatIsFamily = Nothing
        End If

        If Not res Is Nothing Then
            res.Close()
        End If

    End Function


    ''' <summary>
    ''' Copies the row under the cursor of result into Client, one column at a time, without moving
    ''' the cursor; the callers that loop call MoveNext themselves. Every column read here must be
    ''' in the caller's SELECT. That is why each client query in this class lists the same 34
    ''' columns, and dropping one from any of those lists breaks this mapping for that caller.
    ''' Client is filled in place; its fields are assumed to be already constructed.
    ''' </summary>
    Private Sub InitWithResult(ByVal result As GBasic.GMDBResultSet, _
                               ByRef Client As GClient, _
                               ByVal baseType As GBasic.GDeclaration.EDBDriverType)

        Client.CompanyCode.SQLToVB(result.rdoColumns("CompanyCode").Value)
        Client.Code.SQLToVB(result.rdoColumns("Code").Value)
        Client.Name.SQLToVB(result.rdoColumns("Name").Value)
        Client.SurName.SQLToVB(result.rdoColumns("SurName").Value)
        Client.Sex.SQLToVB(result.rdoColumns("Sex").Value)
        ' BirthDate, InsertDate and UpdateDate take the raw column value through .Value instead of
        ' SQLToVB, so whatever the driver returns for the date is handed straight to the GBDate
        ' setter.
        Client.BirthDate.Value = result.rdoColumns("BirthDate").Value
        ' Mailing, CommercialMailing, ThirdPartMailing, Valid and NPAI pass the whole column plus
        ' baseType rather than .Value, so their conversion can depend on the database driver type.
        ' Text fields pass only the value.
        Client.Mailing.SQLToVB(result.rdoColumns("Mailing"), baseType)
        Client.CommercialMailing.SQLToVB(result.rdoColumns("CommercialMailing"), baseType)
        Client.ThirdPartMailing.SQLToVB(result.rdoColumns("ThirdPartMailing"), baseType)
        Client.Address1.SQLToVB(result.rdoColumns("Address1").Value)
        Client.Address2.SQLToVB(result.rdoColumns("Address2").Value)
        Client.Address3.SQLToVB(result.rdoColumns("Address3").Value)
        Client.Address4.SQLToVB(result.rdoColumns("Address4").Value)
        Client.PostCode.SQLToVB(result.rdoColumns("PostCode").Value)
        Client.Town.SQLToVB(result.rdoColumns("Town").Value)
        Client.Country_ListCode.SQLToVB(result.rdoColumns("Country_ListCode").Value)
        Client.Nationality_ListCode.SQLToVB(result.rdoColumns("Nationality_ListCode").Value)
        Client.TelephonNumber.SQLToVB(result.rdoColumns("TelephonNumber").Value)
        Client.MobilNumber.SQLToVB(result.rdoColumns("MobilNumber").Value)
        Client.FaxNumber.SQLToVB(result.rdoColumns("FaxNumber").Value)
        Client.Mail.SQLToVB(result.rdoColumns("Mail").Value)
        Client.Identity_ListCode.SQLToVB(result.rdoColumns("Identity_ListCode").Value)
        Client.IdentityNum.SQLToVB(result.rdoColumns("IdentityNum").Value)
        Client.Comment.SQLToVB(result.rdoColumns("Comment").Value)
        Client.Heading_ListCode.SQLToVB(result.rdoColumns("Heading_ListCode").Value)
        Client.ContractCustomer_Code.SQLToVB(result.rdoColumns("ContractCustomer_Code").Value)
        Client.ContractCustomer_CompanyCode.SQLToVB(result.rdoColumns("ContractCustomer_CompanyCode").Value)
        Client.Valid.SQLToVB(result.rdoColumns("Valid"), baseType)
        Client.NPAI.SQLToVB(result.rdoColumns("NPAI"), baseType)
        Client.InsertDate.Value = result.rdoColumns("InsertDate").Value
        Client.UpdateDate.Value = result.rdoColumns("UpdateDate").Value
        ' ClientType and CExternalRef pass the column object itself but no driver type, unlike the
        ' flag columns above.
        Client.ClientType.SQLToVB(result.rdoColumns("ClientType"))
        Client.CExternalRef.SQLToVB(result.rdoColumns("CExternalRef"))
        ' CardQuantity is cast to the ECardQuantity enum only when the column is not DBNull. On a
        ' null, Client keeps the value it already held. This matters in FindNextClient, which
        ' reuses the caller's object, so a null there leaves the previous row's quantity in place.
        If Not IsDBNull(result.rdoColumns("CardQuantity").Value) Then Client.CardQuantity = CType(result.rdoColumns("CardQuantity").Value, GDeclaration.ECardQuantity)

    End Sub
    ''' <summary>
    ''' Loads the one client of a company whose CExternalRef equals Ref. True is returned, and
    ''' Client filled, only when exactly one row matches. Zero or several matches set ReturnValue to
    ''' False and record an EFindCLient error. A failed query records the same error and returns the
    ''' False the query call gave.
    ''' </summary>
    Public Function FindClientFromRef(ByVal CompanyCode As GBasic.GBString, ByVal Ref As GBasic.GBString, ByRef Client As GClient) As Boolean
        Dim res As GMDBResultSet = Nothing
        Dim strSQL As String
        Dim NumberRows As Integer
        Dim ReturnValue As Boolean = True

        strSQL = "SELECT CompanyCode,Code,Name,SurName,Sex,BirthDate,Mailing,CommercialMailing,ThirdPartMailing,"
        strSQL = strSQL & "Address1,Address2,Address3,Address4,PostCode,Town,Country_ListCode,Nationality_ListCode,"
        strSQL = strSQL & "TelephonNumber,MobilNumber,FaxNumber,Mail,Identity_ListCode,IdentityNum,"
        strSQL = strSQL & "Comment,Heading_ListCode,ContractCustomer_CompanyCode,ContractCustomer_Code,"
        strSQL = strSQL & "Valid,NPAI,InsertDate,UpdateDate,ClientType,CExternalRef,CardQuantity"
        strSQL = strSQL & " FROM Client "
        strSQL = strSQL & " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal
        strSQL = strSQL & " AND CExternalRef" & Ref.VBtoSQLEgal

        ' At this point ReturnValue only says whether the query ran. Whether the reference picks
        ' out a single client is decided by the row count below.
        ReturnValue = GGCI.ExecuteQueryWithResult(strSQL, res, NumberRows)

        If ReturnValue Then
            If NumberRows = 1 Then
                InitWithResult(res, Client, GGCI.BaseType)
            Else
                ' Several rows are treated like none. The external reference must identify one
                ' client, and no row is loaded into Client in either case.
                GGCI.Error.Init(MMessage, EGGCDomain.EGGCGMClient, Error_Renamed.EFindCLient, GBasic.GDeclaration.EErrorLevel.ELError, _
                                "GMClient", "FindClientFromRef", CompanyCode.Value & " " & Ref.Value)

                ReturnValue = False
            End If
        Else
            GGCI.Error.Init(MMessage, EGGCDomain.EGGCGMClient, Error_Renamed.EFindCLient, GBasic.GDeclaration.EErrorLevel.ELError, _
                            "GMClient", "FindClientFromRef", CompanyCode.Value & " " & Ref.Value)

        End If

        ' The result set is closed on the success path and on the wrong-count path alike, whenever
        ' the query handed one back.
        If Not res Is Nothing Then
            res.Close()
        End If

        Return ReturnValue
    End Function


    ''' <summary>
    ''' Convenience overload that runs the lookup on the default GGCI.MDB connection.
    ''' </summary>
    Public Function FindClient(ByVal CompanyCode As GBasic.GBString, ByVal Code As GBasic.GBString, ByRef Client As GClient) As Boolean
        Return FindClient(CompanyCode, Code, Client, GGCI.MDB)
    End Function

    ''' <summary>
    ''' Loads one client by CompanyCode and Code, using the same rules as FindClientFromRef: exactly
    ''' one row fills Client and returns True. The query runs on MyMDB, and MyMDB.BaseType also
    ''' drives the flag conversions in InitWithResult, so a client can be read from a database other
    ''' than the default. Errors are still recorded in GGCI.Error whichever connection is used.
    ''' </summary>
    Public Function FindClient(ByVal CompanyCode As GBasic.GBString, ByVal Code As GBasic.GBString, ByRef Client As GClient, ByVal MyMDB As GMDB) As Boolean

        Dim res As GMDBResultSet = Nothing
        Dim strSQL As String
        Dim NumberRows As Integer
        Dim ReturnValue As Boolean = True

        strSQL = "SELECT CompanyCode,Code,Name,SurName,Sex,BirthDate,Mailing,CommercialMailing,ThirdPartMailing,"
        strSQL = strSQL & "Address1,Address2,Address3,Address4,PostCode,Town,Country_ListCode,Nationality_ListCode,"
        strSQL = strSQL & "TelephonNumber,MobilNumber,FaxNumber,Mail,Identity_ListCode,IdentityNum,"
        strSQL = strSQL & "Comment,Heading_ListCode,ContractCustomer_CompanyCode,ContractCustomer_Code,"
        strSQL = strSQL & "Valid,NPAI,InsertDate,UpdateDate,ClientType,CExternalRef,CardQuantity"
        strSQL = strSQL & " FROM Client "
        strSQL = strSQL & " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal
        strSQL = strSQL & " AND Code" & Code.VBtoSQLEgal


        ' MyMDB, not GGCI, runs the query, so NumberRows and res both come from the given
        ' connection.
        ReturnValue = MyMDB.ExecuteQueryWithResult(strSQL, res, NumberRows)

        If ReturnValue Then
            If NumberRows = 1 Then
                InitWithResult(res, Client, MyMDB.BaseType)
            Else
                GGCI.Error.Init(MMessage, EGGCDomain.EGGCGMClient, Error_Renamed.EFindCLient, GBasic.GDeclaration.EErrorLevel.ELError, _
                                "GMClient", "FindClient", CompanyCode.Value & " " & Code.Value)
                ReturnValue = False
            End If
        Else
            GGCI.Error.Init(MMessage, EGGCDomain.EGGCGMClient, Error_Renamed.EFindCLient, GBasic.GDeclaration.EErrorLevel.ELError, _
                            "GMClient", "FindClient", CompanyCode.Value & " " & Code.Value)
        End If

        If Not res Is Nothing Then
            res.Close()
        End If

        Return ReturnValue
    End Function


    ''' <summary>
    ''' Puts the number of clients of a company in nbr. The same nbr variable is passed to
    ''' ExecuteQueryWithResult as its row-count output, so it first receives the number of result
    ''' rows, which is 1 for an aggregate. On success it is then overwritten with the COUNT value,
    ''' e.g. a company with 250 clients ends with nbr = 250. On failure nbr keeps whatever the query
    ''' call left in it.
    ''' </summary>
    Public Function CountAllClients(ByVal CompanyCode As GBasic.GBString, ByRef nbr As Integer) As Boolean

        Dim res As GMDBResultSet = Nothing
        Dim ReturnValue As Boolean
        Dim strSQL As String

        strSQL = "SELECT COUNT(*) as Nbr"
        strSQL = strSQL & " FROM Client"
        strSQL = strSQL & " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal()

        ReturnValue = GGCI.ExecuteQueryWithResult(strSQL, res, nbr)

        If ReturnValue Then
            nbr = res.rdoColumns("nbr").Value
        End If

        If Not res Is Nothing Then
            res.Close()
        End If

        Return ReturnValue

    End Function


    ''' <summary>
    ''' Starts an enumeration over every client of a company. The result set stays open in
    ''' ClientResult, the first row is loaded into Client, and the caller then calls FindNextClient
    ''' until it returns False. A False result here means there is nothing to enumerate, and
    ''' FindNextClient must not be called afterwards.
    ''' </summary>
    Public Function FindFirstClient(ByVal CompanyCode As GBasic.GBString, _
                                    ByRef Client As GClient) As Boolean

        Dim ReturnValue As Boolean
        Dim strSQL As String
        Dim NumberRows As Integer

        strSQL = "SELECT CompanyCode,Code,Name,SurName,Sex,BirthDate,Mailing,CommercialMailing,ThirdPartMailing,"
        strSQL = strSQL & "Address1,Address2,Address3,Address4,PostCode,Town,Country_ListCode,Nationality_ListCode,"
        strSQL = strSQL & "TelephonNumber,MobilNumber,FaxNumber,Mail,Identity_ListCode,IdentityNum,"
        strSQL = strSQL & "Comment,Heading_ListCode,ContractCustomer_CompanyCode,ContractCustomer_Code,"
        strSQL = strSQL & "Valid,NPAI,InsertDate,UpdateDate,ClientType,CExternalRef,CardQuantity"
        strSQL = strSQL & " FROM Client"
        strSQL = strSQL & " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal

        ' The SELECT has no ORDER BY, so clients come back in whatever order the database returns
        ' them.
        ReturnValue = GGCI.ExecuteQueryWithResult(strSQL, ClientResult, NumberRows)

        ' An empty result is closed at once and turned into False, even though the query itself
        ' succeeded. This keeps a False return meaning "no cursor to continue".
        If NumberRows = 0 And Not ClientResult Is Nothing Then
            ClientResult.Close()
            ReturnValue = False
        End If

        ' The first row is loaded only after the empty case has been ruled out, so a True return
        ' always comes with Client filled.
        If ReturnValue Then
            InitWithResult(ClientResult, Client, GGCI.BaseType)
        End If

        ' The same EFindCLient error is recorded for a failed query and for a company with no
        ' clients, and no key information is attached.
        If Not ReturnValue Then
            GGCI.Error.Init(MMessage, EGGCDomain.EGGCGMClient, Error_Renamed.EFindCLient, GBasic.GDeclaration.EErrorLevel.ELError, _
                            "GMClient", "FindFirstClient")
        End If

        Return ReturnValue

    End Function


    ''' <summary>
    ''' Advances the cursor opened by FindFirstClient and loads the new row into Client. At EOF the
    ''' cursor is closed and False is returned, with Client left as it was. A prior successful
    ''' FindFirstClient is required; otherwise ClientResult is Nothing or already closed.
    ''' </summary>
    Public Function FindNextClient(ByRef Client As GClient) As Boolean

        Dim ReturnValue As Boolean = True

        ' MoveNext comes before the EOF test because FindFirstClient already consumed the first
        ' row.
        ClientResult.MoveNext()

        If ClientResult.EOF Then
            ReturnValue = False
            ClientResult.Close()
        End If

        If ReturnValue Then
            InitWithResult(ClientResult, Client, GGCI.BaseType)
        End If

        Return ReturnValue

    End Function


    ''' <summary>
    ''' Passes each of the five list-code fields of Client to SetListCode. AddNewClient and
    ''' UpdateClient call this before building their SQL, so the values written to the table are
    ''' whatever these calls leave in the fields. The passed object is the one affected, so the
    ''' caller sees the same values afterwards.
    ''' </summary>
    Private Sub SetAllListCodes(ByRef Client As GClient)

        Call SetListCode(Client.Nationality_ListCode)
        Call SetListCode(Client.Country_ListCode)
        Call SetListCode(Client.Heading_ListCode)
        Call SetListCode(Client.Identity_ListCode)
        Call SetListCode(Client.ClientType)

    End Sub


    ''' <summary>
    ''' Convenience overload that inserts through the default GGCI.MDB connection.
    ''' </summary>
    Public Function AddNewClient(ByVal Client As GClient, ByVal GCommit As Boolean) As Boolean
        Return AddNewClient(Client, GCommit, GGCI.MDB)
    End Function

    ''' <summary>
    ''' Inserts Client as a new row in all 34 columns. The VALUES list follows the column list
    ''' position by position, so adding or reordering a column means editing both lists together.
    ''' InsertDate and UpdateDate are written as Client holds them; nothing here stamps them. A
    ''' failure leaves its details in GGCI.Error and returns False.
    ''' </summary>
    Public Function AddNewClient(ByVal Client As GClient, ByVal GCommit As Boolean, ByVal MyMdb As GMDB) As Boolean

        Dim strSQL As String
        Dim ReturnValue As Boolean

        ReturnValue = True

        ' Runs before the INSERT text is built, so the list codes written are those SetListCode
        ' leaves in place.
        Call SetAllListCodes(Client)

        strSQL = "INSERT INTO Client (CompanyCode,Code,Name,SurName,Sex,BirthDate,Mailing,CommercialMailing,ThirdPartMailing,"
        strSQL = strSQL & "Address1,Address2,Address3,Address4,PostCode,Town,Country_ListCode,Nationality_ListCode,"
        strSQL = strSQL & "TelephonNumber,MobilNumber,FaxNumber,Mail,Identity_ListCode,IdentityNum,Comment,"
        strSQL = strSQL & "Heading_ListCode,ContractCustomer_CompanyCode,ContractCustomer_Code,"
        strSQL = strSQL & "Valid,NPAI,InsertDate,UpdateDate,ClientType,CExternalRef,CardQuantity)"

        strSQL = strSQL & " VALUES (" & Client.CompanyCode.VBtoSQL()
        strSQL = strSQL & "," & Client.Code.VBtoSQL
        strSQL = strSQL & "," & Client.Name.VBtoSQL
        strSQL = strSQL & "," & Client.SurName.VBtoSQL
        strSQL = strSQL & "," & Client.Sex.VBtoSQL
        ' Dates use DateTimeVBtoSQL with MyMdb.BaseType, and flags use VBtoSQL with the same type,
        ' so the literal syntax follows the target database's driver, not the default
        ' connection's.
        strSQL = strSQL & "," & Client.BirthDate.DateTimeVBtoSQL(MyMdb.BaseType)
        strSQL = strSQL & "," & Client.Mailing.VBtoSQL(MyMdb.BaseType)
        strSQL = strSQL & "," & Client.CommercialMailing.VBtoSQL(MyMdb.BaseType)
        strSQL = strSQL & "," & Client.ThirdPartMailing.VBtoSQL(MyMdb.BaseType)
        strSQL = strSQL & "," & Client.Address1.VBtoSQL()
        strSQL = strSQL & "," & Client.Address2.VBtoSQL()
        strSQL = strSQL & "," & Client.Address3.VBtoSQL()
        strSQL = strSQL & "," & Client.Address4.VBtoSQL()
        strSQL = strSQL & "," & Client.PostCode.VBtoSQL()
        strSQL = strSQL & "," & Client.Town.VBtoSQL()
        strSQL = strSQL & "," & Client.Country_ListCode.VBtoSQL()
        strSQL = strSQL & "," & Client.Nationality_ListCode.VBtoSQL()
        strSQL = strSQL & "," & Client.TelephonNumber.VBtoSQL()
        strSQL = strSQL & "," & Client.MobilNumber.VBtoSQL()
        strSQL = strSQL & "," & Client.FaxNumber.VBtoSQL()
        strSQL = strSQL & "," & Client.Mail.VBtoSQL()
        strSQL = strSQL & "," & Client.Identity_ListCode.VBtoSQL()
        strSQL = strSQL & "," & Client.IdentityNum.VBtoSQL()
        strSQL = strSQL & "," & Client.Comment.VBtoSQL()
        strSQL = strSQL & "," & Client.Heading_ListCode.VBtoSQL()
        strSQL = strSQL & "," & Client.ContractCustomer_CompanyCode.VBtoSQL()
        strSQL = strSQL & "," & Client.ContractCustomer_Code.VBtoSQL()
        strSQL = strSQL & "," & Client.Valid.VBtoSQL(MyMdb.BaseType)
        strSQL = strSQL & "," & Client.NPAI.VBtoSQL(MyMdb.BaseType)
        strSQL = strSQL & "," & Client.InsertDate.DateTimeVBtoSQL(MyMdb.BaseType)
        strSQL = strSQL & "," & Client.UpdateDate.DateTimeVBtoSQL(MyMdb.BaseType)
        strSQL = strSQL & "," & Client.ClientType.VBtoSQL()
        strSQL = strSQL & "," & Client.CExternalRef.VBtoSQL()
        ' CardQuantity is written as the integer value of its enum, the form InitWithResult casts
        ' back to ECardQuantity on reading.
        strSQL = strSQL & "," & CInt(Client.CardQuantity)
        strSQL = strSQL & ")"

        ' With GCommit False no transaction is opened here, leaving transaction control to the
        ' caller. With True, a failing BeginTransaction skips the INSERT.
        If GCommit Then
            ReturnValue = MyMdb.BeginTransaction()
        End If

        If ReturnValue Then
            ReturnValue = MyMdb.ExecuteQuery(strSQL)
        End If

        ' EndTransaction receives the outcome flag, so the transaction opened above is ended
        ' according to whether the INSERT succeeded. It is also called with False when
        ' BeginTransaction itself failed.
        If GCommit Then
            MyMdb.EndTransaction(ReturnValue)
        End If

        ' Error.Init is not called here. Only Class, Method and Info are filled on the existing
        ' GGCI.Error object, with the company and client code as the info text.
        If Not ReturnValue Then
            GGCI.Error.Class = "GMClient"
            GGCI.Error.Method = "AddNewClient"
            GGCI.Error.Info = Client.CompanyCode.Value & " " & Client.Code.Value
        End If


        Return ReturnValue

    End Function

    ''' <summary>
    ''' Convenience overload that updates through the default GGCI.MDB connection.
    ''' </summary>
    Public Function UpdateClient(ByVal Client As GClient, ByVal GCommit As Boolean) As Boolean
        Return UpdateClient(Client, GCommit, GGCI.MDB)
    End Function


    ''' <summary>
    ''' Rewrites every non-key column of the client row found by CompanyCode and Code. The keys and
    ''' InsertDate are not in the SET list, so they cannot change here; ChangeClientCode is the
    ''' method that renames a client. The flow matches AddNewClient: list codes are normalized
    ''' first, the optional transaction brackets the single statement, and on failure the error
    ''' context is filled in.
    ''' </summary>
    Public Function UpdateClient(ByVal Client As GClient, ByVal GCommit As Boolean, ByVal MyMdb As GMDB) As Boolean

        Dim strSQL As String
        Dim ReturnValue As Boolean

        ReturnValue = True

        Call SetAllListCodes(Client)

        ' The stamp goes on the passed object before the SET list is built, because the UpdateDate
        ' clause below reads it back from Client. The caller's object keeps the new time even if
        ' the UPDATE later fails.
        Client.UpdateDate.Value = Now

        strSQL = "UPDATE Client SET Name=" & Client.Name.VBtoSQL()
        strSQL = strSQL & ", SurName=" & Client.SurName.VBtoSQL()
        strSQL = strSQL & ", Sex=" & Client.Sex.VBtoSQL()
        If GGCI.ByQuery Then
            strSQL = strSQL & ", BirthDate=" & Client.BirthDate.DateTimeVBtoSQL(MyMdb.BaseType)
        Else
            strSQL = strSQL & ", BirthDate=" & Client.BirthDate.DateTimeVBtoSQL(MyMdb.BaseType)
        End If
        strSQL = strSQL & ", Mailing=" & Client.Mailing.VBtoSQL(GGCI.BaseType)
        strSQL = strSQL & ", CommercialMailing=" & Client.CommercialMailing.VBtoSQL(MyMdb.BaseType)
        strSQL = strSQL & ", ThirdPartMailing=" & Client.ThirdPartMailing.VBtoSQL(MyMdb.BaseType)
        strSQL = strSQL & ", Address1=" & Client.Address1.VBtoSQL()
        strSQL = strSQL & " , Address2=" & Client.Address2.VBtoSQL()
        strSQL = strSQL & " , Address3=" & Client.Address3.VBtoSQL()
        strSQL = strSQL & " , Address4=" & Client.Address4.VBtoSQL()
        strSQL = strSQL & " , PostCode=" & Client.PostCode.VBtoSQL()
        strSQL = strSQL & " , Town=" & Client.Town.VBtoSQL()
        strSQL = strSQL & " , Country_ListCode=" & Client.Country_ListCode.VBtoSQL()
        strSQL = strSQL & " , Nationality_ListCode=" & Client.Nationality_ListCode.VBtoSQL()
        strSQL = strSQL & " , TelephonNumber=" & Client.TelephonNumber.VBtoSQL()
        strSQL = strSQL & " , MobilNumber=" & Client.MobilNumber.VBtoSQL()
        strSQL = strSQL & " , FaxNumber=" & Client.FaxNumber.VBtoSQL()
        strSQL = strSQL & " , Mail=" & Client.Mail.VBtoSQL()
        strSQL = strSQL & " , Identity_ListCode=" & Client.Identity_ListCode.VBtoSQL()
        strSQL = strSQL & " , IdentityNum=" & Client.IdentityNum.VBtoSQL()
        strSQL = strSQL & " , Comment=" & Client.Comment.VBtoSQL()
        strSQL = strSQL & " , Heading_ListCode=" & Client.Heading_ListCode.VBtoSQL
        strSQL = strSQL & " , ContractCustomer_CompanyCode=" & Client.ContractCustomer_CompanyCode.VBtoSQL()
        strSQL = strSQL & " , ContractCustomer_Code=" & Client.ContractCustomer_Code.VBtoSQL()
        strSQL = strSQL & " , Valid=" & Client.Valid.VBtoSQL(MyMdb.BaseType)
        strSQL = strSQL & " , NPAI=" & Client.NPAI.VBtoSQL(MyMdb.BaseType)
        strSQL = strSQL & " , UpdateDate=" & Client.UpdateDate.DateTimeVBtoSQL(MyMdb.BaseType)
        strSQL = strSQL & " , ClientType=" & Client.ClientType.VBtoSQL()
        strSQL = strSQL & " , CExternalRef=" & Client.CExternalRef.VBtoSQL()
        strSQL = strSQL & " , CardQuantity=" & CInt(Client.CardQuantity)

        ' The row is located with the key held in Client itself, so the object must carry the
        ' original company and code of the row being changed.
        strSQL = strSQL & " WHERE CompanyCode" & Client.CompanyCode.VBtoSQLEgal()
        strSQL = strSQL & " AND Code" & Client.Code.VBtoSQLEgal()

        ' As in AddNewClient, a failed BeginTransaction skips the UPDATE, and EndTransaction then
        ' gets False.
        If GCommit Then
            ReturnValue = MyMdb.BeginTransaction()
        End If

        If ReturnValue Then
            ReturnValue = MyMdb.ExecuteQuery(strSQL)
        End If

        If GCommit Then
            MyMdb.EndTransaction(ReturnValue)
        End If

        If Not ReturnValue Then
            GGCI.Error.Class = "GMClient"
            GGCI.Error.Method = "UpdateClient"
            GGCI.Error.Info = Client.CompanyCode.Value & " " & Client.Code.Value
        End If


        Return ReturnValue

    End Function


    ''' <summary>
    ''' Removes a client and everything that refers to it by client code, children before parents.
    ''' The order is: SMI and SO rows of the four order tables, the order tables themselves, PMI
    ''' rows, the payment-order tables, sale and payment more-info, the operations, badge and mile
    ''' history, membership, the photo file and finally the Client row. The function's own name
    ''' serves as a running success flag, so once a step fails every later statement is skipped.
    ''' </summary>
    Public Function DeleteClient(ByVal Client As GClient, ByVal GCommit As Boolean) As Boolean

        Dim strSQL As String
        Dim file As New GBasicFile
        Dim q As New GGQuery.GQuery

        ' Starting at True lets the first statement run. Every later statement is guarded by "If
        ' DeleteClient", so only the prefix of steps up to the first failure is executed.
        DeleteClient = True

        ' Suppression des SMI
        strSQL = "DELETE FROM SMICurrentOrder"
        ' SMI rows have no client column of their own here. They are picked through an Order_Code
        ' subquery on CurrentOrder, which is why they must go while the order rows still exist.
        ' The same subquery pattern repeats below for the Cancel, Edit and Archive order tables.
        strSQL = strSQL & " WHERE CompanyCode" & Client.CompanyCode.VBtoSQLEgal()
        strSQL = strSQL & " AND Order_Code IN (SELECT Order_Code FROM CurrentOrder"
        strSQL = strSQL & " WHERE CompanyCode" & Client.CompanyCode.VBtoSQLEgal()
        strSQL = strSQL & " AND Client_Code" & Client.Code.VBtoSQLEgal()
        strSQL = strSQL & ")"

        ' ByQuery selects an alternate execution path. The statement text is handed to the GQuery
        ' object together with GGCI.DSN, and the result of AddNew(True) becomes the success flag.
        ' No transaction calls are made in this branch.
        If GGCI.ByQuery Then
            ' The GQuery object is created once and reused for every step, with DSN and Query
            ' reassigned before each call.
            q.DSN.Value = GGCI.DSN
            q.Query.Value = strSQL
            If DeleteClient Then DeleteClient = q.AddNew(True)
        Else
            ' In this branch each statement gets its own BeginTransaction/EndTransaction pair when
            ' GCommit is set, so the deletion is split into one transaction per statement rather
            ' than a single one.
            If GCommit Then GGCI.BeginTransaction()


            If DeleteClient Then DeleteClient = GGCI.ExecuteQuery(strSQL)

            ' EndTransaction receives this step's outcome. With GCommit False neither call is
            ' made, and the caller decides how the whole series is bracketed.
            If GCommit Then GGCI.EndTransaction(DeleteClient)

        End If

        ' Suppression des SMI
        strSQL = "DELETE FROM SMICancelOrder"
        ' Same SMI cleanup for orders held in CancelOrder, matched through that table's Order_Code
        ' values for the client.
        strSQL = strSQL & " WHERE CompanyCode" & Client.CompanyCode.VBtoSQLEgal()
        strSQL = strSQL & " AND Order_Code IN (SELECT Order_Code FROM CancelOrder"
        strSQL = strSQL & " WHERE CompanyCode" & Client.CompanyCode.VBtoSQLEgal()
        strSQL = strSQL & " AND Client_Code" & Client.Code.VBtoSQLEgal()
        strSQL = strSQL & ")"

        If GGCI.ByQuery Then
            q.DSN.Value = GGCI.DSN
            q.Query.Value = strSQL
            If DeleteClient Then DeleteClient = q.AddNew(True)
        Else
            If GCommit Then GGCI.BeginTransaction()


            If DeleteClient Then DeleteClient = GGCI.ExecuteQuery(strSQL)

            If GCommit Then GGCI.EndTransaction(DeleteClient)

        End If

        ' Suppression des SMI
        strSQL = "DELETE FROM SMIEditOrder"
        ' Same SMI cleanup for EditOrder; like the others, it must run before the EditOrder rows
        ' it selects through are deleted.
        strSQL = strSQL & " WHERE CompanyCode" & Client.CompanyCode.VBtoSQLEgal()
        strSQL = strSQL & " AND Order_Code IN (SELECT Order_Code FROM EditOrder"
        strSQL = strSQL & " WHERE CompanyCode" & Client.CompanyCode.VBtoSQLEgal()
        strSQL = strSQL & " AND Client_Code" & Client.Code.VBtoSQLEgal()
        strSQL = strSQL & ")"

        If GGCI.ByQuery Then
            q.DSN.Value = GGCI.DSN
            q.Query.Value = strSQL
            If DeleteClient Then DeleteClient = q.AddNew(True)
        Else
            If GCommit Then GGCI.BeginTransaction()

            If DeleteClient Then DeleteClient = GGCI.ExecuteQuery(strSQL)

            If GCommit Then GGCI.EndTransaction(DeleteClient)

        End If

        ' Suppression des SMI
        strSQL = "DELETE FROM SMIArchiveOrder"
        ' Last SMI group, for ArchiveOrder. After this, no SMI row that points at one of the
        ' client's orders remains in any of the four tables.
        strSQL = strSQL & " WHERE CompanyCode" & Client.CompanyCode.VBtoSQLEgal()
        strSQL = strSQL & " AND Order_Code IN (SELECT Order_Code FROM ArchiveOrder"
        strSQL = strSQL & " WHERE CompanyCode" & Client.CompanyCode.VBtoSQLEgal()
        strSQL = strSQL & " AND Client_Code" & Client.Code.VBtoSQLEgal()
        strSQL = strSQL & ")"

        If GGCI.ByQuery Then
            q.DSN.Value = GGCI.DSN
            q.Query.Value = strSQL
            If DeleteClient Then DeleteClient = q.AddNew(True)
        Else
            If GCommit Then GGCI.BeginTransaction()

            If DeleteClient Then DeleteClient = GGCI.ExecuteQuery(strSQL)

            If GCommit Then GGCI.EndTransaction(DeleteClient)

        End If

        ' Suppression des SO
        strSQL = "DELETE FROM SOCurrentOrder"
        ' Second pass over the same four order tables, this time for SO rows, found through the
        ' same Order_Code subqueries. These too must run before the order tables are emptied.
        strSQL = strSQL & " WHERE CompanyCode" & Client.CompanyCode.VBtoSQLEgal()
        strSQL = strSQL & " AND Order_Code IN (SELECT Order_Code FROM CurrentOrder"
        strSQL = strSQL & " WHERE CompanyCode" & Client.CompanyCode.VBtoSQLEgal()
        strSQL = strSQL & " AND Client_Code" & Client.Code.VBtoSQLEgal() & ")"

        If GGCI.ByQuery Then
            q.DSN.Value = GGCI.DSN
            q.Query.Value = strSQL
            If DeleteClient Then DeleteClient = q.AddNew(True)
        Else
            If GCommit Then GGCI.BeginTransaction()

            If DeleteClient Then DeleteClient = GGCI.ExecuteQuery(strSQL)

            If GCommit Then GGCI.EndTransaction(DeleteClient)

        End If

        ' Suppression des SO
        strSQL = "DELETE FROM SOCancelOrder"
        ' SO rows attached to the client's cancelled orders, selected through CancelOrder before
        ' that table is cleared.
        strSQL = strSQL & " WHERE CompanyCode" & Client.CompanyCode.VBtoSQLEgal()
        strSQL = strSQL & " AND Order_Code IN (SELECT Order_Code FROM CancelOrder"
        strSQL = strSQL & " WHERE CompanyCode" & Client.CompanyCode.VBtoSQLEgal()
        strSQL = strSQL & " AND Client_Code" & Client.Code.VBtoSQLEgal()
        strSQL = strSQL & ")"

        If GGCI.ByQuery Then
            q.DSN.Value = GGCI.DSN
            q.Query.Value = strSQL
            If DeleteClient Then DeleteClient = q.AddNew(True)
        Else
            If GCommit Then GGCI.BeginTransaction()


            If DeleteClient Then DeleteClient = GGCI.ExecuteQuery(strSQL)

            If GCommit Then GGCI.EndTransaction(DeleteClient)

        End If

        ' Suppression des SO
        strSQL = "DELETE FROM SOEditOrder"
        ' SO rows attached to the client's orders in EditOrder.
        strSQL = strSQL & " WHERE CompanyCode" & Client.CompanyCode.VBtoSQLEgal()
        strSQL = strSQL & " AND Order_Code IN (SELECT Order_Code FROM EditOrder"
        strSQL = strSQL & " WHERE CompanyCode" & Client.CompanyCode.VBtoSQLEgal()
        strSQL = strSQL & " AND Client_Code" & Client.Code.VBtoSQLEgal()
        strSQL = strSQL & ")"

        If GGCI.ByQuery Then
            q.DSN.Value = GGCI.DSN
            q.Query.Value = strSQL
            If DeleteClient Then DeleteClient = q.AddNew(True)
        Else
            If GCommit Then GGCI.BeginTransaction()


            If DeleteClient Then DeleteClient = GGCI.ExecuteQuery(strSQL)

            If GCommit Then GGCI.EndTransaction(DeleteClient)

        End If

        ' Suppression des SO
        strSQL = "DELETE FROM SOArchiveOrder"
        ' SO rows attached to the client's archived orders; this is the last step that needs the
        ' order tables to still hold the client's rows.
        strSQL = strSQL & " WHERE CompanyCode" & Client.CompanyCode.VBtoSQLEgal()
        strSQL = strSQL & " AND Order_Code IN (SELECT Order_Code FROM ArchiveOrder"
        strSQL = strSQL & " WHERE CompanyCode" & Client.CompanyCode.VBtoSQLEgal()
        strSQL = strSQL & " AND Client_Code" & Client.Code.VBtoSQLEgal()
        strSQL = strSQL & ")"

        If GGCI.ByQuery Then
            q.DSN.Value = GGCI.DSN
            q.Query.Value = strSQL
            If DeleteClient Then DeleteClient = q.AddNew(True)
        Else
            If GCommit Then GGCI.BeginTransaction()

            If DeleteClient Then DeleteClient = GGCI.ExecuteQuery(strSQL)

            If GCommit Then GGCI.EndTransaction(DeleteClient)

        End If

        ' The order tables are cleared only now, because every SMI and SO step above selects its
        ' rows through these tables' Order_Code values. Deleting an order table first would leave
        ' those rows unmatched.
        strSQL = "DELETE FROM CurrentOrder"
        strSQL = strSQL & " WHERE CompanyCode" & Client.CompanyCode.VBtoSQLEgal()
        strSQL = strSQL & " AND Client_Code" & Client.Code.VBtoSQLEgal()

        If GGCI.ByQuery Then
            q.DSN.Value = GGCI.DSN
            q.Query.Value = strSQL
            If DeleteClient Then DeleteClient = q.AddNew(True)
        Else
            If GCommit Then GGCI.BeginTransaction()

            If DeleteClient Then DeleteClient = GGCI.ExecuteQuery(strSQL)

            If GCommit Then GGCI.EndTransaction(DeleteClient)

        End If

        ' Cancelled orders of the client, matched directly on company and Client_Code.
        strSQL = "DELETE FROM CancelOrder"
        strSQL = strSQL & " WHERE CompanyCode" & Client.CompanyCode.VBtoSQLEgal()
        strSQL = strSQL & " AND Client_Code" & Client.Code.VBtoSQLEgal()

        If GGCI.ByQuery Then
            q.DSN.Value = GGCI.DSN
            q.Query.Value = strSQL
            If DeleteClient Then DeleteClient = q.AddNew(True)
        Else
            If GCommit Then GGCI.BeginTransaction()

            If DeleteClient Then DeleteClient = GGCI.ExecuteQuery(strSQL)

            If GCommit Then GGCI.EndTransaction(DeleteClient)

        End If

        ' Edited orders of the client, matched directly on company and Client_Code.
        strSQL = "DELETE FROM EditOrder"
        strSQL = strSQL & " WHERE CompanyCode" & Client.CompanyCode.VBtoSQLEgal()
        strSQL = strSQL & " AND Client_Code" & Client.Code.VBtoSQLEgal()

        If GGCI.ByQuery Then
            q.DSN.Value = GGCI.DSN
            q.Query.Value = strSQL
            If DeleteClient Then DeleteClient = q.AddNew(True)
        Else
            If GCommit Then GGCI.BeginTransaction()

            If DeleteClient Then DeleteClient = GGCI.ExecuteQuery(strSQL)

            If GCommit Then GGCI.EndTransaction(DeleteClient)

        End If

        ' Archived orders of the client; this finishes the order side.
        strSQL = "DELETE FROM ArchiveOrder"
        strSQL = strSQL & " WHERE CompanyCode" & Client.CompanyCode.VBtoSQLEgal()
        strSQL = strSQL & " AND Client_Code" & Client.Code.VBtoSQLEgal()

        If GGCI.ByQuery Then
            q.DSN.Value = GGCI.DSN
            q.Query.Value = strSQL
            If DeleteClient Then DeleteClient = q.AddNew(True)
        Else
            If GCommit Then GGCI.BeginTransaction()

            If DeleteClient Then DeleteClient = GGCI.ExecuteQuery(strSQL)

            If GCommit Then GGCI.EndTransaction(DeleteClient)

        End If


        ' Suppression des PMI
        strSQL = "DELETE FROM PMICurrent"
        ' PMI rows are matched on Payment_Code against the Code of the client's payment orders,
        ' not on Order_Code. They go before the payment-order tables for the same reason the SMI
        ' rows go before the order tables.
        strSQL = strSQL & " WHERE CompanyCode" & Client.CompanyCode.VBtoSQLEgal()
        strSQL = strSQL & " AND Payment_Code IN (SELECT Code FROM CurrentPaymentOrder"
        strSQL = strSQL & " WHERE CompanyCode" & Client.CompanyCode.VBtoSQLEgal()
        strSQL = strSQL & " AND Client_Code" & Client.Code.VBtoSQLEgal()
        strSQL = strSQL & ")"

        If GGCI.ByQuery Then
            q.DSN.Value = GGCI.DSN
            q.Query.Value = strSQL
            If DeleteClient Then DeleteClient = q.AddNew(True)
        Else
            If GCommit Then GGCI.BeginTransaction()

            If DeleteClient Then DeleteClient = GGCI.ExecuteQuery(strSQL)

            If GCommit Then GGCI.EndTransaction(DeleteClient)

        End If

        ' Suppression des PMI
        strSQL = "DELETE FROM PMICancel"
        ' PMI rows of cancelled payment orders, matched through CancelPaymentOrder.Code.
        strSQL = strSQL & " WHERE CompanyCode" & Client.CompanyCode.VBtoSQLEgal()
        strSQL = strSQL & " AND Payment_Code IN (SELECT Code FROM CancelPaymentOrder"
        strSQL = strSQL & " WHERE CompanyCode" & Client.CompanyCode.VBtoSQLEgal()
        strSQL = strSQL & " AND Client_Code" & Client.Code.VBtoSQLEgal()
        strSQL = strSQL & ")"

        If GGCI.ByQuery Then
            q.DSN.Value = GGCI.DSN
            q.Query.Value = strSQL
            If DeleteClient Then DeleteClient = q.AddNew(True)
        Else
            If GCommit Then GGCI.BeginTransaction()

            If DeleteClient Then DeleteClient = GGCI.ExecuteQuery(strSQL)

            If GCommit Then GGCI.EndTransaction(DeleteClient)

        End If

        ' Suppression des PMI
        strSQL = "DELETE FROM PMIEncash"
        ' PMI rows of encashed payment orders, matched through EncashPaymentOrder.Code.
        strSQL = strSQL & " WHERE CompanyCode" & Client.CompanyCode.VBtoSQLEgal()
        strSQL = strSQL & " AND Payment_Code IN (SELECT Code FROM EncashPaymentOrder"
        strSQL = strSQL & " WHERE CompanyCode" & Client.CompanyCode.VBtoSQLEgal()
        strSQL = strSQL & " AND Client_Code" & Client.Code.VBtoSQLEgal()
        strSQL = strSQL & ")"

        If GGCI.ByQuery Then
            q.DSN.Value = GGCI.DSN
            q.Query.Value = strSQL
            If DeleteClient Then DeleteClient = q.AddNew(True)
        Else
            If GCommit Then GGCI.BeginTransaction()

            If DeleteClient Then DeleteClient = GGCI.ExecuteQuery(strSQL)

            If GCommit Then GGCI.EndTransaction(DeleteClient)

        End If

        ' Suppression des PMI
        strSQL = "DELETE FROM PMIArchive"
        ' PMI rows of archived payment orders, the last group that needs the payment-order tables
        ' intact.
        strSQL = strSQL & " WHERE CompanyCode" & Client.CompanyCode.VBtoSQLEgal()
        strSQL = strSQL & " AND Payment_Code IN (SELECT Code FROM ArchivePaymentOrder"
        strSQL = strSQL & " WHERE CompanyCode" & Client.CompanyCode.VBtoSQLEgal()
        strSQL = strSQL & " AND Client_Code" & Client.Code.VBtoSQLEgal()
        strSQL = strSQL & ")"

        If GGCI.ByQuery Then
            q.DSN.Value = GGCI.DSN
            q.Query.Value = strSQL
            If DeleteClient Then DeleteClient = q.AddNew(True)
        Else
            If GCommit Then GGCI.BeginTransaction()

            If DeleteClient Then DeleteClient = GGCI.ExecuteQuery(strSQL)

            If GCommit Then GGCI.EndTransaction(DeleteClient)

        End If

        ' Suppression des PO
        strSQL = "DELETE FROM CurrentPaymentOrder"
        ' With all PMI rows gone, the four payment-order tables are cleared directly by company
        ' and Client_Code.
        strSQL = strSQL & " WHERE CompanyCode" & Client.CompanyCode.VBtoSQLEgal()
        strSQL = strSQL & " AND Client_Code" & Client.Code.VBtoSQLEgal

        If GGCI.ByQuery Then
            q.DSN.Value = GGCI.DSN
            q.Query.Value = strSQL
            If DeleteClient Then DeleteClient = q.AddNew(True)
        Else
            If GCommit Then GGCI.BeginTransaction()

            If DeleteClient Then DeleteClient = GGCI.ExecuteQuery(strSQL)

            If GCommit Then GGCI.EndTransaction(DeleteClient)

        End If

        ' Cancelled payment orders of the client.
        strSQL = "DELETE FROM CancelPaymentOrder"
        strSQL = strSQL & " WHERE CompanyCode" & Client.CompanyCode.VBtoSQLEgal()
        strSQL = strSQL & " AND Client_Code" & Client.Code.VBtoSQLEgal()

        If GGCI.ByQuery Then
            q.DSN.Value = GGCI.DSN
            q.Query.Value = strSQL
            If DeleteClient Then DeleteClient = q.AddNew(True)
        Else
            If GCommit Then GGCI.BeginTransaction()

            If DeleteClient Then DeleteClient = GGCI.ExecuteQuery(strSQL)

            If GCommit Then GGCI.EndTransaction(DeleteClient)

        End If

        ' Encashed payment orders of the client.
        strSQL = "DELETE FROM EncashPaymentOrder"
        strSQL = strSQL & " WHERE CompanyCode" & Client.CompanyCode.VBtoSQLEgal()
        strSQL = strSQL & " AND Client_Code" & Client.Code.VBtoSQLEgal()

        If GGCI.ByQuery Then
            q.DSN.Value = GGCI.DSN
            q.Query.Value = strSQL
            If DeleteClient Then DeleteClient = q.AddNew(True)
        Else
            If GCommit Then GGCI.BeginTransaction()

            If DeleteClient Then DeleteClient = GGCI.ExecuteQuery(strSQL)

            If GCommit Then GGCI.EndTransaction(DeleteClient)

        End If

        ' Archived payment orders of the client.
        strSQL = "DELETE FROM ArchivePaymentOrder"
        strSQL = strSQL & " WHERE CompanyCode" & Client.CompanyCode.VBtoSQLEgal()
        strSQL = strSQL & " AND Client_Code" & Client.Code.VBtoSQLEgal()

        If GGCI.ByQuery Then
            q.DSN.Value = GGCI.DSN
            q.Query.Value = strSQL
            If DeleteClient Then DeleteClient = q.AddNew(True)
        Else
            If GCommit Then GGCI.BeginTransaction()

            If DeleteClient Then DeleteClient = GGCI.ExecuteQuery(strSQL)

            If GCommit Then GGCI.EndTransaction(DeleteClient)

        End If

        ' More-info rows are found through a subquery that joins ClientPaymentOperation to
        ' ClientPaymentMoreInfo on company, cash state and internal reference. The subquery is
        ' restricted to operations whose ClientCompanyCode and ClientCode are this client's. It
        ' must run before the operations themselves are deleted, since it selects through them.
        strSQL = "DELETE FROM ClientPaymentMoreInfo"
        strSQL = strSQL & " WHERE ClientPaymentOperation_InternalRef IN (SELECT P.InternalRef FROM ClientPaymentOperation AS P,"
        strSQL = strSQL & " ClientPaymentMoreInfo AS MI"
        strSQL = strSQL & " WHERE P.CompanyCode=MI.ClientPaymentOperation_CompanyCode"
        strSQL = strSQL & " AND P.CashState_InternalRef=MI.ClientPaymentOperation_CashStateRef"
        strSQL = strSQL & " AND P.InternalRef=MI.ClientPaymentOperation_InternalRef"
        strSQL = strSQL & " AND P.ClientCompanyCode" & Client.CompanyCode.VBtoSQLEgal()
        strSQL = strSQL & " AND P.ClientCode" & Client.Code.VBtoSQLEgal()
        strSQL = strSQL & ")"

        If GGCI.ByQuery Then
            q.DSN.Value = GGCI.DSN
            q.Query.Value = strSQL
            If DeleteClient Then DeleteClient = q.AddNew(True)
        Else
            If GCommit Then GGCI.BeginTransaction()

            If DeleteClient Then DeleteClient = GGCI.ExecuteQuery(strSQL)

            If GCommit Then GGCI.EndTransaction(DeleteClient)

        End If

        ' Same more-info cleanup on the sale side, joined through ClientSaleOperation on company,
        ' cash state and internal reference.
        strSQL = "DELETE FROM ClientSaleMoreInfo"
        strSQL = strSQL & " WHERE ClientSaleOperation_InternalRef IN (SELECT S.InternalRef FROM ClientSaleOperation AS S,"
        strSQL = strSQL & " ClientSaleMoreInfo AS MI"
        strSQL = strSQL & " WHERE S.CompanyCode=MI.ClientSaleOperation_CompanyCode"
        strSQL = strSQL & " AND S.CashState_InternalRef=MI.ClientSaleOperation_CashStateRef"
        strSQL = strSQL & " AND S.InternalRef=ClientSaleOperation_InternalRef"
        strSQL = strSQL & " AND S.ClientCompanyCode" & Client.CompanyCode.VBtoSQLEgal()
        strSQL = strSQL & " AND S.ClientCode" & Client.Code.VBtoSQLEgal()
        strSQL = strSQL & ")"

        If GGCI.ByQuery Then
            q.DSN.Value = GGCI.DSN
            q.Query.Value = strSQL
            If DeleteClient Then DeleteClient = q.AddNew(True)
        Else
            If GCommit Then GGCI.BeginTransaction()

            If DeleteClient Then DeleteClient = GGCI.ExecuteQuery(strSQL)

            If GCommit Then GGCI.EndTransaction(DeleteClient)

        End If

        ' Operations are matched with both CompanyCode and ClientCompanyCode equal to the client's
        ' company. An operation recorded under another CompanyCode but naming this client is not
        ' removed by this statement.
        strSQL = "DELETE FROM ClientPaymentOperation"
        strSQL = strSQL & " WHERE CompanyCode" & Client.CompanyCode.VBtoSQLEgal()
        strSQL = strSQL & " AND ClientCompanyCode" & Client.CompanyCode.VBtoSQLEgal()
        strSQL = strSQL & " AND ClientCode" & Client.Code.VBtoSQLEgal()

        If GGCI.ByQuery Then
            q.DSN.Value = GGCI.DSN
            q.Query.Value = strSQL
            If DeleteClient Then DeleteClient = q.AddNew(True)
        Else
            If GCommit Then GGCI.BeginTransaction()

            If DeleteClient Then DeleteClient = GGCI.ExecuteQuery(strSQL)

            If GCommit Then GGCI.EndTransaction(DeleteClient)

        End If

        ' Sale operations of the client, with the same double company condition as the payment
        ' operations.
        strSQL = "DELETE FROM ClientSaleOperation "
        strSQL = strSQL & " WHERE CompanyCode" & Client.CompanyCode.VBtoSQLEgal()
        strSQL = strSQL & " AND ClientCompanyCode" & Client.CompanyCode.VBtoSQLEgal()
        strSQL = strSQL & " AND ClientCode" & Client.Code.VBtoSQLEgal()

        If GGCI.ByQuery Then
            q.DSN.Value = GGCI.DSN
            q.Query.Value = strSQL
            If DeleteClient Then DeleteClient = q.AddNew(True)
        Else
            If GCommit Then GGCI.BeginTransaction()

            If DeleteClient Then DeleteClient = GGCI.ExecuteQuery(strSQL)

            If GCommit Then GGCI.EndTransaction(DeleteClient)

        End If

        ' Card history of the client. BadgeHisto names its client column Client_Code.
        strSQL = "DELETE FROM BadgeHisto"
        strSQL = strSQL & " WHERE CompanyCode" & Client.CompanyCode.VBtoSQLEgal()
        strSQL = strSQL & " AND Client_Code" & Client.Code.VBtoSQLEgal()

        If GGCI.ByQuery Then
            q.DSN.Value = GGCI.DSN
            q.Query.Value = strSQL
            If DeleteClient Then DeleteClient = q.AddNew(True)
        Else
            If GCommit Then GGCI.BeginTransaction()

            If DeleteClient Then DeleteClient = GGCI.ExecuteQuery(strSQL)

            If GCommit Then GGCI.EndTransaction(DeleteClient)

        End If

        ' Mile history names its client column ClientCode, not Client_Code as in BadgeHisto, so
        ' the two conditions are not interchangeable.
        strSQL = "DELETE FROM MileHisto"
        strSQL = strSQL & " WHERE CompanyCode" & Client.CompanyCode.VBtoSQLEgal()
        strSQL = strSQL & " AND ClientCode" & Client.Code.VBtoSQLEgal()

        If GGCI.ByQuery Then
            q.DSN.Value = GGCI.DSN
            q.Query.Value = strSQL
            If DeleteClient Then DeleteClient = q.AddNew(True)
        Else
            If GCommit Then GGCI.BeginTransaction()

            If DeleteClient Then DeleteClient = GGCI.ExecuteQuery(strSQL)

            If GCommit Then GGCI.EndTransaction(DeleteClient)

        End If

        ' Family memberships of the client, removed just before the client row itself.
        strSQL = "DELETE FROM [Member]"
        strSQL = strSQL & " WHERE CompanyCode" & Client.CompanyCode.VBtoSQLEgal()
        strSQL = strSQL & " AND Client_Code" & Client.Code.VBtoSQLEgal()

        If GGCI.ByQuery Then
            q.DSN.Value = GGCI.DSN
            q.Query.Value = strSQL
            If DeleteClient Then DeleteClient = q.AddNew(True)
        Else
            If GCommit Then GGCI.BeginTransaction()

            If DeleteClient Then DeleteClient = GGCI.ExecuteQuery(strSQL)

            If GCommit Then GGCI.EndTransaction(DeleteClient)

        End If

        ' The photo file is removed only while every earlier step has succeeded. It is deleted
        ' before the Client row, and only when IsAccessible(False) on the GBasicFile returns True,
        ' so a missing file is skipped quietly.
        If DeleteClient Then
            file.Path = GGCI.PathPhoto & "\" & Client.Code.Value & ".jpg"
            If file.IsAccessible(False) Then file.Delete()
        End If

        ' The Client row goes last, after every table that refers to it by client code.
        strSQL = "DELETE FROM Client"
        strSQL = strSQL & " WHERE CompanyCode" & Client.CompanyCode.VBtoSQLEgal()
        strSQL = strSQL & " AND Code" & Client.Code.VBtoSQLEgal()

        If GGCI.ByQuery Then
            q.DSN.Value = GGCI.DSN
            q.Query.Value = strSQL
            If DeleteClient Then DeleteClient = q.AddNew(True)
        Else
            If GCommit Then GGCI.BeginTransaction()

            If DeleteClient Then DeleteClient = GGCI.ExecuteQuery(strSQL)

            If GCommit Then GGCI.EndTransaction(DeleteClient)

        End If

        ' This check sits outside both branches, so the error context is filled in for ByQuery
        ' failures too. Its Info names the client whose deletion stopped.
        If Not DeleteClient Then
            GGCI.Error.Class = "GMClient"
            GGCI.Error.Method = "DeleteClient"
            GGCI.Error.Info = Client.CompanyCode.Value & " " & Client.Code.Value
        End If


    End Function


    ''' <summary>
    ''' Renames a client from OldCode to NewCode in every table listed here, in three stages. First,
    ''' referencing rows move from OldCode to a placeholder. Next, the Client row takes NewCode.
    ''' Last, the referencing rows move from the placeholder to NewCode. Each UPDATE runs only while
    ''' all earlier ones have succeeded, and with Commit True the whole sequence, including the
    ''' photo rename, sits in one transaction. Shared, so it needs no GMClient instance.
    ''' </summary>
    Public Shared Function ChangeClientCode(ByVal CompanyCode As GBasic.GBString, _
                                            ByVal OldCode As GBasic.GBString, _
                                            ByVal NewCode As GBasic.GBString, _
                                            ByVal Commit As Boolean) As Boolean

        Dim strSQL As String
        Dim Tempo As New GBString

        ' Placeholder code written in the first stage and searched for in the third. Rows that
        ' already carry this value for the company are also moved to NewCode in the third stage,
        ' so the placeholder must not be in use as a real client code.
        Tempo.Value = "TMP"

        ' Unlike DeleteClient, a single BeginTransaction here covers all 35 UPDATE statements, and
        ' a single EndTransaction closes them at the end.
        If Commit Then
            GGCI.BeginTransaction()
        End If

        ' The first stage starts with the payment-order tables. The tables touched here are the
        ' four payment-order tables, the four order tables, the four SO tables, the two operation
        ' tables, BadgeHisto, MileHisto and Member; SMI, PMI and more-info rows are not updated.
        strSQL = "UPDATE ArchivePaymentOrder SET Client_Code=" & Tempo.VBtoSQL()
        strSQL = strSQL & " WHERE Client_Code" & OldCode.VBtoSQLEgal
        strSQL = strSQL & " AND CompanyCode" & CompanyCode.VBtoSQLEgal()
        ' The result of each UPDATE becomes the running flag, so a failure here skips every later
        ' statement and finally reaches EndTransaction as False.
        ChangeClientCode = GGCI.ExecuteQuery(strSQL)

        If ChangeClientCode Then
            strSQL = "UPDATE EncashPaymentOrder SET Client_Code=" & Tempo.VBtoSQL()
            strSQL = strSQL & " WHERE Client_Code" & OldCode.VBtoSQLEgal
            strSQL = strSQL & " AND CompanyCode" & CompanyCode.VBtoSQLEgal()
            ChangeClientCode = GGCI.ExecuteQuery(strSQL)
        End If

        If ChangeClientCode Then
            strSQL = "UPDATE CancelPaymentOrder SET Client_Code=" & Tempo.VBtoSQL()
            strSQL = strSQL & " WHERE Client_Code" & OldCode.VBtoSQLEgal
            strSQL = strSQL & " AND CompanyCode" & CompanyCode.VBtoSQLEgal()
            ChangeClientCode = GGCI.ExecuteQuery(strSQL)
        End If

        If ChangeClientCode Then
            strSQL = "UPDATE CurrentPaymentOrder SET Client_Code=" & Tempo.VBtoSQL()
            strSQL = strSQL & " WHERE Client_Code" & OldCode.VBtoSQLEgal
            strSQL = strSQL & " AND CompanyCode" & CompanyCode.VBtoSQLEgal()
            ChangeClientCode = GGCI.ExecuteQuery(strSQL)
        End If

        If ChangeClientCode Then
            ' Order tables follow the payment tables, still moving OldCode rows to the
            ' placeholder.
            strSQL = "UPDATE ArchiveOrder SET Client_Code=" & Tempo.VBtoSQL()
            strSQL = strSQL & " WHERE Client_Code" & OldCode.VBtoSQLEgal
            strSQL = strSQL & " AND CompanyCode" & CompanyCode.VBtoSQLEgal()
            ChangeClientCode = GGCI.ExecuteQuery(strSQL)
        End If

        If ChangeClientCode Then
            strSQL = "UPDATE EditOrder SET Client_Code=" & Tempo.VBtoSQL()
            strSQL = strSQL & " WHERE Client_Code" & OldCode.VBtoSQLEgal
            strSQL = strSQL & " AND CompanyCode" & CompanyCode.VBtoSQLEgal()
            ChangeClientCode = GGCI.ExecuteQuery(strSQL)
        End If

        If ChangeClientCode Then
            strSQL = "UPDATE CancelOrder SET Client_Code=" & Tempo.VBtoSQL()
            strSQL = strSQL & " WHERE Client_Code" & OldCode.VBtoSQLEgal
            strSQL = strSQL & " AND CompanyCode" & CompanyCode.VBtoSQLEgal()
            ChangeClientCode = GGCI.ExecuteQuery(strSQL)
        End If

        If ChangeClientCode Then
            strSQL = "UPDATE CurrentOrder SET Client_Code=" & Tempo.VBtoSQL()
            strSQL = strSQL & " WHERE Client_Code" & OldCode.VBtoSQLEgal
            strSQL = strSQL & " AND CompanyCode" & CompanyCode.VBtoSQLEgal()
            ChangeClientCode = GGCI.ExecuteQuery(strSQL)
        End If

        If ChangeClientCode Then
            ' SO tables keep their own Client_Code column and are renamed the same way as the
            ' order tables.
            strSQL = "UPDATE SOArchiveOrder SET Client_Code=" & Tempo.VBtoSQL()
            strSQL = strSQL & " WHERE Client_Code" & OldCode.VBtoSQLEgal
            strSQL = strSQL & " AND CompanyCode" & CompanyCode.VBtoSQLEgal()
            ChangeClientCode = GGCI.ExecuteQuery(strSQL)
        End If

        If ChangeClientCode Then
            strSQL = "UPDATE SOEditOrder SET Client_Code=" & Tempo.VBtoSQL()
            strSQL = strSQL & " WHERE Client_Code" & OldCode.VBtoSQLEgal
            strSQL = strSQL & " AND CompanyCode" & CompanyCode.VBtoSQLEgal()
            ChangeClientCode = GGCI.ExecuteQuery(strSQL)
        End If


        If ChangeClientCode Then
            strSQL = "UPDATE SOCancelOrder SET Client_Code=" & Tempo.VBtoSQL()
            strSQL = strSQL & " WHERE Client_Code" & OldCode.VBtoSQLEgal
            strSQL = strSQL & " AND CompanyCode" & CompanyCode.VBtoSQLEgal()
            ChangeClientCode = GGCI.ExecuteQuery(strSQL)
        End If

        If ChangeClientCode Then
            strSQL = "UPDATE SOCurrentOrder SET Client_Code=" & Tempo.VBtoSQL()
            strSQL = strSQL & " WHERE Client_Code" & OldCode.VBtoSQLEgal
            strSQL = strSQL & " AND CompanyCode" & CompanyCode.VBtoSQLEgal()
            ChangeClientCode = GGCI.ExecuteQuery(strSQL)
        End If

        If ChangeClientCode Then
            ' The operation tables key the client with ClientCode and ClientCompanyCode rather
            ' than Client_Code and CompanyCode, so their conditions differ from the other tables.
            strSQL = "UPDATE ClientPaymentOperation SET ClientCode=" & Tempo.VBtoSQL()
            strSQL = strSQL & " WHERE ClientCode" & OldCode.VBtoSQLEgal
            strSQL = strSQL & " AND ClientCompanyCode" & CompanyCode.VBtoSQLEgal()
            ChangeClientCode = GGCI.ExecuteQuery(strSQL)
        End If

        If ChangeClientCode Then
            strSQL = "UPDATE ClientSaleOperation SET ClientCode=" & Tempo.VBtoSQL()
            strSQL = strSQL & " WHERE ClientCode" & OldCode.VBtoSQLEgal
            strSQL = strSQL & " AND ClientCompanyCode" & CompanyCode.VBtoSQLEgal()
            ChangeClientCode = GGCI.ExecuteQuery(strSQL)
        End If


        If ChangeClientCode Then
            ' Card history moves to the placeholder with the other referencing tables, before the
            ' Client row changes.
            strSQL = "UPDATE BadgeHisto SET Client_Code=" & Tempo.VBtoSQL()
            strSQL = strSQL & " WHERE Client_Code" & OldCode.VBtoSQLEgal
            strSQL = strSQL & " AND CompanyCode" & CompanyCode.VBtoSQLEgal()
            ChangeClientCode = GGCI.ExecuteQuery(strSQL)
        End If

        If ChangeClientCode Then
            ' MileHisto uses ClientCode for the client column, as in DeleteClient.
            strSQL = "UPDATE MileHisto SET ClientCode=" & Tempo.VBtoSQL()
            strSQL = strSQL & " WHERE ClientCode" & OldCode.VBtoSQLEgal
            strSQL = strSQL & " AND CompanyCode" & CompanyCode.VBtoSQLEgal()
            ChangeClientCode = GGCI.ExecuteQuery(strSQL)
        End If


        If ChangeClientCode Then
            ' Member is the last referencing table moved in the first stage.
            strSQL = "UPDATE [Member] SET Client_Code=" & Tempo.VBtoSQL()
            strSQL = strSQL & " WHERE Client_Code" & OldCode.VBtoSQLEgal
            strSQL = strSQL & " AND CompanyCode" & CompanyCode.VBtoSQLEgal()
            ChangeClientCode = GGCI.ExecuteQuery(strSQL)
        End If

        ' At this point no table in the list still holds OldCode for this company, and none holds
        ' NewCode from this call, so the Client row can be renamed on its own.
        If ChangeClientCode Then
            strSQL = "UPDATE Client SET Code=" & NewCode.VBtoSQL()
            strSQL = strSQL & " WHERE Code" & OldCode.VBtoSQLEgal
            strSQL = strSQL & " AND CompanyCode" & CompanyCode.VBtoSQLEgal()
            ChangeClientCode = GGCI.ExecuteQuery(strSQL)
        End If

        ' The third stage starts: rows parked on the placeholder take NewCode, so no referencing
        ' row carries NewCode before the Client row does.
        If ChangeClientCode Then
            strSQL = "UPDATE ArchivePaymentOrder SET Client_Code=" & NewCode.VBtoSQL
            strSQL = strSQL & " WHERE Client_Code" & Tempo.VBtoSQLEgal
            strSQL = strSQL & " AND CompanyCode" & CompanyCode.VBtoSQLEgal()
            ChangeClientCode = GGCI.ExecuteQuery(strSQL)
        End If

        If ChangeClientCode Then
            strSQL = "UPDATE EncashPaymentOrder SET Client_Code=" & NewCode.VBtoSQL
            strSQL = strSQL & " WHERE Client_Code" & Tempo.VBtoSQLEgal
            strSQL = strSQL & " AND CompanyCode" & CompanyCode.VBtoSQLEgal()
            ChangeClientCode = GGCI.ExecuteQuery(strSQL)
        End If

        If ChangeClientCode Then
            strSQL = "UPDATE CancelPaymentOrder SET Client_Code=" & NewCode.VBtoSQL
            strSQL = strSQL & " WHERE Client_Code" & Tempo.VBtoSQLEgal
            strSQL = strSQL & " AND CompanyCode" & CompanyCode.VBtoSQLEgal()
            ChangeClientCode = GGCI.ExecuteQuery(strSQL)
        End If

        If ChangeClientCode Then
            strSQL = "UPDATE CurrentPaymentOrder SET Client_Code=" & NewCode.VBtoSQL
            strSQL = strSQL & " WHERE Client_Code" & Tempo.VBtoSQLEgal
            strSQL = strSQL & " AND CompanyCode" & CompanyCode.VBtoSQLEgal()
            ChangeClientCode = GGCI.ExecuteQuery(strSQL)
        End If

        If ChangeClientCode Then
            strSQL = "UPDATE ArchiveOrder SET Client_Code=" & NewCode.VBtoSQL
            strSQL = strSQL & " WHERE Client_Code" & Tempo.VBtoSQLEgal
            strSQL = strSQL & " AND CompanyCode" & CompanyCode.VBtoSQLEgal()
            ChangeClientCode = GGCI.ExecuteQuery(strSQL)
        End If

        If ChangeClientCode Then
            strSQL = "UPDATE EditOrder SET Client_Code=" & NewCode.VBtoSQL
            strSQL = strSQL & " WHERE Client_Code" & Tempo.VBtoSQLEgal
            strSQL = strSQL & " AND CompanyCode" & CompanyCode.VBtoSQLEgal()
            ChangeClientCode = GGCI.ExecuteQuery(strSQL)
        End If

        If ChangeClientCode Then
            strSQL = "UPDATE CancelOrder SET Client_Code=" & NewCode.VBtoSQL
            strSQL = strSQL & " WHERE Client_Code" & Tempo.VBtoSQLEgal
            strSQL = strSQL & " AND CompanyCode" & CompanyCode.VBtoSQLEgal()
            ChangeClientCode = GGCI.ExecuteQuery(strSQL)
        End If

        If ChangeClientCode Then
            strSQL = "UPDATE CurrentOrder SET Client_Code=" & NewCode.VBtoSQL
            strSQL = strSQL & " WHERE Client_Code" & Tempo.VBtoSQLEgal
            strSQL = strSQL & " AND CompanyCode" & CompanyCode.VBtoSQLEgal()
            ChangeClientCode = GGCI.ExecuteQuery(strSQL)
        End If

        If ChangeClientCode Then
            strSQL = "UPDATE SOArchiveOrder SET Client_Code=" & NewCode.VBtoSQL
            strSQL = strSQL & " WHERE Client_Code" & Tempo.VBtoSQLEgal
            strSQL = strSQL & " AND CompanyCode" & CompanyCode.VBtoSQLEgal()
            ChangeClientCode = GGCI.ExecuteQuery(strSQL)
        End If

        If ChangeClientCode Then
            strSQL = "UPDATE SOEditOrder SET Client_Code=" & NewCode.VBtoSQL
            strSQL = strSQL & " WHERE Client_Code" & Tempo.VBtoSQLEgal
            strSQL = strSQL & " AND CompanyCode" & CompanyCode.VBtoSQLEgal()
            ChangeClientCode = GGCI.ExecuteQuery(strSQL)
        End If


        If ChangeClientCode Then
            strSQL = "UPDATE SOCancelOrder SET Client_Code=" & NewCode.VBtoSQL
            strSQL = strSQL & " WHERE Client_Code" & Tempo.VBtoSQLEgal
            strSQL = strSQL & " AND CompanyCode" & CompanyCode.VBtoSQLEgal()
            ChangeClientCode = GGCI.ExecuteQuery(strSQL)
        End If

        If ChangeClientCode Then
            strSQL = "UPDATE SOCurrentOrder SET Client_Code=" & NewCode.VBtoSQL
            strSQL = strSQL & " WHERE Client_Code" & Tempo.VBtoSQLEgal
            strSQL = strSQL & " AND CompanyCode" & CompanyCode.VBtoSQLEgal()
            ChangeClientCode = GGCI.ExecuteQuery(strSQL)
        End If

        If ChangeClientCode Then
            ' Same ClientCode and ClientCompanyCode pair as in the first stage.
            strSQL = "UPDATE ClientPaymentOperation SET ClientCode=" & NewCode.VBtoSQL
            strSQL = strSQL & " WHERE ClientCode" & Tempo.VBtoSQLEgal
            strSQL = strSQL & " AND ClientCompanyCode" & CompanyCode.VBtoSQLEgal()
            ChangeClientCode = GGCI.ExecuteQuery(strSQL)
        End If

        If ChangeClientCode Then
            strSQL = "UPDATE ClientSaleOperation SET ClientCode=" & NewCode.VBtoSQL
            strSQL = strSQL & " WHERE ClientCode" & Tempo.VBtoSQLEgal
            strSQL = strSQL & " AND ClientCompanyCode" & CompanyCode.VBtoSQLEgal()
            ChangeClientCode = GGCI.ExecuteQuery(strSQL)
        End If

        If ChangeClientCode Then
            strSQL = "UPDATE BadgeHisto SET Client_Code=" & NewCode.VBtoSQL
            strSQL = strSQL & " WHERE Client_Code" & Tempo.VBtoSQLEgal
            strSQL = strSQL & " AND CompanyCode" & CompanyCode.VBtoSQLEgal()
            ChangeClientCode = GGCI.ExecuteQuery(strSQL)
        End If

        If ChangeClientCode Then
            strSQL = "UPDATE MileHisto SET ClientCode=" & NewCode.VBtoSQL
            strSQL = strSQL & " WHERE ClientCode" & Tempo.VBtoSQLEgal
            strSQL = strSQL & " AND CompanyCode" & CompanyCode.VBtoSQLEgal()
            ChangeClientCode = GGCI.ExecuteQuery(strSQL)
        End If

        If ChangeClientCode Then
            strSQL = "UPDATE [Member] SET Client_Code=" & NewCode.VBtoSQL
            strSQL = strSQL & " WHERE Client_Code" & Tempo.VBtoSQLEgal
            strSQL = strSQL & " AND CompanyCode" & CompanyCode.VBtoSQLEgal()
            ChangeClientCode = GGCI.ExecuteQuery(strSQL)
        End If

        If ChangeClientCode Then
            ' The photo file follows the code only after every database statement has succeeded.
            ' It is renamed from OldCode.jpg to NewCode.jpg with the VB runtime Rename, and only
            ' when FileIsAccessible reports the old file.
            If UpgradeSupport.GBasicGBGlobal_definst.GB.FileIsAccessible(GGCI.PathPhoto & "\" & OldCode.Value & ".jpg", False) Then
                Rename(GGCI.PathPhoto & "\" & OldCode.Value & ".jpg", GGCI.PathPhoto & "\" & NewCode.Value & ".jpg")
            End If
        End If

        ' The single transaction ends with the overall outcome, after the file rename.
        If Commit Then
            GGCI.EndTransaction(ChangeClientCode)
        End If

    End Function

    Public Function FindClientByNameSurName(ByVal CompanyCode As GBasic.GBString, ByVal Name As GBasic.GBString, ByVal SurName As GBasic.GBString, ByRef Clients As Collection) As Boolean

        ' Adds to Clients every client of the company matching Name and, when SurName is not
        ' DBNull, SurName. The conditions come from the text returned by CreateSQLLimitation. Each
        ' GClient is added under its Code as the Collection key, so a collection that already
        ' holds one of those codes makes Add throw. No match records an error and returns False,
        ' with the collection unchanged.
        Dim stmt As GMDBResultSet = Nothing
        Dim rep As Boolean = True
        Dim strSQL As String
        Dim numberRows As Integer
        Dim obj As GClient

        strSQL = "SELECT CompanyCode,Code,Name,SurName,Sex,BirthDate,Mailing,CommercialMailing,ThirdPartMailing,"
        strSQL = strSQL & "Address1,Address2,Address3,Address4,PostCode,Town,Country_ListCode, Nationality_ListCode,"
        strSQL = strSQL & "TelephonNumber,MobilNumber,FaxNumber,Mail,Identity_ListCode,IdentityNum,Comment,"
        strSQL = strSQL & "Heading_ListCode,ContractCustomer_CompanyCode,ContractCustomer_Code,"
        strSQL = strSQL & "Valid,NPAI,InsertDate,UpdateDate,ClientType,CExternalRef,CardQuantity"
        strSQL = strSQL & " FROM Client "
        strSQL = strSQL & " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal()
        strSQL = strSQL & " AND " & UpgradeSupport.GBasicGBGlobal_definst.GB.CreateSQLLimitation(True, "Name", Name.VBtoSQL(), False)
        ' A DBNull surname drops the surname condition entirely instead of matching rows whose
        ' surname is null.
        If Not IsDBNull(SurName.Value) Then
            strSQL = strSQL & " AND " & UpgradeSupport.GBasicGBGlobal_definst.GB.CreateSQLLimitation(True, "surname", SurName.VBtoSQL(), False)
        End If

        rep = GGCI.ExecuteQueryWithResult(strSQL, stmt, numberRows)

        If rep Then
            If numberRows = 0 Then
                GGCI.Error.Init(MMessage, EGGCDomain.EGGCGMClient, Error_Renamed.EFindCLient, GBasic.GDeclaration.EErrorLevel.ELError, _
                                "GMClient", "FindClient", CompanyCode.Value & " " & Name.Value)
                rep = False
            Else
                ' The loop runs from the first row to EOF, creating a fresh GClient for each row
                ' so that entries in the collection do not share fields.
                While Not stmt.EOF
                    obj = New GClient
                    InitWithResult(stmt, obj, GGCI.BaseType)
                    ' Code.Value is the collection key, which makes a client retrievable from
                    ' Clients by its code.
                    Clients.Add(obj, obj.Code.Value)
                    obj = Nothing
                    stmt.MoveNext()
                End While
                stmt.Close()
            End If
        Else
            GGCI.Error.Init(MMessage, EGGCDomain.EGGCGMClient, Error_Renamed.EFindCLient, GBasic.GDeclaration.EErrorLevel.ELError, _
                            "GMClient", "FindClient", CompanyCode.Value & " " & Name.Value)
        End If

        Return rep

    End Function

    ' Résumé  : retourne tous les clients à partir de la date de modification
    Public Function FindAllClientPerModificationDate(ByVal CompanyCode As String, ByVal lastModifDate As Date, ByVal MyMDB As GMDB) As List(Of GClient)

        ' Returns the company's clients whose UpdateDate is on or after lastModifDate, read
        ' through MyMDB. An empty list means the query ran and matched nothing, while Nothing
        ' means the query failed and an error was recorded. Callers must test for Nothing before
        ' using the list.
        Dim client As GClient
        Dim result As List(Of GClient) = New List(Of GClient)
        Dim strSQL As String
        Dim res As GMDBResultSet = Nothing
        Dim numberRows As Integer
        Dim ReturnValue As Boolean = True

        strSQL = "SELECT CompanyCode,Code,Name,SurName,Sex,BirthDate,Mailing,CommercialMailing,ThirdPartMailing,"
        strSQL = strSQL & "Address1,Address2,Address3,Address4,PostCode,Town,Country_ListCode, Nationality_ListCode,"
        strSQL = strSQL & "TelephonNumber,MobilNumber,FaxNumber,Mail,Identity_ListCode,IdentityNum,Comment,"
        strSQL = strSQL & "Heading_ListCode,ContractCustomer_CompanyCode,ContractCustomer_Code,"
        strSQL = strSQL & "Valid,NPAI,InsertDate,UpdateDate,ClientType,CExternalRef,CardQuantity"
        strSQL = strSQL & " FROM Client"
        ' The inputs here are a plain String and Date, so the shared helpers GBString.VBtoSQLEgal
        ' and GBDate.DateTimeVBtoSQL format them instead of instance methods.
        strSQL = strSQL & " WHERE CompanyCode" & GBString.VBtoSQLEgal(CompanyCode)
        ' The bound is inclusive: a client stamped exactly at lastModifDate is returned. The
        ' literal is formatted for MyMDB.BaseType, the connection that runs the query.
        strSQL = strSQL & " AND UpdateDate >=" & GBDate.DateTimeVBtoSQL(lastModifDate, MyMDB.BaseType)

        ReturnValue = MyMDB.ExecuteQueryWithResult(strSQL, res, numberRows)

        If ReturnValue Then
            If numberRows = 0 Then
                ' Zero rows returns the empty list at once; the result set is not read.
                Return result
            Else
                While Not res.EOF
                    client = New GClient
                    InitWithResult(res, client, MyMDB.BaseType)
                    result.Add(client)

                    res.MoveNext()
                End While
                res.Close()
            End If
        Else
            GGCI.Error.Init(MMessage, EGGCDomain.EGGCGMClient, Error_Renamed.EFindCLient, GBasic.GDeclaration.EErrorLevel.ELError, _
                            "GMClient", "FindAllClientPerModificationDate", _
                            CompanyCode & " " & lastModifDate.ToString)
            Return Nothing
        End If

        Return result

    End Function

    ' Résumé  : retourne tous les clients à partir nom, prénom, date de naissance ou email
    Public Function FindAllClientPerNameSurnameBirthdateMail(ByVal CompanyCode As String, ByVal Name As String, ByVal surname As String, ByVal Birthdate As Date, ByVal Mail As String, ByVal MyMDB As GMDB) As List(Of GClient)

        ' Finds a company's clients by any mix of name, surname, birth date and mail. Each
        ' supplied criterion adds an exact-match AND condition; there is no LIKE here. With every
        ' criterion empty, all clients of the company are returned. Results follow
        ' FindAllClientPerModificationDate: an empty list for no match, Nothing for a failed
        ' query.
        Dim client As GClient
        Dim result As List(Of GClient) = New List(Of GClient)
        Dim strSQL As String
        Dim res As GMDBResultSet = Nothing
        Dim numberRows As Integer
        Dim ReturnValue As Boolean = True

        strSQL = "SELECT CompanyCode,Code,Name,SurName,Sex,BirthDate,Mailing,CommercialMailing,ThirdPartMailing,"
        strSQL = strSQL & "Address1,Address2,Address3,Address4,PostCode,Town,Country_ListCode, Nationality_ListCode,"
        strSQL = strSQL & "TelephonNumber,MobilNumber,FaxNumber,Mail,Identity_ListCode,IdentityNum,Comment,"
        strSQL = strSQL & "Heading_ListCode,ContractCustomer_CompanyCode,ContractCustomer_Code,"
        strSQL = strSQL & "Valid,NPAI,InsertDate,UpdateDate,ClientType,CExternalRef,CardQuantity"
        strSQL = strSQL & " FROM Client"
        strSQL = strSQL & " WHERE CompanyCode" & GBString.VBtoSQLEgal(CompanyCode)
        ' String.IsNullOrEmpty treats Nothing and "" alike, so either one means "no name filter".
        If Not String.IsNullOrEmpty(Name) Then
            strSQL = strSQL & " AND Name" & GBString.VBtoSQLEgal(Name)
        End If
        If Not String.IsNullOrEmpty(surname) Then
            strSQL = strSQL & " AND SurName" & GBString.VBtoSQLEgal(surname)
        End If
        ' Comparing with Nothing tests against the default Date value, 1 January of year 1 at
        ' midnight, which is what marks "no birth date filter". Any other date is formatted with
        ' DateVBtoSQL, the date-only form, rather than the date-time form used for UpdateDate
        ' above.
        If Birthdate <> Nothing Then
            strSQL = strSQL & " AND BirthDate=" & GBDate.DateVBtoSQL(Birthdate, MyMDB.BaseType)
        End If
        If Not String.IsNullOrEmpty(Mail) Then
            ' Mail must match exactly as formatted by VBtoSQLEgal; no case or pattern handling is
            ' added here.
            strSQL = strSQL & " AND Mail" & GBString.VBtoSQLEgal(Mail)
        End If


        ReturnValue = MyMDB.ExecuteQueryWithResult(strSQL, res, numberRows)

        If ReturnValue Then
            If numberRows = 0 Then
                Return result
            Else
                While Not res.EOF
                    client = New GClient
                    InitWithResult(res, client, MyMDB.BaseType)
                    result.Add(client)

                    res.MoveNext()
                End While
                res.Close()
            End If
        Else
            GGCI.Error.Init(MMessage, EGGCDomain.EGGCGMClient, Error_Renamed.EFindCLient, GBasic.GDeclaration.EErrorLevel.ELError, _
                            "GMClient", "FindAllClientPerModificationDate", _
                            CompanyCode & " " & Name)
            Return Nothing
        End If

        Return result

    End Function


    ''' <summary>
    ''' Inserts a card-history row and keeps the favourite flag consistent. A new favourite card
    ''' unchecks the client's previous favourite, and a non-favourite card becomes favourite when
    ''' the client has no cards yet. For mile cards, owner and contract are also propagated through
    ''' UpdateAllMilesCards. The INSERT, the mile update and the unchecking run in that order, each
    ''' only after the previous succeeded, inside one transaction when GCommit is set.
    ''' </summary>
    Public Function AddNewBadgeHisto(ByVal BadgeHisto As GBadgeHisto, ByVal GCommit As Boolean, ByVal MyMDB As GMDB) As Boolean

        Dim unpaidCardFavouriteBadgeHisto As GBadgeHisto = Nothing
        Dim Curr_Internalref As Double
        Dim strSQL As String
        Dim rep As Boolean = True
        Dim stmt As GMDBResultSet = Nothing
        Dim numberRows As Integer

        ' The previous favourite is looked up before the INSERT. Afterwards the client would hold
        ' two favourite rows, and FindFavouriteBadgeHisto fails unless exactly one row matches.
        If BadgeHisto.Favourite.Value Then
            unpaidCardFavouriteBadgeHisto = New GBadgeHisto
            ' When no single favourite exists (none, several, or a failed query), the reference is
            ' dropped and nothing is unchecked later.
            If Not FindFavouriteBadgeHisto(BadgeHisto.CompanyCode, BadgeHisto.Client_Code, unpaidCardFavouriteBadgeHisto, MyMDB) Then
                unpaidCardFavouriteBadgeHisto = Nothing
            End If
        Else
            ' Count the number of CardBadges of the client. If equal to 0, we force the Favourite field to True.
            Dim countDone As Boolean = MyMDB.ExecuteQueryWithResult( _
               "SELECT COUNT(InternalRef) AS Quantity" + _
               " FROM BadgeHisto" + _
               " WHERE CompanyCode" + BadgeHisto.CompanyCode.VBtoSQLEgal + _
               " AND Client_Code" + BadgeHisto.Client_Code.VBtoSQLEgal, stmt, numberRows)
            ' A COUNT query returns one row, so numberRows = 1 is the normal case. For example,
            ' Quantity 0 for a client's first card forces Favourite to True, while Quantity 2
            ' leaves the flag as passed. If the count query fails, the flag is left unchanged.
            If countDone AndAlso numberRows = 1 Then
                If stmt.rdoColumns("Quantity").Value = 0 Then
                    BadgeHisto.Favourite.Value = True
                End If
            End If
        End If
        ' The new InternalRef is the value of GB.InternalRef() and is used only in the INSERT
        ' text. It is not copied into BadgeHisto.InternalRef, so the passed object keeps its
        ' previous reference.
        Curr_Internalref = UpgradeSupport.GBasicGBGlobal_definst.GB.InternalRef()
        ' CreationDate is overwritten with the current time on the passed object before the INSERT
        ' text reads it.
        BadgeHisto.CreationDate.Value = Now

        strSQL = "INSERT INTO BadgeHisto (CompanyCode,InternalRef,Client_Code,NumBadge,"
        strSQL = strSQL & "CreationDate,DeliveryDate,EndValidityDate,Valid,CauseDate,"
        strSQL = strSQL & "Cause_ListCode,CashState_InternalRef,Manual,Main_NumBadge,"
        strSQL = strSQL & "CardSystemCode,CardType,ContractCode,UnpaidCard,Favourite,MilesOwner_CompanyCode,MilesOwner_Code)"
        strSQL = strSQL & " VALUES (" & BadgeHisto.CompanyCode.VBtoSQL()
        strSQL = strSQL & "," & Curr_Internalref
        strSQL = strSQL & "," & BadgeHisto.Client_Code.VBtoSQL()
        strSQL = strSQL & "," & BadgeHisto.NumBadge.VBtoSQL()
        strSQL = strSQL & "," & BadgeHisto.CreationDate.DateTimeVBtoSQL(MyMDB.BaseType)
        strSQL = strSQL & "," & BadgeHisto.DeliveryDate.DateTimeVBtoSQL(MyMDB.BaseType)
        strSQL = strSQL & "," & BadgeHisto.EndValidityDate.DateTimeVBtoSQL(MyMDB.BaseType)
        strSQL = strSQL & "," & BadgeHisto.Valid.VBtoSQL(MyMDB.BaseType)
        strSQL = strSQL & "," & BadgeHisto.CauseDate.DateTimeVBtoSQL(MyMDB.BaseType)
        strSQL = strSQL & "," & BadgeHisto.Cause_ListCode.VBtoSQL()
        strSQL = strSQL & "," & BadgeHisto.CashState_InternalRef.VBtoSQL()
        strSQL = strSQL & "," & BadgeHisto.Manual.VBtoSQL(MyMDB.BaseType)
        strSQL = strSQL & "," & BadgeHisto.Main_NumBadge.VBtoSQL()
        ' CardSystemCode and CardType are written as integer enum values; InitBadgeHisto assigns
        ' them back from the column when not null.
        strSQL = strSQL & "," & CInt(BadgeHisto.CardSystemCode)
        strSQL = strSQL & "," & CInt(BadgeHisto.CardType)
        strSQL = strSQL & "," & BadgeHisto.ContractCode.VBtoSQL
        strSQL = strSQL & "," & BadgeHisto.UnpaidCard.VBtoSQL(MyMDB.BaseType)
        strSQL = strSQL & "," & BadgeHisto.Favourite.VBtoSQL(MyMDB.BaseType)
        strSQL = strSQL & "," & BadgeHisto.MilesOwner_CompanyCode.VBtoSQL
        strSQL = strSQL & "," & BadgeHisto.MilesOwner_Code.VBtoSQL()
        strSQL = strSQL & ")"

        ' BeginTransaction's result gates the INSERT, so with GCommit set nothing is written if
        ' the transaction could not start.
        If GCommit Then rep = MyMDB.BeginTransaction()

        If rep Then rep = MyMDB.ExecuteQuery(strSQL)
        ' Only CT_MILE cards propagate contract and owner to the client's other mile cards, using
        ' the owner and contract of the card just inserted.
        If rep AndAlso BadgeHisto.CardType = GData.GDeclaration.ECardType.CT_MILE Then
            rep = UpdateAllMilesCards(BadgeHisto.CompanyCode, BadgeHisto.Client_Code, BadgeHisto.MilesOwner_CompanyCode, BadgeHisto.MilesOwner_Code, BadgeHisto.ContractCode, MyMDB)
        End If
        If rep AndAlso Not unpaidCardFavouriteBadgeHisto Is Nothing Then
            ' The new row carries a fresh InternalRef, so unchecking by the earlier favourite's
            ' company and InternalRef cannot clear the flag just written.
            rep = UncheckOldFavouriteBadgeHisto(unpaidCardFavouriteBadgeHisto.CompanyCode, unpaidCardFavouriteBadgeHisto.InternalRef, MyMDB)
        End If
        ' The transaction ends with the combined outcome of all three steps.
        If GCommit Then MyMDB.EndTransaction(rep)

        If Not rep Then
            GGCI.Error.Class = "GMClient"
            GGCI.Error.Method = "AddNewBadgeHisto"
            GGCI.Error.Info = BadgeHisto.CompanyCode.Value & " " & BadgeHisto.Client_Code.Value
        End If

        Return rep

    End Function


    ''' <summary>
    ''' Deletes one card-history row by company and InternalRef. Another favourite is not chosen if
    ''' the deleted row was the favourite. Error context is filled in only in the non-ByQuery
    ''' branch.
    ''' </summary>
    Public Function DeleteBadgeHisto(ByVal BadgeHisto As GBadgeHisto, ByVal GCommit As Boolean) As Boolean

        Dim rep As Boolean = True
        Dim strSQL As String

        strSQL = "DELETE FROM BadgeHisto"
        strSQL = strSQL & " WHERE CompanyCode" & BadgeHisto.CompanyCode.VBtoSQLEgal
        strSQL = strSQL & " AND InternalRef" & BadgeHisto.InternalRef.VBtoSQLEgal

        If GGCI.ByQuery Then
            Dim q As New GGQuery.GQuery
            q.DSN.Value = GGCI.DSN
            q.Query.Value = strSQL
            ' rep starts True, so in this branch the statement always runs and its outcome alone
            ' decides the result.
            If rep Then rep = q.AddNew(True)
        Else
            ' A transaction is opened only in this branch and only with GCommit set;
            ' BeginTransaction's own result is not checked here.
            If GCommit Then GGCI.BeginTransaction()

            If rep Then rep = GGCI.ExecuteQuery(strSQL)

            If GCommit Then GGCI.EndTransaction(rep)


            If Not rep Then
                GGCI.Error.Class = "GMClient"
                GGCI.Error.Method = "DeleteBadgeHisto"
                GGCI.Error.Info = BadgeHisto.CompanyCode.Value & " " & BadgeHisto.Client_Code.Value
            End If
        End If

        Return rep

    End Function

    ''' <summary>
    ''' Deletes all card-history rows of a client by company and client code, following the same
    ''' ByQuery and transaction pattern as DeleteBadgeHisto. Error context is filled in only outside
    ''' ByQuery mode.
    ''' </summary>
    Public Function DeleteAllBadgeHistoOfClient(ByVal Client As GClient, _
                                                ByVal GCommit As Boolean) As Boolean

        Dim rep As Boolean = True
        Dim strSQL As String

        strSQL = "DELETE FROM BadgeHisto"
        strSQL = strSQL & " WHERE CompanyCode" & Client.CompanyCode.VBtoSQLEgal
        strSQL = strSQL & " AND Client_Code" & Client.Code.VBtoSQLEgal


        If GGCI.ByQuery Then
            Dim q As New GGQuery.GQuery
            q.DSN.Value = GGCI.DSN
            q.Query.Value = strSQL
            If rep Then rep = q.AddNew(True)
        Else
            If GCommit Then GGCI.BeginTransaction()

            If rep Then rep = GGCI.ExecuteQuery(strSQL)

            If GCommit Then GGCI.EndTransaction(rep)


            If Not rep Then
                GGCI.Error.Class = "GMClient"
                GGCI.Error.Method = "DeleteAllBadgeHistoOfClient"
                GGCI.Error.Info = Client.CompanyCode.Value & " " & Client.Code.Value
            End If
        End If

        Return rep

    End Function


    ''' <summary>
    ''' Rewrites every non-key column of one card-history row, found by CompanyCode and InternalRef.
    ''' It then applies the same follow-ups as AddNewBadgeHisto: mile-card propagation and
    ''' unchecking the previous favourite. It always runs on GGCI with GGCI.BaseType. In ByQuery
    ''' mode the follow-ups run without any transaction, and no error context is filled in.
    ''' </summary>
    Public Function UpdateBadgeHisto(ByVal BadgeHisto As GBadgeHisto, ByVal GCommit As Boolean) As Boolean

        Dim previousFavouriteTrueBadgeHisto As GBadgeHisto = Nothing
        Dim rep As Boolean = True
        Dim strSQL As String

        ' The current favourite is read before the UPDATE, while the old flag is still the only
        ' one set. If that favourite is this same row (same company and InternalRef), nothing
        ' needs unchecking; for example, re-saving the favourite card keeps it favourite.
        If BadgeHisto.Favourite.Value Then
            previousFavouriteTrueBadgeHisto = New GBadgeHisto
            ' OrElse stops when the lookup fails, so the key comparison never reads an object the
            ' lookup did not fill.
            If Not FindFavouriteBadgeHisto(BadgeHisto.CompanyCode, BadgeHisto.Client_Code, previousFavouriteTrueBadgeHisto) OrElse _
                            (BadgeHisto.CompanyCode.Value = previousFavouriteTrueBadgeHisto.CompanyCode.Value AndAlso _
                             BadgeHisto.InternalRef.Value = previousFavouriteTrueBadgeHisto.InternalRef.Value) Then
                previousFavouriteTrueBadgeHisto = Nothing
            End If
        End If


        ' Client_Code is part of the SET list, so this update can move a card to another client.
        ' CompanyCode and InternalRef form the key and stay unchanged.
        strSQL = "UPDATE BadgeHisto SET Client_Code=" & BadgeHisto.Client_Code.VBtoSQL()
        strSQL = strSQL & ", NumBadge=" & BadgeHisto.NumBadge.VBtoSQL()
        strSQL = strSQL & ", CreationDate=" & BadgeHisto.CreationDate.DateTimeVBtoSQL(GGCI.BaseType)
        strSQL = strSQL & ", DeliveryDate=" & BadgeHisto.DeliveryDate.DateTimeVBtoSQL(GGCI.BaseType)
        strSQL = strSQL & ", EndValidityDate=" & BadgeHisto.EndValidityDate.DateTimeVBtoSQL(GGCI.BaseType)
        strSQL = strSQL & ", Valid=" & BadgeHisto.Valid.VBtoSQL(GGCI.BaseType)
        strSQL = strSQL & ", CauseDate=" & BadgeHisto.CauseDate.DateTimeVBtoSQL(GGCI.BaseType)
        strSQL = strSQL & ", Manual=" & BadgeHisto.Manual.VBtoSQL(GGCI.BaseType)
        strSQL = strSQL & ", Cause_ListCode=" & BadgeHisto.Cause_ListCode.VBtoSQL()
        strSQL = strSQL & ", CashState_InternalRef=" & BadgeHisto.CashState_InternalRef.VBtoSQL()
        strSQL = strSQL & ", Main_NumBadge=" & BadgeHisto.Main_NumBadge.VBtoSQL()
        strSQL = strSQL & ", CardSystemCode=" & CInt(BadgeHisto.CardSystemCode)
        strSQL = strSQL & ", CardType=" & CInt(BadgeHisto.CardType)
        strSQL = strSQL & ", ContractCode=" & BadgeHisto.ContractCode.VBtoSQL
        strSQL = strSQL & ", UnpaidCard=" & BadgeHisto.UnpaidCard.VBtoSQL(GGCI.BaseType)
        strSQL = strSQL & ", Favourite=" & BadgeHisto.Favourite.VBtoSQL(GGCI.BaseType)
        strSQL = strSQL & ", MilesOwner_CompanyCode=" & BadgeHisto.MilesOwner_CompanyCode.VBtoSQL
        strSQL = strSQL & ", MilesOwner_Code=" & BadgeHisto.MilesOwner_Code.VBtoSQL()


        strSQL = strSQL & " WHERE CompanyCode" & BadgeHisto.CompanyCode.VBtoSQLEgal
        strSQL = strSQL & " AND InternalRef" & BadgeHisto.InternalRef.VBtoSQLEgal

        If GGCI.ByQuery Then
            Dim q As New GGQuery.GQuery
            q.DSN.Value = GGCI.DSN
            q.Query.Value = strSQL
            If rep Then rep = q.AddNew(True)

            ' For mile cards, the owner and contract just saved are pushed to the client's other
            ' mile cards on the default connection.
            If rep AndAlso BadgeHisto.CardType = GData.GDeclaration.ECardType.CT_MILE Then
                rep = UpdateAllMilesCards(BadgeHisto.CompanyCode, BadgeHisto.Client_Code, BadgeHisto.MilesOwner_CompanyCode, BadgeHisto.MilesOwner_Code, BadgeHisto.ContractCode)
            End If
            'Update every other favourite BadgeHisto of the client:
            If rep AndAlso Not previousFavouriteTrueBadgeHisto Is Nothing Then
                rep = UncheckOldFavouriteBadgeHisto(previousFavouriteTrueBadgeHisto.CompanyCode, previousFavouriteTrueBadgeHisto.InternalRef)
            End If
        Else
            ' Unlike DeleteBadgeHisto, the result of BeginTransaction gates the UPDATE here.
            If GCommit Then rep = GGCI.BeginTransaction()

            If rep Then rep = GGCI.ExecuteQuery(strSQL)

            If rep AndAlso BadgeHisto.CardType = GData.GDeclaration.ECardType.CT_MILE Then
                rep = UpdateAllMilesCards(BadgeHisto.CompanyCode, BadgeHisto.Client_Code, BadgeHisto.MilesOwner_CompanyCode, BadgeHisto.MilesOwner_Code, BadgeHisto.ContractCode)
            End If
            'Update every other favourite BadgeHisto of the client:
            If rep AndAlso Not previousFavouriteTrueBadgeHisto Is Nothing Then
                ' Unchecking happens after the UPDATE, so the two favourites briefly coexist
                ' inside the transaction and never outside it when GCommit is set.
                rep = UncheckOldFavouriteBadgeHisto(previousFavouriteTrueBadgeHisto.CompanyCode, previousFavouriteTrueBadgeHisto.InternalRef)
            End If


            If GCommit Then GGCI.EndTransaction(rep)


            If Not rep Then
                GGCI.Error.Class = "GMClient"
                GGCI.Error.Method = "UpdateBadgeHisto"
                GGCI.Error.Info = BadgeHisto.CompanyCode.Value & " " & BadgeHisto.Client_Code.Value
            End If
        End If

        Return rep

    End Function

    ''' <summary>
    ''' Loads the client's latest blocked card, meaning a row with Valid False and the greatest
    ''' CauseDate. The WHERE text is kept in strSQL1 and reused inside the MAX subquery, so both
    ''' filter exactly the same rows. Two blocked rows sharing the latest CauseDate produce two rows
    ''' and fail the exactly-one check.
    ''' </summary>
    Public Function FindLastBadgeHistoBlocked(ByVal CompanyCode As GBasic.GBString, _
                                              ByVal ClientCode As GBasic.GBString, _
                                              ByRef BadgeHisto As GBadgeHisto) As Boolean

        Dim res As GMDBResultSet = Nothing
        Dim rep As Boolean
        Dim strSQL As String
        Dim strSQL1 As String
        Dim numberRows As Integer
        Dim Valid As New GBasic.GBBoolean

        Valid.Value = False
        strSQL = "SELECT CompanyCode,InternalRef,Client_Code,NumBadge,CreationDate,DeliveryDate,"
        strSQL = strSQL & "EndValidityDate,Valid,CauseDate,Cause_ListCode,CashState_InternalRef,"
        strSQL = strSQL & "Manual,Main_NumBadge,CardSystemCode,CardType,ContractCode,UnpaidCard,Favourite,"
        strSQL = strSQL & "MilesOwner_CompanyCode,MilesOwner_Code"
        strSQL = strSQL & " FROM BadgeHisto"
        strSQL1 = " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal
        ' Valid False is rendered through a GBBoolean so the literal matches the database type.
        strSQL1 = strSQL1 & " AND Valid=" & Valid.VBtoSQL(GGCI.BaseType)
        strSQL1 = strSQL1 & " AND Client_Code" & ClientCode.VBtoSQLEgal
        strSQL = strSQL & strSQL1


        ' For example, blocked rows dated 3 and 7 March: the subquery yields 7 March, and only
        ' that row passes the outer condition.
        strSQL = strSQL & " AND CauseDate=(SELECT Max(CauseDate) FROM BadgeHisto" & strSQL1 & ")"

        rep = GGCI.ExecuteQueryWithResult(strSQL, res, numberRows)

        If rep Then
            ' Any count other than one, including zero when the client has no blocked card,
            ' records EFindLastBadgeHistoBlocked and returns False.
            If numberRows <> 1 Then
                GGCI.Error.Init(MMessage, EGGCDomain.EGGCGMClient, Error_Renamed.EFindLastBadgeHistoBlocked, GBasic.GDeclaration.EErrorLevel.ELError, _
                                "GMClient", "FindLastBadgeHistoBlocked", CompanyCode.Value)

                rep = False
            Else
                InitBadgeHisto(res, BadgeHisto)
            End If
        Else
            GGCI.Error.Init(MMessage, EGGCDomain.EGGCGMClient, Error_Renamed.EFindLastBadgeHistoBlocked, GBasic.GDeclaration.EErrorLevel.ELError, _
                            "GMClient", "FindLastBadgeHistoBlocked", CompanyCode.Value)
        End If

        If Not res Is Nothing Then
            res.Close()
        End If

        Return rep

    End Function


    ''' <summary>
    ''' Loads one card-history row by company and InternalRef; exactly one row is required,
    ''' otherwise False is returned with an EFindBadgeHisto error.
    ''' </summary>
    Public Function FindBadgeHisto(ByVal CompanyCode As GBasic.GBString, _
                                   ByVal InternalRef As GBasic.GBString, _
                                   ByRef BadgeHisto As GBadgeHisto) As Boolean

        Dim res As GMDBResultSet = Nothing
        Dim rep As Boolean = True
        Dim strSQL As String
        Dim numberRows As Integer

        strSQL = "SELECT CompanyCode,InternalRef,Client_Code,NumBadge,CreationDate,"
        strSQL = strSQL & "DeliveryDate,EndValidityDate,Valid,CauseDate,Cause_ListCode,"
        strSQL = strSQL & "CashState_InternalRef,Manual,Main_NumBadge,CardSystemCode,"
        strSQL = strSQL & "CardType,ContractCode,UnpaidCard,Favourite,"
        strSQL = strSQL & "MilesOwner_CompanyCode,MilesOwner_Code"
        strSQL = strSQL & " FROM BadgeHisto "
        strSQL = strSQL & " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal
        strSQL = strSQL & " AND InternalRef" & InternalRef.VBtoSQLEgal

        rep = GGCI.ExecuteQueryWithResult(strSQL, res, numberRows)

        If rep Then
            If numberRows <> 1 Then
                GGCI.Error.Init(MMessage, EGGCDomain.EGGCGMClient, Error_Renamed.EFindBadgeHisto, GBasic.GDeclaration.EErrorLevel.ELError, _
                                "GMClient", "FindBadgeHisto", CompanyCode.Value & " " & InternalRef.Value)

                rep = False
            Else
                InitBadgeHisto(res, BadgeHisto)
            End If
        Else
            GGCI.Error.Init(MMessage, EGGCDomain.EGGCGMClient, Error_Renamed.EFindBadgeHisto, GBasic.GDeclaration.EErrorLevel.ELError, _
                            "GMClient", "FindBadgeHisto", CompanyCode.Value & " " & InternalRef.Value)

        End If

        If Not res Is Nothing Then
            res.Close()
        End If

        Return rep

    End Function

    ''' <summary>
    ''' Convenience overload that searches on the default GGCI.MDB connection.
    ''' </summary>
    Public Function FindFavouriteBadgeHisto(ByVal Client_CompanyCode As GBasic.GBString, ByVal Client_Code As GBasic.GBString, ByRef BadgeHisto As GBadgeHisto) As Boolean
        Return FindFavouriteBadgeHisto(Client_CompanyCode, Client_Code, BadgeHisto, GGCI.MDB)
    End Function

    ''' <summary>
    ''' Loads the client's favourite card-history row. The function's own name carries the result.
    ''' When a result set comes back with other than exactly one row, False is returned and an
    ''' EFindFavouriteBadgeHisto error is recorded. AddNewBadgeHisto and UpdateBadgeHisto rely on
    ''' this exactly-one rule to find the card whose flag they must clear.
    ''' </summary>
    Public Function FindFavouriteBadgeHisto(ByVal Client_CompanyCode As GBasic.GBString, ByVal Client_Code As GBasic.GBString, ByRef BadgeHisto As GBadgeHisto, ByVal MyMDB As GMDB) As Boolean

        Dim res As GMDBResultSet = Nothing
        Dim numberRows As Integer = 0
        Dim strSQL As String

        strSQL = "SELECT CompanyCode,InternalRef,Client_Code,NumBadge,CreationDate,DeliveryDate,"
        strSQL = strSQL & "EndValidityDate,Valid,CauseDate,Cause_ListCode,CashState_InternalRef,"
        strSQL = strSQL & "Manual,Main_NumBadge,CardSystemCode,CardType,ContractCode,UnpaidCard,Favourite,MilesOwner_CompanyCode,MilesOwner_Code"
        strSQL = strSQL & " FROM BadgeHisto"
        strSQL = strSQL & " WHERE CompanyCode" & Client_CompanyCode.VBtoSQLEgal
        strSQL = strSQL & " AND Client_Code" & Client_Code.VBtoSQLEgal
        ' The GBBoolean exists only to supply the driver-specific literal for true on MyMDB.
        strSQL = strSQL & " AND Favourite=" & New GBBoolean(True).VBtoSQL(MyMDB.BaseType)

        FindFavouriteBadgeHisto = MyMDB.ExecuteQueryWithResult(strSQL, res, numberRows)

        If FindFavouriteBadgeHisto Then
            If numberRows <> 1 And Not res Is Nothing Then
                FindFavouriteBadgeHisto = False
                GGCI.Error.Init(MMessage, EGGCDomain.EGGCGMClient, Error_Renamed.EFindFavouriteBadgeHisto, GBasic.GDeclaration.EErrorLevel.ELError, _
                                "GMClient", "FindFavouriteBadgeHisto")
            Else
                InitBadgeHisto(res, BadgeHisto)
            End If
        Else
            GGCI.Error.Init(MMessage, EGGCDomain.EGGCGMClient, Error_Renamed.EFindFavouriteBadgeHisto, GBasic.GDeclaration.EErrorLevel.ELError, _
                            "GMClient", "FindFavouriteBadgeHisto")
        End If

        ' The result set is closed after the row has been copied into BadgeHisto, whichever branch
        ' ran.
        If Not res Is Nothing Then
            res.Close()
        End If
    End Function

    ''' <summary>
    ''' Fills table with the company's favourite cards, limited to clients present in the
    ''' objects-pad view under the given filters. Only CardNumber, CauseDate and Favourite carry
    ''' data; the other columns are empty strings, so the table keeps a fixed layout. createView is
    ''' passed as False, so the view must already have been built by an earlier objects-pad call for
    ''' this company and cash desk.
    ''' </summary>
    Public Function UpdateFavouriteBadgesTable(ByRef CompanyCode As GBasic.GBString, ByVal filtersFromString As Dictionary(Of String, GBasic.GBString), _
                                         ByVal filtersFromInfoList As Dictionary(Of String, GBasic.GBString), ByVal filtersFromTimePeriod As Dictionary(Of String, GBasic.GBTimePeriod), _
                                         sortDirections As Dictionary(Of String, GBasic.GDeclaration.ESortDirection), ByVal familyCodeAndCompany As GBasic.GCodeAndCompany, _
                                         isMilesAccountLimitation As Boolean, _
                                         ByRef table As DataTable) As Boolean


        Dim stmSql As String
        stmSql = "SELECT "
        ' FormatId receives fragments that close and reopen the quoted SQL literal, so the
        ' generated SQL joins the trimmed CompanyCode and Client_Code at query time. The call has
        ' the same shape as the Id expression in CreateClientsView, which is what lets the IN test
        ' below compare the two.
        stmSql = stmSql & "'" & GGBasic.FormatId(New GBString("' + RTRIM(CompanyCode) + '"), New GBString("' + RTRIM(Client_Code)")) & " AS B2CCustomerId,"
        stmSql = stmSql & " NumBadge AS CardNumber, '' AS CreationDate, '' AS DeliveryDate, '' AS EndValidityDate,"
        stmSql = stmSql & UpgradeSupport.GBasicGBGlobal_definst.GB.SQLConverter.GReplaceDateNullByNull(GGCI.BaseType, "[BadgeHisto].[CauseDate]", "CauseDate")
        stmSql = stmSql & ", '' AS CauseListCode, '' AS Contrat, '' AS ContractCode, Favourite"
        stmSql = stmSql & " FROM BadgeHisto"
        stmSql = stmSql & " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal
        stmSql = stmSql & " AND Favourite=" & New GBBoolean(True).VBtoSQL(GGCI.BaseType)
        ' The view name depends on company and cash desk, matching what CreateClientsView created.
        Dim fromSQL As System.Text.StringBuilder = New Text.StringBuilder(" FROM " & GetClientsViewTableName(CompanyCode))
        Dim tempOrderBySql As System.Text.StringBuilder = New Text.StringBuilder
        Dim tempReverseOrderBySql As System.Text.StringBuilder = New Text.StringBuilder
        Dim tempWhereSql As System.Text.StringBuilder = New Text.StringBuilder
        Dim leftOrderbySql As System.Text.StringBuilder = New Text.StringBuilder

        ' The ByRef builders are passed in parameter order select, order by, reverse order by,
        ' where. The last one, leftOrderbySql, therefore receives the WHERE clause, and the first
        ' three are not used afterwards.
        If BuildObjectsPadRequest(CompanyCode, filtersFromString, filtersFromInfoList, filtersFromTimePeriod, _
                                  sortDirections, familyCodeAndCompany, isMilesAccountLimitation, False, tempOrderBySql, tempReverseOrderBySql, tempWhereSql, leftOrderbySql) Then
            ' The same computed Id expression is tested against the view's Id column, so only
            ' cards of clients that pass the objects-pad filters remain.
            stmSql = stmSql & " AND " & "'" & GGBasic.FormatId(New GBString("' + RTRIM(CompanyCode) + '"), New GBString("' + RTRIM(Client_Code)"))
            stmSql = stmSql & " IN (SELECT Id " + fromSQL.ToString() + leftOrderbySql.ToString() + ")"

            ' ExecuteQueryWithResultNoNbr fills the DataTable directly, and its Boolean becomes
            ' the method's result.
            Return GGCI.ExecuteQueryWithResultNoNbr(stmSql, table)
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Fills table with one row per family-member pair for the company's non-empty families. Each
    ''' row carries the family's company, code and label plus the member's computed customer Id.
    ''' Members are limited to clients in the objects-pad view under the given filters, without the
    ''' mile limitation. As with UpdateFavouriteBadgesTable, the view must already exist.
    ''' </summary>
    Public Function UpdateB2CCustomerFamiliesTable(ByRef CompanyCode As GBasic.GBString, ByVal filtersFromString As Dictionary(Of String, GBasic.GBString), _
                                         ByVal filtersFromInfoList As Dictionary(Of String, GBasic.GBString), ByVal filtersFromTimePeriod As Dictionary(Of String, GBasic.GBTimePeriod), _
                                         sortDirections As Dictionary(Of String, GBasic.GDeclaration.ESortDirection), ByVal familyCodeAndCompany As GBasic.GCodeAndCompany, _
                                         ByRef table As DataTable) As Boolean


        Dim stmSql As String
        stmSql = "SELECT "
        stmSql = stmSql & "RTRIM(F.CompanyCode) AS CompanyId, RTRIM(F.Code) AS Id, RTRIM(F.Label) AS [Name],"
        stmSql = stmSql & "'" & GGBasic.FormatId(New GBString("' + RTRIM(M.CompanyCode) + '"), New GBString("' + RTRIM(M.Client_Code)")) & " AS B2CCustomerId"
        stmSql = stmSql & " FROM Family AS F, Member AS M"
        stmSql = stmSql & " WHERE F.CompanyCode" & CompanyCode.VBtoSQLEgal
        ' F.Empty must be False, so families flagged empty are left out even when they still have
        ' Member rows.
        stmSql = stmSql & " AND F.Empty=" & New GBBoolean(False).VBtoSQL(GGCI.BaseType)
        stmSql = stmSql & " AND F.CompanyCode=M.CompanyCode"
        stmSql = stmSql & " AND F.Code=M.Family_Code"

        Dim fromSQL As System.Text.StringBuilder = New Text.StringBuilder(" FROM " & GetClientsViewTableName(CompanyCode))
        Dim tempOrderBySql As System.Text.StringBuilder = New Text.StringBuilder
        Dim tempReverseOrderBySql As System.Text.StringBuilder = New Text.StringBuilder
        Dim tempWhereSql As System.Text.StringBuilder = New Text.StringBuilder
        Dim leftOrderbySql As System.Text.StringBuilder = New Text.StringBuilder

        ' As above, the last builder receives the WHERE clause that restricts members to the
        ' filtered view.
        If BuildObjectsPadRequest(CompanyCode, filtersFromString, filtersFromInfoList, filtersFromTimePeriod, _
                                  sortDirections, familyCodeAndCompany, False, False, tempOrderBySql, tempReverseOrderBySql, tempWhereSql, leftOrderbySql) Then
            stmSql = stmSql & " AND " & "'" & GBasic.GGBasic.FormatId(New GBString("' + RTRIM(M.CompanyCode) + '"), New GBString("' + RTRIM(M.Client_Code)"))
            stmSql = stmSql & " IN (SELECT Id " + fromSQL.ToString() + leftOrderbySql.ToString() + ")"

            Return GGCI.ExecuteQueryWithResultNoNbr(stmSql, table)
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Convenience overload that clears the flag on the default GGCI.MDB connection.
    ''' </summary>
    Private Function UncheckOldFavouriteBadgeHisto(ByVal Badge_CompanyCode As GBasic.GBString, ByVal Badge_InternalRef As GBasic.GBString) As Boolean
        Return UncheckOldFavouriteBadgeHisto(Badge_CompanyCode, Badge_InternalRef, GGCI.MDB)
    End Function
    ''' <summary>
    ''' Sets Favourite to False on the single row identified by company and InternalRef. It does not
    ''' check that the row was the favourite, and it opens no transaction of its own; the callers'
    ''' transactions cover it.
    ''' </summary>
    Private Function UncheckOldFavouriteBadgeHisto(ByVal Badge_CompanyCode As GBasic.GBString, ByVal Badge_InternalRef As GBasic.GBString, ByVal MyMDB As GMDB) As Boolean

        Dim strSQL As String

        strSQL = "UPDATE BadgeHisto SET Favourite=" & New GBBoolean(False).VBtoSQL(MyMDB.BaseType)
        strSQL = strSQL & " WHERE CompanyCode" & Badge_CompanyCode.VBtoSQLEgal
        strSQL = strSQL & " AND InternalRef" & Badge_InternalRef.VBtoSQLEgal

        UncheckOldFavouriteBadgeHisto = True
        UncheckOldFavouriteBadgeHisto = MyMDB.ExecuteQuery(strSQL)

    End Function

    ''' <summary>
    ''' Starts an enumeration over card-history rows, keeping the cursor in HistoResult for
    ''' FindNextBadgeHisto and loading the first row. An empty Client_Code value widens the
    ''' enumeration to every card of the company. An empty result is closed at once and reported as
    ''' False with an EFindFirstBadgeHisto error.
    ''' </summary>
    Public Function FindFirstBadgeHisto(ByVal CompanyCode As GBasic.GBString, _
                                        ByVal Client_Code As GBasic.GBString, _
                                        ByRef BadgeHisto As GBadgeHisto) As Boolean

        Dim ReturnValue As Boolean = True
        Dim strSQL As String
        Dim NumberRows As Integer

        strSQL = "SELECT CompanyCode,InternalRef,Client_Code,NumBadge,CreationDate,DeliveryDate,"
        strSQL = strSQL & "EndValidityDate,Valid,CauseDate,Cause_ListCode,CashState_InternalRef,"
        strSQL = strSQL & "Manual,Main_NumBadge,CardSystemCode,CardType,ContractCode,UnpaidCard,Favourite,"
        strSQL = strSQL & "MilesOwner_CompanyCode,MilesOwner_Code"
        strSQL = strSQL & " FROM BadgeHisto"
        strSQL = strSQL & " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal
        ' Only an empty Value drops the client condition; Client_Code itself must not be Nothing
        ' here.
        If Not Client_Code.Value = "" Then strSQL = strSQL & " AND Client_Code" & Client_Code.VBtoSQLEgal

        ReturnValue = GGCI.ExecuteQueryWithResult(strSQL, HistoResult, NumberRows)

        ' The closed empty cursor means FindNextBadgeHisto must not follow a False return.
        If NumberRows = 0 And Not HistoResult Is Nothing Then
            HistoResult.Close()
            ReturnValue = False
        End If

        If ReturnValue Then
            InitBadgeHisto(HistoResult, BadgeHisto)
        End If

        If Not ReturnValue Then
            GGCI.Error.Init(MMessage, EGGCDomain.EGGCGMClient, Error_Renamed.EFindFirstBadgeHisto, GBasic.GDeclaration.EErrorLevel.ELError, _
                            "GMClient", "FindFirstBadgeHisto")
        End If

        Return ReturnValue

    End Function


    ''' <summary>
    ''' Advances HistoResult and loads the next row; at EOF it closes the cursor and returns False
    ''' without touching BadgeHisto. It needs a prior successful FindFirstBadgeHisto.
    ''' </summary>
    Public Function FindNextBadgeHisto(ByRef BadgeHisto As GBadgeHisto) As Boolean

        Dim ReturnValue As Boolean = True

        HistoResult.MoveNext()

        If HistoResult.EOF Then
            ReturnValue = False
            HistoResult.Close()
        End If

        If ReturnValue Then
            InitBadgeHisto(HistoResult, BadgeHisto)
        End If

        Return ReturnValue

    End Function

    ''' <summary>
    ''' Copies the row under the cursor into BadgeHisto in place. Columns guarded by IsDBNull keep
    ''' the object's previous value when null: EndValidityDate, CauseDate, Cause_ListCode,
    ''' CashState_InternalRef, CardSystemCode and CardType. Callers that loop therefore create a new
    ''' GBadgeHisto per row. Every column read here must appear in the caller's SELECT, which is why
    ''' each card query lists the same 20 columns.
    ''' </summary>
    Private Sub InitBadgeHisto(ByVal myResult As GBasic.GMDBResultSet, ByRef BadgeHisto As GBadgeHisto)

        BadgeHisto.CompanyCode.SQLToVB(myResult.rdoColumns("CompanyCode").Value)
        BadgeHisto.InternalRef.SQLToVB(myResult.rdoColumns("InternalRef").Value)
        BadgeHisto.Client_Code.SQLToVB(myResult.rdoColumns("Client_Code").Value)
        BadgeHisto.NumBadge.SQLToVB(myResult.rdoColumns("NumBadge").Value)
        BadgeHisto.CreationDate.Value = myResult.rdoColumns("CreationDate").Value
        BadgeHisto.DeliveryDate.Value = myResult.rdoColumns("DeliveryDate").Value
        If Not IsDBNull(myResult.rdoColumns("EndValidityDate").Value) Then BadgeHisto.EndValidityDate.Value = myResult.rdoColumns("EndValidityDate").Value
        BadgeHisto.Valid.Value = myResult.rdoColumns("Valid").Value
        If Not IsDBNull(myResult.rdoColumns("CauseDate").Value) Then BadgeHisto.CauseDate.Value = myResult.rdoColumns("CauseDate").Value
        ' Cause_ListCode passes the column object, not its Value, to SQLToVB, unlike the text
        ' fields around it.
        If Not IsDBNull(myResult.rdoColumns("Cause_ListCode").Value) Then BadgeHisto.Cause_ListCode.SQLToVB(myResult.rdoColumns("Cause_ListCode"))
        If Not IsDBNull(myResult.rdoColumns("CashState_InternalRef").Value) Then BadgeHisto.CashState_InternalRef.SQLToVB(myResult.rdoColumns("CashState_InternalRef").Value)
        BadgeHisto.Manual.Value = myResult.rdoColumns("Manual").Value
        BadgeHisto.Main_NumBadge.SQLToVB(myResult.rdoColumns("Main_NumBadge").Value)
        BadgeHisto.UnpaidCard.Value = myResult.rdoColumns("UnpaidCard").Value
        BadgeHisto.Favourite.Value = myResult.rdoColumns("Favourite").Value
        BadgeHisto.MilesOwner_CompanyCode.SQLToVB(myResult.rdoColumns("MilesOwner_CompanyCode").Value)
        BadgeHisto.MilesOwner_Code.SQLToVB(myResult.rdoColumns("MilesOwner_Code").Value)
        ' CardSystemCode and CardType are assigned from the raw column value into enum-typed
        ' properties.
        If Not IsDBNull(myResult.rdoColumns("CardSystemCode").Value) Then BadgeHisto.CardSystemCode = myResult.rdoColumns("CardSystemCode").Value
        If Not IsDBNull(myResult.rdoColumns("CardType").Value) Then BadgeHisto.CardType = myResult.rdoColumns("CardType").Value
        BadgeHisto.ContractCode.SQLToVB(myResult.rdoColumns("ContractCode").Value)

    End Sub

    ''' <summary>
    ''' Finds a card by serial number, optionally for one client. A valid row is tried first. If
    ''' none is found and IsValid is False, any row for that card is loaded, the latest CauseDate
    ''' first. With IsValid True and no valid row, the function ends with its default False and
    ''' BadgeHisto untouched.
    ''' </summary>
    Public Function FindBadgeHistoFromClientAndSerialNumber(ByVal CompanyCode As GBasic.GBString, ByVal SerialNumber As GBasic.GBString, ByVal Client_Code As GBasic.GBString, ByVal IsValid As Boolean, ByRef BadgeHisto As GBadgeHisto) As Boolean
        Dim strSQL1 As String
        Dim strSQL As String
        Dim Res As GMDBResultSet = Nothing
        Dim NbrOfrows As Integer

        strSQL = "SELECT CompanyCode,InternalRef,Client_Code,NumBadge,CreationDate,DeliveryDate,"
        strSQL = strSQL & "EndValidityDate,Valid,CauseDate,Cause_ListCode,CashState_InternalRef,"
        strSQL = strSQL & "Manual,Main_NumBadge,CardSystemCode,CardType,ContractCode,UnpaidCard,Favourite,"
        strSQL = strSQL & "MilesOwner_CompanyCode,MilesOwner_Code"

        strSQL = strSQL & " FROM BadgeHisto WHERE CompanyCode" & CompanyCode.VBtoSQLEgal
        strSQL = strSQL & " AND NumBadge" & SerialNumber.VBtoSQLEgal
        ' A Nothing Client_Code drops the client condition, so the card is searched across all
        ' clients of the company. An object with an empty value still adds a condition.
        If Not Client_Code Is Nothing Then strSQL = strSQL & " AND Client_Code" & Client_Code.VBtoSQLEgal
        ' strSQL1 adds the Valid True condition, while strSQL stays without it for the fallback
        ' query.
        strSQL1 = strSQL & " AND Valid=" & New GBBoolean(True).VBtoSQL(GGCI.BaseType)

        ' With several valid rows, InitBadgeHisto reads the first one returned, whose order is not
        ' fixed.
        If GGCI.ExecuteQueryWithResult(strSQL1, Res, NbrOfrows) And NbrOfrows > 0 Then
            InitBadgeHisto(Res, BadgeHisto)
            FindBadgeHistoFromClientAndSerialNumber = True
            If Not Res Is Nothing Then
                Res.Close()
            End If
        ElseIf IsValid = False Then
            ' DESC on CauseDate puts the most recently blocked row first, and InitBadgeHisto reads
            ' only that first row.
            strSQL = strSQL & " ORDER BY CauseDate DESC"
            If GGCI.ExecuteQueryWithResult(strSQL, Res, NbrOfrows) And NbrOfrows > 0 Then
                InitBadgeHisto(Res, BadgeHisto)
                FindBadgeHistoFromClientAndSerialNumber = True
            Else
                FindBadgeHistoFromClientAndSerialNumber = False
            End If
            If Not Res Is Nothing Then
                Res.Close()
            End If
        End If
    End Function

    ''' <summary>
    ''' Puts in SerialNumber the trimmed NumBadge of the first card found for the client, restricted
    ''' to valid cards when OnValidOnly is set, or an empty string when there is none. The Boolean
    ''' result only says whether the query ran. There is no ORDER BY, so when the client holds
    ''' several cards the number returned depends on database order.
    ''' </summary>
    Public Function FindSerialNumberFromClient(ByVal CompanyCode As GBasic.GBString, _
                                               ByVal Client_Code As GBasic.GBString, _
                                               ByVal OnValidOnly As Boolean, _
                                               ByRef SerialNumber As GBasic.GBString) As Boolean

        Dim NbrOfrows As Integer
        Dim Res As GMDBResultSet = Nothing
        Dim strSQL As String

        strSQL = "SELECT NumBadge FROM BadgeHisto "
        strSQL = strSQL & " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal
        strSQL = strSQL & " AND Client_Code" & Client_Code.VBtoSQLEgal
        If OnValidOnly Then
            strSQL = strSQL & " AND Valid=" & New GBasic.GBBoolean(True).VBtoSQL(GGCI.BaseType)
        End If

        FindSerialNumberFromClient = GGCI.ExecuteQueryWithResult(strSQL, Res, NbrOfrows)

        If FindSerialNumberFromClient Then
            If NbrOfrows <> 0 Then
                ' Trim removes padding a fixed-width NumBadge column may carry.
                SerialNumber.Value = Trim(Res.rdoColumns("NumBadge").Value)
            Else
                SerialNumber.Value = ""
            End If
        End If

        If Not Res Is Nothing Then
            Res.Close()
        End If

    End Function

    ''' <summary>
    ''' Returns in SerialNumber the number of the client's valid favourite card. Exactly one match
    ''' yields its trimmed number; zero or several matches yield an empty string. The Boolean result
    ''' only reports whether the query ran, and SerialNumber is left unchanged when it did not.
    ''' </summary>
    Public Function FindValidFavouriteCardFromClient(ByVal CompanyCode As GBasic.GBString, _
                                               ByVal Client_Code As GBasic.GBString, _
                                               ByRef SerialNumber As GBasic.GBString) As Boolean

        Dim NbrOfrows As Integer
        Dim Res As GMDBResultSet = Nothing
        Dim strSQL As String

        strSQL = "SELECT NumBadge FROM BadgeHisto "
        strSQL = strSQL & " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal
        strSQL = strSQL & " AND Client_Code" & Client_Code.VBtoSQLEgal
        strSQL = strSQL & " AND Valid=" & New GBasic.GBBoolean(True).VBtoSQL(GGCI.BaseType)
        strSQL = strSQL & " AND Favourite=" & New GBasic.GBBoolean(True).VBtoSQL(GGCI.BaseType)

        FindValidFavouriteCardFromClient = GGCI.ExecuteQueryWithResult(strSQL, Res, NbrOfrows)

        If FindValidFavouriteCardFromClient Then
            If NbrOfrows = 1 Then
                SerialNumber.Value = Trim(Res.rdoColumns("NumBadge").Value)
            Else
                SerialNumber.Value = ""
            End If
        End If

        If Not Res Is Nothing Then
            Res.Close()
        End If

    End Function

    ''' <summary>
    ''' Marks every card-history row of the company with this serial number as invalid and stamps
    ''' CauseDate, the cause label and the Manual flag on them. The condition has no client filter,
    ''' so rows of every client that ever held the card are updated. CashState_InternalRef is
    ''' overwritten only when a non-empty value is given, so omitting it keeps the stored reference.
    ''' </summary>
    Public Function BadgeBlocked(ByVal CompanyCode As GBasic.GBString, ByVal SerialNumber As GBasic.GBString, ByVal CauseDate As GBasic.GBDate, ByVal CauseLabel As GBasic.GBString, ByVal Manual As GBasic.GBBoolean, ByVal GCommit As Boolean, Optional ByVal CashState_InternalRef As GBString = Nothing) As Boolean

        Dim Valid As New GBasic.GBBoolean
        Dim ReturnValue As Boolean = True
        Dim strSQL As String

        Valid.Value = False
        strSQL = "UPDATE BadgeHisto SET Valid=" & Valid.VBtoSQL(GGCI.BaseType)
        strSQL = strSQL & ", CauseDate=" & CauseDate.DateTimeVBtoSQL(GGCI.BaseType)
        strSQL = strSQL & ", Cause_ListCode=" & CauseLabel.VBtoSQL()
        strSQL = strSQL & ", Manual=" & Manual.VBtoSQL(GGCI.BaseType)
        ' IsNot Nothing is tested first with AndAlso, so an omitted optional argument never has
        ' its Value read.
        If CashState_InternalRef IsNot Nothing AndAlso Not CashState_InternalRef.Value = "" Then
            strSQL = strSQL & ", CashState_InternalRef=" & CashState_InternalRef.VBtoSQL()
        End If

        strSQL = strSQL & " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal
        strSQL = strSQL & " AND NumBadge" & SerialNumber.VBtoSQLEgal

        ' Same pattern as AddNewClient: a failed BeginTransaction skips the UPDATE, and
        ' EndTransaction then receives False.
        If GCommit Then
            ReturnValue = GGCI.BeginTransaction()
        End If

        If ReturnValue Then
            ReturnValue = GGCI.ExecuteQuery(strSQL)
        End If

        If GCommit Then
            GGCI.EndTransaction(ReturnValue)
        End If

        If Not ReturnValue Then
            GGCI.Error.Class = "GMClient"
            GGCI.Error.Method = "BadgeBlocked"
            GGCI.Error.Info = CompanyCode.Value & " " & SerialNumber.Value
        End If

        Return ReturnValue

    End Function

    ' Permet de savoir si le matériel est toujours valide ou non pour un client donné

    Public Function IsValid(ByVal CompanyCode As GBasic.GBString, ByVal ClientCode As GBasic.GBString, ByVal SerialNumber As GBasic.GBString) As Boolean
        ' Result flag of the query; the function's own return value is assigned separately below.
        Dim ReturnValue As Boolean
        Dim strSQL As String
        Dim NbrOfrows As Integer
        Dim rs As GMDBResultSet = Nothing
        Dim Valid As New GBasic.GBBoolean

        Valid.Value = True
        ' A Nothing serial leaves the function at its default value, False.
        If SerialNumber Is Nothing Then
            Exit Function
        Else
            ' The condition uses serial number, client and Valid True only. CompanyCode is not
            ' part of it, so a match in any company counts.
            strSQL = "SELECT NumBadge FROM BadgeHisto WHERE NumBadge" & SerialNumber.VBtoSQLEgal
            strSQL = strSQL & " AND Client_Code" & ClientCode.VBtoSQLEgal
            strSQL = strSQL & " AND Valid=" & Valid.VBtoSQL(GGCI.BaseType)
            ReturnValue = GGCI.ExecuteQueryWithResult(strSQL, rs, NbrOfrows)
            If Not rs Is Nothing Then
                rs.Close()
            End If

            If ReturnValue Then
                ' True as soon as at least one valid row matches; a failed query gives False, like
                ' no match.
                IsValid = NbrOfrows > 0
            Else
                IsValid = False
            End If
        End If
    End Function

    ''' <summary>
    ''' Returns the full path of the client's photo when IsPhotoExist finds the file, otherwise an
    ''' empty string. A backslash is added only when PathPhoto lacks one; for example, a folder
    ''' D:\Photos and client code 42 give D:\Photos\42.jpg.
    ''' </summary>
    Public Function ClientPhotoPath(ByVal ClientCode As GBasic.GBString) As String
        If IsPhotoExist(ClientCode) Then
            Dim path As String = GGCI.PathPhoto
            If Microsoft.VisualBasic.Right(path, 1) <> "\" Then
                path = path + "\"
            End If
            Return path + ClientCode.Value + ".jpg"
        Else
            Return ""
        End If

    End Function
    ''' <summary>
    ''' Checks for &lt;PathPhoto&gt;\&lt;code&gt;.jpg on disk with Dir, adding the separating
    ''' backslash only when needed. Any runtime error raised by Dir, for instance for a malformed
    ''' path, jumps to notDefined and yields False rather than propagating.
    ''' </summary>
    Public Function IsPhotoExist(ByRef ClientCode As GBasic.GBString) As Boolean

        Dim vFind As String
        Dim PhotoName As String

        PhotoName = GGCI.PathPhoto
        If Microsoft.VisualBasic.Right(PhotoName, 1) <> "\" Then
            PhotoName = PhotoName + "\"
        End If
        PhotoName = PhotoName + ClientCode.Value + ".jpg"

        On Error GoTo notDefined
        ' Dir returns an empty string when no file matches, so a non-empty result means the file
        ' exists. FileAttribute.Normal restricts the match to ordinary files.
        vFind = Dir(PhotoName, FileAttribute.Normal)
        ' Error trapping is switched off again right after the call, so only Dir is covered by the
        ' jump to notDefined.
        On Error GoTo 0
        IsPhotoExist = Not vFind = ""

        Exit Function
notDefined:

        IsPhotoExist = False

    End Function


    ''' <summary>
    ''' Finds which client held card NumBadge on OperationDate, starting from a valid row delivered
    ''' on or before that date. If that row has a CauseDate, the query is repeated keeping only rows
    ''' whose CauseDate is on or after OperationDate. Client_Code is empty when the query finds no
    ''' row.
    ''' </summary>
    Public Function FindClientFromOperationDate(ByVal CompanyCode As GBasic.GBString, ByVal NumBadge As GBasic.GBString, ByVal OperationDate As GBasic.GBDate, ByRef Client_Code As GBasic.GBString) As Boolean
        Dim strSQL As String
        Dim NbrOfrows As Integer
        Dim rs As GMDBResultSet = Nothing
        Dim Valid As New GBasic.GBBoolean
        Dim dateAnnulation As New GBDate
        Dim solded As Boolean = True

        Valid.Value = True
        ' CauseDate is selected so the first row can show whether the card was blocked after
        ' delivery.
        strSQL = "SELECT Client_Code,NumBadge,CauseDate FROM BadgeHisto "
        strSQL &= " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal
        strSQL &= " AND NumBadge" & NumBadge.VBtoSQLEgal
        strSQL &= " AND DeliveryDate<=" & OperationDate.DateTimeVBtoSQL(GGCI.BaseType)
        strSQL &= " AND Valid=" & Valid.VBtoSQL(GGCI.BaseType)

        solded = GGCI.ExecuteQueryWithResult(strSQL, rs, NbrOfrows)

        If solded Then
            ' The Integer count is used directly as a condition, so any non-zero number of rows
            ' counts as True.
            If NbrOfrows Then
                ' Only the first row's CauseDate decides whether the narrower second query is run.
                dateAnnulation.SQLToVB(rs.rdoColumns("CauseDate"))
                If Not dateAnnulation.DateIsNull() Then
                    ' The first result set is closed before rs is reused for the second query.
                    rs.Close()
                    ' Appending to strSQL keeps every earlier condition, so the second query is
                    ' the first one plus the CauseDate bound. For example, a card delivered on 1
                    ' May and blocked on 10 May, with an operation on 5 May, passes both queries,
                    ' while an operation on 12 May does not.
                    strSQL &= " AND CauseDate>=" & OperationDate.DateTimeVBtoSQL(GGCI.BaseType)
                    solded = GGCI.ExecuteQueryWithResult(strSQL, rs, NbrOfrows)
                End If
                ' When the second query was skipped, rs and NbrOfrows still hold the first query's
                ' rows, so the client code comes from that result.
                If solded AndAlso NbrOfrows > 0 Then
                    Client_Code.SQLToVB(rs.rdoColumns("Client_Code").Value)
                Else
                    Client_Code.Value = ""
                End If
            Else
                Client_Code.Value = ""
            End If

        End If
        ' The return value only reports whether the queries ran; "no holder found" shows up as an
        ' empty Client_Code, not as False.
        FindClientFromOperationDate = solded
        If Not rs Is Nothing Then
            rs.Close()
        End If
    End Function

    ''' <summary>
    ''' Moves a client's sales and then payments from the given source work tables to the
    ''' destination ones, through MOrder and MPaymentOrder with ArchiveDate. Each of those calls
    ''' receives False as its commit flag, so the optional transaction opened here is the only one
    ''' and covers both transfers. Payments are moved only if the sales transfer succeeded.
    ''' </summary>
    Public Function TransferSaleAndPayment(ByRef Client As GClient, ByRef ArchiveDate As GBasic.GBDate, _
                                           ByRef SaleSourceTable As GDeclaration.EOrderWorkTable, _
                                           ByRef SaleDestinationTable As GDeclaration.EOrderWorkTable, _
                                           ByRef PaymentSourceTable As GDeclaration.EPaymentOrderWorkTable, _
                                           ByRef PaymentDestinationTable As GDeclaration.EPaymentOrderWorkTable, _
                                           ByRef GCommit As Boolean) As Boolean

        TransferSaleAndPayment = True

        If GCommit Then
            TransferSaleAndPayment = GGCI.BeginTransaction()
        End If

        'Sale
        TransferSaleAndPayment = MOrder.TransferAllFromClient(Client, ArchiveDate, _
                                                              SaleSourceTable, SaleDestinationTable, False)
        'Payment
        If TransferSaleAndPayment Then
            ' Runs only after the sales transfer succeeded, keeping sales and payments in step.
            TransferSaleAndPayment = MPaymentOrder.TransferAllFromClient(Client, ArchiveDate, _
                                                                         PaymentSourceTable, PaymentDestinationTable, False)
        End If

        ' EndTransaction receives the combined outcome of both transfers.
        If GCommit Then
            GGCI.EndTransaction(TransferSaleAndPayment)
        End If

    End Function


    ''' <summary>
    ''' Stores the file &lt;PathPhoto&gt;\&lt;Code&gt;.jpg in the Client table's Photo column
    ''' through GGCI.UpdateBlob. The row is selected by Code only, not by CompanyCode, so clients
    ''' sharing a code across companies all receive it. An empty code skips the call and returns
    ''' False.
    ''' </summary>
    Public Function AddNewPicture(ByVal Client As GClient) As Boolean
        Dim rep As Boolean
        If Not Client.Code.Value = "" Then
            rep = GGCI.UpdateBlob("Client", "Photo", "WHERE Code" & Client.Code.VBtoSQLEgal, GGCI.PathPhoto & "\" & Client.Code.Value & ".jpg")
        End If
        Return rep
    End Function

    ''' <summary>
    ''' Sets Photo to NULL on every client row that has one, across all companies. The files on disk
    ''' are not touched. The function's name is its success flag, and error context is filled in
    ''' only outside ByQuery mode.
    ''' </summary>
    Public Function DeleteAllPicture(ByVal GCommit As Boolean) As Boolean

        Dim strSQL As String

        DeleteAllPicture = True

        strSQL = "UPDATE Client SET Photo=NULL"
        strSQL = strSQL & " WHERE Photo IS NOT NULL"

        If GGCI.ByQuery Then
            Dim q As New GGQuery.GQuery
            q.DSN.Value = GGCI.DSN
            q.Query.Value = strSQL
            If DeleteAllPicture Then DeleteAllPicture = q.AddNew(True)
        Else
            If GCommit Then GGCI.BeginTransaction()

            If DeleteAllPicture Then DeleteAllPicture = GGCI.ExecuteQuery(strSQL)

            If GCommit Then GGCI.EndTransaction(DeleteAllPicture)


            If Not DeleteAllPicture Then
                GGCI.Error.Class = "GMClient"
                GGCI.Error.Method = "DeleteAllPicture"
                GGCI.Error.Info = ""
            End If
        End If

    End Function

    ''' <summary>
    ''' Sets Photo to NULL for one client, identified by company and code. The photo file on disk is
    ''' left in place, unlike in DeleteClient.
    ''' </summary>
    Public Function DeletePicture(ByVal Client As GClient, ByVal GCommit As Boolean) As Boolean

        Dim strSQL As String

        DeletePicture = True

        strSQL = "UPDATE Client SET Photo=NULL"
        strSQL = strSQL & " WHERE CompanyCode" & Client.CompanyCode.VBtoSQLEgal
        strSQL = strSQL & " AND Code" & Client.Code.VBtoSQLEgal

        If GGCI.ByQuery Then
            Dim q As New GGQuery.GQuery
            q.DSN.Value = GGCI.DSN
            q.Query.Value = strSQL
            If DeletePicture Then DeletePicture = q.AddNew(True)
        Else
            If GCommit Then GGCI.BeginTransaction()

            If DeletePicture Then DeletePicture = GGCI.ExecuteQuery(strSQL)

            If GCommit Then GGCI.EndTransaction(DeletePicture)


            If Not DeletePicture Then
                GGCI.Error.Class = "GMClient"
                GGCI.Error.Method = "DeletePicture"
                ' This method separates company and code with a dash in Info, where the others use
                ' a space.
                GGCI.Error.Info = Client.CompanyCode.Value & "-" & Client.Code.Value
            End If
        End If

    End Function

    ''' <summary>
    ''' True when a card-history row of this client has SerialNumber as its Main_NumBadge. A Nothing
    ''' serial leaves the default False. The CompanyCode parameter is not used in the query, so rows
    ''' of any company count.
    ''' </summary>
    Public Function IsClone(ByVal CompanyCode As GBasic.GBString, ByVal ClientCode As GBasic.GBString, ByVal SerialNumber As GBasic.GBString) As Boolean
        Dim ReturnValue As Boolean
        Dim strSQL As String
        Dim NbrOfrows As Integer
        Dim rs As GMDBResultSet = Nothing

        If SerialNumber Is Nothing Then
            Exit Function
        Else
            strSQL = "SELECT Main_NumBadge FROM BadgeHisto WHERE Main_NumBadge" & SerialNumber.VBtoSQLEgal
            strSQL = strSQL & " AND Client_Code" & ClientCode.VBtoSQLEgal
            ReturnValue = GGCI.ExecuteQueryWithResult(strSQL, rs, NbrOfrows)

            If ReturnValue Then
                IsClone = NbrOfrows > 0
            Else
                IsClone = False
            End If

            If Not rs Is Nothing Then
                rs.Close()
            End If
        End If
    End Function

    ''' <summary>
    ''' Fills table with one 50-row page of the objects-pad view. It rebuilds the view, counts the
    ''' filtered rows and derives the page count. It then wraps the view in TOP subqueries, aliased
    ''' back to the view name so that the outer select list, WHERE and ORDER BY still resolve
    ''' unchanged. With no filter and no family, only the column layout is returned. Column captions
    ''' are then localized.
    ''' </summary>
    Public Function UpdateObjectsPadTable(ByVal companyCode As GBString, ByVal filtersFromString As Dictionary(Of String, GBasic.GBString), _
                                          ByVal filtersFromInfoList As Dictionary(Of String, GBasic.GBString), ByVal filtersFromTimePeriod As Dictionary(Of String, GBasic.GBTimePeriod), _
                                          sortDirections As Dictionary(Of String, GBasic.GDeclaration.ESortDirection), ByVal currentPageNumber As Integer, _
                                          ByRef table As DataTable, ByRef filteredObjectsNumber As Integer, ByVal familyCodeAndCompany As GBasic.GCodeAndCompany, _
                                          isMilesAccountLimitation As Boolean) As Boolean

        Dim selectSQL As System.Text.StringBuilder = New Text.StringBuilder()
        Dim orderbySQL As System.Text.StringBuilder = New Text.StringBuilder()
        Dim reverseOrderbySQL As System.Text.StringBuilder = New Text.StringBuilder()
        Dim whereSQL As System.Text.StringBuilder = New Text.StringBuilder()
        Dim fromSQL As String
        Dim leftFromSQL As System.Text.StringBuilder
        Dim filtersDefined As Boolean
        Dim totalPagesNumber As Integer

        ' createView True recreates the view before anything reads it. The Boolean result is not
        ' checked, and the four builders are replaced through ByRef.
        BuildObjectsPadRequest(companyCode, filtersFromString, filtersFromInfoList, _
                               filtersFromTimePeriod, sortDirections, familyCodeAndCompany, isMilesAccountLimitation, True, selectSQL, orderbySQL, reverseOrderbySQL, whereSQL)
        fromSQL = GetClientsViewTableName(companyCode)
        ' A family counts as a filter only when both its Code and its CompanyCode are non-empty.
        filtersDefined = ExistAtLeastOneFilter(filtersFromString, filtersFromInfoList, filtersFromTimePeriod) _
                        OrElse (Not familyCodeAndCompany Is Nothing _
                                AndAlso Not String.IsNullOrEmpty(familyCodeAndCompany.Code) _
                                AndAlso Not String.IsNullOrEmpty(familyCodeAndCompany.CompanyCode))

        If filtersDefined Then
            filteredObjectsNumber = 0
            ' The count uses the full WHERE, the company condition plus the filters, so it is the
            ' number of rows the pages cover.
            Dim countSql As System.Text.StringBuilder = New Text.StringBuilder("SELECT COUNT(*) FROM " & fromSQL & " " & whereSQL.ToString())
            Dim recCounter As DataTable = Nothing
            If GGCI.ExecuteQueryWithResultNoNbr(countSql.ToString(), recCounter) = True Then
                ' The first cell of the count result; it stays 0 if the count query fails.
                filteredObjectsNumber = recCounter.Rows(0).Item(0)
            End If
            'calculate the number of pages
            totalPagesNumber = 0
            ' The page count rounds up and is never below one. For example, 0 rows give 1 page,
            ' 100 rows give 2, and 101 rows give 3.
            If filteredObjectsNumber = 0 Then
                totalPagesNumber = 1
            ElseIf filteredObjectsNumber Mod 50 = 0 Then
                totalPagesNumber = (filteredObjectsNumber \ 50)
            Else
                totalPagesNumber = (filteredObjectsNumber \ 50) + 1
            End If

            leftFromSQL = New System.Text.StringBuilder
            ' whereSQL always starts with the company condition from BuildObjectsPadRequest, so
            ' its length is never zero here. In practice a negative page number is what selects
            ' the unpaged read of the whole view.
            If whereSQL.Length = 0 OrElse currentPageNumber < 0 Then
                leftFromSQL.Append(" FROM " & fromSQL)
            Else
                ' Page 1 is simply the first 50 rows in forward sort order.
                If currentPageNumber = 1 Then
                    leftFromSQL.Append(" FROM (SELECT TOP ")
                    leftFromSQL.Append((50).ToString())
                    leftFromSQL.Append(" c.* FROM " & fromSQL & " AS c")
                    If whereSQL.Length > 0 Then
                        Dim tempLeftWhereSQL = New System.Text.StringBuilder(whereSQL.ToString())
                        ' The WHERE and ORDER BY texts prefix columns with the view name.
                        ' Replacing that prefix with the inner alias lets the same clauses run
                        ' inside the subquery.
                        tempLeftWhereSQL.Replace(fromSQL & ".", "c.")
                        leftFromSQL.Append(tempLeftWhereSQL.ToString())
                    End If
                    Dim tempLeftOrderbySQL As System.Text.StringBuilder = New Text.StringBuilder(orderbySQL.ToString())
                    tempLeftOrderbySQL.Replace(fromSQL & ".", "c.")
                    leftFromSQL.Append(tempLeftOrderbySQL.ToString())
                    ' The subquery takes the view's name as its alias, so the outer clauses built
                    ' with that prefix apply to the 50 selected rows.
                    leftFromSQL.Append(") AS " & fromSQL)
                ElseIf currentPageNumber = totalPagesNumber Then
                    'last page
                    Dim lastcount As Integer = filteredObjectsNumber - (totalPagesNumber - 1) * 50
                    ' lastcount is the number of rows on the last page. For example, 120 rows over
                    ' 3 pages give 120 - 2 x 50 = 20, and 150 rows give 50.
                    If lastcount = 0 Then lastcount = 50

                    ' TOP lastcount in reverse order picks the final rows of the sort, and the
                    ' outer forward ORDER BY puts them back in display order.
                    leftFromSQL.Append(" FROM (SELECT TOP " & lastcount.ToString() & " c.* FROM " & fromSQL & " AS c")
                    If whereSQL.Length > 0 Then
                        Dim tempLeftWhereSQL = New System.Text.StringBuilder(whereSQL.ToString())
                        tempLeftWhereSQL.Replace(fromSQL & ".", "c.")
                        leftFromSQL.Append(tempLeftWhereSQL.ToString())
                    End If
                    Dim tempLeftReverseOrderbySQL As System.Text.StringBuilder = New Text.StringBuilder(reverseOrderbySQL.ToString())
                    tempLeftReverseOrderbySQL.Replace(fromSQL & ".", "c.")
                    leftFromSQL.Append(tempLeftReverseOrderbySQL.ToString())
                    leftFromSQL.Append(") AS " & fromSQL)
                Else
                    ' / is floating-point division, so with 5 pages, page 3 (above 2.5) is read
                    ' from the end. The inner query takes the last limitCount rows in reverse
                    ' order, and the middle TOP 50 in forward order keeps the first 50 of those.
                    ' For example, with 500 rows and page 8, 500 - 7 x 50 = 150 rows are taken,
                    ' and the kept rows are 351 to 400.
                    If currentPageNumber > totalPagesNumber / 2 Then
                        Dim limitCount As Integer = filteredObjectsNumber - (currentPageNumber - 1) * 50
                        leftFromSQL.Append(" FROM (SELECT TOP ")
                        leftFromSQL.Append((50))
                        leftFromSQL.Append(" c1.* FROM (SELECT TOP ")
                        leftFromSQL.Append(limitCount.ToString())
                        leftFromSQL.Append(" c2.* FROM " & fromSQL & " AS c2")
                        If whereSQL.Length > 0 Then
                            Dim tempLeftWhereSQL = New System.Text.StringBuilder(whereSQL.ToString())
                            tempLeftWhereSQL.Replace(fromSQL & ".", "c2.")
                            leftFromSQL.Append(tempLeftWhereSQL.ToString())
                        End If
                        Dim tempLeftReverseOrderbySQL As System.Text.StringBuilder = New Text.StringBuilder(reverseOrderbySQL.ToString())
                        tempLeftReverseOrderbySQL.Replace(fromSQL & ".", "c2.")
                        leftFromSQL.Append(tempLeftReverseOrderbySQL.ToString())
                        leftFromSQL.Append(") AS c1 ")
                        ' The filter is applied again on the middle alias, which repeats the
                        ' condition the inner query already enforced.
                        If whereSQL.Length > 0 Then
                            Dim tempLeftWhereSQL As System.Text.StringBuilder = New Text.StringBuilder(whereSQL.ToString())
                            tempLeftWhereSQL.Replace(fromSQL & ".", "c1.")
                            leftFromSQL.Append(tempLeftWhereSQL.ToString())
                        End If
                        Dim tempLeftOrderBySQL As System.Text.StringBuilder = New Text.StringBuilder(orderbySQL.ToString())
                        tempLeftOrderBySQL.Replace(fromSQL & ".", "c1.")
                        leftFromSQL.Append(tempLeftOrderBySQL.ToString())
                        leftFromSQL.Append(") AS " & fromSQL)
                    Else
                        'first half of the pages
                        Dim limitCount As Integer = (currentPageNumber) * 50
                        ' Pages in the first half are read from the start. The inner query takes
                        ' the first currentPage x 50 rows, and the middle query keeps the last 50
                        ' of them through the reverse order. For example, page 3 takes 150 rows
                        ' and keeps rows 101 to 150, which the outermost ORDER BY returns to
                        ' forward order.
                        leftFromSQL.Append(" FROM (SELECT TOP ")
                        leftFromSQL.Append((50))
                        leftFromSQL.Append(" c1.* FROM (SELECT TOP ")
                        leftFromSQL.Append(limitCount.ToString())
                        leftFromSQL.Append(" c2.* FROM " & fromSQL & " AS c2")
                        If whereSQL.Length > 0 Then
                            Dim tempLeftWhereSQL = New System.Text.StringBuilder(whereSQL.ToString())
                            tempLeftWhereSQL.Replace(fromSQL & ".", "c2.")
                            leftFromSQL.Append(tempLeftWhereSQL.ToString())
                        End If
                        Dim tempLeftOrderBySQL As System.Text.StringBuilder = New Text.StringBuilder(orderbySQL.ToString())
                        tempLeftOrderBySQL.Replace(fromSQL & ".", "c2.")
                        leftFromSQL.Append(tempLeftOrderBySQL.ToString())
                        leftFromSQL.Append(") AS c1 ")
                        If whereSQL.Length > 0 Then
                            Dim tempLeftWhereSQL = New System.Text.StringBuilder(whereSQL.ToString())
                            tempLeftWhereSQL.Replace(fromSQL & ".", "c1.")
                            leftFromSQL.Append(tempLeftWhereSQL.ToString())
                        End If
                        Dim tempLeftReverseOrderbySQL As System.Text.StringBuilder = New Text.StringBuilder(reverseOrderbySQL.ToString())
                        tempLeftReverseOrderbySQL.Replace(fromSQL & ".", "c1.")
                        leftFromSQL.Append(tempLeftReverseOrderbySQL.ToString())
                        leftFromSQL.Append(") AS " & fromSQL)
                    End If
                End If
            End If
            ' The final statement combines the select list, the paged FROM, the WHERE on the view
            ' name and the forward ORDER BY; a failure returns False before captions are set.
            If Not GGCI.ExecuteQueryWithResultNoNbr(selectSQL.ToString() & leftFromSQL.ToString() & whereSQL.ToString() & orderbySQL.ToString(), table) Then
                Return False
            End If
        Else
            filteredObjectsNumber = 0
            ' WHERE 1=2 returns no rows but still gives the table its columns, so the caption loop
            ' below has columns to label.
            If Not GGCI.ExecuteQueryWithResultNoNbr(selectSQL.ToString() + " FROM " + fromSQL + " WHERE 1=2", table) Then
                Return False
            End If
        End If

        'Update the caption of the columns
        For Each column As DataColumn In table.Columns
            ' Captions are matched on column names from the select list, using message identifiers
            ' from Error_Renamed; a column missing from this list keeps its default caption.
            Select Case column.ColumnName
                Case "Code"
                    column.Caption = MMessage.FindMessage(EGGCDomain.EGGCGMClient, Error_Renamed.EColumnCode)
                Case "Name"
                    column.Caption = MMessage.FindMessage(EGGCDomain.EGGCGMClient, Error_Renamed.EColumnName)
                Case "SurName"
                    column.Caption = MMessage.FindMessage(EGGCDomain.EGGCGMClient, Error_Renamed.EColumnFirstname)
                Case "PostCode"
                    column.Caption = MMessage.FindMessage(EGGCDomain.EGGCGMClient, Error_Renamed.EColumnZipCode)
                Case "Town"
                    column.Caption = MMessage.FindMessage(EGGCDomain.EGGCGMClient, Error_Renamed.EColumnTown)
                Case "CountryLabel"
                    column.Caption = MMessage.FindMessage(EGGCDomain.EGGCGMClient, Error_Renamed.EColumnCountry)
                Case "ClientTypeLabel"
                    column.Caption = MMessage.FindMessage(EGGCDomain.EGGCGMClient, Error_Renamed.EColumnClientType)
                Case "ContractCustomerLabel"
                    column.Caption = MMessage.FindMessage(EGGCDomain.EGGCGMClient, Error_Renamed.EColumnContractCustomer)
                Case "CExternalRef"
                    column.Caption = MMessage.FindMessage(EGGCDomain.EGGCGMClient, Error_Renamed.EColumnExternalReference)
                Case "BirthDate"
                    column.Caption = MMessage.FindMessage(EGGCDomain.EGGCGMClient, Error_Renamed.EColumnBirthDate)
            End Select
        Next

        Return True

    End Function

    ''' <summary>
    ''' Total count for the objects pad, ignoring the text, list and date filters. A failed count
    ''' query returns 0, which callers cannot tell apart from an empty company.
    ''' </summary>
    Public Function GetTotalObjectsNumber(ByVal companyCode As GBasic.GBString, ByVal familyCodeAndCompany As GBasic.GCodeAndCompany, _
                                          isMilesAccountLimitation As Boolean) As Integer
        Dim recCounter As DataTable = Nothing
        Dim countSql As String

        ' The first branch is taken unless a family is given; with one, the second branch is taken
        ' when isMilesAccountLimitation is True and the third (the family's members) otherwise.
        If Not (Not familyCodeAndCompany Is Nothing _
                AndAlso Not String.IsNullOrEmpty(familyCodeAndCompany.Code) _
                AndAlso Not String.IsNullOrEmpty(familyCodeAndCompany.CompanyCode)) Then
            countSql = "SELECT COUNT(*) FROM Client WHERE CompanyCode" + companyCode.VBtoSQLEgal
        ElseIf isMilesAccountLimitation = True Then
            ' This count keeps clients that have mile history but no CT_MILE card with both
            ' MilesOwner columns null.
            countSql = "SELECT COUNT(*) FROM Client WHERE CompanyCode" + companyCode.VBtoSQLEgal
            countSql = countSql & " AND NOT EXISTS (SELECT * FROM BadgeHisto"
            countSql = countSql & " WHERE BadgeHisto.CompanyCode=Client.CompanyCode"
            countSql = countSql & " AND BadgeHisto.Client_Code=Client.Code"
            countSql = countSql & " AND BadgeHisto.CardType =" & CInt(GData.GDeclaration.ECardType.CT_MILE)
            countSql = countSql & " AND BadgeHisto.MilesOwner_CompanyCode IS NULL"
            countSql = countSql & " AND BadgeHisto.MilesOwner_Code IS NULL)"
            countSql = countSql & " AND EXISTS (SELECT * FROM MileHisto WHERE MileHisto.CompanyCode=Client.CompanyCode"
            countSql = countSql & " AND MileHisto.ClientCode=Client.Code)"
        Else
            ' Family members are counted by joining Client to Member on client code, with the
            ' family's own company and code as the membership condition.
            countSql = "SELECT COUNT(*) FROM Client AS c, [Member] AS m WHERE c.CompanyCode" + companyCode.VBtoSQLEgal
            countSql = countSql & " AND c.Code = m.Client_Code"
            countSql = countSql & " AND m.CompanyCode" + New GBString(familyCodeAndCompany.CompanyCode).VBtoSQLEgal
            countSql = countSql & " AND m.Family_Code" + New GBString(familyCodeAndCompany.Code).VBtoSQLEgal
        End If
        If GGCI.ExecuteQueryWithResultNoNbr(countSql, recCounter) Then
            Return recCounter.Rows(0).Item(0)
        End If
        Return 0
    End Function


    ''' <summary>
    ''' Finds the 50-row page on which the object with objectId appears, under the same filters and
    ''' sort as UpdateObjectsPadTable. It reads the target's sort-column values from the view and
    ''' counts every filtered row that sorts before or at it, with Id breaking ties. That count
    ''' divided by 50, rounded up, is the page. Empty ids, missing targets and failed count queries
    ''' all return -1.
    ''' </summary>
    Public Function GetObjectsPadPage(ByVal companyCode As GBString, ByVal filtersFromString As Dictionary(Of String, GBasic.GBString), _
                                      ByVal filtersFromInfoList As Dictionary(Of String, GBasic.GBString), ByVal filtersFromTimePeriod As Dictionary(Of String, GBasic.GBTimePeriod), _
                                      sortDirections As Dictionary(Of String, GBasic.GDeclaration.ESortDirection), ByVal familyCodeAndCompany As GBasic.GCodeAndCompany, _
                                      isMilesAccountLimitation As Boolean, _
                                      ByVal objectId As String) As Integer

        If String.IsNullOrEmpty(objectId) Then
            Return -1
        End If

        'Build the requests
        Dim selectSQL As System.Text.StringBuilder = New Text.StringBuilder()
        ' The builders are filled through ByRef by BuildObjectsPadRequest, which also recreates
        ' the view because createView is True.
        Dim orderbySQL As System.Text.StringBuilder = New Text.StringBuilder()
        Dim reverseOrderbySQL As System.Text.StringBuilder = New Text.StringBuilder()
        Dim whereSQL As System.Text.StringBuilder = New Text.StringBuilder()
        BuildObjectsPadRequest(companyCode, filtersFromString, filtersFromInfoList, filtersFromTimePeriod, sortDirections, _
                               familyCodeAndCompany, isMilesAccountLimitation, True, selectSQL, orderbySQL, reverseOrderbySQL, whereSQL)
        Dim fromSQL As String = GetClientsViewTableName(companyCode)
        Dim leftFromSQL As System.Text.StringBuilder = New Text.StringBuilder(" FROM " & fromSQL)
        'We get the object with the identifier given in parameter
        Dim identifierSelectSQL As System.Text.StringBuilder = New Text.StringBuilder("SELECT * FROM " & fromSQL & " WHERE " & fromSQL & ".Id " & New GBString(objectId).VBtoSQLEgal)
        Dim rs As GMDBResultSet = Nothing
        Dim rowsnumber As Integer = -1
        Dim targetId As New GBasic.GBString
        Dim targetCode As New GBasic.GBString
        Dim targetName As New GBasic.GBString
        Dim targetSurName As New GBasic.GBString
        Dim targetPostCode As New GBasic.GBString
        Dim targetTown As New GBasic.GBString
        Dim targetCountryLabel As New GBasic.GBString
        Dim targetClientTypeLabel As New GBasic.GBString
        Dim targetContractCustomerLabel As New GBasic.GBString
        Dim targetExternalRef As New GBasic.GBString
        Dim targetBirthDate As New GBasic.GBDate
        ' The target must occur exactly once in the view; otherwise -1 is returned before any
        ' counting.
        If GGCI.ExecuteQueryWithResult(identifierSelectSQL.ToString(), rs, rowsnumber) AndAlso rowsnumber = 1 Then
            targetId.SQLToVB(rs.rdoColumns("Id"))
            targetCode.SQLToVB(rs.rdoColumns("Code"))
            targetName.SQLToVB(rs.rdoColumns("Name"))
            targetSurName.SQLToVB(rs.rdoColumns("SurName"))
            targetPostCode.SQLToVB(rs.rdoColumns("PostCode"))
            targetTown.SQLToVB(rs.rdoColumns("Town"))
            targetCountryLabel.SQLToVB(rs.rdoColumns("CountryLabel"))
            ' Label values go through SetListCode, as the list filters do in
            ' BuildObjectsPadRequest, before being compared in SQL.
            SetListCode(targetCountryLabel)
            targetClientTypeLabel.SQLToVB(rs.rdoColumns("ClientTypeLabel"))
            SetListCode(targetClientTypeLabel)
            targetContractCustomerLabel.SQLToVB(rs.rdoColumns("ContractCustomerLabel"))
            targetExternalRef.SQLToVB(rs.rdoColumns("CExternalRef"))
            ' A null birth date becomes a null GBDate through SetDateTimeNull, so the date
            ' comparison below still gets a value.
            If IsDBNull(rs.rdoColumns("BirthDate").Value) Then
                targetBirthDate.SetDateTimeNull()
            Else
                targetBirthDate.Value = CType(rs.rdoColumns("BirthDate").Value, Date)
            End If
        Else
            Return -1
        End If


        If Not rs Is Nothing Then
            rs.Close()
        End If


        'Add the identifier filtering to the where clause
        Dim identifierConditionSql As System.Text.StringBuilder = New Text.StringBuilder("(SELECT COUNT(*) FROM " & fromSQL)
        ' An extra condition requires the target to be in the filtered view: "(SELECT COUNT(*)
        ' FROM view WHERE filters AND Id = target)=1". If the filters exclude the target, the
        ' count query returns no rows and the method reports page 1.
        If whereSQL.Length > 0 Then
            identifierConditionSql.Insert(0, " AND ")
            identifierConditionSql.Append(whereSQL.ToString() + " AND ")
        Else
            identifierConditionSql.Insert(0, " WHERE ")
            identifierConditionSql.Append(" WHERE ")
        End If
        identifierConditionSql.Append("Id" + New GBString(objectId).VBtoSQLEgal + ")=1")

        'Build the page calculation request
        Dim requestSql As System.Text.StringBuilder = New Text.StringBuilder
        Dim tempOrderBySql As System.Text.StringBuilder = New Text.StringBuilder
        Dim tempWhereSql As System.Text.StringBuilder = New Text.StringBuilder
        ' Builds a "sorts before the target" condition, key by key. For keys k1 and k2 with target
        ' values v1 and v2, it yields k1<v1 OR (k1=v1 AND k2<v2), and an Id comparison is appended
        ' after the loop. For descending keys, ">" replaces "<".
        If Not sortDirections Is Nothing AndAlso sortDirections.Count > 0 Then
            For Each sort As String In sortDirections.Keys
                'The filters are cumulative
                If tempOrderBySql.Length > 0 Then
                    tempOrderBySql.Append(" AND ")
                End If

                Dim orderSentence As String = fromSQL & "." & sort + ""
                ' The Case blocks below overwrite this object with the target value for the
                ' current key; keys not listed keep an empty GBString.
                Dim leftOrderBySql As New GBasic.GBString
                Dim leftOrderByDate As GBasic.GBDate = Nothing
                Select Case sort
                    Case "Code"
                        leftOrderBySql = targetCode
                    Case "Name"
                        leftOrderBySql = targetName
                    Case "SurName"
                        leftOrderBySql = targetSurName
                    Case "PostCode"
                        leftOrderBySql = targetPostCode
                    Case "Town"
                        leftOrderBySql = targetTown
                    Case "CountryLabel"
                        leftOrderBySql = targetCountryLabel
                    Case "ClientTypeLabel"
                        leftOrderBySql = targetClientTypeLabel
                    Case "ContractCustomerLabel"
                        leftOrderBySql = targetContractCustomerLabel
                    Case "CExternalRef"
                        leftOrderBySql = targetExternalRef
                    Case "BirthDate"
                        leftOrderBySql = Nothing
                        ' BirthDate is compared as a date literal, so the text-based value is
                        ' cleared and the date value is used instead.
                        leftOrderByDate = targetBirthDate
                End Select
                Dim leftOrderByCriteria As String = If(Not leftOrderBySql Is Nothing, leftOrderBySql.TranslateLikeCriteria(False), Nothing)
                ' A one-character criterion is wrapped in quotes here; other lengths are used
                ' exactly as TranslateLikeCriteria returns them.
                If Not leftOrderByCriteria Is Nothing AndAlso leftOrderByCriteria.Length = 1 Then
                    leftOrderByCriteria = "'" & leftOrderByCriteria & "'"
                End If
                Dim reverseOrderSentence As String = CStr(orderSentence + IIf(sortDirections(sort) = GBasic.GDeclaration.ESortDirection.Ascending, "<", ">") + If(Not leftOrderByCriteria Is Nothing, leftOrderByCriteria, leftOrderByDate.DateTimeVBtoSQL(GGCI.BaseType)))

                ' From the second key on, the strict comparison is combined with equality on all
                ' earlier keys, in parentheses after OR.
                If tempWhereSql.Length > 0 Then
                    reverseOrderSentence = " OR (" + tempOrderBySql.ToString() + reverseOrderSentence + ")"
                End If
                tempWhereSql.Append(reverseOrderSentence)

                ' The equality on this key is accumulated for the next iteration and for the final
                ' Id tie-break.
                tempOrderBySql.Append(orderSentence.ToString() + If(Not leftOrderBySql Is Nothing, leftOrderBySql.VBtoSQLEgal(), "=" & leftOrderByDate.DateTimeVBtoSQL(GGCI.BaseType)))
            Next
        End If
        'Add and end the where clause
        If tempOrderBySql.Length > 0 Then
            tempOrderBySql.Append(" AND")
        End If
        ' With no sort keys, nothing is added and the count covers every filtered row, which
        ' places the target on the last page.
        If tempWhereSql.Length > 0 Then
            tempWhereSql.Append(" OR (" + tempOrderBySql.ToString())
            ' The final alternative matches rows equal on every sort key whose computed Id sorts
            ' at or before the target's. This mirrors the Id ASC tie-break of the ORDER BY, and it
            ' includes the target itself in the count.
            tempWhereSql.Append(" '" & GBasic.GGBasic.FormatId(New GBString("' + RTRIM(" & fromSQL & ".CompanyCode) + '"), New GBString("' + RTRIM(" + fromSQL + ".Code)")) & " <= " & targetId.TranslateLikeCriteria(False) & ")")
            If whereSQL.Length > 0 Then
                whereSQL.Append(" AND (" + tempWhereSql.ToString() + ")")
            Else
                whereSQL.Append(tempWhereSql.ToString())
            End If
        End If
        ' Only Code is selected; the row count returned by ExecuteQueryWithResult is what decides
        ' the page.
        requestSql.Append("SELECT " & fromSQL & ".Code " & leftFromSQL.ToString() & whereSQL.ToString() & identifierConditionSql.ToString())

        Dim rowsnumber2 As Integer = -1
        Dim rs2 As GMDBResultSet = Nothing
        Dim total As Integer = -1
        If GGCI.ExecuteQueryWithResult(requestSql.ToString(), rs2, total) Then
            ' For example, 130 rows at or before the target give page 3, while 100 rows give page
            ' 2.
            If total = 0 Then
                Return 1
            ElseIf total Mod 50 = 0 Then
                Return (total \ 50)
            Else
                Return (total \ 50) + 1
            End If
        Else
            If Not rs2 Is Nothing Then
                rs2.Close()
            End If
            Return rowsnumber2
        End If

    End Function

    ''' <summary>
    ''' Produces four SQL fragments over the view: a select list, a forward and a reverse ORDER BY,
    ''' each ending with Id as the tie-break, and a WHERE made of the company condition plus, in
    ''' parentheses, all filters joined by AND. With createView True it first recreates the view and
    ''' returns False only if that fails; in every other case it returns True.
    ''' </summary>
    Private Function BuildObjectsPadRequest(ByVal companyCode As GBasic.GBString, ByVal filtersFromString As Dictionary(Of String, GBasic.GBString), _
                                           ByVal filtersFromInfoList As Dictionary(Of String, GBasic.GBString), ByVal filtersFromTimePeriod As Dictionary(Of String, GBasic.GBTimePeriod), _
                                           sortDirections As Dictionary(Of String, GBasic.GDeclaration.ESortDirection), ByVal familyCodeAndCompany As GBasic.GCodeAndCompany, _
                                           isMilesAccountLimitation As Boolean, _
                                           ByVal createView As Boolean, _
                                           ByRef selectClause As System.Text.StringBuilder, ByRef orderByClause As System.Text.StringBuilder, _
                                           ByRef reverseOrderByClause As System.Text.StringBuilder, ByRef whereClause As System.Text.StringBuilder) As Boolean
        If createView Then
            If CreateClientsView(companyCode, familyCodeAndCompany, isMilesAccountLimitation) = False Then
                Return False
            End If
        End If
        Dim extendedLabelR As New GBasic.GBString(UpgradeSupport.GDataGDGlobal_definst.GD.GetSystemInfoList(GData.GDeclaration.EInfoListType.ESysContractCustomerType).Code)
        Dim fromSQL As String = GetClientsViewTableName(companyCode)
        selectClause = New Text.StringBuilder("SELECT " & fromSQL & ".Id, " & fromSQL & ".Name,")
        selectClause.Append(fromSQL & ".SurName," & fromSQL & ".BirthDate," & fromSQL & ".PostCode,")
        selectClause.Append(fromSQL & ".Town," & fromSQL & ".CountryLabel,")
        selectClause.Append(fromSQL & ".ClientTypeLabel," & fromSQL & ".ContractCustomerLabel,")
        selectClause.Append(fromSQL & ".Code," & fromSQL & ".CExternalRef")

        'We initialize the ORDER BY and the reverse ORDER BY clauses
        orderByClause = New Text.StringBuilder
        reverseOrderByClause = New Text.StringBuilder
        ' sortDirections is iterated without a Nothing check, so callers must pass a dictionary.
        ' An empty one yields only the Id ordering.
        For Each sort As String In sortDirections.Keys
            If orderByClause.Length > 0 Then orderByClause.Append(", ")
            If reverseOrderByClause.Length > 0 Then reverseOrderByClause.Append(", ")
            orderByClause.Append(fromSQL & "." + sort + "")
            reverseOrderByClause.Append(fromSQL & "." + sort + "")
            If sortDirections(sort) = GBasic.GDeclaration.ESortDirection.Descending Then
                orderByClause.Append(" DESC")
                reverseOrderByClause.Append(" ASC")
            Else
                orderByClause.Append(" ASC")
                reverseOrderByClause.Append(" DESC")
            End If
        Next
        'We add the Id in the ORDER BY and the reverse ORDER BY clauses to have a deterministic sorting
        If orderByClause.Length > 0 Then
            orderByClause.Append(", ")
        End If
        If reverseOrderByClause.Length > 0 Then
            reverseOrderByClause.Append(", ")
        End If
        ' For example, sorting Name descending gives " ORDER BY V.Name DESC, V.Id ASC" and the
        ' reverse " ORDER BY V.Name ASC, V.Id DESC", where V is the view name.
        orderByClause.Append(fromSQL & ".Id ASC")
        reverseOrderByClause.Append(fromSQL & ".Id DESC")
        orderByClause.Insert(0, " ORDER BY ")
        reverseOrderByClause.Insert(0, " ORDER BY ")

        'Then we build the WHERE clause
        Dim tempWhereSql As Text.StringBuilder = New Text.StringBuilder
        If Not filtersFromString Is Nothing AndAlso filtersFromString.Count > 0 Then
            For Each filter As String In filtersFromString.Keys
                'The filters are cumulative
                If tempWhereSql.Length > 0 Then
                    tempWhereSql.Append(" AND ")
                End If
                ' String filters use LIKE, with the criterion text produced by
                ' TranslateLikeCriteria for the filter's value.
                tempWhereSql.Append(fromSQL & "." + filter + " LIKE " + filtersFromString(filter).TranslateLikeCriteria(False))
            Next
        End If

        If Not filtersFromInfoList Is Nothing AndAlso filtersFromInfoList.Count > 0 Then
            For Each filter As String In filtersFromInfoList.Keys
                'The filters are cumulative
                If tempWhereSql.Length > 0 Then
                    tempWhereSql.Append(" AND ")
                End If

                Dim criteriaString As New GBasic.GBString
                ' Label filters compare the underlying code column (Country, ClientType or
                ' ContractCustomer) with the child code that GetChildCodeFromId extracts from the
                ' filter's id, not with the label text.
                If filter = "CountryLabel" Then
                    tempWhereSql.Append(fromSQL & ".Country")
                    criteriaString.Value = GGBasic.GetChildCodeFromId(filtersFromInfoList(filter).Value).Value
                ElseIf filter = "ClientTypeLabel" Then
                    tempWhereSql.Append(fromSQL & ".ClientType")
                    criteriaString.Value = GGBasic.GetChildCodeFromId(filtersFromInfoList(filter).Value).Value
                ElseIf filter = "ContractCustomerLabel" Then
                    tempWhereSql.Append(fromSQL & ".ContractCustomer")
                    criteriaString.Value = GGBasic.GetChildCodeFromId(filtersFromInfoList(filter).Value).Value
                Else
                    tempWhereSql.Append(fromSQL & "." + filter + "")
                    criteriaString.Value = filtersFromInfoList(filter).Value
                End If

                If filter = "CountryLabel" OrElse filter = "ClientTypeLabel" Then
                    SetListCode(criteriaString)
                ElseIf filter = "ContractCustomerLabel" Then
                    ' An empty contract-customer code is replaced by a single space before
                    ' VBtoSQLEgal formats it.
                    If String.IsNullOrEmpty(criteriaString.Value) Then
                        criteriaString.Value = " "
                    End If
                End If
                tempWhereSql.Append(criteriaString.VBtoSQLEgal)
            Next
        End If
        If Not filtersFromTimePeriod Is Nothing AndAlso filtersFromTimePeriod.Count > 0 Then
            For Each filter As String In filtersFromTimePeriod.Keys
                'The filters are cumulative
                If tempWhereSql.Length > 0 Then
                    tempWhereSql.Append(" AND ")
                End If
                ' Date ranges are inclusive at both ends and use the date-only form, DateVBtoSQL.
                tempWhereSql.Append("(" & fromSQL & "." + filter + " >= ")
                tempWhereSql.Append(filtersFromTimePeriod(filter).StartDate.DateVBtoSQL(GGCI.BaseType))
                tempWhereSql.Append(" AND ")
                tempWhereSql.Append(fromSQL & "." + filter + " <= ")
                tempWhereSql.Append(filtersFromTimePeriod(filter).EndDate.DateVBtoSQL(GGCI.BaseType))
                tempWhereSql.Append(")")
            Next
        End If
        If tempWhereSql.Length > 0 Then
            ' All filters are grouped in one parenthesized AND block, so they are combined with
            ' the company condition as a whole.
            tempWhereSql.Insert(0, " AND (")
            tempWhereSql.Append(")")
        End If

        ' The company condition always comes first, which is why callers can always append further
        ' conditions starting with " AND".
        whereClause = New Text.StringBuilder(" WHERE " & fromSQL & ".CompanyCode ")
        whereClause.Append(companyCode.VBtoSQLEgal())
        whereClause.Append(tempWhereSql.ToString())

        Return True

    End Function

    ''' <summary>
    ''' Rebuilds the view named by GetClientsViewTableName as the UNION of two SELECTs over Client.
    ''' The first covers clients with a contract customer, joined to tmpCodeLabel for its label. The
    ''' second covers clients without one, joined to the tmpCodeLabel row whose company and code are
    ''' both empty, so that part yields rows only when such a row exists. Country and client-type
    ''' labels come from tmpInfoLabel only when their info lists are configured.
    ''' </summary>
    Private Function CreateClientsView(ByVal companyCode As GBasic.GBString, ByVal familyCodeAndCompany As GBasic.GCodeAndCompany, _
                                       isMilesAccountLimitation As Boolean) As Boolean
        Dim extendedLabelR As New GBasic.GBString(UpgradeSupport.GDataGDGlobal_definst.GD.GetSystemInfoList(GData.GDeclaration.EInfoListType.ESysContractCustomerType).Code)
        Dim isNotFiltered As Boolean = True
        ' The family filter is applied only when both the family code and its company are
        ' non-empty; isNotFiltered stays True otherwise.
        If Not familyCodeAndCompany Is Nothing _
                                AndAlso Not String.IsNullOrEmpty(familyCodeAndCompany.Code) _
                                AndAlso Not String.IsNullOrEmpty(familyCodeAndCompany.CompanyCode) Then
            isNotFiltered = False
        End If


        Dim selectClause As Text.StringBuilder = New Text.StringBuilder("SELECT c.CompanyCode, '")
        selectClause.Append(GGBasic.FormatId(New GBString("' + RTRIM(c.CompanyCode) + '"), New GBString("' + RTRIM(c.Code)")))
        selectClause.Append(" AS Id, c.Name, c.SurName")
        selectClause.Append(", " & UpgradeSupport.GBasicGBGlobal_definst.GB.SQLConverter.GReplaceDateNullByNull(GGCI.BaseType, "c.BirthDate", "BirthDate"))
        selectClause.Append(", c.PostCode, c.Town")
        ' When no country info list is configured, empty Country and CountryLabel columns keep the
        ' view's column list fixed.
        If Not GGCI.InfoListItemIsEmpty(GGCI.CConfig.InfoListCountry) Then
            selectClause.Append(", t1.Code AS Country, t1.Label AS CountryLabel")
        Else
            selectClause.Append(", '' AS Country, '' AS CountryLabel")
        End If
        If Not GGCI.InfoListItemIsEmpty(extendedLabelR) Then
            selectClause.Append(", t2.Code AS ClientType, t2.Label AS ClientTypeLabel")
        Else
            selectClause.Append(", '' AS ClientType, '' AS ClientTypeLabel")
        End If
        selectClause.Append(", t3.Code As ContractCustomer")
        Dim company = GData.GDataProxy.GetCompany(UpgradeSupport.GDataGDGlobal_definst.GD.CompanyCode)
        ' The contract-customer label puts the code first or last depending on the company
        ' setting. For example, code C1 with label Shop gives "C1 Shop" when ordering by code,
        ' otherwise "Shop (C1)".
        If Not company Is Nothing AndAlso company.B2BOrderBy = GData.GDeclaration.EOrderContractCustomer.EOCCCode Then
            selectClause.Append(", LTRIM(RTRIM(t3.Code)) + ' ' + LTRIM(RTRIM(t3.Label)) As ContractCustomerLabel")
        Else
            selectClause.Append(", LTRIM(RTRIM(t3.Label)) + ' (' + LTRIM(RTRIM(t3.Code)) + ')' As ContractCustomerLabel")
        End If
        selectClause.Append(", c.Code, c.CExternalRef")

        Dim fromClausePart1 As Text.StringBuilder = New Text.StringBuilder(" FROM Client as c")
        If Not GGCI.InfoListItemIsEmpty(GGCI.CConfig.InfoListCountry) Then
            fromClausePart1.Append(", tmpInfoLabel AS t1")
        End If
        If Not GGCI.InfoListItemIsEmpty(extendedLabelR) Then
            fromClausePart1.Append(", tmpInfoLabel AS t2")
        End If
        fromClausePart1.Append(", tmpCodeLabel AS t3")

        If Not isNotFiltered Then
            fromClausePart1.Append(", [Member] AS m")
        End If

        Dim whereClausePart1 As Text.StringBuilder = New Text.StringBuilder(" WHERE c.CompanyCode ")
        whereClausePart1.Append(companyCode.VBtoSQLEgal())
        If Not GGCI.InfoListItemIsEmpty(GGCI.CConfig.InfoListCountry) Then
            whereClausePart1.Append(" AND ((c.CompanyCode = t1.CompanyCode")
            ' The label row may belong to the client's company or have a blank CompanyCode after
            ' trimming; both match.
            whereClausePart1.Append(" OR RTRIM(t1.CompanyCode) = '')")
            whereClausePart1.Append(" AND c.Country_ListCode = t1.Code")
            whereClausePart1.Append(" AND t1.InfoList_Code" + GGCI.CConfig.InfoListCountry.VBtoSQLEgal)
            ' Only tmpInfoLabel rows with InfoType 0 are joined.
            whereClausePart1.Append(" AND t1.InfoType=" & 0)
            whereClausePart1.Append(")")
        End If
        If Not GGCI.InfoListItemIsEmpty(extendedLabelR) Then
            whereClausePart1.Append(" AND ((c.CompanyCode = t2.CompanyCode")
            whereClausePart1.Append(" OR RTRIM(t2.CompanyCode) = '')")
            whereClausePart1.Append(" AND c.ClientType = t2.Code")
            whereClausePart1.Append(" AND t2.InfoList_Code" + extendedLabelR.VBtoSQLEgal)
            whereClausePart1.Append(" AND t2.InfoType=" & 0)
            whereClausePart1.Append(")")
        End If
        ' The first part requires both contract-customer columns to be filled, while the second
        ' part requires both to be null. A client with only one of the two filled appears in
        ' neither part.
        whereClausePart1.Append(" AND NOT c.ContractCustomer_CompanyCode IS NULL AND NOT c.ContractCustomer_Code IS NULL")
        whereClausePart1.Append(" AND c.ContractCustomer_CompanyCode = t3.CompanyCode AND c.ContractCustomer_Code = t3.Code")
        If Not isNotFiltered Then
            whereClausePart1.Append(" AND c.Code = m.Client_Code")
            whereClausePart1.Append(" AND m.CompanyCode" + New GBString(familyCodeAndCompany.CompanyCode).VBtoSQLEgal)
            whereClausePart1.Append(" AND m.Family_Code" + New GBString(familyCodeAndCompany.Code).VBtoSQLEgal)
        End If

        ' The mile limitation keeps only clients holding a CT_MILE card whose MilesOwner columns
        ' are both null.
        If isMilesAccountLimitation = True Then
            whereClausePart1.Append(" AND EXISTS (SELECT * FROM BadgeHisto")
            whereClausePart1.Append(" WHERE BadgeHisto.CompanyCode=c.CompanyCode")
            whereClausePart1.Append(" AND BadgeHisto.Client_Code=c.Code")
            whereClausePart1.Append(" AND BadgeHisto.CardType =" & CInt(GData.GDeclaration.ECardType.CT_MILE))
            whereClausePart1.Append(" AND BadgeHisto.MilesOwner_CompanyCode IS NULL")
            whereClausePart1.Append(" AND BadgeHisto.MilesOwner_Code IS NULL)")
        End If

        Dim selectClause2 As Text.StringBuilder = New Text.StringBuilder("SELECT c.CompanyCode, '")
        selectClause2.Append(GGBasic.FormatId(New GBString("' + RTRIM(c.CompanyCode) + '"), New GBString("' + RTRIM(c.Code)")))
        selectClause2.Append(" AS Id, c.Name, c.SurName")
        selectClause2.Append(", " & UpgradeSupport.GBasicGBGlobal_definst.GB.SQLConverter.GReplaceDateNullByNull(GGCI.BaseType, "c.BirthDate", "BirthDate"))
        selectClause2.Append(", c.PostCode, c.Town")
        If Not GGCI.InfoListItemIsEmpty(GGCI.CConfig.InfoListCountry) Then
            selectClause2.Append(", t1.Code AS Country, t1.Label AS CountryLabel")
        Else
            selectClause2.Append(", '' AS Country, '' AS CountryLabel")
        End If
        If Not GGCI.InfoListItemIsEmpty(extendedLabelR) Then
            selectClause2.Append(", t2.Code AS ClientType, t2.Label AS ClientTypeLabel")
        Else
            selectClause2.Append(", '' AS ClientType, '' AS ClientTypeLabel")
        End If
        ' The second part selects empty contract-customer columns so its column list lines up with
        ' the first part, as UNION requires.
        selectClause2.Append(", '' As ContractCustomer, '' As ContractCustomerLabel, c.Code, c.CExternalRef")

        Dim fromClausePart2 As Text.StringBuilder = New Text.StringBuilder(" FROM Client as c")
        If Not GGCI.InfoListItemIsEmpty(GGCI.CConfig.InfoListCountry) Then
            fromClausePart2.Append(", tmpInfoLabel AS t1")
        End If
        If Not GGCI.InfoListItemIsEmpty(extendedLabelR) Then
            fromClausePart2.Append(", tmpInfoLabel AS t2")
        End If
        fromClausePart2.Append(", tmpCodeLabel AS t3")

        If Not isNotFiltered Then
            fromClausePart2.Append(", [Member] AS m")
        End If

        Dim whereClausePart2 As Text.StringBuilder = New Text.StringBuilder(" WHERE c.CompanyCode ")
        whereClausePart2.Append(companyCode.VBtoSQLEgal())
        If Not GGCI.InfoListItemIsEmpty(GGCI.CConfig.InfoListCountry) Then
            whereClausePart2.Append(" AND ((c.CompanyCode = t1.CompanyCode")
            whereClausePart2.Append(" OR RTRIM(t1.CompanyCode) = '')")
            whereClausePart2.Append(" AND c.Country_ListCode = t1.Code")
            whereClausePart2.Append(" AND t1.InfoList_Code" + GGCI.CConfig.InfoListCountry.VBtoSQLEgal)
            whereClausePart2.Append(" AND t1.InfoType=" & 0)
            whereClausePart2.Append(")")
        End If
        If Not GGCI.InfoListItemIsEmpty(extendedLabelR) Then
            whereClausePart2.Append(" AND ((c.CompanyCode = t2.CompanyCode")
            whereClausePart2.Append(" OR RTRIM(t2.CompanyCode) = '')")
            whereClausePart2.Append(" AND c.ClientType = t2.Code")
            whereClausePart2.Append(" AND t2.InfoList_Code" + extendedLabelR.VBtoSQLEgal)
            whereClausePart2.Append(" AND t2.InfoType=" & 0)
            whereClausePart2.Append(")")
        End If
        whereClausePart2.Append(" AND c.ContractCustomer_CompanyCode IS NULL AND c.ContractCustomer_Code IS NULL AND t3.CompanyCode='' AND t3.Code=''")
        If Not isNotFiltered Then
            whereClausePart2.Append(" AND c.Code = m.Client_Code")
            whereClausePart2.Append(" AND m.CompanyCode" + New GBString(familyCodeAndCompany.CompanyCode).VBtoSQLEgal)
            whereClausePart2.Append(" AND m.Family_Code" + New GBString(familyCodeAndCompany.Code).VBtoSQLEgal)
        End If

        If isMilesAccountLimitation = True Then
            whereClausePart2.Append(" AND EXISTS (SELECT * FROM BadgeHisto")
            whereClausePart2.Append(" WHERE BadgeHisto.CompanyCode=c.CompanyCode")
            whereClausePart2.Append(" AND BadgeHisto.Client_Code=c.Code")
            whereClausePart2.Append(" AND BadgeHisto.CardType =" & CInt(GData.GDeclaration.ECardType.CT_MILE))
            whereClausePart2.Append(" AND BadgeHisto.MilesOwner_CompanyCode IS NULL")
            whereClausePart2.Append(" AND BadgeHisto.MilesOwner_Code IS NULL)")
        End If

        Dim viewName As String = GetClientsViewTableName(companyCode)
        ' The old object is dropped first, as a table under Access and as a view under SQL Server.
        ' The DROP result is ignored, so a missing object does not stop the CREATE.
        If GGCI.BaseType = GBasic.GDeclaration.EDBDriverType.EDDriverADOAccess Then
            GGCI.ExecuteQuery("DROP TABLE " & viewName)
        ElseIf GGCI.BaseType = GBasic.GDeclaration.EDBDriverType.EDBSQLServer Then
            GGCI.ExecuteQuery("DROP VIEW " & viewName)
        End If
        ' Both parts are parenthesized and joined with UNION, which also removes duplicate rows
        ' between them.
        Dim stmSql As Text.StringBuilder = New Text.StringBuilder("CREATE VIEW " & viewName & " AS ")
        stmSql.Append("(" & selectClause.ToString() & fromClausePart1.ToString() & whereClausePart1.ToString() & ")")
        stmSql.Append(" UNION ")
        stmSql.Append("(" & selectClause2.ToString() & fromClausePart2.ToString() & whereClausePart2.ToString() & ")")
        If GGCI.ExecuteQuery(stmSql.ToString()) = False Then
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' The company code and the cash desk code are joined with no separator; for example, company
    ''' 01 and cash desk 3 give ClientsView013.
    ''' </summary>
    Private Function GetClientsViewTableName(ByVal companyCode As GBasic.GBString) As String
        Return "ClientsView" + companyCode.Value + GGCI.CashDeskCode.Value
    End Function

    ''' <summary>
    ''' True as soon as one string filter has a non-empty value, one info-list filter resolves to a
    ''' non-empty code, or any time-period filter exists. The info-list criterion is derived exactly
    ''' as in BuildObjectsPadRequest. An empty contract-customer id therefore still counts as a
    ''' filter, because it becomes a single space.
    ''' </summary>
    Public Function ExistAtLeastOneFilter(ByVal filtersFromString As Dictionary(Of String, GBasic.GBString), _
                                           ByVal filtersFromInfoList As Dictionary(Of String, GBasic.GBString), ByVal filtersFromTimePeriod As Dictionary(Of String, GBasic.GBTimePeriod)) As Boolean
        Dim result As Boolean = False

        If result = False AndAlso Not filtersFromString Is Nothing AndAlso filtersFromString.Count > 0 Then
            For Each filter As String In filtersFromString.Keys
                result = Not String.IsNullOrEmpty(filtersFromString(filter).Value)
                If result = True Then
                    Exit For
                End If
            Next
        End If
        If result = False AndAlso Not filtersFromInfoList Is Nothing AndAlso filtersFromInfoList.Count > 0 Then
            For Each filter As String In filtersFromInfoList.Keys
                Dim criteriaString As New GBasic.GBString
                If filter = "CountryLabel" Then
                    criteriaString.Value = GGBasic.GetChildCodeFromId(filtersFromInfoList(filter).Value).Value
                ElseIf filter = "ClientTypeLabel" Then
                    criteriaString.Value = GGBasic.GetChildCodeFromId(filtersFromInfoList(filter).Value).Value
                ElseIf filter = "ContractCustomerLabel" Then
                    criteriaString.Value = GGBasic.GetChildCodeFromId(filtersFromInfoList(filter).Value).Value
                Else
                    criteriaString.Value = filtersFromInfoList(filter).Value
                End If

                If filter = "CountryLabel" OrElse filter = "ClientTypeLabel" Then
                    SetListCode(criteriaString)
                ElseIf filter = "ContractCustomerLabel" Then
                    If String.IsNullOrEmpty(criteriaString.Value) Then
                        criteriaString.Value = " "
                    End If
                End If

                result = Not String.IsNullOrEmpty(criteriaString.Value)
                If result = True Then
                    Exit For
                End If
            Next
        End If

        If result = False AndAlso Not filtersFromTimePeriod Is Nothing AndAlso filtersFromTimePeriod.Count > 0 Then
            For Each filter As String In filtersFromTimePeriod.Keys
                ' Any time-period entry counts as a filter, whatever its start and end dates.
                result = True

                If result = True Then
                    Exit For
                End If
            Next
        End If
        Return result
    End Function

    ''' <summary>
    ''' Inserts one mile movement. An InternalRef of 0 is replaced by GB.InternalRef(), and a null
    ''' InsertDate by the current time. Both are written back to MileHisto, so the caller sees the
    ''' values actually stored. It follows the same transaction and error pattern as AddNewClient.
    ''' </summary>
    Friend Function AddMileHisto(ByVal MileHisto As GMileHisto, ByVal gcommit As Boolean, ByVal MyMDB As GMDB) As Boolean

        Dim strSQL As String
        Dim ReturnValue As Boolean = True

        If MileHisto.InternalRef = 0.0 Then
            MileHisto.InternalRef = UpgradeSupport.GBasicGBGlobal_definst.GB.InternalRef()
        End If
        If MileHisto.InsertDate.DateIsNull Then
            MileHisto.InsertDate.Value = Now
        End If

        strSQL = "INSERT INTO MileHisto (CompanyCode,ClientCode,InternalRef,CashDeskRef,"
        strSQL = strSQL & "UserCompanyCode,UserCode,CashDeskCompanyCode,CashDeskCode,CashDeskModelCompanyCode,"
        strSQL = strSQL & "CashDeskModelCode,TransactionCode,SaleRef,OperationDate,OperationType,"
        strSQL = strSQL & "Label,Quantity,InsertDate)"
        strSQL = strSQL & " VALUES (" & MileHisto.CompanyCode.VBtoSQL()
        strSQL = strSQL & "," & MileHisto.ClientCode.VBtoSQL()
        strSQL = strSQL & "," & MileHisto.InternalRef
        strSQL = strSQL & "," & MileHisto.CashDeskRef.VBtoSQL()
        strSQL = strSQL & "," & MileHisto.UserCompanyCode.VBtoSQL()
        strSQL = strSQL & "," & MileHisto.UserCode.VBtoSQL()
        strSQL = strSQL & "," & MileHisto.CashDeskCompanyCode.VBtoSQL()
        strSQL = strSQL & "," & MileHisto.CashDeskCode.VBtoSQL()
        strSQL = strSQL & "," & MileHisto.CashDeskModelCompanyCode.VBtoSQL()
        strSQL = strSQL & "," & MileHisto.CashDeskModelCode.VBtoSQL()
        ' TransactionCode, SaleRef and Quantity are numbers concatenated as they are, without a
        ' formatting helper.
        strSQL = strSQL & "," & MileHisto.TransactionCode
        strSQL = strSQL & "," & MileHisto.SaleRef
        strSQL = strSQL & "," & MileHisto.OperationDate.DateTimeVBtoSQL(MyMDB.BaseType)
        strSQL = strSQL & "," & CInt(MileHisto.OperationType)
        strSQL = strSQL & "," & MileHisto.Label.VBtoSQL()
        strSQL = strSQL & "," & MileHisto.Quantity
        strSQL = strSQL & "," & MileHisto.InsertDate.DateTimeVBtoSQL(MyMDB.BaseType)
        strSQL = strSQL & ")"

        If gcommit Then ReturnValue = MyMDB.BeginTransaction()

        If ReturnValue Then ReturnValue = MyMDB.ExecuteQuery(strSQL)

        If gcommit Then MyMDB.EndTransaction(ReturnValue)

        If Not ReturnValue Then
            GGCI.Error.Class = "GMClient"
            GGCI.Error.Method = "AddMileHisto"
            GGCI.Error.Info = MileHisto.CompanyCode.Value & " " & MileHisto.ClientCode.Value
        End If

        Return ReturnValue

    End Function

    ''' <summary>
    ''' Returns the client's mile movements with OperationDate on or after fromDate, read through
    ''' MyMDB. A non-Nothing excludedCashDeskCode adds a condition built with VBtoSQLDiff on
    ''' CashdeskCode. Nothing is returned when the query fails and an empty list when nothing
    ''' matches.
    ''' </summary>
    Friend Function GetAllMileHistoFromDate(ByVal Client As GClient, ByVal fromDate As DateTime, ByVal excludedCashDeskCode As GBasic.GBString, ByVal MyMDB As GMDB) As List(Of GMileHisto)

        Dim ReturnValue As List(Of GMileHisto) = Nothing
        Dim strSQL As String
        Dim Count As Boolean
        Dim Result As GMDBResultSet = Nothing


        strSQL = "SELECT CompanyCode,ClientCode,InternalRef,CashDeskRef,"
        strSQL = strSQL & "UserCompanyCode,UserCode,CashDeskCompanyCode,CashDeskCode,CashDeskModelCompanyCode,"
        strSQL = strSQL & "CashDeskModelCode,TransactionCode,SaleRef,OperationDate,OperationType,"
        strSQL = strSQL & "Label,Quantity,InsertDate"
        strSQL = strSQL & " FROM MileHisto"
        strSQL = strSQL & " WHERE CompanyCode" & Client.CompanyCode.VBtoSQLEgal()
        strSQL = strSQL & " AND ClientCode" & Client.Code.VBtoSQLEgal()
        strSQL = strSQL & " AND OperationDate >=" & GBDate.DateTimeVBtoSQL(fromDate, MyMDB.BaseType)
        If Not excludedCashDeskCode Is Nothing Then
            ' VBtoSQLDiff supplies the comparison operator and literal, just as VBtoSQLEgal does
            ' for equality.
            strSQL = strSQL & " AND CashdeskCode" & excludedCashDeskCode.VBtoSQLDiff
        End If

        Count = MyMDB.ExecuteQueryWithResultNoNbr(strSQL, Result)

        If Count Then
            ReturnValue = New List(Of GMileHisto)
            Dim MileHisto As GMileHisto
            While Not Result.EOF
                MileHisto = New GMileHisto
                ' A new GMileHisto per row, since the list keeps references and InitMileHisto
                ' fills the object in place.
                Me.InitMileHisto(Result, MileHisto)
                ReturnValue.Add(MileHisto)
                Result.MoveNext()
            End While
        End If

        If Not Result Is Nothing Then
            Result.Close()
        End If

        Return ReturnValue

    End Function


    ''' <summary>
    ''' Returns every mile movement of the client, with the same Nothing versus empty-list
    ''' convention as GetAllMileHistoFromDate.
    ''' </summary>
    Friend Function GetAllMileHisto(ByVal Client As GClient, ByVal MyMdb As GMDB) As List(Of GMileHisto)

        Dim ReturnValue As List(Of GMileHisto) = Nothing
        Dim strSQL As String
        Dim Count As Boolean
        Dim Result As GMDBResultSet = Nothing

        strSQL = "SELECT CompanyCode,ClientCode,InternalRef,CashDeskRef,"
        strSQL = strSQL & "UserCompanyCode,UserCode,CashDeskCompanyCode,CashDeskCode,CashDeskModelCompanyCode,"
        strSQL = strSQL & "CashDeskModelCode,TransactionCode,SaleRef,OperationDate,OperationType,"
        strSQL = strSQL & "Label,Quantity,InsertDate"
        strSQL = strSQL & " FROM MileHisto"
        strSQL = strSQL & " WHERE CompanyCode" & Client.CompanyCode.VBtoSQLEgal()
        strSQL = strSQL & " AND ClientCode" & Client.Code.VBtoSQLEgal()

        Count = MyMdb.ExecuteQueryWithResultNoNbr(strSQL, Result)

        If Count Then
            ReturnValue = New List(Of GMileHisto)
            Dim MileHisto As GMileHisto
            While Not Result.EOF
                MileHisto = New GMileHisto
                Me.InitMileHisto(Result, MileHisto)
                ReturnValue.Add(MileHisto)
                Result.MoveNext()
            End While
        End If

        If Not Result Is Nothing Then
            Result.Close()
        End If

        Return ReturnValue

    End Function

    ''' <summary>
    ''' Copies the current MileHisto row into MileHisto in place. The numeric and enum fields are
    ''' guarded by IsDBNull and keep their previous values on null: InternalRef, OperationType,
    ''' Quantity, SaleRef and TransactionCode.
    ''' </summary>
    Private Sub InitMileHisto(ByVal res As GMDBResultSet, ByRef MileHisto As GMileHisto)
        MileHisto.CashDeskCode.SQLToVB(res.rdoColumns("CashDeskCode").Value)
        MileHisto.CashDeskCompanyCode.SQLToVB(res.rdoColumns("CashDeskCompanyCode").Value)
        MileHisto.CashDeskModelCode.SQLToVB(res.rdoColumns("CashDeskModelCode").Value)
        MileHisto.CashDeskModelCompanyCode.SQLToVB(res.rdoColumns("CashDeskModelCompanyCode").Value)
        MileHisto.CashDeskRef.SQLToVB(res.rdoColumns("CashDeskRef").Value)
        MileHisto.ClientCode.SQLToVB(res.rdoColumns("ClientCode").Value)
        MileHisto.CompanyCode.SQLToVB(res.rdoColumns("CompanyCode").Value)
        MileHisto.InsertDate.SQLToVB(res.rdoColumns("InsertDate").Value)
        If Not IsDBNull(res.rdoColumns("InternalRef").Value) Then MileHisto.InternalRef = res.rdoColumns("InternalRef").Value
        MileHisto.Label.SQLToVB(res.rdoColumns("Label").Value)
        MileHisto.OperationDate.SQLToVB(res.rdoColumns("OperationDate").Value)
        If Not IsDBNull(res.rdoColumns("OperationType").Value) Then MileHisto.OperationType = CType(res.rdoColumns("OperationType").Value, GDeclaration.EMileOperationType)
        If Not IsDBNull(res.rdoColumns("Quantity").Value) Then MileHisto.Quantity = res.rdoColumns("Quantity").Value
        If Not IsDBNull(res.rdoColumns("SaleRef").Value) Then MileHisto.SaleRef = res.rdoColumns("SaleRef").Value
        If Not IsDBNull(res.rdoColumns("TransactionCode").Value) Then MileHisto.TransactionCode = res.rdoColumns("TransactionCode").Value
        MileHisto.UserCode.SQLToVB(res.rdoColumns("UserCode").Value)
        MileHisto.UserCompanyCode.SQLToVB(res.rdoColumns("UserCompanyCode").Value)
    End Sub
    ''' <summary>
    ''' Returns the sum of Quantity over all of the client's mile movements. SUM over no rows yields
    ''' NULL, which is returned as 0, as is a failed query.
    ''' </summary>
    Friend Function GetMilesAmount(ByVal Client As GClient) As Integer

        Dim ReturnValue As Integer = 0
        Dim strSQL As String
        Dim Count As Boolean
        Dim Result As GMDBResultSet = Nothing

        strSQL = "SELECT SUM(Quantity) as Qty"
        strSQL = strSQL & " FROM MileHisto"
        strSQL = strSQL & " WHERE CompanyCode" & Client.CompanyCode.VBtoSQLEgal()
        strSQL = strSQL & " AND ClientCode" & Client.Code.VBtoSQLEgal()

        Count = GGCI.ExecuteQueryWithResultNoNbr(strSQL, Result)

        If Count Then
            If Not Result.EOF Then
                If Not IsDBNull(Result.rdoColumns("Qty").Value) Then ReturnValue = Result.rdoColumns("Qty").Value
            End If
        End If

        If Not Result Is Nothing Then
            Result.Close()
        End If

        Return ReturnValue

    End Function

    ''' <summary>
    ''' True when the client has at least one mile movement, using a COUNT that always returns one
    ''' row.
    ''' </summary>
    Friend Function ExistAtLeastOneMileHisto(ByVal Client As GClient) As Boolean

        Dim ReturnValue As Boolean = False
        Dim strSQL As String
        Dim Count As Boolean
        Dim Result As GMDBResultSet = Nothing

        strSQL = "SELECT Count(ClientCode) as Qty"
        strSQL = strSQL & " FROM MileHisto"
        strSQL = strSQL & " WHERE CompanyCode" & Client.CompanyCode.VBtoSQLEgal()
        strSQL = strSQL & " AND ClientCode" & Client.Code.VBtoSQLEgal()

        Count = GGCI.ExecuteQueryWithResultNoNbr(strSQL, Result)

        If Count Then
            If Not Result.EOF Then
                If Not IsDBNull(Result.rdoColumns("Qty").Value) Then ReturnValue = (CInt(Result.rdoColumns("Qty").Value) <> 0)
            End If
        End If

        If Not Result Is Nothing Then
            Result.Close()
        End If

        Return ReturnValue

    End Function

    ''' <summary>
    ''' True when the client has a CT_MILE card whose MilesOwner company and code are both null.
    ''' </summary>
    Friend Function ExistAtLeastOneMileCardOwner(ByVal Client As GClient) As Boolean

        Dim ReturnValue As Boolean = False
        Dim strSQL As String
        Dim Count As Boolean
        Dim Result As GMDBResultSet = Nothing

        strSQL = "SELECT Count(*) as Qty"
        strSQL = strSQL & " FROM BadgeHisto"
        strSQL = strSQL & " WHERE CompanyCode" & Client.CompanyCode.VBtoSQLEgal()
        strSQL = strSQL & " AND Client_Code" & Client.Code.VBtoSQLEgal()
        strSQL = strSQL & " AND CardType=" & CInt(GData.GDeclaration.ECardType.CT_MILE)
        strSQL = strSQL & " AND MilesOwner_CompanyCode IS NULL"
        strSQL = strSQL & " AND MilesOwner_Code IS NULL"

        Count = GGCI.ExecuteQueryWithResultNoNbr(strSQL, Result)

        If Count Then
            If Not Result.EOF Then
                If Not IsDBNull(Result.rdoColumns("Qty").Value) Then ReturnValue = (CInt(Result.rdoColumns("Qty").Value) <> 0)
            End If
        End If

        If Not Result Is Nothing Then
            Result.Close()
        End If

        Return ReturnValue

    End Function
    ''' <summary>
    ''' True when the client has a CT_MILE card whose MilesOwner company and code are both set.
    ''' </summary>
    Friend Function ExistAtLeastOneMileCardLinked(ByVal Client As GClient) As Boolean

        Dim ReturnValue As Boolean = False
        Dim strSQL As String
        Dim Count As Boolean
        Dim Result As GMDBResultSet = Nothing

        strSQL = "SELECT Count(*) as Qty"
        strSQL = strSQL & " FROM BadgeHisto"
        strSQL = strSQL & " WHERE CompanyCode" & Client.CompanyCode.VBtoSQLEgal()
        strSQL = strSQL & " AND Client_Code" & Client.Code.VBtoSQLEgal()
        strSQL = strSQL & " AND CardType=" & CInt(GData.GDeclaration.ECardType.CT_MILE)
        strSQL = strSQL & " AND MilesOwner_CompanyCode IS NOT NULL"
        strSQL = strSQL & " AND MilesOwner_Code IS NOT NULL"

        Count = GGCI.ExecuteQueryWithResultNoNbr(strSQL, Result)

        If Count Then
            If Not Result.EOF Then
                If Not IsDBNull(Result.rdoColumns("Qty").Value) Then ReturnValue = (CInt(Result.rdoColumns("Qty").Value) <> 0)
            End If
        End If

        If Not Result Is Nothing Then
            Result.Close()
        End If

        Return ReturnValue

    End Function
    ''' <summary>
    ''' Reports whether the client has CT_MILE cards with no MilesOwner and, from the first such
    ''' row, returns its trimmed CompanyCode and ContractCode. Both outputs are reset to Nothing
    ''' first, so they stay Nothing when nothing is found or when a column is null.
    ''' </summary>
    Friend Function GetOwnerMileCardContract(ByVal Client As GClient, ByRef contractCompanyCode As String, ByRef contractCode As String) As Boolean

        Dim ReturnValue As Boolean = False
        contractCompanyCode = Nothing
        contractCode = Nothing
        Dim strSQL As String
        Dim count As Integer = 0
        Dim Result As GMDBResultSet = Nothing

        strSQL = "SELECT RTRIM(CompanyCode) AS ContractCC, RTRIM(ContractCode) AS ContractC"
        strSQL = strSQL & " FROM BadgeHisto"
        strSQL = strSQL & " WHERE CompanyCode" & Client.CompanyCode.VBtoSQLEgal()
        strSQL = strSQL & " AND Client_Code" & Client.Code.VBtoSQLEgal()
        strSQL = strSQL & " AND CardType=" & CInt(GData.GDeclaration.ECardType.CT_MILE)
        strSQL = strSQL & " AND MilesOwner_CompanyCode IS NULL"
        strSQL = strSQL & " AND MilesOwner_Code IS NULL"

        ' The row count, not the Boolean, decides the result, while the first row supplies the
        ' contract values.
        Dim bExecutedQuery = GGCI.ExecuteQueryWithResult(strSQL, Result, count)

        If bExecutedQuery Then
            ReturnValue = count <> 0
            If Not Result.EOF Then
                If Not IsDBNull(Result.rdoColumns("ContractCC").Value) Then contractCompanyCode = Result.rdoColumns("ContractCC").Value
                If Not IsDBNull(Result.rdoColumns("ContractC").Value) Then contractCode = Result.rdoColumns("ContractC").Value
            End If
        End If

        If Not Result Is Nothing Then
            Result.Close()
        End If

        Return ReturnValue

    End Function
    ''' <summary>
    ''' Same as GetOwnerMileCardContract but for the client's CT_MILE cards that name an owner. The
    ''' owner's trimmed company and code are also returned from the first matching row, and all four
    ''' outputs are reset to Nothing first.
    ''' </summary>
    Friend Function GetLinkedMileCardContract(ByVal Client As GClient, ByRef ownerCompanyCode As String, ByRef ownerCode As String, ByRef contractCompanyCode As String, ByRef contractCode As String) As Boolean

        Dim ReturnValue As Boolean = False
        ownerCompanyCode = Nothing
        ownerCode = Nothing
        contractCompanyCode = Nothing
        contractCode = Nothing
        Dim strSQL As String
        Dim count As Integer = 0
        Dim Result As GMDBResultSet = Nothing

        strSQL = "SELECT RTRIM(MilesOwner_CompanyCode) AS OwnerCompanyCode, RTRIM(MilesOwner_Code) AS OwnerCode,"
        strSQL = strSQL & " RTRIM(CompanyCode) AS ContractCC, RTRIM(ContractCode) AS ContractC"
        strSQL = strSQL & " FROM BadgeHisto"
        strSQL = strSQL & " WHERE CompanyCode" & Client.CompanyCode.VBtoSQLEgal()
        strSQL = strSQL & " AND Client_Code" & Client.Code.VBtoSQLEgal()
        strSQL = strSQL & " AND CardType=" & CInt(GData.GDeclaration.ECardType.CT_MILE)
        strSQL = strSQL & " AND MilesOwner_CompanyCode IS NOT NULL"
        strSQL = strSQL & " AND MilesOwner_Code IS NOT NULL"

        Dim bExecutedQuery = GGCI.ExecuteQueryWithResult(strSQL, Result, count)

        If bExecutedQuery Then
            ReturnValue = count <> 0
            If Not Result.EOF Then
                If Not IsDBNull(Result.rdoColumns("OwnerCompanyCode").Value) Then ownerCompanyCode = Result.rdoColumns("OwnerCompanyCode").Value
                If Not IsDBNull(Result.rdoColumns("OwnerCode").Value) Then ownerCode = Result.rdoColumns("OwnerCode").Value
                If Not IsDBNull(Result.rdoColumns("ContractCC").Value) Then contractCompanyCode = Result.rdoColumns("ContractCC").Value
                If Not IsDBNull(Result.rdoColumns("ContractC").Value) Then contractCode = Result.rdoColumns("ContractC").Value
            End If
        End If

        If Not Result Is Nothing Then
            Result.Close()
        End If

        Return ReturnValue

    End Function

    ''' <summary>
    ''' True only when the client has exactly one CT_MILE card without a MilesOwner, and at least
    ''' one CT_MILE card names this client as MilesOwner. For example, one own card and two linked
    ''' cards give True, while two own cards give False.
    ''' </summary>
    Friend Function UniqueMilesCardOwnerDefinesContractOnLinkedMilesCards(ByVal clientCompanycode As GBasic.GBString, ByVal clientCode As GBasic.GBString) As Boolean

        Dim ReturnValue As Boolean = False
        Dim strSQL As String
        Dim Count As Boolean
        Dim Result As GMDBResultSet = Nothing

        strSQL = "SELECT Count(*) AS Qty"
        strSQL = strSQL & " FROM BadgeHisto"
        strSQL = strSQL & " WHERE CompanyCode" & clientCompanycode.VBtoSQLEgal()
        strSQL = strSQL & " AND Client_Code" & clientCode.VBtoSQLEgal()
        strSQL = strSQL & " AND CardType=" & CInt(GData.GDeclaration.ECardType.CT_MILE)
        strSQL = strSQL & " AND MilesOwner_CompanyCode IS NULL"
        strSQL = strSQL & " AND MilesOwner_Code IS NULL"

        Count = GGCI.ExecuteQueryWithResultNoNbr(strSQL, Result)

        If Count Then
            If Not Result.EOF Then
                If Not IsDBNull(Result.rdoColumns("Qty").Value) Then ReturnValue = (CInt(Result.rdoColumns("Qty").Value) = 1)
                If ReturnValue Then
                    'If there is one owner
                    strSQL = "SELECT Count(*) as Qty"
                    strSQL = strSQL & " FROM BadgeHisto"
                    strSQL = strSQL & " WHERE CardType=" & CInt(GData.GDeclaration.ECardType.CT_MILE)
                    strSQL = strSQL & " AND MilesOwner_CompanyCode" & clientCompanycode.VBtoSQLEgal()
                    strSQL = strSQL & " AND MilesOwner_Code" & clientCode.VBtoSQLEgal()

                    Result = Nothing
                    Count = GGCI.ExecuteQueryWithResultNoNbr(strSQL, Result)
                    If Count Then
                        If Not Result.EOF Then
                            If Not IsDBNull(Result.rdoColumns("Qty").Value) Then ReturnValue = (CInt(Result.rdoColumns("Qty").Value) <> 0)
                        End If
                    End If
                    If Not Result Is Nothing Then
                        Result.Close()
                    End If

                End If
            End If

            If Not Result Is Nothing Then
                Result.Close()
            End If
        End If

        Return ReturnValue

    End Function

    Private Function UpdateAllMilesCards(ByVal ClientCompanyCode As GBasic.GBString, ByVal clientCode As GBasic.GBString, ByVal newOwnerCompanyCode As GBasic.GBString, ByVal newOwnerCode As GBasic.GBString, ByVal newContractCode As GBasic.GBString) As Boolean
        Return UpdateAllMilesCards(ClientCompanyCode, clientCode, newOwnerCompanyCode, newOwnerCode, newContractCode, GGCI.MDB)
    End Function
    ''' <summary>
    ''' Propagates a mile card's contract and owner. With no new owner, ContractCode is set on the
    ''' client's own ownerless mile cards and on every mile card naming this client as owner. With a
    ''' new owner, the client's mile cards that already name an owner receive the new contract and
    ''' owner, while its ownerless cards are left untouched. With an empty client company or code
    ''' nothing runs and True is returned.
    ''' </summary>
    Private Function UpdateAllMilesCards(ByVal ClientCompanyCode As GBasic.GBString, ByVal clientCode As GBasic.GBString, ByVal newOwnerCompanyCode As GBasic.GBString, ByVal newOwnerCode As GBasic.GBString, ByVal newContractCode As GBasic.GBString, ByVal MyMDB As GMDB) As Boolean

        Dim rep As Boolean = True
        If Not String.IsNullOrEmpty(ClientCompanyCode.Value) AndAlso Not String.IsNullOrEmpty(clientCode.Value) Then
            Dim strSQL As String = String.Empty
            ' An empty company or an empty code is enough to take the "no owner" path.
            If String.IsNullOrEmpty(newOwnerCompanyCode.Value) OrElse String.IsNullOrEmpty(newOwnerCode.Value) Then
                strSQL = "UPDATE BadgeHisto SET ContractCode=" & newContractCode.VBtoSQL()
                strSQL = strSQL & " WHERE CardType=" & CInt(GData.GDeclaration.ECardType.CT_MILE)
                strSQL = strSQL & " AND ((" 'Update the miles cards with no owner
                strSQL = strSQL & " MilesOwner_CompanyCode IS NULL"
                strSQL = strSQL & " AND MilesOwner_Code IS NULL"
                strSQL = strSQL & " AND CompanyCode" & ClientCompanyCode.VBtoSQLEgal()
                strSQL = strSQL & " AND Client_Code" & clientCode.VBtoSQLEgal()
                strSQL = strSQL & ") OR ("
                strSQL = strSQL & " MilesOwner_CompanyCode" & ClientCompanyCode.VBtoSQLEgal()
                strSQL = strSQL & " AND MilesOwner_Code" & clientCode.VBtoSQLEgal()
                strSQL = strSQL & "))"
            Else
                strSQL = "UPDATE BadgeHisto SET ContractCode=" & newContractCode.VBtoSQL()
                strSQL = strSQL & ", MilesOwner_CompanyCode=" & newOwnerCompanyCode.VBtoSQL()
                strSQL = strSQL & ", MilesOwner_Code=" & newOwnerCode.VBtoSQL()
                strSQL = strSQL & " WHERE CompanyCode" & ClientCompanyCode.VBtoSQLEgal()
                strSQL = strSQL & " AND Client_Code" & clientCode.VBtoSQLEgal()
                strSQL = strSQL & " AND CardType=" & CInt(GData.GDeclaration.ECardType.CT_MILE)
                strSQL = strSQL & " AND MilesOwner_CompanyCode IS NOT NULL"
                strSQL = strSQL & " AND MilesOwner_Code IS NOT NULL"
            End If
            rep = MyMDB.ExecuteQuery(strSQL)

            If Not rep Then
                GGCI.Error.Class = "GMClient"
                GGCI.Error.Method = "UpdateAllMilesCards"
                GGCI.Error.Info = ClientCompanyCode.Value & " " & clientCode.Value
            End If
        End If
        Return rep
    End Function

    ''' <summary>
    ''' Fills linkedMilesBadgeHisto with every CT_MILE card naming ownerClient as its MilesOwner,
    ''' ordered by company and client. When the query succeeds the list is always created, even if
    ''' empty. Zero rows still return False with an EFindLinkedMilesBadge error, so callers must
    ''' check the result rather than the list.
    ''' </summary>
    Friend Function FindAllLinkedMilesBadgeHisto(ByVal ownerClient As GClient, ByRef linkedMilesBadgeHisto As List(Of GBadgeHisto)) As Boolean

        Dim strSQL As String

        strSQL = "SELECT CompanyCode,InternalRef,Client_Code,NumBadge,CreationDate,DeliveryDate,"
        strSQL = strSQL & "EndValidityDate,Valid,CauseDate,Cause_ListCode,CashState_InternalRef,"
        strSQL = strSQL & "Manual,Main_NumBadge,CardSystemCode,CardType,ContractCode,UnpaidCard,Favourite,"
        strSQL = strSQL & "MilesOwner_CompanyCode,MilesOwner_Code"
        strSQL = strSQL & " FROM BadgeHisto"
        strSQL = strSQL & " WHERE MilesOwner_CompanyCode" & ownerClient.CompanyCode.VBtoSQLEgal()
        strSQL = strSQL & " AND MilesOwner_Code" & ownerClient.Code.VBtoSQLEgal()
        strSQL = strSQL & " AND CardType=" & CInt(GData.GDeclaration.ECardType.CT_MILE)
        strSQL = strSQL & " ORDER BY CompanyCode,Client_Code"

        '*******************************************************************************
        '  Ouverture d'un jeu d'enregistrements.
        '*******************************************************************************
        Dim res As GBasic.GMDBResultSet = Nothing
        Dim NumberRows As Integer
        Dim ReturnValue As Boolean
        ReturnValue = GGCI.ExecuteQueryWithResult(strSQL, res, NumberRows)

        If ReturnValue Then
            linkedMilesBadgeHisto = New List(Of GBadgeHisto)
            Dim currBdgHist As GBadgeHisto = New GBadgeHisto

            '*******************************************************************************
            '  Stockage des données dans la liste.
            '*******************************************************************************
            While Not res.EOF
                InitBadgeHisto(res, currBdgHist)
                linkedMilesBadgeHisto.Add(currBdgHist)
                ' A fresh object is created after each Add, because the list keeps references and
                ' InitBadgeHisto fills the object in place.
                currBdgHist = New GBadgeHisto
                res.MoveNext()
            End While
        End If

        If Not ReturnValue Or NumberRows = 0 Then
            ReturnValue = False
            GGCI.Error.Init(MMessage, EGGCDomain.EGGCGMClient, Error_Renamed.EFindLinkedMilesBadge, GBasic.GDeclaration.EErrorLevel.ELError, _
                            "GMClient", "GetAllLinkedMilesCards")
        End If

        If Not res Is Nothing Then
            res.Close()
        End If

        Return ReturnValue

    End Function

    ''' <summary>
    ''' Returns the sum of mile quantities whose InsertDate is strictly before minDate. It filters
    ''' on InsertDate, not OperationDate, and gives 0 when nothing matches or the query fails.
    ''' </summary>
    Friend Function GetMilesAmountBeforeDate(ByVal Client As GClient, ByVal minDate As GBDate) As Integer

        Dim ReturnValue As Integer = 0
        Dim strSQL As String
        Dim Count As Boolean
        Dim Result As GMDBResultSet = Nothing

        strSQL = "SELECT Sum(Quantity) As Qty"
        strSQL = strSQL & " FROM MileHisto"
        strSQL = strSQL & " WHERE CompanyCode" & Client.CompanyCode.VBtoSQLEgal()
        strSQL = strSQL & " AND ClientCode" & Client.Code.VBtoSQLEgal()
        strSQL = strSQL & " AND InsertDate < " & minDate.DateTimeVBtoSQL(GGCI.BaseType)

        Count = GGCI.ExecuteQueryWithResultNoNbr(strSQL, Result)

        If Count Then
            If Not Result.EOF Then
                If Not IsDBNull(Result.rdoColumns("Qty").Value) Then ReturnValue = Result.rdoColumns("Qty").Value
            End If
        End If

        If Not Result Is Nothing Then
            Result.Close()
        End If

        Return ReturnValue

    End Function
    ''' <summary>
    ''' Deletes all mile movements of the client. The function's name is its success flag, with the
    ''' same ByQuery and transaction pattern as DeleteBadgeHisto. Error context is filled in only
    ''' outside ByQuery mode.
    ''' </summary>
    Friend Function DeleteAllMilesHistoOfClient(ByVal Client As GClient, ByVal gcommit As Boolean) As Boolean

        Dim strSQL As String = "DELETE FROM MileHisto"
        strSQL = strSQL & " WHERE CompanyCode" & Client.CompanyCode.VBtoSQLEgal()
        strSQL = strSQL & " AND ClientCode" & Client.Code.VBtoSQLEgal()

        DeleteAllMilesHistoOfClient = True

        If GGCI.ByQuery Then
            Dim q As New GGQuery.GQuery
            q.DSN.Value = GGCI.DSN
            q.Query.Value = strSQL
            If DeleteAllMilesHistoOfClient Then DeleteAllMilesHistoOfClient = q.AddNew(True)
        Else
            ' Here BeginTransaction's result does gate the DELETE.
            If gcommit Then DeleteAllMilesHistoOfClient = GGCI.BeginTransaction()

            If DeleteAllMilesHistoOfClient Then DeleteAllMilesHistoOfClient = GGCI.ExecuteQuery(strSQL)

            If gcommit Then GGCI.EndTransaction(DeleteAllMilesHistoOfClient)


            If Not DeleteAllMilesHistoOfClient Then
                GGCI.Error.Class = "GMClient"
                GGCI.Error.Method = "DeleteAllMilesHistoOfClient"
                GGCI.Error.Info = Client.CompanyCode.Value & " " & Client.Code.Value
            End If
        End If

    End Function

#Region "Enumération"

    ''' <summary>
    ''' Message identifiers passed to MMessage, both for error reports (GGCI.Error.Init) and for
    ''' column captions in UpdateObjectsPadTable. The members take implicit values from 0 upward in
    ''' declaration order, so inserting one in the middle renumbers every later member.
    ''' </summary>
    Private Enum Error_Renamed
        EFindCLient
        EFindBadgeHisto
        EFindFirstBadgeHisto
        EFindLastBadgeHistoBlocked
        EColumnCode
        EColumnName
        EColumnFirstname
        EColumnZipCode
        EColumnTown
        EColumnCountry
        EColumnClientType
        EColumnContractCustomer
        EColumnExternalReference
        EColumnBirthDate
        EFindFavouriteBadgeHisto
        EFindLinkedMilesBadge
    End Enum

#End Region

End Class
