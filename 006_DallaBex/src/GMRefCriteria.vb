' Rebuilds a fixed reference table of criteria and reads single criteria back from it.
' InitRefCriteria first clears the RefCriteria and CriteriaType tables inside a transaction, then
' inserts a hard-coded list of criterion codes grouped under three criteria types. Each insert
' writes a RefCriteria row followed by a CriteriaType row linking the criterion to its type. Find
' reads a criterion by code through GetFieldList and InitWithResult, then looks up its type in
' CriteriaType, so both tables must hold exactly one matching row.
Option Strict Off
Option Explicit On

Imports GBasic
Imports GDeclaration
Imports GData

<System.Runtime.InteropServices.ProgId("GMRefCriteria_NET.GMRefCriteria")> Public Class GMRefCriteria

    ''' <summary>
    ''' Deletes then reseeds every criterion; the value returned comes from the delete step alone,
    ''' because the Boolean results of the AddNewRefCriteria calls are not used.
    ''' </summary>
    Public Function InitRefCriteria() As Boolean

        ' Runs with GCommit True, so the deletes get their own transaction, which is closed before
        ' any insert below runs.
        InitRefCriteria = DeleteAllRefCriteria(True)

        Dim bIDataType As Byte

        If InitRefCriteria Then
            bIDataType = 0
            ' The pairs are consistent: data types 0 and 6 go with flag 3, types 1 and 2 go with
            ' flag 63, and type 5 goes with flag 2.
            AddNewRefCriteria(ERefCriteriaType.ERCTClient, 0, bIDataType, 3)
            bIDataType = 0
            AddNewRefCriteria(ERefCriteriaType.ERCTClient, 1, bIDataType, 3)
            bIDataType = 0
            AddNewRefCriteria(ERefCriteriaType.ERCTClient, 2, bIDataType, 3)
            bIDataType = 2
            AddNewRefCriteria(ERefCriteriaType.ERCTClient, 3, bIDataType, 63)
            bIDataType = 0
            AddNewRefCriteria(ERefCriteriaType.ERCTClient, 4, bIDataType, 3)
            bIDataType = 0
            AddNewRefCriteria(ERefCriteriaType.ERCTClient, 5, bIDataType, 3)
            bIDataType = 0
            AddNewRefCriteria(ERefCriteriaType.ERCTClient, 6, bIDataType, 3)
            bIDataType = 6
            AddNewRefCriteria(ERefCriteriaType.ERCTClient, 7, bIDataType, 3)
            bIDataType = 0
            AddNewRefCriteria(ERefCriteriaType.ERCTClient, 8, bIDataType, 3)
            bIDataType = 0
            AddNewRefCriteria(ERefCriteriaType.ERCTClient, 9, bIDataType, 3)
            bIDataType = 5
            AddNewRefCriteria(ERefCriteriaType.ERCTClient, 10, bIDataType, 2)
            bIDataType = 2
            AddNewRefCriteria(ERefCriteriaType.ERCTClient, 11, bIDataType, 63)
            bIDataType = 5
            AddNewRefCriteria(ERefCriteriaType.ERCTClient, 12, bIDataType, 2)
            bIDataType = 0
            AddNewRefCriteria(ERefCriteriaType.ERCTClient, 13, bIDataType, 3)
            bIDataType = 0
            AddNewRefCriteria(ERefCriteriaType.ERCTClient, 14, bIDataType, 3)
            bIDataType = 0
            AddNewRefCriteria(ERefCriteriaType.ERCTClient, 15, bIDataType, 3)
            bIDataType = 2
            AddNewRefCriteria(ERefCriteriaType.ERCTClient, 16, bIDataType, 63)
            bIDataType = 2
            AddNewRefCriteria(ERefCriteriaType.ERCTClient, 17, bIDataType, 63)
            bIDataType = 2
            AddNewRefCriteria(ERefCriteriaType.ERCTClient, 18, bIDataType, 63)
            bIDataType = 2
            AddNewRefCriteria(ERefCriteriaType.ERCTClient, 19, bIDataType, 63)
            bIDataType = 0
            AddNewRefCriteria(ERefCriteriaType.ERCTClient, 20, bIDataType, 3)
            bIDataType = 0
            AddNewRefCriteria(ERefCriteriaType.ERCTClient, 21, bIDataType, 3)
            bIDataType = 0
            AddNewRefCriteria(ERefCriteriaType.ERCTClient, 22, bIDataType, 3)
            bIDataType = 0
            AddNewRefCriteria(ERefCriteriaType.ERCTClient, 23, bIDataType, 3)
            bIDataType = 1
            AddNewRefCriteria(ERefCriteriaType.ERCTClient, 24, bIDataType, 63)
            bIDataType = 1
            AddNewRefCriteria(ERefCriteriaType.ERCTClient, 25, bIDataType, 63)
            bIDataType = 1
            AddNewRefCriteria(ERefCriteriaType.ERCTClient, 26, bIDataType, 63)
            bIDataType = 1
            AddNewRefCriteria(ERefCriteriaType.ERCTClient, 27, bIDataType, 63)
            bIDataType = 5
            AddNewRefCriteria(ERefCriteriaType.ERCTClient, 28, bIDataType, 2)
            bIDataType = 5
            ' Codes are not inserted in numeric order: 61 and 62 come between 28 and 29, and 58 to
            ' 60 close the client group.
            AddNewRefCriteria(ERefCriteriaType.ERCTClient, 61, bIDataType, 2)
            bIDataType = 5
            AddNewRefCriteria(ERefCriteriaType.ERCTClient, 62, bIDataType, 2)
            bIDataType = 5
            AddNewRefCriteria(ERefCriteriaType.ERCTClient, 29, bIDataType, 2)
            bIDataType = 0
            AddNewRefCriteria(ERefCriteriaType.ERCTClient, 58, bIDataType, 3)
            bIDataType = 2
            AddNewRefCriteria(ERefCriteriaType.ERCTClient, 59, bIDataType, 63)
            bIDataType = 1
            AddNewRefCriteria(ERefCriteriaType.ERCTClient, 60, bIDataType, 63)

            ' Order criteria take codes 30 to 44, plus 63.
            bIDataType = 0
            AddNewRefCriteria(ERefCriteriaType.ERCTOrder, 30, bIDataType, 3)
            bIDataType = 5
            AddNewRefCriteria(ERefCriteriaType.ERCTOrder, 31, bIDataType, 2)
            bIDataType = 0
            AddNewRefCriteria(ERefCriteriaType.ERCTOrder, 32, bIDataType, 3)
            bIDataType = 0
            AddNewRefCriteria(ERefCriteriaType.ERCTOrder, 33, bIDataType, 3)
            bIDataType = 0
            AddNewRefCriteria(ERefCriteriaType.ERCTOrder, 34, bIDataType, 3)
            bIDataType = 2
            AddNewRefCriteria(ERefCriteriaType.ERCTOrder, 35, bIDataType, 63)
            bIDataType = 2
            AddNewRefCriteria(ERefCriteriaType.ERCTOrder, 36, bIDataType, 63)
            bIDataType = 2
            AddNewRefCriteria(ERefCriteriaType.ERCTOrder, 37, bIDataType, 63)
            bIDataType = 2
            AddNewRefCriteria(ERefCriteriaType.ERCTOrder, 38, bIDataType, 63)
            bIDataType = 0
            AddNewRefCriteria(ERefCriteriaType.ERCTOrder, 39, bIDataType, 3)
            bIDataType = 2
            AddNewRefCriteria(ERefCriteriaType.ERCTOrder, 40, bIDataType, 63)
            bIDataType = 0
            AddNewRefCriteria(ERefCriteriaType.ERCTOrder, 41, bIDataType, 3)
            bIDataType = 0
            AddNewRefCriteria(ERefCriteriaType.ERCTOrder, 42, bIDataType, 3)
            bIDataType = 0
            AddNewRefCriteria(ERefCriteriaType.ERCTOrder, 43, bIDataType, 3)
            bIDataType = 1
            AddNewRefCriteria(ERefCriteriaType.ERCTOrder, 44, bIDataType, 63)
            bIDataType = 2
            AddNewRefCriteria(ERefCriteriaType.ERCTOrder, 63, bIDataType, 63)

            ' Payment order criteria take codes 45 to 57.
            bIDataType = 0
            AddNewRefCriteria(ERefCriteriaType.ERCTPaymentOrder, 45, bIDataType, 3)
            bIDataType = 2
            AddNewRefCriteria(ERefCriteriaType.ERCTPaymentOrder, 46, bIDataType, 63)
            bIDataType = 2
            AddNewRefCriteria(ERefCriteriaType.ERCTPaymentOrder, 47, bIDataType, 63)
            bIDataType = 0
            AddNewRefCriteria(ERefCriteriaType.ERCTPaymentOrder, 48, bIDataType, 3)
            bIDataType = 0
            AddNewRefCriteria(ERefCriteriaType.ERCTPaymentOrder, 49, bIDataType, 3)
            bIDataType = 2
            AddNewRefCriteria(ERefCriteriaType.ERCTPaymentOrder, 50, bIDataType, 63)
            bIDataType = 2
            AddNewRefCriteria(ERefCriteriaType.ERCTPaymentOrder, 51, bIDataType, 63)
            bIDataType = 0
            AddNewRefCriteria(ERefCriteriaType.ERCTPaymentOrder, 52, bIDataType, 3)
            bIDataType = 2
            AddNewRefCriteria(ERefCriteriaType.ERCTPaymentOrder, 53, bIDataType, 63)
            bIDataType = 0
            AddNewRefCriteria(ERefCriteriaType.ERCTPaymentOrder, 54, bIDataType, 3)
            bIDataType = 1
            AddNewRefCriteria(ERefCriteriaType.ERCTPaymentOrder, 55, bIDataType, 63)
            bIDataType = 0
            AddNewRefCriteria(ERefCriteriaType.ERCTPaymentOrder, 56, bIDataType, 3)
            bIDataType = 1
            AddNewRefCriteria(ERefCriteriaType.ERCTPaymentOrder, 57, bIDataType, 63)
        End If

    End Function

    ''' <summary>
    ''' Only does work when GCommit is True: with False the function's value keeps its default of
    ''' False, so neither DELETE runs and False is returned.
    ''' </summary>
    Private Function DeleteAllRefCriteria(ByVal GCommit As Boolean) As Boolean

        If GCommit Then
            DeleteAllRefCriteria = GGlobal.GGCI.BeginTransaction()
        End If

        Dim GSQL As String

        ' Each later step runs only if every earlier one succeeded, so one failure skips the rest.
        If DeleteAllRefCriteria Then
            GSQL = "DELETE FROM RefCriteria"
            DeleteAllRefCriteria = GGlobal.GGCI.ExecuteQuery(GSQL)
        End If

        If DeleteAllRefCriteria Then
            GSQL = "DELETE FROM CriteriaType"
            DeleteAllRefCriteria = GGlobal.GGCI.ExecuteQuery(GSQL)
        End If

        ' The overall outcome is handed to EndTransaction, so the transaction's end depends on
        ' whether both deletes succeeded.
        If GCommit Then
            GGlobal.GGCI.EndTransaction(DeleteAllRefCriteria)
        End If

    End Function

    ''' <summary>
    ''' Writes the criterion row first and the type link second; the link is skipped if the first
    ''' insert fails. For example (ERCTOrder, 31, 5, 2) gives "INSERT INTO RefCriteria
    ''' (Code,DataType,ComparisonFlag) VALUES(31,5,2)" and then a CriteriaType row with the
    ''' ERCTOrder value as Code and 31 as RefCriteriaCode. DataType is passed ByRef but is only
    ''' read.
    ''' </summary>
    Private Function AddNewRefCriteria(ByVal RCType As ERefCriteriaType, ByVal Code As Short, ByRef DataType As Byte, ByVal ComparisonFlag As Short) As Boolean

        Dim GSQL As String
        GSQL = "INSERT INTO RefCriteria (Code,DataType,ComparisonFlag)"
        ' Values are joined straight into the SQL text as numbers, which the Short and Byte
        ' parameter types allow.
        GSQL = GSQL & " VALUES(" & CInt(Code)
        GSQL = GSQL & "," & DataType
        GSQL = GSQL & "," & CInt(ComparisonFlag)
        GSQL = GSQL & ")"

        AddNewRefCriteria = GGlobal.GGCI.ExecuteQuery(GSQL)

        If AddNewRefCriteria Then
            GSQL = "INSERT INTO CriteriaType (Code,RefCriteriaCode)"
            GSQL = GSQL & " VALUES(" & CInt(RCType)
            GSQL = GSQL & "," & CInt(Code)
            GSQL = GSQL & ")"
            AddNewRefCriteria = GGlobal.GGCI.ExecuteQuery(GSQL)
        End If

    End Function

    ''' <summary>
    ''' Succeeds only when RefCriteria has exactly one row for the code and CriteriaType has exactly
    ''' one row linking to it. If the first lookup succeeds but the second does not, RefCriteria
    ''' keeps the values already copied while the function returns False.
    ''' </summary>
    Public Function Find(ByVal Code As ERefCriteriaAdvanced, ByRef RefCriteria As GRefCriteria) As Boolean

        'Define variables
        Dim GSQL As String
        Dim iCounter As Integer
        Dim GRS As GBasic.GMDBResultSet = Nothing

        ' This initial value is overwritten by the query result below.
        Find = True
        GSQL = "SELECT " & GetFieldList()
        GSQL = GSQL & " FROM RefCriteria AS RC"
        GSQL = GSQL & " WHERE Code=" & CInt(Code)
        Find = GGlobal.GGCI.ExecuteQueryWithResult(GSQL, GRS, iCounter)
        ' iCounter, filled by ExecuteQueryWithResult, must equal 1; zero or duplicate rows count
        ' as not found.
        Find = Find And iCounter = 1

        If Find = True Then
            InitWithResult(GRS, RefCriteria)
            ' The first result set is closed before GRS is reused for the second query.
            GRS.Close()
            GRS = Nothing
            GSQL = "SELECT Code FROM CriteriaType WHERE RefCriteriaCode=" & CInt(Code)
            Find = GGlobal.GGCI.ExecuteQueryWithResult(GSQL, GRS, iCounter)
            Find = Find And iCounter = 1
            If Find = True Then
                ' CriteriaType.Code holds the type value that AddNewRefCriteria stored from the
                ' ERefCriteriaType argument.
                RefCriteria.CriteriaType = GRS.rdoColumns("Code").Value
            End If
        End If

        ' Closes whichever result set is still open, including after a failed second lookup.
        If Not GRS Is Nothing Then
            GRS.Close()
        End If

    End Function

    ''' <summary>
    ''' Columns are qualified with the alias RC, so any query using this list must name the table AS
    ''' RC, as Find does.
    ''' </summary>
    Public Function GetFieldList() As String
        GetFieldList = "RC.Code, RC.DataType, RC.ComparisonFlag"
    End Function

    ''' <summary>
    ''' Copies the current row of the result set into RefCriteria; the columns read match
    ''' GetFieldList.
    ''' </summary>
    Public Function InitWithResult(ByVal result As GBasic.GMDBResultSet, ByRef RefCriteria As GRefCriteria) As Object

        RefCriteria.Code = result.rdoColumns("Code").Value
        ' The stored Byte is cast to EDataType.
        RefCriteria.DataType = CType(result.rdoColumns("DataType").Value, EDataType)
        RefCriteria.ComparisonFlag = result.rdoColumns("ComparisonFlag").Value

        ' Always returns Nothing; the result is delivered through the ByRef RefCriteria.
        Return Nothing

    End Function

End Class
