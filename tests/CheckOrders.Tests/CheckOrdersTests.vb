Imports System.Reflection
Imports Microsoft.Win32
Imports CheckOrders
Imports CheckOrdersExample

''' <summary>
''' The example's workstation (CheckOrdersWorkstation) in a folder of its own, with DSNs of its own
''' (the shared registry's folders and DSNs put aside and restored), and one frmCheckOrder loaded as
''' the program loads it (GBasic, DallaBex, GDta). UseEngine sets the data up again on SQLite or MariaDB.
''' </summary>
Public Class CheckOrdersFixture
    Implements IDisposable

    ''' <summary>
    ''' The GENERAL key under the default user's hive. Its G7Path, GPath and GLocalPath values are
    ''' recorded here and put back in Dispose.
    ''' </summary>
    Private Const General As String = ".Default\Software\IXNOREL\GENERAL"
    Public Const Dsn As String = "CheckOrdersTests"
    ''' <summary>
    ''' Each of these DSNs is saved and deleted before Setup and deleted again in Dispose, before
    ''' the saved ones are restored. A DSN made by the tests therefore never outlives the fixture.
    ''' </summary>
    Private ReadOnly _dsns() As String = {Dsn, Dsn & "Local", Dsn & "Dta", "GData", "GSafe", "GDevice", "GGQuery", "GDCBlock", "GDCRide", "GDCBedDay", "GDCReservation", "GDCComm"}
    ''' <summary>
    ''' A folder of its own for each fixture, named from the first eight hex digits of a new GUID,
    ''' for example checkorderstest3f2a9c1b.
    ''' </summary>
    Public ReadOnly Root As String = Path.Combine(Path.GetTempPath(), "checkorderstest" & Guid.NewGuid().ToString("N").Substring(0, 8))
    Public ReadOnly Form As frmCheckOrder
    Private ReadOnly _saved As New Dictionary(Of String, Object)
    Private ReadOnly _savedDsns As New List(Of GDsn)

    Public Sub New()
        Using key As RegistryKey = Registry.Users.CreateSubKey(General)
            For Each name As String In {"G7Path", "GPath", "GLocalPath"}
                ' GetValue gives Nothing for a missing value. Dispose relies on that Nothing to
                ' delete the value rather than write it back.
                _saved(name) = key.GetValue(name)
            Next
        End Using
        For Each name As String In _dsns
            Dim saved As GDsn = GDsn.GetDSN(name)
            ' Removed so that Setup creates its own DSN under that name; the saved copy comes back
            ' in Dispose through Save(False).
            If saved IsNot Nothing Then _savedDsns.Add(saved) : saved.Delete()
        Next
        GBGlobal.GB.SetNoMsgBoxForError()
        CheckOrdersWorkstation.Setup(Root, False, Dsn, Dsn & "Dta")
        Form = New frmCheckOrder
        ' Runs the Load handler with a sender of Nothing, as an event would. The assertion then
        ' checks that loading left no result text.
        Invoke("frmCheckOrder_Load", Nothing, EventArgs.Empty)
        Assert.Equal("", Form.Controls("txtResult").Text)
    End Sub

    Public Sub UseEngine(ByVal sqlServer As Boolean)
        ' Setup runs again for each test, so every test starts from the same data whatever an
        ' earlier test changed. Both connections must succeed; otherwise the assertion message
        ' carries GB.Error.
        CheckOrdersWorkstation.Setup(Root, sqlServer, Dsn, Dsn & "Dta")
        Assert.True(New DallaBex.GGCGlobal().GGC.ConnectDB() AndAlso GDta.GGDta.ConnectDB(), GBGlobal.GB.Error.ToString())
    End Sub

    ''' <summary>Runs a step of the form, as cmdBegin_Click runs it.</summary>
    Public Function Invoke(ByVal name As String, ByVal ParamArray args() As Object) As Object
        ' Looks the method up among the non-public instance methods. A misspelt name gives Nothing
        ' from GetMethod, so the failure is a NullReferenceException, not a missing-method
        ' message.
        Return GetType(frmCheckOrder).GetMethod(name, BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(Form, args)
    End Function

    ''' <summary>The first column of a query's rows, sorted.</summary>
    Public Function Rows(ByVal dsnName As String, ByVal query As String, ByVal ParamArray values() As Object) As String()
        Dim rs As GMDBResultSet = Nothing
        Dim result As New List(Of String)
        Using db As New GMDB
            ' The query and its values go through ExecuteQueryWithParameters. If Init or the query
            ' fails, the test stops here with GB.Error as the message.
            Assert.True(db.Init(dsnName) AndAlso db.ExecuteQueryWithParameters(query, rs, 0, values), GBGlobal.GB.Error.ToString())
        End Using
        Do While Not rs.EOF
            result.Add(GBString.ConvertFromSQL(rs.rdoColumns(0)))
            rs.MoveNext()
        Loop
        ' Sorted so that callers compare sets of values, whatever order the engine returns the
        ' rows in.
        result.Sort()
        Return result.ToArray()
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Closes the form first, then both connections, before the DSNs they use are deleted and
        ' the saved ones restored.
        Form.Dispose()
        Call New DallaBex.GGCGlobal().GGC.DisconnectDB()
        Call New GData.GDGlobal().GD.DisconnectDB()
        For Each name As String In _dsns
            GDsn.GetDSN(name)?.Delete()
        Next
        For Each saved As GDsn In _savedDsns
            saved.Save(False)
        Next
        Using key As RegistryKey = Registry.Users.CreateSubKey(General)
            For Each name As String In _saved.Keys
                ' DeleteValue is called with throwOnMissing False, so a value that was absent
                ' before and is still absent raises nothing.
                If _saved(name) Is Nothing Then key.DeleteValue(name, False) Else key.SetValue(name, _saved(name))
            Next
        End Using
        Try
            Directory.Delete(Root, True)
        Catch ex As IOException
        End Try
    End Sub
End Class

Public Class CheckOrdersTests
    Implements IClassFixture(Of CheckOrdersFixture)

    Private ReadOnly _fixture As CheckOrdersFixture
    Private ReadOnly _all() As Object = {CheckOrdersWorkstation.Unpaid(0), CheckOrdersWorkstation.Unpaid(1), CheckOrdersWorkstation.Paid}

    Public Sub New(ByVal fixture As CheckOrdersFixture)
        _fixture = fixture
    End Sub

    <Fact>
    Public Sub GetEmptyOrders_FindsTheOrdersWithoutSaleLine()
        _fixture.UseEngine(False)
        Dim found As List(Of String) = _fixture.Invoke("GetEmptyOrders")
        found.Sort()
        ' Assert.Equal compares arrays element by element, so the sorted result matches only while
        ' Unpaid is itself in sorted order.
        Assert.Equal(CheckOrdersWorkstation.Unpaid, found.ToArray())
    End Sub

    <Fact>
    Public Sub CmdBegin_OrdersNotRead_TellsTheDatabaseError()
        _fixture.UseEngine(False)
        Using db As New GMDB
            ' Renaming the table makes the step's first read fail. The Finally puts the table back
            ' even when the step throws, so later tests find it.
            Assert.True(db.Init(CheckOrdersFixture.Dsn) AndAlso db.ExecuteQuery("ALTER TABLE CurrentOrder RENAME TO CurrentOrderAside"))
            Try
                _fixture.Invoke("cmdBegin_Click", Nothing, EventArgs.Empty)
            Finally
                Assert.True(db.ExecuteQuery("ALTER TABLE CurrentOrderAside RENAME TO CurrentOrder"))
            End Try
        End Using
        ' The form shows the database error message followed by a line break, rather than
        ' throwing.
        Assert.Equal("Erreur de la base de données" & vbCrLf, _fixture.Form.Controls("txtResult").Text)
    End Sub

    <Theory, InlineData(False), InlineData(True)>
    Public Sub RestoreOrders_DeletesOrdersAndPayments_ClearsTheirAccountingDate(ByVal sqlServer As Boolean)
        _fixture.UseEngine(sqlServer)
        _fixture.Invoke("RestoreOrders", New List(Of String)(CheckOrdersWorkstation.Unpaid))
        Dim dsn As String = CheckOrdersFixture.Dsn
        ' Only the paid order keeps its row in CurrentOrder and in EncashPaymentOrder; the unpaid
        ' ones are deleted.
        Assert.Equal({CheckOrdersWorkstation.Paid}, _fixture.Rows(dsn, "SELECT ExternalRef FROM CurrentOrder WHERE ExternalRef IN (@p0, @p1, @p2)", _all))
        Assert.Equal({CheckOrdersWorkstation.Paid}, _fixture.Rows(dsn, "SELECT ExternalRef FROM EncashPaymentOrder WHERE ExternalRef IN (@p0, @p1, @p2)", _all))
        Assert.Equal({CheckOrdersWorkstation.Paid}, _fixture.Rows(dsn & "Dta", "SELECT ConfirmationNumber FROM [Order] WHERE AccountingDate IS NOT NULL"))
        ' In the Dta database the paid order keeps its accounting date, and exactly the unpaid
        ' ones have theirs cleared.
        Assert.Equal(CheckOrdersWorkstation.Unpaid, _fixture.Rows(dsn & "Dta", "SELECT ConfirmationNumber FROM [Order] WHERE AccountingDate IS NULL"))
    End Sub

    ''' <summary>A failed step gives Abandon back (cmdBegin_Click disables it before), else the wait for Continue never ends.</summary>
    <Fact>
    Public Sub RestoreOrders_PaymentsNotDeleted_EnablesAbandon()
        _fixture.UseEngine(False)
        ' Disabled first, so the assertion below proves that RestoreOrders enabled Abandon itself
        ' after the missing table made it fail.
        _fixture.Form.Controls("cmdQuit").Enabled = False
        Using db As New GMDB
            Assert.True(db.Init(CheckOrdersFixture.Dsn) AndAlso db.ExecuteQuery("ALTER TABLE EncashPaymentOrder RENAME TO EncashPaymentOrderAside"))
            Try
                _fixture.Invoke("RestoreOrders", New List(Of String)(CheckOrdersWorkstation.Unpaid))
            Finally
                Assert.True(db.ExecuteQuery("ALTER TABLE EncashPaymentOrderAside RENAME TO EncashPaymentOrder"))
            End Try
        End Using
        Assert.True(_fixture.Form.Controls("cmdQuit").Enabled)
    End Sub

    ''' <summary>Orders whose partner is not found give no company: its positions are not listed (a form of its own, as the program has one).</summary>
    <Fact>
    Public Sub GetCashStates_NoOrderFindsItsPartner_ListsNothing()
        _fixture.UseEngine(False)
        Using db As New GMDB
            Assert.True(db.Init(CheckOrdersFixture.Dsn & "Dta") AndAlso db.ExecuteQuery("DELETE FROM Partner"))
        End Using
        Using form As New frmCheckOrder
            ' A fresh form, not the fixture's, so nothing it kept from earlier tests is used. With
            ' every partner deleted, no desk code is found and getCashStates returns Nothing.
            Assert.Empty(GetType(frmCheckOrder).GetMethod("getCashDeskCode", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(form, {New List(Of String)(CheckOrdersWorkstation.Unpaid)}))
            Assert.Null(GetType(frmCheckOrder).GetMethod("getCashStates", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(form, Nothing))
        End Using
    End Sub

    <Fact>
    Public Sub DeleteCash_RemovesTheNewPositionsOfTheOrdersCashDeskOnly()
        _fixture.UseEngine(False)
        Dim patterns As Object = _fixture.Invoke("getCashDeskCode", New List(Of String)(CheckOrdersWorkstation.Unpaid))
        ' Both the desk patterns and the current positions are taken before NewRun, so the files
        ' NewRun writes count as new ones.
        Dim existing As Object = _fixture.Invoke("getCashStates")
        CheckOrdersWorkstation.NewRun(_fixture.Root)
        ' A desk whose code begins as the web desk's (900 and 90) keeps its new position.
        File.WriteAllText(Path.Combine(CheckOrdersWorkstation.PositionFolder(_fixture.Root), CheckOrdersWorkstation.WebDesk & "0-2.pos"), "")
        _fixture.Invoke("deleteCash", existing, patterns)
        Dim left As New List(Of String)
        For Each file As String In Directory.GetFiles(CheckOrdersWorkstation.PositionFolder(_fixture.Root))
            left.Add(Path.GetFileName(file))
        Next
        ' Ordinal sorting makes the order of the file names match the expected array below.
        left.Sort(StringComparer.Ordinal)
        ' Both of the other desk's files, the web desk's first position and the look-alike desk's
        ' new file remain; only the web desk's new position is gone.
        Assert.Equal({CheckOrdersWorkstation.OtherDesk & "-1.pos", CheckOrdersWorkstation.OtherDesk & "-2.pos", CheckOrdersWorkstation.WebDesk & "-1.pos", CheckOrdersWorkstation.WebDesk & "0-2.pos"}, left.ToArray())
    End Sub
End Class
