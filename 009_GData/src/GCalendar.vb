Option Strict Off
Option Explicit On
Imports GBasic
Imports GDevice

''' <summary>
''' Calendar record with period types. Fields are created by their As New declarations, so the
''' constructor has nothing to allocate and no defaults are applied.
''' </summary>
Public Class GCalendar
    'UPGRADE_NOTE: mvarUpdateDate returns a non-default value attribute.Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="DCD67285-F98A-475E-89A3-1BD6736E20BE"'
    Private mvarUpdateDate As New GBasic.GBDate 'temp storage of property Updatedate
    'UPGRADE_NOTE: mvarInsertDate returns a non-default value attribute.Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="DCD67285-F98A-475E-89A3-1BD6736E20BE"'
    Private mvarInsertDate As New GBasic.GBDate 'temp storage of property InsertDate
    'UPGRADE_NOTE: mvarCompanyCode returns a non-default value attribute.Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="DCD67285-F98A-475E-89A3-1BD6736E20BE"'
    Private mvarCompanyCode As New GBasic.GBString 'temp storage of property CompanyCode
    'UPGRADE_NOTE: mvarCode returns a non-default value attribute.Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="DCD67285-F98A-475E-89A3-1BD6736E20BE"'
    Private mvarCode As New GBasic.GBString 'temp storage of property Code
    'UPGRADE_NOTE: mvarLabel returns a non-default value attribute.Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="DCD67285-F98A-475E-89A3-1BD6736E20BE"'
    Private mvarLabel As New GBasic.GBString 'temp storage of property Label
    Private mvarStatus As Byte 'temp storage of property status
    Private mvarCType As GDeclaration.ECalendarType 'temp storage of property type
    'UPGRADE_NOTE: mvarPeriodType_Code returns a non-default value attribute.Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="DCD67285-F98A-475E-89A3-1BD6736E20BE"'
    Private mvarPeriodType_Code As New GBasic.GBString
    'UPGRADE_NOTE: mvarExternalRef returns a non-default value attribute.Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="DCD67285-F98A-475E-89A3-1BD6736E20BE"'
    Private mvarExternalRef As New GBasic.GBString 'local copy

    ''' <summary>
    ''' Lists calendars of one type for the company's configuration, ordered by code then company
    ''' code. A type whose value is 2 adds " AND Type=2".
    ''' </summary>
    Public Shared Function MakeItemList(ByVal Company As GCompany, ByVal Type As GDeclaration.ECalendarType) As GBasic.GItemList
        Dim query As String
        query = " SELECT Code, CompanyCode, Label"
        query = query & " FROM Calendar"
        ' Everything after the column name comes from ConfigCodeToSQLEgal, so its text must start
        ' with the comparison itself. Each fragment starts with a space to keep words apart.
        query = query & " WHERE CompanyCode" & Company.ConfigCodeToSQLEgal(True)
        query = query & " AND Type=" & CInt(Type)
        query = query & " ORDER BY Code,CompanyCode"
        ' The column names must match those in the SELECT above.
        MakeItemList = GGData.MakeItemList(True, Company.IsOtherConfigSuppliers(), query, "Code", "CompanyCode", "Label")
    End Function

    Public Property ExternalRef() As GBasic.GBString
        Set(ByVal Value As GBasic.GBString)
            mvarExternalRef = Value
        End Set
        'UPGRADE_NOTE: READ has been upgraded to support the Property Get code. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="A9E4979A-37FA-4718-9994-97DD76ED70A7"'
        Get
            ExternalRef = mvarExternalRef
        End Get
    End Property

    Public Property PeriodType_Code() As GBasic.GBString
        'UPGRADE_NOTE: READ has been upgraded to support the Property Get code. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="A9E4979A-37FA-4718-9994-97DD76ED70A7"'
        Get
            PeriodType_Code = mvarPeriodType_Code
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarPeriodType_Code = Value
        End Set
    End Property

    ''' <summary>
    ''' Brackets are needed because CType is a Visual Basic keyword.
    ''' </summary>
    Public Property [CType]() As GDeclaration.ECalendarType
        'UPGRADE_NOTE: READ has been upgraded to support the Property Get code. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="A9E4979A-37FA-4718-9994-97DD76ED70A7"'
        Get
            [CType] = mvarCType
        End Get
        Set(ByVal Value As GDeclaration.ECalendarType)
            mvarCType = Value
        End Set
    End Property
	
    Public Property Status() As Byte
        'UPGRADE_NOTE: READ has been upgraded to support the Property Get code. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="A9E4979A-37FA-4718-9994-97DD76ED70A7"'
        Get
            Status = mvarStatus
        End Get
        Set(ByVal Value As Byte)
            mvarStatus = Value
        End Set
    End Property
	
    Public Property Label() As GBasic.GBString
        Set(ByVal Value As GBasic.GBString)
            mvarLabel = Value
        End Set
        'UPGRADE_NOTE: READ has been upgraded to support the Property Get code. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="A9E4979A-37FA-4718-9994-97DD76ED70A7"'
        Get
            Label = mvarLabel
        End Get
    End Property
	
    Public Property Code() As GBasic.GBString
        Set(ByVal Value As GBasic.GBString)
            mvarCode = Value
        End Set
        'UPGRADE_NOTE: READ has been upgraded to support the Property Get code. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="A9E4979A-37FA-4718-9994-97DD76ED70A7"'
        Get
            Code = mvarCode
        End Get
    End Property
	
    Public Property CompanyCode() As GBasic.GBString
        'UPGRADE_NOTE: READ has been upgraded to support the Property Get code. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="A9E4979A-37FA-4718-9994-97DD76ED70A7"'
        Get
            CompanyCode = mvarCompanyCode
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarCompanyCode = Value
        End Set
    End Property
	
    Public Property InsertDate() As GBasic.GBDate
        'UPGRADE_NOTE: READ has been upgraded to support the Property Get code. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="A9E4979A-37FA-4718-9994-97DD76ED70A7"'
        Get
            InsertDate = mvarInsertDate
        End Get
        Set(ByVal Value As GBasic.GBDate)
            mvarInsertDate = Value
        End Set
    End Property
	
    Public Property UpdateDate() As GBasic.GBDate
        'UPGRADE_NOTE: READ has been upgraded to support the Property Get code. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="A9E4979A-37FA-4718-9994-97DD76ED70A7"'
        Get
            UpdateDate = mvarUpdateDate
        End Get
        Set(ByVal Value As GBasic.GBDate)
            mvarUpdateDate = Value
        End Set
    End Property
	
    ''' <summary>
    ''' CopyCalendar must not be Nothing, since ValidateCopyPeriods reads its type. Only the
    ''' calendar types are compared before MPlanning.CopyPeriods runs.
    ''' </summary>
    Public Function CopyPeriods(ByRef CopyCalendar As GCalendar, ByRef GCommit As Boolean) As Boolean
        Dim Strresult As Boolean
        Dim result As Boolean
        Strresult = ValidateCopyPeriods(CopyCalendar)
        result = Strresult
        If Strresult = True Then
            result = MPlanning.CopyPeriods(Me, CopyCalendar, GCommit)
        End If
        CopyPeriods = result
    End Function
	
	
    ''' <summary>
    ''' Returns False without calling MPlanning when a mandatory field is missing. InsertDate is not
    ''' set on this path.
    ''' </summary>
    Public Function AddNew(ByRef GCommit As Boolean) As Boolean
        Dim valid As Boolean
        Dim result As Boolean
        valid = ValidateAddNew
        result = valid
        If valid Then
            result = MPlanning.AddNewCalendar(Me, GCommit)
        End If
        AddNew = result
    End Function

    ''' <summary>
    ''' ValidateDelete always returns True, so the request always reaches MPlanning.DeleteCalendar.
    ''' </summary>
    Public Function Delete(ByRef GCommit As Boolean) As Boolean
        Dim Strresult As Boolean
        Dim result As Boolean
        Strresult = ValidateDelete
        result = Strresult
        If Strresult Then
            result = MPlanning.DeleteCalendar(Me, GCommit)
        End If
        Delete = result
    End Function
	
    ''' <summary>
    ''' A successful check stamps UpdateDate before MPlanning.UpdateCalendar runs. If that call then
    ''' fails, the new date stays on the object.
    ''' </summary>
    Public Function Update(ByRef GCommit As Boolean) As Boolean
        Dim Strresult As Boolean
        Dim result As Boolean
        Strresult = ValidateUpdate
        result = Strresult
        If Strresult = True Then
            result = MPlanning.UpdateCalendar(Me, GCommit)
        End If
        Update = result
    End Function
	
    Public Shared Function FindByExternalRef(ByVal ExternalRef As GBasic.GBString) As GGenericCollection(Of GCalendar)
        Return GGlobal.MPlanning.FindCalendarByExternalRef(ExternalRef)

    End Function

    ''' <summary>
    ''' No validation step. Goes straight to MPlanning for this calendar.
    ''' </summary>
    Public Function DeleteAllPeriodTypes(ByRef GCommit As Boolean) As Boolean
        DeleteAllPeriodTypes = MPlanning.DeleteAllPeriodTypes(Me, GCommit)
    End Function
	
    ''' <summary>
    ''' The result and PeriodType come from MPlanning.FindPeriodTypeWithDate.
    ''' </summary>
    Public Function FindPeriodType(ByRef DateValidity As GBasic.GBDate, ByRef PeriodType As GPeriodType) As Boolean
        FindPeriodType = MPlanning.FindPeriodTypeWithDate(Me, DateValidity, PeriodType)
    End Function
	
    Public Function FindProrataPeriodType(ByRef StartDate As GBDate, ByRef PeriodType As GPeriodType, ByRef NbUnit As Short, ByRef Prorata As Short, ByRef [Interval] As String) As Boolean
        FindProrataPeriodType = MPlanning.FindProrataPeriodTypeWithDate(Me, StartDate, PeriodType, NbUnit, Prorata, [Interval])
    End Function
	
    ''' <summary>
    ''' Implicit members take 0 to 3 in order. EValidateDeleteBed is pinned at 7, so inserting
    ''' members before it does not move it.
    ''' </summary>
    Private Enum Error_Renamed
        EMandatoryCompanyCode
        EMandatoryCode
        EMandatoryLabel
        EMandatoryType
        EValidateDeleteBed = 7
    End Enum
	
    ''' <summary>
    ''' Same first-failure order as the other records, followed by a check that a calendar type has
    ''' been chosen.
    ''' </summary>
    Private Function Mandatory() As Boolean
        Dim result As Boolean
        result = True
        If mvarCompanyCode.Value = "" Then
            GGlobal.GDI.Error.Init(GGlobal.MMessage, 31, Error_Renamed.EMandatoryCompanyCode, GBasic.GDeclaration.EErrorLevel.ELError, "GCalendar", "Mandatory")
            'mandatory company code
            result = False
        End If
        If result And mvarCode.Value = "" Then
            GGlobal.GDI.Error.Init(GGlobal.MMessage, 31, Error_Renamed.EMandatoryCode, GBasic.GDeclaration.EErrorLevel.ELError, "GCalendar", "Mandatory")
            'mandatory code
            result = False
        End If
        If result And mvarLabel.Value = "" Then
            GGlobal.GDI.Error.Init(GGlobal.MMessage, 31, Error_Renamed.EMandatoryLabel, GBasic.GDeclaration.EErrorLevel.ELError, "GCalendar", "Mandatory")
            'mandatory label
            result = False
        End If
        ' ECATNone counts as no type, so a calendar cannot be saved without one.
        If result And mvarCType = GDeclaration.ECalendarType.ECATNone Then
            GGlobal.GDI.Error.Init(GGlobal.MMessage, 31, Error_Renamed.EMandatoryType, GBasic.GDeclaration.EErrorLevel.ELError, "GCalendar", "Mandatory")
            'mandatory type
            result = False
        End If
        Mandatory = result
    End Function
	
	
    Private Function ValidateDelete() As Boolean

        'no validation
        ValidateDelete = True
    End Function
	
    Private Function ValidateCopyPeriods(ByRef CopyCalendar As GCalendar) As Boolean
        Dim result As Boolean

        result = True
        If CopyCalendar.CType <> mvarCType Then
            ' Reported as plain text rather than a numbered error from group 31.
            GGlobal.GDI.Error.InitWithString("Calendar types are different", GBasic.GDeclaration.EErrorLevel.ELError, "GCalendar", "Mandatory")
            result = False
        End If
        ValidateCopyPeriods = result
    End Function
	
    ''' <summary>
    ''' UpdateDate is set only when the mandatory check passes, so a rejected update leaves the
    ''' stored date unchanged.
    ''' </summary>
    Private Function ValidateUpdate() As Boolean
        Dim result As Boolean
        result = Mandatory
        If result Then
            UpdateDate.Value = Now
        End If
        ValidateUpdate = result
    End Function
	
    Private Function ValidateAddNew() As Boolean
        ValidateAddNew = Mandatory
    End Function
	
    Public Sub New()
        MyBase.New()

    End Sub

End Class
