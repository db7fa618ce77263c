' Stores and reads families and their members: it builds SQL text from GFamily and GMember field
' values to insert, update and delete Family and Member rows, and copies result rows back into
' those objects. Write methods take a GCommit flag; when it is True they wrap their statements in
' their own GGCI.BeginTransaction/EndTransaction pair, otherwise they run inside whatever
' transaction the caller manages. Member inserts and deletes also keep the family's Empty flag in
' step with whether any member remains. Enumeration works like a cursor: FindFirstFamily and
' FindFirstMember open the FamilyResult and MemberResult fields, which FindNextFamily and
' FindNextMember then advance, so a "first" call must come before the "next" calls. A paging
' section recreates a per-company view of families with their head, then returns 50-row pages or
' the page that holds a given family.
Option Strict Off

Imports System.Text
Imports GBasic
Imports GBasic.GGBasic
Imports GBasic.GBString
Imports GBasic.GBBoolean
Imports GBasic.GBInteger
Imports GBasic.GBCurrency
Imports GBasic.GMDBResultSet
Imports GBasic.GBlob
Imports GBasic.GCollectionString
Imports GBasic.GDeclaration

<System.Runtime.InteropServices.ProgId("GMFamily_NET.GMFamily")> Public Class GMFamily
    ''' <summary>
    ''' Message codes passed to GGCI.Error.Init and MMessage.FindMessage within the EGGCGMFamily
    ''' domain. The members take implicit values from zero in declaration order, so inserting or
    ''' reordering an entry shifts the code of every entry after it. The EColumn entries are also
    ''' used to look up DataTable column captions.
    ''' </summary>
    Private Enum Error_Renamed

        EFindFamily
        EFindMember
        ElblMember
        EFindFirstMember
        EFindOneFamilyChef
        EFindFamilyChef
        EFindFamilyFromClient
        EColumnCode
        EColumnName
        EColumnFamilyType
        EColumnExternalReference
        EColumnClientName
        EColumnClientCode
    End Enum

    ''' <summary>
    ''' Result set kept open between FindFirstMember and FindNextMember. It belongs to the instance,
    ''' so starting a new member enumeration on the same GMFamily replaces the cursor of one still
    ''' in progress. FindNextMember closes it when it reaches EOF.
    ''' </summary>
    Private MemberResult As GMDBResultSet
    ''' <summary>
    ''' Plays the same role for FindFirstFamily and FindNextFamily. The cursor stays open across
    ''' calls until FindNextFamily reaches EOF or FindFirstFamily finds no row.
    ''' </summary>
    Private FamilyResult As GMDBResultSet

    '**********************************************************************
    ' Add a new family in database
    '**********************************************************************
    Public Function AddNewFamily(ByRef Family As GFamily, ByRef GCommit As Boolean) As Boolean
        ' Starts True so that, without GCommit, the insert runs. It turns False if the transaction
        ' cannot start or the insert fails.
        AddNewFamily = True
        Dim sSQl As String

        'Init all listcode field
        SetAllFamilyListCodes(Family)
        ' Both timestamps are set on the object before the statement is built, so the inserted row
        ' and the caller's GFamily hold the same values afterwards.
        Family.InsertDate.Value = Now
        Family.UpdateDate.Value = Now

        ' Insert family in database 
        sSQl = "INSERT INTO Family (CompanyCode,Code,Label,FamilyType_ListCode,Mailing,"

        sSQl = sSQl & "CommercialMailing,ThirdPartMailing,FExternalRef,InsertDate,UpdateDate,Empty)"

        ' String fields are rendered by VBtoSQL alone, while Boolean and date fields take
        ' GGCI.BaseType so the literal is formatted for the database driver in use. The value
        ' order must match the column list above.
        sSQl = sSQl & " VALUES (" & Family.CompanyCode.VBtoSQL
        sSQl = sSQl & "," & Family.Code.VBtoSQL
        sSQl = sSQl & "," & Family.Label.VBtoSQL
        sSQl = sSQl & "," & Family.FamilyType_ListCode.VBtoSQL
        sSQl = sSQl & "," & Family.Mailing.VBtoSQL(GGCI.BaseType)

        sSQl = sSQl & "," & Family.CommercialMailing.VBtoSQL(GGCI.BaseType)
        sSQl = sSQl & "," & Family.ThirdPartMailing.VBtoSQL(GGCI.BaseType)
        sSQl = sSQl & "," & Family.FExternalRef.VBtoSQL
        sSQl = sSQl & "," & Family.InsertDate.DateTimeVBtoSQL(GGCI.BaseType)
        sSQl = sSQl & "," & Family.UpdateDate.DateTimeVBtoSQL(GGCI.BaseType)
        sSQl = sSQl & "," & Family.Empty.VBtoSQL(GGCI.BaseType)
        sSQl = sSQl & ")"

        ' Transaction pattern shared by every write method here: begin only when GCommit is True,
        ' execute only while still successful, and hand the final success flag to EndTransaction.
        ' With GCommit False, neither transaction call is made.
        If GCommit Then AddNewFamily = GGCI.BeginTransaction
        If AddNewFamily Then AddNewFamily = GGCI.ExecuteQuery(sSQl)
        If GCommit Then Call GGCI.EndTransaction(AddNewFamily)

        ' Only Class, Method and Info are set here; the rest of GGCI.Error stays as the failing
        ' call left it. Info is "CompanyCode-Code", so company 01 and code F7 give "01-F7".
        If AddNewFamily = False Then
            GGCI.Error.Class = "GMFamily"
            GGCI.Error.Method = "AddNewFamily"
            GGCI.Error.Info = Family.CompanyCode.Value & "-" & Family.Code.Value
        End If

    End Function

    ''' <summary>
    ''' Passes the family-type list code through SetListCode before it is written. AddNewFamily and
    ''' UpdateFamily both call it, so both write the same form.
    ''' </summary>
    Private Sub SetAllFamilyListCodes(ByRef Family As GFamily)
        SetListCode(Family.FamilyType_ListCode)
    End Sub

    ''' <summary>
    ''' Member counterpart, applied to FamilyLink_ListCode by AddNewMember and by both branches of
    ''' UpdateMember.
    ''' </summary>
    Private Sub SetAllMemberListCodes(ByRef Member As GMember)
        SetListCode(Member.FamilyLink_ListCode)
    End Sub

    '**********************************************************************
    ' Update family in database
    '**********************************************************************
    Public Function UpdateFamily(ByVal Family As GFamily, ByVal GCommit As Boolean) As Boolean
        Dim sSQl As String

        ' Rewrites every editable column of the row identified by CompanyCode and Code. Those two
        ' keys, InsertDate and Empty are never changed here.
        UpdateFamily = True

        'Init all listcode field
        SetAllFamilyListCodes(Family)

        ' Only UpdateDate is refreshed; InsertDate keeps whatever value was loaded into the
        ' object.
        Family.UpdateDate.Value = Now

        sSQl = "UPDATE Family SET Label=" & Family.Label.VBtoSQL
        sSQl = sSQl & ", FamilyType_ListCode=" & Family.FamilyType_ListCode.VBtoSQL
        sSQl = sSQl & ", Mailing=" & Family.Mailing.VBtoSQL(GGCI.BaseType)

        sSQl = sSQl & ", CommercialMailing=" & Family.CommercialMailing.VBtoSQL(GGCI.BaseType)
        sSQl = sSQl & ", ThirdPartMailing=" & Family.ThirdPartMailing.VBtoSQL(GGCI.BaseType)
        sSQl = sSQl & ", FExternalRef=" & Family.FExternalRef.VBtoSQL
        sSQl = sSQl & ", UpdateDate=" & Family.UpdateDate.DateTimeVBtoSQL(GGCI.BaseType)
        ' VBtoSQLEgal is appended right after the column name and supplies the comparison as well
        ' as the literal, which is why no "=" is written in these WHERE parts.
        sSQl = sSQl & " WHERE CompanyCode" & Family.CompanyCode.VBtoSQLEgal
        sSQl = sSQl & " AND Code" & Family.Code.VBtoSQLEgal

        If GCommit Then UpdateFamily = GGCI.BeginTransaction
        If UpdateFamily Then UpdateFamily = GGCI.ExecuteQuery(sSQl)
        If GCommit Then Call GGCI.EndTransaction(UpdateFamily)

        If UpdateFamily = False Then
            GGCI.Error.Class = "GMFamily"
            GGCI.Error.Method = "UpdateFamily"
            GGCI.Error.Info = Family.CompanyCode.Value & "-" & Family.Code.Value
        End If

    End Function

    '**********************************************************************
    ' Delete one family from database
    '**********************************************************************
    Public Function DeleteFamily(ByVal Family As GFamily, ByVal All As Boolean, ByVal GCommit As Boolean) As Boolean
        Dim sSQl As String
        Dim Client As New GClient

        ' When GCommit is True, one transaction is opened before the first delete and covers the
        ' members, the optional clients and the family row.
        DeleteFamily = True
        If GCommit Then DeleteFamily = GGCI.BeginTransaction

        'Delete members first
        sSQl = "DELETE FROM Member"
        sSQl = sSQl & " WHERE CompanyCode" & Family.CompanyCode.VBtoSQLEgal
        sSQl = sSQl & " AND Family_Code" & Family.Code.VBtoSQLEgal
        ' Member rows go first. Each later step runs only while DeleteFamily is still True, so the
        ' first failure skips the rest and EndTransaction receives False.
        If DeleteFamily Then DeleteFamily = GGCI.ExecuteQuery(sSQl)

        ' Delete clients
        If All Then
            ' With All set, Family.Clients must already be filled; FindFamily does this through
            ' initMemberAndClientCollection. The loop variable replaces the GClient created above.
            For Each Client In Family.Clients
                ' Each client's own Delete receives the same GCommit flag. After a failure the
                ' loop keeps iterating but performs no further deletes.
                If DeleteFamily Then DeleteFamily = Client.Delete(GCommit)
            Next
        End If

        'Delete family
        sSQl = "DELETE FROM Family"
        ' The family row is removed last, after its member rows and clients.
        sSQl = sSQl & " WHERE CompanyCode" & Family.CompanyCode.VBtoSQLEgal
        sSQl = sSQl & " AND Code" & Family.Code.VBtoSQLEgal
        If DeleteFamily Then DeleteFamily = GGCI.ExecuteQuery(sSQl)

        If GCommit Then Call GGCI.EndTransaction(DeleteFamily)

        If DeleteFamily = False Then
            GGCI.Error.Class = "GMFamily"
            GGCI.Error.Method = "DeleteFamily"
            GGCI.Error.Info = Family.CompanyCode.Value & "-" & Family.Code.Value
        End If

    End Function


    '**********************************************************************
    ' Init GFamily object with database result  
    '**********************************************************************
    Public Function FindFamilyFromRef(ByVal CompanyCode As GBasic.GBString, ByVal Ref As GBasic.GBString, ByRef Family As GFamily) As Boolean
        ' Looks up a family by FExternalRef instead of Code. Unlike FindFamily, it loads only the
        ' Family columns and leaves Members and Clients untouched.
        Dim sSQl As String
        Dim myResult As GMDBResultSet = Nothing
        Dim lNbr As Integer

        FindFamilyFromRef = True

        'Select family row from family table
        sSQl = "SELECT " & GetFamilyFieldList()
        sSQl = sSQl & " FROM Family"

        sSQl = sSQl & " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal
        sSQl = sSQl & " AND FExternalRef" & Ref.VBtoSQLEgal
        ' Returns the query outcome and, by reference, the open result set and its row count.
        FindFamilyFromRef = GGCI.ExecuteQueryWithResult(sSQl, myResult, lNbr)

        'If one row
        If FindFamilyFromRef Then
            ' Exactly one row is required. Zero rows, or a reference shared by several families,
            ' both raise EFindFamily and return False, leaving Family unchanged.
            If lNbr <> 1 Then
                GGCI.Error.Init(MMessage, EGGCDomain.EGGCGMFamily, Error_Renamed.EFindFamily, EErrorLevel.ELError, "GMFamily", "FindFamilyFromRef", CompanyCode.Value & " " & Ref.Value, "", 0, "")
                FindFamilyFromRef = False
            Else
                InitFamilyWithResult(myResult, Family)
            End If
        Else
            ' A failed query raises the same error; the function value is already False from the
            ' query.
            GGCI.Error.Init(MMessage, EGGCDomain.EGGCGMFamily, Error_Renamed.EFindFamily, EErrorLevel.ELError, "GMFamily", "FindFamilyFromRef", CompanyCode.Value & " " & Ref.Value, "", 0, "")
        End If

        'Close SQL result
        If Not myResult Is Nothing Then myResult.Close()

    End Function

    '**********************************************************************
    ' return list of field name for family object
    '**********************************************************************
    Private Function GetFamilyFieldList() As String
        ' Shared by FindFamilyFromRef, FindFirstFamily and FindFamily. InitFamilyWithResult reads
        ' columns by name, so this list must contain every column it reads.
        GetFamilyFieldList = "CompanyCode,Code,Label,FamilyType_ListCode,Mailing,CommercialMailing,ThirdPartMailing,FExternalRef,InsertDate,UpdateDate,Empty"
    End Function

    '**********************************************************************
    ' Find first family in database
    ' and init GFamily object with database result
    '**********************************************************************
    Public Function FindFirstFamily(ByVal CompanyCode As GBasic.GBString, ByRef Family As GFamily) As Boolean
        ' Opens FamilyResult over every family of the company, in the order the database returns
        ' them, and loads the first one. The set is left open for FindNextFamily.
        Dim sSQl As String
        Dim lNbr As Integer

        'Select family row from family table
        sSQl = "SELECT " & GetFamilyFieldList()
        sSQl = sSQl & " FROM Family"
        sSQl = sSQl & " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal
        ' The result set goes into the shared field rather than a local, because it must outlive
        ' this call.
        FindFirstFamily = GGCI.ExecuteQueryWithResult(sSQl, FamilyResult, lNbr)

        'If one row
        If lNbr = 0 And Not FamilyResult Is Nothing Then
            ' With no rows, the cursor is closed and False is returned; this method sets no error
            ' for an empty company.
            FamilyResult.Close()
            FindFirstFamily = False
        End If
        ' Example: with three families this loads the first. FindNextFamily then loads the second
        ' and third, and a fourth call reaches EOF, closes the set and returns False.
        If FindFirstFamily Then InitFamilyWithResult(FamilyResult, Family)

    End Function

    '**********************************************************************
    ' Find next family in database
    '**********************************************************************
    Public Function FindNextFamily(ByRef Family As GFamily) As Boolean

        ' Precondition: FindFirstFamily returned True and no call since then has returned False,
        ' because the False path closes FamilyResult.
        FindNextFamily = True

        ' The cursor still sits on the row already handed out, so it is advanced before the EOF
        ' test.
        FamilyResult.MoveNext()
        If FamilyResult.EOF Then
            FindNextFamily = False
            FamilyResult.Close()
        End If
        If FindNextFamily Then InitFamilyWithResult(FamilyResult, Family)

    End Function

    '**********************************************************************
    ' Init GFamily object with database result  
    '**********************************************************************
    Public Function FindFamily(ByVal CompanyCode As GBasic.GBString, ByVal Code As GBasic.GBString, ByRef Family As GFamily) As Boolean
        ' Loads a family by CompanyCode and Code, then rebuilds its Members and Clients
        ' collections.
        Dim sSQl As String
        Dim myResult As GMDBResultSet = Nothing
        Dim lNbr As Integer

        FindFamily = True

        'Select family row from family table
        sSQl = "SELECT " & GetFamilyFieldList()
        sSQl = sSQl & " FROM Family"
        sSQl = sSQl & " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal
        sSQl = sSQl & " AND Code" & Code.VBtoSQLEgal
        FindFamily = GGCI.ExecuteQueryWithResult(sSQl, myResult, lNbr)

        'If one row
        If FindFamily Then
            ' Exactly one row is required; otherwise EFindFamily is raised and False returned.
            If lNbr <> 1 Then
                GGCI.Error.Init(MMessage, EGGCDomain.EGGCGMFamily, Error_Renamed.EFindFamily, EErrorLevel.ELError, "GMFamily", "FindFamily", CompanyCode.Value & " " & Code.Value, "", 0, "")
                FindFamily = False
            Else
                InitFamilyWithResult(myResult, Family)
                ' The family columns are already loaded at this point, so a False result from the
                ' collection step comes with a filled Family object.
                FindFamily = initMemberAndClientCollection(Family)
            End If
        Else
            GGCI.Error.Init(MMessage, EGGCDomain.EGGCGMFamily, Error_Renamed.EFindFamily, EErrorLevel.ELError, "GMFamily", "FindFamily", CompanyCode.Value & " " & Code.Value, "", 0, "")
        End If

        'Close SQL result
        If Not myResult Is Nothing Then myResult.Close()

    End Function

    '**********************************************************************
    ' Init Family object with SQL result
    '**********************************************************************
    Private Sub InitFamilyWithResult(ByVal myResult As GMDBResultSet, ByRef Family As GFamily)
        ' Copies the current row only; the caller positions the cursor. String and list-code
        ' fields go through SQLToVB with the column itself.
        Family.CompanyCode.SQLToVB(myResult.rdoColumns("CompanyCode"))
        Family.Code.SQLToVB(myResult.rdoColumns("Code"))
        Family.Label.SQLToVB(myResult.rdoColumns("Label"))
        Family.FamilyType_ListCode.SQLToVB(myResult.rdoColumns("FamilyType_ListCode"))
        Family.FExternalRef.SQLToVB(myResult.rdoColumns("FExternalRef"))

        ' Boolean and date fields take the column's raw Value instead.
        Family.Mailing.Value = myResult.rdoColumns("Mailing").Value
        Family.CommercialMailing.Value = myResult.rdoColumns("CommercialMailing").Value
        Family.ThirdPartMailing.Value = myResult.rdoColumns("ThirdPartMailing").Value
        Family.InsertDate.Value = myResult.rdoColumns("InsertDate").Value
        Family.UpdateDate.Value = myResult.rdoColumns("UpdateDate").Value
        Family.Empty.Value = myResult.rdoColumns("Empty").Value
    End Sub


    '**********************************************************************
    ' Init all members object or a given family 
    '**********************************************************************
    Public Function initMemberAndClientCollection(ByRef Family As GFamily) As Boolean
        ' Rebuilds Family.Members and Family.Clients from the family's Member rows, loading each
        ' member and its client through GGCI.FindMember and GGCI.FindClient.
        Dim mySQlResult As GMDBResultSet = Nothing
        Dim lResult As Integer
        Dim sSQL As String
        Dim Member As New GMember
        Dim Client As New GClient
        Dim ClientCode As New GBasic.GBString
        Dim bClientExist As Boolean

        'Initialize members and client collection
        initMemberAndClientCollection = True
        ' Both collections are replaced by new ones, so repeated calls do not accumulate entries;
        ' a failed query leaves them empty.
        Family.Members = Nothing
        Family.Clients = Nothing

        'Select Members from member table
        Family.Members = New Collection
        Family.Clients = New Collection
        sSQL = "SELECT Client_Code FROM Member "
        sSQL = sSQL & " WHERE CompanyCode" & Family.CompanyCode.VBtoSQLEgal
        sSQL = sSQL & " AND Family_Code" & Family.Code.VBtoSQLEgal
        ' Only Client_Code is selected here; the full member and client data come from the lookups
        ' inside the loop.
        bClientExist = GGCI.ExecuteQueryWithResult(sSQL, mySQlResult, lResult)
        If Not bClientExist Then initMemberAndClientCollection = False
        ' With zero rows, both collections stay empty and the function stays True.
        If bClientExist And lResult > 0 Then
            ClientCode = New GBasic.GBString
            Do While Not mySQlResult.EOF

                'Find current client in clientindex
                ClientCode.SQLToVB(mySQlResult.rdoColumns("Client_Code").Value)

                'If client and family exist then init member object and add it in family.clients collection
                initMemberAndClientCollection = GGCI.FindMember(Family.CompanyCode, Family.Code, ClientCode, Member)
                ' Members are keyed by client code; Collection.Add raises an error if that key is
                ' already present.
                If initMemberAndClientCollection Then Family.Members.Add(Member, Member.Client_Code.Value)
                ' A fresh GMember is needed for each row because the collection keeps the
                ' reference. Reusing one object would make every entry show the last row read.
                Member = Nothing
                Member = New GMember

                'Init client
                initMemberAndClientCollection = GGCI.FindClient(Family.CompanyCode, ClientCode, Client)
                If initMemberAndClientCollection Then
                    ' A client is added only when the ExistColItem check finds no entry under its
                    ' Code key, so each client appears once even if reached through several rows.
                    If GBasicGBGlobal_definst.GB.ExistColItem(Family.Clients, Client.Code.Value) = False Then Family.Clients.Add(Client, Client.Code.Value)
                End If
                ' Same reason as for Member: the collection holds the reference that was just
                ' added.
                Client = Nothing
                Client = New GClient

                ' The loop ends on EOF of the result set, not on the row count.
                mySQlResult.MoveNext()
            Loop
        End If

        'Close SQL result
        If Not mySQlResult Is Nothing Then mySQlResult.Close()

    End Function

    '**********************************************************************
    ' Add a new member in database
    '**********************************************************************
    Public Function AddNewMember(ByVal Member As GMember, ByVal GCommit As Boolean) As Boolean
        ' Inserts one Member row, then clears the family's Empty flag if it was set.
        Dim sSQl As String

        AddNewMember = True

        'Init all listcode field
        SetAllMemberListCodes(Member)

        ' Insert member in database 
        sSQl = "INSERT INTO Member (CompanyCode,Family_Code,Client_Code,"
        sSQl = sSQl & "FamilyChef,FamilyLink_ListCode)"

        sSQl = sSQl & " VALUES (" & Member.CompanyCode.VBtoSQL
        sSQl = sSQl & "," & Member.Family_Code.VBtoSQL
        sSQl = sSQl & "," & Member.Client_Code.VBtoSQL
        sSQl = sSQl & "," & Member.FamilyChef.VBtoSQL(GGCI.BaseType)
        sSQl = sSQl & "," & Member.FamilyLink_ListCode.VBtoSQL
        sSQl = sSQl & ")"

        ' Same transaction pattern as AddNewFamily. The insert and its transaction are finished
        ' before the family is touched.
        If GCommit Then AddNewMember = GGCI.BeginTransaction
        If AddNewMember Then AddNewMember = GGCI.ExecuteQuery(sSQl)
        If GCommit Then Call GGCI.EndTransaction(AddNewMember)

        If AddNewMember = False Then
            GGCI.Error.Class = "GMFamily"
            GGCI.Error.Method = "AddNewMember"
            GGCI.Error.Info = Member.Family_Code.Value & "-" & Member.Client_Code.Value
        End If

        'Make family not freezed
        If AddNewMember Then
            ' The family is reloaded through GGCI.FindFamily to read its current Empty value.
            Dim Family As New GFamily
            ' If the family cannot be loaded, or the flag update fails, False is returned even
            ' though the member row was already inserted.
            AddNewMember = GGCI.FindFamily(Member.CompanyCode, Member.Family_Code, Family)
            If AddNewMember Then
                ' Empty True marks a family with no members, and adding the first member clears
                ' it. When Empty is already False, nothing more is written.
                If Family.Empty.Value = True Then
                    Family.Empty.value = False
                    ' Only the Empty column changes; UpdateDate is not touched. When GCommit is
                    ' True, this runs in a second transaction of its own.
                    sSQl = "UPDATE Family SET Empty=" & Family.Empty.VBtoSQL(GGCI.BaseType)
                    sSQl = sSQl & " WHERE CompanyCode" & Family.CompanyCode.VBtoSQLEgal
                    sSQl = sSQl & " AND Code" & Family.Code.VBtoSQLEgal
                    If GCommit Then AddNewMember = GGCI.BeginTransaction
                    If AddNewMember Then AddNewMember = GGCI.ExecuteQuery(sSQl)
                    If GCommit Then Call GGCI.EndTransaction(AddNewMember)
                End If
            End If
        End If

    End Function

    '**********************************************************************
    ' Update member in database
    ' OldMember = a copy of member data before update
    ' Update - AddNew - Delete
    '**********************************************************************
    Public Function UpdateMember(ByVal Member As GMember, ByVal GCommit As Boolean, Optional ByVal oldMember As GMember = Nothing) As Boolean
        ' Works in two modes. With oldMember, the row is replaced by a delete plus an insert,
        ' which also maintains the Empty flags; without it, the row is updated in place and Empty
        ' is left alone.
        Dim sSQl As String

        UpdateMember = True

        'Init all listcode field
        SetAllMemberListCodes(Member)

        ' Example: moving the only member of family A to family B makes DeleteMember set A's Empty
        ' to True and AddNewMember clear B's. Each step opens its own transaction when GCommit is
        ' True.
        If Not oldMember Is Nothing Then
            ' Remove oldMember and add Member
            UpdateMember = DeleteMember(oldMember, GCommit)
            ' The insert runs only if the delete succeeded.
            If UpdateMember Then UpdateMember = AddNewMember(Member, GCommit)
        Else
            ' The in-place update is keyed by CompanyCode and Client_Code only. It can therefore
            ' move the client to another Family_Code but cannot change the client, and it applies
            ' to every Member row of that client in the company.
            sSQl = "UPDATE Member SET FamilyChef=" & Member.FamilyChef.VBtoSQL(GGCI.BaseType)
            sSQl = sSQl & ", FamilyLink_ListCode=" & Member.FamilyLink_ListCode.VBtoSQL
            sSQl = sSQl & ", Family_Code=" & Member.Family_Code.VBtoSQL
            sSQl = sSQl & " WHERE CompanyCode" & Member.CompanyCode.VBtoSQLEgal
            sSQl = sSQl & " AND Client_Code" & Member.Client_Code.VBtoSQLEgal

            If GCommit Then UpdateMember = GGCI.BeginTransaction
            If UpdateMember Then UpdateMember = GGCI.ExecuteQuery(sSQl)
            If GCommit Then Call GGCI.EndTransaction(UpdateMember)
        End If

        If UpdateMember = False Then
            GGCI.Error.Class = "GMFamily"
            GGCI.Error.Method = "UpdateMember"
            GGCI.Error.Info = Member.Family_Code.Value & "-" & Member.Client_Code.Value
        End If

    End Function

    '*****************************************************************************************************************
    ' Delete a member from database 
    '*****************************************************************************************************************
    Public Function DeleteMember(ByVal Member As GMember, ByVal GCommit As Boolean) As Boolean
        ' Deletes the one Member row matching company, family and client, then marks the family
        ' empty when no member remains.
        Dim sSQl As String

        DeleteMember = True

        'Delete member
        sSQl = "DELETE FROM Member"
        sSQl = sSQl & " WHERE CompanyCode" & Member.CompanyCode.VBtoSQLEgal
        sSQl = sSQl & " AND Family_Code" & Member.Family_Code.VBtoSQLEgal
        sSQl = sSQl & " AND Client_Code" & Member.Client_Code.VBtoSQLEgal

        If GCommit Then DeleteMember = GGCI.BeginTransaction
        If DeleteMember Then DeleteMember = GGCI.ExecuteQuery(sSQl)
        If GCommit Then Call GGCI.EndTransaction(DeleteMember)

        If DeleteMember = False Then
            GGCI.Error.Class = "GMFamily"
            GGCI.Error.Method = "DeleteMember"
            GGCI.Error.Info = Member.Family_Code.Value & "-" & Member.Client_Code.Value
        End If

        ' If it's no more member in the family, freeze family
        If DeleteMember Then
            Dim FirstMember As New GMember
            Dim Family As New GFamily
            ' AndAlso stops at the first False. The family is loaded only when
            ' GGCI.FindFirstMember finds no member left, and the flag is written only if Empty is
            ' still False.
            If GGCI.FindFirstMember(Member.CompanyCode, Member.Family_Code, FirstMember) = False AndAlso GGCI.FindFamily(Member.CompanyCode, Member.Family_Code, Family) AndAlso Family.Empty.Value = False Then
                ' Set empty flag on
                Family.Empty.Value = True
                'Freeze family
                sSQl = "UPDATE Family SET Empty=" & Family.Empty.VBtoSQL(GGCI.BaseType)
                sSQl = sSQl & " WHERE CompanyCode" & Family.CompanyCode.VBtoSQLEgal
                sSQl = sSQl & " AND Code" & Family.Code.VBtoSQLEgal
                If GCommit Then DeleteMember = GGCI.BeginTransaction
                If DeleteMember Then DeleteMember = GGCI.ExecuteQuery(sSQl)
                If GCommit Then Call GGCI.EndTransaction(DeleteMember)
            End If
        End If
    End Function

    '**********************************************************************
    ' Find member object in database
    ' Init member object with database result 
    '**********************************************************************
    Public Function FindMember(ByVal CompanyCode As GBasic.GBString, ByVal Family_Code As GBasic.GBString, ByVal Client_Code As GBasic.GBString, ByRef Member As GMember) As Boolean
        ' Reads exactly one Member row by its three key columns.
        Dim sSQl As String
        Dim myResult As GMDBResultSet = Nothing
        Dim lNbr As Integer

        FindMember = True

        'Select member row from family table
        sSQl = "SELECT CompanyCode,Family_Code,Client_Code,FamilyChef,FamilyLink_ListCode"
        sSQl = sSQl & " FROM Member"
        sSQl = sSQl & " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal
        sSQl = sSQl & " AND Family_Code" & Family_Code.VBtoSQLEgal
        sSQl = sSQl & " AND Client_Code" & Client_Code.VBtoSQLEgal
        FindMember = GGCI.ExecuteQueryWithResult(sSQl, myResult, lNbr)

        'If one row
        If FindMember Then
            ' Zero or several rows raise EFindMember and return False, leaving Member unchanged.
            If lNbr <> 1 Then
                GGCI.Error.Init(MMessage, EGGCDomain.EGGCGMFamily, Error_Renamed.EFindMember, EErrorLevel.ELError, "GMFamily", "FindMember", Family_Code.Value & " " & Client_Code.Value, "", 0, "")
                FindMember = False
            Else
                ' Uses the same mapping as InitMember; the two must be kept in step when a Member
                ' column is added.
                Member.CompanyCode.SQLToVB(myResult.rdoColumns("CompanyCode"))
                Member.Family_Code.SQLToVB(myResult.rdoColumns("Family_Code"))
                Member.Client_Code.SQLToVB(myResult.rdoColumns("Client_Code"))
                Member.FamilyChef.Value = myResult.rdoColumns("FamilyChef").Value
                Member.FamilyLink_ListCode.SQLToVB(myResult.rdoColumns("FamilyLink_ListCode"))
            End If
        Else
            GGCI.Error.Init(MMessage, EGGCDomain.EGGCGMFamily, Error_Renamed.EFindMember, EErrorLevel.ELError, "GMFamily", "FindMember", Family_Code.Value & " " & Client_Code.Value, "", 0, "")
        End If

        'Close SQL result
        If Not myResult Is Nothing Then myResult.Close()

    End Function

    '**********************************************************************
    ' Find first member of a given family in database
    ' and init GMember object with database result
    '**********************************************************************
    Public Function FindFirstMember(ByVal CompanyCode As GBasic.GBString, ByVal Family_Code As GBasic.GBString, ByRef Member As GMember) As Boolean
        ' Opens MemberResult over the company's members, restricted to one family unless
        ' Family_Code is empty, and loads the first.
        Dim sSQl As String
        Dim lNbr As Integer

        FindFirstMember = True

        sSQl = "SELECT CompanyCode,Family_Code,Client_Code,FamilyChef,FamilyLink_ListCode"
        sSQl = sSQl & " FROM Member"
        sSQl = sSQl & " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal
        ' An empty Family_Code drops the family condition, so the enumeration covers every member
        ' of the company.
        If Family_Code.Value <> "" Then sSQl = sSQl & " AND Family_Code" & Family_Code.VBtoSQLEgal

        ' Stored in the shared field so FindNextMember can continue from here.
        FindFirstMember = GGCI.ExecuteQueryWithResult(sSQl, MemberResult, lNbr)

        'If one row
        If lNbr = 0 And Not MemberResult Is Nothing Then
            ' With no rows, the cursor is closed and False is returned.
            MemberResult.Close()
            FindFirstMember = False
        End If
        If FindFirstMember Then InitMember(MemberResult, Member)

        'Error if no member found 
        If FindFirstMember = False Then
            ' Raised both when the query fails and when no member exists. A caller that only tests
            ' whether a family is empty will therefore find this error left in GGCI.Error.
            GGCI.Error.Init(MMessage, EGGCDomain.EGGCGMFamily, Error_Renamed.EFindFirstMember, EErrorLevel.ELError, "GMMember", "FindFirstMember", "", "", 0, "")
        End If

    End Function

    '**********************************************************************
    ' Find next member in database
    '**********************************************************************
    Public Function FindNextMember(ByRef Member As GMember) As Boolean

        ' Same precondition as FindNextFamily: FindFirstMember must have returned True, and no
        ' call may follow one that returned False, since that path closes MemberResult.
        FindNextMember = True

        MemberResult.MoveNext()
        If MemberResult.EOF Then
            FindNextMember = False
            MemberResult.Close()
        End If
        If FindNextMember Then InitMember(MemberResult, Member)

    End Function

    '**********************************************************************
    ' Init member object with database result  
    '**********************************************************************
    Private Sub InitMember(ByVal myResult As GMDBResultSet, ByRef Member As GMember)
        ' Used by FindFirstMember, FindNextMember and FindFamilyChef; it reads the current row
        ' only.
        Member.CompanyCode.SQLToVB(myResult.rdoColumns("CompanyCode"))
        Member.Family_Code.SQLToVB(myResult.rdoColumns("Family_Code"))
        Member.Client_Code.SQLToVB(myResult.rdoColumns("Client_Code"))
        Member.FamilyChef.Value = myResult.rdoColumns("FamilyChef").Value
        Member.FamilyLink_ListCode.SQLToVB(myResult.rdoColumns("FamilyLink_ListCode"))
    End Sub

    '**********************************************************************
    ' Find one family chef in database
    ' Init client object with client 
    '**********************************************************************
    Public Function FindOneFamilyChef(ByVal CompanyCode As GBasic.GBString, ByVal Family_Code As GBasic.GBString, Optional ByRef Client As GClient = Nothing) As Boolean
        ' A family can have 2 chef or none. One member decoreted as family chef will be return
        ' When you ask for a fef you can add a parameter to get a family chef client object (cause a family can have more than 2 clients)
        Dim Family As New GFamily
        ' Loads the whole family through FindFamily and scans Members for the first FamilyChef.
        ' Members follow the row order of the Member query in initMemberAndClientCollection.
        Dim Member As New GMember

        FindOneFamilyChef = False

        ' bResult does not decide the outcome; only Family.Members is inspected. A family whose
        ' collection step failed partway is scanned with whatever members were loaded.
        Dim bResult As Boolean = FindFamily(CompanyCode, Family_Code, Family)

        If Not Family.Members Is Nothing Then
            For Each Member In Family.Members
                If Member.FamilyChef.Value = True Then
                    ' Client is loaded only when the caller passed one. The FindClient result does
                    ' not change the return value, which is True as soon as a chef member is
                    ' found.
                    If Not Client Is Nothing Then
                        bResult = GGCI.FindClient(CompanyCode, Member.Client_Code, Client)
                    End If
                    FindOneFamilyChef = True
                    Exit For
                End If
            Next
        End If


        'Error no recipient found
        If FindOneFamilyChef = False Then
            ' Raised when no chef member is found, including when the family could not be loaded.
            GGCI.Error.Init(MMessage, EGGCDomain.EGGCGMFamily, Error_Renamed.EFindOneFamilyChef, EErrorLevel.ELError, "GMFamily", "FindOneFamilyChef", Family_Code.Value, "", 0, "")
        End If

    End Function

    '***********************************************************************
    ' Cela contrôle les Liens de parenté manquant pour un Famille donnée
    '***********************************************************************
    Public Function ControlLink(ByVal Family As GFamily, ByVal Codes As GCollectionString) As Boolean
        ' Adds to Codes one text line per member of the family, built from the ElblMember message
        ' and the client's name, surname and code.
        Dim sSQl As String
        Dim myResult As GMDBResultSet = Nothing
        Dim lNbr As Integer
        Dim Client As New GClient
        Dim CompanyCode As New GBString
        Dim CodeClient As New GBString
        Dim J As Short
        Dim Msg As String
        Dim Msg1 As String

        ControlLink = True

        ' The label is looked up once and reused for every line.
        Msg1 = MMessage.FindMessage(EGGCDomain.EGGCGMFamily, Error_Renamed.ElblMember)

        'Select member row from family table
        sSQl = " SELECT CompanyCode,Client_Code"
        sSQl = sSQl & " FROM Member "
        sSQl = sSQl & " WHERE CompanyCode" & Family.CompanyCode.VBtoSQLEgal
        sSQl = sSQl & " AND Family_Code" & Family.Code.VBtoSQLEgal
        ControlLink = GGCI.ExecuteQueryWithResult(sSQl, myResult, lNbr)

        ' Runs lNbr times, moving the cursor after each row.
        For J = 0 To lNbr - 1
            CompanyCode.SQLToVB(myResult.rdoColumns("CompanyCode").Value)
            CodeClient.SQLToVB(myResult.rdoColumns("Client_Code").Value)
            ' The same Client object is refilled for each row. Codes receives a string, so
            ' refilling it does not change earlier lines. The return value is that of the last
            ' lookup.
            ControlLink = GGCI.FindClient(CompanyCode, CodeClient, Client)
            ' Line format: label, space, Name, space, SurName, then the code in parentheses with
            ' no space before it.
            Msg = Msg1 & " " & Client.Name.Value & " " & Client.SurName.Value & "(" & Client.Code.Value & ")"
            Codes.Add(Msg)
            myResult.MoveNext()
        Next
        'Error no recipient found
        If ControlLink = False Then
            ' Info is built from the values of the last row processed.
            GGCI.Error.Class = "GMFamily"
            GGCI.Error.Method = "ControlLink"
            GGCI.Error.Info = CompanyCode.Value & " " & Client.Code.Value & " " & Client.Name.Value
        End If
        'Close SQL result
        If Not myResult Is Nothing Then myResult.Close()

    End Function


    '**********************************************************************
    ' Find familyChef Member
    ' return the first family chef member
    '**********************************************************************
    Public Function FindFamilyChef(ByVal CompanyCode As GBasic.GBString, ByVal FamilyCode As GBasic.GBString, ByRef Member As GMember) As Boolean
        ' Returns the chef member only when exactly one chef exists. A family with two chefs or
        ' none returns False with EFindFamilyChef, whereas FindOneFamilyChef picks the first of
        ' several.
        Dim sSQl As String
        Dim lNbr As Integer
        Dim myResult As GMDBResultSet = Nothing
        Dim TrueCriteria As New GBBoolean

        ' The Boolean criterion is rendered through VBtoSQL so the literal matches GGCI.BaseType.
        TrueCriteria.Value = True

        FindFamilyChef = True

        'Select family row from family table
        sSQl = " SELECT CompanyCode,Family_Code,Client_Code,FamilyChef,FamilyLink_ListCode"
        sSQl = sSQl & " FROM Member"
        sSQl = sSQl & " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal
        sSQl = sSQl & " AND Family_Code" & FamilyCode.VBtoSQLEgal
        sSQl = sSQl & " AND FamilyChef=" & TrueCriteria.VBtoSQL(GGCI.BaseType)
        FindFamilyChef = GGCI.ExecuteQueryWithResult(sSQl, myResult, lNbr)

        ' get client result
        If FindFamilyChef = False Or lNbr <> 1 Then
            ' Or evaluates both sides; either a failed query or a count other than one leads here.
            GGCI.Error.Init(MMessage, EGGCDomain.EGGCGMFamily, Error_Renamed.EFindFamilyChef, EErrorLevel.ELError, "GMFamily", "FindFamilyChef", FamilyCode.Value, "", 0, "")
            FindFamilyChef = False
        Else
            InitMember(myResult, Member)
        End If

        'Close SQL result
        If Not myResult Is Nothing Then myResult.Close()

    End Function

    '**********************************************************************
    ' Test if a member is a family chef 
    '**********************************************************************
    Public Function IsFamilyChef(ByVal CompanyCode As GBasic.GBString, ByVal FamilyCode As GBasic.GBString, ByVal ClientCode As GBasic.GBString) As Boolean
        ' True only when exactly one Member row matches the client, the family and the chef flag.
        ' No error is raised when the result is False.
        Dim sSQl As String
        Dim lNbr As Integer
        Dim myResult As GMDBResultSet = Nothing
        Dim TrueCriteria As New GBBoolean

        TrueCriteria.Value = True

        IsFamilyChef = False

        'Select family row from family table
        sSQl = "SELECT * FROM Member WHERE CompanyCode" & CompanyCode.VBtoSQLEgal
        sSQl = sSQl & " AND Family_Code" & FamilyCode.VBtoSQLEgal
        sSQl = sSQl & " AND Client_Code" & ClientCode.VBtoSQLEgal
        sSQl = sSQl & " AND FamilyChef=" & TrueCriteria.VBtoSQL(GGCI.BaseType)
        Dim queryExecuted As Boolean = GGCI.ExecuteQueryWithResult(sSQl, myResult, lNbr)

        If queryExecuted And lNbr = 1 Then
            IsFamilyChef = True
        End If

        If Not myResult Is Nothing Then myResult.Close()

    End Function


    '**********************************************************************
    ' Init a GFamily object with a given client code
    '**********************************************************************
    Public Function FindFamilyFromClient(ByVal CompanyCode As GBasic.GBString, ByVal ClientCode As GBasic.GBString, ByRef Family As GFamily) As Boolean
        ' Finds the family through the client's Member row, then loads it with FindFamily, members
        ' and clients included.
        Dim sSQl As String
        Dim myResult As GMDBResultSet = Nothing
        Dim lNbr As Integer
        Dim Family_Code As New GBasic.GBString

        FindFamilyFromClient = True

        'Select family row from family table
        sSQl = "SELECT Family_Code"
        sSQl = sSQl & " FROM Member"
        sSQl = sSQl & " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal
        sSQl = sSQl & " AND Client_Code" & ClientCode.VBtoSQLEgal
        FindFamilyFromClient = GGCI.ExecuteQueryWithResult(sSQl, myResult, lNbr)

        'If one row
        If FindFamilyFromClient Then
            ' The client must belong to exactly one family in the company; none or several raise
            ' EFindFamilyFromClient.
            If lNbr <> 1 Then
                GGCI.Error.Init(MMessage, EGGCDomain.EGGCGMFamily, Error_Renamed.EFindFamilyFromClient, EErrorLevel.ELError, "GMFamily", "FindFamilyFromClient", CompanyCode.Value & " " & ClientCode.Value, "", 0, "")
                FindFamilyFromClient = False
            Else
                Family_Code.SQLToVB(myResult.rdoColumns("Family_Code").Value)
                ' FindFamily raises its own error if the family row is missing or not unique.
                FindFamilyFromClient = FindFamily(CompanyCode, Family_Code, Family)
            End If
        Else
            GGCI.Error.Init(MMessage, EGGCDomain.EGGCGMFamily, Error_Renamed.EFindFamilyFromClient, EErrorLevel.ELError, "GMFamily", "FindFamilyFromClient", CompanyCode.Value & " " & ClientCode.Value, "", 0, "")
        End If

        'Close SQL result
        If Not myResult Is Nothing Then myResult.Close()

    End Function

    ''' <summary>
    ''' Fills table with one page of the families view for the given filters and sort order, and
    ''' returns in filteredObjectsNumber how many rows the filters match. Pages hold 50 rows, and a
    ''' negative currentPageNumber returns every filtered row.
    ''' </summary>
    Public Function UpdateObjectsPadTable(companyCode As GBString, _
    filtersFromString As Dictionary(Of String, GBString), _
    filtersFromInfoList As Dictionary(Of String, GBString), _
    sortDirections As Dictionary(Of String, ESortDirection), _
    currentPageNumber As Integer, ByRef table As DataTable, _
    ByRef filteredObjectsNumber As Integer) As Boolean

        ' Init variables.
        Dim selectClause As New StringBuilder
        ' These builders are replaced inside BuildObjectsPadRequest, which also recreates the view
        ' on every call.
        Dim orderByClause As New StringBuilder
        Dim reverseOrderByClause As New StringBuilder
        Dim whereClause As New StringBuilder

        ' Build request.
        BuildObjectsPadRequest(companyCode, filtersFromString, _
        filtersFromInfoList, sortDirections, selectClause, orderByClause, _
        reverseOrderByClause, whereClause)

        ' Init some vars.
        Const nbrObjectsPerPage As Integer = 50
        Dim tableName As String = String.Empty
        Dim request As String = String.Empty
        Dim atLeastOneFilter As Boolean = False

        ' Get table name.
        tableName = GetFamiliesViewTableName(companyCode)

        ' Test if at least one filter is used.
        atLeastOneFilter = ExistAtLeastOneFilter(filtersFromString, _
        filtersFromInfoList)

        ' Without any non-empty filter, no rows are fetched. The Else branch returns an empty
        ' table that still carries the columns.
        If atLeastOneFilter Then
            ' Init number of filtered objects.
            filteredObjectsNumber = 0

            ' Get number of filtered objects.
            Dim request1 As New System.Text.StringBuilder("SELECT COUNT(Id)" & _
            " FROM " & tableName & " ")
            request1.Append(whereClause.ToString)
            Dim dt As DataTable = Nothing
            ' If the count query fails, filteredObjectsNumber stays 0.
            If GGCI.ExecuteQueryWithResultNoNbr(request1.ToString, dt) Then
                filteredObjectsNumber = CInt(dt.Rows(0)(0))
            End If

            ' Init number of pages.
            Dim nbrPages As Integer = 0

            ' Get number of pages.
            If filteredObjectsNumber = 0 Then
                ' The page count is the ceiling of rows divided by 50, with at least one page: 0
                ' rows give 1, 100 give 2, 101 give 3.
                nbrPages = 1
            ElseIf (filteredObjectsNumber Mod nbrObjectsPerPage) = 0 Then
                nbrPages = filteredObjectsNumber \ nbrObjectsPerPage

            Else
                nbrPages = (filteredObjectsNumber \ nbrObjectsPerPage) + 1
            End If

            ' Init some vars.
            Dim fromClause As New StringBuilder

            ' Build from clause according to current page number.
            If whereClause.Length = 0 OrElse currentPageNumber < 0 Then
                ' whereClause is empty only if BuildObjectsPadRequest stopped before filling it.
                ' Otherwise, only a negative page number takes this unpaged form.
                fromClause.Append(" FROM " & tableName)

            ElseIf currentPageNumber = 1 Then
                ' Page 1 takes TOP 50 in forward order. The derived table is aliased with the
                ' view's own name, so the outer select, where and order clauses, all qualified
                ' with tableName, still resolve.
                fromClause.Append(" FROM " & _
                "(SELECT TOP " & nbrObjectsPerPage.ToString)
                fromClause.Append(" f.* FROM " & tableName & " AS f")
                If whereClause.Length > 0 Then
                    Dim newWhereClause As New StringBuilder( _
                    whereClause.ToString)
                    ' Inside the derived table, the view-name qualifiers are rewritten to the
                    ' inner alias so they refer to the inner source.
                    newWhereClause.Replace(tableName & ".", "f.")
                    fromClause.Append(newWhereClause.ToString)
                End If
                Dim newOrderByClause As New StringBuilder(orderByClause.ToString)
                newOrderByClause.Replace(tableName & ".", "f.")
                fromClause.Append(newOrderByClause.ToString)
                fromClause.Append(") AS " & tableName)

            ElseIf currentPageNumber = nbrPages Then
                ' The last page takes the remaining rows from the end in reversed order, and the
                ' outer ORDER BY puts them back in forward order. Example: 120 rows give 3 pages
                ' and x = 120 - 2*50 = 20.
                Dim x As Integer = filteredObjectsNumber - _
                ((nbrPages - 1) * nbrObjectsPerPage)
                ' Keeps TOP from being zero by falling back to a full page.
                If x = 0 Then
                    x = nbrObjectsPerPage
                End If
                fromClause.Append(" FROM " & _
                "(SELECT TOP " & x.ToString)
                fromClause.Append(" f.* FROM " & tableName & " AS f")
                If whereClause.Length > 0 Then
                    Dim newWhereClause As New StringBuilder( _
                    whereClause.ToString)
                    newWhereClause.Replace(tableName & ".", "f.")
                    fromClause.Append(newWhereClause.ToString)
                End If
                ' The reversed order is the exact mirror of the forward one because both end on
                ' Id, so TOP from the end picks precisely the last rows.
                Dim newReverseOrderByClause As New StringBuilder(reverseOrderByClause.ToString)
                newReverseOrderByClause.Replace(tableName & ".", "f.")
                fromClause.Append(newReverseOrderByClause.ToString)
                fromClause.Append(") AS " & tableName)

            ElseIf currentPageNumber > nbrPages / 2 Then
                ' For pages in the second half, first take the rows from this page to the end in
                ' reversed order, then the first 50 of those in forward order. Example: 500 rows,
                ' page 8: x = 500 - 7*50 = 150 (rows 351 to 500), and TOP 50 keeps rows 351 to
                ' 400.
                Dim x As Integer = filteredObjectsNumber - _
                ((currentPageNumber - 1) * _
                nbrObjectsPerPage)
                ' This way the inner TOP count stays near or below half the filtered rows instead
                ' of growing with the page number.
                fromClause.Append(" FROM " & _
                "(SELECT TOP " & nbrObjectsPerPage.ToString)
                fromClause.Append(" f1.* FROM " & _
                "(SELECT TOP " & x.ToString)
                fromClause.Append(" f2.* FROM " & tableName & " AS f2")
                If whereClause.Length > 0 Then
                    Dim newWhereClause As New StringBuilder( _
                    whereClause.ToString)
                    newWhereClause.Replace(tableName & ".", "f2.")
                    fromClause.Append(newWhereClause.ToString)
                End If
                Dim newReverseOrderByClause As New StringBuilder(reverseOrderByClause.ToString)
                newReverseOrderByClause.Replace(tableName & ".", "f2.")
                fromClause.Append(newReverseOrderByClause.ToString & ") AS f1 ")
                If whereClause.Length > 0 Then
                    Dim newWhereClause As New StringBuilder( _
                    whereClause.ToString)
                    newWhereClause.Replace(tableName & ".", "f1.")
                    fromClause.Append(newWhereClause.ToString)
                End If
                Dim newOrderByClause As New StringBuilder(orderByClause.ToString)
                newOrderByClause.Replace(tableName & ".", "f1.")
                fromClause.Append(newOrderByClause.ToString)
                fromClause.Append(") AS " & tableName)

            Else
                ' For pages in the first half, take the first page*50 rows forward, then the last
                ' 50 of those in reversed order; the outer ORDER BY restores forward order.
                ' Example: page 5 uses TOP 250 and keeps rows 201 to 250. Since nbrPages / 2 is
                ' floating division, with 10 pages page 5 lands here and page 6 in the branch
                ' above.
                Dim x As Integer = currentPageNumber * nbrObjectsPerPage
                fromClause.Append(" FROM " & _
                "(SELECT TOP " & nbrObjectsPerPage.ToString)
                fromClause.Append(" f1.* FROM " & _
                "(SELECT TOP " & x.ToString)
                fromClause.Append(" f2.* FROM " & tableName & " AS f2")
                If whereClause.Length > 0 Then
                    Dim newWhereClause As New StringBuilder( _
                    whereClause.ToString)
                    newWhereClause.Replace(tableName & ".", "f2.")
                    fromClause.Append(newWhereClause.ToString)
                End If
                Dim newOrderByClause As New StringBuilder(orderByClause.ToString)
                newOrderByClause.Replace(tableName & ".", "f2.")
                fromClause.Append(newOrderByClause.ToString & ") AS f1")
                If whereClause.Length > 0 Then
                    Dim newWhereClause As New StringBuilder( _
                    whereClause.ToString)
                    newWhereClause.Replace(tableName & ".", "f1.")
                    fromClause.Append(newWhereClause.ToString)
                End If
                Dim newReverseOrderByClause As New StringBuilder(reverseOrderByClause.ToString)
                newReverseOrderByClause.Replace(tableName & ".", "f1.")
                fromClause.Append(newReverseOrderByClause.ToString)
                fromClause.Append(") AS " & tableName)
            End If

            ' Init request.
            request = selectClause.ToString & _
            fromClause.ToString & whereClause.ToString & _
            orderByClause.ToString

            ' Execute sql request to fill the datatable.
            If Not GGCI.ExecuteQueryWithResultNoNbr(request, table) Then
                ' On failure, filteredObjectsNumber still holds the count.
                Return False
            End If
        Else
            ' Init.
            filteredObjectsNumber = 0

            ' Init request.
            request = selectClause.ToString & _
            " FROM " & tableName & " WHERE 1=2"

            ' Execute sql request to fill a supposed datatable.
            If Not GGCI.ExecuteQueryWithResultNoNbr(request, table) Then
                ' WHERE 1=2 matches no row, so only the column layout of the select comes back.
                Return False
            End If
        End If

        ' Init column captions.
        For Each col As DataColumn In table.Columns
            ' Columns not listed here, such as Id, keep their default caption.
            Select Case col.ColumnName
                Case "Code"
                    col.Caption = MMessage.FindMessage(EGGCDomain.EGGCGMFamily, Error_Renamed.EColumnCode)
                Case "Name"
                    col.Caption = MMessage.FindMessage(EGGCDomain.EGGCGMFamily, Error_Renamed.EColumnName)
                Case "FamilyTypeLabel"
                    col.Caption = MMessage.FindMessage(EGGCDomain.EGGCGMFamily, Error_Renamed.EColumnFamilyType)
                Case "ExternalRef"
                    col.Caption = MMessage.FindMessage(EGGCDomain.EGGCGMFamily, Error_Renamed.EColumnExternalReference)
                Case "FamilyHeadName"
                    col.Caption = MMessage.FindMessage(EGGCDomain.EGGCGMFamily, Error_Renamed.EColumnClientName)
                Case "FamilyHeadCode"
                    col.Caption = MMessage.FindMessage(EGGCDomain.EGGCGMFamily, Error_Renamed.EColumnClientCode)
            End Select
        Next

        ' Return.
        Return True
    End Function

    '**************************************************************
    Public Function GetTotalObjectsNumber(ByVal companyCode As GBasic.GBString) As Integer
        '**************************************************************
        ' Init object to return.
        Dim i As Integer = 0

        ' Get result.
        Dim dt As DataTable = Nothing
        ' Counts the company's Family rows directly, ignoring filters and the view; returns 0 if
        ' the query fails.
        If GGCI.ExecuteQueryWithResultNoNbr("SELECT COUNT(*) FROM " & _
        "Family WHERE CompanyCode" & companyCode.VBtoSQLEgal, dt) _
        Then
            i = CInt(dt.Rows(0)(0))
        End If

        ' Return.
        Return i
    End Function

    ''' <summary>
    ''' Returns the 1-based page that, under the given filters and sort, contains the family whose
    ''' view Id is objectId. It returns -1 when objectId is empty, when the row is not found, or
    ''' when the final query fails.
    ''' </summary>
    Public Function GetObjectsPadPage(companyCode As GBasic.GBString, _
    filtersFromString As Dictionary(Of String, GBasic.GBString), _
    filtersFromInfoList As Dictionary(Of String, GBasic.GBString), _
    sortDirections As Dictionary(Of String, GBasic.GDeclaration.ESortDirection), objectId As String) As Integer
        ' If object Id is empty then return.
        If String.IsNullOrEmpty(objectId) Then
            Return -1
        End If

        ' Init variables.
        Dim selectClause As New StringBuilder
        Dim orderByClause As New StringBuilder
        Dim reverseOrderByClause As New StringBuilder
        Dim whereClause As New StringBuilder

        ' Build request.
        BuildObjectsPadRequest(companyCode, filtersFromString, _
        filtersFromInfoList, sortDirections, selectClause, orderByClause, _
        reverseOrderByClause, whereClause)

        ' Init some vars.
        Const nbrObjectsPerPage As Integer = 50
        Dim tableName As String = GetFamiliesViewTableName(companyCode)

        ' Init from clause.
        Dim fromClause As New StringBuilder(" FROM " & tableName)

        ' Search object.
        Dim rs As GMDBResultSet = Nothing
        ' The object's own values are read first, because the position test compares every sorted
        ' column against them.
        Dim sqlSearchObject As New StringBuilder("SELECT * FROM " & _
        tableName & " WHERE " & tableName & ".Id " & _
        (New GBString(objectId)).VBtoSQLEgal)
        Dim nbr As Integer = -1
        Dim id As New GBString
        Dim code As New GBString
        Dim name As New GBString
        Dim familyTypeLabel As New GBString
        Dim externalRef As New GBString
        Dim clientName As New GBString
        Dim clientCode As New GBString
        ' Exactly one row must match the Id; otherwise -1 is returned.
        If GGCI.ExecuteQueryWithResult(sqlSearchObject.ToString, rs, nbr) AndAlso nbr = 1 Then
            id.SQLToVB(rs.rdoColumns("Id"))
            code.SQLToVB(rs.rdoColumns("Code"))
            name.SQLToVB(rs.rdoColumns("Name"))
            familyTypeLabel.SQLToVB(rs.rdoColumns("FamilyTypeLabel"))
            ' The type label read back goes through SetListCode, the same treatment that filter
            ' values receive.
            SetListCode(familyTypeLabel)
            externalRef.SQLToVB(rs.rdoColumns("ExternalRef"))
            clientName.SQLToVB(rs.rdoColumns("FamilyHeadName"))
            clientCode.SQLToVB(rs.rdoColumns("FamilyHeadCode"))
        Else
            If rs IsNot Nothing Then
                rs.Close()
            End If
            Return -1
        End If
        If rs IsNot Nothing Then
            rs.Close()
        End If

        ' Init some vars.
        Dim sqlCountRecordsBeforeObject As New StringBuilder( _
        "(SELECT COUNT(*) FROM " & tableName)
        ' Build where clause.
        If whereClause.Length > 0 Then
            ' This fragment is an existence subquery, not a count of earlier rows. With filters it
            ' reads " AND (SELECT COUNT(*) FROM view WHERE company AND filters AND Id matching
            ' objectId)=1", which requires the object itself to pass the filters. If it does not,
            ' no row qualifies and page 1 is returned.
            sqlCountRecordsBeforeObject.Insert(0, " AND ")
            sqlCountRecordsBeforeObject.Append(whereClause.ToString & " AND ")
        Else
            ' Without a where clause, the fragment opens with WHERE itself. It is always appended
            ' after whereClause in the final request.
            sqlCountRecordsBeforeObject.Insert(0, " WHERE ")
            sqlCountRecordsBeforeObject.Append(" WHERE ")
        End If

        ' Add condition.
        sqlCountRecordsBeforeObject.Append("Id" & _
        (New GBString(objectId)).VBtoSQLEgal & ")" & _
        "=1")
        ' Code.
        Dim sqlOrCondition As New StringBuilder
        ' Builds the usual "sorts before" predicate over the sort keys. For keys k1 and k2 with
        ' object values v1 and v2, both ascending, it reads k1 < v1 OR (k1 = v1 AND k2 < v2),
        ' using > for descending keys.
        Dim sqlAndCondition As New StringBuilder
        If (sortDirections IsNot Nothing) AndAlso _
        (sortDirections.Count > 0) Then
            For Each param As String In sortDirections.Keys
                If sqlAndCondition.Length > 0 Then
                    sqlAndCondition.Append(" AND ")
                End If
                ' The column is qualified with the view name, matching the ORDER BY built in
                ' BuildObjectsPadRequest.
                Dim criterion As String = _
                tableName & "." & param & ""
                Dim value As New GBString
                Select Case param
                    Case "Code"
                        value = code
                    Case "Name"
                        value = name
                    Case "FamilyTypeLabel"
                        value = familyTypeLabel
                    Case "ExternalRef"
                        value = externalRef
                    Case "FamilyHeadName"
                        value = clientName
                    Case "FamilyHeadCode"
                        value = clientCode
                End Select
                ' The object's value is rendered through TranslateLikeCriteria(False), and a
                ' one-character result is wrapped in single quotes before use.
                Dim s As String = value.TranslateLikeCriteria(False)
                If (s IsNot Nothing) AndAlso (s.Length = 1) Then
                    s = "'" & s & "'"
                End If
                ' IIf yields "<" for Ascending and ">" for any other direction.
                Dim orCriterion As String = _
                criterion + _
                IIf(sortDirections(param) = ESortDirection.Ascending, _
                "<", ">") + _
                s
                ' Every key after the first is prefixed with the equalities of all earlier keys,
                ' which sqlAndCondition accumulates.
                If sqlOrCondition.Length > 0 Then
                    orCriterion = " OR (" & sqlAndCondition.ToString & _
                    orCriterion & ")"
                End If
                sqlOrCondition.Append(orCriterion)
                ' Once this key has been used, its equality joins the prefix for the following
                ' keys.
                sqlAndCondition.Append(criterion.ToString & _
                value.VBtoSQLEgal)
            Next
        End If
        ' Id.
        If sqlAndCondition.Length > 0 Then
            sqlAndCondition.Append(" AND")
        End If
        If sqlOrCondition.Length > 0 Then
            ' The final term requires all sort keys to be equal and the Id expression to be at
            ' most the object's Id. The Id expression is built with FormatId exactly as in
            ' CreateFamiliesView. Using <= counts the object itself, matching the Id ASC
            ' tie-breaker.
            sqlOrCondition.Append(" OR (" & _
            sqlAndCondition.ToString)
            sqlOrCondition.Append(" '" & _
            FormatId( _
            New GBString("' + RTRIM(" & tableName & ".CompanyCode) + '"), _
            New GBString("' + RTRIM(" & tableName & ".Code)")) & _
            " <= " & _
            id.TranslateLikeCriteria(False) & ")")
            ' The position condition is ANDed with the filters. With no sort keys, no condition is
            ' added and every filtered row is counted.
            If whereClause.Length > 0 Then
                whereClause.Append(" AND (" & _
                sqlOrCondition.ToString & ")")
            Else
                whereClause.Append(sqlOrCondition.ToString)
            End If
        End If

        ' Init request as if page focuses on selected object.
        Dim request As String = "SELECT " & tableName & ".Code " & _
        fromClause.ToString & whereClause.ToString & _
        sqlCountRecordsBeforeObject.ToString

        ' Execute sql request.
        Dim nbrRecords As Integer = -1
        Dim reader As GMDBResultSet = Nothing
        Dim numRows As Integer = -1
        ' Only the row count is used; it is the object's 1-based position in the sorted, filtered
        ' list.
        If GGCI.ExecuteQueryWithResult(request, _
        reader, numRows) Then
            If reader IsNot Nothing Then
                reader.Close()
            End If
            ' Return information.
            If numRows = 0 Then
                ' Position maps to page as in UpdateObjectsPadTable. Position 120 gives 120 \ 50 =
                ' 2 with a remainder, so page 3; position 100 gives page 2; a count of 0 gives
                ' page 1.
                Return 1
            ElseIf (numRows Mod nbrObjectsPerPage) = 0 Then
                Return numRows \ nbrObjectsPerPage
            Else
                Return (numRows \ nbrObjectsPerPage) + 1
            End If
        Else
            If reader IsNot Nothing Then
                reader.Close()
            End If
            ' nbrRecords keeps its initial -1, so a failed query returns -1.
            Return nbrRecords
        End If
    End Function

    ''' <summary>
    ''' Recreates the view, then builds the select, forward ORDER BY, reversed ORDER BY and WHERE
    ''' clauses, all qualified with the view name, and hands them back through the ByRef builders.
    ''' If the view cannot be created, it returns False without touching them.
    ''' </summary>
    Private Function BuildObjectsPadRequest(companyCode As GBasic.GBString, filtersFromString As Dictionary(Of String, GBasic.GBString), filtersFromInfoList As Dictionary(Of String, GBasic.GBString), sortDirections As Dictionary(Of String, GBasic.GDeclaration.ESortDirection), ByRef selectClause As StringBuilder, ByRef orderByClause As StringBuilder, ByRef reverseOrderByClause As StringBuilder, ByRef whereClause As StringBuilder) As Boolean
        ' Create view.
        If Not CreateFamiliesView(companyCode) Then
            Return False
        End If

        ' Init some vars.
        Dim tableName As String = GetFamiliesViewTableName(companyCode)

        ' Init select and order by clauses.
        selectClause = New System.Text.StringBuilder("SELECT " & _
        tableName & ".Id, " & tableName & ".Name,")
        ' The column order here sets the column order of the DataTable filled by
        ' UpdateObjectsPadTable.
        selectClause.Append(tableName & ".FamilyHeadName," & tableName & _
        ".FamilyHeadCode,")
        selectClause.Append(tableName & ".FamilyTypeLabel," & tableName & _
        ".Code,")
        selectClause.Append(tableName & ".ExternalRef")
        orderByClause = New StringBuilder
        reverseOrderByClause = New StringBuilder
        ' Sort keys are used in the dictionary's enumeration order and inserted as column names
        ' exactly as given.
        For Each param As String In sortDirections.Keys
            If orderByClause.Length > 0 Then
                orderByClause.Append(", ")
            End If
            If reverseOrderByClause.Length > 0 Then
                reverseOrderByClause.Append(", ")
            End If
            orderByClause.Append(tableName & "." & param & "")
            reverseOrderByClause.Append(tableName & "." & param & "")
            ' Each key gets opposite directions in the two clauses; any value other than
            ' Descending is treated as ascending.
            If sortDirections(param) = ESortDirection.Descending Then
                orderByClause.Append(" DESC")
                reverseOrderByClause.Append(" ASC")
            Else
                orderByClause.Append(" ASC")
                reverseOrderByClause.Append(" DESC")
            End If
        Next
        If orderByClause.Length > 0 Then
            orderByClause.Append(", ")
        End If
        If reverseOrderByClause.Length > 0 Then
            reverseOrderByClause.Append(", ")
        End If
        ' Id ends both clauses as a tie-breaker, which makes the order total so the reversed
        ' clause is the exact mirror that TOP-based paging needs. Example: {Name: Descending}
        ' gives " ORDER BY view.Name DESC, view.Id ASC" and " ORDER BY view.Name ASC, view.Id
        ' DESC".
        orderByClause.Append(tableName & ".Id ASC")
        reverseOrderByClause.Append(tableName & ".Id DESC")
        orderByClause.Insert(0, " ORDER BY ")
        reverseOrderByClause.Insert(0, " ORDER BY ")

        ' Compute where clause.
        Dim sqlWhereClause As New StringBuilder
        ' Text filters become LIKE conditions through TranslateLikeCriteria(False). Empty values
        ' are included here as well; only ExistAtLeastOneFilter judges whether filtering applies
        ' at all.
        If (filtersFromString IsNot Nothing) AndAlso _
        (filtersFromString.Count > 0) Then
            For Each param As String In _
            filtersFromString.Keys
                If sqlWhereClause.Length > 0 Then
                    sqlWhereClause.Append(" AND ")
                End If
                sqlWhereClause.Append(tableName & "." & param & _
                " LIKE " & filtersFromString(param).TranslateLikeCriteria(False))
            Next
        End If
        If (filtersFromInfoList IsNot Nothing) AndAlso _
        (filtersFromInfoList.Count > 0) Then
            For Each param As String In _
            filtersFromInfoList.Keys
                If sqlWhereClause.Length > 0 Then
                    sqlWhereClause.Append(" AND ")
                End If
                Dim value As New GBString
                ' The FamilyTypeLabel filter is matched on the FamilyType code column, with its
                ' value passed through GetChildCodeFromId and SetListCode first. Other info-list
                ' filters compare their own column to the value directly.
                If param = "FamilyTypeLabel" Then
                    sqlWhereClause.Append(tableName & ".FamilyType")
                    value.Value = GetChildCodeFromId(filtersFromInfoList(param).Value).Value
                Else
                    sqlWhereClause.Append(tableName & "." & param)
                    value.Value = filtersFromInfoList(param).Value
                End If
                If param = "FamilyTypeLabel" Then
                    SetListCode(value)
                End If
                sqlWhereClause.Append(value.VBtoSQLEgal)
            Next
        End If
        ' User filters are grouped in parentheses and ANDed after the company condition.
        If sqlWhereClause.Length > 0 Then
            sqlWhereClause.Insert(0, " AND (")
            sqlWhereClause.Append(")")
        End If

        ' Init.
        whereClause = New StringBuilder(" WHERE " & tableName & "." & _
        "CompanyCode " & companyCode.VBtoSQLEgal)
        ' Example result: " WHERE view.CompanyCode<comparison> AND (view.Name LIKE ... AND
        ' view.FamilyType<comparison>)".
        whereClause.Append(sqlWhereClause.ToString)

        ' Return.
        Return True
    End Function

    ''' <summary>
    ''' Defines the families view as the UNION of two selects that share the same leading columns.
    ''' The first joins families with Empty False to each member flagged FamilyChef and to that
    ''' member's client; the second takes families with Empty True and fills the head columns with
    ''' NULL. A family with two chef members yields two rows, and a non-empty family with no chef
    ''' member matches neither part.
    ''' </summary>
    Private Function CreateFamiliesView(companyCode As GBasic.GBString) As Boolean
        ' Init some vars.
        ' Start with the first part of the select clause.
        Dim sqlSelectClause As New System.Text.StringBuilder( _
        "SELECT f.CompanyCode AS CompanyCode, '")
        ' The view's Id is built by FormatId from SQL fragments that concatenate the trimmed
        ' CompanyCode and Code. GetObjectsPadPage rebuilds the same expression to compare Ids, so
        ' the two must change together.
        sqlSelectClause.Append(FormatId( _
        New GBasic.GBString("' + RTRIM(f.CompanyCode) + '"), _
        New GBasic.GBString("' + RTRIM(f.Code)")))
        sqlSelectClause.Append(" AS Id, f.Label AS Name")
        ' With a family-type list configured, the type code and label come from tmpInfoLabel;
        ' otherwise both columns are empty strings, so the column set stays the same.
        If Not GGCI.InfoListItemIsEmpty( _
        GGCI.CConfig.FamilyTypeList) Then
            sqlSelectClause.Append(", t.Code AS FamilyType, " & _
            "t.Label AS FamilyTypeLabel")
        Else
            sqlSelectClause.Append(", '' AS FamilyType, " & _
            "'' AS FamilyTypeLabel")
        End If
        sqlSelectClause.Append(", f.Code, f.FExternalRef AS ExternalRef")

        ' Complete select clause with members select clauses.
        Dim sqlMembersSelectClause As New System.Text.StringBuilder( _
        sqlSelectClause.ToString)
        ' FamilyHeadName combines the client's trimmed Name and SurName through
        ' SQLConverter.GReplaceNull for the current BaseType.
        sqlMembersSelectClause.Append(", " & _
        GBasicGBGlobal_definst.GB.SQLConverter.GReplaceNull(GGCI.BaseType, _
        "LTRIM(RTRIM(c.SurName))", _
        "FamilyHeadName", "LTRIM(RTRIM(c.Name)) + ' ' + ", " "))
        sqlMembersSelectClause.Append(", c.Code AS FamilyHeadCode")
        ' The empty-family part keeps the same columns, with NULL head values, so the two sides of
        ' the UNION line up.
        Dim sqlMembersWithoutChefSelectClause As New System.Text.StringBuilder( _
        sqlSelectClause.ToString)
        sqlMembersWithoutChefSelectClause.Append(", NULL AS " & _
        "FamilyHeadName, NULL AS FamilyHeadCode")

        ' Init from clause.
        Dim sqlFromClause As New System.Text.StringBuilder( _
        " FROM Family as f")
        If Not GGCI.InfoListItemIsEmpty( _
        GGCI.CConfig.FamilyTypeList) Then
            sqlFromClause.Append(", tmpInfoLabel AS t")
        End If
        Dim sqlMembersFromClause As New System.Text.StringBuilder( _
        sqlFromClause.ToString)
        ' Only the member part joins Member and Client.
        sqlMembersFromClause.Append(", Member AS m, Client AS c")
        Dim sqlMembersWithoutChefFromClause As New System.Text.StringBuilder( _
        sqlFromClause.ToString)

        ' Init where clause.
        Dim sqlWhereClause As New System.Text.StringBuilder( _
        " WHERE f.CompanyCode " & companyCode.VBtoSQLEgal)
        If Not GGCI.InfoListItemIsEmpty( _
        GGCI.CConfig.FamilyTypeList) Then
            ' A type entry matches when it belongs to the family's company or has a blank
            ' CompanyCode, carries the family's type code, belongs to the configured list and is
            ' an INFOITEM.
            sqlWhereClause.Append(" AND ((f.CompanyCode = " & _
            "t.CompanyCode")
            sqlWhereClause.Append(" OR RTRIM(t.CompanyCode) = '')")
            sqlWhereClause.Append(" AND f.FamilyType_ListCode = " & _
            "t.Code")
            sqlWhereClause.Append(" AND t.InfoList_Code" & _
            GGCI.CConfig.FamilyTypeList.VBtoSQLEgal)
            sqlWhereClause.Append(" AND t.InfoType=" & _
            CInt(EInfoType.INFOITEM) & ")")
        End If
        Dim sqlMembersWhereClause As New System.Text.StringBuilder( _
        sqlWhereClause.ToString)
        ' The member part keeps only non-empty families, joins them to chef members on company and
        ' family code, and joins those members to clients on company and client code.
        sqlMembersWhereClause.Append(" AND f.Empty = " & _
        (New GBasic.GBBoolean(False)).VBtoSQL(GGCI.BaseType))
        sqlMembersWhereClause.Append(" AND f.CompanyCode = " & _
        "m.CompanyCode AND " & _
        "f.Code = m.Family_Code")
        sqlMembersWhereClause.Append(" AND m.FamilyChef = " & _
        (New GBasic.GBBoolean(True)).VBtoSQL(GGCI.BaseType))
        sqlMembersWhereClause.Append(" AND m.CompanyCode = " & _
        "c.CompanyCode AND " & _
        "m.Client_Code = c.Code")
        Dim sqlMembersWithoutChefWhereClause As New System.Text.StringBuilder( _
        sqlWhereClause.ToString)
        ' sqlWhereClause always starts with the company condition, so the AND is always added.
        If sqlMembersWithoutChefWhereClause.Length > 0 Then
            sqlMembersWithoutChefWhereClause.Append(" AND")
        End If
        sqlMembersWithoutChefWhereClause.Append(" f.Empty = " & _
        (New GBasic.GBBoolean(True)).VBtoSQL(GGCI.BaseType))

        ' Create view.
        Dim tableName As String = GetFamiliesViewTableName(companyCode)
        ' Any previous object with this name is dropped first, using the statement each driver
        ' needs. The result is ignored, so a first-time creation still proceeds.
        If GGCI.BaseType = EDBDriverType.EDDriverADOAccess Then
            GGCI.ExecuteQuery("DROP TABLE " & tableName)
        ElseIf GGCI.BaseType = EDBDriverType.EDBSQLServer Then
            GGCI.ExecuteQuery("DROP VIEW " & tableName)
        End If
        ' Must follow the drop, because the same name is reused on every call.
        Dim request As New System.Text.StringBuilder("CREATE VIEW " & tableName & " AS ")
        request.Append("((" & sqlMembersSelectClause.ToString & _
        sqlMembersFromClause.ToString & _
        sqlMembersWhereClause.ToString & _
        ")")
        request.Append(" UNION ")
        request.Append(" (" & sqlMembersWithoutChefSelectClause.ToString & _
        sqlMembersWithoutChefFromClause.ToString & _
        sqlMembersWithoutChefWhereClause.ToString & _
        "))")
        If Not GGCI.ExecuteQuery(request.ToString) Then
            Return False
        Else
            Return True
        End If
    End Function

    Private Function GetFamiliesViewTableName(companyCode As GBasic.GBString) As String
        ' The name combines the company code and GGCI.CashDeskCode, so each company and cash desk
        ' gets its own view; company 01 at desk 3 gives "FamiliesView013".
        Return "FamiliesView" & companyCode.Value & _
        GGCI.CashDeskCode.Value
    End Function

    ''' <summary>
    ''' True when any text filter has a non-empty value, or when any info-list filter is non-empty
    ''' after the same conversion BuildObjectsPadRequest applies. It stops at the first such filter.
    ''' </summary>
    Public Function ExistAtLeastOneFilter(filtersFromString As Dictionary(Of String, GBasic.GBString), filtersFromInfoList As Dictionary(Of String, GBasic.GBString)) As Boolean
        ' Init.
        Dim ok As Boolean = False

        ' Test filters coming from string.
        If (Not ok) AndAlso (filtersFromString IsNot Nothing) AndAlso _
        (filtersFromString.Count > 0) Then
            For Each criterion As String In filtersFromString.Keys
                ok = (Not String.IsNullOrEmpty(filtersFromString(criterion).Value))
                If ok Then
                    Exit For
                End If
            Next
        End If

        ' Test filters coming from info list.
        If (Not ok) AndAlso (filtersFromInfoList IsNot Nothing) AndAlso _
        (filtersFromInfoList.Count > 0) Then
            For Each criterion As String In filtersFromInfoList.Keys
                Dim value As New GBasic.GBString
                ' FamilyTypeLabel is tested after GetChildCodeFromId and SetListCode, so a
                ' selection whose code converts to empty counts as no filter.
                If criterion = "FamilyTypeLabel" Then
                    value.Value = GetChildCodeFromId( _
                    filtersFromInfoList(criterion).Value).Value
                Else
                    value.Value = filtersFromInfoList(criterion).Value
                End If
                If criterion = "FamilyTypeLabel" Then
                    SetListCode(value)
                End If
                ok = (Not String.IsNullOrEmpty(value.Value))
                If ok Then
                    Exit For
                End If
            Next
        End If

        ' Return.
        Return ok
    End Function

End Class
