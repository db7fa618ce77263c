Option Strict Off
Option Explicit On

''' <summary>
''' Persists limit records in the Limit table and turns a limit's criteria list into SQL WHERE
''' fragments for other queries. AddNew, Update and Delete build statements by concatenating
''' driver-formatted literals and run them through GGCI, optionally inside their own transaction;
''' Find reads one row back through InitWithResult. The MakeQuery functions walk Limit.CriteriaList,
''' keep only entries for the requested criterion, and return a string that is empty or starts with
''' " AND ", so callers append it to an existing WHERE clause. In most builders equality entries are
''' grouped into one OR-joined bracket while other comparisons are AND-ed singly; MakeQuerySystem,
''' NumericSQLValue, CreateSQLLimitationNumeric and Interval are the shared helpers for value
''' formatting, operators and date parts.
''' </summary>
<System.Runtime.InteropServices.ProgId("GMLimit_NET.GMLimit")> Public Class GMLimit
    ''' <summary>
    ''' Message identifiers passed to MMessage within the GMLimit domain: ELimitNotFound for a
    ''' failed Find and ELimitAddNew for a failed insert.
    ''' </summary>
    Private Enum EGMLimit
        ELimitNotFound = 0
        ELimitAddNew
    End Enum

    ''' <summary>
    ''' Inserts one Limit row. With GCommit True the insert runs in its own transaction and the
    ''' outcome is handed to EndTransaction; with False it runs within whatever transaction the
    ''' caller holds. Returns False if the transaction cannot start or the statement fails, and then
    ''' fills GGCI.Error.
    ''' </summary>
    Public Function AddNew(ByVal Limit As GLimit, ByVal GCommit As Boolean) As Boolean

        Dim QuerySt As String

        ' Starts True so that with GCommit False the insert still runs; each later step proceeds
        ' only while the flag is still True.
        AddNew = True

        If GCommit Then
            AddNew = GGCI.BeginTransaction
        End If

        If AddNew Then

            QuerySt = "INSERT INTO Limit (CompanyCode,Code,CriteriaTypeCode,Label,Comment)"
            ' Each text column goes through VBtoSQL to get its driver literal; CriteriaTypeCode is
            ' written as a bare number.
            QuerySt = QuerySt & "VALUES (" & Limit.CompanyCode.VBtoSQL
            QuerySt = QuerySt & "," & Limit.Code.VBtoSQL
            QuerySt = QuerySt & "," & CStr(Limit.CriteriaTypeCode)
            QuerySt = QuerySt & "," & Limit.Label.VBtoSQL
            QuerySt = QuerySt & "," & Limit.Comment.VBtoSQL
            QuerySt = QuerySt & ")"

            AddNew = GGCI.ExecuteQuery(QuerySt)
        End If

        If GCommit Then

            ' Called even when the insert failed, so a transaction opened above is always closed,
            ' with the success flag deciding its outcome.
            Call GGCI.EndTransaction(AddNew)
        End If

        ' Error details are recorded only on failure; Info carries code and label, e.g. code "L1"
        ' and label "Max" give "L1-Max".
        If Not AddNew Then

            GGCI.Error.Class = "GMLimit"

            GGCI.Error.Method = "AddNew"

            GGCI.Error.Info = Limit.Code.Value & "-" & Limit.Label.Value

            GGCI.Error.message.Message = MMessage.FindMessage(EGGCDomain.EGGCGMLimit, EGMLimit.ELimitAddNew)
        End If

    End Function

    ''' <summary>
    ''' Removes a limit together with its criteria. The criteria are deleted first with GCommit
    ''' False so they share the transaction opened here (or the caller's), and the Limit row is
    ''' deleted only if that succeeded. Unlike AddNew, no error details are set on failure.
    ''' </summary>
    Public Function Delete(ByVal Limit As GLimit, ByVal GCommit As Boolean) As Boolean

        Dim QuerySt As String

        Delete = True

        If GCommit Then

            Delete = GGCI.BeginTransaction
        End If

        'DELETE AllCriteria
        If Delete Then
            ' Passing False keeps MLimitCriteria from ending the transaction itself; a failure
            ' here skips the row delete and, with GCommit True, makes EndTransaction receive
            ' False.
            Delete = MLimitCriteria.DeleteAllCriteriaFromLimit(Limit, False)
        End If

        If Delete Then

            QuerySt = "DELETE FROM Limit"
            ' VBtoSQLEgal supplies the operator and literal after the column name; the row is
            ' identified by CompanyCode, Code and CriteriaTypeCode together.
            QuerySt = QuerySt & " WHERE Code" & Limit.Code.VBtoSQLEgal
            QuerySt = QuerySt & " AND CompanyCode" & Limit.CompanyCode.VBtoSQLEgal
            QuerySt = QuerySt & " AND CriteriaTypeCode=" & CStr(Limit.CriteriaTypeCode)

            Delete = GGCI.ExecuteQuery(QuerySt)
        End If

        If GCommit Then

            Call GGCI.EndTransaction(Delete)
        End If

    End Function

    ''' <summary>
    ''' Changes only Label and Comment of the row identified by the three-part key; the key columns
    ''' themselves are never updated. Same transaction pattern as AddNew, without error details on
    ''' failure.
    ''' </summary>
    Public Function Update(ByVal Limit As GLimit, ByVal GCommit As Boolean) As Boolean

        Dim QuerySt As String

        Update = True

        If GCommit Then
            Update = GGCI.BeginTransaction
        End If

        If Update Then

            QuerySt = "UPDATE Limit SET Label=" & Limit.Label.VBtoSQL
            QuerySt = QuerySt & ", Comment=" & Limit.Comment.VBtoSQL
            QuerySt = QuerySt & " WHERE Code" & Limit.Code.VBtoSQLEgal
            QuerySt = QuerySt & " AND CompanyCode" & Limit.CompanyCode.VBtoSQLEgal
            QuerySt = QuerySt & " AND CriteriaTypeCode=" & CStr(Limit.CriteriaTypeCode)

            Update = GGCI.ExecuteQuery(QuerySt)
        End If

        If GCommit Then
            Call GGCI.EndTransaction(Update)
        End If

    End Function

    ''' <summary>
    ''' Loads the limit identified by company, code and criteria type into the caller's Limit, which
    ''' must already be an instance because InitWithResult writes into its members. Succeeds only
    ''' when the query runs and returns exactly one row; zero or several rows count as not found and
    ''' an info-level error naming Code is recorded.
    ''' </summary>
    Public Function Find(ByVal CompanyCode As GBasic.GBString, ByVal Code As GBasic.GBString, ByVal CriteriaTypeCode As ERefCriteriaType, ByRef Limit As GLimit) As Boolean

        Dim Rs As GBasic.GMDBResultSet

        Dim QuerySt As String

        Rs = Nothing

        QuerySt = "SELECT CompanyCode,Code,CriteriaTypeCode,Label,Comment"
        QuerySt = QuerySt & " FROM Limit"
        QuerySt = QuerySt & " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal
        QuerySt = QuerySt & " AND Code" & Code.VBtoSQLEgal
        QuerySt = QuerySt & " AND CriteriaTypeCode=" & CStr(CriteriaTypeCode)

        Dim ResNum As Integer
        ' VB's And evaluates both operands, so the query always runs before ResNum is compared; a
        ' failed query makes Find False whatever ResNum holds.
        Find = GGCI.ExecuteQueryWithResult(QuerySt, Rs, ResNum) And (ResNum = 1)

        If Find Then

            Call InitWithResult(Rs, Limit)
        Else
            Call GGCI.Error.Init(MMessage, EGGCDomain.EGGCGMLimit, EGMLimit.ELimitNotFound, GBasic.GDeclaration.EErrorLevel.EInfo, "GMLimit", "Find", Code.Value, "", 0, "")
        End If

        ' Rs was set to Nothing beforehand, so it is closed only if the query assigned a result
        ' set.
        If Not Rs Is Nothing Then
            Rs.Close()
        End If

    End Function

    ''' <summary>
    ''' Copies the current row into Limit; string fields go through SQLToVB so column conversion
    ''' stays in the GBasic types, and CriteriaTypeCode is converted with CInt.
    ''' </summary>
    Private Sub InitWithResult(ByVal result As GBasic.GMDBResultSet, ByRef Limit As GLimit)

        Call Limit.CompanyCode.SQLToVB(result.rdoColumns("CompanyCode"))

        Call Limit.Code.SQLToVB(result.rdoColumns("Code"))

        Limit.CriteriaTypeCode = CInt(result.rdoColumns("CriteriaTypeCode").Value)

        Call Limit.Label.SQLToVB(result.rdoColumns("Label"))

        Call Limit.Comment.SQLToVB(result.rdoColumns("Comment"))

    End Sub

    ''' <summary>
    ''' Linear scan of the 1-based criteria list; returns True at the first entry whose criterion
    ''' matches and False for an empty list.
    ''' </summary>
    Public Function UseCriteria(ByVal Limit As GLimit, ByVal Criteria As ERefCriteriaAdvanced) As Boolean

        Dim i As Short

        UseCriteria = False

        For i = 1 To Limit.CriteriaList.Count
            If Limit.CriteriaList(i).Criteria = Criteria Then
                UseCriteria = True
                Exit For
            End If
        Next i

    End Function

    ''' <summary>
    ''' Builds "Criteria op Value" for a numeric comparison, e.g. ECGreaterEgal with "COUNT(*)" and
    ''' "3" gives "COUNT(*)&gt;=3". A comparison not listed in the Select leaves the result empty.
    ''' </summary>
    Private Function CreateSQLLimitationNumeric(ByRef Comparison As EComparison, ByRef Criteria As String, ByRef Value As String, Optional ByRef NumValue As Boolean = False) As String
        CreateSQLLimitationNumeric = ""

        If Comparison = EComparison.ECEgal Then
            CreateSQLLimitationNumeric = Criteria & "=" & Value
        Else

            Select Case Comparison
                Case EComparison.ECDiff
                    CreateSQLLimitationNumeric = CreateSQLLimitationNumeric & Criteria & "<>" & Value
                Case EComparison.ECGreater
                    CreateSQLLimitationNumeric = CreateSQLLimitationNumeric & Criteria & ">" & Value
                Case EComparison.ECLower
                    CreateSQLLimitationNumeric = CreateSQLLimitationNumeric & Criteria & "<" & Value
                Case EComparison.ECGreaterEgal
                    CreateSQLLimitationNumeric = CreateSQLLimitationNumeric & Criteria & ">=" & Value
                Case EComparison.ECLowerEgal
                    CreateSQLLimitationNumeric = CreateSQLLimitationNumeric & Criteria & "<=" & Value
            End Select
        End If

    End Function

    ''' <summary>
    ''' Normalises one token to an invariant-culture decimal literal, e.g. " 2.5 " gives "2.5";
    ''' Nothing or anything that does not parse as a decimal becomes the SQL keyword NULL instead of
    ''' being copied.
    ''' </summary>
    Private Function NumericSQLValue(ByVal Value As String) As String
        Dim Number As Decimal

        If Value IsNot Nothing AndAlso Decimal.TryParse(Value.Trim(), System.Globalization.NumberStyles.Float, System.Globalization.CultureInfo.InvariantCulture, Number) Then
            Return Number.ToString(System.Globalization.CultureInfo.InvariantCulture)
        End If

        Return "NULL"
    End Function

    ''' <summary>
    ''' Turns a raw criteria value into SQL. A value that IsDate accepts and that has no comma
    ''' becomes a driver date literal; anything else is split on commas and each piece passed
    ''' through NumericSQLValue, so "3,12" stays "3,12" and "3,x" becomes "3,NULL".
    ''' </summary>
    Private Function MakeQuerySystem(ByRef Val_Renamed As String, ByRef BaseType As GBasic.GDeclaration.EDBDriverType) As String

        Dim tmpDate As GBasic.GBDate

        tmpDate = New GBasic.GBDate

        If (IsDate(Val_Renamed)) And (InStr(Val_Renamed, ",") <= 0) Then

            tmpDate.Value = CDate(Val_Renamed)

            ' Length decides precision: up to 10 characters is treated as a date only, longer text
            ' as including a time, so DateTimeVBtoSQL is used.
            If Len(Val_Renamed) > 10 Then

                MakeQuerySystem = tmpDate.DateTimeVBtoSQL(BaseType)
            Else

                MakeQuerySystem = tmpDate.DateVBtoSQL(BaseType)
            End If
        Else

            MakeQuerySystem = String.Join(",", Array.ConvertAll(Of String, String)(Val_Renamed.Split(","c), AddressOf NumericSQLValue))
        End If

    End Function

    ''' <summary>
    ''' Builds the filter for a numeric or date criterion on Field. Equality entries are OR-ed
    ''' inside one bracket, e.g. values 3 and 5 on a limit not about dates give " AND (F=3 OR F=5)
    ''' "; other comparisons close that bracket and are AND-ed singly. For date-related limits,
    ''' entries that are not a full date compare a date part of Field instead of Field itself.
    ''' </summary>
    Public Function MakeQueryLimitNumeric(ByRef Limit As GLimit, ByRef Criteria As ERefCriteriaAdvanced, ByRef Field As String, ByRef BaseType As GBasic.GDeclaration.EDBDriverType) As String

        Dim Ind, Cpt As Short
        Dim Val_Renamed As New GBasic.GBString
        Dim CriteriaSt As String = ""
        Dim DateV As New GBasic.GBDate
        Dim RefCriteria As GRefCriteria
        Dim ExistCriteria As Boolean
        Dim queryOpenedPar As Boolean
        Dim FieldD As String
        Dim sepVal1 As String
        Dim sepVal2 As String

        RefCriteria = New GRefCriteria
        ' DateV holds the null date so that ECDiff entries on date limits can also exclude rows
        ' whose Field equals that null-date literal.
        DateV.SetDateNull()

        ExistCriteria = RefCriteria.Find(Criteria)

        sepVal1 = ""
        sepVal2 = ""

        ' Getting the criteria list to find the criteria involved
        If Not Limit.CriteriaList Is Nothing Then
            For Ind = 1 To Limit.CriteriaList.Count

                If Limit.CriteriaList.Item(Ind).Criteria = Criteria Then

                    'Add a new criteria in the query if involved
                    Cpt = Cpt + 1
                    FieldD = Field
                    ' Cleared for each entry so a split value from an earlier entry is not reused
                    ' in the final comparison.
                    sepVal2 = ""

                    Val_Renamed.Value = MakeQuerySystem(Limit.CriteriaList.Item(Ind).Val.Value, BaseType)

                    ' The bracket is opened only for the first matching entry; later equality
                    ' entries add " OR " inside it.
                    If Limit.CriteriaList.Item(Ind).Comparison = EComparison.ECEgal Then
                        queryOpenedPar = True
                        If Cpt = 1 Then
                            CriteriaSt = CriteriaSt & " AND ("
                        Else
                            CriteriaSt = CriteriaSt & " OR "
                        End If

                    Else
                        ' A non-equality entry closes the equality bracket first, so it constrains
                        ' rows on its own instead of being OR-ed with them.
                        If queryOpenedPar = True Then
                            queryOpenedPar = False

                            CriteriaSt = CriteriaSt & ") "
                        End If

                        CriteriaSt = CriteriaSt & " AND "
                    End If


                    ' Applies only to date-related limits whose entry type is a date part (year,
                    ' month, day or a pair); full-date entries skip this and compare Field
                    ' directly.
                    If Limit.queryConcerningTheDate() And Limit.CriteriaList.Item(Ind).LCType <> ELimitCriteriaType.ELCTDate Then
                        'Create the query of the date with interval if the criteria concerns the date field
                        If Limit.CriteriaList.Item(Ind).Comparison = EComparison.ECDiff Then
                            CriteriaSt = CriteriaSt & Field & "<>" & DateV.DateVBtoSQL(BaseType) & " AND "
                        End If

                        ' A comma marks a pair such as day and month: the first part is compared
                        ' against the Interval(..., True) part and the second against
                        ' Interval(..., False), joined with AND.
                        If (InStr(Val_Renamed.Value, ",") > 0) Then

                            GGCI.separeVal(Val_Renamed.Value, sepVal1, sepVal2)

                            FieldD = GBasicGBGlobal_definst.GB.SQLConverter.GDatePart(BaseType, Interval(Limit.CriteriaList.Item(Ind).LCType, True), Field)
                            CriteriaSt = CriteriaSt & CreateSQLLimitationNumeric(Limit.CriteriaList.Item(Ind).Comparison, FieldD, sepVal1) & " AND "

                        End If

                        FieldD = GBasicGBGlobal_definst.GB.SQLConverter.GDatePart(BaseType, Interval(Limit.CriteriaList.Item(Ind).LCType, False), Field)

                    End If
                    ' Uses the second part of a split value when there is one, otherwise the whole
                    ' formatted value.
                    CriteriaSt = CriteriaSt & CreateSQLLimitationNumeric(Limit.CriteriaList.Item(Ind).Comparison, FieldD, If(sepVal2 <> "", sepVal2, Val_Renamed.Value))

                End If
            Next Ind
            ' Closes a bracket still open after the last entry, so a list ending in equality
            ' entries stays balanced.
            If queryOpenedPar = True Then
                queryOpenedPar = False

                CriteriaSt = CriteriaSt & ") "
            End If
        End If

        MakeQueryLimitNumeric = CriteriaSt

    End Function
    ''' <summary>
    ''' Like MakeQueryLimitNumeric but tests the per-group maximum: each entry adds "Field IN(SELECT
    ''' DISTINCT Field FROM Table GROUP BY Field HAVING cond)" where cond compares
    ''' MAX(OperatingField). With NotExists the fragment is wrapped in "NOT EXISTS (SELECT Field
    ''' FROM Table WHERE ...", closed by the extra bracket after the condition.
    ''' </summary>
    Public Function MakeQueryLimitMax(ByVal Limit As GLimit, ByRef Criteria As ERefCriteriaAdvanced, ByVal BaseType As GBasic.GDeclaration.EDBDriverType, ByVal Table As String, ByVal Field As String, ByVal OperatingField As String, Optional ByVal NotExists As Boolean = False) As String
        Dim Ind, Cpt As Short
        Dim Val_Renamed As New GBasic.GBString
        Dim CriteriaSt As String = ""
        Dim DateV As New GBasic.GBDate
        Dim RefCriteria As GRefCriteria
        Dim ExistCriteria As Boolean
        Dim queryOpenedPar As Boolean
        Dim FieldD As String
        ' Starts non-empty so the dd/mm/yyyy formatting of the value below is skipped until
        ' Interval returns an empty string; it keeps its last value from one entry to the next.
        Dim LCTypeSt As String = "azerty"
        Dim sepVal1 As String = ""
        Dim sepVal2 As String = ""

        RefCriteria = New GRefCriteria
        DateV.SetDateNull()

        ExistCriteria = RefCriteria.Find(Criteria)

        ' Getting the criteria list to find the criteria involved
        If Not Limit.CriteriaList Is Nothing Then
            For Ind = 1 To Limit.CriteriaList.Count
                If Limit.CriteriaList.Item(Ind).Criteria = Criteria Then
                    'Add a new criteria in the query if involved
                    Cpt = Cpt + 1

                    FieldD = Field

                    Val_Renamed.Value = MakeQuerySystem(Limit.CriteriaList.Item(Ind).Val.Value, BaseType)

                    If Limit.CriteriaList.Item(Ind).Comparison = EComparison.ECEgal Then
                        queryOpenedPar = True
                        If Cpt = 1 Then
                            CriteriaSt = CriteriaSt & " AND ("
                        Else
                            CriteriaSt = CriteriaSt & " OR "
                        End If
                    Else
                        If queryOpenedPar = True Then
                            queryOpenedPar = False

                            CriteriaSt = CriteriaSt & ") "
                        End If

                        CriteriaSt = CriteriaSt & " AND "
                    End If

                    ' Here the null-date guard applies to every ECDiff entry of a date-related
                    ' limit, full-date entries included.
                    If Limit.queryConcerningTheDate() Then
                        If Limit.CriteriaList.Item(Ind).Comparison = EComparison.ECDiff Then
                            CriteriaSt = CriteriaSt & Field & "<>" & DateV.DateVBtoSQL(BaseType) & " AND "
                        End If
                    End If

                    If NotExists Then
                        CriteriaSt = CriteriaSt & " NOT EXISTS (SELECT " & Field & " FROM " & Table & " WHERE "
                    End If
                    CriteriaSt = CriteriaSt & Field & " IN(" _
                                            & "SELECT DISTINCT " & Field & " FROM " & Table _
                                            & " GROUP BY " & Field _
                                            & " HAVING "


                    If Limit.queryConcerningTheDate() Then
                        LCTypeSt = Interval(Limit.CriteriaList.Item(Ind).LCType)

                        ' An empty interval marks a full-date entry: MAX(OperatingField) and,
                        ' further down, the value are both formatted as dd/mm/yyyy text so they
                        ' compare in the same format.
                        If Not String.IsNullOrEmpty(LCTypeSt) Then
                            If (InStr(Val_Renamed.Value, ",") > 0) Then

                                GGCI.separeVal(Val_Renamed.Value, sepVal1, sepVal2)

                                FieldD = GBasicGBGlobal_definst.GB.SQLConverter.GDatePart(BaseType, Interval(Limit.CriteriaList.Item(Ind).LCType, True), "MAX(" & OperatingField & ")")
                                CriteriaSt = CriteriaSt & CreateSQLLimitationNumeric(Limit.CriteriaList.Item(Ind).Comparison, FieldD, sepVal1) & " AND "

                                ' The second part replaces the value so the final comparison uses
                                ' it against the second interval.
                                Val_Renamed.Value = sepVal2

                            End If

                            FieldD = GBasicGBGlobal_definst.GB.SQLConverter.GDatePart(BaseType, Interval(Limit.CriteriaList.Item(Ind).LCType, False), "MAX(" & OperatingField & ")")
                        Else
                            FieldD = GBasicGBGlobal_definst.GB.SQLConverter.GFormatDate(BaseType, "MAX(" & OperatingField & ")", "dd/mm/yyyy")
                        End If
                    Else
                        ' For limits not about dates the raw maximum is compared with the value
                        ' from MakeQuerySystem.
                        FieldD = "MAX(" & OperatingField & ")"
                    End If

                    If String.IsNullOrEmpty(LCTypeSt) Then
                        Val_Renamed.Value = GBasicGBGlobal_definst.GB.SQLConverter.GFormatDate(BaseType, Val_Renamed.Value, "dd/mm/yyyy")

                    End If

                    CriteriaSt = CriteriaSt & CreateSQLLimitationNumeric(Limit.CriteriaList.Item(Ind).Comparison, FieldD, Val_Renamed.Value) & ")"

                    If NotExists Then
                        CriteriaSt = CriteriaSt & ")"
                    End If
                End If
            Next Ind

            If queryOpenedPar = True Then
                queryOpenedPar = False

                CriteriaSt = CriteriaSt & ") "
            End If
        End If

        MakeQueryLimitMax = CriteriaSt

    End Function

    ''' <summary>
    ''' Builds a filter for a text criterion through GB.CreateSQLLimitation, passing True for
    ''' equality entries and False otherwise. Grouping follows the same bracket rules as
    ''' MakeQueryLimitNumeric.
    ''' </summary>
    Public Function MakeQueryLimit(ByRef Limit As GLimit, ByRef Criteria As ERefCriteriaAdvanced, ByRef Field As String) As String

        Dim Ind, Cpt As Short
        Dim Val_Renamed As New GBasic.GBString
        Dim CriteriaSt As String = ""
        Dim RefCriteria As GRefCriteria
        Dim ExistCriteria As Boolean
        Dim queryOpenedPar As Boolean

        RefCriteria = New GRefCriteria
        ExistCriteria = RefCriteria.Find(Criteria)

        ' Getting the criteria list to find the criteria involved
        If Not Limit.CriteriaList Is Nothing Then
            For Ind = 1 To Limit.CriteriaList.Count
                If Limit.CriteriaList.Item(Ind).Criteria = Criteria Then
                    Cpt = Cpt + 1

                    Val_Renamed.Value = Limit.CriteriaList.Item(Ind).Val.Value
                    ' Single values of criteria whose DataType is not numeric go through
                    ' TranslateLikeCriteria; comma lists and numeric criteria are passed on
                    ' unchanged.
                    If InStr(Val_Renamed.Value, ",") = 0 And RefCriteria.DataType <> EDataType.EDTNum Then
                        Val_Renamed.Value = Val_Renamed.TranslateLikeCriteria(False)
                    End If

                    If Limit.CriteriaList.Item(Ind).Comparison = EComparison.ECEgal Then
                        queryOpenedPar = True
                        If Cpt = 1 Then
                            CriteriaSt = CriteriaSt & " AND ("
                        Else
                            CriteriaSt = CriteriaSt & " OR "
                        End If

                    Else
                        If queryOpenedPar = True Then
                            queryOpenedPar = False

                            CriteriaSt = CriteriaSt & ") "
                        End If

                        CriteriaSt = CriteriaSt & " AND "
                    End If

                    CriteriaSt = CriteriaSt & GBasicGBGlobal_definst.GB.CreateSQLLimitation((Limit.CriteriaList.Item(Ind).Comparison = EComparison.ECEgal), Field, Val_Renamed.Value, False)

                End If
            Next Ind
            If queryOpenedPar = True Then
                queryOpenedPar = False

                CriteriaSt = CriteriaSt & ") "
            End If
        End If

        MakeQueryLimit = CriteriaSt

    End Function

    ''' <summary>
    ''' Text filter that also understands the value NULL, in any case and with surrounding spaces.
    ''' Equality with NULL gives "Field IS NULL" and inequality "Field IS NOT NULL"; with List True
    ''' both instead test Field against '*' through CreateSQLLimitation. A non-equality entry with
    ''' an ordinary value also keeps rows where Field is null.
    ''' </summary>
    Public Function MakeQueryLimitWithNull(ByRef Limit As GLimit, ByRef Criteria As ERefCriteriaAdvanced, ByRef Field As String, Optional ByRef List As Boolean = False) As String

        Dim Ind, Cpt As Short
        Dim Val_Renamed As New GBasic.GBString
        Dim CriteriaSt As String = ""
        Dim queryOpenedPar As Boolean
        Dim Criteria2 As GBasic.GBString
        Dim CriteriaStTmp As String

        ' Getting the criteria list to find the criteria involved

        Criteria2 = New GBasic.GBString
        ' The quoted '*' is the value compared when List is True and the entry value is NULL.
        Criteria2.Value = "'*'"

        If Not Limit.CriteriaList Is Nothing Then
            For Ind = 1 To Limit.CriteriaList.Count
                If Limit.CriteriaList.Item(Ind).Criteria = Criteria Then

                    Cpt = Cpt + 1

                    Val_Renamed.Value = Limit.CriteriaList.Item(Ind).Val.Value
                    ' Only single values are translated; comma lists reach CreateSQLLimitation as
                    ' they are.
                    If InStr(Val_Renamed.Value, ",") = 0 Then

                        Val_Renamed.Value = Val_Renamed.TranslateLikeCriteria(False)

                    End If

                    If Limit.CriteriaList.Item(Ind).Comparison = EComparison.ECEgal Then
                        queryOpenedPar = True
                        If Cpt > 1 Then
                            CriteriaSt = CriteriaSt & " OR "
                        Else
                            CriteriaSt = CriteriaSt & " AND ("
                        End If
                        ' The test reads the raw entry value rather than the translated one, so
                        ' "null" and " NULL " match as well.
                        If Trim(UCase(Limit.CriteriaList.Item(Ind).Val.Value)) = "NULL" Then
                            If Not List Then
                                CriteriaStTmp = Field & " IS NULL "
                            Else
                                CriteriaStTmp = GBasicGBGlobal_definst.GB.CreateSQLLimitation(True, Field, Criteria2.Value, False)
                            End If

                            CriteriaSt = CriteriaSt & CriteriaStTmp
                        Else
                            CriteriaSt = CriteriaSt & GBasicGBGlobal_definst.GB.CreateSQLLimitation(True, Field, Val_Renamed.Value, False)
                        End If
                    Else

                        If queryOpenedPar = True Then
                            queryOpenedPar = False

                            CriteriaSt = CriteriaSt & ")"
                        End If

                        CriteriaSt = CriteriaSt & " AND "
                        If Trim(UCase(Limit.CriteriaList.Item(Ind).Val.Value)) = "NULL" Then
                            If Not List Then
                                CriteriaStTmp = Field & " IS NOT NULL "
                            Else
                                CriteriaStTmp = GBasicGBGlobal_definst.GB.CreateSQLLimitation(False, Field, Criteria2.Value, False)
                            End If

                            CriteriaSt = CriteriaSt & CriteriaStTmp
                        Else
                            ' Wraps the inequality so rows with a null Field still pass, giving
                            ' "(limitation OR F IS NULL)".
                            CriteriaSt = CriteriaSt & "("
                            CriteriaSt = CriteriaSt & GBasicGBGlobal_definst.GB.CreateSQLLimitation(False, Field, Val_Renamed.Value, False)
                            CriteriaSt = CriteriaSt & " OR " & Field & " IS NULL)"
                        End If

                    End If
                End If

            Next Ind
            If queryOpenedPar = True Then

                CriteriaSt = CriteriaSt & " ) "
            End If
        End If

        MakeQueryLimitWithNull = CriteriaSt

    End Function
    ''' <summary>
    ''' Builds " AND Field=literal" for a boolean criterion. The entry value is read with CBool and
    ''' flipped by Xor when the comparison is not equality, so "True" with ECDiff produces the
    ''' literal for False. CriteriaSt is reassigned rather than appended, so the last matching entry
    ''' decides.
    ''' </summary>
    Public Function MakeQueryLimitBoolean(ByRef Limit As GLimit, ByRef Criteria As ERefCriteriaAdvanced, ByRef Field As String) As String

        Dim Ind As Short
        Dim Val_Renamed As New GBasic.GBBoolean
        Dim CriteriaSt As String = ""

        ' Getting the criteria list to find the criteria involved
        If Not Limit.CriteriaList Is Nothing Then
            For Ind = 1 To Limit.CriteriaList.Count

                If Limit.CriteriaList.Item(Ind).Criteria = Criteria Then
                    Val_Renamed.Value = CBool(Limit.CriteriaList.Item(Ind).Val.Value) Xor (Limit.CriteriaList.Item(Ind).Comparison <> EComparison.ECEgal)
                    CriteriaSt = " AND " & Field & "=" & Val_Renamed.VBtoSQL(GGCI.BaseType)


                End If
            Next Ind
        End If

        MakeQueryLimitBoolean = CriteriaSt

    End Function

    ''' <summary>
    ''' Builds the ticket filter from ERCATicket entries. The bracket opens at the first matching
    ''' entry; only equality entries add conditions, joined by OR. If no equality entry is seen, the
    ''' whole string is dropped and an empty string returned.
    ''' </summary>
    Public Function MakeQueryTs(ByRef Limit As GLimit) As String

        Dim Ind, Cpt As Short
        Dim Val_Renamed As New GBasic.GBString
        Dim CriteriaSt As String = ""
        Dim queryOpenedPar As Boolean


        ' Getting the criteria list to find the criteria involved
        If Not Limit.CriteriaList Is Nothing Then
            For Ind = 1 To Limit.CriteriaList.Count
                If Limit.CriteriaList.Item(Ind).Criteria = ERefCriteriaAdvanced.ERCATicket Then

                    'Add a new criteria in the query if involved
                    Cpt = Cpt + 1

                    If Cpt = 1 Then
                        CriteriaSt = CriteriaSt & " AND ("
                    End If

                    If Limit.CriteriaList.Item(Ind).Comparison = EComparison.ECEgal Then
                        If queryOpenedPar Then
                            CriteriaSt = CriteriaSt & " OR "
                        End If

                        Val_Renamed.Value = Limit.CriteriaList.Item(Ind).Val.Value
                        ' InStr returns a position, so any comma (position above zero) counts as
                        ' True here.
                        If InStr(Val_Renamed.Value, ",") Then
                            'Add the criteria directly. 78,45,76,45,97 for exemple
                            CriteriaSt = CriteriaSt & " Code IN ( " & GBasicGBGlobal_definst.GB.PrepareTicketEnumCriteria(Val_Renamed.Value) & ")"
                        Else
                            ' A single value keeps only its first three characters before
                            ' like-translation and is matched against
                            ' ClientSaleOperation.TicketCode.
                            Val_Renamed.Value = Mid(Val_Renamed.Value, 1, 3)
                            Val_Renamed.Value = Val_Renamed.TranslateLikeCriteria(False)
                            CriteriaSt = CriteriaSt & GBasicGBGlobal_definst.GB.CreateSQLLimitation(True, "ClientSaleOperation.TicketCode ", Val_Renamed.Value, False)
                        End If

                        queryOpenedPar = True
                    End If
                End If
            Next Ind

            If Cpt > 0 Then
                CriteriaSt = CriteriaSt & ")"
            End If
        End If

        If queryOpenedPar Then
            MakeQueryTs = CriteriaSt
        Else
            MakeQueryTs = String.Empty
        End If


    End Function
    ''' <summary>
    ''' Ticket filter on Table for ERCATicket and ERCAOrderTicket entries. A single value splits
    ''' into a three-character ticket code and a usage taken from the fourth character on; a comma
    ''' list is compared against code plus two-digit usage. Equality entries are OR-ed in one
    ''' bracket, other entries are negated and AND-ed.
    ''' </summary>
    Public Function MakeQueryTicketLimit(ByRef Limit As GLimit, ByRef Table As String) As String

        Dim Ind, Cpt As Short
        Dim Val_Renamed As New GBasic.GBString
        Dim Val2 As New GBasic.GBString
        Dim CriteriaSt As String = ""
        Dim queryOpenedPar As Boolean


        ' Getting the criteria list to find the criteria involved
        If Not Limit.CriteriaList Is Nothing Then
            For Ind = 1 To Limit.CriteriaList.Count
                If (Limit.CriteriaList.Item(Ind).Criteria = ERefCriteriaAdvanced.ERCATicket Or Limit.CriteriaList.Item(Ind).Criteria = ERefCriteriaAdvanced.ERCAOrderTicket) Then

                    'Add a new criteria in the query if involved
                    Cpt = Cpt + 1

                    Val_Renamed.Value = Limit.CriteriaList.Item(Ind).Val.Value

                    If InStr(Val_Renamed.Value, ",") = 0 Then
                        ' Example: "ABC05" gives code "ABC" and usage text "05"; Val2 is read only
                        ' on the single-value path that sets it here.
                        Val2.Value = Mid(Val_Renamed.Value, 4)
                        Val_Renamed.Value = Mid(Val_Renamed.Value, 1, 3)
                        Val_Renamed.Value = Val_Renamed.TranslateLikeCriteria(False)

                    End If

                    If Limit.CriteriaList.Item(Ind).Comparison = EComparison.ECEgal Then
                        queryOpenedPar = True
                        If Cpt = 1 Then
                            CriteriaSt = CriteriaSt & " AND ( "
                        Else
                            CriteriaSt = CriteriaSt & " OR "
                        End If
                        If InStr(Val_Renamed.Value, ",") = 0 Then
                            ' The usage condition is added only when the suffix is numeric, so
                            ' "ABC05" yields "( code limitation AND T.TicketUsage =5 ) " while
                            ' "ABC" alone tests the code only.
                            If Trim(Val2.Value) <> "" And IsNumeric(Trim(Val2.Value)) Then
                                CriteriaSt = CriteriaSt & " ( "
                                CriteriaSt = CriteriaSt & GBasicGBGlobal_definst.GB.CreateSQLLimitation(True, Table & ".TicketCode", Val_Renamed.Value, False)
                                CriteriaSt = CriteriaSt & " AND " & Table & ".TicketUsage =" & CShort(Val2.Value) & " ) "
                            Else
                                CriteriaSt = CriteriaSt & GBasicGBGlobal_definst.GB.CreateSQLLimitation(True, Table & ".TicketCode", Val_Renamed.Value, False)
                            End If
                        Else
                            ' Right('0'+usage,2) zero-pads the usage to two digits, e.g. 5 becomes
                            ' "05", so the concatenation lines up with list items such as "ABC05".
                            CriteriaSt = CriteriaSt & " " & Table & ".TicketCode+Right('0'+Cstr(" & Table & ".TicketUsage),2) IN ( " & GBasicGBGlobal_definst.GB.PrepareEnumCriteria(Val_Renamed.Value) & ")"
                        End If
                    Else
                        If queryOpenedPar Then
                            CriteriaSt = CriteriaSt & " ) "
                            queryOpenedPar = False
                        End If

                        If InStr(Val_Renamed.Value, ",") = 0 Then
                            If Trim(Val2.Value) <> "" And IsNumeric(Trim(Val2.Value)) Then
                                ' Negates the combined code-and-usage test, so only that exact
                                ' code with that usage is excluded.
                                CriteriaSt = CriteriaSt & " AND ( NOT ( "
                                CriteriaSt = CriteriaSt & GBasicGBGlobal_definst.GB.CreateSQLLimitation(True, Table & ".TicketCode", Val_Renamed.Value, False)
                                CriteriaSt = CriteriaSt & " AND " & Table & ".TicketUsage =" & CShort(Val2.Value) & " ) ) "
                            Else
                                CriteriaSt = CriteriaSt & " AND " & GBasicGBGlobal_definst.GB.CreateSQLLimitation(False, Table & ".TicketCode", Val_Renamed.Value, False)
                            End If
                        Else
                            CriteriaSt = CriteriaSt & " AND " & Table & ".TicketCode+Right('0'+Cstr(" & Table & ".TicketUsage),2) NOT IN ( " & GBasicGBGlobal_definst.GB.PrepareEnumCriteria(Val_Renamed.Value) & ")"
                        End If
                    End If


                End If
            Next Ind

            If queryOpenedPar Then
                CriteriaSt = CriteriaSt & " ) "
            End If
        End If

        MakeQueryTicketLimit = CriteriaSt

    End Function
    ''' <summary>
    ''' Each entry adds "Field IN(SELECT Field FROM Table GROUP BY Field HAVING COUNT(*) op n)",
    ''' keeping values of Field whose row count satisfies the comparison. NotExists wraps it as in
    ''' MakeQueryLimitMax, and the bracket rules match the other builders.
    ''' </summary>
    Public Function MakeQueryLimitCount(ByRef Limit As GLimit, ByRef Criteria As ERefCriteriaAdvanced, ByRef Table As String, ByRef Field As String, Optional ByRef NotExists As Boolean = False) As String

        Dim Ind, Cpt As Short
        Dim Val_Renamed As New GBasic.GBString
        Dim CriteriaSt As String = ""
        Dim RefCriteria As GRefCriteria
        Dim ExistCriteria As Boolean
        Dim queryOpenedPar As Boolean
        RefCriteria = New GRefCriteria
        ExistCriteria = RefCriteria.Find(Criteria)

        ' Getting the criteria list to find the criteria involved
        If Not Limit.CriteriaList Is Nothing Then
            For Ind = 1 To Limit.CriteriaList.Count
                If Limit.CriteriaList.Item(Ind).Criteria = Criteria Then
                    Cpt = Cpt + 1

                    Val_Renamed.Value = Limit.CriteriaList.Item(Ind).Val.Value

                    If Limit.CriteriaList.Item(Ind).Comparison = EComparison.ECEgal Then
                        queryOpenedPar = True

                        If Cpt = 1 Then
                            CriteriaSt = CriteriaSt & " AND ("
                        Else
                            CriteriaSt = CriteriaSt & " OR "
                        End If
                    Else
                        If queryOpenedPar Then
                            queryOpenedPar = False

                            CriteriaSt = CriteriaSt & ") "
                        End If

                        CriteriaSt = CriteriaSt & " AND "
                    End If

                    If NotExists Then
                        CriteriaSt = CriteriaSt & " NOT EXISTS (SELECT " & Field & " FROM " & Table & " WHERE "
                    End If
                    CriteriaSt = CriteriaSt & Field & " IN(" _
                                        & "SELECT " & Field & " FROM " & Table _
                                        & " GROUP BY " & Field _
                                        & " HAVING "

                    ' The threshold goes through NumericSQLValue, so a non-numeric value becomes
                    ' NULL.
                    CriteriaSt = CriteriaSt & CreateSQLLimitationNumeric(Limit.CriteriaList.Item(Ind).Comparison, "COUNT(*)", NumericSQLValue(Val_Renamed.Value)) & ")"

                    If NotExists Then
                        CriteriaSt = CriteriaSt & ")"
                    End If

                End If
            Next Ind

            If queryOpenedPar Then
                queryOpenedPar = False

                CriteriaSt = CriteriaSt & ") "
            End If
        End If

        MakeQueryLimitCount = CriteriaSt
    End Function
    ''' <summary>
    ''' Same shape as MakeQueryLimitCount, but the HAVING clause compares a SUM chosen by criterion:
    ''' weighted units for ERCASummonBoughtTime, Quantity for ERCAEMilesAmount and Amount for every
    ''' other criterion.
    ''' </summary>
    Public Function MakeQueryLimitSum(ByRef Limit As GLimit, ByRef Criteria As ERefCriteriaAdvanced, ByRef Table As String, ByRef Field As String, Optional ByRef NotExists As Boolean = False) As String

        Dim Ind, Cpt As Short
        Dim Val_Renamed As New GBasic.GBString
        Dim CriteriaSt As String = ""
        Dim RefCriteria As GRefCriteria
        Dim ExistCriteria As Boolean
        Dim queryOpenedPar As Boolean

        RefCriteria = New GRefCriteria
        ExistCriteria = RefCriteria.Find(Criteria)

        ' Getting the criteria list to find the criteria involved
        If Not Limit.CriteriaList Is Nothing Then
            For Ind = 1 To Limit.CriteriaList.Count
                If Limit.CriteriaList.Item(Ind).Criteria = Criteria Then
                    Cpt = Cpt + 1

                    Val_Renamed.Value = Limit.CriteriaList.Item(Ind).Val.Value

                    If Limit.CriteriaList.Item(Ind).Comparison = EComparison.ECEgal Then
                        queryOpenedPar = True
                        If Cpt = 1 Then
                            CriteriaSt = CriteriaSt & " AND ("
                        Else
                            CriteriaSt = CriteriaSt & " OR "
                        End If
                    Else
                        If queryOpenedPar Then
                            queryOpenedPar = False

                            CriteriaSt = CriteriaSt & ") "
                        End If

                        CriteriaSt = CriteriaSt & " AND "
                    End If

                    If NotExists Then
                        CriteriaSt = CriteriaSt & " NOT EXISTS (SELECT " & Field & " FROM " & Table & " WHERE "
                    End If

                    ' Joins tmpUnitValues on company and on the one-character GMid of TicketCode
                    ' from position 3, restricted to the unit given by the entry's LCType, and
                    ' sums NumberOfRefUnit*TicketUsage*TicketQuantity.
                    If Criteria = ERefCriteriaAdvanced.ERCASummonBoughtTime Then
                        CriteriaSt = CriteriaSt & Field & " IN(" _
                              & "SELECT DISTINCT " & Field & " FROM " & Table & ",tmpUnitValues"
                        CriteriaSt = CriteriaSt & " WHERE " & Table & ".CompanyCode=tmpUnitValues.CompanyCode"
                        CriteriaSt = CriteriaSt & " AND " & GBasicGBGlobal_definst.GB.SQLConverter.GMid(GGCI.BaseType, Table & ".TicketCode", 3, 1)

                        CriteriaSt = CriteriaSt & "=tmpUnitValues.Code AND tmpUnitValues.RefUnit=" & CStr(Limit.CriteriaList.Item(Ind).LCType)
                        CriteriaSt = CriteriaSt & " GROUP BY " & Field & " HAVING "
                        CriteriaSt = CriteriaSt & CreateSQLLimitationNumeric(Limit.CriteriaList.Item(Ind).Comparison, "SUM(tmpUnitValues.NumberOfRefUnit*" & Table & ".TicketUsage*" & Table & ".TicketQuantity)", NumericSQLValue(Val_Renamed.Value)) & ")"
                    ElseIf Criteria = ERefCriteriaAdvanced.ERCAEMilesAmount Then
                        CriteriaSt = CriteriaSt & Field & " IN(" _
                              & "SELECT DISTINCT " & Field & " FROM " & Table _
                              & " GROUP BY " & Field _
                              & " HAVING "
                        CriteriaSt = CriteriaSt & CreateSQLLimitationNumeric(Limit.CriteriaList.Item(Ind).Comparison, "SUM(" & Table & ".Quantity)", NumericSQLValue(Val_Renamed.Value)) & ")"

                    Else
                        CriteriaSt = CriteriaSt & Field & " IN(" _
                                              & "SELECT DISTINCT " & Field & " FROM " & Table _
                                              & " GROUP BY " & Field _
                                              & " HAVING "
                        CriteriaSt = CriteriaSt & CreateSQLLimitationNumeric(Limit.CriteriaList.Item(Ind).Comparison, "SUM(" & Table & ".Amount)", NumericSQLValue(Val_Renamed.Value)) & ")"
                    End If

                    If NotExists Then
                        CriteriaSt = CriteriaSt & ")"
                    End If

                End If
            Next Ind

            If queryOpenedPar Then
                queryOpenedPar = False

                CriteriaSt = CriteriaSt & ") "
            End If
        End If

        MakeQueryLimitSum = CriteriaSt

    End Function
    ''' <summary>
    ''' Maps a criteria type to a date-part interval: "yyyy", "m" or "d" for year, month and day;
    ''' for pairs, first selects the first part, e.g. ELCTDayMonth gives "d" with first True and "m"
    ''' otherwise. Any other type returns an empty string, which MakeQueryLimitMax treats as a full
    ''' date.
    ''' </summary>
    Private Function Interval(ByRef LCType As ELimitCriteriaType, Optional ByRef first As Boolean = False) As String
        Dim IntervalTemp As String = String.Empty

        If LCType = ELimitCriteriaType.ELCTYear Then
            IntervalTemp = "yyyy"
        End If
        If LCType = ELimitCriteriaType.ELCTMonth Then
            IntervalTemp = "m"
        End If
        If LCType = ELimitCriteriaType.ELCTDay Then
            IntervalTemp = "d"
        End If
        If LCType = ELimitCriteriaType.ELCTDayMonth Then

            If first Then
                IntervalTemp = "d"
            Else
                IntervalTemp = "m"
            End If
        End If
        If LCType = ELimitCriteriaType.ELCTDayYear Then
            If first Then
                IntervalTemp = "d"
            Else
                IntervalTemp = "yyyy"
            End If

        End If

        If LCType = ELimitCriteriaType.ELCTMonthYear Then
            If first Then
                IntervalTemp = "m"
            Else
                IntervalTemp = "yyyy"
            End If
        End If
        Interval = IntervalTemp
    End Function
End Class
