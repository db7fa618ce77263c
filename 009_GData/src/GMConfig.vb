' Reads, overwrites and inserts the configuration record in the Config table through the shared
' GGlobal.MDB connection. Find runs a SELECT built from GetFieldList and passes the single
' expected row to InitWithResult, which copies each column into the matching GConfig member.
' Update and AddNew turn the same thirteen members into SQL literals, some formatted according to
' the database's BaseType, and can wrap the statement in their own transaction. The column names
' in GetFieldList, InitWithResult, Update and AddNew must stay in step when a field is added or
' renamed.
Imports Microsoft.VisualBasic
Imports System
Imports GBasic
Friend Module GMConfig
    Private result As GMDBResultSet
    ''' <summary>
    ''' Returns True only when the query succeeds and NumRows equals 1; otherwise Config is left
    ''' unchanged.
    ''' </summary>
    Public Function Find(ByRef Config As GConfig) As Boolean
        Dim ConfigResult As GMDBResultSet = Nothing
        ' There is no WHERE clause, so the query returns every row of Config, and the row-count
        ' check below is what enforces a single record.
        Dim gQuery As String = "SELECT " & GetFieldList()
        gQuery &= " FROM Config"

        Dim NumRows As Long
        Find = GGlobal.MDB.ExecuteQueryWithResult(gQuery, ConfigResult, NumRows)
        ' An empty table or one with two or more rows both make Find False even when the query
        ' itself ran, so InitWithResult is skipped.
        Find = Find And (NumRows = 1)
        If Find Then
            Call InitWithResult(ConfigResult, Config)
        End If
    End Function

    ''' <summary>
    ''' When GCommit is True the statement runs inside its own transaction, which is ended with the
    ''' final result; when False no transaction is opened here.
    ''' </summary>
    Public Function Update(ByVal Config As GConfig, ByVal GCommit As Boolean) As Boolean
        Update = True
        ' If BeginTransaction fails, the UPDATE is never built or run and Update stays False.
        If GCommit Then Update = GGlobal.MDB.BeginTransaction
        If Update Then
            Dim gQuery As String
            ' Without a WHERE clause this overwrites every row in Config, which matches Find's
            ' expectation of exactly one row.
            gQuery = "UPDATE Config SET MainCurrency_CompanyCode=" & Config.MainCurrency_CompanyCode.VBtoSQL
            gQuery &= ",MainCurrency_Code=" & Config.MainCurrency_Code.VBtoSQL
            gQuery &= ",TermPayment_CompanyCode=" & Config.TermPayment_CompanyCode.VBtoSQL
            gQuery &= ",TermPayment_Code=" & Config.TermPayment_Code.VBtoSQL
            gQuery &= ",CashPayment_CompanyCode=" & Config.CashPayment_CompanyCode.VBtoSQL
            gQuery &= ",CashPayment_Code=" & Config.CashPayment_Code.VBtoSQL
            gQuery &= ",UseControlTicketNumber=" & Config.UseControlTicketNumber.VBtoSQL(GGlobal.MDB.BaseType)
            gQuery &= ",NewFontsCodingUnit=" & Config.NewFontsCodingUnit.VBtoSQL(GGlobal.MDB.BaseType)
            ' StartDate goes through the date-only converter while EndDate uses the date-time one,
            ' so only EndDate keeps a time part.
            gQuery &= ",StartDate=" & Config.StartDate.DateVBtoSQL(GGlobal.MDB.BaseType)
            gQuery &= ",EndDate=" & Config.EndDate.DateTimeVBtoSQL(GGlobal.MDB.BaseType)
            gQuery &= ",BlockingReason_CompanyCode=" & Config.BlockingReason_CompanyCode.VBtoSQL
            gQuery &= ",BlockingReason_Code=" & Config.BlockingReason_Code.VBtoSQL
            gQuery &= ",SaleProfileWithInventory=" & Config.SaleProfileWithInventory.VBtoSQL(GGlobal.MDB.BaseType)
            Update = GGlobal.MDB.ExecuteQuery(gQuery)
        End If
        If GCommit Then
            ' EndTransaction is called whenever GCommit is True, including after a failed begin,
            ' and it receives the outcome of the whole operation.
            GGlobal.MDB.EndTransaction(Update)
        End If
    End Function

    Friend Function AddNew(ByVal Config As GConfig, ByVal GCommit As Boolean) As Boolean
        AddNew = True
        ' Transaction handling mirrors Update: a failed BeginTransaction skips the INSERT and
        ' returns False.
        If GCommit Then AddNew = GGlobal.MDB.BeginTransaction
        If AddNew Then
            Dim gQuery As String
            gQuery = "INSERT INTO Config(MainCurrency_CompanyCode,MainCurrency_Code,TermPayment_CompanyCode,TermPayment_Code,CashPayment_CompanyCode,"
            gQuery &= "CashPayment_Code,UseControlTicketNumber,NewFontsCodingUnit,StartDate,EndDate,BlockingReason_CompanyCode,BlockingReason_Code, SaleProfileWithInventory)"
            ' The values must follow the column order listed above; moving one line would store
            ' data under the wrong column.
            gQuery &= "VALUES (" & Config.MainCurrency_CompanyCode.VBtoSQL
            gQuery &= "," & Config.MainCurrency_Code.VBtoSQL
            gQuery &= "," & Config.TermPayment_CompanyCode.VBtoSQL
            gQuery &= "," & Config.TermPayment_Code.VBtoSQL
            gQuery &= "," & Config.CashPayment_CompanyCode.VBtoSQL
            gQuery &= "," & Config.CashPayment_Code.VBtoSQL
            gQuery &= "," & Config.UseControlTicketNumber.VBtoSQL(GGlobal.MDB.BaseType)
            gQuery &= "," & Config.NewFontsCodingUnit.VBtoSQL(GGlobal.MDB.BaseType)
            gQuery &= "," & Config.StartDate.DateVBtoSQL(GGlobal.MDB.BaseType)
            gQuery &= "," & Config.EndDate.DateTimeVBtoSQL(GGlobal.MDB.BaseType)
            gQuery &= "," & Config.BlockingReason_CompanyCode.VBtoSQL
            gQuery &= "," & Config.BlockingReason_Code.VBtoSQL
            gQuery &= "," & Config.SaleProfileWithInventory.VBtoSQL(GGlobal.MDB.BaseType)
            gQuery &= ")"

            AddNew = GGlobal.MDB.ExecuteQuery(gQuery)
        End If
        If GCommit Then
            GGlobal.MDB.EndTransaction(AddNew)
        End If
    End Function

    ''' <summary>
    ''' Only Find uses this list, and every name here must also be read by name in InitWithResult.
    ''' </summary>
    Private Function GetFieldList() As String
        GetFieldList = "MainCurrency_CompanyCode,MainCurrency_Code,TermPayment_CompanyCode,TermPayment_Code,CashPayment_CompanyCode,CashPayment_Code,UseControlTicketNumber,NewFontsCodingUnit,StartDate,EndDate,BlockingReason_CompanyCode,BlockingReason_Code, SaleProfileWithInventory"
    End Function

    ''' <summary>
    ''' Writes each column of the current row into Config; members written with BaseType in Update
    ''' and AddNew are read back with BaseType too, so both directions use the same format.
    ''' </summary>
    Private Sub InitWithResult(ByVal result As GMDBResultSet, ByVal Config As GConfig)
        Config.MainCurrency_CompanyCode.SQLToVB(result.rdoColumns("MainCurrency_CompanyCode"))
        Config.MainCurrency_Code.SQLToVB(result.rdoColumns("MainCurrency_Code"))
        Config.TermPayment_CompanyCode.SQLToVB(result.rdoColumns("TermPayment_CompanyCode"))
        Config.TermPayment_Code.SQLToVB(result.rdoColumns("TermPayment_Code"))
        Config.CashPayment_CompanyCode.SQLToVB(result.rdoColumns("CashPayment_CompanyCode"))
        Config.CashPayment_Code.SQLToVB(result.rdoColumns("CashPayment_Code"))
        Config.UseControlTicketNumber.SQLToVB(result.rdoColumns("UseControlTicketNumber"), GGlobal.MDB.BaseType)
        Config.NewFontsCodingUnit.SQLToVB(result.rdoColumns("NewFontsCodingUnit"), GGlobal.MDB.BaseType)
        Config.StartDate.SQLToVB(result.rdoColumns("StartDate"))
        Config.EndDate.SQLToVB(result.rdoColumns("EndDate"))
        ' The two BlockingReason members receive the column's Value, whereas the other members
        ' receive the column object itself.
        Config.BlockingReason_CompanyCode.SQLToVB(result.rdoColumns("BlockingReason_CompanyCode").Value)
        Config.BlockingReason_Code.SQLToVB(result.rdoColumns("BlockingReason_Code").Value)
        Config.SaleProfileWithInventory.SQLToVB(result.rdoColumns("SaleProfileWithInventory"), GGlobal.MDB.BaseType)
    End Sub
End Module
