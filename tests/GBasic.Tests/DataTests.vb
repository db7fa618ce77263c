' GBasic data access (GMDB, GDsn, GMMessage) on both engines: an Access DSN is an SQLite file,
' a SQL Server DSN a MariaDB database. Both are created by GMDB from the schema <name>.sql.
Public Class DataFixture
    Implements IDisposable

    ''' <summary>
    ''' One random name is used for the DSNs, the folder, the schema file and the MariaDB database,
    ''' so runs do not collide.
    ''' </summary>
    Public ReadOnly Name As String = "gbtest" & Guid.NewGuid().ToString("N").Substring(0, 8)
    Public ReadOnly Folder As String = Path.Combine(Path.GetTempPath(), Name)
    ''' <summary>
    ''' The file sits beside the test assembly and is named after the database both DSNs open.
    ''' </summary>
    Private ReadOnly _schema As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, Name & ".sql")

    Public Sub New()
        ' Order is a reserved word, so the table and its columns are bracketed in every query.
        File.WriteAllText(_schema, "CREATE TABLE [Order] ([Code] VARCHAR(10), [Label] VARCHAR(40), [Photo] BLOB);")
        Assert.True(GBasic.GDsn.MakeDsnAccess(Dsn("Access"), Path.Combine(Folder, Name & ".mdb")).Save(False))
        ' The SQL Server DSN names a database called Name on the given server.
        Assert.True(GBasic.GDsn.MakeDsnSQLServer(Dsn("SQLServer"), "SRVSQL\GESKI", Name).Save(False))
    End Sub

    Public Function Dsn(ByVal engine As String) As String
        Return Name & engine
    End Function

    ''' <summary>The database of the engine, emptied.</summary>
    Public Function Open(ByVal engine As String) As GBasic.GMDB
        Dim db As New GBasic.GMDB
        ' The fixture is shared by every test in the class, so each Open empties the table first.
        Assert.True(db.Init(Dsn(engine)), GBasic.GBGlobal.GB.Error.ToString())
        Assert.True(db.ExecuteQuery("DELETE FROM [Order]"))
        Return db
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Using db As New GBasic.GMDB
            ' The MariaDB database is dropped only when the DSN still opens, then both DSNs and
            ' the local files are removed.
            If db.Init(Dsn("SQLServer")) Then db.ExecuteQuery("DROP DATABASE [" & Name & "]")
        End Using
        For Each engine As String In {"Access", "SQLServer"}
            GBasic.GDsn.GetDSN(Dsn(engine)).Delete()
        Next
        File.Delete(_schema)
        If Directory.Exists(Folder) Then Directory.Delete(Folder, True)
    End Sub
End Class

Public Class DataTests
    Implements IClassFixture(Of DataFixture)

    Private ReadOnly _fixture As DataFixture

    Public Sub New(ByVal fixture As DataFixture)
        _fixture = fixture
    End Sub

    Private Shared Sub Insert(ByVal db As GBasic.GMDB, ParamArray codes() As String)
        For Each code As String In codes
            ' Codes are pasted into the SQL literal, so they must not contain a quote.
            Assert.True(db.ExecuteQuery("INSERT INTO [Order] ([Code]) VALUES ('" & code & "')"))
        Next
    End Sub

    <Theory, InlineData("Access"), InlineData("SQLServer")>
    Public Sub TopBracketsAndConcatenationRunOnBothEngines(ByVal engine As String)
        Using db As GBasic.GMDB = _fixture.Open(engine)
            Insert(db, "A", "B", "C")
            Dim rs As GBasic.GMDBResultSet = Nothing, count As Integer
            ' The inner TOP 2 keeps A and B. The outer query, ordered descending, keeps B, and +
            ' joins the text, giving "B-B".
            Assert.True(db.ExecuteQueryWithResult("SELECT TOP 1 [Code]+'-'+[Code] AS Pair FROM (SELECT TOP 2 [Code] FROM [Order] ORDER BY [Code]) AS t ORDER BY [Code] DESC", rs, count), GBasic.GBGlobal.GB.Error.ToString())
            Assert.Equal(1, count)
            Assert.Equal("B-B", rs.rdoColumns("Pair").Value)
        End Using
    End Sub

    <Theory, InlineData("Access"), InlineData("SQLServer")>
    Public Sub JetIsNullRunsOnBothEngines(ByVal engine As String)
        Using db As GBasic.GMDB = _fixture.Open(engine)
            ' Label is " Anna " for A. B is inserted with no Label, and neither row has a Photo,
            ' so both pass IsNull([Photo]).
            Assert.True(db.ExecuteQueryWithParameters("INSERT INTO [Order] ([Code], [Label]) VALUES (@p0, @p1)", "A", " Anna "))
            Insert(db, "B")
            ' As the family list names a member (Jet), with a CASE that both engines know in place of IIf.
            Dim rs As GBasic.GMDBResultSet = Nothing, count As Integer
            ' One-argument IsNull tests for NULL. For B the trimmed Label is NULL, so the CASE
            ' gives "-".
            Assert.True(db.ExecuteQueryWithResult("SELECT RTRIM([Code])+' '+CASE WHEN NOT IsNull(LTRIM(RTRIM([Label]))) THEN LTRIM(RTRIM([Label])) ELSE '-' END AS Name FROM [Order] WHERE IsNull([Photo]) ORDER BY [Code]", rs, count), GBasic.GBGlobal.GB.Error.ToString())
            Assert.Equal(2, count)
            Assert.Equal("A Anna", rs.rdoColumns("Name").Value)
            rs.MoveNext()
            Assert.Equal("B -", rs.rdoColumns("Name").Value)
        End Using
    End Sub

    <Theory, InlineData("Access"), InlineData("SQLServer")>
    Public Sub PlusBesideAStringFunctionJoinsTexts_BetweenNumbersAdds(ByVal engine As String)
        Using db As GBasic.GMDB = _fixture.Open(engine)
            Assert.True(db.ExecuteQueryWithParameters("INSERT INTO [Order] ([Code], [Label]) VALUES (@p0, @p1)", "AB", "1"))
            ' As the sale history's Label column (SydeLor's mdiClient): code, usage as text, label.
            Dim rs As GBasic.GMDBResultSet = Nothing, count As Integer
            ' GCStr wraps the numeric expression as text for the engine. [Label]+1 on "1" is 2, so
            ' the row reads "AB" + "2" + " " + "AB" = "AB2 AB".
            Dim usage As String = GBasic.GBGlobal.GB.SQLConverter.GCStr(db.BaseType, "[Label]+1")
            Assert.True(db.ExecuteQueryWithResult("SELECT LTRIM(RTRIM([Code]))+LTRIM(RTRIM(" & usage & "))+' '+LTRIM(RTRIM([Code])) AS Label, [Label]+1 AS Next FROM [Order]", rs, count), GBasic.GBGlobal.GB.Error.ToString())
            Assert.Equal("AB2 AB", rs.rdoColumns("Label").Value)
            Assert.Equal(2, CInt(rs.rdoColumns("Next").Value))
        End Using
    End Sub

    <Theory, InlineData("Access"), InlineData("SQLServer")>
    Public Sub ComparisonWithNullIsATestOfNull_AssignmentStays(ByVal engine As String)
        Using db As GBasic.GMDB = _fixture.Open(engine)
            Insert(db, "A", "B")
            Dim rs As GBasic.GMDBResultSet = Nothing, count As Integer
            ' = NULL in WHERE acts as IS NULL, so only A (whose Label is NULL) gets 'x'. In SET, =
            ' NULL stays an assignment.
            Assert.True(db.ExecuteQuery("UPDATE [Order] SET [Label] = 'x', [Photo] = NULL WHERE [Code] = 'A' AND [Label] = NULL"), GBasic.GBGlobal.GB.Error.ToString())
            ' After the update only A has a Label and no Photo. B's Label is still NULL, so <>
            ' NULL excludes it.
            Assert.True(db.ExecuteQueryWithResult("SELECT [Code] FROM [Order] WHERE [Label] <> NULL AND [Photo] = NULL", rs, count), GBasic.GBGlobal.GB.Error.ToString())
            Assert.Equal(1, count)
            Assert.Equal("A", rs.rdoColumns("Code").Value)
        End Using
    End Sub

    <Fact>
    Public Sub SelectListAliasNamesItsExpressionOnMariaDB_ComparisonsStay()
        ' MariaDB only: the alias = expression form is checked just on that engine.
        Using db As GBasic.GMDB = _fixture.Open("SQLServer")
            Insert(db, "A", "B", "C")
            Assert.True(db.ExecuteQuery("UPDATE [Order] SET Label = ' Anna ', Photo = NULL WHERE Code = 'A'"), GBasic.GBGlobal.GB.Error.ToString())
            ' As the family list names a member (SQL Server): Name = CASE ... END.
            Dim rs As GBasic.GMDBResultSet = Nothing, count As Integer
            ' A has Label " Anna " and gets "A Anna". B's Label is NULL, so it gets just "B". C is
            ' filtered out. The = inside CASE WHEN stays a comparison, giving Head 1 for A and 0
            ' for B.
            Assert.True(db.ExecuteQueryWithResult("SELECT [Code], Name = CASE WHEN [Label] IS NULL THEN LTRIM(RTRIM([Code])) ELSE LTRIM(RTRIM([Code]))+' '+LTRIM(RTRIM([Label])) END, Head = CASE WHEN [Code] = 'A' THEN 1 ELSE 0 END FROM [Order] WHERE [Code] <> 'C' ORDER BY [Code]", rs, count), GBasic.GBGlobal.GB.Error.ToString())
            Assert.Equal(2, count)
            Assert.Equal("A Anna", rs.rdoColumns("Name").Value)
            Assert.Equal(1, CInt(rs.rdoColumns("Head").Value))
            rs.MoveNext()
            Assert.Equal("B", rs.rdoColumns("Name").Value)
            Assert.Equal(0, CInt(rs.rdoColumns("Head").Value))
        End Using
    End Sub

    <Theory, InlineData("Access"), InlineData("SQLServer")>
    Public Sub PadViewIsRebuiltAndReadOnBothEngines(ByVal engine As String)
        Using db As GBasic.GMDB = _fixture.Open(engine)
            ' Label is given as an empty GBString. The view only returns A when that Label reads
            ' as NULL.
            Assert.True(db.ExecuteQueryWithParameters("INSERT INTO [Order] ([Code], [Label]) VALUES (@p0, @p1)", New GBasic.GBString("A"), New GBasic.GBString("")))
            Insert(db, "B")
            ' On Access the view is dropped with DROP TABLE and on MariaDB with DROP VIEW. The
            ' first drop's result is not checked because the view may not exist yet.
            Dim drop As String = If(engine = "Access", "DROP TABLE ", "DROP VIEW ")
            ' Building the view twice checks that it can be dropped and rebuilt.
            For pass As Integer = 1 To 2
                db.ExecuteQuery(drop & "OrderView")
                Assert.True(db.ExecuteQuery("CREATE VIEW OrderView AS (SELECT '' & RTRIM([Code]) & '|x' AS Id FROM [Order] WHERE [Label] IS NULL AND [Code] = 'A') UNION (SELECT [Code] AS Id FROM [Order] WHERE [Code] = 'B')"), GBasic.GBGlobal.GB.Error.ToString())
            Next
            Dim rs As GBasic.GMDBResultSet = Nothing, count As Integer
            ' Excluding B leaves only A's row, built with & as '' + "A" + "|x".
            Assert.True(db.ExecuteQueryWithParameters("SELECT TOP 1 Id FROM OrderView WHERE Id <> @p0 ORDER BY Id", rs, count, "B"))
            Assert.Equal("A|x", rs.rdoColumns("Id").Value)
            db.ExecuteQuery(drop & "OrderView")
        End Using
    End Sub

    <Fact>
    Public Sub ResultSetCountsAndWalksToEOF()
        Using db As GBasic.GMDB = _fixture.Open("Access")
            ' Inserted out of order, so the ORDER BY is what yields "ABC".
            Insert(db, "B", "A", "C")
            Dim rs As GBasic.GMDBResultSet = Nothing, count As Integer, codes As String = ""
            Assert.True(db.ExecuteQueryWithResult("SELECT [Code], [Label] FROM [Order] ORDER BY [Code]", rs, count))
            Assert.Equal(3, count)
            Do While Not rs.EOF
                codes &= rs.rdoColumns("Code").Value
                ' Label was never set, so each row reads DBNull.
                Assert.True(IsDBNull(rs.get_rdoColumns("Label").Value))
                rs.MoveNext()
            Loop
            Assert.Equal("ABC", codes)
        End Using
    End Sub

    <Theory, InlineData("Access"), InlineData("SQLServer")>
    Public Sub TransactionEndedWithFalseLeavesNothing(ByVal engine As String)
        Using db As GBasic.GMDB = _fixture.Open(engine)
            Assert.True(db.BeginTransaction())
            Insert(db, "T")
            ' EndTransaction(False) discards the insert, so the table is empty again.
            Assert.True(db.EndTransaction(False))
            Dim rs As GBasic.GMDBResultSet = Nothing, count As Integer
            Assert.True(db.ExecuteQueryWithResult("SELECT [Code] FROM [Order]", rs, count))
            Assert.Equal(0, count)
        End Using
    End Sub

    <Theory, InlineData("Access"), InlineData("SQLServer")>
    Public Sub UpdateBlobWritesBytesThatReadBack(ByVal engine As String)
        Dim photo As String = Path.Combine(_fixture.Folder, "photo.jpg")
        ' The bytes include 0 and 255, and the value read back must match them exactly.
        Dim bytes() As Byte = {0, 1, 2, 255}
        File.WriteAllBytes(photo, bytes)
        Using db As GBasic.GMDB = _fixture.Open(engine)
            Insert(db, "P")
            ' Writes the file's content into Photo for the rows the WHERE text selects.
            Assert.True(db.UpdateBlob("[Order]", "[Photo]", "WHERE [Code]='P'", photo))
            Dim rs As GBasic.GMDBResultSet = Nothing
            Assert.True(db.ExecuteQueryWithResultNoNbr("SELECT [Photo] FROM [Order]", rs))
            Assert.Equal(bytes, CType(rs.rdoColumns("Photo").Value, Byte()))
        End Using
    End Sub

    <Fact>
    Public Sub SavedAccessDsnOpensByName()
        Dim name As String = _fixture.Name & "Saved"
        Dim file As String = Path.Combine(_fixture.Folder, "Saved.mdb")
        Directory.CreateDirectory(_fixture.Folder)
        ' An empty file is enough for the Access DSN to open.
        IO.File.WriteAllBytes(file, New Byte() {})
        Assert.True(GBasic.GDsn.MakeDsnAccess(name, file).Save(False))
        ' kind starts as SQL Server. The two asserts below can only both pass if Find wrote the
        ' DSN's real driver kind into it.
        Dim dsn As New GBasic.GDsn, kind As GBasic.GDeclaration.EDBDriverType = GBasic.GDeclaration.EDBDriverType.EDBSQLServer
        Assert.True(dsn.Find(name, kind))
        Assert.Equal(file, dsn.AccessDBQ)
        Using db As New GBasic.GMDB
            Assert.True(db.Init(name))
            Assert.Equal(kind, db.BaseType)
            Assert.NotEqual(GBasic.GDeclaration.EDBDriverType.EDBSQLServer, db.BaseType)
        End Using
        dsn.Delete()
        Assert.Null(GBasic.GDsn.GetDSN(name))
    End Sub

    <Fact>
    Public Sub MissingDsnFailsWithGError()
        Using db As New GBasic.GMDB
            ' Opening a DSN that was never saved fails.
            Assert.False(db.Init(_fixture.Name & "Missing"))
        End Using
        Assert.Contains(_fixture.Name & "Missing", GBasic.GBGlobal.GB.Error.ToString())
        ' The error names the DSN and carries number 10.
        Assert.Equal(10, GBasic.GBGlobal.GB.Error.ErrNumber)
    End Sub

    <Fact>
    Public Sub MessageFoundOrNamedByDomainAndNumber()
        Dim file As String = Path.Combine(_fixture.Folder, "Message", "GMTest.mdb")
        Dim messages As New GBasic.GMMessage
        ' The first Init uses a file that does not exist yet. DAO then inserts into its Message
        ' table.
        Assert.True(messages.Init(file))
        Dim dao As New GBasic.GMDBDAO
        Assert.True(dao.Init(file))
        Assert.True(dao.ExecuteQuery("INSERT INTO Message (Domain, Code, Message) VALUES (27, 3, 'Export done')"))
        dao.Dispose()
        ' Init runs again after the insert, so FindMessage sees the new row.
        Assert.True(messages.Init(file))
        Assert.Equal("Export done", messages.FindMessage(27, 3))
        ' When there is no message, the result is "domain.code", giving "27.4".
        Assert.Equal("27.4", messages.FindMessage(27, 4))
    End Sub

    <Fact>
    Public Sub DaoRunsJetSqlAcrossTwoAccessFiles()
        Directory.CreateDirectory(_fixture.Folder)
        ' target is built with a backslash because it is pasted into the Jet IN clause.
        Dim source As String = Path.Combine(_fixture.Folder, "Source.mdb"), target As String = _fixture.Folder & "\Target.mdb"
        ' Both files get the same Period row: P1 dated 2024-01-31.
        For Each file As String In {source, Path.Combine(_fixture.Folder, "Target.mdb")}
            Using db As New GBasic.GMDBDAO
                IO.File.WriteAllBytes(file, New Byte() {})
                Assert.True(db.Init(file))
                Assert.True(db.ExecuteQuery("CREATE TABLE Period (Code VARCHAR(10), StartDate DATETIME)"))
                Assert.True(db.ExecuteQuery("INSERT INTO Period VALUES ('P1', '2024-01-31 00:00:00')"))
            End Using
        Next
        Using db As New GBasic.GMDBDAO
            Assert.True(db.Init(source))
            ' Jet SELECT INTO ... IN creates GPeriod inside the target file, with StartDate moved
            ' 2 days to 2024-02-02.
            Assert.True(db.ExecuteQuery("SELECT Code, dateadd('d', 2, StartDate) AS StartDate INTO GPeriod IN '" & target & "' FROM Period"))
        End Using
        Using db As New GBasic.GMDBDAO
            Dim rs As DAO.Recordset = Nothing, count As Integer
            Assert.True(db.Init(target))
            ' The update join copies GPeriod's date onto the target's own Period row, which must
            ' remain the only row.
            Assert.True(db.ExecuteQuery("UPDATE Period INNER JOIN GPeriod ON (Period.Code = GPeriod.Code) SET Period.StartDate = GPeriod.StartDate"))
            Assert.True(db.ExecuteQueryWithResult("SELECT Code, StartDate FROM Period", rs, count))
            Assert.Equal(1, count)
            Assert.Equal("2024-02-02 00:00:00", CDate(rs.Fields("StartDate").Value).ToString("yyyy-MM-dd HH:mm:ss"))
            rs.MoveNext()
            Assert.True(rs.EOF)
        End Using
    End Sub
End Class
