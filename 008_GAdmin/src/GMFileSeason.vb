Imports GSale
Public Class GMFileSeason
    ' constantes de la classe
    Private Enum ELabel
        EmsgSeasonNotDelete = 2
        EmsgSeasonNotDeleteTitle = 3
        EmsgSaveTmpAdmin = 4
        EmsgSaveTmpAdminTitle = 5
        EmsgSeasonNotSaved = 6
        EmsgSeasonNotSavedTitle = 7
    End Enum
    ''' <summary>
    ''' Supprime la saison
    ''' L'appel de cette méthode doit être suivi du non-chargement de la saison
    ''' </summary>
    ''' <returns>False si goulot d'étranglement de la base GAdmin
    ''' Un message est en effet affiché si la base GAdmin est présente dans le répertoire de la ou des saisons à effacer</returns>
    ''' <remarks>
    ''' Fonctionnement :
    ''' - Effacement de la saison pointée
    ''' - Effacement des répertoires sous INI et DB dans LocalDB et LocalINI
    ''' </remarks>
    Public Function Delete(ByRef season As GSeason) As Boolean
        Dim res As Boolean
        Dim confirmation As Short

        LogFile.Log(GBasicCS.TraceLevel.Verbose, String.Format("Delete season data ({0})", season.Code.Value))

        ' testSubDir is False, so a season whose DB or INI folder is already gone can still be
        ' deleted.
        res = IsSeasonAccessible(season, False)
        ' Suppression de la saison
        If res Then
            res = GGlobal.DeleteAllDirectory(season.path.Value & "\" & season.Code.Value)
        End If

        ' Suppression des répertoires DB et INI
        If res Then
            GGlobal.DeleteAllDirectory(GB.GLocalPath & "\LocalINI\" & season.Code.Value)
            GGlobal.DeleteAllDirectory(GB.GLocalPath & "\LocalDB\" & season.Code.Value)
        End If

        ' Si Echec : GAdmin.mdb existe
        If res = False Then
            confirmation = _
             MsgBox(MMessage.FindMessage(1, ELabel.EmsgSeasonNotDelete), _
                    MsgBoxStyle.YesNo + MsgBoxStyle.Question + MsgBoxStyle.DefaultButton2, _
                    MMessage.FindMessage(1, ELabel.EmsgSeasonNotDeleteTitle))
            If confirmation = vbYes Then
                res = True
            End If
        End If

        ' retour 
        Delete = res
    End Function
    ''' <summary>
    ''' Charge la saison
    ''' Le chargement d'une saison se fait par la configuration des INI, DSN (fichier et registre), Shared DB
    ''' </summary>
    ''' <returns>False si échec du changement : chemin non exploitable</returns>
    ''' <remarks>
    ''' Fonctionnement :
    ''' - Changement de la variable GPath
    ''' - Changement du chemin de données [de toutes les sources ACCESS]
    ''' - Changement du chemin des données partagées [dans toutes les bases dont la source SERVER est la BDD partagées]
    ''' </remarks>
    Public Function SetCurrent(ByVal season As GSeason) As Boolean
        ' variables utilisées
        Dim res As Boolean              ' Booléen indiquant le résultat de l'opération
        Dim dataPath As String          ' Chemin d'accès aux données de la saison

        res = True

        ' The season is moved into GCurrentPath only if its data are not already there. The
        ' comparison ignores case because Windows paths do.
        dataPath = season.GetDataPath()

        ' Déplacement de la saison
        If UCase(dataPath) <> UCase(GB.GCurrentPath) Then
            res = MoveSeason(season, GB.GCurrentPath, GDeclaration.MoveSeasonMode.SetCurrent)
            If Not res Then
                Return res
            End If
        End If

        ' GPath and the DSNs are repointed only for the active season. The SQL renaming below runs
        ' for any season.
        If season.isActive() Then
            ' Changement du chemin
            res = ChangeGPath(GB.GCurrentPath)
            If res = False Then
                Return res
            End If

            ' Changement des ODBC
            res = ChangeDSN(season.Code.Value, GB.GCurrentPath)
            If res = False Then
                Return res
            End If

            ' Changement des ODBC des bases partagées
            res = ChangeDSN_SharedDB(GD.GSharedPath)
            If res = False Then
                Return res
            End If
        End If

        ' mise à jour des fichiers de config de facturation SQL Server
        res = RenameSQLAccountInvoicing(season, GDeclaration.MoveSeasonMode.SetCurrent)
        If Not res Then
            Return res
        End If

        Return res
    End Function
    ''' <summary>
    ''' Décharge la saison notifiée
    ''' Le déchargement d'une saison se fait par la configuration des INI, DSN (fichier et registre), Shared DB
    ''' </summary>
    ''' <param name="season">Saison actuellement chargée</param>
    ''' <param name="clearAllCS">True : les répertoires de cash states sont vidés</param>
    ''' <returns>False si erreur lors du déplacement ou du changement de chemin</returns>
    ''' <remarks>
    ''' - Réinitialisation des données partagées
    ''' - Déplacement de la saison
    ''' - Changement de la variable GPath
    ''' - Changement du chemin de données
    ''' - Changement du chemin des données partagées
    ''' </remarks>
    Public Function CloseCurrent(ByVal season As GSeason, clearAllCS As Boolean) As Boolean
        Dim res As Boolean

        ' Shared data are reset while the season is still in the current path, before it is moved
        ' back to its own folder.
        GSL.ConnectDB()
        res = GSL.ResetSharedDB(True)
        GSL.DisconnectDB()
        LogFile.LogStatus(GBasicCS.TraceLevel.Verbose, "Reset shared data", res)

        ClearCashStates(clearAllCS)

        ' déplacement de la saison
        If Not MoveSeason(season, season.path.Value & "\" & season.Code.Value, GDeclaration.MoveSeasonMode.CloseCurrent) Then
            Return False
        End If

        If season.isActive() Then
            ' Changement du chemin
            If Not ChangeGPath(season.path.Value & "\" & season.Code.Value) Then
                Return False
            End If

            ' Changement des ODBC
            If Not ChangeDSN(season.Code.Value, season.path.Value & "\" & season.Code.Value) Then
                Return False
            End If

            ' Changement des ODBC des bases partagées vers la base partagée originale
            If Not ChangeDSN_SharedDB(season.path.Value & "\" & season.Code.Value) Then
                Return False
            End If
        End If

        ' mise à jour des fichiers de config de facturation SQL Server
        If Not RenameSQLAccountInvoicing(season, GDeclaration.MoveSeasonMode.CloseCurrent) Then
            Return False
        End If

        Return True
    End Function
    ''' <summary>
    ''' Créer la saison
    ''' </summary>
    ''' <returns>False si échec lors de la création du directory
    ''' </returns>
    ''' <remarks>Fonctionnement
    ''' - Création du répertoire défini par le lecteur et le nom du répertoire
    ''' - Copie des répertoires [lecteur GBasic\]ModelINI et ModelDB dans [lecteur Saison\]Code Season
    ''' </remarks>
    Public Function Create(ByRef season As GSeason) As Boolean
        Dim res As Boolean
        Dim language As String

        LogFile.Log(GBasicCS.TraceLevel.Verbose, "Create season data")
        ' créer les répertoires selon le modèle
        res = GB.MakeDirectory(season.path.Value & "\" & season.Code.Value)
        If res Then
            ' The new season is filled from the model folders under G7Path. Only .mdb files are
            ' taken from ModelDB.
            GGlobal.CopyAllDirectory(GB.G7Path & "\ModelINI", season.path.Value & "\" & season.Code.Value & "\INI")
            GGlobal.CopyFilesInDirectory(GB.G7Path & "\ModelDB", season.path.Value & "\" & season.Code.Value & "\DB", "*.mdb")

            language = GB.Language
            ' Language of INI file
            LogFile.Log(GBasicCS.TraceLevel.Verbose, String.Format("Update Language ({0})", language))
            ' GB.Config is re-pointed to the new season's GBasic.ini. It stays on that file after
            ' this call.
            GB.Config.Init(GB.ConcatDirectoryFile(season.path.Value & "\" & season.Code.Value, "ini\GBasic.ini"))
            GB.Config.WriteString("Database", "Language", language)

            ' Admin-specific INI files and the GAdmin database are removed from the copy, so the
            ' new season does not carry them.
            GGlobal.DeleteFile(season.path.Value & "\" & season.Code.Value & "\INI\GAdmin.ini")
            GGlobal.DeleteFile(season.path.Value & "\" & season.Code.Value & "\INI\GUIAdmin.ini")
            GGlobal.DeleteFile(season.path.Value & "\" & season.Code.Value & "\DB\GAdmin.mdb")

            UpdateGSeasonINI(season)
        End If

        ' The result reflects only the directory creation. The copies and INI updates are not
        ' checked.
        Create = res
    End Function

    ''' <summary>
    ''' Vide les répertoires de cash states (éventuellement)
    ''' </summary>
    ''' <param name="clearAll">True : le contenu des répertoires est supprimé</param>
    ''' <returns>False si erreur lors du parcours des répertoires</returns>
    Private Function ClearCashStates(ByRef clearAll As Boolean) As Boolean
        Dim res As Boolean
        Dim dir As New GBasic.GDirectory
        Dim null As String = ""
        Dim folder As String = ""

        On Error GoTo hell

        If clearAll Then LogFile.Log(GBasicCS.TraceLevel.Verbose, "Clear shift files")

        dir.Root = GB.GCurrentPath & "\DB"
        res = dir.FindFirstSubDirectory(folder)

        Do While res
            If clearAll Then GGlobal.DeleteDirInDirectory(folder)

            res = dir.FindNextSubDirectory(folder)
        Loop
        Return True
hell:
        res = False
        With GADMI.Error
            .Class = "GMFileSeason"
            .Method = "ClearCashStates"
            .Info = null
        End With
        Return res
    End Function

    ''' <summary>
    ''' Méthode de déplacement de la saison
    ''' </summary>
    ''' <param name="season">Saison à déplacer</param>
    ''' <param name="dest">Emplacement des données transférées</param>
    ''' <param name="mode">Mode de déplacement (suppression de la racine, copie de Admin)</param>
    ''' <returns>False si échec de la copie </returns>
    ''' <remarks>
    ''' Fonctionnement :
    ''' - Copie du répertoire actuel [actuel\]DB dans [cible\]DB
    ''' - Copie du répertoire actuel [actuel\]INI dans [cible\]INI
    ''' - Effacement des répertoires [actuel\]INI et [actuel\]DB (et [actuel\]Admin selon le mode)
    '''   Effacement des répertoires [actuel\]Secteurs, [actuel\]History, [actuel\]Transmission\UserModel
    ''' </remarks>
    Public Function MoveSeason(ByRef season As GSeason, ByRef dest As String, _
                               ByVal mode As GDeclaration.MoveSeasonMode) As Boolean
        Dim res As Boolean = True
        Dim protectedFiles As List(Of String)
        Dim delRoot As Boolean
        Dim copyAdmin As Boolean
        Dim currentPath As String = season.GetDataPath
        Dim tmpDir As String = ""

        delRoot = False
        copyAdmin = False

        ' choisir le comportement selon le mode
        Select Case mode
            Case GDeclaration.MoveSeasonMode.ChangeTarget
                delRoot = True
                copyAdmin = True
            Case GDeclaration.MoveSeasonMode.CloseCurrent
                delRoot = True
        End Select

        ' vérification des accès
        If res Then
            res = IsSeasonAccessible(season, True)
        End If
        If res Then
            res = IsDriveAccessible(dest, True, True)
        End If
        If res Then
            'testing destination path creation
            res = GB.MakeDirectory(dest)
        End If
        If Not res Then
            Return False
        End If

        ' Save protected
        protectedFiles = CopyAllProtected(currentPath, dest, tmpDir)

        ' Copy and clear of the DB subdirectory as long as all modifications for transferring the DB are not made
        LogFile.Log(GBasicCS.TraceLevel.Verbose, String.Format("Clean destination path [{0}]", dest))
        ' Clears dest before copying so that no files from an older season stay mixed with the
        ' incoming ones.
        DeleteData(dest)

        ' Manage copy of actual season data to the new season
        LogFile.Log(GBasicCS.TraceLevel.Verbose, String.Format("Copy season data to [{0}]", dest))
        If res Then
            res = GGlobal.CopyAllDirectory(currentPath, dest, "INI")
        End If
        If res Then
            res = GGlobal.CopyAllDirectory(currentPath, dest, "DB")
        End If
        If res Then
            res = GGlobal.CopyAllDirectory(currentPath, dest, "Secteurs")
        End If
        If res Then
            res = GGlobal.CopyAllDirectory(currentPath, dest, "History")
        End If
        If res Then
            res = GGlobal.CopyAllDirectory(currentPath, dest, "Transmission" & "\" & "UserModel")
        End If
        ' Copy Admin directory for shared path
        If copyAdmin Then
            If res Then
                res = GGlobal.CopyAllDirectory(currentPath, dest, "Admin")
            End If
        End If
        ' Manage deletion of actual season data if successfully copied
        ' and of all the subdirectories if asked
        If res Then
            LogFile.Log(GBasicCS.TraceLevel.Verbose, String.Format("Delete root content in [{0}]", currentPath))
            GGlobal.DeleteAllDirectory(currentPath + "\DB")
            GGlobal.DeleteAllDirectory(currentPath & "\" & "INI")
            GGlobal.DeleteAllDirectory(currentPath & "\" & "Secteurs")
            GGlobal.DeleteAllDirectory(currentPath & "\" & "History")
            GGlobal.DeleteAllDirectory(currentPath & "\" & "Transmission" & "\" & "UserModel")
            ' Worktrans, Supervision, SupervisionAutomat and TraceCompilation are deleted from the
            ' source but never copied, so their content does not follow the season.
            GGlobal.DeleteAllDirectory(currentPath & "\" & "Worktrans")
            GGlobal.DeleteAllDirectory(currentPath & "\" & "Supervision")
            GGlobal.DeleteAllDirectory(currentPath & "\" & "SupervisionAutomat")
            GGlobal.DeleteAllDirectory(currentPath & "\" & "TraceCompilation")
            If copyAdmin Then
                GGlobal.DeleteAllDirectory(currentPath & "\" & "Admin")
            End If
            If delRoot Then
                ' The root is removed only when nothing else is left in it, so unrelated files
                ' kept beside the season data survive.
                If System.IO.Directory.GetFiles(currentPath).Length = 0 And _
                   System.IO.Directory.GetDirectories(currentPath).Length = 0 Then
                    LogFile.Log(GBasicCS.TraceLevel.Verbose, String.Format("Delete (empty) root directory [{0}]", currentPath))
                    GGlobal.DeleteAllDirectory(currentPath)
                End If
            End If
        Else
            LogFile.Log(GBasicCS.TraceLevel.Verbose, String.Format("Undo copy to destination path [{0}]", dest))
            DeleteData(dest)
        End If

        ' Restore protected
        RestoreAllProtected(tmpDir, protectedFiles)

        ' retour
        MoveSeason = res
    End Function

    ''' <summary>
    ''' Each Delete is independent. On Error Resume Next lets the remaining folders be removed when
    ''' one is missing or locked.
    ''' </summary>
    Private Sub DeleteData(ByVal dest As String)
        'execute a delete command, going on in case of error
        On Error Resume Next
        IO.Directory.Delete(dest & "\INI", True)
        IO.Directory.Delete(dest & "\DB", True)
        IO.Directory.Delete(dest & "\Secteurs", True)
        IO.Directory.Delete(dest & "\History", True)
        IO.Directory.Delete(dest & "\Transmission\UserModel", True)
        IO.Directory.Delete(dest & "\Worktrans", True)
    End Sub

    Function Activate(ByRef season As GSeason) As Boolean
        ' Variables locales
        Dim res As Boolean      ' Res contient un indicateur de rtour de fonction
        Dim res1 As Integer
        Dim rootPath As String ' Rtour du réparatoire Racine
        Dim dataPath As String
        res = True


        ' ************************************************************************
        ' Verif de l'ame par la lecture des Paremtres du modele
        ' Contrle du chemin Racine
        ' ************************************************************************
        dataPath = ""
        ' The root path in GB.GPath is checked before GPath is switched to the season data path.
        rootPath = GB.GPath
        res = IsDataPathAccessible(rootPath)
        dataPath = season.GetDataPath()

        ' verification des accs aux rpertoires donnes
        If res Then
            res = ChangeGPath(dataPath)
        End If

        ' configuration des DSN pour les bases de la saison active
        If res Then
            res = ChangeDSN(season.Code.Value, dataPath)
        End If

        ' Changement des ODBC des bases partagées vers celle de la saison
        If res Then
            ' A current season uses the shared databases. Any other season uses the copies in its
            ' own data folder.
            If season.Status.Value = GSeason.TStatus.Current Then
                ' on passe sur la saison courante : on pointe sur la base de la saison courante
                res = ChangeDSN_SharedDB(GD.GSharedPath)
            Else
                ' on passe sur saison autres que courante : on pointe sur les bases de la saison
                res = ChangeDSN_SharedDB(dataPath)
            End If
        End If

        ' verification de la prsence des fichiers G7Version.mdb et GVersion.mdb
        If res Then
            ' Shell returns the process id. Waiting on it makes each version tool finish before
            ' the next step runs.
            res1 = Shell(IO.Path.Combine(GGBasic.GetExePath, "G7Version.exe") & " -admin", AppWinStyle.NormalFocus)
            GB.FSystem.WaitForEndOfProcess(res1)
        End If
        If res Then
            res1 = Shell(IO.Path.Combine(GGBasic.GetExePath, "GVersion.exe") & " -admin", AppWinStyle.NormalFocus)
            GB.FSystem.WaitForEndOfProcess(res1)
        End If

        ' This cash desk type always rewrites the label only. UpdateCode False leaves the stored
        ' season code unchanged.
        If res And GADMI.CashDesk.TypeCodeIs(1) Then
            ' Pour la caisse école la saison active est mise à jour systématiquement
            UpdateGSeasonINI(season, False)
        End If

        ' vérification de la bonne gestion des numéros de tickets
        If res Then
            res = CleanLastTicketNumberInRegistry()
        End If

        ' Retour
        Activate = res
    End Function
    ''' <summary>
    ''' Créer une saison à partir d'une autre
    ''' </summary>
    ''' <param name="SNew">Nouvelle saison</param>
    ''' <param name="SModel">Saison modèle</param>
    ''' <returns>False si échec de la création de la DB ou des répertoires INI du répertoire cible
    ''' </returns>
    Function CreateFrom(ByRef SNew As GSeason, ByRef SModel As GSeason) As Boolean
        ' variables utilisées
        Dim res As Boolean              ' Booléen indiquant le résultat de l'opération
        Dim locDB As String             ' Répertoire racine des données
        Dim destDB As String             ' Répertoire racine des DB de la nouvelle saison
        Dim inv_src As String, inv_dest As String
        Dim invServer As String = ""

        LogFile.Log(GBasicCS.TraceLevel.Verbose, String.Format("Create season data from {0}", SModel.Code.Value))

        ' verification des accês aux répertoires donnés
        If Not IsSeasonAccessible(SModel, True) Then
            Return False
        End If
        ' déposer les fichiers des DB et INI dans la saison nouvellement créée
        destDB = SNew.path.Value & "\" & SNew.Code.Value

        ' déterminer s'il faut chercher l'image dans DB ou dans INI
        locDB = CType(IIf(SModel.isActive, GB.GPath, SModel.GetDataPath), String)

        ' créer la saison nouvelle vierge -> les répertoires de destination
        res = GB.MakeDirectory(destDB)
        If res Then
            GGlobal.CopyAllDirectory(locDB, destDB, "INI")
            UpdateGSeasonINI(SNew)
            ' les paramètres INI ont été transférés

            ' transfert DB
            GGlobal.CopyFilesInDirectory(locDB + "\DB", destDB + "\DB", "*.mdb")
            GGlobal.CopyAllDirectory(locDB, destDB, "Transmission" & "\" & "UserModel")
            ' les bases GSale de la DB ont été transférées
            ' le GMemory des admins a été transféré

            ' toutes les copies de la saison ont été réalisées avec succès
            ' si les bases de données de config n'ont pas été correctement réinitialisées,
            ' elles seront construites à la demande (et seulement si utile) par GSale.
            res = GGlobal.CopyAllDirectory(GB.GLocalPath + "\LocalINI\" + SModel.Code.Value, GB.GLocalPath + "\LocalINI\" + SNew.Code.Value)
            res = GGlobal.CopyAllDirectory(GB.GLocalPath + "\LocalDB\" + SModel.Code.Value, GB.GLocalPath + "\LocalDB\" + SNew.Code.Value)

            ' GSale.mdb is copied again from ModelDB over the one copied from the model season, so
            ' the new season starts from the blank model base.
            GGlobal.CopyFile(GB.G7Path + "\ModelDB\" + "GSale.mdb", destDB + "\DB" + "\GSale.mdb")
            ' SQL Server invoicing copies only configuration into a new Access base per company.
            ' Access invoicing copies each company's GInvoicing.mdb.
            If GGlobal.IsInvoicingSQL(locDB, invServer) Then
                ' Il s'agit de SQLServer
                res = CopyConfInvoicing(locDB, destDB + "\DB")
            Else
                ' Il s'agit de Access
                inv_src = locDB + "\DB"
                inv_dest = destDB + "\DB"
                res = CopyInvoicing(inv_src, inv_dest)
            End If
        End If
        If res Then
            GGlobal.CopyFile(GB.G7Path & "\ModelLocalDB" & "\GuiSale.mdb", GB.GLocalPath & "\LocalDB\" & SNew.Code.Value & "\GuiSale.mdb")
        End If
        If res Then
            ' Periods are shifted by the day gap between the two start dates. Example: a new
            ' season starting 364 days after the model moves every period forward by 364 days,
            ' bounded by the new EndDate.
            res = GGlobal.TranslateAllPeriods(destDB & "\" & "DB" & "\GData.mdb", DateDiff(DateInterval.Day, SModel.StartDate.Value, SNew.StartDate.Value), SNew.EndDate)
        End If
        ' Remise à zéro du premier numéro de ticket à générer
        If res Then
            ' The copy starts its ticket numbering again rather than going on from the model's
            ' last number.
            res = GGlobal.CleanLastTicketNumberInGDeviceMDB(destDB)
        End If

        ' retour
        CreateFrom = res
    End Function

    Friend Shared Function IsSeasonAccessible(ByVal season As GSeason, Optional ByVal testSubDir As Boolean = True) As Boolean
        Dim dataPath As String

        dataPath = season.GetDataPath()
        Return IsDataPathAccessible(dataPath, testSubDir)
    End Function
    ''' <summary>
    ''' Checks the drive, then the folder itself, then DB and INI when testSubDir is True. The first
    ''' failure stops the checks.
    ''' </summary>
    Friend Shared Function IsDataPathAccessible(ByVal dataPath As String, Optional ByVal testSubDir As Boolean = True) As Boolean
        Dim res As Boolean

        res = IsDriveAccessible(dataPath, False, True)
        If res Then res = GB.DirIsAccessible(dataPath, False)
        If res Then
            If testSubDir Then
                If res Then res = GB.DirIsAccessible(dataPath & "\DB", False)
                If res Then res = GB.DirIsAccessible(dataPath & "\INI", False)
            End If
        End If

        Return res
    End Function
    Friend Shared Function IsDriveAccessible(ByRef path As String, Optional ByRef testWriteAccess As Boolean = False, _
                                             Optional ByRef alwaysAskDisk As Boolean = True) As Boolean
        ' variables utilisées
        Dim res As Boolean              ' Booléen indiquant le résultat de l'opération
        Dim locdrive As New GBasic.GDrive     ' Objet de gestion des lecteurs co,,utaires

        ' Attribution de valeurs aux variables locales
        res = True

        ' Left(path, 3) keeps the drive root, as in "D:\". Network drives are skipped here and
        ' left to DirIsAccessible.
        locdrive.Value = Left(path, 3)

        ' verification des accs aux répertoires donnes
        ' Les lecteurs de réseaux seront testés avec GBasic.DirectoyIsAccessible
        If locdrive.IsRemote = False Then res = locdrive.IsAccessible(testWriteAccess, alwaysAskDisk, False)

        ' Retour
        Return res
    End Function

    ' copy les fichiers de conf de facturation ainsi que les dossiers pour chaque societe
    Private Function CopyInvoicing(ByRef root As String, ByRef dest As String) As Boolean
        Dim dir As New GBasic.GDirectory     ' Objet de gestion des lecteurs co,,utaires
        Dim returned_folder As String = ""
        Dim ok As Boolean
        Dim found As Boolean
        Dim file As New GBasic.GBasicFile


        ' Attribution de valeurs aux variables locales
        ok = True

        dir.Root = root
        found = dir.FindFirstSubDirectoryWithoutPath(returned_folder)

        Do While (found)

            ' Subfolders without a GInvoicing.mdb are skipped and create no folder at dest.
            If FileSystem.Dir(root & "\" & returned_folder & "\GInvoicing.mdb") <> "" Then
                GB.MakeDirectory(dest & "\" & returned_folder)
                file.Path = root & "\" & returned_folder & "\GInvoicing.mdb"
                ok = file.Copy(dest & "\" & returned_folder & "\GInvoicing.mdb", True)
                ' The copied base is cleaned right away, so the new season does not inherit the
                ' model's invoicing data.
                ok = GGlobal.CleanInvoicing(dest & "\" & returned_folder & "\GInvoicing.mdb")
            End If

            found = dir.FindNextSubDirectory(returned_folder)

        Loop

        Return ok
    End Function
    ''' <summary>
    ''' The label is always written. The code is written only when UpdateCode is True.
    ''' GB.ActiveSeasonLabel follows the written label even when the season is not the active one.
    ''' </summary>
    Function UpdateGSeasonINI(ByRef season As GSeason, Optional ByRef UpdateCode As Boolean = True) As Boolean
        ' variables utilisées
        Dim config As New GBasic.GConfig    ' Fichier de configuration de la saison
        Dim res As Boolean              ' Booléen indiquant le résultat de l'opération
        Dim path As String

        ' Attribution de valeurs aux variables locales
        res = True

        path = season.GetDataPath()

        ' Appel du répertoire INI
        config.Init(path & "\INI\GSeason.ini")

        ' modification du libellé
        If res Then
            LogFile.Log(GBasicCS.TraceLevel.Verbose, String.Format("Update season label in [{0}]", path + "\INI\GSeason.ini"))
            res = config.WriteString("Season", "Label", season.Label.Value)
        End If
        If res Then
            ' Mise à jour du nom de la saison active
            GB.ActiveSeasonLabel = season.Label.Value
        End If

        ' modification du code
        If res And UpdateCode Then
            LogFile.Log(GBasicCS.TraceLevel.Verbose, String.Format("Update season code in [{0}]", path + "\INI\GSeason.ini"))
            config.WriteString("Season", "Code", season.Code.Value)
        End If

        Return res
    End Function

    ''' <summary>
    ''' GB.GPath changes only when GG7 accepted the new path, so the two stay in step. Errors are
    ''' recorded in GADMI.Error.
    ''' </summary>
    Function ChangeGPath(ByVal newpath As String) As Boolean
        Dim res As Boolean
        res = True

        Try
            GG7.SetGPath(newpath)
        Catch ex As Exception
            res = False
            GADMI.Error.InitWithString(ex.Message, , Me.GetType.Name, System.Reflection.MethodInfo.GetCurrentMethod.Name, newpath)
        End Try

        If res Then
            GB.GPath = newpath
        End If
        LogFile.LogStatus(GBasicCS.TraceLevel.Verbose, String.Format("Update GPath to [{0}]", newpath), res)

        ChangeGPath = res
    End Function
    Function ChangeGCurrentPath(ByVal newpath As String) As Boolean
        Dim res As Boolean
        res = True

        Try
            GG7.SetGCurrentPath(newpath)
        Catch ex As Exception
            res = False
            GADMI.Error.InitWithString(ex.Message, , Me.GetType.Name, System.Reflection.MethodInfo.GetCurrentMethod.Name, newpath)
        End Try

        If res Then
            GB.GCurrentPath = newpath
        End If
        LogFile.LogStatus(GBasicCS.TraceLevel.Verbose, String.Format("Update GCurrentPath to [{0}]", newpath), res)

        ChangeGCurrentPath = res
    End Function
    Function ChangeGSharedPath(ByVal newpath As String) As Boolean
        Dim res As Boolean
        res = True

        Try
            GG7.SetGSharedPath(newpath)
        Catch ex As Exception
            res = False
            GADMI.Error.InitWithString(ex.Message, , Me.GetType.Name, System.Reflection.MethodInfo.GetCurrentMethod.Name, newpath)
        End Try

        ' The service pack folder is created under whatever shared path GG7 now reports, even when
        ' SetGSharedPath failed. Errors are ignored.
        Try
            IO.Directory.CreateDirectory(GG7.GetServicePackFolder)
        Catch
        End Try

        If res Then
            GD.GSharedPath = newpath
        End If
        LogFile.LogStatus(GBasicCS.TraceLevel.Verbose, String.Format("Update GSharedPath to [{0}]", newpath), res)

        ChangeGSharedPath = res
    End Function
    Function ChangeDSN_SharedDB(ByVal newpath As String) As Boolean
        Dim i As Short                                      ' compteur de travail
        Dim res As Boolean                                  ' flag de passage d'une étape à une autre
        Dim dsn As New GBasic.GDsn                          ' structure manipulant les DSN
        Dim num As Short                                    ' nombre de sources de données
        Dim bdd As New GBasic.GBString
        Dim srclist() As String                             ' liste des sources de données
        Dim descList() As String                            ' liste des sources de données sous forme descriptives
        Dim save As Boolean


        ' mise à jour des sources dans le fichier Gadmin
        save = config.ReadSection("SharedDB", num, srclist, descList)
        If save Then
            For i = 0 To num - 1
                If dsn.Find(srclist(i), GBasic.GDeclaration.EDBDriverType.EDDriverADOAccess) Then
                    bdd.Value = dsn.AccessDBQ
                    ' Only the file name of the current DBQ is kept and re-rooted under
                    ' newpath\DB. Example: "D:\Old\DB\GData.mdb" with newpath "E:\Cur" becomes
                    ' "E:\Cur\DB\GData.mdb".
                    dsn.InitAccess(srclist(i), newpath & "\DB\" & Right(bdd.Value, Len(bdd.Value) - bdd.LastPosition("\")))
                    save = SaveDSN(dsn, GBasic.GDeclaration.EDBDriverType.EDDriverADOAccess)
                End If
            Next
        End If

        ' retour
        res = True

        Return res
    End Function
    Function ChangeDSN(ByVal seasonCode As String, ByVal newpath As String) As Boolean
        ' variables locales
        Dim i As Short                                      ' compteur de travail
        Dim res As Boolean                                  ' flag de passage d'une étape à une autre
        Dim config As New GBasic.GConfig                    ' fichier de config pour lire la liste des sources dynamiques
        Dim dir As New GBasic.GDirectory                    ' gestion du répertoire local INI
        Dim saveFolder As String = ""                       ' directory de travail
        Dim num As Short                                    ' nombre de sources de données
        Dim dsn As New GBasic.GDsn                          ' structure manipulant les DSN
        Dim bdd As New GBasic.GBString
        Dim lastFolder As String = ""                       ' folder de travail
        Dim srcDescr As String = ""                         ' nom de résultat
        Dim srclist() As String                             ' liste des sources de données
        Dim descList() As String                            ' liste des sources de données sous forme descriptives
        Dim save As Boolean

        LogFile.Log(GBasicCS.TraceLevel.Verbose, "Update all season DSN")

        ' modification de la config existante pour toutes les DSN de type ACCESS 
        ' pour ce qui concerne les chemins des fichiers liés
        config.Init(GB.GLocalPath + "\Admin\GAdmin.ini")
        save = config.ReadSection("DSN", num, srclist, descList)
        If save Then
            For i = 0 To num - 1
                If dsn.Find(descList(i), GBasic.GDeclaration.EDBDriverType.EDDriverADOAccess) Then
                    bdd.Value = dsn.AccessDBQ
                    dsn.InitAccess(descList(i), newpath & "\DB\" & Right(bdd.Value, Len(bdd.Value) - bdd.LastPosition("\")))
                    save = SaveDSN(dsn, GBasic.GDeclaration.EDBDriverType.EDDriverADOAccess)
                End If
            Next
        End If

        ' retour
        Return True
    End Function

    ''' <summary>
    ''' In SetCurrent mode the season data has already been moved under GCurrentPath, so the INI and
    ''' DB folders are read there. In every other mode they are read from the season's own FullPath.
    ''' Each subfolder of DB is taken as a company code.
    ''' </summary>
    Function RenameSQLAccountInvoicing(ByVal season As GSeason, ByVal mode As GDeclaration.MoveSeasonMode) As Boolean
        Dim res As Boolean
        Dim seasonPath As String

        If mode = GDeclaration.MoveSeasonMode.SetCurrent Then
            seasonPath = GB.GCurrentPath
        Else
            seasonPath = season.FullPath
        End If

        Dim di As New IO.DirectoryInfo(IO.Path.Combine(seasonPath, "DB"))
        Dim diar1 As IO.DirectoryInfo() = di.GetDirectories()
        Dim dra As IO.DirectoryInfo
        Dim companyCode As String

        ' Stops at the first failed rename. Databases renamed before that keep their new names.
        For Each dra In diar1
            companyCode = dra.Name
            res = RenameSqlBase(season, mode, seasonPath, companyCode, "GAccount")
            If Not res Then
                Return False
            End If
            res = RenameSqlBase(season, mode, seasonPath, companyCode, "GInvoicing")
            If Not res Then
                Return False
            End If
        Next

        Return True
    End Function

    ''' <summary>
    ''' Builds the per-season SQL Server database name from the INI file of the base. Example: base
    ''' "GAccount", company folder "C1", season code "S2" gives "GAccountC1_S2" while stored and
    ''' "GAccountC1" while current. SetCurrent renames the first name to the second; every other
    ''' mode renames it back. Only a DriverType of "SQL" with a non-blank server is handled. Any
    ''' other base returns True untouched.
    ''' </summary>
    Private Function RenameSqlBase(ByVal season As GSeason, ByVal mode As GDeclaration.MoveSeasonMode, ByVal seasonPath As String, ByVal companyCode As String, ByVal baseName As String) As Boolean

        Dim previousDbName As String
        Dim newDbName As String
        Dim server As String = ""
        Dim driverType As String = ""
        Dim configFile As New GBasic.GConfig
        Dim dbName As String
        Dim newName As String
        Dim sqls As GBasic.GSQLServer

        ' lire les infos du fichier de config
        configFile.Init(IO.Path.Combine(seasonPath, "Ini", baseName & ".ini"))
        configFile.ReadString("Database", "DriverType", "ACCESS", driverType)
        configFile.ReadString("Database", "Server", "(local)", server)

        ' ne traiter que les bases SQL
        If driverType <> "SQL" Or String.IsNullOrWhiteSpace(server) Then
            Return True
        End If

        previousDbName = baseName & companyCode & "_" & season.Code.Value
        newDbName = baseName & companyCode
        If mode = GDeclaration.MoveSeasonMode.SetCurrent Then
            dbName = previousDbName
            newName = newDbName
        Else
            dbName = newDbName
            newName = previousDbName
        End If

        sqls = New GBasic.GSQLServer
        If Not sqls.Connect(server, GB.UserName, GB.Password) Then
            LogFile.Log(GBasicCS.TraceLevel.Warning, "RenameSqlBase - Connection to server {0} failed : {1}", server, GB.Error.ToString)
            Return False
        End If
        ' A missing database counts as success, so a company with no SQL base on this server does
        ' not stop the loop in RenameSQLAccountInvoicing.
        If Not sqls.IsExistDatabase(dbName) Then
            LogFile.Log(GBasicCS.TraceLevel.Info, "RenameSqlBase <{0}> on server <{1}> : Database does not exist", dbName, server)
            Return True
        End If
        If Not sqls.RenameDatabase(dbName, newName) Then
            LogFile.Log(GBasicCS.TraceLevel.Info, "RenameSqlBase <{0}> to <{1}> on server <{2}> failed: {3}", dbName, newName, server, GB.Error.ToString)
            Return False
        End If

        LogFile.Log(GBasicCS.TraceLevel.Verbose, _
                    "RenameSqlBase <{0}> to <{1}> on server <{2}> : Success", _
                    dbName, newName, server)

        Return True
    End Function

    ''' <summary>
    ''' Save(False) writes the DSN. The log text depends on the driver type, and other types are not
    ''' logged.
    ''' </summary>
    Private Function SaveDSN(ByVal DSN As GBasic.GDsn, ByVal type As GBasic.GDeclaration.EDBDriverType) As Boolean
        Dim res As Boolean

        res = DSN.Save(False)

        Select Case type
            Case GBasic.GDeclaration.EDBDriverType.EDDriverADOAccess
                LogFile.LogStatus(GBasicCS.TraceLevel.Verbose, String.Format("Update DSN {0} to [{1}]", DSN.Name, DSN.AccessDBQ), res)
            Case GBasic.GDeclaration.EDBDriverType.EDBSQLServer
                LogFile.LogStatus(GBasicCS.TraceLevel.Verbose, String.Format("Update DSN {0} to database {2} on server [{1}]", DSN.Name, DSN.SQLServer, DSN.SQLDatabase), res)
        End Select

        Return res
    End Function

    ''' <summary>
    ''' Only files whose DSN path starts with path1\DB or path2\DB are saved, compared
    ''' case-insensitively. They are stored under their bare file name in a temp folder named after
    ''' GB.InternalRef, so two protected files with the same name keep only the last copy. A file
    ''' that fails to copy is skipped silently, and the returned list still holds files already
    ''' added.
    ''' </summary>
    Private Function CopyAllProtected(ByVal path1 As String, ByVal path2 As String, ByRef tmpDir As String) As List(Of String)
        Dim i As Short                                      ' compteur de travail
        Dim num As Short                                    ' nombre de sources de données
        Dim dsn As New GBasic.GDsn                          ' structure manipulant les DSN
        Dim srclist() As String                             ' liste des sources de données
        Dim descList() As String                             ' liste des sources de données sous forme descriptives
        Dim copyFiles As New List(Of String)
        Dim fi As IO.FileInfo
        Dim save As Boolean

        LogFile.Log(GBasicCS.TraceLevel.Verbose, "Save all protected")
        tmpDir = IO.Path.Combine(IO.Path.GetTempPath, CStr(GB.InternalRef))

        save = config.ReadSection("ProtectedDB", num, srclist, descList)
        If save Then
            IO.Directory.CreateDirectory(tmpDir)
            For i = 0 To num - 1
                If dsn.Find(srclist(i), GBasic.GDeclaration.EDBDriverType.EDDriverADOAccess) Then
                    fi = New IO.FileInfo(dsn.AccessDBQ)
                    Try
                        If dsn.AccessDBQ.ToUpper.StartsWith(IO.Path.Combine(path1, "DB").ToUpper) _
                           Or dsn.AccessDBQ.ToUpper.StartsWith(IO.Path.Combine(path2, "DB").ToUpper) Then
                            copyFiles.Add(dsn.AccessDBQ)
                            IO.File.Copy(dsn.AccessDBQ, IO.Path.Combine(tmpDir, fi.Name), True)
                        End If
                    Catch ex As Exception
                    End Try
                End If
            Next
        End If

        Return copyFiles
    End Function



    ''' <summary>
    ''' An empty tmpDir means nothing was prepared. The target directory is recreated because the
    ''' move may have deleted it. Any error stops the restore silently, including removal of tmpDir.
    ''' </summary>
    Private Sub RestoreAllProtected(ByVal tmpDir As String, ByVal protectedFiles As List(Of String))
        Dim fi As IO.FileInfo

        If String.IsNullOrEmpty(tmpDir) Then Exit Sub

        LogFile.Log(GBasicCS.TraceLevel.Verbose, "Restore all protected")
        Try
            For Each f As String In protectedFiles
                fi = New IO.FileInfo(f)
                If IO.File.Exists(IO.Path.Combine(tmpDir, fi.Name)) Then
                    IO.Directory.CreateDirectory(fi.DirectoryName)
                    IO.File.Copy(IO.Path.Combine(tmpDir, fi.Name), f, True)
                End If
            Next
            IO.Directory.Delete(tmpDir, True)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Each GMDB is added to DBlist before Init, so the caller also holds the one that failed. The
    ''' loop stops at the first failure.
    ''' </summary>
    Private Function OpenAllProtected(ByRef DBlist As Collection) As Boolean
        Dim i As Short                                      ' compteur de travail
        Dim res As Boolean                                  ' flag de passage d'une étape à une autre
        Dim dsn As New GBasic.GDsn                          ' structure manipulant les DSN
        Dim num As Short                                    ' nombre de sources de données
        Dim mdb As GBasic.GMDB
        Dim srclist() As String                             ' liste des sources de données
        Dim descList() As String                             ' liste des sources de données sous forme descriptives

        res = config.ReadSection("ProtectedDB", num, srclist, descList)
        If res Then
            For i = 0 To num - 1
                If dsn.Find(srclist(i), GBasic.GDeclaration.EDBDriverType.EDDriverADOAccess) Then
                    mdb = New GBasic.GMDB
                    DBlist.Add(mdb)
                    res = mdb.Init(srclist(i))
                    If Not res Then Exit For
                End If
            Next
        End If

        Return res
    End Function

    ''' <summary>
    ''' Builds "DB\" plus the file name for each protected source found as an Access DSN.
    ''' </summary>
    Private Function GetExcudeFollowingProtected() As String
        Dim i As Short                                      ' compteur de travail
        Dim dsn As New GBasic.GDsn                    ' structure manipulant les DSN
        Dim num As Short                                    ' nombre de sources de données
        Dim outLine As String = ""                         ' nom de résultat
        Dim srclist() As String                             ' liste des sources de données
        Dim descList() As String                             ' liste des sources de données sous forme descriptives
        Dim save As Boolean
        Dim file As New GBasic.GBasicFile

        outLine = ""

        save = config.ReadSection("ProtectedDB", num, srclist, descList)
        If save Then
            For i = 0 To num - 1
                If dsn.Find(srclist(i), GBasic.GDeclaration.EDBDriverType.EDDriverADOAccess) Then
                    file.Path = dsn.AccessDBQ
                    outLine = outLine & "DB" & "\" & file.GetName
                End If
            Next
        End If

        Return outLine
    End Function

    Private Function CopyConfInvoicing(ByRef root As String, ByRef dest As String) As Boolean
        Dim dir As New GBasic.GDirectory     ' Objet de gestion des lecteurs co,,utaires
        Dim file As New GBasic.GBasicFile
        Dim code As String
        Dim line As String = ""
        Dim config As New GBasic.GConfig
        Dim mdb As New GBasic.GMDB
        Dim tmp As New GBasic.GMDB
        Dim dsn As New GBasic.GDsn
        Dim driver As String = ""
        Dim saving As Boolean
        Dim sql As String

        ' The GData DSN line and driver type are read from the source season's GData.ini. The
        ' Company table must hold exactly one row. Otherwise no return is reached, and the
        ' function yields False.
        config.Init(root + "\Ini\GData.ini")

        saving = config.ReadString("Database", "GData", "", line, False)
        If saving Then saving = config.ReadString("Database", "DriverType", "", driver, False)
        If saving Then
            saving = mdb.Init(line)
        End If

        sql = "SELECT Code FROM Company"
        Dim tblCode As New DataTable
        saving = mdb.ExecuteQueryWithResultNoNbr(sql, tblCode)
        If saving Then
            If tblCode.Rows.Count = 1 Then
                code = CStr(tblCode.Rows(0)("Code"))
                mdb.Dispose()
                mdb = New GBasic.GMDB

                config.Init(root + "\Ini\GInvoicing.ini")
                saving = config.ReadString("Database", "GInvoicing", "", line, False)
                ' The GInvoicing DSN name for a company is the INI value followed by the trimmed
                ' company code.
                If saving Then line = line & Trim(code)

                If saving Then saving = mdb.Init(line)

                If saving Then
                    GB.MakeDirectory(dest & "\" & Trim(code))
                    ' The target starts as the empty model GInvoicing.mdb in dest\code. Only
                    ' configuration tables are then copied into it.
                    file.Path = GB.G7Path & "\modeldb\GInvoicing.mdb"
                    saving = file.Copy(dest & "\" & Trim(code) & "\GInvoicing.mdb", True)
                End If

                If saving Then
                    ' find if TmpInv datasource exists. If not, add it
                    saving = dsn.Find("tmpinv")
                    If Not saving Then
                        ' add DSN
                        dsn.InitAccess("tmpinv", dest & "\" & Trim(code) & "\GInvoicing.mdb")
                        saving = dsn.AddNew(False)
                    End If
                End If

                If saving Then
                    saving = tmp.Init("tmpinv")
                End If

                If saving Then
                    saving = Me.CopyTable("Config", mdb, tmp)
                End If

                If saving Then
                    saving = Me.CopyTable("GroupConfig", mdb, tmp)
                End If

                If saving Then
                    saving = Me.CopyTable("PaymentDateCalculation", mdb, tmp)
                End If

                If saving Then
                    saving = Me.CopyTable("StartPaymentDateCalculation", mdb, tmp)
                End If

                If saving Then
                    ' backup des logos
                    Dim tblCpnyLogo As GBasic.GMDBResultSet = Nothing
                    Dim byteStream() As Byte
                    Dim sfCode As New GBasic.GBString
                    Dim sqlClause As String

                    ' Logos are written in a separate pass by CompanyCode as blobs, one update per
                    ' non-null logo. A failed update does not stop the loop, and only the last
                    ' result is kept.
                    sql = "SELECT CompanyCode, Logo FROM Config"
                    saving = mdb.ExecuteQueryWithResultNoNbr(sql, tblCpnyLogo)
                    If saving Then
                        While Not tblCpnyLogo.EOF
                            If Not IsDBNull(tblCpnyLogo.rdoColumns("Logo").Value) Then
                                byteStream = CType(tblCpnyLogo.rdoColumns("Logo").Value, Byte())
                                sfCode.SQLToVB(tblCpnyLogo.rdoColumns("CompanyCode").Value)
                                sqlClause = " WHERE CompanyCode " & sfCode.VBtoSQLEgal
                                saving = tmp.UpdateBlob("Config", "Logo", sqlClause, byteStream)
                            End If
                            tblCpnyLogo.MoveNext()
                        End While
                    End If
                End If

                tmp.Dispose()
                mdb.Dispose()

                dsn.Delete(False)

                Return saving
            End If
        End If

    End Function

    ''' <summary>
    ''' The result reflects only the read. An empty source table inserts nothing and still counts as
    ''' success.
    ''' </summary>
    Friend Function CopyTable(ByVal TableName As String, ByVal Src As GBasic.GMDB, ByVal Dst As GBasic.GMDB) As Boolean
        Dim data As New DataTable
        Dim res As Boolean
        res = Src.ExecuteQueryWithResultNoNbr(String.Format("SELECT * FROM {0}", TableName), data)
        If res Then
            If data.Rows.Count > 0 Then
                Dst.InsertDataTable(data, TableName)
            End If
        End If
        Return res
    End Function
End Class
