' Reads and writes the criteria attached to a limit in the LimitCriteria table by building SQL
' text and running it through GGCI. Deleting and inserting open and end their own transaction only
' when GCommit is True. When it is False, several calls can share a transaction that the caller
' manages. Loading joins LimitCriteria with RefCriteria and CriteriaType for the limit's criteria
' type and rebuilds the limit's CriteriaList, filling both objects for each row from the same
' result row.
Imports DallaBex.GGlobal
Imports GBasic
Imports GDeclaration
Imports gsale
Imports System.Windows.Forms

Public Class GMLimitCriteria

    ''' <summary>
    ''' Removes only the limit's rows whose criterion belongs to the limit's criteria type, leaving
    ''' rows of other types. It returns False if the transaction could not start or the delete
    ''' failed.
    ''' </summary>
    Public Function DeleteAllCriteriaFromLimit(ByVal Limit As GLimit, ByVal GCommit As Boolean) As Boolean

        Dim sSQL As String
        Dim bcommit As Boolean = True

        ' With GCommit False no transaction is opened here, and bcommit starts True so the
        ' statement still runs.
        If GCommit = True Then bcommit = GGCI.BeginTransaction()

        If bcommit = True Then
            sSQL = "DELETE FROM LimitCriteria "
            sSQL = sSQL + " WHERE LimitCriteria.Criteria IN (SELECT RefCriteriaCode"
            sSQL = sSQL + " FROM LimitCriteria,CriteriaType "
            sSQL = sSQL + " WHERE CriteriaType.RefCriteriaCode=LimitCriteria.Criteria"
            ' CriteriaTypeCode is concatenated without quotes, so it must be numeric text.
            sSQL = sSQL + " AND CriteriaType.Code=" & Limit.CriteriaTypeCode & ")"
            sSQL = sSQL + " AND CompanyCode" & Limit.CompanyCode.VBtoSQLEgal
            sSQL = sSQL + " AND Limit_Code" & Limit.Code.VBtoSQLEgal
            bcommit = GGCI.ExecuteQuery(sSQL)
        End If

        ' The outcome is passed to EndTransaction, which closes the transaction opened above
        ' according to success or failure.
        If GCommit = True Then GGCI.EndTransaction(bcommit)
        DeleteAllCriteriaFromLimit = bcommit

    End Function

    Public Function AddNew(ByVal LimitCriteria As GLimitCriteria, ByVal GCommit As Boolean) As Boolean

        Dim sSQL As String
        Dim bcommit As Boolean = True

        If GCommit = True Then bcommit = GGCI.BeginTransaction()

        If bcommit = True Then
            sSQL = "INSERT INTO LimitCriteria (CompanyCode,Limit_Code,Criteria,Comparison,Val,LCType)"
            sSQL = sSQL + "VALUES (" & LimitCriteria.CompanyCode.VBtoSQL
            sSQL = sSQL + "," & LimitCriteria.Limit_Code.VBtoSQL
            ' Criteria, Comparison and LCType go in as bare values, while the code and value
            ' columns go through VBtoSQL.
            sSQL = sSQL + "," & LimitCriteria.Criteria
            sSQL = sSQL + "," & LimitCriteria.Comparison
            sSQL = sSQL + "," & LimitCriteria.Val.VBtoSQL
            sSQL = sSQL + "," & LimitCriteria.LCType
            sSQL = sSQL + ")"
            bcommit = GGCI.ExecuteQuery(sSQL)
        End If

        If GCommit = True Then GGCI.EndTransaction(bcommit)
        ' On failure it records where the failure happened and the limit code joined to the
        ' criterion, so limit "L1" with criterion 4 gives "L1-4".
        If bcommit = False Then
            GGCI.Error.Class = "GMLimitCriteria"
            GGCI.Error.Method = "AddNew"
            GGCI.Error.Info = LimitCriteria.Limit_Code.Value & "-" & LimitCriteria.Criteria
        End If
        AddNew = bcommit

    End Function

    ''' <summary>
    ''' The limit's CriteriaList is replaced only when the query succeeds. On failure the previous
    ''' list is kept.
    ''' </summary>
    Public Function GetAllCriteriaFromLimit(ByRef Limit As GLimit) As Boolean

        Dim sSQL As String
        Dim Result As GMDBResultSet = Nothing
        Dim bresult As Boolean
        Dim LimitCriteria As GLimitCriteria
        Dim RefCriteria As GRefCriteria

        sSQL = "SELECT LC.CompanyCode,LC.Limit_Code,LC.Criteria,LC.Comparison,LC.Val,LC.LCType"
        sSQL = sSQL + "," & MRefCriteria.GetFieldList
        sSQL = sSQL + " FROM LimitCriteria AS LC, RefCriteria AS RC, CriteriaType AS CT"
        sSQL = sSQL + " WHERE LC.CompanyCode" & Limit.CompanyCode.VBtoSQLEgal
        sSQL = sSQL + " AND LC.Limit_Code" & Limit.Code.VBtoSQLEgal
        sSQL = sSQL + " AND CT.Code=" & Limit.CriteriaTypeCode
        sSQL = sSQL + " AND RC.Code=CT.RefCriteriaCode"
        sSQL = sSQL + " AND LC.Criteria=RC.Code"
        ' Rows of one criterion stay together, with the highest Comparison first.
        sSQL = sSQL + " ORDER BY LC.Criteria, LC.Comparison DESC"

        bresult = GGCI.ExecuteQueryWithResultNoNbr(sSQL, Result)
        If bresult = True Then
            Limit.CriteriaList = New GCollectionGLimitCriteria
            Do While Not Result.EOF
                LimitCriteria = New GLimitCriteria
                RefCriteria = New GRefCriteria
                ' The RefCriteria is linked before filling, so each criterion carries its
                ' reference data from the same row.
                LimitCriteria.RefCriteria = RefCriteria
                InitWithResult(Result, LimitCriteria)
                MRefCriteria.InitWithResult(Result, RefCriteria)
                Limit.CriteriaList.Add(LimitCriteria)

                Result.MoveNext()
            Loop
        End If

        ' The result set is closed even when the query failed, as long as one was returned.
        If Result IsNot Nothing Then Result.Close()
        GetAllCriteriaFromLimit = bresult

    End Function

    Private Sub InitWithResult(ByVal result As GMDBResultSet, ByRef LimitCriteria As GLimitCriteria)

        LimitCriteria.CompanyCode.SQLToVB(result.rdoColumns("CompanyCode"))
        LimitCriteria.Limit_Code.SQLToVB(result.rdoColumns("Limit_Code"))
        LimitCriteria.Criteria = result.rdoColumns("Criteria").Value
        LimitCriteria.Comparison = result.rdoColumns("Comparison").Value
        LimitCriteria.Val.SQLToVB(result.rdoColumns("Val"))
        ' A null LCType leaves the object's existing LCType unchanged.
        If Not IsDBNull(result.rdoColumns("LCType").Value) Then
            LimitCriteria.LCType = result.rdoColumns("LCType").Value
        End If

    End Sub

End Class
