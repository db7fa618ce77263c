Option Strict Off
Option Explicit On


Imports GBasic.GDeclaration
Imports GSafe
Imports GData.GGlobal

''' <summary>
''' Each entity field is a GBasic wrapper object rather than a plain value, and callers read and
''' write through .Value. Because of this, the constructor must create every wrapper before any
''' default is assigned.
''' </summary>
Public Class GCashDeskModel
	'local variable(s) to hold property value(s)
	Private mvarUpdateDate As GBasic.GBDate 'local copy
	Private mvarInsertDate As GBasic.GBDate 'local copy
	Private mvarCompanyCode As GBasic.GBString 'local copy
	Private mvarCode As GBasic.GBString 'local copy
	Private mvarLabel As GBasic.GBString 'local copy
	''' <summary>
	''' Status is the only plain value among these fields. It starts at 1 in
	''' Class_Initialize_Renamed.
	''' </summary>
	Private mvarStatus As Byte 'local copy
	Private mvarPassword As GBasic.GBString 'local copy
	Private mvarCalendar_Code As GBasic.GBString 'local copy
	Private mvarCalendar_CompanyCode As GBasic.GBString 'local copy
	Private mvarCalendar_Type As GBasic.GBEnum 'local copy
	Private mvarAccount_Code As GBasic.GBString 'local copy
	Private mvarAccount_CompanyCode As GBasic.GBString 'local copy
	Private mvarValid As GBasic.GBBoolean 'local copy
	Private mvarGeographic As GBasic.GBBoolean 'local copy
	Private mvarLockContractCustomer As GBasic.GBBoolean 'local copy

	''' <summary>
	''' These values are passed as the code argument to GDI.Error.Init, always together with 30.
	''' Some callers pass the matching literal instead: Mandatory uses 0, 1 and 2, and Validate uses
	''' 9 (EValidatePassword) and 11 (EValidateFlag).
	''' </summary>
	Private Enum Error_Renamed
		EMandatoryCompanyCode = 0
		EMandatoryCode = 1
		EMandatoryLabel = 2
		EValidateCalendar = 3
		EValidateAccount = 4
		EIsLinkAccountAutorisation = 5
		EIsLinkCompanyAutorisation = 6
		EIsLinkPriceGroupAutorisation = 7
		EIsLinkGroupAutorisation = 8
		EValidatePassword = 9
		EValidateActivity = 10
		EValidateFlag = 11
		EIsLinkContractCustomerAutorisation = 12
	End Enum
	
	''' <summary>
	''' Builds a query that lists CompanyCode, Code and Label for the companies selected by
	''' Company.ConfigCompanys. Rows are ordered by company and then code, and GGData.MakeItemList
	''' turns them into an item list keyed on Code and CompanyCode with Label as the text.
	''' </summary>
	Public Shared Function MakeItemList(ByVal Company As GCompany) As GBasic.GItemList
        
        Dim sSQL As String = "SELECT CompanyCode,Code,Label FROM CashDeskModel"
        ' VBToSQLEgal supplies the comparison text appended straight after "WHERE CompanyCode".
        sSQL = sSQL & " WHERE CompanyCode" & Company.ConfigCompanys.VBToSQLEgal
        sSQL = sSQL & " ORDER BY CompanyCode,Code"

		MakeItemList = GGData.MakeItemList(True, Company.IsOtherConfigSuppliers, sSQL, "Code", "CompanyCode", "Label")
	End Function

    ''' <summary>
    ''' Delegates entirely to the shared default builder, using the table name "CashDeskModel".
    ''' </summary>
    Public Shared Function MakeItemListWithoutCode(ByVal Company As GCompany, ByVal WithSuppliers As Boolean) As GBasic.GItemList
        MakeItemListWithoutCode = GGData.MakeDefaultItemListWithoutCode("CashDeskModel", Company, WithSuppliers)
	End Function
	
	''' <summary>
	''' A fresh, empty companies collection and three False flags are passed to GetPrivileges.
	''' Whatever is put into companies is discarded, so the caller only receives the contract
	''' customer, price group and ticket collections.
	''' </summary>
	Public Function GetLimitations(ByRef contractCustomers As GCollectionGContractCustomer, ByRef priceGroups As GCollectionGPriceGroup, ByRef tickets As GCollectionGTicket) As Boolean
		Dim companies As New GCollectionGCompany
        GetLimitations = MCashDesk.GetPrivileges(Me, companies, contractCustomers, priceGroups, tickets, False, False, False)
	End Function
	
	''' <summary>
	''' Checks the supplied password, the Valid flag and, when a calendar is set, the current period
	''' through MCashDesk.FindPeriodType. The password and Valid checks both run even if the first
	''' fails, so two errors can be raised in one call. The calendar check runs only if both passed.
	''' </summary>
	Public Function Validate(ByRef Password As GBasic.GBString) As Boolean
        Dim DateValidate As New GBasic.GBDate
        Dim iReturn As Boolean
        Dim iType As New GPeriodType
		DateValidate.Value = Now
		iReturn = True

		' Example: stored "abc" and supplied "abc" keeps iReturn True. Supplied "abd" sets it
		' False and raises code 9.
		If mvarPassword.Value = Password.Value Then
			iReturn = True
		Else
			iReturn = False
			GDI.Error.Init(MMessage, 30, 9, GBasic.GDeclaration.EErrorLevel.Critical, "GCashDeskModel", "Validate", "", "", 0, "")
		End If
		
		If mvarValid.Value = False Then
			iReturn = False
			GDI.Error.Init(MMessage, 30, 11, GBasic.GDeclaration.EErrorLevel.Critical, "GCashDeskModel", "Validate", "", "", 0, "")
		End If

		If iReturn = True Then
			' With an empty Calendar_Code there is no period check, so a matching password and a
			' True Valid flag are enough to return True. DateValidate holds the moment Validate
			' was entered.
			If mvarCalendar_Code.Value <> "" Then
                iReturn = MCashDesk.FindPeriodType(Me, DateValidate, iType)
                If (iReturn = False) Then
                    GDI.Error.Init(MMessage, 30, Error_Renamed.EValidateActivity, GBasic.GDeclaration.EErrorLevel.Critical, "GCashDEskModel", "Validate", "", "", 0, "")
                End If
            End If
        End If

        Return iReturn
    End Function

    ''' <summary>
    ''' The insert reaches MCashDesk only after Mandatory, ValidateCalendar and ValidateAccount all
    ''' succeed. GCommit is handed through unchanged.
    ''' </summary>
    Public Function AddNew(ByRef GCommit As Boolean) As Boolean
        Dim iReturn As Boolean

        iReturn = ValidateAddNew()
        If iReturn = True Then
            iReturn = MCashDesk.AddNewCashDeskModel(Me, GCommit)
        End If

        Return iReturn
    End Function

    ''' <summary>
    ''' Before the paper link is stored, the only guard is that CompanyCode, Code and Label are
    ''' filled in. All range and quantity arguments go to MCashDesk as they are.
    ''' </summary>
    Public Function LinkPaper(ByRef StockDate As GBasic.GBDate, ByRef StartNum As Integer, ByRef EndNum As Integer, ByRef Quantity As Integer, ByRef Paper As GPaper, ByRef GCommit As Boolean) As Boolean
        Dim iReturn As Boolean

        iReturn = ValidateAddLinkPaper()
        If iReturn = True Then
            iReturn = MCashDesk.LinkCashDeskModelPaper(Me, StockDate, StartNum, EndNum, Quantity, Paper, GCommit)
        End If

        Return iReturn
    End Function

    ''' <summary>
    ''' Unlinking runs no local validation.
    ''' </summary>
    Public Function UnLinkPaper(ByRef GCommit As Boolean) As Boolean
        Return MCashDesk.UnlinkCashDeskModelPaper(Me, GCommit)
    End Function

    ''' <summary>
    ''' Shared lookup that returns a collection, so several models can match one external reference.
    ''' </summary>
    Public Shared Function FindByExternalRef(ByVal ExternalRef As GBasic.GBString) As GBasic.GGenericCollection(Of GCashDeskModel)
        Return MCashDesk.FindCashDeskModelByExternalRef(ExternalRef)
    End Function

    ''' <summary>
    ''' ValidateDelete always returns True, so every call reaches MCashDesk.DeleteCashDeskModel.
    ''' </summary>
    Public Function Delete(ByRef GCommit As Boolean) As Boolean
        Dim iReturn As Boolean

        iReturn = ValidateDelete()

        If iReturn = True Then
            iReturn = MCashDesk.DeleteCashDeskModel(Me, GCommit)
        End If

        Return iReturn
    End Function

    ''' <summary>
    ''' Update repeats the AddNew checks. On success it also stamps UpdateDate with the current time
    ''' before MCashDesk stores the model.
    ''' </summary>
    Public Function Update(ByRef GCommit As Boolean) As Boolean
        Dim iReturn As Boolean

        iReturn = ValidateUpdate()

        If iReturn = True Then
            iReturn = MCashDesk.UpdateCashDeskModel(Me, GCommit)
        End If

        Return iReturn
    End Function

    ''' <summary>
    ''' ValidateLinkCompany always returns True, so the result comes from MCashDesk.LinkCompany
    ''' alone.
    ''' </summary>
    Public Function LinkCompany(ByRef Company As GCompany, ByRef SaleContractCustomer As GBasic.GBBoolean, ByRef GCommit As Boolean) As Boolean
        Dim iReturn As Boolean

        iReturn = ValidateLinkCompany(Company)
        If iReturn = True Then
            iReturn = MCashDesk.LinkCompany(Me, Company, SaleContractCustomer, GCommit)
        End If

        Return iReturn
    End Function

    ''' <summary>
    ''' Delegates with this model as the first argument and CashDeskModel as the second. No
    ''' validation runs first.
    ''' </summary>
    Public Function CopyLink(ByRef CashDeskModel As GCashDeskModel, ByRef GCommit As Boolean) As Boolean
        Return MCashDesk.CopyLink(Me, CashDeskModel, GCommit)
    End Function

    Public Function DeleteAllLink(ByRef GCommit As Boolean) As Boolean
        Return MCashDesk.DeleteAllLink(Me, GCommit)
    End Function

    Public Function UnLinkCompany(ByRef Company As GCompany, ByRef GCommit As Boolean) As Boolean
        Return MCashDesk.UnLinkCompany(Me, Company, GCommit)
    End Function

    Public Function FindLinkCompany(ByRef Company As GCompany) As Boolean
        Return MCashDesk.FindLinkCompany(Me, Company)
    End Function

    ''' <summary>
    ''' The price group is linked only if this model is already linked to the price group's company
    ''' (see ValidateLinkPriceGroup).
    ''' </summary>
    Public Function LinkPriceGroup(ByRef PriceGroup As GPriceGroup, ByRef GCommit As Boolean) As Boolean
        Dim iReturn As Boolean

        iReturn = ValidateLinkPriceGroup(PriceGroup)
        If iReturn = True Then
            iReturn = MCashDesk.LinkPriceGroup(Me, PriceGroup, GCommit)
        End If

        Return iReturn
    End Function

    Public Function UnLinkPriceGroup(ByRef PriceGroup As GPriceGroup, ByRef GCommit As Boolean) As Boolean
        Return MCashDesk.UnLinkPriceGroup(Me, PriceGroup, GCommit)
    End Function

    ''' <summary>
    ''' Same guard as LinkPriceGroup, applied to the group's CompanyCode.
    ''' </summary>
    Public Function LinkGroup(ByRef Group As GGroup, ByRef GCommit As Boolean) As Boolean
        Dim iReturn As Boolean

        iReturn = ValidateLinkGroup(Group)
        If iReturn = True Then
            iReturn = MCashDesk.LinkGroup(Me, Group, GCommit)
        End If

        Return iReturn
    End Function

    Public Function UnLinkGroup(ByRef Group As GGroup, ByRef GCommit As Boolean) As Boolean
        Return MCashDesk.UnLinkGroup(Me, Group, GCommit)
    End Function
    ''' <summary>
    ''' Same guard as LinkPriceGroup, applied to the contract customer's CompanyCode.
    ''' </summary>
    Public Function LinkContractCustomer(ByRef ContractCustomer As GContractCustomer, ByRef GCommit As Boolean) As Boolean
        Dim iReturn As Boolean

        iReturn = ValidateLinkContractCustomer(ContractCustomer)
        If iReturn = True Then
            iReturn = MCashDesk.LinkContractCustomer(Me, ContractCustomer, GCommit)
        End If

        Return iReturn
    End Function

    Public Function UnLinkContractCustomer(ByRef ContractCustomer As GContractCustomer, ByRef GCommit As Boolean) As Boolean
        Return MCashDesk.UnLinkContractCustomer(Me, ContractCustomer, GCommit)
    End Function

    ''' <summary>
    ''' SortOrder and ExternalRef are declared after their properties. SortOrder starts at 0, and
    ''' ExternalRef gets an empty wrapper in New but no value in Class_Initialize_Renamed.
    ''' </summary>
    Public Property SortOrder() As Long
        Get
            Return mvarSortOrder
        End Get
        Set(ByVal Value As Long)
            mvarSortOrder = Value
        End Set
    End Property
    Private mvarSortOrder As Long

    Public Property ExternalRef() As GBasic.GBString
        Get
            Return mvarExternalRef
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarExternalRef = Value
        End Set
    End Property
    Private mvarExternalRef As GBasic.GBString

    ''' <summary>
    ''' Holds a byte value; the only default set in this class is 1.
    ''' </summary>
    Public Property Status() As Byte
        Get
            Status = mvarStatus
        End Get
        Set(ByVal Value As Byte)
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

    Public Property Code() As GBasic.GBString
        Get
            Code = mvarCode
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarCode = Value
        End Set
    End Property

    Public Property CompanyCode() As GBasic.GBString
        Get
            CompanyCode = mvarCompanyCode
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarCompanyCode = Value
        End Set
    End Property

    Public Property InsertDate() As GBasic.GBDate
        Get
            InsertDate = mvarInsertDate
        End Get
        Set(ByVal Value As GBasic.GBDate)
            mvarInsertDate = Value
        End Set
    End Property

    Public Property UpdateDate() As GBasic.GBDate
        Get
            UpdateDate = mvarUpdateDate
        End Get
        Set(ByVal Value As GBasic.GBDate)
            mvarUpdateDate = Value
        End Set
    End Property

    Public Property Valid() As GBasic.GBBoolean
        Get
            Valid = mvarValid
        End Get
        Set(ByVal Value As GBasic.GBBoolean)
            mvarValid = Value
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

    Public Property Calendar_Code() As GBasic.GBString
        Get
            Calendar_Code = mvarCalendar_Code
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarCalendar_Code = Value
        End Set
    End Property

    Public Property Calendar_Type() As GBasic.GBEnum
        Get
            Calendar_Type = mvarCalendar_Type
        End Get
        Set(ByVal Value As GBasic.GBEnum)
            mvarCalendar_Type = Value
        End Set
    End Property

    ''' <summary>
    ''' Validate compares this value with the supplied password by exact string equality.
    ''' </summary>
    Public Property Password() As GBasic.GBString
        Get
            Password = mvarPassword
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarPassword = Value
        End Set
    End Property

    Public Property Account_Code() As GBasic.GBString
        Get
            Account_Code = mvarAccount_Code
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarAccount_Code = Value
        End Set
    End Property

    Public Property Account_CompanyCode() As GBasic.GBString
        Get
            Account_CompanyCode = mvarAccount_CompanyCode
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarAccount_CompanyCode = Value
        End Set
    End Property

    Public Property Geographic() As GBasic.GBBoolean
        Get
            Geographic = mvarGeographic
        End Get
        Set(ByVal Value As GBasic.GBBoolean)
            mvarGeographic = Value
        End Set
    End Property

    Public Property LockContractCustomer() As GBasic.GBBoolean
        Get
            LockContractCustomer = mvarLockContractCustomer
        End Get
        Set(ByVal Value As GBasic.GBBoolean)
            mvarLockContractCustomer = Value
        End Set
    End Property

    ''' <summary>
    ''' Checks CompanyCode, then Code, then Label, and stops raising errors after the first empty
    ''' one. For example, if CompanyCode and Code are both empty, only code 0 is raised.
    ''' </summary>
    Private Function Mandatory() As Boolean
        Dim iReturn As Boolean
        iReturn = True

        If mvarCompanyCode.Value = "" Then
            GDI.Error.Init(MMessage, 30, 0, GBasic.GDeclaration.EErrorLevel.Critical, "GCashDeskModel", "Mandatory", "", "", 0, "")
            iReturn = False
        End If

        If iReturn And mvarCode.Value = "" Then
            GDI.Error.Init(MMessage, 30, 1, GBasic.GDeclaration.EErrorLevel.Critical, "GCashDeskModel", "Mandatory", "", "", 0, "")
            iReturn = False
        End If

        If iReturn And mvarLabel.Value = "" Then
            GDI.Error.Init(MMessage, 30, 2, GBasic.GDeclaration.EErrorLevel.Critical, "GCashDeskModel", "Mandatory", "", "", 0, "")
            iReturn = False
        End If

        Return iReturn
    End Function

    ''' <summary>
    ''' An empty Calendar_CompanyCode passes. Otherwise it must equal CompanyCode, so a model with
    ''' company "A" cannot point to a calendar of company "B".
    ''' </summary>
    Private Function ValidateCalendar() As Boolean
        Dim iReturn As Boolean

        iReturn = True

        If mvarCalendar_CompanyCode.Value <> "" Then
            If mvarCompanyCode.Value <> mvarCalendar_CompanyCode.Value Then
                GDI.Error.Init(MMessage, 30, Error_Renamed.EValidateCalendar, GBasic.GDeclaration.EErrorLevel.Critical, "GCashDeskModel", "Mandatory", "", "", 0, "")
                iReturn = False
            End If
        End If

        Return iReturn
    End Function

    ''' <summary>
    ''' Follows the same rule as ValidateCalendar for Account_CompanyCode. Account_Code itself is
    ''' not checked.
    ''' </summary>
    Private Function ValidateAccount() As Boolean
        Dim iReturn As Boolean
        Dim vReturn As Boolean

        iReturn = True
        vReturn = True

        If mvarAccount_CompanyCode.Value <> "" Then
            If mvarCompanyCode.Value <> mvarAccount_CompanyCode.Value Then
                GDI.Error.Init(MMessage, 30, Error_Renamed.EValidateAccount, GBasic.GDeclaration.EErrorLevel.Critical, "GCashDeskModel", "ValidateAccount", "", "", 0, "")
                iReturn = False
            End If
        End If

        Return iReturn
    End Function

    Private Function ValidateLinkCompany(ByRef DCompany As GCompany) As Boolean
        Return True
    End Function

    ''' <summary>
    ''' IsLinkCompany reports through iLink whether this model is linked to the given company code.
    ''' If the call itself returns False, this method returns False without raising its own error.
    ''' Only a successful call with iLink False raises EIsLinkPriceGroupAutorisation.
    ''' </summary>
    Private Function ValidateLinkPriceGroup(ByRef PriceGroup As GPriceGroup) As Boolean
        Dim iReturn As Boolean
        Dim iLink As Boolean

        iReturn = True
        iLink = True

        iReturn = MCashDesk.IsLinkCompany(Me, PriceGroup.CompanyCode, iLink)

        If (iReturn = True And iLink = False) Then
            GDI.Error.Init(MMessage, 30, Error_Renamed.EIsLinkPriceGroupAutorisation, GBasic.GDeclaration.EErrorLevel.Critical, "GCashDeskModel", "ValidateLinkPriceGroup", "", "", 0, "")
            iReturn = False
        End If

        Return iReturn
    End Function

    ''' <summary>
    ''' Same pattern as ValidateLinkPriceGroup, with the contract customer's company and
    ''' EIsLinkContractCustomerAutorisation.
    ''' </summary>
    Private Function ValidateLinkContractCustomer(ByRef ContractCustomer As GContractCustomer) As Boolean
        Dim iReturn As Boolean
        Dim iLink As Boolean


        iReturn = True
        iLink = True
        iReturn = MCashDesk.IsLinkCompany(Me, ContractCustomer.CompanyCode, iLink)

        If iReturn = True And iLink = False Then
            GDI.Error.Init(MMessage, 30, Error_Renamed.EIsLinkContractCustomerAutorisation, GBasic.GDeclaration.EErrorLevel.Critical, "GCashDeskModel", "ValidateLinkContractCustomer", "", "", 0, "")
            iReturn = False
        End If

        Return iReturn
    End Function

    ''' <summary>
    ''' Same pattern as ValidateLinkPriceGroup, with the group's company and
    ''' EIsLinkGroupAutorisation.
    ''' </summary>
    Private Function ValidateLinkGroup(ByRef Group As GGroup) As Boolean
        Dim iReturn As Boolean
        Dim iLink As Boolean

        iReturn = True
        iLink = True

        iReturn = MCashDesk.IsLinkCompany(Me, Group.CompanyCode, iLink)

        If (iReturn = True And iLink = False) Then
            GDI.Error.Init(MMessage, 30, Error_Renamed.EIsLinkGroupAutorisation, GBasic.GDeclaration.EErrorLevel.Critical, "GCashDeskModel", "ValidateLinkPriceGroup", "", "", 0, "")
            iReturn = False
        End If

        Return iReturn
    End Function

    Private Function ValidateDelete() As Boolean
        Return True
    End Function

    ''' <summary>
    ''' Mandatory runs first because ValidateCalendar and ValidateAccount compare against
    ''' CompanyCode. UpdateDate changes only when all three checks pass, so a rejected update leaves
    ''' the timestamp as it was.
    ''' </summary>
    Private Function ValidateUpdate() As Boolean
        Dim iReturn As Boolean

        iReturn = Mandatory()
        If iReturn = True Then iReturn = ValidateCalendar()
        If iReturn = True Then iReturn = ValidateAccount()
        If iReturn = True Then UpdateDate.Value = Now

        Return iReturn
    End Function

    ''' <summary>
    ''' Runs the same chain as ValidateUpdate but does not touch the dates. InsertDate and
    ''' UpdateDate keep the construction time unless the caller sets them.
    ''' </summary>
    Private Function ValidateAddNew() As Boolean
        Dim iReturn As Boolean

        iReturn = Mandatory()
        If iReturn = True Then iReturn = ValidateCalendar()
        If iReturn = True Then iReturn = ValidateAccount()

        Return iReturn
    End Function

    Private Function ValidateAddLinkPaper() As Boolean
        Return Mandatory()
    End Function
	
	''' <summary>
	''' Gives the wrappers their defaults: empty strings, Valid True, Status 1, both dates set to
	''' the construction time, and Geographic and LockContractCustomer False.
	''' </summary>
	Private Sub Class_Initialize_Renamed()
        mvarCompanyCode.Value = ""
        mvarCode.Value = ""
        mvarLabel.Value = ""

        mvarPassword.Value = ""

        mvarValid.Value = True

        mvarInsertDate.Value = Now
        mvarUpdateDate.Value = Now
        mvarStatus = 1

        mvarCalendar_CompanyCode.Value = ""
        mvarCalendar_Code.Value = ""
        mvarCalendar_Type.Value = 0
        mvarAccount_CompanyCode.Value = ""

        mvarGeographic.Value = False
        mvarLockContractCustomer.Value = False

    End Sub
	
	''' <summary>
	''' Every wrapper is created before Class_Initialize_Renamed runs, because that method assigns
	''' .Value on them and needs the objects to exist.
	''' </summary>
	Public Sub New()
		MyBase.New()
        mvarUpdateDate = New GBasic.GBDate
        mvarInsertDate = New GBasic.GBDate

        mvarCompanyCode = New GBasic.GBString
        mvarCode = New GBasic.GBString
        mvarLabel = New GBasic.GBString

        mvarPassword = New GBasic.GBString

        mvarCalendar_Code = New GBasic.GBString
        mvarCalendar_CompanyCode = New GBasic.GBString
        mvarCalendar_Type = New GBasic.GBEnum

        mvarAccount_Code = New GBasic.GBString
        mvarAccount_CompanyCode = New GBasic.GBString

        mvarValid = New GBasic.GBBoolean

        mvarGeographic = New GBasic.GBBoolean
        mvarLockContractCustomer = New GBasic.GBBoolean

        mvarExternalRef = New GBasic.GBString
		Class_Initialize_Renamed()
	End Sub
	
	''' <summary>
	''' Delegates to MPriceGroup, which fills pgList for this model.
	''' </summary>
	Public Function GetAllowedPGList(ByRef pgList As GBasic.GCollectionGCodeAndCompany) As Boolean
		GetAllowedPGList = MPriceGroup.GetCDMAllowedPGList(Me, pgList)
	End Function

	''' <summary>
	''' Delegates to MContractCustomer, which fills ccList for this model.
	''' </summary>
	Public Function GetAllowedCCList(ByRef ccList As GBasic.GCollectionGCodeAndCompany) As Boolean
        GetAllowedCCList = MContractCustomer.GetAllowedCCListFromCashDeskModel(Me, ccList)
    End Function

    ''' <summary>
    ''' Delegates to MTicketGroup, which fills grpList for this model.
    ''' </summary>
    Public Function GetGroupTicketList(ByRef grpList As GBasic.GCollectionGCodeAndCompany) As Boolean
        GetGroupTicketList = MTicketGroup.GetGroupTicketListFromCashDeskModel(Me, grpList)
    End Function

    ''' <summary>
    ''' The display format comes from the data presentation stored for this model's CompanyCode
    ''' under EDTSaleProfile. For Code "CD1" and Label "Main", the results are "Main", "CD1 Main" or
    ''' "Main (CD1)".
    ''' </summary>
    Public Overrides Function ToString() As String

        Dim iDataPresentation As GDataPresentation
        iDataPresentation = Nothing

        iDataPresentation = GDataProxy.GetDataPresentation(CompanyCode.Value, GDeclaration.EDataType.EDTSaleProfile)

        If (iDataPresentation Is Nothing = False) Then
            Select Case iDataPresentation.Representation
                Case GDeclaration.ERepresentation.ERName
                    Return mvarLabel.Value
                Case GDeclaration.ERepresentation.ERCodeName
                    Return mvarCode.Value & " " & mvarLabel.Value
                Case GDeclaration.ERepresentation.ERNameCode
                    Return mvarLabel.Value & " (" & mvarCode.Value & ")"
            End Select
        End If

        ' Reached when there is no presentation or its Representation matches none of the three
        ' cases. Since the class inherits only from Object, this returns the type name.
        Return MyBase.ToString()

    End Function

End Class
