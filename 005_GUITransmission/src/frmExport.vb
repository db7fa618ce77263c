' Lets the user choose export definitions from a list read from an INI file, runs each one's
' script against Access databases to fill a fresh GImportExport.mdb, and then passes the result to
' a disk, modem or network transmission. On load, parallel arrays of labels and script file names
' are read from GExport.ini, and the two list boxes move labels between the available and selected
' lists. Sending resets the export database and logs, builds a pipe-separated comment, and runs
' every selected script through Selected_Export. Selected_Export sends each command block to
' TreatSystem or TreatReq through the shared StrCmd, IndEgal and FileLog fields and a cached
' connection. TransmisionType must be set before the form loads, because both the title and the
' send path depend on it.
Imports System.IO
Imports System.Text
Imports System.Windows.Forms.DialogResult
Imports Microsoft.VisualBasic.Compatibility
Imports GBasic

Friend Class frmExport
	Inherits System.Windows.Forms.Form
	
	''' <summary>
	''' Message identifiers looked up in the export domain through MMessage.FindMessage. The values
	''' are passed as they are, so they must keep matching the stored message numbers rather than be
	''' renumbered.
	''' </summary>
	Private Enum Label
		EfrmExport = 0
		EmsgValidateTitle = 1
		EmsgValidate = 2
		EmsgExportTitle = 3
		EmsgExport1 = 4
		EmsgExport2 = 5
		EmsgBadExportTitle = 6
		EmsgBadExport = 7
		EmsgBadFileExport1 = 8
		EmsgBadFileExport2 = 9
		EmsgBadFileExport3 = 10
		EmsgBadParam = 11
		ElblExport = 12
		EcmdAdd = 13
		ECmdDelete = 14
        ElblTWDisk = 18
		ElblTWNetwork = 19
        ElblTWModem = 20
        ElblExportSelect = 21
        EGDNoConfig = 33
        EGDTitleConfig = 34
	End Enum
	
    
    ''' <summary>
    ''' Chooses both the title suffix in LoadMessage and the send path in cmdSend_Click. It is read
    ''' during Load, so it must be assigned before the form is shown.
    ''' </summary>
    Public TransmisionType As GDeclaration.ETypeWindow

    Private ConfigExp As New GBasic.GConfig
    ''' <summary>
    ''' Number of entries read from the INI section. LoadList offers indexes 0 to Nbr - 1.
    ''' </summary>
    Private Nbr As Short
    ''' <summary>
    ''' Display labels, parallel to tabright: tableft(j) is what the list boxes show, and
    ''' tabright(j) is the script file name for the same entry.
    ''' </summary>
    Private tableft() As String
    Private tabright() As String
    ''' <summary>
    ''' Connection reused by TreatReq across consecutive commands on the same database. It is
    ''' replaced when the target path changes and disposed in RAZ_Export and when the form closes.
    ''' </summary>
    Private MyEXPMDB As GMDBDAO ''Our mdb
    Private MyPath As String
    ''' <summary>
    ''' Path of the database MyEXPMDB is open on. Selected_Export clears it at the start, so the
    ''' first request of a run always opens a new connection.
    ''' </summary>
    Private MyPathSave As String
    ''' <summary>
    ''' Position of the first "=" in StrCmd. Selected_Export sets it before TreatSystem or TreatReq
    ''' split the command around it.
    ''' </summary>
    Private IndEgal As Short
    ''' <summary>
    ''' Command text accumulated from the lines of one script block and emptied after each block.
    ''' </summary>
    Private StrCmd As String
    Private LogFile As String
    ''' <summary>
    ''' Log writer for the script being run. TreatSystem and TreatReq append to it, and it is closed
    ''' after each script.
    ''' </summary>
    Private FileLog As StreamWriter
    Private ligne As String
    Private Modify As Boolean
    Private MsgBoxMess As String
    Private MsgBoxMessTitle As String
    ''' <summary>
    ''' Stays False while the controls are being built, so the SelectedIndexChanged handlers ignore
    ''' events raised before Load.
    ''' </summary>
    Private bComponentsLoaded As Boolean

    Private Sub cmdClose_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdClose.Click
        Me.Close()
    End Sub

	''' <summary>
	''' Locks the lists and buttons, resets the export database, builds the comment and runs the
	''' scripts, then transmits only if every script succeeded. The controls are never re-enabled
	''' because the form closes at the end in every case.
	''' </summary>
	Private Sub cmdSend_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdSend.Click
		Dim myAnswer As Boolean

		MDIMainWindow.Cursor = System.Windows.Forms.Cursors.WaitCursor
		Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
		' desactivation des objets pendant la construction
		ListExportIn.Enabled = False
		cmdSend.Enabled = False
		cmdAdd.Enabled = False
		cmdDelete.Enabled = False
		'Effacement de exporter.mdb
		myAnswer = RAZ_Export
		' Construction du commentaire
		MakeComment()
		' Selection de tous les mdb et mise a jour du comment par table
		myAnswer = Selected_Export
		' Vidage du mdb
		If myAnswer = True Then
			Select Case TransmisionType
				Case GDeclaration.ETypeWindow.ETWDisk
					' If no drive is chosen, myAnswer stays True, so nothing is zipped and no
					' error is shown. Otherwise the zip goes to the root of GB.Drive and carries
					' the SelectedExportComment built by MakeComment.
					If GTrans.ShowAndSaveRemovableDiskDrive Then
						'Compression du fichier d'export
						myAnswer = GTrans.ZipExport(GBasicGBGlobal_definst.GB.Drive & "GImportExport.zip", True, SelectedExportComment)
						'Affichage message
						If myAnswer = False Then
							MsgBoxMessTitle = MMessage.FindMessage(EUIDataDomain.EUIDDExport, Label.EmsgExportTitle)
							MsgBoxMess = MMessage.FindMessage(EUIDataDomain.EUIDDExport, Label.EmsgExport2)
							MsgBox(MsgBoxMess, MsgBoxStyle.Exclamation, MsgBoxMessTitle)
						Else
							MsgBoxMessTitle = MMessage.FindMessage(EUIDataDomain.EUIDDExport, Label.EmsgExportTitle)
							MsgBoxMess = MMessage.FindMessage(EUIDataDomain.EUIDDExport, Label.EmsgExport1)
							MsgBox(MsgBoxMess, MsgBoxStyle.OkOnly + MsgBoxStyle.Information, MsgBoxMessTitle)
						End If
					End If
				' Modem and network follow the same path. The cash desk list is loaded into the
				' dialog's CDLists first, and the dialog is shown only when that load succeeds.
				Case GDeclaration.ETypeWindow.ETWModem
					Dim F As frmSendingExport

					F = New frmSendingExport
					myAnswer = GTransmissionGTGlobal_definst.GT.GetGDCashDesks(UI.Company.Code, UI.CashDesk.Code, F.CDLists)
					If myAnswer Then
						With F
							.TWType = GDeclaration.ETypeWindow.ETWModem
							.ShowDialog()
						End With
					Else
						MsgBox(MMessage.FindMessage(EUIDataDomain.EUIDDUITransmission, 33), MsgBoxStyle.Exclamation, MMessage.FindMessage(EUIDataDomain.EUIDDUITransmission, 34) & "...")
					End If
				Case GDeclaration.ETypeWindow.ETWNetwork
					Dim F As frmSendingExport

					F = New frmSendingExport
					myAnswer = GTransmissionGTGlobal_definst.GT.GetGDCashDesks(UI.Company.Code, UI.CashDesk.Code, F.CDLists)
					If myAnswer Then
						With F
							.TWType = GDeclaration.ETypeWindow.ETWNetwork
							.ShowDialog()
						End With
					Else
						MsgBox(MMessage.FindMessage(EUIDataDomain.EUIDDUITransmission, 33), MsgBoxStyle.Exclamation, MMessage.FindMessage(EUIDataDomain.EUIDDUITransmission, 34) & "...")
					End If
			End Select
		End If
		MDIMainWindow.Cursor = System.Windows.Forms.Cursors.Default
		Me.Cursor = System.Windows.Forms.Cursors.Default
		' Covers a failed script run, zip or cash desk lookup. The details come from GT.Error,
		' which Selected_Export fills when reading a script throws.
		If Not myAnswer Then
            GUI.GErrorMessage.Display(GTransmissionGTGlobal_definst.GT.Error, True, "")
		End If
		Me.Close()
    End Sub

    ''' <summary>
    ''' Builds SelectedExportComment as version|company|season followed by one export code per
    ''' selected entry, in ListExportIn order, so two selections give "V|C|S|code1|code2". Each
    ''' label is mapped back to its file name by searching tableft for the matching index j.
    ''' </summary>
    Private Sub MakeComment()
        Dim i As Short
        Dim j As Short

        'now construct the file pretext
        SelectedExportComment = GBasicGBGlobal_definst.GB.GetVersionNumber & "|" & UI.Company.Code.Value & "|" & GBasicGBGlobal_definst.GB.ActiveSeasonCode

        For i = 0 To ListExportIn.Items.Count - 1
            For j = 0 To Nbr
                If VB6.GetItemString(ListExportIn, i) = tableft(j) Then
                    Exit For
                End If
            Next
            SelectedExportComment = SelectedExportComment & "|" & GetExportCodeFromFilename(tabright(j))
        Next
    End Sub

    Private Function RAZ_Export() As Boolean
        Dim myAnswer As Boolean

        ' A connection left over from an earlier run is released before its file may be deleted
        ' and replaced.
        If Not MyEXPMDB Is Nothing Then
            MyEXPMDB.Dispose()
        End If
        MyEXPMDB = Nothing
        'delete old one
        On Error Resume Next
        ' A missing file is not an error here: On Error Resume Next lets the delete fail silently
        ' before a blank copy is taken from modeldb.
        Kill(GBasicGBGlobal_definst.GB.G7Path & "\Model\PartialDataTransfer\GImportExport.mdb")
        On Error GoTo 0

        'copy new one
        myAnswer = GBasicGBGlobal_definst.GB.CopyFile(GBasicGBGlobal_definst.GB.G7Path & "\modeldb\GImportExport.mdb", GBasicGBGlobal_definst.GB.G7Path & "\Model\PartialDataTransfer\GImportExport.mdb", True)

        'delete all existing log files
        On Error Resume Next
        ' Clears the previous run's logs, since Selected_Export opens each log in append mode.
        Kill(GBasicGBGlobal_definst.GB.G7Path & "\Model\PartialDataTransfer\*.log")
        On Error GoTo 0

        ' Returns True whatever the copy result, so the outcome in cmdSend_Click depends on
        ' Selected_Export alone.
        Return True
    End Function

    ''' <summary>
    ''' Runs the script of each selected entry in list order and stops at the first entry that
    ''' fails. On success it stamps OwnerCompany in GImportExport.mdb with the company and the
    ''' active season.
    ''' </summary>
    Private Function Selected_Export() As Boolean
        Dim stream As StreamReader
        Dim myAnswer As Boolean

        Dim MyTmpPath As String
        Dim i As Short
        Dim j As Short
        Dim IndDot As Short
        Dim Cmt As Boolean
        Dim AnsiStr As New GBString

        MyPath = ""
        MyPathSave = ""
        myAnswer = True

        For i = 0 To ListExportIn.Items.Count - 1
            For j = 0 To Nbr
                If VB6.GetItemString(ListExportIn, i) = tableft(j) Then
                    Exit For
                End If
            Next
            ' The log name keeps the script name up to and including its first dot and then adds
            ' "log", so "Articles.txt" gives "Articles.log". With no dot, IndDot is 0 and the name
            ' is just "log".
            IndDot = InStr(1, tabright(j), ".")
            LogFile = GBasicGBGlobal_definst.GB.G7Path & "\Model\PartialDataTransfer\" & Mid(tabright(j), 1, IndDot) & "log"

            Try
                ' Opened in append mode with Unicode encoding. A failure to open is swallowed,
                ' leaving FileLog as it was.
                FileLog = New StreamWriter(LogFile, True, System.Text.Encoding.Unicode)
                FileLog.WriteLine(Now.ToShortDateString & " " & Now.ToShortTimeString)
            Catch ex As System.Exception
            End Try

            MyTmpPath = GBasicGBGlobal_definst.GB.G7Path & "\Model\PartialDataTransfer\" & tabright(j)

            ' Dir returns an empty string when the script file does not exist, which leads to the
            ' missing-file message.
            If Dir(MyTmpPath) <> "" Then
                Try
                    stream = New StreamReader(MyTmpPath, System.Text.Encoding.Unicode)

                    ' A script is a series of blocks. Each block is one or more command lines
                    ' ended by a line starting with "==", and the third character of that line
                    ' decides whether a failure is fatal.
                    While Not stream.EndOfStream
                        ligne = stream.ReadLine
                        'reading commands until an empty line
                        While Not (Mid(ligne, 1, 2) = "==")
                            'line by line search for comments (but "...+..." )
                            TreatComment(ligne)
                            ' Each non-empty line is checked by TreatMacros. On failure the
                            ' message is shown and the line is still added, but the block will not
                            ' run because myAnswer is now False.
                            If ligne <> "" Then
                                myAnswer = TreatMacros(ligne)
                                If Not myAnswer Then
                                    MsgBoxMessTitle = MMessage.FindMessage(EUIDataDomain.EUIDDExport, Label.EmsgBadExportTitle)
                                    MsgBoxMess = MMessage.FindMessage(EUIDataDomain.EUIDDExport, Label.EmsgBadParam) & " " & MyTmpPath
                                    MsgBox(MsgBoxMess, MsgBoxStyle.OkCancel, MsgBoxMessTitle)
                                End If
                                StrCmd = StrCmd & ligne
                            End If
                            ' The end of the file also ends a command.
                            If stream.EndOfStream Then Exit While
                            ligne = stream.ReadLine
                        End While

                        ' A separator such as "==+" marks the block as critical, so if it fails
                        ' the rest of the script is skipped.
                        If Mid(ligne, 3, 1) = "+" Then
                            Cmt = True
                        Else
                            Cmt = False
                        End If
                        ' Commands whose first four characters contain "SYST" in any case are file
                        ' operations. Everything else has the form "database=SQL".
                        If myAnswer And StrCmd <> "" Then
                            'Recherche du signe =
                            IndEgal = InStr(1, StrCmd, "=")
                            If InStr(1, UCase(Mid(StrCmd, 1, 4)), "SYST") Then
                                myAnswer = TreatSystem()
                            Else
                                myAnswer = TreatReq()
                            End If
                        End If
                        StrCmd = ""
                        ' Only a failed critical block leaves myAnswer False. Any other failure is
                        ' reset to True so later blocks still run. For example, a failing block
                        ' ended by "==" is logged and skipped, while the same block ended by "==+"
                        ' stops this entry and, through the Exit For below, the whole export.
                        If myAnswer = False And Cmt = True Then
                            Exit While
                        Else
                            myAnswer = True
                        End If
                    End While
                    stream.Close()
                Catch ex As Exception
                    ' Exceptions from reading or running the script land here. They fill GT.Error
                    ' for cmdSend_Click to display and mark this entry as failed.
                    myAnswer = False
                    GTransmissionGTGlobal_definst.GT.Error.InitWithString(ex.Message, GBasic.GDeclaration.EErrorLevel.ELError, "frmExport", "Selected_Export", MyTmpPath, "", 0, "")
                End Try

                FileLog.Flush()
                FileLog.Close()

                If myAnswer = False Then
                    MsgBoxMessTitle = MMessage.FindMessage(EUIDataDomain.EUIDDExport, Label.EmsgBadExportTitle)
                    MsgBoxMess = MMessage.FindMessage(EUIDataDomain.EUIDDExport, Label.EmsgBadExport) & " : " & tableft(j)
                    MsgBox(MsgBoxMess, MsgBoxStyle.OkOnly, MsgBoxMessTitle)
                Else
                End If
            Else
                MsgBoxMessTitle = MMessage.FindMessage(EUIDataDomain.EUIDDExport, Label.EmsgBadExportTitle)
                MsgBoxMess = MMessage.FindMessage(EUIDataDomain.EUIDDExport, Label.EmsgBadFileExport1) & " : " & tableft(j) & " (" & MyTmpPath & ")"
                MsgBox(MsgBoxMess, MsgBoxStyle.OkOnly, MsgBoxMessTitle)
            End If

            ' Stops at the first failed entry, so the entries after it are not run.
            If myAnswer = False Then
                Exit For
            End If
        Next

        ' Only after every entry succeeds is the ownership row replaced. The table is emptied and
        ' one row with the company code and active season is inserted, and the insert is skipped
        ' if the delete failed.
        If myAnswer Then
            MyPath = GBasicGBGlobal_definst.GB.G7Path & "\Model\PartialDataTransfer\GImportExport.mdb"

            Dim Connect As New GMDBDAO
            myAnswer = Connect.Init(MyPath)

            Dim sqlStr As String

            sqlStr = "DELETE FROM  OwnerCompany"
            myAnswer = Connect.ExecuteQuery(sqlStr)
            AnsiStr.Value = GBasicGBGlobal_definst.GB.ActiveSeasonCode
            sqlStr = "INSERT INTO OwnerCompany (CompanyCode, SeasonCode) VALUES (" & UI.Company.Code.VBtoSQL & "," & AnsiStr.VBtoSQL & ")"
            If myAnswer Then
                myAnswer = Connect.ExecuteQuery(sqlStr)
            End If
            Connect.Dispose()
        End If

        Return myAnswer
    End Function

    ''' <summary>
    ''' Handles a "SYST...=VERB args" command, where only KILL and COPY act; any other verb still
    ''' reconnects and reports success. GD's connection is dropped first, and any error jumps to
    ''' False1, which reconnects and logs the failure.
    ''' </summary>
    Private Function TreatSystem() As Boolean
        Dim ReturnValue As Boolean
        Dim IndEgal2 As Short
        Dim MyPath1 As String
        Dim MyPath2 As String

        On Error GoTo False1
        GDataGDGlobal_definst.GD.DisconnectDB()
        ' Keeps only the text after the "=", so "SYSTEM=KILL DBStock" becomes "KILL DBStock", and
        ' Mid from position 6 then gives "DBStock".
        StrCmd = Mid(StrCmd, IndEgal + 1, Len(StrCmd))
        Select Case UCase(Mid(StrCmd, 1, 4))
            Case "KILL"
                StrCmd = Mid(StrCmd, 6, Len(StrCmd))

                IndEgal2 = InStr(1, StrCmd, "\")
                ' A name whose first two characters are "DB" in any case is placed under GPath,
                ' and any other name under G7Path. ".mdb" is always added, so "DBStock" becomes
                ' GPath\DBStock.mdb.
                If InStr(1, UCase(Mid(StrCmd, 1, 2)), "DB") Then
                    Kill(GBasicGBGlobal_definst.GB.GPath & "\" & StrCmd & ".mdb")
                    FileLog.WriteLine("Kill " & GBasicGBGlobal_definst.GB.GPath & "\" & StrCmd & ".mdb")
                Else
                    Kill(GBasicGBGlobal_definst.GB.G7Path & "\" & StrCmd & ".mdb")
                    FileLog.WriteLine("Kill " & GBasicGBGlobal_definst.GB.G7Path & "\" & StrCmd & ".mdb")
                End If
            Case "COPY"
                StrCmd = Mid(StrCmd, 6, Len(StrCmd))

                ' COPY takes a source and a destination separated by the first space. For example,
                ' "COPY DBA Tmp\B" copies GPath\DBA.mdb to G7Path\Tmp\B.mdb.
                IndEgal2 = InStr(1, StrCmd, " ")
                MyPath1 = Mid(StrCmd, 1, IndEgal2 - 1) & ".mdb"
                MyPath2 = Mid(StrCmd, IndEgal2 + 1, Len(StrCmd)) & ".mdb"

                IndEgal2 = InStr(1, MyPath1, "\")
                If InStr(1, UCase(Mid(MyPath1, 1, 2)), "DB") Then
                    MyPath1 = GBasicGBGlobal_definst.GB.GPath & "\" & MyPath1
                Else
                    MyPath1 = GBasicGBGlobal_definst.GB.G7Path & "\" & MyPath1
                End If

                If InStr(1, UCase(Mid(MyPath2, 1, 2)), "DB") Then
                    MyPath2 = GBasicGBGlobal_definst.GB.GPath & "\" & MyPath2
                Else
                    MyPath2 = GBasicGBGlobal_definst.GB.G7Path & "\" & MyPath2
                End If

                FileCopy(MyPath1, MyPath2)
                FileLog.WriteLine("FileCopy " & MyPath1 & "," & MyPath2)
        End Select

        GDataGDGlobal_definst.GD.ConnectDB()
        ReturnValue = True
        ' "== Vrai" and "== Faux" record each command's outcome in the log, in the same form
        ' TreatReq uses.
        FileLog.WriteLine("== Vrai")
        Return ReturnValue

False1:
        GDataGDGlobal_definst.GD.ConnectDB()
        ReturnValue = False
        FileLog.WriteLine("== Faux")
        Return ReturnValue
    End Function

    ''' <summary>
    ''' Runs a "database=SQL" command. The part before the first "=" names the database, placed like
    ''' TreatSystem's names, and the rest is run as the query. For example, "DBStock=DELETE FROM T"
    ''' runs "DELETE FROM T" on GPath\DBStock.mdb.
    ''' </summary>
    Private Function TreatReq() As Boolean
        Dim ReturnValue As Boolean

        ReturnValue = True

        If InStr(1, UCase(Mid(StrCmd, 1, 2)), "DB") Then
            MyPath = GBasicGBGlobal_definst.GB.GPath & "\" & Mid(StrCmd, 1, IndEgal - 1) & ".mdb"
        Else
            MyPath = GBasicGBGlobal_definst.GB.G7Path & "\" & Mid(StrCmd, 1, IndEgal - 1) & ".mdb"
        End If

        ' The connection is reopened only when the target database changes, so consecutive
        ' commands on one database share a single MyEXPMDB.
        If MyPath <> MyPathSave Then
            If Not MyEXPMDB Is Nothing Then
                MyEXPMDB.Dispose()
            End If

            MyEXPMDB = New GMDBDAO
            ReturnValue = MyEXPMDB.Init(MyPath)
            MyPathSave = MyPath
        End If
        If ReturnValue = True Then
            ReturnValue = MyEXPMDB.ExecuteQuery(Mid(StrCmd, IndEgal + 1, Len(StrCmd)))
        End If
        ' The SQL is logged even when opening the database failed, followed by its outcome.
        FileLog.WriteLine(Mid(StrCmd, IndEgal + 1, Len(StrCmd)))
        If ReturnValue Then
            FileLog.WriteLine("== Vrai")
        Else
            FileLog.WriteLine("== Faux")
        End If
        Return ReturnValue
    End Function

    ''' <summary>
    ''' The Static local limits this setup to the first activation of this form instance, so coming
    ''' back to the form later keeps the user's selection.
    ''' </summary>
    Private Sub frmExport_Activated(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Activated
        Static bFormLoad As Boolean = True

        If bFormLoad Then
            bFormLoad = False
            ListExportOut.Focus()

            ' Add is enabled only when there is something to add. The selected list is still empty
            ' here, so Delete starts disabled.
            If ListExportOut.Items.Count Then
                ListExportOut.SetSelected(0, True)
                cmdAdd.Enabled = True
            Else
                cmdAdd.Enabled = False
            End If
            cmdDelete.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Sets bComponentsLoaded first so list changes are handled from now on. It then reads the
    ''' section named after the current language from GExport.ini into Nbr, tableft and tabright,
    ''' and fills the available list and the translated captions.
    ''' </summary>
    Private Sub frmExport_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Dim myAnswer As Boolean

        bComponentsLoaded = True
        ConfigExp.Init(GBasicGBGlobal_definst.GB.GLocalPath & "\localini\GExport.ini")
        myAnswer = ConfigExp.ReadSection(GBasicGBGlobal_definst.GB.Language, Nbr, tableft, tabright)

        gs_senderCompanycode = UI.Company.Code.Value

        Call LoadList()

        Call LoadMessage()
    End Sub

    Private Sub frmExport_Closed(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Closed
        If Not MyEXPMDB Is Nothing Then
            MyEXPMDB.Dispose()
        End If
    End Sub

    Private Sub LoadList()
        Dim Cpt As Short
        Dim s As String

        ' Chargement du tableau d'export
        For Cpt = 0 To Nbr - 1
            s = GetExportCodeFromFilename(tabright(Cpt))
            ' Entries whose export code is "CARD" are offered only to admin cashiers.
            If s = "CARD" And Not UI.Cashier.IsAdmin Then
                'do nothing
            Else
                ListExportOut.Items.Add(tableft(Cpt))
            End If
        Next Cpt

    End Sub

    ''' <summary>
    ''' Sets every caption from the message tables. The title suffix depends on TransmisionType, and
    ''' any other value leaves the base title unchanged.
    ''' </summary>
    Private Sub LoadMessage()
        Me.Text = MMessage.FindMessage(EUIDataDomain.EUIDDExport, Label.EfrmExport)
        Select Case TransmisionType
            Case GDeclaration.ETypeWindow.ETWDisk
                Me.Text = Me.Text & " - " & MMessage.FindMessage(EUIDataDomain.EUIDDExport, Label.ElblTWDisk)
            Case GDeclaration.ETypeWindow.ETWNetwork
                Me.Text = Me.Text & " - " & MMessage.FindMessage(EUIDataDomain.EUIDDExport, Label.ElblTWNetwork)
            Case GDeclaration.ETypeWindow.ETWModem
                Me.Text = Me.Text & " - " & MMessage.FindMessage(EUIDataDomain.EUIDDExport, Label.ElblTWModem)
        End Select
        lblExport.Text = MMessage.FindMessage(EUIDataDomain.EUIDDExport, Label.ElblExport)
        lblExportSelect.Text = MMessage.FindMessage(EUIDataDomain.EUIDDExport, Label.ElblExportSelect)
        cmdAdd.Text = MMessage.FindMessage(EUIDataDomain.EUIDDExport, Label.EcmdAdd)
        cmdDelete.Text = MMessage.FindMessage(EUIDataDomain.EUIDDExport, Label.ECmdDelete)
        cmdSend.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGGUIDSend)
        cmdClose.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGGUIDClose)
        cmdHelp.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGGUIDHelp)
    End Sub

	''' <summary>
	''' Moves every selected item back to the available list. i advances only when nothing is
	''' removed, because RemoveAt shifts the following items down. With items 0 and 1 selected, item
	''' 1 becomes item 0 and is checked again on the next pass.
	''' </summary>
	Private Sub CmdDelete_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdDelete.Click
		Dim myString As String
		Dim i As Short
		If ListExportIn.SelectedIndex <> -1 Then
			Do While i < ListExportIn.Items.Count
                If ListExportIn.GetSelected(i) Then
                    'Recuper valeur ajout
                    myString = VB6.GetItemString(ListExportIn, i)
                    'Suppression du tableau
                    ListExportIn.Items.RemoveAt(i)
                    'Ajout tableau
                    ListExportOut.Items.Add(myString)
                    'Modidfiation element courant
                Else
                    i = i + 1
                End If
            Loop
			'Pointeur sur 1ere entree
            ListExportOut.SetSelected(0, True)
			cmdAdd.Enabled = True
			' Clearing the selection and then reselecting the first remaining item keeps Delete in
			' step with whether anything is left to remove.
			ListExportIn.SelectedIndex = -1
			'Image du tableau avant modif
			ListExportIn.Refresh()
			If ListExportIn.Items.Count Then
                ListExportIn.SetSelected(0, True)
				cmdDelete.Enabled = True
			Else
				cmdDelete.Enabled = False
			End If
			' Records that the selection has been changed.
			Modify = True
		End If
	End Sub
	
	''' <summary>
	''' Mirrors CmdDelete_Click in the other direction, using the same index handling so consecutive
	''' selected items are not skipped.
	''' </summary>
	Private Sub cmdAdd_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdAdd.Click
		Dim myString As String
		Dim i As Short
		If ListExportOut.SelectedIndex <> -1 Then
			Do While i < ListExportOut.Items.Count
                If ListExportOut.GetSelected(i) Then
                    'Recuper valeur ajout
                    myString = VB6.GetItemString(ListExportOut, i)
                    'Suppression du tableau
                    ListExportOut.Items.RemoveAt(i)
                    'Ajout tableau
                    ListExportIn.Items.Add(myString)
                    'Modidfiation element courant
                Else
                    i = i + 1
                End If
            Loop
			'Pointeur sur 1ere entree
            ListExportIn.SetSelected(0, True)
			cmdDelete.Enabled = True
			ListExportOut.SelectedIndex = -1
			'Image du tableau avant modif
			ListExportOut.Refresh()
			If ListExportOut.Items.Count Then
                ListExportOut.SetSelected(0, True)
				cmdAdd.Enabled = True
			Else
				cmdAdd.Enabled = False
			End If
			Modify = True
		End If
	End Sub

    ''' <summary>
    ''' Add is enabled exactly when something is selected in the available list. Events are ignored
    ''' until Load has run.
    ''' </summary>
    Private Sub ListExportOut_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ListExportOut.SelectedIndexChanged
        If bComponentsLoaded = False Then
            Exit Sub
        End If
        If ListExportOut.SelectedIndex = -1 Then
            cmdAdd.Enabled = False
        Else
            cmdAdd.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Delete is enabled exactly when something is selected in the selected list, with the same
    ''' guard as above.
    ''' </summary>
    Private Sub ListExportIn_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ListExportIn.SelectedIndexChanged
        If bComponentsLoaded = False Then
            Exit Sub
        End If
        If ListExportIn.SelectedIndex = -1 Then
            cmdDelete.Enabled = False
        Else
            cmdDelete.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Double-clicking an item runs the same move as the Add button.
    ''' </summary>
    Private Sub ListExportOut_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ListExportOut.DoubleClick
        If ListExportOut.SelectedIndex <> -1 Then
            Me.cmdAdd.PerformClick()
        End If
    End Sub

    ''' <summary>
    ''' Double-clicking an item runs the same move as the Delete button.
    ''' </summary>
    Private Sub ListExportIn_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ListExportIn.DoubleClick
        If ListExportIn.SelectedIndex <> -1 Then
            Me.cmdDelete.PerformClick()
        End If
    End Sub
End Class
