' Reads and writes payment orders in SQL tables, with one table per work state chosen through
' GetTableName, and runs string-built statements through GGCI. Lookups use GetFieldList for the
' column order and InitWithResult to copy a row into a GPaymentOrder. Writes take a GCommit flag.
' When it is set, the method opens its own transaction and passes the outcome to EndTransaction.
' When it is clear, the method runs inside the caller's transaction, which is how Transfer and
' TransferAllFromClient combine insert, child transfer and delete. The class-level result cursor
' links FindFirstPaymentOrder to later FindNextPaymentOrder calls.
Imports GBasic
Imports System.Data
Imports GDeclaration

Public Class GMPaymentOrder
    ''' <summary>
    ''' Cursor kept open between FindFirstPaymentOrder and FindNextPaymentOrder. The methods that
    ''' declare a local result shadow this field and leave it untouched.
    ''' </summary>
    Dim result As GMDBResultSet

    Public Function IsDBUpToDate() As Boolean
        'Vérifie que la DB Sql est à jour par rapport à l'objet
        'Recherche si la table CurrentPaymentorder contient le champ ContractCustomer_Code
        'S'il n'existe pas alors ajoute tous les champs de la version 0.24 (ajout du champ pour Ordo 0.16)
        Dim result As GMDBResultSet = Nothing
        ' The probe runs on CurrentPaymentOrder only, and a failed query is treated as the column
        ' being absent from every work table.
        Dim S = "SELECT top 1 ContractCustomer_Code FROM CurrentPaymentOrder"
        Dim RowsAffected As Integer = 0
        Dim Res As Boolean = GGCI.ExecuteQueryWithResult(S, result, RowsAffected)
        If Not result Is Nothing Then result.Close()

        'Si pas d'erreur, le champ existe déjà
        If Res Then Return True

        'Modifications du format de la DB pour GGC version 0.16 (ajout des champs Contract dans PaymentOrder)
        For Each tbleField As Reflection.FieldInfo In GetType(EPaymentOrderWorkTable).GetFields
            ' GetFields on an enum returns its members as literal fields plus one non-literal
            ' instance field, so IsLiteral keeps just the enum values and one ALTER runs per work
            ' table.
            If tbleField.IsLiteral Then
                Dim Table As EPaymentOrderWorkTable = tbleField.GetValue(Nothing)
                S = "ALTER TABLE " & GetTableName(Table)
                ' Both contract columns are added as nullable, so rows already in the table stay
                ' valid without a default value.
                S &= " ADD " & "ContractCustomer_Code Char(5) NULL,ContractCustomer_CompanyCode Char(5) NULL"
                Res = GGCI.ExecuteQuery(S)
                ' The first failing ALTER returns False at once. Tables altered before it keep
                ' their new columns, because no transaction is opened here.
                If Not Res Then Return False
            End If
        Next

        Return True
    End Function

    ''' <summary>
    ''' Loads the single order of a company whose ExternalRef matches Ref and tags it with the table
    ''' it was read from.
    ''' </summary>
    Public Function FindPaymentFromRef(ByVal WorkTable As EPaymentOrderWorkTable,
                                       ByVal CompanyCode As GBString, ByVal Ref As GBString,
                                       ByRef PaymentOrder As GPaymentOrder) As Boolean
        Dim S As String
        Dim result As GMDBResultSet = Nothing

        S = "SELECT " & GetFieldList()
        S &= " FROM " & GetTableName(WorkTable)
        S &= " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal
        S &= " AND ExternalRef" & Ref.VBtoSQLEgal
        Dim RowsAffected As Integer
        Dim Res As Boolean = GGCI.ExecuteQueryWithResult(S, result, RowsAffected)
        ' Success needs exactly one match. Zero rows, or two rows sharing an ExternalRef
        ' (RowsAffected = 2), both return False and leave PaymentOrder unchanged.
        Res = Res And (RowsAffected = 1)
        If Res Then
            InitWithResult(result, PaymentOrder)
            PaymentOrder.WorkTable = WorkTable
        End If

        ' The local cursor is closed on every path, including when nothing matched.
        If Not result Is Nothing Then result.Close()
        Return Res
    End Function

    ''' <summary>
    ''' Same lookup as FindPaymentFromRef, keyed on Code instead of ExternalRef. WorkTable is
    ''' stamped on the order so that a later Update or Delete targets the table it came from.
    ''' </summary>
    Public Function FindPayment(ByVal WorkTable As EPaymentOrderWorkTable,
                                ByVal CompanyCode As GBString, ByVal Code As GBString,
                                ByRef PaymentOrder As GPaymentOrder) As Boolean
        Dim S As String
        Dim result As GMDBResultSet = Nothing

        S = "SELECT " & GetFieldList()
        S &= " FROM " & GetTableName(WorkTable)
        S &= " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal
        S &= " AND Code" & Code.VBtoSQLEgal
        Dim RowsAffected As Integer
        Dim Res As Boolean = GGCI.ExecuteQueryWithResult(S, result, RowsAffected)
        Res = Res And (RowsAffected = 1)
        If Res Then
            PaymentOrder.WorkTable = WorkTable
            InitWithResult(result, PaymentOrder)
        End If

        If Not result Is Nothing Then result.Close()
        Return Res
    End Function

    ''' <summary>
    ''' Copies the current row of result into PaymentOrder, so the cursor must sit on a valid row
    ''' and the column names must match GetFieldList. Nullable date columns are tested for DBNull
    ''' and set to the type's null date instead of being cast.
    ''' </summary>
    Private Sub InitWithResult(ByVal result As GMDBResultSet, ByRef PaymentOrder As GPaymentOrder)
        PaymentOrder.CompanyCode.SQLToVB(result.rdoColumns("CompanyCode"))
        PaymentOrder.Code.SQLToVB(result.rdoColumns("Code"))
        PaymentOrder.Client_Code.SQLToVB(result.rdoColumns("Client_Code"))
        If IsDBNull(result.rdoColumns("InsertDate").Value) Then
            PaymentOrder.InsertDate.SetDateTimeNull()
        Else
            PaymentOrder.InsertDate.Value = CType(result.rdoColumns("InsertDate").Value, Date)
        End If
        PaymentOrder.PaymentTypeCode.SQLToVB(result.rdoColumns("PaymentTypeCode"))
        PaymentOrder.Payment_CompanyCode.SQLToVB(result.rdoColumns("Payment_CompanyCode"))
        PaymentOrder.MainCurrencyCode.SQLToVB(result.rdoColumns("MainCurrencyCode"))
        PaymentOrder.MainCurrency_CompanyCode.SQLToVB(result.rdoColumns("MainCurrency_CompanyCode"))
        ' Amount, Difference, CurrencyAmount and InternalStatus are assigned straight from the
        ' column Value.
        PaymentOrder.Amount.Value = result.rdoColumns("Amount").Value
        PaymentOrder.Difference.Value = result.rdoColumns("Difference").Value
        PaymentOrder.CurrencyCode.SQLToVB(result.rdoColumns("CurrencyCode"))
        PaymentOrder.Currency_CompanyCode.SQLToVB(result.rdoColumns("Currency_CompanyCode"))
        PaymentOrder.CurrencyAmount.Value = result.rdoColumns("CurrencyAmount").Value
        If IsDBNull(result.rdoColumns("PaymentDate").Value) Then
            PaymentOrder.PaymentDate.SetDateTimeNull()
        Else
            PaymentOrder.PaymentDate.Value = CType(result.rdoColumns("PaymentDate").Value, Date)
        End If
        If IsDBNull(result.rdoColumns("EndValidityDate").Value) Then
            PaymentOrder.EndValidityDate.SetDateTimeNull()
        Else
            PaymentOrder.EndValidityDate.Value = CType(result.rdoColumns("EndValidityDate").Value, Date)
        End If
        If IsDBNull(result.rdoColumns("EncashDate").Value) Then
            PaymentOrder.EncashDate.SetDateTimeNull()
        Else
            PaymentOrder.EncashDate.Value = CType(result.rdoColumns("EncashDate").Value, Date)
        End If
        If IsDBNull(result.rdoColumns("CancelDate").Value) Then
            PaymentOrder.CancelDate.SetDateTimeNull()
        Else
            PaymentOrder.CancelDate.Value = CType(result.rdoColumns("CancelDate").Value, Date)
        End If
        PaymentOrder.CancelReason_ListCode.SQLToVB(result.rdoColumns("CancelReason_ListCode"))
        PaymentOrder.ExternalRef.SQLToVB(result.rdoColumns("ExternalRef"))
        PaymentOrder.Comment.SQLToVB(result.rdoColumns("Comment"))
        PaymentOrder.InternalStatus = result.rdoColumns("InternalStatus").Value
        PaymentOrder.ContractCustomer_CompanyCode.SQLToVB(result.rdoColumns("ContractCustomer_CompanyCode").Value)
        PaymentOrder.ContractCustomer_Code.SQLToVB(result.rdoColumns("ContractCustomer_Code").Value)
    End Sub

    ''' <summary>
    ''' Single source of the 23-column order used by every SELECT and by the INSERT column list.
    ''' AddNewIntoWorkTable appends values in this same order, so a column added here needs its
    ''' value added there at the same position.
    ''' </summary>
    Private Function GetFieldList() As String
        Dim S As String = "CompanyCode,Code,Client_Code,InsertDate,PaymentTypeCode,Payment_CompanyCode,MainCurrencyCode"
        S &= ",MainCurrency_CompanyCode,Amount,Difference,CurrencyCode,Currency_CompanyCode,CurrencyAmount"
        S &= ",PaymentDate,EndValidityDate,EncashDate,CancelDate,CancelReason_ListCode,ExternalRef"
        S &= ",Comment,InternalStatus,ContractCustomer_Code,ContractCustomer_CompanyCode"
        GetFieldList = S
    End Function

    ''' <summary>
    ''' Maps a work table to its SQL table; for example, EPOWTArchive gives ArchivePaymentOrder. Any
    ''' value not listed, such as EPOWTCurrent, falls to CurrentPaymentOrder.
    ''' </summary>
    Public Function GetTableName(ByVal WorkTable As EPaymentOrderWorkTable) As String
        Select Case WorkTable
            Case EPaymentOrderWorkTable.EPOWTCancel : Return "CancelPaymentOrder"
            Case EPaymentOrderWorkTable.EPOWTEncash : Return "EncashPaymentOrder"
            Case EPaymentOrderWorkTable.EPOWTArchive : Return "ArchivePaymentOrder"
            Case Else : Return "CurrentPaymentOrder"
        End Select
    End Function

    ''' <summary>
    ''' Inserts into the table the order currently belongs to, whereas Transfer calls
    ''' AddNewIntoWorkTable directly with a different target table.
    ''' </summary>
    Public Function AddNew(ByRef PaymentOrder As GPaymentOrder, ByRef GCommit As Boolean) As Boolean
        AddNew = AddNewIntoWorkTable(PaymentOrder.WorkTable, PaymentOrder, GCommit)
    End Function

    Private Function AddNewIntoWorkTable(ByVal WorkTable As EPaymentOrderWorkTable,
                                         ByVal PaymentOrder As GPaymentOrder, ByVal GCommit As Boolean) As Boolean
        Dim S As String
        Dim Res As Boolean = True

        ' List codes are normalised before their values are written into the statement.
        SetAllListCodes(PaymentOrder)

        ' The numeric value of the target table is added to InternalStatus on the object before
        ' the query runs, so each insertion, including each Transfer, raises the stored status by
        ' that value.
        PaymentOrder.InternalStatus += WorkTable
        Select Case WorkTable
            Case EPaymentOrderWorkTable.EPOWTEncash
                ' Entering the encash or cancel table stamps the matching date with the current
                ' time. The other tables keep the dates as they are.
                PaymentOrder.EncashDate.Value = Now
            Case EPaymentOrderWorkTable.EPOWTCancel
                PaymentOrder.CancelDate.Value = Now
        End Select
        S = "INSERT INTO " & GetTableName(WorkTable)
        S &= "(" & GetFieldList()
        S &= ") VALUES (" & PaymentOrder.CompanyCode.VBtoSQL
        S &= "," & PaymentOrder.Code.VBtoSQL
        S &= "," & PaymentOrder.Client_Code.VBtoSQL
        ' InsertDate, EncashDate and CancelDate are written with their time, while PaymentDate and
        ' EndValidityDate are written as dates only. Each is formatted for GGCI.BaseType.
        S &= "," & PaymentOrder.InsertDate.DateTimeVBtoSQL(GGCI.BaseType)
        S &= "," & PaymentOrder.PaymentTypeCode.VBtoSQL
        S &= "," & PaymentOrder.Payment_CompanyCode.VBtoSQL
        S &= "," & PaymentOrder.MainCurrencyCode.VBtoSQL
        S &= "," & PaymentOrder.MainCurrency_CompanyCode.VBtoSQL
        S &= "," & PaymentOrder.Amount.VBtoSQL
        S &= "," & PaymentOrder.Difference.VBtoSQL
        S &= "," & PaymentOrder.CurrencyCode.VBtoSQL
        S &= "," & PaymentOrder.Currency_CompanyCode.VBtoSQL
        S &= "," & PaymentOrder.CurrencyAmount.VBtoSQL
        S &= "," & PaymentOrder.PaymentDate.DateVBtoSQL(GGCI.BaseType)
        S &= "," & PaymentOrder.EndValidityDate.DateVBtoSQL(GGCI.BaseType)
        S &= "," & PaymentOrder.EncashDate.DateTimeVBtoSQL(GGCI.BaseType)
        S &= "," & PaymentOrder.CancelDate.DateTimeVBtoSQL(GGCI.BaseType)
        S &= "," & PaymentOrder.CancelReason_ListCode.VBtoSQL
        S &= "," & PaymentOrder.ExternalRef.VBtoSQL
        S &= "," & PaymentOrder.Comment.VBtoSQL
        ' InternalStatus is concatenated as a plain number rather than through a VBtoSQL
        ' formatter.
        S &= "," & PaymentOrder.InternalStatus
        S &= "," & PaymentOrder.ContractCustomer_Code.VBtoSQL
        S &= "," & PaymentOrder.ContractCustomer_CompanyCode.VBtoSQL
        S &= ")"
        ' With GCommit, the query is skipped if BeginTransaction fails, and the outcome is handed
        ' to EndTransaction. Without it, the caller owns the transaction.
        If GCommit Then Res = GGCI.BeginTransaction()
        If Res Then Res = GGCI.ExecuteQuery(S)
        If GCommit Then GGCI.EndTransaction(Res)
        Return Res
    End Function

    ''' <summary>
    ''' Rewrites every column except the key pair CompanyCode and Code, which select the row in the
    ''' order's current WorkTable. The result is ExecuteQuery's outcome, and no row count is
    ''' checked.
    ''' </summary>
    Public Function Update(ByVal PaymentOrder As GPaymentOrder, ByVal GCommit As Boolean) As Boolean
        Dim S As String
        Dim Query As New GGQuery.GQuery
        Dim Res As Boolean = True

        SetAllListCodes(PaymentOrder)

        S = "UPDATE " & GetTableName(PaymentOrder.WorkTable)
        S &= " SET " & "Client_Code=" & PaymentOrder.Client_Code.VBtoSQL
        S &= "," & "PaymentTypeCode=" & PaymentOrder.PaymentTypeCode.VBtoSQL
        S &= "," & "Payment_CompanyCode=" & PaymentOrder.Payment_CompanyCode.VBtoSQL
        S &= "," & "MainCurrencyCode=" & PaymentOrder.MainCurrencyCode.VBtoSQL
        S &= "," & "MainCurrency_CompanyCode=" & PaymentOrder.MainCurrency_CompanyCode.VBtoSQL
        S &= "," & "Amount=" & PaymentOrder.Amount.VBtoSQL
        S &= "," & "Difference=" & PaymentOrder.Difference.VBtoSQL
        S &= "," & "CurrencyCode=" & PaymentOrder.CurrencyCode.VBtoSQL
        S &= "," & "Currency_CompanyCode=" & PaymentOrder.Currency_CompanyCode.VBtoSQL
        S &= "," & "CurrencyAmount=" & PaymentOrder.CurrencyAmount.VBtoSQL
        S &= "," & "PaymentDate=" & PaymentOrder.PaymentDate.DateVBtoSQL(GGCI.BaseType)
        S &= "," & "EndValidityDate=" & PaymentOrder.EndValidityDate.DateVBtoSQL(GGCI.BaseType)
        S &= "," & "EncashDate=" & PaymentOrder.EncashDate.DateTimeVBtoSQL(GGCI.BaseType)
        S &= "," & "CancelDate=" & PaymentOrder.CancelDate.DateTimeVBtoSQL(GGCI.BaseType)
        S &= "," & "CancelReason_ListCode=" & PaymentOrder.CancelReason_ListCode.VBtoSQL
        S &= "," & "ExternalRef=" & PaymentOrder.ExternalRef.VBtoSQL
        S &= "," & "Comment=" & PaymentOrder.Comment.VBtoSQL
        S &= "," & "InternalStatus=" & PaymentOrder.InternalStatus
        S &= "," & "ContractCustomer_Code=" & PaymentOrder.ContractCustomer_Code.VBtoSQL
        S &= "," & "ContractCustomer_CompanyCode=" & PaymentOrder.ContractCustomer_CompanyCode.VBtoSQL
        S &= " WHERE CompanyCode" & PaymentOrder.CompanyCode.VBtoSQLEgal
        S &= " AND Code" & PaymentOrder.Code.VBtoSQLEgal

        If GCommit Then Res = GGCI.BeginTransaction()
        If Res Then Res = GGCI.ExecuteQuery(S)
        If GCommit Then GGCI.EndTransaction(Res)
        Return Res
    End Function

    ''' <summary>
    ''' Removes the order's child rows, matched on Payment_Code, from the table given by
    ''' MSMIOrder.GetPMITableName, and then removes the order row. The second DELETE runs only if
    ''' BeginTransaction and the first DELETE succeeded.
    ''' </summary>
    Public Function Delete(ByVal PaymentOrder As GPaymentOrder, ByVal GCommit As Boolean) As Boolean
        Dim Res As Boolean = True
        If GCommit Then Res = GGCI.BeginTransaction()
        Dim S As String = "DELETE FROM " & GGlobal.MSMIOrder.GetPMITableName(PaymentOrder.WorkTable)
        S &= " WHERE CompanyCode" & PaymentOrder.CompanyCode.VBtoSQLEgal
        S &= " AND Payment_Code" & PaymentOrder.Code.VBtoSQLEgal
        If Res Then Res = GGCI.ExecuteQuery(S)

        S = "DELETE FROM " & GetTableName(PaymentOrder.WorkTable)
        S &= " WHERE CompanyCode" & PaymentOrder.CompanyCode.VBtoSQLEgal
        S &= " AND Code" & PaymentOrder.Code.VBtoSQLEgal
        If Res Then Res = GGCI.ExecuteQuery(S)

        If GCommit Then GGCI.EndTransaction(Res)

        Return Res
    End Function

    ''' <summary>
    ''' Deletes every order of the client from OldWorkTable in one statement, optionally inside its
    ''' own transaction.
    ''' </summary>
    Public Function DeleteAllFromClient(ByVal Client As GClient, ByVal OldWorkTable As EPaymentOrderWorkTable,
                                        ByVal GCommit As Boolean) As Boolean
        Dim Res As Boolean = True
        Dim S As String = "DELETE FROM " & GetTableName(OldWorkTable)
        S &= " WHERE CompanyCode" & Client.CompanyCode.VBtoSQLEgal
        S &= " AND Client_Code" & Client.Code.VBtoSQLEgal
        If GCommit Then Res = GGCI.BeginTransaction()
        If Res Then Res = GGCI.ExecuteQuery(S)
        If GCommit Then GGCI.EndTransaction(Res)
        Return Res
    End Function

    ''' <summary>
    ''' Moves an order by inserting it into NewWorkTable, moving its child rows through
    ''' MSMIOrder.TransferAllPMIFromPayment, and then deleting it from the source table. Each step
    ''' runs only if the previous one succeeded, so a failed insert deletes nothing.
    ''' </summary>
    Public Function Transfer(ByVal PaymentOrder As GPaymentOrder,
                             ByVal NewWorkTable As EPaymentOrderWorkTable, ByVal GCommit As Boolean) As Boolean
        Dim Res As Boolean = True

        If GCommit Then Res = GGCI.BeginTransaction()
        ' Insert and Delete receive False so they join the single transaction opened here.
        ' AddNewIntoWorkTable leaves PaymentOrder.WorkTable unchanged, which is why Delete below
        ' still targets the source table.
        If Res Then Res = AddNewIntoWorkTable(NewWorkTable, PaymentOrder, False)
        If Res Then Res = MSMIOrder.TransferAllPMIFromPayment(PaymentOrder, NewWorkTable, GCommit)
        If Res Then Res = Delete(PaymentOrder, False)
        If GCommit Then GGCI.EndTransaction(Res)

        Return Res
    End Function

    ''' <summary>
    ''' Loads all orders of a client from one work table, optionally limited to those paid on or
    ''' before ArchiveDate.
    ''' </summary>
    Private Function GetPaymentsFromClient(ByVal Client As GClient, ByVal table As EPaymentOrderWorkTable,
                                           Optional ByVal ArchiveDate As GBDate = Nothing) As GGenericCollection(Of GPaymentOrder)
        Dim S As String
        Dim GMRes As GBasic.GMDBResultSet = Nothing
        Dim RowsAffected As Integer
        Dim Payments As GGenericCollection(Of GPaymentOrder) = Nothing
        Dim NullDate As New GBDate : NullDate.SetDateNull()

        S = "SELECT " & GetFieldList()
        S &= " FROM " & GetTableName(table)
        S &= " WHERE CompanyCode" & Client.CompanyCode.VBtoSQLEgal
        S &= " AND Client_Code" & Client.Code.VBtoSQLEgal
        If Not ArchiveDate Is Nothing Then
            ' Rows whose PaymentDate equals the null-date form are excluded before the upper bound
            ' applies, so only dated orders on or before ArchiveDate are returned.
            S &= " AND PaymentDate <> " & NullDate.DateVBtoSQL(GGCI.BaseType)
            S &= " AND PaymentDate <= " & ArchiveDate.DateVBtoSQL(GGCI.BaseType)
        End If

        ' Returns Nothing if the query fails and an empty collection if no rows match. Each loaded
        ' order is tagged with the table it came from.
        If GGCI.ExecuteQueryWithResult(S, GMRes, RowsAffected) Then
            Payments = New GGenericCollection(Of GPaymentOrder)
            While Not GMRes.EOF
                Dim Payment As New GPaymentOrder
                Payment.WorkTable = table
                InitWithResult(GMRes, Payment)
                Payments.Add(Payment)
                GMRes.MoveNext()
            End While
        End If

        If Not GMRes Is Nothing Then GMRes.Close()
        Return Payments
    End Function

    ''' <summary>
    ''' Moves the client's orders from PaymentSourceTable that are dated up to ArchiveDate into
    ''' PaymentDestinationTable, one Payment.Transfer each, and stops at the first failure. The list
    ''' is read in full before the loop, so the deletes done by each transfer do not disturb the
    ''' iteration.
    ''' </summary>
    Public Function TransferAllFromClient(ByVal Client As GClient, ByVal ArchiveDate As GBDate,
                                          ByVal PaymentSourceTable As EPaymentOrderWorkTable,
                                          ByVal PaymentDestinationTable As EPaymentOrderWorkTable,
                                          ByVal GCommit As Boolean) As Boolean
        Dim Res As Boolean = True

        If GCommit Then Res = GGCI.BeginTransaction()

        ' The payments are fetched even if BeginTransaction failed, but the loop is then skipped.
        Dim Payments = GetPaymentsFromClient(Client, PaymentSourceTable, ArchiveDate)
        If Res AndAlso Not Payments Is Nothing Then
            For Each Payment As GPaymentOrder In Payments
                If Res Then Res = Payment.Transfer(PaymentDestinationTable, GCommit)
            Next
        End If

        If GCommit Then GGCI.EndTransaction(Res)

        Return Res
    End Function

    Public Function GetPaymentTotal(ByVal Client As GClient, ByVal Encashed As Boolean, ByRef Amount As GBDouble) As Boolean

        ' Amount is created if missing and reset to 0, so it reads 0 when the query fails or the
        ' client has no rows.
        If Amount Is Nothing Then Amount = New GBDouble
        Amount.Value = 0

        Dim S As String = "SELECT SUM([Amount])"
        ' IIf evaluates both GetPaymentTableName calls and returns Object. Only the encashed or
        ' the current table name ends up in the FROM clause.
        S &= " FROM " & IIf(Encashed, GGCI.GetPaymentTableName(EPaymentOrderWorkTable.EPOWTEncash),
                            GGCI.GetPaymentTableName(EPaymentOrderWorkTable.EPOWTCurrent))
        S &= " WHERE [Client_Code]" & Client.Code.VBtoSQLEgal
        S &= " AND [CompanyCode]" & Client.CompanyCode.VBtoSQLEgal
        Dim dt As New DataTable
        GetPaymentTotal = GGCI.ExecuteQueryWithResultNoNbr(S, dt)
        ' SUM over no rows yields one NULL row, so DBNull is checked before copying. For example,
        ' amounts 100 and 50.5 give 150.5.
        If dt.Rows.Count > 0 AndAlso Not TypeOf (dt.Rows(0).Item(0)) Is DBNull Then
            Amount.Value = dt.Rows(0).Item(0)
        End If
    End Function

    ''' <summary>
    ''' Opens the class-level cursor over all orders of the company and loads the first one into
    ''' PaymentOrder. When rows exist, the cursor stays open for FindNextPaymentOrder; with none, it
    ''' is closed and False is returned.
    ''' </summary>
    Public Function FindFirstPaymentOrder(ByVal CompanyCode As GBString, ByVal WorkTable As EPaymentOrderWorkTable,
                                          ByRef PaymentOrder As GPaymentOrder) As Boolean

        Dim S As String
        S = "SELECT " & GetFieldList()
        S &= " FROM " & GetTableName(WorkTable)
        S &= " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal
        Dim RowsAffected As Integer
        FindFirstPaymentOrder = GGCI.ExecuteQueryWithResult(S, result, RowsAffected)
        If RowsAffected = 0 And Not result Is Nothing Then
            result.Close()
            FindFirstPaymentOrder = False
        End If
        If Not FindFirstPaymentOrder Then Exit Function

        InitWithResult(result, PaymentOrder)
        PaymentOrder.WorkTable = WorkTable
    End Function

    ''' <summary>
    ''' Advances the shared cursor and loads the next row, so it must follow a successful
    ''' FindFirstPaymentOrder. Unlike FindFirstPaymentOrder, it does not set WorkTable, which keeps
    ''' whatever PaymentOrder already holds.
    ''' </summary>
    Public Function FindNextPaymentOrder(ByRef PaymentOrder As GPaymentOrder) As Boolean
        Dim Res As Boolean = True

        ' Both Res = False and Close belong to the single-line If, so the cursor is closed only at
        ' EOF, which ends the iteration.
        result.MoveNext() : If result.EOF Then Res = False : result.Close()
        If Res Then InitWithResult(result, PaymentOrder)
        Return Res
    End Function

    Private Sub SetAllListCodes(ByRef PaymentOrder As GPaymentOrder)
        'Appeler cette méthode avant chaque Add/Update afin de controler et forcer le contenu des champs *_ListCode
        'Seul CancelReason_ListCode est un champ chaine dont le contenu nécessite un controle avant l'écriture en DB
        SetListCode(PaymentOrder.CancelReason_ListCode)
    End Sub
End Class
