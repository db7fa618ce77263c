' Reads and writes contract customers, contracts and their link tables (ContractPriceGroup,
' ContractCustomerGroup, CashDeskModelContractCustomer) by building SQL text and running it
' through GGlobal.MDB. Read methods copy rows into GContractCustomer or GContract objects through
' two private mappers, which find columns by name. Write methods share one pattern: begin a
' transaction only when GCommit is True, run the statement, end the transaction with the success
' flag, and on failure put the class, method and key into GGlobal.GDI.Error.
' FindFirstContractCustomer and FindNextContractCustomer share an open cursor held in a field, so
' FindFirst must come first. The objects pad part rebuilds a view for each company and cash desk,
' then reads it 50 rows per page with nested TOP queries and can work out which page holds a given
' row.
Option Strict Off
Option Explicit On
Imports System.Collections.Generic
Imports System.Text

''' <summary>
''' Each instance holds at most one open customer cursor, shared by FindFirstContractCustomer and
''' FindNextContractCustomer, so one instance cannot run two such walks at the same time.
''' </summary>
Friend Class GMContractCustomer
    ''' <summary>
    ''' Domain key passed with an Error_renamed value to GGlobal.MMessage.FindMessage when
    ''' UpdateObjectsPadTable looks up column captions.
    ''' </summary>
    Private Const MyDomain As GDeclaration.EGDDomain = GDeclaration.EGDDomain.EGDDGMContractCustomer

    ''' <summary>
    ''' Members take implicit values from 0 upward, matching the trailing notes (EColumnCode is 2,
    ''' EColumnCompanyCode is 9). FindMessage uses these values as message indices, so inserting or
    ''' reordering members changes which caption each pad column gets.
    ''' </summary>
    Private Enum Error_renamed
        EFindContractCustomer '0
        EFindContract
        EColumnCode '2
        EColumnName '3
        EColumnZipCode '4
        EColumnTown '5
        EColumnCountry '6
        EColumnClientType '7
        EColumnExternalReference '8
        EColumnCompanyCode '9
    End Enum

    ''' <summary>
    ''' Cursor opened by FindFirstContractCustomer and moved by FindNextContractCustomer. When
    ''' FindFirst finds rows it stays open, and it is closed only once FindNext reaches EOF.
    ''' </summary>
    Private ContractCustomerResultSet As GBasic.GMDBResultSet

    'Retrieve the ContractCustomers of the company with the given name.  The
    'result is contractCustomerList, the method returns true if the search is valid
    Public Function FindContractCustomerListWithLabel(ByVal CompanyCode As GBasic.GBString, ByVal Label As GBasic.GBString, ByRef contractCustomerList As GCollectionGContractCustomer) As Boolean
        Dim ResultSet As GBasic.GMDBResultSet = Nothing
        Dim Command As String
        Dim NoError As Boolean
        Dim contractCustomer As GContractCustomer

        'Set the default error value
        NoError = True
        ' Created before the query runs, so the ByRef argument never keeps items from an earlier
        ' call, even when the query fails.
        contractCustomerList = New GCollectionGContractCustomer

        'Build the requests
        Command = "SELECT CompanyCode,Code,Name,Address1,Address2,Address3,PostCode,Town,"
        Command = Command & "Country, TelephonNumber,FaxNumber,Mail,ContactName,ContactSurName,ContactJob,"
        Command = Command & "ExternRef,ActivityCode,LegalStatus,Comment,CustomerType_CompanyCode,CustomerType,DateOfPayment_CompanyCode,"
        Command = Command & "DateOfPayment,DateOfPaymentType_CompanyCode,DateOfPaymentType,BillingPeriod_CompanyCode,BillingPeriod,DefaultPayment_CompanyCode,"
        Command = Command & "DefaultPayment,Nationality_CompanyCode,Nationality,CashDeskPayment,NumberOfVoucher,OrderEntry,InvoicingWithGroup,ContractType,Valid,"
        Command = Command & "InsertDate,UpdateDate,ActCalendar_CompanyCode,ActCalendar_Code,ActCalendar_Type,BAddress1,BAddress2,BAddress3,BPostCode,BTown,"
        Command = Command & "BCountry, BTelephonNumber,BFaxNumber,BMail,BContactName,Group_CompanyCode,Group_Code,Group_Type,PaymentGroup_CompanyCode,"
        Command = Command & "PaymentGroup_Code,PaymentGroup_Type,Contract_CompanyCode,Contract_Code,Account_Code, Account_CompanyCode,TaxID,DeliveryNoteValid,"
        Command = Command & "SmallDeliveryNote,BigDeliveryNote,DeliveryNoteCopyQuantity,ExternalRef,SortOrder,DunningDate_CompanyCode,DunningDate_Code,"
        Command = Command & "RideContract_Code,RideContract_CompanyCode,TermPaymentForInternet"
        Command = Command & " FROM ContractCustomer"
        ' VBtoSQLEgal supplies both the comparison and the value, because nothing else is written
        ' after the column name.
        Command = Command & " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal
        Command = Command & " AND Name" & Label.VBtoSQLEgal

        ' The order clause comes from configuration for this company and the B2B customer data
        ' type. It must be appended after the WHERE conditions.
        Command = Command & GGlobal.GDI.OrderByClause(CompanyCode, GDeclaration.EDataType.EDTB2BCustomer, "")

        ' This variant returns no record count, so rows are found only by walking until EOF.
        NoError = GGlobal.MDB.ExecuteQueryWithResultNoNbr(Command, ResultSet)

        If NoError Then
            'Copy each result in a ContractCustomer of the list

            While (Not ResultSet.EOF)
                ' A new instance for each row, because the mapper writes into whatever object it
                ' is given.
                contractCustomer = New GContractCustomer
                'Initialise the ContractCustomer with the request
                InitContractCustomerFromResultSet(ResultSet, contractCustomer)
                contractCustomerList.Add(contractCustomer, Nothing, Nothing, Nothing)

                'Read the following result
                ResultSet.MoveNext()
            End While
        End If

        ' Runs whether or not rows were read. The Nothing check covers a query that failed before
        ' creating a result set.
        If ResultSet IsNot Nothing Then ResultSet.Close()

        'Return Result Value
        FindContractCustomerListWithLabel = NoError

    End Function

    ''' <summary>
    ''' Finds one customer by company and code. Zero rows and more than one row are treated the same
    ''' way: an informational error is recorded and False is returned. The caller must pass an
    ''' existing instance, because the mapper fills its fields and does not create it (FindContract,
    ''' by contrast, creates a new GContract).
    ''' </summary>
    Public Function FindContractCustomer(ByVal CompanyCode As GBasic.GBString, ByVal Code As GBasic.GBString, ByRef ContractCustomer As GContractCustomer) As Boolean

        Dim ResultSet As GBasic.GMDBResultSet = Nothing
        Dim Command As String
        Dim NoError As Boolean
        Dim NbRecord As Integer

        'Set the default error value
        NoError = True

        'Build the requests
        Command = "SELECT CompanyCode,Code,Name,Address1,Address2,Address3,PostCode,Town,"
        Command = Command & "Country, TelephonNumber,FaxNumber,Mail,ContactName,ContactSurName,ContactJob,"
        Command = Command & "ExternRef,ActivityCode,LegalStatus,Comment,CustomerType_companyCode,CustomerType,DateOfPayment_CompanyCode,"
        Command = Command & "DateOfPayment,DateOfPaymentType_CompanyCode,DateOfPaymentType,BillingPeriod_CompanyCode,BillingPeriod,DefaultPayment_CompanyCode,"
        Command = Command & "DefaultPayment,Nationality_CompanyCode,Nationality,CashDeskPayment,NumberOfVoucher,OrderEntry,InvoicingWithGroup,ContractType,Valid,"
        Command = Command & "InsertDate,UpdateDate,ActCalendar_CompanyCode,ActCalendar_Code,ActCalendar_Type,BAddress1,BAddress2,BAddress3,BPostCode,BTown,"
        Command = Command & "BCountry, BTelephonNumber,BFaxNumber,BMail,BContactName,Group_CompanyCode,Group_Code,Group_Type,PaymentGroup_CompanyCode,"
        Command = Command & "PaymentGroup_Code,PaymentGroup_Type,Contract_CompanyCode,Contract_Code,Account_Code, Account_CompanyCode,TaxID,DeliveryNoteValid,"
        Command = Command & "SmallDeliveryNote,BigDeliveryNote,DeliveryNoteCopyQuantity,ExternalRef,SortOrder,DunningDate_CompanyCode,DunningDate_Code,"
        Command = Command & "RideContract_Code,RideContract_CompanyCode,TermPaymentForInternet"
        Command = Command & " FROM ContractCustomer "
        Command = Command & " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal
        Command = Command & " AND Code" & Code.VBtoSQLEgal

        ' The counting variant is used so that NbRecord can require exactly one match.
        NoError = GGlobal.MDB.ExecuteQueryWithResult(Command, ResultSet, NbRecord)

        If NoError Then

            'If result empty or more than 1 then RETURN
            'Else, copy the result in ContractCustomer

            If NbRecord <> 1 Then
                ' Records an informational-level error that names this class and method, with
                ' company code and code as detail. On this path the caller's object is left
                ' unchanged.
                GGlobal.GDI.Error.Init(GGlobal.MMessage, 2, 0, GBasic.GDeclaration.EErrorLevel.EInfo, "GMContractCustomer", "FindContractCustomer", CompanyCode.Value & " " & Code.Value, "".ToString, 0, "")
                NoError = False
            Else
                ' Overwrites every mapped field of the caller's object with the single matching
                ' row.
                InitContractCustomerFromResultSet(ResultSet, ContractCustomer)
            End If
        End If

        ' Closes the result set on both the match and the no-match paths.
        If ResultSet Is Nothing = False Then ResultSet.Close()

        'Return Result Value
        FindContractCustomer = NoError

    End Function

    'Retrieve the first occurence of ContractCustomer with the company.  The
    'result is ContractCustomer, the method returns true if the search is valid
    'Else, false is returned
    Public Function FindFirstContractCustomer(ByVal Company As GCompany, ByVal WithSuppliers As Boolean, ByRef ContractCustomer As GContractCustomer) As Boolean
        Dim Command As String
        Dim NoError As Boolean
        Dim NbRecord As Integer

        'Set the default error value
        NoError = True
        'Build the requests
        Command = "SELECT CompanyCode,Code,Name,Address1,Address2,Address3,PostCode,Town,"
        Command = Command & "Country, TelephonNumber,FaxNumber,Mail,ContactName,ContactSurName,ContactJob,"
        Command = Command & "ExternRef,ActivityCode,LegalStatus,Comment,CustomerType_companyCode,CustomerType,DateOfPayment_CompanyCode,"
        Command = Command & "DateOfPayment,DateOfPaymentType_CompanyCode,DateOfPaymentType,BillingPeriod_CompanyCode,BillingPeriod,DefaultPayment_CompanyCode,"
        Command = Command & "DefaultPayment,Nationality_CompanyCode,Nationality,CashDeskPayment,NumberOfVoucher,OrderEntry,InvoicingWithGroup,ContractType,Valid,"
        Command = Command & "InsertDate,UpdateDate,ActCalendar_CompanyCode,ActCalendar_Code,ActCalendar_Type,BAddress1,BAddress2,BAddress3,BPostCode,BTown,"
        Command = Command & "BCountry, BTelephonNumber,BFaxNumber,BMail,BContactName,Group_CompanyCode,Group_Code,Group_Type,PaymentGroup_CompanyCode,"
        Command = Command & "PaymentGroup_Code,PaymentGroup_Type,Contract_CompanyCode,Contract_Code,Account_Code, Account_CompanyCode,TaxID,DeliveryNoteValid,"
        Command = Command & "SmallDeliveryNote,BigDeliveryNote,DeliveryNoteCopyQuantity,ExternalRef,SortOrder,DunningDate_CompanyCode,DunningDate_Code,"
        Command = Command & "RideContract_Code,RideContract_CompanyCode,TermPaymentForInternet"
        Command = Command & " FROM ContractCustomer "
        ' The company object builds the whole company condition, with WithSuppliers passed through
        ' to it, instead of comparing against a single code.
        Command = Command & " WHERE CompanyCode" & Company.ConfigCodeToSQLEgal(WithSuppliers)
        ' The order clause is taken from Company.Code alone, even when the condition above can
        ' cover more than one company code.
        Command = Command & GGlobal.GDI.OrderByClause(Company.Code, GDeclaration.EDataType.EDTB2BCustomer, "")

        ' The result goes into the field rather than a local, so it outlives this call for
        ' FindNextContractCustomer.
        NoError = GGlobal.MDB.ExecuteQueryWithResult(Command, ContractCustomerResultSet, NbRecord)


        'If no result then close result
        If NbRecord = 0 Then
            If ContractCustomerResultSet IsNot Nothing Then ContractCustomerResultSet.Close()
            NoError = False
        End If

        ' Maps the current row, which right after the query is the first one.
        If NoError Then
            'Initialise the ContractCustomer with the request
            InitContractCustomerFromResultSet(ContractCustomerResultSet, ContractCustomer)
        End If


        ' Only the class, method and company code on the shared error object are set here.
        ' Error.Init is not called, unlike in FindContractCustomer.
        If Not NoError Then
            GGlobal.GDI.Error.Class = "GMContractCustomer"
            GGlobal.GDI.Error.Method = "FindFirstContractCustomer"
            GGlobal.GDI.Error.Info = Company.Code.Value
        End If
        'Return Result Value
        FindFirstContractCustomer = NoError

    End Function

    ''' <summary>
    ''' Searches ExternalRef across all companies, because no company condition is added. It returns
    ''' Nothing when the query fails and an empty collection when nothing matches, so callers must
    ''' handle both.
    ''' </summary>
    Public Function FindContractCustomerByExternalRef(ByVal ExternalRef As GBasic.GBString) As GBasic.GGenericCollection(Of GContractCustomer)
        Dim ResultSet As GBasic.GMDBResultSet = Nothing
        Dim Command As String
        Dim NoError As Boolean
        Dim contractCustomer As GContractCustomer
        Dim NbRecord As Integer
        Dim output As GBasic.GGenericCollection(Of GContractCustomer) = Nothing

        'Set the default error value
        NoError = True

        'Build the requests
        Command = "SELECT CompanyCode,Code,Name,Address1,Address2,Address3,PostCode,Town,"
        Command = Command & "Country, TelephonNumber,FaxNumber,Mail,ContactName,ContactSurName,ContactJob,"
        Command = Command & "ExternRef,ActivityCode,LegalStatus,Comment,CustomerType_companyCode,CustomerType,DateOfPayment_CompanyCode,"
        Command = Command & "DateOfPayment,DateOfPaymentType_CompanyCode,DateOfPaymentType,BillingPeriod_CompanyCode,BillingPeriod,DefaultPayment_CompanyCode,"
        Command = Command & "DefaultPayment,Nationality_CompanyCode,Nationality,CashDeskPayment,NumberOfVoucher,OrderEntry,InvoicingWithGroup,ContractType,Valid,"
        Command = Command & "InsertDate,UpdateDate,ActCalendar_CompanyCode,ActCalendar_Code,ActCalendar_Type,BAddress1,BAddress2,BAddress3,BPostCode,BTown,"
        Command = Command & "BCountry, BTelephonNumber,BFaxNumber,BMail,BContactName,Group_CompanyCode,Group_Code,Group_Type,PaymentGroup_CompanyCode,"
        Command = Command & "PaymentGroup_Code,PaymentGroup_Type,Contract_CompanyCode,Contract_Code,Account_Code, Account_CompanyCode,TaxID,DeliveryNoteValid,"
        Command = Command & "SmallDeliveryNote,BigDeliveryNote,DeliveryNoteCopyQuantity,ExternalRef,SortOrder,DunningDate_CompanyCode,DunningDate_Code,"
        Command = Command & "RideContract_Code,RideContract_CompanyCode,TermPaymentForInternet"
        Command = Command & " FROM ContractCustomer "
        ' ExternalRef is compared with VBtoSQLEgal here. ExternRef is a different column and is
        ' not used for this search.
        Command = Command & " WHERE ExternalRef" & ExternalRef.VBtoSQLEgal

        NoError = GGlobal.MDB.ExecuteQueryWithResult(Command, ResultSet, NbRecord)

        If NoError Then
            ' The collection is created only after the query succeeds. That is what makes Nothing
            ' mean failure.
            output = New GBasic.GGenericCollection(Of GContractCustomer)

            While (Not ResultSet.EOF)
                contractCustomer = New GContractCustomer

                InitContractCustomerFromResultSet(ResultSet, contractCustomer)
                output.Add(contractCustomer, Nothing, Nothing, Nothing)

                ResultSet.MoveNext()
            End While
        End If

        ' Closes the result set whether or not the loop ran.
        If ResultSet IsNot Nothing = True Then ResultSet.Close()

        Return output

    End Function

    'Retrieve the next occurence of ContractCustomer with the company.  The
    'result is ContractCustomer, If there is no next occurence, the method returns
    'false.
    Public Function FindNextContractCustomer(ByRef ContractCustomer As GContractCustomer) As Boolean
        Dim NoError As Boolean

        'Set the default error value
        NoError = True

        'Select the result
        ContractCustomerResultSet.MoveNext()

        ' EOF is checked after moving, so the row already mapped by FindFirst is never returned
        ' twice.
        If ContractCustomerResultSet.EOF = True Then
            'If no result then RETURN
            NoError = False
            ' Closing at the end means the cursor is not held open after the walk.
            ContractCustomerResultSet.Close()
        End If

        If NoError Then
            'Else, copy the result in ContractCustomer
            'Initialise the ContractCustomer with the request
            InitContractCustomerFromResultSet(ContractCustomerResultSet, ContractCustomer)
        End If

        'Return Result Value
        FindNextContractCustomer = NoError

    End Function


    'Store the result Set in MyResult into ContractCustomer
    Private Sub InitContractCustomerFromResultSet(ByRef MyResult As GBasic.GMDBResultSet, ByRef ContractCustomer As GContractCustomer)
        'Initialise the ContractCustomer with the result
        ContractCustomer.CompanyCode.SQLToVB(MyResult.rdoColumns("CompanyCode").Value)
        ContractCustomer.Code.SQLToVB(MyResult.rdoColumns("Code").Value)
        ContractCustomer.Name.SQLToVB(MyResult.rdoColumns("Name").Value)
        ContractCustomer.Address1.SQLToVB(MyResult.rdoColumns("Address1").Value)
        ContractCustomer.Address2.SQLToVB(MyResult.rdoColumns("Address2").Value)
        ContractCustomer.Address3.SQLToVB(MyResult.rdoColumns("Address3").Value)
        ContractCustomer.PostCode.SQLToVB(MyResult.rdoColumns("PostCode").Value)
        ContractCustomer.Town.SQLToVB(MyResult.rdoColumns("Town").Value)
        ContractCustomer.Country.SQLToVB(MyResult.rdoColumns("Country").Value)
        ContractCustomer.TelephonNumber.SQLToVB(MyResult.rdoColumns("TelephonNumber").Value)
        ContractCustomer.FaxNumber.SQLToVB(MyResult.rdoColumns("FaxNumber").Value)
        ContractCustomer.Mail.SQLToVB(MyResult.rdoColumns("Mail").Value)
        ContractCustomer.ContactName.SQLToVB(MyResult.rdoColumns("ContactName").Value)
        ContractCustomer.ContactSurName.SQLToVB(MyResult.rdoColumns("ContactSurName").Value)
        ContractCustomer.ContactJob.SQLToVB(MyResult.rdoColumns("ContactJob").Value)
        ContractCustomer.ExternRef.SQLToVB(MyResult.rdoColumns("ExternRef").Value)
        ContractCustomer.ActivityCode.SQLToVB(MyResult.rdoColumns("ActivityCode").Value)
        ContractCustomer.LegalStatus.SQLToVB(MyResult.rdoColumns("LegalStatus").Value)
        ContractCustomer.Comment.SQLToVB(MyResult.rdoColumns("Comment").Value)
        ' Valid, CashDeskPayment, NumberOfVoucher, OrderEntry and InvoicingWithGroup are converted
        ' with the driver type. The write methods use the same driver type when turning them back
        ' into SQL.
        ContractCustomer.Valid.SQLToVB(MyResult.rdoColumns("Valid").Value, GGlobal.MDB.BaseType)
        ContractCustomer.InsertDate.SQLToVB(MyResult.rdoColumns("InsertDate").Value)
        ContractCustomer.UpdateDate.SQLToVB(MyResult.rdoColumns("UpdateDate").Value)
        ContractCustomer.ActCalendar_CompanyCode.SQLToVB(MyResult.rdoColumns("ActCalendar_CompanyCode").Value)
        ContractCustomer.ActCalendar_Code.SQLToVB(MyResult.rdoColumns("ActCalendar_Code").Value)
        ContractCustomer.ActCalendar_Type.SQLToVB(MyResult.rdoColumns("ActCalendar_Type").Value)
        ContractCustomer.CustomerType_CompanyCode.SQLToVB(MyResult.rdoColumns("CustomerType_CompanyCode").Value)
        ContractCustomer.CustomerType.SQLToVB(MyResult.rdoColumns("CustomerType").Value)
        ContractCustomer.DateOfPayment_CompanyCode.SQLToVB(MyResult.rdoColumns("DateOfPayment_CompanyCode").Value)
        ContractCustomer.DateOfPayment.SQLToVB(MyResult.rdoColumns("DateOfPayment").Value)
        ContractCustomer.DateOfPaymentType_CompanyCode.SQLToVB(MyResult.rdoColumns("DateOfPaymentType_CompanyCode").Value)
        ContractCustomer.DateOfPaymentType.SQLToVB(MyResult.rdoColumns("DateOfPaymentType").Value)
        ContractCustomer.BillingPeriod_CompanyCode.SQLToVB(MyResult.rdoColumns("BillingPeriod_CompanyCode").Value)
        ContractCustomer.BillingPeriod.SQLToVB(MyResult.rdoColumns("BillingPeriod").Value)
        ContractCustomer.DefaultPayment_CompanyCode.SQLToVB(MyResult.rdoColumns("DefaultPayment_CompanyCode").Value)
        ContractCustomer.DefaultPayment.SQLToVB(MyResult.rdoColumns("DefaultPayment").Value)
        ContractCustomer.Nationality_CompanyCode.SQLToVB(MyResult.rdoColumns("Nationality_CompanyCode").Value)
        ContractCustomer.Nationality.SQLToVB(MyResult.rdoColumns("Nationality").Value)
        ContractCustomer.CashDeskPayment.SQLToVB(MyResult.rdoColumns("CashDeskPayment").Value, GGlobal.MDB.BaseType)
        ContractCustomer.NumberOfVoucher.SQLToVB(MyResult.rdoColumns("NumberOfVoucher").Value, GGlobal.MDB.BaseType)
        ContractCustomer.OrderEntry.SQLToVB(MyResult.rdoColumns("OrderEntry").Value, GGlobal.MDB.BaseType)
        ContractCustomer.InvoicingWithGroup.SQLToVB(MyResult.rdoColumns("InvoicingWithGroup").Value, GGlobal.MDB.BaseType)
        ' Assigned without a conversion helper. Option Strict Off allows the implicit conversion
        ' from the column value to the property type.
        ContractCustomer.ContractType = MyResult.rdoColumns("ContractType").Value
        ContractCustomer.BAddress1.SQLToVB(MyResult.rdoColumns("BAddress1").Value)
        ContractCustomer.BAddress2.SQLToVB(MyResult.rdoColumns("BAddress2").Value)
        ContractCustomer.BAddress3.SQLToVB(MyResult.rdoColumns("BAddress3").Value)
        ContractCustomer.BPostCode.SQLToVB(MyResult.rdoColumns("BPostCode").Value)
        ContractCustomer.BTown.SQLToVB(MyResult.rdoColumns("BTown").Value)
        ContractCustomer.BCountry.SQLToVB(MyResult.rdoColumns("BCountry").Value)
        ContractCustomer.BTelephonNumber.SQLToVB(MyResult.rdoColumns("BTelephonNumber").Value)
        ContractCustomer.BFaxNumber.SQLToVB(MyResult.rdoColumns("BFaxNumber").Value)
        ContractCustomer.BMail.SQLToVB(MyResult.rdoColumns("BMail").Value)
        ContractCustomer.BContactName.SQLToVB(MyResult.rdoColumns("BContactName").Value)
        ContractCustomer.Group_CompanyCode.SQLToVB(MyResult.rdoColumns("Group_CompanyCode").Value)
        ContractCustomer.Group_Code.SQLToVB(MyResult.rdoColumns("Group_Code").Value)
        ContractCustomer.Group_Type.SQLToVB(MyResult.rdoColumns("Group_Type").Value)
        ContractCustomer.PaymentGroup_CompanyCode.SQLToVB(MyResult.rdoColumns("PaymentGroup_CompanyCode").Value)
        ContractCustomer.PaymentGroup_Code.SQLToVB(MyResult.rdoColumns("PaymentGroup_Code").Value)
        ContractCustomer.PaymentGroup_Type.SQLToVB(MyResult.rdoColumns("PaymentGroup_Type").Value)
        ContractCustomer.Contract_Code.SQLToVB(MyResult.rdoColumns("Contract_Code").Value)
        ContractCustomer.Contract_CompanyCode.SQLToVB(MyResult.rdoColumns("Contract_CompanyCode").Value)
        ' The property names AccountCode and AccountCompanyCode differ from the column names
        ' Account_Code and Account_CompanyCode. Renaming either side breaks the mapping.
        ContractCustomer.AccountCode.SQLToVB(MyResult.rdoColumns("Account_Code").Value)
        ContractCustomer.AccountCompanyCode.SQLToVB(MyResult.rdoColumns("Account_CompanyCode").Value)
        ContractCustomer.TaxID.SQLToVB(MyResult.rdoColumns("TaxID").Value)
        ContractCustomer.DeliveryNoteValid.SQLToVB(MyResult.rdoColumns("DeliveryNoteValid").Value)
        ' SmallDeliveryNote, BigDeliveryNote, DeliveryNoteCopyQuantity and SortOrder are plain
        ' assignments like ContractType, and the write methods concatenate them back as plain
        ' text.
        ContractCustomer.SmallDeliveryNote = MyResult.rdoColumns("SmallDeliveryNote").Value
        ContractCustomer.BigDeliveryNote = MyResult.rdoColumns("BigDeliveryNote").Value
        ContractCustomer.DeliveryNoteCopyQuantity = MyResult.rdoColumns("DeliveryNoteCopyQuantity").Value
        ContractCustomer.ExternalRef.SQLToVB(MyResult.rdoColumns("ExternalRef").Value)
        ContractCustomer.SortOrder = MyResult.rdoColumns("SortOrder").Value
        ContractCustomer.DunningDate_CompanyCode.SQLToVB(MyResult.rdoColumns("DunningDate_CompanyCode").Value)
        ContractCustomer.DunningDate_Code.SQLToVB(MyResult.rdoColumns("DunningDate_Code").Value)
        ContractCustomer.RideContract_Code.SQLToVB(MyResult.rdoColumns("RideContract_Code").Value)
        ContractCustomer.RideContract_CompanyCode.SQLToVB(MyResult.rdoColumns("RideContract_CompanyCode").Value)
        ContractCustomer.TermPaymentForInternet.SQLToVB(MyResult.rdoColumns("TermPaymentForInternet").Value)

    End Sub
    ''' <summary>
    ''' Lists the price groups linked to a contract as company and code pairs read from
    ''' ContractPriceGroup. The list is replaced first, so it is empty when the query fails or finds
    ''' no links.
    ''' </summary>
    Public Function GetSalePriceGroupeList(ByVal contract As GContract, ByRef PGList As GBasic.GCollectionGCodeAndCompany) As Boolean
        Dim ResultSet As GBasic.GMDBResultSet = Nothing
        Dim Command As String
        Dim NoError As Boolean
        Dim NbRecord As Integer
        Dim PG As GBasic.GCodeAndCompany
        ' A single GBString is reused to convert both columns of every row. Each converted value
        ' is read out into PG before the next conversion.
        Dim Buf As New GBasic.GBString

        'Set the default error value
        NoError = True
        PGList = New GBasic.GCollectionGCodeAndCompany

        'Build the requests
        Command = "SELECT PriceGroup_CompanyCode,PriceGroup_Code"
        Command = Command & " FROM ContractPriceGroup"
        Command = Command & " WHERE CompanyCode" & contract.CompanyCode.VBtoSQLEgal
        Command = Command & " AND Contract_Code" & contract.Code.VBtoSQLEgal


        ' NbRecord is filled but not used. The loop depends only on EOF.
        NoError = GGlobal.MDB.ExecuteQueryWithResult(Command, ResultSet, NbRecord)

        If NoError Then
            While (Not ResultSet.EOF)
                PG = New GBasic.GCodeAndCompany
                Buf.SQLToVB(ResultSet.rdoColumns("PriceGroup_Code").Value)
                PG.Code = Buf.Value
                Buf.SQLToVB(ResultSet.rdoColumns("PriceGroup_CompanyCode").Value)
                PG.CompanyCode = Buf.Value
                PGList.Add(PG, Nothing, Nothing, Nothing)

                ResultSet.MoveNext()
            End While
            ' Closed only in the success branch, after the last row.
            ResultSet.Close()
        End If
        'Return Result Value
        GetSalePriceGroupeList = NoError

    End Function
    'Add a new ContractCustomer in the database
    Public Function AddNewContractCustomer(ByVal ContractCustomer As GContractCustomer, ByVal GCommit As Boolean) As Boolean

        Dim Command As String
        Dim NoError As Boolean
        Dim CurrentDate As New GBasic.GBDate

        'Set the default error and value
        NoError = True
        ' Now is read once, so both timestamps in the row are identical.
        CurrentDate.Value = Now

        'Build the request
        Command = " INSERT INTO ContractCustomer (CompanyCode,Code,Name,Address1,Address2,Address3,PostCode,Town,"
        Command = Command & "Country, TelephonNumber,FaxNumber,Mail,ContactName,ContactSurName,ContactJob,"
        Command = Command & "ExternRef,ActivityCode,LegalStatus,Comment,CustomerType_CompanyCode,CustomerType,DateOfPayment_CompanyCode,"
        Command = Command & "DateOfPayment,DateOfPaymentType_CompanyCode,DateOfPaymentType,BillingPeriod_CompanyCode,BillingPeriod,"
        Command = Command & "DefaultPayment_CompanyCode,DefaultPayment,Nationality_CompanyCode,Nationality,CashDeskPayment,NumberOfVoucher,"
        Command = Command & "OrderEntry, InvoicingWithGroup, ContractType, Valid, InsertDate, UpdateDate, ActCalendar_CompanyCode, ActCalendar_Code, ActCalendar_Type, "
        Command = Command & "BAddress1,BAddress2,BAddress3,BPostCode,BTown,BCountry, BTelephonNumber,BFaxNumber,BMail,"
        ' Group_Type comes before Group_Code here, while the SELECT lists have Group_Code first.
        ' The VALUES below follow this insert order, and that is the only order that matters for
        ' the pairing.
        Command = Command & "BContactName,Group_CompanyCode,Group_Type,Group_Code,PaymentGroup_CompanyCode,PaymentGroup_Type,PaymentGroup_Code, Contract_CompanyCode,"
        Command = Command & "Contract_Code, Account_Code, Account_companycode,TaxID,DeliveryNoteValid,SmallDeliveryNote,BigDeliveryNote,DeliveryNoteCopyQuantity,"
        Command = Command & "ExternalRef,SortOrder,DunningDate_CompanyCode,DunningDate_Code, RideContract_Code, RideContract_CompanyCode,TermPaymentForInternet)"
        Command = Command & " VALUES (" & ContractCustomer.CompanyCode.VBtoSQL
        Command = Command & "," & ContractCustomer.Code.VBtoSQL
        Command = Command & "," & ContractCustomer.Name.VBtoSQL
        Command = Command & "," & ContractCustomer.Address1.VBtoSQL
        Command = Command & "," & ContractCustomer.Address2.VBtoSQL
        Command = Command & "," & ContractCustomer.Address3.VBtoSQL
        Command = Command & "," & ContractCustomer.PostCode.VBtoSQL
        Command = Command & "," & ContractCustomer.Town.VBtoSQL
        Command = Command & "," & ContractCustomer.Country.VBtoSQL
        Command = Command & "," & ContractCustomer.TelephonNumber.VBtoSQL
        Command = Command & "," & ContractCustomer.FaxNumber.VBtoSQL
        Command = Command & "," & ContractCustomer.Mail.VBtoSQL
        Command = Command & "," & ContractCustomer.ContactName.VBtoSQL
        Command = Command & "," & ContractCustomer.ContactSurName.VBtoSQL
        Command = Command & "," & ContractCustomer.ContactJob.VBtoSQL
        Command = Command & "," & ContractCustomer.ExternRef.VBtoSQL
        Command = Command & "," & ContractCustomer.ActivityCode.VBtoSQL
        Command = Command & "," & ContractCustomer.LegalStatus.VBtoSQL
        Command = Command & "," & ContractCustomer.Comment.VBtoSQL
        Command = Command & "," & ContractCustomer.CustomerType_CompanyCode.VBtoSQL
        Command = Command & "," & ContractCustomer.CustomerType.VBtoSQL
        Command = Command & "," & ContractCustomer.DateOfPayment_CompanyCode.VBtoSQL
        Command = Command & "," & ContractCustomer.DateOfPayment.VBtoSQL
        Command = Command & "," & ContractCustomer.DateOfPaymentType_CompanyCode.VBtoSQL
        Command = Command & "," & ContractCustomer.DateOfPaymentType.VBtoSQL
        Command = Command & "," & ContractCustomer.BillingPeriod_CompanyCode.VBtoSQL
        Command = Command & "," & ContractCustomer.BillingPeriod.VBtoSQL
        Command = Command & "," & ContractCustomer.DefaultPayment_CompanyCode.VBtoSQL
        Command = Command & "," & ContractCustomer.DefaultPayment.VBtoSQL
        Command = Command & "," & ContractCustomer.Nationality_CompanyCode.VBtoSQL
        Command = Command & "," & ContractCustomer.Nationality.VBtoSQL
        Command = Command & "," & ContractCustomer.CashDeskPayment.VBtoSQL(GGlobal.MDB.BaseType)
        Command = Command & "," & ContractCustomer.NumberOfVoucher.VBtoSQL(GGlobal.MDB.BaseType)
        Command = Command & "," & ContractCustomer.OrderEntry.VBtoSQL(GGlobal.MDB.BaseType)
        Command = Command & "," & ContractCustomer.InvoicingWithGroup.VBtoSQL(GGlobal.MDB.BaseType)
        ' ContractType is concatenated as its plain text form, without a VBtoSQL helper.
        Command = Command & "," & ContractCustomer.ContractType
        Command = Command & "," & ContractCustomer.Valid.VBtoSQL(GGlobal.MDB.BaseType)
        ' The same CurrentDate fills InsertDate and then UpdateDate.
        Command = Command & "," & CurrentDate.DateTimeVBtoSQL(GGlobal.MDB.BaseType)
        Command = Command & "," & CurrentDate.DateTimeVBtoSQL(GGlobal.MDB.BaseType)
        Command = Command & "," & ContractCustomer.ActCalendar_CompanyCode.VBtoSQL
        Command = Command & "," & ContractCustomer.ActCalendar_Code.VBtoSQL
        Command = Command & "," & ContractCustomer.ActCalendar_Type.VBtoSQL
        Command = Command & "," & ContractCustomer.BAddress1.VBtoSQL
        Command = Command & "," & ContractCustomer.BAddress2.VBtoSQL
        Command = Command & "," & ContractCustomer.BAddress3.VBtoSQL
        Command = Command & "," & ContractCustomer.BPostCode.VBtoSQL
        Command = Command & "," & ContractCustomer.BTown.VBtoSQL
        Command = Command & "," & ContractCustomer.BCountry.VBtoSQL
        Command = Command & "," & ContractCustomer.BTelephonNumber.VBtoSQL
        Command = Command & "," & ContractCustomer.BFaxNumber.VBtoSQL
        Command = Command & "," & ContractCustomer.BMail.VBtoSQL
        Command = Command & "," & ContractCustomer.BContactName.VBtoSQL
        Command = Command & "," & ContractCustomer.Group_CompanyCode.VBtoSQL
        Command = Command & "," & ContractCustomer.Group_Type.VBtoSQL
        Command = Command & "," & ContractCustomer.Group_Code.VBtoSQL
        Command = Command & "," & ContractCustomer.PaymentGroup_CompanyCode.VBtoSQL
        Command = Command & "," & ContractCustomer.PaymentGroup_Type.VBtoSQL
        Command = Command & "," & ContractCustomer.PaymentGroup_Code.VBtoSQL
        Command = Command & "," & ContractCustomer.Contract_CompanyCode.VBtoSQL
        Command = Command & "," & ContractCustomer.Contract_Code.VBtoSQL
        Command = Command & "," & ContractCustomer.AccountCode.VBtoSQL
        Command = Command & "," & ContractCustomer.AccountCompanyCode.VBtoSQL
        Command = Command & "," & ContractCustomer.TaxID.VBtoSQL
        Command = Command & "," & ContractCustomer.DeliveryNoteValid.VBtoSQL(GGlobal.MDB.BaseType)
        ' Delivery note sizes, the copy quantity and SortOrder (below) are written as plain
        ' numbers.
        Command = Command & "," & ContractCustomer.SmallDeliveryNote
        Command = Command & "," & ContractCustomer.BigDeliveryNote
        Command = Command & "," & ContractCustomer.DeliveryNoteCopyQuantity
        Command = Command & "," & ContractCustomer.ExternalRef.VBtoSQL
        Command = Command & "," & ContractCustomer.SortOrder
        Command = Command & "," & ContractCustomer.DunningDate_CompanyCode.VBtoSQL
        Command = Command & "," & ContractCustomer.DunningDate_Code.VBtoSQL
        Command = Command & "," & ContractCustomer.RideContract_Code.VBtoSQL
        Command = Command & "," & ContractCustomer.RideContract_CompanyCode.VBtoSQL
        Command = Command & "," & ContractCustomer.TermPaymentForInternet.VBtoSQL(GGlobal.MDB.BaseType)
        Command = Command & ")"

        ' With GCommit True this call owns the transaction, and its begin result gates the
        ' statement. With GCommit False the statement runs inside whatever transaction the caller
        ' has open. EndTransaction gets the final flag and is called whenever GCommit is True,
        ' even if BeginTransaction failed.
        If GCommit Then NoError = GGlobal.MDB.BeginTransaction
        If NoError Then NoError = GGlobal.MDB.ExecuteQuery(Command)
        If GCommit Then GGlobal.MDB.EndTransaction(NoError)

        ' Error details are set after the transaction has ended, so they describe the insert
        ' attempt whatever the outcome of the commit step.
        If Not NoError Then
            GGlobal.GDI.Error.Class = "GMContractCustomer"
            GGlobal.GDI.Error.Method = "AddNewContractCustomer"
            GGlobal.GDI.Error.Info = ContractCustomer.CompanyCode.Value & " " & ContractCustomer.Code.Value
        End If
        'Return Result Value
        AddNewContractCustomer = NoError

    End Function

    'Update a ContractCustomer in the database
    Public Function UpdateContractCustomer(ByVal ContractCustomer As GContractCustomer, ByVal GCommit As Boolean) As Boolean

        Dim Command As String
        Dim NoError As Boolean
        Dim CurrentDate As New GBasic.GBDate

        'Set the default error and value
        NoError = True
        CurrentDate.Value = Now

        'Build the request
        Command = "UPDATE ContractCustomer SET Name=" & ContractCustomer.Name.VBtoSQL
        Command = Command & ",Address1=" & ContractCustomer.Address1.VBtoSQL
        Command = Command & ",Address2=" & ContractCustomer.Address2.VBtoSQL
        Command = Command & ",Address3=" & ContractCustomer.Address3.VBtoSQL
        Command = Command & ",PostCode=" & ContractCustomer.PostCode.VBtoSQL
        Command = Command & ",Town=" & ContractCustomer.Town.VBtoSQL
        Command = Command & ",Country=" & ContractCustomer.Country.VBtoSQL
        Command = Command & ",TelephonNumber=" & ContractCustomer.TelephonNumber.VBtoSQL
        Command = Command & ",FaxNumber=" & ContractCustomer.FaxNumber.VBtoSQL
        Command = Command & ",Mail=" & ContractCustomer.Mail.VBtoSQL
        Command = Command & ",ContactName=" & ContractCustomer.ContactName.VBtoSQL
        Command = Command & ",ContactSurName=" & ContractCustomer.ContactSurName.VBtoSQL
        Command = Command & ",ContactJob=" & ContractCustomer.ContactJob.VBtoSQL
        Command = Command & ",ExternRef=" & ContractCustomer.ExternRef.VBtoSQL
        Command = Command & ",ActivityCode=" & ContractCustomer.ActivityCode.VBtoSQL
        Command = Command & ",LegalStatus=" & ContractCustomer.LegalStatus.VBtoSQL
        Command = Command & ",Comment=" & ContractCustomer.Comment.VBtoSQL
        Command = Command & ",CustomerType_CompanyCode=" & ContractCustomer.CustomerType_CompanyCode.VBtoSQL
        Command = Command & ",CustomerType=" & ContractCustomer.CustomerType.VBtoSQL
        Command = Command & ",DateOfPayment_CompanyCode=" & ContractCustomer.DateOfPayment_CompanyCode.VBtoSQL
        Command = Command & ",DateOfPayment=" & ContractCustomer.DateOfPayment.VBtoSQL
        Command = Command & ",DateOfPaymentType_CompanyCode=" & ContractCustomer.DateOfPaymentType_CompanyCode.VBtoSQL
        Command = Command & ",DateOfPaymentType=" & ContractCustomer.DateOfPaymentType.VBtoSQL
        Command = Command & ",BillingPeriod_CompanyCode=" & ContractCustomer.BillingPeriod_CompanyCode.VBtoSQL
        Command = Command & ",BillingPeriod=" & ContractCustomer.BillingPeriod.VBtoSQL
        Command = Command & ",DefaultPayment_CompanyCode=" & ContractCustomer.DefaultPayment_CompanyCode.VBtoSQL
        Command = Command & ",DefaultPayment=" & ContractCustomer.DefaultPayment.VBtoSQL
        Command = Command & ",Nationality_CompanyCode=" & ContractCustomer.Nationality_CompanyCode.VBtoSQL
        Command = Command & ",Nationality=" & ContractCustomer.Nationality.VBtoSQL
        Command = Command & ",CashDeskPayment=" & ContractCustomer.CashDeskPayment.VBtoSQL(GGlobal.MDB.BaseType)
        Command = Command & ",NumberOfVoucher=" & ContractCustomer.NumberOfVoucher.VBtoSQL(GGlobal.MDB.BaseType)
        Command = Command & ",OrderEntry=" & ContractCustomer.OrderEntry.VBtoSQL(GGlobal.MDB.BaseType)
        Command = Command & ",InvoicingWithGroup=" & ContractCustomer.InvoicingWithGroup.VBtoSQL(GGlobal.MDB.BaseType)
        ' Explicit CType to String for the numeric fields, with the same effect as the implicit
        ' concatenation in AddNewContractCustomer.
        Command = Command & ",ContractType=" & CType(ContractCustomer.ContractType, String)
        Command = Command & ",Valid=" & ContractCustomer.Valid.VBtoSQL(GGlobal.MDB.BaseType)
        Command = Command & ",UpdateDate=" & CurrentDate.DateTimeVBtoSQL(GGlobal.MDB.BaseType)
        Command = Command & ",ActCalendar_CompanyCode=" & ContractCustomer.ActCalendar_CompanyCode.VBtoSQL
        Command = Command & ",ActCalendar_Code=" & ContractCustomer.ActCalendar_Code.VBtoSQL
        Command = Command & ",ActCalendar_Type=" & ContractCustomer.ActCalendar_Type.VBtoSQL
        Command = Command & ",BAddress1=" & ContractCustomer.BAddress1.VBtoSQL
        Command = Command & ",BAddress2=" & ContractCustomer.BAddress2.VBtoSQL
        Command = Command & ",BAddress3=" & ContractCustomer.BAddress3.VBtoSQL
        Command = Command & ",BPostCode=" & ContractCustomer.BPostCode.VBtoSQL
        Command = Command & ",BTown=" & ContractCustomer.BTown.VBtoSQL
        Command = Command & ",BCountry=" & ContractCustomer.BCountry.VBtoSQL
        Command = Command & ",BTelephonNumber=" & ContractCustomer.BTelephonNumber.VBtoSQL
        Command = Command & ",BFaxNumber=" & ContractCustomer.BFaxNumber.VBtoSQL
        Command = Command & ",BMail=" & ContractCustomer.BMail.VBtoSQL
        Command = Command & ",BContactName=" & ContractCustomer.BContactName.VBtoSQL
        Command = Command & ",Group_CompanyCode=" & ContractCustomer.Group_CompanyCode.VBtoSQL
        Command = Command & ",Group_Type=" & ContractCustomer.Group_Type.VBtoSQL
        Command = Command & ",Group_Code=" & ContractCustomer.Group_Code.VBtoSQL
        Command = Command & ",PaymentGroup_CompanyCode=" & ContractCustomer.PaymentGroup_CompanyCode.VBtoSQL
        Command = Command & ",PaymentGroup_Type=" & ContractCustomer.PaymentGroup_Type.VBtoSQL
        Command = Command & ",PaymentGroup_Code=" & ContractCustomer.PaymentGroup_Code.VBtoSQL
        Command = Command & ",Contract_CompanyCode=" & ContractCustomer.Contract_CompanyCode.VBtoSQL
        Command = Command & ",Contract_Code=" & ContractCustomer.Contract_Code.VBtoSQL

        Command = Command & ",Account_CompanyCode = " & ContractCustomer.AccountCompanyCode.VBtoSQL
        Command = Command & ",Account_Code = " & ContractCustomer.AccountCode.VBtoSQL

        Command = Command & ",TaxID=" & ContractCustomer.TaxID.VBtoSQL
        Command = Command & ",DeliveryNoteValid=" & ContractCustomer.DeliveryNoteValid.VBtoSQL(GGlobal.MDB.BaseType)
        Command = Command & ",SmallDeliveryNote=" & CType(ContractCustomer.SmallDeliveryNote, String)
        Command = Command & ",BigDeliveryNote=" & CType(ContractCustomer.BigDeliveryNote, String)
        Command = Command & ",DeliveryNoteCopyQuantity=" & CType(ContractCustomer.DeliveryNoteCopyQuantity, String)
        Command = Command & ",ExternalRef=" & ContractCustomer.ExternalRef.VBtoSQL
        Command = Command & ",SortOrder=" & CType(ContractCustomer.SortOrder, String)
        Command = Command & ",DunningDate_CompanyCode=" & ContractCustomer.DunningDate_CompanyCode.VBtoSQL
        Command = Command & ",DunningDate_Code=" & ContractCustomer.DunningDate_Code.VBtoSQL
        Command = Command & ",RideContract_Code=" & ContractCustomer.RideContract_Code.VBtoSQL
        Command = Command & ",RideContract_CompanyCode=" & ContractCustomer.RideContract_CompanyCode.VBtoSQL
        Command = Command & ",TermPaymentForInternet=" & ContractCustomer.TermPaymentForInternet.VBtoSQL(GGlobal.MDB.BaseType)


        ' The row is chosen by the object's own company and code, so those two fields must already
        ' hold the stored key.
        Command = Command & " WHERE CompanyCode" & ContractCustomer.CompanyCode.VBtoSQLEgal
        Command = Command & " AND Code" & ContractCustomer.Code.VBtoSQLEgal

        If GCommit Then NoError = GGlobal.MDB.BeginTransaction
        If NoError Then NoError = GGlobal.MDB.ExecuteQuery(Command)
        If GCommit Then GGlobal.MDB.EndTransaction(NoError)

        If Not NoError Then
            GGlobal.GDI.Error.Class = "GMContractCustomer"
            GGlobal.GDI.Error.Method = "UpdateContractCustomer"
            GGlobal.GDI.Error.Info = ContractCustomer.CompanyCode.Value & " " & ContractCustomer.Code.Value
        End If
        'Return Result Value
        UpdateContractCustomer = NoError

    End Function
    ''' <summary>
    ''' Makes the list order the stored order. All of the company's rows are reset to 0, the listed
    ''' customers get SortOrder 1, 2, 3 and so on in list order, and every row still at 0 gets the
    ''' next number. Example: company X has A, B, C, D, E and the list is [C, A, B]. Then C=1, A=2,
    ''' B=3, and D and E both get 4.
    ''' </summary>
    Public Function UpdateContractCustomerSortOrder(ByVal ContractCustomers As List(Of GContractCustomer), ByVal GCommit As Boolean) As Boolean
        Dim result As Boolean = True
        Dim command As String
        Dim sortOrder As Long = 1
        Dim companyCode As New GBasic.GBString

        ' The company is taken from the last list element, which assumes all listed customers
        ' belong to one company.
        If ContractCustomers.Count > 0 Then companyCode.Value = ContractCustomers(ContractCustomers.Count - 1).CompanyCode.Value
        ' The reset finishes, including its own transaction when GCommit is True, before the
        ' transaction below begins, so it is not part of that transaction.
        If Not ResetCompanyContractCustomerSortOrder(companyCode, GCommit) Then
            Return False
        End If

        If GCommit Then
            result = GGlobal.MDB.BeginTransaction()
        End If

        ' sortOrder starts at 1 and goes up once for each listed customer, whether or not its
        ' update ran.
        For Each contractCustomer As GContractCustomer In ContractCustomers
            'Build the request
            command = "UPDATE ContractCustomer SET"
            command = command & " SortOrder=" & CType(sortOrder, String)
            command = command & " WHERE CompanyCode" & contractCustomer.CompanyCode.VBtoSQLEgal
            command = command & " AND Code" & contractCustomer.Code.VBtoSQLEgal
            ' When BeginTransaction has already failed, no update runs. Error details are filled
            ' from the first customer and the loop stops.
            If result Then
                result = GGlobal.MDB.ExecuteQuery(command)
            End If
            ' Tracks the company of the last processed customer. The final fill-up statement uses
            ' it.
            companyCode.Value = contractCustomer.CompanyCode.Value
            sortOrder = sortOrder + 1
            If Not result Then
                GGlobal.GDI.Error.Class = "GMContractCustomer"
                GGlobal.GDI.Error.Method = "UpdateContractCustomerSortOrder"
                GGlobal.GDI.Error.Info = contractCustomer.CompanyCode.Value & " " & contractCustomer.Code.Value
                Exit For
            End If
        Next

        ' Rows not in the list are still at 0 after the reset. They all get the number after the
        ' last listed position, so they sort behind the listed ones.
        If result Then
            command = "UPDATE ContractCustomer SET"
            command = command & " SortOrder=" & CType(sortOrder, String)
            command = command & " WHERE CompanyCode" & companyCode.VBtoSQLEgal
            command = command & " AND SortOrder=0"
            result = GGlobal.MDB.ExecuteQuery(command)

            If Not result Then
                GGlobal.GDI.Error.Class = "GMContractCustomer"
                GGlobal.GDI.Error.Method = "UpdateContractCustomerSortOrder"
                GGlobal.GDI.Error.Info = companyCode.Value
            End If
        End If

        ' Commits or ends with the combined result of the loop and the fill-up statement.
        If GCommit Then
            GGlobal.MDB.EndTransaction(result)
        End If

        Return result

    End Function

    ''' <summary>
    ''' Deletes the customer's invoice group links first and then the customer row, so no
    ''' ContractCustomerGroup row is left pointing at a removed customer. When GCommit is True both
    ''' deletes share one transaction, and the second runs only if the first succeeded.
    ''' </summary>
    Public Function DeleteContractCustomer(ByVal ContractCustomer As GContractCustomer, ByVal GCommit As Boolean) As Boolean
        Dim NoError As Boolean
        Dim Command As String
        Dim Contract As New GContract

        'Set the default error value
        NoError = True

        If GCommit Then NoError = GGlobal.MDB.BeginTransaction

        ' Same statement as DeleteAllInvoiceGroups, run here inside this method's transaction.
        If NoError Then
            'Build the request
            Command = "DELETE FROM ContractCustomerGroup"
            Command = Command & " WHERE CompanyCode" & ContractCustomer.CompanyCode.VBtoSQLEgal
            Command = Command & " AND ContractCustomer_Code" & ContractCustomer.Code.VBtoSQLEgal

            NoError = GGlobal.MDB.ExecuteQuery(Command)
        End If

        If NoError Then
            'Build the request
            Command = "DELETE FROM ContractCustomer"
            Command = Command & " WHERE CompanyCode" & ContractCustomer.CompanyCode.VBtoSQLEgal
            Command = Command & " AND Code" & ContractCustomer.Code.VBtoSQLEgal

            NoError = GGlobal.MDB.ExecuteQuery(Command)
        End If

        ' Called with the combined flag, so a failed customer delete reaches EndTransaction as
        ' False even though the link delete succeeded.
        If GCommit Then GGlobal.MDB.EndTransaction(NoError)

        If NoError = False Then
            GGlobal.GDI.Error.Class = "GMContractCustomer"
            GGlobal.GDI.Error.Method = "DeleteContractCustomer"
            GGlobal.GDI.Error.Info = ContractCustomer.CompanyCode.Value & " " & ContractCustomer.Code.Value
        End If

        'Return Result Value
        DeleteContractCustomer = NoError

    End Function

    ''' <summary>
    ''' Sets SortOrder to 0 on every ContractCustomer row of every company, since the UPDATE has no
    ''' WHERE.
    ''' </summary>
    Public Function ResetContractCustomerSortOrder(ByVal GCommit As Boolean) As Boolean
        Dim result As Boolean = True
        Dim command As String
        'Build the request
        command = "UPDATE ContractCustomer SET"
        command = command & " SortOrder=0"
        If GCommit Then
            result = GGlobal.MDB.BeginTransaction()
        End If
        If result Then
            result = GGlobal.MDB.ExecuteQuery(command)
        End If
        If GCommit Then
            GGlobal.MDB.EndTransaction(result)
        End If
        If Not result Then
            GGlobal.GDI.Error.Class = "GMContractCustomer"
            GGlobal.GDI.Error.Method = "ResetContractCustomerSortOrder"
            GGlobal.GDI.Error.Info = String.Empty
        End If
        Return result
    End Function

    ' Sets SortOrder to 0 on the rows of the given company only.
    Private Function ResetCompanyContractCustomerSortOrder(ByVal companyCode As GBasic.GBString, ByVal GCommit As Boolean) As Boolean
        Dim result As Boolean = True
        If GCommit Then result = GGlobal.MDB.BeginTransaction()
        If result Then result = GGlobal.ResetCompaniesSortOrder("ContractCustomer", {companyCode})
        If GCommit Then GGlobal.MDB.EndTransaction(result)
        If Not result Then
            GGlobal.GDI.Error.Class = "GMContractCustomer"
            GGlobal.GDI.Error.Method = "ResetContractCustomerSortOrder"
            GGlobal.GDI.Error.Info = companyCode.Value
        End If
        Return result
    End Function

    'Add a new Contract in the database
    Public Function AddNewContract(ByVal Contract As GContract, ByVal GCommit As Boolean) As Boolean

        Dim Command As String
        Dim NoError As Boolean
        Dim CurrentDate As New GBasic.GBDate

        'Set the default error and value
        NoError = True
        CurrentDate.Value = Now

        'Build the request
        Command = " INSERT INTO Contract (CompanyCode,Code,Label,"
        Command = Command & "InsertDate,UpdateDate,PriceGroup_CompanyCode,PrivilegedPriceGroup)"
        Command = Command & " VALUES (" & Contract.CompanyCode.VBtoSQL
        Command = Command & "," & Contract.Code.VBtoSQL
        Command = Command & "," & Contract.Label.VBtoSQL
        Command = Command & "," & CurrentDate.DateTimeVBtoSQL(GGlobal.MDB.BaseType)
        Command = Command & "," & CurrentDate.DateTimeVBtoSQL(GGlobal.MDB.BaseType)
        Command = Command & "," & Contract.PriceGroup_CompanyCode.VBtoSQL
        Command = Command & "," & Contract.PrivilegedPriceGroup.VBtoSQL
        Command = Command & ")"

        If GCommit Then NoError = GGlobal.MDB.BeginTransaction
        If NoError Then NoError = GGlobal.MDB.ExecuteQuery(Command)
        If GCommit Then GGlobal.MDB.EndTransaction(NoError)

        If Not NoError Then
            GGlobal.GDI.Error.Class = "GMContractCustomer"
            GGlobal.GDI.Error.Method = "AddNewContract"
            GGlobal.GDI.Error.Info = Contract.CompanyCode.Value & " " & Contract.Code.Value
        End If

        AddNewContract = NoError

    End Function

    'Update a Contract in the database
    Public Function UpdateContract(ByVal Contract As GContract, ByVal GCommit As Boolean) As Boolean

        Dim Command As String
        Dim NoError As Boolean
        Dim CurrentDate As New GBasic.GBDate

        'Set the default error and value
        NoError = True
        CurrentDate.Value = Now

        'Build the request
        Command = "UPDATE Contract SET Label=" & Contract.Label.VBtoSQL
        Command = Command & ",PriceGroup_CompanyCode = " & Contract.PriceGroup_CompanyCode.VBtoSQL
        Command = Command & ", PrivilegedPriceGroup = " & Contract.PrivilegedPriceGroup.VBtoSQL
        Command = Command & ", UpdateDate = " & CurrentDate.DateTimeVBtoSQL(GGlobal.MDB.BaseType)
        Command = Command & " WHERE CompanyCode" & Contract.CompanyCode.VBtoSQLEgal
        Command = Command & " AND Code" & Contract.Code.VBtoSQLEgal

        If GCommit Then NoError = GGlobal.MDB.BeginTransaction
        If NoError Then NoError = GGlobal.MDB.ExecuteQuery(Command)
        If GCommit Then GGlobal.MDB.EndTransaction(NoError)

        If Not NoError Then
            GGlobal.GDI.Error.Class = "GMContractCustomer"
            GGlobal.GDI.Error.Method = "UpdateContract"
            GGlobal.GDI.Error.Info = Contract.CompanyCode.Value & " " & Contract.Code.Value
        End If

        UpdateContract = NoError

    End Function

    ''' <summary>
    ''' Deletes the contract's price group links first and then the contract, with both in one
    ''' transaction when GCommit is True. ContractCustomer rows whose Contract_Code refers to this
    ''' contract are not changed.
    ''' </summary>
    Public Function DeleteContract(ByVal Contract As GContract, ByVal GCommit As Boolean) As Boolean

        Dim NoError As Boolean
        Dim Command As String

        NoError = True
        If GCommit Then NoError = GGlobal.MDB.BeginTransaction

        If NoError Then
            'Build the request
            Command = "DELETE FROM ContractPriceGroup"
            Command = Command & " WHERE CompanyCode" & Contract.CompanyCode.VBtoSQLEgal
            Command = Command & " AND Contract_Code" & Contract.Code.VBtoSQLEgal

            NoError = GGlobal.MDB.ExecuteQuery(Command)
        End If

        If NoError Then
            'Build the request
            Command = "DELETE FROM Contract"
            Command = Command & " WHERE CompanyCode" & Contract.CompanyCode.VBtoSQLEgal
            Command = Command & " AND Code" & Contract.Code.VBtoSQLEgal

            NoError = GGlobal.MDB.ExecuteQuery(Command)
        End If

        If GCommit Then GGlobal.MDB.EndTransaction(NoError)

        If NoError = False Then
            GGlobal.GDI.Error.Class = "GMContractCustomer"
            GGlobal.GDI.Error.Method = "DeleteContractCustomer"
            GGlobal.GDI.Error.Info = Contract.CompanyCode.Value & " " & Contract.Code.Value
        End If

        DeleteContract = NoError
    End Function

    ''' <summary>
    ''' Loads every contract matched by the company condition into a new collection. No ORDER BY is
    ''' added, so the order is whatever the database returns.
    ''' </summary>
    Public Function FindAllContracts(ByVal Company As GCompany, ByVal WithSuppliers As Boolean, ByRef List As GCollectionGAbstractGContract) As Boolean

        Dim MyResultSet As GBasic.GMDBResultSet = Nothing
        Dim MyContract As GContract
        Dim NoError As Boolean
        Dim Command As String
        Dim NbRecord As Integer

        ' Replaced before querying, so a failed query leaves an empty collection, not the caller's
        ' old one.
        List = New GCollectionGAbstractGContract
        NoError = True

        Command = "SELECT CompanyCode,Code, Label,InsertDate,UpdateDate,"
        Command = Command & " PriceGroup_CompanyCode,PrivilegedPriceGroup"
        Command = Command & " FROM Contract "
        Command = Command & " WHERE CompanyCode" & Company.ConfigCodeToSQLEgal(WithSuppliers)

        NoError = GGlobal.MDB.ExecuteQueryWithResult(Command, MyResultSet, NbRecord)

        If NoError Then
            While (MyResultSet.EOF = False)
                MyContract = New GContract
                ' Each row gets a fresh GContract, because initWithResult fills the object it is
                ' given.
                initWithResult(MyResultSet, MyContract)
                List.Add(MyContract, Nothing, Nothing, Nothing)
                MyResultSet.MoveNext()
            End While
            MyResultSet.Close()
        End If

        FindAllContracts = NoError
    End Function

    ''' <summary>
    ''' Finds exactly one contract by company and code. On success the ByRef argument is replaced by
    ''' a new GContract. With zero or several matches an informational error is recorded, False is
    ''' returned and the caller's reference is unchanged.
    ''' </summary>
    Public Function FindContract(ByVal CompanyCode As GBasic.GBString, ByVal Code As GBasic.GBString, ByRef Contract As GContract) As Boolean

        Dim ResultSet As GBasic.GMDBResultSet = Nothing
        Dim Command As String
        Dim NoError As Boolean
        Dim NbRecord As Integer

        'Set the default error value
        NoError = True

        'Build the requests
        Command = "SELECT CompanyCode,Code, Label,InsertDate,UpdateDate,"
        Command = Command & " PriceGroup_CompanyCode,PrivilegedPriceGroup"
        Command = Command & " FROM Contract "
        Command = Command & " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal
        Command = Command & " AND Code" & Code.VBtoSQLEgal

        NoError = GGlobal.MDB.ExecuteQueryWithResult(Command, ResultSet, NbRecord)

        If NoError Then

            'If result empty or more than 1 then RETURN
            'Else, copy the result in Contract

            If NbRecord <> 1 Then
                GGlobal.GDI.Error.Init(GGlobal.MMessage, 2, 1, GBasic.GDeclaration.EErrorLevel.EInfo, "GMContractCustomer", "FindContract", CompanyCode.Value & " " & Code.Value, "".ToString, 0, "")
                NoError = False
            Else
                ' A new object is created here, so callers may pass Nothing, unlike
                ' FindContractCustomer.
                Contract = New GContract
                'Initialise the Contract with the request
                initWithResult(ResultSet, Contract)
            End If
        End If

        If ResultSet Is Nothing = False Then ResultSet.Close()

        'Return Result Value
        FindContract = NoError

    End Function
    ''' <summary>
    ''' Copies the seven contract columns. FindAllContracts, FindContract and
    ''' FindContractWithCustomer must each select all seven under these names.
    ''' </summary>
    Private Sub initWithResult(ByVal myresult As GBasic.GMDBResultSet, ByRef contract As GContract)

        contract.CompanyCode.SQLToVB(myresult.rdoColumns("CompanyCode").Value)
        contract.Code.SQLToVB(myresult.rdoColumns("Code").Value)
        contract.Label.SQLToVB(myresult.rdoColumns("Label").Value)
        contract.InsertDate.SQLToVB(myresult.rdoColumns("InsertDate").Value)
        contract.UpdateDate.SQLToVB(myresult.rdoColumns("UpdateDate").Value)
        contract.PriceGroup_CompanyCode.SQLToVB(myresult.rdoColumns("PriceGroup_CompanyCode").Value)
        contract.PrivilegedPriceGroup.SQLToVB(myresult.rdoColumns("PrivilegedPriceGroup").Value)

    End Sub

    ''' <summary>
    ''' Finds the contract of the customer with the given code. The customer is matched by code
    ''' alone, and the company condition applies to the contract. Example: when two customers with
    ''' that code both point to a contract of this company, NbRecord is 2 and the method returns
    ''' False.
    ''' </summary>
    Public Function FindContractWithCustomer(ByVal CompanyCode As GBasic.GBString, ByVal CustomerCode As GBasic.GBString, ByRef Contract As GContract) As Boolean

        Dim ResultSet As GBasic.GMDBResultSet = Nothing
        Dim Command As String
        Dim NoError As Boolean
        Dim NbRecord As Integer

        'Set the default error value
        NoError = True

        'Build the requests
        Command = "SELECT A.CompanyCode,A.Code, A.Label,A.InsertDate,"
        ' The A. prefix is needed because both tables have CompanyCode and Code. The result
        ' columns still carry the bare names that initWithResult reads.
        Command = Command & " A.UpdateDate, A.PriceGroup_CompanyCode,A.PrivilegedPriceGroup"
        Command = Command & " FROM Contract A ,ContractCustomer CC"
        Command = Command & " WHERE A.CompanyCode" & CompanyCode.VBtoSQLEgal
        Command = Command & " AND CC.Code" & CustomerCode.VBtoSQLEgal
        ' The join follows the customer's Contract_CompanyCode and Contract_Code to the contract
        ' key.
        Command = Command & " AND CC.Contract_CompanyCode=A.CompanyCode"
        Command = Command & " AND CC.Contract_Code=A.Code"

        NoError = GGlobal.MDB.ExecuteQueryWithResult(Command, ResultSet, NbRecord)

        If NoError Then
            'If result empty or more than 1 then RETURN
            'Else, copy the result in Contract

            If NbRecord <> 1 Then
                GGlobal.GDI.Error.Init(GGlobal.MMessage, 2, 0, GBasic.GDeclaration.EErrorLevel.EInfo, "GMContractCustomer", "FindContract", CompanyCode.Value & " " & CustomerCode.Value, "".ToString, 0, "")
                NoError = False
            Else
                ' Replaces the caller's reference with a new contract only when exactly one row
                ' joined.
                Contract = New GContract
                'Initialise the Contract with the request
                initWithResult(ResultSet, Contract)
            End If
        End If

        If ResultSet Is Nothing = False Then ResultSet.Close()

        'Return Result Value
        FindContractWithCustomer = NoError

    End Function

    ''' <summary>
    ''' Inserts one ContractPriceGroup row linking the contract to the price group. Nothing here
    ''' checks for an existing link first, so adding the same pair twice is left to the database.
    ''' </summary>
    Public Function AddLinkPG(ByVal Contract As GContract, ByVal PriceGroup As GPriceGroup, ByVal GCommit As Boolean) As Boolean
        Dim NoError As Boolean
        Dim Command As String

        'Set the default error value
        NoError = True

        'Build the request
        Command = " INSERT INTO ContractPriceGroup (CompanyCode,Contract_Code,PriceGroup_CompanyCode,PriceGroup_Code)"
        Command = Command & " VALUES (" & Contract.CompanyCode.VBtoSQL
        Command = Command & "," & Contract.Code.VBtoSQL
        Command = Command & "," & PriceGroup.CompanyCode.VBtoSQL
        Command = Command & "," & PriceGroup.Code.VBtoSQL
        Command = Command & ")"

        If GCommit Then NoError = GGlobal.MDB.BeginTransaction
        If NoError Then NoError = GGlobal.MDB.ExecuteQuery(Command)
        If GCommit Then GGlobal.MDB.EndTransaction(NoError)

        If Not NoError Then
            GGlobal.GDI.Error.Class = "GMContract"
            GGlobal.GDI.Error.Method = "AddLinkPG"
            GGlobal.GDI.Error.Info = Contract.CompanyCode.Value & " " & Contract.Code.Value
        End If

        Return NoError
    End Function

    ''' <summary>
    ''' Removes every price group link of the contract and keeps the contract row. It is the same
    ''' statement as the first step of DeleteContract.
    ''' </summary>
    Public Function DeleteAllPG(ByVal Contract As GContract, ByVal GCommit As Boolean) As Boolean
        Dim NoError As Boolean
        Dim Command As String

        'Set the default error value
        NoError = True

        If GCommit Then NoError = GGlobal.MDB.BeginTransaction

        'Build the request
        If NoError Then
            Command = "DELETE FROM ContractPriceGroup"
            Command = Command & " WHERE CompanyCode" & Contract.CompanyCode.VBtoSQLEgal
            Command = Command & " AND Contract_Code" & Contract.Code.VBtoSQLEgal
            NoError = GGlobal.MDB.ExecuteQuery(Command)

        End If

        If GCommit Then GGlobal.MDB.EndTransaction(NoError)

        If Not NoError Then
            GGlobal.GDI.Error.Class = "GMContractCustomer"
            GGlobal.GDI.Error.Method = "DeleteAllPG"
            GGlobal.GDI.Error.Info = Contract.CompanyCode.Value & " " & Contract.Code.Value
        End If

        'Return Result Value
        DeleteAllPG = NoError
    End Function

    ''' <summary>
    ''' Removes every ContractCustomerGroup row of the customer and keeps the customer. It is the
    ''' same statement as the first step of DeleteContractCustomer.
    ''' </summary>
    Public Function DeleteAllInvoiceGroups(ByVal ContractCustomer As GContractCustomer, ByVal GCommit As Boolean) As Boolean

        Dim NoError As Boolean
        Dim Command As String

        'Set the default error value
        NoError = True

        If GCommit Then NoError = GGlobal.MDB.BeginTransaction

        If NoError Then
            Command = " DELETE FROM ContractCustomerGroup"
            Command = Command & " WHERE CompanyCode" & ContractCustomer.CompanyCode.VBtoSQLEgal
            Command = Command & " AND ContractCustomer_Code" & ContractCustomer.Code.VBtoSQLEgal

            NoError = GGlobal.MDB.ExecuteQuery(Command)
        End If

        If GCommit Then GGlobal.MDB.EndTransaction(NoError)

        If Not NoError Then
            GGlobal.GDI.Error.Class = "GMContractCustomer"
            GGlobal.GDI.Error.Method = "DeleteAllInvoiceGroups"
            GGlobal.GDI.Error.Info = ContractCustomer.CompanyCode.Value & " " & ContractCustomer.Code.Value
        End If

        'Return Result Value
        DeleteAllInvoiceGroups = NoError

    End Function

    ''' <summary>
    ''' The customer key is passed as two strings, so no GContractCustomer has to be loaded. The
    ''' group key has three parts (company, type code, code), all stored in the link row.
    ''' </summary>
    Public Function AddLinkInvoiceGroup(ByVal ContractCustomer_CompanyCode As GBasic.GBString, ByVal ContractCustomer_Code As GBasic.GBString, ByVal Group As GGroup, ByVal GCommit As Boolean) As Boolean

        Dim NoError As Boolean
        Dim Command As String

        NoError = True

        'Build the request
        Command = " INSERT INTO ContractCustomerGroup (CompanyCode,ContractCustomer_Code,Group_CompanyCode,Group_Type,Group_Code)"
        Command = Command & " VALUES (" & ContractCustomer_CompanyCode.VBtoSQL
        Command = Command & "," & ContractCustomer_Code.VBtoSQL
        Command = Command & "," & Group.CompanyCode.VBtoSQL
        Command = Command & "," & Group.GroupType_Code.VBtoSQL
        Command = Command & "," & Group.Code.VBtoSQL
        Command = Command & ")"

        If GCommit Then NoError = GGlobal.MDB.BeginTransaction
        If NoError Then NoError = GGlobal.MDB.ExecuteQuery(Command)
        If GCommit Then GGlobal.MDB.EndTransaction(NoError)

        If Not NoError Then
            GGlobal.GDI.Error.Class = "GMContractCustomer"
            GGlobal.GDI.Error.Method = "AddLinkInvoiceGroup"
            GGlobal.GDI.Error.Info = ContractCustomer_CompanyCode.Value & " " & ContractCustomer_Code.Value
        End If

        'Return Result Value
        AddLinkInvoiceGroup = NoError

    End Function

    ''' <summary>
    ''' Removes the given group from every customer by matching all three parts of the group key.
    ''' Unlike the sibling writers, it leaves the shared error fields unchanged when it fails.
    ''' </summary>
    Public Function DeleteInvoiceGroupLinkForAllContractCustomers(ByVal Group As GGroup, ByVal GCommit As Boolean) As Boolean
        Dim NoError As Boolean
        Dim Command As String

        'Set the default error value
        NoError = True

        If GCommit Then NoError = GGlobal.MDB.BeginTransaction

        'Build the request
        If NoError Then
            Command = " DELETE FROM ContractCustomerGroup"
            Command = Command & " WHERE Group_CompanyCode" & Group.CompanyCode.VBtoSQLEgal
            Command = Command & " AND Group_Code" & Group.Code.VBtoSQLEgal
            Command = Command & " AND Group_Type" & Group.GroupType_Code.VBtoSQLEgal
            NoError = GGlobal.MDB.ExecuteQuery(Command)

        End If

        If GCommit Then GGlobal.MDB.EndTransaction(NoError)

        'Return Result Value
        DeleteInvoiceGroupLinkForAllContractCustomers = NoError
    End Function

    ''' <summary>
    ''' Lists the customers allowed for a cash desk model as company and code pairs. The function
    ''' name doubles as the success flag, so a failed query returns False with an empty new list.
    ''' </summary>
    Public Function GetAllowedCCListFromCashDeskModel(ByVal cdm As GCashDeskModel, ByRef ccList As GBasic.GCollectionGCodeAndCompany) As Boolean
        Dim Command As String
        Dim ccLinked As GBasic.GCodeAndCompany
        Dim ResultSet As GBasic.GMDBResultSet = Nothing
        Dim NbRecord As Integer
        Dim Buf As New GBasic.GBString

        ccList = New GBasic.GCollectionGCodeAndCompany
        GetAllowedCCListFromCashDeskModel = True

        'Build the requests
        Command = "SELECT ContractCustomer_Code,ContractCustomer_CompanyCode"
        Command = Command & " FROM CashDeskModelContractCustomer"
        Command = Command & " WHERE CashDeskModel_CompanyCode" & cdm.CompanyCode.VBtoSQLEgal
        Command = Command & " AND CashDeskModel_Code" & cdm.Code.VBtoSQLEgal

        ' The return value is set straight from the query result and is then tested as the
        ' condition below.
        GetAllowedCCListFromCashDeskModel = GGlobal.MDB.ExecuteQueryWithResult(Command, ResultSet, NbRecord)

        If GetAllowedCCListFromCashDeskModel Then

            'Set values contained in DB to the member variables of ccList
            While (ResultSet.EOF = False)
                ccLinked = New GBasic.GCodeAndCompany
                ' Buf is reused for both columns. Each value is copied into ccLinked before the
                ' next conversion.
                Buf.SQLToVB(ResultSet.rdoColumns("ContractCustomer_Code").Value)
                ccLinked.Code = Buf.Value
                Buf.SQLToVB(ResultSet.rdoColumns("ContractCustomer_CompanyCode").Value)
                ccLinked.CompanyCode = Buf.Value
                ccList.Add(ccLinked, Nothing, Nothing, Nothing)
                ResultSet.MoveNext()
            End While
            ResultSet.Close()
        End If
    End Function
    ' Find all contract customer of the company
    Public Function FindAllContractCustomer(ByVal CompanyCode As GBasic.GBString, ByRef ContractCustomers As List(Of GContractCustomer)) As Boolean

        Dim ResultSet As GBasic.GMDBResultSet = Nothing
        Dim Command As String
        Dim NoError As Boolean
        Dim contractCustomer As New GContractCustomer

        Try
            'Build the requests
            Command = "SELECT CompanyCode,Code,Name,Address1,Address2,Address3,PostCode,Town,"
            Command = Command & "Country, TelephonNumber,FaxNumber,Mail,ContactName,ContactSurName,ContactJob,"
            Command = Command & "ExternRef,ActivityCode,LegalStatus,Comment,CustomerType_companyCode,CustomerType,"
            Command = Command & "DateOfPayment_CompanyCode,DateOfPayment,DateOfPaymentType_CompanyCode,DateOfPaymentType,"
            Command = Command & "BillingPeriod_CompanyCode,BillingPeriod,DefaultPayment_CompanyCode,DefaultPayment,"
            Command = Command & "Nationality_CompanyCode,Nationality,CashDeskPayment,NumberOfVoucher,OrderEntry,"
            Command = Command & "InvoicingWithGroup,ContractType,Valid,InsertDate,UpdateDate,ActCalendar_CompanyCode,"
            Command = Command & "ActCalendar_Code,ActCalendar_Type,BAddress1,BAddress2,BAddress3,BPostCode,BTown,"
            Command = Command & "BCountry, BTelephonNumber,BFaxNumber,BMail,BContactName,Group_CompanyCode,Group_Code,"
            Command = Command & "Group_Type,PaymentGroup_CompanyCode,PaymentGroup_Code,PaymentGroup_Type,Contract_CompanyCode,"
            Command = Command & "Contract_Code,Account_Code, Account_CompanyCode,TaxID,DeliveryNoteValid,SmallDeliveryNote,"
            Command = Command & "BigDeliveryNote,DeliveryNoteCopyQuantity,ExternalRef,SortOrder,DunningDate_CompanyCode,DunningDate_Code,"
            Command = Command & "RideContract_Code,RideContract_CompanyCode,TermPaymentForInternet"
            Command = Command & " FROM ContractCustomer "
            Command = Command & " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal
            Command = Command & GGlobal.GDI.OrderByClause(CompanyCode, GDeclaration.EDataType.EDTB2BCustomer, "")

            NoError = GGlobal.MDB.ExecuteQueryWithResultNoNbr(Command, ResultSet)

            If NoError Then
                While Not ResultSet.EOF
                    'Initialise the ContractCustomer with the request
                    InitContractCustomerFromResultSet(ResultSet, contractCustomer)
                    ' The object is added and then a new one is created for the next row, so the
                    ' mapper never writes into an instance already in the list.
                    ContractCustomers.Add(contractCustomer)
                    contractCustomer = Nothing
                    contractCustomer = New GContractCustomer
                    'Read the following result
                    ResultSet.MoveNext()
                End While
            End If

        Finally
            ' In a single-line If, both statements after the colon run only when ResultSet is not
            ' Nothing.
            If ResultSet IsNot Nothing Then ResultSet.Close() : ResultSet = Nothing
        End Try

        'Return Result Value
        FindAllContractCustomer = NoError

    End Function

    ''' <summary>
    ''' Fills table with one pad page. It rebuilds the view, builds the select, order and where
    ''' clauses, counts the filtered rows and wraps the view in a TOP subquery chosen by page
    ''' position. With no active filter and no limitedIds it returns only the columns. Pages hold 50
    ''' rows. filteredObjectsNumber returns the filtered count. A negative currentPageNumber returns
    ''' all filtered rows.
    ''' </summary>
    Public Function UpdateObjectsPadTable(ByVal companyCode As GBasic.GBString, ByVal cashDeskCode As GBasic.GBString, ByVal filtersFromString As Dictionary(Of String, GBasic.GBString), ByVal filtersFromInfoList As Dictionary(Of String, GBasic.GBString), ByVal sortDirections As Dictionary(Of String, GBasic.GDeclaration.ESortDirection), ByVal currentPageNumber As Integer, ByRef table As DataTable, ByRef filteredObjectsNumber As Integer, ByVal limitedIds As GBasic.GCollectionGBString) As Boolean

        Dim selectClause As New StringBuilder(), fromClause As StringBuilder, _
            orderByClause As StringBuilder, reverseOrderByClause As StringBuilder, _
            whereClause As New StringBuilder(), checkRowsNumberCommand As String, filteredPagesNumber As Integer, _
            viewName As String, subQueryTemplate As StringBuilder
        Dim accomplishSubQueryTemplate As StringBuilder, filteredObjectsNumberCommand As StringBuilder, _
            filteredObjectsNumberTable As DataTable, tempSubQueryTemplate As StringBuilder, subQuery As StringBuilder, _
            tempSubQuery As StringBuilder, linkPageNumber As Integer, pageDelta As Integer, accomplishSubQuery As StringBuilder, _
            tempAccomplishSubQuery As StringBuilder, tempLimitSubQuery As StringBuilder

        orderByClause = New StringBuilder()
        reverseOrderByClause = New StringBuilder()

        ' Passing True makes the view be dropped and recreated before every page request, so it
        ' reflects the current rows and limitedIds.
        BuildObjectsPadRequest(companyCode, cashDeskCode, filtersFromString, filtersFromInfoList, sortDirections, limitedIds, True, selectClause, orderByClause, reverseOrderByClause, whereClause)

        viewName = GetContractCustomersViewTableName(companyCode, cashDeskCode)

        'Display the filtered rows if filters are applied or limited ids are specified
        If ExistAtLeastOneFilter(filtersFromString, filtersFromInfoList) OrElse limitedIds IsNot Nothing Then
            filteredObjectsNumber = 0

            ' Counts against the same where clause used below, so the page count matches the rows
            ' the page query can return.
            filteredObjectsNumberCommand = New StringBuilder("SELECT COUNT(*) FROM " & viewName & " " & whereClause.ToString())
            filteredObjectsNumberTable = Nothing
            ' When the count fails, filteredObjectsNumber stays 0 and the page count below becomes
            ' 1.
            If GGlobal.MDB.ExecuteQueryWithResultNoNbr(filteredObjectsNumberCommand.ToString(), filteredObjectsNumberTable) Then
                filteredObjectsNumber = CType(filteredObjectsNumberTable.Rows(0).Item(0), Integer)
            End If

            ' Rounds up with 50 rows per page. Example: 120 rows gives 120 \ 50 + 1 = 3 pages, 100
            ' rows gives 2, and 0 rows still gives 1 page.
            filteredPagesNumber = 0
            If filteredObjectsNumber = 0 Then
                filteredPagesNumber = 1
            ElseIf filteredObjectsNumber Mod 50 = 0 Then
                filteredPagesNumber = filteredObjectsNumber \ 50
            Else
                filteredPagesNumber = (filteredObjectsNumber \ 50) + 1
            End If

            fromClause = New StringBuilder()

            ' A negative page number reads the filtered view without paging.
            If whereClause.Length = 0 OrElse currentPageNumber < 0 Then
                fromClause.Append(" FROM " & viewName)
            Else
                ' First page: the first 50 rows in the requested order.
                If currentPageNumber = 1 Then
                    fromClause.Append(" FROM (SELECT TOP ")
                    fromClause.Append(50.ToString())
                    fromClause.Append(" c.* FROM " & viewName & " AS c")
                    If whereClause.Length > 0 Then
                        tempSubQueryTemplate = New StringBuilder(whereClause.ToString())
                        ' The where and order clauses name columns as view.column. Inside the
                        ' subquery the view is aliased c, so those prefixes are rewritten.
                        tempSubQueryTemplate.Replace(viewName & ".", "c.")
                        fromClause.Append(tempSubQueryTemplate.ToString())
                    End If
                    subQueryTemplate = New StringBuilder(orderByClause.ToString())
                    subQueryTemplate.Replace(viewName & ".", "c.")
                    fromClause.Append(subQueryTemplate.ToString())
                    ' The subquery takes the view's own name as its alias, so the outer where and
                    ' order clauses, still written against the view name, stay valid.
                    fromClause.Append(") AS " & viewName)
                ElseIf currentPageNumber = filteredPagesNumber Then
                    linkPageNumber = filteredObjectsNumber - ((filteredPagesNumber - 1) * 50)
                    ' A zero remainder is treated as a full page of 50.
                    If linkPageNumber = 0 Then linkPageNumber = 50
                    fromClause.Append(" FROM (SELECT TOP " & linkPageNumber.ToString() & " c.* FROM " & viewName & " AS c")
                    If whereClause.Length > 0 Then
                        tempSubQueryTemplate = New StringBuilder(whereClause.ToString())
                        tempSubQueryTemplate.Replace(viewName & ".", "c.")
                        fromClause.Append(tempSubQueryTemplate.ToString())
                    End If
                    accomplishSubQueryTemplate = New StringBuilder(reverseOrderByClause.ToString())
                    accomplishSubQueryTemplate.Replace(viewName & ".", "c.")
                    fromClause.Append(accomplishSubQueryTemplate.ToString())
                    fromClause.Append(") AS " & viewName)
                Else
                    ' Middle pages start from the nearer end. The division here is not integer
                    ' division, so with 5 pages, page 3 is compared with 2.5 and is counted in the
                    ' upper half.
                    If currentPageNumber > (filteredPagesNumber / 2) Then
                        ' Upper half: take the last pageDelta rows in reverse order, then the
                        ' first 50 of those in forward order. Example: 300 rows, page 5 gives
                        ' pageDelta 300 - 200 = 100, so rows 201 to 300, then TOP 50 forward gives
                        ' rows 201 to 250.
                        pageDelta = filteredObjectsNumber - ((currentPageNumber - 1) * 50)
                        fromClause.Append(" FROM (SELECT TOP ")
                        fromClause.Append(50)
                        fromClause.Append(" c1.* FROM (SELECT TOP ")
                        fromClause.Append(pageDelta.ToString())
                        fromClause.Append(" c2.* FROM " & viewName & " AS c2")
                        If whereClause.Length > 0 Then
                            tempLimitSubQuery = New StringBuilder(whereClause.ToString())
                            tempLimitSubQuery.Replace(viewName & ".", "c2.")
                            fromClause.Append(tempLimitSubQuery.ToString())
                        End If
                        tempAccomplishSubQuery = New StringBuilder(reverseOrderByClause.ToString())
                        tempAccomplishSubQuery.Replace(viewName & ".", "c2.")
                        fromClause.Append(tempAccomplishSubQuery.ToString())
                        ' The outer TOP reapplies the where clause against alias c1, which matches
                        ' the rows c2 already filtered.
                        fromClause.Append(") AS c1 ")
                        If whereClause.Length > 0 Then
                            tempSubQueryTemplate = New StringBuilder(whereClause.ToString())
                            tempSubQueryTemplate.Replace(viewName & ".", "c1.")
                            fromClause.Append(tempSubQueryTemplate.ToString())
                        End If
                        subQueryTemplate = New StringBuilder(orderByClause.ToString())
                        subQueryTemplate.Replace(viewName & ".", "c1.")
                        fromClause.Append(subQueryTemplate.ToString())
                        fromClause.Append(") AS " & viewName)
                    Else
                        ' Lower half: take the first page * 50 rows in order, then the last 50 of
                        ' those through the reverse order, and the outer ORDER BY restores the
                        ' order. Example: page 2 gives TOP 100 (rows 1 to 100), then reverse TOP
                        ' 50 gives rows 51 to 100.
                        pageDelta = currentPageNumber * 50

                        fromClause.Append(" FROM (SELECT TOP ")
                        fromClause.Append(50)
                        fromClause.Append(" c1.* FROM (SELECT TOP ")
                        fromClause.Append(pageDelta.ToString())
                        fromClause.Append(" c2.* FROM " & viewName & " AS c2")
                        If whereClause.Length > 0 Then
                            tempLimitSubQuery = New StringBuilder(whereClause.ToString())
                            tempLimitSubQuery.Replace(viewName & ".", "c2.")
                            fromClause.Append(tempLimitSubQuery.ToString())
                        End If
                        tempSubQuery = New StringBuilder(orderByClause.ToString())
                        tempSubQuery.Replace(viewName & ".", "c2.")
                        fromClause.Append(tempSubQuery.ToString())
                        fromClause.Append(") AS c1 ")
                        If whereClause.Length > 0 Then
                            tempAccomplishSubQuery = New StringBuilder(whereClause.ToString())
                            tempAccomplishSubQuery.Replace(viewName & ".", "c1.")
                            fromClause.Append(tempAccomplishSubQuery.ToString())
                        End If
                        accomplishSubQuery = New StringBuilder(reverseOrderByClause.ToString())
                        accomplishSubQuery.Replace(viewName & ".", "c1.")
                        fromClause.Append(accomplishSubQuery.ToString())
                        fromClause.Append(") AS " & viewName)
                    End If
                End If
            End If

            ' The final statement applies the where clause and forward order again over the
            ' subquery aliased with the view name. A failed query returns False and leaves the
            ' captions unset.
            If Not GGlobal.MDB.ExecuteQueryWithResultNoNbr(selectClause.ToString() & fromClause.ToString() & whereClause.ToString() & orderByClause.ToString(), table) Then
                Return False
            End If
        Else
            filteredObjectsNumber = 0

            ' WHERE 1=2 returns the column layout with no rows, so the grid gets headers while
            ' nothing is filtered.
            checkRowsNumberCommand = selectClause.ToString() & " FROM " & viewName & " WHERE 1=2"
            If Not GGlobal.MDB.ExecuteQueryWithResultNoNbr(checkRowsNumberCommand, table) Then
                Return False
            End If
        End If

        'Set headers
        For Each column As DataColumn In table.Columns
            Select Case column.ColumnName
                Case "MyCode" : column.Caption = GGlobal.MMessage.FindMessage(MyDomain, Error_renamed.EColumnCode)
                Case "MyCompanyCode" : column.Caption = GGlobal.MMessage.FindMessage(MyDomain, Error_renamed.EColumnCompanyCode)
                Case "Name" : column.Caption = GGlobal.MMessage.FindMessage(MyDomain, Error_renamed.EColumnName)
                Case "PostCode" : column.Caption = GGlobal.MMessage.FindMessage(MyDomain, Error_renamed.EColumnZipCode)
                Case "Town" : column.Caption = GGlobal.MMessage.FindMessage(MyDomain, Error_renamed.EColumnTown)
                Case "Country" : column.Caption = GGlobal.MMessage.FindMessage(MyDomain, Error_renamed.EColumnCountry)
                Case "ContractCustomerTypeLabel" : column.Caption = GGlobal.MMessage.FindMessage(MyDomain, Error_renamed.EColumnClientType)
                Case "ExternalRef" : column.Caption = GGlobal.MMessage.FindMessage(MyDomain, Error_renamed.EColumnExternalReference)
            End Select
        Next

        Return True

    End Function

    ''' <summary>
    ''' Counts rows straight from ContractCustomer for the company, ignoring the view, filters and
    ''' limitedIds. A failed query returns 0, the same as an empty company.
    ''' </summary>
    Public Function GetTotalObjectsNumber(ByVal companyCode As GBasic.GBString) As Integer
        Dim checkRowsNumberCommand As String
        Dim table As DataTable

        table = Nothing
        checkRowsNumberCommand = "SELECT COUNT(*) FROM ContractCustomer WHERE CompanyCode" & companyCode.VBtoSQLEgal()

        If GGlobal.MDB.ExecuteQueryWithResultNoNbr(checkRowsNumberCommand, table) Then
            Return CType(table.Rows(0).Item(0), Integer)
        Else
            Return 0
        End If
    End Function

    ''' <summary>
    ''' Returns the page (1-based, 50 rows per page) that holds the row whose view Id is objectId
    ''' under the current filters and sort. It returns -1 when objectId is empty, when the row is
    ''' not found exactly once in the view, or when the count query fails. It counts the rows that
    ''' sort at or before the target and divides that count into pages.
    ''' </summary>
    Public Function GetObjectsPadPage(ByVal companyCode As GBasic.GBString, ByVal cashDeskCode As GBasic.GBString, ByVal filtersFromString As Dictionary(Of String, GBasic.GBString), ByVal filtersFromInfoList As Dictionary(Of String, GBasic.GBString), ByVal sortDirections As Dictionary(Of String, GBasic.GDeclaration.ESortDirection), ByVal objectId As String, ByVal limitedIds As GBasic.GCollectionGBString) As Integer
        If String.IsNullOrEmpty(objectId) Then
            Return -1
        End If

        Dim orderByClause As New StringBuilder(), reverseOrderByClause As New StringBuilder(), fromClause As StringBuilder, whereClause As New StringBuilder()
        Dim viewName As String, accomplishSubQuery As StringBuilder, countQuery As StringBuilder, pageNumber As Integer, resultSet As GBasic.GMDBResultSet
        Dim objectIdGBString As GBasic.GBString, countObjectsBeforeNumber As Integer, objectsNumber As Integer
        Dim comparisonFilterCode As String, filterValue As GBasic.GBString, tempAccomplishSubQuery As StringBuilder, _
            tempLimitSubQuery As StringBuilder, useQueryString As String
        Dim selectClause As New StringBuilder(), objectViewId As GBasic.GBString, objectCode As GBasic.GBString, objectCompanyCode As GBasic.GBString
        Dim objectName As GBasic.GBString, objectPostCode As GBasic.GBString, objectTown As GBasic.GBString, objectCountry As GBasic.GBString, objectType As GBasic.GBString, objectExternalRef As GBasic.GBString
        Dim resultSet2 As GBasic.GMDBResultSet, selectClause2 As StringBuilder, tempValue As String

        objectIdGBString = New GBasic.GBString(objectId)

        ' Also rebuilds the view, so the position is worked out against current data.
        BuildObjectsPadRequest(companyCode, cashDeskCode, filtersFromString, filtersFromInfoList, sortDirections, limitedIds, True, selectClause, orderByClause, reverseOrderByClause, whereClause)

        viewName = GetContractCustomersViewTableName(companyCode, cashDeskCode)

        fromClause = New StringBuilder(" FROM " & viewName)

        resultSet2 = Nothing
        ' Loads the target row by Id to get the values of every possible sort column.
        selectClause2 = New StringBuilder("SELECT * FROM " & viewName & " WHERE " & viewName & ".Id " & objectIdGBString.VBtoSQLEgal())
        objectsNumber = -1

        objectViewId = New GBasic.GBString()
        objectCode = New GBasic.GBString()
        objectCompanyCode = New GBasic.GBString()
        objectName = New GBasic.GBString()
        objectPostCode = New GBasic.GBString()
        objectTown = New GBasic.GBString()
        objectCountry = New GBasic.GBString()
        objectType = New GBasic.GBString()
        objectExternalRef = New GBasic.GBString()
        ' The row must appear exactly once. With zero or several matches there is no single
        ' position, and the method returns -1.
        If GGlobal.MDB.ExecuteQueryWithResult(selectClause2.ToString(), resultSet2, objectsNumber) AndAlso objectsNumber = 1 Then
            objectViewId.SQLToVB(resultSet2.rdoColumns("Id"))
            objectCode.SQLToVB(resultSet2.rdoColumns("MyCode"))
            objectCompanyCode.SQLToVB(resultSet2.rdoColumns("MyCompanyCode"))
            objectName.SQLToVB(resultSet2.rdoColumns("Name"))
            objectPostCode.SQLToVB(resultSet2.rdoColumns("PostCode"))
            objectTown.SQLToVB(resultSet2.rdoColumns("Town"))
            objectCountry.SQLToVB(resultSet2.rdoColumns("Country"))
            objectType.SQLToVB(resultSet2.rdoColumns("ContractCustomerTypeLabel"))
            objectExternalRef.SQLToVB(resultSet2.rdoColumns("ExternalRef"))
        Else
            If resultSet2 IsNot Nothing Then resultSet2.Close()
            Return -1
        End If
        If resultSet2 IsNot Nothing Then resultSet2.Close()

        ' Builds a condition that holds only when the target itself passes the filters. When it
        ' does not, the count below is 0 and the method answers page 1.
        accomplishSubQuery = New StringBuilder("(SELECT COUNT(*) FROM " & viewName)
        If whereClause.Length > 0 Then
            accomplishSubQuery.Insert(0, " AND ")
            ' whereClause is copied into the text here, before the sort conditions are added to it
            ' further down, so this check uses the filters only.
            accomplishSubQuery.Append(whereClause.ToString() & " AND ")
        Else
            accomplishSubQuery.Insert(0, " WHERE ")
            accomplishSubQuery.Append(" WHERE ")
        End If
        accomplishSubQuery.Append("Id" & objectIdGBString.VBtoSQLEgal() & ")=1")

        countQuery = New StringBuilder()
        tempLimitSubQuery = New StringBuilder()
        tempAccomplishSubQuery = New StringBuilder()
        ' Builds a lexicographic "sorts before" test over the sort keys, in dictionary order,
        ' matching the ORDER BY built by BuildObjectsPadRequest. For keys k1 and k2 it produces
        ' k1<v1 OR (k1=v1 AND k2<v2). The sign becomes > for a descending key.
        If sortDirections IsNot Nothing AndAlso sortDirections.Count > 0 Then
            For Each sortKey As String In sortDirections.Keys
                If tempLimitSubQuery.Length > 0 Then
                    tempLimitSubQuery.Append(" AND ")
                End If
                comparisonFilterCode = viewName & "." & QuoteIdentifier(sortKey)
                filterValue = New GBasic.GBString()
                Select Case sortKey
                    Case "MyCode"
                        filterValue = objectCode
                    Case "MyCompanyCode"
                        filterValue = objectCompanyCode
                    Case "Name"
                        filterValue = objectName
                    Case "PostCode"
                        filterValue = objectPostCode
                    Case "Town"
                        filterValue = objectTown
                    Case "Country"
                        filterValue = objectCountry
                    Case "ContractCustomerTypeLabel"
                        filterValue = objectType
                    Case "ExternalRef"
                        filterValue = objectExternalRef
                End Select
                ' Keys outside the Select Case keep the new empty GBString, so they still add a
                ' condition.
                useQueryString = IIf(filterValue IsNot Nothing, filterValue.TranslateLikeCriteria(False), Nothing)
                If useQueryString IsNot Nothing AndAlso useQueryString.Length = 1 Then
                    useQueryString = "'" & useQueryString & "'"
                End If
                tempValue = comparisonFilterCode + _
                    IIf(sortDirections(sortKey) = GBasic.GDeclaration.ESortDirection.Ascending, "<", ">") + _
                    IIf(useQueryString IsNot Nothing, useQueryString, Nothing)

                ' Each key after the first is guarded by equality on every earlier key, which
                ' tempLimitSubQuery holds at this point.
                If tempAccomplishSubQuery.Length > 0 Then
                    tempValue = " OR (" & tempLimitSubQuery.ToString() & tempValue & ")"
                End If
                tempAccomplishSubQuery.Append(tempValue)
                tempLimitSubQuery.Append(comparisonFilterCode & filterValue.VBtoSQLEgal())
            Next
        End If

        ' Ends the equality prefix so the Id tie-break can follow it.
        If tempLimitSubQuery.Length > 0 Then
            tempLimitSubQuery.Append(" AND")
        End If
        If tempAccomplishSubQuery.Length > 0 Then
            tempAccomplishSubQuery.Append(" OR ")
        End If
        tempAccomplishSubQuery.Append("(" & tempLimitSubQuery.ToString())
        ' The final alternative counts rows equal on all keys whose Id is at most the target's Id,
        ' mirroring the Id ASC tie-break. The Id expression is built the same way as the view's Id
        ' column. Example: sort by Name ascending with target Name M gives Name<M OR (Name=M AND
        ' Id<=target Id).
        tempAccomplishSubQuery.Append(" '" & GBasic.GGBasic.FormatId(New GBasic.GBString("' & RTRIM(" & viewName & ".MyCompanyCode) & '"), New GBasic.GBString("' & RTRIM(" & viewName & ".MyCode)")) & " <= " & objectViewId.TranslateLikeCriteria(False) & ")")
        ' The filters and the position test are combined, so only filtered rows at or before the
        ' target are counted.
        If whereClause.Length > 0 Then
            whereClause.Append(" AND (" & tempAccomplishSubQuery.ToString() & ")")
        Else
            whereClause.Append(tempAccomplishSubQuery.ToString())
        End If

        ' The count comes from the number of returned rows (NbRecord), not from COUNT(*). MyCode
        ' is selected only to make the query valid.
        countQuery.Append("SELECT " & viewName & ".MyCode " & fromClause.ToString() & whereClause.ToString() & accomplishSubQuery.ToString())

        pageNumber = -1
        resultSet = Nothing
        countObjectsBeforeNumber = -1
        ' The count includes the target itself, so it is the target's 1-based position. Example:
        ' 73 gives 73 \ 50 + 1 = 2, 50 gives 1, and 0 (target filtered out) gives 1.
        If GGlobal.MDB.ExecuteQueryWithResult(countQuery.ToString(), resultSet, countObjectsBeforeNumber) Then
            If resultSet IsNot Nothing Then resultSet.Close()
            If countObjectsBeforeNumber = 0 Then
                Return 1
            End If
            If countObjectsBeforeNumber Mod 50 = 0 Then
                Return countObjectsBeforeNumber \ 50
            End If
            Return (countObjectsBeforeNumber \ 50) + 1
        End If
        If resultSet IsNot Nothing Then resultSet.Close()

        ' Reached only when the count query failed, and still holds -1.
        Return pageNumber

    End Function

    'Build the object pad request that works correctly with the two solutions(create view and build complicated query)
    Private Function BuildObjectsPadRequest(ByVal companyCode As GBasic.GBString, ByVal cashDeskCode As GBasic.GBString, ByVal filtersFromString As Dictionary(Of String, GBasic.GBString), ByVal filtersFromInfoList As Dictionary(Of String, GBasic.GBString), ByVal sortDirections As Dictionary(Of String, GBasic.GDeclaration.ESortDirection), ByVal limitedIds As GBasic.GCollectionGBString, ByVal createView As Boolean, ByRef selectClause As StringBuilder, ByRef orderByClause As StringBuilder, ByRef reverseOrderByClause As StringBuilder, ByRef whereClause As StringBuilder) As Boolean
        Dim viewName As String, company As GCompany, filtersClause As StringBuilder
        Dim contractCustomerType As GBasic.GBString, filterValue As GBasic.GBString

        'Create the view to fetch the columns with empty and not empty customer types
        If createView AndAlso Not CreateContractCustomersView(companyCode, cashDeskCode, limitedIds) Then
            Return False
        End If

        contractCustomerType = New GBasic.GBString(UpgradeSupport.GDGlobal_definst.GD.GetSystemInfoList(GDeclaration.EInfoListType.ESysContractCustomerType).Code)

        viewName = GetContractCustomersViewTableName(companyCode, cashDeskCode)

        'Make the select statement
        selectClause = New StringBuilder("SELECT " & viewName & ".Id," & viewName & ".Name," & viewName & ".PostCode," & viewName & ".Town,")

        selectClause.Append(viewName & ".Country," & viewName & ".ContractCustomerTypeLabel,")

        ' MyCompanyCode is shown as a column only when the company reports IsOtherConfigSuppliers.
        ' Otherwise the grid has no company column.
        company = GDataProxy.GetCompany(companyCode)
        If company IsNot Nothing AndAlso company.IsOtherConfigSuppliers Then
            selectClause.Append(viewName & ".MyCompanyCode,")
        End If

        selectClause.Append(viewName & ".MyCode," & viewName & ".ExternalRef")

        orderByClause = New StringBuilder()
        reverseOrderByClause = New StringBuilder()

        If sortDirections IsNot Nothing Then

            ' Sort keys come from the caller and are bracket-quoted through QuoteIdentifier, so
            ' they cannot end the identifier early.
            For Each sortKey As String In sortDirections.Keys
                If orderByClause.Length > 0 Then
                    orderByClause.Append(", ")
                End If

                If reverseOrderByClause.Length > 0 Then
                    reverseOrderByClause.Append(", ")
                End If

                orderByClause.Append(viewName & "." & QuoteIdentifier(sortKey))
                reverseOrderByClause.Append(viewName & "." & QuoteIdentifier(sortKey))

                ' Any direction other than Descending sorts ascending, and the reverse clause
                ' always gets the opposite direction.
                If sortDirections(sortKey) = GBasic.GDeclaration.ESortDirection.Descending Then
                    orderByClause.Append(" DESC")
                    reverseOrderByClause.Append(" ASC")
                Else
                    orderByClause.Append(" ASC")
                    reverseOrderByClause.Append(" DESC")
                End If
            Next
        End If

        If orderByClause.Length > 0 Then
            orderByClause.Append(", ")
        End If
        If reverseOrderByClause.Length > 0 Then
            reverseOrderByClause.Append(", ")
        End If
        ' Id is unique in the view, so this tie-break makes the order total. Without it, the
        ' forward and reverse TOP queries could disagree on rows with equal sort values.
        orderByClause.Append(viewName & ".Id ASC")
        reverseOrderByClause.Append(viewName & ".Id DESC")

        ' The ORDER BY keyword is inserted last, after the separators are decided by checking for
        ' an empty builder.
        orderByClause.Insert(0, " ORDER BY ")
        reverseOrderByClause.Insert(0, " ORDER BY ")

        filtersClause = New StringBuilder()

        If filtersFromString IsNot Nothing AndAlso filtersFromString.Count > 0 Then
            For Each filterKey As String In filtersFromString.Keys
                If filtersClause.Length > 0 Then
                    filtersClause.Append(" AND ")
                End If
                ' Text filters become LIKE conditions with the pattern from TranslateLikeCriteria.
                ' Filters with empty values are still added here.
                filtersClause.Append(viewName & "." & QuoteIdentifier(filterKey) & " LIKE " & filtersFromString(filterKey).TranslateLikeCriteria(False))
            Next
        End If

        If filtersFromInfoList IsNot Nothing AndAlso filtersFromInfoList.Count > 0 Then
            For Each filterKey As String In filtersFromInfoList.Keys
                If filtersClause.Length > 0 Then
                    filtersClause.Append(" AND ")
                End If
                filterValue = New GBasic.GBString()
                ' The type filter arrives as the Id of a list item. It is compared on the
                ' CustomerType code column, with the code taken out by GetChildCodeFromId, rather
                ' than on the label.
                If filterKey = "ContractCustomerTypeLabel" Then
                    filtersClause.Append(viewName & ".CustomerType")
                    filterValue.Value = GBasic.GGBasic.GetChildCodeFromId(filtersFromInfoList(filterKey).Value).Value
                Else
                    filtersClause.Append(viewName & "." & QuoteIdentifier(filterKey))
                    filterValue.Value = filtersFromInfoList(filterKey).Value
                End If

                ' An empty type code is replaced by one space. ExistAtLeastOneFilter makes the
                ' same replacement, so choosing the empty type still counts as an active filter.
                If filterKey = "ContractCustomerTypeLabel" AndAlso String.IsNullOrEmpty(filterValue.Value) Then
                    filterValue.Value = " "
                End If
                ' Info-list filters are equality tests, using the comparison that VBtoSQLEgal
                ' produces.
                filtersClause.Append(filterValue.VBtoSQLEgal())
            Next
        End If

        If filtersClause.Length > 0 Then
            filtersClause.Insert(0, " AND (")
            filtersClause.Append(")")
        End If

        ' The company condition uses the trimmed MyCompanyCode column of the view.
        whereClause = New StringBuilder(" WHERE " & viewName & ".MyCompanyCode ")
        whereClause.Append(companyCode.VBtoSQLEgal())
        whereClause.Append(filtersClause.ToString())

        Return True
    End Function

    ''' <summary>
    ''' Drops and recreates the view for this company and cash desk. The view is a UNION of two
    ''' parts: customers with both type fields set, joined to InfoListItem for the type label, and
    ''' customers with both type fields NULL, given '' as type and label. Rows where only one of the
    ''' two is NULL fall into neither part and do not appear in the pad.
    ''' </summary>
    Private Function CreateContractCustomersView(ByVal companyCode As GBasic.GBString, ByVal cashDeskCode As GBasic.GBString, ByVal limitedIds As GBasic.GCollectionGBString) As Boolean
        Dim viewName As String, contractCustomerType As GBasic.GBString, _
            accomplishCommand2 As StringBuilder, accomplishCommand1 As StringBuilder, _
            accomplishCommand5 As StringBuilder, accomplishCommand3 As StringBuilder, accomplishCommand4 As StringBuilder, _
            accomplishCommand6 As StringBuilder, createViewCommand As StringBuilder

        contractCustomerType = New GBasic.GBString(UpgradeSupport.GDGlobal_definst.GD.GetSystemInfoList(GDeclaration.EInfoListType.ESysContractCustomerType).Code)

        'Set other filters
        Dim systemListEmpty As Boolean = UpgradeSupport.GDGlobal_definst.GD.InfoListItemIsEmpty(contractCustomerType)

        Dim limitedIdsWhereClause As New StringBuilder()
        ' limitedIds set to Nothing means no restriction. A non-empty collection restricts the
        ' view to those Ids. An empty collection adds 1=2, so the view has no rows.
        If limitedIds IsNot Nothing Then
            If limitedIds.Count > 0 Then
                For Each limitedId As GBasic.GBString In limitedIds
                    If limitedIdsWhereClause.Length > 0 Then
                        limitedIdsWhereClause.Append(", ")
                    End If
                    limitedIdsWhereClause.Append(limitedId.VBtoSQL())
                Next
                ' The IN test compares the same Id expression as the view's Id column against each
                ' listed Id.
                limitedIdsWhereClause.Insert(0, "'" & GBasic.GGBasic.FormatId(New GBasic.GBString("' & RTRIM(c.CompanyCode) & '"), New GBasic.GBString("' & RTRIM(c.Code)")) & " IN (")
                limitedIdsWhereClause.Append(")")
            Else
                limitedIdsWhereClause.Append("1=2")
            End If
            limitedIdsWhereClause.Insert(0, " AND ")
        End If

        'Create view command
        accomplishCommand2 = New StringBuilder("SELECT ")
        ' The Id column is text built from the trimmed company code and code. GetObjectsPadPage
        ' and the limitedIds test build the same expression, so all three must change together.
        accomplishCommand2.Append("'" & GBasic.GGBasic.FormatId(New GBasic.GBString("' & RTRIM(c.CompanyCode) & '"), New GBasic.GBString("' & RTRIM(c.Code)")) & " AS Id, ")
        accomplishCommand2.Append("c.Name, c.PostCode, c.Town, c.Country, ")
        If Not systemListEmpty Then
            accomplishCommand2.Append("c.CustomerType, t1.Label AS ContractCustomerTypeLabel, ")
        Else
            accomplishCommand2.Append("'' AS CustomerType, '' AS ContractCustomerTypeLabel, ")
        End If
        ' Trimmed copies named MyCompanyCode and MyCode. The pad's where clause, captions and
        ' sort-key lookup all use these names.
        accomplishCommand2.Append("RTRIM(c.CompanyCode) AS MyCompanyCode, RTRIM(c.Code) AS MyCode, c.ExternalRef")
        accomplishCommand1 = New StringBuilder(" FROM ContractCustomer as c")
        If Not systemListEmpty Then
            accomplishCommand1.Append(", InfoListItem AS t1")
        End If
        accomplishCommand3 = New StringBuilder(" WHERE c.CompanyCode " & companyCode.VBtoSQLEgal())
        If Not systemListEmpty Then
            accomplishCommand3.Append(" AND (")
            ' InfoListItem rows with a blank company apply to customers of every company, as well
            ' as rows whose company matches the customer's type company.
            accomplishCommand3.Append("(c.CustomerType_CompanyCode = t1.CompanyCode OR RTRIM(t1.CompanyCode) = '')")
            accomplishCommand3.Append(" AND c.CustomerType = t1.Code")
            accomplishCommand3.Append(" AND t1.InfoList_Code" & contractCustomerType.VBtoSQLEgal())
            accomplishCommand3.Append(")")
        End If
        ' Keeps only customers with both type columns set. The second part of the UNION covers
        ' those with both NULL.
        accomplishCommand3.Append(" AND NOT c.CustomerType IS NULL AND NOT c.CustomerType_CompanyCode IS NULL ")
        If limitedIdsWhereClause.Length > 0 Then
            accomplishCommand3.Append(limitedIdsWhereClause)
        End If
        accomplishCommand4 = New StringBuilder("SELECT ")
        accomplishCommand4.Append("'" & GBasic.GGBasic.FormatId(New GBasic.GBString("' & RTRIM(c.CompanyCode) & '"), New GBasic.GBString("' & RTRIM(c.Code)")) & " AS Id, ")
        accomplishCommand4.Append("c.Name, c.PostCode, c.Town, c.Country, '' AS CustomerType, '' AS ContractCustomerTypeLabel, ")
        accomplishCommand4.Append("RTRIM(c.CompanyCode) AS MyCompanyCode, RTRIM(c.Code) AS MyCode, c.ExternalRef")
        accomplishCommand5 = New StringBuilder(" FROM ContractCustomer as c")
        accomplishCommand6 = New StringBuilder(" WHERE c.CompanyCode " & companyCode.VBtoSQLEgal())
        accomplishCommand6.Append(" AND c.CustomerType IS NULL AND c.CustomerType_CompanyCode IS NULL ")
        If limitedIdsWhereClause.Length > 0 Then
            accomplishCommand6.Append(limitedIdsWhereClause)
        End If
        viewName = GetContractCustomersViewTableName(companyCode, cashDeskCode)
        'Drop the view if it exists
        If GGlobal.MDB.BaseType = GBasic.GDeclaration.EDBDriverType.EDDriverADOAccess Then
            GGlobal.MDB.ExecuteQuery("DROP TABLE " & viewName)
        ElseIf GGlobal.MDB.BaseType = GBasic.GDeclaration.EDBDriverType.EDBSQLServer Then
            GGlobal.MDB.ExecuteQuery("DROP VIEW " & viewName)
        End If
        ' UNION also removes duplicate rows between and within the two parts.
        createViewCommand = New StringBuilder("CREATE VIEW " & viewName & " AS ")
        createViewCommand.Append("(" & accomplishCommand2.ToString() & accomplishCommand1.ToString() & accomplishCommand3.ToString() & ")")
        createViewCommand.Append(" UNION ")
        createViewCommand.Append("(" & accomplishCommand4.ToString() & accomplishCommand5.ToString() & accomplishCommand6.ToString() & ")")
        If Not GGlobal.MDB.ExecuteQuery(createViewCommand.ToString()) Then
            Return False
        End If
        Return True
    End Function
    ''' <summary>
    ''' One view per company and cash desk, bracket-quoted. Example: company A and cash desk B give
    ''' [ContractCustomersViewA_B].
    ''' </summary>
    Private Function GetContractCustomersViewTableName(ByVal companyCode As GBasic.GBString, ByVal cashDeskCode As GBasic.GBString) As String
        Return QuoteIdentifier("ContractCustomersView" & companyCode.Value & "_" & cashDeskCode.Value)
    End Function

    ''' <summary>
    ''' Wraps a name in brackets and doubles any closing bracket inside it. Example: a]b becomes
    ''' [a]]b], and Nothing becomes [].
    ''' </summary>
    Private Function QuoteIdentifier(ByVal name As String) As String
        If name Is Nothing Then name = String.Empty
        Return "[" & name.Replace("]", "]]") & "]"
    End Function

    ''' <summary>
    ''' True when any text filter has a non-empty value or any info-list filter has a non-empty
    ''' value after the same type-code handling as BuildObjectsPadRequest. A
    ''' ContractCustomerTypeLabel key therefore always counts, because an empty code becomes one
    ''' space.
    ''' </summary>
    Private Function ExistAtLeastOneFilter(ByVal filtersFromString As Dictionary(Of String, GBasic.GBString), ByVal filtersFromInfoList As Dictionary(Of String, GBasic.GBString)) As Boolean
        Dim output As Boolean = False

        If Not output AndAlso filtersFromString IsNot Nothing AndAlso filtersFromString.Count > 0 Then
            For Each tempKey As String In filtersFromString.Keys
                ' Assigned on every pass and left as soon as it becomes True, so it holds the
                ' result for the first non-empty value found.
                output = Not String.IsNullOrEmpty(filtersFromString(tempKey).Value)
                If output Then Exit For
            Next
        End If

        If Not output AndAlso filtersFromInfoList IsNot Nothing AndAlso filtersFromInfoList.Count > 0 Then
            For Each key As String In filtersFromInfoList.Keys
                Dim filterValue As New GBasic.GBString()
                If key = "ContractCustomerTypeLabel" Then
                    filterValue.Value = GBasic.GGBasic.GetChildCodeFromId(filtersFromInfoList(key).Value).Value
                Else
                    filterValue.Value = filtersFromInfoList(key).Value
                End If

                If key = "ContractCustomerTypeLabel" AndAlso String.IsNullOrEmpty(filterValue.Value) Then
                    filterValue.Value = " "
                End If
                output = Not String.IsNullOrEmpty(filterValue.Value)
                If output Then Exit For
            Next
        End If

        Return output
    End Function

End Class
