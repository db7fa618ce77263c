''' <summary>
''' Reads and writes accounts, currencies with their exchange rates, taxes with their dated rate
''' periods, and payment types with their MoreInfo links, by building SQL text and running it
''' through GGlobal.MDB. Most writers follow one pattern: when GCommit is True they open and end
''' their own transaction, otherwise they run inside a transaction the caller already holds, and on
''' failure they fill GGlobal.GDI.Error with class, method and key. Most single-row finders treat
''' any row count other than one as a failure and raise a warning through GDI.Error.Init, while
''' collection finders create one new object per row. Four FindFirst/FindNext pairs walk a result
''' set kept in a class field between calls, so FindFirst must run before FindNext, and the cursor
''' is closed and cleared once it reaches the end or the walk restarts. The class also checks an
''' IBAN key by the mod-97 rule and tests whether an account number is already taken.
''' </summary>
Friend Class GMPayment

    Private Const MyDomain As GDeclaration.EGDDomain = GDeclaration.EGDDomain.EGDDGMPayment
    Private LinkMoreInfoResult As GBasic.GMDBResultSet
    ''' <summary>
    ''' PaymentTypeResult, PaymentTypeToSaleResult, TaxPeriodResult and CurrencyResult each hold the
    ''' open cursor of one FindFirst/FindNext pair between calls. Each is closed and set to Nothing
    ''' when its walk ends, when FindFirst finds no rows, or when FindFirst restarts the walk.
    ''' </summary>
    Private PaymentTypeResult As GBasic.GMDBResultSet
    Private PaymentTypeToSaleResult As GBasic.GMDBResultSet
    Private TaxPeriodResult As GBasic.GMDBResultSet
    Private CurrencyResult As GBasic.GMDBResultSet
    '
    Private Enum Error_Renamed
        EFindAccount = 0
        EFindCurrency = 1
        EFindTax = 2
        EFindPaymentType = 3
        EFindTaxRate = 4
        EFindTaxCode = 5
        EFindPaymentToSale = 6
        EFindLinkMoreInfo = 7
    End Enum
    '
    '-------------------
    'Compte classé
    '-------------------
    Public Function AddNewAccount(ByVal Account As GAccount, ByVal GCommit As Boolean) As Boolean
        Dim Commit As Boolean
        Dim Query As String

        Commit = True

        Query = " INSERT INTO Account (CompanyCode,Code,Num,Label, Country)"
        ' VBtoSQL turns each typed value into its SQL literal. Country_Renamed is appended as a
        ' bare number.
        Query = Query & " VALUES (" & Account.CompanyCode.VBtoSQL
        Query = Query & "," & Account.Code.VBtoSQL
        Query = Query & "," & Account.Num.VBtoSQL
        Query = Query & "," & Account.Label.VBtoSQL
        Query = Query & "," & Account.Country_Renamed
        Query = Query & ")"

        ' With GCommit True the call owns its transaction: a failed BeginTransaction skips the
        ' query, and EndTransaction receives the outcome flag. With GCommit False only the query
        ' runs, and the commit or rollback belongs to the caller's transaction.
        If GCommit Then Commit = GGlobal.MDB.BeginTransaction()
        If Commit Then Commit = GGlobal.MDB.ExecuteQuery(Query)
        If GCommit Then GGlobal.MDB.EndTransaction(Commit)
        'Rollback si erreur
        If Not Commit Then
            ' The error record is only filled here, not raised. The caller must read GDI.Error
            ' after a False return.
            GGlobal.GDI.Error.Class = "GMPayment"
            GGlobal.GDI.Error.Method = "AddNewAccount"
            GGlobal.GDI.Error.Info = Account.CompanyCode.Value & " " & Account.Code.Value
        End If

        AddNewAccount = Commit
    End Function

    ''' <summary>
    ''' Overwrites the number, label, country, all bank fields and ExternalRef of the row selected
    ''' by CompanyCode and Code. The key itself cannot change through this method.
    ''' </summary>
    Public Function UpdateAccount(ByVal Account As GAccount, ByVal GCommit As Boolean) As Boolean
        Dim Commit As Boolean
        Dim Query As String

        Commit = True

        Query = " UPDATE Account SET Num = " & Account.Num.VBtoSQL
        Query = Query & ",Label = " & Account.Label.VBtoSQL
        Query = Query & ",Country = " & Account.Country_Renamed
        Query = Query & ",BankName=" & Account.BankName.VBtoSQL
        Query = Query & ",BankBIC=" & Account.BankBIC.VBtoSQL
        Query = Query & ",BankAddress1=" & Account.BankAddress1.VBtoSQL
        Query = Query & ",BankAddress2=" & Account.BankAddress2.VBtoSQL
        Query = Query & ",BankPostCode=" & Account.BankPostCode.VBtoSQL
        Query = Query & ",BankTown=" & Account.BankTown.VBtoSQL
        Query = Query & ",BankCountry=" & Account.BankCountry.VBtoSQL
        Query = Query & ",ExternalRef=" & Account.ExternalRef.VBtoSQL
        ' VBtoSQLEgal returns the comparison operator together with the literal, which is why no
        ' equals sign follows the column name.
        Query = Query & " WHERE CompanyCode" & Account.CompanyCode.VBtoSQLEgal
        Query = Query & " AND Code" & Account.Code.VBtoSQLEgal

        If GCommit Then Commit = GGlobal.MDB.BeginTransaction()
        If Commit Then Commit = GGlobal.MDB.ExecuteQuery(Query)
        If GCommit Then GGlobal.MDB.EndTransaction(Commit)

        'Rollback si erreur
        If Not Commit Then
            GGlobal.GDI.Error.Class = "GMPayment"
            GGlobal.GDI.Error.Method = "UpdateAccount"
            GGlobal.GDI.Error.Info = Account.CompanyCode.Value & " " & Account.Code.Value
        End If

        UpdateAccount = Commit
    End Function


    ''' <summary>
    ''' Deletes the single account selected by company and code. The delete uses the same
    ''' transaction and error pattern as the insert.
    ''' </summary>
    Public Function DeleteAccount(ByVal Account As GAccount, ByVal GCommit As Boolean) As Boolean
        Dim Query As String
        Dim Commit As Boolean

        Commit = True

        Query = " DELETE FROM Account "
        Query = Query & " WHERE CompanyCode" & Account.CompanyCode.VBtoSQLEgal
        Query = Query & " AND Code" & Account.Code.VBtoSQLEgal

        If GCommit Then Commit = GGlobal.MDB.BeginTransaction()
        If Commit Then Commit = GGlobal.MDB.ExecuteQuery(Query)
        If GCommit Then GGlobal.MDB.EndTransaction(Commit)

        'Rollback si erreur
        If Not Commit Then
            GGlobal.GDI.Error.Class = "GMPayment"
            GGlobal.GDI.Error.Method = "DeleteAccount"
            GGlobal.GDI.Error.Info = Account.CompanyCode.Value & " " & Account.Code.Value
        End If

        DeleteAccount = Commit
    End Function


    ''' <summary>
    ''' Loads the account keyed by company and code into the caller's Account. Zero rows (unknown
    ''' key) and more than one row (duplicate key) both give False with an EFindAccount warning, and
    ''' in both cases Account is left untouched.
    ''' </summary>
    Public Function FindAccount(ByVal CompanyCode As GBasic.GBString,
                                ByVal Code As GBasic.GBString,
                                ByRef Account As GAccount) As Boolean
        Dim myResult As GBasic.GMDBResultSet = Nothing
        Dim FindAccountOK As Boolean
        Dim NbrRow As Integer
        Dim Query As String
        FindAccountOK = True

        Query = " SELECT CompanyCode,Code,Num,Label,Country,BankName,BankBIC,BankAddress1,BankAddress2,BankPostCode,BankTown,BankCountry,ExternalRef"
        Query = Query & " FROM Account "
        Query = Query & " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal
        Query = Query & " AND Code" & Code.VBtoSQLEgal

        FindAccountOK = GGlobal.MDB.ExecuteQueryWithResult(Query, myResult, NbrRow)

        If FindAccountOK Then
            If NbrRow <> 1 Then
                GGlobal.GDI.Error.Init(GGlobal.MMessage,
                                        12,
                                        Error_Renamed.EFindAccount,
                                        GBasic.GDeclaration.EErrorLevel.EErrorWarning,
                                        "GMPayment",
                                        "FindAccount",
                                        CompanyCode.Value & Code.Value,
                                        "", 0, "")
                FindAccountOK = False
            Else
                initAccount(myResult, Account)
            End If

        End If
        ' The cursor is closed only after initAccount has read from it, and only if the query
        ' actually opened one.
        If Not myResult Is Nothing Then myResult.Close()

        Return FindAccountOK
    End Function


    ''' <summary>
    ''' Returns Nothing when the query fails, an empty collection when no row matches, and otherwise
    ''' one fresh GAccount per row in the order the database returns them. ExternalRef is not
    ''' filtered by company, so accounts from several companies can come back.
    ''' </summary>
    Public Function FindAccountByExternalRef(ByVal ExternalRef As GBasic.GBString) As GBasic.GGenericCollection(Of GAccount)
        Dim myResult As GBasic.GMDBResultSet = Nothing
        Dim FindAccount As Boolean
        Dim NbrRow As Integer
        Dim accounts As GBasic.GGenericCollection(Of GAccount) = Nothing
        FindAccount = True

        Dim Query As String = " SELECT CompanyCode,Code,Num,Label,Country,BankName,BankBIC,BankAddress1,BankAddress2,BankPostCode,BankTown,BankCountry,ExternalRef"
        Query = Query & " FROM Account "
        Query = Query & " WHERE ExternalRef" & ExternalRef.VBtoSQLEgal()

        FindAccount = GGlobal.MDB.ExecuteQueryWithResult(Query, myResult, NbrRow)

        If FindAccount Then
            accounts = New GBasic.GGenericCollection(Of GAccount)

            While (Not myResult.EOF)
                Dim account As New GAccount()
                initAccount(myResult, account)
                accounts.Add(account, Nothing, Nothing, Nothing)
                myResult.MoveNext()
            End While
        End If

        If Not myResult Is Nothing Then myResult.Close()

        Return accounts
    End Function

    ''' <summary>
    ''' Copies the row under the cursor into Account without moving the cursor, so each caller
    ''' advances it itself. Country goes through CByte, so the stored value must lie between 0 and
    ''' 255.
    ''' </summary>
    Private Sub initAccount(ByVal MyResult As GBasic.GMDBResultSet, ByRef Account As GAccount)

        Account.CompanyCode.SQLToVB(MyResult.rdoColumns("CompanyCode").Value)
        Account.Code.SQLToVB(MyResult.rdoColumns("Code").Value)
        Account.Num.SQLToVB(MyResult.rdoColumns("Num").Value)
        Account.Label.SQLToVB(MyResult.rdoColumns("Label").Value)
        Account.Country_Renamed = CByte(MyResult.rdoColumns("Country").Value)
        Account.BankName.SQLToVB(MyResult.rdoColumns("BankName").Value)
        Account.BankBIC.SQLToVB(MyResult.rdoColumns("BankBIC").Value)
        Account.BankAddress1.SQLToVB(MyResult.rdoColumns("BankAddress1").Value)
        Account.BankAddress2.SQLToVB(MyResult.rdoColumns("BankAddress2").Value)
        Account.BankPostCode.SQLToVB(MyResult.rdoColumns("BankPostCode").Value)
        Account.BankTown.SQLToVB(MyResult.rdoColumns("BankTown").Value)
        Account.BankCountry.SQLToVB(MyResult.rdoColumns("BankCountry").Value)
        Account.ExternalRef.SQLToVB(MyResult.rdoColumns("ExternalRef").Value)
    End Sub
    '-----------------
    'Devise
    '-----------------
    Public Function AddNewCurrency(ByVal TCurrency As GCurrency, ByVal GCommit As Boolean) As Boolean
        Dim Commit As Boolean
        Dim Query As String

        Commit = True
        Query = "INSERT INTO TCurrency (CompanyCode,Code,CodeAlpha,Label,Format,CurrencyType,CurrencyPrecision,"
        Query = Query & "CashPrecision,BusinessRound,BusinessRoundRule,CashRoundRule,CodeIso,WithBlank,ExternalRef,SymbolFirst)"
        'value
        Query = Query & " VALUES (" & TCurrency.CompanyCode.VBtoSQL
        Query = Query & "," & TCurrency.Code.VBtoSQL
        Query = Query & "," & TCurrency.CodeAlpha.VBtoSQL
        Query = Query & "," & TCurrency.Label.VBtoSQL
        Query = Query & "," & TCurrency.CFormat.VBtoSQL
        ' CurrencyType and the two rounding rules are enum values, and they are written as plain
        ' numbers without quoting.
        Query = Query & "," & TCurrency.CurrencyType
        Query = Query & "," & TCurrency.CurrencyPrecision.VBtoSQL
        Query = Query & "," & TCurrency.CashPrecision.VBtoSQL
        Query = Query & "," & TCurrency.BusinessRound.VBtoSQL
        Query = Query & "," & TCurrency.BusinessRoundRule
        Query = Query & "," & TCurrency.CashRoundRule
        Query = Query & "," & TCurrency.CodeIso.VBtoSQL
        Query = Query & "," & TCurrency.WithBlank.VBtoSQL(GGlobal.MDB.BaseType)
        Query = Query & "," & TCurrency.ExternalRef.VBtoSQL
        Query = Query & "," & TCurrency.SymbolFirst.VBtoSQL(GGlobal.MDB.BaseType)
        Query = Query & ")"

        If GCommit Then Commit = GGlobal.MDB.BeginTransaction()
        If Commit Then Commit = GGlobal.MDB.ExecuteQuery(Query)
        If GCommit Then GGlobal.MDB.EndTransaction(Commit)

        'Rollback si erreur
        If Not Commit Then
            GGlobal.GDI.Error.Class = "GMPayment"
            GGlobal.GDI.Error.Method = "AddNewCurrency"
            GGlobal.GDI.Error.Info = TCurrency.Code.Value
        End If

        AddNewCurrency = Commit
    End Function


    ''' <summary>
    ''' Stores one directed rate. The base currency goes into the columns ending in 1 and the target
    ''' into the columns ending in 2, so FindExchangeRateIn and DeleteLinkExchangeRateIn find this
    ''' row only when called with the same argument order. The row's own CompanyCode column takes
    ''' the base currency's company.
    ''' </summary>
    Public Function AddLinkExchangeRateIn(ByVal BaseCurrency As GCurrency,
                                         ByVal TCurrency As GCurrency,
                                         ByVal Rate_Renamed As GBasic.GBDouble,
                                         ByVal GCommit As Boolean) As Boolean
        Dim Commit As Boolean
        Dim Query As String

        Commit = True
        Query = " INSERT INTO ExchangeRate(CompanyCode,TCurrency_CompanyCode1,TCurrency_Code1,TCurrency_CompanyCode2," &
                "TCurrency_Code2,Rate1In2) VALUES ("
        Query = Query & BaseCurrency.CompanyCode.VBtoSQL
        Query = Query & "," & BaseCurrency.CompanyCode.VBtoSQL
        Query = Query & "," & BaseCurrency.Code.VBtoSQL
        Query = Query & "," & TCurrency.CompanyCode.VBtoSQL
        Query = Query & "," & TCurrency.Code.VBtoSQL
        Query = Query & "," & Rate_Renamed.VBtoSQL
        Query = Query & ")"

        'Transaction dans base
        If GCommit Then Commit = GGlobal.MDB.BeginTransaction()
        If Commit Then Commit = GGlobal.MDB.ExecuteQuery(Query)
        If GCommit Then GGlobal.MDB.EndTransaction(Commit)

        'Rollback si erreur
        If Not Commit Then
            GGlobal.GDI.Error.Class = "GMPayment"
            GGlobal.GDI.Error.Method = "AddLinkExchangeRateIn"
            GGlobal.GDI.Error.Info = BaseCurrency.Code.Value
        End If
        AddLinkExchangeRateIn = Commit
    End Function


    ''' <summary>
    ''' Code and CompanyCode only select the row, and every other column is overwritten from
    ''' TCurrency. The caller therefore has to pass a fully loaded object, such as one filled by
    ''' FindCurrency, or the unloaded fields end up written to the database.
    ''' </summary>
    Public Function UpdateCurrency(ByVal TCurrency As GCurrency, ByVal GCommit As Boolean) As Boolean
        Dim Commit As Boolean
        Dim Query As String

        Commit = True

        Query = "UPDATE TCurrency SET "
        'values
        Query = Query & " CodeAlpha = " & TCurrency.CodeAlpha.VBtoSQL
        Query = Query & ", Label = " & TCurrency.Label.VBtoSQL
        Query = Query & ", Format = " & TCurrency.CFormat.VBtoSQL
        Query = Query & ", CurrencyType = " & TCurrency.CurrencyType
        Query = Query & ", CurrencyPrecision = " & TCurrency.CurrencyPrecision.VBtoSQL
        Query = Query & ", CashPrecision =" & TCurrency.CashPrecision.VBtoSQL
        Query = Query & ", BusinessRound = " & TCurrency.BusinessRound.VBtoSQL
        Query = Query & ", BusinessRoundRule = " & TCurrency.BusinessRoundRule
        Query = Query & ", CashRoundRule = " & TCurrency.CashRoundRule
        Query = Query & ", CodeIso = " & TCurrency.CodeIso.VBtoSQL
        Query = Query & ", WithBlank = " & TCurrency.WithBlank.VBtoSQL(GGlobal.MDB.BaseType)
        Query = Query & ",ExternalRef=" & TCurrency.ExternalRef.VBtoSQL
        Query = Query & ",SymbolFirst=" & TCurrency.SymbolFirst.VBtoSQL(GGlobal.MDB.BaseType)

        Query = Query & " WHERE Code" & TCurrency.Code.VBtoSQLEgal
        Query = Query & " AND CompanyCode" & TCurrency.CompanyCode.VBtoSQLEgal

        'Transaction dans base
        If GCommit Then Commit = GGlobal.MDB.BeginTransaction()
        If Commit Then Commit = GGlobal.MDB.ExecuteQuery(Query)
        If GCommit Then GGlobal.MDB.EndTransaction(Commit)

        'Rollback si erreur
        If Not Commit Then
            GGlobal.GDI.Error.Class = "GMPayment"
            GGlobal.GDI.Error.Method = "UpdateCurrency"
            GGlobal.GDI.Error.Info = TCurrency.Code.Value
        End If
        UpdateCurrency = Commit
    End Function

    Public Function DeleteCurrency(ByVal TCurrency As GCurrency, ByVal GCommit As Boolean) As Boolean
        Dim Commit As Boolean
        Dim Query As String

        Commit = True
        'Transaction

        If GCommit Then Commit = GGlobal.MDB.BeginTransaction()
        ' Rates are removed first wherever the currency sits on either side of a pair, so no
        ' ExchangeRate row keeps referring to the deleted currency.
        Query = "DELETE FROM ExchangeRate WHERE (TCurrency_Code1" & TCurrency.Code.VBtoSQLEgal
        Query = Query & " AND TCurrency_CompanyCode1" & TCurrency.CompanyCode.VBtoSQLEgal
        Query = Query & ") OR (TCurrency_CompanyCode2" & TCurrency.CompanyCode.VBtoSQLEgal
        Query = Query & " AND TCurrency_Code2" & TCurrency.Code.VBtoSQLEgal & ")"

        'Transaction dans base
        If Commit Then Commit = GGlobal.MDB.ExecuteQuery(Query)
        ' Each step runs only while Commit is still True, so a failed rate delete skips the
        ' currency delete.
        Query = "DELETE FROM TCurrency"
        Query = Query & " WHERE Code" & TCurrency.Code.VBtoSQLEgal
        Query = Query & " AND CompanyCode" & TCurrency.CompanyCode.VBtoSQLEgal

        If Commit Then Commit = GGlobal.MDB.ExecuteQuery(Query)

        ' If the deleted currency is the one held in GDI.SecondCurrency, the companies linked to
        ' it are unlinked inside the same transaction. Passing False stops UnlinkAllFromCurrency
        ' from opening its own transaction. The in-memory reference is cleared only after that
        ' unlink succeeds.
        If Commit AndAlso GGlobal.GDI.SecondCurrency IsNot Nothing Then
            If GGlobal.GDI.SecondCurrency.Code.Value = TCurrency.Code.Value And
               GGlobal.GDI.SecondCurrency.CompanyCode.Value = TCurrency.CompanyCode.Value Then
                Commit = GGlobal.MCompany.UnlinkAllFromCurrency(TCurrency, False)
                If Commit Then GGlobal.GDI.SecondCurrency = Nothing
            End If
        End If

        If GCommit Then GGlobal.MDB.EndTransaction(Commit)

        'Rollback si erreur
        If Not Commit Then
            GGlobal.GDI.Error.Class = "GMPayment"
            GGlobal.GDI.Error.Method = "DeleteCurrency"
            GGlobal.GDI.Error.Info = TCurrency.Code.Value
        End If

        DeleteCurrency = Commit
    End Function


    ''' <summary>
    ''' Empties the whole ExchangeRate table for every company, not only for the current one.
    ''' </summary>
    Public Function DeleteAllExchangeRate(ByVal GCommit As Boolean) As Boolean
        Dim Query As String
        Dim Commit As Boolean

        Commit = True
        'value
        Query = " Delete from ExchangeRate "

        'Transaction dans base
        If GCommit Then Commit = GGlobal.MDB.BeginTransaction()
        If Commit Then Commit = GGlobal.MDB.ExecuteQuery(Query)
        If GCommit Then GGlobal.MDB.EndTransaction(Commit)

        'Rollback si erreur
        If Not Commit Then
            GGlobal.GDI.Error.Class = "GMPayment"
            GGlobal.GDI.Error.Method = "DeleteAllExchangeRate"
            GGlobal.GDI.Error.Info = ""
        End If

        DeleteAllExchangeRate = Commit
    End Function


    ''' <summary>
    ''' Removes only the directed row from base to target. A rate stored in the other direction
    ''' stays in place.
    ''' </summary>
    Public Function DeleteLinkExchangeRateIn(ByVal BaseCurrency As GCurrency,
                                            ByVal TCurrency As GCurrency,
                                            ByVal GCommit As Boolean) As Boolean
        Dim Query As String
        Dim Commit As Boolean

        Commit = True
        'value
        Query = " DELETE FROM ExchangeRate WHERE TCurrency_Code1" & BaseCurrency.Code.VBtoSQLEgal
        Query = Query & " AND TCurrency_CompanyCode1" & BaseCurrency.CompanyCode.VBtoSQLEgal
        Query = Query & " AND TCurrency_CompanyCode2" & TCurrency.CompanyCode.VBtoSQLEgal
        Query = Query & " AND TCurrency_Code2" & TCurrency.Code.VBtoSQLEgal

        'Transaction dans base
        If GCommit Then Commit = GGlobal.MDB.BeginTransaction()
        If Commit Then Commit = GGlobal.MDB.ExecuteQuery(Query)
        If GCommit Then GGlobal.MDB.EndTransaction(Commit)

        'Rollback si erreur
        If Not Commit Then
            GGlobal.GDI.Error.Class = "GMPayment"
            GGlobal.GDI.Error.Method = "DeleteAllLinkExchangeRateIn"
            GGlobal.GDI.Error.Info = BaseCurrency.Code.Value
        End If

        DeleteLinkExchangeRateIn = Commit
    End Function


    ''' <summary>
    ''' Reads Rate1In2 for the directed pair written by AddLinkExchangeRateIn. No row, or several
    ''' rows for the same pair, gives False with an EFindCurrency warning, and Rate_Renamed keeps
    ''' its previous value.
    ''' </summary>
    Public Function FindExchangeRateIn(ByVal BaseCurrency As GCurrency,
                                      ByVal TCurrency As GCurrency,
                                      ByRef Rate_Renamed As GBasic.GBDouble) As Boolean
        Dim myResult As GBasic.GMDBResultSet = Nothing
        Dim FindExchangeRateInOK As Boolean
        Dim NbrRow As Integer
        Dim Query As String

        FindExchangeRateInOK = True
        Query = " SELECT Rate1In2 FROM ExchangeRate WHERE TCurrency_Code1" & BaseCurrency.Code.VBtoSQLEgal
        Query = Query & " AND TCurrency_CompanyCode1" & BaseCurrency.CompanyCode.VBtoSQLEgal
        Query = Query & " AND TCurrency_CompanyCode2" & TCurrency.CompanyCode.VBtoSQLEgal
        Query = Query & " AND TCurrency_Code2" & TCurrency.Code.VBtoSQLEgal

        FindExchangeRateInOK = GGlobal.MDB.ExecuteQueryWithResult(Query, myResult, NbrRow)

        If FindExchangeRateInOK Then
            If NbrRow <> 1 Then
                GGlobal.GDI.Error.Init(GGlobal.MMessage,
                                        12,
                                        Error_Renamed.EFindCurrency,
                                        GBasic.GDeclaration.EErrorLevel.EErrorWarning,
                                        "GMPayment",
                                        "FindExchangeRateIn",
                                        BaseCurrency.Code.Value & " " & TCurrency.Code.Value,
                                        "", 0, "")
                FindExchangeRateInOK = False
            Else
                Rate_Renamed.SQLToVB(myResult.rdoColumns("Rate1In2").Value)
            End If
        End If
        If Not myResult Is Nothing Then myResult.Close()

        FindExchangeRateIn = FindExchangeRateInOK
    End Function


    ''' <summary>
    ''' Starts a walk over the currencies matched by the company filter that
    ''' Company.ConfigCodeToSQLEgal builds from WithSuppliers. The previous cursor is closed first,
    ''' so restarting midway never leaves a result set open. On success the first row is already
    ''' loaded into Currency, and CurrencyResult stays open for FindNextCurrency.
    ''' </summary>
    Public Function FindFirstCurrency(ByVal Company As GCompany,
                                     ByVal WithSuppliers As Boolean,
                                     ByRef Currency As GCurrency) As Boolean
        Dim Commit As Boolean
        Dim NbrRow As Integer
        Dim Query As String
        Commit = True

        If Not CurrencyResult Is Nothing Then
            CurrencyResult.Close()
            CurrencyResult = Nothing
        End If

        Query = " SELECT CompanyCode,Code,CodeAlpha,Label,Format,CurrencyType,CurrencyPrecision,"
        Query = Query & "CashPrecision,BusinessRound,BusinessRoundRule,CashRoundRule,CodeIso,WithBlank,ExternalRef,SymbolFirst"
        Query = Query & " FROM TCurrency "
        Query = Query & " WHERE CompanyCode" & Company.ConfigCodeToSQLEgal(WithSuppliers)
        Commit = GGlobal.MDB.ExecuteQueryWithResult(Query, CurrencyResult, NbrRow)
        ' Zero rows is reported as a warning and the cursor is discarded, so a following
        ' FindNextCurrency returns False at once.
        If NbrRow = 0 Then
            GGlobal.GDI.Error.Init(GGlobal.MMessage,
                                    12,
                                    Error_Renamed.EFindCurrency,
                                    GBasic.GDeclaration.EErrorLevel.EErrorWarning,
                                    "GMPayment",
                                    "FindFirsCurrency",
                                    "", "", 0, "")
            If Not CurrencyResult Is Nothing Then
                CurrencyResult.Close()
                CurrencyResult = Nothing
            End If
            Commit = False
        Else
            If Commit Then InitCurrency(CurrencyResult, Currency)
        End If

        FindFirstCurrency = Commit
    End Function

    ''' <summary>
    ''' Advances the cursor opened by FindFirstCurrency and loads the new row. When the move reaches
    ''' EOF, the cursor is closed and cleared, and the method returns False with Currency unchanged.
    ''' For example, with three rows FindFirst loads row 1, two FindNext calls load rows 2 and 3,
    ''' and a third FindNext ends the walk.
    ''' </summary>
    Public Function FindNextCurrency(ByRef Currency As GCurrency) As Boolean
        Dim Commit As Boolean
        Commit = True

        If CurrencyResult Is Nothing Then
            Commit = False
        Else
            If Not CurrencyResult.EOF Then
                CurrencyResult.MoveNext()
            End If
            If CurrencyResult.EOF Then
                Commit = False
                CurrencyResult.Close()
                CurrencyResult = Nothing
            End If
            If Commit Then InitCurrency(CurrencyResult, Currency)
        End If
        FindNextCurrency = Commit
    End Function


    ''' <summary>
    ''' Appends every currency of one company to the caller's list, in Code order. The list must
    ''' already exist, and it is not cleared first. The Finally block closes the result set even if
    ''' a conversion throws while a row is being read.
    ''' </summary>
    Public Function FindAllCurrencies(ByVal CompanyCode As GBasic.GBString, ByRef Currencies As System.Collections.Generic.List(Of GCurrency)) As Boolean
        Dim myResult As GBasic.GMDBResultSet = Nothing
        Dim NbrRow As Integer
        Dim AllCurrencyOK As Boolean
        Dim Query As String
        Dim Currency As New GCurrency()
        Try
            Query = " SELECT CompanyCode,Code,CodeAlpha,Label,Format,CurrencyType,CurrencyPrecision,"
            Query = Query & "CashPrecision,BusinessRound,BusinessRoundRule,CashRoundRule,CodeIso,WithBlank,ExternalRef,SymbolFirst"
            Query = Query & " FROM TCurrency "
            Query = Query & " WHERE CompanyCode " & CompanyCode.VBtoSQLEgal()
            Query = Query & " ORDER BY Code"

            AllCurrencyOK = GGlobal.MDB.ExecuteQueryWithResult(Query, myResult, NbrRow)

            If AllCurrencyOK Then
                While (Not myResult.EOF)
                    InitCurrency(myResult, Currency)
                    Currencies.Add(Currency)
                    ' A new GCurrency is created after each Add. Refilling the same instance would
                    ' make every entry in the list the same object, showing the last row.
                    Currency = Nothing
                    Currency = New GCurrency()
                    myResult.MoveNext()
                End While
            End If

            Return AllCurrencyOK
        Finally
            If Not myResult Is Nothing Then myResult.Close()
        End Try
    End Function

    ''' <summary>
    ''' Loads the currency keyed by Code within one company. Any row count other than one gives
    ''' False with a warning and leaves TCurrency untouched.
    ''' </summary>
    Public Function FindCurrency(ByVal CompanyCode As GBasic.GBString,
                                ByVal Code As GBasic.GBString,
                                ByRef TCurrency As GCurrency) As Boolean
        Dim myResult As GBasic.GMDBResultSet = Nothing
        Dim FindCurrencyOK As Boolean
        Dim NbrRow As Integer
        Dim Query As String

        FindCurrencyOK = True
        Query = " SELECT CompanyCode,Code,CodeAlpha,Label,Format,CurrencyType,CurrencyPrecision,"
        Query = Query & "CashPrecision,BusinessRound,BusinessRoundRule,CashRoundRule,CodeIso,WithBlank,ExternalRef,SymbolFirst"
        Query = Query & " FROM TCurrency "
        Query = Query & " WHERE Code" & Code.VBtoSQLEgal
        Query = Query & " AND CompanyCode " & CompanyCode.VBtoSQLEgal

        FindCurrencyOK = GGlobal.MDB.ExecuteQueryWithResult(Query, myResult, NbrRow)

        If FindCurrencyOK Then
            If NbrRow <> 1 Then
                GGlobal.GDI.Error.Init(GGlobal.MMessage,
                                        12,
                                        Error_Renamed.EFindCurrency,
                                        GBasic.GDeclaration.EErrorLevel.EErrorWarning,
                                        "GMPayment",
                                        "FindCurrency",
                                        Code.Value,
                                        "", 0, "")
                FindCurrencyOK = False
            Else
                InitCurrency(myResult, TCurrency)
            End If
        End If
        If Not myResult Is Nothing Then myResult.Close()

        Return FindCurrencyOK
    End Function


    ''' <summary>
    ''' Fills Currency from the row under the cursor. CurrencyType and the two rounding rules are
    ''' cast straight from the stored numbers to their enums, so a number with no matching enum
    ''' member is kept as it is rather than rejected.
    ''' </summary>
    Private Sub InitCurrency(ByVal Result As GBasic.GMDBResultSet, ByRef Currency As GCurrency)
        Currency.CompanyCode.SQLToVB(Result.rdoColumns("CompanyCode").Value)
        Currency.Code.SQLToVB(Result.rdoColumns("Code").Value)
        Currency.CodeAlpha.SQLToVB(Result.rdoColumns("CodeAlpha").Value)
        Currency.Label.SQLToVB(Result.rdoColumns("Label").Value)
        Currency.CFormat.SQLToVB(Result.rdoColumns("Format").Value)
        Currency.CurrencyType = CType(Result.rdoColumns("CurrencyType").Value, GDeclaration.ECurrencyType)
        Currency.CurrencyPrecision.SQLToVB(Result.rdoColumns("CurrencyPrecision").Value)
        Currency.CashPrecision.SQLToVB(Result.rdoColumns("CashPrecision").Value)
        Currency.BusinessRound.SQLToVB(Result.rdoColumns("BusinessRound").Value)
        Currency.BusinessRoundRule = CType(Result.rdoColumns("BusinessRoundRule").Value, GBasic.GDeclaration.ERoundDoubleMode)
        Currency.CashRoundRule = CType(Result.rdoColumns("CashRoundRule").Value, GBasic.GDeclaration.ERoundDoubleMode)
        Currency.CodeIso.SQLToVB(Result.rdoColumns("CodeIso").Value)
        Currency.WithBlank.SQLToVB(Result.rdoColumns("WithBlank").Value)
        Currency.ExternalRef.SQLToVB(Result.rdoColumns("ExternalRef").Value)
        Currency.SymbolFirst.SQLToVB(Result.rdoColumns("SymbolFirst").Value)
    End Sub


    ''' <summary>
    ''' Works like FindCurrency but is keyed on CodeAlpha within one company. Two currencies of that
    ''' company sharing a CodeAlpha make the lookup fail with a warning.
    ''' </summary>
    Public Function FindCurrencyByCodeAlpha(ByVal CompanyCode As GBasic.GBString,
                                           ByVal CodeAlpha As GBasic.GBString,
                                           ByRef TCurrency As GCurrency) As Boolean
        Dim myResult As GBasic.GMDBResultSet = Nothing
        Dim FindCurrency As Boolean
        Dim NbrRow As Integer
        Dim Query As String

        FindCurrency = True

        Query = " SELECT CompanyCode,Code,CodeAlpha,Label,Format,CurrencyType,CurrencyPrecision,"
        Query = Query & "CashPrecision,BusinessRound,BusinessRoundRule,CashRoundRule,CodeIso,WithBlank,ExternalRef,SymbolFirst"
        Query = Query & " FROM TCurrency "
        Query = Query & " WHERE CodeAlpha" & CodeAlpha.VBtoSQLEgal
        Query = Query & " AND CompanyCode " & CompanyCode.VBtoSQLEgal
        FindCurrency = GGlobal.MDB.ExecuteQueryWithResult(Query, myResult, NbrRow)

        If FindCurrency Then
            If NbrRow <> 1 Then
                GGlobal.GDI.Error.Init(GGlobal.MMessage,
                                        12,
                                        Error_Renamed.EFindCurrency,
                                        GBasic.GDeclaration.EErrorLevel.EErrorWarning,
                                        "GMPayment",
                                        "FindCurrency",
                                        CodeAlpha.Value,
                                        "", 0, "")
                FindCurrency = False
            Else
                InitCurrency(myResult, TCurrency)
            End If
        End If
        If Not myResult Is Nothing Then myResult.Close()

        Return FindCurrency
    End Function

    ''' <summary>
    ''' Searches by CodeIso across all companies, so the lookup fails whenever the same ISO code
    ''' exists in more than one company. Here the warning takes its class and method names by
    ''' reflection instead of fixed strings.
    ''' </summary>
    Public Function FindCurrencyByCodeIso(ByVal CodeIso As GBasic.GBString, ByRef TCurrency As GCurrency) As Boolean
        Dim myResult As GBasic.GMDBResultSet = Nothing
        Dim FindCurrency As Boolean
        Dim NbrRow As Integer
        Dim Query As String

        FindCurrency = True
        Query = " SELECT CompanyCode,Code,CodeAlpha,Label,Format,CurrencyType,CurrencyPrecision,"
        Query = Query & "CashPrecision,BusinessRound,BusinessRoundRule,CashRoundRule,CodeIso,WithBlank,ExternalRef,SymbolFirst"
        Query = Query & " FROM TCurrency "
        Query = Query & " WHERE CodeIso" & CodeIso.VBtoSQLEgal

        FindCurrency = GGlobal.MDB.ExecuteQueryWithResult(Query, myResult, NbrRow)
        If FindCurrency Then
            If NbrRow <> 1 Then
                GGlobal.GDI.Error.Init(GGlobal.MMessage,
                                        12,
                                        Error_Renamed.EFindCurrency,
                                        GBasic.GDeclaration.EErrorLevel.EErrorWarning,
                                        Me.GetType().Name,
                                        System.Reflection.MethodBase.GetCurrentMethod().Name,
                                        CodeIso.Value,
                                        "", 0, "")
                FindCurrency = False
            Else
                InitCurrency(myResult, TCurrency)
            End If
        End If
        If Not myResult Is Nothing Then myResult.Close()
        Return FindCurrency
    End Function

    ''' <summary>
    ''' Returns Nothing when the query fails, an empty collection when nothing matches, and
    ''' otherwise one new GCurrency per row from any company with that ExternalRef.
    ''' </summary>
    Public Function FindCurrencyByExternalRef(ByVal ExternalRef As GBasic.GBString) As GBasic.GGenericCollection(Of GCurrency)
        Dim myResult As GBasic.GMDBResultSet = Nothing
        Dim FindCurrency As Boolean
        Dim NbrRow As Integer
        Dim Currencies As GBasic.GGenericCollection(Of GCurrency) = Nothing

        Dim Query As String = " SELECT CompanyCode,Code,CodeAlpha,Label,Format,CurrencyType,CurrencyPrecision,"
        Query = Query & "CashPrecision,BusinessRound,BusinessRoundRule,CashRoundRule,CodeIso,WithBlank,ExternalRef,SymbolFirst"
        Query = Query & " FROM TCurrency "
        Query = Query & " WHERE ExternalRef" & ExternalRef.VBtoSQLEgal

        FindCurrency = GGlobal.MDB.ExecuteQueryWithResult(Query, myResult, NbrRow)

        If FindCurrency Then
            Currencies = New GBasic.GGenericCollection(Of GCurrency)()

            While (Not myResult.EOF)
                Dim CurrencyExternalRef As New GCurrency()
                InitCurrency(myResult, CurrencyExternalRef)
                Currencies.Add(CurrencyExternalRef, Nothing, Nothing, Nothing)
                myResult.MoveNext()
            End While
        End If

        If Not myResult Is Nothing Then myResult.Close()

        Return Currencies
    End Function

    ''' <summary>
    ''' Creates only the tax header. Its rates live in TaxPeriod rows, which are added through
    ''' AddNewPeriod.
    ''' </summary>
    Public Function AddNewTax(ByVal Tax As GTax, ByVal GCommit As Boolean) As Boolean
        Dim Query As String
        Dim Commit As Boolean

        Commit = True
        'value
        Query = " Insert Into Tax (CompanyCode,Code,Label,FiscalId,ExternalRef)"
        Query = Query & " values (" & Tax.CompanyCode.VBtoSQL
        Query = Query & "," & Tax.Code.VBtoSQL
        Query = Query & "," & Tax.Label.VBtoSQL
        Query = Query & "," & Tax.FiscalId.VBtoSQL
        Query = Query & "," & Tax.ExternalRef.VBtoSQL

        Query = Query & ")"
        'Debut transaction
        If GCommit Then Commit = GGlobal.MDB.BeginTransaction()

        If Commit Then Commit = GGlobal.MDB.ExecuteQuery(Query)

        If GCommit Then GGlobal.MDB.EndTransaction(Commit)

        'Rollback si erreur
        If Not Commit Then
            GGlobal.GDI.Error.Class = "GMPayment"
            GGlobal.GDI.Error.Method = "AddNewTax"
            GGlobal.GDI.Error.Info = Tax.CompanyCode.Value & " " & Tax.Code.Value
        End If

        AddNewTax = Commit
    End Function

    ''' <summary>
    ''' Adds one dated rate for a tax. InternalRef comes from GB.InternalRef and is appended as a
    ''' number, and StartDate is rendered by DateVBtoSQL for the active database type. FindTaxRate
    ''' and FindFirstTaxPeriod later choose among these rows by StartDate.
    ''' </summary>
    Public Function AddNewPeriod(ByVal Tax As GTax,
                                 ByVal StartDate As GBasic.GBDate,
                                 ByVal Rate_Renamed As GBasic.GBDouble,
                                 ByVal GCommit As Boolean) As Boolean
        Dim Query As String
        Dim Commit As Boolean
        Dim InternalRef As Double

        InternalRef = UpgradeSupport.GBasicGBGlobal_definst.GB.InternalRef()
        Commit = True
        Query = " Insert Into TaxPeriod (CompanyCode,InternalRef,Tax_Code,StartDate,Rate)"
        Query = Query & " values (" & Tax.CompanyCode.VBtoSQL
        Query = Query & "," & InternalRef
        Query = Query & "," & Tax.Code.VBtoSQL
        Query = Query & "," & StartDate.DateVBtoSQL(GGlobal.MDB.BaseType)
        Query = Query & "," & Rate_Renamed.VBtoSQL
        Query = Query & ")"

        If GCommit Then Commit = GGlobal.MDB.BeginTransaction()
        If Commit Then Commit = GGlobal.MDB.ExecuteQuery(Query)
        If GCommit Then GGlobal.MDB.EndTransaction(Commit)
        'Rollback si erreur
        If Not Commit Then
            GGlobal.GDI.Error.Class = "GMPayment"
            GGlobal.GDI.Error.Method = "AddNewPeriod"
            GGlobal.GDI.Error.Info = Tax.CompanyCode.Value & " " & Tax.Code.Value
        End If

        AddNewPeriod = Commit
    End Function

    ''' <summary>
    ''' Updates Label, FiscalId and ExternalRef of the tax selected by company and code. Its periods
    ''' are not touched.
    ''' </summary>
    Public Function UpdateTax(ByVal Tax As GTax, ByVal GCommit As Boolean) As Boolean
        Dim Query As String
        Dim Commit As Boolean

        Commit = True

        Query = " UPDATE Tax SET Label = " & Tax.Label.VBtoSQL
        Query = Query & ",FiscalId=" & Tax.FiscalId.VBtoSQL
        Query = Query & ",ExternalRef=" & Tax.ExternalRef.VBtoSQL
        Query = Query & " WHERE CompanyCode" & Tax.CompanyCode.VBtoSQLEgal
        Query = Query & " AND Code" & Tax.Code.VBtoSQLEgal

        If GCommit Then Commit = GGlobal.MDB.BeginTransaction()
        If Commit Then Commit = GGlobal.MDB.ExecuteQuery(Query)
        If GCommit Then GGlobal.MDB.EndTransaction(Commit)

        'Rollback si erreur
        If Not Commit Then
            GGlobal.GDI.Error.Class = "GMPayment"
            GGlobal.GDI.Error.Method = "UpdateTax"
            GGlobal.GDI.Error.Info = Tax.CompanyCode.Value & " " & Tax.Code.Value
        End If

        UpdateTax = Commit
    End Function

    ''' <summary>
    ''' The periods are deleted before the tax itself, so no TaxPeriod row is left naming a removed
    ''' tax. With GCommit True, a failure in either delete rolls both back together.
    ''' </summary>
    Public Function DeleteTax(ByVal Tax As GTax, ByVal GCommit As Boolean) As Boolean
        Dim Query As String
        Dim Commit As Boolean

        Commit = True

        Query = " DELETE FROM TaxPeriod "
        Query = Query & " WHERE CompanyCode" & Tax.CompanyCode.VBtoSQLEgal
        Query = Query & " AND Tax_Code" & Tax.Code.VBtoSQLEgal

        If GCommit Then Commit = GGlobal.MDB.BeginTransaction()
        If Commit Then Commit = GGlobal.MDB.ExecuteQuery(Query)

        Query = "DELETE FROM Tax "
        Query = Query & " WHERE CompanyCode" & Tax.CompanyCode.VBtoSQLEgal
        Query = Query & " AND Code" & Tax.Code.VBtoSQLEgal

        If Commit Then Commit = GGlobal.MDB.ExecuteQuery(Query)
        If GCommit Then GGlobal.MDB.EndTransaction(Commit)

        'Rollback si erreur
        If Not Commit Then
            GGlobal.GDI.Error.Class = "GMPayment"
            GGlobal.GDI.Error.Method = "DeleteTax"
            GGlobal.GDI.Error.Info = Tax.CompanyCode.Value & " " & Tax.Code.Value
        End If

        DeleteTax = Commit
    End Function

    ''' <summary>
    ''' Loads the tax keyed by company and code into Tax. Zero rows or duplicate rows give False
    ''' with an EFindTax warning.
    ''' </summary>
    Public Function FindTax(ByVal CompanyCode As GBasic.GBString,
                            ByVal Code As GBasic.GBString,
                            ByRef Tax As GTax) As Boolean
        Dim myResult As GBasic.GMDBResultSet = Nothing
        Dim FindTaxOK As Boolean
        Dim NbrRow As Integer
        Dim Query As String

        FindTaxOK = True

        Query = " SELECT CompanyCode,Code,Label,FiscalId,ExternalRef"
        Query = Query & " FROM Tax "
        Query = Query & " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal
        Query = Query & " AND Code" & Code.VBtoSQLEgal

        FindTaxOK = GGlobal.MDB.ExecuteQueryWithResult(Query, myResult, NbrRow)

        If FindTaxOK Then
            If NbrRow <> 1 Then
                GGlobal.GDI.Error.Init(GGlobal.MMessage,
                                        12,
                                        Error_Renamed.EFindTax,
                                        GBasic.GDeclaration.EErrorLevel.EErrorWarning,
                                        "GMPayment",
                                        "FindTax",
                                        CompanyCode.Value & Code.Value,
                                        "", 0, "")
                FindTaxOK = False
            Else
                InitTax(myResult, Tax)
            End If
        End If
        If Not myResult Is Nothing Then myResult.Close()

        Return FindTaxOK
    End Function

    ''' <summary>
    ''' Returns Nothing on query failure, otherwise one new GTax for each row carrying that
    ''' ExternalRef, from any company.
    ''' </summary>
    Public Function FindTaxByExternalRef(ByVal ExternalRef As GBasic.GBString) As GBasic.GGenericCollection(Of GTax)
        Dim myResult As GBasic.GMDBResultSet = Nothing
        Dim FindAccount As Boolean
        Dim NbrRow As Integer
        Dim resultAccounts As GBasic.GGenericCollection(Of GTax) = Nothing
        FindAccount = True

        Dim Query As String = " SELECT CompanyCode,Code,Label,FiscalId,ExternalRef"
        Query = Query & " FROM Tax "
        Query = Query & " WHERE ExternalRef" & ExternalRef.VBtoSQLEgal

        FindAccount = GGlobal.MDB.ExecuteQueryWithResult(Query, myResult, NbrRow)

        If FindAccount Then
            resultAccounts = New GBasic.GGenericCollection(Of GTax)

            While (Not myResult.EOF)
                Dim account As New GTax()
                InitTax(myResult, account)
                resultAccounts.Add(account, Nothing, Nothing, Nothing)
                myResult.MoveNext()
            End While
        End If

        If Not myResult Is Nothing Then myResult.Close()

        Return resultAccounts
    End Function

    ''' <summary>
    ''' Copies the five Tax columns under the cursor into Tax. The rates are not part of this object
    ''' and must be read through the period methods.
    ''' </summary>
    Private Sub InitTax(ByVal MyResult As GBasic.GMDBResultSet, ByRef Tax As GTax)
        Tax.CompanyCode.SQLToVB(MyResult.rdoColumns("CompanyCode").Value)
        Tax.Code.SQLToVB(MyResult.rdoColumns("Code").Value)
        Tax.Label.SQLToVB(MyResult.rdoColumns("Label").Value)
        Tax.FiscalId.SQLToVB(MyResult.rdoColumns("FiscalId").Value)
        Tax.ExternalRef.SQLToVB(MyResult.rdoColumns("ExternalRef").Value)
    End Sub

    ''' <summary>
    ''' Removes every period of one tax but keeps the Tax row. Until new periods are added,
    ''' FindTaxRate finds no rate for this tax and fails.
    ''' </summary>
    Public Function DeleteAllPeriod(ByVal Tax As GTax, ByVal GCommit As Boolean) As Boolean
        Dim Commit As Boolean
        Dim Query As String

        Commit = True

        Query = " DELETE FROM TaxPeriod "
        Query = Query & " WHERE CompanyCode" & Tax.CompanyCode.VBtoSQLEgal
        Query = Query & " AND Tax_Code" & Tax.Code.VBtoSQLEgal

        If GCommit Then Commit = GGlobal.MDB.BeginTransaction()
        If Commit Then Commit = GGlobal.MDB.ExecuteQuery(Query)
        If GCommit Then GGlobal.MDB.EndTransaction(Commit)

        'Rollback si erreur
        If Not Commit Then
            GGlobal.GDI.Error.Class = "GMPayment"
            GGlobal.GDI.Error.Method = "DeleteAllPeriod"
            GGlobal.GDI.Error.Info = Tax.CompanyCode.Value & " " & Tax.Code.Value
        End If

        DeleteAllPeriod = Commit
    End Function

    ''' <summary>
    ''' Overwrites every non-key column, including SortOrder, from PaymentType. The boolean flags
    ''' receive the database type for their literal, while Tape, DisplayOrder and SortOrder go in as
    ''' bare numbers.
    ''' </summary>
    Public Function UpdatePaymentType(ByVal PaymentType As GPaymentType, ByVal GCommit As Boolean) As Boolean
        Dim Query As String
        Dim Commit As Boolean

        Commit = True
        Query = " UPDATE PaymentType SET "
        Query = Query & " Label = " & PaymentType.Label.VBtoSQL
        Query = Query & " ,PrincipalCurrency = " & PaymentType.PrincipalCurrency.VBtoSQL(GGlobal.MDB.BaseType)
        Query = Query & " ,Sale = " & PaymentType.Sale.VBtoSQL(GGlobal.MDB.BaseType)
        '
        Query = Query & " ,DefaultCurrency_CompanyCode = " & PaymentType.DefaultCurrency_CompanyCode.VBtoSQL
        Query = Query & " ,DefaultCurrency = " & PaymentType.DefaultCurrency.VBtoSQL
        Query = Query & " ,SelectCurrency = " & PaymentType.SelectCurrency.VBtoSQL(GGlobal.MDB.BaseType)
        Query = Query & " ,Tape = " & PaymentType.Tape
        Query = Query & " ,DisplayOrder = " & PaymentType.DisplayOrder
        Query = Query & " ,Cash = " & PaymentType.Cash.VBtoSQL(GGlobal.MDB.BaseType)
        Query = Query & ",ExternalRef=" & PaymentType.ExternalRef.VBtoSQL
        Query = Query & ",SortOrder=" & PaymentType.SortOrder
        Query = Query & ",UseCashDrawer=" & PaymentType.UseCashDrawer.VBtoSQL(GGlobal.MDB.BaseType)
        Query = Query & " WHERE Code" & PaymentType.Code.VBtoSQLEgal
        Query = Query & " AND CompanyCode" & PaymentType.CompanyCode.VBtoSQLEgal
        '
        'value
        If GCommit Then Commit = GGlobal.MDB.BeginTransaction
        If Commit Then Commit = GGlobal.MDB.ExecuteQuery(Query)
        'fin
        If GCommit Then GGlobal.MDB.EndTransaction(Commit)

        'Rollback si erreur
        If Not Commit Then
            GGlobal.GDI.Error.Class = "GMPayment"
            GGlobal.GDI.Error.Method = "UpdatePaymentType"
            GGlobal.GDI.Error.Info = PaymentType.Code.Value
        End If

        UpdatePaymentType = Commit

    End Function

    ''' <summary>
    ''' Renumbers SortOrder from the list order. After the listed companies are reset, the listed
    ''' types get 1, 2, 3 and so on, and every row of the last item's company still at 0 gets the
    ''' next number. For example, three listed types receive 1, 2 and 3, and each unlisted type of
    ''' that company receives 4.
    ''' </summary>
    Public Function UpdatePaymentTypeSortOrder(ByVal PaymentTypes As System.Collections.Generic.List(Of GData.GPaymentType),
                                               ByVal GCommit As Boolean) As Boolean
        Dim Commit As Boolean = True
        Dim Query As String
        Dim SortOrder As Long = 1
        Dim companyCode As New GBasic.GBString()

        ' The reset sets SortOrder to 0 for every row of the listed companies, inside the same
        ' transaction as the numbering.
        If GCommit Then Commit = GGlobal.MDB.BeginTransaction()
        ' If BeginTransaction or the reset fails, Commit is already False. The loop then runs no
        ' update, records the first item in GDI.Error and stops.
        If Commit Then Commit = GGlobal.ResetCompaniesSortOrder("PaymentType", PaymentTypes.Select(Function(PaymentType) PaymentType.CompanyCode))
        For Each currentPaymentType As GData.GPaymentType In PaymentTypes
            Query = "UPDATE PaymentType SET"
            Query = Query & " SortOrder=" & SortOrder
            Query = Query & " WHERE CompanyCode" & currentPaymentType.CompanyCode.VBtoSQLEgal
            Query = Query & " AND Code" & currentPaymentType.Code.VBtoSQLEgal
            If Commit Then Commit = GGlobal.MDB.ExecuteQuery(Query)
            ' Keeps the company of the latest item. The closing update uses it, so unlisted rows
            ' are renumbered only for that one company.
            companyCode.Value = currentPaymentType.CompanyCode.Value
            SortOrder = SortOrder + 1

            If Not Commit Then
                GGlobal.GDI.Error.Class = "GMPayment"
                GGlobal.GDI.Error.Method = "UpdatePaymentTypeSortOrder"
                GGlobal.GDI.Error.Info = currentPaymentType.CompanyCode.Value & " " & currentPaymentType.Code.Value
                Exit For
            End If
        Next

        ' Rows still at 0 are those the reset cleared but the list did not name. They all share
        ' one number, one past the last listed item.
        If Commit Then
            Query = "UPDATE PaymentType SET"
            Query = Query & " SortOrder=" & SortOrder
            Query = Query & " WHERE CompanyCode" & companyCode.VBtoSQLEgal
            Query = Query & " AND SortOrder=0"
            Commit = GGlobal.MDB.ExecuteQuery(Query)
            If Not Commit Then
                GGlobal.GDI.Error.Class = "GMPayment"
                GGlobal.GDI.Error.Method = "UpdatePaymentTypeSortOrder"
                GGlobal.GDI.Error.Info = companyCode.Value
            End If
        End If

        If GCommit Then GGlobal.MDB.EndTransaction(Commit)
        Return Commit
    End Function

    ''' <summary>
    ''' Inserts a payment type with all its columns, including the caller's SortOrder. No
    ''' renumbering happens here.
    ''' </summary>
    Public Function AddNewPaymentType(ByVal PaymentType As GPaymentType, ByVal GCommit As Boolean) As Boolean
        Dim Query As String
        Dim Commit As Boolean
        '
        Commit = True
        '
        'value
        Query = " Insert into PaymentType  (CompanyCode,Code,Label,Sale,PrincipalCurrency,DefaultCurrency_CompanyCode,DefaultCurrency,"
        Query = Query & "SelectCurrency,Tape,DisplayOrder,Cash,ExternalRef,SortOrder,UseCashDrawer) values "
        Query = Query & "  ( " & PaymentType.CompanyCode.VBtoSQL
        Query = Query & ",  " & PaymentType.Code.VBtoSQL
        Query = Query & " , " & PaymentType.Label.VBtoSQL
        Query = Query & " , " & PaymentType.Sale.VBtoSQL(GGlobal.MDB.BaseType)
        Query = Query & " , " & PaymentType.PrincipalCurrency.VBtoSQL(GGlobal.MDB.BaseType)
        '
        Query = Query & " , " & PaymentType.DefaultCurrency_CompanyCode.VBtoSQL
        Query = Query & " , " & PaymentType.DefaultCurrency.VBtoSQL
        Query = Query & " , " & PaymentType.SelectCurrency.VBtoSQL(GGlobal.MDB.BaseType)
        Query = Query & " , " & PaymentType.Tape
        Query = Query & " , " & PaymentType.DisplayOrder
        Query = Query & " , " & PaymentType.Cash.VBtoSQL(GGlobal.MDB.BaseType)
        Query = Query & "," & PaymentType.ExternalRef.VBtoSQL
        Query = Query & "," & PaymentType.SortOrder
        Query = Query & "," & PaymentType.UseCashDrawer.VBtoSQL(GGlobal.MDB.BaseType)
        Query = Query & " )"
        'Debut Transaction
        If GCommit Then Commit = GGlobal.MDB.BeginTransaction
        If Commit Then Commit = GGlobal.MDB.ExecuteQuery(Query)
        'fin
        If GCommit Then GGlobal.MDB.EndTransaction(Commit)
        'Rollback si erreur
        If Not Commit Then
            GGlobal.GDI.Error.Class = "GMPayment"
            GGlobal.GDI.Error.Method = "AddNewPaymentType"
            GGlobal.GDI.Error.Info = PaymentType.Code.Value
        End If
        AddNewPaymentType = Commit

    End Function

    ''' <summary>
    ''' The PaymentTypeMoreInfo links are deleted before the payment type row, and each delete runs
    ''' only if the previous step succeeded, so a failure leaves the type and its links together.
    ''' </summary>
    Public Function DeletePaymentType(ByVal PaymentType As GPaymentType, ByVal GCommit As Boolean) As Boolean
        Dim Query As String
        Dim Commit As Boolean
        '
        Commit = True
        'Debut Transaction
        If GCommit Then Commit = GGlobal.MDB.BeginTransaction()
        '
        If Commit Then
            Query = "DELETE FROM PaymentTypeMoreInfo"
            Query = Query & " WHERE PaymentType_Code" & PaymentType.Code.VBtoSQLEgal
            Query = Query & " AND PaymentType_CompanyCode" & PaymentType.CompanyCode.VBtoSQLEgal
            Commit = GGlobal.MDB.ExecuteQuery(Query)
        End If
        '
        If Commit Then
            Query = "DELETE FROM PaymentType"
            Query = Query & " WHERE Code" & PaymentType.Code.VBtoSQLEgal
            Query = Query & " AND CompanyCode" & PaymentType.CompanyCode.VBtoSQLEgal
            Commit = GGlobal.MDB.ExecuteQuery(Query)
        End If
        'fin
        If GCommit Then GGlobal.MDB.EndTransaction(Commit)
        'Rollback si erreur
        If Not Commit Then
            GGlobal.GDI.Error.Class = "GMPayment"
            GGlobal.GDI.Error.Method = "DeletePaymentType"
            GGlobal.GDI.Error.Info = PaymentType.Code.Value
        End If
        DeletePaymentType = Commit
    End Function

    ''' <summary>
    ''' Sets SortOrder to 0 for every payment type of every company.
    ''' </summary>
    Public Function ResetPaymentTypeSortOrder(ByVal GCommit As Boolean) As Boolean
        Dim Query As String
        Dim Commit As Boolean = True

        Query = "UPDATE PaymentType SET"
        Query = Query & " SortOrder=0"

        If GCommit Then Commit = GGlobal.MDB.BeginTransaction()
        If Commit Then Commit = GGlobal.MDB.ExecuteQuery(Query)
        If GCommit Then GGlobal.MDB.EndTransaction(Commit)
        If Not Commit Then
            GGlobal.GDI.Error.Class = "GMPayment"
            GGlobal.GDI.Error.Method = "ResetPaymentTypeSortOrder"
            GGlobal.GDI.Error.Info = String.Empty
        End If
        ResetPaymentTypeSortOrder = Commit
    End Function

    ''' <summary>
    ''' Replaces paymentTypeList with a new collection before querying, so the caller's earlier list
    ''' is dropped even when the query fails. The label match spans all companies, and no row count
    ''' is requested because none is checked.
    ''' </summary>
    Public Function FindPaymentTypeListWithLabel(ByVal label As GBasic.GBString,
                                                ByRef paymentTypeList As GCollectionGPaymentType) As Boolean
        Dim myResult As GBasic.GMDBResultSet = Nothing
        Dim FindPaymentType As Boolean
        Dim Query As String

        FindPaymentType = True
        paymentTypeList = New GCollectionGPaymentType

        Query = " SELECT * FROM PaymentType WHERE Label" & label.VBtoSQLEgal

        FindPaymentType = GGlobal.MDB.ExecuteQueryWithResultNoNbr(Query, myResult)

        If FindPaymentType Then
            While (Not myResult.EOF)
                Dim paymentType As New GPaymentType()
                InitPaymentType(myResult, paymentType)
                paymentTypeList.Add(paymentType, Nothing, Nothing, Nothing)
                myResult.MoveNext()
            End While
        End If
        If Not myResult Is Nothing Then myResult.Close()

        Return FindPaymentType
    End Function

    ''' <summary>
    ''' Appends the payment types of one company to the caller's existing list, in the order
    ''' produced by OrderByClause for payment data. A new GPaymentType is made after each Add, and
    ''' Finally closes the cursor even on an exception.
    ''' </summary>
    Public Function FindAllPaymentTypes(ByVal CompanyCode As GBasic.GBString, ByRef PaymentTypes As System.Collections.Generic.List(Of GPaymentType)) As Boolean
        Dim myResult As GBasic.GMDBResultSet = Nothing
        Dim NbrRow As Integer
        Dim AllPaymentTypeOK As Boolean
        Dim Query As String
        Dim PaymentType As New GPaymentType()
        Try
            Query = " SELECT * FROM PaymentType WHERE CompanyCode" & CompanyCode.VBtoSQLEgal()
            Query = Query & GGlobal.GDI.OrderByClause(CompanyCode, GDeclaration.EDataType.EDTPayment, "")

            AllPaymentTypeOK = GGlobal.MDB.ExecuteQueryWithResult(Query, myResult, NbrRow)

            If AllPaymentTypeOK Then
                While (Not myResult.EOF)
                    InitPaymentType(myResult, PaymentType)
                    PaymentTypes.Add(PaymentType)
                    PaymentType = Nothing
                    PaymentType = New GPaymentType()
                    myResult.MoveNext()
                End While
            End If

            Return AllPaymentTypeOK
        Finally
            If Not myResult Is Nothing Then myResult.Close()
        End Try
    End Function

    ''' <summary>
    ''' Loads the payment type keyed by company and code. SELECT * is enough because InitPaymentType
    ''' reads columns by name. Any count other than one gives False with an EFindPaymentType
    ''' warning.
    ''' </summary>
    Public Function FindPaymentType(ByVal CompanyCode As GBasic.GBString,
                            ByVal Code As GBasic.GBString,
                            ByRef PaymentType As GPaymentType) As Boolean
        Dim myResult As GBasic.GMDBResultSet = Nothing
        Dim FindPaymentTypeOK As Boolean
        Dim NbrRow As Integer
        Dim Query As String

        FindPaymentTypeOK = True

        Query = " SELECT * FROM PaymentType WHERE CompanyCode" & CompanyCode.VBtoSQLEgal
        Query = Query & " AND Code" & Code.VBtoSQLEgal

        FindPaymentTypeOK = GGlobal.MDB.ExecuteQueryWithResult(Query, myResult, NbrRow)

        If FindPaymentTypeOK Then
            If NbrRow <> 1 Then
                GGlobal.GDI.Error.Init(GGlobal.MMessage,
                                        12,
                                        Error_Renamed.EFindPaymentType,
                                        GBasic.GDeclaration.EErrorLevel.EErrorWarning,
                                        "GMPayment",
                                        "FindPaymentType",
                                        Code.Value,
                                        "", 0, "")
                FindPaymentTypeOK = False
            Else
                InitPaymentType(myResult, PaymentType)
            End If
        End If
        If Not myResult Is Nothing Then myResult.Close()

        Return FindPaymentTypeOK
    End Function

    ''' <summary>
    ''' Returns Nothing on query failure, otherwise one new GPaymentType for each row with that
    ''' ExternalRef, across companies.
    ''' </summary>
    Public Function FindPaymentTypeByExternalRef(ByVal ExternalRef As GBasic.GBString) As GBasic.GGenericCollection(Of GPaymentType)
        Dim myResult As GBasic.GMDBResultSet = Nothing
        Dim FindPaymentType As Boolean
        Dim NbrRow As Integer
        Dim paymentTypes As GBasic.GGenericCollection(Of GPaymentType) = Nothing

        FindPaymentType = True

        Dim Query As String = " SELECT * FROM PaymentType WHERE ExternalRef" & ExternalRef.VBtoSQLEgal

        FindPaymentType = GGlobal.MDB.ExecuteQueryWithResult(Query, myResult, NbrRow)

        If FindPaymentType Then
            paymentTypes = New GBasic.GGenericCollection(Of GPaymentType)()

            While (Not myResult.EOF)
                Dim paymentTypeTmp As New GPaymentType()
                InitPaymentType(myResult, paymentTypeTmp)
                paymentTypes.Add(paymentTypeTmp, Nothing, Nothing, Nothing)
                myResult.MoveNext()
            End While
        End If

        If Not myResult Is Nothing Then myResult.Close()

        Return paymentTypes
    End Function

    ''' <summary>
    ''' Starts the walk that FindNextPaymentType continues, after closing any earlier cursor. The
    ''' filter comes from Company.ConfigCodeToSQLEgal(WithSuppliers), while the ordering clause is
    ''' built from Company.Code.
    ''' </summary>
    Public Function FindFirstPaymentType(ByVal Company As GCompany,
                                         ByVal WithSuppliers As Boolean,
                                         ByRef PaymentType As GPaymentType) As Boolean
        Dim Commit As Boolean
        Dim NbrRow As Integer
        Dim Query As String
        Commit = True

        If Not PaymentTypeResult Is Nothing Then
            PaymentTypeResult.Close()
            PaymentTypeResult = Nothing
        End If

        'Lecture dans base
        Query = " SELECT * FROM PaymentType WHERE CompanyCode" & Company.ConfigCodeToSQLEgal(WithSuppliers)
        Query = Query & GGlobal.GDI.OrderByClause(Company.Code, GDeclaration.EDataType.EDTPayment, "")
        Commit = GGlobal.MDB.ExecuteQueryWithResult(Query, PaymentTypeResult, NbrRow)

        ' No rows gives a warning, discards the cursor and returns False, so FindNextPaymentType
        ' then returns False too.
        If NbrRow = 0 Then
            'Pas de voie d'encaissement
            GGlobal.GDI.Error.Init(GGlobal.MMessage,
                                    12,
                                    Error_Renamed.EFindPaymentType,
                                    GBasic.GDeclaration.EErrorLevel.EErrorWarning,
                                    "GMPayment",
                                    "FindFirstPaymentType",
                                    "", "", 0, "")
            If Not PaymentTypeResult Is Nothing Then
                PaymentTypeResult.Close()
                PaymentTypeResult = Nothing
            End If
            Commit = False
        Else
            If Commit Then InitPaymentType(PaymentTypeResult, PaymentType)
        End If

        FindFirstPaymentType = Commit
    End Function

    ''' <summary>
    ''' Moves PaymentTypeResult one row and loads it into PaymentType. At EOF the cursor is closed
    ''' and cleared and False is returned, so any later call fails until FindFirstPaymentType runs
    ''' again.
    ''' </summary>
    Public Function FindNextPaymentType(ByRef PaymentType As GPaymentType) As Boolean
        Dim Commit As Boolean
        Commit = True

        If PaymentTypeResult Is Nothing Then
            Commit = False
        Else
            If Not PaymentTypeResult.EOF Then
                PaymentTypeResult.MoveNext()
            End If
            If PaymentTypeResult.EOF Then
                Commit = False
                PaymentTypeResult.Close()
                PaymentTypeResult = Nothing
            End If
            If Commit Then InitPaymentType(PaymentTypeResult, PaymentType)
        End If
        FindNextPaymentType = Commit
    End Function

    ''' <summary>
    ''' Reads the row under the cursor by column name. Boolean columns take the database type so
    ''' they are read back the way they were written.
    ''' </summary>
    Private Sub InitPaymentType(ByVal Result As GBasic.GMDBResultSet, ByRef PaymentType As GPaymentType)
        PaymentType.CompanyCode.SQLToVB(Result.rdoColumns("CompanyCode").Value)
        PaymentType.Code.SQLToVB(Result.rdoColumns("Code").Value)
        PaymentType.Label.SQLToVB(Result.rdoColumns("Label").Value)
        PaymentType.DefaultCurrency_CompanyCode.SQLToVB(Result.rdoColumns("DefaultCurrency_CompanyCode").Value)
        PaymentType.DefaultCurrency.SQLToVB(Result.rdoColumns("DefaultCurrency").Value)
        PaymentType.PrincipalCurrency.SQLToVB(Result.rdoColumns("PrincipalCurrency").Value, GGlobal.MDB.BaseType)
        PaymentType.Sale.SQLToVB(Result.rdoColumns("Sale").Value, GGlobal.MDB.BaseType)
        PaymentType.SelectCurrency.SQLToVB(Result.rdoColumns("SelectCurrency").Value, GGlobal.MDB.BaseType)
        PaymentType.Cash.SQLToVB(Result.rdoColumns("Cash").Value, GGlobal.MDB.BaseType)
        ' Tape, DisplayOrder and SortOrder go through CShort, CByte and CLng, so stored values
        ' must fit those types; DisplayOrder, for instance, must lie between 0 and 255.
        PaymentType.Tape = CShort(Result.rdoColumns("Tape").Value)
        PaymentType.DisplayOrder = CByte(Result.rdoColumns("DisplayOrder").Value)
        PaymentType.ExternalRef.SQLToVB(Result.rdoColumns("ExternalRef").Value)
        PaymentType.SortOrder = CLng(Result.rdoColumns("SortOrder").Value)
        PaymentType.UseCashDrawer.SQLToVB(Result.rdoColumns("UseCashDrawer").Value, GGlobal.MDB.BaseType)
    End Sub


    ''' <summary>
    ''' Starts a walk over the payment types flagged for sale, which FindNextPaymentTypeToSale
    ''' continues through PaymentTypeToSaleResult. With WithoutContractCustomer, the configured
    ''' term-payment code is excluded.
    ''' </summary>
    Public Function FindFirstPaymentTypeToSale(ByVal Company As GCompany,
                                               ByVal WithSuppliers As Boolean,
                                               ByVal WithoutContractCustomer As Boolean,
                                               ByRef PaymentType As GPaymentType) As Boolean
        ' Sale is held in a GBBoolean so that its literal is written in the form the current
        ' database type expects.
        Dim Sale As New GBasic.GBBoolean
        Dim Commit As Boolean
        Dim NbrRow As Integer
        Dim Query As String
        '
        Sale.Value = True
        Commit = True
        '
        'lecture dans base
        If Not PaymentTypeToSaleResult Is Nothing Then
            PaymentTypeToSaleResult.Close()
            PaymentTypeToSaleResult = Nothing
        End If
        '
        Query = " SELECT * FROM PaymentType "
        Query = Query & " WHERE CompanyCode" & Company.ConfigCodeToSQLEgal(WithSuppliers)
        Query = Query & " AND Sale=" & Sale.VBtoSQL(GGlobal.MDB.BaseType)
        ' VBtoSQLDiff supplies an inequality test with its literal, which removes the
        ' TermPayment_Code row from the walk.
        If WithoutContractCustomer Then Query = Query & " AND Code" & GGlobal.GDI.GDConfig.TermPayment_Code.VBtoSQLDiff
        ' The classic cash desk orders by DisplayOrder, and the new one by the configured clause
        ' from OrderByClause. Exactly one of these two lines applies.
        If Not GBasic.GGBasic.IsNewCashDesk Then Query = Query & " ORDER BY DisplayOrder"
        If GBasic.GGBasic.IsNewCashDesk Then Query = Query & GGlobal.GDI.OrderByClause(Company.Code, GDeclaration.EDataType.EDTPayment, "")
        Commit = GGlobal.MDB.ExecuteQueryWithResult(Query, PaymentTypeToSaleResult, NbrRow)
        '
        If NbrRow = 0 Then
            'Pas de voie d'encaissement
            GGlobal.GDI.Error.Init(GGlobal.MMessage,
                                    12,
                                    Error_Renamed.EFindPaymentToSale,
                                    GBasic.GDeclaration.EErrorLevel.EErrorWarning,
                                    "GMPayment",
                                    "FindFirstPaymentTypeToSale",
                                    "", "", 0, "")
            If Not PaymentTypeToSaleResult Is Nothing Then
                PaymentTypeToSaleResult.Close()
                PaymentTypeToSaleResult = Nothing
            End If
            Commit = False
        Else
            If Commit Then InitPaymentType(PaymentTypeToSaleResult, PaymentType)
        End If
        '
        FindFirstPaymentTypeToSale = Commit
    End Function

    ''' <summary>
    ''' Continues the sale walk. On EOF the cursor is closed and cleared and False is returned, with
    ''' PaymentType left unchanged.
    ''' </summary>
    Public Function FindNextPaymentTypeToSale(ByRef PaymentType As GPaymentType) As Boolean
        Dim Commit As Boolean
        Commit = True
        '
        If PaymentTypeToSaleResult Is Nothing Then
            Commit = False
        Else
            If Not PaymentTypeToSaleResult.EOF Then
                PaymentTypeToSaleResult.MoveNext()
            End If
            If PaymentTypeToSaleResult.EOF Then
                Commit = False
                PaymentTypeToSaleResult.Close()
                PaymentTypeToSaleResult = Nothing
            End If
            If Commit Then InitPaymentType(PaymentTypeToSaleResult, PaymentType)
        End If
        FindNextPaymentTypeToSale = Commit
    End Function


    ''' <summary>
    ''' Counts the other payment types of the same company that use the given Tape value, excluding
    ''' Code itself. It returns True only when exactly one such row exists. None or several give
    ''' False, and no warning is recorded.
    ''' </summary>
    Public Function FindPaymentTypeTape(ByVal CompanyCode As GBasic.GBString,
                                        ByVal Code As GBasic.GBString,
                                        ByVal Tape As Short) As Boolean
        Dim myResult As GBasic.GMDBResultSet = Nothing
        Dim FindTapeOK As Boolean
        Dim NbrRow As Integer
        Dim Query As String

        FindTapeOK = True
        Query = " SELECT * FROM PaymentType "
        Query = Query & " WHERE Tape=" & Tape
        Query = Query & " AND CompanyCode" & CompanyCode.VBtoSQLEgal
        Query = Query & " AND Code" & Code.VBtoSQLDiff
        FindTapeOK = GGlobal.MDB.ExecuteQueryWithResult(Query, myResult, NbrRow)

        If FindTapeOK Then
            If NbrRow <> 1 Then
                FindTapeOK = False
            End If
        End If
        If Not myResult Is Nothing Then myResult.Close()
        Return FindTapeOK
    End Function

    ''' <summary>
    ''' Reads the highest DisplayOrder or SortOrder, chosen by IsNewCashDesk, over the payment types
    ''' of all companies. The value goes through CByte, so a maximum above 255 raises an overflow.
    ''' When the query fails, Dernum keeps the value the caller passed in.
    ''' </summary>
    Public Function FindPaymentTypeOrder(ByRef Dernum As Byte) As Boolean
        Dim myResult As GBasic.GMDBResultSet = Nothing
        Dim FindOrderOK As Boolean
        Dim NbrRow As Integer
        Dim OrderName As String
        Dim Query As String
        FindOrderOK = True
        If Not GBasic.GGBasic.IsNewCashDesk Then OrderName = "DisplayOrder" Else OrderName = "SortOrder"

        Query = " SELECT MAX(" & OrderName & ") AS M FROM PaymentType "

        FindOrderOK = GGlobal.MDB.ExecuteQueryWithResult(Query, myResult, NbrRow)
        If FindOrderOK Then
            'si le resultat est vide
            If NbrRow = 1 Then
                Dernum = CByte(myResult.rdoColumns("M").Value)
            Else
                Dernum = 0
            End If
        End If
        If Not myResult Is Nothing Then myResult.Close()
        FindPaymentTypeOrder = FindOrderOK
    End Function

    ''' <summary>
    ''' Returns the rate in force on TDate. The subquery finds the latest StartDate not after TDate,
    ''' and the outer query reads that period's rate. For example, periods starting at S1 &lt; S2
    ''' &lt; S3 with TDate between S2 and S3 give S2's rate. A TDate before S1 matches no period,
    ''' and two periods sharing one StartDate return two rows; both cases fail.
    ''' </summary>
    Public Function FindTaxRate(ByVal CompanyCode As GBasic.GBString,
                                ByVal Code As GBasic.GBString,
                                ByVal TDate As GBasic.GBDate,
                                ByRef TaxRate As GBasic.GBDouble) As Boolean
        Dim myResult As GBasic.GMDBResultSet = Nothing
        Dim FindTaxRateOK As Boolean
        Dim NbrRow As Integer
        Dim x As New GBasic.GBDate
        Dim Query As String
        x.SetDateNull()
        '
        FindTaxRateOK = True
        'lecture dans base
        Query = " SELECT Rate FROM TaxPeriod "
        Query = Query & " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal
        Query = Query & " AND Tax_Code" & Code.VBtoSQLEgal
        Query = Query & " AND StartDate IN ( SELECT MAX(StartDate) FROM TaxPeriod "
        Query = Query & " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal
        Query = Query & " AND Tax_Code" & Code.VBtoSQLEgal
        Query = Query & " AND StartDate<=" & TDate.DateVBtoSQL(GGlobal.MDB.BaseType)

        Query = Query & " )"
        '
        FindTaxRateOK = GGlobal.MDB.ExecuteQueryWithResult(Query, myResult, NbrRow)
        If FindTaxRateOK Then
            If NbrRow <> 1 Then
                GGlobal.GDI.Error.Init(GGlobal.MMessage,
                                        12,
                                        Error_Renamed.EFindTaxRate,
                                        GBasic.GDeclaration.EErrorLevel.EErrorWarning,
                                        "GMPayment",
                                        "FindTaxRate",
                                        Code.Value,
                                        "", 0, "")
                ' On failure the rate is set to 0 rather than left as it was, so the caller's
                ' TaxRate never keeps a value from an earlier lookup.
                TaxRate.Value = 0
                FindTaxRateOK = False
            Else
                TaxRate.SQLToVB(myResult.rdoColumns("Rate").Value)
            End If
        End If
        If Not myResult Is Nothing Then myResult.Close()

        FindTaxRate = FindTaxRateOK
    End Function

    ''' <summary>
    ''' Finds a tax by exact rate equality against any of its periods, past or current. The Double
    ''' is wrapped in a GBDouble so that VBtoSQL writes it as an SQL literal. Several matches are
    ''' not an error: the code of the first row returned is taken, and without ORDER BY that is
    ''' whichever row the database yields first.
    ''' </summary>
    Public Function FindTaxCode(ByVal CompanyCode As GBasic.GBString,
                                ByVal RateTax As Double,
                                ByRef TaxCode As GBasic.GBString) As Boolean
        Dim myResult As GBasic.GMDBResultSet = Nothing
        Dim TmpRate As New GBasic.GBDouble
        Dim FindTaxCodeOK As Boolean
        Dim NbrRow As Integer
        Dim Query As String
        FindTaxCodeOK = True
        TmpRate.Value = RateTax
        'lecture dans base
        Query = " SELECT T.Code FROM Tax AS T,TaxPeriod AS TP"
        Query = Query & " WHERE TP.CompanyCode" & CompanyCode.VBtoSQLEgal
        Query = Query & " AND T.CompanyCode=TP.CompanyCode"
        Query = Query & " AND T.Code=TP.Tax_Code"
        Query = Query & " AND TP.Rate=" & TmpRate.VBtoSQL

        FindTaxCodeOK = GGlobal.MDB.ExecuteQueryWithResult(Query, myResult, NbrRow)
        If FindTaxCodeOK Then
            If NbrRow = 0 Then
                GGlobal.GDI.Error.Init(GGlobal.MMessage,
                                        12,
                                        Error_Renamed.EFindTaxCode,
                                        GBasic.GDeclaration.EErrorLevel.EErrorWarning,
                                        "GMPayment",
                                        "FindTaxCode",
                                        CStr(RateTax),
                                        "", 0, "")
                FindTaxCodeOK = False
            Else
                TaxCode.SQLToVB(myResult.rdoColumns("Code").Value)
            End If
        End If
        If Not myResult Is Nothing Then myResult.Close()

        FindTaxCode = FindTaxCodeOK
    End Function

    ''' <summary>
    ''' Opens a walk over one tax's periods in ascending StartDate and loads the earliest period
    ''' into StartDate and TaxRate. Unlike the other FindFirst methods, zero rows returns False
    ''' without a warning.
    ''' </summary>
    Public Function FindFirstTaxPeriod(ByVal TaxCompanyCode As GBasic.GBString,
                                       ByVal TaxCode As GBasic.GBString,
                                       ByRef StartDate As GBasic.GBDate,
                                       ByRef TaxRate As GBasic.GBDouble) As Boolean
        Dim Commit As Boolean
        Dim NbrRow As Integer
        Dim Query As String

        'lecture dans base
        If Not TaxPeriodResult Is Nothing Then
            TaxPeriodResult.Close()
            TaxPeriodResult = Nothing
        End If
        Query = "SELECT StartDate,Rate"
        Query = Query & " FROM TaxPeriod"
        Query = Query & " WHERE CompanyCode" & TaxCompanyCode.VBtoSQLEgal
        Query = Query & " AND Tax_Code" & TaxCode.VBtoSQLEgal
        Query = Query & " ORDER BY StartDate"
        Commit = GGlobal.MDB.ExecuteQueryWithResult(Query, TaxPeriodResult, NbrRow)

        If NbrRow = 0 Then
            If Not TaxPeriodResult Is Nothing Then
                TaxPeriodResult.Close()
                TaxPeriodResult = Nothing
            End If
            Commit = False
        Else
            StartDate.SQLToVB(TaxPeriodResult.rdoColumns("StartDate").Value)
            TaxRate.SQLToVB(TaxPeriodResult.rdoColumns("Rate").Value)
        End If

        FindFirstTaxPeriod = Commit
    End Function

    ''' <summary>
    ''' Moves to the next period and loads it. MoveNext is called without checking TaxPeriodResult,
    ''' so this method must only follow a FindFirstTaxPeriod that returned True and whose walk has
    ''' not yet reached its end.
    ''' </summary>
    Public Function FindNextTaxPeriod(ByRef StartDate As GBasic.GBDate,
                                      ByRef TaxRate As GBasic.GBDouble) As Boolean
        Dim Commit As Boolean

        Commit = True
        TaxPeriodResult.MoveNext()

        If TaxPeriodResult.EOF Then
            TaxPeriodResult.Close()
            TaxPeriodResult = Nothing
            Commit = False
        Else
            StartDate.SQLToVB(TaxPeriodResult.rdoColumns("StartDate").Value)
            TaxRate.SQLToVB(TaxPeriodResult.rdoColumns("Rate").Value)
        End If

        FindNextTaxPeriod = Commit
    End Function

    ''' <summary>
    ''' Links a GMoreInfo to a payment type, with an Obligatory flag and a position MIOrder. The
    ''' row's CompanyCode takes the session company from GDI.CompanyCode, which is separate from the
    ''' payment type's own company code and the MoreInfo's own company code.
    ''' </summary>
    Public Function LinkMoreInfo(ByVal PaymentType As GPaymentType,
                                 ByVal MoreInfo As GMoreInfo,
                                 ByVal Obligatory As GBasic.GBBoolean,
                                 ByVal MIOrder As GBasic.GBInteger,
                                 ByVal GCommit As Boolean) As Boolean
        Dim Commit As Boolean
        Dim Query As String

        Commit = True
        Query = "INSERT INTO PaymentTypeMoreInfo (CompanyCode,PaymentType_CompanyCode,PaymentType_Code, MoreInfo_CompanyCode,"
        Query = Query & "MoreInfo_Code, Obligatory, MIOrder)"
        Query = Query & "VALUES (" & GGlobal.GDI.CompanyCode.VBtoSQL
        Query = Query & "," & PaymentType.CompanyCode.VBtoSQL
        Query = Query & "," & PaymentType.Code.VBtoSQL
        Query = Query & "," & MoreInfo.CompanyCode.VBtoSQL
        Query = Query & "," & MoreInfo.Code.VBtoSQL
        Query = Query & "," & Obligatory.VBtoSQL(GGlobal.MDB.BaseType)
        Query = Query & "," & MIOrder.VBtoSQL
        Query = Query & ")"

        If GCommit Then Commit = GGlobal.MDB.BeginTransaction()
        If Commit Then Commit = GGlobal.MDB.ExecuteQuery(Query)
        If GCommit Then GGlobal.MDB.EndTransaction(Commit)

        LinkMoreInfo = Commit
    End Function


    ''' <summary>
    ''' Removes every MoreInfo link of one payment type while keeping the type itself, so a caller
    ''' can rebuild the set with LinkMoreInfo inside the same transaction.
    ''' </summary>
    Public Function DeleteAllLinkMoreInfo(ByVal PaymentType As GPaymentType, ByVal GCommit As Boolean) As Boolean
        Dim Commit As Boolean
        Dim Query As String

        Query = "DELETE FROM PaymentTypeMoreInfo"
        Query = Query & " WHERE PaymentType_Code" & PaymentType.Code.VBtoSQLEgal
        Query = Query & " AND PaymentType_CompanyCode" & PaymentType.CompanyCode.VBtoSQLEgal
        Commit = True

        If GCommit Then Commit = GGlobal.MDB.BeginTransaction
        If Commit Then Commit = GGlobal.MDB.ExecuteQuery(Query)
        DeleteAllLinkMoreInfo = Commit
        If GCommit Then GGlobal.MDB.EndTransaction(Commit)
        DeleteAllLinkMoreInfo = Commit
    End Function

    ''' <summary>
    ''' Applies the IBAN mod-97 rule: the first four characters move to the end, letters become
    ''' two-digit numbers (A is 10 through Z as 35), and the resulting number must leave remainder 1
    ''' when divided by 97. pKey is ByRef and comes back holding that converted digit string, not
    ''' the caller's input.
    ''' </summary>
    Public Function CheckIbanValidity(ByRef pKey As String) As Boolean
        'vérifie si la clé de contrôle d'un numéro de compte bancaire IBAN saisi est correcte
        Dim TplKey As String
        Dim TmpString As String
        Dim S As String
        Dim J As Short
        Dim I As Short
        Dim K As Double
        Dim L As Short
        Dim M As Short

        TplKey = pKey
        ' For example, an input beginning with FR12 becomes the remaining characters followed by
        ' FR12, then upper-cased so that lower-case letters convert the same way.
        TmpString = Mid(pKey, 5)
        TmpString = TmpString & Mid(pKey, 1, 4)
        TmpString = UCase(TmpString)

        pKey = ""

        'Boucle de traduction des Caractères alphanums en numériques
        For I = 1 To Len(TmpString)
            S = Mid(TmpString, I, 1)
            If Not IsNumeric(S) Then
                ' Asc of an upper-case letter minus 55 gives its value: F is 70 - 65 + 10 = 15,
                ' and R gives 27, so FR12 ends the string as 152712. Trim drops the leading space
                ' that Str puts before a positive number.
                J = CShort(Asc(S) - 65 + 10)
                pKey = pKey & Trim(Str(J))
            Else
                'Caractère déjà numérique
                pKey = pKey & S
            End If
        Next I
        'TmpString Contient le Num. Compte Bancaire Ecrit sous
        'forme d'un seul nombre numérique
        TmpString = pKey

        'boucle de traduction en modulo 97
        ' le modulo 97 de l'opération précedente doit être égal à 1
        J = 0
        K = 0
        L = 1
        M = 0

        ' The long number is reduced piece by piece so that each Val and Mod works on at most nine
        ' digits. Len of a Short returns its storage size, 2, so J is 7 and each pass reads seven
        ' new digits after the previous remainder. For example, with the digits 1234567890, the
        ' first pass gives 1234567 mod 97 = 48, and the next gives 48890 mod 97 = 2.
        Do While Len(TmpString) > 0 And L < Len(pKey) + 1
            J = CShort(9 - Len(M))
            TmpString = Str(M) & Mid(pKey, L, J)
            M = CShort(Val(TmpString) Mod 97)
            L = L + J
        Loop
        ' Only a final remainder of exactly 1 passes. Any other remainder, including 0, fails the
        ' check.
        If M = 1 Then
            CheckIbanValidity = True
        Else
            CheckIbanValidity = False
        End If
    End Function

    ''' <summary>
    ''' Checks whether the account number pKey is free for the account with code pCode. If no
    ''' account holds the number, or one account holds it and its code matches pCode, the result is
    ''' True. Two or more holders, or a failed query, give False. Num is matched across all
    ''' companies.
    ''' </summary>
    Public Function IsASingleKey(ByVal pKey As GBasic.GBString, ByVal pCode As GBasic.GBString) As Boolean
        'Vérifie si la clé saisi est unique dans la table comptable
        Dim myResult As GBasic.GMDBResultSet = Nothing
        Dim Query As String

        Dim NbrRow As Integer
        Query = "SELECT * FROM Account WHERE Num" & pKey.VBtoSQLEgal
        If GGlobal.MDB.ExecuteQueryWithResult(Query, myResult, NbrRow) Then
            If NbrRow = 0 Then
                IsASingleKey = True
            ElseIf NbrRow = 1 Then
                ' Both codes are trimmed, so spaces around either value do not affect the
                ' comparison.
                If Trim(myResult.rdoColumns("Code").Value) = Trim(pCode.Value) Then
                    IsASingleKey = True
                Else
                    IsASingleKey = False
                End If
            Else
                IsASingleKey = False
            End If
            myResult.Close()
        Else
            IsASingleKey = False
        End If
    End Function

End Class
