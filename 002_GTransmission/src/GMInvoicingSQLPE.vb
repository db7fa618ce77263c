''' <summary>
''' Builds the Access transfer file for a partial export of invoices and then flags the exported
''' invoices in the invoicing database: the invoicing counterpart of GMAccountSQLPE.
''' </summary>
Public Class GMInvoicingSQLPE

    Private Const Range As String = " FROM Invoice WHERE CompanyCode = @p0 AND InvoiceDate >= @p1 AND InvoiceDate <= @p2 AND IsAlreadySent = @p3"

    ''' <summary>
    ''' Returns eExceptionReturn when no invoice of the company in the range is left to send,
    ''' eExceptionInvoicingMissing when CheckInvoices is set and the accounting data of the range
    ''' refers to an invoice that invoicing lacks, EInternalError on any failed step, eOK otherwise.
    ''' </summary>
    Public Function CreatePartialExportBase(ByVal CompanyCode As GBString, ByVal StartDate As GBDate, ByVal EndDate As GBDate, ByVal CheckInvoices As Boolean) As GDeclaration.EFunctionReturn
        Dim gi As GMDB = GInvoicing.GIGlobal.GI.MDB
        Dim rs As GMDBResultSet = Nothing
        Dim n As Integer
        Dim notSent As New GBBoolean(False)
        If gi Is Nothing OrElse Not gi.ExecuteQueryWithParameters("SELECT Code" & Range, rs, n, CompanyCode, StartDate, EndDate, notSent) Then Return GDeclaration.EFunctionReturn.EInternalError
        If n = 0 Then Return GDeclaration.EFunctionReturn.eExceptionReturn
        Dim ga As GMDB = GAccount.GAGlobal.GA.MDB
        If CheckInvoices AndAlso ga IsNot Nothing Then
            Dim referred As GMDBResultSet = Nothing
            If Not ga.ExecuteQueryWithParameters("SELECT DISTINCT Invoice_Code FROM SaleOperationInvoice WHERE SaleOperation_CashStateRef IN (SELECT InternalRef FROM CashState WHERE CompanyCode = @p0 AND AccountingDate >= @p1 AND AccountingDate <= @p2)", referred, n, CompanyCode, StartDate, EndDate) Then Return GDeclaration.EFunctionReturn.EInternalError
            Do While Not referred.EOF
                Dim found As GMDBResultSet = Nothing
                If Not gi.ExecuteQueryWithParameters("SELECT Code FROM Invoice WHERE CompanyCode = @p0 AND Code = @p1", found, n, CompanyCode, referred.rdoColumns("Invoice_Code").Value) Then Return GDeclaration.EFunctionReturn.EInternalError
                If n = 0 Then Return GDeclaration.EFunctionReturn.eExceptionInvoicingMissing
                referred.MoveNext()
            Loop
        End If

        If Not ResetTransferFile() Then Return GDeclaration.EFunctionReturn.EInternalError
        Dim dsn As GDsn = GDsn.MakeDsnAccess("_TMP", GGTransmission.TransferFile)
        Dim mdb As New GMDB
        Try
            Dim ok As Boolean = dsn.Save(False) AndAlso mdb.Init(dsn.Name)
            ok = ok AndAlso gi.ExecuteQueryWithParameters("SELECT *" & Range, rs, n, CompanyCode, StartDate, EndDate, notSent)
            ok = ok AndAlso GGlobal.GTI.CopyDataForPartialTrans("GInvoicing", "Invoice", rs, mdb)
            ok = ok AndAlso gi.ExecuteQueryWithParameters("SELECT * FROM InvoiceLine WHERE Invoice_CompanyCode = @p0 AND Invoice_Code IN (SELECT Code" & Range & ")", rs, n, CompanyCode, StartDate, EndDate, notSent)
            ok = ok AndAlso GGlobal.GTI.CopyDataForPartialTrans("GInvoicing", "InvoiceLine", rs, mdb)
            ok = ok AndAlso mdb.ExecuteQueryWithParameters("INSERT INTO OwnerCompany (CompanyCode, SeasonCode, G7Version) VALUES (@p0, @p1, @p2)", CompanyCode, GBGlobal.GB.ActiveSeasonCode, GBGlobal.GB.GetVersionNumber)
            Return If(ok, GDeclaration.EFunctionReturn.eOK, GDeclaration.EFunctionReturn.EInternalError)
        Finally
            mdb.Dispose()
            dsn.Delete()
        End Try
    End Function

    ''' <summary>The transfer file starts again as a copy of the empty model G7Path\modeldb\GImportExport.mdb.</summary>
    Friend Shared Function ResetTransferFile() As Boolean
        Dim file As String = GGTransmission.LocalPath(GGTransmission.TransferFile)
        If IO.File.Exists(file) Then IO.File.Delete(file)
        Return GBGlobal.GB.CopyFile(GBGlobal.GB.G7Path & "\modeldb\GImportExport.mdb", GGTransmission.TransferFile, True)
    End Function

    ''' <summary>Sets IsAlreadySent on the invoices of the range, then stores the end date as the partial transmission date (INVOICE_DETAIL).</summary>
    Public Function MarkAndSave(ByVal CompanyCode As GBString, ByVal PartialTransDate As GPartialTransDate, ByVal StartDate As GBDate, ByVal EndDate As GBDate) As Boolean
        Dim gi As GMDB = GInvoicing.GIGlobal.GI.MDB
        If gi Is Nothing OrElse Not gi.ExecuteQueryWithParameters("UPDATE Invoice SET IsAlreadySent = @p4 WHERE Code IN (SELECT Code" & Range & ")", CompanyCode, StartDate, EndDate, New GBBoolean(False), New GBBoolean(True)) Then Return False
        PartialTransDate.TransmissionDate.Value = EndDate.Value
        If PartialTransDate.CompanyCode.Value = "" Then
            PartialTransDate.CompanyCode.Value = CompanyCode.Value
            PartialTransDate.TFunction = GDeclaration.ETypeOfTransmission.INVOICE_DETAIL
            Return PartialTransDate.AddNew(True)
        End If
        Return PartialTransDate.Update(True)
    End Function
End Class
