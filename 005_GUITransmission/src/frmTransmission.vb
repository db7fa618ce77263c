' Main window of the transmission program: it moves general data, accounting data, sale and device
' configuration, and partial accounting or invoicing exports between this site and other sites, by
' disk, network, modem or local folder. Load sets up everything else. It translates the menus,
' enables each item from the company, cash desk and cashier rights, and appends one send and one
' receive submenu per transmission model. Most clicks pass a model code, direction and mode to
' GTrans.DoTransmission or frmPlanning.Init, or open a modal dialog after setting its mode. The
' device, sale and customer handlers work on zip files directly, and Impcli2 merges an extracted
' customer database into the local one.
Imports GBasicCS.GCGlobal
Imports GTransmission.GTGlobal
Imports GData.GDGlobal
Imports GSafe.GSGlobal
Imports System.ComponentModel

''' <summary>
''' The Load handler must have run before any menu handler is used. It creates MyStatusBar, attaches
''' MyForm, translates the menus and builds the per-model submenus that GetModelSend and
''' GetModelRecv later index into.
''' </summary>
Friend Class frmTransmission
    Inherits System.Windows.Forms.Form

    ' frmTransmissions est la fenetre principale de Transmission

    Public MDIs As New Collection ' Liste des Fenetres actives
    Public MDIKey As Integer      ' identifie la fenetre active
    ''' <summary>
    ''' Created in frmTransmission_Load around StatusBar1. The receive handlers call State(1, text)
    ''' before a long step and State(1, "") after it, so they depend on Load having created this
    ''' object first.
    ''' </summary>
    Public MyStatusBar As GUI.GStatusBar
    ''' <summary>
    ''' Built with the form, but it only acts on this window once Load sets its Frm property. The
    ''' title calls in Load must therefore come after that assignment.
    ''' </summary>
    Public MyForm As New GUI.GForm

    ''' <summary>
    ''' Message numbers looked up with MMessage.FindMessage in the EUIDDUITransmission domain. The
    ''' gaps in the numbering are deliberate: each value must equal the number stored in the message
    ''' table, so renumbering a member changes the text that is shown.
    ''' </summary>
    Private Enum ELabel
        EmnuTransmission = 1
        EmnuTransmissionConfig = 2
        EmnuSending = 4
        EmnuSendingGeneralData = 5
        EmnuSendingAccountData = 6
        EmnuSendingSaleConfig = 7
        EmnuSendingDeviceConfig = 8
        EmnuReception = 9
        EmnuReceptionGeneralData = 10
        EmnuReceptionAccountData = 11
        EmnuReceptionSaleConfig = 12
        EmnuReceptionDeviceConfig = 13
        EmnuWindow = 14
        EmnuWindowCascade = 15
        EmnuWindowMinimize = 16
        EmnuWindowCloseAll = 17
        ETTConfig = 18
        EmnuAbout = 23
        EDCToDiskOk = 29
        EGDNoConfig = 33
        EGDTitleConfig = 34
        EDCToDiskTitleDC = 42
        ESCToDiskTitleSC = 43
        EReceptionToDCOk = 46
        EReceptionToSCOk = 47
        ESendingDCToDiskTitle = 49
        EADToDiskBadTitle = 50
        EDiskToADBadTitle = 51
        EInsert = 55
        EInsertTitle = 56
        ECancel = 57
        ECancelTitle = 58
        EBadCopy = 60
        EmnuScrubCashDesk = 66
        ELConfirmScrubingCashDesk = 67
        ELScrubingCashDesk = 68
        EScrubCashDeskOk = 70
        ESeasonNotValid = 73
        ECSNotFound = 74
        EmnuHelpSummary = 75
        EstbSending = 78
        EstbReceiving = 83
        EmnuExport = 84
        EmnuImport = 88
        EmnuImportDirect = 89
        EmnuLog = 92
        EmnuPlanning = 93
        ESendPartialAccount = 95
        ESendPartialCustomer = 96
        EReceptionPartCustDK = 97
        ESCToDiskTitlePC = 98
        ERNoFile = 99
        ERInitBDD = 100
        ERBadData = 101
        ERBadWriteCl = 102
        ERBadReadBDD = 103
        ERBadWriteBdg = 104
        ERBadWriteSales = 105
        ESendPartialInvoice = 106
        EDiskEmpty = 107
        EDiskEmptyTitle = 108
        EEndCleaning = 109
        EmnuValidate = 110
    End Enum

    ''' <summary>
    ''' Centres a child window inside this form. The horizontal position uses the client width,
    ''' while the vertical one uses the full window height. The Double produced by "/" is rounded
    ''' when stored in the Integer property: client width 1000 and child width 401 give 299.5, which
    ''' banker's rounding turns into 300.
    ''' </summary>
    Public Sub CenterMDI(ByVal M As System.Windows.Forms.Form)

        M.Left = (Me.ClientRectangle.Width - M.Width) / 2
        M.Top = (Me.Height - M.Height) / 2

    End Sub

    ''' <summary>
    ''' Fills every fixed menu caption in the current language from two sources. The shared GUI
    ''' translator supplies the medium names (disk, network, local, modem, directory), and the
    ''' transmission message domain supplies the rest. Load calls it before LoadUserMenus, which
    ''' reads the same translated texts for the model submenus.
    ''' </summary>
    Private Sub LoadMessage()

        mnuLocalToGD.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.ESeferentielLocal)
        mnuSCToModem.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EModem)
        mnuDCToModem.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EModem)

        ' Captions taken from the transmission domain use the ELabel numbers, so a missing message
        ' number shows whatever FindMessage returns for an unknown entry.
        mnuhelp.Text = MMessage.FindMessage(EUIDataDomain.EUIDDUITransmission, CInt(ELabel.EmnuHelpSummary))
        mnuLog.Text = MMessage.FindMessage(EUIDataDomain.EUIDDUITransmission, CInt(ELabel.EmnuLog))
        mnuTransmission.Text = MMessage.FindMessage(EUIDataDomain.EUIDDUITransmission, CInt(ELabel.EmnuTransmission))
        mnuTransmissionConfig.Text = MMessage.FindMessage(EUIDataDomain.EUIDDUITransmission, CInt(ELabel.EmnuTransmissionConfig))
        mnuScrubCashDesk.Text = MMessage.FindMessage(EUIDataDomain.EUIDDUITransmission, CInt(ELabel.EmnuScrubCashDesk))
        mnuTransmissionExit.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGGUIDClose)
        mnuSending.Text = MMessage.FindMessage(EUIDataDomain.EUIDDUITransmission, CInt(ELabel.EmnuSending))
        mnuSendingGeneralData.Text = MMessage.FindMessage(EUIDataDomain.EUIDDUITransmission, CInt(ELabel.EmnuSendingGeneralData))
        mnuSendingAccountData.Text = MMessage.FindMessage(EUIDataDomain.EUIDDUITransmission, CInt(ELabel.EmnuSendingAccountData))
        mnuSendingSaleConfig.Text = MMessage.FindMessage(EUIDataDomain.EUIDDUITransmission, CInt(ELabel.EmnuSendingSaleConfig))
        mnuSendingDeviceConfig.Text = MMessage.FindMessage(EUIDataDomain.EUIDDUITransmission, CInt(ELabel.EmnuSendingDeviceConfig))
        mnuReception.Text = MMessage.FindMessage(EUIDataDomain.EUIDDUITransmission, CInt(ELabel.EmnuReception))
        mnuReceptionGeneralData.Text = MMessage.FindMessage(EUIDataDomain.EUIDDUITransmission, CInt(ELabel.EmnuReceptionGeneralData))
        mnuReceptionAccountData.Text = MMessage.FindMessage(EUIDataDomain.EUIDDUITransmission, CInt(ELabel.EmnuReceptionAccountData))
        mnuReceptionSaleConfig.Text = MMessage.FindMessage(EUIDataDomain.EUIDDUITransmission, CInt(ELabel.EmnuReceptionSaleConfig))
        mnuReceptionDeviceConfig.Text = MMessage.FindMessage(EUIDataDomain.EUIDDUITransmission, CInt(ELabel.EmnuReceptionDeviceConfig))
        mnuAbout.Text = MMessage.FindMessage(EUIDataDomain.EUIDDUITransmission, CInt(ELabel.EmnuAbout))

        ' Leaf items under each data menu are labelled only with their medium. The same translated
        ' word therefore appears under several parents, and the parent item gives it meaning.
        mnuReceptionAccountDataDisk.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.ESeferentielDisk)
        mnuReceptionAccountDataLocal.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.ESeferentielLocal)
        mnuGDToNetwork.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EWindowNetwork)
        mnuADToNetwork.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EWindowNetwork)
        mnuNetworkToGD.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EWindowNetwork)
        mnuGDValidate.Text = MMessage.FindMessage(EUIDataDomain.EUIDDUITransmission, CInt(ELabel.EmnuValidate))
        mnuSCToNetwork.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EWindowsDirectory)
        mnuDCToNetwork.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EWindowsDirectory)

        mnuGDToDisk.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.ESeferentielDisk)
        mnuADToDisk.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.ESeferentielDisk)
        mnuSCToDisk.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.ESeferentielDisk)
        mnuDCToDisk.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.ESeferentielDisk)
        mnuDiskToGD.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.ESeferentielDisk)

        ' One planning caption is shared by every planning entry, the fixed ones here and below
        ' and the ones LoadUserMenus adds for each model.
        mnuRecvGDPln.Text = MMessage.FindMessage(EUIDataDomain.EUIDDUITransmission, CInt(ELabel.EmnuPlanning))
        mnuADPlanning.Text = MMessage.FindMessage(EUIDataDomain.EUIDDUITransmission, CInt(ELabel.EmnuPlanning))

        mnuPartialExport.Text = MMessage.FindMessage(EUIDataDomain.EUIDDUITransmission, CInt(ELabel.EmnuExport))
        mnuSendPartialAccount.Text = MMessage.FindMessage(EUIDataDomain.EUIDDUITransmission, CInt(ELabel.ESendPartialAccount))
        mnuSendPartialInvoice.Text = MMessage.FindMessage(EUIDataDomain.EUIDDUITransmission, CInt(ELabel.ESendPartialInvoice))
        mnuSndPartAccDK.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.ESeferentielDisk)
        mnuSndPartAccNet.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EWindowNetwork)
        mnuSndPartInvDK.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.ESeferentielDisk)
        mnuSndPartInvNet.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EWindowNetwork)

        mnuPartialImport.Text = MMessage.FindMessage(EUIDataDomain.EUIDDUITransmission, CInt(ELabel.EmnuImport))
        ' The partial import items reuse the send captions ESendPartialAccount and
        ' ESendPartialInvoice. The parent import menu supplies the direction.
        mnuReceivePartialAccount.Text = MMessage.FindMessage(EUIDataDomain.EUIDDUITransmission, CInt(ELabel.ESendPartialAccount))
        mnuReceivePartialInvoice.Text = MMessage.FindMessage(EUIDataDomain.EUIDDUITransmission, CInt(ELabel.ESendPartialInvoice))

        mnuRcvPartAccDK.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.ESeferentielDisk)
        mnuRcvPartAccLoc.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.ESeferentielLocal)
        mnuRcvPartInvDK.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.ESeferentielDisk)
        mnuRcvPartInvLoc.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.ESeferentielLocal)

        mnuSndPartInvPlanning.Text = MMessage.FindMessage(EUIDataDomain.EUIDDUITransmission, CInt(ELabel.EmnuPlanning))
        mnuSndPartAccPlanning.Text = MMessage.FindMessage(EUIDataDomain.EUIDDUITransmission, CInt(ELabel.EmnuPlanning))
        mnuRcvPartAccPlanning.Text = MMessage.FindMessage(EUIDataDomain.EUIDDUITransmission, CInt(ELabel.EmnuPlanning))
        mnuRcvPartInvPlanning.Text = MMessage.FindMessage(EUIDataDomain.EUIDDUITransmission, CInt(ELabel.EmnuPlanning))

        ' The toolbar button and the mnuTransmissionConfig item open the same dialog. Load hides
        ' the button whenever it disables that menu item.
        ToolStripButtonConfig.ToolTipText = MMessage.FindMessage(EUIDataDomain.EUIDDUITransmission, CInt(ELabel.ETTConfig))
    End Sub

    Public Sub mnuAbout_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuAbout.Click


        ' Shows the shared About box with the transmission application entry, so the title and
        ' icon match those used in Load.
        GUIGUIGlobal_definst.GU.ShowAbout(GPLApplication.ApplicationEnum.ETransmission)
    End Sub

    ''' <summary>
    ''' Opens the send planning for the "#CASH" model code. The direction chosen here, not the code,
    ''' tells frmPlanning whether the schedule is for sending or receiving.
    ''' </summary>
    Public Sub mnuADPlanning_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuADPlanning.Click


        ' Envoi vers Transmission du Planning des Accounting data

        frmPlanning.Init("#CASH", (GTransmission.GDeclaration.ETransDir.ETransDirSend), Nothing)

    End Sub

    ''' <summary>
    ''' The help viewer gets this window's handle as a 32-bit integer to use as its owner.
    ''' </summary>
    Public Sub mnuhelp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuhelp.Click


        ' Affiche l'aide

        MHelp.Display((Me.Handle.ToInt32))
    End Sub

    ''' <summary>
    ''' A new log window is created on each click and shown modally, so no log state is kept between
    ''' two openings.
    ''' </summary>
    Public Sub mnuLog_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuLog.Click

        Dim FrmLog As New frmLog

        FrmLog.ShowDialog()

    End Sub

    ''' <summary>
    ''' Opens the accounting import with the disk mode. The sibling handler below opens the same
    ''' window with the direct mode for the local folder.
    ''' </summary>
    Public Sub mnuRcvPartAccDK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuRcvPartAccDK.Click

        Dim Win As New frmAccountingImport

        With Win
            .transmissionMode = GDeclaration.ETypeImport.ETYDisk
            .ShowDialog()
        End With

    End Sub

    Public Sub mnuRcvPartAccLoc_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuRcvPartAccLoc.Click

        Dim Win As New frmAccountingImport

        With Win
            .transmissionMode = GDeclaration.ETypeImport.ETYDirect
            .ShowDialog()
        End With

    End Sub

    ''' <summary>
    ''' Receive planning for the "#COMP" code, which is the same code mnuSndPartAccPlanning_Click
    ''' schedules for sending.
    ''' </summary>
    Public Sub mnuRcvPartAccPlanning_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuRcvPartAccPlanning.Click


        frmPlanning.Init("#COMP", GTransmission.GDeclaration.ETransDir.ETransDirReception, Nothing)

    End Sub

    Public Sub mnuRcvPartInvDK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuRcvPartInvDK.Click


        Dim Win As New frmInvoicingImport

        With Win
            .transmissionMode = GDeclaration.ETypeImport.ETYDisk
            .ShowDialog()
        End With

    End Sub

    Public Sub mnuRcvPartInvLoc_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuRcvPartInvLoc.Click
        Dim Win As New frmInvoicingImport

        With Win
            .transmissionMode = GDeclaration.ETypeImport.ETYDirect
            .ShowDialog()
        End With

    End Sub

    ''' <summary>
    ''' Imports the customer extract from the removable drive. After the drive is chosen, client.zip
    ''' is unpacked into the temporary folder that Impcli2 reads from, and then merged into the
    ''' local database.
    ''' </summary>
    Public Sub mnuRcvPartCustDK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        Dim szTemp As String = String.Empty
        Dim FSDrive As New GBasic.GDrive
        Dim bOK As Boolean

        ' Receive a part of customer from transmission diskette to customer server
        '***************************************************************

        If Not GTrans.ShowAndSaveRemovableDiskDrive Then Exit Sub

        ' The wait cursor is set only after the drive prompt. Leaving at the prompt does not touch
        ' the cursor, and every later path resets it at the end.
        Me.Cursor = Cursors.WaitCursor

        FSDrive.Value = GBasicGBGlobal_definst.GB.Drive
        ' The three arguments are passed to the drive check as they stand. When it returns False
        ' nothing is extracted, and the user only sees the cancel message.
        If FSDrive.IsAccessible(False, True, False) Then

            'decompress file

            MyStatusBar.State(1, MMessage.FindMessage(EUIDataDomain.EUIDDUITransmission, CInt(ELabel.EstbReceiving)) & "...")
            ' Paths are joined by plain concatenation, so GB.Drive must end with a separator: a
            ' drive of A:\ gives A:\client.zip. The target folder Temp\geski7\expcli must stay
            ' identical to the one Impcli2 builds for cli.mdb.
            bOK = GBasicGBGlobal_definst.GB.UnZIPInTemp(GBasicGBGlobal_definst.GB.Drive + "client.zip", GBasicGBGlobal_definst.GB.Temp + "\geski7\expcli", "*.*", True, szTemp, False)
            MyStatusBar.State(1, "")

            ' The result of the extraction is not tested. Only Impcli2's result picks between the
            ' success message and the display of GT.Error.
            bOK = Impcli2()
            If bOK Then
                MsgBox(MMessage.FindMessage(EUIDataDomain.EUIDDUITransmission, CInt(ELabel.EReceptionPartCustDK)), MsgBoxStyle.OkOnly, MMessage.FindMessage(EUIDataDomain.EUIDDUITransmission, CInt(ELabel.ESCToDiskTitlePC)) & "...")
            Else
                Call GUI.GErrorMessage.Display(GTransmissionGTGlobal_definst.GT.Error, True, "")
            End If
        Else
            ' The drive could not be reached, so the cancel message is shown and no file is read.
            MsgBox(MMessage.FindMessage(EUIDataDomain.EUIDDUITransmission, CInt(ELabel.ECancel)), MsgBoxStyle.OkOnly, MMessage.FindMessage(EUIDataDomain.EUIDDUITransmission, CInt(ELabel.ECancelTitle)) & "...")

        End If

        Me.Cursor = Cursors.Default

    End Sub

    ''' <summary>
    ''' Same import as mnuRcvPartCustDK_Click, but the zip is read from the worktrans folder under
    ''' G7Path. There is no drive prompt or accessibility check, and the extraction target is the
    ''' same temporary folder Impcli2 expects.
    ''' </summary>
    Public Sub mnuRcvPartCustLoc_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        Dim szTemp As String = String.Empty
        Dim FSDrive As New GBasic.GDrive
        Dim bOK As Boolean

        ' Receive a part of customer from G7 folder to customer server
        '***************************************************************

        MyStatusBar.State(1, MMessage.FindMessage(EUIDataDomain.EUIDDUITransmission, CInt(ELabel.EstbReceiving)) & "...")
        bOK = GBasicGBGlobal_definst.GB.UnZIPInTemp(GBasicGBGlobal_definst.GB.G7Path + "\worktrans\client.zip", GBasicGBGlobal_definst.GB.Temp + "\geski7\expcli", "*.*", True, szTemp, False)
        MyStatusBar.State(1, "")

        ' As in the disk variant, the result of the extraction is overwritten, and the import
        ' result alone decides which message appears.
        bOK = Impcli2()
        If bOK Then
            MsgBox(MMessage.FindMessage(EUIDataDomain.EUIDDUITransmission, CInt(ELabel.EReceptionPartCustDK)), MsgBoxStyle.OkOnly, MMessage.FindMessage(EUIDataDomain.EUIDDUITransmission, CInt(ELabel.ESCToDiskTitlePC)) & "...")
        Else
            Call GUI.GErrorMessage.Display(GTransmissionGTGlobal_definst.GT.Error, True, "")
        End If


        Me.Cursor = Cursors.Default

    End Sub


    ''' <summary>
    ''' Receive planning for the "#FACT" code, matching the code mnuSndPartInvPlanning_Click uses
    ''' for sending.
    ''' </summary>
    Public Sub mnuRcvPartInvPlanning_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuRcvPartInvPlanning.Click

        ' Recoit le Planning des donnée de Facturation

        frmPlanning.Init("#FACT", GTransmission.GDeclaration.ETransDir.ETransDirReception, Nothing)

    End Sub

    ''' <summary>
    ''' Sends the general data model "#GD" to the removable drive. The drive prompt comes first, and
    ''' cancelling it stops the send before DoTransmission is called.
    ''' </summary>
    Public Sub mnuGDToDisk_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuGDToDisk.Click


        ' Envoi des données générales via disquette
        '************************************************************************

        If Not GTrans.ShowAndSaveRemovableDiskDrive() Then Exit Sub
        GTrans.DoTransmission("#GD", GTransmission.GDeclaration.ETransDir.ETransDirSend, GTransmission.GDeclaration.ETransMode.ETransModeDisk, Nothing, Nothing)

    End Sub

    ''' <summary>
    ''' Network send of the same "#GD" model. There is no drive prompt because no removable medium
    ''' is involved.
    ''' </summary>
    Public Sub mnuGDToNetwork_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuGDToNetwork.Click

        Call GTrans.DoTransmission("#GD", GTransmission.GDeclaration.ETransDir.ETransDirSend, GTransmission.GDeclaration.ETransMode.ETransModeNetwork, Nothing, Nothing)

    End Sub

    ''' <summary>
    ''' Validation uses its own direction and mode values rather than the send ones, both passed
    ''' together to DoTransmission.
    ''' </summary>
    Public Sub mnuGDValidate_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuGDValidate.Click
        GTrans.DoTransmission("#GD", GTransmission.GDeclaration.ETransDir.ETDirValidate, GTransmission.GDeclaration.ETransMode.EtransModeValidate, Nothing, Nothing)


    End Sub

    ''' <summary>
    ''' Disk reception of "#GD" needs a fresh drive choice, like the disk send.
    ''' </summary>
    Public Sub mnuDiskToGD_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuDiskToGD.Click

        If Not GTrans.ShowAndSaveRemovableDiskDrive() Then Exit Sub
        GTrans.DoTransmission("#GD", GTransmission.GDeclaration.ETransDir.ETransDirReception, GTransmission.GDeclaration.ETransMode.ETransModeDisk, Nothing, Nothing)


    End Sub

    ''' <summary>
    ''' Network reception of "#GD". The last two arguments of DoTransmission are left as Nothing
    ''' here, as in every call in this form.
    ''' </summary>
    Public Sub mnuNetworkToGD_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuNetworkToGD.Click


        Call GTrans.DoTransmission("#GD", GTransmission.GDeclaration.ETransDir.ETransDirReception, GTransmission.GDeclaration.ETransMode.ETransModeNetwork, Nothing, Nothing)

    End Sub

    ''' <summary>
    ''' Local import of "#GD" from a folder rather than a removable medium, using the local import
    ''' mode.
    ''' </summary>
    Public Sub mnuLocalToGD_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuLocalToGD.Click

        Call GTrans.DoTransmission("#GD", GTransmission.GDeclaration.ETransDir.ETransDirReception, GTransmission.GDeclaration.ETransMode.ETModeLocImport, Nothing, Nothing)

    End Sub


    ''' <summary>
    ''' Receive planning for the general data code "#GD".
    ''' </summary>
    Public Sub mnuRecvGDPln_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuRecvGDPln.Click


        ' Recoit le Planning des données générales

        frmPlanning.Init("#GD", GTransmission.GDeclaration.ETransDir.ETransDirReception, Nothing)

    End Sub

    ''' <summary>
    ''' Opens the accounting data send window in disk mode. The flag must be set before ShowDialog,
    ''' because the dialog runs modally and reads it while open.
    ''' </summary>
    Public Sub mnuADToDisk_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuADToDisk.Click
        Me.Cursor = Cursors.WaitCursor
        With New frmSendingAD
            .bSendDisk = True
            Call .ShowDialog()
        End With
        Me.Cursor = Cursors.Default

    End Sub

    ''' <summary>
    ''' Same window in network mode. The wait cursor stays on this form while the modal dialog is
    ''' open.
    ''' </summary>
    Public Sub mnuADToNetwork_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuADToNetwork.Click


        Me.Cursor = Cursors.WaitCursor
        With New frmSendingAD
            .bSendDisk = False
            .ShowDialog()
        End With
        Me.Cursor = Cursors.Default


    End Sub


    ''' <summary>
    ''' Writes the device configuration of the active season to the removable drive as Device.zip,
    ''' without compression. mnuReceptionDeviceConfig_Click unpacks the same file on the receiving
    ''' side.
    ''' </summary>
    Public Sub mnuDCToDisk_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuDCToDisk.Click
        Dim FE As New GUI.GErrorMessage
        Dim szDeviceFile As String
        Dim Collect As New GBasic.GCollectionString
        Dim bRet As Boolean = True
        '*****************************************************************

        If Not GTrans.ShowAndSaveRemovableDiskDrive() Then Exit Sub
        Me.Cursor = Cursors.WaitCursor

        ' The source path depends on the active season: with GLocalPath C:\G and season S1 the
        ' file is C:\G\LocalIni\S1\GDevice.ini.
        szDeviceFile = GBasicGBGlobal_definst.GB.GLocalPath & "\LocalIni\" & GBasicGBGlobal_definst.GB.ActiveSeasonCode & "\GDevice.ini"
        Collect.Add(szDeviceFile)
        ' GLocalPath is passed as the base folder, and the reception handler extracts Device.zip
        ' back into GLocalPath. Both sides must use the same root for the file to land in its
        ' LocalIni folder.
        bRet = GBasicGBGlobal_definst.GB.ZIPFiles(GBasicGBGlobal_definst.GB.GLocalPath, Collect, GBasicGBGlobal_definst.GB.Drive + "Device.zip", True, True, False, "", "", GBasic.GDeclaration.EZipFactor.EZFStore, False)

        ' Only success is reported. When ZIPFiles returns False, nothing is shown here, and the
        ' cursor is reset below either way.
        If bRet Then
            MsgBox(MMessage.FindMessage(EUIDataDomain.EUIDDUITransmission, CInt(ELabel.EDCToDiskOk)), MsgBoxStyle.OkOnly, MMessage.FindMessage(EUIDataDomain.EUIDDUITransmission, CInt(ELabel.ESendingDCToDiskTitle)) & "...")
        End If
        Me.Cursor = Cursors.Default

    End Sub

    ''' <summary>
    ''' Sends the device configuration by modem. GetAllConfiguredCashDesks fills the dialog's
    ''' CDLists before it opens, so the dialog starts with the cash desks configured for this
    ''' company and desk.
    ''' </summary>
    Public Sub mnuDCToModem_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuDCToModem.Click


        Dim bRet As Boolean
        Dim OneFrm As New frmSendingDC

        ' envoie les configuartions de caisses par Modem modem

        bRet = GTransmissionGTGlobal_definst.GT.GetAllConfiguredCashDesks((UI.Company.Code), (UI.CashDesk.Code), OneFrm.CDLists)

        ' When no configured cash desk is found, the dialog is not opened, and a warning built
        ' from EGDNoConfig and EGDTitleConfig is shown instead.
        If bRet Then

            Me.Cursor = Cursors.WaitCursor
            With OneFrm
                .TWType = GDeclaration.ETypeWindow.ETWModem
                Call .ShowDialog()
            End With
            Me.Cursor = Cursors.Default
        Else
            MsgBox(MMessage.FindMessage(EUIDataDomain.EUIDDUITransmission, CInt(ELabel.EGDNoConfig)), MsgBoxStyle.Exclamation, MMessage.FindMessage(EUIDataDomain.EUIDDUITransmission, CInt(ELabel.EGDTitleConfig)) & "...")
        End If


    End Sub

    ''' <summary>
    ''' Network counterpart of mnuDCToModem_Click. It differs only in the window type set on
    ''' frmSendingDC.
    ''' </summary>
    Public Sub mnuDCToNetwork_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuDCToNetwork.Click

        Dim bRet As Boolean
        Dim OneFrm As New frmSendingDC


        bRet = GTransmissionGTGlobal_definst.GT.GetAllConfiguredCashDesks((UI.Company.Code), (UI.CashDesk.Code), OneFrm.CDLists)

        ' The wait cursor covers only the modal dialog, not the lookup of configured cash desks
        ' above it.
        If bRet Then

            Me.Cursor = Cursors.WaitCursor
            With OneFrm
                .TWType = GDeclaration.ETypeWindow.ETWNetwork
                Call .ShowDialog()
            End With
            Me.Cursor = Cursors.Default
        Else
            MsgBox(MMessage.FindMessage(EUIDataDomain.EUIDDUITransmission, CInt(ELabel.EGDNoConfig)), MsgBoxStyle.Exclamation, MMessage.FindMessage(EUIDataDomain.EUIDDUITransmission, CInt(ELabel.EGDTitleConfig)) & "...")
        End If


    End Sub

    ''' <summary>
    ''' Send planning for the partial accounting code "#COMP", which mnuRcvPartAccPlanning_Click
    ''' uses for reception.
    ''' </summary>
    Public Sub mnuSndPartAccPlanning_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuSndPartAccPlanning.Click


        ' planning des données comptable partielles

        frmPlanning.Init("#COMP", GTransmission.GDeclaration.ETransDir.ETransDirSend, Nothing)

    End Sub

    ''' <summary>
    ''' This handler and the two below open frmExport and differ only in the window type set before
    ''' ShowDialog: disk, network or modem.
    ''' </summary>
    Public Sub mnuSndPartGDDK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)


        Dim Win As New frmExport

        With Win
            .TransmisionType = GDeclaration.ETypeWindow.ETWDisk
            Call .ShowDialog()
        End With


    End Sub

    Public Sub mnuSndPartGDNet_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)


        Dim Win As New frmExport

        With Win
            .TransmisionType = GDeclaration.ETypeWindow.ETWNetwork
            Call .ShowDialog()
        End With


    End Sub

    Public Sub mnuSndPartGDMod_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)


        Dim Win As New frmExport

        With Win
            .TransmisionType = GDeclaration.ETypeWindow.ETWModem
            Call .ShowDialog()
        End With


    End Sub

    ''' <summary>
    ''' Opens frmImport for a local source. The next handler opens it for a disk source.
    ''' </summary>
    Public Sub mnuRcvPartGDLoc_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)


        Dim Win As New frmImport

        With Win
            .TransmisionType = GDeclaration.ETypeImport.ETYlocal
            Call .ShowDialog()
        End With


    End Sub

    Public Sub mnuRcvPartGDDK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)

        '******************************************************************

        Dim Win As New frmImport

        With Win
            .TransmisionType = GDeclaration.ETypeImport.ETYDisk
            Call .ShowDialog()
        End With


    End Sub

    ''' <summary>
    ''' Reception of accounting data from the local folder is left entirely to
    ''' GTrans.ReceiveAccountDataLocal, with no drive prompt.
    ''' </summary>
    Private Sub mnuReceptionAccountDataLocal_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuReceptionAccountDataLocal.Click
        GTrans.ReceiveAccountDataLocal()
    End Sub

    ''' <summary>
    ''' Receives accounting data for each cash state found on the removable drive. It then lists
    ''' what is left on the drive and offers to delete those files, so the disk can be reused.
    ''' </summary>
    Private Sub mnuReceptionAccountDataDisk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuReceptionAccountDataDisk.Click
        ' Receive the Sale Account Data from Disk and save the data in the Local Database
        '*********************************************************************************

        Dim FSDrive As New GBasic.GDrive
        ' Receives the array returned by SearchCashStateToReceive. The array may be Nothing or
        ' empty, and both cases are tested below.
        Dim cashStateCodes() As String
        Dim szDirectory As String
        Dim answer As Short

        ' We Allways Have to get the Drive, because the user can choose
        ' with menu "Network Pathes" another Default Drive

        If Not GTrans.ShowAndSaveRemovableDiskDrive() Then Exit Sub
        ' Disk drive Configure

        FSDrive.Value = GBasicGBGlobal_definst.GB.Drive

        ' Unlike the customer import, the drive check is called here without arguments.
        If Not FSDrive.IsAccessible() Then
            MsgBox(MMessage.FindMessage(EUIDataDomain.EUIDDUITransmission, CInt(ELabel.ECancel)), MsgBoxStyle.OkOnly, MMessage.FindMessage(EUIDataDomain.EUIDDUITransmission, CInt(ELabel.ECancelTitle)) & "...")
            Exit Sub
        End If

        ' Receive the account data for a all Cash State
        cashStateCodes = GTrans.SearchCashStateToReceive(GBasicGBGlobal_definst.GB.Drive)

        ' Nothing or an empty array means no cash state for this company was found on the drive.
        ' The message adds the company code, and the handler stops before any data is received or
        ' any file is deleted.
        If cashStateCodes Is Nothing OrElse cashStateCodes.Length = 0 Then
            MsgBox(MMessage.FindMessage(EUIDataDomain.EUIDDUITransmission, CInt(ELabel.ECSNotFound)) & " " & UI.Company.Code.Value, MsgBoxStyle.Exclamation, MMessage.FindMessage(EUIDataDomain.EUIDDUITransmission, CInt(ELabel.ECancelTitle)))
            Exit Sub
        End If

        ' Each cash state is received in turn with False as the second argument. A failure in one
        ' does not stop the loop, because the returned value is not read.
        For Each cashStateCode As String In cashStateCodes
            GTrans.ReceiveAccountData(cashStateCode, False)
        Next

        ' Show all the Files into the Directory

        Dim ch As String
        ' Builds the list of files for the confirmation box. Each name is preceded by a line
        ' break, so three files A, B and C give the text CRLF A CRLF B CRLF C.
        szDirectory = ""

        ' Dir with a pattern starts the search and each Dir() without arguments returns the next
        ' match. An empty string ends the loop, so an empty drive leaves szDirectory as "".
        ch = Dir(FSDrive.Value & "*.*")
        Do While ch <> ""
            szDirectory = szDirectory & vbCrLf & ch
            ch = Dir()
        Loop

        ' The MsgBox result is narrowed to Short and compared with MsgBoxResult.Yes. Any other
        ' answer leaves the drive untouched.
        answer = CShort(MsgBox(MMessage.FindMessage(EUIDataDomain.EUIDDUITransmission, CInt(ELabel.EDiskEmpty)) & vbCrLf & szDirectory, MsgBoxStyle.YesNo, MMessage.FindMessage(EUIDataDomain.EUIDDUITransmission, CInt(ELabel.EDiskEmptyTitle))))

        If answer = MsgBoxResult.Yes Then
            ' Delete all the files into the directory
            ch = Dir((FSDrive.Value) & "*.*")

            Do While ch <> ""
                ' Every file matched by *.* at the root of the drive is deleted. Names are joined
                ' to FSDrive.Value directly, which again relies on the drive value ending with a
                ' separator.
                Kill(FSDrive.Value + ch)
                ch = Dir()
            Loop
            ' The end-of-cleaning message appears once the loop stops, whether or not any file was
            ' found to delete.
            MsgBox(MMessage.FindMessage(EUIDataDomain.EUIDDUITransmission, CInt(ELabel.EEndCleaning)), MsgBoxStyle.OkOnly, (MMessage.FindMessage(EUIDataDomain.EUIDDUITransmission, CInt(ELabel.EDiskEmptyTitle))))
        End If

    End Sub

    ''' <summary>
    ''' Unpacks Device.zip from the removable drive into GLocalPath. It is the receiving half of
    ''' mnuDCToDisk_Click and writes over the local device configuration files the archive contains.
    ''' </summary>
    Public Sub mnuReceptionDeviceConfig_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuReceptionDeviceConfig.Click
        Dim szTemp As String = String.Empty
        Dim FSDrive As New GBasic.GDrive
        Dim bOK As Boolean

        If Not GTrans.ShowAndSaveRemovableDiskDrive Then Exit Sub
        Me.Cursor = Cursors.WaitCursor

        ' Disk drive Configure

        FSDrive.Value = GBasicGBGlobal_definst.GB.Drive
        ' When the drive cannot be reached, only the cancel message is shown, and the cursor is
        ' reset at the end as on the success path.
        If FSDrive.IsAccessible Then

            'decompress file

            MyStatusBar.State(1, MMessage.FindMessage(EUIDataDomain.EUIDDUITransmission, CInt(ELabel.EstbReceiving)) & "...")
            ' The status bar text is cleared right after extraction, before the result is checked,
            ' so it never stays visible behind a message box.
            bOK = GBasicGBGlobal_definst.GB.UnZIPInTemp(GBasicGBGlobal_definst.GB.Drive + "Device.zip", GBasicGBGlobal_definst.GB.GLocalPath, "*.*", True, szTemp, False)
            MyStatusBar.State(1, "")

            If bOK Then
                MsgBox(MMessage.FindMessage(EUIDataDomain.EUIDDUITransmission, CInt(ELabel.EReceptionToDCOk)), MsgBoxStyle.OkOnly, MMessage.FindMessage(EUIDataDomain.EUIDDUITransmission, CInt(ELabel.EDCToDiskTitleDC)) & "...")
            Else
                Call GUI.GErrorMessage.Display(GTransmissionGTGlobal_definst.GT.Error, True, "")
            End If
        Else
            MsgBox(MMessage.FindMessage(EUIDataDomain.EUIDDUITransmission, CInt(ELabel.ECancel)), MsgBoxStyle.OkOnly, MMessage.FindMessage(EUIDataDomain.EUIDDUITransmission, CInt(ELabel.ECancelTitle)) & "...")
        End If

        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Unpacks Sale.zip from the removable drive into GLocalPath. The flow is the same as for the
    ''' device configuration, with different success messages.
    ''' </summary>
    Public Sub mnuReceptionSaleConfig_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuReceptionSaleConfig.Click

        Dim szTemp As String = String.Empty
        Dim FSDrive As New GBasic.GDrive
        Dim bOK As Boolean

        If Not GTrans.ShowAndSaveRemovableDiskDrive Then Exit Sub
        Me.Cursor = Cursors.WaitCursor

        ' Disk drive Configure

        FSDrive.Value = GBasicGBGlobal_definst.GB.Drive
        If FSDrive.IsAccessible Then

            'decompress file

            MyStatusBar.State(1, MMessage.FindMessage(EUIDataDomain.EUIDDUITransmission, CInt(ELabel.EstbReceiving)) & "...")
            bOK = GBasicGBGlobal_definst.GB.UnZIPInTemp(GBasicGBGlobal_definst.GB.Drive + "Sale.zip", GBasicGBGlobal_definst.GB.GLocalPath, "*.*", True, szTemp, False)
            MyStatusBar.State(1, "")

            If bOK Then
                MsgBox(MMessage.FindMessage(EUIDataDomain.EUIDDUITransmission, CInt(ELabel.EReceptionToSCOk)), MsgBoxStyle.OkOnly, MMessage.FindMessage(EUIDataDomain.EUIDDUITransmission, CInt(ELabel.ESCToDiskTitleSC)) & "...")
            Else
                Call GUI.GErrorMessage.Display(GTransmissionGTGlobal_definst.GT.Error, True, "")
            End If

        Else
            MsgBox(MMessage.FindMessage(EUIDataDomain.EUIDDUITransmission, CInt(ELabel.ECancel)), MsgBoxStyle.OkOnly, MMessage.FindMessage(EUIDataDomain.EUIDDUITransmission, CInt(ELabel.ECancelTitle)) & "...")

        End If

        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Scrubs the current cash desk after an OK/Cancel confirmation titled with the application
    ''' name. Cancel returns at once, with no cursor or status bar change.
    ''' </summary>
    Public Sub mnuScrubCashDesk_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuScrubCashDesk.Click
        Dim bRet As Boolean
        Dim FE As New GUI.GErrorMessage
        Dim answer As MsgBoxResult

        answer = MsgBox(MMessage.FindMessage(EUIDataDomain.EUIDDUITransmission, CInt(ELabel.ELConfirmScrubingCashDesk)), _
        MsgBoxStyle.Question Or MsgBoxStyle.OkCancel, _
        GGPLApplication_definst.GetApplicationTitle(GPLApplication.ApplicationEnum.ETransmission))

        If answer = MsgBoxResult.Ok Then

            Me.Cursor = Cursors.WaitCursor
            MyStatusBar.State(1, MMessage.FindMessage(EUIDataDomain.EUIDDUITransmission, CInt(ELabel.ELScrubingCashDesk)))

            ' The parentheses around each code make Visual Basic pass the value of the expression.
            ' Even a ByRef parameter therefore cannot reassign the company or cash desk code of
            ' UI.
            bRet = GTransmissionGTGlobal_definst.GT.ScrubCashDesk((UI.Company.Code), (UI.CashDesk.Code))
            Me.Cursor = Cursors.Default
            MyStatusBar.State(1, "")

            ' The cursor and status bar are restored before either outcome is shown, so the error
            ' display or success box appears with a normal cursor.
            If bRet = False Then
                Call GUI.GErrorMessage.Display(GTransmissionGTGlobal_definst.GT.Error, True, "")
            Else
                ' The success box offers OK and Cancel, but its result is not read, so both
                ' buttons just close it.
                MsgBox(MMessage.FindMessage(EUIDataDomain.EUIDDUITransmission, CInt(ELabel.EScrubCashDeskOk)), MsgBoxStyle.OkCancel, GGPLApplication_definst.GetApplicationTitle(GPLApplication.ApplicationEnum.ETransmission))
            End If
        End If
    End Sub


    ''' <summary>
    ''' Opens the sale configuration window in disk mode. Unlike the modem and network variants,
    ''' CDLists is not filled beforehand.
    ''' </summary>
    Public Sub mnuSCToDisk_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuSCToDisk.Click


        Dim Win As New frmSendingSC

        With Win
            .TWType = GDeclaration.ETypeWindow.ETWDisk
            Call .ShowDialog()
        End With


    End Sub

    ''' <summary>
    ''' The wait cursor is set before the cash desk lookup here, so it also covers
    ''' GetAllConfiguredCashDesks. When no desk is configured, the warning is shown and the cursor
    ''' is reset after it.
    ''' </summary>
    Public Sub mnuSCToModem_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuSCToModem.Click


        Dim bRet As Boolean

        ' envoie des configurations de vente de caisse par modem

        Dim OneFrm As New frmSendingSC

        Me.Cursor = Cursors.WaitCursor
        bRet = GTransmissionGTGlobal_definst.GT.GetAllConfiguredCashDesks((UI.Company.Code), (UI.CashDesk.Code), OneFrm.CDLists)
        If bRet Then
            With OneFrm
                .TWType = GDeclaration.ETypeWindow.ETWModem
                Call .ShowDialog()
            End With
        Else
            MsgBox(MMessage.FindMessage(EUIDataDomain.EUIDDUITransmission, CInt(ELabel.EGDNoConfig)), MsgBoxStyle.Exclamation, MMessage.FindMessage(EUIDataDomain.EUIDDUITransmission, CInt(ELabel.EGDTitleConfig)) & "...")
        End If
        Me.Cursor = Cursors.Default

    End Sub


    ''' <summary>
    ''' Network counterpart of mnuSCToModem_Click, with the same lookup and warning. Only the window
    ''' type differs.
    ''' </summary>
    Public Sub mnuSCToNetwork_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuSCToNetwork.Click
        Dim bRet As Boolean

        ' envoie des configurations de vente de caisse par reseau

        Dim OneFrm As New frmSendingSC

        Me.Cursor = Cursors.WaitCursor
        bRet = GTransmissionGTGlobal_definst.GT.GetAllConfiguredCashDesks((UI.Company.Code), (UI.CashDesk.Code), OneFrm.CDLists)
        If bRet Then
            With OneFrm
                .TWType = GDeclaration.ETypeWindow.ETWNetwork
                Call .ShowDialog()
            End With
        Else
            MsgBox(MMessage.FindMessage(EUIDataDomain.EUIDDUITransmission, CInt(ELabel.EGDNoConfig)), MsgBoxStyle.Exclamation, MMessage.FindMessage(EUIDataDomain.EUIDDUITransmission, CInt(ELabel.EGDTitleConfig)) & "...")
        End If
        Me.Cursor = Cursors.Default

    End Sub

    ''' <summary>
    ''' The partial accounting export takes its medium from transmissionMode, set to disk here and
    ''' to network in the next handler, before the modal dialog opens.
    ''' </summary>
    Public Sub mnuSndPartAccDK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuSndPartAccDK.Click

        Dim Win As New frmAccountingExport

        With Win
            .transmissionMode = GTransmission.GDeclaration.ETransMode.ETransModeDisk
            .ShowDialog()
        End With
    End Sub

    Public Sub mnuSndPartAccNet_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuSndPartAccNet.Click

        Dim Win As New frmAccountingExport

        With Win
            .transmissionMode = GTransmission.GDeclaration.ETransMode.ETransModeNetwork
            .ShowDialog()
        End With
    End Sub

    ''' <summary>
    ''' The partial invoicing export uses the same pattern, with the medium set through
    ''' transmissionMode before ShowDialog.
    ''' </summary>
    Public Sub mnuSndPartInvDK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuSndPartInvDK.Click


        Dim Win As New frmInvoicingExport

        With Win
            .transmissionMode = GTransmission.GDeclaration.ETransMode.ETransModeDisk
            .ShowDialog()
        End With

    End Sub

    Public Sub mnuSndPartInvNet_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuSndPartInvNet.Click


        Dim Win As New frmInvoicingExport

        With Win
            .transmissionMode = GTransmission.GDeclaration.ETransMode.ETransModeNetwork
            .ShowDialog()
        End With
    End Sub
    ''' <summary>
    ''' This handler and the two below open FrmPartialDate and differ only in MediaType: disk, modem
    ''' or network.
    ''' </summary>
    Public Sub mnuSndPartCustDK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)

        ' Send a part of customer from gpserver to the transmission diskette

        Dim Win As New FrmPartialDate

        With Win
            .MediaType = GDeclaration.ETypeWindow.ETWDisk
            Call .ShowDialog()
        End With


    End Sub

    Public Sub mnuSndPartCustMod_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)


        Dim Win As New FrmPartialDate
        With Win
            .MediaType = GDeclaration.ETypeWindow.ETWModem
            Call .ShowDialog()
        End With


    End Sub

    Public Sub mnuSndPartCustNet_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)

        Dim Win As New FrmPartialDate
        With Win
            .MediaType = GDeclaration.ETypeWindow.ETWNetwork
            Call .ShowDialog()
        End With


    End Sub

    ''' <summary>
    ''' Send planning for the invoicing code "#FACT".
    ''' </summary>
    Public Sub mnuSndPartInvPlanning_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuSndPartInvPlanning.Click

        ' planning des données de facturations

        frmPlanning.Init("#FACT", GTransmission.GDeclaration.ETransDir.ETransDirSend, Nothing)

    End Sub

    ''' <summary>
    ''' Runs once when the window loads. It loads mail settings and the transmission models,
    ''' translates the menus, sets the title, and then enables or disables each menu from the
    ''' company count and the cashier's rights.
    ''' </summary>
    Private Sub frmTransmission_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Load

        ' Empty cash desk object that FindMaster receives below. Only the Boolean result of those
        ' calls is used in this method.
        Dim Cash As New GData.GCashDesk
        ' activer la souris sablier 

        Me.Cursor = Cursors.WaitCursor

        ' Icon and title both use the transmission application entry, so they stay consistent with
        ' the About box.
        Icon = GGPLApplication_definst.GetApplicationIcon(GPLApplication.ApplicationEnum.ETransmission)
        ' The mail configuration is loaded for the current company code. Any later transmission
        ' that sends mail relies on this call having been made here.
        GTransmissionGTGlobal_definst.GT.ConfigMail.Load(UI.Company.Code.Value)
        ' The models must be loaded before LoadUserMenus at the end of this method, which builds
        ' one send and one receive submenu for each loaded model.
        GTrans.LoadTransmissionModels()
        ' traduire le Menu principal

        LoadMessage()

        ' Links the shared form helper to this window before Title uses it.
        MyForm.Frm = Me

        ' An admin cashier is shown by code, and any other cashier by surname and name, in the
        ' window title.
        If UI.Cashier.IsAdmin Then
            MyForm.Title(GPLApplication.ApplicationEnum.ETransmission, UI.Company.Name.Value, UI.Cashier.Code.Value, "")
        Else
            MyForm.Title(GPLApplication.ApplicationEnum.ETransmission, UI.Company.Name.Value, UI.Cashier.Surname.Value & " " & UI.Cashier.Name.Value, "")
        End If

        ' Initialiser le tableau de bord
        MyStatusBar = New GUI.GStatusBar(StatusBar1)

        ' The background picture is loaded only for non-admin cashiers, and only when a picture
        ' name is set.
        If Not UI.Cashier.IsAdmin Then

            If UI.PictureName <> "" Then
                Try
                    ' Any exception from loading the image is swallowed, so a missing or
                    ' unreadable picture leaves the default background.
                    Me.BackgroundImage = System.Drawing.Image.FromFile(UI.PictureName)
                Catch
                End Try
            End If
        End If

        ' activer la souris sablier 

        Me.Cursor = Cursors.Default

        ' With no company, or an admin connection, almost every transmission menu is disabled. The
        ' method then returns before the rights below are read and before LoadUserMenus, so no
        ' model submenus are added.
        If GDataGDGlobal_definst.GD.NumberOfCompany = 0 Or bConnectAdmin = True Then
            mnuTransmissionConfig.Enabled = False
            mnuScrubCashDesk.Enabled = False
            ToolStripButtonConfig.Visible = False
            mnuSending.Enabled = False
            mnuReceptionAccountData.Enabled = False
            mnuReceptionSaleConfig.Enabled = False
            mnuReceptionDeviceConfig.Enabled = False
            mnuNetworkToGD.Enabled = False
            mnuGDValidate.Enabled = False
            ' Disk reception of general data is the one data transfer left enabled in this
            ' restricted mode.
            mnuDiskToGD.Enabled = True
            mnuReceivePartialAccount.Enabled = False
            mnuSendPartialAccount.Enabled = False
            mnuReceivePartialInvoice.Enabled = False
            mnuSendPartialInvoice.Enabled = False
            mnuPartialImport.Enabled = False
            mnuPartialExport.Enabled = False
            Exit Sub
        End If


        ' Authorisation mask of the cash desk. Only bits 1 and 8 are read below.
        Dim Msk As Short
        Dim AllowCA, AllowCG, AllowST, AllowMC, AllowPL As Boolean

        ' The STPlanning right governs every planning item, both the fixed ones here and, through
        ' Allow inside LoadUserMenus, the model ones.
        AllowPL = UI.Cashier.Allow("STPlanning")

        ' Enabled is set first, and visibility then depends on IsPartialAccountInvoiceEnabled. The
        ' rights checks further down can still disable an item that is shown.
        mnuPartialImport.Enabled = True
        mnuPartialExport.Enabled = True
        If IsPartialAccountInvoiceEnabled() Then
            mnuPartialExport.Visible = True
            mnuPartialImport.Visible = True
        Else
            mnuPartialImport.Visible = False
            mnuPartialExport.Visible = False
        End If

        ' les autorisations 'Cash 
        Msk = UI.CashDesk.GetAuthorization()

        ' Bit tests on the mask: 9 gives AllowCA and AllowST both True, 8 gives only AllowST, and
        ' 0 gives neither.
        AllowCA = (Msk And 1) <> 0
        AllowST = (Msk And 8) <> 0

        ' FindMaster with the export direction tells whether a master exists for accounting export
        ' (AllowMC). The planning direction gives AllowCG.
        AllowMC = UI.CashDesk.FindMaster(Cash, GData.GDeclaration.ETransmissionDirection.ETDexport)
        AllowCG = UI.CashDesk.FindMaster(Cash, GData.GDeclaration.ETransmissionDirection.ETDPlanning)

        ' Emission des données Comptables    Si CDM et Si ST
        mnuSendingAccountData.Enabled = AllowMC And UI.Cashier.Allow("STSendAD")
        ' Each data menu needs both the cash desk condition and the named cashier right. For
        ' example, AllowST True without STReceptAD still disables accounting reception.
        mnuReceptionAccountData.Enabled = AllowST And UI.Cashier.Allow("STReceptAD")
        mnuReceptionGeneralData.Enabled = AllowCG And UI.Cashier.Allow("STReceptGD")


        mnuADPlanning.Enabled = AllowPL

        ' Sending general data depends on the cashier right alone, with no cash desk condition.
        mnuSendingGeneralData.Enabled = UI.Cashier.Allow("STSendGD")
        mnuRecvGDPln.Enabled = AllowPL
        ' Config Menu Transmission , Config render invisible
        If Not UI.Cashier.Allow("STConfiguration") Then
            ' Without the configuration right, the menu item is disabled and the matching toolbar
            ' button is hidden.
            mnuTransmissionConfig.Enabled = False
            ToolStripButtonConfig.Visible = False
        End If

        ' Config de Vente    Invisible SI SIC

        If GDataGDGlobal_definst.GD.GDConfig.SaleProfileWithInventory.Value Or Not UI.Cashier.Allow("STSendSale") Then
            ' The sale configuration send is disabled when the sale profile works with inventory,
            ' or when the cashier lacks STSendSale.
            mnuSendingSaleConfig.Enabled = False
        End If

        ' Config Device Invisible si pas de droits
        If Not UI.Cashier.Allow("STSendDevice") Then
            mnuSendingDeviceConfig.Enabled = False
        End If

        ' Config de Vente invisible
        If GDataGDGlobal_definst.GD.GDConfig.SaleProfileWithInventory.Value Or Not UI.Cashier.Allow("STReceptSale") Then
            ' The same inventory condition also disables reception of the sale configuration,
            ' together with the STReceptSale right.
            mnuReceptionSaleConfig.Enabled = False
        End If

        ' Device Config invisible
        If Not UI.Cashier.Allow("STReceptDevice") Then
            mnuReceptionDeviceConfig.Enabled = False
        End If

        ' Scrubbing needs both conditions: this desk is the master for accounting, and the cashier
        ' holds STScrub.
        If Not (UI.CashDesk.IsMasterCashDeskForAccounting() And UI.Cashier.Allow("STScrub")) Then
            mnuScrubCashDesk.Enabled = False
        End If


        ' A parent partial menu is disabled only when neither the accounting right nor the
        ' invoicing right for that direction is held. Each child is then checked on its own below.
        If (Not UI.Cashier.Allow("STAccountingPartExport")) AndAlso (Not UI.Cashier.Allow("STInvoicingPartExport")) Then
            mnuPartialExport.Enabled = False

        End If

        If (Not UI.Cashier.Allow("STAccountingPartImport")) AndAlso (Not UI.Cashier.Allow("STInvoicingPartImport")) Then
            mnuPartialImport.Enabled = False
        End If

        ' A cashier holding only the invoicing export right thus keeps mnuPartialExport enabled,
        ' with only its accounting entry disabled.
        If Not UI.Cashier.Allow("STAccountingPartExport") Then
            mnuSendPartialAccount.Enabled = False


        End If

        If Not UI.Cashier.Allow("STAccountingPartImport") Then
            mnuReceivePartialAccount.Enabled = False


        End If

        If Not UI.Cashier.Allow("STInvoicingPartExport") Then
            mnuSendPartialInvoice.Enabled = False


        End If

        If Not UI.Cashier.Allow("STInvoicingPartImport") Then
            mnuReceivePartialInvoice.Enabled = False


        End If

        ' The partial planning entries follow the STPlanning right alone.
        mnuSndPartInvPlanning.Enabled = AllowPL
        mnuSndPartAccPlanning.Enabled = AllowPL
        mnuRcvPartAccPlanning.Enabled = AllowPL
        mnuRcvPartInvPlanning.Enabled = AllowPL
        ' The arguments map by position to bRecvGD, bRecvAD, bSendGD and bSendAD. General data
        ' reception therefore follows AllowCG, accounting reception AllowST, general data sending
        ' AllowCA, and accounting sending AllowMC.
        LoadUserMenus(AllowCG, AllowST, AllowCA, AllowMC)

    End Sub

    Private Sub frmTransmission_Closing(ByVal eventSender As System.Object, ByVal eventArgs As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        ' exit application
        '***********************************************

        If GUI.GMessageBox.Display(GUI.GDeclaration.ETypeMessageBox.ETMBConfirmExit) <> MsgBoxResult.Yes Then
            ' Any answer other than Yes cancels the close. This also applies when the exit menu
            ' calls Me.Close.
            eventArgs.Cancel = True
        End If
    End Sub

    ''' <summary>
    ''' Runs only after the close was confirmed, and disconnects the current cashier.
    ''' </summary>
    Private Sub frmTransmission_Closed(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Closed

        ' Force the End of the program
        UI.Cashier.Disconnect()

    End Sub

    ''' <summary>
    ''' Opens the transmission configuration modally, the same dialog as the toolbar button.
    ''' </summary>
    Public Sub mnuTransmissionConfig_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuTransmissionConfig.Click

        Dim Win As New frmConfig


        Call Win.ShowDialog()


    End Sub

    Public Sub mnuTransmissionExit_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuTransmissionExit.Click


        ' Goes through the normal close path, so the confirmation in frmTransmission_Closing still
        ' applies.
        Me.Close()

    End Sub

    ''' <summary>
    ''' Handlers attached in LoadUserMenus to each model's leaf items. The sender is the leaf item,
    ''' and GetModelRecv finds the model code from that item's parent submenu.
    ''' </summary>
    Public Sub mnuRecvDsk_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)

        ' Reception depuis le Modele par Disquette

        GTrans.DoTransmission(GetModelRecv(eventSender), GTransmission.GDeclaration.ETransDir.ETransDirReception, GTransmission.GDeclaration.ETransMode.ETransModeDisk, Nothing, Nothing)

    End Sub

    ''' <summary>
    ''' Local import for the model whose receive submenu holds the clicked item.
    ''' </summary>
    Public Sub mnuRecvLoc_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)

        ' Reception depuis le Modele en Local

        GTrans.DoTransmission(GetModelRecv(eventSender), GTransmission.GDeclaration.ETransDir.ETransDirReception, GTransmission.GDeclaration.ETransMode.ETModeLocImport, Nothing, Nothing)

    End Sub

    ''' <summary>
    ''' Network reception for the model whose receive submenu holds the clicked item.
    ''' </summary>
    Public Sub mnuRecvNet_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)

        GTrans.DoTransmission(GetModelRecv(eventSender), GTransmission.GDeclaration.ETransDir.ETransDirReception, GTransmission.GDeclaration.ETransMode.ETransModeNetwork, Nothing, Nothing)

    End Sub

    ''' <summary>
    ''' Receive planning for the model under the clicked item, opened through frmPlanning.Init
    ''' instead of DoTransmission.
    ''' </summary>
    Public Sub mnuRecvPln_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)


        frmPlanning.Init(GetModelRecv(eventSender), GTransmission.GDeclaration.ETransDir.ETransDirReception, Nothing)

    End Sub


    ''' <summary>
    ''' Send handlers take the model code from GetModelSend, which searches mnuSending rather than
    ''' mnuReception.
    ''' </summary>
    Public Sub mnuSendDsk_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)

        ' Emission vers le Modele par Disquette

        GTrans.DoTransmission(GetModelSend(eventSender), GTransmission.GDeclaration.ETransDir.ETransDirSend, GTransmission.GDeclaration.ETransMode.ETransModeDisk, Nothing, Nothing)

    End Sub

    Public Sub mnuSendNet_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)

        GTrans.DoTransmission(GetModelSend(eventSender), GTransmission.GDeclaration.ETransDir.ETransDirSend, GTransmission.GDeclaration.ETransMode.ETransModeNetwork, Nothing, Nothing)

    End Sub

    ''' <summary>
    ''' Send planning for the model whose send submenu holds the clicked item.
    ''' </summary>
    Public Sub mnuSendPln_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)


        frmPlanning.Init(GetModelSend(eventSender), GTransmission.GDeclaration.ETransDir.ETransDirSend, Nothing)

    End Sub


    ''' <summary>
    ''' Validation for a model uses the same validate direction and mode as the fixed mnuGDValidate
    ''' item.
    ''' </summary>
    Public Sub mnuSendVal_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)


        GTrans.DoTransmission(GetModelSend(eventSender), GTransmission.GDeclaration.ETransDir.ETDirValidate, GTransmission.GDeclaration.ETransMode.EtransModeValidate, Nothing, Nothing)

    End Sub

    ''' <summary>
    ''' Turns the clicked leaf item into a model code. It takes the position of its parent submenu
    ''' in mnuSending and subtracts the separator's position. With the separator at 5 and the parent
    ''' at 7, the model number is 2.
    ''' </summary>
    Private Function GetModelSend(ByVal sender As Object) As String

        Dim id As Integer

        'Search the position of the MenuItem Parent

        id = mnuSending.MenuItems.IndexOf(CType(CType(sender, MenuItem).Parent, MenuItem)) - mnuSepSendUser.Index

        ' The number is used directly as the TransmissionModels index. It works because
        ' LoadUserMenus appends a submenu for each model, hidden ones included, right after the
        ' separator and in collection order.
        With GTrans.TransmissionModels(id)
            GetModelSend = .Code
        End With

    End Function


    ''' <summary>
    ''' Reception counterpart of GetModelSend. It measures the parent's position in mnuReception
    ''' from mnuSepReceiveUser.
    ''' </summary>
    Private Function GetModelRecv(ByVal sender As Object) As String

        Dim id As Integer

        'Search the position of the MenuItem Parent

        id = mnuReception.MenuItems.IndexOf(CType(CType(sender, MenuItem).Parent, MenuItem)) - mnuSepReceiveUser.Index

        With GTrans.TransmissionModels(id)
            GetModelRecv = .Code
        End With

    End Function
    ''' <summary>
    ''' Appends a send and a receive submenu for each transmission model. It then decides which
    ''' submenus are enabled and which leaf items are visible, from the model's settings, its
    ''' direction and the cashier's rights.
    ''' </summary>
    Private Sub LoadUserMenus(ByVal bRecvGD As Boolean, ByVal bRecvAD As Boolean, ByVal bSendGD As Boolean, ByVal bSendAD As Boolean)

        '************************************************************

        Dim UserModels As Boolean
        Dim Model As GTransmission.GTransmissionModel
        Dim Manage As Boolean
        Dim bRecv, bSend As Boolean
        Dim bRcvDisk, bRcvNet, bRcvLoc, bRcvPln As Boolean
        Dim bSendDisk, bSendNet, bSendVal, bSendPln As Boolean
        Dim OneVAL As MenuItem
        Dim OnePlnSend, OneLocRecv, OneNetSend, OneNetRecv, OnePlnRecv, OneDskRecv, OneDskSend As MenuItem
        Dim SendMenu, RecvMenu As MenuItem
        Dim LDSK, LLOC, LNET, LPLN, LVAL As String ' Textes du menu
        Dim I As Integer

        Manage = UI.Cashier.Allow("STPlanning")
        ' Used as the fallback right when a model sets no authorisation code of its own for a
        ' direction.
        UserModels = UI.Cashier.Allow("STUseUserModels")

        ' Preparer les textes du menu
        LDSK = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.ESeferentielDisk)
        ' The captions are read once, before the loop, and shared by all the menu items created
        ' for each model.
        LNET = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EWindowNetwork)
        LLOC = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.ESeferentielLocal)
        LPLN = MMessage.FindMessage(EUIDataDomain.EUIDDUITransmission, CInt(ELabel.EmnuPlanning))
        LVAL = MMessage.FindMessage(EUIDataDomain.EUIDDUITransmission, CInt(ELabel.EmnuValidate))

        ' Créer les menus pour chaque modele
        For Each Model In GTrans.TransmissionModels

            ' Creer 8 Objets MenuItem Gênés et deux Items Menus
            OneDskSend = New MenuItem(LDSK, AddressOf Me.mnuSendDsk_Click)
            ' Eight leaf items are created per model, each wired with AddressOf to one of the
            ' shared handlers. Each handler later finds its model from the parent submenu.
            OneNetSend = New MenuItem(LNET, AddressOf Me.mnuSendNet_Click)
            OnePlnSend = New MenuItem(LPLN, AddressOf Me.mnuSendPln_Click)
            OneVAL = New MenuItem(LVAL, AddressOf Me.mnuSendVal_Click)


            OneDskRecv = New MenuItem(LDSK, AddressOf Me.mnuRecvDsk_Click)
            OneNetRecv = New MenuItem(LNET, AddressOf Me.mnuRecvNet_Click)
            OneLocRecv = New MenuItem(LLOC, AddressOf Me.mnuRecvLoc_Click)
            OnePlnRecv = New MenuItem(LPLN, AddressOf Me.mnuRecvPln_Click)


            ' Both submenus take the model's MenuLabel. The leaf order is disk, network, planning
            ' and validate for sending, and disk, network, local and planning for receiving.
            SendMenu = New MenuItem(Model.MenuLabel, New MenuItem() {OneDskSend, OneNetSend, OnePlnSend, OneVAL})
            RecvMenu = New MenuItem(Model.MenuLabel, New MenuItem() {OneDskRecv, OneNetRecv, OneLocRecv, OnePlnRecv})
            ' Adding happens before the Hide test, so hidden models also take a position. This
            ' keeps each menu position aligned with the model position that GetModelSend and
            ' GetModelRecv rely on.
            mnuSending.MenuItems.Add(SendMenu)
            mnuReception.MenuItems.Add(RecvMenu)

            ' HideModels
            If Model.Hide Then
                ' A hidden model keeps its invisible submenus, is not counted in I, and is skipped
                ' in the rights checks.
                SendMenu.Visible = False
                RecvMenu.Visible = False

            Else

                ' Calcul des autorisations d'utilisation du modele
                Select Case Model.Direction

                    ' The direction picks the data rights that apply. Master models use the
                    ' general data flags and may plan receptions. Accounting models use the
                    ' accounting flags and may plan sends.
                    Case GTransmission.GTransmissionModel.ETransmissionDirection.ETSendReceiveMaster
                        bRecv = bRecvGD
                        bSend = bSendGD
                        bRcvPln = Model.EnablePlanning
                        bSendPln = False

                    ' The flags are declared outside the loop. A Direction value matching none of
                    ' the three cases therefore leaves bRecv, bSend and both planning flags as the
                    ' previous model set them.
                    Case GTransmission.GTransmissionModel.ETransmissionDirection.ETSendReceiveAD
                        bRecv = bRecvAD
                        bSend = bSendAD
                        bRcvPln = False
                        bSendPln = Model.EnablePlanning

                    ' Network-only models start with both directions allowed and no planning. The
                    ' model's own codes or UserModels then decide.
                    Case GTransmission.GTransmissionModel.ETransmissionDirection.ETSendNetwork
                        bRecv = True
                        bSend = True
                        bRcvPln = False
                        bSendPln = False
                End Select

                ' A non-empty CodeAuthorizeRecv is checked as a cashier right, and an empty one
                ' falls back to STUseUserModels. For example, with no code and no STUseUserModels,
                ' the receive submenu ends up disabled.
                If bRecv Then
                    ' Estime si le modele autorise les transmissions
                    If Model.CodeAuthorizeRecv <> "" Then bRecv = UI.Cashier.Allow(Model.CodeAuthorizeRecv) Else bRecv = UserModels

                End If

                ' Tester aussi pour envoi
                If bSend Then

                    ' Same rule for sending, using CodeAuthorizeSend.
                    If Model.CodeAuthorizeSend <> "" Then bSend = UI.Cashier.Allow(Model.CodeAuthorizeSend) Else bSend = UserModels

                End If

                ' The allowed direction is then narrowed to the media the model enables. With only
                ' disk reception enabled, bRecv stays True and only the disk item is shown. With
                ' no receive medium at all, bRecv becomes False.
                If bRecv Then
                    bRcvDisk = Model.EnableTransDisk
                    bRcvNet = Model.EnableReceiveNetwork
                    bRcvLoc = Model.EnableIndirectTransmission
                    bRecv = bRcvDisk Or bRcvNet Or bRcvLoc

                    ' Planning is kept only when network reception is enabled: a model with
                    ' planning on but no network reception shows no receive planning item.
                    bRcvPln = bRcvPln And bRcvNet
                End If

                If bSend Then
                    bSendDisk = Model.EnableTransDisk
                    bSendNet = Model.EnableSendNetwork
                    bSend = bSendDisk Or bSendNet
                    ' The same rule applies to sending: send planning needs network sending.
                    bSendPln = bSendPln And bSendNet

                    ' The validate item follows the model's UseValidation setting, and only when
                    ' sending is allowed.
                    bSendVal = Model.UseValidation
                End If


                ' A disabled submenu keeps the visibility its items had when created. The leaf
                ' visibility is only set when the direction is allowed.
                RecvMenu.Enabled = bRecv

                If bRecv Then
                    OneDskRecv.Visible = bRcvDisk
                    OneNetRecv.Visible = bRcvNet
                    OneLocRecv.Visible = bRcvLoc
                    OnePlnRecv.Visible = bRcvPln
                End If

                SendMenu.Enabled = bSend
                If bSend Then
                    OneDskSend.Visible = bSendDisk
                    OneNetSend.Visible = bSendNet
                    OnePlnSend.Visible = bSendPln
                    OneVAL.Visible = bSendVal
                End If
                ' Counts the models that are not hidden, whether or not their submenus ended up
                ' enabled.
                I = I + 1
            End If
        Next

        ' The two separators before the model submenus are shown only when at least one model is
        ' not hidden.
        If I > 0 Then
            mnuSepReceiveUser.Visible = True
            mnuSepSendUser.Visible = True
        End If


    End Sub

    ''' <summary>
    ''' Merges customer data from the unzipped cli.mdb into the database behind the dallabex DSN. It
    ''' works table by table through Client, BadgeHisto, ClientSaleOperation and ClientSaleMoreInfo,
    ''' then copies the photos. On an early exit it shows its own message and returns False, the
    ''' Boolean default. Otherwise it returns True when every table was merged and the photos were
    ''' copied.
    ''' </summary>
    Public Function Impcli2() As Boolean
        ' importer la base client dans la base courante par le DataControl
        Dim Req As String
        ' TargetDatabase is the database file registered under the DSN, and the one opened a
        ' second time below for the merge queries.
        Dim TargetDatabase, Path As String
        Dim Dsn As New GBasic.GDsn
        Dim bOK As Boolean
        ' Accumulates the merge results of the four tables. A failed DROP does not affect it,
        ' because each bOK from a DROP is overwritten before being read.
        Dim bMerged As Boolean
        Dim mdao As GBasic.GMDBDAO
        Dim Driver As GBasic.GDeclaration.EDBDriverType

        ' This folder and file name must match the extraction target used by both customer receive
        ' handlers.
        Path = GBasicGBGlobal_definst.GB.Temp & "\geski7\expcli\cli.mdb"

        ' Controle de l'existance

        If Dir(Path, FileAttribute.Normal) = "" Then
            ' A missing cli.mdb stops the import at once with its own message, before any database
            ' is opened.
            MsgBox(MMessage.FindMessage(EUIDataDomain.EUIDDUITransmission, CInt(ELabel.ERNoFile)), MsgBoxStyle.OkOnly, MMessage.FindMessage(EUIDataDomain.EUIDDUITransmission, CInt(ELabel.ESCToDiskTitlePC)) & "...")
            Exit Function
        End If

        ' Controle de la validite

        mdao = New GBasic.GMDBDAO
        ' Opening the extracted file is only a validity check. The object is released straight
        ' away, and the data is then read through the IN clause of the queries below.
        bOK = mdao.Init(Path)

        If Not bOK Then

            MsgBox(MMessage.FindMessage(EUIDataDomain.EUIDDUITransmission, CInt(ELabel.ERInitBDD)), MsgBoxStyle.OkOnly, MMessage.FindMessage(EUIDataDomain.EUIDDUITransmission, CInt(ELabel.ESCToDiskTitlePC)) & "...")
            Exit Function

        End If
        mdao.Dispose()

        ' on verifie maintenant que la table GClient est bien au format du 
        ' premiere mdb et qu'elle contient bien des enregistrements 

        bOK = Dsn.Find("dallabex", Driver)
        ' The target must be registered under the dallabex DSN with the DAO driver. Any other
        ' driver is reported as a database init error.
        If bOK And (Driver = GBasic.GDeclaration.EDBDriverType.EDDriverADOAccess) Then
            ' Only the DSN's database file path is kept. The queries below run on a new GMDBDAO
            ' opened on that file.
            TargetDatabase = Dsn.AccessDBQ
        Else
            MsgBox(MMessage.FindMessage(EUIDataDomain.EUIDDUITransmission, CInt(ELabel.ERInitBDD)), MsgBoxStyle.OkOnly, MMessage.FindMessage(EUIDataDomain.EUIDDUITransmission, CInt(ELabel.ESCToDiskTitlePC)) & "...")
            Exit Function
        End If

        mdao = New GBasic.GMDBDAO
        bOK = mdao.Init(TargetDatabase)

        If Not bOK Then
            MsgBox(MMessage.FindMessage(EUIDataDomain.EUIDDUITransmission, CInt(ELabel.ERInitBDD)), MsgBoxStyle.OkOnly, MMessage.FindMessage(EUIDataDomain.EUIDDUITransmission, CInt(ELabel.ESCToDiskTitlePC)) & "...")
            Exit Function
        End If

        ' Each table is copied from cli.mdb into a staging table in the target. Single quotes in
        ' the path are doubled for the Jet string literal: C:\O'B\cli.mdb becomes
        ' 'C:\O''B\cli.mdb'.
        Req = "SELECT * INTO GClient from GClient in '" & Replace(Path, "'", "''") & "'"
        bOK = mdao.ExecuteQuery(Req)


        If bOK Then
            ' The update step overwrites existing clients matched on CompanyCode and Code. It runs
            ' only when the staging copy succeeded.
            Req = "UPDATE Client INNER JOIN GClient ON (Client.CompanyCode = GClient.CompanyCode)"
            Req = Req & " AND (Client.Code = GClient.Code) SET Client.Name = GClient.Name,"
            Req = Req & "Client.SurName = GClient.SurName,Client.Sex = GClient.Sex,"
            Req = Req & "Client.BirthDate = GClient.BirthDate,Client.Mailing = GClient.Mailing,"
            Req = Req & "Client.Address1 = GClient.Address1,Client.Address2 = GClient.Address2,"
            Req = Req & "Client.Address3 = GClient.Address3,Client.Address4 = GClient.Address4,"
            Req = Req & "Client.PostCode = GClient.PostCode,Client.Town = GClient.Town,"
            Req = Req & "Client.Country_ListCode = GClient.Country_ListCode,"
            Req = Req & "Client.Nationality_ListCode = GClient.Nationality_ListCode,"
            Req = Req & "Client.TelephonNumber = GClient.TelephonNumber,Client.MobilNumber = GClient.MobilNumber,"
            Req = Req & "Client.FaxNumber = GClient.FaxNumber,Client.Mail = GClient.Mail,"
            Req = Req & "Client.Identity_ListCode = GClient.Identity_ListCode,"
            Req = Req & "Client.IdentityNum = GClient.IdentityNum,Client.Comment = GClient.Comment,"
            Req = Req & "Client.Heading_ListCode = GClient.Heading_ListCode,"
            Req = Req & "Client.ContractCustomer_CompanyCode = GClient.ContractCustomer_CompanyCode,"
            Req = Req & "Client.ContractCustomer_Code = GClient.ContractCustomer_Code,"
            Req = Req & "Client.Valid = GClient.Valid,Client.InsertDate = GClient.InsertDate,"
            Req = Req & "Client.UpdateDate = GClient.UpdateDate,Client.ClientType = GClient.ClientType,"
            Req = Req & "Client.CExternalRef = GClient.CExternalRef,Client.Photo = GClient.Photo"
            bOK = mdao.ExecuteQuery(Req)
        End If

        If bOK Then
            ' The insert step adds the staged clients not yet present. The update always runs
            ' first, so a row is either refreshed or inserted, never both.
            Req = "INSERT INTO Client (CompanyCode,Code,Name,SurName,Sex,BirthDate,Mailing,Address1,"
            Req = Req & "Address2,Address3,Address4,PostCode,Town,Country_ListCode,Nationality_ListCode,"
            Req = Req & "TelephonNumber,MobilNumber,FaxNumber,Mail,Identity_ListCode,IdentityNum,Comment,"
            Req = Req & "Heading_ListCode,ContractCustomer_CompanyCode,ContractCustomer_Code,"
            Req = Req & "Valid,InsertDate,"
            Req = Req & "UpdateDate,ClientType,CExternalRef,Photo) SELECT GC.CompanyCode,GC.Code,GC.Name,"
            Req = Req & "GC.SurName,GC.Sex,GC.BirthDate,GC.Mailing,GC.Address1,GC.Address2,GC.Address3,"
            Req = Req & "GC.Address4,GC.PostCode,GC.Town,GC.Country_ListCode,GC.Nationality_ListCode,"
            Req = Req & "GC.TelephonNumber,GC.MobilNumber,GC.FaxNumber,GC.Mail,GC.Identity_ListCode,GC.IdentityNum,"
            Req = Req & "GC.Comment,GC.Heading_ListCode,GC.ContractCustomer_CompanyCode,GC.ContractCustomer_Code,"
            Req = Req & "GC.Valid,"
            Req = Req & "GC.InsertDate,GC.UpdateDate,GC.ClientType,GC.CExternalRef,GC.Photo FROM GClient GC "
            ' New clients are chosen by Code alone, across all companies. A staged client whose
            ' Code already exists in Client under any CompanyCode is not inserted.
            Req = Req & "WHERE GC.Code NOT IN(SELECT Code FROM Client)"
            bOK = mdao.ExecuteQuery(Req)
        End If

        ' The staging table is dropped whatever happened above, so the next import's SELECT INTO
        ' does not meet an existing table. bMerged keeps the result of the merge steps.
        bMerged = bOK
        Req = "DROP TABLE GClient"
        bOK = mdao.ExecuteQuery(Req)

        ' Each later table is still processed after an earlier one fails, so a failed client merge
        ' does not stop the badge history import. The function then returns False.
        Req = "SELECT * INTO GBadgeHisto from GBadgeHisto in '" & Replace(Path, "'", "''") & "'"
        bOK = mdao.ExecuteQuery(Req)

        If bOK Then
            Req = "UPDATE BadgeHisto INNER JOIN GBadgeHisto ON "
            Req = Req & "(BadgeHisto.CompanyCode = GBadgeHisto.CompanyCode)"
            Req = Req & " AND (BadgeHisto.InternalRef = GBadgeHisto.InternalRef) "
            Req = Req & "SET BadgeHisto.Client_Code = GBadgeHisto.Client_Code,"
            Req = Req & "BadgeHisto.NumBadge = GBadgeHisto.NumBadge,"
            Req = Req & "BadgeHisto.CreationDate = GBadgeHisto.CreationDate,"
            Req = Req & "BadgeHisto.DeliveryDate = GBadgeHisto.DeliveryDate,"
            Req = Req & "BadgeHisto.EndValidityDate = GBadgeHisto.EndValidityDate,"
            Req = Req & "BadgeHisto.Valid = GBadgeHisto.Valid,"
            Req = Req & "BadgeHisto.CauseDate = GBadgeHisto.CauseDate,"
            Req = Req & "BadgeHisto.Cause_ListCode = GBadgeHisto.Cause_ListCode,"
            Req = Req & "BadgeHisto.CashState_InternalRef = GBadgeHisto.CashState_InternalRef,"
            Req = Req & "BadgeHisto.Manual = GBadgeHisto.Manual,"
            Req = Req & "BadgeHisto.CardSystemCode = GBadgeHisto.CardSystemCode,"
            Req = Req & "BadgeHisto.CardType = GBadgeHisto.CardType,"
            Req = Req & "BadgeHisto.ContractCode = GBadgeHisto.ContractCode,"
            Req = Req & "BadgeHisto.Main_NumBadge = GBadgeHisto.Main_NumBadge"
            bOK = mdao.ExecuteQuery(Req)
        End If

        ' Badge history rows are updated on CompanyCode and InternalRef, but new rows are chosen
        ' by InternalRef alone.
        If bOK Then
            Req = "INSERT INTO BadgeHisto (CompanyCode,InternalRef,Client_Code,NumBadge,CreationDate,"
            Req = Req & "DeliveryDate,EndValidityDate,Valid,CauseDate,Cause_ListCode,CashState_InternalRef,Manual,CardSystemCode,CardType,ContractCode,Main_NumBadge)"
            Req = Req & " SELECT GB.CompanyCode,GB.InternalRef,GB.Client_Code,GB.NumBadge,"
            Req = Req & "GB.CreationDate,GB.DeliveryDate,GB.EndValidityDate,GB.Valid,GB.CauseDate,GB.Cause_ListCode,"
            Req = Req & "GB.CashState_InternalRef,GB.Manual,GB.CardSystemCode,GB.CardType,GB.ContractCode,GB.Main_NumBadge FROM GBadgeHisto GB "
            Req = Req & "WHERE GB.InternalRef NOT IN(SELECT InternalRef FROM BadgeHisto)"
            bOK = mdao.ExecuteQuery(Req)
        End If

        bMerged = bMerged And bOK
        Req = "DROP TABLE GBadgeHisto"
        bOK = mdao.ExecuteQuery(Req)

        ' Sale operations are keyed on CompanyCode, CashState_InternalRef and InternalRef in both
        ' the update and the insert, through NOT EXISTS.
        Req = "SELECT * INTO GClientSaleOperation from GClientSaleOperation in '" & Replace(Path, "'", "''") & "'"
        bOK = mdao.ExecuteQuery(Req)

        If bOK Then
            Req = "UPDATE ClientSaleOperation INNER JOIN GClientSaleOperation ON "
            Req = Req & "(ClientSaleOperation.CompanyCode = GClientSaleOperation.CompanyCode)"
            Req = Req & " AND (ClientSaleOperation.CashState_InternalRef = GClientSaleOperation.CashState_InternalRef) "
            Req = Req & " AND (ClientSaleOperation.InternalRef = GClientSaleOperation.InternalRef) "
            Req = Req & "SET ClientSaleOperation.AccountingDate = GClientSaleOperation.AccountingDate,"
            Req = Req & "ClientSaleOperation.OperationDate = GClientSaleOperation.OperationDate,"
            Req = Req & "ClientSaleOperation.OperationType = GClientSaleOperation.OperationType,"
            Req = Req & "ClientSaleOperation.NumFirstTicket = GClientSaleOperation.NumFirstTicket,"
            Req = Req & "ClientSaleOperation.StartValidityDate = GClientSaleOperation.StartValidityDate,"
            Req = Req & "ClientSaleOperation.EndValidityDate = GClientSaleOperation.EndValidityDate,"
            Req = Req & "ClientSaleOperation.Amount = GClientSaleOperation.Amount,"
            Req = Req & "ClientSaleOperation.RateTax = GClientSaleOperation.RateTax,"
            Req = Req & "ClientSaleOperation.TicketCompanyCode = GClientSaleOperation.TicketCompanyCode,"
            Req = Req & "ClientSaleOperation.TicketCode = GClientSaleOperation.TicketCode,"
            Req = Req & "ClientSaleOperation.TicketMinUnit = GClientSaleOperation.TicketMinUnit,"
            Req = Req & "ClientSaleOperation.TicketUsage = GClientSaleOperation.TicketUsage,"
            Req = Req & "ClientSaleOperation.TicketLabel = GClientSaleOperation.TicketLabel,"
            Req = Req & "ClientSaleOperation.TicketQuantity = GClientSaleOperation.TicketQuantity,"
            Req = Req & "ClientSaleOperation.MainCurrencyCode = GClientSaleOperation.MainCurrencyCode,"
            Req = Req & "ClientSaleOperation.TicketPrice = GClientSaleOperation.TicketPrice,"
            Req = Req & "ClientSaleOperation.PriceGroupCompanyCode = GClientSaleOperation.PriceGroupCompanyCode,"
            Req = Req & "ClientSaleOperation.PriceGroupCode = GClientSaleOperation.PriceGroupCode,"
            Req = Req & "ClientSaleOperation.ContractCustomerCompanyCode = GClientSaleOperation.ContractCustomerCompanyCode,"
            Req = Req & "ClientSaleOperation.ContractCustomerCode = GClientSaleOperation.ContractCustomerCode,"
            Req = Req & "ClientSaleOperation.Voucher = GClientSaleOperation.Voucher,"
            Req = Req & "ClientSaleOperation.ClientCompanyCode = GClientSaleOperation.ClientCompanyCode,"
            Req = Req & "ClientSaleOperation.ClientCode = GClientSaleOperation.ClientCode,"
            Req = Req & "ClientSaleOperation.MSaleOperation_CompanyCode = GClientSaleOperation.MSaleOperation_CompanyCode,"
            Req = Req & "ClientSaleOperation.MSaleOperation_CashStateRef = GClientSaleOperation.MSaleOperation_CashStateRef,"
            Req = Req & "ClientSaleOperation.MSaleOperation_InternalRef = GClientSaleOperation.MSaleOperation_InternalRef,"
            Req = Req & "ClientSaleOperation.TaxAmount = GClientSaleOperation.TaxAmount,"
            Req = Req & "ClientSaleOperation.OrderCompanyCode = GClientSaleOperation.OrderCompanyCode,"
            Req = Req & "ClientSaleOperation.OrderCode = GClientSaleOperation.OrderCode"
            bOK = mdao.ExecuteQuery(Req)
        End If

        ' NumControlTicket is copied only for new sale operations. The update above leaves it as
        ' it is on existing rows.
        If bOK Then
            Req = "INSERT INTO ClientSaleOperation(CompanyCode,CashState_InternalRef,InternalRef,AccountingDate,"
            Req = Req & "OperationDate,OperationType,NumFirstTicket,StartValidityDate,EndValidityDate,Amount,"
            Req = Req & "RateTax,TicketCompanyCode,TicketCode,TicketMinUnit,TicketUsage,TicketLabel,TicketQuantity,"
            Req = Req & "MainCurrencyCode,TicketPrice,NumControlTicket,PriceGroupCompanyCode,PriceGroupCode,"
            Req = Req & "ContractCustomerCompanyCode,ContractCustomerCode,Voucher,ClientCompanyCode,ClientCode,"
            Req = Req & "MSaleOperation_CompanyCode,MSaleOperation_CashStateRef,MSaleOperation_InternalRef,"
            Req = Req & "TaxAmount,OrderCompanyCode,OrderCode) SELECT GS.CompanyCode,GS.CashState_InternalRef,GS.InternalRef,"
            Req = Req & "GS.AccountingDate,GS.OperationDate,GS.OperationType,GS.NumFirstTicket,"
            Req = Req & "GS.StartValidityDate,GS.EndValidityDate,GS.Amount,GS.RateTax,GS.TicketCompanyCode,"
            Req = Req & "GS.TicketCode,GS.TicketMinUnit,GS.TicketUsage,GS.TicketLabel,GS.TicketQuantity,"
            Req = Req & "GS.MainCurrencyCode,GS.TicketPrice,GS.NumControlTicket,GS.PriceGroupCompanyCode,"
            Req = Req & "GS.PriceGroupCode,GS.ContractCustomerCompanyCode,GS.ContractCustomerCode,"
            Req = Req & "GS.Voucher,GS.ClientCompanyCode,GS.ClientCode,GS.MSaleOperation_CompanyCode,"
            Req = Req & "GS.MSaleOperation_CashStateRef,GS.MSaleOperation_InternalRef,GS.TaxAmount,GS.OrderCompanyCode,GS.OrderCode"
            Req = Req & " FROM GClientSaleOperation GS WHERE NOT EXISTS"
            Req = Req & "(SELECT * FROM ClientSaleOperation WHERE "
            Req = Req & "ClientSaleOperation.CompanyCode = GS.CompanyCode"
            Req = Req & " AND ClientSaleOperation.CashState_InternalRef = GS.CashState_InternalRef"
            Req = Req & " AND ClientSaleOperation.InternalRef = GS.InternalRef)"
            bOK = mdao.ExecuteQuery(Req)
        End If

        bMerged = bMerged And bOK
        Req = "DROP TABLE GClientSaleOperation"
        bOK = mdao.ExecuteQuery(Req)

        ' The additional sale information uses a six-column key, the same in the update join and
        ' in the NOT EXISTS test of the insert.
        Req = "SELECT * INTO GClientSaleMoreInfo from GClientSaleMoreInfo in '" & Replace(Path, "'", "''") & "'"
        bOK = mdao.ExecuteQuery(Req)

        If bOK Then
            Req = "UPDATE ClientSaleMoreInfo INNER JOIN GClientSaleMoreInfo ON "
            Req = Req & "(ClientSaleMoreInfo.ClientSaleOperation_CompanyCode = GClientSaleMoreInfo.ClientSaleOperation_CompanyCode)"
            Req = Req & " AND (ClientSaleMoreInfo.ClientSaleOperation_CashStateRef = GClientSaleMoreInfo.ClientSaleOperation_CashStateRef) "
            Req = Req & " AND (ClientSaleMoreInfo.ClientSaleOperation_InternalRef = GClientSaleMoreInfo.ClientSaleOperation_InternalRef) "
            Req = Req & " AND (ClientSaleMoreInfo.InternalRef = GClientSaleMoreInfo.InternalRef) "
            Req = Req & " AND (ClientSaleMoreInfo.MoreInfoCompanyCode = GClientSaleMoreInfo.MoreInfoCompanyCode) "
            Req = Req & " AND (ClientSaleMoreInfo.MoreInfoCode = GClientSaleMoreInfo.MoreInfoCode) "
            Req = Req & "SET ClientSaleMoreInfo.Info = GClientSaleMoreInfo.Info,"
            Req = Req & "ClientSaleMoreInfo.Quantity = GClientSaleMoreInfo.Quantity,"
            Req = Req & "ClientSaleMoreInfo.NumOrder = GClientSaleMoreInfo.NumOrder"
            bOK = mdao.ExecuteQuery(Req)
        End If

        If bOK Then
            Req = "INSERT INTO ClientSaleMoreInfo(ClientSaleOperation_CompanyCode,ClientSaleOperation_CashStateRef,"
            Req = Req & "ClientSaleOperation_InternalRef,InternalRef,MoreInfoCompanyCode,MoreInfoCode,"
            Req = Req & "Info,Quantity,NumOrder) SELECT GM.ClientSaleOperation_CompanyCode,"
            Req = Req & "GM.ClientSaleOperation_CashStateRef,GM.ClientSaleOperation_InternalRef,"
            Req = Req & "GM.InternalRef,GM.MoreInfoCompanyCode,GM.MoreInfoCode,GM.Info,"
            Req = Req & "GM.Quantity,GM.NumOrder FROM GClientSaleMoreInfo GM WHERE NOT EXISTS"
            Req = Req & "(SELECT * FROM ClientSaleMoreInfo WHERE "
            Req = Req & "ClientSaleMoreInfo.ClientSaleOperation_CompanyCode = GM.ClientSaleOperation_CompanyCode"
            Req = Req & " AND ClientSaleMoreInfo.ClientSaleOperation_CashStateRef = GM.ClientSaleOperation_CashStateRef"
            Req = Req & " AND ClientSaleMoreInfo.ClientSaleOperation_InternalRef = GM.ClientSaleOperation_InternalRef"
            Req = Req & " AND ClientSaleMoreInfo.InternalRef = GM.InternalRef"
            Req = Req & " AND ClientSaleMoreInfo.MoreInfoCompanyCode = GM.MoreInfoCompanyCode"
            Req = Req & " AND ClientSaleMoreInfo.MoreInfoCode = GM.MoreInfoCode)"
            bOK = mdao.ExecuteQuery(Req)
        End If

        bMerged = bMerged And bOK
        Req = "DROP TABLE GClientSaleMoreInfo"
        bOK = mdao.ExecuteQuery(Req)

        ' Path is reused for the photo folder once the database work is done. The cli.mdb path is
        ' not needed after this point.
        Path = DallaBexGGCGlobal_definst.GGC.PathPhoto

        ' Copies every .jpg in the unzipped folder.
        bOK = GBasicGBGlobal_definst.GB.CopyAllDirectory((GBasicGBGlobal_definst.GB.Temp & "\geski7\expcli"), Path, "*.jpg", True)
        ' True only when all four tables were merged and the photos were copied. Each staging
        ' table has already been dropped by this point, whatever the outcome.
        Impcli2 = bMerged And bOK

    End Function

    ''' <summary>
    ''' Opens the same configuration dialog as mnuTransmissionConfig. Load hides this button when
    ''' the cashier lacks the configuration right.
    ''' </summary>
    Private Sub ToolStripButtonConfig_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButtonConfig.Click
        Dim Win As New frmConfig


        Call Win.ShowDialog()
    End Sub
End Class
