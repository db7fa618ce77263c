' Represents one payment type and routes storage, lookups and extra-information links through
' GGLobal.MPayment and GGLobal.MMoreInfo. AddNew runs Mandatory, then the tape uniqueness check,
' then ValidateNumber, which can assign the next display order before the write. Update runs the
' first two checks only, and UpdateWithoutControl runs Mandatory alone. Delete refuses the payment
' types named as the cash and term payments in GDConfig. ToString formats the record according to
' the company's data presentation setting.
Option Strict Off
Option Explicit On

'-----------------------------------------------------------------------
'Class GPaymentType
'-----------------------------------------------------------------------
Public Class GPaymentType
    ''' <summary>
    ''' Values are passed to GDI.Error.Init by number. Mandatory also reports an empty company code
    ''' under EMandatoryCode.
    ''' </summary>
    Private Enum Error_Renamed
        EMandatoryCode
        EMandatoryLabel
        EValidateDelete
        EValidateUniqueTape
    End Enum
    Private Const MyDomain As GDeclaration.EGDDomain = GDeclaration.EGDDomain.EGDDGPaymentType

    Private mvarCompanyCode As New GBasic.GBString
    Private mvarCode As New GBasic.GBString
    Private mvarLabel As New GBasic.GBString
    ''' <summary>
    ''' Set to True by the constructor. The filtered MakeItemList overload selects on this flag.
    ''' </summary>
    Private mvarPrincipalCurrency As New GBasic.GBBoolean
    Private mvarDefaultCurrency_CompanyCode As New GBasic.GBString
    Private mvarDefaultCurrency As New GBasic.GBString
    Private mvarSelectCurrency As New GBasic.GBBoolean
    Private mvarSale As New GBasic.GBBoolean
    Private mvarCash As New GBasic.GBBoolean
    ''' <summary>
    ''' A tape of NOTAPE (0) means no tape is assigned, and the uniqueness check is then skipped.
    ''' </summary>
    Private mvarTape As Short
    Private Const NOTAPE As Short = 0
    Private mvarDisplayOrder As Byte
    ''' <summary>
    ''' A DisplayOrder equal to NOORDER (0) tells ValidateNumber to assign the next free order on
    ''' AddNew.
    ''' </summary>
    Private Const NOORDER As Short = 0
    Private mvarStatus As Byte
    Private mvarExternalRef As New GBasic.GBString
    Private mvarSortOrder As Long
    Private mvarUseCashDrawer As New GBasic.GBBoolean

    ''' <summary>
    ''' Default item list for the "PaymentType" entity, with suppliers included if WithSuppliers is
    ''' True.
    ''' </summary>
    Public Shared Function MakeItemList(ByVal Company As GCompany, ByVal WithSuppliers As Boolean) As GBasic.GItemList
        MakeItemList = GGData.MakeDefaultItemList("PaymentType", Company, WithSuppliers)
    End Function

    ''' <summary>
    ''' Builds the query directly so the list can be limited by PrincipalCurrency. The Boolean is
    ''' converted with VBtoSQL for the current database type, so the literal matches that backend.
    ''' With mainCurrency True, only principal-currency payment types of the company's configured
    ''' codes are listed, ordered by Code then CompanyCode.
    ''' </summary>
    Public Shared Function MakeItemList(ByVal Company As GCompany, ByVal WithSuppliers As Boolean, ByVal mainCurrency As Boolean) As GBasic.GItemList
        'This method adds a new parameter that specifies the currency payment 
        Dim SQL_Text As String
        SQL_Text = "SELECT Code,Label,CompanyCode"
        SQL_Text = SQL_Text & " FROM PaymentType "
        SQL_Text = SQL_Text & " WHERE CompanyCode " & Company.ConfigCodeToSQLEgal(True)
        SQL_Text = SQL_Text & " AND PrincipalCurrency=" & (New GBasic.GBBoolean(mainCurrency)).VBtoSQL(GGlobal.MDB.BaseType)
        SQL_Text = SQL_Text & " ORDER BY Code,CompanyCode"
        Return GGData.MakeItemList(True, WithSuppliers, SQL_Text, "Code", "CompanyCode", "Label")
    End Function

    Public Shared Function MakeItemListWithoutCode(ByVal Company As GCompany, ByVal WithSuppliers As Boolean) As GBasic.GItemList
        MakeItemListWithoutCode = GGData.MakeDefaultItemListWithoutCode("PaymentType", Company, WithSuppliers)
    End Function

    ''' <summary>
    ''' Checks mandatory fields and tape uniqueness but never assigns a display order, so
    ''' DisplayOrder is saved as it stands.
    ''' </summary>
    Public Function Update(ByRef GCommit As Boolean) As Boolean
        Dim Valid As Boolean

        Valid = ValidateUpdate()
        If Valid Then
            Valid = GGLobal.MPayment.UpdatePaymentType(Me, GCommit)
        End If

        Update = Valid
    End Function

    ''' <summary>
    ''' Skips the tape uniqueness check and keeps only the mandatory fields check, so a tape already
    ''' used by another payment type can be saved through this path.
    ''' </summary>
    Public Function UpdateWithoutControl(ByRef GCommit As Boolean) As Boolean
        Dim Valid As Boolean

        Valid = Mandatory()
        If Valid Then
            Valid = GGLobal.MPayment.UpdatePaymentType(Me, GCommit)
        End If

        UpdateWithoutControl = Valid
    End Function

    ''' <summary>
    ''' ValidateNumber may change DisplayOrder during validation, so the stored order can differ
    ''' from what the caller set.
    ''' </summary>
    Public Function AddNew(ByRef GCommit As Boolean) As Boolean
        Dim Valid As Boolean

        Valid = ValidateAddNew()
        If Valid Then
            Valid = GGLobal.MPayment.AddNewPaymentType(Me, GCommit)
        End If

        AddNew = Valid
    End Function

    ''' <summary>
    ''' Payment types referenced by the configuration as the cash or term payment are refused before
    ''' the manager is called.
    ''' </summary>
    Public Function Delete(ByRef GCommit As Boolean) As Boolean
        Dim Valid As Boolean

        Valid = ValidateDelete()
        If Valid Then
            Valid = GGLobal.MPayment.DeletePaymentType(Me, GCommit)
        End If

        Delete = Valid
    End Function

    ''' <summary>
    ''' Returns a collection because more than one payment type can carry the same ExternalRef.
    ''' </summary>
    Public Shared Function FindByExternalRef(ByVal ExternalRef As GBasic.GBString) As GBasic.GGenericCollection(Of GPaymentType)
        Return GGLobal.MPayment.FindPaymentTypeByExternalRef(ExternalRef)
    End Function

    ''' <summary>
    ''' Stored as is; no validation here reads SortOrder.
    ''' </summary>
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

    Public Property Status() As Byte
        Get
            Status = mvarStatus
        End Get
        Set(ByVal Value As Byte)
            mvarStatus = Value
        End Set
    End Property

    Public Property Tape() As Short
        Get
            Tape = mvarTape
        End Get
        Set(ByVal Value As Short)
            mvarTape = Value
        End Set
    End Property

    ''' <summary>
    ''' A Byte, so display orders range from 0 to 255, and 0 means "assign automatically" on AddNew.
    ''' </summary>
    Public Property DisplayOrder() As Byte
        Get
            DisplayOrder = mvarDisplayOrder
        End Get
        Set(ByVal Value As Byte)
            mvarDisplayOrder = Value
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

    Public Property DefaultCurrency() As GBasic.GBString
        Get
            DefaultCurrency = mvarDefaultCurrency
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarDefaultCurrency = Value
        End Set
    End Property

    Public Property DefaultCurrency_CompanyCode() As GBasic.GBString
        Get
            DefaultCurrency_CompanyCode = mvarDefaultCurrency_CompanyCode
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarDefaultCurrency_CompanyCode = Value
        End Set
    End Property

    Public Property PrincipalCurrency() As GBasic.GBBoolean
        Get
            PrincipalCurrency = mvarPrincipalCurrency
        End Get
        Set(ByVal Value As GBasic.GBBoolean)
            mvarPrincipalCurrency = Value
        End Set
    End Property

    Public Property UseCashDrawer() As GBasic.GBBoolean
        Get
            UseCashDrawer = mvarUseCashDrawer
        End Get
        Set(ByVal Value As GBasic.GBBoolean)
            mvarUseCashDrawer = Value
        End Set
    End Property

    Public Property Sale() As GBasic.GBBoolean
        Get
            Sale = mvarSale
        End Get
        Set(ByVal Value As GBasic.GBBoolean)
            mvarSale = Value
        End Set
    End Property

    Public Property SelectCurrency() As GBasic.GBBoolean
        Get
            SelectCurrency = mvarSelectCurrency
        End Get
        Set(ByVal Value As GBasic.GBBoolean)
            mvarSelectCurrency = Value
        End Set
    End Property

    Public Property Cash() As GBasic.GBBoolean
        Get
            Cash = mvarCash
        End Get
        Set(ByVal Value As GBasic.GBBoolean)
            mvarCash = Value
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

    ''' <summary>
    ''' The first test always runs. Each later test uses And with Valid, so both sides are
    ''' evaluated, but once Valid is False it stays False and no further error is recorded. Only the
    ''' first missing field is reported.
    ''' </summary>
    Private Function Mandatory() As Boolean
        Dim Valid As Boolean

        Valid = True
        If mvarCompanyCode.Value = "" Then
            GDI.Error.Init(MMessage, MyDomain, Error_Renamed.EMandatoryCode, GBasic.GDeclaration.EErrorLevel.Critical, "GPaymentType", "Mandatory", "", "", 0, "")
            Valid = False
        End If
        If Valid And mvarCode.Value = "" Then
            GDI.Error.Init(MMessage, MyDomain, Error_Renamed.EMandatoryCode, GBasic.GDeclaration.EErrorLevel.Critical, "GPaymentType", "Mandatory", "", "", 0, "")
            Valid = False
        End If
        If Valid And mvarLabel.Value = "" Then
            GDI.Error.Init(MMessage, MyDomain, Error_Renamed.EMandatoryLabel, GBasic.GDeclaration.EErrorLevel.Critical, "GPaymentType", "Mandatory", "", "", 0, "")
            Valid = False
        End If
        Mandatory = Valid
    End Function
    ''' <summary>
    ''' Deletion is blocked only when both the code and the company code match one of the two
    ''' configured payment types.
    ''' </summary>
    Private Function ValidateDelete() As Boolean
        Dim Valid As Boolean

        Valid = True
        ' And binds tighter than Or, so this reads as (cash code and cash company match) Or (term
        ' code and term company match). For example, the right code with a different company code
        ' passes unless it matches the term pair.
        If GGLobal.GDI.GDConfig.CashPayment_Code.Value = mvarCode.Value And GGLobal.GDI.GDConfig.CashPayment_CompanyCode.Value = mvarCompanyCode.Value Or GGLobal.GDI.GDConfig.TermPayment_Code.Value = mvarCode.Value And GGLobal.GDI.GDConfig.TermPayment_CompanyCode.Value = mvarCompanyCode.Value Then
            GDI.Error.Init(MMessage, MyDomain, Error_Renamed.EValidateDelete, GBasic.GDeclaration.EErrorLevel.Critical, "GPaymentType", "ValidateDelete", "", "", 0, "")
            Valid = False
        End If
        ValidateDelete = Valid
    End Function

    Private Function ValidateUpdate() As Boolean
        Dim Valid As Boolean

        ' Updates check tape uniqueness but skip ValidateNumber, so a zero DisplayOrder is not
        ' filled in on update.
        Valid = Mandatory()
        ' CheckTape
        If Valid Then
            Valid = ValidateUniqueKey()
        End If

        ValidateUpdate = Valid
    End Function

    Private Function ValidateAddNew() As Boolean
        Dim Valid As Boolean

        ' The order matters: ValidateNumber runs last, so the display order is assigned only after
        ' the mandatory and tape checks have passed.
        Valid = Mandatory()
        ' Check Tape
        If Valid Then
            Valid = ValidateUniqueKey()
        End If

        'check Order
        If Valid Then
            Valid = ValidateNumber()
        End If


        ValidateAddNew = Valid
    End Function
    ''' <summary>
    ''' The manager is asked whether the company code, code and tape pair is found. A True answer is
    ''' treated as a conflict, and the code is passed as error detail.
    ''' </summary>
    Private Function ValidateUniqueKey() As Boolean
        Dim Valid As Boolean
        Dim Find As Boolean

        Valid = True
        ' Check that the tape not exist.
        If Not (mvarTape = NOTAPE) Then
            Find = GGLobal.MPayment.FindPaymentTypeTape(mvarCompanyCode, mvarCode, mvarTape)
            If Find Then
                GDI.Error.Init(MMessage, MyDomain, Error_Renamed.EValidateUniqueTape, GBasic.GDeclaration.EErrorLevel.Critical, "GPaymentType", "ValidateDelete", mvarCode.Value, "", 0, "")
                Valid = False
            End If
        End If

        ValidateUniqueKey = Valid
    End Function

    ''' <summary>
    ''' Only a zero DisplayOrder is replaced; any value the caller set is kept. The manager returns
    ''' the current highest order through MaxOrder. If MaxOrder is 4, the new order is 5. If
    ''' MaxOrder is 255, the sum 256 does not fit in a Byte and the assignment raises an overflow
    ''' under default checking. If the lookup fails, the order stays 0 and AddNew returns False.
    ''' </summary>
    Private Function ValidateNumber() As Boolean
        Dim MaxOrder As Byte
        Dim Valid As Boolean

        Valid = True

        If mvarDisplayOrder = NOORDER Then
            Valid = GGLobal.MPayment.FindPaymentTypeOrder(MaxOrder)
            If Valid Then
                mvarDisplayOrder = MaxOrder + 1
            End If
        End If
        ValidateNumber = Valid
    End Function

    ''' <summary>
    ''' The defaults make a new payment type an active principal-currency sale type with no tape and
    ''' no display order, so AddNew assigns the order. Cash and ExternalRef keep their freshly
    ''' constructed wrapper values.
    ''' </summary>
    Private Sub Class_Initialize_Renamed()
        mvarCompanyCode.Value = ""
        mvarCode.Value = ""
        mvarLabel.Value = ""
        mvarStatus = GDeclaration.EStatus.EStarted
        mvarPrincipalCurrency.Value = True
        mvarSelectCurrency.Value = False
        mvarDisplayOrder = 0
        mvarTape = 0
        mvarSale.Value = True
        mvarUseCashDrawer.Value = False
    End Sub

    Public Sub New()
        Class_Initialize_Renamed()
    End Sub

    ''' <summary>
    ''' Obligatory and MIOrder are stored with the link between this payment type and MoreInfo.
    ''' </summary>
    Public Function LinkMoreInfo(ByRef MoreInfo As GMoreInfo, ByRef Obligatory As GBasic.GBBoolean, ByRef MIOrder As GBasic.GBInteger, ByRef GCommit As Boolean) As Boolean
        LinkMoreInfo = GGLobal.MPayment.LinkMoreInfo(Me, MoreInfo, Obligatory, MIOrder, GCommit)
    End Function

    Public Function DeleteAllLinkMoreInfo(ByRef GCommit As Boolean) As Boolean
        DeleteAllLinkMoreInfo = GGLobal.MPayment.DeleteAllLinkMoreInfo(Me, GCommit)
    End Function

    ''' <summary>
    ''' Looks up one specific link by the extra-information company code and code, returning the
    ''' linked object, its obligatory flag and its order through ByRef.
    ''' </summary>
    Public Function FindLinkMoreInfo(ByVal MoreInfoCompanyCode As GBasic.GBString, ByVal MoreInfoCode As GBasic.GBString, ByRef MoreInfo As GData.GMoreInfo, ByRef Obligatory As Boolean, ByRef MIOrder As Short) As Boolean
        FindLinkMoreInfo = GGLobal.MMoreInfo.FindPaymentLinkMoreInfo(Me, MoreInfoCompanyCode, MoreInfoCode, MoreInfo, Obligatory, MIOrder)
    End Function

    ''' <summary>
    ''' Starts an iteration over this payment type's links and returns False when there is none.
    ''' </summary>
    Public Function FindFirstLinkMoreInfo(ByRef MoreInfo As GData.GMoreInfo, ByRef Obligatory As Boolean, ByRef MIOrder As Short) As Boolean
        FindFirstLinkMoreInfo = GGLobal.MMoreInfo.FindFirstPaymentLinkMoreInfo(Me, MoreInfo, Obligatory, MIOrder)
    End Function

    ''' <summary>
    ''' This call is given no payment type, so it has nothing here that says which list to continue.
    ''' Call FindFirstLinkMoreInfo first and loop until it returns False.
    ''' </summary>
    Public Function FindNextLinkMoreInfo(ByRef MoreInfo As GData.GMoreInfo, ByRef Obligatory As Boolean, ByRef MIOrder As Short) As Boolean
        FindNextLinkMoreInfo = GGLobal.MMoreInfo.FindNextPaymentLinkMoreInfo(MoreInfo, Obligatory, MIOrder)
    End Function

    ''' <summary>
    ''' The company's data presentation setting picks the format. With code "C1" and label "Card",
    ''' ERName gives "Card", ERCodeName gives "C1 Card" and ERNameCode gives "Card (C1)". With no
    ''' setting, or any other representation, the default Object.ToString result (the type name) is
    ''' returned.
    ''' </summary>
    Public Overrides Function ToString() As String
        Dim dataPres As GDataPresentation
        dataPres = GDataProxy.GetDataPresentation(Me.CompanyCode.Value, GDeclaration.EDataType.EDTPayment)

        If Not dataPres Is Nothing Then

            Select Case dataPres.Representation
                Case GDeclaration.ERepresentation.ERName
                    Return Me.mvarLabel.Value

                Case GDeclaration.ERepresentation.ERCodeName
                    ' Chr(32) is a space.
                    Return Me.mvarCode.Value + Chr(32) + Me.mvarLabel.Value

                Case GDeclaration.ERepresentation.ERNameCode
                    Return Me.mvarLabel.Value + " (" + Me.mvarCode.Value & ")"

            End Select

        End If
        'Default
        Return MyBase.ToString()
    End Function

End Class
'-----------------------------------------------------------------------
'End Class GPaymentType
'-----------------------------------------------------------------------
