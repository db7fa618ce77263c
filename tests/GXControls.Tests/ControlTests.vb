''' <summary>An Access database of its own (an SQLite file, reached by a DSN): countries, and messages of domains 7 and 8.</summary>
Public Class DatabaseFixture
    Implements IDisposable

    Public Const Dsn As String = "GXControlsTests"
    ''' <summary>
    ''' A unique temp file name per fixture, so runs never share a database; Dispose deletes it.
    ''' </summary>
    Public ReadOnly File As String = Path.Combine(Path.GetTempPath(), "gxtest" & Guid.NewGuid().ToString("N").Substring(0, 8) & ".mdb")

    Public Sub New()
        ' The Message table is filled below without being created in this fixture.
        Assert.True(New GBasic.GMMessage().Init(File))
        ' The DSN must be saved before GMDB.Init(Dsn) and before any control that is given
        ' DatabaseFixture.Dsn.
        GBasic.GDsn.MakeDsnAccess(Dsn, File).Save(False)
        Using db As New GBasic.GMDB
            Assert.True(db.Init(Dsn))
            Assert.True(db.ExecuteQuery("CREATE TABLE Country (Code VARCHAR(5), Label VARCHAR(50))"))
            ' With ORDER BY Code the rows come back as CH, FR, IT, so FR sits at index 1 in the
            ' combo test.
            db.InsertDataTable(Table({"Code", "Label"}, {"CH", "Suisse"}, {"FR", "France"}, {"IT", "Italie"}), "Country")
            ' Domain 7 gets two messages and domain 8 one, so a domain-7 list holds exactly two
            ' labels.
            db.InsertDataTable(Table({"Domain", "Code", "Message"}, {7, 1, "égal à"}, {7, 2, "différent de"}, {8, 1, "autre"}), "Message")
        End Using
    End Sub

    ''' <summary>
    ''' Every column is typed Object so rows can mix numbers and strings. Each row array fills the
    ''' columns by position.
    ''' </summary>
    Private Shared Function Table(ByVal columns() As String, ParamArray rows()() As Object) As DataTable
        Dim result As New DataTable
        For Each column As String In columns
            result.Columns.Add(column, GetType(Object))
        Next
        For Each row() As Object In rows
            result.Rows.Add(row)
        Next
        Return result
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        GBasic.GDsn.GetDSN(Dsn)?.Delete()
        IO.File.Delete(File)
    End Sub
End Class

Public Class ControlTests
    Implements IClassFixture(Of DatabaseFixture)

    Private ReadOnly _db As DatabaseFixture

    Public Sub New(ByVal db As DatabaseFixture)
        _db = db
    End Sub

    <Fact>
    Public Sub GMaskAcceptsADateAndRejectsAnImpossibleOne()
        Dim culture As Globalization.CultureInfo = Threading.Thread.CurrentThread.CurrentCulture
        ' fr-FR makes the date day-first. The Finally block puts the previous culture back even if
        ' an assertion fails.
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("fr-FR")
        Try
            Dim mask As New GXMask.GMask With {.Mask = "##/##/####", .PromptInclude = True}
            Dim changes As Integer
            AddHandler mask.Change, Sub() changes += 1
            ' With PromptInclude on, the empty mask shows its prompt characters.
            Assert.Equal("__/__/____", mask.Text)
            mask.Text = "29/02/2028"
            ' A 29 February in a year that is not a leap year is rejected: the text keeps the
            ' valid value and Change is not raised a second time.
            mask.Text = "29/02/2027"
            Assert.Equal("29/02/2028", mask.Text)
            Assert.Equal(1, changes)
        Finally
            Threading.Thread.CurrentThread.CurrentCulture = culture
        End Try
    End Sub

    <Fact>
    Public Sub GNumericRefusesALetterAndRaisesItsChangeEvent()
        Dim number As New GXNumeric.GNumeric
        Dim changes As Integer
        AddHandler number.Change, Sub(sender As Object, e As GXNumeric.GNumeric.ChangeEventArgs) changes += 1
        number.Text = "12"
        ' "12a" and "-3" are both refused, so the text stays "12" and only the first assignment
        ' counts as a change.
        number.Text = "12a"
        number.Text = "-3"
        Assert.Equal("12", number.Text)
        Assert.Equal(1, changes)
    End Sub

    <Fact>
    Public Sub GComboFillsFromAQueryAndBoundTextSelectsByCode()
        Dim combo As New GXCombo.GCombo With {.DSN = DatabaseFixture.Dsn, .SQL = "SELECT Code AS LCode, Label AS LLabel FROM Country ORDER BY Code", .BoundColumn = "LCode", .ListField = "LLabel"}
        Dim changes As Integer
        AddHandler combo.Change, Sub() changes += 1
        combo.BoundText = "FR"
        Assert.Equal({"FR", "France", "FR"}, {combo.BoundText, combo.defText, combo.Text})
        Assert.Equal(1, combo.SelectedIndex)
        ' An unknown code clears the selection to -1, and it raises Change too, which makes two
        ' changes in all.
        combo.BoundText = "XX"
        Assert.Equal(-1, combo.SelectedIndex)
        Assert.Equal(2, changes)
        combo.GConnectClose()
    End Sub

    <Fact>
    Public Sub GSelectorFindsTheLabelOfATypedCodeAndNoneForAnUnknownOne()
        Dim selector As New GXSelector.GSelector With {.DSN = DatabaseFixture.Dsn, .SQL = "SELECT Code AS SCode, Label AS SLabel FROM Country", .CodeField = "SCode", .LabelField = "SLabel"}
        selector.Code = "IT"
        Assert.Equal("Italie", selector.Label)
        selector.Code = "XX"
        Assert.Equal("", selector.Label)
        selector.GConnectClose()
    End Sub

    <Fact>
    Public Sub GEComboListsADomainsLabels()
        Dim combo As New GXECombo.GECombo With {.DatabaseName = _db.File, .Domain = "7"}
        Dim labels As New List(Of String)
        ' Items that leave SelectedItem Nothing are skipped, so only the domain's real entries are
        ' collected; domain 8's message must not appear.
        For i As Integer = 0 To 2
            combo.SelectedIndex = i
            If combo.SelectedItem IsNot Nothing Then labels.Add(DirectCast(combo.SelectedItem, GBasic.GItem).Label)
        Next
        Assert.Equal({"égal à", "différent de"}, labels)
        ' BoundText matches by the message code, so code 2 selects the second entry.
        combo.BoundText = "2"
        Assert.Equal(1, combo.SelectedIndex)
        combo.GConnectClose()
    End Sub
End Class
