''' <summary>
''' Persists site profiles, each a SiteProfile row keyed by Code plus its SiteProfileItem rows
''' linked by SiteProfileCode, through SQL text run on GGlobal.MDB. Add, update and delete each
''' write the parent and child rows in one pass, and the GCommit flag decides whether the method
''' opens and closes its own transaction or leaves that to a caller already inside one. Update
''' replaces every child row by deleting them all and re-inserting the in-memory list. Public
''' methods report failure by returning False or Nothing and by filling GGlobal.GDI.Error with the
''' class, method and profile code. FindSiteProfile builds the object from the parent row and then
''' loads its items.
''' </summary>
Friend Class GMSiteProfile

#Region " Add "

    Public Function AddNewSiteProfile(
        ByVal siteProfile As GSiteProfile,
        ByVal GCommit As Boolean
    ) As Boolean

        Dim Success As Boolean = True
        Dim SQLQuery As String
        Dim item As GSiteProfileItem

        SQLQuery = "INSERT INTO SiteProfile (Code,Label,CRMPhotoPath,SharedDataPath)"
        SQLQuery = SQLQuery & " VALUES ("
        SQLQuery = SQLQuery & GBasic.GBString.VBtoSQL(siteProfile.Code)
        SQLQuery = SQLQuery & "," & GBasic.GBString.VBtoSQL(siteProfile.Label)
        SQLQuery = SQLQuery & "," & GBasic.GBString.VBtoSQL(siteProfile.CRMPhotoPath)
        SQLQuery = SQLQuery & "," & GBasic.GBString.VBtoSQL(siteProfile.SharedDataPath)
        SQLQuery = SQLQuery & ")"

        ' With GCommit False no transaction is started here, so the caller must own one for the
        ' parent and item inserts to succeed or fail together.
        If GCommit Then Success = GGlobal.MDB.BeginTransaction()

        If Success Then Success = GGlobal.MDB.ExecuteQuery(SQLQuery)

        ' The item loop stops at the first failed insert, and the False result makes
        ' EndTransaction roll back when this method owns the transaction.
        If Success AndAlso Not siteProfile.Items Is Nothing Then
            For Each item In siteProfile.Items
                Success = AddNewSiteProfileItem(siteProfile, item)
                If Not Success Then Exit For
            Next
        End If

        ' EndTransaction receives the outcome, so one call either commits or undoes the parent row
        ' and every item row written above.
        If GCommit Then GGlobal.MDB.EndTransaction(Success)

        If Not Success Then
            GGlobal.GDI.Error.Class = Me.GetType.Name
            GGlobal.GDI.Error.Method = System.Reflection.MethodBase.GetCurrentMethod.Name
            GGlobal.GDI.Error.Info = siteProfile.Code
        End If

        Return Success

    End Function

    Private Function AddNewSiteProfileItem(
        ByVal siteProfile As GSiteProfile,
        ByVal item As GSiteProfileItem
    ) As Boolean

        Dim SQLQuery As String

        SQLQuery = "INSERT INTO SiteProfileItem (SiteProfileCode,ItemType,Enabled,DatabaseType,ServerName)"
        SQLQuery = SQLQuery & " VALUES ("
        SQLQuery = SQLQuery & GBasic.GBString.VBtoSQL(siteProfile.Code)
        ' ItemType and DatabaseType go in unquoted. InitSiteProfileItem reads them back with CType
        ' into GDeclaration enums, so these columns are expected to hold numeric values.
        SQLQuery = SQLQuery & "," & item.ItemType
        ' The Boolean literal depends on GGlobal.MDB.BaseType, because database engines spell true
        ' and false differently.
        SQLQuery = SQLQuery & "," & GBasic.GBBoolean.VBtoSQL(item.Enabled, GGlobal.MDB.BaseType)
        SQLQuery = SQLQuery & "," & item.DatabaseType
        SQLQuery = SQLQuery & "," & GBasic.GBString.VBtoSQL(item.ServerName)
        SQLQuery = SQLQuery & ")"

        Return GGlobal.MDB.ExecuteQuery(SQLQuery)

    End Function

#End Region

#Region " Update "

    Public Function UpdateSiteProfile(
        ByVal siteProfile As GSiteProfile,
        ByVal GCommit As Boolean
    ) As Boolean

        Dim Success As Boolean = True
        Dim SQLQuery As String
        Dim item As GSiteProfileItem

        ' Code is used only in the WHERE clause and is never updated, so renaming a profile is not
        ' possible through this method.
        SQLQuery = " UPDATE SiteProfile SET "
        SQLQuery = SQLQuery & "  Label=" & GBasic.GBString.VBtoSQL(siteProfile.Label)
        SQLQuery = SQLQuery & ", CRMPhotoPath=" & GBasic.GBString.VBtoSQL(siteProfile.CRMPhotoPath)
        SQLQuery = SQLQuery & ", SharedDataPath=" & GBasic.GBString.VBtoSQL(siteProfile.SharedDataPath)
        ' Nothing is placed between the column name and VBtoSQLEgal's result, so that helper
        ' supplies the comparison operator as well as the value.
        SQLQuery = SQLQuery & " WHERE Code" & GBasic.GBString.VBtoSQLEgal(siteProfile.Code)

        If GCommit Then Success = GGlobal.MDB.BeginTransaction()

        If Success Then Success = GGlobal.MDB.ExecuteQuery(SQLQuery)

        ' Items are replaced rather than merged. If Items is Nothing, the profile is left with no
        ' SiteProfileItem rows after this update.
        If Success Then Success = DeleteAllSiteProfileItems(siteProfile.Code)

        If Success AndAlso Not siteProfile.Items Is Nothing Then
            For Each item In siteProfile.Items
                Success = AddNewSiteProfileItem(siteProfile, item)
                If Not Success Then Exit For
            Next
        End If

        If GCommit Then GGlobal.MDB.EndTransaction(Success)

        If Not Success Then
            GGlobal.GDI.Error.Class = Me.GetType.Name
            GGlobal.GDI.Error.Method = System.Reflection.MethodBase.GetCurrentMethod.Name
            GGlobal.GDI.Error.Info = siteProfile.Code
        End If

        Return Success

    End Function

#End Region

#Region " Delete "

    Public Function DeleteSiteProfile(
        ByVal siteProfile As GSiteProfile,
        ByVal GCommit As Boolean
    ) As Boolean

        Dim Success As Boolean = True
        Dim SQLQuery As String

        SQLQuery = " DELETE FROM SiteProfile "
        SQLQuery = SQLQuery & " WHERE Code" & GBasic.GBString.VBtoSQLEgal(siteProfile.Code)

        If GCommit Then Success = GGlobal.MDB.BeginTransaction()

        ' Child rows are deleted before the parent, so no SiteProfileItem rows are left pointing
        ' at a Code that no longer exists.
        If Success Then Success = DeleteAllSiteProfileItems(siteProfile.Code)

        If Success Then Success = GGlobal.MDB.ExecuteQuery(SQLQuery)

        If GCommit Then GGlobal.MDB.EndTransaction(Success)

        If Not Success Then
            GGlobal.GDI.Error.Class = Me.GetType.Name
            GGlobal.GDI.Error.Method = System.Reflection.MethodBase.GetCurrentMethod.Name
            GGlobal.GDI.Error.Info = siteProfile.Code
        End If

        Return Success

    End Function

    Private Function DeleteAllSiteProfileItems(ByVal siteProfileCode As String) As Boolean

        Dim Success As Boolean = True
        Dim SQLQuery As String

        SQLQuery = " DELETE FROM SiteProfileItem "
        SQLQuery = SQLQuery & " WHERE SiteProfileCode" & GBasic.GBString.VBtoSQLEgal(siteProfileCode)

        Return GGlobal.MDB.ExecuteQuery(SQLQuery)

    End Function

#End Region

#Region " Find "

    Public Function FindSiteProfile(
        ByVal Code As String
    ) As GSiteProfile

        Dim SQLQuery As String
        Dim Result As GBasic.GMDBResultSet = Nothing
        Dim siteProfile As GSiteProfile

        SQLQuery = "SELECT * FROM SiteProfile"
        SQLQuery = SQLQuery & " WHERE Code" & GBasic.GBString.VBtoSQLEgal(Code)

        ' A failed query returns Nothing without the not-found warning below, so callers cannot
        ' tell a query error from a missing profile by the return value alone.
        If Not GGlobal.MDB.ExecuteQueryWithResultNoNbr(SQLQuery, Result) Then Return Nothing

        siteProfile = Nothing

        ' A missing row is logged as a warning-level error carrying the searched Code. The result
        ' set is closed before returning.
        If Result.EOF Then
            GGlobal.GDI.Error.InitWithString("SiteProfile not found!", GBasic.GDeclaration.EErrorLevel.EErrorWarning, Me.GetType.ToString, System.Reflection.MethodBase.GetCurrentMethod.ToString, Code)
            Result.Close()
            Return Nothing
        Else
            siteProfile = InitSiteProfile(Result)
        End If

        Result.Close()

        ' If the item query fails, the whole lookup returns Nothing even though the parent row was
        ' found. A profile with no items gets an empty list, not Nothing.
        siteProfile.Items = FindSiteProfileItems(Code)
        If siteProfile.Items Is Nothing Then Return Nothing

        Return siteProfile

    End Function

    Private Function InitSiteProfile(
        ByVal Result As GBasic.GMDBResultSet
    ) As GSiteProfile

        Dim siteProfile As New GSiteProfile

        With siteProfile
            ' Every string column passes through ConvertFromSQL, the read-side counterpart of
            ' VBtoSQL used when writing.
            .Code = GBasic.GBString.ConvertFromSQL(Result.rdoColumns("Code").Value)
            .Label = GBasic.GBString.ConvertFromSQL(Result.rdoColumns("Label").Value)
            .CRMPhotoPath = GBasic.GBString.ConvertFromSQL(Result.rdoColumns("CRMPhotoPath").Value)
            .SharedDataPath = GBasic.GBString.ConvertFromSQL(Result.rdoColumns("SharedDataPath").Value)
        End With

        Return siteProfile

    End Function

    Private Function FindSiteProfileItems(
        ByVal siteProfileCode As String
    ) As List(Of GSiteProfileItem)

        Dim SQLQuery As String
        Dim Result As GBasic.GMDBResultSet = Nothing
        Dim siteProfileItems As List(Of GSiteProfileItem)

        SQLQuery = "SELECT * FROM SiteProfileItem"
        SQLQuery = SQLQuery & " WHERE SiteProfileCode" & GBasic.GBString.VBtoSQLEgal(siteProfileCode)

        ' Nothing means the query failed. A successful query with no matching rows yields an empty
        ' list, which FindSiteProfile treats as valid.
        If Not GGlobal.MDB.ExecuteQueryWithResultNoNbr(SQLQuery, Result) Then Return Nothing

        siteProfileItems = New List(Of GSiteProfileItem)

        ' The loop reads the current row before MoveNext, so a result that starts at EOF adds
        ' nothing and still reaches Close.
        Do Until Result.EOF
            siteProfileItems.Add(InitSiteProfileItem(Result))
            Result.MoveNext()
        Loop

        Result.Close()

        Return siteProfileItems

    End Function

    Private Function InitSiteProfileItem(
        ByVal Result As GBasic.GMDBResultSet
    ) As GSiteProfileItem

        Dim item As New GSiteProfileItem

        With item
            .ItemType = CType(Result.rdoColumns("ItemType").Value, GDeclaration.EDatabaseDescriptor)
            ' Enabled is cast straight to Boolean, whatever form BaseType gave it when written.
            .Enabled = CType(Result.rdoColumns("Enabled").Value, Boolean)
            .DatabaseType = CType(Result.rdoColumns("DatabaseType").Value, GDeclaration.EProfileItemDatabaseType)
            .ServerName = GBasic.GBString.ConvertFromSQL(Result.rdoColumns("ServerName").Value)
        End With

        Return item

    End Function

#End Region

End Class
