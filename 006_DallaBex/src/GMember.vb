' Holds one family member record: a company code, a family code, a client code, a family chef flag
' and a family link list code, each kept in a GBasic wrapper object and exposed as a read-write
' property, with a ProgId so COM clients can create it. AddNew, Update and Delete each run their
' own validation first and, only when it passes, hand the whole object to the matching member
' method on GGlobal.MFamily, returning that method's result. Validation for adding and updating
' requires the three codes to be non-empty and records a critical error on GGlobal.GGCI.Error for
' the first one that is empty. The constructor sets every field to an empty string or False, so a
' new member fails validation until its three codes are assigned.
Option Strict Off
Option Explicit On

''' <summary>
''' The ProgId attribute gives COM clients a fixed name to create this class by.
''' </summary>
<System.Runtime.InteropServices.ProgId("GMember_NET.GMember")> Public Class GMember

    ''' <summary>
    ''' These values are numbered from zero in declaration order and are passed as the error number
    ''' to Error.Init in Mandatory, so inserting or reordering entries changes the codes that get
    ''' reported.
    ''' </summary>
    Private Enum Error_Renamed
        EMandatoryCompanyCode
        EMandatoryFamily_Code
        EMandatoryClient_Code
    End Enum

    '-------------------------------
    ' Member variables
    '-------------------------------
    Private mvarCompanyCode As New GBasic.GBString
    Private mvarFamily_Code As New GBasic.GBString
    Private mvarClient_Code As New GBasic.GBString
    ''' <summary>
    ''' Mandatory does not check this field; Class_Initialize_Renamed sets it to False.
    ''' </summary>
    Private mvarFamilyChef As New GBasic.GBBoolean
    ''' <summary>
    ''' Mandatory does not check this field either, so it may still be empty when the member is
    ''' added or updated.
    ''' </summary>
    Private mvarFamilyLink_ListCode As New GBasic.GBString

    '********************************************************************************
    '* Function    : AddNew                                                         *
    '* Description : Ajoute un GMember à la base de données Xnet*
    '* Parameters  :                                                                *
    '* GCommit               [I/O]  Ajout sous contrôle de transaction.           *
    '* Return      :                                                                *
    '* Date        : 25/06/2001                                                     *
    '********************************************************************************
    Public Function AddNew(ByRef GCommit As Boolean) As Boolean

        ' ValidateAddNew overwrites this initial True, so the result depends only on validation
        ' and then on the family store call.
        Dim GResult As Boolean = True

        '-------------------------------------
        '- VALIDER L'AJOUT
        '-------------------------------------
        GResult = ValidateAddNew()

        '-------------------------------------
        '- AJOUTER UN GMember
        '-------------------------------------
        If GResult Then
            ' Passes this object and GCommit to the family module; because GCommit is ByRef, any
            ' change that call makes to it reaches the caller of AddNew.
            GResult = GGlobal.MFamily.AddNewMember(Me, GCommit)
        End If

        ' False here means either validation failed, with the error already recorded by Mandatory,
        ' or AddNewMember itself returned False.
        AddNew = GResult

    End Function


    '********************************************************************************
    '* Function    : Delete                                                         *
    '* Description : Supprime un GMember dans la base de données Xnet       *
    '* Parameters  :                                                                *
    '* GCommit              [I/O]  Suppression sous contrôle de transaction     *
    '* Return      :                                                                *
    '* Date        : 25/06/2001                                                     *
    '********************************************************************************
    Public Function Delete(ByRef GCommit As Boolean) As Boolean

        Dim GResult As Boolean = True

        '-------------------------------------
        '- VALIDER LA SUPPRESSION
        '-------------------------------------
        GResult = ValidateDelete()

        '-------------------------------------
        '- SUPPRIMER UN GMember
        '-------------------------------------
        If GResult Then
            ' ValidateDelete has no checks, so this call runs even when the codes are empty; any
            ' key check on delete is left to DeleteMember.
            GResult = GGlobal.MFamily.DeleteMember(Me, GCommit)
        End If

        Delete = GResult

    End Function

    '********************************************************************************
    '* Function    : Update                                                         *
    '* Description : Met à jour un GMember dans la base de données Xnet    *
    '* Parameters  :                                                                *
    '* GCommit              [I/O]  Mise à jour sous contrôle de transaction     *
    '* Return      :                                                                *
    '* Date        : 25/06/2001                                                     *
    '********************************************************************************'
    Public Function Update(ByRef GCommit As Boolean, Optional ByRef oldMember As GMember = Nothing) As Boolean

        Dim GResult As Boolean = True

        '-------------------------------------
        '- VALIDER LA MISE A JOUR
        '-------------------------------------
        GResult = ValidateUpdate()

        '-------------------------------------
        '- METTRE A JOUR UN GMember
        '-------------------------------------
        If GResult Then
            ' oldMember is forwarded unchanged, or as Nothing when the caller omits it, so
            ' UpdateMember receives the new values in Me plus any earlier state the caller
            ' supplies.
            GResult = GGlobal.MFamily.UpdateMember(Me, GCommit, oldMember)
        End If

        Update = GResult

    End Function

    '********************************************************************************
    '* Function    : ValidateAddNew                                                 *
    '* Args        :                                                                *
    '* Return      :                                                                *
    '* Date        : 25/06/2001                                                     *
    '********************************************************************************
    Private Function ValidateAddNew() As Boolean

        Dim GResult As Boolean = True

        '-----------------------------
        '- CONTROLES DE MANDATORISE
        '-----------------------------
        GResult = Mandatory()

        ' Adding requires exactly the mandatory checks and nothing more.
        ValidateAddNew = GResult

    End Function
    '********************************************************************************
    '* Function    : ValidateDelete                                                 *
    '* Args        :                                                                *
    '* Return      :                                                                *
    '* Date        : 25/06/2001                                                     *
    '********************************************************************************
    Private Function ValidateDelete() As Boolean
        Dim GResult As Boolean = True

        ' GResult is never changed, so this always returns True and Delete proceeds straight to
        ' the family module.
        ValidateDelete = GResult
    End Function


    '********************************************************************************
    '* Function    : ValidateUpdate                                                 *
    '* Args        :                                                                *
    '* Return      :                                                                *
    '* Date        : 25/06/2001                                                     *
    '********************************************************************************
    Private Function ValidateUpdate() As Boolean

        Dim GResult As Boolean = True

        '-----------------------------
        '- CONTROLES DE MANDATORISE
        '-----------------------------
        GResult = Mandatory()

        ' Update applies the same mandatory checks as AddNew, so a member is refused with an empty
        ' company, family or client code on either path.
        ValidateUpdate = GResult

    End Function

    '********************************************************************************
    '* Function    : Mandatory                                                      *
    '* Args        :                                                                *
    '* Return      :                                                                *
    '* Date        : 25/06/2001                                                     *
    '********************************************************************************
    Private Function Mandatory() As Boolean

        ' GResult also acts as a gate: once one check fails, the later If conditions are False, so
        ' only the first missing code is reported. For example, with CompanyCode and Client_Code
        ' both empty, only EMandatoryCompanyCode reaches Error.Init and the function returns
        ' False.
        Dim GResult As Boolean = True

        ' And evaluates both operands, so each field's Value is read even after an earlier
        ' failure; none of the three fields may be set to Nothing when validation runs.
        If GResult And mvarCompanyCode.Value = "" Then
            ' Records a Critical error in the GMember domain, tagged with this class and method
            ' name; the remaining empty strings and zero add no extra detail.
            GGlobal.GGCI.Error.Init(GGlobal.MMessage, _
                                EGGCDomain.EGGCGMember, _
                                Error_Renamed.EMandatoryCompanyCode, _
                                GBasic.GDeclaration.EErrorLevel.Critical, _
                                "GMember", _
                                "Mandatory", _
                                "", _
                                "", _
                                0, _
                                "")
            GResult = False
        End If

        '----------------------------------------
        '- TEST SI LE FAMILLE DU MEMBRE EST CORRECTE
        '----------------------------------------
        If GResult And mvarFamily_Code.Value = "" Then
            ' This check is reached with GResult still True only when the company code was
            ' present, so an empty family code is reported only if the company code is filled.
            GGlobal.GGCI.Error.Init(GGlobal.MMessage, _
                                EGGCDomain.EGGCGMember, _
                                Error_Renamed.EMandatoryFamily_Code, _
                                GBasic.GDeclaration.EErrorLevel.Critical, _
                                "GMember", _
                                "Mandatory", _
                                "", _
                                "", _
                                0, _
                                "")
            GResult = False
        End If

        '----------------------------------------
        '- TEST SI LE NUMERO DU GGCient EST CORRECT
        '----------------------------------------
        If GResult And mvarClient_Code.Value = "" Then
            ' This is the last check; a failure here means both the company and family codes were
            ' filled.
            GGlobal.GGCI.Error.Init(GGlobal.MMessage, _
                                EGGCDomain.EGGCGMember, _
                                Error_Renamed.EMandatoryClient_Code, _
                                GBasic.GDeclaration.EErrorLevel.Critical, _
                                "GMember", _
                                "Mandatory", _
                                "", _
                                "", _
                                0, _
                                "")
            GResult = False
        End If


        ' True only when all three codes differ from the empty string; a value of one space counts
        ' as filled because the comparison is exact.
        Mandatory = GResult

    End Function


    '********************************************************************************
    '* Property    : CompanyCode                                                    *
    '* Description : Renvoie ou affecte le code de l'entreprise                     *
    '* Return      : Code de l'entreprise du GMember                                *
    '* Value       : Code de l'entreprise du GMember                                *
    '* Date        : 25/06/2001                                                     *
    '********************************************************************************
    Public Property CompanyCode() As GBasic.GBString
        Get
            ' Returns the stored field itself, so a caller that changes its Value changes this
            ' member.
            CompanyCode = mvarCompanyCode
        End Get
        Set(ByVal Value As GBasic.GBString)
            ' Stores the assigned object in place of the one created at construction, so Mandatory
            ' and the family module read whatever was last assigned.
            mvarCompanyCode = Value
        End Set
    End Property


    '********************************************************************************
    '* Property    : Family_Code                                                    *
    '* Description : Renvoie ou affecte le code de la famille                       *
    '* Return      : code de la famille                                             *
    '* Value       : code de la famille                                             *
    '* Date        : 25/06/2001                                                     *
    '********************************************************************************
    Public Property Family_Code() As GBasic.GBString
        Get
            Family_Code = mvarFamily_Code
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarFamily_Code = Value
        End Set
    End Property


    '********************************************************************************
    '* Property    : Client_Code                                                  *
    '* Description : Renvoie ou affecte le code du DallaBex dans cette famille      *
    '* Return      : numéro clent *
    '* Value       : numéro client *
    '* Date        : 25/06/2001                                                     *
    '********************************************************************************
    Public Property Client_Code() As GBasic.GBString
        Get
            Client_Code = mvarClient_Code
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarClient_Code = Value
        End Set
    End Property


    '********************************************************************************
    '* Property    : FamilyChef                                                    *
    '* Description : Renvoie ou affecte le statut de chef de famille           *
    '* Return      :  chef de famille                                                 *
    '* Value       :  chef de famille                                               *
    '* Date        : 25/06/2001                                                     *
    '********************************************************************************
    Public Property FamilyChef() As GBasic.GBBoolean
        Get
            FamilyChef = mvarFamilyChef
        End Get
        Set(ByVal Value As GBasic.GBBoolean)
            ' Not validated; whatever is assigned here is sent as is by AddNew and Update.
            mvarFamilyChef = Value
        End Set
    End Property

    '********************************************************************************
    '* Property    : FamilyLink_ListCode                                                    *
    '* Description : Renvoie ou affecte le code de liaisons familiales         *
    '* Return      : code liaison famille                                             *
    '* Value       : code liaison famille                                           *
    '* Date        : 25/06/2001                                                     *
    '********************************************************************************
    Public Property FamilyLink_ListCode() As GBasic.GBString
        Get
            FamilyLink_ListCode = mvarFamilyLink_ListCode
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarFamilyLink_ListCode = Value
        End Set
    End Property

    ''' <summary>
    ''' Called from New; sets the defaults that make a fresh member fail Mandatory until its
    ''' company, family and client codes are assigned.
    ''' </summary>
    Private Sub Class_Initialize_Renamed()

        '-------------------------------
        ' Valeurs par défaut
        '-------------------------------
        mvarCompanyCode.Value = ""
        mvarFamily_Code.Value = ""
        mvarClient_Code.Value = ""
        mvarFamilyChef.Value = False
        ' The link list code also starts empty, and since it is not checked, it can be saved
        ' empty.
        mvarFamilyLink_ListCode.Value = ""
    End Sub

    Public Sub New()
        MyBase.New()
        ' Runs after MyBase.New so that the fields already created by As New receive their
        ' starting values before any property or method is used.
        Class_Initialize_Renamed()
    End Sub

    ''' <summary>
    ''' Sets each of the five fields to Nothing, so nothing that reads a field's Value, such as
    ''' Mandatory, should run after it; call it only once the member is finished with.
    ''' </summary>
    Private Sub Class_Terminate_Renamed()

        '-------------------------------
        ' Ne plus référencer
        '-------------------------------
        mvarCompanyCode = Nothing
        mvarFamily_Code = Nothing
        mvarClient_Code = Nothing
        mvarFamilyChef = Nothing
        mvarFamilyLink_ListCode = Nothing

    End Sub

End Class
