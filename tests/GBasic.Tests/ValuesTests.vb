' SQL text that GBasic's value wrappers and helpers give for both database kinds.
Public Class ValuesTests
    ''' <summary>
    ''' Short names for the two driver kinds that the date and boolean helpers switch on.
    ''' </summary>
    Private Const Access As GDeclaration.EDBDriverType = GDeclaration.EDBDriverType.EDDriverADOAccess
    Private Const Server As GDeclaration.EDBDriverType = GDeclaration.EDBDriverType.EDBSQLServer

    <Fact>
    Public Sub StringLiteralsDoubleQuotesAndEmptyIsNull()
        Dim name As New GBString("O'Brien")
        ' Single quotes inside the text are doubled, and the result is wrapped in quotes.
        Assert.Equal("'O''Brien'", name.VBtoSQL())
        Assert.Equal("='O''Brien'", name.VBtoSQLEgal())
        Assert.Equal("<>'O''Brien'", name.VBtoSQLDiff())
        Dim empty As New GBString("")
        ' An empty string becomes NULL rather than ''. The equality and difference forms then
        ' switch to IS NULL and IS NOT NULL, because "= NULL" never matches in SQL.
        Assert.Equal("NULL", empty.VBtoSQL())
        Assert.Equal(" IS NULL", empty.VBtoSQLEgal())
        ' The shared overload treats Nothing the same way as an empty string.
        Assert.Equal(" IS NULL", GBString.VBtoSQLEgal(Nothing))
        Assert.Equal(" IS NOT NULL", empty.VBtoSQLDiff())
    End Sub

    <Fact>
    Public Sub StringReadBackTrimsPaddingAndNull()
        Dim code As New GBString("x")
        ' Trailing padding, such as that of a fixed-width column, is trimmed on read. DBNull reads
        ' back as an empty string, not as Nothing.
        code.SQLToVB("AB   ")
        Assert.Equal("AB", code.Value)
        code.SQLToVB(DBNull.Value)
        Assert.Equal("", code.Value)
    End Sub

    <Fact>
    Public Sub DateLiteralsFollowTheKind()
        Dim d As New GBDate(New Date(2024, 1, 31, 10, 20, 30))
        ' For Access, DateVBtoSQL keeps a time part but sets it to midnight. SQL Server gets the
        ' date alone.
        Assert.Equal("'2024-01-31 00:00:00'", d.DateVBtoSQL(Access))
        Assert.Equal("'2024-01-31'", d.DateVBtoSQL(Server))
        ' DateTimeVBtoSQL keeps the time for both kinds; the shared overload takes a plain Date.
        Assert.Equal("'2024-01-31 10:20:30'", d.DateTimeVBtoSQL(Access))
        Assert.Equal("'2024-01-31 10:20:30'", GBDate.DateTimeVBtoSQL(d.Value, Server))
        ' After SetDateNull, DateIsNull holds and the literal becomes NULL.
        d.SetDateNull()
        Assert.True(d.DateIsNull())
        Assert.Equal("NULL", d.DateTimeVBtoSQL(Server))
    End Sub

    <Fact>
    Public Sub BooleanLiteralsFollowTheKindAndReadBack()
        ' Access gets the words True and False, while SQL Server gets 1 and 0.
        Assert.Equal("True", New GBBoolean(True).VBtoSQL(Access))
        Assert.Equal("False", GBBoolean.VBtoSQL(False, Access))
        Assert.Equal("1", New GBBoolean(True).VBtoSQL(Server))
        Assert.Equal("0", New GBBoolean(False).VBtoSQL(Server))
        ' ConvertFromSQL reads both -1 (Access's true) and the text "True" as true. DBNull and a
        ' Long zero read as false.
        Assert.True(GBBoolean.ConvertFromSQL(-1))
        Assert.True(GBBoolean.ConvertFromSQL("True"))
        Assert.False(GBBoolean.ConvertFromSQL(DBNull.Value))
        Assert.False(GBBoolean.ConvertFromSQL(0L))
    End Sub

    <Fact>
    Public Sub LikeCriteriaTranslatesWildcards()
        ' * becomes % and ? becomes _. With True, a % is added at the end, so "D'A" gives 'D''A%'.
        ' "CD*" gives 'CD%', which shows that no second % is added when the text already ends in a
        ' wildcard.
        Assert.Equal("'AB%C_'", New GBString("AB*C?").TranslateLikeCriteria(False))
        Assert.Equal("'D''A%'", New GBString("D'A").TranslateLikeCriteria(True))
        Assert.Equal("'CD%'", GBString.TranslateLikeCriteria("CD*", True))
    End Sub

    <Fact>
    Public Sub DateParsingAndArithmeticAsCallersUseThem()
        ' ParseStringRevDB reads yyyyMMdd, and DateFormatStringDB writes the same form back.
        ' Adding one day to 20240131 crosses the month to 20240201.
        Dim start As New GBDate(GBDate.ParseStringRevDB("20240131"))
        Dim nextDay As New GBDate(start.Value.AddDays(1))
        Assert.Equal("20240201", nextDay.DateFormatStringDB)
        Assert.True(nextDay.IsSupTo(start))
        Assert.False(start.IsSupTo(nextDay))
        Assert.True(start.IsInfOrEgalTo(start))
        ' IsDayEgalTo compares only the day, so 05:00 on the same date counts as equal.
        Assert.True(New GBDate(start.Value.AddHours(5)).IsDayEgalTo(start))
        Dim read As New GBDate
        ' SQLToVB parses the database text form "yyyy-MM-dd HH:mm:ss", time included.
        read.SQLToVB("2024-01-31 10:20:30")
        Assert.Equal(New Date(2024, 1, 31, 10, 20, 30), read.Value)
        Dim iso As New GBDate
        ' A round trip through the ISO 8601 text keeps the value exactly. Text with month 13 is
        ' refused with False rather than an exception.
        Assert.True(iso.ConvertFromISO8601DateTime(read.ConvertToISO8601DateTime()))
        Assert.Equal(read.Value, iso.Value)
        Assert.False(iso.ConvertFromISO8601DateTime("31/13/2024"))
    End Sub

    <Fact>
    Public Sub CreateSQLLimitationEqualOrDifferentPlainOrPattern()
        Dim gb As GGBasic = GBGlobal.GB
        ' The first argument picks = (True) or <> (False), and plain text is quoted with its
        ' single quotes doubled.
        Assert.Equal("C.Name='Dupont'", gb.CreateSQLLimitation(True, "C.Name", "Dupont", False))
        Assert.Equal("C.Name<>'O''Brien'", gb.CreateSQLLimitation(False, "C.Name", "O'Brien", False))
        ' A value holding % switches the comparison to LIKE or NOT LIKE. A value that already
        ' comes quoted, as here, is not quoted again, and an unquoted one, as in the next line,
        ' gets quotes.
        Assert.Equal("C.Name LIKE 'DU%'", gb.CreateSQLLimitation(True, "C.Name", New GBString("DU*").TranslateLikeCriteria(False), False))
        Assert.Equal("C.Name NOT LIKE 'DU%'", gb.CreateSQLLimitation(False, "C.Name", "DU%", False))
        ' The trailing space of the field name is dropped, and the already quoted VBtoSQL literal
        ' is used as it stands.
        Assert.Equal("O.Code='X1'", gb.CreateSQLLimitation(True, "O.Code ", New GBString("X1").VBtoSQL(), False))
    End Sub
End Class
