''' <summary>
''' Holds one paper record (company code, code, label, price, currency and two flags) in GBasic
''' value wrappers, and hands add, update, delete and stock-link work to GGlobal.MPrinting. Each
''' public operation first runs its private Validate function and returns False without calling the
''' printing module when that check fails. The add, update and link checks share Mandatory, which
''' reports the first missing field through GGlobal.GDI.Error. Delete chains three removals and
''' stops at the first failure. The constructor creates every wrapper before
''' Class_Initialize_Renamed sets their starting values.
''' </summary>
Public Class GPaper
    ''' <summary>
    ''' Each member is passed as the error number to the error initializer in Mandatory, so
    ''' reordering the members changes the reported values 0, 1 and 2.
    ''' </summary>
    Private Enum Error_Renamed
        EMandatoryCompanyCode
        EMandatoryCode
        EMandatoryLabel
    End Enum

    Private Const MyDomain As GDeclaration.EGDDomain = GDeclaration.EGDDomain.EGDDGPaper

    ''' <summary>
    ''' Each wrapper is created in New and gets its starting Value in Class_Initialize_Renamed.
    ''' </summary>
    Private mvarCompanyCode As GBasic.GBString
    Private mvarCode As GBasic.GBString
    Private mvarLabel As GBasic.GBString
    Private mvarPrice As GBasic.GBDouble
    Private mvarCurrency_CompanyCode As GBasic.GBString
    Private mvarCurrencyCode As GBasic.GBString
    Private mvarCashDeskStock As GBasic.GBBoolean
    Private mvarSequentialPaper As GBasic.GBBoolean
    
    ''' <summary>
    ''' Delegates to GGData with the fixed key "Paper", so the list contents come entirely from that
    ''' shared builder.
    ''' </summary>
    Public Shared Function MakeItemList(ByVal Company As GCompany, ByVal WithSuppliers As Boolean) As GBasic.GItemList
        Return GGData.MakeDefaultItemList("Paper",Company,WithSuppliers)
    End Function

    Public Shared Function MakeItemListWithoutCode(ByVal Company As GCompany, ByVal WithSuppliers As Boolean) As GBasic.GItemList
        Return GGData.MakeDefaultItemListWithoutCode("Paper",Company,WithSuppliers)
    End Function

    ''' <summary>
    ''' Returns False without calling AddNewPaper when Mandatory fails; otherwise the result and the
    ''' commit decision come from AddNewPaper.
    ''' </summary>
    Public Function AddNew(ByRef GCommit As Boolean) As Boolean

        Dim ErrorFound As Boolean
        Dim AddNew_Renamed As Boolean

        ErrorFound = Not ValidateAddNew()
        If ErrorFound = False Then
            AddNew_Renamed = GGlobal.MPrinting.AddNewPaper(Me, GCommit)
        Else
            AddNew_Renamed = False
        End If

        AddNew = AddNew_Renamed
    End Function

    ''' <summary>
    ''' Requires the same fields as AddNew. The stock date, start and end numbers and quantity are
    ''' passed to LinkPaperStock unchanged, with no range check here.
    ''' </summary>
    Public Function LinkStock(ByRef LStockDate As GBasic.GBDate, ByRef LStartNum As Integer, ByRef LEndNum As Integer, ByRef LQuantity As Integer, ByRef GCommit As Boolean) As Boolean
        Dim ErrorFound As Boolean
        Dim LinkStock_Renamed As Boolean

        ErrorFound = Not ValidateLink
        If Not ErrorFound Then
            LinkStock_Renamed = GGlobal.MPrinting.LinkPaperStock(Me, LStockDate, LStartNum, LEndNum, LQuantity, GCommit)
        Else
            LinkStock_Renamed = False
        End If

        LinkStock = LinkStock_Renamed
    End Function

    ''' <summary>
    ''' Removes the stock links, then the cash desk model links, then the paper itself. Each step
    ''' runs only if every earlier step succeeded, and any failure makes the result False.
    ''' </summary>
    Public Function [Delete](ByRef GCommit As Boolean) As Boolean
        Dim ErrorFound As Boolean
        Dim Delete_Renamed As Boolean

        ErrorFound = Not ValidateDelete()
        ' When GCommit is True, DeleteLinkStock opens and ends its own transaction before the cash
        ' desk unlink and DeletePaper run.
        If Not ErrorFound Then ErrorFound = Not DeleteLinkStock(GCommit)
        ' The cash desk unlink always receives False, whatever the caller passed as GCommit.
        If Not ErrorFound Then ErrorFound = Not GGlobal.MCashDesk.UnlinkCashDeskModelFromPaper(Me, False)
        If Not ErrorFound Then
            Delete_Renamed = GGlobal.MPrinting.DeletePaper(Me, GCommit)
        Else
            Delete_Renamed = False
        End If

        [Delete] = Delete_Renamed
    End Function

    Public Function DeleteLinkStock(ByRef GCommit As Boolean) As Boolean

        Dim ErrorFound As Boolean
        Dim DeleteLinkStock_Renamed As Boolean

        ErrorFound = Not ValidateDeleteLink()
        If Not ErrorFound Then
            ' DeleteLinkPaper always receives False. This method brackets it with BeginTransaction
            ' and EndTransaction only when GCommit is True.
            If GCommit Then ErrorFound = Not GGlobal.MDB.BeginTransaction()
            If Not ErrorFound Then ErrorFound = Not GGlobal.MPrinting.DeleteLinkPaper(Me, False)
            ' The argument is True only when the deletion succeeded. This line also runs when
            ' BeginTransaction itself failed, and then it passes False.
            If GCommit Then Call GGlobal.MDB.EndTransaction(Not ErrorFound)
        End If
        If Not ErrorFound Then
            DeleteLinkStock_Renamed = True
        Else
            DeleteLinkStock_Renamed = False
        End If

        DeleteLinkStock = DeleteLinkStock_Renamed

    End Function

    ''' <summary>
    ''' Uses the same mandatory-field rule as AddNew before calling UpdatePaper.
    ''' </summary>
    Public Function Update(ByRef GCommit As Boolean) As Boolean

        Dim ErrorFound As Boolean
        Dim Update_Renamed As Boolean

        ErrorFound = Not ValidateUpdate()
        If Not ErrorFound Then
            Update_Renamed = GGlobal.MPrinting.UpdatePaper(Me, GCommit)
        Else
            Update_Renamed = False
        End If

        Update = Update_Renamed
    End Function

    ''' <summary>
    ''' Each setter replaces the whole wrapper held in the field instead of changing its Value.
    ''' </summary>
    Public Property CashDeskStock() As GBasic.GBBoolean
        Get
            CashDeskStock = mvarCashDeskStock
        End Get
        Set(ByVal Value As GBasic.GBBoolean)
            mvarCashDeskStock = Value
        End Set
    End Property
    
    Public Property SequentialPaper() As GBasic.GBBoolean
        Get
            SequentialPaper = mvarSequentialPaper
        End Get
        Set(ByVal Value As GBasic.GBBoolean)
            mvarSequentialPaper = Value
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

    Public Property Currency_CompanyCode() As GBasic.GBString
        Get
            Currency_CompanyCode = mvarCurrency_CompanyCode
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarCurrency_CompanyCode = Value
        End Set
    End Property

    Public Property CurrencyCode() As GBasic.GBString
        Get
            CurrencyCode = mvarCurrencyCode
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarCurrencyCode = Value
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

    Public Property Price() As GBasic.GBDouble
        Get
            Price = mvarPrice
        End Get
        Set(ByVal Value As GBasic.GBDouble)
            mvarPrice = Value
        End Set
    End Property

    ''' <summary>
    ''' Returns True only when company code, code and label are all non-empty. Checks stop at the
    ''' first empty field in the order company code, code, label, so only one error is raised per
    ''' call.
    ''' </summary>
    Private Function Mandatory() As Boolean
        Dim Valid As Boolean

        Valid = True

        ' An empty company code stops the later tests, because Valid is already False.
        If mvarCompanyCode.Value = "" Then
            Call GGlobal.GDI.Error.Init(GGlobal.MMessage, 45, Error_Renamed.EMandatoryCompanyCode, GBasic.GDeclaration.EErrorLevel.ELError, "GPaper", "Mandatory", "", "", 0, "")
            Valid = False
        End If

        ' For example, with company code "C1", code "" and label "", only EMandatoryCode is
        ' raised. Valid becomes False here, so the label test is skipped.
        If Valid And mvarCode.Value = "" Then
            Call GGlobal.GDI.Error.Init(GGlobal.MMessage, 45, Error_Renamed.EMandatoryCode, GBasic.GDeclaration.EErrorLevel.ELError, "GPaper", "Mandatory", "", "", 0, "")
            Valid = False
        End If

        If Valid And mvarLabel.Value = "" Then
            Call GGlobal.GDI.Error.Init(GGlobal.MMessage, 45, Error_Renamed.EMandatoryLabel, GBasic.GDeclaration.EErrorLevel.ELError, "GPaper", "Mandatory", "", "", 0, "")
            Valid = False
        End If

        Mandatory = Valid
    End Function


    ''' <summary>
    ''' Always True, so Delete never fails at this first check.
    ''' </summary>
    Private Function ValidateDelete() As Boolean

        ValidateDelete = True

    End Function


    ''' <summary>
    ''' Always True, so DeleteLinkStock can fail only at the transaction or DeleteLinkPaper step.
    ''' </summary>
    Private Function ValidateDeleteLink() As Boolean

        ValidateDeleteLink = True

    End Function

    ''' <summary>
    ''' Update, AddNew and LinkStock all enforce exactly the Mandatory rule.
    ''' </summary>
    Private Function ValidateUpdate() As Boolean

        ValidateUpdate = Mandatory()
    End Function

    Private Function ValidateAddNew() As Boolean

        ValidateAddNew = Mandatory
    End Function

    Private Function ValidateLink() As Boolean
        ValidateLink = Mandatory
    End Function

    ''' <summary>
    ''' Sets Value on each wrapper, so it must run after New has created them. Otherwise the
    ''' wrappers would not exist yet.
    ''' </summary>
    Private Sub Class_Initialize_Renamed()
        mvarCompanyCode.Value = ""
        mvarCode.Value = ""
        mvarLabel.Value = ""
        mvarPrice.Value = 0
        mvarCurrencyCode.Value = ""
        mvarCurrency_CompanyCode.Value = ""
        mvarCashDeskStock.Value = False
        mvarSequentialPaper.Value = False
    End Sub

    Public Sub New()
        mvarCompanyCode = New GBasic.GBString
        mvarCode = New GBasic.GBString
        mvarLabel = New GBasic.GBString
        mvarPrice = New GBasic.GBDouble
        mvarCurrency_CompanyCode = New GBasic.GBString
        mvarCurrencyCode = New GBasic.GBString
        mvarCashDeskStock = New GBasic.GBBoolean
        mvarSequentialPaper = New GBasic.GBBoolean

        ' Called last so that a new paper starts with empty strings, a zero price and False flags.
        Call Class_Initialize_Renamed()
    End Sub

End Class
