' Reads and writes planning calendars, their period types and their dated periods by building SQL
' text and running it through GGlobal.MDB, with result rows copied into objects by InitCalendar,
' InitPeriodType and InitPeriod. Each period row names its period type, and each period type names
' its calendar, by CompanyCode, calendar type and code, so the delete methods remove periods
' before period types and period types before calendars. Every write method takes GCommit: True
' opens and ends its own transaction around all its statements, while False leaves that to a
' caller that already holds one. Two fields keep result sets open between calls, so
' FindFirstPeriodType must come before FindNextPeriodType and FindFirstPeriod before
' FindNextPeriod. Write methods and the exact-match finds report failure as False and fill
' GGlobal.GDI.Error with the class, the method and the key values.
Option Strict Off
Option Explicit On
Friend Class GMPlanning
	
    Private Const MyDomain As GDeclaration.EGDDomain = GDeclaration.EGDDomain.EGDDGMPlanning
	''' <summary>
	''' Open cursor shared by FindFirstPeriodType and FindNextPeriodType; FindPeriodTypeList and
	''' FindBestPeriodType also close and replace it, so calling either of them in the middle of a
	''' FindNextPeriodType loop switches that loop onto a different query.
	''' </summary>
	Private MyPeriodTypeResult As GBasic.GMDBResultSet
	''' <summary>
	''' Open cursor shared by FindFirstPeriod and FindNextPeriod; FindFirstPeriod closes the
	''' previous one before opening a new one.
	''' </summary>
	Private MyPeriodResult As GBasic.GMDBResultSet
	''' <summary>
	''' Values passed as the third argument of Error.Init by the finds that fail on a row count, one
	''' member per failing method.
	''' </summary>
	Private Enum Error_Renamed
		EFindCalendar = 0
		EFindPeriodType = 1
		EFindPeriod = 2
		EFindFirstPeriodType = 3
		EFindFirstPeriod = 4
	End Enum
	

	''' <summary>
	''' Inserts one Calendar row, and for Activity and Sale calendars also a PeriodType row whose
	''' Code and Label are both GDI.ReservedPeriodType. The period type insert runs only after the
	''' calendar insert has succeeded, and with GCommit both share one transaction. Returns False on
	''' the first failing step and records the company, code and type as error info.
	''' </summary>
	Public Function AddNewCalendar(ByVal Calendar As GCalendar, ByVal GCommit As Boolean) As Boolean
		Dim LastUpdate As New GBasic.GBDate
		Dim MyBool As Boolean
		Dim MyQuery As String
		
		MyBool = True
		' A single timestamp feeds both InsertDate and UpdateDate, so a new row starts with the
		' two columns equal.
		LastUpdate.Value = Now
		
		MyQuery = " Insert Into Calendar (CompanyCode,Code,Label,Type,PeriodType_Code,InsertDate,UpdateDate,ExternalRef)"
		MyQuery = MyQuery & " values (" & Calendar.CompanyCode.VBtoSQL 
		MyQuery = MyQuery & "," & Calendar.Code.VBtoSQL 
		MyQuery = MyQuery & "," & Calendar.Label.VBtoSQL 
		' The calendar type is written as its numeric enum value with no quoting, and every lookup
		' elsewhere in this class compares against that same number.
		MyQuery = MyQuery & "," & CStr(Calendar.CType)
		MyQuery = MyQuery & "," & Calendar.PeriodType_Code.VBtoSQL 
		MyQuery = MyQuery & "," & LastUpdate.DateTimeVBtoSQL(GGlobal.MDB.BaseType)
		MyQuery = MyQuery & "," & LastUpdate.DateTimeVBtoSQL(GGlobal.MDB.BaseType)
		MyQuery = MyQuery & "," & Calendar.ExternalRef.VBtoSQL 
		
		MyQuery = MyQuery & ")"

        ' With GCommit False MyBool stays True, so the insert runs inside whatever transaction the
        ' caller already has open.
        If GCommit Then MyBool = GGlobal.MDB.BeginTransaction()
		
        If MyBool Then MyBool = GGlobal.MDB.ExecuteQuery(MyQuery)
        ' Calendar types other than Activity and Sale get no period type here and must get theirs
        ' through AddNewPeriodType or CopyPeriods.
        If MyBool And (Calendar.CType = GDeclaration.ECalendarType.ECATActivity Or Calendar.CType = GDeclaration.ECalendarType.ECATSale) Then
            MyQuery = " Insert Into PeriodType (CompanyCode,Calendar_Code,Calendar_Type,Code,Label)"
            MyQuery = MyQuery & " values (" & Calendar.CompanyCode.VBtoSQL
            MyQuery = MyQuery & "," & Calendar.Code.VBtoSQL
            MyQuery = MyQuery & "," & CStr(Calendar.CType)
            MyQuery = MyQuery & "," & GGlobal.GDI.ReservedPeriodType.VBtoSQL
            MyQuery = MyQuery & "," & GGlobal.GDI.ReservedPeriodType.VBtoSQL

            MyQuery = MyQuery & ")"

            MyBool = GGlobal.MDB.ExecuteQuery(MyQuery)
        End If

		
        ' EndTransaction receives the combined success flag of both inserts, so they are closed
        ' together as one outcome.
        If GCommit Then GGlobal.MDB.EndTransaction(MyBool)
        If Not MyBool Then
            GGlobal.GDI.Error.Class = "GMPlanning"
            GGlobal.GDI.Error.Method = "AddNewCalendar"
            GGlobal.GDI.Error.Info = Calendar.CompanyCode.Value & " " & Calendar.Code.Value & " " & CStr(Calendar.CType)
        End If
		
        AddNewCalendar = MyBool
		
	End Function
	
    ''' <summary>
    ''' Rewrites Label, PeriodType_Code, ExternalRef and UpdateDate of one calendar. CompanyCode,
    ''' Type and Code only locate the row and cannot be changed through this method, and InsertDate
    ''' is left as it was.
    ''' </summary>
    Public Function UpdateCalendar(ByVal Calendar As GCalendar, ByVal GCommit As Boolean) As Boolean
		
		Dim MyBool As Boolean
		Dim MyQuery As String
		Dim LastUpdate As New GBasic.GBDate
		
		MyBool = True
		LastUpdate.Value = Now
		
		MyQuery = " UPDATE Calendar SET"
		MyQuery = MyQuery & " Label = " & Calendar.Label.VBtoSQL 
		MyQuery = MyQuery & ", PeriodType_Code = " & Calendar.PeriodType_Code.VBtoSQL 
		MyQuery = MyQuery & ", UpdateDate = " & LastUpdate.DateTimeVBtoSQL(GGlobal.MDB.BaseType) 
		MyQuery = MyQuery & ",ExternalRef=" & Calendar.ExternalRef.VBtoSQL 
		
		' No operator is written after the column name, so VBtoSQLEgal supplies both the
		' comparison and the quoted value; the same pattern is used in every WHERE clause of this
		' class.
		MyQuery = MyQuery & " WHERE CompanyCode" & Calendar.CompanyCode.VBtoSQLEgal 
		MyQuery = MyQuery & " AND Type=" & CStr(Calendar.CType)
		MyQuery = MyQuery & " AND Code" & Calendar.Code.VBtoSQLEgal 

		
        If GCommit Then MyBool = GGlobal.MDB.BeginTransaction()
        If MyBool Then MyBool = GGlobal.MDB.ExecuteQuery(MyQuery)
		
        If GCommit Then GGlobal.MDB.EndTransaction(MyBool)
        If Not MyBool Then
            GGlobal.GDI.Error.Class = "GMPlanning"
            GGlobal.GDI.Error.Method = "UpdateCalendar"
            GGlobal.GDI.Error.Info = Calendar.CompanyCode.Value & " " & Calendar.Code.Value & " " & CStr(Calendar.CType)
        End If
		
        UpdateCalendar = MyBool
		
	End Function
	
    ''' <summary>
    ''' Deletes a calendar in three steps: its periods, then its period types, then the calendar
    ''' row. The child-first order keeps periods and period types from being left behind with no
    ''' owning calendar. Each step runs only if the one before succeeded; without GCommit, steps
    ''' already done stay done unless the caller's transaction undoes them.
    ''' </summary>
    Public Function DeleteCalendar(ByVal Calendar As GCalendar, ByVal GCommit As Boolean) As Boolean
		
		Dim MyBool As Boolean
		Dim MyQuery As String
		
		MyBool = True
		
        If GCommit Then MyBool = GGlobal.MDB.BeginTransaction()
		
        If MyBool Then
            'Delete All Periods
            MyQuery = " DELETE FROM Period "

            MyQuery = MyQuery & " WHERE CompanyCode" & Calendar.CompanyCode.VBtoSQLEgal 
            MyQuery = MyQuery & " AND Calendar_Type=" & CStr(Calendar.CType)
            MyQuery = MyQuery & " AND Calendar_Code" & Calendar.Code.VBtoSQLEgal 

            MyBool = GGlobal.MDB.ExecuteQuery(MyQuery)
        End If
        If MyBool Then
            'Delete All PeriodType
            MyQuery = " DELETE FROM PeriodType "

            MyQuery = MyQuery & " WHERE CompanyCode" & Calendar.CompanyCode.VBtoSQLEgal 
            MyQuery = MyQuery & " AND Calendar_Type=" & CStr(Calendar.CType)
            MyQuery = MyQuery & " AND Calendar_Code" & Calendar.Code.VBtoSQLEgal 

            MyBool = GGlobal.MDB.ExecuteQuery(MyQuery)
        End If
        If MyBool Then
            'Delete Calendar
            MyQuery = " DELETE FROM Calendar "

            MyQuery = MyQuery & " WHERE CompanyCode" & Calendar.CompanyCode.VBtoSQLEgal 
            MyQuery = MyQuery & " AND Type=" & CStr(Calendar.CType)
            MyQuery = MyQuery & " AND Code" & Calendar.Code.VBtoSQLEgal 

            MyBool = GGlobal.MDB.ExecuteQuery(MyQuery)
        End If
		
        If GCommit Then GGlobal.MDB.EndTransaction(MyBool)
        If Not MyBool Then
            GGlobal.GDI.Error.Class = "GMPlanning"
            GGlobal.GDI.Error.Method = "DeleteCalendar"
            GGlobal.GDI.Error.Info = Calendar.CompanyCode.Value & " " & Calendar.Code.Value & " " & CStr(Calendar.CType)
        End If
		
        DeleteCalendar = MyBool
		
	End Function
	
    ''' <summary>
    ''' Same first two steps as DeleteCalendar, periods and then period types, but the Calendar row
    ''' itself is kept, so the calendar can be filled again afterwards, for example by CopyPeriods.
    ''' </summary>
    Public Function DeleteAllPeriodTypes(ByVal Calendar As GCalendar, ByVal GCommit As Boolean) As Boolean

        Dim MyBool As Boolean
		Dim MyQuery As String
		
		MyBool = True
		
        If GCommit Then MyBool = GGlobal.MDB.BeginTransaction()
		
        If MyBool Then
            'Delete All Periods
            MyQuery = " DELETE FROM Period "

            MyQuery = MyQuery & " WHERE CompanyCode" & Calendar.CompanyCode.VBtoSQLEgal 
            MyQuery = MyQuery & " AND Calendar_Type=" & CStr(Calendar.CType)
            MyQuery = MyQuery & " AND Calendar_Code" & Calendar.Code.VBtoSQLEgal 

            MyBool = GGlobal.MDB.ExecuteQuery(MyQuery)
        End If
        If MyBool Then
            'Delete All PeriodType
            MyQuery = " DELETE FROM PeriodType "

            MyQuery = MyQuery & " WHERE CompanyCode" & Calendar.CompanyCode.VBtoSQLEgal 
            MyQuery = MyQuery & " AND Calendar_Type=" & CStr(Calendar.CType)
            MyQuery = MyQuery & " AND Calendar_Code" & Calendar.Code.VBtoSQLEgal 

            MyBool = GGlobal.MDB.ExecuteQuery(MyQuery)
        End If
		
        If GCommit Then GGlobal.MDB.EndTransaction(MyBool)
        If Not MyBool Then
            GGlobal.GDI.Error.Class = "GMPlanning"
            GGlobal.GDI.Error.Method = "DeleteAllPeriodTypes"
            GGlobal.GDI.Error.Info = Calendar.CompanyCode.Value & " " & Calendar.Code.Value & " " & CStr(Calendar.CType)
        End If
		
        DeleteAllPeriodTypes = MyBool
		
	End Function
	
	''' <summary>
	''' Returns every calendar of the given type across all companies, keyed for lookup. Nothing
	''' means the query failed, while an empty collection means it ran and matched no rows. The loop
	''' is driven by EOF, so the row count returned in MyNbTradAg is not used.
	''' </summary>
	Public Function FindAllCalendar(ByVal CalType As GDeclaration.ECalendarType) As GBasic.GGenericCollection(Of GCalendar)
		
		Dim MyCalendar As GCalendar
		Dim MyResult As GBasic.GMDBResultSet
		Dim MyBool As Boolean
		Dim MyQuery As String
		Dim MyNbTradAg As Integer
		
		MyResult = Nothing
		FindAllCalendar = Nothing
		MyBool = True
		
		MyQuery = " SELECT CompanyCode,Code,Label,Type,PeriodType_Code,InsertDate,UpdateDate,ExternalRef"
		
		MyQuery = MyQuery & " FROM Calendar "
		
		MyQuery = MyQuery & " WHERE Type=" & CStr(CalType)
		
		MyBool = GGlobal.MDB.ExecuteQueryWithResult(MyQuery, MyResult, MyNbTradAg)
		If MyBool Then
            FindAllCalendar = New GBasic.GGenericCollection(Of GCalendar)
			
			Do While Not MyResult.EOF 
				MyCalendar = New GCalendar
				
				InitCalendar(MyResult, MyCalendar)
                ' The collection key is the calendar's CompanyCode and Code, as all companies are
                ' listed.
                FindAllCalendar.Add(MyCalendar, GBasic.GGBasic.FormatId(MyCalendar.CompanyCode, MyCalendar.Code))
				MyResult.MoveNext()
			Loop 
		End If
		
		' MyResult may still be Nothing when the query failed, hence the check before closing.
		If Not MyResult Is Nothing Then MyResult.Close()
		
	End Function
	
    ''' <summary>
    ''' Loads the single calendar with this company, code and type into the caller's object. Zero or
    ''' several matches both count as failure: Error.Init is called with EFindCalendar and the
    ''' object is left unchanged. InitCalendar writes into the object's members, so the caller must
    ''' pass an existing GCalendar, not Nothing.
    ''' </summary>
    Public Function FindCalendar(ByVal CompanyCode As GBasic.GBString, ByVal Code As GBasic.GBString, ByVal CType_Renamed As GDeclaration.ECalendarType, ByRef Calendar As GCalendar) As Boolean
		Dim MyResult As GBasic.GMDBResultSet
		Dim MyBool As Boolean
		Dim MyNbTradAg As Integer
		Dim MyQuery As String
		
		MyResult = Nothing
		MyBool = True
		
		MyQuery = " SELECT CompanyCode,Code,Label,Type,PeriodType_Code,InsertDate,UpdateDate,ExternalRef"
		
		MyQuery = MyQuery & " FROM Calendar "
		
		MyQuery = MyQuery & " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal 
		MyQuery = MyQuery & " AND Type=" & CStr(CType_Renamed)
		MyQuery = MyQuery & " AND Code" & Code.VBtoSQLEgal 
		
		MyBool = GGlobal.MDB.ExecuteQueryWithResult(MyQuery, MyResult, MyNbTradAg)
		If MyBool Then
            If MyNbTradAg <> 1 Then
                GGlobal.GDI.Error.Init(GGlobal.MMessage, 9, Error_Renamed.EFindCalendar, GBasic.GDeclaration.EErrorLevel.ELError, "GMPlanning", "FindCalendar", CompanyCode.Value & " " & Code.Value & " " & CStr(CType_Renamed))
                MyBool = False
            Else
                InitCalendar(MyResult, Calendar)
            End If
        End If

        If Not MyResult Is Nothing Then MyResult.Close()

        FindCalendar = MyBool
	End Function
	
    ''' <summary>
    ''' Returns all calendars whose ExternalRef matches, across companies and types, so several rows
    ''' can come back. They are added without a key, unlike FindAllCalendar. Nothing means the query
    ''' failed.
    ''' </summary>
    Public Function FindCalendarByExternalRef(ByVal ExternalRef As GBasic.GBString) As GBasic.GGenericCollection(Of GCalendar)
        Dim MyResult As GBasic.GMDBResultSet
        Dim MyBool As Boolean
        Dim MyNbTradAg As Integer
        Dim MyQuery As String

        MyResult = Nothing
        FindCalendarByExternalRef = Nothing
        MyBool = True

        MyQuery = " SELECT CompanyCode,Code,Label,Type,PeriodType_Code,InsertDate,UpdateDate,ExternalRef"

        MyQuery = MyQuery & " FROM Calendar "

        MyQuery = MyQuery & " WHERE ExternalRef" & ExternalRef.VBtoSQLEgal()

        MyBool = GGlobal.MDB.ExecuteQueryWithResult(MyQuery, MyResult, MyNbTradAg)
        If MyBool Then
            FindCalendarByExternalRef = New GBasic.GGenericCollection(Of GCalendar)

            Do While Not MyResult.EOF
                Dim MyCalendar As GCalendar = New GCalendar

                InitCalendar(MyResult, MyCalendar)

                FindCalendarByExternalRef.Add(MyCalendar)
                MyResult.MoveNext()
            Loop
        End If

        If Not MyResult Is Nothing Then MyResult.Close()
    End Function

	''' <summary>
	''' Copies the current row of an open result into the calendar without moving the cursor; the
	''' caller advances it. The Type column goes through CInt and is assigned to the enum property,
	''' which Option Strict Off allows.
	''' </summary>
	Private Sub InitCalendar(ByVal Myresult As GBasic.GMDBResultSet, ByRef Calendar As GCalendar)
        Calendar.CompanyCode.SQLToVB(Myresult.rdoColumns("CompanyCode").Value())
        Calendar.Code.SQLToVB(Myresult.rdoColumns("Code").Value())
        Calendar.Label.SQLToVB(Myresult.rdoColumns("Label").Value())
        Calendar.PeriodType_Code.SQLToVB(Myresult.rdoColumns("PeriodType_Code").Value())
        Calendar.CType = CInt(Myresult.rdoColumns("Type").Value)
        Calendar.InsertDate.SQLToVB(Myresult.rdoColumns("InsertDate").Value())
        Calendar.UpdateDate.SQLToVB(Myresult.rdoColumns("UpdateDate").Value())
        Calendar.ExternalRef.SQLToVB(Myresult.rdoColumns("ExternalRef").Value())
	End Sub

    ''' <summary>
    ''' Copies the content of CopyCalendar, the source, into Calendar, the target. For Price,
    ''' DayCode and Show calendars the source period types are first inserted again under the
    ''' target's company, code and type. For any other type, including Activity and Sale, which
    ''' AddNewCalendar already gives a reserved period type, only periods are copied. Each source
    ''' period is rebuilt as a new GPeriod that keeps its PeriodType_Code and dates; the source
    ''' InternalRef is read but never assigned.
    ''' </summary>
    Public Function CopyPeriods(ByVal Calendar As GCalendar, ByVal CopyCalendar As GCalendar, ByVal GCommit As Boolean) As Boolean

        Dim MyPeriod As GPeriod
        Dim MyResult As GBasic.GMDBResultSet = Nothing
        Dim MyBool As Boolean = True
        Dim MyQuery As String
        Dim i As Short
        Dim MyNbPeriodType As Integer

        If GCommit Then MyBool = GGlobal.MDB.BeginTransaction()

        ' The type test uses the target calendar, while the queries below read from the source
        ' calendar.
        If Calendar.CType = GDeclaration.ECalendarType.ECATPrice _
        Or Calendar.CType = GDeclaration.ECalendarType.ECATDayCode _
        Or Calendar.CType = GDeclaration.ECalendarType.ECATShow Then

            MyQuery = " SELECT CompanyCode,Calendar_Code,Calendar_Type,Code,Label"
            MyQuery = MyQuery & " FROM PeriodType "

            MyQuery = MyQuery & " WHERE CompanyCode" & CopyCalendar.CompanyCode.VBtoSQLEgal
            MyQuery = MyQuery & " AND Calendar_Type=" & CStr(CopyCalendar.CType)
            MyQuery = MyQuery & " AND Calendar_Code" & CopyCalendar.Code.VBtoSQLEgal

            If MyBool Then MyBool = GGlobal.MDB.ExecuteQueryWithResult(MyQuery, MyResult, MyNbPeriodType)

            If MyBool Then
                ' The loop runs once per reported row and moves the cursor after each insert; i is
                ' a Short, so a count above 32767 raises an overflow.
                For i = 0 To MyNbPeriodType - 1
                    ' These values are pasted between quotes instead of going through VBtoSQL, so
                    ' they are trimmed and each single quote is doubled; a label such as Spring's
                    ' becomes 'Spring''s' in the statement.
                    Dim pcode As String = Trim(CStr(MyResult.rdoColumns("Code").Value)).Replace("'", "''")
                    Dim plabel As String = Trim(CStr(MyResult.rdoColumns("Label").Value)).Replace("'", "''")
                    MyQuery = " Insert Into PeriodType (CompanyCode,Calendar_Code,Calendar_Type,Code,Label)"
                    MyQuery = MyQuery & " values (" & Calendar.CompanyCode.VBtoSQL
                    MyQuery = MyQuery & "," & Calendar.Code.VBtoSQL
                    MyQuery = MyQuery & "," & CStr(Calendar.CType)
                    MyQuery = MyQuery & ",'" & pcode & "'"
                    MyQuery = MyQuery & ",'" & plabel & "'"

                    MyQuery = MyQuery & ")"

                    MyBool = GGlobal.MDB.ExecuteQuery(MyQuery)

                    ' The first failing insert ends the loop, and MyBool then skips the period
                    ' copy below.
                    If Not MyBool Then
                        Exit For
                    End If
                    MyResult.MoveNext()
                Next i
                ' The result set is closed only on success; after a failure it stays open until
                ' the final close at the end of the method.
                If MyBool Then MyResult.Close()
            End If
        End If

        If MyBool Then
            MyQuery = " SELECT CompanyCode,InternalRef,Startdate,EndDate,Calendar_Code,"
            MyQuery = MyQuery & "Calendar_Type,PeriodType_Code"
            MyQuery = MyQuery & " FROM Period "

            MyQuery = MyQuery & " WHERE CompanyCode" & CopyCalendar.CompanyCode.VBtoSQLEgal
            MyQuery = MyQuery & " AND Calendar_Type=" & CStr(CopyCalendar.CType)
            MyQuery = MyQuery & " AND Calendar_Code" & CopyCalendar.Code.VBtoSQLEgal

            ' MyResult and MyNbPeriodType are reused for the period query, now counting period
            ' rows instead of period types.
            If MyBool Then MyBool = GGlobal.MDB.ExecuteQueryWithResult(MyQuery, MyResult, MyNbPeriodType)

            If MyBool Then
                For i = 0 To MyNbPeriodType - 1
                    MyPeriod = New GPeriod
                    ' Company, calendar code and type come from the target, while the period type
                    ' and dates come from the source row; this moves the period into the target
                    ' calendar.
                    MyPeriod.Calendar_Code.Value = Calendar.Code.Value
                    MyPeriod.CompanyCode.Value = Calendar.CompanyCode.Value
                    MyPeriod.Calendar_Type = Calendar.CType
                    MyPeriod.PeriodType_Code.SQLToVB(MyResult.rdoColumns("PeriodType_Code").Value())
                    MyPeriod.StartDate.SQLToVB(MyResult.rdoColumns("StartDate").Value())
                    MyPeriod.EndDate.SQLToVB(MyResult.rdoColumns("EndDate").Value())

                    ' Each copy is saved through the period's own AddNew with False, and the first
                    ' failure stops the loop with MyBool False for the final transaction call.
                    MyBool = MyPeriod.AddNew(False)
                    MyPeriod = Nothing
                    If Not MyBool Then
                        Exit For
                    End If
                    MyResult.MoveNext()
                Next i
            End If
        End If

        If GCommit Then GGlobal.MDB.EndTransaction(MyBool)
        If Not MyBool Then
            GGlobal.GDI.Error.Class = "GMPlanning"
            GGlobal.GDI.Error.Method = "CopyPeriods"
            GGlobal.GDI.Error.Info = Calendar.CompanyCode.Value & " " & Calendar.Code.Value & " " & CStr(Calendar.CType)
        End If

        If Not MyResult Is Nothing Then MyResult.Close()

        CopyPeriods = MyBool
    End Function
	
    ''' <summary>
    ''' Inserts one period type under the calendar named by its CompanyCode, Calendar_Code and
    ''' Calendar_Type, including its ExternalRef. Only the period type code is recorded as error
    ''' info on failure.
    ''' </summary>
    Public Function AddNewPeriodType(ByVal PeriodType As GPeriodType, ByVal GCommit As Boolean) As Boolean

        Dim MyBool As Boolean
		Dim MyQuery As String
		
		MyBool = True
		
		MyQuery = " Insert Into PeriodType (CompanyCode,Calendar_Code,Calendar_Type,Code,Label,ExternalRef)"
		MyQuery = MyQuery & " values (" & PeriodType.CompanyCode.VBtoSQL 
		MyQuery = MyQuery & "," & PeriodType.Calendar_Code.VBtoSQL 
		MyQuery = MyQuery & "," & CStr(PeriodType.Calendar_Type)
		MyQuery = MyQuery & "," & PeriodType.Code.VBtoSQL 
		MyQuery = MyQuery & "," & PeriodType.Label.VBtoSQL 
		MyQuery = MyQuery & "," & PeriodType.ExternalRef.VBtoSQL 
		
		MyQuery = MyQuery & ")"

        If GCommit Then MyBool = GGlobal.MDB.BeginTransaction()
        If MyBool Then MyBool = GGlobal.MDB.ExecuteQuery(MyQuery)

        If GCommit Then GGlobal.MDB.EndTransaction(MyBool)
        If Not MyBool Then
            GGlobal.GDI.Error.Class = "GMPlanning"
            GGlobal.GDI.Error.Method = "AddNewPeriodType"
            GGlobal.GDI.Error.Info = PeriodType.Code.Value
        End If

        AddNewPeriodType = MyBool
		
    End Function
	
    ''' <summary>
    ''' Changes only Label and ExternalRef; CompanyCode, Calendar_Type, Calendar_Code and Code
    ''' together locate the row and cannot be changed here.
    ''' </summary>
    Public Function UpdatePeriodType(ByVal PeriodType As GPeriodType, ByVal GCommit As Boolean) As Boolean

        Dim MyBool As Boolean = True
		Dim MyQuery As String
		
		MyQuery = " UPDATE PeriodType SET "
		MyQuery = MyQuery & " Label = " & PeriodType.Label.VBtoSQL 
		MyQuery = MyQuery & ",ExternalRef= " & PeriodType.ExternalRef.VBtoSQL
		MyQuery = MyQuery & " WHERE CompanyCode" & PeriodType.CompanyCode.VBtoSQLEgal 
		MyQuery = MyQuery & " AND Calendar_Type=" & CStr(PeriodType.Calendar_Type)
		MyQuery = MyQuery & " AND Calendar_Code" & PeriodType.Calendar_Code.VBtoSQLEgal 
		MyQuery = MyQuery & " AND Code" & PeriodType.Code.VBtoSQLEgal 
		
        If GCommit Then MyBool = GGlobal.MDB.BeginTransaction()
        If MyBool Then MyBool = GGlobal.MDB.ExecuteQuery(MyQuery)

        If GCommit Then GGlobal.MDB.EndTransaction(MyBool)
        If Not MyBool Then
            GGlobal.GDI.Error.Class = "GMPlanning"
            GGlobal.GDI.Error.Method = "UpdatePeriodType"
            GGlobal.GDI.Error.Info = PeriodType.CompanyCode.Value & "" & PeriodType.Calendar_Code.Value & " " & CStr(PeriodType.Calendar_Type) & " " & PeriodType.Code.Value
        End If

        UpdatePeriodType = MyBool
		
	End Function
	
    ''' <summary>
    ''' Removes the periods that use this period type, then the period type row itself. The second
    ''' delete runs only if the first succeeded, so no period is left pointing at a deleted type.
    ''' </summary>
    Public Function DeletePeriodType(ByVal PeriodType As GPeriodType, ByVal GCommit As Boolean) As Boolean
		Dim MyBool As Boolean
		Dim MyQuery As String
		
		MyBool = True
		
        If GCommit Then MyBool = GGlobal.MDB.BeginTransaction()
		
        If MyBool Then
            MyQuery = " DELETE FROM Period "

            MyQuery = MyQuery & " WHERE CompanyCode" & PeriodType.CompanyCode.VBtoSQLEgal 
            MyQuery = MyQuery & " AND Calendar_Type=" & CStr(PeriodType.Calendar_Type)
            MyQuery = MyQuery & " AND Calendar_Code" & PeriodType.Calendar_Code.VBtoSQLEgal 
            MyQuery = MyQuery & " AND PeriodType_Code" & PeriodType.Code.VBtoSQLEgal 
            MyBool = GGlobal.MDB.ExecuteQuery(MyQuery)
        End If

        If MyBool Then
            MyQuery = " DELETE FROM PeriodType "

            MyQuery = MyQuery & " WHERE CompanyCode" & PeriodType.CompanyCode.VBtoSQLEgal 
            MyQuery = MyQuery & " AND Calendar_Type=" & CStr(PeriodType.Calendar_Type)
            MyQuery = MyQuery & " AND Calendar_Code" & PeriodType.Calendar_Code.VBtoSQLEgal 
            MyQuery = MyQuery & " AND Code" & PeriodType.Code.VBtoSQLEgal 

            MyBool = GGlobal.MDB.ExecuteQuery(MyQuery)
        End If
		
        If GCommit Then GGlobal.MDB.EndTransaction(MyBool)
        If Not MyBool Then
            GGlobal.GDI.Error.Class = "GMPlanning"
            GGlobal.GDI.Error.Method = "DeletePeriodType"
            GGlobal.GDI.Error.Info = PeriodType.CompanyCode.Value & "" & PeriodType.Calendar_Code.Value & " " & CStr(PeriodType.Calendar_Type) & " " & PeriodType.Code.Value
        End If

        DeletePeriodType = MyBool
		
	End Function
	
    ''' <summary>
    ''' Same period delete as the first step of DeletePeriodType, but the period type row is kept so
    ''' new periods can be added under it.
    ''' </summary>
    Public Function DeleteAllPeriod(ByVal PeriodType As GPeriodType, ByVal GCommit As Boolean) As Boolean
        Dim MyBool As Boolean
        Dim MyQuery As String

        MyBool = True

        If GCommit Then MyBool = GGlobal.MDB.BeginTransaction()

        If MyBool Then
            MyQuery = " DELETE FROM Period "

            MyQuery = MyQuery & " WHERE CompanyCode" & PeriodType.CompanyCode.VBtoSQLEgal
            MyQuery = MyQuery & " AND Calendar_Type=" & CStr(PeriodType.Calendar_Type)
            MyQuery = MyQuery & " AND Calendar_Code" & PeriodType.Calendar_Code.VBtoSQLEgal
            MyQuery = MyQuery & " AND PeriodType_Code" & PeriodType.Code.VBtoSQLEgal
            MyBool = GGlobal.MDB.ExecuteQuery(MyQuery)
        End If

        If GCommit Then GGlobal.MDB.EndTransaction(MyBool)
        If Not MyBool Then
            GGlobal.GDI.Error.Class = "GMPlanning"
            GGlobal.GDI.Error.Method = "DeleteAllPeriod"
            GGlobal.GDI.Error.Info = PeriodType.CompanyCode.Value & " " & PeriodType.Calendar_Code.Value & " " & CStr(PeriodType.Calendar_Type) & " " & PeriodType.Code.Value
        End If

        DeleteAllPeriod = MyBool
    End Function
	
    ''' <summary>
    ''' Loads the single period type identified by company, calendar type, calendar code and code.
    ''' Any row count other than one reports EFindPeriodType and leaves the caller's object
    ''' unchanged.
    ''' </summary>
    Public Function FindPeriodType(ByVal CompanyCode As GBasic.GBString, ByVal Calendar_Code As GBasic.GBString, ByVal Calendar_Type As GDeclaration.ECalendarType, ByVal Code As GBasic.GBString, ByRef PeriodType As GPeriodType) As Boolean
		Dim MyResult As GBasic.GMDBResultSet
		Dim MyBool As Boolean
		Dim MyNbTradAg As Integer
		Dim MyQuery As String
		
		MyResult = Nothing
		MyBool = True
		
		MyQuery = " SELECT CompanyCode,Calendar_Code,Calendar_Type,Code,Label,ExternalRef"
		
		MyQuery = MyQuery & " FROM PeriodType "
		
		MyQuery = MyQuery & " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal 
		MyQuery = MyQuery & " AND Calendar_Type=" & CStr(Calendar_Type)
		MyQuery = MyQuery & " AND Calendar_Code" & Calendar_Code.VBtoSQLEgal 
		MyQuery = MyQuery & " AND Code" & Code.VBtoSQLEgal 
		
		MyBool = GGlobal.MDB.ExecuteQueryWithResult(MyQuery, MyResult, MyNbTradAg)
		If MyBool Then
            If MyNbTradAg <> 1 Then
                GGlobal.GDI.Error.Init(GGlobal.MMessage, 9, Error_Renamed.EFindPeriodType, GBasic.GDeclaration.EErrorLevel.ELError, "GMPlanning", "FindPeriodType", CompanyCode.Value & " " & Calendar_Code.Value & CStr(Calendar_Type) & " " & Code.Value)
                MyBool = False
            Else
                InitPeriodType(MyResult, PeriodType)
            End If
		End If
		
		If Not MyResult Is Nothing Then MyResult.Close()
		
        FindPeriodType = MyBool
		
    End Function

    ''' <summary>
    ''' Returns every period type whose ExternalRef matches, in any calendar, as an unkeyed
    ''' collection; Nothing means the query failed, while an empty collection means no match.
    ''' </summary>
    Public Function FindPeriodTypeByExternalRef(ByVal ExternalRef As GBasic.GBString) As GBasic.GGenericCollection(Of GPeriodType)
        Dim MyResult As GBasic.GMDBResultSet = Nothing
        Dim MyCount As Integer
        Dim MyBool As Boolean = True
        Dim MyQuery As String
        Dim MyPeriodTypes As GBasic.GGenericCollection(Of GPeriodType) = Nothing

        MyQuery = " SELECT CompanyCode,Calendar_Code,Calendar_Type,Code,Label,ExternalRef"

        MyQuery = MyQuery & " FROM PeriodType "

        MyQuery = MyQuery & " WHERE ExternalRef" & ExternalRef.VBtoSQLEgal

        MyBool = GGlobal.MDB.ExecuteQueryWithResult(MyQuery, MyResult, MyCount)
        If MyBool Then
            MyPeriodTypes = New GBasic.GGenericCollection(Of GPeriodType)

            Do While Not MyResult.EOF
                Dim MyPeriodType As New GPeriodType

                InitPeriodType(MyResult, MyPeriodType)

                MyPeriodTypes.Add(MyPeriodType)
                MyResult.MoveNext()
            Loop
        End If

        If Not MyResult Is Nothing Then MyResult.Close()

        FindPeriodTypeByExternalRef = MyPeriodTypes
    End Function

    ''' <summary>
    ''' Inserts one period with its InternalRef taken as given, so the caller must assign it before
    ''' this call. Start and end are written through DateTimeVBtoSQL, keeping their time part.
    ''' </summary>
    Public Function AddNewPeriod(ByVal Period As GPeriod, ByVal GCommit As Boolean) As Boolean

        Dim MyBool As Boolean
		Dim MyQuery As String
		
		MyBool = True
		
		MyQuery = " Insert Into Period (CompanyCode,InternalRef,StartDate,EndDate,Calendar_Code,Calendar_Type,PeriodType_Code)"
		MyQuery = MyQuery & " values (" & Period.CompanyCode.VBtoSQL 
		MyQuery = MyQuery & "," & CStr(Period.InternalRef)
		MyQuery = MyQuery & "," & Period.StartDate.DateTimeVBtoSQL(GGlobal.MDB.BaseType) 
		MyQuery = MyQuery & "," & Period.EndDate.DateTimeVBtoSQL(GGlobal.MDB.BaseType) 
		MyQuery = MyQuery & "," & Period.Calendar_Code.VBtoSQL 
		MyQuery = MyQuery & "," & CStr(Period.Calendar_Type)
		MyQuery = MyQuery & "," & Period.PeriodType_Code.VBtoSQL 
		
		MyQuery = MyQuery & ")"

        If GCommit Then MyBool = GGlobal.MDB.BeginTransaction()
        If MyBool Then MyBool = GGlobal.MDB.ExecuteQuery(MyQuery)

        If GCommit Then GGlobal.MDB.EndTransaction(MyBool)
        If Not MyBool Then
            GGlobal.GDI.Error.Class = "GMPlanning"
            GGlobal.GDI.Error.Method = "AddNewPeriod"
            GGlobal.GDI.Error.Info = Period.CompanyCode.Value & " " & Period.Calendar_Code.Value & " " & CStr(Period.Calendar_Type) & " " & Period.PeriodType_Code.Value
        End If

        AddNewPeriod = MyBool
		
    End Function
	
    ''' <summary>
    ''' Finds the row by CompanyCode and InternalRef only and rewrites its period type and dates.
    ''' Calendar_Code and Calendar_Type are not touched, so a new PeriodType_Code must belong to the
    ''' same calendar for the rows to keep matching the joins used by the finds.
    ''' </summary>
    Public Function UpdatePeriod(ByVal Period As GPeriod, ByVal GCommit As Boolean) As Boolean

        Dim MyBool As Boolean = True
		Dim MyQuery As String
		
		MyQuery = " UPDATE Period SET "

        MyQuery = MyQuery & " PeriodType_Code = " & Period.PeriodType_Code.VBtoSQL
        MyQuery = MyQuery & ", StartDate = " & Period.StartDate.DateTimeVBtoSQL(GGlobal.MDB.BaseType)
        MyQuery = MyQuery & ", EndDate = " & Period.EndDate.DateTimeVBtoSQL(GGlobal.MDB.BaseType)

		MyQuery = MyQuery & " WHERE CompanyCode" & Period.CompanyCode.VBtoSQLEgal 
		MyQuery = MyQuery & " AND InternalRef=" & CStr(Period.InternalRef)
		
        If GCommit Then MyBool = GGlobal.MDB.BeginTransaction()
        If MyBool Then MyBool = GGlobal.MDB.ExecuteQuery(MyQuery)

        If GCommit Then GGlobal.MDB.EndTransaction(MyBool)
        If Not MyBool Then
            GGlobal.GDI.Error.Class = "GMPlanning"
            GGlobal.GDI.Error.Method = "UpdatePeriod"
            GGlobal.GDI.Error.Info = Period.CompanyCode.Value & " " & Period.Calendar_Code.Value & " " & CStr(Period.Calendar_Type) & " " & Period.PeriodType_Code.Value
        End If

        UpdatePeriod = MyBool
		
    End Function
	
    ''' <summary>
    ''' Deletes one period by CompanyCode and InternalRef; its period type and calendar are not
    ''' involved.
    ''' </summary>
    Public Function DeletePeriod(ByVal Period As GPeriod, ByVal GCommit As Boolean) As Boolean

        Dim MyBool As Boolean = True
		Dim MyQuery As String
		
		MyQuery = " DELETE FROM Period "
		
		MyQuery = MyQuery & " WHERE CompanyCode" & Period.CompanyCode.VBtoSQLEgal 
		MyQuery = MyQuery & " AND InternalRef=" & CStr(Period.InternalRef)
		
        If GCommit Then MyBool = GGlobal.MDB.BeginTransaction()
        If MyBool Then MyBool = GGlobal.MDB.ExecuteQuery(MyQuery)

        If GCommit Then GGlobal.MDB.EndTransaction(MyBool)
        If Not MyBool Then
            GGlobal.GDI.Error.Class = "GMPlanning"
            GGlobal.GDI.Error.Method = "DeletePeriod"
            GGlobal.GDI.Error.Info = Period.CompanyCode.Value & " " & Period.Calendar_Code.Value & " " & CStr(Period.Calendar_Type) & " " & Period.PeriodType_Code.Value
        End If

        DeletePeriod = MyBool
		
	End Function
	
    ''' <summary>
    ''' Opens a cursor over all period types of one calendar and loads the first into PeriodType.
    ''' The query has no ORDER BY, so which type comes first is up to the database. Zero rows or a
    ''' failed query both report EFindFirstPeriodType and return False, and FindNextPeriodType then
    ''' has nothing left to return.
    ''' </summary>
    Public Function FindFirstPeriodType(ByVal CompanyCode As GBasic.GBString, ByVal Calendar_Type As GDeclaration.ECalendarType, ByVal Calendar_Code As GBasic.GBString, ByRef PeriodType As GPeriodType) As Boolean

        Dim MyBool As Boolean
        Dim MyQuery As String
        Dim MyNbTradAg As Integer
		
		MyQuery = "SELECT CompanyCode, Calendar_Type, Calendar_Code, Code, Label,ExternalRef"
		MyQuery = MyQuery & " FROM PeriodType"
		
		MyQuery = MyQuery & " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal 
		MyQuery = MyQuery & " AND Calendar_Type=" & CStr(Calendar_Type)
		MyQuery = MyQuery & " AND Calendar_Code" & Calendar_Code.VBtoSQLEgal 
		
		' Closing the previous cursor first keeps only one period type result open in this object
		' at a time.
		If Not MyPeriodTypeResult Is Nothing Then MyPeriodTypeResult.Close()
		MyPeriodTypeResult = Nothing
		MyBool = GGlobal.MDB.ExecuteQueryWithResult(MyQuery, MyPeriodTypeResult, MyNbTradAg)
		MyBool = MyBool And (MyNbTradAg > 0)
        If MyBool Then
            InitPeriodType(MyPeriodTypeResult, PeriodType)
        Else
            GGlobal.GDI.Error.Init(GGlobal.MMessage, 9, Error_Renamed.EFindFirstPeriodType, GBasic.GDeclaration.EErrorLevel.ELError, "GMPlanning", "FindFirstPeriodType", CompanyCode.Value & " " & Calendar_Code.Value)
            MyBool = False
        End If

        FindFirstPeriodType = MyBool
		
    End Function

    ''' <summary>
    ''' Moves the cursor opened by FindFirstPeriodType to the next row and loads it, returning False
    ''' once past the last row, in which case PeriodType keeps its old values. MyPeriodTypeResult is
    ''' not checked for Nothing, so a prior call that opened the cursor is required.
    ''' </summary>
    Public Function FindNextPeriodType(ByRef PeriodType As GPeriodType) As Boolean
        If Not MyPeriodTypeResult.EOF Then
            MyPeriodTypeResult.MoveNext()
            If Not MyPeriodTypeResult.EOF Then
                InitPeriodType(MyPeriodTypeResult, PeriodType)
                FindNextPeriodType = True
            Else
                FindNextPeriodType = False
            End If
        Else
            FindNextPeriodType = False
        End If
	End Function
	
    ''' <summary>
    ''' Fills PeriodTypeList with the period types of a Sale calendar that have a period starting
    ''' between startDate and endDate, both bounds included; the calendar type is fixed to Sale
    ''' whatever calendar code is passed. The join yields one row per matching period, so a type
    ''' appears once per period. For example, a type with periods starting on days 1 and 8 and a
    ''' range of days 1 to 10 is added twice. Rows are ordered by type code, and the result replaces
    ''' the shared period type cursor.
    ''' </summary>
    Public Function FindPeriodTypeList(ByVal companyCode As GBasic.GBString, ByVal calendar_Code As GBasic.GBString, ByVal startDate As GBasic.GBDate, ByVal endDate As GBasic.GBDate, ByRef PeriodTypeList As List(Of GPeriodType)) As Boolean

        Dim MyBool As Boolean
        Dim MyQuery As String
        Dim MyNbTradAg As Integer
		
		MyQuery = " SELECT PT.Code, PT.CompanyCode, PT.Label, PT.Calendar_Code, PT.Calendar_Type, PT.ExternalRef"
		MyQuery = MyQuery & " FROM PeriodType AS PT, Period AS P"

		MyQuery = MyQuery & " WHERE PT.CompanyCode" & companyCode.VBtoSQLEgal 
		MyQuery = MyQuery & " AND PT.Calendar_Type=" & CStr(GDeclaration.ECalendarType.ECATSale)
		MyQuery = MyQuery & " AND PT.Calendar_Code" & calendar_Code.VBtoSQLEgal 

		MyQuery = MyQuery & " AND P.CompanyCode = PT.CompanyCode"
		MyQuery = MyQuery & " AND P.Calendar_Type = PT.Calendar_Type"
		MyQuery = MyQuery & " AND P.Calendar_Code = PT.Calendar_Code"
		MyQuery = MyQuery & " AND P.PeriodType_Code = PT.Code"
		
		
		MyQuery = MyQuery & " AND P.StartDate>=" & startDate.DateTimeVBtoSQL(UpgradeSupport.GDGlobal_definst.GD.BaseType) 
		MyQuery = MyQuery & " AND P.StartDate<=" & endDate.DateTimeVBtoSQL(UpgradeSupport.GDGlobal_definst.GD.BaseType) 
		MyQuery = MyQuery & " ORDER BY PT.Code"
		
		If Not MyPeriodTypeResult Is Nothing Then MyPeriodTypeResult.Close()
		MyPeriodTypeResult = Nothing
		MyBool = GGlobal.MDB.ExecuteQueryWithResult(MyQuery, MyPeriodTypeResult, MyNbTradAg)
		
        ' The list is cleared even when the query fails, so the caller must pass an existing list,
        ' not Nothing.
        PeriodTypeList.Clear()
		
        If MyNbTradAg <> 0 Then
            ' A new GPeriodType is created after each Add, so every list entry is a separate
            ' object rather than one object overwritten on each row.
            Dim MyPeriodType As New GPeriodType
            While Not MyPeriodTypeResult.EOF 
                InitPeriodType(MyPeriodTypeResult, MyPeriodType)
                
                PeriodTypeList.Add(MyPeriodType)
                MyPeriodType = New GPeriodType
                MyPeriodTypeResult.MoveNext()
            End While 
        End If
		
		FindPeriodTypeList = MyBool
		
	End Function
	
    ''' <summary>
    ''' Picks one period type of a Sale calendar from those with a period starting between startDate
    ''' and endDate, with rows ordered by period start. When startDate is today, the cursor skips
    ''' periods that start before the current moment and takes the first one starting at or after
    ''' it, returning False if none does. Otherwise startDate must be later than now, and the
    ''' earliest-starting row is taken. For example, with startDate tomorrow and periods starting
    ''' tomorrow and the day after, the first is chosen. No row, or a start not in the future,
    ''' returns False without recording an error.
    ''' </summary>
    Public Function FindBestPeriodType(ByVal companyCode As GBasic.GBString, ByVal calendar_Code As GBasic.GBString, ByVal startDate As GBasic.GBDate, ByVal endDate As GBasic.GBDate, ByRef PeriodType As GPeriodType) As Boolean

        Dim MyBool As Boolean
        Dim MyQuery As String
        Dim MyNbTradAg As Integer
		
		MyQuery = " SELECT PT.Code, PT.CompanyCode, PT.Label, PT.Calendar_Code, PT.Calendar_Type, P.StartDate, PT.ExternalRef"
        MyQuery = MyQuery & " FROM PeriodType AS PT, Period AS P"

        MyQuery = MyQuery & " WHERE PT.CompanyCode" & companyCode.VBtoSQLEgal
		MyQuery = MyQuery & " AND PT.Calendar_Type=" & CStr(GDeclaration.ECalendarType.ECATSale)
        MyQuery = MyQuery & " AND PT.Calendar_Code" & calendar_Code.VBtoSQLEgal

        MyQuery = MyQuery & " AND P.CompanyCode = PT.CompanyCode"
        MyQuery = MyQuery & " AND P.Calendar_Type = PT.Calendar_Type"
        MyQuery = MyQuery & " AND P.Calendar_Code = PT.Calendar_Code"
        MyQuery = MyQuery & " AND P.PeriodType_Code = PT.Code"

        MyQuery = MyQuery & " AND P.StartDate>=" & startDate.DateTimeVBtoSQL(UpgradeSupport.GDGlobal_definst.GD.BaseType)
        MyQuery = MyQuery & " AND P.StartDate<=" & endDate.DateTimeVBtoSQL(UpgradeSupport.GDGlobal_definst.GD.BaseType)
        MyQuery = MyQuery & " ORDER BY P.StartDate"
		
		If Not MyPeriodTypeResult Is Nothing Then MyPeriodTypeResult.Close()
		MyPeriodTypeResult = Nothing
		MyBool = GGlobal.MDB.ExecuteQueryWithResult(MyQuery, MyPeriodTypeResult, MyNbTradAg)
		
		MyBool = MyBool And (MyNbTradAg <> 0)
        If MyBool Then
            ' MyDate holds the current date and time, so a period starting earlier today counts as
            ' already begun.
            Dim MyDate As New GBasic.GBDate(Now)
            Dim mapDate As New GBasic.GBDate
            If startDate.IsToday Then
                While Not MyPeriodTypeResult.EOF
                    mapDate.Value = MyPeriodTypeResult.rdoColumns("StartDate").Value
                    If mapDate.IsSupOrEgalTo(MyDate) Then
                        Exit While
                    End If
                    MyPeriodTypeResult.MoveNext()
                End While
                If Not MyPeriodTypeResult.EOF Then
                    InitPeriodType(MyPeriodTypeResult, PeriodType)
                Else
                    MyBool = False
                End If
            Else
                If Not startDate.IsSupTo(MyDate) Then
                    MyBool = False
                Else
                    InitPeriodType(MyPeriodTypeResult, PeriodType)
                End If
            End If
        End If
		
		FindBestPeriodType = MyBool
		
	End Function
	
	''' <summary>
	''' Copies the current row into the period type without moving the cursor; the column list of
	''' every query that calls it must include these six columns.
	''' </summary>
	Private Sub InitPeriodType(ByVal MyResult As GBasic.GMDBResultSet, ByRef PeriodType As GPeriodType)
        PeriodType.Calendar_Code.SQLToVB(MyResult.rdoColumns("Calendar_Code").Value())
        PeriodType.Calendar_Type = CShort(MyResult.rdoColumns("Calendar_Type").Value)
        PeriodType.Code.SQLToVB(MyResult.rdoColumns("Code").Value())
        PeriodType.CompanyCode.SQLToVB(MyResult.rdoColumns("CompanyCode").Value())
        PeriodType.Label.SQLToVB(MyResult.rdoColumns("Label").Value())
        PeriodType.ExternalRef.SQLToVB(MyResult.rdoColumns("ExternalRef").Value())
	End Sub
	
    ''' <summary>
    ''' Opens a cursor over the periods of one period type, ordered by StartDate, so FindNextPeriod
    ''' then walks them in time order; the first period is loaded into Period. Zero rows reports
    ''' EFindFirstPeriod.
    ''' </summary>
    Public Function FindFirstPeriod(ByVal PeriodType As GPeriodType, ByRef Period As GPeriod) As Boolean

        Dim MyBool As Boolean
        Dim MyQuery As String
        Dim MyNbTradAg As Integer
		
		MyQuery = "SELECT CompanyCode, InternalRef, Calendar_Type, Calendar_Code, PeriodType_Code, StartDate, EndDate"
		
		MyQuery = MyQuery & " FROM Period"
		
		MyQuery = MyQuery & " WHERE CompanyCode" & PeriodType.CompanyCode.VBtoSQLEgal 
		MyQuery = MyQuery & " AND Calendar_Type=" & CStr(PeriodType.Calendar_Type)
		MyQuery = MyQuery & " AND Calendar_Code" & PeriodType.Calendar_Code.VBtoSQLEgal 
		MyQuery = MyQuery & " AND PeriodType_Code" & PeriodType.Code.VBtoSQLEgal 
		
		MyQuery = MyQuery & " ORDER BY StartDate"
		
		If Not MyPeriodResult Is Nothing Then MyPeriodResult.Close()
		MyPeriodResult = Nothing
		MyBool = GGlobal.MDB.ExecuteQueryWithResult(MyQuery, MyPeriodResult, MyNbTradAg)
        MyBool = MyBool And (MyNbTradAg > 0)
        If MyBool Then
            InitPeriod(MyPeriodResult, Period)
        Else
            GGlobal.GDI.Error.Init(GGlobal.MMessage, 9, Error_Renamed.EFindFirstPeriod, GBasic.GDeclaration.EErrorLevel.ELError, "GMPlanning", "FindFirstPeriod", PeriodType.CompanyCode.Value & " " & PeriodType.Calendar_Code.Value & " " & PeriodType.Code.Value)
            MyBool = False
        End If
		
		FindFirstPeriod = MyBool
		
	End Function
	
    ''' <summary>
    ''' Works like FindNextPeriodType but on the cursor opened by FindFirstPeriod, which must have
    ''' been called first.
    ''' </summary>
    Public Function FindNextPeriod(ByRef Period As GPeriod) As Boolean
        If Not MyPeriodResult.EOF Then
            MyPeriodResult.MoveNext()
            If Not MyPeriodResult.EOF Then
                InitPeriod(MyPeriodResult, Period)
                FindNextPeriod = True
            Else
                FindNextPeriod = False
            End If
        Else
            FindNextPeriod = False
        End If
	End Function
	
	''' <summary>
	''' InternalRef is assigned straight from the column value, with the conversion left to Option
	''' Strict Off.
	''' </summary>
	Private Sub InitPeriod(ByVal MyResult As GBasic.GMDBResultSet, ByRef Period As GPeriod)
        Period.CompanyCode.SQLToVB(MyResult.rdoColumns("CompanyCode").Value())
		Period.InternalRef = MyResult.rdoColumns("InternalRef").Value
        Period.Calendar_Type = CShort(MyResult.rdoColumns("Calendar_Type").Value)
        Period.Calendar_Code.SQLToVB(MyResult.rdoColumns("Calendar_Code").Value())
        Period.PeriodType_Code.SQLToVB(MyResult.rdoColumns("PeriodType_Code").Value())
        Period.StartDate.SQLToVB(MyResult.rdoColumns("StartDate").Value())
        Period.EndDate.SQLToVB(MyResult.rdoColumns("EndDate").Value())
	End Sub
	
    ''' <summary>
    ''' Loads a single period by company and InternalRef; the Double key is turned into SQL text
    ''' with CStr, and any row count other than one reports EFindPeriod.
    ''' </summary>
    Public Function FindPeriod(ByVal CompanyCode As GBasic.GBString, ByVal InternalRef As Double, ByRef Period As GPeriod) As Boolean
		Dim MyResult As GBasic.GMDBResultSet
		Dim MyBool As Boolean
		Dim MyNbTradAg As Integer
		Dim MyQuery As String
		
		MyResult = Nothing
		MyBool = True
		
		MyQuery = " SELECT CompanyCode,InternalRef,Startdate,EndDate,Calendar_Code,"
		MyQuery = MyQuery & "Calendar_Type,PeriodType_Code"
		MyQuery = MyQuery & " FROM Period "
		MyQuery = MyQuery & " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal 
		MyQuery = MyQuery & " AND InternalRef=" & CStr(InternalRef) 
		MyBool = GGlobal.MDB.ExecuteQueryWithResult(MyQuery, MyResult, MyNbTradAg)

        If MyBool Then
            If MyNbTradAg <> 1 Then
                GGlobal.GDI.Error.Init(GGlobal.MMessage, 9, Error_Renamed.EFindPeriod, GBasic.GDeclaration.EErrorLevel.ELError, "GMPlanning", "FindPeriod", CompanyCode.Value & " " & CStr(InternalRef))
                MyBool = False
            Else
                InitPeriod(MyResult, Period)
            End If
        End If

        If Not MyResult Is Nothing Then MyResult.Close()

        FindPeriod = MyBool
	End Function
	
    ''' <summary>
    ''' Returns the period type of the calendar that has a period covering DateValidity, both ends
    ''' included. One or more matches succeed; with several, the first row returned is used, and the
    ''' query does not set an order. Zero matches record an error and return False.
    ''' </summary>
    Public Function FindPeriodTypeWithDate(ByVal Calendar As GCalendar, ByVal DateValidity As GBasic.GBDate, ByRef PeriodType As GPeriodType) As Boolean
        Dim MyResult As GBasic.GMDBResultSet
        Dim MyBool As Boolean
        Dim MyNbTradAg As Integer
        Dim MyQuery As String

        MyResult = Nothing
        MyBool = True

        MyQuery = " SELECT A.CompanyCode,A.Calendar_Code,A.Calendar_Type,A.Code,A.Label,A.ExternalRef"
        MyQuery = MyQuery & " FROM PeriodType A,Period B "

        MyQuery = MyQuery & " WHERE A.CompanyCode" & Calendar.CompanyCode.VBtoSQLEgal
        MyQuery = MyQuery & " AND A.Calendar_Type=" & CStr(Calendar.CType)
        MyQuery = MyQuery & " AND A.Calendar_Code" & Calendar.Code.VBtoSQLEgal

        MyQuery = MyQuery & " AND B.CompanyCode=A.CompanyCode"
        MyQuery = MyQuery & " AND B.Calendar_Type=A.Calendar_Type"
        MyQuery = MyQuery & " AND B.Calendar_Code=A.Calendar_Code"
        MyQuery = MyQuery & " AND B.PeriodType_Code=A.Code"

        MyQuery = MyQuery & " AND ( B.StartDate <= " & DateValidity.DateTimeVBtoSQL(GGlobal.MDB.BaseType)
        MyQuery = MyQuery & " AND " & DateValidity.DateTimeVBtoSQL(GGlobal.MDB.BaseType) & " <=B.EndDate)"

        MyBool = GGlobal.MDB.ExecuteQueryWithResult(MyQuery, MyResult, MyNbTradAg)
        If MyBool Then
            If MyNbTradAg < 1 Then
                GGlobal.GDI.Error.Init(GGlobal.MMessage, 8, 1, GBasic.GDeclaration.EErrorLevel.ELError, "GMPriceGroup", "FindPeriodType", Calendar.CompanyCode.Value & " " & Calendar.Code.Value & "" & DateValidity.DateTimeFormatString())
                MyBool = False
            Else
                InitPeriodType(MyResult, PeriodType)
            End If
        End If

        If Not MyResult Is Nothing Then MyResult.Close()

        FindPeriodTypeWithDate = MyBool
    End Function

    ''' <summary>
    ''' Loads the single period of this period type that contains ValidityDate. For Show calendars
    ''' the period must also start within a one-day window beginning at ValidityDate, as rendered by
    ''' DateVBtoSQL; for other types it only has to start on or before ValidityDate. In both cases
    ''' it must end on or after it. Zero or several matches return False without recording an error.
    ''' </summary>
    Public Function FindPeriodWithDate(ByVal ValidityDate As GBasic.GBDate, ByVal periodType As GPeriodType, ByRef period As GPeriod) As Boolean
        Dim MyResult As GBasic.GMDBResultSet = Nothing
        Dim MyNbTradAg As Integer
        Dim MyQuery As String = " SELECT CompanyCode,InternalRef,Startdate,EndDate,Calendar_Code,Calendar_Type,"
        MyQuery = MyQuery & "PeriodType_Code FROM Period WHERE CompanyCode" & periodType.CompanyCode.VBtoSQLEgal
        MyQuery = MyQuery & " AND Calendar_Type=" & CStr(periodType.Calendar_Type)
        MyQuery = MyQuery & " AND Calendar_Code" & periodType.Calendar_Code.VBtoSQLEgal

        MyQuery = MyQuery & " AND PeriodType_Code" & periodType.Code.VBtoSQLEgal
        If periodType.Calendar_Type = GDeclaration.ECalendarType.ECATShow Then
            Dim date1 As New GBasic.GBDate(ValidityDate.Value.AddDays(1))
            MyQuery = MyQuery & " AND StartDate < " & date1.DateVBtoSQL(GGlobal.MDB.BaseType)
            MyQuery = MyQuery & " AND StartDate >= " & ValidityDate.DateVBtoSQL(GGlobal.MDB.BaseType)
        Else
            MyQuery = MyQuery & " AND StartDate <= " & ValidityDate.DateTimeVBtoSQL(GGlobal.MDB.BaseType)
        End If
        MyQuery = MyQuery & " AND EndDate >=" & ValidityDate.DateTimeVBtoSQL(GGlobal.MDB.BaseType)

        Dim MyBool As Boolean = GGlobal.MDB.ExecuteQueryWithResult(MyQuery, MyResult, MyNbTradAg)

        If MyBool AndAlso MyNbTradAg = 1 Then
            InitPeriod(MyResult, period)
        Else
            MyBool = False
        End If

        If Not MyResult Is Nothing Then MyResult.Close()

        Return MyBool
    End Function
	
    ''' <summary>
    ''' Finds the period type whose period covers StartDate, where exactly one must match, then
    ''' counts Interval units from StartDate to that period's end using DateDiff. Prorata is that
    ''' count plus one, capped at NbUnit. For example, with Interval "yyyy", a start in year Y and
    ''' an end in year Y+2, DateDiff gives 2, so NbUnit 5 yields 3 while NbUnit 2 yields 2. Prorata
    ''' is written only on success.
    ''' </summary>
    Public Function FindProrataPeriodTypeWithDate(ByVal Calendar As GCalendar, ByVal StartDate As GBasic.GBDate, ByRef PeriodType As GPeriodType, ByVal NbUnit As Short, ByRef Prorata As Short, ByVal Interval As String) As Boolean
        Dim MyResult As GBasic.GMDBResultSet
        Dim MyBool As Boolean
        Dim MyNbTradAg As Integer
		Dim MyQuery As String
		Dim MyNbYears As Integer
		Dim MyEndDate As Date
		
		MyResult = Nothing
		MyBool = True
		
		MyQuery = " SELECT A.CompanyCode,A.Calendar_Code,A.Calendar_Type,A.Code,A.Label,B.EndDate,A.ExternalRef"
		MyQuery = MyQuery & " FROM PeriodType A,Period B "
		
		MyQuery = MyQuery & " WHERE A.CompanyCode" & Calendar.CompanyCode.VBtoSQLEgal 
		MyQuery = MyQuery & " AND A.Calendar_Type=" & CStr(Calendar.CType) 
        MyQuery = MyQuery & " AND A.Calendar_Code" & Calendar.Code.VBtoSQLEgal

        MyQuery = MyQuery & " AND B.CompanyCode=A.CompanyCode"
        MyQuery = MyQuery & " AND B.Calendar_Type=A.Calendar_Type"
        MyQuery = MyQuery & " AND B.Calendar_Code=A.Calendar_Code"
        MyQuery = MyQuery & " AND B.PeriodType_Code=A.Code"

        MyQuery = MyQuery & " AND ( B.StartDate <= " & StartDate.DateTimeVBtoSQL(GGlobal.MDB.BaseType)
        MyQuery = MyQuery & " AND " & StartDate.DateTimeVBtoSQL(GGlobal.MDB.BaseType) & " <=B.EndDate)"
		
		MyBool = GGlobal.MDB.ExecuteQueryWithResult(MyQuery, MyResult, MyNbTradAg)
		If MyBool Then
            If MyNbTradAg <> 1 Then
                GGlobal.GDI.Error.Init(GGlobal.MMessage, 8, 1, GBasic.GDeclaration.EErrorLevel.ELError, "GMPriceGroup", "FindPeriodType", Calendar.CompanyCode.Value & " " & Calendar.Code.Value & "" & StartDate.DateTimeFormatString())
                MyBool = False
            Else
                InitPeriodType(MyResult, PeriodType)
                ' EndDate is selected only for this calculation; InitPeriodType ignores it.
                MyEndDate = MyResult.rdoColumns("EndDate").Value
                MyNbYears = DateDiff(Interval, StartDate.Value, MyEndDate)
                ' The count is compared before adding one, so a count of NbUnit minus one already
                ' yields NbUnit.
                If MyNbYears < NbUnit Then
                    Prorata = MyNbYears + 1
                Else
                    Prorata = NbUnit
                End If
            End If
		End If
		
		If Not MyResult Is Nothing Then MyResult.Close()
		
		FindProrataPeriodTypeWithDate = MyBool
		
	End Function
	
End Class
