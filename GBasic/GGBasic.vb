Imports System.Globalization
Imports System.IO
Imports System.IO.Compression

''' <summary>
''' The global object of GBasic. Every part reaches the same GGBasic through GBGlobal.GB.
''' </summary>
Public Class GBGlobal
    Private Shared ReadOnly mvarGB As New GGBasic

    Public Shared ReadOnly Property GB() As GGBasic
        Get
            Return mvarGB
        End Get
    End Property
End Class

''' <summary>
''' The suite's shared services: its folders (read from the registry through GBasicCS.GG7),
''' the start-up from GPath\INI\GBasic.ini and GSeason.ini, the last error, file, folder and zip
''' helpers, rounding, ids, and the SQL helpers that follow the database kind.
''' </summary>
Public Class GGBasic
    Public Enum EInitMessages
        EIMCannotInitFromIniFile = 0
        EIMessage = 1
        EIMCannotInitClass = 2
        FileError = 3
    End Enum

    ''' <summary>Separator of the parts of an id made by FormatId.</summary>
    Private Const IdSeparator As Char = "|"c

    Private ReadOnly mvarError As New GError
    Private ReadOnly mvarSQLConverter As New GSQLConverter
    Private ReadOnly mvarFSystem As New GFileSystem
    Private mvarConfig As GConfig
    Private mvarG7Path, mvarGPath, mvarGLocalPath, mvarGCurrentPath As String
    Private mvarLanguage, mvarDrive, mvarActiveSeasonLabel As String
    Private mvarShowErrors As Boolean = True
    Private mvarNoMsgBox As Boolean
    Private mvarLastInternalRef As Double
    Private ReadOnly mvarLock As New Object

#Region "Start-up"
    ''' <summary>
    ''' Reads the suite's folders and GBasic.ini. On failure ErrModule and ErrMessage say what is
    ''' missing, and the error is in Error. ShowErrors: ErrorInitMessage also shows a message box.
    ''' </summary>
    Public Function Init(Optional ByRef ShowErrors As Boolean = True, Optional ByRef ErrModule As String = "", Optional ByRef ErrMessage As String = "") As Boolean
        mvarShowErrors = ShowErrors
        mvarG7Path = GBasicCS.GG7.GetG7Path()
        mvarGPath = GBasicCS.GG7.GetGPath()
        mvarGLocalPath = GBasicCS.GG7.GetGLocalPath()
        mvarGCurrentPath = GBasicCS.GG7.GetGCurrentPath()
        If String.IsNullOrEmpty(mvarGCurrentPath) Then mvarGCurrentPath = mvarGPath
        mvarConfig = Nothing
        mvarLanguage = Nothing
        mvarDrive = Nothing
        mvarActiveSeasonLabel = Nothing
        For Each p As KeyValuePair(Of String, String) In {New KeyValuePair(Of String, String)("G7Path", mvarG7Path), New KeyValuePair(Of String, String)("GPath", mvarGPath), New KeyValuePair(Of String, String)("GLocalPath", mvarGLocalPath)}
            If String.IsNullOrEmpty(p.Value) Then
                ErrModule = "GBasic"
                ErrMessage = MessageForInit(EInitMessages.EIMCannotInitClass) & " GBasic: " & p.Key & " is not set"
                mvarError.InitWithString(ErrMessage, GDeclaration.EErrorLevel.Critical, "GGBasic", "Init", p.Key)
                Return False
            End If
        Next
        Return True
    End Function

    ''' <summary>
    ''' The settings that a web service can hand to a cash desk. None is configured here, so the
    ''' local settings read by Init stay in force.
    ''' </summary>
    Public Function InitFromWebService() As Boolean
        Return True
    End Function

    Public Shared Function MessageForInit(ByVal Message As EInitMessages) As String
        Select Case Message
            Case EInitMessages.EIMCannotInitFromIniFile
                Return "Cannot initialise from the configuration file"
            Case EInitMessages.EIMessage
                Return "Cannot load the messages of"
            Case EInitMessages.EIMCannotInitClass
                Return "Cannot initialise"
            Case Else
                Return "Cannot open the file"
        End Select
    End Function

    ''' <summary>Sets Error, writes it to GBasic.log and, unless switched off, shows it.</summary>
    Public Sub ErrorInitMessage(ByVal Message As Object, ByVal ClassName As String, ByVal Method As String, Optional ByVal Info As String = "")
        mvarError.InitWithString(CStr(Message), GDeclaration.EErrorLevel.Critical, ClassName, Method, Info)
        Dim log As New GLogFile
        log.Init(GError.LogFileName)
        log.Log(mvarError.ToString(), True, True)
        log.CloseLog()
        If mvarShowErrors AndAlso Not mvarNoMsgBox AndAlso Environment.UserInteractive Then
            MsgBox(mvarError.ToString(), MsgBoxStyle.Critical)
        End If
    End Sub

    ''' <summary>Errors of the start-up are only logged, never shown (services, batch runs).</summary>
    Public Sub SetNoMsgBoxForError()
        mvarNoMsgBox = True
    End Sub

    Public ReadOnly Property [Error]() As GError
        Get
            Return mvarError
        End Get
    End Property
#End Region

#Region "Folders and settings"
    Public ReadOnly Property G7Path() As String
        Get
            If mvarG7Path Is Nothing Then mvarG7Path = GBasicCS.GG7.GetG7Path()
            Return mvarG7Path
        End Get
    End Property

    ''' <summary>The data folder in use; set when the administration points it elsewhere.</summary>
    Public Property GPath() As String
        Get
            If mvarGPath Is Nothing Then mvarGPath = GBasicCS.GG7.GetGPath()
            Return mvarGPath
        End Get
        Set(ByVal Value As String)
            mvarGPath = Value
        End Set
    End Property

    Public ReadOnly Property GLocalPath() As String
        Get
            If mvarGLocalPath Is Nothing Then mvarGLocalPath = GBasicCS.GG7.GetGLocalPath()
            Return mvarGLocalPath
        End Get
    End Property

    ''' <summary>The folder of the current season; set when the current season moves.</summary>
    Public Property GCurrentPath() As String
        Get
            If mvarGCurrentPath Is Nothing Then mvarGCurrentPath = If(GBasicCS.GG7.GetGCurrentPath(), GPath)
            Return mvarGCurrentPath
        End Get
        Set(ByVal Value As String)
            mvarGCurrentPath = Value
        End Set
    End Property

    Public ReadOnly Property GHelpPath() As String
        Get
            Return ConcatDirectoryFile(G7Path, "Help")
        End Get
    End Property

    ''' <summary>The temporary folder, without a trailing separator.</summary>
    Public ReadOnly Property Temp() As String
        Get
            Return mvarFSystem.GetTempDir
        End Get
    End Property

    Public ReadOnly Property FSystem() As GFileSystem
        Get
            Return mvarFSystem
        End Get
    End Property

    Public ReadOnly Property SQLConverter() As GSQLConverter
        Get
            Return mvarSQLConverter
        End Get
    End Property

    ''' <summary>GPath\INI\GBasic.ini. Callers may point it at another season's file.</summary>
    Public ReadOnly Property Config() As GConfig
        Get
            If mvarConfig Is Nothing Then mvarConfig = New GConfig(ConcatDirectoryFile(GPath, "INI\GBasic.ini"))
            Return mvarConfig
        End Get
    End Property

    ''' <summary>[Database] Language of GBasic.ini, French when not set.</summary>
    Public Property Language() As String
        Get
            If mvarLanguage Is Nothing Then Config.ReadString("Database", "Language", "French", mvarLanguage)
            Return mvarLanguage
        End Get
        Set(ByVal Value As String)
            mvarLanguage = Value
        End Set
    End Property

    Public Sub SaveLanguageInConfig()
        Config.WriteString("Database", "Language", Language)
    End Sub

    ''' <summary>The removable drive for transfers, [FloppyDisk] Drive of GBasic.ini (A:\ when not set).</summary>
    Public Property Drive() As String
        Get
            If mvarDrive Is Nothing Then Config.ReadString("FloppyDisk", "Drive", "A:\", mvarDrive)
            Return mvarDrive
        End Get
        Set(ByVal Value As String)
            mvarDrive = Value
        End Set
    End Property

    ''' <summary>
    ''' The login of the SQL Server databases: [Database] UserName and Password of GBasic.ini, else
    ''' the settings GBASIC_SQLUSER and GBASIC_SQLPASSWORD that GMDB uses (root, no password).
    ''' </summary>
    Public ReadOnly Property UserName() As String
        Get
            Dim v As String = ""
            If Config.ReadString("Database", "UserName", "", v) AndAlso v <> "" Then Return v
            Return If(Environment.GetEnvironmentVariable("GBASIC_SQLUSER"), "root")
        End Get
    End Property

    Public ReadOnly Property Password() As String
        Get
            Dim v As String = ""
            If Config.ReadString("Database", "Password", "", v) Then Return v
            Return If(Environment.GetEnvironmentVariable("GBASIC_SQLPASSWORD"), "")
        End Get
    End Property

    ''' <summary>[Season] Code of GPath\INI\GSeason.ini.</summary>
    Public ReadOnly Property ActiveSeasonCode() As String
        Get
            Dim v As String = ""
            SeasonConfig.ReadString("Season", "Code", "", v)
            Return v
        End Get
    End Property

    ''' <summary>[Season] Label of GSeason.ini; set when the label is rewritten.</summary>
    Public Property ActiveSeasonLabel() As String
        Get
            If mvarActiveSeasonLabel Is Nothing Then SeasonConfig.ReadString("Season", "Label", "", mvarActiveSeasonLabel)
            Return mvarActiveSeasonLabel
        End Get
        Set(ByVal Value As String)
            mvarActiveSeasonLabel = Value
        End Set
    End Property

    Private ReadOnly Property SeasonConfig() As GConfig
        Get
            Return New GConfig(ConcatDirectoryFile(GPath, "INI\GSeason.ini"))
        End Get
    End Property

    ''' <summary>True when the data folder in use is the current season's.</summary>
    Public ReadOnly Property IsSeasonCurrent() As Boolean
        Get
            Return String.Equals(If(GPath, "").TrimEnd("\"c, "/"c), If(GCurrentPath, "").TrimEnd("\"c, "/"c), StringComparison.OrdinalIgnoreCase)
        End Get
    End Property

    Public Shared ReadOnly Property IsNewCashDesk() As Boolean
        Get
            Return GBasicCS.GG7.IsNewCashDesk()
        End Get
    End Property

    ''' <summary>The installed version of the suite, "" when none is recorded.</summary>
    Public ReadOnly Property GetVersionNumber() As String
        Get
            Try
                Dim v As Object = GBasicCS.GG7.GetInstalledVersion()
                Return If(v Is Nothing, "", v.ToString())
            Catch ex As Exception When TypeOf ex Is IOException OrElse TypeOf ex Is ArgumentException OrElse TypeOf ex Is FormatException
                Return ""
            End Try
        End Get
    End Property

    ''' <summary>The folder of the running program.</summary>
    Public Shared Function GetExePath() As String
        Dim entry As Reflection.Assembly = If(Reflection.Assembly.GetEntryAssembly(), GetType(GGBasic).Assembly)
        Return Path.GetDirectoryName(entry.Location)
    End Function

    ''' <summary>
    ''' The workstation's licence lock key. There is no key reader here, so there is never a key:
    ''' LockKey gives an empty key and False, GetLockKey an empty string.
    ''' </summary>
    Public Function LockKey(ByRef Key As GBString) As Boolean
        If Key Is Nothing Then Key = New GBString
        Key.Value = ""
        Return False
    End Function

    Public ReadOnly Property GetLockKey() As String
        Get
            Return ""
        End Get
    End Property

    ''' <summary>Stores the number of the last ticket produced, HKEY_USERS\.Default\Software\IXNOREL\GBasic.</summary>
    Public Function LastTicketProducedStore(ByVal Number As Integer) As Boolean
        Try
            Using key As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.Users.CreateSubKey(".Default\Software\IXNOREL\GBasic")
                key.SetValue("LastTicketProduced", Number)
            End Using
            Return True
        Catch ex As Exception When TypeOf ex Is UnauthorizedAccessException OrElse TypeOf ex Is IOException OrElse TypeOf ex Is Security.SecurityException
            mvarError.InitWithString(ex.Message, GDeclaration.EErrorLevel.ELError, "GGBasic", "LastTicketProducedStore")
            Return False
        End Try
    End Function
#End Region

#Region "Ids"
    ''' <summary>
    ''' A unique reference for a new record: the time to the second (yyMMddHHmmss) times 1000 plus
    ''' a counter, always greater than the previous one of this program.
    ''' </summary>
    Public Function InternalRef() As Double
        SyncLock mvarLock
            Dim ref As Double = CDbl(Now.ToString("yyMMddHHmmss", CultureInfo.InvariantCulture)) * 1000
            If ref <= mvarLastInternalRef Then ref = mvarLastInternalRef + 1
            mvarLastInternalRef = ref
            Return ref
        End SyncLock
    End Function

    ''' <summary>
    ''' The id of an object: its key parts joined by "|" (company|code, company|code|usage,
    ''' parentCompany|parentCode|childCompany|childCode). Parts are taken as they are, so SQL
    ''' expressions may be passed.
    ''' </summary>
    Public Shared Function FormatId(ByVal Part1 As GBString, ByVal Part2 As GBString) As String
        Return Part1.Value & IdSeparator & Part2.Value
    End Function

    Public Shared Function FormatId(ByVal Part1 As GBString, ByVal Part2 As GBString, ByVal Part3 As Object) As String
        Return FormatId(Part1, Part2) & IdSeparator & IdPart(Part3)
    End Function

    Public Shared Function FormatId(ByVal Part1 As GBString, ByVal Part2 As GBString, ByVal Part3 As GBString, ByVal Part4 As GBString) As String
        Return FormatId(Part1, Part2) & IdSeparator & FormatId(Part3, Part4)
    End Function

    Private Shared Function IdPart(ByVal Part As Object) As String
        If TypeOf Part Is GBString Then Return DirectCast(Part, GBString).Value
        Return CStr(Part)
    End Function

    Private Shared Function IdParts(ByVal Id As Object) As String()
        Return If(TypeOf Id Is GBString, DirectCast(Id, GBString).Value, CStr(Id)).Split(IdSeparator)
    End Function

    Private Shared Function IdPartAt(ByVal Id As Object, ByVal Index As Integer) As GBString
        Dim parts As String() = IdParts(Id)
        Return New GBString(If(Index < parts.Length, parts(Index), ""))
    End Function

    Public Shared Function GetCompanyCodeFromId(ByVal Id As String) As GBString
        Return IdPartAt(Id, 0)
    End Function

    Public Shared Function GetCodeFromId(ByVal Id As String) As GBString
        Return IdPartAt(Id, 1)
    End Function

    Public Shared Function GetValidityUnitFromId(ByVal Id As String) As Short
        Dim part As String = IdPartAt(Id, 2).Value
        Return If(part = "", 0S, CShort(part))
    End Function

    ''' <summary>True for an id of four parts (a child object inside a parent).</summary>
    Public Shared Function IsParentChildId(ByVal Id As String) As Boolean
        Return Id IsNot Nothing AndAlso IdParts(Id).Length = 4
    End Function

    Public Shared Function GetParentCompanyCodeFromId(ByVal Id As String) As GBString
        Return IdPartAt(Id, 0)
    End Function

    Public Shared Function GetParentCodeFromId(ByVal Id As String) As GBString
        Return IdPartAt(Id, 1)
    End Function

    Public Shared Function GetChildCodeFromId(ByVal Id As Object) As GBString
        Return IdPartAt(Id, 3)
    End Function

    ''' <summary>The label of a coded object (one with a Label GBString).</summary>
    Public Shared Function GetLabel(ByVal Item As Object) As String
        Return CStr(Item.Label.Value)
    End Function

    ''' <summary>The serial number followed by its Luhn (mod 10) check digit, after a "-" when WithSeparator.</summary>
    Public Shared Function FormatSerialNumberWithLuhnKey(ByVal SerialNumber As String, ByVal WithSeparator As Boolean) As String
        ' A full serial number "chip-serial" gets the key of its two parts, as GDevice gives it.
        Dim parts As String() = SerialNumber.Split("-"c)
        Dim key As Integer = If(parts.Length = 2, GBasicCS.Tool.LuhnCheck(parts(0), parts(1)), GBasicCS.Tool.LuhnCheck("", SerialNumber))
        Return SerialNumber & If(WithSeparator, "-", "") & key
    End Function
#End Region

#Region "Text and SQL"
    ''' <summary>Text for a Crystal Reports formula string: quotes doubled, Null as "".</summary>
    Public Function VBtoCR(ByVal Value As Object) As String
        If Value Is Nothing OrElse IsDBNull(Value) Then Return ""
        Return CStr(Value).Replace("'", "''")
    End Function

    ''' <summary>Text left-aligned in a column of Width characters (cut when longer).</summary>
    Public Function Tabul(ByVal Text As String, ByVal Width As Integer) As String
        Return If(Text, "").PadRight(Width).Substring(0, Width)
    End Function

    ''' <summary>
    ''' A condition on Field: = / &lt;&gt; (Egal False), or LIKE / NOT LIKE when Value holds % or _.
    ''' Value is quoted unless it already is (VBtoSQL, TranslateLikeCriteria) or Numeric is set.
    ''' </summary>
    Public Function CreateSQLLimitation(ByVal Egal As Boolean, ByVal Field As String, ByVal Value As Object, ByVal Numeric As Boolean) As String
        Dim v As String = If(Value Is Nothing OrElse IsDBNull(Value), "", CStr(Value))
        Dim literal As String
        If Numeric OrElse (v.Length >= 2 AndAlso v.StartsWith("'") AndAlso v.EndsWith("'")) Then
            literal = v
        Else
            literal = "'" & v.Replace("'", "''") & "'"
        End If
        Dim isPattern As Boolean = Not Numeric AndAlso (v.Contains("%") OrElse v.Contains("_"))
        If isPattern Then Return Field.Trim() & If(Egal, " LIKE ", " NOT LIKE ") & literal
        Return Field.Trim() & If(Egal, "=", "<>") & literal
    End Function

    ''' <summary>"A,B" as 'A','B' for an IN list.</summary>
    Public Function PrepareEnumCriteria(ByVal Values As Object) As String
        Dim items As New List(Of String)
        For Each s As String In CStr(Values).Split(","c)
            If s.Trim() <> "" Then items.Add("'" & s.Trim().Replace("'", "''") & "'")
        Next
        Return String.Join(",", items)
    End Function

    ''' <summary>Ticket codes "78,45" for an IN list of codes: the first three characters of each, quoted.</summary>
    Public Function PrepareTicketEnumCriteria(ByVal Values As Object) As String
        Dim items As New List(Of String)
        For Each s As String In CStr(Values).Split(","c)
            Dim code As String = s.Trim()
            If code.Length > 3 Then code = code.Substring(0, 3)
            If code <> "" Then items.Add("'" & code.Replace("'", "''") & "'")
        Next
        Return String.Join(",", items)
    End Function

    Public Function ExistColItem(ByVal Items As Collection, ByVal Key As Object) As Boolean
        Return Items IsNot Nothing AndAlso Items.Contains(CStr(Key))
    End Function
#End Region

#Region "Rounding"
    Private Const Epsilon As Double = 0.0000001

    ''' <summary>Rounds Amount to a multiple of Precision, symmetrically around zero (half away from zero).</summary>
    Public Function RoundDoubleWithPrecisionSym(ByVal Amount As Double, ByVal Precision As Object, Optional ByVal Mode As GDeclaration.ERoundDoubleMode = GDeclaration.ERoundDoubleMode.ERDMNearest) As Double
        Dim p As Double = CDbl(Precision)
        If p <= 0 Then Return Amount
        Dim units As Double = Math.Abs(Amount) / p
        Select Case Mode
            Case GDeclaration.ERoundDoubleMode.ERDMUp
                units = Math.Ceiling(units - Epsilon)
            Case GDeclaration.ERoundDoubleMode.ERDMDown
                units = Math.Floor(units + Epsilon)
            Case Else
                units = Math.Floor(units + 0.5 + Epsilon)
        End Select
        Return Math.Round(Math.Sign(Amount) * units * p, 10)
    End Function

    Public Function RoundDoubleWithPrecisionSym_Decimal(ByVal Amount As Double, ByVal Precision As Object) As Decimal
        Return CDec(RoundDoubleWithPrecisionSym(Amount, Precision))
    End Function

    ''' <summary>Rounds Amount to a multiple of Precision towards +infinity on halves (-2.5 gives -2).</summary>
    Public Function RoundDoubleWithPrecisionAsym(ByVal Amount As Double, ByVal Precision As Object, Optional ByVal Mode As GDeclaration.ERoundDoubleMode = GDeclaration.ERoundDoubleMode.ERDMNearest) As Double
        Dim p As Double = CDbl(Precision)
        If p <= 0 Then Return Amount
        Dim units As Double = Amount / p
        Select Case Mode
            Case GDeclaration.ERoundDoubleMode.ERDMUp
                units = Math.Ceiling(units - Epsilon)
            Case GDeclaration.ERoundDoubleMode.ERDMDown
                units = Math.Floor(units + Epsilon)
            Case Else
                units = Math.Floor(units + 0.5 + Epsilon)
        End Select
        Return Math.Round(units * p, 10)
    End Function

    Public Function IsDoubleGE(ByVal A As Double, ByVal B As Object) As Boolean
        Return A >= CDbl(B) - Epsilon
    End Function

    Public Function IsDoubleLT(ByVal A As Double, ByVal B As Object) As Boolean
        Return A < CDbl(B) - Epsilon
    End Function
#End Region

#Region "Files and folders"
    ''' <summary>Directory and file joined by one backslash.</summary>
    Public Function ConcatDirectoryFile(ByVal Directory As Object, ByVal FileName As String) As String
        Dim d As String = If(Directory Is Nothing, "", CStr(Directory))
        If d = "" Then Return FileName
        Return d.TrimEnd("\"c, "/"c) & "\" & If(FileName, "").TrimStart("\"c, "/"c)
    End Function

    ''' <summary>
    ''' A path as the code writes it (backslashes, any case) as the path of the file here: on
    ''' Unix the separators become / and each existing folder or file is found whatever its case.
    ''' </summary>
    Public Shared Function LocalPath(ByVal WindowsPath As String) As String
        If String.IsNullOrEmpty(WindowsPath) OrElse Path.DirectorySeparatorChar = "\"c Then Return WindowsPath
        Dim p As String = WindowsPath.Replace("\"c, "/"c)
        If File.Exists(p) OrElse IO.Directory.Exists(p) Then Return p
        Dim parts As String() = p.Split("/"c)
        Dim current As String = If(p.StartsWith("/"), "/", "")
        For i As Integer = 0 To parts.Length - 1
            If parts(i) = "" Then Continue For
            Dim candidate As String = If(current = "", parts(i), Path.Combine(current, parts(i)))
            If Not File.Exists(candidate) AndAlso Not IO.Directory.Exists(candidate) AndAlso IO.Directory.Exists(If(current = "", ".", current)) Then
                For Each entry As String In IO.Directory.GetFileSystemEntries(If(current = "", ".", current))
                    If String.Equals(Path.GetFileName(entry), parts(i), StringComparison.OrdinalIgnoreCase) Then
                        candidate = If(current = "", Path.GetFileName(entry), Path.Combine(current, Path.GetFileName(entry)))
                        Exit For
                    End If
                Next
            End If
            current = candidate
        Next
        Return current
    End Function

    ''' <summary>True when the file exists (and, with ForWrite, can be opened for writing).</summary>
    Public Function FileIsAccessible(ByVal FileName As Object, Optional ByVal ForWrite As Boolean = False) As Boolean
        Dim f As String = LocalPath(CStr(FileName))
        If String.IsNullOrEmpty(f) OrElse Not File.Exists(f) Then Return False
        If Not ForWrite Then Return True
        Try
            Using File.Open(f, FileMode.Open, FileAccess.ReadWrite)
            End Using
            Return True
        Catch ex As Exception When TypeOf ex Is IOException OrElse TypeOf ex Is UnauthorizedAccessException
            Return False
        End Try
    End Function

    ''' <summary>True when the folder exists; ShowMessage is accepted as callers pass it (no message is shown).</summary>
    Public Function DirIsAccessible(ByVal DirectoryName As String, Optional ByVal ShowMessage As Boolean = False) As Boolean
        Return Not String.IsNullOrEmpty(DirectoryName) AndAlso IO.Directory.Exists(LocalPath(DirectoryName))
    End Function

    ''' <summary>Creates the folder and its parents; True when it exists afterwards.</summary>
    Public Function MakeDirectory(ByVal DirectoryName As Object) As Boolean
        Try
            IO.Directory.CreateDirectory(LocalPath(CStr(DirectoryName)))
            Return True
        Catch ex As Exception When TypeOf ex Is IOException OrElse TypeOf ex Is UnauthorizedAccessException OrElse TypeOf ex Is ArgumentException
            mvarError.InitWithString(ex.Message, GDeclaration.EErrorLevel.ELError, "GGBasic", "MakeDirectory", CStr(DirectoryName))
            Return False
        End Try
    End Function

    Public Function CopyFile(ByVal Source As String, ByVal Destination As String, ByVal Overwrite As Boolean) As Boolean
        Return FileOperation("CopyFile", Source, Sub()
                                                     Dim dest As String = LocalPath(Destination)
                                                     IO.Directory.CreateDirectory(Path.GetDirectoryName(Path.GetFullPath(dest)))
                                                     File.Copy(LocalPath(Source), dest, Overwrite)
                                                 End Sub)
    End Function

    ''' <summary>
    ''' The files of the folder (found as LocalPath finds it) whose names fit Pattern whatever their
    ''' letter case, as on Windows: * is any characters, ? one, *.* any name. None when there is no such folder.
    ''' </summary>
    Public Shared Function GetFiles(ByVal DirectoryName As String, ByVal Pattern As String) As String()
        Dim d As String = If(String.IsNullOrEmpty(DirectoryName), ".", LocalPath(DirectoryName))
        If Not IO.Directory.Exists(d) Then Return New String() {}
        Return IO.Directory.GetFiles(d).Where(Function(f) FitsPattern(Path.GetFileName(f), Pattern)).ToArray()
    End Function

    Private Shared Function FitsPattern(ByVal Name As String, ByVal Pattern As String) As Boolean
        Dim p As String = If(String.IsNullOrEmpty(Pattern), "*", Pattern.Replace("*.*", "*"))
        Return Text.RegularExpressions.Regex.IsMatch(Name, "^" & Text.RegularExpressions.Regex.Escape(p).Replace("\*", ".*").Replace("\?", ".") & "$", Text.RegularExpressions.RegexOptions.IgnoreCase)
    End Function

    ''' <summary>Deletes the files of the folder that match Pattern, but those named in ExceptFiles.</summary>
    Public Sub DeleteFilesInDirectory(ByVal DirectoryName As String, ByVal Pattern As String, Optional ByVal ExceptFiles As Collection = Nothing)
        Dim d As String = LocalPath(DirectoryName)
        If Not IO.Directory.Exists(d) Then Return
        For Each f As String In GetFiles(d, Pattern)
            If ExceptFiles IsNot Nothing AndAlso ExceptFiles.Cast(Of Object).Any(Function(x) String.Equals(CStr(x), Path.GetFileName(f), StringComparison.OrdinalIgnoreCase)) Then Continue For
            FileOperation("DeleteFilesInDirectory", f, Sub() File.Delete(f))
        Next
    End Sub

    ''' <summary>Copies the files of Source matching Pattern, and its sub-folders, into Destination.</summary>
    Public Function CopyAllDirectory(ByVal Source As Object, ByVal Destination As String, ByVal Pattern As String, ByVal Overwrite As Boolean) As Boolean
        Dim src As String = LocalPath(CStr(Source))
        If Not IO.Directory.Exists(src) Then Return False
        Return FileOperation("CopyAllDirectory", CStr(Source), Sub() CopyTree(src, LocalPath(Destination), If(String.IsNullOrEmpty(Pattern), "*", Pattern), Overwrite))
    End Function

    Private Shared Sub CopyTree(ByVal src As String, ByVal dest As String, ByVal pattern As String, ByVal overwrite As Boolean)
        IO.Directory.CreateDirectory(dest)
        For Each f As String In GetFiles(src, pattern)
            Dim target As String = Path.Combine(dest, Path.GetFileName(f))
            If overwrite OrElse Not File.Exists(target) Then File.Copy(f, target, True)
        Next
        For Each d As String In IO.Directory.GetDirectories(src)
            CopyTree(d, Path.Combine(dest, Path.GetFileName(d)), pattern, overwrite)
        Next
    End Sub

    ''' <summary>Copies the files of Source matching Pattern (no sub-folders) into Destination.</summary>
    Public Function CopyFilesInDirectory(ByVal Source As String, ByVal Destination As String, ByVal Pattern As String) As Boolean
        Dim src As String = LocalPath(Source)
        If Not IO.Directory.Exists(src) Then Return False
        Return FileOperation("CopyFilesInDirectory", Source, Sub()
                                                                 Dim dest As String = LocalPath(Destination)
                                                                 IO.Directory.CreateDirectory(dest)
                                                                 For Each f As String In GetFiles(src, Pattern)
                                                                     File.Copy(f, Path.Combine(dest, Path.GetFileName(f)), True)
                                                                 Next
                                                             End Sub)
    End Function

    ''' <summary>Deletes the folder with everything in it; True when it is gone.</summary>
    Public Function DeleteAllDirectory(ByVal DirectoryName As String) As Boolean
        Dim d As String = LocalPath(DirectoryName)
        If Not IO.Directory.Exists(d) Then Return True
        Return FileOperation("DeleteAllDirectory", DirectoryName, Sub() IO.Directory.Delete(d, True))
    End Function

    ''' <summary>Deletes the sub-folders of the folder, keeping its own files.</summary>
    Public Function DeleteDirInDirectory(ByVal DirectoryName As String) As Boolean
        Dim d As String = LocalPath(DirectoryName)
        If Not IO.Directory.Exists(d) Then Return True
        Return FileOperation("DeleteDirInDirectory", DirectoryName, Sub()
                                                                        For Each s As String In IO.Directory.GetDirectories(d)
                                                                            IO.Directory.Delete(s, True)
                                                                        Next
                                                                    End Sub)
    End Function

    ''' <summary>Runs a file operation; a failure goes to Error and gives False.</summary>
    Private Function FileOperation(ByVal Method As String, ByVal Info As String, ByVal Work As Action) As Boolean
        Try
            Work()
            Return True
        Catch ex As Exception When TypeOf ex Is IOException OrElse TypeOf ex Is UnauthorizedAccessException OrElse TypeOf ex Is ArgumentException
            mvarError.InitWithString(ex.Message, GDeclaration.EErrorLevel.ELError, "GGBasic", Method, Info)
            Return False
        End Try
    End Function

    ''' <summary>Compacts an Access database (an SQLite file here, compacted by VACUUM).</summary>
    Public Function CompactDatabase(ByVal FileName As String, ByVal Backup As Boolean) As Boolean
        Dim f As String = LocalPath(FileName)
        If Not File.Exists(f) Then
            mvarError.InitWithString("File not found", GDeclaration.EErrorLevel.ELError, "GGBasic", "CompactDatabase", FileName)
            Return False
        End If
        Try
            If Backup Then File.Copy(f, Path.ChangeExtension(f, ".bak"), True)
            Using connection As New Mono.Data.Sqlite.SqliteConnection("Data Source=" & f)
                connection.Open()
                Using command As New Mono.Data.Sqlite.SqliteCommand("VACUUM", connection)
                    command.ExecuteNonQuery()
                End Using
            End Using
            Return True
        Catch ex As Exception When TypeOf ex Is IOException OrElse TypeOf ex Is Data.Common.DbException
            mvarError.InitWithString(ex.Message, GDeclaration.EErrorLevel.ELError, "GGBasic", "CompactDatabase", FileName)
            Return False
        End Try
    End Function
#End Region

#Region "Zip"
    ''' <summary>
    ''' Zips the files of Files into ZipFile. A file under BasePath is stored with its path relative
    ''' to it (so UnZIPInTemp into BasePath puts it back), any other file under its name.
    ''' Factor EZFStore stores without compression; Comment becomes the archive's comment. The other options are accepted as callers pass them.
    ''' </summary>
    Public Function ZIPFiles(ByVal BasePath As String, ByVal Files As GCollectionString, ByVal ZipFile As Object, Optional ByVal MultiVolume As Boolean = False, Optional ByVal KeepPath As Boolean = True, Optional ByVal Recurse As Boolean = False, Optional ByVal Password As String = "", Optional ByVal Comment As String = "", Optional ByVal Factor As GDeclaration.EZipFactor = GDeclaration.EZipFactor.EZFMin, Optional ByVal Encrypt As Boolean = False) As Boolean
        Dim zipName As String = LocalPath(CStr(ZipFile))
        Dim basePathLocal As String = If(String.IsNullOrEmpty(BasePath), "", LocalPath(BasePath).TrimEnd("/"c, "\"c))
        Dim level As CompressionLevel = If(Factor = GDeclaration.EZipFactor.EZFStore, CompressionLevel.NoCompression, CompressionLevel.Fastest)
        Return FileOperation("ZIPFiles", CStr(ZipFile), Sub()
                                                            IO.Directory.CreateDirectory(Path.GetDirectoryName(Path.GetFullPath(zipName)))
                                                            Using stream As New FileStream(zipName, FileMode.Create), archive As New ZipArchive(stream, ZipArchiveMode.Create)
                                                                For i As Integer = 1 To Files.Count
                                                                    Dim f As String = LocalPath(Files.Item(i))
                                                                    Dim entryName As String = Path.GetFileName(f)
                                                                    If KeepPath AndAlso basePathLocal <> "" AndAlso f.StartsWith(basePathLocal & Path.DirectorySeparatorChar, StringComparison.OrdinalIgnoreCase) Then
                                                                        entryName = f.Substring(basePathLocal.Length + 1).Replace(Path.DirectorySeparatorChar, "/"c)
                                                                    End If
                                                                    Dim entry As ZipArchiveEntry = archive.CreateEntry(entryName, level)
                                                                    Using source As FileStream = File.OpenRead(f), target As Stream = entry.Open()
                                                                        source.CopyTo(target)
                                                                    End Using
                                                                Next
                                                            End Using
                                                            If Comment <> "" Then
                                                                Using zip As New ICSharpCode.SharpZipLib.Zip.ZipFile(zipName)
                                                                    zip.BeginUpdate()
                                                                    zip.SetComment(Comment)
                                                                    zip.CommitUpdate()
                                                                End Using
                                                            End If
                                                        End Sub)
    End Function

    ''' <summary>Extracts the entries of ZipFile that match Pattern into Destination; Folder gives that folder.</summary>
    Public Function UnZIPInTemp(ByVal ZipFile As Object, ByVal Destination As Object, ByVal Pattern As String, ByVal Overwrite As Boolean, ByRef Folder As String, ByVal Recurse As Boolean) As Boolean
        Folder = CStr(Destination)
        Return Extract(CStr(ZipFile), CStr(Destination), Pattern, Overwrite)
    End Function

    ''' <summary>Extracts the entries of ZipFile that match Pattern into Destination (overwriting); Comment gives the archive's comment.</summary>
    Public Function UnZIPFiles(ByVal ZipFile As String, ByVal Destination As Object, ByVal Pattern As String, Optional ByRef Comment As String = "") As Boolean
        Comment = ""
        If Not Extract(ZipFile, CStr(Destination), Pattern, True) Then Return False
        Using zip As New ICSharpCode.SharpZipLib.Zip.ZipFile(LocalPath(ZipFile))
            Comment = zip.ZipFileComment
        End Using
        Return True
    End Function

    Private Function Extract(ByVal ZipFile As String, ByVal Destination As String, ByVal Pattern As String, ByVal Overwrite As Boolean) As Boolean
        Dim zipName As String = LocalPath(ZipFile)
        If Not File.Exists(zipName) Then
            mvarError.InitWithString("File not found", GDeclaration.EErrorLevel.ELError, "GGBasic", "UnZIP", ZipFile)
            Return False
        End If
        Dim dest As String = LocalPath(Destination)
        Return FileOperation("UnZIP", ZipFile, Sub()
                                                   Using archive As ZipArchive = New ZipArchive(File.OpenRead(zipName), ZipArchiveMode.Read)
                                                       For Each entry As ZipArchiveEntry In archive.Entries
                                                           If entry.Name = "" OrElse Not FitsPattern(entry.Name, Pattern) Then Continue For
                                                           Dim target As String = Path.Combine(dest, entry.FullName.Replace("\"c, "/"c).Replace("/"c, Path.DirectorySeparatorChar))
                                                           If Not Overwrite AndAlso File.Exists(target) Then Continue For
                                                           IO.Directory.CreateDirectory(Path.GetDirectoryName(target))
                                                           Using source As Stream = entry.Open(), output As FileStream = File.Create(target)
                                                               source.CopyTo(output)
                                                           End Using
                                                       Next
                                                   End Using
                                               End Sub)
    End Function
#End Region
End Class
