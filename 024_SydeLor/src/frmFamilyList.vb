Option Strict Off
Option Explicit On

Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Friend Class frmFamilyList
	Inherits System.Windows.Forms.Form
	
	''' <summary>
	''' Grid wrapper that runs the list query and owns the selection; it is bound to TDBGrid1 in
	''' InitGrid, and its Req, Refresh, RowCount and SelBookmarks drive the rest of the form.
	''' </summary>
	Dim MyList As New GUI.GTDBGrid
	
	''' <summary>
	''' Direct handle on the same grid that MyList wraps. It is assigned in InitGrid, so it is
	''' Nothing until the form has loaded.
	''' </summary>
	Dim TL As C1.Win.C1TrueDBGrid.C1TrueDBGrid
	''' <summary>
	''' Column indexes in grid order, matching the DataField bindings in InitGrid; header clicks
	''' store one of them in ColFamily and orderBy switches on them.
	''' </summary>
	Const CFCODE As Short = 0
	Const CFREF As Short = 1
	Const CFLABEL As Short = 2
	Const CFTYPE As Short = 3
	Const CCCode As Short = 4
	Const CCREF As Short = 5
	Const CCNAME As Short = 6
	Const CMLINK As Short = 7
	
	''' <summary>
	''' Column chosen for sorting. It starts as CFCODE, is changed by cmdList_Click and header
	''' clicks, and is read by orderBy.
	''' </summary>
	Dim ColFamily As Byte
	''' <summary>
	''' True sorts descending; a repeated click on the same column header toggles it.
	''' </summary>
	Dim descFamily As Boolean
	''' <summary>
	''' Report column code that orderBy sets to match the chosen sort column.
	''' </summary>
	Dim RColFamily As DallaBex.GDeclaration.EReportColFamily
	''' <summary>
	''' DisplayFamilies sets this to True before building the query, and SelectCriteria sets it to
	''' False once any criterion is added. RowColChange also reads it.
	''' </summary>
	Dim EmptyCriteria As Boolean
	Dim StatusMessage As String
	Dim DelMess As String
	Dim DelTitle As String
	Dim Warning As String
    Public NbrFamily As Integer
    ''' <summary>
    ''' Family code that the Activated handler copies into the family code field when bShowMdiFamily
    ''' is set.
    ''' </summary>
    Public DefaultValue As String
	''' <summary>
	''' When True, the next search opens the first matching family at once. cmdList_Click resets it
	''' so this happens only once.
	''' </summary>
	Public bShowMdiFamily As Boolean
	
	''' <summary>
	''' One report document reused for every print; cmdPrint_Click calls Reset before filling it
	''' again.
	''' </summary>
	Dim CR1 As New GUI.GReportDoc
	
	''' <summary>
	''' Positions in message group 28 used by Edit for report captions. The order must stay as it
	''' is: Code is 3, CExtRef 9, Yes 12, No 13, Members 14, Surname 16, ExternalRef 17 and TitleDet
	''' 18, the same indexes Edit passes as literals.
	''' </summary>
	Private Enum EClientList
		ERFLTitle = 0
		ERFLEdit
		ERFLCopyRight
		
		ERFLCode
		ERFLFExtRef
		ERFLLabel
		ERFLFType
		ERFLMailing
		ERFLClient
		ERFLCExtRef
		ERFLName
		ERFLLink
		ERFLYes
		ERFLNo
		ERFLMembers
		ERFLCCode
		ERFLSurname
        ERFLExternalRef
		ERTitleDet
	End Enum
	
	''' <summary>
	''' Positions in message group 16 for form captions and texts. LoadMessage and the delete dialog
	''' look them up by these values, so inserting a member would shift every later text.
	''' </summary>
	Private Enum ELabel
        ETitle = 0
        EframSelect
        ElblFamilyCode
        ElblLabel
        ElblType
        ElblClientCode
        ElblName
        ElblFRef
        ElblCRef
        EcmdOpen
        EcmdNew
        EcmdDelete
        ECmdPrint
        EcmdClose
        EcmdList
        EcmdClean
        EColFCode
        EColFRef
        EColFLabel
        EColFType
        EColCCode
        EColCRef
        EColCName
        EColMLink
        EStatus
        EDeleteMess
        EDeleteTitle
        EWarning
        ElblSurname
        EchkDeleteMembers

	End Enum

    ''' <summary>
    ''' The default sort has to be set before Load runs, because a search can start from the
    ''' Activated handler.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        InitializeComponent()
        Form_Initialize_Renamed()
    End Sub

    ''' <summary>
    ''' Family criteria fields get one background colour and client criteria fields another, so the
    ''' two groups are told apart.
    ''' </summary>
    Private Sub BackColorControl()

        mskFamilyCode.BackColor = System.Drawing.ColorTranslator.FromOle(&HFFB7B7)
        mskLabel.BackColor = System.Drawing.ColorTranslator.FromOle(&HFFB7B7)
        GcboType.BackColor = System.Drawing.ColorTranslator.FromOle(&HFFB7B7)
        mskFRef.BackColor = System.Drawing.ColorTranslator.FromOle(&HFFB7B7)

        mskClientCode.BackColor = System.Drawing.ColorTranslator.FromOle(&HFFFFFF88)
        mskClientName.BackColor = System.Drawing.ColorTranslator.FromOle(&HFFFFFF88)
        mskSurname.BackColor = System.Drawing.ColorTranslator.FromOle(&HFFFFFF88)
        mskCRef.BackColor = System.Drawing.ColorTranslator.FromOle(&HFFFFFF88)

    End Sub

	''' <summary>
	''' Fills in every caption and cached message in the current language. TL must already be
	''' assigned by InitGrid, because the grid column captions are set here too.
	''' </summary>
	Private Sub LoadMessage()

        Me.Text = GGlobal.MMessage.FindMessage(16, ELabel.ETitle)
        framSelect.Text = GGlobal.MMessage.FindMessage(16, ELabel.EframSelect)
        lblFamilyCode.Text = GGlobal.MMessage.FindMessage(16, ELabel.ElblFamilyCode)
        lblLabel.Text = GGlobal.MMessage.FindMessage(16, ELabel.ElblLabel)
        lblType.Text = GGlobal.MMessage.FindMessage(16, ELabel.ElblType)
        lblClientCode.Text = GGlobal.MMessage.FindMessage(16, ELabel.ElblClientCode)
        lblName.Text = GGlobal.MMessage.FindMessage(16, ELabel.ElblName)
        lblSurname.Text = GGlobal.MMessage.FindMessage(16, ELabel.ElblSurname)
        lblFRef.Text = GGlobal.MMessage.FindMessage(16, ELabel.ElblFRef)
        lblCRef.Text = GGlobal.MMessage.FindMessage(16, ELabel.ElblCRef)
        cmdList.Text = GGlobal.MMessage.FindMessage(16, ELabel.EcmdList)
        cmdClean.Text = GGlobal.MMessage.FindMessage(16, ELabel.EcmdClean)
        ' Caption indexes follow the column order bound in InitGrid, so columns 0 to 7 read code,
        ' family reference, label, type, client code, client reference, name and link.
        TL.Columns(0).Caption = GGlobal.MMessage.FindMessage(16, ELabel.EColFCode)
        TL.Columns(1).Caption = GGlobal.MMessage.FindMessage(16, ELabel.EColFRef)
        TL.Columns(2).Caption = GGlobal.MMessage.FindMessage(16, ELabel.EColFLabel)
        TL.Columns(3).Caption = GGlobal.MMessage.FindMessage(16, ELabel.EColFType)
        TL.Columns(4).Caption = GGlobal.MMessage.FindMessage(16, ELabel.EColCCode)
        TL.Columns(5).Caption = GGlobal.MMessage.FindMessage(16, ELabel.EColCRef)
        TL.Columns(6).Caption = GGlobal.MMessage.FindMessage(16, ELabel.EColCName)
        TL.Columns(7).Caption = GGlobal.MMessage.FindMessage(16, ELabel.EColMLink)

        cmdOpen.Text = GGlobal.MMessage.FindMessage(16, ELabel.EcmdOpen)
        cmdNew.Text = GGlobal.MMessage.FindMessage(16, ELabel.EcmdNew)
        cmdDelete.Text = GGlobal.MMessage.FindMessage(16, ELabel.EcmdDelete)
        cmdPrint.Text = GGlobal.MMessage.FindMessage(16, ELabel.ECmdPrint)
        cmdClose.Text = GGlobal.MMessage.FindMessage(16, ELabel.EcmdClose)

        ' Status, delete confirmation and warning texts are kept in fields because the refresh and
        ' delete code reuse them later.
        StatusMessage = GGlobal.MMessage.FindMessage(16, ELabel.EStatus)
        DelMess = GGlobal.MMessage.FindMessage(16, ELabel.EDeleteMess)
        DelTitle = GGlobal.MMessage.FindMessage(16, ELabel.EDeleteTitle)
        Warning = GGlobal.MMessage.FindMessage(16, ELabel.EWarning)

	End Sub
	
	
	''' <summary>
	''' Builds the search SQL, loads it into the grid, then refreshes the buttons; a search, a
	''' header click and each successful delete all run through here.
	''' </summary>
	Private Sub DisplayFamilies()
		Dim Req As String
		
		
		' Reset before building the query, because SelectCriteria (called inside selectFamily)
		' clears it whenever it adds a condition.
		EmptyCriteria = True
        Req = ""
        ' selectFamily produces the raw SQL and MakeQueryUnicode converts it for the database
        ' driver before it becomes the grid's query.
        Req = GGC.MakeQueryUnicode(selectFamily)
		
		' With criteria, the grid gets the query and its cursor goes to the first row; otherwise
		' the grid query is emptied.
		If Not EmptyCriteria Then
			
			MyList.Req = Req
			RefreshList()
			TL.MoveFirst()
			
		Else
			
			MyList.Req = ""
			RefreshList()
			
		End If
		
		UpdateContext()
		
	End Sub
	
	
	''' <summary>
	''' Picks one of four SQL shapes, depending on whether the family type list and the member link
	''' list are configured. Both configured: a three-part UNION. Only one configured: a two-part
	''' UNION of rows with a label and rows without one. Neither: a plain join with ORDER BY, the
	''' only shape that sorts.
	''' </summary>
	Private Function selectFamily() As String
		
		Dim Req As String
		
		' The three UNION parts are families with both a type label and a link label, with a type
		' label only, and with a link label only.
		If (Not GGC.InfoListItemIsEmpty(GGC.CConfig.FamilyTypeList)) And (Not GGC.InfoListItemIsEmpty(GGC.CConfig.FamilyLinkList)) Then
			
			Req = UnionAll
			Req = Req & " UNION "
			Req = Req & UnionFamilyType
			Req = Req & " UNION "
			Req = Req & UnionFamilyLink
			
		Else
			' Type list only. The first part joins tmpInfoLabel for the type label, taking either
			' a row for the configured company or a row with a blank company code. The second part
			' keeps families for which no such label exists.
			If (Not GGC.InfoListItemIsEmpty(GGC.CConfig.FamilyTypeList)) And GGC.InfoListItemIsEmpty(GGC.CConfig.FamilyLinkList) Then
				
				Req = "(SELECT LTRIM(RTRIM(F.Code)) AS FCode,LTRIM(RTRIM(F.FExternalRef)) AS FRef,"
				Req = Req & "LTRIM(RTRIM(F.Label))AS Label,I1.Label AS FamilyType,"
				Req = Req & "LTRIM(RTRIM(C.Code)) AS CCode,LTRIM(RTRIM(C.CExternalRef)) AS CRef,"
				Req = Req & NameAndSurname & " FROM Family AS F,Member AS M,Client AS C,tmpInfoLabel AS I1"
				Req = Req & " WHERE ((I1.CompanyCode" & GGC.CConfig.FamilyType_CompanyCode.VBtoSQLEgal
				Req = Req & " AND F.FamilyType_ListCode=I1.Code"
				Req = Req & " AND I1.InfoList_Code" & GGC.CConfig.FamilyTypeList.VBtoSQLEgal
				Req = Req & " AND I1.InfoType=" & DallaBex.GDeclaration.EInfoLabelType.EILTList & ")"
				Req = Req & " OR (RTRIM(I1.CompanyCode)=''"
				Req = Req & " AND F.FamilyType_ListCode=I1.Code"
				Req = Req & " AND I1.InfoList_Code" & GGC.CConfig.FamilyTypeList.VBtoSQLEgal
				Req = Req & " AND I1.InfoType=" & DallaBex.GDeclaration.EInfoLabelType.EILTList & "))"
				Req = Req & WhereClause
				Req = Req & SelectCriteria & ")"
				Req = Req & " UNION "
				Req = Req & "(SELECT LTRIM(RTRIM(F.Code)) AS FCode,LTRIM(RTRIM(F.FExternalRef)) AS FRef,"
				' UNION pairs columns by position, so the NULL must stay in the same slot as
				' FamilyType in the first part. The grid itself binds by column name.
				Req = Req & "LTRIM(RTRIM(F.Label))AS Label,NULL,"
				Req = Req & "LTRIM(RTRIM(C.Code)) AS CCode,LTRIM(RTRIM(C.CExternalRef)) AS CRef,"
				Req = Req & NameAndSurname & " FROM Family AS F,Member AS M,Client AS C"
				Req = Req & " WHERE NOT EXISTS (SELECT I1.Label FROM tmpInfoLabel AS I1"
				Req = Req & " WHERE (I1.CompanyCode" & GGC.CConfig.FamilyType_CompanyCode.VBtoSQLEgal
				Req = Req & " AND F.FamilyType_ListCode=I1.Code"
				Req = Req & " AND I1.InfoList_Code" & GGC.CConfig.FamilyTypeList.VBtoSQLEgal & ")"
				Req = Req & " AND I1.InfoType=" & DallaBex.GDeclaration.EInfoLabelType.EILTList
				Req = Req & " OR (RTRIM(I1.CompanyCode)=''"
				Req = Req & " AND F.FamilyType_ListCode=I1.Code"
				Req = Req & " AND I1.InfoList_Code" & GGC.CConfig.FamilyTypeList.VBtoSQLEgal
				Req = Req & " AND I1.InfoType=" & DallaBex.GDeclaration.EInfoLabelType.EILTList & "))"
				Req = Req & WhereClause
				Req = Req & SelectCriteria & ")"
				
			Else
				' Link list only. This is the mirror of the type branch, but the label is joined
				' on the member's FamilyLink_ListCode and ends up as the last column.
				If (Not GGC.InfoListItemIsEmpty(GGC.CConfig.FamilyLinkList)) And GGC.InfoListItemIsEmpty(GGC.CConfig.FamilyTypeList) Then
					
					Req = "(SELECT LTRIM(RTRIM(F.Code)) AS FCode,LTRIM(RTRIM(F.FExternalRef)) AS FRef,"
					Req = Req & "LTRIM(RTRIM(F.Label))AS Label,"
					Req = Req & "LTRIM(RTRIM(C.Code)) AS CCode,LTRIM(RTRIM(C.CExternalRef)) AS CRef,"
					Req = Req & NameAndSurname & ",I2.Label AS FamilyLink"
					Req = Req & " FROM Family AS F,Member AS M,Client AS C,tmpInfoLabel AS I2"
					Req = Req & " WHERE ((I2.CompanyCode" & GGC.CConfig.FamilyLink_CompanyCode.VBtoSQLEgal
					Req = Req & " AND M.FamilyLink_ListCode=I2.Code"
					Req = Req & " AND I2.InfoList_Code" & GGC.CConfig.FamilyLinkList.VBtoSQLEgal
					Req = Req & " AND I2.InfoType=" & DallaBex.GDeclaration.EInfoLabelType.EILTList & ")"
					Req = Req & " OR (RTRIM(I2.CompanyCode)=''"
					Req = Req & " AND M.FamilyLink_ListCode=I2.Code"
					Req = Req & " AND I2.InfoList_Code" & GGC.CConfig.FamilyLinkList.VBtoSQLEgal
					Req = Req & " AND I2.InfoType=" & DallaBex.GDeclaration.EInfoLabelType.EILTList & "))"
					Req = Req & WhereClause
					Req = Req & SelectCriteria & ")"
					Req = Req & " UNION "
					Req = Req & "(SELECT LTRIM(RTRIM(F.Code)) AS FCode,LTRIM(RTRIM(F.FExternalRef)) AS FRef,"
					Req = Req & "LTRIM(RTRIM(F.Label))AS Label,"
					Req = Req & "LTRIM(RTRIM(C.Code)) AS CCode,LTRIM(RTRIM(C.CExternalRef)) AS CRef,"
					Req = Req & NameAndSurname & ", NULL"
					Req = Req & " FROM Family AS F,Member AS M,Client AS C"
					Req = Req & " WHERE NOT EXISTS (SELECT I2.Label FROM tmpInfoLabel AS I2"
					Req = Req & " WHERE (I2.CompanyCode" & GGC.CConfig.FamilyLink_CompanyCode.VBtoSQLEgal
					Req = Req & " AND M.FamilyLink_ListCode=I2.Code"
					Req = Req & " AND I2.InfoList_Code" & GGC.CConfig.FamilyLinkList.VBtoSQLEgal
					Req = Req & " AND I2.InfoType=" & DallaBex.GDeclaration.EInfoLabelType.EILTList & ")"
					Req = Req & " OR (RTRIM(I2.CompanyCode)=''"
					Req = Req & " AND M.FamilyLink_ListCode=I2.Code"
					Req = Req & " AND I2.InfoList_Code" & GGC.CConfig.FamilyLinkList.VBtoSQLEgal
					Req = Req & " AND I2.InfoType=" & DallaBex.GDeclaration.EInfoLabelType.EILTList & "))"
					Req = Req & WhereClause
					Req = Req & SelectCriteria & ")"
					
				Else
					
					' Neither list is configured, so no tmpInfoLabel join is needed and
					' WhereClause opens the WHERE itself.
					Req = "SELECT LTRIM(RTRIM(F.Code)) AS FCode,LTRIM(RTRIM(F.FExternalRef)) AS FRef,"
					Req = Req & "LTRIM(RTRIM(F.Label))AS Label,LTRIM(RTRIM(C.Code)) AS CCode,"
					Req = Req & "LTRIM(RTRIM(C.CExternalRef)) AS CRef,"
					Req = Req & NameAndSurname
					Req = Req & " FROM Family AS F,Member AS M,Client AS C"
					Req = Req & WhereClause
					Req = Req & SelectCriteria
                    ' ORDER BY comes only in this branch; the UNION shapes return rows without an
                    ' explicit order.
                    Req = Req & orderBy
				End If
			End If
		End If
		
		selectFamily = Req
		
	End Function
	
	
	''' <summary>
	''' Join and company conditions shared by every query shape: the family belongs to the active
	''' company, members and clients are joined by company and code, and only members flagged as
	''' family head count, giving one row per family.
	''' </summary>
	Private Function WhereClause(Optional ByVal bRefreshList As Boolean = False) As String
		
		Dim WHEREClaus As String
		
		Dim Condition As New GBasic.GBBoolean
		
		Condition.Value = True
		
		WHEREClaus = ""
		
		' The UNION shapes have already opened a WHERE for their label conditions, so this text
		' must continue with AND. Only the plain shape needs the keyword WHERE here.
		If GGC.InfoListItemIsEmpty(GGC.CConfig.FamilyTypeList) And GGC.InfoListItemIsEmpty(GGC.CConfig.FamilyLinkList) Then
			WHEREClaus = WHEREClaus & " WHERE "
		Else
			WHEREClaus = WHEREClaus & " AND "
		End If
		WHEREClaus = WHEREClaus & "F.CompanyCode" & GGC.CompanyCode.VBtoSQLEgal
		WHEREClaus = WHEREClaus & " AND F.CompanyCode=M.CompanyCode"
		WHEREClaus = WHEREClaus & " AND F.Code=M.Family_Code"
		WHEREClaus = WHEREClaus & " AND M.CompanyCode=C.CompanyCode"
		WHEREClaus = WHEREClaus & " AND M.Client_Code=C.Code"
        ' VBtoSQL writes True in the form the database driver expects, since boolean literals
        ' differ between drivers.
        WHEREClaus = WHEREClaus & " AND M.FamilyChef=" & Condition.VBtoSQL(GGC.BaseType)
		
		WhereClause = WHEREClaus
		
	End Function
	
	
	''' <summary>
	''' Turns each non-empty search field into an AND condition through CreateSQLLimitation, after
	''' TranslateLikeCriteria converts the typed pattern. Each added condition clears EmptyCriteria.
	''' </summary>
	Private Function SelectCriteria() As String
		
		Dim WHEREClaus As String
		
		Dim valeur As New GBasic.GBString
		
		WHEREClaus = ""
		
		valeur.Value = ""
		
		' When every field checked by EmptyAll is blank, "*" is used as the family code pattern,
		' so an empty form still produces a family code condition. The surname field is not part
		' of that check.
		If EmptyAll Then valeur.Value = "*"
		
		If mskFamilyCode.Text <> "" Or valeur.Value = "*" Then
			
			EmptyCriteria = False
			
			If valeur.Value <> "*" Then valeur.Value = mskFamilyCode.Text
			' The pattern goes through TranslateLikeCriteria before it reaches
			' CreateSQLLimitation, so user wildcards become whatever form CreateSQLLimitation
			' expects.
			valeur.Value = valeur.TranslateLikeCriteria(False)
			WHEREClaus = WHEREClaus & " AND " & GB.CreateSQLLimitation(True, "F.Code", valeur.Value, False)
			
		End If
		
		If mskFRef.Text <> "" Then
			
			EmptyCriteria = False
			valeur.Value = mskFRef.Text
			valeur.Value = valeur.TranslateLikeCriteria(False)
			WHEREClaus = WHEREClaus & " AND " & GB.CreateSQLLimitation(True, "F.FExternalRef", valeur.Value, False)
			
		End If
		
		If mskLabel.Text <> "" Then
			
			EmptyCriteria = False
			valeur.Value = mskLabel.Text
			valeur.Value = valeur.TranslateLikeCriteria(False)
			WHEREClaus = WHEREClaus & " AND " & GB.CreateSQLLimitation(True, "F.Label", valeur.Value, False)
			
		End If
		
		If GcboType.BoundText <> "" Then
			
			EmptyCriteria = False
			valeur.Value = GcboType.BoundText
			valeur.Value = valeur.TranslateLikeCriteria(False)
			WHEREClaus = WHEREClaus & " AND " & GB.CreateSQLLimitation(True, "F.FamilyType_ListCode", valeur.Value, False)
			
		End If
		
		' Client criteria are written as IN subqueries on Member and Client. A family then matches
		' if any of its members matches, not only its head.
		If mskClientCode.Text <> "" Or mskCRef.Text <> "" Or mskClientName.Text <> "" Or mskSurname.Text <> "" Then
            If mskClientCode.Text <> "" Then

                EmptyCriteria = False
                valeur.Value = mskClientCode.Text
                valeur.Value = valeur.TranslateLikeCriteria(False)
                ' A subquery is used because the outer join keeps only the head member row; a
                ' plain condition on M.Client_Code would miss families where the match is another
                ' member.
                WHEREClaus = WHEREClaus & " AND F.Code IN (SELECT Family_Code FROM Member WHERE " & GB.CreateSQLLimitation(True, "Client_Code", valeur.Value, False) & ")"

            End If

            If mskCRef.Text <> "" Then

                EmptyCriteria = False
                valeur.Value = mskCRef.Text
                valeur.Value = valeur.TranslateLikeCriteria(False)
                WHEREClaus = WHEREClaus & " AND F.Code IN (SELECT Family_Code FROM Member,Client WHERE Client_Code = Client.Code AND " & GB.CreateSQLLimitation(True, "CExternalRef", valeur.Value, False) & ")"

            End If

            If mskClientName.Text <> "" Then

                EmptyCriteria = False
                valeur.Value = mskClientName.Text
                valeur.Value = valeur.TranslateLikeCriteria(False)
                WHEREClaus = WHEREClaus & " AND F.Code IN (SELECT Family_Code FROM Member,Client WHERE Client_Code = Client.Code AND " & GB.CreateSQLLimitation(True, "Name", valeur.Value, False) & ")"

            End If

            If mskSurname.Text <> "" Then

                EmptyCriteria = False
                valeur.Value = mskSurname.Text
                valeur.Value = valeur.TranslateLikeCriteria(False)
                WHEREClaus = WHEREClaus & " AND F.Code IN (SELECT Family_Code FROM Member,Client WHERE Client_Code = Client.Code AND " & GB.CreateSQLLimitation(True, "Surname", valeur.Value, False) & ")"

            End If

		End If
		
		SelectCriteria = WHEREClaus
		
	End Function
	
	
	
	''' <summary>
	''' Builds the ORDER BY for the plain query and records the matching report column in
	''' RColFamily.
	''' </summary>
	Private Function orderBy() As String
		
		
		Dim ORDERBYClaus As String
		
		ORDERBYClaus = " ORDER BY "
		Select Case ColFamily
			
			' Type and link have no sortable column in the plain query (it returns neither), so
			' they fall back to the family code.
			Case CFCODE, CFTYPE, CMLINK
				ORDERBYClaus = ORDERBYClaus & " F.Code"
				RColFamily = DallaBex.GDeclaration.EReportColFamily.ERCFFCode
				
			Case CFREF
				ORDERBYClaus = ORDERBYClaus & " F.FExternalRef"
				RColFamily = DallaBex.GDeclaration.EReportColFamily.ERCFFRef
				
			Case CFLABEL
				ORDERBYClaus = ORDERBYClaus & " F.Label"
				RColFamily = DallaBex.GDeclaration.EReportColFamily.ERCFFLabel
				
			Case CCCode
				ORDERBYClaus = ORDERBYClaus & " C.Code"
				RColFamily = DallaBex.GDeclaration.EReportColFamily.ERCFCCode
				
			Case CCREF
				ORDERBYClaus = ORDERBYClaus & " C.CExternalRef"
				RColFamily = DallaBex.GDeclaration.EReportColFamily.ERCFCRef
				
			Case CCNAME
				ORDERBYClaus = ORDERBYClaus & " C.Name"
				RColFamily = DallaBex.GDeclaration.EReportColFamily.ERCFCName
				
			Case Else
				ORDERBYClaus = ORDERBYClaus & " F.Code,F.Label"
				RColFamily = DallaBex.GDeclaration.EReportColFamily.ERCFOther
				
		End Select
		
		' For example, ColFamily = CCNAME with descFamily True gives " ORDER BY  C.Name DESC".
		ORDERBYClaus = ORDERBYClaus & IIf(descFamily, " DESC", " ASC")
		
		orderBy = ORDERBYClaus
		
	End Function
	
	
	''' <summary>
	''' First UNION part: joins tmpInfoLabel twice, as I1 for the family type and I2 for the member
	''' link. Each accepts either a company-specific label or a label with a blank company code.
	''' </summary>
	Private Function UnionAll() As String
		
		UnionAll = "(SELECT LTRIM(RTRIM(F.Code)) AS FCode,LTRIM(RTRIM(F.FExternalRef)) AS FRef," & "LTRIM(RTRIM(F.Label))AS Label,I1.Label AS FamilyType," & "LTRIM(RTRIM(C.Code)) AS CCode,LTRIM(RTRIM(C.CExternalRef)) AS CRef," & NameAndSurname & ",I2.Label AS FamilyLink" & " FROM Family AS F,Member AS M,Client AS C,tmpInfoLabel AS I1, tmpInfoLabel AS I2" & " WHERE ((I1.CompanyCode" & GGC.CConfig.FamilyType_CompanyCode.VBtoSQLEgal & " AND F.FamilyType_ListCode=I1.Code" & " AND I1.InfoList_Code" & GGC.CConfig.FamilyTypeList.VBtoSQLEgal & " AND I1.InfoType=" & DallaBex.GDeclaration.EInfoLabelType.EILTList & ")" & " OR (RTRIM(I1.CompanyCode)=''" & " AND F.FamilyType_ListCode=I1.Code" & " AND I1.InfoList_Code" & GGC.CConfig.FamilyTypeList.VBtoSQLEgal & " AND I1.InfoType=" & DallaBex.GDeclaration.EInfoLabelType.EILTList & "))" & " AND ((I2.CompanyCode" & GGC.CConfig.FamilyLink_CompanyCode.VBtoSQLEgal & " AND M.FamilyLink_ListCode=I2.Code" & " AND I2.InfoList_Code" & GGC.CConfig.FamilyLinkList.VBtoSQLEgal & " AND I2.InfoType=" & DallaBex.GDeclaration.EInfoLabelType.EILTList & ")" & " OR (RTRIM(I2.CompanyCode)=''" & " AND M.FamilyLink_ListCode=I2.Code" & " AND I2.InfoList_Code" & GGC.CConfig.FamilyLinkList.VBtoSQLEgal & " AND I2.InfoType=" & DallaBex.GDeclaration.EInfoLabelType.EILTList & "))" & WhereClause & SelectCriteria & ")"
	End Function
	
	
	''' <summary>
	''' Second UNION part: the type label is joined, and NOT EXISTS keeps only rows with no matching
	''' link label. The link column is NULL.
	''' </summary>
	Private Function UnionFamilyType() As String
		
		UnionFamilyType = "(SELECT LTRIM(RTRIM(F.Code)) AS FCode,LTRIM(RTRIM(F.FExternalRef)) AS FRef," & "LTRIM(RTRIM(F.Label))AS Label,I1.Label AS FamilyType," & "LTRIM(RTRIM(C.Code)) AS CCode,LTRIM(RTRIM(C.CExternalRef)) AS CRef," & NameAndSurname & ", NULL" & " FROM Family AS F,Member AS M,Client AS C,tmpInfoLabel AS I1" & " WHERE ((I1.CompanyCode" & GGC.CConfig.FamilyType_CompanyCode.VBtoSQLEgal & " AND F.FamilyType_ListCode=I1.Code" & " AND I1.InfoList_Code" & GGC.CConfig.FamilyTypeList.VBtoSQLEgal & " AND I1.InfoType=" & DallaBex.GDeclaration.EInfoLabelType.EILTList & ")" & " OR (RTRIM(I1.CompanyCode)=''" & " AND F.FamilyType_ListCode=I1.Code" & " AND I1.InfoList_Code" & GGC.CConfig.FamilyTypeList.VBtoSQLEgal & " AND I1.InfoType=" & DallaBex.GDeclaration.EInfoLabelType.EILTList & "))" & " AND NOT EXISTS (SELECT I2.Label FROM tmpInfoLabel AS I2" & " WHERE (I2.CompanyCode" & GGC.CConfig.FamilyLink_CompanyCode.VBtoSQLEgal & " AND M.FamilyLink_ListCode=I2.Code" & " AND I2.InfoList_Code" & GGC.CConfig.FamilyLinkList.VBtoSQLEgal & " AND I2.InfoType=" & DallaBex.GDeclaration.EInfoLabelType.EILTList & ")" & " OR (RTRIM(I2.CompanyCode)=''" & " AND M.FamilyLink_ListCode=I2.Code" & " AND I2.InfoList_Code" & GGC.CConfig.FamilyLinkList.VBtoSQLEgal & " AND I2.InfoType=" & DallaBex.GDeclaration.EInfoLabelType.EILTList & "))" & WhereClause & SelectCriteria & ")"
	End Function
	
	
	''' <summary>
	''' Third UNION part: the link label is joined, and NOT EXISTS excludes rows that have a
	''' matching type label. The type column is NULL, placed fourth to line up with FamilyType.
	''' </summary>
	Private Function UnionFamilyLink() As String
		
		UnionFamilyLink = "(SELECT LTRIM(RTRIM(F.Code)) AS FCode,LTRIM(RTRIM(F.FExternalRef)) AS FRef," & "LTRIM(RTRIM(F.Label))AS Label,NULL," & "LTRIM(RTRIM(C.Code)) AS CCode,LTRIM(RTRIM(C.CExternalRef)) AS CRef," & NameAndSurname & ",I2.Label AS FamilyLink" & " FROM Family AS F,Member AS M,Client AS C,tmpInfoLabel AS I2" & " WHERE ((I2.CompanyCode" & GGC.CConfig.FamilyLink_CompanyCode.VBtoSQLEgal & " AND M.FamilyLink_ListCode=I2.Code" & " AND I2.InfoList_Code" & GGC.CConfig.FamilyLinkList.VBtoSQLEgal & " AND I2.InfoType=" & DallaBex.GDeclaration.EInfoLabelType.EILTList & ")" & " OR (RTRIM(I2.CompanyCode)=''" & " AND M.FamilyLink_ListCode=I2.Code" & " AND I2.InfoList_Code" & GGC.CConfig.FamilyLinkList.VBtoSQLEgal & " AND I2.InfoType=" & DallaBex.GDeclaration.EInfoLabelType.EILTList & "))" & " AND NOT EXISTS (SELECT I1.Label FROM tmpInfoLabel AS I1" & " WHERE (I1.CompanyCode" & GGC.CConfig.FamilyType_CompanyCode.VBtoSQLEgal & " AND F.FamilyType_ListCode=I1.Code" & " AND I1.InfoList_Code" & GGC.CConfig.FamilyTypeList.VBtoSQLEgal & " AND I1.InfoType=" & DallaBex.GDeclaration.EInfoLabelType.EILTList & ")" & " OR (RTRIM(I1.CompanyCode)=''" & " AND F.FamilyType_ListCode=I1.Code" & " AND I1.InfoList_Code" & GGC.CConfig.FamilyTypeList.VBtoSQLEgal & " AND I1.InfoType=" & DallaBex.GDeclaration.EInfoLabelType.EILTList & "))" & WhereClause & SelectCriteria & ")"
	End Function
	
	
	''' <summary>
	''' Returns the Name column expression in the syntax of the current driver. Access uses
	''' IIf/IsNull; other drivers use CASE. With Name 'A' and Surname 'B' both give 'A B'. With a
	''' NULL surname, CASE gives 'A', while the Access form adds a trailing blank after 'A'.
	''' </summary>
	Private Function NameAndSurname() As String
		If GGC.BaseType = GBasic.GDeclaration.EDBDriverType.EDDriverADOAccess Then
			NameAndSurname = "LTrim(RTrim(C.Name))+' '+IIf(Not IsNull(C.Surname),LTrim(RTrim(C.Surname)),' ') AS Name"
		Else
			NameAndSurname = "Name = CASE WHEN C.Surname IS NULL THEN LTRIM(RTRIM(C.Name)) ELSE LTRIM(RTRIM(C.Name))+' '+LTRIM(RTRIM(C.Surname)) END"
		End If
	End Function
	
	
	''' <summary>
	''' Binds the wrapper to the grid and connects it to the DSN. It must run before LoadMessage and
	''' before any search, since both use TL.
	''' </summary>
	Private Sub InitGrid()

        MyList.List = TDBGrid1
		TL = MyList.List

        MyList.MultipleSelect = False
        MyList.FontSize = 8
		' MultipleSelect ends up True, which is what lets Ctrl+A select all rows and CmdDelete
		' loop over several bookmarks.
		MyList.MultipleSelect = True
        MyList.bResetGrid = False
        MyList.Init(GGC.DSN)
		
		' DataField names must equal the aliases in the SQL (FCode, FRef, Label, FamilyType,
		' CCode, CRef, Name, FamilyLink). A column whose alias is missing from a query shape stays
		' empty.
		TL.Columns(0).DataField = "FCode"
		TL.Columns(1).DataField = "FRef"
		TL.Columns(2).DataField = "Label"
		TL.Columns(3).DataField = "FamilyType"
		TL.Columns(4).DataField = "CCode"
		TL.Columns(5).DataField = "CRef"
		TL.Columns(6).DataField = "Name"
		TL.Columns(7).DataField = "FamilyLink"
		
		
	End Sub
	
	
	''' <summary>
	''' Fills the family type combo from tmpInfoLabel for the configured company and list. BoundText
	''' (LCode) is the value SelectCriteria filters on F.FamilyType_ListCode.
	''' </summary>
	Private Sub loadCombo()
		
		Dim Req As String
		
		Req = "SELECT LTRIM(RTRIM(Code)) AS LCode,LTRIM(RTRIM(Label)) AS LLabel"
		Req = Req & " FROM tmpInfoLabel"
		Req = Req & " WHERE CompanyCode" & GGC.CConfig.FamilyType_CompanyCode.VBtoSQLEgal
		Req = Req & " AND InfoList_Code" & GGC.CConfig.FamilyTypeList.VBtoSQLEgal
		Req = Req & " AND InfoType=" & DallaBex.GDeclaration.EInfoLabelType.EILTList
		
		' Adds a blank code/label row, so the combo can be set back to "no type" and the type
		' criterion dropped.
		Req = Req & " UNION SELECT '' AS LCode, '' AS LLabel"
		Req = Req & " FROM tmpInfoLabel"
		
		Req = Req & " ORDER BY LCode"
		
		With GcboType
			
			.DSN = GGC.DSN
            .SQL = GGC.MakeQueryUnicode(Req)
			.BoundColumn = "LCode"
			.ListField = "LLabel"
			
		End With
		
	End Sub
	
	
	''' <summary>
	''' Sets which buttons are enabled and where focus goes, based on visible rows, the selection
	''' size and rights.
	''' </summary>
	Private Sub UpdateContext()

        Dim CouldCreate As Boolean


        ' Delete needs rows and update rights, plus either the "SCRMFMUpdate" cashier right or
        ' sale mode with GGC.AllowUpd.
        cmdDelete.Enabled = ((TL.VisibleRows > 0) And GGlobal.GWGCI.AllowUpd) And (GGlobal.GWGCI.SCashier.Allow("SCRMFMUpdate") Or (GGlobal.WindowMode = DallaBex.GDeclaration.ECallMode.ECMSale And GGC.AllowUpd))

		cmdPrint.Enabled = TL.VisibleRows > 0

        ' Open is allowed only with fewer than two selected rows, since it opens the current row's
        ' family.
        cmdOpen.Enabled = (((TL.VisibleRows > 0) And (((MyList.SelBookmarks.Count < 2))) And GGlobal.GWGCI.AllowUpd))

        CouldCreate = GGlobal.GWGCI.AllowUpd And (GGlobal.GWGCI.SCashier.Allow("SCRMFMUpdate") Or (GGlobal.WindowMode = DallaBex.GDeclaration.ECallMode.ECMSale And GGC.AllowCreate))

        cmdNew.Enabled = CouldCreate

		' Focus changes run under Resume Next so that a focus error cannot stop the refresh.
		If (TL.VisibleRows = 0) And GGlobal.GWGCI.AllowUpd Then
			
			On Error Resume Next
			
			cmdNew.Focus()
			
			On Error GoTo 0
			
		End If
		
		If TL.VisibleRows > 0 Then
			
			On Error Resume Next
			
			cmdOpen.Focus()
			
			On Error GoTo 0
			
		End If

        ' When Open is disabled, New becomes the default button, so Enter creates a family instead
        ' of doing nothing.
        VB6.SetDefault(cmdNew, Not cmdOpen.Enabled)
		
	End Sub
	
	
	''' <summary>
	''' Reloads the grid, shows the row count in the status bar, and tries to return to the row
	''' saved when the form last closed.
	''' </summary>
	Private Sub RefreshList()
		
		On Error Resume Next
		
		MyList.Refresh()

        GGlobal.GWGCI.DisplayStatusBar(CStr(MyList.RowCount) & " " & StatusMessage)

        On Error GoTo 0

        If MyList.RowCount > 0 Then

            ' GetCurRows(16) gives back the bookmark stored by the Closing handler under the same
            ' key. When it is empty, the first row is selected.
            If GGlobal.GWGCI.GetCurRows(16) = "" Then

                TL.MoveFirst()

            Else

                ' If the saved position cannot be reached, for example because there are now fewer
                ' rows, the error handler steps to the previous row.
                On Error GoTo ErrLabel

                TL.MoveRelative(0, CInt(GGlobal.GWGCI.GetCurRows(16)))

                Exit Sub

ErrLabel:

                TL.MovePrevious()

            End If
			
		End If
		
	End Sub
	
	
	''' <summary>
	''' Clears every criterion, including the combo's bound value. The list is not reloaded until
	''' cmdList is clicked.
	''' </summary>
	Private Sub cmdClean_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdClean.Click
		
		mskFamilyCode.Text = ""
		mskLabel.Text = ""
		GcboType.BoundText = ""
		
		mskClientCode.Text = ""
		mskClientName.Text = ""
		mskSurname.Text = ""
		mskFRef.Text = ""
		mskCRef.Text = ""

	End Sub
	
	
	Private Sub cmdClose_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdClose.Click
		
		' Clearing GGC.Family means no family was chosen, which callers in sale mode can check
		' after the form closes.
		GGC.Family = Nothing

        On Error Resume Next

        GGlobal.GWGCI.DisplayStatusBar("")

        On Error GoTo 0

        Close()
		
	End Sub
	
	
	''' <summary>
	''' Deletes each selected family after confirmation. In sale mode it is a single Yes/No.
	''' Otherwise a dialog lists the linked items from ControlLink, and a checkbox decides whether
	''' members are deleted too. CDelete keeps the outcome of the last code only; if it is False and
	''' the user did not cancel, the last error is shown.
	''' </summary>
	Private Sub CmdDelete_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdDelete.Click
		
		
		Dim F As New DallaBex.GFamily
		
		Dim Cancelled As Boolean
		
		Dim CKey As New GBasic.GBString
		
		Dim DeleteList As New GUI.GDeleteList
        Dim Msg As New GBasic.GCollectionString
		
		
		Dim i2 As Short
		
		Dim Itm As Integer

        Dim CDelete As Boolean = True

		
		Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
		
        ' The codes are read before any deletion: the grid reloads after each one.
        Dim Codes As New Collection
        For Each Itm In MyList.SelBookmarks
            Codes.Add(TL.Columns(0).CellText(Itm))
        Next Itm
        For Each Code As String In Codes
			
			CKey.Value = Code
			
			' If the family cannot be found, CDelete becomes False and this code is skipped.
			CDelete = GGC.FindFamily(GGC.CompanyCode, CKey, F)
			
			If CDelete Then
				
				
				' In sale mode, answering No leaves CDelete True from FindFamily, so no error is
				' shown for a refusal.
				If GGlobal.WindowMode = DallaBex.GDeclaration.ECallMode.ECMSale Then
					
					If MsgBox(DelMess, MsgBoxStyle.DefaultButton2 + MsgBoxStyle.Question + MsgBoxStyle.YesNo, DelTitle) = MsgBoxResult.Yes Then
						
						CDelete = F.Delete(False, True)
						
						If CDelete Then
							
							DisplayFamilies()
							UpdateContext()
							RefreshList()
							
						End If
						
					End If
					
				Else

                    DeleteList.ObjectCode = F.Label.Value
                    DeleteList.Tabul = 10
                    DeleteList.CheckBoxlabel = GGlobal.MMessage.FindMessage(16, ELabel.EchkDeleteMembers)
                    DeleteList.ShowCheckBox = True
                    DeleteList.Init()

                    ' ControlLink fills Msg with the family's links. Without any, the family is
                    ' not deleted and CDelete is set False.
                    F.ControlLink(Msg)

                    If Msg.Count > 0 Then
                        For i2 = 1 To Msg.Count
                            DeleteList.AddItem(Msg.Item(i2))
                        Next i2
                        ' Only OK on the list dialog leads to a confirmation; any other answer
                        ' counts as a cancel.
                        If DeleteList.Show() = Windows.Forms.DialogResult.OK Then

                            ' With members included, the warning is added to the prompt and Delete
                            ' gets True as its first argument. Otherwise it gets False.
                            If DeleteList.Checked Then
                                If MsgBox(DelMess & vbCrLf & Warning, MsgBoxStyle.DefaultButton2 + MsgBoxStyle.Question + MsgBoxStyle.YesNo + MsgBoxStyle.Critical, DelTitle) = MsgBoxResult.Yes Then
                                    CDelete = F.Delete(True, True)
                                End If
                            Else
                                If MsgBox(DelMess, MsgBoxStyle.DefaultButton2 + MsgBoxStyle.Question + MsgBoxStyle.YesNo, DelTitle) = MsgBoxResult.Yes Then
                                    CDelete = F.Delete(False, True)
                                End If
                            End If
                        Else
                            ' Cancelled is never reset, so after one cancel the final error
                            ' display is skipped for the whole run.
                            CDelete = False
                            Cancelled = True
                        End If
                        If CDelete Then
                            DisplayFamilies()
                            UpdateContext()
                            RefreshList()
                        End If
                    Else
                        ' No linked items were reported, so nothing is deleted here.
                        CDelete = False
                    End If
                End If
            End If
		Next Code
		
		' Example: two codes, the first deleted, the second not found. CDelete ends False and
		' Cancelled is False, so GD.Error is displayed.
		If Not CDelete And Not Cancelled Then
			
			GUI.GErrorMessage.Display(GD.Error, True, "", "", Nothing)
			
		End If
		
		Me.Cursor = System.Windows.Forms.Cursors.Default
		
	End Sub
	
	
	''' <summary>
	''' Chooses the sort column from the filled fields, then runs the search. Later checks overwrite
	''' earlier ones, so the priority rises from family code through label, type, client code, name
	''' and family reference up to client reference. With code and label filled, ColFamily becomes 2
	''' (label).
	''' </summary>
	Private Sub cmdList_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdList.Click
		
		
		Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
		
		If mskFamilyCode.Text <> "" Then
			
			ColFamily = 0
			
		End If
		
		If mskLabel.Text <> "" Then
			
			ColFamily = 2
			
		End If
		
		If GcboType.BoundText <> "" Then
			
			ColFamily = 3
			
		End If
		
		If mskClientCode.Text <> "" Then
			
			ColFamily = 4
			
		End If
		
		If mskClientName.Text <> "" Then
			
			ColFamily = 6
			
		End If
		
		If mskFRef.Text <> "" Then
			
			ColFamily = 1
			
		End If
		
		If mskCRef.Text <> "" Then
			
			ColFamily = 5
			
		End If
		
		DisplayFamilies()

        ' Used when a caller asks to open a family straight away: the flag is cleared first, so
        ' the Activated handler started by the detail form does not repeat the search.
        If bShowMdiFamily Then
            bShowMdiFamily = False
            cmdOpen_Click(cmdOpen, New System.EventArgs())
        End If

		Me.Cursor = System.Windows.Forms.Cursors.Default
		
	End Sub
	
	
	''' <summary>
	''' Public entry point that other forms use to run the current search again.
	''' </summary>
	Public Sub RefreshFind()
		
		cmdList_Click(cmdList, New System.EventArgs())
		
	End Sub
	
	
	''' <summary>
	''' Opens the family detail form in create mode as a modal dialog, then refreshes the list.
	''' </summary>
	Private Sub cmdNew_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdNew.Click

        Dim MdiForm As mdiFamily

        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor

        Me.Cursor = System.Windows.Forms.Cursors.Default

        MdiForm = New mdiFamily
        MdiForm.Create = True
        MdiForm.ShowDialog()
        MdiForm.Dispose()
        MdiForm = Nothing

        ' In sale mode, a non-empty GGC.Family after the dialog means a family was chosen, so the
        ' list closes and gives it to the caller.
        If (GGlobal.WindowMode = DallaBex.GDeclaration.ECallMode.ECMSale) And (Not GGC.Family Is Nothing) Then
            Me.Close()
            Exit Sub
        End If

        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor

        Me.Refresh()
        RefreshList()
        UpdateContext()
        Me.Cursor = System.Windows.Forms.Cursors.Default
    End Sub


    ''' <summary>
    ''' Opens the current grid row's family in edit mode. In sale mode the list closes once a family
    ''' has been set.
    ''' </summary>
    Private Sub cmdOpen_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOpen.Click

        Dim MdiForm As mdiFamily

        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor

        If TL.VisibleRows > 0 Then

            MdiForm = New mdiFamily
            ' Column 0 is the family code, and Text reads the current row, not the
            ' multi-selection.
            MdiForm.FamilyCode.Value = TL.Columns(0).Text

            MdiForm.Create = False
            MdiForm.ShowDialog()
            MdiForm.Dispose()
            MdiForm = Nothing

            If (GGlobal.WindowMode = DallaBex.GDeclaration.ECallMode.ECMSale) And (Not GGC.Family Is Nothing) Then

                Me.Close()

            End If
        End If

        Me.Cursor = System.Windows.Forms.Cursors.Default

    End Sub


	''' <summary>
	''' Asks for the report kind and destination, reads the report file name from the FamilyList
	''' configuration section, and prints through Edit.
	''' </summary>
	Private Sub cmdPrint_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdPrint.Click
		
		
		Dim RepName As String = ""
		
		Dim MsgList As New GBasic.GCollectionGMessage
		
		Dim Dest As GUI.GReportViewer.DestinationEnum
		
		Dim R As String
		
		Dim conv As Boolean, D As Integer
		
		R = ""
		
		GGlobal.MMessage.GetList(27, MsgList)
		
		' ShowPrintList fills Dest and R by reference; R is the chosen report type.
		UpgradeSupport.GUIGUIGlobal_definst.GU.ShowPrintList(MsgList, Dest, R, True, "")
		
		' For any other value of R, conv stays False and nothing is printed.
		Select Case R
			
			Case GDeclaration.EReportType.LSTandFST 'List
				
				conv = GGlobal.GWGCI.Config.ReadString("FamilyList", "ReportList", "", RepName, False)
				
			Case GDeclaration.EReportType.FST 'RecordSelected
				
				conv = GGlobal.GWGCI.Config.ReadString("FamilyList", "Report", "", RepName, False)
				
		End Select
		
		' conv holds the result of ReadString, so printing goes ahead only when a report name was
		' read.
		If conv Then
			
			Me.Cursor = System.Windows.Forms.Cursors.WaitCursor

            CR1.Reset()
			
            CR1.WindowState = System.Windows.Forms.FormWindowState.Maximized
			CR1.Destination = Dest
			CR1.ReportFileName = GB.G7Path & "\" & RepName
			' The current row's bookmark is passed on so that Edit can read that row's family code
			' for the record report.
			D = TL.Bookmark
			Edit(R, D)
			Me.Cursor = System.Windows.Forms.Cursors.Default
			
		End If
		
	End Sub
	
	
	''' <summary>
	''' Fills CR1 with header formulas, captions, parameters and connections for the chosen report,
	''' then starts output. The list report first rebuilds the FFamily view from the current
	''' criteria.
	''' </summary>
	Private Sub Edit(ByRef Report As String, ByRef itm As Object)
		Dim NomProp As String
		Dim rdoRs As GBasic.GMDBResultSet = Nothing
		Dim Req As String
		
		
		Dim CKey As New GBasic.GBString
		
		Dim F As New DallaBex.GFamily
		
		
		Req = "SELECT Name"
		Req = Req & " FROM Company"
		Req = Req & " WHERE Code" & GGC.CompanyCode.VBtoSQLEgal
		
		' Reads the active company's name for the report header.
		GD.ExecuteQueryWithResultNoNbr(Req, rdoRs)
		
		NomProp = CStr(rdoRs.rdoColumns("Name").Value)
		
		' The family code of the row at the passed bookmark, trimmed, is the key for the record
		' report.
		CKey.Value = Trim(TL.Columns(0).CellText(CInt(itm)))
		
		
		With CR1
            .Formulas(0) = "FRHNow='" & GB.VBtoCR(GGlobal.MMessage.FindMessage(28, 1)) & " " & CStr(Now) & " - " & GB.VBtoCR(GB.ActiveSeasonLabel) & "'"
        End With
		
		CR1.Formulas(1) = "FRHCompany='" & GB.VBtoCR(NomProp) & " (" & GGC.CompanyCode.Value & ")'"
		
		
		' Formula slots 0 and 1 (date and company) are shared; slots 2 and up have different
		' meanings in each report kind.
		Select Case Report
			
			Case GDeclaration.EReportType.LSTandFST
				
				CR1.WindowTitle = GGlobal.MMessage.FindMessage(28, 0)
				CR1.ReportTitle = CR1.WindowTitle
				' Parameters use the "name;value;TRUE" form; both reports get the configured type
				' and link list codes.
				CR1.ParameterFields(0) = "PFTypeCode;" & GGC.CConfig.FamilyTypeList.Value & ";TRUE"
				CR1.ParameterFields(1) = "PMLinkCode;" & GGC.CConfig.FamilyLinkList.Value & ";TRUE"
				
				CR1.Formulas(2) = "FRHCode='" & GB.VBtoCR(GGlobal.MMessage.FindMessage(28, 3)) & "'"
				CR1.Formulas(3) = "FRHFExtRef='" & GB.VBtoCR(GGlobal.MMessage.FindMessage(28, 4)) & "'"
				CR1.Formulas(4) = "FRHLabel='" & GB.VBtoCR(GGlobal.MMessage.FindMessage(28, 5)) & "'"
				CR1.Formulas(5) = "FRHFType='" & GB.VBtoCR(GGlobal.MMessage.FindMessage(28, 6)) & "'"
				CR1.Formulas(6) = "FRHMailing='" & GB.VBtoCR(GGlobal.MMessage.FindMessage(28, 7)) & "'"
				CR1.Formulas(7) = "FRHClient='" & GB.VBtoCR(GGlobal.MMessage.FindMessage(28, 8)) & "'"
                CR1.Formulas(8) = "FRHCExtRef='" & GB.VBtoCR(GGlobal.MMessage.FindMessage(28, EClientList.ERFLCExtRef)) & "'"
				CR1.Formulas(9) = "FRHName='" & GB.VBtoCR(GGlobal.MMessage.FindMessage(28, 10)) & "'"
				CR1.Formulas(10) = "FRHLink='" & GB.VBtoCR(GGlobal.MMessage.FindMessage(28, 11)) & "'"
				CR1.Formulas(11) = "FYes='" & GB.VBtoCR(GGlobal.MMessage.FindMessage(28, 12)) & "'"
				CR1.Formulas(12) = "FNo='" & GB.VBtoCR(GGlobal.MMessage.FindMessage(28, 13)) & "'"
				
				' The list report reads from the FFamily view, so the view is rebuilt from the
				' current criteria before the report runs.
				MakeViewForCR(MakeQueryCR)
				' Each Connect applies to the subreport named just before it. The main report
				' (empty name) is set last, and the selection must be reset to "" before that
				' assignment.
				CR1.SubreportToChange = "Member"
				CR1.Connect = "DSN=" & GGC.DSN & ";UID=" & UpgradeSupport.GBasicGBGlobal_definst.GB.UserName & ";PWD=" & UpgradeSupport.GBasicGBGlobal_definst.GB.Password & ";"
				
				CR1.SubreportToChange = "FType"
                CR1.Connect = "DSN=" & GDataGDGlobal_definst.GD.DSN & ";UID=" & UpgradeSupport.GBasicGBGlobal_definst.GB.UserName & ";PWD=" & UpgradeSupport.GBasicGBGlobal_definst.GB.Password & ";"
				
				CR1.SubreportToChange = "MLink"
                CR1.Connect = "DSN=" & GDataGDGlobal_definst.GD.DSN & ";UID=" & UpgradeSupport.GBasicGBGlobal_definst.GB.UserName & ";PWD=" & UpgradeSupport.GBasicGBGlobal_definst.GB.Password & ";"
				
				' An empty SubreportToChange puts the main report back in focus, so this Connect
				' applies to it.
				CR1.SubreportToChange = ""
				CR1.Connect = "DSN=" & GGC.DSN & ";UID=" & UpgradeSupport.GBasicGBGlobal_definst.GB.UserName & ";PWD=" & UpgradeSupport.GBasicGBGlobal_definst.GB.Password & ";"
				
				
			Case GDeclaration.EReportType.FST  ' Imprime la fiche famille 'RecordSelected
				
				
				' The return value is not checked; the code in CKey is still what goes into the
				' report parameter.
				GGC.FindFamily(GGC.CompanyCode, CKey, F)
				
				CR1.WindowTitle = GGlobal.MMessage.FindMessage(28, 18)
				
				CR1.ReportTitle = CR1.WindowTitle
				
				CR1.ParameterFields(0) = "PFamilyCode;" & CKey.Value & ";TRUE"
				CR1.ParameterFields(1) = "PFTypeCode;" & GGC.CConfig.FamilyTypeList.Value & ";TRUE"
				CR1.ParameterFields(2) = "PMLinkCode;" & GGC.CConfig.FamilyLinkList.Value & ";TRUE"
				
				CR1.Formulas(2) = "FDFamilyType='" & GB.VBtoCR(GGlobal.MMessage.FindMessage(28, 6)) & " :'"
				CR1.Formulas(3) = "FDMailing='" & GB.VBtoCR(GGlobal.MMessage.FindMessage(28, 7)) & " :'"
				CR1.Formulas(4) = "FDTMembers='" & GB.VBtoCR(GGlobal.MMessage.FindMessage(28, 14)) & "'"
				CR1.Formulas(5) = "FDTExternalRef='" & GB.VBtoCR(GGlobal.MMessage.FindMessage(28, 17)) & "'"
				CR1.Formulas(6) = "FDFRef='" & GB.VBtoCR(GGlobal.MMessage.FindMessage(28, 4)) & " :'"
				CR1.Formulas(7) = "FYes='" & GB.VBtoCR(GGlobal.MMessage.FindMessage(28, 12)) & "'"
				CR1.Formulas(8) = "FNo='" & GB.VBtoCR(GGlobal.MMessage.FindMessage(28, 13)) & "'"
				CR1.Formulas(9) = "FDCCode='" & GB.VBtoCR(GGlobal.MMessage.FindMessage(28, 15)) & "'"
				CR1.Formulas(10) = "FDCRef='" & GB.VBtoCR(GGlobal.MMessage.FindMessage(28, 9)) & "'"
				CR1.Formulas(11) = "FDCName='" & GB.VBtoCR(GGlobal.MMessage.FindMessage(28, 10)) & "'"
				CR1.Formulas(12) = "FDCSurname='" & GB.VBtoCR(GGlobal.MMessage.FindMessage(28, 16)) & "'"
				CR1.Formulas(13) = "FDCLink='" & GB.VBtoCR(GGlobal.MMessage.FindMessage(28, 11)) & "'"
				
				CR1.SubreportToChange = "FType"
                CR1.Connect = "DSN=" & GDataGDGlobal_definst.GD.DSN & ";UID=" & UpgradeSupport.GBasicGBGlobal_definst.GB.UserName & ";PWD=" & UpgradeSupport.GBasicGBGlobal_definst.GB.Password & ";"
				
				CR1.SubreportToChange = "MLink"
                CR1.Connect = "DSN=" & GDataGDGlobal_definst.GD.DSN & ";UID=" & UpgradeSupport.GBasicGBGlobal_definst.GB.UserName & ";PWD=" & UpgradeSupport.GBasicGBGlobal_definst.GB.Password & ";"
				
				CR1.SubreportToChange = ""
				CR1.Connect = "DSN=" & GGC.DSN & ";UID=" & UpgradeSupport.GBasicGBGlobal_definst.GB.UserName & ";PWD=" & UpgradeSupport.GBasicGBGlobal_definst.GB.Password & ";"
				
		End Select

        ' The company recordset is closed before output starts.
        If Not rdoRs Is Nothing Then rdoRs.Close()
        ' Setting Action after every property is set starts the report.
        CR1.Action = 1
		
	End Sub
	
	
	''' <summary>
	''' Rebuilds the FFamily view from the given SELECT by dropping it and creating it again.
	''' </summary>
	Private Sub MakeViewForCR(ByVal req As String)
		
		Dim rq As String
		
		' For Access the object is dropped with DROP TABLE; other drivers use DROP VIEW.
		If GGC.BaseType = GBasic.GDeclaration.EDBDriverType.EDDriverADOAccess Then
			rq = "DROP TABLE " & "FFamily"
		Else
			rq = "DROP VIEW " & "FFamily"
		End If
		
		GGC.ExecuteQuery(rq)
		
		rq = "CREATE VIEW " & "FFamily" & " AS (" & req & ")"
		' Access uses * as its LIKE wildcard, so when the statement contains LIKE every % is
		' replaced. For example, LIKE 'AB%' becomes LIKE 'AB*'.
		If GGC.BaseType = GBasic.GDeclaration.EDBDriverType.EDDriverADOAccess Then
			Dim sLike As String = rq.ToUpper
			If (sLike.IndexOf(" LIKE(") > 0) Or (sLike.IndexOf(" LIKE ") > 0) Then
				rq = rq.Replace("%", "*")
			End If
		End If
		GGC.ExecuteQuery(rq)
		
		
	End Sub
	
	
	''' <summary>
	''' Runs each time the form gets focus, including after the modal detail form closes.
	''' </summary>
	Private Sub frmFamilyList_Activated(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Activated

        ' Requested direct open: the default code is filled in and the search runs, which opens
        ' the family and clears the flag.
        If bShowMdiFamily Then
            mskFamilyCode.Text = DefaultValue
            RefreshFind()
        Else
            cmdOpen.Focus()

            UpdateContext()
        End If
		
	End Sub
	
	
	''' <summary>
	''' Default order is family code ascending.
	''' </summary>
	Private Sub Form_Initialize_Renamed()
		
		
		ColFamily = CFCODE
		descFamily = False
		
		
	End Sub
	
	
	''' <summary>
	''' Ctrl+A with no other modifier selects all rows and refreshes the buttons; with no visible
	''' rows it does nothing.
	''' </summary>
	Private Sub frmFamilyList_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
		If eventArgs.Modifiers = System.Windows.Forms.Keys.Control And eventArgs.KeyCode = System.Windows.Forms.Keys.A And TL.VisibleRows > 0 Then
			
			MyList.SelectAllRows()
			
			UpdateContext()
			
		End If
	End Sub
	
	
	
	''' <summary>
	''' The combo is loaded first. InitGrid must come before LoadMessage, which sets the captions
	''' through TL.
	''' </summary>
	Private Sub frmFamilyList_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor

        loadCombo()

        BackColorControl()

        InitGrid()

        LoadMessage()

        Me.Cursor = System.Windows.Forms.Cursors.Default
		
	End Sub
	
	
	''' <summary>
	''' Saves the row count and current bookmark under key 16 for RefreshList to restore; errors are
	''' ignored so closing always goes on.
	''' </summary>
	Private Sub frmFamilyList_Closing(ByVal eventSender As System.Object, ByVal eventArgs As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing

        On Error Resume Next

        GGlobal.GWGCI.SaveCurRows(16, MyList.RowCount, CStr(TL.Bookmark))

    End Sub
	
	
	''' <summary>
	''' Releases the combo's database connection and clears the status bar text.
	''' </summary>
	Private Sub frmFamilyList_Closed(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Closed

        On Error Resume Next

        GcboType.GConnectClose()

        GGlobal.GWGCI.DisplayStatusBar("")

        On Error GoTo 0
		
	End Sub
	
	
	''' <summary>
	''' Once a type has been chosen, focus goes to the List button so that Enter starts the search.
	''' </summary>
	Private Sub GcboType_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GcboType.Change
		
		If GcboType.defText <> "" Then
			cmdList.Focus()
		End If
		
	End Sub
	
	
	''' <summary>
	''' While a criterion field has focus, List is the default button, so Enter runs the search.
	''' </summary>
	Private Sub GcboType_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GcboType.Enter
        VB6.SetDefault(cmdList, True)
	End Sub
	
	
    Private Sub mskClientCode_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mskClientCode.Enter
        VB6.SetDefault(cmdList, True)
	End Sub
	
	
    ''' <summary>
    ''' Leaving a filled criterion field moves focus to List; the other criterion fields below
    ''' follow the same pattern.
    ''' </summary>
    Private Sub mskClientCode_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mskClientCode.Leave

        If mskClientCode.Text <> "" Then

            cmdList.Focus()

        End If

    End Sub
	
	
    Private Sub mskClientName_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mskClientName.Enter

        VB6.SetDefault(cmdList, True)

    End Sub
	
	
    Private Sub mskClientName_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mskClientName.Leave

        If mskClientName.Text <> "" Then

            cmdList.Focus()

        End If

    End Sub
	
	
	Private Sub mskFamilyCode_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mskFamilyCode.Enter

        VB6.SetDefault(cmdList, True)

    End Sub
	
	
    Private Sub mskFamilyCode_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mskFamilyCode.Leave

        If mskFamilyCode.Text <> "" Then

            cmdList.Focus()

        End If

    End Sub
	
	
	Private Sub mskLabel_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mskLabel.Enter

        VB6.SetDefault(cmdList, True)

    End Sub
	
	
    Private Sub mskLabel_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mskLabel.Leave

        If mskLabel.Text <> "" Then

            cmdList.Focus()

        End If

    End Sub
	
	
    Private Sub mskFRef_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mskFRef.Enter

        VB6.SetDefault(cmdList, True)

    End Sub
	
	
    Private Sub mskFRef_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mskFRef.Leave

        If mskFRef.Text <> "" Then

            cmdList.Focus()

        End If

    End Sub
	
	
    Private Sub mskCRef_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mskCRef.Enter

        VB6.SetDefault(cmdList, True)

    End Sub
	
	
    Private Sub mskCRef_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mskCRef.Leave

        If mskCRef.Text <> "" Then

            cmdList.Focus()

        End If

    End Sub
	
	
	''' <summary>
	''' A double click opens the row only when Open is allowed, so the same rights and selection
	''' rules apply.
	''' </summary>
	Private Sub TDBGrid1_DblClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TDBGrid1.DoubleClick

        If cmdOpen.Enabled Then
            cmdOpen_Click(cmdOpen, New System.EventArgs())
        End If

    End Sub
	
	
    ''' <summary>
    ''' A header click sorts by that column. Clicking the sorted column again reverses the
    ''' direction, and a new column starts ascending.
    ''' </summary>
    Private Sub TDBGrid1_HeadClick(ByVal eventSender As System.Object, ByVal eventArgs As C1.Win.C1TrueDBGrid.ColEventArgs) Handles TDBGrid1.HeadClick

        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor

        If eventArgs.ColIndex = ColFamily Then
            ' This assigns the result of the comparison descFamily = False, so it toggles: False
            ' becomes True and True becomes False.
            descFamily = descFamily = False
        Else
            descFamily = False
        End If

        ColFamily = eventArgs.ColIndex

        DisplayFamilies()

        Me.Cursor = System.Windows.Forms.Cursors.Default

    End Sub
	
	
	''' <summary>
	''' The selection size controls whether Open is enabled, so buttons are updated on each
	''' selection change.
	''' </summary>
	Private Sub TDBGrid1_SelChange(ByVal eventSender As System.Object, ByVal eventArgs As C1.Win.C1TrueDBGrid.CancelEventArgs) Handles TDBGrid1.SelChange
		
		UpdateContext()
		
	End Sub
	
	
	''' <summary>
	''' True when every criterion field except the surname is empty.
	''' </summary>
	Private Function EmptyAll() As Boolean
		
		EmptyAll = (mskFamilyCode.Text = "") And (mskLabel.Text = "") And (GcboType.BoundText = "") And (mskClientCode.Text = "") And (mskClientName.Text = "") And (mskCRef.Text = "") And (mskFRef.Text = "")
		
	End Function
	
	
	''' <summary>
	''' Builds the SELECT behind the FFamily view for the list report: head members joined to their
	''' family for the active company, limited by the on-screen criteria.
	''' </summary>
	Private Function MakeQueryCR() As String
		
		Dim Condition As New GBasic.GBBoolean
		
		Dim Critere As New GBasic.GBString
		
		Condition.Value = True
		
		
		MakeQueryCR = "SELECT Family.CompanyCode, Family.Code, Family.Label, Family.FamilyType_ListCode, " & "Family.FExternalRef, Family.Mailing,Family.CommercialMailing,Family.ThirdPartMailing," & "Member.CompanyCode as Member_CompanyCode, Member.FamilyChef, Member.FamilyLink_ListCode " & " FROM Family INNER JOIN Member ON Family.CompanyCode = Member.CompanyCode" & " AND Family.Code = Member.Family_Code"
		
		
		' Client is added to FROM only when a name or client reference filter needs it, with the
		' join condition added in the WHERE.
		If mskClientName.Text <> "" Or mskCRef.Text <> "" Then
			
			MakeQueryCR = MakeQueryCR & " , Client"
			
		End If
		
		MakeQueryCR = MakeQueryCR & " WHERE Family.companyCode" & GGC.CompanyCode.VBtoSQLEgal
		MakeQueryCR = MakeQueryCR & " AND Member.FamilyChef = " & Condition.VBtoSQL(GGC.BaseType)
		
		
        ' If both name and reference are filled, the Client join condition appears twice, which
        ' does not change the result.
        If mskClientName.Text <> "" Then

            MakeQueryCR = MakeQueryCR & " AND Client.Code = Member.Client_Code"
            Critere.Value = mskClientName.Text
            MakeQueryCR = MakeQueryCR & " AND " & GB.CreateSQLLimitation(True, "Client.name", Critere.TranslateLikeCriteria(False), False)

        End If

        If mskCRef.Text <> "" Then

            MakeQueryCR = MakeQueryCR & " AND Client.Code = Member.Client_Code"
            Critere.Value = mskCRef.Text
            MakeQueryCR = MakeQueryCR & " AND " & GB.CreateSQLLimitation(True, "Client.CExternalref", Critere.TranslateLikeCriteria(False), False)

        End If

        If mskClientCode.Text <> "" Then

            Critere.Value = mskClientCode.Text
            MakeQueryCR = MakeQueryCR & " AND " & GB.CreateSQLLimitation(True, "Member.Client_Code", Critere.TranslateLikeCriteria(False), False)

        End If

		
		If mskFamilyCode.Text <> "" Then
			
			Critere.Value = mskFamilyCode.Text
			MakeQueryCR = MakeQueryCR & " AND " & GB.CreateSQLLimitation(True, "Family.Code", Critere.TranslateLikeCriteria(False), False)
			
		End If
		
		If mskFRef.Text <> "" Then
			
			Critere.Value = mskFRef.Text
			MakeQueryCR = MakeQueryCR & " AND " & GB.CreateSQLLimitation(True, "Family.FExternalRef", Critere.TranslateLikeCriteria(False), False)
			
		End If
		
		If mskLabel.Text <> "" Then
			
			Critere.Value = mskLabel.Text
			MakeQueryCR = MakeQueryCR & " AND " & GB.CreateSQLLimitation(True, "Family.Label", Critere.TranslateLikeCriteria(False), False)
			
		End If


        Return MakeQueryCR

    End Function

    ''' <summary>
    ''' The buttons are updated on row moves only after a search has set criteria.
    ''' </summary>
    Private Sub TDBGrid1_RowColChange(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.RowColChangeEventArgs) Handles TDBGrid1.RowColChange
        If Not EmptyCriteria Then
            UpdateContext()
        End If

    End Sub
End Class
