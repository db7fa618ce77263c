' Part of a client form that fills the badge history grid, builds the sale list query from the
' filter controls, sets captions from message group 23 and marks the form modified when client
' fields change. LoadHisto counts the client's BadgeHisto records, sizes BadgeRows to that count,
' fills one row per record and binds it to TDBGridHisto. InitListSale sets ColOrder and DescOrder
' and passes makeReqSale's SQL to MyListSale. makeReqSale and CountReq share WhereClause, so the
' listed rows and the count use the same filters. WhereClause reads the date and tax filters
' through CritereChoiced. CliCode is the client key for the count, the badge lookup and every sale
' filter.
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Partial Friend Class mdiClient
	Inherits System.Windows.Forms.Form
	
	''' <summary>
	''' Fills BadgeRows with one row per badge history record of CliCode. Edit first copies the current
	''' global client code into CliCode.
	''' </summary>
	Private Sub LoadHisto(Optional ByRef Edit As Boolean = False)
        Dim sSQL As String
        Dim CountResult As GBasic.GMDBResultSet = Nothing
        Dim Index As Integer
        Dim i As Integer
        Dim endValidDate As GBasic.GBDate
        Dim BadgeHisto As DallaBex.GBadgeHisto
        Dim B As GData.GInfoListItem
        Dim bRet As Boolean
        ' Stays -1 when no row matches CurrentNumBadge, and then no grid row is selected after
        ' binding.
        Dim lastBadgeIndex As Integer = -1

        bRet = True

        endValidDate = New GBasic.GBDate
        BadgeHisto = New DallaBex.GBadgeHisto
        B = New GData.GInfoListItem

        If Edit Then
            CliCode.Value = DallaBexGGCGlobal_definst.GGC.Client.Code.Value
        End If

        ' Filters on the same company and client pair that FindFirstBadgeHisto receives below, so
        ' the count matches the records the loop will write.
        sSQL = "SELECT COUNT(*) AS Nbr"
        sSQL = sSQL & " FROM BadgeHisto"
        sSQL = sSQL & " WHERE CompanyCode" & DallaBexGGCGlobal_definst.GGC.CompanyCode.VBtoSQLEgal
        sSQL = sSQL & " AND Client_Code" & CliCode.VBtoSQLEgal

        ' ExecuteQueryWithResult fills CountResult by reference, and bRet decides whether the Nbr
        ' column can be read.
        bRet = DallaBexGGCGlobal_definst.GGC.ExecuteQueryWithResult(sSQL, CountResult, Index)

        If bRet Then
            nbrBadge = CInt(CountResult.RDOColumns("Nbr").Value)
        Else
            'Là an affiche qu'il peux y avoir 0 badge pour un client crée par migration qui se sont desaffecté sans qu'il soit crée de badgehisto
            nbrBadge = 0
        End If

        BadgeRows = New GUI.GXArray
        ' BadgeRows gets exactly nbrBadge rows with columns 0 to 11, and the loop below writes one row per
        ' record that FindFirstBadgeHisto and FindNextBadgeHisto return, so this count must cover
        ' every record they return. A count of 0 gives an upper bound of -1 and an empty array.
        BadgeRows.Redim(0, nbrBadge - 1, 0, 11)

        i = 0

        ' The null date is the sentinel for the three optional dates below: a record date equal to
        ' it shows NODATE instead of a formatted date.
        endValidDate.SetDateNull()

        ' BadgeHisto is filled by reference, and the loop goes on for as long as the find calls
        ' return True.
        bRet = DallaBexGGCGlobal_definst.GGC.FindFirstBadgeHisto(DallaBexGGCGlobal_definst.GGC.CompanyCode, CliCode, BadgeHisto)

        ' These persist across loop passes and cache the last owner looked up, so consecutive
        ' cards of the same owner need only one FindClient call.
        Dim sName As String = Nothing
        Dim sOwnerCode As String = Nothing
        Dim sOwnerCompanyCode As String = Nothing
        Dim MilesClient As DallaBex.GClient

        While bRet
            If bRet Then
                BadgeRows.Value(i, CREF) = BadgeHisto.InternalRef.Value
                BadgeRows.Value(i, CFAVOURITE) = BadgeHisto.Favourite.Value
                BadgeRows.Value(i, CNUM) = BadgeHisto.NumBadge.Value
                BadgeRows.Value(i, CCDATE) = BadgeHisto.CreationDate.DateFormatString
                ' Example: a delivery date of 12 March gives its DateFormatString, and a null
                ' delivery date gives NODATE.
                If BadgeHisto.DeliveryDate.Value <> endValidDate.Value Then
                    BadgeRows.Value(i, CDDATE) = BadgeHisto.DeliveryDate.DateFormatString
                Else
                    BadgeRows.Value(i, CDDATE) = GUIGUIGlobal_definst.GU.NODATE
                End If
                If BadgeHisto.EndValidityDate.Value <> endValidDate.Value Then
                    BadgeRows.Value(i, CEDATE) = BadgeHisto.EndValidityDate.DateFormatString
                Else
                    BadgeRows.Value(i, CEDATE) = GUIGUIGlobal_definst.GU.NODATE
                End If
                ' A valid badge stores 0 in CVALID; any other badge stores the card status that
                ' GWGCI.CardStatus returns for its number, as an Integer.
                If BadgeHisto.Valid.Value Then
                    BadgeRows.Value(i, CVALID) = 0
                Else
                    BadgeRows.Value(i, CVALID) = CInt(GWGCI.CardStatus(BadgeHisto.NumBadge.Value))
                End If
                If BadgeHisto.CauseDate.Value <> endValidDate.Value Then
                    BadgeRows.Value(i, CBDATE) = BadgeHisto.CauseDate.DateFormatString
                Else
                    BadgeRows.Value(i, CBDATE) = GUIGUIGlobal_definst.GU.NODATE
                End If
                ' Looks up the cause label in the cause info list of the record's company, and
                ' B.Label is written whatever bRet holds. bRet is reassigned by FindNextBadgeHisto
                ' before the loop test, so this result never ends the loop.
                bRet = GDataGDGlobal_definst.GD.FindInfoListItem(BadgeHisto.CompanyCode, DallaBexGGCGlobal_definst.GGC.CConfig.InfoListCause, BadgeHisto.Cause_ListCode, B)
                BadgeRows.Value(i, CCAUSE) = B.Label.Value

                BadgeRows.Value(i, CCARDSYSTEM) = GetLabelCardSystem(BadgeHisto.CardSystemCode)

                ' A card type of 0 leaves the type column empty rather than asking
                ' GetCardTypeLabel for a label.
                If BadgeHisto.CardType <> 0 Then
                    BadgeRows.Value(i, CCARDTYPE) = GCardGCGlobal_definst.GC.GetCardTypeLabel(BadgeHisto.CardType)
                Else
                    BadgeRows.Value(i, CCARDTYPE) = ""
                End If

                ' The contract code is the default for this column, and the type-22 branch below
                ' may overwrite it with an owner name.
                BadgeRows.Value(i, CCONTRACTLOYALTY) = BadgeHisto.ContractCode.Value

                ' For card type 22, when both owner codes are set, the column shows the owner's
                ' name and code instead of the contract code.
                If BadgeHisto.CardType = 22 Then

                    If Not String.IsNullOrEmpty(BadgeHisto.MilesOwner_Code.Value) AndAlso _
                        Not String.IsNullOrEmpty(BadgeHisto.MilesOwner_CompanyCode.Value) Then

                        ' The first owner seen seeds the cache, so the comparison below then only
                        ' triggers a lookup while sName is still empty.
                        If sOwnerCode Is Nothing Then
                            sOwnerCode = BadgeHisto.MilesOwner_Code.Value
                        End If
                        If sOwnerCompanyCode Is Nothing Then
                            sOwnerCompanyCode = BadgeHisto.MilesOwner_CompanyCode.Value
                        End If

                        ' The last owner codes looked up are kept. FindClient runs again whenever this
                        ' record's owner differs from them or no name has been found yet. Name A,
                        ' surname B and code 42 give "A B (42)".
                        If sOwnerCode <> BadgeHisto.MilesOwner_Code.Value OrElse _
                            sOwnerCompanyCode <> BadgeHisto.MilesOwner_CompanyCode.Value OrElse _
                            String.IsNullOrEmpty(sName) Then

                            sOwnerCode = BadgeHisto.MilesOwner_Code.Value
                            sOwnerCompanyCode = BadgeHisto.MilesOwner_CompanyCode.Value
                            ' A new GClient for each lookup keeps fields from a previous owner out
                            ' of this result.
                            MilesClient = New DallaBex.GClient
                            ' When FindClient returns False, sName keeps whatever it held before,
                            ' and that value is written to the row.
                            If DallaBexGGCGlobal_definst.GGC.FindClient(BadgeHisto.MilesOwner_CompanyCode, BadgeHisto.MilesOwner_Code, MilesClient) Then
                                sName = MilesClient.Name.Value
                                If Not String.IsNullOrEmpty(MilesClient.SurName.Value) Then
                                    sName = sName & " " & MilesClient.SurName.Value
                                End If
                                sName = sName & " (" & MilesClient.Code.Value & ")"
                            End If

                        End If

                        BadgeRows.Value(i, CCONTRACTLOYALTY) = sName
                    End If

                End If

                ' When several rows carry CurrentNumBadge, the last one wins because each match
                ' overwrites lastBadgeIndex.
                If BadgeHisto.NumBadge.Value = CurrentNumBadge Then
                    lastBadgeIndex = i
                End If
            Else
                BadgeRows.Value(i, CREF) = 0
                BadgeRows.Value(i, CFAVOURITE) = False
                BadgeRows.Value(i, CNUM) = ""
                BadgeRows.Value(i, CCDATE) = GUIGUIGlobal_definst.GU.NODATE
                BadgeRows.Value(i, CDDATE) = GUIGUIGlobal_definst.GU.NODATE
                BadgeRows.Value(i, CEDATE) = GUIGUIGlobal_definst.GU.NODATE
                BadgeRows.Value(i, CVALID) = 0
                BadgeRows.Value(i, CBDATE) = GUIGUIGlobal_definst.GU.NODATE
                BadgeRows.Value(i, CCAUSE) = ""
                BadgeRows.Value(i, CCARDSYSTEM) = ""
                BadgeRows.Value(i, CCARDTYPE) = ""
                BadgeRows.Value(i, CCONTRACTLOYALTY) = ""
            End If

            ' i is the next row to write. It ends equal to the number of records read, which stays
            ' within the array only while the count covers them.
            i = i + 1

            ' Fresh objects for each pass keep a label or field from the previous record from
            ' carrying into the next one when a lookup fills nothing.
            B = New GData.GInfoListItem
            BadgeHisto = New DallaBex.GBadgeHisto
            bRet = DallaBexGGCGlobal_definst.GGC.FindNextBadgeHisto(BadgeHisto)
        End While

        ' Binding happens once, after the whole array is filled, so the grid shows every row in
        ' one refresh.
        BadgeRows.BindToGrid(TDBGridHisto)
        TDBGridHisto.Visible = True
        TDBGridHisto.Refresh()

        'surlignage dernier Badge lors du chargement horizontal
        If lastBadgeIndex >= 0 Then
            ' Example: if the third record read holds CurrentNumBadge, lastBadgeIndex is 2 and
            ' grid row 2 is selected.
            TDBGridHisto.Row = lastBadgeIndex
        End If

        ' Called after the grid is filled so the context update sees the loaded badge rows.
        UpdateContext()

        If i < 0 Then
            cmdAllocate.Enabled = False
            cmdUpdate.Enabled = False
        End If

        ' The count result set is closed whenever it was created, whether or not the query
        ' succeeded.
        If Not CountResult Is Nothing Then
            CountResult.Close()
        End If
    End Sub
	
	''' <summary>
	''' Prepares the sale list: default sort, query, DSN, and a mapping of each grid column to a
	''' field of the SELECT built by makeReqSale.
	''' </summary>
	Private Sub InitListSale()

		' ColOrder 1 sorts on OperationDate in makeReqSale, and DescOrder True makes that sort
		' descending, so the newest operations come first.
		ColOrder = 1
		DescOrder = True

		MyListSale.List = TDBGridSale
		MyListSale.MultipleSelect = False
		' The request is built now from ColOrder and DescOrder, so both must be set before this
		' line.
		MyListSale.Req = makeReqSale(ColOrder)
		MyListSale.bResetGrid = False

		MyListSale.Init(DallaBexGGCGlobal_definst.GGC.DSN)

		' Each DataField must match a column name or alias in makeReqSale's SELECT; column 3 reads
		' the computed Label alias.
		With TDBGridSale
			.Columns.Item(0).DataField = "AccountingDate"
			.Columns.Item(1).DataField = "OperationDate"
			.Columns.Item(2).DataField = "PriceGroupCode"
			.Columns.Item(3).DataField = "Label"
			.Columns.Item(4).DataField = "TicketQuantity"
			.Columns.Item(5).DataField = "TicketPrice"
			.Columns.Item(6).DataField = "RateTax"
			.Columns.Item(7).DataField = "Amount"
			.Columns.Item(8).DataField = "CashState_InternalRef"
			.Columns.Item(9).DataField = "InternalRef"

			' The heading colour of each filterable column matches the back colour of the control
			' that filters it.
			.Splits.Item(0).DisplayColumns.Item(0).HeadingStyle.BackColor = mskAccDate.BackColor
			.Splits.Item(0).DisplayColumns.Item(1).HeadingStyle.BackColor = mskOpeDate.BackColor
			.Splits.Item(0).DisplayColumns.Item(6).HeadingStyle.BackColor = GComboTax.BackColor
		End With

		UpdateContext()

	End Sub

    ''' <summary>
    ''' Builds the full sale query: the SELECT list, WhereClause's FROM and WHERE, then an ORDER BY
    ''' chosen from the clicked column index.
    ''' </summary>
    Private Function makeReqSale(ByRef ColOrder As Object) As String
        Dim sSql As String

        sSql = "SELECT AccountingDate,OperationDate,PriceGroupCode,"
        ' Label joins the trimmed TicketCode, TicketUsage converted to text for the database type,
        ' a space and the trimmed TicketLabel. Example: code A, usage 2 and label Adult give "A2
        ' Adult".
        sSql = sSql & "LTRIM(RTRIM(TicketCode))+"
        sSql = sSql & "LTRIM(RTRIM(" & GBasicGBGlobal_definst.GB.SQLConverter.GCStr(DallaBexGGCGlobal_definst.GGC.BaseType, "TicketUsage")
        sSql = sSql & "))+' '+LTRIM(RTRIM(TicketLabel)) AS Label,"
        ' The internal refs are qualified with C, the ClientSaleOperation alias declared in
        ' WhereClause; the grid keeps them in columns 8 and 9.
        sSql = sSql & "TicketQuantity,TicketPrice,RateTax,Amount, C.CashState_InternalRef, C.InternalRef"
        ' The FROM and WHERE come from WhereClause, which CountReq also uses, so the list and its
        ' count always apply the same filters.
        sSql = sSql & WhereClause()

        sSql = sSql & " ORDER BY"

        ' Column indexes 0, 1, 2, 3, 6 and 7 each map to a sort key; index 3 sorts on the three
        ' fields that make up Label.
        Select Case ColOrder
            Case 0
                sSql = sSql & " AccountingDate"
            Case 1 'V110
                sSql = sSql & " OperationDate"
            Case 2
                sSql = sSql & " PriceGroupCode"
            Case 3
                sSql = sSql & " TicketCode,TicketUsage,TicketLabel"
            Case 6
                sSql = sSql & " RateTax"
            Case 7
                sSql = sSql & " Amount"
        End Select

        sSql = sSql & IIf(DescOrder, " DESC", " ASC")

        makeReqSale = sSql

    End Function

    ''' <summary>
    ''' Counts the sale rows that match the current filters by putting COUNT(*) before the shared
    ''' WhereClause; a failed query returns 0.
    ''' </summary>
    Private Function CountReq() As Integer
        Dim sSql As String
        Dim CountResult As GBasic.GMDBResultSet = Nothing
        Dim Index As Integer
        Dim bRet As Boolean
        Dim DateDeb As New GBasic.GBDate

        sSql = "SELECT COUNT(*) AS Nbr"
        sSql = sSql & WhereClause()

        bRet = DallaBexGGCGlobal_definst.GGC.ExecuteQueryWithResult(sSql, CountResult, Index)

        If bRet Then
            CountReq = CInt(CountResult.RDOColumns("Nbr").Value)
        Else
            CountReq = 0
        End If

        ' The result set is closed whenever it was created, whether or not the query succeeded.
        If Not CountResult Is Nothing Then
            CountResult.Close()
        End If
    End Function

    ''' <summary>
    ''' Turns a criteria combo index into an SQL comparison operator: 0 to 5 give &lt;, &lt;=, &gt;,
    ''' &gt;=, = and &lt;&gt;, and any other value gives an empty string.
    ''' </summary>
    Private Function CritereChoiced(ByRef boundtext As Short) As String
        Dim sCP As String

        sCP = ""
        Select Case boundtext
            Case 0
                sCP = "<"
            Case 1
                sCP = "<="
            Case 2
                sCP = ">"
            Case 3
                sCP = ">="
            Case 4
                sCP = "="
            Case 5
                sCP = "<>"
        End Select

        CritereChoiced = sCP

    End Function

	
	''' <summary>
	''' Builds the FROM and WHERE text shared by the sale list and its count, adding each filter
	''' only when its control holds a value.
	''' </summary>
	Private Function WhereClause() As String
        Dim sWhere As String
        Dim DateDeb As GBasic.GBDate
        Dim NumClient As GBasic.GBString
        Dim PourcVal As GBasic.GBDouble
        Dim testDate As New GBasic.GBDate

		DateDeb = New GBasic.GBDate
		NumClient = New GBasic.GBString
		PourcVal = New GBasic.GBDouble

		' The tax code is resolved to a rate as of the current moment.
		testDate.Value = Now
		'on verifie si un badge est renseigné
		sWhere = " FROM ClientSaleOperation as C"
		If cboNumBadge.Text <> "" Then
			'ajout de deux table pour faire la jointure avec le badge et empecher d'avoir les ventes ,
			'pour un clients , qui n'ont plus le badge selectionné
			sWhere = sWhere & " , BadgeHisto AS B, ClientSaleMoreInfo AS MI"
		End If
		' Company and client are always filtered; every other condition is appended with AND.
		sWhere = sWhere & " WHERE ClientCompanyCode" & DallaBexGGCGlobal_definst.GGC.CompanyCode.VBtoSQLEgal
		sWhere = sWhere & " AND ClientCode" & CliCode.VBtoSQLEgal

		If cboNumBadge.Text <> "" Then

			' NumClient holds the trimmed badge number here; the tax filter below reuses it later
			' for the tax code.
			NumClient.Value = Trim(cboNumBadge.Text)
			sWhere = sWhere & " AND C.CompanyCode=MI.ClientSaleOperation_CompanyCode"
			sWhere = sWhere & " AND C.CashState_InternalRef=MI.ClientSaleOperation_CashStateRef"
			sWhere = sWhere & " AND C.InternalRef=MI.ClientSaleOperation_InternalRef"
			sWhere = sWhere & " AND C.ClientCompanyCode=B.CompanyCode"
			sWhere = sWhere & " AND C.ClientCode=B.Client_Code"
			' Along with the join conditions above, keeps only sales whose ClientSaleMoreInfo Info
			' equals the chosen badge number held in BadgeHisto for this client.
			sWhere = sWhere & " AND B.NumBadge" & NumClient.VBtoSQLEgal
			sWhere = sWhere & " AND MI.Info=B.NumBadge"
		End If
		' The filter is skipped when the field is blank or still shows NODATE.
		If Trim(mskAccDate.Text) <> "" And _
            mskAccDate.Text <> GUIGUIGlobal_definst.GU.NODATE Then
            DateDeb.Value = CDate(Trim(mskAccDate.Text))
            ' Example: criteria index 1 and a typed date give " AND AccountingDate <=" followed by
            ' the date literal for the database type.
            sWhere = sWhere & " AND AccountingDate " & CritereChoiced(CShort(GEcboAccCrit.BoundText)) & DateDeb.DateVBtoSQL(DallaBexGGCGlobal_definst.GGC.BaseType)
        End If

        'v110
        If Trim(mskOpeDate.Text) <> "" And _
            mskOpeDate.Text <> GUIGUIGlobal_definst.GU.NODATE Then
            DateDeb.Value = CDate(Trim(mskOpeDate.Text))
            ' OperationDate is passed through the converter functions for the database type before
            ' the comparison, and DateDeb is reused from the accounting-date filter.
            sWhere = sWhere & " AND " & GBasicGBGlobal_definst.GB.SQLConverter.GCDate(DallaBexGGCGlobal_definst.GGC.BaseType, GBasicGBGlobal_definst.GB.SQLConverter.GConvertDate(DallaBexGGCGlobal_definst.GGC.BaseType, "OperationDate"))
            sWhere = sWhere & CritereChoiced(CShort(GEcboOpeCrit.BoundText)) & DateDeb.DateVBtoSQL(DallaBexGGCGlobal_definst.GGC.BaseType)
        End If


        If Trim(GComboTax.BoundText) <> "" Then
            NumClient.Value = Trim(GComboTax.BoundText)
            ' The tax code from the combo is looked up as a percentage rate in PourcVal, and
            ' RateTax is compared to that rate rather than to the code.
            GDataGDGlobal_definst.GD.FindTaxRate(DallaBexGGCGlobal_definst.GGC.CompanyCode, NumClient, testDate, PourcVal) 'V220 get tax rate from code
            sWhere = sWhere & " AND RateTax" & CritereChoiced(CShort(GEcboTaxCrit.BoundText)) & PourcVal.VBtoSQL
        End If

        WhereClause = sWhere

    End Function

    ''' <summary>
    ''' Resets the creation flag, closes the combo connections, deletes the temporary client photo
    ''' files and clears the default names.
    ''' </summary>
    Private Sub mdiClient_Closed(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Closed
        Create = False
        'Fermeture des  connexions..
        On Error Resume Next
        GComboCountry.GConnectClose()
        GComboNationality.GConnectClose()
        GComboIdentity.GConnectClose()
        GComboCC.GConnectClose()
        GComboCType.GConnectClose()
        GComboHeading.GConnectClose()
        GEcboAccCrit.GConnectClose()
        GEcboOpeCrit.GConnectClose()
        GEcboTaxCrit.GConnectClose()
        GComboTax.GConnectClose()
		GEcboMOpeCrit.GConnectClose()

        ' Deletes every file named client with any extension under PRINT\PHOTO in the local path.
        Kill(GBasicGBGlobal_definst.GB.GLocalPath & "\PRINT\PHOTO\client.*")

        ' Normal error handling resumes for the rest of the handler.
        On Error GoTo 0

        DefaultSurname = ""
        DefaultName = ""

    End Sub

    ''' <summary>
    ''' Builds the next client code from the cash desk code padded to two digits and LastClientCode
    ''' + 1 padded to seven. Example: desk 3 and last code 41 give "030000042".
    ''' </summary>
    Private Function GetCode() As String

        GetCode = VB6.Format(DallaBexGGCGlobal_definst.GGC.CashDeskCode.Value, "0#") & VB6.Format(DallaBexGGCGlobal_definst.GGC.LastClientCode + 1, "000000#")
    End Function

	''' <summary>
	''' Sets every caption from message group 23, and the sale and miles grid captions through their
	''' own methods.
	''' </summary>
	Private Sub LoadMessage()
		' A new client shows the title with the "new" label; an existing one shows the title with
		' its client code.
		If Create Then
			Me.Text = MMessage.FindMessage(23, ELabel.ETitle) & " " & MMessage.FindMessage(23, ELabel.ENew)
		Else
			Me.Text = MMessage.FindMessage(23, ELabel.ETitle) & " " & CliCode.Value
		End If
		fraCode.Text = MMessage.FindMessage(23, ELabel.EfraCode)
		lblCode.Text = MMessage.FindMessage(23, ELabel.ElblCode)
		lblCRef.Text = MMessage.FindMessage(23, ELabel.ElblCRef)
		SSTab.TabPages(0).Text = MMessage.FindMessage(23, ELabel.ETab0)
		lblName.Text = MMessage.FindMessage(23, ELabel.ElblName)
		lblSurname.Text = MMessage.FindMessage(23, ELabel.ElblSurname)
		lblHeading.Text = MMessage.FindMessage(23, ELabel.ElblHeading)
		lblBirthDate.Text = MMessage.FindMessage(23, ELabel.ElblBirthDate)
		fraSexe.Text = MMessage.FindMessage(23, ELabel.EfraSexe)
		optFeminin.Text = MMessage.FindMessage(23, ELabel.EoptFeminin)
		optMasculin.Text = MMessage.FindMessage(23, ELabel.EoptMasculin)
		lblTel.Text = MMessage.FindMessage(23, ELabel.ElblTel)
		lblMobil.Text = MMessage.FindMessage(23, ELabel.ElblMobil)
		lblFax.Text = MMessage.FindMessage(23, ELabel.ElblFax)
		lblMail.Text = MMessage.FindMessage(23, ELabel.ElblMail)

		fraAd.Text = MMessage.FindMessage(23, ELabel.EfraAd)

		chkMailing.Text = MMessage.FindMessage(23, ELabel.EchkMailing)

		chkCommercialMailing.Text = MMessage.FindMessage(23, ELabel.EchkCommercialMailing)
		chkThirdPartMailing.Text = MMessage.FindMessage(23, ELabel.EchkThirdPartMailing)
		grpMailing.Text = MMessage.FindMessage(23, ELabel.EgrpMailing)
		lblPost.Text = MMessage.FindMessage(23, ELabel.ElblPostCode)
		lblTown.Text = MMessage.FindMessage(23, ELabel.ElblTown)
		lblCountry.Text = MMessage.FindMessage(23, ELabel.ElblCountry)
		chkNPAI.Text = MMessage.FindMessage(23, ELabel.EchkNPAI)
		cmdOK.Text = MMessage.FindMessage(23, ELabel.EcmdOK)
		cmdCancel.Text = MMessage.FindMessage(23, ELabel.EcmdCancel)
		cmdHelp.Text = MMessage.FindMessage(23, ELabel.EcmdHelp)
		lblNationality.Text = MMessage.FindMessage(23, ELabel.ElblNationality)
		cmdCapture.Text = MMessage.FindMessage(23, ELabel.EcmdCapture)
		SSTab.TabPages(1).Text = MMessage.FindMessage(23, ELabel.ETab1)
		fraIdentity.Text = MMessage.FindMessage(23, ELabel.ElblIdentity)
		lblIdentityType.Text = MMessage.FindMessage(23, ELabel.ElblIdentType)
		lblIdentityNum.Text = MMessage.FindMessage(23, ELabel.ElblIdentNum)
		SSTab.TabPages(TABCARD).Text = MMessage.FindMessage(23, ELabel.ETab2)
		optOneCard.Text = MMessage.FindMessage(23, ELabel.EoptOneCard)
		optMoreCard.Text = MMessage.FindMessage(23, ELabel.EoptMoreCard)
		cmdClone.Text = MMessage.FindMessage(23, ELabel.EcmdClone)
		cmdCreate.Text = MMessage.FindMessage(23, ELabel.EcmdCreate)
		cmdAllocate.Text = MMessage.FindMessage(23, ELabel.EcmdAllocate)
		cmdUpdate.Text = MMessage.FindMessage(23, ELabel.EcmdUpdate)
		cmdBlock.Text = MMessage.FindMessage(23, ELabel.EcmdBlock)
		' The delete caption comes from the global translator, not from group 23.
		cmdDelete.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGGUIDMDelete)
		TDBGridHisto.Columns.Item(1).Caption = MMessage.FindMessage(23, ELabel.EColFavourite)
		TDBGridHisto.Columns.Item(2).Caption = MMessage.FindMessage(23, ELabel.EColNumBadge)
		TDBGridHisto.Columns.Item(3).Caption = MMessage.FindMessage(23, ELabel.EColCreationDate)
		TDBGridHisto.Columns.Item(4).Caption = MMessage.FindMessage(23, ELabel.EColDeliveryDate)
		TDBGridHisto.Columns.Item(5).Caption = MMessage.FindMessage(23, ELabel.EColEndValidityDate)
		TDBGridHisto.Columns.Item(6).Caption = MMessage.FindMessage(23, ELabel.EColValid)
		TDBGridHisto.Columns.Item(7).Caption = MMessage.FindMessage(23, ELabel.EColCauseDate)
		TDBGridHisto.Columns.Item(8).Caption = MMessage.FindMessage(23, ELabel.EColCause_ListCode)
		TDBGridHisto.Columns.Item(9).Caption = MMessage.FindMessage(23, ELabel.EColCardSystem)
		TDBGridHisto.Columns.Item(10).Caption = MMessage.FindMessage(23, ELabel.EColCardType)
		TDBGridHisto.Columns.Item(11).Caption = MMessage.FindMessage(23, ELabel.EColContractLoyalty)
		lblCC.Text = MMessage.FindMessage(23, ELabel.ElblCC)
		lblCustomerType.Text = MMessage.FindMessage(23, ELabel.ElblCustomerType)
		SSTab.TabPages(TABHISTO).Text = MMessage.FindMessage(23, ELabel.ETab3)
		lblNumCard.Text = MMessage.FindMessage(23, ELabel.ElblNumCard)
		loadMessageSale()
		cmdList.Text = MMessage.FindMessage(23, ELabel.EcmdList)
		cmdClean.Text = MMessage.FindMessage(23, ELabel.EcmdClean)
        cmdSendPhotoControl.Text = MMessage.FindMessage(23, ELabel.cmdSendControlPhoto)
		lblHT.Text = MMessage.FindMessage(23, ELabel.ElblHT)
		lblTVA.Text = MMessage.FindMessage(23, ELabel.ElblTVA)
		lblTTC.Text = MMessage.FindMessage(23, ELabel.ElblTTC)
		SSTab.TabPages(TABCONSO).Text = MMessage.FindMessage(23, ELabel.ETab5)
		lblSerialNum.Text = MMessage.FindMessage(23, ELabel.ELlblSerialNum)
        lblNumCtrl.Text = MMessage.FindMessage(23, ELabel.ELlblNumCtrl)
		fraPeriod.Text = MMessage.FindMessage(23, ELabel.ELfraPeriod)
		lblDeb.Text = MMessage.FindMessage(23, ELabel.ELlblDeb)
		lblEnd.Text = MMessage.FindMessage(23, ELabel.ELlblFin)
        ToolTip1.SetToolTip(cmdUsing, MMessage.FindMessage(23, ELabel.EInfoBullCard))
        ToolTip1.SetToolTip(cmdPeriod, MMessage.FindMessage(23, ELabel.EInfoBullPeriod))
		cmdConso.Text = MMessage.FindMessage(23, ELabel.ELcmdConso)
		lblCashdesk.Text = MMessage.FindMessage(23, ELabel.ELlblCashdesk)
		SSTab.TabPages(TABMILES).Text = MMessage.FindMessage(23, ELabel.ETab6)
		loadMessageMiles()
		cmdMList.Text = MMessage.FindMessage(23, ELabel.EcmdList)
		cmdMClean.Text = MMessage.FindMessage(23, ELabel.EcmdClean)
		lblMiles.Text = MMessage.FindMessage(23, ELabel.ElblMilesAmount)
	End Sub

	''' <summary>
	''' Captions only the eight visible sale columns; columns 8 and 9 hold internal references and
	''' get no caption.
	''' </summary>
	Private Sub loadMessageSale()

		TDBGridSale.Columns.Item(0).Caption = MMessage.FindMessage(23, ELabel.EColAccountingDate)
		TDBGridSale.Columns.Item(1).Caption = MMessage.FindMessage(23, ELabel.EColOperationDate)
		TDBGridSale.Columns.Item(2).Caption = MMessage.FindMessage(23, ELabel.EColPriceGroupCode)
		TDBGridSale.Columns.Item(3).Caption = MMessage.FindMessage(23, ELabel.EColTicket)
		TDBGridSale.Columns.Item(4).Caption = MMessage.FindMessage(23, ELabel.EColQuantity)
		TDBGridSale.Columns.Item(5).Caption = MMessage.FindMessage(23, ELabel.EColUnitPrice)
		TDBGridSale.Columns.Item(6).Caption = MMessage.FindMessage(23, ELabel.EColTaxRate)
		TDBGridSale.Columns.Item(7).Caption = MMessage.FindMessage(23, ELabel.EColAmount)
	End Sub

	Private Sub loadMessageMiles()
		TDBGridMiles.Columns.Item(0).Caption = MMessage.FindMessage(23, ELabel.EColOperationDate)
		' The imputed column caption comes from the global translator and the other miles captions
		' come from group 23.
		TDBGridMiles.Columns.Item(2).Caption = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.INF_IMPUTED)
		TDBGridMiles.Columns.Item(1).Caption = MMessage.FindMessage(23, ELabel.EColMilesLabel)
		TDBGridMiles.Columns.Item(3).Caption = MMessage.FindMessage(23, ELabel.EColMilesDebit)
		TDBGridMiles.Columns.Item(4).Caption = MMessage.FindMessage(23, ELabel.EColMilesCredit)
	End Sub
	
	''' <summary>
	''' Returns True only for text with the length of NODATE that parses as a date, has a year of
	''' 1000 or later, and comes back unchanged from the short date format. Example: with a
	''' dd/MM/yyyy culture, "05/03/2021" passes and "5/3/2021" fails.
	''' </summary>
	Private Function StringIsDate(ByVal s As String) As Boolean
		Dim v As Date
		Dim sv As String
		Dim bRet As Boolean
		
		bRet = False
		
		If Len(s) = Len(GUIGUIGlobal_definst.GU.NODATE) Then
          If IsDate(s) Then
              v = CDate(s)
              If v.Year >= 1000 Then
                  sv = CStr(v.ToString("d"))
                  If s = sv Then
                      bRet = True
                  End If
              End If
          End If
      End If

		StringIsDate = bRet

	End Function

	
	''' <summary>
	''' Each sale date filter is valid if it holds a date or NODATE, and cmdList is enabled only
	''' when both are valid.
	''' </summary>
	Private Sub UpdateDate()
		Dim bDate As Boolean
		
		bDate = GUIGUIGlobal_definst.GU.IsFieldValid(GUIGUIGlobal_definst.GU.IsDateFieldValid(mskOpeDate.Text) Or mskOpeDate.Text = GUIGUIGlobal_definst.GU.NODATE, lblOpeDate)
		' VB's And does not short-circuit, so IsFieldValid runs for the accounting date even when
		' the operation date failed and is given that date's label.
		bDate = bDate And GUIGUIGlobal_definst.GU.IsFieldValid(GUIGUIGlobal_definst.GU.IsDateFieldValid(mskAccDate.Text) Or mskAccDate.Text = GUIGUIGlobal_definst.GU.NODATE, lblAccDate)
		cmdList.Enabled = bDate
	End Sub
	
	
	''' <summary>
	''' Besides marking the form modified, loads the information for the chosen code.
	''' </summary>
	Private Sub GComboCC_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GComboCC.Change
		Modify = True
		UpdateContext()
		LoadInfoCC()
		' Focus moves to the name field only after the form has loaded and once the bound code is
		' five characters long.
		If frmLoad = False And Len(GComboCC.BoundText) = 5 Then
			mskName.Focus()
		End If
	End Sub
	
	''' <summary>
	''' Like the other field handlers here, it sets Modify and lets UpdateContext refresh the
	''' controls that depend on it.
	''' </summary>
	Private Sub GComboCType_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GComboCType.Change
		Modify = True
		UpdateContext()
	End Sub
	
	Private Sub GComboCountry_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GComboCountry.Change
		Modify = True
		UpdateContext()
	End Sub
	
	Private Sub GComboHeading_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GComboHeading.Change
		Modify = True
		UpdateContext()
	End Sub
	
	Private Sub GComboIdentity_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GComboIdentity.Change
		Modify = True
		UpdateContext()
	End Sub
	
	Private Sub GComboNationality_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GComboNationality.Change
		Modify = True
		UpdateContext()
	End Sub
	
	Private Sub GEcboTaxCrit_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GEcboTaxCrit.Enter
		' Entering the tax criteria makes cmdList the default button, so pressing Enter runs the
		' sale list.
		VB6.SetDefault((cmdList), True)
	End Sub
	
	Private Sub GMaskIdentityNum_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GMaskIdentityNum.Change
		Modify = True
		UpdateContext()
	End Sub
	
	Private Sub mskAccDate_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mskAccDate.Change
		' Revalidates both sale dates on every edit, which enables or disables cmdList.
		UpdateDate()
	End Sub
	
	Private Sub mskAccDate_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mskAccDate.Enter
		VB6.SetDefault((cmdList), True)
	End Sub
	
	Private Sub mskAd1_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mskAd1.Change
		Modify = True
		UpdateContext()
	End Sub
	
	Private Sub mskAd2_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mskAd2.Change
		Modify = True
		UpdateContext()
	End Sub
	
	Private Sub mskAd3_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mskAd3.Change
		Modify = True
		UpdateContext()
	End Sub
	
	Private Sub mskBirthDate_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mskBirthDate.Change
		Modify = True
		UpdateContext()
	End Sub
	
	Private Sub mskCashdesk_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mskCashdesk.Enter
		' In the consumption filters, cmdConso becomes the default button instead.
		VB6.SetDefault((cmdConso), True)
	End Sub
	
	Private Sub mskDateDeb_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mskDateDeb.Change
		' Each edit of a period date passes through UpdateConso.
		UpdateConso()
	End Sub
	
	Private Sub mskDateDeb_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mskDateDeb.Enter
		VB6.SetDefault((cmdConso), True)
	End Sub
	
	Private Sub mskDateEnd_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mskDateEnd.Change
		UpdateConso()
	End Sub
	
	Private Sub mskDateEnd_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mskDateEnd.Enter
		VB6.SetDefault((cmdConso), True)
	End Sub
	
	Private Sub mskFax_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mskFax.Change
		Modify = True
		UpdateContext()
	End Sub
	
	Private Sub mskMail_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mskMail.Change
		Modify = True
		UpdateContext()
	End Sub

    ''' <summary>
    ''' The comment box uses TextChanged instead of Change but marks the form modified the same way.
    ''' </summary>
    Private Sub mskComment_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles mskComment.TextChanged
        Modify = True
        UpdateContext()
    End Sub

	Private Sub mskMobil_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mskMobil.Change
		Modify = True
		UpdateContext()
	End Sub
	
End Class
