' Receives a packaged import, lets the user choose which imports to run, and runs the command file
' of each chosen import against local Access databases. Load unzips the package from a removable
' disk or from the local WorkTrans folder, which also fills the pipe-separated list of available
' export codes. It then reads the language section of GImport.ini into two parallel arrays,
' display names and command file names, and fills the available list. Add and Delete move names
' between the available and selected lists. Import reads each selected command file block by block
' and hands each block to TreatSystem or TreatReq through the shared fields StrCmd, IndEgal and
' numLogFile, logging every result.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
Friend Class frmImport
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Chosen by the caller before the form loads; Load uses it to pick disk reception, local
    ''' reception, or no reception for the direct case.
    ''' </summary>
    Public TransmisionType As GDeclaration.ETypeImport


    ' Déclaration des variables
    Dim ConfigImp As New GBasic.GConfig
    ''' <summary>
    ''' Filled by ReadSection together with tableft and tabright; LoadList treats it as the number
    ''' of entries and reads indexes 0 to Nbr - 1.
    ''' </summary>
    Dim Nbr As Short
    ''' <summary>
    ''' Display names of the imports, index-aligned with tabright, so a name found here at index i
    ''' runs the command file tabright(i).
    ''' </summary>
    Dim tableft() As String
    Dim tabright() As String
    ''' <summary>
    ''' Database connection reused across blocks and across files while the target path stays equal
    ''' to MyPathSave; it is disposed at the end of the import and again when the form closes.
    ''' </summary>
    Dim IMPMDB As GBasic.GMDBDAO
    Dim MyPath As String
    Dim MyPathSave As String
    ''' <summary>
    ''' Position of the first "=" in StrCmd, set by CmdImport_Click before it calls TreatSystem or
    ''' TreatReq, which both split the command at this position.
    ''' </summary>
    Dim IndEgal As Short
    ''' <summary>
    ''' Accumulates the lines of one command block; CmdImport_Click clears it after each block, so
    ''' blocks never mix.
    ''' </summary>
    Dim StrCmd As String
    Dim ms_exportingCompanyCode As String
    Dim LogFile As String
    ''' <summary>
    ''' File number of the open log; TreatSystem and TreatReq write to it, so it must be open before
    ''' either is called.
    ''' </summary>
    Dim numLogFile As Short
    Dim Modify As Boolean
    ''' <summary>
    ''' Form-level flag that Load sets and Activated reads; CmdImport_Click declares a local of the
    ''' same name, so the import loop never touches this field.
    ''' </summary>
    Dim [Continue] As Boolean
    Dim ligne As String
    Dim MsgBoxMess As String
    Dim MsgBoxMessTitle As String
    ''' <summary>
    ''' Pipe-separated text filled by UnzipImport; LoadList splits it.
    ''' </summary>
    Dim AvailableImports As String

    'Workaround to detect when components are loaded
    Dim bComponentsLoaded As Boolean

    ''' <summary>
    ''' The values match the second argument passed to FindMessage(EUIDataDomain.EUIDDImport, ...) in this form.
    ''' </summary>
    Private Enum Label
        EfrmImport = 0
        EmsgValidateTitle = 1
        EmsgValidate = 2
        EGDToDiskTitleGD = 3
        EReceptionToGDOk = 4
        EInsert = 5
        EInsertTitle = 6
        ECancel = 7
        ECancelTitle = 8
        EstbReceiving = 9
        EmsgImportTitle = 10
        EmsgImport1 = 11
        EmsgBadImportTitle = 12
        EmsgBadImport = 13
        EmsgBadFileImport1 = 14
        EmsgBadFileImport2 = 15
        EmsgBadFileImport3 = 16
        EmsgImport2 = 17
        EmsgBadParam = 18
        ElblImport = 20
        EcmdAdd = 21
        ECmdDelete = 22
        ECmdImport = 25
        ElblImportselected = 26
    End Enum

    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub


    ''' <summary>
    ''' Resets the working import database by replacing it with a copy of the model, then removes
    ''' the old .log files.
    ''' </summary>
    Private Sub RAZ_import()
        ' Errors from the deletions are ignored. The copy in between runs with error handling off,
        ' so a failed copy propagates to the caller.
        On Error Resume Next
        Kill(UpgradeSupport.GBasicGBGlobal_definst.GB.GPath & "\Model\PartialDataTransfer\GImportExport.mdb")
        On Error GoTo 0
        UpgradeSupport.GBasicGBGlobal_definst.GB.CopyFile(UpgradeSupport.GBasicGBGlobal_definst.GB.G7Path & "\modeldb\GImportExport.mdb", UpgradeSupport.GBasicGBGlobal_definst.GB.G7Path & "\Model\PartialDataTransfer\GImportExport.mdb", True)
        On Error Resume Next
        Kill(UpgradeSupport.GBasicGBGlobal_definst.GB.G7Path & "\Model\PartialDataTransfer\*.log")
        On Error GoTo 0
        'Si ça passe en erreur, c'est qu'il n'y avait pas de fichier log à supprimer, on ne fait rien.
        Exit Sub
    End Sub
    ''' <summary>
    ''' Runs every selected import in list order. Each import's command file is read as blocks of
    ''' lines, and a line starting with "==" ends a block. A terminator of the form "==+" makes a
    ''' failed block stop the rest of that file; a plain "==" moves on to the next block whatever
    ''' the result.
    ''' </summary>
    Private Sub CmdImport_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdImport.Click

        Dim NumFile As Short
        Dim FicCmd As String
        Dim [Continue] As Boolean
        Dim Mode As Boolean
        Dim Indice As Short
        Dim IndTable As Short
        Dim IndRing As Short

        ' Clearing MyPathSave makes the first query of this run open a fresh connection in
        ' TreatReq.
        MyPath = ""
        MyPathSave = ""
        [Continue] = True
        ' The list buttons stay disabled for the rest of the run, because the form closes when the
        ' import ends.
        Me.CmdAdd.Enabled = False
        Me.CmdDelete.Enabled = False
        GGlobal.MDIMainWindow.Cursor = System.Windows.Forms.Cursors.WaitCursor
        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
        For Indice = 0 To ListImportin.Items.Count - 1
            ' Finds the row of the selected display name in tableft, so that IndRing also indexes
            ' the matching command file in tabright.
            For IndRing = 0 To Nbr
                If VB6.GetItemString(Me.ListImportin, Indice) = tableft(IndRing) Then Exit For
            Next
            ' Position of the first "." in the command file name; the log name keeps the text up
            ' to and including that dot. For example, "Clients.txt" gives 8, so the log is
            ' "Clients.log".
            IndTable = InStr(1, tabright(IndRing), ".")

            numLogFile = FreeFile()
            LogFile = UpgradeSupport.GBasicGBGlobal_definst.GB.G7Path & "\Model\PartialDataTransfer\" & Mid(tabright(IndRing), 1, IndTable) & "log"
            ' The log is opened in append mode, so each run adds to the log under a date and time
            ' header line.
            FileOpen(numLogFile, LogFile, OpenMode.Append)
            PrintLine(numLogFile, Date.Today, TimeOfDay)

            NumFile = FreeFile()
            FicCmd = UpgradeSupport.GBasicGBGlobal_definst.GB.G7Path & "\Model\PartialDataTransfer\" & tabright(IndRing)
            If Dir(FicCmd) <> "" Then
                'UPGRADE_WARNING: Dir a été amélioré.. Cliquez ici pour plus d'informations.
                FileOpen(NumFile, FicCmd, OpenMode.Input)
                While Not EOF(NumFile)
                    ligne = LineInput(NumFile)
                    ' Collects lines up to the next "==" line. The first line of the file may
                    ' itself be a terminator, which leaves StrCmd empty so no command runs.
                    While Mid(ligne, 1, 2) <> "=="
                        ' TreatComment and TreatMacros rewrite the line in place before it is
                        ' appended; a line left empty is skipped.
                        GGlobal.TreatComment(ligne)
                        If ligne <> "" Then
                            ' Continue holds the result of the latest TreatMacros call in the
                            ' block, and the block is executed only if it is True at the end.
                            [Continue] = GGlobal.TreatMacros(ligne)
                            If [Continue] = False Then   'Mauvais parametre.
                                MsgBoxMessTitle = GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDImport, Label.EmsgBadImportTitle)
                                MsgBoxMess = GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDImport, Label.EmsgBadParam) + " " + FicCmd
                                MsgBox(MsgBoxMess, MsgBoxStyle.OkOnly, MsgBoxMessTitle)
                            End If
                            ' The lines of a block are joined with no separator, so a command that
                            ' spans several lines must carry its own spacing.
                            StrCmd = StrCmd & ligne
                        End If
                        ' The end of the file also ends a command.
                        If EOF(NumFile) Then Exit While
                        ligne = LineInput(NumFile)
                    End While
                    ' The third character of the terminator picks the mode: "==+" gives True, and
                    ' anything else, including the last ordinary line when the file ends without a
                    ' terminator, gives False.
                    If Mid(ligne, 3, 1) = "+" Then
                        Mode = True
                    Else
                        Mode = False
                    End If
                    GGlobal.MDIMainWindow.Cursor = System.Windows.Forms.Cursors.WaitCursor
                    If [Continue] = True And StrCmd <> "" Then

                        ' A block looks like "DBSales=DELETE FROM T": IndEgal is 8, the target
                        ' database name is "DBSales", and the query is the text after the "=".
                        IndEgal = InStr(1, StrCmd, "=")
                        ' A block whose first four characters are "SYST" in any case is a file
                        ' command rather than a query.
                        If InStr(1, UCase(Mid(StrCmd, 1, 4)), "SYST") <> 0 Then
                            [Continue] = TreatSystem()
                        Else
                            [Continue] = TreatReq()
                        End If
                    End If
                    StrCmd = ""
                    ' Only this break leaves Continue False after the loop; otherwise it is reset
                    ' to True at the end of every block, so the failure message below appears only
                    ' when a "==+" block failed.
                    If [Continue] = False And Mode = True Then
                        Exit While
                    End If
                    [Continue] = True
                End While
                FileClose(NumFile)
                FileClose(numLogFile)
                If [Continue] = False Then
                    MsgBoxMessTitle = GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDImport, Label.EmsgBadImportTitle)
                    MsgBoxMess = GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDImport, Label.EmsgBadImport) + " : " + tableft(IndRing)
                    [Continue] = MsgBox(MsgBoxMess, MsgBoxStyle.OkOnly, MsgBoxMessTitle)
                Else
                    MsgBoxMessTitle = GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDImport, Label.EmsgImportTitle)
                    MsgBoxMess = GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDImport, Label.EmsgImport1) + " : " + tableft(IndRing)
                    [Continue] = MsgBox(MsgBoxMess, MsgBoxStyle.Information, MsgBoxMessTitle)
                End If
            Else
                ' The command file named in tabright is missing, so the import is reported and the
                ' loop moves on to the next selection.
                MsgBoxMessTitle = GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDImport, Label.EmsgBadImportTitle)
                MsgBoxMess = GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDImport, Label.EmsgBadFileImport1) + " : " + tableft(IndRing) + " (" + FicCmd + ")"
                [Continue] = MsgBox(MsgBoxMess, MsgBoxStyle.OkOnly, MsgBoxMessTitle)
            End If
        Next Indice

        GGlobal.MDIMainWindow.Cursor = System.Windows.Forms.Cursors.Default
        ' The cached connection is kept open across all selected files and released only here,
        ' once every import has run.
        If Not IMPMDB Is Nothing Then IMPMDB.Dispose()
        IMPMDB = Nothing
        ' Libération des variables
        GGlobal.MDIMainWindow.Cursor = System.Windows.Forms.Cursors.Default
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Close()
    End Sub

    ''' <summary>
    ''' Runs a file command such as "SYSTEM=KILL DBOld" or "SYSTEM=COPY DBa Model\b" and logs "==
    ''' Vrai" or "== Faux". Names starting with "DB" in any case resolve under GPath, others under
    ''' G7Path. The .mdb extension is always appended, and every resolved name must pass
    ''' StaysInFolder.
    ''' </summary>
    Private Function TreatSystem() As Boolean
        Dim lRet As Boolean
        Dim IndNT As Short
        Dim Namefile_in_copy As String
        Dim Namefile_out_copy As String
        On Error GoTo Error_Handler
        ' The data connection is closed before the file operation and reopened on both the success
        ' path and the error path.
        UpgradeSupport.GDataGDGlobal_definst.GD.DisconnectDB()
        Command()
        ' Drops everything up to the "=", leaving for example "KILL DBOld".
        StrCmd = Mid(StrCmd, IndEgal + 1, Len(StrCmd))
        Select Case UCase(Mid(StrCmd, 1, 4))
            Case "KILL"
                ' Skips the verb and its following space: "KILL DBOld" becomes "DBOld", which
                ' resolves to GPath\DBOld.mdb.
                StrCmd = Mid(StrCmd, 6, Len(StrCmd))
                IndNT = InStr(1, StrCmd, "\")
                If InStr(1, UCase(Mid(StrCmd, 1, 2)), "DB") <> 0 Then
                    If Not StaysInFolder(UpgradeSupport.GBasicGBGlobal_definst.GB.GPath, StrCmd & ".mdb") Then GoTo Error_Handler
                    Kill(UpgradeSupport.GBasicGBGlobal_definst.GB.GPath & "\" & StrCmd & ".mdb")
                    PrintLine(numLogFile, "Kill " & UpgradeSupport.GBasicGBGlobal_definst.GB.GPath & "\" & StrCmd & ".mdb")
                Else
                    ' For a non-DB name, only the text after its first "\" is kept; with no "\"
                    ' the whole name is used, because IndNT is 0.
                    If Not StaysInFolder(UpgradeSupport.GBasicGBGlobal_definst.GB.G7Path, Mid(StrCmd, IndNT + 1, Len(StrCmd)) & ".mdb") Then GoTo Error_Handler
                    Kill(UpgradeSupport.GBasicGBGlobal_definst.GB.G7Path & "\" & Mid(StrCmd, IndNT + 1, Len(StrCmd)) & ".mdb")
                    PrintLine(numLogFile, "Kill " & UpgradeSupport.GBasicGBGlobal_definst.GB.G7Path & "\" & Mid(StrCmd, IndNT + 1, Len(StrCmd)) & ".mdb")
                End If
            Case "COPY"
                StrCmd = Mid(StrCmd, 6, Len(StrCmd))
                ' The source and destination are split at the first space: "DBa Model\b" gives
                ' "DBa.mdb" and "Model\b.mdb". With no space, IndNT - 1 is negative, Mid raises an
                ' error, and control lands in Error_Handler.
                IndNT = InStr(1, StrCmd, " ")
                Namefile_in_copy = Mid(StrCmd, 1, IndNT - 1) & ".mdb"
                Namefile_out_copy = Mid(StrCmd, IndNT + 1, Len(StrCmd)) & ".mdb"
                IndNT = InStr(1, Namefile_in_copy, "\")
                If InStr(1, UCase(Mid(Namefile_in_copy, 1, 2)), "DB") <> 0 Then
                    If Not StaysInFolder(UpgradeSupport.GBasicGBGlobal_definst.GB.GPath, Namefile_in_copy) Then GoTo Error_Handler
                    Namefile_in_copy = UpgradeSupport.GBasicGBGlobal_definst.GB.GPath & "\" & Namefile_in_copy
                Else
                    If Not StaysInFolder(UpgradeSupport.GBasicGBGlobal_definst.GB.G7Path, Namefile_in_copy) Then GoTo Error_Handler
                    Namefile_in_copy = UpgradeSupport.GBasicGBGlobal_definst.GB.G7Path & "\" & Namefile_in_copy
                End If
                If InStr(1, UCase(Mid(Namefile_out_copy, 1, 2)), "DB") <> 0 Then
                    If Not StaysInFolder(UpgradeSupport.GBasicGBGlobal_definst.GB.GPath, Namefile_out_copy) Then GoTo Error_Handler
                    Namefile_out_copy = UpgradeSupport.GBasicGBGlobal_definst.GB.GPath & "\" & Namefile_out_copy
                Else
                    If Not StaysInFolder(UpgradeSupport.GBasicGBGlobal_definst.GB.G7Path, Namefile_out_copy) Then GoTo Error_Handler
                    Namefile_out_copy = UpgradeSupport.GBasicGBGlobal_definst.GB.G7Path & "\" & Namefile_out_copy
                End If
                FileCopy(Namefile_in_copy, Namefile_out_copy)
                PrintLine(numLogFile, "FileCopy " & Namefile_in_copy & "," & Namefile_out_copy)
        End Select
        UpgradeSupport.GDataGDGlobal_definst.GD.ConnectDB()
        lRet = True
        PrintLine(numLogFile, "== Vrai")
        TreatSystem = lRet
        Exit Function
' Reached on any runtime error or rejected path; the connection is reopened and the command counts
' as failed.
Error_Handler:
        'Erreur lors du ConnectDB.
        UpgradeSupport.GDataGDGlobal_definst.GD.ConnectDB()
        PrintLine(numLogFile, "== Faux")
        TreatSystem = False
    End Function
    ''' <summary>
    ''' Runs the query part of StrCmd against the database named before the "=", resolved as
    ''' GPath\name.mdb for names starting with "DB" and as G7Path\name.mdb otherwise. The query text
    ''' and its result are written to the log. A block with no "=" leaves IndEgal at 0, and the
    ''' negative length given to Mid raises an error.
    ''' </summary>
    Private Function TreatReq() As Boolean
        Dim lRet As Boolean
        lRet = True
        If InStr(1, UCase(Mid(StrCmd, 1, 2)), "DB") <> 0 Then
            lRet = StaysInFolder(UpgradeSupport.GBasicGBGlobal_definst.GB.GPath, Mid(StrCmd, 1, IndEgal - 1) & ".mdb")
            MyPath = UpgradeSupport.GBasicGBGlobal_definst.GB.GPath & "\" & Mid(StrCmd, 1, IndEgal - 1) & ".mdb"
        Else
            lRet = StaysInFolder(UpgradeSupport.GBasicGBGlobal_definst.GB.G7Path, Mid(StrCmd, 1, IndEgal - 1) & ".mdb")
            MyPath = UpgradeSupport.GBasicGBGlobal_definst.GB.G7Path & "\" & Mid(StrCmd, 1, IndEgal - 1) & ".mdb"
        End If
        ' A new connection is opened only when the target changes, so consecutive blocks on the
        ' same database share one connection.
        If lRet = True And MyPath <> MyPathSave Then
            If Not IMPMDB Is Nothing Then IMPMDB.Dispose()
            IMPMDB = New GBasic.GMDBDAO
            lRet = IMPMDB.Init(MyPath)
            MyPathSave = MyPath
        End If
        If lRet = True Then
            lRet = IMPMDB.ExecuteQuery(Mid(StrCmd, IndEgal + 1, Len(StrCmd)))
        End If
        ' The query is logged even when the path check or the connection failed, followed by the
        ' failure marker.
        PrintLine(numLogFile, Mid(StrCmd, IndEgal + 1, Len(StrCmd)))
        If lRet Then
            PrintLine(numLogFile, "== Vrai")
        Else
            PrintLine(numLogFile, "== Faux")
        End If
        TreatReq = lRet
    End Function

    ''' <summary>
    ''' Checks that baseFolder joined with relativeName still lies inside baseFolder once
    ''' GetFullPath has resolved any ".." parts. A trailing separator is added to the root so that
    ''' "C:\Data" does not match "C:\Data2\x.mdb". An empty base stands for the current folder. Any
    ''' exception, such as illegal path characters, returns False.
    ''' </summary>
    Private Function StaysInFolder(ByVal baseFolder As String, ByVal relativeName As String) As Boolean
        Try
            Dim root As String = System.IO.Path.GetFullPath(If(baseFolder = "", ".", baseFolder)).TrimEnd("\"c, "/"c) & System.IO.Path.DirectorySeparatorChar
            Dim target As String = System.IO.Path.GetFullPath(root & relativeName)
            ' With base "C:\G", the name "..\x.mdb" resolves to "C:\x.mdb", which does not start
            ' with "C:\G\", so it is rejected.
            Return target.StartsWith(root, StringComparison.OrdinalIgnoreCase)
        Catch ex As Exception
            Return False
        End Try
    End Function

    Private Sub frmImport_Activated(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Activated
        ' Static and starting True, so this block runs only on the first activation of this form.
        Static DejaFait As Boolean = True
        If DejaFait = True Then
            DejaFait = False
            ' A failed reception during Load is acted on here by closing the form as soon as it is
            ' shown.
            If [Continue] = True Then
                Me.ListImportout.Focus()
                If Me.ListImportout.Items.Count Then
                    ListImportout.SetSelected(0, True)
                    Me.CmdAdd.Enabled = True
                Else
                    Me.CmdAdd.Enabled = False
                End If
                Me.CmdDelete.Enabled = False
            Else
                Me.Close()
            End If
        End If
    End Sub

    Private Sub frmImport_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Load
        Dim lRet As Boolean
        ' Set before anything else, so the SelectedIndexChanged handlers ignore the events raised
        ' before Load runs.
        bComponentsLoaded = True

        ' Mise en place des valeurs par défauts
        lRet = True
        [Continue] = True
        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
        'Echanges avec le disque (pour les SBC).
        'Reception des données
        Select Case TransmisionType
            Case GDeclaration.ETypeImport.ETYDisk
                DiskTransmision()
            Case GDeclaration.ETypeImport.ETYlocal
                LocalTrans()
            Case GDeclaration.ETypeImport.ETYDirect
        End Select

        Me.Cursor = System.Windows.Forms.Cursors.Default

        ' Configuration and lists are loaded only when reception succeeded or was not needed.
        If [Continue] = True Then


            ConfigImp.Init(UpgradeSupport.GBasicGBGlobal_definst.GB.GLocalPath & "\localini\GImport.ini")


            ' Reads the section named after the current language, so display names follow the
            ' user's language while the command file names stay aligned with them.
            lRet = ConfigImp.ReadSection(UpgradeSupport.GBasicGBGlobal_definst.GB.Language, Nbr, tableft, tabright)

            LoadList()

            LoadMessage()


            MyPath = UpgradeSupport.GBasicGBGlobal_definst.GB.G7Path & "\Model\PartialDataTransfer\Gimportexport.mdb"
            Dim gmdb As New GBasic.GMDBDAO
            lRet = gmdb.Init(MyPath)

            Dim RS As DAO.Recordset = Nothing
            Dim nb As Integer
            Dim cmd As String = "SELECT companycode FROM OwnerCompany"
            If lRet Then lRet = gmdb.ExecuteQueryWithResult(cmd, RS, nb)

            ' The sender company code is taken only when OwnerCompany holds exactly one row;
            ' otherwise it keeps its previous value.
            If nb = 1 And lRet Then gs_senderCompanycode = CStr(RS.Fields("companycode").Value)

            gmdb.Dispose()
        End If
    End Sub

    Private Sub frmImport_Closed(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Closed

        If Not IMPMDB Is Nothing Then IMPMDB.Dispose()

    End Sub

    ''' <summary>
    ''' Fills the available list with each configured import whose export code, derived from its
    ''' command file name, appears in AvailableImports. The comparison ignores case, and an empty
    ''' AvailableImports leaves the list empty.
    ''' </summary>
    Private Sub LoadList()
        Dim IndListin As Short
        Dim Indice As Short

        Dim chaine As String
        Dim chaine_resu As String
        Dim infotab(100) As String
        Dim courant As String
        Dim CptTab As Short
        Dim posi As Integer

        chaine = AvailableImports
        If chaine = "" Then Exit Sub
        CptTab = 0
        ' Splits on "|" into infotab; the last piece is the text after the final separator, or the
        ' whole string when there is none.
        Do
            posi = InStr(chaine, "|")
            If posi = 0 Then 'c'est la derniere info.
                courant = chaine
            Else
                courant = Microsoft.VisualBasic.Left(chaine, posi - 1)
                chaine = Mid(chaine, posi + 1)
            End If
            infotab(CptTab) = courant
            CptTab = CptTab + 1
        Loop Until posi = 0


        For IndListin = 0 To Nbr - 1
            chaine_resu = tabright(IndListin)
            chaine_resu = GetExportCodeFromFilename(chaine_resu)
            ' Matching starts at the fourth field, so the first three fields of the received list
            ' are never compared with export codes.
            For Indice = 3 To CptTab - 1
                If UCase(chaine_resu) = UCase(infotab(Indice)) Then
                    ListImportout.Items.Add(CObj(tableft(IndListin)))
                    Exit For
                End If
            Next
        Next

    End Sub

    ''' <summary>
    ''' Receives the package from the removable drive chosen by the user after resetting the working
    ''' database, and sets Continue to False when the user cancels or the unzip fails.
    ''' </summary>
    Private Sub DiskTransmision()
        Dim returncode As Boolean
        Dim Answer As MsgBoxResult
        Dim Merror As New GUI.GErrorMessage

        RAZ_import()
        If GGlobal.GTrans.ShowAndSaveRemovableDiskDrive = False Then Exit Sub
        ' When Dir finds no volume on the drive, the user is asked to insert a disk. Otherwise
        ' Answer keeps its default, which is not Cancel, so reception goes ahead.
        If Dir(UpgradeSupport.GBasicGBGlobal_definst.GB.Drive, FileAttribute.Volume) = "" Then
            Answer = MsgBox(GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDImport, Label.EInsert), MsgBoxStyle.OkCancel, GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDImport, Label.EInsertTitle) + "...")
        End If
        If Answer <> MsgBoxResult.Cancel Then
            GGlobal.MDIMainWindow.MyStatusBar.State(GDeclaration.EGDDDFGD.EGD, GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDImport, Label.EstbReceiving) + "...")
            returncode = GGlobal.GTrans.UnzipImport(UpgradeSupport.GBasicGBGlobal_definst.GB.Drive + "GImportExport.zip", AvailableImports)
            GGlobal.MDIMainWindow.MyStatusBar.State(GDeclaration.EGDDDFGD.EGD, "")
            If returncode = True Then
                'OK
            Else
                [Continue] = False
            End If
        Else
            MsgBox(GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDImport, Label.ECancel), MsgBoxStyle.OkOnly, GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDImport, Label.ECancelTitle) + "...")
            [Continue] = False
        End If
    End Sub

    ''' <summary>
    ''' Receives the package from GPath\WorkTrans. When the zip is not accessible, returncode stays
    ''' False, so the error is shown and Continue is cleared just as for a failed unzip.
    ''' </summary>
    Private Sub LocalTrans()

        Dim returncode As Boolean

        If UpgradeSupport.GBasicGBGlobal_definst.GB.FileIsAccessible(UpgradeSupport.GBasicGBGlobal_definst.GB.GPath & "\WorkTrans\GImportExport.zip", False) Then
            Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
            returncode = GGlobal.GTrans.UnzipImport(UpgradeSupport.GBasicGBGlobal_definst.GB.GPath & "\WorkTrans\GImportExport.zip", AvailableImports)
            Me.Cursor = System.Windows.Forms.Cursors.Default
        End If
        If returncode = True Then
            MsgBox(GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDImport, Label.EReceptionToGDOk), MsgBoxStyle.OkOnly, GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDImport, Label.EGDToDiskTitleGD) + "...")
        Else
            GUI.GErrorMessage.Display(UpgradeSupport.GTransmissionGTGlobal_definst.GT.Error, True, "")

            [Continue] = False
        End If
    End Sub


    ''' <summary>
    ''' Sets the captions from the import message domain, using the Label values; Cancel and Help
    ''' take the global translated messages.
    ''' </summary>
    Private Sub LoadMessage()
        Me.Text = GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDImport, Label.EfrmImport)
        Me.CmdAdd.Text = GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDImport, Label.EcmdAdd)
        Me.CmdDelete.Text = GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDImport, Label.ECmdDelete)
        Me.cmdCancel.Text = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.GCancel)
        Me.cmdHelp.Text = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGGUIDHelp)
        Me.cmdImport.Text = GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDImport, Label.ECmdImport)
        Me.lblImport.Text = GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDImport, Label.ElblImport)
        Me.lblImportselected.Text = GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDImport, Label.ElblImportselected)

    End Sub


    ''' <summary>
    ''' Moves every selected item from the selected list back to the available list.
    ''' </summary>
    Private Sub CmdDelete_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdDelete.Click
        Dim Indice As Short
        Dim Donnee As String

        If Me.ListImportin.SelectedIndex = -1 Then Exit Sub
        ' After RemoveAt the next item shifts into the same index, so the index advances only past
        ' unselected items.
        Do While Indice < Me.ListImportin.Items.Count
            If Me.ListImportin.GetSelected(Indice) Then
                Donnee = VB6.GetItemString(Me.ListImportin, Indice)
                Me.ListImportin.Items.RemoveAt(Indice)
                Me.ListImportout.Items.Add(CObj(Donnee))
            Else
                Indice = Indice + 1
            End If
        Loop
        ' The available list cannot be empty here, because the guard above ensures that at least
        ' one item was moved into it.
        Me.ListImportout.SetSelected(0, True)
        Me.CmdAdd.Enabled = True
        Me.ListImportin.SelectedIndex = -1
        Me.ListImportin.Refresh()
        If Me.ListImportin.Items.Count Then
            Me.ListImportin.SetSelected(0, True)
            Me.CmdDelete.Enabled = True
        Else
            Me.CmdDelete.Enabled = False
        End If
        Modify = True

    End Sub

    ''' <summary>
    ''' Mirror of CmdDelete_Click: moves every selected available item to the selected list and
    ''' keeps the button states in step with the list contents.
    ''' </summary>
    Private Sub cmdAdd_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdAdd.Click
        Dim Indice As Short
        Dim Donnee As String

        If Me.ListImportout.SelectedIndex = -1 Then Exit Sub

        Do While Indice < Me.ListImportout.Items.Count
            If Me.ListImportout.GetSelected(Indice) Then
                Donnee = VB6.GetItemString(Me.ListImportout, Indice)
                Me.ListImportout.Items.RemoveAt(Indice)
                Me.ListImportin.Items.Add(CObj(Donnee))
            Else
                Indice = Indice + 1
            End If
        Loop
        Me.ListImportin.SetSelected(0, True)
        Me.CmdDelete.Enabled = True
        Me.ListImportout.SelectedIndex = -1
        Me.ListImportout.Refresh()
        If Me.ListImportout.Items.Count Then
            Me.ListImportout.SetSelected(0, True)
            Me.CmdAdd.Enabled = True
        Else
            Me.CmdAdd.Enabled = False
        End If
        Modify = True
    End Sub

    ''' <summary>
    ''' Keeps Add enabled exactly while something is selected in the available list.
    ''' </summary>
    Private Sub Listimportout_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ListImportout.SelectedIndexChanged

        If Not bComponentsLoaded Then Exit Sub
        If Me.ListImportout.SelectedIndex = -1 Then
            Me.CmdAdd.Enabled = False
        Else
            Me.CmdAdd.Enabled = True
        End If

    End Sub

    Private Sub Listimportin_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ListImportin.SelectedIndexChanged
        If Not bComponentsLoaded Then Exit Sub
        If Me.ListImportin.SelectedIndex = -1 Then
            Me.CmdDelete.Enabled = False
        Else
            Me.CmdDelete.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' A double-click moves the selection by clicking the matching button, so the move logic lives
    ''' in one place.
    ''' </summary>
    Private Sub Listimportout_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ListImportout.DoubleClick
        If Me.ListImportout.SelectedIndex <> -1 Then
            Me.CmdAdd.PerformClick()
        End If
    End Sub

    Private Sub Listimportin_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ListImportin.DoubleClick
        If Me.ListImportin.SelectedIndex <> -1 Then
            Me.CmdDelete.PerformClick()
        End If
    End Sub
End Class
