Imports System.Reflection
Imports Microsoft.Win32
Imports G7Version
Imports GBasic

' The tests share the suite's registry settings, so they run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' G7Version.exe as GAdmin starts it (-admin) on a workstation laid in a temporary folder, and its
''' conversion steps and GCryptor as the upgrade calls them.
''' </summary>
Public Class G7VersionTests
    Implements IDisposable

    ''' <summary>
    ''' Registry path under HKEY_USERS that SetFolders writes and Dispose restores, so every test in
    ''' the suite works on the same shared key.
    ''' </summary>
    Private Const General As String = ".Default\Software\IXNOREL\GENERAL"
    ''' <summary>
    ''' xUnit builds a new instance for each test, so each test gets its own temporary workstation
    ''' folder, which Dispose deletes.
    ''' </summary>
    Private ReadOnly root As String = Path.Combine(Path.GetTempPath(), "G7Version.Tests." & Guid.NewGuid().ToString("N"))
    Private ReadOnly program As Assembly = GetType(GCryptor).Assembly
    ''' <summary>
    ''' Holds the first value read for each registry name. A Nothing value means the name did not
    ''' exist before, so Dispose deletes it instead of writing it back.
    ''' </summary>
    Private ReadOnly saved As New Dictionary(Of String, Object)

    Public Sub Dispose() Implements IDisposable.Dispose
        Using k = Registry.Users.CreateSubKey(General)
            For Each v In saved
                ' DeleteValue with False does not throw when the name is already gone, so
                ' restoring twice or restoring a name that was never written is harmless.
                If v.Value Is Nothing Then k.DeleteValue(v.Key, False) Else k.SetValue(v.Key, v.Value)
            Next
        End Using
        If Directory.Exists(root) Then Directory.Delete(root, True)
    End Sub

    ''' <summary>Sets the suite's folders in the registry as setup does; Dispose puts the old values back.</summary>
    Private Sub SetFolders(ByVal ParamArray nameValues() As String)
        Using k = Registry.Users.CreateSubKey(General)
            ' Arguments come as name/folder pairs: even indexes are registry names and odd indexes
            ' are folders under root. For example, ("GPath", "data") sets GPath to root\data.
            For i = 0 To nameValues.Length - 1 Step 2
                ' Only the first value is kept, so a name set twice is still restored to its value
                ' from before the test, not to a test folder.
                If Not saved.ContainsKey(nameValues(i)) Then saved(nameValues(i)) = k.GetValue(nameValues(i))
                k.SetValue(nameValues(i), Path.Combine(root, nameValues(i + 1)))
            Next
        End Using
    End Sub

    Private Sub Lay(ByVal name As String, ByVal ParamArray lines() As String)
        Dim p = Path.Combine(root, name)
        Directory.CreateDirectory(Path.GetDirectoryName(p))
        File.WriteAllLines(p, lines)
    End Sub

    ''' <summary>
    ''' Opens or creates the SQLite file under root and sends the whole query text as one command.
    ''' It returns the first column of the first row, or Nothing when the text yields no row.
    ''' </summary>
    Private Function Sql(ByVal name As String, ByVal query As String) As Object
        Dim p = Path.Combine(root, name)
        Directory.CreateDirectory(Path.GetDirectoryName(p))
        Using c As New Mono.Data.Sqlite.SqliteConnection("Data Source=" & p)
            c.Open()
            Using cmd = c.CreateCommand()
                cmd.CommandText = query
                Return cmd.ExecuteScalar()
            End Using
        End Using
    End Function

    Private Function Ini(ByVal name As String, ByVal section As String, ByVal key As String) As String
        Dim v As String = Nothing
        ' The default is Nothing, so a missing key comes back as Nothing, which the Assert.Null
        ' checks rely on.
        Call New GConfig(Path.Combine(root, name)).ReadString(section, key, Nothing, v)
        Return v
    End Function

    ''' <summary>Sets the folder and season that Main reads before it runs a step, then runs the step.</summary>
    Private Sub RunStep(ByVal version As String, ByVal season As String)
        ' Uses reflection to set the public shared fields that Main would fill, then calls the
        ' step's shared parameterless method. For example, ("05_00_00", "") calls
        ' G7Version.Convert_05_00_00.Conversion_05_00_00 with GLocalPath set to root itself.
        Dim main As Type = program.GetType("G7Version.MainG7Version")
        main.GetField("GLocalPath").SetValue(Nothing, root)
        main.GetField("MySeasonCode").SetValue(Nothing, season)
        program.GetType("G7Version.Convert_" & version).GetMethod("Conversion_" & version).Invoke(Nothing, Nothing)
    End Sub

    Private Function RunAdmin() As String
        Dim start As New ProcessStartInfo("mono", """" & program.Location & """ -admin") With {.UseShellExecute = False}
        ' MONO_IOMAP=all lets Mono resolve the program's backslash and mixed-case paths against
        ' the real files.
        start.EnvironmentVariables("MONO_IOMAP") = "all"
        Using p = Process.Start(start)
            ' Waits up to 120000 ms (two minutes). The process is killed before the assert fails,
            ' so a hung upgrade does not outlive the test.
            Dim exited = p.WaitForExit(120000)
            If Not exited Then p.Kill()
            Assert.True(exited)
        End Using
        ' GLocalPath was set to root\local by SetFolders, so the program writes its log there.
        Return File.ReadAllText(Path.Combine(root, "local", "Log", "G7Version.log"))
    End Function

    <Fact>
    Public Sub AdminUpgradeRunsTheStepsAfterTheOldVersionAndStampsEveryFileThenNothingWhenCurrent()
        ' Program, local and data folders go to separate subfolders. The data, current and shared
        ' paths all point at the same data folder.
        SetFolders("G7Path", "prog", "GLocalPath", "local", "GPath", "data", "GCurrentPath", "data", "GSharedPath", "data")
        ' The model ini carries the target version, 17.0.0. Every workstation ini and database
        ' below starts at 10.0.0, which is the version the upgrade compares against.
        Lay("prog/MODELLOCALINI/GDevice.INI", "[Ixnorel]", "Version=17.0.0")
        Lay("data/INI/GSeason.ini", "[Season]", "Code=S1")
        Dim inis = {"local/LOCALINI/GDevice.INI", "local/LOCALINI/S1/GDevice.INI", "local/LOCALINI/S1/GUISALE/POS1/Pos1.ini", "local/Admin/GUIAdmin.ini"}
        For Each f In inis
            Lay(f, "[Ixnorel]", "Version=10.0.0")
        Next
        Dim mdbs = {"local/LOCALDB/GTransmission.MDB", "local/LOCALDB/S1/GControlSale.MDB", "data/Admin/GAdmin.mdb"}
        For Each f In mdbs
            Sql(f, "CREATE TABLE IXNOREL (VersionNumber VARCHAR(20), VersionDate DATETIME); INSERT INTO IXNOREL VALUES ('10.0.0', NULL)")
        Next

        ' Only the "CONVERSION " lines count. From 10.0.0 the first step must be 10.1.0 and the
        ' last 17.0.0, which makes 15 steps in all.
        Dim steps = RunAdmin().Split({vbCrLf}, StringSplitOptions.None).Where(Function(l) l.StartsWith("CONVERSION ")).ToArray()
        Assert.Equal(15, steps.Length)
        Assert.Equal("CONVERSION 10.1.0", steps.First())
        Assert.Equal("CONVERSION 17.0.0", steps.Last())
        For Each f In inis
            Assert.Equal("17.0.0", Ini(f, "Ixnorel", "Version"))
        Next
        For Each f In mdbs
            Assert.Equal("17.0.0", Sql(f, "SELECT VersionNumber FROM IXNOREL"))
        Next

        ' After the first run every file is stamped 17.0.0, so a second run must find nothing to
        ' convert.
        Assert.DoesNotContain("CONVERSION", RunAdmin())
    End Sub

    <Fact>
    Public Sub Step05_00_AddsOneReaderPerTicketPrinterAndMovesItsCompanyPositionsOnlyOnce()
        ' Two readers, a layout printer, and a TC42 printer named Tickets. Company1 has Card at
        ' 2,5 and a Receipt entry.
        Lay("LOCALINI/GDevice.INI", "[Device]", "NumberOfReader=2", "NumberOfPrinter=2", "NumberOfCompany=1",
            "[Reader1]", "Type=" & CInt(GDatabase.eReaderType.eGClient), "[Reader2]", "Type=" & CInt(GDatabase.eReaderType.eGClient),
            "[Printer1]", "Type=" & CInt(GDatabase.ePrinterType.eLayaout),
            "[Printer2]", "Type=" & CInt(GDatabase.ePrinterType.ePrinterTC42), "Name=Tickets",
            "[Company1]", "Company=7", "Card=2,5", "Receipt=1,1")
        RunStep("05_00_00", "")
        ' The second run checks that the step repeats without effect. The reader count stays 3,
        ' not 4, and Card stays 3,5, not 4,5.
        RunStep("05_00_00", "")

        Dim f = "LOCALINI/GDevice.INI"
        Assert.Equal("3", Ini(f, "Device", "NumberOfReader"))
        ' Only the TC42 printer (Printer2) becomes a reader. The layout printer adds none,
        ' otherwise there would be 4 readers.
        Assert.Equal(CStr(CInt(GDatabase.eReaderType.eGPrinter)), Ini(f, "Reader3", "Type"))
        Assert.Equal("Tickets", Ini(f, "Reader3", "Name"))
        Assert.Equal("PRINTER,2", Ini(f, "Reader3", "Param"))
        Assert.Equal("7", Ini(f, "ViewCompany1", "Company"))
        Assert.Equal("3,5", Ini(f, "ViewCompany1", "Card"))
        Assert.Null(Ini(f, "ViewCompany1", "Receipt"))
    End Sub

    <Fact>
    Public Sub Step15_00_AddsCommentToTheSeasonCashStatesKeepingTheirRows()
        ' RunStep sets GLocalPath to root itself, so the season database sits directly under
        ' root\LOCALDB\S1.
        Dim mdb = "LOCALDB/S1/GControlSale.MDB"
        Sql(mdb, "CREATE TABLE CCashState (InternalRef DOUBLE, TurnOver DOUBLE); INSERT INTO CCashState VALUES (1, 100.5)")
        RunStep("15_00_00", "S1")

        ' The UPDATE succeeds only if the step added Comment. Selecting TurnOver 100.5 through it
        ' shows the existing row was kept.
        Sql(mdb, "UPDATE CCashState SET Comment='closed'")
        Assert.Equal(100.5, Sql(mdb, "SELECT TurnOver FROM CCashState WHERE Comment='closed'"))
    End Sub

    <Fact>
    Public Sub CryptorRoundTripsJpaAndRsaAndRsaGivesNothingForAJpaValue()
        Dim jpa As New GCryptor(GCryptor.ECryptorCodingType.ECCTJpa)
        Dim hidden = jpa.Encrypt("autologon-pw")
        Assert.NotEqual("autologon-pw", hidden)
        Assert.Equal("autologon-pw", jpa.Decrypt(hidden))

        ' Separate instances encrypt and decrypt, so the round trip does not depend on state left
        ' in one object.
        Dim rsa = New GCryptor(GCryptor.ECryptorCodingType.ECCTrsa).Encrypt("smtp-secret")
        Assert.Equal("smtp-secret", New GCryptor(GCryptor.ECryptorCodingType.ECCTrsa).Decrypt(rsa))
        ' Decrypting a Jpa value with RSA yields an empty string, not an exception.
        Assert.Equal("", New GCryptor(GCryptor.ECryptorCodingType.ECCTrsa).Decrypt(hidden))
    End Sub
End Class
