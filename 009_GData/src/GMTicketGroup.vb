' Reads and writes ticket groups, group types and the links between groups and tickets by building
' SQL text from entity fields and running it through GGlobal.MDB. Each write method takes a
' GCommit flag. When it is True the method opens its own transaction and hands the success flag to
' EndTransaction. When it is False the method runs inside the caller's transaction, which is how
' DeleteGroup chains several deletions. Lookups fill GGroup and GTicket objects from result rows
' through the private mappers InitGroup and InitTicket. Failures usually record class, method and
' key details in GGlobal.GDI.Error and return False rather than throwing.
Option Explicit On

Imports System.Reflection
Imports GBasic

Friend Class GMTicketGroup

    '======================================= Group ==================================


    Private Enum Error_Renamed
        ''' <summary>
        ''' Codes passed as the second code argument to GDI.Error.Init by FindGroupType and
        ''' FindLinkTicket when a lookup does not match exactly one row.
        ''' </summary>
        EFindGroupType = 0
        EFindGroup = 1
        EFindLinkTicket = 2
    End Enum


    Private Const MyDomain As GDeclaration.EGDDomain = GDeclaration.EGDDomain.EGDDGMTicketGroup

    ''' <summary>
    ''' Inserts one TGroup row. The values are appended in the same order as the column list, so a
    ''' new column must be added to both. Dates go through DateTimeVBtoSQL with the database
    ''' BaseType, which formats them for the connected database type.
    ''' </summary>
    Public Function AddNewGroup(ByVal Group As GGroup, ByVal GCommit As Boolean) As Boolean


        Dim MyExit As Boolean
        Dim MySQLQuery As String
        MyExit = True
        MySQLQuery = " Insert Into TGroup (CompanyCode,Code,Label,InsertDate,UpdateDate,GroupType_Code,ExternalRef)"
        MySQLQuery = MySQLQuery & " values (" & Group.CompanyCode.VBtoSQL
        MySQLQuery = MySQLQuery & "," & Group.Code.VBtoSQL
        MySQLQuery = MySQLQuery & "," & Group.Label.VBtoSQL
        MySQLQuery = MySQLQuery & "," & Group.InsertDate.DateTimeVBtoSQL(GGlobal.MDB.BaseType)
        MySQLQuery = MySQLQuery & "," & Group.UpdateDate.DateTimeVBtoSQL(GGlobal.MDB.BaseType)
        MySQLQuery = MySQLQuery & "," & Group.GroupType_Code.VBtoSQL
        MySQLQuery = MySQLQuery & "," & Group.ExternalRef.VBtoSQL
        MySQLQuery = MySQLQuery & ")"

        ' With GCommit True the insert runs in its own transaction and EndTransaction receives the
        ' outcome. With False the caller's transaction is used and nothing is begun or ended here.
        ' If BeginTransaction fails, the query is skipped.
        If GCommit Then MyExit = GGlobal.MDB.BeginTransaction
        If MyExit Then MyExit = GGlobal.MDB.ExecuteQuery(MySQLQuery)
        If GCommit Then GGlobal.MDB.EndTransaction(MyExit)
        ' Error details are filled only on failure, and Info names the group by company and code
        ' so the failing row can be identified.
        If MyExit = False Then
            GGlobal.GDI.Error.Class = Me.GetType().FullName
            GGlobal.GDI.Error.Method = MethodBase.GetCurrentMethod().Name
            GGlobal.GDI.Error.Info = Group.CompanyCode.Value & " - " & Group.Code.Value
        End If
        AddNewGroup = MyExit
    End Function

    ''' <summary>
    ''' Changes only Label, UpdateDate and ExternalRef of the row identified by CompanyCode,
    ''' GroupType_Code and Code. The key columns and InsertDate are never rewritten, so this method
    ''' cannot move a group to another type or code.
    ''' </summary>
    Public Function UpdateGroup(ByVal Group As GGroup, ByVal GCommit As Boolean) As Boolean
        Dim MyExit As Boolean
        Dim MySQLQuery As String
        MyExit = True
        MySQLQuery = " UPDATE TGroup SET Label = " & Group.Label.VBtoSQL
        MySQLQuery = MySQLQuery & ", UpdateDate = " & Group.UpdateDate.DateTimeVBtoSQL(GGlobal.MDB.BaseType)
        MySQLQuery = MySQLQuery & ",ExternalRef=" & Group.ExternalRef.VBtoSQL
        ' Each VBtoSQLEgal call supplies both the comparison operator and the literal, which is
        ' why the column names are concatenated without an equals sign.
        MySQLQuery = MySQLQuery & " WHERE CompanyCode" & Group.CompanyCode.VBtoSQLEgal
        MySQLQuery = MySQLQuery & " AND GroupType_Code" & Group.GroupType_Code.VBtoSQLEgal
        MySQLQuery = MySQLQuery & " AND Code" & Group.Code.VBtoSQLEgal
        If GCommit Then MyExit = GGlobal.MDB.BeginTransaction
        If MyExit Then MyExit = GGlobal.MDB.ExecuteQuery(MySQLQuery)
        If GCommit Then GGlobal.MDB.EndTransaction(MyExit)
        If MyExit = False Then
            GGlobal.GDI.Error.Class = Me.GetType().FullName
            GGlobal.GDI.Error.Method = MethodBase.GetCurrentMethod().Name
            GGlobal.GDI.Error.Info = Group.CompanyCode.Value & " - " & Group.Code.Value
        End If
        UpdateGroup = MyExit
    End Function

    ''' <summary>
    ''' Removes a group and what depends on it, in this order: its GroupTicket links, then the
    ''' contract links for invoice-type groups, then the TGroup row. Each step runs only if the
    ''' previous one succeeded. When GCommit is True all steps share one transaction, so a failure
    ''' midway passes False to EndTransaction.
    ''' </summary>
    Public Function DeleteGroup(ByVal Group As GGroup, ByVal GCommit As Boolean) As Boolean
        Dim MyExit As Boolean
        Dim MySQLQuery As String
        MyExit = True
        If GCommit Then MyExit = GGlobal.MDB.BeginTransaction
        'lien avec tickets
        If MyExit Then
            MySQLQuery = "DELETE FROM GroupTicket"
            MySQLQuery = MySQLQuery & " WHERE Group_CompanyCode" & Group.CompanyCode.VBtoSQLEgal
            MySQLQuery = MySQLQuery & " AND Group_Type" & Group.GroupType_Code.VBtoSQLEgal
            MySQLQuery = MySQLQuery & " AND Group_Code" & Group.Code.VBtoSQLEgal
            MyExit = GGlobal.MDB.ExecuteQuery(MySQLQuery)

        End If
        'Si le type du groupe est facture alors on supprime les lien entre les contrats et celui-ci.
        If MyExit And Group.GroupType_Code.Value = GGlobal.GDI.GetGroupTypeCode(GDeclaration.EGroupTypeCode.EGTCInvoice).Value Then
            MyExit = GGlobal.MContractCustomer.DeleteInvoiceGroupLinkForAllContractCustomers(Group, False)
        End If

        ' The TGroup row is deleted last, after its link rows, so no GroupTicket row is left
        ' referring to a removed group.
        If MyExit Then
            MySQLQuery = " DELETE FROM TGroup "
            MySQLQuery = MySQLQuery & " WHERE CompanyCode" & Group.CompanyCode.VBtoSQLEgal
            MySQLQuery = MySQLQuery & " AND GroupType_Code" & Group.GroupType_Code.VBtoSQLEgal
            MySQLQuery = MySQLQuery & " AND Code" & Group.Code.VBtoSQLEgal

            MyExit = GGlobal.MDB.ExecuteQuery(MySQLQuery)
        End If
        If GCommit Then GGlobal.MDB.EndTransaction(MyExit)
        If MyExit = False Then
            GGlobal.GDI.Error.Class = Me.GetType().FullName
            GGlobal.GDI.Error.Method = MethodBase.GetCurrentMethod().Name
            GGlobal.GDI.Error.Info = Group.CompanyCode.Value & " - " & Group.Code.Value
        End If
        DeleteGroup = MyExit
    End Function

    ''' <summary>
    ''' Appends every TGroup row of the company to productGroups, whatever its type. An existing
    ''' list is not cleared, so repeated calls accumulate entries. A list is created only when the
    ''' argument is Nothing and at least one row came back, so on zero rows a Nothing argument stays
    ''' Nothing. Example: with 3 rows and a Nothing list, a list of initial capacity 2 is created
    ''' and ends holding 3 groups.
    ''' </summary>
    Public Function FindAllProductGroups(companyCode As GBString, ByRef productGroups As List(Of GGroup)) As Boolean
        Dim success As Boolean
        Dim sqlQuery As String
        Dim myResult As GMDBResultSet = Nothing
        Dim resultCounter As Integer

        sqlQuery = " SELECT DISTINCT *"
        sqlQuery += " FROM TGroup "
        sqlQuery = sqlQuery & " WHERE CompanyCode" & companyCode.VBtoSQLEgal

        ' ExecuteQueryWithResult also returns the row count in resultCounter, which gates the read
        ' loop and sizes a newly created list.
        success = GGlobal.MDB.ExecuteQueryWithResult(sqlQuery, myResult, resultCounter)
        If success AndAlso resultCounter > 0 Then
            If productGroups Is Nothing Then
                productGroups = New List(Of GGroup)(resultCounter - 1)
            End If
            myResult.MoveFirst()
            While Not myResult.EOF
                Dim group As New GGroup
                Me.InitGroup(myResult, group)
                productGroups.Add(group)
                myResult.MoveNext()
            End While
        End If

        ' The result set is closed whenever one was returned, whether or not the rows were read.
        If myResult IsNot Nothing Then
            myResult.Close()
        End If

        ' Only the company code goes into Info because it is the only filter of this query.
        If success = False Then
            GGlobal.GDI.Error.Class = Me.GetType().FullName
            GGlobal.GDI.Error.Method = MethodBase.GetCurrentMethod().Name
            GGlobal.GDI.Error.Info = companyCode.Value
        End If
        Return success
    End Function

    ''' <summary>
    ''' Same as the overload above, narrowed to one group type; the same append and Nothing-list
    ''' rules apply.
    ''' </summary>
    Public Function FindAllProductGroups(companyCode As GBString, groupType As GBString, ByRef productGroups As List(Of GGroup)) As Boolean
        Dim success As Boolean
        Dim sqlQuery As String
        Dim myResult As GMDBResultSet = Nothing
        Dim resultCounter As Integer

        'récupérer tous les groupes du type donné de la société
        sqlQuery = " SELECT DISTINCT *"
        sqlQuery += " FROM TGroup "
        sqlQuery = sqlQuery & " WHERE CompanyCode" & companyCode.VBtoSQLEgal
        sqlQuery = sqlQuery & " AND GroupType_Code" & groupType.VBtoSQLEgal

        success = GGlobal.MDB.ExecuteQueryWithResult(sqlQuery, myResult, resultCounter)
        If success AndAlso resultCounter > 0 Then
            If productGroups Is Nothing Then
                productGroups = New List(Of GGroup)(resultCounter - 1)
            End If
            myResult.MoveFirst()
            While Not myResult.EOF
                Dim group As New GGroup
                Me.InitGroup(myResult, group)
                productGroups.Add(group)
                myResult.MoveNext()
            End While
        End If

        If myResult IsNot Nothing Then
            myResult.Close()
        End If

        If success = False Then
            GGlobal.GDI.Error.Class = Me.GetType().FullName
            GGlobal.GDI.Error.Method = MethodBase.GetCurrentMethod().Name
            GGlobal.GDI.Error.Info = companyCode.Value
        End If
        Return success
    End Function

    ''' <summary>
    ''' Loads the single group matching company, type and code into Group. Zero matches and several
    ''' matches both count as failure: an error is raised through GDI.Error.Init and Group is left
    ''' unchanged. Returns True only when the query ran and exactly one row matched.
    ''' </summary>
    Public Function FindGroup(ByVal CompanyCode As gbstring, ByVal GroupType As gbstring, ByVal Code As gbstring, ByRef Group As GGroup) As Boolean
        Dim MyExit As Boolean
        Dim MySQLQuery As String
        Dim MyResult As GMDBResultSet = Nothing
        Dim RC As Integer
        MySQLQuery = " SELECT CompanyCode,Code,Label,InsertDate,UpdateDate,GroupType_Code,ExternalRef"
        MySQLQuery = MySQLQuery & " FROM TGroup "
        MySQLQuery = MySQLQuery & " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal
        MySQLQuery = MySQLQuery & " AND GroupType_Code" & GroupType.VBtoSQLEgal
        MySQLQuery = MySQLQuery & " AND Code" & Code.VBtoSQLEgal
        MyExit = GGlobal.MDB.ExecuteQueryWithResult(MySQLQuery, MyResult, RC)
        If MyExit Then
            If RC <> 1 Then
                GGlobal.GDI.Error.Init(GGlobal.MMessage, 6, 1, GBasic.GDeclaration.EErrorLevel.ELError, "GMTicketGroup", "FindGroup", CompanyCode.Value & " " & Code.Value, "", 0, "")
                MyExit = False
            Else
                ' InitGroup reads the columns of the current row, which here is the only row
                ' returned.
                Me.InitGroup(MyResult, Group)
            End If
        End If
        If MyResult IsNot Nothing Then Call MyResult.Close()
        FindGroup = MyExit

    End Function

    ''' <summary>
    ''' Returns every group whose ExternalRef matches, across all companies and types. Nothing means
    ''' the query failed, while an empty collection means there was no match. Unlike the other
    ''' lookups, this one records nothing in GDI.Error.
    ''' </summary>
    Public Function FindGroupByExternalRef(ByVal ExternalRef As GBasic.gbstring) As GGenericCollection(Of GGroup)

        Dim success As Boolean
        Dim sqlQuery As String
        Dim result As GMDBResultSet = Nothing
        FindGroupByExternalRef = Nothing
        Dim rc As Integer

        sqlQuery = " SELECT CompanyCode,Code,Label,InsertDate,UpdateDate,GroupType_Code,ExternalRef"
        sqlQuery += " FROM TGroup "
        sqlQuery += " WHERE ExternalRef" & ExternalRef.VBtoSQLEgal()

        success = GGlobal.MDB.ExecuteQueryWithResult(sqlQuery, result, rc)
        If success Then
            FindGroupByExternalRef = New GGenericCollection(Of GGroup)
            Do While Not result.EOF
                Dim group As New GGroup
                Me.InitGroup(result, group)
                FindGroupByExternalRef.Add(group)
                result.MoveNext()
            Loop
        End If

        If result IsNot Nothing Then
            result.Close()
        End If
    End Function

    ''' <summary>
    ''' Copies the seven TGroup columns of the result set's current row into the given group,
    ''' converting each through SQLToVB. It does not move the cursor; callers advance it. Any SELECT
    ''' feeding this method must return all seven columns.
    ''' </summary>
    Private Sub InitGroup(ByVal MyResult As GMDBResultSet, ByRef Group As GGroup)

        Group.CompanyCode.SQLToVB(MyResult.rdoColumns("CompanyCode").Value)
        Group.Code.SQLToVB(MyResult.rdoColumns("Code").Value)
        Group.GroupType_Code.SQLToVB(MyResult.rdoColumns("GroupType_Code").Value)
        Group.Label.SQLToVB(MyResult.rdoColumns("Label").Value)
        Group.InsertDate.SQLToVB(MyResult.rdoColumns("InsertDate").Value)
        Group.UpdateDate.SQLToVB(MyResult.rdoColumns("UpdateDate").Value)
        Group.ExternalRef.SQLToVB(MyResult.rdoColumns("ExternalRef").Value)
    End Sub

    ''' <summary>
    ''' Duplicates the ticket links of CopyGroup onto Group: each GroupTicket row of CopyGroup is
    ''' inserted again with Group's company, type and code and the same ticket key. The link's own
    ''' CompanyCode column takes the CompanyCode argument, or Group's company when that argument is
    ''' empty. Example: if CopyGroup links tickets A and B, two rows are inserted for Group with the
    ''' same ticket fields.
    ''' </summary>
    Public Function CopyLinks(ByRef Group As GGroup, ByRef CopyGroup As GGroup, ByRef GCommit As Boolean, Optional ByVal CompanyCode As String = "") As Boolean
        Dim myResult As GMDBResultSet = Nothing
        Dim myRC As Int16
        Dim myQuery As String
        Dim myCompanyCode As New GBasic.GBString
        Dim myTicketField As New GBasic.GBString
        Dim myExit As Boolean
        If CompanyCode = "" Then
            myCompanyCode.Value = Group.CompanyCode.Value
        Else
            myCompanyCode.Value = CompanyCode
        End If
        '***************** Init
        myExit = True
        ' With GCommit True, the select and every insert below share one transaction.
        If GCommit Then myExit = GGlobal.MDB.BeginTransaction
        Dim Counter As Integer
        myQuery = " SELECT Ticket_CompanyCode,Ticket_Code,Ticket_MinUnit"
        myQuery = myQuery & " FROM GroupTicket"
        myQuery = myQuery & " WHERE Group_CompanyCode" & CopyGroup.CompanyCode.VBtoSQLEgal
        myQuery = myQuery & " AND Group_Type" & CopyGroup.GroupType_Code.VBtoSQLEgal
        myQuery = myQuery & " AND Group_Code" & CopyGroup.Code.VBtoSQLEgal
        If myExit Then myExit = GGlobal.MDB.ExecuteQueryWithResult(myQuery, myResult, Counter)
        If myExit Then
            ' The loop runs Counter times, reading the current row and then advancing. It stops at
            ' the first failed insert and passes False on to EndTransaction.
            For myRC = 0 To Counter - 1
                myQuery = "INSERT INTO GroupTicket (CompanyCode,Group_CompanyCode,Group_Type,Group_Code,Ticket_CompanyCode,Ticket_Code,Ticket_MinUnit)"
                myQuery = myQuery & " VALUES (" & myCompanyCode.VBtoSQL
                myQuery = myQuery & "," & Group.CompanyCode.VBtoSQL
                myQuery = myQuery & "," & Group.GroupType_Code.VBtoSQL
                myQuery = myQuery & "," & Group.Code.VBtoSQL
                ' Ticket text fields pass through a GBString so that VBtoSQL formats them, while
                ' Ticket_MinUnit is appended as its raw numeric value.
                myTicketField.SQLToVB(myResult.rdoColumns("Ticket_CompanyCode").Value)
                myQuery = myQuery & "," & myTicketField.VBtoSQL
                myTicketField.SQLToVB(myResult.rdoColumns("Ticket_Code").Value)
                myQuery = myQuery & "," & myTicketField.VBtoSQL
                myQuery = myQuery & "," & myResult.rdoColumns("Ticket_MinUnit").Value

                myQuery = myQuery & ")"
                myExit = GGlobal.MDB.ExecuteQuery(myQuery)
                myResult.MoveNext()
                If myExit = False Then Exit For

            Next myRC
        End If
        If GCommit Then GGlobal.MDB.EndTransaction(myExit)
        If myExit = False Then
            GGlobal.GDI.Error.Class = Me.GetType().FullName
            GGlobal.GDI.Error.Method = MethodBase.GetCurrentMethod().Name
            GGlobal.GDI.Error.Info = Group.CompanyCode.Value & " - " & Group.Code.Value
        End If
        ' The result set is closed only after the transaction has ended.
        If myResult IsNot Nothing Then Call myResult.Close()
        CopyLinks = myExit
    End Function

    ''' <summary>
    ''' Inserts one GroupType row, with Exclusive formatted for the database type through BaseType.
    ''' On failure, Info holds the code and the label.
    ''' </summary>
    Public Function AddNewGroupType(ByRef GroupType As GGroupType, ByRef GCommit As Boolean) As Boolean
        Dim MyExit As Boolean
        Dim MySQLQuery As String
        MyExit = True
        MySQLQuery = " INSERT INTO GroupType (Code,Label,Exclusive)"
        MySQLQuery = MySQLQuery & " values (" & GroupType.Code.VBtoSQL
        MySQLQuery = MySQLQuery & "," & GroupType.Label.VBtoSQL
        MySQLQuery = MySQLQuery & "," & GroupType.Exclusive.VBtoSQL(GGlobal.MDB.BaseType)
        MySQLQuery = MySQLQuery & ")"
        If GCommit Then MyExit = GGlobal.MDB.BeginTransaction
        If MyExit Then MyExit = GGlobal.MDB.ExecuteQuery(MySQLQuery)
        If GCommit Then GGlobal.MDB.EndTransaction(MyExit)
        If MyExit = False Then
            GGlobal.GDI.Error.Class = Me.GetType().FullName
            GGlobal.GDI.Error.Method = MethodBase.GetCurrentMethod().Name
            GGlobal.GDI.Error.Info = GroupType.Code.Value & " - " & GroupType.Label.Value
        End If
        AddNewGroupType = MyExit
    End Function

    ''' <summary>
    ''' Rewrites Label and Exclusive of the group type identified by Code; Code is the key and is
    ''' never changed.
    ''' </summary>
    Public Function UpdateGroupType(ByVal GroupType As GGroupType, ByVal GCommit As Boolean) As Boolean
        Dim MyExit As Boolean
        Dim MySQLQuery As String
        MyExit = True

        MySQLQuery = " Update GroupType set Label=" & GroupType.Label.VBtoSQL
        MySQLQuery = MySQLQuery & ",Exclusive=" & GroupType.Exclusive.VBtoSQL(GGlobal.MDB.BaseType)
        MySQLQuery = MySQLQuery & " WHERE Code" & GroupType.Code.VBtoSQLEgal
        If GCommit Then MyExit = GGlobal.MDB.BeginTransaction
        If MyExit Then
            MyExit = GGlobal.MDB.ExecuteQuery(MySQLQuery)
        End If
        If GCommit Then GGlobal.MDB.EndTransaction(MyExit)
        If MyExit = False Then
            GGlobal.GDI.Error.Class = Me.GetType().FullName
            GGlobal.GDI.Error.Method = MethodBase.GetCurrentMethod().Name
            GGlobal.GDI.Error.Info = GroupType.Code.Value
        End If
        UpdateGroupType = MyExit
    End Function

    ''' <summary>
    ''' Loads the group type with the given code. As in FindGroup, any count other than one is an
    ''' error raised with EFindGroupType, and GroupType is filled only on exactly one match.
    ''' Exclusive is converted to Boolean with CType.
    ''' </summary>
    Public Function FindGroupType(ByVal Code As gbstring, ByRef GroupType As GGroupType) As Boolean
        Dim MyExit As Boolean
        Dim MySQLQuery As String
        Dim MyResult As GMDBResultSet = Nothing
        Dim RC As Integer
        MySQLQuery = " SELECT Code,Label,Exclusive FROM GroupType "
        MySQLQuery = MySQLQuery & " WHERE Code" & Code.VBtoSQLEgal
        MyExit = GGlobal.MDB.ExecuteQueryWithResult(MySQLQuery, MyResult, RC)
        If MyExit Then
            If RC <> 1 Then
                GGlobal.GDI.Error.Init(GGlobal.MMessage, 6, Error_Renamed.EFindGroupType, GBasic.GDeclaration.EErrorLevel.ELError, "GMTicketGroup", "FindGroupType", Code.Value, "", 0, "")
                MyExit = False
            Else
                GroupType.Code.SQLToVB(MyResult.rdoColumns("Code").Value)
                GroupType.Label.SQLToVB(MyResult.rdoColumns("Label").Value)
                GroupType.Exclusive.Value = CType(MyResult.rdoColumns("Exclusive").Value, Boolean)
            End If
        End If
        If MyResult IsNot Nothing Then Call MyResult.Close()
        FindGroupType = MyExit

    End Function


    '************************************************ Ticket for Group 

    Public Function LinkTicket(ByVal Group As GGroup, ByVal Ticket As GTicket, ByVal GCommit As Boolean, Optional ByVal CompanyCode As String = "") As Boolean
        Dim MySQLQuery As String
        Dim MyExit As Boolean
        Dim MyCompanyCode As New GBasic.GBString
        ' Link rows carry their own CompanyCode, taken from the optional argument or, when it is
        ' empty, from the group. CopyLinks, DeleteAllLinkGroup and UnLinkTicket use the same rule.
        If CompanyCode = "" Then
            MyCompanyCode.Value = Group.CompanyCode.Value
        Else
            MyCompanyCode.Value = CompanyCode
        End If
        MyExit = True
        If GCommit Then MyExit = GGlobal.MDB.BeginTransaction
        If MyExit Then
            ' Inserts one GroupTicket row keyed by the group triple and the ticket triple of
            ' company, code and MinUnit. MinUnit is appended unquoted as a number. This method
            ' returns only the flag and sets no GDI.Error fields.
            MySQLQuery = "INSERT INTO GroupTicket (CompanyCode,Group_CompanyCode,Group_Type,Group_Code,Ticket_CompanyCode,Ticket_Code,Ticket_MinUnit)"
            MySQLQuery = MySQLQuery & " values (" & MyCompanyCode.VBtoSQL
            MySQLQuery = MySQLQuery & "," & Group.CompanyCode.VBtoSQL
            MySQLQuery = MySQLQuery & "," & Group.GroupType_Code.VBtoSQL
            MySQLQuery = MySQLQuery & "," & Group.Code.VBtoSQL
            MySQLQuery = MySQLQuery & "," & Ticket.CompanyCode.VBtoSQL
            MySQLQuery = MySQLQuery & "," & Ticket.Code.VBtoSQL
            MySQLQuery = MySQLQuery & "," & Ticket.MinUnit
            MySQLQuery = MySQLQuery & ")"
            MyExit = GGlobal.MDB.ExecuteQuery(MySQLQuery)

        End If
        If GCommit Then GGlobal.MDB.EndTransaction(MyExit)
        LinkTicket = MyExit
    End Function

    ''' <summary>
    ''' Removes every ticket link of the group whose link CompanyCode matches. The link delete in
    ''' DeleteGroup ignores that column, whereas here rows with another link company are kept.
    ''' </summary>
    Public Function DeleteAllLinkGroup(ByVal Group As GGroup, ByVal GCommit As Boolean, Optional ByVal CompanyCode As String = "") As Boolean
        Dim MySQLQuery As String
        Dim MyExit As Boolean
        Dim MyCompanyCode As New GBasic.GBString
        If CompanyCode = "" Then
            MyCompanyCode.Value = Group.CompanyCode.Value
        Else
            MyCompanyCode.Value = CompanyCode
        End If
        MyExit = True
        If GCommit Then MyExit = GGlobal.MDB.BeginTransaction
        If MyExit Then

            MySQLQuery = "DELETE FROM GroupTicket"
            MySQLQuery = MySQLQuery & " WHERE CompanyCode" & MyCompanyCode.VBtoSQLEgal
            MySQLQuery = MySQLQuery & " AND Group_CompanyCode" & Group.CompanyCode.VBtoSQLEgal
            MySQLQuery = MySQLQuery & " AND Group_Type" & Group.GroupType_Code.VBtoSQLEgal
            MySQLQuery = MySQLQuery & " AND Group_Code" & Group.Code.VBtoSQLEgal

            MyExit = GGlobal.MDB.ExecuteQuery(MySQLQuery)
        End If
        If GCommit Then GGlobal.MDB.EndTransaction(MyExit)
        DeleteAllLinkGroup = MyExit
    End Function

    ''' <summary>
    ''' Deletes the one link between the group and the ticket, matching all seven columns that
    ''' LinkTicket writes.
    ''' </summary>
    Public Function UnLinkTicket(ByVal Group As GGroup, ByVal Ticket As GTicket, ByVal GCommit As Boolean, Optional ByVal CompanyCode As String = "") As Boolean

        Dim MySQLQuery As String
        Dim MyExit As Boolean
        Dim MyCompanyCode As New GBasic.GBString
        If CompanyCode = "" Then
            MyCompanyCode.Value = Group.CompanyCode.Value
        Else
            MyCompanyCode.Value = CompanyCode
        End If
        MyExit = True
        If GCommit Then MyExit = GGlobal.MDB.BeginTransaction
        If MyExit Then
            MySQLQuery = "DELETE FROM GroupTicket"
            MySQLQuery = MySQLQuery & " WHERE CompanyCode" & MyCompanyCode.VBtoSQLEgal
            MySQLQuery = MySQLQuery & " AND Group_CompanyCode" & Group.CompanyCode.VBtoSQLEgal
            MySQLQuery = MySQLQuery & " AND Group_Type" & Group.GroupType_Code.VBtoSQLEgal
            MySQLQuery = MySQLQuery & " AND Group_Code" & Group.Code.VBtoSQLEgal
            MySQLQuery = MySQLQuery & " AND Ticket_CompanyCode" & Ticket.CompanyCode.VBtoSQLEgal
            MySQLQuery = MySQLQuery & " AND Ticket_Code" & Ticket.Code.VBtoSQLEgal
            MySQLQuery = MySQLQuery & " AND Ticket_MinUnit=" & Ticket.MinUnit
            MyExit = GGlobal.MDB.ExecuteQuery(MySQLQuery)
        End If
        If GCommit Then GGlobal.MDB.EndTransaction(MyExit)
        UnLinkTicket = MyExit
    End Function


    ''' <summary>
    ''' Fills tickets with every Ticket row joined to the group through GroupTicket on the ticket
    ''' triple, keyed by company, code and MinUnit. A dictionary that is passed in is cleared first,
    ''' so results never mix with earlier contents.
    ''' </summary>
    Public Function GetIncludedTickets(ByVal group As GGroup, ByRef tickets As Generic.Dictionary(Of GTicketCodeUsage, GTicket)) As Boolean

        Dim result As GMDBResultSet = Nothing
        If tickets Is Nothing Then
            tickets = New Generic.Dictionary(Of GTicketCodeUsage, GTicket)
        Else
            tickets.Clear()
        End If
        Dim sqlQuery = " SELECT T.*"
        sqlQuery = sqlQuery & " FROM [GroupTicket] AS GT, [Ticket] AS T"
        sqlQuery = sqlQuery & " WHERE GT.[Ticket_CompanyCode] = T.[CompanyCode]"
        sqlQuery = sqlQuery & " AND GT.[Ticket_Code] = T.[Code]"
        sqlQuery = sqlQuery & " AND GT.[Ticket_MinUnit] = T.[MinUnit]"
        sqlQuery = sqlQuery & " AND GT.[Group_CompanyCode]" & group.CompanyCode.VBtoSQLEgal
        sqlQuery = sqlQuery & " AND GT.[Group_Type]" & group.GroupType_Code.VBtoSQLEgal
        sqlQuery = sqlQuery & " AND GT.[Group_Code]" & group.Code.VBtoSQLEgal

        ' OrderByClause appends the product sort order for the current company, qualified with the
        ' alias T.
        sqlQuery = sqlQuery & GGlobal.GDI.OrderByClause(GGlobal.GDI.CompanyCode, GData.GDeclaration.EDataType.EDTProduct, "T")

        ' The NoNbr variant returns no row count, so reading relies only on EOF. The flag is
        ' assigned to the function name and doubles as the return value.
        GetIncludedTickets = GGlobal.MDB.ExecuteQueryWithResultNoNbr(sqlQuery, result)

        If GetIncludedTickets AndAlso result IsNot Nothing Then
            Do While Not result.EOF
                Dim myProduct As New GTicket
                Call InitTicket(result, myProduct)
                ' Dictionary.Add throws when two rows produce the same key, so the join must yield
                ' each ticket triple at most once.
                tickets.Add(New GTicketCodeUsage(myProduct.CompanyCode.Value, myProduct.Code.Value, myProduct.MinUnit), myProduct)
                result.MoveNext()
            Loop
        End If

        If result IsNot Nothing Then
            result.Close()
        End If

        If GetIncludedTickets = False Then
            GGlobal.GDI.Error.Class = Me.GetType().FullName
            GGlobal.GDI.Error.Method = MethodBase.GetCurrentMethod().Name
            GGlobal.GDI.Error.Info = group.CompanyCode.Value & " - " & group.Code.Value & " - " & group.GroupType_Code.Value
        End If

    End Function


    ''' <summary>
    ''' Lists the groups of one type that contain a ticket whose unit range covers the usage.
    ''' Returns Nothing for a Nothing ticket or a failed query, and an empty list when nothing
    ''' matches. Only company, code and type of each group are read.
    ''' </summary>
    Public Function GetGroupFromTicket(ByVal ticket As GTicketCodeUsage, ByVal GroupType As GData.GDeclaration.EGroupTypeCode) As List(Of GData.GGroup)
        If ticket Is Nothing Then Return Nothing
        Dim sqlQuery = "SELECT DISTINCT GT.CompanyCode,GT.Group_Code, GT.Group_Type"
        sqlQuery = sqlQuery & " FROM [GroupTicket] AS GT, [Ticket] AS T"
        sqlQuery = sqlQuery & " WHERE GT.[Ticket_CompanyCode] = T.[CompanyCode]"
        sqlQuery = sqlQuery & " AND GT.[Ticket_Code] = T.[Code]"
        sqlQuery = sqlQuery & " AND GT.[Ticket_MinUnit] = T.[MinUnit]"

        sqlQuery = sqlQuery & " AND GT.Group_Type" & GGlobal.GDI.GetGroupTypeCode(GroupType).VBtoSQLEgal
        sqlQuery = sqlQuery & " AND T.CompanyCode" & New GBasic.GBString(ticket.CompanyCode).VBtoSQLEgal
        sqlQuery = sqlQuery & " AND T.Code" & New GBasic.GBString(ticket.Code).VBtoSQLEgal
        ' Range test on usage: a ticket with MinUnit 1 and MaxUnit 10 matches Usage 5 or 10 but
        ' not 11. Several ranges of the same ticket code can match, and DISTINCT keeps each group
        ' once.
        sqlQuery = sqlQuery & " AND T.MinUnit <=" & ticket.Usage
        sqlQuery = sqlQuery & " AND T.MaxUnit >=" & ticket.Usage

        Dim result As GMDBResultSet = Nothing
        If GGlobal.MDB.ExecuteQueryWithResultNoNbr(sqlQuery, result) Then

            Dim groups = New List(Of GGroup)
            While Not result.EOF
                Dim group As New GGroup
                ' The link's own CompanyCode column, not Group_CompanyCode, fills the group's
                ' company.
                group.CompanyCode.SQLToVB(result.rdoColumns("CompanyCode").Value)
                group.Code.SQLToVB(result.rdoColumns("Group_Code").Value)
                group.GroupType_Code.SQLToVB(result.rdoColumns("Group_Type").Value)
                groups.Add(group)
                result.MoveNext()
            End While

            Return groups
        End If

        Return Nothing
    End Function

    ''' <summary>
    ''' Copies the Ticket columns of the current row into Ticket. MinUnit, MaxUnit, Type and
    ''' SortOrder go through CType or CLng, so those columns need convertible non-null values. The
    ''' other fields use SQLToVB.
    ''' </summary>
    Private Sub InitTicket(ByVal ticketResult As GMDBResultSet, ByRef Ticket As GTicket)

        Ticket.CompanyCode.SQLToVB(ticketResult.rdoColumns("CompanyCode").Value)
        Ticket.Code.SQLToVB(ticketResult.rdoColumns("Code").Value)
        Ticket.MinUnit = CType(ticketResult.rdoColumns("MinUnit").Value, Int16)
        Ticket.MaxUnit = CType(ticketResult.rdoColumns("MaxUnit").Value, Int16)
        Ticket.TType = CType(ticketResult.rdoColumns("Type").Value, GBasic.GDeclaration.ETicketType)
        Ticket.Label.SQLToVB(ticketResult.rdoColumns("Label").Value)
        Ticket.InsertDate.SQLToVB(ticketResult.rdoColumns("InsertDate").Value)
        Ticket.UpdateDate.SQLToVB(ticketResult.rdoColumns("UpdateDate").Value)
        Ticket.ProductType_CompanyCode.SQLToVB(ticketResult.rdoColumns("ProductType_CompanyCode").Value)
        Ticket.ProductType_Code.SQLToVB(ticketResult.rdoColumns("ProductType_Code").Value)
        Ticket.CustomerType_CompanyCode.SQLToVB(ticketResult.rdoColumns("CustomerType_CompanyCode").Value)
        Ticket.CustomerType_Code.SQLToVB(ticketResult.rdoColumns("CustomerType_Code").Value)
        Ticket.Unit_CompanyCode.SQLToVB(ticketResult.rdoColumns("Unit_CompanyCode").Value)
        Ticket.Unit_Code.SQLToVB(ticketResult.rdoColumns("Unit_Code").Value)

        Ticket.SortOrder = CLng(ticketResult.rdoColumns("SortOrder").Value)

    End Sub

    '***********************************************************************
    '*Summary : Test l'existance d'un lien entre un groupe et un ticket
    Public Function FindLinkTicket(ByVal Group As GGroup, ByVal Ticket As GTicket) As Boolean
        Dim MySQLQuery As String
        Dim MyExit As Boolean
        Dim MyResult As GMDBResultSet = Nothing
        Dim RC As Integer
        ' Returns True only when exactly one link row matches the group and ticket keys. Zero rows
        ' or several raise EFindLinkTicket and return False, so a missing link is reported as an
        ' error as well as by the False result.
        MySQLQuery = " SELECT * FROM GroupTicket"
        MySQLQuery = MySQLQuery & " WHERE Group_CompanyCode" & Group.CompanyCode.VBtoSQLEgal
        MySQLQuery = MySQLQuery & " AND Group_Type" & Group.GroupType_Code.VBtoSQLEgal
        MySQLQuery = MySQLQuery & " AND Group_Code" & Group.Code.VBtoSQLEgal
        MySQLQuery = MySQLQuery & " AND Ticket_CompanyCode" & Ticket.CompanyCode.VBtoSQLEgal
        MySQLQuery = MySQLQuery & " AND Ticket_Code" & Ticket.Code.VBtoSQLEgal
        MySQLQuery = MySQLQuery & " AND Ticket_MinUnit=" & Ticket.MinUnit
        MyExit = GGlobal.MDB.ExecuteQueryWithResult(MySQLQuery, MyResult, RC)
        If MyExit Then
            ' Both statements after Then, joined by the colon, belong to the single-line If, so
            ' MyExit is cleared only when the count is not one.
            If RC <> 1 Then GGlobal.GDI.Error.Init(GGlobal.MMessage, 6, Error_Renamed.EFindLinkTicket, GBasic.GDeclaration.EErrorLevel.ELError, "GMTicketGroup", "FindLinkTicket", Group.CompanyCode.Value & " " & Group.Code.Value & " " & Ticket.CompanyCode.Value & " " & Str(Ticket.MinUnit), "", 0, "") : MyExit = False
        End If
        If MyResult IsNot Nothing Then Call MyResult.Close()
        FindLinkTicket = MyExit
    End Function

    '************************************************************************
    '*Summary : Test si un ticket est associé à un autre groupe de même type
    Public Function IsLinkTicketOtherGroup(ByVal Group As GGroup, ByVal Ticket As GTicket, ByRef Result As Boolean) As Boolean
        Dim MySQLQuery As String
        Dim MyExit As Boolean
        Dim MyResult As GMDBResultSet = Nothing
        Dim RC As Integer
        ' Counts the GroupTicket links of the ticket to any group of the given group's type,
        ' including the given group itself. Result becomes True only when that count is zero and
        ' False otherwise. The return value tells only whether the query ran; when it did not,
        ' Result is left untouched.
        MySQLQuery = " SELECT COUNT(A.Ticket_Code) AS NBR "
        MySQLQuery = MySQLQuery & " FROM GroupTicket A, TGroup B "
        MySQLQuery = MySQLQuery & " WHERE A.Ticket_CompanyCode" & Ticket.CompanyCode.VBtoSQLEgal
        MySQLQuery = MySQLQuery & " AND A.Ticket_Code" & Ticket.Code.VBtoSQLEgal
        MySQLQuery = MySQLQuery & " AND A.Ticket_MinUnit=" & Ticket.MinUnit
        MySQLQuery = MySQLQuery & " AND A.Group_CompanyCode=B.CompanyCode"
        MySQLQuery = MySQLQuery & " AND A.Group_Type=B.GroupType_Code"
        MySQLQuery = MySQLQuery & " AND A.Group_Code=B.Code"
        MySQLQuery = MySQLQuery & " AND B.GroupType_Code" & Group.GroupType_Code.VBtoSQLEgal
        MyExit = GGlobal.MDB.ExecuteQueryWithResult(MySQLQuery, MyResult, RC)
        If MyExit Then
            If MyResult.rdoColumns("NBR").Value <> 0 Then
                Result = False

            Else
                Result = True
            End If
        End If
        If MyResult IsNot Nothing Then Call MyResult.Close()
        IsLinkTicketOtherGroup = MyExit
    End Function

    '************************************************************************
    '*Summary : Test si au moins un ticket est associé à un autre groupe de même type
    Public Function IsLinkTicketsOtherGroup(ByVal Group As GGroup, ByRef Result As Boolean) As Boolean
        Dim MySQLQuery As String
        Dim MyExit As Boolean
        Dim MyResult As GMDBResultSet = Nothing
        Dim RC As Integer
        ' Counts pairs where a ticket linked to the given group is also linked to a different
        ' group of the same type. Result is False when at least one such pair exists and True when
        ' none does. As in IsLinkTicketOtherGroup, Result is not set when the query fails.
        MySQLQuery = " SELECT COUNT(B.Group_Code) AS NBR "
        MySQLQuery = MySQLQuery & " FROM GroupTicket A,GroupTicket B, TGroup C "
        MySQLQuery = MySQLQuery & " WHERE A.Group_CompanyCode" & Group.CompanyCode.VBtoSQLEgal
        MySQLQuery = MySQLQuery & " AND A.Group_Type" & Group.GroupType_Code.VBtoSQLEgal
        MySQLQuery = MySQLQuery & " AND A.Group_Code" & Group.Code.VBtoSQLEgal
        MySQLQuery = MySQLQuery & " AND A.Ticket_CompanyCode = B.Ticket_CompanyCode "
        MySQLQuery = MySQLQuery & " AND A.Ticket_Code = B.Ticket_Code "
        MySQLQuery = MySQLQuery & " AND A.Ticket_MinUnit=B.Ticket_MinUnit "
        ' Each of the three key columns has its own inequality, joined by OR. A row of B
        ' qualifies when it is another group than the given one.
        MySQLQuery = MySQLQuery & " AND (B.Group_CompanyCode" & Group.CompanyCode.VBtoSQLDiff
        MySQLQuery = MySQLQuery & " OR B.Group_Type" & Group.GroupType_Code.VBtoSQLDiff
        MySQLQuery = MySQLQuery & " OR B.Group_Code" & Group.Code.VBtoSQLDiff & ")"
        ' The join with TGroup C limits B to groups that exist in TGroup and are of the given
        ' type.
        MySQLQuery = MySQLQuery & " AND B.Group_CompanyCode=C.CompanyCode "
        MySQLQuery = MySQLQuery & " AND B.Group_Type=C.GroupType_Code"
        MySQLQuery = MySQLQuery & " AND B.Group_Code=C.Code"
        MySQLQuery = MySQLQuery & " AND C.GroupType_Code" & Group.GroupType_Code.VBtoSQLEgal
        MyExit = GGlobal.MDB.ExecuteQueryWithResult(MySQLQuery, MyResult, RC)
        If MyExit Then
            If MyResult.rdoColumns("NBR").Value <> 0 Then
                Result = False

            Else
                Result = True
            End If
        End If
        If MyResult IsNot Nothing Then Call MyResult.Close()
        IsLinkTicketsOtherGroup = MyExit
    End Function

    '*Summary : Test l'existance d'un groupe dans un groupe de prix
    Public Function IsLinkGroupInPriceGroup(ByRef Group As GGroup, ByRef Result As Boolean) As Boolean
        Dim MySQLQuery As String
        Dim MyExit As Boolean
        Dim MyResult As GMDBResultSet = Nothing
        Dim RC As Integer

        ' Result is True when at least one PriceGroup row references the group's company, type and
        ' code, and False when none does.
        MySQLQuery = " SELECT COUNT(Code) AS NBR "
        MySQLQuery = MySQLQuery & " FROM PriceGroup  "
        MySQLQuery = MySQLQuery & " WHERE CompanyCode" & Group.CompanyCode.VBtoSQLEgal
        MySQLQuery = MySQLQuery & " AND Group_Type" & Group.GroupType_Code.VBtoSQLEgal
        MySQLQuery = MySQLQuery & " AND Group_Code" & Group.Code.VBtoSQLEgal

        MyExit = GGlobal.MDB.ExecuteQueryWithResult(MySQLQuery, MyResult, RC)
        If MyExit Then
            If MyResult.rdoColumns("NBR").Value < 1 Then
                Result = False

            Else
                Result = True
            End If
        End If
        If MyResult IsNot Nothing Then Call MyResult.Close()
        IsLinkGroupInPriceGroup = MyExit
    End Function

    '*Summary : Test l'existance d'un prix dans un groupe de prix d'un ticket
    Public Function IsPriceExist(ByRef Group As GGroup, ByRef Ticket As GTicket, ByRef Result As Boolean) As Boolean
        Dim MySQLQuery As String
        Dim MyExit As Boolean
        Dim MyResult As GMDBResultSet = Nothing
        Dim RC As Integer

        ' Counts prices of the ticket whose price group references this group, with Price tied to
        ' PriceGroup through company and code. Result is True for a count of one or more.
        MySQLQuery = " SELECT COUNT(A.Price) AS NBR "
        MySQLQuery = MySQLQuery & " FROM Price A, PriceGroup B  "
        MySQLQuery = MySQLQuery & " WHERE B.CompanyCode" & Group.CompanyCode.VBtoSQLEgal
        MySQLQuery = MySQLQuery & " AND B.Group_Type" & Group.GroupType_Code.VBtoSQLEgal
        MySQLQuery = MySQLQuery & " AND B.Group_Code" & Group.Code.VBtoSQLEgal
        MySQLQuery = MySQLQuery & " AND A.Ticket_CompanyCode" & Ticket.CompanyCode.VBtoSQLEgal
        MySQLQuery = MySQLQuery & " AND A.Ticket_Code" & Ticket.Code.VBtoSQLEgal
        MySQLQuery = MySQLQuery & " AND A.Ticket_MinUnit=" & Ticket.MinUnit
        MySQLQuery = MySQLQuery & " AND A.PriceGroup_CompanyCode=B.CompanyCode"
        MySQLQuery = MySQLQuery & " AND A.PriceGroup_Code=B.Code"

        MyExit = GGlobal.MDB.ExecuteQueryWithResult(MySQLQuery, MyResult, RC)
        If MyExit Then
            If MyResult.rdoColumns("NBR").Value < 1 Then

                Result = False

            Else
                Result = True
            End If
        End If
        If MyResult IsNot Nothing Then Call MyResult.Close()
        IsPriceExist = MyExit
    End Function

    ''' <summary>
    ''' Lists the company and code of each GEO-type group attached to the cash desk model. grpList
    ''' is replaced by a new collection before the query runs, so on failure the caller receives an
    ''' empty collection. The group type is not copied into the entries.
    ''' </summary>
    Public Function GetGroupTicketListFromCashDeskModel(ByVal cdm As GCashDeskModel, ByRef grpList As GCollectionGCodeAndCompany) As Boolean
        Dim myCodeAndCompany As GCodeAndCompany
        Dim MySQLQuery As String
        Dim myGBstring As New GBString

        Dim myExit As Boolean
        Dim MyResult As GMDBResultSet = Nothing
        Dim myRC As Integer
        grpList = New GCollectionGCodeAndCompany()
        MySQLQuery = "SELECT Group_CompanyCode,Group_Code"
        MySQLQuery = MySQLQuery & " FROM CashDeskModelGroup"
        MySQLQuery = MySQLQuery & " WHERE CashDeskModel_CompanyCode" & cdm.CompanyCode.VBtoSQLEgal
        MySQLQuery = MySQLQuery & " AND CashDeskModel_Code" & cdm.Code.VBtoSQLEgal
        MySQLQuery = MySQLQuery & " AND Group_Type" & GGlobal.GDI.GetGroupTypeCode(GDeclaration.EGroupTypeCode.EGTCGEO).VBtoSQLEgal
        myExit = GGlobal.MDB.ExecuteQueryWithResult(MySQLQuery, MyResult, myRC)

        If myExit = True Then

            While Not MyResult.EOF()
                myCodeAndCompany = New GCodeAndCompany
                ' One GBString converts each column in turn, and its value is copied into the
                ' plain string fields before the GBString is reused.
                myGBstring.SQLToVB(MyResult.rdoColumns("Group_Code").Value)
                myCodeAndCompany.Code = myGBstring.Value
                myGBstring.SQLToVB(MyResult.rdoColumns("Group_CompanyCode").Value)
                myCodeAndCompany.CompanyCode = myGBstring.Value
                grpList.Add(myCodeAndCompany)
                MyResult.MoveNext()
            End While
            ' The result set is closed inside the success branch.
            MyResult.Close()
        End If
        GetGroupTicketListFromCashDeskModel = myExit
    End Function

End Class
