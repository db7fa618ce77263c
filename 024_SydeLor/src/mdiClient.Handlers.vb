Option Strict Off
Option Explicit On

Partial Friend Class mdiClient
    Inherits System.Windows.Forms.Form

    Private Sub mdiClient_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Dim CardQuantity As DallaBex.GDeclaration.ECardQuantity

        ' The wait cursor set here goes back to the default only at the end of this method, so an
        ' exception raised while loading leaves it showing.
        Cursor = System.Windows.Forms.Cursors.WaitCursor
        ' The change handlers fired while the fields are filled leave the checks to the end.
        frmLoad = True
        ' ULFinish stays False until UpdateContext and UpdateConso have both run at the end of the
        ' load.
        ULFinish = False
        CancelClicked = False

        ' A new customer can always be edited; an existing one only when GGC.AllowUpd grants it.
        AllowUpdate = Create Or GGC.AllowUpd
        AllowConfig = GGC.AllowUpdLoyalty

        If Create Then
            ' A code the caller put in CliCode before showing the sheet is kept; only an empty one
            ' is read from GetCode, and cmdOK_Click moves GGC.LastClientCode on once the customer
            ' is saved.
            If CliCode.Value = "" Then CliCode.Value = GetCode()
            ' The fresh GClient carries the company and the code from the start; cmdOK_Click
            ' writes both again before saving.
            GGC.Client = New DallaBex.GClient
            GGC.Client.CompanyCode.Value = GGC.CompanyCode.Value
            GGC.Client.Code.Value = CliCode.Value
            ' A new customer takes the card quantity of the configuration; an existing one keeps
            ' its own, read below.
            CardQuantity = GGC.CConfig.CardQuantity
        Else
            GGC.Client = New DallaBex.GClient
            ' When the lookup fails the error is shown but the load goes on with the blank
            ' GClient, so the fields come up empty.
            If Not GGC.FindClient(GGC.CompanyCode, CliCode, GGC.Client) Then GUI.GErrorMessage.Display(GGC.Error)
            CardQuantity = GGC.Client.CardQuantity
        End If

        ' The messages and combo lists are loaded before the With block below assigns BoundText
        ' values taken from the client.
        LoadMessage()
        LoadCombos()
        LoadCritereCombo()
        LoadComboConso()

        With GGC.Client
            lblCodeValue.Text = CliCode.Value
            lblCRefValue.Text = .CExternalRef.Value
            If Create Then
                ' A new customer starts with DefaultName and DefaultSurname instead of the blank
                ' client's fields.
                mskName.Text = DefaultName
                mskSurname.Text = DefaultSurname
            Else
                mskName.Text = .Name.Value
                mskSurname.Text = .SurName.Value
            End If
            GComboHeading.BoundText = .Heading_ListCode.Value
            ' A null birth date shows as GU.NODATE, which cmdOK_Click turns back into a null date.
            mskBirthDate.Text = IIf(.BirthDate.DateIsNull, GU.NODATE, .BirthDate.DateFormatString)
            ' A Sex value other than "F" or "M" leaves both options unchecked, and cmdOK_Click
            ' then saves "".
            optFeminin.Checked = .Sex.Value = "F"
            optMasculin.Checked = .Sex.Value = "M"
            mskTel.Text = .TelephonNumber.Value
            mskMobil.Text = .MobilNumber.Value
            mskFax.Text = .FaxNumber.Value
            mskMail.Text = .Mail.Value
            mskAd1.Text = .Address1.Value
            mskAd2.Text = .Address2.Value
            mskAd3.Text = .Address3.Value
            mskAd4.Text = .Address4.Value
            mskPost.Text = .PostCode.Value
            mskTown.Text = .Town.Value
            GComboCountry.BoundText = .Country_ListCode.Value
            GComboNationality.BoundText = .Nationality_ListCode.Value
            GComboIdentity.BoundText = .Identity_ListCode.Value
            GMaskIdentityNum.Text = .IdentityNum.Value
            ' The contract customer first: LoadInfoCC gives its type, which the customer's own type replaces.
            GComboCC.BoundText = .ContractCustomer_Code.Value
            GComboCType.BoundText = .ClientType.Value
            mskComment.Text = .Comment.Value
            chkMailing.Checked = .Mailing.Value
            chkCommercialMailing.Checked = .CommercialMailing.Value
            chkThirdPartMailing.Checked = .ThirdPartMailing.Value
            chkNPAI.Checked = .NPAI.Value
            ' Only ECQOneCard checks optOneCard; every other value checks optMoreCard.
            optOneCard.Checked = CardQuantity = DallaBex.GDeclaration.ECardQuantity.ECQOneCard
            optMoreCard.Checked = Not optOneCard.Checked
            ' The stored photo is the file the control photo is sent from.
            storePathFile = IIf(Create, "", .PhotoPath())
        End With
        ' With no photo path, as for any new customer, picClient keeps whatever image it already
        ' had.
        If storePathFile <> "" Then picClient.Image = GBasicCS.Tool.BitmapFromFile(storePathFile)

        ' The button is shown per the permission here; UpdateContextBadgeHisto decides whether it
        ' is enabled.
        cmdClone.Visible = GGC.AllowClone

        ' Filling the fields above raised their change handlers, so the flags are reset last.
        Modify = False
        ' Reset after the fields are filled, so a sheet just opened counts as unchanged and
        ' cmdOK_Click only closes it.
        ModifyPicture = False
        frmLoad = False
        UpdateContext()
        UpdateConso()
        ULFinish = True

        Cursor = System.Windows.Forms.Cursors.Default
    End Sub

    ''' <summary>
    ''' Runs on each activation; the Static flag below limits its work to the first.
    ''' </summary>
    Private Sub mdiClient_Activated(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Activated
        ' A Static local in an instance method is kept per form, so this runs on the first
        ' activation only. A sheet opened on a card shows that card.
        Static loaded As Boolean

        If loaded = True Then Exit Sub
        loaded = True
        ' A tab selection or focus call that fails is ignored instead of raising.
        On Error Resume Next
        If CurrentNumBadge <> "" Then
            SSTab.SelectedIndex = TABCARD
        Else
            mskName.Focus()
        End If
    End Sub

    Private Sub cboNumBadge_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cboNumBadge.Enter
        ' While the badge box has focus, VB6.SetDefault makes cmdList the default button, so
        ' pressing Enter runs the list.
        Microsoft.VisualBasic.Compatibility.VB6.SetDefault((cmdList), True)
    End Sub

    Private Sub cboNumCard_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cboNumCard.Change
        ' A different card number makes UpdateConso run again for it.
        UpdateConso()
    End Sub

    Private Sub cboNumCard_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cboNumCard.Enter
        ' While the card box has focus, cmdConso is the default button, so Enter shows the
        ' consumption.
        Microsoft.VisualBasic.Compatibility.VB6.SetDefault((cmdConso), True)
    End Sub

    Private Sub chkMailing_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkMailing.CheckStateChanged
        ' Any mailing change marks the sheet modified, so cmdOK_Click saves instead of just
        ' closing.
        Modify = True
        UpdateContext()
    End Sub

    Private Sub chkNPAI_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkNPAI.CheckStateChanged
        Modify = True
        UpdateContext()
    End Sub

#Region "Cards"
    ''' <summary>
    ''' Enables the card buttons for the current row of the card grid. With one card allowed, a new
    ''' card or an unblocking needs the customer to hold no valid card; a valid card is blocked, any
    ''' other unblocked.
    ''' </summary>
    Private Sub UpdateContextBadgeHisto()
        Dim bRow As Boolean
        Dim bValid As Boolean
        Dim bOther As Boolean

        ' The row must also be below nbrBadge, the count of rows BadgeRows holds; with nbrBadge =
        ' 3, row 3 gives bRow False.
        bRow = TDBGridHisto.VisibleRows > 0 And TDBGridHisto.Row >= 0 And TDBGridHisto.Row < nbrBadge
        ' A CVALID value of 0 counts here as a valid card; bValid stays False when there is no
        ' row.
        If bRow Then bValid = CInt(BadgeRows.Value(TDBGridHisto.Row, CVALID)) = 0
        ' bOther is True when several cards are allowed or the customer holds no valid card.
        bOther = optMoreCard.Checked Or NoneValid()

        ' Cards are only added to a customer already saved, never during creation.
        cmdCreate.Enabled = AllowUpdate And Not Create And bOther
        cmdAllocate.Enabled = cmdCreate.Enabled
        cmdUpdate.Enabled = AllowUpdate And bRow
        cmdDelete.Enabled = GGC.AllowDelete And bRow
        cmdClone.Enabled = GGC.AllowClone And bValid
        ' Blocking a valid card needs only a row; unblocking another card also needs bOther, so
        ' with one card allowed a second valid card cannot appear.
        cmdBlock.Enabled = GGC.AllowBlock And bRow And (bValid Or bOther)
        ' With no row the button falls back to the block mode and label.
        If bValid Or Not bRow Then
            BlockMode = GDeclaration.EButtonMode.EBMBlocked
            cmdBlock.Text = MMessage.FindMessage(23, ELabel.EcmdBlock)
        Else
            BlockMode = GDeclaration.EButtonMode.EBMUnblocked
            cmdBlock.Text = MMessage.FindMessage(23, ELabel.EcmdUnblock)
        End If
    End Sub

    ''' <summary>The card of the grid's current row; False when there is none.</summary>
    Private Function FindCurrentBadgeHisto(ByRef BadgeHisto As DallaBex.GBadgeHisto) As Boolean
        Dim Ref As New GBasic.GBString

        If TDBGridHisto.VisibleRows <= 0 Or TDBGridHisto.Row < 0 Then Return False
        ' The CREF column of the current row is the key looked up for the card.
        Ref.Value = TDBGridHisto.Columns(CREF).Text
        FindCurrentBadgeHisto = GGC.FindBadgeHisto(GGC.CompanyCode, Ref, BadgeHisto)
        If Not FindCurrentBadgeHisto Then GUI.GErrorMessage.Display(GGC.Error)
    End Function

    ''' <summary>
    ''' Gives the customer a card: its number comes from the card system (a new card, or the card
    ''' read), a card that belongs to a customer already is refused, then frmBadgeUpdate sets its
    ''' system, type, contract and dates. Clone links the new card to the current one.
    ''' </summary>
    Private Sub AddBadge(ByVal Main As DallaBex.GBadgeHisto)
        Dim BadgeHisto As New DallaBex.GBadgeHisto
        Dim Found As New DallaBex.GBadgeHisto
        Dim NewBadge As New GBasic.GBString
        Dim f As frmBadgeUpdate
        Dim bRet As Boolean

        ' The card system fills NewBadge; an empty value means no card was given, and nothing is
        ' added.
        GWGCardSystem.GetNewBadgeEveryCardSystem(Me, NewBadge)
        If NewBadge.Value = "" Then Exit Sub
        ' Any card found with this serial number already belongs to a customer, so it is refused.
        If GGC.FindBadgeHistoFromSerialNumber(GGC.CompanyCode, NewBadge, False, Found) Then
            MsgBox(MMessage.FindMessage(23, ELabel.EAleadyAffectedBadge), MsgBoxStyle.Exclamation, Text)
            Exit Sub
        End If

        ' Without a main card the dialog fills a blank card; with one, the current card is reused
        ' as the model of the clone.
        If Main Is Nothing Then
            f = New frmBadgeUpdate
            bRet = f.ShowCreateUpdate(AllowUpdate, True, BadgeHisto)
            f.Dispose()
        Else
            ' This refers to the same object as Main, so the caller's card object is changed by
            ' the steps below.
            BadgeHisto = Main
            ' The main number is copied before NumBadge is overwritten with the new number,
            ' otherwise the link would point at the new card itself.
            BadgeHisto.Main_NumBadge.Value = Main.NumBadge.Value
            BadgeHisto.CreationDate.Value = Now
            BadgeHisto.Favourite.Value = False
            bRet = True
        End If
        If Not bRet Then Exit Sub

        Cursor = System.Windows.Forms.Cursors.WaitCursor
        BadgeHisto.NumBadge.Value = NewBadge.Value
        ' The initial miles are only added once the card is saved; either failure shows GGC.Error.
        bRet = BadgeHisto.AddNew(True)
        If bRet Then bRet = AddInitialMilesAmount(BadgeHisto)
        If Not bRet Then GUI.GErrorMessage.Display(GGC.Error)
        ' Even after a failure the list is reloaded with CurrentNumBadge set to the new number.
        CurrentNumBadge = NewBadge.Value
        LoadHisto()
        UpdateContextBadgeHisto()
        Cursor = System.Windows.Forms.Cursors.Default
    End Sub

    Private Sub cmdCreate_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCreate.Click
        ' Create and Allocate run the same path and are enabled together in
        ' UpdateContextBadgeHisto.
        AddBadge(Nothing)
    End Sub

    Private Sub cmdAllocate_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdAllocate.Click
        AddBadge(Nothing)
    End Sub

    Private Sub cmdClone_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdClone.Click
        Dim BadgeHisto As New DallaBex.GBadgeHisto

        If Not FindCurrentBadgeHisto(BadgeHisto) Then Exit Sub
        ' The clone is only made after the user confirms.
        If MsgBox(MMessage.FindMessage(23, ELabel.ELblConfirmation), MsgBoxStyle.YesNo Or MsgBoxStyle.Question, MMessage.FindMessage(23, ELabel.ELblConfirmationTitle)) = MsgBoxResult.Yes Then
            AddBadge(BadgeHisto)
        End If
    End Sub

    Private Sub cmdUpdate_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdUpdate.Click
        Dim BadgeHisto As New DallaBex.GBadgeHisto
        Dim f As frmBadgeUpdate

        If Not FindCurrentBadgeHisto(BadgeHisto) Then Exit Sub
        f = New frmBadgeUpdate
        ' The card is saved and the list reloaded only when the dialog returns True.
        If f.ShowCreateUpdate(AllowUpdate, False, BadgeHisto) Then
            If Not BadgeHisto.Update(True) Then GUI.GErrorMessage.Display(GGC.Error)
            CurrentNumBadge = BadgeHisto.NumBadge.Value
            LoadHisto()
        End If
        f.Dispose()
        UpdateContextBadgeHisto()
    End Sub

    Private Sub cmdDelete_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdDelete.Click
        Dim BadgeHisto As New DallaBex.GBadgeHisto
        Dim Question As ELabel

        If Not FindCurrentBadgeHisto(BadgeHisto) Then Exit Sub
        ' A valid card gets its own confirmation message.
        Question = IIf(BadgeHisto.Valid.Value, ELabel.ConfirmDeleteValidCard, ELabel.ConfirmDeleteCard)
        If MsgBox(MMessage.FindMessage(23, Question), MsgBoxStyle.YesNo Or MsgBoxStyle.Question, Text) = MsgBoxResult.Yes Then
            If Not BadgeHisto.Delete(True) Then GUI.GErrorMessage.Display(GGC.Error)
            LoadHisto()
            UpdateContextBadgeHisto()
        End If
    End Sub

    ''' <summary>
    ''' A valid card is blocked through frmBadgeBlocked (its history and the access control); a
    ''' blocked card is made valid again, in the access control too.
    ''' </summary>
    Private Sub cmdBlock_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdBlock.Click
        Dim BadgeHisto As New DallaBex.GBadgeHisto

        If Not FindCurrentBadgeHisto(BadgeHisto) Then Exit Sub
        ' BlockMode was set by UpdateContextBadgeHisto from the same current row.
        If BlockMode = GDeclaration.EButtonMode.EBMBlocked Then
            Dim f As New frmBadgeBlocked
            ' The dialog gets the grid's rows and current row along with the card's keys.
            f.BadgeRows = BadgeRows
            f.row = TDBGridHisto.Row
            f.InternalRef.Value = BadgeHisto.InternalRef.Value
            f.NumBadge.Value = BadgeHisto.NumBadge.Value
            f.CompanyCode.Value = GGC.CompanyCode.Value
            f.CliCode.Value = CliCode.Value
            f.ShowDialog()
            f.Dispose()
        Else
            ' Unblocking makes the card valid again and clears the blocking cause and its date.
            BadgeHisto.Valid.Value = True
            BadgeHisto.CauseDate.SetDateTimeNull()
            BadgeHisto.Cause_ListCode.Value = ""
            ' Access-control numbers take the form system-serial: "12-ABC" gives 12 and "ABC"; a
            ' number without a dash skips the access-control step.
            Dim IDPart() As String = BadgeHisto.NumBadge.Value.Split("-"c)
            If Not BadgeHisto.Update(True) Then
                GUI.GErrorMessage.Display(GGC.Error)
            ElseIf IDPart.Length > 1 AndAlso GGlobal.GWGCI.IsControlAllowed AndAlso GSDControl.GAccessControl.CurrentAccessControl IsNot Nothing Then
                ' Unblocked in the access control too, where frmBadgeBlocked blocked it.
                GSDControl.GAccessControl.CurrentAccessControl.UnblockDataCarrier(GGC.CompanyCode.Value, New GSDControl.DataCarrierIdView(CInt(IDPart(0)), IDPart(1)))
            End If
        End If
        ' Whichever branch ran, the list is reloaded with this card as CurrentNumBadge and the
        ' buttons are recomputed.
        CurrentNumBadge = BadgeHisto.NumBadge.Value
        LoadHisto()
        UpdateContextBadgeHisto()
    End Sub

    Private Function GetLabelCardSystem(ByVal Code As GGCardSystem.GDeclaration.ECardSystem) As String
        Dim CardSys As GGCardSystem.GCardSystem = Nothing

        ' An unknown card system gives an empty label.
        GetLabelCardSystem = ""
        If GCS.GetCardSystemComponent(Code, CardSys) Then GetLabelCardSystem = CardSys.Label.Value
    End Function
#End Region

#Region "Sale history"
    Private Sub cmdList_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdList.Click
        ' The query and totals read the history filter fields, so this runs on that tab only.
        If SSTab.SelectedIndex = TABHISTO Then
            Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
            ' The grid's query is rebuilt from the filters with the current column order before
            ' the grid refreshes.
            MyListSale.Req = Me.makeReqSale(ColOrder)
            MyListSale.Refresh()

            UpdateAmount()
            UpdateContextSendPhotoControl()
            UpdateContext()

            Me.Cursor = System.Windows.Forms.Cursors.Default
        End If
    End Sub

    Private Sub cmdClean_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdClean.Click
        If SSTab.SelectedIndex = TABHISTO Then
            ' NODATE and empty fields make WhereClause drop their conditions before relisting.
            GEcboAccCrit.BoundText = ECritereList.ECLEgal
            GEcboOpeCrit.BoundText = ECritereList.ECLEgal
            GEcboTaxCrit.BoundText = ECritereList.ECLEgal
            mskAccDate.Text = GU.NODATE
            mskOpeDate.Text = GU.NODATE
            GComboTax.BoundText = ""
            cboNumBadge.Text = ""
            ' The list runs again with the cleared filters.
            cmdList_Click(cmdList, New System.EventArgs)
        End If
    End Sub
#End Region

#Region "Consumption"
    ''' <summary>
    ''' Shows the use of card cboNumCard at the access control: each of its permissions last used
    ''' from dStart to dEnd (either may be null), optionally only the permission numbered mskNumCtrl
    ''' issued by cash desk mskCashdesk. The list is an HTML page shown in WebBrowser1.
    ''' </summary>
    Private Sub ShowConso()
        Dim IdPart() As String
        Dim Permissions As GSDControl.PermissionResponseView = Nothing
        Dim Html As New System.Text.StringBuilder
        Dim Number As Integer
        Dim Desk As Integer
        Dim Count As Integer
        Dim PageFile As String

        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
        ' A card such as "12-ABC" splits into the card system 12 and the serial "ABC".
        IdPart = Trim(cboNumCard.Text).Split("-"c)
        ' Split always returns at least one element, so IdPart(0) exists; IsNumeric guards the
        ' CInt below, and without an access control Permissions stays Nothing.
        If GSDControl.GAccessControl.CurrentAccessControl IsNot Nothing And IdPart.Length > 1 And IsNumeric(IdPart(0)) Then
            ' The access control is connected for the company before its permissions are read.
            GWGCI.ConnectSD370(GGC.CompanyCode.Value)
            Permissions = GSDControl.GAccessControl.CurrentAccessControl.GetKeycardPermissions(GGC.CompanyCode.Value, New GSDControl.DataCarrierIdView(CInt(IdPart(0)), IdPart(1)))
        End If

        ' Texts are HTML-encoded so a card or label cannot break the page.
        Html.Append("<html><body><h3>").Append(System.Net.WebUtility.HtmlEncode(lblSerialNum.Text & " " & cboNumCard.Text)).Append("</h3><table border=""1"">")
        If Permissions IsNot Nothing Then
            For Each P As GSDControl.PermissionView In Permissions.Permissions
                ' DecodePermissionId fills Number and Desk through their ByRef parameters, for the
                ' filter below.
                GSDControl.GAccessControl.CurrentAccessControl.DecodePermissionId(P.Id, Number, Desk)
                ' A null bound is open: with dStart null and dEnd 31/03, a permission last used
                ' 01/04 is left out; a blank number or desk field matches any.
                If P.IsAlreadyUsed _
                    And (dStart.DateIsNull Or P.LastUseDate.Date >= dStart.Value.Date) _
                    And (dEnd.DateIsNull Or P.LastUseDate.Date <= dEnd.Value.Date) _
                    And (Trim(mskNumCtrl.Text) = "" OrElse Val(mskNumCtrl.Text) = Number) _
                    And (Trim(mskCashdesk.Text) = "" OrElse Val(mskCashdesk.Text) = Desk) Then
                    Html.Append("<tr><td>").Append(System.Net.WebUtility.HtmlEncode(P.AccessControlPermId))
                    Html.Append("</td><td>").Append(System.Net.WebUtility.HtmlEncode(P.TicketCode))
                    ' An unknown start date leaves its cell empty.
                    Html.Append("</td><td>").Append(IIf(P.IsKnownStartValididityDate, P.StartValididityDate.ToShortDateString, ""))
                    Html.Append("</td><td>").Append(P.EndValidityDate.ToShortDateString)
                    Html.Append("</td><td>").Append(P.LastUseDate.ToString)
                    Html.Append("</td><td>").Append(System.Net.WebUtility.HtmlEncode(P.StatusMsg)).Append("</td></tr>")
                    Count = Count + 1
                End If
            Next
        End If
        Html.Append("</table></body></html>")

        ' The page is a file of the workstation, which the browser control opens.
        PageFile = System.IO.Path.Combine(GB.GLocalPath, "PRINT")
        System.IO.Directory.CreateDirectory(PageFile)
        PageFile = System.IO.Path.Combine(PageFile, "Consumption.htm")
        ' Each run overwrites the same page file.
        System.IO.File.WriteAllText(PageFile, Html.ToString)
        WebBrowser1.Visible = True
        WebBrowser1.Navigate(New Uri(System.IO.Path.GetFullPath(PageFile)))
        Me.Cursor = System.Windows.Forms.Cursors.Default

        ' Count is 0 also when there is no access control or the card text has no dash, so that
        ' message shows then too.
        If Count = 0 Then
            MsgBox(MMessage.FindMessage(23, ELabel.EmsgNeverRide), MsgBoxStyle.Information, MMessage.FindMessage(23, ELabel.EmsgNeverRideTitle))
        End If
    End Sub

    ''' <summary>The consumption over the period typed.</summary>
    Private Sub cmdConso_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdConso.Click
        ' GU.NODATE or an empty field leaves the start open; any other text goes through CDate.
        If mskDateDeb.Text = GU.NODATE Or mskDateDeb.Text = "" Then
            dStart.SetDateNull()
        Else
            dStart.Value = CDate(mskDateDeb.Text)
        End If
        If mskDateEnd.Text = GU.NODATE Or mskDateEnd.Text = "" Then
            dEnd.SetDateNull()
        Else
            dEnd.Value = CDate(mskDateEnd.Text)
        End If
        ShowConso()
    End Sub

    ''' <summary>The card's whole use: no period.</summary>
    Private Sub cmdUsing_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdUsing.Click
        ' Both dates set to GU.NODATE make cmdConso_Click clear both bounds.
        mskDateDeb.Text = GU.NODATE
        mskDateEnd.Text = GU.NODATE
        cmdConso_Click(cmdConso, New System.EventArgs)
    End Sub

    ''' <summary>The consumption over the season.</summary>
    Private Sub cmdPeriod_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdPeriod.Click
        ' The season's start and end dates come from the configuration.
        mskDateDeb.Text = GD.GDConfig.StartDate.DateFormatString
        mskDateEnd.Text = GD.GDConfig.EndDate.DateFormatString
        cmdConso_Click(cmdConso, New System.EventArgs)
    End Sub
#End Region

#Region "Sheet"
    Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
        Dim bRet As Boolean

        ' An unchanged sheet closes without saving.
        If Not Modify Then
            Close()
            Exit Sub
        End If

        Cursor = System.Windows.Forms.Cursors.WaitCursor
        With GGC.Client
            .CompanyCode.Value = GGC.CompanyCode.Value
            .Code.Value = CliCode.Value
            .Name.Value = Trim(mskName.Text)
            .SurName.Value = Trim(mskSurname.Text)
            .Heading_ListCode.Value = Trim(GComboHeading.BoundText)
            ' GU.NODATE or a blank field saves a null birth date.
            If mskBirthDate.Text = GU.NODATE Or Trim(mskBirthDate.Text) = "" Then
                .BirthDate.SetDateNull()
            Else
                .BirthDate.Value = CDate(mskBirthDate.Text)
            End If
            ' With neither option checked the sex is saved as "".
            .Sex.Value = IIf(optFeminin.Checked, "F", IIf(optMasculin.Checked, "M", ""))
            .TelephonNumber.Value = Trim(mskTel.Text)
            .MobilNumber.Value = Trim(mskMobil.Text)
            .FaxNumber.Value = Trim(mskFax.Text)
            .Mail.Value = Trim(mskMail.Text)
            .Address1.Value = Trim(mskAd1.Text)
            .Address2.Value = Trim(mskAd2.Text)
            .Address3.Value = Trim(mskAd3.Text)
            .Address4.Value = Trim(mskAd4.Text)
            .PostCode.Value = Trim(mskPost.Text)
            .Town.Value = Trim(mskTown.Text)
            .Country_ListCode.Value = Trim(GComboCountry.BoundText)
            .Nationality_ListCode.Value = Trim(GComboNationality.BoundText)
            .Identity_ListCode.Value = Trim(GComboIdentity.BoundText)
            .IdentityNum.Value = Trim(GMaskIdentityNum.Text)
            .ClientType.Value = Trim(GComboCType.BoundText)
            .ContractCustomer_Code.Value = Trim(GComboCC.BoundText)
            ' The contract customer's company is set only when a contract code is chosen, and is
            ' cleared otherwise.
            .ContractCustomer_CompanyCode.Value = IIf(.ContractCustomer_Code.Value = "", "", GGC.CompanyCode.Value)
            ' The comment is saved as typed, not trimmed like the other fields.
            .Comment.Value = mskComment.Text
            .Mailing.Value = chkMailing.Checked
            .CommercialMailing.Value = chkCommercialMailing.Checked
            .ThirdPartMailing.Value = chkThirdPartMailing.Checked
            .NPAI.Value = chkNPAI.Checked
            .CardQuantity = IIf(optOneCard.Checked, DallaBex.GDeclaration.ECardQuantity.ECQOneCard, DallaBex.GDeclaration.ECardQuantity.ECQMoreCard)
        End With

        ' A new customer takes the code GetCode read, and the counter moves on once it is saved.
        If Create Then
            bRet = GGC.Client.AddNew(True)
            If bRet Then GGC.LastClientCode = GGC.LastClientCode + 1
        Else
            bRet = GGC.Client.Update(True)
        End If

        ' The photo is written only after the customer saved and only when it was replaced; code
        ' "C0001" gives PathPhoto\C0001.jpg.
        If bRet And ModifyPicture And Not picClient.Image Is Nothing Then
            storePathFile = GGC.PathPhoto & "\" & CliCode.Value & ".jpg"
            picClient.Image.Save(storePathFile, System.Drawing.Imaging.ImageFormat.Jpeg)
            ' The result of AddNewPicture replaces bRet, so a failure here keeps the sheet open.
            bRet = GGC.Client.AddNewPicture()
        End If
        Cursor = System.Windows.Forms.Cursors.Default

        If bRet Then
            Modify = False
            ModifyPicture = False
            ' Create is cleared once saved, so cmdCancel_Click no longer blanks CliCode.
            Create = False
            Close()
        Else
            ' On failure the sheet stays open with the values typed.
            GUI.GErrorMessage.Display(GGC.Error)
        End If
    End Sub

    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
        ' A customer that was never saved has no code for the caller.
        If Create Then CliCode.Value = ""
        ' Closes without saving anything typed.
        Close()
    End Sub

    Private Sub cmdHelp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdHelp.Click
        ' The help topic opens attached to this form's window handle.
        MHelp.DisplayTopic(Me.Handle.ToInt32, "SydeLor_Client.htm")
    End Sub

    ''' <summary>The photo editor of the suite takes the customer's photo; each photo it gives replaces the sheet's.</summary>
    Private Sub cmdCapture_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCapture.Click
        Dim Photo As Torvozo.AddOnMIREREX.ControlPhoto

        Photo = Torvozo.AddOnMIREREX.PhotoAddOn.ShowPhotoWindow(Me, picClient.Image)
        ' A handler is added on each click, so each photo window opened sends its changes to this
        ' sheet.
        AddHandler Photo.PhotoChanged, AddressOf Photo_PhotoChanged
    End Sub

    Private Sub Photo_PhotoChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        ' The sender is the photo window, whose photo replaces the sheet's and marks both flags
        ' for cmdOK_Click.
        picClient.Image = CType(sender, Torvozo.AddOnMIREREX.ControlPhoto).Photo
        Modify = True
        ModifyPicture = True
        UpdateContext()
    End Sub

    ''' <summary>A contract customer with a customer type gives the sheet that type.</summary>
    Private Sub LoadInfoCC()
        Dim CC As New GData.GContractCustomer
        Dim Code As New GBasic.GBString

        ' An empty contract code leaves the customer type unchanged, and so does a contract
        ' customer without a type.
        Code.Value = Trim(GComboCC.BoundText)
        If Code.Value <> "" AndAlso GD.FindContractCustomer(GGC.CompanyCode, Code, CC) AndAlso CC.CustomerType.Value <> "" Then
            GComboCType.BoundText = CC.CustomerType.Value
        End If
    End Sub
#End Region

End Class
