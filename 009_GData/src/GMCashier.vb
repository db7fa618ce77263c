''' <summary>
''' Reads and writes rows of the Cashier table by building each SQL statement as text from a
''' GCashier's typed fields and running it through MDB. The write methods share one sequence: an
''' optional own transaction chosen by GCommit, the statement, the end of the transaction with the
''' outcome, and on failure the class, method and key written into GDI.Error. The read methods
''' select the same 28 columns and hand each row to InitCashier, which is the only place columns are
''' mapped back into a GCashier. Some of them then load the linked profile through GSA.FindProfile.
''' Most methods report success as a Boolean, and failures are recorded in GDI.Error rather than
''' thrown.
''' </summary>
Friend Class GMCashier
    ''' <summary>
    ''' Error codes passed to GDI.Error.Init with message group 4: EFindCashier when a key lookup
    ''' does not match exactly one row, and EError_DeleteUsedProfile when cashiers still refer to a
    ''' profile.
    ''' </summary>
    Private Enum Error_Renamed
        EFindCashier = 0
        EError_DeleteUsedProfile
    End Enum

    Private Const MyDomain = GDeclaration.EGDDomain.EGDDGMCashier

    ''' <summary>
    ''' Overwrites every non-key column of the row identified by CompanyCode and Code, so the key
    ''' itself cannot be changed here. With GCommit True the update runs in its own transaction;
    ''' with False no transaction call is made, and the caller's transaction, if any, governs it.
    ''' Returns False if starting the transaction or running the statement fails.
    ''' </summary>
    Public Function UpdateCashier(ByVal Cashier As GCashier, ByVal GCommit As Boolean) As Boolean
        Dim MyBool As Boolean
        Dim MySQLQuery As String

        MyBool = True

        MySQLQuery = "UPDATE Cashier SET"
        ' AmountMonitoring, Valid and the four date fields are formatted with MDB.BaseType, so
        ' their SQL text depends on the database kind; the string fields are formatted the same
        ' way on every base.
        MySQLQuery = MySQLQuery & "  AmountMonitoring=" & Cashier.AmountMonitoring.VBtoSQL(MDB.BaseType)
        MySQLQuery = MySQLQuery & ", Calendar_Code=" & Cashier.Calendar_Code.VBtoSQL()
        MySQLQuery = MySQLQuery & ", Calendar_CompanyCode=" & Cashier.Calendar_CompanyCode.VBtoSQL()
        MySQLQuery = MySQLQuery & ", Calendar_Type=" & Cashier.Calendar_Type.VBtoSQL
        MySQLQuery = MySQLQuery & ", Comment=" & Cashier.Comment.VBtoSQL
        MySQLQuery = MySQLQuery & ", EndDate=" & Cashier.EndDate.DateTimeVBtoSQL(MDB.BaseType)
        MySQLQuery = MySQLQuery & ", ExternalRef=" & Cashier.ExternalRef.VBtoSQL
        MySQLQuery = MySQLQuery & ", FaxNumber=" & Cashier.FaxNumber.VBtoSQL
        MySQLQuery = MySQLQuery & ", InsertDate=" & Cashier.InsertDate.DateTimeVBtoSQL(MDB.BaseType)
        MySQLQuery = MySQLQuery & ", Job=" & Cashier.Job.VBtoSQL
        MySQLQuery = MySQLQuery & ", Mail=" & Cashier.Mail.VBtoSQL
        ' The four MailAdvert flags are appended by plain string conversion rather than VBtoSQL,
        ' so their value is written as-is; AddNewCashier and InitCashier treat them the same raw
        ' way.
        MySQLQuery = MySQLQuery & ", MailAdvertCompta=" & Cashier.MailAdvertCompta
        MySQLQuery = MySQLQuery & ", MailAdvertDTA=" & Cashier.MailAdvertDTA
        MySQLQuery = MySQLQuery & ", MailAdvertExport=" & Cashier.MailAdvertExport
        MySQLQuery = MySQLQuery & ", MailAdvertRide=" & Cashier.MailAdvertRide
        MySQLQuery = MySQLQuery & ", Name=" & Cashier.Name.VBtoSQL
        MySQLQuery = MySQLQuery & ", Password=" & Cashier.Password.VBtoSQL
        MySQLQuery = MySQLQuery & ", PortableNumber=" & Cashier.PortableNumber.VBtoSQL
        MySQLQuery = MySQLQuery & ", Profile_Code=" & Cashier.Profile_Code.VBtoSQL
        MySQLQuery = MySQLQuery & ", Profile_CompanyCode=" & Cashier.Profile_CompanyCode.VBtoSQL
        MySQLQuery = MySQLQuery & ", StartCash=" & Cashier.StartCash.VBtoSQL
        MySQLQuery = MySQLQuery & ", StartDate=" & Cashier.StartDate.DateTimeVBtoSQL(MDB.BaseType)
        MySQLQuery = MySQLQuery & ", Surname=" & Cashier.Surname.VBtoSQL
        MySQLQuery = MySQLQuery & ", TelephonNumber=" & Cashier.TelephonNumber.VBtoSQL
        MySQLQuery = MySQLQuery & ", UpdateDate=" & Cashier.UpdateDate.DateTimeVBtoSQL(MDB.BaseType)
        MySQLQuery = MySQLQuery & ", Valid=" & Cashier.Valid.VBtoSQL(MDB.BaseType)
        ' No "=" is written here, so VBtoSQLEgal supplies the comparison operator together with
        ' the formatted value.
        MySQLQuery = MySQLQuery & " WHERE CompanyCode" & Cashier.CompanyCode.VBtoSQLEgal
        MySQLQuery = MySQLQuery & " AND Code" & Cashier.Code.VBtoSQLEgal

        ' EndTransaction receives the outcome of both earlier steps, so a failed begin or a failed
        ' statement reaches it as False; the statement is skipped entirely when the begin fails.
        If GCommit Then
            MyBool = MDB.BeginTransaction()
        End If
        If MyBool Then
            MyBool = MDB.ExecuteQuery(MySQLQuery)
        End If
        If GCommit Then
            MDB.EndTransaction(MyBool)
        End If

        ' Only the context is filled here. For example, company "C1" and code "42" give Info "C1
        ' 42".
        If Not MyBool Then
            GDI.Error.Class = "GMCashier"
            GDI.Error.Method = "UpdateCashier"
            GDI.Error.Info = Cashier.CompanyCode.Value & " " & Cashier.Code.Value
        End If

        UpdateCashier = MyBool
    End Function

    ''' <summary>
    ''' Cashier.IsAdmin must be set before the call. Non-admins are looked up in the table, with
    ''' their profile loaded, and the Password argument is not used. Admins get no database access
    ''' at all: the three values are copied into Cashier and the call returns True.
    ''' </summary>
    Public Function FindCashierAndAdministrator(ByVal CompanyCode As GBasic.GBString, ByVal Code As GBasic.GBString, ByVal Password As GBasic.GBString, ByRef Cashier As GData.GCashier) As Boolean

        If Not Cashier.IsAdmin Then
            FindCashierAndAdministrator = FindCashier(CompanyCode, Code, True, Cashier)
        Else
            Cashier.CompanyCode.Value = CompanyCode.Value
            Cashier.Code.Value = Code.Value
            Cashier.Password.Value = Password.Value
            FindCashierAndAdministrator = True
        End If

    End Function

    ''' <summary>
    ''' Succeeds only when the key matches exactly one row. Zero or several rows log EFindCashier
    ''' with the company code, return False and leave Cashier unfilled. With WithProfile True, the
    ''' linked profile is loaded into Cashier.Profile afterwards.
    ''' </summary>
    Public Function FindCashier(ByVal CompanyCode As GBasic.GBString, ByVal Code As GBasic.GBString, ByVal WithProfile As Boolean, ByRef Cashier As GCashier) As Boolean
        Dim MyBool As Boolean
        Dim MyResult As GBasic.GMDBResultSet = Nothing
        Dim MySQLQuery As String
        Dim MyCount As Integer

        MyBool = True

        MySQLQuery = "SELECT AmountMonitoring, Calendar_Code, Calendar_CompanyCode, Calendar_Type,"
        MySQLQuery = MySQLQuery & " Code, Comment, CompanyCode, EndDate, ExternalRef, FaxNumber, InsertDate, Job,"
        MySQLQuery = MySQLQuery & " Mail, Name, Password, PortableNumber, Profile_Code, Profile_CompanyCode,"
        MySQLQuery = MySQLQuery & " StartCash, StartDate, Surname, TelephonNumber"
        MySQLQuery = MySQLQuery & ", UpdateDate, Valid, MailAdvertExport, MailAdvertDTA, MailAdvertCompta, MailAdvertRide"
        MySQLQuery = MySQLQuery & " FROM Cashier "
        MySQLQuery = MySQLQuery & " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal
        MySQLQuery = MySQLQuery & " AND Code" & Code.VBtoSQLEgal

        ' MyCount receives the row count of the result, which the single-row check below relies
        ' on.
        MyBool = MDB.ExecuteQueryWithResult(MySQLQuery, MyResult, MyCount)

        If MyBool Then
            If MyCount <> 1 Then
                GDI.Error.Init(MMessage, 4, Error_Renamed.EFindCashier, GBasic.GDeclaration.EErrorLevel.ELError, "GMCashier", "FindCashier", CompanyCode.Value, "", 0, "")
                MyBool = False
            Else
                InitCashier(MyResult, Cashier)
            End If
        End If
        ' The result set is closed on every path, including a failed query, and before the profile
        ' lookup opens its own access.
        If Not MyResult Is Nothing Then
            MyResult.Close()
        End If

        If MyBool And WithProfile Then
            ' A failed profile load makes the whole call return False even though Cashier's own
            ' fields are already filled from the row.
            MyBool = GSafeGSGlobal_definst.GSA.FindProfile(Cashier.Profile_CompanyCode, Cashier.Profile_Code, Cashier.Profile)
        End If

        FindCashier = MyBool
    End Function

    ''' <summary>
    ''' Returns every cashier whose ExternalRef matches, each with its profile loaded. The result is
    ''' an empty collection when no row matches, and Nothing when the query fails or any single
    ''' profile cannot be loaded, so partial results are never returned.
    ''' </summary>
    Public Function FindCashierByExternalRef(ByVal ExternalRef As GBasic.GBString) As GBasic.GGenericCollection(Of GData.GCashier)
        Dim MyBool As Boolean
        Dim MyResult As GBasic.GMDBResultSet = Nothing
        Dim MySQLQuery As String
        Dim Cashier As GData.GCashier
        Dim MyCount As Integer

        '-- On init ici la collection retournée a nothing
        FindCashierByExternalRef = Nothing

        MyBool = True

        MySQLQuery = "SELECT AmountMonitoring, Calendar_Code, Calendar_CompanyCode, Calendar_Type,"
        MySQLQuery = MySQLQuery & " Code, Comment, CompanyCode, EndDate, ExternalRef, FaxNumber, InsertDate, Job,"
        MySQLQuery = MySQLQuery & " Mail, Name, Password, PortableNumber, Profile_Code, Profile_CompanyCode,"
        MySQLQuery = MySQLQuery & " StartCash, StartDate, Surname, TelephonNumber,"
        MySQLQuery = MySQLQuery & " UpdateDate, Valid, MailAdvertExport, MailAdvertDTA, MailAdvertCompta, MailAdvertRide"
        MySQLQuery = MySQLQuery & " FROM Cashier "
        MySQLQuery = MySQLQuery & " WHERE ExternalRef" & ExternalRef.VBtoSQLEgal

        MyBool = MDB.ExecuteQueryWithResult(MySQLQuery, MyResult, MyCount)

        If MyBool Then
            FindCashierByExternalRef = New GBasic.GGenericCollection(Of GData.GCashier)
            While Not MyResult.EOF
                ' A fresh GCashier per row keeps each collection entry a distinct object.
                Cashier = New GData.GCashier
                InitCashier(MyResult, Cashier)
                If Not GSafeGSGlobal_definst.GSA.FindProfile(Cashier.Profile_CompanyCode, Cashier.Profile_Code, Cashier.Profile) Then
                    ' Exit While skips the Add below, so the function result stays Nothing rather
                    ' than a partly built collection.
                    FindCashierByExternalRef = Nothing
                    Exit While
                End If
                FindCashierByExternalRef.Add(Cashier)
                MyResult.MoveNext()
            End While
        End If

        If Not MyResult Is Nothing Then
            MyResult.Close()
        End If

    End Function

    ''' <summary>
    ''' Copies the current row into Cashier without moving the cursor, so callers must call MoveNext
    ''' themselves. Each column read here must appear in the caller's SELECT list. Adding a stored
    ''' field means changing the four SELECTs, the INSERT, the UPDATE and this routine together.
    ''' Cashier.Profile is not touched.
    ''' </summary>
    Private Sub InitCashier(ByVal MyResult As GBasic.GMDBResultSet, ByRef Cashier As GCashier)

        ' AmountMonitoring is the only field given MDB.BaseType on the way in; the dates are
        ' written with it but read without it.
        Cashier.AmountMonitoring.SQLToVB(MyResult.rdoColumns("AmountMonitoring").Value, MDB.BaseType)
        Cashier.Calendar_Code.SQLToVB(MyResult.rdoColumns("Calendar_Code").Value)
        Cashier.Calendar_CompanyCode.SQLToVB(MyResult.rdoColumns("Calendar_CompanyCode").Value)
        Cashier.Calendar_Type.SQLToVB(MyResult.rdoColumns("Calendar_Type").Value)
        Cashier.Code.SQLToVB(MyResult.rdoColumns("Code").Value)
        Cashier.Comment.SQLToVB(MyResult.rdoColumns("Comment").Value)
        Cashier.CompanyCode.SQLToVB(MyResult.rdoColumns("CompanyCode").Value)
        Cashier.EndDate.SQLToVB(MyResult.rdoColumns("EndDate").Value)
        Cashier.ExternalRef.SQLToVB(MyResult.rdoColumns("ExternalRef").Value)
        Cashier.FaxNumber.SQLToVB(MyResult.rdoColumns("FaxNumber").Value)
        Cashier.InsertDate.SQLToVB(MyResult.rdoColumns("InsertDate").Value)
        Cashier.Job.SQLToVB(MyResult.rdoColumns("Job").Value)
        Cashier.Mail.SQLToVB(MyResult.rdoColumns("Mail").Value)
        Cashier.Name.SQLToVB(MyResult.rdoColumns("Name").Value)
        Cashier.Password.SQLToVB(MyResult.rdoColumns("Password").Value)
        Cashier.PortableNumber.SQLToVB(MyResult.rdoColumns("PortableNumber").Value)
        Cashier.Profile_Code.SQLToVB(MyResult.rdoColumns("Profile_Code").Value)
        Cashier.Profile_CompanyCode.SQLToVB(MyResult.rdoColumns("Profile_CompanyCode").Value)
        Cashier.StartCash.SQLToVB(MyResult.rdoColumns("StartCash").Value)
        Cashier.StartDate.SQLToVB(MyResult.rdoColumns("StartDate").Value)
        Cashier.Surname.SQLToVB(MyResult.rdoColumns("Surname").Value)
        Cashier.TelephonNumber.SQLToVB(MyResult.rdoColumns("TelephonNumber").Value)
        Cashier.UpdateDate.SQLToVB(MyResult.rdoColumns("UpdateDate").Value)
        Cashier.Valid.SQLToVB(MyResult.rdoColumns("Valid").Value)
        'Ajout des mails d'alert réaliser par le caissier
        Cashier.MailAdvertCompta = MyResult.rdoColumns("MailAdvertCompta").Value
        Cashier.MailAdvertDTA = MyResult.rdoColumns("MailAdvertDTA").Value
        Cashier.MailAdvertExport = MyResult.rdoColumns("MailAdvertExport").Value
        Cashier.MailAdvertRide = MyResult.rdoColumns("MailAdvertRide").Value
    End Sub

    ''' <summary>
    ''' Removes the row identified by CompanyCode and Code, using the same GCommit transaction
    ''' pattern and GDI.Error context as UpdateCashier. No check is made here for data that refers
    ''' to the cashier.
    ''' </summary>
    Public Function DeleteCashier(ByVal Cashier As GCashier, ByVal GCommit As Boolean) As Boolean
        Dim MyBool As Boolean
        Dim MySQLQuery As String

        MyBool = True

        MySQLQuery = " DELETE FROM Cashier"
        MySQLQuery = MySQLQuery & " WHERE CompanyCode" & Cashier.CompanyCode.VBtoSQLEgal
        MySQLQuery = MySQLQuery & " AND Code" & Cashier.Code.VBtoSQLEgal

        If GCommit Then
            MyBool = MDB.BeginTransaction()
        End If
        If MyBool Then
            MyBool = MDB.ExecuteQuery(MySQLQuery)
        End If
        If GCommit Then
            MDB.EndTransaction(MyBool)
        End If

        If Not MyBool Then
            GDI.Error.Class = "GMCashier"
            GDI.Error.Method = "DeleteCashier"
            GDI.Error.Info = Cashier.CompanyCode.Value & " " & Cashier.Code.Value
        End If

        DeleteCashier = MyBool
    End Function

    ''' <summary>
    ''' Inserts all 28 columns, including the key taken from the object. Each value below must stay
    ''' in the same position as its column in the list above, which follows a different order from
    ''' the SELECT statements.
    ''' </summary>
    Public Function AddNewCashier(ByVal Cashier As GCashier, ByVal GCommit As Boolean) As Boolean
        Dim MyBool As Boolean
        Dim MySQLQuery As String

        MyBool = True

        MySQLQuery = " INSERT INTO Cashier (CompanyCode, Code, Calendar_CompanyCode, Calendar_Type, Calendar_Code,"
        MySQLQuery = MySQLQuery & " StartCash, AmountMonitoring, ExternalRef,  Password, Name, Surname, Job, TelephonNumber,"
        MySQLQuery = MySQLQuery & " FaxNumber, PortableNumber, Mail, Comment, Valid, StartDate, EndDate, InsertDate,"
        MySQLQuery = MySQLQuery & " UpdateDate, Profile_CompanyCode, Profile_Code, MailAdvertExport, MailAdvertDTA, MailAdvertCompta, MailAdvertRide)"
        MySQLQuery = MySQLQuery & " VALUES (" & Cashier.CompanyCode.VBtoSQL
        MySQLQuery = MySQLQuery & ", " & Cashier.Code.VBtoSQL
        MySQLQuery = MySQLQuery & ", " & Cashier.Calendar_CompanyCode.VBtoSQL
        MySQLQuery = MySQLQuery & ", " & Cashier.Calendar_Type.VBtoSQL
        MySQLQuery = MySQLQuery & ", " & Cashier.Calendar_Code.VBtoSQL
        MySQLQuery = MySQLQuery & ", " & Cashier.StartCash.VBtoSQL
        MySQLQuery = MySQLQuery & ", " & Cashier.AmountMonitoring.VBtoSQL(MDB.BaseType)
        MySQLQuery = MySQLQuery & ", " & Cashier.ExternalRef.VBtoSQL
        MySQLQuery = MySQLQuery & ", " & Cashier.Password.VBtoSQL
        MySQLQuery = MySQLQuery & ", " & Cashier.Name.VBtoSQL
        MySQLQuery = MySQLQuery & ", " & Cashier.Surname.VBtoSQL
        MySQLQuery = MySQLQuery & ", " & Cashier.Job.VBtoSQL
        MySQLQuery = MySQLQuery & ", " & Cashier.TelephonNumber.VBtoSQL
        MySQLQuery = MySQLQuery & ", " & Cashier.FaxNumber.VBtoSQL
        MySQLQuery = MySQLQuery & ", " & Cashier.PortableNumber.VBtoSQL
        MySQLQuery = MySQLQuery & ", " & Cashier.Mail.VBtoSQL
        MySQLQuery = MySQLQuery & ", " & Cashier.Comment.VBtoSQL
        MySQLQuery = MySQLQuery & ", " & Cashier.Valid.VBtoSQL(MDB.BaseType)
        MySQLQuery = MySQLQuery & ", " & Cashier.StartDate.DateTimeVBtoSQL(MDB.BaseType)
        MySQLQuery = MySQLQuery & ", " & Cashier.EndDate.DateTimeVBtoSQL(MDB.BaseType)
        MySQLQuery = MySQLQuery & ", " & Cashier.InsertDate.DateTimeVBtoSQL(MDB.BaseType)
        MySQLQuery = MySQLQuery & ", " & Cashier.UpdateDate.DateTimeVBtoSQL(MDB.BaseType)
        MySQLQuery = MySQLQuery & ", " & Cashier.Profile_CompanyCode.VBtoSQL
        MySQLQuery = MySQLQuery & ", " & Cashier.Profile_Code.VBtoSQL
        MySQLQuery = MySQLQuery & ", " & Cashier.MailAdvertExport
        MySQLQuery = MySQLQuery & ", " & Cashier.MailAdvertDTA
        MySQLQuery = MySQLQuery & ", " & Cashier.MailAdvertCompta
        MySQLQuery = MySQLQuery & ", " & Cashier.MailAdvertRide
        MySQLQuery = MySQLQuery & ")"

        ' The transaction handling matches UpdateCashier: a begin only when GCommit is True, the
        ' INSERT only if that begin succeeded, then the outcome passed to EndTransaction.
        If GCommit Then
            MyBool = MDB.BeginTransaction()
        End If
        If MyBool Then
            MyBool = MDB.ExecuteQuery(MySQLQuery)
        End If
        If GCommit Then
            MDB.EndTransaction(MyBool)
        End If

        If Not MyBool Then
            GDI.Error.Class = "GMCashier"
            GDI.Error.Method = "AddNewCashier"
            GDI.Error.Info = Cashier.CompanyCode.Value & " " & Cashier.Code.Value
        End If

        AddNewCashier = MyBool
    End Function

    ''' <summary>
    ''' Loads the cashier's calendar through MPlanning.FindCalendar, using its calendar company,
    ''' code and type, then asks that calendar for the period type valid at DateValidity. Returns
    ''' False if either step fails, and PeriodType is only set by the second step.
    ''' </summary>
    Public Function FindPeriodType(ByVal Cashier As GCashier, ByVal DateValidity As GBasic.GBDate, ByRef PeriodType As GData.GPeriodType) As Boolean
        Dim Calendar As New GCalendar
        Dim MyBool As Boolean

        MyBool = MPlanning.FindCalendar(Cashier.Calendar_CompanyCode, Cashier.Calendar_Code, Cashier.Calendar_Type.Value, Calendar)

        If MyBool Then
            MyBool = Calendar.FindPeriodType(DateValidity, PeriodType)
        End If

        FindPeriodType = MyBool
    End Function

    ''' <summary>
    ''' Appends the company's cashiers, ordered by Code, to the caller's list without clearing it,
    ''' so Cashiers must already exist. The Finally block closes the result set even when an
    ''' exception escapes, and the exception still propagates to the caller.
    ''' </summary>
    Public Function FindAllCashier(ByVal CompanyCode As GBasic.GBString, ByRef Cashiers As Generic.List(Of GCashier)) As Boolean
        Dim MyBool As Boolean
        Dim MyResult As GBasic.GMDBResultSet = Nothing
        Dim MySQLQuery As String
        Dim Cashier As New GCashier

        Try
            MySQLQuery = "SELECT AmountMonitoring, Calendar_Code, Calendar_CompanyCode, Calendar_Type,"
            MySQLQuery = MySQLQuery & " Code, Comment, CompanyCode, EndDate, ExternalRef, FaxNumber, InsertDate, Job,"
            MySQLQuery = MySQLQuery & " Mail, Name, Password, PortableNumber, Profile_Code, Profile_CompanyCode,"
            MySQLQuery = MySQLQuery & " StartCash, StartDate, Surname, TelephonNumber,"
            MySQLQuery = MySQLQuery & " UpdateDate, Valid, MailAdvertExport, MailAdvertDTA, MailAdvertCompta, MailAdvertRide"
            MySQLQuery = MySQLQuery & " FROM Cashier "
            MySQLQuery = MySQLQuery & " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal
            MySQLQuery = MySQLQuery & " ORDER BY Code, CompanyCode"
            ' This query variant returns no row count; the loop relies on EOF instead.
            MyBool = MDB.ExecuteQueryWithResultNoNbr(MySQLQuery, MyResult)
            If MyBool Then
                While Not MyResult.EOF
                    InitCashier(MyResult, Cashier)
                    Cashiers.Add(Cashier)
                    ' A new GCashier is created after each Add. Refilling the same object would
                    ' make every list entry point to the values of the last row.
                    Cashier = Nothing
                    Cashier = New GCashier
                    MyResult.MoveNext()
                End While
            End If
            FindAllCashier = MyBool
        Finally
            If Not MyResult Is Nothing Then
                MyResult.Close()
            End If
        End Try
    End Function

    ''' <summary>
    ''' Returns True when no cashier refers to the given profile, so it can be deleted. When the
    ''' count is not zero it logs EError_DeleteUsedProfile and returns False; for example, two
    ''' referring cashiers give Nbr 2 and therefore False. A failed query also returns False.
    ''' </summary>
    Public Function ValidateDeleteProfile(ByVal profile_CompanyCode As GBasic.GBString, ByVal profile_Code As GBasic.GBString) As Boolean
        Dim MyBool As Boolean
        Dim MyResult As GBasic.GMDBResultSet = Nothing
        Dim MySQLQuery As String
        Dim MyCount As Integer

        MySQLQuery = "SELECT COUNT(*) AS Nbr FROM Cashier"
        MySQLQuery = MySQLQuery & " WHERE Profile_CompanyCode " & profile_CompanyCode.VBtoSQLEgal
        MySQLQuery = MySQLQuery & " AND Profile_Code" & profile_Code.VBtoSQLEgal

        MyBool = MDB.ExecuteQueryWithResult(MySQLQuery, MyResult, MyCount)

        If MyBool Then
            ' A COUNT query yields one row. If MyCount is not 1, the check is skipped and the
            ' query's own success is returned.
            If MyCount = 1 Then
                MyCount = CInt(MyResult.rdoColumns("Nbr").Value)
                If MyCount <> 0 Then
                    GDI.Error.Init(MMessage, 4, Error_Renamed.EError_DeleteUsedProfile, GBasic.GDeclaration.EErrorLevel.ELError, "GMCashier", "ValidateDeleteProfile", profile_CompanyCode.Value & " " & profile_Code.Value, "", 0, "")
                    MyBool = False
                End If
            End If
        End If

        If Not MyResult Is Nothing Then
            MyResult.Close()
        End If

        ValidateDeleteProfile = MyBool
    End Function

    ''' <summary>
    ''' Lists a company's cashiers, ordered by Code, that have a non-empty Mail and whose alert flag
    ''' for the given module equals AlertType or 3. Profiles are not loaded. An empty list, never
    ''' Nothing, is returned when nothing matches or the query fails.
    ''' </summary>
    Public Function GetCashiersPerMailAlert(ByVal CompanyCode As GBasic.GBString, ByVal moduleType As String, ByVal AlertType As GCashier.EMailAdvertType) As Generic.List(Of GCashier)
        Dim MyBool As Boolean
        Dim MyResult As GBasic.GMDBResultSet = Nothing
        Dim MySQLQuery As String
        Dim Cashier As GData.GCashier
        Dim Cashiers As New List(Of GCashier)()

        MySQLQuery = "SELECT AmountMonitoring, Calendar_Code, Calendar_CompanyCode, Calendar_Type,"
        MySQLQuery = MySQLQuery & " Code, Comment, CompanyCode, EndDate, ExternalRef, FaxNumber, InsertDate, Job,"
        MySQLQuery = MySQLQuery & " Mail, Name, Password, PortableNumber, Profile_Code, Profile_CompanyCode,"
        MySQLQuery = MySQLQuery & " StartCash, StartDate, Surname, TelephonNumber,"
        MySQLQuery = MySQLQuery & " UpdateDate, Valid, MailAdvertExport, MailAdvertDTA, MailAdvertCompta, MailAdvertRide"
        MySQLQuery = MySQLQuery & " FROM Cashier "
        MySQLQuery = MySQLQuery & " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal
        MySQLQuery = MySQLQuery & " AND Mail IS NOT NULL"
        MySQLQuery = MySQLQuery & " AND Mail <> ''"
        ' Each module selects its own flag column. For example, "DTA" with an AlertType of value 1
        ' adds " AND (MailAdvertDTA=1 OR MailAdvertDTA=3)". A moduleType matching none of the four
        ' cases adds no flag filter, so every cashier of the company with a mail address is
        ' returned.
        Select Case moduleType
            Case "EXPORT"
                MySQLQuery = MySQLQuery & " AND (MailAdvertExport=" & AlertType
                MySQLQuery = MySQLQuery & " OR MailAdvertExport=" & 3 & ")" '-- les deux = Journal + detail
            Case "DTA"
                MySQLQuery = MySQLQuery & " AND (MailAdvertDTA=" & AlertType
                MySQLQuery = MySQLQuery & " OR MailAdvertDTA=" & 3 & ")" '-- les deux = Journal + detail
            Case "COMPTA"
                MySQLQuery = MySQLQuery & " AND (MailAdvertCompta=" & AlertType
                MySQLQuery = MySQLQuery & " OR MailAdvertCompta=" & 3 & ")" '-- les deux = Journal + detail
            Case "RIDE"
                MySQLQuery = MySQLQuery & " AND (MailAdvertRide=" & AlertType
                MySQLQuery = MySQLQuery & " OR MailAdvertRide=" & 3 & ")" '-- les deux = Journal + detail
        End Select
        MySQLQuery = MySQLQuery & " ORDER BY Code"

        MyBool = MDB.ExecuteQueryWithResultNoNbr(MySQLQuery, MyResult)

        If MyBool Then
            ' Each row gets its own GCashier, filled by InitCashier and then added, so the list
            ' holds distinct objects in query order.
            While Not MyResult.EOF
                Cashier = New GCashier
                InitCashier(MyResult, Cashier)
                Cashiers.Add(Cashier)
                MyResult.MoveNext()
            End While

            If Not MyResult Is Nothing Then
                MyResult.Close()
            End If
        End If

        GetCashiersPerMailAlert = Cashiers
    End Function
End Class
