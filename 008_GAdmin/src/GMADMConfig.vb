Imports GBasic
Imports GData

Class GMADMConfig


    Public Function Update(ByVal ADMConfig As GADMConfig, ByVal GCommit As Boolean) As Boolean
        Dim GoOn As Boolean
        Dim Sql As String

        GoOn = True
        ' The statement has no WHERE clause, so every row in Config receives these values.
        ' FindConfig only succeeds when the table holds exactly one row.
        Sql = "UPDATE Config SET Administrator=" & ADMConfig.Administrator.VBtoSQL
        Sql = Sql & ", Password=" & ADMConfig.Password.VBtoSQL

        If GCommit Then GoOn = MDB.BeginTransaction

        If GoOn Then GoOn = MDB.ExecuteQuery(Sql)
        If GCommit Then MDB.EndTransaction(GoOn)
        If Not GoOn Then
            GADMI.Error.Class = "GMADMConfig"
            GADMI.Error.Method = "Update"
            ' Info is left blank because no key identifies the single Config row.
            GADMI.Error.Info = ""
        End If

        Update = GoOn
    End Function


    Function FindConfig(ByRef ADMConfig As GADMConfig) As Boolean
        Dim GoOn As Boolean
        Dim qyConfig As GBasic.GMDBResultSet
        Dim Found As Integer
        Dim Sql As String

        qyConfig = Nothing
        Sql = "SELECT Administrator, Password"
        Sql = Sql & " FROM Config"
        GoOn = MDB.ExecuteQueryWithResult(Sql, qyConfig, Found)
        ' Found must be exactly 1. Zero rows or several rows make the result False and leave
        ' ADMConfig unchanged.
        GoOn = GoOn And Found = 1
        If GoOn Then
            ADMConfig.Administrator.SQLToVB(qyConfig.rdoColumns("Administrator").Value)
            ADMConfig.Password.SQLToVB(qyConfig.rdoColumns("Password").Value)
        End If

        FindConfig = GoOn

    End Function



End Class
