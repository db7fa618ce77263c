' Builds a plain-text report from a template file and fills its {Code} placeholders with current
' values. The constructor reads the template once and sorts its lines into header, main and footer
' lists, using "!Name" marker lines to switch section. MakeReport then writes the header once, the
' main section once per permission, and the footer once. The _permission field carries the current
' permission from MakeReport down to Eval, so permission codes resolve only while main is being
' written. A line is dropped from the output when every placeholder it contains evaluates to an
' empty string.
Imports System.Text

Class ReportBuilder

    Private _reportHeader As New List(Of String)
    Private _reportMain As New List(Of String)
    Private _reportFooter As New List(Of String)
    Private _dataCarrier As GKDLibCS.RFDataCarrier
    Private _permission As PermissionData

    Public Sub New(ByVal model As String)
        ' A relative template path is resolved against GB.G7Path, so "r.txt" is looked for in that
        ' folder.
        If Not IO.Path.IsPathRooted(model) Then
            model = IO.Path.Combine(GB.G7Path, model)
        End If
        If Not IO.File.Exists(model) Then
            Throw New Exception(String.Format("Report model <{0}> not found!", model))
        End If
        ' CRLF is folded to LF before splitting, so files with either line ending give the same
        ' lines and no line keeps a trailing carriage return.
        Dim content As String = IO.File.ReadAllText(model).Replace(vbCrLf, vbLf)
        Dim sections As String() = content.Split(vbLf)
        ' Lines before the first recognised marker, and lines under "!Skip", are discarded.
        Dim currentSection As SectionEnum = SectionEnum.Skip
        For Each line As String In sections
            If line.StartsWith("!") Then
                Dim sect As SectionEnum
                ' Section names match case-insensitively after trimming, so "!  main" selects
                ' Main; a "!" line with an unknown name is dropped and leaves the current section
                ' unchanged.
                If System.Enum.TryParse(Of SectionEnum)(line.Substring(1).Trim, True, sect) Then
                    currentSection = sect
                End If
            Else
                Dim reportLines As List(Of String) = Nothing
                Select Case currentSection
                    Case SectionEnum.Header
                        reportLines = _reportHeader
                    Case SectionEnum.Main
                        reportLines = _reportMain
                    Case SectionEnum.Footer
                        reportLines = _reportFooter
                End Select
                If reportLines IsNot Nothing Then
                    reportLines.Add(line)
                End If
            End If
        Next
    End Sub

    Public Function MakeReport(ByVal dataCarrier As GKDLibCS.RFDataCarrier, ByVal permissions As List(Of PermissionData)) As String
        Dim sb As New StringBuilder
        _dataCarrier = dataCarrier
        ' Cleared before the header so that permission codes there yield the "only valid in Main
        ' section" text instead of a previous permission's data.
        _permission = Nothing

        sb.Append(TransformSection(_reportHeader))
        ' With an empty permissions list the main section is never written, and the report holds
        ' only header and footer.
        For Each perm As PermissionData In permissions
            _permission = perm
            sb.Append(TransformSection(_reportMain))
        Next
        ' Reset again so that permission codes in the footer are refused as well.
        _permission = Nothing
        sb.Append(TransformSection(_reportFooter))
        Return sb.ToString()
    End Function

    Private Function TransformSection(ByVal lines As List(Of String)) As String
        Dim sb As New StringBuilder
        For Each line As String In lines
            sb.Append(Transform(line))
        Next
        Return sb.ToString()
    End Function

    ''' <summary>
    ''' Scans left to right for "{...}" pairs: text between pairs is copied as is, a recognised code
    ''' name (case-insensitive) is replaced by Eval's result, and an unrecognised one is copied with
    ''' its braces. Example: "Ticket: {PMainTicket}" with an empty ticket string returns "" and the
    ''' whole line disappears, while "Thanks" returns "Thanks" plus CRLF.
    ''' </summary>
    Private Function Transform(ByVal line As String) As String
        Dim sb As New StringBuilder
        Dim idx As Integer = 0
        ' Set once any placeholder is recognised; a line with no recognised code is always kept,
        ' even when it is blank.
        Dim nonempty As Boolean = False
        Dim allFieldsEmpty As Boolean = True
        Do
            Dim start As Integer = line.IndexOf("{"c, idx)
            Dim [end] As Integer = -1
            If (start >= 0) Then
                ' The closing brace is searched only after the opening one; "{a{Date}" gives the
                ' name "a{Date", which does not parse and is copied literally.
                [end] = line.IndexOf("}"c, start + 1)
            End If
            If [end] >= 0 Then
                Dim value As String = line.Substring(start + 1, [end] - start - 1)
                sb.Append(line.Substring(idx, start - idx))
                Dim code As CodeEnum
                If System.Enum.TryParse(Of CodeEnum)(value, True, code) Then
                    Dim evalString As String = Eval(code)
                    sb.Append(evalString)
                    nonempty = True
                    If Not String.IsNullOrEmpty(evalString) Then
                        allFieldsEmpty = False
                    End If
                Else
                    sb.Append(line.Substring(start, [end] - start + 1))
                End If
                idx = [end] + 1
            Else
                ' Covers both a line with no more "{" and a "{" that has no closing "}"; the rest
                ' of the line is copied and scanning stops.
                sb.Append(line.Substring(idx))
                Exit Do
            End If
        Loop While idx < line.Length
        Dim res As String = sb.ToString()
        If nonempty Then
            If allFieldsEmpty Then
                Return ""
            End If
        End If
        ' Each kept line ends with CRLF, so a section's output is the concatenation of its
        ' transformed lines.
        Return res + vbCrLf

    End Function

    ''' <summary>
    ''' Date and time codes use the current clock and culture at the moment of evaluation; cash desk
    ''' codes give "" when no cash desk is set.
    ''' </summary>
    Private Function Eval(ByVal code As CodeEnum) As String
        Select Case code
            Case CodeEnum.Date
                Return DateTime.Now.ToShortDateString()
            Case CodeEnum.Time
                Return DateTime.Now.ToShortTimeString()
            Case CodeEnum.DateTime
                Return DateTime.Now.ToString()
            Case CodeEnum.CashDeskCode
                Return If(GGlobal.CashDesk IsNot Nothing, CStr(GGlobal.CashDesk.Code.Value), "")
            Case CodeEnum.CashDeskLabel
                Return If(GGlobal.CashDesk IsNot Nothing, CStr(GGlobal.CashDesk.Label.Value), "")
            Case CodeEnum.KCNumber
                Return _dataCarrier.Descriptor.ToStringWithLuhnNumber()
            Case CodeEnum.PIssuer
                ' Permission codes jump to NotAllowed when no permission is current, which is the
                ' case in the header and footer.
                If _permission Is Nothing Then GoTo NotAllowed
                Return _permission.IssuerCompanyLabel
            Case CodeEnum.PMainTicket
                If _permission Is Nothing Then GoTo NotAllowed
                Return _permission.strSkipass
            Case CodeEnum.PMainAndLinkTickets
                If _permission Is Nothing Then GoTo NotAllowed
                Return String.Join(vbCrLf, _permission.MainAndLinkTickets)
            Case CodeEnum.PLinkTickets
                If _permission Is Nothing Then GoTo NotAllowed
                ' A null or empty link ticket array falls through to the empty-string return after
                ' the Select.
                If _permission.LinkTickets IsNot Nothing AndAlso _permission.LinkTickets.Length > 0 Then
                    Return String.Join(vbCrLf, _permission.LinkTickets)
                End If
            Case CodeEnum.PLastUsage
                If _permission Is Nothing Then GoTo NotAllowed
                Return _permission.strLastUsage
            Case CodeEnum.PValidity
                If _permission Is Nothing Then GoTo NotAllowed
                Return _permission.strValidity
            Case CodeEnum.PConso
                If _permission Is Nothing Then GoTo NotAllowed
                If _permission.Conso IsNot Nothing AndAlso _permission.Conso.Count > 0 Then
                    Dim sb As New StringBuilder
                    Dim maxLen As Integer = 0
                    ' The first pass finds the longest name so the second pass can line up the
                    ' colons; with names "Ski" and "Lunch" maxLen is 5, and "Ski" is padded to
                    ' "Ski   " (6 characters) before ": ".
                    For Each cons As GSDControl.PermissionView.DisplayProperty In _permission.Conso
                        If cons.Name.Length > maxLen Then
                            maxLen = cons.Name.Length
                        End If
                    Next
                    For Each cons As GSDControl.PermissionView.DisplayProperty In _permission.Conso
                        sb.Append((cons.Name + New String(" "c, 80)).Substring(0, maxLen + 1))
                        sb.Append(": ")
                        sb.Append(cons.Value)
                        sb.AppendLine()
                    Next
                    Return sb.ToString()
                End If
        End Select
        ' Reached by codes with no data, for example an empty Conso list, which makes the line a
        ' candidate for removal in Transform.
        Return ""
NotAllowed:
        Return String.Format("Code <{0}> is only valid in Main section", code)
    End Function

    Private Enum CodeEnum
        [Date]
        Time
        DateTime
        CashDeskCode
        CashDeskLabel
        KCNumber
        PMainTicket
        PMainAndLinkTickets
        PLinkTickets
        PValidity
        PLastUsage
        PConso
        PIssuer
    End Enum

    Private Enum SectionEnum
        Skip
        Header
        Main
        Footer
    End Enum
End Class
