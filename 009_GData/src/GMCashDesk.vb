' Reads and writes cash desk, cash desk model and cash desk type rows, plus the link tables around
' them (companies, groups, price groups, contract customers, papers, sale profiles and
' Transmission master links), by building SQL text and running it through MDB. Most write methods
' share one pattern: with GCommit True they begin and end their own transaction, with False they
' run inside whatever the caller has open, and on failure they fill GDI.Error. Two result-set
' fields carry cursors from a FindFirst call to its FindNext calls, so FindFirst must come first.
' ConnectCashDesk records an open desk and, when needed, has GetPrivileges rebuild the TmpCDM
' tables through the Load helpers.
Option Strict Off
Option Explicit On

Friend Class GMCashDesk
   ''' <summary>
   ''' Error numbers passed to GDI.Error.Init by the lookup methods, one per method, so a logged
   ''' failure can be traced back to the search that raised it; each of them is raised at the EInfo
   ''' level.
   ''' </summary>
   Private Enum Error_Renamed
      EFindCashDesk = 0
      EFindCashDeskModel = 1
      EFindLinkCompany = 2
      EFindMaster = 3
      EFindCashDeskWithLockKey = 4
      EFindCentral = 5
      EFindCashDeskType = 6
      EGetCashdeskCode = 7
      EFindFirstCashDesk = 8
      EFindFirstCashDeskModel = 9
   End Enum
   Private Const MyDomain As GDeclaration.EGDDomain = GDeclaration.EGDDomain.EGDDGMCashDesk

   ''' <summary>
   ''' Cursor over all desks of one company, opened by FindFirstCashDesk and advanced by
   ''' FindNextCashDesk. It is closed and set to Nothing when the end is reached, when a first
   ''' search finds nothing or fails, and when a new first search starts.
   ''' </summary>
   Private MyCashDesks As GBasic.GMDBResultSet
   ''' <summary>
   ''' Cursor over the models of one company, with the same life cycle as MyCashDesks but driven by
   ''' FindFirstCashDeskModel and FindNextCashDeskModel; the two cursors are independent of each
   ''' other.
   ''' </summary>
   Private MyCashDeskModels As GBasic.GMDBResultSet
   '    VB6.3 METHOD (DC)
   ' Cashdesk
   Function AddNewCashDesk(ByVal CashDesk As GCashDesk, ByVal GCommit As Boolean) As Boolean
      ' Inserts one CashDesk row from every field of CashDesk and returns True when the statement
      ' ran. Values are placed by position, so the VALUES list must stay in the same order as the
      ' column list: a column added to one needs its value at the matching place in the other.
      ' InsertDate and UpdateDate both receive the single time held in MyDate, and the Order
      ' property fills the COrder column.
      Dim MyDate As New GBasic.GBDate
      Dim MySt As String
      Dim MyReturnValue As Boolean

      MyReturnValue = True
      MyDate.Value = Now

      MySt = " INSERT INTO CashDesk (CompanyCode,Code,Sale,Label,TicketMachine,LockKey,"
      MySt = MySt & "Calendar_CompanyCode,Calendar_Type,Calendar_Code,InsertDate,UpdateDate,"
      MySt = MySt & "CashDeskModel_CompanyCode,CashDeskModel_Code,"
      MySt = MySt & "AutomatUserCode,AutomatCaskDeskModelCode, APaymentType_CompanyCode,AutomatPaymentType,"
      MySt = MySt & "ACashPaymentType_CompanyCode, AutomatCashPaymentType, AutomatStopCashDeskHour, AutomatChangeValidityHour, "
      MySt = MySt & "AutomatSendTransactionsHour, AutomatMaxAmountPayment, AutomatLanguage1, AutomatLanguage2,"
      MySt = MySt & "AutomatLanguage3, AutomatLanguage4, AutomatLanguage5, AutomatLanguage6,"
      MySt = MySt & "AutomatType, AutomatReceiptRequired, AutomatForceDeposit, AutomatDisplayMode, AutomatRestartHour,AutomatDisplayTermAmount, "
      MySt = MySt & "AutomatSendOnDisk, AutomatStartHour,"
      MySt = MySt & "AReloadPGroup_CompanyCode,AutomatReloadPriceGroupCode, AExtensionPGroup_CompanyCode,AutomatExtensionPriceGroupCode,"
      MySt = MySt & "AReloadEnabled, AExtensionEnabled, APayLaterEnabled, APayLaterFilter_CompanyCode, APayLaterFilter_GroupType, APayLaterFilter_Code,"
      MySt = MySt & "AutoReceiveInventory, AutoSendShift, UseFtp,"
      MySt = MySt & "CashDeskType_Code, COrder,KeepPermissionData,ExternalRef,NetworkPath,SiteProfileCode)"
      MySt = MySt & " VALUES (" & CashDesk.CompanyCode.VBtoSQL
      MySt = MySt & "," & CashDesk.Code.VBtoSQL
      MySt = MySt & "," & CashDesk.Sale.VBtoSQL(MDB.BaseType)
      MySt = MySt & "," & CashDesk.Label.VBtoSQL
      MySt = MySt & "," & CashDesk.TicketMachine.VBtoSQL(MDB.BaseType)
      MySt = MySt & "," & CashDesk.lockKey.VBtoSQL
      MySt = MySt & "," & CashDesk.Calendar_CompanyCode.VBtoSQL
      MySt = MySt & "," & CashDesk.Calendar_Type.VBtoSQL
      MySt = MySt & "," & CashDesk.Calendar_Code.VBtoSQL
      MySt = MySt & "," & MyDate.DateTimeVBtoSQL(MDB.BaseType)
      MySt = MySt & "," & MyDate.DateTimeVBtoSQL(MDB.BaseType)
      MySt = MySt & "," & CashDesk.CashDeskModel_CompanyCode.VBtoSQL
      MySt = MySt & "," & CashDesk.CashDeskModel_Code.VBtoSQL
      MySt = MySt & "," & CashDesk.AutomatUserCode.VBtoSQL
      MySt = MySt & "," & CashDesk.AutomatCaskDeskModelCode.VBtoSQL
      MySt = MySt & "," & CashDesk.APaymentType_CompanyCode.VBtoSQL
      MySt = MySt & "," & CashDesk.AutomatPaymentType.VBtoSQL
      MySt = MySt & "," & CashDesk.ACashPaymentType_CompanyCode.VBtoSQL
      MySt = MySt & "," & CashDesk.AutomatCashPaymentType.VBtoSQL
      MySt = MySt & "," & CashDesk.AutomatStopCashDeskHour.DateTimeVBtoSQL(MDB.BaseType)
      MySt = MySt & "," & CashDesk.AutomatChangeValidityHour.DateTimeVBtoSQL(MDB.BaseType)
      MySt = MySt & "," & CashDesk.AutomatSendTransactionsHour.DateTimeVBtoSQL(MDB.BaseType)
      MySt = MySt & "," & CashDesk.AutomatMaxAmountPayment.VBtoSQL
      ' The language columns get the bare number from CStr with no quoting, and AutomatDisplayMode
      ' goes through CInt first, so these columns receive integers; InitCashDesk reads them back
      ' with CInt.
      MySt = MySt & "," & CStr(CashDesk.AutomatLanguage1)
      MySt = MySt & "," & CStr(CashDesk.AutomatLanguage2)
      MySt = MySt & "," & CStr(CashDesk.AutomatLanguage3)
      MySt = MySt & "," & CStr(CashDesk.AutomatLanguage4)
      MySt = MySt & "," & CStr(CashDesk.AutomatLanguage5)
      MySt = MySt & "," & CStr(CashDesk.AutomatLanguage6)
      MySt = MySt & "," & CashDesk.AutomatType.VBtoSQL
      MySt = MySt & "," & CashDesk.AutomatReceiptRequired.VBtoSQL(MDB.BaseType)
      MySt = MySt & "," & CashDesk.AutomatForceDeposit.VBtoSQL(MDB.BaseType)
      MySt = MySt & "," & CStr(CInt(CashDesk.AutomatDisplayMode))
      MySt = MySt & "," & CashDesk.AutomatRestartHour.DateTimeVBtoSQL(MDB.BaseType)
      MySt = MySt & "," & CashDesk.AutomatDisplayTermAmount.VBtoSQL(MDB.BaseType)
      MySt = MySt & "," & CashDesk.AutomatSendOnDisk.VBtoSQL(MDB.BaseType)
      MySt = MySt & "," & CashDesk.AutomatStartHour.DateTimeVBtoSQL(MDB.BaseType)
      MySt = MySt & "," & CashDesk.AReloadPGroup_CompanyCode.VBtoSQL
      MySt = MySt & "," & CashDesk.AutomatReloadPriceGroupCode.VBtoSQL
      MySt = MySt & "," & CashDesk.AExtensionPGroup_CompanyCode.VBtoSQL
      MySt = MySt & "," & CashDesk.AutomatExtensionPriceGroupCode.VBtoSQL
      MySt = MySt & "," & CashDesk.AReloadEnabled.VBtoSQL(MDB.BaseType)
      MySt = MySt & "," & CashDesk.AExtensionEnabled.VBtoSQL(MDB.BaseType)
      MySt = MySt & "," & CashDesk.APayLaterEnabled.VBtoSQL(MDB.BaseType)
      MySt = MySt & "," & CashDesk.APayLaterFilter_CompanyCode.VBtoSQL
      MySt = MySt & "," & CashDesk.APayLaterFilter_GroupType.VBtoSQL
      MySt = MySt & "," & CashDesk.APayLaterFilter_Code.VBtoSQL
      ' These three flags are passed to the shared GBBoolean.VBtoSQL instead of calling a method
      ' on the property, matching InitCashDesk, which assigns them straight from
      ' GBBoolean.ConvertFromSQL.
      MySt = MySt & "," & GBasic.GBBoolean.VBtoSQL(CashDesk.AutoReceiveInventory, MDB.BaseType)
      MySt = MySt & "," & GBasic.GBBoolean.VBtoSQL(CashDesk.AutoSendShift, MDB.BaseType)
      MySt = MySt & "," & GBasic.GBBoolean.VBtoSQL(CashDesk.UseFtp, MDB.BaseType)
      MySt = MySt & "," & CashDesk.CashDeskType_Code.VBtoSQL
      MySt = MySt & "," & CashDesk.Order.VBtoSQL(MDB.BaseType)
      MySt = MySt & "," & CashDesk.KeepPermissionData.VBtoSQL(MDB.BaseType)
      MySt = MySt & "," & CashDesk.ExternalRef.VBtoSQL
      MySt = MySt & "," & CashDesk.NetworkPath.VBtoSQL
      MySt = MySt & "," & CashDesk.SiteProfileCode.VBtoSQL
      MySt = MySt & ")"

      ' GCommit True means this call owns the transaction: it begins one here and ends it below
      ' with the outcome. With False nothing is begun, the insert joins whatever transaction the
      ' caller has open, and the caller must end it.
      If GCommit = True Then
         MyReturnValue = MDB.BeginTransaction
      End If
      If MyReturnValue = True Then
         MyReturnValue = MDB.ExecuteQuery(MySt)
      End If
      ' EndTransaction receives the success flag; when BeginTransaction itself failed, the insert
      ' was never attempted and False is what gets passed on.
      If GCommit = True Then
         MDB.EndTransaction(MyReturnValue)
      End If
      ' On failure the error record is tagged with class, method and the desk key plus lock key,
      ' so a caller can report which desk failed; nothing is touched on success.
      If MyReturnValue = False Then
         GDI.Error.Class = "GMCashDesk"
         GDI.Error.Method = "AddNewCashDesk"
         GDI.Error.Info = CashDesk.CompanyCode.Value & " " & CashDesk.Code.Value & " " & CashDesk.lockKey.Value
      End If

      AddNewCashDesk = MyReturnValue

   End Function

   ''' <summary>
   ''' Rewrites every non-key column of an existing CashDesk row found by CompanyCode and Code;
   ''' those two keys and InsertDate are never changed, while UpdateDate is stamped with the current
   ''' time. The SET list is made of column=value pairs, so their order does not matter, but a
   ''' column added to AddNewCashDesk and InitCashDesk must also be added here to become editable.
   ''' </summary>
   Function UpdateCashDesk(ByVal CashDesk As GCashDesk, ByVal GCommit As Boolean) As Boolean
      '    VB6.3 METHOD (DM)
      Dim MySt As String
      Dim MyDate As New GBasic.GBDate
      Dim MyReturnValue As Boolean

      MyReturnValue = True
      MyDate.Value = Now

      MySt = " UPDATE CashDesk SET "
      MySt = MySt & " Sale = " & CashDesk.Sale.VBtoSQL(MDB.BaseType)
      MySt = MySt & ", Label = " & CashDesk.Label.VBtoSQL
      MySt = MySt & ", TicketMachine = " & CashDesk.TicketMachine.VBtoSQL(MDB.BaseType)
      MySt = MySt & ", LockKey = " & CashDesk.lockKey.VBtoSQL
      MySt = MySt & ", Calendar_CompanyCode = " & CashDesk.Calendar_CompanyCode.VBtoSQL
      MySt = MySt & ", Calendar_Type = " & CashDesk.Calendar_Type.VBtoSQL
      MySt = MySt & ", Calendar_Code = " & CashDesk.Calendar_Code.VBtoSQL
      MySt = MySt & ", UpdateDate = " & MyDate.DateTimeVBtoSQL(MDB.BaseType)
      MySt = MySt & ", CashDeskModel_CompanyCode = " & CashDesk.CashDeskModel_CompanyCode.VBtoSQL
      MySt = MySt & ", CashDeskModel_Code = " & CashDesk.CashDeskModel_Code.VBtoSQL
      MySt = MySt & ", AutomatUserCode=" & CashDesk.AutomatUserCode.VBtoSQL
      MySt = MySt & ", AutomatCaskDeskModelCode=" & CashDesk.AutomatCaskDeskModelCode.VBtoSQL
      MySt = MySt & ", APaymentType_CompanyCode=" & CashDesk.APaymentType_CompanyCode.VBtoSQL
      MySt = MySt & ", AutomatPaymentType=" & CashDesk.AutomatPaymentType.VBtoSQL
      MySt = MySt & ", ACashPaymentType_CompanyCode=" & CashDesk.ACashPaymentType_CompanyCode.VBtoSQL
      MySt = MySt & ", AutomatCashPaymentType=" & CashDesk.AutomatCashPaymentType.VBtoSQL
      MySt = MySt & ", AutomatStopCashDeskHour=" & CashDesk.AutomatStopCashDeskHour.DateTimeVBtoSQL(MDB.BaseType)
      MySt = MySt & ", AutomatChangeValidityHour=" & CashDesk.AutomatChangeValidityHour.DateTimeVBtoSQL(MDB.BaseType)
      MySt = MySt & ", AutomatSendTransactionsHour=" & CashDesk.AutomatSendTransactionsHour.DateTimeVBtoSQL(MDB.BaseType)
      MySt = MySt & ", AutomatMaxAmountPayment=" & CashDesk.AutomatMaxAmountPayment.VBtoSQL
      MySt = MySt & ", AutomatLanguage1=" & CStr(CashDesk.AutomatLanguage1)
      MySt = MySt & ", AutomatLanguage2=" & CStr(CashDesk.AutomatLanguage2)
      MySt = MySt & ", AutomatLanguage3=" & CStr(CashDesk.AutomatLanguage3)
      MySt = MySt & ", AutomatLanguage4=" & CStr(CashDesk.AutomatLanguage4)
      MySt = MySt & ", AutomatLanguage5=" & CStr(CashDesk.AutomatLanguage5)
      MySt = MySt & ", AutomatLanguage6=" & CStr(CashDesk.AutomatLanguage6)
      MySt = MySt & ", AutomatType=" & CashDesk.AutomatType.VBtoSQL
      MySt = MySt & ", AutomatReceiptRequired=" & CashDesk.AutomatReceiptRequired.VBtoSQL(MDB.BaseType)
      MySt = MySt & ", AutomatForceDeposit=" & CashDesk.AutomatForceDeposit.VBtoSQL(MDB.BaseType)
      MySt = MySt & ", AutomatDisplayMode=" & CStr(CInt(CashDesk.AutomatDisplayMode))
      MySt = MySt & ", AutomatRestartHour=" & CashDesk.AutomatRestartHour.DateTimeVBtoSQL(MDB.BaseType)
      MySt = MySt & ", AutomatDisplayTermAmount=" & CashDesk.AutomatDisplayTermAmount.VBtoSQL(MDB.BaseType)
      MySt = MySt & ", AutomatSendOnDisk=" & CashDesk.AutomatSendOnDisk.VBtoSQL(MDB.BaseType)
      MySt = MySt & ", AutomatStartHour=" & CashDesk.AutomatStartHour.DateTimeVBtoSQL(MDB.BaseType)
      MySt = MySt & ", AReloadPGroup_CompanyCode=" & CashDesk.AReloadPGroup_CompanyCode.VBtoSQL
      MySt = MySt & ", AutomatReloadPriceGroupCode=" & CashDesk.AutomatReloadPriceGroupCode.VBtoSQL
      MySt = MySt & ", AExtensionPGroup_CompanyCode=" & CashDesk.AExtensionPGroup_CompanyCode.VBtoSQL
      MySt = MySt & ", AutomatExtensionPriceGroupCode=" & CashDesk.AutomatExtensionPriceGroupCode.VBtoSQL
      MySt = MySt & ", AReloadEnabled=" & CashDesk.AReloadEnabled.VBtoSQL(MDB.BaseType)
      MySt = MySt & ", AExtensionEnabled=" & CashDesk.AExtensionEnabled.VBtoSQL(MDB.BaseType)
      MySt = MySt & ", APayLaterEnabled=" & CashDesk.APayLaterEnabled.VBtoSQL(MDB.BaseType)
      MySt = MySt & ", APayLaterFilter_CompanyCode=" & CashDesk.APayLaterFilter_CompanyCode.VBtoSQL
      MySt = MySt & ", APayLaterFilter_GroupType=" & CashDesk.APayLaterFilter_GroupType.VBtoSQL
      MySt = MySt & ", APayLaterFilter_Code=" & CashDesk.APayLaterFilter_Code.VBtoSQL
      MySt = MySt & ", CashDeskType_Code=" & CashDesk.CashDeskType_Code.VBtoSQL
      MySt = MySt & ", COrder = " & CashDesk.Order.VBtoSQL(MDB.BaseType)
      MySt = MySt & ", KeepPermissionData = " & CashDesk.KeepPermissionData.VBtoSQL(MDB.BaseType)
      MySt = MySt & ",ExternalRef=" & CashDesk.ExternalRef.VBtoSQL
      MySt = MySt & ",NetworkPath=" & CashDesk.NetworkPath.VBtoSQL
      MySt = MySt & ",SiteProfileCode=" & CashDesk.SiteProfileCode.VBtoSQL
      MySt = MySt & ",AutoReceiveInventory=" & GBasic.GBBoolean.VBtoSQL(CashDesk.AutoReceiveInventory, MDB.BaseType)
      MySt = MySt & ",AutoSendShift=" & GBasic.GBBoolean.VBtoSQL(CashDesk.AutoSendShift, MDB.BaseType)
      MySt = MySt & ",UseFtp=" & GBasic.GBBoolean.VBtoSQL(CashDesk.UseFtp, MDB.BaseType)
      ' VBtoSQLEgal supplies the comparison and the literal after the bare column name, which is
      ' why no equals sign is written here; both key parts are tested, so only rows of that
      ' company and code are updated.
      MySt = MySt & " WHERE CompanyCode" & CashDesk.CompanyCode.VBtoSQLEgal
      MySt = MySt & " AND Code" & CashDesk.Code.VBtoSQLEgal
      If GCommit = True Then
         MyReturnValue = MDB.BeginTransaction
      End If
      If MyReturnValue = True Then
         MyReturnValue = MDB.ExecuteQuery(MySt)
      End If
      If GCommit = True Then
         MDB.EndTransaction(MyReturnValue)
      End If
      If MyReturnValue = False Then
         GDI.Error.Class = "GMCashDesk"
         GDI.Error.Method = "UpdateCashDesk"
         GDI.Error.Info = CashDesk.CompanyCode.Value & " " & CashDesk.Code.Value & " " & CashDesk.lockKey.Value
      End If

      UpdateCashDesk = MyReturnValue

   End Function

   ''' <summary>
   ''' Removes a desk and its dependent rows in four statements: sale profiles, the desk's own
   ''' Transmission rows, the CashDesk row, then CoderHeating rows. The transaction (when GCommit is
   ''' True) is begun before any statement so all four share it, and each statement runs only while
   ''' every earlier one succeeded, so the first failure stops the chain and False reaches
   ''' EndTransaction.
   ''' </summary>
   Function DeleteCashDesk(ByVal CashDesk As GCashDesk, ByVal GCommit As Boolean) As Boolean
      '    VB6.3 METHOD (DM)
      Dim MySt As String
      Dim MyReturnValue As Boolean

      MyReturnValue = True

      If GCommit = True Then
         MyReturnValue = MDB.BeginTransaction
      End If

      ' Delete any sale profile related to the cashdesk
      MySt = " DELETE FROM CashDeskSaleProfile "
      MySt = MySt & " WHERE CompanyCode" & CashDesk.CompanyCode.VBtoSQLEgal
      MySt = MySt & " AND CashDesk_Code" & CashDesk.Code.VBtoSQLEgal
      If MyReturnValue = True Then
         MyReturnValue = MDB.ExecuteQuery(MySt)
      End If

      ' Only rows in which this desk is the linked desk (CompanyCode and Code) are removed; rows
      ' naming it in Master_CompanyCode and Master_Code are matched on other columns and stay in
      ' Transmission.
      MySt = " DELETE FROM Transmission "
      MySt = MySt & " WHERE CompanyCode" & CashDesk.CompanyCode.VBtoSQLEgal
      MySt = MySt & " AND Code" & CashDesk.Code.VBtoSQLEgal
      If MyReturnValue = True Then
         MyReturnValue = MDB.ExecuteQuery(MySt)
      End If

      MySt = " DELETE FROM CashDesk "
      MySt = MySt & " WHERE CompanyCode" & CashDesk.CompanyCode.VBtoSQLEgal
      MySt = MySt & " AND Code" & CashDesk.Code.VBtoSQLEgal
      If MyReturnValue = True Then
         MyReturnValue = MDB.ExecuteQuery(MySt)
      End If

      '   Delete All coderheating
      MySt = " DELETE FROM CoderHeating "
      MySt = MySt & " WHERE CashDesk_CompanyCode" & CashDesk.CompanyCode.VBtoSQLEgal
      MySt = MySt & " AND CashDesk_Code" & CashDesk.Code.VBtoSQLEgal
      If MyReturnValue = True Then
         MyReturnValue = MDB.ExecuteQuery(MySt)
      End If

      If GCommit = True Then
         MDB.EndTransaction(MyReturnValue)
      End If

      ' Error info here carries only company and code, without the lock key the add and update
      ' methods include.
      If MyReturnValue = False Then
         GDI.Error.Class = "GMCashDesk"
         GDI.Error.Method = "DeleteCashDesk"
         GDI.Error.Info = CashDesk.CompanyCode.Value & " " & CashDesk.Code.Value
      End If

      DeleteCashDesk = MyReturnValue

   End Function

   ''' <summary>
   ''' Finds the desk that CashDesk is linked to as master for one transmission function: it joins
   ''' Transmission rows whose CompanyCode and Code are this desk and whose TFunction matches, to
   ''' the CashDesk row named by Master_CompanyCode and Master_Code. Exactly one match fills
   ''' MasterCashDesk through InitCashDesk; zero or several log EFindMaster at info level and return
   ''' False, leaving MasterCashDesk untouched. A failed query also returns False.
   ''' </summary>
   Function FindMaster(ByVal CashDesk As GCashDesk, ByRef MasterCashDesk As GCashDesk, ByVal TFunction As GDeclaration.ETransmissionDirection) As Boolean
      '    VB6.3 METHOD (DM)
      Dim MyDBResult As GBasic.GMDBResultSet
      Dim MyReturnValue As Boolean
      Dim MyNbrRecord As Integer
      Dim MySt As String

      MyDBResult = Nothing
      MyReturnValue = True

      MySt = " SELECT CD.* FROM CashDesk CD, Transmission T "
      MySt = MySt & " WHERE T.CompanyCode" & CashDesk.CompanyCode.VBtoSQLEgal
      MySt = MySt & " AND T.Code" & CashDesk.Code.VBtoSQLEgal
      ' TFunction is an enum appended with the & operator, which places its numeric value in the
      ' SQL text; every TFunction comparison in this class is built the same way.
      MySt = MySt & " AND T.TFunction=" & TFunction
      MySt = MySt & " AND T.Master_CompanyCode=CD.CompanyCode"
      MySt = MySt & " AND T.Master_Code=CD.Code"
      MyReturnValue = MDB.ExecuteQueryWithResult(MySt, MyDBResult, MyNbrRecord)

      If MyReturnValue = True Then
         If MyNbrRecord = 1 Then
            InitCashDesk(MyDBResult, MasterCashDesk)
         Else
            GDI.Error.Init(MMessage, 11, Error_Renamed.EFindMaster, GBasic.GDeclaration.EErrorLevel.EInfo, "GMCashDesk", "FindMaster", CashDesk.CompanyCode.Value & " " & CashDesk.Code.Value & " " & CStr(TFunction))
            MyReturnValue = False
         End If
      End If

      ' Closed whatever the outcome; starting from Nothing lets this test skip the close when no
      ' result set came back.
      If MyDBResult IsNot Nothing Then
         MyDBResult.Close()
      End If

      FindMaster = MyReturnValue

   End Function

   ''' <summary>
   ''' Reverse of FindMaster: lists every desk whose Transmission row for TFunction names
   ''' MasterCashDesk as its master. The slaves argument is replaced by a new collection before the
   ''' query, so a collection the caller passed in is dropped even when the query fails; an empty
   ''' result still returns True with an empty collection.
   ''' </summary>
   Function FindSlaves(ByVal MasterCashDesk As GCashDesk, ByVal TFunction As GDeclaration.ETransmissionDirection, ByRef slaves As GCollectionGCashDesk) As Boolean
      '    VB6.3 METHOD (DM)
      Dim MyDBResult As GBasic.GMDBResultSet
      Dim MyReturnValue As Boolean
      Dim MyNbrRecord As Integer
      Dim MySt As String

      MyDBResult = Nothing
      MyReturnValue = True

      slaves = New GCollectionGCashDesk()
      MySt = " SELECT CD.* FROM CashDesk CD, Transmission T "
      MySt = MySt & " WHERE T.Master_CompanyCode" & MasterCashDesk.CompanyCode.VBtoSQLEgal
      MySt = MySt & " AND T.Master_Code" & MasterCashDesk.Code.VBtoSQLEgal
      MySt = MySt & " AND T.TFunction=" & TFunction
      MySt = MySt & " AND T.CompanyCode=CD.CompanyCode"
      MySt = MySt & " AND T.Code=CD.Code"

      MyReturnValue = MDB.ExecuteQueryWithResult(MySt, MyDBResult, MyNbrRecord)

      If MyReturnValue = True Then
         While MyDBResult.EOF = False
            ' Dim with New inside the loop runs on every pass, so each row gets its own GCashDesk;
            ' reusing one instance would leave every entry of the collection pointing at the same
            ' object.
            Dim slave As New GData.GCashDesk
            InitCashDesk(MyDBResult, slave)
            slaves.Add(slave)
            MyDBResult.MoveNext()
         End While
         MyDBResult.Close()
      End If

      FindSlaves = MyReturnValue

   End Function

   ''' <summary>
   ''' Adds one Transmission row linking CashDesk (CompanyCode, Code) to MasterCashDesk
   ''' (Master_CompanyCode, Master_Code) for TFunction. FindMaster, FindSlaves, GetAuthorization,
   ''' IsMasterCashDeskForAccounting and the IsOkToCopy checks all read rows of this shape. No
   ''' existing link is looked for first, so what a second call for the same pair does is left to
   ''' the database.
   ''' </summary>
   Function LinkMaster(ByVal CashDesk As GCashDesk, ByVal MasterCashDesk As GCashDesk, ByVal TFunction As GDeclaration.ETransmissionDirection, ByVal GCommit As Boolean) As Boolean
      '    VB6.3 METHOD (DM)
      '      Warning : only the identifiers of the cashdesk must be filled
      Dim MySt As String
      Dim MyReturnValue As Boolean

      MyReturnValue = True

      MySt = " INSERT INTO Transmission(CompanyCode,Code,TFunction,Master_CompanyCode,Master_Code)"
      MySt = MySt & " VALUES (" & CashDesk.CompanyCode.VBtoSQL
      MySt = MySt & "," & CashDesk.Code.VBtoSQL
      MySt = MySt & "," & TFunction
      MySt = MySt & "," & MasterCashDesk.CompanyCode.VBtoSQL
      MySt = MySt & "," & MasterCashDesk.Code.VBtoSQL
      MySt = MySt & ")"
      If GCommit = True Then
         MyReturnValue = MDB.BeginTransaction
      End If
      If MyReturnValue = True Then
         MyReturnValue = MDB.ExecuteQuery(MySt)
      End If
      If GCommit = True Then
         MDB.EndTransaction(MyReturnValue)
      End If
      If MyReturnValue = False Then
         GDI.Error.Class = "GMCashDesk"
         GDI.Error.Method = "LinkMaster"
         GDI.Error.Info = CashDesk.CompanyCode.Value & " " & CashDesk.Code.Value
      End If

      LinkMaster = MyReturnValue

   End Function

   ''' <summary>
   ''' Deletes every Transmission row in which CashDesk is the linked desk, for all functions at
   ''' once, so afterwards FindMaster fails for any TFunction; rows where the desk is itself the
   ''' master are kept. It is the same statement DeleteCashDesk runs as its second step.
   ''' </summary>
   Function DeleteAllMasters(ByVal CashDesk As GCashDesk, ByVal GCommit As Boolean) As Boolean
      '    VB6.3 METHOD (DM)
      Dim MySt As String
      Dim MyReturnValue As Boolean

      MyReturnValue = True

      MySt = " DELETE FROM Transmission "
      MySt = MySt & " WHERE CompanyCode" & CashDesk.CompanyCode.VBtoSQLEgal
      MySt = MySt & " AND Code" & CashDesk.Code.VBtoSQLEgal

      If GCommit = True Then
         MyReturnValue = MDB.BeginTransaction
      End If
      If MyReturnValue = True Then
         MyReturnValue = MDB.ExecuteQuery(MySt)
      End If
      If GCommit = True Then
         MDB.EndTransaction(MyReturnValue)
      End If
      If MyReturnValue = False Then
         GDI.Error.Class = "GMCashDesk"
         GDI.Error.Method = "DeleteAllMasters"
         GDI.Error.Info = CashDesk.CompanyCode.Value & " " & CashDesk.Code.Value
      End If

      DeleteAllMasters = MyReturnValue

   End Function

   ''' <summary>
   ''' Looks up the company's desk whose CashDeskType_Code is "0-CEN", the code TypeCodeIs tests
   ''' with bit 1. Exactly one such row is required: none or several log EFindCentral and return
   ''' False with p_cashDesk untouched. MyType wraps the literal in a GBString only so that
   ''' VBtoSQLEgal can produce the comparison.
   ''' </summary>
   Function FindCentral(ByVal p_companyCode As GBasic.GBString, ByRef p_cashDesk As GData.GCashDesk) As Boolean
      Dim MyDBResult As GBasic.GMDBResultSet
      Dim MyReturnValue As Boolean
      Dim MyNbrRecord As Integer
      Dim MySt As String
      Dim MyType As GBasic.GBString

      MyDBResult = Nothing
      MyReturnValue = True
      MyType = New GBasic.GBString
      MyType.Value = "0-CEN"

      MySt = "SELECT * FROM CashDesk "
      MySt = MySt & " WHERE CompanyCode" & p_companyCode.VBtoSQLEgal
      MySt = MySt & " AND CashDeskType_Code" & MyType.VBtoSQLEgal
      MyReturnValue = MDB.ExecuteQueryWithResult(MySt, MyDBResult, MyNbrRecord)

      If MyReturnValue Then
         If MyNbrRecord <> 1 Then
            GDI.Error.Init(MMessage, 11, Error_Renamed.EFindCentral, GBasic.GDeclaration.EErrorLevel.EInfo, "GMCashDesk", "FindCentral", p_companyCode.Value & " " & MyType.Value)
            MyReturnValue = False
         Else
            InitCashDesk(MyDBResult, p_cashDesk)
         End If
         MyDBResult.Close()
      End If

      FindCentral = MyReturnValue
   End Function

   ''' <summary>
   ''' Reads one CashDesk row by company and code into the caller's object through InitCashDesk,
   ''' which calls methods on its properties, so CashDesk must already be an instance. A count other
   ''' than one logs EFindCashDesk and returns False without filling it.
   ''' </summary>
   Function FindCashDesk(ByVal CompanyCode As GBasic.GBString, ByVal Code As GBasic.GBString, ByRef CashDesk As GCashDesk) As Boolean
      '    VB6.3 METHOD (DM)
      Dim MyDBResult As GBasic.GMDBResultSet
      Dim MyReturnValue As Boolean
      Dim MyNbrRecord As Integer
      Dim MySt As String

      MyDBResult = Nothing
      MyReturnValue = True

      MySt = " SELECT * FROM CashDesk"
      MySt = MySt & " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal
      MySt = MySt & " AND Code" & Code.VBtoSQLEgal
      MyReturnValue = MDB.ExecuteQueryWithResult(MySt, MyDBResult, MyNbrRecord)

      If MyReturnValue = True Then
         If MyNbrRecord <> 1 Then
            GDI.Error.Init(MMessage, 11, Error_Renamed.EFindCashDesk, GBasic.GDeclaration.EErrorLevel.EInfo, "GMCashDesk", "FindCashDesk", CompanyCode.Value & " " & Code.Value)
            MyReturnValue = False
         Else
            InitCashDesk(MyDBResult, CashDesk)
         End If
      End If
      If MyDBResult IsNot Nothing Then
         MyDBResult.Close()
      End If

      FindCashDesk = MyReturnValue

   End Function

   ''' <summary>
   ''' Starts an iteration over all desks of a company: any cursor left by an earlier iteration is
   ''' closed first, then the new result set is kept in MyCashDesks and its first row is copied into
   ''' CashDesk. Callers continue with FindNextCashDesk until it returns False. No ORDER BY is
   ''' added, so rows come in the order the database returns them.
   ''' </summary>
   Function FindFirstCashDesk(ByVal CompanyCode As GBasic.GBString, ByRef CashDesk As GCashDesk) As Boolean
      '   find all cashdesks of a company
      Dim MyReturnValue As Boolean
      Dim MyNbrRecord As Integer
      Dim MySt As String

      MyReturnValue = True

      MySt = " SELECT * FROM CashDesk"
      MySt = MySt & " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal
      If Not MyCashDesks Is Nothing Then MyCashDesks.Close() : MyCashDesks = Nothing
      MyReturnValue = MDB.ExecuteQueryWithResult(MySt, MyCashDesks, MyNbrRecord)

      ' The test MyNbrRecord > 0 is what keeps InitCashDesk from reading an empty set; with no
      ' rows or a failed query, EFindFirstCashDesk is logged, the cursor is dropped and False is
      ' returned.
      If MyReturnValue = True And Not MyCashDesks Is Nothing And MyNbrRecord > 0 Then
         InitCashDesk(MyCashDesks, CashDesk)
      Else
         GDI.Error.Init(MMessage, 11, Error_Renamed.EFindFirstCashDesk, GBasic.GDeclaration.EErrorLevel.EInfo, "GMCashDesk", "FindFirstCashDesk", CompanyCode.Value)
         If Not MyCashDesks Is Nothing Then MyCashDesks.Close() : MyCashDesks = Nothing
         MyReturnValue = False
      End If

      FindFirstCashDesk = MyReturnValue

   End Function

   ''' <summary>
   ''' Advances the cursor opened by FindFirstCashDesk. The current row has already been handed out,
   ''' so it moves first and only then copies the new row; reaching the end closes and clears
   ''' MyCashDesks, and later calls return False until FindFirstCashDesk runs again. Example: a
   ''' company with two desks gives True from FindFirst (desk 1), True from the first FindNext (desk
   ''' 2), then False.
   ''' </summary>
   Function FindNextCashDesk(ByRef CashDesk As GCashDesk) As Boolean
      '    VB6.3 METHOD (DM)
      Dim MyReturnValue As Boolean

      MyReturnValue = False

      If MyCashDesks IsNot Nothing Then
         If MyCashDesks.EOF = False Then
            MyCashDesks.MoveNext()
            If MyCashDesks.EOF = False Then
               InitCashDesk(MyCashDesks, CashDesk)
               MyReturnValue = True
            Else
               MyCashDesks.Close() : MyCashDesks = Nothing
            End If
         End If
      End If

      FindNextCashDesk = MyReturnValue

   End Function

   ''' <summary>
   ''' Searches all companies for the desk holding this lock key; the plain string goes through the
   ''' shared GBString.VBtoSQLEgal helper. A key found on no desk or on more than one logs
   ''' EFindCashDeskWithLockKey with the key as info and returns False, so a duplicated key makes
   ''' both desks unreachable through this method.
   ''' </summary>
   Function FindCashDeskWithLockKey(ByVal lockKey As String, ByRef CashDesk As GCashDesk) As Boolean
      '    VB6.3 METHOD (DM)
      Dim MyDBResult As GBasic.GMDBResultSet
      Dim MyReturnValue As Boolean
      Dim MyNbrRecord As Integer
      Dim MySt As String

      MyDBResult = Nothing
      MyReturnValue = True

      MySt = " SELECT * FROM CashDesk"
      MySt = MySt & " WHERE LockKey" & GBasic.GBString.VBtoSQLEgal(lockKey)
      MyReturnValue = MDB.ExecuteQueryWithResult(MySt, MyDBResult, MyNbrRecord)

      If MyReturnValue = True Then
         If MyNbrRecord <> 1 Then
            GDI.Error.Init(MMessage, 11, Error_Renamed.EFindCashDeskWithLockKey, GBasic.GDeclaration.EErrorLevel.EInfo, "GMCashDesk", "FindCashDeskWithLockKey", lockKey)
            MyReturnValue = False
         Else
            InitCashDesk(MyDBResult, CashDesk)
         End If
      End If
      If MyDBResult IsNot Nothing Then
         MyDBResult.Close()
      End If

      FindCashDeskWithLockKey = MyReturnValue

   End Function

   ''' <summary>
   ''' Find all the cashdesks linked together which ExternalRef is like given ExternalRef parameter
   ''' </summary>
   ''' <param name="ExternalRef">External reference</param>
   ''' <returns>Returns a found collection of cashdesks or nothing in case of non linked cashdesks</returns>
   Function FindCashDeskByExternalRef(ByVal ExternalRef As GBasic.GBString) As GBasic.GGenericCollection(Of GData.GCashDesk)
      ' Returns Nothing only when the query fails; a query that finds no desk returns an empty
      ' collection, so callers can tell an error from no match. Each row gets its own GCashDesk
      ' filled by InitCashDesk, in database order, across all companies, and the result set is
      ' closed before returning.
      Dim MyDBResult As GBasic.GMDBResultSet
      Dim MyReturnValue As Boolean
      Dim MyNbrRecord As Integer
      Dim MySt As String
      Dim CashDesks As GBasic.GGenericCollection(Of GData.GCashDesk)

      'Init
      MyDBResult = Nothing
      CashDesks = Nothing
      MyReturnValue = True

      ' Retrieve all the cashdesks with the given ExternalRef
      MySt = " SELECT * FROM CashDesk"
      MySt = MySt & " WHERE ExternalRef" & ExternalRef.VBtoSQLEgal()
      MyReturnValue = MDB.ExecuteQueryWithResult(MySt, MyDBResult, MyNbrRecord)

      If MyReturnValue = True Then
         ' Create a new collection to fill it in with data of the database
         CashDesks = New GBasic.GGenericCollection(Of GData.GCashDesk)

         While (MyDBResult.EOF = False)
            Dim Cash As New GData.GCashDesk
            ' Initialize one cashdesk at the time and add it to the collection
            InitCashDesk(MyDBResult, Cash)
            CashDesks.Add(Cash)
            MyDBResult.MoveNext()
         End While
      End If

      If MyDBResult IsNot Nothing Then
         MyDBResult.Close()
         MyDBResult = Nothing
      End If

      Return CashDesks

   End Function

   ''' <summary>
   ''' Copies the current row of a CashDesk result set into the given object without moving the
   ''' cursor; callers step the set themselves. Every column read here must be present in the query,
   ''' which is why its callers select CashDesk with * or CD.*. Most properties are filled through
   ''' their own SQLToVB, the language and display-mode columns are converted with CInt and
   ''' assigned, and KeepPermissionData gets CBool on its Value.
   ''' </summary>
   Private Sub InitCashDesk(ByVal MyResult As GBasic.GMDBResultSet, ByRef CashDesk As GCashDesk)
      '    VB6.3 METHOD (DC)
      ' Cashdesk
      CashDesk.CompanyCode.SQLToVB(MyResult.get_rdoColumns("CompanyCode").Value)
      CashDesk.Code.SQLToVB(MyResult.get_rdoColumns("Code").Value)
      CashDesk.Label.SQLToVB(MyResult.get_rdoColumns("Label").Value)
      CashDesk.InsertDate.SQLToVB(MyResult.get_rdoColumns("InsertDate").Value)
      CashDesk.UpdateDate.SQLToVB(MyResult.get_rdoColumns("UpdateDate").Value)
      CashDesk.Sale.SQLToVB(MyResult.get_rdoColumns("Sale").Value, MDB.BaseType)
      CashDesk.TicketMachine.SQLToVB(MyResult.get_rdoColumns("TicketMachine").Value, MDB.BaseType)
      CashDesk.lockKey.SQLToVB(MyResult.get_rdoColumns("LockKey").Value)
      CashDesk.Calendar_CompanyCode.SQLToVB(MyResult.get_rdoColumns("Calendar_CompanyCode").Value)
      CashDesk.Calendar_Type.SQLToVB(MyResult.get_rdoColumns("Calendar_Type").Value)
      CashDesk.Calendar_Code.SQLToVB(MyResult.get_rdoColumns("Calendar_Code").Value)
      CashDesk.CashDeskModel_Code.SQLToVB(MyResult.get_rdoColumns("CashDeskModel_Code").Value)
      CashDesk.CashDeskModel_CompanyCode.SQLToVB(MyResult.get_rdoColumns("CashDeskModel_CompanyCode").Value)
      CashDesk.AutomatUserCode.SQLToVB(MyResult.get_rdoColumns("AutomatUserCode").Value)
      CashDesk.AutomatCaskDeskModelCode.SQLToVB(MyResult.get_rdoColumns("AutomatCaskDeskModelCode").Value)
      CashDesk.APaymentType_CompanyCode.SQLToVB(MyResult.get_rdoColumns("APaymentType_CompanyCode").Value)
      CashDesk.AutomatPaymentType.SQLToVB(MyResult.get_rdoColumns("AutomatPaymentType").Value)
      CashDesk.ACashPaymentType_CompanyCode.SQLToVB(MyResult.get_rdoColumns("ACashPaymentType_CompanyCode").Value)
      CashDesk.AutomatCashPaymentType.SQLToVB(MyResult.get_rdoColumns("AutomatCashPaymentType").Value)
      CashDesk.AutomatStopCashDeskHour.SQLToVB(MyResult.get_rdoColumns("AutomatStopCashDeskHour").Value)
      CashDesk.AutomatChangeValidityHour.SQLToVB(MyResult.get_rdoColumns("AutomatChangeValidityHour").Value)
      CashDesk.AutomatSendTransactionsHour.SQLToVB(MyResult.get_rdoColumns("AutomatSendTransactionsHour").Value)
      CashDesk.AutomatMaxAmountPayment.SQLToVB(MyResult.get_rdoColumns("AutomatMaxAmountPayment").Value)
      ' CInt here mirrors the CStr used by AddNewCashDesk and UpdateCashDesk, so these six columns
      ' round-trip as plain integers.
      CashDesk.AutomatLanguage1 = CInt(MyResult.get_rdoColumns("AutomatLanguage1").Value)
      CashDesk.AutomatLanguage2 = CInt(MyResult.get_rdoColumns("AutomatLanguage2").Value)
      CashDesk.AutomatLanguage3 = CInt(MyResult.get_rdoColumns("AutomatLanguage3").Value)
      CashDesk.AutomatLanguage4 = CInt(MyResult.get_rdoColumns("AutomatLanguage4").Value)
      CashDesk.AutomatLanguage5 = CInt(MyResult.get_rdoColumns("AutomatLanguage5").Value)
      CashDesk.AutomatLanguage6 = CInt(MyResult.get_rdoColumns("AutomatLanguage6").Value)
      CashDesk.AutomatType.SQLToVB(MyResult.get_rdoColumns("AutomatType").Value)
      CashDesk.AutomatReceiptRequired.SQLToVB(MyResult.get_rdoColumns("AutomatReceiptRequired").Value, MDB.BaseType)
      CashDesk.AutomatForceDeposit.SQLToVB(MyResult.get_rdoColumns("AutomatForceDeposit").Value, MDB.BaseType)
      ' The stored integer is cast back to EAutomatDisplayMode, the reverse of the CInt applied
      ' when writing.
      CashDesk.AutomatDisplayMode = CType(CInt(MyResult.get_rdoColumns("AutomatDisplayMode").Value), GDeclaration.EAutomatDisplayMode)
      CashDesk.AutomatRestartHour.SQLToVB(MyResult.get_rdoColumns("AutomatRestartHour").Value)
      CashDesk.AutomatDisplayTermAmount.SQLToVB(MyResult.get_rdoColumns("AutomatDisplayTermAmount").Value, MDB.BaseType)
      CashDesk.AutomatSendOnDisk.SQLToVB(MyResult.get_rdoColumns("AutomatSendOnDisk").Value, MDB.BaseType)
      CashDesk.AutomatStartHour.SQLToVB(MyResult.get_rdoColumns("AutomatStartHour").Value)
      CashDesk.AReloadPGroup_CompanyCode.SQLToVB(MyResult.get_rdoColumns("AReloadPGroup_CompanyCode").Value)
      CashDesk.AutomatReloadPriceGroupCode.SQLToVB(MyResult.get_rdoColumns("AutomatReloadPriceGroupCode").Value)
      CashDesk.AExtensionPGroup_CompanyCode.SQLToVB(MyResult.get_rdoColumns("AExtensionPGroup_CompanyCode").Value)
      CashDesk.AutomatExtensionPriceGroupCode.SQLToVB(MyResult.get_rdoColumns("AutomatExtensionPriceGroupCode").Value)
      CashDesk.CashDeskType_Code.SQLToVB(MyResult.get_rdoColumns("CashDeskType_Code").Value)
      ' The Order property is stored in the COrder column, also the column OrderCashDeskIsOk
      ' counts.
      CashDesk.Order.SQLToVB(MyResult.get_rdoColumns("COrder").Value, MDB.BaseType)
      CashDesk.KeepPermissionData.Value = CBool(MyResult.get_rdoColumns("KeepPermissionData").Value)
      CashDesk.ExternalRef.SQLToVB(MyResult.get_rdoColumns("ExternalRef").Value)
      CashDesk.NetworkPath.SQLToVB(MyResult.get_rdoColumns("NetworkPath").Value)
      CashDesk.SiteProfileCode.SQLToVB(MyResult.get_rdoColumns("SiteProfileCode").Value)
      CashDesk.AReloadEnabled.SQLToVB(MyResult.get_rdoColumns("AReloadEnabled").Value)
      CashDesk.AExtensionEnabled.SQLToVB(MyResult.get_rdoColumns("AExtensionEnabled").Value)
      CashDesk.APayLaterEnabled.SQLToVB(MyResult.get_rdoColumns("APayLaterEnabled").Value)
      CashDesk.APayLaterFilter_CompanyCode.SQLToVB(MyResult.get_rdoColumns("APayLaterFilter_CompanyCode").Value)
      CashDesk.APayLaterFilter_GroupType.SQLToVB(MyResult.get_rdoColumns("APayLaterFilter_GroupType").Value)
      CashDesk.APayLaterFilter_Code.SQLToVB(MyResult.get_rdoColumns("APayLaterFilter_Code").Value)
      ' These three are assigned from GBBoolean.ConvertFromSQL rather than filled in place, the
      ' counterpart of the shared GBBoolean.VBtoSQL used on write.
      CashDesk.AutoReceiveInventory = GBasic.GBBoolean.ConvertFromSQL(MyResult.get_rdoColumns("AutoReceiveInventory").Value)
      CashDesk.AutoSendShift = GBasic.GBBoolean.ConvertFromSQL(MyResult.get_rdoColumns("AutoSendShift").Value)
      CashDesk.UseFtp = GBasic.GBBoolean.ConvertFromSQL(MyResult.get_rdoColumns("UseFtp").Value)
   End Sub

   ' Cashdesk Model
   Function AddNewCashDeskModel(ByVal CashDeskModel As GCashDeskModel, ByVal GCommit As Boolean) As Boolean
      '    VB6.3 METHOD (DM)
      Dim MySt As String
      ' Inserts one CashDeskModel row; as with the desk insert, values line up with the column
      ' list by position, and both date columns receive the same current time. SortOrder is
      ' written as its raw number through CStr, so a new model keeps whatever SortOrder the object
      ' holds until UpdateCashDeskModelSortOrder renumbers its company.
      Dim MyDate As New GBasic.GBDate
      Dim MyReturnValue As Boolean

      MyReturnValue = True
      MyDate.Value = Now

      MySt = " INSERT INTO CashDeskModel (CompanyCode,Code,Label,Password,Valid,InsertDate,UpdateDate,"
      MySt = MySt & "Calendar_CompanyCode,Calendar_Code,Calendar_Type,Account_CompanyCode,Account_Code,Geographic,LockContractCustomer,ExternalRef,SortOrder) "
      MySt = MySt & " VALUES (" & CashDeskModel.CompanyCode.VBtoSQL
      MySt = MySt & "," & CashDeskModel.Code.VBtoSQL
      MySt = MySt & "," & CashDeskModel.Label.VBtoSQL
      MySt = MySt & "," & CashDeskModel.Password.VBtoSQL
      MySt = MySt & "," & CashDeskModel.Valid.VBtoSQL(MDB.BaseType)
      MySt = MySt & "," & MyDate.DateTimeVBtoSQL(MDB.BaseType)
      MySt = MySt & "," & MyDate.DateTimeVBtoSQL(MDB.BaseType)
      MySt = MySt & "," & CashDeskModel.Calendar_CompanyCode.VBtoSQL
      MySt = MySt & "," & CashDeskModel.Calendar_Code.VBtoSQL
      MySt = MySt & "," & CashDeskModel.Calendar_Type.VBtoSQL
      MySt = MySt & "," & CashDeskModel.Account_CompanyCode.VBtoSQL
      MySt = MySt & "," & CashDeskModel.Account_Code.VBtoSQL
      MySt = MySt & "," & CashDeskModel.Geographic.VBtoSQL(MDB.BaseType)
      MySt = MySt & "," & CashDeskModel.LockContractCustomer.VBtoSQL(MDB.BaseType)
      MySt = MySt & "," & CashDeskModel.ExternalRef.VBtoSQL
      MySt = MySt & "," & CStr(CashDeskModel.SortOrder)
      MySt = MySt & ")"

      If GCommit = True Then
         MyReturnValue = MDB.BeginTransaction
      End If
      If MyReturnValue = True Then
         MyReturnValue = MDB.ExecuteQuery(MySt)
      End If
      If GCommit = True Then
         MDB.EndTransaction(MyReturnValue)
      End If
      If MyReturnValue = False Then
         GDI.Error.Class = "GMCashDesk"
         GDI.Error.Method = "AddNewCashDeskModel"
         GDI.Error.Info = CashDeskModel.CompanyCode.Value & " " & CashDeskModel.Code.Value
      End If

      AddNewCashDeskModel = MyReturnValue

   End Function

   ''' <summary>
   ''' Rewrites the editable columns of one model found by CompanyCode and Code, stamps UpdateDate
   ''' with now and leaves the keys and InsertDate alone. SortOrder is written from the object as
   ''' well, so an update made with an object read before a renumbering puts its older SortOrder
   ''' back.
   ''' </summary>
   Function UpdateCashDeskModel(ByVal CashDeskModel As GCashDeskModel, ByVal GCommit As Boolean) As Boolean
      '    VB6.3 METHOD (DM)
      Dim MySt As String
      Dim MyDate As New GBasic.GBDate
      Dim MyReturnValue As Boolean

      MyReturnValue = True
      MyDate.Value = Now

      MySt = " UPDATE CashDeskModel SET "
      MySt = MySt & " Label = " & CashDeskModel.Label.VBtoSQL
      MySt = MySt & ", UpdateDate = " & MyDate.DateTimeVBtoSQL(MDB.BaseType)
      MySt = MySt & ", Password = " & CashDeskModel.Password.VBtoSQL
      MySt = MySt & ", Valid = " & CashDeskModel.Valid.VBtoSQL(MDB.BaseType)
      MySt = MySt & ", Calendar_CompanyCode = " & CashDeskModel.Calendar_CompanyCode.VBtoSQL
      MySt = MySt & ", Calendar_Code = " & CashDeskModel.Calendar_Code.VBtoSQL
      MySt = MySt & ", Calendar_Type = " & CashDeskModel.Calendar_Type.VBtoSQL
      MySt = MySt & ", Account_CompanyCode = " & CashDeskModel.Account_CompanyCode.VBtoSQL
      MySt = MySt & ", Account_Code= " & CashDeskModel.Account_Code.VBtoSQL
      MySt = MySt & ", Geographic= " & CashDeskModel.Geographic.VBtoSQL(MDB.BaseType)
      MySt = MySt & ", LockContractCustomer= " & CashDeskModel.LockContractCustomer.VBtoSQL(MDB.BaseType)
      MySt = MySt & ",ExternalRef=" & CashDeskModel.ExternalRef.VBtoSQL
      MySt = MySt & ",SortOrder=" & CStr(CashDeskModel.SortOrder)
      MySt = MySt & " WHERE CompanyCode" & CashDeskModel.CompanyCode.VBtoSQLEgal
      MySt = MySt & " AND Code" & CashDeskModel.Code.VBtoSQLEgal
      If GCommit = True Then
         MyReturnValue = MDB.BeginTransaction
      End If
      If MyReturnValue = True Then
         MyReturnValue = MDB.ExecuteQuery(MySt)
      End If
      If GCommit = True Then
         MDB.EndTransaction(MyReturnValue)
      End If
      If MyReturnValue = False Then
         GDI.Error.Class = "GMCashDesk"
         GDI.Error.Method = "UpdateCashDeskModel"
         GDI.Error.Info = CashDeskModel.CompanyCode.Value & " " & CashDeskModel.Code.Value
      End If

      UpdateCashDeskModel = MyReturnValue

   End Function
   ''' <summary>
   '''  Update the given CashDeskModel collection
   ''' </summary>
   ''' <param name="CashDeskModels">Collection of CashDeskModels to update</param>
   ''' <param name="GCommit">Is transaction already in progress ?</param>
   Public Function UpdateCashDeskModelSortOrder(ByVal CashDeskModels As List(Of GData.GCashDeskModel), ByVal GCommit As Boolean) As Boolean
      ' Renumbers models in list order: ResetCompaniesSortOrder zeroes every model of the listed
      ' companies, each listed model then gets 1, 2, 3 and so on, and the models of the last
      ' listed company still at 0 get the next number. Example: a list of three models numbers
      ' them 1 to 3, i ends at 4, and every unlisted model of that company gets SortOrder 4. With
      ' GCommit True all of it shares one transaction.
      Dim MySt As String
      Dim MyReturnValue As Boolean = True

      ' i is the next number to hand out; after the loop it is one past the last listed model, the
      ' value the trailing update gives to models left at 0.
      Dim i As Long = 1
      Dim companyCode As New GBasic.GBString

      ' SortOrder is first set to 0 on every model of the companies in the list, in the same
      ' transaction as the renumbering below.
      If MyReturnValue = True Then
         If GCommit = True Then
            MyReturnValue = MDB.BeginTransaction
         End If
         If MyReturnValue = True Then
            ' The Select passes one CompanyCode per model, repeats included, to
            ' ResetCompaniesSortOrder.
            MyReturnValue = ResetCompaniesSortOrder("CashDeskModel", CashDeskModels.Select(Function(Model) Model.CompanyCode))
         End If
         For Each cdm As GCashDeskModel In CashDeskModels
            MySt = "UPDATE CashDeskModel SET"
            MySt = MySt & " SortOrder=" & CStr(i)
            MySt = MySt & " WHERE CompanyCode" & cdm.CompanyCode.VBtoSQLEgal
            MySt = MySt & " AND Code" & cdm.Code.VBtoSQLEgal

            If MyReturnValue = True Then
               MyReturnValue = MDB.ExecuteQuery(MySt)
            End If

            ' Overwritten on every pass, so after the loop companyCode holds the company of the
            ' last model in the list, and the trailing update below touches only that company.
            companyCode.Value = cdm.CompanyCode.Value

            i = i + 1

            ' If ResetCompaniesSortOrder failed, no update runs and this branch fires on the first
            ' pass, so the error info names the first model even though the reset was the step
            ' that failed.
            If MyReturnValue = False Then
               GDI.Error.Class = "GMCashDesk"
               GDI.Error.Method = "UpdateCashDeskModelSortOrder"
               GDI.Error.Info = cdm.CompanyCode.Value & " " & cdm.Code.Value
               Exit For
            End If
         Next

         ' Re-order CashDeskModels with no defined order (probably cashdeskmodels that have been created before solving ticket 2119)
         If MyReturnValue = True Then
            MySt = "UPDATE CashDeskModel SET"
            MySt = MySt & " SortOrder=" & CStr(i)
            MySt = MySt & " WHERE CompanyCode" & companyCode.VBtoSQLEgal
            MySt = MySt & " AND SortOrder=0"

            ' Every model still at 0 after the reset and renumbering receives the same value i, so
            ' this step puts them after the listed models without ordering them among themselves.
            MyReturnValue = MDB.ExecuteQuery(MySt)

            If MyReturnValue = False Then
               GDI.Error.Class = "GMCashDesk"
               GDI.Error.Method = "UpdateCashDeskModelSortOrder"
               GDI.Error.Info = companyCode.Value
            End If
         End If

         ' A single EndTransaction covers the reset, the renumbering and the trailing update, and
         ' it receives False if any of them failed.
         If GCommit = True Then
            MDB.EndTransaction(MyReturnValue)
         End If
      Else
         MyReturnValue = False
      End If

      Return MyReturnValue
   End Function

   ''' <summary>
   ''' Removes a model and its link rows, children first: sale profiles pointing at it, group links,
   ''' price-group links, contract-customer links, company links, then the CashDeskModel row itself.
   ''' Each statement is built and run only while everything before it succeeded, so one failure
   ''' skips the rest and False goes to EndTransaction and the error info. CashDeskModelPaper rows
   ''' are handled by DeleteAllLink and UnlinkCashDeskModelPaper, not by this list.
   ''' </summary>
   Function DeleteCashDeskModel(ByVal CashDeskModel As GCashDeskModel, ByVal GCommit As Boolean) As Boolean
      '    VB6.3 METHOD (DM)
      Dim MySt As String = ""
      Dim MyReturnValue As Boolean

      MyReturnValue = True

      If GCommit = True Then
         MyReturnValue = MDB.BeginTransaction
      End If

      If MyReturnValue = True Then
         ' Sale-profile rows refer to models through CashDeskModel_CompanyCode and
         ' CashDeskModel_Code, so deleting a model removes it from the profile list of every desk
         ' that used it.
         MySt = "DELETE FROM CashDeskSaleProfile"
         MySt = MySt & " WHERE CashDeskModel_CompanyCode" & CashDeskModel.CompanyCode.VBtoSQLEgal
         MySt = MySt & " AND CashDeskModel_Code" & CashDeskModel.Code.VBtoSQLEgal
      End If
      If MyReturnValue = True Then
         MyReturnValue = MDB.ExecuteQuery(MySt)
      End If

      If MyReturnValue = True Then
         MySt = "DELETE FROM CashDeskModelGroup"
         MySt = MySt & " WHERE CashDeskModel_CompanyCode" & CashDeskModel.CompanyCode.VBtoSQLEgal
         MySt = MySt & " AND CashDeskModel_Code" & CashDeskModel.Code.VBtoSQLEgal
      End If
      If MyReturnValue = True Then
         MyReturnValue = MDB.ExecuteQuery(MySt)
      End If

      If MyReturnValue = True Then
         MySt = "DELETE FROM CashDeskModelPriceGroup "
         MySt = MySt & " WHERE CashDeskModel_CompanyCode " & CashDeskModel.CompanyCode.VBtoSQLEgal
         MySt = MySt & " AND CashDeskModel_Code " & CashDeskModel.Code.VBtoSQLEgal
      End If
      If MyReturnValue = True Then MyReturnValue = MDB.ExecuteQuery(MySt)

      If MyReturnValue = True Then
         MySt = "DELETE FROM CashDeskModelContractCustomer"
         MySt = MySt & " WHERE CashDeskModel_CompanyCode" & CashDeskModel.CompanyCode.VBtoSQLEgal
         MySt = MySt & " AND CashDeskModel_Code" & CashDeskModel.Code.VBtoSQLEgal
      End If
      If MyReturnValue = True Then
         MyReturnValue = MDB.ExecuteQuery(MySt)
      End If

      If MyReturnValue = True Then
         MySt = " DELETE FROM CashDeskModelCompany"
         MySt = MySt & " WHERE CashDeskModel_CompanyCode" & CashDeskModel.CompanyCode.VBtoSQLEgal
         MySt = MySt & " AND CashDeskModel_Code" & CashDeskModel.Code.VBtoSQLEgal
      End If
      If MyReturnValue = True Then
         MyReturnValue = MDB.ExecuteQuery(MySt)
      End If

      If MyReturnValue = True Then
         MySt = " DELETE FROM CashDeskModel "
         MySt = MySt & " WHERE CompanyCode" & CashDeskModel.CompanyCode.VBtoSQLEgal
         MySt = MySt & " AND Code" & CashDeskModel.Code.VBtoSQLEgal
      End If
      If MyReturnValue = True Then
         MyReturnValue = MDB.ExecuteQuery(MySt)
      End If

      If GCommit = True Then
         MDB.EndTransaction(MyReturnValue)
      End If
      If MyReturnValue = False Then
         GDI.Error.Class = "GMCashDesk"
         GDI.Error.Method = "DeleteCashDeskModel"
         GDI.Error.Info = CashDeskModel.CompanyCode.Value & " " & CashDeskModel.Code.Value
      End If

      DeleteCashDeskModel = MyReturnValue

   End Function

   ''' <summary>
   ''' Reset all sortOrder field in cashDesk Model table
   ''' </summary>
   ''' <param name="GCommit">Is transaction already in progress</param>
   ''' <returns>Returns true or false if an error occured</returns>
   Public Function ResetCashDeskModelSortOrder(ByVal GCommit As Boolean) As Boolean
      ' Sets SortOrder to 0 on every CashDeskModel row of every company, since the statement has
      ' no WHERE clause; UpdateCashDeskModelSortOrder uses the per-company ResetCompaniesSortOrder
      ' instead. The error info is left empty because there is no key to report.
      Dim MySt As String
      Dim MyReturnValue As Boolean = True

      MySt = "UPDATE CashDeskModel SET"
      MySt = MySt & " SortOrder=0"

      If GCommit = True Then
         MyReturnValue = MDB.BeginTransaction
      End If

      If MyReturnValue = True Then
         MyReturnValue = MDB.ExecuteQuery(MySt)
      End If

      If GCommit = True Then
         MDB.EndTransaction(MyReturnValue)
      End If
      If MyReturnValue = False Then
         GDI.Error.Class = "GMCashDesk"
         GDI.Error.Method = "ResetCashDeskModelSortOrder"
         GDI.Error.Info = String.Empty
      End If

      Return MyReturnValue
   End Function

   ''' <summary>
   ''' Cursor counterpart of FindFirstCashDesk for models: it closes any earlier model cursor, opens
   ''' a new one for the company and copies the first row. Unlike the desk version it names the
   ''' sixteen columns InitCashDeskModel reads and appends GDI.OrderByClause for the sale-profile
   ''' data type, so the sequence follows that clause. No rows or a failed query log
   ''' EFindFirstCashDeskModel, drop the cursor and return False.
   ''' </summary>
   Function FindFirstCashDeskModel(ByVal CompanyCode As GBasic.GBString, ByRef CashDeskModel As GCashDeskModel) As Boolean
      '   DC
      Dim MyReturnValue As Boolean
      Dim MyNbrRecord As Integer
      Dim MySt As String

      MyReturnValue = True

      MySt = " SELECT CompanyCode,Code,Label,Password,Valid,InsertDate,UpdateDate,"
      MySt = MySt & "Calendar_CompanyCode,Calendar_Code,Calendar_Type,Account_CompanyCode,"
      MySt = MySt & "Account_Code,Geographic,LockContractCustomer,ExternalRef,SortOrder"
      MySt = MySt & " FROM CashDeskModel "
      MySt = MySt & " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal
      MySt = MySt & GDI.OrderByClause(CompanyCode, GDeclaration.EDataType.EDTSaleProfile)
      If Not MyCashDeskModels Is Nothing Then MyCashDeskModels.Close() : MyCashDeskModels = Nothing
      MyReturnValue = MDB.ExecuteQueryWithResult(MySt, MyCashDeskModels, MyNbrRecord)

      If MyReturnValue = True And Not MyCashDeskModels Is Nothing And MyNbrRecord > 0 Then
         InitCashDeskModel(MyCashDeskModels, CashDeskModel)
      Else
         GDI.Error.Init(MMessage, 11, Error_Renamed.EFindFirstCashDeskModel, GBasic.GDeclaration.EErrorLevel.EInfo, "GMCashDesk", "FindFirstCashDeskModel", CompanyCode.Value)
         If Not MyCashDeskModels Is Nothing Then MyCashDeskModels.Close() : MyCashDeskModels = Nothing
         MyReturnValue = False
      End If

      FindFirstCashDeskModel = MyReturnValue

   End Function

   ''' <summary>
   ''' Same stepping rule as FindNextCashDesk, over MyCashDeskModels: move, then read, and close the
   ''' cursor once the end is reached. A second FindFirstCashDeskModel restarts this iteration
   ''' without affecting one running over desks.
   ''' </summary>
   Function FindNextCashDeskModel(ByRef CashDeskModel As GCashDeskModel) As Boolean
      '    VB6.3 METHOD (DM)
      Dim MyReturnValue As Boolean

      MyReturnValue = False

      If MyCashDeskModels IsNot Nothing Then
         If MyCashDeskModels.EOF = False Then
            MyCashDeskModels.MoveNext()
            If MyCashDeskModels.EOF = False Then
               InitCashDeskModel(MyCashDeskModels, CashDeskModel)
               MyReturnValue = True
            Else
               MyCashDeskModels.Close() : MyCashDeskModels = Nothing
            End If
         End If
      End If

      FindNextCashDeskModel = MyReturnValue

   End Function

   ''' <summary>
   ''' Appends every model of the company to the caller's list, in OrderByClause order, and returns
   ''' whether the query ran. The list must already exist and is not cleared, so repeated calls
   ''' accumulate entries. The Finally block closes the result set even when reading a row throws.
   ''' </summary>
   Function FindAllCashDeskModel(ByVal CompanyCode As GBasic.GBString, ByRef CashDeskModels As List(Of GCashDeskModel)) As Boolean
      Dim MySt As String
      Dim MyDBResult As GBasic.GMDBResultSet = Nothing
      Dim MyReturnValue As Boolean
      Dim MyNbrRecord As Integer
      Dim CashDeskModel As New GCashDeskModel()

      Try
         MySt = " SELECT CompanyCode,Code,Label,Password,Valid,InsertDate,UpdateDate,"
         MySt = MySt & "Calendar_CompanyCode,Calendar_Code,Calendar_Type,Account_CompanyCode,"
         MySt = MySt & "Account_Code,Geographic,LockContractCustomer,ExternalRef,SortOrder"
         MySt = MySt & " FROM CashDeskModel "
         MySt = MySt & " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal
         MySt = MySt & GDI.OrderByClause(CompanyCode, GDeclaration.EDataType.EDTSaleProfile)
         MyReturnValue = MDB.ExecuteQueryWithResult(MySt, MyDBResult, MyNbrRecord)

         If MyReturnValue Then
            While MyDBResult.EOF = False
               InitCashDeskModel(MyDBResult, CashDeskModel)
               CashDeskModels.Add(CashDeskModel)
               ' A fresh GCashDeskModel is created after each Add, so every list entry is its own
               ' object rather than one instance refilled row after row.
               CashDeskModel = Nothing
               CashDeskModel = New GCashDeskModel
               MyDBResult.MoveNext()
            End While
         End If

         FindAllCashDeskModel = MyReturnValue

      Finally
         If Not MyDBResult Is Nothing Then
            MyDBResult.Close()
         End If
      End Try
   End Function

   ''' <summary>
   ''' Reads one model by company and code with the explicit column list InitCashDeskModel needs. A
   ''' count other than one logs EFindCashDeskModel and returns False without filling CashDeskModel.
   ''' </summary>
   Function FindCashDeskModel(ByVal CompanyCode As GBasic.GBString, ByVal Code As GBasic.GBString, ByRef CashDeskModel As GCashDeskModel) As Boolean
      '    VB6.3 METHOD (DM)
      Dim MyDBResult As GBasic.GMDBResultSet
      Dim MyReturnValue As Boolean
      Dim MyNbrRecord As Integer
      Dim MySt As String

      MyDBResult = Nothing
      MyReturnValue = True

      MySt = " SELECT CompanyCode,Code,Label,Password,Valid,InsertDate,UpdateDate,"
      MySt = MySt & "Calendar_CompanyCode,Calendar_Code,Calendar_Type,Account_CompanyCode,"
      MySt = MySt & "Account_Code,Geographic,LockContractCustomer,ExternalRef,SortOrder"
      MySt = MySt & " FROM CashDeskModel "
      MySt = MySt & " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal
      MySt = MySt & " AND Code" & Code.VBtoSQLEgal
      MyReturnValue = MDB.ExecuteQueryWithResult(MySt, MyDBResult, MyNbrRecord)

      If MyReturnValue = True Then
         If MyNbrRecord <> 1 Then
            GDI.Error.Init(MMessage, 11, Error_Renamed.EFindCashDeskModel, GBasic.GDeclaration.EErrorLevel.EInfo, "GMCashDeskModel", "FindCashDeskModel", CompanyCode.Value & " " & Code.Value)
            MyReturnValue = False
         Else
            InitCashDeskModel(MyDBResult, CashDeskModel)
         End If
      End If

      If MyDBResult IsNot Nothing Then
         MyDBResult.Close()
      End If
      FindCashDeskModel = MyReturnValue

   End Function

   ''' <summary>
   ''' Find all the cash desk models linked together which ExternalRef is like given ExternalRef
   ''' </summary>
   ''' <param name="ExternalRef">External Reference</param>
   ''' <returns>Returns a found collection of cash desk models or nothing in case of non linked cash desk models</returns>
   Function FindCashDeskModelByExternalRef(ByVal ExternalRef As GBasic.GBString) As GBasic.GGenericCollection(Of GData.GCashDeskModel)
      ' Same contract as FindCashDeskByExternalRef: Nothing when the query fails, an empty
      ' collection when no model carries that ExternalRef, and one new GCashDeskModel per row
      ' otherwise. It searches all companies and adds no ordering.
      Dim MyDBResult As GBasic.GMDBResultSet
      Dim MyReturnValue As Boolean
      Dim MyNbrRecord As Integer
      Dim MySt As String
      Dim CashDeskModels As GBasic.GGenericCollection(Of GData.GCashDeskModel)

      'Init
      MyDBResult = Nothing
      CashDeskModels = Nothing
      MyReturnValue = True

      ' Retrieve all the cashdeskmodels with the given ExternalRef
      MySt = " SELECT CompanyCode,Code,Label,Password,Valid,InsertDate,UpdateDate,"
      MySt = MySt & "Calendar_CompanyCode,Calendar_Code,Calendar_Type,Account_CompanyCode,"
      MySt = MySt & "Account_Code,Geographic,LockContractCustomer,ExternalRef,SortOrder"
      MySt = MySt & " FROM CashDeskModel "
      MySt = MySt & " WHERE ExternalRef" & ExternalRef.VBtoSQLEgal()
      MyReturnValue = MDB.ExecuteQueryWithResult(MySt, MyDBResult, MyNbrRecord)

      If MyReturnValue = True Then
         ' Create a new collection to fill it in with data of the database
         CashDeskModels = New GBasic.GGenericCollection(Of GData.GCashDeskModel)

         While (MyDBResult.EOF = False)
            Dim CashModel As New GData.GCashDeskModel
            ' Initialize one cashdesk at the time and add it to the collection
            InitCashDeskModel(MyDBResult, CashModel)
            CashDeskModels.Add(CashModel)
            MyDBResult.MoveNext()
         End While
      End If

      If MyDBResult IsNot Nothing Then
         MyDBResult.Close()
         MyDBResult = Nothing
      End If

      Return CashDeskModels

   End Function

   ''' <summary>
   ''' Fills a model from the current row without moving the cursor. It reads exactly the sixteen
   ''' columns the model queries select, so a new field has to be added to the SELECT lists of
   ''' FindFirstCashDeskModel, FindAllCashDeskModel, FindCashDeskModel and
   ''' FindCashDeskModelByExternalRef as well as here. SortOrder is converted with CLng and assigned
   ''' directly.
   ''' </summary>
   Private Sub InitCashDeskModel(ByVal MyResult As GBasic.GMDBResultSet, ByRef CashDeskModel As GCashDeskModel)
      '    VB6.3 METHOD (DC)
      CashDeskModel.CompanyCode.SQLToVB(MyResult.get_rdoColumns("CompanyCode").Value)
      CashDeskModel.Code.SQLToVB(MyResult.get_rdoColumns("Code").Value)
      CashDeskModel.Label.SQLToVB(MyResult.get_rdoColumns("Label").Value)
      CashDeskModel.Password.SQLToVB(MyResult.get_rdoColumns("Password").Value)
      CashDeskModel.Valid.SQLToVB(MyResult.get_rdoColumns("Valid").Value, MDB.BaseType)
      CashDeskModel.Calendar_CompanyCode.SQLToVB(MyResult.get_rdoColumns("Calendar_CompanyCode").Value)
      CashDeskModel.Calendar_Code.SQLToVB(MyResult.get_rdoColumns("Calendar_Code").Value)
      CashDeskModel.Calendar_Type.SQLToVB(MyResult.get_rdoColumns("Calendar_Type").Value)
      CashDeskModel.Account_CompanyCode.SQLToVB(MyResult.get_rdoColumns("Account_CompanyCode").Value)
      CashDeskModel.Account_Code.SQLToVB(MyResult.get_rdoColumns("Account_Code").Value)
      CashDeskModel.InsertDate.SQLToVB(MyResult.get_rdoColumns("InsertDate").Value)
      CashDeskModel.UpdateDate.SQLToVB(MyResult.get_rdoColumns("UpdateDate").Value)
      CashDeskModel.Geographic.SQLToVB(MyResult.get_rdoColumns("Geographic").Value, MDB.BaseType)
      CashDeskModel.LockContractCustomer.SQLToVB(MyResult.get_rdoColumns("LockContractCustomer").Value, MDB.BaseType)
      CashDeskModel.ExternalRef.SQLToVB(MyResult.get_rdoColumns("ExternalRef").Value)
      CashDeskModel.SortOrder = CLng(MyResult.get_rdoColumns("SortOrder").Value)
   End Sub

   ''' <summary>
   ''' Adds one CashDeskModelCompany row allowing the company on the model, together with its
   ''' SaleContractCustomer flag; GetPrivileges reads that flag to decide whether the company's
   ''' contract customers are loaded when the model lists none. Unlike most writers here it sets no
   ''' error info on failure. FindLinkCompany and IsLinkCompany test for the row this creates.
   ''' </summary>
   Function LinkCompany(ByVal CashDeskModel As GCashDeskModel, ByVal Company As GCompany, ByVal SaleContractCustomer As GBasic.GBBoolean, ByVal GCommit As Boolean) As Boolean
      '    VB6.3 METHOD (DM)
      Dim MySt As String
      Dim MyReturnValue As Boolean

      MyReturnValue = True

      If GCommit = True Then
         MyReturnValue = MDB.BeginTransaction
      End If

      If MyReturnValue = True Then
         MySt = "Insert Into CashDeskModelCompany (CashDeskModel_CompanyCode,CashDeskModel_Code,Company_Code,SaleContractCustomer)"
         MySt = MySt & " values (" & CashDeskModel.CompanyCode.VBtoSQL
         MySt = MySt & "," & CashDeskModel.Code.VBtoSQL
         MySt = MySt & "," & Company.Code.VBtoSQL
         MySt = MySt & "," & SaleContractCustomer.VBtoSQL(MDB.BaseType)
         MySt = MySt & ")"
         MyReturnValue = MDB.ExecuteQuery(MySt)
      End If

      If GCommit = True Then MDB.EndTransaction(MyReturnValue)

      LinkCompany = MyReturnValue

   End Function

   ''' <summary>
   ''' Removing a company from a model also removes the model's contract-customer, price-group and
   ''' group links whose company part equals that company's code, then the company link itself. The
   ''' child links go first so that no link belonging to the company survives once its company row
   ''' is gone, and each step runs only after the previous one succeeded.
   ''' </summary>
   Function UnLinkCompany(ByVal CashDeskModel As GCashDeskModel, ByVal Company As GCompany, ByVal GCommit As Boolean) As Boolean
      '    VB6.3 METHOD (DM)
      Dim MySt As String
      Dim MyReturnValue As Boolean

      MyReturnValue = True

      If GCommit = True Then
         MyReturnValue = MDB.BeginTransaction
      End If

      If MyReturnValue = True Then
         MySt = "DELETE FROM CashDeskModelContractCustomer"
         MySt = MySt & " WHERE CashDeskModel_CompanyCode" & CashDeskModel.CompanyCode.VBtoSQLEgal
         MySt = MySt & " AND CashDeskModel_Code " & CashDeskModel.Code.VBtoSQLEgal
         ' Here the company code is matched against the owning company of the linked contract
         ' customer, not against the model's own company.
         MySt = MySt & " AND ContractCustomer_CompanyCode" & Company.Code.VBtoSQLEgal
         MyReturnValue = MDB.ExecuteQuery(MySt)
      End If

      If MyReturnValue = True Then
         MySt = "DELETE FROM CashDeskModelPriceGroup"
         MySt = MySt & " WHERE CashDeskModel_CompanyCode" & CashDeskModel.CompanyCode.VBtoSQLEgal
         MySt = MySt & " AND CashDeskModel_Code" & CashDeskModel.Code.VBtoSQLEgal
         MySt = MySt & " AND PriceGroup_CompanyCode" & Company.Code.VBtoSQLEgal
         MyReturnValue = MDB.ExecuteQuery(MySt)
      End If

      If MyReturnValue = True Then
         MySt = "DELETE FROM CashDeskModelGroup"
         MySt = MySt & " WHERE CashDeskModel_CompanyCode" & CashDeskModel.CompanyCode.VBtoSQLEgal
         MySt = MySt & " AND CashDeskModel_Code " & CashDeskModel.Code.VBtoSQLEgal
         MySt = MySt & " AND Group_CompanyCode" & Company.Code.VBtoSQLEgal
         MyReturnValue = MDB.ExecuteQuery(MySt)
      End If

      If MyReturnValue = True Then
         MySt = "DELETE FROM CashDeskModelCompany"
         MySt = MySt & " WHERE CashDeskModel_CompanyCode" & CashDeskModel.CompanyCode.VBtoSQLEgal
         MySt = MySt & " AND CashDeskModel_Code" & CashDeskModel.Code.VBtoSQLEgal
         MySt = MySt & " AND Company_Code" & Company.Code.VBtoSQLEgal
         MyReturnValue = MDB.ExecuteQuery(MySt)
      End If

      If GCommit = True Then
         MDB.EndTransaction(MyReturnValue)
      End If

      UnLinkCompany = MyReturnValue

   End Function

   ''' <summary>
   ''' Clears every link of the model, in the same child-first order as UnLinkCompany but without a
   ''' company filter, and then removes its paper rows through UnlinkCashDeskModelPaper. The
   ''' CashDeskModel row itself stays in place.
   ''' </summary>
   Function DeleteAllLink(ByVal CashDeskModel As GCashDeskModel, ByVal GCommit As Boolean) As Boolean
      '    VB6.3 METHOD (DM)
      Dim MySt As String
      Dim MyReturnValue As Boolean

      MyReturnValue = True

      If GCommit = True Then
         MyReturnValue = MDB.BeginTransaction
      End If

      If MyReturnValue = True Then
         MySt = "DELETE FROM CashDeskModelContractCustomer"
         MySt = MySt & " WHERE CashDeskModel_CompanyCode" & CashDeskModel.CompanyCode.VBtoSQLEgal
         MySt = MySt & " AND CashDeskModel_Code" & CashDeskModel.Code.VBtoSQLEgal
         MyReturnValue = MDB.ExecuteQuery(MySt)
      End If

      If MyReturnValue = True Then
         MySt = "DELETE FROM CashDeskModelPriceGroup"
         MySt = MySt & " WHERE CashDeskModel_CompanyCode" & CashDeskModel.CompanyCode.VBtoSQLEgal
         MySt = MySt & " AND CashDeskModel_Code" & CashDeskModel.Code.VBtoSQLEgal
         MyReturnValue = MDB.ExecuteQuery(MySt)
      End If

      If MyReturnValue = True Then
         MySt = "DELETE FROM CashDeskModelGroup"
         MySt = MySt & " WHERE CashDeskModel_CompanyCode" & CashDeskModel.CompanyCode.VBtoSQLEgal
         MySt = MySt & " AND CashDeskModel_Code" & CashDeskModel.Code.VBtoSQLEgal
         MyReturnValue = MDB.ExecuteQuery(MySt)
      End If

      If MyReturnValue = True Then
         MySt = "DELETE FROM CashDeskModelCompany"
         MySt = MySt & " WHERE CashDeskModel_CompanyCode" & CashDeskModel.CompanyCode.VBtoSQLEgal
         MySt = MySt & " AND CashDeskModel_Code" & CashDeskModel.Code.VBtoSQLEgal
         MyReturnValue = MDB.ExecuteQuery(MySt)
      End If

      If MyReturnValue = True Then
         ' The same GCommit is handed on, so with True the paper delete opens its own
         ' BeginTransaction and EndTransaction pair while this method's transaction is still open;
         ' with False both run in the caller's transaction.
         MyReturnValue = UnlinkCashDeskModelPaper(CashDeskModel, GCommit)
      End If

      If GCommit = True Then
         MDB.EndTransaction(MyReturnValue)
      End If

      DeleteAllLink = MyReturnValue

   End Function

   ''' <summary>
   ''' Adds a CashDeskModelPriceGroup row. Once a model has at least one such row, GetPrivileges
   ''' offers only the linked price groups; with none it falls back to the price groups of each
   ''' linked company.
   ''' </summary>
   Function LinkPriceGroup(ByVal CashDeskModel As GCashDeskModel, ByVal PriceGroup As GPriceGroup, ByVal GCommit As Boolean) As Boolean
      '    VB6.3 METHOD (DM)
      Dim MySt As String
      Dim MyReturnValue As Boolean

      MyReturnValue = True

      If GCommit = True Then
         MyReturnValue = MDB.BeginTransaction
      End If

      If MyReturnValue = True Then
         MySt = "INSERT INTO CashDeskModelPriceGroup (CashDeskModel_CompanyCode,CashDeskModel_Code,PriceGroup_CompanyCode,PriceGroup_Code)"
         MySt = MySt & " VALUES (" & CashDeskModel.CompanyCode.VBtoSQL
         MySt = MySt & "," & CashDeskModel.Code.VBtoSQL
         MySt = MySt & "," & PriceGroup.CompanyCode.VBtoSQL
         MySt = MySt & "," & PriceGroup.Code.VBtoSQL
         MySt = MySt & ")"
         MyReturnValue = MDB.ExecuteQuery(MySt)
      End If

      If GCommit = True Then
         MDB.EndTransaction(MyReturnValue)
      End If

      LinkPriceGroup = MyReturnValue

   End Function

   ''' <summary>
   ''' Deletes the one link matching all four key parts; a link that does not exist is not treated
   ''' specially here, the outcome being whatever ExecuteQuery returns.
   ''' </summary>
   Function UnLinkPriceGroup(ByVal CashDeskModel As GCashDeskModel, ByVal PriceGroup As GPriceGroup, ByVal GCommit As Boolean) As Boolean
      '    VB6.3 METHOD (DM)
      Dim MySt As String
      Dim MyReturnValue As Boolean

      MyReturnValue = True

      If GCommit = True Then
         MyReturnValue = MDB.BeginTransaction
      End If

      If MyReturnValue = True Then
         MySt = "DELETE FROM CashDeskModelPriceGroup"
         MySt = MySt & " WHERE CashDeskModel_CompanyCode" & CashDeskModel.CompanyCode.VBtoSQLEgal
         MySt = MySt & " AND CashDeskModel_Code" & CashDeskModel.Code.VBtoSQLEgal
         MySt = MySt & " AND PriceGroup_CompanyCode" & PriceGroup.CompanyCode.VBtoSQLEgal
         MySt = MySt & " AND PriceGroup_Code" & PriceGroup.Code.VBtoSQLEgal
         MyReturnValue = MDB.ExecuteQuery(MySt)
      End If

      If GCommit = True Then
         MDB.EndTransaction(MyReturnValue)
      End If

      UnLinkPriceGroup = MyReturnValue

   End Function

   ''' <summary>
   ''' Adds a CashDeskModelContractCustomer row; GetPrivileges uses these rows, joined to
   ''' ContractCustomer records marked valid, instead of loading every contract customer of the
   ''' companies.
   ''' </summary>
   Function LinkContractCustomer(ByVal CashDeskModel As GCashDeskModel, ByVal ContractCustomer As GContractCustomer, ByVal GCommit As Boolean) As Boolean
      '    VB6.3 METHOD (DM)
      Dim MySt As String
      Dim MyReturnValue As Boolean

      MyReturnValue = True

      If GCommit = True Then
         MyReturnValue = MDB.BeginTransaction
      End If

      If MyReturnValue = True Then
         MySt = "INSERT INTO CashDeskModelContractCustomer (CashDeskModel_CompanyCode,CashDeskModel_Code,ContractCustomer_CompanyCode,ContractCustomer_Code)"
         MySt = MySt & " VALUES (" & CashDeskModel.CompanyCode.VBtoSQL
         MySt = MySt & "," & CashDeskModel.Code.VBtoSQL
         MySt = MySt & "," & ContractCustomer.CompanyCode.VBtoSQL
         MySt = MySt & "," & ContractCustomer.Code.VBtoSQL
         MySt = MySt & ")"
         MyReturnValue = MDB.ExecuteQuery(MySt)
      End If

      If GCommit = True Then
         MDB.EndTransaction(MyReturnValue)
      End If

      LinkContractCustomer = MyReturnValue

   End Function

   ''' <summary>
   ''' Removes the single link matching both the model key and the contract-customer key.
   ''' </summary>
   Function UnLinkContractCustomer(ByVal CashDeskModel As GCashDeskModel, ByVal ContractCustomer As GContractCustomer, ByVal GCommit As Boolean) As Boolean
      '    VB6.3 METHOD (DM)
      Dim MySt As String
      Dim MyReturnValue As Boolean

      MyReturnValue = True

      If GCommit = True Then
         MyReturnValue = MDB.BeginTransaction
      End If

      If MyReturnValue = True Then
         MySt = "DELETE FROM CashDeskModelContractCustomer"
         MySt = MySt & " WHERE CashDeskModel_CompanyCode" & CashDeskModel.CompanyCode.VBtoSQLEgal
         MySt = MySt & " AND CashDeskModel_Code" & CashDeskModel.Code.VBtoSQLEgal
         MySt = MySt & " AND ContractCustomer_CompanyCode" & ContractCustomer.CompanyCode.VBtoSQLEgal
         MySt = MySt & " AND ContractCustomer_Code" & ContractCustomer.Code.VBtoSQLEgal
         MyReturnValue = MDB.ExecuteQuery(MySt)
      End If

      If GCommit = True Then
         MDB.EndTransaction(MyReturnValue)
      End If

      UnLinkContractCustomer = MyReturnValue

   End Function

   ''' <summary>
   ''' Returns True only when exactly one CashDeskModelCompany row links the model to the company;
   ''' none or several log EFindLinkCompany at info level. Only the row count is used, not the row's
   ''' content.
   ''' </summary>
   Function FindLinkCompany(ByVal CashDeskModel As GCashDeskModel, ByVal Company As GCompany) As Boolean
      '    VB6.3 METHOD (DM)
      Dim MyDBResult As GBasic.GMDBResultSet
      Dim MyReturnValue As Boolean
      Dim MyNbrRecord As Integer
      Dim MySt As String

      MyDBResult = Nothing
      MyReturnValue = True

      MySt = " SELECT * "
      MySt = MySt & " FROM CashDeskModelCompany "
      MySt = MySt & " WHERE CashDeskModel_CompanyCode" & CashDeskModel.CompanyCode.VBtoSQLEgal
      MySt = MySt & " AND CashDeskModel_Code" & CashDeskModel.Code.VBtoSQLEgal
      MySt = MySt & " AND Company_Code" & Company.Code.VBtoSQLEgal

      MyReturnValue = MDB.ExecuteQueryWithResult(MySt, MyDBResult, MyNbrRecord)

      If MyReturnValue = True Then
         If MyNbrRecord <> 1 Then
            GDI.Error.Init(MMessage, 11, Error_Renamed.EFindLinkCompany, GBasic.GDeclaration.EErrorLevel.EInfo, "GMCashDesk", "FindLinkCompany", CashDeskModel.CompanyCode.Value & " " & CashDeskModel.Code.Value & " " & Company.Code.Value)
            MyReturnValue = False
         End If
      End If
      If MyDBResult IsNot Nothing Then
         MyDBResult.Close()
      End If

      FindLinkCompany = MyReturnValue

   End Function

   ' CashDeskModel - Paper
   Function LinkCashDeskModelPaper(ByVal CashDeskModel As GCashDeskModel, ByVal StockDate As GBasic.GBDate, ByVal StartNum As Integer, ByVal EndNum As Integer, ByVal Quantity As Integer, ByVal Paper As GPaper, ByVal GCommit As Boolean) As Boolean
      '    VB6.3 METHOD (DM)
      Dim MySt As String
      ' Records a paper stock range for a model: StockDate is written as a date only through
      ' DateVBtoSQL, the three numbers as plain text, and the row gets the InternalRef value read
      ' once before the transaction. Example: StartNum 100, EndNum 199 and Quantity 100 are stored
      ' exactly as passed. The model's CompanyCode fills CompanyCode, so the row belongs to the
      ' model's company even when Paper belongs to another.
      Dim InternalRef As Double
      Dim MyReturnValue As Boolean

      InternalRef = GBasicGBGlobal_definst.GB.InternalRef 'Auto-increment
      MyReturnValue = True

      If GCommit = True Then
         MyReturnValue = MDB.BeginTransaction
      End If

      If MyReturnValue = True Then
         MySt = "INSERT INTO CashDeskModelPaper (CompanyCode,InternalRef,StockDate,StartNum,"
         MySt = MySt & "EndNum,Quantity,CashDeskModel_Code,Paper_CompanyCode,Paper_Code)"
         MySt = MySt & " VALUES (" & CashDeskModel.CompanyCode.VBtoSQL
         MySt = MySt & "," & CStr(InternalRef)
         MySt = MySt & "," & StockDate.DateVBtoSQL(MDB.BaseType)
         MySt = MySt & "," & CStr(StartNum)
         MySt = MySt & "," & CStr(EndNum)
         MySt = MySt & "," & CStr(Quantity)
         MySt = MySt & "," & CashDeskModel.Code.VBtoSQL
         MySt = MySt & "," & Paper.CompanyCode.VBtoSQL
         MySt = MySt & "," & Paper.Code.VBtoSQL
         MySt = MySt & ")"
         MyReturnValue = MDB.ExecuteQuery(MySt)
      End If

      If GCommit = True Then
         MDB.EndTransaction(MyReturnValue)
      End If

      LinkCashDeskModelPaper = MyReturnValue

   End Function

   ''' <summary>
   ''' Deletes every paper row of the model, found by the model's CompanyCode and Code, whatever
   ''' paper those rows reference.
   ''' </summary>
   Function UnlinkCashDeskModelPaper(ByVal CashDeskModel As GCashDeskModel, ByVal GCommit As Boolean) As Boolean
      '    VB6.3 METHOD (DM)
      Dim MySt As String
      Dim MyReturnValue As Boolean

      MyReturnValue = True

      If GCommit = True Then
         MyReturnValue = MDB.BeginTransaction
      End If

      If MyReturnValue = True Then
         MySt = "DELETE FROM CashDeskModelPaper"
         MySt = MySt & " WHERE CompanyCode" & CashDeskModel.CompanyCode.VBtoSQLEgal
         MySt = MySt & " AND CashDeskModel_Code" & CashDeskModel.Code.VBtoSQLEgal
         MyReturnValue = MDB.ExecuteQuery(MySt)
      End If

      If GCommit = True Then
         MDB.EndTransaction(MyReturnValue)
      End If

      UnlinkCashDeskModelPaper = MyReturnValue

   End Function

   ''' <summary>
   ''' Opposite direction: deletes the paper's rows from every model, found by Paper_CompanyCode and
   ''' Paper_Code.
   ''' </summary>
   Function UnlinkCashDeskModelFromPaper(ByVal Paper As GPaper, ByVal GCommit As Boolean) As Boolean
      '    VB6.3 METHOD (DM)
      Dim MySt As String
      Dim MyReturnValue As Boolean

      MyReturnValue = True

      If GCommit = True Then
         MyReturnValue = MDB.BeginTransaction
      End If

      If MyReturnValue = True Then
         MySt = "DELETE FROM CashDeskModelPaper"
         MySt = MySt & " WHERE Paper_CompanyCode" & Paper.CompanyCode.VBtoSQLEgal
         MySt = MySt & " AND Paper_Code" & Paper.Code.VBtoSQLEgal
         MyReturnValue = MDB.ExecuteQuery(MySt)
      End If

      If GCommit = True Then
         MDB.EndTransaction(MyReturnValue)
      End If

      UnlinkCashDeskModelFromPaper = MyReturnValue

   End Function

   ''' <summary>
   ''' Adds a CashDeskModelGroup row with the group's three-part key. Whether any such row exists is
   ''' what switches GetPrivileges from every ticket of the companies to only the tickets of linked
   ''' groups, and it also turns on the ticket-overlap filter in LoadPriceGroup.
   ''' </summary>
   Function LinkGroup(ByVal CashDeskModel As GCashDeskModel, ByVal Group As GGroup, ByVal GCommit As Boolean) As Boolean
      '    VB6.3 METHOD (DM)
      Dim MySt As String
      Dim MyReturnValue As Boolean

      MyReturnValue = True

      If GCommit = True Then
         MyReturnValue = MDB.BeginTransaction
      End If

      If MyReturnValue = True Then
         MySt = "INSERT INTO CashDeskModelGroup (CashDeskModel_CompanyCode,CashDeskModel_Code,Group_CompanyCode,Group_Type,Group_Code)"
         MySt = MySt & " VALUES (" & CashDeskModel.CompanyCode.VBtoSQL
         MySt = MySt & "," & CashDeskModel.Code.VBtoSQL
         MySt = MySt & "," & Group.CompanyCode.VBtoSQL
         MySt = MySt & "," & Group.GroupType_Code.VBtoSQL
         MySt = MySt & "," & Group.Code.VBtoSQL
         MySt = MySt & ")"
         MyReturnValue = MDB.ExecuteQuery(MySt)
      End If

      If GCommit = True Then
         MDB.EndTransaction(MyReturnValue)
      End If

      LinkGroup = MyReturnValue

   End Function

   ''' <summary>
   ''' All three group key parts must match along with the model key; a group object carrying a
   ''' different GroupType_Code removes nothing.
   ''' </summary>
   Function UnLinkGroup(ByVal CashDeskModel As GCashDeskModel, ByVal Group As GGroup, ByVal GCommit As Boolean) As Boolean
      '    VB6.3 METHOD (DM)
      Dim MySt As String
      Dim MyReturnValue As Boolean

      MyReturnValue = True

      If GCommit = True Then
         MyReturnValue = MDB.BeginTransaction
      End If

      If MyReturnValue = True Then
         MySt = "DELETE FROM CashDeskModelGroup"
         MySt = MySt & " WHERE CashDeskModel_CompanyCode" & CashDeskModel.CompanyCode.VBtoSQLEgal
         MySt = MySt & " AND CashDeskModel_Code" & CashDeskModel.Code.VBtoSQLEgal
         MySt = MySt & " AND Group_CompanyCode" & Group.CompanyCode.VBtoSQLEgal
         MySt = MySt & " AND Group_Type" & Group.GroupType_Code.VBtoSQLEgal
         MySt = MySt & " AND Group_Code" & Group.Code.VBtoSQLEgal
         MyReturnValue = MDB.ExecuteQuery(MySt)
      End If

      If GCommit = True Then
         MDB.EndTransaction(MyReturnValue)
      End If

      UnLinkGroup = MyReturnValue

   End Function

   ''' <summary>
   ''' The return value reports only whether the count query ran; the answer goes into result, which
   ''' is True when exactly one company link exists and False for zero or several, so a count of 2
   ''' gives False. When the query fails, result keeps the value the caller gave it.
   ''' </summary>
   Function IsLinkCompany(ByVal CashDeskModel As GCashDeskModel, ByVal LCompany As GBasic.GBString, ByRef result As Boolean) As Boolean
      ' Return TRUE if the cashdesk is link to the company (aCashdesk,theCompany)
      Dim MyDBResult As GBasic.GMDBResultSet
      Dim MyReturnValue As Boolean
      Dim MyNbrRecord As Integer
      Dim MySt As String

      MyDBResult = Nothing
      MyReturnValue = True

      MySt = " SELECT COUNT(*) AS NBR "
      MySt = MySt & " FROM CashDeskModelCompany "
      MySt = MySt & " WHERE Company_Code" & LCompany.VBtoSQLEgal
      MySt = MySt & " AND CashDeskModel_CompanyCode" & CashDeskModel.CompanyCode.VBtoSQLEgal
      MySt = MySt & " AND CashDeskModel_Code" & CashDeskModel.Code.VBtoSQLEgal

      MyReturnValue = MDB.ExecuteQueryWithResult(MySt, MyDBResult, MyNbrRecord)

      If MyReturnValue = True Then
         ' NBR comes from COUNT(*), so the set holds one row; comparing its Value with a number
         ' relies on late binding, which Option Strict Off permits.
         If MyDBResult.get_rdoColumns("NBR").Value <> 1 Then
            result = False
         Else
            result = True
         End If
      End If
      If MyDBResult IsNot Nothing Then
         MyDBResult.Close()
      End If

      IsLinkCompany = MyReturnValue
      Return MyReturnValue

   End Function

   ''' <summary>
   ''' Copies the company, group, price-group and contract-customer links of CopyCashDeskModel, the
   ''' source, onto CashDeskModel, the target, one table after another, inside one transaction when
   ''' GCommit is True. Each source row becomes an INSERT carrying the target's key; links the
   ''' target already has are kept, since the statements only add. The first failing insert exits
   ''' its loop and every later block is skipped.
   ''' </summary>
   Function CopyLink(ByVal CashDeskModel As GCashDeskModel, ByVal CopyCashDeskModel As GCashDeskModel, ByVal GCommit As Boolean) As Boolean
      Dim MySt As String
      Dim MyDBResult As GBasic.GMDBResultSet
      Dim MyReturnValue As Boolean
      Dim MyNbrRecord As Integer
      Dim I As Short
      Dim SaleContractCustomer As New GBasic.GBBoolean

      MyDBResult = Nothing
      MyReturnValue = True

      If GCommit = True Then
         MyReturnValue = MDB.BeginTransaction
      End If

      If MyReturnValue = True Then
         MySt = " SELECT Company_Code,SaleContractCustomer"
         MySt = MySt & " FROM CashDeskModelCompany "
         MySt = MySt & " WHERE CashDeskModel_CompanyCode" & CopyCashDeskModel.CompanyCode.VBtoSQLEgal
         MySt = MySt & " AND CashDeskModel_Code" & CopyCashDeskModel.Code.VBtoSQLEgal
         MyReturnValue = MDB.ExecuteQueryWithResult(MySt, MyDBResult, MyNbrRecord)
      End If

      If MyReturnValue = True Then
         ' The loop runs MyNbrRecord times and advances the cursor itself, so it depends on the
         ' reported count matching the rows in the set.
         For I = 0 To MyNbrRecord - 1
            SaleContractCustomer.SQLToVB(MyDBResult.get_rdoColumns("SaleContractCustomer").Value, MDB.BaseType)
            MySt = "INSERT INTO CashDeskModelCompany (CashDeskModel_CompanyCode,CashDeskModel_Code,Company_Code,SaleContractCustomer)"
            MySt = MySt & " VALUES (" & CashDeskModel.CompanyCode.VBtoSQL
            MySt = MySt & "," & CashDeskModel.Code.VBtoSQL
            ' Values read back from the source are quoted by hand with single quotes doubled
            ' before wrapping, so a code A'B is written as 'A''B'.
            MySt = MySt & "," & "'" & Replace(MyDBResult.get_rdoColumns("Company_Code").Value & "", "'", "''") & "'"
            MySt = MySt & "," & SaleContractCustomer.VBtoSQL(MDB.BaseType)
            MySt = MySt & ")"
            MyReturnValue = MDB.ExecuteQuery(MySt)
            MyDBResult.MoveNext()
            If MyReturnValue = False Then
               Exit For
            End If
         Next I
      End If

      If MyReturnValue = True Then
         ' Each block closes the previous result set before MyDBResult is reused for the next
         ' table's query.
         If Not MyDBResult Is Nothing Then MyDBResult.Close() : MyDBResult = Nothing
         MySt = "SELECT Group_CompanyCode,Group_Type,Group_Code"
         MySt = MySt & " FROM CashDeskModelGroup"
         MySt = MySt & " WHERE CashDeskModel_CompanyCode" & CopyCashDeskModel.CompanyCode.VBtoSQLEgal
         MySt = MySt & " AND CashDeskModel_Code" & CopyCashDeskModel.Code.VBtoSQLEgal
         MyReturnValue = MDB.ExecuteQueryWithResult(MySt, MyDBResult, MyNbrRecord)
      End If

      If MyReturnValue = True Then
         For I = 0 To MyNbrRecord - 1
            MySt = "INSERT INTO CashDeskModelGroup (CashDeskModel_CompanyCode,CashDeskModel_Code,Group_CompanyCode,Group_Type,Group_Code)"
            MySt = MySt & " VALUES (" & CashDeskModel.CompanyCode.VBtoSQL
            MySt = MySt & "," & CashDeskModel.Code.VBtoSQL
            MySt = MySt & "," & "'" & Replace(MyDBResult.get_rdoColumns("Group_CompanyCode").Value & "", "'", "''") & "'"
            MySt = MySt & "," & "'" & Replace(MyDBResult.get_rdoColumns("Group_Type").Value & "", "'", "''") & "'"
            MySt = MySt & "," & "'" & Replace(MyDBResult.get_rdoColumns("Group_Code").Value & "", "'", "''") & "'"
            MySt = MySt & ")"
            MyReturnValue = MDB.ExecuteQuery(MySt)
            MyDBResult.MoveNext()
            If MyReturnValue = False Then
               Exit For
            End If
         Next I
      End If

      If MyReturnValue = True Then
         If Not MyDBResult Is Nothing Then MyDBResult.Close() : MyDBResult = Nothing
         MySt = "SELECT PriceGroup_CompanyCode,PriceGroup_Code"
         MySt = MySt & " FROM CashDeskModelPriceGroup"
         MySt = MySt & " WHERE CashDeskModel_CompanyCode" & CopyCashDeskModel.CompanyCode.VBtoSQLEgal
         MySt = MySt & " AND CashDeskModel_Code" & CopyCashDeskModel.Code.VBtoSQLEgal
         MyReturnValue = MDB.ExecuteQueryWithResult(MySt, MyDBResult, MyNbrRecord)
      End If
      If MyReturnValue = True Then
         For I = 0 To MyNbrRecord - 1
            MySt = "INSERT INTO CashDeskModelPriceGroup (CashDeskModel_CompanyCode,CashDeskModel_Code,PriceGroup_CompanyCode,PriceGroup_Code)"
            MySt = MySt & " VALUES (" & CashDeskModel.CompanyCode.VBtoSQL
            MySt = MySt & "," & CashDeskModel.Code.VBtoSQL
            MySt = MySt & "," & "'" & Replace(MyDBResult.get_rdoColumns("PriceGroup_CompanyCode").Value & "", "'", "''") & "'"
            MySt = MySt & "," & "'" & Replace(MyDBResult.get_rdoColumns("PriceGroup_Code").Value & "", "'", "''") & "'"
            MySt = MySt & ")"
            MyReturnValue = MDB.ExecuteQuery(MySt)
            MyDBResult.MoveNext()
            If MyReturnValue = False Then
               Exit For
            End If
         Next I
      End If

      If MyReturnValue = True Then
         If Not MyDBResult Is Nothing Then MyDBResult.Close() : MyDBResult = Nothing
         MySt = "SELECT ContractCustomer_CompanyCode,ContractCustomer_Code"
         MySt = MySt & " FROM CashDeskModelContractCustomer"
         MySt = MySt & " WHERE CashDeskModel_CompanyCode" & CopyCashDeskModel.CompanyCode.VBtoSQLEgal
         MySt = MySt & " AND CashDeskModel_Code" & CopyCashDeskModel.Code.VBtoSQLEgal
         MyReturnValue = MDB.ExecuteQueryWithResult(MySt, MyDBResult, MyNbrRecord)
      End If

      If MyReturnValue = True Then
         For I = 0 To MyNbrRecord - 1
            MySt = "INSERT INTO CashDeskModelContractCustomer (CashDeskModel_CompanyCode,CashDeskModel_Code,ContractCustomer_CompanyCode,ContractCustomer_Code)"
            MySt = MySt & " VALUES (" & CashDeskModel.CompanyCode.VBtoSQL
            MySt = MySt & "," & CashDeskModel.Code.VBtoSQL
            MySt = MySt & "," & "'" & Replace(MyDBResult.get_rdoColumns("ContractCustomer_CompanyCode").Value & "", "'", "''") & "'"
            MySt = MySt & "," & "'" & Replace(MyDBResult.get_rdoColumns("ContractCustomer_Code").Value & "", "'", "''") & "'"
            MySt = MySt & ")"
            MyReturnValue = MDB.ExecuteQuery(MySt)
            MyDBResult.MoveNext()
            If MyReturnValue = False Then
               Exit For
            End If
         Next I
      End If

      If GCommit = True Then
         MDB.EndTransaction(MyReturnValue)
      End If

      ' Closes the set left by the last query that ran; earlier sets were closed as each following
      ' block started.
      If MyDBResult IsNot Nothing Then
         MyDBResult.Close()
      End If

      If MyReturnValue = False Then
         GDI.Error.Class = "GMCashDesk"
         GDI.Error.Method = "CopyLink"
         GDI.Error.Info = CashDeskModel.CompanyCode.Value & " " & CashDeskModel.Code.Value
      End If

      CopyLink = MyReturnValue

   End Function

   ''' <summary>
   ''' Resolves the period type of a date for a model in two steps: MPlanning.FindCalendar loads the
   ''' model's calendar from its three calendar fields, with the stored type cast to ECalendarType,
   ''' then the calendar answers for DateValidity. If the calendar cannot be found, False is
   ''' returned without asking for the period.
   ''' </summary>
   Function FindPeriodType(ByVal CashDeskModel As GCashDeskModel, ByVal DateValidity As GBasic.GBDate, ByRef PeriodType As GPeriodType) As Boolean
      Dim aCalendar As New GCalendar
      Dim MyReturnValue As Boolean

      MyReturnValue = True
      MyReturnValue = MPlanning.FindCalendar(CashDeskModel.Calendar_CompanyCode, CashDeskModel.Calendar_Code, CType(CashDeskModel.Calendar_Type.Value, GDeclaration.ECalendarType), aCalendar)
      If MyReturnValue = True Then
         MyReturnValue = aCalendar.FindPeriodType(DateValidity, PeriodType)
      End If

      FindPeriodType = MyReturnValue

   End Function

   ' GetPrivileges collects the companies, price groups and tickets that are allowed for a given cshdesk model
   ' It merges data from CashDeskModelCompany, CashDeskModelGroup, CashDeskModelPriceGroup and
   ' CashDeskModelContractCustomer tables (if appropriate)
   ' Merging data with tables TmpCDMCompany, TmpCDMContractCustomer, TmpCDMPriceGroup and TmpCDMTicket
   Function GetPrivileges(ByVal CashDeskModel As GCashDeskModel, ByVal Companys As GCollectionGCompany, ByRef ContractCustomers As GCollectionGContractCustomer, ByRef PriceGroups As GCollectionGPriceGroup, ByRef Tickets As GCollectionGTicket, ByRef WithInsert As Boolean, ByRef bDeleteBeforeInsert As Boolean, ByRef GCommit As Boolean) As Boolean
      ' The model's company links drive everything: when none exist, every later loading step is
      ' skipped and only the optional tmp-table part can still run. Companys must be empty on
      ' entry, since the companies added here are read back as Item(C + 1) with C starting at 0.
      ' The TmpCDM inserts run only when WithInsert is True, after an optional reset of the
      ' model's earlier rows.
      Dim C As Short
      Dim I As Short
      Dim K As Short
      Dim IsPriceGroupOk As Boolean
      Dim IsTicketOk As Boolean
      Dim MyCompany As New GBasic.GBString
      Dim MyCompanyCode As New GBasic.GBString
      Dim MySt As String
      Dim MyNbr As Integer
      Dim MyNb As Integer
      Dim MyNbrGroup As Integer
      Dim MyDBResult As GBasic.GMDBResultSet
      Dim MyReturnValue As Boolean
      Dim MyNbrRecord As Integer
      Dim LCompany As GCompany
      Dim MyContractCustomer As GContractCustomer
      Dim MyPriceGroup As GPriceGroup
      Dim LTicket As GTicket
      Dim MyOther As New GBasic.GBString
      Dim MyList As New GBasic.GCollectionBoolean
      ' NotOKCompany gathers the codes to drop after the scan, so Companys is not modified while
      ' its items are being indexed.
      Dim NotOKCompany As New Collection
      Dim MyNotOKCompany As GBasic.GBString

      MyDBResult = Nothing
      MyReturnValue = True

      MySt = " SELECT Company_Code,SaleContractCustomer "
      MySt = MySt & " FROM CashDeskModelCompany "
      MySt = MySt & " WHERE CashDeskModel_CompanyCode" & CashDeskModel.CompanyCode.VBtoSQLEgal
      MySt = MySt & " AND CashDeskModel_Code" & CashDeskModel.Code.VBtoSQLEgal

      MyReturnValue = MDB.ExecuteQueryWithResult(MySt, MyDBResult, MyNbrRecord)
      If MyReturnValue = True Then
         For C = 0 To MyNbrRecord - 1
            LCompany = New GData.GCompany
            MyCompany.SQLToVB(MyDBResult.get_rdoColumns("Company_Code").Value)
            MyReturnValue = GDI.FindCompany(MyCompany, LCompany)
            If MyReturnValue = False Then Exit For
            ' Companys is keyed by the trimmed code from the link row; MyList is keyed by
            ' MyCompany.Value and is later looked up with the found company's Code.Value in the
            ' contract-customer step.
            Companys.Add(LCompany, Trim(CStr(MyDBResult.get_rdoColumns("Company_Code").Value)))
            ' Add the flag a key = the code of the supplier
            MyList.Add(CBool(MyDBResult.get_rdoColumns("SaleContractCustomer").Value), MyCompany.Value)
            MyDBResult.MoveNext()
         Next C
         MyDBResult.Close()
      End If

      If MyReturnValue = True And MyNbrRecord >= 1 Then
         MySt = "SELECT COUNT(*) AS Nbr FROM CashDeskModelGroup"
         MySt = MySt & " WHERE CashDeskModelGroup.CashDeskModel_CompanyCode" & CashDeskModel.CompanyCode.VBtoSQLEgal
         MySt = MySt & " AND CashDeskModelGroup.CashDeskModel_Code" & CashDeskModel.Code.VBtoSQLEgal
         ' The row-count argument receives the number of rows, which is 1 for a COUNT query, so
         ' MyNbrGroup is overwritten on the next line with the actual number of group links.
         MyReturnValue = MDB.ExecuteQueryWithResult(MySt, MyDBResult, MyNbrGroup)
         If MyReturnValue = True Then
            MyNbrGroup = CInt(MyDBResult.get_rdoColumns("Nbr").Value)
            MyDBResult.Close()
         End If
      End If

      If MyReturnValue = True And MyNbrRecord >= 1 Then
         ' At least one company
         ' Tickets
         If MyNbrGroup = 0 Then
            ' No Groups defined, take everything
            For C = 0 To MyNbrRecord - 1
               ' One ticket query per company, in the order the companies were read; LoadTicket
               ' appends to Tickets and closes each set.
               MySt = " SELECT CompanyCode,Code,MinUnit,MaxUnit,Label,SortOrder FROM Ticket"
               MySt = MySt & " WHERE CompanyCode" & Companys.Item(C + 1).Code.VBtoSQLEgal
               MySt = MySt & GDI.OrderByClause(Companys.Item(C + 1).Code, GDeclaration.EDataType.EDTProduct)
               MyReturnValue = MDB.ExecuteQueryWithResult(MySt, MyDBResult, MyNbr)
               If MyReturnValue = True Then
                  MyReturnValue = LoadTicket(Tickets, MyNbr, MyDBResult)
               End If
               If MyReturnValue = False Then Exit For
            Next C
         Else
            ' at least 1 group defined
            MySt = " SELECT DISTINCT Ticket.CompanyCode,Ticket.Code,Ticket.MinUnit,Ticket.MaxUnit,Ticket.Label,Ticket.SortOrder"
            MySt = MySt & " FROM CashDeskModelGroup,GroupTicket,Ticket"
            MySt = MySt & " WHERE CashDeskModelGroup.CashDeskModel_CompanyCode" & CashDeskModel.CompanyCode.VBtoSQLEgal
            MySt = MySt & " AND CashDeskModelGroup.CashDeskModel_Code" & CashDeskModel.Code.VBtoSQLEgal
            ' The join follows each linked group to its GroupTicket rows and then to Ticket on
            ' company, code and MinUnit; DISTINCT keeps a ticket reached through two groups from
            ' being loaded twice.
            MySt = MySt & " AND CashDeskModelGroup.Group_CompanyCode=GroupTicket.CompanyCode"
            MySt = MySt & " AND CashDeskModelGroup.Group_Type=GroupTicket.Group_Type"
            MySt = MySt & " AND CashDeskModelGroup.Group_Code=GroupTicket.Group_Code"
            MySt = MySt & " AND GroupTicket.Ticket_CompanyCode=Ticket.CompanyCode"
            MySt = MySt & " AND GroupTicket.Ticket_Code=Ticket.Code"
            MySt = MySt & " AND GroupTicket.Ticket_MinUnit=Ticket.MinUnit"
            MySt = MySt & GDI.OrderByClause(CashDeskModel.CompanyCode, GDeclaration.EDataType.EDTProduct, "Ticket")
            MyReturnValue = MDB.ExecuteQueryWithResult(MySt, MyDBResult, MyNbr)

            If MyReturnValue = True Then
               MyReturnValue = LoadTicket(Tickets, MyNbr, MyDBResult)
            End If
         End If
      End If

      ' Price Groups
      If MyReturnValue = True And MyNbrRecord >= 1 Then
         ' The CashDeskModelPriceGroup keys are aliased to CompanyCode and Code so LoadPriceGroup
         ' can read this set under the same column names as the fallback query below.
         MySt = "SELECT CM.PriceGroup_CompanyCode As CompanyCode,CM.PriceGroup_Code As Code,PG.Label,"
         MySt = MySt & "PG.Sale,PG.Loyalty,PG.Group_CompanyCode,PG.Group_Code,PG.Group_Type,PG.SortOrder"
         MySt = MySt & " FROM CashDeskModelPriceGroup CM, PriceGroup PG"
         MySt = MySt & " WHERE CM.CashDeskModel_CompanyCode" & CashDeskModel.CompanyCode.VBtoSQLEgal
         MySt = MySt & " AND CM.CashDeskModel_Code" & CashDeskModel.Code.VBtoSQLEgal
         MySt = MySt & " AND CM.PriceGroup_CompanyCode=PG.CompanyCode"
         MySt = MySt & " AND CM.PriceGroup_Code=PG.Code"
         MySt = MySt & GDI.OrderByClause(CashDeskModel.CompanyCode, GDeclaration.EDataType.EDTPriceCategory, "PG")
         MyReturnValue = MDB.ExecuteQueryWithResult(MySt, MyDBResult, MyNbr)
         ' A model without price-group links falls back to the price groups of each company, with
         ' the Code column tested against GDI.ReservedPriceGroup through VBtoSQLDiff; the first
         ' result set is closed before those queries reuse MyDBResult.
         If MyReturnValue = True And MyNbr = 0 Then
            ' No price groups defined: load all price group for all the companies
            MyDBResult.Close()
            For C = 0 To MyNbrRecord - 1
               MySt = "SELECT CompanyCode,Code,Label,Sale,Loyalty,Group_CompanyCode,Group_Code,Group_Type,SortOrder"
               MySt = MySt & " FROM PriceGroup"
               MySt = MySt & " WHERE CompanyCode" & Companys.Item(C + 1).Code.VBtoSQLEgal
               MySt = MySt & " AND Code" & GDI.ReservedPriceGroup.VBtoSQLDiff
               MySt = MySt & GDI.OrderByClause(Companys.Item(C + 1).Code, GDeclaration.EDataType.EDTPriceCategory)
               MyReturnValue = MDB.ExecuteQueryWithResult(MySt, MyDBResult, MyNbr)
               If MyReturnValue = True Then
                  ' MyNbrGroup is passed on so LoadPriceGroup applies its ticket-overlap check
                  ' only when the model has group links.
                  MyReturnValue = LoadPriceGroup(CashDeskModel, PriceGroups, MyNbr, MyDBResult, MyNbrGroup)
               End If
               If MyReturnValue = False Then Exit For
            Next C
         ElseIf MyReturnValue = True Then
            MyReturnValue = LoadPriceGroup(CashDeskModel, PriceGroups, MyNbr, MyDBResult, MyNbrGroup)
         End If
      End If

      If MyReturnValue = True And MyNbrRecord >= 1 Then
         ' Contract Customer
         MySt = "SELECT CMC.ContractCustomer_CompanyCode AS CompanyCode,CMC.ContractCustomer_Code AS Code"
         MySt = MySt & " FROM CashDeskModelContractCustomer as CMC, ContractCustomer as B2B"
         MySt = MySt & " WHERE CMC.CashDeskModel_CompanyCode" & CashDeskModel.CompanyCode.VBtoSQLEgal
         MySt = MySt & " AND CMC.CashDeskModel_Code" & CashDeskModel.Code.VBtoSQLEgal
         MySt = MySt & " AND CMC.ContractCustomer_CompanyCode = B2B.CompanyCode"
         MySt = MySt & " AND CMC.ContractCustomer_Code = B2B.Code"
         MySt = MySt & " AND B2B.Valid = " & New GBasic.GBBoolean(True).VBtoSQL(MDB.BaseType)
         MySt = MySt & GDI.OrderByClause(CashDeskModel.CompanyCode, GDeclaration.EDataType.EDTB2BCustomer, "B2B")
         MyReturnValue = MDB.ExecuteQueryWithResult(MySt, MyDBResult, MyNb)
         If MyReturnValue = True And MyNb = 0 Then
            ' No contract customer defined, get all the contract customer from the companies
            ' of that cahsdeskmodel
            MyDBResult.Close()
            For C = 0 To MyNbrRecord - 1
               ' In the fallback only companies whose link carries SaleContractCustomer True get
               ' their contract customers loaded, and this query has no Valid filter. Example: two
               ' linked companies flagged True and False load contract customers for the first one
               ' only.
               If MyList.Item(Companys.Item(C + 1).Code.Value) = True Then
                  MySt = "SELECT CompanyCode,Code FROM ContractCustomer"
                  MySt = MySt & " WHERE CompanyCode" & Companys.Item(C + 1).Code.VBtoSQLEgal
                  MySt = MySt & GDI.OrderByClause(Companys.Item(C + 1).Code, GDeclaration.EDataType.EDTB2BCustomer)
                  MyReturnValue = MDB.ExecuteQueryWithResult(MySt, MyDBResult, MyNb)
                  If MyReturnValue = True Then
                     ' PriceGroups is passed so LoadContractCustomer can keep only contract
                     ' customers whose contract prices match a price group already gathered, which
                     ' is why the price-group step must run before this one.
                     MyReturnValue = LoadContractCustomer(PriceGroups, ContractCustomers, MyNb, MyDBResult)
                  End If
                  If MyReturnValue = False Then Exit For
               End If
            Next C
         ElseIf MyReturnValue = True Then
            ' Contract customer defined
            MyReturnValue = LoadContractCustomer(PriceGroups, ContractCustomers, MyNb, MyDBResult)
         End If
      End If

      If MyReturnValue = True And MyNbrRecord >= 1 Then
         ' One company at least then selfservice Mode
         ' all the company must have price group and products
         For C = 1 To MyNbrRecord
            IsPriceGroupOk = False
            IsTicketOk = False
            For I = 1 To PriceGroups.Count
               If PriceGroups.Item(I).CompanyCode.Value = Companys.Item(C).Code.Value Then
                  IsPriceGroupOk = True
               End If
            Next I
            For I = 1 To Tickets.Count
               If Tickets.Item(I).CompanyCode.Value = Companys.Item(C).Code.Value Then
                  IsTicketOk = True
               End If
            Next I
            ' A company lacking either a price group or a ticket is queued for removal. Example: a
            ' company with tickets but no price group is dropped from Companys, while its tickets
            ' stay in Tickets and are still written by the TmpCDMTicket insert below.
            If (IsPriceGroupOk = False Or IsTicketOk = False) Then
               MyNotOKCompany = New GBasic.GBString
               MyNotOKCompany = Companys.Item(C).Code
               NotOKCompany.Add(MyNotOKCompany)
            End If
         Next C

         For Each MyNotOKCompany In NotOKCompany
            Companys.Remove(MyNotOKCompany.Value)
         Next
      End If

      ' With bDeleteBeforeInsert the model's earlier TmpCDM rows are cleared first, so rows from a
      ' previous build for this model are gone before the new ones go in.
      If WithInsert = True And MyReturnValue = True Then
         If bDeleteBeforeInsert = True Then
            MyReturnValue = ResetTmpCDMTables(CashDeskModel.CompanyCode, CashDeskModel.Code, GCommit)
         End If

         ' Insert companies (tmp table)
         If MyReturnValue = True Then
            For C = 1 To Companys.Count
               LCompany = Companys.Item(C)
               ' With GCommit True each row gets its own transaction; ConnectCashDesk passes
               ' False, so all these rows join the single transaction it began.
               If GCommit = True Then
                  MyReturnValue = MDB.BeginTransaction
               End If
               MySt = "INSERT INTO TmpCDMCompany (CashDeskModel_CompanyCode,CashDeskModel_Code,Company_Code,Company_Name) values ("
               MySt = MySt & CashDeskModel.CompanyCode.VBtoSQL
               MySt = MySt & ", " & CashDeskModel.Code.VBtoSQL
               MySt = MySt & ", " & LCompany.Code.VBtoSQL
               MySt = MySt & ", " & LCompany.Name.VBtoSQL
               MySt = MySt & " )"
               If MyReturnValue = True Then
                  MyReturnValue = MDB.ExecuteQuery(MySt)
               End If
               If GCommit = True Then
                  MDB.EndTransaction(MyReturnValue)
               End If
               If MyReturnValue = False Then
                  Exit For
               End If
            Next C
         End If

         ' Insert Contract Customer (tmp table)
         If MyReturnValue = True Then
            For C = 1 To ContractCustomers.Count
               MyContractCustomer = ContractCustomers.Item(C)
               If GCommit = True Then
                  MyReturnValue = MDB.BeginTransaction
               End If
               MySt = "INSERT INTO TmpCDMContractCustomer (CashDeskModel_CompanyCode,CashDeskModel_Code,ContractCustomer_CompanyCode,ContractCustomer_Code,ContractCustomer_Name) values ("
               MySt = MySt & CashDeskModel.CompanyCode.VBtoSQL
               MySt = MySt & ", " & CashDeskModel.Code.VBtoSQL
               MySt = MySt & ", " & MyContractCustomer.CompanyCode.VBtoSQL
               MySt = MySt & ", " & MyContractCustomer.Code.VBtoSQL
               MySt = MySt & ", " & MyContractCustomer.Name.VBtoSQL
               MySt = MySt & " )"
               If MyReturnValue = True Then
                  MyReturnValue = MDB.ExecuteQuery(MySt)
               End If
               If GCommit = True Then
                  MDB.EndTransaction(MyReturnValue)
               End If
               If MyReturnValue = False Then
                  Exit For
               End If
            Next C
         End If

         ' Insert PriceGroups (tmp table)
         If MyReturnValue = True Then
            For C = 1 To PriceGroups.Count
               MyPriceGroup = PriceGroups.Item(C)
               If GCommit = True Then
                  MyReturnValue = MDB.BeginTransaction
               End If
               MySt = "INSERT INTO TmpCDMPriceGroup (CashDeskModel_CompanyCode,"
               MySt = MySt & "CashDeskModel_Code,PriceGroup_CompanyCode,"
               MySt = MySt & "PriceGroup_Code,PriceGroup_Label,PriceGroup_Sale,"
               MySt = MySt & "PriceGroup_Loyalty) VALUES ("
               MySt = MySt & CashDeskModel.CompanyCode.VBtoSQL
               MySt = MySt & ", " & CashDeskModel.Code.VBtoSQL
               MySt = MySt & ", " & MyPriceGroup.CompanyCode.VBtoSQL
               MySt = MySt & ", " & MyPriceGroup.Code.VBtoSQL
               MySt = MySt & ", " & MyPriceGroup.Label.VBtoSQL
               MySt = MySt & ", " & MyPriceGroup.Sale.VBtoSQL(MDB.BaseType)
               MySt = MySt & ", " & MyPriceGroup.Loyalty.VBtoSQL(MDB.BaseType)
               MySt = MySt & " )"
               If MyReturnValue = True Then
                  MyReturnValue = MDB.ExecuteQuery(MySt)
               End If
               If GCommit = True Then
                  MDB.EndTransaction(MyReturnValue)
               End If
               If MyReturnValue = False Then
                  Exit For
               End If
            Next C
         End If

         ' Insert TICKETS (tmp table)
         If MyReturnValue = True Then
            For C = 1 To Tickets.Count
               LTicket = Tickets.Item(C)
               ' One TmpCDMTicket row per unit from MinUnit to MaxUnit inclusive, with the unit
               ' stored in Ticket_Usage: a ticket with MinUnit 1 and MaxUnit 3 yields three rows,
               ' and one with MaxUnit below MinUnit yields none.
               For K = LTicket.MinUnit To Tickets.Item(C).MaxUnit
                  ' Str puts a leading space before positive numbers, hence the Trim. Code "AB"
                  ' with K = 2 gives "AB2", which GBasicGBGlobal_definst.GB.Tabul shapes to 5, followed by the label
                  ' shaped to 26.
                  MyOther.Value = GBasicGBGlobal_definst.GB.Tabul(LTicket.Code.Value & Trim(Str(K)), 5) & GBasicGBGlobal_definst.GB.Tabul(LTicket.Label.Value, 26)
                  If GCommit = True Then
                     MyReturnValue = MDB.BeginTransaction
                  End If
                  MySt = "Insert into TmpCDMTicket (CashDeskModel_CompanyCode,CashDeskModel_Code,Ticket_CompanyCode,Ticket_Code,Ticket_MinUnit,Ticket_MaxUnit,Ticket_Label, Ticket_Usage) values ("
                  MySt = MySt & CashDeskModel.CompanyCode.VBtoSQL
                  MySt = MySt & ", " & CashDeskModel.Code.VBtoSQL
                  MySt = MySt & ", " & LTicket.CompanyCode.VBtoSQL
                  MySt = MySt & ", " & LTicket.Code.VBtoSQL
                  MySt = MySt & ", " & CStr(LTicket.MinUnit)
                  MySt = MySt & ", " & CStr(LTicket.MaxUnit)
                  MySt = MySt & ", " & MyOther.VBtoSQL
                  MySt = MySt & ", " & CStr(K)
                  MySt = MySt & " )"
                  If MyReturnValue = True Then
                     MyReturnValue = MDB.ExecuteQuery(MySt)
                  End If
                  If GCommit = True Then
                     MDB.EndTransaction(MyReturnValue)
                  End If
                  If MyReturnValue = False Then
                     Exit For
                  End If
               Next K
               ' A failed row first exits the unit loop; this check then exits the ticket loop as
               ' well.
               If MyReturnValue = False Then
                  Exit For
               End If
            Next C
         End If
      End If
      GetPrivileges = MyReturnValue

   End Function

   ''' <summary>
   ''' Reads nbrTi rows from the set into new GTicket objects, moving the cursor after each, and
   ''' appends them to Tickets. It closes the set it was given, so callers must not read it
   ''' afterwards, and it returns True in every case.
   ''' </summary>
   Private Function LoadTicket(ByRef Tickets As GCollectionGTicket, ByVal nbrTi As Integer, ByVal MyResult As GBasic.GMDBResultSet) As Boolean
      Dim T As Short
      Dim MyReturnValue As Boolean
      Dim TTicket As GTicket

      MyReturnValue = True
      If True Then
         For T = 0 To nbrTi - 1
            TTicket = New GData.GTicket
            TTicket.CompanyCode.SQLToVB(MyResult.get_rdoColumns("CompanyCode").Value)
            TTicket.Code.SQLToVB(MyResult.get_rdoColumns("Code").Value)
            TTicket.MinUnit = CShort(MyResult.get_rdoColumns("MinUnit").Value)
            TTicket.MaxUnit = CShort(MyResult.get_rdoColumns("MaxUnit").Value)
            TTicket.Label.SQLToVB(MyResult.get_rdoColumns("Label").Value)
            TTicket.SortOrder = CLng(MyResult.get_rdoColumns("SortOrder").Value)
            Tickets.Add(TTicket)
            MyResult.MoveNext()
         Next T
      End If
      If MyResult IsNot Nothing Then
         MyResult.Close()
      End If
      LoadTicket = MyReturnValue

   End Function

   ''' <summary>
   ''' Turns nbrPG rows of a price-group set into GPriceGroup objects and adds the visible ones to
   ''' PriceGroups under the key trimmed company code plus trimmed code, so company "C1" and code
   ''' "PG2" give "C1PG2"; LoadContractCustomer looks price groups up by the same concatenation. The
   ''' given set is closed at the end.
   ''' </summary>
   Private Function LoadPriceGroup(ByVal CashDeskModel As GCashDeskModel, ByRef PriceGroups As GCollectionGPriceGroup, ByVal nbrPG As Integer, ByVal MyResult As GBasic.GMDBResultSet, ByVal NbrGroup As Integer) As Boolean
      Dim P As Short
      Dim MyReturnValue As Boolean
      Dim MyNbr As Integer
      Dim TPriceGroup As GPriceGroup
      Dim MySt As String
      Dim MyDBResult As GBasic.GMDBResultSet
      Dim VisiblePriceGroup As Boolean

      MyDBResult = Nothing
      MyReturnValue = True
      If True Then
         For P = 0 To nbrPG - 1
            VisiblePriceGroup = True
            TPriceGroup = New GData.GPriceGroup
            TPriceGroup.CompanyCode.SQLToVB(MyResult.get_rdoColumns("CompanyCode").Value)
            TPriceGroup.Code.SQLToVB(MyResult.get_rdoColumns("Code").Value)
            TPriceGroup.Group_CompanyCode.SQLToVB(MyResult.get_rdoColumns("Group_CompanyCode").Value)
            TPriceGroup.Group_Code.SQLToVB(MyResult.get_rdoColumns("Group_Code").Value)
            TPriceGroup.Group_Type.SQLToVB(MyResult.get_rdoColumns("Group_Type").Value)
            TPriceGroup.Label.SQLToVB(MyResult.get_rdoColumns("Label").Value)
            TPriceGroup.Sale.SQLToVB(MyResult.get_rdoColumns("Sale").Value, MDB.BaseType)
            TPriceGroup.Loyalty.SQLToVB(MyResult.get_rdoColumns("Loyalty").Value, MDB.BaseType)
            TPriceGroup.SortOrder = CLng(MyResult.get_rdoColumns("SortOrder").Value)

            ' When the model has group links and the price group is attached to a group, the price
            ' group stays visible only if some ticket of the model's groups also belongs to the
            ' price group's group. The self-join of GroupTicket matches tickets on company, code
            ' and MinUnit; a count of 0 hides the price group, any other count keeps it. Price
            ' groups without a group skip the check.
            If NbrGroup <> 0 Then
               If TPriceGroup.Group_Code.Value <> "" Then
                  MySt = "SELECT COUNT(B.Ticket_Code) AS Nbr"
                  MySt = MySt & " FROM GroupTicket A,GroupTicket B ,CashDeskModelGroup"
                  MySt = MySt & " WHERE CashDeskModelGroup.CashDeskModel_CompanyCode" & CashDeskModel.CompanyCode.VBtoSQLEgal
                  MySt = MySt & " AND CashDeskModelGroup.CashDeskModel_Code" & CashDeskModel.Code.VBtoSQLEgal
                  MySt = MySt & " AND CashDeskModelGroup.Group_CompanyCode=A.Group_CompanyCode"
                  MySt = MySt & " AND CashDeskModelGroup.Group_Type=A.Group_Type"
                  MySt = MySt & " AND CashDeskModelGroup.Group_Code=A.Group_Code"
                  MySt = MySt & " AND A.Ticket_CompanyCode=B.Ticket_CompanyCode"
                  MySt = MySt & " AND A.Ticket_Code=B.Ticket_Code"
                  MySt = MySt & " AND A.Ticket_MinUnit=B.Ticket_MinUnit"
                  MySt = MySt & " AND B.Group_CompanyCode" & TPriceGroup.Group_CompanyCode.VBtoSQLEgal
                  MySt = MySt & " AND B.Group_Type" & TPriceGroup.Group_Type.VBtoSQLEgal
                  MySt = MySt & " AND B.Group_Code" & TPriceGroup.Group_Code.VBtoSQLEgal
                  MyReturnValue = MDB.ExecuteQueryWithResult(MySt, MyDBResult, MyNbr)
                  If MyReturnValue = True Then
                     If MyDBResult.get_rdoColumns("Nbr").Value = 0 Then
                        VisiblePriceGroup = False
                     End If
                     MyDBResult.Close()
                  End If
               End If
            End If

            ' A hidden price group is skipped without stopping the loop; only a failed overlap
            ' query ends it, leaving the remaining rows unread.
            If MyReturnValue = True And VisiblePriceGroup = True Then
               PriceGroups.Add(TPriceGroup, Trim(CStr(MyResult.get_rdoColumns("CompanyCode").Value)) & Trim(CStr(MyResult.get_rdoColumns("Code").Value)))
            ElseIf MyReturnValue = False Then
               Exit For
            End If
            MyResult.MoveNext()
         Next P
      End If
      If MyResult IsNot Nothing Then
         MyResult.Close()
      End If
      LoadPriceGroup = MyReturnValue

   End Function

   ''' <summary>
   ''' For each of nbrCC rows it loads the full contract customer through GDI.FindContractCustomer
   ''' and decides by ContractType whether it can be offered: plain, block and commission contracts
   ''' need at least one of their ContractPriceGroup rows among PriceGroups; bed-day and reservation
   ''' contracts need a non-empty PriceGroup_Code present in PriceGroups; other types are accepted.
   ''' A failed customer lookup ends the loop with False, and the given set is closed at the end.
   ''' </summary>
   Private Function LoadContractCustomer(ByRef PriceGroups As GCollectionGPriceGroup, ByRef ContractCustomers As GCollectionGContractCustomer, ByVal nbrCC As Integer, ByVal MyResult As GBasic.GMDBResultSet) As Boolean
      Dim cc As Short
      Dim pg As Short
      Dim MySt As String
      Dim MyDBResult As GBasic.GMDBResultSet
      Dim MyReturnValue As Boolean
      Dim MyNbrRecord As Integer
      ' MyBlockContract, MyBed and MyReservation are typed Object, so their members are reached by
      ' late binding, which Option Strict Off allows.
      Dim MyBlockContract As Object
      Dim ValidTCC As Boolean
      Dim ValidPG As Boolean
      Dim IsOk As Boolean
      Dim MyCompany As New GBasic.GBString
      Dim MyCode As New GBasic.GBString
      Dim MyContractCustomer As GContractCustomer
      Dim MyBed As Object
      Dim MyParam As GAbstractGContract
      Dim MyReservation As Object

      MyDBResult = Nothing
      ' Not reset inside the loop, so once a block-contract source has been taken from GDI.GDCB it
      ' is reused for later block-contract rows.
      MyBlockContract = Nothing
      MyReturnValue = True
      If True Then
         For cc = 0 To nbrCC - 1
            ValidTCC = True
            ValidPG = False
            MyContractCustomer = New GData.GContractCustomer
            MyCompany.SQLToVB(MyResult.get_rdoColumns("CompanyCode").Value)
            MyCode.SQLToVB(MyResult.get_rdoColumns("Code").Value)
            MyReturnValue = GDI.FindContractCustomer(MyCompany, MyCode, MyContractCustomer)

            If MyReturnValue = True Then
               Select Case MyContractCustomer.ContractType
                  Case GDeclaration.EContractCUType.ECCUTContract
                     MyParam = Nothing
                     IsOk = GDI.FindContract(MyContractCustomer.Contract_CompanyCode, MyContractCustomer.Contract_Code, MyParam)
                     If IsOk = True Then
                        MySt = "SELECT PriceGroup_CompanyCode as PGCompanyCode,PriceGroup_Code AS Code FROM ContractPriceGroup"
                        MySt = MySt & " WHERE CompanyCode" & MyParam.CompanyCode.VBtoSQLEgal
                        MySt = MySt & " AND Contract_Code" & MyParam.Code.VBtoSQLEgal
                        MyReturnValue = MDB.ExecuteQueryWithResult(MySt, MyDBResult, MyNbrRecord)
                        ' A contract with no ContractPriceGroup rows is refused outright;
                        ' otherwise the loop stops at the first price group found in PriceGroups,
                        ' using the same trimmed company-plus-code key that LoadPriceGroup stores.
                        If MyNbrRecord = 0 Then
                           ValidTCC = False
                        Else
                           For pg = 0 To MyNbrRecord - 1
                              ValidPG = PriceGroups.ExistItem(Trim(CStr(MyDBResult.get_rdoColumns("PGCompanyCode").Value)) & Trim(CStr(MyDBResult.get_rdoColumns("Code").Value)))
                              If ValidPG Then
                                 Exit For
                              End If
                              MyDBResult.MoveNext()
                           Next pg
                           If ValidPG = False Then
                              ValidTCC = False
                           End If
                        End If
                        If MyDBResult IsNot Nothing Then
                           MyDBResult.Close()
                        End If
                     Else
                        ValidTCC = False
                     End If
                  Case GDeclaration.EContractCUType.ECCUTBlockContract
                     MyParam = Nothing
                     If (MyContractCustomer.ContractType = GDeclaration.EContractCUType.ECCUTBlockContract) Then
                        If GDI.GDCB IsNot Nothing Then MyBlockContract = GDI.GDCB
                     End If
                     If Not MyBlockContract Is Nothing Then
                        ' For block contracts both the contract lookup and the price-group query
                        ' go through MyBlockContract, its ExecuteQueryWithResult being used
                        ' instead of MDB's.
                        IsOk = MyBlockContract.FindContract(MyContractCustomer.Contract_CompanyCode, MyContractCustomer.Contract_Code, MyParam)
                        If IsOk = True Then
                           MySt = "SELECT PriceGroup_CompanyCode as PGCompanyCode,PriceGroup_Code AS Code FROM ContractPriceGroup "
                           MySt = MySt & " WHERE CompanyCode" & MyParam.CompanyCode.VBtoSQLEgal
                           MySt = MySt & " AND Contract_Code" & MyParam.Code.VBtoSQLEgal
                           MyReturnValue = MyBlockContract.ExecuteQueryWithResult(MySt, MyDBResult, MyNbrRecord)
                           If MyNbrRecord = 0 Then
                              ValidTCC = False
                           Else
                              For pg = 0 To MyNbrRecord - 1
                                 ValidPG = PriceGroups.ExistItem(Trim(CStr(MyDBResult.get_rdoColumns("PGCompanyCode").Value)) & Trim(CStr(MyDBResult.get_rdoColumns("Code").Value)))
                                 If ValidPG Then
                                    Exit For
                                 End If
                                 MyDBResult.MoveNext()
                              Next pg
                              If ValidPG = False Then
                                 ValidTCC = False
                              End If
                           End If
                           If MyDBResult IsNot Nothing Then
                              MyDBResult.Close()
                           End If
                        Else
                           ValidTCC = False
                        End If
                     Else
                        ValidTCC = False
                     End If
                  Case GDeclaration.EContractCUType.ECCUTBedDayContract
                     MyParam = Nothing
                     If GDI.GDCBedDay IsNot Nothing Then
                        IsOk = GDI.GDCBedDay.FindContract(MyContractCustomer.Contract_CompanyCode, MyContractCustomer.Contract_Code, MyParam)
                        MyBed = MyParam
                        If IsOk = True Then
                           ' Here the key is the contract's CompanyCode joined with the bed-day
                           ' contract's own PriceGroup_Code, concatenated without Trim.
                           If MyBed.PriceGroup_Code.value = "" Then
                              ValidTCC = False
                           ElseIf PriceGroups.ExistItem(MyParam.CompanyCode.Value & MyBed.PriceGroup_Code.value) = False Then
                              ValidTCC = False
                           End If
                        Else
                           ValidTCC = False
                        End If
                     Else
                        ValidTCC = False
                     End If
                  Case GDeclaration.EContractCUType.ECCUTReservationContract
                     MyParam = Nothing
                     If GDI.GDCReservation IsNot Nothing Then
                        IsOk = GDI.GDCReservation.FindContract(MyContractCustomer.Contract_CompanyCode, MyContractCustomer.Contract_Code, MyParam)
                        MyReservation = MyParam
                        If IsOk = True Then
                           If MyReservation.PriceGroup_Code.value = "" Then
                              ValidTCC = False
                           ElseIf PriceGroups.ExistItem(MyParam.CompanyCode.Value & MyReservation.PriceGroup_Code.value) = False Then
                              ValidTCC = False
                           End If
                        Else
                           ValidTCC = False
                        End If
                     Else
                        ValidTCC = False
                     End If

                  Case GDeclaration.EContractCUType.ECCUTCommContract
                     MyParam = Nothing
                     If GDI.GDCComm IsNot Nothing Then
                        IsOk = GDI.GDCComm.FindContract(MyContractCustomer.Contract_CompanyCode, MyContractCustomer.Contract_Code, MyParam)
                        If IsOk = True Then
                           MySt = "SELECT PriceGroup_CompanyCode as PGCompanyCode,PriceGroup_Code AS Code FROM ContractPriceGroup"
                           MySt = MySt & " WHERE CompanyCode" & MyParam.CompanyCode.VBtoSQLEgal
                           MySt = MySt & " AND Contract_Code" & MyParam.Code.VBtoSQLEgal
                           ' Commission contracts follow the plain-contract rule but run their
                           ' price-group query through GDI.GDCComm instead of MDB.
                           MyReturnValue = GDI.GDCComm.ExecuteQueryWithResult(MySt, MyDBResult, MyNbrRecord)
                           If MyNbrRecord = 0 Then
                              ValidTCC = False
                           Else
                              For pg = 0 To MyNbrRecord - 1
                                 ValidPG = PriceGroups.ExistItem(Trim(CStr(MyDBResult.get_rdoColumns("PGCompanyCode").Value)) & Trim(CStr(MyDBResult.get_rdoColumns("Code").Value)))
                                 If ValidPG Then
                                    Exit For
                                 End If
                                 MyDBResult.MoveNext()
                              Next pg
                              If ValidPG = False Then
                                 ValidTCC = False
                              End If
                           End If
                           If MyDBResult IsNot Nothing Then
                              MyDBResult.Close()
                           End If
                        Else
                           ValidTCC = False
                        End If
                     Else
                        ValidTCC = False
                     End If
                  ' Contract types not listed above are accepted without any price-group check.
                  Case Else
                     ValidTCC = True
               End Select
            End If

            ' A rejected customer is dropped quietly; only a False from a lookup or query stops
            ' the loop.
            If (MyReturnValue = True And ValidTCC = True) Then
               ContractCustomers.Add(MyContractCustomer)
            ElseIf MyReturnValue = False Then
               Exit For
            End If
            MyResult.MoveNext()
         Next cc
      End If
      If MyResult IsNot Nothing Then
         MyResult.Close()
      End If
      LoadContractCustomer = MyReturnValue

   End Function

   ''' <summary>
   ''' Builds a bit mask from five Transmission queries about this desk: 4 when it has a planning
   ''' master, 2 when it has an export master, 1 when no planning link exists anywhere or when it is
   ''' the planning master of some desk, and 8 when it is the export master of some desk. Example: a
   ''' desk that is planning master to another and has an export master gets 1 Or 2 = 3. A failed
   ''' query just leaves its bit clear.
   ''' </summary>
   Function GetAuthorization(ByVal CashDesk As GCashDesk) As Short
      Dim MySt As String
      Dim MyDBResult As GBasic.GMDBResultSet
      Dim MyReturnValue As Boolean
      Dim MyNbrRecord As Integer

      MyDBResult = Nothing
      MyReturnValue = True
      GetAuthorization = 0

      MySt = "SELECT Master_Code FROM Transmission"
      MySt = MySt & " WHERE CompanyCode" & CashDesk.CompanyCode.VBtoSQLEgal
      MySt = MySt & " AND Code" & CashDesk.Code.VBtoSQLEgal
      MySt = MySt & " AND TFunction=" & GDeclaration.ETransmissionDirection.ETDPlanning
      MyReturnValue = MDB.ExecuteQueryWithResult(MySt, MyDBResult, MyNbrRecord)
      If MyReturnValue = True And MyNbrRecord <> 0 Then GetAuthorization = GetAuthorization Or 4
      If Not MyDBResult Is Nothing Then MyDBResult.Close() : MyDBResult = Nothing

      MySt = "SELECT Master_Code FROM Transmission"
      MySt = MySt & " WHERE CompanyCode" & CashDesk.CompanyCode.VBtoSQLEgal
      MySt = MySt & " AND Code" & CashDesk.Code.VBtoSQLEgal
      MySt = MySt & " AND TFunction=" & GDeclaration.ETransmissionDirection.ETDexport
      MyReturnValue = MDB.ExecuteQueryWithResult(MySt, MyDBResult, MyNbrRecord)
      If MyReturnValue = True And MyNbrRecord <> 0 Then GetAuthorization = GetAuthorization Or 2
      If Not MyDBResult Is Nothing Then MyDBResult.Close() : MyDBResult = Nothing

      ' This query has no desk filter and looks at the whole table, so bit 1 is set for every desk
      ' whenever no planning link exists at all.
      MySt = "SELECT Code FROM Transmission"
      MySt = MySt & " WHERE TFunction=" & GDeclaration.ETransmissionDirection.ETDPlanning
      MyReturnValue = MDB.ExecuteQueryWithResult(MySt, MyDBResult, MyNbrRecord)
      If MyReturnValue = True And MyNbrRecord = 0 Then GetAuthorization = GetAuthorization Or 1
      If Not MyDBResult Is Nothing Then MyDBResult.Close() : MyDBResult = Nothing

      MySt = "SELECT Code FROM Transmission"
      MySt = MySt & " WHERE Master_CompanyCode" & CashDesk.CompanyCode.VBtoSQLEgal
      MySt = MySt & " AND Master_Code" & CashDesk.Code.VBtoSQLEgal
      MySt = MySt & " AND TFunction=" & GDeclaration.ETransmissionDirection.ETDPlanning
      MyReturnValue = MDB.ExecuteQueryWithResult(MySt, MyDBResult, MyNbrRecord)
      If MyReturnValue = True And MyNbrRecord <> 0 Then GetAuthorization = GetAuthorization Or 1
      If Not MyDBResult Is Nothing Then MyDBResult.Close() : MyDBResult = Nothing

      MySt = "SELECT Code FROM Transmission"
      MySt = MySt & " WHERE Master_CompanyCode" & CashDesk.CompanyCode.VBtoSQLEgal
      MySt = MySt & " AND Master_Code" & CashDesk.Code.VBtoSQLEgal
      MySt = MySt & " AND TFunction=" & GDeclaration.ETransmissionDirection.ETDexport
      MyReturnValue = MDB.ExecuteQueryWithResult(MySt, MyDBResult, MyNbrRecord)
      If MyReturnValue = True And MyNbrRecord <> 0 Then GetAuthorization = GetAuthorization Or 8

      If MyDBResult IsNot Nothing Then
         MyDBResult.Close()
      End If

   End Function

   ''' <summary>
   ''' Sets pb_result True when any desk of any company has CashDeskType_Code "2-INT", the code
   ''' TypeCodeIs tests with bit 4. The return value only reports whether the query ran; on failure
   ''' pb_result keeps its previous value.
   ''' </summary>
   Function WithAtLeastOneInterCentral(ByRef pb_result As Boolean) As Boolean

      Dim MyDBResult As GBasic.GMDBResultSet
      Dim MyReturnValue As Boolean
      Dim MyNbrRecord As Integer
      Dim MyType As New GBasic.GBString
      Dim MySt As String

      MyDBResult = Nothing
      MyReturnValue = True
      MyType.Value = "2-INT"

      MySt = "SELECT CashDeskType_Code FROM CashDesk"
      MySt = MySt & " WHERE CashDeskType_Code" & MyType.VBtoSQLEgal
      MyReturnValue = MDB.ExecuteQueryWithResult(MySt, MyDBResult, MyNbrRecord)

      If MyReturnValue Then
         If MyNbrRecord > 0 Then
            pb_result = True
         Else
            pb_result = False
         End If
         MyDBResult.Close()
      End If

      WithAtLeastOneInterCentral = MyReturnValue

   End Function

   ' Return TRUE if the cashdesk takes its planning data from the given master cashdesk
   Function IsOkToCopyGDFrom(ByVal CashDesk As GCashDesk, ByVal CompanyCode As GBasic.GBString, ByVal CashdeskCode As GBasic.GBString) As Boolean
      ' Looks for a planning Transmission row linking CashDesk to the desk given by CompanyCode
      ' and CashdeskCode as its master. One return value carries both outcomes: True when such a
      ' row exists, False when none exists or when the query failed.
      Dim MyDBResult As GBasic.GMDBResultSet
      Dim MyReturnValue As Boolean
      Dim MyNbrRecord As Integer
      Dim MySt As String

      MyDBResult = Nothing

      MySt = "SELECT Master_Code FROM Transmission"
      MySt = MySt & " WHERE CompanyCode" & CashDesk.CompanyCode.VBtoSQLEgal
      MySt = MySt & " AND Code" & CashDesk.Code.VBtoSQLEgal
      MySt = MySt & " AND TFunction=" & GDeclaration.ETransmissionDirection.ETDPlanning
      MySt = MySt & " AND Master_CompanyCode" & CompanyCode.VBtoSQLEgal
      MySt = MySt & " AND Master_Code" & CashdeskCode.VBtoSQLEgal
      MyReturnValue = MDB.ExecuteQueryWithResult(MySt, MyDBResult, MyNbrRecord)
      If MyReturnValue = True Then
         If MyNbrRecord <> 0 Then
            MyReturnValue = True
         Else
            MyReturnValue = False
         End If
      End If

      IsOkToCopyGDFrom = MyReturnValue
      If MyDBResult IsNot Nothing Then
         MyDBResult.Close()
      End If

   End Function

   ' Return TRUE if the given cashdesk exports its data to the cashdesk
   Function IsOkToCopyCashStateFrom(ByVal CashDesk As GCashDesk, ByVal CompanyCode As GBasic.GBString, ByVal CashdeskCode As GBasic.GBString) As Boolean
      ' Returns True when at least one such export row exists; no row and a failed query both give
      ' False.
      Dim MyDBResult As GBasic.GMDBResultSet
      Dim MyReturnValue As Boolean
      Dim MyNbrRecord As Integer
      Dim MySt As String

      'Init
      MyDBResult = Nothing

      'Select from transmission table  master from the current company code and current cashdesk code
      MySt = "SELECT Code FROM Transmission"
      ' Here CashDesk plays the master. The row sought has CashdeskCode as the exporting desk
      ' under the given CompanyCode, with Master_Code equal to CashDesk.Code under CashDesk's
      ' company.
      MySt = MySt & " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal
      MySt = MySt & " AND Code" & CashdeskCode.VBtoSQLEgal
      MySt = MySt & " AND TFunction=" & GDeclaration.ETransmissionDirection.ETDexport
      MySt = MySt & " AND Master_CompanyCode" & CashDesk.CompanyCode.VBtoSQLEgal
      MySt = MySt & " AND Master_Code" & CashDesk.Code.VBtoSQLEgal
      MyReturnValue = MDB.ExecuteQueryWithResult(MySt, MyDBResult, MyNbrRecord)
      If MyReturnValue = True Then
         If MyNbrRecord <> 0 Then
            MyReturnValue = True
         Else
            MyReturnValue = False
         End If
      End If

      If MyDBResult IsNot Nothing Then
         MyDBResult.Close()
      End If
      IsOkToCopyCashStateFrom = MyReturnValue

   End Function

   ''' <summary>
   ''' Counts joined Transmission pairs in which A names this desk as the export master of some desk
   ''' and B is this desk's own export row toward a further master. The result is True only when
   ''' both kinds of row exist, so the desk receives exports and also exports onward; a failed query
   ''' also gives False.
   ''' </summary>
   Function IsMasterCashDeskForAccounting(ByVal CashDesk As GCashDesk) As Boolean
      Dim MyDBResult As GBasic.GMDBResultSet
      Dim MyReturnValue As Boolean
      Dim MyNbrRecord As Integer
      Dim MySt As String

      'Init
      MyDBResult = Nothing
      MyReturnValue = False

      ' Check if the Cashdesk is a master has a export Cashdesk
      MySt = "SELECT count(*) AS NBR FROM Transmission AS A, Transmission AS B"
      MySt = MySt & " WHERE A.Master_CompanyCode" & CashDesk.CompanyCode.VBtoSQLEgal
      MySt = MySt & " AND A.Master_Code" & CashDesk.Code.VBtoSQLEgal
      MySt = MySt & " AND A.TFunction=" & GDeclaration.ETransmissionDirection.ETDexport
      MySt = MySt & " AND A.Master_CompanyCode=B.CompanyCode"
      MySt = MySt & " AND A.Master_Code=B.Code"
      MySt = MySt & " AND B.TFunction=" & GDeclaration.ETransmissionDirection.ETDexport
      MyReturnValue = MDB.ExecuteQueryWithResult(MySt, MyDBResult, MyNbrRecord)

      ' AndAlso keeps the column read from running when the query failed.
      If MyReturnValue AndAlso MyDBResult.get_rdoColumns("NBR").Value > 0 Then
         MyReturnValue = True
      Else
         MyReturnValue = False
      End If

      If MyDBResult IsNot Nothing Then
         MyDBResult.Close()
      End If
      IsMasterCashDeskForAccounting = MyReturnValue

   End Function
   ''' <summary>
   ''' Check if cashdesk is a central cash desk 
   ''' </summary>
   ''' <param name="CashDesk">Cashdesk object</param>
   Public Function IsCentral(ByVal CashDesk As GCashDesk, ByRef result As Boolean) As Boolean

      ' Passes the value 15 to the desk's own TypeCodeIs and returns True in every case; the
      ' answer travels only through result.
      result = CashDesk.TypeCodeIs(15)

      Return True

   End Function
   ''' <summary>
   ''' Check if CashDesk type code is corresponding to one of specified types (Central, Auxiliary, International, Airport, Edge Terminal, Mini edge terminal )
   ''' </summary>
   ''' <param name="p_cashDesk">CashDesk object</param>
   ''' <param name="pi_types">Flag type indicating which cashdesk type to test</param>
   ''' <returns>true if one of tested cashdesk type correspond, false if not or if an error occured</returns>
   Public Function TypeCodeIs(ByVal p_cashDesk As GData.GCashDesk, ByRef pi_types As Short) As Boolean
      ' Each bit of pi_types enables one type code: 1 "0-CEN", 2 "1-AUX", 4 "2-INT", 8 "3-AIC", 16
      ' "4-CDK", 32 "5-SMC"; the desk matches when its code equals one whose bit is set. Example:
      ' pi_types 6 with code "2-INT" passes the 4 test and returns True, while code "0-CEN" needs
      ' bit 1 and gives False. An empty code gives False, and pi_types is only read despite being
      ' ByRef.
      If p_cashDesk.CashDeskType_Code.Value <> "" Then
         If ((pi_types And 1) = 1) And p_cashDesk.CashDeskType_Code.Value = "0-CEN" Then
            Return True
         ElseIf ((pi_types And 2) = 2) And p_cashDesk.CashDeskType_Code.Value = "1-AUX" Then
            Return True
         ElseIf ((pi_types And 4) = 4) And p_cashDesk.CashDeskType_Code.Value = "2-INT" Then
            Return True
         ElseIf ((pi_types And 8) = 8) And p_cashDesk.CashDeskType_Code.Value = "3-AIC" Then
            Return True
         ElseIf ((pi_types And 16) = 16) And p_cashDesk.CashDeskType_Code.Value = "4-CDK" Then
            Return True
         ElseIf ((pi_types And 32) = 32) And p_cashDesk.CashDeskType_Code.Value = "5-SMC" Then
            Return True
         Else
            Return False
         End If
      Else
         Return False
      End If
   End Function

   ''' <summary>
   ''' Counts the company's CashDesk rows with Sale true whose Code passes the VBtoSQLDiff
   ''' comparison with this desk, and refuses once that count reaches Company.CashDeskLimit.
   ''' Example: with a limit of 3, a count of 2 gives True and a count of 3 gives False. A failed
   ''' query also returns False.
   ''' </summary>
   Function SaleCashDeskIsOk(ByVal CashDesk As GCashDesk, ByVal Company As GCompany) As Boolean
      Dim MyDBResult As GBasic.GMDBResultSet
      Dim ForceSale As New GBasic.GBBoolean
      Dim MyReturnValue As Boolean
      Dim MyNbrrecord As Integer
      Dim MySt As String

      MyDBResult = Nothing
      MyReturnValue = True
      ForceSale.Value = True

      MySt = " SELECT COUNT(*) AS NBR "
      MySt = MySt & " FROM CashDesk "
      MySt = MySt & " WHERE CompanyCode" & Company.Code.VBtoSQLEgal
      MySt = MySt & " AND Code" & CashDesk.Code.VBtoSQLDiff
      MySt = MySt & " AND Sale=" & ForceSale.VBtoSQL(MDB.BaseType)

      MyReturnValue = MDB.ExecuteQueryWithResult(MySt, MyDBResult, MyNbrrecord)

      If MyReturnValue = True Then
         If MyDBResult.get_rdoColumns("NBR").Value >= Company.CashDeskLimit Then
            MyReturnValue = False
         Else
            MyReturnValue = True
         End If
      End If
      If MyDBResult IsNot Nothing Then
         MyDBResult.Close()
      End If

      SaleCashDeskIsOk = MyReturnValue

   End Function

   ''' <summary>
   ''' Same count over the COrder flag, compared with Company.CDKOrderLimit using &gt; rather than
   ''' &gt;=: with a limit of 3 a count of 3 still gives True and a count of 4 gives False.
   ''' </summary>
   Function OrderCashDeskIsOk(ByVal CashDesk As GCashDesk, ByVal Company As GCompany) As Boolean
      Dim MyDBResult As GBasic.GMDBResultSet
      Dim ForceOrder As New GBasic.GBBoolean
      Dim MyReturnValue As Boolean
      Dim MyNbrrecord As Integer
      Dim MySt As String

      MyDBResult = Nothing
      MyReturnValue = True
      ForceOrder.Value = True

      MySt = " SELECT COUNT(*) AS NBR "
      MySt = MySt & " FROM CashDesk "
      MySt = MySt & " WHERE CompanyCode" & Company.Code.VBtoSQLEgal
      MySt = MySt & " AND Code" & CashDesk.Code.VBtoSQLDiff
      MySt = MySt & " AND COrder=" & ForceOrder.VBtoSQL(MDB.BaseType)

      MyReturnValue = MDB.ExecuteQueryWithResult(MySt, MyDBResult, MyNbrrecord)

      If MyReturnValue = True Then
         If MyDBResult.get_rdoColumns("NBR").Value > Company.CDKOrderLimit Then
            MyReturnValue = False
         Else
            MyReturnValue = True
         End If
      End If
      If MyDBResult IsNot Nothing Then
         MyDBResult.Close()
      End If

      OrderCashDeskIsOk = MyReturnValue

   End Function


   ' ********************************************************************************
   ' Primitives to connect / disconnect cashdesks and a sub primitive to test
   ' ********************************************************************************

   Function ConnectCashDesk(ByVal CashDesk As GCashDesk, ByVal CashDeskModel As GCashDeskModel, ByVal UserCode As GBasic.GBString, ByVal Mode As Byte) As Boolean
      ' called with mode 0 to connect a cash desk for data generation
      ' called with mode 1 to login a cashdesk
      Dim LCompanyCode As GBasic.GBString
      ' Registers the desk as open in TmpCashDeskOpen for the given mode, replacing any earlier
      ' entry for the same desk and mode. In mode 1 it also decides whether the model's TmpCDM
      ' data must be rebuilt: only when no desk of that model is open and either the model has no
      ' TmpCashDeskModelOpen row or GDI.LastUpdateDate.IsSupTo the stored open date. The open row,
      ' the model-open row and the rebuild share the one transaction begun below.
      Dim MyReturnValue As Boolean
      Dim OpenByUser As Boolean
      Dim bDoSelect As Boolean
      Dim bModelFound As Boolean
      Dim NbrCashDeskModelOpen As Integer
      Dim Companies As New GData.GCollectionGCompany
      Dim ContractCustomers As New GData.GCollectionGContractCustomer
      Dim OpenDate As New GBasic.GBDate
      Dim LastUpdateDate As New GBasic.GBDate
      Dim Pricegroups As New GData.GCollectionGPriceGroup
      Dim Tickets As New GData.GCollectionGTicket
      'Init
      OpenDate.Value = Now

      ' Despite its name LCompanyCode carries the model's Code; it fills the CashDeskModelCode
      ' column and is empty when no model is given. Mode 1 reads CashDeskModel.Code, so a model
      ' must be supplied in that mode.
      If CashDeskModel Is Nothing Then
         LCompanyCode = New GBasic.GBString
         LCompanyCode.Value = ""
      Else
         LCompanyCode = CashDeskModel.Code
      End If

      ' Only the found flag is wanted here, so the three optional outputs are passed as Nothing,
      ' which FindTmpCashDeskOpen skips.
      MyReturnValue = FindTmpCashDeskOpen(CashDesk.CompanyCode, CashDesk.Code, Mode, Nothing, Nothing, Nothing, OpenByUser)
      If MyReturnValue = False Then GoTo No_Exit

      ' An existing entry is deleted in its own transaction before the new row is added, so a desk
      ' reconnecting in the same mode ends up with a single row.
      If OpenByUser = True Then
         MyReturnValue = DisconnectCashDesk(CashDesk, Mode)
         If MyReturnValue = False Then GoTo No_Exit
      End If

      If Mode = 1 Then
         ' Counts desks already open on this model in this mode; any count above 0 leaves
         ' bDoSelect False, so the model's tmp data is rebuilt only by a desk opening it when no
         ' other is open. In mode 0 bDoSelect stays False.
         MyReturnValue = GetNbrTmpCashDeskOpen(CashDesk.CompanyCode, CashDeskModel.Code, Mode, NbrCashDeskModelOpen)
         If MyReturnValue = False Then GoTo No_Exit

         If NbrCashDeskModelOpen = 0 Then
            MyReturnValue = FindTmpCashDeskModelOpen(CashDesk.CompanyCode, CashDeskModel.Code, LastUpdateDate, bModelFound)
            If MyReturnValue = False Then GoTo No_Exit
            ' Example: the first desk of a model with no model-open row gives bDoSelect True; with
            ' an existing row the rebuild happens only when IsSupTo holds for GDI.LastUpdateDate
            ' against the stored date.
            bDoSelect = Not bModelFound Or GDI.LastUpdateDate.IsSupTo(LastUpdateDate)
         End If
      End If

      ' Every GoTo above runs before this point, so none of them leaves a transaction open.
      MyReturnValue = MDB.BeginTransaction
      If MyReturnValue = True Then MyReturnValue = AddNewTmpCashDeskOpen(CashDesk.CompanyCode, CashDesk.Code, Mode, LCompanyCode, UserCode, OpenDate, False)

      If MyReturnValue = True And bDoSelect = True Then
         ' bModelFound picks update or insert of the model-open row, which then holds OpenDate as
         ' the date a later connect compares with.
         If bModelFound = True Then
            MyReturnValue = UpdateTmpCashDeskModelOpen(CashDesk.CompanyCode, CashDeskModel.Code, OpenDate, False)
         Else
            MyReturnValue = AddNewTmpCashDeskModelOpen(CashDesk.CompanyCode, CashDeskModel.Code, OpenDate, False)
         End If
         ' GCommit False makes the tmp inserts join this transaction, and WithInsert and
         ' bDeleteBeforeInsert True clear and rewrite the model's TmpCDM rows; the collections
         ' filled here are local and dropped on return.
         If MyReturnValue = True Then MyReturnValue = GetPrivileges(CashDeskModel, Companies, ContractCustomers, Pricegroups, Tickets, True, True, False)
      End If

      MDB.EndTransaction(MyReturnValue)

No_Exit:
      ConnectCashDesk = MyReturnValue
   End Function

   ''' <summary>
   ''' Deletes this desk's TmpCashDeskOpen row for the mode in its own transaction; the model-open
   ''' row and the TmpCDM data stay for other desks of the model.
   ''' </summary>
   Function DisconnectCashDesk(ByVal CashDesk As GCashDesk, ByVal Mode As Byte) As Boolean
      DisconnectCashDesk = DeleteTmpCashDeskOpen(CashDesk.CompanyCode, CashDesk.Code, Mode, True)
   End Function

   ' ********************************************************************************
   ' Functions for cashdesk currently open
   ' ********************************************************************************

   Private Function AddNewTmpCashDeskOpen(ByVal CompanyCode As GBasic.GBString, ByVal CashdeskCode As GBasic.GBString, ByVal Mode As Byte, ByVal CashDeskModelCode As GBasic.GBString, ByVal UserCode As GBasic.GBString, ByVal OpenDate As GBasic.GBDate, ByVal GCommit As Boolean) As Boolean
      ' Writes the open-desk row; ConnectCashDesk calls it with GCommit False inside its own
      ' transaction. The function both assigns its name and returns the same value.
      Dim MySt As String
      Dim MyReturnValue As Boolean

      MyReturnValue = True

      MySt = "INSERT INTO TmpCashDeskOpen (CompanyCode,CashDeskModelCode,CashDeskCode,UserCode,OpenDate,Mode)"
      MySt = MySt & " VALUES (" & CompanyCode.VBtoSQL
      MySt = MySt & "," & CashDeskModelCode.VBtoSQL
      MySt = MySt & "," & CashdeskCode.VBtoSQL
      MySt = MySt & "," & UserCode.VBtoSQL
      MySt = MySt & "," & OpenDate.DateTimeVBtoSQL(MDB.BaseType)
      MySt = MySt & "," & CStr(Mode)
      MySt = MySt & ")"
      If GCommit = True Then MyReturnValue = MDB.BeginTransaction
      If MyReturnValue = True Then MyReturnValue = MDB.ExecuteQuery(MySt)
      If GCommit = True Then MDB.EndTransaction(MyReturnValue)
      If MyReturnValue = False Then
         GDI.Error.Class = "GMCashDesk"
         GDI.Error.Method = "AddNewTmpCashDeskOpen"
         GDI.Error.Info = CompanyCode.Value & " " & CashdeskCode.Value & " " & CStr(Mode)
      End If

      AddNewTmpCashDeskOpen = MyReturnValue
      Return MyReturnValue

   End Function

   ''' <summary>
   ''' Removes the rows of one desk in one mode; the same desk open in the other mode keeps its row.
   ''' </summary>
   Private Function DeleteTmpCashDeskOpen(ByVal CompanyCode As GBasic.GBString, ByVal CashdeskCode As GBasic.GBString, ByVal Mode As Byte, ByVal GCommit As Boolean) As Boolean
      Dim MySt As String
      Dim MyReturnValue As Boolean

      MyReturnValue = True

      MySt = "DELETE FROM TmpCashDeskOpen WHERE CompanyCode" & CompanyCode.VBtoSQLEgal
      MySt = MySt & " AND CashDeskCode" & CashdeskCode.VBtoSQLEgal
      MySt = MySt & " AND Mode = " & CStr(Mode)
      If GCommit = True Then MyReturnValue = MDB.BeginTransaction
      If MyReturnValue = True Then MyReturnValue = MDB.ExecuteQuery(MySt)
      If GCommit = True Then MDB.EndTransaction(MyReturnValue)
      If MyReturnValue = False Then
         GDI.Error.Class = "GMCashDesk"
         GDI.Error.Method = "DeleteTmpCashDeskOpen"
         GDI.Error.Info = CompanyCode.Value & " " & CashdeskCode.Value & " " & CStr(Mode)
      End If

      DeleteTmpCashDeskOpen = MyReturnValue

   End Function

   ''' <summary>
   ''' Reports in bFound whether the desk has an open row for the mode and, when it does, fills each
   ''' output the caller did not pass as Nothing. bFound is reset first, so it is False after a
   ''' failed query too, and the return value only tells whether the query ran. Only EOF is tested,
   ''' so the variant without a row count is used.
   ''' </summary>
   Private Function FindTmpCashDeskOpen(ByVal CompanyCode As GBasic.GBString, ByVal CashdeskCode As GBasic.GBString, ByVal Mode As Byte, ByRef CashDeskModelCode As GBasic.GBString, ByRef UserCode As GBasic.GBString, ByRef OpenDate As GBasic.GBDate, ByRef bFound As Boolean) As Boolean
      Dim MyReturnValue As Boolean
      Dim MyDBResult As GBasic.GMDBResultSet = Nothing
      Dim MySt As String

      bFound = False
      MySt = "SELECT * FROM TmpCashDeskOpen WHERE CompanyCode" & CompanyCode.VBtoSQLEgal
      MySt = MySt & " AND CashDeskCode" & CashdeskCode.VBtoSQLEgal
      MySt = MySt & " AND Mode=" & CStr(Mode)
      MyReturnValue = MDB.ExecuteQueryWithResultNoNbr(MySt, MyDBResult)
      If MyReturnValue = True Then
         If MyDBResult.EOF = False Then
            bFound = True
            If Not CashDeskModelCode Is Nothing Then CashDeskModelCode.SQLToVB(MyDBResult.get_rdoColumns("CashDeskModelCode").Value)
            If Not UserCode Is Nothing Then UserCode.SQLToVB(MyDBResult.get_rdoColumns("UserCode").Value)
            If Not OpenDate Is Nothing Then OpenDate.SQLToVB(MyDBResult.get_rdoColumns("OpenDate").Value)
         End If
      End If
      If Not MyDBResult Is Nothing Then MyDBResult.Close() : MyDBResult = Nothing

      FindTmpCashDeskOpen = MyReturnValue

   End Function

   ''' <summary>
   ''' Counts open rows for one model and mode through COUNT(*); Nbr keeps its previous value when
   ''' the query fails.
   ''' </summary>
   Private Function GetNbrTmpCashDeskOpen(ByVal CompanyCode As GBasic.GBString, ByVal CashDeskModelCode As GBasic.GBString, ByVal Mode As Byte, ByRef Nbr As Integer) As Boolean
      Dim MyReturnValue As Boolean
      Dim MySt As String
      Dim MyDBResult As GBasic.GMDBResultSet = Nothing

      MySt = "SELECT Count(*) AS Nbr FROM TmpCashDeskOpen WHERE CompanyCode" & CompanyCode.VBtoSQLEgal
      MySt = MySt & " AND CashDeskModelCode" & CashDeskModelCode.VBtoSQLEgal
      MySt = MySt & " AND Mode=" & CStr(Mode)
      MyReturnValue = MDB.ExecuteQueryWithResultNoNbr(MySt, MyDBResult)
      If MyReturnValue Then
         Nbr = CInt(MyDBResult.get_rdoColumns("Nbr").Value)
      End If
      If Not MyDBResult Is Nothing Then MyDBResult.Close() : MyDBResult = Nothing

      GetNbrTmpCashDeskOpen = MyReturnValue

   End Function

   ' ********************************************************************************
   ' Primtives for cashdeskmodel currently open
   ' ********************************************************************************

   Private Function FindTmpCashDeskModelOpen(ByVal CompanyCode As GBasic.GBString, ByVal CashDeskModelCode As GBasic.GBString, ByRef OpenDate As GBasic.GBDate, ByRef bFound As Boolean) As Boolean
      ' Same pattern for the model-open row: bFound reset first, OpenDate filled only when a row
      ' exists and OpenDate is not Nothing. ConnectCashDesk passes a fresh GBDate, so a missing
      ' row leaves it at its initial value.
      Dim MyReturnValue As Boolean
      Dim MyDBResult As GBasic.GMDBResultSet = Nothing
      Dim MySt As String

      bFound = False
      MySt = "SELECT * FROM TmpCashDeskModelOpen WHERE CompanyCode" & CompanyCode.VBtoSQLEgal
      MySt = MySt & " AND CashDeskModelCode" & CashDeskModelCode.VBtoSQLEgal
      MyReturnValue = MDB.ExecuteQueryWithResultNoNbr(MySt, MyDBResult)
      If MyReturnValue = True Then
         If MyDBResult.EOF = False Then
            bFound = True
            If Not OpenDate Is Nothing Then OpenDate.SQLToVB(MyDBResult.get_rdoColumns("OpenDate").Value)
         End If
      End If
      If Not MyDBResult Is Nothing Then MyDBResult.Close() : MyDBResult = Nothing

      FindTmpCashDeskModelOpen = MyReturnValue

   End Function

   ''' <summary>
   ''' Inserts the model-open row with OpenDate, the date a later connect weighs against
   ''' GDI.LastUpdateDate.
   ''' </summary>
   Private Function AddNewTmpCashDeskModelOpen(ByVal CompanyCode As GBasic.GBString, ByVal CashDeskModelCode As GBasic.GBString, ByVal OpenDate As GBasic.GBDate, ByVal GCommit As Boolean) As Boolean
      Dim MySt As String
      Dim MyReturnValue As Boolean

      MyReturnValue = True

      MySt = "INSERT INTO TmpCashDeskModelOpen (CompanyCode,CashDeskModelCode,OpenDate)"
      MySt = MySt & " VALUES (" & CompanyCode.VBtoSQL
      MySt = MySt & "," & CashDeskModelCode.VBtoSQL
      MySt = MySt & "," & OpenDate.DateTimeVBtoSQL(MDB.BaseType)
      MySt = MySt & ")"
      If GCommit = True Then MyReturnValue = MDB.BeginTransaction
      If MyReturnValue = True Then MyReturnValue = MDB.ExecuteQuery(MySt)
      If GCommit = True Then MDB.EndTransaction(MyReturnValue)
      If MyReturnValue = False Then
         GDI.Error.Class = "GMCashDesk"
         GDI.Error.Method = "AddNewTmpCashDeskModelOpen"
         GDI.Error.Info = CompanyCode.Value & " " & CashDeskModelCode.Value
      End If

      AddNewTmpCashDeskModelOpen = MyReturnValue

   End Function

   ''' <summary>
   ''' Refreshes OpenDate on the model's existing open row, the path ConnectCashDesk takes when it
   ''' rebuilds data for a model that already had one.
   ''' </summary>
   Private Function UpdateTmpCashDeskModelOpen(ByVal CompanyCode As GBasic.GBString, ByVal CashDeskModelCode As GBasic.GBString, ByVal OpenDate As GBasic.GBDate, ByVal GCommit As Boolean) As Boolean
      Dim MySt As String
      Dim MyReturnValue As Boolean

      MyReturnValue = True
      MySt = "UPDATE TmpCashDeskModelOpen SET OpenDate = " & OpenDate.DateTimeVBtoSQL(MDB.BaseType)
      MySt = MySt & " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal
      MySt = MySt & " AND CashDeskModelCode" & CashDeskModelCode.VBtoSQLEgal
      If GCommit = True Then MyReturnValue = MDB.BeginTransaction
      If MyReturnValue = True Then MyReturnValue = MDB.ExecuteQuery(MySt)
      If GCommit = True Then MDB.EndTransaction(MyReturnValue)
      If MyReturnValue = False Then
         GDI.Error.Class = "GMCashDesk"
         GDI.Error.Method = "UpdateTmpCashDeskModelOpen"
         GDI.Error.Info = CompanyCode.Value & " " & CashDeskModelCode.Value
      End If
      UpdateTmpCashDeskModelOpen = MyReturnValue

   End Function

   ' ********************************************************************************
   ' Delete data in TmpCD* tables
   ' ********************************************************************************

   Private Function ResetTmpCDMTables(ByVal CompanyCode As GBasic.GBString, ByVal CashDeskModelCode As GBasic.GBString, ByVal GCommit As Boolean) As Boolean
      ' Clears the four TmpCDM tables for one model, all using the WHERE text held in Link; each
      ' delete runs only while the previous ones succeeded. GetPrivileges passes its own GCommit,
      ' which ConnectCashDesk sets to False.
      Dim MyReturnValue As Boolean
      Dim MySt As String
      Dim Link As String

      MyReturnValue = True

      Link = " WHERE CashDeskModel_CompanyCode" & CompanyCode.VBtoSQLEgal
      Link = Link & " AND CashDeskModel_Code" & CashDeskModelCode.VBtoSQLEgal
      If GCommit = True Then MyReturnValue = MDB.BeginTransaction
      ' Delete Company
      MySt = " DELETE FROM TmpCDMCompany" & Link
      If MyReturnValue = True Then MyReturnValue = MDB.ExecuteQuery(MySt)
      ' Delete ContractCustomer
      MySt = " DELETE FROM TmpCDMContractCustomer" & Link
      If MyReturnValue = True Then MyReturnValue = MDB.ExecuteQuery(MySt)
      ' Delete PriceGroup
      MySt = " DELETE FROM TmpCDMPriceGroup" & Link
      If MyReturnValue = True Then MyReturnValue = MDB.ExecuteQuery(MySt)
      ' Delete Ticket
      MySt = " DELETE FROM TmpCDMTicket" & Link
      If MyReturnValue = True Then MyReturnValue = MDB.ExecuteQuery(MySt)
      If GCommit = True Then MDB.EndTransaction(MyReturnValue)
      ResetTmpCDMTables = MyReturnValue

   End Function

   ''' <summary>
   ''' Empties the open-desk and open-model tables and all four TmpCDM tables for every company and
   ''' model, without a transaction of its own, so a caller wanting one must wrap the call. A
   ''' failure stops the remaining deletes.
   ''' </summary>
   Function ResetTmpCashDeskOpen() As Boolean
      Dim MyReturnValue As Boolean
      Dim MySt As String

      ' Delete TmpCashDeskOpen
      MySt = "DELETE FROM TmpCashDeskOpen"
      MyReturnValue = MDB.ExecuteQuery(MySt)
      ' at the start, may be none in progress. Delete TmpCashDeskModelOPen
      MySt = "DELETE FROM TmpCashDeskModelOpen"
      If MyReturnValue = True Then MyReturnValue = MDB.ExecuteQuery(MySt)
      ' Delete Company
      MySt = "DELETE FROM TmpCDMCompany"
      If MyReturnValue = True Then MyReturnValue = MDB.ExecuteQuery(MySt)
      ' Delete ContractCustomer
      MySt = "DELETE FROM TmpCDMContractCustomer"
      If MyReturnValue = True Then MyReturnValue = MDB.ExecuteQuery(MySt)
      ' Delete PriceGroup
      MySt = "DELETE FROM TmpCDMPriceGroup"
      If MyReturnValue = True Then MyReturnValue = MDB.ExecuteQuery(MySt)
      ' Delete Ticket
      MySt = "DELETE FROM TmpCDMTicket"
      If MyReturnValue = True Then MyReturnValue = MDB.ExecuteQuery(MySt)
      ResetTmpCashDeskOpen = MyReturnValue

   End Function

   ' get all the cashdesks of a company
   Public Function GetAllCashDesks(ByVal p_companyCode As GBasic.GBString, ByRef p_cashDesks As GCollectionGCashDesk) As Boolean
      ' Adds each desk of the company, ordered by Code, to p_cashDesks keyed by its Code; the
      ' collection must exist and is not cleared. Only thirteen basic columns are copied, not the
      ' automat and flag columns InitCashDesk handles. The result is True when the query ran and
      ' the collection holds at least one desk afterwards, which with a pre-filled collection can
      ' be True even when this company has none.
      Dim DBResult As GBasic.GMDBResultSet = Nothing
      Dim NbrRecord As Integer
      Dim MySt As String
      Dim MyReturnValue As Boolean
      Dim MyCashDesk As New GCashDesk

      MyReturnValue = True

      MySt = "SELECT * "
      MySt = MySt & " FROM CashDesk"
      MySt = MySt & " WHERE CompanyCode = " & p_companyCode.VBtoSQL
      MySt = MySt & " ORDER BY Code"
      MyReturnValue = MDB.ExecuteQueryWithResult(MySt, DBResult, NbrRecord)

      If MyReturnValue = True Then
         If NbrRecord <> 0 Then
            While DBResult.EOF = False
               ' A new GCashDesk per row keeps the entries distinct; the instance created with the
               ' declaration is replaced before it is ever used.
               MyCashDesk = New GCashDesk()

               MyCashDesk.Calendar_Code.SQLToVB(DBResult.get_rdoColumns("Calendar_Code").Value)
               MyCashDesk.Calendar_CompanyCode.SQLToVB(DBResult.get_rdoColumns("Calendar_CompanyCode").Value)
               MyCashDesk.Calendar_Type.SQLToVB(DBResult.get_rdoColumns("Calendar_Type").Value)
               MyCashDesk.CashDeskModel_Code.SQLToVB(DBResult.get_rdoColumns("CashDeskModel_Code").Value)
               MyCashDesk.CashDeskModel_CompanyCode.SQLToVB(DBResult.get_rdoColumns("CashDeskModel_CompanyCode").Value)
               MyCashDesk.Code.SQLToVB(DBResult.get_rdoColumns("Code").Value)
               MyCashDesk.CompanyCode.SQLToVB(DBResult.get_rdoColumns("CompanyCode").Value)
               MyCashDesk.InsertDate.SQLToVB(DBResult.get_rdoColumns("InsertDate").Value)
               MyCashDesk.Label.SQLToVB(DBResult.get_rdoColumns("Label").Value)
               MyCashDesk.lockKey.SQLToVB(DBResult.get_rdoColumns("lockKey").Value)
               MyCashDesk.Sale.SQLToVB(DBResult.get_rdoColumns("Sale").Value, MDB.BaseType)
               MyCashDesk.TicketMachine.SQLToVB(DBResult.get_rdoColumns("TicketMachine").Value, MDB.BaseType)
               MyCashDesk.UpdateDate.SQLToVB(DBResult.get_rdoColumns("UpdateDate").Value)

               p_cashDesks.Add(MyCashDesk, MyCashDesk.Code.Value)
               ' next recordset
               DBResult.MoveNext()
            End While
         End If
      Else
         GDI.Error.Class = "GMCashDesk"
         GDI.Error.Method = "GetAllCashDesks"
         GDI.Error.Info = p_companyCode.Value
      End If

      If Not DBResult Is Nothing Then
         DBResult.Close()
         DBResult = Nothing
      End If

      If MyReturnValue = True And Not p_cashDesks.Count = 0 Then
         Return True
      Else
         Return False
      End If

   End Function
   ''' <summary>
   ''' Add a new cash desk type in database
   ''' </summary>
   ''' <param name="p_cashDeskType">CashDeskType object to add in database</param>
   ''' <param name="pb_commit">Is transaction already in progress ?</param>
   ''' <returns>Returns true or false if an error occured</returns>
   Public Function AddNewCashDeskType(ByVal p_cashDeskType As GData.GCashDeskType, ByVal pb_commit As Boolean) As Boolean
      ' Inserts a CashDeskType row; pb_commit plays the role GCommit plays elsewhere, True making
      ' this call begin and end the transaction itself.
      Dim MySt As String
      Dim MyReturnValue As Boolean

      MyReturnValue = True
      MySt = "INSERT INTO CashDeskType (Code,Label,IsSystem,CDTCodeModel)"
      MySt = MySt & " VALUES("
      MySt = MySt & p_cashDeskType.Code.VBtoSQL
      MySt = MySt & ", " & p_cashDeskType.Label.VBtoSQL
      MySt = MySt & ", " & p_cashDeskType.IsSystem.VBtoSQL(MDB.BaseType)
      MySt = MySt & ", " & p_cashDeskType.CDTCodeModel.VBtoSQL
      MySt = MySt & ")"

      If pb_commit = True Then MyReturnValue = MDB.BeginTransaction
      If MyReturnValue = True Then MyReturnValue = MDB.ExecuteQuery(MySt)
      If pb_commit = True Then MDB.EndTransaction(MyReturnValue)
      If MyReturnValue = False Then
         GDI.Error.Class = "GMCashDesk"
         GDI.Error.Method = "AddNewCashDeskType"
         GDI.Error.Info = p_cashDeskType.Code.Value
      End If

      AddNewCashDeskType = MyReturnValue
   End Function
   ''' <summary>
   ''' Update a cashdesk type in Database
   ''' </summary>
   ''' <param name="p_cashDeskType">cashdesktype object to update</param>
   ''' <param name="pb_commit">Is transaction already in progress</param>
   ''' <returns>Returns true or false if an error occured</returns>
   Public Function UpdateCashDeskType(ByVal p_cashDeskType As GData.GCashDeskType, ByVal pb_commit As Boolean) As Boolean
      ' Updates the label, IsSystem flag and CDTCodeModel of the type found by Code; the code
      ' itself is never changed.
      Dim MySt As String
      Dim MyReturnValue As Boolean = True

      MySt = "UPDATE CashDeskType SET"
      MySt = MySt & " Label=" & p_cashDeskType.Label.VBtoSQL
      MySt = MySt & ", IsSystem = " & p_cashDeskType.IsSystem.VBtoSQL(MDB.BaseType)
      MySt = MySt & ", CDTCodeModel=" & p_cashDeskType.CDTCodeModel.VBtoSQL
      MySt = MySt & " WHERE Code" & p_cashDeskType.Code.VBtoSQLEgal

      If pb_commit = True Then MyReturnValue = MDB.BeginTransaction
      If MyReturnValue = True Then MyReturnValue = MDB.ExecuteQuery(MySt)
      If pb_commit = True Then MDB.EndTransaction(MyReturnValue)
      If MyReturnValue = False Then
         GDI.Error.Class = "GMCashDesk"
         GDI.Error.Method = "UpdateCashDeskType"
         GDI.Error.Info = p_cashDeskType.Code.Value
      End If

      Return MyReturnValue
   End Function
   ''' <summary>
   ''' Delete a cashdesktype
   ''' </summary>
   ''' <param name="p_cashDeskType">CashDeskType object to delete</param>
   ''' <param name="pb_commit">Is transaction already in progress ?</param>
   ''' <returns>Return true or false if an error occured</returns>
   Public Function DeleteCashDeskType(ByVal p_cashDeskType As GData.GCashDeskType, ByVal pb_commit As Boolean) As Boolean
      ' Deletes every CashDesk row of the type before the type row, in one transaction when
      ' pb_commit is True. Only CashDesk rows go: the sale-profile, Transmission and CoderHeating
      ' rows that DeleteCashDesk also clears are left as they are.
      Dim MySt As String
      Dim MyReturnValue As Boolean = True

      If pb_commit = True Then MyReturnValue = MDB.BeginTransaction
      ' Delete all the cashDesk with this type
      MySt = "DELETE FROM CashDesk"
      MySt = MySt & " WHERE CashDeskType_Code" & p_cashDeskType.Code.VBtoSQLEgal

      If MyReturnValue = True Then MyReturnValue = MDB.ExecuteQuery(MySt)

      MySt = "DELETE FROM CashDeskType"
      MySt = MySt & " WHERE Code" & p_cashDeskType.Code.VBtoSQLEgal

      If MyReturnValue = True Then MyReturnValue = MDB.ExecuteQuery(MySt)

      If pb_commit = True Then MDB.EndTransaction(MyReturnValue)
      If MyReturnValue = False Then
         GDI.Error.Class = "GMCashDesk"
         GDI.Error.Method = "DeleteCashDeskType"
         GDI.Error.Info = p_cashDeskType.Code.Value
      End If

      Return MyReturnValue
   End Function
   ''' <summary>
   ''' Find a cash desk type in database
   ''' </summary>
   ''' <param name="Code">Code of cashDesktype to find</param>
   ''' <param name="CashDeskType">returned cash desk type object</param>
   ''' <returns>returns true or false if an error occured</returns>
   Function FindCashDeskType(ByVal Code As GBasic.GBString, ByRef CashDeskType As GCashDeskType) As Boolean
      ' Reads one type by Code into CashDeskType through InitCashDeskType; a count other than one
      ' logs EFindCashDeskType and returns False, and the set is closed only when the query ran.
      Dim MyDBResult As GBasic.GMDBResultSet = Nothing
      Dim MyReturnValue As Boolean = True
      Dim MyNbrRecord As Integer
      Dim MySt As String

      MySt = "SELECT Code,Label,IsSystem,CDTCodeModel"
      MySt = MySt & " FROM CashDeskType "
      MySt = MySt & " WHERE Code" & Code.VBtoSQLEgal
      MyReturnValue = MDB.ExecuteQueryWithResult(MySt, MyDBResult, MyNbrRecord)

      If MyReturnValue = True Then
         If MyNbrRecord <> 1 Then
            GDI.Error.Init(MMessage, 11, Error_Renamed.EFindCashDeskType, GBasic.GDeclaration.EErrorLevel.EInfo, "GMCashDesk", "FindCashDesk", Code.Value)
            MyReturnValue = False
         Else
            InitCashDeskType(MyDBResult, CashDeskType)
         End If
         MyDBResult.Close()
         MyDBResult = Nothing
      End If

      FindCashDeskType = MyReturnValue

   End Function
   ''' <summary>
   ''' Initialize Cashdesk type data
   ''' </summary>
   ''' <param name="MyResult">database query dbresult that contains data</param>
   ''' <param name="CashDeskType">Cashdesktype object to initialize</param>
   Private Sub InitCashDeskType(ByVal MyResult As GBasic.GMDBResultSet, ByRef CashDeskType As GCashDeskType)

      ' Copies the four columns selected by FindCashDeskType from the current row; that SELECT
      ' list must keep naming all four.
      CashDeskType.Code.SQLToVB(MyResult.get_rdoColumns("Code").Value)
      CashDeskType.Label.SQLToVB(MyResult.get_rdoColumns("Label").Value)
      CashDeskType.IsSystem.SQLToVB(MyResult.get_rdoColumns("IsSystem").Value, MDB.BaseType)
      CashDeskType.CDTCodeModel.SQLToVB(MyResult.get_rdoColumns("CDTCodeModel").Value)

   End Sub

   ''' <summary>
   ''' Finds a desk code from company and lock key. When several desks of the company share the key,
   ''' the Code of the first row returned is used; none logs EGetCashdeskCode and returns False,
   ''' leaving CashdeskCode unchanged.
   ''' </summary>
   Function GetCashdeskCode(ByVal CompanyCode As GBasic.GBString, ByVal lockKey As GBasic.GBString, ByRef CashdeskCode As GBasic.GBString) As Boolean
      Dim MyReturnValue As Boolean
      Dim MyDBResult As GBasic.GMDBResultSet
      Dim MyNbrRecord As Integer
      Dim MySt As String

      MyDBResult = Nothing
      MyReturnValue = True

      MySt = "SELECT Code FROM CashDesk WHERE CompanyCode" & CompanyCode.VBtoSQLEgal
      MySt = MySt & " AND LockKey" & lockKey.VBtoSQLEgal
      MyReturnValue = MDB.ExecuteQueryWithResult(MySt, MyDBResult, MyNbrRecord)
      If MyReturnValue = True Then
         If MyNbrRecord = 0 Then
            GDI.Error.Init(MMessage, 11, Error_Renamed.EGetCashdeskCode, GBasic.GDeclaration.EErrorLevel.EInfo, "GMCashDesk", "GetCashdeskCode", lockKey.Value)
            MyReturnValue = False
         Else
            CashdeskCode.SQLToVB(MyDBResult.get_rdoColumns("Code").Value)
         End If
      End If

      If Not MyDBResult Is Nothing Then MyDBResult.Close() : MyDBResult = Nothing
      GetCashdeskCode = MyReturnValue

   End Function

   ''' <summary>
   ''' Retrieve the cashdesk sale profiles linked to this cashdesk
   ''' </summary>
   ''' <param name="CashDesk">Cash desk</param>
   ''' <returns>Sale profiles linked to <paramref name="CashDesk">CashDesk</paramref></returns>
   Function GetCashDeskSaleProfiles(ByVal CashDesk As GCashDesk) As List(Of GBasic.GCodeAndCompany)
      ' Returns Nothing when the query fails and an empty list when the desk has no sale profile.
      ' Each row becomes a GCodeAndCompany holding the model's company and code; one GBString is
      ' reused only to convert the two column values, and its string Value is copied into each new
      ' object, so entries stay independent.
      Dim MyReturnValue As Boolean
      Dim MyDBResult As GBasic.GMDBResultSet
      Dim MyNbrRecord As Integer
      Dim MySt As String
      Dim SaleProfiles As List(Of GBasic.GCodeAndCompany)

      MyDBResult = Nothing
      SaleProfiles = Nothing
      MySt = "SELECT * FROM CashDeskSaleProfile WHERE CompanyCode" & CashDesk.CompanyCode.VBtoSQLEgal
      MySt = MySt & " AND CashDesk_Code" & CashDesk.Code.VBtoSQLEgal

      MyReturnValue = MDB.ExecuteQueryWithResult(MySt, MyDBResult, MyNbrRecord)

      Dim cashDeskModel As New GBasic.GBString

      If MyReturnValue = True Then
         SaleProfiles = New List(Of GBasic.GCodeAndCompany)

         While (MyDBResult.EOF = False)
            Dim cdm As New GBasic.GCodeAndCompany
            ' Initialize one sale profile at the time and add it to the collection
            cashDeskModel.SQLToVB(MyDBResult.get_rdoColumns("CashDeskModel_CompanyCode").Value)
            cdm.CompanyCode = cashDeskModel.Value
            cashDeskModel.SQLToVB(MyDBResult.get_rdoColumns("CashDeskModel_Code").Value)
            cdm.Code = cashDeskModel.Value

            SaleProfiles.Add(cdm)
            MyDBResult.MoveNext()
         End While
      End If

      If Not MyDBResult Is Nothing Then MyDBResult.Close() : MyDBResult = Nothing
      Return SaleProfiles
   End Function
   ''' <summary>
   ''' Link sale profiles to a cash desk
   ''' </summary>
   ''' <param name="CashDesk">Cash desk</param>
   ''' <param name="SaleProfiles">Sale Profiles</param>
   ''' <param name="GCommit">Is transaction already in progress</param>
   ''' <returns>True if everything suceedeed. False otherwise.</returns>
   Function LinkSaleProfiles(ByVal CashDesk As GCashDesk, ByVal SaleProfiles As List(Of GBasic.GCodeAndCompany), ByVal GCommit As Boolean) As Boolean
      ' Inserts one CashDeskSaleProfile row per item, pairing the desk with each model key;
      ' existing rows are not cleared first. After a failure the loop keeps iterating but skips
      ' the remaining inserts, and False reaches EndTransaction. An empty list inserts nothing and
      ' returns True.
      Dim MyReturnValue As Boolean
      Dim MySt As String

      MyReturnValue = True

      If GCommit = True Then
         MyReturnValue = MDB.BeginTransaction
      End If

      For Each salePro As GBasic.GCodeAndCompany In SaleProfiles
         If MyReturnValue = True Then
            MySt = "INSERT INTO CashDeskSaleProfile (CompanyCode,CashDesk_Code,CashDeskModel_CompanyCode,CashDeskModel_Code)"
            MySt = MySt & " VALUES (" & CashDesk.CompanyCode.VBtoSQL
            MySt = MySt & "," & CashDesk.Code.VBtoSQL
            MySt = MySt & "," & (New GBasic.GBString(salePro.CompanyCode)).VBtoSQL
            MySt = MySt & "," & (New GBasic.GBString(salePro.Code)).VBtoSQL
            MySt = MySt & ")"
            MyReturnValue = MDB.ExecuteQuery(MySt)
         End If
      Next
      If GCommit = True Then
         MDB.EndTransaction(MyReturnValue)
      End If

      Return MyReturnValue
   End Function
   ''' <summary>
   ''' Unlink all sale profiles linked to the cash desk
   ''' </summary>
   ''' <param name="CashDesk">Cash desk</param>
   ''' <param name="GCommit">Is transaction already in progress</param>
   ''' <returns>True if everything suceedeed. False otherwise.</returns>
   Function UnlinkSaleProfiles(ByVal CashDesk As GCashDesk, ByVal GCommit As Boolean) As Boolean
      ' Deletes all sale-profile rows of the desk, the same statement DeleteCashDesk runs first;
      ' calling it and then LinkSaleProfiles in one transaction replaces the desk's whole profile
      ' list.
      Dim MyReturnValue As Boolean
      Dim MySt As String

      'Init
      MyReturnValue = True

      If GCommit = True Then
         MyReturnValue = MDB.BeginTransaction
      End If

      If MyReturnValue = True Then
         MySt = "DELETE FROM CashDeskSaleProfile WHERE CompanyCode" & CashDesk.CompanyCode.VBtoSQLEgal
         MySt = MySt & " AND CashDesk_Code" & CashDesk.Code.VBtoSQLEgal

         MyReturnValue = MDB.ExecuteQuery(MySt)
      End If

      If GCommit = True Then
         MDB.EndTransaction(MyReturnValue)
      End If

      Return MyReturnValue
   End Function

End Class
