' Defines a configurable extra field for a company, checks candidate string values against it, and
' stores it through GGlobal.MMoreInfo. A field has a code, a label, a type, length and range
' limits, a pattern and an optional link to an info list. Values travel as strings: GetStringValue
' formats each supported type and GetValue parses it back. IsValidStringValue parses a value
' according to MIType, then passes it to a type-specific IsValidValue, which merges the configured
' MinValue/MaxValue with the limits from GetSupportedMinValue/GetSupportedMaxValue. AddNew, Update
' and Delete each run a private validation first and call the store only when it passes, reporting
' failures through GGlobal.GDI.Error. Labels are resolved from a localized label in the requested
' language, then in the default language, then from the field's own Label.
Option Strict Off
Option Explicit On

Imports GBasic.GDeclaration
Imports GBasic.GBasicDeclaration
Imports GBasic.GBString
Imports GBasic.GBLong

Imports System.Text.RegularExpressions


Imports System.Convert

Imports GBasic

Partial Public Class GMoreInfo


    ''' <summary>
    ''' Hard ceiling on the length of a stored value: IsValidStringValue rejects longer input for
    ''' every type, IsValidValue(String) caps MaxLength to it, and new instances take it as their
    ''' initial MaxLength. It is a shared field, so a change affects all instances, but
    ''' mvarMaxLength picks it up only when an instance is constructed.
    ''' </summary>
    Public Shared MAX_STORABLE_LENGTH As Short = 128

	''' <summary>
	''' Error codes handed to GGlobal.GDI.Error.Init together with MyDomain; Mandatory reports the
	''' first four, and ValidateVisible and ValidateDelete report the last two.
	''' </summary>
	Private Enum EError
        EMandatoryCompanyCode
        EMandatoryCode
        EMandatoryLabel
        EMandatoryMoreInfoType
        EValidateVisible
        EValidateDelete
	End Enum

	''' <summary>
	''' Passed to every Error.Init call in this class so each reported error carries this domain.
	''' </summary>
	Private Const MyDomain As EGDDomain = EGDDomain.EGDDGMoreInfo
	Private mvarUpdateDate As New GBasic.GBDate
	Private mvarInsertDate As New GBasic.GBDate
	Private mvarCompanyCode As New GBasic.GBString
	Private mvarCode As New GBasic.GBString
    Private mvarLabel As New GBasic.GBString
    Private mvarInfoListCode As New GBasic.GBString
    Private mvarInfoList_CompanyCode As New GBasic.GBString
    ''' <summary>
    ''' Length bounds used by IsValidValue(String); values outside 0..MAX_STORABLE_LENGTH are
    ''' clamped there, not in the setters.
    ''' </summary>
    Private mvarMinLength As Short = 0
    Private mvarMaxLength As Short = MAX_STORABLE_LENGTH
    Private mvarFormat As New GBasic.GBString
    Private mvarRegExp As New GBasic.GBString
    ''' <summary>
    ''' With FreeEdit True, a list-type field also accepts text that is not in its info list, as
    ''' long as that text passes the text checks.
    ''' </summary>
    Private mvarFreeEdit As New GBasic.GBBoolean(True)
    Private mvarMultiLine As New GBasic.GBBoolean(False)
    ''' <summary>
    ''' New instances start as text fields with no process type; Mandatory rejects EMITNone, so a
    ''' type must be set before AddNew or Update.
    ''' </summary>
    Private mvarMIType As EMoreInfoType = EMoreInfoType.EMITText
    Private mvarProcessType As EMoreInfoProcess = EMoreInfoProcess.EMIPNone
    ''' <summary>
    ''' InfoSys blocks Delete, and it makes Update refuse to hide the field while a TextField row
    ''' still references it.
    ''' </summary>
    Private mvarInfoSys As New GBasic.GBBoolean(False)
    Private mvarVisible As New GBasic.GBBoolean(True)
    Private mvarDefaultValue As New GBasic.GBString
    ''' <summary>
    ''' Bounds kept as strings in the format GetStringValue produces for MIType; a bound that does
    ''' not parse for that type is ignored by the range checks.
    ''' </summary>
    Private mvarMinValue As New GBasic.GBString
    Private mvarMaxValue As New GBasic.GBString
    Private mvarExternalRef As New GBasic.GBString

    ''' <summary>
    ''' Builds the list through the shared default builder under the "MoreInfo" name, with no type
    ''' filter.
    ''' </summary>
    Public Shared Function MakeItemList(ByVal Company As GCompany, ByVal WithSuppliers As Boolean) As GItemList
        Return GGData.MakeDefaultItemList("MoreInfo", Company, WithSuppliers)
    End Function

    ' makes an itemList of company moreInfo
    Public Shared Function MakeItemList(ByVal Company As GCompany, ByVal WithSuppliers As Boolean, ByVal Type As EMoreInfoType) As GItemList
        ' The filter is raw SQL text: the company condition from ConfigCodeToSQLEgal, then the
        ' type appended after "AND Type=", so only fields of that one type are listed.
        Return GItemList.MakeDefaultListCodeAndCompany(GGlobal.MDB, Company.IsOtherConfigSuppliers(), "MoreInfo", "WHERE CompanyCode" & Company.ConfigCodeToSQLEgal(WithSuppliers) & " AND Type=" & Type)
    End Function

    Public Shared Function MakeItemListAllCompanies() As GItemList
        ' No WHERE clause is passed, so fields of every company are listed; the boolean is True
        ' only when more than one company exists.
        Return GItemList.MakeDefaultListCodeAndCompany(GGlobal.MDB, (GGlobal.GDI.NumberOfCompany > 1), "MoreInfo", Nothing)
    End Function

    Public Property ExternalRef() As GBasic.GBString
        Get
            Return mvarExternalRef
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarExternalRef = Value
        End Set
    End Property

    Public Property MIType() As EMoreInfoType
        Get
            MIType = mvarMIType
        End Get
        Set(ByVal Value As EMoreInfoType)
            mvarMIType = Value
        End Set
    End Property

    Public Property ProcessType() As EMoreInfoProcess
        Get
            ProcessType = mvarProcessType
        End Get
        Set(ByVal Value As EMoreInfoProcess)
            mvarProcessType = Value
        End Set
    End Property

    Public Property FreeEdit() As GBasic.GBBoolean
        Get
            FreeEdit = mvarFreeEdit
        End Get
        Set(ByVal Value As GBasic.GBBoolean)
            mvarFreeEdit = Value
        End Set
    End Property

    Public Property MultiLine() As GBasic.GBBoolean
        Get
            MultiLine = mvarMultiLine
        End Get
        Set(ByVal Value As GBasic.GBBoolean)
            mvarMultiLine = Value
        End Set
    End Property

    Public Property Format() As GBasic.GBString
        Get
            Format = mvarFormat
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarFormat = Value
        End Set
    End Property

    Public Property RegExp() As GBasic.GBString
        Get
            RegExp = mvarRegExp
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarRegExp = Value
        End Set
    End Property

    Public Property MaxLength() As Short
        Get
            MaxLength = mvarMaxLength
        End Get
        Set(ByVal Value As Short)
            mvarMaxLength = Value
        End Set
    End Property

    Public Property MinLength() As Short
        Get
            MinLength = mvarMinLength
        End Get
        Set(ByVal Value As Short)
            mvarMinLength = Value
        End Set
    End Property

    Public Property InfoListCode() As GBasic.GBString
        Get
            InfoListCode = mvarInfoListCode
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarInfoListCode = Value
        End Set
    End Property

    Public Property InfoSys() As GBasic.GBBoolean
        Get
            InfoSys = mvarInfoSys
        End Get
        Set(ByVal Value As GBasic.GBBoolean)
            mvarInfoSys = Value
        End Set
    End Property

    Public Property Visible() As GBasic.GBBoolean
        Get
            Visible = mvarVisible
        End Get
        Set(ByVal Value As GBasic.GBBoolean)
            mvarVisible = Value
        End Set
    End Property

    Public Property DefaultValue() As GBasic.GBString
        Get
            DefaultValue = mvarDefaultValue
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarDefaultValue = Value
        End Set
    End Property

    Public Property MinValue() As GBasic.GBString
        Get
            MinValue = mvarMinValue
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarMinValue = Value
        End Set
    End Property

    Public Property MaxValue() As GBasic.GBString
        Get
            MaxValue = mvarMaxValue
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarMaxValue = Value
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


	Public Property InsertDate() As GBasic.GBDate
		Get
			InsertDate = mvarInsertDate
		End Get
		Set(ByVal Value As GBasic.GBDate)
			mvarInsertDate = Value
		End Set
	End Property


	Public Property UpdateDate() As GBasic.GBDate
		Get
			UpdateDate = mvarUpdateDate
		End Get
		Set(ByVal Value As GBasic.GBDate)
			mvarUpdateDate = Value
		End Set
	End Property


    Public Property InfoList_CompanyCode() As GBasic.GBString
        Get
            InfoList_CompanyCode = mvarInfoList_CompanyCode
        End Get
		Set(ByVal Value As GBasic.GBString)
            mvarInfoList_CompanyCode = Value
		End Set
    End Property

    ''' <summary>
    ''' Lowest value each numeric or date type accepts, as a string in the GetStringValue format so
    ''' that IsValidValue can parse it back with GetValue. For example, EMITUlong gives "0" and
    ''' EMITDate gives 1 January 1753 in the current culture's short date pattern. Text, list,
    ''' boolean and other types yield "", which fails every numeric or date parse.
    ''' </summary>
    Public Shared Function GetSupportedMinValue(ByVal Type As EMoreInfoType) As String
        Select Case Type
            Case EMoreInfoType.EMITInteger
                Return GetStringValue(Integer.MinValue)
            Case EMoreInfoType.EMITLong
                Return GetStringValue(Long.MinValue)
            Case EMoreInfoType.EMITUlong
                Return GetStringValue(ULong.MinValue)
            Case EMoreInfoType.EMITDate
                ' The date and date-time minimums are both midnight of 1 January 1753; only the
                ' output format differs.
                Dim minDate As New DateTime(1753, 1, 1)
                Return GetStringValue(minDate, Type)
            Case EMoreInfoType.EMITDateTime
                Dim minDate As New DateTime(1753, 1, 1, 0, 0, 0)
                Return GetStringValue(minDate, Type)
            Case Else
                Return ""
        End Select
    End Function

    ''' <summary>
    ''' Highest accepted value per type, mirroring GetSupportedMinValue; unsupported types yield "".
    ''' </summary>
    Public Shared Function GetSupportedMaxValue(ByVal Type As EMoreInfoType) As String
        Select Case Type
            Case EMoreInfoType.EMITInteger
                Return GetStringValue(Integer.MaxValue)
            Case EMoreInfoType.EMITLong
                Return GetStringValue(Long.MaxValue)
            Case EMoreInfoType.EMITUlong
                Return GetStringValue(ULong.MaxValue)
            Case EMoreInfoType.EMITDate
                Dim maxDate As New DateTime(9998, 12, 31)
                Return GetStringValue(maxDate, Type)
            Case EMoreInfoType.EMITDateTime
                ' The date-time maximum is midnight, so 9998-12-31 10:00 is already above it and
                ' is reported as ValueGreaterThanMax.
                Dim maxDate As New DateTime(9998, 12, 31, 0, 0, 0)
                Return GetStringValue(maxDate, Type)
            Case Else
                Return ""
        End Select
    End Function

    ''' <summary>
    ''' Outcomes of IsValidStringValue; OK means the value is accepted, and each other member names
    ''' the first check that failed.
    ''' </summary>
    Public Enum EMIValidationStatus
        OK
        InvalidCast
        ValueGreaterThanMax
        ValueLowerThanMin
        LenghtGreaterThanMax
        LengthLowerThanMin
        ValueNotMatchRegExp
        ValueNotInList
    End Enum

    ''' <summary>
    ''' Checks a candidate string against this field's definition in three steps: the storable
    ''' length, a parse into MIType with GetValue, then the matching IsValidValue overload. value
    ''' must not be Nothing, because its Length is read first. Types without a case here, such as
    ''' EMITNone, fall through to OK.
    ''' </summary>
    Public Function IsValidStringValue(ByVal value As String) As EMIValidationStatus

        ' Applies to every type before any parsing, so a 129-character list or text value fails
        ' here whatever MaxLength says.
        If value.Length > MAX_STORABLE_LENGTH Then Return EMIValidationStatus.LenghtGreaterThanMax

        Select Case MIType
            Case EMoreInfoType.EMITList
                Dim infoListItem As New GInfoListItem
                ' The lookup uses InfoList_CompanyCode rather than CompanyCode, so the list may
                ' belong to another company. A value found in the list skips the length and
                ' pattern checks and reaches OK at the end.
                If Not GGlobal.GDI.FindInfoListItem(InfoList_CompanyCode, InfoListCode, New GBasic.GBString(value), infoListItem) Then

                    ' Free edit turns a list miss into an ordinary text check; without it the miss
                    ' is final.
                    If FreeEdit.Value Then Return IsValidValue(value)

                    Return EMIValidationStatus.ValueNotInList
                End If
            Case EMoreInfoType.EMITBoolean
                ' Only "0" and "1" pass; "true", "yes" or " 1" give InvalidCast. The parsed flag
                ' is discarded because a boolean has no range.
                If Not GetValue(value, False) Then Return EMIValidationStatus.InvalidCast
            Case EMoreInfoType.EMITText
                Return IsValidValue(value)
            Case EMoreInfoType.EMITDate
                Dim dateValue As Date
                ' Parsing follows the current culture, so a string saved under another culture may
                ' fail here as InvalidCast.
                If Not GetValue(value, MIType, dateValue) Then Return EMIValidationStatus.InvalidCast
                Return IsValidValue(dateValue, MIType)
            Case EMoreInfoType.EMITDateTime
                Dim dateTimeValue As Date
                If Not GetValue(value, MIType, dateTimeValue) Then Return EMIValidationStatus.InvalidCast
                Return IsValidValue(dateTimeValue, MIType)
            Case EMoreInfoType.EMITInteger
                Dim intValue As Integer
                ' Integer.TryParse also fails on overflow, so "3000000000" gives InvalidCast for
                ' EMITInteger rather than ValueGreaterThanMax.
                If Not GetValue(value, intValue) Then Return EMIValidationStatus.InvalidCast
                Return IsValidValue(intValue)
            Case EMoreInfoType.EMITLong
                Dim longValue As Long
                If Not GetValue(value, longValue) Then Return EMIValidationStatus.InvalidCast
                Return IsValidValue(longValue)
            Case EMoreInfoType.EMITUlong
                Dim ulongValue As ULong
                ' A negative number such as "-5" cannot parse as ULong and gives InvalidCast.
                If Not GetValue(value, ulongValue) Then Return EMIValidationStatus.InvalidCast
                Return IsValidValue(ulongValue)
        End Select

        Return EMIValidationStatus.OK
    End Function

    ''' <summary>
    ''' Text rules: the length must lie within the effective bounds, then the value must match
    ''' RegExp when a pattern is set. The upper bound is tested first, so with MinLength 10 and
    ''' MaxLength 5 a 7-character value reports LenghtGreaterThanMax.
    ''' </summary>
    Private Function IsValidValue(ByVal value As String) As EMIValidationStatus
        ' Clamps the configured bounds: MinLength -5 becomes 0 and MaxLength 200 becomes 128.
        Dim minLenght As Short = Math.Max(MinLength, 0S)
        Dim maxLenght As Short = Math.Min(MaxLength, MAX_STORABLE_LENGTH)
        Dim valid As Boolean = (value.Length <= maxLenght) And (value.Length >= minLenght)
        If value.Length > maxLenght Then Return EMIValidationStatus.LenghtGreaterThanMax
        If value.Length < minLenght Then Return EMIValidationStatus.LengthLowerThanMin
        ' An empty pattern means no pattern check. IsMatch finds the pattern anywhere in the value
        ' unless the pattern is anchored, so "[0-9]" accepts "ab1".
        If Not String.IsNullOrEmpty(RegExp.Value) Then
            Try
                ' If building or running the pattern throws, the exception is caught and the
                ' method goes on to return OK.
                Dim reg As New Regex(RegExp.Value)
                If Not reg.IsMatch(value) Then Return EMIValidationStatus.ValueNotMatchRegExp
            Catch ex As Exception

            End Try

        End If

        Return EMIValidationStatus.OK
    End Function

    ''' <summary>
    ''' Range check for dates. The window starts at 1753-01-01 to 9998-12-31 and is narrowed by
    ''' MinValue and MaxValue when they parse for this type. Types other than the two date kinds
    ''' return InvalidCast.
    ''' </summary>
    Private Function IsValidValue(ByVal value As Date, ByVal type As EMoreInfoType) As EMIValidationStatus
        Dim minDate As Date
        Dim maxDate As Date
        Select Case type
            Case EMoreInfoType.EMITDate, EMoreInfoType.EMITDateTime
                ' The supported limits make a format-and-parse round trip in the current culture
                ' and come back as the midnight dates built in GetSupportedMinValue and
                ' GetSupportedMaxValue.
                GMoreInfo.GetValue(GMoreInfo.GetSupportedMinValue(type), type, minDate)
                GMoreInfo.GetValue(GMoreInfo.GetSupportedMaxValue(type), type, maxDate)
            Case Else
                Return EMIValidationStatus.InvalidCast
        End Select
        Dim currenValue As Date
        ' A configured bound can only narrow the window. MinValue 1700-01-01 parses but is below
        ' 1753, so it is ignored; 2000-01-01 becomes the new minimum. An empty or unreadable
        ' MinValue leaves the supported limit in place.
        If GMoreInfo.GetValue(MinValue.Value, type, currenValue) AndAlso currenValue >= minDate Then
            minDate = currenValue
        End If
        If GMoreInfo.GetValue(MaxValue.Value, type, currenValue) AndAlso currenValue <= maxDate Then
            maxDate = currenValue
        End If

        ' Bounds are inclusive: a value equal to minDate or maxDate is OK.
        If value > maxDate Then
            Return EMIValidationStatus.ValueGreaterThanMax
        ElseIf value < minDate Then
            Return EMIValidationStatus.ValueLowerThanMin
        End If

        Return EMIValidationStatus.OK
    End Function

    ''' <summary>
    ''' Follows the date range check but for Integer, with one difference: any MinValue or MaxValue
    ''' that parses replaces the default limit outright, without being compared to the supported
    ''' range. For example, MinValue "10" with an empty MaxValue gives 10..2147483647, so 5 is
    ''' ValueLowerThanMin.
    ''' </summary>
    Private Function IsValidValue(ByVal value As Integer) As EMIValidationStatus
        Dim maxValue As Integer
        Dim minValue As Integer
        ' The parse results for the supported limits are not checked because those strings come
        ' from Integer.MinValue and Integer.MaxValue.
        GMoreInfo.GetValue(GMoreInfo.GetSupportedMinValue(EMoreInfoType.EMITInteger), minValue)
        GMoreInfo.GetValue(GMoreInfo.GetSupportedMaxValue(EMoreInfoType.EMITInteger), maxValue)
        Dim currenValue As Integer
        ' currenValue is reused for both bounds; each TryParse overwrites it, and a failed parse
        ' is never copied into a limit.
        If GMoreInfo.GetValue(Me.MinValue.Value, currenValue) Then
            minValue = currenValue
        End If
        If GMoreInfo.GetValue(Me.MaxValue.Value, currenValue) Then
            maxValue = currenValue
        End If

        ' If MinValue is above MaxValue, the max test runs first, so min 10, max 5 and value 7
        ' reports ValueGreaterThanMax.
        If value > maxValue Then
            Return EMIValidationStatus.ValueGreaterThanMax
        ElseIf value < minValue Then
            Return EMIValidationStatus.ValueLowerThanMin
        End If

        Return EMIValidationStatus.OK

    End Function

    ''' <summary>
    ''' Long version of the Integer range check; configured bounds replace the full Long range when
    ''' they parse as Long.
    ''' </summary>
    Private Function IsValidValue(ByVal value As Long) As EMIValidationStatus
        Dim maxValue As Long
        Dim minValue As Long
        GMoreInfo.GetValue(GMoreInfo.GetSupportedMinValue(EMoreInfoType.EMITLong), minValue)
        GMoreInfo.GetValue(GMoreInfo.GetSupportedMaxValue(EMoreInfoType.EMITLong), maxValue)
        Dim currenValue As Long
        If GMoreInfo.GetValue(Me.MinValue.Value, currenValue) Then
            minValue = currenValue
        End If
        If GMoreInfo.GetValue(Me.MaxValue.Value, currenValue) Then
            maxValue = currenValue
        End If

        If value > maxValue Then
            Return EMIValidationStatus.ValueGreaterThanMax
        ElseIf value < minValue Then
            Return EMIValidationStatus.ValueLowerThanMin
        End If

        Return EMIValidationStatus.OK

    End Function

    ''' <summary>
    ''' ULong version; the default window is 0..18446744073709551615, and a negative configured
    ''' bound such as "-5" does not parse and is ignored.
    ''' </summary>
    Private Function IsValidValue(ByVal value As ULong) As EMIValidationStatus
        Dim maxValue As ULong
        Dim minValue As ULong
        GMoreInfo.GetValue(GMoreInfo.GetSupportedMinValue(EMoreInfoType.EMITUlong), minValue)
        GMoreInfo.GetValue(GMoreInfo.GetSupportedMaxValue(EMoreInfoType.EMITUlong), maxValue)
        Dim currenValue As ULong
        If GMoreInfo.GetValue(Me.MinValue.Value, currenValue) Then
            minValue = currenValue
        End If
        If GMoreInfo.GetValue(Me.MaxValue.Value, currenValue) Then
            maxValue = currenValue
        End If

        If value > maxValue Then
            Return EMIValidationStatus.ValueGreaterThanMax
        ElseIf value < minValue Then
            Return EMIValidationStatus.ValueLowerThanMin
        End If

        Return EMIValidationStatus.OK
    End Function


    ''' <summary>
    ''' Booleans are stored as "1" and "0", the only two strings the boolean GetValue accepts back.
    ''' </summary>
    Public Shared Function GetStringValue(ByVal value As Boolean) As String
        Return If(value, "1", "0")

    End Function

    ''' <summary>
    ''' Dates use the current culture's short date pattern ("d"); date-times use its general pattern
    ''' with long time ("G"). Any other type gives "", so the type passed must be a date kind for
    ''' the string to parse back.
    ''' </summary>
    Public Shared Function GetStringValue(ByVal value As Date, ByVal type As EMoreInfoType) As String
        Select Case type
            Case EMoreInfoType.EMITDate
                Return value.ToString("d")
            Case EMoreInfoType.EMITDateTime
                Return value.ToString("G")
            Case Else
                Return ""
        End Select
    End Function


    Public Shared Function GetStringValue(ByVal value As Integer) As String
        Return value.ToString()
    End Function

    Public Shared Function GetStringValue(ByVal value As Long) As String
        Return value.ToString()
    End Function

    Public Shared Function GetStringValue(ByVal value As ULong) As String
        Return value.ToString()
    End Function

    ''' <summary>
    ''' Returns the string unchanged; value must not be Nothing, since ToString is called on it.
    ''' </summary>
    Public Shared Function GetStringValue(ByVal value As String) As String
        Return value.ToString()
    End Function

    ''' <summary>
    ''' Exact inverse of GetStringValue(Boolean): the match is exact and case-sensitive, and value
    ''' is left untouched when False is returned.
    ''' </summary>
    Public Shared Function GetValue(ByVal stringValue As String, ByRef value As Boolean) As Boolean
        Select Case stringValue
            Case "0"
                value = False
                Return True
            Case "1"
                value = True
                Return True
            Case Else
                Return False
        End Select
    End Function

    ''' <summary>
    ''' These TryParse-based overloads set value to 0 on failure and accept leading and trailing
    ''' white space and a leading sign under current culture rules.
    ''' </summary>
    Public Shared Function GetValue(ByVal stringValue As String, ByRef value As Integer) As Boolean
        Return Integer.TryParse(stringValue, value)
    End Function

    Public Shared Function GetValue(ByVal stringValue As String, ByRef value As Long) As Boolean
        Return Long.TryParse(stringValue, value)
    End Function

    Public Shared Function GetValue(ByVal stringValue As String, ByRef value As ULong) As Boolean
        Return ULong.TryParse(stringValue, value)
    End Function

    ''' <summary>
    ''' The inverse of GetStringValue(Date, type): a date ("d") or a date and time ("G") of the
    ''' current culture. Other types, or text that is no date, return False.
    ''' </summary>
    Public Shared Function GetValue(ByVal stringValue As String, ByVal type As EMoreInfoType, ByRef value As Date) As Boolean
        ' Both date kinds parse the same way. A date-only string is accepted for EMITDateTime as
        ' midnight, and a string with a time is accepted for EMITDate with its time kept, which
        ' then counts in the range check.
        If type <> EMoreInfoType.EMITDate AndAlso type <> EMoreInfoType.EMITDateTime Then Return False
        Return Date.TryParse(stringValue, value)
    End Function

    '----------------------------------------------------------------------------'
    ' Souce File: GMoreInfo
    ' Description: METHOD Sub AddNew
    ' Method Type: Sub
    ' Procedure ID: 1
    '----------------------------------------------------------------------------'
    Public Function AddNew(ByVal GCommit As Boolean) As Boolean

        Dim GResult As Boolean

        ' Mandatory runs first; when it fails, the store is not called and the error set in
        ' GGlobal.GDI.Error explains why. GCommit is passed unchanged to AddNewMoreInfo.
        GResult = ValidateAddNew()
        If GResult Then
            GResult = GGlobal.MMoreInfo.AddNewMoreInfo(Me, GCommit)
        End If

        AddNew = GResult

    End Function

    '----------------------------------------------------------------------------'
    ' Souce File: GMoreInfo
    ' Description: METHOD Sub Find
    ' Method Type: Sub
    ' Procedure ID: 2
    '----------------------------------------------------------------------------'
    Public Function Find(ByVal CompanyCode As GBasic.GBString, ByVal Code As GBasic.GBString) As Boolean
        ' Loads the record for the given company and code into this instance; the key comes from
        ' the arguments, not from this instance's own CompanyCode and Code.
        Find = GGlobal.MMoreInfo.FindMoreInfo(CompanyCode, Code, Me)
    End Function

    ''' <summary>
    ''' Unlike Find, returns a collection of matching records and changes no state on any instance.
    ''' </summary>
    Public Shared Function FindByExternalRef(ByVal ExternalRef As GBasic.GBString) As GBasic.GGenericCollection(Of GMoreInfo)
        Return GGlobal.MMoreInfo.FindMoreInfoByExternalRef(ExternalRef)
    End Function

    Public Shared Function FindByDTAKey(ByVal DTA_Key As GBasic.GBString) As GBasic.GGenericCollection(Of GMoreInfo)
        Return GGlobal.MMoreInfo.FindMoreInfoByDTAKey(DTA_Key)
    End Function

    <Obsolete()>
    Public Function FindFirst(ByVal CompanyCode As GBasic.GBString) As Boolean
        ' Older form that includes the company's suppliers; the two-argument overload lets the
        ' caller choose.
        Return GGlobal.GDI.FindFirstMoreInfo(CompanyCode, True, Me)
    End Function

    Public Function FindFirst(ByVal CompanyCode As GBasic.GBString, ByVal WithCompanySuppliers As Boolean) As Boolean
        Return GGlobal.GDI.FindFirstMoreInfo(CompanyCode, WithCompanySuppliers, Me)
    End Function

    '----------------------------------------------------------------------------'
    ' Souce File: GMoreInfo
    ' Description: METHOD Sub FindNext
    ' Method Type: Sub
    ' Procedure ID: 4
    '----------------------------------------------------------------------------'
    Public Function FindNext() As Boolean
        ' Refills this same instance; FindFirst goes through GGlobal.GDI, while this call goes
        ' through GGlobal.MMoreInfo.
        FindNext = GGlobal.MMoreInfo.FindNext(Me)
    End Function

    '----------------------------------------------------------------------------'
    ' Souce File: GMoreInfo
    ' Description: METHOD Sub Delete
    ' Method Type: Sub
    ' Procedure ID: 5
    '----------------------------------------------------------------------------'
    Public Function Delete(ByVal GCommit As Boolean) As Boolean

        Dim GResult As Boolean

        ' An InfoSys field is refused before the store is called; localized labels are not touched
        ' here, because DeleteLocalizedLabels handles them separately.
        GResult = ValidateDelete()
        If GResult Then
            GResult = GGlobal.MMoreInfo.DeleteMoreInfo(Me, GCommit)
        End If

        Delete = GResult

    End Function

    '----------------------------------------------------------------------------'
    ' Souce File: GMoreInfo
    ' Description: METHOD Sub Update
    ' Method Type: Sub
    ' Procedure ID: 6
    '----------------------------------------------------------------------------'
    Public Function Update(ByVal GCommit As Boolean) As Boolean

        Dim GResult As Boolean

        ' ValidateUpdate stamps UpdateDate before the visibility check, so the in-memory date has
        ' already changed even if a later step returns False.
        GResult = ValidateUpdate()
        ' Only hiding an InfoSys field needs the extra usage check; a non-system field can be
        ' hidden, and an InfoSys field can be edited, without it.
        If GResult AndAlso (InfoSys.Value And Not Visible.Value) Then
            GResult = ValidateVisible()
        End If
        If GResult Then
            GResult = GGlobal.MMoreInfo.UpdateMoreInfo(Me, GCommit)
        End If

        Update = GResult

    End Function

    Public Function DeleteLocalizedLabels(ByVal GCommit As Boolean) As Boolean
        ' Removes labels under the same key that AddNewLocalizedLabel and FindMoreInfoLabel use:
        ' company, code, 0 and the EMoreInfo object type. Changing any part of that key on one
        ' side would stop the other calls from seeing the labels.
        Return MLocalizedLabel.DeleteAll(CompanyCode, Code, 0, GDeclaration.ELocalizationObjectType.EMoreInfo, GCommit)
    End Function

    Public Function AddNewLocalizedLabel(ByVal LabelView As GLabelView, ByVal GCommit As Boolean) As Boolean
        Return MLocalizedLabel.AddNew(CompanyCode, Code, 0, LabelView, GDeclaration.ELocalizationObjectType.EMoreInfo, GCommit)
    End Function

    '----------------------------------------------------------------------------'
    ' Souce File: GMoreInfo
    ' Description: METHOD Function ValidateDelete
    ' Method Type: Function
    ' Procedure ID: 10
    '----------------------------------------------------------------------------'
    Private Function ValidateDelete() As Boolean

        Dim GResult As Boolean

        GResult = True

        ' This flag is the only rule checked before deletion.
        If mvarInfoSys.Value Then

            'This MoreInfo is defined as InfoSys and cannot be modified or deleted

            GGlobal.GDI.Error.Init(GGlobal.MMessage, MyDomain, EError.EValidateDelete, EErrorLevel.EInfo, "GMoreInfo", "ValidateDelete", "", "", 0, "")

            GResult = False

        End If

        ValidateDelete = GResult

    End Function

    '----------------------------------------------------------------------------'
    ' Souce File: GMoreInfo
    ' Description: METHOD Function ValidateUpdate
    ' Method Type: Function
    ' Procedure ID: 11
    '----------------------------------------------------------------------------'
    Private Function ValidateUpdate() As Boolean

        Dim GResult As Boolean

        GResult = Mandatory()
        If GResult Then
            ' Runs only after Mandatory succeeds, so an update rejected for a missing field leaves
            ' UpdateDate as it was.
            UpdateDate.Value = Now
        End If

        ValidateUpdate = GResult

    End Function

    '----------------------------------------------------------------------------'
    ' Souce File: GMoreInfo
    ' Description: METHOD Function ValidateAddNew
    ' Method Type: Function
    ' Procedure ID: 12
    '----------------------------------------------------------------------------'
    Private Function ValidateAddNew() As Boolean

        ValidateAddNew = Mandatory()

    End Function

    '----------------------------------------------------------------------------'
    ' Souce File: GMoreInfo
    ' Description: METHOD Function Mandatory
    ' Method Type: Function
    ' Procedure ID: 20
    '----------------------------------------------------------------------------'
    Private Function Mandatory() As Boolean

        Dim GResult As Boolean

        GResult = True

		If mvarCompanyCode.Value = "" Then

			'Company Code cannot be empty

			GGlobal.GDI.Error.Init(GGlobal.MMessage, MyDomain, EError.EMandatoryCompanyCode, EErrorLevel.EInfo, "GMoreInfo", "Mandatory", "", "", 0, "")

			GResult = False

		End If

		' Each later check is guarded by GResult, so only the first missing item is reported, in
		' the order company code, code, label, type.
		If GResult And mvarCode.Value = "" Then

			'MoreInfo Code cannot be empty

			GGlobal.GDI.Error.Init(GGlobal.MMessage, MyDomain, EError.EMandatoryCode, EErrorLevel.EInfo, "GMoreInfo", "Mandatory", "", "", 0, "")

			GResult = False

		End If

		If GResult And mvarLabel.Value = "" Then

			'MoreInfo Label cannot be empty

			GGlobal.GDI.Error.Init(GGlobal.MMessage, MyDomain, EError.EMandatoryLabel, EErrorLevel.EInfo, "GMoreInfo", "Mandatory", "", "", 0, "")

			GResult = False

        End If

        If GResult And mvarMIType = EMoreInfoType.EMITNone Then

            'MoreInfo Type cannot be empty

            GGlobal.GDI.Error.Init(GGlobal.MMessage, MyDomain, EError.EMandatoryMoreInfoType, EErrorLevel.EInfo, "GMoreInfo", "Mandatory", "", "", 0, "")

            GResult = False

        End If

        Mandatory = GResult

	End Function

    ''' <summary>
    ''' Looks for TextField rows that reference this field through MoreInfo_CompanyCode and
    ''' MoreInfo_Code; any such row blocks hiding. If the query itself fails, the method returns
    ''' False without setting an error here.
    ''' </summary>
    Private Function ValidateVisible() As Boolean
        Dim tmpCompanyCode As New GBasic.GBString
        Dim tmpPrintingFormat_Code As New GBasic.GBString
        Dim GSQL As String
        Dim GResult As Boolean
        Dim GRecordAffected As Integer
        Dim r As GBasic.GMDBResultSet = Nothing
        GResult = True
        GSQL = "SELECT CompanyCode,PrintingFormat_Code"
        GSQL = GSQL & " FROM TextField"
        GSQL = GSQL & " WHERE MoreInfo_CompanyCode" & mvarCompanyCode.VBtoSQLEgal
        GSQL = GSQL & " AND MoreInfo_Code" & mvarCode.VBtoSQLEgal
        GResult = GGlobal.MDB.ExecuteQueryWithResult(GSQL, r, GRecordAffected)
        If GResult Then
            If GRecordAffected <> 0 Then
                tmpCompanyCode.SQLToVB(r.rdoColumns("CompanyCode").Value)
                tmpPrintingFormat_Code.SQLToVB(r.rdoColumns("PrintingFormat_Code").Value)
                ' The message names the company and printing format of the current row of the
                ' result set, so the user sees one usage even when several exist.
                GGlobal.GDI.Error.Init(GGlobal.MMessage, MyDomain, EError.EValidateVisible, EErrorLevel.ELError, "GMoreInfo", "ValidateVisible", tmpCompanyCode.Value & " " & tmpPrintingFormat_Code.Value, "", 0, "")
                GResult = False
            Else
                GResult = True
            End If
        End If
        ValidateVisible = GResult
    End Function


    'Shortcut pour récupérer la première traduction disponible pour les label les infoListItem et les moreInfo
    'les langues sont proposées par ordre décroissant 
    '1- prefered language
    '2- default language
    '3- label defined by default
    Public Shared Function FindBestLabel(ByVal CompanyCode As GBasic.GBString, ByVal Code As GBasic.GBString, ByVal ExpectedLanguage As GDeclaration.EListLanguage, ByRef Label As GLabelView) As Boolean
        ' The full record is read only when no localized label is found.
        Dim moreInfo As New GData.GMoreInfo
        'Search for best localized label
        If FindBestLocalizedLabel(CompanyCode, Code, ExpectedLanguage, Label) Then
            Return True
        End If
        'Search the default label
        If GGlobal.GDI.FindMoreInfo(CompanyCode, Code, moreInfo) Then
            ' The fallback writes into the Label object passed in and tags it with the default
            ' language, so Label must refer to an existing object on this path.
            Label.Label = moreInfo.Label.Value
            Label.Language = GGlobal.GDI.DefaultLanguage
            Return True
        End If
        Return False
    End Function
    ''' <summary>
    ''' Same lookup order for a field already in memory, so its own Label serves as the fallback
    ''' without reading the record again.
    ''' </summary>
    Public Shared Function FindBestLabel(ByVal MoreInfo As GMoreInfo, ByVal ExpectedLanguage As GDeclaration.EListLanguage) As GLabelView
        Dim Result As New GLabelView
        If Not FindBestLocalizedLabel(MoreInfo.CompanyCode, MoreInfo.Code, ExpectedLanguage, Result) Then
            Result.Label = MoreInfo.Label.Value
            Result.Language = GGlobal.GDI.DefaultLanguage
        End If
        Return Result
    End Function

    Private Shared Function FindBestLocalizedLabel(ByVal CompanyCode As GBasic.GBString, ByVal Code As GBasic.GBString, ByVal ExpectedLanguage As GDeclaration.EListLanguage, ByRef Label As GLabelView) As Boolean
        'Search for the preffered language
        If FindMoreInfoLabel(CompanyCode, Code, ExpectedLanguage, Label) Then
            Return True
        End If
        'Search for default language
        If ExpectedLanguage <> GGlobal.GDI.DefaultLanguage AndAlso FindMoreInfoLabel(CompanyCode, Code, GGlobal.GDI.DefaultLanguage, Label) Then
            Return True
        End If
        Return False
    End Function

    Public Shared Function FindMoreInfoLabel(ByVal CompanyCode As GBasic.GBString, ByVal Code As GBasic.GBString, ByVal Language As GDeclaration.EListLanguage, ByRef Label As GLabelView) As Boolean
        ' The fixed 0 and EMoreInfo match the keys used by AddNewLocalizedLabel and
        ' DeleteLocalizedLabels.
        Return MLocalizedLabel.Find(CompanyCode, Code, 0, Language, GDeclaration.ELocalizationObjectType.EMoreInfo, Label)
    End Function

    Public Shared Function FindAllLabels(ByVal CompanyCode As GBasic.GBString, ByVal Code As GBasic.GBString) As GLabelView()
        ' Returns every stored localization for the field, in the order MLocalizedLabel.FindAll
        ' gives them.
        Return MLocalizedLabel.FindAll(CompanyCode, Code, 0, GDeclaration.ELocalizationObjectType.EMoreInfo)
    End Function
End Class
