' Creates or edits one family member, which links a client to a family with a link type picked
' from a combo and a family-head flag. On load, an existing member is read by family and member
' code, and its client, link and head flag are copied into the controls. Every edit sets Modify
' and calls UpdateContext, which enables OK only when updates are allowed and a client code is
' present. OK copies the controls into the shared Member object and saves inside one transaction,
' adding in create mode and updating otherwise.
Option Strict Off
Option Explicit On

Imports System.ComponentModel
Imports DallaBex
Imports System.Drawing
Friend Class frmMember
	Inherits System.Windows.Forms.Form
	''' <summary>
	''' When True, Load reads no member, the title uses the new-record message, OK adds instead of
	''' updating, and closing asks no confirmation; it must be set before the form loads.
	''' </summary>
	Public Create As Boolean ' -> True create a Member
	''' <summary>
	''' UpdateContext starts from this value, so when it is False OK stays disabled whatever is
	''' typed.
	''' </summary>
	Public AllowUpd As Boolean
	Public CancelClicked As Boolean ' call Cancel_click
	'local variable(s) to hold property value(s)
	Private MyForm As New GUI.GForm
	Private Member As New DallaBex.GMember
	''' <summary>
	''' When False, OK saves nothing and just closes. Load resets it to False at the end because
	''' filling txtClientCode fires TextChanged, which sets it True.
	''' </summary>
	Private Modify As Boolean
	''' <summary>
	''' Client code of the member as loaded. OK compares it with the saved code to pick the update
	''' path, and txtClientCode_Leave falls back to it when the typed code is not found.
	''' </summary>
	Private m_oldCode As New GBasic.GBString
	
	''' <summary>
	''' Set by the caller before load; used to find the member, shown in the title and written into
	''' the saved member.
	''' </summary>
	Public FamilyCode As New GBasic.GBString
	Public FamilyLabel As String
	
	''' <summary>
	''' Read only in Load, together with FamilyCode, to find the member being edited.
	''' </summary>
	Public MemberCode As New GBasic.GBString
	Dim FamilyMess, FamilyTitle As String
	
	''' <summary>
	''' Each value is an index into message group 18 read by LoadMessage, so the order must match
	''' the message entries.
	''' </summary>
	Private Enum ELabel
		ETitle = 0
		ElblClient
		ElblMLink
		EchkFamilyChef
		EcmdOK
		EcmdCancel
		EcmdHelp
		ETitleNew
		EFamilyMess
		EFamilyTitle
	End Enum
	Private Sub LoadMessage()
		With GGlobal.MMessage
			If Create Then
				Me.Text = .FindMessage(18, ELabel.ETitleNew)
			Else
				Me.Text = .FindMessage(18, ELabel.ETitle) & " " & FamilyCode.Value
			End If
			lblClient.Text = .FindMessage(18, ELabel.ElblClient)
			lblMLink.Text = .FindMessage(18, ELabel.ElblMLink)
			chkFamilyChef.Text = .FindMessage(18, ELabel.EchkFamilyChef)
			cmdOK.Text = .FindMessage(18, ELabel.EcmdOK)
			cmdCancel.Text = .FindMessage(18, ELabel.EcmdCancel)
			cmdHelp.Text = .FindMessage(18, ELabel.EcmdHelp)
			' FamilyMess and FamilyTitle are kept for the already-in-a-family warnings in
			' cmdClient_Click and cmdOK_Click.
			FamilyMess = .FindMessage(18, ELabel.EFamilyMess)
			FamilyTitle = .FindMessage(18, ELabel.EFamilyTitle)
		End With
	End Sub
	''' <summary>
	''' Lists trimmed code/label pairs of list-type labels for the current company and the
	''' configured family link list, plus one blank row from the UNION so the link can be left
	''' unset. The combo stores LCode and shows LLabel.
	''' </summary>
	Private Sub loadCombo()
		Dim cQuery As String
		
		cQuery = "SELECT LTRIM(RTRIM(Code)) AS LCode,LTRIM(RTRIM(Label)) AS LLabel"
		cQuery = cQuery & " FROM tmpInfoLabel"
		cQuery = cQuery & " WHERE CompanyCode" & DallaBexGGCGlobal_definst.GGC.CompanyCode.VBtoSQLEgal
		cQuery = cQuery & " AND InfoList_Code" & DallaBexGGCGlobal_definst.GGC.CConfig.FamilyLinkList.VBtoSQLEgal
		cQuery = cQuery & " AND InfoType=" & DallaBex.GDeclaration.EInfoLabelType.EILTList
		cQuery = cQuery & " UNION SELECT ' ' AS LCode, '' AS LLabel"
		cQuery = cQuery & " FROM tmpInfoLabel"
		cQuery = cQuery & " ORDER BY LCode"
		GcboLink.DSN = DallaBexGGCGlobal_definst.GGC.DSN
		GcboLink.SQL = DallaBexGGCGlobal_definst.GGC.MakeQueryUnicode(cQuery)
		GcboLink.BoundColumn = "LCode"
		GcboLink.ListField = "LLabel"
	End Sub
	
	Private Sub chkFamilyChef_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkFamilyChef.CheckStateChanged
		
		Modify = True
		UpdateContext()
		
	End Sub
	
	Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
		' CancelClicked tells frmMember_Closing that the close came from Cancel.
		CancelClicked = True
		Me.Close()
	End Sub
	
	''' <summary>
	''' Opens the client search in family call mode; afterwards GGC.Client holds the chosen client
	''' or Nothing. The boxes are rewritten at the end, so without a usable choice they keep their
	''' earlier values.
	''' </summary>
	Private Sub cmdClient_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdClient.Click
		Dim SearchCode As New GBasic.GBString
		Dim Family As New GFamily
		Dim Client As GClient
		Dim IdClient As String
		Dim LClient As String
        Dim WCreate As Boolean
        IdClient = txtClientCode.Text
		LClient = txtClientName.Text
		DallaBexGGCGlobal_definst.GGC.DelPrintClient = False
		SearchCode.Value = ""
		WCreate = False
		' The search may create clients only in window mode and when GGC allows creation.
		If WindowMode Then
			WCreate = DallaBexGGCGlobal_definst.GGC.AllowCreate
		End If

        GGlobal.GWGCI.ShowClient(GGlobal.GWGCI.FuncDisplayStatus, DallaBexGGCGlobal_definst.GGC.CompanyCode, GGlobal.GWGCI.AllowUpd, DallaBexGGCGlobal_definst.GGC.AllowUpdLoyalty, DallaBexGGCGlobal_definst.GGC.AllowBlock, DallaBexGGCGlobal_definst.GGC.AllowDelete, DallaBexGGCGlobal_definst.GGC.AllowClone, WCreate, SearchCode, DallaBex.GDeclaration.ECallMode.ECMFamily, Nothing, FamilyLabel, True, 0, Nothing)
		
		If Not DallaBexGGCGlobal_definst.GGC.Client Is Nothing Then
			' A client is taken only when no family is found for it and the family code stays
			' empty; otherwise the warning names the existing family and the boxes are unchanged.
			If Not DallaBexGGCGlobal_definst.GGC.FindFamilyFromClient(DallaBexGGCGlobal_definst.GGC.CompanyCode, DallaBexGGCGlobal_definst.GGC.Client.Code, Family) And Family.Code.Value = "" Then
				Client = New GClient
				' If the full client cannot be read, its code is still taken with an empty name.
				If DallaBexGGCGlobal_definst.GGC.FindClient(DallaBexGGCGlobal_definst.GGC.CompanyCode, DallaBexGGCGlobal_definst.GGC.Client.Code, Client) Then
					IdClient = Client.Code.Value
					LClient = Client.SurName.Value & " " & Client.Name.Value
				Else
					IdClient = DallaBexGGCGlobal_definst.GGC.Client.Code.Value
					LClient = ""
				End If
			Else
				MsgBox(FamilyMess & " " & Family.Label.Value & " (" & Family.Code.Value & ").", MsgBoxStyle.Exclamation, FamilyTitle)
			End If
		End If
		txtClientCode.Text = IdClient
		txtClientName.Text = LClient
	End Sub
	
	''' <summary>
	''' Rc carries success through each step; once it is False the later steps are skipped, and
	''' EndTransaction receives the final value. Refused marks the already-in-a-family case, which
	''' has shown its own message, so the generic error display is skipped.
	''' </summary>
	Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
		Dim Child As New GMember
		Dim mFamily As New GFamily
		Dim MemberChef As GMember
		Dim Refused As Boolean
        Dim Rc As Boolean

        MemberChef = Nothing
		Rc = True
		
		If Modify Then
			Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
			
			Rc = DallaBexGGCGlobal_definst.GGC.BeginTransaction
			
			' Runs even if BeginTransaction returned False; the steps after it check Rc.
			Call SaveMember()
			
			' When this member is flagged as head, the head currently found for the family has its
			' flag cleared before this member is saved.
			If Rc And Member.FamilyChef.Value Then
				If DallaBexGGCGlobal_definst.GGC.FindFamilyChef(Member.CompanyCode, Member.Family_Code, Child) Then
					Child.FamilyChef.Value = False
					Rc = Child.Update(False, Nothing)
				End If
			End If
			If Rc And Create Then
				' Clearing the client boxes fires TextChanged, which leaves OK disabled until
				' another client code is entered.
				If DallaBexGGCGlobal_definst.GGC.FindFamilyFromClient(DallaBexGGCGlobal_definst.GGC.CompanyCode, Member.Client_Code, mFamily) Then
					MsgBox(FamilyMess & " " & mFamily.Label.Value & " (" & mFamily.Code.Value & ").", MsgBoxStyle.Exclamation, FamilyTitle)
					Refused = True
					Rc = False
					txtClientName.Text = ""
					txtClientCode.Text = ""
				Else
					Rc = Member.AddNew(False)
				End If
			ElseIf Rc Then
				' Example: loaded with client A, changed to client B. m_oldCode holds A, the
				' member stored under A is fetched and passed to Update(True, ...); with no
				' change, Update(False, Nothing) is used.
				If m_oldCode.Value <> Member.Client_Code.Value Then
					MemberChef = New GMember
					
					Rc = DallaBexGGCGlobal_definst.GGC.FindMember(DallaBexGGCGlobal_definst.GGC.CompanyCode, FamilyCode, m_oldCode, MemberChef)
					If Rc Then
						Rc = Member.Update(True, MemberChef)
					End If
				Else
					Rc = Member.Update(False, Nothing)
				End If
			End If
			DallaBexGGCGlobal_definst.GGC.EndTransaction(Rc)

            Me.Cursor = System.Windows.Forms.Cursors.Default
        End If
		
		' With Modify False, Rc is still True here, so the form just closes.
		If Rc Then
            Me.Close()
        ElseIf Not Refused Then
            GUI.GErrorMessage.Display(DallaBexGGCGlobal_definst.GGC.Error, True, "", "", Nothing)
        End If
	End Sub
	
	Private Sub SaveMember()
		
		Member.CompanyCode.Value = DallaBexGGCGlobal_definst.GGC.CompanyCode.Value
		Member.Family_Code.Value = FamilyCode.Value
		Member.Client_Code.Value = txtClientCode.Text
		' An empty link selection is stored as "*", which Load turns back into an empty selection.
		Member.FamilyLink_ListCode.Value = IIf(GcboLink.BoundText <> "", GcboLink.BoundText, "*")
		Member.FamilyChef.Value = (chkFamilyChef.CheckState = System.Windows.Forms.CheckState.Checked)
    End Sub
	
	Private Sub UpdateContext()
		Dim State As Boolean
		
		State = AllowUpd
		' IsFieldValid receives whether the trimmed client code is non-empty, along with the
		' client label.
		State = State And GUIGUIGlobal_definst.GU.IsFieldValid(Trim(txtClientCode.Text) <> "", Me.lblClient)
		cmdOK.Enabled = State
	End Sub
	
	Private Sub frmMember_Activated(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Activated
		txtClientCode.Focus()
	End Sub
	
	Private Sub frmMember_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		Dim Client As New GClient
		Dim Rc As Boolean
		
		' The combo is configured before BoundText is set from the member, and Modify is reset
		' only after all controls are filled. If either lookup fails the controls stay empty and
		' m_oldCode is not set.
		MyForm.Frm = Me
		MyForm.CenterScreen()
		Call loadCombo()
		
		If Not Create Then
			Rc = DallaBexGGCGlobal_definst.GGC.FindMember(DallaBexGGCGlobal_definst.GGC.CompanyCode, FamilyCode, MemberCode, Member)
			If Rc Then
				Rc = DallaBexGGCGlobal_definst.GGC.FindClient(Member.CompanyCode, Member.Client_Code, Client)
			End If
			If Rc Then
				txtClientCode.Text = Client.Code.Value
				txtClientName.Text = Client.SurName.Value & " " & Client.Name.Value
				GcboLink.BoundText = IIf(Member.FamilyLink_ListCode.Value <> "*", Member.FamilyLink_ListCode.Value, "")
                chkFamilyChef.CheckState = IIf(Member.FamilyChef.Value, System.Windows.Forms.CheckState.Checked, System.Windows.Forms.CheckState.Unchecked)

				
				m_oldCode.Value = txtClientCode.Text
			End If
		End If
		
		Call LoadMessage()
		
		Modify = False
		CancelClicked = False
		Call UpdateContext()
	End Sub
	
	Private Sub frmMember_Closing(ByVal sender As Object, ByVal e As CancelEventArgs) Handles Me.Closing
        ' A confirmation is asked only when Cancel was pressed on an existing member with changes.
        ' Answering No also resets CancelClicked, so a later close that does not come through Cancel is not
        ' asked again.
        If Modify And CancelClicked And Not Create Then
            If GUI.GMessageBox.Display(GUI.GDeclaration.ETypeMessageBox.EConfirmationUndoChange) = MsgBoxResult.No Then
                e.Cancel = True
                CancelClicked = False
            End If
        End If
    End Sub
	
	Private Sub frmMember_Closed(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Closed
		' Closes the connection the combo uses through the DSN set in loadCombo.
		GcboLink.GConnectClose()
	End Sub
	
	Private Sub GcboLink_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GcboLink.Change
		Modify = True
		UpdateContext()
	End Sub
	
	''' <summary>
	''' Runs on every change: the name is cleared and only a code of exactly 9 characters is looked
	''' up. A found client with no family switches the form icon by Sex, "F" or any other value.
	''' </summary>
	Private Sub txtClientCode_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtClientCode.TextChanged
		Dim Client As New GClient
        Dim Family As New GFamily
        Dim ClientCode As New GBasic.GBString
		
		txtClientName.Text = ""
		ClientCode.Value = txtClientCode.Text
		If Len(txtClientCode.Text) = 9 Then
			If DallaBexGGCGlobal_definst.GGC.FindClient(DallaBexGGCGlobal_definst.GGC.CompanyCode, ClientCode, Client) Then
				txtClientName.Text = Client.SurName.Value & " " & Client.Name.Value
                If Not DallaBexGGCGlobal_definst.GGC.FindFamilyFromClient(DallaBexGGCGlobal_definst.GGC.CompanyCode, Client.Code, Family) Then
                    If Client.Sex.Value = "F" Then
                        Icon = New System.Drawing.Icon(GBasicGBGlobal_definst.GB.G7Path & "\Picture\NewGirl.ico")
                    Else
                        Icon = New System.Drawing.Icon(GBasicGBGlobal_definst.GB.G7Path & "\Picture\NewBoy.ico")
                    End If
                End If
            End If
        End If
        Modify = True
        Call UpdateContext()
    End Sub
    ''' <summary>
    ''' Example: a 9-character code that is not found, or a non-empty code of any other length, is
    ''' replaced by the m_oldCode client when that one exists, otherwise both boxes are cleared; an
    ''' empty code clears both boxes.
    ''' </summary>
    Private Sub txtClientCode_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtClientCode.Leave
        Dim Client As New GClient
        Dim ClientCode As New GBasic.GBString

        If Len(txtClientCode.Text) = 9 Then
            ClientCode.Value = txtClientCode.Text
            If DallaBexGGCGlobal_definst.GGC.FindClient(DallaBexGGCGlobal_definst.GGC.CompanyCode, ClientCode, Client) Then
                txtClientName.Text = Client.SurName.Value & " " & Client.Name.Value
            Else
                ClientCode.Value = m_oldCode.Value
                If DallaBexGGCGlobal_definst.GGC.FindClient(DallaBexGGCGlobal_definst.GGC.CompanyCode, ClientCode, Client) Then
                    txtClientCode.Text = ClientCode.Value
                    txtClientName.Text = Client.SurName.Value & " " & Client.Name.Value
                Else
                    txtClientCode.Text = ""
                    txtClientName.Text = ""
                End If
            End If
        Else
            If Trim(txtClientCode.Text) <> "" Then
                ClientCode.Value = m_oldCode.Value
                If DallaBexGGCGlobal_definst.GGC.FindClient(DallaBexGGCGlobal_definst.GGC.CompanyCode, ClientCode, Client) Then
                    txtClientCode.Text = ClientCode.Value
                    txtClientName.Text = Client.SurName.Value & " " & Client.Name.Value
                Else
                    txtClientCode.Text = ""
                    txtClientName.Text = ""
                End If
            Else
                txtClientCode.Text = ""
                txtClientName.Text = ""
                ClientCode.Value = ""
                Client = Nothing
            End If
        End If
    End Sub
End Class
