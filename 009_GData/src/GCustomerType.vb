Imports GBasic

''' <summary>
''' Represents a Customer Category.
''' </summary>
''' <remarks>Customer Categories is an element used to enrich CRM features (for example). When resource has localized properties, localizing Customer Category can be handy: Example: French - Particulier, English - Individual...
''' </remarks>
''' <list type="bullet">
''' <listheader><term>Managing Customer Category:</term></listheader>
''' <item><term>Create with)</term><definition>AddNew </definition></item>
''' <item><term>Read with </term><definition>Find(), FindFirst() ... FindNext() and GetAllTickets()</definition></item>
''' <item><term>Update with </term><definition>Update</definition></item>
''' <item><term>Delete with </term><definition>Delete</definition></item>
''' <item><term>Localize with</term><definition> AddNewLocalizedLabel and DeleteLocalizedLabel </definition></item>
''' <item><term>FindBestLabel has is a shared function that allows to find the best existing localized label available for a specified language.</term></item>
''' <listheader><term>Relationships:</term></listheader>
''' <item>A Customer Category is shared by <see cref="GConsumer"></see>.</item>
''' <item>A Customer Category is shared by <see cref="GTicket"></see>.</item>
''' <item>A Customer Category is optionally of <see cref="GSupplier"></see>. For detailed information about <see cref="GSupplier"></see> relationship refers to GSupplier documentation</item>
''' </list>
Public Class GCustomerType

    ''' <summary>
    ''' These values identify which mandatory field was missing; Mandatory passes them to
    ''' GDI.Error.Init with message group 19.
    ''' </summary>
    Private Enum Error_Renamed
        EMandatoryCompanyCode
        EMandatoryCode
        EMandatoryLabel
    End Enum

    Private Const MyDomain As GDeclaration.EGDDomain = GDeclaration.EGDDomain.EGDDGCustomerType

    '---Attribute Definitions
    Private mvarCompanyCode As GBasic.GBString
    Private mvarCode As GBasic.GBString
    Private mvarLabel As GBasic.GBString
    ''' <summary>
    ''' AgeMin and AgeMax start at -1 when constructed. Nothing in this class checks that AgeMin is
    ''' lower than AgeMax.
    ''' </summary>
    Private mvarAgeMin As Integer
    Private mvarAgeMax As Integer
    Private mvarInsertDate As GBasic.GBDate
    Private mvarUpdateDate As GBasic.GBDate
    ''' <summary>
    ''' Starts at 1 when constructed, which the constructor treats as active.
    ''' </summary>
    Private mvarStatus As Byte
    Private mvarExternalRef As GBasic.GBString '--- Element in an external Database used as reference in the Imports/Exports operations
    Private mvarSortOrder As Long    '--- Used to define the Sort order of the items

    ''' <summary>
    ''' The list is built by entity name, so the "CustomerType" string must stay as it is.
    ''' WithSuppliers is passed through unchanged.
    ''' </summary>
    Public Shared Function MakeItemList(ByVal Company As GCompany, ByVal WithSuppliers As Boolean) As GBasic.GItemList
        Return GGData.MakeDefaultItemList("CustomerType", Company, WithSuppliers)
    End Function

    Public Shared Function MakeItemListWithoutCode(ByVal Company As GCompany, ByVal WithSuppliers As Boolean) As GBasic.GItemList
        Return GGData.MakeDefaultItemListWithoutCode("CustomerType", Company, WithSuppliers)
    End Function

    Public Shared Function MakeItemListAllCompanies() As GBasic.GItemList
        ' The Boolean is True only when more than one company is defined. With a single company it
        ' is False.
        Return GBasic.GItemList.MakeDefaultListCodeAndCompany(GGlobal.MDB, (GGlobal.GDI.NumberOfCompany > 1), "CustomerType", Nothing)
    End Function

    ''' <summary>Returns/sets the Sort order of the object items</summary>
    Public Property SortOrder() As Long
        Get
            Return mvarSortOrder
        End Get
        Set(ByVal Value As Long)
            mvarSortOrder = Value
        End Set
    End Property
    ''' <summary>Returns/sets the ExternalRef of the element</summary>
    Public Property ExternalRef() As GBasic.GBString
        Get
            Return mvarExternalRef
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarExternalRef = Value
        End Set
    End Property
    ''' <summary>Returns/sets the status of the element</summary>
    Public Property Status() As Byte
        Get
            Return mvarStatus
        End Get
        Set(ByVal Value As Byte)
            mvarStatus = Value
        End Set
    End Property

    '---Cannot define an attribute Label
    '---Renaming it to mvarLabel
    ''' <summary>Returns/sets the Label property of this element. Designates the name used to identify this customer type.
    ''' Label property is "localizable". So different values of this property depending on the language of the user can be defined by using the <see cref="GLabelView"></see> object.
    ''' Related functions are: <see cref="AddNewLocalizedLabel"></see> and <see cref="DeleteLocalizedLabel"></see> .</summary>
    ''' <example>Following code illustrates how to change the value of the Label for a French user via LabelView object      
    ''' <code>
    ''' Dim lcustomertype As New GCustomerType (initialized when creating the customer type ...)
    ''' Dim llabel As New GLabelView 
    ''' llabel.Label.Value="shareholder"
    ''' llabel.Language.Value= French`
    ''' lcustomertype.AddLocalizedLabel (llabel)
    ''' </code>			
    ''' </example>
    Property Label() As GBasic.GBString
        Get
            Return mvarLabel
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarLabel = Value
        End Set
    End Property
    ''' <summary>Returns/sets the Code property of this element.
    ''' Designates the Code used to identify this customer type. It is the user/external reference for this element. Identifies uniquely a customer type within a company.</summary>
    Property Code() As GBasic.GBString
        Get
            Return mvarCode
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarCode = Value
        End Set
    End Property
    ''' <summary>Returns/sets the value of the CompanyCode property of this element. Must refer to an existing company</summary>
    Property CompanyCode() As GBasic.GBString
        Get
            Return mvarCompanyCode
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarCompanyCode = Value
        End Set
    End Property
    ''' <summary>Returns/sets the minimum age property of this element (when required by the traditional profile of the customer type). AgeMin property must be lower than AgeMax</summary>
    Property AgeMin() As Integer
        Get
            Return mvarAgeMin
        End Get
        Set(ByVal Value As Integer)
            mvarAgeMin = Value
        End Set
    End Property
    ''' <summary>Returns/sets the maximum age property of this element (when required by the traditional profile of the customer type). AgeMin property must be lower than AgeMax</summary>
    Public Property AgeMax() As Integer
        Get
            Return mvarAgeMax
        End Get
        Set(ByVal Value As Integer)
            mvarAgeMax = Value
        End Set
    End Property
    ''' <summary>Returns/sets the InsertDate of this element. 
    ''' The Insert Date property is set automatically by the system when the customer type is inserted  in the database.
    ''' </summary>
    Property InsertDate() As GBasic.GBDate
        '---This is the TimeStamp of creation
        Get
            Return mvarInsertDate
        End Get
        Set(ByVal Value As GBasic.GBDate)
            mvarInsertDate = Value
        End Set
    End Property

    ''' <summary>Returns/sets the UpdateDate of this element. 
    ''' The Update Date property is set automatically by the system for a new customer type or when the customer type updated.
    ''' </summary>
    Property UpdateDate() As GBasic.GBDate
        Get
            Return mvarUpdateDate
        End Get
        Set(ByVal Value As GBasic.GBDate)
            mvarUpdateDate = Value
        End Set
    End Property
    '---AddNew Methods
    ''' <summary>Adds a Customer Category to GData database with the associated Fields (properties). 
    ''' AddNew Method creates a Customer Category in the GData database. </summary>
    ''' <param name="GCommit" type="bool">GCommit ("Commit") indicates if the method performs the commit actions or keeps waiting for  other actions.</param>
    ''' <returns>True if successful, else return False.</returns>
    ''' <list type="bullet">
    ''' <listheader>Exceptions</listheader>
    ''' <item>Check that mandatory fields are Code, Label and CompanyCode</item>
    ''' </list>
    Public Function AddNew(ByRef GCommit As Boolean) As Boolean
        Dim RCode As Boolean

        '---Validate inputs according to Class Rules
        RCode = ValidateAddNew()
        ' The database call runs only when every mandatory field is set. GCommit is passed ByRef,
        ' so the callee may change the caller's variable.
        If RCode Then RCode = GGlobal.MTicket.AddNewCustomerType(Me, GCommit)
        AddNew = RCode
    End Function

    Public Function Find(ByVal CompanyCode As GBasic.GBString, ByVal Code As GBasic.GBString) As Boolean
        ' On success the found record is loaded into this instance.
        Find = GGlobal.MTicket.FindCustomerType(CompanyCode, Code, Me)
    End Function

    Shared Function FindByExternalRef(ByVal ExternalRef As GBasic.GBString) As GGenericCollection(Of GCustomerType)
        Return GGLOBAL.MTicket.FindCustomerTypeByExternalRef(ExternalRef)
    End Function
    ''' <summary>This method is obsolete. It is kept for compatibility since V5 only</summary>
    <Obsolete()> Public Function FindFirst(ByRef CompanyCode As GBasic.GBString) As Boolean
        ' This overload always asks for company suppliers as well (True). Use the two-argument
        ' overload to choose.
        FindFirst = GGlobal.GDI.FindFirstCustomerType(CompanyCode, True, Me)
    End Function
    Public Function FindFirst(ByVal CompanyCode As GBasic.GBString, ByVal WithCompanySuppliers As Boolean) As Boolean
        Return GGLOBAL.GDI.FindFirstCustomerType(CompanyCode, WithCompanySuppliers, Me) '--- With AdditionalSupliers as they don't have consumer categories in their data
    End Function

    ''' <summary>
    ''' Continues the scan started by FindFirst on this same instance, so call FindFirst first.
    ''' </summary>
    Public Function FindNext() As Boolean
        FindNext = GGlobal.MTicket.FindNextCustomerType(Me)
    End Function

    Public Function Delete(ByRef GCommit As Boolean) As Boolean
        Dim RCode As Boolean

        '---Validate inputs according to Class Rules
        RCode = ValidateDelete()
        ' ValidateDelete always returns True, so every call reaches DeleteCustomerType. Nothing
        ' here checks for tickets or consumers still using the category.
        If RCode Then RCode = GGlobal.MTicket.DeleteCustomerType(Me, GCommit)
        Delete = RCode
    End Function

    Public Function Update(ByRef GCommit As Boolean) As Boolean
        Dim RCode As Boolean

        '---Validate inputs according to Class Rules
        RCode = ValidateUpdate()
        ' UpdateDate has already been set to Now by ValidateUpdate before this call.
        If RCode Then RCode = GGlobal.MTicket.UpdateCustomerType(Me, GCommit)
        Update = RCode
    End Function

    Public Function GetAllTickets() As GCollectionGTicket
        Return GGlobal.MTicket.GetAllTicketsFromCategory(Me)
    End Function

    ''' <summary>
    ''' Fields are checked in this order: CompanyCode, Code, Label. Checking stops at the first
    ''' missing one, so only one error is recorded per call. Example: with both Code and Label
    ''' empty, only EMandatoryCode is reported.
    ''' </summary>
    Private Function Mandatory() As Boolean
        Dim RCode As Boolean

        RCode = True

        '---Check here for mandatory fields
        If mvarCompanyCode.Value = "" Then
            GGlobal.GDI.Error.Init(GGlobal.MMessage, 19, Error_Renamed.EMandatoryCompanyCode, GBasic.GDeclaration.EErrorLevel.ELError, "GCustomerType", "Mandatory", "", "", 0, "")
            RCode = False
        End If
        If RCode And mvarCode.Value = "" Then
            GGlobal.GDI.Error.Init(GGlobal.MMessage, 19, Error_Renamed.EMandatoryCode, GBasic.GDeclaration.EErrorLevel.ELError, "GCustomerType", "Mandatory", "", "", 0, "")
            RCode = False
        End If
        If RCode And mvarLabel.Value = "" Then
            GGlobal.GDI.Error.Init(GGlobal.MMessage, 19, Error_Renamed.EMandatoryLabel, GBasic.GDeclaration.EErrorLevel.ELError, "GCustomerType", "Mandatory", "", "", 0, "")
            RCode = False
        End If
        Mandatory = RCode

    End Function

    Private Function ValidateDelete() As Boolean

        ValidateDelete = True
    End Function

    ''' <summary>
    ''' UpdateDate is stamped only after the mandatory check passes. A rejected update leaves the
    ''' date unchanged. The date is also stamped when the database update itself then fails.
    ''' </summary>
    Private Function ValidateUpdate() As Boolean

        Dim RCode As Boolean

        RCode = Mandatory()
        If RCode Then
            '---Force Update DateTime=Now
            Me.UpdateDate.Value = Now
        End If
        ValidateUpdate = RCode
    End Function
    ''' <summary>
    ''' Unlike an update, adding does not refresh the dates. InsertDate and UpdateDate keep the time
    ''' the object was constructed, not the time it was saved.
    ''' </summary>
    Private Function ValidateAddNew() As Boolean
        ValidateAddNew = Mandatory()
    End Function

    ''' <summary>Default Constructor 
    ''' Do not call directly. To create a new instance of this object use <see cref="AddNew" /></summary>
    Public Sub New()

        ' The wrapper objects must exist before Class_Initialize_Renamed runs, because it assigns
        ' their Value members directly.
        mvarCompanyCode = New GBasic.GBString
        mvarCode = New GBasic.GBString
        mvarLabel = New GBasic.GBString
        mvarInsertDate = New GBasic.GBDate
        mvarUpdateDate = New GBasic.GBDate
        mvarExternalRef = New GBasic.GBString
        Class_Initialize_Renamed()

    End Sub
    Private Sub Class_Initialize_Renamed()
        mvarCompanyCode.Value = ""
        mvarCode.Value = ""
        mvarLabel.Value = ""
        ' -1 is the starting value for both ages on a new instance.
        mvarAgeMin = -1
        mvarAgeMax = -1
        ' Both dates take the same construction time. The update path replaces UpdateDate, but the
        ' add path does not.
        mvarInsertDate.Value = Now
        mvarUpdateDate.Value = Now
        '--- Status default is ACTIVE
        mvarStatus = 1
    End Sub

    ''' <summary>Delete Localized Labels for all languages. </summary>
    ''' <param name="GCommit" type="bool">GCommit ("Commit") indicates if the method performs the commit actions or keeps waiting for  other actions.</param>
    ''' <returns>True if successful, else return False.</returns>
    Public Function DeleteLocalizedLabels(ByVal GCommit As Boolean) As Boolean

        ' Labels are keyed on CompanyCode and Code, so both must hold the category's values before
        ' calling.
        Return GData.MLocalizedLabel.DeleteAll(Me.CompanyCode, Me.Code, 0, GDeclaration.ELocalizationObjectType.ECustomerType, GCommit)

    End Function
    ''' <summary>Delete localized labels for specified language.</summary>
    ''' <param name="Language" type="GDeclaration.EListLanguage">Language to be deleted in the list of localized labels.</param>
    ''' <param name="GCommit" type="bool">GCommit ("Commit") indicates if the method performs the commit actions or keeps waiting for  other actions.</param>
    ''' <returns>True if successful, else return False.</returns>
    Public Function DeleteLocalizedLabel(ByVal Language As GDeclaration.EListLanguage,
                                         ByVal GCommit As Boolean) As Boolean

        ' Removes only the given language; labels in other languages stay.
        Return GData.MLocalizedLabel.DeleteAll(Me.CompanyCode, Me.Code, 0, GDeclaration.ELocalizationObjectType.ECustomerType, Language, GCommit)

    End Function

    ''' <summary>Add new Localized Label in a specified language.</summary>
    ''' <param name="LabelView" type="GLabelView">LabelView Object that contains new label to be created.</param>
    ''' <param name="GCommit" type="bool">GCommit ("Commit") indicates if the method performs the commit actions or keeps waiting for  other actions.</param>
    ''' <returns>True if successful, else return False.</returns>
    Public Function AddNewLocalizedLabel(LabelView As GLabelView,
                                         ByVal GCommit As Boolean) As Boolean
        ' The label is stored under the current CompanyCode and Code, so set these before adding.
        Return GData.MLocalizedLabel.AddNew(Me.CompanyCode, Me.Code, 0, LabelView, GDeclaration.ELocalizationObjectType.ECustomerType, GCommit)
    End Function
    ''' <summary>Find the best label available in localized labels with specified LanguageId.
    ''' If a localized label corresponding to the <paramref name="ExpectedLanguage" /> exists, this one is used, else, 
    ''' the local label corresponding to the default <c>language</c> of the GData database is returned (if exists).</summary>
    ''' <param name="ExpectedLanguage" type="GDeclaration.EListLanguage">Language expected.</param>
    ''' <param name="Label" type="GLabelView">Found Label.</param>
    ''' <returns>True if a label can be found, else return False. If a label can be found, it is returned with its associated LanguageId value.</returns>
    ''' <remarks>The returned value is always a non empty string if the object initial Label property is not empty.</remarks>
    ''' <example>
    '''	Dim lCustomerName As GLabelView 
    '''	If MyConsumerClass.FindBestLabel (CustomerName,GApplication.UserlanguageId) Then
    '''	  Msgbox (lCustomerName.value)
    '''	Else
    '''	  Msgbox (MyConsumerClass.WholeSale.Value)
    '''	End if
    ''' </example>
    Public Shared Function FindBestLabel(ByVal CompanyCode As GBasic.GBString, ByVal Code As GBasic.GBString, ByVal ExpectedLanguage As GDeclaration.EListLanguage, ByRef Label As GLabelView) As Boolean

        '---Initializations
        Dim lConsumerClass As GCustomerType = New GCustomerType

        '---Check First if a label exists for the expected language
        If FindBestLocalizedLabel(CompanyCode, Code, ExpectedLanguage, Label) Then
            ' A label was found in either the expected language or the default language.
            FindBestLabel = True
        Else
            '---If not found, return the label corresponding to the base language
            If GGlobal.GDI.FindCustomerType(CompanyCode, Code, lConsumerClass) Then
                ' This fallback reads the category from the database and writes into Label's
                ' members directly. Label must therefore already be an instance when this branch
                ' is reached.
                Label.Label = lConsumerClass.Label.Value
                Label.Language = GGlobal.GDI.DefaultLanguage
                FindBestLabel = True
            Else
                ' Neither a localized label nor the category itself exists. Label keeps whatever
                ' the failed lookups left in it.
                FindBestLabel = False
            End If
        End If

    End Function
    ''' <summary>Find the best label available in localized labels with specified LanguageId.</summary>
    ''' <param name="customerType" type="GCustomerType">Object customerType.</param>
    ''' <param name="ExpectedLanguage" type="GDeclaration.EListLanguage">Language expected.</param>
    ''' <remarks>If the customer type is found then the label object contains the label string, else the label is set to the name of the customer type.</remarks>
    ''' <example>
    '''   Dim l As GLabelView 
    '''	l = GMyCustomerType.FindBestLabel (&lt;Object customerType&gt;, &lt;GApplication.UserLanguage&gt;)
    '''	<code>
    '''	If l IsNot Nothing THEN
    '''	  MsgBox(l.Label) </code>
    '''   Else
    '''     '---No labels at all (No label in any language), Use Consumer Class Label instead
    '''	Msgbox (GMyCustomerType.Label.Value)
    '''	End If
    ''' </example>
    ''' <returns>Returns a new GLabelView object. The Label attribute is returned with its associated LanguageId value.</returns>
    Public Shared Function FindBestLabel(ByVal customerType As GCustomerType, ByVal ExpectedLanguage As GDeclaration.EListLanguage) As GLabelView

        ' Unlike the other overload, the fallback here does no database read. It uses the Label of
        ' the object passed in, which may be empty or unsaved.
        Dim lLabelView As New GLabelView

        If Not FindBestLocalizedLabel(customerType.CompanyCode, customerType.Code, ExpectedLanguage, lLabelView) Then
            lLabelView.Label = customerType.Label.Value
            lLabelView.Language = GGlobal.GDI.DefaultLanguage
        End If
        Return lLabelView
    End Function
    ''' <summary>
    ''' Lookup order is the expected language first, then the database default language. The second
    ''' lookup is skipped when both languages are the same. Example: expected French with default
    ''' English tries French, then English, then returns False.
    ''' </summary>
    Private Shared Function FindBestLocalizedLabel(ByVal CompanyCode As GBasic.GBString, ByVal Code As GBasic.GBString, ByVal ExpectedLanguage As GDeclaration.EListLanguage, ByRef Label As GLabelView) As Boolean

        '---Expected Language Customer Category Label
        If FindCustomerTypeLabel(CompanyCode, Code, ExpectedLanguage, Label) Then
            Return True

        ElseIf ExpectedLanguage <> GGlobal.GDI.DefaultLanguage AndAlso FindCustomerTypeLabel(CompanyCode, Code, GGlobal.GDI.DefaultLanguage, Label) Then
            '---Find in GData Default language
            Return True
        Else
            Return False
        End If
    End Function
    Public Shared Function FindCustomerTypeLabel(ByVal CompanyCode As GBasic.GBString, ByVal Code As GBasic.GBString, ByVal Language As GDeclaration.EListLanguage, ByRef label As GLabelView) As Boolean
        ' The same 0 third argument is used by every localized-label call in this class. Keep it
        ' consistent, or labels written in one place will not be found in another.
        Return GData.MLocalizedLabel.Find(CompanyCode, Code, 0, Language, GDeclaration.ELocalizationObjectType.ECustomerType, label)
    End Function
    ''' <summary>Find all localized labels.</summary>
    ''' <example>
    ''' Dim clab() As GLabelView
    ''' Dim  i As Long
    ''' clab=MyConsumerClassLabelFactory.FindAllConsumerClassLabels (consumerclass)
    ''' For  i=0 to ConsumerClassLabels.ubpind
    ''' debug.print(clab(i).ConsumerClass.Value & " " & clab.label(i).LanguageId.value)
    ''' Next
    ''' </example>
    ''' <param name="CompanyCode" type="GBasic.GBString">Company code </param>
    ''' <param name="Code" type="GBasic.GBString">Customer Type's code.</param>
    ''' <returns>The list of Localized Labels as object GLabelView. If no labels exist, the list is empty or nothing.</returns>
    Public Shared Function FindAllLabels(ByVal CompanyCode As GBasic.GBString, ByVal Code As GBasic.GBString) As GLabelView()
        Return GData.MLocalizedLabel.FindAll(CompanyCode, Code, 0, GDeclaration.ELocalizationObjectType.ECustomerType)
    End Function

    ''' <summary>Returns Customer Category's Label property. </summary>
    ''' <returns>Label property of this Customer Category</returns>
    Public Overrides Function ToString() As String

        Dim lView As GDataPresentation
        ' The display format is configured per company for the consumer-category data type.
        ' GDataPresentation.Update and Delete reset GDataProxy's presentation data after a change.
        lView = GDataProxy.GetDataPresentation(CompanyCode.Value, GDeclaration.EDataType.EDTConsumerCategory)
        If lView IsNot Nothing Then
            ' Example with Code "IND" and Label "Individual": ERName gives "Individual",
            ' ERCodeName gives "IND Individual", and ERNameCode gives "Individual (IND)".
            Select Case lView.Representation
                Case GDeclaration.ERepresentation.ERName
                    Return Me.mvarLabel.Value
                Case GDeclaration.ERepresentation.ERCodeName
                    Return Me.mvarCode.Value & " " & Me.mvarLabel.Value
                Case GDeclaration.ERepresentation.ERNameCode
                    Return Me.mvarLabel.Value & " (" & Me.mvarCode.Value & ")"
            End Select
        End If
        ' With no presentation configured, or any other representation value, this returns
        ' the label.
        Return Me.mvarLabel.Value
    End Function

End Class
