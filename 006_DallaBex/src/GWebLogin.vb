''' <summary>
''' Maps one WebLogin row, keyed by CompanyCode and User, onto GBasic wrapper fields that render
''' values as SQL literals and comparison fragments and read column values back. Delete, AddNew and
''' Update each build one SQL statement from the current field values and run it through
''' GGlobal.GGCI; with commit True they open and close their own transaction, otherwise the caller
''' controls it. Load fills this instance from a single matching row, while GetWebLoginByCashDesk
''' leaves this instance untouched and returns new instances for the rows of a cash desk.
''' </summary>
Public Class GWebLogin

#Region "Variables Instances"

    Public CompanyCode As New GBasic.GBString
    Public User As New GBasic.GBString
    Public Password As New GBasic.GBString
    Public CashDeskNumber As New GBasic.GBString
    Public MilesManagement As New GBasic.GBBoolean
    Public DefaultContractCode As New GBasic.GBString

#End Region

    ''' <summary>
    ''' Gives every field a defined value, empty strings and False, before Load or the caller fills
    ''' them in.
    ''' </summary>
    Public Sub New()
        CompanyCode.Value = String.Empty
        User.Value = String.Empty
        Password.Value = String.Empty
        CashDeskNumber.Value = String.Empty
        MilesManagement.Value = False
        DefaultContractCode.Value = String.Empty
    End Sub

#Region "CRUD"

    ''' <summary>
    ''' Deletes the row matching the current CompanyCode and User fields, so those must be set or
    ''' loaded first; VBtoSQLEgal is appended straight after the column name and so supplies the
    ''' comparison as well as the literal. The query result is handed to EndTransaction, so the
    ''' outcome decides how the transaction closes.
    ''' </summary>
    Public Function Delete(ByVal Commit As Boolean) As Boolean
        Dim vsSQL As String

        vsSQL = "DELETE FROM WebLogin WHERE CompanyCode" & CompanyCode.VBtoSQLEgal
        vsSQL = vsSQL & " AND [User]" & User.VBtoSQLEgal

        '-TRANSACTION BEGIN
        If Commit = True Then GGlobal.GGCI.BeginTransaction()
        '-PROCESSING
        Dim vbResult As Boolean = GGlobal.GGCI.ExecuteQuery(vsSQL)


        '-TRANSACTION END
        If Commit = True Then GGlobal.GGCI.EndTransaction(vbResult)

        Return vbResult
    End Function

    ''' <summary>
    ''' The column list and the value list must stay in the same order, since values match by
    ''' position; [User] is bracketed because USER is a reserved word in SQL. MilesManagement,
    ''' unlike the string fields, is rendered using the connection's BaseType.
    ''' </summary>
    Public Function AddNew(ByVal commit As Boolean) As Boolean
        Dim vsSQL As String

        vsSQL = "INSERT INTO WebLogin(CashDeskCode,CompanyCode,[User],Password,"
        vsSQL = vsSQL & "MilesManagement,DefaultContractCode) VALUES ("
        vsSQL = vsSQL & CashDeskNumber.VBtoSQL
        vsSQL = vsSQL & "," & CompanyCode.VBtoSQL
        vsSQL = vsSQL & "," & User.VBtoSQL
        vsSQL = vsSQL & "," & Password.VBtoSQL
        vsSQL = vsSQL & "," & MilesManagement.VBtoSQL(GGlobal.GGCI.BaseType)
        vsSQL = vsSQL & "," & DefaultContractCode.VBtoSQL
        vsSQL = vsSQL & ")"

        '-TRANSACTION BEGIN
        If commit = True Then GGlobal.GGCI.BeginTransaction()
        '-PROCESSING
        Dim vbResult As Boolean = GGlobal.GGCI.ExecuteQuery(vsSQL)

        '-TRANSACTION END
        If commit = True Then GGlobal.GGCI.EndTransaction(vbResult)

        Return vbResult
    End Function

    ''' <summary>
    ''' CompanyCode and User appear only in the WHERE clause, so Update never changes the key;
    ''' moving a login to another key takes Delete then AddNew.
    ''' </summary>
    Public Function Update(ByVal commit As Boolean) As Boolean
        Dim vsSQL As String

        vsSQL = "UPDATE WebLogin SET CashDeskCode=" & CashDeskNumber.VBtoSQL
        vsSQL = vsSQL & ", Password=" & Password.VBtoSQL
        vsSQL = vsSQL & ", MilesManagement=" & MilesManagement.VBtoSQL(GGlobal.GGCI.BaseType)
        vsSQL = vsSQL & ", DefaultContractCode=" & DefaultContractCode.VBtoSQL
        vsSQL = vsSQL & " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal
        vsSQL = vsSQL & " AND [User]" & User.VBtoSQLEgal

        '-TRANSACTION BEGIN
        If commit = True Then GGlobal.GGCI.BeginTransaction()
        '-PROCESSING
        Dim vbResult As Boolean = GGlobal.GGCI.ExecuteQuery(vsSQL)

        '-TRANSACTION END
        If commit = True Then GGlobal.GGCI.EndTransaction(vbResult)

        Return vbResult
    End Function

    Public Function Load(ByVal CompanyCode As String, ByVal user As String) As Boolean
        Return Me.Load(CompanyCode, user, GGlobal.GGCI.MDB)
    End Function

    ''' <summary>
    ''' Succeeds only when exactly one row matches: with zero or, for example, two rows it returns
    ''' False and leaves every field as it was. The parameters CompanyCode and user shadow the
    ''' fields, which is why the fields are reached through Me.
    ''' </summary>
    Public Function Load(ByVal CompanyCode As String, ByVal user As String, ByVal MyMDB As GBasic.GMDB) As Boolean
        Dim vsSQL As String = "SELECT CashDeskCode, CompanyCode, [User], Password, MilesManagement, DefaultContractCode"
        vsSQL = vsSQL & " FROM WebLogin WHERE CompanyCode" & GBasic.GBString.VBtoSQLEgal(CompanyCode)
        vsSQL = vsSQL & " AND [User]" & GBasic.GBString.VBtoSQLEgal(user)

        Dim MyRS As GBasic.GMDBResultSet = Nothing
        Dim iRowAffected As Integer = 0
        Dim vbResult As Boolean = MyMDB.ExecuteQueryWithResult(vsSQL, MyRS, iRowAffected)
        If vbResult = True And iRowAffected = 1 Then
            Me.CashDeskNumber.SQLToVB(MyRS.rdoColumns("CashDeskCode").Value)
            Me.CompanyCode.SQLToVB(MyRS.rdoColumns("CompanyCode").Value)
            Me.User.SQLToVB(MyRS.rdoColumns("User").Value)
            Me.Password.SQLToVB(MyRS.rdoColumns("Password").Value)
            Me.MilesManagement.SQLToVB(MyRS.rdoColumns("MilesManagement").Value)
            Me.DefaultContractCode.SQLToVB(MyRS.rdoColumns("DefaultContractCode").Value)
            MyRS.Close()

            Return True
        End If

        ' On the no-match path the result set is still closed, but only when the query ran and
        ' produced one.
        If vbResult = True AndAlso MyRS IsNot Nothing Then MyRS.Close()
        Return False
    End Function

    ''' <summary>
    ''' Returns an empty list when the query runs but no login uses the cash desk, and Nothing when
    ''' the query itself fails, so callers must check for both.
    ''' </summary>
    Public Function GetWebLoginByCashDesk(ByVal CompanyCode As String, ByVal CashDeskCode As String) As List(Of GWebLogin)
        Dim vsSQL As String = "SELECT CashDeskCode, CompanyCode, [User], Password, MilesManagement, DefaultContractCode"
        vsSQL = vsSQL & " FROM WebLogin WHERE CompanyCode" & GBasic.GBString.VBtoSQLEgal(CompanyCode)
        vsSQL = vsSQL & " AND CashDeskCode" & GBasic.GBString.VBtoSQLEgal(CashDeskCode)

        Dim MyRS As GBasic.GMDBResultSet = Nothing
        Dim iRowAffected As Integer = 0
        Dim vbResult As Boolean = GGlobal.GGCI.ExecuteQueryWithResult(vsSQL, MyRS, iRowAffected)
        If vbResult = True Then
            Dim Result As New List(Of GWebLogin)
            ' Each row becomes a new GWebLogin read at the current position, and MoveNext advances
            ' until EOF.
            While Not MyRS.EOF
                Dim wb As New GWebLogin
                wb.CashDeskNumber.SQLToVB(MyRS.rdoColumns("CashDeskCode").Value)
                wb.CompanyCode.SQLToVB(MyRS.rdoColumns("CompanyCode").Value)
                wb.User.SQLToVB(MyRS.rdoColumns("User").Value)
                wb.Password.SQLToVB(MyRS.rdoColumns("Password").Value)
                wb.MilesManagement.SQLToVB(MyRS.rdoColumns("MilesManagement").Value)
                wb.DefaultContractCode.SQLToVB(MyRS.rdoColumns("DefaultContractCode").Value)
                Result.Add(wb)
                MyRS.MoveNext()
            End While
            MyRS.Close()

            Return Result
        End If

        Return Nothing
    End Function

#End Region


End Class
