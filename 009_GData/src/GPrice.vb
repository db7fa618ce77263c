Option Strict Off
Option Explicit On

''' <summary>
''' A price for a ticket within a price group and period type. It holds normal and discount amounts
''' along with their MoreUnit counterparts.
''' </summary>
<System.Runtime.InteropServices.ProgId("GPrice_NET.GPrice")> Public Class GPrice
    Private Const MyDomain As GDeclaration.EGDDomain = GDeclaration.EGDDomain.EGDDGPrice
    ''' <summary>
    ''' The date fields hold objects whose Value is written in place. ValidateUpdate stamps
    ''' UpdateDate through the property getter, and that works because the getter returns this
    ''' stored object rather than a fresh one.
    ''' </summary>
    Private mvarUpdateDate As New GBasic.GBDate
    Private mvarInsertDate As New GBasic.GBDate
    Private mvarCompanyCode As New GBasic.GBString
    Private mvarStatus As Byte 'local copy
    Private mvarPriceGroup_Code As New GBasic.GBString 'local copy
    Private mvarPriceGroup_CompanyCode As New GBasic.GBString
    Private mvarTicket_Code As New GBasic.GBString
    Private mvarTicket_CompanyCode As New GBasic.GBString
    Private mvarPeriodType_Cal As New GBasic.GBString
    ''' <summary>
    ''' No initializer sets the calendar type, so it starts at the enum's zero value, and no
    ''' validation in this class reads it.
    ''' </summary>
    Private mvarPeriodType_CalType As GDeclaration.ECalendarType
    Private mvarPeriodType_Code As New GBasic.GBString
    Private mvarPeriodType_CompanyCode As New GBasic.GBString
    Private mvarTCurrency_Code As New GBasic.GBString
    Private mvarTCurrency_CompanyCode As New GBasic.GBString
    ''' <summary>
    ''' None of the four amounts is checked by Mandatory or ValidateAddNew, so AddNew and Update
    ''' accept a price whose amounts are still null.
    ''' </summary>
    Private mvarPrice As New GBasic.GBDouble
    Private mvarMoreUnitPrice As New GBasic.GBDouble
    Private mvarDiscountPrice As New GBasic.GBDouble
    Private mvarDiscountMoreUnitPrice As New GBasic.GBDouble
    Private mvarTicket_MinUnit As Short 'local copy
    Private mvarExternalRef As New GBasic.GBString

    ''' <summary>
    ''' ExternalRef is the key FindByExternalRef searches on. Mandatory does not require it, and the
    ''' constructor does not blank its Value as it does the other code fields.
    ''' </summary>
    Public Property ExternalRef() As GBasic.GBString
        Get
            Return mvarExternalRef
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarExternalRef = Value
        End Set
    End Property

    Public Property Ticket_CompanyCode() As GBasic.GBString
        Get
            Ticket_CompanyCode = mvarTicket_CompanyCode
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarTicket_CompanyCode = Value
        End Set
    End Property

    ''' <summary>
    ''' ValidateCalendar compares this against the price group's calendar company, yet Mandatory
    ''' does not require it. For example, group calendar "STD"/"C1" with PeriodType_cal "STD" and
    ''' this left at "" fails AddNew with EValidateCalendar, not with a mandatory error.
    ''' </summary>
    Public Property PeriodType_CompanyCode() As GBasic.GBString
        Get
            PeriodType_CompanyCode = mvarPeriodType_CompanyCode
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarPeriodType_CompanyCode = Value
        End Set
    End Property

    Public Property TCurrency_CompanyCode() As GBasic.GBString
        Get
            TCurrency_CompanyCode = mvarTCurrency_CompanyCode
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarTCurrency_CompanyCode = Value
        End Set
    End Property

    Public Property PriceGroup_CompanyCode() As GBasic.GBString
        Get
            PriceGroup_CompanyCode = mvarPriceGroup_CompanyCode
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarPriceGroup_CompanyCode = Value
        End Set
    End Property

    ''' <summary>
    ''' Nothing in this class validates the minimum unit, and it is zero until a caller sets it.
    ''' </summary>
    Public Property Ticket_MinUnit() As Short
        Get
            Ticket_MinUnit = mvarTicket_MinUnit
        End Get
        Set(ByVal Value As Short)
            mvarTicket_MinUnit = Value
        End Set
    End Property

    Public Property MoreUnitPrice() As GBasic.GBDouble
        Get
            MoreUnitPrice = mvarMoreUnitPrice
        End Get
        Set(ByVal Value As GBasic.GBDouble)
            mvarMoreUnitPrice = Value
        End Set
    End Property

    Public Property Price() As GBasic.GBDouble
        Get
            Price = mvarPrice
        End Get
        Set(ByVal Value As GBasic.GBDouble)
            mvarPrice = Value
        End Set
    End Property

    Public Property DiscountMoreUnitPrice() As GBasic.GBDouble
        Get
            DiscountMoreUnitPrice = mvarDiscountMoreUnitPrice
        End Get
        Set(ByVal Value As GBasic.GBDouble)
            mvarDiscountMoreUnitPrice = Value
        End Set
    End Property

    Public Property DiscountPrice() As GBasic.GBDouble
        Get
            DiscountPrice = mvarDiscountPrice
        End Get
        Set(ByVal Value As GBasic.GBDouble)
            mvarDiscountPrice = Value
        End Set
    End Property

    Public Property TCurrency_Code() As GBasic.GBString
        Get
            TCurrency_Code = mvarTCurrency_Code
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarTCurrency_Code = Value
        End Set
    End Property

    Public Property PeriodType_Code() As GBasic.GBString
        Get
            PeriodType_Code = mvarPeriodType_Code
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarPeriodType_Code = Value
        End Set
    End Property

    ''' <summary>
    ''' This is the calendar code that must equal the price group's Calendar_Code on AddNew.
    ''' Mandatory also rejects it when empty.
    ''' </summary>
    Public Property PeriodType_cal() As GBasic.GBString
        Get
            PeriodType_cal = mvarPeriodType_Cal
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarPeriodType_Cal = Value
        End Set
    End Property

    Public Property PeriodType_CalType() As GDeclaration.ECalendarType
        Get
            PeriodType_CalType = mvarPeriodType_CalType
        End Get
        Set(ByVal Value As GDeclaration.ECalendarType)
            mvarPeriodType_CalType = Value
        End Set
    End Property

    Public Property Ticket_Code() As GBasic.GBString
        Get
            Ticket_Code = mvarTicket_Code
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarTicket_Code = Value
        End Set
    End Property

    Public Property PriceGroup_Code() As GBasic.GBString
        Get
            PriceGroup_Code = mvarPriceGroup_Code
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarPriceGroup_Code = Value
        End Set
    End Property

    ''' <summary>
    ''' The constructor sets this to 1, and no method shown here changes it.
    ''' </summary>
    Public Property Status() As Byte
        Get
            Status = mvarStatus
        End Get
        Set(ByVal Value As Byte)
            mvarStatus = Value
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

    ''' <summary>
    ''' Nothing is written unless the mandatory fields are set, the price group exists and the
    ''' calendar check passes.
    ''' </summary>
    Public Function AddNew(ByRef GCommit As Boolean) As Boolean
        ' Validation runs first, and MPriceGroup.AddNewPrice receives this object only when it
        ' passes. A False result therefore means either a recorded validation error or a refusal
        ' from AddNewPrice.
        AddNew = ValidateAddNew()
        If AddNew Then
            ' GCommit is passed on ByRef, so whatever AddNewPrice does with it is visible to the
            ' caller after return.
            AddNew = MPriceGroup.AddNewPrice(Me, GCommit)
        End If
    End Function

	
	''' <summary>
	''' Deletion has no precondition and always reaches MPriceGroup.
	''' </summary>
	Public Function Delete(ByRef GCommit As Boolean) As Boolean
		' ValidateDelete always yields True, so Delete's result is simply what
		' MPriceGroup.DeletePrice returns.
		Delete = ValidateDelete
		If Delete Then
            Delete = MPriceGroup.DeletePrice(Me, GCommit)
		End If
		
	End Function


    ''' <summary>
    ''' Update checks less than AddNew. Only Mandatory runs, with no price group lookup and no
    ''' calendar comparison, so a price can be updated to a calendar that AddNew would reject.
    ''' </summary>
    Public Function Update(ByRef GCommit As Boolean) As Boolean
        Update = ValidateUpdate
        If Update Then
            ' UpdateDate is already stamped when UpdatePrice is called, so if UpdatePrice returns
            ' False the in-memory stamp stays changed.
            Update = MPriceGroup.UpdatePrice(Me, GCommit)
        End If
    End Function

    ''' <summary>
    ''' Shared, so it needs no instance. The collection comes straight from
    ''' MPriceGroup.FindPriceByExternalRef without filtering here.
    ''' </summary>
    Public Shared Function FindByExternalRef(ByVal ExternalRef As GBasic.GBString) As GBasic.GGenericCollection(Of GPrice)
        FindByExternalRef = MPriceGroup.FindPriceByExternalRef(ExternalRef)
    End Function

    ''' <summary>
    ''' Fields are required in this order: company, price group company and code, ticket company and
    ''' code, period type calendar. The price group and the ticket each report the same error
    ''' whether the company or the code is blank. The period type code and the currency are not
    ''' checked here.
    ''' </summary>
    Private Function Mandatory() As Boolean
        ' Each check runs only while the result is still True, so only the first missing field
        ' records an error. With both company and ticket code empty, only EMandatoryCompanyCode is
        ' reported.
        Mandatory = True
        ' Only an empty Value counts as missing. A value of spaces passes, and a Nothing string
        ' also compares equal to "" under VB's = operator.
        If mvarCompanyCode.Value = "" Then
            GDI.Error.Init(MMessage, 35, EError.EMandatoryCompanyCode, GBasic.GDeclaration.EErrorLevel.ELError, _
            "GPrice", "Mandatory", "", "", 0, "")
            Mandatory = False
        End If
        If Mandatory Then
            If mvarPriceGroup_CompanyCode.Value = "" Then
                GDI.Error.Init(MMessage, 35, EError.EMandatoryPriceGroupCode, GBasic.GDeclaration.EErrorLevel.ELError, _
                "GPrice", "Mandatory", "", "", 0, "")
                Mandatory = False
            End If
        End If
        If Mandatory Then
            If mvarPriceGroup_Code.Value = "" Then
                GDI.Error.Init(MMessage, 35, EError.EMandatoryPriceGroupCode, GBasic.GDeclaration.EErrorLevel.ELError, _
                "GPrice", "Mandatory", "", "", 0, "")
                Mandatory = False
            End If
        End If
        If Mandatory Then
            If mvarTicket_CompanyCode.Value = "" Then
                GDI.Error.Init(MMessage, 35, EError.EMandatoryTicketCode, GBasic.GDeclaration.EErrorLevel.ELError, _
                "GPrice", "Mandatory", "", "", 0, "")
                Mandatory = False
            End If
        End If
        If Mandatory Then
            If mvarTicket_Code.Value = "" Then
                GDI.Error.Init(MMessage, 35, EError.EMandatoryTicketCode, GBasic.GDeclaration.EErrorLevel.ELError, _
                "GPrice", "Mandatory", "", "", 0, "")
                Mandatory = False
            End If
        End If
        If Mandatory Then
            ' The period type company code is not required here even though ValidateCalendar
            ' compares it.
            If mvarPeriodType_Cal.Value = "" Then
                GDI.Error.Init(MMessage, 35, EError.EMandatoryPeriodTypeCal, GBasic.GDeclaration.EErrorLevel.ELError, _
                "GPrice", "Mandatory", "", "", 0, "")
                Mandatory = False
            End If
        End If
    End Function

    ''' <summary>
    ''' These values are passed to the error service as message identifiers, so renumbering them
    ''' changes the message reported.
    ''' </summary>
    Private Enum EError
        EMandatoryCompanyCode = 0
        EMandatoryPriceGroupCode = 1
        EMandatoryTicketCode = 2
        EMandatoryPeriodTypeCal = 3
        EMandatoryTCurrencyCode = 4
        EValidateCalendar = 5
        EValidateTicket = 6
    End Enum

    ''' <summary>
    ''' Returning True unconditionally leaves every decision about deleting to
    ''' MPriceGroup.DeletePrice.
    ''' </summary>
    Private Function ValidateDelete() As Boolean
        ValidateDelete = True
    End Function



    Private Function ValidateUpdate() As Boolean
        ValidateUpdate = Mandatory
        If ValidateUpdate Then
            ' UpdateDate is refreshed only after the mandatory check passes, so a refused update
            ' leaves it unchanged.
            UpdateDate.Value = Now
        End If
    End Function

    ''' <summary>
    ''' Order matters here: the price group must be loaded before its calendar can be compared with
    ''' the period type.
    ''' </summary>
    Private Function ValidateAddNew() As Boolean
        Dim PG As GPriceGroup
        ' PG is created empty and handed to FindPriceGroup, which is expected to fill it from the
        ' company and code before ValidateCalendar and ValidateTicket read it.
        PG = New GPriceGroup
        ValidateAddNew = Mandatory()
        If ValidateAddNew Then
            ' If the price group is not found, validation fails and the later checks are skipped.
            ValidateAddNew = MPriceGroup.FindPriceGroup(mvarPriceGroup_CompanyCode, mvarPriceGroup_Code, PG)
        End If
        If ValidateAddNew Then
            ' PG is passed ByRef to the checks, so they see the object FindPriceGroup populated.
            ValidateAddNew = ValidateCalendar(PG)
        End If
        If ValidateAddNew Then
            ValidateAddNew = ValidateTicket(PG)
        End If
        ' This releases the local reference once all checks have run or been skipped. The same
        ' object is never kept on the price.
        PG = Nothing
    End Function

    Private Function ValidateCalendar(ByRef PG As GPriceGroup) As Boolean
        ValidateCalendar = True
        ' Both the calendar code and the calendar company must match exactly. A mismatch in either
        ' one gives the same EValidateCalendar error.
        If PG.Calendar_Code.Value <> mvarPeriodType_Cal.Value Or PG.Calendar_CompanyCode.Value <> mvarPeriodType_CompanyCode.Value Then
            ' The period type calendar value is passed as an extra argument, so the reported error
            ' carries the code that failed to match.
            GDI.Error.Init(MMessage, 35, EError.EValidateCalendar, GBasic.GDeclaration.EErrorLevel.ELError, _
            "GPrice", "ValidateCalendar", mvarPeriodType_Cal.Value, "", 0, "")
            ValidateCalendar = False
        End If
    End Function

    Private Function ValidateTicket(ByRef PG As GPriceGroup) As Boolean
        Dim bvalidate As Boolean
        ValidateTicket = True
        bvalidate = True
    End Function

    Private Sub Class_Initialize_Renamed()
        ' Blanking the code fields gives Mandatory a defined empty value to test, so a new price
        ' fails validation until company, price group, ticket and calendar are filled.
        mvarCompanyCode.Value = ""
        mvarPriceGroup_CompanyCode.Value = ""
        mvarPriceGroup_Code.Value = ""
        mvarTicket_CompanyCode.Value = ""
        mvarTicket_Code.Value = ""
        mvarPeriodType_Cal.Value = ""
        mvarPeriodType_CompanyCode.Value = ""
        mvarPeriodType_Code.Value = ""
        mvarTCurrency_CompanyCode.Value = ""
        mvarTCurrency_Code.Value = ""
        ' Amounts start null rather than zero, so an amount never set can be told apart from a
        ' zero price.
        mvarPrice.SetNull()
        mvarMoreUnitPrice.SetNull()
        mvarDiscountPrice.SetNull()
        mvarDiscountMoreUnitPrice.SetNull()
        ' InsertDate takes the construction time, and AddNew does not reset it. Ticket_MinUnit is
        ' not set here and starts at 0.
        mvarInsertDate.Value = Now
        ' UpdateDate also takes the construction time, so a fresh price has insert and update
        ' stamps within one call of each other until an Update passes Mandatory.
        mvarUpdateDate.Value = Now
        ' New prices start with status 1.
        mvarStatus = 1
    End Sub

    ''' <summary>
    ''' Every new GPrice runs the initializer and starts with blank codes, null amounts, current
    ''' dates and status 1.
    ''' </summary>
    Public Sub New()
        Class_Initialize_Renamed()
    End Sub

End Class
