Imports System.Globalization

''' <summary>
''' A date (and time) value as the database sees it; a null date is NULL in SQL.
''' SQL literals follow the database kind: the Access store (SQLite here) keeps dates as
''' 'yyyy-MM-dd HH:mm:ss' text, so a date alone is written at midnight in that same form;
''' SQL Server takes 'yyyy-MM-dd' and 'yyyy-MM-dd HH:mm:ss'.
''' </summary>
Public Class GBDate
    Private mvarValue As Date
    Private mvarIsNull As Boolean = True

    Public Sub New()
    End Sub

    Public Sub New(ByVal Value As Date)
        Me.Value = Value
    End Sub

    Public Property Value() As Date
        Get
            Return mvarValue
        End Get
        Set(ByVal Value As Date)
            mvarValue = Value
            mvarIsNull = False
        End Set
    End Property

    Public Sub SetDateNull()
        mvarValue = Date.MinValue
        mvarIsNull = True
    End Sub

    Public Sub SetDateTimeNull()
        SetDateNull()
    End Sub

    Public Function DateIsNull() As Boolean
        Return mvarIsNull
    End Function

    Public Function DateTimeIsNull() As Boolean
        Return mvarIsNull
    End Function

    Public Sub SQLToVB(ByVal Column As Object)
        Dim v As Object = SQLValue.Of(Column)
        If v Is Nothing Then
            SetDateNull()
        Else
            Value = ToDate(v)
        End If
    End Sub

    ''' <summary>Column value as a Date; NULL gives Date.MinValue.</summary>
    Public Shared Function ConvertDateFromSQL(ByVal Column As Object) As Date
        Dim v As Object = SQLValue.Of(Column)
        If v Is Nothing Then Return Date.MinValue
        Return ToDate(v)
    End Function

    Private Shared Function ToDate(ByVal v As Object) As Date
        If TypeOf v Is Date Then Return CDate(v)
        Dim s As String = CStr(v).Trim()
        Dim d As Date
        If Date.TryParseExact(s, New String() {"yyyy-MM-dd HH:mm:ss", "yyyy-MM-dd HH:mm:ss.FFFFFFF", "yyyy-MM-dd", "yyyy-MM-ddTHH:mm:ss", "yyyyMMdd"}, CultureInfo.InvariantCulture, DateTimeStyles.None, d) Then Return d
        Return CDate(s)
    End Function

    Public Function DateVBtoSQL(ByVal BaseType As GDeclaration.EDBDriverType) As String
        If mvarIsNull Then Return "NULL"
        Return DateVBtoSQL(mvarValue, BaseType)
    End Function

    Public Shared Function DateVBtoSQL(ByVal Value As Date, ByVal BaseType As GDeclaration.EDBDriverType) As String
        If BaseType = GDeclaration.EDBDriverType.EDBSQLServer Then
            Return "'" & Value.ToString("yyyy-MM-dd", CultureInfo.InvariantCulture) & "'"
        End If
        Return "'" & Value.Date.ToString("yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture) & "'"
    End Function

    Public Function DateTimeVBtoSQL(ByVal BaseType As GDeclaration.EDBDriverType) As String
        If mvarIsNull Then Return "NULL"
        Return DateTimeVBtoSQL(mvarValue, BaseType)
    End Function

    Public Shared Function DateTimeVBtoSQL(ByVal Value As Date, ByVal BaseType As GDeclaration.EDBDriverType) As String
        Return "'" & Value.ToString("yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture) & "'"
    End Function

    ''' <summary>The date as the user types it (short date of the current culture); "" when null.</summary>
    Public Function DateFormatString() As String
        If mvarIsNull Then Return ""
        Return mvarValue.ToString("d")
    End Function

    Public Function DateTimeFormatString() As String
        If mvarIsNull Then Return ""
        Return mvarValue.ToString("d") & " " & mvarValue.ToString("HH:mm:ss")
    End Function

    Public ReadOnly Property TimeFormatString() As String
        Get
            If mvarIsNull Then Return ""
            Return mvarValue.ToString("HH:mm:ss")
        End Get
    End Property

    ''' <summary>yyyyMMdd, as file names and stored keys use it.</summary>
    Public ReadOnly Property DateFormatStringDB() As String
        Get
            Return mvarValue.ToString("yyyyMMdd", CultureInfo.InvariantCulture)
        End Get
    End Property

    ''' <summary>Parses yyyyMMdd (the DateFormatStringDB form).</summary>
    Public Shared Function ParseStringRevDB(ByVal Value As String) As Date
        Return Date.ParseExact(Value.Trim(), "yyyyMMdd", CultureInfo.InvariantCulture)
    End Function

    Public Function ConvertToISO8601DateTime() As String
        If mvarIsNull Then Return ""
        Return mvarValue.ToString("yyyy-MM-ddTHH:mm:ss", CultureInfo.InvariantCulture)
    End Function

    ''' <summary>Reads an ISO 8601 date or date-time; an empty text sets null. False when it cannot be read.</summary>
    Public Function ConvertFromISO8601DateTime(ByVal Text As Object) As Boolean
        Dim s As String = If(Text Is Nothing OrElse IsDBNull(Text), "", CStr(Text).Trim())
        If s = "" Then
            SetDateNull()
            Return True
        End If
        Dim d As Date
        If Date.TryParseExact(s, New String() {"yyyy-MM-ddTHH:mm:ss", "yyyy-MM-ddTHH:mm:ss.FFFFFFF", "yyyy-MM-ddTHH:mm:ssK", "yyyy-MM-ddTHH:mm", "yyyy-MM-dd"}, CultureInfo.InvariantCulture, DateTimeStyles.None, d) Then
            Value = d
            Return True
        End If
        Return False
    End Function

    Public Function IsSupTo(ByVal Other As GBDate) As Boolean
        Return mvarValue > Other.Value
    End Function

    Public Function IsSupOrEgalTo(ByVal Other As GBDate) As Boolean
        Return mvarValue >= Other.Value
    End Function

    Public Function IsInfOrEgalTo(ByVal Other As GBDate) As Boolean
        Return mvarValue <= Other.Value
    End Function

    Public Function IsDayEgalTo(ByVal Other As GBDate) As Boolean
        Return mvarValue.Date = Other.Value.Date
    End Function

    Public ReadOnly Property IsToday() As Boolean
        Get
            Return Not mvarIsNull AndAlso mvarValue.Date = Date.Today
        End Get
    End Property
End Class

''' <summary>A period between two dates (filters of the client and order lists).</summary>
Public Class GBTimePeriod
    Public ReadOnly Property StartDate As New GBDate
    Public ReadOnly Property EndDate As New GBDate
End Class
