Imports Microsoft.Win32

''' <summary>
''' Sets up one workstation of the transmission program (005) in the registry of the process, which
''' the caller makes its own (HOME and MONO_REGISTRY_PATH): GUITransmissionExample root site, where
''' site is "master" or a cash desk code. G7Path is root/g7 (the models as the build ships them),
''' GPath root/site, GLocalPath root/site-local (with DallaBex.ini), season 2026. GData (an Access DSN): company 1, the
''' cash desks 01 and 02, profile TRANS with the right STransmission, cashiers ANNA (profile TRANS)
''' and LEO (no profile), both with the password snow. On the master, GTransmission's configuration
''' of cash desk 02: its network folder is root/02.
''' </summary>
Module Program
    Function Main(ByVal args() As String) As Integer
        Dim root As String = Path.GetFullPath(args(0)), site As String = args(1)
        Dim bin As String = AppDomain.CurrentDomain.BaseDirectory
        Dim g7 As String = Path.Combine(root, "g7"), data As String = Path.Combine(root, site)
        Directory.CreateDirectory(Path.Combine(g7, "Model", "ActionPad"))
        For Each folder As String In {"Model/DataTransfer", "modeldb"}
            Directory.CreateDirectory(Path.Combine(g7, folder))
            For Each f As String In Directory.GetFiles(Path.Combine(bin, folder))
                File.Copy(f, Path.Combine(g7, folder, Path.GetFileName(f)), True)
            Next
        Next
        Directory.CreateDirectory(Path.Combine(data, "ini"))
        File.WriteAllText(Path.Combine(data, "ini", "GSeason.ini"), "[Season]" & vbCrLf & "Code=2026" & vbCrLf)
        File.Copy(Path.Combine(bin, "DB", "GData.ini"), Path.Combine(data, "ini", "GData.ini"), True)
        ' DallaBex (the customers): its ini, from which the program's start makes the DSN DallaBex, and its model.
        Directory.CreateDirectory(Path.Combine(data & "-local", "LocalIni"))
        File.Copy(Path.Combine(bin, "DallaBex.ini"), Path.Combine(data & "-local", "LocalIni", "DallaBex.ini"), True)
        File.Copy(Path.Combine(bin, "ModelDB", "DallaBex.mdb"), Path.Combine(g7, "modeldb", "DallaBex.mdb"), True)
        Using key As RegistryKey = Registry.Users.CreateSubKey(".Default\Software\IXNOREL\GENERAL")
            key.SetValue("G7Path", g7)
            key.SetValue("GPath", data)
            key.SetValue("GCurrentPath", data)
            key.SetValue("GLocalPath", data & "-local")
        End Using
        GBGlobal.GB.Init(False)
        GBGlobal.GB.SetNoMsgBoxForError()

        Dim gd As GGData = New GDGlobal().GD
        If Not gd.Init() OrElse Not gd.RepairServices() Then Return Fail("GD.Init")
        Dim company As New GCompany
        company.Code.Value = "1" : company.Name.Value = "Snow valley"
        If Not company.AddNew(True) OrElse Not company.Init(True) Then Return Fail("company")
        Dim profile As New GSafe.GProfile
        profile.CompanyCode.Value = "1" : profile.Code.Value = "TRANS" : profile.Label.Value = "Transmission"
        Dim service As GSafe.GService = Nothing
        If Not profile.AddNew(True) OrElse Not New GSafe.GSGlobal().GSA.FindService(New GBString("STransmission"), service) OrElse Not profile.LinkAutorisation(service, True) Then Return Fail("profile")
        For Each c As String() In {New String() {"ANNA", "TRANS"}, New String() {"LEO", ""}}
            Dim cashier As New GCashier
            cashier.CompanyCode.Value = "1" : cashier.Code.Value = c(0) : cashier.Name.Value = c(0) : cashier.Password.Value = "snow"
            cashier.Profile_CompanyCode.Value = "1" : cashier.Profile_Code.Value = c(1)
            cashier.StartDate.Value = Today.AddMonths(-1) : cashier.EndDate.Value = Today.AddMonths(6) : cashier.Valid.Value = True
            If Not cashier.AddNew(True) Then Return Fail("cashier " & c(0))
        Next
        For Each code As String In {"01", "02"}
            Dim desk As New GCashDesk
            desk.CompanyCode.Value = "1" : desk.Code.Value = code : desk.Label.Value = "Cash desk " & code
            If Not desk.AddNew(True) Then Return Fail("cash desk " & code)
        Next
        If site = "master" Then
            If Not GTGlobal.GT.Init() Then Return Fail("GT.Init")
            Dim config As New GTransmissionConfig
            config.CompanyCode.Value = "1" : config.CashDeskCode.Value = "02"
            config.Current = GTransmission.GDeclaration.ECurrentTransmission.ENetworkPath
            config.NetworkPath.Value = Path.Combine(root, "02")
            If Not config.AddNew(True) Then Return Fail("TransmissionConfig")
            Console.WriteLine("Cash desk 02 is reached through the folder " & config.NetworkPath.Value)
            GTGlobal.GT.DisconnectDB()
        End If
        gd.DisconnectDB()
        ' G7Path/ModelDB: the empty databases that RECOVER restores, made from their schemas. The sector
        ' component (GDCSector) is not in the repository: its model is an empty database. The workstation
        ' starts with each one it lacks, as installed.
        For Each name As String In {"gdata", "gsafe", "gdcblock", "GDCBedDay", "GDCSector", "GDCComm"}
            Dim model As String = Path.Combine(g7, "modeldb", name & ".mdb")
            If name = "GDCSector" AndAlso Not File.Exists(model) Then File.WriteAllBytes(model, {})
            Using dao As New GMDBDAO
                If Not dao.Init(model) OrElse Not dao.ExecuteQuery("PRAGMA user_version = 1") Then Return Fail("model " & name)
            End Using
            If Not GBGlobal.GB.FileIsAccessible(Path.Combine(data, "DB", name & ".mdb")) Then File.Copy(model, Path.Combine(data, "DB", name & ".mdb"))
        Next
        Console.WriteLine("Workstation " & site & ": GPath " & data & ", company 1 " & company.Name.Value & ", cashiers ANNA (right STransmission) and LEO (none), password snow")
        Return 0
    End Function

    Private Function Fail(ByVal what As String) As Integer
        Console.WriteLine(what & " failed: " & GBGlobal.GB.Error.ToString())
        Return 1
    End Function
End Module
