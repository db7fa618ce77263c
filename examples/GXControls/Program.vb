''' <summary>
''' One of each of the suite's input controls on a form. The GCombo and the GSelector read a small
''' database that the example makes (GXControls.mdb in the temporary folder, an Access DSN of its
''' own), the GECombo its message domain 7, the GComboBox a GItemList of the same reasons. Sets a
''' date, a number, a combo choice and a code as a form's code does, and prints the values and the
''' events each raised. With --show the form stays open.
''' </summary>
Module Program
    Private Const Dsn As String = "GXControlsExample"
    ''' <summary>
    ''' Shared by the Change handlers set up in Run and by Print: Print clears it before each
    ''' change, so each printed line lists only the events that change raised.
    ''' </summary>
    Private ReadOnly Raised As New List(Of String)

    Function Main(ByVal args() As String) As Integer
        ' The suite's forms are French: dates are dd/MM/yyyy and the decimal separator is a comma.
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("fr-FR")
        ' The folder is removed first so that no database or rows from an earlier run remain.
        Dim root As String = Path.Combine(Path.GetTempPath(), "gxcontrols-example")
        If Directory.Exists(root) Then Directory.Delete(root, True)
        Dim database As String = Path.Combine(root, "GXControls.mdb")
        ' The DSN is made before the Try, and the Finally deletes it on every return or exception
        ' that follows.
        GBasic.GDsn.MakeDsnAccess(Dsn, database).Save(False)
        Try
            Using db As New GBasic.GMDB
                If Not db.Init(Dsn) Then Return Fail()
                db.InsertDataTable(Rows({"Code", "Label"}, {"CH", "Suisse"}, {"FR", "France"}, {"IT", "Italie"}), "Country")
                db.InsertDataTable(Rows({"Code", "Label"}, {"LOST", "Carte perdue"}, {"STOL", "Carte volée"}), "Reason")
                ' A row of domain 8 sits beside the three of domain 7, the domain the GECombo is
                ' set to.
                db.InsertDataTable(Rows({"Domain", "Code", "Message"}, {7, 1, "égal à"}, {7, 2, "différent de"}, {7, 3, "supérieur à"}, {8, 1, "autre domaine"}), "Message")
                ' Returning inside the Using disposes the database, and then the Finally removes
                ' the DSN.
                Return Run(db, database, args.Contains("--show"))
            End Using
        Finally
            GBasic.GDsn.GetDSN(Dsn)?.Delete()
        End Try
    End Function

    Private Function Run(ByVal db As GBasic.GMDB, ByVal database As String, ByVal show As Boolean) As Integer
        Dim form As New Form With {.Text = "GX controls", .ClientSize = New Size(470, 250)}
        Dim mask As New GXMask.GMask With {.Mask = "##/##/####", .PromptInclude = True}
        Dim number As New GXNumeric.GNumeric With {.ViewFormat = "# ##0.00", .Negative = True}
        ' The aliases LCode and LLabel match BoundColumn and ListField; each list text joins code
        ' and label, for example "CH Suisse".
        Dim combo As New GXCombo.GCombo With {.DSN = Dsn, .SQL = "SELECT Code AS LCode, Code + ' ' + Label AS LLabel FROM Country ORDER BY Code", .BoundColumn = "LCode", .ListField = "LLabel", .TextProportion = 0.2, .UpperLower = False}
        Dim messages As New GXECombo.GECombo With {.DatabaseName = database, .Domain = "7", .EmptyAllowed = True}
        Dim selector As New GXSelector.GSelector With {.DSN = Dsn, .SQL = "SELECT Code AS SCode, Label AS SLabel FROM Reason", .CodeField = "SCode", .LabelField = "SLabel", .CodeUpperLower = False}
        Dim box As New GXComboBox.GComboBox With {.VisibleText = False}
        ' The list is built once from the open database, from the same Reason rows that the
        ' GSelector queries through its DSN.
        box.SetItemList(GBasic.GItemList.MakeListCodeOnly(db, "SELECT Code, Label FROM Reason ORDER BY Code", "Code", "Label"))
        Dim controls() As Control = {mask, number, combo, messages, selector, box}
        Dim names() As String = {"GMask", "GNumeric", "GCombo", "GECombo", "GSelector", "GComboBox"}
        ' Row i is placed at y = 10 + 38·i, with its label 4 pixels lower; for example, the GCombo
        ' (i = 2) sits at y 86 with its label at 90. The first two controls are 120 wide and the
        ' others 340.
        For i As Integer = 0 To controls.Length - 1
            form.Controls.Add(New Label With {.Text = names(i), .Location = New Point(10, 14 + i * 38), .AutoSize = True})
            controls(i).SetBounds(110, 10 + i * 38, If(i < 2, 120, 340), 24)
            form.Controls.Add(controls(i))
        Next
        AddHandler mask.Change, Sub() Raised.Add("GMask.Change")
        AddHandler number.Change, Sub(sender As Object, e As GXNumeric.GNumeric.ChangeEventArgs) Raised.Add("GNumeric.Change")
        AddHandler combo.Change, Sub() Raised.Add("GCombo.Change")
        AddHandler messages.Change, Sub() Raised.Add("GECombo.Change")
        AddHandler selector.Change, Sub() Raised.Add("GSelector.Change")
        AddHandler box.Change, Sub() Raised.Add("GComboBox.Change")
        ' The form is shown and its messages are pumped before any value is set, so the controls
        ' exist on screen as a form's code would find them.
        form.Show()
        Application.DoEvents()

        ' An empty action changes nothing, so this line prints the starting value and any events
        ' raised on their own.
        Print("empty date", Sub() Return, Function() mask.Text)
        Print("date 14/02/2026", Sub() mask.Text = "14/02/2026", Function() mask.Text)
        Print("impossible date 31/02/2026", Sub() mask.Text = "31/02/2026", Function() mask.Text)
        Print("number 1234,5", Sub() number.Text = "1234,5", Function() number.Text)
        Print("number 12a", Sub() number.Text = "12a", Function() number.Text)
        Print("GCombo BoundText CH", Sub() combo.BoundText = "CH", Function() combo.BoundText & " / " & combo.defText & " (" & combo.SelectedIndex & ")")
        Print("GECombo BoundText 2", Sub() messages.BoundText = "2", Function() messages.BoundText & " / " & DirectCast(messages.SelectedItem, GBasic.GItem).Label)
        Print("GComboBox code STOL", Sub() box.SelectItemByCode("STOL"), Function() box.GetSelectedCode() & " / " & DirectCast(box.SelectedItem, GBasic.GItem).Label)
        ' XYZ matches no Reason code, and "lost" differs from LOST only by case.
        Print("GSelector code XYZ", Sub() selector.Code = "XYZ", Function() selector.Code & " / '" & selector.Label & "'")
        Print("GSelector code lost", Sub() selector.Code = "lost", Function() selector.Code & " / " & selector.Label)
        Application.DoEvents()
        ' With --show, Application.Run blocks until the user closes the form; otherwise the form
        ' closes at once.
        If show Then Application.Run(form) Else form.Close()
        ' These three controls are the ones given a DSN or a database.
        combo.GConnectClose()
        messages.GConnectClose()
        selector.GConnectClose()
        Return 0
    End Function

    ''' <summary>
    ''' The value is read only after the change has run, and the events are those that the change
    ''' added to Raised.
    ''' </summary>
    Private Sub Print(ByVal action As String, ByVal change As Action, ByVal value As Func(Of String))
        Raised.Clear()
        change()
        Console.WriteLine(action.PadRight(28) & "-> " & value().PadRight(24) & " events: " & If(Raised.Count = 0, "none", String.Join(", ", Raised)))
    End Sub

    ''' <summary>
    ''' Every column is typed Object, so one table can hold both numbers and strings; each values
    ''' array becomes one row, in column order.
    ''' </summary>
    Private Function Rows(ByVal columns() As String, ParamArray values()() As Object) As DataTable
        Dim table As New DataTable
        For Each column As String In columns
            table.Columns.Add(column, GetType(Object))
        Next
        For Each row() As Object In values
            table.Rows.Add(row)
        Next
        Return table
    End Function

    ''' <summary>
    ''' This reports the suite's last error and gives 1 as the exit code.
    ''' </summary>
    Private Function Fail() As Integer
        Console.WriteLine("failed: " & GBasic.GBGlobal.GB.Error.ToString())
        Return 1
    End Function
End Module
