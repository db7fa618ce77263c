' Handles the actions of the client list form: search and clearing of criteria, deletion, opening
' a client from a badge, and one "one click" button whose effect depends on WindowMode (mailing,
' order archive, followup report, manual miles credit, debit or reset, or picking a miles account
' owner). Most batch actions walk MyList.SelBookmarks, read the client code from column 0 and the
' company code from column 10 of TL for each bookmark, and look the client up through
' GGC.FindClient with the current company code. A batch stops at its first failure, or combines
' the per-row results, and shows the GGC or GRC Error once at the end. After the list changes,
' UpdateContext recomputes button state, and its later steps override earlier ones.
Option Strict Off
Option Explicit On

Imports GBasic
Imports GData
Imports GDevice
Imports GGCardSystem
Imports GWGCardSystem
Imports DallaBex
Imports GReportClient
Imports GUI
Imports GXSelector
Imports Microsoft.VisualBasic.Compatibility.VB6
Imports TorvoZo.Windows.Forms
Partial Friend Class frmClientList
	Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Code of the client picked in ECMMilesAccountOwnerSelection mode, set by cmdOneClick_Click
    ''' just before the form closes. If the form closes any other way, it keeps whatever the backing
    ''' field already held.
    ''' </summary>
    Friend ReadOnly Property SelectedMilesAccountOwnerCode() As String
        Get
            Return Me._selectedMilesAccountOwnerCode
        End Get
    End Property

    ''' <summary>
    ''' Despite its name, this disables the five row-related buttons. CmdFind_Click calls it in
    ''' followup mode so that no action is possible right after a search.
    ''' </summary>
    Private Sub AllEnabledButton()

        Me.cmdOpen.Enabled = False
        Me.cmdOpenBadge.Enabled = False
        Me.cmdNew.Enabled = False
        Me.cmdDelete.Enabled = False
        Me.cmdPrint.Enabled = False

    End Sub

	''' <summary>
	''' Recomputes which buttons are usable from the rights held by GGC and from TL.VisibleRows. The
	''' steps run in order, so the disconnected check and the followup check at the end win over the
	''' enabling done above them.
	''' </summary>
	Private Sub UpdateContext()
		
        Me.cmdDelete.Enabled = False
		
        ' Delete and Print are only reconsidered when DelPrintClient is set; otherwise Delete
        ' stays disabled and Print keeps its previous state.
        If DallaBexGGCGlobal_definst.GGC.DelPrintClient = True Then
			
            ' Delete needs the "SCRMCMDelete" cashier permission, update rights, and at least one
            ' visible row, all at the same time.
            Me.cmdDelete.Enabled = GWGCI.SCashier.Allow("SCRMCMDelete") And DallaBexGGCGlobal_definst.GGC.AllowUpd = True And [TL].VisibleRows > 0
            Me.cmdPrint.Enabled = [TL].VisibleRows > 0
			
        End If
		
        Me.cmdOpen.Enabled = [TL].VisibleRows > 0
        Me.cmdNew.Enabled = DallaBexGGCGlobal_definst.GGC.AllowCreate
		
		' With an empty result and create rights, focus goes to New so the user can start a new
		' client at once.
		If [TL].VisibleRows = 0 And DallaBexGGCGlobal_definst.GGC.AllowCreate And Me.cmdNew.Visible Then
			Me.cmdNew.Focus()
		End If
		
        If [TL].VisibleRows > 0 Then
            'UPGRADE_NOTE: La tentative d'accès à un objet sur une propriété par défaut non définie a été validée avec succès au moment de l'exécution. Cela peut changer le comportement au moment de l'exécution. Cliquez ici pour plus d'informations : 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6DBBEDC3-4E99-48E9-9FB3-7783F3305D23"'
            On Error Resume Next
            Me.cmdOpen.Focus()
            On Error GoTo 0
        End If

        ' When no row can be opened, Enter triggers New instead of Open.
        If Not (Me.cmdOpen.Enabled) Then
            Me.AcceptButton = Me.cmdNew
        End If
		
        ' Without a connection, every button and the country combo are disabled, whatever the
        ' rights above allowed.
        If DallaBexGGCGlobal_definst.GGC.IsConnected = False Then
            Me.GComboListcountry.GEnabled = False
            AllDisableButton()
        End If
		
		If WindowMode = ECallMode.ECMFollowup Then
			EnabledButton((False))
		End If
		
	End Sub
	
	''' <summary>
	''' Disables all eight action buttons, including Clean, Find and OneClick, which
	''' AllEnabledButton leaves untouched.
	''' </summary>
	Private Sub AllDisableButton()
		
		cmdClean.Enabled = False
		cmdDelete.Enabled = False
		cmdFind.Enabled = False
		cmdOneClick.Enabled = False
		cmdNew.Enabled = False
		cmdOpen.Enabled = False
        cmdOpenBadge.Enabled = False
		cmdPrint.Enabled = False
		
	End Sub
	
	''' <summary>
	''' Columns 8 and 9 of TL's first split are shown only while the box is checked.
	''' </summary>
	Private Sub chkExternalRef_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkExternalRef.CheckStateChanged
		If (chkExternalRef.CheckState = System.Windows.Forms.CheckState.Checked) Then
			Me.TL.Splits(0).DisplayColumns(8).Visible = True
			Me.TL.Splits(0).DisplayColumns(9).Visible = True
		Else
			Me.TL.Splits(0).DisplayColumns(8).Visible = False
			Me.TL.Splits(0).DisplayColumns(9).Visible = False
		End If
	End Sub
	
	''' <summary>
	''' Resets every criterion that EmptyAll tests, clears the limit selection, and turns off
	''' AdvancedCriteria.
	''' </summary>
	Private Sub cmdClean_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdClean.Click
		
		AdvancedCriteria = False
		GMaskCode.Text = ""
		GMaskPostCode.Text = ""
		GMaskName.Text = ""
		GMaskSurname.Text = ""
		GMaskTown.Text = ""
		GComboListcountry.Text = ""
		GComboCCCode.BoundText = ""
		GComboCType.BoundText = ""
		GMaskCRef.Text = ""
		GMaskFRef.Text = ""
		GMaskNum.Text = ""
		GSelLimit.Code = ""
	End Sub
	
	Private Sub cmdClose_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdClose.Click
        ' Clearing GGC.Client first means a caller reading it after the form closes finds no
        ' client chosen.
        DallaBexGGCGlobal_definst.GGC.Client = Nothing
        Me.Close()
    End Sub
	
	''' <summary>
	''' Deletes the selected clients after a confirmation. Rows whose column 10 holds a company code
	''' are only looked up, not deleted, and are reported together at the end.
	''' </summary>
	Private Sub CmdDelete_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdDelete.Click
		Dim myClient As GClient
		Dim result As Boolean
		Dim rowResult As Boolean
		Dim skipped As Boolean
		Dim code As GBString
        Dim companyCode As GBString
        Dim subListKey As Object
		
		'UPGRADE_NOTE: L'objet myClient ne peut pas être libéré car il peut toujours être utilisé. Cliquez ici pour plus d'informations : 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
		myClient = New GClient
		
		code = New GBString
        companyCode = New GBString
		
		result = True
		
		' Nothing happens, and the cursor is not changed, unless the user answers Yes.
		If GUI.GMessageBox.Display() = MsgBoxResult.Yes Then
			
			'===> Start wait cursor
			
			Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
			
			'===> Changed: select -> selbookmarks
			
            For Each subListKey In Me.MyList.SelBookmarks
				
                ' Each bookmark is a row index of TL, so the code and company code are read from
                ' that row rather than from the current row.
                code.Value = Me.TL.Columns.Item(0).CellText(CInt(subListKey))
                companyCode.Value = Me.TL.Columns.Item(10).CellText(CInt(subListKey))
				
				rowResult = DallaBexGGCGlobal_definst.GGC.FindClient(DallaBexGGCGlobal_definst.GGC.CompanyCode, code, myClient)
                If rowResult And companyCode.Value = "" Then 'On peut seulement supprimer les clients chez soi
                    rowResult = myClient.Delete(True)
                End If
                ' result ends False if any lookup or delete failed. A skipped row still counts as
                ' a success when its lookup worked. For example, with three rows where the second
                ' has company code "X": all are found, rows 1 and 3 are deleted, result stays
                ' True, skipped becomes True, and only the DelMess box appears.
                result = result And rowResult
                skipped = skipped Or companyCode.Value <> ""
			Next subListKey
			
			If Not result Then
				GErrorMessage.Display(DallaBexGGCGlobal_definst.GGC.Error)
			End If
			
            If skipped Then
                MsgBox(DelMess, MsgBoxStyle.Information, DelTitle)
            End If
			
			'===> First, load the grid
			DisplayClients()
			
			'===> Second, update button according to what happens
			UpdateContext()
			
			'===> Third, refresh datagrid to take new contents into account
			RefreshList()
			
			Me.Cursor = System.Windows.Forms.Cursors.Default
			
		End If
		
	End Sub
	
	''' <summary>
	''' Runs a search with a fresh myLimit and a sort column chosen from the filled criteria.
	''' </summary>
	Private Sub CmdFind_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdFind.Click
		
		Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
		
        myLimit = New GLimit

        'Default sort order by name
        ColOrder = 1

        ' The checks run in order and the last filled field wins. With both code and surname
        ' filled, ColOrder becomes 0 and then 2, so the list is sorted by surname.
        If GMaskCode.Text <> "" Then
            ColOrder = 0
        End If

        If GMaskName.Text <> "" Then
            ColOrder = 1
        End If

        If GMaskSurname.Text <> "" Then
            ColOrder = 2
        End If

        DisplayClients()
		
        ' In followup mode, the row buttons stay disabled after a search, whatever DisplayClients
        ' left enabled.
        If WindowMode = ECallMode.ECMFollowup Then
            AllEnabledButton()
        End If

        Me.Cursor = System.Windows.Forms.Cursors.Default
		
	End Sub
	
	''' <summary>
	''' True only when every search criterion is blank, including the limit code; a single filled
	''' field makes it False.
	''' </summary>
	Private Function EmptyAll() As Boolean
		
		EmptyAll = GMaskCode.Text = "" And GMaskName.Text = "" And GMaskSurname.Text = "" And GMaskPostCode.Text = "" And GMaskTown.Text = "" And GComboListcountry.BoundText = "" And GComboCCCode.BoundText = "" And GComboCType.BoundText = "" And GMaskCRef.Text = "" And GMaskFRef.Text = "" And GMaskNum.Text = "" And GSelLimit.Code = ""
	End Function
	
    ''' <summary>
    ''' One button with a different action per WindowMode. Search and None modes do nothing.
    ''' </summary>
    Private Sub cmdOneClick_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOneClick.Click

        Select Case WindowMode

            Case ECallMode.ECMMailing
                MailingTagAction()
            Case ECallMode.ECMOrderArchive
                ArchiveOrderAction()
            Case ECallMode.ECMFollowup
                FollowupAction()
            Case ECallMode.ECMMilesCredit
                ManualAddMiles(True)
            Case ECallMode.ECMMilesDebit
                ManualAddMiles(False)
            Case ECallMode.ECMMilesReset
                ManualResetMiles()
            Case ECallMode.ECMMilesAccountOwnerSelection
                ' Takes column 0 of TL's current row, not of the selection, then closes the form
                ' so the caller can read SelectedMilesAccountOwnerCode.
                _selectedMilesAccountOwnerCode = Me.TL.Columns.Item(0).Text
                Me.Close()
            Case ECallMode.ECMSearch

            Case ECallMode.ECMNone

        End Select

    End Sub

    ''' <summary>
    ''' Copies each selected client into a mailing client record for the report component. It stops
    ''' at the first failure and reports either success or the GRC error.
    ''' </summary>
    Private Sub MailingTagAction()

        Dim myClient As GClient
        Dim myMailingClient As GMailingClient

        Dim gReturn As Boolean

        Dim ClientCode As GBString
        Dim companyClientCode As GBString

        Dim subListKey As Object

        myClient = New GClient
        myMailingClient = New GMailingClient
        ClientCode = New GBString
        companyClientCode = New GBString

        gReturn = True

        ' The report component must be initialised and its mailing client table created before any
        ' row is copied; if either fails, no row is processed.
        gReturn = GReportClientGRCGlobal_definst.GRC.Init()

        If gReturn Then
            gReturn = GReportClientGRCGlobal_definst.GRC.CreateMailingClientTable(True)
        End If

        If gReturn Then
            For Each subListKey In MyList.SelBookmarks
                ClientCode.Value = TL.Columns.Item(0).CellText(CInt(subListKey))
                companyClientCode.Value = TL.Columns.Item(10).CellText(CInt(subListKey))

                ' When the code cell is empty, no lookup is made, and gReturn and myClient keep
                ' their values from the previous row.
                If ClientCode.Value <> "" Then

                    gReturn = DallaBexGGCGlobal_definst.GGC.FindClient(DallaBexGGCGlobal_definst.GGC.CompanyCode, ClientCode, myClient)
                    ' Copies the lookup error into GRC so the single error display at the end can
                    ' read everything from GRC.Error.
                    If Not gReturn Then GReportClientGRCGlobal_definst.GRC.Error = DallaBexGGCGlobal_definst.GGC.Error

                End If

                If gReturn Then
                    gReturn = GReportClientGRCGlobal_definst.GRC.CopyClientToMailingClient(myClient, myMailingClient)
                End If

                If gReturn Then
                    gReturn = myMailingClient.AddNew(True)
                End If

                If Not gReturn Then
                    Exit For
                End If
            Next
        End If

        If MyList.SelBookmarks.Count = 0 Then

            gReturn = False
            MsgBox(SelectAtLeastOneCustomer, MsgBoxStyle.Information, NoMailingTitle)

        End If

        If gReturn Then
            MsgBox(MailingMess, MsgBoxStyle.Information, MailingTitle)
        Else
            If MyList.SelBookmarks.Count > 0 Then
                GUI.GErrorMessage.Display(GReportClientGRCGlobal_definst.GRC.Error)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Collects the selected clients into a collection and hands it to ShowArchiveOrder. The first
    ''' failed lookup aborts the batch and shows the GGC error instead.
    ''' </summary>
    Private Sub ArchiveOrderAction()

        Dim myClientCode As GBString
        Dim myClientCompanyCode As GBString
        Dim subListKey As Object
        Dim myClient As New GClient
        Dim archiveOrderClient As New GCollectionGClient
        Dim gReturn As Boolean = True

        myClientCode = New GBString
        myClientCompanyCode = New GBString

        For Each subListKey In MyList.SelBookmarks
            myClientCode.Value = TL.Columns.Item(0).CellText(CInt(subListKey))
            myClientCompanyCode.Value = TL.Columns.Item(10).CellText(CInt(subListKey))

            If myClientCode.Value <> "" Then
                gReturn = DallaBexGGCGlobal_definst.GGC.FindClient(DallaBexGGCGlobal_definst.GGC.CompanyCode, myClientCode, myClient)
            End If

            If Not gReturn Then
                Exit For
            End If

            archiveOrderClient.Add(myClient)
            ' A new GClient for each row keeps every collection entry a separate object, because
            ' FindClient fills the instance it is given.
            myClient = Nothing
            myClient = New GClient
        Next

        ' With an empty selection, the loop adds nothing and the empty collection is still passed
        ' to ShowArchiveOrder.
        If gReturn And archiveOrderClient IsNot Nothing Then
            GWGCI.ShowArchiveOrder(archiveOrderClient)
        Else
            GErrorMessage.Display(DallaBexGGCGlobal_definst.GGC.Error)
        End If
    End Sub

    ''' <summary>
    ''' Builds and shows the followup report for the client in TL's current row only; the multi-row
    ''' selection is ignored.
    ''' </summary>
    Private Sub FollowupAction()

        Dim myRepFol As GReportClientFollowup
        Dim mode As GUI.GReportViewer.DestinationEnum
        Dim myCode As GBString
        Dim myClient As GClient
        myRepFol = New GReportClientFollowup
        myCode = New GBString
        myClient = New GClient


        myCode.Value = TL.Columns.Item(0).Text

        If DallaBexGGCGlobal_definst.GGC.FindClient(DallaBexGGCGlobal_definst.GGC.CompanyCode, myCode, myClient) Then
            If Not (myClient Is Nothing) Then

                ' Make is called before Edit, so the report data exists before it is displayed.
                myRepFol.Make(myClient.Code)
                myRepFol.Edit(myClient.Code, mode)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Credits or debits miles on every selected client in one transaction. The amount and reason
    ''' come from the frmManualMiles dialog, and the reason is prefilled from the selected limit's
    ''' label.
    ''' </summary>
    Private Sub ManualAddMiles(ByVal isCredit As Boolean)

        If MyList.SelBookmarks.Count = 0 Then
            If isCredit Then
                MsgBox(SelectAtLeastOneCustomer, MsgBoxStyle.Information, milesCreditTitleError)
            Else
                MsgBox(SelectAtLeastOneCustomer, MsgBoxStyle.Information, milesDebitTitleError)
            End If
            Return
        End If

        Using frm As New frmManualMiles()
            With frm
                .IsCredit = isCredit
                If Not String.IsNullOrEmpty(GSelLimit.Label) Then
                    .ManualMilesReason = GSelLimit.Label
                End If
                .ShowDialog(Me)

                If .DialogResult = Windows.Forms.DialogResult.OK Then
                    ' The client rows are processed only when the transaction started.
                    ' EndTransaction is called afterwards in every case, with the final outcome.
                    Dim gReturn As Boolean = DallaBexGGCGlobal_definst.GGC.BeginTransaction()

                    If gReturn AndAlso MyList.SelBookmarks IsNot Nothing AndAlso MyList.SelBookmarks.Count > 0 Then

                        Dim myClientCode As New GBString
                        Dim myClientCompanyCode As GBString
                        Dim subListKey As Object
                        ' A single GClient is reused for all rows, refilled by each FindClient
                        ' call.
                        Dim client As New GClient

                        For Each subListKey In MyList.SelBookmarks
                            myClientCode.Value = TL.Columns.Item(0).CellText(CInt(subListKey))

                            If myClientCode.Value <> "" Then
                                gReturn = DallaBexGGCGlobal_definst.GGC.FindClient(DallaBexGGCGlobal_definst.GGC.CompanyCode, myClientCode, client)
                            End If

                            If gReturn Then
                                ' One history record is built per client. The cash desk and user
                                ' company both take the session company, while CompanyCode takes
                                ' the client's own company.
                                Dim milesHisto As New GMileHisto

                                milesHisto.CashDeskCode.Value = DallaBexGGCGlobal_definst.GGC.CashDeskCode.Value
                                milesHisto.CashDeskCompanyCode.Value = DallaBexGGCGlobal_definst.GGC.CompanyCode.Value

                                milesHisto.ClientCode.Value = client.Code.Value
                                milesHisto.CompanyCode.Value = client.CompanyCode.Value

                                milesHisto.Label.Value = .ManualMilesReason

                                milesHisto.OperationType = DallaBex.GDeclaration.EMileOperationType.EMOTManual

                                If isCredit Then
                                    milesHisto.Quantity = .ManualMilesValue
                                Else
                                    ' A debit never takes more than the client holds. For example,
                                    ' a balance of 120 with an entered value of 200 or -200 gives
                                    ' Abs 200, Min 120, and a quantity of -120. A balance of 0
                                    ' gives 0, which the check below skips.
                                    milesHisto.Quantity = -System.Math.Min(client.GetMilesAmount(), System.Math.Abs(.ManualMilesValue))
                                End If

                                milesHisto.UserCode.Value = DallaBexGGCGlobal_definst.GGC.UserCode.Value
                                milesHisto.UserCompanyCode.Value = DallaBexGGCGlobal_definst.GGC.CompanyCode.Value

                                ' Zero-quantity records are not written, and the row still counts
                                ' as a success.
                                If milesHisto.Quantity <> 0 Then
                                    gReturn = milesHisto.Add(False)
                                End If
                            End If

                            ' The first failure ends the loop, and EndTransaction then receives
                            ' False for the whole batch.
                            If Not gReturn Then
                                Exit For
                            End If
                        Next
                    End If

                    DallaBexGGCGlobal_definst.GGC.EndTransaction(gReturn)

                    If gReturn Then
                        If isCredit Then
                            MsgBox(milesCreditSuccessText, MsgBoxStyle.Information, milesCreditTitle)
                        Else
                            MsgBox(milesDebitSuccessText, MsgBoxStyle.Information, milesDebitTitle)
                        End If
                    Else
                        ' The error box is shown only when something was selected; the empty case
                        ' was already handled at the top.
                        If MyList.SelBookmarks.Count > 0 Then
                            GUI.GErrorMessage.Display(DallaBexGGCGlobal_definst.GGC.Error)
                        End If
                    End If
                End If

                .Dispose()
            End With
        End Using
    End Sub

    ''' <summary>
    ''' After a Yes/No confirmation, deletes every miles history record of each selected client
    ''' inside one transaction, stopping at the first failure.
    ''' </summary>
    Private Sub ManualResetMiles()

        If MyList.SelBookmarks.Count = 0 Then
            MsgBox(SelectAtLeastOneCustomer, MsgBoxStyle.Information, milesResetTitleError)
            Return
        End If

        ' The confirmation box reuses the error caption milesResetTitleError.
        If MsgBox(milesResetConfirm, MsgBoxStyle.YesNo Or MsgBoxStyle.Question, milesResetTitleError) = MsgBoxResult.Yes Then
            Dim gReturn As Boolean = DallaBexGGCGlobal_definst.GGC.BeginTransaction()

            If gReturn AndAlso MyList.SelBookmarks IsNot Nothing AndAlso MyList.SelBookmarks.Count > 0 Then

                Dim myClientCode As New GBString
                Dim myClientCompanyCode As GBString
                Dim subListKey As Object
                Dim client As New GClient

                For Each subListKey In MyList.SelBookmarks
                    myClientCode.Value = TL.Columns.Item(0).CellText(CInt(subListKey))

                    If myClientCode.Value <> "" Then
                        gReturn = DallaBexGGCGlobal_definst.GGC.FindClient(DallaBexGGCGlobal_definst.GGC.CompanyCode, myClientCode, client)
                    End If

                    If gReturn Then
                        ' Passing False, as with milesHisto.Add above, keeps each delete inside
                        ' the transaction opened here.
                        gReturn = client.DeleteAllMilesHistoOfClient(False)
                    End If

                    If Not gReturn Then
                        Exit For
                    End If
                Next
            End If

            ' Called even when BeginTransaction failed, with the same gReturn, as in
            ' ManualAddMiles.
            DallaBexGGCGlobal_definst.GGC.EndTransaction(gReturn)

            If gReturn Then
                MsgBox(milesResetSuccessText, MsgBoxStyle.Information, milesResetTitle)
            Else
                If MyList.SelBookmarks.Count > 0 Then
                    GUI.GErrorMessage.Display(DallaBexGGCGlobal_definst.GGC.Error)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Gets a badge serial number, finds the client that owns it, and then, depending on
    ''' WindowMode, does nothing, returns the client to the caller through GGC.Client, or opens the
    ''' client dialog.
    ''' </summary>
    Private Sub cmdOpenBadge_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOpenBadge.Click
        Dim myCardSystem As New GCardSystem
        Dim request As New GRequest
        Dim clientCode As New GBString
        Dim badgeHisto As New GBadgeHisto
        Dim gReturn As Boolean
        Dim selectedTickets As Collection = Nothing
        Dim newBadge As New GBString

        Dim orderMode As New GBInteger
        orderMode.Value = GOrderModeEnum.Badge
        Dim generic As New GBBoolean
        generic.Value = False
        ' Nothing at all happens unless a card system is chosen for badge ordering.
        If GWGCardSystemGWGCSGlobal_definst.GWGCS.ChooseCardSystem(Nothing, orderMode, generic, myCardSystem, GGCardSystem.GDeclaration.ECardSystem.GCardSystemNoSpecifed) Then
            ' For the China card system, the serial number comes from a print request placed on
            ' the first print support whose paper source is ePrintedCardProductionList. If no such
            ' support exists, the handler leaves through the label at the end.
            If myCardSystem.Code = GGCardSystem.GDeclaration.ECardSystem.China Then
                'Just call the printing code
                Dim supportPrinter As GData.GPrintSupport = Nothing
                Dim supports As GData.GPrintSupport() = GData.GPrintSupport.GetSupports(GDevice.GDeclaration.SupportTypeEnum.EPrintSupport)
                For Each supportprint As GPrintSupport In supports
                    If supportprint.PrinterSource.Value = GDevice.GDeclaration.EPaperSource.ePrintedCardProductionList Then
                        supportPrinter = supportprint
                        Exit For
                    End If
                Next

                If supportPrinter Is Nothing Then
                    GoTo ExitCmdOpenBadgeClick
                End If

                request.CashDeskCode.Value = DallaBexGGCGlobal_definst.GGC.CashDeskCode.Value
                request.UserCode.Value = DallaBexGGCGlobal_definst.GGC.UserCode.Value
                request.Code.Value = "Badge"
                request.CompanyCode.Value = DallaBexGGCGlobal_definst.GGC.CompanyCode.Value
                request.Quantity = 1

                request.LocalPrinterCode = supportPrinter.Printer.LocalPrinterCode
                request.DistantPrinterCode = supportPrinter.Printer.DistantPrinterCode
                request.TicketCode.Value = ""
                request.RequestType = GDevice.GDeclaration.ERequestType.eGTSKBadgeOnClient
                request.PaperSource = supportPrinter.PrinterSource.Value
                request.IsSpecimen = False
                request.StartValidityDate.Value = Now()
                request.StopValidityDate.Value = Now()
                request.SerialNumber.Value = ""
                request.Status = GDevice.GDeclaration.ERequestStatus.eProcessing

                ' Any request of this kind still in eProcessing status is deleted first. The new
                ' request is then added with status eBeforeProcess, and only the AddNew result is
                ' kept.
                gReturn = request.DeleteInProcess(False)

                request.Status = GDevice.GDeclaration.ERequestStatus.eBeforeProcess
                gReturn = request.AddNew()

                If gReturn AndAlso myCardSystem.NeedsGTSKPrinting() Then
                    ' The printing task is not started in order archive mode.
                    If WindowMode <> ECallMode.ECMOrderArchive Then
                        GDevice.GTskPrinting.StartTskPrinting()
                    End If

                    Dim printerCode As New GBString(supportPrinter.Support.Label.Value)

                    ' Waits on the request for the printer named by the support label. Success
                    ' also needs a non-empty serial number, which becomes the new badge number.
                    gReturn = (request.WaitingStatus(printerCode.Value, supportPrinter.Printer.PrinterName, supportPrinter.Printer.LocalPrinterCode))

                    If gReturn Then
                        gReturn = CStr(request.SerialNumber.Value) <> ""

                        If gReturn Then
                            newBadge.Value = request.SerialNumber.Value
                        End If
                    Else
                        ' When waiting fails, the pending request is removed.
                        request.DeleteWait()
                    End If
                End If
            Else
                ' Other card systems fill newBadge through GetNewBadgeEveryCardSystem, and an
                ' empty serial means failure.
                GetNewBadgeEveryCardSystem(Me, newBadge)
                gReturn = (CStr(newBadge.Value) <> "")
            End If

            If gReturn Then
                ' Case where the selected client have a badge (or have a mirerex code)
                If request.PersoClient Is Nothing Then
                    ' Without PersoClient on the request, the owning client is found from the
                    ' badge history of that serial number.
                    gReturn = DallaBexGGCGlobal_definst.GGC.FindBadgeHistoFromSerialNumber(DallaBexGGCGlobal_definst.GGC.CompanyCode, newBadge, False, badgeHisto)
                    If gReturn Then
                        clientCode.Value = badgeHisto.Client_Code.Value
                    End If

                Else
                    ' Case where you morph a badge of a fantom client or twice the same (a yellow card, then a blue card).
                    'If the client is fantom, he is not already created => so gClientCode.Value = request.client.Code.Value = ""
                    clientCode.Value = request.PersoClient.ClientCode
                    ' Here the client code comes from PersoClient, and the history must match both
                    ' that client and the serial number.
                    gReturn = DallaBexGGCGlobal_definst.GGC.FindBadgeHistoFromClientAndSerialNumber(DallaBexGGCGlobal_definst.GGC.CompanyCode, newBadge, clientCode, False, badgeHisto)
                End If
            End If
            If gReturn Then
                Select Case WindowMode
                    Case ECallMode.ECMSale, ECallMode.ECMOrderArchive
                        ' do Nothing
                    Case ECallMode.ECMFollowup
                        ' A new GClient holding only the company and client codes is left in
                        ' GGC.Client for the caller, then the list closes.
                        DallaBexGGCGlobal_definst.GGC.Client = New GClient()
                        DallaBexGGCGlobal_definst.GGC.Client.CompanyCode.Value = DallaBexGGCGlobal_definst.GGC.CompanyCode.Value ' if we use connection another company than the self base company
                        DallaBexGGCGlobal_definst.GGC.Client.Code.Value = clientCode.Value
                        Me.Close()
                    Case Else
                        ' Opens the existing client, not a new one, on the badge number just read.
                        ' bCloseClientList is read after Dispose, and when it is set, the list
                        ' closes too.
                        Dim badgeDisplay As New mdiClient()
                        badgeDisplay.Create = False
                        badgeDisplay.CliCode.Value = clientCode.Value
                        badgeDisplay.CurrentNumBadge = newBadge.Value
                        badgeDisplay.ShowDialog()
                        badgeDisplay.Dispose()
                        If badgeDisplay.bCloseClientList Then
                            Me.Close()
                        End If
                End Select
            End If

        End If

' Jump target used when no matching print support exists; the handler ends without any action.
ExitCmdOpenBadgeClick:
    End Sub

    Private Sub GComboCCCode_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GComboCCCode.Enter
        ' While this criterion has focus, Find becomes the default button, so Enter starts the
        ' search.
        Support.SetDefault(Me.cmdFind, True)
    End Sub

    Private Sub GComboCCCode_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GComboCCCode.Leave
        ' Leaving the combo with a value moves focus to Find.
        If Me.GComboCCCode.Text <> "" Then
            Me.cmdFind.Focus()
        End If
    End Sub

    Private Sub GComboCType_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GComboCType.Enter
        ' Same default-button rule as the other criteria.
        Support.SetDefault(Me.cmdFind, True)
    End Sub

    Private Sub GComboCType_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GComboCType.Leave
        If Me.GComboCType.Text <> "" Then
            Me.cmdFind.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Same default-button rule as the other criteria.
    ''' </summary>
    Private Sub GMaskNum_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GMaskNum.Enter
        Support.SetDefault(Me.cmdFind, True)
    End Sub

    Private Sub GMaskNum_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GMaskNum.Leave
        ' Leaving the field with a value moves focus to Find.
        If Me.GMaskNum.Text <> "" Then
            Me.cmdFind.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Passes myCode to frmLimitList as the place to receive the chosen code. After ShowLimitList
    ''' returns and the combo is reloaded, a non-empty code is trimmed and selected.
    ''' </summary>
    Private Sub GSelLimit_ButtonClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GSelLimit.ButtonClick

        Dim myCode As New GBString

        frmLimitList.CodeSelected = myCode
        frmLimitList.GSelect = True
        GWGCI.ShowLimitList(DallaBexGGCGlobal_definst.GGC.CompanyCode, DallaBexGGCGlobal_definst.GGC.AllowUpd, DallaBex.GDeclaration.ERefCriteriaType.ERCTClient)
        loadGSelLimit()

        'UPGRADE_NOTE: La tentative d'accès à un objet sur une propriété par défaut non définie a été validée avec succès au moment de l'exécution. Cela peut changer le comportement au moment de l'exécution. Cliquez ici pour plus d'informations : 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6DBBEDC3-4E99-48E9-9FB3-7783F3305D23"'
        If myCode.Value <> "" Then
            GSelLimit.Code = Trim(CStr(myCode.Value))
        End If

    End Sub

    ''' <summary>
    ''' A selected limit disables the individual criteria frame, and clearing it enables them again;
    ''' AllBlockCriteria receives the same flag.
    ''' </summary>
    Private Sub GSelLimit_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GSelLimit.Change
        fraSel.Enabled = GSelLimit.Code = ""
        AllBlockCriteria(fraSel.Enabled)
    End Sub

    ''' <summary>
    ''' Opens the selected client limit in its own view. If the lookup fails, the GGC error is shown
    ''' after the cursor is restored.
    ''' </summary>
    Private Sub GSelLimit_DblClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GSelLimit.DblClick
        Dim myLimit As New GLimit
        Dim gReturn As Boolean

        If Me.GSelLimit.Code <> "" Then
            'Start wait cursor
            Me.Cursor = System.Windows.Forms.Cursors.WaitCursor

            myLimit.Code.Value = Me.GSelLimit.Code
            gReturn = myLimit.Find(DallaBexGGCGlobal_definst.GGC.CompanyCode, myLimit.Code, DallaBex.GDeclaration.ERefCriteriaType.ERCTClient)

            If gReturn Then
                GWGCI.ShowLimit(myLimit)
            End If
            Me.Cursor = System.Windows.Forms.Cursors.Default

            If Not gReturn Then
                GErrorMessage.Display(DallaBexGGCGlobal_definst.GGC.Error)
            End If
        End If
    End Sub

    Private Sub GSelLimit_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GSelLimit.Enter
        ' Same default-button rule as the other criteria.
        Support.SetDefault(Me.cmdFind, True)
    End Sub

    Private Sub GSelLimit_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GSelLimit.Leave
        'UPGRADE_NOTE: La tentative d'accès à un objet sur une propriété par défaut non définie a été validée avec succès au moment de l'exécution. Cela peut changer le comportement au moment de l'exécution. Cliquez ici pour plus d'informations : 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6DBBEDC3-4E99-48E9-9FB3-7783F3305D23"'
        On Error Resume Next
        If Me.GSelLimit.Code <> "" Then
            Me.cmdFind.Focus()
        End If
    End Sub

End Class
