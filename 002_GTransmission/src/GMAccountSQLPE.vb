' Builds an Access file holding a company's unsent closings for a date range, and then marks those
' closings as sent. CreatePartialExportBase replaces the file with a fresh copy of the template
' under modeldb. It counts the matching CashState rows, then copies them and the tables keyed to
' them into the file through a temporary "_TMP" data source, and adds one OwnerCompany row.
' MarkAndSave sets BAlreadySent on the company's closings in the range and records the range end
' date in a PartialTransDate record. The export copies only rows whose BAlreadySent is false, so
' marking a range before exporting it leaves the rows covered by the mark out of the export.
Option Strict Off
Option Explicit On
Imports GBasic
Public Class GMAccountSQLPE
	
	''' <summary>
	''' Returns eExceptionReturn when no closing of the company is left to send, EInternalError on any failed step
	''' and eOK otherwise. The transfer file is rebuilt from the model database on every call.
	''' </summary>
	Public Function CreatePartialExportBase(ByRef p_companyCode As GBString, ByRef pd_startDate As GBDate, ByRef pd_endDate As GBDate) As GDeclaration.EFunctionReturn
		Dim m_Request As String
		Dim m_Number As Integer
		Dim Dsn As GDsn
		Dim mdb As GMDB
		Dim rs As GMDBResultSet
        Dim m_Bool As Boolean
        Dim GEskiSeasonCode As GBasic.GBString = New GBasic.GBString
        Dim GEskiVersionNumber As GBasic.GBString = New GBasic.GBString
        Dim str As GBasic.GBString = New GBasic.GBString

        ' A missing file, as on the first run, must not stop the method, so any error from Kill is
        ' ignored here.
        On Error Resume Next
        Kill(GBasic.GBGlobal.GB.G7Path & "\Model\PartialDataTransfer\" & "GImportExport.mdb")

        ' From here on, runtime errors propagate to the caller. The EH label is reached only
        ' through the explicit GoTo statements.
        On Error GoTo 0

        ' If the template copy fails, EH is reached while mdb and Dsn are still Nothing, which is
        ' why the cleanup there tests them.
        m_Bool = GBasic.GBGlobal.GB.CopyFile(GBasic.GBGlobal.GB.G7Path & "\modeldb\GImportExport.mdb", _
                                        GBasic.GBGlobal.GB.G7Path & "\Model\PartialDataTransfer\" & "GImportExport.mdb", True)
        If Not m_Bool Then
            GoTo EH
        End If

        str.Value = GBasic.GBGlobal.GB.G7Path & "\Model\PartialDataTransfer\" & "GImportExport.mdb"

        ' The result of VBtoSQLEgal is appended directly after the column name, so it carries the
        ' comparison as well as the value. The two status windows are half-open: a Status equal to
        ' ECSTS_CANCEL_MANUAL or to ECSTS_SIGNED is excluded, while one equal to ECSTS_SEND or
        ' ECSTS_CLOSED is included.
        m_Request = "SELECT InternalRef FROM Cashstate WHERE CompanyCode" & p_companyCode.VBtoSQLEgal
        m_Request = m_Request & " AND AccountingDate >= " & pd_startDate.DateVBtoSQL(GAccount.GAGlobal.GA.BaseType)
        m_Request = m_Request & " AND AccountingDate <= " & pd_endDate.DateVBtoSQL(GAccount.GAGlobal.GA.BaseType)
        m_Request = m_Request & " AND ((Status >= " & CStr(GDeclaration.ECashStateState.ECSTS_SEND)
        m_Request = m_Request & " AND Status < " & CStr(GDeclaration.ECashStateState.ECSTS_CANCEL_MANUAL)
        m_Request = m_Request & ") OR (Status >= " & CStr(GDeclaration.ECashStateState.ECSTS_CLOSED)
        m_Request = m_Request & " AND Status < " & CStr(GDeclaration.ECashStateState.ECSTS_SIGNED) & "))"
        m_Request = m_Request & " AND BAlreadySent = " & New GBasic.GBBoolean(False).VBtoSQL(GAccount.GAGlobal.GA.BaseType)
        m_Bool = GAccount.GAGlobal.GA.ExecuteQueryWithResult(m_Request, rs, m_Number)

        If Not (m_Bool) Then GoTo EH
        ' With no matching closing, the method returns before any data source is opened, so the
        ' file is left as an untouched copy of the template.
        If m_Number <= 0 Then
            CreatePartialExportBase = GDeclaration.EFunctionReturn.eExceptionReturn
            Exit Function
        End If


        'Ouverture du DSN et de la MDB de destination

        Dsn = New GDsn
        mdb = New GMDB
        If m_Bool Then
            ' The data source is registered under the name "_TMP" and points at the copied file.
            ' mdb is then opened by that name, so AddNew must run before Init.
            Dsn.InitAccess("_TMP", GBasic.GBGlobal.GB.G7Path & "\Model\PartialDataTransfer\" & "GImportExport.mdb")
            m_Bool = Dsn.AddNew(False)
            mdb.Init(Dsn.Name)
        End If

        'CashState

        Dim rsCashState As GBasic.GMDBResultSet
        rsCashState = Nothing
        ' The rows copied here are the company's closings of the date range not yet sent, chosen
        ' by the SEND bit of Status rather than by the status range of the count above.
        m_Request = "SELECT * FROM CashState WHERE CompanyCode" & p_companyCode.VBtoSQLEgal & " AND BAlreadySent = " & New GBasic.GBBoolean(False).VBtoSQL(GAccount.GAGlobal.GA.BaseType)
        m_Request = m_Request & " AND AccountingDate >= " & pd_startDate.DateVBtoSQL(GAccount.GAGlobal.GA.BaseType)
        m_Request = m_Request & " AND AccountingDate <= " & pd_endDate.DateVBtoSQL(GAccount.GAGlobal.GA.BaseType)
        ' In Access SQL, & joins strings, so the flag is tested arithmetically. Dividing by the
        ' flag and taking the remainder mod 2 isolates its bit when the flag is a power of two.
        ' For example, with a flag of 4 and a Status of 13: 13 \ 4 = 3, and 3 mod 2 = 1, so the
        ' row is kept.
        If GAccount.GAGlobal.GA.BaseType = GBasic.GDeclaration.EDBDriverType.EDDriverADOAccess Then
            m_Request = m_Request & " AND (Status \ " & CStr(GDeclaration.ECashStateState.ECSTS_SEND) & ") mod 2 = 1"
        Else
            ' Other drivers use a bitwise AND, and a row qualifies only when every bit of the flag
            ' is set in Status.
            m_Request = m_Request & " AND Status & " & CStr(GDeclaration.ECashStateState.ECSTS_SEND) & "= " & CStr(GDeclaration.ECashStateState.ECSTS_SEND)
        End If

        m_Bool = GAccount.GAGlobal.GA.ExecuteQueryWithResult(m_Request, rsCashState, m_Number)
        If Not (m_Bool) Then GoTo EH

        ' The CashState rows are copied first. Every later query selects its rows through the same
        ' filter, rebuilt as a subquery below.
        m_Bool = GGlobal.GTI.CopyDataForPartialTrans("Gaccount", "CashState", rsCashState, mdb)

        If Not (m_Bool) Then GoTo EH

        Dim CashStateInternalRefs As String
        ' This subquery repeats the filter used for the CashState copy, so the child rows copied
        ' belong to exactly the closings already placed in the file. Any change to one filter must
        ' be made to the other.
        CashStateInternalRefs = "(SELECT InternalRef FROM CashState WHERE CompanyCode" & p_companyCode.VBtoSQLEgal & " AND BAlreadySent = " & New GBasic.GBBoolean(False).VBtoSQL(GAccount.GAGlobal.GA.BaseType)
        CashStateInternalRefs = CashStateInternalRefs & " AND AccountingDate >= " & pd_startDate.DateVBtoSQL(GAccount.GAGlobal.GA.BaseType)
        CashStateInternalRefs = CashStateInternalRefs & " AND AccountingDate <= " & pd_endDate.DateVBtoSQL(GAccount.GAGlobal.GA.BaseType)


        If GAccount.GAGlobal.GA.BaseType = GBasic.GDeclaration.EDBDriverType.EDDriverADOAccess Then
            CashStateInternalRefs = CashStateInternalRefs & " AND (Status \ " & CStr(GDeclaration.ECashStateState.ECSTS_SEND) & ") mod 2 = 1"
        Else
            CashStateInternalRefs = CashStateInternalRefs & " AND Status & " & CStr(GDeclaration.ECashStateState.ECSTS_SEND) & "= " & CStr(GDeclaration.ECashStateState.ECSTS_SEND)
        End If
        ' The text opens with "(" and closes here, so it can follow IN directly in each child
        ' query.
        CashStateInternalRefs = CashStateInternalRefs & ")"


        'Stock
        m_Request = "SELECT * FROM Stock WHERE CashState_InternalRef IN " & CashStateInternalRefs
        m_Bool = GAccount.GAGlobal.GA.ExecuteQueryWithResult(m_Request, rs, m_Number)
        If Not (m_Bool) Then GoTo EH

        ' Tables are copied one at a time. A failure jumps to EH without removing the tables
        ' already written, so the file can be left partly filled.
        m_Bool = GGlobal.GTI.CopyDataForPartialTrans("Gaccount", "Stock", rs, mdb)

        If Not (m_Bool) Then GoTo EH

        'PaperManagement

        m_Request = "SELECT * FROM PaperManagement WHERE CashState_InternalRef IN " & CashStateInternalRefs
        m_Bool = GAccount.GAGlobal.GA.ExecuteQueryWithResult(m_Request, rs, m_Number)
        If Not (m_Bool) Then GoTo EH

        m_Bool = GGlobal.GTI.CopyDataForPartialTrans("Gaccount", "PaperManagement", rs, mdb)

        If Not (m_Bool) Then GoTo EH

        'CreditTemposki

        m_Request = "SELECT * FROM CreditTemposki WHERE CashState_InternalRef IN " & CashStateInternalRefs
        m_Bool = GAccount.GAGlobal.GA.ExecuteQueryWithResult(m_Request, rs, m_Number)
        If Not (m_Bool) Then GoTo EH

        m_Bool = GGlobal.GTI.CopyDataForPartialTrans("Gaccount", "CreditTemposki", rs, mdb)

        If Not (m_Bool) Then GoTo EH

        'SErrors

        m_Request = "SELECT * FROM SErrors WHERE SCashState_InternalRef IN " & CashStateInternalRefs
        m_Bool = GAccount.GAGlobal.GA.ExecuteQueryWithResult(m_Request, rs, m_Number)
        If Not (m_Bool) Then GoTo EH

        m_Bool = GGlobal.GTI.CopyDataForPartialTrans("Gaccount", "SErrors", rs, mdb)

        If Not (m_Bool) Then GoTo EH

        'RecycledKeycard

        m_Request = "SELECT * FROM RecycledKeycard WHERE SCashState_InternalRef IN " & CashStateInternalRefs
        m_Bool = GAccount.GAGlobal.GA.ExecuteQueryWithResult(m_Request, rs, m_Number)
        If Not (m_Bool) Then GoTo EH

        m_Bool = GGlobal.GTI.CopyDataForPartialTrans("Gaccount", "RecycledKeycard", rs, mdb)
        If Not (m_Bool) Then GoTo EH

        'PaymentOperation

        m_Request = "SELECT * FROM PaymentOperation WHERE CashState_InternalRef IN " & CashStateInternalRefs
        m_Bool = GAccount.GAGlobal.GA.ExecuteQueryWithResult(m_Request, rs, m_Number)
        If Not (m_Bool) Then GoTo EH

        m_Bool = GGlobal.GTI.CopyDataForPartialTrans("Gaccount", "PaymentOperation", rs, mdb)
        If Not (m_Bool) Then GoTo EH

        'PaymentMoreInfo

        m_Request = "SELECT * FROM PaymentMoreInfo WHERE " & _
                    " PaymentOperation_CashStateRef IN " & CashStateInternalRefs
        ' PaymentMoreInfo and PaymentOperationInvoice are matched on their own
        ' PaymentOperation_CashStateRef column, not through a join with PaymentOperation. A row is
        ' therefore copied whenever its closing is selected.
        m_Bool = GAccount.GAGlobal.GA.ExecuteQueryWithResult(m_Request, rs, m_Number)
        If Not (m_Bool) Then GoTo EH

        m_Bool = GGlobal.GTI.CopyDataForPartialTrans("Gaccount", "PaymentMoreInfo", rs, mdb)
        If Not (m_Bool) Then GoTo EH

        'PaymentOperationInvoice

        m_Request = "SELECT * FROM PaymentOperationInvoice WHERE" & _
                    " PaymentOperation_CashStateRef IN " & CashStateInternalRefs
        m_Bool = GAccount.GAGlobal.GA.ExecuteQueryWithResult(m_Request, rs, m_Number)
        If Not (m_Bool) Then GoTo EH

        m_Bool = GGlobal.GTI.CopyDataForPartialTrans("Gaccount", "PaymentOperationInvoice", rs, mdb)
        If Not (m_Bool) Then GoTo EH

        'SaleOperation

        m_Request = "SELECT * FROM SaleOperation WHERE CashState_InternalRef IN " & CashStateInternalRefs
        m_Bool = GAccount.GAGlobal.GA.ExecuteQueryWithResult(m_Request, rs, m_Number)
        If Not (m_Bool) Then GoTo EH

        m_Bool = GGlobal.GTI.CopyDataForPartialTrans("Gaccount", "SaleOperation", rs, mdb)
        If Not (m_Bool) Then GoTo EH

        'SaleMoreInfo

        m_Request = "SELECT * FROM SaleMoreInfo WHERE SaleOperation_CashStateRef IN " & CashStateInternalRefs
        m_Bool = GAccount.GAGlobal.GA.ExecuteQueryWithResult(m_Request, rs, m_Number)
        If Not (m_Bool) Then GoTo EH

        m_Bool = GGlobal.GTI.CopyDataForPartialTrans("Gaccount", "SaleMoreInfo", rs, mdb)
        If Not (m_Bool) Then GoTo EH

        'SaleOperationInvoice

        m_Request = "SELECT * FROM SaleOperationInvoice WHERE SaleOperation_CashStateRef IN " & CashStateInternalRefs
        m_Bool = GAccount.GAGlobal.GA.ExecuteQueryWithResult(m_Request, rs, m_Number)
        If Not (m_Bool) Then GoTo EH

        m_Bool = GGlobal.GTI.CopyDataForPartialTrans("Gaccount", "SaleOperationInvoice", rs, mdb)
        If Not (m_Bool) Then GoTo EH

        'SaleOperationDiscountInvoice

        m_Request = "SELECT * FROM SaleOperationDiscountInvoice " & _
                    " WHERE SaleOperation_CashStateRef IN " & CashStateInternalRefs
        m_Bool = GAccount.GAGlobal.GA.ExecuteQueryWithResult(m_Request, rs, m_Number)
        If Not (m_Bool) Then GoTo EH

        m_Bool = GGlobal.GTI.CopyDataForPartialTrans("Gaccount", "SaleOperationDiscountInvoice", rs, mdb)
        If Not (m_Bool) Then GoTo EH


        'OrderOperation

        m_Request = "SELECT * FROM OrderOperation " & _
                    " WHERE CashState_InternalRef IN " & CashStateInternalRefs
        ' The order tables follow the same pattern: OrderOperation uses CashState_InternalRef, and
        ' its detail tables use OrderOperation_CashStateRef.
        m_Bool = GAccount.GAGlobal.GA.ExecuteQueryWithResult(m_Request, rs, m_Number)
        If Not (m_Bool) Then GoTo EH

        m_Bool = GGlobal.GTI.CopyDataForPartialTrans("Gaccount", "OrderOperation", rs, mdb)
        If Not (m_Bool) Then GoTo EH

        'OrderMoreInfo

        m_Request = "SELECT * FROM OrderMoreInfo " & _
                    " WHERE OrderOperation_CashStateRef IN " & CashStateInternalRefs
        m_Bool = GAccount.GAGlobal.GA.ExecuteQueryWithResult(m_Request, rs, m_Number)
        If Not (m_Bool) Then GoTo EH

        m_Bool = GGlobal.GTI.CopyDataForPartialTrans("Gaccount", "OrderMoreInfo", rs, mdb)
        If Not (m_Bool) Then GoTo EH

        'OrderOperationInvoice

        m_Request = "SELECT * FROM  OrderOperationInvoice" & _
                    " WHERE OrderOperation_CashStateRef IN " & CashStateInternalRefs
        m_Bool = GAccount.GAGlobal.GA.ExecuteQueryWithResult(m_Request, rs, m_Number)
        If Not (m_Bool) Then GoTo EH

        m_Bool = GGlobal.GTI.CopyDataForPartialTrans("Gaccount", "OrderOperationInvoice", rs, mdb)
        If Not (m_Bool) Then GoTo EH

        'OrderOperationDiscountInvoice

        m_Request = "SELECT * FROM OrderOperationDiscountInvoice " & _
                    " WHERE OrderOperation_CashStateRef IN " & CashStateInternalRefs
        m_Bool = GAccount.GAGlobal.GA.ExecuteQueryWithResult(m_Request, rs, m_Number)
        If Not (m_Bool) Then GoTo EH

        m_Bool = GGlobal.GTI.CopyDataForPartialTrans("Gaccount", "OrderOperationDiscountInvoice", rs, mdb)
        If Not (m_Bool) Then GoTo EH

        'SaleCancel
        m_Request = "SELECT * FROM SaleCancel " & _
                   " WHERE CCashState_InternalRef IN " & CashStateInternalRefs
        ' SaleCancel links to its closing through CCashState_InternalRef.
        m_Bool = GAccount.GAGlobal.GA.ExecuteQueryWithResult(m_Request, rs, m_Number)
        If Not (m_Bool) Then GoTo EH

        m_Bool = GGlobal.GTI.CopyDataForPartialTrans("Gaccount", "SaleCancel", rs, mdb)
        If Not (m_Bool) Then GoTo EH

        'OwnerCOmpany

        m_Request = "SELECT VersionNumber FROM Geski"
        ' The version stored in OwnerCompany is read from the Geski table of the main database.
        m_Bool = GAccount.GAGlobal.GA.ExecuteQueryWithResult(m_Request, rs, m_Number)

        ' Only the first Geski row is used. When there is none, no OwnerCompany row is written and
        ' the method still returns eOK.
        If m_Number > 0 Then
            rs.MoveFirst()
            GEskiSeasonCode.Value = GBasic.GBGlobal.GB.ActiveSeasonCode
            GEskiVersionNumber.Value = Trim(rs.rdoColumns("VersionNumber").Value)
            m_Request = "INSERT INTO OwnerCompany (CompanyCode, SeasonCode, G7Version)"
            m_Request = m_Request & " VALUES(" & p_companyCode.VBtoSQL() & ", " & GEskiSeasonCode.VBtoSQL() & ", " & GEskiVersionNumber.VBtoSQL() & ")"
            ' This insert runs against mdb, the export file, not the main database.
            m_Bool = mdb.ExecuteQuery(m_Request)
            If Not (m_Bool) Then GoTo EH
        End If

        ' mdb was opened through the "_TMP" name, so it is released before that data source is
        ' removed.
        mdb.Dispose()
        Dsn.Delete()
        CreatePartialExportBase = GDeclaration.EFunctionReturn.eOK
        Exit Function
' Every failure after the template copy lands here. The copied file stays on disk with whatever
' tables were written before the failure.
EH:
        If Not (mdb Is Nothing) Then mdb.Dispose()
        If Not (Dsn Is Nothing) Then Dsn.Delete()
        CreatePartialExportBase = GDeclaration.EFunctionReturn.EInternalError

    End Function


    ''' <summary>
    ''' Returns False when the CashState update fails, and in that case the PartialTransDate record
    ''' is left untouched. Otherwise it returns the result of saving that record.
    ''' </summary>
    Public Function MarkAndSave( _
         ByRef p_companyCode As GBasic.GBString, _
        ByRef p_partialTransDate As GTransmission.GPartialTransDate, _
        ByRef pd_startDate As GBasic.GBDate, _
        ByRef pd_endDate As GBasic.GBDate) As Boolean
        'Cette fonction marque les cashstate qui ont été téléchargées avant de réaliserune exportation
        'partielle et crée une entrée dans la table PartialTransDate

        Dim strU_query As String
        Dim m_bool As Boolean
        Dim m_bBool As GBasic.GBBoolean

        m_bBool = New GBasic.GBBoolean
        m_bBool.Value = True
        ' Rows are chosen by the same status windows as the count in CreatePartialExportBase, not
        ' by the SEND bit its copy uses. There is no BAlreadySent condition, so rows already
        ' marked are set to true again.
        strU_query = "UPDATE CashState SET BAlreadySent=" & m_bBool.VBtoSQL(GAccount.GAGlobal.GA.BaseType)
        strU_query = strU_query & " WHERE InternalRef IN ("
        strU_query = strU_query & "SELECT InternalRef FROM Cashstate WHERE CompanyCode" & p_companyCode.VBtoSQLEgal
        strU_query = strU_query & " AND AccountingDate >= " & pd_startDate.DateVBtoSQL(GAccount.GAGlobal.GA.BaseType)
        strU_query = strU_query & " AND AccountingDate <= " & pd_endDate.DateVBtoSQL(GAccount.GAGlobal.GA.BaseType)
        strU_query = strU_query & " AND ((Status >= " & CStr(GDeclaration.ECashStateState.ECSTS_SEND)
        strU_query = strU_query & " AND Status < " & CStr(GDeclaration.ECashStateState.ECSTS_CANCEL_MANUAL)
        strU_query = strU_query & ") OR (Status >= " & CStr(GDeclaration.ECashStateState.ECSTS_CLOSED)
        strU_query = strU_query & " AND Status < " & CStr(GDeclaration.ECashStateState.ECSTS_SIGNED) & ")))"

        m_bool = GAccount.GAGlobal.GA.ExecuteQuery(strU_query)

        If m_bool Then
            ' An empty CompanyCode means the record has not been stored yet. In that case it is
            ' filled in and inserted; otherwise only its date is moved.
            If p_partialTransDate.CompanyCode.Value = "" Then

                p_partialTransDate.CompanyCode.Value = p_companyCode.Value
                p_partialTransDate.TFunction = GDeclaration.ETypeOfTransmission.ETAccountingExport
                ' The end of the range becomes the transmission date. A later export can start
                ' from it.
                p_partialTransDate.TransmissionDate.Value = pd_endDate.Value
                m_bool = p_partialTransDate.AddNew(True)
            Else
                ' On an existing record, only TransmissionDate changes. CompanyCode and TFunction
                ' keep their stored values.
                p_partialTransDate.TransmissionDate.Value = pd_endDate.Value
                m_bool = p_partialTransDate.Update(True)
            End If
        End If
        MarkAndSave = m_bool

    End Function

End Class
