''' <summary>
''' Updates a workstation's local data to the version shipped in the installation folder, and on a
''' first install fills the local folders from template copies. Main reads the command-line mode and
''' resolves the installation folder (G7Path), the local folder (GLocalPath) and the shared data
''' folders (GPath, GCurrentPath) into module-level fields. It then either copies the MODELLOCALDB,
''' MODELLOCALINI and MODELADMIN templates, or compares the old and new version strings read from
''' GDevice.INI files. When an upgrade is needed it walks the ordered table from GetVersions,
''' running each later step's conversion, and then stamps the new version into every MDB and INI it
''' reaches. The path fields must be set before the copy, log and update helpers run, because each
''' of them builds its paths from these fields.
''' </summary>
Module MainG7Version

    ''' <summary>
    ''' Helper object taken from GBasic.GBGlobal in Main once the data paths are known; Main stops
    ''' if its Init returns False.
    ''' </summary>
    Public GB As GBasic.GGBasic
    ''' <summary>
    ''' Shared data folder: on a first install in install mode it is chosen and written to the
    ''' registry through SetGPath, otherwise InitGPath reads it back.
    ''' </summary>
    Public GPath As String
    ''' <summary>
    ''' Current account folder; the admin database GAdmin.mdb lives in its Admin subfolder.
    ''' </summary>
    Public GCurrentPath As String
    ''' <summary>
    ''' Installation folder holding the MODEL* template folders that the copy helpers use as
    ''' sources.
    ''' </summary>
    Public G7Path As String
    ''' <summary>
    ''' Per-workstation folder holding LOCALDB, LOCALINI, Admin and the log; it must be known before
    ''' InitLog or WriteLog can write anything.
    ''' </summary>
    Public GLocalPath As String
    ''' <summary>
    ''' Season code read from GPath\INI\GSeason.ini; an empty value means no season subfolder is
    ''' read, converted or stamped.
    ''' </summary>
    Public MySeasonCode As String
    ''' <summary>
    ''' Target version read from G7Path\MODELLOCALINI\GDevice.INI, and the value stamped into every
    ''' updated MDB and INI.
    ''' </summary>
    Public NewVersion As String
    ''' <summary>
    ''' Version found in the season's LOCALINI subfolder, or in LOCALINI itself when that is empty;
    ''' it picks where conversion starts in the GetVersions table.
    ''' </summary>
    Public OldVersion As String
    ''' <summary>
    ''' True when LOCALINI\GDevice.INI is missing, which Main takes as a workstation never set up
    ''' before.
    ''' </summary>
    Public FirstInstall As Boolean

    ''' <summary>
    ''' Set by -install, -installdef and -admin; it suppresses the confirmation and information
    ''' boxes, while the error boxes still appear.
    ''' </summary>
    Private IsModeBatch As Boolean
    ''' <summary>
    ''' Set by -install and -installdef; it enables the registry setup and folder creation, and on a
    ''' first install the choice and registration of GPath.
    ''' </summary>
    Private IsModeInstall As Boolean

    ''' <summary>
    ''' These paths are opened under Registry.Users, so they sit in the .Default user hive rather
    ''' than in the running user's own hive.
    ''' </summary>
    Private Const RegKeyIxnorelMain As String = ".Default\Software\IXNOREL"
    Private Const RegKeyIxnorelInstallation As String = RegKeyIxnorelMain & "\Installation"
    Private Const RegKeyIxnorelGeneral As String = RegKeyIxnorelMain & "\GENERAL"

    ''' <summary>
    ''' Ordered upgrade table. Main starts after the entry equal to OldVersion and passes every
    ''' later entry to Convert, so entries must stay in ascending order and a new release goes at
    ''' the end. Entries built with Nothing have no conversion routine of their own, but they must
    ''' still be listed so that an installation at that version is found as a starting point.
    ''' </summary>
    Function GetVersions() As GVVersion()
        Dim lstVersions = New List(Of GVVersion)

        lstVersions.Add(New GVVersion("4.2.0", Nothing))
        lstVersions.Add(New GVVersion("4.3.0", AddressOf Convert_04_03_00.Conversion_04_03_00))
        lstVersions.Add(New GVVersion("4.4.0", AddressOf Convert_04_04_00.Conversion_04_04_00))
        lstVersions.Add(New GVVersion("5.0.0", AddressOf Convert_05_00_00.Conversion_05_00_00))
        lstVersions.Add(New GVVersion("5.1.0", AddressOf Convert_05_01_00.Conversion_05_01_00))
        lstVersions.Add(New GVVersion("5.2.0", AddressOf Convert_05_02_00.Conversion_05_02_00))
        lstVersions.Add(New GVVersion("5.3.0", AddressOf Convert_05_03_00.Conversion_05_03_00))
        lstVersions.Add(New GVVersion("5.4.0", AddressOf Convert_05_04_00.Conversion_05_04_00))
        lstVersions.Add(New GVVersion("6.0.0", Nothing))
        lstVersions.Add(New GVVersion("6.1.0", Nothing))
        lstVersions.Add(New GVVersion("6.2.0", Nothing))
        lstVersions.Add(New GVVersion("6.3.0", Nothing))
        lstVersions.Add(New GVVersion("7.0.0", AddressOf Convert_07_00_00.Conversion_07_00_00))
        lstVersions.Add(New GVVersion("7.1.0", Nothing))
        lstVersions.Add(New GVVersion("8.0.0", AddressOf Convert_08_00_00.Conversion_08_00_00))
        lstVersions.Add(New GVVersion("8.5.0", Nothing))
        lstVersions.Add(New GVVersion("9.0.0", Nothing))
        lstVersions.Add(New GVVersion("10.0.0", AddressOf Convert_10_00_00.Conversion_10_00_00))
        lstVersions.Add(New GVVersion("10.1.0", Nothing))
        lstVersions.Add(New GVVersion("11.0.0", AddressOf Convert_11_00_00.Conversion_11_00_00))
        lstVersions.Add(New GVVersion("11.1.0", Nothing))
        lstVersions.Add(New GVVersion("11.2.0", Nothing))
        lstVersions.Add(New GVVersion("11.3.0", Nothing))
        lstVersions.Add(New GVVersion("11.5.0", Nothing))
        lstVersions.Add(New GVVersion("12.0.0", AddressOf Convert_12_00_00.Conversion_12_00_00))
        lstVersions.Add(New GVVersion("12.1.0", Nothing))
        lstVersions.Add(New GVVersion("12.2.0", Nothing))
        lstVersions.Add(New GVVersion("12.3.0", Nothing))
        lstVersions.Add(New GVVersion("13.0.0", Nothing))
        lstVersions.Add(New GVVersion("14.0.0", Nothing))
        lstVersions.Add(New GVVersion("15.0.0", AddressOf Convert_15_00_00.Conversion_15_00_00))
        lstVersions.Add(New GVVersion("16.0.0", Nothing))
        lstVersions.Add(New GVVersion("17.0.0", AddressOf Convert_17_00_00.Conversion_17_00_00))

        Return lstVersions.ToArray
    End Function


    ''' <summary>
    ''' Enregistre le path du dossier ou G7 est installé dans une clé de registre
    ''' </summary>
    ''' <param name="path">Le path de G7</param>
    Private Function SetGPath(ByVal path As String) As Boolean
        ' All three registry values receive the same folder. OpenSubKey returns Nothing when the
        ' GENERAL key is missing, and the resulting exception lands in the Catch, so the caller
        ' gets False and Main stops.
        Try
            With Microsoft.Win32.Registry.Users.OpenSubKey(RegKeyIxnorelGeneral, True)
                .SetValue("GPath", path)
                .SetValue("GCurrentPath", path)
                .SetValue("GSharedPath", path)
                .Close()
            End With

        Catch ex As Exception
            WriteLog("Error SetGPath: " & ex.ToString)
            MsgBox("Cannot Write GPath in registry" & vbCrLf & ex.Message)
            Return False
        End Try

        ' On the install path Main has already shared G7Path before this call, so permissions and
        ' a share are set again only when the chosen folder differs from it.
        If Not path.Equals(G7Path, StringComparison.OrdinalIgnoreCase) Then
            SetFolderFullControlAndShare(path)
        End If

        Return True
    End Function

    Private Sub SetFolderFullControlAndShare(ByVal path As String)
        ' Folders on network drives are left untouched; only local folders get permissions and a
        ' share.
        If GBasicCS.Tool.GetDriveType(path) = IO.DriveType.Network Then Return

        Try
            GBasicCS.SecurityHelper.SetFolderFullControlForEveryone(path)
            ' The share is named after the last folder of the path, e.g. D:\Data\Shared becomes a
            ' share called Shared.
            GBasicCS.ManagementHelper.CreateShareEveryoneFullControl(path, New IO.DirectoryInfo(path).Name)
        Catch ex As Exception
            ' A failure here only warns; setup carries on without the permissions or the share.
            Dim msg = String.Format("Warning: cannot set authorization/share on folder <{0}>. Setup will continue anyway.", path)
            WriteLog(msg & vbCrLf & ex.ToString)
            MsgBox(msg & vbCrLf & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Initialise la cle de registre contenant la version de G7.
    ''' </summary>    
    Private Sub InitRegistryInstall()
        ' KM is written only when it is absent, so a value already in the registry is kept across
        ' reinstalls; errors are logged but not shown.
        Try
            With Microsoft.Win32.Registry.Users.OpenSubKey(RegKeyIxnorelInstallation, True)
                If .GetValue("KM") Is Nothing Then
                    .SetValue("KM", "6K6I6G6R6M6K6J6X6K6S")
                End If
            End With

        Catch ex As Exception
            WriteLog("Error InitRegistryInstall: " & ex.ToString)
        End Try
    End Sub

    Private Sub SetRegistryFullControl()
        ' Both keys are opened before the Try so that the Finally can close whichever of them was
        ' opened; a key that does not exist yields Nothing and is skipped when closing.
        Dim ixnorelKey = Microsoft.Win32.Registry.Users.OpenSubKey(RegKeyIxnorelMain, True)
        Dim odbcKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\ODBC", True)

        Try
            ' If the first grant throws, the second key is not attempted, and the user sees only a
            ' warning.
            GBasicCS.SecurityHelper.SetRegistryFullControl(ixnorelKey)
            GBasicCS.SecurityHelper.SetRegistryFullControl(odbcKey)
        Catch ex As Exception
            WriteLog("Error SetRegistryFullControl: " & ex.ToString)
            MsgBox("Warning: cannot set registry full control to IXNOREL & ODBC. Setup will continue anyway." & vbCrLf & ex.Message)
        Finally
            If ixnorelKey IsNot Nothing Then ixnorelKey.Close()
            If odbcKey IsNot Nothing Then odbcKey.Close()
        End Try
    End Sub


    Private Function InitG7Path() As Boolean
        ' Runs before InitLog because the log file lives under GLocalPath, so a failure here can
        ' only be reported with a message box.
        G7Path = GBasicCS.GG7.GetG7Path()

        If String.IsNullOrEmpty(G7Path) Then
            MsgBox("G7 n'a pas été installé sur ce poste (info base de registre manquantes)", MsgBoxStyle.Critical, "Procédure de conversion")
            Return False
        End If

        GLocalPath = GBasicCS.GG7.GetGLocalPath

        If String.IsNullOrEmpty(GLocalPath) Then
            MsgBox("La variable GLocalPath n'a pas été trouvée !!", MsgBoxStyle.Critical, "Procédure de conversion")
            Return False
        End If

        Return True
    End Function

    Private Function InitGPath() As Boolean
        ' Used whenever Main is not doing a first install in install mode; both values must be
        ' non-empty or Main stops before any data is touched.
        GPath = GBasicCS.GG7.GetGPath()
        If String.IsNullOrEmpty(GPath) Then
            MsgBox("La variable GPATH n'a pas été trouvée !!", MsgBoxStyle.Critical, "Procédure de conversion")
            Return False
        End If

        GCurrentPath = GBasicCS.GG7.GetGCurrentPath()
        If String.IsNullOrEmpty(GCurrentPath) Then
            MsgBox("La variable GCurrentPath n'a pas été trouvée !!", MsgBoxStyle.Critical, "Procédure de conversion")
            Return False
        End If

        Return True
    End Function


    <STAThread()>
    Sub Main()
        ' Init 1) G7Path - GlocalPath - InitLog
        ' 1) Indication if Batch mode -> Global IsModeBatch
        GBasicCS.HandleException.ActivateExceptionHandler()

        Dim IsModeDefInstall As Boolean = False
        ' Command() returns the whole argument string, so a switch is recognised only when it is
        ' the sole argument and matches exactly; anything else runs interactively.
        If Command() = "-install" Then
            IsModeBatch = True
            IsModeInstall = True
        ElseIf Command() = "-installdef" Then
            IsModeBatch = True
            IsModeInstall = True
            ' -installdef is install mode that also takes the installation folder itself as GPath,
            ' with no prompt.
            IsModeDefInstall = True
        ElseIf Command() = "-admin" Then
            ' -admin only silences the prompts; it does no install-mode setup.
            IsModeBatch = True
        End If

        ' Init G7Path and GLocalPath -> Initlog
        If Not InitG7Path() Then Exit Sub

        ' Passing True deletes the previous G7Version.log, so each run starts a fresh log.
        InitLog(True)

        ' The absence of GDevice.INI in LOCALINI is taken to mean that local data was never
        ' created on this workstation.
        FirstInstall = Not IO.File.Exists(GLocalPath & "\LOCALINI\GDevice.INI")
        If FirstInstall Then
            WriteLog("Première installation")
        End If
        'PATCH GN
        If IsModeInstall And FirstInstall Then
            ' The installation folder is shared first; SetGPath then skips sharing when GPath
            ' turns out to be that same folder.
            SetFolderFullControlAndShare(G7Path)

            If IsModeDefInstall Then
                GPath = G7Path
            Else
                'Récupère le GPath Stocké dans la clé Registry (fait G7 au lancement)
                GPath = frmNewInstall.GetGPath()
            End If

            ' On a new install GCurrentPath starts equal to GPath, matching the three identical
            ' registry values that SetGPath writes.
            GCurrentPath = GPath
            If Not SetGPath(GPath) Then Exit Sub
        Else
            ' Outside install mode, or when local data already exists, both shared paths come from
            ' stored settings instead of being chosen here.
            If Not InitGPath() Then Exit Sub
        End If

        WriteLog("G7Path:" & G7Path)
        WriteLog("GPath :" & GPath)

        Dim GBGlobal As New GBasic.GBGlobal
        GB = GBGlobal.GB

        ' Initialised only after the paths are settled; a failed Init ends the run before any file
        ' is changed.
        If Not GB.Init(True, "", "") Then Exit Sub

        If IsModeInstall Then
            InitRegistryInstall()
            SetRegistryFullControl()

            ' CreateDirectory does nothing for folders that already exist, so rerunning install
            ' mode leaves existing folders and their content as they are.
            System.IO.Directory.CreateDirectory(GLocalPath & "\Transmission")
            System.IO.Directory.CreateDirectory(GLocalPath & "\Transmission\Planning")
            System.IO.Directory.CreateDirectory(GPath & "\Transmission")
            System.IO.Directory.CreateDirectory(GPath & "\Transmission\UserModel")
            System.IO.Directory.CreateDirectory(GPath & "\Supervision")
        End If

        ' A first install copies the templates and ends here, with no version comparison,
        ' conversion or stamping.
        If FirstInstall Then
            WriteLog("Création Admin, LocalDB, LocalIni")

            If Not IsModeBatch Then
                MsgBox("Il s'agit d'une première installation", MsgBoxStyle.Information, "Procédure de mise à jour des données locales")
            End If
            'Fonction d'install 1er cas de GN non historiqué
            Cursor.Current = Cursors.WaitCursor
            ' Appends the current year to the progress window's title.
            frmProgress.Text = frmProgress.Text & DatePart(DateInterval.Year, Now)
            frmProgress.Show()
            Application.DoEvents()


            ' The admin INI templates are copied only when the local Admin folder is new, so
            ' existing admin settings are not overwritten.
            If Not IO.Directory.Exists((GLocalPath & "\Admin")) Then
                FileSystem.MkDir((GLocalPath & "\Admin"))
                CopyModelAdminLocal("GAdmin.ini")
                CopyModelAdminLocal("GUIAdmin.ini")
            End If

            ' This also resets the default season dates when it creates GAdmin.mdb.
            CopyModelAdminToCurrentPath()

            Dim MySource As String = G7Path & "\MODELLOCALDB"
            ' CopyAll recreates the whole template tree, subfolders included, under the local
            ' folder.
            CopyAll(MySource, GLocalPath & "\LOCALDB")

            MySource = G7Path & "\MODELLOCALINI"
            CopyAll(MySource, GLocalPath & "\LOCALINI")

            frmProgress.Close()
            Cursor.Current = Cursors.Default

            WriteLog("Fin G7Version")
            Exit Sub
        End If

        MySeasonCode = ReadSeasonCode(GPath & "\INI\GSeason.ini")
        NewVersion = ReadVersion(G7Path & "\MODELLOCALINI")

        If MySeasonCode <> "" Then
            ' Season data lives in a subfolder named after the season code, so its GDevice.INI is
            ' preferred as the source of the old version.
            OldVersion = ReadVersion(GLocalPath & "\LOCALINI\" & MySeasonCode)
        End If

        'V7P Pour gérer le cas d'un GPM initialisé en 6.5 mais avec une GUISALE.INI à la racine
        If OldVersion = "" Then OldVersion = ReadVersion(GLocalPath & "\LOCALINI")
        'fin 7P

        WriteLog("Season <" & MySeasonCode & "> : " & OldVersion & " -> " & NewVersion & vbCrLf)

        ' CompareVersion returns 255 for a missing or malformed version. Because 255 > 0, an
        ' unreadable OldVersion such as 5.4 falls into the cannot-convert branch rather than the
        ' upgrade branch.
        If CompareVersion(OldVersion, NewVersion) = 0 Then
            ' When the versions match in batch mode, no box is shown and Main simply runs to its
            ' end, just as it does after the box interactively.
            If Not IsModeBatch Then
                MsgBox("La version courante est déjà la version " & NewVersion, MsgBoxStyle.Information, "Procédure de mise à jour des données locales")
                Exit Sub
            End If
        Else
            If CompareVersion(OldVersion, NewVersion) > 0 Then
                MsgBox("Erreur : il est impossible de convertir de la version " & OldVersion & " dans la version " & NewVersion, MsgBoxStyle.Critical, "Procédure de mise à jour des données locales")
                Exit Sub

            Else
                If Not IsModeBatch Then
                    Dim response As MsgBoxResult = MsgBox("Confirmez-vous la mise à jour de la version " & OldVersion & " en version " & NewVersion, MsgBoxStyle.Question + MsgBoxStyle.YesNo, "Procédure de mise à jour des données locales")
                    If response = MsgBoxResult.No Then
                        Exit Sub
                    End If
                End If

                frmProgress.Show()
                frmProgress.lblProgress.Text = "Conversion des bases de données locales" & vbCrLf & "de la version " & OldVersion & " en version " & NewVersion
                Application.DoEvents()

                Dim bConverted As Boolean = False
                ' Example: with OldVersion 11.3.0, bConverted turns on at that entry, and Convert
                ' then runs for 11.5.0, 12.0.0 and every entry after it up to the end of the
                ' table. The loop does not stop at NewVersion, and the entry equal to OldVersion
                ' is itself not converted.
                For Each sCurrentVersion In GetVersions()
                    If sCurrentVersion.Value = OldVersion Then
                        bConverted = True
                    ElseIf bConverted Then
                        WriteLog("==============================")
                        WriteLog("CONVERSION " & sCurrentVersion.Value)
                        WriteLog("==============================")
                        WriteLog("")

                        frmProgress.lblConvert.Text = " Conversion des données locales en " & sCurrentVersion.Value
                        Application.DoEvents()
                        sCurrentVersion.Convert()
                    End If
                Next

                ' An OldVersion missing from the table gives no starting point, so nothing was
                ' converted and no version gets stamped.
                If Not bConverted Then
                    frmProgress.Close()
                    MsgBox("Erreur : il est impossible de convertir la version " & OldVersion, MsgBoxStyle.Critical, "Procédure de mise à jour")
                    Exit Sub
                End If

                frmProgress.Show()
                frmProgress.Activate()
                ' Stamping happens only after every conversion step has run. GAdmin.mdb is looked
                ' for under GCurrentPath\Admin, while the admin INI files are under
                ' GLocalPath\Admin, matching where the first-install copies put them.
                UpdateVersionMDB((GLocalPath & "\LOCALDB"), False)
                If MySeasonCode <> "" Then
                    ' Only the season folder is stamped recursively; the LOCALDB root and Admin
                    ' are stamped at their top level only.
                    UpdateVersionMDB((GLocalPath & "\LOCALDB\" & MySeasonCode), True)
                End If
                UpdateVersionMDB((GCurrentPath & "\Admin"), False)

                UpdateVersionINI((GLocalPath & "\LOCALINI"), False)
                If MySeasonCode <> "" Then
                    UpdateVersionINI((GLocalPath & "\LOCALINI\" & MySeasonCode), True)
                End If
                UpdateVersionINI((GLocalPath & "\Admin"), False)

                WriteLog("================")
                WriteLog("Fin du G7Version")
                WriteLog("================")

                frmProgress.Close()
                Cursor.Current = Cursors.Default
                If Not IsModeBatch Then
                    MsgBox("Mise à jour locale de la version " & OldVersion & " en version " & NewVersion & " terminée avec succès", MsgBoxStyle.Information, "Procédure de mise à jour locale")
                End If
            End If
        End If

    End Sub


    ''' <summary>
    ''' Met à jour la date de fin et de début de la saison par défaut
    ''' </summary>    
    ''' <remarks>Cette procédure est appelée lors d'une première installation (voir <seealso cref="CopyModelAdminToCurrentPath"/>). Elle permet modifier les dates de début et de fin de la saison par défaut afin encourager les utilisateurs à changer ces dates pour une saison personalisée</remarks>
    Private Sub UpdateSeasonDate()
        Dim GVMDBDAO As New GVMDBDAO

        ' Opens the GAdmin.mdb that CopyModelAdminToCurrentPath has just copied; if it cannot be
        ' opened, the dates stay as they are and the object is still disposed.
        If Not GVMDBDAO.Init(IO.Path.Combine(GCurrentPath, "Admin\GAdmin.mdb")) Then
            GVMDBDAO.Dispose()
            Exit Sub
        End If

        ' Run on a day D, StartDate becomes D and EndDate becomes D plus one year.
        Dim GBStartDate As New GBasic.GBDate(DateTime.Today)
        Dim GBEndDate As New GBasic.GBDate(DateTime.Today.AddYears(1))

        ' The UPDATE has no WHERE clause, so every row of Season receives the same dates.
        Dim QueryStr As String = "UPDATE Season SET StartDate=" & GBStartDate.DateVBtoSQL(GBasic.GDeclaration.EDBDriverType.EDDriverADOAccess)
        QueryStr = QueryStr & ", EndDate=" & GBEndDate.DateTimeVBtoSQL(GBasic.GDeclaration.EDBDriverType.EDDriverADOAccess)

        GVMDBDAO.ExecuteQuery(QueryStr)
        GVMDBDAO.Dispose()

    End Sub

    '''<param name="version">Version à décoder au format Major.Minor.Revision</param>
    Private Sub DecodeVersion(ByRef version As String, ByRef Major As Short, ByRef Minor As Short, ByRef Revision As Short)
        Dim iCurrent As Integer
        Dim iBegin As Integer

        ' Example with 4.12.0: the first dot is at 2, so Major = Left(v,1) = 4; iBegin = 3, the
        ' next dot is at 5, so Minor = Mid(v,3,2) = 12; Revision = Right(v,6-5) = 0. The input
        ' must hold exactly two dots.
        iCurrent = InStr(1, version, ".")
        Major = Left(version, iCurrent - 1)
        iBegin = iCurrent + 1
        iCurrent = InStr(iBegin, version, ".")
        Minor = Mid(version, iBegin, iCurrent - iBegin)
        Revision = Right(version, Len(version) - iCurrent)
    End Sub


    '/// <summary>
    '/// Copy a file from the model directory to the current directory
    '/// </summary>
    '/// <param name="SubDirectory">The G7 sub-directory</param>
    '/// <param name="File">The name of the file to copie</param>
    ''' <param name="SubDirectory">Le sub-directory G7</param>
    ''' <param name="File">Le nom du fichier à copier</param>
    ''' <remarks>Copy a file from the model directory to the current directory</remarks>
    Sub CopyModel(ByRef SubDirectory As String, ByRef File As String)

        On Error Resume Next
        Dim dest, source As String

        ' Example: SubDirectory INI and File GSeason.ini copy G7Path\MODELINI\GSeason.ini to
        ' GPath\INI\GSeason.ini; any error, such as a missing source or destination folder, is
        ' silently dropped.
        source = G7Path & "\MODEL" & SubDirectory & "\" & File
        dest = GPath & "\" & SubDirectory & "\" & File

        FileCopy(source, dest)
        On Error GoTo 0

    End Sub

    ''' <summary>
    ''' Copy a file from the model directory to the local directory
    ''' </summary>
    ''' <param name="SubDirectory">The G7 sub-directory</param>
    ''' <param name="File">The name of the file to copy</param>
    Sub CopyModelLocal(ByRef SubDirectory As String, ByRef File As String)

        On Error Resume Next
        Dim dest, source As String

        ' Same mapping as CopyModel but into GLocalPath, and a failure is logged instead of
        ' silently dropped.
        source = G7Path & "\MODEL" & SubDirectory & "\" & File
        dest = GLocalPath & "\" & SubDirectory & "\" & File

        FileCopy(source, dest)
        If Err.Number <> 0 Then WriteLog("CopyModelLocal Error: " & Err.Description)
        On Error GoTo 0

    End Sub


    Public Sub CopyModelAdminLocal(ByVal File As String)

        ' Copies from G7Path\MODELADMIN; Main creates GLocalPath\Admin before calling this, and
        ' copy errors are only logged.
        Dim source As String = G7Path & "\MODELADMIN\" & File
        Dim dest As String = GLocalPath & "\Admin\" & File

        Try
            FileCopy(source, dest)
        Catch ex As Exception
            WriteLog("CopyModelAdminLocal Error: " & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Copy un GAdmin.mdb à la racine du compte courant ($GCurrentPath)
    ''' </summary>    
    Public Sub CopyModelAdminToCurrentPath()
        Dim adminPath = IO.Path.Combine(GCurrentPath, "Admin")
        Dim targetPath = IO.Path.Combine(adminPath, "GAdmin.mdb")

        ' An existing GAdmin.mdb is kept untouched and UpdateSeasonDate is skipped too, so season
        ' dates are reset only on a freshly copied database.
        If IO.File.Exists(targetPath) Then Return

        Dim sourcePath = IO.Path.Combine(G7Path, "MODELADMIN", "GAdmin.mdb")
        Try
            IO.Directory.CreateDirectory(adminPath)
            ' With overwrite False, a file that appears between the check and the copy raises an
            ' error instead of being replaced, and the Catch then returns before the season
            ' update.
            IO.File.Copy(sourcePath, targetPath, False)

        Catch ex As Exception
            WriteLog("CopyModelAdminCurrent Error: " & ex.ToString)
            Return
        End Try

        'Sur une première installation, on met à jour ici la saison par défaut.
        UpdateSeasonDate()
    End Sub


    Private Function ReadSeasonCode(ByVal path As String) As String
        Dim SeasonCode As String = String.Empty
        Dim GBConfig As New GBasic.GConfig

        GBConfig.Init(path)
        ' A missing file or key yields the empty default, which Main treats as meaning there is no
        ' season.
        GBConfig.ReadString("Season", "Code", "", SeasonCode, False)

        Return SeasonCode
    End Function


    Private Function ReadVersion(ByVal path As String) As String

        ' The argument is a folder; the version is read from the Version key of the GDevice.INI
        ' inside it.
        path = IO.Path.Combine(path, "GDevice.INI")
        ' A missing file gives an empty version; Main then falls back to LOCALINI or, through
        ' CompareVersion returning 255, stops.
        If Not IO.File.Exists(path) Then
            Return ""
        End If

        Dim GBConfig As New GBasic.GConfig
        GBConfig.Init(path)

        Dim VersionRead As String = Nothing

        GBConfig.ReadString("Ixnorel", "Version", "", VersionRead, False)

        Return VersionRead
    End Function


    '/// <summary>
    '/// Copy a directory to another directory
    '/// </summary>
    '/// <param name="Source">The path of the source directory</param>
    '/// <param name="Destin">the path of the destination directory</param>
    Sub CopyAll(ByRef Source As String, ByRef Destin As String)

        Dim sSourceSubDir, sDestinSubDir, sFile As String
        Dim GBDirectory As New GBasic.GDirectory
        Dim sDirectory As String = ""

        ' MkDir fails when Destin already exists; the error is ignored, so copying merges into
        ' existing folders.
        On Error Resume Next
        MkDir(Destin)
        On Error GoTo 0

        ' All files are copied with Dir before any recursion, because Dir keeps one shared
        ' enumeration that a nested Dir call would restart.
        sFile = Dir(Source & "\*.*", FileAttribute.Normal)
        If sFile <> "" Then
            Do
                FileCopy(Source & "\" & sFile, Destin & "\" & sFile)
                sFile = Dir()
            Loop Until sFile = ""

        End If

        ' Recursive call to CopyAll
        GBDirectory.Root = Source
        If GBDirectory.FindFirstSubDirectory(sDirectory) Then
            Do
                sSourceSubDir = sDirectory
                ' The destination is built by cutting the Source prefix off the subfolder path:
                ' Source C:\App\MODELLOCALDB and subfolder C:\App\MODELLOCALDB\S1 give Destin &
                ' \S1. This relies on FindFirstSubDirectory returning full paths that begin with
                ' Source.
                sDestinSubDir = Destin & Right(sDirectory, Len(sDirectory) - Len(Source))
                CopyAll(sSourceSubDir, sDestinSubDir)
            Loop Until Not GBDirectory.FindNextSubDirectory(sDirectory)
        End If

    End Sub


    '/// <summary>
    '/// Update the version number into all the MDB file in a directory
    '/// </summary>
    '/// <param name="Root">Root of the directory</param>
    '/// <param name="Recursive">true if we update the sub-directory</param>
    Private Sub UpdateVersionMDB(ByRef Root As String, ByRef Recursive As Boolean)

        Dim sDirectory As String = ""
        Dim sMDBFile As String
        Dim sQuery As String
        Dim GBDirectory As New GBasic.GDirectory
        Dim bResults As Boolean
        Dim GBToday As New GBasic.GBDate
        ' The timestamp is taken once per folder, so every MDB in one folder gets the same
        ' VersionDate.
        GBToday.Value = Now
        sMDBFile = Dir(Root & "\*.MDB", FileAttribute.Normal)

        If sMDBFile <> "" Then
            Do
                Dim GVMDBDAO As New GVMDBDAO

                ' Each file gets its own GVMDBDAO, which is disposed whether or not Init
                ' succeeded.
                bResults = GVMDBDAO.Init(Root & "\" & sMDBFile)
                If bResults Then
                    ' Single quotes in NewVersion are doubled so they stay valid inside the SQL
                    ' literal; with no WHERE clause, every row of that version table is stamped.
                    sQuery = "UPDATE IXNOREL set VersionNumber='" & Replace(NewVersion, "'", "''") & "', VersionDate=" & GBToday.DateVBtoSQL(GBasic.GDeclaration.EDBDriverType.EDDriverADOAccess)
                    bResults = GVMDBDAO.ExecuteQuery(sQuery)
                End If

                GVMDBDAO.Dispose()

                sMDBFile = Dir()
            Loop Until sMDBFile = ""
        End If

        ' The Dir file loop has finished before recursion, for the same shared-enumeration reason
        ' as in CopyAll.
        If Recursive Then
            GBDirectory.Root = Root
            If GBDirectory.FindFirstSubDirectory(sDirectory) Then
                Do
                    UpdateVersionMDB(sDirectory, Recursive)
                Loop Until Not GBDirectory.FindNextSubDirectory(sDirectory)
            End If
        End If
    End Sub

    '/// <summary>
    '/// Update the version number into all the INI file in a directory
    '/// </summary>
    '/// <param name="Root">Root of the directory</param>
    '/// <param name="Recursive">true if we update the sub-directory</param>
    Private Sub UpdateVersionINI(ByRef Root As String, ByRef Recursive As Boolean)

        Dim sDirectory As String = ""

        Dim sINIFile As String
        Dim bResults As Boolean
        Dim GBDirectory As New GBasic.GDirectory


        sINIFile = Dir(Root & "\*.INI", FileAttribute.Normal)
        If sINIFile <> "" Then
            Do
                'Pour éviter de réécrire la version dans le HS2LastID.ini
                If UCase(Left(sINIFile, Len("HS2LASTID"))) <> "HS2LASTID" Then
                    Dim GBConfig As New GBasic.GConfig

                    GBConfig.Init(Root & "\" & sINIFile)
                    bResults = GBConfig.WriteString("Ixnorel", "Version", NewVersion)

                End If

                sINIFile = Dir()
            Loop Until sINIFile = ""
        End If

        If Recursive Then
            GBDirectory.Root = Root
            If GBDirectory.FindFirstSubDirectory(sDirectory) Then
                Do
                    UpdateVersionINI(sDirectory, Recursive)
                Loop Until Not GBDirectory.FindNextSubDirectory(sDirectory)
            End If
        End If

    End Sub

    '/// <summary>
    '/// Delete all files into a directory
    '/// </summary>
    '/// <param name="Root">root of the directory</param>
    Sub DeleteAllDirectory(ByVal Root As String)
        Dim sFile As String
        Dim sDirectory As String = ""
        Dim GBDirectory As New GBasic.GDirectory

        ' Delete all file
        sFile = Dir(Root & "\*.*", FileAttribute.Normal)
        If sFile <> "" Then
            Do
                Kill(Root & "\" & sFile)
                sFile = Dir()
            Loop Until sFile = ""
        End If

        ' Recursive Call
        GBDirectory.Root = Root
        If GBDirectory.FindFirstSubDirectory(sDirectory) Then
            Do
                DeleteAllDirectory(sDirectory)
            Loop Until Not GBDirectory.FindNextSubDirectory(sDirectory)
        End If

        ' Delete the root
        On Error Resume Next
        ' RmDir fails on a folder that is not empty; that error is ignored, so the call returns
        ' quietly.
        RmDir(Root)
        On Error GoTo 0
    End Sub

    '/// <summary>
    '/// Delete a file if necessary
    '/// </summary>
    '/// <param name="File">Name of the file</param>
    Sub DeleteFile(ByRef File As String)
        On Error Resume Next
        ' Dir checks existence first; any error from Dir or Kill is ignored, so a locked or
        ' missing file leaves no trace.
        If Dir(File, FileAttribute.Normal) <> "" Then
            Kill(File)
        End If
        On Error GoTo 0
    End Sub

    '/// <summary>
    '/// Find an item in a collection
    '/// </summary>
    '/// <param name="Col">The collection</param>
    '/// <param name="sKey">The key item</param>
    '/// <returns>The item in the collection</returns>
    Function FindColItem(ByRef Col As Collection, ByRef sKey As String) As Object
        ' A missing key makes the Collection indexer raise, the handler jumps to NotFound and
        ' Nothing is returned; a found item returns before the label.
        On Error GoTo NotFound
        Return Col(sKey)
NotFound:
        Return Nothing
    End Function


    '/// <summary>
    '/// Write a string in the log file
    '/// </summary>
    '/// <param name="msg">The string to be written</param>
    Sub WriteLog(ByVal msg As String)

        Try
            ' Every exception is swallowed so that logging never stops the setup; writes made
            ' before InitLog has created GLocalPath\Log may simply be lost.
            System.IO.File.AppendAllText(GLocalPath & "\Log\G7Version.log", msg & vbCrLf)
        Catch ex As Exception
        End Try

    End Sub

    '/// <summary>
    '/// Write a string in the log file with format
    '/// </summary>
    '/// <param name="format">The format string to be written</param>
    Sub WriteLog(ByVal format As String, ByVal ParamArray params() As Object)
        Try
            ' A format that does not match its arguments is logged raw with a marker instead of
            ' raising.
            WriteLog(String.Format(format, params))
        Catch ex As Exception
            WriteLog(format & " - BAD FORMAT STRING!")
        End Try
    End Sub

    '/// <summary>
    '/// Initialization of the log file
    '/// </summary>
    '/// <param name="bReset">true if the file must be reset</param>
    Sub InitLog(ByVal bReset As Boolean)
        ' Errors are ignored so that MkDir on an existing Log folder, or Kill on a missing log
        ' file, does not stop startup.
        On Error Resume Next

        '   Create or Delete the Log File
        MkDir(GLocalPath & "\Log")
        If bReset Then Kill(GLocalPath & "\Log\G7Version.log")

    End Sub

    ''' <summary>
    ''' Update the all GUISALE.INI files
    ''' </summary>    
    Public Sub UpdateAllGuiSaleIni(ByVal MyFunc As MakeUpdateGuiSaleIni)
        ' Applies the same callback to the root GUISALE.INI, the season's GUISALE.INI and every
        ' INI in the season's GUISALE folder tree; BasicUpdateGUISALEINI skips files that do not
        ' exist.
        BasicUpdateGUISALEINI(GLocalPath & "\LOCALINI\GUISALE.INI", MyFunc)

        If MySeasonCode <> "" Then
            BasicUpdateGUISALEINI(GLocalPath & "\LOCALINI\" & MySeasonCode & "\GUISALE.INI", MyFunc)
            UpdateGUISALEINI(GLocalPath & "\LOCALINI\" & MySeasonCode & "\GUISALE", MyFunc)
        End If

    End Sub


    Private Sub UpdateGUISALEINI(ByVal Root As String, ByVal MyFunc As MakeUpdateGuiSaleIni)

        Dim sDirectory As String = ""
        Dim sINIFile As String
        Dim GBDirectory As New GBasic.GDirectory

        ' Unlike UpdateVersionINI, this always recurses and skips no file name.
        sINIFile = Dir(Root & "\*.INI", FileAttribute.Normal)
        If sINIFile <> "" Then
            Do
                BasicUpdateGUISALEINI(Root & "\" & sINIFile, MyFunc)
                sINIFile = Dir()
            Loop Until sINIFile = ""
        End If


        GBDirectory.Root = Root
        If GBDirectory.FindFirstSubDirectory(sDirectory) Then
            Do
                UpdateGUISALEINI(sDirectory, MyFunc)
            Loop Until Not GBDirectory.FindNextSubDirectory(sDirectory)
        End If


    End Sub


    Private Sub BasicUpdateGUISALEINI(ByVal filename As String, ByVal MyFunc As MakeUpdateGuiSaleIni)
        If Not IO.File.Exists(filename) Then Exit Sub

        Dim VConfig As New GBasic.GConfig

        VConfig.Init(filename)
        ' The callback receives a GConfig already bound to the file, so it only has to read or
        ' write keys.
        MyFunc.Invoke(VConfig)

    End Sub


    '/// <summary>
    '/// Compare to Version
    '/// </summary>
    '/// <param name="ActualVersion">The first version</param>
    '/// <param name="ModelVersion">The second version</param>
    '/// <returns>return 0 if the version is equal</returns>
    '/// <returns>return 1 if the First version is greater</returns>
    '/// <returns>return -1 if the Second version is greater</returns>
    Function CompareVersion(ByVal ActualVersion As String, ByVal ModelVersion As String) As Integer
        Dim ActualArray() As String
        Dim ModelArray() As String

        If (ActualVersion = "") OrElse (ActualVersion.IndexOf("."c) = 0) Then
            Return 255
        End If

        If (ModelVersion = "") OrElse (ModelVersion.IndexOf("."c) = 0) Then
            Return 255
        End If

        ActualArray = ActualVersion.Split(CType(".", Char))
        If ActualArray.Length <> 3 Then
            Return 255
        End If

        ModelArray = ModelVersion.Split(CType(".", Char))
        If ModelArray.Length <> 3 Then
            Return 255
        End If

        ' Major
        If CInt(ActualArray(0)) > CInt(ModelArray(0)) Then
            Return 1
        ElseIf CInt(ActualArray(0)) < CInt(ModelArray(0)) Then
            Return -1
        End If

        ' Minor
        If CInt(ActualArray(1)) > CInt(ModelArray(1)) Then
            Return 1
        ElseIf CInt(ActualArray(1)) < CInt(ModelArray(1)) Then
            Return -1
        End If

        ' Revision
        If CInt(ActualArray(2)) > CInt(ModelArray(2)) Then
            Return 1
        ElseIf CInt(ActualArray(2)) < CInt(ModelArray(2)) Then
            Return -1
        End If


        ' Equal
        Return 0
    End Function


    ''' <summary>
    ''' Callback type that UpdateAllGuiSaleIni uses to change one GUISALE INI file through its
    ''' GConfig.
    ''' </summary>
    Public Delegate Sub MakeUpdateGuiSaleIni(ByVal VConfig As GBasic.GConfig)

End Module
