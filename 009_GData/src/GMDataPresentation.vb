' Stores and reads the presentation settings of each data type per company in the DataPresentation
' table, where company code and data type identify a row that carries a representation and a sort
' order. Each write builds one SQL statement from a GDataPresentation and runs it through the
' shared MDB connection, optionally inside a transaction of its own, and on failure leaves details
' in GDI.Error. Reads run a SELECT and turn rows into objects through the private
' InitDataPresentation: one row for Find, every matching row for the two FindAll overloads.
Imports GBasic
Imports GDevice

Public Class GMDataPresentation

    ''' <summary>
    ''' Inserts one row from all four fields of dataPresentation. CompanyCode gets its SQL literal
    ''' from VBtoSQL, while the three enum fields are written as their numeric values through CStr.
    ''' Returns True only if the transaction opened (when one was asked for) and the INSERT ran.
    ''' </summary>
    Public Function AddNew(ByVal dataPresentation As GDataPresentation, ByVal commit As Boolean) As Boolean

        Dim o_SQLQuery As String

        AddNew = True

        o_SQLQuery = " INSERT INTO DataPresentation(CompanyCode, DataType, Representation, SortOrder)"

        o_SQLQuery += " VALUES("
        o_SQLQuery = o_SQLQuery & Chr(32) & dataPresentation.CompanyCode.VBtoSQL
        o_SQLQuery = o_SQLQuery & ", " & CStr(dataPresentation.DataType)
        o_SQLQuery = o_SQLQuery & ", " & CStr(dataPresentation.Representation)
        o_SQLQuery = o_SQLQuery & ", " & CStr(dataPresentation.SortOrder)
        o_SQLQuery += " )"

        ' With commit True this call owns the transaction: it opens one, runs the statement only
        ' if the opening succeeded, and hands the final outcome to EndTransaction. With commit
        ' False nothing is opened or closed here, so several calls can share a transaction the
        ' caller manages.
        If commit Then
            AddNew = MDB.BeginTransaction()
        End If
        If AddNew = True Then
            AddNew = MDB.ExecuteQuery(o_SQLQuery)
        End If
        If commit Then
            MDB.EndTransaction(AddNew)
        End If

        ' On failure the shared GDI.Error gets the class, a method tag and the company code with
        ' the data type, for the caller to read after getting False. On success it is not touched.
        If AddNew = False Then
            GDI.Error.Class = "GMDataPresentation"
            GDI.Error.Method = "AddNewDataPresentation"
            GDI.Error.Info = dataPresentation.CompanyCode.Value & " " & CStr(dataPresentation.DataType)
        End If

    End Function
    Public Function Delete( _
    ByVal dataPresentation As GDataPresentation, _
    ByVal commit As Boolean _
    ) As Boolean

        Dim o_SQLQuery As String

        Delete = True
        ' No '=' is written after CompanyCode, so the text returned by VBtoSQLEgal has to carry
        ' the comparison as well as the value. CompanyCode plus DataType is the same key that
        ' Update and Find use.
        o_SQLQuery = " DELETE FROM DataPresentation " & _
         " WHERE CompanyCode" & dataPresentation.CompanyCode.VBtoSQLEgal() & _
        " AND DataType=" & CStr(dataPresentation.DataType)

        If commit Then
            Delete = MDB.BeginTransaction()
        End If
        If Delete Then
            Delete = MDB.ExecuteQuery(o_SQLQuery)
        End If

        If commit Then
            MDB.EndTransaction(Delete)
        End If

        If Delete = False Then
            GDI.Error.Class = "GMDataPresentation"
            GDI.Error.Method = "DeleteDataPresentation"
            GDI.Error.Info = dataPresentation.CompanyCode.Value & " " & CStr(dataPresentation.DataType)
        End If


    End Function
    Public Function Update(ByVal dataPresentation As GDataPresentation, _
         ByVal commit As Boolean) As Boolean


        Dim mo_SQLQuery As String
        Update = True
        ' Only Representation and SortOrder are rewritten. CompanyCode and DataType serve only as
        ' the key, so this method cannot change them.
        mo_SQLQuery = " UPDATE DataPresentation SET "
        mo_SQLQuery = mo_SQLQuery & " Representation=" & CInt(dataPresentation.Representation)
        mo_SQLQuery = mo_SQLQuery & ", SortOrder=" & CInt(dataPresentation.SortOrder)
        mo_SQLQuery = mo_SQLQuery & " WHERE CompanyCode" & dataPresentation.CompanyCode.VBtoSQLEgal
        mo_SQLQuery = mo_SQLQuery & " AND DataType=" & CStr(dataPresentation.DataType)

        If commit Then
            Update = MDB.BeginTransaction()
        End If
        If Update Then
            Update = MDB.ExecuteQuery(mo_SQLQuery)
        End If
        If commit Then
            MDB.EndTransaction(Update)
        End If
        If Update = False Then
            GDI.Error.Class = "GMDataPresentation"
            GDI.Error.Method = "UpdateDataPresentation"
            GDI.Error.Info = dataPresentation.CompanyCode.Value & " " & CStr(dataPresentation.DataType)
        End If
    End Function
    ''' <summary>
    ''' Succeeds only when the query runs and returns exactly one row. With no row Nbr is 0, and
    ''' with two rows sharing the key Nbr is 2; both give False and leave dataPresentation with its
    ''' previous contents.
    ''' </summary>
    Public Function Find( _
       ByVal companyCode As GBString, _
       ByVal dataType As GDeclaration.EDataType, _
       ByRef dataPresentation As GDataPresentation) As Boolean

        Dim o_Result As GMDBResultSet = Nothing
        Dim mo_SQLQuery As String
        Dim Nbr As Integer

        Find = True
        mo_SQLQuery = " SELECT * FROM DataPresentation"
        mo_SQLQuery = mo_SQLQuery & " WHERE CompanyCode" & companyCode.VBtoSQLEgal()
        mo_SQLQuery = mo_SQLQuery & " AND DataType=" & CStr(dataType)

        Find = MDB.ExecuteQueryWithResult(mo_SQLQuery, o_Result, Nbr)

        If Find = True AndAlso Nbr = 1 Then

            InitDataPresentation(o_Result, dataPresentation)
        ElseIf Nbr <> 1 Then
            Find = False
        End If

        ' Closes the result set whenever one was handed back, including the case where no single
        ' row was found.
        If Not o_Result Is Nothing Then
            o_Result.Close()
        End If
    End Function

    ''' <summary>
    ''' Copies the four columns of the current row into an existing object. CompanyCode is filled in
    ''' place through SQLToVB, so dataPresentation.CompanyCode must already be an instance. The
    ''' integer columns are cast straight to their enumerations.
    ''' </summary>
    Private Sub InitDataPresentation(ByVal result As GBasic.GMDBResultSet, ByRef dataPresentation As GDataPresentation)
        With dataPresentation
            .CompanyCode.SQLToVB(result.rdoColumns("CompanyCode").Value)
            .DataType = CType((result.rdoColumns("DataType").Value), GDeclaration.EDataType)
            .Representation = CType((result.rdoColumns("Representation").Value), GDeclaration.ERepresentation)
            .SortOrder = CType((result.rdoColumns("SortOrder").Value), GBasic.GDeclaration.ESortOrder)
        End With
    End Sub

    ''' <summary>
    ''' Appends every row of one company to dataPresentations. A Nothing list is created first, but
    ''' an existing list is not cleared, so its earlier items stay ahead of the new ones.
    ''' </summary>
    Public Function FindAll( _
    ByVal companyCode As GBString, _
    ByRef dataPresentations As List(Of GDataPresentation)) As Boolean
        Dim o_Result As GMDBResultSet = Nothing
        Dim mo_SQLQuery As String

        FindAll = True
        If dataPresentations Is Nothing Then
            dataPresentations = New List(Of GDataPresentation)
        End If

        Try
            mo_SQLQuery = " SELECT * FROM DataPresentation"
            mo_SQLQuery = mo_SQLQuery & " WHERE CompanyCode" & companyCode.VBtoSQLEgal()

            ' This variant gives back no row count, so rows are read by walking the cursor until
            ' EOF. A query that matches nothing adds no items.
            FindAll = MDB.ExecuteQueryWithResultNoNbr(mo_SQLQuery, o_Result)

            If FindAll Then
                While Not o_Result.EOF
                    Dim dataPresentation As New GDataPresentation
                    InitDataPresentation(o_Result, dataPresentation)
                    dataPresentations.Add(dataPresentation)

                    o_Result.MoveNext()
                End While
            End If


        Finally
            ' The Finally block closes the result set even if reading a row throws, for example on
            ' a column value that fails conversion.
            If Not o_Result Is Nothing Then
                o_Result.Close()
            End If
        End Try
    End Function

    ''' <summary>
    ''' Same as the company overload but with no WHERE clause, so rows of every company are appended
    ''' into the one list.
    ''' </summary>
    Public Function FindAll( _
    ByRef dataPresentations As List(Of GDataPresentation)) As Boolean
        Dim o_Result As GMDBResultSet = Nothing
        Dim mo_SQLQuery As String

        FindAll = True
        If dataPresentations Is Nothing Then
            dataPresentations = New List(Of GDataPresentation)
        End If

        Try
            mo_SQLQuery = " SELECT * FROM DataPresentation"

            FindAll = MDB.ExecuteQueryWithResultNoNbr(mo_SQLQuery, o_Result)

            If FindAll Then
                While Not o_Result.EOF
                    Dim dataPresentation As New GDataPresentation
                    InitDataPresentation(o_Result, dataPresentation)
                    dataPresentations.Add(dataPresentation)

                    o_Result.MoveNext()
                End While
            End If


        Finally
            If Not o_Result Is Nothing Then
                o_Result.Close()
            End If
        End Try
    End Function

End Class
