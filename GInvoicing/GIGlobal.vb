''' <summary>The global object of GInvoicing: every part reaches the same GGInvoicing through GIGlobal.GI.</summary>
Public Class GIGlobal
    Private Shared ReadOnly mvarGI As New GGInvoicing

    Public Shared ReadOnly Property GI() As GGInvoicing
        Get
            Return mvarGI
        End Get
    End Property
End Class

''' <summary>
''' The invoicing database of a company (invoices and their lines). GInvoicing reads
''' GPath\INI\GInvoicing.ini ([Database] GInvoicing = the start of the DSN name, default GInvoicing);
''' the company's DSN is that name followed by the company code. Each connection makes it an Access
''' DSN to GPath\DB\&lt;company&gt;\GInvoicing.MDB (schema GInvoicing.sql); a SQL Server DSN is kept.
''' </summary>
Public Class GGInvoicing
    Inherits GAccount.GDatabaseLibrary

    Public Sub New()
        MyBase.New("GInvoicing")
    End Sub

    Public Function BeginTransaction() As Boolean
        Return MDB IsNot Nothing AndAlso MDB.BeginTransaction()
    End Function

    Public Function EndTransaction(ByVal Result As Boolean) As Boolean
        Return MDB IsNot Nothing AndAlso MDB.EndTransaction(Result)
    End Function

    ''' <summary>Reads the invoice of that company and code into Invoice; False when there is none.</summary>
    Public Function FindInvoice(ByVal CompanyCode As GBString, ByVal Code As GBString, ByRef Invoice As GInvoice) As Boolean
        Dim rs As GMDBResultSet = Nothing
        Dim count As Integer
        If MDB Is Nothing OrElse Not MDB.ExecuteQueryWithParameters("SELECT * FROM Invoice WHERE CompanyCode = @p0 AND Code = @p1", rs, count, CompanyCode, Code) OrElse count = 0 Then Return False
        Invoice.Read(rs)
        Return True
    End Function

    ''' <summary>Inserts the invoice as it is (every field in its column), with no check and no computed amount.</summary>
    Public Function InsertInvoiceRaw(ByVal Invoice As GInvoice) As Boolean
        Dim names As String() = Array.ConvertAll(GInvoice.Columns, Function(f) f.Name)
        Dim parameters As New List(Of String)
        For i As Integer = 0 To names.Length - 1
            parameters.Add("@p" & i)
        Next
        Return MDB IsNot Nothing AndAlso MDB.ExecuteQueryWithParameters("INSERT INTO Invoice (" & String.Join(", ", names) & ") VALUES (" & String.Join(", ", parameters) & ")", Invoice.Values())
    End Function

    ''' <summary>The invoiced rides on the invoices of a contract customer, each under "date-card-permission" (the date as ToShortDateString gives it; a null date gives its minimal value's).</summary>
    Public Shared Function GetAllInvoiceRides(ByVal ContractCustomer As GData.GContractCustomer) As GGenericCollection(Of GInvoiceRide)
        Dim result As New GGenericCollection(Of GInvoiceRide)
        Dim rs As GMDBResultSet = Nothing
        If Not GIGlobal.GI.MDB.ExecuteQueryWithParameters("SELECT r.* FROM InvoiceRide r INNER JOIN Invoice i ON i.CompanyCode = r.CompanyCode AND i.Code = r.Invoice_Code WHERE i.ContractCustomer_CompanyCode = @p0 AND i.ContractCustomer_Code = @p1", rs, 0, ContractCustomer.CompanyCode, ContractCustomer.Code) Then Return result
        Do While Not rs.EOF
            Dim ride As New GInvoiceRide
            ride.Read(rs)
            Dim key As String = ride.RideDate.Value.ToShortDateString() & "-" & ride.SerialNumber.Value & "-" & ride.PermissionId.Value
            If Not result.ExistItem(key) Then result.Add(ride, key)
            rs.MoveNext()
        Loop
        Return result
    End Function
End Class
