''' <summary>The global object of GAccount: every part reaches the same GGAccount through GAGlobal.GA.</summary>
Public Class GAGlobal
    Private Shared ReadOnly mvarGA As New GGAccount

    Public Shared ReadOnly Property GA() As GGAccount
        Get
            Return mvarGA
        End Get
    End Property
End Class

''' <summary>
''' The accounting database of a company: the closings of the cash desks (CashState) and their
''' operations, stock, papers and errors. GAccount reads GPath\INI\GAccount.ini ([Database] GAccount
''' = the start of the DSN name, default GAccount); the company's DSN is that name followed by the
''' company code. Each connection makes it an Access DSN to GPath\DB\&lt;company&gt;\GAccount.MDB
''' (schema GAccount.sql), so it follows the data when GAdmin moves them; a SQL Server DSN is kept.
''' </summary>
Public Class GGAccount
    Inherits GDatabaseLibrary

    Public Sub New()
        MyBase.New("GAccount")
    End Sub

    ''' <summary>
    ''' Loads closed shifts into accounting, each in one transaction: its CashState row, its sales
    ''' (SaleOperation, with their more infos in SaleMoreInfo) and its payments (PaymentOperation).
    ''' The counts receive the tickets and units (quantity times usage) sold, the transactions with
    ''' an amount (invoiced positions) and the payments. AutomaticMoreInfoCancel is accepted as
    ''' callers pass it (a shift of sales alone has no cancellation).
    ''' </summary>
    Public Function LoadSCashStates(ByVal CashStates As GSale.GCollectionGSCashState, ByVal AutomaticMoreInfoCancel As Boolean, ByRef CountTickets As Integer, ByRef CountUnits As Integer, ByRef CountFacts As Integer, ByRef CountPayments As Integer) As Boolean
        CountTickets = 0 : CountUnits = 0 : CountFacts = 0 : CountPayments = 0
        If MDB Is Nothing Then Return False
        For Each cs As GSale.GSCashState In CashStates
            Dim ops As GMDBResultSet = Nothing
            Dim infos As GMDBResultSet = Nothing
            Using shift As GMDB = GSale.GGSale.OpenCashState(cs.FileName)
                If shift Is Nothing OrElse Not shift.ExecuteQueryWithResult("SELECT * FROM SOperation ORDER BY InternalRef", ops, 0) OrElse Not shift.ExecuteQueryWithResult("SELECT * FROM SOperationMoreInfo", infos, 0) Then Return False
            End Using
            Dim turnOver As Double = 0
            Dim ok As Boolean = MDB.BeginTransaction()
            Do While ok AndAlso Not ops.EOF
                Dim c As Func(Of String, GMDBColumn) = AddressOf ops.rdoColumns
                Dim amount As Double = If(IsDBNull(c("Amount").Value), 0, CDbl(c("Amount").Value))
                Dim quantity As Integer = If(IsDBNull(c("Quantity").Value), 0, CInt(c("Quantity").Value))
                Select Case CType(CInt(c("OperationType").Value), GSale.GDeclaration.EOperation)
                    Case GSale.GDeclaration.EOperation.Sale
                        ok = MDB.ExecuteQueryWithParameters("INSERT INTO SaleOperation (CashState_InternalRef, InternalRef, CompanyCode, ContractCustomerCode, TicketCode, Usage, PriceGroupCode, Voucher, StartValidityDate, Label, Quantity, Amount) VALUES (@p0, @p1, @p2, @p3, @p4, @p5, @p6, @p7, @p8, @p9, @p10, @p11)",
                                                            cs.InternalRef, CStr(c("InternalRef").Value), c("CompanyCode").Value, c("ContractCustomerCode").Value, c("TicketCode").Value, c("Usage").Value, c("PriceGroupCode").Value, c("Voucher").Value, c("StartValidityDate").Value, c("Label").Value, quantity, amount)
                        CountTickets += quantity
                        CountUnits += quantity * If(IsDBNull(c("Usage").Value), 0, CInt(c("Usage").Value))
                        turnOver += amount
                    Case GSale.GDeclaration.EOperation.Payment
                        ok = MDB.ExecuteQueryWithParameters("INSERT INTO PaymentOperation (CashState_InternalRef, InternalRef, PaymentTypeCode, Amount) VALUES (@p0, @p1, @p2, @p3)", cs.InternalRef, CStr(c("InternalRef").Value), c("PaymentTypeCode").Value, amount)
                        CountPayments += 1
                    Case GSale.GDeclaration.EOperation.Transaction
                        If amount <> 0 Then CountFacts += 1
                End Select
                ops.MoveNext()
            Loop
            Do While ok AndAlso Not infos.EOF
                ok = MDB.ExecuteQueryWithParameters("INSERT INTO SaleMoreInfo (SaleOperation_CashStateRef, SaleOperation_InternalRef, Code, Info) VALUES (@p0, @p1, @p2, @p3)", cs.InternalRef, CStr(infos.rdoColumns("SOperation_InternalRef").Value), infos.rdoColumns("MoreInfo_Code").Value, infos.rdoColumns("Value").Value)
                infos.MoveNext()
            Loop
            If ok Then ok = MDB.ExecuteQueryWithParameters("INSERT INTO CashState (CompanyCode, InternalRef, UserCode, CashDeskCode, CashDeskModelCode, CreationDate, PositionNumber, AccountingDate, Status, TurnOver) VALUES (@p0, @p1, @p2, @p3, @p4, @p5, @p6, @p7, @p8, @p9)",
                                                           cs.CompanyCode, cs.InternalRef, cs.UserCode, cs.CashDeskCode, cs.CashDeskModelCode, cs.CreationDate, cs.PositionNumber, cs.AccountingDate, cs.Status, turnOver)
            If Not MDB.EndTransaction(ok) OrElse Not ok Then Return False
        Next
        Return True
    End Function
End Class

''' <summary>
''' A company's database of the suite's accounting or invoicing library: Init names its DSN and
''' connects (ConnectDB points an Access DSN at GPath); the queries go to it and their failures to Error.
''' </summary>
Public MustInherit Class GDatabaseLibrary
    Private ReadOnly mvarName As String
    Private ReadOnly mvarError As New GError
    Private mvarMDB As GMDB
    Private mvarDSN As String = ""
    Private mvarCompany As String = ""

    Protected Sub New(ByVal Name As String)
        mvarName = Name
    End Sub

    Public Function Init(ByVal CompanyCode As GBString) As Boolean
        Dim gb As GGBasic = GBGlobal.GB
        Dim prefix As String = ""
        Call New GConfig(gb.ConcatDirectoryFile(gb.GPath, "INI\" & mvarName & ".ini")).ReadString("Database", mvarName, mvarName, prefix)
        mvarCompany = Trim(CompanyCode.Value)
        mvarDSN = prefix & mvarCompany
        Return ConnectDB()
    End Function

    Public ReadOnly Property [Error]() As GError
        Get
            Return mvarError
        End Get
    End Property

    Public ReadOnly Property DSN() As String
        Get
            Return mvarDSN
        End Get
    End Property

    ''' <summary>The open database (Nothing before Init): the partial exports and imports read and write it.</summary>
    Public ReadOnly Property MDB() As GMDB
        Get
            Return mvarMDB
        End Get
    End Property

    Public ReadOnly Property BaseType() As GDeclaration.EDBDriverType
        Get
            Return mvarMDB.BaseType
        End Get
    End Property

    Public Function ConnectDB() As Boolean
        DisconnectDB()
        If mvarDSN = "" Then Return False
        Dim made As GDsn = GDsn.GetDSN(mvarDSN)
        If made Is Nothing OrElse made.Type = GDeclaration.EDBDriverType.EDDriverADOAccess Then
            GDsn.MakeDsnAccess(mvarDSN, GBGlobal.GB.ConcatDirectoryFile(GBGlobal.GB.GPath, "DB\" & mvarCompany & "\" & mvarName & ".MDB")).Save(False)
        End If
        Dim db As New GMDB
        If Not db.Init(mvarDSN) Then Return Failed("ConnectDB", mvarDSN)
        mvarMDB = db
        Return True
    End Function

    Public Sub DisconnectDB()
        If mvarMDB IsNot Nothing Then mvarMDB.Dispose()
        mvarMDB = Nothing
    End Sub

    Public Function ExecuteQuery(ByVal Query As String) As Boolean
        Return (mvarMDB IsNot Nothing AndAlso mvarMDB.ExecuteQuery(Query)) OrElse Failed("ExecuteQuery", Query)
    End Function

    Public Function ExecuteQueryWithResult(ByVal Query As String, ByRef Result As GMDBResultSet, ByRef Count As Integer) As Boolean
        Return (mvarMDB IsNot Nothing AndAlso mvarMDB.ExecuteQueryWithResult(Query, Result, Count)) OrElse Failed("ExecuteQueryWithResult", Query)
    End Function

    Private Function Failed(ByVal Method As String, ByVal Info As String) As Boolean
        mvarError.InitWithString(GBGlobal.GB.Error.message.Message, GDeclaration.EErrorLevel.ELError, "G" & mvarName, Method, Info)
        Return False
    End Function
End Class
