''' <summary>
''' Holds one badge history record as a set of wrapped values and passes its create, update, delete
''' and recycle requests to GGlobal.MClient. Each public operation first runs a private check.
''' AddNew fills a missing InternalRef and stamps CreationDate, and Update goes through Mandatory.
''' Delete refuses a CT_MILE card when UniqueMilesCardOwnerDefinesContractOnLinkedMilesCards holds
''' for the same company and client. Recycle skips that check; under the same condition it deletes
''' the client's linked miles records before this one, inside one transaction when asked to commit.
''' The constructor must allocate every wrapper before Class_Initialize_Renamed sets the defaults.
''' </summary>
<System.Runtime.InteropServices.ProgId("GBadgeHisto_NET.GBadgeHisto")> Public Class GBadgeHisto
    ''' <summary>
    ''' Error codes for this class; EMilesOwnerCardUsedCannotBeDeleted is the code ValidateDelete
    ''' reports when it blocks a miles card.
    ''' </summary>
    Private Enum Error_Renamed
        EMilesOwnerCardUsedCannotBeDeleted
    End Enum

    Private mvarCompanyCode As GBasic.GBString 'GBadgeHistoCompanyCodeDB
    Public Property CompanyCode() As GBasic.GBString
        Get
            CompanyCode = mvarCompanyCode
        End Get
        Set(ByVal value As GBasic.GBString)
            mvarCompanyCode = value
        End Set
    End Property

    Private mvarInternalRef As GBasic.GBString 'GBadgeHistoInternalRefDB
    Public Property InternalRef() As GBasic.GBString
        Get
            InternalRef = mvarInternalRef
        End Get
        Set(ByVal value As GBasic.GBString)
            mvarInternalRef = value
        End Set
    End Property

    Private mvarClient_Code As GBasic.GBString 'GBadgeHistoClient_CodeDB
    Public Property Client_Code() As GBasic.GBString
        Get
            Client_Code = mvarClient_Code
        End Get
        Set(ByVal value As GBasic.GBString)
            mvarClient_Code = value
        End Set
    End Property

    Private mvarNumBadge As GBasic.GBString 'GBadgeHistoNumBadgeDB
    Public Property NumBadge() As GBasic.GBString
        Get
            NumBadge = mvarNumBadge
        End Get
        Set(ByVal value As GBasic.GBString)
            mvarNumBadge = value
        End Set
    End Property

    Private mvarCreationDate As GBasic.GBDate 'GMovementCreationDateDB Creation
    Public Property CreationDate() As GBasic.GBDate
        Get
            CreationDate = mvarCreationDate
        End Get
        Set(ByVal value As GBasic.GBDate)
            mvarCreationDate = value
        End Set
    End Property

    Private mvarDeliveryDate As GBasic.GBDate 'GMovementDeliveryDateDB
    Public Property DeliveryDate() As GBasic.GBDate
        Get
            DeliveryDate = mvarDeliveryDate
        End Get
        Set(ByVal value As GBasic.GBDate)
            mvarDeliveryDate = value
        End Set
    End Property

    Private mvarEndValidityDate As GBasic.GBDate 'GBadgeHistoEndValidityDateDB
    Public Property EndValidityDate() As GBasic.GBDate
        Get
            EndValidityDate = mvarEndValidityDate
        End Get
        Set(ByVal value As GBasic.GBDate)
            mvarEndValidityDate = value
        End Set
    End Property

    Private mvarValid As GBasic.GBBoolean 'GBadgeHistoValidDB
    Public Property Valid() As GBasic.GBBoolean
        Get
            Valid = mvarValid
        End Get
        Set(ByVal value As GBasic.GBBoolean)
            mvarValid = value
        End Set
    End Property

    Private mvarCauseDate As GBasic.GBDate 'GBadgeHistoCauseDateDB
    Public Property CauseDate() As GBasic.GBDate
        Get
            CauseDate = mvarCauseDate
        End Get
        Set(ByVal value As GBasic.GBDate)
            mvarCauseDate = value
        End Set
    End Property

    Private mvarCause_ListCode As GBasic.GBString 'GBadgeHistoCause_ListCodeDB
    Public Property Cause_ListCode() As GBasic.GBString
        Get
            Cause_ListCode = mvarCause_ListCode
        End Get
        Set(ByVal value As GBasic.GBString)
            mvarCause_ListCode = value
        End Set
    End Property

    Private mvarCashState_InternalRef As GBasic.GBString 'GMovementCashState_InternalRefDB Creation
    Public Property CashState_InternalRef() As GBasic.GBString
        Get
            CashState_InternalRef = mvarCashState_InternalRef
        End Get
        Set(ByVal value As GBasic.GBString)
            mvarCashState_InternalRef = value
        End Set
    End Property

    Private mvarManual As GBasic.GBBoolean 'GBadgeHistoManualDB
    Public Property Manual() As GBasic.GBBoolean
        Get
            Manual = mvarManual
        End Get
        Set(ByVal value As GBasic.GBBoolean)
            mvarManual = value
        End Set
    End Property

    Private mvarMain_NumBadge As GBasic.GBString 'GBadgeHistoMain_NumBadgeDB
    Public Property Main_NumBadge() As GBasic.GBString
        Get
            Main_NumBadge = mvarMain_NumBadge
        End Get
        Set(ByVal value As GBasic.GBString)
            mvarMain_NumBadge = value
        End Set
    End Property

    ''' <summary>
    ''' Held as a plain enum value rather than a wrapper, so New allocates nothing for it; its
    ''' starting value is set in Class_Initialize_Renamed, as is CardType's.
    ''' </summary>
    Private mvarCardSystemCode As GGCardSystem.GDeclaration.ECardSystem
    Public Property CardSystemCode() As GGCardSystem.GDeclaration.ECardSystem
        Get
            CardSystemCode = mvarCardSystemCode
        End Get
        Set(ByVal value As GGCardSystem.GDeclaration.ECardSystem)
            mvarCardSystemCode = value
        End Set
    End Property

    Private mvarCardType As GData.GDeclaration.ECardType
    Public Property CardType() As GData.GDeclaration.ECardType
        Get
            CardType = mvarCardType
        End Get
        Set(ByVal value As GData.GDeclaration.ECardType)
            mvarCardType = value
        End Set
    End Property

    Private mvarContractCode As GBasic.GBString 'GBadgeHistoContractCodeDB
    Public Property ContractCode() As GBasic.GBString
        Get
            ContractCode = mvarContractCode
        End Get
        Set(ByVal value As GBasic.GBString)
            mvarContractCode = value
        End Set
    End Property
    Private mvarUnpaidCard As GBasic.GBBoolean 'not an object property
    Public Property UnpaidCard() As GBasic.GBBoolean
        Get
            UnpaidCard = mvarUnpaidCard
        End Get
        Set(ByVal value As GBasic.GBBoolean)
            mvarUnpaidCard = value
        End Set
    End Property
    Private mvarFavourite As GBasic.GBBoolean
    Public Property Favourite() As GBasic.GBBoolean
        Get
            Favourite = mvarFavourite
        End Get
        Set(ByVal value As GBasic.GBBoolean)
            mvarFavourite = value
        End Set
    End Property

    Private mvarMilesOwner_CompanyCode As GBasic.GBString 'not an object property
    Public Property MilesOwner_CompanyCode() As GBasic.GBString
        Get
            MilesOwner_CompanyCode = mvarMilesOwner_CompanyCode
        End Get
        Set(ByVal value As GBasic.GBString)
            mvarMilesOwner_CompanyCode = value
        End Set
    End Property

    Private mvarMilesOwner_Code As GBasic.GBString 'not an object property
    Public Property MilesOwner_Code() As GBasic.GBString
        Get
            MilesOwner_Code = mvarMilesOwner_Code
        End Get
        Set(ByVal value As GBasic.GBString)
            mvarMilesOwner_Code = value
        End Set
    End Property
    ''' <summary>
    ''' Overload that forwards to the two-argument AddNew with the shared connection
    ''' GGlobal.GGCI.MDB.
    ''' </summary>
    Public Function AddNew(ByVal GCommit As Boolean) As Boolean
        AddNew = AddNew(GCommit, GGlobal.GGCI.MDB)
    End Function
    ''' <summary>
    ''' Returns False without reaching the store when validation fails, because the result is never
    ''' assigned on that path. ValidateAddNew runs first because it may assign InternalRef, and that
    ''' value must be set before the record goes to AddNewBadgeHisto.
    ''' </summary>
    Public Function AddNew(ByVal GCommit As Boolean, ByVal MyMDB As GBasic.GMDB) As Boolean
        Dim blnValidate As Boolean

        blnValidate = ValidateAddNew()

        If blnValidate Then
            ' Replaces any caller-supplied CreationDate with the current local time, so the record
            ' reaches AddNewBadgeHisto stamped with the moment of insertion.
            CreationDate.Value = Now()
            AddNew = GGlobal.MClient.AddNewBadgeHisto(Me, GCommit, MyMDB)

        End If
    End Function
    ''' <summary>
    ''' There is no overload taking a GMDB here. The result is False when ValidateDelete refuses,
    ''' and otherwise whatever DeleteBadgeHisto returns.
    ''' </summary>
    Public Function Delete(ByVal GCommit As Boolean) As Boolean
        Dim blnValidate As Boolean

        blnValidate = ValidateDelete()

        If blnValidate Then
            Delete = GGlobal.MClient.DeleteBadgeHisto(Me, GCommit)

        End If
    End Function
    ''' <summary>
    ''' Does not call ValidateDelete, so a CT_MILE card that Delete would refuse can still be
    ''' removed here. When Gcommit is True, the whole sequence runs between BeginTransaction and
    ''' EndTransaction. Every DeleteBadgeHisto call passes False, so no single delete commits on its
    ''' own.
    ''' </summary>
    Public Function Recycle(ByVal Gcommit As Boolean) As Boolean
        'si on recycle une carte miles, il faut recycler aussi les cartes miles associées au même titulaire mais pas au même contrat
        Dim blnResult As Boolean
        Dim badgeHistos As Generic.List(Of GBadgeHisto)
        Dim cClient As DallaBex.GClient

        blnResult = True
        If Gcommit Then
            ' If BeginTransaction fails, blnResult is False, every delete below is skipped, and
            ' EndTransaction still receives False.
            blnResult = GGlobal.GGCI.BeginTransaction()
        End If
        If CardType = GData.GDeclaration.ECardType.CT_MILE Then
            If blnResult Then
                If GGlobal.MClient.UniqueMilesCardOwnerDefinesContractOnLinkedMilesCards(CompanyCode, Client_Code) Then
                    'il y a plusieurs titulaires, on peut donc recycler les cartes miles auxquelles le titulaire est associé
                    badgeHistos = New Generic.List(Of GBadgeHisto)
                    cClient = New DallaBex.GClient
                    ' A failed client lookup leaves blnResult False, so neither the linked records
                    ' nor this record are deleted.
                    blnResult = GGlobal.MClient.FindClient(CompanyCode, Client_Code, cClient)
                    If blnResult Then
                        ' A False here is not treated as an error. blnResult stays True, and the
                        ' method goes on to delete only this record.
                        If GGlobal.MClient.FindAllLinkedMilesBadgeHisto(cClient, badgeHistos) Then
                            For Each badgeHisto As GBadgeHisto In badgeHistos
                                ' Stops at the first failed delete. Linked records deleted before
                                ' it are only covered by the transaction when Gcommit is True.
                                blnResult = GGlobal.MClient.DeleteBadgeHisto(badgeHisto, False)
                                If Not blnResult Then
                                    Exit For
                                End If
                            Next
                        End If
                    End If
                End If
            End If
        End If
        If blnResult Then
            ' This record is deleted last. For non-miles cards it is the only delete.
            blnResult = GGlobal.MClient.DeleteBadgeHisto(Me, False)
        End If

        If Gcommit Then
            ' Receives the accumulated success flag, so a failure at any step of the sequence is
            ' passed to the transaction close.
            GGlobal.GGCI.EndTransaction(blnResult)
        End If

        Return blnResult
    End Function
    ''' <summary>
    ''' Returns False without calling UpdateBadgeHisto when ValidateUpdate fails; that check reduces
    ''' to Mandatory.
    ''' </summary>
    Public Function Update(ByVal GCommit As Boolean) As Boolean
        Dim blnValidate As Boolean

        blnValidate = ValidateUpdate()

        If blnValidate Then
            Update = GGlobal.MClient.UpdateBadgeHisto(Me, GCommit)

        End If
    End Function

    ''' <summary>
    ''' Returns True unconditionally, so neither ValidateAddNew nor ValidateUpdate rejects a record
    ''' through it.
    ''' </summary>
    Private Function Mandatory() As Boolean
        Dim blnResult As Boolean

        blnResult = True
        Return (blnResult)
    End Function
    Private Function ValidateAddNew() As Boolean
        Dim blnResult As Boolean

        blnResult = Mandatory()
        ' A fresh object starts with an empty InternalRef, so a new record gets a generated
        ' reference from GB.InternalRef. A value the caller has set is kept as is.
        If String.IsNullOrEmpty(mvarInternalRef.Value) Then
            mvarInternalRef.Value = CStr(UpgradeSupport.GBasicGBGlobal_definst.GB.InternalRef())
        End If
        Return (blnResult)
    End Function
    Private Function ValidateDelete() As Boolean
        Dim blnResult As Boolean

        blnResult = True
        If CardType = GData.GDeclaration.ECardType.CT_MILE Then
            ' The delete is allowed only when
            ' UniqueMilesCardOwnerDefinesContractOnLinkedMilesCards returns False for this company
            ' and client; every other card type passes unchecked.
            blnResult = Not GGlobal.MClient.UniqueMilesCardOwnerDefinesContractOnLinkedMilesCards(CompanyCode, Client_Code)
            'then - error CAN NOT DELETE A CARD WHICH A MILES CARD IS DEFINED
        End If

        If Not blnResult Then
            'Error:
            GGlobal.GGCI.Error.Init(GGlobal.MMessage, EGGCDomain.EGGCGBadgeHisto, Error_Renamed.EMilesOwnerCardUsedCannotBeDeleted, GBasic.GDeclaration.EErrorLevel.ELError, "GBadgeHisto", "ValidateDelete", "", "", 0, "")
        End If

        Return (blnResult)
    End Function
    Private Function ValidateUpdate() As Boolean
        Dim blnResult As Boolean

        blnResult = Mandatory()

        Return (blnResult)
    End Function
    ''' <summary>
    ''' Puts each field in its empty state: empty strings, null dates, False flags and the no-type
    ''' enum values. It writes through .Value, so it must run after New has allocated every wrapper.
    ''' </summary>
    Private Sub Class_Initialize_Renamed()
        mvarCompanyCode.Value = ""
        mvarInternalRef.Value = ""
        mvarClient_Code.Value = ""
        mvarNumBadge.Value = ""
        mvarCreationDate.SetDateTimeNull()
        mvarDeliveryDate.SetDateTimeNull()
        mvarEndValidityDate.SetDateTimeNull()
        mvarValid.Value = False
        mvarCauseDate.SetDateTimeNull()
        mvarCause_ListCode.Value = ""
        mvarCashState_InternalRef.Value = ""
        mvarManual.Value = False
        mvarMain_NumBadge.Value = ""
        mvarUnpaidCard.Value = False
        mvarFavourite.Value = False
        mvarMilesOwner_CompanyCode.Value = ""
        mvarMilesOwner_Code.Value = ""
        mvarCardSystemCode = GGCardSystem.GDeclaration.ECardSystem.GCardSystemNoSpecifed
        mvarCardType = GData.GDeclaration.ECardType.ECardNoType
        mvarContractCode.Value = ""


    End Sub

    Public Sub New()
        MyBase.New()
        mvarCompanyCode = New GBasic.GBString
        mvarInternalRef = New GBasic.GBString
        mvarClient_Code = New GBasic.GBString
        mvarNumBadge = New GBasic.GBString
        mvarCreationDate = New GBasic.GBDate
        mvarDeliveryDate = New GBasic.GBDate
        mvarEndValidityDate = New GBasic.GBDate
        mvarValid = New GBasic.GBBoolean
        mvarCauseDate = New GBasic.GBDate
        mvarCause_ListCode = New GBasic.GBString
        mvarCashState_InternalRef = New GBasic.GBString
        mvarManual = New GBasic.GBBoolean
        mvarMain_NumBadge = New GBasic.GBString
        mvarUnpaidCard = New GBasic.GBBoolean
        mvarContractCode = New GBasic.GBString
        mvarFavourite = New GBasic.GBBoolean
        mvarMilesOwner_CompanyCode = New GBasic.GBString
        mvarMilesOwner_Code = New GBasic.GBString

        ' Called last because it dereferences every wrapper created above. A field added to the
        ' class needs both an allocation here and a default in Class_Initialize_Renamed.
        Class_Initialize_Renamed()

    End Sub

    ''' <summary>
    ''' Drops the references to the wrapper fields, after which the matching property getters return
    ''' Nothing.
    ''' </summary>
    Private Sub Class_Terminate_Renamed()
        mvarCompanyCode = Nothing
        mvarInternalRef = Nothing
        mvarClient_Code = Nothing
        mvarNumBadge = Nothing
        mvarCreationDate = Nothing
        mvarDeliveryDate = Nothing
        mvarEndValidityDate = Nothing
        mvarValid = Nothing
        mvarCauseDate = Nothing
        mvarCause_ListCode = Nothing
        mvarCashState_InternalRef = Nothing
        mvarManual = Nothing
        mvarMain_NumBadge = Nothing
        mvarContractCode = Nothing
        mvarMilesOwner_CompanyCode = Nothing
        mvarMilesOwner_Code = Nothing

    End Sub
End Class
