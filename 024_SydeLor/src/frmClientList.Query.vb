Option Strict Off
Option Explicit On

Partial Friend Class frmClientList
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs the search: the limit chosen in GSelLimit, when it is found, replaces the criteria
    ''' fields; the query is the one of the call mode. A search with no criterion lists nothing.
    ''' </summary>
    Private Sub DisplayClients()
        ' Req holds the full query text returned by the builder matched to the call mode below;
        ' the builders call the select, from, where and criteria functions of this file.
        Dim Req As String

        ' myLimit is created on the first search only; until then TDBGrid1_HeadClick ignores
        ' header clicks, so this first call is also what turns column sorting on.
        If myLimit Is Nothing Then myLimit = New DallaBex.GLimit
        ' Both flags must be reset before the builder runs: FieldCriteria, SelectCriteria and
        ' SelectAdvancedCriteria clear EmptyCriteria, and fromClients and whereClients read
        ' AdvancedCriteria. A stale value would let the previous search's limit or blank state
        ' leak into this one.
        EmptyCriteria = True
        AdvancedCriteria = False
        ' With a blank GSelLimit.Code, AdvancedCriteria stays False and myLimit keeps whatever
        ' code it last had, but nothing reads that code.
        If GSelLimit.Code <> "" Then
            myLimit.Code.Value = GSelLimit.Code
            ' AdvancedCriteria is simply the result of Find, so a code that names no client-type
            ' limit of this company is ignored and the field criteria apply instead.
            AdvancedCriteria = myLimit.Find(GGC.CompanyCode, myLimit.Code, DallaBex.GDeclaration.ERefCriteriaType.ERCTClient)
        End If

        ' Each of the three miles operations (credit, debit, reset) uses the contract-owner
        ' builder; owner selection and family modes have their own; every other mode, including
        ' search and list, falls to MakeQueryClient.
        Select Case GGlobal.WindowMode
            Case DallaBex.GDeclaration.ECallMode.ECMMilesAccountOwnerSelection
                Req = MakeQueryMilesOwner()
            Case DallaBex.GDeclaration.ECallMode.ECMMilesCredit, DallaBex.GDeclaration.ECallMode.ECMMilesDebit, DallaBex.GDeclaration.ECallMode.ECMMilesReset
                Req = MakeQueryMilesContractOwner()
            Case DallaBex.GDeclaration.ECallMode.ECMFamily
                Req = MakeQueryMembers()
            Case Else
                Req = MakeQueryClient()
        End Select

        ' EmptyCriteria is read only after the builder has run, so whether the list is blanked
        ' depends on which criteria functions that builder called and what they found filled.
        If EmptyCriteria Then
            MyList.Req = ""
        Else
            ' MakeQueryUnicode is applied only to a non-blank query; a blank Req is stored as is.
            MyList.Req = GGC.MakeQueryUnicode(Req)
        End If
        ' The list is refreshed and the context updated in both branches, so a blank query still
        ' reloads the grid, emptying it.
        RefreshList()
        UpdateContext()
    End Sub

    ''' <summary>
    ''' The grid's columns (InitList): a client of a family shows its family's code and reference,
    ''' the others blanks.
    ''' </summary>
    Private Function selectClients(ByVal ClientQuery As EClientQuery) As String
        Dim Req As String

        ' The code is trimmed and aliased CCode; orderBy sorts by these aliases, not by the table
        ' columns.
        Req = "SELECT DISTINCT LTRIM(RTRIM(Client.Code)) AS CCode,Client.Name,Client.SurName,Client.PostCode,Client.Town,"
        ' MAX keeps the country subquery scalar when tmpInfoLabel holds several labels for the
        ' same code; VBtoSQLEgal supplies the comparison text after the column, as with
        ' CompanyCode in whereClients.
        Req = Req & "(SELECT MAX(I.Label) FROM tmpInfoLabel AS I WHERE I.Code=Client.Country_ListCode"
        Req = Req & " AND I.InfoList_Code" & GGC.CConfig.InfoListCountry.VBtoSQLEgal & ") AS Label,"
        Req = Req & "Client.ContractCustomer_Code,Client.ClientType,Client.CExternalRef,"
        ' Non-family variants emit '' for both family columns so that every variant returns the
        ' same column names and count, which lets variants be combined by a union and sorted by
        ' orderBy's aliases.
        If ClientQuery = EClientQuery.ECQFamily Then
            Req = Req & "Family.FExternalRef,LTRIM(RTRIM(Family.Code)) AS FCode"
        Else
            Req = Req & "'' AS FExternalRef,'' AS FCode"
        End If
        ' Only the SELECT part is returned; the caller appends fromClients, whereClients, the
        ' criteria and the sort.
        selectClients = Req
    End Function

    ''' <summary>
    ''' The tables: a family's, a miles owner's card (MB), and those that the card number or the
    ''' limit's criteria read (as reqReport adds them).
    ''' </summary>
    Private Function fromClients(ByVal ClientQuery As EClientQuery) As String
        Dim Req As String

        Req = " FROM Client"
        Select Case ClientQuery
            Case EClientQuery.ECQFamily
                Req = Req & ",Member,Family"
            Case EClientQuery.ECQMiles
                ' The miles owner's card is aliased MB so that the unaliased BadgeHisto added
                ' below for card criteria can appear in the same FROM without a name clash.
                Req = Req & ",BadgeHisto AS MB"
        End Select
        ' This test must match the one in whereClients: the table is added here and joined there.
        ' Without the join, each client row would be repeated for every BadgeHisto row. Example:
        ' typing a card number in GMaskNum adds ",BadgeHisto" here and the BadgeHisto join there.
        If GMaskNum.Text <> "" Or (AdvancedCriteria AndAlso myLimit.queryConcerningTheCard()) Then Req = Req & ",BadgeHisto"
        ' The sale and payment tables are joined in SelectAdvancedCriteria and MileHisto in
        ' whereClients, each under the same query test as here, so the two places must change
        ' together.
        If AdvancedCriteria Then
            If myLimit.queryConcerningTheSale() Then Req = Req & ",ClientSaleOperation"
            If myLimit.queryConcerningThePayment() Then Req = Req & ",ClientPaymentOperation"
            If myLimit.queryConcerningTheMileHisto() Then Req = Req & ",MileHisto"
        End If
        fromClients = Req
    End Function

    ''' <summary>
    ''' The company's clients with their joins. A client outside families (ECQUnion); the owner of
    ''' a miles account: a miles card of no other owner (ECQMiles), or no miles card yet
    ''' (ECQUnionMiles).
    ''' </summary>
    Private Function whereClients(ByVal ClientQuery As EClientQuery) As String
        Dim Req As String
        ' The miles card type is turned into its integer text and written straight into the SQL.
        Dim MilesCard As String = CStr(CInt(GData.GDeclaration.ECardType.CT_MILE))

        ' Every variant is restricted to the current company before any other condition.
        Req = " WHERE Client.CompanyCode" & GGC.CompanyCode.VBtoSQLEgal
        Select Case ClientQuery
            Case EClientQuery.ECQUnion
                ' A correlated NOT EXISTS keeps only clients with no Member row in the same
                ' company.
                Req = Req & " AND NOT EXISTS (SELECT M.Client_Code FROM Member AS M"
                Req = Req & " WHERE M.CompanyCode=Client.CompanyCode AND M.Client_Code=Client.Code)"
            Case EClientQuery.ECQMiles
                ' MB must be a miles card of this client whose MilesOwner_Code is NULL or blank,
                ' both forms counting as no other owner.
                Req = Req & " AND MB.CompanyCode=Client.CompanyCode AND MB.Client_Code=Client.Code"
                Req = Req & " AND MB.CardType=" & MilesCard
                Req = Req & " AND (MB.MilesOwner_Code IS NULL OR MB.MilesOwner_Code='')"
            Case EClientQuery.ECQUnionMiles
                ' Clients with any miles card in BadgeHisto are left out, whatever its owner.
                Req = Req & " AND NOT EXISTS (SELECT B.Client_Code FROM BadgeHisto AS B"
                Req = Req & " WHERE B.CompanyCode=Client.CompanyCode AND B.Client_Code=Client.Code"
                Req = Req & " AND B.CardType=" & MilesCard & ")"
        End Select
        ' Same test as in fromClients; this join condition is what links the added BadgeHisto
        ' table to the client.
        If GMaskNum.Text <> "" Or (AdvancedCriteria AndAlso myLimit.queryConcerningTheCard()) Then
            Req = Req & " AND BadgeHisto.CompanyCode=Client.CompanyCode AND BadgeHisto.Client_Code=Client.Code"
        End If
        ' MileHisto names its client column ClientCode, unlike the Client_Code of BadgeHisto and
        ' Member.
        If AdvancedCriteria AndAlso myLimit.queryConcerningTheMileHisto() Then
            Req = Req & " AND MileHisto.CompanyCode=Client.CompanyCode AND MileHisto.ClientCode=Client.Code"
        End If
        whereClients = Req
    End Function

    ''' <summary>
    ''' One " AND ..." per filled field ('*' and '?' are wildcards); every field blank lists every
    ''' client. Report: the criteria of reqReport's selection, which needs no match-all.
    ''' </summary>
    Private Function SelectCriteria(ByVal Report As Boolean) As String
        Dim Req As String
        Dim Value As New GBasic.GBString

        Req = ""
        ' When not printing and EmptyAll returns True, a match-all '*' on Client.Code is added and
        ' EmptyCriteria cleared, so DisplayClients keeps the query and every client is listed; a
        ' report skips this step and leaves EmptyCriteria unchanged here.
        If Not Report And EmptyAll() Then
            EmptyCriteria = False
            Value.Value = "*"
            Req = Req & " AND " & GB.CreateSQLLimitation(True, "Client.Code", Value.TranslateLikeCriteria(False), False)
        End If
        Req = Req & FieldCriteria(GMaskCode.Text, "Client.Code")
        Req = Req & FieldCriteria(GMaskName.Text, "Client.Name")
        Req = Req & FieldCriteria(GMaskSurname.Text, "Client.SurName")
        Req = Req & FieldCriteria(GMaskPostCode.Text, "Client.PostCode")
        Req = Req & FieldCriteria(GMaskTown.Text, "Client.Town")
        ' The combos are read through their trimmed BoundText, so a selection of only spaces
        ' counts as blank.
        Req = Req & FieldCriteria(Trim(GComboListcountry.BoundText), "Client.Country_ListCode")
        Req = Req & FieldCriteria(Trim(GComboCCCode.BoundText), "Client.ContractCustomer_Code")
        Req = Req & FieldCriteria(Trim(GComboCType.BoundText), "Client.ClientType")
        Req = Req & FieldCriteria(GMaskCRef.Text, "Client.CExternalRef")
        ' The card number filters BadgeHisto.NumBadge, which is only in the query because
        ' fromClients and whereClients test the same GMaskNum.Text.
        Req = Req & FieldCriteria(GMaskNum.Text, "BadgeHisto.NumBadge")
        If GMaskFRef.Text <> "" Then
            Value.Value = GMaskFRef.Text
            EmptyCriteria = False
            ' The family reference is matched through an IN subquery over Member and Family, so no
            ' family table has to be in the outer FROM; FM.CompanyCode is tied to the outer
            ' client's company and FF to FM's family.
            Req = Req & " AND Client.Code IN (SELECT FM.Client_Code FROM Member AS FM,Family AS FF"
            Req = Req & " WHERE FM.CompanyCode=Client.CompanyCode AND FF.CompanyCode=FM.CompanyCode AND FF.Code=FM.Family_Code"
            Req = Req & " AND " & GB.CreateSQLLimitation(True, "FF.FExternalRef", Value.TranslateLikeCriteria(False), False) & ")"
        End If
        SelectCriteria = Req
    End Function

    Private Function FieldCriteria(ByVal Text As String, ByVal Field As String) As String
        Dim Value As New GBasic.GBString

        ' A blank field returns an empty string and leaves EmptyCriteria untouched; any text
        ' clears it and becomes one " AND " condition on Field. For example, "DU*" typed in the
        ' name field adds one condition on Client.Name built by CreateSQLLimitation from the
        ' wildcard-translated text.
        FieldCriteria = ""
        If Text <> "" Then
            EmptyCriteria = False
            Value.Value = Text
            FieldCriteria = " AND " & GB.CreateSQLLimitation(True, Field, Value.TranslateLikeCriteria(False), False)
        End If
    End Function

    ''' <summary>
    ''' The criteria of the limit myLimit, on the tables fromClients adds for them (and reqReport);
    ''' the sale and payment tables are joined here.
    ''' </summary>
    Private Function SelectAdvancedCriteria(ByVal Report As Boolean) As String
        Dim Req As String

        ' A found limit counts as a criterion even when none of its clauses produce text, so the
        ' query is never blanked once a limit applies.
        EmptyCriteria = False
        ' All criteria of the limit are loaded before any MakeQuery call reads them.
        myLimit.GetAllCriteria()

        With myLimit
            Req = .MakeQueryLimit(DallaBex.GDeclaration.ERefCriteriaAdvanced.ERCAClientCode, "Client.Code")
            Req = Req & .MakeQueryLimit(DallaBex.GDeclaration.ERefCriteriaAdvanced.ERCAClientName, "Client.Name")
            Req = Req & .MakeQueryLimit(DallaBex.GDeclaration.ERefCriteriaAdvanced.ERCAClientSurname, "Client.SurName")
            Req = Req & .MakeQueryLimitNumeric(DallaBex.GDeclaration.ERefCriteriaAdvanced.ERCABirthDate, "Client.BirthDate", GGC.BaseType)
            Req = Req & .MakeQueryLimit(DallaBex.GDeclaration.ERefCriteriaAdvanced.ERCAPostalCode, "Client.PostCode")
            Req = Req & .MakeQueryLimitWithNull(DallaBex.GDeclaration.ERefCriteriaAdvanced.ERCACountry, "Client.Country_ListCode", True)
            Req = Req & .MakeQueryLimitWithNull(DallaBex.GDeclaration.ERefCriteriaAdvanced.ERCANationality, "Client.Nationality_ListCode", True)
            Req = Req & .MakeQueryLimit(DallaBex.GDeclaration.ERefCriteriaAdvanced.ERCAKind, "Client.Sex")
            Req = Req & .MakeQueryLimitWithNull(DallaBex.GDeclaration.ERefCriteriaAdvanced.ERCAClientType, "Client.ClientType", True)
            Req = Req & .MakeQueryLimitNumeric(DallaBex.GDeclaration.ERefCriteriaAdvanced.ERCAClientCreationDate, "Client.InsertDate", GGC.BaseType)
            Req = Req & .MakeQueryLimitBoolean(DallaBex.GDeclaration.ERefCriteriaAdvanced.ERCANPAI, "Client.NPAI")
            Req = Req & .MakeQueryLimitWithNull(DallaBex.GDeclaration.ERefCriteriaAdvanced.ERCAClientExternalRef, "Client.CExternalRef", False)
            Req = Req & .MakeQueryLimitWithNull(DallaBex.GDeclaration.ERefCriteriaAdvanced.ERCAContractCustomerCode, "Client.ContractCustomer_Code", True)
            Req = Req & .MakeQueryLimitBoolean(DallaBex.GDeclaration.ERefCriteriaAdvanced.ERCAMailingAutorized, "Client.Mailing")
            Req = Req & .MakeQueryLimitBoolean(DallaBex.GDeclaration.ERefCriteriaAdvanced.ERCACommercialMailingAutorized, "Client.CommercialMailing")
            Req = Req & .MakeQueryLimitBoolean(DallaBex.GDeclaration.ERefCriteriaAdvanced.ERCAThirdPartMailingAutorized, "Client.ThirdPartMailing")
            Req = Req & .MakeQueryLimitWithNull(DallaBex.GDeclaration.ERefCriteriaAdvanced.ERCAEMail, "Client.Mail", False)
            ' Family
            Req = Req & .MakeQueryLimitWithNull(DallaBex.GDeclaration.ERefCriteriaAdvanced.ERCAFamilyExternalRef, "Family.FExternalRef", False)
            Req = Req & .MakeQueryLimitBoolean(DallaBex.GDeclaration.ERefCriteriaAdvanced.ERCAFamilyChef, "Member.FamilyChef")
            Req = Req & .MakeQueryLimitCount(DallaBex.GDeclaration.ERefCriteriaAdvanced.ERCANumberOfMember, "Member", "Member.Family_Code")
            ' Card
            Req = Req & .MakeQueryLimit(DallaBex.GDeclaration.ERefCriteriaAdvanced.ERCANumCard, "BadgeHisto.NumBadge")
            Req = Req & .MakeQueryLimitNumeric(DallaBex.GDeclaration.ERefCriteriaAdvanced.ERCAClientCardType, "BadgeHisto.CardType", GGC.BaseType)
            Req = Req & .MakeQueryLimitBoolean(DallaBex.GDeclaration.ERefCriteriaAdvanced.ERCABadgeHistoValid, "BadgeHisto.Valid")
            Req = Req & .MakeQueryLimitNumeric(DallaBex.GDeclaration.ERefCriteriaAdvanced.ERCAEndValidityCard, "BadgeHisto.EndValidityDate", GGC.BaseType)
            Req = Req & .MakeQueryLimitNumeric(DallaBex.GDeclaration.ERefCriteriaAdvanced.ERCACardCreationDate, "BadgeHisto.CreationDate", GGC.BaseType)
            ' Sales and payments
            If .queryConcerningTheSale() Then
                ' The sale and payment joins are written here under the same tests that made
                ' fromClients add their tables.
                Req = Req & " AND ClientSaleOperation.ClientCompanyCode=Client.CompanyCode AND ClientSaleOperation.ClientCode=Client.Code"
            End If
            If .queryConcerningThePayment() Then
                Req = Req & " AND ClientPaymentOperation.ClientCompanyCode=Client.CompanyCode AND ClientPaymentOperation.ClientCode=Client.Code"
            End If
            Req = Req & .MakeQueryLimitNumeric(DallaBex.GDeclaration.ERefCriteriaAdvanced.ERCASaleDate, "ClientSaleOperation.OperationDate", GGC.BaseType)
            Req = Req & .MakeQueryLimitNumeric(DallaBex.GDeclaration.ERefCriteriaAdvanced.ERCAAccountDate, "ClientSaleOperation.AccountingDate", GGC.BaseType)
            Req = Req & .MakeQueryLimitWithNull(DallaBex.GDeclaration.ERefCriteriaAdvanced.ERCAPriceGroup, "ClientSaleOperation.PriceGroupCode", True)
            Req = Req & .MakeQueryTicketLimit("ClientSaleOperation")
            Req = Req & .MakeQueryLimitSum(DallaBex.GDeclaration.ERefCriteriaAdvanced.ERCASummonSales, "ClientSaleOperation", "ClientSaleOperation.ClientCode")
            Req = Req & .MakeQueryLimitSum(DallaBex.GDeclaration.ERefCriteriaAdvanced.ERCASummonBoughtTime, "ClientSaleOperation", "ClientSaleOperation.ClientCode")
            Req = Req & .MakeQueryLimitWithNull(DallaBex.GDeclaration.ERefCriteriaAdvanced.ERCAPaymentType, "ClientPaymentOperation.PaymentTypeCode", True)
            Req = Req & .MakeQueryLimitSum(DallaBex.GDeclaration.ERefCriteriaAdvanced.ERCASummonPayments, "ClientPaymentOperation", "ClientPaymentOperation.ClientCode")
            ' Miles
            Req = Req & .MakeQueryLimitMax(DallaBex.GDeclaration.ERefCriteriaAdvanced.ERCAELastMilesDate, GGC.BaseType, "MileHisto", "MileHisto.ClientCode", "OperationDate")
            Req = Req & .MakeQueryLimitSum(DallaBex.GDeclaration.ERefCriteriaAdvanced.ERCAEMilesAmount, "MileHisto", "MileHisto.ClientCode")
        End With
        SelectAdvancedCriteria = Req
    End Function

    Private Function groupBy(ByVal ClientQuery As EClientQuery) As String
        ' The GROUP BY does not depend on ClientQuery; Country_ListCode is listed because the
        ' label subquery reads it, and CompanyCode is listed as well.
        groupBy = " GROUP BY Client.Code,Client.Name,Client.SurName,Client.PostCode,Client.Town,Client.Country_ListCode," & _
                  "Client.ContractCustomer_Code,Client.ClientType,Client.CExternalRef,Client.CompanyCode"
    End Function

    ''' <summary>
    ''' The sort of column ColOrder (the C* codes), which the printed list follows (RColOrder). A
    ''' union sorts by the names of its columns.
    ''' </summary>
    Private Function orderBy(ByVal ClientQuery As EClientQuery) As String
        Dim Column As String

        ' Example: ColOrder = CTOWN with DescOrder True gives " ORDER BY Town DESC" and RColOrder
        ' ERCOTown; an unknown column sorts by Name with ERCOOther, and CFCODE also reports
        ' ERCOOther.
        Select Case ColOrder
            Case CCODE
                Column = "CCode" : RColOrder = DallaBex.GDeclaration.EReportColOrder.ERCOCode
            Case CNAME
                Column = "Name" : RColOrder = DallaBex.GDeclaration.EReportColOrder.ERCOName
            Case CSURNAME
                Column = "SurName" : RColOrder = DallaBex.GDeclaration.EReportColOrder.ERCOSurname
            Case CPOSTCODE
                Column = "PostCode" : RColOrder = DallaBex.GDeclaration.EReportColOrder.ERCOPostCode
            Case CTOWN
                Column = "Town" : RColOrder = DallaBex.GDeclaration.EReportColOrder.ERCOTown
            Case CCOUNTRY
                Column = "Label" : RColOrder = DallaBex.GDeclaration.EReportColOrder.ERCOCountry
            Case CCUST
                Column = "ContractCustomer_Code" : RColOrder = DallaBex.GDeclaration.EReportColOrder.ERCOCust
            Case CCTYPE
                Column = "ClientType" : RColOrder = DallaBex.GDeclaration.EReportColOrder.ERCOType
            Case CCREF
                Column = "CExternalRef" : RColOrder = DallaBex.GDeclaration.EReportColOrder.ERCOCRef
            Case CFREF
                Column = "FExternalRef" : RColOrder = DallaBex.GDeclaration.EReportColOrder.ERCOFRef
            Case CFCODE
                Column = "FCode" : RColOrder = DallaBex.GDeclaration.EReportColOrder.ERCOOther
            Case Else
                Column = "Name" : RColOrder = DallaBex.GDeclaration.EReportColOrder.ERCOOther
        End Select
        orderBy = " ORDER BY " & Column & IIf(DescOrder, " DESC", " ASC")
    End Function

    ''' <summary>
    ''' Turns the open, badge, new, delete and print buttons on or off; the one-click action needs
    ''' a row.
    ''' </summary>
    Private Sub EnabledButton(ByVal Enabled As Boolean)
        cmdOpen.Enabled = Enabled
        cmdOpenBadge.Enabled = Enabled
        cmdNew.Enabled = Enabled
        cmdDelete.Enabled = Enabled
        cmdPrint.Enabled = Enabled
        ' The one-click button ignores the Enabled argument and depends only on whether the grid
        ' shows at least one row.
        cmdOneClick.Enabled = TL.VisibleRows > 0
    End Sub

End Class
