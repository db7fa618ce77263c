' Reads, writes and deletes rows of the Unit table, fills customer types and units from query
' rows, rebuilds ticket labels, and inserts new tickets. Every write builds its SQL text by
' joining the values' own SQL conversions, then runs it inside MDB. It starts and closes its own
' transaction only when GCommit is True; otherwise it joins the caller's transaction. Each method
' chains its steps through its Boolean result, so the first failure skips the later steps and
' leaves class, method and key details in GDI.Error. FindFirstUnit and FindNextUnit share the
' class-level UnitResult cursor, so FindFirstUnit must run before FindNextUnit.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports GBasic
Partial Friend Class GMTicket
    
    ''' <summary>
    ''' Copies one customer-type row into CustomerType. The text and date columns go through the
    ''' values' own SQLToVB conversions, while the integer columns are assigned directly.
    ''' </summary>
    Private Sub InitCustomerTypeFromResultSet(ByVal CustomerTypeResult As GMDBResultSet, ByRef CustomerType As GCustomerType)
        
        CustomerType.CompanyCode.SQLToVB(CustomerTypeResult.rdoColumns("CompanyCode").Value)
        CustomerType.Code.SQLToVB(CustomerTypeResult.rdoColumns("Code").Value)
        CustomerType.Label.SQLToVB(CustomerTypeResult.rdoColumns("Label").Value)
        ' A NULL age bound is stored as -1, so readers of AgeMin/AgeMax must treat -1 as "no limit
        ' given", not as an age.
        If CustomerTypeResult.rdoColumns("AgeMin").Value IsNot DBNull.Value Then
            CustomerType.AgeMin = CType(CustomerTypeResult.rdoColumns("AgeMin").Value, Integer)
        Else
            CustomerType.AgeMin = -1
        End If
        If CustomerTypeResult.rdoColumns("AgeMax").Value IsNot DBNull.Value Then
            CustomerType.AgeMax = CType(CustomerTypeResult.rdoColumns("AgeMax").Value, Integer)
        Else
            CustomerType.AgeMax = -1
        End If
        CustomerType.InsertDate.SQLToVB(CustomerTypeResult.rdoColumns("InsertDate").Value)
        CustomerType.UpdateDate.SQLToVB(CustomerTypeResult.rdoColumns("UpdateDate").Value)
        CustomerType.ExternalRef.SQLToVB(CustomerTypeResult.rdoColumns("ExternalRef").Value)
        ' This is assigned without conversion, which relies on Option Strict Off to convert the
        ' column value at run time.
        CustomerType.SortOrder = CustomerTypeResult.rdoColumns("SortOrder").Value
    End Sub
    
    ''' <summary>
    ''' Inserts one Unit row and returns True on success. InsertDate and UpdateDate are written
    ''' exactly as the caller set them.
    ''' </summary>
    Public Function AddNewUnit(ByVal Unit As GUnit, ByVal GCommit As Boolean) As Boolean
        Dim SQLQuery As String
        
        AddNewUnit = True
        
        SQLQuery = " INSERT INTO Unit (CompanyCode,Code,Label,RefUnit,NumberOfRefUnit,"
        SQLQuery = SQLQuery + "InsertDate,UpdateDate,ExternalRef)"
        
        SQLQuery = SQLQuery & " VALUES (" & Unit.CompanyCode.VBtoSQL
        SQLQuery = SQLQuery & "," & Unit.Code.VBtoSQL
        
        SQLQuery = SQLQuery & "," & Unit.Label.VBtoSQL
        
        ' Writes the numeric form of RefUnit, which InitUnitFromResultSet casts back to
        ' GDeclaration.ERefUnit.
        SQLQuery = SQLQuery & "," & CType(Unit.RefUnit, String)
        SQLQuery = SQLQuery & "," & Unit.NumberOfRefUnit.VBtoSQL
        
        SQLQuery = SQLQuery & "," & Unit.InsertDate.DateTimeVBtoSQL(MDB.BaseType)
        SQLQuery = SQLQuery & "," & Unit.UpdateDate.DateTimeVBtoSQL(MDB.BaseType)
        
        SQLQuery = SQLQuery + "," + Unit.ExternalRef.VBtoSQL
        
        SQLQuery = SQLQuery & ")"
        
        ' With GCommit False the caller owns the transaction. The result stays True, so the insert
        ' always runs, and nothing is committed or rolled back here.
        If GCommit Then AddNewUnit = MDB.BeginTransaction
        If AddNewUnit Then AddNewUnit = MDB.ExecuteQuery(SQLQuery)
        ' EndTransaction receives the outcome, so a failed insert closes the transaction it opened
        ' with that failure.
        If GCommit Then MDB.EndTransaction(AddNewUnit)
        
        If Not AddNewUnit Then
            GDI.Error.Class = "GMTicket"
            GDI.Error.Method = "AddNewUnit"
            GDI.Error.Info = Unit.CompanyCode.Value & " " & Unit.Code.Value
        End If
    End Function
    
    ''' <summary>
    ''' Updates the unit found by CompanyCode and Code. The key columns and InsertDate are never
    ''' changed, so a unit cannot be renamed through this method.
    ''' </summary>
    Public Function UpdateUnit(ByVal Unit As GUnit, ByVal GCommit As Boolean) As Boolean
        Dim SQLQuery As String
        
        UpdateUnit = True
        
        SQLQuery = " UPDATE Unit SET"
        SQLQuery = SQLQuery + " Label = " + Unit.Label.VBtoSQL
        SQLQuery = SQLQuery + ", RefUnit = " & CType(Unit.RefUnit, String)
        SQLQuery = SQLQuery + ", NumberOfRefUnit = " & Unit.NumberOfRefUnit.VBtoSQL
        SQLQuery = SQLQuery & ", UpdateDate = " & Unit.UpdateDate.DateTimeVBtoSQL(MDB.BaseType)
        SQLQuery = SQLQuery + ",ExternalRef=" + Unit.ExternalRef.VBtoSQL
        
        ' VBtoSQLEgal supplies the comparison as well as the value, which is why it is appended
        ' straight after the column name.
        SQLQuery = SQLQuery & " WHERE CompanyCode" & Unit.CompanyCode.VBtoSQLEgal
        SQLQuery = SQLQuery & " AND Code" & Unit.Code.VBtoSQLEgal
        
        If GCommit Then UpdateUnit = MDB.BeginTransaction
        If UpdateUnit Then UpdateUnit = MDB.ExecuteQuery(SQLQuery)
        If GCommit Then MDB.EndTransaction(UpdateUnit)
        
        If Not UpdateUnit Then
            GDI.Error.Class = "GMTicket"
            GDI.Error.Method = "UpdateUnit"
            GDI.Error.Info = Unit.CompanyCode.Value & " " & Unit.Code.Value
        End If
    End Function
    
    ''' <summary>
    ''' Removes a unit together with what depends on it, in this order: the unit's localized labels,
    ''' the localized labels of validity type, the unit's validities, and then the Unit row. Each
    ''' step runs only if the previous one succeeded.
    ''' </summary>
    Public Function DeleteUnit(ByVal Unit As GUnit, ByVal GCommit As Boolean) As Boolean
        Dim SQLQuery As String
        
        DeleteUnit = True
        If GCommit Then DeleteUnit = MDB.BeginTransaction
        ' The nested calls pass False so they run inside this method's transaction (or the
        ' caller's) instead of committing on their own.
        If DeleteUnit Then DeleteUnit = MLocalizedLabel.DeleteAll(Unit.CompanyCode, Unit.Code, 0, GDeclaration.ELocalizationObjectType.EUnit, False)
        If DeleteUnit Then DeleteUnit = MLocalizedLabel.DeleteAll(Unit.CompanyCode, Unit.Code, GDeclaration.ELocalizationObjectType.EValidity, False)
        If DeleteUnit Then DeleteUnit = GGlobal.MTicket.DeleteValidities(Unit.CompanyCode, Unit.Code, False)
        
        SQLQuery = "DELETE FROM Unit"
        SQLQuery = SQLQuery & " WHERE CompanyCode" & Unit.CompanyCode.VBtoSQLEgal
        SQLQuery = SQLQuery & " AND Code" & Unit.Code.VBtoSQLEgal
        
        ' The DELETE text is built even after an earlier failure, but it is executed only if every
        ' dependent delete succeeded.
        If DeleteUnit Then DeleteUnit = MDB.ExecuteQuery(SQLQuery)
        
        If GCommit Then MDB.EndTransaction(DeleteUnit)
        
        If Not DeleteUnit Then
            GDI.Error.Class = "GMTicket"
            GDI.Error.Method = "DeleteUnit"
            GDI.Error.Info = Unit.CompanyCode.Value & " " & Unit.Code.Value
        End If
    End Function
    
    ''' <summary>
    ''' Loads the unit with this key into Unit. The call succeeds only when the query returns
    ''' exactly one row. On failure Unit is left untouched.
    ''' </summary>
    Public Function FindUnit(ByVal CompanyCode As GBString, ByVal Code As GBString, ByRef Unit As GUnit) As Boolean
        Dim SQLQuery As String
        Dim UnitResult As GMDBResultSet = Nothing
        Dim NumRows As Integer
        
        SQLQuery = " SELECT CompanyCode,Code,Label,RefUnit,NumberOfRefUnit,InsertDate,UpdateDate,ExternalRef"
        SQLQuery = SQLQuery & " FROM Unit "
        
        SQLQuery = SQLQuery & " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal
        SQLQuery = SQLQuery & " AND Code" & Code.VBtoSQLEgal
        
        FindUnit = MDB.ExecuteQueryWithResult(SQLQuery, UnitResult, NumRows)
        
        If FindUnit Then
            ' Zero rows and several rows are both errors. GDI.Error.Init records message 5/2 at
            ' error level, with the company code and code joined together.
            If NumRows <> 1 Then
                GDI.Error.Init(MMessage, 5, 2, GBasic.GDeclaration.EErrorLevel.ELError, "GMTicket", "FindUnit", CompanyCode.Value & Code.Value, "", 0, "")
                FindUnit = False
            Else
                InitUnitFromResultSet(UnitResult, Unit)
            End If
        End If
        
        ' The null-conditional close covers the case where the query failed and never produced a
        ' result set.
        UnitResult?.Close()
    End Function
    
    ''' <summary>
    ''' Returns every unit whose ExternalRef matches, since that column is not treated as a key. The
    ''' result is an empty collection when no row matches, and Nothing when the query itself fails,
    ''' because the return variable is then never assigned.
    ''' </summary>
    Public Function FindUnitByExternalRef(ByVal ExternalRef As GBString) As GGenericCollection(Of GUnit)
        Dim SQLQuery As String
        Dim UnitResult As GMDBResultSet = Nothing
        Dim NumRows As Integer
        
        SQLQuery = " SELECT CompanyCode,Code,Label,RefUnit,NumberOfRefUnit,InsertDate,UpdateDate,ExternalRef"
        SQLQuery = SQLQuery & " FROM Unit "
        
        SQLQuery = SQLQuery & " WHERE ExternalRef" & ExternalRef.VBtoSQLEgal
        
        If MDB.ExecuteQueryWithResult(SQLQuery, UnitResult, NumRows) Then
            FindUnitByExternalRef = New GGenericCollection(Of GUnit)
            Do While Not UnitResult.EOF
                ' A new GUnit is made for each row; reusing one instance would fill the collection
                ' with repeated references to the last row.
                Dim Unit As GUnit = New GUnit
                InitUnitFromResultSet(UnitResult, Unit)
                FindUnitByExternalRef.Add(Unit, Nothing, Nothing, Nothing)
                UnitResult.MoveNext()
            Loop
        End If
        
        UnitResult?.Close()
        
        Return FindUnitByExternalRef
    End Function
    
    ''' <summary>
    ''' Opens the shared UnitResult cursor over the company's units ordered by Code and loads the
    ''' first row into Unit. Company.ConfigCodeToSQLEgal builds the company condition from
    ''' WithSuppliers.
    ''' </summary>
    Public Function FindFirstUnit(ByVal Company As GCompany, ByVal WithSuppliers As Boolean, ByRef Unit As GUnit) As Boolean
        Dim SQLQuery As String
        Dim NumRows As Integer
        
        SQLQuery = " SELECT CompanyCode,Code,Label,RefUnit,NumberOfRefUnit,InsertDate,UpdateDate,ExternalRef"
        SQLQuery = SQLQuery & " FROM Unit "
        
        SQLQuery = SQLQuery & " WHERE CompanyCode" & Company.ConfigCodeToSQLEgal(WithSuppliers)
        
        SQLQuery = SQLQuery & " ORDER BY Code"
        
        ' UnitResult here is the class-level field, not a local, so the result set stays open
        ' after return for FindNextUnit to continue.
        FindFirstUnit = MDB.ExecuteQueryWithResult(SQLQuery, UnitResult, NumRows)
        ' With no rows the cursor is closed at once and the call reports failure, so callers must
        ' not call FindNextUnit after a False result.
        If NumRows = 0 Then
            UnitResult?.Close()
            FindFirstUnit = False
        End If
        If FindFirstUnit Then InitUnitFromResultSet(UnitResult, Unit)
        
        If Not FindFirstUnit Then
            GDI.Error.Class = "GMTicket"
            GDI.Error.Method = "FindFirstUnit"
            GDI.Error.Info = Company.Code.Value
        End If
    End Function
    
    ''' <summary>
    ''' Advances the cursor opened by FindFirstUnit and loads the next row into Unit. It moves
    ''' before reading because FindFirstUnit already used the current row.
    ''' </summary>
    Public Function FindNextUnit(ByRef Unit As GUnit) As Boolean
        FindNextUnit = True
        
        UnitResult.MoveNext()
        ' At the end the cursor is closed and False is returned with Unit unchanged. A loop
        ' therefore ends as soon as this returns False.
        If UnitResult.EOF Then
            FindNextUnit = False
            UnitResult.Close()
        End If
        If FindNextUnit Then
            InitUnitFromResultSet(UnitResult, Unit)
        End If
    End Function
    
    ''' <summary>
    ''' Fills Unit from the current row of either cursor.
    ''' </summary>
    Private Sub InitUnitFromResultSet(ByVal UnitResult As GMDBResultSet, ByRef Unit As GUnit)
        
        Unit.CompanyCode.SQLToVB(UnitResult.rdoColumns("CompanyCode").Value)
        Unit.Code.SQLToVB(UnitResult.rdoColumns("Code").Value)
        
        Unit.Label.SQLToVB(UnitResult.rdoColumns("Label").Value)
        ' RefUnit and NumberOfRefUnit are converted with CType rather than SQLToVB, so these two
        ' columns must hold non-NULL values for the conversion to succeed.
        Unit.RefUnit = CType(UnitResult.rdoColumns("RefUnit").Value, GDeclaration.ERefUnit)
        Unit.NumberOfRefUnit.Value = CType(UnitResult.rdoColumns("NumberOfRefUnit").Value, Double)
        
        Unit.InsertDate.SQLToVB(UnitResult.rdoColumns("InsertDate").Value)
        Unit.UpdateDate.SQLToVB(UnitResult.rdoColumns("UpdateDate").Value)
        Unit.ExternalRef.SQLToVB(UnitResult.rdoColumns("ExternalRef").Value)
    End Sub
    
    ''' <summary>
    ''' Recomputes each ticket's label from its product type, customer type and unit (or validity)
    ''' labels, and saves the ticket. An empty collection returns True without opening a
    ''' transaction. The first failed lookup or update stops the loop.
    ''' </summary>
    Public Function RebuildAllTicketsLabels(ByVal Tickets As GCollectionGTicket, ByVal GCommit As Boolean) As Boolean
        ' These lookup targets are reused for every ticket; each successful Find overwrites them
        ' before they are read.
        Dim Validity As GValidity = New GValidity
        Dim CustomerType As GCustomerType = New GCustomerType
        Dim ProductType As GProductType = New GProductType
        Dim Unit As GUnit = New GUnit
        Dim UnitLabel As String = ""

        RebuildAllTicketsLabels = True

        If Tickets.Count > 0 Then

            If GCommit Then RebuildAllTicketsLabels = MDB.BeginTransaction

            For Each Ticket As GTicket In Tickets
                If RebuildAllTicketsLabels Then RebuildAllTicketsLabels = GDI.FindCustomerType(Ticket.CustomerType_CompanyCode, Ticket.CustomerType_Code, CustomerType)
                If RebuildAllTicketsLabels Then RebuildAllTicketsLabels = GDI.FindProductType(Ticket.ProductType_CompanyCode, Ticket.ProductType_Code, ProductType)
                If RebuildAllTicketsLabels Then
                    ' A validity matching the ticket's unit and MinUnit supplies the unit part of
                    ' the label. Failing to find one is not an error: the unit's own label is used
                    ' instead, and only that unit lookup can fail the rebuild.
                    If GDI.FindValidity(Ticket.Unit_CompanyCode, Ticket.Unit_Code, Ticket.MinUnit, Validity) Then
                        UnitLabel = Validity.Label.Value
                    Else
                        If RebuildAllTicketsLabels Then RebuildAllTicketsLabels = GDI.FindUnit(Ticket.Unit_CompanyCode, Ticket.Unit_Code, Unit)
                        If RebuildAllTicketsLabels Then UnitLabel = Unit.Label.Value
                    End If
                End If
                If RebuildAllTicketsLabels Then
                    ' The label is product type, customer type and unit label separated by single
                    ' spaces. For example, "Day", "Adult" and "2 days" give "Day Adult 2 days".
                    Ticket.Label.Value = ProductType.Label.Value & " " & CustomerType.Label.Value & " " + UnitLabel
                    ' Update(False) keeps each ticket save inside the transaction opened above, so
                    ' with GCommit True all tickets are saved or none are.
                    RebuildAllTicketsLabels = Ticket.Update(False)
                End If
                If (Not RebuildAllTicketsLabels) Then Exit For
            Next

            If GCommit Then MDB.EndTransaction(RebuildAllTicketsLabels)
        End If
    End Function
    
    ''' <summary>
    ''' Inserts a ticket as two rows: the Ticket row itself, and its ParamTicket settings under
    ''' GDI.ReservedPriceGroup. With GCommit True both rows are written in one transaction.
    ''' </summary>
    Public Function AddNewTicket(ByVal Ticket As GTicket, ByVal GCommit As Boolean) As Boolean
        Dim SQLQuery As String

        AddNewTicket = True

        ' The column lists here and in ParamTicket below must stay in the same order as the values
        ' appended after them, because the values are matched by position only.
        SQLQuery = " INSERT INTO Ticket (CompanyCode,Code,MinUnit,MaxUnit,Type,Label,InsertDate,UpdateDate,"
        SQLQuery = SQLQuery & "ProductType_CompanyCode,ProductType_Code,CustomerType_CompanyCode,CustomerType_Code,"
        SQLQuery = SQLQuery & "Unit_CompanyCode,Unit_Code,UsedForStock,SortOrder)"

        SQLQuery = SQLQuery & " VALUES (" & Ticket.CompanyCode.VBtoSQL
        SQLQuery = SQLQuery & "," & Ticket.Code.VBtoSQL
        ' MinUnit, MaxUnit and TType are written in the numeric form produced by CType to String.
        SQLQuery = SQLQuery & "," & CType(Ticket.MinUnit, String)
        SQLQuery = SQLQuery & "," & CType(Ticket.MaxUnit, String)
        SQLQuery = SQLQuery & "," & CType(Ticket.TType, String)
        SQLQuery = SQLQuery & "," & Ticket.Label.VBtoSQL
        SQLQuery = SQLQuery & "," & Ticket.InsertDate.DateTimeVBtoSQL(MDB.BaseType)
        SQLQuery = SQLQuery & "," & Ticket.UpdateDate.DateTimeVBtoSQL(MDB.BaseType)
        SQLQuery = SQLQuery & "," & Ticket.ProductType_CompanyCode.VBtoSQL
        SQLQuery = SQLQuery & "," & Ticket.ProductType_Code.VBtoSQL
        SQLQuery = SQLQuery & "," & Ticket.CustomerType_CompanyCode.VBtoSQL
        SQLQuery = SQLQuery & "," & Ticket.CustomerType_Code.VBtoSQL
        SQLQuery = SQLQuery & "," & Ticket.Unit_CompanyCode.VBtoSQL
        SQLQuery = SQLQuery & "," & Ticket.Unit_Code.VBtoSQL
        SQLQuery = SQLQuery & "," & Ticket.UsedForStock.VBtoSQL(MDB.BaseType)
        ' SortOrder is concatenated without SQL conversion, so its plain string form goes into the
        ' statement.
        SQLQuery = SQLQuery & "," & Ticket.SortOrder
        SQLQuery = SQLQuery & ")"

        If GCommit Then AddNewTicket = MDB.BeginTransaction
        If AddNewTicket Then AddNewTicket = MDB.ExecuteQuery(SQLQuery)

        ' The ParamTicket statement replaces SQLQuery only after the Ticket insert succeeded. The
        ' execution below is guarded by the same result, so the settings row is never written
        ' without its ticket.
        If AddNewTicket Then
            SQLQuery = "INSERT INTO ParamTicket (CompanyCode,PriceGroup_CompanyCode,PriceGroup_Code,"
            SQLQuery = SQLQuery & "Ticket_CompanyCode,Ticket_Code,Ticket_MinUnit,ValidityDateType,Duration,"
            SQLQuery = SQLQuery & "DurationUnit,WithoutUsage,ValidityDate,EndSeason,Printable,OnePrinting,Duplicate,"
            SQLQuery = SQLQuery & "PriceMode,Tax_CompanyCode,TaxCode,DefaultPrice,ProrataPrice,Discount,Valid,VariableSupport,"
            SQLQuery = SQLQuery & "Calendar_CompanyCode,Calendar_Code,Calendar_Type,SaleValidityRule,"
            SQLQuery = SQLQuery & "Support_CompanyCode,Support_Code,CRetraining,CRetrainingType,"
            SQLQuery = SQLQuery & "CDuplicate,CSupport_CompanyCode,CSupport_Code,CVariableSupport,"
            SQLQuery = SQLQuery & "RefundTicket_CompanyCode,RefundTicket_Code,RefundTicket_MinUnit,"
            SQLQuery = SQLQuery & "ReloadGroupTicket_CompanyCode,ReloadGroupTicket_Code, PermissionType, PermissionNumberOfUnits,"
            SQLQuery = SQLQuery & "DuplicatePrintingFormat_Code,DuplicatePrintingFormat_CompanyCode,ExternalRef,DepositAllowed,B2CRequired,"
            SQLQuery = SQLQuery & "PaylaterContractOver_CompanyCode,PaylaterContractOver_Code,PaylaterContractOver_Type,PaylaterContractRefund_CompanyCode,"
            SQLQuery = SQLQuery & "PaylaterContractRefund_Code,PaylaterContractRefund_Type,LinkedCancelable,TomorrowSaleAllowed,DepositRequired)"
            SQLQuery = SQLQuery & " VALUES (" & Ticket.CompanyCode.VBtoSQL
            ' The ticket's company code fills both CompanyCode and PriceGroup_CompanyCode, and
            ' again Ticket_CompanyCode two values later, so the settings row always belongs to the
            ' ticket's own company.
            SQLQuery = SQLQuery & "," & Ticket.CompanyCode.VBtoSQL
            SQLQuery = SQLQuery & "," & GDI.ReservedPriceGroup.VBtoSQL
            SQLQuery = SQLQuery & "," & Ticket.CompanyCode.VBtoSQL
            SQLQuery = SQLQuery & "," & Ticket.Code.VBtoSQL
            ' Ticket_MinUnit repeats the ticket's MinUnit, linking this row to the Ticket row
            ' through the full key of company, code and MinUnit.
            SQLQuery = SQLQuery & "," & CType(Ticket.MinUnit, String)
            SQLQuery = SQLQuery & "," & CType(Ticket.ValidityDateType, String)
            SQLQuery = SQLQuery & "," & Ticket.Duration.VBtoSQL
            SQLQuery = SQLQuery & "," & CType(Ticket.DurationUnit, String)
            SQLQuery = SQLQuery & "," & Ticket.WithoutUsage.VBtoSQL(MDB.BaseType)
            SQLQuery = SQLQuery & "," & Ticket.ValidityDate.DateVBtoSQL(MDB.BaseType)
            SQLQuery = SQLQuery & "," & Ticket.EndSeason.VBtoSQL(MDB.BaseType)
            SQLQuery = SQLQuery & "," & Ticket.Printable.VBtoSQL(MDB.BaseType)
            SQLQuery = SQLQuery & "," & Ticket.OnePrinting.VBtoSQL(MDB.BaseType)
            SQLQuery = SQLQuery & "," & Ticket.Duplicate.VBtoSQL(MDB.BaseType)
            SQLQuery = SQLQuery & "," & CType(Ticket.PriceMode, String)
            SQLQuery = SQLQuery & "," & Ticket.Tax_CompanyCode.VBtoSQL
            SQLQuery = SQLQuery & "," & Ticket.TaxCode.VBtoSQL
            SQLQuery = SQLQuery & "," & Ticket.DefaultPrice.VBtoSQL(MDB.BaseType)
            SQLQuery = SQLQuery & "," & Ticket.ProrataPrice.VBtoSQL(MDB.BaseType)
            SQLQuery = SQLQuery & "," & Ticket.Discount.VBtoSQL(MDB.BaseType)
            SQLQuery = SQLQuery & "," & Ticket.Valid.VBtoSQL(MDB.BaseType)
            SQLQuery = SQLQuery & "," & Ticket.VariableSupport.VBtoSQL(MDB.BaseType)
            SQLQuery = SQLQuery & "," & Ticket.Calendar_CompanyCode.VBtoSQL
            SQLQuery = SQLQuery & "," & Ticket.Calendar_Code.VBtoSQL
            SQLQuery = SQLQuery & "," & Ticket.Calendar_Type.VBtoSQL
            SQLQuery = SQLQuery & "," & CType(Ticket.SaleValidityRule, String)
            SQLQuery = SQLQuery & "," & Ticket.Support_CompanyCode.VBtoSQL
            SQLQuery = SQLQuery & "," & Ticket.Support_Code.VBtoSQL
            SQLQuery = SQLQuery & "," & Ticket.CRetraining.VBtoSQL(MDB.BaseType)
            SQLQuery = SQLQuery & "," & CType(Ticket.CRetrainingType, String)
            SQLQuery = SQLQuery & "," & Ticket.CDuplicate.VBtoSQL(MDB.BaseType)
            SQLQuery = SQLQuery & "," & Ticket.CSupport_CompanyCode.VBtoSQL
            SQLQuery = SQLQuery & "," & Ticket.CSupport_Code.VBtoSQL
            SQLQuery = SQLQuery & "," & Ticket.CVariableSupport.VBtoSQL(MDB.BaseType)
            SQLQuery = SQLQuery & "," & Ticket.RefundTicket_CompanyCode.VBtoSQL
            SQLQuery = SQLQuery & "," & Ticket.RefundTicket_Code.VBtoSQL
            SQLQuery = SQLQuery & "," & Ticket.RefundTicket_MinUnit.VBtoSQL
            SQLQuery = SQLQuery & "," & Ticket.ReloadGroupTicket_CompanyCode.VBtoSQL
            SQLQuery = SQLQuery & "," & Ticket.ReloadGroupTicket_Code.VBtoSQL
            SQLQuery = SQLQuery & "," & CType(Ticket.PermissionType, String)
            SQLQuery = SQLQuery & "," & Ticket.PermissionNumberOfUnits.VBtoSQL
            SQLQuery = SQLQuery & "," & Ticket.DuplicatePrintingFormat_Code.VBtoSQL
            SQLQuery = SQLQuery & "," & Ticket.DuplicatePrintingFormat_CompanyCode.VBtoSQL
            SQLQuery = SQLQuery & "," & Ticket.ExternalRef.VBtoSQL
            SQLQuery = SQLQuery & "," & Ticket.DepositAllowed.VBtoSQL(MDB.BaseType)
            SQLQuery = SQLQuery & "," & Ticket.B2CRequired.VBtoSQL(MDB.BaseType)
            SQLQuery = SQLQuery & "," & Ticket.PaylaterContractOver_CompanyCode.VBtoSQL
            SQLQuery = SQLQuery & "," & Ticket.PaylaterContractOver_Code.VBtoSQL
            SQLQuery = SQLQuery & "," & CType(Ticket.PaylaterContractOver_Type, String)
            SQLQuery = SQLQuery & "," & Ticket.PaylaterContractRefund_CompanyCode.VBtoSQL
            SQLQuery = SQLQuery & "," & Ticket.PaylaterContractRefund_Code.VBtoSQL
            SQLQuery = SQLQuery & "," & CType(Ticket.PaylaterContractRefund_Type, String)
            SQLQuery = SQLQuery & "," & Ticket.LinkedCancelable.VBtoSQL(MDB.BaseType)
            SQLQuery = SQLQuery & "," & Ticket.TomorrowSaleAllowed.VBtoSQL(MDB.BaseType)
            SQLQuery = SQLQuery & "," & Ticket.DepositRequired.VBtoSQL(MDB.BaseType)
            SQLQuery = SQLQuery & ")"
        End If

        If AddNewTicket Then AddNewTicket = MDB.ExecuteQuery(SQLQuery)

        If GCommit Then MDB.EndTransaction(AddNewTicket)

        If Not AddNewTicket Then
            GDI.Error.Class = "GMTicket"
            GDI.Error.Method = "AddNewTicket"
            ' Str puts a leading space before a non-negative number, so MinUnit 3 with codes "C1"
            ' and "T1" gives "C1 T1  3", with two spaces before the 3.
            GDI.Error.Info = Ticket.CompanyCode.Value + " " + Ticket.Code.Value + " " + Str(Ticket.MinUnit)
        End If
    End Function
End Class
