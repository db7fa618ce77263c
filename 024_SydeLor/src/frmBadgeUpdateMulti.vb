' Collects the settings for a batch of badges (card system, card type, contract, ticket, client
' name, quantity, delivery and end dates) and returns them through an output collection shared
' with the caller. The caller runs Init first, then shows the form. On load, filling the card
' system combo sets off a chain of selection events: card type, then contract, then management
' model, price group and ticket list. Every edit reruns UpdateContext, which enables OK only while
' all fields validate; the formLoaded flag mutes it during loading. OK writes the outputs and
' closes, while any other close leaves Action at its cancel value.
Imports GGCardSystem
Imports GBCard
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
''' <summary>
''' Init must be called before the form loads, because LoadGcmbTicket reads CashDeskModel and
''' cmdOK_Click writes into OutList.
''' </summary>
Friend Class frmBadgeUpdateMulti
	Inherits System.Windows.Forms.Form
	
	' Ces objets sont utilisés pour le composant carte
	Private CardSystems As Collection
	
	''' <summary>
	''' Filled by LoadComboCardType. cboCardType row k (after the blank row 0) is looked up here as
	''' Item(k) by LoadComboContract, so rows and items must be added in the same order.
	''' </summary>
	Private CardComponents As GCollectionCardComponent
	
	''' <summary>
	''' Set when a contract is selected and reset when the contract selection or card type is
	''' cleared.
	''' </summary>
	Private ManagementModel As GLoyaltyManagementModel
	
	''' <summary>
	''' Nothing disables the ticket combo and blanks its value in UpdateContext, which makes the
	''' ticket check fail and keeps OK disabled.
	''' </summary>
	Private PriceGroup As GData.GPriceGroup
	
	''' <summary>
	''' Taken from Init and used only to filter the ticket query in LoadGcmbTicket.
	''' </summary>
	Private CashDeskModel As GData.GCashDeskModel

	' Outil de mise en correspondance (traduction, dénormalisation)
	Private OutList As Collection
	''' <summary>
	''' While False, UpdateContext returns at once, so the cascade of combo events fired during
	''' loading does not validate a half-built form.
	''' </summary>
	Private formLoaded As Boolean
	Private Modify As Boolean
	''' <summary>
	''' Quantity threshold. A quantity strictly above it asks for confirmation in cmdOK_Click.
	''' </summary>
	Private WarningQuantity As Short
	
	
	''' <summary>
	''' pOut receives the same collection object as OutList, so values written in cmdOK_Click reach
	''' the caller after the form closes. The keys added here are the ones cmdOK_Click reads back.
	''' </summary>
	Public Sub Init(ByVal InList As Collection, ByRef pOut As Collection)
		
		Dim ClientName As GBasic.GBString
		Dim TicketQuantity As GBasic.GBLong
		Dim Action As GBasic.GBString
		Dim BadgeHisto As DallaBex.GBadgeHisto
		Dim TicketCode As GBasic.GBString
		
		' Recopie des données d'entrée
		UpgradeSupport.DallaBexGGCGlobal_definst.GGC.CompanyCode.Value = CType(InList.Item("CompanyCode"), GBasic.GBString).Value
		WarningQuantity = CShort(InList.Item("WarningQuantity"))
		CashDeskModel = CType(InList.Item("CashDeskModel"), GData.GCashDeskModel)
		
		
		' Création des données de sortie
		OutList = New Collection
		pOut = OutList
		ClientName = New GBasic.GBString
		Action = New GBasic.GBString
		TicketQuantity = New GBasic.GBLong
		TicketCode = New GBasic.GBString
		BadgeHisto = New DallaBex.GBadgeHisto
		
		' Preset to the cancel value so that closing by any route other than OK reports a cancel.
		Action.Value = "cmdCancel_Click"
		OutList.Add(BadgeHisto, "BadgeHisto")
		OutList.Add(ClientName, "ClientName")
		OutList.Add(TicketQuantity, "TicketQuantity")
		OutList.Add(TicketCode, "TicketCode")
		OutList.Add(Action, "Action")
		
	End Sub
	
	''' <summary>
	''' Each caption is message group 33 indexed by an ELabel member, so the enum order selects the
	''' text.
	''' </summary>
	Private Sub LoadMessage()
		
		' Titre de l'écran
		Me.Text = GGlobal.MMessage.FindMessage(33, ELabel.ETitleCreate)
		
		' libellé des controles
		Me.lblDelivery.Text = GGlobal.MMessage.FindMessage(33, ELabel.ElblDelivery) & " :"
		Me.lblEndDate.Text = GGlobal.MMessage.FindMessage(33, ELabel.ElblEndDate) & " :"
		Me.lblCardSystem.Text = GGlobal.MMessage.FindMessage(33, ELabel.ElblCardSystem) & " :"
		Me.lblCardType.Text = GGlobal.MMessage.FindMessage(33, ELabel.ElblCardType) & " :"
		Me.lblContract.Text = GGlobal.MMessage.FindMessage(33, ELabel.ElblContract) & " :"
		Me.lblTicket.Text = GGlobal.MMessage.FindMessage(33, ELabel.ElblTicket) & " :"
		Me.lblClientName.Text = GGlobal.MMessage.FindMessage(33, ELabel.ElblClientName) & " :"
		Me.lblQuantity.Text = GGlobal.MMessage.FindMessage(33, ELabel.ElblQuantity) & " :"
		
		' Affichage des messages standard
		Me.cmdOK.Text = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGGUIDMOK)
		Me.cmdCancel.Text = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.GCancel)
		
	End Sub
	
	''' <summary>
	''' Both calendar buttons limit the pick to the configured start and end dates and leave the
	''' field unchanged when the dialog is cancelled.
	''' </summary>
	Private Sub cmdCalendarDelivery_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCalendarDelivery.Click
		
		Dim SelDate As GBasic.GBDate
		Dim Cancel As GBasic.GBBoolean
		
		SelDate = New GBasic.GBDate
		Cancel = New GBasic.GBBoolean
		
		UpgradeSupport.GUIGUIGlobal_definst.GU.ShowDay(UpgradeSupport.GDataGDGlobal_definst.GD.GDConfig.StartDate, UpgradeSupport.GDataGDGlobal_definst.GD.GDConfig.EndDate, SelDate, Cancel)
		If Not Cancel.Value Then
			mskDeliveryDate.Text = SelDate.DateFormatString
		End If
		
	End Sub
	
	Private Sub cmdCalendarEndDate_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCalendarEndDate.Click
		
		Dim SelDate As GBasic.GBDate
		Dim Cancel As GBasic.GBBoolean
		
		SelDate = New GBasic.GBDate
		Cancel = New GBasic.GBBoolean
		UpgradeSupport.GUIGUIGlobal_definst.GU.ShowDay(UpgradeSupport.GDataGDGlobal_definst.GD.GDConfig.StartDate, UpgradeSupport.GDataGDGlobal_definst.GD.GDConfig.EndDate, SelDate, Cancel)
		If Not Cancel.Value Then
			mskEndDate.Text = SelDate.DateFormatString
		End If
		
	End Sub
	
	Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
		Me.Close()
	End Sub
	
	''' <summary>
	''' OK is enabled only after UpdateContext has checked the quantity as an integer above zero, so
	''' the CInt conversions here rely on that check.
	''' </summary>
	Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
		Dim rep As MsgBoxResult
		
		rep = MsgBoxResult.Yes
		
		'1) Controles globaux
		If CInt(Me.GTicketQuantity.Text) > Me.WarningQuantity Then
			' Example: with WarningQuantity 50, a quantity of 60 shows this prompt. Answering No
			' skips the block below and keeps the form open, with no output written.
			rep = MsgBox(GGlobal.MMessage.FindMessage(33, ELabel.EWarningQuantity), MsgBoxStyle.YesNo + MsgBoxStyle.Question, GGlobal.MMessage.FindMessage(33, ELabel.EWarningQuantityTitle))
		End If
		
		If rep = MsgBoxResult.Yes Then
			OutList.Item("TicketCode").Value = Me.GcmbTicket.BoundText
			OutList.Item("ClientName").Value = Me.mskClientName.Text
			OutList.Item("TicketQuantity").Value = CInt(Me.GTicketQuantity.Text)
			OutList.Item("Action").Value = "cmdOK_Click"
			With CType(OutList.Item("BadgeHisto"), DallaBex.GBadgeHisto)
				.Valid.Value = True
				.CompanyCode.Value = UpgradeSupport.DallaBexGGCGlobal_definst.GGC.CompanyCode.Value
				.CreationDate.Value = Now
				' The combo ItemData holds the enum codes stored by the load routines, so the
				' selected row gives the code directly.
				.CardSystemCode = VB6.GetItemData(cboCardSystem, cboCardSystem.SelectedIndex)
				.CardType = VB6.GetItemData(cboCardType, cboCardType.SelectedIndex)
				If .CardType <> GData.GDeclaration.ECardType.ECardNoType Then
					' Contract rows begin with the code padded to five characters, so the first
					' five characters, trimmed, give the code back.
					.ContractCode.Value = Trim(Strings.Left(VB6.GetItemString(Me.cboContract, Me.cboContract.SelectedIndex), 5))
				Else
					.ContractCode.Value = ""
				End If
				' NODATE or an empty field is stored as a null date rather than converted, since
				' CDate would fail on them.
				If (mskDeliveryDate.Text = UpgradeSupport.GUIGUIGlobal_definst.GU.NODATE) Or (mskDeliveryDate.Text = "") Then
					.DeliveryDate.SetDateTimeNull()
				Else
					.DeliveryDate.Value = CDate(mskDeliveryDate.Text)
				End If
				If (mskEndDate.Text = UpgradeSupport.GUIGUIGlobal_definst.GU.NODATE) Or (mskEndDate.Text = "") Then
					.EndValidityDate.SetDateTimeNull()
				Else
					.EndValidityDate.Value = CDate(mskEndDate.Text)
				End If
			End With
			
			Me.Close()
		End If
	End Sub
	
	''' <summary>
	''' Recomputes which controls are usable and whether OK may be enabled, from the current state
	''' of every field. Each input handler calls it after a change.
	''' </summary>
	Private Sub UpdateContext()
		Dim Valid As Boolean
		Dim CSCode As GGCardSystem.GDeclaration.ECardSystem
		Dim CTCode As GData.GDeclaration.ECardType
		
		Dim EndDateRequired As Boolean
		Dim CSComponent As GCardSystem
		
		Dim MaxDate As GBasic.GBDate
		
		CSComponent = Nothing
		MaxDate = New GBasic.GBDate
		
		If Not formLoaded Then Exit Sub
		
		' Définition du type de carte et contrat
		If cboCardSystem.SelectedIndex >= 0 Then
			CSCode = VB6.GetItemData(Me.cboCardSystem, Me.cboCardSystem.SelectedIndex)
			If UpgradeSupport.GGCardSystemGCSGlobal_definst.GGCS.GetCardSystemComponent(CSCode, CSComponent) Then
				Dim writeClientId As Boolean = CSComponent.WriteClientId.Value
			End If
			' An end date is mandatory only for this card system. Otherwise NODATE is accepted at
			' the end date check below.
			EndDateRequired = (CSCode = GGCardSystem.GDeclaration.ECardSystem.ECSIntegraTM)
		End If
		
		' Définition du type de carte et contrat
		If cboCardType.SelectedIndex >= 0 Then
			CTCode = VB6.GetItemData(Me.cboCardType, Me.cboCardType.SelectedIndex)
		End If
		
		
		' Gestion des groupes de tickets associés au modèle de gestion
		If PriceGroup Is Nothing Then Me.GcmbTicket.GEnabled = False Else Me.GcmbTicket.GEnabled = True
		' formLoaded is dropped while blanking the ticket combo so that the Change event this
		' raises does not re-enter UpdateContext.
		If PriceGroup Is Nothing Then
			formLoaded = False
			Me.GcmbTicket.BoundText = ""
			formLoaded = True
		End If
		
		
		' Teste de contient du context
		With UpgradeSupport.GUIGUIGlobal_definst.GU
			Valid = True
			' The checks are chained with And, not AndAlso, so IsFieldValid is called for every
			' field even after one fails.
			Valid = Valid And .IsFieldValid(cboCardSystem.SelectedIndex >= 0, Me.lblCardSystem)
			
			Valid = Valid And .IsFieldValid(Trim(Me.mskClientName.Text) <> "", Me.lblClientName)
			Valid = Valid And .IsFieldValid(Trim(Me.GcmbTicket.BoundText <> "") = True, Me.lblTicket)
			
			' AndAlso here keeps CInt from running on text that is not a valid integer.
			Valid = Valid And .IsFieldValid(.IsIntegerFieldValid(Me.GTicketQuantity.Text) _
																AndAlso CInt(Me.GTicketQuantity.Text) > 0, Me.lblQuantity)
			Valid = Valid And .IsFieldValid(cboCardType.SelectedIndex >= 0, Me.lblCardType)
			' The blank card type row needs no contract. Any other type needs a selected contract
			' row.
			Valid = Valid And .IsFieldValid(CTCode = GData.GDeclaration.ECardType.ECardNoType Or cboContract.SelectedIndex >= 0, Me.lblContract)
			
			Valid = Valid And .IsFieldValid(.IsDateFieldValid(Me.mskDeliveryDate.Text) Or _
																				Me.mskDeliveryDate.Text = .NODATE, Me.lblDelivery)
			' Not binds tighter than And and And tighter than Or, so this reads: a valid date, or
			' (not required and NODATE).
			Valid = Valid And .IsFieldValid(.IsDateFieldValid(Me.mskEndDate.Text) Or _
																				Not EndDateRequired And Me.mskEndDate.Text = .NODATE, Me.lblEndDate)
			
		End With
		Me.cmdOK.Enabled = Valid
		
	End Sub
	
	''' <summary>
	''' Loading order matters: messages, default delivery date, card systems (whose selection
	''' cascades into the other combos), then formLoaded, then one final validation pass.
	''' </summary>
	Private Sub frmBadgeUpdateMulti_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		Dim DeliveryDate As GBasic.GBDate
		
		DeliveryDate = New GBasic.GBDate
		
		Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
		formLoaded = False
		
		' Recherche de l'IHM
		LoadMessage()
		' la date de livraison par defaut est la date système
		Me.mskDeliveryDate.Text = DeliveryDate.DateFormatString
		LoadComboCardSystem()
		' The card system combo is shown but locked, so the selection made while loading is the
		' only one possible.
		cboCardSystem.Enabled = False
		formLoaded = True
		Me.Cursor = System.Windows.Forms.Cursors.Default
		' Mise à jour du context
		UpdateContext()
	End Sub
	
	''' <summary>
	''' Only the ECSIntegraTM component is read. If it cannot be found, the combo stays empty and
	''' CardSystems is not created.
	''' </summary>
	Private Sub LoadComboCardSystem()
		
		Dim ExcludedCardSystemCode As GGCardSystem.GDeclaration.ECardSystem
		
		Dim CardSystemCode As GBasic.GBInteger
		Dim CardSystem As GGCardSystem.GCardSystem
		
		Const NoExclude As String = ""
		
		' Exclusion du système de carte par défaut
		If UpgradeSupport.DallaBexGGCGlobal_definst.GGC.CConfig.CardSystemCode.Value = NoExclude Then
			ExcludedCardSystemCode = GGCardSystem.GDeclaration.ECardSystem.GCardSystemNoSpecifed
		Else
			' Despite the variable name, this code is the one selected in the combo, not the one
			' left out.
			ExcludedCardSystemCode = CShort(UpgradeSupport.DallaBexGGCGlobal_definst.GGC.CConfig.CardSystemCode.Value)
		End If
		
		' Création des données de sortie
		CardSystem = Nothing
		CardSystemCode = New GBasic.GBInteger
		
		' Initialisation de la variable de travail pour forcer la lecture
		' du system de carte automatique
		CardSystemCode.Value = 2
		With Me.cboCardSystem
			' Mise à jour de l'affichage
			.Items.Clear()
			.SelectedIndex = -1
			
			' Lecture des composant système
			If UpgradeSupport.GGCardSystemGCSGlobal_definst.GGCS.GetCardSystemComponent(GGCardSystem.GDeclaration.ECardSystem.ECSIntegraTM, CardSystem) Then
				' Recopie des composants système dans une collection
				CardSystems = New Collection
				' CardSystems is filled before any row is added, because setting SelectedIndex
				' below fires cboCardSystem_SelectedIndexChanged, which reads CardSystems.
				CardSystems.Add(CardSystem)
				' Ajout des cardSystem dans le ComboBox
				For Each CardSystem In CardSystems
					Dim ind_LbiCardSystem As Integer = .Items.Add(New Microsoft.VisualBasic.Compatibility.VB6.ListBoxItem(CardSystem.Label.Value, CardSystem.Code))
					If CardSystem.Code = ExcludedCardSystemCode Then
						.SelectedIndex = ind_LbiCardSystem
					End If
				Next
				' Falls back to the first row when no row matches the configured code.
				If .SelectedIndex = -1 And .Items.Count > 0 Then .SelectedIndex = 0
			End If
		End With
		
	End Sub
	
	''' <summary>
	''' The blank first row, carrying ECardNoType, is selected first. A component whose type equals
	''' DefaultCT then replaces that selection.
	''' </summary>
	Private Sub LoadComboCardType(ByVal DefaultCT As GData.GDeclaration.ECardType)
		Dim CSCode As GGCardSystem.GDeclaration.ECardSystem
		Dim CTCode As GData.GDeclaration.ECardType
		
		Const Nofirst As String = ""
		
		With Me.cboCardType
			' Mise à jour de l'affichage
			.Items.Clear()
			.SelectedIndex = -1
			' Chargement de la combo type de carte
			If Me.cboCardSystem.SelectedIndex >= 0 Then
				' Lecture de l'identificateur du système de carte et de la config du composant
				' Recherche de l'identifiant système associé
				CSCode = VB6.GetItemData(Me.cboCardSystem, Me.cboCardSystem.SelectedIndex)
				.Items.Add(New Microsoft.VisualBasic.Compatibility.VB6.ListBoxItem(Nofirst, GData.GDeclaration.ECardType.ECardNoType))
				' Mise à jour de l'affichage
				.SelectedIndex = 0
				' Lecture des composants de type de carte du même système
				If UpgradeSupport.GCardGCGlobal_definst.GC.GetAllCardComponents(CSCode, CardComponents) Then
					For Each CardComponent As GBCard.GCardComponent In CardComponents
						CTCode = CardComponent.GetCardType()
						Dim ind_lbiCardComponent As Integer = .Items.Add(CardComponent.GetCardTypeName())
						' ItemData holds the card type code so that other handlers can read it
						' back from the selected row.
						VB6.SetItemData(Me.cboCardType, ind_lbiCardComponent, CTCode)
						If CTCode = DefaultCT Then
							' Traitement de l'apparition de carte
							.SelectedIndex = ind_lbiCardComponent
						End If
					Next
					If .SelectedIndex < 0 And .Items.Count > 0 Then .SelectedIndex = 0
				End If
			End If
		End With
	End Sub
	
	''' <summary>
	''' Clears the contract combo and code and drops the management model and price group, so the
	''' ticket combo is disabled at the next UpdateContext.
	''' </summary>
	Private Sub ClearComboContract()
		' Mise à jour de l'affichage
		With Me.cboContract
			.Items.Clear()
			.SelectedIndex = -1
		End With
		Me.mskContractCode.Text = ""
		
		ManagementModel = Nothing
		PriceGroup = Nothing
		
	End Sub
	
	''' <summary>
	''' Row 0 of cboCardType is the blank no-type row, so contracts are loaded only from index 1 up.
	''' The query runs through the card component that matches the selected row.
	''' </summary>
	Private Sub LoadComboContract(ByVal DefaultContract As String)
		Dim RowCount As Integer
		Dim sSql As String
		Dim oRs As GBasic.GMDBResultSet
		Dim LContractCode As String
		Dim LContractLabel As String
		Dim CardType As GData.GDeclaration.ECardType
		
		oRs = Nothing
		
		With Me.cboContract
			' Mise à jour de l'affichage
			.Items.Clear()
			.SelectedIndex = -1
			
			If Me.cboCardType.SelectedIndex >= 1 Then
				'Lecture du type de carte selectionné
				
				CardType = VB6.GetItemData(cboCardType, cboCardType.SelectedIndex)
				' Formation de la requete
				sSql = "SELECT ltrim(rtrim(Code)) as CCode,Label"
				sSql = sSql & " FROM ManagementModel"
				sSql = sSql & " WHERE CompanyCode" & UpgradeSupport.DallaBexGGCGlobal_definst.GGC.CompanyCode.VBtoSQLEgal
				sSql = sSql & " AND CardType=" & CardType
				sSql = sSql & " ORDER BY Code"
				' lancement de la requete
				If CardComponents.Item(Me.cboCardType.SelectedIndex + 1 - 1).ExecuteQueryWithResult(sSql, oRs, RowCount) Then
					' Lecture par ligne et alimentation de la combo
					Do While Not oRs.EOF
						LContractCode = Trim(oRs.rdoColumns("CCode").Value)
						LContractLabel = Trim(oRs.rdoColumns("Label").Value)
						' The row text is the code in a five-character field, then a space and the
						' label. Example: code "AB", label "Gold" gives "AB    Gold", and Left 5
						' plus Trim gives "AB" back.
						Dim ind_lbiContract As Integer = .Items.Add(VB6.Format(LContractCode, "!@@@@@") & " " & LContractLabel)
						' The row matching the default contract is selected, which fires
						' cboContract_SelectedIndexChanged. Without a match, the first row is
						' selected instead.
						If LContractCode = DefaultContract Then
							' Traitement de l'apparition de carte
							.SelectedIndex = ind_lbiContract
						End If
						oRs.MoveNext()
					Loop 
					oRs.Close()
					If .SelectedIndex < 0 And .Items.Count > 0 Then .SelectedIndex = 0
				End If
			End If
		End With
		
	End Sub
	
	''' <summary>
	''' CardSystems is a 1-based Collection in the same order as the combo rows, hence SelectedIndex
	''' + 1.
	''' </summary>
	Private Sub cboCardSystem_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cboCardSystem.SelectedIndexChanged
		Dim CardSystem As GGCardSystem.GCardSystem
		If Me.cboCardSystem.SelectedIndex >= 0 Then
			CardSystem = CardSystems.Item(cboCardSystem.SelectedIndex + 1)
			' Enables the end date and fills it with the card system default, then reloads the
			' card types with that system's default type, which cascades down to the contract.
			SetEndValidityDate(True, CardSystem.DefaultEndValidity)
			
			LoadComboCardType(CardSystem.DefaultCardType)
			
			UpdateContext()
		End If
	End Sub
	
	''' <summary>
	''' A real card type loads the contracts with that type's default contract preselected. The
	''' blank type restores the card system end date default and clears the contract along with its
	''' model and price group.
	''' </summary>
	Private Sub cboCardType_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cboCardType.SelectedIndexChanged
		Dim DefaultContractCode As New GBasic.GBString
		Dim DefaultContractLabel As New GBasic.GBString
		Dim CardType As GData.GDeclaration.ECardType
		Dim CardSystem As GGCardSystem.GCardSystem
		
		If Me.cboCardType.SelectedIndex >= 0 Then
			CardType = VB6.GetItemData(cboCardType, cboCardType.SelectedIndex)
			CardSystem = CardSystems.Item(cboCardSystem.SelectedIndex + 1)
			' Dans le cas ou la gestion de fidelise est désactivée
			If CardType <> GData.GDeclaration.ECardType.ECardNoType Then
				' Récupération des valeurs par défaut
				CardSystem.FindCardTypeInfos(CardType, DefaultContractCode, DefaultContractLabel)
				LoadComboContract(DefaultContractCode.Value)
			Else
				' Met la date de l'avoir par defaut à la valeur par defaut
				SetEndValidityDate(True, CardSystem.DefaultEndValidity)
				ClearComboContract()
			End If
			' Recherche du contrat associé
			UpdateContext()
		End If
	End Sub
	
	''' <summary>
	''' Resolves the selected contract to its management model, end validity date and price group,
	''' then loads the tickets that belong to that price group.
	''' </summary>
	Private Sub cboContract_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cboContract.SelectedIndexChanged
		Dim ContractCode As New GBasic.GBString
		Dim CardType As GData.GDeclaration.ECardType
		Dim CardSystem As GGCardSystem.GCardSystem
		Dim EndValidityDate As New GBasic.GBDate
		Dim EndDate As Date
		Dim EndDateIsNull As Boolean
		' No contract row selected means no model or price group, which disables the ticket combo.
		If Me.cboContract.SelectedIndex < 0 Then
			ManagementModel = Nothing
			PriceGroup = Nothing
		Else
			CardType = VB6.GetItemData(cboCardType, cboCardType.SelectedIndex)
			CardSystem = CardSystems.Item(cboCardSystem.SelectedIndex + 1)
			' Recherche du contrat associé
			ContractCode.Value = Trim(Strings.Left(VB6.GetItemString(Me.cboContract, Me.cboContract.SelectedIndex), 5))
			
			' Recherche du model de gestion et des tickets associés: uniquement si c'est un des nouveau contrat
			PriceGroup = Nothing
			If UpgradeSupport.GCardGCGlobal_definst.GC.FindManagementModel(UpgradeSupport.DallaBexGGCGlobal_definst.GGC.CompanyCode.Value, CardType, ContractCode.Value, ManagementModel) Then
				' Get the Date min of end validity date
				If ManagementModel.GetEndValidityDate(EndDate, EndDateIsNull) Then
					EndValidityDate.Value = EndDate
					' The end date field stays editable only when the model gives no end date.
					' Otherwise the field is locked and shows the model's date.
					SetEndValidityDate(EndDateIsNull, EndValidityDate)
				End If
				' Recherche du groupe de ticket associé au modèle de gestion:
				PriceGroup = New GData.GPriceGroup
				' Searches for the model's privileged price group. A failed search leaves
				' PriceGroup as Nothing, so no tickets are loaded.
				If Not UpgradeSupport.GDataGDGlobal_definst.GD.FindPriceGroup(UpgradeSupport.DallaBexGGCGlobal_definst.GGC.CompanyCode, _
																								New GBasic.GBString(ManagementModel.GetPrivilegedPriceGroup), _
																											PriceGroup) Then
					PriceGroup = Nothing
				End If
				
			End If
			If Not PriceGroup Is Nothing Then
				LoadGcmbTicket(CashDeskModel, PriceGroup)
			End If
			
			' Affectation du contrat
			
			Me.mskContractCode.Text = ContractCode.Value
			
			Modify = True
			
			UpdateContext()
		End If
		
	End Sub
	
	''' <summary>
	''' Sets whether the end date and its calendar button can be used. Value is written only if it
	''' is not null and the field does not already hold a valid date while enabled. Example: the
	''' field is enabled with a date the user typed, so it is kept; the field is disabled, so the
	''' model date always replaces it.
	''' </summary>
	Private Sub SetEndValidityDate(ByVal bEnabled As Boolean, ByVal Value As GBasic.GBDate)
		Me.mskEndDate.GEnabled = bEnabled
		Me.mskEndDate.TabStop = bEnabled
		Me.cmdCalendarEndDate.Enabled = bEnabled
		If Not Value.DateIsNull And Not (IsDate(mskEndDate.Text) And bEnabled) Then
			Me.mskEndDate.Text = Value.DateFormatString
		End If
	End Sub
	
	Private Sub frmBadgeUpdateMulti_Closed(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Closed
		
		' Errors from closing the ticket combo connection are ignored so that they cannot stop the
		' form from closing.
		On Error Resume Next
		
		Me.GcmbTicket.GConnectClose()
		
	End Sub
	
	''' <summary>
	''' Keeps the contract combo in step with a typed contract code. It is also raised when
	''' cboContract_SelectedIndexChanged writes the code, and then it finds the row already
	''' selected.
	''' </summary>
	Private Sub mskContractCode_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mskContractCode.Change
		Dim index As Short
		Dim ContractCode As String
		
		ContractCode = Me.mskContractCode.Text
		
		For index = 0 To Me.cboContract.Items.Count - 1
			' Uses the same five-character extraction as the other contract handlers, so the typed
			' code must equal the trimmed code exactly.
			If Trim(Strings.Left(VB6.GetItemString(Me.cboContract, index), 5)) = ContractCode Then
				Me.cboContract.SelectedIndex = index
				Modify = True
				UpdateContext()
				Exit Sub
			End If
		Next index
		' No match deselects the contract, which drops the management model and price group
		' through cboContract_SelectedIndexChanged.
		Me.cboContract.SelectedIndex = -1
		UpdateContext()
		
	End Sub
	
	''' <summary>
	''' Each edit handler below marks the form as modified and revalidates.
	''' </summary>
	Private Sub GTicketQuantity_Change(ByVal eventSender As System.Object, ByVal eventArgs As GXNumeric.GNumeric.ChangeEventArgs) Handles GTicketQuantity.Change
		Modify = True
		UpdateContext()
	End Sub
	
	Private Sub mskDeliveryDate_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mskDeliveryDate.Change
		Modify = True
		UpdateContext()
		
	End Sub
	
	Private Sub mskEndDate_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mskEndDate.Change
		Modify = True
		UpdateContext()
		
	End Sub
	
	Private Sub mskClientName_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mskClientName.Change
		Modify = True
		UpdateContext()
	End Sub
	
	Private Sub GcmbTicket_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GcmbTicket.Change
		Modify = True
		UpdateContext()
	End Sub
	
	Private Sub mskQuantity_Change()
		Modify = True
		UpdateContext()
	End Sub
	
	''' <summary>
	''' The ticket combo runs this query on its own connection. Its bound value, CodeUnit, is the
	''' trimmed ticket code joined to the ticket usage converted to a string, and cmdOK_Click
	''' returns that value as TicketCode.
	''' </summary>
	Private Sub LoadGcmbTicket(ByVal CashDeskModel As GData.GCashDeskModel, ByVal PriceGroup As GData.GPriceGroup)
		Dim SSql As String
		
		
		' The usage column goes through the converter for the database type so that it can be
		' concatenated with the code.
		SSql = " SELECT LTRIM(rtrim(TmpCDMTicket.Ticket_Code)) + LTRIM(rtrim(" & UpgradeSupport.GBasicGBGlobal_definst.GB.SQLConverter.GCStr(UpgradeSupport.GDataGDGlobal_definst.GD.BaseType, "TmpCDMTicket.Ticket_Usage") & ")) AS CodeUnit,TmpCDMTicket.Ticket_Label"
		SSql = SSql & " FROM TmpCDMTicket,GroupTicket"
		SSql = SSql & " WHERE TmpCDMTicket.Ticket_CompanyCode" & PriceGroup.CompanyCode.VBtoSQLEgal
		SSql = SSql & " AND GroupTicket.Group_Type" & PriceGroup.Group_Type.VBtoSQLEgal
		SSql = SSql & " AND GroupTicket.Group_Code" & PriceGroup.Group_Code.VBtoSQLEgal
		
		' GroupTicket rows are matched to the cash desk ticket table on code, minimum unit and
		' company, so only tickets both in the price group and in the cash desk model remain.
		SSql = SSql & " AND GroupTicket.Ticket_Code=TmpCDMTicket.Ticket_Code "
		SSql = SSql & " AND GroupTicket.Ticket_MinUnit=TmpCDMTicket.Ticket_MinUnit"
		SSql = SSql & " AND GroupTicket.CompanyCode=TmpCDMTicket.Ticket_CompanyCode"
		SSql = SSql & " AND TmpCDMTicket.CashDeskModel_CompanyCode" & CashDeskModel.CompanyCode.VBtoSQLEgal
		SSql = SSql & " AND TmpCDMTicket.CashDeskModel_Code" & CashDeskModel.Code.VBtoSQLEgal
		SSql = SSql & " ORDER BY TmpCDMTicket.Ticket_Code, TmpCDMTicket.Ticket_Usage"
		
		GcmbTicket.DSN = UpgradeSupport.GDataGDGlobal_definst.GD.DSN
		GcmbTicket.SQL = SSql
		' BoundColumn supplies the BoundText value that UpdateContext checks, while ListField
		' supplies the text shown to the user.
		GcmbTicket.BoundColumn = "CodeUnit"
		GcmbTicket.ListField = "Ticket_Label"
		'Afin de declencher le chargement de la combo
		Me.GcmbTicket.BoundText = ""
	End Sub
	
	
	''' <summary>
	''' The implicit values 0 to 10 are the message numbers looked up in group 33, so inserting or
	''' reordering members changes which text each control gets. For example, ElblCardSystem is 3.
	''' </summary>
	Private Enum ELabel
		ETitleCreate
		ElblDelivery
		ElblEndDate
		ElblCardSystem
		ElblCardType
		ElblContract
		EWarningQuantityTitle
		EWarningQuantity
		ElblTicket
		ElblClientName
		ElblQuantity
	End Enum
	
	
End Class
