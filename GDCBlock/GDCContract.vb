''' <summary>
''' A contract of a contract component, a row of the table Contract of the component's database.
''' Its price groups are the rows of ContractPriceGroup (block, ride and commercial contracts);
''' GDCPriceGroupContract holds one price group itself instead.
''' </summary>
Public Class GDCContract
    Inherits GData.GAbstractGContract

    ''' <summary>
    ''' The component supplies the database and transactions: Delete, DeleteLinks,
    ''' GetSalePriceGroupeList and Run all go through Component.MDB, so the component must be
    ''' connected (ConnectDB) before any of them is called.
    ''' </summary>
    Protected ReadOnly Component As GDCComponent

    Public Sub New(ByVal Component As GDCComponent)
        Me.Component = Component
        ' A new contract is stamped now for both dates; Read later overwrites them with the stored
        ' values.
        mvarInsertDate.Value = Now
        mvarUpdateDate.Value = Now
    End Sub

    ''' <summary>The columns of Contract and their values, the key (CompanyCode, Code) first.</summary>
    Protected Overridable Function Fields() As List(Of KeyValuePair(Of String, Object))
        ' Order matters: AddNew numbers the parameters by position, and Update expects the key at
        ' indexes 0 and 1 and sets only index 2 onward. An override must therefore append its
        ' columns after these, never insert before the key.
        Return New List(Of KeyValuePair(Of String, Object)) From {
            New KeyValuePair(Of String, Object)("CompanyCode", CompanyCode.Value),
            New KeyValuePair(Of String, Object)("Code", Code.Value),
            New KeyValuePair(Of String, Object)("Label", Label.Value),
            New KeyValuePair(Of String, Object)("InsertDate", InsertDate.Value),
            New KeyValuePair(Of String, Object)("UpdateDate", UpdateDate.Value)}
    End Function

    ''' <summary>
    ''' Reads the current row of rs, which must hold every column named here; an override reads its
    ''' own columns after calling this.
    ''' </summary>
    Friend Overridable Sub Read(ByVal rs As GBasic.GMDBResultSet)
        CompanyCode.SQLToVB(rs.rdoColumns("CompanyCode").Value)
        Code.SQLToVB(rs.rdoColumns("Code").Value)
        Label.SQLToVB(rs.rdoColumns("Label").Value)
        InsertDate.SQLToVB(rs.rdoColumns("InsertDate").Value)
        UpdateDate.SQLToVB(rs.rdoColumns("UpdateDate").Value)
    End Sub

    Public Overrides Function AddNew(ByRef GCommit As Boolean) As Boolean
        Dim fields As List(Of KeyValuePair(Of String, Object)) = Me.Fields()
        Dim names As New List(Of String)
        Dim values As New List(Of String)
        ' With the five base fields this builds INSERT INTO Contract (CompanyCode, Code, Label,
        ' InsertDate, UpdateDate) VALUES (@p0, @p1, @p2, @p3, @p4).
        For i As Integer = 0 To fields.Count - 1
            names.Add(fields(i).Key)
            values.Add("@p" & i)
        Next
        Return Run(GCommit, "INSERT INTO Contract (" & String.Join(", ", names) & ") VALUES (" & String.Join(", ", values) & ")", fields)
    End Function

    Public Overrides Function Update(ByRef GCommit As Boolean) As Boolean
        ' The date is stamped before Fields is built, so the new value goes into the query; the
        ' object keeps it even when the query fails.
        UpdateDate.Value = Now
        Dim fields As List(Of KeyValuePair(Of String, Object)) = Me.Fields()
        Dim assignments As New List(Of String)
        ' Starting at 2 keeps the key out of SET. With five fields this gives SET Label = @p2,
        ' InsertDate = @p3, UpdateDate = @p4, and @p0 and @p1 still get the key because Run passes
        ' all the values.
        For i As Integer = 2 To fields.Count - 1
            assignments.Add(fields(i).Key & " = @p" & i)
        Next
        Return Run(GCommit, "UPDATE Contract SET " & String.Join(", ", assignments) & " WHERE CompanyCode = @p0 AND Code = @p1", fields)
    End Function

    ''' <summary>Deletes the contract with its price group links.</summary>
    Public Overrides Function Delete(ByRef GCommit As Boolean) As Boolean
        Dim ok As Boolean = True
        ' With GCommit both deletes run in one transaction of their own; without it they join
        ' whatever transaction the caller holds.
        If GCommit Then ok = Component.BeginTransaction()
        ' The links go first, and a failure stops before the contract row is touched.
        If ok Then ok = DeleteLinks()
        If ok Then ok = Component.MDB.ExecuteQueryWithParameters("DELETE FROM Contract WHERE CompanyCode = @p0 AND Code = @p1", CompanyCode.Value, Code.Value)
        ' Commits when every step succeeded and rolls back otherwise; its own result does not
        ' change the value returned.
        If GCommit Then Component.EndTransaction(ok)
        Return ok
    End Function

    Protected Overridable Function DeleteLinks() As Boolean
        Return Component.MDB.ExecuteQueryWithParameters("DELETE FROM ContractPriceGroup WHERE CompanyCode = @p0 AND Contract_Code = @p1", CompanyCode.Value, Code.Value)
    End Function

    Public Overrides Function GetSalePriceGroupeList(ByRef SPGList As GBasic.GCollectionGCodeAndCompany) As Boolean
        Dim rs As GBasic.GMDBResultSet = Nothing
        ' An existing list is appended to, not replaced.
        If SPGList Is Nothing Then SPGList = New GBasic.GCollectionGCodeAndCompany
        If Not Component.MDB.ExecuteQueryWithParameters("SELECT PriceGroup_CompanyCode, PriceGroup_Code FROM ContractPriceGroup WHERE CompanyCode = @p0 AND Contract_Code = @p1", rs, 0, CompanyCode.Value, Code.Value) Then Return False
        Do While Not rs.EOF
            ' GCodeAndCompany takes the code first and the company second, the reverse of the
            ' column order in the query.
            SPGList.Add(New GBasic.GCodeAndCompany(GBasic.GBString.ConvertFromSQL(rs.rdoColumns("PriceGroup_Code").Value), GBasic.GBString.ConvertFromSQL(rs.rdoColumns("PriceGroup_CompanyCode").Value)))
            rs.MoveNext()
        Loop
        Return True
    End Function

    Private Function Run(ByVal GCommit As Boolean, ByVal Query As String, ByVal fields As List(Of KeyValuePair(Of String, Object))) As Boolean
        ' Value i is bound to @pi, so the values are copied in the same order the fields were
        ' listed.
        Dim values(fields.Count - 1) As Object
        For i As Integer = 0 To fields.Count - 1
            values(i) = fields(i).Value
        Next
        Dim ok As Boolean = True
        If GCommit Then ok = Component.BeginTransaction()
        If ok Then ok = Component.MDB.ExecuteQueryWithParameters(Query, values)
        If GCommit Then Component.EndTransaction(ok)
        Return ok
    End Function

    ''' <summary>The contract has no form of its own here.</summary>
    Public Overrides Function IsOpen(ByVal MDIs As Collection) As System.Windows.Forms.Form
        Return Nothing
    End Function

    Public Overrides Function Show(ByRef frmMain As System.Windows.Forms.Form, ByVal frmList As System.Windows.Forms.Form, ByRef Cashier As GData.GCashier, ByRef CreateFrom As Boolean, ByVal Company As GData.GCompany) As System.Windows.Forms.Form
        Return Nothing
    End Function
End Class
