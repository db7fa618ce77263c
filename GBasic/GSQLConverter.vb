''' <summary>
''' SQL expressions that differ from one database kind to the other (GGBasic.SQLConverter).
''' Each gives the expression the engine of that kind reads here: the Access store is SQLite,
''' the SQL Server store MariaDB. Arguments are SQL expressions; the result is one too.
''' </summary>
Public Class GSQLConverter
    Private Shared Function IsServer(ByVal BaseType As GDeclaration.EDBDriverType) As Boolean
        Return BaseType = GDeclaration.EDBDriverType.EDBSQLServer
    End Function

    ''' <summary>The expression as text.</summary>
    Public Function GCStr(ByVal BaseType As GDeclaration.EDBDriverType, ByVal Expression As Object) As String
        Return "CAST(" & CStr(Expression) & If(IsServer(BaseType), " AS CHAR)", " AS TEXT)")
    End Function

    ''' <summary>The expression as a whole number.</summary>
    Public Function GCLng(ByVal BaseType As GDeclaration.EDBDriverType, ByVal Expression As String) As String
        Return "CAST(" & Expression & If(IsServer(BaseType), " AS SIGNED)", " AS INTEGER)")
    End Function

    Public Function GTrim(ByVal BaseType As GDeclaration.EDBDriverType, ByVal Expression As String) As String
        Return "LTRIM(RTRIM(" & Expression & "))"
    End Function

    Public Function GLen(ByVal BaseType As GDeclaration.EDBDriverType, ByVal Expression As String) As String
        Return If(IsServer(BaseType), "CHAR_LENGTH(", "LENGTH(") & Expression & ")"
    End Function

    ''' <summary>Length characters of Expression from Start (1-based); both may be expressions.</summary>
    Public Function GMid(ByVal BaseType As GDeclaration.EDBDriverType, ByVal Expression As String, ByVal Start As Object, ByVal Length As Object) As String
        Return "SUBSTR(" & Expression & "," & CStr(Start) & "," & CStr(Length) & ")"
    End Function

    ''' <summary>1-based position of the text Search in Expression, 0 when absent.</summary>
    Public Function GInStr(ByVal BaseType As GDeclaration.EDBDriverType, ByVal Expression As String, ByVal Search As String) As String
        Return "INSTR(" & Expression & ",'" & Search.Replace("'", "''") & "')"
    End Function

    ''' <summary>
    ''' Prefix followed by Expression, with NullValue in place of a NULL Expression, named Alias:
    ''' GReplaceNull(t, "S", "N", "P + ' ' + ", " ") gives "P + ' ' + COALESCE(S,' ') AS N".
    ''' </summary>
    Public Function GReplaceNull(ByVal BaseType As GDeclaration.EDBDriverType, ByVal Expression As String, ByVal [Alias] As String, ByVal Prefix As String, ByVal NullValue As String) As String
        Return Prefix & "COALESCE(" & Expression & ",'" & NullValue.Replace("'", "''") & "') AS " & [Alias]
    End Function

    ''' <summary>The date column, NULL where it holds no real date (empty or before 1900), named Alias.</summary>
    Public Function GReplaceDateNullByNull(ByVal BaseType As GDeclaration.EDBDriverType, ByVal Expression As String, ByVal [Alias] As String) As String
        Return "CASE WHEN " & Expression & " < '1900-01-02' THEN NULL ELSE " & Expression & " END AS " & [Alias]
    End Function

    ''' <summary>The number as text with as many decimals as the format text (an expression) has after its point.</summary>
    Public Function GFormatDouble(ByVal BaseType As GDeclaration.EDBDriverType, ByVal Expression As String, ByVal FormatExpression As Object) As String
        Dim f As String = CStr(FormatExpression)
        Dim decimals As String = "CASE WHEN INSTR(" & f & ",'.')>0 THEN " & GLen(BaseType, f) & "-INSTR(" & f & ",'.') ELSE 0 END"
        If IsServer(BaseType) Then Return "REPLACE(FORMAT(" & Expression & "," & decimals & "),',','')"
        Return "printf('%.*f'," & decimals & "," & Expression & ")"
    End Function

    ''' <summary>Part Interval (yyyy, q, m, d, h, n, s, as in Access) of a date, as a number.</summary>
    Public Function GDatePart(ByVal BaseType As GDeclaration.EDBDriverType, ByVal Interval As String, ByVal Expression As String) As String
        Dim server As String, sqlite As String
        Select Case LCase(Interval)
            Case "yyyy" : server = "YEAR" : sqlite = "%Y"
            Case "m" : server = "MONTH" : sqlite = "%m"
            Case "h" : server = "HOUR" : sqlite = "%H"
            Case "n" : server = "MINUTE" : sqlite = "%M"
            Case "s" : server = "SECOND" : sqlite = "%S"
            Case Else : server = "DAYOFMONTH" : sqlite = "%d"
        End Select
        If IsServer(BaseType) Then Return server & "(" & Expression & ")"
        Return "CAST(strftime('" & sqlite & "'," & Expression & ") AS INTEGER)"
    End Function

    ''' <summary>The date as text in an Access format (dd/mm/yyyy, hh:nn:ss...).</summary>
    Public Function GFormatDate(ByVal BaseType As GDeclaration.EDBDriverType, ByVal Expression As String, ByVal DateFormat As String) As String
        Dim f As String = DateFormat.ToLowerInvariant().Replace("yyyy", "%Y").Replace("yy", "%y").Replace("dd", "%d").Replace("mm", "%m").Replace("hh", "%H").Replace("nn", If(IsServer(BaseType), "%i", "%M")).Replace("ss", If(IsServer(BaseType), "%s", "%S"))
        If IsServer(BaseType) Then Return "DATE_FORMAT(" & Expression & ",'" & f & "')"
        Return "strftime('" & f & "'," & Expression & ")"
    End Function

    ''' <summary>The day of a date-time column (its time cut off).</summary>
    Public Function GConvertDate(ByVal BaseType As GDeclaration.EDBDriverType, ByVal Expression As String) As String
        If IsServer(BaseType) Then Return "CAST(" & Expression & " AS DATE)"
        Return "date(" & Expression & ")"
    End Function

    ''' <summary>A day in the form GBDate.DateVBtoSQL writes for this kind, to compare with it.</summary>
    Public Function GCDate(ByVal BaseType As GDeclaration.EDBDriverType, ByVal Expression As Object) As String
        If IsServer(BaseType) Then Return "CAST(" & CStr(Expression) & " AS DATE)"
        Return "datetime(" & CStr(Expression) & ")"
    End Function
End Class
