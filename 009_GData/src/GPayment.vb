' Payment for Account (Conto-HotelCard)
Public Class GAccount
    ''' <summary>
    ''' Message domain for this class. Mandatory uses it to report errors and GetCountryLabel uses
    ''' it to find country labels, so both enumerations below index messages in the same domain.
    ''' </summary>
    Private Const MyDomain As Short = 14
    ''' <summary>
    ''' Shared lookup that passes the reference straight to GGlobal.MPayment. It returns a
    ''' collection rather than a single account, and nothing here checks the reference before the
    ''' call.
    ''' </summary>
    Public Shared Function FindByExternalRef(ByVal ExternalRef As GBasic.GBString) As GBasic.GGenericCollection(Of GAccount)
        FindByExternalRef = GGlobal.MPayment.FindAccountByExternalRef(ExternalRef)
    End Function
    ''' <summary>
    ''' These fields start as new instances so the properties never return Nothing after
    ''' construction. Class_Initialize_Renamed then sets their Value to an empty string.
    ''' </summary>
    Private mvarCompanyCode As GBasic.GBString = New GBasic.GBString()
    Private mvarCode As GBasic.GBString = New GBasic.GBString()
    Private mvarNum As GBasic.GBString = New GBasic.GBString()

    Private mvarLabel As GBasic.GBString = New GBasic.GBString()

    ''' <summary>
    ''' Starts at 1, set by Class_Initialize_Renamed; nothing in this class checks or changes it.
    ''' </summary>
    Private mvarStatus As Byte

    ''' <summary>
    ''' Holds a Country enum value as a Byte (0 = CEOther after construction).
    ''' GetCurrentCountryLabel turns it into a message id by adding it to the EOther offset.
    ''' </summary>
    Private mvarCountry As Byte
    ''' <summary>
    ''' The bank fields are never replaced. Their setters copy Value into the existing instance,
    ''' unlike Code, Label, Num, CompanyCode and ExternalRef, which store the object they are given.
    ''' </summary>
    Private mvarBankName As GBasic.GBString = New GBasic.GBString()

    Private mvarBankBIC As GBasic.GBString = New GBasic.GBString()

    Private mvarBankAddress1 As GBasic.GBString = New GBasic.GBString()

    Private mvarBankAddress2 As GBasic.GBString = New GBasic.GBString()

    Private mvarBankPostCode As GBasic.GBString = New GBasic.GBString()

    Private mvarBankTown As GBasic.GBString = New GBasic.GBString()

    Private mvarBankCountry As GBasic.GBString = New GBasic.GBString()

    Private mvarExternalRef As GBasic.GBString = New GBasic.GBString()

    ''' <summary>
    ''' Equals the number of Country members, CEOther through CESuisse (0..17), which is also what
    ''' GetNbOfCountry computes.
    ''' </summary>
    Private Const ENumberOfCountry As Short = 18

    ''' <summary>
    ''' Runs the Mandatory checks first and calls MPayment.AddNewAccount only if they pass. On
    ''' failure it returns False without touching the database, and the error has already been
    ''' recorded. GCommit is passed ByRef to the manager, so the manager can change it.
    ''' </summary>
    Public Function AddNew(ByRef GCommit As Boolean) As Boolean
        Dim VarAddNew As Boolean = True
        VarAddNew = ValidateAddNew()
        If VarAddNew Then
            VarAddNew = GGlobal.MPayment.AddNewAccount(Me, GCommit)
        End If
        AddNew = VarAddNew
    End Function

    ''' <summary>
    ''' ValidateDelete always returns True, so a delete goes straight to MPayment.DeleteAccount with
    ''' no mandatory-field check.
    ''' </summary>
    Public Function Delete(ByRef GCommit As Boolean) As Boolean
        Dim VarDelete As Boolean = True
        VarDelete = ValidateDelete()
        If VarDelete Then
            VarDelete = GGlobal.MPayment.DeleteAccount(Me, GCommit)
        End If
        Delete = VarDelete
    End Function

    ''' <summary>
    ''' Uses the same checks as AddNew (Mandatory), then MPayment.UpdateAccount with the caller's
    ''' GCommit.
    ''' </summary>
    Public Function Update(ByRef GCommit As Boolean) As Boolean
        Dim VarUpdate As Boolean = True
        VarUpdate = ValidateUpdate()
        If VarUpdate Then
            VarUpdate = GGlobal.MPayment.UpdateAccount(Me, GCommit)
        End If
        Update = VarUpdate
    End Function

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

    Public Property Num() As GBasic.GBString
        Get
            Num = mvarNum
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarNum = Value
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

    '=================================================================================================================
    ' Propriete   : Country
    ' Description : Retourne ou affecte le pays de l'établissement
    ' Date        : 23.01.00
    '=================================================================================================================
    Public Property Country_Renamed() As Byte
        Get
            Country_Renamed = mvarCountry
        End Get
        Set(ByVal Value As Byte)
            mvarCountry = Value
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

    '=================================================================================================================
    ' Propriete   : BankName
    ' Description : Retourne ou affecte le nom de la banque
    ' Date        : 23.10.07
    ' Module      : KAccount
    '=================================================================================================================
    Public Property BankName() As GBasic.GBString
        Get
            BankName = mvarBankName
        End Get
        Set(ByVal Value As GBasic.GBString)
            ' Copies only the string into the field's existing GBString, so a reference read
            ' earlier from BankName sees the new text. Passing Nothing raises a
            ' NullReferenceException on Value.Value.
            mvarBankName.Value = Value.Value
        End Set
    End Property

    '=================================================================================================================
    ' Propriete   : BankBIC
    ' Description : Retourne ou affecte le BIC
    ' Date        : 23.10.07
    ' Module      : KAccount
    '=================================================================================================================
    Public Property BankBIC() As GBasic.GBString
        Get
            BankBIC = mvarBankBIC
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarBankBIC.Value = Value.Value
        End Set
    End Property

    '=================================================================================================================
    ' Propriete   : BankAddress1
    ' Description : Retourne ou affecte les coordonnées de la banque line 1
    ' Date        : 23.10.07
    ' Module      : KAccount
    '=================================================================================================================
    Public Property BankAddress1() As GBasic.GBString
        Get
            BankAddress1 = mvarBankAddress1
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarBankAddress1.Value = Value.Value
        End Set
    End Property


    '=================================================================================================================
    ' Propriete   : BankAddress2
    ' Description : Retourne ou affecte les coordonnées de la banque line 2 (suite adresse)
    ' Date        : 23.10.07
    ' Module      : KAccount
    '=================================================================================================================
    Public Property BankAddress2() As GBasic.GBString
        Get
            BankAddress2 = mvarBankAddress2
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarBankAddress2.Value = Value.Value
        End Set
    End Property


    '=================================================================================================================
    ' Propriete   : BankPostCode
    ' Description : Retourne ou affecte le Zip/Postal Code
    ' Date        : 23.10.07
    ' Module      : KAccount
    '=================================================================================================================
    Public Property BankPostCode() As GBasic.GBString
        Get
            BankPostCode = mvarBankPostCode
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarBankPostCode.Value = Value.Value
        End Set
    End Property

    '=================================================================================================================
    ' Propriete   : BankTown
    ' Description : La ville
    ' Date        : 23.10.07
    ' Module      : KAccount
    '=================================================================================================================
    Public Property BankTown() As GBasic.GBString
        Get
            BankTown = mvarBankTown
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarBankTown.Value = Value.Value
        End Set
    End Property

    '=================================================================================================================
    ' Propriete   : BankCountry
    ' Description : Le pays
    ' Date        : 23.10.07
    ' Module      : KAccount
    '=================================================================================================================
    Public Property BankCountry() As GBasic.GBString
        Get
            BankCountry = mvarBankCountry
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarBankCountry.Value = Value.Value
        End Set
    End Property

    Public Property ExternalRef() As GBasic.GBString
        Get
            ExternalRef = mvarExternalRef
        End Get
        Set(ByVal Value As GBasic.GBString)
            ' Stores the given object itself, whereas the bank setters copy only its Value.
            mvarExternalRef = Value
        End Set
    End Property

    ''' <summary>
    ''' Checks CompanyCode, Code, Num and Label in that order. The "VarMandatory And" guard skips
    ''' later checks once one fails, so at most one error is recorded per call. For example, with
    ''' Code and Label both empty, only EMandatoryCode is raised. Country, Status, bank fields and
    ''' ExternalRef are not checked.
    ''' </summary>
    Private Function Mandatory() As Boolean
        Dim VarMandatory As Boolean = True
        If mvarCompanyCode.Value = "" Then
            'Company mandatory
            Call GGlobal.GDI.Error.Init(GGlobal.MMessage, MyDomain, Error_Renamed.EMandatoryCompanyCode, GBasic.GDeclaration.EErrorLevel.Critical, "GAccount", "Mandatory")
            VarMandatory = False
        End If
        If VarMandatory And mvarCode.Value = "" Then
            'Code mandatory
            Call GGlobal.GDI.Error.Init(GGlobal.MMessage, MyDomain, Error_Renamed.EMandatoryCode, GBasic.GDeclaration.EErrorLevel.Critical, "GAccount", "Mandatory")
            VarMandatory = False
        End If
        If VarMandatory And mvarNum.Value = "" Then
            'Num mandatory
            Call GGlobal.GDI.Error.Init(GGlobal.MMessage, MyDomain, Error_Renamed.EMandatoryNum, GBasic.GDeclaration.EErrorLevel.Critical, "GAccount", "Mandatory")
            VarMandatory = False
        End If
        If VarMandatory And mvarLabel.Value = "" Then
            'Label mandatory
            Call GGlobal.GDI.Error.Init(GGlobal.MMessage, MyDomain, Error_Renamed.EMandatoryLabel, GBasic.GDeclaration.EErrorLevel.Critical, "GAccount", "Mandatory")
            VarMandatory = False
        End If
        Mandatory = VarMandatory
    End Function

    ''' <summary>
    ''' Has no conditions, so Delete depends only on MPayment.DeleteAccount.
    ''' </summary>
    Private Function ValidateDelete() As Boolean
        ValidateDelete = True
    End Function

    ''' <summary>
    ''' Update needs the same four fields as AddNew.
    ''' </summary>
    Private Function ValidateUpdate() As Boolean
        ValidateUpdate = Mandatory()
    End Function

    Private Function ValidateAddNew() As Boolean
        ValidateAddNew = Mandatory()
    End Function

    ''' <summary>
    ''' Resets the key fields to empty strings and Status to 1. The bank fields and ExternalRef keep
    ''' their freshly built values, and Country stays 0, which is CEOther.
    ''' </summary>
    Private Sub Class_Initialize_Renamed()
        mvarCompanyCode.Value = ""
        mvarNum.Value = ""
        mvarLabel.Value = ""
        mvarStatus = 1
        mvarCode.Value = ""
    End Sub
    ' Enumeration des pays de l'Union Européenne
    Private Enum Country
        ''' <summary>
        ''' Values run from 0 to 17 with no gaps. GetNbOfCountry and the EOther offset in
        ''' GetCountryLabel both rely on that.
        ''' </summary>
        CEOther = 0
        CEAllemagne = 1
        CEAutriche = 2
        CEBelgique = 3
        CEDanemark = 4
        CEEspagne = 5
        CEFinland = 6
        CEFrance = 7
        CEIrlande = 8
        CEIslande = 9
        CEItalie = 10
        CELuxembourg = 11
        CENorvege = 12
        CEPaysBas = 13
        CEPortugal = 14
        CERoyaumeUni = 15
        CESuede = 16
        CESuisse = 17
    End Enum
    ' Enumeration des erreurs
    Private Enum Error_Renamed
        ''' <summary>
        ''' Members take implicit values 0, 1, 2, ..., so EOther is 4, and the country entries after
        ''' it follow the same order as Country. That lets EOther + country code select the matching
        ''' label: CEFrance (7) gives 4 + 7 = 11, which is EFrance. Inserting or reordering entries
        ''' here shifts every country label.
        ''' </summary>
        EMandatoryCompanyCode
        EMandatoryNum
        EMandatoryLabel
        EMandatoryCode
        ''' <summary>
        ''' Start of the country-label block. Each entry sits at EOther plus the matching Country
        ''' value.
        ''' </summary>
        EOther
        EAllemagne
        EAutriche
        EBelgique
        EDanemark
        EEspagne
        EFinland
        EFrance
        EIrlande
        EIslande
        EItalie
        ELuxembourg
        ENorvege
        EPaysBas
        EPortugal
        ERoyaumeUni
        ESuede
        ESuisse
    End Enum


    ''' <summary>
    ''' Runs the base constructor before Class_Initialize_Renamed, so the empty defaults and Status
    ''' = 1 are in place before any caller code sees the object.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        Class_Initialize_Renamed()
    End Sub
    '/////////////////////////////////////////////////////////////////////////////////////////////////////////////////
    ' MODULE GAccount
    '/////////////////////////////////////////////////////////////////////////////////////////////////////////////////

    '=================================================================================================================
    ' Function    : CheckIbanValidity
    ' Description : Controle la validité d'un IBAN
    ' Retourne    : True si le contrôle est OK, fasle sinon
    ' Organe      : MPayment
    ' Module      : KCompanyPayment
    ' Date        : 02.02.2004
    '=================================================================================================================

    Public Function CheckIbanValidity() As Boolean
        ' The parentheses around mvarNum.Value make VB pass the string by value, so
        ' MPayment.CheckIbanValidity cannot change Num even if its parameter is ByRef.
        CheckIbanValidity = GGlobal.MPayment.CheckIbanValidity((mvarNum.Value))
    End Function

    Public Function IsASingleKey() As Boolean
        ' Hands both Num and Code objects to MPayment.IsASingleKey; the decision is made there.
        IsASingleKey = GGlobal.MPayment.IsASingleKey(mvarNum, mvarCode)
    End Function

    Public Function GetCurrentCountryLabel() As String
        ' Widens the stored Byte to Short for GetCountryLabel; because a Byte cannot be negative,
        ' this path always yields a code of 0 or more.
        GetCurrentCountryLabel = GetCountryLabel(CShort(mvarCountry))
    End Function
    ''' <summary>
    ''' Message id = EOther (4) + CountryCode, with no range check. A code of 18 or more asks for
    ''' ids past ESuisse, and a negative code lands on the mandatory-field error ids, for example -1
    ''' gives 3 (EMandatoryCode).
    ''' </summary>
    Public Function GetCountryLabel(ByRef CountryCode As Short) As String
        GetCountryLabel = GGlobal.MMessage.FindMessage(MyDomain, Error_Renamed.EOther + CountryCode)
    End Function
    ''' <summary>
    ''' Country is Private, so this and the following functions expose its values to callers as
    ''' Short, one function per member.
    ''' </summary>
    Public Function GetOtherCountryCode() As Short
        GetOtherCountryCode = Country.CEOther
    End Function
    Public Function GetAllemagneCountryCode() As Short
        GetAllemagneCountryCode = Country.CEAllemagne
    End Function
    Public Function GetAutricheCountryCode() As Short
        GetAutricheCountryCode = Country.CEAutriche
    End Function
    Public Function GetBelgiqueCountryCode() As Short
        GetBelgiqueCountryCode = Country.CEBelgique
    End Function
    Public Function GetDanemarkCountryCode() As Short
        GetDanemarkCountryCode = Country.CEDanemark
    End Function
    Public Function GetEspagneCountryCode() As Short
        GetEspagneCountryCode = Country.CEEspagne
    End Function
    Public Function GetFinlandCountryCode() As Short
        GetFinlandCountryCode = Country.CEFinland
    End Function
    Public Function GetFranceCountryCode() As Short
        GetFranceCountryCode = Country.CEFrance
    End Function
    Public Function GetIrlandeCountryCode() As Short
        GetIrlandeCountryCode = Country.CEIrlande
    End Function
    Public Function GetIslandeCountryCode() As Short
        GetIslandeCountryCode = Country.CEIslande
    End Function
    Public Function GetItalieCountryCode() As Short
        GetItalieCountryCode = Country.CEItalie
    End Function
    Public Function GetLuxembourgCountryCode() As Short
        GetLuxembourgCountryCode = Country.CELuxembourg
    End Function
    Public Function GetNorvegeCountryCode() As Short
        GetNorvegeCountryCode = Country.CENorvege
    End Function
    Public Function GetPaysBasCountryCode() As Short
        GetPaysBasCountryCode = Country.CEPaysBas
    End Function
    Public Function GetPortugalCountryCode() As Short
        GetPortugalCountryCode = Country.CEPortugal
    End Function
    Public Function GetRoyaumeUniCountryCode() As Short
        GetRoyaumeUniCountryCode = Country.CERoyaumeUni
    End Function
    Public Function GetSuedeCountryCode() As Short
        GetSuedeCountryCode = Country.CESuede
    End Function
    Public Function GetSuisseCountryCode() As Short
        GetSuisseCountryCode = Country.CESuisse
    End Function
    ''' <summary>
    ''' Computed as CESuisse minus CEOther plus 1, that is 17 - 0 + 1. Adding a country after
    ''' CESuisse requires changing this expression and adding a matching entry in Error_Renamed.
    ''' </summary>
    Public Function GetNbOfCountry() As Short
        '18
        GetNbOfCountry = Country.CESuisse - Country.CEOther + 1
    End Function

End Class

''' <summary>
''' An action pad is identified by CompanyCode and Code. It keeps its XML description in two
''' synchronized forms and persists through GGlobal.MActionPad after Validate succeeds.
''' </summary>
Public Class GActionPad
    ''' <summary>
    ''' Separator shared by AppendIds and SplitIds, which build and read the same joined-id format.
    ''' </summary>
    Private Const _cIdSeparator As Char = ";"c
    ''' <summary>
    ''' Placeholder that replaces the current company code, wrapped in "##", in the internal form of
    ''' the XML.
    ''' </summary>
    Private Const _cCompanyIdMacro As String = "$CompanyId$"
    '0073880: [Npt900][TENANT] Stockage hors affichage du Tenant dans les XML (partout ou nécessaire)
    Private Const MyDomain As GDeclaration.EGDDomain = GDeclaration.EGDDomain.EGDDGActionPad
    Private _companyCode As New GBasic.GBString
    Private _code As New GBasic.GBString
    Private _label As New GBasic.GBString
    ''' <summary>
    ''' _xmlDescription holds the real company code between "##" markers; _xmlDescriptionInternal
    ''' holds "##$CompanyId$##" instead. Each setter recomputes the other field, so the two never
    ''' drift apart.
    ''' </summary>
    Private _xmlDescription As String
    Private _xmlDescriptionInternal As String
    Private _isSystem As New GBasic.GBBoolean
    Private _ExternalRef As New GBasic.GBString
    ''' <summary>
    ''' Declared implicitly as 0 to 5. ENotFound is reported by Find; the others by Validate.
    ''' </summary>
    Private Enum EError
        EMandatoryCompanyCode
        EMandatoryCode
        EMandatoryLabel
        EMandatoryDescriptionXML
        EIsSystem
        ENotFound
    End Enum
    Public Property CompanyCode() As GBasic.GBString
        Get
            CompanyCode = _companyCode
        End Get
        Set(ByVal Value As GBasic.GBString)
            _companyCode = Value
        End Set
    End Property
    Public Property Code() As GBasic.GBString
        Get
            Code = _code
        End Get
        Set(ByVal Value As GBasic.GBString)
            _code = Value
        End Set
    End Property
    Public Property Label() As GBasic.GBString
        Get
            Label = _label
        End Get
        Set(ByVal Value As GBasic.GBString)
            _label = Value
        End Set
    End Property
    ' XML de description (Externe)
    Public Property XMLDescription() As String
        Get
            XMLDescription = _xmlDescription
        End Get
        Set(ByVal Value As String)
            _xmlDescription = Value
            ' The substitution uses the global GGlobal.GDI.CompanyCode, not this pad's
            ' CompanyCode. For example, with a global code of C1, "##C1##" becomes
            ' "##$CompanyId$##" in the internal copy. Setting Nothing throws, because Replace is
            ' called on the stored value.
            _xmlDescriptionInternal = XMLDescription.Replace("##" & GGlobal.GDI.CompanyCode.Value & "##", "##" & _cCompanyIdMacro & "##")
        End Set
    End Property
    ' XML de description (Interne)
    Friend Property XMLDescriptionInternal() As String
        Get
            XMLDescriptionInternal = _xmlDescriptionInternal
        End Get
        Set(ByVal Value As String)
            _xmlDescriptionInternal = Value
            ' The reverse of the XMLDescription setter: the macro becomes the current global
            ' company code, so text loaded in internal form reads back with the real code.
            _xmlDescription = XMLDescriptionInternal.Replace("##" & _cCompanyIdMacro & "##", "##" & GGlobal.GDI.CompanyCode.Value & "##")
        End Set
    End Property
    Public Property IsSystem() As GBasic.GBBoolean
        Get
            IsSystem = _isSystem
        End Get
        Set(ByVal Value As GBasic.GBBoolean)
            _isSystem = Value
        End Set
    End Property
    Public Property ExternalRef() As GBasic.GBString
        Get
            ExternalRef = Me._ExternalRef
        End Get
        Set(ByVal value As GBasic.GBString)
            Me._ExternalRef = value
        End Set
    End Property
    ''' <summary>
    ''' Returns Nothing for a Nothing array and skips null or empty entries. The separator goes only
    ''' between kept entries, so {"a", "", "b"} gives "a;b". An array with only empty entries gives
    ''' "" rather than Nothing.
    ''' </summary>
    Shared Function AppendIds(ByVal ids As String()) As String
        If ids Is Nothing Then
            Return Nothing
        End If

        Dim sb As New System.Text.StringBuilder()

        For Each id As String In ids
            If String.IsNullOrEmpty(id) Then
                Continue For
            End If

            If sb.Length > 0 Then
                sb.Append(_cIdSeparator)
            End If

            sb.Append(id)
        Next

        Return sb.ToString()
    End Function
    ''' <summary>
    ''' Returns Nothing, not an empty array, for Nothing or "". RemoveEmptyEntries drops empty
    ''' parts, so "a;;b;" gives {"a", "b"}.
    ''' </summary>
    Shared Function SplitIds(ByVal ids As String) As String()
        If String.IsNullOrEmpty(ids) Then
            Return Nothing
        End If

        Return ids.Split(New Char() {_cIdSeparator}, StringSplitOptions.RemoveEmptyEntries)
    End Function
    ''' <summary>
    ''' commit is passed ByVal here, so unlike GAccount the caller never sees a changed value.
    ''' Validate may rewrite XMLDescription before MActionPad.AddNew is called.
    ''' </summary>
    Public Function AddNew(ByVal commit As Boolean) As Boolean
        Dim result As Boolean = True

        result = Validate()
        If (result) Then
            result = GGlobal.MActionPad.AddNew(Me, commit)
        End If

        Return result
    End Function
    ''' <summary>
    ''' Runs the full Validate, so a delete needs CompanyCode, Code, Label and a non-empty XML
    ''' description, and may trim the XML first.
    ''' </summary>
    Public Function Delete(ByVal commit As Boolean) As Boolean
        Dim result As Boolean = True

        result = Validate()
        If (result) Then
            result = GGlobal.MActionPad.Delete(Me, commit)
        End If

        Return result
    End Function
    Public Function Update(ByVal commit As Boolean) As Boolean
        Dim result As Boolean = True

        result = Validate()
        If (result) Then
            result = GGlobal.MActionPad.Update(Me, commit)
        End If

        Return result
    End Function
    ''' <summary>
    ''' Wraps both strings in new GBString objects and lets MActionPad.Find fill this instance. On
    ''' failure it records ENotFound with "companyCode, code" as context and returns False.
    ''' </summary>
    Public Function Find(ByVal companyCode As String, ByVal code As String) As Boolean
        Dim result As Boolean = True


        result = GGlobal.MActionPad.Find(New GBasic.GBString(companyCode), New GBasic.GBString(code), Me)
        If Not result Then
            Call GGlobal.GDI.Error.Init(GGlobal.MMessage, MyDomain, EError.ENotFound, GBasic.GDeclaration.EErrorLevel.Critical, "GActionPad", "Find", companyCode & ", " & code)
        End If

        Return result
    End Function
    ' Find an activity panel by its external ref.
    Public Shared Function FindByExternalRef(ByVal ExternalRef As String) As GBasic.GGenericCollection(Of GActionPad)
        ' Shared, so callers need no instance; it wraps the string and delegates to
        ' MActionPad.FindByExternalRef.
        Return GGlobal.MActionPad.FindByExternalRef(New GBasic.GBString(ExternalRef))
    End Function
    ''' <summary>
    ''' Trims XMLDescription to the span from the first "&lt;" through the last "&gt;" through its
    ''' setter, which also recomputes the internal copy. For example, "xx&lt;a/&gt;\r\n" becomes
    ''' "&lt;a/&gt;". Text with no "&lt;", or a Nothing value, throws inside the Try and is left as
    ''' it was.
    ''' </summary>
    Private Function Validate() As Boolean

        Try
            Dim startIndex As Integer = XMLDescription.IndexOf("<")
            ' Length is LastIndexOf(">") + 1 - startIndex. For "<abc", with no ">", that is -1 + 1
            ' - 0 = 0, so the description becomes "" and the XML check below rejects it. If "<" is
            ' not at position 0, the length is negative, Substring throws, and the text is kept.
            XMLDescription = XMLDescription.Substring(startIndex, XMLDescription.LastIndexOf(">") + 1 - startIndex)
        Catch ex As Exception

        End Try

        ' Each check returns at the first failure, in the order CompanyCode, Code, Label, XML.
        ' Every error carries "CompanyCode, Code, Label" as context, even when those values are
        ' empty.
        If String.IsNullOrEmpty(CompanyCode.Value) Then
            GGlobal.GDI.Error.Init(GGlobal.MMessage, MyDomain, EError.EMandatoryCompanyCode, GBasic.GDeclaration.EErrorLevel.Critical, "GActionPad", "Validate", CompanyCode.Value & ", " & Code.Value & ", " & Label.Value)
            Return False
        End If

        If String.IsNullOrEmpty(Code.Value) Then
            GGlobal.GDI.Error.Init(GGlobal.MMessage, MyDomain, EError.EMandatoryCode, GBasic.GDeclaration.EErrorLevel.Critical, "GActionPad", "Validate", CompanyCode.Value & ", " & Code.Value & ", " & Label.Value)
            Return False
        End If

        If String.IsNullOrEmpty(Label.Value) Then
            GGlobal.GDI.Error.Init(GGlobal.MMessage, MyDomain, EError.EMandatoryLabel, GBasic.GDeclaration.EErrorLevel.Critical, "GActionPad", "Validate", CompanyCode.Value & ", " & Code.Value & ", " & Label.Value)
            Return False
        End If

        ' This check runs after the trimming above, so it also catches descriptions that the trim
        ' reduced to "".
        If String.IsNullOrEmpty(XMLDescription) Then
            GGlobal.GDI.Error.Init(GGlobal.MMessage, MyDomain, EError.EMandatoryDescriptionXML, GBasic.GDeclaration.EErrorLevel.Critical, "GActionPad", "Validate", CompanyCode.Value & ", " & Code.Value & ", " & Label.Value)
            Return False
        End If

        Return True
    End Function
End Class
