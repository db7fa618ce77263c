' Shows, as a modal dialog, the cash desks of one transmission model, filtered by each desk's
' transmission method (network, modem or message exchange), and lets the user send to the selected
' desks or open their planning. Init stores the model and opens the dialog. Load then fills
' AllCashDesks from one of two sources, chosen by the model's direction, and RefreshList rebuilds
' the list box. Each list item stores its 1-based index into AllCashDesks as item data, which
' sending and planning use to turn the selection back into cash desk codes.
Option Explicit On
Imports Microsoft.VisualBasic.Compatibility

Friend Class frmSendingMulti
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' Filled once in Load and read 1-based, from 1 to Count, by RefreshList; list items refer back
	''' into it by that index.
	''' </summary>
	Dim AllCashDesks As New GTransmission.GCollectionGCashDeskList
	Dim TransmissionModel As GTransmission.GTransmissionModel
	''' <summary>
	''' Set at the start of Load and never reset; until then the check box and selection handlers
	''' return without touching the list.
	''' </summary>
	Dim bComponentsLoaded As Boolean
	''' <summary>
	''' Each value is passed to FindMessage as the message identifier within this form's domain, so
	''' changing a member's number changes which text its control receives.
	''' </summary>
	Private Enum ELabel
		ELcmdSending = 0
		ELcmdClose
		ELcmdHelp
		ELDestination
		ELSelectNetwork
		ELSelectModem
		ELcmdPlanning
		ELSending
		ELModeNetworkModem
		ELSelectMail
	End Enum

	''' <summary>
	''' Must be used to open the form, because Load and LoadMessage read TransmissionModel's
	''' Direction, Label and Code; ShowDialog blocks until the form closes.
	''' </summary>
	Public Sub Init(ByVal TModel As GTransmission.GTransmissionModel)
        ' --------------------------------------------------------------------------------
        ' ' Initialise l'affichage des caisses d'un modèle de transmission
        ' --------------------------------------------------------------------------------

        TransmissionModel = TModel
		Me.ShowDialog()

	End Sub

	''' <summary>
	''' The three method check boxes share this pattern: any change rebuilds the list, dropping the
	''' current selection and reselecting the first visible desk.
	''' </summary>
	Private Sub chkSelectModem_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkSelectModem.CheckStateChanged
        ' ------------------------------------------------------------------------
        ' ' Demande // de la liste des caisses
        ' ------------------------------------------------------------------------

        If Not bComponentsLoaded Then Exit Sub

        RefreshList()
	End Sub

	Private Sub chkSelectNetwork_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkSelectNetwork.CheckStateChanged
        ' ------------------------------------------------------------------------
        ' ' Demande // de la liste des caisses
        ' ------------------------------------------------------------------------

        If Not bComponentsLoaded Then Exit Sub

        RefreshList()
	End Sub

	Private Sub chkSelectMail_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkSelectMail.CheckedChanged
        ' ------------------------------------------------------------------------
        ' ' Demande // de la liste des caisses
        ' ------------------------------------------------------------------------

        If Not bComponentsLoaded Then Exit Sub

        RefreshList()
	End Sub

	Private Sub cmdClose_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdClose.Click
        ' ------------------------------------------------------------------------
        ' ' Fermer ecran
        ' ------------------------------------------------------------------------

        Me.Close()

	End Sub

	Private Sub cmdHelp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdHelp.Click

	End Sub

	Private Sub cmdPlanning_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdPlanning.Click

        ' ------------------------------------------------------------------------
        ' ' Affichage du planning des caisses selectionnées
        ' ------------------------------------------------------------------------

        Dim ACashDesks As New GBasic.GCollectionString

        ' Comparing against AllCashDesks.Count rather than the visible count means that with all
        ' desks loaded and selected (5 of 5) an empty collection is passed, while selecting all 3
        ' visible desks out of 5 passes their 3 codes.
        If lstCashDesk.SelectedItems.Count <> AllCashDesks.Count Then
            Dim CashDesk As GTransmission.GCashDeskList
            Dim i As Short
            For i = 0 To lstCashDesk.Items.Count - 1
                If lstCashDesk.GetSelected(i) Then
                    ' GetItemData returns the index stored by RefreshList, which locates the desk
                    ' in AllCashDesks.
                    CashDesk = AllCashDesks.Item(VB6.GetItemData(lstCashDesk, i))
                    ACashDesks.Add(CashDesk.CashDeskCode.Value, Nothing, Nothing, Nothing)
                End If
            Next i
        End If

        ' Planning is opened for the send direction of this model with the collected codes.
        frmPlanning.Init(TransmissionModel.Code, GTransmission.GDeclaration.ETransDir.ETransDirSend, ACashDesks)

		
	End Sub

	Private Sub cmdSending_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdSending.Click
        ' ----------------------------------------------------------------------------------------------------
        ' ' Envoi des fichiers selectionnés pour la transmission correspondante
        ' ----------------------------------------------------------------------------------------------------

        Dim i As Short
        Dim CashDesk As GTransmission.GCashDeskList
        Dim UGroupOfCashDesk As New GBasic.GCollectionString

        ' The wait cursor stays up while DoTransmission runs on the UI thread and is restored only
        ' after the list is rebuilt.
        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
        ' Unlike planning, sending always builds an explicit list of codes, even when every desk
        ' is selected.
        For i = 0 To lstCashDesk.Items.Count - 1
            If lstCashDesk.GetSelected(i) = True Then
                CashDesk = AllCashDesks.Item(VB6.GetItemData(lstCashDesk, i))
                UGroupOfCashDesk.Add(CashDesk.CashDeskCode.Value, Nothing, Nothing, Nothing)
            End If
        Next i
        ' The mode passed is always network here, whatever TMethod the selected desks have.
        GGlobal.GTrans.DoTransmission(TransmissionModel.Code, GTransmission.GDeclaration.ETransDir.ETransDirSend, GTransmission.GDeclaration.ETransMode.ETransModeNetwork, UGroupOfCashDesk, Nothing)
        ' Rebuilding after the send resets the selection to the first visible desk.
        RefreshList()
        Me.Cursor = System.Windows.Forms.Cursors.Default
    End Sub

	Private Sub frmSendingMulti_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        ' ------------------------------------------------------------------------
        ' ' Initialise la fiche en créant la collection de toutes les caisses
        ' ------------------------------------------------------------------------
        Dim isOK As Boolean
        ' Set before the list is filled, so later user changes to the check boxes and selection
        ' are handled.
        bComponentsLoaded = True

        LoadMessage()

        ' ETSendNetwork models read the configured cash desks; every other direction reads the
        ' desks declared in the file. In both cases the result goes into AllCashDesks.
        If TransmissionModel.Direction = GTransmission.GTransmissionModel.ETransmissionDirection.ETSendNetwork Then
            'Lecture de tous les codes caisses déclarés dans la table
            isOK = UpgradeSupport.GTransmissionGTGlobal_definst.GT.GetAllConfiguredCashDesks(GGlobal.UI.Company.Code, GGlobal.UI.CashDesk.Code, AllCashDesks)
        Else
            'Lecture de toutes les caisses déclarées dans le fichier
            isOK = UpgradeSupport.GTransmissionGTGlobal_definst.GT.GetGDCashDesks(GGlobal.UI.Company.Code, GGlobal.UI.CashDesk.Code, AllCashDesks)
        End If
        RefreshList()

    End Sub
    Private Sub LoadMessage()

        cmdSending.Text = GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDSendingMulti, ELabel.ELcmdSending)
        cmdClose.Text = GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDSendingMulti, ELabel.ELcmdClose)
        cmdHelp.Text = GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDSendingMulti, ELabel.ELcmdHelp)
        cmdPlanning.Text = GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDSendingMulti, ELabel.ELcmdPlanning)
        lblDestination.Text = GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDSendingMulti, ELabel.ELDestination)
        chkSelectNetwork.Text = GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDSendingMulti, ELabel.ELSelectNetwork)
        chkSelectModem.Text = GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDSendingMulti, ELabel.ELSelectModem)
        chkSelectMail.Text = GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDSendingMulti, ELabel.ELSelectMail)

        ' Construction du titre
        Me.Text = GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDSendingMulti, ELabel.ELSending) & " <" & TransmissionModel.Label & "> : " & GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDSendingMulti, ELabel.ELModeNetworkModem)

    End Sub

    Private Sub RefreshList()
        ' ------------------------------------------------------------------------
        ' ' Affiche la liste de toutes les caisses que l'on peut transmettre vers le PC
        ' ------------------------------------------------------------------------
        Dim CashDesk As GTransmission.GCashDeskList
        Dim bShowNetwork As Boolean
        Dim bShowModem As Boolean
        Dim bShowMail As Boolean
        Dim i As Integer

        bShowNetwork = chkSelectNetwork.Checked
        bShowModem = chkSelectModem.Checked
        bShowMail = chkSelectMail.Checked

        lstCashDesk.Items.Clear()
        ' i runs 1-based over AllCashDesks and is stored as each item's data, so list positions
        ' and collection indexes can differ once desks are filtered out.
        For i = 1 To AllCashDesks.Count
            CashDesk = AllCashDesks.Item(i)
            ' A desk is shown only when its TMethod matches a checked box; for example, a CTModem
            ' desk stays hidden while only the network box is checked, and a TMethod outside these
            ' three is never shown.
            If (CashDesk.TMethod = GTransmission.GDeclaration.ECurrentTransmission.CTModem And bShowModem) Or (CashDesk.TMethod = GTransmission.GDeclaration.ECurrentTransmission.ENetworkPath And bShowNetwork) Or (CashDesk.TMethod = GTransmission.GDeclaration.ECurrentTransmission.EMessageExchange And bShowMail) Then
                ' Shown as label followed by the code in parentheses.
                lstCashDesk.Items.Add(New VB6.ListBoxItem(CashDesk.CashDeskLabel.Value & "(" & CashDesk.CashDeskCode.Value & ")", i))
            End If
        Next i
        If lstCashDesk.Items.Count <> 0 Then
            ' Preselecting the first desk leaves Send enabled whenever at least one desk is
            ' visible.
            lstCashDesk.SetSelected(0, True)
        End If
        ' Called here so the buttons also follow an empty list, where nothing is selected and both
        ' get disabled.
        UpdateContext()

    End Sub

    Private Sub UpdateContext()
        ' ----------------------------------------------------------------------------
        ' ' Met à jour le  contexte des boutons en fct de l'existence ou pas de caises
        ' ----------------------------------------------------------------------------

        Dim EnableValue As Boolean

        EnableValue = lstCashDesk.SelectedItems.Count > 0

        cmdSending.Enabled = EnableValue
        ' Planning additionally needs the model to allow planning and the current cashier to hold
        ' the STPlanning right.
        cmdPlanning.Enabled = EnableValue And TransmissionModel.EnablePlanning And GGlobal.UI.Cashier.Allow("STPlanning")
    End Sub

    Private Sub lstCashDesk_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lstCashDesk.SelectedIndexChanged
        ' ---------------------------------------------------------------------------
        ' ' Set le contexte des boutons si la selection a changé dans la liste
        ' ---------------------------------------------------------------------------

        If Not bComponentsLoaded Then Exit Sub

        ' Keeps Send and Planning in step with the user's selection, disabling them when nothing
        ' is selected.
        UpdateContext()

    End Sub

End Class
