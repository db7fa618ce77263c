' Looks up tickets in the Ticket, GroupTicket and ParamTicket tables, and maintains package links
' in Package and PriceGroupLinkTicket, by building SQL strings and running them through
' GGlobal.GDI and GGlobal.MDB. The two reload lookups first resolve the ticket's reload group,
' then build a SELECT that MakeItemListFromQuery turns into a GItemList. The package and link
' writers share one pattern: they begin a transaction only when GCommit is True, run their
' statements, and pass the success flag to EndTransaction. On failure they also fill the error
' object's Class, Method and Info. The remaining methods compute a stop validity date, a paylater
' result, a ticket code from its attributes, and a bulk tax reset.
Imports GSafe.GConstant
Imports GBasic
Imports GData.GDeclaration
Imports Microsoft.VisualBasic.Compatibility
Partial Friend Class GMTicket
    '! \brief Get reload Tickets for SKI370
    '--------------------------------------------------------------------
    Public Function GetReloadTicketsSki370(ByVal PriceGroup As GPriceGroup, _
                                           ByVal CashDeskModelCode As String, _
                                           ByVal Ticket As GTicket) As GItemList
        '--------------------------------------------------------------------
        Dim GroupType As New GGroupType
        ' FindGroup fills this object, and its GroupType_Code and Code then become the GT1 filters
        ' in the query.
        Dim Group As New GGroup

        ' Both early exits leave Nothing, so the caller gets Nothing rather than an empty list
        ' when the ticket has no reload group code or that group is not found.
        GetReloadTicketsSki370 = Nothing

        If Ticket.ReloadGroupTicket_Code.Value = "" Then
            Exit Function
        End If

        'Find the reload group code in the PriceGroup
        GroupType.Code.Value = _
            GGlobal.GDI.GetGroupTypeCode(EGroupTypeCode.EGTCReloading).Value

        ' The group is looked up by the ticket's company, the reloading group type code and the
        ' ticket's ReloadGroupTicket_Code.
        If GGlobal.GDI.FindGroup(Ticket.CompanyCode, _
                                   GroupType.Code, _
                                   Ticket.ReloadGroupTicket_Code, Group) = False Then
            Exit Function
        End If

        'SELECT
        Dim Req As String
        ' MakeItemListFromQuery reads exactly these four column names, so renaming or removing one
        ' here breaks the conversion.
        Req = "SELECT " & _
                    "Ticket.Code," & _
                    " Ticket.MinUnit," & _
                    " Ticket.CompanyCode," & _
                    " Ticket.Label"

        ' GT1 ties each ticket to the reload group. The GT2 alias is only added when the price
        ' group has a group code, and the GT2 conditions below then also require membership in
        ' that group.
        Req = Req & " FROM Ticket, GroupTicket as GT1 "
        If PriceGroup.Group_Code.Value <> "" Then
            Req = Req & ", GroupTicket as GT2"
        End If

        ' VBtoSQLEgal supplies the comparison and value that follow the column name. This variant
        ' filters on the price group's company, while GetReloadTicketsHSH2 uses the ticket's
        ' company.
        Req = Req & " WHERE Ticket.CompanyCode" & PriceGroup.CompanyCode.VBtoSQLEgal()
        'Reload Group: 
        Req = Req & " AND GT1.Group_Type" & Group.GroupType_Code.VBtoSQLEgal()
        Req = Req & " AND GT1.Group_Code" & Group.Code.VBtoSQLEgal()
        ' The join uses the full three-part ticket key (Code, MinUnit, CompanyCode), because a
        ' code alone can match several MinUnit rows.
        Req = Req & " AND GT1.Ticket_Code = Ticket.Code"
        Req = Req & " AND GT1.Ticket_MinUnit = Ticket.MinUnit"
        Req = Req & " AND GT1.Ticket_CompanyCode = Ticket.CompanyCode"

        'Remover as restricoes para Price Groups 
        If PriceGroup.Group_Code.Value <> "" Then
            Req = Req & " AND GT2.Group_Type" & PriceGroup.Group_Type.VBtoSQLEgal()
            Req = Req & " AND GT2.Group_Code" & PriceGroup.Group_Code.VBtoSQLEgal()
            Req = Req & " AND GT2.Ticket_Code = Ticket.Code "
            Req = Req & " AND GT2.Ticket_MinUnit = Ticket.MinUnit"
            Req = Req & " AND GT2.Ticket_CompanyCode = Ticket.CompanyCode"
        End If

        ' The ordering clause is appended last so that it follows the whole WHERE clause.
        Req = Req & GGlobal.GDI.OrderByClause(PriceGroup.CompanyCode, _
                                                EDataType.EDTProduct, _
                                                "Ticket")

        ' This returns Nothing when the query fails to execute.
        Return Me.MakeItemListFromQuery(Req)
    End Function


    ''' <summary>
    ''' Runs a SELECT that returns Code, MinUnit, CompanyCode and Label, and turns each row into one
    ''' GItem, in the row order of the result set.
    ''' </summary>
    Private Function MakeItemListFromQuery(ByVal req As String) As GItemList
        Dim result As GBasic.GMDBResultSet = Nothing
        Dim itemList As GItemList

        Dim code As String
        Dim minunit As Short
        Dim companycode As String
        Dim label As String
        Dim item As GItem
        Dim description As String

        ' On a failed query the function exits with its default value of Nothing, and no result
        ' set is closed because none was opened.
        If GGlobal.GDI.ExecuteQueryWithResultNoNbr(req, result) = False Then
            Exit Function
        End If

        itemList = New GItemList(True, True)

        While Not result.EOF
            ' ConvertFromSQL is applied to the string columns. MinUnit is assigned directly to a
            ' Short.
            code = GBString.ConvertFromSQL(result.rdoColumns("Code").Value)
            minunit = result.rdoColumns("MinUnit").Value
            companycode = GBString.ConvertFromSQL(result.rdoColumns("CompanyCode").Value)
            label = GBString.ConvertFromSQL(result.rdoColumns("Label").Value)

            ' For example, Code "ABC", MinUnit 2 and Label "Adult" give the key "ABC2" and the
            ' description "ABC2 Adult".
            description = code & minunit.ToString() & " " & label
            ' The item key joins code and min unit with no separator, and the company code is
            ' passed as a separate argument.
            item = New GItem(code & minunit.ToString(), companycode, description)

            itemList.Add(item)
            result.MoveNext()
        End While
        ' The result set is closed only after every row has been read.
        result.Close()

        Return itemList
    End Function

    '! \brief Get reload Tickets
    '--------------------------------------------------------------------
    Public Function GetReloadTicketsHSH2(ByVal PriceGroup As GPriceGroup, _
                                           ByVal CashDeskModelCode As String, _
                                           ByVal Ticket As GTicket) As GItemList
        '--------------------------------------------------------------------
        Dim GroupType As New GGroupType
        ' FindGroup fills this object, and its Code and CompanyCode filter GT1 below.
        Dim Group As New GGroup

        ' Nothing is returned on both early exits, just as in GetReloadTicketsSki370.
        GetReloadTicketsHSH2 = Nothing

        If Ticket.ReloadGroupTicket_Code.Value = "" Then
            Exit Function
        End If

        'Find the reload group code in the PriceGroup
        GroupType.Code.Value = _
            GGlobal.GDI.GetGroupTypeCode(EGroupTypeCode.EGTCReloading).Value

        If GGlobal.GDI.FindGroup(Ticket.CompanyCode, _
                                   GroupType.Code, _
                                   Ticket.ReloadGroupTicket_Code, Group) = False Then
            Exit Function
        End If

        'SELECT
        Dim Req As String
        ' SortOrder is selected in addition to the four columns that MakeItemListFromQuery reads.
        ' That method does not read it.
        Req = "SELECT " & _
                    "Ticket.Code," & _
                    " Ticket.MinUnit," & _
                    " Ticket.CompanyCode," & _
                    " Ticket.Label," & _
                    " Ticket.SortOrder"

        ' The ParamTicket join keeps only tickets that have parameter rows. The price-group
        ' condition on PT is added later, separately for each branch of the UNION.
        Req = Req & " FROM Ticket, ParamTicket as PT, GroupTicket as GT1 "
        If PriceGroup.Group_Code.Value <> "" Then
            Req = Req & ",GroupTicket as GT2"
        End If

        ' The company filter here comes from the ticket, not from the price group.
        Req = Req & " WHERE Ticket.CompanyCode" & Ticket.CompanyCode.VBtoSQLEgal()
        'Reload Group: 
        Req = Req & " AND GT1.Group_Type" & GGlobal.GDI.GetGroupTypeCode(EGroupTypeCode.EGTCReloading).VBtoSQLEgal()
        Req = Req & " AND GT1.Group_Code" & Group.Code.VBtoSQLEgal()
        ' Unlike the Ski370 variant, the group's company code is also matched.
        Req = Req & " AND GT1.Group_CompanyCode" & Group.CompanyCode.VBtoSQLEgal()
        Req = Req & " AND GT1.Ticket_Code = Ticket.Code"
        Req = Req & " AND GT1.Ticket_MinUnit=Ticket.MinUnit"
        Req = Req & " AND GT1.Ticket_CompanyCode=Ticket.CompanyCode"
        'Cashdesk
        Req = Req & " AND PT.Ticket_CompanyCode=Ticket.CompanyCode"
        Req = Req & " AND PT.Ticket_Code=Ticket.Code"
        Req = Req & " AND PT.Ticket_MinUnit=Ticket.MinUnit"
        ' PermissionType is concatenated as a bare value, not through VBtoSQL.
        Req = Req & " AND PT.PermissionType=" & Ticket.PermissionType
        ' A row is kept when PermissionNumberOfUnits is set or PriceMode equals 3.
        Req = Req & " AND (PT.PermissionNumberOfUnits IS NOT NULL OR PT.PriceMode=" & 3 & ")"

        'Remover as restricoes para Price Groups 
        If PriceGroup.Group_Code.Value <> "" Then
            Req = Req & " AND GT2.Group_Type" & PriceGroup.Group_Type.VBtoSQLEgal()
            Req = Req & " AND GT2.Group_Code" & PriceGroup.Group_Code.VBtoSQLEgal()
            Req = Req & " AND GT2.Group_CompanyCode" & PriceGroup.Group_CompanyCode.VBtoSQLEgal()
            Req = Req & " AND GT2.Ticket_Code=Ticket.Code "
            Req = Req & " AND GT2.Ticket_MinUnit=Ticket.MinUnit"
            Req = Req & " AND GT2.Ticket_CompanyCode=Ticket.CompanyCode"
        End If

        ' The WHERE text built so far is used twice. The first branch matches ParamTicket rows of
        ' the requested price group. After UNION, the second branch matches rows of GDI's
        ' ReservedPriceGroup for GDI's company code, but only for tickets that have no ParamTicket
        ' row in the requested price group. Own parameters therefore take precedence over the
        ' reserved fallback, and UNION drops duplicate rows. The NOT EXISTS compares PT2's
        ' price-group company to PT's, which is GDI's company in that branch.
        Req = Req & " AND PT.PriceGroup_Code" & PriceGroup.Code.VBtoSQLEgal() & _
                    " AND PT.PriceGroup_CompanyCode" & PriceGroup.CompanyCode.VBtoSQLEgal() & _
                    " UNION " & _
                    Req & _
                    " AND PT.PriceGroup_Code" & GGlobal.GDI.ReservedPriceGroup.VBtoSQLEgal() & _
                    " AND PT.PriceGroup_CompanyCode" & GGlobal.GDI.CompanyCode.VBtoSQLEgal() & _
                    " AND NOT EXISTS(SELECT PT2.Ticket_Code FROM ParamTicket  AS PT2 WHERE PT2.PriceGroup_Code" & PriceGroup.Code.VBtoSQLEgal() & _
                    " AND PT2.PriceGroup_CompanyCode=PT.PriceGroup_CompanyCode AND PT2.Ticket_CompanyCode=PT.Ticket_CompanyCode AND PT2.Ticket_Code = PT.Ticket_Code AND PT2.Ticket_MinUnit = PT.Ticket_MinUnit)"

        ' Because this clause is appended after the UNION, it orders the combined result of both
        ' branches, and an empty table qualifier is passed.
        Req = Req & GGlobal.GDI.OrderByClause(PriceGroup.CompanyCode, _
                                                EDataType.EDTProduct, _
                                                "")

        Return Me.MakeItemListFromQuery(Req)
    End Function

    '! \brief Get PayLater Data
    '--------------------------------------------------------------------
    Public Function GetPaylaterDataHSH2(ByVal PriceGroup As GPriceGroup, _
                                        ByVal Ticket As GTicket, ByVal RemainingCredit As Integer, _
                                        ByRef PermissionNumberOfUnits As Integer, ByRef Amount As GBDouble) As GTicketCodeUsage
        '--------------------------------------------------------------------
        Dim Contract As GAbstractGPaylaterContract = Nothing

        ' The outputs are reset before any check, so every early return leaves 0 units and a zero
        ' amount.
        PermissionNumberOfUnits = 0
        Amount = New GBDouble(0)

        'Se sobrou crédito retorna Nothing
        If RemainingCredit >= 0 Then
            GetPaylaterDataHSH2 = Nothing
            Exit Function
        End If

        'Se não chegou o C0 retorna Nothing
        If Ticket Is Nothing Then
            GetPaylaterDataHSH2 = Nothing
            Exit Function
        End If

        ' A ticket with contract type None has no paylater contract to resolve.
        If Ticket.PaylaterContractOver_Type = ETicketPaylaterContractType.ETPCTNone Then
            GetPaylaterDataHSH2 = Nothing
            Exit Function
        End If

        'Se falta um dado retorna Nothing
        If String.IsNullOrEmpty(Ticket.PaylaterContractOver_CompanyCode.Value) Then
            GetPaylaterDataHSH2 = Nothing
            Exit Function
        End If
        If String.IsNullOrEmpty(Ticket.PaylaterContractOver_Code.Value) Then
            GetPaylaterDataHSH2 = Nothing
            Exit Function
        End If
        If PriceGroup Is Nothing Then
            GetPaylaterDataHSH2 = Nothing
            Exit Function
        End If

        ' FindPaylaterContract fills Contract from the type, company and code stored on the
        ' ticket.
        If GGlobal.GDI.FindPaylaterContract(Ticket.PaylaterContractOver_Type, Ticket.PaylaterContractOver_CompanyCode, Ticket.PaylaterContractOver_Code, Contract) = False Then
            GetPaylaterDataHSH2 = Nothing
            Exit Function
        End If

        ' The contract computes the result and fills the ByRef PermissionNumberOfUnits and Amount.
        GetPaylaterDataHSH2 = Contract.GetPaylaterData(PriceGroup, RemainingCredit, PermissionNumberOfUnits, Amount)
    End Function

    '! \brief Reset the tax of the ticket parameters
    '--------------------------------------------------------------------
    Public Function RazTax(ByVal CompanyCode As GBString) As Boolean
        '--------------------------------------------------------------------
        Dim Found As Boolean
        Dim Req As String
        Dim Tax As New GTax
        Dim Company As New GCompany

        ' The tax lookup runs only when the company was found, so Found is False if either lookup
        ' fails.
        Found = GGlobal.GDI.FindCompany(CompanyCode, Company)

        If Found = True Then
            Found = GGlobal.GDI.FindTax(CompanyCode, New GBString("EXO"), Tax)
        End If

        ' ValidateTax is called whenever either lookup failed.
        If Found = False Then
            Company.ValidateTax()
        End If

        ' The UPDATE runs whatever Found holds, and the method's result comes only from
        ' ExecuteQuery. Every ParamTicket row of the company gets the company code and the "EXO"
        ' code as its tax.
        Req = String.Format("UPDATE ParamTicket SET Tax_CompanyCode={0}, TaxCode={1} WHERE CompanyCode" & CompanyCode.VBtoSQLEgal(), CompanyCode.VBtoSQL(), New GBString("EXO").VBtoSQL())

        RazTax = GGlobal.MDB.ExecuteQuery(Req)
    End Function


    '! \brief CalculateStopValidityDate
    '--------------------------------------------------------------------
    Public Function CalculateStopValidityDate(ByVal PriceGroup_CompanyCode As GBString, _
                                              ByVal PriceGroupCode As GBString, _
                                              ByVal Ticket As GTicket, _
                                              ByVal StartValidityDate As GBDate, _
                                              ByVal TicketUsage As Short, _
                                              ByRef StopValidityDate As GBDate) As Boolean
        '--------------------------------------------------------------------
        Dim RefUnit As String = ""
        Dim Duration As Double
        Dim Found As Boolean
        Dim Unit As New GUnit
        Dim ParamTicket As New GParamTicket

        Found = True
        ' The stop date is cleared first, so every failure path below leaves it null.
        StopValidityDate.SetDateNull()

        If Ticket.ValidityDateType = EValidityDateMode.EVDMUnit Then

            Found = Me.FindUnit(Ticket.Unit_CompanyCode, Ticket.Unit_Code, Unit)
            If Found = True Then
                ' A negative NumberOfRefUnit is treated as a failed lookup, and the method then
                ' returns False.
                If Unit.NumberOfRefUnit.Value < 0 Then
                    Found = False
                End If
            End If

            If Found = True Then
                ' Zero reference units make the ticket valid only on its start date.
                If Unit.NumberOfRefUnit.Value = 0 Then
                    StopValidityDate.Value = StartValidityDate.Value
                Else
                    ' UnitRefInterval converts the unit's reference unit into the interval string
                    ' that DateAdd takes.
                    Found = GGlobal.GDI.UnitRefInterval(Unit.RefUnit, RefUnit)
                    If Found = True Then
                        ' For example, 7 reference units of one day, a usage of 2 and a start on
                        ' the 10th give the 24th, and the step below makes that the 23rd.
                        StopValidityDate.Value = DateAdd(RefUnit, _
                                                         TicketUsage * Unit.NumberOfRefUnit.Value, StartValidityDate.Value)
                        ' One day is subtracted only when the stop date falls on a later day than
                        ' the start. The last day is therefore inclusive, and an addition that
                        ' stays within the same day is not shifted back.
                        If DateDiff(DateInterval.Day, StartValidityDate.Value, StopValidityDate.Value) > 0 Then
                            StopValidityDate.Value = DateAdd(DateInterval.Day, -1, StopValidityDate.Value)
                        End If
                    End If
                End If
            End If

        ElseIf Ticket.ValidityDateType = EValidityDateMode.EVDMTicket Then

            ' The parameter row is keyed by the price group and the full ticket key.
            Found = Me.FindParamTicket(PriceGroup_CompanyCode, _
                                       PriceGroupCode, _
                                       Ticket.CompanyCode, _
                                       Ticket.Code, Ticket.MinUnit, ParamTicket)

            If Found = True Then
                Found = GGlobal.GDI.UnitRefInterval(ParamTicket.DurationUnit, RefUnit)
            End If

            If Found = True Then
                ' With WithoutUsage the full duration applies. Otherwise it scales by usage over
                ' MinUnit, so Duration 6, usage 4 and MinUnit 2 give 12 units. Duration is a
                ' Double, so fractions can occur.
                Duration = IIf(ParamTicket.WithoutUsage.Value = True, ParamTicket.Duration.Value, _
                                ParamTicket.Duration.Value * TicketUsage / Ticket.MinUnit)
                StopValidityDate.Value = DateAdd(RefUnit, Duration, StartValidityDate.Value)
                ' The same inclusive last-day adjustment as in the unit mode is applied here.
                If DateDiff(DateInterval.Day, StartValidityDate.Value, StopValidityDate.Value) > 0 Then
                    StopValidityDate.Value = DateAdd(DateInterval.Day, -1, StopValidityDate.Value)
                End If
            End If

        ElseIf Ticket.ValidityDateType = EValidityDateMode.EVDMFixedDate Then

            ' EndSeason takes the configured season end date, and otherwise the ticket's own fixed
            ' date is used. Found stays True in this mode.
            StopValidityDate.Value = IIf(Ticket.EndSeason.Value = True, _
                                         GGlobal.GDI.GDConfig.EndDate.Value, Ticket.ValidityDate.Value)

        Else
            ' Any other validity mode records an error that carries the ticket key and returns
            ' False with a null stop date.
            Found = False
            GGlobal.GDI.Error.Init(GGlobal.MMessage, _
                                        5, _
                                        12, _
                                         ErrorLevel, _
                                        "GMTicket", _
                                        "CalculateStopValidityDate", _
                                         Ticket.CompanyCode.Value & " " & _
                                         Ticket.Code.Value & " " & _
                                         Str(Ticket.MinUnit))
        End If

        CalculateStopValidityDate = Found
    End Function

#Region "Code Automatique"

    ''' <summary>
    ''' Finds the ticket code shared by all Ticket rows that match the company, product type,
    ''' customer type and validity unit.
    ''' </summary>
    Public Shared Function GetTicketCode(ByVal Company As GCompany, _
                                        ByVal Product As GProductType, _
                                        ByVal Consumer As GCustomerType, _
                                        ByVal Validity As GValidity, _
                                        ByRef Code As String) As Boolean
        '--------------------------------------------------------------------
        Dim rs As GBasic.GMDBResultSet
        Dim Nb As Integer
        Dim Req As String

        Req = "SELECT DISTINCT Code FROM Ticket WHERE CompanyCode" & Company.Code.VBtoSQLEgal
        Req = Req & " AND ProductType_CompanyCode" & Product.CompanyCode.VBtoSQLEgal
        Req = Req & " AND ProductType_Code" & Product.Code.VBtoSQLEgal
        Req = Req & " AND CustomerType_CompanyCode" & Consumer.CompanyCode.VBtoSQLEgal
        Req = Req & " AND CustomerType_Code" & Consumer.Code.VBtoSQLEgal
        Req = Req & " AND Unit_CompanyCode" & Validity.CompanyCode.VBtoSQLEgal
        Req = Req & " AND Unit_Code" & Validity.Code.VBtoSQLEgal

        rs = Nothing

        If GGlobal.MDB.ExecuteQueryWithResult(Req, rs, Nb) Then
            ' Code is set only when exactly one distinct code matches. Zero or several matches
            ' return False and leave Code unchanged.
            If Nb = 1 Then
                Code = GBasic.GBString.ConvertFromSQL(rs.rdoColumns("Code").Value)
            End If
            ' The result set is closed whether or not a code was taken from it.
            If rs Is Nothing = False Then
                rs.Close()
            End If
            Return Nb = 1
        Else
            Return False
        End If
    End Function

#End Region

    '! \brief Copie les forfaits liés
    '--------------------------------------------------------------------
    Public Function CopyLinkPackages(ByRef Package As GTicket, _
                    ByRef CopyPackage As GTicket, _
                    ByRef GCommit As Boolean) As Boolean
        '--------------------------------------------------------------------
        Dim found As Boolean
        ' Copies every Package row whose parent is CopyPackage into new rows whose parent is
        ' Package, keeping each child ticket, quantity, rate, link flag and use.
        Dim rs As GBasic.GMDBResultSet = Nothing
        Dim nb As Integer
        Dim i As Short
        Dim WithLink As New GBBoolean()
        Dim Req As String
        Dim RateTax As New GBDouble

        found = True

        ' Without GCommit, no transaction is begun here, and the statements run in whatever
        ' transaction the caller holds.
        If GCommit = True Then
            found = GGlobal.MDB.BeginTransaction()
        End If

        ' Use is bracketed in the SQL because USE is an SQL keyword.
        Req = " SELECT STicket_Code,STicket_MinUnit,Quantity,RateTax,WithLink,[Use] "
        Req = Req & " FROM Package "
        Req = Req & " WHERE CompanyCode" & CopyPackage.CompanyCode.VBtoSQLEgal()
        Req = Req & " AND PTicket_Code" & CopyPackage.Code.VBtoSQLEgal()
        Req = Req & " AND PTicket_MinUnit=" & CopyPackage.MinUnit

        ' The read is skipped if BeginTransaction failed.
        If found = True Then
            found = GGlobal.MDB.ExecuteQueryWithResult(Req, rs, nb)
        End If

        Dim Req2 As String
        If found = True Then
            ' The loop is driven by the row count nb and advances rs by hand. With nb = 0 nothing
            ' is inserted and found stays True.
            For i = 0 To nb - 1
                ' WithLink and RateTax go through typed wrappers, so they are written back in the
                ' format the database type expects.
                WithLink.SQLToVB(rs.rdoColumns("WithLink").Value, GGlobal.MDB.BaseType)
                RateTax.SQLToVB(rs.rdoColumns("RateTax").Value)

                Req2 = " INSERT INTO Package (CompanyCode,PTicket_Code,PTicket_MinUnit,"
                Req2 = Req2 & "STicket_Code,STicket_MinUnit,"
                Req2 = Req2 & "Quantity,RateTax,WithLink,[Use])"
                Req2 = Req2 & " VALUES (" & Package.CompanyCode.VBtoSQL()
                Req2 = Req2 & "," & Package.Code.VBtoSQL()
                Req2 = Req2 & "," & Package.MinUnit

                Req2 = Req2 & ",'"
                ' STicket_Code is quoted by hand here, with each single quote doubled.
                Req2 = Req2 & Replace(Convert.ToString(rs.rdoColumns("STicket_Code").Value), "'", "''")
                Req2 = Req2 & "'"

                Req2 = Req2 & ","
                ' STicket_MinUnit, Quantity and Use are copied as raw numeric text.
                Req2 = Req2 & rs.rdoColumns("STicket_MinUnit").Value

                Req2 = Req2 & ","
                Req2 = Req2 & rs.rdoColumns("Quantity").Value

                Req2 = Req2 & "," & RateTax.VBtoSQL()
                Req2 = Req2 & "," & WithLink.VBtoSQL(GGlobal.MDB.BaseType)

                Req2 = Req2 & ","
                Req2 = Req2 & rs.rdoColumns("Use").Value

                Req2 = Req2 & ")"

                ' The first failed insert stops the loop. Any rows inserted before it are left to
                ' EndTransaction, or to the caller when GCommit is False.
                found = GGlobal.MDB.ExecuteQuery(Req2)

                rs.MoveNext()
                If found = False Then
                    Exit For
                End If
            Next i
        End If

        ' The transaction is ended only if this method began it, and the success flag is passed to
        ' EndTransaction.
        If GCommit = True Then
            GGlobal.MDB.EndTransaction(found)
        End If
        If rs Is Nothing = False Then
            rs.Close()
        End If

        ' Only the error object's Class, Method and Info are set here. Error.Init is not called.
        If found = False Then
            GGlobal.GDI.Error.Class = "GMTicket"
            GGlobal.GDI.Error.Method = "CopyLinkPackages"
            GGlobal.GDI.Error.Info = Package.CompanyCode.Value & " " & Package.Code.Value & " " & Package.MinUnit
        End If

        CopyLinkPackages = found
    End Function

    '! \brief Link a package
    '--------------------------------------------------------------------
    Public Function LinkPackage(ByRef Package As GTicket, ByRef Ticket As GTicket, _
                                ByRef WithLink As GBBoolean, _
                                ByRef RateTax As GBDouble, _
                                ByRef Quantity As Short, ByRef Use As Short, _
                                ByRef GCommit As Boolean) As Boolean
        '--------------------------------------------------------------------
        Dim Found As Boolean
        Dim Req As String

        Found = True
        ' One Package row links the parent package to a child ticket. Only the package's company
        ' code is stored, so the child has no company column of its own.
        Req = " INSERT INTO Package (CompanyCode,PTicket_Code,PTicket_MinUnit,STicket_Code,"
        Req = Req & "STicket_MinUnit,Quantity,RateTax,WithLink,[Use])"
        Req = Req & " VALUES (" & Package.CompanyCode.VBtoSQL()
        Req = Req & "," & Package.Code.VBtoSQL()
        Req = Req & "," & Package.MinUnit
        Req = Req & "," & Ticket.Code.VBtoSQL()
        Req = Req & "," & Ticket.MinUnit
        Req = Req & "," & Quantity
        Req = Req & "," & RateTax.VBtoSQL()
        Req = Req & "," & WithLink.VBtoSQL(GGlobal.MDB.BaseType)
        Req = Req & "," & Use
        Req = Req & ")"

        ' The statement is built before the optional transaction begins, and the insert is skipped
        ' if BeginTransaction fails.
        If GCommit = True Then
            Found = GGlobal.MDB.BeginTransaction()
        End If

        If Found = True Then
            Found = GGlobal.MDB.ExecuteQuery(Req)
        End If

        If GCommit = True Then
            GGlobal.MDB.EndTransaction(Found)
        End If

        ' The error info records both the package key and the child ticket key.
        If Found = False Then
            GGlobal.GDI.Error.Class = "GMTicket"
            GGlobal.GDI.Error.Method = "LinkPackage"
            GGlobal.GDI.Error.Info = Package.CompanyCode.Value & " " & _
                                       Package.Code.Value & " " & _
                                       Str(Package.MinUnit) & " " & _
                                       Ticket.Code.Value & " " & _
                                       Str(Ticket.MinUnit)
        End If

        LinkPackage = Found
    End Function

    '! \brief Valid Link Package => 100%
    '--------------------------------------------------------------------
    Public Function ValidLinkPackage(ByRef Package As GTicket) As Boolean
        '--------------------------------------------------------------------
        Dim Found As Boolean
        Dim rs As GBasic.GMDBResultSet = Nothing
        Dim nb As Integer
        Dim Req As String

        Found = True

        ' The RateTax values of all children of the package are summed. GROUP BY on the parent key
        ' yields one row, or none when the package has no children.
        Req = " SELECT SUM(RateTax) AS Res"
        Req = Req & " FROM Package"
        Req = Req & " WHERE CompanyCode" & Package.CompanyCode.VBtoSQLEgal()
        Req = Req & " AND PTicket_Code" & Package.Code.VBtoSQLEgal()
        Req = Req & " AND PTicket_MinUnit=" & Package.MinUnit
        Req = Req & " GROUP BY CompanyCode,PTicket_Code,PTicket_MinUnit"

        Found = GGlobal.MDB.ExecuteQueryWithResult(Req, rs, nb)

        If Found = True Then
            ' A package with no children is accepted as valid.
            If nb <> 0 Then
                ' The sum must equal exactly 100. For example, children at 60 and 40 pass, while
                ' 60 and 30 total 90 and fail with an error.
                If rs.rdoColumns("Res").Value <> 100 Then
                    GGlobal.GDI.Error.Init(GGlobal.MMessage, _
                                           5, _
                                           8, _
                                           ErrorLevel, _
                                           "GMTicket", _
                                           "EValidLinkPackage")
                    Found = False
                End If
            End If
        End If

        If rs Is Nothing = False Then
            rs.Close()
        End If

        ValidLinkPackage = Found
    End Function

    '! \brief Update Link Package
    '--------------------------------------------------------------------
    Public Function UpdateLinkPackage(ByRef Package As GTicket, ByRef Ticket As GTicket,
                                      ByRef WithLink As GBBoolean, ByRef RateTax As GBDouble, _
                                        ByRef Quantity As Short, ByRef Use As Short, _
                                        ByRef GCommit As Boolean) As Boolean
        '--------------------------------------------------------------------
        Dim Found As Boolean
        Dim Req As String

        Found = True

        ' Rate, quantity, use and link flag are updated on the single link row picked out by the
        ' parent key plus the child's code and MinUnit.
        Req = " UPDATE Package SET RateTax=" & RateTax.VBtoSQL()
        Req = Req & ", Quantity=" & Quantity
        Req = Req & ", [Use]=" & Use
        Req = Req & ", WithLink=" & WithLink.VBtoSQL(GGlobal.MDB.BaseType)
        Req = Req & " WHERE CompanyCode" & Package.CompanyCode.VBtoSQLEgal()
        Req = Req & " AND PTicket_Code" & Package.Code.VBtoSQLEgal()
        Req = Req & " AND PTicket_MinUnit=" & Package.MinUnit
        Req = Req & " AND STicket_Code" & Ticket.Code.VBtoSQLEgal()
        Req = Req & " AND STicket_MinUnit=" & Ticket.MinUnit

        ' The transaction handling matches LinkPackage: it is optional, and the update is skipped
        ' if BeginTransaction fails.
        If GCommit = True Then
            Found = GGlobal.MDB.BeginTransaction()
        End If

        If Found = True Then
            Found = GGlobal.MDB.ExecuteQuery(Req)
        End If

        If GCommit = True Then
            GGlobal.MDB.EndTransaction(Found)
        End If

        If Found = False Then
            GGlobal.GDI.Error.Class = "GMTicket"
            GGlobal.GDI.Error.Method = "UpdateLinkPackage"
            GGlobal.GDI.Error.Info = Package.CompanyCode.Value & " " & _
                                       Package.Code.Value & " " & _
                                       Str(Package.MinUnit) & " " & _
                                       Ticket.Code.Value & " " & _
                                       Str(Ticket.MinUnit)
        End If

        UpdateLinkPackage = Found
    End Function

    '! \brief Delete all link for the ticket
    '--------------------------------------------------------------------
    Friend Function DeleteAllLTForTicket(ByVal Ticket As GTicket, ByVal GCommit As Boolean) As Boolean
        '--------------------------------------------------------------------
        Dim Found As Boolean
        Dim Req As String

        Found = True

        If GCommit = True Then
            Found = GGlobal.MDB.BeginTransaction()
        End If

        If Found = True Then
            ' This removes every PriceGroupLinkTicket row where the ticket is the master, across
            ' all price groups and link-row companies.
            Req = " DELETE FROM PriceGroupLinkTicket "
            Req = Req & " WHERE MTicket_CompanyCode" & Ticket.CompanyCode.VBtoSQLEgal()
            Req = Req & " AND MTicket_Code" & Ticket.Code.VBtoSQLEgal()
            Req = Req & " AND MTicket_MinUnit=" & Ticket.MinUnit

            Found = GGlobal.MDB.ExecuteQuery(Req)
        End If

        If GCommit = True Then
            GGlobal.MDB.EndTransaction(Found)
        End If

        If Found = False Then
            GGlobal.GDI.Error.Class = "GMTicket"
            GGlobal.GDI.Error.Method = "DeleteAllLTForTicket"
            GGlobal.GDI.Error.Info = Ticket.CompanyCode.Value & " " & _
                                        Ticket.Code.Value & " " & _
                                        Str(Ticket.MinUnit)
        End If

        DeleteAllLTForTicket = Found
    End Function

    '! \brief Delete All Link Tickets for a product
    '--------------------------------------------------------------------
    Public Function DeleteAllLinkTickets(ByVal ParamTicket As GParamTicket, ByVal GCommit As Boolean) As Boolean
        '--------------------------------------------------------------------
        Dim Found As Boolean
        Dim Req As String

        Found = True

        If GCommit = True Then
            Found = GGlobal.MDB.BeginTransaction()
        End If

        If Found = True Then
            ' This is narrower than DeleteAllLTForTicket: it deletes only the master ticket's
            ' links within one company and one price group.
            Req = " DELETE FROM PriceGroupLinkTicket "
            Req = Req & " WHERE CompanyCode" & ParamTicket.CompanyCode.VBtoSQLEgal()
            Req = Req & " AND PriceGroup_CompanyCode" & ParamTicket.PriceGroup_CompanyCode.VBtoSQLEgal()
            Req = Req & " AND PriceGroup_Code" & ParamTicket.PriceGroup_Code.VBtoSQLEgal()
            Req = Req & " AND MTicket_CompanyCode" & ParamTicket.Ticket_CompanyCode.VBtoSQLEgal()
            Req = Req & " AND MTicket_Code" & ParamTicket.Ticket_Code.VBtoSQLEgal()
            Req = Req & " AND MTicket_MinUnit=" & ParamTicket.Ticket_MinUnit

            Found = GGlobal.MDB.ExecuteQuery(Req)
        End If

        If GCommit = True Then
            GGlobal.MDB.EndTransaction(Found)
        End If

        ' The error info takes the company from CompanyCode and the ticket from Ticket_Code and
        ' Ticket_MinUnit.
        If Found = False Then
            GGlobal.GDI.Error.Class = "GMTicket"
            GGlobal.GDI.Error.Method = "DeleteAllLinkTickets"
            GGlobal.GDI.Error.Info = ParamTicket.CompanyCode.Value & " " & _
                                        ParamTicket.Ticket_Code.Value & " " & _
                                        Str(ParamTicket.Ticket_MinUnit)
        End If

        DeleteAllLinkTickets = Found
    End Function


End Class
