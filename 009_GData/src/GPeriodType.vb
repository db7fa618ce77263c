' Holds one period-type record (company, code, label, calendar code and type, external reference)
' and stores it through MPlanning. AddNew, Update and Delete each run a private validation first
' and call the matching MPlanning routine only when it passes, handing GCommit on by reference.
' Add and update need the four text keys to be non-empty and then check the referenced calendar,
' while delete checks only the calendar. Failures are reported through GDI.Error.Init rather than
' by exceptions. The shared helpers build lookups and item lists without needing an instance.
Option Strict Off
Option Explicit On

Public Class GPeriodType
	
    Private Const MyDomain As GDeclaration.EGDDomain = GDeclaration.EGDDomain.EGDDGPeriodType
	
	Private mvarCompanyCode As New GBasic.GBString
	Private mvarCode As New GBasic.GBString
	Private mvarLabel As New GBasic.GBString
	Private mvarCalendar_Code As New GBasic.GBString
	Private mvarCalendar_Type As GDeclaration.ECalendarType
    Private mvarExternalRef As New GBasic.GBString
    Public Property ExternalRef() As GBasic.GBString
        Get
            Return mvarExternalRef
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarExternalRef = Value
        End Set
    End Property

    Public Property Calendar_Code() As GBasic.GBString
        Get
            Calendar_Code = mvarCalendar_Code
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarCalendar_Code = Value
        End Set
    End Property
    Public Property Calendar_Type() As GDeclaration.ECalendarType
        Get
            Calendar_Type = mvarCalendar_Type
        End Get
        Set(ByVal Value As GDeclaration.ECalendarType)
            mvarCalendar_Type = Value
        End Set
    End Property
    Public Property Label() As GBasic.GBString
        Get
            Label = mvarLabel
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarLabel = Value
        End Set
    End Property

    Public Property Code() As GBasic.GBString
        Get
            Code = mvarCode
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarCode = Value
        End Set
    End Property

    Public Property CompanyCode() As GBasic.GBString
        Get
            CompanyCode = mvarCompanyCode
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarCompanyCode = Value
        End Set
    End Property



    ''' <summary>
    ''' Returns False without touching the store when validation fails; otherwise the result is
    ''' whatever MPlanning.AddNewPeriodType reports.
    ''' </summary>
    Public Function AddNew(ByRef GCommit As Boolean) As Boolean
        AddNew = ValidateAddNew()
        If AddNew Then
            AddNew = MPlanning.AddNewPeriodType(Me, GCommit)
        End If
    End Function


    ''' <summary>
    ''' Unlike AddNew and Update, deletion skips the mandatory-field check and validates only the
    ''' calendar, so a record with an empty label can still be deleted.
    ''' </summary>
    Public Function Delete(ByRef GCommit As Boolean) As Boolean
        Delete = ValidateDelete
        If Delete Then
            Delete = MPlanning.DeletePeriodType(Me, GCommit)
        End If
    End Function

    ''' <summary>
    ''' Goes straight to MPlanning with no validation step.
    ''' </summary>
    Public Function DeleteAllPeriod(ByRef GCommit As Boolean) As Boolean
        DeleteAllPeriod = MPlanning.DeleteAllPeriod(Me, GCommit)
    End Function

    Public Shared Function FindByExternalRef(ByVal ExternalRef As GBasic.GBString) As GBasic.GGenericCollection(Of GPeriodType)
        FindByExternalRef = MPlanning.FindPeriodTypeByExternalRef(ExternalRef)
    End Function

    ''' <summary>
    ''' Builds a WHERE clause that filters PeriodType rows on calendar code, calendar type and
    ''' company, then passes it to GItemList.MakeDefaultListCodeAndCompany. The calendar type is
    ''' written as its integer value, so a type whose enum value is 2 yields " AND Calendar_Type=2".
    ''' </summary>
    Public Shared Function MakeItemList(ByVal CompanyCode As GBasic.GBString, ByVal CalendarCode As GBasic.GBString, ByVal CalendarType As GDeclaration.ECalendarType) As GBasic.GItemList
        ' Each VBtoSQLEgal result is appended right after the column name with no operator in
        ' between, so the comparison text comes from VBtoSQLEgal itself.
        Dim SQLSelect As String = "WHERE Calendar_Code" & CalendarCode.VBtoSQLEgal
        SQLSelect = SQLSelect & " AND Calendar_Type=" & CInt(CalendarType)
        SQLSelect = SQLSelect & " AND CompanyCode" & CompanyCode.VBtoSQLEgal
        MakeItemList = GBasic.GItemList.MakeDefaultListCodeAndCompany(MDB, False, "PeriodType", SQLSelect)
    End Function

    Public Function FindFirstPeriod(ByRef Period As GData.GPeriod) As Boolean
        FindFirstPeriod = MPlanning.FindFirstPeriod(Me, Period)
    End Function

    ''' <summary>
    ''' Only Period is handed on, not this record, so which period comes next is decided from the
    ''' Period argument alone.
    ''' </summary>
    Public Function FindNextPeriod(ByRef Period As GData.GPeriod) As Boolean
        FindNextPeriod = MPlanning.FindNextPeriod(Period)
    End Function

    Public Function Update(ByRef GCommit As Boolean) As Boolean
        Update = ValidateUpdate
        If Update Then
            Update = MPlanning.UpdatePeriodType(Me, GCommit)
        End If
    End Function

    ''' <summary>
    ''' Checks company code, code, label and calendar code in that order and stops at the first
    ''' empty one, so each call raises at most one error. Calendar type is not checked here.
    ''' </summary>
    Private Function Mandatory() As Boolean
        Mandatory = True
        If mvarCompanyCode.Value = "" Then
            GDI.Error.Init(MMessage, 32, Error_Renamed.EMandatoryCompanyCode, GBasic.GDeclaration.EErrorLevel.ELError, _
            "GPeriodType", "Mandatory", "", "", 0, "")
            Mandatory = False
        End If
        If Mandatory Then
            If mvarCode.Value = "" Then
                GDI.Error.Init(MMessage, 32, Error_Renamed.EMandatoryCode, GBasic.GDeclaration.EErrorLevel.ELError, _
                "GPeriodType", "Mandatory", "", "", 0, "")
                Mandatory = False
            End If
        End If
        If Mandatory Then
            If mvarLabel.Value = "" Then
                GDI.Error.Init(MMessage, 32, Error_Renamed.EMandatoryLabel, GBasic.GDeclaration.EErrorLevel.ELError, _
                "GPeriodType", "Mandatory", "", "", 0, "")
                Mandatory = False
            End If
        End If
        If Mandatory Then
            If mvarCalendar_Code.Value = "" Then
                GDI.Error.Init(MMessage, 32, Error_Renamed.EMandatoryCalendarCode, GBasic.GDeclaration.EErrorLevel.ELError, _
                "GPeriodType", "Mandatory", "", "", 0, "")
                Mandatory = False
            End If
        End If
    End Function

    Private Enum Error_Renamed
        EMandatoryCompanyCode = 0
        EMandatoryCode = 1
        EMandatoryLabel = 2
        EMandatoryCalendarCode = 3
        EPeriodTypeImpossible = 4
        EValidateDeleteBed = 6
    End Enum

    Private Function ValidateDelete() As Boolean
        ValidateDelete = ValidateCalendar()
    End Function



    Private Function ValidateUpdate() As Boolean
        ValidateUpdate = Mandatory
        If ValidateUpdate Then
            ValidateUpdate = ValidateCalendar()
        End If
    End Function

    Private Function ValidateAddNew() As Boolean
        ValidateAddNew = Mandatory()
        If ValidateAddNew Then
            ValidateAddNew = ValidateCalendar()
        End If
    End Function

    ''' <summary>
    ''' The result starts as whatever FindCalendar returns and is then forced to False when the
    ''' calendar is of activity or sale type, so a period type cannot be attached to those
    ''' calendars.
    ''' </summary>
    Private Function ValidateCalendar() As Boolean
        Dim Calendar As GCalendar
        Calendar = New GCalendar
        ValidateCalendar = MPlanning.FindCalendar(mvarCompanyCode, mvarCalendar_Code, mvarCalendar_Type, Calendar)
        ' This test runs even when FindCalendar fails, and then reads CType from the freshly
        ' constructed GCalendar. The error detail joins company and calendar code with a space, so
        ' "C1" and "CAL" give "C1 CAL".
        If Calendar.CType = GDeclaration.ECalendarType.ECATActivity Or Calendar.CType = GDeclaration.ECalendarType.ECATSale Then
            GDI.Error.Init(MMessage, 32, Error_Renamed.EPeriodTypeImpossible, _
            GBasic.GDeclaration.EErrorLevel.ELError, "GPeriodType", "ValidateCalendar", _
            mvarCompanyCode.Value & " " & mvarCalendar_Code.Value, "", 0, "")
            ValidateCalendar = False
        End If
    End Function

    Public Sub New()
        Class_Initialize_Renamed()
    End Sub

    ''' <summary>
    ''' Sets every text key to empty and the calendar type to ECATNone, so a new instance fails
    ''' Mandatory until company code, code, label and calendar code are filled in.
    ''' </summary>
    Private Sub Class_Initialize_Renamed()
        mvarCompanyCode.Value = ""
        mvarCode.Value = ""
        mvarLabel.Value = ""
        mvarCalendar_Code.Value = ""
        mvarCalendar_Type = GDeclaration.ECalendarType.ECATNone
    End Sub

End Class
