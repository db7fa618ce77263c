' Builds the SQL text behind the client list by joining select, from and where fragments from
' helper functions, then adding either the advanced or the simple criteria fragment and an
' ordering clause. Each builder tells the helpers which clause variant to produce by passing an
' EClientQuery value, and reads the AdvancedCriteria flag to choose the criteria fragment. The
' client query builds a family-linked branch and can add a second branch in a UNION, the
' miles-owner query is always a two-branch UNION, and the contract-owner and members queries use a
' single branch. The enums hold the numeric codes for report fields, query variants and caption
' messages.
Imports DallaBex.GDallaBex
Imports GUI.GDeclaration
Imports GSDControl.GSDControl


Partial Friend Class frmClientList
	Inherits System.Windows.Forms.Form
	
	''' <summary>
	''' The family branch is always built. If the family reference mask is empty and the criteria do
	''' not concern the family, the result is "(" + family branch + ") UNION (" + union branch + ")"
	''' followed by orderBy(ECQUnion). Otherwise it is the bare family branch followed by
	''' orderBy(ECQNone).
	''' </summary>
	Private Function MakeQueryClient() As String
        Dim SQLString As String
		
        SQLString = ""
        Dim ClientQuery As EClientQuery = EClientQuery.ECQNone

        ' Refreshes myLimit so that queryConcerningTheFamily is current. The check below and the
        ' one after the criteria must agree, or the opening parenthesis is left unclosed.
        myLimit.GetAllCriteria()
        If GMaskFRef.Text = "" And Not myLimit.queryConcerningTheFamily Then
            SQLString = "("
        End If

        SQLString = SQLString & selectClients(EClientQuery.ECQFamily)
        SQLString = SQLString & fromClients(EClientQuery.ECQFamily)
        SQLString = SQLString & whereClients(EClientQuery.ECQFamily)
        ' These joins link Family, Member and Client on company code and keys. They start with
        ' AND, so they extend the condition returned by whereClients(ECQFamily).
        SQLString = SQLString & " AND Family.CompanyCode=Member.CompanyCode"
        SQLString = SQLString & " AND Family.Code=Member.Family_Code"
        SQLString = SQLString & " AND Member.CompanyCode=Client.CompanyCode"
        SQLString = SQLString & " AND Member.Client_Code=Client.Code"

        If AdvancedCriteria Then
            SQLString = SQLString & SelectAdvancedCriteria(False)
        Else
            SQLString = SQLString & SelectCriteria(False)
        End If

        ' Same test as above, so the ") UNION " closes the parenthesis opened before the family
        ' branch.
        If GMaskFRef.Text = "" And Not myLimit.queryConcerningTheFamily Then
            SQLString = SQLString & ") UNION "
            SQLString = SQLString & "(" & selectClients(EClientQuery.ECQUnion)
            SQLString = SQLString & fromClients(EClientQuery.ECQUnion)
            SQLString = SQLString & whereClients(EClientQuery.ECQUnion)

            If AdvancedCriteria Then
                SQLString = SQLString & SelectAdvancedCriteria(False)
            Else
                SQLString = SQLString & SelectCriteria(False)
            End If
            SQLString = SQLString & ")"
            ' Sends the union variant to orderBy. When no union is built, ClientQuery stays
            ' ECQNone.
            ClientQuery = EClientQuery.ECQUnion
        End If

        SQLString = SQLString & orderBy(ClientQuery)
        MakeQueryClient = SQLString

    End Function
    ''' <summary>
    ''' Always returns two parenthesised branches joined by UNION: one from the ECQMiles tables and
    ''' one from the ECQUnionMiles tables. Both use the ECQNone column list and the same criteria
    ''' fragment. The ordering is added after the closing parenthesis, so it applies to the combined
    ''' result.
    ''' </summary>
    Private Function MakeQueryMilesOwner() As String
        Dim SQLString As String

        SQLString = "("
        SQLString = SQLString & selectClients(EClientQuery.ECQNone)
        SQLString = SQLString & fromClients(EClientQuery.ECQMiles)
        SQLString = SQLString & whereClients(EClientQuery.ECQMiles)

        If AdvancedCriteria Then
            SQLString = SQLString & SelectAdvancedCriteria(False)
        Else
            SQLString = SQLString & SelectCriteria(False)
        End If

        SQLString = SQLString & ") UNION ("
        SQLString = SQLString & selectClients(EClientQuery.ECQNone)
        SQLString = SQLString & fromClients(EClientQuery.ECQUnionMiles)
        SQLString = SQLString & whereClients(EClientQuery.ECQUnionMiles)

        If AdvancedCriteria Then
            SQLString = SQLString & SelectAdvancedCriteria(False)
        Else
            SQLString = SQLString & SelectCriteria(False)
        End If

        SQLString = SQLString & ") " & orderBy(EClientQuery.ECQNone)
        MakeQueryMilesOwner = SQLString

    End Function
    ''' <summary>
    ''' The single-branch form of the miles query. It uses only the ECQMiles from and where
    ''' variants, with no parentheses or UNION.
    ''' </summary>
    Private Function MakeQueryMilesContractOwner() As String
        Dim SQLString As String

        SQLString = selectClients(EClientQuery.ECQNone)
        SQLString = SQLString & fromClients(EClientQuery.ECQMiles)
        SQLString = SQLString & whereClients(EClientQuery.ECQMiles)

        If AdvancedCriteria Then
            SQLString = SQLString & SelectAdvancedCriteria(False)
        Else
            SQLString = SQLString & SelectCriteria(False)
        End If

        SQLString = SQLString & orderBy(EClientQuery.ECQNone)
        MakeQueryMilesContractOwner = SQLString

    End Function
	''' <summary>
	''' This is the only builder that adds a grouping clause. The grouping goes before the ordering
	''' because SQL requires GROUP BY to come ahead of ORDER BY.
	''' </summary>
	Private Function MakeQueryMembers() As String
        Dim SQLString As String

        SQLString = selectClients(EClientQuery.ECQNone)
        SQLString = SQLString & fromClients(EClientQuery.ECQNone)
        SQLString = SQLString & whereClients(EClientQuery.ECQNone)

        If AdvancedCriteria Then
            SQLString = SQLString & SelectAdvancedCriteria(False)
        Else
            SQLString = SQLString & SelectCriteria(False)
        End If

        SQLString = SQLString & groupBy(EClientQuery.ECQNone)
        SQLString = SQLString & orderBy(EClientQuery.ECQNone)

        MakeQueryMembers = SQLString

    End Function
	
	''' <summary>
	''' Enables or disables every criteria label together. The flag is only read, never changed.
	''' </summary>
	Private Sub AllBlockCriteria(ByRef CEnabled As Boolean)
            lblCode.Enabled = CEnabled
            lblName.Enabled = CEnabled
            lblSurname.Enabled = CEnabled
            lblPostCode.Enabled = CEnabled
            lblTown.Enabled = CEnabled
            lblCountry.Enabled = CEnabled
            lblCCCode.Enabled = CEnabled
            lblCType.Enabled = CEnabled
            lblCRef.Enabled = CEnabled
            lblFRef.Enabled = CEnabled
            lblNumCard.Enabled = CEnabled
    End Sub

    ''' <summary>
    ''' Numeric codes for client report fields. The values skip some numbers, so each name keeps its
    ''' explicit value.
    ''' </summary>
    Private Enum EClient As Integer
        ERTitle = 0
        EREdit = 1
        ERCopyRight = 2
        EPGRTIdentity = 3
        EPGRBirthDate = 4
        EPGRNationality = 5
        EPGRTAddress = 6
        EPGRAddress = 7
        EPGRPostcode = 8
        EPGRTown = 9
        EPGRCountry = 10
        EPGREMail = 11
        EPGRFaxNumber = 12
        EPGRPhoneNumber = 14
        EPGRIdentityType = 15
        EPGRIdentityNum = 16
        EPGRTContractCustomer = 20
        EFDClientType = 21
        EPGRNo = 23
        EPGRComment = 25
        EPGRExternalRef = 26
        EPGRCExternalRef = 27
        EPGRMobilNumber = 28
        EPGRMailingOK = 29
        EPGRMailingNotOK = 30
        EPGRmessNPAI = 31
        EPGRFExternalRef = 32
        EPGRCard = 33
        EPGRCCard = 34
        EPGROneCardAllowed = 35
        EPGRSeveralCardsAllowed = 36
        EPGRMiles = 37
        EPGRCMiles = 38
    End Enum

    ''' <summary>
    ''' Numeric codes for the fields of the client list report, numbered consecutively from 0 to 19.
    ''' </summary>
    Private Enum EClientList As Integer
        ERLTitle = 0
        ERLEdit = 1
        ERLCopyRight = 2
        ERLCode = 3
        ERLName = 4
        ERLSurName = 5
        ERLContractCustomer = 6
        ERLAdress = 7
        ERLTitleDet = 8
        EFRHPostCode = 9
        EFRHTown = 10
        EFRHCountry = 11
        EFRHClientType = 12
        EFRHNumBadge = 13
        EFRHCExternalRef = 14
        EFRHFExternalRef = 15
        ERLmessNPAI = 16
        ERLTitleMiles = 17
        EFRHMilesAmount = 18
        EFRFTotal = 19
    End Enum

    ''' <summary>
    ''' Chooses which variant the select, from, where, groupBy and orderBy helpers produce for each
    ''' query branch.
    ''' </summary>
    Private Enum EClientQuery As Integer
        ECQNone = 0
        ECQUnion = 1
        ECQFamily = 2
        ECQMiles = 3
        ECQUnionMiles = 4
    End Enum

    ''' <summary>
    ''' Message codes for captions, titles and prompts. Code 27 is not used, so the values after it
    ''' are not consecutive.
    ''' </summary>
    Private Enum ELabel As Integer
        ETitle = 0
        ElblCode = 1
        ElblName = 2
        ElblSurname = 3
        ElblPostCode = 4
        ElblTown = 5
        ElblCountry = 6
        EColCode = 7
        EColName = 8
        EColSurName = 9
        EColPostCode = 10
        EColTown = 11
        EColCountry = 12
        EcmdSearch = 13
        EcmdOpen = 14
        EcmdNew = 15
        EcmdDelete = 16
        ECmdPrint = 17
        EcmdClose = 18
        EframSelect = 19
        EColCCust = 20
        EColCType = 21
        ElblCType = 22
        ElblCCCode = 23
        EcmdClean = 24
        EcmdOpenBadge = 25
        ELocalDBTitle = 26
        EcmdChoice = 28
        EcmdChoiceBadge = 29
        EStatus = 30
        ElblCRef = 31
        ElblFRef = 32
        EColCRef = 33
        EColFRef = 34
        EColFCode = 35
        EDelMess = 36
        EDelTitle = 37
        EcmdMailingTag = 38
        EMailingMess = 39
        EMailingTitle = 40
        ESelectAtLeastOneCustomer = 41
        ENoMailingTitle = 42
        ElblNumCard = 43
        ElblAdvanced = 44
        EcmdOrderArchive = 45
        EcmdFollowup = 46
        EcmdMilesCredit = 47
        EMilesCreditTitle = 48
        EMilesCreditTitleError = 49
        EMilesCreditSuccessText = 50
        EcmdMilesDebit = 51
        EMilesDebitTitle = 52
        EMilesDebitTitleError = 53
        EMilesDebitSuccessText = 54
        EcmdMilesReset = 55
        EMilesResetTitle = 56
        EMilesResetTitleError = 57
        EMilesResetSuccessText = 58
        EMilesResetConfirmation = 59
    End Enum

End Class
