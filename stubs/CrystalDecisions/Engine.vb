' Stand-in for the Crystal Reports engine (CrystalDecisions.CrystalReports.Engine). The renderer is
' not rebuilt: a ReportDocument loads the .rpt path it is given and, when printed, exported or shown,
' writes what it was asked (report file, title, connections, formulas, selection formula, sort
' fields, parameters, margins, destination) as text. The file's structure is read from its text
' lines, when it has any: "table <Name>: <field>, <field>...", "sort <Table.Field>" (a record sort
' field), "groupsort <Table.Field>" (a group sort field) and "subreport <Name>" (the lines after it
' belong to that subreport). Any other file is a report without tables. Formula fields are made on
' first use of their name. Printer jobs go to <CRYSTAL_SPOOL or tmp/CrystalSpool>/<printer>/.
Imports CrystalDecisions.Shared

Namespace CrystalReports.Engine
    Public Class ReportDocument
        Implements IDisposable
        Public Property FileName As String = ""
        Public Property Name As String = ""
        Public Property RecordSelectionFormula As String = ""
        Public ReadOnly Property SummaryInfo As New SummaryInfo
        Public ReadOnly Property PrintOptions As New PrintOptions
        Public ReadOnly Property DataDefinition As New DataDefinition
        Public ReadOnly Property Database As New Database
        Public ReadOnly Property ReportDefinition As New ReportDefinition
        Private ReadOnly _parameters As New SortedDictionary(Of Integer, Object)

        Public Sub Load(ByVal filename As String)
            ' A missing file throws FileNotFoundException in this stub, while Crystal's Load
            ' throws its own LoadSaveReportException.
            If Not File.Exists(filename) Then Throw New FileNotFoundException("Report file not found", filename)
            Me.FileName = filename
            Name = Path.GetFileNameWithoutExtension(filename)
            Dim target As ReportDocument = Me
            For Each raw As String In File.ReadAllLines(filename)
                Dim line As String = raw.Trim()
                Dim space As Integer = line.IndexOf(" "c)
                If space < 0 Then Continue For
                Dim rest As String = line.Substring(space + 1).Trim()
                Select Case line.Remove(space).ToLowerInvariant()
                    Case "table"
                        Dim colon As Integer = rest.IndexOf(":"c)
                        Dim table As New Table(If(colon < 0, rest, rest.Remove(colon)).Trim())
                        If colon >= 0 Then
                            For Each field As String In rest.Substring(colon + 1).Split(","c)
                                If field.Trim() <> "" Then table.Fields.Add(New DatabaseFieldDefinition(table.Name, field.Trim()))
                            Next
                        End If
                        target.Database.Tables.Add(table)
                    Case "sort", "groupsort"
                        target.DataDefinition.SortFields.Add(New SortField(target.FindField(rest), If(line.StartsWith("group", StringComparison.OrdinalIgnoreCase), SortFieldType.GroupSortField, SortFieldType.RecordSortField)))
                    Case "subreport"
                        target = New ReportDocument With {.Name = rest, .FileName = filename}
                        ReportDefinition.Sections(0).ReportObjects.Add(New SubreportObject(target))
                End Select
            Next
        End Sub

        Private Function FindField(ByVal fullName As String) As DatabaseFieldDefinition
            For Each table As Table In Database.Tables
                For Each field As DatabaseFieldDefinition In table.Fields
                    If field.FormulaName.Equals("{" & fullName & "}", StringComparison.OrdinalIgnoreCase) Then Return field
                Next
            Next
            Dim dot As Integer = fullName.IndexOf("."c)
            Return New DatabaseFieldDefinition(If(dot < 0, "", fullName.Remove(dot)), fullName.Substring(dot + 1))
        End Function

        Public Sub SetParameterValue(ByVal index As Integer, ByVal value As Object)
            _parameters(index) = value
        End Sub

        ''' <summary>The printer's job: the report's text in a new file of the printer's spool folder.</summary>
        Public Sub PrintToPrinter(ByVal nCopies As Integer, ByVal collated As Boolean, ByVal startPageN As Integer, ByVal endPageN As Integer)
            ' The collated flag and the page range are ignored, and nCopies only appears in the
            ' text, so one file stands for the whole job. Crystal prints the pages asked for, that
            ' many times.
            Dim printer As String = If(String.IsNullOrEmpty(PrintOptions.PrinterName), "default", PrintOptions.PrinterName)
            For Each c As Char In Path.GetInvalidFileNameChars()
                printer = printer.Replace(c, "_"c)
            Next
            Dim spool As String = Environment.GetEnvironmentVariable("CRYSTAL_SPOOL")
            If String.IsNullOrEmpty(spool) Then spool = Path.Combine(Path.GetTempPath(), "CrystalSpool")
            Dim folder As String = Path.Combine(spool, printer)
            Directory.CreateDirectory(folder)
            Dim number As Integer = Directory.GetFiles(folder).Length + 1
            File.WriteAllText(Path.Combine(folder, number.ToString("0000") & "-" & Name & ".txt"),
                              Describe() & "Destination: printer " & PrintOptions.PrinterName & ", " & nCopies & " copies" & vbLf)
        End Sub

        Public Sub ExportToDisk(ByVal formatType As ExportFormatType, ByVal fileName As String)
            File.WriteAllText(fileName, Describe() & "Destination: " & formatType.ToString() & " file " & fileName & vbLf)
        End Sub

        ''' <summary>What the report was asked, as text.</summary>
        Friend Function Describe(Optional ByVal indent As String = "") As String
            Dim text As New System.Text.StringBuilder
            text.Append(indent & "Report: " & FileName & If(indent = "", "", " (subreport " & Name & ")") & vbLf)
            If SummaryInfo.ReportTitle <> "" Then text.Append(indent & "Title: " & SummaryInfo.ReportTitle & vbLf)
            For Each table As Table In Database.Tables
                Dim c As ConnectionInfo = table.LogOnInfo.ConnectionInfo
                text.Append(indent & "Table " & table.Name & ": server " & c.ServerName & ", database " & c.DatabaseName & ", user " & c.UserID & ", type " & c.Type.ToString() & vbLf)
            Next
            For Each formula As FormulaFieldDefinition In DataDefinition.FormulaFields
                text.Append(indent & "Formula " & formula.Name & " = " & formula.Text & vbLf)
            Next
            If RecordSelectionFormula <> "" Then text.Append(indent & "Selection: " & RecordSelectionFormula & vbLf)
            For Each sort As SortField In DataDefinition.SortFields
                text.Append(indent & "Sort: " & sort.Field.FormulaName & " " & sort.SortDirection.ToString() & If(sort.SortType = SortFieldType.GroupSortField, " (group)", "") & vbLf)
            Next
            For Each parameter As KeyValuePair(Of Integer, Object) In _parameters
                text.Append(indent & "Parameter " & parameter.Key & " = " & CStr(parameter.Value) & vbLf)
            Next
            If PrintOptions.MarginsApplied Then
                With PrintOptions.PageMargins
                    text.Append(indent & "Margins: left " & .leftMargin & ", top " & .topMargin & ", right " & .rightMargin & ", bottom " & .bottomMargin & vbLf)
                End With
            End If
            For Each section As Section In ReportDefinition.Sections
                For Each ro As ReportObject In section.ReportObjects
                    If ro.Kind = ReportObjectKind.SubreportObject Then text.Append(CType(ro, SubreportObject).Document.Describe(indent & "  "))
                Next
            Next
            Return text.ToString()
        End Function

        ''' <summary>
        ''' The body is empty in this stub, while Crystal's Dispose releases the resources of the
        ''' loaded report.
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Public Class SummaryInfo
        Public Property ReportTitle As String = ""
    End Class

    Public Class PrintOptions
        Public Property PrinterName As String = ""
        Private _margins As PageMargins
        Friend MarginsApplied As Boolean

        Public ReadOnly Property PageMargins As PageMargins
            Get
                ' This gives only margins set through ApplyPageMargins, not the report's own
                ' margins as Crystal does.
                Return _margins
            End Get
        End Property

        Public Sub ApplyPageMargins(ByVal margins As PageMargins)
            _margins = margins
            MarginsApplied = True
        End Sub
    End Class

    Public Class DataDefinition
        Public ReadOnly Property FormulaFields As New FormulaFieldDefinitions
        Public ReadOnly Property SortFields As New SortFields
    End Class

    Public Class FormulaFieldDefinition
        Public Property Name As String
        Public Property Text As String = ""
    End Class

    ''' <summary>The report's formula fields: a name not met yet makes a new field.</summary>
    Public Class FormulaFieldDefinitions
        Inherits List(Of FormulaFieldDefinition)

        Default Public Overloads ReadOnly Property Item(ByVal name As String) As FormulaFieldDefinition
            Get
                ' Crystal's collection throws for a name the report lacks instead of adding a new
                ' field.
                For Each field As FormulaFieldDefinition In Me
                    If String.Equals(field.Name, name, StringComparison.OrdinalIgnoreCase) Then Return field
                Next
                Dim added As New FormulaFieldDefinition With {.Name = name}
                Add(added)
                Return added
            End Get
        End Property
    End Class

    Public Class DatabaseFieldDefinition
        Public ReadOnly Property TableName As String
        Public ReadOnly Property Name As String

        Public Sub New(ByVal tableName As String, ByVal name As String)
            Me.TableName = tableName
            Me.Name = name
        End Sub

        Public ReadOnly Property FormulaName As String
            Get
                Return "{" & TableName & "." & Name & "}"
            End Get
        End Property
    End Class

    Public Class SortField
        Public Property Field As DatabaseFieldDefinition
        Public ReadOnly Property SortType As SortFieldType
        Public Property SortDirection As SortDirection = SortDirection.AscendingOrder

        Friend Sub New(ByVal field As DatabaseFieldDefinition, ByVal sortType As SortFieldType)
            Me.Field = field
            Me.SortType = sortType
        End Sub
    End Class

    Public Class SortFields
        Inherits List(Of SortField)

        ''' <summary>Starts the enumeration again; the sort fields stay as the report holds them.</summary>
        Public Sub Reset()
        End Sub
    End Class

    Public Class Database
        Public ReadOnly Property Tables As New Tables
    End Class

    Public Class Tables
        Inherits List(Of Table)
    End Class

    Public Class Table
        Public ReadOnly Property Name As String
        Public ReadOnly Property Fields As New List(Of DatabaseFieldDefinition)
        Public ReadOnly Property LogOnInfo As New TableLogOnInfo

        Public Sub New(ByVal name As String)
            Me.Name = name
        End Sub

        Public Sub ApplyLogOnInfo(ByVal logOnInfo As TableLogOnInfo)
            Me.LogOnInfo.ConnectionInfo = logOnInfo.ConnectionInfo
        End Sub
    End Class

    Public Class ReportDefinition
        Public ReadOnly Property Sections As New Sections From {New Section}
    End Class

    Public Class Sections
        Inherits List(Of Section)
    End Class

    Public Class Section
        Public ReadOnly Property ReportObjects As New ReportObjects
    End Class

    Public Class ReportObjects
        Inherits List(Of ReportObject)
    End Class

    Public MustInherit Class ReportObject
        Public MustOverride ReadOnly Property Kind As ReportObjectKind
    End Class

    Public Class TextObject
        Inherits ReportObject
        Public Property Text As String = ""

        Public Overrides ReadOnly Property Kind As ReportObjectKind
            Get
                Return ReportObjectKind.TextObject
            End Get
        End Property
    End Class

    Public Class SubreportObject
        Inherits ReportObject
        Friend ReadOnly Document As ReportDocument

        Friend Sub New(ByVal document As ReportDocument)
            Me.Document = document
        End Sub

        Public ReadOnly Property SubreportName As String
            Get
                Return Document.Name
            End Get
        End Property

        Public Function OpenSubreport(ByVal subreportName As String) As ReportDocument
            ' The name is ignored, and this object's own subreport is returned whatever is asked,
            ' while Crystal opens the subreport of that name.
            Return Document
        End Function

        Public Overrides ReadOnly Property Kind As ReportObjectKind
            Get
                Return ReportObjectKind.SubreportObject
            End Get
        End Property
    End Class
End Namespace

Namespace Windows.Forms
    ''' <summary>The report window's viewer: shows the report's text.</summary>
    Public Class CrystalReportViewer
        Inherits TextBox
        Private _source As Object

        Public Sub New()
            Multiline = True
            [ReadOnly] = True
            ScrollBars = System.Windows.Forms.ScrollBars.Both
            Font = New System.Drawing.Font(System.Drawing.FontFamily.GenericMonospace, 9)
        End Sub

        Protected Overrides Sub OnGotFocus(ByVal e As EventArgs)
            MyBase.OnGotFocus(e)
            SelectionLength = 0
        End Sub

        Public Property ReportSource As Object
            Get
                Return _source
            End Get
            Set(ByVal value As Object)
                _source = value
                ' Crystal's viewer also takes a report file path. In this stub a path string
                ' throws InvalidCastException, and Nothing fails at Describe instead of clearing
                ' the viewer.
                Text = CType(value, CrystalReports.Engine.ReportDocument).Describe().Replace(vbLf, vbCrLf) & "Destination: window" & vbCrLf
            End Set
        End Property
    End Class
End Namespace
