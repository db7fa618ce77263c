' Stores and reads non-linear paylater contracts and the tickets linked to them, by building SQL
' text and running it through MDB. Each write method takes GCommit: when it is True the method
' opens its own transaction with MDB.BeginTransaction and closes it with
' MDB.EndTransaction(ReturnCode); when it is False the statements run inside whatever transaction
' the caller holds. On failure most methods record the class, the method name and the contract key
' on GDI.Error before returning False. Links live in PaylaterNoLinearTicket, keyed by the contract
' key plus the ticket company code, code and MinUnit. GetPaylaterData reads those links, prices
' each ticket in a price group and picks an hourly ticket for a credit deficit.
Option Strict Off
Option Explicit On

Imports System.Collections.Generic

Friend Class GMPaylaterNoLinearContract
  Private Const MyDomain As GDeclaration.EGDDomain = GDeclaration.EGDDomain.EGDDGMPaylaterNoLinearContract

#Region "Method and Function"
  ''' <summary>
  ''' Inserts one contract row whose InsertDate and UpdateDate are both set to the current time.
  ''' </summary>
  Public Function AddNewContract(Contract As GPaylaterNoLinearContract, GCommit As Boolean) As Boolean
    Dim ReturnCode As Boolean
    Dim Request As String
    Dim InsertDate As GBasic.GBDate

    ReturnCode = True
    ' A single timestamp feeds both date columns, so a new row always has InsertDate equal to
    ' UpdateDate.
    InsertDate = New GBasic.GBDate(DateTime.Now)

    Request = " INSERT INTO PaylaterNoLinear (CompanyCode,Code,Label,InsertDate,UpdateDate)"
    Request = Request & " VALUES (" & Contract.CompanyCode.VBtoSQL
    Request = Request & "," & Contract.Code.VBtoSQL
    Request = Request & "," & Contract.Label.VBtoSQL
    Request = Request & "," & InsertDate.DateTimeVBtoSQL(MDB.BaseType)
    Request = Request & "," & InsertDate.DateTimeVBtoSQL(MDB.BaseType)
    Request = Request & ")"

    ' ReturnCode starts True, so when GCommit is False the insert runs directly. When GCommit is
    ' True, a failed BeginTransaction skips the insert entirely.
    If GCommit Then ReturnCode = MDB.BeginTransaction
    If ReturnCode Then ReturnCode = MDB.ExecuteQuery(Request)
    ' EndTransaction receives the query outcome, so the transaction opened above closes according
    ' to whether the insert succeeded.
    If GCommit Then MDB.EndTransaction(ReturnCode)

    If Not ReturnCode Then
      GDI.Error.Class = Me.GetType.FullName
      GDI.Error.Method = System.Reflection.MethodInfo.GetCurrentMethod.Name
      GDI.Error.Info = Contract.CompanyCode.Value & " - " & Contract.Code.Value
    End If
    AddNewContract = ReturnCode
  End Function

  Public Function UpdateContract(Contract As GPaylaterNoLinearContract, GCommit As Boolean) As Boolean
    Dim ReturnCode As Boolean
    Dim Request As String
    Dim UpdateDate As GBasic.GBDate

    ReturnCode = True
    UpdateDate = New GBasic.GBDate(DateTime.Now)

    ' Only Label and UpdateDate are written. The key columns select the row and are never changed here.
    Request = "UPDATE PaylaterNoLinear SET" & " Label=" & Contract.Label.VBtoSQL
    Request = Request & ",UpdateDate=" & UpdateDate.DateTimeVBtoSQL(MDB.BaseType)
    ' VBtoSQLEgal supplies the comparison operator together with the value, which is why no "="
    ' follows the column name here or in the other WHERE clauses.
    Request = Request & " WHERE CompanyCode" & Contract.CompanyCode.VBtoSQLEgal
    Request = Request & " AND Code" & Contract.Code.VBtoSQLEgal

    If GCommit Then ReturnCode = MDB.BeginTransaction
    If ReturnCode Then ReturnCode = MDB.ExecuteQuery(Request)
    If GCommit Then MDB.EndTransaction(ReturnCode)

    If Not ReturnCode Then
      GDI.Error.Class = Me.GetType.FullName
      GDI.Error.Method = System.Reflection.MethodInfo.GetCurrentMethod.Name
      GDI.Error.Info = Contract.CompanyCode.Value & " - " & Contract.Code.Value
    End If
    UpdateContract = ReturnCode
  End Function

  ''' <summary>
  ''' Removes the contract's ticket links first and the contract row second. The second delete runs
  ''' only if the first succeeded, and with GCommit both share one transaction.
  ''' </summary>
  Public Function DeleteContract(Contract As GPaylaterNoLinearContract, GCommit As Boolean) As Boolean
    Dim ReturnCode As Boolean
    Dim Request As String

    ReturnCode = True
    If GCommit Then ReturnCode = MDB.BeginTransaction

    If ReturnCode Then
      Request = "DELETE FROM PaylaterNoLinearTicket"
      Request = Request & " WHERE Contract_CompanyCode" & Contract.CompanyCode.VBtoSQLEgal
      Request = Request & " AND Contract_Code" & Contract.Code.VBtoSQLEgal

      ReturnCode = MDB.ExecuteQuery(Request)
    End If

    If ReturnCode Then
      Request = "DELETE FROM PaylaterNoLinear"
      Request = Request & " WHERE CompanyCode" & Contract.CompanyCode.VBtoSQLEgal
      Request = Request & " AND Code" & Contract.Code.VBtoSQLEgal

      ReturnCode = MDB.ExecuteQuery(Request)
    End If

    If GCommit Then MDB.EndTransaction(ReturnCode)

    If Not ReturnCode Then
      GDI.Error.Class = Me.GetType.FullName
      GDI.Error.Method = System.Reflection.MethodInfo.GetCurrentMethod.Name
      GDI.Error.Info = Contract.CompanyCode.Value & " - " & Contract.Code.Value
    End If
    DeleteContract = ReturnCode
  End Function

  ''' <summary>
  ''' Fills List with every contract whose CompanyCode matches the filter built by
  ''' Company.ConfigCodeToSQLEgal(WithSuppliers). List is replaced with a new collection before the
  ''' query, so the caller gets an empty list even when the query fails. No error details are
  ''' recorded here.
  ''' </summary>
  Public Function FindAllContracts(Company As GCompany, WithSuppliers As Boolean, ByRef List As GCollectionGAbstractGPaylaterContract) As Boolean
    Dim Request As String
    Dim Result As GBasic.GMDBResultSet
    Dim ReturnCode As Boolean
    Dim Contract As GPaylaterNoLinearContract

    Result = Nothing
    ReturnCode = True

    List = New GCollectionGAbstractGPaylaterContract

    Request = "SELECT CompanyCode,Code,Label,InsertDate,UpdateDate"
    Request = Request & " FROM PaylaterNoLinear "
    Request = Request & " WHERE CompanyCode" & Company.ConfigCodeToSQLEgal(WithSuppliers)

    ReturnCode = MDB.ExecuteQueryWithResultNoNbr(Request, Result)

    If ReturnCode Then
      If Result IsNot Nothing Then
        While Not Result.EOF
          ' A fresh object is created for each row, so every list entry is a separate instance.
          Contract = New GPaylaterNoLinearContract
          InitWithResult(Result, Contract)
          List.Add(Contract)
          Contract = Nothing
          Result.MoveNext()
        End While
      End If
    End If

    If Result IsNot Nothing Then Result.Close()
    FindAllContracts = ReturnCode
  End Function

  ''' <summary>
  ''' Succeeds only when exactly one row matches the two key values. Zero rows or several rows both
  ''' give False and initialise error message 75. In that case Contract is left as the caller passed
  ''' it.
  ''' </summary>
  Public Function FindContract(CompanyCode As GBasic.GBString, Code As GBasic.GBString, ByRef Contract As GPaylaterNoLinearContract) As Boolean
    Dim Request As String
    Dim Result As GBasic.GMDBResultSet
    Dim ReturnCode As Boolean
    Dim RowCount As Integer

    Result = Nothing
    ReturnCode = True

    Request = "SELECT CompanyCode,Code,Label,InsertDate,UpdateDate"
    Request = Request & " FROM PaylaterNoLinear "
    Request = Request & " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal
    Request = Request & " AND Code" & Code.VBtoSQLEgal

    ReturnCode = MDB.ExecuteQueryWithResult(Request, Result, RowCount)

    ' A successful query that finds no row still counts as a failure here, so callers can treat
    ' False as "not found".
    ReturnCode = ReturnCode AndAlso RowCount = 1

    If ReturnCode Then
      If Result IsNot Nothing Then
        Contract = New GPaylaterNoLinearContract
        InitWithResult(Result, Contract)
      End If
    Else
      GDI.Error.Init(MMessage, 75, 0, GBasic.GDeclaration.EErrorLevel.ELError, "GMPaylaterNoLinearContract", "FindContract", CompanyCode.Value & " " & Code.Value, "", 0, "")
    End If

    If Result IsNot Nothing Then Result.Close()
    FindContract = ReturnCode
  End Function

#End Region

#Region "Metier"
  ''' <summary>
  ''' Chooses the linked hourly ticket whose unit count best covers a negative RemainingCredit, and
  ''' returns its key along with the units and price. For example, with linked hour tickets of 30,
  ''' 60 and 120 units and RemainingCredit -45, the 60-unit ticket is returned with
  ''' PermissionNumberOfUnits 60. With RemainingCredit -200, no ticket reaches 200, so the 120-unit
  ''' ticket and its price are returned but PermissionNumberOfUnits is set to 200.
  ''' </summary>
  Public Function GetPaylaterData(Contract As GPaylaterNoLinearContract, PriceGroup As GPriceGroup, RemainingCredit As Integer, ByRef PermissionNumberOfUnits As Integer, ByRef Amount As GBasic.GBDouble) As GBasic.GTicketCodeUsage
    Dim Tickets As Dictionary(Of GBasic.GTicketCodeUsage, GTicket)
    Dim TicketKey As GBasic.GTicketCodeUsage, Ticket As GTicket, Price As GBasic.GBDouble
    Dim Hash As SortedList(Of Long, GBasic.GTicketCodeUsage), HashPrice As SortedList(Of Long, GBasic.GBDouble)

    ' Outputs are reset first, so every early Nothing return leaves 0 units and a zero amount.
    PermissionNumberOfUnits = 0
    Amount = New GBasic.GBDouble(0)

    If Contract Is Nothing Then Return Nothing
    ' Only a deficit (a negative credit) is handled; zero or a positive credit needs no ticket.
    If RemainingCredit >= 0 Then Return Nothing
    If PriceGroup Is Nothing Then Return Nothing

    Tickets = New Dictionary(Of GBasic.GTicketCodeUsage, GTicket)
    ' Nothing is returned both when the link query fails and when the contract has no linked
    ' tickets.
    If Not GetIncludedTickets(Contract, Tickets) OrElse Tickets.Count = 0 Then Return Nothing

    Hash = New SortedList(Of Long, GBasic.GTicketCodeUsage)
    HashPrice = New SortedList(Of Long, GBasic.GBDouble)

    For Each TicketKey In Tickets.Keys
      Ticket = New GTicket
      ' Tickets not found in the price group are skipped rather than ending the search.
      If Not GDI.FindTicketInPG(PriceGroup.CompanyCode, PriceGroup.Code, New GBasic.GBString(TicketKey.CompanyCode), New GBasic.GBString(TicketKey.Code), TicketKey.Usage, Ticket) Then Ticket = Nothing
      If Ticket IsNot Nothing Then
        ' Only hour-type tickets with a positive, non-null unit count and a current price in the
        ' main currency become candidates.
        If Ticket.PermissionType = GDeclaration.ETicketPermissionType.ETPTHour Then
          If Ticket.PermissionNumberOfUnits.Value > 0 AndAlso Not Ticket.PermissionNumberOfUnits.LongIsNull Then
            Price = New GBasic.GBDouble(0)
            If PriceGroup.FindPriceWithDate(Ticket, TicketKey.Usage, GDI.MainCurrency.Code, New GBasic.GBDate(DateTime.Now), Price, False) Then
              ' Both sorted lists are keyed by unit count. If two tickets have the same count, the
              ' one read later overwrites the earlier one in both lists, so only one ticket per
              ' count survives.
              Hash.Item(Ticket.PermissionNumberOfUnits.Value) = TicketKey
              HashPrice.Item(Ticket.PermissionNumberOfUnits.Value) = Price
            End If
          End If
        End If
      End If

    Next

    If Hash.Count = 0 Then Return Nothing

    ' The SortedList iterates keys in ascending order, so the first key reaching the absolute
    ' deficit is the smallest ticket that covers it.
    For Each LongTime As Long In Hash.Keys
      If LongTime >= Math.Abs(RemainingCredit) Then
        PermissionNumberOfUnits = LongTime
        Amount = HashPrice.Item(LongTime)
        Return Hash.Item(LongTime)
      End If
    Next

    PermissionNumberOfUnits = Math.Abs(RemainingCredit)
    ' Both lists always hold the same keys, so index Count-1 picks the largest unit count and its
    ' matching price.
    Amount = HashPrice.Values(Hash.Count - 1)
    Return Hash.Values(Hash.Count - 1)
  End Function
#End Region

#Region "InitWithResult"
  ''' <summary>
  ''' Copies the five contract columns of the current row by name, so any query feeding it must
  ''' select all of them.
  ''' </summary>
  Private Sub InitWithResult(result As GBasic.GMDBResultSet, ByRef contract As GPaylaterNoLinearContract)
    contract.CompanyCode.SQLToVB(result.rdoColumns("CompanyCode").Value)
    contract.Code.SQLToVB(result.rdoColumns("Code").Value)
    contract.Label.SQLToVB(result.rdoColumns("Label").Value)
    contract.InsertDate.SQLToVB(result.rdoColumns("InsertDate").Value)
    contract.UpdateDate.SQLToVB(result.rdoColumns("UpdateDate").Value)
  End Sub
#End Region

#Region "PaylaterNoLinearTicket"
  ''' <summary>
  ''' Adds one link row for the ticket identified by its company code, code and MinUnit. MinUnit is
  ''' concatenated as a bare number without quoting.
  ''' </summary>
  Public Function LinkTicket(Contract As GPaylaterNoLinearContract, Ticket As GTicket, GCommit As Boolean) As Boolean
    Dim ReturnCode As Boolean
    Dim Request As String

    ReturnCode = True

    If GCommit Then ReturnCode = MDB.BeginTransaction

    If ReturnCode Then
      Request = "INSERT INTO PaylaterNoLinearTicket (Contract_CompanyCode,Contract_Code,Ticket_CompanyCode, Ticket_Code,Ticket_MinUnit)"
      Request = Request & " VALUES (" & Contract.CompanyCode.VBtoSQL
      Request = Request & "," & Contract.Code.VBtoSQL
      Request = Request & "," & Ticket.CompanyCode.VBtoSQL
      Request = Request & "," & Ticket.Code.VBtoSQL
      Request = Request & "," & Ticket.MinUnit
      Request = Request & ")"

      ReturnCode = MDB.ExecuteQuery(Request)
    End If

    If GCommit Then MDB.EndTransaction(ReturnCode)

    If Not ReturnCode Then
      GDI.Error.Class = Me.GetType.FullName
      GDI.Error.Method = System.Reflection.MethodInfo.GetCurrentMethod.Name
      GDI.Error.Info = Contract.CompanyCode.Value & " - " & Contract.Code.Value
    End If
    LinkTicket = ReturnCode
  End Function

  ''' <summary>
  ''' Deletes only the link matching all five key values, so other links from the same contract to
  ''' the same ticket code with a different MinUnit are kept.
  ''' </summary>
  Public Function UnLinkTicket(Contract As GPaylaterNoLinearContract, Ticket As GTicket, GCommit As Boolean) As Boolean
    Dim ReturnCode As Boolean
    Dim Request As String

    ReturnCode = True

    If GCommit Then ReturnCode = MDB.BeginTransaction

    If ReturnCode Then
      Request = "DELETE FROM PaylaterNoLinearTicket"
      Request = Request & " WHERE Contract_CompanyCode" & Contract.CompanyCode.VBtoSQLEgal
      Request = Request & " AND Contract_Code" & Contract.Code.VBtoSQLEgal
      Request = Request & " AND Ticket_CompanyCode" & Ticket.CompanyCode.VBtoSQLEgal
      Request = Request & " AND Ticket_Code" & Ticket.Code.VBtoSQLEgal
      Request = Request & " AND Ticket_MinUnit=" & Ticket.MinUnit

      ReturnCode = MDB.ExecuteQuery(Request)
    End If

    If GCommit Then MDB.EndTransaction(ReturnCode)

    If Not ReturnCode Then
      GDI.Error.Class = Me.GetType.FullName
      GDI.Error.Method = System.Reflection.MethodInfo.GetCurrentMethod.Name
      GDI.Error.Info = Contract.CompanyCode.Value & " - " & Contract.Code.Value
    End If
    UnLinkTicket = ReturnCode
  End Function

  ''' <summary>
  ''' Loads every ticket linked to the contract into the tickets dictionary, keyed by company code,
  ''' code and MinUnit. An existing dictionary is cleared and reused, and a Nothing dictionary is
  ''' replaced with a new one.
  ''' </summary>
  Public Function GetIncludedTickets(contract As GPaylaterNoLinearContract, ByRef tickets As Dictionary(Of GBasic.GTicketCodeUsage, GTicket)) As Boolean
    Dim ReturnCode As Boolean
    Dim Request As String
    Dim Result As GBasic.GMDBResultSet
    Dim RowCount As Integer
    Result = Nothing
    RowCount = 0

    If tickets Is Nothing Then
      tickets = New Dictionary(Of GBasic.GTicketCodeUsage, GTicket)
    Else
      tickets.Clear()
    End If

    Request = "SELECT DISTINCT Ticket.*"
    Request = Request & " FROM Ticket, PaylaterNoLinearTicket"
    Request = Request & " WHERE PaylaterNoLinearTicket.Contract_CompanyCode" & contract.CompanyCode.VBtoSQLEgal
    Request = Request & " AND PaylaterNoLinearTicket.Contract_Code" & contract.Code.VBtoSQLEgal
    ' Joining on all three ticket key columns ties each link row to exactly the ticket row it
    ' names.
    Request = Request & " AND PaylaterNoLinearTicket.Ticket_CompanyCode=Ticket.CompanyCode"
    Request = Request & " AND PaylaterNoLinearTicket.Ticket_Code=Ticket.Code"
    Request = Request & " AND PaylaterNoLinearTicket.Ticket_MinUnit=Ticket.MinUnit"
    ' The ordering comes from GDI.OrderByClause for product data, so dictionary insertion order
    ' follows that sort.
    Request = Request & GDI.OrderByClause(GDI.CompanyCode, GDeclaration.EDataType.EDTProduct, "")

    ReturnCode = MDB.ExecuteQueryWithResult(Request, Result, RowCount)

    ' With Option Strict Off, the Integer RowCount converts to Boolean: zero rows becomes False. A
    ' contract without links therefore returns False and records error details, even though the
    ' query itself succeeded.
    ReturnCode = ReturnCode AndAlso RowCount
    If ReturnCode Then
      If Result IsNot Nothing Then
        While Not Result.EOF
          Dim Ticket As New GTicket
          InitTicket(Result, Ticket)
          ' Add would reject a repeated key, and DISTINCT keeps identical ticket rows from
          ' arriving twice.
          tickets.Add(New GBasic.GTicketCodeUsage(Ticket.CompanyCode.Value, Ticket.Code.Value, Ticket.MinUnit), Ticket)
          Result.MoveNext()
        End While
      End If
    Else
      GDI.Error.Class = Me.GetType.FullName
      GDI.Error.Method = System.Reflection.MethodInfo.GetCurrentMethod.Name
      GDI.Error.Info = contract.CompanyCode.Value & " - " & contract.Code.Value
    End If

    If Result IsNot Nothing Then Result.Close()
    GetIncludedTickets = ReturnCode
  End Function

  ''' <summary>
  ''' Removes every ticket link of the contract but keeps the contract row itself, unlike
  ''' DeleteContract.
  ''' </summary>
  Public Function DeleteAllLinkContract(Contract As GPaylaterNoLinearContract, GCommit As Boolean) As Boolean
    Dim Request As String
    Dim ReturnCode As Boolean

    ReturnCode = True

    If GCommit Then ReturnCode = MDB.BeginTransaction

    If ReturnCode Then
      Request = "DELETE FROM PaylaterNoLinearTicket"
      Request = Request & " WHERE Contract_CompanyCode" & Contract.CompanyCode.VBtoSQLEgal
      Request = Request & " AND Contract_Code" & Contract.Code.VBtoSQLEgal

      ReturnCode = MDB.ExecuteQuery(Request)
    End If

    If GCommit Then MDB.EndTransaction(ReturnCode)

    If Not ReturnCode Then
      GDI.Error.Class = Me.GetType.FullName
      GDI.Error.Method = System.Reflection.MethodInfo.GetCurrentMethod.Name
      GDI.Error.Info = Contract.CompanyCode.Value & " - " & Contract.Code.Value
    End If
    DeleteAllLinkContract = ReturnCode
  End Function

  ''' <summary>
  ''' Copies the ticket links of CopyContract onto Contract: CopyContract is the source being read,
  ''' and Contract receives the new rows. Links that Contract already has are not removed here.
  ''' </summary>
  Public Function CopyLinks(ByRef Contract As GPaylaterNoLinearContract, ByRef CopyContract As GPaylaterNoLinearContract, ByRef GCommit As Boolean) As Boolean
    Dim ReturnCode As Boolean
    Dim Request As String
    Dim Result As GBasic.GMDBResultSet
    Dim RowCount As Integer

    Result = Nothing
    ReturnCode = True

    ' The select and the inserts run only if the transaction opened; with GCommit False they run
    ' directly.
    If GCommit Then ReturnCode = MDB.BeginTransaction

    Request = " SELECT Ticket_CompanyCode,Ticket_Code,Ticket_MinUnit"
    Request = Request & " FROM PaylaterNoLinearTicket"
    Request = Request & " WHERE Contract_CompanyCode" & CopyContract.CompanyCode.VBtoSQLEgal
    Request = Request & " AND Contract_Code" & CopyContract.Code.VBtoSQLEgal

    If ReturnCode Then ReturnCode = MDB.ExecuteQueryWithResult(Request, Result, RowCount)

    If ReturnCode Then
      If Result IsNot Nothing Then
        Dim i As Int16, InsertRequest As String

        ' The loop is driven by RowCount from the select and stops at the first failed insert,
        ' leaving ReturnCode False for EndTransaction.
        For i = 0 To RowCount - 1
          InsertRequest = "INSERT INTO PaylaterNoLinearTicket (Contract_CompanyCode,Contract_Code,Ticket_CompanyCode,Ticket_Code,Ticket_MinUnit)"
          InsertRequest = InsertRequest & " VALUES (" & Contract.CompanyCode.VBtoSQL
          InsertRequest = InsertRequest & "," & Contract.Code.VBtoSQL
          ' Values read back from the result are text, so single quotes are doubled before
          ' re-quoting them into the insert.
          InsertRequest = InsertRequest & ",'" & Replace(Result.rdoColumns("Ticket_CompanyCode").Value & "", "'", "''") & "'"
          InsertRequest = InsertRequest & ",'" & Replace(Result.rdoColumns("Ticket_Code").Value & "", "'", "''") & "'"
          ' MinUnit is copied into the insert unquoted, in the same way LinkTicket writes it.
          InsertRequest = InsertRequest & "," & Result.rdoColumns("Ticket_MinUnit").Value
          InsertRequest = InsertRequest & ")"

          ReturnCode = MDB.ExecuteQuery(InsertRequest)
          Result.MoveNext()
          If Not ReturnCode Then Exit For
        Next
      End If
    End If

    If GCommit Then MDB.EndTransaction(ReturnCode)

    If Not ReturnCode Then
      GDI.Error.Class = Me.GetType.FullName
      GDI.Error.Method = System.Reflection.MethodInfo.GetCurrentMethod.Name
      GDI.Error.Info = Contract.CompanyCode.Value & " - " & Contract.Code.Value
    End If

    If Result IsNot Nothing Then Result.Close()
    CopyLinks = ReturnCode
  End Function
#End Region

#Region "Ticket"
  ''' <summary>
  ''' Maps the Ticket.* columns of the current row, including MinUnit, MaxUnit, Type and SortOrder.
  ''' The query that feeds it must return all of these column names.
  ''' </summary>
  Private Sub InitTicket(productResult As GBasic.GMDBResultSet, ByRef Ticket As GTicket)
    Ticket.CompanyCode.SQLToVB(productResult.rdoColumns("CompanyCode").Value)
    Ticket.Code.SQLToVB(productResult.rdoColumns("Code").Value)
    Ticket.MinUnit = productResult.rdoColumns("MinUnit").Value
    Ticket.MaxUnit = productResult.rdoColumns("MaxUnit").Value
    Ticket.TType = productResult.rdoColumns("Type").Value
    Ticket.Label.SQLToVB(productResult.rdoColumns("Label").Value)
    Ticket.InsertDate.SQLToVB(productResult.rdoColumns("InsertDate").Value)
    Ticket.UpdateDate.SQLToVB(productResult.rdoColumns("UpdateDate").Value)
    Ticket.ProductType_CompanyCode.SQLToVB(productResult.rdoColumns("ProductType_CompanyCode").Value)
    Ticket.ProductType_Code.SQLToVB(productResult.rdoColumns("ProductType_Code").Value)
    Ticket.CustomerType_CompanyCode.SQLToVB(productResult.rdoColumns("CustomerType_CompanyCode").Value)
    Ticket.CustomerType_Code.SQLToVB(productResult.rdoColumns("CustomerType_Code").Value)
    Ticket.Unit_CompanyCode.SQLToVB(productResult.rdoColumns("Unit_CompanyCode").Value)
    Ticket.Unit_Code.SQLToVB(productResult.rdoColumns("Unit_Code").Value)
    Ticket.SortOrder = productResult.rdoColumns("SortOrder").Value
  End Sub
#End Region

#Region "Enum and Const"
  Private Enum Error_renamed
    EFindContract = 0
  End Enum

#End Region

End Class
