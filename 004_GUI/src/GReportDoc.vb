' Collects report settings one property at a time, the way a report control's properties would be
' set, and then shows, prints or exports a Crystal Reports document through GReportViewer when
' Action is assigned. Setters only store values: formulas, record selection, sort fields,
' parameters, margins, mail settings and database logon details. Each is filed under a fixed
' main-report key or under the lowercased subreport name chosen with SubreportToChange. Action
' then applies everything to the ReportDocument loaded by ReportFileName and hands it to the
' viewer. Afterwards the document is disposed and Reset rebuilds all state, so one instance can
' drive report after report.
Imports CrystalDecisions
Imports CrystalDecisions.Shared
Imports CrystalDecisions.CrystalReports.Engine
Public Class GReportDoc
    Implements IDisposable
    ''' <summary>
    ''' Dictionary key for the main report, used by Connectors, _SelectionFormulas and the Report
    ''' field of each Formula. Subreports are keyed by their lowercased names instead.
    ''' </summary>
    Private Const MAINREPORT As String = "_MAIN_REPORT_"
    ''' <summary>
    ''' The Crystal document that every Insert and connect routine writes into. Reset replaces it,
    ''' so a file must be loaded again through ReportFileName after every Action.
    ''' </summary>
    Private doc As ReportDocument
    ''' <summary>
    ''' Output mode passed to GReportViewer.Print. Reset does not clear it, so the last Destination
    ''' carries over to the next report.
    ''' </summary>
    Private docprint As GReportViewer.DestinationEnum
    ''' <summary>
    ''' Parameter values keyed by the index given to ParameterFields. They are handed to the viewer
    ''' only when at least one exists.
    ''' </summary>
    Private Parameters As Dictionary(Of Short, String)
    Private _WindowState As FormWindowState
    ''' <summary>
    ''' The connector most recently created or found by Connect, UserName, Password or DataFiles.
    ''' The TryGetValue calls in those setters overwrite it as a side effect. connectReport uses it
    ''' only when Connectors is empty.
    ''' </summary>
    Private CurrentConnexion As ReportConnector
    ''' <summary>
    ''' Logon details per report, keyed by MAINREPORT or a lowercased subreport name. Connect adds
    ''' to it with Add, so for a given report Connect has to come first. Once UserName, Password or
    ''' DataFiles have created the key, a later Connect for the same report throws.
    ''' </summary>
    Private Connectors As Dictionary(Of String, ReportConnector)

    Private _SQLQuery, _ReportTitle, _WindowTitle, ReportName As String
    ''' <summary>
    ''' Formulas keyed by Formula.GetKey. Assigning the same report and name again replaces the
    ''' earlier entry instead of adding a second one.
    ''' </summary>
    Private _Formulas As Dictionary(Of String, Formula)
    Private _SortField As SortField
    Private _SelectionFormulas As Dictionary(Of String, String)
    ''' <summary>
    ''' Sort requests keyed by the caller's index. InsertSortfield shifts each index past the
    ''' report's existing group sorts.
    ''' </summary>
    Private _SortFields As Dictionary(Of Short, SortField)
    Private _GraphText As String

    ''' <summary>
    ''' Margins in Crystal's own units. Only values above zero are applied, so zero keeps the margin
    ''' stored in the report file.
    ''' </summary>
    Private _left, _top, _right, _bottom As Integer
    ''' <summary>
    ''' Lets SetMargins skip touching PrintOptions when no margin was ever set.
    ''' </summary>
    Private _marginChanged As Boolean
    Private _PrinterName As String
    Private _NumberOfCopies As Integer
    Private _MailParams As MSMailParam

    Private _pdfName As String

    ''' <summary>
    ''' Reset builds the ReportDocument and every dictionary, so all setters can be used right after
    ''' construction.
    ''' </summary>
    Public Sub New()
        Reset()
    End Sub
    Public Property PDFName As String
        Get
            Return _pdfName
        End Get
        Set(value As String)
            _pdfName = value
        End Set
    End Property
    ''' <summary>
    ''' Visualisation du rapport.
    ''' </summary>
    ''' <value>seule action supportée</value>
    ''' <remarks>Toute action (called trough OCX prop) permet de lance la visualisation du rapport</remarks>
    Public WriteOnly Property Action() As Short
        Set(ByVal Value As Short)
            ' Any assigned value triggers the run; the number itself is ignored. The steps below
            ' need a report already loaded through ReportFileName.
            doc.SummaryInfo.ReportTitle = _ReportTitle
            ' If no window title was given, the report title is used for the viewer window.
            If String.IsNullOrEmpty(_WindowTitle) Then _WindowTitle = _ReportTitle
            ' Margins, formulas, selection and sort fields are applied before connectReport. The
            ' database logon is therefore the last change made to the document before the viewer
            ' gets it.
            SetMargins()
            insertFormulas()
            InsertSelectionFormula()
            InsertSortfield()
            connectReport()

            ' The viewer receives the same document object. Everything configured above is what it
            ' renders.
            Dim crystalViewer As New GReportViewer(doc)
            With crystalViewer
                .WindowTitle = _WindowTitle
                .CopiesToPrinter = _NumberOfCopies
                .WindowState = _WindowState
                .FileName = _pdfName
                ' The viewer's parameter list is only replaced when ParameterFields was used, so
                ' an empty dictionary never overrides it.
                If Parameters.Count > 0 Then
                    .Parameters = Me.Parameters
                End If
                ' Mail settings reach the viewer only when a server name was set, either through
                ' MSMail_Server or SetMailParam.
                If Not String.IsNullOrEmpty(_MailParams.MSMail_Server) Then
                    .Mail_Parameter = _MailParams
                End If
                .Print(docprint, _PrinterName)
            End With
            ' The document is released after printing, and Reset then clears titles, formulas,
            ' connectors, mail and margins. Each new report needs all of them set again, except
            ' Destination and WindowState.
            doc.Dispose()
            Reset()
        End Set
    End Property

    ''' <summary>
    ''' Surcharge pour la propriété Connect
    ''' </summary>
    ''' <remarks></remarks>
    ''' <value>DSN du projet</value>
    ''' <seealso cref="UserName()"></seealso>
    Public WriteOnly Property Connect() As String
        Set(ByVal Value As String)
            'Chaine dsn passée par ex: dsn=MON_DSN
            Dim _tmp As String
            ' -récupérer le DSN
            _tmp = Value.Substring(Value.IndexOf("="c) + 1)
            ' Expects a string like "dsn=NAME;DRIVER=...;SERVER=..."; after the first '=' the DSN
            ' must be followed by ';'. Worked example: "dsn=D1;DRIVER=SQL Server;SERVER=srv;UID=u"
            ' gives dsn "D1", then _tmp "SQL Server;SERVER=srv;UID=u", Server "srv" and Driver
            ' "SQL Server".
            Dim _Index As Integer
            _Index = _tmp.IndexOf(";"c)
            Dim dsn As String = _tmp.Remove(_Index)
            ' Chaine non DSN: dsn=;DRIVER=SQL Server;SERVER=<serveur>;UID=<user>;pwd=<password>
            ' DSN chaine longue|MDB|XML
            ' on suppose DSN long! sans ';'
            ' -récupérer et calculer le driver (obsolete?)
            _tmp = (_tmp.Substring(_tmp.IndexOf("="c) + 1))
            '-récupérer et calculer le serveur (obsolete)
            Dim Server As String = _tmp.Substring(_tmp.IndexOf("=") + 1)
            ' Driver is the text after the first '=' of the remainder, up to the next ';'. So this
            ' part needs a ';' too.
            Dim Driver As String = _tmp.Remove(_tmp.IndexOf(";"c))
            ' The server name is cut at its first ';' only when one follows it. A SERVER entry
            ' placed last in the string is kept whole.
            If Server.IndexOf(";"c) > 0 Then
                Server = Server.Remove(Server.IndexOf(";"c))
            End If
            'récupérer database (Niveau Sql Server) 
            Dim _Database As String = dsn
            ' The DSN name doubles as the database name unless GDsn reports a SQL Server DSN. In
            ' that case its SQLDatabase is used instead.
            Dim gdsn As New GBasic.GDsn
            gdsn = GBasic.GDsn.GetDSN(dsn)
            If gdsn.Type = GBasic.GDeclaration.EDBDriverType.EDBSQLServer Then
                _Database = gdsn.SQLDatabase
            End If

            'cas 2 - conation sur le DSN
            CurrentConnexion = New ReportConnector(dsn, _Database, Driver, Server)

            ' The connector is filed under the report currently selected with SubreportToChange. A
            ' second Connect for the same report throws, because Add rejects duplicate keys.
            If ReportName = String.Empty Then
                Connectors.Add(MAINREPORT, CurrentConnexion)
            Else
                Connectors.Add(ReportName.ToLower, CurrentConnexion)
            End If

        End Set
    End Property
#Region "code de reseignemtn de condexion vers crystal"
    ''' <summary>
    ''' Gives every table in the main report the logon built from one connector, then routes
    ''' subreports through connectSubreport or connectSubreportwithConnectors. With no connectors
    ''' stored it falls back to CurrentConnexion, which Reset always sets.
    ''' </summary>
    Private Sub connectReport()
        Dim connector As ReportConnector
        If Connectors.Count = 0 Then
            If CurrentConnexion Is Nothing Then
                Exit Sub
            End If
            connector = CurrentConnexion
        Else
            ' Once any connector is stored, a MAINREPORT entry is required. The main tables always
            ' use that entry, even if a subreport connector was added later.
            connector = Connectors(MAINREPORT)
        End If
        ' The connector's user, password, server or DSN, and database are copied into one
        ' ConnectionInfo. The main tables share it, and so do subreports without their own
        ' connector.
        Dim CInfo As New CrystalDecisions.Shared.ConnectionInfo
        CInfo.ServerName = connector.ServerOrDsn
        CInfo.DatabaseName = connector.Database
        CInfo.UserID = connector.UserId
        CInfo.Password = connector.UserPwd
        ' The MDB type is set whenever UserName, Password or DataFiles touched the main connector,
        ' since each of those setters marks it MDB.
        If connector.Type = ReportConnector.EConnectionType.MDB Then
            CInfo.Type = ConnectionInfoType.MDB
        End If
        Dim tables As CrystalDecisions.CrystalReports.Engine.Tables
        ' coté principal du rapport
        tables = Doc.Database.Tables
        ' The same ConnectionInfo is applied to every table, so a report that mixes data sources
        ' ends up pointing all of them at one connection.
        For Each table As CrystalDecisions.CrystalReports.Engine.Table In tables
            Dim Cinfos As CrystalDecisions.Shared.TableLogOnInfo = table.LogOnInfo
            Cinfos.ConnectionInfo = CInfo
            table.LogOnInfo.ConnectionInfo.AllowCustomConnection = True
            table.ApplyLogOnInfo(Cinfos)
        Next
        ' les sous rapports
        If Connectors.Count = 0 Then
            ' With no connectors stored, each subreport simply reuses the main report's logon.
            connectSubreport(CInfo)
        Else
            connectSubreportwithConnectors(CInfo)
        End If
    End Sub
    ''' <summary>
    ''' Visits every section of the main report. Each subreport object is opened and every one of
    ''' its tables gets the given logon.
    ''' </summary>
    Private Sub connectSubreport(ByVal cryConnectionInfo As CrystalDecisions.Shared.ConnectionInfo)
        ' les sous rapports
        Dim Sections As CrystalDecisions.CrystalReports.Engine.Sections = Doc.ReportDefinition.Sections
        For Each section As CrystalDecisions.CrystalReports.Engine.Section In Sections
            ' Recherche d'objets de Subreports (autre rapport) dans cette section
            Dim ReportObjects As ReportObjects = section.ReportObjects
            For Each ro As ReportObject In ReportObjects
                ' S'il est du type sous rapport
                If ro.Kind = ReportObjectKind.SubreportObject Then
                    ' Ouvrir le sous rapport
                    Dim sro As SubreportObject = CType(ro, SubreportObject)
                    ' OpenSubreport is called with the object's own SubreportName, the same name
                    ' that Connectors and _SelectionFormulas are matched against in lowercase.
                    Dim srd As ReportDocument = sro.OpenSubreport(sro.SubreportName)
                    Dim subdb As CrystalDecisions.CrystalReports.Engine.Database = srd.Database
                    Dim subtables As CrystalDecisions.CrystalReports.Engine.Tables = subdb.Tables
                    For Each subtable As CrystalDecisions.CrystalReports.Engine.Table In subtables
                        Dim Cinfos As CrystalDecisions.Shared.TableLogOnInfo = subtable.LogOnInfo
                        Cinfos.ConnectionInfo = cryConnectionInfo
                        subtable.LogOnInfo.ConnectionInfo.AllowCustomConnection = True
                        subtable.ApplyLogOnInfo(Cinfos)
                    Next
                End If
            Next
        Next
    End Sub
    ''' <summary>
    ''' Works like connectSubreport, except that a subreport whose lowercased name has its own
    ''' connector gets a separate ConnectionInfo. All other subreports fall back to the main
    ''' report's logon.
    ''' </summary>
    Private Sub connectSubreportwithConnectors(ByVal cryConnectionInfo As CrystalDecisions.Shared.ConnectionInfo)
        ' les sous rapports
        Dim Sections As CrystalDecisions.CrystalReports.Engine.Sections = Doc.ReportDefinition.Sections
        For Each section As CrystalDecisions.CrystalReports.Engine.Section In Sections
            ' Recherche d'objets de Subreports (autre rapport) dans cette section
            Dim ReportObjects As ReportObjects = section.ReportObjects
            For Each ro As ReportObject In ReportObjects
                ' S'il est du type sous rapport
                If ro.Kind = ReportObjectKind.SubreportObject Then
                    ' Ouvrir le sous rapport
                    Dim sro As SubreportObject = CType(ro, SubreportObject)
                    ' voir si une définition existe pour ce rapport sinon prendre le DSN du rapport principal
                    Dim oCI As ConnectionInfo
                    ' The name is lowercased to match the keys Connect, UserName, Password and
                    ' DataFiles create from SubreportToChange.
                    If Connectors.ContainsKey(sro.SubreportName.ToLower) Then
                        oCI = New ConnectionInfo
                        With Connectors(sro.SubreportName.ToLower)
                            oCI.DatabaseName = .Database
                            oCI.Password = .UserPwd
                            oCI.ServerName = .ServerOrDsn
                            oCI.UserID = .UserId
                        End With
                    Else
                        ' Subreports without their own entry share the very ConnectionInfo object
                        ' the main tables received.
                        oCI = cryConnectionInfo
                    End If
                    Dim srd As ReportDocument = sro.OpenSubreport(sro.SubreportName)
                    Dim subdb As CrystalDecisions.CrystalReports.Engine.Database = srd.Database
                    Dim subtables As CrystalDecisions.CrystalReports.Engine.Tables = subdb.Tables
                    For Each subtable As CrystalDecisions.CrystalReports.Engine.Table In subtables
                        Dim Cinfos As CrystalDecisions.Shared.TableLogOnInfo = subtable.LogOnInfo
                        Cinfos.ConnectionInfo = oCI
                        subtable.LogOnInfo.ConnectionInfo.AllowCustomConnection = True
                        subtable.ApplyLogOnInfo(Cinfos)
                    Next
                End If
            Next
        Next
    End Sub
#End Region
    ''' <summary>
    ''' Starts at 1 after Reset and is passed to the viewer as CopiesToPrinter.
    ''' </summary>
    Public Property CopiesToPrinter() As Integer
        Get
            Return _NumberOfCopies
        End Get
        Set(value As Integer)
            _NumberOfCopies = value
        End Set
    End Property
    ''' <summary>
    ''' Kept across Reset, unlike most settings, so it only needs setting once per instance.
    ''' </summary>
    Public Property Destination() As GReportViewer.DestinationEnum
        Set(ByVal Value As GReportViewer.DestinationEnum)
            docprint = Value
        End Set
        Get
            Return docprint
        End Get
    End Property
    ''' <summary>
    ''' Default indexed property, so doc(i) = "name=text" is routed to Formulas with the same index
    ''' and text.
    ''' </summary>
    Default Public WriteOnly Property FFormulas(ByVal index As Short) As String
        Set(ByVal value As String)
            Formulas(index) = value
        End Set
    End Property
#Region "graph"
    Private Sub SetGraphTitle()
        If String.IsNullOrEmpty(_GraphText) Then
            Exit Sub
        End If
        Dim Sections As Sections = doc.ReportDefinition.Sections
        For Each section As Section In Sections
            Dim ReportObjects As ReportObjects = section.ReportObjects
            For Each ro As ReportObject In ReportObjects
                ' recherche de texte
                If ro.Kind = ReportObjectKind.TextObject Then
                    Dim tbj As CrystalDecisions.CrystalReports.Engine.TextObject = CType(ro, CrystalDecisions.CrystalReports.Engine.TextObject)
                    tbj.Text = _GraphText
                End If
            Next
        Next
    End Sub
    Public WriteOnly Property GraphText(index As Short) As String
        Set(value As String)
            _GraphText = value
        End Set
    End Property
    Public WriteOnly Property GraphType(index As Short) As String
        Set(value As String)
        End Set
    End Property
#End Region
#Region "Margins"
    ''' <summary>
    ''' Only the bottom margin has a setter. The other three stay at the zero Reset gives them and
    ''' are skipped by SetMargins.
    ''' </summary>
    Public WriteOnly Property MarginBottom() As Integer
        Set(value As Integer)
            _bottom = value
            _marginChanged = True
        End Set
    End Property
    ''' <summary>
    ''' Reads the document's current margins and overwrites only those set above zero. The whole set
    ''' is written back through ApplyPageMargins.
    ''' </summary>
    Private Sub SetMargins()
        If _marginChanged Then
            Dim margins As PageMargins = doc.PrintOptions.PageMargins
            With margins
                If _left > 0 Then .leftMargin = _left
                If _top > 0 Then .topMargin = _top
                If _right > 0 Then .rightMargin = _right
                If _bottom > 0 Then .bottomMargin = _bottom
            End With
            doc.PrintOptions.ApplyPageMargins(margins)
        End If
    End Sub
#End Region
#Region "mail"
    ''' <summary>
    ''' All MSMail properties read and write one shared MSMailParam. Reset swaps it for a fresh
    ''' instance after each Action.
    ''' </summary>
    Public Property MSMail_AttachementFileName() As String
        Get
            Return _MailParams.MSMail_AttachmentName
        End Get
        Set(ByVal Value As String)
            _MailParams.MSMail_AttachmentName = Value
        End Set
    End Property
    Public Property MSMail_bccList() As String
        Get
            Return _MailParams.MSMail_bccList
        End Get
        Set(ByVal Value As String)
            _MailParams.MSMail_bccList = Value
        End Set
    End Property
    Public Property MSMail_ccList() As String
        Get
            Return _MailParams.MSMail_ccList
        End Get
        Set(ByVal Value As String)
            _MailParams.MSMail_ccList = Value
        End Set
    End Property
    Public Property MSMail_From() As String
        Get
            Return _MailParams.MSMail_From
        End Get
        Set(ByVal Value As String)
            _MailParams.MSMail_From = Value
        End Set
    End Property
    Public Property MSMail_Message() As String
        Get
            Return _MailParams.MSMail_Message
        End Get
        Set(ByVal Value As String)
            _MailParams.MSMail_Message = Value
        End Set
    End Property
    ''' <summary>
    ''' Write-only, so the stored mail password cannot be read back through this class.
    ''' </summary>
    Public WriteOnly Property MSMail_Password() As String
        Set(ByVal Value As String)
            _MailParams.MSMail_Password = Value
        End Set
    End Property
    Public Property MSMail_Server() As String
        Get
            Return _MailParams.MSMail_Server
        End Get
        Set(ByVal Value As String)
            _MailParams.MSMail_Server = Value
        End Set
    End Property
    Public Property MSMail_SSL As Boolean
        Get
            Return _MailParams.MSMail_SSL
        End Get
        Set(Value As Boolean)
            _MailParams.MSMail_SSL = Value
        End Set
    End Property
    Public Property MSMail_Subject() As String
        Get
            Return _MailParams.MSMail_Subject
        End Get
        Set(ByVal Value As String)
            _MailParams.MSMail_Subject = Value
        End Set
    End Property
    Public Property MSMail_ToList() As String
        Get
            Return _MailParams.MSMail_ToList
        End Get
        Set(ByVal Value As String)
            _MailParams.MSMail_ToList = Value
        End Set
    End Property
    Public WriteOnly Property MSMail_User() As String
        Set(ByVal Value As String)
            _MailParams.MSMail_User = Value
        End Set
    End Property
#End Region
#Region "print"
    ''' <summary>
    ''' The name is passed to the viewer's Print. The empty string from Reset is what Print receives
    ''' when no printer was named.
    ''' </summary>
    Public WriteOnly Property PrinterName() As String
        Set(ByVal Value As String)
            _PrinterName = Value
        End Set
    End Property

#End Region
    ''' <summary>
    ''' Stores the password on the selected report's connector, creating the connector if needed.
    ''' The connector is marked MDB, which is the only case in which connectReport sets the Crystal
    ''' connection type.
    ''' </summary>
    Public WriteOnly Property Password() As String
        Set(ByVal Value As String)
            Dim key As String
            If ReportName = String.Empty Then
                key = MAINREPORT
            Else
                key = ReportName.ToLower
            End If
            ' TryGetValue also points CurrentConnexion at the found connector. The next two lines
            ' could use CurrentConnexion and would change the same object.
            If Connectors.TryGetValue(key, CurrentConnexion) Then
                Connectors.Item(key).UserPwd = Value
                ' report engine need value
                Connectors.Item(key).Type = ReportConnector.EConnectionType.MDB
            Else
                ' A new connector made here holds only a password. Connect can no longer add one
                ' for this report afterwards, because its key already exists.
                CurrentConnexion = New ReportConnector()
                CurrentConnexion.UserPwd = Value
                CurrentConnexion.Type = ReportConnector.EConnectionType.MDB
                Connectors.Add(key, CurrentConnexion)
            End If
        End Set
    End Property
    Public Property ReportTitle As String
        Get
            Return _ReportTitle
        End Get
        Set(ByVal Value As String)
            _ReportTitle = Value
        End Set
    End Property
    ''' <summary>
    ''' Has to come before Action and before any subreport call that walks doc.ReportDefinition,
    ''' since those work on the loaded file.
    ''' </summary>
    Public WriteOnly Property ReportFileName() As String
        Set(ByVal Value As String)
            doc.Load(Value)
            doc.DataDefinition.SortFields.Reset()
        End Set
    End Property
    ''' <summary>
    ''' Called from the constructor and after every Action. Everything except Destination,
    ''' WindowState and the disposed flag goes back to defaults: empty strings, one copy, no margins
    ''' and new empty dictionaries.
    ''' </summary>
    Public Sub Reset()
        If doc IsNot Nothing Then doc.Dispose()
        doc = New ReportDocument
        Parameters = New Dictionary(Of Short, String)
        CurrentConnexion = New ReportConnector
        Connectors = New Dictionary(Of String, ReportConnector)

        ReportName = String.Empty
        _ReportTitle = String.Empty
        _WindowTitle = String.Empty
        _Formulas = New Dictionary(Of String, Formula)
        _SortField = Nothing
        _SelectionFormulas = New Dictionary(Of String, String)
        _SortFields = New Dictionary(Of Short, SortField)
        _GraphText = String.Empty
        _left = 0 : _top = 0 : _right = 0 : _bottom = 0
        _marginChanged = False
        _PrinterName = String.Empty
        _NumberOfCopies = 1
        _MailParams = New MSMailParam
        _pdfName = String.Empty
    End Sub
    ''' <summary>
    ''' not implemented
    ''' </summary>
    ''' <param name="index"></param>
    ''' <param name="value"></param>
    Public WriteOnly Property SectionFormat(index As Short) As String
        Set(value As String)
        End Set
    End Property


    ''' <summary>
    ''' Selectionformule
    ''' </summary>
    ''' <value>selection</value>
    ''' <remarks></remarks>
    Public WriteOnly Property SelectionFormula() As String
        Set(ByVal Value As String)
            ' Stored under the selected report. Setting a second selection formula for the same
            ' report throws, because Add rejects the duplicate key.
            If ReportName = String.Empty Then
                _SelectionFormulas.Add(MAINREPORT, CleanStringForSelection(Value))
            Else
                _SelectionFormulas.Add(ReportName.ToLower, CleanStringForSelection(Value))
            End If
        End Set
    End Property
    ''' <summary>
    ''' Dates are converted before quotes are swapped on purpose. CleanDateFormat looks for "{ts '"
    ''' and "{d '" and splits on apostrophes, so swapping first would hide every date. Example:
    ''' "{T.Name} = 'abc'" becomes "{T.Name} = \"abc\"".
    ''' </summary>
    Private Function CleanStringForSelection(ByVal Source As String) As String
        'Cleanfield
        Dim _tmp As String = CleanDateFormat(Source)

        ' Every remaining apostrophe becomes a double quote, including any apostrophe inside a
        ' literal value.
        Return _tmp.Replace("'"c, """"c)
    End Function
    ''' <summary>
    ''' Rewrites escaped date literals in the form {ts '...'} (date and time) and {d '...'} (date
    ''' only) with the date syntax returned by GBDate for the Access driver. Literals whose inner
    ''' text does not parse as a date are left as they are.
    ''' </summary>
    Private Function CleanDateFormat(ByVal source As String) As String
        Dim i As Integer
        Dim tmp As String = source
        ' Chr(123) is '{', Chr(125) is '}' and Chr(39) is the apostrophe. The search covers
        ' markers after the first character.
        i = source.IndexOf(Chr(123) & "ts '")
        If i > 0 Then
            While i > 0
                ' Takes the text from '{' up to, but not including, the closing '}'. Split on
                ' apostrophes, "{ts 'X'" gives "{ts ", "X" and "", so element 1 is the date text
                ' X.
                Dim datestring As String = tmp.Substring(i, tmp.IndexOf(Chr(125), i + 1) - i)
                Dim chaines As String() = datestring.Split(Chr(39))
                If chaines.Length > 1 Then
                    datestring = chaines(1)
                    Dim cldate As DateTime
                    ' Only a parsable date is replaced. The whole "{ts '...'}" span, braces
                    ' included, is swapped for the GBDate text.
                    If DateTime.TryParse(datestring, cldate) Then
                        datestring = tmp.Substring(0, i)
                        datestring = datestring & _
                        New GBasic.GBDate(cldate).DateTimeVBtoSQL(GBasic.GDeclaration.EDBDriverType.EDDriverADOAccess)
                        ' The rest of the string is taken from just after the first '}' following
                        ' the marker, so the span that was replaced is dropped.
                        datestring = datestring & tmp.Substring(tmp.IndexOf(Chr(125), i + 1) + 1)
                        tmp = datestring
                    End If
                End If
                ' The next search starts one character past the current marker in the rewritten
                ' string, so an unparsed literal is skipped rather than looped on.
                i = tmp.IndexOf(Chr(123) & "ts '", i + 1)
            End While
        End If
        ' Same steps as above for date-only literals, using DateVBtoSQL in place of
        ' DateTimeVBtoSQL.
        i = tmp.IndexOf(Chr(123) & "d '")
        If i > 0 Then
            While i > 0
                Dim datestring As String = tmp.Substring(i, tmp.IndexOf(Chr(125), i + 1) - i)
                Dim chaines As String() = datestring.Split(Chr(39))
                If chaines.Length > 1 Then
                    datestring = chaines(1)
                    Dim cldate As DateTime
                    If DateTime.TryParse(datestring, cldate) Then
                        datestring = tmp.Substring(0, i)
                        datestring = datestring & _
                        New GBasic.GBDate(cldate).DateVBtoSQL(GBasic.GDeclaration.EDBDriverType.EDDriverADOAccess)
                        datestring = datestring & tmp.Substring(tmp.IndexOf(Chr(125), i + 1) + 1)
                        tmp = datestring
                    End If
                End If
                i = tmp.IndexOf(Chr(123) & "d '", i + 1)
            End While
        End If

        Return tmp
    End Function
    ''' <summary>
    ''' The main report's formula goes straight onto the document. When it is the only entry,
    ''' subreports are not walked at all.
    ''' </summary>
    Private Sub InsertSelectionFormula()
        If _SelectionFormulas.Count = 0 Then Exit Sub
        If _SelectionFormulas.ContainsKey(MAINREPORT) Then
            doc.RecordSelectionFormula = _SelectionFormulas(MAINREPORT)
            If _SelectionFormulas.Count = 1 Then
                Exit Sub
            End If
        End If
        Dim ReportObjects As ReportObjects
        For Each section As Section In doc.ReportDefinition.Sections
            ' Recherche d'objets de Subreports (autre rapport) dans cette section
            ReportObjects = section.ReportObjects
            For Each ro As ReportObject In ReportObjects
                ' S'il est du type sous rapport
                If ro.Kind = ReportObjectKind.SubreportObject Then
                    ' Ouvrir le sous rapport
                    Dim sro As SubreportObject
                    sro = CType(ro, SubreportObject)
                    ' Only subreports with a stored formula are opened. Matching ignores case,
                    ' since the keys were lowercased when stored.
                    If _SelectionFormulas.ContainsKey(sro.SubreportName.ToLower) Then
                        Dim srd As ReportDocument = sro.OpenSubreport(sro.SubreportName)
                        srd.RecordSelectionFormula = _SelectionFormulas(srd.Name.ToLower)
                    End If
                End If
            Next
        Next
    End Sub
    ''' <summary>
    ''' Points the selected report at a data file by putting the same path in both Database and
    ''' ServerOrDsn, and marks the connection MDB. The index is ignored.
    ''' </summary>
    Public WriteOnly Property DataFiles(index As Short) As String
        Set(ByVal Value As String)
            Dim key As String
            If ReportName = String.Empty Then
                key = MAINREPORT
            Else
                key = ReportName.ToLower
            End If
            ' When the key exists, the stored connector is updated in place and CurrentConnexion
            ' is left pointing at it.
            If Connectors.TryGetValue(key, CurrentConnexion) Then
                Connectors.Item(key).Database = Value
                Connectors.Item(key).ServerOrDsn = Value
                Connectors.Item(key).Type = ReportConnector.EConnectionType.MDB
            Else
                CurrentConnexion = New ReportConnector()
                CurrentConnexion.Database = Value
                CurrentConnexion.ServerOrDsn = Value
                CurrentConnexion.Type = ReportConnector.EConnectionType.MDB
                Connectors.Add(key, CurrentConnexion)
            End If
        End Set
    End Property
    ''' <summary>
    ''' Value has the form "name=text": the name is the part before the first '=', trimmed, and the
    ''' formula text is everything after it, untrimmed. A value without '=' makes Remove throw.
    ''' Example: "Title = 'A'" gives name "Title" and text " 'A'".
    ''' </summary>
    Public WriteOnly Property Formulas(ByVal index As Short) As String
        Set(ByVal Value As String)
            ' Null, empty and the literal '' are ignored, so earlier formulas are left as they
            ' are.
            If String.IsNullOrEmpty(Value) Then Exit Property
            If Value = "''" Then Exit Property
            Dim tmp As String = Value
            Dim Formula As Formula
            Dim key As String = Value.Substring(Value.IndexOf("="c) + 1)
            tmp = tmp.Remove(tmp.IndexOf("="c))
            tmp = tmp.Trim

            Formula = Nothing
            If ReportName = String.Empty Then
                ' On the main report an empty name, as in "=text", addresses the formula by its
                ' position instead of by name.
                If tmp.Length = 0 Then
                    ' pas de nom de formule
                    Formula = New Formula(MAINREPORT, CInt(index), key)
                Else
                    Formula = New Formula(MAINREPORT, tmp, key)
                End If
            Else
                ' Subreport formulas are always addressed by name, even when the name is empty.
                Formula = New Formula(ReportName.ToLower, tmp, key)
            End If
            If Not (Formula Is Nothing) Then
                ' key = subreport + '|'+name
                _Formulas.Item(Formula.GetKey) = Formula
            End If
        End Set
    End Property
    ''' <summary>
    ''' Writes each stored formula into its report. Main-report formulas go to FormulaFields by
    ''' position when index is not -1 and by name otherwise. Subreport formulas go through
    ''' SubreportFormulas.
    ''' </summary>
    Private Sub insertFormulas()
        Dim Formula As Formula
        If _Formulas.Count > 0 Then
            For Each strKey As String In _Formulas.Keys
                Formula = _Formulas(strKey)
                If Formula.Report = MAINREPORT Then
                    If Formula.index = -1 Then
                        doc.DataDefinition.FormulaFields(Formula.name).Text = Formula.value
                    Else
                        doc.DataDefinition.FormulaFields(Formula.index).Text = Formula.value
                    End If
                Else
                    ' Formula.Report holds the lowercased subreport name, which SubreportFormulas
                    ' compares without regard to case.
                    SubreportFormulas(Formula.Report, Formula.name) = Formula.value
                End If

            Next
        End If

    End Sub
    ''' <summary>
    ''' Keeps the text between the first and second ';' of Value. For example "p;value;x" stores
    ''' "value". A value with fewer than two semicolons makes Remove throw.
    ''' </summary>
    Public WriteOnly Property ParameterFields(index As Short) As String
        Set(ByVal Value As String)
            If String.IsNullOrEmpty(Value) Then Exit Property
            Dim tmp As String = Value.Substring(Value.IndexOf(";"c) + 1)
            tmp = tmp.Remove(tmp.IndexOf(";"c))
            ' A later value for the same index replaces the earlier one.
            If Parameters.ContainsKey(index) Then
                Parameters(index) = tmp
            Else
                Parameters.Add(index, tmp)
            End If
        End Set
    End Property


    Public WriteOnly Property SortFields(index As Short) As String
        Set(ByVal Value As String)
            If String.IsNullOrEmpty(Value) Then Exit Property
            Dim Ascend As Boolean = True
            If Value.EndsWith("-") Or Value.StartsWith("-") Then
                Ascend = False
            End If
            ' '@' must come after the first character, as in "{@Total}", which yields "@Total" as
            ' both table and field names.
            If Value.IndexOf("@"c) > 0 Then
                Dim Field As String = Value.Substring(Value.IndexOf("@"c))
                Field = Field.Remove(Field.IndexOf("}"c))
                _SortField = New SortField(Field, Field, Ascend)
                _SortFields.Add(index, _SortField)
            Else
                ' Example: "-{Orders.Amount}" gives table "Orders" and field "Amount" in
                ' descending order. The table is the text after '{' up to the first '.', and the
                ' field runs from after the first '.' to the first '}'.
                Dim Table As String = Value.Substring(Value.IndexOf("{"c) + 1)
                Table = Table.Remove(Table.IndexOf("."c))
                Dim Field As String = Value.Substring(Value.IndexOf("."c) + 1)
                Field = Field.Remove(Field.IndexOf("}"c))
                _SortField = New SortField(Table, Field, Ascend)
                _SortFields.Add(index, _SortField)
            End If
        End Set
    End Property
    ''' <summary>
    ''' Replaces existing record-sort slots in the document; it never adds a slot. A request takes
    ''' effect only when its table and field names exactly match a table and field of the main
    ''' report.
    ''' </summary>
    Private Sub InsertSortfield()
        If _SortFields Is Nothing Then Exit Sub
        If _SortFields.Count = 0 Then Exit Sub
        ' deja cree??
        Dim _Nbdeja As Integer = 0
        ' Group sort fields are counted because record sorts are placed after them. Each requested
        ' index is shifted past them.
        For Each srt As CrystalDecisions.CrystalReports.Engine.SortField In Doc.DataDefinition.SortFields
            If srt.SortType = SortFieldType.GroupSortField Then
                _Nbdeja = _Nbdeja + 1
            End If
        Next
        For Each index As Short In _SortFields.Keys
            _SortField = _SortFields(index)
            ' Example: with two group sorts already defined, requested index 0 targets slot 2.
            Dim _calcIndex As Integer = index + _Nbdeja
            For Each tbl As CrystalDecisions.CrystalReports.Engine.Table In doc.Database.Tables
                If tbl.Name = _SortField.table Then
                    For Each fld As CrystalDecisions.CrystalReports.Engine.DatabaseFieldDefinition In tbl.Fields
                        If fld.Name = _SortField.field Then
                            ' When the shifted slot does not exist, or holds a group sort, the
                            ' request is dropped without notice.
                            If doc.DataDefinition.SortFields.Count > _calcIndex Then
                                Dim _srt As CrystalDecisions.CrystalReports.Engine.SortField
                                _srt = doc.DataDefinition.SortFields(_calcIndex)
                                If _srt.SortType = SortFieldType.RecordSortField Then
                                    ' An error while assigning the field or direction is ignored,
                                    ' and the remaining requests are still processed.
                                    Try
                                        _srt.Field = fld
                                        If _SortField.ascend Then
                                            _srt.SortDirection = SortDirection.AscendingOrder
                                        Else
                                            _srt.SortDirection = SortDirection.DescendingOrder
                                        End If
                                    Catch ex As Exception
                                    End Try
                                End If
                            End If
                        End If
                    Next
                End If
            Next
        Next
    End Sub
    ''' <summary>
    ''' Selects which report the following connection, selection and formula setters apply to. An
    ''' empty value goes back to the main report. The choice stays in force until the next Reset.
    ''' </summary>
    Public WriteOnly Property SubreportToChange() As String
        Set(ByVal Value As String)
            ReportName = Value
        End Set
    End Property

    ''' <summary>
    ''' Sets a named formula in every subreport whose name matches SubreportName, ignoring case.
    ''' When no subreport matches, nothing changes.
    ''' </summary>
    Public WriteOnly Property SubreportFormulas(ByVal SubreportName As String, ByVal fieldname As String) As String
        Set(ByVal Value As String)
            ' SreportName a ete installé tel quel. i.e avec le nom de fichier et non le nom met par l'editeur 
            Dim subs As CrystalDecisions.CrystalReports.Engine.Sections = doc.ReportDefinition.Sections
            For Each section As Section In subs
                ' Recherche d'objets de Subreports (autre rapport) dans cette section
                Dim ReportObjects As ReportObjects = section.ReportObjects
                For Each ro As ReportObject In ReportObjects
                    ' S'il est du type sous rapport
                    If ro.Kind = ReportObjectKind.SubreportObject Then
                        ' Ouvrir le sous rapport
                        Dim sro As SubreportObject = CType(ro, SubreportObject)
                        If sro.SubreportName.ToLower = SubreportName.ToLower Then
                            Dim srd As ReportDocument = sro.OpenSubreport(sro.SubreportName)
                            srd.DataDefinition.FormulaFields.Item(fieldname).Text = Value
                        End If

                    End If
                Next
            Next
        End Set
    End Property
    ''' <summary>
    ''' Same create-or-update steps as Password and DataFiles, applied to the user id. The connector
    ''' is marked MDB here as well.
    ''' </summary>
    Public WriteOnly Property UserName() As String
        Set(ByVal Value As String)
            Dim key As String
            If ReportName = String.Empty Then
                key = MAINREPORT
            Else
                key = ReportName.ToLower
            End If
            If Connectors.TryGetValue(key, CurrentConnexion) Then
                Connectors.Item(key).UserId = Value
                Connectors.Item(key).Type = ReportConnector.EConnectionType.MDB
            Else
                CurrentConnexion = New ReportConnector()
                CurrentConnexion.UserId = Value
                CurrentConnexion.Type = ReportConnector.EConnectionType.MDB
                Connectors.Add(key, CurrentConnexion)
            End If
        End Set
    End Property
    ''' <summary>
    ''' Kept across Reset, like Destination, and passed to the viewer window on each Action.
    ''' </summary>
    Public Property WindowState As FormWindowState
        Get
            Return _WindowState
        End Get
        Set(value As FormWindowState)
            _WindowState = value
        End Set
    End Property
    ''' <summary>
    ''' When left empty, Action fills it with the report title.
    ''' </summary>
    Public Property WindowTitle() As String
        Get
            Return _WindowTitle
        End Get
        Set(ByVal Value As String)
            _WindowTitle = Value
        End Set
    End Property

    ''' <summary>
    ''' Fills every mail setting in one call, including the port, which has no property of its own.
    ''' A non-empty Server is what makes Action pass these settings to the viewer.
    ''' </summary>
    Public Sub SetMailParam(ByVal Server As String, ByVal Port As Integer, ByVal FromAddress As String, ByVal FileName As String,
                            ByVal user As String, ByVal password As String, ByVal SSL As Boolean)
        _MailParams.MSMail_Server = Server
        _MailParams.MSMail_Port = Port
        _MailParams.MSMail_From = FromAddress
        _MailParams.MSMail_AttachmentName = FileName
        _MailParams.MSMail_User = user
        _MailParams.MSMail_Password = password
        _MailParams.MSMail_SSL = SSL
    End Sub
#Region "IDisposable Support"
    Private disposedValue As Boolean = False ' Pour détecter les appels redondants

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        ' A second Dispose call skips the release. The document is released only on the explicit
        ' path, not from a finalizer.
        If Not Me.disposedValue Then
            If disposing Then
                If doc IsNot Nothing Then
                    doc.Dispose()
                    doc = Nothing
                End If
            End If
        End If
        Me.disposedValue = True
    End Sub

    ' Ce code a été ajouté par Visual Basic pour permettre l'implémentation correcte du modèle pouvant être supprimé.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Ne modifiez pas ce code. Placez le code de nettoyage dans Dispose(disposing As Boolean).
        Dispose(True)
        ' No finalizer is declared here, so SuppressFinalize only matters for a derived class that
        ' adds one.
        GC.SuppressFinalize(Me)
    End Sub
#End Region

End Class
