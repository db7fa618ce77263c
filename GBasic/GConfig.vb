Imports System.Globalization
Imports System.IO
Imports System.Text

''' <summary>
''' An ini file ([Section] and Key=Value lines), read and written as Windows' profile functions
''' do: names are not case sensitive, a write keeps the other lines of the file, a missing file or
''' folder is created on the first write. Read* return False when the key is missing and then give
''' the default in the ByRef value; Write* return False when the file cannot be written.
''' </summary>
Public Class GConfig
    ''' <summary>
    ''' Stays empty until Init gives a name. With no name, Load returns no lines and Save returns
    ''' False, so every read gives its default and every write fails.
    ''' </summary>
    Private mvarFileName As String = ""

    Public Sub New()
    End Sub

    ''' <summary>NormalTrace: each read and write is traced to GBasic.log.</summary>
    Public Sub New(ByVal FileName As String, Optional ByVal NormalTrace As Boolean = False)
        Init(FileName)
        Me.NormalTrace = NormalTrace
    End Sub

    Public Property NormalTrace As Boolean

    Public Sub Init(ByVal FileName As String)
        ' A Nothing name is stored as "", which is the same no-file state the parameterless
        ' constructor leaves.
        mvarFileName = If(FileName, "")
    End Sub

    Public ReadOnly Property Filename() As String
        Get
            Return mvarFileName
        End Get
    End Property

#Region "Reading"
    ''' <summary>WriteDefault: a missing key is written with the default.</summary>
    Public Function ReadString(ByVal Section As String, ByVal Key As String, ByVal DefaultValue As String, ByRef Value As String, Optional ByVal WriteDefault As Boolean = False) As Boolean
        ' GetValue reloads the whole file on each call, so a read sees what other writers saved in
        ' the meantime. A key present with an empty value returns "" and True, not the default.
        Dim found As String = GetValue(Section, Key)
        If found Is Nothing Then
            Value = DefaultValue
            ' The default is written only for a missing key, so the next read finds it. The result
            ' of that write is ignored, and this call still returns False.
            If WriteDefault Then WriteString(Section, Key, DefaultValue)
            Return False
        End If
        Value = found
        Return True
    End Function

    ''' <summary>Same as ReadString, for values longer than a profile buffer (crypted values).</summary>
    Public Function ReadExtendedString(ByVal Section As String, ByVal Key As String, ByVal DefaultValue As String, ByRef Value As String) As Boolean
        ' Uses the same line parsing as ReadString, so the whole text after the first "=" is
        ' returned, with no length limit.
        Return ReadString(Section, Key, DefaultValue, Value)
    End Function

    Public Function ReadInteger(ByVal Section As String, ByVal Key As String, ByVal DefaultValue As Short, ByRef Value As Short) As Boolean
        Dim d As Double
        ' A value that does not parse as a number returns False with the default, the same as a
        ' missing key.
        Dim ok As Boolean = ReadNumber(Section, Key, d)
        ' CShort rounds halves to even and throws OverflowException outside -32768..32767. For
        ' example, "2.5" gives 2 and "40000" throws.
        Value = If(ok, CShort(d), DefaultValue)
        Return ok
    End Function

    Public Function ReadLong(ByVal Section As String, ByVal Key As String, ByVal DefaultValue As Integer, ByRef Value As Integer) As Boolean
        Dim d As Double
        Dim ok As Boolean = ReadNumber(Section, Key, d)
        ' CInt also rounds halves to even: "3.5" gives 4 and "2.5" gives 2. A value beyond the
        ' Integer range throws.
        Value = If(ok, CInt(d), DefaultValue)
        Return ok
    End Function

    Public Function ReadDouble(ByVal Section As String, ByVal Key As String, ByVal DefaultValue As Double, ByRef Value As Double) As Boolean
        Dim d As Double
        Dim ok As Boolean = ReadNumber(Section, Key, d)
        Value = If(ok, d, DefaultValue)
        Return ok
    End Function

    ''' <summary>True, Yes, On or a non-zero number read as True.</summary>
    Public Function ReadBoolean(ByVal Section As String, ByVal Key As String, ByVal DefaultValue As Boolean, ByRef Value As Boolean) As Boolean
        Dim s As String = GetValue(Section, Key)
        Dim d As Double
        ' A blank value counts as missing here, unlike in ReadString, so "Key=" gives the default
        ' and False.
        If s Is Nothing OrElse s.Trim() = "" Then
            Value = DefaultValue
            Return False
        ElseIf Double.TryParse(s.Trim(), NumberStyles.Any, CultureInfo.InvariantCulture, d) Then
            Value = d <> 0
        Else
            ' Any other text reads as False but still returns True. For example, "maybe" sets
            ' Value to False and the function returns True.
            Value = {"TRUE", "YES", "ON", "VRAI", "OUI"}.Contains(s.Trim().ToUpperInvariant())
        End If
        Return True
    End Function

    ''' <summary>Reads a date written by WriteDate (yyyy-MM-dd HH:mm:ss), or any date text.</summary>
    Public Function ReadDate(ByVal Section As String, ByVal Key As String, ByRef Value As Date) As Boolean
        Dim s As String = GetValue(Section, Key)
        ' Unlike the other readers, Value is left unchanged when the key is missing or does not
        ' parse, because there is no default to give.
        If s Is Nothing Then Return False
        Dim d As Date
        ' The two exact invariant forms are tried first. Date.TryParse then falls back to the
        ' current culture, so other text may be read differently from one machine to another.
        If Date.TryParseExact(s.Trim(), New String() {DateFormat, "yyyy-MM-dd"}, CultureInfo.InvariantCulture, DateTimeStyles.None, d) OrElse Date.TryParse(s.Trim(), d) Then
            Value = d
            Return True
        End If
        Return False
    End Function

    ''' <summary>The keys of Section and their values, in file order, in 0-based arrays.</summary>
    Public Function ReadSection(ByVal Section As String, ByRef Count As Short, ByRef Keys() As String, ByRef Values() As String) As Boolean
        Dim lines As List(Of String) = Load()
        Dim k As New List(Of String), v As New List(Of String)
        Dim start As Integer = FindSection(lines, Section)
        If start >= 0 Then
            For i As Integer = start + 1 To lines.Count - 1
                Dim t As String = lines(i).Trim()
                If t.StartsWith("[") Then Exit For
                Dim eq As Integer = t.IndexOf("="c)
                ' Lines starting with ";" and lines with no key before "=" are skipped. A key
                ' repeated in the section appears once for each line.
                If eq > 0 AndAlso Not t.StartsWith(";") Then
                    k.Add(t.Substring(0, eq).Trim())
                    v.Add(t.Substring(eq + 1).Trim())
                End If
            Next
        End If
        ' CShort throws if the section holds more than 32767 keys.
        Count = CShort(k.Count)
        Keys = k.ToArray()
        Values = v.ToArray()
        ' An existing but empty section returns False, like a missing one. The arrays are then
        ' empty, not Nothing.
        Return start >= 0 AndAlso k.Count > 0
    End Function

    Public Sub ReadSectionNames(ByRef Names() As String, ByRef Count As Short)
        Dim n As New List(Of String)
        For Each line As String In Load()
            Dim t As String = line.Trim()
            ' The name is read up to the first "]". FindSection needs the line to end with "]", so
            ' a header like "[A] x" is listed here but is not matched by reads or writes.
            If t.StartsWith("[") AndAlso t.Contains("]") Then n.Add(t.Substring(1, t.IndexOf("]"c) - 1).Trim())
        Next
        Names = n.ToArray()
        Count = CShort(n.Count)
    End Sub
#End Region

#Region "Writing"
    Public Function WriteString(ByVal Section As String, ByVal Key As String, ByVal Value As String) As Boolean
        ' Nothing is written as an empty value, so the key stays in the file. DeleteKey is the way
        ' to remove it.
        Return SetValue(Section, Key, If(Value, ""))
    End Function

    Public Function WriteInteger(ByVal Section As String, ByVal Key As String, ByVal Value As Short) As Boolean
        Return SetValue(Section, Key, Value.ToString(CultureInfo.InvariantCulture))
    End Function

    Public Function WriteDouble(ByVal Section As String, ByVal Key As String, ByVal Value As Double) As Boolean
        ' The "R" round-trip format with "." as the decimal sign lets ReadDouble get back exactly
        ' the same Double.
        Return SetValue(Section, Key, Value.ToString("R", CultureInfo.InvariantCulture))
    End Function

    ''' <summary>Writes 1 or 0. Value is ByRef as the C# callers pass it.</summary>
    Public Function WriteBoolean(ByVal Section As String, ByVal Key As String, ByRef Value As Boolean) As Boolean
        ' Value is only read; the caller's variable is not changed.
        Return SetValue(Section, Key, If(Value, "1", "0"))
    End Function

    Public Function WriteDate(ByVal Section As String, ByVal Key As String, ByVal Value As Date) As Boolean
        ' Fractions of a second are dropped, so ReadDate gets back the value truncated to whole
        ' seconds.
        Return SetValue(Section, Key, Value.ToString(DateFormat, CultureInfo.InvariantCulture))
    End Function

    ''' <summary>Stamps the file with the suite's version: [Ixnorel] Version, as the model ini files carry it.</summary>
    Public Function WriteCurrentVersion() As Boolean
        Return WriteString("Ixnorel", "Version", GBGlobal.GB.GetVersionNumber)
    End Function

    Public Sub DeleteKey(ByVal Section As String, ByVal Key As String)
        ' A missing section returns without touching the file. If the section exists but the key
        ' does not, the file is still saved unchanged.
        SetValue(Section, Key, Nothing)
    End Sub

    Public Function DeleteSection(ByVal Section As String) As Boolean
        Dim lines As List(Of String) = Load()
        Dim start As Integer = FindSection(lines, Section)
        ' A missing section counts as success.
        If start < 0 Then Return True
        Dim last As Integer = start + 1
        While last < lines.Count AndAlso Not lines(last).Trim().StartsWith("[")
            last += 1
        End While
        lines.RemoveRange(start, last - start)
        Return Save(lines)
    End Function
#End Region

#Region "Handshake settings (section HS2)"
    Public ReadOnly Property HS2TransmitType() As Integer
        Get
            Dim v As Integer
            ' TransmitType defaults to 1 when it is missing or not numeric. The other HS2 numbers
            ' default to 0.
            ReadLong("HS2", "TransmitType", 1, v)
            Return v
        End Get
    End Property

    Public ReadOnly Property HS2Directory() As GBString
        Get
            ' A missing key gives a GBString built from "".
            Return ReadGBString("HS2", "Directory")
        End Get
    End Property

    Public ReadOnly Property HS2ServerName() As GBString
        Get
            Return ReadGBString("HS2", "ServerName")
        End Get
    End Property

    Public ReadOnly Property HS2ServerPort() As Integer
        Get
            Dim v As Integer
            ReadLong("HS2", "ServerPort", 0, v)
            Return v
        End Get
    End Property

    Public ReadOnly Property HS2IssuerID() As Integer
        Get
            Dim v As Integer
            ReadLong("HS2", "IssuerID", 0, v)
            Return v
        End Get
    End Property

    Public ReadOnly Property HS2ReceiverID() As Integer
        Get
            Dim v As Integer
            ReadLong("HS2", "ReceiverID", 0, v)
            Return v
        End Get
    End Property

    Private Function ReadGBString(ByVal Section As String, ByVal Key As String) As GBString
        Dim s As String = ""
        ReadString(Section, Key, "", s)
        Return New GBString(s)
    End Function
#End Region

#Region "File"
    Private Const DateFormat As String = "yyyy-MM-dd HH:mm:ss"

    Private Function ReadNumber(ByVal Section As String, ByVal Key As String, ByRef Value As Double) As Boolean
        Dim s As String = GetValue(Section, Key)
        If s Is Nothing Then Return False
        Return Double.TryParse(s.Trim(), NumberStyles.Any, CultureInfo.InvariantCulture, Value)
    End Function

    ''' <summary>The value of Key in Section, Nothing when absent.</summary>
    Private Function GetValue(ByVal Section As String, ByVal Key As String) As String
        Dim lines As List(Of String) = Load()
        Dim start As Integer = FindSection(lines, Section)
        If start < 0 Then Return Nothing
        Dim i As Integer = FindKey(lines, start, Key)
        Dim value As String = Nothing
        ' Only the first "=" splits the line, so "A=b=c" gives "b=c".
        If i >= 0 Then value = lines(i).Substring(lines(i).IndexOf("="c) + 1).Trim()
        ' A missing section returns before this line, so only reads inside an existing section are
        ' traced. A missing key is traced with a Nothing value.
        Trace("Read", Section, Key, value)
        Return value
    End Function

    ''' <summary>Sets Key in Section (Value Nothing removes the key).</summary>
    Private Function SetValue(ByVal Section As String, ByVal Key As String, ByVal Value As String) As Boolean
        Dim lines As List(Of String) = Load()
        Dim start As Integer = FindSection(lines, Section)
        If start < 0 Then
            ' Removing from a missing section does nothing and reports success.
            If Value Is Nothing Then Return True
            ' A blank line separates the new section from the one before it, unless the file is
            ' empty or already ends with a blank line.
            If lines.Count > 0 AndAlso lines(lines.Count - 1).Trim() <> "" Then lines.Add("")
            lines.Add("[" & Section & "]")
            start = lines.Count - 1
        End If
        Dim i As Integer = FindKey(lines, start, Key)
        If Value Is Nothing Then
            ' Only the first matching line is removed. FindKey stops at that line, so later
            ' duplicates of the key stay.
            If i >= 0 Then lines.RemoveAt(i)
        ElseIf i >= 0 Then
            ' The line is rewritten with the Key spelling of this call, so the case of the name
            ' can change and any spacing around "=" is lost.
            lines(i) = Key & "=" & Value
        Else
            Dim last As Integer = start
            For j As Integer = start + 1 To lines.Count - 1
                Dim t As String = lines(j).Trim()
                If t.StartsWith("[") Then Exit For
                ' The new key goes after the section's last non-blank line, so the blank lines
                ' before the next header stay below it. For example, with the header at 0, a key
                ' at 1, a blank line at 2 and the next header at 3, last is 1 and the insert is at
                ' 2.
                If t <> "" Then last = j
            Next
            lines.Insert(last + 1, Key & "=" & Value)
        End If
        ' Tracing happens before Save, so a write that then fails is still logged as a write.
        Trace("Write", Section, Key, Value)
        Return Save(lines)
    End Function

    Private Shared Function FindSection(ByVal lines As List(Of String), ByVal Section As String) As Integer
        For i As Integer = 0 To lines.Count - 1
            Dim t As String = lines(i).Trim()
            ' The name inside the brackets is trimmed. If a section appears twice, the first one
            ' wins for reads and writes.
            If t.StartsWith("[") AndAlso t.EndsWith("]") AndAlso String.Equals(t.Substring(1, t.Length - 2).Trim(), Section, StringComparison.OrdinalIgnoreCase) Then Return i
        Next
        Return -1
    End Function

    Private Shared Function FindKey(ByVal lines As List(Of String), ByVal start As Integer, ByVal Key As String) As Integer
        For i As Integer = start + 1 To lines.Count - 1
            Dim t As String = lines(i).Trim()
            If t.StartsWith("[") Then Exit For
            Dim eq As Integer = t.IndexOf("="c)
            ' eq > 0 rejects lines that begin with "=". Comment lines are skipped even when they
            ' contain "=".
            If eq > 0 AndAlso Not t.StartsWith(";") AndAlso String.Equals(t.Substring(0, eq).Trim(), Key, StringComparison.OrdinalIgnoreCase) Then Return i
        Next
        Return -1
    End Function

    Private Function Load() As List(Of String)
        Dim path As String = LocalFile()
        ' A missing file reads as an empty list, so every lookup misses.
        If path = "" OrElse Not File.Exists(path) Then Return New List(Of String)
        Return New List(Of String)(File.ReadAllLines(path, FileEncoding))
    End Function

    Private Function Save(ByVal lines As List(Of String)) As Boolean
        Dim path As String = LocalFile()
        If path = "" Then Return False
        Try
            ' GetFullPath resolves a relative path against the current directory before the folder
            ' is created.
            Dim folder As String = IO.Path.GetDirectoryName(IO.Path.GetFullPath(path))
            If Not Directory.Exists(folder) Then Directory.CreateDirectory(folder)
            ' The whole file is rewritten from the lines held in memory, so changes another writer
            ' saved after Load are overwritten.
            File.WriteAllLines(path, lines, FileEncoding)
            Return True
        Catch ex As Exception When TypeOf ex Is IOException OrElse TypeOf ex Is UnauthorizedAccessException
            ' The error goes to the shared GError, with the configured file name as Info rather
            ' than the resolved path.
            GBGlobal.GB.Error.InitWithString(ex.Message, GDeclaration.EErrorLevel.ELError, "GConfig", "Write", mvarFileName)
            Return False
        End Try
    End Function

    Private Function LocalFile() As String
        If mvarFileName = "" Then Return ""
        Return GGBasic.LocalPath(mvarFileName)
    End Function

    ''' <summary>Ini files are Windows ANSI (code page 1252).</summary>
    Private Shared ReadOnly Property FileEncoding() As Encoding
        Get
            Try
                ' On .NET Core, code page 1252 needs a registered code pages provider; without
                ' one, this falls back to 28591 (Latin-1).
                Return Encoding.GetEncoding(1252)
            Catch ex As ArgumentException
                Return Encoding.GetEncoding(28591)
            Catch ex As NotSupportedException
                Return Encoding.GetEncoding(28591)
            End Try
        End Get
    End Property

    Private Sub Trace(ByVal Action As String, ByVal Section As String, ByVal Key As String, ByVal Value As String)
        ' With tracing off, reads and writes do no logging. When it is on, each traced call opens
        ' and closes the log.
        If Not NormalTrace Then Return
        Dim log As New GLogFile
        log.Init(GError.LogFileName)
        ' Each traced call writes a line such as "Read app.ini [HS2] ServerPort=80".
        log.Log(String.Format("{0} {1} [{2}] {3}={4}", Action, mvarFileName, Section, Key, Value), True, True)
        log.CloseLog()
    End Sub
#End Region
End Class
