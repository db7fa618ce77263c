' Edit fills and runs one of four report layouts chosen by the Report code ("0" to "3"). It writes
' numbered formula slots on CR1 with labels from MMessage.FindMessage and with values from SQL
' lookups. Before branching it reads the current company's name and takes the client code from
' column 0 of the selected list item itm. Branches "0", "1" and "3" build a view with
' MakeViewForCR and then connect each named subreport. Branch "2" builds a single-client sheet
' from several lookups that share one recordset, rdoTmp, which is closed before each reuse.
' CR1.Action = 1 is set only after every branch has finished its settings.
Partial Friend Class frmClientList
    Inherits System.Windows.Forms.Form


    Private Sub Edit(ByRef Report As String, ByRef itm As Object)

        ' Starting at Nothing lets the Nothing checks before each reuse and at the end skip the
        ' close when no query has filled the variable; every query in the method reuses it.
        Dim rdoTmp As GBasic.GMDBResultSet = Nothing
        Dim Company As String
        Dim Code As GBasic.GBString
        Dim myCClient As DallaBex.GClient
        Dim PictPath As String
        Dim myFam As DallaBex.GFamily
        Dim sSql As String
        Dim FrameInfo As String

        ' myCClient and myFam are created for every report, but only branch "2" fills them,
        ' through GGC.FindClient and GGC.FindFamilyFromClient.
        myCClient = New DallaBex.GClient
        Dim myFile As New GBasic.GBasicFile
        myFam = New DallaBex.GFamily

        sSql = "SELECT Name"
        sSql = sSql & " FROM Company"
        ' The SQL text ends with the column name and no operator, so VBtoSQLEgal of the company
        ' code must supply both the comparison and the value; every WHERE clause below follows the
        ' same pattern.
        sSql = sSql & " WHERE Code" & GGC.CompanyCode.VBtoSQLEgal

        GD.ExecuteQueryWithResultNoNbr(sSql, rdoTmp)
        ' The company name feeds the company header of branches "0", "1" and "2". A company name N
        ' with code C gives 'N (C)' there.
        Company = rdoTmp.rdoColumns("name").Value
        Code = New GBasic.GBString
        ' The trimmed text of column 0 is used only by branch "2": for FindClient, the photo file
        ' name, the selection formula and the PClientCode parameter.
        Code.Value = Trim(TL.Columns(0).CellText(itm))

        ' Slot 0 is the one formula every report gets: a label message, the current date and time,
        ' and the active season label, joined into one quoted string. Slots from 1 up are assigned
        ' per branch, so one index holds different formula names in different reports.
        CR1.FFormulas(0) = "FRHNow='" & GB.VBtoCR(MMessage.FindMessage(21, 1)) & " " & Now & " - " & GB.VBtoCR(GB.ActiveSeasonLabel) & "'"

        ' Any Report value other than "0" to "3" matches no case, so only slot 0 is set before the
        ' final close and Action.
        Select Case Report
            Case "0" 'rapport2
                CR1.WindowTitle = MMessage.FindMessage(21, 0)
                CR1.ReportTitle = CR1.WindowTitle

                ' The parameter string is three parts separated by semicolons: the parameter name,
                ' the configured country info-list code, and TRUE.
                CR1.ParameterFields(0) = "PCountry;" & GGC.CConfig.InfoListCountry.Value & ";TRUE"
                CR1.FFormulas(1) = "FPFCopyRight='" & GB.VBtoCR(MMessage.FindMessage(21, 2)) & "'"
                CR1.FFormulas(2) = "FRHCode='" & GB.VBtoCR(MMessage.FindMessage(21, 3)) & "'"
                CR1.FFormulas(3) = "FRHName='" & GB.VBtoCR(MMessage.FindMessage(21, 4)) & "'"
                CR1.FFormulas(4) = "FRHSurName='" & GB.VBtoCR(MMessage.FindMessage(21, 5)) & "'"
                CR1.FFormulas(5) = "FRHContractCustomer='" & GB.VBtoCR(MMessage.FindMessage(21, 6)) & "'"
                CR1.FFormulas(6) = "FRHPostCode='" & GB.VBtoCR(MMessage.FindMessage(21, 9)) & "'"
                CR1.FFormulas(7) = "FRHTown='" & GB.VBtoCR(MMessage.FindMessage(21, 10)) & "'"
                CR1.FFormulas(8) = "FRHCountry='" & GB.VBtoCR(MMessage.FindMessage(21, 11)) & "'"
                CR1.FFormulas(9) = "FRHClientType='" & GB.VBtoCR(MMessage.FindMessage(21, 12)) & "'"
                CR1.FFormulas(10) = "FRHCompany='" & GB.VBtoCR(Company) & " (" & GGC.CompanyCode.Value & ")'"
                CR1.FFormulas(11) = "FRHNumBadge='" & GB.VBtoCR(MMessage.FindMessage(21, 13)) & "'"
                ' RColOrder is inserted as it stands, without GB.VBtoCR. Branches "0", "1" and "3"
                ' all pass it.
                CR1.FFormulas(12) = "FRColOrder='" & RColOrder & "'"
                CR1.FFormulas(13) = "FRHExternalRef1='" & GB.VBtoCR(MMessage.FindMessage(21, 14)) & "'"
                CR1.FFormulas(14) = "FRHExternalRef2='" & GB.VBtoCR(MMessage.FindMessage(21, 15)) & "'"

                ' In this branch the view is built before any subreport is connected. Branch "1"
                ' builds it after connecting its Country subreport.
                MakeViewForCR(reqReport)

                ' définition des clés pour le sous-rapport lié au code client dans le rapport                
                CR1.SubreportToChange = "Numbadge"
                ' Each SubreportToChange assignment chooses the target of the next Connect, so
                ' each pair must stay together and in this order. Numbadge connects through
                ' GGC.DSN, while Customer, Country and Type connect through GD.DSN.
                CR1.Connect = "DSN=" & GGC.DSN & ";UID=" & GB.UserName & ";PWD=" & GB.Password & ";"

                ' définitions des clés pour les sous-rapports
                CR1.SubreportToChange = "Customer"
                CR1.Connect = "DSN=" & GD.DSN & ";UID=" & GB.UserName & ";PWD=" & GB.Password & ";"

                CR1.SubreportToChange = "Country"
                CR1.Connect = "DSN=" & GD.DSN & ";UID=" & GB.UserName & ";PWD=" & GB.Password & ";"

                CR1.SubreportToChange = "Type"
                CR1.Connect = "DSN=" & GD.DSN & ";UID=" & GB.UserName & ";PWD=" & GB.Password & ";"

                CR1.SubreportToChange = "" ' on récupère les valeurs au niveau du rapport principal
                CR1.Connect = "DSN=" & GGC.DSN & ";UID=" & GB.UserName & ";PWD=" & GB.Password & ";"

            Case "1" 'rapport1
                CR1.WindowTitle = MMessage.FindMessage(21, 8)
                CR1.ReportTitle = CR1.WindowTitle

                CR1.ParameterFields(0) = "PCountry;" & GGC.CConfig.InfoListCountry.Value & ";TRUE"
                CR1.FFormulas(1) = "FPFCopyRight='" & GB.VBtoCR(MMessage.FindMessage(21, 2)) & "'"
                CR1.FFormulas(2) = "FRHCode='" & GB.VBtoCR(MMessage.FindMessage(21, 3)) & "'"
                CR1.FFormulas(3) = "FRHName='" & GB.VBtoCR(MMessage.FindMessage(21, 4)) & "'"
                CR1.FFormulas(4) = "FRHSurName='" & GB.VBtoCR(MMessage.FindMessage(21, 5)) & "'"
                ' pas d'adresse du client dans le rapport de flotteurs
                CR1.FFormulas(5) = "FRHAdress=''"

                ' Company and column order sit in slots 6 and 7 here, against 10 and 12 in branch
                ' "0". Each branch keeps its own slot numbering.
                CR1.FFormulas(6) = "FRHCompany='" & GB.VBtoCR(Company) & " (" & GGC.CompanyCode.Value & ")'"
                CR1.FFormulas(7) = "FRColOrder='" & RColOrder & "'"
                CR1.FFormulas(8) = "FmessNPAI='" & GB.VBtoCR(MMessage.FindMessage(21, 16)) & "'"

                ' définitions des clés pour le sous-rapport
                CR1.SubreportToChange = "Country"
                CR1.Connect = "DSN=" & GGC.DSN & ";UID=" & GB.UserName & ";PWD=" & GB.Password & ";"

                MakeViewForCR(reqReport)

                CR1.SubreportToChange = "" ' on récupère les valeurs au niveau du rapport principal
                CR1.Connect = "DSN=" & GGC.DSN & ";UID=" & GB.UserName & ";PWD=" & GB.Password & ";"

            Case "2" 'rapport principal
                ' The return value of FindClient is not checked. The lookups below read
                ' myCClient's fields as they stand after the call.
                GGC.FindClient(GGC.CompanyCode, Code, myCClient)
                ' Existing pictures are cleared before the check. A picture is added only when the
                ' file PathPhoto\<code>.jpg is accessible; for example, client code 1234 looks for
                ' "\1234.jpg" under PathPhoto.
                GGC.DeleteAllPicture(True)
                PictPath = GGC.PathPhoto & "\" & Code.Value & ".jpg"
                If GB.FileIsAccessible(PictPath, False) Then
                    myCClient.AddNewPicture()
                End If

                CR1.WindowTitle = MMessage.FindMessage(22, 0)
                CR1.ReportTitle = CR1.WindowTitle

                Dim myCompany As GData.GCompany

                myCompany = New GData.GCompany

                If Not GD.FindCompany(GGC.CompanyCode, myCompany) Then
                    myCompany = Nothing
                End If

                ' The selection formula and the PClientCode parameter both carry the same client
                ' code, so the main report is limited to that one client.
                CR1.SelectionFormula = "{Client.Code}='" & Code.Value & "'"

                CR1.ParameterFields(0) = "PClientCode;" & Code.Value & ";True"
                ' PMilesAllowed is 1 only when the company was found, it allows
                ' "SEPLoyaltyMilesCard", and the client has at least one mile card owner or mile
                ' history entry. Every other path gives 0.
                If Not myCompany Is Nothing AndAlso myCompany.Allow("SEPLoyaltyMilesCard") Then
                    If Not myCClient Is Nothing AndAlso (myCClient.ExistAtLeastOneMileCardOwner OrElse myCClient.ExistAtLeastOneMileHisto) Then
                        CR1.ParameterFields(1) = "PMilesAllowed;1;True"
                    Else
                        CR1.ParameterFields(1) = "PMilesAllowed;0;True"
                    End If
                Else
                    CR1.ParameterFields(1) = "PMilesAllowed;0;True"
                End If


                CR1.FFormulas(1) = "FDTIdentity='" & GB.VBtoCR(MMessage.FindMessage(22, 3)) & "'"
                CR1.FFormulas(2) = "FDDateNaiss='" & GB.VBtoCR(MMessage.FindMessage(22, 4)) & "'"
                CR1.FFormulas(3) = "FDNationality='" & GB.VBtoCR(MMessage.FindMessage(22, 5)) & "'"
                CR1.FFormulas(4) = "FDIdentityType='" & GB.VBtoCR(MMessage.FindMessage(22, 15)) & "'"
                CR1.FFormulas(5) = "FDIdentityNum='" & GB.VBtoCR(MMessage.FindMessage(22, 16)) & "'"
                CR1.FFormulas(6) = "FDTAddress='" & GB.VBtoCR(MMessage.FindMessage(22, 6)) & "'"
                CR1.FFormulas(7) = "FDAddress='" & GB.VBtoCR(MMessage.FindMessage(22, 7)) & "'"
                CR1.FFormulas(8) = "FDPostCode='" & GB.VBtoCR(MMessage.FindMessage(22, 8)) & "'"
                CR1.FFormulas(9) = "FDTown='" & GB.VBtoCR(MMessage.FindMessage(22, 9)) & "'"
                CR1.FFormulas(10) = "FDCountry='" & GB.VBtoCR(MMessage.FindMessage(22, 10)) & "'"
                CR1.FFormulas(11) = "FDPhoneNumber='" & GB.VBtoCR(MMessage.FindMessage(22, 14)) & "'"
                CR1.FFormulas(12) = "FDMobilNumber='" & GB.VBtoCR(MMessage.FindMessage(22, 28)) & "'"
                CR1.FFormulas(13) = "FDFaxNumber='" & GB.VBtoCR(MMessage.FindMessage(22, 12)) & "'"
                CR1.FFormulas(14) = "FDEMail='" & GB.VBtoCR(MMessage.FindMessage(22, 11)) & "'"
                CR1.FFormulas(15) = "FHRCompany='" & GB.VBtoCR(Company) & " (" & GGC.CompanyCode.Value & ")'"
                CR1.FFormulas(16) = "FDClientType='" & GB.VBtoCR(MMessage.FindMessage(22, 21)) & "'"
                CR1.FFormulas(17) = "FDContractCustomerCode='" & GB.VBtoCR(MMessage.FindMessage(22, 20)) & "'"
                CR1.FFormulas(18) = "FDComment='" & GB.VBtoCR(MMessage.FindMessage(22, 25)) & "'"
                ' The client heading reads "Name SurName (Code)". The two names pass through
                ' GB.VBtoCR and the code is inserted as it stands.
                CR1.FFormulas(19) = "FClient='" & GB.VBtoCR(myCClient.Name.Value) & " " & GB.VBtoCR(myCClient.SurName.Value) & " (" & myCClient.Code.Value & ")'"

                If Not rdoTmp Is Nothing Then
                    rdoTmp.Close()
                    rdoTmp = Nothing
                End If

                ' pour définir la nationalité
                sSql = "SELECT Label"
                sSql = sSql & " FROM tmpInfoLabel"
                ' Nationality comes from tmpInfoLabel, keyed by the configured company and info
                ' list, the client's nationality code and the list label type. This one query runs
                ' through GGC rather than GD, and an empty label is used when no row matches.
                sSql = sSql & " WHERE CompanyCode" & GGC.CConfig.ILNationality_CompanyCode.VBtoSQLEgal
                sSql = sSql & " AND Infolist_Code" & GGC.CConfig.InfoListNationality.VBtoSQLEgal
                sSql = sSql & " AND Code" & myCClient.Nationality_ListCode.VBtoSQLEgal
                sSql = sSql & " AND InfoType=" & DallaBex.GDeclaration.EInfoLabelType.EILTList

                GGC.ExecuteQueryWithResultNoNbr(sSql, rdoTmp)

                If Not rdoTmp.EOF Then
                    FrameInfo = rdoTmp.rdoColumns("label").Value
                Else
                    FrameInfo = ""
                End If

                CR1.FFormulas(20) = "Nationality='" & GB.VBtoCR(FrameInfo) & "'"

                ' pour définir le type idendité
                If Not rdoTmp Is Nothing Then
                    rdoTmp.Close()
                    rdoTmp = Nothing
                End If


                sSql = "SELECT Label"
                sSql = sSql & " FROM InfoListItem"
                sSql = sSql & " WHERE CompanyCode" & GGC.CConfig.ILIdentity_CompanyCode.VBtoSQLEgal
                sSql = sSql & " AND Infolist_Code" & GGC.CConfig.InfoListIdentity.VBtoSQLEgal
                sSql = sSql & " AND Code" & myCClient.Identity_ListCode.VBtoSQLEgal

                GD.ExecuteQueryWithResultNoNbr(sSql, rdoTmp)

                If Not rdoTmp.EOF Then
                    FrameInfo = rdoTmp.rdoColumns("label").Value

                    Dim nb As Short
                    ' nb is the position of the first apostrophe. When there is one, the text
                    ' before it goes in as it stands, joined through {@Quote}, and the rest goes
                    ' through GB.VBtoCR. For "Carte d'identité", nb = 8, which gives 'Carte d' +
                    ' {@Quote} + 'identité'. Any later apostrophes stay in the part passed to
                    ' VBtoCR.
                    nb = InStr(1, FrameInfo, "'")
                    If nb <> 0 Then
                        CR1.FFormulas(21) = "IdentityType='" & Mid(FrameInfo, 1, nb - 1) & "' + {@Quote} + '" & GB.VBtoCR(Mid(FrameInfo, nb + 1)) & "'"
                    Else
                        CR1.FFormulas(21) = "IdentityType='" & GB.VBtoCR(FrameInfo) & "'"
                    End If
                Else
                    FrameInfo = ""
                    CR1.FFormulas(21) = "IdentityType='" & GB.VBtoCR(FrameInfo) & "'"
                End If

                ' The country shown is the trimmed text of column 5 of the selected list item, not
                ' a database lookup.
                CR1.FFormulas(22) = "Country='" & GB.VBtoCR(Trim(TL.Columns(5).CellText(itm))) & "'"

                If Not rdoTmp Is Nothing Then
                    rdoTmp.Close()
                    rdoTmp = Nothing
                End If

                sSql = "SELECT Name"
                sSql = sSql & " FROM ContractCustomer"
                sSql = sSql & " WHERE Code" & myCClient.ContractCustomer_Code.VBtoSQLEgal

                GD.ExecuteQueryWithResultNoNbr(sSql, rdoTmp)

                If Not rdoTmp.EOF Then
                    ' The contract customer is shown as code, then a space, then name; code C1
                    ' with name X gives "C1 X". It is empty when no ContractCustomer row matches.
                    FrameInfo = myCClient.ContractCustomer_Code.Value & " " & rdoTmp.rdoColumns("name").Value
                Else
                    FrameInfo = ""
                End If

                CR1.FFormulas(23) = "ContractCustomer='" & GB.VBtoCR(FrameInfo) & "'"

                If Not rdoTmp Is Nothing Then
                    rdoTmp.Close()
                    rdoTmp = Nothing
                End If

                ' SQL builds the client type text as "Label (Code)", trimming the code on both
                ' sides. Label A with code " 3 " gives "A (3)".
                sSql = "SELECT Label+' ('+LTRIM(RTRIM(Code))+')' AS LLabel"
                sSql = sSql & " FROM InfoListItem"
                sSql = sSql & " WHERE CompanyCode" & GGC.CompanyCode.VBtoSQLEgal

                ' The system client-type info list code is wrapped in a new GBString so that
                ' VBtoSQLEgal can produce its comparison.
                sSql = sSql & " AND InfoList_Code" & New GBasic.GBString(GD.GetSystemInfoList(GData.GDeclaration.EInfoListType.ESysClientType).Code).VBtoSQLEgal

                sSql = sSql & " AND Code" & myCClient.ClientType.VBtoSQLEgal

                ' The label is used only when the query call returns True and the recordset has a
                ' row. Otherwise the client type is empty.
                If GD.ExecuteQueryWithResultNoNbr(sSql, rdoTmp) And Not (rdoTmp.EOF) Then
                    FrameInfo = rdoTmp.rdoColumns("LLabel").Value
                Else
                    FrameInfo = ""
                End If

                CR1.FFormulas(24) = "FClientType='" & GB.VBtoCR(FrameInfo) & "'"
                CR1.FFormulas(25) = "FDTExternalRef='" & GB.VBtoCR(MMessage.FindMessage(22, 26)) & "'"
                CR1.FFormulas(26) = "FCExternalRef='" & GB.VBtoCR(MMessage.FindMessage(22, 27)) & "'"
                CR1.FFormulas(27) = "FMailingOK='" & GB.VBtoCR(MMessage.FindMessage(22, 29)) & "'"
                CR1.FFormulas(28) = "FMailingNotOK='" & GB.VBtoCR(MMessage.FindMessage(22, 30)) & "'"

                ' Slots 29 and 30 are written only when a family is found for the client and its
                ' code is not empty. Otherwise this call writes nothing to those two slots.
                If GGC.FindFamilyFromClient(GGC.CompanyCode, myCClient.Code, myFam) And myFam.Code.Value <> "" Then
                    CR1.FFormulas(29) = "FFExternalRef='" & GB.VBtoCR(MMessage.FindMessage(22, 32)) & "'"
                    CR1.FFormulas(30) = "FExternalRef='" & GB.VBtoCR(myFam.FExternalRef.Value) & "'"
                End If

                CR1.FFormulas(31) = "FmessNPAI='" & GB.VBtoCR(MMessage.FindMessage(22, 31)) & "'"
                ' ajout des libellés de colonnes
                CR1.FFormulas(32) = "FDTCard='" & GB.VBtoCR(MMessage.FindMessage(22, 33)) & "'"
                CR1.FFormulas(33) = "FCCard='" & GB.VBtoCR(MMessage.FindMessage(22, 34)) & "'"
                ' Message 35 is chosen when CardQuantity is exactly 1. Message 36 covers every
                ' other count, zero included.
                If myCClient.CardQuantity = 1 Then
                    CR1.FFormulas(34) = "CardQuantity='" & GB.VBtoCR(MMessage.FindMessage(22, 35)) & "'"
                Else
                    CR1.FFormulas(34) = "CardQuantity='" & GB.VBtoCR(MMessage.FindMessage(22, 36)) & "'"
                End If
                CR1.FFormulas(35) = "FDTMiles='" & GB.VBtoCR(MMessage.FindMessage(22, 37)) & "'"
                CR1.FFormulas(36) = "FCMiles='" & GB.VBtoCR(MMessage.FindMessage(22, 38)) & "'"
                ' The miles amount from GetMilesAmount is placed between quotes without going
                ' through GB.VBtoCR.
                CR1.FFormulas(37) = "MilesQuantity='" & myCClient.GetMilesAmount() & "'"

                ' Branch "2" sets no SubreportToChange and makes one Connect, through GGC.DSN.
                CR1.Connect = "DSN=" & GGC.DSN & ";UID=" & GB.UserName & ";PWD=" & GB.Password & ";"

            Case "3" 'rapport3
                CR1.WindowTitle = MMessage.FindMessage(21, 17)
                CR1.ReportTitle = CR1.WindowTitle

                ' This branch sets no ParameterFields and no company header. Its slots run from 1
                ' to 7.
                CR1.FFormulas(1) = "FRHCode='" & GB.VBtoCR(MMessage.FindMessage(21, 3)) & "'"
                CR1.FFormulas(2) = "FRHName='" & GB.VBtoCR(MMessage.FindMessage(21, 4)) & "'"
                CR1.FFormulas(3) = "FRHSurName='" & GB.VBtoCR(MMessage.FindMessage(21, 5)) & "'"
                CR1.FFormulas(4) = "FRHNumBadge='" & GB.VBtoCR(MMessage.FindMessage(21, 13)) & "'"
                CR1.FFormulas(5) = "FRHMilesAmount='" & GB.VBtoCR(MMessage.FindMessage(21, 18)) & "'"
                CR1.FFormulas(6) = "FRFTotal='" & GB.VBtoCR(MMessage.FindMessage(21, 19)) & "'"
                CR1.FFormulas(7) = "FRColOrder='" & RColOrder & "'"

                MakeViewForCR(reqReport)

                ' Pour le sous-rapport
                CR1.SubreportToChange = "Numbadge"
                ' Numbadge, MilesAmount and MilesTotal all connect through GGC.DSN.
                CR1.Connect = "DSN=" & GGC.DSN & ";UID=" & GB.UserName & ";PWD=" & GB.Password & ";"

                CR1.SubreportToChange = "MilesAmount"
                CR1.Connect = "DSN=" & GGC.DSN & ";UID=" & GB.UserName & ";PWD=" & GB.Password & ";"

                CR1.SubreportToChange = "MilesTotal"
                CR1.Connect = "DSN=" & GGC.DSN & ";UID=" & GB.UserName & ";PWD=" & GB.Password & ";"

                CR1.SubreportToChange = "" ' on récupère les valeurs au niveau du rapport principal
                CR1.Connect = "DSN=" & GGC.DSN & ";UID=" & GB.UserName & ";PWD=" & GB.Password & ";"

        End Select

        ' This close covers the recordset still open after the branch. In branches "0", "1" and
        ' "3", and for unmatched codes, that is the company query; in branch "2" it is the
        ' client-type query.
        If Not rdoTmp Is Nothing Then
            rdoTmp.Close()
        End If

        ' Action is set to 1 last, after every formula, parameter, selection and connection has
        ' been assigned.
        CR1.Action = 1

    End Sub

End Class
