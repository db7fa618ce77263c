' Runs data transmissions between this cash desk and others, for both interactive and batch use.
' LoadTransmissionModels fills TransmissionModels from .ini model files plus three hidden pseudo
' models, sorted for menus. DoTransmission resolves a model code through SetCurrentTransmission,
' which stores the model, direction and mode in shared fields. It then hands off to special
' handlers for cash states, partial accounts and partial invoices, or to the disk, local, network
' and validation routines. Those routines read the shared fields to build log lines and result
' messages, so SetCurrentTransmission (or SendFilesToMultipleCD, which sets them directly) must
' run first. Other helpers receive cash-state files, zip and unzip the partial-transfer database,
' and store the removable drive choice.
Option Strict Off
Option Explicit On

''' <summary>
''' Holds the current transmission state between calls, so a maintainer must keep CurrentModel,
''' nCurrentDir and nCurrentMode consistent before any result or log message is built.
''' </summary>
Friend Class GTransGlobal
    ''' <summary>
    ''' Message numbers in the transmission message domain, passed to FindMsg. The gaps between
    ''' values are numbers this class never asks for.
    ''' </summary>
    Private Enum ETransLabel
        ETLSending = 0
        ETLReceiving = 1
        ETLModeDisk = 2
        ETLModeNetworkModem = 3
        ETLModeLocal = 4
        ELUnknownModel = 7
        ELSendOK = 8
        ELReceiveOK = 9
        ELFailure = 13
        ELSuccess = 14
        ELCashDesk = 15
        ELTransmission = 16
        ELerrDescription = 17
        ELCompressing = 18
        ELTransfering = 19
        ELstbSending = 21
        ELstbReceiving = 22
        ELAlreadyLoadedModel = 24

        ELNothingToSend = 30
        EmsgPartAccountOK = 34
        EmsgPartInvoiceOK = 35
        ELPreparing = 37
        ETLValidating = 38
        ELstbValidating = 39
        ELValidateOK = 40
        ELNotAvailableForMail = 41


        EReceiveADTitle = 42
        EReceptionToADOk1 = 43
        EReceptionToADOk2 = 44
        EReceiveADWrongCashDesk = 45
        ETrCpt = 46
        ETrCpt2 = 47
        EReceiveADFrom = 48
        EReceiveADWrongSeason = 49
        AskDeleteBadAD = 50
        EUnknownFileCommandLine = 51
        EImpossibleOnThisCashDesk = 52

    End Enum

    ''' <summary>
    ''' Keyed by model code. LoadTransmissionModels replaces it with a new, sorted collection, so it
    ''' must not be held across a reload.
    ''' </summary>
    Public TransmissionModels As New GTransmission.GCollectionGTransmissionModel
    ''' <summary>
    ''' Model picked by SetCurrentTransmission; Nothing after a lookup for an unknown code.
    ''' GetLabel*, BuildMsgLog and BuildMsgTitle dereference it.
    ''' </summary>
    Dim CurrentModel As GTransmission.GTransmissionModel
    ''' <summary>
    ''' Direction of the current run. GetLabelDir and GetLabelTransmissionOK read it to choose
    ''' message numbers.
    ''' </summary>
    Dim nCurrentDir As GTransmission.GDeclaration.ETransDir
    Dim nCurrentMode As GTransmission.GDeclaration.ETransMode

    ''' <summary>
    ''' Bit flag tested against the numeric Status of a supervision file: only files with this bit
    ''' set are refreshed by CheckSCashStates.
    ''' </summary>
    Private Const STATUS_IS_TRANS As Short = 4

    ''' <summary>
    ''' Shared lookup of a transmission-domain message by its ETransLabel number.
    ''' </summary>
    Private Shared Function FindMsg(ByVal num As ETransLabel) As String
        FindMsg = GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDTrans, num)
    End Function

    ''' <summary>
    ''' Writes to the second status bar panel index of the main window. It does nothing in batch
    ''' mode, where that window is not touched.
    ''' </summary>
    Public Sub DisplayInStatusBar(ByVal msg As String)
        If GGlobal.bBatchMode Then Exit Sub
        GGlobal.MDIMainWindow.MyStatusBar.State(1, msg)
    End Sub

    ''' <summary>
    ''' Cursor changes are skipped in batch mode. Callers pair this with ShowMouseCursorDefault,
    ''' which DoTransmission calls at its end for standard models.
    ''' </summary>
    Public Sub ShowMouseCursorWait()
        If GGlobal.bBatchMode Then Exit Sub
        GGlobal.MDIMainWindow.Cursor = System.Windows.Forms.Cursors.WaitCursor
    End Sub

    Public Sub ShowMouseCursorDefault()
        If GGlobal.bBatchMode Then Exit Sub
        GGlobal.MDIMainWindow.Cursor = System.Windows.Forms.Cursors.Default
    End Sub

    ''' <summary>
    ''' Modem links are refused: the user gets a critical box, and the shared error object gets the
    ''' same text. The function result is never assigned, so every caller sees False and takes its
    ''' failure path for a destination configured as modem.
    ''' </summary>
    Public Function ConnectModem(ByVal strDest As String, ByVal TC As GTransmission.GTransmissionConfig) As Boolean
        Dim message As String
        message = "Les connections par Modem (RAS) ne sont plus supportés depuis la V17"
        MsgBox(message, vbCritical)
        ' Fills GT.Error so that DisplayResultAndLog or DoLogMulti can show and log the reason
        ' afterwards.
        GTransmissionGTGlobal_definst.GT.Error.InitWithString(message, GBasic.GDeclaration.EErrorLevel.ELError, "GTransGlobal", "ConnectModem", "", "", 0, "")
    End Function

    ''' <summary>
    ''' Kept as the pair of ConnectModem; every network routine calls it in its cleanup, so it must
    ''' stay harmless when no connection was made.
    ''' </summary>
    Public Sub DisconnectModem()
        'Rien pour le moment
    End Sub

    ''' <summary>
    ''' Loads every *.ini model in one folder. It sets per-code permission codes and labels, strips
    ''' the first menu accelerator from the display label, and adds the model unless its code is
    ''' already present. It is called first for the system folder and then for the user folder, so a
    ''' user model reusing a system code is reported and dropped, and the system model is kept.
    ''' </summary>
    Private Sub LoadModelsInDirectory(ByVal strPath As String, ByVal bUserModel As Boolean)
        Dim FName As String
        Dim M As GTransmission.GTransmissionModel
        Dim LModel As GDeclaration.ELabelModel
        Dim strLabel As String
        Dim pos As Integer

        ' Dir with a pattern starts the enumeration, and the argument-less Dir() at the loop end
        ' continues it. No other Dir call may run inside the loop, or the enumeration would
        ' restart.
        FName = Dir(strPath & "\*.ini")
        Do While FName <> ""
            M = New GTransmission.GTransmissionModel
            ' A model that fails Init is reported through DisplayErrorAndLog and skipped; the loop
            ' goes on with the next file.
            If M.Init(strPath & "\" & FName, GGlobal.UI.Company.Code.Value) Then

                ' Every branch assigns LModel, so a value left from the previous file cannot leak
                ' into this one. The #GD model is hidden from menus. The #SUP model gets a send
                ' permission code only, and #SUPB and #PHIC get no permission codes here.
                Select Case M.Code
                    Case "#GD"
                        LModel = GDeclaration.ELabelModel.ELModelGD
                        M.Hide = True
                    Case "#GART"
                        LModel = GDeclaration.ELabelModel.ELModelGArticle
                        M.CodeAuthorizeSend = "STSendArticle"
                        M.CodeAuthorizeRecv = "STReceptArticle"
                    Case "#PHOT"
                        LModel = GDeclaration.ELabelModel.ELModelPhotoControl
                        M.CodeAuthorizeSend = "STSendPhoto"
                        M.CodeAuthorizeRecv = "STRecvPhoto"
                    Case "#CLI"
                        LModel = GDeclaration.ELabelModel.ELModelClient
                        M.CodeAuthorizeSend = "STSendClient"
                        M.CodeAuthorizeRecv = "STRecvClient"
                    Case "#CLIP"
                        LModel = GDeclaration.ELabelModel.ELModelClientAndPhotos
                        M.CodeAuthorizeSend = "STSendClientAndPhoto"
                        M.CodeAuthorizeRecv = "STRecvClientAndPhoto"
                    Case "#SUP"
                        LModel = GDeclaration.ELabelModel.ELModelSupervision
                        M.CodeAuthorizeSend = "STSendSupervFiles"
                    Case "#SUPB"
                        LModel = GDeclaration.ELabelModel.ELModelSuperv_SkiBadge
                    Case "#PHIC"
                        LModel = GDeclaration.ELabelModel.ELModelPhotoInfoComp
                    Case Else
                        LModel = GDeclaration.ELabelModel.None
                End Select
                ' A known code's label is taken from the models message domain, but only when that
                ' message is non-empty; otherwise the label from the .ini file stays.
                If LModel >= 0 Then
                    strLabel = GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDModels, LModel)
                    If strLabel <> "" Then ' Label for AD Trans
                        M.Label = strLabel
                    End If
                End If
                ' MenuLabel keeps the label with its "&" accelerator marker. For non-user models
                ' other than #GD, Label then loses its first "&", for example "&Clients" becomes
                ' "Clients"; any later "&" stays.
                M.MenuLabel = M.Label
                'Remove &
                If Not bUserModel And M.Code <> "#GD" Then
                    pos = InStr(M.Label, "&")
                    If pos Then
                        M.Label = Left(M.Label, pos - 1) & Mid(M.Label, pos + 1)
                    End If
                End If

                M.bUserModel = bUserModel

                ' ExistItem is checked first so that Add is never asked to store a second model
                ' under the same code key.
                If TransmissionModels.ExistItem(M.Code) Then
                    GGlobal.UI.DisplayMsgBoxAndLog(FindMsg(ETransLabel.ELAlreadyLoadedModel) & " : " & M.Code, MsgBoxStyle.OkOnly, "")
                Else
                    TransmissionModels.Add(M, M.Code, Nothing, Nothing)
                End If
            Else
                GGlobal.UI.DisplayErrorAndLog()
            End If
            ' Continues the Dir enumeration started above; an empty string ends the loop.
            FName = Dir()
        Loop

    End Sub

    ''' <summary>
    ''' Builds the full model list and then reorders it by an insertion sort into a new collection.
    ''' Order is MenuIndex ascending and then Label ascending. Each model goes before the first
    ''' already-placed model with a larger MenuIndex, or with an equal MenuIndex and a larger Label;
    ''' with no such model it is appended. Example: placed MenuIndex values 1, 3 and a new model
    ''' with 2 goes at position 2, giving 1, 2, 3. Models with an equal index and label keep their
    ''' load order.
    ''' </summary>
    Public Sub LoadTransmissionModels()
        Dim NewModels As New GTransmission.GCollectionGTransmissionModel
        Dim i As Integer
        Dim M, CurrentM As GTransmission.GTransmissionModel
        Dim bInserted As Boolean

        'Load Models from the g7 Model directory
        LoadModelsInDirectory(GBasicGBGlobal_definst.GB.G7Path & "\Model\DataTransfer", False)

        'Load Models from the local user directory
        LoadModelsInDirectory(GBasicGBGlobal_definst.GB.GLocalPath & "\Transmission\UserModel", True)

        ' Pseudo models have no .ini file. DoTransmission recognises these three codes and routes
        ' them to dedicated cash state, partial account and partial invoice handlers.
        LoadPseudoModel("#CASH", GDeclaration.ELabelModel.ELCashStates)
        LoadPseudoModel("#COMP", GDeclaration.ELabelModel.ELModelPartAccount)
        LoadPseudoModel("#FACT", GDeclaration.ELabelModel.ELModelPartInvoice)

        For Each CurrentM In TransmissionModels
            bInserted = False
            For i = 1 To NewModels.Count
                M = NewModels.Item(i)
                ' String "<" on Label follows Visual Basic's Option Compare setting for this file,
                ' which is not stated here and so is binary by default.
                If (CurrentM.MenuIndex < M.MenuIndex) Or ((CurrentM.MenuIndex = M.MenuIndex) And (CurrentM.Label < M.Label)) Then
                    NewModels.Add(CurrentM, CurrentM.Code, i, Nothing)
                    bInserted = True
                    Exit For
                End If
            Next i
            If Not bInserted Then
                NewModels.Add(CurrentM, CurrentM.Code, Nothing, Nothing)
            End If
        Next CurrentM
        ' The sorted collection replaces the old one; any reference taken before the reload still
        ' points at the unsorted collection.
        TransmissionModels = NewModels
    End Sub

    ''' <summary>
    ''' Creates a hidden model that carries only a code and a label from the models message domain.
    ''' That is enough for FindItem and for the titles and log lines built from CurrentModel.Label.
    ''' </summary>
    Private Sub LoadPseudoModel(ByVal Code As String, _
                                ByVal NumLabel As GDeclaration.ELabelModel)
        Dim PseudoModel As New GTransmission.GTransmissionModel
        With PseudoModel
            .Code = Code
            .Label = GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDModels, NumLabel)
            .Hide = True
        End With
        TransmissionModels.Add(PseudoModel, PseudoModel.Code, Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' The direction and mode are stored even when the code is unknown. In that case CurrentModel
    ''' becomes Nothing and the function returns its default, False. Callers must stop on False,
    ''' because the label helpers would then dereference Nothing.
    ''' </summary>
    Public Function SetCurrentTransmission(ByVal strModel As String, ByVal nDir As GTransmission.GDeclaration.ETransDir, ByVal nMode As GTransmission.GDeclaration.ETransMode) As Boolean
        nCurrentDir = nDir
        nCurrentMode = nMode
        CurrentModel = TransmissionModels.FindItem(strModel)
        If CurrentModel Is Nothing Then Exit Function
        SetCurrentTransmission = True
    End Function

    ''' <summary>
    ''' Entry point for one transmission. The three pseudo codes have their own send and receive
    ''' paths and return early, so the cursor and status bar clean-up at the end runs only for
    ''' standard models. A pseudo code with the validate direction falls through to the standard
    ''' validation path. Otherwise the route is: validate direction first, then local import mode,
    ''' then disk mode, then network mode split by the model's Direction setting.
    ''' </summary>
    Public Sub DoTransmission(ByVal strModel As String, _
                               ByVal nDir As GTransmission.GDeclaration.ETransDir, _
                               ByVal nMode As GTransmission.GDeclaration.ETransMode, _
                               Optional ByVal CashDesks As GBasic.GCollectionString = Nothing, _
                               Optional ByVal CashStates As GSale.GCollectionGSCashState = Nothing)
        Dim DatesPTD As GTransmission.GPartialTransDate
        Dim BeginDate, EndDate As GBasic.GBDate
        Dim bOK As Boolean

        'Set Current Transmission
        If Not SetCurrentTransmission(strModel, nDir, nMode) Then
            ' An unknown code is reported and logged; no shared error is set, and
            ' DisplayResultAndLog is not called because CurrentModel is Nothing.
            GGlobal.UI.DisplayMsgBoxAndLog(FindMsg(ETransLabel.ELUnknownModel) & " <" & strModel & ">", MsgBoxStyle.OkOnly, "")
            Exit Sub
        End If
        'Special Transfer for partial cash states
        If strModel = "#CASH" Then
            ' Cash states can only be sent; a reception request returns without any message.
            If nDir = GTransmission.GDeclaration.ETransDir.ETransDirReception Then
                Exit Sub
            ElseIf (CashStates Is Nothing OrElse CashStates.Count = 0) Then
                ' With no cash states supplied, they are loaded and offered for selection. A count
                ' of zero or less aborts with a logged failure.
                GGlobal.MSendAD.LoadCashState()
                If GGlobal.MSendAD.SelectCashStates(True) <= 0 Then
                    GTransmissionGTGlobal_definst.GT.Error.Init(GGlobal.MMessage, 22, 30, GBasic.GDeclaration.EErrorLevel.ELError, "GTransGlobal", "DoTransmission", "", "", 0, "")
                    DisplayResultAndLog(False)
                    Exit Sub
                End If
            Else
                GGlobal.MSendAD.SetSCashStatesToSend(CashStates)
            End If
            Call GGlobal.MSendAD.SendAD(nMode)
            Exit Sub
            'Special Transmission for partial accounts
        ElseIf strModel = "#COMP" Then
            ' Partial accounts: reception imports them. Sending first looks up the stored partial
            ' transmission dates for accounting export, then exports the range between the begin
            ' and end dates derived from them. bOK is not shown to the user here.
            If nDir = GTransmission.GDeclaration.ETransDir.ETransDirReception Then
                bOK = GGlobal.MRecvPA.ImportPartialAccount(nMode)
                Exit Sub
            ElseIf nDir = GTransmission.GDeclaration.ETransDir.ETransDirSend Then
                DatesPTD = New GTransmission.GPartialTransDate
                ' FindPartialTransDate fills DatesPTD, and GetDatesFromPTD fills the two date
                ' objects passed in; all three are then handed to the export.
                GTransmissionGTGlobal_definst.GT.FindPartialTransDate(UI.Company.Code, GTransmission.GDeclaration.ETypeOfTransmission.ETAccountingExport, DatesPTD)
                BeginDate = New GBasic.GBDate
                EndDate = New GBasic.GBDate
                GTransmissionGTGlobal_definst.GT.GetDatesFromPTD(UI.Company.Code, GTransmission.GDeclaration.ETypeOfTransmission.ETAccountingExport, BeginDate, EndDate)
                bOK = GGlobal.MSendPA.ExportPartialAccount(nMode, BeginDate, EndDate, DatesPTD)
                Exit Sub
            End If
            'Special Transmission for partial invoices
        ElseIf strModel = "#FACT" Then
            If nDir = GTransmission.GDeclaration.ETransDir.ETransDirReception Then
                bOK = GGlobal.MRecvPI.ImportPartialInvoice(nMode)
                Exit Sub
            ElseIf nDir = GTransmission.GDeclaration.ETransDir.ETransDirSend Then
                DatesPTD = New GTransmission.GPartialTransDate
                GTransmissionGTGlobal_definst.GT.FindPartialTransDate(UI.Company.Code, GTransmission.GDeclaration.ETypeOfTransmission.INVOICE_DETAIL, DatesPTD)
                BeginDate = New GBasic.GBDate
                EndDate = New GBasic.GBDate
                GTransmissionGTGlobal_definst.GT.GetDatesFromPTD(UI.Company.Code, GTransmission.GDeclaration.ETypeOfTransmission.INVOICE_DETAIL, BeginDate, EndDate)
                bOK = GGlobal.MSendPI.ExportPartialInvoice(nMode, BeginDate, EndDate, DatesPTD)
                Exit Sub
            End If
        End If
        'Standard Models
        If nDir = GTransmission.GDeclaration.ETransDir.ETDirValidate Then
            ' Validation ignores the mode and only prepares the model's indirect package.
            DoValidation()
            'There are only two directions : send and receive
        ElseIf nMode = GTransmission.GDeclaration.ETransMode.ETModeLocImport Then
            ' Local import is checked before disk and network, so it handles both directions.
            DoReceiveLocal()
        ElseIf nMode = GTransmission.GDeclaration.ETransMode.ETransModeDisk Then
            If nDir = GTransmission.GDeclaration.ETransDir.ETransDirReception Then
                DoReceiveDisk()
            Else
                DoSendDisk()
            End If
        ElseIf nMode = GTransmission.GDeclaration.ETransMode.ETransModeNetwork Then
            If nDir = GTransmission.GDeclaration.ETransDir.ETransDirReception Then
                Select Case CurrentModel.Direction
                    Case GTransmission.GTransmissionModel.ETransmissionDirection.ETSendReceiveMaster
                        If GGlobal.BatchCheckOnly Then
                            DoCheckGD()
                        Else
                            Call DoReceiveNetworkFromMasterGD()
                        End If
                    Case GTransmission.GTransmissionModel.ETransmissionDirection.ETSendNetwork
                        'NO OP
                    Case GTransmission.GTransmissionModel.ETransmissionDirection.ETSendReceiveAD
                        'NO OP
                End Select
            Else
                Select Case CurrentModel.Direction
                    Case GTransmission.GTransmissionModel.ETransmissionDirection.ETSendReceiveMaster, GTransmission.GTransmissionModel.ETransmissionDirection.ETSendNetwork
                        ' Not has lower precedence than "=" in Visual Basic, so the first test
                        ' reads as Not (bBatchMode = False), which is bBatchMode itself. Batch
                        ' mode or an explicit cash desk list sends directly. An interactive run
                        ' without a list opens the multi-send form instead and skips the clean-up
                        ' below.
                        If (Not GGlobal.bBatchMode = False) Or (Not CashDesks Is Nothing) Then
                            DoSendNetworkToMultipleCD(CashDesks)
                        Else
                            ' The form is given the current model through Init, and DoTransmission
                            ' returns at once.
                            Dim frm As New frmSendingMulti
                            frm.Init(CurrentModel)
                            Exit Sub
                        End If
                    Case GTransmission.GTransmissionModel.ETransmissionDirection.ETSendReceiveAD
                        ' For the #SUP model, supervision files are refreshed from the cash state
                        ' records before they are sent to the export master.
                        If strModel = "#SUP" Then CheckSCashStates()
                        Call DoSendNetworkToMasterAD()
                End Select
            End If
        End If
        'Clean
        ShowMouseCursorDefault()
        ' An empty message clears the status bar panel after any standard transmission path.
        DisplayInStatusBar("")
    End Sub

    ''' <summary>
    ''' Picks the running-direction text. A direction not listed leaves LabelNum at 0, which is
    ''' ETLSending.
    ''' </summary>
    Private Function GetLabelDir() As String
        Dim LabelNum As ETransLabel
        Select Case nCurrentDir
            Case GTransmission.GDeclaration.ETransDir.ETransDirReception
                LabelNum = ETransLabel.ETLReceiving
            Case GTransmission.GDeclaration.ETransDir.ETransDirSend
                LabelNum = ETransLabel.ETLSending
            Case GTransmission.GDeclaration.ETransDir.ETDirValidate
                LabelNum = ETransLabel.ETLValidating
        End Select
        GetLabelDir = FindMsg(LabelNum)
    End Function

    Private Function GetLabelTransmissionOK() As String
        Dim LabelNum As ETransLabel
        Select Case nCurrentDir
            Case GTransmission.GDeclaration.ETransDir.ETransDirReception
                LabelNum = ETransLabel.ELReceiveOK
            Case GTransmission.GDeclaration.ETransDir.ETransDirSend
                LabelNum = ETransLabel.ELSendOK
            Case GTransmission.GDeclaration.ETransDir.ETDirValidate
                LabelNum = ETransLabel.ELValidateOK
        End Select
        GetLabelTransmissionOK = FindMsg(LabelNum)
    End Function

    Private Function GetLabelMode() As String
        Dim LabelNum As ETransLabel
        Select Case nCurrentMode
            Case GTransmission.GDeclaration.ETransMode.ETransModeDisk
                LabelNum = ETransLabel.ETLModeDisk
            Case GTransmission.GDeclaration.ETransMode.ETransModeNetwork
                LabelNum = ETransLabel.ETLModeNetworkModem
            Case GTransmission.GDeclaration.ETransMode.ETModeLocImport
                LabelNum = ETransLabel.ETLModeLocal
        End Select
        GetLabelMode = FindMsg(LabelNum)
    End Function
    Private Function GetLabelStatus(ByVal bOK As Boolean) As String
        If bOK Then
            GetLabelStatus = FindMsg(ETransLabel.ELSuccess)
        Else
            GetLabelStatus = FindMsg(ETransLabel.ELFailure)
        End If
    End Function
    ''' <summary>
    ''' Log line format: direction text, model label in angle brackets, then the mode text, for
    ''' example "Sending &lt;Clients&gt; Disk".
    ''' </summary>
    Private Function BuildMsgLog() As String
        BuildMsgLog = GetLabelDir() & " <" & CurrentModel.Label & "> " & GetLabelMode()
    End Function
    Private Function BuildMsgTitle() As String
        BuildMsgTitle = GetLabelDir() & " <" & CurrentModel.Label & ">"
    End Function
    ''' <summary>
    ''' Logs the outcome line and then chooses how to show it. Success shows a modal OK box, except
    ''' in batch mode unless bBatchAlwaysDisplayResult is set. Failure shows a critical box with the
    ''' shared error text when bBatchAlwaysDisplayError is set, even interactively. Otherwise it
    ''' shows the standard error dialog in interactive mode only; batch failures are only logged.
    ''' </summary>
    Public Sub DisplayResultAndLog(ByVal bOK As Boolean)
        MyGTransmission.LogSkipLine()
        MyGTransmission.LogMessage(BuildMsgLog & " : " & GetLabelStatus(bOK), True, True)
        ' On failure the shared error is also written to the log.
        If Not bOK Then
            GGlobal.UI.LogError(True)
        End If
        If bOK Then
            If (Not GGlobal.bBatchMode) Or bBatchAlwaysDisplayResult Then
                MsgBox(GetLabelTransmissionOK, vbInformation + vbSystemModal, BuildMsgTitle())
            End If
        ElseIf bBatchAlwaysDisplayError Then
            ' The box text is the log line, the status word, a line break and the message held in
            ' GT.Error; the title is the transmission application title.
            MsgBox(BuildMsgLog() & " : " & _
                   GetLabelStatus(bOK) & vbCrLf & _
                   GTransmissionGTGlobal_definst.GT.Error.message.Message, _
                   vbCritical + vbSystemModal, _
                   GGPLApplication_definst.GetApplicationTitle(GPLApplication.ApplicationEnum.ETransmission))
        ElseIf Not GGlobal.bBatchMode Then
            ' The error dialog reads the same shared error object that the failing step filled in.
            GUI.GErrorMessage.Display(GTransmissionGTGlobal_definst.GT.Error, True, "")
        End If
    End Sub
    ''' <summary>
    ''' Appends one cash desk result to the tab-separated table in strMess, passed ByRef so that the
    ''' caller collects all rows, and writes the row to the log. Example: "CD01" then a tab then the
    ''' success word. A failure row gets two more tabs and the error message, plus " (info)" when
    ''' GT.Error.Info is non-empty.
    ''' </summary>
    Private Sub DoLogMulti(ByVal strCDCode As String, ByVal bOK As Boolean, ByRef strMess As String)
        Dim strMsg As String, strError As String
        Dim eTrLabel As ETransLabel
        If bOK Then
            eTrLabel = ETransLabel.ELSuccess
        Else
            eTrLabel = ETransLabel.ELFailure
        End If
        strMsg = strCDCode & vbTab & FindMsg(eTrLabel)
        strMess = strMess & vbCrLf & strMsg
        If bOK Then
            MyGTransmission.LogMessage(strMsg, False, True)
        Else
            ' The error text comes from the shared error object, so it reflects the last failing
            ' call before this one.
            strError = GTransmissionGTGlobal_definst.GT.Error.message.Message
            If GTransmissionGTGlobal_definst.GT.Error.Info <> "" Then
                strError = strError & " (" & GTransmissionGTGlobal_definst.GT.Error.Info & ")"
            End If
            strMess = strMess & vbTab & vbTab & strError
            MyGTransmission.LogMessage(strMsg & vbTab, False, False)
            GGlobal.UI.LogError(False)
        End If
    End Sub

    ''' <summary>
    ''' Sends the current model over the network to a list of cash desks, one session per desk. The
    ''' summary counts successes against the list size.
    ''' </summary>
    Private Sub DoSendNetworkToMultipleCD(ByVal CashDesks As GBasic.GCollectionString)
        Dim nSend As Integer
        Dim Conf As New GTransmission.GTransmissionConfig
        Dim CD As New GData.GCashDesk
        Dim strMsgT As String, strMess As String
        Dim CDC As String
        Dim bOK As Boolean
        Dim bSearchFiles As Boolean
        Dim colCD As New GTransmission.GCollectionGCashDeskList

        ' The list must exist for the count checks and the loop below.
        If CashDesks Is Nothing Then CashDesks = New GBasic.GCollectionString
        ' Desks are looked up only in batch mode with an empty list. ETSendNetwork models go to
        ' every configured cash desk, and other models to the GD cash desks of the current desk.
        ' Interactive runs, or runs with a given list, use the list as it is.
        If Not bBatchMode OrElse CashDesks.Count > 0 Then
            GoTo search_config
        End If
        If CurrentModel.Direction = GTransmission.GTransmissionModel.ETransmissionDirection.ETSendNetwork Then
            bOK = GTransmissionGTGlobal_definst.GT.GetAllConfiguredCashDesks(UI.Company.Code, UI.CashDesk.Code, colCD)
        Else
            bOK = GTransmissionGTGlobal_definst.GT.GetGDCashDesks(UI.Company.Code, UI.CashDesk.Code, colCD)
        End If
        If Not bOK Then
            Call DisplayResultAndLog(False)
            Exit Sub
        End If
        For Each gcd As GTransmission.GCashDeskList In colCD
            CashDesks.Add(gcd.CashDeskCode.Value, Nothing, Nothing, Nothing)
        Next gcd
' The model's local files are searched before any connection is made; if none are found the run
' fails as a whole.
search_config:
        bOK = CurrentModel.SearchLocalFiles
        If Not bOK Then
            DisplayResultAndLog(False)
            Exit Sub
        End If
        'LOG
        MyGTransmission.LogSkipLine()
        MyGTransmission.LogMessage(Me.BuildMsgLog(), True, True)
        strMess = FindMsg(ETransLabel.ELCashDesk) & vbTab & FindMsg(ETransLabel.ELTransmission) & vbTab & FindMsg(ETransLabel.ELerrDescription)
        MyGTransmission.LogMessage(strMess, False, True)
        ' The indirect package is prepared once, before the loop, when auto-validation on network
        ' send or indirect transmission is enabled. Every cash desk then receives the same
        ' prepared package, and a preparation failure stops the run before any desk is contacted.
        If CurrentModel.UseValidation And CurrentModel.AutoValidSendNetwork Then
            bSearchFiles = True
        End If
        If CurrentModel.EnableIndirectTransmission Then
            bSearchFiles = True
        End If
        If bSearchFiles Then
            Call DisplayInStatusBar(FindMsg(ETransLabel.ELCompressing) & "...")
            bOK = CurrentModel.PrepareIndirect(False)
            Call DisplayInStatusBar("")
            If Not bOK Then
                GGlobal.UI.DisplayErrorAndLog()
                Exit Sub
            End If
        End If
        ' Each desk must be found, have a transmission config and accept the destination. The
        ' season test also runs. Any failure logs the row and jumps to next_cd, where the session
        ' is closed and the modem disconnected, even when no session was opened.
        For Each CDC In CashDesks
            If Not GDataGDGlobal_definst.GD.FindCashDesk(UI.Company.Code, New GBasic.GBString(CDC), CD) Then
                Call DoLogMulti(CDC, False, strMess)
                GoTo next_cd
            End If
            If Not GTransmission.GTransmissionConfig.FindByCashDeskCode(UI.Company.Code, New GBasic.GBString(CDC), Conf) Then
                Call DoLogMulti(CDC, False, strMess)
                GoTo next_cd
            End If
            ' ConnectModem returns False, so a desk whose config is set to modem is always
            ' recorded as failed.
            If Conf.Current = GTransmission.GDeclaration.ECurrentTransmission.CTModem Then
                If Not ConnectModem(CDC, Conf) Then
                    Call DoLogMulti(CDC, False, strMess)
                    GoTo next_cd
                End If
            End If
            If Not GTransmissionGTGlobal_definst.GT.TransNet.SelectDestination(Conf, UI.CashDesk) Then
                Call DoLogMulti(CDC, False, strMess)
                GoTo next_cd
            End If
            If Not GTransmissionGTGlobal_definst.GT.TransNet.TestSeason(True) Then
                Call DoLogMulti(CDC, False, strMess)
                GoTo next_cd
            End If
            Call DisplayInStatusBar(FindMsg(ETransLabel.ELTransfering) & " " & CDC & "...")
            ' Indirect transmission sends the package built by PrepareIndirect; otherwise the
            ' model sends its files directly.
            If Not CurrentModel.EnableIndirectTransmission Then
                bOK = CurrentModel.SendNetwork 'Direct Transmission
            Else
                bOK = CurrentModel.SendNetworkIndirect 'Indirect Transmission
            End If
            If Not bOK Then
                Call DoLogMulti(CDC, False, strMess)
                GoTo next_cd
            End If
            Call DisplayInStatusBar("")
            nSend = nSend + 1
            Call DoLogMulti(CDC, True, strMess)
next_cd:
            ' Clean-up shared by the success and every failure path for this desk.
            GTransmissionGTGlobal_definst.GT.TransNet.CloseSession()
            Call DisconnectModem()
        Next CDC
        ' Interactive runs show a short OK message when every desk succeeded, otherwise the whole
        ' result table. An empty list gives 0 = 0 and therefore the OK message. Batch runs rely on
        ' the log.
        If Not bBatchMode Then
            If nSend = CashDesks.Count Then
                strMsgT = FindMsg(ETransLabel.ELSendOK)
                MsgBox(strMsgT, MsgBoxStyle.OkOnly, BuildMsgTitle)
            Else
                MsgBox(strMess, MsgBoxStyle.OkOnly, BuildMsgTitle)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Copies a fixed list of files to each given cash desk under a label-only model, with the same
    ''' per-desk log table as DoSendNetworkToMultipleCD. A failure on any file stops that desk: the
    ''' files after it are not sent, and the desk is recorded as failed.
    ''' </summary>
    Public Sub SendFilesToMultipleCD(ByVal NumModel As Short, _
                                     ByVal CashDesks As GBasic.GCollectionGBString, _
                                     ByVal collFiles As GCollectionGTransFile, _
                                     ByVal bTestSeason As Boolean)
        Dim CashDesk As GBasic.GBString
        Dim nSend As Integer
        Dim Conf As New GTransmission.GTransmissionConfig
        Dim CD As New GData.GCashDesk
        Dim strMsgT As String, strMess As String
        Dim M As New GTransmission.GTransmissionModel
        Dim strLocal As String, strRemote As String
        Dim TF As GTransFile
        With M
            .Label = GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDModels, NumModel)
        End With
        ' Sets the shared direction and mode directly, and replaces CurrentModel with a model
        ' holding only a label. After this call CurrentModel no longer refers to any loaded model
        ' until SetCurrentTransmission runs again.
        nCurrentDir = 0
        nCurrentMode = 1
        CurrentModel = M
        MyGTransmission.LogSkipLine()
        MyGTransmission.LogMessage(BuildMsgLog, True, True)
        strMess = FindMsg(ETransLabel.ELCashDesk) & vbTab & FindMsg(ETransLabel.ELTransmission) & vbTab & FindMsg(ETransLabel.ELerrDescription)
        MyGTransmission.LogMessage(strMess, False, True)
        ' The config is looked up by source and destination here, and the season test runs only
        ' when bTestSeason is True.
        For Each CashDesk In CashDesks
            If Not GDataGDGlobal_definst.GD.FindCashDesk(UI.Company.Code, CashDesk, CD) Then GoTo next_cd_err
            If Not GTransmission.GTransmissionConfig.FindForDestination(UI.CashDesk, CD, Conf) Then GoTo next_cd_err
            If Conf.Current = GTransmission.GDeclaration.ECurrentTransmission.CTModem Then
                If Not ConnectModem(CashDesk.Value, Conf) Then GoTo next_cd_err
            End If
            If Not GTransmissionGTGlobal_definst.GT.TransNet.SelectDestination(Conf, UI.CashDesk) Then GoTo next_cd_err
            If bTestSeason Then
                If Not GTransmissionGTGlobal_definst.GT.TransNet.TestSeason(True) Then GoTo next_cd_err
            End If
            Call DisplayInStatusBar(FindMsg(ETransLabel.ELTransfering) & " " & CashDesk.Value & "...")
            For Each TF In collFiles
                With TF
                    strLocal = .LocalDir & "\" & .Filename
                    strRemote = .RemoteRelDir & "\" & .Filename
                    ' The remote folder is checked for each file before SendFile copies it to the
                    ' path built from RemoteRelDir and the file name; no copy check is requested.
                    If Not GTransmissionGTGlobal_definst.GT.TransNet.IsDestinationOK(.RemotePathType, "", .RemoteRelDir) Then GoTo next_cd_err
                    If Not GTransmissionGTGlobal_definst.GT.TransNet.SendFile(.RemotePathType, strLocal, strRemote, GTransmission.GTransNet.ECheckCopy.ECCNone, False) Then GoTo next_cd_err
                End With
            Next TF
            Call DisplayInStatusBar("")
            nSend = nSend + 1
            Call DoLogMulti(CashDesk.Value, True, strMess)
            ' On success, this skips the failure row so that only the shared session clean-up
            ' runs.
            GoTo next_cd
next_cd_err:
            Call DoLogMulti(CashDesk.Value, False, strMess)
next_cd:
            GTransmissionGTGlobal_definst.GT.TransNet.CloseSession()
            Call DisconnectModem()
        Next CashDesk
        ' The same summary rule as the network multi-send: the OK message only when the success
        ' count equals the list size.
        If Not bBatchMode Then
            If nSend = CashDesks.Count Then
                strMsgT = FindMsg(ETransLabel.ELSendOK)
                MsgBox(strMsgT, MsgBoxStyle.OkOnly, BuildMsgTitle)
            Else
                MsgBox(strMess, MsgBoxStyle.OkOnly, BuildMsgTitle)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Zips the G7 path into a fixed temporary archive, then sends it to the export master's
    ''' WorkTrans folder under strDestFile with a season test. It returns False if zipping fails.
    ''' </summary>
    Public Function SendPartialAccountOrInvoice(ByVal NumModel As Short, _
                                                ByVal strDestFile As String) As Boolean
        Dim strTmpFile As String
        Dim strTmpPath As String
        strTmpPath = GBasicGBGlobal_definst.GB.FSystem.GetTempDir
        ' The temporary name is fixed, so two calls running at once would share one file.
        strTmpFile = GBasicGBGlobal_definst.GB.ConcatDirectoryFile(strTmpPath, "PartAccountInvoice.zip")
        Call GGlobal.GTrans.DisplayInStatusBar(FindMsg(ETransLabel.ELCompressing))
        If Not GTransmissionGTGlobal_definst.GT.BasicZipImportExport(GBasicGBGlobal_definst.GB.G7Path, strTmpFile, False) Then
            Exit Function
        End If
        SendPartialAccountOrInvoice = SendOneFileToMasterADIndirect(NumModel, strTmpFile, strDestFile, True)
        ' The temporary archive is deleted whatever the send result; a delete error, for example a
        ' missing file, is ignored. After a zip failure the function returns before this point.
        On Error Resume Next
        Kill(strTmpFile)
        On Error GoTo 0
    End Function
    ''' <summary>
    ''' Sends one file to the export master's WorkTrans folder. It returns True only after SendFile
    ''' succeeds, and closes the session, disconnects and clears the status bar on every path.
    ''' </summary>
    Private Function SendOneFileToMasterADIndirect(ByVal NumModel As Short, _
                                                   ByVal strSrcPathFile As String, _
                                                   ByVal strDestFile As String, _
                                                   ByVal bTestSeason As Boolean) As Boolean
        Dim Conf As New GTransmission.GTransmissionConfig
        Dim CDM As New GData.GCashDesk
        ' Both failure labels lead to the same clean-up; none of the three steps here sets a
        ' message beyond what the called methods put into GT.Error.
        If Not UI.CashDesk.FindMaster(CDM, GData.GDeclaration.ETransmissionDirection.ETDexport) Then GoTo err_nomaster
        If Not GTransmission.GTransmissionConfig.FindForDestination(UI.CashDesk, CDM, Conf) Then GoTo err_connecting
        Call DisplayInStatusBar(FindMsg(ETransLabel.ELstbSending) & "...")
        If Conf.Current = GTransmission.GDeclaration.ECurrentTransmission.CTModem Then
            If Not ConnectModem(CDM.Code.Value, Conf) Then GoTo err_connecting
        End If
        If Not GTransmissionGTGlobal_definst.GT.TransNet.SelectDestination(Conf, UI.CashDesk) Then GoTo err_connecting
        If bTestSeason Then
            If Not GTransmissionGTGlobal_definst.GT.TransNet.TestSeason(False) Then GoTo err_connecting
        End If
        ' The WorkTrans folder is checked on the work path type before the copy; the destination
        ' name is given relative to it.
        If Not GTransmissionGTGlobal_definst.GT.TransNet.IsDestinationOK(GTransmission.GDeclaration.EPathType.ETWork, "", "WorkTrans") Then GoTo err_connecting
        If Not GTransmissionGTGlobal_definst.GT.TransNet.SendFile(GTransmission.GDeclaration.EPathType.ETWork, strSrcPathFile, "WorkTrans\" & strDestFile, GTransmission.GTransNet.ECheckCopy.ECCNone, False) Then GoTo err_connecting
        GTransmissionGTGlobal_definst.GT.TransNet.CloseSession()
        Call DisconnectModem()
        Call DisplayInStatusBar("")
        SendOneFileToMasterADIndirect = True
        Exit Function
err_nomaster:
err_connecting:
        GTransmissionGTGlobal_definst.GT.TransNet.CloseSession()
        Call DisconnectModem()
        Call DisplayInStatusBar("")
    End Function
    ''' <summary>
    ''' Receives the current model from the planning master over the network, then reports through
    ''' DisplayResultAndLog. Every failure jumps to one label that closes the session and reports
    ''' failure.
    ''' </summary>
    Private Sub DoReceiveNetworkFromMasterGD()
        Dim CDM As New GData.GCashDesk
        Dim Conf As New GTransmission.GTransmissionConfig
        ShowMouseCursorWait()
        Call DisplayInStatusBar(FindMsg(ETransLabel.ELstbReceiving) & "...")
        If Not UI.CashDesk.FindMaster(CDM, GData.GDeclaration.ETransmissionDirection.ETDPlanning) Then GoTo Err
        If Not GTransmission.GTransmissionConfig.FindForDestination(UI.CashDesk, CDM, Conf) Then GoTo Err
        ' A config without any transmission type sets a dedicated error in the shared object
        ' before failing, so the user sees a reason.
        If Conf.Current = GTransmission.GDeclaration.ECurrentTransmission.CTNone Then
            GTransmissionGTGlobal_definst.GT.Error.Init(GGlobal.MMessage, 22, 41, GBasic.GDeclaration.EErrorLevel.ELError, Me.GetType.Name, System.Reflection.MethodInfo.GetCurrentMethod.Name, "", "", 0, "")
            GoTo Err
        End If
        If Conf.Current = GTransmission.GDeclaration.ECurrentTransmission.CTModem Then
            If Not ConnectModem(CDM.Code.Value, Conf) Then GoTo Err
        End If
        If Not GTransmissionGTGlobal_definst.GT.TransNet.SelectDestination(Conf, UI.CashDesk) Then GoTo Err
        If Not GTransmissionGTGlobal_definst.GT.TransNet.TestSeason(False) Then GoTo Err
        ' The batch flag is passed so that the model can adapt its reception to unattended runs.
        If Not CurrentModel.ReceiveNetwork(GGlobal.bBatchMode) Then GoTo Err
        GTransmissionGTGlobal_definst.GT.TransNet.CloseSession()
        DisconnectModem()
        DisplayResultAndLog(True)
        Exit Sub
Err:
        GTransmissionGTGlobal_definst.GT.TransNet.CloseSession()
        DisconnectModem()
        DisplayResultAndLog(False)
    End Sub

    ''' <summary>
    ''' Batch check-only counterpart of DoReceiveNetworkFromMasterGD: it connects to the planning
    ''' master and asks the model whether a reception is waiting, writing only log lines and no
    ''' dialogs.
    ''' </summary>
    Private Sub DoCheckGD()
        Dim CDM As New GData.GCashDesk
        Dim Conf As New GTransmission.GTransmissionConfig

        If Not UI.CashDesk.FindMaster(CDM, GData.GDeclaration.ETransmissionDirection.ETDPlanning) Then GoTo Err
        If Not GTransmission.GTransmissionConfig.FindForDestination(UI.CashDesk, CDM, Conf) Then GoTo Err

        If Conf.Current = GTransmission.GDeclaration.ECurrentTransmission.CTNone Then
            GTransmissionGTGlobal_definst.GT.Error.Init(GGlobal.MMessage, 22, 41, GBasic.GDeclaration.EErrorLevel.ELError, Me.GetType.Name, System.Reflection.MethodInfo.GetCurrentMethod.Name, "", "", 0, "")
            GoTo Err
        End If

        If Not GTransmissionGTGlobal_definst.GT.TransNet.SelectDestination(Conf, UI.CashDesk) Then GoTo Err

        ' A pending reception is logged as "CheckGD: Pending", and any status other than the two
        ' named ones returns silently.
        Select Case CurrentModel.CheckReceive()
            Case GTransmission.GTransmissionModel.CheckReceiveStatus.CRSNothing
                'NO OP
            Case GTransmission.GTransmissionModel.CheckReceiveStatus.CRSPending
                MyGTransmission.LogSkipLine()
                MyGTransmission.LogMessage("CheckGD: Pending", True, True)
                Exit Sub
            Case Else
                Exit Sub
        End Select

Err:
        GTransmissionGTGlobal_definst.GT.TransNet.CloseSession()

        MyGTransmission.LogSkipLine()
        MyGTransmission.LogMessage("CheckGD: Error", True, True)
        GGlobal.UI.LogError(True)
    End Sub

    ''' <summary>
    ''' Sends the current model to the export master. It searches local files before connecting, so
    ''' no connection is made when there is nothing to send.
    ''' </summary>
    Private Sub DoSendNetworkToMasterAD()
        Dim CDM As New GData.GCashDesk
        Dim Conf As New GTransmission.GTransmissionConfig


        If Not UI.CashDesk.FindMaster(CDM, GData.GDeclaration.ETransmissionDirection.ETDexport) Then GoTo Err
        If Not GTransmission.GTransmissionConfig.FindForDestination(UI.CashDesk, CDM, Conf) Then GoTo Err

        Call ShowMouseCursorWait()
        Call DisplayInStatusBar(FindMsg(ETransLabel.ELstbSending) & "...")
        If Not CurrentModel.SearchLocalFiles() Then GoTo Err
        If Conf.Current = GTransmission.GDeclaration.ECurrentTransmission.CTModem Then
            If Not ConnectModem(CDM.Code.Value, Conf) Then GoTo Err
        End If

        If Not GTransmissionGTGlobal_definst.GT.TransNet.SelectDestination(Conf, UI.CashDesk) Then GoTo Err
        If Not GTransmissionGTGlobal_definst.GT.TransNet.TestSeason(False) Then GoTo Err

        If Not CurrentModel.SendNetwork() Then GoTo Err

        DisconnectModem()
        Call DisplayInStatusBar("")
        Call DisplayResultAndLog(True)
        Exit Sub

Err:
        GTransmissionGTGlobal_definst.GT.TransNet.CloseSession()
        DisconnectModem()
        Call DisplayInStatusBar("")
        Call DisplayResultAndLog(False)
    End Sub

    ''' <summary>
    ''' ZipFile is Nothing when called from DoTransmission and is a full path when called for a file
    ''' given on the command line. The model's ReceiveLocal result goes straight to
    ''' DisplayResultAndLog.
    ''' </summary>
    Private Sub DoReceiveLocal(Optional ByVal ZipFile As String = Nothing)

        ShowMouseCursorWait()
        Call DisplayInStatusBar(FindMsg(ETransLabel.ELstbReceiving) & "...")

        Call DisplayResultAndLog(CurrentModel.ReceiveLocal(ZipFile, bBatchMode))

    End Sub

    ''' <summary>
    ''' Validates first when the model enables both automatic validation on disk send and validation
    ''' itself. A failed validation skips the disk send and is reported as a failure.
    ''' </summary>
    Private Sub DoSendDisk()
        Dim bOK As Boolean

        ShowMouseCursorWait()
        Call DisplayInStatusBar(FindMsg(ETransLabel.ELstbSending) & "...")

        bOK = True 'automatically OK if no Zip file
        If CurrentModel.AutoValidSendDisk And CurrentModel.UseValidation Then
            bOK = CurrentModel.PrepareIndirect(True)
        End If
        If bOK Then
            bOK = CurrentModel.SendDisk
        End If
        Call DisplayInStatusBar("")
        Call DisplayResultAndLog(bOK)

    End Sub

    ''' <summary>
    ''' Interactive runs first check that the saved drive is accessible and report failure if it is
    ''' not. Batch runs skip the check and go straight to the model's disk reception.
    ''' </summary>
    Private Sub DoReceiveDisk()
        Dim bOK As Boolean
        Dim Drive As New GBasic.GDrive

        If Not bBatchMode Then
            Drive.Value = GBasicGBGlobal_definst.GB.Drive
            If Not Drive.IsAccessible(False, True, False) Then GoTo Err
        End If

        ShowMouseCursorWait()
        Call DisplayInStatusBar(FindMsg(ETransLabel.ELstbReceiving) & "...")

        bOK = CurrentModel.ReceiveDisk

        Call DisplayInStatusBar("")
        Call DisplayResultAndLog(bOK)

        Exit Sub
Err:
        Call DisplayResultAndLog(False)
    End Sub

    ''' <summary>
    ''' Validation is the model's PrepareIndirect(True), reported like any other transmission
    ''' result.
    ''' </summary>
    Private Sub DoValidation()
        Dim bOK As Boolean

        Call ShowMouseCursorWait()
        Call DisplayInStatusBar(FindMsg(ETransLabel.ELstbValidating) & "...")
        bOK = CurrentModel.PrepareIndirect(True)
        Call DisplayInStatusBar("")
        Call DisplayResultAndLog(bOK)

    End Sub

    ''' <summary>
    ''' Refreshes supervision .txt files in the Supervision folder before a #SUP send. Only files
    ''' whose numeric Status has the STATUS_IS_TRANS bit set are handled. Example: Status "6" gives
    ''' 6 And 4 = 4, so the file is handled; "3" gives 0, so it is skipped. CShort needs numeric
    ''' Status and PositionNumber text, otherwise the conversion raises an exception.
    ''' </summary>
    Private Sub CheckSCashStates()
        Dim Cfile As String
        Dim Cfg As GBasic.GConfig
        Dim strDir As String
        Dim strStatus As String = String.Empty
        Dim strUser As String = String.Empty
        Dim strCD As GBasic.GBString
        Dim strCDM As String = String.Empty
        Dim CDM As GBasic.GBString
        Dim strCDModel As String = String.Empty
        Dim CDModel As GBasic.GBString
        Dim AccountingDate As GBasic.GBDate
        Dim strPosNum As String = String.Empty
        Dim strSender As String = String.Empty
        Dim dTurn, dtTurn2 As Double
        Dim dtAcct As Date
        Dim bOK As Boolean = True

        ' Dir enumeration as in LoadModelsInDirectory; nothing inside the loop may call Dir with a
        ' pattern.
        strDir = GBasicGBGlobal_definst.GB.GPath & "\Supervision\"
        Cfile = Dir(strDir & "*.txt")
        Do While Cfile <> "" 'loop for each SCashState File
            Cfg = New GBasic.GConfig
            Call Cfg.Init(strDir & Cfile)
            bOK = Cfg.ReadString("General", "Status", "", strStatus, False)
            ' AndAlso keeps CShort from running when Status could not be read.
            If bOK AndAlso ((CShort(strStatus) And STATUS_IS_TRANS) = STATUS_IS_TRANS) Then 'A file to send...
                bOK = Cfg.ReadString("General", "User", "", strUser, False)
                bOK = bOK And Cfg.ReadString("General", "CashDesk", "", strCDM, False)
                bOK = bOK And Cfg.ReadString("General", "CashDeskModel", "", strCDModel, False)
                bOK = bOK And Cfg.ReadString("General", "PositionNumber", "", strPosNum, False)
                bOK = bOK And Cfg.ReadDate("General", "AccountingDate", dtAcct)
                If bOK Then
                    ' The User value is passed to GetSCashState as the cash desk argument, with
                    ' the CashDesk value as the master and CashDeskModel as the model.
                    strCD = New GBasic.GBString
                    strCD.Value = strUser
                    CDM = New GBasic.GBString
                    CDM.Value = strCDM
                    CDModel = New GBasic.GBString
                    CDModel.Value = strCDModel
                    AccountingDate = New GBasic.GBDate
                    AccountingDate.Value = dtAcct
                    ' When the cash state record is found, the file is brought in line with it:
                    ' position number, accounting date, status and turnover are each written only
                    ' if they differ.
                    bOK = GSaleGSLGlobal_definst.GSL.GetSCashState(UI.Company.Code, AccountingDate, strCD, CDModel, CDM, CShort(strPosNum))
                    If bOK Then
                        bOK = bOK And WriteStringIfModified(Cfg, "General", "PositionNumber", GSaleGSLGlobal_definst.GSL.SCashState.PositionNumber)
                        bOK = bOK And WriteDateIfModified(Cfg, "General", "AccountingDate", GSaleGSLGlobal_definst.GSL.SCashState.AccountingDate.Value)
                        bOK = bOK And WriteStringIfModified(Cfg, "General", "Status", GSaleGSLGlobal_definst.GSL.SCashState.Status)
                        'Turnover
                        Call GSaleGSLGlobal_definst.GSL.CalculateTurnOver(GDataGDGlobal_definst.GD.MainCurrency, GDataGDGlobal_definst.GD.SecondCurrency, dTurn, dtTurn2, False)
                        bOK = bOK And WriteDoubleIfModified(Cfg, "General", "Turnover", dTurn)
                    Else 'Search for the File receive from AD
                        ' With no matching record, a file that has a Trans Sender gets the same
                        ' value as Receiver. Otherwise both Trans tags are cleared.
                        bOK = Cfg.ReadString("Trans", "Sender", "", strSender, False)
                        If bOK Then 'A file rec from the AD
                            Call WriteStringIfModified(Cfg, "Trans", "Receiver", strSender)
                        Else 'reset tags If Not a receiver
                            Call WriteStringIfModified(Cfg, "Trans", "Sender", "")
                            Call WriteStringIfModified(Cfg, "Trans", "Receiver", "")
                        End If
                    End If
                End If 'Search Status and Tags
            End If 'bOK
            Cfile = Dir()
        Loop
    End Sub

    ''' <summary>
    ''' Reads the current value, with "" for a missing key, and writes only when it differs, so
    ''' unchanged files are not rewritten. It returns True when nothing needed writing. Writing ""
    ''' to a missing key therefore does nothing.
    ''' </summary>
    Private Function WriteStringIfModified(ByRef Cfg As GBasic.GConfig, _
                                           ByVal Section As String, _
                                           ByVal Key As String, _
                                           ByVal Value As String) As Boolean
        Dim Existing As String = String.Empty
        Call Cfg.ReadString(Section, Key, "", Existing, False)
        If Value <> Existing Then
            WriteStringIfModified = Cfg.WriteString(Section, Key, Value)
        Else
            WriteStringIfModified = True
        End If
    End Function
    ''' <summary>
    ''' Same pattern for dates. The ReadDate result is ignored, so a missing or unreadable key
    ''' compares as the default Date and any other date is written.
    ''' </summary>
    Private Function WriteDateIfModified(ByRef Cfg As GBasic.GConfig, _
                                         ByVal Section As String, _
                                         ByVal Key As String, _
                                         ByVal Value As Date) As Boolean
        Dim Existing As Date
        Call Cfg.ReadDate(Section, Key, Existing)
        If Value <> Existing Then
            WriteDateIfModified = Cfg.WriteDate(Section, Key, Value)
        Else
            WriteDateIfModified = True
        End If
    End Function
    ''' <summary>
    ''' Same pattern for doubles, with 0 as the default: a missing key and a value of 0 compare
    ''' equal, so nothing is written.
    ''' </summary>
    Private Function WriteDoubleIfModified(ByRef Cfg As GBasic.GConfig, _
                                           ByVal Section As String, _
                                           ByVal Key As String, _
                                           ByVal Value As Double) As Boolean
        Dim Existing As Double
        Call Cfg.ReadDouble(Section, Key, 0, Existing)
        If Value <> Existing Then
            WriteDoubleIfModified = Cfg.WriteDouble(Section, Key, Value)
        Else
            WriteDoubleIfModified = True
        End If
    End Function
    ''' <summary>
    ''' Packs the partial-transfer database into strZipFile. A single-volume export first deletes
    ''' any existing archive, ignoring errors such as a missing file; a multivolume export keeps it.
    ''' </summary>
    Public Function ZipExport(ByVal strZipFile As String, _
                              ByVal multivolume As Boolean, _
                              Optional ByVal strComment As String = "") As Boolean
        Dim filenames As New GBasic.GCollectionString
        Dim bOK As Boolean
        On Error Resume Next
        If Not multivolume Then
            Call Kill(strZipFile)
        End If
        On Error GoTo 0
        Dim strFile As String = GBasicGBGlobal_definst.GB.G7Path & "\Model\PartialDataTransfer\GImportExport.mdb"
        ' The database is compacted before zipping; the compaction result is not checked, so the
        ' archive is built even if it fails.
        bOK = GBasicGBGlobal_definst.GB.CompactDatabase(strFile, False)
        Call filenames.Add(strFile, Nothing, Nothing, Nothing)
        ZipExport = GBasicGBGlobal_definst.GB.ZIPFiles("", filenames, strZipFile, multivolume, False, True, "", strComment, GBasic.GDeclaration.EZipFactor.EZFMin, False)
    End Function
    ''' <summary>
    ''' Extracts all files into the same PartialDataTransfer folder that ZipExport packs from. The
    ''' archive comment is returned through the ByRef strComment.
    ''' </summary>
    Public Function UnzipImport(ByVal strZipFile As String, _
                                Optional ByRef strComment As String = "") As Boolean
        UnzipImport = GBasicGBGlobal_definst.GB.UnZIPFiles(strZipFile, GBasicGBGlobal_definst.GB.G7Path & "\Model\PartialDataTransfer", "*.*", strComment)
    End Function

    ''' <summary>
    ''' Lists cash-state files for the current company, for example company "ABC" gives the pattern
    ''' "ABC*-CashState-*.g7data". Any exception, such as a missing folder, leaves the result as
    ''' Nothing, which callers must test for.
    ''' </summary>
    Public Function SearchCashStateToReceive(ByVal directory As String) As String()
        Dim mySearchedFiles() As String = Nothing
        Try
            mySearchedFiles = System.IO.Directory.GetFiles(directory, UI.Company.Code.Value & "*-CashState-*.g7data")
        Catch ex As Exception

        End Try

        Return mySearchedFiles
    End Function

    ''' <summary>
    ''' Imports one cash-state archive and tells the user the outcome. Only the case with no error,
    ''' no wrong season, no wrong cash desk and an empty strWrongUser counts as success. When
    ''' bDelete is True, a failed file is deleted only after a Yes answer, and a successful one is
    ''' deleted without asking.
    ''' </summary>
    Public Sub ReceiveAccountData(ByVal filename As String, ByVal bDelete As Boolean)
        Dim strWrongUser As String = ""
        Dim bIsWrongCD As Boolean, bIsWrongSeason As Boolean
        Dim strWrongCD As String = ""
        Dim bOK As Boolean

        DisplayInStatusBar(FindMsg(ETransLabel.ELstbReceiving) & "...")
        ShowMouseCursorWait()
        ' UnZIPCashState reports the reasons for rejection through its ByRef arguments, which are
        ' then tested in a fixed order: error, wrong season, wrong cash desk, then user.
        bOK = GSaleGSLGlobal_definst.GSL.UnZIPCashState(filename, UI.Company.Code, UI.CashDesk.Code, _
                                 strWrongCD, bIsWrongCD, bIsWrongSeason, strWrongUser)
        DisplayInStatusBar("")
        ShowMouseCursorDefault()

        If Not bOK Then
            GUI.GErrorMessage.Display(GTransmissionGTGlobal_definst.GT.Error, True, "")
            bOK = False
        ElseIf bIsWrongSeason Then
            MsgBox(FindMsg(ETransLabel.EReceiveADWrongSeason) + vbCrLf + filename, vbExclamation, FindMsg(ETransLabel.EReceiveADTitle))
            bOK = False
        ElseIf bIsWrongCD Then
            MsgBox(FindMsg(ETransLabel.EReceiveADWrongCashDesk) & " " & strWrongCD, MsgBoxStyle.OkOnly, FindMsg(ETransLabel.EReceiveADTitle))
            bOK = False
        ElseIf strWrongUser = "" Then
            ' Success message; strWrongCD fills the gap between the two message parts.
            MsgBox(FindMsg(ETransLabel.EReceptionToADOk1) & " " & strWrongCD & " " & FindMsg(ETransLabel.EReceptionToADOk2), MsgBoxStyle.OkOnly, FindMsg(ETransLabel.EReceiveADTitle))
            bOK = True
        Else
            MsgBox(strWrongUser & "  " & FindMsg(ETransLabel.EReceiveADFrom) & " " & strWrongCD & " " & FindMsg(ETransLabel.ETrCpt2) & vbCrLf & vbTab & FindMsg(ETransLabel.ETrCpt), MsgBoxStyle.OkOnly, FindMsg(ETransLabel.EReceiveADTitle))
            bOK = False
        End If

        ' Delete failures are ignored below, so a file that cannot be removed stays where it is
        ' without notice.
        If bDelete And Not bOK Then
            If MsgBox(FindMsg(ETransLabel.AskDeleteBadAD) & vbCrLf & filename, MsgBoxStyle.YesNo, FindMsg(ETransLabel.EReceiveADTitle)) <> MsgBoxResult.Yes Then
                bDelete = False
            End If
        End If

        If bDelete Then
            ' Delete the CashState file
            Try
                System.IO.File.Delete(filename)

            Catch ex As Exception
            End Try
        End If

    End Sub
    ''' <summary>
    ''' Imports every cash-state file found in the local WorkTrans folder, deleting them as
    ''' described in ReceiveAccountData. A search that failed and returned Nothing ends the run
    ''' quietly.
    ''' </summary>
    Public Sub ReceiveAccountDataLocal()
        Dim mySearchedFiles() As String
        Dim file As String

        mySearchedFiles = GGlobal.GTrans.SearchCashStateToReceive(GTransmissionGTGlobal_definst.GT.GetLocalWorkTrans)
        If mySearchedFiles Is Nothing Then Exit Sub

        For Each file In mySearchedFiles
            GGlobal.GTrans.ReceiveAccountData(file, True)
        Next

    End Sub

    ''' <summary>
    ''' Handles a file opened from the command line. Only .g7data files are accepted, compared
    ''' without case. Names containing "-CashState-" after at least one leading character are
    ''' imported as cash states. Any other base name must be a model code, for example "#CLI.g7data"
    ''' loads model "#CLI", and that file is then received by local import.
    ''' </summary>
    Public Sub ReceiveFileFromCommandLine(ByVal fullfilename As String)

        Dim fileinfo As New System.IO.FileInfo(fullfilename)
        ' Substring from Length minus Extension.Length equals the extension, dot included; a name
        ' without an extension gives "" and is rejected as unknown.
        Dim strExtension As String = fileinfo.Name.Substring(fileinfo.Name.Length - fileinfo.Extension.Length)
        Dim strfileName As String = fileinfo.Name.Substring(0, fileinfo.Name.Length - fileinfo.Extension.Length)

        If String.Compare(strExtension, ".g7data", True) <> 0 Then
            MsgBox(FindMsg(ETransLabel.EUnknownFileCommandLine) & vbCrLf & fullfilename, vbExclamation)

        ElseIf strfileName.IndexOf("-CashState-", StringComparison.OrdinalIgnoreCase) > 0 Then
            ' IndexOf must be greater than 0, so a name starting with "-CashState-" is not treated
            ' as a cash state. It is then tried as a model code and rejected if no model has that
            ' code. No delete is offered for files given on the command line.
            ReceiveAccountData(fullfilename, False)

        ElseIf SetCurrentTransmission(strfileName, GTransmission.GDeclaration.ETransDir.ETransDirReception, GTransmission.GDeclaration.ETransMode.ETModeLocImport) Then
            'Check Local Import Allowed
            If CurrentModel.Direction = GTransmission.GTransmissionModel.ETransmissionDirection.ETSendReceiveMaster Then
                ' Models received from the master can be imported locally only on a cash desk that
                ' has a planning master; otherwise the user is told and nothing is imported.
                Dim CD As New GData.GCashDesk
                If Not UI.CashDesk.FindMaster(CD, GData.GDeclaration.ETransmissionDirection.ETDPlanning) Then
                    Dim strMsg As String
                    strMsg = FindMsg(GTransGlobal.ETransLabel.ETLReceiving) & " <" & CurrentModel.Label & "> " & FindMsg(ETransLabel.EImpossibleOnThisCashDesk)
                    MsgBox(strMsg, MsgBoxStyle.Exclamation)
                    Exit Sub
                End If
            End If
            DoReceiveLocal(fullfilename)

        Else
            MsgBox(FindMsg(ETransLabel.EUnknownFileCommandLine) & vbCrLf & fullfilename, vbExclamation)

        End If
    End Sub

    ''' <summary>
    ''' Lets the user pick a folder, starting from the saved drive. It returns True when something
    ''' was chosen, and an empty selection returns False and saves nothing.
    ''' </summary>
    Public Function ShowAndSaveRemovableDiskDrive() As Boolean
        Dim strDrive As String
        'Let user select drive
        strDrive = GUI.GGUI.ShowFolders(Nothing, GBasicGBGlobal_definst.GB.Drive)
        ' The callers join the drive and a file name, as with a root (A:\): a folder gets its separator.
        If strDrive.Length > 0 AndAlso Not strDrive.EndsWith(IO.Path.DirectorySeparatorChar) Then strDrive &= IO.Path.DirectorySeparatorChar
        'Save Drive letter
        If strDrive.Length > 0 AndAlso strDrive.CompareTo(GBasicGBGlobal_definst.GB.Drive) <> 0 Then
            ' GB.Drive is updated only after the new value is written to the FloppyDisk section of
            ' the config, so memory and config never diverge. A value equal to the saved one is
            ' not written again.
            If GBasicGBGlobal_definst.GB.Config.WriteString("FloppyDisk", "Drive", strDrive) Then
                GBasicGBGlobal_definst.GB.Drive = strDrive
            End If
        End If
        Return strDrive.Length > 0
    End Function
End Class
