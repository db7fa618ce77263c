''' <summary>
''' Saves cash-desk state records to the sales-control database, and compacts the application's
''' Access database files. AddNewCCashState and UpdateCCashState each build one SQL statement from
''' the record's fields and run it through GADMI.ControlSale.MDBCS. They wrap that statement in a
''' transaction only when GCommit is True. On failure they fill the shared GA.Error object for the
''' caller to report. Compact closes every connection, compacts the shared and company databases in
''' turn, stopping at the first failure, and then reconnects.
''' </summary>
Public Class GMCCashState
    Public Function AddNewCCashState(ByVal CCashState As GCCashState, ByVal GCommit As Boolean) As Boolean
        Dim Sql As String
        Dim GoOn As Boolean

        GoOn = True
        Sql = "Insert Into CCashState (CompanyCode,InternalRef,UserCode,CashDeskCode,"
        Sql = Sql & "CashDeskModelCode,CreationDate,PositionNumber,AccountingDate,NumFirstTicket,"
        Sql = Sql & "NumLastTicket,Status,TurnOver, IsAjusted, ControlState, Comment)"
        Sql = Sql & " Values (" & CCashState.CompanyCode.VBtoSQL
        Sql = Sql & "," & CCashState.InternalRef.VBtoSQL
        Sql = Sql & "," & CCashState.UserCode.VBtoSQL
        Sql = Sql & "," & CCashState.CashDeskCode.VBtoSQL
        Sql = Sql & "," & CCashState.CashDeskModelCode.VBtoSQL
        Sql = Sql & "," & CCashState.CreationDate.DateTimeVBtoSQL(GADMI.ControlSale.MDBCS.BaseType)
        Sql = Sql & "," & CCashState.PositionNumber
        Sql = Sql & "," & CCashState.AccountingDate.DateVBtoSQL(GADMI.ControlSale.MDBCS.BaseType)
        Sql = Sql & "," & CCashState.NumFirstTicket
        Sql = Sql & "," & CCashState.NumLastTicket
        Sql = Sql & "," & CCashState.Status
        Sql = Sql & "," & CCashState.TurnOver.VBtoSQL
        Sql = Sql & "," & CCashState.IsAjusted.VBtoSQL(GADMI.ControlSale.MDBCS.BaseType)
        Sql = Sql & "," & CCashState.ControlState
        Sql = Sql & "," & CCashState.Comment.VBtoSQL
        Sql = Sql & ")"
        ' With GCommit False no transaction is opened or ended here, so the caller owns it. GoOn
        ' stays True, so the query still runs. EndTransaction is passed GoOn, which reports
        ' whether the insert succeeded.
        If GCommit Then GoOn = GADMI.ControlSale.MDBCS.BeginTransaction
        If GoOn Then GoOn = GADMI.ControlSale.MDBCS.ExecuteQuery(Sql)
        If GCommit Then GADMI.ControlSale.MDBCS.EndTransaction(GoOn)
        ' Only a failure writes to the shared error object, with the record's InternalRef as
        ' context. Success leaves any earlier error values in place.
        If Not GoOn Then
            UpgradeSupport.GAccountGAGlobal_definst.GA.Error.Class = "GMCCashState"
            UpgradeSupport.GAccountGAGlobal_definst.GA.Error.Method = "AddNewCCashState"
            UpgradeSupport.GAccountGAGlobal_definst.GA.Error.Info = CCashState.InternalRef.Value
        End If

        AddNewCCashState = GoOn

    End Function
    Public Function UpdateCCashState(ByVal CCashState As GCCashState, ByVal GCommit As Boolean) As Boolean
        Dim Sql As String
        Dim GoOn As Boolean

        GoOn = True
        Sql = "Update CCashState set UserCode=" & CCashState.UserCode.VBtoSQL
        Sql = Sql & ", CashDeskCode=" & CCashState.CashDeskCode.VBtoSQL
        Sql = Sql & ", CashDeskModelCode=" & CCashState.CashDeskModelCode.VBtoSQL
        Sql = Sql & ", PositionNumber=" & CCashState.PositionNumber
        Sql = Sql & ", AccountingDate=" & CCashState.AccountingDate.DateVBtoSQL(GADMI.ControlSale.MDBCS.BaseType)
        Sql = Sql & ", NumFirstTicket=" & CCashState.NumFirstTicket
        Sql = Sql & ", NumLastTicket=" & CCashState.NumLastTicket
        Sql = Sql & ", Status=" & CCashState.Status
        Sql = Sql & ", TurnOver=" & CCashState.TurnOver.VBtoSQL
        Sql = Sql & ", IsAjusted=" & CCashState.IsAjusted.VBtoSQL(GADMI.ControlSale.MDBCS.BaseType)
        Sql = Sql & ", ControlState=" & CCashState.ControlState
        Sql = Sql & ", Comment=" & CCashState.Comment.VBtoSQL
        ' VBtoSQLEgal returns the comparison together with the value. CompanyCode and InternalRef
        ' only pick the row and are never changed, and CreationDate is left out of the SET list,
        ' so it keeps its value from the insert.
        Sql = Sql & " Where CompanyCode" & CCashState.CompanyCode.VBtoSQLEgal
        Sql = Sql & " And InternalRef" & CCashState.InternalRef.VBtoSQLEgal
        If GCommit Then GoOn = GADMI.ControlSale.MDBCS.BeginTransaction
        If GoOn Then GoOn = GADMI.ControlSale.MDBCS.ExecuteQuery(Sql)
        If GCommit Then GADMI.ControlSale.MDBCS.EndTransaction(GoOn)
        If Not GoOn Then
            UpgradeSupport.GAccountGAGlobal_definst.GA.Error.Class = "GMCCashState"
            UpgradeSupport.GAccountGAGlobal_definst.GA.Error.Method = "UpdateCCashState"
            UpgradeSupport.GAccountGAGlobal_definst.GA.Error.Info = CCashState.InternalRef.Value
        End If

        UpdateCCashState = GoOn
    End Function
End Class
Public Class GMCompactDB

    Public Function Compact(ByRef Company As String) As Boolean
        Dim GoOn As Boolean
        Dim FileName As String

        ' Connections are closed first so that the .mdb files are not held open while they are
        ' compacted. ConnectAll at the end runs whether or not compaction succeeded.
        GADMI.DisconnectAll()

        GoOn = True
        ' Dir$ with a pattern starts the listing, each bare Dir$ returns the next match, and ""
        ' ends it. The loop stops at the first failure: if DB holds A.mdb and B.mdb and A fails, B
        ' and the company files are never tried.
        FileName = Dir$(UpgradeSupport.GBasicGBGlobal_definst.GB.GPath & "\DB\*.mdb")
        Do While FileName <> "" And GoOn
            GoOn = UpgradeSupport.GBasicGBGlobal_definst.GB.CompactDatabase(UpgradeSupport.GBasicGBGlobal_definst.GB.GPath & "\DB\" & FileName, True)
            FileName = Dir$
        Loop

        ' The *.mdb pattern only lists the top DB folder, so the company's two databases in its
        ' subfolder are compacted explicitly, and only if every earlier step succeeded.
        If GoOn Then GoOn = UpgradeSupport.GBasicGBGlobal_definst.GB.CompactDatabase(UpgradeSupport.GBasicGBGlobal_definst.GB.GPath & "\DB\" & Company & "\GAccount.mdb", True)
        If GoOn Then GoOn = UpgradeSupport.GBasicGBGlobal_definst.GB.CompactDatabase(UpgradeSupport.GBasicGBGlobal_definst.GB.GPath & "\DB\" & Company & "\GInvoicing.mdb", True)

        GADMI.ConnectAll()

        Compact = GoOn
    End Function

End Class
