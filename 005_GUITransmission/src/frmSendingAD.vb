Option Strict Off
Option Explicit On

Imports GBasic
Imports GData
Imports GTransmission
Imports CalObjXLib
Imports GSale
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Friend Class frmSendingAD
	Inherits System.Windows.Forms.Form
	
	Private CELL_FORECOLOR As System.Drawing.Color = System.Drawing.Color.FromArgb(CType(252, System.Byte), CType(195, System.Byte), CType(0, System.Byte))
	
	' Constants for CalendarObjects elements and color
	Private CAL_BACKCOLOR As System.Drawing.Color = System.Drawing.Color.FromArgb(CType(56, System.Byte), CType(63, System.Byte), CType(70, System.Byte))
	
	Private Const NBCHAR As Short = 32
	Private Const CCASE As Short = 0
	Private Const CREF As Short = 6
	
	Private Cal As Boolean 'Recharge tjs le calendrier
	Private Modify As Boolean 'La liste champ est Modifié
	
	Private Days As GCollectionGBDate
	
	Private STransmission As String
	Private SHalfTransmission As String
	Private SToTransmission As String
	
	''' <summary>
	''' These values are passed as message numbers in the EMEmission group and must match those
	''' entries.
	''' </summary>
	Private Enum ELabel
		ETitle = 0
		ELAllSelect = 1
		ETransmission = 4
		EHalfTransmission = 5
		EToTransmission = 8
		ETitleDisk = 9
		EcmdTransmit = 10
		ETitleModem = 15
		EcmdClose = 16
		EcmdHelp = 20
	End Enum
	
	''' <summary>
	''' These values match the State numbers returned by frmDateTransmission and tested in the
	''' double-click handler.
	''' </summary>
	Private Enum StateTransmit
		NothingToSend = 0
		PartiallySent = 1
		AlreadySent = 2
		ToSent = 3
	End Enum
	
	''' <summary>
	''' MasterCashDesk and TC are filled only in modem mode. In disk mode TC stays a new, unfilled
	''' config.
	''' </summary>
	Private MasterCashDesk As New GCashDesk
	Private TC As New GTransmissionConfig
	
	'true, transmettre sur disque
	'false, transmettre par modem par défaut est false
	Public bSendDisk As Boolean
	
    Dim bComponentsLoaded As Boolean
	
    Private Sub frmSendingAD_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Dim Index As Short


        ' Set first so that calendar events raised by the property changes below already reload
        ' the calendar. Until this point the handlers ignore events fired during initialisation.
        bComponentsLoaded = True

        'Chargement des messages
        LoadMessage()

        'Mis à jour du titre du form
        If bSendDisk Then
            Me.Text = Me.Text & " " & GGlobal.MMessage.FindMessage(GUI.GDeclaration.ETYpeMessage.EMEmission, CType(CType(frmSendingAD.ELabel.ETitleDisk, Integer), GUI.GDeclaration.EMEmission)) 
        Else


            'Recherche de la caisse maître
            If GGlobal.UI.CashDesk.FindMaster(MasterCashDesk, GData.GDeclaration.ETransmissionDirection.ETDexport) Then

                'Recherche de la config pour la caisse maître 
                If GTransmissionConfig.FindForDestination(GGlobal.UI.CashDesk, MasterCashDesk, TC) Then

                    ' Other transmission modes leave the title unchanged.
                    Select Case TC.Current
                        Case GTransmission.GDeclaration.ECurrentTransmission.ENetworkPath, GTransmission.GDeclaration.ECurrentTransmission.EMessageExchange
                            Me.Text = Me.Text & " " & MasterCashDesk.Label.Value 
                        Case GTransmission.GDeclaration.ECurrentTransmission.CTModem
                            Me.Text = Me.Text & " " & GGlobal.MMessage.FindMessage(GUI.GDeclaration.ETYpeMessage.EMEmission, CType(CType(frmSendingAD.ELabel.ETitleModem, Integer), GUI.GDeclaration.EMEmission)) 
                    End Select

                Else
                    Call GUI.GErrorMessage.Display(GTransmissionGTGlobal_definst.GT.Error, True, "")
                    ' On error, the cash states and the calendar are not loaded.
                    Exit Sub
                End If


            Else
                Call GUI.GErrorMessage.Display(GTransmissionGTGlobal_definst.GT.Error, True, "")
                Exit Sub
            End If


        End If

        'Chargement des informations à transmettre
        GGlobal.MSendAD.LoadCashState()

        'Chargement du calendrier
        fpCalendar1.DateMax = GDataGDGlobal_definst.GD.GDConfig.EndDate.DateFormatStringDB()
        fpCalendar1.DateMin = GDataGDGlobal_definst.GD.GDConfig.StartDate.DateFormatStringDB()
        fpCalendar1.DisplayFormat = FormatConstants.ShowDateFormat
        ' Element chooses which part of the calendar the following colour properties apply to, so
        ' each Element line must come before its colours.
        fpCalendar1.Element = ElementConstants.Toolbar
        fpCalendar1.ElementForeColor = CELL_FORECOLOR
        fpCalendar1.ElementBackColor = CAL_BACKCOLOR
        fpCalendar1.Element = ElementConstants.DayNameArea
        fpCalendar1.ElementForeColor = CELL_FORECOLOR
        fpCalendar1.ElementBackColor = CAL_BACKCOLOR
        fpCalendar1.Element = ElementConstants.TodayArea
        fpCalendar1.ElementForeColor = CELL_FORECOLOR
        fpCalendar1.ElementBackColor = CAL_BACKCOLOR
        ' The current date is set before the day area is read, so index and text refer to the
        ' current month.
        fpCalendar1.CurrentDate = Now
        fpCalendar1.Element = ElementConstants.DayArea
        ' The day area is indexed by day of month. For example, the 15th gives index 15, the same
        ' as DayOfMonth in LoadCalendar.
        Index = CShort(VB6.Format(Now, "dd"))

        'Couleur de la date du jour
        fpCalendar1.ElementIndex = Index
        ' This copies today's text and colour into the cell area. The colour goes through an OLE
        ' value between the two elements.
        Dim p_VoidString As String
        p_VoidString = fpCalendar1.ElementText
        Dim p_intFColor As Integer
        p_intFColor = System.Drawing.ColorTranslator.ToOle(fpCalendar1.ElementForeColor)
        fpCalendar1.Element = ElementConstants.CellArea
        fpCalendar1.ElementTextStyle = ElementTextStyleConstants.WordWrapTextStyle
        fpCalendar1.ElementTextWrap = True
        fpCalendar1.ElementForeColor = System.Drawing.ColorTranslator.FromOle(p_intFColor)
        fpCalendar1.ElementText = p_VoidString
        cmdTransmit.Enabled = False

        ' Changing the box from its unchecked default raises CheckStateChanged. That selects every
        ' cash state and re-enables Transmit if any is flagged. It must come after LoadCashState
        ' and after bComponentsLoaded is set, or the handler does nothing. It is set through CheckState:
        ' under Mono, setting Checked raises only CheckedChanged.
        chkAllSelect.CheckState = CheckState.Checked

    End Sub
	
	Private Sub LoadMessage()
		
		'Titre de la form *********************************************************
		Me.Text = GGlobal.MMessage.FindMessage(GUI.GDeclaration.ETYpeMessage.EMEmission, CType(CType(frmSendingAD.ELabel.ETitle, Integer), GUI.GDeclaration.EMEmission))
		
		'Mois *********************************************************************
		Dim Month As Short
        For Month = 1 To 12
            ' Month 1 to 12 maps to MfirstMonthAS400 + 0 to 11. For example, Month 3 gives
            ' MfirstMonthAS400 + 2.
            fpCalendar1.LongMonthName(Month) = GUIGUIGlobal_definst.GU.Translator.GetMonthLabel(GUI.GDeclaration.EGUIMonthLabel.MfirstMonthAS400 + Month - 1)
        Next Month
		
		'Jour **********************************************************************
        fpCalendar1.LongDayName(CShort(1)) = GUIGUIGlobal_definst.GU.Translator.GetDayLabel(GUI.GDeclaration.EGUIDaylabel.MSunday)
        ' LongDayName runs from 1 for Sunday to 7 for Saturday.
        fpCalendar1.LongDayName(CShort(2)) = GUIGUIGlobal_definst.GU.Translator.GetDayLabel(GUI.GDeclaration.EGUIDaylabel.Monday)
        fpCalendar1.LongDayName(CShort(3)) = GUIGUIGlobal_definst.GU.Translator.GetDayLabel(GUI.GDeclaration.EGUIDaylabel.Tuesday)
        fpCalendar1.LongDayName(CShort(4)) = GUIGUIGlobal_definst.GU.Translator.GetDayLabel(GUI.GDeclaration.EGUIDaylabel.Wednesday)
        fpCalendar1.LongDayName(CShort(5)) = GUIGUIGlobal_definst.GU.Translator.GetDayLabel(GUI.GDeclaration.EGUIDaylabel.Thursday)
        fpCalendar1.LongDayName(CShort(6)) = GUIGUIGlobal_definst.GU.Translator.GetDayLabel(GUI.GDeclaration.EGUIDaylabel.Friday)
        fpCalendar1.LongDayName(CShort(7)) = GUIGUIGlobal_definst.GU.Translator.GetDayLabel(GUI.GDeclaration.EGUIDaylabel.Saturday)
		
		'Transmettre tous ceux relatifs aux POS correcpondants *********************
        Me.chkAllSelect.Text = GGlobal.MMessage.FindMessage(GUI.GDeclaration.ETYpeMessage.EMEmission, CType(CType(frmSendingAD.ELabel.ELAllSelect, Integer), GUI.GDeclaration.EMEmission))
		
		'Datée
        STransmission = GGlobal.MMessage.FindMessage(GUI.GDeclaration.ETYpeMessage.EMEmission, CType(CType(frmSendingAD.ELabel.ETransmission, Integer), GUI.GDeclaration.EMEmission))
		
		'Partiellement datée
        SHalfTransmission = GGlobal.MMessage.FindMessage(GUI.GDeclaration.ETYpeMessage.EMEmission, CType(CType(frmSendingAD.ELabel.EHalfTransmission, Integer), GUI.GDeclaration.EMEmission))
		
		'A transmettre
        SToTransmission = GGlobal.MMessage.FindMessage(GUI.GDeclaration.ETYpeMessage.EMEmission, CType(CType(frmSendingAD.ELabel.EToTransmission, Integer), GUI.GDeclaration.EMEmission))
		
		'CmdTransmettre ***********************************************************
        Me.cmdTransmit.Text = GGlobal.MMessage.FindMessage(GUI.GDeclaration.ETYpeMessage.EMEmission, CType(CType(frmSendingAD.ELabel.EcmdTransmit, Integer), GUI.GDeclaration.EMEmission))
		
        'Bouton Fermer
        Me.cmdClose.Text = GGlobal.MMessage.FindMessage(GUI.GDeclaration.ETYpeMessage.EMEmission, CType(CType(frmSendingAD.ELabel.EcmdClose, Integer), GUI.GDeclaration.EMEmission))
		
        'Bouton Aide
        Me.cmdHelp.Text = GGlobal.MMessage.FindMessage(GUI.GDeclaration.ETYpeMessage.EMEmission, CType(CType(frmSendingAD.ELabel.EcmdHelp, Integer), GUI.GDeclaration.EMEmission))

    End Sub

    Private Sub fpCalendar1_Change(ByVal eventSender As System.Object, ByVal eventArgs As AxCalObjXLib._DfpCalendarEvents_ChangeEvent) Handles fpCalendar1.Change
        If Not bComponentsLoaded Then Exit Sub

        'Si le mois ou l'année est changé, recharger le calendrier
        If eventArgs.oldMonth <> eventArgs.newMonth Or eventArgs.oldYear <> eventArgs.newYear Then
            LoadCalendar()
        End If

        'On colorie les dates du jour
        fpCalendar1.Element = ElementConstants.DayArea

        'Couleur de la date du jour
        fpCalendar1.ElementIndex = eventArgs.newDay
        Dim p_VoidString As String
        p_VoidString = fpCalendar1.ElementText
        Dim p_intFColor As Integer
        p_intFColor = System.Drawing.ColorTranslator.ToOle(fpCalendar1.ElementForeColor)
        fpCalendar1.Element = ElementConstants.CellArea
        fpCalendar1.ElementTextStyle = ElementTextStyleConstants.WordWrapTextStyle
        fpCalendar1.ElementTextWrap = True
        fpCalendar1.ElementForeColor = System.Drawing.ColorTranslator.FromOle(p_intFColor)
        fpCalendar1.ElementText = p_VoidString

    End Sub


    Private Sub fpCalendar1_DblClick(ByVal eventSender As System.Object, ByVal eventArgs As AxCalObjXLib._DfpCalendarEvents_DblClickEvent) Handles fpCalendar1.DblClick
        Dim MessageBox As New GUI.GMessageBox
        Dim Currentstate As String

        Dim p_intFColor As Integer
        Dim ClickedDate As New GBDate
        Dim bAllowSendAgain As Boolean

        'Recherche si transmission sur disque ou si on accepte de retransmettre via le modem
        bAllowSendAgain = bSendDisk OrElse (Not TC Is Nothing AndAlso TC.Current = GTransmission.GDeclaration.ECurrentTransmission.EMessageExchange)

        ' ElementText here reads the cell area, which the Change and Load handlers fill with a
        ' copy of the selected day's text. A day shown as fully sent therefore opens no dialog,
        ' unless resending is allowed. The match depends on the exact vbNewLine & STransmission
        ' text written by LoadCalendar and below.
        If fpCalendar1.ElementText <> vbNewLine & STransmission Or bAllowSendAgain Then
            ClickedDate.Value = DateSerial(CInt(eventArgs.currentYear), CInt(eventArgs.currentMonth), CInt(eventArgs.currentDay))
            Dim FdateSendingAD As New frmDateTransmission
            With FdateSendingAD
                .AccountingDate = ClickedDate
                .bAllSelect = Me.chkAllSelect.Checked
                .bAllowSendAgain = bAllowSendAgain
                .ShowDialog()
                ' The dialog may change which cash states are selected, so the Transmit button is
                ' recomputed first.
                UpdateContext()
                ' This writes to the day whose ElementIndex was last set, by Load or by the Change
                ' handler.
                fpCalendar1.Element = ElementConstants.DayArea
                fpCalendar1.ElementTextStyle = ElementTextStyleConstants.WordWrapTextStyle
                fpCalendar1.ElementTextWrap = True

                ' State holds a StateTransmit value. The colours and texts must stay the same as in
                ' LoadCalendar, or the check on the double-clicked text stops matching.
                If .State = StateTransmit.ToSent Then
                    fpCalendar1.ElementForeColor = System.Drawing.Color.Magenta
                    fpCalendar1.ElementText = vbNewLine & SToTransmission
                End If

                If .State = StateTransmit.AlreadySent Then
                    fpCalendar1.ElementForeColor = System.Drawing.Color.Blue
                    fpCalendar1.ElementText = vbNewLine & STransmission
                End If

                If .State = StateTransmit.PartiallySent Then
                    fpCalendar1.ElementForeColor = System.Drawing.Color.Red
                    fpCalendar1.ElementText = vbNewLine & SHalfTransmission
                End If

                If .State = StateTransmit.NothingToSend Then
                    fpCalendar1.ElementForeColor = System.Drawing.Color.Black
                    fpCalendar1.ElementText = ""
                End If

            End With
            ' This copies the day's new text and colour into the cell area, as the Change handler
            ' does, so the next double-click test reads the updated state.
            Currentstate = fpCalendar1.ElementText
            p_intFColor = System.Drawing.ColorTranslator.ToOle(fpCalendar1.ElementForeColor)
            fpCalendar1.Element = ElementConstants.CellArea
            fpCalendar1.ElementTextStyle = ElementTextStyleConstants.WordWrapTextStyle
            fpCalendar1.ElementTextWrap = True
            fpCalendar1.ElementForeColor = System.Drawing.ColorTranslator.FromOle(p_intFColor)
            fpCalendar1.ElementText = Currentstate
        End If
    End Sub

	
	'UPGRADE_WARNING: L'écouteur d'événement fpCalendar1.ViewChange peut se déclencher lors de l'initialisation d'un formulaire.
    Private Sub fpCalendar1_ViewChange(ByVal eventSender As System.Object, ByVal eventArgs As AxCalObjXLib._DfpCalendarEvents_ViewChangeEvent) Handles fpCalendar1.ViewChange

        ' Without this guard, a view change raised during initialisation would reload before the
        ' cash states are loaded.
        If Not bComponentsLoaded Then Exit Sub

        'Recharge le calendrier
        LoadCalendar()

    End Sub
	
	Private Sub LoadCalendar()
        '-------------------------------------------------------------------------------
        'Paramètres : Aucun
        '
        'Retours : Aucun
        '
        'Description : Charge graphiquement les états à transmettre
        '-------------------------------------------------------------------------------
        Dim CurrentMonth As Short
        Dim CurrentYear As Short
        Dim DaysInCurrentMonth As Integer
        Dim DayOfMonth As Integer
        Dim Transmission As StateTransmit
        Dim DateCashState As DateTime
        Dim nbCSPosTransmit As Integer
        Dim NbCSToSend As Integer
        Dim NbCTransmission As Integer

        CurrentMonth = fpCalendar1.Month
        CurrentYear = fpCalendar1.Year
        ' Gives the loop bound. For example, February 2024 gives 29.
        DaysInCurrentMonth = DateTime.DaysInMonth(CurrentYear, CurrentMonth)

        For DayOfMonth = 1 To DaysInCurrentMonth

            Transmission = StateTransmit.NothingToSend

            DateCashState = New DateTime(CurrentYear, CurrentMonth, DayOfMonth)

            nbCSPosTransmit = 0
            NbCSToSend = 0
            NbCTransmission = 0

            ' For each calendar day this counts that day's cash states, how many sit in SCSs (to
            ' send) and how many sit in SCSTransmits (transmitted).
            For Each theCS As GSCashState In GGlobal.MSendAD.AllCashStates
                'Si la cash state a la même date que la journée du calendrier
                If theCS.AccountingDate.Value = DateCashState Then
                    nbCSPosTransmit = nbCSPosTransmit + 1
                    'Si une cash state doit être envoyée 
                    If GGlobal.MSendAD.SCSs.IndexOf(theCS) > 0 Then
                        NbCSToSend = NbCSToSend + 1
                    End If

                    If GGlobal.MSendAD.SCSTransmits.IndexOf(theCS) > 0 Then
                        NbCTransmission = NbCTransmission + 1
                    End If

                End If

            Next


            ' Order of precedence: all states selected gives ToSent, some selected gives
            ' PartiallySent, none selected but all transmitted gives AlreadySent, anything else
            ' gives NothingToSend. With 3 states on a day: 3 selected gives ToSent, 1 selected
            ' gives PartiallySent, 0 selected and 3 transmitted gives AlreadySent, 0 selected and
            ' 2 transmitted gives NothingToSend.
            If nbCSPosTransmit = 0 Then
                Transmission = StateTransmit.NothingToSend
            Else
                'On vérifie si toutes les cash states doivent être envoyés
                If NbCSToSend = nbCSPosTransmit Then
                    Transmission = StateTransmit.ToSent
                Else
                    'On vérifie si seulement certaines cash states doivent être envoyés
                    If NbCSToSend > 0 Then
                        Transmission = StateTransmit.PartiallySent
                    Else
                        'On vérifie si toutes les transmissions ont déjà été envoyés 
                        If NbCTransmission = nbCSPosTransmit Then
                            Transmission = StateTransmit.AlreadySent
                        Else
                            'Il existe des CS mais aucune CT pour le POS correspondant
                            Transmission = StateTransmit.NothingToSend
                        End If

                    End If
                End If
            End If

            'Charge graphiquement dans le control calendrier, lesj ours
            fpCalendar1.Element = ElementConstants.DayArea
            ' The day area index is DayOfMonth.
            fpCalendar1.ElementIndex = DayOfMonth
            fpCalendar1.ElementTextStyle = ElementTextStyleConstants.WordWrapTextStyle
            fpCalendar1.ElementTextWrap = True

            If Transmission = StateTransmit.NothingToSend Then
                fpCalendar1.ElementForeColor = System.Drawing.Color.Black
                fpCalendar1.ElementText = ""
            End If

            If Transmission = StateTransmit.PartiallySent Then
                fpCalendar1.ElementForeColor = System.Drawing.Color.Red
                fpCalendar1.ElementText = vbNewLine & SHalfTransmission
            End If

            If Transmission = StateTransmit.AlreadySent Then
                fpCalendar1.ElementForeColor = System.Drawing.Color.Blue
                fpCalendar1.ElementText = vbNewLine & STransmission
            End If

            If Transmission = StateTransmit.ToSent Then
                fpCalendar1.ElementForeColor = System.Drawing.Color.Magenta
                fpCalendar1.ElementText = vbNewLine & SToTransmission
            End If

        Next DayOfMonth
    End Sub
	
    '---------------------------------------------------------------
    ' trouver le jour dans la collection using the key
    ' Méthode qui n'est pas utilisée !!!!!!!!!!!
    '---------------------------------------------------------------
    Private Function FindDay(ByRef k As String) As Boolean

        Dim tmpDay As GBDate
        '-----------------------------------------------------------------------
        ' If key is not found, Item returns an error
        '-----------------------------------------------------------------------
        On Error GoTo ExitFailure

        tmpDay = Days.Item(k)
        '-----------------------------------------------------------------------
        ' Return result
        '-----------------------------------------------------------------------
        FindDay = True
        Exit Function

ExitFailure:
        '-----------------------------------------------------------------------
        ' Return result
        '-----------------------------------------------------------------------
        FindDay = False

    End Function

    '------------------------------------------------------
    'If the list used as container is modified
    '------------------------------------------------------
    Private Sub lstCashDesk_Click()
        Modify = True
    End Sub

	Private Sub cmdClose_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdClose.Click
		Me.Close()
	End Sub
	
	'UPGRADE_WARNING: L'écouteur d'événement cmdHelp.Click peut se déclencher lors de l'initialisation d'un formulaire.
	Private Sub cmdHelp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdHelp.Click
		Call GGlobal.MHelp.DisplayTopic(Handle.ToInt32,  "GUITransmission_CashStateEmit.htm")
	End Sub

    Private Sub cmdTransmit_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdTransmit.Click
        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
        'Si on transmet sur disque 
        If Me.bSendDisk Then
            ' If no removable disk is chosen nothing is saved, but the form still closes.
            If GGlobal.GTrans.ShowAndSaveRemovableDiskDrive() Then
                GGlobal.MSendAD.SendAD(GTransmission.GDeclaration.ETransMode.ETransModeDisk)
            End If
        Else
            'si on transmet par modem
            'WS_CU067.15b transmission forcée par utilisateur
            GGlobal.MSendAD.SendAD(GTransmission.GDeclaration.ETransMode.ETransModeNetwork)

        End If
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Close()
    End Sub

    Private Sub chkAllSelect_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkAllSelect.CheckStateChanged
        If Not bComponentsLoaded Then Exit Sub

        Cal = True
        ' Any state other than Checked, including Indeterminate, deselects all cash states.
        GGlobal.MSendAD.SelectCashStates(chkAllSelect.CheckState = CheckState.Checked)
        UpdateContext()
    End Sub

    ''' <summary>
    ''' Transmit is enabled only when at least one cash state has Nick set. An empty collection
    ''' leaves it disabled.
    ''' </summary>
    Private Sub UpdateContext()

        Dim EntryCond As Boolean
        EntryCond = False

        For Each theCashState As GSCashState In GGlobal.MSendAD.AllCashStates
            If theCashState.Nick.Value = True Then
                EntryCond = True
                Exit For
            End If
        Next
        cmdTransmit.Enabled = EntryCond

    End Sub

End Class
