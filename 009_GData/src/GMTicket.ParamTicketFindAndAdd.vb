' Reads and inserts rows of the ParamTicket table through the shared GGlobal.MDB connection. The
' two finders send the same SELECT column list and differ only in their WHERE clause. Each row
' they return is passed to InitParamTicket, which copies the columns by name into a new
' GParamTicket that is added to the result collection. AddNewParamTicket does the reverse: it
' turns each GParamTicket field into an SQL literal inside one INSERT, and can run that INSERT in
' its own transaction. A failed finder returns Nothing; a failed insert returns False and fills
' GGlobal.GDI.Error.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports GBasic
Partial Class GMTicket
	
	'Find ParamTicket with ExternalRef
    Public Function FindParamTicketByExternalRef(ByVal ExternalRef As GBasic.GBString) As GGenericCollection(Of GParamTicket)
		' Returns every ParamTicket row whose ExternalRef matches the given value exactly. The
		' result is Nothing when the query fails, and an empty collection when the query succeeds
		' but finds no rows, so callers must check for both cases.
		Dim Result As Boolean
		Dim myResults As GMDBResultSet = Nothing
		Dim myCount As Integer
		Dim RTicket As GGenericCollection(Of GParamTicket) = Nothing
		Dim GSQL As String
		
		Result = True
		' This column list must include every column that InitParamTicket reads by name. Dropping
		' a column here, or renaming one without changing InitParamTicket, makes the column lookup
		' for that row fail. The list is kept the same as in FindParamTicketByProductExternalRef.
		GSQL = " SELECT CompanyCode,PriceGroup_CompanyCode,PriceGroup_Code,Ticket_CompanyCode,Ticket_Code,Ticket_MinUnit,ValidityDateType,Duration,"
		GSQL = GSQL & "DurationUnit,WithoutUsage,ValidityDate,EndSeason,Printable,OnePrinting,Duplicate,PriceMode,"
		GSQL = GSQL & "Tax_CompanyCode,TaxCode,DefaultPrice,ProrataPrice,Discount,Valid,VariableSupport,"
		GSQL = GSQL & "Calendar_CompanyCode,Calendar_Code,Calendar_Type,SaleValidityRule,"
        GSQL = GSQL & "Support_CompanyCode,Support_Code,CRetraining,CRetrainingType,CDuplicate,"
		GSQL = GSQL & "CSupport_CompanyCode,CSupport_Code,CVariableSupport,"
		GSQL = GSQL & "RefundTicket_CompanyCode,RefundTicket_Code,RefundTicket_MinUnit,"
        GSQL = GSQL & "ReloadGroupTicket_CompanyCode,ReloadGroupTicket_Code, PermissionType, PermissionNumberOfUnits,"
		GSQL = GSQL & "DuplicatePrintingFormat_Code,DuplicatePrintingFormat_CompanyCode,ExternalRef,DepositAllowed,B2CRequired,"
		GSQL = GSQL & "PaylaterContractOver_CompanyCode,PaylaterContractOver_Code,PaylaterContractOver_Type,PaylaterContractRefund_CompanyCode,"
		GSQL = GSQL & "PaylaterContractRefund_Code,PaylaterContractRefund_Type,LinkedCancelable,TomorrowSaleAllowed,DepositRequired"
		GSQL = GSQL & " FROM ParamTicket"
		' No operator is written after "ExternalRef", so the string from VBtoSQLEgal has to supply
		' both the comparison and the SQL literal of the value.
		GSQL = GSQL & " WHERE ExternalRef" & ExternalRef.VBtoSQLEgal
		
		' ExecuteQueryWithResult opens the result set into myResults and the row count into
		' myCount. Its Boolean result decides whether any rows are read at all.
		Result = GGlobal.MDB.ExecuteQueryWithResult(GSQL, myResults, myCount)
		If Result Then
            ' The collection is created only after a successful query. That is how a caller can
            ' tell a failed query (Nothing) from a query with no matches (empty collection).
            RTicket = New GGenericCollection(Of GParamTicket)
            Dim myParamTicket As GParamTicket
			' Each pass builds a fresh GParamTicket so no object is shared between rows. MoveNext
			' at the end of the pass is the only thing that moves the loop toward EOF.
			Do While Not myResults.EOF
                myParamTicket = New GParamTicket
                InitParamTicket(myResults, myParamTicket)
                RTicket.Add(myParamTicket)
				myResults.MoveNext()
			Loop 
		End If
		
		' The result set is closed whenever one was returned, whether the query reported success
		' or failure.
		If Not myResults Is Nothing Then
			myResults.Close()
		End If
		FindParamTicketByExternalRef = RTicket
	End Function
	
	'Find ParamTicket with ProductExternalRef
    Public Function FindParamTicketByProductExternalRef(ByVal ExternalRef As GBasic.GBString) As GGenericCollection(Of GParamTicket)
		' Returns the ParamTicket rows whose ExternalRef starts with a marker built from a product
		' reference. The result is Nothing on query failure and an empty collection when nothing
		' matches, the same as in FindParamTicketByExternalRef.
		Dim Result As Boolean
		Dim myResults As GMDBResultSet = Nothing
		Dim myCount As Integer
		Dim RTicket As GGenericCollection(Of GParamTicket) = Nothing
		Dim GSQL As String
		
		Result = True
		
		' the code is structured as follow : *productExternalRef/ticketName/timeCode
		
		ExternalRef.Value = "*" & ExternalRef.Value
		
		' At this point ExternalRef.Value already has the "*" prefix, so an input of "ABC" is
		' searched as "*ABC". The change is made to the object passed in. The select list is the
		' same as in FindParamTicketByExternalRef, because InitParamTicket reads the same columns.
		GSQL = " SELECT CompanyCode,PriceGroup_CompanyCode,PriceGroup_Code,Ticket_CompanyCode,Ticket_Code,Ticket_MinUnit,ValidityDateType,Duration,"
		GSQL = GSQL & "DurationUnit,WithoutUsage,ValidityDate,EndSeason,Printable,OnePrinting,Duplicate,PriceMode,"
		GSQL = GSQL & "Tax_CompanyCode,TaxCode,DefaultPrice,ProrataPrice,Discount,Valid,VariableSupport,"
		GSQL = GSQL & "Calendar_CompanyCode,Calendar_Code,Calendar_Type,SaleValidityRule,"
       
        GSQL = GSQL & "Support_CompanyCode,Support_Code,CRetraining,CRetrainingType,CDuplicate,"
		GSQL = GSQL & "CSupport_CompanyCode,CSupport_Code,CVariableSupport,"
		GSQL = GSQL & "RefundTicket_CompanyCode,RefundTicket_Code,RefundTicket_MinUnit,"
        GSQL = GSQL & "ReloadGroupTicket_CompanyCode,ReloadGroupTicket_Code, PermissionType, PermissionNumberOfUnits,"
        GSQL = GSQL & "DuplicatePrintingFormat_Code,DuplicatePrintingFormat_CompanyCode,ExternalRef,DepositAllowed,B2CRequired,"
		GSQL = GSQL & "PaylaterContractOver_CompanyCode,PaylaterContractOver_Code,PaylaterContractOver_Type,PaylaterContractRefund_CompanyCode,"
		GSQL = GSQL & "PaylaterContractRefund_Code,PaylaterContractRefund_Type,LinkedCancelable,TomorrowSaleAllowed,DepositRequired"
		GSQL = GSQL & " FROM ParamTicket"
        ' TranslateLikeCriteria builds the operand for LIKE from the prefixed value, so the
        ' pattern that is sent depends on how that method treats "*" and its False argument.
        GSQL = GSQL & " WHERE ExternalRef LIKE " & ExternalRef.TranslateLikeCriteria(False)
		
        Result = GGlobal.MDB.ExecuteQueryWithResult(GSQL, myResults, myCount)
		If Result Then
            ' As in the other finder, the collection exists only on success, and every row
            ' produces its own GParamTicket.
            RTicket = New GGenericCollection(Of GParamTicket)
            Dim myParamTicket As GParamTicket
			Do While Not myResults.EOF
                myParamTicket = New GParamTicket
                InitParamTicket(myResults, myParamTicket)
                RTicket.Add(myParamTicket)
				myResults.MoveNext()
			Loop 
		End If
		
		' The result set is closed even when the query failed, as long as one was returned.
		If Not myResults Is Nothing Then
			myResults.Close()
		End If
		FindParamTicketByProductExternalRef = RTicket
	End Function
	
	'Init a ParamTicket
    Private Sub InitParamTicket(ByVal MyResult As GMDBResultSet, ByRef ParamTicket As GParamTicket)
        ' Copies the current row of MyResult into ParamTicket without moving the cursor; the
        ' caller's loop advances it. Columns are looked up by name, so their order in the SELECT
        ' does not matter, but each of them must be present.
        ParamTicket.CompanyCode.SQLToVB(MyResult.rdoColumns("CompanyCode").Value)
        ParamTicket.PriceGroup_CompanyCode.SQLToVB(MyResult.rdoColumns("PriceGroup_CompanyCode").Value)
        ParamTicket.PriceGroup_Code.SQLToVB(MyResult.rdoColumns("PriceGroup_Code").Value)
        ParamTicket.Ticket_CompanyCode.SQLToVB(MyResult.rdoColumns("Ticket_CompanyCode").Value)
        ParamTicket.Ticket_Code.SQLToVB(MyResult.rdoColumns("Ticket_Code").Value)
        ' Fields such as Ticket_MinUnit, ValidityDateType and DurationUnit are assigned the raw
        ' column value directly. Option Strict Off lets that value convert late-bound to the
        ' field's type, instead of going through an SQLToVB wrapper.
        ParamTicket.Ticket_MinUnit = MyResult.rdoColumns("Ticket_MinUnit").Value
        ParamTicket.ValidityDateType = MyResult.rdoColumns("ValidityDateType").Value
        ParamTicket.Duration.SQLToVB(MyResult.rdoColumns("Duration").Value)
        ParamTicket.DurationUnit = MyResult.rdoColumns("DurationUnit").Value
        ' These SQLToVB calls also receive GGlobal.MDB.BaseType, so their conversion can depend on
        ' the database engine. AddNewParamTicket passes the same BaseType when it writes these
        ' fields.
        ParamTicket.WithoutUsage.SQLToVB(MyResult.rdoColumns("WithoutUsage").Value, GGlobal.MDB.BaseType)
        ' ValidityDate is read without BaseType here, but on insert it is written with
        ' DateVBtoSQL(BaseType).
        ParamTicket.ValidityDate.SQLToVB(MyResult.rdoColumns("ValidityDate").Value)
        ParamTicket.EndSeason.SQLToVB(MyResult.rdoColumns("EndSeason").Value, GGlobal.MDB.BaseType)
        ParamTicket.Printable.SQLToVB(MyResult.rdoColumns("Printable").Value, GGlobal.MDB.BaseType)
        ParamTicket.OnePrinting.SQLToVB(MyResult.rdoColumns("OnePrinting").Value, GGlobal.MDB.BaseType)
        ParamTicket.Duplicate.SQLToVB(MyResult.rdoColumns("Duplicate").Value, GGlobal.MDB.BaseType)
        ParamTicket.PriceMode = MyResult.rdoColumns("PriceMode").Value
        ParamTicket.Tax_CompanyCode.SQLToVB(MyResult.rdoColumns("Tax_CompanyCode").Value)
        ParamTicket.TaxCode.SQLToVB(MyResult.rdoColumns("TaxCode").Value)
        ParamTicket.DefaultPrice.SQLToVB(MyResult.rdoColumns("DefaultPrice").Value, GGlobal.MDB.BaseType)
        ParamTicket.ProrataPrice.SQLToVB(MyResult.rdoColumns("ProrataPrice").Value, GGlobal.MDB.BaseType)
        ParamTicket.Discount.SQLToVB(MyResult.rdoColumns("Discount").Value, GGlobal.MDB.BaseType)
        ParamTicket.Valid.SQLToVB(MyResult.rdoColumns("Valid").Value, GGlobal.MDB.BaseType)
        ParamTicket.VariableSupport.SQLToVB(MyResult.rdoColumns("VariableSupport").Value, GGlobal.MDB.BaseType)
        ParamTicket.Calendar_CompanyCode.SQLToVB(MyResult.rdoColumns("Calendar_CompanyCode").Value)
        ParamTicket.Calendar_Code.SQLToVB(MyResult.rdoColumns("Calendar_Code").Value)
        ParamTicket.Calendar_Type.SQLToVB(MyResult.rdoColumns("Calendar_Type").Value)
        ParamTicket.SaleValidityRule = MyResult.rdoColumns("SaleValidityRule").Value
        ParamTicket.Support_CompanyCode.SQLToVB(MyResult.rdoColumns("Support_CompanyCode").Value)
        ParamTicket.Support_Code.SQLToVB(MyResult.rdoColumns("Support_Code").Value)
        ParamTicket.CRetraining.SQLToVB(MyResult.rdoColumns("CRetraining").Value, GGlobal.MDB.BaseType)
        ParamTicket.CRetrainingType = MyResult.rdoColumns("CRetrainingType").Value
        ParamTicket.CDuplicate.SQLToVB(MyResult.rdoColumns("CDuplicate").Value, GGlobal.MDB.BaseType)
        ParamTicket.CSupport_CompanyCode.SQLToVB(MyResult.rdoColumns("CSupport_CompanyCode").Value)
        ParamTicket.CSupport_Code.SQLToVB(MyResult.rdoColumns("CSupport_Code").Value)
        ParamTicket.CVariableSupport.SQLToVB(MyResult.rdoColumns("CVariableSupport").Value, GGlobal.MDB.BaseType)
        ParamTicket.RefundTicket_CompanyCode.SQLToVB(MyResult.rdoColumns("RefundTicket_CompanyCode").Value)
        ParamTicket.RefundTicket_Code.SQLToVB(MyResult.rdoColumns("RefundTicket_Code").Value)
        ' RefundTicket_MinUnit goes through SQLToVB, unlike Ticket_MinUnit, which is assigned
        ' directly.
        ParamTicket.RefundTicket_MinUnit.SQLToVB(MyResult.rdoColumns("RefundTicket_MinUnit").Value)

        ParamTicket.ReloadGroupTicket_CompanyCode.SQLToVB(MyResult.rdoColumns("ReloadGroupTicket_CompanyCode").Value)
        ParamTicket.ReloadGroupTicket_Code.SQLToVB(MyResult.rdoColumns("ReloadGroupTicket_Code").Value)
        ' PermissionType is the only directly assigned column with a NULL default. A NULL gives
        ' ETicketPermissionType.ETPTNone; any other value is converted late-bound, which Option Strict
        ' Off allows.
        ParamTicket.PermissionType = IIf(IsDBNull(MyResult.rdoColumns("PermissionType").Value) = True, GDeclaration.ETicketPermissionType.ETPTNone, MyResult.rdoColumns("PermissionType").Value)
        ParamTicket.PermissionNumberOfUnits.SQLToVB(MyResult.rdoColumns("PermissionNumberOfUnits").Value)

        ParamTicket.DuplicatePrintingFormat_Code.SQLToVB(MyResult.rdoColumns("DuplicatePrintingFormat_Code").Value)
        ParamTicket.DuplicatePrintingFormat_CompanyCode.SQLToVB(MyResult.rdoColumns("DuplicatePrintingFormat_CompanyCode").Value)
        ' ExternalRef is read back as stored, so rows found by FindParamTicketByProductExternalRef
        ' keep their leading "*" in this field.
        ParamTicket.ExternalRef.SQLToVB(MyResult.rdoColumns("ExternalRef").Value)
        ' DepositAllowed, B2CRequired, LinkedCancelable, TomorrowSaleAllowed and DepositRequired
        ' are read without BaseType. AddNewParamTicket, however, writes them with BaseType.
        ParamTicket.DepositAllowed.SQLToVB(MyResult.rdoColumns("DepositAllowed").Value)
        ParamTicket.B2CRequired.SQLToVB(MyResult.rdoColumns("B2CRequired").Value)
        ParamTicket.PaylaterContractOver_CompanyCode.SQLToVB(MyResult.rdoColumns("PaylaterContractOver_CompanyCode").Value)
        ParamTicket.PaylaterContractOver_Code.SQLToVB(MyResult.rdoColumns("PaylaterContractOver_Code").Value)
        ParamTicket.PaylaterContractOver_Type = MyResult.rdoColumns("PaylaterContractOver_Type").Value
        ParamTicket.PaylaterContractRefund_CompanyCode.SQLToVB(MyResult.rdoColumns("PaylaterContractRefund_CompanyCode").Value)
        ParamTicket.PaylaterContractRefund_Code.SQLToVB(MyResult.rdoColumns("PaylaterContractRefund_Code").Value)
        ParamTicket.PaylaterContractRefund_Type = MyResult.rdoColumns("PaylaterContractRefund_Type").Value
        ParamTicket.LinkedCancelable.SQLToVB(MyResult.rdoColumns("LinkedCancelable").Value)
        ParamTicket.TomorrowSaleAllowed.SQLToVB(MyResult.rdoColumns("TomorrowSaleAllowed").Value)
        ParamTicket.DepositRequired.SQLToVB(MyResult.rdoColumns("DepositRequired").Value)
    End Sub

	'Add New ParamTicket
	Public Function AddNewParamTicket(ByVal ParamTicket As GParamTicket, ByVal GCommit As Boolean) As Boolean
		' Inserts one ParamTicket row built from the given object and returns True on success.
		' When GCommit is False, no transaction is begun or ended here, so the caller decides when
		' the work is committed.
		Dim Result As Boolean
		Dim GSQL As String

		Result = True

		' The columns are matched to VALUES by position, so adding or moving a column means making
		' the same change in the value list below at the same point. The column names are the same
		' ones the finders select.
		GSQL = " INSERT INTO ParamTicket (CompanyCode,PriceGroup_CompanyCode,PriceGroup_Code,Ticket_CompanyCode,Ticket_Code,"
		GSQL = GSQL & "Ticket_MinUnit,ValidityDateType,Duration,DurationUnit,WithoutUsage,ValidityDate,EndSeason,Printable,"
		GSQL = GSQL & "OnePrinting,Duplicate,PriceMode,Tax_CompanyCode,TaxCode,DefaultPrice,ProrataPrice,Discount,Valid,VariableSupport,"
		GSQL = GSQL & "Calendar_CompanyCode,Calendar_Code,Calendar_Type,SaleValidityRule,Support_CompanyCode,Support_Code,"
		GSQL = GSQL & "CRetraining,CRetrainingType,CDuplicate,CSupport_CompanyCode,CSupport_Code,CVariableSupport,"
		GSQL = GSQL & "RefundTicket_CompanyCode,RefundTicket_Code,RefundTicket_MinUnit,"
        GSQL = GSQL & "ReloadGroupTicket_CompanyCode,ReloadGroupTicket_Code, PermissionType, PermissionNumberOfUnits,"
		GSQL = GSQL & "DuplicatePrintingFormat_Code,DuplicatePrintingFormat_CompanyCode,ExternalRef,DepositAllowed,B2CRequired,"
		GSQL = GSQL & "PaylaterContractOver_CompanyCode,PaylaterContractOver_Code,PaylaterContractOver_Type,PaylaterContractRefund_CompanyCode,"
		GSQL = GSQL & "PaylaterContractRefund_Code,PaylaterContractRefund_Type,LinkedCancelable,TomorrowSaleAllowed,DepositRequired)"
		' Text and wrapper fields use VBtoSQL to produce their SQL literal. Fields that take
		' BaseType are formatted for the current database engine.
		GSQL = GSQL & " VALUES (" & ParamTicket.CompanyCode.VBtoSQL
		GSQL = GSQL & "," & ParamTicket.PriceGroup_CompanyCode.VBtoSQL
		GSQL = GSQL & "," & ParamTicket.PriceGroup_Code.VBtoSQL
		GSQL = GSQL & "," & ParamTicket.Ticket_CompanyCode.VBtoSQL
		GSQL = GSQL & "," & ParamTicket.Ticket_Code.VBtoSQL
		' Plain numeric or enumerated fields are written with CStr, which puts their number into
		' the statement unquoted.
		GSQL = GSQL & "," & CStr(ParamTicket.Ticket_MinUnit)
		GSQL = GSQL & "," & CStr(ParamTicket.ValidityDateType)
		GSQL = GSQL & "," & ParamTicket.Duration.VBtoSQL
		GSQL = GSQL & "," & CStr(ParamTicket.DurationUnit)
		GSQL = GSQL & "," & ParamTicket.WithoutUsage.VBtoSQL(GGlobal.MDB.BaseType)
		' ValidityDate has its own date formatter, which depends on the engine.
		GSQL = GSQL & "," & ParamTicket.ValidityDate.DateVBtoSQL(GGlobal.MDB.BaseType)
		GSQL = GSQL & "," & ParamTicket.EndSeason.VBtoSQL(GGlobal.MDB.BaseType)
		GSQL = GSQL & "," & ParamTicket.Printable.VBtoSQL(GGlobal.MDB.BaseType)
		GSQL = GSQL & "," & ParamTicket.OnePrinting.VBtoSQL(GGlobal.MDB.BaseType)
		GSQL = GSQL & "," & ParamTicket.Duplicate.VBtoSQL(GGlobal.MDB.BaseType)
		GSQL = GSQL & "," & CStr(ParamTicket.PriceMode)
		GSQL = GSQL & "," & ParamTicket.Tax_CompanyCode.VBtoSQL
		GSQL = GSQL & "," & ParamTicket.TaxCode.VBtoSQL
		GSQL = GSQL & "," & ParamTicket.DefaultPrice.VBtoSQL(GGlobal.MDB.BaseType)
		GSQL = GSQL & "," & ParamTicket.ProrataPrice.VBtoSQL(GGlobal.MDB.BaseType)
		GSQL = GSQL & "," & ParamTicket.Discount.VBtoSQL(GGlobal.MDB.BaseType)
		GSQL = GSQL & "," & ParamTicket.Valid.VBtoSQL(GGlobal.MDB.BaseType)
		GSQL = GSQL & "," & ParamTicket.VariableSupport.VBtoSQL(GGlobal.MDB.BaseType)
		GSQL = GSQL & "," & ParamTicket.Calendar_CompanyCode.VBtoSQL
		GSQL = GSQL & "," & ParamTicket.Calendar_Code.VBtoSQL
		GSQL = GSQL & "," & ParamTicket.Calendar_Type.VBtoSQL
		GSQL = GSQL & "," & CStr(ParamTicket.SaleValidityRule)
		GSQL = GSQL & "," & ParamTicket.Support_CompanyCode.VBtoSQL
		GSQL = GSQL & "," & ParamTicket.Support_Code.VBtoSQL
		GSQL = GSQL & "," & ParamTicket.CRetraining.VBtoSQL(GGlobal.MDB.BaseType)
		GSQL = GSQL & "," & CStr(ParamTicket.CRetrainingType)
		GSQL = GSQL & "," & ParamTicket.CDuplicate.VBtoSQL(GGlobal.MDB.BaseType)
		GSQL = GSQL & "," & ParamTicket.CSupport_CompanyCode.VBtoSQL
		GSQL = GSQL & "," & ParamTicket.CSupport_Code.VBtoSQL
		GSQL = GSQL & "," & ParamTicket.CVariableSupport.VBtoSQL(GGlobal.MDB.BaseType)
		GSQL = GSQL & "," & ParamTicket.RefundTicket_CompanyCode.VBtoSQL
		GSQL = GSQL & "," & ParamTicket.RefundTicket_Code.VBtoSQL
		GSQL = GSQL & "," & ParamTicket.RefundTicket_MinUnit.VBtoSQL
		GSQL = GSQL & "," & ParamTicket.ReloadGroupTicket_CompanyCode.VBtoSQL
		GSQL = GSQL & "," & ParamTicket.ReloadGroupTicket_Code.VBtoSQL
        ' PermissionType is written as its number. A row read back with NULL in this column
        ' becomes ETPTNone in InitParamTicket, so writing an object that came from such a row
        ' stores ETPTNone's number instead of NULL.
        GSQL = GSQL & "," & CStr(ParamTicket.PermissionType)
		GSQL = GSQL & "," & ParamTicket.PermissionNumberOfUnits.VBtoSQL
        GSQL = GSQL & "," & ParamTicket.DuplicatePrintingFormat_Code.VBtoSQL
		GSQL = GSQL & "," & ParamTicket.DuplicatePrintingFormat_CompanyCode.VBtoSQL
		GSQL = GSQL & "," & ParamTicket.ExternalRef.VBtoSQL
		GSQL = GSQL & "," & ParamTicket.DepositAllowed.VBtoSQL(GGlobal.MDB.BaseType)
		GSQL = GSQL & "," & ParamTicket.B2CRequired.VBtoSQL(GGlobal.MDB.BaseType)
		GSQL = GSQL & "," & ParamTicket.PaylaterContractOver_CompanyCode.VBtoSQL
		GSQL = GSQL & "," & ParamTicket.PaylaterContractOver_Code.VBtoSQL
		GSQL = GSQL & "," & CStr(ParamTicket.PaylaterContractOver_Type)
		GSQL = GSQL & "," & ParamTicket.PaylaterContractRefund_CompanyCode.VBtoSQL
		GSQL = GSQL & "," & ParamTicket.PaylaterContractRefund_Code.VBtoSQL
		GSQL = GSQL & "," & CStr(ParamTicket.PaylaterContractRefund_Type)
		GSQL = GSQL & "," & ParamTicket.LinkedCancelable.VBtoSQL(GGlobal.MDB.BaseType)
		GSQL = GSQL & "," & ParamTicket.TomorrowSaleAllowed.VBtoSQL(GGlobal.MDB.BaseType)
		GSQL = GSQL & "," & ParamTicket.DepositRequired.VBtoSQL(GGlobal.MDB.BaseType)
        GSQL = GSQL & ")"
		
		' With GCommit, the insert runs in its own transaction. If BeginTransaction fails, Result
		' becomes False and the INSERT is skipped.
		If GCommit Then
			Result = GGlobal.MDB.BeginTransaction
		End If
		If Result Then
			Result = GGlobal.MDB.ExecuteQuery(GSQL)
		End If
		' EndTransaction is given the final Result, so the outcome of the INSERT (or of a failed
		' begin) decides how the transaction ends. It is called whenever GCommit is True, even if
		' the begin failed.
		If GCommit Then
			GGlobal.MDB.EndTransaction(Result)
		End If
		
		' On failure, the shared error object records the class, the method and the row's key
		' values for whoever reports the error.
		If Not Result Then
			GGlobal.GDI.Error.Class = "GMTicket"
			GGlobal.GDI.Error.Method = "AddNewParamTicket"
			' Str puts a leading space before non-negative numbers, so CompanyCode "C1",
			' PriceGroup_Code "PG", Ticket_Code "T" and Ticket_MinUnit 2 give "C1 PG T  2".
			GGlobal.GDI.Error.Info = ParamTicket.CompanyCode.Value & " " & ParamTicket.PriceGroup_Code.Value & " " & ParamTicket.Ticket_Code.Value & " " & Str(ParamTicket.Ticket_MinUnit)
		End If
		
		' True only if the optional transaction began and the INSERT succeeded.
		AddNewParamTicket = Result
	End Function
End Class
