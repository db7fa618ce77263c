' Represents one calendar period of a company and hands storage to GGLobal.MPlanning. AddNew first
' assigns InternalRef from the global counter, then runs Mandatory. Mandatory requires the
' company, calendar and period type codes and both dates. Update runs Mandatory only, and Delete
' runs no checks. The constructor sets both dates to the current time, so the date checks fail
' only if a caller clears a date. No rule here compares StartDate with EndDate.
Option Strict Off
Option Explicit On

''' <summary>
''' The ProgId gives COM clients a fixed name for creating this class.
''' </summary>
<System.Runtime.InteropServices.ProgId("GPeriod_NET.GPeriod")> Public Class GPeriod
    ''' <summary>
    ''' Implicit values 0 to 4 are passed to GDI.Error.Init, so member order fixes the reported
    ''' codes.
    ''' </summary>
    Private Enum EError
        EMandatoryCompanyCode
        EMandatoryCalendarCode
        EMandatoryPeriodTypeCode
        EMandatoryStartDate
        EMandatoryEndDate
    End Enum
    Private Const MyDomain As GDeclaration.EGDDomain = GDeclaration.EGDDomain.EGDDGPeriod

    ''' <summary>
    ''' Together with Calendar_Code and PeriodType_Code, this must be non-empty to pass Mandatory.
    ''' Calendar_Type, InternalRef and Status are never checked.
    ''' </summary>
    Private mvarCompanyCode As New GBasic.GBString
    'local variable to hold property value
    Private mvarStatus As Byte
    'local variable to hold property value
    Private mvarCalendar_Code As New GBasic.GBString
    'local variable to hold property value
    Private mvarCalendar_Type As GDeclaration.ECalendarType
    'local variable to hold property value
    Private mvarInternalRef As Double
    'local variable to hold property value
    Private mvarStartDate As New GBasic.GBDate
    'local variable to hold property value
    Private mvarEndDate As New GBasic.GBDate
    'Variable of the new property PeriodType
    Private mvarPeriodType_Code As New GBasic.GBString

    Public Property PeriodType_Code() As GBasic.GBString
        Get
            PeriodType_Code = mvarPeriodType_Code
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarPeriodType_Code = Value
        End Set
    End Property

    Public Property EndDate() As GBasic.GBDate
        Get
            EndDate = mvarEndDate
        End Get
        Set(ByVal Value As GBasic.GBDate)
            mvarEndDate = Value
        End Set
    End Property

    Public Property StartDate() As GBasic.GBDate
        Get
            StartDate = mvarStartDate
        End Get
        Set(ByVal Value As GBasic.GBDate)
            mvarStartDate = Value
        End Set
    End Property

    ''' <summary>
    ''' Overwritten by ValidateAddNew on every AddNew, so a value set before adding is not kept.
    ''' </summary>
    Public Property InternalRef() As Double
        Get
            InternalRef = mvarInternalRef
        End Get
        Set(ByVal Value As Double)
            mvarInternalRef = Value
        End Set
    End Property

    ''' <summary>
    ''' Not validated or set by the constructor, so it keeps the enum's zero value unless assigned.
    ''' </summary>
    Public Property Calendar_Type() As GDeclaration.ECalendarType
        Get
            Calendar_Type = mvarCalendar_Type
        End Get
        Set(ByVal Value As GDeclaration.ECalendarType)
            mvarCalendar_Type = Value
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

    Public Property Status() As Byte
        Get
            Status = mvarStatus
        End Get
        Set(ByVal Value As Byte)
            mvarStatus = Value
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
    ''' InternalRef changes during validation even when Mandatory then fails, so a rejected AddNew
    ''' still moves the object's reference.
    ''' </summary>
    Public Function AddNew(ByRef GCommit As Boolean) As Boolean
        Dim Valid As Boolean

        Valid = ValidateAddNew()
        If Valid Then
            Valid = GGLobal.MPlanning.AddNewPeriod(Me, GCommit)
        End If

        AddNew = Valid
    End Function


    ''' <summary>
    ''' ValidateDelete always returns True, so the result comes only from DeletePeriod.
    ''' </summary>
    Public Function Delete(ByRef GCommit As Boolean) As Boolean
        Dim Valid As Boolean

        Valid = ValidateDelete()
        If Valid Then
            Valid = GGLobal.MPlanning.DeletePeriod(Me, GCommit)
        End If

        Delete = Valid
    End Function

    ''' <summary>
    ''' Unlike AddNew, this keeps InternalRef as it is.
    ''' </summary>
    Public Function Update(ByRef GCommit As Boolean) As Boolean
        Dim Valid As Boolean

        Valid = ValidateUpdate()
        If Valid Then
            Valid = GGLobal.MPlanning.UpdatePeriod(Me, GCommit)
        End If

        Update = Valid
    End Function

    ''' <summary>
    ''' Later checks are guarded by Valid, so only the first missing item is reported. The And
    ''' operator evaluates both sides, including DateTimeIsNull, but once Valid is False the result
    ''' stays False.
    ''' </summary>
    Private Function Mandatory() As Boolean
        Dim Valid As Boolean

        Valid = True
        If mvarCompanyCode.Value = "" Then
            GDI.Error.Init(MMessage, MyDomain, EError.EMandatoryCompanyCode, GBasic.GDeclaration.EErrorLevel.Critical, "GPeriod", "Mandatory", "", "", 0, "")
            Valid = False
        End If
        If Valid And mvarCalendar_Code.Value = "" Then
            GDI.Error.Init(MMessage, MyDomain, EError.EMandatoryCalendarCode, GBasic.GDeclaration.EErrorLevel.Critical, "GPeriod", "Mandatory", "", "", 0, "")
            Valid = False
        End If
        If Valid And mvarPeriodType_Code.Value = "" Then
            GDI.Error.Init(MMessage, MyDomain, EError.EMandatoryPeriodTypeCode, GBasic.GDeclaration.EErrorLevel.Critical, "GPeriod", "Mandatory", "", "", 0, "")
            Valid = False
        End If
        ' Dates are checked for null only, not for order, so an EndDate before StartDate passes.
        If Valid And mvarStartDate.DateTimeIsNull() Then
            GDI.Error.Init(MMessage, MyDomain, EError.EMandatoryStartDate, GBasic.GDeclaration.EErrorLevel.Critical, "GPeriod", "Mandatory", "", "", 0, "")
            Valid = False
        End If
        If Valid And mvarEndDate.DateTimeIsNull() Then
            GDI.Error.Init(MMessage, MyDomain, EError.EMandatoryEndDate, GBasic.GDeclaration.EErrorLevel.Critical, "GPeriod", "Mandatory", "", "", 0, "")
            Valid = False
        End If
        Mandatory = Valid
    End Function

    Private Function ValidateDelete() As Boolean
        ValidateDelete = True
    End Function

    Private Function ValidateUpdate() As Boolean
        ValidateUpdate = Mandatory()
    End Function

    ''' <summary>
    ''' InternalRef is taken before the mandatory checks, so each AddNew attempt reads the global
    ''' counter once, whether or not it succeeds.
    ''' </summary>
    Private Function ValidateAddNew() As Boolean
        mvarInternalRef = GBasicGBGlobal_definst.GB.InternalRef
        ValidateAddNew = Mandatory()
    End Function
    ''' <summary>
    ''' Both dates start at the current time, so a new period is one instant long until the caller
    ''' sets them. The status starts as EStarted.
    ''' </summary>
    Private Sub Class_Initialize_Renamed()
        mvarCompanyCode.Value = ""
        mvarCalendar_Code.Value = ""
        mvarPeriodType_Code.Value = ""
        mvarStartDate.Value = Now
        mvarEndDate.Value = Now
        mvarStatus = GDeclaration.EStatus.EStarted
    End Sub
    Public Sub New()
        Class_Initialize_Renamed()
    End Sub
End Class
