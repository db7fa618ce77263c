' Stores linear pay-later contracts in the PaylaterLinear table and works out what to charge for a
' negative credit balance under such a contract. The add, update and delete methods build SQL text
' from the contract's fields and run it through MDB. They open and close their own transaction
' only when GCommit is True, and on failure they record the class, method and key values in the
' global error object. Both find methods select the same column list and pass each row to
' initWithResult to fill a contract. GetPaylaterData resolves the contract's base ticket and its
' optional maximum ticket in a price group, then returns the ticket usage together with the units
' and amount to charge.
Option Strict Off
Option Explicit On
Friend Class GMPaylaterLinearContract

    Private Const MyDomain As GDeclaration.EGDDomain = GDeclaration.EGDDomain.EGDDGMPaylaterLinearContract

    Private Enum Error_renamed
        EFindContract
    End Enum

    ''' <summary>
    ''' Returns True when the insert succeeds. InsertDate and UpdateDate both come from the single
    ''' Now value, so a new row starts with the two dates equal.
    ''' </summary>
    Public Function AddNewContract(ByVal Contract As GPaylaterLinearContract, ByVal GCommit As Boolean) As Boolean

        Dim result As Boolean
        Dim Sql As String
        Dim Now As New GBasic.GBDate(Date.Now)

        result = True

        Sql = " INSERT INTO PaylaterLinear (CompanyCode,Code,Label,InsertDate,UpdateDate,"
        Sql = Sql & "Ticket_CompanyCode,Ticket_Code,Ticket_MinUnit,Max_TicketCompanyCode,Max_TicketCode,Max_TicketMinUnit)"
        Sql = Sql & " VALUES (" & Contract.CompanyCode.VBtoSQL
        Sql = Sql & "," & Contract.Code.VBtoSQL
        Sql = Sql & "," & Contract.Label.VBtoSQL
        Sql = Sql & "," & Now.DateTimeVBtoSQL(MDB.BaseType)
        Sql = Sql & "," & Now.DateTimeVBtoSQL(MDB.BaseType)
        Sql = Sql & "," & Contract.Ticket_CompanyCode.VBtoSQL
        Sql = Sql & "," & Contract.Ticket_Code.VBtoSQL
        Sql = Sql & "," & Contract.Ticket_MinUnit
        Sql = Sql & "," & Contract.Max_TicketCompanyCode.VBtoSQL
        Sql = Sql & "," & Contract.Max_TicketCode.VBtoSQL
        Sql = Sql & "," & Contract.Max_TicketMinUnit
        Sql = Sql & ")"

        ' When GCommit is False no transaction is started or ended here, so the caller's open
        ' transaction decides whether the insert is kept. EndTransaction receives the result, so a
        ' failed begin or a failed query passes False.
        If GCommit Then
            result = MDB.BeginTransaction
        End If
        If result = True Then
            result = MDB.ExecuteQuery(Sql)
        End If
        If GCommit Then
            MDB.EndTransaction(result)
        End If

        If Not result Then
            GGlobal.GDI.Error.Class = "GMPaylaterLinearContract"
            GGlobal.GDI.Error.Method = "AddNewContract"
            GGlobal.GDI.Error.Info = Contract.CompanyCode.Value & " " & Contract.Code.Value
        End If

        AddNewContract = result

    End Function

    ''' <summary>
    ''' Finds the row by CompanyCode and Code, which are never rewritten. Only Label, the ticket
    ''' fields and UpdateDate change, so InsertDate keeps its original value.
    ''' </summary>
    Public Function UpdateContract(ByVal Contract As GPaylaterLinearContract, ByVal GCommit As Boolean) As Boolean

        Dim result As Boolean
        Dim Sql As String
        Dim Now As New GBasic.GBDate(Date.Now)

        result = True

        Sql = "UPDATE PaylaterLinear SET Label=" & Contract.Label.VBtoSQL
        Sql = Sql & ",Ticket_CompanyCode = " & Contract.Ticket_CompanyCode.VBtoSQL
        Sql = Sql & ",Ticket_Code = " & Contract.Ticket_Code.VBtoSQL
        Sql = Sql & ",Ticket_MinUnit = " & Contract.Ticket_MinUnit
        Sql = Sql & ",Max_TicketCompanyCode = " & Contract.Max_TicketCompanyCode.VBtoSQL
        Sql = Sql & ",Max_TicketCode = " & Contract.Max_TicketCode.VBtoSQL
        Sql = Sql & ",Max_TicketMinUnit = " & Contract.Max_TicketMinUnit
        Sql = Sql & ",UpdateDate = " & Now.DateTimeVBtoSQL(MDB.BaseType)
        ' VBtoSQLEgal supplies both the comparison operator and the value, which is why no "="
        ' follows the column name.
        Sql = Sql & " WHERE CompanyCode" & Contract.CompanyCode.VBtoSQLEgal
        Sql = Sql & " AND Code" & Contract.Code.VBtoSQLEgal

        If GCommit Then
            result = MDB.BeginTransaction
        End If

        If result = True Then
            result = MDB.ExecuteQuery(Sql)
        End If

        If GCommit Then
            MDB.EndTransaction(result)
        End If

        If Not result Then
            GGlobal.GDI.Error.Class = "GMPaylaterLinearContract"
            GGlobal.GDI.Error.Method = "UpdateContract"
            GGlobal.GDI.Error.Info = Contract.CompanyCode.Value & " " & Contract.Code.Value
        End If

        UpdateContract = result

    End Function

    ''' <summary>
    ''' Unlike add and update, the SQL here is built only after the transaction has started. The
    ''' result is reported through the same error fields.
    ''' </summary>
    Public Function DeleteContract(ByVal Contract As GPaylaterLinearContract, ByVal GCommit As Boolean) As Boolean

        Dim result As Boolean
        Dim Sql As String

        result = True

        If GCommit Then
            result = MDB.BeginTransaction
        End If

        If result = True Then
            Sql = "DELETE FROM PaylaterLinear"
            Sql = Sql & " WHERE CompanyCode" & Contract.CompanyCode.VBtoSQLEgal
            Sql = Sql & " AND Code" & Contract.Code.VBtoSQLEgal
            result = MDB.ExecuteQuery(Sql)
        End If

        If GCommit Then
            MDB.EndTransaction(result)
        End If

        If Not result Then
            GGlobal.GDI.Error.Class = "GMPaylaterLinearContract"
            GGlobal.GDI.Error.Method = "DeleteContract"
            GGlobal.GDI.Error.Info = Contract.CompanyCode.Value & " " & Contract.Code.Value
        End If

        DeleteContract = result

    End Function

    ''' <summary>
    ''' List is replaced with a new collection before the query runs. A failed query therefore
    ''' leaves the caller with an empty list and False, and zero matching rows give an empty list
    ''' and True.
    ''' </summary>
    Public Function FindAllContracts(ByVal Company As GCompany, ByVal WithSuppliers As Boolean, ByRef List As GCollectionGAbstractGPaylaterContract) As Boolean

        Dim result As Boolean
        Dim Contract As GPaylaterLinearContract
        Dim NumRows As Integer
        Dim Sql As String
        Dim rs As GBasic.GMDBResultSet = Nothing

        result = True

        List = New GCollectionGAbstractGPaylaterContract

        Sql = "SELECT CompanyCode,Code,Label,InsertDate,UpdateDate,"
        Sql = Sql & "Ticket_CompanyCode,Ticket_Code,Ticket_MinUnit,Max_TicketCompanyCode,Max_TicketCode,Max_TicketMinUnit"
        Sql = Sql & " FROM PaylaterLinear "
        ' Company builds the CompanyCode filter, and WithSuppliers is passed on to it to choose
        ' which company codes match.
        Sql = Sql & " WHERE CompanyCode" & Company.ConfigCodeToSQLEgal(WithSuppliers)

        result = MDB.ExecuteQueryWithResult(Sql, rs, NumRows)
        If result AndAlso rs IsNot Nothing Then
            Do While Not rs.EOF
                Contract = New GPaylaterLinearContract
                initWithResult(rs, Contract)
                List.Add(Contract, Nothing, Nothing, Nothing)
                ' Clearing the variable makes the next row get a fresh object, so each list entry
                ' is its own instance.
                Contract = Nothing
                rs.MoveNext()
            Loop
            rs.Close()
        End If

        FindAllContracts = result

    End Function

    ''' <summary>
    ''' Succeeds only when the query returns exactly one row. Zero or several rows give False, and
    ''' in that case Contract is left as the caller passed it.
    ''' </summary>
    Public Function FindContract(ByVal CompanyCode As GBasic.GBString, ByVal Code As GBasic.GBString, ByRef Contract As GPaylaterLinearContract) As Boolean
        Dim result As Boolean
        Dim NumRows As Integer
        Dim Sql As String
        Dim rs As GBasic.GMDBResultSet = Nothing

        result = True

        Sql = "SELECT CompanyCode,Code,Label,InsertDate,UpdateDate,"
        Sql = Sql & "Ticket_CompanyCode,Ticket_Code,Ticket_MinUnit,Max_TicketCompanyCode,Max_TicketCode,Max_TicketMinUnit"
        Sql = Sql & " FROM PaylaterLinear "
        Sql = Sql & " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal
        Sql = Sql & " AND Code" & Code.VBtoSQLEgal
        result = MDB.ExecuteQueryWithResult(Sql, rs, NumRows)
        If Not result OrElse NumRows <> 1 Then
            result = False
        Else
            result = True
        End If
        If result AndAlso rs IsNot Nothing Then
            Contract = New GPaylaterLinearContract
            initWithResult(rs, Contract)
        End If

        If Not result Then
            ' Failure is recorded as an info-level message 73 from MMessage, keyed by the two
            ' codes.
            GDI.Error.Init(MMessage, 73, 0, _
                           GBasic.GDeclaration.EErrorLevel.EInfo, _
                           "GMPaylaterNoLinearContract", "FindContract", _
                           CompanyCode.Value & " " & Code.Value, "", 0, "")
        End If
        ' The result set is closed whether or not the lookup succeeded.
        If rs IsNot Nothing Then
            rs.Close()
        End If
        FindContract = result
    End Function

    ''' <summary>
    ''' Only a negative RemainingCredit is priced. Zero or positive credit, a missing contract or a
    ''' missing price group returns Nothing, with PermissionNumberOfUnits 0 and Amount 0.
    ''' </summary>
    Public Function GetPaylaterData(ByVal Contract As GPaylaterLinearContract, ByVal PriceGroup As GData.GPriceGroup, _
                                    ByVal RemainingCredit As Integer, ByRef PermissionNumberOfUnits As Integer, _
                                    ByRef Amount As GBasic.GBDouble) As GBasic.GTicketCodeUsage
        Dim Ticket As GTicket
        Dim TicketMax As GTicket
        Dim UnitPrice As GBasic.GBDouble
        Dim Ratio As Integer

        PermissionNumberOfUnits = 0
        Amount = New GBasic.GBDouble(0)

        If Contract Is Nothing OrElse RemainingCredit >= 0 OrElse PriceGroup Is Nothing Then
            Return Nothing
        End If

        Ticket = New GTicket
        If Not GGlobal.GDI.FindTicketInPG(PriceGroup.CompanyCode, PriceGroup.Code, Contract.Ticket_CompanyCode, Contract.Ticket_Code, Contract.Ticket_MinUnit, Ticket) Then
            Ticket = Nothing
        End If
        ' The base ticket must be an hour-permission ticket with a non-null, non-zero unit count.
        ' Because the count is non-zero, the division below cannot fail.
        If Ticket Is Nothing OrElse Ticket.PermissionType <> GDeclaration.ETicketPermissionType.ETPTHour OrElse _
           Ticket.PermissionNumberOfUnits.Value = 0 OrElse Ticket.PermissionNumberOfUnits.LongIsNull Then
            Return Nothing
        End If

        UnitPrice = New GBasic.GBDouble(0)
        ' The price is read in the main currency at the current date. Without a price there is
        ' nothing to charge, so the method returns Nothing.
        If Not PriceGroup.FindPriceWithDate(Ticket, Ticket.MinUnit, GGlobal.GDI.MainCurrency.Code, New GBasic.GBDate(Date.Now), UnitPrice, False) Then
            Return Nothing
        End If

        ' Ratio is the number of whole tickets needed to cover the debt, rounded up. With
        ' RemainingCredit -130 and 60 units per ticket, 130 \ 60 = 2 and 130 Mod 60 = 10 > 0, so
        ' Ratio = 3. At a unit price of 4.00 this gives an Amount of 12.00 and 180 units.
        Ratio = (System.Math.Abs(RemainingCredit) \ Ticket.PermissionNumberOfUnits.Value) + IIf(System.Math.Abs(RemainingCredit) Mod Ticket.PermissionNumberOfUnits.Value > 0, 1, 0)
        Amount = New GBasic.GBDouble(UnitPrice.Value * Ratio)
        PermissionNumberOfUnits = Ticket.PermissionNumberOfUnits.Value * Ratio

        TicketMax = New GTicket
        ' When the price group belongs to a group, the maximum ticket must be linked to that group
        ' and also found in the price group. Otherwise only the price group lookup is used.
        If Not String.IsNullOrEmpty(PriceGroup.Group_CompanyCode.Value) AndAlso Not String.IsNullOrEmpty(PriceGroup.Group_Code.Value) Then
            ' The identifying fields are filled before FindLinkTicket, which receives this ticket
            ' to match against the group.
            TicketMax.CompanyCode.Value = Contract.Max_TicketCompanyCode.Value
            TicketMax.Code.Value = Contract.Max_TicketCode.Value
            TicketMax.MinUnit = Contract.Max_TicketMinUnit
            Dim Group As New GGroup
            If GGlobal.GDI.FindGroup(PriceGroup.Group_CompanyCode, PriceGroup.Group_Type, PriceGroup.Group_Code, Group) Then
                If Group.FindLinkTicket(TicketMax) Then
                    If Not GGlobal.GDI.FindTicketInPG(PriceGroup.CompanyCode, PriceGroup.Code, Contract.Max_TicketCompanyCode, Contract.Max_TicketCode, Contract.Max_TicketMinUnit, TicketMax) Then
                        TicketMax = Nothing
                    End If
                Else
                    TicketMax = Nothing
                End If
            Else
                TicketMax = Nothing
            End If
        Else
            If Not GGlobal.GDI.FindTicketInPG(PriceGroup.CompanyCode, PriceGroup.Code, Contract.Max_TicketCompanyCode, Contract.Max_TicketCode, Contract.Max_TicketMinUnit, TicketMax) Then
                TicketMax = Nothing
            End If
        End If

        Dim UnitPriceMax As New GBasic.GBDouble(0)
        ' The maximum ticket caps the charge. If its price is below the computed amount, that
        ' price is charged and exactly the owed units are granted. Continuing the example, a
        ' maximum price of 10.00 replaces 12.00, and the units become 130 instead of 180.
        If TicketMax IsNot Nothing AndAlso PriceGroup.FindPriceWithDate(TicketMax, TicketMax.MinUnit, GGlobal.GDI.MainCurrency.Code, New GBasic.GBDate(Date.Now), UnitPriceMax, False) Then
            If UnitPriceMax.Value < Amount.Value Then
                Amount.Value = UnitPriceMax.Value
                PermissionNumberOfUnits = System.Math.Abs(RemainingCredit)
            End If
        End If

        ' The returned usage always names the base ticket, even when the maximum ticket's price
        ' was applied.
        Return New GBasic.GTicketCodeUsage(Ticket.CompanyCode.Value, Ticket.Code.Value, Ticket.MinUnit)

    End Function

    ''' <summary>
    ''' Reads only the current row, and the caller moves the cursor. The two MinUnit fields are
    ''' assigned straight from the column values, and Option Strict Off allows this implicit
    ''' conversion.
    ''' </summary>
    Private Sub initWithResult(ByVal result As GBasic.GMDBResultSet, ByRef contract As GPaylaterLinearContract)

        contract.CompanyCode.SQLToVB(result.rdoColumns("CompanyCode").Value)
        contract.Code.SQLToVB(result.rdoColumns("Code").Value)
        contract.Label.SQLToVB(result.rdoColumns("Label").Value)
        contract.InsertDate.SQLToVB(result.rdoColumns("InsertDate").Value)
        contract.UpdateDate.SQLToVB(result.rdoColumns("UpdateDate").Value)
        contract.Ticket_CompanyCode.SQLToVB(result.rdoColumns("Ticket_CompanyCode").Value)
        contract.Ticket_Code.SQLToVB(result.rdoColumns("Ticket_Code").Value)
        contract.Ticket_MinUnit = result.rdoColumns("Ticket_MinUnit").Value
        contract.Max_TicketCompanyCode.SQLToVB(result.rdoColumns("Max_TicketCompanyCode").Value)
        contract.Max_TicketCode.SQLToVB(result.rdoColumns("Max_TicketCode").Value)
        contract.Max_TicketMinUnit = result.rdoColumns("Max_TicketMinUnit").Value

    End Sub

End Class
