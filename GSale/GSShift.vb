Imports System.IO
Imports GBasic

''' <summary>
''' The open shift of a user at a cash desk: its own database GPath\DB\&lt;company&gt;\&lt;company&gt;-&lt;user&gt;-&lt;model&gt;-&lt;desk&gt;.mdb
''' (schema GSale.sql) with its SCashState row and its operations, until StopCashDesk closes it into
''' its accounting day's folder.
''' </summary>
Partial Public Class GGSale
    Private Shared Function ShiftFile(ByVal CompanyCode As GBString, ByVal UserCode As GBString, ByVal CashDeskModelCode As GBString, ByVal CashDeskCode As GBString) As String
        Dim company As String = Trim(CompanyCode.Value)
        Return GBGlobal.GB.ConcatDirectoryFile(GBGlobal.GB.GPath, "DB\" & company & "\" & company & "-" & Trim(UserCode.Value) & "-" & Trim(CashDeskModelCode.Value) & "-" & Trim(CashDeskCode.Value) & ".mdb")
    End Function

    ''' <summary>Opens the shift of the user at the cash desk into SCashState; False when it has none open.</summary>
    Public Function GetCurrentSCashState(ByVal CompanyCode As GBString, ByVal UserCode As GBString, ByVal CashDeskModelCode As GBString, ByVal CashDeskCode As GBString) As Boolean
        Return ReadCashState(ShiftFile(CompanyCode, UserCode, CashDeskModelCode, CashDeskCode), New GSCashState)
    End Function

    ''' <summary>Opens a new shift of the user at the cash desk (created now, not yet closed) and makes it SCashState.</summary>
    Public Function CreateCurrentSCashState(ByVal CompanyCode As GBString, ByVal UserCode As GBString, ByVal CashDeskModelCode As GBString, ByVal CashDeskCode As GBString) As Boolean
        Dim target As String = LocalPath(ShiftFile(CompanyCode, UserCode, CashDeskModelCode, CashDeskCode))
        ' The database is made under its schema's name, GSale, then moved to the shift's name.
        Dim made As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"), "GSale.MDB")
        DisconnectSCashState()
        If Not GDsn.MakeDsnAccess(CashStateDSN, made).Save(False) Then Return False
        Using db As New GMDB
            If Not db.Init(CashStateDSN) OrElse Not db.ExecuteQueryWithParameters("INSERT INTO SCashState (CompanyCode, InternalRef, UserCode, CashDeskCode, CashDeskModelCode, CreationDate, PositionNumber, Status) VALUES (@p0, @p1, @p2, @p3, @p4, @p5, 0, 0)",
                                                                                   CompanyCode, CStr(GBGlobal.GB.InternalRef()), UserCode, CashDeskCode, CashDeskModelCode, Now) Then Return False
        End Using
        Directory.CreateDirectory(Path.GetDirectoryName(target))
        File.Move(made, target)
        Directory.Delete(Path.GetDirectoryName(made))
        Return ReadCashState(target, New GSCashState)
    End Function

    ''' <summary>
    ''' Closes the open shift on its accounting date: it takes the next free position of its user and
    ''' cash desk on that day, and its database moves to &lt;yyyyMMdd&gt;\&lt;company&gt;-&lt;user&gt;-&lt;model&gt;-&lt;desk&gt;-&lt;position&gt;.mdb.
    ''' </summary>
    Public Function StopCashDesk(ByVal AccountingDate As GBDate) As Boolean
        If mvarCashStateDB Is Nothing Then Return False
        Dim cs As GSCashState = mvarSCashState
        Dim folder As String = DayFolder(cs.CompanyCode, AccountingDate)
        Dim stem As String = Path.GetFileNameWithoutExtension(LocalPath(cs.FileName)) & "-"
        Dim position As Short = 1
        Do While File.Exists(LocalPath(GBGlobal.GB.ConcatDirectoryFile(folder, stem & position & ".mdb")))
            position += 1S
        Loop
        If Not mvarCashStateDB.ExecuteQueryWithParameters("UPDATE SCashState SET AccountingDate = @p0, PositionNumber = @p1 WHERE InternalRef = @p2", AccountingDate, position, cs.InternalRef) Then Return False
        DisconnectSCashState()
        Dim closed As String = GBGlobal.GB.ConcatDirectoryFile(folder, stem & position & ".mdb")
        Directory.CreateDirectory(LocalPath(folder))
        File.Move(LocalPath(cs.FileName), LocalPath(closed))
        cs.AccountingDate.Value = AccountingDate.Value
        cs.PositionNumber = position
        cs.FileName = closed
        Return True
    End Function

    Public Function BeginTransaction() As Boolean
        Return mvarCashStateDB IsNot Nothing AndAlso mvarCashStateDB.BeginTransaction()
    End Function

    Public Function EndTransaction(ByVal Result As Boolean) As Boolean
        Return mvarCashStateDB IsNot Nothing AndAlso mvarCashStateDB.EndTransaction(Result)
    End Function

    ''' <summary>Reads the last operation of the open shift (the highest InternalRef); False when it has none.</summary>
    Public Function FindLastOperation(ByRef Operation As GSOperation) As Boolean
        Dim rs As GMDBResultSet = Nothing
        Dim count As Integer
        If mvarCashStateDB Is Nothing OrElse Not mvarCashStateDB.ExecuteQueryWithResult("SELECT * FROM SOperation ORDER BY InternalRef DESC", rs, count) OrElse count = 0 Then Return False
        Operation.Read(rs)
        Return True
    End Function

    ''' <summary>
    ''' Writes the operation into the open shift, in place of the one with the same InternalRef if
    ''' there is one. It takes the shift's reference, and its company and the current date when it
    ''' has none.
    ''' </summary>
    Public Function AddNewUpdateSOperation(ByVal Operation As GSOperation) As Boolean
        If mvarCashStateDB Is Nothing Then Return False
        Operation.SCashState_InternalRef.Value = mvarSCashState.InternalRef.Value
        If Operation.CompanyCode.Value = "" Then Operation.CompanyCode.Value = mvarSCashState.CompanyCode.Value
        If Operation.OperationDate.DateIsNull Then Operation.OperationDate.Value = Now
        Dim parameters As New List(Of String)
        For i As Integer = 0 To GSOperation.Columns.Length - 1
            parameters.Add("@p" & i)
        Next
        If Not BeginTransaction() Then Return False
        Dim ok As Boolean = mvarCashStateDB.ExecuteQueryWithParameters("DELETE FROM SOperation WHERE InternalRef = @p0", Operation.InternalRef) AndAlso
            mvarCashStateDB.ExecuteQueryWithParameters("INSERT INTO SOperation (" & String.Join(", ", GSOperation.Columns) & ") VALUES (" & String.Join(", ", parameters) & ")", Operation.Values())
        Return EndTransaction(ok) AndAlso ok
    End Function

    ''' <summary>Runs a statement on the open shift's database.</summary>
    Friend Function ExecuteInCashState(ByVal Sql As String, ByVal ParamArray Values() As Object) As Boolean
        Return mvarCashStateDB IsNot Nothing AndAlso mvarCashStateDB.ExecuteQueryWithParameters(Sql, Values)
    End Function
End Class
