' Handles edits and navigation on the client form. Each field's change handler sets Modify and
' calls UpdateContext, which returns at once while frmLoad is set and otherwise reruns OK-button
' validation and lays out the code and external-reference frames. Validation joins the fixed
' checks in UpdateContextCmdOk with the configurable checks in UpdateContextMandatoryFields.
' LoadCombos and LoadCritereCombo set up the lookup combos, and only the badge combo is filled
' directly from BadgeHisto. The tab-change handler refreshes the selected tab's data and the
' window title, and the photo box accepts a dropped JPEG file.
Option Strict Off
Option Explicit On
Imports Microsoft.VisualBasic.Compatibility.VB6
Imports SydeLor.GGlobal
Imports GSD.GDeclaration
Imports GCard.GDeclaration
Imports GData.GDeclaration
Imports GData.GAdoDeclaration
Imports GBasic.GBDeclaration
Imports DallaBex.GGCDeclaration
Partial Friend Class mdiClient
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The flag is set before UpdateContext, so the edit is recorded even while frmLoad makes
    ''' UpdateContext return early.
    ''' </summary>
    Private Sub mskName_Change(eventSender As System.Object, eventArgs As System.EventArgs) Handles mskName.Change
        Modify = True
        UpdateContext()
    End Sub

    ''' <summary>
    ''' Entering this field passes cmdConso to SetDefault, in the same way that mskOpeDate passes
    ''' cmdList.
    ''' </summary>
    Private Sub mskNumCtrl_Enter(eventSender As System.Object, eventArgs As System.EventArgs) Handles mskNumCtrl.Enter
        SetDefault(Me.cmdConso, True)
    End Sub
    ''' <summary>
    ''' A date edit only calls UpdateDate. It neither sets Modify nor reruns validation.
    ''' </summary>
    Private Sub mskOpeDate_Change(eventSender As System.Object, eventArgs As System.EventArgs) Handles mskOpeDate.Change
        UpdateDate()
    End Sub
    Private Sub mskOpeDate_Enter(eventSender As System.Object, eventArgs As System.EventArgs) Handles mskOpeDate.Enter
        SetDefault(Me.cmdList, True)

    End Sub
    Private Sub mskPost_Change(eventSender As System.Object, eventArgs As System.EventArgs) Handles mskPost.Change
        Modify = True
        UpdateContext()
    End Sub

    Private Sub mskSurname_Change(eventSender As System.Object, eventArgs As System.EventArgs) Handles mskSurname.Change
        Modify = True
        UpdateContext()
    End Sub

    Private Sub mskTel_Change(eventSender As System.Object, eventArgs As System.EventArgs) Handles mskTel.Change
        Modify = True
        UpdateContext()
    End Sub
    Private Sub mskTown_Change(eventSender As System.Object, eventArgs As System.EventArgs) Handles mskTown.Change
        Modify = True
        UpdateContext()
    End Sub

    ''' <summary>
    ''' CheckedChanged fires for the option that gains its check and for the one that loses it.
    ''' Testing Checked makes only the newly selected option act, so the update runs once per
    ''' switch. Checked is read late-bound on an Object, which Option Strict Off allows.
    ''' </summary>
    Private Sub optFeminin_CheckedChanged(eventSender As System.Object, eventArgs As System.EventArgs) Handles optFeminin.CheckedChanged
        If eventSender.Checked Then

            Modify = True
            UpdateContext()
        End If

    End Sub

    Private Sub optMasculin_CheckedChanged(eventSender As System.Object, eventArgs As System.EventArgs) Handles optMasculin.CheckedChanged
        If eventSender.Checked Then

            Modify = True
            UpdateContext()
        End If

    End Sub

    ''' <summary>
    ''' The card-count options refresh the badge-history context instead of the general one.
    ''' </summary>
    Private Sub optOneCard_CheckedChanged(sender As Object, e As EventArgs) Handles optOneCard.CheckedChanged
        If sender.Checked Then
            Modify = True
            UpdateContextBadgeHisto()
        End If
    End Sub

    Private Sub optMoreCard_CheckedChanged(sender As Object, e As EventArgs) Handles optMoreCard.CheckedChanged
        If sender.Checked Then
            Modify = True
            UpdateContextBadgeHisto()
        End If
    End Sub

    ''' <summary>
    ''' Non-short-circuit And is used, so every IsFieldValid call still runs with its control after
    ''' an earlier check has failed.
    ''' </summary>
    Private Sub UpdateContextCmdOk()
        Dim bValid As Boolean

        bValid = True

        bValid = bValid And GU.IsFieldValid(Trim(mskName.Text) <> "", lblName)
        ' The date passes when it parses or when it equals GU.NODATE. The BirthDate mandatory rule
        ' further down tests the parsed date alone.
        bValid = bValid And GU.IsFieldValid(GU.IsDateFieldValid(mskBirthDate.Text) Or mskBirthDate.Text = GU.NODATE, lblBirthDate)
        ' This fails only when optOneCard is checked and nbrBadge exceeds 1. For example, two
        ' badges with the one-card choice disable OK, while zero or one badge passes.
        bValid = bValid And GU.IsFieldValid(Not (optOneCard.Checked And (nbrBadge > 1)), optOneCard)

        bValid = bValid And UpdateContextMandatoryFields()

        ' OK is enabled only when every fixed and mandatory check has passed.
        cmdOK.Enabled = bValid

    End Sub

    ''' <summary>
    ''' Only the fields flagged in GGC.CConfig.MandatoryFields are tested, so with no flags set the
    ''' result is True. The four address lines all report against fraAd, so one blank line marks the
    ''' whole address frame.
    ''' </summary>
    Private Function UpdateContextMandatoryFields() As Boolean
        Dim bValid As Boolean

        bValid = True
        With GGC.CConfig.MandatoryFields
            If .Address1 Then
                bValid = bValid And GU.IsFieldValid(Trim(mskAd1.Text) <> "", fraAd)
            End If
            If .Address2 Then
                bValid = bValid And GU.IsFieldValid(Trim(mskAd2.Text) <> "", fraAd)
            End If
            If .Address3 Then
                bValid = bValid And GU.IsFieldValid(Trim(mskAd3.Text) <> "", fraAd)
            End If
            If .Address4 Then
                bValid = bValid And GU.IsFieldValid(Trim(mskAd4.Text) <> "", fraAd)
            End If
            If .BirthDate Then
                bValid = bValid And GU.IsFieldValid(GU.IsDateFieldValid(Trim(mskBirthDate.Text)), lblBirthDate)
            End If
            If .ClientType Then
                ' Combos are tested on BoundText, the bound code. The blank row that LoadCombos
                ' adds to Country, Nationality and Heading has a one-space code, which Trim turns
                ' into "", so choosing that row counts as missing.
                bValid = bValid And GU.IsFieldValid(Trim(GComboCType.BoundText) <> "", lblCustomerType)
            End If
            If .Country Then
                bValid = bValid And GU.IsFieldValid(Trim(GComboCountry.BoundText) <> "", lblCountry)
            End If
            If .FaxNumber Then
                bValid = bValid And GU.IsFieldValid(Trim(mskFax.Text) <> "", lblFax)
            End If
            If .Heading Then
                bValid = bValid And GU.IsFieldValid(Trim(GComboHeading.BoundText) <> "", lblHeading)
            End If
            If .Mail Then
                bValid = bValid And GU.IsFieldValid(Trim(mskMail.Text) <> "", lblMail)
            End If
            If .MobilNumber Then
                bValid = bValid And GU.IsFieldValid(Trim(mskMobil.Text) <> "", lblMobil)
            End If
            If .Nationality Then
                bValid = bValid And GU.IsFieldValid(Trim(GComboNationality.BoundText) <> "", lblNationality)
            End If
            If .Picture Then
                ' Both the box and its image must be non-null. AndAlso stops before Image is read
                ' when picClient is Nothing, and a failure is reported against cmdCapture.
                bValid = bValid And GU.IsFieldValid(Not picClient Is Nothing AndAlso Not picClient.Image Is Nothing, Me.cmdCapture)
            End If
            If .PostCode Then
                bValid = bValid And GU.IsFieldValid(Trim(mskPost.Text) <> "", lblPost)
            End If
            If .Sex Then
                ' Either option being checked satisfies the Sex rule.
                bValid = bValid And GU.IsFieldValid(optFeminin.Checked Or optMasculin.Checked, fraSexe)
            End If
            If .Surname Then
                bValid = bValid And GU.IsFieldValid(Trim(mskSurname.Text) <> "", lblSurname)
            End If
            If .TelephonNumber Then
                bValid = bValid And GU.IsFieldValid(Trim(mskTel.Text) <> "", lblTel)
            End If
            If .Town Then
                bValid = bValid And GU.IsFieldValid(Trim(mskTown.Text) <> "", lblTown)
            End If


        End With
        UpdateContextMandatoryFields = bValid
    End Function

    Private Sub UpdateContext()

        ' While the form is loading, none of the validation or layout below runs.
        If frmLoad Then Exit Sub
        UpdateContextCmdOk()
        ' Both frames follow AllowUpdate, so with updates disallowed the identity and
        ' characteristics fields cannot be edited.
        fraCaracteristiques.Enabled = AllowUpdate
        fraIdentity.Enabled = AllowUpdate

        ' The external-reference frame is hidden for a new client or when the client has no
        ' external reference. fraCode then takes the full SSTab width and is anchored right so it
        ' stretches with the form. Otherwise it is fixed at 274 and anchored top-left to leave
        ' room for the frame.
        If Create = True Or GGC.Client.CExternalRef.Value = "" Then
            Me.fraExternalRef.Visible = False
            Me.fraCode.Width = Me.SSTab.Width
            Me.fraCode.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Else
            Me.fraExternalRef.Visible = True
            Me.fraCode.Width = 274
            Me.fraCode.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left
        End If
    End Sub

    ''' <summary>
    ''' Returns True when nbrBadge is zero or when no row 0 to nbrBadge-1 of BadgeRows holds a valid card
    ''' (column 6 is 0 for a valid card, the card's status otherwise).
    ''' </summary>
    Private Function NoneValid() As Boolean
        Dim idx As Short
        Dim bNoneValid As Boolean

        bNoneValid = True
        If nbrBadge > 0 Then
            For idx = 0 To nbrBadge - 1
                ' The first row whose column holds 0 ends the search. For example, values 3, 0, 5
                ' stop at idx 1 and return False.
                If CInt(BadgeRows.Value(idx, CVALID)) = 0 Then
                    bNoneValid = False
                    Exit For
                End If
            Next
        Else
            bNoneValid = True
        End If
        NoneValid = bNoneValid
    End Function

    ''' <summary>
    ''' Most combos are only configured here: each one is given a DSN, a query, a bound column and a
    ''' display field. Only cboNumBadge is filled row by row. Every filter is written as the column
    ''' name followed directly by VBtoSQLEgal, so that call supplies both the comparison and the
    ''' literal.
    ''' </summary>
    Private Sub LoadCombos()
        Dim rsCombo As GMDBResultSet
        Dim rows As Collection
        Dim strSql As String
        Dim lastRow As Integer
        Dim cNumBadge As GBString

        rows = New Collection
        rsCombo = Nothing

        strSql = "SELECT LTRIM(RTRIM(Code)) AS LCode,"
        ' The client-type entries bind to the trimmed code and display the code followed by the
        ' label. Their filter uses the form's CompanyCode and the system client-type info list,
        ' while the other lookup lists take both codes from CConfig.
        strSql = strSql & "LTRIM(RTRIM(Code))+' '+LTRIM(RTRIM(Label)) AS LLabel"
        strSql = strSql & " FROM InfoListItem "
        strSql = strSql & " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal
        strSql = strSql & " AND InfoList_Code" & New GBString(GD.GetSystemInfoList(EInfoListType.ESysClientType).Code).VBtoSQLEgal
        strSql = strSql & " ORDER BY Label"

        GComboCType.DSN = GD.DSN
        GComboCType.SQL = strSql
        GComboCType.BoundColumn = "LCode"
        GComboCType.ListField = "LLabel"

        strSql = "SELECT LTRIM(RTRIM(Code)) AS LCode,LTRIM(RTRIM(Label)) AS LLabel"
        strSql = strSql & " FROM InfoListItem"
        strSql = strSql & " WHERE CompanyCode" & CConfig.ILCountry_CompanyCode.VBtoSQLEgal
        strSql = strSql & " AND InfoList_Code" & CConfig.InfoListCountry.VBtoSQLEgal
        ' The UNION adds one row with code ' ' and an empty label as a blank choice. UNION drops
        ' duplicates, so the row appears once even though it is selected from every InfoListItem
        ' row. Ordering by LCode places the single space ahead of letters and digits.
        strSql = strSql & " UNION SELECT ' ' as LCode, '' as LLabel"
        strSql = strSql & " FROM InfoListItem"
        strSql = strSql & " ORDER BY LCode"

        GComboCountry.DSN = GD.DSN
        GComboCountry.SQL = strSql
        GComboCountry.BoundColumn = "LCode"
        GComboCountry.ListField = "LLabel"

        strSql = "SELECT LTRIM(RTRIM(Code)) AS LCode,LTRIM(RTRIM(Label)) AS LLabel"
        strSql = strSql & " FROM InfoListItem"
        strSql = strSql & " WHERE CompanyCode" & CConfig.ILNationality_CompanyCode.VBtoSQLEgal
        strSql = strSql & " AND  InfoList_Code" & CConfig.InfoListNationality.VBtoSQLEgal
        strSql = strSql & " UNION SELECT ' ' AS LCode, '' AS LLabel"
        strSql = strSql & " FROM InfoListItem"
        strSql = strSql & " ORDER BY LCode"

        GComboNationality.DSN = GD.DSN
        GComboNationality.SQL = strSql
        GComboNationality.BoundColumn = "LCode"
        GComboNationality.ListField = "LLabel"

        strSql = "SELECT LTRIM(RTRIM(Code)) AS LCode, LTRIM(RTRIM(Label)) AS LLabel"
        strSql = strSql & " FROM InfoListItem"
        strSql = strSql & " WHERE CompanyCode" & CConfig.ILIdentity_CompanyCode.VBtoSQLEgal
        strSql = strSql & " AND InfoList_Code" & CConfig.InfoListIdentity.VBtoSQLEgal
        strSql = strSql & " UNION SELECT ' ' AS LCode, '' AS LLabel"
        strSql = strSql & " FROM InfoListItem"
        strSql = strSql & " ORDER BY LCode"

        GComboIdentity.DSN = GD.DSN
        GComboIdentity.SQL = strSql
        GComboIdentity.BoundColumn = "LCode"
        GComboIdentity.ListField = "LLabel"

        'Determine company order by contract customer 
        Dim Company As GData.GCompany = GData.GCompany.GetCompanyByCode(GGC.CompanyCode.Value)

        ' With no cash-desk-model code, contract customers come from ContractCustomer for the
        ' company. With a code, they come from TmpCDMContractCustomer, filtered by both the
        ' company and that model.
        If GGC.CDMCode.Value = "" Then
            strSql = "SELECT LTRIM(RTRIM(Code)) AS LCode,"
            strSql = strSql & "LTRIM(RTRIM(Code))+' '+LTRIM(RTRIM(Name)) AS LLabel"
            strSql = strSql & " FROM ContractCustomer"
            strSql = strSql & " WHERE CompanyCode" & GGC.CompanyCode.VBtoSQLEgal
            strSql = strSql & " ORDER BY"

            Select Case Company.B2BOrderBy
                Case EOrderContractCustomer.EOCCCode
                    strSql = strSql & " Code"
                Case EOrderContractCustomer.ECCName
                    strSql = strSql & " Name"
            End Select
        Else
            strSql = " SELECT LTRIM(RTRIM(ContractCustomer_Code)) AS LCode,"
            strSql = strSql & "LTRIM(RTRIM(ContractCustomer_Code))+' '+LTRIM(RTRIM(ContractCustomer_Name)) AS LLabel"
            strSql = strSql & " FROM TmpCDMContractCustomer"
            strSql = strSql & " WHERE CashDeskModel_CompanyCode" & GGC.CompanyCode.VBtoSQLEgal
            strSql = strSql & " AND CashDeskModel_Code" & GGC.CDMCode.VBtoSQLEgal
            strSql = strSql & " ORDER BY"
            Select Case Company.B2BOrderBy
                Case EOrderContractCustomer.EOCCCode
                    strSql = strSql & " ContractCustomer_Code"
                Case EOrderContractCustomer.ECCName
                    strSql = strSql & " ContractCustomer_Name"
            End Select
        End If

        GComboCC.DSN = GD.DSN
        GComboCC.SQL = strSql
        GComboCC.BoundColumn = "LCode"
        GComboCC.ListField = "LLabel"

        Dim DDate As New GBDate
        ' The tax combo binds to the tax code and displays the rate. Tax is joined to TaxPeriod on
        ' company and code, so a tax with several periods gives one row per rate.
        strSql = " SELECT LTRIM(RTRIM(T.Code)) AS TCode,TP.Rate AS TPRate"
        strSql = strSql & " FROM Tax AS T,TaxPeriod AS TP"
        strSql = strSql & " WHERE T.CompanyCode" & GGC.CompanyCode.VBtoSQLEgal
        strSql = strSql & " AND T.CompanyCode=TP.CompanyCode"
        strSql = strSql & " AND T.Code=TP.Tax_Code"
        strSql = strSql & " ORDER BY TP.Rate"


        GComboTax.DSN = GD.DSN
        GComboTax.SQL = strSql
        GComboTax.BoundColumn = "TCode"
        GComboTax.ListField = "TPRate"

        strSql = "SELECT LTRIM(RTRIM(Code)) AS LCode, LTRIM(RTRIM(Label)) AS LLabel"
        strSql = strSql & " FROM InfoListItem"
        strSql = strSql & " WHERE CompanyCode" & CConfig.ILHeading_CompanyCode.VBtoSQLEgal
        strSql = strSql & " AND InfoList_Code" & CConfig.InfoListHeading.VBtoSQLEgal
        strSql = strSql & " UNION SELECT ' ' AS LCode, '' AS LLabel"
        strSql = strSql & " FROM InfoListItem"
        strSql = strSql & " ORDER BY LCode"


        GComboHeading.DSN = GD.DSN
        GComboHeading.SQL = strSql
        GComboHeading.BoundColumn = "LCode"
        GComboHeading.ListField = "LLabel"

        ' Each BadgeHisto row of this client becomes an item showing the badge number. The item
        ' uses the picValid image when Valid is true and picBlock otherwise.
        cNumBadge = New GBString
        strSql = "SELECT NumBadge, Valid FROM BadgeHisto"

        strSql = strSql & " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal
        strSql = strSql & " AND Client_Code" & CliCode.VBtoSQLEgal

        If GGC.ExecuteQueryWithResult(strSql, rsCombo, lastRow) Then
            While Not rsCombo.EOF
                cNumBadge.SQLToVB(rsCombo.rdoColumns("NumBadge").Value)
                With Me.cboNumBadge.ComboItems.Add(, , cNumBadge.Value)
                    .Text = cNumBadge.Value
                    If rsCombo.rdoColumns("Valid").Value Then
                        .Image = "picValid"
                    Else
                        .Image = "picBlock"
                    End If
                End With
                ' A new GBString is created after each row, so the next SQLToVB starts on a fresh
                ' object and does not reuse the one just added.
                cNumBadge = New GBString
                rsCombo.MoveNext()
            End While
        End If

        ' rsCombo starts as Nothing, so it is closed only when the query produced a result set.
        If Not rsCombo Is Nothing Then rsCombo.Close()
    End Sub

    ''' <summary>
    ''' The four criterion combos get the same setup: the current language, the GWGCI database, the
    ''' criterion-list domain, and a preset of ECLEgal.
    ''' </summary>
    Private Sub LoadCritereCombo()

        GEcboAccCrit.Language = GB.Language
        GEcboAccCrit.DatabaseName = GGlobal.GWGCI.MDataBaseName
        GEcboAccCrit.Domain = CStr(ESydeLorDomain.EGWGCDCritereList)
        GEcboAccCrit.BoundText = CStr(ECritereList.ECLEgal)


        GEcboOpeCrit.Language = GB.Language
        GEcboOpeCrit.DatabaseName = GGlobal.GWGCI.MDataBaseName
        GEcboOpeCrit.Domain = CStr(ESydeLorDomain.EGWGCDCritereList)
        GEcboOpeCrit.BoundText = CStr(ECritereList.ECLEgal)

        GEcboTaxCrit.Language = GB.Language
        GEcboTaxCrit.DatabaseName = GGlobal.GWGCI.MDataBaseName
        GEcboTaxCrit.Domain = CStr(ESydeLorDomain.EGWGCDCritereList)
        GEcboTaxCrit.BoundText = CStr(ECritereList.ECLEgal)

        GEcboMOpeCrit.Language = GB.Language
        GEcboMOpeCrit.DatabaseName = GGlobal.GWGCI.MDataBaseName
        GEcboMOpeCrit.Domain = CStr(ESydeLorDomain.EGWGCDCritereList)
        GEcboMOpeCrit.BoundText = CStr(ECritereList.ECLEgal)
    End Sub

    Private Sub picClient_DragEnter(sender As Object, e As DragEventArgs) Handles picClient.DragEnter
        ' Copy is offered only when the drag carries a JPEG file name. Otherwise Effect is left
        ' unchanged.
        If GetFilenameDrop(e) <> "" Then e.Effect = DragDropEffects.Copy

    End Sub
    Private Sub picClient_DragDrop(sender As Object, e As DragEventArgs) Handles picClient.DragDrop
        Dim Filename As String
        Filename = GetFilenameDrop(e)
        ' The name is checked again, and the file must exist. A bad file raises an exception that
        ' shows its message and returns before any flag is set, so a failed load leaves the form
        ' unmodified.
        If Not String.IsNullOrWhiteSpace(Filename) AndAlso IO.File.Exists(Filename) Then

            Try
                picClient.Image = Torvozo.AddOnMIREREX.ControlPhoto.ResizePhoto(GBasicCS.Tool.BitmapFromFile(Filename))
            Catch ex As Exception
                MsgBox(ex.Message)
                Return
            End Try
            ' ModifyPicture marks the photo itself as changed. Only the OK check reruns, since the
            ' picture can be a mandatory field.
            Modify = True
            ModifyPicture = True
            UpdateContextCmdOk()
        End If


    End Sub

    ''' <summary>
    ''' Returns the first name in the "FileName" drag format when its extension is JPG or JPEG in
    ''' any case, and "" otherwise. Any failure while reading the data also gives "", including an
    ''' empty array, where Filenames(0) throws.
    ''' </summary>
    Private Function GetFilenameDrop(e As DragEventArgs) As String
        Dim Filenames() As String

        Dim NomFichier As String
        Dim Filename As String

        GetFilenameDrop = ""
        If e.Data.GetDataPresent("FileName") Then
            Try
                Filenames = e.Data.GetData("FileName")
                Filename = Filenames(0)
            Catch ex As Exception
                GetFilenameDrop = ""
                Exit Function
            End Try
            ' The text after the last dot is upper-cased. For example, "photo.Jpeg" gives "JPEG"
            ' and is accepted, while "photo.png" gives "PNG" and is rejected. A name without a dot
            ' gives index 0, so the whole name is compared.
            NomFichier = Filename.Substring(Filename.LastIndexOf("."c) + 1).ToUpper

            If NomFichier = "JPG" Or NomFichier = "JPEG" Then
                GetFilenameDrop = Filename
            End If
        End If
    End Function
    Private Sub SSTab_SelectedIndexChanged(eventSender As System.Object, eventArgs As System.EventArgs) Handles SSTab.SelectedIndexChanged
        Static SSTabPrevious As Short = SSTab.SelectedIndex

        Dim dDate As New GBDate

        ' Today's date is the fallback shown in the consumption tab when the stored start or end
        ' date is null.
        dDate.Value = Today
        Select Case SSTab.SelectedIndex

            Case 0 'Identité
                mskName.Focus()
            Case 1 'Caractèristiques
                If AllowUpdate Then GComboIdentity.Focus()
            ' The badge history is reloaded before its context is refreshed. Focus is requested
            ' for cmdCreate and then cmdUpdate, so cmdUpdate ends up with focus whenever it can
            ' take it.
            Case TABCARD 'Carte
                Dim bOptOneCardChecked As Boolean = False
                LoadHisto(bOptOneCardChecked)
                UpdateContextBadgeHisto()
                Me.cmdCreate.Focus()
                Me.cmdUpdate.Focus()

            Case TABHISTO 'Histo Vente
                ' Date fields that do not parse are reset to GU.NODATE before the sales list is
                ' rebuilt from them.
                mskAccDate.Text = IIf(IsDate(mskAccDate.Text), mskAccDate.Text, GU.NODATE)
                mskOpeDate.Text = IIf(IsDate(mskOpeDate.Text), mskOpeDate.Text, GU.NODATE)
                InitListSale()
                loadMessageSale()
                MyListSale.Refresh()

                'call after a setmodeconso
                UpdateContextSendPhotoControl()
                UpdateAmount()
                Me.cmdList.Focus()


            Case TABCONSO
                ' The start and end fields show dStart and dEnd, or today's date for whichever is
                ' null.
                mskDateDeb.Text = IIf(dStart.DateIsNull(), dDate.DateFormatString, dStart.DateFormatString)
                mskDateEnd.Text = IIf(dEnd.DateIsNull(), dDate.DateFormatString, dEnd.DateFormatString)
                UpdateConso()
                Me.cboNumCard.Focus()
                Me.cmdConso.Focus()

            Case TABMILES
                mskMOpeDate.Text = IIf(IsDate(mskMOpeDate.Text), mskMOpeDate.Text, GU.NODATE)
                InitListMiles()
                loadMessageMiles()

                MyListMiles.Refresh()

                UpdateMilesAmount()
                Me.cmdMList.Focus()

        End Select


        ' For an existing client, the title is message 23 followed by the client code. On any tab
        ' other than the first, the name and surname are appended, for example "title C001 - Name
        ' Surname".
        If Not Create Then
            Text = GGlobal.MMessage.FindMessage(23, ELabel.ETitle) & " " & CliCode.Value

            If Me.SSTab.SelectedIndex <> 0 Then
                Text = Text & " - " & GGC.Client.Name.Value & " " & GGC.Client.SurName.Value

            End If
        End If
        SSTabPrevious = CShort(SSTab.SelectedIndex)
    End Sub

    ''' <summary>
    ''' Totals are computed only when CountReq() is positive, using WhereClause to select rows. The
    ''' net amount is the total minus the tax, so a total of 120 with tax of 20 shows 100, 20 and
    ''' 120. If the query fails or returns no rows, the fresh GBDouble values are formatted
    ''' unchanged. With no requests, all three labels are cleared.
    ''' </summary>
    Private Sub UpdateAmount()
        Dim total As New GBDouble
        Dim tax As New GBDouble
        Dim strSql As String
        Dim rsTmp As GMDBResultSet = Nothing
        Dim DDeb As New GBDate
        Dim lastRows As Integer
        If CountReq() > 0 Then

            strSql = "SELECT SUM(Amount) AS TotalAmount, SUM(TaxAmount) AS TxAmount"
            strSql = strSql & WhereClause()
            If GGC.ExecuteQueryWithResult(strSql, rsTmp, lastRows) AndAlso lastRows <> 0 Then
                total.Value = rsTmp.rdoColumns("TotalAmount").Value
                tax.Value = rsTmp.rdoColumns("TxAmount").Value
            End If
            lblTHValue.Text = GD.MainCurrency.FormatCurrency(total.Value - tax.Value, True)
            lblTVAValue.Text = GD.MainCurrency.FormatCurrency(tax.Value, True)
            lblTTCValue.Text = GD.MainCurrency.FormatCurrency(total.Value, True)

        Else
            lblTHValue.Text = ""
            lblTVAValue.Text = ""
            lblTTCValue.Text = ""
        End If
        ' rsTmp stays Nothing when no query ran, so it is closed only when a result set was
        ' produced.
        If Not rsTmp Is Nothing Then
            rsTmp.Close()
        End If
    End Sub

End Class
