''' <summary>
''' Data access for the company tables: Company (one column per stored GCompany property),
''' CompanyLink (suppliers of configuration and exploitation data), CompanyService (the services
''' a company is allowed), CompanyPrintingFormat (receipt and duplicate formats), CompanyIban (the
''' accounts printed as IBAN). Values go to the database as parameters. With GCommit, a change
''' runs in a transaction of its own; without it, the caller owns the transaction.
''' </summary>
Friend Class GMCompany
    Private Const MyDomain As GDeclaration.EGDDomain = GDeclaration.EGDDomain.EGDDGCompany

    ''' <summary>Columns of Company, each named as the GCompany property that it stores.</summary>
    Private Shared ReadOnly Columns() As String = {"Code", "Name", "Address1", "Address2", "Address3", "PostCode", "Town", "Country",
        "TelephonNumber", "FaxNumber", "Mail", "ContactName", "ExternRef", "ActivityCode", "LegalStatus", "Capital", "Comment", "Logo",
        "Autorisation", "CashDeskLimit", "ActCalendar_Code", "ActCalendar_CompanyCode", "ActCalendar_Type", "DayCalendar_Code",
        "DayCalendar_CompanyCode", "DayCalendar_Type", "WeaCalendar_Code", "WeaCalendar_CompanyCode", "WeaCalendar_Type",
        "DuplicateSupport_Code", "DuplicateSupport_CompanyCode", "ReceiptSupport_Code", "ReceiptSupport_CompanyCode",
        "CDuplicateSupport_Code", "CDuplicateSupport_CompanyCode", "PriceGroup_Code", "PriceGroup_CompanyCode", "Status", "Valid",
        "InsertDate", "UpdateDate", "TaxID", "WithDongle", "CDKOrderLimit", "UseTax", "B2BOrderBy", "AutomaticMoreInfoCancel",
        "SecondCurrency_CompanyCode", "SecondCurrency_Code", "FreeBookSaleDiscount_CompanyCode", "FreeBookSaleDiscount_Code",
        "FreeBookInfo1_CompanyCode", "FreeBookInfo1_Code", "FreeBookInfo2_CompanyCode", "FreeBookInfo2_Code", "TermBookInfo_CompanyCode",
        "TermBookInfo_Code", "ExternalRef", "MailServerName", "MailServerPort", "MailServerLogin", "MailServerPwd", "MailSSL",
        "AddReportInfo_CompanyCode", "AddReportInfo_Code", "FtpEnabled", "FtpHost", "FtpUser", "FtpPassword"}

    ''' <summary>
    ''' Value stored in the Kind column of CompanyPrintingFormat for receipt links. Receipt links
    ''' are always written and searched with PFType 0, so a company's receipt formats are told apart
    ''' only by the printer type of the linked format.
    ''' </summary>
    Private Const ReceiptFormat As Integer = 0
    ''' <summary>
    ''' Kind value for duplicate links. Unlike receipts, these store the EPFType as PFType, so a
    ''' company keeps a separate set of duplicate formats for each format type.
    ''' </summary>
    Private Const DuplicateFormat As Integer = 1

    ''' <summary>
    ''' Result set opened by FindFirst and walked by FindNext. It belongs to the instance, so a new
    ''' FindFirst restarts any walk in progress.
    ''' </summary>
    Private _companies As GBasic.GMDBResultSet
    ''' <summary>
    ''' Cashiers read by FindFirstCashier. TakeNext consumes them from the front, so the list
    ''' shrinks with each FindNextCashier.
    ''' </summary>
    Private _cashiers As List(Of GCashier)
    ''' <summary>
    ''' Cash desk models read by FindFirstCashDeskModel and consumed from the front by TakeNext, the
    ''' same way as the cashiers.
    ''' </summary>
    Private _cashDeskModels As List(Of GCashDeskModel)

    Private Shared ReadOnly Property MDB() As GBasic.GMDB
        Get
            ' GGlobal.MDB is read again on every use, so the helpers always work on whatever
            ' connection it holds at the time of the call.
            Return GGlobal.MDB
        End Get
    End Property

#Region "Helpers"
    ''' <summary>Runs one statement; with Commit, in a transaction of its own.</summary>
    Private Shared Function Execute(ByVal Commit As Boolean, ByVal Query As String, ByVal ParamArray Values() As Object) As Boolean
        ' When Commit is False no transaction is begun or ended here. The statement then belongs
        ' to the caller's transaction, and only the Boolean result reports a failure.
        If Commit Then MDB.BeginTransaction()
        Dim ok As Boolean = MDB.ExecuteQueryWithParameters(Query, Values)
        ' The statement's own success is what is passed to EndTransaction.
        If Commit Then MDB.EndTransaction(ok)
        Return ok
    End Function

    ''' <summary>
    ''' Returns -1 when the query fails and the row count otherwise. Callers use this to tell a
    ''' failure (&lt; 0) from no rows (0). For example, FindCompany records "Not found" only for 0.
    ''' </summary>
    Private Shared Function Query(ByVal Sql As String, ByRef Result As GBasic.GMDBResultSet, ByVal ParamArray Values() As Object) As Integer
        Dim count As Integer
        If Not MDB.ExecuteQueryWithParameters(Sql, Result, count, Values) Then Return -1
        Return count
    End Function

    ''' <summary>The value that the property Column of Company holds, as a parameter.</summary>
    Private Shared Function ColumnValue(ByVal Company As GCompany, ByVal Column As String) As Object
        ' CallByName reads the property that has the column's name at run time. Each Columns entry
        ' must therefore be a readable GCompany property, or this late-bound call fails.
        Dim value As Object = CallByName(Company, Column, CallType.Get)
        ' Enum properties are passed as their integer value, so the database stores the enum's
        ' number, not its name.
        If TypeOf value Is [Enum] Then Return CInt(value)
        Return value
    End Function

    ''' <summary>
    ''' Reads only the current row of Result and never moves the cursor. Moving to the next row is
    ''' left to the caller, as FindNext and FindCompanyByExternalRef do.
    ''' </summary>
    Private Shared Sub InitCompany(ByVal Result As GBasic.GMDBResultSet, ByVal Company As GCompany)
        For Each column As String In Columns
            ' Every Columns entry is looked up by name in the result, so each one must also be a
            ' column selected by the query. SELECT * satisfies this.
            Dim stored As Object = Result.rdoColumns(column).Value
            ' The wrapper types are read back and filled in place through SQLToVB, which also
            ' receives DBNull values.
            Dim target As Object = CallByName(Company, column, CallType.Get)
            If TypeOf target Is GBasic.GBString Then
                DirectCast(target, GBasic.GBString).SQLToVB(stored)
            ElseIf TypeOf target Is GBasic.GBDate Then
                DirectCast(target, GBasic.GBDate).SQLToVB(stored)
            ElseIf TypeOf target Is GBasic.GBBoolean Then
                DirectCast(target, GBasic.GBBoolean).SQLToVB(stored)
            ElseIf TypeOf target Is GBasic.GBInteger Then
                DirectCast(target, GBasic.GBInteger).SQLToVB(stored)
            ElseIf Not IsDBNull(stored) Then
                CallByName(Company, column, CallType.Let, stored)
            End If
        Next
        ' The suppliers of configuration and exploitation data, which the SQL helpers of GCompany read.
        Company.InitCompanySuppliers()
    End Sub

    Private Shared Sub FindError(ByVal Method As String, ByVal Info As String)
        ' Records a "Not found" error under this class and MyDomain. The Info argument carries the
        ' key that was searched for.
        GGlobal.GDI.Error.InitWithString("Not found", GBasic.GDeclaration.EErrorLevel.ELError, "GMCompany", Method, Info, "", MyDomain)
    End Sub
#End Region

#Region "Company"
    Public Function FindCompany(ByVal CompanyCode As GBasic.GBString, ByRef Company As GCompany) As Boolean
        Dim rs As GBasic.GMDBResultSet = Nothing
        ' Only the first row is read by InitCompany; the other rows of the result are not used.
        Dim count As Integer = Query("SELECT * FROM Company WHERE Code = @p0", rs, CompanyCode)
        ' Count 0 records "Not found" before returning False. Count -1 (failed query) returns
        ' False without adding that error.
        If count <= 0 Then
            If count = 0 Then FindError("FindCompany", CompanyCode.Value)
            Return False
        End If
        ' When the caller passes an existing object, it is filled in place and no new one is
        ' created.
        If Company Is Nothing Then Company = New GCompany
        InitCompany(rs, Company)
        Return True
    End Function

    Public Function FindFirst(ByRef Company As GCompany) As Boolean
        ' The field is cleared first, so a failed query cannot leave FindNext continuing an older
        ' walk.
        _companies = Nothing
        If Query("SELECT * FROM Company ORDER BY Code", _companies) < 0 Then Return False
        Return FindNext(Company)
    End Function

    ''' <summary>
    ''' Unlike FindCompany, this never creates the object. Company must already be an instance,
    ''' because InitCompany reads its properties.
    ''' </summary>
    Public Function FindNext(ByRef Company As GCompany) As Boolean
        If _companies Is Nothing OrElse _companies.EOF Then Return False
        InitCompany(_companies, Company)
        ' The row is read before the cursor moves. The first call, made from FindFirst, therefore
        ' returns the first row in Code order, and the call after the last row returns False.
        _companies.MoveNext()
        Return True
    End Function

    Public Function FindCompanyByExternalRef(ByVal ExternalRef As GBasic.GBString) As GBasic.GGenericCollection(Of GCompany)
        Dim rs As GBasic.GMDBResultSet = Nothing
        ' Returns Nothing when the query fails and an empty collection when no company has that
        ' reference, so callers can tell the two apart.
        If Query("SELECT * FROM Company WHERE ExternalRef = @p0", rs, ExternalRef) < 0 Then Return Nothing
        Dim companies As New GBasic.GGenericCollection(Of GCompany)
        While Not rs.EOF
            ' A new object is made for each row because InitCompany fills in place. Reusing one
            ' object would add the same instance to the collection several times.
            Dim company As New GCompany
            InitCompany(rs, company)
            companies.Add(company)
            rs.MoveNext()
        End While
        Return companies
    End Function

    Public Function AddNewCompany(ByVal Company As GCompany, ByVal GCommit As Boolean) As Boolean
        ' Both dates are set on the caller's object before the insert. They stay changed even if
        ' the insert fails.
        Company.InsertDate.Value = Now
        Company.UpdateDate.Value = Now
        Dim names As New List(Of String)
        Dim values As New List(Of Object)
        For Each column As String In Columns
            ' The placeholder is named before its value is added, so the number equals the value's
            ' index. For example, Code gets @p0 and Name gets @p1.
            names.Add("@p" & values.Count)
            values.Add(ColumnValue(Company, column))
        Next
        ' The column list and the placeholder list both come from Columns in the same order, so
        ' the nth name always lines up with the nth value.
        Return Execute(GCommit, "INSERT INTO Company (" & String.Join(",", Columns) & ") VALUES (" & String.Join(",", names) & ")", values.ToArray())
    End Function

    Public Function UpdateCompany(ByVal Company As GCompany, ByVal GCommit As Boolean) As Boolean
        Company.UpdateDate.Value = Now
        Dim assignments As New List(Of String)
        Dim values As New List(Of Object)
        For Each column As String In Columns
            ' Code is the key and goes in the WHERE clause. InsertDate is skipped so an update
            ' never overwrites the creation date.
            If column = "Code" OrElse column = "InsertDate" Then Continue For
            ' The numbering follows values.Count, so it stays contiguous after the skips. Name,
            ' the first column kept, becomes @p0.
            assignments.Add(column & " = @p" & values.Count)
            values.Add(ColumnValue(Company, column))
        Next
        ' Code is added last, so its placeholder number is values.Count - 1, one past the last SET
        ' parameter.
        values.Add(Company.Code)
        Return Execute(GCommit, "UPDATE Company SET " & String.Join(",", assignments) & " WHERE Code = @p" & (values.Count - 1), values.ToArray())
    End Function

    ''' <summary>Deletes the company with its links, rights and printing formats.</summary>
    Public Function DeleteCompany(ByVal Company As GCompany, ByVal GCommit As Boolean) As Boolean
        ' Nothing here checks ValidateDeleteCompany. A caller that needs that guard must call it
        ' first.
        Return DeleteAll(Company.Code, GCommit)
    End Function

    ''' <summary>A company can be deleted while no cash desk, cashier or ticket belongs to it.</summary>
    Public Function ValidateDeleteCompany(ByVal Company As GCompany) As Boolean
        ' The tables are checked in this order, and the check stops at the first one that still
        ' holds rows for the company.
        For Each table As String In New String() {"CashDesk", "Cashier", "Ticket"}
            Dim rs As GBasic.GMDBResultSet = Nothing
            Dim count As Integer = Query("SELECT Code FROM " & table & " WHERE CompanyCode = @p0", rs, Company.Code)
            ' Count > 0 records which table still uses the company. A failed query (-1) also
            ' returns False, but without this error.
            If count <> 0 Then
                If count > 0 Then GGlobal.GDI.Error.InitWithString("The company is still used by " & table, GBasic.GDeclaration.EErrorLevel.ELError, "GMCompany", "ValidateDeleteCompany", Company.Code.Value, "", MyDomain)
                Return False
            End If
        Next
        Return True
    End Function

    ''' <summary>Deletes the rows of the company in the company tables.</summary>
    Public Function DeleteAll(ByVal CompanyCode As GBasic.GBString, ByVal GCommit As Boolean) As Boolean
        ' The child tables are deleted before the Company row.
        If GCommit Then MDB.BeginTransaction()
        Dim ok As Boolean = True
        For Each table As String In New String() {"CompanyService", "CompanyPrintingFormat", "CompanyIban", "CompanyLink"}
            ' Once one delete fails, the later ones are skipped, and the False result is passed to
            ' EndTransaction or returned to the caller.
            If ok Then ok = MDB.ExecuteQueryWithParameters("DELETE FROM " & table & " WHERE CompanyCode = @p0", CompanyCode)
        Next
        If ok Then ok = MDB.ExecuteQueryWithParameters("DELETE FROM Company WHERE Code = @p0", CompanyCode)
        If GCommit Then MDB.EndTransaction(ok)
        Return ok
    End Function

    ''' <summary>Deletes every company and what the company tables hold.</summary>
    Public Function DeleteAllCommon(ByVal GCommit As Boolean) As Boolean
        ' The same order as DeleteAll, but with no WHERE clause, so every row of each table goes,
        ' ending with Company.
        If GCommit Then MDB.BeginTransaction()
        Dim ok As Boolean = True
        For Each table As String In New String() {"CompanyService", "CompanyPrintingFormat", "CompanyIban", "CompanyLink", "Company"}
            If ok Then ok = MDB.ExecuteQuery("DELETE FROM " & table)
        Next
        If GCommit Then MDB.EndTransaction(ok)
        Return ok
    End Function

    ''' <summary>The companies whose second currency is Currency lose it.</summary>
    Public Function UnlinkAllFromCurrency(ByVal Currency As GCurrency, ByVal GCommit As Boolean) As Boolean
        ' Both parts of the currency key must match. The rest of each company row is unchanged.
        Return Execute(GCommit, "UPDATE Company SET SecondCurrency_CompanyCode = NULL, SecondCurrency_Code = NULL WHERE SecondCurrency_CompanyCode = @p0 AND SecondCurrency_Code = @p1", Currency.CompanyCode, Currency.Code)
    End Function
#End Region

#Region "Cashiers and cash desk models of a company"
    Public Function FindFirstCashier(ByVal Company As GCompany, ByRef Cashier As GCashier) As Boolean
        ' A new list is made on every call, so a second FindFirstCashier drops what an earlier
        ' walk had not yet consumed.
        _cashiers = New List(Of GCashier)
        If Not GGlobal.MCashier.FindAllCashier(Company.Code, _cashiers) Then Return False
        Return FindNextCashier(Company, Cashier)
    End Function

    ''' <summary>The next cashier, with the rights of its profile (none when the profile is missing).</summary>
    Public Function FindNextCashier(ByVal Company As GCompany, ByRef Cashier As GCashier) As Boolean
        If Not TakeNext(_cashiers, Cashier) Then Return False
        ' The result of FindProfile is not checked. The cashier is returned with True even when
        ' its profile is not found.
        GSafeGSGlobal_definst.GSA.FindProfile(Cashier.Profile_CompanyCode, Cashier.Profile_Code, Cashier.Profile)
        Return True
    End Function

    Public Function FindFirstCashDeskModel(ByVal Company As GCompany, ByRef CashDeskModel As GCashDeskModel) As Boolean
        _cashDeskModels = New List(Of GCashDeskModel)
        ' As with cashiers, each call replaces the list, and FindAllCashDeskModel fills it.
        If Not GGlobal.MCashDesk.FindAllCashDeskModel(Company.Code, _cashDeskModels) Then Return False
        Return FindNextCashDeskModel(Company, CashDeskModel)
    End Function

    Public Function FindNextCashDeskModel(ByVal Company As GCompany, ByRef CashDeskModel As GCashDeskModel) As Boolean
        Return TakeNext(_cashDeskModels, CashDeskModel)
    End Function

    ''' <summary>Takes the first of the items that a FindFirst read, False when none is left.</summary>
    Private Shared Function TakeNext(Of T)(ByVal Items As List(Of T), ByRef Item As T) As Boolean
        ' Returns False when the list was never filled or is used up. For example, a list of three
        ' items gives True three times and then False.
        If Items Is Nothing OrElse Items.Count = 0 Then Return False
        Item = Items(0)
        ' Removing the head makes the list itself the cursor. Once consumed, the items cannot be
        ' walked again without another FindFirst.
        Items.RemoveAt(0)
        Return True
    End Function

    Public Function AddNewAccount(ByVal Company As GCompany, ByVal Account As GAccount, ByVal GCommit As Boolean) As Boolean
        ' The work is delegated to MPayment, which receives GCommit unchanged.
        Return GGlobal.MPayment.AddNewAccount(Account, GCommit)
    End Function

    Public Function DeleteAccount(ByVal Company As GCompany, ByVal Account As GAccount, ByVal GCommit As Boolean) As Boolean
        Return GGlobal.MPayment.DeleteAccount(Account, GCommit)
    End Function

    Public Function AddAnIban(ByVal CompanyCode As GBasic.GBString, ByVal AccountCode As GBasic.GBString, ByVal AccountCompanyCode As GBasic.GBString) As Boolean
        ' The parameter order is not the argument order: AccountCompanyCode is @p1 and AccountCode
        ' is @p2. No transaction is opened here, so the caller's transaction holds this insert.
        Return Execute(False, "INSERT INTO CompanyIban (CompanyCode, Account_CompanyCode, Account_Code) VALUES (@p0, @p1, @p2)", CompanyCode, AccountCompanyCode, AccountCode)
    End Function

    Public Function DeleteAllIbanLink(ByVal CompanyCode As GBasic.GBString) As Boolean
        ' Removes every IBAN link of the company, outside any transaction of its own.
        Return Execute(False, "DELETE FROM CompanyIban WHERE CompanyCode = @p0", CompanyCode)
    End Function
#End Region

#Region "Company links (suppliers)"
    Public Function AddNewCompanyLink(ByVal Link As GCompanyLink, ByVal GCommit As Boolean) As Boolean
        Return Execute(GCommit, "INSERT INTO CompanyLink (CompanyCode, SupplierCompany_Code, UseConfigData, UseExploitationData) VALUES (@p0, @p1, @p2, @p3)", Link.CompanyCode, Link.SupplierCompany_Code, Link.UseConfigData, Link.UseExploitationData)
    End Function

    Public Function UpdateCompanyLink(ByVal Link As GCompanyLink, ByVal GCommit As Boolean) As Boolean
        ' The flags come first here, so the key is @p2 and @p3. Only the two flags can be changed.
        ' A new supplier needs a delete and an insert.
        Return Execute(GCommit, "UPDATE CompanyLink SET UseConfigData = @p0, UseExploitationData = @p1 WHERE CompanyCode = @p2 AND SupplierCompany_Code = @p3", Link.UseConfigData, Link.UseExploitationData, Link.CompanyCode, Link.SupplierCompany_Code)
    End Function

    Public Function DeleteCompanyLink(ByVal Link As GCompanyLink, ByVal GCommit As Boolean) As Boolean
        Return Execute(GCommit, "DELETE FROM CompanyLink WHERE CompanyCode = @p0 AND SupplierCompany_Code = @p1", Link.CompanyCode, Link.SupplierCompany_Code)
    End Function

    Public Function DeleteAllCompanyLink(ByVal CompanyCode As GBasic.GBString, ByVal GCommit As Boolean) As Boolean
        Return Execute(GCommit, "DELETE FROM CompanyLink WHERE CompanyCode = @p0", CompanyCode)
    End Function

    Public Function FindCompanyLink(ByVal CompanyCode As GBasic.GBString, ByVal SupplierCompanyCode As GBasic.GBString, ByVal Link As GCompanyLink) As Boolean
        Dim rs As GBasic.GMDBResultSet = Nothing
        ' Zero rows and a failed query both return False. Link must already be an instance, since
        ' its fields are filled in place from the first row.
        If Query("SELECT CompanyCode, SupplierCompany_Code, UseConfigData, UseExploitationData FROM CompanyLink WHERE CompanyCode = @p0 AND SupplierCompany_Code = @p1", rs, CompanyCode, SupplierCompanyCode) <= 0 Then Return False
        Link.CompanyCode.SQLToVB(rs.rdoColumns("CompanyCode").Value)
        Link.SupplierCompany_Code.SQLToVB(rs.rdoColumns("SupplierCompany_Code").Value)
        Link.UseConfigData.SQLToVB(rs.rdoColumns("UseConfigData").Value)
        Link.UseExploitationData.SQLToVB(rs.rdoColumns("UseExploitationData").Value)
        Return True
    End Function

    ''' <summary>The suppliers of the company whose flags equal the flags given (Nothing: any).</summary>
    Public Function FindAllCompanyLink(ByVal CompanyCode As GBasic.GBString, ByVal UseConfigData As GBasic.GBBoolean, ByVal UseExploitationData As GBasic.GBBoolean, ByRef SupplierCompanyCodes As GCollectionGCompanyCode) As Boolean
        Dim sql As String = "SELECT SupplierCompany_Code FROM CompanyLink WHERE CompanyCode = @p0"
        Dim values As New List(Of Object) From {CompanyCode}
        ' Each flag filter is added only when its argument is not Nothing, and its placeholder
        ' number follows values.Count. With only UseExploitationData given, it becomes @p1. With
        ' both given, they are @p1 and @p2.
        If UseConfigData IsNot Nothing Then
            sql &= " AND UseConfigData = @p" & values.Count
            values.Add(UseConfigData)
        End If
        If UseExploitationData IsNot Nothing Then
            sql &= " AND UseExploitationData = @p" & values.Count
            values.Add(UseExploitationData)
        End If
        Dim rs As GBasic.GMDBResultSet = Nothing
        If Query(sql & " ORDER BY SupplierCompany_Code", rs, values.ToArray()) < 0 Then Return False
        ' The ByRef collection is replaced only after the query succeeds. On failure the caller's
        ' argument is left as it was.
        SupplierCompanyCodes = New GCollectionGCompanyCode
        While Not rs.EOF
            SupplierCompanyCodes.Add(New GBasic.GBString(GBasic.GBString.ConvertFromSQL(rs.rdoColumns("SupplierCompany_Code").Value)))
            rs.MoveNext()
        End While
        Return True
    End Function
#End Region

#Region "Autorisations (services of GSafe allowed to the company)"
    Public Function LinkAutorisation(ByVal Company As GCompany, ByVal Service As GSafe.GService, ByVal GCommit As Boolean) As Boolean
        Dim rs As GBasic.GMDBResultSet = Nothing
        ' Checks for an existing link first, which makes the call repeatable.
        Dim count As Integer = Query("SELECT Service_Code FROM CompanyService WHERE CompanyCode = @p0 AND Service_Code = @p1", rs, Company.Code, Service.Code)
        If count < 0 Then Return False
        ' An existing row returns True without inserting, so a duplicate is never written. For
        ' example, linking the same service twice performs one insert.
        Return count > 0 OrElse Execute(GCommit, "INSERT INTO CompanyService (CompanyCode, Service_Code) VALUES (@p0, @p1)", Company.Code, Service.Code)
    End Function

    Public Function UnlinkAutorisation(ByVal Company As GCompany, ByVal Service As GSafe.GService, ByVal GCommit As Boolean) As Boolean
        Return Execute(GCommit, "DELETE FROM CompanyService WHERE CompanyCode = @p0 AND Service_Code = @p1", Company.Code, Service.Code)
    End Function

    Public Function DeleteAllAutorisations(ByVal Company As GCompany, ByVal GCommit As Boolean) As Boolean
        Return Execute(GCommit, "DELETE FROM CompanyService WHERE CompanyCode = @p0", Company.Code)
    End Function

    ''' <summary>Allows the company every service that GSafe holds.</summary>
    Public Function AddAllAutorisations(ByVal Company As GCompany, ByVal GCommit As Boolean) As Boolean
        Dim services As GBasic.GMDBResultSet = Nothing
        ' The service list is read from GSafe before any transaction on MDB is opened.
        If Not GSafeGSGlobal_definst.GSA.ExecuteQueryWithResultNoNbr("SELECT Code, Label, Flag FROM Service", services) Then Return False
        If GCommit Then MDB.BeginTransaction()
        Dim ok As Boolean = True
        ' The loop stops at the first failed link. The result is passed to EndTransaction when
        ' GCommit is set.
        While ok AndAlso Not services.EOF
            Dim service As New GSafe.GService
            service.Code.SQLToVB(services.rdoColumns("Code").Value)
            ' False is passed so that each link joins the transaction opened above rather than
            ' opening one of its own.
            ok = LinkAutorisation(Company, service, False)
            services.MoveNext()
        End While
        If GCommit Then MDB.EndTransaction(ok)
        Return ok
    End Function

    ''' <summary>Fills Company.CServices (built empty by the caller) with the services the company is allowed.</summary>
    Public Function BuildCollection(ByVal Company As GCompany) As Boolean
        Dim rs As GBasic.GMDBResultSet = Nothing
        ' A failed query returns False and leaves CServices as it was.
        If Query("SELECT Service_Code FROM CompanyService WHERE CompanyCode = @p0", rs, Company.Code) < 0 Then Return False
        While Not rs.EOF
            Dim service As New GSafe.GService
            service.Code.SQLToVB(rs.rdoColumns("Service_Code").Value)
            ' Codes already in the collection are skipped, so a second call, or a duplicate row,
            ' does not add the same key twice.
            If Not Company.CServices.Contains(service.Code.Value) Then Company.CServices.Add(service, service.Code.Value)
            rs.MoveNext()
        End While
        Return True
    End Function
#End Region

#Region "Receipt and duplicate printing formats"
    Public Function LinkReceiptPrintingFormat(ByVal Company As GCompany, ByVal PrintingFormat As GPrintingFormat, ByVal GCommit As Boolean) As Boolean
        ' Receipt links store PFType 0, which FindReceiptPrintingFormat searches for.
        Return Execute(GCommit, "INSERT INTO CompanyPrintingFormat (CompanyCode, Kind, PFType, PrintingFormat_CompanyCode, PrintingFormat_Code) VALUES (@p0, @p1, @p2, @p3, @p4)", Company.Code, ReceiptFormat, 0, PrintingFormat.CompanyCode, PrintingFormat.Code)
    End Function

    Public Function LinkDuplicatePrintingFormat(ByVal Company As GCompany, ByVal PrintingFormat As GPrintingFormat, ByVal FormatType As GDeclaration.EPFType, ByVal GCommit As Boolean) As Boolean
        Return Execute(GCommit, "INSERT INTO CompanyPrintingFormat (CompanyCode, Kind, PFType, PrintingFormat_CompanyCode, PrintingFormat_Code) VALUES (@p0, @p1, @p2, @p3, @p4)", Company.Code, DuplicateFormat, CInt(FormatType), PrintingFormat.CompanyCode, PrintingFormat.Code)
    End Function

    Public Function DeleteAllLinkReceiptPrintingFormat(ByVal Company As GCompany, ByVal GCommit As Boolean) As Boolean
        ' Removes every receipt link of the company, whatever its PFType.
        Return Execute(GCommit, "DELETE FROM CompanyPrintingFormat WHERE CompanyCode = @p0 AND Kind = @p1", Company.Code, ReceiptFormat)
    End Function

    Public Function DeleteAllLinkDuplicatePrintingFormat(ByVal Company As GCompany, ByVal FormatType As GDeclaration.EPFType, ByVal GCommit As Boolean) As Boolean
        ' Only duplicate links of the given format type are removed. Other types stay linked.
        Return Execute(GCommit, "DELETE FROM CompanyPrintingFormat WHERE CompanyCode = @p0 AND Kind = @p1 AND PFType = @p2", Company.Code, DuplicateFormat, CInt(FormatType))
    End Function

    Public Function FindReceiptPrintingFormat(ByVal CompanyCode As GBasic.GBString, ByVal PrinterTypeCode As GDevice.GDeclaration.EPrinterType, ByRef PrintingFormat As GPrintingFormat) As Boolean
        ' The receipt search uses PFType 0, matching what LinkReceiptPrintingFormat stores.
        Return FindLinkedPrintingFormat(CompanyCode, ReceiptFormat, 0, PrinterTypeCode, PrintingFormat)
    End Function

    Public Function FindDuplicatePrintingFormat(ByVal CompanyCode As GBasic.GBString, ByVal PrinterTypeCode As GDevice.GDeclaration.EPrinterType, ByVal FormatType As GDeclaration.EPFType, ByRef PrintingFormat As GPrintingFormat) As Boolean
        Return FindLinkedPrintingFormat(CompanyCode, DuplicateFormat, FormatType, PrinterTypeCode, PrintingFormat)
    End Function

    ''' <summary>The linked format of that kind made for the printer type.</summary>
    Private Function FindLinkedPrintingFormat(ByVal CompanyCode As GBasic.GBString, ByVal Kind As Integer, ByVal FormatType As Integer, ByVal PrinterTypeCode As Integer, ByRef PrintingFormat As GPrintingFormat) As Boolean
        Dim rs As GBasic.GMDBResultSet = Nothing
        ' The join keeps only formats whose PrinterType_Code equals the printer type asked for.
        ' Zero rows and a failed query both return False, and when several formats match only the
        ' first row is used.
        If Query("SELECT P.CompanyCode, P.Code FROM CompanyPrintingFormat L INNER JOIN PrintingFormat P ON P.CompanyCode = L.PrintingFormat_CompanyCode AND P.Code = L.PrintingFormat_Code" &
                 " WHERE L.CompanyCode = @p0 AND L.Kind = @p1 AND L.PFType = @p2 AND P.PrinterType_Code = @p3", rs, CompanyCode, Kind, FormatType, PrinterTypeCode) <= 0 Then Return False
        ' The key read from the join is passed to MPrinting, and its result becomes this method's
        ' result.
        Return GGlobal.MPrinting.FindPrintingFormat(New GBasic.GBString(GBasic.GBString.ConvertFromSQL(rs.rdoColumns("CompanyCode").Value)), New GBasic.GBString(GBasic.GBString.ConvertFromSQL(rs.rdoColumns("Code").Value)), PrintingFormat)
    End Function
#End Region
End Class
