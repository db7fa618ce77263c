' Drives a family record editor that creates or edits one family and manages its member list. On
' Load it loads an existing family into the fields, or builds a new family code and saves the
' family at once, then builds the member grid query and sets captions. The shared GGC.Family
' object holds the family in memory; SaveFamily copies the fields into it and writes it. Child
' dialogs (frmMember, mdiClient) edit members and clients, and each one is followed by a list
' refresh and a recompute of button states. Modify, Create, bAdd and bOKClose decide whether
' saving uses AddNew or Update and whether closing prompts.
Option Strict Off
Option Explicit On
Imports GUI
Imports GBasic
Imports GData
Imports DallaBex
Imports UpgradeSupport
Imports Microsoft.VisualBasic.Compatibility
Friend Class mdiFamily
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' MyList wraps the grid control and owns its query (Req), column mapping and selection.
    ''' </summary>
    Dim MyForm As New GForm
    Dim MyList As New GTDBGrid
    ''' <summary>
    ''' Holds the same grid as MyList.List once InitMemberList has run; it is Nothing before that,
    ''' so any code touching TL must run after InitMemberList.
    ''' </summary>
    Dim TL As C1.Win.C1TrueDBGrid.C1TrueDBGrid
    ''' <summary>
    ''' Each value's ordinal is used as the message index within group 17, so entries must stay in
    ''' the same order as the message table; inserting one shifts every later caption and message.
    ''' </summary>
    Private Enum ELabel
        ETitle = 0
        EfraId
        ElblCode
        ElblFRef
        ElblLabel
        ElblFType
        EchkMailing
        EfraMember
        EColMCode
        EColMRef
        EColMName
        EColMSurname
        EColMLink
        EcmdOpen
        EcmdAdd
        EcmdDelete
        EcmdOK
        EcmdCancel
        EcmdHelp
        ETitleNew
        EDeleteMess
        EDeleteTitleMess
        EOkMess
        EOkTitleMess
        EcmdClient
        EcmdNew
        EErrNoFamilyChef
        EchkCommercialMailing
        EchkThirdPartMailing
        ElblMailing
    End Enum
    'Column mapping in TL
    Private Const CMCHEF As Short = 0
    Private Const CMCODE As Short = 1
    Private Const CMREF As Short = 2
    Private Const CMNAME As Short = 3
    Private Const CMSURNAME As Short = 4
    Private Const CMLINK As Short = 5
    ''' <summary>
    ''' Hidden column that feeds the member picture in the FetchRowStyle handler.
    ''' </summary>
    Private Const CMSEX As Short = 6
    'Mem sort order
    Dim ColMember As Byte
    ''' <summary>
    ''' Flips on each repeated click of the same header and resets to ascending when a different
    ''' header is clicked.
    ''' </summary>
    Dim descMember As Boolean
    ''' <summary>
    ''' Set by the caller before showing the form; also cleared once the family label is edited.
    ''' </summary>
    Public Create As Boolean
    ''' <summary>
    ''' Set by every edit and by every child dialog that may change members; OKQuit saves only when
    ''' it is set.
    ''' </summary>
    Dim Modify As Boolean
    ''' <summary>
    ''' Set after a member is added through cmdAdd, so SaveFamily uses Update instead of AddNew.
    ''' </summary>
    Dim bAdd As Boolean
    ''' <summary>
    ''' True only when OKQuit closes the form, so the Closing handler skips its unsaved-changes
    ''' prompt.
    ''' </summary>
    Dim bOKClose As Boolean
    ''' <summary>
    ''' Stays False until Load finishes, so early change events raised while Load fills the fields
    ''' do nothing in UpdateContext.
    ''' </summary>
    Dim bLoadOk As Boolean
    Dim AllowUpd As Boolean
    ''' <summary>
    ''' Permission passed to the client dialogs through GGC.AllowUpd, kept apart from AllowUpd for
    ''' the family.
    ''' </summary>
    Dim CliAllowUpdate As Boolean
    Public FamilyCode As New GBasic.GBString
    Public bCloseFamilyList As Boolean

	''' <summary>
	''' Needs TL, so it runs after InitMemberList; grid column 0 keeps the blank caption set there.
	''' </summary>
	Private Sub LoadMessage()

        
		If Create Then
			Me.Text = GGlobal.MMessage.FindMessage(17, ELabel.ETitleNew)
		Else
			Me.Text = GGlobal.MMessage.FindMessage(17, ELabel.ETitle) & FamilyCode.Value
		End If
		fraId.Text = GGlobal.MMessage.FindMessage(17, ELabel.EfraId)
		lblCode.Text = GGlobal.MMessage.FindMessage(17, ELabel.ElblCode)
		lblFRef.Text = GGlobal.MMessage.FindMessage(17, ELabel.ElblFRef)
		lblLabel.Text = GGlobal.MMessage.FindMessage(17, ELabel.ElblLabel)
		lblFType.Text = GGlobal.MMessage.FindMessage(17, ELabel.ElblFType)
		chkMailing.Text = GGlobal.MMessage.FindMessage(17, ELabel.EchkMailing)
        chkCommercialMailing.Text = GGlobal.MMessage.FindMessage(17, ELabel.EchkCommercialMailing)
        chkThirdPartMailing.Text = GGlobal.MMessage.FindMessage(17, ELabel.EchkThirdPartMailing)
        grpMailing.Text = GGlobal.MMessage.FindMessage(17, ELabel.ElblMailing)
		fraMember.Text = GGlobal.MMessage.FindMessage(17, ELabel.EfraMember)
		TL.Columns.Item(1).Caption = GGlobal.MMessage.FindMessage(17, ELabel.EColMCode)
		TL.Columns.Item(2).Caption = GGlobal.MMessage.FindMessage(17, ELabel.EColMRef)
		TL.Columns.Item(3).Caption = GGlobal.MMessage.FindMessage(17, ELabel.EColMName)
		TL.Columns.Item(4).Caption = GGlobal.MMessage.FindMessage(17, ELabel.EColMSurname)
		TL.Columns.Item(5).Caption = GGlobal.MMessage.FindMessage(17, ELabel.EColMLink)
		cmdOpen.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGGUIDMEdit)
        cmdClient.Text = GGlobal.MMessage.FindMessage(17, CInt(ELabel.EcmdClient))
        cmdNewCli.Text = GGlobal.MMessage.FindMessage(17, CInt(ELabel.EcmdNew))
		cmdAdd.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGGUIDMAdd)
		cmdDelete.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGGUIDMDelete)
		cmdOK.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGGUIDMOK)
		cmdCancel.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.GCancel)
		cmdHelp.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGGUIDHelp)

	End Sub
    ''' <summary>
    ''' Fills the family type combo from the family-type list labels; the UNION adds a row with a
    ''' space code and an empty label so the user can pick no type.
    ''' </summary>
    Sub loadCombo()

        Dim tmpSQL As String

        tmpSQL = "SELECT LTRIM(RTRIM(Code)) AS LCode,"
        tmpSQL = tmpSQL & "LTRIM(RTRIM(Label)) AS LLabel"
        tmpSQL = tmpSQL & " FROM tmpInfoLabel"
        tmpSQL = tmpSQL & " WHERE CompanyCode" & GGC.CConfig.FamilyType_CompanyCode.VBtoSQLEgal
        tmpSQL = tmpSQL & " AND InfoList_Code" & GGC.CConfig.FamilyTypeList.VBtoSQLEgal
        tmpSQL = tmpSQL & " AND InfoType=" & DallaBex.GDeclaration.EInfoLabelType.EILTList
        tmpSQL = tmpSQL & " UNION SELECT ' ' AS LCode, '' AS LLabel"
        tmpSQL = tmpSQL & " FROM tmpInfoLabel"
        tmpSQL = tmpSQL & " ORDER BY LCode"

        GcboType.DSN = GGC.DSN
        GcboType.SQL = GGC.MakeQueryUnicode(tmpSQL)
        GcboType.BoundColumn = "LCode"
        GcboType.ListField = "LLabel"

	End Sub
	''' <summary>
	''' Reloads the grid with the current MyList.Req; MoveFirst runs only when there are rows, as
	''' the grid has no row to move to otherwise.
	''' </summary>
	Private Sub RefreshList()

		MyList.Refresh()
		If MyList.RowCount > 0 Then TL.MoveFirst()

	End Sub
    ''' <summary>
    ''' Binds MyList to TDBGrid1, sets the query before Init, then maps each column index to a field
    ''' of MakeReq's SELECT by name.
    ''' </summary>
    Private Sub InitMemberList()


        MyList.List = Me.TDBGrid1
        TL = MyList.List

        MyList.Req = MakeReq()

        MyList.FontSize = 8
        MyList.MultipleSelect = True

        MyList.bResetGrid = False
        MyList.Init(GGC.DSN)

        MyList.MapColumn(CMCHEF).Caption = ""
        MyList.MapColumn(CMCHEF).DataField = "FamilyChef"
        MyList.MapColumn(CMCHEF).Width = 400
        MyList.MapColumn(CMCHEF).Alignment = C1.Win.C1TrueDBGrid.AlignHorzEnum.Center
        ' The FamilyChef value is shown through value items: True shows the chef picture and False
        ' shows nothing.
        With TL.Columns.Item(CMCHEF).ValueItems
            .Values.Add(New C1.Win.C1TrueDBGrid.ValueItem(CStr(True), System.Drawing.Image.FromFile(GBasic.GGBasic.LocalPath(GBasicGBGlobal_definst.GB.G7Path & "\Picture\NewChef.png"))))
            .Values.Add(New C1.Win.C1TrueDBGrid.ValueItem(CStr(False), ""))
            .Translate = True
        End With

        MyList.MapColumn(CMCODE).DataField = "MCode"
        MyList.MapColumn(CMCODE).Width = 1600
        MyList.MapColumn(CMCODE).Alignment = C1.Win.C1TrueDBGrid.AlignHorzEnum.Center
        MyList.MapColumn(CMREF).DataField = "MRef"
        MyList.MapColumn(CMREF).Width = 1200
        MyList.MapColumn(CMNAME).DataField = "MName"
        MyList.MapColumn(CMNAME).Width = 2300
        MyList.MapColumn(CMSURNAME).DataField = "MSurname"
        MyList.MapColumn(CMSURNAME).Width = 2300
        MyList.MapColumn(CMLINK).DataField = "MLink"
        MyList.MapColumn(CMLINK).Width = 700
        MyList.MapColumn(CMSEX).DataField = "SEX"
        MyList.MapColumn(CMSEX).Visible = False

    End Sub
    ''' <summary>
    ''' Builds the member query as the UNION of two selects over Member and Client for this family.
    ''' The first returns members whose FamilyLink_ListCode matches a family-link label, either for
    ''' the member's company or with a blank company code, with that label as MLink. The second
    ''' returns members with no such label and a NULL MLink. GROUP BY over every output column folds
    ''' the duplicate rows the joins can produce.
    ''' </summary>
    Private Function MakeReq() As String

        Dim req As String

        req = "(SELECT LTRIM(RTRIM(C.Code)) AS MCode,LTRIM(RTRIM(C.CExternalRef)) AS MRef,"
        req = req & "LTRIM(RTRIM(C.Name)) AS MName,LTRIM(RTRIM(C.Surname)) AS MSurname,"
        req = req & "I.Label AS MLink,M.FamilyChef,C.SEX"
        req = req & " FROM Member AS M,Client AS C,tmpInfoLabel AS I"
        req = req & " WHERE ((M.CompanyCode=I.CompanyCode"
        req = req & " AND M.FamilyLink_ListCode=I.Code"
        req = req & " AND I.InfoList_Code" & GGC.CConfig.FamilyLinkList.VBtoSQLEgal
        req = req & " AND I.InfoType=" & DallaBex.GDeclaration.EInfoLabelType.EILTList & ")"
        req = req & " OR (RTRIM(I.CompanyCode)=''"
        req = req & " AND M.FamilyLink_ListCode=I.Code"
        req = req & " AND I.InfoList_Code" & GGC.CConfig.FamilyLinkList.VBtoSQLEgal
        req = req & " AND I.InfoType=" & DallaBex.GDeclaration.EInfoLabelType.EILTList & "))"
        req = req & WhereClause()
        ' The closing parenthesis ends the first select, so the ORDER BY from orderBy applies to
        ' the whole UNION and sorts by the aliases of the first select.
        req = req & " GROUP BY C.Code,C.CExternalRef,C.Name,C.Surname,I.Label,M.FamilyChef,C.SEX)"

        req = req & " UNION "

        req = req & "(SELECT LTRIM(RTRIM(C.Code)) AS MCode,LTRIM(RTRIM(C.CExternalRef)) AS MRef,"
        req = req & "LTRIM(RTRIM(C.Name)) AS MName,LTRIM(RTRIM(C.Surname)) AS MSurname,"
        ' The unnamed NULL takes the MLink name from the first select, so sorting on MLink also
        ' covers these rows.
        req = req & "NULL,M.FamilyChef,C.SEX"
        req = req & " FROM Member AS M,Client AS C"
        req = req & " WHERE NOT EXISTS (SELECT I.Code FROM tmpInfoLabel AS I "
        req = req & "WHERE ((M.CompanyCode=I.CompanyCode AND M.FamilyLink_ListCode=I.Code"
        req = req & " AND I.InfoList_Code" & GGC.CConfig.FamilyLinkList.VBtoSQLEgal
        req = req & " AND I.InfoType=" & DallaBex.GDeclaration.EInfoLabelType.EILTList
        req = req & ") OR (RTRIM(I.CompanyCode)=''AND M.FamilyLink_ListCode=I.Code "
        req = req & " AND I.InfoList_Code" & GGC.CConfig.FamilyLinkList.VBtoSQLEgal
        req = req & " AND I.InfoType=" & DallaBex.GDeclaration.EInfoLabelType.EILTList & ")))"
        req = req & WhereClause()
        req = req & " GROUP BY C.Code,C.CExternalRef,C.Name,C.Surname,M.FamilyChef,C.SEX)"
        req = req & orderBy()

        MakeReq = GGC.MakeQueryUnicode(req)

    End Function
	''' <summary>
	''' Rebuilds the query for the current sort; with Reload False (at Load) the grid is not
	''' reloaded here, as the first Activated call loads it.
	''' </summary>
	Private Sub DisplayMembers(ByRef Reload As Boolean)

		MyList.Req = MakeReq()
		If Reload = True Then
			RefreshList()
			TL.MoveFirst()
		End If
		UpdateContextM()
	End Sub
    ''' <summary>
    ''' Starts with AND, so it can only be appended after an existing WHERE condition, as MakeReq
    ''' does in both selects.
    ''' </summary>
    Private Function WhereClause() As String

        WhereClause = "AND M.CompanyCode" & GGC.CompanyCode.VBtoSQLEgal & " AND M.Family_Code" & FamilyCode.VBtoSQLEgal
        WhereClause = WhereClause & " AND M.CompanyCode=C.CompanyCode"
        WhereClause = WhereClause & " AND M.Client_Code=C.Code"

    End Function
    ''' <summary>
    ''' Example: after a click on header 3 and then a second click on it, ColMember is 3 and
    ''' descMember is True, giving " ORDER BY MName DESC".
    ''' </summary>
    Private Function orderBy() As String

        Dim req As String

        req = " ORDER BY"

        Select Case ColMember
            Case 1
                req = req & " MCode"
            Case 2
                req = req & " MRef"
            Case 3
                req = req & " MName"
            Case 4
                req = req & " MSurname"
            Case 5
                req = req & " MLink"
            Case Else
                req = req & " MCode, MName"
        End Select

        req = req & IIf(descMember, " DESC", " ASC")

        orderBy = req

    End Function
	''' <summary>
	''' Recomputes field and OK/Cancel states; it does nothing until bLoadOk is set at the end of
	''' Load.
	''' </summary>
	Private Sub UpdateContext()

        Dim AllowU As Boolean

		If bLoadOk Then

            AllowU = AllowUpd

            ' OK needs update rights, at least one visible member with a family chef, and a
            ' non-blank label; each condition goes through IsFieldValid with the control it
            ' concerns, and its result is what counts.
            AllowU = AllowU And GUIGUIGlobal_definst.GU.IsFieldValid(TL.VisibleRows > 0 And OneFamilyChef(), fraMember)
            AllowU = AllowU And GUIGUIGlobal_definst.GU.IsFieldValid(Trim(mskLabel.Text) <> "", lblLabel)

			' Cancel is blocked while members exist without a chef, so the family cannot be left
			' headless that way.
			cmdCancel.Enabled = OneFamilyChef()
			cmdOK.Enabled = AllowU
            ' In select mode the new-client button follows GGC.AllowCreate here; in other modes
            ' UpdateContextM sets it from AllowUpd.
            If GGlobal.WindowMode = ECallMode.ECMSelect Then
                cmdNewCli.Enabled = GGC.AllowCreate
            End If

			mskLabel.GEnabled = AllowUpd
			GcboType.GEnabled = AllowUpd
            chkMailing.Enabled = AllowUpd
            chkCommercialMailing.Enabled = AllowUpd
            chkThirdPartMailing.Enabled = AllowUpd

            ' With no external reference to show, the reference frame is hidden and the id frame
            ' takes the member frame's width and stretches with the form; otherwise the id frame
            ' is fixed at 220.
            If Create Or GGC.Family.FExternalRef.Value = "" Then
                fraExternalRef.Visible = False
                fraId.Width = fraMember.Width
                fraId.Anchor = System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
            Else
                fraExternalRef.Visible = True
                fraId.Width = 220
                fraId.Anchor = System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Top
            End If

		End If

	End Sub
    ''' <summary>
    ''' Returns True when there is no family object or the grid shows no members, so an empty family
    ''' always passes; otherwise it asks GGC whether the family has a chef.
    ''' </summary>
    Private Function OneFamilyChef() As Boolean

        If GGC.Family Is Nothing Then
            OneFamilyChef = True
        ElseIf TL.VisibleRows > 0 Then
            OneFamilyChef = GGC.FindOneFamilyChef(GGC.Family.CompanyCode, GGC.Family.Code)
        Else
            OneFamilyChef = True
        End If

    End Function
    ''' <summary>
    ''' Recomputes the member buttons from the selection: Open and Client act on the current row, so
    ''' they allow at most one selected row; Delete needs at least one.
    ''' </summary>
    Private Sub UpdateContextM()


        cmdOpen.Enabled = AllowUpd And TL.VisibleRows > 0 And MyList.SelBookmarks.Count < 2
        cmdClient.Enabled = AllowUpd And TL.VisibleRows > 0 And MyList.SelBookmarks.Count < 2
        cmdDelete.Enabled = AllowUpd And MyList.SelBookmarks.Count > 0
        cmdAdd.Enabled = AllowUpd
        If GGlobal.WindowMode <> ECallMode.ECMSelect Then
            cmdNewCli.Enabled = AllowUpd
        End If

    End Sub

    Private Sub chkMailing_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkMailing.CheckStateChanged

        Modify = True
        UpdateContext()

    End Sub
    ''' <summary>
    ''' The family must already exist in the database, which Load ensures for a new family by saving
    ''' it at once; otherwise nothing opens.
    ''' </summary>
    Private Sub cmdAdd_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdAdd.Click

        Dim Family As GFamily

        Family = New GFamily

        Cursor = System.Windows.Forms.Cursors.WaitCursor
        If GGC.FindFamily(GGC.CompanyCode, FamilyCode, Family) Then
            bAdd = True
            Dim frmM As frmMember
            frmM = New frmMember
            frmM.FamilyCode = FamilyCode
            frmM.Create = True
            frmM.AllowUpd = AllowUpd
            frmM.FamilyLabel = mskLabel.Text
            frmM.ShowDialog()
            ' After any member dialog the list is reloaded and the form marked modified, since
            ' members or the chef may have changed.
            Refresh()
            RefreshList()
            Modify = True
            UpdateContextM()
            UpdateContext()
        End If

        Cursor = System.Windows.Forms.Cursors.Default
    End Sub
    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click

        Dim Ret As Boolean

        ' A family with no visible members is deleted when Cancel is used.
        If TL.VisibleRows = 0 Then
            Ret = GGC.Family.Delete(False, True)
        End If

        ' Ret stays False unless the delete above ran and succeeded; the counter is lowered only
        ' when the deleted family held its last code (the new family made at Load).
        If Ret And GGC.Family.Code.Value = VB6.Format(GGC.CashDeskCode.Value, "0#") & VB6.Format(GGC.LastFamilyCode, "000000#") Then GGC.LastFamilyCode = GGC.LastFamilyCode - 1

        ' In select mode GGC.Family is cleared, so no family stays selected after Cancel.
        If GGlobal.WindowMode = ECallMode.ECMSelect Then
            GGC.Family = Nothing
        End If

        Close()

    End Sub
    ''' <summary>
    ''' Deletes each selected member in turn and stops at the first failure; members deleted before
    ''' it stay deleted, and the error is shown once.
    ''' </summary>
    Private Sub CmdDelete_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdDelete.Click

        Dim i As Object
        Dim Member As GMember
        Dim lMCode As GBasic.GBString
        Dim bRet As Boolean

        Member = New GMember
        lMCode = New GBasic.GBString

        bRet = True
        If GUI.GMessageBox.Display(GUI.GDeclaration.ETypeMessageBox.ConfirmDelete) = vbYes Then
            For Each i In MyList.SelBookmarks
                ' Each bookmark is used as a row index to read that row's member code.
                lMCode.Value = TL.Columns.Item(CMCODE).CellText(CInt(i))
                bRet = GGC.FindMember(GGC.CompanyCode, FamilyCode, lMCode, Member)
                If bRet Then bRet = Member.Delete(True)
                If bRet = False Then Exit For
            Next
            If bRet = False Then GErrorMessage.Display(GGC.Error)
            RefreshList()
            Modify = True
            UpdateContextM()
            UpdateContext()
        End If

    End Sub
    Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click

        OKQuit()

    End Sub
    ''' <summary>
    ''' Checks for a chef, saves the family if modified, applies ticked mailing flags to the chef
    ''' client, and in select mode loads the current row's client into GGC.Client.
    ''' </summary>
    Private Sub OKQuit()

        Dim Client As GClient
        Dim Ret As Boolean
        Dim bUpDate As Boolean

        Client = New GClient
        Ret = True

        ' FindOneFamilyChef also fills Client with the chef, which the mailing steps below update.
        If TL.VisibleRows > 0 Then
            Ret = GGC.FindOneFamilyChef(GGC.Family.CompanyCode, GGC.Family.Code, Client)
        End If

        If Ret = False Then
            MessageBox.Show(GGlobal.MMessage.FindMessage(17, (CInt(ELabel.EErrNoFamilyChef))), GGlobal.MMessage.FindMessage(17, (CInt(ELabel.ETitle))), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Exit Sub
        End If

        If Modify Then
            Cursor = System.Windows.Forms.Cursors.WaitCursor
            Ret = SaveFamily()
            Cursor = System.Windows.Forms.Cursors.Default
        End If

        ' Only ticked boxes set a flag to True; an unticked box never clears the chef's flag, and
        ' Update runs only when at least one box is ticked.
        bUpDate = False

        If chkMailing.CheckState = CheckState.Checked Then
            Client.Mailing.Value = True
            bUpDate = True
        End If

        If chkCommercialMailing.CheckState = CheckState.Checked Then
            Client.CommercialMailing.Value = True
            bUpDate = True
        End If

        If chkThirdPartMailing.CheckState = CheckState.Checked Then
            Client.ThirdPartMailing.Value = True
            bUpDate = True
        End If

        If bUpDate Then
            Ret = Ret And Client.Update(True)
        End If

        If GGlobal.WindowMode = ECallMode.ECMSelect Then
            Dim cliCode As New GBasic.GBString
            ' Takes the code of the grid's current row, which becomes the selected client.
            cliCode.Value = TL.Columns.Item(CMCODE).Text
            GGC.Client = New GClient
            Ret = Ret And GGC.FindClient(GGC.CompanyCode, cliCode, GGC.Client)
        End If

        ' Ret is False when any step that ran failed, so a failed save keeps the dialog open. A
        ' dialog with no edits on an existing family always closes.
        If Ret Or (Modify = False And Create = False) Then
            bOKClose = True
            Me.Close()
        Else
            GErrorMessage.Display(GGC.Error)
        End If
    End Sub
    ''' <summary>
    ''' Copies the form fields into GGC.Family and writes it; a blank type is stored as "*", which
    ''' Load maps back to blank.
    ''' </summary>
    Private Function SaveFamily() As Boolean

        Dim Ret As Boolean

        GGC.Family.CompanyCode.Value = GGC.CompanyCode.Value
        GGC.Family.Code.Value = lblCodeValue.Text
        GGC.Family.FExternalRef.Value = lblFRefValue.Text
        GGC.Family.Label.Value = mskLabel.Text
        GGC.Family.FamilyType_ListCode.Value = IIf(Trim(GcboType.BoundText) <> "", GcboType.BoundText, "*")
        GGC.Family.Mailing.Value = chkMailing.Checked
        GGC.Family.CommercialMailing.Value = chkCommercialMailing.Checked
        GGC.Family.ThirdPartMailing.Value = chkThirdPartMailing.Checked
        ' AddNew runs only while Create is set and no member was added through cmdAdd; every other
        ' save updates the record.
        If Create And Not bAdd Then
            Ret = GGC.Family.AddNew(True)
        Else
            Ret = GGC.Family.Update(True)
        End If

        ' Each successful save while Create is set moves the counter used by GetCode, which keeps
        ' the next generated code unique.
        If Ret And Create Then
            GGC.LastFamilyCode = GGC.LastFamilyCode + 1
        End If

        SaveFamily = Ret

    End Function
	''' <summary>
	''' Opens the member dialog on the grid's current row, then refreshes as cmdAdd does.
	''' </summary>
	Private Sub cmdOpen_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOpen.Click

		Dim MCode As GBasic.GBString
		Dim frmM As frmMember

        MCode = New GBasic.GBString
        MCode.Value = CStr(Me.TL.Columns.Item(CMCODE).Value)
        frmM = New frmMember
        frmM.FamilyCode = FamilyCode
        frmM.MemberCode = MCode
        frmM.Create = False
        frmM.AllowUpd = AllowUpd
        frmM.ShowDialog()
        Refresh()
        RefreshList()
        Modify = True
        UpdateContextM()
        UpdateContext()

    End Sub
	Private Sub mdiFamily_Activated(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Activated


		' Static keeps the flag across calls, so focus and the first list load happen only on the
		' first activation.
		Static loaded As Boolean

        If loaded = True Then Exit Sub
		loaded = True
        ' Errors from setting focus or loading the list are ignored here.
        On Error Resume Next
        mskLabel.Focus()
        RefreshList()

	End Sub
	''' <summary>
	''' The order matters: FamilyCode must be set before InitMemberList builds the query,
	''' InitMemberList must precede LoadMessage because of TL, and bLoadOk is set last.
	''' </summary>
	Private Sub mdiFamily_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load


        Cursor = System.Windows.Forms.Cursors.WaitCursor

        GGC.Family = New GFamily

        ' In select mode both permissions come from GGC.AllowUpd; otherwise they come from the
        ' cashier's rights for the family and client screens.
        If GGlobal.WindowMode = ECallMode.ECMSelect Then
            AllowUpd = GGC.AllowUpd
            CliAllowUpdate = GGC.AllowUpd
        Else
            AllowUpd = GGlobal.GWGCI.SCashier.Allow("SCRMFMUpdate")
            CliAllowUpdate = GGlobal.GWGCI.SCashier.Allow("SCRMCMUpdate")
        End If

        loadCombo()

        If Create Then
            lblCodeValue.Text = GetCode()
            FamilyCode.Value = lblCodeValue.Text
            chkMailing.Checked = False
            chkCommercialMailing.Checked = False
            chkThirdPartMailing.Checked = False
            lblFRefValue.Text = ""
            ' The new family is written at once so members can be added before OK; Cancel deletes
            ' it again if it still has no members.
            SaveFamily()
        ElseIf GGC.FindFamily(GGC.CompanyCode, FamilyCode, GGC.Family) Then
            lblCodeValue.Text = GGC.Family.Code.Value
            mskLabel.Text = GGC.Family.Label.Value
            GcboType.BoundText = IIf(GGC.Family.FamilyType_ListCode.Value <> "*", GGC.Family.FamilyType_ListCode.Value, "")
            chkMailing.CheckState = IIf(GGC.Family.Mailing.Value, CheckState.Checked, CheckState.Unchecked)
            chkCommercialMailing.CheckState = IIf(GGC.Family.CommercialMailing.Value, CheckState.Checked, CheckState.Unchecked)
            chkThirdPartMailing.CheckState = IIf(GGC.Family.ThirdPartMailing.Value, CheckState.Checked, CheckState.Unchecked)
            lblFRefValue.Text = GGC.Family.FExternalRef.Value
        End If

        InitMemberList()
        DisplayMembers(False)


        LoadMessage()

        ' Reset after loading because setting the fields above raises change events that set
        ' Modify.
        Modify = False
        bAdd = False
        bOKClose = False

        bLoadOk = True

        UpdateContext()

        Cursor = System.Windows.Forms.Cursors.Default

    End Sub
    ''' <summary>
    ''' Example: cash desk 3 and LastFamilyCode 41 give "03" &amp; "0000042" = "030000042".
    ''' </summary>
    Private Function GetCode() As String

        GetCode = VB6.Format(GGC.CashDeskCode.Value, "0#") & _
              VB6.Format(GGC.LastFamilyCode + 1, "000000#")

    End Function

    ''' <summary>
    ''' Applies only when the form was not closed by OK and an existing family was modified. With no
    ''' chef the close is refused outright; otherwise only a No answer keeps the form open, while
    ''' Yes and Cancel both let it close and nothing here saves.
    ''' </summary>
    Private Sub mdiFamily_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing

        If bOKClose = False Then
            If Modify = True And Create = False Then
                If OneFamilyChef() = False Then
                    e.Cancel = True
                ElseIf MessageBox.Show(GGlobal.MMessage.FindMessage(17, CInt(ELabel.EOkMess)), GGlobal.MMessage.FindMessage(17, CInt(ELabel.EOkTitleMess)), MessageBoxButtons.YesNoCancel, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button3) = System.Windows.Forms.DialogResult.No Then
                    e.Cancel = True
                End If
            End If
        End If

    End Sub
    Private Sub mdiFamily_Closed(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Closed

        ' Closes the combo's data connection opened through its DSN in loadCombo.
        GcboType.GConnectClose()

    End Sub
	Private Sub GcboType_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GcboType.Change

        Modify = True
        UpdateContext()

    End Sub
	Private Sub mskLabel_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mskLabel.Change

		Modify = True
		' Editing the label clears Create, so later saves go to Update, the Closing prompt
		' applies, and SaveFamily no longer moves the code counter.
		Create = False
		UpdateContext()

	End Sub
    ''' <summary>
    ''' In select mode a double click acts as OK on the current row; in search mode it opens the
    ''' member when Open is enabled; other modes do nothing.
    ''' </summary>
    Private Sub TDBGrid1_DblClick(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles TDBGrid1.DoubleClick

        Select Case GGlobal.WindowMode
            Case ECallMode.ECMSelect
                OKQuit()
            Case ECallMode.ECMSearch

                If cmdOpen.Enabled Then
                    cmdOpen_Click(cmdOpen, New System.EventArgs)
                End If

        End Select

    End Sub
    Private Sub TDBGrid1_RowColChange(ByVal eventSender As Object, ByVal eventArgs As C1.Win.C1TrueDBGrid.RowColChangeEventArgs) Handles TDBGrid1.RowColChange


        UpdateContextM()

    End Sub

    ''' <summary>
    ''' Shows the girl picture when the hidden SEX column reads "F" and the boy picture for any
    ''' other non-null value; with no rows or a null value the picture is left as it was.
    ''' </summary>
    Private Sub TDBGrid1_FetchRowStyleEvent(ByVal eventSender As System.Object, ByVal eventArgs As C1.Win.C1TrueDBGrid.FetchRowStyleEventArgs) Handles TDBGrid1.FetchRowStyle

        If TL.VisibleRows > 0 AndAlso IsDBNull(TL.Columns.Item(CMSEX).Value) = False Then
            picMember.Visible = True
            If TL.Columns.Item(CMSEX).Value = "F" Then
                picMember.Image = System.Drawing.Image.FromFile(GBasic.GGBasic.LocalPath(GBasicGBGlobal_definst.GB.G7Path & "\Picture\NewGirl.png"))
            Else
                picMember.Image = System.Drawing.Image.FromFile(GBasic.GGBasic.LocalPath(GBasicGBGlobal_definst.GB.G7Path & "\Picture\NewBoy.png"))
            End If

        End If

    End Sub
    ''' <summary>
    ''' Sets the sort column and direction from the clicked header, then rebuilds the query and
    ''' reloads the grid.
    ''' </summary>
    Private Sub TDBGrid1_HeadClick(ByVal eventSender As System.Object, ByVal eventArgs As C1.Win.C1TrueDBGrid.ColEventArgs) Handles TDBGrid1.HeadClick

        Cursor = System.Windows.Forms.Cursors.WaitCursor

        If eventArgs.ColIndex = ColMember Then
            descMember = Not descMember
        Else
            descMember = False
        End If
        ColMember = eventArgs.ColIndex
        DisplayMembers(True)

        Cursor = System.Windows.Forms.Cursors.Default

    End Sub
    Private Sub TDBGrid1_KeyDown(ByVal sender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles TDBGrid1.KeyDown

        ' A plain Delete key deletes the selection when Delete is allowed; Ctrl+A selects all rows
        ' and refreshes the button states.
        If eventArgs.Modifiers = System.Windows.Forms.Keys.None _
           And eventArgs.KeyCode = System.Windows.Forms.Keys.Delete _
           And cmdDelete.Enabled Then

            CmdDelete_Click(cmdDelete, New System.EventArgs)
            eventArgs.Handled = True

        ElseIf eventArgs.Modifiers = System.Windows.Forms.Keys.Control _
               And eventArgs.KeyCode = System.Windows.Forms.Keys.A _
               And TL.VisibleRows > 0 Then

            MyList.SelectAllRows()
            UpdateContextM()

        End If

    End Sub
    Private Sub TDBGrid1_SelChange(ByVal eventSender As Object, ByVal eventArgs As C1.Win.C1TrueDBGrid.CancelEventArgs) Handles TDBGrid1.SelChange

        UpdateContextM()

    End Sub
    ''' <summary>
    ''' Opens the client of the current row; GGC.AllowUpd is shared, so it is set to the client
    ''' permission only while the dialog is open and then restored.
    ''' </summary>
    Private Sub cmdClient_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClient.Click
        Dim CliCode As GBString
        Dim CliUpd As Boolean

        CliCode = New GBString
        CliCode.Value = CStr(Me.TL.Columns.Item(CMCODE).Value)
        CliUpd = GGC.AllowUpd

        Dim frmC As mdiClient
        frmC = New mdiClient
        frmC.CliCode = CliCode
        frmC.Create = False
        GGC.AllowUpd = CliAllowUpdate
        frmC.ShowDialog()
        GGC.AllowUpd = CliUpd

        Refresh()
        RefreshList()
    End Sub

    ''' <summary>
    ''' Creates a client, then links it to this family as a new member and opens that member for
    ''' editing. GGC.AllowUpd is swapped around the dialog as in cmdClient_Click. An empty label
    ''' takes the new client's name, which raises mskLabel_Change. When the dialog leaves CliCode
    ''' empty, no member is added and nothing is refreshed.
    ''' </summary>
    Private Sub cmdNewCli_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdNewCli.Click
        Dim CliCode As GBString
        Dim CliUpd As Boolean

        CliCode = New GBString
        CliUpd = GGC.AllowUpd

        Dim frmC As New mdiClient

        With frmC
            .Create = True
            If GGC.Client Is Nothing Then GGC.Client = New DallaBex.GClient
            If mskLabel.Text <> "" Then
                .DefaultName = mskLabel.Text
            End If
            GGC.AllowUpd = CliAllowUpdate
            .ShowDialog()
            CliCode.Value = .CliCode.Value
            If mskLabel.Text = "" Then
                mskLabel.Text = .mskName.Text
            End If
        End With
        frmC.Dispose()
        GGC.AllowUpd = CliUpd

        Dim M As DallaBex.GMember
        If CliCode.Value <> "" Then
            M = New GMember
            M.CompanyCode.Value = GGC.CompanyCode.Value
            M.Family_Code.Value = FamilyCode.Value
            M.Client_Code.Value = CliCode.Value

            ' The member dialog opens only when adding the member record succeeds; the list is
            ' refreshed in both cases.
            If M.AddNew(True) Then
                Dim frmM As frmMember
                frmM = New frmMember
                frmM.FamilyCode = FamilyCode
                frmM.MemberCode = CliCode
                frmM.Create = False
                frmM.AllowUpd = AllowUpd
                frmM.ShowDialog()
                frmM.Dispose()
            End If

            Refresh()
            RefreshList()
            Modify = True
            UpdateContextM()
            UpdateContext()
        End If

    End Sub

    ''' <summary>
    ''' Each mailing box only marks the form modified; the flags are written to the family by
    ''' SaveFamily and to the chef client by OKQuit.
    ''' </summary>
    Private Sub chkCommercialMailing_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkCommercialMailing.CheckedChanged
        Modify = True
        UpdateContext()
    End Sub

    Private Sub chkThirdPartMailing_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkThirdPartMailing.CheckedChanged
        Modify = True
        UpdateContext()
    End Sub
End Class
