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
''' company code. A DSN that does not exist becomes an Access DSN to GPath\DB\&lt;company&gt;\GAccount.MDB
''' (schema GAccount.sql).
''' </summary>
Public Class GGAccount
    Inherits GDatabaseLibrary

    Public Sub New()
        MyBase.New("GAccount")
    End Sub
End Class

''' <summary>
''' A company's database of the suite's accounting or invoicing library: Init finds (or makes) its
''' DSN and connects; the queries go to it and their failures to Error.
''' </summary>
Public MustInherit Class GDatabaseLibrary
    Private ReadOnly mvarName As String
    Private ReadOnly mvarError As New GError
    Private mvarMDB As GMDB
    Private mvarDSN As String = ""

    Protected Sub New(ByVal Name As String)
        mvarName = Name
    End Sub

    Public Function Init(ByVal CompanyCode As GBString) As Boolean
        Dim gb As GGBasic = GBGlobal.GB
        Dim prefix As String = ""
        Call New GConfig(gb.ConcatDirectoryFile(gb.GPath, "INI\" & mvarName & ".ini")).ReadString("Database", mvarName, mvarName, prefix)
        mvarDSN = prefix & Trim(CompanyCode.Value)
        If GDsn.GetDSN(mvarDSN) Is Nothing Then
            GDsn.MakeDsnAccess(mvarDSN, gb.ConcatDirectoryFile(gb.GPath, "DB\" & Trim(CompanyCode.Value) & "\" & mvarName & ".MDB")).Save(False)
        End If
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
