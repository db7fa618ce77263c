' Updates and deletes ticket records over the GGlobal.MDB connection, building each SQL statement
' as a string and running it through ExecuteQuery. A ticket is keyed by CompanyCode, Code and
' MinUnit, and its parameters sit in ParamTicket alongside the Ticket row. Each method passes a
' Boolean GReturn from step to step, so the first failed step skips all later ones, and most
' failures record the class, method and ticket key in GGlobal.GDI.Error. A GCommit flag decides
' whether the method opens and ends a transaction itself or runs inside one held by the caller.
' DeleteTicket also works on the optional GDCBedDay connection, where contracts live.
Imports GBasic
Partial Friend Class GMTicket
    ''' <summary>
    ''' Writes the ticket's own columns to Ticket and then its parameters to ParamTicket, and
    ''' returns True only if the begin (when GCommit is True) and both updates succeed. CompanyCode,
    ''' Code and MinUnit appear only in WHERE clauses, so this method cannot re-key a ticket.
    ''' </summary>
    Public Function UpdateTicket(ByVal Ticket As GTicket, ByVal GCommit As Boolean) As Boolean
        Dim GReturn As Boolean = True
        Dim GSQLString As String

        GSQLString = " UPDATE Ticket SET "
        GSQLString = GSQLString & " MaxUnit=" & Ticket.MaxUnit
        GSQLString = GSQLString & ",Label=" & Ticket.Label.VBtoSQL
        ' Date and Boolean values are formatted for GGlobal.MDB.BaseType, so their literal text
        ' depends on the kind of database, while plain numbers such as MaxUnit and SortOrder are
        ' concatenated directly.
        GSQLString = GSQLString & ",UpdateDate=" & Ticket.UpdateDate.DateTimeVBtoSQL(GGlobal.MDB.BaseType)
        GSQLString = GSQLString & ",UsedForStock=" & Ticket.UsedForStock.VBtoSQL(GGlobal.MDB.BaseType)
        GSQLString = GSQLString & ",SortOrder=" & Ticket.SortOrder
        ' VBtoSQLEgal supplies the comparison operator together with the value, which is why no
        ' '=' follows the column name here, whereas the numeric MinUnit gets a literal '='.
        GSQLString = GSQLString & " WHERE CompanyCode" & Ticket.CompanyCode.VBtoSQLEgal
        GSQLString = GSQLString & " AND Code" & Ticket.Code.VBtoSQLEgal
        GSQLString = GSQLString & " AND MinUnit=" & Ticket.MinUnit

        ' With GCommit False no transaction is opened here, so the caller must hold one if the two
        ' updates are to succeed or fail together.
        If GCommit Then GReturn = GGlobal.MDB.BeginTransaction()
        If GReturn Then GReturn = GGlobal.MDB.ExecuteQuery(GSQLString)
        If GReturn Then
            ' Only the ParamTicket row for the ticket under GGlobal.GDI.ReservedPriceGroup is
            ' updated, and parameter rows stored under any other price group stay as they are.
            GSQLString = "UPDATE ParamTicket SET "
            GSQLString = GSQLString & " ValidityDateType=" & Ticket.ValidityDateType
            GSQLString = GSQLString & ", ValidityDate=" & Ticket.ValidityDate.DateVBtoSQL(GGlobal.MDB.BaseType)
            GSQLString = GSQLString & ", EndSeason=" & Ticket.EndSeason.VBtoSQL(GGlobal.MDB.BaseType)
            GSQLString = GSQLString & ", Duration=" & Ticket.Duration.VBtoSQL
            GSQLString = GSQLString & ", DurationUnit=" & Ticket.DurationUnit
            GSQLString = GSQLString & ", WithoutUsage=" & Ticket.WithoutUsage.VBtoSQL(GGlobal.MDB.BaseType)
            GSQLString = GSQLString & ", Printable=" & Ticket.Printable.VBtoSQL(GGlobal.MDB.BaseType)
            GSQLString = GSQLString & ", OnePrinting=" & Ticket.OnePrinting.VBtoSQL(GGlobal.MDB.BaseType)
            GSQLString = GSQLString & ", Duplicate=" & Ticket.Duplicate.VBtoSQL(GGlobal.MDB.BaseType)
            GSQLString = GSQLString & ", PriceMode=" & Ticket.PriceMode
            GSQLString = GSQLString & ", Tax_CompanyCode=" & Ticket.Tax_CompanyCode.VBtoSQL
            GSQLString = GSQLString & ", TaxCode=" & Ticket.TaxCode.VBtoSQL
            GSQLString = GSQLString & ", DefaultPrice=" & Ticket.DefaultPrice.VBtoSQL(GGlobal.MDB.BaseType)
            GSQLString = GSQLString & ", ProrataPrice=" & Ticket.ProrataPrice.VBtoSQL(GGlobal.MDB.BaseType)
            GSQLString = GSQLString & ", Discount=" & Ticket.Discount.VBtoSQL(GGlobal.MDB.BaseType)
            GSQLString = GSQLString & ", Valid=" & Ticket.Valid.VBtoSQL(GGlobal.MDB.BaseType)
            GSQLString = GSQLString & ", VariableSupport=" & Ticket.VariableSupport.VBtoSQL(GGlobal.MDB.BaseType)
            GSQLString = GSQLString & ", Calendar_CompanyCode=" & Ticket.Calendar_CompanyCode.VBtoSQL
            GSQLString = GSQLString & ", Calendar_Code=" & Ticket.Calendar_Code.VBtoSQL
            GSQLString = GSQLString & ", Calendar_Type=" & Ticket.Calendar_Type.VBtoSQL
            GSQLString = GSQLString & ", SaleValidityRule=" & Ticket.SaleValidityRule
            GSQLString = GSQLString & ", Support_CompanyCode=" & Ticket.Support_CompanyCode.VBtoSQL
            GSQLString = GSQLString & ", Support_Code=" & Ticket.Support_Code.VBtoSQL
            GSQLString = GSQLString & ", CRetraining=" & Ticket.CRetraining.VBtoSQL(GGlobal.MDB.BaseType)
            GSQLString = GSQLString & ", CRetrainingType=" & Ticket.CRetrainingType
            GSQLString = GSQLString & ", CDuplicate=" & Ticket.CDuplicate.VBtoSQL(GGlobal.MDB.BaseType)
            GSQLString = GSQLString & ", CSupport_CompanyCode=" & Ticket.CSupport_CompanyCode.VBtoSQL
            GSQLString = GSQLString & ", CSupport_Code=" & Ticket.CSupport_Code.VBtoSQL
            GSQLString = GSQLString & ", CVariableSupport=" & Ticket.CVariableSupport.VBtoSQL(GGlobal.MDB.BaseType)
            GSQLString = GSQLString & ", RefundTicket_CompanyCode=" & Ticket.RefundTicket_CompanyCode.VBtoSQL
            GSQLString = GSQLString & ", RefundTicket_Code=" & Ticket.RefundTicket_Code.VBtoSQL
            GSQLString = GSQLString & ", RefundTicket_MinUnit=" & Ticket.RefundTicket_MinUnit.VBtoSQL
            GSQLString = GSQLString & ", ReloadGroupTicket_CompanyCode=" & Ticket.ReloadGroupTicket_CompanyCode.VBtoSQL
            GSQLString = GSQLString & ", ReloadGroupTicket_Code=" & Ticket.ReloadGroupTicket_Code.VBtoSQL
            GSQLString = GSQLString & ", PermissionType=" & Ticket.PermissionType
            GSQLString = GSQLString & ", PermissionNumberOfUnits=" & Ticket.PermissionNumberOfUnits.VBtoSQL
            GSQLString = GSQLString & ", DuplicatePrintingFormat_Code=" & Ticket.DuplicatePrintingFormat_Code.VBtoSQL
            GSQLString = GSQLString & ", DuplicatePrintingFormat_CompanyCode=" & Ticket.DuplicatePrintingFormat_CompanyCode.VBtoSQL
            GSQLString = GSQLString & ", ExternalRef=" & Ticket.ExternalRef.VBtoSQL
            GSQLString = GSQLString & ", DepositAllowed=" & Ticket.DepositAllowed.VBtoSQL(GGlobal.MDB.BaseType)

            GSQLString = GSQLString & ", B2CRequired=" & Ticket.B2CRequired.VBtoSQL(GGlobal.MDB.BaseType)

            GSQLString = GSQLString & ", PaylaterContractOver_CompanyCode=" & Ticket.PaylaterContractOver_CompanyCode.VBtoSQL
            GSQLString = GSQLString & ", PaylaterContractOver_Code=" & Ticket.PaylaterContractOver_Code.VBtoSQL
            GSQLString = GSQLString & ", PaylaterContractOver_Type=" & Ticket.PaylaterContractOver_Type

            GSQLString = GSQLString & ", PaylaterContractRefund_CompanyCode=" & Ticket.PaylaterContractRefund_CompanyCode.VBtoSQL
            GSQLString = GSQLString & ", PaylaterContractRefund_Code=" & Ticket.PaylaterContractRefund_Code.VBtoSQL
            GSQLString = GSQLString & ", PaylaterContractRefund_Type=" & Ticket.PaylaterContractRefund_Type

            GSQLString = GSQLString & ", LinkedCancelable=" & Ticket.LinkedCancelable.VBtoSQL(GGlobal.MDB.BaseType)

            GSQLString = GSQLString & ", TomorrowSaleAllowed=" & Ticket.TomorrowSaleAllowed.VBtoSQL(GGlobal.MDB.BaseType)

            GSQLString = GSQLString & ", DepositRequired=" & Ticket.DepositRequired.VBtoSQL(GGlobal.MDB.BaseType)

            GSQLString = GSQLString & " WHERE CompanyCode" & Ticket.CompanyCode.VBtoSQLEgal
            GSQLString = GSQLString & " AND PriceGroup_CompanyCode" & Ticket.CompanyCode.VBtoSQLEgal
            GSQLString = GSQLString & " AND PriceGroup_Code" & GGlobal.GDI.ReservedPriceGroup.VBtoSQLEgal
            GSQLString = GSQLString & " AND Ticket_CompanyCode" & Ticket.CompanyCode.VBtoSQLEgal
            GSQLString = GSQLString & " AND Ticket_Code" & Ticket.Code.VBtoSQLEgal
            GSQLString = GSQLString & " AND Ticket_MinUnit=" & Ticket.MinUnit
        End If
        ' This line sits outside the If block. When GReturn is still True here, the block above
        ' ran and GSQLString holds the ParamTicket statement. After a failed Ticket update GReturn
        ' is False, so the Ticket statement is not run a second time.
        If GReturn Then GReturn = GGlobal.MDB.ExecuteQuery(GSQLString)
        ' EndTransaction receives the combined outcome, so a failed begin or a failure in either
        ' update ends the transaction with False.
        If GCommit Then GGlobal.MDB.EndTransaction(GReturn)

        If Not GReturn Then
            GGlobal.GDI.Error.Class = "GMTicket"
            GGlobal.GDI.Error.Method = "UpdateTicket"
            ' Str puts a leading space before a non-negative number, so company A, code T and
            ' MinUnit 5 give the Info text "A T  5".
            GGlobal.GDI.Error.Info = Ticket.CompanyCode.Value & " " & Ticket.Code.Value & " " & Str(Ticket.MinUnit)
        End If

        UpdateTicket = GReturn
    End Function

    ''' <summary>
    ''' Renumbers SortOrder as 1, 2, 3... in the order of Tickets. For example, three listed tickets
    ''' get 1, 2 and 3, and the unlisted tickets of the last listed company then share 4. Tickets of
    ''' companies that have no ticket in the list keep their SortOrder.
    ''' </summary>
    Public Function UpdateTicketSortOrder(ByVal Tickets As List(Of GTicket), ByVal GCommit As Boolean) As Boolean
        Dim GReturn As Boolean = False
        Dim GSQLString As String
        Dim SortOrder As Long
        ' LastCmpCd holds the company of the most recently numbered ticket, and it alone decides
        ' whose unlisted tickets get the trailing number after the loop.
        Dim LastCmpCd As GBasic.GBString

        ' Numbering starts at 1, which keeps every listed ticket out of the final step's
        ' SortOrder=0 selection.
        SortOrder = 1
        LastCmpCd = New GBasic.GBString

        ' The reset clears SortOrder on every ticket of the listed companies. It runs inside the
        ' transaction it opens, so it is undone with the renumbering. On failure that transaction
        ' is ended and the method returns False.
        GReturn = ResetListedSortOrder("Ticket", Tickets.Select(Function(Ticket) Ticket.CompanyCode), GCommit)
        If Not GReturn Then GoTo TheEnd

        ' List order alone defines the numbers. A ticket listed twice is updated twice and keeps
        ' the later number: for the list A, B, A, ticket B gets 2 and ticket A ends with 3.
        For Each Ticket As GTicket In Tickets
            GSQLString = "UPDATE Ticket SET"
            GSQLString = GSQLString & " SortOrder=" & SortOrder
            GSQLString = GSQLString & " WHERE CompanyCode" & Ticket.CompanyCode.VBtoSQLEgal
            GSQLString = GSQLString & " AND Code" & Ticket.Code.VBtoSQLEgal
            GSQLString = GSQLString & " AND MinUnit=" & Ticket.MinUnit

            If GReturn Then GReturn = GGlobal.MDB.ExecuteQuery(GSQLString)

            ' SortOrder advances even after the last ticket, so after three tickets it holds 4,
            ' which is the value the trailing update assigns.
            SortOrder += 1
            LastCmpCd.Value = Ticket.CompanyCode.Value

            If Not GReturn Then
                GGlobal.GDI.Error.Class = "GMTicket"
                GGlobal.GDI.Error.Method = "UpdateTicketSortOrder"
                GGlobal.GDI.Error.Info = Ticket.CompanyCode.Value & " " & Ticket.Code.Value & Ticket.MinUnit.ToString
                ' The loop stops at the first failed update, so later tickets keep the value the
                ' reset gave them, and the transaction end below receives False.
                Exit For
            End If
        Next

        ' Only LastCmpCd's tickets that are still at 0 get the shared trailing number. Unlisted
        ' tickets of the other listed companies are not updated by this statement.
        If GReturn Then
            GSQLString = "UPDATE Ticket SET"
            GSQLString = GSQLString & " SortOrder=" & SortOrder
            GSQLString = GSQLString & " WHERE CompanyCode" & LastCmpCd.VBtoSQLEgal
            GSQLString = GSQLString & " AND SortOrder=0"

            GReturn = GGlobal.MDB.ExecuteQuery(GSQLString)

            If Not GReturn Then
                GGlobal.GDI.Error.Class = "GMTicket"
                GGlobal.GDI.Error.Method = "UpdateTicketSortOrder"
                GGlobal.GDI.Error.Info = LastCmpCd.Value
            End If
        End If

        ' The GoTo above jumps past this line, so after a failed reset the transaction is ended
        ' only by the reset itself.
        If GCommit Then GGlobal.MDB.EndTransaction(GReturn)

TheEnd:
        UpdateTicketSortOrder = GReturn
    End Function

    ''' <summary>
    ''' Removes a ticket and the rows that refer to it. Child tables go first and the Ticket row
    ''' goes last. All widens the deletion. Without it, a ticket still referenced by a Contract row
    ''' is refused, and GroupTicket rows and the simple-ticket link, package and text-field rows
    ''' listed below are kept. With it, the contract check is skipped, and for simple tickets the
    ''' Support and Contract rows are detached by setting their ticket columns to NULL.
    ''' </summary>
    Public Function DeleteTicket(ByVal Ticket As GTicket, ByVal All As Boolean, ByVal GCommit As Boolean) As Boolean
        Dim GReturn As Boolean
        Dim GSQLString As String
        Dim GResultSet As GBasic.GMDBResultSet = Nothing
        Dim GNbLink As Integer

        GReturn = True

        ' The contract check runs only when All is False and a GDCBedDay connection exists.
        ' Without that connection the ticket is deleted unchecked.
        If Not All Then
            If Not GGlobal.GDI.GDCBedDay Is Nothing Then
                'SELECT
                GSQLString = "SELECT CompanyCode, Code"
                GSQLString = GSQLString & " FROM Contract"
                GSQLString = GSQLString & " WHERE Ticket_CompanyCode" & Ticket.CompanyCode.VBtoSQLEgal
                GSQLString = GSQLString & " AND Ticket_Code" & Ticket.Code.VBtoSQLEgal
                GSQLString = GSQLString & " AND Ticket_MinUnit=" & Ticket.MinUnit

                ' Only the row count GNbLink is used. Any contract row with this ticket key sets
                ' an info-level error through Error.Init and makes GReturn False, so no
                ' transaction is begun and no delete runs.
                GReturn = GGlobal.GDI.GDCBedDay.ExecuteQueryWithResult(GSQLString, GResultSet, GNbLink)

                If GReturn Then
                    If GNbLink > 0 Then
                        GGlobal.GDI.Error.Init(GGlobal.MMessage, 5, 16, GBasic.GDeclaration.EErrorLevel.EInfo, "GMTicket", "DeleteTicket", "", "", 0, "")
                        GReturn = False
                    End If
                End If

                ' The result set is closed whether the query or the check succeeded; it is tested
                ' first because a failed query may leave it Nothing.
                If Not GResultSet Is Nothing Then GResultSet.Close()
            End If
        End If

        If GReturn Then
            If GCommit Then
                GReturn = GGlobal.MDB.BeginTransaction()
                ' The GDCBedDay transaction is begun only after the MDB one succeeds. Below, both
                ' are ended with the same GReturn, so the Contract update shares the outcome of
                ' the MDB deletes.
                If GReturn And Not GGlobal.GDI.GDCBedDay Is Nothing Then GReturn = GGlobal.GDI.GDCBedDay.BeginTransaction()
            End If
        End If

        If GReturn Then
            GSQLString = " DELETE FROM PriceGroupTicketPrintFormat "
            GSQLString = GSQLString & " WHERE Ticket_CompanyCode" & Ticket.CompanyCode.VBtoSQLEgal
            GSQLString = GSQLString & " AND Ticket_Code" & Ticket.Code.VBtoSQLEgal
            GSQLString = GSQLString & " AND Ticket_MinUnit=" & Ticket.MinUnit
            GReturn = GGlobal.MDB.ExecuteQuery(GSQLString)
        End If

        If GReturn Then
            GSQLString = " DELETE FROM PriceGroupTicketSupport "
            GSQLString = GSQLString & " WHERE Ticket_CompanyCode" & Ticket.CompanyCode.VBtoSQLEgal
            GSQLString = GSQLString & " AND Ticket_Code" & Ticket.Code.VBtoSQLEgal
            GSQLString = GSQLString & " AND Ticket_MinUnit=" & Ticket.MinUnit
            GReturn = GGlobal.MDB.ExecuteQuery(GSQLString)
        End If

        If GReturn Then
            GSQLString = " DELETE FROM PriceGroupTicketMoreInfo "
            GSQLString = GSQLString & " WHERE Ticket_CompanyCode" & Ticket.CompanyCode.VBtoSQLEgal
            GSQLString = GSQLString & " AND Ticket_Code" & Ticket.Code.VBtoSQLEgal
            GSQLString = GSQLString & " AND Ticket_MinUnit=" & Ticket.MinUnit
            GReturn = GGlobal.MDB.ExecuteQuery(GSQLString)
        End If

        If Ticket.TType = GBasic.GDeclaration.ETicketType.ETTSimpleTicket Then
            If GReturn Then
                ' Link rows where this ticket is the MTicket side are removed whatever All is.
                ' Rows where it is the LTicket side go only when All is True.
                GSQLString = " DELETE FROM PriceGroupLinkTicket "
                GSQLString = GSQLString & " WHERE MTicket_CompanyCode" & Ticket.CompanyCode.VBtoSQLEgal
                GSQLString = GSQLString & " AND MTicket_Code" & Ticket.Code.VBtoSQLEgal
                GSQLString = GSQLString & " AND MTicket_MinUnit=" & Ticket.MinUnit
                GReturn = GGlobal.MDB.ExecuteQuery(GSQLString)
            End If


            ' The remaining cleanup of a simple ticket needs All. It removes the ticket from
            ' links, Package rows and TextField rows, then clears its references in Support and
            ' Contract instead of deleting those rows.
            If All Then
                If GReturn Then
                    GSQLString = " DELETE FROM PriceGroupLinkTicket "
                    GSQLString = GSQLString & " WHERE LTicket_CompanyCode" & Ticket.CompanyCode.VBtoSQLEgal
                    GSQLString = GSQLString & " AND LTicket_Code" & Ticket.Code.VBtoSQLEgal
                    GSQLString = GSQLString & " AND LTicket_MinUnit=" & Ticket.MinUnit
                    GReturn = GGlobal.MDB.ExecuteQuery(GSQLString)
                End If


                If GReturn Then
                    GSQLString = " DELETE FROM Package "
                    GSQLString = GSQLString & " WHERE CompanyCode" & Ticket.CompanyCode.VBtoSQLEgal
                    ' The package's own CompanyCode is matched to the ticket's company, because
                    ' there is no STicket_CompanyCode filter here.
                    GSQLString = GSQLString & " AND STicket_Code" & Ticket.Code.VBtoSQLEgal
                    GSQLString = GSQLString & " AND STicket_MinUnit=" & Ticket.MinUnit
                    GReturn = GGlobal.MDB.ExecuteQuery(GSQLString)
                End If

                If GReturn Then
                    GSQLString = " DELETE FROM TextField "
                    GSQLString = GSQLString & " WHERE CompanyCode" & Ticket.CompanyCode.VBtoSQLEgal
                    GSQLString = GSQLString & " AND Ticket_Code" & Ticket.Code.VBtoSQLEgal
                    GSQLString = GSQLString & " AND Ticket_MinUnit=" & Ticket.MinUnit

                    GReturn = GGlobal.MDB.ExecuteQuery(GSQLString)
                End If

                If GReturn Then
                    ' Support rows survive with their three ticket columns set to NULL, so they no
                    ' longer carry the deleted key.
                    GSQLString = " UPDATE Support SET Ticket_CompanyCode=NULL"
                    GSQLString = GSQLString & ",Ticket_Code=NULL"
                    GSQLString = GSQLString & ",Ticket_MinUnit=NULL"
                    GSQLString = GSQLString & " WHERE CompanyCode" & Ticket.CompanyCode.VBtoSQLEgal
                    GSQLString = GSQLString & " AND Ticket_Code" & Ticket.Code.VBtoSQLEgal
                    GSQLString = GSQLString & " AND Ticket_MinUnit=" & Ticket.MinUnit
                    GReturn = GGlobal.MDB.ExecuteQuery(GSQLString)
                End If

                ' Contract rows are on GDCBedDay, so this statement goes through that connection
                ' and is skipped when the connection is absent.
                If GReturn And Not GGlobal.GDI.GDCBedDay Is Nothing Then
                    GSQLString = "UPDATE Contract SET"
                    GSQLString = GSQLString & " Ticket_CompanyCode=NULL"
                    GSQLString = GSQLString & ",Ticket_Code=NULL"
                    GSQLString = GSQLString & ",Ticket_MinUnit=NULL"
                    GSQLString = GSQLString & " WHERE Ticket_CompanyCode" & Ticket.CompanyCode.VBtoSQLEgal
                    GSQLString = GSQLString & " AND Ticket_Code" & Ticket.Code.VBtoSQLEgal
                    GSQLString = GSQLString & " AND Ticket_MinUnit=" & Ticket.MinUnit
                    GReturn = GGlobal.GDI.GDCBedDay.ExecuteQuery(GSQLString)
                End If
            End If
        End If

        ' A package ticket loses the Package rows in which it is the PTicket, whatever All is.
        If Ticket.TType = GBasic.GDeclaration.ETicketType.ETTPackage Then
            If GReturn Then
                GSQLString = " DELETE FROM Package "
                GSQLString = GSQLString & " WHERE CompanyCode" & Ticket.CompanyCode.VBtoSQLEgal
                GSQLString = GSQLString & " AND PTicket_Code" & Ticket.Code.VBtoSQLEgal
                GSQLString = GSQLString & " AND PTicket_MinUnit=" & Ticket.MinUnit
                GReturn = GGlobal.MDB.ExecuteQuery(GSQLString)
            End If
        End If

        ' ParamTicket rows are deleted for every price group, whereas UpdateTicket touches only
        ' the reserved one.
        If GReturn Then
            GSQLString = " DELETE FROM ParamTicket "
            GSQLString = GSQLString & " WHERE Ticket_CompanyCode" & Ticket.CompanyCode.VBtoSQLEgal
            GSQLString = GSQLString & " AND Ticket_Code" & Ticket.Code.VBtoSQLEgal
            GSQLString = GSQLString & " AND Ticket_MinUnit=" & Ticket.MinUnit

            GReturn = GGlobal.MDB.ExecuteQuery(GSQLString)
        End If

        If All Then
            If GReturn Then
                ' GroupTicket rows for the ticket are kept unless All is True.
                GSQLString = " DELETE FROM GroupTicket "
                GSQLString = GSQLString & " WHERE Ticket_CompanyCode" & Ticket.CompanyCode.VBtoSQLEgal
                GSQLString = GSQLString & " AND Ticket_Code" & Ticket.Code.VBtoSQLEgal
                GSQLString = GSQLString & " AND Ticket_MinUnit=" & Ticket.MinUnit

                GReturn = GGlobal.MDB.ExecuteQuery(GSQLString)
            End If
        End If

        If GReturn Then
            GSQLString = " DELETE FROM Price "
            GSQLString = GSQLString & " WHERE Ticket_CompanyCode" & Ticket.CompanyCode.VBtoSQLEgal
            GSQLString = GSQLString & " AND Ticket_Code" & Ticket.Code.VBtoSQLEgal
            GSQLString = GSQLString & " AND Ticket_MinUnit=" & Ticket.MinUnit

            GReturn = GGlobal.MDB.ExecuteQuery(GSQLString)
        End If

        If GReturn Then
            ' Localized labels are removed for this key under the ticket object type. The Boolean
            ' result joins the chain, so a failure here stops the Ticket row deletion.
            GReturn = MLocalizedLabel.DeleteAll(Ticket.CompanyCode, Ticket.Code, Ticket.MinUnit, GData.GDeclaration.ELocalizationObjectType.ETicket, False)
        End If

        If GReturn Then
            ' The Ticket row goes only after every table handled above has dropped or cleared its
            ' references to this key.
            GSQLString = " DELETE FROM Ticket "
            GSQLString = GSQLString & " WHERE CompanyCode" & Ticket.CompanyCode.VBtoSQLEgal
            GSQLString = GSQLString & " AND Code" & Ticket.Code.VBtoSQLEgal
            GSQLString = GSQLString & " AND MinUnit=" & Ticket.MinUnit

            GReturn = GGlobal.MDB.ExecuteQuery(GSQLString)
        End If

        ' Both connections are ended with the same GReturn, MDB first. With GCommit False neither
        ' is touched, and the caller owns both.
        If GCommit Then
            GGlobal.MDB.EndTransaction(GReturn)
            If Not GGlobal.GDI.GDCBedDay Is Nothing Then GGlobal.GDI.GDCBedDay.EndTransaction(GReturn)
        End If

        ' Class, Method and Info are assigned for every failure, including a refusal from the
        ' contract check, so Info always ends with the ticket key.
        If Not GReturn Then
            GGlobal.GDI.Error.Class = "GMTicket"
            GGlobal.GDI.Error.Method = "DeleteTicket"
            GGlobal.GDI.Error.Info = Ticket.CompanyCode.Value & " " & Ticket.Code.Value & " " & Str(Ticket.MinUnit)
        End If

        DeleteTicket = GReturn
    End Function

    ''' <summary>
    ''' Sets SortOrder to 0 on every Ticket row of every company, since the statement has no WHERE
    ''' clause. The reset inside UpdateTicketSortOrder, by contrast, is limited to the companies
    ''' passed to it.
    ''' </summary>
    Public Function ResetTicketSortOrder(ByVal GCommit As Boolean) As Boolean
        Dim GReturn As Boolean = True
        Dim GSQLString As String

        GSQLString = "UPDATE Ticket SET"
        GSQLString = GSQLString & " SortOrder=0"

        If GCommit Then GReturn = GGlobal.MDB.BeginTransaction()

        If GReturn Then GReturn = GGlobal.MDB.ExecuteQuery(GSQLString)

        If GCommit Then GGlobal.MDB.EndTransaction(GReturn)

        If Not GReturn Then
            GGlobal.GDI.Error.Class = "GMTicket"
            GGlobal.GDI.Error.Method = "ResetTicketSortOrder"
            ' No key applies to a table-wide update, so Info is cleared rather than left holding
            ' detail from an earlier error.
            GGlobal.GDI.Error.Info = String.Empty
        End If

        ResetTicketSortOrder = GReturn
    End Function

End Class
