' Partial code of the client form that drives its badge-history grid, its sales grid, the card
' combo used for consumption, and the miles tab. On the miles tab, the operation-date mask and
' criterion combo feed WhereMilesClause. That clause is shared by makeReqMiles for the list,
' CountMilesReq for the row count and UpdateMilesAmount for the total, so all three always see the
' same filter. On the sales grid, GetProductFilterForSelectedSale resolves the selected row's
' ticket and price group; both UpdateContextSendPhotoControl and cmdSendPhotoControl_Click depend
' on it to decide whether the stored client photo can be copied into the shared control folder.
' Sort state lives in the ColOrder/DescOrder and ColMOrder/DescMOrder fields, and edits set the
' Modify flag.
Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic.Compatibility
Partial Friend Class mdiClient
	Inherits System.Windows.Forms.Form
	
	''' <summary>
	''' Numeric comparison codes held in GEcboMOpeCrit.BoundText; WhereMilesClause converts them
	''' with CShort and hands them to CritereChoiced, and cmdMClean_Click resets the combo to 4.
	''' </summary>
	Private Enum ECritereList
		ECLInf = 0
		ECLInfEgal = 1
		ECLSup = 2
		ECLSupEgal = 3
		ECLEgal = 4
		ECLDiff = 5
	End Enum
	
    ''' <summary>
    ''' Message indices passed with group 23 to MMessage.FindMessage, so each member's numeric value
    ''' selects a text. Members number from 0 implicitly, so inserting or reordering one shifts
    ''' every later value and changes which message is shown.
    ''' </summary>
    Private Enum ELabel
        ETitle
        EfraCode
        ElblCode
        EcmdCreate
        ElblName
        ElblSurname
        EfraSexe
        EoptFeminin
        EoptMasculin
        ElblBirthDate
        ElblTel
        ElblFax
        ElblMail
        EfraAd
        ElblPostCode
        ElblTown
        ElblCountry
        EcmdOK
        EcmdCancel
        EcmdHelp
        ElblNationality
        ElblIdentity
        ElblIdentType
        ElblIdentNum
        EcmdCapture
        ElblCC
        ENew
        ElblCustomerType
        EErrConfigTitle
        EErrPFNotFound
        EErrSupportNotFound
        EErrPrinterNotFound
        EErrNoSupport
        ETab0
        ETab1
        ETab2
        EColNumBadge
        EColCreationDate
        EColDeliveryDate
        EColValid
        EColCauseDate
        EColCause_ListCode
        ETab3
        EColAccountingDate
        EColOperationDate
        EColTicket
        EColQuantity
        EColUnitPrice
        EColTaxRate
        EColAmount
		ElblHT
		ElblTVA
		ElblTTC
		EcmdList
		EcmdClean
		EcmdUpdate
		ElblCRef
		EcmdAllocate
		EColPriceGroupCode
		EchkMailing
		EColEndValidityDate
		ElblHeading
		ElblMobil
		''' <summary>
		''' Forced to 64 although the previous member, ElblMobil, is 62, so 63 is skipped and
		''' ElblNumCard continues at 65.
		''' </summary>
		EchkNPAI = 64
		ElblNumCard
		EcmdBlock
		EColCardSystem
		EColCardType
		EColContractLoyalty
		EErrSPNotFound
		''' <summary>
		''' Forced to 72 after EErrSPNotFound at 70, so 71 is skipped and ELlblSerialNum becomes 73.
		''' </summary>
		ETab5 = 72
		ELlblSerialNum
		ELfraPeriod
		ELlblDeb
		ELlblFin
		ELcmdConso
		EcmdUnblock
		ELblConfirmationTitle
		ELblConfirmation
		EcmdClone
		ELlblNumCtrl
		EInfoBullCard
		EInfoBullPeriod
		ELlblCashdesk
		EmsgNeverRideTitle
		EmsgNeverRide
		EAleadyAffectedBadge
		ConfirmDeleteValidCard
		ConfirmDeleteCard
		EoptOneCard
		EoptMoreCard
		EColFavourite
		EMilesInitialAmount
		ETab6
		ElblMilesAmount
		EColMilesLabel
		EColMilesCredit
		EColMilesDebit
		ErrInvalidPicture
		EchkCommercialMailing
		EchkThirdPartMailing
		EgrpMailing
        SendControlPhotoSuccess
        SendControlPhotoFail
        cmdSendControlPhoto
    End Enum

    ''' <summary>
    ''' The meaning of a double-click depends on GGlobal.WindowMode. Search mode ignores it. List,
    ''' client, sale and reservation modes behave like pressing Update when that button is enabled.
    ''' Badge-history mode selects the card under the cursor and closes the form.
    ''' </summary>
    Private Sub TDBGridHisto_DblClick(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles TDBGridHisto.DoubleClick
        Dim Code As New GBasic.GBString
        Dim BadgeHisto As New DallaBex.GBadgeHisto
        ' Nothing is done on an empty grid.
        If TDBGridHisto.VisibleRows > 0 Then
            Select Case GGlobal.WindowMode
                Case DallaBex.GDeclaration.ECallMode.ECMSearch
                    'Do Nothing
                Case DallaBex.GDeclaration.ECallMode.ECMList, DallaBex.GDeclaration.ECallMode.ECMClient, DallaBex.GDeclaration.ECallMode.ECMSale, DallaBex.GDeclaration.ECallMode.ECMReservation
                    If cmdUpdate.Enabled Then
                        Call cmdUpdate_Click(cmdUpdate, New System.EventArgs())
                    End If
                Case DallaBex.GDeclaration.ECallMode.ECMBadgeHisto
                    ' A negative bookmark means no current row, so there is no code to read.
                    If TDBGridHisto.Bookmark >= 0 Then
                        ' Column 0 holds the badge code used for the lookup.
                        Code.Value = TDBGridHisto.Columns(0).Text
                        ' The card is accepted only if it is found, is flagged valid, and has no
                        ' end date or an end date of today or later. For example, a card that
                        ' expired yesterday is rejected and the form stays open. AndAlso stops
                        ' evaluation when FindBadgeHisto fails.
                        If DallaBexGGCGlobal_definst.GGC.FindBadgeHisto(DallaBexGGCGlobal_definst.GGC.CompanyCode, Code, BadgeHisto) AndAlso BadgeHisto.Valid.Value And (BadgeHisto.EndValidityDate.DateIsNull Or BadgeHisto.EndValidityDate.Value >= Today) Then
                            DallaBexGGCGlobal_definst.GGC.Client.CurrentBadgeHisto = BadgeHisto
                            If DallaBexGGCGlobal_definst.GGC.DelPrintClient Or DallaBexGGCGlobal_definst.GGC.OpenClient Then
                                Me.Close()
                            Else
                                ' Records that the client list should close too; when
                                ' DelPrintClient or OpenClient is set, the form closes without
                                ' this flag.
                                bCloseClientList = True
                                Me.Close()
                            End If
                        End If
                    End If
            End Select
        End If
    End Sub


    Private Sub TDBGridHisto_RowColChange(ByVal eventSender As Object, ByVal eventArgs As C1.Win.C1TrueDBGrid.RowColChangeEventArgs) Handles TDBGridHisto.RowColChange
        ' Context is refreshed only when the grid reports a previous row index of 0 or more.
        If eventArgs.LastRow >= 0 Then
            UpdateContext()
            UpdateContextBadgeHisto()
        End If
    End Sub

    Private Sub TDBGridHisto_SelChange(ByVal eventSender As Object, ByVal eventArgs As C1.Win.C1TrueDBGrid.CancelEventArgs) Handles TDBGridHisto.SelChange
        UpdateContext()
    End Sub

    ''' <summary>
    ''' Display-only formatting by column index: 0 and 1 become dd/mm/yyyy dates, 5 and 7 use the
    ''' main currency, and 6 gets two decimals with a literal percent sign. The backslash keeps %
    ''' from scaling, so 5.5 shows as "5.50 %".
    ''' </summary>
    Private Sub TDBGridSale_FormatText(ByVal eventSender As Object, ByVal eventArgs As C1.Win.C1TrueDBGrid.FormatTextEventArgs) Handles TDBGridSale.FormatText
        If eventArgs.ColIndex = 0 Then
            eventArgs.Value = VB6.Format(eventArgs.Value, "dd/mm/yyyy")
        End If
        If eventArgs.ColIndex = 1 Then
            eventArgs.Value = VB6.Format(eventArgs.Value, "dd/mm/yyyy")
        End If
        If eventArgs.ColIndex = 7 Or eventArgs.ColIndex = 5 Then
            eventArgs.Value = GDataGDGlobal_definst.GD.MainCurrency.FormatCurr(eventArgs.Value)
        End If
        If eventArgs.ColIndex = 6 Then
            eventArgs.Value = VB6.Format(eventArgs.Value, "##0.00 \%")
        End If
    End Sub

    Private Sub TDBGridSale_HeadClick(ByVal eventSender As Object, ByVal eventArgs As C1.Win.C1TrueDBGrid.ColEventArgs) Handles TDBGridSale.HeadClick
        ' Sorting is refused while either date filter holds text that is neither blank, the
        ' no-date placeholder, nor a parsable date.
        If Not String.IsNullOrEmpty(Trim(mskOpeDate.Text)) And mskOpeDate.Text <> GUIGUIGlobal_definst.GU.NODATE And Not IsDate(Trim(mskOpeDate.Text)) Then Exit Sub
        If Not String.IsNullOrEmpty(Trim(mskAccDate.Text)) And mskAccDate.Text <> GUIGUIGlobal_definst.GU.NODATE And Not IsDate(Trim(mskAccDate.Text)) Then Exit Sub
        ' Only these six columns are sortable; clicks on other headers are ignored.
        If eventArgs.ColIndex = 0 Or eventArgs.ColIndex = 1 Or eventArgs.ColIndex = 2 Or eventArgs.ColIndex = 3 Or eventArgs.ColIndex = 6 Or eventArgs.ColIndex = 7 Then
            ' Clicking the current sort column again toggles the direction; clicking a new column
            ' resets DescOrder to False.
            If eventArgs.ColIndex = ColOrder Then
                DescOrder = Not DescOrder
            Else
                DescOrder = False
            End If
            ColOrder = eventArgs.ColIndex
            MyListSale.Req = Me.makeReqSale(eventArgs.ColIndex)
            MyListSale.Refresh()
            ' The refresh can change the selected row, so the send-photo button state is
            ' recomputed.
            UpdateContextSendPhotoControl()
        End If
    End Sub

    ''' <summary>
    ''' Fills cboNumCard with every badge of the current client and company, marking each with
    ''' picValid or picBlock from its Valid column. The combo text is then set to the valid badge
    ''' read last, so with several valid cards the last one returned wins.
    ''' </summary>
    Private Sub LoadComboConso()
        Dim oRs As GBasic.GMDBResultSet = Nothing
        Dim CardIsDefault As New GBasic.GBString()
        Dim CardNumber As New GBasic.GBString
        Dim rdoInternChecked As Integer
        Dim NewVal As MSComctlLib.ComboItem
        Dim req As String

        req = "SELECT NumBadge, Valid FROM BadgeHisto"
        req = req & " WHERE CompanyCode" & DallaBexGGCGlobal_definst.GGC.CompanyCode.VBtoSQLEgal
        req = req & " AND Client_Code" & CliCode.VBtoSQLEgal

        If DallaBexGGCGlobal_definst.GGC.ExecuteQueryWithResult(req, oRs, rdoInternChecked) Then
            Do While Not oRs.EOF
                CardNumber.SQLToVB(oRs.rdoColumns("NumBadge").Value)

                NewVal = cboNumCard.ComboItems.Add(, , CardNumber.Value)
                With NewVal
                    .Text = CardNumber.Value
                    If CBool(oRs.rdoColumns("Valid").Value) Then
                        .Image = "picValid"
                        CardIsDefault.Value = CardNumber.Value
                    Else
                        .Image = "picBlock"
                    End If
                End With

                CardNumber = New GBasic.GBString()
                oRs.MoveNext()

            Loop
            cboNumCard.Text = CardIsDefault.Value
        End If
        ' The result set is closed whenever one was assigned, including when the query reported
        ' failure.
        If oRs IsNot Nothing Then
            oRs.Close
        End If

    End Sub

    Private Sub UpdateConso()
        Dim DateIsOk As Boolean
        With GUIGUIGlobal_definst.GU
            ' Or does not short-circuit, so IsPeriodFieldValid runs on every call. The period also
            ' counts as acceptable when both dates are blank or the placeholder.
            DateIsOk = .IsPeriodFieldValid(mskDateDeb.Text, mskDateEnd.Text, lblDeb, lblEnd) Or ((mskDateDeb.Text = GUIGUIGlobal_definst.GU.NODATE Or mskDateDeb.Text = "") And (mskDateEnd.Text = GUIGUIGlobal_definst.GU.NODATE Or mskDateEnd.Text = ""))
        End With

        ' Usage only needs a card; consumption also needs an acceptable period.
        cmdUsing.Enabled = (cboNumCard.Text <> "")
        cmdConso.Enabled = DateIsOk And (cboNumCard.Text <> "")
    End Sub

    ''' <summary>
    ''' Returns s followed by a hyphen; s itself is not modified despite ByRef.
    ''' </summary>
    Private Function AddSeparator(ByRef s As String) As String
        AddSeparator = s & "-"
    End Function


    ''' <summary>
    ''' Adds a one-time gift of miles for a new mile card. The amount comes from the card's
    ''' management model, found by company, card type and contract.
    ''' </summary>
    Private Function AddInitialMilesAmount(ByVal BadgeHisto As DallaBex.GBadgeHisto) As Boolean
        ' Defaults to True, so every case where no gift is due counts as success; only a failing
        ' Add returns False.
        AddInitialMilesAmount = True
        Dim cardMngmtInfo As GBCard.GCardManagementModel = Nothing
        If DallaBexGGCGlobal_definst.GGC.Client IsNot Nothing AndAlso BadgeHisto IsNot Nothing AndAlso GCardGCGlobal_definst.GC.FindManagementModel(BadgeHisto.CompanyCode.Value, BadgeHisto.CardType, BadgeHisto.ContractCode.Value, cardMngmtInfo) Then
            Dim initialAmount As Integer = cardMngmtInfo.GetInitialAmount
            ' A zero or negative initial amount in the model means no gift.
            If initialAmount > 0 Then
                ' The gift applies only to mile cards without a miles owner, and only while the
                ' client has no mile history at all. For example, with a model amount of 100, a
                ' client's first such card creates one +100 row; a later card finds that row and
                ' is skipped.
                If BadgeHisto.CardType = GData.GDeclaration.ECardType.CT_MILE AndAlso String.IsNullOrEmpty(BadgeHisto.MilesOwner_Code.Value) AndAlso Not DallaBexGGCGlobal_definst.GGC.Client.ExistAtLeastOneMileHisto Then
                    ' The row is stamped with the current user and cash desk codes, and the
                    ' company code also fills the user and cash-desk company fields. Its label is
                    ' the localized EMilesInitialAmount message.
                    AddInitialMilesAmount = (New DallaBex.GMileHisto() With {.ClientCode = New GBasic.GBString() With {.Value = DallaBexGGCGlobal_definst.GGC.Client.Code.Value},
                                         .CompanyCode = New GBasic.GBString With {.Value = DallaBexGGCGlobal_definst.GGC.Client.CompanyCode.Value},
                                         .Cun = New GBasic.GBString(),
                                         .UserCode = New GBasic.GBString() With {.Value = DallaBexGGCGlobal_definst.GGC.UserCode.Value},
                                         .UserCompanyCode = New GBasic.GBString With {.Value = DallaBexGGCGlobal_definst.GGC.CompanyCode.Value},
                                         .CashDeskCode = New GBasic.GBString() With {.Value = DallaBexGGCGlobal_definst.GGC.CashDeskCode.Value},
                                         .CashDeskCompanyCode = New GBasic.GBString With {.Value = DallaBexGGCGlobal_definst.GGC.CompanyCode.Value},
                                         .StockCode = New GBasic.GBString(),
                                         .ContractCode = New GBasic.GBString(),
                                         .OperationType = DallaBex.GDeclaration.EMileOperationType.EMOTGift,
                                         .Quantity = initialAmount,
                                         .Label = New GBasic.GBString() With {.Value = GGlobal.MMessage.FindMessage(23, ELabel.EMilesInitialAmount)}}).Add(True)
                End If
            End If
        End If
    End Function

    Private Sub mskMOpeDate_Change(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles mskMOpeDate.Change
        Dim IsValid As Boolean
        ' The placeholder counts as valid because it means "no date filter" in WhereMilesClause.
        IsValid = GUIGUIGlobal_definst.GU.IsDateFieldValid(mskMOpeDate.Text) Or mskMOpeDate.Text = GUIGUIGlobal_definst.GU.NODATE
        ' Disabling the list button keeps an unparsable date away from the CDate call in
        ' WhereMilesClause.
        cmdMList.Enabled = GUIGUIGlobal_definst.GU.IsFieldValid(IsValid, lblMOpeDate)
    End Sub

    Private Sub mskMOpeDate_Enter(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles mskMOpeDate.Enter
        ' Making list the default button lets Enter in the date field run the filter.
        VB6.SetDefault(Me.cmdMList, True)
    End Sub

    Private Sub cmdMList_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdMList.Click
        If SSTab.SelectedIndex = TABMILES Then
            Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
            ' The list is rebuilt sorted on column 0, while the direction keeps the current
            ' DescMOrder value.
            MyListMiles.Req = Me.makeReqMiles(0S)
            MyListMiles.Refresh()

            ' The total is recomputed with the same filter as the list, so the label matches the
            ' rows shown.
            UpdateMilesAmount()
            UpdateContext()

            Me.Cursor = System.Windows.Forms.Cursors.Default
        End If
    End Sub

    Private Sub cmdMClean_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdMClean.Click
        If SSTab.SelectedIndex = TABMILES Then
            ' Resetting to 4 and to the placeholder removes the date filter before the list is
            ' rerun.
            GEcboMOpeCrit.BoundText = ECritereList.ECLEgal
            mskMOpeDate.Text = GUIGUIGlobal_definst.GU.NODATE
            cmdMList_Click(cmdMList, New System.EventArgs)
        End If
    End Sub

    Private Sub TDBGridMiles_FormatText(ByVal sender As Object, ByVal eventArgs As C1.Win.C1TrueDBGrid.FormatTextEventArgs) Handles TDBGridMiles.FormatText
        If eventArgs.ColIndex = 0 Then
            eventArgs.Value = VB6.Format(eventArgs.Value, "dd/mm/yyyy")
        End If
    End Sub

    Private Sub TDBGridMiles_HeadClick(ByVal sender As Object, ByVal eventArgs As C1.Win.C1TrueDBGrid.ColEventArgs) Handles TDBGridMiles.HeadClick
        ' The same date guard as for the sales grid, so that WhereMilesClause never receives an
        ' unparsable date.
        If Not String.IsNullOrEmpty(Trim(mskMOpeDate.Text)) And mskMOpeDate.Text <> GUIGUIGlobal_definst.GU.NODATE And Not IsDate(Trim(mskMOpeDate.Text)) Then Exit Sub

        ' Only date (0) and label (1) are sortable, because makeReqMiles only knows those two
        ' ORDER BY columns.
        If eventArgs.ColIndex = 0 Or eventArgs.ColIndex = 1 Then
            If eventArgs.ColIndex = ColMOrder Then
                DescMOrder = Not DescMOrder
            Else
                DescMOrder = False
            End If
            ColMOrder = eventArgs.ColIndex
            MyListMiles.Req = Me.makeReqMiles(eventArgs.ColIndex)
            MyListMiles.Refresh()
        End If
    End Sub

    ''' <summary>
    ''' Sets up the miles grid: newest operations first by default, single selection, and the
    ''' connection from GGC.DSN. The column DataFields must match the aliases produced by
    ''' makeReqMiles.
    ''' </summary>
    Private Sub InitListMiles()

        ColMOrder = 0
        DescMOrder = True

        MyListMiles.List = TDBGridMiles
        ' TLMiles is the grid object as seen through the list wrapper, and is used below for
        ' column setup.
        TLMiles = MyListMiles.List
        MyListMiles.MultipleSelect = False
        MyListMiles.Req = Me.makeReqMiles(ColMOrder)
        MyListMiles.bResetGrid = False
        MyListMiles.Init(DallaBexGGCGlobal_definst.GGC.DSN)

        ' Grid order is date, label, user, debit, credit, even though the assignments are written
        ' out of order.
        TLMiles.Columns.Item(0).DataField = "OperationDate"
        TLMiles.Columns.Item(2).DataField = "UserCode"
        TLMiles.Columns.Item(1).DataField = "Label"
        TLMiles.Columns.Item(3).DataField = "Debit"
        TLMiles.Columns.Item(4).DataField = "Credit"

        ' Colours the date column header like the date filter field.
        TLMiles.Splits(0).DisplayColumns(0).HeadingStyle.BackColor = mskMOpeDate.BackColor

        UpdateContext()
    End Sub

    ''' <summary>
    ''' Splits each mile row into a debit or credit column with a UNION. For example, Quantity -30
    ''' yields Debit 30 with an empty Credit, while 50 yields Credit 50; zero lands in Credit. The
    ''' parameter shadows the ColMOrder field, and callers only ever pass 0 or 1. DescMOrder is
    ''' still read from the field.
    ''' </summary>
    Private Function makeReqMiles(ByRef ColMOrder As Object) As String
        Dim Req As String
        Req = "(SELECT OperationDate,UserCode,Label,ABS(Quantity) AS Debit,'' AS Credit"
        Req = Req & WhereMilesClause() & " AND Quantity<0)"
        Req = Req & " UNION "
        Req = Req & "(SELECT OperationDate,UserCode,Label,'' AS Debit,Quantity AS Credit"
        Req = Req & WhereMilesClause() & " AND Quantity>=0)"
        ' ORDER BY applies to the whole UNION result, not to either half.
        Req = Req & " ORDER BY "
        Select Case ColMOrder
            Case 0S
                Req = Req & "OperationDate"
            Case 1S
                Req = Req & "Label"
        End Select

        Req = Req & IIf(DescMOrder = True, " DESC", " ASC")
        makeReqMiles = Req
    End Function


    ''' <summary>
    ''' Builds the FROM and WHERE text shared by the list, count and sum queries: company and client
    ''' always, plus an optional operation-date condition.
    ''' </summary>
    Private Function WhereMilesClause() As String
        Dim Req As String
        Req = " FROM MileHisto"
        Req = Req & " WHERE CompanyCode" & DallaBexGGCGlobal_definst.GGC.CompanyCode.VBtoSQLEgal
        Req = Req & " AND ClientCode" & CliCode.VBtoSQLEgal
        ' The date condition is added only for non-blank text other than the placeholder. CDate
        ' below assumes the text parses, which the callers' guards ensure.
        If Not String.IsNullOrEmpty(Trim(mskMOpeDate.Text)) And mskMOpeDate.Text <> GUIGUIGlobal_definst.GU.NODATE Then
            ' The OperationDate column is passed through the converter for the current base type,
            ' so the comparison is done in that database's date form.
            Req = Req & " AND " & GBasicGBGlobal_definst.GB.SQLConverter.GCDate(DallaBexGGCGlobal_definst.GGC.BaseType, GBasicGBGlobal_definst.GB.SQLConverter.GConvertDate(DallaBexGGCGlobal_definst.GGC.BaseType, "OperationDate"))
            Req = Req & CritereChoiced(CShort(GEcboMOpeCrit.BoundText)) & (New GBasic.GBDate(CDate(Trim(mskMOpeDate.Text)))).DateVBtoSQL(DallaBexGGCGlobal_definst.GGC.BaseType)
        End If
        WhereMilesClause = Req
    End Function

    ''' <summary>
    ''' Shows the net miles balance for the current filter. For example, rows of +100 and -30 give
    ''' 70.
    ''' </summary>
    Private Sub UpdateMilesAmount()
        Dim req As String
        Dim Amount As GBasic.GBDouble
        Dim rs As GBasic.GMDBResultSet = Nothing
        Dim rdoInternChecked As Integer
        ' Counting first avoids reading SUM over zero rows, which SQL returns as NULL; in that
        ' case the label is simply "0".
        If CountMilesReq() > 0 Then
            req = "SELECT SUM(Quantity) AS TotalQuantity" & WhereMilesClause()
            Amount = New GBasic.GBDouble
            If DallaBexGGCGlobal_definst.GGC.ExecuteQueryWithResult(req, rs, rdoInternChecked) = True Then
                ' The value is copied only when rdoInternChecked is nonzero; otherwise the new
                ' GBDouble's own value is displayed.
                If rdoInternChecked Then
                    Amount.Value = rs.rdoColumns("TotalQuantity").Value
                End If
            End If
            lblMilesValue.Text = Amount.Value
            If rs IsNot Nothing Then
                rs.Close
            End If
        Else
            lblMilesValue.Text = "0"
        End If
    End Sub

    ''' <summary>
    ''' Returns the number of mile rows matching the current filter, or 0 when the query fails.
    ''' </summary>
    Private Function CountMilesReq() As Integer
        Dim req As String
        Dim rs As GBasic.GMDBResultSet = Nothing
        Dim rdoInternChecked As Integer
        req = "SELECT COUNT(*) AS Nbr" & WhereMilesClause()
        If DallaBexGGCGlobal_definst.GGC.ExecuteQueryWithResult(req, rs, rdoInternChecked) = True Then
            CountMilesReq = rs.rdoColumns("Nbr").Value

        Else
            CountMilesReq = 0
        End If
        If rs IsNot Nothing Then
            rs.Close
        End If
    End Function

    Private Sub chkCommercialMailing_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkCommercialMailing.CheckedChanged
        ' Any mailing-consent change marks the client as modified before the context is refreshed.
        Modify = True
        UpdateContext()
    End Sub

    Private Sub chkThirdPartMailing_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkThirdPartMailing.CheckedChanged
        Modify = True
        UpdateContext()
    End Sub

    Private Sub TDBGridSale_RowColChange(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.RowColChangeEventArgs) Handles TDBGridSale.RowColChange
        UpdateContextSendPhotoControl()
    End Sub

    ''' <summary>
    ''' Enables the send-photo button only when every check passes: the button is visible, the grid
    ''' has rows, the client has a picture, and the row's ticket usage in column 4 is PersonalPhoto.
    ''' The row must also resolve to a product filter that access control reports as controlled. A
    ''' hidden button is left unchanged.
    ''' </summary>
    Private Sub UpdateContextSendPhotoControl()
        If Not cmdSendPhotoControl.Visible Then Exit Sub
        If TDBGridSale.VisibleRows <= 0 OrElse picClient.Image Is Nothing Then
            cmdSendPhotoControl.Enabled = False
            Exit Sub
        End If

        If CInt(TDBGridSale.Columns(4).Value) <> GData.GDeclaration.ETicketCodeUsage.PersonalPhoto Then
            cmdSendPhotoControl.Enabled = False
            Exit Sub
        End If

        Dim productFilter As GSDControl.GProductFilter = GetProductFilterForSelectedSale()
        If productFilter Is Nothing Then
            cmdSendPhotoControl.Enabled = False
            Exit Sub
        End If

        ' Prevent send photo for card that is not send control
        cmdSendPhotoControl.Enabled = GSDControl.GAccessControl.CurrentAccessControl.IsProductControlled(productFilter)
    End Sub

    ''' <summary>
    ''' Resolves the selected sale row into a product filter. The ticket code is the text of column
    ''' 3 up to the first space, so "ABC label" gives "ABC". The price group code comes from column
    ''' 2. Returns Nothing on an empty grid or if either lookup fails.
    ''' </summary>
    Private Function GetProductFilterForSelectedSale() As GSDControl.GProductFilter
        If TDBGridSale.VisibleRows <= 0 Then Return Nothing

        Dim ticketCode As String = TDBGridSale.Columns(3).Text.Split(" "c)(0)
        Dim tcu As New GBasic.GTicketCodeUsage(DallaBexGGCGlobal_definst.GGC.CompanyCode.Value, ticketCode)
        Dim ticket As GData.GTicket = GData.GDataProxy.GetTicket(tcu)
        If ticket Is Nothing Then Return Nothing

        Dim priceGroup As GData.GPriceGroup = GData.GDataProxy.GetPriceGroup(New GBasic.GCodeAndCompany(TDBGridSale.Columns(2).Text, DallaBexGGCGlobal_definst.GGC.CompanyCode.Value))

        If priceGroup Is Nothing Then Return Nothing

        Dim productFilter As New GSDControl.GProductFilter
        With productFilter
            .Ticket = ticket
            .TicketUsage = tcu.Usage
            .PriceGroup = priceGroup
        End With

        Return productFilter
    End Function


    ''' <summary>
    ''' Copies the stored client photo into the shared Photo\Control folder under a name built from
    ''' the sale. Each check that fails shows the fail message with a detail line and stops, so no
    ''' file is copied.
    ''' </summary>
    Private Sub cmdSendPhotoControl_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSendPhotoControl.Click
        Dim productFilter As GSDControl.GProductFilter = GetProductFilterForSelectedSale()
        If productFilter Is Nothing Then
            ShowErrorSendControlPhoto("Product or PriceGroup not found") : Exit Sub
        End If

        If Not GBasicGBGlobal_definst.GB.FileIsAccessible(storePathFile) Then
            ShowErrorSendControlPhoto("Photo not found") : Exit Sub
        End If

        ' Columns 8 and 9 hold the cash-state reference and internal reference that identify the
        ' sale operation.
        Dim cashState_code_InternalRef As String = TDBGridSale.Columns(8).Text
        Dim cashState_InternalRef As Double = TDBGridSale.Columns(9).Value
        Dim cso As New DallaBex.GClientSaleOperation
        If Not DallaBexGGCGlobal_definst.GGC.FindClientSaleOperation(DallaBexGGCGlobal_definst.GGC.CompanyCode, New GBasic.GBString(cashState_code_InternalRef), cashState_InternalRef, cso) Then
            ShowErrorSendControlPhoto("ClientSaleOperation not found") : Exit Sub
        End If
        ' An end validity date is required because it is part of the photo file name.
        If cso.EndValidityDate.DateIsNull Then
            ShowErrorSendControlPhoto("EndValidityDate is Null") : Exit Sub
        End If

        ' Both identifiers come from the sale's extra-info rows with order number 1.
        Dim photoUPID = FindMoreInfo(cashState_code_InternalRef, cashState_InternalRef, "UPID", 1)
        Dim photoCTNUM = FindMoreInfo(cashState_code_InternalRef, cashState_InternalRef, "CTNUM", 1)

        If String.IsNullOrEmpty(photoUPID) Or String.IsNullOrEmpty(photoCTNUM) Then
            ShowErrorSendControlPhoto("UPID or CTNUM not found") : Exit Sub
        End If

        Dim photoFileName As String = GDataGDGlobal_definst.GD.PhotoFileName(photoUPID, photoCTNUM, productFilter.Ticket, productFilter.TicketUsage, cso.EndValidityDate.Value, 0)

        If String.IsNullOrEmpty(photoFileName) Then
            ' An empty name is reported using the text from GB.Error.
            ShowErrorSendControlPhoto(GBasicGBGlobal_definst.GB.Error.ToString) : Exit Sub
        End If

        Dim destFilePath As String = IO.Path.Combine(GDataGDGlobal_definst.GD.GSharedPath, "Photo\Control\" & photoFileName)
        Try
            ' Overwrite is on, so sending again replaces an existing file of the same name.
            IO.File.Copy(storePathFile, destFilePath, True)
        Catch ex As Exception
            ShowErrorSendControlPhoto(ex.Message) : Exit Sub
        End Try

        MsgBox(GGlobal.MMessage.FindMessage(23, ELabel.SendControlPhotoSuccess), MsgBoxStyle.Information, Me.Text)
    End Sub

    Private Sub ShowErrorSendControlPhoto(ByVal msg As String)
        ' The localized fail message comes first, then the specific reason on a new line.
        MsgBox(GGlobal.MMessage.FindMessage(23, ELabel.SendControlPhotoFail) & vbCrLf & msg, vbExclamation, Me.Text)
    End Sub


    ''' <summary>
    ''' Reads one Info value attached to a sale operation, matched by company, cash-state reference,
    ''' internal reference, info code and order number. Returns Nothing when the query fails or no
    ''' row matches; otherwise it takes the first row.
    ''' </summary>
    Private Function FindMoreInfo(ByVal cashState_InternalRef As String, ByVal internalRef As Double, moreInfoCode As String, ByVal numOrder As Integer) As String
        Dim req As String = " SELECT Info FROM ClientSaleMoreInfo" & _
                            " WHERE ClientSaleOperation_CompanyCode" & DallaBexGGCGlobal_definst.GGC.CompanyCode.VBtoSQLEgal & _
                            " AND ClientSaleOperation_CashStateRef" & GBasic.GBString.VBtoSQLEgal(cashState_InternalRef) & _
                            " AND ClientSaleOperation_InternalRef=" & New GBasic.GBDouble(internalRef).VBtoSQL & _
                            " AND MoreInfoCompanyCode" & DallaBexGGCGlobal_definst.GGC.CompanyCode.VBtoSQLEgal & _
                            " AND MoreInfoCode" & GBasic.GBString.VBtoSQLEgal(moreInfoCode) & _
                            " AND NumOrder=" & numOrder

        Dim oRs As GBasic.GMDBResultSet = Nothing
        If Not DallaBexGGCGlobal_definst.GGC.ExecuteQueryWithResultNoNbr(req, oRs) Then Return Nothing
        ' The result set is closed on both the empty and the found paths before returning.
        If oRs.EOF Then
            oRs.Close() : Return Nothing
        End If
        Dim Info As String = GBasic.GBString.ConvertFromSQL(oRs.rdoColumns("Info").Value)
        oRs.Close()

        Return Info
    End Function

    Private Sub mskAd4_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mskAd4.Change
        ' Editing this address line marks the client as modified, like the other edit handlers.
        Modify = True
        UpdateContext()
    End Sub

End Class
