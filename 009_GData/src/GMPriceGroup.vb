Option Strict Off
Option Explicit On
''' <summary>
''' Data access for price groups and their prices. Two cursors live in fields: Result serves
''' FindFirst/FindNext, and MyResult serves FindFirstTicket/FindNextTicket. One instance can
''' therefore run only one iteration of each kind at a time. DeletePriceGroup and ControlLink close
''' MyResult on their way out.
''' </summary>
Friend Class GMPriceGroup
    '----------------------------------------------------------------------------------------
    'MODULE : GMPriceGroup
    'Version: 17.0
    'Contents: Contains the GMPriceGroup Class that contains the functions
    '          necessary for PriceGroup search
    '          Using the Result member, you can have access to the result of
    '          the find function of the GMPriceGroup Class
    '          Due to the fact that many objects use the Price Group concept
    '          in many different type of searches, you must carefully read the
    '          comments given for each function of the Class so as to use
    '          them accordingly. It doesn't contain any function for updating
    '          PriceGroup, this task being devoted to the GUI layer
    '----------------------------------------------------------------------------------------
    'Error constants definition
    Private Enum Error_Renamed
        ''' <summary>
        ''' These values are message numbers passed with message file 8 to FindMessage and
        ''' Error.Init, so changing one changes the text shown. 10 and 12 are not used as values
        ''' here.
        ''' </summary>
        EFindPriceGroup = 0
        EFindPrice = 1
        EFindDefaultPriceGroup = 2
        EFindPriceWithDate = 3
        ELblContractCustomer = 4
        ELblCashDeskModel = 5
        ELblBlockContract = 6
        EValidateLinkBlock = 7
        ELblPriceGroup = 8
        EValidateLinkBed = 9
        ELblBedContract = 11
        ElblBedDayContract = 13
        EValidateLinkReservation = 14
        ElblReservationContract = 15
        EValidateLinkRide = 16
        ElblRideContract = 17
        EValidateLinkComm = 18
        EColumnCode = 19
        EColumnName = 20
        EColumnCompanyCode = 21
    End Enum
    Private Const MyDomain As GDeclaration.EGDDomain = GDeclaration.EGDDomain.EGDDGMPriceGroup
    ''' <summary>
    ''' Cursor of FindFirstTicket/FindNextTicket, read row by row by InitTicket. It is public, and
    ''' DeletePriceGroup and ControlLink also close it.
    ''' </summary>
    Public MyResult As GBasic.GMDBResultSet
    ''' <summary>
    ''' Cursor shared by FindFirst and FindNext. Several methods declare a local named Result that
    ''' hides this field, so only those two use it.
    ''' </summary>
    Private Result As GBasic.GMDBResultSet
    '----------------------------------------------------------------------------------------
    'Function   : FindAllPriceGroup
    'Purpose    : This function finds all Prices Groups
    'Inputs     : aCompanyCode : the Company.Code to use
    'Outputs    : PriceGroups : the retrieved PriceGroups
    '----------------------------------------------------------------------------------------
    Public Function FindAllPriceGroup(ByVal CompanyCode As GBasic.GBString, ByRef PriceGroups As System.Collections.Generic.List(Of GPriceGroup)) As Boolean
        ' Rows are appended to the caller's list, which must already exist and is not cleared
        ' first. The result reflects the query alone, so a company with no price groups adds
        ' nothing to the list.
        Dim Result As GBasic.GMDBResultSet = Nothing
        Dim PriceGroup As New GPriceGroup
        Dim MySQL As String
        Try
            MySQL = " SELECT " + _
                             "CompanyCode,Code,Type,Label,Exclusive,Sale,Loyalty,InsertDate,UpdateDate," + _
                             "Group_CompanyCode,Group_Type,Group_Code,BPriceGroup_CompanyCode," + _
                             "BPriceGroup_Code,Calendar_CompanyCode,Calendar_Code,Calendar_Type,ExternalRef,SortOrder" + _
                             " FROM PriceGroup"
            ' The reserved group is skipped only here. FindFirst, FindPriceGroupListWithLabel and
            ' GetTotalObjectsNumber include it.
            MySQL = MySQL & " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal
            'exclude "No price group" object from find results
            MySQL = MySQL & " AND Code" & GGlobal.GDI.ReservedPriceGroup.VBtoSQLDiff
            MySQL = MySQL & GGlobal.GDI.OrderByClause(CompanyCode, GDeclaration.EDataType.EDTPriceCategory, "")
            FindAllPriceGroup = GGlobal.MDB.ExecuteQueryWithResultNoNbr(MySQL, Result)
            If FindAllPriceGroup Then
                While Not Result.EOF
                    'Fill all PriceGroup attributes
                    Call InitPriceGroup(Result, PriceGroup)
                    PriceGroups.Add(PriceGroup)
                    ' A fresh object is needed per row: the list keeps references, so reusing one
                    ' instance would leave every entry holding the last row.
                    PriceGroup = Nothing
                    PriceGroup = New GPriceGroup
                    Result.MoveNext()
                End While
            End If
        Finally
            'release result set from memory
            If Not Result Is Nothing Then
                Result.Close()
            End If
        End Try
    End Function
    '----------------------------------------------------------------------------------------
    'Function   : FindFirst
    'Purpose    : This function finds the PriceGroups of the PriceGroup entity that
    '             are defined for a given Company
    '             Returns the first retrieved PriceGroup
    'Inputs     : aCompany : the Company to use
    '             WithSuppliers : if true, in the case of suppliers of the
    '             given Company, the whole set of PriceGroup of the real Company
    '             are retrieved
    'Outputs    : PriceGroup : the first retrieved PriceGroup
    'The Result's current item is positionned on the found Price Group entity
    '----------------------------------------------------------------------------------------
    Public Function FindFirst(ByVal Company As GCompany, ByVal WithSuppliers As Boolean, ByRef PriceGroup As GPriceGroup) As Boolean
        ' On success the Result field stays open on the first row for FindNext. With no row it is
        ' closed, and False is returned with the error context set. The reserved price group is
        ' not excluded here, unlike in FindAllPriceGroup.
        Dim MaxRows As Integer
        FindFirst = True
        Dim MySQL As String
        MySQL = " SELECT " + _
                         "CompanyCode,Code,Type,Label,Exclusive,Sale,Loyalty,InsertDate,UpdateDate," + _
                         "Group_CompanyCode,Group_Type,Group_Code,BPriceGroup_CompanyCode," + _
                         "BPriceGroup_Code,Calendar_CompanyCode,Calendar_Code,Calendar_Type,ExternalRef,SortOrder" + _
                         " FROM PriceGroup"
        MySQL = MySQL & " WHERE CompanyCode" & Company.ConfigCodeToSQLEgal(WithSuppliers)
        MySQL = MySQL & GGlobal.GDI.OrderByClause(Company.Code, GDeclaration.EDataType.EDTPriceCategory, "")
        'Execute the query to find the price group
        FindFirst = GGlobal.MDB.ExecuteQueryWithResult(MySQL, Result, MaxRows)
        If MaxRows = 0 Then
            Result.Close()
            FindFirst = False
        End If
        If FindFirst Then
            'Fill all PriceGroup attributes
            Call InitPriceGroup(Result, PriceGroup)
        End If
        If Not FindFirst Then
            'Error treatment
            GGlobal.GDI.Error.Class = "GMPriceGroup"
            GGlobal.GDI.Error.Method = "FindFirst"
            GGlobal.GDI.Error.Info = Company.Code.Value
        End If
    End Function
    '----------------------------------------------------------------------------------------
    'Function   : FindNext
    'Requires   : FindFirst
    'Purpose    : This function finds the subsequent PriceGroups of the PriceGroup entity
    '             that have been retrieved during the FindFirst function
    '             Returns the next retrieved price group
    'Outputs    : PriceGroup : the retrieved PriceGroup
    '----------------------------------------------------------------------------------------
    Public Function FindNext(ByRef PriceGroup As GPriceGroup) As Boolean
        ' Must follow a FindFirst that returned True. Moving past the last row closes Result, so
        ' after False this must not be called again until a new FindFirst.
        FindNext = True
        Result.MoveNext()
        If Result.EOF Then
            FindNext = False
            Result.Close()
        End If
        If FindNext Then
            'Fill all PriceGroup attributes
            Call InitPriceGroup(Result, PriceGroup)
        End If
        'No error here, if there is no price group in reserved the EOF is enable
    End Function
    '----------------------------------------------------------------------------------------
    'Function   : FindProductTypes
    'Purpose    : Find all Product Types used in the PriceGroup.Group_Code (Group) and
    '             linked to the PriceGroup.CompanyCode.
    'Inputs     : PriceGroup : the PriceGroup with max a Group used
    'Outputs    : ProductTypes : the retrieved ProductTypes (collection)
    '----------------------------------------------------------------------------------------
    Public Function FindProductTypes(ByVal PriceGroup As GPriceGroup, ByRef ProductTypes As GCollectionGProductType) As Boolean
        ' Without a Group_Code, every ticket of the company is considered. With one, only tickets
        ' listed in GroupTicket for that group count, matched on company, code and MinUnit. Types
        ' are appended to the caller's collection.
        Dim Result As GBasic.GMDBResultSet = Nothing
        'Initialisation
        FindProductTypes = True
        Dim MaxRows As Integer
        Dim ProductType As GProductType
        'Execute the query to find all ProductTypes used in this Price Group
        Dim MySQL As String = "SELECT DISTINCT ProductType.*"
        MySQL = MySQL & " FROM ProductType, Ticket"
        ' This condition and the one on the WHERE side must stay identical. Adding GroupTicket to
        ' FROM without its join conditions would pair every row with the whole GroupTicket table.
        If Not PriceGroup.Group_Code Is Nothing AndAlso PriceGroup.Group_Code.Value.Length > 0 Then
            MySQL = MySQL & ", GroupTicket"
        End If
        ' The WHERE clause always opens with the company test, so every later part can begin with
        ' AND.
        MySQL = MySQL & " WHERE Ticket.CompanyCode" & PriceGroup.CompanyCode.VBtoSQLEgal
        If Not PriceGroup.Group_Code Is Nothing AndAlso PriceGroup.Group_Code.Value.Length > 0 Then
            MySQL = MySQL & " AND GroupTicket.Group_Type" & PriceGroup.Group_Type.VBtoSQLEgal
            MySQL = MySQL & " AND GroupTicket.Group_Code" & PriceGroup.Group_Code.VBtoSQLEgal
            MySQL = MySQL & " AND GroupTicket.Ticket_CompanyCode=Ticket.CompanyCode"
            MySQL = MySQL & " AND GroupTicket.Ticket_Code=Ticket.Code"
            MySQL = MySQL & " AND GroupTicket.Ticket_MinUnit=Ticket.MinUnit"
        End If
        MySQL = MySQL & " AND Ticket.ProductType_CompanyCode=ProductType.CompanyCode"
        MySQL = MySQL & " AND Ticket.ProductType_Code=ProductType.Code"
        MySQL = MySQL & GGlobal.GDI.OrderByClause(PriceGroup.CompanyCode, GDeclaration.EDataType.EDTProductCategory, "ProductType")
        FindProductTypes = GGlobal.MDB.ExecuteQueryWithResult(MySQL, Result, MaxRows)
        ' An empty result is reported as False, the same as a failed query.
        If MaxRows = 0 Then
            If Not Result Is Nothing Then
                Result.Close()
            End If
            FindProductTypes = False
        End If
        If FindProductTypes Then
            While Not Result.EOF
                'Init all ProductType attributes
                ProductType = New GProductType
                Call Me.InitProductType(Result, ProductType)
                'Add the ProductType
                'To remove limited collection in some foreach, the add can be done without key
                ProductTypes.Add(ProductType)
                ProductType = Nothing
                Result.MoveNext()
            End While
        End If
        'Release result set from memory
        If Not Result Is Nothing Then
            Result.Close()
        End If
    End Function
    Private Sub InitProductType(ByRef ProductTypeResult As GBasic.GMDBResultSet, ByRef ProductType As GProductType)
        '----------------------------------------------------------------------------------------
        'Function   : InitProductType
        'Purpose    : Populates a ProductType object with SQL DataBase results
        'Inputs     : ProductTypeResult = the DataBase object that contains SQL response to the asked ProductType
        '             ProductType : the ProductType that we want to initialize
        '----------------------------------------------------------------------------------------
        ProductType.CompanyCode.SQLToVB(ProductTypeResult.rdoColumns("CompanyCode").Value)
        ProductType.Code.SQLToVB(ProductTypeResult.rdoColumns("Code").Value)
        ProductType.Label.SQLToVB(ProductTypeResult.rdoColumns("Label").Value)
        ProductType.InsertDate.SQLToVB(ProductTypeResult.rdoColumns("InsertDate").Value)
        ProductType.UpdateDate.SQLToVB(ProductTypeResult.rdoColumns("UpdateDate").Value)
        ProductType.SortOrder = ProductTypeResult.rdoColumns("SortOrder").Value
    End Sub
    '----------------------------------------------------------------------------------------
    'Function   : FindCustomerTypes
    'Purpose    : This function finds all customer types used in the 'ProductType -
    'CustomerType' matrix, limited to a specific ProductType if necessary
    'Inputs     : PriceGroup.CompanyCode : to restrict search on a Company,
    '             PriceGroup.Group_code : the PriceGroup with max a Group used
    'Inputs     : ProductType.CompanyCode : to restrict search on a Company,
    '             ProductType.Code : to restrict search on a specific ProductType.
    'Outputs    : CustomerTypes : the retrieved CustomerTypes (collection)
    '----------------------------------------------------------------------------------------
    Public Function FindCustomerTypes(ByVal PriceGroup As GPriceGroup, ByVal ProductType_CompanyCode As GBasic.GBString, ByVal ProductType_Code As GBasic.GBString, ByVal Unit_CompanyCode As GBasic.GBString, ByVal Unit_Code As GBasic.GBString, ByVal Usage As Short, ByRef CustomerTypes As GCollectionGCustomerType) As Boolean
        ' Each restriction applies only when both of its codes are non-empty. An empty or missing
        ' pair widens the search instead of failing.
        Dim Result As GBasic.GMDBResultSet = Nothing
        Dim CustomerType As GCustomerType
        Dim MaxRows As Integer
        'Initialisation
        FindCustomerTypes = True
        'Execute the query to find all CustomerTypes used in this PriceGroup
        Dim MySQL As String = "SELECT DISTINCT CustomerType.*"
        MySQL = MySQL & " FROM CustomerType, Ticket"
        If Not PriceGroup.Group_Code Is Nothing AndAlso PriceGroup.Group_Code.Value.Length > 0 Then
            MySQL = MySQL & ", GroupTicket"
        End If
        MySQL = MySQL & " WHERE Ticket.CompanyCode" & PriceGroup.CompanyCode.VBtoSQLEgal
        If Not PriceGroup.Group_Code Is Nothing AndAlso PriceGroup.Group_Code.Value.Length > 0 Then
            MySQL = MySQL & " AND GroupTicket.Group_Type" & PriceGroup.Group_Type.VBtoSQLEgal
            MySQL = MySQL & " AND GroupTicket.Group_Code" & PriceGroup.Group_Code.VBtoSQLEgal
            MySQL = MySQL & " AND GroupTicket.Ticket_CompanyCode=Ticket.CompanyCode"
            MySQL = MySQL & " AND GroupTicket.Ticket_Code=Ticket.Code"
            MySQL = MySQL & " AND GroupTicket.Ticket_MinUnit=Ticket.MinUnit"
        End If
        'restrict on a specific ProductType
        If Not ProductType_CompanyCode Is Nothing AndAlso ProductType_CompanyCode.Value.Length > 0 AndAlso Not ProductType_Code Is Nothing AndAlso ProductType_Code.Value.Length > 0 Then
            MySQL = MySQL & " AND Ticket.ProductType_CompanyCode" & ProductType_CompanyCode.VBtoSQLEgal
            MySQL = MySQL & " AND Ticket.ProductType_Code" & ProductType_Code.VBtoSQLEgal
        End If
        'restrict on a specific Unit
        If Not Unit_CompanyCode Is Nothing AndAlso Unit_CompanyCode.Value.Length > 0 AndAlso Not Unit_Code Is Nothing AndAlso Unit_Code.Value.Length > 0 Then
            MySQL = MySQL & " AND Ticket.Unit_CompanyCode" & Unit_CompanyCode.VBtoSQLEgal
            MySQL = MySQL & " AND Ticket.Unit_Code" & Unit_Code.VBtoSQLEgal
            ' Usage applies only together with a unit. A ticket matches when Usage lies within its
            ' MinUnit..MaxUnit range: Usage 3 matches 1..7 but not 4..7.
            MySQL = MySQL & " AND Ticket.MinUnit <= " & Usage.ToString
            MySQL = MySQL & " AND Ticket.MaxUnit >= " & Usage.ToString
        End If
        MySQL = MySQL & " AND Ticket.CustomerType_CompanyCode=CustomerType.CompanyCode"
        MySQL = MySQL & " AND Ticket.CustomerType_Code=CustomerType.Code"
        'order by statement
        MySQL = MySQL & GGlobal.GDI.OrderByClause(PriceGroup.CompanyCode, GDeclaration.EDataType.EDTConsumerCategory, "CustomerType")
        FindCustomerTypes = GGlobal.MDB.ExecuteQueryWithResult(MySQL, Result, MaxRows)
        If MaxRows = 0 Then
            If Not Result Is Nothing Then
                Result.Close()
            End If
            FindCustomerTypes = False
        End If
        If FindCustomerTypes Then
            While Not Result.EOF
                'Init all customer type attributes
                CustomerType = New GCustomerType
                Call InitCustomerType(Result, CustomerType)
                'Add the customertype
                'To remove limited collection in some foreach, the add can be done without key
                CustomerTypes.Add(CustomerType)
                CustomerType = Nothing
                Result.MoveNext()
            End While
        End If
        'Release result set from memory
        If Not Result Is Nothing And FindCustomerTypes Then
            Result.Close()
        End If
    End Function
    Private Sub InitCustomerType(ByVal CustomerTypeResult As GBasic.GMDBResultSet, ByRef CustomerType As GCustomerType)
        '----------------------------------------------------------------------------------------
        'Function   : InitCustomerType
        'Purpose    : Populates a new customerType with SQL DataBase results
        'Inputs     : CustomerTypeResult = the DataBase object that contains SQL response to the asked CustomerType
        '             CustomerType :the customerType that we want to initialize
        '----------------------------------------------------------------------------------------
        CustomerType.CompanyCode.SQLToVB(CustomerTypeResult.rdoColumns("CompanyCode").Value)
        CustomerType.Code.SQLToVB(CustomerTypeResult.rdoColumns("Code").Value)
        CustomerType.Label.SQLToVB(CustomerTypeResult.rdoColumns("Label").Value)
        CustomerType.InsertDate.SQLToVB(CustomerTypeResult.rdoColumns("InsertDate").Value)
        CustomerType.UpdateDate.SQLToVB(CustomerTypeResult.rdoColumns("UpdateDate").Value)
        CustomerType.SortOrder = CustomerTypeResult.rdoColumns("SortOrder").Value
    End Sub
    '----------------------------------------------------------------------------------------
    'Function   : FindUnits
    'Purpose    : Find all Units used in the PriceGroup.Group_Code (group) and
    '             linked to the PriceGroup.CompanyCode.
    'Inputs     : PriceGroup.CompanyCode : to restrict search on a Company,
    '             PriceGroup.Group_code : the PriceGroup with max a Group used
    'Inputs     : ProductType.CompanyCode : to restrict search on a Company,
    '             ProductType.Code : to restrict search on a specific ProductType.
    'Outputs    : Units : the retrieved Units (collection)
    '----------------------------------------------------------------------------------------
    Public Function FindUnits(ByVal PriceGroup As GPriceGroup, ByVal ProductType_CompanyCode As GBasic.GBString, ByVal ProductType_Code As GBasic.GBString, ByRef Units As GCollectionGUnit) As Boolean
        Dim Result As GBasic.GMDBResultSet = Nothing
        Dim MaxRows As Integer = 0

        'Initialisation
        FindUnits = True

        'Execute the query to find all Units used in this PriceGroup
        Dim MySQL As String = "SELECT DISTINCT Unit.*"
        MySQL = MySQL & " FROM Unit, Ticket"
        If Not PriceGroup.Group_Code Is Nothing AndAlso PriceGroup.Group_Code.Value.Length > 0 Then
            MySQL = MySQL & ", GroupTicket"
        End If
        MySQL = MySQL & " WHERE Ticket.CompanyCode" & PriceGroup.CompanyCode.VBtoSQLEgal
        If Not PriceGroup.Group_Code Is Nothing AndAlso PriceGroup.Group_Code.Value.Length > 0 Then
            MySQL = MySQL & " AND GroupTicket.Group_Type" & PriceGroup.Group_Type.VBtoSQLEgal
            MySQL = MySQL & " AND GroupTicket.Group_Code" & PriceGroup.Group_Code.VBtoSQLEgal
            MySQL = MySQL & " AND GroupTicket.Ticket_CompanyCode=Ticket.CompanyCode"
            MySQL = MySQL & " AND GroupTicket.Ticket_Code=Ticket.Code"
            MySQL = MySQL & " AND GroupTicket.Ticket_MinUnit=Ticket.MinUnit"
        End If
        'restrict on a specific ProductType
        If Not ProductType_CompanyCode Is Nothing AndAlso ProductType_CompanyCode.Value.Length > 0 AndAlso Not ProductType_Code Is Nothing AndAlso ProductType_Code.Value.Length > 0 Then
            MySQL = MySQL & " AND Ticket.ProductType_CompanyCode" & ProductType_CompanyCode.VBtoSQLEgal
            MySQL = MySQL & " AND Ticket.ProductType_Code" & ProductType_Code.VBtoSQLEgal
        End If
        MySQL = MySQL & " AND Ticket.Unit_CompanyCode=Unit.CompanyCode"
        MySQL = MySQL & " AND Ticket.Unit_Code=Unit.Code"
        'order by statement
        MySQL = MySQL & " ORDER BY Unit.CompanyCode, Unit.Code"

        ' The ORDER BY here is fixed to the unit key rather than built by OrderByClause.
        FindUnits = GGlobal.MDB.ExecuteQueryWithResult(MySQL, Result, MaxRows)
        If MaxRows = 0 Then
            If Not Result Is Nothing Then
                Result.Close()
            End If
            FindUnits = False
        End If
        If FindUnits Then
            While Not Result.EOF
                'Init all Unit attributes
                Dim Unit As New GUnit
                Call Me.InitUnit(Result, Unit)
                'Add the Unit
                'To remove limited collection in some foreach, the add can be done without key
                Units.Add(Unit)
                Unit = Nothing
                Result.MoveNext()
            End While
        End If
        'Release result set from memory
        If Not Result Is Nothing Then
            Result.Close()
        End If
    End Function
    Private Sub InitUnit(ByVal UnitResult As GBasic.GMDBResultSet, ByRef Unit As GUnit)
        '----------------------------------------------------------------------------------------
        'Function   : InitUnit
        'Purpose    : Populates a new Unit with SQL DataBase results
        'Inputs     : UnitResult = the DataBase object that contains SQL response to the asked Unit
        '             Unit : the unit that we want to initialize
        '----------------------------------------------------------------------------------------
        Unit.CompanyCode.SQLToVB(UnitResult.rdoColumns("CompanyCode").Value)
        Unit.Code.SQLToVB(UnitResult.rdoColumns("Code").Value)
        Unit.Label.SQLToVB(UnitResult.rdoColumns("Label").Value)
        Unit.RefUnit = UnitResult.rdoColumns("RefUnit").Value
        Unit.NumberOfRefUnit.Value = UnitResult.rdoColumns("NumberOfRefUnit").Value
        Unit.InsertDate.SQLToVB(UnitResult.rdoColumns("InsertDate").Value)
        Unit.UpdateDate.SQLToVB(UnitResult.rdoColumns("UpdateDate").Value)
    End Sub
    '----------------------------------------------------------------------------------------
    'Function   : FindValidities
    'Purpose    : This function finds all Validities (that is min and max unit for
    'tickets) used in the PriceGroup.Group_Code (group) and linked to the
    'PriceGroup.CompanyCode. Optionnal parameters may restrict the search to
    'a specific product type and/OR a specific unit
    'Inputs     : PriceGroup.CompanyCode : to restrict search on a Company,
    '             PriceGroup.Code : the PriceGroup with max a Group used
    'Inputs     : ProductType.CompanyCode : to restrict search on a Company,
    '             ProductType.Code : to restrict search on a specific ProductType.
    '             Unit.CompanyCode : to restrict search on a Company,
    '             Unit.Code : to restrict search on a specific Unit.
    'Outputs    : Validities : the retrieved Validities (collection)
    '----------------------------------------------------------------------------------------
    Public Function FindValidities(ByVal PriceGroup As GPriceGroup, ByVal ProductType_CompanyCode As GBasic.GBString, ByVal ProductType_Code As GBasic.GBString, ByVal Unit_CompanyCode As GBasic.GBString, ByVal Unit_Code As GBasic.GBString, ByRef Validities As GBasic.GCollectionInteger) As Boolean
        ' Each ticket's MinUnit..MaxUnit range is expanded into every integer it covers, so rows
        ' 1..3 and 5..5 add 1, 2, 3 and 5. Add is called once per covering row, so overlapping
        ' ranges such as 1..3 and 2..4 present 2 and 3 twice. A row with MinUnit above MaxUnit
        ' adds nothing, and no ORDER BY is used.
        Dim Result As GBasic.GMDBResultSet = Nothing
        Dim Min As Integer
        Dim Max As Integer
        Dim i As Integer
        Dim MaxRows As Integer = 0
        'Initialisation
        FindValidities = True
        'Execute the query to find all validities used in this PriceGroup
        Dim MySQL As String = "SELECT DISTINCT Ticket.MinUnit, Ticket.MaxUnit"
        MySQL = MySQL & " FROM Ticket"
        If Not PriceGroup.Group_Code Is Nothing AndAlso PriceGroup.Group_Code.Value.Length > 0 Then
            MySQL = MySQL & ", GroupTicket"
        End If
        MySQL = MySQL & " WHERE Ticket.CompanyCode" & PriceGroup.CompanyCode.VBtoSQLEgal
        If Not PriceGroup.Group_Code Is Nothing AndAlso PriceGroup.Group_Code.Value.Length > 0 Then
            MySQL = MySQL & " AND GroupTicket.Group_Type" & PriceGroup.Group_Type.VBtoSQLEgal
            MySQL = MySQL & " AND GroupTicket.Group_Code" & PriceGroup.Group_Code.VBtoSQLEgal
            MySQL = MySQL & " AND GroupTicket.Ticket_CompanyCode=Ticket.CompanyCode"
            MySQL = MySQL & " AND GroupTicket.Ticket_Code=Ticket.Code"
            MySQL = MySQL & " AND GroupTicket.Ticket_MinUnit=Ticket.MinUnit"
        End If
        If Not ProductType_CompanyCode Is Nothing AndAlso ProductType_CompanyCode.Value.Length > 0 AndAlso Not ProductType_Code Is Nothing AndAlso ProductType_Code.Value.Length > 0 Then
            MySQL = MySQL & " AND Ticket.ProductType_CompanyCode" & ProductType_CompanyCode.VBtoSQLEgal
            MySQL = MySQL & " AND Ticket.ProductType_Code" & ProductType_Code.VBtoSQLEgal
        End If
        If Not Unit_CompanyCode Is Nothing AndAlso Unit_CompanyCode.Value.Length > 0 AndAlso Not Unit_Code Is Nothing AndAlso Unit_Code.Value.Length > 0 Then
            MySQL = MySQL & " AND Ticket.Unit_CompanyCode" & Unit_CompanyCode.VBtoSQLEgal
            MySQL = MySQL & " AND Ticket.Unit_Code" & Unit_Code.VBtoSQLEgal
        End If

        FindValidities = GGlobal.MDB.ExecuteQueryWithResult(MySQL, Result, MaxRows)
        If MaxRows = 0 Then
            If Not Result Is Nothing Then
                Result.Close()
            End If
            FindValidities = False
        End If
        If FindValidities Then
            While Not Result.EOF
                Min = Result.rdoColumns("MinUnit").Value
                Max = Result.rdoColumns("MaxUnit").Value
                For i = Min To Max
                    Validities.Add(i)
                Next i
                Result.MoveNext()
            End While
        End If
        'Release result set from memory
        If Not Result Is Nothing Then
            Result.Close()
        End If
    End Function
    ''' <summary>
    ''' Tickets are added to the caller's collection under a key built from company, code and
    ''' MinUnit, since the same Code exists once per MinUnit. An empty result returns False.
    ''' </summary>
    Public Function FindProducts(ByVal PriceGroup As GPriceGroup, ByVal products As GCollectionGTicket) As Boolean
        Dim Result As GBasic.GMDBResultSet = Nothing
        Dim MaxRows As Integer = 0

        FindProducts = True

        Dim MySQL As String = "SELECT DISTINCT Ticket.*"
        MySQL = MySQL & " FROM Ticket"
        If Not PriceGroup.Group_Code Is Nothing AndAlso PriceGroup.Group_Code.Value.Length > 0 Then
            MySQL = MySQL & ", GroupTicket"
        End If
        MySQL = MySQL & " WHERE Ticket.CompanyCode" & PriceGroup.CompanyCode.VBtoSQLEgal
        If Not PriceGroup.Group_Code Is Nothing AndAlso PriceGroup.Group_Code.Value.Length > 0 Then
            MySQL = MySQL & " AND GroupTicket.Group_Type" & PriceGroup.Group_Type.VBtoSQLEgal
            MySQL = MySQL & " AND GroupTicket.Group_Code" & PriceGroup.Group_Code.VBtoSQLEgal
            MySQL = MySQL & " AND GroupTicket.Ticket_CompanyCode=Ticket.CompanyCode"
            MySQL = MySQL & " AND GroupTicket.Ticket_Code=Ticket.Code"
            MySQL = MySQL & " AND GroupTicket.Ticket_MinUnit=Ticket.MinUnit"
        End If
        MySQL = MySQL & GGlobal.GDI.OrderByClause(PriceGroup.CompanyCode, GDeclaration.EDataType.EDTProduct, "Ticket")
        FindProducts = GGlobal.MDB.ExecuteQueryWithResult(MySQL, Result, MaxRows)
        If MaxRows = 0 Then
            If Not Result Is Nothing Then
                Result.Close()
            End If
            FindProducts = False
        End If
        If FindProducts Then
            While Not Result.EOF
                Dim aProduct As New GTicket
                Call InitProduct(Result, aProduct)
                'Add the Product
                products.Add(aProduct, GBasic.GGBasic.FormatId(aProduct.CompanyCode, aProduct.Code, aProduct.MinUnit))
                aProduct = Nothing
                Result.MoveNext()
            End While
        End If
        If Not Result Is Nothing And FindProducts Then
            Result.Close()
        End If

    End Function
    Private Sub InitProduct(ByVal productResult As GBasic.GMDBResultSet, ByRef product As GTicket)
        product.CompanyCode.SQLToVB(productResult.rdoColumns("CompanyCode").Value)
        product.Code.SQLToVB(productResult.rdoColumns("Code").Value)
        product.MinUnit = productResult.rdoColumns("MinUnit").Value
        product.MaxUnit = productResult.rdoColumns("MaxUnit").Value
        product.TType = productResult.rdoColumns("Type").Value
        product.Label.SQLToVB(productResult.rdoColumns("Label").Value)
        product.InsertDate.SQLToVB(productResult.rdoColumns("InsertDate").Value)
        product.UpdateDate.SQLToVB(productResult.rdoColumns("UpdateDate").Value)
        product.ProductType_CompanyCode.SQLToVB(productResult.rdoColumns("ProductType_CompanyCode").Value)
        product.ProductType_Code.SQLToVB(productResult.rdoColumns("ProductType_Code").Value)
        product.CustomerType_CompanyCode.SQLToVB(productResult.rdoColumns("CustomerType_CompanyCode").Value)
        product.CustomerType_Code.SQLToVB(productResult.rdoColumns("CustomerType_Code").Value)
        product.Unit_CompanyCode.SQLToVB(productResult.rdoColumns("Unit_CompanyCode").Value)
        product.Unit_Code.SQLToVB(productResult.rdoColumns("Unit_Code").Value)
        product.SortOrder = productResult.rdoColumns("SortOrder").Value
    End Sub
    '----------------------------------------------------------------------------------------
    'Function   : FindFirstTicket
    'Purpose    : Find all Tickets used in the PriceGroup.Group_Code (group) and linked to
    '            the PriceGroup.CompanyCode. The retieved Tickets are linked to the
    '            PriceGroup
    'Output     : PriceGroup.CompanyCode : to restrict search on a Company,
    '             PriceGroup.Group_Code: the PriceGroup with max a Group used
    'Output     : Ticket
    '----------------------------------------------------------------------------------------
    Public Function FindFirstTicket(ByVal PriceGroup As GPriceGroup, ByRef Ticket As GTicket) As Boolean
        ' Opens MyResult and positions it on the first ticket, and FindNextTicket continues from
        ' there. Group_Code must not be Nothing here, unlike in the finders that test for it. With
        ' an empty Group_Code the Ticket table is read with no company condition.
        Dim MaxRows As Integer
        FindFirstTicket = True
        'Execute the query to find all Tickets used in this PriceGroup
        Dim MySQL As String = " SELECT Ticket.CompanyCode,Code,MinUnit,MaxUnit,Type,Label," + "InsertDate,UpdateDate,ProductType_CompanyCode,ProductType_Code,"
        MySQL = MySQL & "CustomerType_CompanyCode,CustomerType_Code,Unit_CompanyCode,Unit_Code,SortOrder"
        'price group here is never the "No Price Group" case
        If PriceGroup.Group_Code.Value = "" Then
            MySQL = MySQL & " FROM Ticket "
            MySQL = MySQL & GGlobal.GDI.OrderByClause(PriceGroup.CompanyCode, GDeclaration.EDataType.EDTProduct, "Ticket")
        Else
            MySQL = MySQL & " FROM Ticket,GroupTicket "
            MySQL = MySQL & " WHERE GroupTicket.Group_CompanyCode" & PriceGroup.CompanyCode.VBtoSQLEgal
            MySQL = MySQL & " AND GroupTicket.Group_Type" & PriceGroup.Group_Type.VBtoSQLEgal
            MySQL = MySQL & " AND GroupTicket.Group_Code" & PriceGroup.Group_Code.VBtoSQLEgal
            MySQL = MySQL & " AND GroupTicket.Ticket_Code=Ticket.Code"
            MySQL = MySQL & " AND GroupTicket.Ticket_MinUnit=Ticket.MinUnit"
            MySQL = MySQL & " AND GroupTicket.Ticket_CompanyCode=Ticket.CompanyCode"
            MySQL = MySQL & GGlobal.GDI.OrderByClause(PriceGroup.CompanyCode, GDeclaration.EDataType.EDTProduct, "Ticket")
        End If
        FindFirstTicket = GGlobal.MDB.ExecuteQueryWithResult(MySQL, MyResult, MaxRows)
        If MaxRows = 0 Then
            If Not MyResult Is Nothing Then
                MyResult.Close()
            End If
            FindFirstTicket = False
        End If
        If FindFirstTicket Then
            ' A ticket without a ParamTicket in this group or in the reserved group makes the
            ' search return False, even though rows remain.
            FindFirstTicket = InitTicket(PriceGroup, Ticket)
        End If
        If Not FindFirstTicket Then
            GGlobal.GDI.Error.Class = "GMPriceGroup"
            GGlobal.GDI.Error.Method = "FindFirstTicket"
        End If
    End Function
    ''' <summary>
    ''' Fills Ticket from the current MyResult row, then copies the pricing parameters from
    ''' ParamTicket. The reserved price group is the fallback source, looked up under the ticket's
    ''' own company rather than the price group's. When neither exists, False is returned with the
    ''' base columns already filled and the parameter fields unchanged.
    ''' </summary>
    Private Function InitTicket(ByVal PriceGroup As GPriceGroup, ByRef Ticket As GTicket) As Boolean
        Dim ParamTicket As New GParamTicket
        Dim Found As Boolean
        InitTicket = True
        Ticket.CompanyCode.SQLToVB(MyResult.rdoColumns("CompanyCode").Value)
        Ticket.Code.SQLToVB(MyResult.rdoColumns("Code").Value)
        Ticket.MinUnit = MyResult.rdoColumns("MinUnit").Value
        Ticket.MaxUnit = MyResult.rdoColumns("MaxUnit").Value
        Ticket.TType = MyResult.rdoColumns("Type").Value
        Ticket.Label.SQLToVB(MyResult.rdoColumns("Label").Value)
        Ticket.InsertDate.SQLToVB(MyResult.rdoColumns("InsertDate").Value)
        Ticket.UpdateDate.SQLToVB(MyResult.rdoColumns("UpdateDate").Value)
        Ticket.ProductType_CompanyCode.SQLToVB(MyResult.rdoColumns("ProductType_CompanyCode").Value)
        Ticket.ProductType_Code.SQLToVB(MyResult.rdoColumns("ProductType_Code").Value)
        Ticket.CustomerType_CompanyCode.SQLToVB(MyResult.rdoColumns("CustomerType_CompanyCode").Value)
        Ticket.CustomerType_Code.SQLToVB(MyResult.rdoColumns("CustomerType_Code").Value)
        Ticket.Unit_CompanyCode.SQLToVB(MyResult.rdoColumns("Unit_CompanyCode").Value)
        Ticket.Unit_Code.SQLToVB(MyResult.rdoColumns("Unit_Code").Value)
        Ticket.SortOrder = MyResult.rdoColumns("SortOrder").Value
        'param ticket reading ( for current price group and for "No price group" reserved price group)
        Found = GGlobal.MTicket.FindParamTicket(PriceGroup.CompanyCode, PriceGroup.Code, Ticket.CompanyCode, Ticket.Code, Ticket.MinUnit, ParamTicket)
        If Not Found Then
            Found = GGlobal.MTicket.FindParamTicket(Ticket.CompanyCode, GGlobal.GDI.ReservedPriceGroup, Ticket.CompanyCode, Ticket.Code, Ticket.MinUnit, ParamTicket)
            If Not Found Then
                InitTicket = False
            End If
        End If
        If InitTicket Then
            Ticket.ValidityDateType = ParamTicket.ValidityDateType
            Ticket.Duration.Value = ParamTicket.Duration.Value
            Ticket.DurationUnit = ParamTicket.DurationUnit
            Ticket.Printable.Value = ParamTicket.Printable.Value
            Ticket.OnePrinting.Value = ParamTicket.OnePrinting.Value
            Ticket.PriceMode = ParamTicket.PriceMode
            Ticket.Tax_CompanyCode.Value = ParamTicket.Tax_CompanyCode.Value
            Ticket.TaxCode.Value = ParamTicket.TaxCode.Value
            Ticket.DefaultPrice.Value = ParamTicket.DefaultPrice.Value
            Ticket.ProrataPrice.Value = ParamTicket.ProrataPrice.Value
            Ticket.Discount.Value = ParamTicket.Discount.Value
            Ticket.Valid.Value = ParamTicket.Valid.Value
            Ticket.Calendar_CompanyCode.Value = ParamTicket.Calendar_CompanyCode.Value
            Ticket.Calendar_Code.Value = ParamTicket.Calendar_Code.Value
            Ticket.Calendar_Type.Value = ParamTicket.Calendar_Type.Value
            Ticket.Support_CompanyCode.Value = ParamTicket.Support_CompanyCode.Value
            Ticket.Support_Code.Value = ParamTicket.Support_Code.Value
        End If
    End Function
    '----------------------------------------------------------------------------------------
    'Function   : FindNextTicket
    'Purpose    : Find all Tickets used in the PriceGroup.Group_Code (group,
    '            previously found by a FindFirstTicket) and linked to the
    '            PriceGroup.CompanyCode. The retieved Tickets are linked to
    '            the PriceGroup
    'Output     : PriceGroup.CompanyCode : to restrict search on a Company,
    '             PriceGroup.Group_Code: the PriceGroup with max a Group used
    'Output     : Ticket
    '----------------------------------------------------------------------------------------
    Public Function FindNextTicket(ByVal PriceGroup As GPriceGroup, ByRef Ticket As GTicket) As Boolean
        ' Requires the cursor opened by FindFirstTicket. Reaching EOF closes MyResult, so after
        ' False this must not be called again until a new FindFirstTicket.
        FindNextTicket = True
        MyResult.MoveNext()
        If MyResult.EOF Then
            MyResult.Close()
            FindNextTicket = False
        End If
        If FindNextTicket Then
            FindNextTicket = InitTicket(PriceGroup, Ticket)
        End If
        'No error handling here, because if the Group contains no products, then the EOF is activated
    End Function
    ''' <summary>
    ''' Inserts the row as given, including InsertDate and UpdateDate from the object.
    ''' </summary>
    Public Function AddNewPriceGroup(ByVal PriceGroup As GPriceGroup, ByVal GCommit As Boolean) As Boolean
        AddNewPriceGroup = True
        'Insert update section for the Price group table
        Dim MySQL As String = " Insert Into PriceGroup (CompanyCode,Code,Type,Label,Exclusive,Sale,"
        MySQL = MySQL & "Loyalty,InsertDate,UpdateDate,Group_CompanyCode,Group_Type,Group_Code,"
        MySQL = MySQL & "BPriceGroup_CompanyCode,BPriceGroup_Code,Calendar_CompanyCode,Calendar_Code,Calendar_Type,ExternalRef,SortOrder)"
        MySQL = MySQL & " values (" & PriceGroup.CompanyCode.VBtoSQL
        MySQL = MySQL & "," & PriceGroup.Code.VBtoSQL
        MySQL = MySQL & "," & PriceGroup.PGType
        MySQL = MySQL & "," & PriceGroup.Label.VBtoSQL
        MySQL = MySQL & "," & PriceGroup.Exclusive.VBtoSQL(GGlobal.MDB.BaseType)
        MySQL = MySQL & "," & PriceGroup.Sale.VBtoSQL(GGlobal.MDB.BaseType)
        MySQL = MySQL & "," & PriceGroup.Loyalty.VBtoSQL(GGlobal.MDB.BaseType)
        MySQL = MySQL & "," & PriceGroup.InsertDate.DateTimeVBtoSQL(GGlobal.MDB.BaseType)
        MySQL = MySQL & "," & PriceGroup.UpdateDate.DateTimeVBtoSQL(GGlobal.MDB.BaseType)
        MySQL = MySQL & "," & PriceGroup.Group_CompanyCode.VBtoSQL
        MySQL = MySQL & "," & PriceGroup.Group_Type.VBtoSQL
        MySQL = MySQL & "," & PriceGroup.Group_Code.VBtoSQL
        MySQL = MySQL & "," & PriceGroup.BPriceGroup_CompanyCode.VBtoSQL
        MySQL = MySQL & "," & PriceGroup.BPriceGroup_Code.VBtoSQL
        MySQL = MySQL & "," & PriceGroup.Calendar_CompanyCode.VBtoSQL
        MySQL = MySQL & "," & PriceGroup.Calendar_Code.VBtoSQL
        ' The reserved price group is stored with a NULL Calendar_Type. InitPriceGroup tolerates
        ' that, but FindDefaultPriceGroup does not.
        If PriceGroup.Code.Value <> GGlobal.GDI.ReservedPriceGroup.Value Then
            MySQL = MySQL & "," & PriceGroup.Calendar_Type
        Else
            MySQL = MySQL & ",NULL"
        End If
        MySQL = MySQL & "," & PriceGroup.ExternalRef.VBtoSQL
        MySQL = MySQL & "," & PriceGroup.SortOrder
        MySQL = MySQL & ")"
        ' This pattern is shared by every writer here. With GCommit the method opens and ends its
        ' own transaction. Without it, the statement joins whatever transaction the caller holds.
        If GCommit Then
            AddNewPriceGroup = GGlobal.MDB.BeginTransaction()
        End If
        If AddNewPriceGroup Then
            AddNewPriceGroup = GGlobal.MDB.ExecuteQuery(MySQL)
        End If
        If GCommit Then
            Call GGlobal.MDB.EndTransaction(AddNewPriceGroup)
        End If
        If Not AddNewPriceGroup Then
            'Error treatment
            GGlobal.GDI.Error.Class = "GMPriceGroup"
            GGlobal.GDI.Error.Method = "AddNewPriceGroup"
            GGlobal.GDI.Error.Info = PriceGroup.CompanyCode.Value & " " & PriceGroup.Code.Value
        End If
    End Function
    '----------------------------------------------------------------------------------------
    'Function   : UpdatePriceGroup
    'Requires   : FindFirst
    'Purpose    : This function updates the PriceGroup Group entity where the primary key
    '             is Company.Code + PriceGroup.Code
    'Inputs     : PriceGroup : the PriceGroup to update
    '----------------------------------------------------------------------------------------
    Public Function UpdatePriceGroup(ByVal PriceGroup As GPriceGroup, ByVal GCommit As Boolean) As Boolean
        ' Only Label, Exclusive, Sale, Loyalty, the base group, ExternalRef and SortOrder change.
        ' Type, Group_*, Calendar_* and InsertDate keep their stored values. UpdateDate comes from
        ' the clock, not from the object.
        Dim UDate As New GBasic.GBDate
        UpdatePriceGroup = True
        'update section for the Group table
        UDate.Value = Now
        Dim MySQL As String = " UPDATE PriceGroup SET "
        MySQL = MySQL & " Label = " & PriceGroup.Label.VBtoSQL
        MySQL = MySQL & ", Exclusive = " & PriceGroup.Exclusive.VBtoSQL(GGlobal.MDB.BaseType)
        MySQL = MySQL & ", Sale = " & PriceGroup.Sale.VBtoSQL(GGlobal.MDB.BaseType)
        MySQL = MySQL & ", Loyalty = " & PriceGroup.Loyalty.VBtoSQL(GGlobal.MDB.BaseType)
        MySQL = MySQL & ", BPriceGroup_CompanyCode = " & PriceGroup.BPriceGroup_CompanyCode.VBtoSQL
        MySQL = MySQL & ", BPriceGroup_Code = " & PriceGroup.BPriceGroup_Code.VBtoSQL
        MySQL = MySQL & ", UpdateDate = " & UDate.DateTimeVBtoSQL(GGlobal.MDB.BaseType)
        'PriceGroup.ExternalRef storage
        MySQL = MySQL & ",ExternalRef=" & PriceGroup.ExternalRef.VBtoSQL
        MySQL = MySQL & ",SortOrder=" & PriceGroup.SortOrder
        MySQL = MySQL & " WHERE CompanyCode" & PriceGroup.CompanyCode.VBtoSQLEgal
        MySQL = MySQL & " AND Code" & PriceGroup.Code.VBtoSQLEgal
        If GCommit Then
            UpdatePriceGroup = GGlobal.MDB.BeginTransaction()
        End If
        If UpdatePriceGroup Then
            UpdatePriceGroup = GGlobal.MDB.ExecuteQuery(MySQL)
        End If
        If GCommit Then
            Call GGlobal.MDB.EndTransaction(UpdatePriceGroup)
        End If
        If Not UpdatePriceGroup Then
            'Error treatment
            GGlobal.GDI.Error.Class = "GMPriceGroup"
            GGlobal.GDI.Error.Method = "UpdatePriceGroup"
            GGlobal.GDI.Error.Info = PriceGroup.CompanyCode.Value & " " & PriceGroup.Code.Value
        End If
    End Function
    '----------------------------------------------------------------------------------------
    'Function   : UpdatePriceGroupSortOrder
    'Purpose    : To modify PriceGroups sort order in the PriceGroup table
    '----------------------------------------------------------------------------------------
    Public Function UpdatePriceGroupSortOrder(ByVal PriceGroups As System.Collections.Generic.List(Of GPriceGroup), ByVal GCommit As Boolean) As Boolean
        ' Sets SortOrder 1..n in list order and gives every other group of the last entry's
        ' company n+1. For example, a list of 3 yields 1, 2, 3, and 4 for the rest. The list is
        ' expected to hold groups of one company, because only the last entry's company receives
        ' the trailing value.
        Dim Result As Boolean = False
        Dim PriceGroup As GPriceGroup
        Dim MySQL As String
        Dim SortOrder As Long = 1
        Dim CompanyCode As New GBasic.GBString
        ' The reset clears SortOrder on the rows of the companies in the list only. It runs inside
        ' the same transaction as the renumbering below.
        Result = True
        If GCommit Then
            Result = GGlobal.MDB.BeginTransaction()
        End If
        If Result Then
            Result = GGlobal.ResetCompaniesSortOrder("PriceGroup", PriceGroups.Select(Function(Group) Group.CompanyCode))
            For Each PriceGroup In PriceGroups
                MySQL = "UPDATE PriceGroup SET"
                MySQL = MySQL & " SortOrder=" & SortOrder
                MySQL = MySQL & " WHERE CompanyCode" & PriceGroup.CompanyCode.VBtoSQLEgal
                MySQL = MySQL & " AND Code" & PriceGroup.Code.VBtoSQLEgal
                If Result Then
                    Result = GGlobal.MDB.ExecuteQuery(MySQL)
                End If
                CompanyCode.Value = PriceGroup.CompanyCode.Value
                SortOrder = SortOrder + 1
                If Not Result Then
                    GGlobal.GDI.Error.Class = "GMPriceGroup"
                    GGlobal.GDI.Error.Method = "UpdatePriceGroupSortOrder"
                    GGlobal.GDI.Error.Info = PriceGroup.CompanyCode.Value & " " & PriceGroup.Code.Value
                    Exit For
                End If
            Next

            If Result Then
                MySQL = "UPDATE PriceGroup SET"
                MySQL = MySQL & " SortOrder=" & SortOrder
                MySQL = MySQL & " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal
                ' The rows still at 0 after the loop are exactly those missing from the list,
                ' which is why the reset has to run first.
                MySQL = MySQL & " AND SortOrder=0"
                Result = GGlobal.MDB.ExecuteQuery(MySQL)
                If Not Result Then
                    GGlobal.GDI.Error.Class = "GMPriceGroup"
                    GGlobal.GDI.Error.Method = "UpdatePriceGroupSortOrder"
                    GGlobal.GDI.Error.Info = CompanyCode.Value
                End If
            End If
            If GCommit Then
                Call GGlobal.MDB.EndTransaction(Result)
            End If
        End If
        Return Result
    End Function
    '----------------------------------------------------------------------------------------
    'Function   : DeletePriceGroup
    'Requires   : FindFirst
    'Purpose    : Deletes a record in Price Group
    '               - Also deletes all prices for this priceGroup
    '             Also look for the deletion of PriceGroup-PriceGroup links
    'Outputs    : Result : result of the delete (TRUE if successful, FALSE else)
    'Note       : Regarding the error handling, it seems that we must be
    '             more MERISE oriented, seen that it is a delete (in GBasicFunctions
    'Example    : GErrorObj.Class is 8 and GErrorObj.Method = DeletePriceGroup and
    'GErrorObj.Info is PriceGroup.Company.Code & " " & PriceGroup.Code
    'Optional parameters should specify that we deleted a Group (e.g. in GDirectory,
    'OK to delete a group) or a Family of groups (e.g. in GMakeGroups, need to
    'know for informing)
    '----------------------------------------------------------------------------------------
    Public Function DeletePriceGroup(ByVal PriceGroup As GPriceGroup, ByVal All As Boolean, ByVal GCommit As Boolean) As Boolean
        ' With All False, the group is deleted only when no configured subsystem references it.
        ' The first link found stores its message through Error.Init, and the method returns False
        ' without deleting anything. With All True the checks are skipped, and the links
        ' themselves are removed or cleared. FindInContract carries the outcome of every step, so
        ' a failed query blocks the deletion just as a found link does.
        Dim MyResultBis As GBasic.GMDBResultSet = Nothing
        Dim MaxRows As Integer
        Dim MySQL As String
        Dim FindInContract As Boolean 'Contrat is using this pricegroup
        Dim FindInBed As Boolean 'Bed is using this pricegroup
        'If all then link block not taken into account, if not then look for link block with this pricegroup
        FindInContract = True
        FindInBed = True
        If Not All Then
            'Subsystem contract : activates Contracts table if not active
            If Not GGlobal.GDI.GDCB Is Nothing Then
                'Look for existing contract
                MySQL = " SELECT CompanyCode,Contract_Code FROM ContractPriceGroup "
                MySQL = MySQL & " WHERE PriceGroup_CompanyCode" & PriceGroup.CompanyCode.VBtoSQLEgal
                MySQL = MySQL & " AND PriceGroup_Code" & PriceGroup.Code.VBtoSQLEgal
                'Execute the query to know if there are the specific pricegroup used in contractcustomer table
                FindInContract = GGlobal.GDI.GDCB.ExecuteQueryWithResult(MySQL, MyResultBis, MaxRows)
                ' The link message comes from message file 8 through Error.Init. It is not
                ' overwritten later, because the Class/Method block at the end lies inside the
                ' deletion branch, which a found link skips.
                If FindInContract AndAlso MaxRows > 0 Then
                    'The text for the Dialog Box must not be stored in the messages file source
                    'because it concerns a functionality that should not be developped in non-French applications
                    GGlobal.GDI.Error.Init(GGlobal.MMessage, 8, Error_Renamed.EValidateLinkBlock, 1, "GMPriceGroup", "DeletePriceGroup", "", "", 0, "")
                    FindInContract = False
                End If
                MyResultBis.Close()
            End If
            'Subsystem contract : activates CrossPlanning table if not active
            If FindInContract And Not GGlobal.GDI.GDCBedDay Is Nothing Then
                'Look for existing contract
                MySQL = "SELECT CompanyCode,Code FROM Contract"
                MySQL = MySQL & " WHERE CompanyCode" & PriceGroup.CompanyCode.VBtoSQLEgal
                MySQL = MySQL & " AND PriceGroup_CompanyCode" & PriceGroup.CompanyCode.VBtoSQLEgal
                MySQL = MySQL & " AND PriceGroup_Code" & PriceGroup.Code.VBtoSQLEgal
                FindInContract = GGlobal.GDI.GDCBedDay.ExecuteQueryWithResult(MySQL, MyResultBis, MaxRows)
                'Journalisation du contrat seulement si c'est un pricegroup specifique
                If FindInContract AndAlso MaxRows > 0 Then
                    'The text for the Dialog Box must not be stored in the messages file source
                    'because it concerns a functionality that should not be developped in non-French applications
                    GGlobal.GDI.Error.Init(GGlobal.MMessage, 8, Error_Renamed.EValidateLinkBed, 1, "GMPriceGroup", "DeletePriceGroup", "", "", 0, "")
                    FindInContract = False
                End If
                MyResultBis.Close()
            End If
            If FindInContract And Not GGlobal.GDI.GDCReservation Is Nothing Then
                'Look for existing contract
                MySQL = "SELECT CompanyCode,Code FROM Contract"
                MySQL = MySQL & " WHERE CompanyCode" & PriceGroup.CompanyCode.VBtoSQLEgal
                MySQL = MySQL & " AND PriceGroup_CompanyCode" & PriceGroup.CompanyCode.VBtoSQLEgal
                MySQL = MySQL & " AND PriceGroup_Code" & PriceGroup.Code.VBtoSQLEgal
                FindInContract = GGlobal.GDI.GDCReservation.ExecuteQueryWithResult(MySQL, MyResultBis, MaxRows)
                If FindInContract AndAlso MaxRows > 0 Then
                    'The text for the Dialog Box must not be stored in the messages file source
                    'because it concerns a functionality that should not be developped in non-French applications
                    GGlobal.GDI.Error.Init(GGlobal.MMessage, 8, Error_Renamed.EValidateLinkReservation, 1, "GMPriceGroup", "DeletePriceGroup", "", "", 0, "")
                    FindInContract = False
                End If
                MyResultBis.Close()
            End If
            'Subsystem comm : activates CommPlanning table if not active
            If FindInContract And Not GGlobal.GDI.GDCComm Is Nothing Then
                'Look for existing contract
                MySQL = " SELECT CompanyCode,Contract_Code FROM ContractPriceGroup "
                MySQL = MySQL & " WHERE PriceGroup_CompanyCode" & PriceGroup.CompanyCode.VBtoSQLEgal
                MySQL = MySQL & " AND PriceGroup_Code" & PriceGroup.Code.VBtoSQLEgal
                FindInContract = GGlobal.GDI.GDCComm.ExecuteQueryWithResult(MySQL, MyResultBis, MaxRows)
                'Journalisation du contrat seulement si c'est un pricegroup specifique
                If FindInContract AndAlso MaxRows > 0 Then
                    'The text for the Dialog Box must not be stored in the messages file source
                    'because it concerns a functionality that should not be developped in non-French applications
                    GGlobal.GDI.Error.Init(GGlobal.MMessage, 8, Error_Renamed.EValidateLinkComm, 1, "GMPriceGroup", "DeletePriceGroup", "", "", 0, "")
                    FindInContract = False
                End If
                MyResultBis.Close()
            End If
            'Subsystem ride : activates RidePlanning or Transport table if not active
            If FindInContract And Not GGlobal.GDI.GDCRide Is Nothing Then
                'Look for existing contract
                MySQL = " SELECT CompanyCode,Contract_Code FROM ContractPriceGroup "
                MySQL = MySQL & " WHERE PriceGroup_CompanyCode" & PriceGroup.CompanyCode.VBtoSQLEgal
                MySQL = MySQL & " AND PriceGroup_Code" & PriceGroup.Code.VBtoSQLEgal
                FindInContract = GGlobal.GDI.GDCRide.ExecuteQueryWithResult(MySQL, MyResultBis, MaxRows)
                If Not MyResultBis Is Nothing Then
                    MyResultBis.Close()
                End If
                ' The link table is read only when the direct query found nothing. MaxRows then
                ' holds the count of whichever query ran last.
                If FindInContract And MaxRows = 0 Then
                    MySQL = " SELECT CompanyCode,Contract_Code"
                    MySQL = MySQL & " FROM ContractPriceGroupLink"
                    MySQL = MySQL & " WHERE (IPriceGroup_CompanyCode" & PriceGroup.CompanyCode.VBtoSQLEgal
                    MySQL = MySQL & " AND IPriceGroup_Code" & PriceGroup.Code.VBtoSQLEgal
                    MySQL = MySQL & " ) OR ( RPriceGroup_CompanyCode" & PriceGroup.CompanyCode.VBtoSQLEgal
                    MySQL = MySQL & " AND RPriceGroup_Code" & PriceGroup.Code.VBtoSQLEgal
                    MySQL = MySQL & ")"
                    FindInContract = GGlobal.GDI.GDCRide.ExecuteQueryWithResult(MySQL, MyResultBis, MaxRows)
                    If Not MyResultBis Is Nothing Then
                        MyResultBis.Close()
                    End If
                End If
                'Journalisation du contrat seulement si c'est un pricegroup specifique
                If FindInContract And MaxRows > 0 Then
                    'The text for the Dialog Box must not be stored in the messages file source
                    'because it concerns a functionality that should not be developped in non-French applications
                    GGlobal.GDI.Error.Init(GGlobal.MMessage, 8, Error_Renamed.EValidateLinkRide, 1, "GMPriceGroup", "DeletePriceGroup", "", "", 0, "")
                    FindInContract = False
                End If
            End If
        End If
        'if no contract is using this pricegroup then delete it
        If FindInContract Then
            'Delete all prices in this priceGroup
            If GCommit Then
                'Subsystem dbcontract
                FindInContract = GGlobal.MDB.BeginTransaction()
                If FindInContract Then
                    If Not GGlobal.GDI.GDCB Is Nothing Then
                        'Subsystem contract
                        FindInContract = GGlobal.GDI.GDCB.BeginTransaction()
                    End If
                    If FindInContract Then
                        If Not GGlobal.GDI.GDCBedDay Is Nothing Then
                            'Subsystem cp
                            FindInContract = GGlobal.GDI.GDCBedDay.BeginTransaction()
                        End If
                        If FindInContract Then
                            If Not GGlobal.GDI.GDCReservation Is Nothing Then
                                'Subsystem CrossBooking
                                FindInContract = GGlobal.GDI.GDCReservation.BeginTransaction()
                            End If
                            If FindInContract Then
                                If Not GGlobal.GDI.GDCComm Is Nothing Then
                                    'Subsystem Commercialisation de services
                                    FindInContract = GGlobal.GDI.GDCComm.BeginTransaction()
                                End If
                                If FindInContract Then
                                    If Not GGlobal.GDI.GDCRide Is Nothing Then
                                        'Subsystem ride
                                        FindInContract = GGlobal.GDI.GDCRide.BeginTransaction()
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If
            ' Dependent rows are removed first and the PriceGroup row last, so no step runs after
            ' the parent row is gone.
            If FindInContract Then
                'Delete all prices in this priceGroup
                MySQL = " DELETE FROM Price "
                MySQL = MySQL & " WHERE PriceGroup_CompanyCode" & PriceGroup.CompanyCode.VBtoSQLEgal
                MySQL = MySQL & " AND PriceGroup_Code" & PriceGroup.Code.VBtoSQLEgal
                FindInContract = GGlobal.MDB.ExecuteQuery(MySQL)
            End If
            If FindInContract Then
                'Delete all price format in this priceGroup
                MySQL = " DELETE FROM PriceGroupTicketPrintFormat "
                MySQL = MySQL & " WHERE PriceGroup_CompanyCode" & PriceGroup.CompanyCode.VBtoSQLEgal
                MySQL = MySQL & " AND PriceGroup_Code" & PriceGroup.Code.VBtoSQLEgal
                FindInContract = GGlobal.MDB.ExecuteQuery(MySQL)
            End If
            If FindInContract Then
                'Delete all support prices in this priceGroup
                MySQL = " DELETE FROM PriceGroupTicketSupport "
                MySQL = MySQL & " WHERE PriceGroup_CompanyCode" & PriceGroup.CompanyCode.VBtoSQLEgal
                MySQL = MySQL & " AND PriceGroup_Code" & PriceGroup.Code.VBtoSQLEgal
                FindInContract = GGlobal.MDB.ExecuteQuery(MySQL)
            End If
            If FindInContract Then
                'Delete all MoreInfo prices in this priceGroup
                MySQL = " DELETE FROM PriceGroupTicketMoreInfo "
                MySQL = MySQL & " WHERE PriceGroup_CompanyCode" & PriceGroup.CompanyCode.VBtoSQLEgal
                MySQL = MySQL & " AND PriceGroup_Code" & PriceGroup.Code.VBtoSQLEgal
                FindInContract = GGlobal.MDB.ExecuteQuery(MySQL)
            End If

            'Delete all price link ticket in this priceGroup
            If FindInContract Then
                MySQL = " DELETE FROM PriceGroupLinkTicket "
                MySQL = MySQL & " WHERE PriceGroup_CompanyCode" & PriceGroup.CompanyCode.VBtoSQLEgal
                MySQL = MySQL & " AND PriceGroup_Code" & PriceGroup.Code.VBtoSQLEgal
                FindInContract = GGlobal.MDB.ExecuteQuery(MySQL)
            End If

            If FindInContract Then
                'Delete all param ticket in this priceGroup
                MySQL = " DELETE FROM ParamTicket "
                MySQL = MySQL & " WHERE PriceGroup_CompanyCode" & PriceGroup.CompanyCode.VBtoSQLEgal
                MySQL = MySQL & " AND PriceGroup_Code" & PriceGroup.Code.VBtoSQLEgal
                FindInContract = GGlobal.MDB.ExecuteQuery(MySQL)
            End If
            If All Then
                'Delete the pricegroup in the contract table of contractcustomer and cp
                If FindInContract Then
                    'Delete all link between PriceGroup and Contract on the subsystem Contract
                    MySQL = " DELETE FROM ContractPriceGroup "
                    MySQL = MySQL & " WHERE PriceGroup_CompanyCode" & PriceGroup.CompanyCode.VBtoSQLEgal
                    MySQL = MySQL & " AND PriceGroup_Code" & PriceGroup.Code.VBtoSQLEgal
                    FindInContract = GGlobal.MDB.ExecuteQuery(MySQL)
                End If
                If FindInContract And Not GGlobal.GDI.GDCB Is Nothing Then
                    'Delete all link between PriceGroup and Contract on the subsystem Contract
                    MySQL = " DELETE FROM ContractPriceGroup "
                    MySQL = MySQL & " WHERE PriceGroup_CompanyCode" & PriceGroup.CompanyCode.VBtoSQLEgal
                    MySQL = MySQL & " AND PriceGroup_Code" & PriceGroup.Code.VBtoSQLEgal
                    FindInContract = GGlobal.GDI.GDCB.ExecuteQuery(MySQL)
                End If
                If FindInContract And Not GGlobal.GDI.GDCBedDay Is Nothing Then
                    'Delete all link between PriceGroup and Contract on the subsystem cp/bed/253
                    MySQL = "UPDATE Contract SET"
                    MySQL = MySQL & " PriceGroup_CompanyCode=NULL"
                    MySQL = MySQL & ",PriceGroup_Code=NULL"
                    MySQL = MySQL & " WHERE PriceGroup_CompanyCode" & PriceGroup.CompanyCode.VBtoSQLEgal
                    MySQL = MySQL & " AND PriceGroup_Code" & PriceGroup.Code.VBtoSQLEgal
                    FindInContract = GGlobal.GDI.GDCBedDay.ExecuteQuery(MySQL)
                End If
                If FindInContract And Not GGlobal.GDI.GDCReservation Is Nothing Then
                    'Delete all link between PriceGroup and Contract on the subsystem cp/bed/253
                    MySQL = "UPDATE Contract SET"
                    MySQL = MySQL & " PriceGroup_CompanyCode=NULL"
                    MySQL = MySQL & ",PriceGroup_Code=NULL"
                    MySQL = MySQL & " WHERE PriceGroup_CompanyCode" & PriceGroup.CompanyCode.VBtoSQLEgal
                    MySQL = MySQL & " AND PriceGroup_Code" & PriceGroup.Code.VBtoSQLEgal
                    FindInContract = GGlobal.GDI.GDCReservation.ExecuteQuery(MySQL)
                End If

                ' Gestion de la suppression d'une grille tarifaire qui contient des produits basés sur une grille tarifaire contenant des produits "RIFD"
                If FindInContract And Not GGlobal.GDI.GDCRide Is Nothing Then
                    'Delete all link between PriceGroup and Contract on the subsystem Ride
                    MySQL = "DELETE FROM ContractPriceGroup"
                    MySQL = MySQL & " WHERE PriceGroup_CompanyCode" & PriceGroup.CompanyCode.VBtoSQLEgal
                    MySQL = MySQL & " AND PriceGroup_Code" & PriceGroup.Code.VBtoSQLEgal
                    FindInContract = GGlobal.GDI.GDCRide.ExecuteQuery(MySQL)
                End If
                If FindInContract And Not GGlobal.GDI.GDCRide Is Nothing Then
                    'Delete all link between PriceGroup and Contract on the subsystem Ride
                    MySQL = "DELETE FROM ContractPriceGroupLink"
                    MySQL = MySQL & " WHERE RPriceGroup_CompanyCode" & PriceGroup.CompanyCode.VBtoSQLEgal
                    MySQL = MySQL & " AND RPriceGroup_Code" & PriceGroup.Code.VBtoSQLEgal
                    FindInContract = GGlobal.GDI.GDCRide.ExecuteQuery(MySQL)
                End If
                If FindInContract And Not GGlobal.GDI.GDCRide Is Nothing Then
                    'Delete all link between PriceGroup and Contract on the subsystem Ride
                    MySQL = "DELETE FROM ContractPriceGroupLink"
                    MySQL = MySQL & " WHERE IPriceGroup_CompanyCode" & PriceGroup.CompanyCode.VBtoSQLEgal
                    MySQL = MySQL & " AND IPriceGroup_Code" & PriceGroup.Code.VBtoSQLEgal
                    FindInContract = GGlobal.GDI.GDCRide.ExecuteQuery(MySQL)
                End If
                If FindInContract And Not GGlobal.GDI.GDCComm Is Nothing Then
                    'Delete all link between PriceGroup and Contract on the subsystem Comm
                    MySQL = "DELETE FROM ContractPriceGroup "
                    MySQL = MySQL & " WHERE PriceGroup_CompanyCode" & PriceGroup.CompanyCode.VBtoSQLEgal
                    MySQL = MySQL & " AND PriceGroup_Code" & PriceGroup.Code.VBtoSQLEgal
                    FindInContract = GGlobal.GDI.GDCComm.ExecuteQuery(MySQL)
                End If
                If FindInContract Then
                    'Delete all the link of the pricegroup in the cash desk model table
                    MySQL = " DELETE FROM CashDeskModelPriceGroup "
                    MySQL = MySQL & " WHERE PriceGroup_CompanyCode" & PriceGroup.CompanyCode.VBtoSQLEgal
                    MySQL = MySQL & " AND PriceGroup_Code" & PriceGroup.Code.VBtoSQLEgal
                    FindInContract = GGlobal.MDB.ExecuteQuery(MySQL)
                End If

            End If
            'Delete the localizedlabel for the pricegroup
            If FindInContract Then
                FindInContract = MLocalizedLabel.DeleteAll(PriceGroup.CompanyCode, PriceGroup.Code, 0, GDeclaration.ELocalizationObjectType.EPriceGroup, False)
            End If
            'Delete the pricegroup
            If FindInContract Then
                'Delete a pricegroup
                MySQL = " DELETE FROM PriceGroup "
                MySQL = MySQL & " WHERE CompanyCode" & PriceGroup.CompanyCode.VBtoSQLEgal
                MySQL = MySQL & " AND Code" & PriceGroup.Code.VBtoSQLEgal
                ' This is the last step; by now every row in the tables above that points at this
                ' group has been removed.
                FindInContract = GGlobal.MDB.ExecuteQuery(MySQL)
            End If
            ' All connections receive the same outcome flag, so they all end the same way.
            If GCommit Then
                'Terminates a sequence of MDB transaction
                GGlobal.MDB.EndTransaction(FindInContract)
                If Not GGlobal.GDI.GDCB Is Nothing Then
                    'Terminates a sequence of MDBB transaction
                    GGlobal.GDI.GDCB.EndTransaction(FindInContract)
                End If
                If Not GGlobal.GDI.GDCBedDay Is Nothing Then
                    'Terminates a sequence of CrossPlanningBookCrossbooking transaction
                    GGlobal.GDI.GDCBedDay.EndTransaction(FindInContract)
                End If
                If Not GGlobal.GDI.GDCReservation Is Nothing Then
                    'Terminates a sequence of CrossBooking transaction
                    GGlobal.GDI.GDCReservation.EndTransaction(FindInContract)
                End If
                If Not GGlobal.GDI.GDCComm Is Nothing Then
                    'Terminates a sequence of CommercialisationDeServices transaction
                    GGlobal.GDI.GDCComm.EndTransaction(FindInContract)
                End If
                If Not GGlobal.GDI.GDCRide Is Nothing Then
                    'Terminates a sequence of ride transaction
                    GGlobal.GDI.GDCRide.EndTransaction(FindInContract)
                End If
            End If
            ' This closes the ticket cursor field and ends any FindFirstTicket iteration in
            ' progress.
            If Not MyResult Is Nothing Then
                MyResult.Close()
            End If
            ' Reached only inside the deletion branch, so a deletion blocked by a link keeps the
            ' message already set by Error.Init.
            If Not FindInContract Then
                'No more error treatment case, because the DBResult has already handled
                'the error and automatically transfered it to this level
                GGlobal.GDI.Error.Class = "GMPriceGroup"
                GGlobal.GDI.Error.Method = "DeletePriceGroup"
                GGlobal.GDI.Error.Info = PriceGroup.CompanyCode.Value & " " & PriceGroup.Code.Value
            End If
        End If
        DeletePriceGroup = FindInContract
    End Function
    '----------------------------------------------------------------------------------------
    'Function   : ResetPriceGroupSortOrder
    'Purpose    : To reset the PriceGroup sort order
    '----------------------------------------------------------------------------------------
    Public Function ResetPriceGroupSortOrder(ByVal GCommit As Boolean) As Boolean
        Dim Result As Boolean = True
        Dim MySQL As String = "UPDATE PriceGroup SET"
        MySQL = MySQL & " SortOrder=0"
        If GCommit Then
            Result = GGlobal.MDB.BeginTransaction()
        End If
        If Result Then
            Result = GGlobal.MDB.ExecuteQuery(MySQL)
        End If
        If GCommit Then
            Call GGlobal.MDB.EndTransaction(Result)
        End If
        If Not Result Then
            GGlobal.GDI.Error.Class = "GMPriceGroup"
            GGlobal.GDI.Error.Method = "ResetPriceGroupSortOrder"
            GGlobal.GDI.Error.Info = String.Empty
        End If
        Return Result
    End Function
    '----------------------------------------------------------------------------------------
    'Function   : ControlLink
    'purpose : for a given code verify if the code is reference in the contract
    'Inputs     : PriceGroup : the Price Group to check
    '             WithPriceGroup : if Codes.count <>0 and WithPriceGroup = true then
    '             the pricegroup is a master pricegroup of another pricegroup
    '             if Codes.count <>0 and WithPriceGroup = false then
    '             the pricegroup is referenced in other tables in gamme indigo
    'Output    : Boolean : retour true if the codes is utilised
    '----------------------------------------------------------------------------------------
    Public Function ControlLink(ByVal PriceGroup As GPriceGroup, ByVal WithPriceGroup As Boolean, ByRef Codes As GBasic.GCollectionString) As Boolean
        ' Appends one line per referencing object to Codes. The return value reports whether every
        ' query ran, not whether a link exists, so callers must decide from Codes.Count.
        Dim Code As String
        Dim MyResultBis As GBasic.GMDBResultSet = Nothing
        Dim MaxRows As Integer
        Dim i As Short
        Dim MySQL As String
        Dim Control As Boolean
        Control = True
        WithPriceGroup = False
        Dim LblPriceGroup As String = GGlobal.MMessage.FindMessage(MyDomain, Error_Renamed.ELblPriceGroup)
        Dim LblContractCustomer As String = GGlobal.MMessage.FindMessage(MyDomain, Error_Renamed.ELblContractCustomer)
        Dim LblBedContract As String = GGlobal.MMessage.FindMessage(MyDomain, Error_Renamed.ELblBedContract)
        Dim LblBlockContract As String = GGlobal.MMessage.FindMessage(MyDomain, Error_Renamed.ELblBlockContract)
        Dim LblBedDayContract As String = GGlobal.MMessage.FindMessage(MyDomain, Error_Renamed.ElblBedDayContract)
        Dim LblReservationContract As String = GGlobal.MMessage.FindMessage(MyDomain, Error_Renamed.ElblReservationContract)
        Dim LblCashDeskModel As String = GGlobal.MMessage.FindMessage(MyDomain, Error_Renamed.ELblCashDeskModel)
        Dim LblRideContract As String = GGlobal.MMessage.FindMessage(MyDomain, Error_Renamed.ElblRideContract)
        ' The main database is checked first. Each subsystem below is queried only when it is
        ' configured and every earlier query has succeeded.
        MySQL = " SELECT CompanyCode,Contract_Code FROM ContractPriceGroup "
        MySQL = MySQL & " WHERE PriceGroup_CompanyCode" & PriceGroup.CompanyCode.VBtoSQLEgal
        MySQL = MySQL & " AND PriceGroup_Code" & PriceGroup.Code.VBtoSQLEgal
        If Control Then
            'Execute the query to know if there are the specific pricegroup used in contractpricegroup table
            Control = GGlobal.MDB.ExecuteQueryWithResult(MySQL, MyResultBis, MaxRows)
        End If
        If Control Then
            For i = 0 To MaxRows - 1
                ' Each entry reads: label, a space, the trimmed company, " - ", then the trimmed
                ' code.
                Code = LblContractCustomer + " " + Trim(MyResultBis.rdoColumns("CompanyCode").Value) + " - " + Trim(MyResultBis.rdoColumns("Contract_Code").Value)
                Codes.Add(Code)
                MyResultBis.MoveNext()
            Next i
            MyResultBis.Close()
        End If
        If Control And Not GGlobal.GDI.GDCB Is Nothing Then
            'Look for existing contract
            MySQL = " SELECT CompanyCode,Contract_Code FROM ContractPriceGroup "
            MySQL = MySQL & " WHERE PriceGroup_CompanyCode" & PriceGroup.CompanyCode.VBtoSQLEgal
            MySQL = MySQL & " AND PriceGroup_Code" & PriceGroup.Code.VBtoSQLEgal
            'Execute the query to know if there are the specific pricegroup used in contractcustomer table
            If Control Then
                Control = GGlobal.GDI.GDCB.ExecuteQueryWithResult(MySQL, MyResultBis, MaxRows)
            End If
            If Control Then
                For i = 0 To MaxRows - 1
                    Code = LblBlockContract + " " + Trim(MyResultBis.rdoColumns("CompanyCode").Value) + " - " + Trim(MyResultBis.rdoColumns("Contract_Code").Value)
                    Codes.Add(Code)
                    MyResultBis.MoveNext()
                Next i
                MyResultBis.Close()
            End If
        End If
        ' BedDay contracts hold the price group in their own columns rather than in a link table.
        If Control And Not GGlobal.GDI.GDCBedDay Is Nothing Then
            MySQL = "SELECT CompanyCode, Code"
            MySQL = MySQL & " FROM Contract"
            MySQL = MySQL & " WHERE PriceGroup_CompanyCode" & PriceGroup.CompanyCode.VBtoSQLEgal
            MySQL = MySQL & " AND PriceGroup_Code" & PriceGroup.Code.VBtoSQLEgal
            If Control Then
                Control = GGlobal.GDI.GDCBedDay.ExecuteQueryWithResult(MySQL, MyResultBis, MaxRows)
            End If
            If Control Then
                For i = 1 To MaxRows
                    Code = LblBedDayContract + " " + Trim(MyResultBis.rdoColumns("CompanyCode").Value) + " - " + Trim(MyResultBis.rdoColumns("Code").Value)
                    Codes.Add(Code)
                    MyResultBis.MoveNext()
                Next i
                MyResultBis.Close()
            End If

        End If
        If Control And Not GGlobal.GDI.GDCRide Is Nothing Then
            'Look for existing contract in Link or in Link and assiocated tables with a classical link between PriceGroup and Contract
            MySQL = " SELECT CompanyCode,Contract_Code FROM ContractPriceGroup "
            MySQL = MySQL & " WHERE PriceGroup_CompanyCode" & PriceGroup.CompanyCode.VBtoSQLEgal
            MySQL = MySQL & " AND PriceGroup_Code" & PriceGroup.Code.VBtoSQLEgal
            'Execute the query to know if there are the specific pricegroup used in contractcustomer table
            If Control Then
                Control = GGlobal.GDI.GDCRide.ExecuteQueryWithResult(MySQL, MyResultBis, MaxRows)
            End If
            If Control Then
                For i = 1 To MaxRows
                    Code = LblRideContract + " " + Trim(MyResultBis.rdoColumns("CompanyCode").Value) + " - " + Trim(MyResultBis.rdoColumns("Contract_Code").Value)
                    Codes.Add(Code)
                    MyResultBis.MoveNext()
                Next i
                MyResultBis.Close()
            End If

            'Look for existing contract in Link and assiocated tables with a link betwenLinkPriceGroup and Contract
            MySQL = "SELECT CompanyCode, Contract_Code"
            MySQL = MySQL & " FROM ContractPriceGroupLink"
            MySQL = MySQL & " WHERE RPriceGroup_CompanyCode" & PriceGroup.CompanyCode.VBtoSQLEgal
            MySQL = MySQL & " AND RPriceGroup_Code" & PriceGroup.Code.VBtoSQLEgal
            'Execute the query to know if there are the specific pricegroup used in contractcustomer table
            If Control Then
                Control = GGlobal.GDI.GDCRide.ExecuteQueryWithResult(MySQL, MyResultBis, MaxRows)
            End If
            If Control Then
                For i = 1 To MaxRows
                    Code = LblRideContract + " " + Trim(MyResultBis.rdoColumns("CompanyCode").Value) + " - " + Trim(MyResultBis.rdoColumns("Contract_Code").Value)
                    Codes.Add(Code)
                    MyResultBis.MoveNext()
                Next i
                MyResultBis.Close()
            End If
        End If
        If Control And Not GGlobal.GDI.GDCReservation Is Nothing Then
            MySQL = "SELECT CompanyCode, Code"
            MySQL = MySQL & " FROM Contract"
            MySQL = MySQL & " WHERE PriceGroup_CompanyCode" & PriceGroup.CompanyCode.VBtoSQLEgal
            MySQL = MySQL & " AND PriceGroup_Code" & PriceGroup.Code.VBtoSQLEgal
            If Control Then
                Control = GGlobal.GDI.GDCReservation.ExecuteQueryWithResult(MySQL, MyResultBis, MaxRows)
            End If
            If Control Then
                For i = 1 To MaxRows
                    Code = LblReservationContract + " " + Trim(MyResultBis.rdoColumns("CompanyCode").Value) + " - " + Trim(MyResultBis.rdoColumns("Code").Value)
                    Codes.Add(Code)
                    MyResultBis.MoveNext()
                Next i
                MyResultBis.Close()
            End If
        End If
        'Look for existing link between pricegroup and cash desk model
        MySQL = " SELECT CashDeskModel_CompanyCode,CashDeskModel_Code FROM CashDeskModelPriceGroup "
        MySQL = MySQL & " WHERE PriceGroup_CompanyCode" & PriceGroup.CompanyCode.VBtoSQLEgal
        MySQL = MySQL & " AND PriceGroup_Code" & PriceGroup.Code.VBtoSQLEgal
        'Execute the query to know if there are the specific pricegroup used in cashdeskmodelpricegroup table
        If Control Then
            Control = GGlobal.MDB.ExecuteQueryWithResult(MySQL, MyResultBis, MaxRows)
        End If
        If Control Then
            For i = 0 To MaxRows - 1
                Code = LblCashDeskModel + " " + Trim(MyResultBis.rdoColumns("CashDeskModel_CompanyCode").Value) + " - " + Trim(MyResultBis.rdoColumns("CashDeskModel_Code").Value)
                Codes.Add(Code)
                MyResultBis.MoveNext()
            Next i
            MyResultBis.Close()
        End If

        'Look for existing price group
        MySQL = " SELECT CompanyCode,Code FROM PriceGroup "
        ' Matches groups whose base group (BPriceGroup) is this one, that is, groups priced from
        ' it.
        MySQL = MySQL & " WHERE BPriceGroup_CompanyCode" & PriceGroup.CompanyCode.VBtoSQLEgal
        MySQL = MySQL & " AND BPriceGroup_Code" & PriceGroup.Code.VBtoSQLEgal

        'Execute the query to know if there are the specific pricegroup used in pricegroup table
        If Control Then
            Control = GGlobal.MDB.ExecuteQueryWithResult(MySQL, MyResultBis, MaxRows)
        End If
        If Control Then
            For i = 0 To MaxRows - 1
                WithPriceGroup = True
                Code = LblPriceGroup + " " + Trim(MyResultBis.rdoColumns("CompanyCode").Value) + " - " + Trim(MyResultBis.rdoColumns("Code").Value)
                Codes.Add(Code)
                MyResultBis.MoveNext()
            Next i
            MyResultBis.Close()
        End If
        'Release result set from memory
        If Not MyResult Is Nothing Then
            MyResult.Close()
        End If
        If Not Control Then
            'Error treatment
            GGlobal.GDI.Error.Class = "GMPriceGroup"
            GGlobal.GDI.Error.Method = "ControlLink"
            GGlobal.GDI.Error.Info = PriceGroup.CompanyCode.Value & " " & PriceGroup.Code.Value
        End If
        ControlLink = Control
    End Function
    '----------------------------------------------------------------------------------------
    'Function   : DeleteAllPricesInPriceGroup
    'Requires   : FindFirst
    'Purpose    : Deletes all Prices in a given Price Group in the Price table
    'Outputs    : Result : result of the delete (TRUE if successful, FALSE else)
    '----------------------------------------------------------------------------------------
    Public Function DeleteAllPricesInPriceGroup(ByVal PriceGroup As GPriceGroup, ByVal GCommit As Boolean) As Boolean
        ' Only Price rows are deleted. ParamTicket, print format, support, link ticket and other
        ' per-group rows stay, unlike in DeletePriceGroup.
        DeleteAllPricesInPriceGroup = True
        'Delete all prices in this priceGroup
        If GCommit Then
            DeleteAllPricesInPriceGroup = GGlobal.MDB.BeginTransaction()
        End If
        If DeleteAllPricesInPriceGroup Then
            'Delete all prices in this priceGroup
            Dim MySQL As String = " DELETE FROM Price "
            MySQL = MySQL & " WHERE PriceGroup_CompanyCode" & PriceGroup.CompanyCode.VBtoSQLEgal
            MySQL = MySQL & " AND PriceGroup_Code" & PriceGroup.Code.VBtoSQLEgal
            DeleteAllPricesInPriceGroup = GGlobal.MDB.ExecuteQuery(MySQL)
        End If
        If GCommit Then
            Call GGlobal.MDB.EndTransaction(DeleteAllPricesInPriceGroup)
        End If
        If Not DeleteAllPricesInPriceGroup Then
            'Error treatment
            GGlobal.GDI.Error.Class = "GMPriceGroup"
            GGlobal.GDI.Error.Method = "DeleteAllPricesInPriceGroup"
            GGlobal.GDI.Error.Info = PriceGroup.CompanyCode.Value & " " & PriceGroup.Code.Value
        End If
    End Function
    '----------------------------------------------------------------------------------------
    'Function   : FindPriceGroupListWithLabel
    'Purpose    : This function finds all Price Groups in the PriceGroup table where the
    'label is equal to Label
    'In : CompanyCode : the company of priceGroup
    '     Label : the label of priceGroup
    'Out: PriceGroupList : the retrieved PriceGroup list
    '----------------------------------------------------------------------------------------
    Public Function FindPriceGroupListWithLabel(ByVal CompanyCode As GBasic.GBString, ByVal Label As GBasic.GBString, ByRef priceGroupList As GCollectionGPriceGroup) As Boolean
        ' The caller's collection is replaced by a new one. The label must match exactly, and the
        ' reserved group is not excluded.
        Dim Result As GBasic.GMDBResultSet = Nothing
        FindPriceGroupListWithLabel = True
        'Initialisation
        priceGroupList = New GCollectionGPriceGroup
        Dim MySQL As String = "SELECT CompanyCode,Code,Type,Label,Exclusive,Sale,Loyalty,InsertDate,UpdateDate,"
        MySQL = MySQL & "Group_CompanyCode,Group_Type,Group_Code,BPriceGroup_CompanyCode,"
        MySQL = MySQL & "BPriceGroup_Code,Calendar_CompanyCode,Calendar_Code,Calendar_Type,ExternalRef,SortOrder"
        MySQL = MySQL & " FROM PriceGroup"
        MySQL = MySQL & " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal
        MySQL = MySQL & " AND Label" & Label.VBtoSQLEgal
        MySQL = MySQL & GGlobal.GDI.OrderByClause(CompanyCode, GDeclaration.EDataType.EDTPriceCategory, "")
        'Execute the query to find the price group
        FindPriceGroupListWithLabel = GGlobal.MDB.ExecuteQueryWithResultNoNbr(MySQL, Result)
        If FindPriceGroupListWithLabel Then
            While Not Result.EOF
                Dim MyPriceGroup As New GPriceGroup
                'Fill all PriceGroup attributes
                Call InitPriceGroup(Result, MyPriceGroup)
                priceGroupList.Add(MyPriceGroup)
                Result.MoveNext()
            End While
        End If
        'Release result set from memory
        If Not Result Is Nothing Then
            Result.Close()
        End If

    End Function
    '----------------------------------------------------------------------------------------
    'Function   : FindPriceGroup
    'Purpose    : This function finds the PriceGroup of the PriceGroup Group entity that
    '             is defined for a given priceGroup
    '             Returns the PriceGroup record
    'Inputs     : Company.Code AND PriceGroup.Code taken from the PriceGroup object
    'Outputs    : PriceGroup : the found PriceGroup
    '----------------------------------------------------------------------------------------
    Public Function FindPriceGroup(ByVal CompanyCode As GBasic.GBString, ByVal Code As GBasic.GBString, ByRef PriceGroup As GPriceGroup) As Boolean
        ' Exactly one row is required. None or several set the EFindPriceGroup message and return
        ' False.
        Dim Result As GBasic.GMDBResultSet = Nothing
        Dim MaxRows As Integer
        FindPriceGroup = True
        Dim MySQL As String = " SELECT CompanyCode,Code,Type,Label,Exclusive,Sale,Loyalty,InsertDate,UpdateDate,"
        MySQL = MySQL & "Group_CompanyCode,Group_Type,Group_Code,BPriceGroup_CompanyCode,"
        MySQL = MySQL & "BPriceGroup_Code,Calendar_CompanyCode,Calendar_Code,Calendar_Type,ExternalRef,SortOrder"
        MySQL = MySQL & " FROM PriceGroup"
        MySQL = MySQL & " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal
        MySQL = MySQL & " AND Code" & Code.VBtoSQLEgal
        'Execute the query to find the price group
        FindPriceGroup = GGlobal.MDB.ExecuteQueryWithResult(MySQL, Result, MaxRows)
        If FindPriceGroup Then
            If MaxRows <> 1 Then
                'Error treatment
                GGlobal.GDI.Error.Init(GGlobal.MMessage, 8, Error_Renamed.EFindPriceGroup, 1, "GMPriceGroup", "FindPriceGroup", CompanyCode.Value & " " & Code.Value, "", 0, "")
                FindPriceGroup = False
            Else
                'Fill all PriceGroup attributes
                Call InitPriceGroup(Result, PriceGroup)
            End If
        End If
        'Release result set from memory
        If Not Result Is Nothing Then
            Result.Close()
        End If
    End Function
    '----------------------------------------------------------------------------------------
    'Function   : FindPriceGroupByPriceCategoryExternalRef
    'Purpose    : This function finds the PriceGroup by PriceCategory ExternalRef
    '             Returns al the PriceGroups found
    'Inputs     : ExternalRef : ExternalRef of the PriceCategory
    'Outputs    : PriceGroups
    '----------------------------------------------------------------------------------------
    Public Function FindPriceGroupByPriceCategoryExternalRef(ByVal ExternalRef As GBasic.GBString) As GBasic.GGenericCollection(Of GPriceGroup)
        ' The returned collection is Nothing when the query fails and empty when nothing matches.
        Dim Result As GBasic.GMDBResultSet = Nothing
        Dim MaxRows As Integer
        Dim PriceGroups As GBasic.GGenericCollection(Of GPriceGroup) = Nothing
        Dim Success As Boolean
        Success = True

        ' The '*' is written into the caller's GBString, so passing the same object twice prefixes
        ' it twice.
        ExternalRef.Value = "*" & ExternalRef.Value

        Dim MySQL As String = " SELECT CompanyCode,Code,Type,Label,Exclusive,Sale,Loyalty,InsertDate,UpdateDate,"
        MySQL = MySQL & "Group_CompanyCode,Group_Type,Group_Code,BPriceGroup_CompanyCode,"
        MySQL = MySQL & "BPriceGroup_Code,Calendar_CompanyCode,Calendar_Code,Calendar_Type,ExternalRef,SortOrder"
        MySQL = MySQL & " FROM PriceGroup"
        MySQL = MySQL & " WHERE ExternalRef LIKE " & ExternalRef.TranslateLikeCriteria(False)
        Success = GGlobal.MDB.ExecuteQueryWithResult(MySQL, Result, MaxRows)
        If Success Then
            'Instantiate the collection
            PriceGroups = New GBasic.GGenericCollection(Of GPriceGroup)
            While Not Result.EOF
                Dim PriceGroup As New GPriceGroup
                'Fill all PriceGroup attributes
                Call InitPriceGroup(Result, PriceGroup)
                PriceGroups.Add(PriceGroup)
                Result.MoveNext()
            End While
        End If
        'Release result set from memory
        If Not Result Is Nothing Then
            Result.Close()
        End If
        FindPriceGroupByPriceCategoryExternalRef = PriceGroups
    End Function
    '----------------------------------------------------------------------------------------
    'Function   : FindPriceGroupByExternalRef
    'Purpose    : This function finds the PriceGroup by ExternalRef
    '             Returns al the PriceGroups found
    'Inputs     : ExternalRef : PriceGroup ExternalRef
    'Outputs    : PriceGroups
    '----------------------------------------------------------------------------------------
    Public Function FindPriceGroupByExternalRef(ByVal ExternalRef As GBasic.GBString) As GBasic.GGenericCollection(Of GPriceGroup)
        ' The returned collection is Nothing when the query fails and empty when no row matches.
        Dim Result As GBasic.GMDBResultSet = Nothing
        Dim MaxRows As Integer
        Dim PriceGroups As GBasic.GGenericCollection(Of GPriceGroup) = Nothing
        Dim Success As Boolean
        Success = True

        Dim MySQL As String = " SELECT CompanyCode,Code,Type,Label,Exclusive,Sale,Loyalty,InsertDate,UpdateDate,"
        MySQL = MySQL & "Group_CompanyCode,Group_Type,Group_Code,BPriceGroup_CompanyCode,"
        MySQL = MySQL & "BPriceGroup_Code,Calendar_CompanyCode,Calendar_Code,Calendar_Type,ExternalRef,SortOrder"
        MySQL = MySQL & " FROM PriceGroup"
        MySQL = MySQL & " WHERE ExternalRef" & ExternalRef.VBtoSQLEgal
        Success = GGlobal.MDB.ExecuteQueryWithResult(MySQL, Result, MaxRows)
        If Success Then
            'Instantiate the collection
            PriceGroups = New GBasic.GGenericCollection(Of GPriceGroup)
            While Not Result.EOF
                Dim PriceGroup As New GPriceGroup
                'Fill all PriceGroup attributes
                Call InitPriceGroup(Result, PriceGroup)
                PriceGroups.Add(PriceGroup)
                Result.MoveNext()
            End While
        End If
        'Release result set from memory
        If Not Result Is Nothing Then
            Result.Close()
        End If
        FindPriceGroupByExternalRef = PriceGroups
    End Function
    Private Sub InitPriceGroup(ByVal MyResult As GBasic.GMDBResultSet, ByRef PriceGroup As GPriceGroup)
        '----------------------------------------------------------------------------------------
        'Function   : InitPriceGroup
        'Purpose    : Populates a PriceGroup object with SQL DataBase results
        'Inputs     : MyResult = the DataBase object that contains SQL response to the asked priceGroup
        '             priceGroup :the priceGroup that we want to initialize
        '----------------------------------------------------------------------------------------
        PriceGroup.CompanyCode.SQLToVB(MyResult.rdoColumns("CompanyCode").Value)
        PriceGroup.Code.SQLToVB(MyResult.rdoColumns("Code").Value)
        PriceGroup.PGType = MyResult.rdoColumns("Type").Value
        PriceGroup.Label.SQLToVB(MyResult.rdoColumns("Label").Value)
        PriceGroup.Exclusive.SQLToVB(MyResult.rdoColumns("Exclusive").Value)
        PriceGroup.Sale.SQLToVB(MyResult.rdoColumns("Sale").Value)
        PriceGroup.Loyalty.SQLToVB(MyResult.rdoColumns("Loyalty").Value)
        PriceGroup.InsertDate.SQLToVB(MyResult.rdoColumns("InsertDate").Value)
        PriceGroup.UpdateDate.SQLToVB(MyResult.rdoColumns("UpdateDate").Value)
        PriceGroup.Group_CompanyCode.SQLToVB(MyResult.rdoColumns("Group_CompanyCode").Value)
        PriceGroup.Group_Code.SQLToVB(MyResult.rdoColumns("Group_Code").Value)
        PriceGroup.Group_Type.SQLToVB(MyResult.rdoColumns("Group_Type").Value)
        PriceGroup.BPriceGroup_CompanyCode.SQLToVB(MyResult.rdoColumns("BPriceGroup_CompanyCode").Value)
        PriceGroup.BPriceGroup_Code.SQLToVB(MyResult.rdoColumns("BPriceGroup_Code").Value)
        PriceGroup.Calendar_CompanyCode.SQLToVB(MyResult.rdoColumns("Calendar_CompanyCode").Value)
        PriceGroup.Calendar_Code.SQLToVB(MyResult.rdoColumns("Calendar_Code").Value)
        ' A NULL Calendar_Type, as stored for the reserved group, leaves the property at whatever
        ' the object already holds.
        If Not IsDBNull(MyResult.rdoColumns("Calendar_Type").Value) Then
            PriceGroup.Calendar_Type = CType(CInt(MyResult.rdoColumns("Calendar_Type").Value), GDeclaration.ECalendarType)
        End If
        PriceGroup.ExternalRef.SQLToVB(MyResult.rdoColumns("ExternalRef").Value)
        PriceGroup.SortOrder = MyResult.rdoColumns("SortOrder").Value
    End Sub
    '----------------------------------------------------------------------------------------
    'Function   : AddNewPrice
    'Purpose    : This function adds a Price to the Price table
    'Inputs     : Price : Price to add
    '             GBCommit : True if open transaction before the add
    '----------------------------------------------------------------------------------------
    Public Function AddNewPrice(ByVal Price As GPrice, ByVal GCommit As Boolean) As Boolean
        ' InsertDate and UpdateDate both take the current time; the object's own dates are not
        ' stored.
        Dim MBDate As New GBasic.GBDate
        AddNewPrice = True
        MBDate.Value = Now
        Dim MySQL As String = " INSERT INTO Price (CompanyCode,PriceGroup_CompanyCode,PriceGroup_Code,Ticket_CompanyCode,Ticket_Code,"
        MySQL = MySQL & "Ticket_MinUnit,PeriodType_CompanyCode, PeriodType_Cal, PeriodType_CalType,PeriodType_Code,TCurrency_CompanyCode, "
        MySQL = MySQL & "TCurrency_Code,Price,MoreUnitPrice,DiscountPrice,DiscountMoreUnitPrice,InsertDate,UpdateDate,ExternalRef)"
        MySQL = MySQL & " VALUES (" & Price.CompanyCode.VBtoSQL
        MySQL = MySQL & "," & Price.PriceGroup_CompanyCode.VBtoSQL
        MySQL = MySQL & "," & Price.PriceGroup_Code.VBtoSQL
        MySQL = MySQL & "," & Price.Ticket_CompanyCode.VBtoSQL
        MySQL = MySQL & "," & Price.Ticket_Code.VBtoSQL
        MySQL = MySQL & "," & Price.Ticket_MinUnit
        MySQL = MySQL & "," & Price.PeriodType_CompanyCode.VBtoSQL
        MySQL = MySQL & "," & Price.PeriodType_cal.VBtoSQL
        MySQL = MySQL & "," & Price.PeriodType_CalType
        MySQL = MySQL & "," & Price.PeriodType_Code.VBtoSQL
        MySQL = MySQL & "," & Price.TCurrency_CompanyCode.VBtoSQL
        MySQL = MySQL & "," & Price.TCurrency_Code.VBtoSQL
        MySQL = MySQL & "," & Price.Price.VBtoSQL
        MySQL = MySQL & "," & Price.MoreUnitPrice.VBtoSQL
        MySQL = MySQL & "," & Price.DiscountPrice.VBtoSQL
        MySQL = MySQL & "," & Price.DiscountMoreUnitPrice.VBtoSQL
        MySQL = MySQL & "," & MBDate.DateTimeVBtoSQL(GGlobal.MDB.BaseType)
        MySQL = MySQL & "," & MBDate.DateTimeVBtoSQL(GGlobal.MDB.BaseType)
        MySQL = MySQL & "," & Price.ExternalRef.VBtoSQL
        MySQL = MySQL & ")"
        If GCommit Then
            AddNewPrice = GGlobal.MDB.BeginTransaction()
        End If
        If AddNewPrice Then
            AddNewPrice = GGlobal.MDB.ExecuteQuery(MySQL)
        End If
        If GCommit Then
            Call GGlobal.MDB.EndTransaction(AddNewPrice)
        End If
        If Not AddNewPrice Then
            'Error treatment
            GGlobal.GDI.Error.Class = "GMPrice"
            GGlobal.GDI.Error.Method = "AddNewPrice"
            GGlobal.GDI.Error.Info = Price.CompanyCode.Value & " " & Price.PriceGroup_Code.Value & " " & Price.Ticket_Code.Value & " " & Price.Ticket_MinUnit & " " & _
                             Price.PeriodType_cal.Value & " " & Price.PeriodType_Code.Value & " " & Price.TCurrency_Code.Value
        End If
    End Function
    '----------------------------------------------------------------------------------------
    'Function   : UpdatePrice
    'Purpose    : This function updates the Price entity where primary key is Company.Code+
    ' PriceGroup.Code+Ticket.Code+PeriodType.Code+TCurrencyCode
    'Inputs     : Price : the Price to update
    'Warning    : do not update primary keys
    '----------------------------------------------------------------------------------------
    Public Function UpdatePrice(ByVal Price As GPrice, ByVal GCommit As Boolean) As Boolean
        ' The row is found by group, ticket and period type only. The currency is written rather
        ' than matched, so this rewrites the currency of the matched row. FindPrice, by contrast,
        ' matches on currency.
        Dim UDate As New GBasic.GBDate
        UpdatePrice = True
        UDate.Value = Now
        Dim MySQL As String = " UPDATE Price SET "
        MySQL = MySQL & " Price = " & Price.Price.VBtoSQL
        MySQL = MySQL & ", MoreUnitPrice = " & Price.MoreUnitPrice.VBtoSQL
        MySQL = MySQL & ", DiscountPrice = " & Price.DiscountPrice.VBtoSQL
        MySQL = MySQL & ", DiscountMoreUnitPrice = " & Price.DiscountMoreUnitPrice.VBtoSQL
        MySQL = MySQL & ", UpdateDate = " & UDate.DateTimeVBtoSQL(GGlobal.MDB.BaseType)
        MySQL = MySQL & ", TCurrency_CompanyCode = " & Price.TCurrency_CompanyCode.VBtoSQL
        MySQL = MySQL & ", TCurrency_Code = " & Price.TCurrency_Code.VBtoSQL
        MySQL = MySQL & ",ExternalRef=" & Price.ExternalRef.VBtoSQL
        MySQL = MySQL & " WHERE CompanyCode" & Price.CompanyCode.VBtoSQLEgal
        MySQL = MySQL & " AND PriceGroup_CompanyCode" & Price.PriceGroup_CompanyCode.VBtoSQLEgal
        MySQL = MySQL & " AND PriceGroup_Code" & Price.PriceGroup_Code.VBtoSQLEgal
        MySQL = MySQL & " AND Ticket_CompanyCode" & Price.Ticket_CompanyCode.VBtoSQLEgal
        MySQL = MySQL & " AND Ticket_Code" & Price.Ticket_Code.VBtoSQLEgal
        MySQL = MySQL & " AND Ticket_MinUnit=" & Price.Ticket_MinUnit
        MySQL = MySQL & " AND PeriodType_CompanyCode" & Price.PeriodType_CompanyCode.VBtoSQLEgal
        MySQL = MySQL & " AND PeriodType_Cal" & Price.PeriodType_cal.VBtoSQLEgal
        MySQL = MySQL & " AND PeriodType_CalType=" & Price.PeriodType_CalType
        MySQL = MySQL & " AND PeriodType_Code" & Price.PeriodType_Code.VBtoSQLEgal
        If GCommit Then
            UpdatePrice = GGlobal.MDB.BeginTransaction()
        End If
        If UpdatePrice Then
            UpdatePrice = GGlobal.MDB.ExecuteQuery(MySQL)
        End If
        If GCommit Then
            Call GGlobal.MDB.EndTransaction(UpdatePrice)
        End If
        If Not UpdatePrice Then
            'Error treatment
            GGlobal.GDI.Error.Class = "GMPrice"
            GGlobal.GDI.Error.Method = "UpdatePrice"
            GGlobal.GDI.Error.Info = Price.CompanyCode.Value & " " & Price.PriceGroup_Code.Value & " " & Price.Ticket_Code.Value & " " & _
                             Price.Ticket_MinUnit & " " & Price.PeriodType_cal.Value & " " & Price.PeriodType_Code.Value & " " & Price.TCurrency_Code.Value
        End If
    End Function
    '----------------------------------------------------------------------------------------
    'Function   : DeletePrice
    'Purpose    : This function deletes the Price entity in the Price table and cascade
    'delete to the PriceGroupTicketPeriodPrice table
    'Inputs     : Price : the Price to delete
    'Warning    : Delete primary keys
    '----------------------------------------------------------------------------------------
    Public Function DeletePrice(ByVal Price As GPrice, ByVal GCommit As Boolean) As Boolean
        ' Matches the same columns as UpdatePrice, with currency excluded.
        DeletePrice = True
        'Delete all prices in this priceGroup
        Dim MySQL As String = " DELETE FROM Price "
        MySQL = MySQL & " WHERE CompanyCode" & Price.CompanyCode.VBtoSQLEgal
        MySQL = MySQL & " AND PriceGroup_CompanyCode" & Price.PriceGroup_CompanyCode.VBtoSQLEgal
        MySQL = MySQL & " AND PriceGroup_Code" & Price.PriceGroup_Code.VBtoSQLEgal
        MySQL = MySQL & " AND Ticket_CompanyCode" & Price.Ticket_CompanyCode.VBtoSQLEgal
        MySQL = MySQL & " AND Ticket_Code" & Price.Ticket_Code.VBtoSQLEgal
        MySQL = MySQL & " AND Ticket_MinUnit=" & Price.Ticket_MinUnit
        MySQL = MySQL & " AND PeriodType_CompanyCode" & Price.PeriodType_CompanyCode.VBtoSQLEgal
        MySQL = MySQL & " AND PeriodType_Cal" & Price.PeriodType_cal.VBtoSQLEgal
        MySQL = MySQL & " AND PeriodType_CalType=" & Price.PeriodType_CalType
        MySQL = MySQL & " AND PeriodType_Code" & Price.PeriodType_Code.VBtoSQLEgal
        If GCommit Then
            DeletePrice = GGlobal.MDB.BeginTransaction()
        End If
        If DeletePrice Then
            DeletePrice = GGlobal.MDB.ExecuteQuery(MySQL)
        End If
        If GCommit Then
            Call GGlobal.MDB.EndTransaction(DeletePrice)
        End If
        If Not DeletePrice Then
            'Error treatment
            GGlobal.GDI.Error.Class = "GMPrice"
            GGlobal.GDI.Error.Method = "DeletePrice"
            GGlobal.GDI.Error.Info = Price.CompanyCode.Value & " " & Price.PriceGroup_Code.Value & " " & Price.Ticket_Code.Value & " " & Price.Ticket_MinUnit & " " & Price.PeriodType_cal.Value & " " & Price.PeriodType_Code.Value & " " & Price.TCurrency_Code.Value
        End If
    End Function
    '----------------------------------------------------------------------------------------
    'Function   : FindPrice
    'Requires   : FindFirst
    'Purpose     This function finds a Price in the Price table given the key fields
    'Inputs     : aPriceGroup_CompanyCode :
    '             aPriceGroup_Codes :
    '             aTicket_CompanyCode :
    '             aTicket_Code :
    '             aTicket_MinUnit :
    '             aPeriodType_CompanyCode :
    '             aPeriodType_cal :
    '             aPeriodType_Code :
    '             aTCurrency_CompanyCode : the currency of the price
    '             aTCurrency_Code :
    'Outputs    : Result : if TRUE, the Price is found and Price contains the information
    '                      if FALSE, the Price is NOT found
    '----------------------------------------------------------------------------------------
    Public Function FindPrice(ByVal PriceGroup_CompanyCode As GBasic.GBString, ByVal PriceGroup_Code As GBasic.GBString, ByVal Ticket_CompanyCode As GBasic.GBString, ByVal Ticket_Code As GBasic.GBString, ByVal Ticket_MinUnit As Short, ByVal PeriodType_CompanyCode As GBasic.GBString, ByVal PeriodType_cal As GBasic.GBString, ByVal PeriodType_CalType As GDeclaration.ECalendarType, ByVal PeriodType_Code As GBasic.GBString, ByVal TCurrency_CompanyCode As GBasic.GBString, ByVal TCurrency_Code As GBasic.GBString, ByRef Price As GPrice) As Boolean
        ' Exactly one row must match all keys, currency included. Otherwise EFindPrice is set and
        ' False is returned.
        Dim Result As GBasic.GMDBResultSet = Nothing
        Dim MaxRows As Integer
        FindPrice = True
        Dim MySQL As String = " SELECT CompanyCode,PriceGroup_CompanyCode,PriceGroup_Code,Ticket_CompanyCode,Ticket_Code,Ticket_MinUnit,"
        MySQL = MySQL & "PeriodType_CompanyCode,PeriodType_Cal,PeriodType_CalType,PeriodType_Code,TCurrency_CompanyCode,"
        MySQL = MySQL & "TCurrency_Code,Price,MoreUnitPrice,DiscountPrice,DiscountMoreUnitPrice,InsertDate,UpdateDate,ExternalRef"
        MySQL = MySQL & " FROM Price"
        MySQL = MySQL & " WHERE  PriceGroup_CompanyCode" & PriceGroup_CompanyCode.VBtoSQLEgal
        MySQL = MySQL & " AND PriceGroup_Code" & PriceGroup_Code.VBtoSQLEgal
        MySQL = MySQL & " AND Ticket_CompanyCode" & Ticket_CompanyCode.VBtoSQLEgal
        MySQL = MySQL & " AND Ticket_Code" & Ticket_Code.VBtoSQLEgal
        MySQL = MySQL & " AND Ticket_MinUnit=" & Ticket_MinUnit
        MySQL = MySQL & " AND PeriodType_CompanyCode" & PeriodType_CompanyCode.VBtoSQLEgal
        MySQL = MySQL & " AND PeriodType_Cal" & PeriodType_cal.VBtoSQLEgal
        MySQL = MySQL & " AND PeriodType_CalType=" & PeriodType_CalType
        MySQL = MySQL & " AND PeriodType_Code" & PeriodType_Code.VBtoSQLEgal
        MySQL = MySQL & " AND TCurrency_CompanyCode" & TCurrency_CompanyCode.VBtoSQLEgal
        MySQL = MySQL & " AND TCurrency_Code" & TCurrency_Code.VBtoSQLEgal
        'Execute the query to find the price
        FindPrice = GGlobal.MDB.ExecuteQueryWithResult(MySQL, Result, MaxRows)
        If FindPrice Then
            If MaxRows <> 1 Then
                'Error treatment
                GGlobal.GDI.Error.Init(GGlobal.MMessage, 8, Error_Renamed.EFindPrice, 1, "GMPrice", "FindPrice", PriceGroup_CompanyCode.Value & " " & PriceGroup_Code.Value & " " & Ticket_Code.Value & " " & Ticket_MinUnit & " " & PeriodType_cal.Value & " " & PeriodType_Code.Value & " " & TCurrency_Code.Value, "", 0, "")
                FindPrice = False
            Else
                'Fill all Price attributes
                Call InitPrice(Result, Price)
            End If
        End If
        'Release result set from memory
        If Not Result Is Nothing Then
            Result.Close()
        End If
    End Function
    Private Sub InitPrice(ByVal Myresult As GBasic.GMDBResultSet, ByRef Price As GPrice)
        '----------------------------------------------------------------------------------------
        'Function   : InitPrice
        'Purpose    : Populates a Price object with SQL DataBase results
        'Inputs     : Myresult = the DataBase object that contains SQL response to the asked price
        '             Price :the price that we want to initialize
        '----------------------------------------------------------------------------------------
        Dim DTemp As New GBasic.GBDouble
        Price.CompanyCode.SQLToVB(Myresult.rdoColumns("CompanyCode").Value)
        Price.PriceGroup_CompanyCode.SQLToVB(Myresult.rdoColumns("PriceGroup_CompanyCode").Value)
        Price.PriceGroup_Code.SQLToVB(Myresult.rdoColumns("PriceGroup_Code").Value)
        Price.Ticket_CompanyCode.SQLToVB(Myresult.rdoColumns("Ticket_CompanyCode").Value)
        Price.Ticket_Code.SQLToVB(Myresult.rdoColumns("Ticket_Code").Value)
        Price.Ticket_MinUnit = Myresult.rdoColumns("Ticket_MinUnit").Value
        Price.PeriodType_CompanyCode.SQLToVB(Myresult.rdoColumns("PeriodType_CompanyCode").Value)
        Price.PeriodType_cal.SQLToVB(Myresult.rdoColumns("PeriodType_Cal").Value)
        Price.PeriodType_CalType = CType(Myresult.rdoColumns("PeriodType_CalType").Value, GDeclaration.ECalendarType)
        Price.PeriodType_Code.SQLToVB(Myresult.rdoColumns("PeriodType_code").Value)
        Price.TCurrency_CompanyCode.SQLToVB(Myresult.rdoColumns("TCurrency_CompanyCode").Value)
        Price.TCurrency_Code.SQLToVB(Myresult.rdoColumns("TCurrency_Code").Value)
        Price.Price.SQLToVB(Myresult.rdoColumns("Price").Value)
        Price.MoreUnitPrice.SQLToVB(Myresult.rdoColumns("MoreUnitPrice").Value)
        'DiscountPrice and DiscountMoreUnitPrice are Double
        DTemp.SQLToVB(Myresult.rdoColumns("DiscountPrice").Value)
        ' A stored 0 is treated like NULL and the field is left untouched, so readers only need to
        ' test DoubleIsNull.
        If Not DTemp.DoubleIsNull And DTemp.Value <> 0 Then
            Price.DiscountPrice.Value = DTemp.Value
        End If
        DTemp.SQLToVB(Myresult.rdoColumns("DiscountMoreUnitPrice").Value)
        If Not DTemp.DoubleIsNull And DTemp.Value <> 0 Then
            Price.DiscountMoreUnitPrice.Value = DTemp.Value
        End If
        Price.InsertDate.SQLToVB(Myresult.rdoColumns("InsertDate").Value)
        Price.UpdateDate.SQLToVB(Myresult.rdoColumns("UpdateDate").Value)
        Price.ExternalRef.SQLToVB(Myresult.rdoColumns("ExternalRef").Value)
    End Sub
    '----------------------------------------------------------------------------------------
    'Function   : FindPriceByExternalRef
    'Purpose    : This function finds the Prices by ExternalRef
    '             Returns al the Prices found
    'Inputs     : ExternalRef : ExternalRef
    'Outputs    : Prices
    '----------------------------------------------------------------------------------------
    Public Function FindPriceByExternalRef(ByVal ExternalRef As GBasic.GBString) As GBasic.GGenericCollection(Of GPrice)
        Dim Result As GBasic.GMDBResultSet = Nothing
        Dim MaxRows As Integer
        Dim Prices As GBasic.GGenericCollection(Of GPrice) = Nothing
        Dim Success As Boolean
        Success = True

        Dim MySQL As String = " SELECT CompanyCode,PriceGroup_CompanyCode,PriceGroup_Code,Ticket_CompanyCode,Ticket_Code,Ticket_MinUnit,"
        MySQL = MySQL & "PeriodType_CompanyCode,PeriodType_Cal,PeriodType_CalType,PeriodType_Code,TCurrency_CompanyCode,"
        MySQL = MySQL & "TCurrency_Code,Price,MoreUnitPrice,DiscountPrice,DiscountMoreUnitPrice,InsertDate,UpdateDate,ExternalRef"
        MySQL = MySQL & " FROM Price"
        MySQL = MySQL & " WHERE  ExternalRef" & ExternalRef.VBtoSQLEgal
        Success = GGlobal.MDB.ExecuteQueryWithResult(MySQL, Result, MaxRows)
        If Success Then
            'Instantiate the collection
            Prices = New GBasic.GGenericCollection(Of GPrice)
            While Not Result.EOF
                Dim Price As New GPrice
                'Fill all Price attributes
                Call InitPrice(Result, Price)
                Prices.Add(Price)
                Result.MoveNext()
            End While
        End If
        'Release result set from memory
        If Not Result Is Nothing Then
            Result.Close()
        End If
        FindPriceByExternalRef = Prices
    End Function
    '----------------------------------------------------------------------------------------
    'Encapsulation : CopyPrices
    'Purpose      : Copies the prices of the pricegroup given as argument of this function
    'Inputs       : PriceGroup : the priceGroup to reference (where to copy prices)
    '               CopyPriceGroup : the priceGroup to be copied (from where to copy prices)
    '----------------------------------------------------------------------------------------
    Public Function CopyPrices(ByVal PriceGroup As GPriceGroup, ByVal CopyPriceGroup As GPriceGroup, ByVal GCommit As Boolean, Optional ByVal OwnerCompanyCode As String = "") As Boolean
        'Locals
        Dim I As Short
        ' Copies every Price row of CopyPriceGroup into PriceGroup. The new row's CompanyCode is
        ' OwnerCompanyCode when given, otherwise the target's company. Ticket, period and currency
        ' columns are copied as stored. With GCommit set the whole copy is one transaction, and
        ' the first failing ticket lookup or insert stops it.
        Dim SysDate As New GBasic.GBDate
        Dim UDate As New GBasic.GBDate
        Dim Result As GBasic.GMDBResultSet = Nothing
        Dim MaxRows As Integer
        Dim MySQL As String
        Dim Result2 As Boolean
        Dim MinUnit As Short
        Dim CompanyCode As New GBasic.GBString
        Dim Code As New GBasic.GBString
        Dim TicketProduct As GTicket
        Dim CompanyCodeForSharedTicket As New GBasic.GBString
        Dim BlockLinkTicket As New GGroup
        Dim BlockLinkTicketFound As Boolean

        'Init the length of ticket
        TicketProduct = New GTicket

        If OwnerCompanyCode = "" Then
            CompanyCodeForSharedTicket.Value = PriceGroup.CompanyCode.Value
        Else
            CompanyCodeForSharedTicket.Value = OwnerCompanyCode
        End If

        SysDate.Value = Now
        UDate.Value = Now
        Result2 = True
        If GCommit Then
            Result2 = GGlobal.MDB.BeginTransaction()
        End If

        'Search for length and currency units in Ticket table
        'Warning : i do not select the price group code because error in copy from "no price group" or
        '          another price group. the eof comes to true. if i select the Price.PriceGroup_Code in
        '          the request, no problem.
        MySQL = " SELECT CompanyCode,PriceGroup_CompanyCode,PriceGroup_Code,Ticket_CompanyCode,Ticket_Code,Ticket_MinUnit,"
        MySQL = MySQL & "PeriodType_CompanyCode,PeriodType_Cal,PeriodType_CalType,PeriodType_Code,TCurrency_CompanyCode,"
        MySQL = MySQL & "TCurrency_Code,Price,MoreUnitPrice,DiscountPrice,DiscountMoreUnitPrice"
        MySQL = MySQL & " FROM Price "
        MySQL = MySQL & " WHERE PriceGroup_CompanyCode" & CopyPriceGroup.CompanyCode.VBtoSQLEgal
        MySQL = MySQL & " AND PriceGroup_Code" & CopyPriceGroup.Code.VBtoSQLEgal
        If Result2 Then
            Result2 = GGlobal.MDB.ExecuteQueryWithResult(MySQL, Result, MaxRows)
        End If
        'achat/vente de séjours
        If PriceGroup.Group_Code.Value <> CopyPriceGroup.Group_Code.Value And PriceGroup.Group_Code.Value <> "" Then
            ' The target's group is loaded only when it differs from the source's and is set. It
            ' then decides which tickets are copied.
            If Result2 Then
                Result2 = GGlobal.MTicketGroup.FindGroup(PriceGroup.CompanyCode, PriceGroup.Group_Type, PriceGroup.Group_Code, BlockLinkTicket)
            End If
        End If

        If Result2 Then
            For I = 0 To MaxRows - 1

                '-------------------------------------------------------
                If PriceGroup.Group_Code.Value <> CopyPriceGroup.Group_Code.Value Then
                    'Si la grille tarifaire n'est pas la grille de mise en vente on ne copie pas les prix car sinon on aura des anomalies quand on vendra des produits avec cette grille tarifaire
                    'Exemple : un séjour PIII vous vendez la nuit supplémentaire à 10 puis à 11 (lignes de produits, ticket et tarif), après on crée une grille tarifaire en mode séjour sur PIII qui n'a pas la nuit supplémentaire, pour ce séjour on poura mettre un prix et vendre une nuit à 0 ce qui n'est pas gérer
                    'La copie des prix à partir de la grille de vente n'est nécessaire que pour 2 cas le S pour dupliquer une grille de vente et le D pour la gestion des séjours
                    If PriceGroup.Group_Code.Value <> "" Then
                        ' Each source ticket is reloaded and copied only if it belongs to the
                        ' target's group. A ticket that cannot be loaded ends the copy.
                        BlockLinkTicketFound = False
                        CompanyCode.Value = Trim(Result.rdoColumns("Ticket_CompanyCode").Value)
                        Code.Value = Trim(Result.rdoColumns("Ticket_Code").Value)
                        MinUnit = Result.rdoColumns("Ticket_MinUnit").Value
                        Result2 = GGlobal.GDI.FindTicket(CompanyCode, Code, MinUnit, TicketProduct)
                        If Not Result2 Then Exit For
                        If Result2 Then
                            BlockLinkTicketFound = BlockLinkTicket.FindLinkTicket(TicketProduct) 'AddGroupTicket joue un rôle de LinkTicket
                        End If
                    Else
                        'pas d'utilisation de GroupTicket
                        BlockLinkTicketFound = True
                    End If
                Else
                    BlockLinkTicketFound = True
                End If
                '-------------------------------------------------------

                If BlockLinkTicketFound Then
                    MySQL = " INSERT INTO Price (CompanyCode,PriceGroup_CompanyCode,PriceGroup_Code,Ticket_CompanyCode,Ticket_Code,Ticket_MinUnit,"
                    MySQL = MySQL & "PeriodType_CompanyCode,PeriodType_Cal,PeriodType_CalType,PeriodType_Code,TCurrency_CompanyCode,"
                    MySQL = MySQL & "TCurrency_Code,Price,MoreUnitPrice,DiscountPrice,DiscountMoreUnitPrice,InsertDate,UpdateDate)"
                    ' CompanyCode of the new row comes from CompanyCodeForSharedTicket, not from
                    ' the source row.
                    MySQL = MySQL & " values (" & CompanyCodeForSharedTicket.VBtoSQL
                    MySQL = MySQL & "," & PriceGroup.CompanyCode.VBtoSQL
                    MySQL = MySQL & "," & PriceGroup.Code.VBtoSQL
                    ' Text columns from the source row are trimmed and have single quotes doubled
                    ' before being embedded.
                    MySQL = MySQL & ",'" & Replace(Trim(Result.rdoColumns("Ticket_CompanyCode").Value), "'", "''") & "'"
                    MySQL = MySQL & ",'" & Replace(Trim(Result.rdoColumns("Ticket_Code").Value), "'", "''") & "'"
                    MySQL = MySQL & "," & Result.rdoColumns("Ticket_MinUnit").Value
                    MySQL = MySQL & ",'" & Replace(Trim(Result.rdoColumns("PeriodType_CompanyCode").Value), "'", "''") & "'"
                    MySQL = MySQL & ",'" & Replace(Trim(Result.rdoColumns("PeriodType_Cal").Value), "'", "''") & "'"
                    MySQL = MySQL & "," & Result.rdoColumns("PeriodType_CalType").Value
                    MySQL = MySQL & ",'" & Replace(Trim(Result.rdoColumns("PeriodType_Code").Value), "'", "''") & "'"
                    'Redefined currency
                    'Attention car le code TCurrency_CompanyCode ne peut etre la section CompanyCode car on peut copier des prix
                    'dans un price Group suivant une compagnie et la gestion multidevises se faisant avec des cles formees du code TCurrency_CompanyCode suivi de TCurrency_Code,
                    'Si ecart entre les 2 alors cle element absent dans la cle par rapport a la situation en cours
                    MySQL = MySQL & ",'" & Replace(Trim(Result.rdoColumns("TCurrency_CompanyCode").Value), "'", "''") & "'"
                    MySQL = MySQL & ",'" & Replace(Trim(Result.rdoColumns("TCurrency_Code").Value), "'", "''") & "'"
                    MySQL = MySQL & ",'" & Result.rdoColumns("Price").Value & "'"
                    MySQL = MySQL & ",'" & Result.rdoColumns("MoreUnitPrice").Value & "'"
                    MySQL = MySQL & ",'" & Result.rdoColumns("DiscountPrice").Value & "'"
                    MySQL = MySQL & ",'" & Result.rdoColumns("DiscountMoreUnitPrice").Value & "'"
                    MySQL = MySQL & "," & SysDate.DateTimeVBtoSQL(GGlobal.MDB.BaseType)
                    MySQL = MySQL & "," & UDate.DateTimeVBtoSQL(GGlobal.MDB.BaseType)

                    MySQL = MySQL & ")"
                    Result2 = GGlobal.MDB.ExecuteQuery(MySQL)
                End If

                ' Any failed step stops the loop, and with GCommit the transaction then ends with
                ' the failure flag.
                If Not Result2 Then Exit For
                Result.MoveNext()
            Next I
        End If

        If GCommit Then
            Call GGlobal.MDB.EndTransaction(Result2)
        End If
        If Not Result Is Nothing Then
            Result.Close()
        End If
        If Not Result2 Then
            'Error treatment
            GGlobal.GDI.Error.Class = "GMPriceGroup"
            GGlobal.GDI.Error.Method = "CopyPrices"
            GGlobal.GDI.Error.Info = PriceGroup.CompanyCode.Value & " " & PriceGroup.Code.Value
        End If
        SysDate = Nothing
        UDate = Nothing
        CopyPrices = Result2
    End Function
    '----------------------------------------------------------------------------------------
    'Function   : FindDefaultPriceGroup
    'Requires   : FindFirst
    'Purpose    : Ce module permet de trouver le pricegroup par defaut pour la compagnie saisie
    'Inputs     : Company.Code
    'Outputs    : PriceGroup : the found default price group
    '----------------------------------------------------------------------------------------
    Public Function FindDefaultPriceGroup(ByVal CompanyCode As GBasic.GBString, ByRef PriceGroup As GPriceGroup) As Boolean
        ' The company row names its default group through PriceGroup_CompanyCode and
        ' PriceGroup_Code, and exactly one match is required.
        Dim Result As GBasic.GMDBResultSet = Nothing
        Dim MaxRows As Integer
        FindDefaultPriceGroup = True
        Dim MySQL As String = " SELECT PriceGroup.CompanyCode,PriceGroup.Code,PriceGroup.Type,PriceGroup.Label,"
        MySQL = MySQL & "PriceGroup.Exclusive,PriceGroup.Sale,PriceGroup.Loyalty,PriceGroup.InsertDate,PriceGroup.UpdateDate,"
        MySQL = MySQL & "PriceGroup.Group_CompanyCode,PriceGroup.Group_Type,PriceGroup.Group_Code,"
        MySQL = MySQL & "PriceGroup.BPriceGroup_CompanyCode,PriceGroup.BPriceGroup_Code,"
        MySQL = MySQL & "PriceGroup.Calendar_CompanyCode,PriceGroup.Calendar_Code,PriceGroup.Calendar_Type,PriceGroup.ExternalRef,PriceGroup.SortOrder"
        MySQL = MySQL & " FROM PriceGroup,Company"
        MySQL = MySQL & " WHERE Company.Code" & CompanyCode.VBtoSQLEgal
        MySQL = MySQL & " AND Company.PriceGroup_CompanyCode=PriceGroup.CompanyCode"
        MySQL = MySQL & " AND Company.PriceGroup_Code=PriceGroup.Code"
        'Execute the query to find the company
        FindDefaultPriceGroup = GGlobal.MDB.ExecuteQueryWithResult(MySQL, Result, MaxRows)
        If FindDefaultPriceGroup Then
            'Check if a record exists
            If MaxRows <> 1 Then
                'Error treatment
                GGlobal.GDI.Error.Init(GGlobal.MMessage, 8, Error_Renamed.EFindDefaultPriceGroup, 1, "GMPriceGroup", "FindDefaultPriceGroup", CompanyCode.Value, "", 0, "")
                FindDefaultPriceGroup = False
            Else
                'Fill all PriceGroup attributes
                PriceGroup.CompanyCode.SQLToVB(Result.rdoColumns("CompanyCode").Value)
                PriceGroup.Code.SQLToVB(Result.rdoColumns("Code").Value)
                PriceGroup.Label.SQLToVB(Result.rdoColumns("Label").Value)
                PriceGroup.PGType = Result.rdoColumns("Type").Value
                ' Boolean columns are read here with the database type, unlike in InitPriceGroup.
                PriceGroup.Exclusive.SQLToVB(Result.rdoColumns("Exclusive").Value, GGlobal.MDB.BaseType)
                PriceGroup.Sale.SQLToVB(Result.rdoColumns("Sale").Value, GGlobal.MDB.BaseType)
                PriceGroup.Loyalty.SQLToVB(Result.rdoColumns("Loyalty").Value, GGlobal.MDB.BaseType)
                PriceGroup.Group_CompanyCode.SQLToVB(Result.rdoColumns("Group_CompanyCode").Value)
                PriceGroup.Group_Type.SQLToVB(Result.rdoColumns("Group_Type").Value)
                PriceGroup.Group_Code.SQLToVB(Result.rdoColumns("Group_Code").Value)
                PriceGroup.BPriceGroup_CompanyCode.SQLToVB(Result.rdoColumns("BPriceGroup_CompanyCode").Value)
                PriceGroup.BPriceGroup_Code.SQLToVB(Result.rdoColumns("BPriceGroup_Code").Value)
                PriceGroup.Calendar_CompanyCode.SQLToVB(Result.rdoColumns("Calendar_CompanyCode").Value)
                PriceGroup.Calendar_Code.SQLToVB(Result.rdoColumns("Calendar_Code").Value)
                ' There is no DBNull test here, unlike in InitPriceGroup. The default group must
                ' have a Calendar_Type, which AddNewPriceGroup stores for every group except the
                ' reserved one.
                PriceGroup.Calendar_Type = CType(CInt(Result.rdoColumns("Calendar_Type").Value), GDeclaration.ECalendarType)
                PriceGroup.InsertDate.SQLToVB(Result.rdoColumns("InsertDate").Value)
                PriceGroup.UpdateDate.SQLToVB(Result.rdoColumns("UpdateDate").Value)
                PriceGroup.ExternalRef.SQLToVB(Result.rdoColumns("ExternalRef").Value)
                PriceGroup.SortOrder = Result.rdoColumns("SortOrder").Value
            End If
        End If
        'Release result set from memory
        If Not Result Is Nothing Then
            Result.Close()
        End If
    End Function

    '----------------------------------------------------------------------------------------
    'Function   : FindPeriodType
    'Purpose    : Given a PriceGroup and a Date, find the Period Type for the
    ' BasicPriceGroup
    'Inputs     : PriceGroup : the priceGroup reference
    '           : Datevalidity : the Date of a set of contiguous hours in the
    'timeBands for the same period type :
    '               - in the BedDay subsystem, the date of the day which the
    '                 searched BdProperty is attached to
    '               - in the Reservation subsystem, the date of the timeBands
    '                 set before and after which the searched BdProperty is
    '                 valid
    'Outputs    : PeriodType : the found PeriodType
    'Note       : Analagous to GMTicket.FindPeriodType
    '----------------------------------------------------------------------------------------
    Public Function FindPeriodType(ByVal PriceGroup As GPriceGroup, ByVal DateValidity As GBasic.GBDate, ByRef PeriodType As GPeriodType) As Boolean
        ' Finds the period of the group's calendar that covers DateValidity. When none does, the
        ' calendar's own PeriodType_Code is used. Returns False only when the calendar or that
        ' fallback cannot be found.
        Dim Calendar As New GCalendar
        Dim Found As Boolean
        FindPeriodType = True
        'Find the calendar
        FindPeriodType = GGlobal.MPlanning.FindCalendar(PriceGroup.Calendar_CompanyCode, PriceGroup.Calendar_Code, PriceGroup.Calendar_Type, Calendar)
        If FindPeriodType Then
            'Find the Application Period Of the PriceGroup
            Found = Calendar.FindPeriodType(DateValidity, PeriodType)
            If Not Found Then
                FindPeriodType = GGlobal.MPlanning.FindPeriodType(Calendar.CompanyCode, Calendar.Code, Calendar.CType, Calendar.PeriodType_Code, PeriodType)
            End If
        End If
    End Function
    '----------------------------------------------------------------------------------------
    'Function    : IsLinkTicketGroup
    'Purpose    : Find out if the ticket (TCode, TU) used in a price group
    '(Group_CompanyCode, Group_Type, Group_Code) is a LinkTicket
    '(i.e. is linked to other Tickets)
    '----------------------------------------------------------------------------------------
    Public Function IsLinkTicketGroup(ByVal PriceGroup As GPriceGroup, ByVal TCode As GBasic.GBString, ByVal TU As Short) As Boolean
        ' Returns True only when exactly one GroupTicket row matches; 0 or several give False.
        ' Ticket_CompanyCode is not part of the match. COUNT always returns a single row.
        Dim Result As GBasic.GMDBResultSet = Nothing
        Dim MaxRows As Integer
        IsLinkTicketGroup = True
        Dim MySQL As String = " SELECT COUNT(*) AS NBR "
        MySQL = MySQL & " FROM GroupTicket "
        MySQL = MySQL & " WHERE Group_CompanyCode" & PriceGroup.CompanyCode.VBtoSQLEgal
        MySQL = MySQL & " AND Group_Type" & PriceGroup.Group_Type.VBtoSQLEgal
        MySQL = MySQL & " AND Group_Code" & PriceGroup.Group_Code.VBtoSQLEgal
        MySQL = MySQL & " AND Ticket_Code" & TCode.VBtoSQLEgal
        MySQL = MySQL & " AND Ticket_MinUnit=" & TU
        IsLinkTicketGroup = GGlobal.MDB.ExecuteQueryWithResult(MySQL, Result, MaxRows)
        If IsLinkTicketGroup Then
            If Result.rdoColumns("NBR").Value <> 1 Then
                IsLinkTicketGroup = False
            End If
        End If
        'Release result set from memory
        If Not Result Is Nothing Then
            Result.Close()
        End If
    End Function
    '----------------------------------------------------------------------------------------
    'Function   : FindPriceWithDateWithLinkTicketWithoutDiscount
    'Requires   : FindFirst
    'Purpose    : This function finds the maximum unit price, given the price mode
    '             of the Basic Ticket
    '           + For the UP, let Ni the ith UP = more unit price, N the length
    '             (in min unut) of the LinkTicket and T its price : if Ni is
    '             defined and N>1, let Summ the sum of the Ni > N, multiplied by
    '             their number of min unit occurences. Then the Max unit price is
    '             T + Summ
    '           + For the UC, let T.U the unit price of the LinkTicket used with
    '             unit U (1 or more), Ttot the total number of validity in the
    '             LinkTicket and N the length (in min unut) of the LinkTicket.
    '             Then the max unit price is Ttot = T.U * Ttot / ( U * N )
    'Inputs     : PriceGroup (CompanyCode, Code) : the PriceGroup reference
    '             Ticket includes (its Company.Code, Code, MinUnit and price mode) :
    '               the prices are not taken account of if Discount = true
    '                       EBDToolsMasterDirectory.PricingCorrOK
    '               I use Ticket.discount to know if the priceGroup is a discount priceGroup
    '             Usage : number of validities sold
    '             TCurrency_Code : the currency requested
    '             DateValidity : the Date of the period type adequate to the
    'PriveGroup
    'Outputs    : P (GBasic.GBDouble) : the booking amount, you can divide
    '             the result by the number of validities to know the price by "unit"
    Public Function FindPriceWithDateWithLinkTicketWithoutDiscount(ByVal PriceGroup As GPriceGroup, ByVal Ticket As GTicket, ByVal Usage As Short, ByVal TCurrency_Code As GBasic.GBString, ByVal DateValidity As GBasic.GBDate, ByRef P As GBasic.GBDouble, ByRef PWithLinkTicket As GBasic.GBDouble) As Boolean
        ' For an ordinary group this simply calls FindPriceWithDateWithLinkTicket. For a discount
        ' group the price is read from its base group, found by BPriceGroup_Code under the
        ' discount group's company, so no discount is applied. PGFound and PGBaseFound say, for
        ' each group, whether the ticket is listed once in its Group or the group has no Group. If
        ' both are true, the base group prices the ticket. If only the discount group's is true,
        ' the company default group prices it, provided the base group is not Exclusive.
        Dim PG As New GPriceGroup
        Dim PGBase As New GPriceGroup
        Dim PGFound, PGBaseFound As Boolean
        FindPriceWithDateWithLinkTicketWithoutDiscount = True

        'Note that if FindPriceWithDate failed then, the calling function will know it and
        'take the necessary measures, so we do not need to check the value of function result.
        'L2 price must be calculated from the parent price group.

        If PriceGroup.PGType <> GDeclaration.EPriceGroupType.EPGDiscount Then
            FindPriceWithDateWithLinkTicketWithoutDiscount = FindPriceWithDateWithLinkTicket(PriceGroup, Ticket, Usage, TCurrency_Code, DateValidity, P, PWithLinkTicket)
        Else
            'Discount price group
            PGFound = True
            If Not PriceGroup.Group_CompanyCode.Value = "" And Not PriceGroup.Group_Code.Value = "" Then
                PGFound = IsLinkTicketGroup(PriceGroup, Ticket.Code, Ticket.MinUnit)
            End If
            FindPriceWithDateWithLinkTicketWithoutDiscount = GGlobal.GDI.FindPriceGroup(PriceGroup.CompanyCode, PriceGroup.BPriceGroup_Code, PG)
            PGBaseFound = True
            If Not PG.Group_CompanyCode.Value = "" And Not PG.Group_Code.Value = "" Then
                PGBaseFound = IsLinkTicketGroup(PG, Ticket.Code, Ticket.MinUnit)
            End If
            'if i find param ticket do not do special traitment
            If PGFound And PGBaseFound Then
                FindPriceWithDateWithLinkTicketWithoutDiscount = FindPriceWithDateWithLinkTicket(PG, Ticket, Usage, TCurrency_Code, DateValidity, P, PWithLinkTicket)
            ElseIf PGFound And Not PG.Exclusive.Value Then
                FindPriceWithDateWithLinkTicketWithoutDiscount = FindDefaultPriceGroup(PriceGroup.CompanyCode, PGBase)
                FindPriceWithDateWithLinkTicketWithoutDiscount = FindPriceWithDateWithLinkTicket(PGBase, Ticket, Usage, TCurrency_Code, DateValidity, P, PWithLinkTicket)
            Else
                ' In this case neither the base group nor the default group may supply a price. P
                ' is 0 and PWithLinkTicket is -1, while the return value is still that of the
                ' FindPriceGroup lookup, so a True result can come with a zero price.
                P.Value = 0
                PWithLinkTicket.Value = -1
            End If
        End If
    End Function
    '----------------------------------------------------------------------------------------
    'Function   : FindPriceWithDateWithLinkTicket
    'Requires   : FindFirst
    'Purpose    : This function finds the maximum unit price, given the price mode
    '             of the Basic Ticket
    '           + For the UP, let Ni the ith UP = more unit price, N the length
    '             (in min unut) of the LinkTicket and T its price : if Ni is
    '             defined and N>1, let Summ the sum of the Ni > N, multiplied by
    '             their number of min unit occurences. Then the Max unit price is
    '             T + Summ
    '           + For the UC, let T.U the unit price of the LinkTicket used with
    '             unit U (1 or more), Ttot the total number of validity in the
    '             LinkTicket and N the length (in min unut) of the LinkTicket.
    '             Then the max unit price is Ttot = T.U * Ttot / ( U * N )
    'Inputs     : PriceGroup (CompanyCode, Code) : the PriceGroup reference
    '             Ticket includes (its Company.Code, Code, MinUnit and price mode) :
    '             Usage : number of validities sold
    '             TCurrency_Code : the currency requested
    '             DateValidity : the Date of the period type adequate to the
    'PriveGroup
    'Outputs    : P (GBasic.GBDouble) : the booking amount, you can divide
    '             the result by the number of validities to know the price by "unit"
    '----------------------------------------------------------------------------------------
    Public Function FindPriceWithDateWithLinkTicket(ByVal PriceGroup As GPriceGroup, ByVal Ticket As GTicket, ByVal Usage As Short, ByVal TCurrency_Code As GBasic.GBString, ByVal DateValidity As GBasic.GBDate, ByRef P As GBasic.GBDouble, ByRef PWithLinkTicket As GBasic.GBDouble) As Boolean
        ' P receives the basic ticket price for Usage. PWithLinkTicket stays -1 when no mandatory
        ' link ticket is met. Otherwise it starts at 0 and adds each mandatory link ticket's
        ' price.
        Dim LinkTicket As New GTicket
        Dim LinkTicketType As GDeclaration.ELinkTicketType = GDeclaration.ELinkTicketType.ELTTRecommended
        Dim LTMandatoryFound As New GBasic.GBBoolean
        Dim PMobileDouble As New GBasic.GBDouble
        Dim Test As Short
        Dim LinkTicketUnitPerUsage As New GBasic.GBBoolean
        Dim AddMinUnitTestInteger As Short
        Dim AddMinUnitTest As New GBasic.GBBoolean
        Dim LinkTicketOption As New GBasic.GBBoolean
        Dim Found As Boolean
        Dim CalculatePrice As New GBasic.GBBoolean
        ' P contains
        '       - 1st : the price of the Basic Ticket
        '       - 2nd : using ticket price, the price of the LinkTicket items
        '               that are defined with their theoric length
        'PWithLinkTicket = -1 if no mandatory LinkTicket for this Ticket,
        'else its booking price will be added to the Basic Ticket price

        'In addition, the 2nd is TRUE only if one Ticket price was found (if not,
        'that is , there are no prices for the Basic Ticket, then the prices
        'are horrible !), and if PWithLinkTicket = -1 if no mandatory LinkTicket
        'for this Ticket, else the sum of the LinkTicket prices
        FindPriceWithDateWithLinkTicket = True
        Found = FindPriceWithDate(PriceGroup, Ticket, Usage, TCurrency_Code, DateValidity, P, True)
        If Found Then
            'look for the LinkTicket of the Ticket included in this Price Group
            'Note that if there is no Basic Ticket price, ...
            PWithLinkTicket.Value = -1
            Found = Ticket.FindFirstLinkTicketInPG(PriceGroup, LinkTicket, LinkTicketType, AddMinUnitTest, LTMandatoryFound, LinkTicketUnitPerUsage, AddMinUnitTestInteger, LinkTicketOption, CalculatePrice)
            'If Not Mandatory then Link Ticket is not to be added in price display.
            While Found
                ' Only mandatory link tickets contribute. Other link ticket types are read and
                ' skipped.
                If LinkTicketType = GDeclaration.ELinkTicketType.ELTTMandatory Then
                    If PWithLinkTicket.Value = -1 Then PWithLinkTicket.Value = 0

                    ' A per-usage link ticket is priced at Usage while Usage fits within its
                    ' MaxUnit. Beyond that it is priced at its MinUnit and the multiplier is
                    ' scaled by Usage. Example with MaxUnit 5 and multiplier 2: Usage 3 prices 3
                    ' units ×2, while Usage 7 prices MinUnit units ×14.
                    If LinkTicketUnitPerUsage.Value Then
                        If Usage <= LinkTicket.MaxUnit Then
                            Test = Usage
                        Else
                            Test = LinkTicket.MinUnit
                            AddMinUnitTestInteger = AddMinUnitTestInteger * Usage
                        End If
                    Else
                        Test = LinkTicket.MinUnit
                    End If
                    ' With LTMandatoryFound set, the link ticket still marks PWithLinkTicket as
                    ' used (0) but adds no price.
                    If Not LTMandatoryFound.Value Then
                        Found = FindPriceWithDate(PriceGroup, LinkTicket, Test, TCurrency_Code, DateValidity, PMobileDouble, False)
                        If Found Then
                            PMobileDouble.Value = PMobileDouble.Value * AddMinUnitTestInteger
                            PWithLinkTicket.Value = PWithLinkTicket.Value + PMobileDouble.Value
                        End If
                    End If
                End If
                Found = Ticket.FindNextLinkTicketInPG(LinkTicket, LinkTicketType, AddMinUnitTest, LTMandatoryFound, LinkTicketUnitPerUsage, AddMinUnitTestInteger, LinkTicketOption, CalculatePrice)

            End While
            ' Once the basic price is found the result is True, even if a link ticket price lookup
            ' failed inside the loop.
            Found = True
        End If
        FindPriceWithDateWithLinkTicket = Found
    End Function
    '----------------------------------------------------------------------------------------
    'Function   : FindPriceWithDate
    'Requires   : FindFirst
    'Purpose    : This function finds an unit price given a ticket. This function is
    'analagous to GTicket.FindPriceWithDate BUT it escapes from bugs in the
    'sense that there is no NotAPrice value in PricingCorrOK method
    'Inputs     : PriceGroup : the PriceGroup reference
    '             Ticket includes (its Company.Code, Code, MinUnit and price mode) :
    '               the prices are not taken account of if Discount = true
    '                       EBDToolsMasterDirectory.PricingCorrOK
    '               I use Ticket.discount to know if the priceGroup is a discount priceGroup
    '             Usage : number of validities sold
    '             TCurrency_Code : the currency requested
    '             DateValidity : the Date of the period type adequate to the
    'PriceGroup
    'Outputs    : P : the unit price
    '----------------------------------------------------------------------------------------
    Public Function FindPriceWithDate(ByVal PriceGroup As GPriceGroup, ByVal Ticket As GTicket, ByVal Usage As Short, ByVal TCurrency_Code As GBasic.GBString, ByVal DateValidity As GBasic.GBDate, ByRef P As GBasic.GBDouble, ByVal ParamPriceGroup As Boolean) As Boolean
        Dim I As Short
        Dim UChar As String
        Dim Found As Boolean
        Dim UsageTemp As Short
        Dim PTemp As GBasic.GBDouble
        Dim ProrataPricing As Boolean
        Dim DateTemp As GBasic.GBDate
        Dim CTemp As GCurrency
        Dim UnitTemp As New GUnit
        UChar = ""
        DateTemp = New GBasic.GBDate
        PTemp = New GBasic.GBDouble
        CTemp = New GCurrency
        Found = True
        ' P is reset before anything else, so on failure the caller sees 0 or a partial prorata
        ' sum rather than its old value.
        P.Value = 0
        ProrataPricing = False

        ' Prorata if Ticket price mode must be calculated along the prorata price
        If Ticket.ProrataPrice.Value Then
            'Prorata pricing: find the unit for the unit type condition
            Found = GGlobal.MTicket.FindUnit(Ticket.Unit_CompanyCode, Ticket.Unit_Code, UnitTemp)
            ' Prorata needs two things: a unit whose RefUnit maps to a DateAdd interval, and at
            ' least one reference unit per unit. Without them the ticket is priced in one block by
            ' the Else branch.
            Found = GGlobal.GDI.UnitRefInterval(UnitTemp.RefUnit, UChar)
            If Found AndAlso UnitTemp.NumberOfRefUnit.Value >= 1 Then ProrataPricing = True
        End If
        If ProrataPricing Then
            DateTemp.Value = DateValidity.Value
            UsageTemp = CShort(Usage * UnitTemp.NumberOfRefUnit.Value)
            I = UsageTemp
            ' One step per reference unit. Each step prices the whole stay at the step's date,
            ' keeps 1/UsageTemp of that price, then moves the date forward by NumberOfRefUnit
            ' intervals. Example with Usage 2 and NumberOfRefUnit 1 on days: the price for 2 units
            ' is 40 on day one and 50 on day two, so P = 40/2 + 50/2 = 45. A missing price stops
            ' the loop and returns False, leaving only the sum gathered so far.
            Do
                Found = FindBasicTicketPrice(PriceGroup, Ticket, CShort(Ticket.MinUnit * UnitTemp.NumberOfRefUnit.Value), UsageTemp, TCurrency_Code, DateTemp, PTemp, ParamPriceGroup)
                P.Value = P.Value + PTemp.Value / UsageTemp
                DateTemp.Value = DateAdd(UChar, UnitTemp.NumberOfRefUnit.Value, DateTemp.Value)
                I = I - 1
            Loop Until I = 0 Or Not Found
            ' Rounding happens once, after the sum, so the fractions from each step's division are
            ' kept until then.
            P.Value = GGlobal.GDI.MainCurrency.CalculateBusinessAmount(P.Value, GDeclaration.ERoundMode.ERMAsymetric)
        Else
            Found = FindBasicTicketPrice(PriceGroup, Ticket, Ticket.MinUnit, Usage, TCurrency_Code, DateValidity, P, ParamPriceGroup)
        End If
        FindPriceWithDate = Found
    End Function
    ''' <summary>
    ''' Scales the stored price of Ticket from NbMinUnit to NbUnit units. If the price group has a
    ''' Group and the ticket is not listed in it exactly once, the outcome depends on
    ''' ParamPriceGroup. When False (link tickets), the company default group supplies the price.
    ''' When True (the basic ticket), the lookup fails.
    ''' </summary>
    Private Function FindBasicTicketPrice(ByVal PriceGroup As GPriceGroup, ByVal Ticket As GTicket, ByVal NbMinUnit As Short, ByVal NbUnit As Short, ByVal TCurrency_Code As GBasic.GBString, ByVal DateValidity As GBasic.GBDate, ByRef P As GBasic.GBDouble, ByVal ParamPriceGroup As Boolean) As Boolean
        Dim PGDiscount As New GPriceGroup
        Dim PGPrice As GPriceGroup
        Dim Price As GPrice
        Dim CTemp As New GCurrency
        Dim Found As Boolean
        Dim Found2 As Boolean
        Dim RoundAmount As Boolean
        Price = New GPrice
        Found = True
        P.Value = 0
        Found2 = True
        PGPrice = PriceGroup
        'a regrouped ticket can be the first in a pricegroup so if the pricegroup
        'link to the ticket is discount or not there is a special  treatment
        'it is possible that the found price is the most interesting
        If (Not PriceGroup.Group_CompanyCode.Value = "" And Not PriceGroup.Group_Code.Value = "") Then
            'go test if my ticket is a LinkTicket
            'Found must be sync with FindPriceWithDateBookCrossBooking
            'if i find param ticket do not do special  traitement
            Found = IsLinkTicketGroup(PriceGroup, Ticket.Code, Ticket.MinUnit)
            If Not Found Then
                If Not ParamPriceGroup Then
                    Found2 = FindDefaultPriceGroup(PriceGroup.CompanyCode, PGDiscount)
                    PGPrice = PGDiscount
                Else
                    Found2 = False
                End If
            End If
        End If
        'priceGroup is a discount priceGroup or an ordinary priceGroup
        'if ticket is not a link ticket i need to take a base discount priceGroup
        If Found2 Then
            ' PGPrice is either the given group or, for a link ticket outside its Group, the
            ' company default group.
            Found2 = BasicTicketPrice(PGPrice, Ticket, TCurrency_Code, DateValidity, Price)
        End If
        ' A discount group rounds its result when the ticket is listed in its Group, or when the
        ' group has no Group set. The proportional branches below always round.
        RoundAmount = PriceGroup.PGType = GDeclaration.EPriceGroupType.EPGDiscount And Found
        If Found2 Then
            'Ticket = Price for the Basic Ticket
            'check if minunit is not a decimal unit !!!!
            If NbUnit = NbMinUnit Then
                ' Worked example for a Price of 30 on MinUnit 3. Five units with MoreUnitPrice 8
                ' give 30 + 2×8 = 46. Five units without MoreUnitPrice give 30×5/3 = 50. Two units
                ' give 30×2/3 = 20.
                P.Value = Price.Price.Value
            ElseIf NbUnit > NbMinUnit Then
                If Price.MoreUnitPrice.DoubleIsNull Then
                    P.Value = Price.Price.Value * NbUnit / NbMinUnit
                    'Lp price group is always calculate as discount (No check of PriceGroup.Exclusive)
                    RoundAmount = True
                Else
                    P.Value = Price.Price.Value + ((NbUnit - NbMinUnit) * Price.MoreUnitPrice.Value)
                End If
                'NbUnit < NbMinUnit
            Else
                P.Value = Price.Price.Value * NbUnit / NbMinUnit
                RoundAmount = True
            End If
        End If
        'calcul on main currency even if the price is the same
        If Found2 And RoundAmount Then
            P.Value = GGlobal.GDI.MainCurrency.CalculateBusinessAmount(P.Value, GDeclaration.ERoundMode.ERMAsymetric)
        End If
        If Not Found2 Then
            'Error treatment
            GGlobal.GDI.Error.Init(GGlobal.MMessage, 8, Error_Renamed.EFindPriceWithDate, 1, "GMPrice", "FindPriceWithDate", PriceGroup.CompanyCode.Value & " " & PriceGroup.Code.Value & " " & Ticket.Code.Value & " " & Ticket.MinUnit, " ", 0, "")
        End If
        FindBasicTicketPrice = Found2
    End Function
    '----------------------------------------------------------------------------------------
    'Function   : BasicTicketPrice
    'Requires   : FindFirstPeriodPrice
    'Purpose    : This function finds the cumulative price of a Ticket (= basic ticket)
    '             within the given PriceGroup
    'Inputs     :PriceGroup : the priceGroup reference
    '           :Ticket : the Ticket reference
    'Outputs    : Price : the found price
    '----------------------------------------------------------------------------------------
    Private Function BasicTicketPrice(ByVal PriceGroup As GPriceGroup, ByVal Ticket As GTicket, ByVal TCurrency_Code As GBasic.GBString, ByVal DateValidity As GBasic.GBDate, ByRef Price As GPrice) As Boolean
        Dim Found As Boolean
        Dim PeriodType As GPeriodType
        Dim PGDiscount As New GPriceGroup
        Dim PGBase As New GPriceGroup
        Dim Calendar As New GCalendar
        PeriodType = New GPeriodType
        Found = True
        'First of all, seek for the Application Calendar Of the PriceGroup
        Found = PriceGroup.FindPeriodType(DateValidity, PeriodType)

        'Find the price relevant to the Period_type & Calendar & PriceGroup & MasterKey & Company
        If Found Then
            Found = FindPrice(PriceGroup.CompanyCode, PriceGroup.Code, Ticket.CompanyCode, Ticket.Code, Ticket.MinUnit, _
                PeriodType.CompanyCode, PeriodType.Calendar_Code, PeriodType.Calendar_Type, PeriodType.Code, GGlobal.GDI.MainCurrency.CompanyCode, GGlobal.GDI.MainCurrency.Code, Price)
        End If
        If Not Found Then
            ' With DefaultPrice set, a missing dated price falls back to the calendar's default
            ' period type.
            If Ticket.DefaultPrice.Value Then
                'price by default because the alternate unit is valid on the year but not on the date asked
                Found = GGlobal.MPlanning.FindCalendar(PriceGroup.Calendar_CompanyCode, PriceGroup.Calendar_Code, PriceGroup.Calendar_Type, Calendar)
                Found = FindPrice(PriceGroup.CompanyCode, PriceGroup.Code, Ticket.CompanyCode, Ticket.Code, Ticket.MinUnit, _
                Calendar.CompanyCode, Calendar.Code, Calendar.CType, Calendar.PeriodType_Code, GGlobal.GDI.MainCurrency.CompanyCode, GGlobal.GDI.MainCurrency.Code, Price)
            End If
        End If

        'AND NOW the Price of the Price Family
        'Is it a discount price_group !!!!!!! OR NOT
        If PriceGroup.PGType = GDeclaration.EPriceGroupType.EPGDiscount Then
            'retreive the base price group and if price not found then search with the default price group
            Found = FindPriceGroup(PriceGroup.BPriceGroup_CompanyCode, PriceGroup.BPriceGroup_Code, PGDiscount)
            Found = BasicTicketPrice(PGDiscount, Ticket, TCurrency_Code, DateValidity, Price)
            'Price contains the price of the Basic Ticket
        ElseIf Not Found Then
            ' A non-exclusive group without its own price falls back to the company default group.
            ' The code comparison stops the default group from recursing into itself. An exclusive
            ' group gets no fallback and stays not found.
            If Not PriceGroup.Exclusive.Value Then
                Found = FindDefaultPriceGroup(PriceGroup.CompanyCode, PGBase)
                If PGBase.Code.Value <> PriceGroup.Code.Value Then
                    Found = BasicTicketPrice(PGBase, Ticket, TCurrency_Code, DateValidity, Price)
                Else
                    Found = False
                End If
            End If
            'pas de prix disponible
        Else
            'calcul REMISE PUIS PRIX UNITAIRE => judgement made NOT OK (PriceGroup.ExclusiveDiscount)
            'toutes les remises ont ete calculee dans findfirstprice et n ont pas a etres repercutees ici
            If Not Price.DiscountPrice.DoubleIsNull Then
                ' Discounts are percentages applied to the row just found. A Price of 50 with
                ' DiscountPrice 10 becomes 45. A MoreUnitPrice of 8 with DiscountMoreUnitPrice 25
                ' becomes 6. Because the Price object itself is changed, the discount is applied
                ' once per lookup.
                Price.Price.Value = Price.Price.Value - (Price.Price.Value * Price.DiscountPrice.Value / 100)
            End If
            If Not Price.DiscountMoreUnitPrice.DoubleIsNull And Not Price.MoreUnitPrice.DoubleIsNull Then
                Price.MoreUnitPrice.Value = Price.MoreUnitPrice.Value - (Price.MoreUnitPrice.Value * Price.DiscountMoreUnitPrice.Value / 100)
            End If
        End If
        BasicTicketPrice = Found
    End Function
    '----------------------------------------------------------------------------------------
    'Encapsulation : GetCDMAllowedPGList
    'Purpose      : Retourne la liste des grilles tarifaires autorisées pour au modèle de caisse spécifié
    'Inputs       : modèle de caisse
    'Outputs      : GCCLPriceGroupList : liste des grilles tarifaires (CompanyCode + Code + Label)
    '----------------------------------------------------------------------------------------
    Public Function GetCDMAllowedPGList(ByVal cdm As GCashDeskModel, ByRef pgList As GBasic.GCollectionGCodeAndCompany) As Boolean
        'Locals
        Dim MyResult As GBasic.GMDBResultSet = Nothing
        ' The allowed groups are those linked to the cash desk model. With no link at all, every
        ' group of the model's company except the reserved one is allowed. Linked groups come
        ' unordered, and the reserved group is not filtered out of them.
        Dim MySQL As String
        Dim CodeAndCompany As GBasic.GCodeAndCompany
        Dim MaxRows As Long
        Dim VerifCommited As Boolean
        Dim MBString As New GBasic.GBString

        pgList = New GBasic.GCollectionGCodeAndCompany

        ' Lecture de la table de liaison GrilleTarifaire/ModèleDeCaisse
        MySQL = "SELECT PriceGroup_CompanyCode as CompanyCode,PriceGroup_Code as Code"
        MySQL = MySQL & " FROM CashDeskModelPriceGroup "
        MySQL = MySQL & " WHERE CashDeskModelPriceGroup.CashDeskModel_CompanyCode " & cdm.CompanyCode.VBtoSQLEgal
        MySQL = MySQL & " AND CashDeskModelPriceGroup.CashDeskModel_Code " & cdm.Code.VBtoSQLEgal
        'Execute the query to know if there are the specific pricegroup used in cashdeskmodelpricegroup table
        VerifCommited = GGlobal.MDB.ExecuteQueryWithResult(MySQL, MyResult, MaxRows)

        ' Si la liste est vide, lecture de toutes les grilles tarifaires
        If VerifCommited = True AndAlso MaxRows = 0 Then
            'Release result set from memory
            If Not MyResult Is Nothing Then
                MyResult.Close()
            End If
            MySQL = "SELECT CompanyCode,Code FROM PriceGroup WHERE CompanyCode" & cdm.CompanyCode.VBtoSQLEgal
            'exclude the 'no price group' object
            MySQL = MySQL & " AND Code" & GGlobal.GDI.ReservedPriceGroup.VBtoSQLDiff
            MySQL = MySQL & GGlobal.GDI.OrderByClause(cdm.CompanyCode, GDeclaration.EDataType.EDTPriceCategory, "")
            VerifCommited = GGlobal.MDB.ExecuteQueryWithResult(MySQL, MyResult, MaxRows)
        End If

        If VerifCommited Then
            While Not MyResult.EOF
                ' Initialisation de l'objet
                CodeAndCompany = New GBasic.GCodeAndCompany
                ' Recuperation des informations sur la liaison en cours
                MBString.SQLToVB(MyResult.rdoColumns("Code").Value)
                CodeAndCompany.Code = MBString.Value
                MBString.SQLToVB(MyResult.rdoColumns("CompanyCode").Value)
                CodeAndCompany.CompanyCode = MBString.Value
                pgList.Add(CodeAndCompany)
                MyResult.MoveNext()
            End While
            'Release result set from memory
            MyResult.Close()
        End If
        Return VerifCommited
    End Function

#Region "Proposition indexeur/moteur de recherche"
    Public Function UpdateObjectsPadTable(ByVal companyCode As GBasic.GBString, ByVal cashDeskCode As GBasic.GBString, ByVal filtersFromString As System.Collections.Generic.Dictionary(Of String, GBasic.GBString), ByVal sortDirections As System.Collections.Generic.Dictionary(Of String, GBasic.GDeclaration.ESortDirection), ByVal currentPageNumber As Integer, ByRef table As System.Data.DataTable, ByRef filteredObjectsNumber As Integer, ByVal limitedIds As GBasic.GCollectionGBString) As Boolean
        ' Fills table with one page of 50 rows from the price group view of this company and cash
        ' desk. With no non-empty filter and no limitedIds, it returns an empty table carrying the
        ' view's columns and sets filteredObjectsNumber to 0. Otherwise filteredObjectsNumber
        ' receives the filtered count.
        Dim selectClause As New System.Text.StringBuilder
        Dim orderByClause As New System.Text.StringBuilder
        Dim invertedOrderByClause As New System.Text.StringBuilder
        Dim tableName As String
        Dim whereClause As New System.Text.StringBuilder
        Dim filtering As Boolean
        Dim pagesNumberRequest As System.Text.StringBuilder
        Dim pagesData As System.Data.DataTable
        Dim fromClause As System.Text.StringBuilder
        Dim fromPartOfRequest1 As System.Text.StringBuilder
        Dim fromPartOfRequest2 As System.Text.StringBuilder
        Dim nPages As Integer
        Dim startTop As Integer
        Dim intermediaryStartTop As Integer
        Dim innerCount As Integer
        Dim notFilteringRequest As String

        BuildObjectsPadRequest(companyCode, cashDeskCode, filtersFromString, sortDirections, limitedIds, True, selectClause, orderByClause, invertedOrderByClause, whereClause)
        tableName = GetPriceGroupsViewTableName(companyCode, cashDeskCode)

        ' limitedIds counts as filtering even when it is empty. An empty list still runs the
        ' query, against the empty view that CreatePriceGroupsView builds for it.
        If Not ExistAtLeastOneFilter(filtersFromString) AndAlso limitedIds Is Nothing Then
            filtering = False
        Else
            filtering = True
        End If

        If filtering Then
            filteredObjectsNumber = 0
            'The number of pages changes if a filter or a new row is added
            pagesNumberRequest = New System.Text.StringBuilder("SELECT COUNT(*) FROM " & tableName & " " & whereClause.ToString)
            pagesData = Nothing
            ' If the count fails, filteredObjectsNumber stays 0 and a single page is assumed.
            If GGlobal.MDB.ExecuteQueryWithResultNoNbr(pagesNumberRequest.ToString, pagesData) Then
                filteredObjectsNumber = CInt(pagesData.Rows(0).Item(0))
            End If

            ' Pages hold 50 rows, rounded up, with a minimum of one. 0 rows give 1 page, 100 give
            ' 2, and 120 give 3.
            nPages = 0
            If filteredObjectsNumber = 0 Then
                nPages = 1
            ElseIf filteredObjectsNumber Mod 50 = 0 Then
                nPages = filteredObjectsNumber \ 50
            Else
                nPages = filteredObjectsNumber \ 50 + 1
            End If
            fromClause = New System.Text.StringBuilder
            ' A negative page number reads the whole filtered view without a window.
            If whereClause.Length = 0 OrElse currentPageNumber < 0 Then
                'Non filtering request
                fromClause.Append(" FROM " & tableName)
            ElseIf currentPageNumber = 1 Then
                ' First page: the leading 50 rows in sort order.
                fromClause.Append(" FROM (SELECT TOP ")
                fromClause.Append((50).ToString)
                fromClause.Append(" c.* FROM " & tableName & " AS c")
                If whereClause.Length > 0 Then
                    fromPartOfRequest1 = New System.Text.StringBuilder(whereClause.ToString)
                    ' Inside the derived tables the view is aliased. The column prefixes in the
                    ' copied WHERE and ORDER BY text are therefore rewritten to the alias.
                    fromPartOfRequest1.Replace(tableName & ".", "c.")
                    fromClause.Append(fromPartOfRequest1.ToString)
                End If
                fromPartOfRequest2 = New System.Text.StringBuilder(orderByClause.ToString)
                fromPartOfRequest2.Replace(tableName & ".", "c.")
                fromClause.Append(fromPartOfRequest2.ToString)
                fromClause.Append(") AS " & tableName)
            ElseIf currentPageNumber = nPages Then
                ' The last page takes only the remainder, from the end in reverse order: 120 rows
                ' give TOP 20, and the outer ORDER BY restores display order. This branch is
                ' tested after page 1, so a single-page result uses the page-1 branch.
                startTop = filteredObjectsNumber - (nPages - 1) * 50
                If startTop = 0 Then
                    startTop = 50
                End If
                fromClause.Append(" FROM (SELECT TOP " & startTop.ToString & " c.* FROM " & tableName & " AS c")
                If whereClause.Length > 0 Then
                    fromPartOfRequest1 = New System.Text.StringBuilder(whereClause.ToString)
                    fromPartOfRequest1.Replace(tableName & ".", "c.")
                    fromClause.Append(fromPartOfRequest1.ToString)
                End If
                fromPartOfRequest2 = New System.Text.StringBuilder(invertedOrderByClause.ToString)
                fromPartOfRequest2.Replace(tableName & ".", "c.")
                fromClause.Append(fromPartOfRequest2.ToString)
                fromClause.Append(") AS " & tableName)
            ElseIf currentPageNumber > (nPages / 2) Then
                'Performance for newest part
                innerCount = filteredObjectsNumber - (currentPageNumber - 1) * 50
                ' Pages past the middle are counted from the end. First the last innerCount rows
                ' are taken in reverse order, then the first 50 of those in forward order.
                ' Example: 120 rows, page 2 gives innerCount 70, which keeps rows 51–120, and TOP
                ' 50 yields rows 51–100. nPages / 2 is a floating division, so with 3 pages, page
                ' 2 counts as past the middle.
                fromClause.Append(" FROM (SELECT TOP ")
                fromClause.Append(50)
                fromClause.Append(" c1.* FROM (SELECT TOP ")
                fromClause.Append(innerCount.ToString)
                fromClause.Append(" c2.* FROM " & tableName & " AS c2")
                If whereClause.Length > 0 Then
                    fromPartOfRequest1 = New System.Text.StringBuilder(whereClause.ToString)
                    fromPartOfRequest1.Replace(tableName & ".", "c2.")
                    fromClause.Append(fromPartOfRequest1.ToString)
                End If
                fromPartOfRequest2 = New System.Text.StringBuilder(invertedOrderByClause.ToString)
                fromPartOfRequest2.Replace(tableName & ".", "c2.")
                fromClause.Append(fromPartOfRequest2.ToString)
                fromClause.Append(") AS c1 ")
                If whereClause.Length > 0 Then
                    fromPartOfRequest1 = New System.Text.StringBuilder(whereClause.ToString)
                    fromPartOfRequest1.Replace(tableName & ".", "c1.")
                    fromClause.Append(fromPartOfRequest1.ToString)
                End If
                fromPartOfRequest2 = New System.Text.StringBuilder(orderByClause.ToString)
                fromPartOfRequest2.Replace(tableName & ".", "c1.")
                fromClause.Append(fromPartOfRequest2.ToString)
                fromClause.Append(") AS " & tableName)
            Else
                'Performance for oldest part
                intermediaryStartTop = currentPageNumber * 50
                ' Earlier pages are counted from the start. First the leading page×50 rows are
                ' taken in order, then the last 50 of those by reversing. Example: 400 rows, page
                ' 3 takes TOP 150, and TOP 50 reversed gives rows 101–150.
                fromClause.Append(" FROM (SELECT TOP ")
                fromClause.Append(50)
                fromClause.Append(" c1.* FROM (SELECT TOP ")
                fromClause.Append(intermediaryStartTop.ToString)
                fromClause.Append(" c2.* FROM " & tableName & " AS c2")
                If whereClause.Length > 0 Then
                    fromPartOfRequest1 = New System.Text.StringBuilder(whereClause.ToString)
                    fromPartOfRequest1.Replace(tableName & ".", "c2.")
                    fromClause.Append(fromPartOfRequest1.ToString)
                End If
                fromPartOfRequest2 = New System.Text.StringBuilder(orderByClause.ToString)
                fromPartOfRequest2.Replace(tableName & ".", "c2.")
                fromClause.Append(fromPartOfRequest2.ToString)
                fromClause.Append(") AS c1 ")
                If whereClause.Length > 0 Then
                    fromPartOfRequest1 = New System.Text.StringBuilder(whereClause.ToString)
                    fromPartOfRequest1.Replace(tableName & ".", "c1.")
                    fromClause.Append(fromPartOfRequest1.ToString)
                End If
                fromPartOfRequest2 = New System.Text.StringBuilder(invertedOrderByClause.ToString)
                fromPartOfRequest2.Replace(tableName & ".", "c1.")
                fromClause.Append(fromPartOfRequest2.ToString)
                fromClause.Append(") AS " & tableName)
            End If

            ' The outer query applies the WHERE and ORDER BY again to the window, so rows come
            ' back in display order.
            If Not GGlobal.MDB.ExecuteQueryWithResultNoNbr(selectClause.ToString _
                    & fromClause.ToString & whereClause.ToString & orderByClause.ToString, table) Then
                Return False
            End If
        Else
            filteredObjectsNumber = 0
            ' WHERE 1=2 returns no rows but the full column set, so the grid can be built before
            ' any filter is entered.
            notFilteringRequest = selectClause.ToString & " FROM " & tableName & " WHERE 1=2"
            If Not GGlobal.MDB.ExecuteQueryWithResultNoNbr(notFilteringRequest, table) Then
                Return False
            End If
        End If

        'Replace SQL column names by aliases in the table
        For Each column As System.Data.DataColumn In table.Columns
            ' MyCompanyCode is selected only for companies with IsOtherConfigSuppliers. When the
            ' column is absent it simply gets no caption.
            Select Case column.ColumnName
                Case "MyCompanyCode" : column.Caption = GGlobal.MMessage.FindMessage(MyDomain, Error_Renamed.EColumnCompanyCode)
                Case "MyCode" : column.Caption = GGlobal.MMessage.FindMessage(MyDomain, Error_Renamed.EColumnCode)
                Case "Label" : column.Caption = GGlobal.MMessage.FindMessage(MyDomain, Error_Renamed.EColumnName)
            End Select
        Next

        Return True

    End Function
    Public Function GetTotalObjectsNumber(ByVal companyCode As GBasic.GBString) As Integer
        Dim request As String
        Dim data As System.Data.DataTable
        ' Counts every group of the company, the reserved one included, without any view filter.
        request = "SELECT COUNT(*) FROM PriceGroup WHERE CompanyCode" & companyCode.VBtoSQLEgal
        data = Nothing
        If GGlobal.MDB.ExecuteQueryWithResultNoNbr(request, data) Then
            Return data.Rows(0).Item(0)
        End If
        Return 0
    End Function

    Public Function GetObjectsPadPage(ByVal companyCode As GBasic.GBString, ByVal cashDeskCode As GBasic.GBString, ByVal filtersFromString As System.Collections.Generic.Dictionary(Of String, GBasic.GBString), ByVal sortDirections As System.Collections.Generic.Dictionary(Of String, GBasic.GDeclaration.ESortDirection), ByVal objectId As String, ByVal limitedIds As GBasic.GCollectionGBString) As Integer
        ' Returns the 1-based page that holds objectId under the same filters and sort as
        ' UpdateObjectsPadTable. It returns -1 when the id is empty, is not found exactly once in
        ' the view, or the page query fails.
        If String.IsNullOrEmpty(objectId) Then
            Return -1
        End If
        Dim filteredObjectsNumber As Integer
        Dim fromClause As System.Text.StringBuilder
        Dim priceGroupKeyCode As GBasic.GBString
        Dim priceGroupCompanyCode As GBasic.GBString
        Dim idValue As GBasic.GBString
        Dim nameValue As GBasic.GBString
        Dim maxRows As Integer
        Dim findMaxRows As Integer
        Dim pagesNumberRequest As System.Text.StringBuilder
        Dim data As GBasic.GMDBResultSet
        Dim orderByClause As System.Text.StringBuilder
        Dim pageRequest As System.Text.StringBuilder
        Dim findRequest As System.Text.StringBuilder
        Dim pageData As GBasic.GMDBResultSet
        Dim reverseOrderByClause As System.Text.StringBuilder
        Dim selectClause As New System.Text.StringBuilder
        orderByClause = New System.Text.StringBuilder
        reverseOrderByClause = New System.Text.StringBuilder
        Dim tableName As String
        Dim innerSortCondition As System.Text.StringBuilder
        Dim orValue As System.Text.StringBuilder
        Dim whereClause As New System.Text.StringBuilder

        BuildObjectsPadRequest(companyCode, cashDeskCode, filtersFromString, sortDirections, limitedIds, True, selectClause, orderByClause, reverseOrderByClause, whereClause)
        tableName = GetPriceGroupsViewTableName(companyCode, cashDeskCode)
        fromClause = New System.Text.StringBuilder(" FROM " & tableName)
        data = Nothing
        Dim key As String
        Dim requestPart As String
        Dim suffix As String
        Dim sortValue As GBasic.GBString
        Dim filterValue As String
        'Retrieve values from tables that we'll use to filter results.
        findRequest = New System.Text.StringBuilder("SELECT * FROM " & tableName & " WHERE " & tableName & ".Id " & New GBasic.GBString(objectId).VBtoSQLEgal)
        findMaxRows = -1
        idValue = New GBasic.GBString
        priceGroupCompanyCode = New GBasic.GBString
        priceGroupKeyCode = New GBasic.GBString
        nameValue = New GBasic.GBString

        ' findMaxRows must be exactly 1, so a missing or duplicated Id returns -1 before any
        ' paging is attempted.
        If GGlobal.MDB.ExecuteQueryWithResult(findRequest.ToString, data, findMaxRows) AndAlso findMaxRows = 1 Then
            idValue.SQLToVB(data.rdoColumns("Id"))
            priceGroupCompanyCode.SQLToVB(data.rdoColumns("MyCompanyCode"))
            priceGroupKeyCode.SQLToVB(data.rdoColumns("MyCode"))
            nameValue.SQLToVB(data.rdoColumns("Label"))
        Else
            'Error treatment
            Return -1
        End If
        'Release result set from memory
        If Not data Is Nothing Then
            data.Close()
        End If

        'The number of pages changes if a filter or a new row is added
        pagesNumberRequest = New System.Text.StringBuilder("(SELECT COUNT(*) FROM " & tableName)
        ' This is appended as a final AND: exactly one row of the view must have objectId under
        ' the same filters. An object that the filters exclude therefore yields no rows, and page
        ' 1 is returned.
        If whereClause.Length > 0 Then
            pagesNumberRequest.Insert(0, " AND ")
            pagesNumberRequest.Append(whereClause.ToString & " AND ")
        Else
            pagesNumberRequest.Insert(0, " WHERE ")
            pagesNumberRequest.Append(" WHERE ")
        End If
        pagesNumberRequest.Append("Id" & New GBasic.GBString(objectId).VBtoSQLEgal & ")=1")

        pageRequest = New System.Text.StringBuilder
        innerSortCondition = New System.Text.StringBuilder
        orValue = New System.Text.StringBuilder

        ' This builds the condition "sorts before the object". Either the first key precedes the
        ' object's value, or it is equal and the second key precedes, and so on. Ascending keys
        ' use < and descending keys use >. The final OR term, all keys equal and Id ≤ the object's
        ' Id, counts the object itself. The number of matching rows then gives the page in steps
        ' of 50.
        If Not sortDirections Is Nothing AndAlso sortDirections.Count > 0 Then
            For Each key In sortDirections.Keys
                If innerSortCondition.Length > 0 Then innerSortCondition.Append(" AND ")

                suffix = tableName & "." & QuoteIdentifier(key)
                sortValue = New GBasic.GBString
                Select Case key
                    Case "MyCode" : sortValue = priceGroupKeyCode
                    Case "MyCompanyCode" : sortValue = priceGroupCompanyCode
                    Case "Label" : sortValue = nameValue
                End Select
                filterValue = CStr(IIf(Not sortValue Is Nothing, sortValue.TranslateLikeCriteria(False), Nothing))
                If Not filterValue Is Nothing AndAlso filterValue.Length = 1 Then
                    filterValue = "'" & filterValue & "'"
                End If
                requestPart = CStr(suffix + IIf(sortDirections.Item(key) = GBasic.GDeclaration.ESortDirection.Ascending, "<", ">") + IIf(Not filterValue Is Nothing, filterValue, Nothing))
                If orValue.Length > 0 Then
                    requestPart = " OR (" & innerSortCondition.ToString & requestPart & ")"
                End If
                orValue.Append(requestPart)
                innerSortCondition.Append(suffix.ToString & sortValue.VBtoSQLEgal)
            Next
        End If

        If innerSortCondition.Length > 0 Then
            innerSortCondition.Append(" AND")
        End If
        ' The Id tie-break closes the condition, also without sort keys, where the rows are in Id
        ' order alone.
        If orValue.Length > 0 Then
            orValue.Append(" OR ")
        End If
        orValue.Append("(" & innerSortCondition.ToString)
        orValue.Append(" " & tableName & ".Id <= " & idValue.TranslateLikeCriteria(False) & ")")
        If whereClause.Length > 0 Then
            whereClause.Append(" AND (" & orValue.ToString & ")")
        Else
            whereClause.Append(orValue.ToString)
        End If

        pageRequest.Append("SELECT " & tableName & ".Id " _
            & fromClause.ToString & whereClause.ToString & pagesNumberRequest.ToString)

        filteredObjectsNumber = -1
        pageData = Nothing
        maxRows = -1

        If GGlobal.MDB.ExecuteQueryWithResult(pageRequest.ToString, pageData, maxRows) Then
            If Not pageData Is Nothing Then
                pageData.Close()
            End If
            ' maxRows is the count of rows up to and including the object. A count of 0 gives page
            ' 1, 100 gives page 2, and 101 gives page 3.
            If maxRows = 0 Then
                Return 1
            End If
            If maxRows Mod 50 = 0 Then
                Return maxRows \ 50
            End If
            Return maxRows \ 50 + 1
        End If
        'Error treatment
        If Not pageData Is Nothing Then
            pageData.Close()
        End If
        Return filteredObjectsNumber
    End Function

    ''' <summary>
    ''' With createView set, the view is rebuilt on every call before the clauses are built.
    ''' sortDirections must not be Nothing, because it is iterated without a test. The WHERE clause
    ''' always opens with the company test, and filters are LIKE tests joined by AND inside
    ''' parentheses.
    ''' </summary>
    Private Function BuildObjectsPadRequest(ByVal companyCode As GBasic.GBString, ByVal cashDeskCode As GBasic.GBString, ByVal filtersFromString As System.Collections.Generic.Dictionary(Of String, GBasic.GBString), ByVal sortDirections As System.Collections.Generic.Dictionary(Of String, GBasic.GDeclaration.ESortDirection), ByVal limitedIds As GBasic.GCollectionGBString, ByVal createView As Boolean, ByRef selectClause As System.Text.StringBuilder, ByRef orderByClause As System.Text.StringBuilder, ByRef reverseOrderByClause As System.Text.StringBuilder, ByRef whereClause As System.Text.StringBuilder) As Boolean
        If createView AndAlso Not CreatePriceGroupsView(companyCode, cashDeskCode, limitedIds) Then
            Return False
        End If
        Dim company As GCompany
        Dim tableName As String = GetPriceGroupsViewTableName(companyCode, cashDeskCode)
        Dim filtersWhereClause As System.Text.StringBuilder
        Dim key As String
        Dim filterKey As String

        selectClause = New System.Text.StringBuilder("SELECT " & tableName _
            & ".Id," & tableName & ".Label,")

        'Ajout de la colonne Codif bi et multi societe
        company = GDataProxy.GetCompany(companyCode)
        ' The company column is added to the select list only for companies with
        ' IsOtherConfigSuppliers.
        If Not company Is Nothing AndAlso company.IsOtherConfigSuppliers Then
            selectClause.Append(tableName & ".MyCompanyCode,")
        End If
        selectClause.Append(tableName & ".MyCode")
        orderByClause = New System.Text.StringBuilder
        reverseOrderByClause = New System.Text.StringBuilder
        For Each key In sortDirections.Keys
            If orderByClause.Length > 0 Then orderByClause.Append(", ")
            If reverseOrderByClause.Length > 0 Then reverseOrderByClause.Append(", ")
            orderByClause.Append(tableName & "." & QuoteIdentifier(key))
            reverseOrderByClause.Append(tableName & "." & QuoteIdentifier(key))
            If sortDirections.Item(key) = GBasic.GDeclaration.ESortDirection.Descending Then
                orderByClause.Append(" DESC")
                reverseOrderByClause.Append(" ASC")
            Else
                orderByClause.Append(" ASC")
                reverseOrderByClause.Append(" DESC")
            End If
        Next
        'Not used but we must add it anyway for page count
        If orderByClause.Length > 0 Then orderByClause.Append(", ")
        If reverseOrderByClause.Length > 0 Then reverseOrderByClause.Append(", ")
        ' Id closes both orders so that no two rows tie. TOP windows and their reversals then
        ' split pages with no overlap or gap, and GetObjectsPadPage can rely on Id as the last
        ' comparison.
        orderByClause.Append(tableName & ".Id ASC")
        reverseOrderByClause.Append(tableName & ".Id DESC")
        orderByClause.Insert(0, " ORDER BY ")
        reverseOrderByClause.Insert(0, " ORDER BY ")
        filtersWhereClause = New System.Text.StringBuilder
        If Not filtersFromString Is Nothing AndAlso filtersFromString.Count > 0 Then
            For Each filterKey In filtersFromString.Keys
                If filtersWhereClause.Length > 0 Then
                    filtersWhereClause.Append(" AND ")
                End If
                ' Every filter key gets a LIKE test, including keys whose value is empty.
                filtersWhereClause.Append(tableName & "." & QuoteIdentifier(filterKey) & " LIKE " & filtersFromString.Item(filterKey).TranslateLikeCriteria(False))
            Next
        End If
        If filtersWhereClause.Length > 0 Then
            filtersWhereClause.Insert(0, " AND (")
            filtersWhereClause.Append(")")
        End If
        ' MyCompanyCode is a column of the view, so this test works whether or not the column is
        ' selected.
        whereClause = New System.Text.StringBuilder(" WHERE " & tableName & ".MyCompanyCode ")
        whereClause.Append(companyCode.VBtoSQLEgal)
        whereClause.Append(filtersWhereClause.ToString)
        Return True
    End Function

    Private Function CreatePriceGroupsView(ByVal companyCode As GBasic.GBString, ByVal cashDeskCode As GBasic.GBString, ByVal limitedIds As GBasic.GCollectionGBString) As Boolean
        ' limitedIds set to Nothing means no restriction. An empty collection adds 1=2, which
        ' gives an empty view. Otherwise only the listed Ids remain.
        Dim limitedIdsValues As New System.Text.StringBuilder
        If limitedIds IsNot Nothing Then
            If limitedIds.Count > 0 Then
                For Each idTemp As GBasic.GBString In limitedIds
                    If limitedIdsValues.Length > 0 Then limitedIdsValues.Append(", ")
                    limitedIdsValues.Append(idTemp.VBtoSQL)
                Next
                limitedIdsValues.Insert(0, "'" & GBasic.GGBasic.FormatId(New GBasic.GBString("' & RTRIM(CompanyCode) & '"), New GBasic.GBString("' & RTRIM(Code)")) & " IN (")
                limitedIdsValues.Append(")")
            Else
                limitedIdsValues.Append("1=2")
            End If
            limitedIdsValues.Insert(0, " AND ")
        End If

        Dim selectClausePart As New System.Text.StringBuilder("SELECT ")
        selectClausePart.Append("'" & GBasic.GGBasic.FormatId(New GBasic.GBString("' & RTRIM(CompanyCode) & '"), New GBasic.GBString("' + RTRIM(Code)")) & " AS Id, ")
        selectClausePart.Append("Label, RTRIM(CompanyCode) AS MyCompanyCode, RTRIM(Code) AS MyCode")

        Dim fromClausePart As New System.Text.StringBuilder(" FROM PriceGroup")
        Dim whereClausePart As New System.Text.StringBuilder(" WHERE CompanyCode " & companyCode.VBtoSQLEgal)

        If limitedIdsValues.Length > 0 Then whereClausePart.Append(limitedIdsValues)

        Dim tableName As String = GetPriceGroupsViewTableName(companyCode, cashDeskCode)

        'Delete Reader Table (Or View)
        If GGlobal.MDB.BaseType = GBasic.GDeclaration.EDBDriverType.EDDriverADOAccess Then
            ' The drop result is ignored so that the first call, when no view exists yet, still
            ' goes on to create it. On Access the object is dropped as a table.
            GGlobal.MDB.ExecuteQuery("DROP TABLE " & tableName)
        ElseIf GGlobal.MDB.BaseType = GBasic.GDeclaration.EDBDriverType.EDBSQLServer Then
            GGlobal.MDB.ExecuteQuery("DROP VIEW " & tableName)
        End If

        Dim createViewRequest As New System.Text.StringBuilder("CREATE VIEW " & tableName & " AS ")
        createViewRequest.Append("(" & selectClausePart.ToString _
                & fromClausePart.ToString & whereClausePart.ToString & ")")
        If Not GGlobal.MDB.ExecuteQuery(createViewRequest.ToString) Then
            Return False
        End If
        Return True
    End Function
    Private Function GetPriceGroupsViewTableName(ByVal companyCode As GBasic.GBString, ByVal cashDeskCode As GBasic.GBString) As String
        ' There is one view per company and cash desk: company C1 with cash desk K2 gives
        ' [PriceGroupsViewC1_K2]. Callers that share both codes share the view, and each rebuild
        ' replaces it for all of them.
        Return QuoteIdentifier("PriceGroupsView" & companyCode.Value & "_" & cashDeskCode.Value)
    End Function
    Private Function QuoteIdentifier(ByVal name As String) As String
        ' Wraps the name in brackets and doubles any ], so a]b becomes [a]]b].
        Return "[" & name.Replace("]", "]]") & "]"
    End Function
    Private Function ExistAtLeastOneFilter(ByVal filtersFromString As System.Collections.Generic.Dictionary(Of String, GBasic.GBString)) As Boolean
        ' Only a non-empty value counts as a filter, so a dictionary holding only empty values is
        ' treated as no filter. Values must not be Nothing.
        ExistAtLeastOneFilter = False
        If Not ExistAtLeastOneFilter AndAlso Not filtersFromString Is Nothing AndAlso filtersFromString.Count > 0 Then
            For Each objectTemp As String In filtersFromString.Keys
                ExistAtLeastOneFilter = Not String.IsNullOrEmpty(filtersFromString.Item(objectTemp).Value)
                If ExistAtLeastOneFilter = True Then
                    Exit For
                End If
            Next
        End If
    End Function
#End Region

End Class
