' Presents a modal dialog that creates a client badge or edits an existing one, writing the chosen
' card system, card type, contract or linked miles owner, delivery and end-of-validity dates and
' favourite flag into a badge history object. ShowCreateUpdate stores the mode and, for edits,
' snapshots the original values. The Load handler then fills the card system, card type and
' contract combos in that order, and while bRefreshCombo is set each selection cascades to the
' next combo through the SelectedIndexChanged handlers. Every change funnels into UpdateContext,
' which validates the fields and enables the OK and update-card buttons. Either button calls
' DoOkUpdate to copy the form into the badge, and ShowCreateUpdate reports which one closed the
' dialog.
Option Explicit On
Friend Class frmBadgeUpdate
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Replaced by the caller's object in ShowCreateUpdate before the dialog is shown; DoOkUpdate
    ''' writes the user's choices into whatever object this field holds at that point.
    ''' </summary>
    Dim BadgeHisto As DallaBex.GBadgeHisto = New DallaBex.GBadgeHisto
    ''' <summary>
    ''' Source list behind cboCardSystem, filled in the same order as the combo items, so combo
    ''' position k maps to CardSystems.Item(k + 1).
    ''' </summary>
    Dim CardSystems As GGCardSystem.GCollectionGCardSystem
    ''' <summary>
    ''' Card components of the selected card system, filled by LoadComboCardType; LoadComboContract
    ''' runs its contract query through the component at the position matching the card type combo.
    ''' </summary>
    Dim CardComponents As GBCard.GCollectionCardComponent
    Dim bCreate As Boolean
    ''' <summary>
    ''' Set when creating the client's first badge; it presets the favourite flag and locks the
    ''' favourite checkbox in the Load handler.
    ''' </summary>
    Dim bFirstCreation As Boolean = False
    ''' <summary>
    ''' When True, a selection change in one combo reloads the dependent combo; it is cleared while
    ''' an existing badge's combos are loaded explicitly, so the cascade cannot replace the stored
    ''' values with defaults.
    ''' </summary>
    Dim bRefreshCombo As Boolean
    Dim Modify As Boolean
    ''' <summary>
    ''' bValidOK and bValidUpdateCard record which button closed the dialog; both stay False on
    ''' cancel or when the window is closed any other way.
    ''' </summary>
    Dim bValidOK As Boolean

    Dim bValidUpdateCard As Boolean

    ''' <summary>
    ''' bAllowUpdContract unlocks card type and contract, and bAllowUpdate unlocks the dates and
    ''' favourite; both are forced True when creating.
    ''' </summary>
    Dim bAllowUpdContract As Boolean
    Dim bAllowUpdate As Boolean

    ''' <summary>
    ''' Snapshot of the edited badge's original values, taken before the dialog opens; UpdateContext
    ''' compares the current selections against it to decide whether the card details changed.
    ''' </summary>
    Dim SaveCardType As GData.GDeclaration.ECardType
    Dim SaveContractCode As String
    Dim SaveContractOwner_Code As String
    Dim SaveContractOwner_CompanyCode As String
    Dim SaveEndValidityDate As Date

    ''' <summary>
    ''' True while the contract combo holds a single miles owner client entry, whose code is read
    ''' from the first 9 characters of the item text instead of the first 5 used for contract codes.
    ''' </summary>
    Dim isMilesLinkedCard As Boolean = False
    ''' <summary>
    ''' Client mile card facts fetched on each ShowCreateUpdate call; LoadComboContract uses them to
    ''' decide how a link card's contract list is built.
    ''' </summary>
    Dim clientHasOwnerMileCard As Boolean = False
    Dim clientHasLinkMileCard As Boolean = False
    Dim clientHasMileHisto As Boolean = False

    ''' <summary>
    ''' Each member's position is the index passed to FindMessage for message group 26, so
    ''' reordering or inserting members changes the text every label receives.
    ''' </summary>
    Private Enum ELabel
        ETitleUpdate
        ElblDelivery
        ElblEndDate
        ElblCardSystem
        ElblCardType
        ElblContract
        ETitleCreate
        EcmdUpdatecard
        ElblPreference
        EFavourite
    End Enum
    ''' <summary>
    ''' Opens the dialog modally and returns True when the user confirmed with either button;
    ''' bUpdateCard comes back True only if the update-card button was used. All mode fields must be
    ''' set before ShowDialog, because the Load handler reads them to enable controls and fill the
    ''' combos.
    ''' </summary>
    Public Function ShowCreateUpdate(ByVal AllowUpd As Boolean, ByVal vCreate As Boolean, ByVal vBadgeHisto As DallaBex.GBadgeHisto, Optional ByRef bUpdateCard As Boolean = False) As Boolean

        bCreate = vCreate
        bValidOK = False
        bValidUpdateCard = False
        BadgeHisto = vBadgeHisto

        clientHasOwnerMileCard = GGC.Client.ExistAtLeastOneMileCardOwner()
        clientHasLinkMileCard = GGC.Client.ExistAtLeastOneMileCardLinked()
        clientHasMileHisto = GGC.Client.ExistAtLeastOneMileHisto()

        ' Creation makes both flags True whatever the permissions; when editing, contract changes
        ' need GGC.AllowUpdLoyalty and date changes need the AllowUpd argument.
        bAllowUpdContract = bCreate Or GGC.AllowUpdLoyalty
        bAllowUpdate = AllowUpd Or bCreate

        With BadgeHisto
            If bCreate Then

                With BadgeHisto
                    .CompanyCode.Value = GGC.CompanyCode.Value
                    .Client_Code.Value = GGC.Client.Code.Value
                    .Valid.Value = True
                    .CauseDate.SetDateTimeNull()
                    .Cause_ListCode.Value = ""

                    'first creation checking
                    Dim serialNumber As GBasic.GBString = New GBasic.GBString()
                    ' A first creation is detected only when the serial number lookup succeeds and
                    ' returns an empty value; a failed lookup leaves bFirstCreation False, so the
                    ' badge is not preset as favourite.
                    If GGC.FindSerialNumberFromClient(GGC.CompanyCode, GGC.Client.Code, False, serialNumber) AndAlso String.IsNullOrEmpty(serialNumber.Value) Then
                        bFirstCreation = True
                    End If
                    .Favourite.Value = bFirstCreation

                End With
            Else

                ' Only edits take this snapshot; in creation the Save fields keep their defaults
                ' and UpdateContext never compares against them.
                SaveCardType = BadgeHisto.CardType
                SaveContractCode = BadgeHisto.ContractCode.Value
                SaveContractOwner_Code = BadgeHisto.MilesOwner_Code.Value
                SaveContractOwner_CompanyCode = BadgeHisto.MilesOwner_CompanyCode.Value
                SaveEndValidityDate = BadgeHisto.EndValidityDate.Value
            End If

        End With
        ' Blocks until DoOkUpdate or Cancel closes the form; the button handlers set the flags
        ' read below while the dialog is open.
        Me.ShowDialog()
        bUpdateCard = bValidUpdateCard
        ShowCreateUpdate = bValidOK Or bValidUpdateCard
    End Function
    Private Sub LoadMessage()

        ' The creation title is plain, while the edit title appends the badge number.
        If bCreate Then
            Me.Text = GGlobal.MMessage.FindMessage(26, ELabel.ETitleCreate)
        Else
            Me.Text = GGlobal.MMessage.FindMessage(26, ELabel.ETitleUpdate) & " " & BadgeHisto.NumBadge.Value
        End If
        lblDelivery.Text = GGlobal.MMessage.FindMessage(26, ELabel.ElblDelivery)
        lblEndDate.Text = GGlobal.MMessage.FindMessage(26, ELabel.ElblEndDate)
        lblCardSystem.Text = GGlobal.MMessage.FindMessage(26, ELabel.ElblCardSystem)
        lblCardType.Text = GGlobal.MMessage.FindMessage(26, ELabel.ElblCardType)
        lblContract.Text = GGlobal.MMessage.FindMessage(26, ELabel.ElblContract)

        cmdUpdateCard.Text = GGlobal.MMessage.FindMessage(26, ELabel.EcmdUpdatecard)


        cmdOK.Text = GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGGUIDMOK)
        cmdCancel.Text = GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.GCancel)

        ' The update-card button only acts on an existing badge, so it is hidden during creation;
        ' UpdateContext still controls its Enabled state.
        cmdUpdateCard.Visible = Not bCreate

    End Sub
    Private Sub cmdCalendarDelivery_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCalendarDelivery.Click

        Dim [cdate] As New GBasic.GBDate
        Dim bErr As New GBasic.GBBoolean

        ' The calendar is limited to the configured start and end dates, and the field is only
        ' overwritten when bErr comes back False, otherwise the typed value stays.
        GU.ShowDay(GD.GDConfig.StartDate, GD.GDConfig.EndDate, [cdate], bErr)

        If Not bErr.Value Then
            mskDeliveryDate.Text = [cdate].DateFormatString
        End If

    End Sub
    Private Sub cmdCalendarEndDate_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCalendarEndDate.Click

        Dim [cdate] As New GBasic.GBDate
        Dim bErr As New GBasic.GBBoolean

        ' Same range and error handling as the delivery calendar, applied to the end date field.
        GU.ShowDay(GD.GDConfig.StartDate, GD.GDConfig.EndDate, [cdate], bErr)

        If Not bErr.Value Then
            mskEndDate.Text = [cdate].DateFormatString
        End If

    End Sub
    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
        ' Closes without touching BadgeHisto, so ShowCreateUpdate returns False.
        Me.Close()
    End Sub
    Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
        ' Both buttons share DoOkUpdate's write path; only the flag set here differs, and it must
        ' be set before DoOkUpdate closes the form.
        bValidOK = True
        DoOkUpdate()

    End Sub
    Private Sub cmdUpdateCard_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdUpdateCard.Click
        bValidUpdateCard = True
        DoOkUpdate()
    End Sub
    ''' <summary>
    ''' Copies every control value into BadgeHisto and closes the form. Item data is read at the
    ''' current SelectedIndex without a check, relying on UpdateContext to enable the buttons only
    ''' when both combos have a selection.
    ''' </summary>
    Private Sub DoOkUpdate()

        With BadgeHisto
            ' An edit keeps the card's creation date.
            If bCreate Then .CreationDate.Value = Now
            'UPGRADE_WARNING: Couldn't resolve default property of object cboCardSystem.ItemData(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
            .CardSystemCode = CType(Microsoft.VisualBasic.Compatibility.VB6.GetItemData(cboCardSystem, cboCardSystem.SelectedIndex), GGCardSystem.GDeclaration.ECardSystem)
            'UPGRADE_WARNING: Couldn't resolve default property of object cboCardType.ItemData(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
            .CardType = CType(Microsoft.VisualBasic.Compatibility.VB6.GetItemData(cboCardType, cboCardType.SelectedIndex), GData.GDeclaration.ECardType)

            ' Card type 0 is the blank first entry of cboCardType, meaning no card type, so all
            ' contract and miles owner fields are cleared.
            If .CardType <> 0 Then
                Dim contract_Code As String = String.Empty
                Dim contract_CompanyCode As String = String.Empty
                Dim ownerMiles_Code As String = String.Empty
                Dim ownerMiles_CompanyCode As String = String.Empty
                ' A linked miles card yields the owner's codes plus the owner's contract, while a
                ' normal card yields a contract code with empty owner codes; contract_CompanyCode
                ' is not stored.
                GetContractDataFromSelectedContractInDesign(ownerMiles_CompanyCode, ownerMiles_Code, contract_CompanyCode, contract_Code)
                .ContractCode.Value = contract_Code
                .MilesOwner_CompanyCode.Value = ownerMiles_CompanyCode
                .MilesOwner_Code.Value = ownerMiles_Code
            Else
                .ContractCode.Value = ""
                .MilesOwner_CompanyCode.Value = ""
                .MilesOwner_Code.Value = ""
            End If

            ' Either the NODATE placeholder or an empty field stores a null date; any other text
            ' goes through CDate, and UpdateContext checked it with IsDateFieldValid before
            ' enabling the buttons.
            If mskDeliveryDate.Text = GU.NODATE Or mskDeliveryDate.Text = "" Then
                .DeliveryDate.SetDateTimeNull()
            Else
                .DeliveryDate.Value = CDate(mskDeliveryDate.Text)
            End If
            If mskEndDate.Text = GU.NODATE Or mskEndDate.Text = "" Then
                .EndValidityDate.SetDateTimeNull()
            Else
                .EndValidityDate.Value = CDate(mskEndDate.Text)
            End If
            .Favourite.Value = chkBoxFavourite.Checked
        End With
        Me.Close()
    End Sub
    ''' <summary>
    ''' Recomputes validity and button states after every change, reading only control state and the
    ''' Save snapshot; it never writes to BadgeHisto.
    ''' </summary>
    Private Sub UpdateContext()

        Dim cardsystem As GGCardSystem.GDeclaration.ECardSystem
        Dim cardtype As GData.GDeclaration.ECardType
        Dim bSell As Boolean
        Dim bIsNewCard As Boolean
        Dim bCardSystemModeration As Boolean
        Dim cardComp As GGCardSystem.GCardSystem = Nothing
        Dim contract_Code As String = String.Empty
        Dim sdate As GBasic.GBDate = New GBasic.GBDate
        Dim ownerMiles_CompanyCode As String = String.Empty
        Dim ownerMiles_Code As String = String.Empty

        If cboCardSystem.SelectedIndex >= 0 Then

            'UPGRADE_WARNING: Couldn't resolve default property of object cboCardSystem.ItemData(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
            cardsystem = CType(Microsoft.VisualBasic.Compatibility.VB6.GetItemData(cboCardSystem, cboCardSystem.SelectedIndex), GGCardSystem.GDeclaration.ECardSystem)

            ' Moderation comes from the card system component's WriteClientId; if the component
            ' cannot be fetched it stays False, and changed card details then never block OK.
            If GCS.GetCardSystemComponent(cardsystem, cardComp) Then
                bCardSystemModeration = cardComp.WriteClientId.Value
            End If
            ' Only the sell card system requires an end date and allows the update-card button.
            bSell = (cardsystem = GGCardSystem.GDeclaration.ECardSystem.ECSSell)
        End If

        If cboCardType.SelectedIndex >= 0 Then
            'UPGRADE_WARNING: Couldn't resolve default property of object cboCardType.ItemData(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
            cardtype = CType(Microsoft.VisualBasic.Compatibility.VB6.GetItemData(cboCardType, cboCardType.SelectedIndex), GData.GDeclaration.ECardType)
        End If

        Dim bValid As Boolean = True

        ' And does not short-circuit, so IsFieldValid runs on each label even after an earlier
        ' failure; bValid ends True only if all five checks pass.
        bValid = bValid And GU.IsFieldValid(cboCardSystem.SelectedIndex >= 0, lblCardSystem)
        bValid = bValid And GU.IsFieldValid(cboCardType.SelectedIndex >= 0, lblCardType)
        ' A contract is required only when a real card type is chosen.
        bValid = bValid And GU.IsFieldValid(cardtype = 0 Or cboContract.SelectedIndex >= 0, lblContract)
        bValid = bValid And GU.IsFieldValid(GU.IsDateFieldValid(mskDeliveryDate.Text) Or mskDeliveryDate.Text = GU.NODATE, lblDelivery)
        ' The end date may stay at NODATE only outside the sell system; with the sell system and
        ' the field at NODATE the check fails and both buttons are disabled.
        bValid = bValid And GU.IsFieldValid((GU.IsDateFieldValid(mskEndDate.Text) Or (Not bSell And mskEndDate.Text = GU.NODATE)), lblEndDate)

        ' Only a valid edit is compared with the snapshot; creation leaves bIsNewCard False.
        If bValid And Not bCreate Then

            If cardtype <> 0 Then
                Dim contract_CompanyCode As String = String.Empty
                GetContractDataFromSelectedContractInDesign(ownerMiles_CompanyCode, ownerMiles_Code, contract_CompanyCode, contract_Code)
            Else
                contract_Code = ""
                ownerMiles_CompanyCode = ""
                ownerMiles_Code = ""
            End If


            If mskEndDate.Text = GU.NODATE Or mskEndDate.Text = "" Then
                sdate.SetDateTimeNull()
            Else
                sdate.Value = CDate(mskEndDate.Text)
            End If

            ' Any difference in card type, contract, end date or miles owner counts as a new card.
            ' For example, an edit that only changes the end date gives bIsNewCard True; with
            ' moderation on and a non-manual badge, OK is then disabled and only the update-card
            ' button remains, and only for the sell system.
            bIsNewCard = Not (SaveCardType = cardtype And SaveContractCode = contract_Code And SaveEndValidityDate = sdate.Value And SaveContractOwner_CompanyCode = ownerMiles_CompanyCode And SaveContractOwner_Code = ownerMiles_Code)

        End If

        ' Update card needs an edit, a valid form and the sell system.
        cmdUpdateCard.Enabled = Not bCreate And bValid And bSell
        ' Reads as: valid, and either the card details are unchanged, the card system has no
        ' moderation, or the badge is flagged manual.
        cmdOK.Enabled = bValid And (Not (bIsNewCard And bCardSystemModeration) Or BadgeHisto.Manual.Value)

    End Sub

    ''' <summary>
    ''' Sets control availability from the permission flags, fills the combos from top to bottom,
    ''' then runs UpdateContext once with bRefreshCombo on.
    ''' </summary>
    Private Sub frmBadgeUpdate_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        Me.Cursor = Cursors.WaitCursor

        LoadMessage()

        ' The card system is never user-selectable: editing disables it here, and creation
        ' disables it again after the single sell system has been loaded.
        cboCardSystem.Enabled = bCreate

        cboCardType.Enabled = bAllowUpdContract
        mskContractCode.GEnabled = bAllowUpdContract
        cboContract.Enabled = bAllowUpdContract
        mskEndDate.GEnabled = bAllowUpdate
        cmdCalendarEndDate.Enabled = bAllowUpdate
        mskDeliveryDate.GEnabled = bAllowUpdate
        cmdCalendarDelivery.Enabled = bAllowUpdate

        ' A first creation forces favourite on and keeps the user from clearing it.
        chkBoxFavourite.Enabled = bAllowUpdate AndAlso Not bFirstCreation

        With BadgeHisto
            If bCreate Then
                .DeliveryDate.Value = Today
                mskDeliveryDate.Text = .DeliveryDate.DateFormatString
                ' In creation the cascade is on, so selecting the default card system reloads the
                ' card types, and selecting a card type reloads the contracts, giving default
                ' choices throughout.
                bRefreshCombo = True

                LoadComboCardSystem(GGC.CConfig.CardSystemCode.Value)

                cboCardSystem.Enabled = False

                chkBoxFavourite.Checked = .Favourite.Value
            Else

                ' For edits the cascade is off, and each combo is loaded explicitly with the
                ' stored value so handler-driven defaults cannot overwrite it.
                bRefreshCombo = False


                ' A link card's type cannot be changed; the client button visibility set here is
                ' recomputed by LoadComboContract below.
                If BadgeHisto.CardType = GData.GDeclaration.ECardType.ECTLink Then
                    cboCardType.Enabled = False
                    cmdClient.Visible = Not clientHasLinkMileCard
                End If

                LoadComboCardSystem(BadgeHisto.CardSystemCode)
                LoadComboCardType(BadgeHisto.CardType)
                ' For a link card with a stored miles owner, the owner's client code is passed as
                ' the default and LoadComboContract looks it up as a client; otherwise the stored
                ' contract code is matched against the listed contracts.
                If BadgeHisto.CardType = GData.GDeclaration.ECardType.ECTLink AndAlso Not String.IsNullOrEmpty(BadgeHisto.MilesOwner_CompanyCode.Value) AndAlso Not String.IsNullOrEmpty(BadgeHisto.MilesOwner_Code.Value) Then
                    LoadComboContract(BadgeHisto.MilesOwner_Code.Value)
                Else
                    LoadComboContract(BadgeHisto.ContractCode.Value)
                End If

                If .DeliveryDate.DateIsNull Then
                    mskDeliveryDate.Text = GU.NODATE
                Else
                    mskDeliveryDate.Text = .DeliveryDate.DateFormatString
                End If

                If Not bAllowUpdate Or mskEndDate.GEnabled Then
                    If Not .EndValidityDate.DateIsNull Then
                        mskEndDate.Text = .EndValidityDate.DateFormatString
                    Else
                        mskEndDate.Text = GU.NODATE
                    End If
                End If

                chkBoxFavourite.Checked = .Favourite.Value

            End If

            ' Turned on only after all combos are filled, so UpdateContext sees the final
            ' selections and later user changes reload the dependent combos.
            bRefreshCombo = True
            UpdateContext()
            Me.Cursor = Cursors.Default

        End With
    End Sub
    ''' <summary>
    ''' Creation offers only the sell card system, while edits list the company's card systems from
    ''' MakeCardSystemFilteredList with a type value of 2. If the source cannot be obtained, the
    ''' combo stays empty with nothing selected.
    ''' </summary>
    Private Sub LoadComboCardSystem(ByVal DefaultCS As GGCardSystem.GDeclaration.ECardSystem)

        Dim CardSys As GGCardSystem.GCardSystem = Nothing
        Dim Type As New GBasic.GBInteger

        Type.Value = 2

        Dim cmb As System.Windows.Forms.ComboBox = Me.cboCardSystem

        cmb.Items.Clear()
        cmb.SelectedIndex = -1

        If bCreate Then
            If Not GCS.GetCardSystemComponent(GGCardSystem.GDeclaration.ECardSystem.ECSSell, CardSys) Then Exit Sub
            ' CardSystems is replaced before items are added, because setting SelectedIndex in the
            ' loop raises cboCardSystem_SelectedIndexChanged, which indexes CardSystems by combo
            ' position.
            CardSystems = New GGCardSystem.GCollectionGCardSystem
            CardSystems.Add(CardSys)
        Else
            If Not GCS.MakeCardSystemFilteredList(GGC.CompanyCode, Nothing, Type, Nothing, CardSystems) Then Exit Sub
        End If

        For Each CardSys In CardSystems
            'UPGRADE_WARNING: Couldn't resolve default property of object cmb.ItemData(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
            Dim pos As Integer = cmb.Items.Add(New Microsoft.VisualBasic.Compatibility.VB6.ListBoxItem(CardSys.Label.Value, CInt(CardSys.Code)))
            If CardSys.Code = DefaultCS Then
                cmb.SelectedIndex = pos
            End If
        Next CardSys
        ' Only creation falls back to the first entry; an edit whose stored system is missing
        ' keeps no selection, which then fails validation.
        If cmb.SelectedIndex = -1 And cmb.Items.Count > 0 And bCreate Then
            cmb.SelectedIndex = 0
        End If


        cmb = Nothing


    End Sub
    ''' <summary>
    ''' Rebuilds the card types of the selected card system; nothing is listed when no system is
    ''' selected.
    ''' </summary>
    Private Sub LoadComboCardType(ByVal DefaultCT As GData.GDeclaration.ECardType)

        Dim comp As GBCard.GCardComponent
        Dim cardtype As GData.GDeclaration.ECardType
        Dim cardsystem As GGCardSystem.GDeclaration.ECardSystem

        Dim cmb As System.Windows.Forms.ComboBox = Me.cboCardType
        Dim pos As Integer

        cmb.Items.Clear()
        cmb.SelectedIndex = -1

        If cboCardSystem.SelectedIndex >= 0 Then

            'UPGRADE_WARNING: Couldn't resolve default property of object cboCardSystem.ItemData(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
            cardsystem = CType(Microsoft.VisualBasic.Compatibility.VB6.GetItemData(cboCardSystem, cboCardSystem.SelectedIndex), GGCardSystem.GDeclaration.ECardSystem)

            ' Position 0 is a blank entry with item data 0, meaning no card type; selecting it
            ' first also clears the contract list while the cascade is on.
            cmb.Items.Add(New Microsoft.VisualBasic.Compatibility.VB6.ListBoxItem("", 0))
            cmb.SelectedIndex = 0

            If GC.GetAllCardComponents(cardsystem, CardComponents) Then

                For Each comp In CardComponents
                    cardtype = comp.GetCardType
                    pos = cmb.Items.Add(comp.GetCardTypeName)
                    'UPGRADE_WARNING: Couldn't resolve default property of object cboCardType.ItemData(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                    Microsoft.VisualBasic.Compatibility.VB6.SetItemData(cboCardType, pos, cardtype)
                    ' Item data is set before the entry can be selected, since the selection
                    ' handler reads it at once.
                    If cardtype = DefaultCT Then
                        cmb.SelectedIndex = pos
                    End If
                Next comp
                If cmb.SelectedIndex < 0 And cmb.Items.Count > 0 And bCreate Then
                    cmb.SelectedIndex = 0
                End If

                cmb = Nothing

            End If
        End If

    End Sub
    ''' <summary>
    ''' Resets the contract combo and code field to normal 5-character contract mode and hides the
    ''' client button.
    ''' </summary>
    Private Sub ClearComboContract()

        Dim cmb As System.Windows.Forms.ComboBox = Me.cboContract

        cmb.Items.Clear()
        cmb.SelectedIndex = -1

        Me.mskContractCode.Text = ""

        Me.isMilesLinkedCard = False

        Me.mskContractCode.MaxLength = 5

        cmdClient.Visible = False

    End Sub
    ''' <summary>
    ''' Builds the contract choices for the selected card type and selects DefaultContract when it
    ''' appears. Link cards may show a single miles owner client instead, and every other case lists
    ''' the card type's ManagementModel rows. Shared state is reset first, so each call starts in
    ''' 5-character contract mode.
    ''' </summary>
    Private Sub LoadComboContract(ByVal DefaultContract As String)

        Dim Cashier As New GData.GCashier
        Dim bAllowMiles As Boolean = False

        If GD.FindCashier(GGC.CompanyCode, GGC.UserCode, Cashier) Then
            With Cashier
                ' Without this cashier right, a link card's contract list is limited to the
                ' default contract.
                bAllowMiles = .Allow("SCRMChangeMilesContract")
            End With
        End If

        Dim cmb As System.Windows.Forms.ComboBox = Me.cboContract
        Dim i As Integer

        cmb.Items.Clear()
        cmb.SelectedIndex = -1

        Me.isMilesLinkedCard = False

        Me.mskContractCode.MaxLength = 5
        cmdClient.Visible = False

        ' Index 0 is the blank card type, so no list is loaded until a real type is chosen.
        If cboCardType.SelectedIndex < 1 Then Exit Sub

        Dim bLoadContract As Boolean = True

        'UPGRADE_WARNING: Couldn't resolve default property of object cboCardType.ItemData(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
        Dim CardType As GData.GDeclaration.ECardType = CType(Microsoft.VisualBasic.Compatibility.VB6.GetItemData(cboCardType, cboCardType.SelectedIndex), GData.GDeclaration.ECardType)

        If CardType = GData.GDeclaration.ECardType.ECTLink Then

            ' A client that owns a mile card or has mile history uses its own mile card contract
            ' as the default, and the normal contract list is loaded.
            If (Me.clientHasOwnerMileCard OrElse Me.clientHasMileHisto) Then
                Dim contract_Code As String = Nothing
                Dim contractOwner_Code As String = Nothing

                If GGC.Client.GetOwnerMileCardContract(contractOwner_Code, contract_Code) Then
                    DefaultContract = contract_Code
                End If

            Else
                ' The client button appears only in select window mode, and only for clients
                ' without a linked mile card.
                cmdClient.Visible = (GGlobal.WindowMode = DallaBex.GDeclaration.ECallMode.ECMSelect AndAlso Not Me.clientHasLinkMileCard)

                Dim contractOwnerClient As DallaBex.GClient = New DallaBex.GClient

                ' DefaultContract is treated here as a client code: when editing it is the stored
                ' miles owner code, and after cmdClient it is the client chosen there.
                If Not GGC.FindClient(GGC.CompanyCode, New GBasic.GBString(DefaultContract), contractOwnerClient) Then
                    contractOwnerClient = Nothing

                End If

                ' When no owner is found that way, the owner of the mile card the client is
                ' already linked to is looked up.
                If contractOwnerClient Is Nothing AndAlso Me.clientHasLinkMileCard Then

                    Dim contractOwner_SurName As String = Nothing
                    Dim contractOwner_Name As String = Nothing
                    Dim contract_Code As String = Nothing
                    Dim contract_CompanyCode As String = Nothing

                    If GGC.Client.GetLinkedMileCardContract(contract_CompanyCode, contract_Code, contractOwner_Name, contractOwner_SurName) Then
                        ' Recherche du client proprietaire de la carte de miles liée à la carte à l'origine de ce cadeau 
                        contractOwnerClient = New DallaBex.GClient

                        If Not GGC.FindClient(New GBasic.GBString(contract_CompanyCode), New GBasic.GBString(contract_Code), contractOwnerClient) Then
                            ' Client propriétaire introuvable 
                            contractOwnerClient = Nothing
                        End If
                    End If
                End If

                ' The single entry pads the owner code to 9 characters, left aligned. For example,
                ' code "C1" with name N and surname S gives "C1" plus 7 spaces, then " N S", and
                ' the first 9 characters trimmed give back "C1".
                If contractOwnerClient IsNot Nothing Then
                    ' Carte de miles liée trouvée
                    bLoadContract = False

                    Me.isMilesLinkedCard = True

                    ' The longer limit lets the code field hold a 9-character owner client code.
                    Me.mskContractCode.MaxLength = 9
                    Dim clientLabel As String = contractOwnerClient.Name.Value

                    If Not String.IsNullOrEmpty(contractOwnerClient.SurName.Value) Then
                        clientLabel += " " + contractOwnerClient.SurName.Value
                    End If

                    Dim pos As Integer = cmb.Items.Add(Microsoft.VisualBasic.Compatibility.VB6.Format(contractOwnerClient.Code.Value, "!@@@@@@@@@") & " " & clientLabel)
                    cmb.SelectedIndex = pos
                End If
            End If
        End If

        If bLoadContract Then

            ' Codes are trimmed in SQL and again when read, so matching against DefaultContract
            ' ignores padding.
            Dim stSQL As String = "SELECT ltrim(rtrim(Code)) as CCode,Label"
            stSQL = stSQL & " FROM ManagementModel"
            stSQL = stSQL & " WHERE CompanyCode" & GGC.CompanyCode.VBtoSQLEgal
            stSQL = stSQL & " AND CardType=" & CardType
            If CardType = GData.GDeclaration.ECardType.ECTLink AndAlso Not bAllowMiles Then
                stSQL = stSQL & " AND Code" & New GBasic.GBString(DefaultContract).VBtoSQLEgal()
            End If
            stSQL = stSQL & " ORDER BY Code"

            ' The blank entry at position 0 shifts the card type combo by one, so selected index k
            ' matches item k of CardComponents, the same one-based indexing used for CardSystems.
            Dim comp As GBCard.GCardComponent = CardComponents.Item(cboCardType.SelectedIndex + 1 - 1)
            Dim rs As GBasic.GMDBResultSet = Nothing

            ' If the query fails the combo stays empty, and the method exits before any selection
            ' fallback.
            If Not comp.ExecuteQueryWithResult(stSQL, rs, i) Then Exit Sub
            While Not rs.EOF
                'UPGRADE_WARNING: Couldn't resolve default property of object rs.rdoColumns().Value. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                Dim Code As String = Trim(CStr(rs.rdoColumns("CCode").Value))
                'UPGRADE_WARNING: Couldn't resolve default property of object rs.rdoColumns().Value. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                Dim Label As String = Trim(CStr(rs.rdoColumns("Label").Value))
                ' Codes are padded to 5 characters, left aligned: "AB" becomes "AB" plus 3 spaces,
                ' then " " and the label, so the first 5 characters trimmed give "AB" back to the
                ' contract handlers.
                Dim pos As Integer = cmb.Items.Add(Microsoft.VisualBasic.Compatibility.VB6.Format(Code, "!@@@@@") & " " & Label)
                If Code = DefaultContract Then
                    cmb.SelectedIndex = pos
                End If
                rs.MoveNext()
            End While
            rs.Close()
            ' Falls back to the first contract only when creating or when loyalty updates are
            ' allowed; otherwise an unmatched stored contract leaves nothing selected.
            If cmb.SelectedIndex < 0 And cmb.Items.Count > 0 And (bCreate Or GGC.AllowUpdLoyalty) Then
                cmb.SelectedIndex = 0
            End If
        End If
        cmb = Nothing
    End Sub
    ''' <summary>
    ''' Applies the system's default end validity and, while cascading, reloads the card types with
    ''' the system's default type before revalidating.
    ''' </summary>
    Private Sub cboCardSystem_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cboCardSystem.SelectedIndexChanged

        Dim cardSys As GGCardSystem.GCardSystem

        If cboCardSystem.SelectedIndex < 0 Then Exit Sub

        ' Combo index k maps to CardSystems item k + 1.
        cardSys = CardSystems.Item(cboCardSystem.SelectedIndex + 1)
        With cardSys

            SetEndValidityDate(True, .DefaultEndValidity)

            If bRefreshCombo Then LoadComboCardType(.DefaultCardType)

        End With

        UpdateContext()

    End Sub
    Private Sub cboCardType_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cboCardType.SelectedIndexChanged

        Dim cardtype As GData.GDeclaration.ECardType
        Dim ACode As New GBasic.GBString
        Dim ALabel As New GBasic.GBString
        Dim cardSys As GGCardSystem.GCardSystem

        If cboCardType.SelectedIndex < 0 Then Exit Sub

        'UPGRADE_WARNING: Couldn't resolve default property of object cboCardType.ItemData(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
        cardtype = CType(Microsoft.VisualBasic.Compatibility.VB6.GetItemData(cboCardType, cboCardType.SelectedIndex), GData.GDeclaration.ECardType)
        cardSys = CardSystems.Item(cboCardSystem.SelectedIndex + 1)
        ' For a real type, FindCardTypeInfos supplies the default contract code used to preselect
        ' the reloaded list; the blank type restores the system's default end date and empties the
        ' contract list.
        If cardtype <> 0 Then

            cardSys.FindCardTypeInfos(cardtype, ACode, ALabel)
            If bRefreshCombo Then LoadComboContract(ACode.Value)

        Else
            SetEndValidityDate(True, cardSys.DefaultEndValidity)
            If bRefreshCombo Then ClearComboContract()
        End If
        UpdateContext()

    End Sub
    Private Sub cboContract_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cboContract.SelectedIndexChanged

        If cboContract.SelectedIndex < 0 Then Exit Sub

		'UPGRADE_WARNING: Couldn't resolve default property of object cboCardType.ItemData(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
		Dim cardtype As GData.GDeclaration.ECardType = CType(Microsoft.VisualBasic.Compatibility.VB6.GetItemData(cboCardType, cboCardType.SelectedIndex), GData.GDeclaration.ECardType)
		Dim cardSys As GGCardSystem.GCardSystem = CardSystems.Item(cboCardSystem.SelectedIndex + 1)

        ' Miles owner entries carry a 9-character code prefix, and contract entries a 5-character
        ' one.
        Dim length As Integer = IIf(Me.isMilesLinkedCard, 9, 5)

        Dim cardInfo As New GBasic.GBString(Trim(Strings.Left(Microsoft.VisualBasic.Compatibility.VB6.GetItemString(cboContract, cboContract.SelectedIndex), length)))
        Dim Model As GBCard.GLoyaltyManagementModel = Nothing

		' When a management model is found for the code, it sets the end validity date and whether
		' that field stays editable; otherwise the end date is left as it is.
		If GC.FindManagementModel(GGC.CompanyCode.Value, cardtype, cardInfo.Value, Model) Then

			Dim sdate As New GBasic.GBDate
            Dim date2 As Date
            Dim bEnabled As Boolean

            If Model.GetEndValidityDate(date2, bEnabled) Then
                sdate.Value = date2
                SetEndValidityDate(bEnabled, sdate)
            End If

		End If

		' Copying the code into the text field keeps the typed and the selected code in step.
		mskContractCode.Text = cardInfo.Value
		Modify = True

		UpdateContext()

	End Sub
	''' <summary>
	''' Does nothing without date rights. The field is overwritten with Value unless Value is null
	''' or the field already holds a date and stays editable: a typed date survives while bEnabled
	''' is True, but is replaced by the default when bEnabled is False.
	''' </summary>
	Private Sub SetEndValidityDate(ByVal bEnabled As Boolean, ByVal Value As GBasic.GBDate)

        If bAllowUpdate Then
            mskEndDate.GEnabled = bEnabled
            cmdCalendarEndDate.Enabled = bEnabled
            If Not Value.DateIsNull And Not (IsDate(mskEndDate.Text) And bEnabled) Then mskEndDate.Text = Value.DateFormatString
        End If

    End Sub
    ''' <summary>
    ''' Matches the typed code against the trimmed 5- or 9-character prefix of each entry and
    ''' selects the first match; with no match the selection is cleared, so UpdateContext flags the
    ''' contract as missing whenever a card type is set.
    ''' </summary>
    Private Sub mskContractCode_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mskContractCode.Change
        Dim i As Short
        Dim length As Integer = IIf(Me.isMilesLinkedCard, 9, 5)

        For i = 0 To cboContract.Items.Count - 1

            If Trim(Strings.Left(Microsoft.VisualBasic.Compatibility.VB6.GetItemString(cboContract, i), length)) = Trim(mskContractCode.Text) Then
                cboContract.SelectedIndex = i
                Modify = True
                UpdateContext()
                Exit Sub
            End If

        Next i


        cboContract.SelectedIndex = -1
        UpdateContext()

    End Sub
    ''' <summary>
    ''' Date edits revalidate at once, so the buttons follow each keystroke.
    ''' </summary>
    Private Sub mskDeliveryDate_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mskDeliveryDate.Change
        Modify = True
        UpdateContext()
    End Sub
    Private Sub mskEndDate_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mskEndDate.Change
        Modify = True
        UpdateContext()
    End Sub
    ''' <summary>
    ''' Returns all four codes empty unless a contract entry is selected and the code field holds
    ''' non-blank text, so callers always get a defined value.
    ''' </summary>
    Private Sub GetContractDataFromSelectedContractInDesign(ByRef ownerMiles_CompanyCode As String, ByRef ownerMiles_Code As String, ByRef contract_CompanyCode As String, ByRef contract_Code As String)

        ownerMiles_CompanyCode = String.Empty
        ownerMiles_Code = String.Empty
        contract_CompanyCode = String.Empty
        contract_Code = String.Empty

        If cboContract.SelectedIndex >= 0 AndAlso Not String.IsNullOrEmpty(Trim(mskContractCode.Text)) Then

            If Me.isMilesLinkedCard Then

                ' In linked mode the owner is a client of the current company, and its mile card
                ' contract supplies the contract codes, which stay empty when none is found.
                Dim ownerMiles_Code_As_Input_From_Design As String = Trim(Strings.Left(Microsoft.VisualBasic.Compatibility.VB6.GetItemString(cboContract, cboContract.SelectedIndex), 9))

                ownerMiles_CompanyCode = GGC.CompanyCode.Value
                ownerMiles_Code = ownerMiles_Code_As_Input_From_Design

                Dim client As DallaBex.GClient = New DallaBex.GClient()

                client.CompanyCode.Value = GGC.CompanyCode.Value
                client.Code.Value = ownerMiles_Code_As_Input_From_Design

                Dim contract_Code_Tmp As String = Nothing
                Dim contract_CompanyCode_Tmp As String = Nothing

                If client.GetOwnerMileCardContract(contract_CompanyCode_Tmp, contract_Code_Tmp) Then
                    contract_CompanyCode = contract_CompanyCode_Tmp
                    contract_Code = contract_Code_Tmp
                End If
            Else
                ' Mode Carte de Miles Propriétaire
                Dim contract_Code_As_Input_From_Design As String = Trim(Strings.Left(Microsoft.VisualBasic.Compatibility.VB6.GetItemString(cboContract, cboContract.SelectedIndex), 5))

                ownerMiles_CompanyCode = ""
                ownerMiles_Code = ""
                contract_CompanyCode = GGC.CompanyCode.Value
                contract_Code = contract_Code_As_Input_From_Design

            End If
        End If
    End Sub

    ''' <summary>
    ''' Opens the client window in creation mode, then uses any client code it returns as the new
    ''' default for the contract list.
    ''' </summary>
    Private Sub cmdClient_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClient.Click

        Me.Cursor = Cursors.WaitCursor

        ' ----- Modification de la page en cours -----
        GGC.DelPrintClient = True

        ' The window mode is saved and restored around the client window, so the mode test in
        ' LoadComboContract sees the caller's value.
        Dim old_Mode As DallaBex.GDeclaration.ECallMode = GGlobal.WindowMode

        Dim lastClientCode As String = Nothing
        GGlobal.GWGCI.ShowClient(GGlobal.GWGCI.FuncDisplayStatus, GGC.CompanyCode, GGC.AllowUpd, GGC.AllowUpdLoyalty, GGC.AllowBlock, GGC.AllowDelete, GGC.AllowClone, GGC.AllowCreate, New GBasic.GBString, DallaBex.GDeclaration.ECallMode.ECMCreation, Nothing, "", True, 0, lastClientCode)
        GGlobal.WindowMode = old_Mode

        ' Rebuilds GGC.Client from the badge's company and client codes, so the contract lookups
        ' below refer to the badge's client.
        GGC.Client = New DallaBex.GClient()

        GGC.FindClient(Me.BadgeHisto.CompanyCode, Me.BadgeHisto.Client_Code, GGC.Client)

        ' In the link path, LoadComboContract looks up the returned code as the miles owner
        ' client.
        If Not String.IsNullOrEmpty(lastClientCode) Then
            LoadComboContract(lastClientCode)
        End If

        Me.Cursor = Cursors.Default

    End Sub

End Class
