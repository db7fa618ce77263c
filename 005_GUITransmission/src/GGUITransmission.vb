' Holds the shared UI state (company, cashier, cash desk, message database path, print picture
' name, list-return flag) and the startup sequence that fills it. It also has helpers that send
' errors and prompts both to the transmission log and, outside batch mode, to the screen. Init
' must run before the rest: it starts the GUI layer, opens the log, may restore missing databases
' from model copies, starts the data and transmission layers, reads the ini settings and opens the
' message database. Both display helpers log first, so a log entry exists even when batch mode
' hides the dialog.
Option Strict Off
Option Explicit On

Imports GTransmission.GDeclaration

Friend Class GGUITransmission

	' Module Level Variables
	''''''''''''''''''''''''
	' Application Dependent - Not Automatic
	Public Company As New GData.GCompany

	Public Cashier As New GData.GCashier
	Public CashDesk As New GData.GCashDesk
	Public MDataBaseName As String
	Public PictureName As String
	Public ReturnList As Boolean
	
	Public GCompany As String

  Private Const CGCOMPANY As String = "ADMIN"

  ''' <summary>
  ''' Formats the error currently held by the transmission layer as message, optional info in angle
  ''' brackets, system, number in parentheses, then class and method, e.g. "Disk full &lt;a.txt&gt;
  ''' IO (61) &lt;GFile&gt; &lt;Copy&gt;".
  ''' </summary>
  Public Sub LogError(Optional ByVal bWithDateHour As Boolean = True)
    Dim sErrorMessage As String

    With GTransmissionGTGlobal_definst.GT.Error
      sErrorMessage = .message.Message
      If .Info <> "" Then sErrorMessage = sErrorMessage & " <" & .Info & ">"
      sErrorMessage = sErrorMessage & " " & .System & " (" & .ErrNumber & ") <" & .Class & "> <" & .Method & ">"
    End With

    MyGTransmission.LogMessage(sErrorMessage, bWithDateHour, True)
  End Sub

  Public Sub DisplayErrorAndLog()
    LogError(True)
    ' The dialog shows when interactive, or in batch only when bBatchAlwaysDisplayError is set;
    ' the log entry is written in every case.
    If Not bBatchMode Or (bBatchMode And bBatchAlwaysDisplayError) Then
      GUI.GErrorMessage.Display(GTransmissionGTGlobal_definst.GT.Error, True, "")
    End If
  End Sub

  ''' <summary>
  ''' The prompt is always logged after a blank line; in batch mode no box appears and Cancel is
  ''' returned, so callers testing the result take their cancel path.
  ''' </summary>
  Public Function DisplayMsgBoxAndLog(ByVal Prompt As String,
                                      Optional ByVal Buttons As MsgBoxStyle = MsgBoxStyle.OkOnly + MsgBoxStyle.ApplicationModal,
                                      Optional ByVal Title As String = "") As MsgBoxResult
    MyGTransmission.LogSkipLine()
    MyGTransmission.LogMessage(Prompt, True, True)
    If Not bBatchMode Then
      ' An empty title selects the MsgBox call without a title argument, leaving the default
      ' caption.
      If Title <> "" Then
        DisplayMsgBoxAndLog = MsgBox(Prompt, Buttons, Title)
      Else
        DisplayMsgBoxAndLog = MsgBox(Prompt, Buttons)
      End If
    Else
      DisplayMsgBoxAndLog = MsgBoxResult.Cancel
    End If
  End Function

  ''' <summary>
  ''' Runs only when both the data path and the model path are set. A database missing or of zero
  ''' length under GPath\DB stops the scan after one message, then all six are copied from
  ''' G7Path\ModelDB, replacing those that were present too. Any runtime error jumps to
  ''' ErrorHandler.
  ''' </summary>
  Private Sub CheckDataBases()
    Dim bError As Boolean = False
    Dim sList As New GBasic.GCollectionString

    On Error GoTo ErrorHandler

    If GBasicGBGlobal_definst.GB.GPath = "" Or GBasicGBGlobal_definst.GB.G7Path = "" Then Exit Sub

    sList.Add("gdata.mdb")
    sList.Add("gsafe.mdb")
    sList.Add("gdcblock.mdb")
    sList.Add("GDCBedDay.mdb")
    sList.Add("GDCSector.mdb")
    sList.Add("GDCComm.mdb")

    'gdata.mdb is the first database - if it is not present load all databases
    Dim I As Short
    Dim sDataBaseName As String
    Dim sFileName As String
    Dim sModelFileName As String
    Dim bLoadFile As Boolean
    For I = 1 To sList.Count
      sDataBaseName = sList.Item(I)
      sFileName = GBasicGBGlobal_definst.GB.GPath & "\DB\" & sDataBaseName
      bLoadFile = False
      If Dir(sFileName, FileAttribute.Normal) = "" Then
        ' File not found
        bLoadFile = True
      Else
        ' A zero-length file is treated like a missing one.
        If FileLen(sFileName) = 0 Then bLoadFile = True
    End If
      If bLoadFile Then
        MsgBox("Le fichier <" & sFileName & "> est manquant !" & vbNewLine & _
            "Vous devez faire une réception de données générales par disquette")
        bError = True
        ' The first bad file is enough to trigger the full restore, so later files are not
        ' checked.
        Exit For
      End If
    Next

    'Error -we take copy of model databases
    If bError Then
      For I = 1 To sList.Count
        sDataBaseName = sList.Item(I)
        sFileName = GBasicGBGlobal_definst.GB.GPath & "\DB\" & sDataBaseName
        sModelFileName = GBasicGBGlobal_definst.GB.G7Path & "\ModelDB\" & sDataBaseName
        FileCopy(sModelFileName, sFileName)
      Next
    End If
    Exit Sub

    ErrorHandler:
    ' On failure sFileName still names the file being checked or copied, and any remaining copies
    ' are skipped.
    MsgBox("Impossible de trouver/restaurer le fichier <" & sFileName & ">" & vbNewLine & Err.Description)
  End Sub

  ''' <summary>
  ''' Returns True only when the GUI, data and transmission layers and the message database all
  ''' initialise; every other path unloads the splash (when shown) and returns False.
  ''' </summary>
  Public Function Init() As Boolean
    Dim ReturnListValue As Short
		
    If Not GUIGUIGlobal_definst.GU.Init() Then
      Return False
    End If

    MyGTransmission.InitLogFile(Not BatchCheckOnly)
    If bRecoverDataBases Then
      CheckDataBases()
    End If
    If Not bBatchMode Then
      GUIGUIGlobal_definst.GU.ShowSplash(GPLApplication.ApplicationEnum.eUnknown)
    End If

        If Not GDataGDGlobal_definst.GD.Init() Then
            'Do nothing
        ElseIf Not GTransmissionGTGlobal_definst.GT.Init() Then
            'Do nothing
        Else
            ' The company count is used as a Boolean: any nonzero count initialises GGC.
            If GDataGDGlobal_definst.GD.NumberOfCompany Then
                DallaBexGGCGlobal_definst.GGC.Init(False, "")
            End If

            ' Lecture du fichier d'initialisation GUITransmission.ini
            Config.Init(GBasicGBGlobal_definst.GB.GPath & "\ini\GUITransmission.ini")

            ' Lecture du nom de la .mdb de traduction
            Config.ReadString("Database", "Message", "Message\GMGUITransmission.mdb", MDataBaseName, False)
            ' The ini value is relative to G7Path, so the default gives
            ' G7Path\Message\GMGUITransmission.mdb.
            MDataBaseName = GBasicGBGlobal_definst.GB.G7Path & "\" & MDataBaseName

            If MMessage.Init(MDataBaseName) Then
                ' Lecture de la valeur du temps d'attente fin de liste
                Config.ReadInteger("Parameters", "ReturnList", 1, ReturnListValue)
                ' Only the value 1 sets ReturnList; a missing key defaults to 1 (True), while 0 or
                ' 2 give False.
                ReturnList = (ReturnListValue = 1)

                ' Lecture du nom du fichier bitmap pour le print
                If Not Config.ReadString("Parameters", "Picture", "", PictureName, False) Then
                    ' A failed read clears PictureName rather than keeping any earlier value.
                    PictureName = ""
                End If

                ' Lecture du nom du fichier aide
                Dim cHelpFileName As String = String.Empty
                Call Config.ReadString("Help", "HelpFile", "GUITransmission.chm", cHelpFileName, False)
                MHelp.FileName = GBasicGBGlobal_definst.GB.GHelpPath & "\" & cHelpFileName
                If Not bBatchMode Then
                    GUIGUIGlobal_definst.GU.UnloadSplash()
                End If
                ' GCompany is set to the ADMIN constant only on full success.
                GCompany = CGCOMPANY
                Return True
            End If
        End If

        If Not bBatchMode Then
            GUIGUIGlobal_definst.GU.UnloadSplash()
        End If

        Return False

    End Function

End Class
