Imports System.IO
Imports GBasic

''' <summary>
''' A cash state (a shift of a user at a cash desk), read from the SCashState row of its own
''' database (FileName). Nick marks it as chosen for a transmission.
''' </summary>
Public Class GSCashState
    Public CompanyCode As New GBString
    Public InternalRef As New GBString
    Public UserCode As New GBString
    Public CashDeskCode As New GBString
    Public CashDeskModelCode As New GBString
    Public CreationDate As New GBDate
    Public PositionNumber As Short
    Public AccountingDate As New GBDate
    Public Status As Integer
    Public Nick As New GBBoolean
    ''' <summary>The full path of the cash state's database.</summary>
    Public FileName As String = ""

    Public Function GetFileNameWithOutPath() As String
        Return Path.GetFileName(GGSale.LocalPath(FileName))
    End Function

    Friend Sub Read(ByVal Result As GMDBResultSet)
        CompanyCode.SQLToVB(Result.rdoColumns("CompanyCode").Value)
        InternalRef.SQLToVB(Result.rdoColumns("InternalRef").Value)
        UserCode.SQLToVB(Result.rdoColumns("UserCode").Value)
        CashDeskCode.SQLToVB(Result.rdoColumns("CashDeskCode").Value)
        CashDeskModelCode.SQLToVB(Result.rdoColumns("CashDeskModelCode").Value)
        CreationDate.SQLToVB(Result.rdoColumns("CreationDate").Value)
        PositionNumber = CShort(Result.rdoColumns("PositionNumber").Value)
        AccountingDate.SQLToVB(Result.rdoColumns("AccountingDate").Value)
        Status = CInt(Result.rdoColumns("Status").Value)
    End Sub

    ''' <summary>Writes Status into the cash state's database (e.g. the transmitted bit once sent).</summary>
    Public Function SetStatus(ByVal NewStatus As Integer) As Boolean
        Using db As GMDB = GGSale.OpenCashState(FileName)
            If db Is Nothing OrElse Not db.ExecuteQueryWithParameters("UPDATE SCashState SET Status = @p0 WHERE InternalRef = @p1", NewStatus, InternalRef) Then Return False
        End Using
        Status = NewStatus
        Return True
    End Function
End Class

Public Class GCollectionGSCashState
    Inherits GGenericCollection(Of GSCashState)
End Class

Partial Public Class GGSale
    Private Const CashStateDSN As String = "GSCashState"
    Private mvarSCashState As New GSCashState
    Private mvarCashStateDB As GMDB

    Friend Shared Function LocalPath(ByVal WindowsPath As String) As String
        Return If(Path.DirectorySeparatorChar = "\"c, WindowsPath, WindowsPath.Replace("\"c, "/"c))
    End Function

    ''' <summary>Opens the database of a cash state (through the DSN GSCashState pointed at it); Nothing when it fails.</summary>
    Public Shared Function OpenCashState(ByVal FileName As String) As GMDB
        If Not File.Exists(LocalPath(FileName)) OrElse Not GDsn.MakeDsnAccess(CashStateDSN, FileName).Save(False) Then Return Nothing
        Dim db As New GMDB
        If db.Init(CashStateDSN) Then Return db
        db.Dispose()
        Return Nothing
    End Function

    ''' <summary>The folder of the cash states of a company closed on a day: GPath\DB\&lt;company&gt;\&lt;yyyyMMdd&gt;.</summary>
    Private Shared Function DayFolder(ByVal CompanyCode As GBString, ByVal AccountingDate As GBDate) As String
        Return GBGlobal.GB.ConcatDirectoryFile(GBGlobal.GB.GPath, "DB\" & Trim(CompanyCode.Value) & "\" & AccountingDate.Value.ToString("yyyyMMdd"))
    End Function

    ''' <summary>The cash state found by GetSCashState or FindFirst/FindNextSCashStateWithDate.</summary>
    Public ReadOnly Property SCashState() As GSCashState
        Get
            Return mvarSCashState
        End Get
    End Property

    ''' <summary>Reads the cash state of a closed shift (its database &lt;company&gt;-&lt;user&gt;-&lt;model&gt;-&lt;desk&gt;-&lt;position&gt;.mdb in its day's folder) into SCashState; its database stays open until DisconnectSCashState.</summary>
    Public Function GetSCashState(ByVal CompanyCode As GBString, ByVal AccountingDate As GBDate, ByVal UserCode As GBString, ByVal CashDeskModelCode As GBString, ByVal CashDeskCode As GBString, ByVal PositionNumber As Short) As Boolean
        Dim name As String = Trim(CompanyCode.Value) & "-" & Trim(UserCode.Value) & "-" & Trim(CashDeskModelCode.Value) & "-" & Trim(CashDeskCode.Value) & "-" & PositionNumber & ".mdb"
        Return ReadCashState(GBGlobal.GB.ConcatDirectoryFile(DayFolder(CompanyCode, AccountingDate), name), mvarSCashState)
    End Function

    Private Function ReadCashState(ByVal FileName As String, ByVal CashState As GSCashState) As Boolean
        DisconnectSCashState()
        mvarCashStateDB = OpenCashState(FileName)
        Dim rs As GMDBResultSet = Nothing
        Dim n As Integer
        If mvarCashStateDB Is Nothing OrElse Not mvarCashStateDB.ExecuteQueryWithResult("SELECT * FROM SCashState", rs, n) OrElse n = 0 Then
            DisconnectSCashState()
            Return False
        End If
        CashState.Read(rs)
        CashState.FileName = FileName
        mvarSCashState = CashState
        Return True
    End Function

    Public Sub DisconnectSCashState()
        If mvarCashStateDB IsNot Nothing Then mvarCashStateDB.Dispose()
        mvarCashStateDB = Nothing
    End Sub

    ''' <summary>
    ''' The turnover of the open cash state: the sum of its sales (as GAccount.LoadSCashStates counts
    ''' them) in the main currency and in the second currency (each a currency with a Code, e.g.
    ''' GData's GCurrency; Nothing gives 0). Detail is accepted as callers pass it.
    ''' </summary>
    Public Function CalculateTurnOver(ByVal MainCurrency As Object, ByVal SecondCurrency As Object, ByRef TurnOver As Double, ByRef TurnOver2 As Double, Optional ByVal Detail As Boolean = False) As Boolean
        TurnOver = 0
        TurnOver2 = 0
        If mvarCashStateDB Is Nothing Then Return False
        Dim currencies() As Object = {MainCurrency, SecondCurrency}
        For i As Integer = 0 To 1
            If currencies(i) Is Nothing Then Continue For
            Dim rs As GMDBResultSet = Nothing
            Dim n As Integer
            If Not mvarCashStateDB.ExecuteQueryWithParameters("SELECT SUM(Amount) AS Total FROM SOperation WHERE SCashState_InternalRef = @p0 AND CurrencyCode = @p1 AND OperationType = @p2", rs, n, mvarSCashState.InternalRef, currencies(i).Code, CInt(GDeclaration.EOperation.Sale)) Then Return False
            Dim total As Double = If(IsDBNull(rs.rdoColumns("Total").Value), 0, CDbl(rs.rdoColumns("Total").Value))
            If i = 0 Then TurnOver = total Else TurnOver2 = total
        Next
        Return True
    End Function

    ''' <summary>
    ''' The first cash state of a company closed on a day (the databases of the day's folder, in
    ''' name order); Successor keeps the place for FindNextSCashStateWithDate. CloseAfterRead closes
    ''' each cash state's database once its row is read.
    ''' </summary>
    Public Function FindFirstSCashStateWithDate(ByVal CompanyCode As GBString, ByVal AccountingDate As GBDate, ByVal CloseAfterRead As Boolean, ByRef Successor As String, ByRef CashState As GSCashState) As Boolean
        Successor = ""
        Return FindNextSCashStateWithDate(CompanyCode, AccountingDate, CloseAfterRead, Successor, CashState)
    End Function

    Public Function FindNextSCashStateWithDate(ByVal CompanyCode As GBString, ByVal AccountingDate As GBDate, ByVal CloseAfterRead As Boolean, ByRef Successor As String, ByRef CashState As GSCashState) As Boolean
        Dim folder As String = LocalPath(DayFolder(CompanyCode, AccountingDate))
        If Not Directory.Exists(folder) Then Return False
        Dim files As String() = Directory.GetFiles(folder, "*.mdb")
        Array.Sort(files, StringComparer.OrdinalIgnoreCase)
        For Each f As String In files
            If String.Compare(Path.GetFileName(f), Successor, StringComparison.OrdinalIgnoreCase) <= 0 Then Continue For
            Successor = Path.GetFileName(f)
            If ReadCashState(f, CashState) Then
                If CloseAfterRead Then DisconnectSCashState()
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>The codes in the name of a closed cash state's database: &lt;company&gt;-&lt;user&gt;-&lt;model&gt;-&lt;desk&gt;-&lt;position&gt;.mdb.</summary>
    Public Sub UnCodeFileName(ByVal FileName As String, ByRef CompanyCode As GBString, ByRef UserCode As GBString, ByRef CashDeskModelCode As GBString, ByRef CashDeskCode As GBString, ByRef PositionNumber As Short)
        Dim parts() As String = Path.GetFileNameWithoutExtension(LocalPath(FileName)).Split("-"c)
        If parts.Length < 5 Then Return
        CompanyCode.Value = parts(0)
        UserCode.Value = parts(1)
        CashDeskModelCode.Value = parts(2)
        CashDeskCode.Value = parts(3)
        PositionNumber = CShort(parts(4))
    End Sub

    ''' <summary>
    ''' Receives a cash state sent by GTransmission (&lt;company&gt;-CashState-&lt;destination
    ''' desk&gt;-&lt;season&gt;-&lt;yyyyMMdd&gt;-&lt;database name&gt;.g7data) into its day's folder.
    ''' SendingCashDesk receives the desk it comes from; a file for another desk (WrongCashDesk) or
    ''' another season (WrongSeason) is left alone, and so is a cash state already here
    ''' (WrongUser receives its user).
    ''' </summary>
    Public Function UnZIPCashState(ByVal FileName As String, ByVal CompanyCode As GBString, ByVal CashDeskCode As GBString, ByRef SendingCashDesk As String, ByRef WrongCashDesk As Boolean, ByRef WrongSeason As Boolean, ByRef WrongUser As String) As Boolean
        Dim parts() As String = Path.GetFileNameWithoutExtension(LocalPath(FileName)).Split("-"c)
        If parts.Length < 10 OrElse Not parts(1).Equals("CashState", StringComparison.OrdinalIgnoreCase) Then
            GBGlobal.GB.Error.InitWithString("Not a cash state file", GBasic.GDeclaration.EErrorLevel.ELError, "GGSale", "UnZIPCashState", FileName)
            Return False
        End If
        Dim shift As String = String.Join("-", parts, 5, parts.Length - 5)
        SendingCashDesk = parts(8)
        WrongCashDesk = parts(2) <> "" AndAlso parts(2) <> Trim(CashDeskCode.Value)
        WrongSeason = parts(3) <> GBGlobal.GB.ActiveSeasonCode
        WrongUser = ""
        If WrongCashDesk OrElse WrongSeason Then Return True
        Dim day As New GBDate(Date.ParseExact(parts(4), "yyyyMMdd", Globalization.CultureInfo.InvariantCulture))
        Dim folder As String = DayFolder(CompanyCode, day)
        If File.Exists(LocalPath(GBGlobal.GB.ConcatDirectoryFile(folder, shift & ".mdb"))) Then
            WrongUser = parts(6)
            Return True
        End If
        Return GBGlobal.GB.MakeDirectory(folder) AndAlso GBGlobal.GB.UnZIPFiles(FileName, folder, "*.*")
    End Function

    ''' <summary>Deletes the cash states and operations kept in the sales database (when a season is closed).</summary>
    Public Function ResetSharedDB(ByVal GCommit As Boolean) As Boolean
        If Not ConnectDB() Then Return False
        If GCommit Then mvarMDB.BeginTransaction()
        Dim ok As Boolean = mvarMDB.ExecuteQuery("DELETE FROM SOperation") AndAlso mvarMDB.ExecuteQuery("DELETE FROM SCashState")
        If GCommit Then mvarMDB.EndTransaction(ok)
        Return ok
    End Function
End Class
