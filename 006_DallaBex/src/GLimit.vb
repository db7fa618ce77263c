' Represents one limit: company code, code, label, criteria type, comment and a list of criteria.
' Nearly every operation is forwarded to the shared MLimit or MLimitCriteria instance, with this
' object passed as an argument. The MakeQuery functions return whatever string MLimit builds for a
' given advanced criterion and field. The queryConcerning predicates group criteria by subject,
' and each is true when any of its criteria is in use. AddNew and Update run the Mandatory checks
' first and reach MLimit only when they pass, while Delete goes straight through; failed checks
' record an error through GGCI.Error with MMessage.
Imports System.Runtime.InteropServices
Imports GBasic
Imports GBasic.GDeclaration


<ProgId("GLimit_NET.GLimit")> _
Public Class GLimit


    ''' <summary>
    ''' Error codes that Mandatory passes to GGCI.Error.Init, one per required field, in the order
    ''' the fields are checked.
    ''' </summary>
    Private Enum EError
        EMandatoryCompanyCode
        EMandatoryCode
        EMandatoryLabel
        EMandatoryCriteriaTypeCode
    End Enum


#Region "Enumerations"
#End Region


#Region "Variables"
    Private mvarCompanyCode As New GBString
    Private mvarCode As New GBString
    Private mvarLabel As New GBString
    ''' <summary>
    ''' Held as Short although exposed as ERefCriteriaType, so a value outside the Short range fails
    ''' on conversion in the setter; zero means not set, which Mandatory rejects.
    ''' </summary>
    Private mvarCriteriaTypeCode As Short
    Private mvarComment As New GBString


#End Region


#Region "Events"
#End Region


#Region "Properties "

    ''' <summary>
    ''' The setter keeps the caller's GBString itself, so later changes to that object show here
    ''' too; Code and Label copy only the Value text instead.
    ''' </summary>
    Public Property CompanyCode() As GBString
        Get
            CompanyCode = mvarCompanyCode
        End Get
        Set(ByVal Value As GBString)
            mvarCompanyCode = Value
        End Set
    End Property

    ''' <summary>
    ''' The setter copies Value.Value into the existing field object, so it stays unshared with the
    ''' caller; passing Nothing raises on the member access.
    ''' </summary>
    Public Property Code() As GBString
        Get
            Code = mvarCode
        End Get
        Set(ByVal Value As GBString)
            mvarCode.Value = Value.Value
        End Set
    End Property

    ''' <summary>
    ''' Copies the text like Code, so the field object is never replaced.
    ''' </summary>
    Public Property Label() As GBString
        Get
            Label = mvarLabel
        End Get
        Set(ByVal Value As GBString)
            mvarLabel.Value = Value.Value
        End Set
    End Property

    Public Property CriteriaTypeCode() As ERefCriteriaType
        Get
            CriteriaTypeCode = mvarCriteriaTypeCode
        End Get
        Set(ByVal Value As ERefCriteriaType)
            mvarCriteriaTypeCode = Value
        End Set
    End Property


    Public CriteriaList As New GCollectionGLimitCriteria


    ''' <summary>
    ''' Stores the caller's reference, like CompanyCode.
    ''' </summary>
    Public Property Comment() As GBString
        Get
            Comment = mvarComment
        End Get
        Set(ByVal Value As GBString)
            mvarComment = Value
        End Set
    End Property
#End Region


#Region "Methods"
    ''' <summary>
    ''' Forwards the key values and this instance to MLimit.Find and returns its result; the ByRef
    ''' parameters let MLimit reassign the caller's variables.
    ''' </summary>
    Public Function Find(ByRef CompanyCode As GBasic.GBString, _
                         ByRef Code As GBasic.GBString, _
                         ByRef CriteriaTypeCode As ERefCriteriaType) As Boolean
        Find = MLimit.Find(CompanyCode, Code, CriteriaTypeCode, Me)
    End Function

    Public Function GetAllCriteria() As Boolean
        GetAllCriteria = MLimitCriteria.GetAllCriteriaFromLimit(Me)
    End Function

    ''' <summary>
    ''' This and each query builder down to MakeQueryLimitSum hand this instance to MLimit along
    ''' with their arguments and return MLimit's string unchanged.
    ''' </summary>
    Public Function MakeQueryLimitNumeric(ByRef Criteria As ERefCriteriaAdvanced, _
                                          ByRef Field As String, _
                                          ByRef BaseType As GBasic.GDeclaration.EDBDriverType) As String
        MakeQueryLimitNumeric = MLimit.MakeQueryLimitNumeric(Me, Criteria, Field, BaseType)
    End Function

    Public Function MakeQueryLimit(ByRef Criteria As ERefCriteriaAdvanced, _
                                   ByRef Field As String) As String
        MakeQueryLimit = MLimit.MakeQueryLimit(Me, Criteria, Field)
    End Function

    Public Function MakeQueryLimitBoolean(ByRef Criteria As ERefCriteriaAdvanced, _
                                          ByRef Field As String) As String
        MakeQueryLimitBoolean = MLimit.MakeQueryLimitBoolean(Me, Criteria, Field)
    End Function

    ''' <summary>
    ''' List defaults to False when omitted and is passed through as given.
    ''' </summary>
    Public Function MakeQueryLimitWithNull(ByRef Criteria As ERefCriteriaAdvanced, _
                                          ByRef Field As String, _
                                          Optional ByRef List As Boolean = False) As String
        MakeQueryLimitWithNull = MLimit.MakeQueryLimitWithNull(Me, Criteria, Field, List)
    End Function

    Public Function MakeQueryTicketLimit(ByRef Table As String) As String
        MakeQueryTicketLimit = MLimit.MakeQueryTicketLimit(Me, Table)
    End Function

    ''' <summary>
    ''' Unlike the other builders it takes its arguments ByVal, so MLimit cannot reassign the
    ''' caller's variables; NotExists defaults to False.
    ''' </summary>
    Public Function MakeQueryLimitMax(ByVal Criteria As ERefCriteriaAdvanced, _
                                      ByVal BaseType As EDBDriverType, _
                                      ByVal Table As String, _
                                      ByVal Field As String, _
                                      ByVal OperatingField As String, _
                                      Optional ByVal NotExists As Boolean = False) As String
        MakeQueryLimitMax = MLimit.MakeQueryLimitMax(Me, Criteria, BaseType, Table, Field, OperatingField, NotExists)
    End Function

    Public Function MakeQueryTs() As String
        MakeQueryTs = MLimit.MakeQueryTs(Me)
    End Function

    Public Function MakeQueryLimitCount(ByRef Criteria As ERefCriteriaAdvanced, _
                                        ByRef Table As String, _
                                        ByRef Field As String, _
                                        Optional ByRef NotExists As Boolean = False) As String
        MakeQueryLimitCount = MLimit.MakeQueryLimitCount(Me, Criteria, Table, Field, NotExists)
    End Function

    Public Function MakeQueryLimitSum(ByRef Criteria As ERefCriteriaAdvanced, _
                                      ByRef Table As String, _
                                      ByRef Field As String, _
                                      Optional ByRef NotExists As Boolean = False) As String
        MakeQueryLimitSum = MLimit.MakeQueryLimitSum(Me, Criteria, Table, Field, NotExists)
    End Function

    ''' <summary>
    ''' Basis of every queryConcerning predicate below; it returns whatever MLimit.UseCriteria
    ''' reports for this limit and criterion.
    ''' </summary>
    Public Function UseCriteria(ByVal Criteria As ERefCriteriaAdvanced) As Boolean
        UseCriteria = MLimit.UseCriteria(Me, Criteria)
    End Function

    ''' <summary>
    ''' Or does not short-circuit, so all five UseCriteria calls run every time, and the result is
    ''' true if any is; ERCAEndValidityCard and ERCACardCreationDate also count in
    ''' queryConcerningTheDate.
    ''' </summary>
    Public Function queryConcerningTheCard() As Boolean
        queryConcerningTheCard = UseCriteria(ERefCriteriaAdvanced.ERCANumCard) Or _
                       UseCriteria(ERefCriteriaAdvanced.ERCAClientCardType) Or _
                       UseCriteria(ERefCriteriaAdvanced.ERCABadgeHistoValid) Or _
                       UseCriteria(ERefCriteriaAdvanced.ERCAEndValidityCard) Or _
                       UseCriteria(ERefCriteriaAdvanced.ERCACardCreationDate)
    End Function

    ''' <summary>
    ''' ERCASaleDate and ERCAAccountDate also count in queryConcerningTheDate, so one limit can make
    ''' both predicates true.
    ''' </summary>
    Public Function queryConcerningTheSale() As Boolean
        queryConcerningTheSale = UseCriteria(ERefCriteriaAdvanced.ERCASaleDate) Or _
                       UseCriteria(ERefCriteriaAdvanced.ERCAAccountDate) Or _
                       UseCriteria(ERefCriteriaAdvanced.ERCAPriceGroup) Or _
                       UseCriteria(ERefCriteriaAdvanced.ERCATicket) Or _
                       UseCriteria(ERefCriteriaAdvanced.ERCASummonSales) Or _
                       UseCriteria(ERefCriteriaAdvanced.ERCASummonBoughtTime)
    End Function

    Public Function queryConcerningThePayment() As Boolean
        queryConcerningThePayment = UseCriteria(ERefCriteriaAdvanced.ERCAPaymentType) Or _
                       UseCriteria(ERefCriteriaAdvanced.ERCASummonPayments)
    End Function

    Public Function queryConcerningTheFamily() As Boolean
        queryConcerningTheFamily = UseCriteria(ERefCriteriaAdvanced.ERCAFamilyExternalRef) Or _
                       UseCriteria(ERefCriteriaAdvanced.ERCAFamilyChef) Or _
                       UseCriteria(ERefCriteriaAdvanced.ERCANumberOfMember)
    End Function

    ''' <summary>
    ''' Overlaps other groups: a limit whose only criterion is ERCAELastMilesDate makes this and
    ''' queryConcerningTheMileHisto true, while queryConcerningTheSale stays false.
    ''' </summary>
    Public Function queryConcerningTheDate() As Boolean
        queryConcerningTheDate = UseCriteria(ERefCriteriaAdvanced.ERCAAccountDate) Or _
                       UseCriteria(ERefCriteriaAdvanced.ERCABirthDate) Or _
                       UseCriteria(ERefCriteriaAdvanced.ERCACardCreationDate) Or _
                       UseCriteria(ERefCriteriaAdvanced.ERCAClientCreationDate) Or _
                       UseCriteria(ERefCriteriaAdvanced.ERCAEndValidityCard) Or _
                       UseCriteria(ERefCriteriaAdvanced.ERCASaleDate) Or _
                       UseCriteria(ERefCriteriaAdvanced.ERCAELastMilesDate)
    End Function

    Public Function queryConcerningTheOrderSales() As Boolean
        queryConcerningTheOrderSales = UseCriteria(ERefCriteriaAdvanced.ERCAOrderTicket) Or _
                       UseCriteria(ERefCriteriaAdvanced.ERCASummonOrders)
    End Function

    Public Function queryConcerningTheMileHisto() As Boolean
        queryConcerningTheMileHisto = UseCriteria(ERefCriteriaAdvanced.ERCAELastMilesDate) Or _
                       UseCriteria(ERefCriteriaAdvanced.ERCAEMilesAmount)
    End Function

    ''' <summary>
    ''' When validation fails, MLimit is not called and the result keeps its default False;
    ''' Mandatory has already recorded the error. GCommit is passed on ByRef.
    ''' </summary>
    Public Function AddNew(ByRef GCommit As Boolean) As Boolean
        If ValidateAddNew Then AddNew = MLimit.AddNew(Me, GCommit)
    End Function

    Public Function Update(ByRef GCommit As Boolean) As Boolean
        If ValidateUpdate Then Update = MLimit.Update(Me, GCommit)
    End Function

    ''' <summary>
    ''' Runs no mandatory checks, unlike AddNew and Update.
    ''' </summary>
    Public Function Delete(ByRef GCommit As Boolean) As Boolean
        Delete = MLimit.Delete(Me, GCommit)
    End Function

    ''' <summary>
    ''' AddNew and Update apply the same rules, both taken from Mandatory.
    ''' </summary>
    Private Function ValidateAddNew() As Boolean
        ValidateAddNew = True

        ValidateAddNew = Mandatory()
    End Function

    Private Function ValidateUpdate() As Boolean
        ValidateUpdate = True

        ValidateUpdate = Mandatory()
    End Function


    ''' <summary>
    ''' Checks company code, code, label and criteria type in that order; once one fails, the And
    ''' with Mandatory blocks the later checks, so only the first missing field is reported.
    ''' Example: an empty company code and an empty label record only EMandatoryCompanyCode and
    ''' return False.
    ''' </summary>
    Private Function Mandatory() As Boolean
        Mandatory = True
        If mvarCompanyCode.Value = "" Then
            GGCI.Error.Init(MMessage, EGGCDomain.EGGCGLimit, EError.EMandatoryCompanyCode, _
                            EErrorLevel.ELError, "GLimit", "Mandatory", "", "", 0, "")
            Mandatory = False
        End If
        If Mandatory And mvarCode.Value = "" Then
            GGCI.Error.Init(MMessage, EGGCDomain.EGGCGLimit, EError.EMandatoryCode, _
                            EErrorLevel.ELError, "GLimit", "Mandatory", "", "", 0, "")
            Mandatory = False
        End If
        If Mandatory And mvarLabel.Value = "" Then
            GGCI.Error.Init(MMessage, EGGCDomain.EGGCGLimit, EError.EMandatoryLabel, _
                            EErrorLevel.ELError, "GLimit", "Mandatory", "", "", 0, "")
            Mandatory = False
        End If

        ' Zero is the unset value of the Short field; any nonzero criteria type passes.
        If Mandatory And mvarCriteriaTypeCode = 0 Then
            GGCI.Error.Init(MMessage, EGGCDomain.EGGCGLimit, EError.EMandatoryCriteriaTypeCode, _
                            EErrorLevel.ELError, "GLimit", "Mandatory", "", "", 0, "")
            Mandatory = False
        End If
    End Function

    ''' <summary>
    ''' Drops the field references and the criteria list; after it runs, these getters return
    ''' Nothing, and the Code and Label setters would raise.
    ''' </summary>
    Private Sub Class_Terminate_Renamed()
        mvarCompanyCode = Nothing
        mvarCode = Nothing
        mvarLabel = Nothing
        CriteriaList = Nothing
        mvarComment = Nothing
    End Sub
#End Region

End Class
