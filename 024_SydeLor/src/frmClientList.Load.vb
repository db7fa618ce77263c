' Sets up and drives a client search list: on load it binds the grid columns, translates the
' client-type column, loads localized captions and the combo box queries, and hides or relabels
' buttons according to GGlobal.WindowMode. Search fields make the Find button the default while
' they have focus, and hand focus to it once they are filled. RefreshFind reruns the Find click
' handler. RefreshList refreshes the grid, reports the row count in the status bar and restores
' the row position that the Closing handler saved under the same key 19. reqReport builds a client
' query from the current criteria, and MakeViewForCR replaces the CClient view with a given query.
Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic.Compatibility
Partial Friend Class frmClientList
    Inherits System.Windows.Forms.Form

    Public WithEvents cmdClose As System.Windows.Forms.Button
    Public WithEvents cmdNew As System.Windows.Forms.Button
    Public WithEvents cmdDelete As System.Windows.Forms.Button
    Public WithEvents cmdPrint As System.Windows.Forms.Button
    Public WithEvents cmdOneClick As System.Windows.Forms.Button
    Public WithEvents cmdClean As System.Windows.Forms.Button
    Public WithEvents cmdFind As System.Windows.Forms.Button
    ''' <summary>
    ''' Limit selector. loadGSelLimit gives it its query, and the Closed handler closes its
    ''' connection.
    ''' </summary>
    Public WithEvents GSelLimit As GXSelector.GSelector
    Public WithEvents lblAdvanced As System.Windows.Forms.Label
    ''' <summary>
    ''' Client code search field. The Activated handler fills it with DefaultValue before rerunning
    ''' the search.
    ''' </summary>
    Public WithEvents GMaskCode As GXMask.GMask
    Public WithEvents lblCode As System.Windows.Forms.Label
    Public WithEvents framSelect As System.Windows.Forms.GroupBox

    ''' <summary>
    ''' Recreates the CClient view from the query in req. Any existing object of that name is
    ''' dropped first, because CREATE VIEW fails when the name is already taken. On the ADO Access
    ''' driver the drop uses DROP TABLE, and on other drivers it uses DROP VIEW.
    ''' </summary>
    Private Sub MakeViewForCR(ByVal req As String)
        Dim Request As String

        If UpgradeSupport.DallaBexGGCGlobal_definst.GGC.BaseType = GBasic.GDeclaration.EDBDriverType.EDDriverADOAccess Then
            Request = "DROP TABLE CClient"
        Else
            Request = "DROP VIEW CClient"
        End If

        UpgradeSupport.DallaBexGGCGlobal_definst.GGC.ExecuteQuery(Request)

        ' The caller's query is wrapped in parentheses as the body of the view. At this point
        ' Request starts with "CREATE", so neither LIKE pattern can be found at index 0, and the >
        ' 0 tests below only have to rule out -1.
        Request = "CREATE VIEW CClient AS (" + req + ")"
        'Jet syntax
        If UpgradeSupport.DallaBexGGCGlobal_definst.GGC.BaseType = GBasic.GDeclaration.EDBDriverType.EDDriverADOAccess Then
            Dim UpperRequest As String = Request.ToUpper
            ' Jet uses * as its LIKE wildcard, so each % in the whole statement becomes *. For
            ' example, Name LIKE 'DU%' becomes Name LIKE 'DU*'. Statements with no LIKE are left
            ' unchanged.
            If UpperRequest.IndexOf(" LIKE(") > 0 Or UpperRequest.IndexOf(" LIKE ") > 0 Then
                Request = Request.Replace("%"c, "*"c)
            End If
        End If

        UpgradeSupport.DallaBexGGCGlobal_definst.GGC.ExecuteQuery(Request)
    End Sub

    ''' <summary>
    ''' On Error Resume Next lets activation carry on even if a refresh or focus call raises an
    ''' error.
    ''' </summary>
    Private Sub frmClientList_Activated(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Activated
        On Error Resume Next

        ' Gestion Retour PO
        If bShowClientListWithCode = True Then
            ' The flag is cleared before the search runs, so the next activation takes the normal
            ' path instead of searching again.
            bShowClientListWithCode = False
            GMaskCode.Text = DefaultValue
            RefreshFind()
        Else

            Cursor = System.Windows.Forms.Cursors.WaitCursor
            Refresh()

            ' On the normal path the screen context is refreshed under a wait cursor, and the form
            ' is repainted first so the cursor change shows.
            UpdateContext()

            'StatusBar
            If GGlobal.WindowMode = DallaBex.GDeclaration.ECallMode.ECMSelect Then
                GMaskCode.Focus()
            Else
                cmdOpen.Focus()
            End If

            Cursor = System.Windows.Forms.Cursors.Default
        End If

    End Sub

    Private Sub frmClientList_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Dim KeyCode As Short = eventArgs.KeyCode
        ' KeyData keeps its modifier flags above the low 16 bits (Shift &H10000, Control &H20000,
        ' Alt &H40000), so integer division by &H10000 leaves only the modifiers. For Ctrl+A,
        ' KeyData is &H20041, which gives 2. Ctrl+Shift+A gives 3 and does not match.
        Dim Shift As Short = eventArgs.KeyData \ &H10000

        ' Ctrl+A selects every grid row, but only when at least one row is visible. The context is
        ' then refreshed to reflect the new selection.
        If Shift = 2 And (KeyCode = System.Windows.Forms.Keys.A) And TL.VisibleRows > 0 Then
            MyList.SelectAllRows()
            Call UpdateContext()
        End If

    End Sub

    ''' <summary>
    ''' Order matters here. InitList must run before LoadMessage, because LoadMessage writes
    ''' captions into TL.Columns and TL is only assigned inside InitList.
    ''' </summary>
    Private Sub frmClientList_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        fraSel.BackColor = System.Drawing.SystemColors.Control

        Cursor = System.Windows.Forms.Cursors.WaitCursor

        ' message
        InitList()

        ' Keeps the result of the country info-list check in ItemCountry for use by other code in
        ' the class.
        ItemCountry = UpgradeSupport.DallaBexGGCGlobal_definst.GGC.InfoListItemIsEmpty(UpgradeSupport.DallaBexGGCGlobal_definst.GGC.CConfig.InfoListCountry)

        ' In program mode the name field starts with DefaultValue.
        If (GGlobal.WindowMode = DallaBex.GDeclaration.ECallMode.ECMProgram) Then
            GMaskName.Text = DefaultValue
        End If

        ' Pour pouvoir créer un client
        If (GGlobal.WindowMode = DallaBex.GDeclaration.ECallMode.ECMBadge) Or (GGlobal.WindowMode = DallaBex.GDeclaration.ECallMode.ECMPV) _
        Or (GGlobal.WindowMode = DallaBex.GDeclaration.ECallMode.ECMGiftCard) Or (GGlobal.WindowMode = DallaBex.GDeclaration.ECallMode.ECMPartnerCard) Or (GGlobal.WindowMode = DallaBex.GDeclaration.ECallMode.ECMMilesCredit) _
        Or (GGlobal.WindowMode = DallaBex.GDeclaration.ECallMode.ECMMilesDebit) Or (GGlobal.WindowMode = DallaBex.GDeclaration.ECallMode.ECMLastRefund) Then
            ' In these call modes the form acts as a picker for one action. The open, badge, new,
            ' delete and print buttons are hidden, and the single cmdOneClick button is shown
            ' instead. LoadMessage later gives it its caption and grid selection style per mode.
            cmdOpen.Visible = False
            cmdOpenBadge.Visible = False
            cmdNew.Visible = False
            cmdDelete.Visible = False
            cmdPrint.Visible = False

            cmdOneClick.Visible = True
        End If

        ' messages
        LoadMessage()

        ' infolists
        loadCombo()

        ' par défaut
        AdvancedCriteria = False

        Cursor = System.Windows.Forms.Cursors.Default

    End Sub
    Private Sub InitList()

        ' TL is the grid held by MyList. Its options are set before MyList.Init, and the columns
        ' are bound after it.
        MyList.List = TDBGrid1
        TL = MyList.List

        MyList.MultipleSelect = True
        MyList.FontSize = 8
        MyList.bResetGrid = False

        MyList.Init(UpgradeSupport.DallaBexGGCGlobal_definst.GGC.DSN)

        ' Column indexes 0 to 10 are fixed here. LoadMessage sets captions by the same indexes,
        ' and the double-click handler reads the client code from column 0, so these three places
        ' must stay in step.
        TL.Columns(0).DataField = "CCode"
        TL.Columns(1).DataField = "Name"
        TL.Columns(2).DataField = "SurName"
        TL.Columns(3).DataField = "PostCode"
        TL.Columns(4).DataField = "Town"
        TL.Columns(5).DataField = "Label"
        TL.Columns(6).DataField = "ContractCustomer_Code"
        TL.Columns(7).DataField = "ClientType"
        TL.Columns(8).DataField = "CExternalRef"
        TL.Columns(9).DataField = "FExternalRef"
        TL.Columns(10).DataField = "FCode"

        Dim mCompany As New GData.GCompany
        UpgradeSupport.GDataGDGlobal_definst.GD.FindCompany(UpgradeSupport.DallaBexGGCGlobal_definst.GGC.CompanyCode, mCompany)

        ' Turns on value translation for the ClientType column, so stored codes show as labels.
        Dim SV As C1.Win.C1TrueDBGrid.ValueItems = TL.Columns(7).ValueItems
        SV.Translate = True

        Dim Valeur As C1.Win.C1TrueDBGrid.ValueItem

        Valeur = New C1.Win.C1TrueDBGrid.ValueItem
        ' A stored value of "*" is shown as a blank cell.
        Valeur.Value = "*"
        Valeur.DisplayValue = ""
        SV.Values.Add(Valeur)

        ' Adds one translation per system client-type item. The code is trimmed so a padded code
        ' still matches. For example, an item coded "VIP " maps the value "VIP" to its label
        ' without the code.
        For Each Item As GBasic.GItem In GData.GInfoList.MakeSystemItemList(mCompany, GData.GDeclaration.EInfoListType.ESysClientType)
            Valeur = New C1.Win.C1TrueDBGrid.ValueItem
            Valeur.Value = Item.Code.Trim
            Valeur.DisplayValue = Item.GetLabelWithoutCode
            SV.Values.Add(Valeur)
        Next

        SV = Nothing

    End Sub

    Private Sub RefreshList()
        ' The status bar update is guarded by Resume Next, so a failure in the percentage
        ' calculation cannot stop the refresh. On Error GoTo 0 below restores normal error
        ' handling before the row positioning.
        On Error Resume Next

        MyList.Refresh()

        ' A nonzero total counts as True in IIf. For example, 50 listed rows out of a total of 200
        ' gives 0.25, which is formatted as 25.00% in the current culture.
        Dim indicator As String = IIf(CInt(GGlobal.nbTotalClient), VB6.Support.Format(MyList.RowCount / CInt(GGlobal.nbTotalClient), "0.00%"), "")
        ' A zero percentage written with a comma decimal is dropped. Any other value is put in
        ' parentheses after the count, for example " (25.00%)".
        indicator = IIf(indicator = "0,00%", "", " (" & indicator & ")")
        'StatusBar
        GGlobal.GWGCI.DisplayStatusBar(CStr(MyList.RowCount) & " " & StatusMessage & indicator)

        On Error GoTo 0

        If MyList.RowCount > 0 Then

            ' GetCurRows(19) reads the position stored by SaveCurRows(19, ...) in the Closing
            ' handler. With nothing stored, the grid goes to the first row.
            If GGlobal.GWGCI.GetCurRows(19) = "" Then
                TL.MoveFirst()
            Else
                ' If moving to the saved position fails, control jumps to L0 and the grid steps
                ' back one row instead. Exit Sub keeps a successful move from falling through into
                ' that fallback.
                On Error GoTo L0
                TL.MoveRelative(0, GGlobal.GWGCI.GetCurRows(19))
                Exit Sub
L0:
                TL.MovePrevious()
            End If

        End If

    End Sub
    ''' <summary>
    ''' Runs a search by calling the Find button's Click handler directly, so it follows exactly the
    ''' same path as a user click.
    ''' </summary>
    Public Sub RefreshFind()

        CmdFind_Click(cmdFind, New System.EventArgs())

    End Sub


    Private Sub LoadMessage()

        ' The window title gets the local-database suffix only when GGC reports a local database.
        Text = GGlobal.MMessage.FindMessage(19, ELabel.ETitle) & _
                    IIf(UpgradeSupport.DallaBexGGCGlobal_definst.GGC.IsLocalDB(), GGlobal.GetLocalDBTitle(), "")

        framSelect.Text = GGlobal.MMessage.FindMessage(19, ELabel.EframSelect)
        cmdFind.Text = GGlobal.MMessage.FindMessage(19, ELabel.EcmdSearch)

        lblCode.Text = GGlobal.MMessage.FindMessage(19, ELabel.ElblCode)
        lblName.Text = GGlobal.MMessage.FindMessage(19, ELabel.ElblName)
        lblSurname.Text = GGlobal.MMessage.FindMessage(19, ELabel.ElblSurname)
        lblPostCode.Text = GGlobal.MMessage.FindMessage(19, ELabel.ElblPostCode)
        lblTown.Text = GGlobal.MMessage.FindMessage(19, ELabel.ElblTown)
        lblCountry.Text = GGlobal.MMessage.FindMessage(19, ELabel.ElblCountry)
        lblCType.Text = GGlobal.MMessage.FindMessage(19, ELabel.ElblCType)
        lblCCCode.Text = GGlobal.MMessage.FindMessage(19, ELabel.ElblCCCode)
        lblCRef.Text = GGlobal.MMessage.FindMessage(19, ELabel.ElblCRef)
        lblFRef.Text = GGlobal.MMessage.FindMessage(19, ELabel.ElblFRef)

        lblNumCard.Text = GGlobal.MMessage.FindMessage(19, ELabel.ElblNumCard)
        lblAdvanced.Text = GGlobal.MMessage.FindMessage(19, ELabel.ElblAdvanced)

        TL.Columns(0).Caption = GGlobal.MMessage.FindMessage(19, ELabel.EColCode)
        TL.Columns(1).Caption = GGlobal.MMessage.FindMessage(19, ELabel.EColName)
        TL.Columns(2).Caption = GGlobal.MMessage.FindMessage(19, ELabel.EColSurName)
        TL.Columns(3).Caption = GGlobal.MMessage.FindMessage(19, ELabel.EColPostCode)
        TL.Columns(4).Caption = GGlobal.MMessage.FindMessage(19, ELabel.EColTown)
        TL.Columns(5).Caption = GGlobal.MMessage.FindMessage(19, ELabel.EColCountry)
        TL.Columns(6).Caption = GGlobal.MMessage.FindMessage(19, ELabel.EColCCust)
        TL.Columns(7).Caption = GGlobal.MMessage.FindMessage(19, ELabel.EColCType)
        TL.Columns(8).Caption = GGlobal.MMessage.FindMessage(19, ELabel.EColCRef)
        TL.Columns(9).Caption = GGlobal.MMessage.FindMessage(19, ELabel.EColFRef)
        TL.Columns(10).Caption = GGlobal.MMessage.FindMessage(19, ELabel.EColFCode)

        ' The Open button reads as an open action in sale, modification, search and program modes,
        ' and as a choice action in select mode. In any other mode it keeps its existing text.
        If (GGlobal.WindowMode = DallaBex.GDeclaration.ECallMode.ECMSale) _
            Or (GGlobal.WindowMode = DallaBex.GDeclaration.ECallMode.ECMModification) _
            Or (GGlobal.WindowMode = DallaBex.GDeclaration.ECallMode.ECMSearch) _
            Or (GGlobal.WindowMode = DallaBex.GDeclaration.ECallMode.ECMProgram) Then
            cmdOpen.Text = GGlobal.MMessage.FindMessage(19, ELabel.EcmdOpen)
        ElseIf (GGlobal.WindowMode = DallaBex.GDeclaration.ECallMode.ECMSelect) Then
            cmdOpen.Text = GGlobal.MMessage.FindMessage(19, ELabel.EcmdChoice) 'SelectCaption
        End If

        cmdNew.Text = GGlobal.MMessage.FindMessage(19, ELabel.EcmdNew)
        cmdDelete.Text = GGlobal.MMessage.FindMessage(19, ELabel.EcmdDelete)
        cmdPrint.Text = GGlobal.MMessage.FindMessage(19, ELabel.ECmdPrint)
        cmdClose.Text = GGlobal.MMessage.FindMessage(19, ELabel.EcmdClose)
        cmdClean.Text = GGlobal.MMessage.FindMessage(19, ELabel.EcmdClean)


        ' Unlike cmdOpen, every mode outside the four listed gets the badge choice caption through
        ' the Else branch.
        If (GGlobal.WindowMode = DallaBex.GDeclaration.ECallMode.ECMSale) _
            Or (GGlobal.WindowMode = DallaBex.GDeclaration.ECallMode.ECMModification) _
            Or (GGlobal.WindowMode = DallaBex.GDeclaration.ECallMode.ECMSearch) _
            Or (GGlobal.WindowMode = DallaBex.GDeclaration.ECallMode.ECMProgram) Then
            cmdOpenBadge.Text = GGlobal.MMessage.FindMessage(19, ELabel.EcmdOpenBadge)
        Else
            cmdOpenBadge.Text = GGlobal.MMessage.FindMessage(19, ELabel.EcmdChoiceBadge) 'SelectBadgeCaption
        End If


        ' Pour pouvoir couper le client
        If GGlobal.WindowMode = DallaBex.GDeclaration.ECallMode.ECMBadge Then
            cmdOneClick.Text = GGlobal.MMessage.FindMessage(19, ELabel.EcmdMailingTag) 'cutCaption
            TDBGrid1.MultiSelect = C1.Win.C1TrueDBGrid.MultiSelectEnum.Simple
        ElseIf GGlobal.WindowMode = DallaBex.GDeclaration.ECallMode.ECMPV Then
            'Gestion Pts Vol sans TP
            cmdOneClick.Text = GGlobal.MMessage.FindMessage(19, ELabel.EcmdOrderArchive) 'SelectCaption
            TDBGrid1.MultiSelect = C1.Win.C1TrueDBGrid.MultiSelectEnum.Simple
        ElseIf GGlobal.WindowMode = DallaBex.GDeclaration.ECallMode.ECMGiftCard Then
            'Gestion Pts Vol sans TP
            cmdOneClick.Text = GGlobal.MMessage.FindMessage(19, ELabel.EcmdFollowup) 'SelectCaption
            TDBGrid1.MultiSelect = C1.Win.C1TrueDBGrid.MultiSelectEnum.None
        ElseIf GGlobal.WindowMode = DallaBex.GDeclaration.ECallMode.ECMPartnerCard Then
            'Gestion Pts Vol sans TP
            cmdOneClick.Text = GGlobal.MMessage.FindMessage(19, ELabel.EcmdMilesCredit) 'SelectCaption
            TDBGrid1.MultiSelect = C1.Win.C1TrueDBGrid.MultiSelectEnum.Simple

            ' Ajout Gestion des Miles pour carte Partenaire
        ElseIf GGlobal.WindowMode = DallaBex.GDeclaration.ECallMode.ECMMilesCredit Then
            cmdOneClick.Text = GGlobal.MMessage.FindMessage(19, ELabel.EcmdMilesDebit)      'Met à jour les miles
            TDBGrid1.MultiSelect = C1.Win.C1TrueDBGrid.MultiSelectEnum.Simple
        ElseIf GGlobal.WindowMode = DallaBex.GDeclaration.ECallMode.ECMMilesDebit Then
            cmdOneClick.Text = GGlobal.MMessage.FindMessage(19, ELabel.EcmdMilesReset)      'Met à jour les miles
            TDBGrid1.MultiSelect = C1.Win.C1TrueDBGrid.MultiSelectEnum.Simple
        ElseIf GGlobal.WindowMode = DallaBex.GDeclaration.ECallMode.ECMLastRefund Then
            cmdOneClick.Text = GGlobal.MMessage.FindMessage(19, ELabel.EcmdChoice) 'SelectCaption
            TDBGrid1.MultiSelect = C1.Win.C1TrueDBGrid.MultiSelectEnum.None
        End If


        ' These messages are kept in fields so the action handlers can show them later without
        ' looking them up again.
        StatusMessage = GGlobal.MMessage.FindMessage(19, ELabel.EStatus)
        DelMess = GGlobal.MMessage.FindMessage(19, ELabel.EDelMess)
        DelTitle = GGlobal.MMessage.FindMessage(19, ELabel.EDelTitle)

        ' The mailing message ends with the full path of the CSV file under G7Path\WorkDb.
        MailingMess = GGlobal.MMessage.FindMessage(19, ELabel.EMailingMess) & " " & UpgradeSupport.GBasicGBGlobal_definst.GB.G7Path & "\WorkDb\MailingClient.csv"
        MailingTitle = GGlobal.MMessage.FindMessage(19, ELabel.EMailingTitle)
        SelectAtLeastOneCustomer = GGlobal.MMessage.FindMessage(19, ELabel.ESelectAtLeastOneCustomer)
        NoMailingTitle = GGlobal.MMessage.FindMessage(19, ELabel.ENoMailingTitle)

        ' Ajout Gestion des Miles pour carte Partenaire
        milesCreditTitle = GGlobal.MMessage.FindMessage(19, ELabel.EMilesCreditTitle)
        milesCreditTitleError = GGlobal.MMessage.FindMessage(19, ELabel.EMilesCreditTitleError)
        milesCreditSuccessText = GGlobal.MMessage.FindMessage(19, ELabel.EMilesCreditSuccessText)
        milesDebitTitle = GGlobal.MMessage.FindMessage(19, ELabel.EMilesDebitTitle)
        milesDebitTitleError = GGlobal.MMessage.FindMessage(19, ELabel.EMilesDebitTitleError)
        milesDebitSuccessText = GGlobal.MMessage.FindMessage(19, ELabel.EMilesDebitSuccessText)
        milesResetTitle = GGlobal.MMessage.FindMessage(19, ELabel.EMilesResetTitle)
        milesResetTitleError = GGlobal.MMessage.FindMessage(19, ELabel.EMilesResetTitleError)
        milesResetSuccessText = GGlobal.MMessage.FindMessage(19, ELabel.EMilesResetSuccessText)
        milesResetConfirm = GGlobal.MMessage.FindMessage(19, ELabel.EMilesResetConfirmation)
    End Sub

    Private Sub frmClientList_Closing(ByVal eventSender As System.Object, ByVal eventArgs As System.ComponentModel.CancelEventArgs) Handles Me.Closing

        On Error Resume Next

        ' Saves the row count and the current bookmark under key 19, so RefreshList can restore
        ' the position next time. Resume Next keeps a failed save from blocking the close.
        GGlobal.GWGCI.SaveCurRows(19, MyList.RowCount, TL.Bookmark)

    End Sub

    Private Sub frmClientList_Closed(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Closed

        ' Each connection is closed under Resume Next, so one failure does not leave the others
        ' open. The status bar text this form set is then cleared.
        On Error Resume Next
        GComboListcountry.GConnectClose()
        GComboCCCode.GConnectClose()
        GComboCType.GConnectClose()
        GSelLimit.GConnectClose()

        GGlobal.GWGCI.DisplayStatusBar("")
        On Error GoTo 0

    End Sub
    Private Sub GComboListcountry_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GComboListcountry.Change
        ' As soon as a country is chosen, focus moves to the Find button.
        If GComboListcountry.defText <> "" Then
            cmdFind.Focus()
        End If

    End Sub
    Private Sub GComboListcountry_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GComboListcountry.Enter
        ' While a search field has focus, Find is the default button, so pressing Enter starts the
        ' search. The same pattern repeats for each search field below.
        VB6.Support.SetDefault(cmdFind, True)
    End Sub
    Private Sub GMaskCode_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GMaskCode.Enter
        VB6.Support.SetDefault(cmdFind, True)
    End Sub
    Private Sub GMaskCode_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GMaskCode.Leave
        ' Leaving a filled search field moves focus to Find. An empty field lets focus move on
        ' normally. Each Leave handler below follows the same rule.
        If GMaskCode.Text <> "" Then
            cmdFind.Focus()
        End If
    End Sub

    Private Sub GMaskName_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GMaskName.Enter
        VB6.Support.SetDefault(cmdFind, True)
    End Sub
    Private Sub GMaskName_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GMaskName.Leave
        If GMaskName.Text <> "" Then
            cmdFind.Focus()
        End If
    End Sub

    Private Sub GMaskSurname_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GMaskSurname.Leave
        If GMaskSurname.Text <> "" Then
            cmdFind.Focus()
        End If
    End Sub

    Private Sub GMaskPostCode_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GMaskPostCode.Enter
        VB6.Support.SetDefault(cmdFind, True)
    End Sub

    Private Sub GMaskPostCode_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GMaskPostCode.Leave
        If GMaskPostCode.Text <> "" Then
            cmdFind.Focus()
        End If
    End Sub

    Private Sub GMaskSurname_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GMaskSurname.Enter
        VB6.Support.SetDefault(cmdFind, True)
    End Sub

    Private Sub GMaskTown_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GMaskTown.Enter
        VB6.Support.SetDefault(cmdFind, True)
    End Sub

    Private Sub GMaskTown_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GMaskTown.Leave
        If GMaskTown.Text <> "" Then
            cmdFind.Focus()
        End If
    End Sub

    Private Sub GMaskCRef_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GMaskCRef.Enter
        VB6.Support.SetDefault(cmdFind, True)
    End Sub
    Private Sub GMaskCRef_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GMaskCRef.Leave
        If GMaskCRef.Text <> "" Then
            cmdFind.Focus()
        End If
    End Sub

    Private Sub GMaskFRef_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GMaskFRef.Enter
        VB6.Support.SetDefault(cmdFind, True)
    End Sub
    Private Sub GMaskFRef_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GMaskFRef.Leave
        If GMaskFRef.Text <> "" Then
            cmdFind.Focus()
        End If
    End Sub

    ''' <summary>
    ''' What a double-click does depends on GGlobal.WindowMode, and only when the grid shows at
    ''' least one row. Modes without a Case here ignore the double-click.
    ''' </summary>
    Private Sub TDBGrid1_DblClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TDBGrid1.DoubleClick
        Dim LocCClientCode As GBasic.GBString

        LocCClientCode = New GBasic.GBString

        If TL.VisibleRows > 0 Then
            Select Case GGlobal.WindowMode

                Case DallaBex.GDeclaration.ECallMode.ECMSale, _
                     DallaBex.GDeclaration.ECallMode.ECMProgram, _
                     DallaBex.GDeclaration.ECallMode.ECMModification, _
                     DallaBex.GDeclaration.ECallMode.ECMFamily

                    ' The client code comes from column 0 of the current row. A fresh GClient is
                    ' created and filled by FindClient, so no data from a previous client is left
                    ' behind.
                    LocCClientCode.Value = TL.Columns(0).Text
                    UpgradeSupport.DallaBexGGCGlobal_definst.GGC.Client = New DallaBex.GClient
                    UpgradeSupport.DallaBexGGCGlobal_definst.GGC.FindClient(UpgradeSupport.DallaBexGGCGlobal_definst.GGC.CompanyCode, LocCClientCode, UpgradeSupport.DallaBexGGCGlobal_definst.GGC.Client)
                    ' Only in sale mode, and only when no family is loaded yet, the family is also
                    ' looked up from the same client code.
                    If UpgradeSupport.DallaBexGGCGlobal_definst.GGC.Family Is Nothing And GGlobal.WindowMode = DallaBex.GDeclaration.ECallMode.ECMSale Then
                        UpgradeSupport.DallaBexGGCGlobal_definst.GGC.Family = New DallaBex.GFamily
                        UpgradeSupport.DallaBexGGCGlobal_definst.GGC.FindFamilyFromClient(UpgradeSupport.DallaBexGGCGlobal_definst.GGC.CompanyCode, LocCClientCode, UpgradeSupport.DallaBexGGCGlobal_definst.GGC.Family)
                    End If
                    Me.Close()

                Case DallaBex.GDeclaration.ECallMode.ECMSearch

                    ' Search mode takes the same path as clicking the Open button.
                    cmdOpen_Click(cmdOpen, New System.EventArgs())

                Case DallaBex.GDeclaration.ECallMode.ECMSelect, _
                     DallaBex.GDeclaration.ECallMode.ECMGiftCard

                    ' Select and gift card modes just close the form, without loading the client
                    ' here.
                    Me.Close()
            End Select
        End If

    End Sub
    Private Sub TDBGrid1_RowColChange(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.RowColChangeEventArgs) Handles TDBGrid1.RowColChange
        ' Row or column moves refresh the context only when criteria are set. Selection changes
        ' below always refresh it.
        If Not EmptyCriteria Then
            UpdateContext()
        End If
    End Sub
    Private Sub TDBGrid1_SelChange(ByVal eventSender As System.Object, ByVal eventArgs As C1.Win.C1TrueDBGrid.CancelEventArgs) Handles TDBGrid1.SelChange
        UpdateContext()
    End Sub
    Private Sub loadCombo()

        ' infolists
        Dim strSQL As String

        ' Country list: trimmed codes and labels of the configured country info list, taken from
        ' company-specific rows or rows with a single-space CompanyCode. Each VBtoSQLEgal value is
        ' appended straight after its column name to form that column's condition.
        strSQL = "SELECT LTRIM(RTRIM(Code)) AS LCode,LTRIM(RTRIM(Label)) AS LLabel"
        strSQL = strSQL & " FROM tmpInfoLabel"
        strSQL = strSQL & " WHERE (CompanyCode" & UpgradeSupport.DallaBexGGCGlobal_definst.GGC.CConfig.ILCountry_CompanyCode.VBtoSQLEgal
        strSQL = strSQL & " OR CompanyCode = ' ' )"
        strSQL = strSQL & " AND InfoList_Code" & UpgradeSupport.DallaBexGGCGlobal_definst.GGC.CConfig.InfoListCountry.VBtoSQLEgal
        strSQL = strSQL & " AND InfoType=" & CStr(GBasic.GDeclaration.EInfoType.INFOITEM)
        strSQL = strSQL & " ORDER BY Code"

        GComboListcountry.DSN = UpgradeSupport.DallaBexGGCGlobal_definst.GGC.DSN
        GComboListcountry.SQL = UpgradeSupport.DallaBexGGCGlobal_definst.GGC.MakeQueryUnicode(strSQL)
        GComboListcountry.BoundColumn = "LCode"
        GComboListcountry.ListField = "LLabel"


        ' The company record decides whether the contract customer list is sorted by code or by
        ' name.
        Dim cc As GData.GCompany = GData.GCompany.GetCompanyByCode(UpgradeSupport.DallaBexGGCGlobal_definst.GGC.CompanyCode.Value)

        ' With no cash desk model code, the contract customer list comes from ContractCustomer for
        ' the current company. Otherwise it comes from TmpCDMContractCustomer, limited to the
        ' current model. Both build labels as code, space, name, for example "A12 North Store".
        If UpgradeSupport.DallaBexGGCGlobal_definst.GGC.CDMCode.Value = "" Then


            strSQL = "SELECT LTRIM(RTRIM(Code)) AS LCode,"
            strSQL = strSQL & "LTRIM(RTRIM(Code))+' '+LTRIM(RTRIM(Name)) AS LLabel"
            strSQL = strSQL & " FROM ContractCustomer"
            strSQL = strSQL & " WHERE CompanyCode" & UpgradeSupport.DallaBexGGCGlobal_definst.GGC.CompanyCode.VBtoSQLEgal
            strSQL = strSQL & " ORDER BY"
            If cc.B2BOrderBy = GData.GDeclaration.EOrderContractCustomer.EOCCCode Then
                strSQL = strSQL & " Code"
            Else
                strSQL = strSQL & " Name"
            End If

        Else

            strSQL = " SELECT LTRIM(RTRIM(ContractCustomer_Code)) AS LCode,"
            strSQL = strSQL & "LTRIM(RTRIM(ContractCustomer_Code))+' '+LTRIM(RTRIM(ContractCustomer_Name)) AS LLabel"
            strSQL = strSQL & " FROM TmpCDMContractCustomer"
            strSQL = strSQL & " WHERE CashDeskModel_CompanyCode" & UpgradeSupport.DallaBexGGCGlobal_definst.GGC.CompanyCode.VBtoSQLEgal
            strSQL = strSQL & " AND CashDeskModel_Code" & UpgradeSupport.DallaBexGGCGlobal_definst.GGC.CDMCode.VBtoSQLEgal
            strSQL = strSQL & " ORDER BY"
            If cc.B2BOrderBy = GData.GDeclaration.EOrderContractCustomer.EOCCCode Then
                strSQL = strSQL & " ContractCustomer_Code"
            Else
                strSQL = strSQL & " ContractCustomer_Name"
            End If


        End If

        ' This combo uses the GD connection and its query is passed as is, while the country combo
        ' uses GGC.DSN and MakeQueryUnicode.
        GComboCCCode.DSN = UpgradeSupport.GDataGDGlobal_definst.GD.DSN
        GComboCCCode.SQL = strSQL
        GComboCCCode.BoundColumn = "LCode"
        GComboCCCode.ListField = "LLabel"

        ' Client types come from InfoListItem rows of the system client-type list, for the current
        ' company or with a single-space CompanyCode. They are sorted by code and then by label.
        strSQL = "SELECT LTRIM(RTRIM(Code)) AS LCode,LTRIM(RTRIM(Code))+' '+LTRIM(RTRIM(Label)) AS LLabel"
        strSQL = strSQL & " FROM InfoListItem "
        strSQL = strSQL & " WHERE (CompanyCode" & UpgradeSupport.DallaBexGGCGlobal_definst.GGC.CompanyCode.VBtoSQLEgal
        strSQL = strSQL & " OR CompanyCode = ' ' )"
        strSQL = strSQL & " AND InfoList_Code" & New GBasic.GBString(UpgradeSupport.GDataGDGlobal_definst.GD.GetSystemInfoList(GData.GDeclaration.EInfoListType.ESysClientType).Code).VBtoSQLEgal
        strSQL = strSQL & " ORDER BY Code,Label"

        GComboCType.DSN = UpgradeSupport.GDataGDGlobal_definst.GD.DSN
        GComboCType.SQL = strSQL
        GComboCType.BoundColumn = "LCode"
        GComboCType.ListField = "LLabel"
    End Sub
    Private Sub loadGSelLimit()
        Dim req As String

        ' Limits for the current company whose CriteriaTypeCode equals GGlobal.CriteriaType. Each
        ' is listed as SCode, with "code label" as SLabel.
        req = "SELECT LTRIM(RTRIM(Code)) AS SCode,LTRIM(RTRIM(Code)) + ' ' +LTRIM(RTRIM(Label)) AS SLabel"
        req = req & " FROM Limit"
        req = req & " WHERE CompanyCode" & UpgradeSupport.DallaBexGGCGlobal_definst.GGC.CompanyCode.VBtoSQLEgal
        req = req & " AND CriteriaTypeCode=" & CStr(GGlobal.CriteriaType)

        GSelLimit.DSN = UpgradeSupport.DallaBexGGCGlobal_definst.GGC.DSN
        GSelLimit.SQL = UpgradeSupport.DallaBexGGCGlobal_definst.GGC.MakeQueryUnicode(req)
        GSelLimit.CodeField = "SCode"
        GSelLimit.LabelField = "SLabel"

    End Sub

    ''' <summary>
    ''' Builds the client query text from the criteria on the form and returns it.
    ''' </summary>
    Private Function reqReport() As String
        Dim where As GBasic.GBBoolean

        where = New GBasic.GBBoolean
        where.Value = True

        Dim Request As String

        reqReport = ""

        ' Extra tables are added to the FROM list with commas when criteria need them. DISTINCT
        ' collapses the repeated client rows this can produce, for example one row per badge of
        ' the same client.
        Request = "SELECT DISTINCT Client.ContractCustomer_CompanyCode,Client.ContractCustomer_Code,Client.ClientType,Client.Country_ListCode," & _
                  "Client.CompanyCode,Client.Code,Client.Name,Client.Surname,Client.PostCode,Client.Town,Client.CExternalRef," & _
                  "Client.Address1,Client.Address2,Client.Address3,Client.Address4,Client.NPAI"
        Request = Request & " FROM Client"

        If (GMaskNum.Text <> "") Or (myLimit.queryConcerningTheCard()) Then
            Request = Request & ", BadgeHisto"
        End If

        ' on interroge les opérations
        If myLimit.queryConcerningTheSale() Then
            Request = Request & ",ClientSaleOperation"
        End If

        ' on interroge les opérations de paiement
        If myLimit.queryConcerningThePayment Then
            Request = Request & ",ClientPaymentOperation"
        End If

        ' on interroge l'historique des miles
        If myLimit.queryConcerningTheMileHisto() Then
            Request = Request & ",MileHisto"
        End If

        'Company Code
        Request = Request & " WHERE Client.CompanyCode" & UpgradeSupport.DallaBexGGCGlobal_definst.GGC.CompanyCode.VBtoSQLEgal

        ' When the last operation has a nonzero internal reference and is not a bonus change,
        ' results are limited by its contract customer. If it has one, the query keeps that
        ' contract customer's clients plus clients with none. If it has none, only clients without
        ' a contract customer are kept.
        If UpgradeSupport.DallaBexGGCGlobal_definst.GGC.LastOperation IsNot Nothing Then
            If UpgradeSupport.DallaBexGGCGlobal_definst.GGC.LastOperation.InternalRef <> 0 And UpgradeSupport.DallaBexGGCGlobal_definst.GGC.LastOperation.OperationType <> GSale.GDeclaration.EOperation.OPBonuschange Then
                If UpgradeSupport.DallaBexGGCGlobal_definst.GGC.LastOperation.ContractCustomerCode.Value <> "" Then
                    Request = Request & " AND ((Client.ContractCustomer_CompanyCode" & UpgradeSupport.DallaBexGGCGlobal_definst.GGC.LastOperation.CompanyCode.VBtoSQLEgal
                    Request = Request & " AND Client.ContractCustomer_Code" & UpgradeSupport.DallaBexGGCGlobal_definst.GGC.LastOperation.ContractCustomerCode.VBtoSQLEgal
                    Request = Request & ") OR (Client.ContractCustomer_Code IS NULL))"
                Else
                    Request = Request & " AND Client.ContractCustomer_CompanyCode IS NULL"
                    Request = Request & " AND Client.ContractCustomer_Code IS NULL"
                End If
            End If
        End If

        ' Criteria
        myLimit.GetAllCriteria()

        ' Card
        If (GMaskNum.Text <> "") Or (myLimit.queryConcerningTheCard()) Then
            ' The BadgeHisto join condition is added under the same test that put the table into
            ' the FROM list.
            Request = Request & " AND BadgeHisto.CompanyCode=Client.CompanyCode"
            Request = Request & " AND BadgeHisto.Client_Code=Client.Code"
        End If


        ' Miles Histo
        If (myLimit.queryConcerningTheMileHisto()) Then
            ' MileHisto is matched to the client on company code and client code.
            Request = Request & " AND MileHisto.CompanyCode=Client.CompanyCode"
            Request = Request & " AND MileHisto.ClientCode=Client.Code"
        End If

        ' AdvancedCriteria picks which criteria builder supplies the closing conditions.
        If AdvancedCriteria Then
            Request = Request & SelectAdvancedCriteria(False)
        Else
            Request = Request & SelectCriteria(True)
        End If
        reqReport = Request
    End Function

End Class
