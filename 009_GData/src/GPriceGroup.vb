' Holds one price group record in memory and sends lookups, saves and deletions to the MPriceGroup
' and MLocalizedLabel modules and to GDI. Callers set the properties, then call AddNew, Update or
' Delete; each runs a private validation chain first and calls the storage module only when every
' check passes. A failed check reports through GDI.Error.Init with this class's domain and an
' EError number. Shared helpers build selection lists from the PriceGroup table, leaving out the
' reserved group code. Other shared helpers resolve a display label by trying the requested
' language, then the default language, then the stored Label.
Option Strict Off
Option Explicit On
Imports GBasic
Imports GDevice
Imports GSafe
<Serializable()> Public Class GPriceGroup

	''' <summary>
	''' Error numbers passed to GDI.Error.Init. The values are explicit and not in declaration
	''' order: no member has 7 or 8, and EStandardPriceGroup, declared last, is 6.
	''' </summary>
	Private Enum EError
		EMandatoryCompanyCode = 0  ' Mandatory company code
		EMandatoryCode = 1  ' Mandatory code
		EMandatoryLabel = 2  ' Mandatory label
		EMandatoryType = 3  ' Mandatory type
		EMandatoryCalendar = 4  ' Mandatory calendar
		EMandatoryBPriceGroup = 5  ' Mandatory BPriceGroup
		' Possibles Errors
		EValidateTicketGroup = 9  ' Ticket Group does not exists
		EValidateBPriceGroup = 10  ' BPricegroup code does not exists
		EValidateCalendar = 11  ' Calendar does not exists
		EValidateCopyPricesCalendar = 12  ' Not accurate calendar
		EValidateCopyPricesCompanycode = 13  ' Copy prices on the same company only
		ELinkPeriodTypeBadType = 14  ' The PG must be a discount category to link P/T
		ELinkPeriodTypeBadCompany = 15  ' The PG must belong to the same company than the P/T
		ELinkPeriodTypeBadCal = 16  ' The P/t and the discount category must belong to the same calendar 
		EValidateCopyPricesType = 17  ' Copy prices on the same type only
		EValidateCopyDiscountCompanycode = 18  ' Copy discount on the same company only
		EValidateCopyDiscountCalendar = 19  ' Same calendar to copy discounts
		EValidateCopyDiscountType = 20  ' Copy discount on the same Type only
		''' <summary>
		''' Raised by ValidateDelete when this group's code equals the PriceGroup_Code of its
		''' company.
		''' </summary>
		EStandardPriceGroup = 6
	End Enum

	''' <summary>
	''' Sent with every error this class raises, so the EError number is read against this class's
	''' domain.
	''' </summary>
	Private Const MyDomain As EGDDomain = GDeclaration.EGDDomain.EGDDGPriceGroup

	Private mvarUpdateDate As New GBDate
	Private mvarInsertDate As New GBDate
	Private mvarCompanyCode As New GBString
	Private mvarCode As New GBString
	Private mvarLabel As New GBString
	''' <summary>
	''' The constructor sets this to EStatus.EVALID; no check here reads it.
	''' </summary>
	Private mvarStatus As Byte ' TStatus (read by VB6 as Integer)
	Private mvarExclusive As New GBBoolean
	''' <summary>
	''' Drives Mandatory: EPGTNone is rejected for any non-reserved code, and EPGDiscount also
	''' requires both base price group fields.
	''' </summary>
	Private mvarPGType As EPriceGroupType
	Private mvarGroup_CompanyCode As New GBString
	Private mvarGroup_Type As New GBString
	Private mvarGroup_Code As New GBString
	''' <summary>
	''' Base price group reference; Mandatory requires it only for discount groups with a
	''' non-reserved code.
	''' </summary>
	Private mvarBPriceGroup_CompanyCode As New GBString
	Private mvarBPriceGroup_Code As New GBString
	''' <summary>
	''' Calendar reference; for a non-reserved code, Mandatory requires both this field and
	''' Calendar_Code to be non-empty.
	''' </summary>
	Private mvarCalendar_CompanyCode As New GBString
	Private mvarCalendar_Code As New GBString
	Private mvarCalendar_Type As ECalendarType
	Private mvarSale As New GBBoolean
	Private mvarLoyalty As New GBBoolean
	Private mvarExternalRef As New GBString
    ''' <summary>
    ''' Not set in Class_Initialize_Renamed, so a new object starts at the Long default of 0.
    ''' </summary>
    Private mvarSortOrder As Long


    ''' <summary>
    ''' Lists this company's price groups with the code shown; MakeItemListWithoutCode differs only
    ''' by passing False for displayCode.
    ''' </summary>
    Public Shared Function MakeItemList(ByVal Company As GCompany, ByVal WithSuppliers As Boolean) As GItemList
        Return MakeItemList_(Company, WithSuppliers, True)
    End Function

    Public Shared Function MakeItemListWithoutCode(ByVal Company As GCompany, ByVal WithSuppliers As Boolean) As GItemList
        Return MakeItemList_(Company, WithSuppliers, False)
    End Function

    ''' <summary>
    ''' The SQL filters CompanyCode with the company's ConfigCodeToSQLEgal clause (widened by
    ''' WithSuppliers), excludes the reserved group through VBtoSQLDiff, and sorts by Code then
    ''' CompanyCode. The Code, CompanyCode and Label column names are passed to the list builder to
    ''' match that SELECT.
    ''' </summary>
    Private Shared Function MakeItemList_(ByVal Company As GCompany, ByVal WithSuppliers As Boolean, ByVal displayCode As Boolean) As GItemList
        Return GItemList.MakeListCodeAndCompany(MDB, True, Company.IsOtherConfigSuppliers(), "Select Code, CompanyCode, Label " & _
                            "FROM PriceGroup " & _
                            "WHERE CompanyCode" & Company.ConfigCodeToSQLEgal(WithSuppliers) & _
                            " AND Code" & GDI.ReservedPriceGroup.VBtoSQLDiff() & " " & _
                            "ORDER BY Code, CompanyCode", _
                            "Code", "CompanyCode", "Label", displayCode, 5)
    End Function

    ''' <summary>
    ''' Same query without any company filter; the third argument is True only when GDI reports more
    ''' than one company.
    ''' </summary>
    Public Shared Function MakeItemListAllCompanies() As GItemList
        Return GItemList.MakeListCodeAndCompany(MDB, True, (GDI.NumberOfCompany > 1), _
                            "Select Code, CompanyCode, Label FROM PriceGroup " & _
                            "WHERE Code" & GDI.ReservedPriceGroup.VBtoSQLDiff() & " ORDER BY Code, CompanyCode", _
                            "Code", "CompanyCode", "Label", True, 5)
    End Function

    ''' <summary>
    ''' Builds a new pair from the current string values on every call, so a pair returned earlier
    ''' keeps the codes as they were then.
    ''' </summary>
    Public ReadOnly Property PriceGroupCodeAndCompany() As GCodeAndCompany
        Get
            Return New GCodeAndCompany(Code.Value, CompanyCode.Value)
        End Get
    End Property

    Public Property SortOrder() As Long
        Get
            SortOrder = mvarSortOrder
        End Get
        Set(ByVal Value As Long)
            mvarSortOrder = Value
        End Set
    End Property

    Public Property ExternalRef() As GBasic.GBString
        Get
            ExternalRef = mvarExternalRef
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarExternalRef = Value
        End Set
    End Property

    ''' <summary>
    ''' Starts False; no validation here reads it.
    ''' </summary>
    Public Property Exclusive() As GBasic.GBBoolean
        Get
            Exclusive = mvarExclusive
        End Get
        Set(ByVal Value As GBasic.GBBoolean)
            mvarExclusive = Value
        End Set
    End Property

    ''' <summary>
    ''' Must be non-empty for non-reserved codes. ValidateCopyPrices compares this code, and not the
    ''' calendar company code, with the source group's.
    ''' </summary>
    Public Property Calendar_Code() As GBasic.GBString
        Get
            Calendar_Code = mvarCalendar_Code
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarCalendar_Code = Value
        End Set
    End Property

    Public Property Calendar_CompanyCode() As GBasic.GBString
        Get
            Calendar_CompanyCode = mvarCalendar_CompanyCode
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarCalendar_CompanyCode = Value
        End Set
    End Property

    ''' <summary>
    ''' Starts True, the only flag here with a true default.
    ''' </summary>
    Public Property Sale() As GBasic.GBBoolean
        Get
            Sale = mvarSale
        End Get
        Set(ByVal Value As GBasic.GBBoolean)
            mvarSale = Value
        End Set
    End Property

    ''' <summary>
    ''' Not set in Class_Initialize_Renamed and not checked by any validation here.
    ''' </summary>
    Public Property Calendar_Type() As ECalendarType
        Get
            Calendar_Type = mvarCalendar_Type
        End Get
        Set(ByVal Value As ECalendarType)
            mvarCalendar_Type = Value
        End Set
    End Property

    ''' <summary>
    ''' For a discount group, ValidateLinkPeriodType looks this code up under this group's own
    ''' CompanyCode, not under BPriceGroup_CompanyCode.
    ''' </summary>
    Public Property BPriceGroup_Code() As GBasic.GBString
        Get
            BPriceGroup_Code = mvarBPriceGroup_Code
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarBPriceGroup_Code = Value
        End Set
    End Property

    Public Property BPriceGroup_CompanyCode() As GBasic.GBString
        Get
            BPriceGroup_CompanyCode = mvarBPriceGroup_CompanyCode
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarBPriceGroup_CompanyCode = Value
        End Set
    End Property

    Public Property Group_Code() As GBasic.GBString
        Get
            Group_Code = mvarGroup_Code
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarGroup_Code = Value
        End Set
    End Property

    ''' <summary>
    ''' Group_CompanyCode, Group_Type and Group_Code are not checked by the validation chain,
    ''' because ValidateTicketGroup returns True unconditionally.
    ''' </summary>
    Public Property Group_Type() As GBasic.GBString
        Get
            Group_Type = mvarGroup_Type
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarGroup_Type = Value
        End Set
    End Property

    Public Property Group_CompanyCode() As GBasic.GBString
        Get
            Group_CompanyCode = mvarGroup_CompanyCode
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarGroup_CompanyCode = Value
        End Set
    End Property

    Public Property PGType() As EPriceGroupType
        Get
            PGType = mvarPGType
        End Get
        Set(ByVal Value As EPriceGroupType)
            mvarPGType = Value
        End Set
    End Property

    Public Property Loyalty() As GBasic.GBBoolean
        Get
            Loyalty = mvarLoyalty
        End Get
        Set(ByVal Value As GBasic.GBBoolean)
            mvarLoyalty = Value
        End Set
    End Property

    Public Property Status() As Byte
        ' TStatus (read by VB6 as Integer)
        Get
            Status = mvarStatus
        End Get
        Set(ByVal Value As Byte)
            ' TStatus (read by VB6 as Integer)
            mvarStatus = Value
        End Set
    End Property

    Public Property Label() As GBasic.GBString
        Get
            Label = mvarLabel
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarLabel = Value
        End Set
    End Property

    ''' <summary>
    ''' Compared with GDI.ReservedPriceGroup to relax Mandatory; together with CompanyCode it also
    ''' keys every localized label call.
    ''' </summary>
    Public Property Code() As GBasic.GBString
        Get
            Code = mvarCode
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarCode = Value
        End Set
    End Property

    ''' <summary>
    ''' Must be non-empty. ValidateDelete uses it to load the owning company.
    ''' </summary>
    Public Property CompanyCode() As GBasic.GBString
        Get
            CompanyCode = mvarCompanyCode
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarCompanyCode = Value
        End Set
    End Property

    ''' <summary>
    ''' Set to Now by the constructor; neither AddNew nor its validation changes it here.
    ''' </summary>
    Public Property InsertDate() As GBasic.GBDate
        Get
            InsertDate = mvarInsertDate
        End Get
        Set(ByVal Value As GBasic.GBDate)
            mvarInsertDate = Value
        End Set
    End Property

    ''' <summary>
    ''' Set to Now by the constructor, and again by ValidateUpdate once the checks pass but before
    ''' the storage call. A failed storage call therefore still leaves the new time on the object.
    ''' </summary>
    Public Property UpdateDate() As GBasic.GBDate
        Get
            UpdateDate = mvarUpdateDate
        End Get
        Set(ByVal Value As GBasic.GBDate)
            mvarUpdateDate = Value
        End Set
    End Property

    ''' <summary>
    ''' Passes this instance to MPriceGroup with the two key values; the Boolean result comes
    ''' straight from the module.
    ''' </summary>
    Public Function Find(ByRef CompanyCode As GBString, ByRef Code As GBString) As Boolean
        Find = MPriceGroup.FindPriceGroup(CompanyCode, Code, Me)
    End Function

    ''' <summary>
    ''' Always passes True for WithCompanySuppliers.
    ''' </summary>
    <Obsolete()>
    Public Function FindFirst(ByVal CompanyCode As GBString) As Boolean
        'PH370
        Return GDI.FindFirstPriceGroup(CompanyCode, True, Me)
    End Function

    ''' <summary>
    ''' The code-string overload goes through GDI, while the GCompany overload below goes through
    ''' MPriceGroup; both hand this instance over.
    ''' </summary>
    Public Function FindFirst(ByVal CompanyCode As GBString, ByVal WithCompanySuppliers As Boolean) As Boolean
        Return GDI.FindFirstPriceGroup(CompanyCode, WithCompanySuppliers, Me)
    End Function

    Public Function FindFirst(ByVal Company As GCompany, ByVal WithCompanySuppliers As Boolean) As Boolean
        Return MPriceGroup.FindFirst(Company, WithCompanySuppliers, Me)
    End Function

    ''' <summary>
    ''' Hands this instance to MPriceGroup.FindNext; the result comes straight from the module.
    ''' </summary>
    Public Function FindNext() As Boolean
        FindNext = MPriceGroup.FindNext(Me)
    End Function

    Public Shared Function FindByPriceCategoryExternalRef(ByVal ExternalRef As GBasic.GBString) As GGenericCollection(Of GPriceGroup)
        Return MPriceGroup.FindPriceGroupByPriceCategoryExternalRef(ExternalRef)
    End Function

    Public Shared Function FindByExternalRef(ByVal ExternalRef As GBasic.GBString) As GGenericCollection(Of GPriceGroup)
        Return MPriceGroup.FindPriceGroupByExternalRef(ExternalRef)
    End Function

    ''' <summary>
    ''' Validation runs first. MPriceGroup.AddNewPriceGroup is called only when it returns True, so
    ''' a validation failure leaves the stored data untouched. GCommit is passed on by reference.
    ''' </summary>
    Public Function AddNew(ByRef GCommit As Boolean) As Boolean
        AddNew = ValidateAddNew()
        If AddNew Then
            AddNew = MPriceGroup.AddNewPriceGroup(Me, GCommit)
        End If
    End Function

    ''' <summary>
    ''' Blocks deletion of the company's standard group before the module call; All and GCommit are
    ''' passed through unchanged.
    ''' </summary>
    Public Function Delete(ByRef All As Boolean, ByRef GCommit As Boolean) As Boolean
        Delete = ValidateDelete()
        If Delete Then
            Delete = MPriceGroup.DeletePriceGroup(Me, All, GCommit)
        End If
    End Function

    Public Function ControlLink(ByRef WithPriceGroup As Boolean, ByRef Codes As GBasic.GCollectionString) As Boolean
        ControlLink = MPriceGroup.ControlLink(Me, WithPriceGroup, Codes)
    End Function

    ''' <summary>
    ''' No validation runs here; the module call result is returned directly.
    ''' </summary>
    Public Function DeleteAllPrices(ByRef GCommit As Boolean) As Boolean
        DeleteAllPrices = MPriceGroup.DeleteAllPricesInPriceGroup(Me, GCommit)
    End Function

    ''' <summary>
    ''' Runs Mandatory and the base group check, which also refreshes UpdateDate, then stores
    ''' through MPriceGroup.UpdatePriceGroup.
    ''' </summary>
    Public Function Update(ByRef GCommit As Boolean) As Boolean
        Update = ValidateUpdate()
        If Update Then
            Update = MPriceGroup.UpdatePriceGroup(Me, GCommit)
        End If
    End Function

    Public Function CopyPrices(ByRef CopyPriceGroup As GPriceGroup, ByRef GCommit As Boolean) As Boolean
        ' Copy the prices from the priceGroup to Itself
        CopyPrices = ValidateCopyPrices(CopyPriceGroup)
        If CopyPrices Then
            ' Me is the target and CopyPriceGroup is the source; the last argument is an empty
            ' string.
            CopyPrices = MPriceGroup.CopyPrices(Me, CopyPriceGroup, GCommit, "")
        End If
    End Function

    Public Function FindPeriodType(ByRef DateValidity As GBasic.GBDate, ByRef PeriodType As GPeriodType) As Boolean
        FindPeriodType = MPriceGroup.FindPeriodType(Me, DateValidity, PeriodType)
    End Function

    Public Function FindPriceWithDateWithLinkTicket(ByVal Ticket As GTicket, ByVal Usage As Short, ByVal TCurrency_Code As GBasic.GBString, ByVal DateValidity As GBasic.GBDate, ByRef P As GBasic.GBDouble, ByRef PWithLinkTicket As GBasic.GBDouble) As Boolean
        ' The found prices come back through the ByRef P and PWithLinkTicket arguments; the
        ' Boolean reports whether the module succeeded.
        FindPriceWithDateWithLinkTicket = MPriceGroup.FindPriceWithDateWithLinkTicket(Me, Ticket, Usage, TCurrency_Code, DateValidity, P, PWithLinkTicket)
    End Function

    Public Function FindPriceWithDateWithLinkTicketWithoutDiscount(ByRef Ticket As GTicket, ByRef Usage As Short, ByRef TCurrency_Code As GBasic.GBString, ByRef DateValidity As GBasic.GBDate, ByRef P As GBasic.GBDouble, ByRef PWithLinkTicket As GBasic.GBDouble) As Boolean
        ' Same outputs as FindPriceWithDateWithLinkTicket, but every argument is passed by
        ' reference to the module.
        FindPriceWithDateWithLinkTicketWithoutDiscount = MPriceGroup.FindPriceWithDateWithLinkTicketWithoutDiscount(Me, Ticket, Usage, TCurrency_Code, DateValidity, P, PWithLinkTicket)
    End Function

    'PH51409
    Public Function FindPriceWithDate(ByVal Ticket As GTicket, ByVal Usage As Short, ByVal TCurrency_Code As GBasic.GBString, ByVal DateValidity As GBasic.GBDate, ByRef P As GBasic.GBDouble, ByVal ParamPriceGroup As Boolean) As Boolean
        ' ParamPriceGroup is passed to MPriceGroup unchanged; the price returns through P.
        FindPriceWithDate = MPriceGroup.FindPriceWithDate(Me, Ticket, Usage, TCurrency_Code, DateValidity, P, ParamPriceGroup)
    End Function

    ''' <summary>
    ''' Checks run in a fixed order. Each later test also requires Mandatory to still be True, so a
    ''' call raises at most one error. For example, CompanyCode "A" with empty Code and Label raises
    ''' only EMandatoryCode. The reserved code needs only company code, code and label.
    ''' </summary>
    Private Function Mandatory() As Boolean
        Mandatory = True
        If mvarCompanyCode.Value = "" Then
            GDI.Error.Init(MMessage, MyDomain, EError.EMandatoryCompanyCode, EErrorLevel.ELError, "GPriceGroup", "Mandatory", "", "", 0, "")
            Mandatory = False
        End If
        If Mandatory And mvarCode.Value = "" Then
            GDI.Error.Init(MMessage, MyDomain, EError.EMandatoryCode, EErrorLevel.ELError, "GPriceGroup", "Mandatory", "", "", 0, "")
            Mandatory = False
        End If
        If Mandatory And mvarLabel.Value = "" Then
            GDI.Error.Init(MMessage, MyDomain, EError.EMandatoryLabel, EErrorLevel.ELError, "GPriceGroup", "Mandatory", "", "", 0, "")
            Mandatory = False
        End If
        ' The reserved group is exempt from needing a type.
        If Mandatory And mvarCode.Value <> GDI.ReservedPriceGroup.Value And mvarPGType = GDeclaration.EPriceGroupType.EPGTNone Then
            GDI.Error.Init(MMessage, MyDomain, EError.EMandatoryType, EErrorLevel.ELError, "GPriceGroup", "Mandatory", "", "", 0, "")
            Mandatory = False
        End If
        ' For the reserved code, the calendar and base group checks are skipped entirely.
        If mvarCode.Value <> GDI.ReservedPriceGroup.Value Then 'PH80031
            If Mandatory And mvarCode.Value <> GDI.ReservedPriceGroup.Value And (mvarCalendar_CompanyCode.Value = "" Or mvarCalendar_Code.Value = "") Then
                GDI.Error.Init(MMessage, MyDomain, EError.EMandatoryCalendar, EErrorLevel.ELError, "GPriceGroup", "Mandatory", "", "", 0, "")
                Mandatory = False
            End If
            ' Example: PGType EPGDiscount with BPriceGroup_CompanyCode "A" and an empty
            ' BPriceGroup_Code raises EMandatoryBPriceGroup; any other type skips this test.
            If Mandatory And mvarCode.Value <> GDI.ReservedPriceGroup.Value And mvarPGType = GDeclaration.EPriceGroupType.EPGDiscount And (mvarBPriceGroup_CompanyCode.Value = "" Or mvarBPriceGroup_Code.Value = "") Then
                GDI.Error.Init(MMessage, MyDomain, EError.EMandatoryBPriceGroup, EErrorLevel.ELError, "GPriceGroup", "Mandatory", "", "", 0, "")
                Mandatory = False
            End If
        End If
    End Function

    ''' <summary>
    ''' Returns False without raising this class's error when the company is not found. Otherwise it
    ''' fails only when the company's PriceGroup_Code equals this group's Code.
    ''' </summary>
    Private Function ValidateDelete() As Boolean
        Dim aCompanycode As GCompany
        aCompanycode = New GCompany
        ValidateDelete = GDI.FindCompany(mvarCompanyCode, aCompanycode)
        ' Forbid removing the company's standard price group
        If ValidateDelete And aCompanycode.PriceGroup_Code.Value = mvarCode.Value Then
            GDI.Error.Init(MMessage, MyDomain, EError.EStandardPriceGroup, EErrorLevel.ELError, "GPriceGroup", "ValidateDelete", "", "", 0, "")
            ValidateDelete = False
        End If
    End Function

    ''' <summary>
    ''' Three ordered checks, and only the first failure raises: the type must be EPGDiscount, the
    ''' company codes must match, and then the base group's calendar code must equal the period
    ''' type's. The calendar compared is the base group's, not this group's. If the base group
    ''' lookup fails, the method returns False without raising a link error.
    ''' </summary>
    Private Function ValidateLinkPeriodType(ByRef PeriodType As GPeriodType) As Boolean
        Dim BPriceGroup As GPriceGroup
        BPriceGroup = New GPriceGroup
        ValidateLinkPeriodType = True
        'If not discount category
        If mvarPGType <> GDeclaration.EPriceGroupType.EPGDiscount Then
            GDI.Error.Init(MMessage, MyDomain, EError.ELinkPeriodTypeBadType, EErrorLevel.ELError, "GPriceGroup", "ValidateLinkPeriodType", "", "", 0, "")
            ValidateLinkPeriodType = False
            ' If not relative to the same company
        ElseIf mvarCompanyCode.Value <> PeriodType.CompanyCode.Value Then
            GDI.Error.Init(MMessage, MyDomain, EError.ELinkPeriodTypeBadCompany, EErrorLevel.ELError, "GPriceGroup", "ValidateLinkPeriodType", "", "", 0, "")
            ValidateLinkPeriodType = False
            ' If not the same Calendar 
        Else
            ValidateLinkPeriodType = GDI.FindPriceGroup(mvarCompanyCode, mvarBPriceGroup_Code, BPriceGroup)
            If ValidateLinkPeriodType AndAlso BPriceGroup.Calendar_Code.Value <> PeriodType.Calendar_Code.Value Then
                GDI.Error.Init(MMessage, MyDomain, EError.ELinkPeriodTypeBadCal, EErrorLevel.ELError, "GPriceGroup", "ValidateLinkPeriodType", "", "", 0, "")
                ValidateLinkPeriodType = False
            End If
        End If
    End Function

    ''' <summary>
    ''' Does not rerun the ticket group or calendar checks that AddNew runs.
    ''' </summary>
    Private Function ValidateUpdate() As Boolean
        ValidateUpdate = Mandatory()
        If ValidateUpdate Then ValidateUpdate = ValidateBPriceGroup()
        If ValidateUpdate Then UpdateDate.Value = Now
    End Function

    ''' <summary>
    ''' Each step runs only when every earlier step passed. Mandatory is the only step here that can
    ''' fail, because the other three return True unconditionally.
    ''' </summary>
    Private Function ValidateAddNew() As Boolean
        ValidateAddNew = Mandatory()
        If ValidateAddNew Then ValidateAddNew = ValidateTicketGroup()
        If ValidateAddNew Then ValidateAddNew = ValidateCalendar()
        If ValidateAddNew Then ValidateAddNew = ValidateBPriceGroup()
    End Function

    Private Function ValidateTicketGroup() As Boolean

        ' Returns True unconditionally, so the Group_* fields are never checked at this point.
        ValidateTicketGroup = True 'PH10709 Remove validation
    End Function

    Private Function ValidateBPriceGroup() As Boolean
        ' Returns True unconditionally; the base group requirement is enforced only by Mandatory.
        ValidateBPriceGroup = True
    End Function

    Public Function FindProductTypes(ByRef ProductTypes As GCollectionGProductType) As Boolean
        ' Passes this group and the ByRef collection to MPriceGroup; the result is the module's
        ' Boolean.
        FindProductTypes = MPriceGroup.FindProductTypes(Me, ProductTypes)
    End Function

    Public Function FindCustomerTypes(ByVal ProductType_CompanyCode As GBasic.GBString, ByVal ProductType_Code As GBasic.GBString, ByVal Unit_CompanyCode As GBasic.GBString, ByVal Unit_Code As GBasic.GBString, ByVal Usage As Short, ByRef CustomerTypes As GCollectionGCustomerType) As Boolean
        ' The product type, unit and usage values narrow the search made by MPriceGroup for this
        ' group.
        FindCustomerTypes = MPriceGroup.FindCustomerTypes(Me, ProductType_CompanyCode, ProductType_Code, Unit_CompanyCode, Unit_Code, Usage, CustomerTypes)
    End Function

    Public Function FindUnits(ByVal ProductType_CompanyCode As GBasic.GBString, ByVal ProductType_Code As GBasic.GBString, ByRef Units As GCollectionGUnit) As Boolean
        ' The product type selects which units MPriceGroup returns for this group.
        FindUnits = MPriceGroup.FindUnits(Me, ProductType_CompanyCode, ProductType_Code, Units)
    End Function

    Public Function FindValidities(ByVal ProductType_CompanyCode As GBasic.GBString, ByVal ProductType_Code As GBasic.GBString, ByVal Unit_CompanyCode As GBasic.GBString, ByVal Unit_Code As GBasic.GBString, ByRef Validities As GBasic.GCollectionInteger) As Boolean
        ' The validities come back as an integer collection through the ByRef argument.
        FindValidities = MPriceGroup.FindValidities(Me, ProductType_CompanyCode, ProductType_Code, Unit_CompanyCode, Unit_Code, Validities)
    End Function

    Public Function FindProducts(ByRef Products As GCollectionGTicket) As Boolean
        ' Delegates to MPriceGroup, which fills the ByRef ticket collection for this group.
        FindProducts = MPriceGroup.FindProducts(Me, Products)
    End Function

    Public Function FindFirstTicket(ByRef Ticket As GTicket) As Boolean
        ' FindFirstTicket and FindNextTicket both pass this group and the caller's Ticket object
        ' to MPriceGroup.
        FindFirstTicket = MPriceGroup.FindFirstTicket(Me, Ticket)
    End Function

    Public Function FindNextTicket(ByRef Ticket As GTicket) As Boolean
        FindNextTicket = MPriceGroup.FindNextTicket(Me, Ticket)
    End Function

    Private Function ValidateCopyPrices(ByRef CopyPriceGroup As GPriceGroup) As Boolean
        ' Starts at True, so the calendar comparison always runs.
        ValidateCopyPrices = True
        If ValidateCopyPrices Then
            ' Example: a target calendar "C1" with a source calendar "C2" raises
            ' EValidateCopyPricesCalendar, with "C1" as the message parameter.
            If mvarCalendar_Code.Value <> CopyPriceGroup.Calendar_Code.Value Then
                ' Test the same calendar
                GDI.Error.Init(MMessage, MyDomain, EError.EValidateCopyPricesCalendar, EErrorLevel.ELError, "GPriceGroup", "ValidateCopyPrices", mvarCalendar_Code.Value, "", 0, "")
                ValidateCopyPrices = False
            End If
        Else
            GDI.Error.Init(MMessage, MyDomain, EError.EValidateCopyPricesType, EErrorLevel.ELError, "GPriceGroup", "ValidateCopyPrices", mvarCode.Value, "", 0, "")
            ValidateCopyPrices = False
        End If
    End Function

    Private Function ValidateCalendar() As Boolean
        ' Returns True unconditionally; calendar presence is enforced only by Mandatory.
        ValidateCalendar = True
    End Function

    Public Function IsLinkTicketGroup(ByRef TCode As GBasic.GBString, ByRef TU As Short) As Boolean
        ' TCode and TU are passed by reference to MPriceGroup together with this group.
        IsLinkTicketGroup = MPriceGroup.IsLinkTicketGroup(Me, TCode, TU)
    End Function

    ''' <summary>
    ''' Sets the defaults for a new object: empty codes and label, both dates Now, status EVALID,
    ''' type EPGTNone, and Sale True with Exclusive and Loyalty False.
    ''' </summary>
    Private Sub Class_Initialize_Renamed()
        mvarUpdateDate.Value = Now
        mvarInsertDate.Value = Now
        mvarCompanyCode.Value = ""
        mvarCode.Value = ""
        mvarLabel.Value = ""
        mvarStatus = EStatus.EVALID
        mvarPGType = EPriceGroupType.EPGTNone
        mvarGroup_CompanyCode.Value = ""
        mvarGroup_Type.Value = ""
        mvarGroup_Code.Value = ""
        mvarBPriceGroup_CompanyCode.Value = ""
        mvarBPriceGroup_Code.Value = ""
        mvarCalendar_CompanyCode.Value = ""
        mvarCalendar_Code.Value = ""
        mvarExclusive.Value = False
        mvarSale.Value = True
        mvarLoyalty.Value = False
    End Sub

    Public Sub New()
        MyBase.New()
        ' The defaults must be applied here, since no other constructor exists to set them.
        Class_Initialize_Renamed()
    End Sub

    Public Function DeleteLocalizedLabels(ByVal GCommit As Boolean) As Boolean
        ' Deletes labels in every language for this group, keyed by CompanyCode, Code, the
        ' constant 0 and the EPriceGroup object type. The same key is used by every label method
        ' in this class.
        DeleteLocalizedLabels = MLocalizedLabel.DeleteAll( _
            CompanyCode, _
            Code, _
            0, _
            GDeclaration.ELocalizationObjectType.EPriceGroup, _
            GCommit)
    End Function

    Public Function DeleteLocalizedLabel(ByVal Language As GDeclaration.EListLanguage, ByVal GCommit As Boolean) As Boolean
        ' Same key as DeleteLocalizedLabels, narrowed to one Language.
        DeleteLocalizedLabel = MLocalizedLabel.DeleteAll( _
            CompanyCode, _
            Code, _
            0, _
            GDeclaration.ELocalizationObjectType.EPriceGroup, _
            Language, _
            GCommit)
    End Function

    Public Function AddNewLocalizedLabel(ByVal LabelView As GLabelView, ByVal GCommit As Boolean) As Boolean
        ' Stores LabelView under this group's key; the language comes from LabelView itself.
        AddNewLocalizedLabel = MLocalizedLabel.AddNew( _
            CompanyCode, _
            Code, _
            0, _
            LabelView, _
            GDeclaration.ELocalizationObjectType.EPriceGroup, _
            GCommit)
    End Function

    ''' <summary>
    ''' Tries the expected language, then the default language, then the group's own Label tagged
    ''' with the default language. It returns False only when no localized label exists and the
    ''' group is not found. Example: expected French, default English, and only an English label
    ''' stored: the English label is returned.
    ''' </summary>
    Public Shared Function FindBestLabel(ByVal CompanyCode As GBasic.GBString, ByVal Code As GBasic.GBString, ByVal ExpectedLanguage As GDeclaration.EListLanguage, ByRef Label As GLabelView) As Boolean
        'PH61707
        Dim PG As GPriceGroup
        PG = New GPriceGroup()
        If FindBestLocalizedLabel(CompanyCode, Code, ExpectedLanguage, Label) Then
            Return True
        End If
        If GDI.FindPriceGroup(CompanyCode, Code, PG) Then
            Label.Label = PG.Label.Value
            Label.Language = GDI.DefaultLanguage
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Never fails. When no localized label exists, it uses the Label already on the given object
    ''' without querying the group again.
    ''' </summary>
    Public Shared Function FindBestLabel(ByVal PriceGroup As GPriceGroup, ByVal ExpectedLanguage As GDeclaration.EListLanguage) As GLabelView
        Dim Label As GLabelView
        Label = New GLabelView()
        If Not FindBestLocalizedLabel(PriceGroup.CompanyCode, PriceGroup.Code, ExpectedLanguage, Label) Then
            Label.Label = PriceGroup.Label.Value
            Label.Language = GDI.DefaultLanguage
        End If
        Return Label
    End Function

    ''' <summary>
    ''' The second lookup is skipped when the expected language already is the default, so at most
    ''' two queries run.
    ''' </summary>
    Private Shared Function FindBestLocalizedLabel(ByVal CompanyCode As GBasic.GBString, ByVal Code As GBasic.GBString, ByVal ExpectedLanguage As GDeclaration.EListLanguage, ByRef Label As GLabelView) As Boolean
        If FindPriceGroupLabel(CompanyCode, Code, ExpectedLanguage, Label) Then
            Return True
        End If
        ' Avoid testing twice the same language... 
        If ExpectedLanguage <> GDI.DefaultLanguage Then
            If FindPriceGroupLabel(CompanyCode, Code, GDI.DefaultLanguage, Label) Then
                Return True
            End If
        End If
        Return False
    End Function

    Public Shared Function FindPriceGroupLabel(ByVal CompanyCode As GBasic.GBString, ByVal Code As GBasic.GBString, ByVal Language As GDeclaration.EListLanguage, ByRef label As GLabelView) As Boolean
        ' Uses the same key as the other label methods, with the single requested language.
        Return MLocalizedLabel.Find(CompanyCode, Code, 0, Language, GDeclaration.ELocalizationObjectType.EPriceGroup, label)
    End Function

    Public Shared Function FindAllLabels(ByVal CompanyCode As GBasic.GBString, ByVal Code As GBasic.GBString) As GLabelView()
        ' Returns every stored language for this key.
        Return MLocalizedLabel.FindAll(CompanyCode, Code, 0, GDeclaration.ELocalizationObjectType.EPriceGroup)
    End Function

    Public Overrides Function ToString() As String
        ' The display format comes from the company's presentation settings for price categories.
        ' Example: Code "PG1" and Label "Adult" give "Adult", "PG1 Adult" or "Adult (PG1)". Any
        ' other representation, or no settings at all, falls back to MyBase.ToString.
        Dim pres As GDataPresentation = GDataProxy.GetDataPresentation(CompanyCode.Value, GDeclaration.EDataType.EDTPriceCategory)
        If pres IsNot Nothing Then
            Select Case pres.Representation
                Case GDeclaration.ERepresentation.ERName : Return mvarLabel.Value
                Case GDeclaration.ERepresentation.ERCodeName : Return mvarCode.Value & " " & mvarLabel.Value
                Case GDeclaration.ERepresentation.ERNameCode : Return mvarLabel.Value & " (" & mvarCode.Value & ")"
            End Select
        End If
        Return MyBase.ToString()
    End Function
End Class
