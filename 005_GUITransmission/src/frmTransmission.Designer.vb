<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmTransmission
#Region "Windows Form Designer generated code "
    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(Disposing)
    End Sub

    Private components As System.ComponentModel.IContainer
    Public ToolTip1 As System.Windows.Forms.ToolTip

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmTransmission))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
        Me.MainMenu1 = New System.Windows.Forms.MainMenu(components)
        Me.mnuTransmission = New System.Windows.Forms.MenuItem
        Me.mnuTransmissionConfig = New System.Windows.Forms.MenuItem
        Me.mnuScrubCashDesk = New System.Windows.Forms.MenuItem
        Me.mnuSepartor1 = New System.Windows.Forms.MenuItem
        Me.mnuTransmissionExit = New System.Windows.Forms.MenuItem
        Me.mnuSending = New System.Windows.Forms.MenuItem
        Me.mnuSendingGeneralData = New System.Windows.Forms.MenuItem
        Me.mnuGDToDisk = New System.Windows.Forms.MenuItem
        Me.mnuGDToNetwork = New System.Windows.Forms.MenuItem
        Me.mnuGDValidate = New System.Windows.Forms.MenuItem
        Me.mnuSendingAccountData = New System.Windows.Forms.MenuItem
        Me.mnuADToDisk = New System.Windows.Forms.MenuItem
        Me.mnuADToNetwork = New System.Windows.Forms.MenuItem
        Me.mnuADPlanning = New System.Windows.Forms.MenuItem
        Me.mnuSeparator2 = New System.Windows.Forms.MenuItem
        Me.mnuSendingSaleConfig = New System.Windows.Forms.MenuItem
        Me.mnuSCToDisk = New System.Windows.Forms.MenuItem
        Me.mnuSCToNetwork = New System.Windows.Forms.MenuItem
        Me.mnuSCToModem = New System.Windows.Forms.MenuItem
        Me.mnuSendingDeviceConfig = New System.Windows.Forms.MenuItem
        Me.mnuDCToDisk = New System.Windows.Forms.MenuItem
        Me.mnuDCToNetwork = New System.Windows.Forms.MenuItem
        Me.mnuDCToModem = New System.Windows.Forms.MenuItem
        Me.mnuSepSendUser = New System.Windows.Forms.MenuItem
        Me.mnuReception = New System.Windows.Forms.MenuItem
        Me.mnuReceptionGeneralData = New System.Windows.Forms.MenuItem
        Me.mnuDiskToGD = New System.Windows.Forms.MenuItem
        Me.mnuNetworkToGD = New System.Windows.Forms.MenuItem
        Me.mnuLocalToGD = New System.Windows.Forms.MenuItem
        Me.mnuRecvGDPln = New System.Windows.Forms.MenuItem
        Me.mnuReceptionAccountData = New System.Windows.Forms.MenuItem
        Me.mnuReceptionAccountDataDisk = New System.Windows.Forms.MenuItem
        Me.mnuReceptionAccountDataLocal = New System.Windows.Forms.MenuItem
        Me.mnuSeparator3 = New System.Windows.Forms.MenuItem
        Me.mnuReceptionSaleConfig = New System.Windows.Forms.MenuItem
        Me.mnuReceptionDeviceConfig = New System.Windows.Forms.MenuItem
        Me.mnuSepReceiveUser = New System.Windows.Forms.MenuItem
        Me.mnuPartialExport = New System.Windows.Forms.MenuItem
        Me.mnuSendPartialAccount = New System.Windows.Forms.MenuItem
        Me.mnuSndPartAccDK = New System.Windows.Forms.MenuItem
        Me.mnuSndPartAccNet = New System.Windows.Forms.MenuItem
        Me.mnuSndPartAccPlanning = New System.Windows.Forms.MenuItem
        Me.mnuSendPartialInvoice = New System.Windows.Forms.MenuItem
        Me.mnuSndPartInvDK = New System.Windows.Forms.MenuItem
        Me.mnuSndPartInvNet = New System.Windows.Forms.MenuItem
        Me.mnuSndPartInvPlanning = New System.Windows.Forms.MenuItem
        Me.mnuPartialImport = New System.Windows.Forms.MenuItem
        Me.mnuReceivePartialAccount = New System.Windows.Forms.MenuItem
        Me.mnuRcvPartAccDK = New System.Windows.Forms.MenuItem
        Me.mnuRcvPartAccLoc = New System.Windows.Forms.MenuItem
        Me.mnuRcvPartAccPlanning = New System.Windows.Forms.MenuItem
        Me.mnuReceivePartialInvoice = New System.Windows.Forms.MenuItem
        Me.mnuRcvPartInvDK = New System.Windows.Forms.MenuItem
        Me.mnuRcvPartInvLoc = New System.Windows.Forms.MenuItem
        Me.mnuRcvPartInvPlanning = New System.Windows.Forms.MenuItem
        Me.mnuLog = New System.Windows.Forms.MenuItem
        Me.nmuHelp = New System.Windows.Forms.MenuItem
        Me.mnuhelp = New System.Windows.Forms.MenuItem
        Me.mnuSeparator4 = New System.Windows.Forms.MenuItem
        Me.mnuAbout = New System.Windows.Forms.MenuItem
        Me.StatusBar1 = New System.Windows.Forms.StatusBar
        Me.MyToolStrip = New System.Windows.Forms.ToolStrip
        Me.ToolStripButtonConfig = New System.Windows.Forms.ToolStripButton
        Me.MyToolStrip.SuspendLayout()
        Me.SuspendLayout()
        '
        'MainMenu1
        '
        Me.MainMenu1.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuTransmission, Me.mnuSending, Me.mnuReception, Me.mnuPartialExport, Me.mnuPartialImport, Me.mnuLog, Me.nmuHelp})
        '
        'mnuTransmission
        '
        Me.mnuTransmission.Index = 0
        Me.mnuTransmission.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuTransmissionConfig, Me.mnuScrubCashDesk, _
            New System.Windows.Forms.MenuItem("Export partiel données générales", New System.Windows.Forms.MenuItem() {New System.Windows.Forms.MenuItem("Disquette", AddressOf mnuSndPartGDDK_Click), New System.Windows.Forms.MenuItem("Réseau", AddressOf mnuSndPartGDNet_Click), New System.Windows.Forms.MenuItem("Modem", AddressOf mnuSndPartGDMod_Click)}), _
            New System.Windows.Forms.MenuItem("Import partiel données générales", New System.Windows.Forms.MenuItem() {New System.Windows.Forms.MenuItem("Disquette", AddressOf mnuRcvPartGDDK_Click), New System.Windows.Forms.MenuItem("Local", AddressOf mnuRcvPartGDLoc_Click)}), _
            New System.Windows.Forms.MenuItem("Export partiel clients", New System.Windows.Forms.MenuItem() {New System.Windows.Forms.MenuItem("Disquette", AddressOf mnuSndPartCustDK_Click), New System.Windows.Forms.MenuItem("Réseau", AddressOf mnuSndPartCustNet_Click), New System.Windows.Forms.MenuItem("Modem", AddressOf mnuSndPartCustMod_Click)}), _
            New System.Windows.Forms.MenuItem("Import partiel clients", New System.Windows.Forms.MenuItem() {New System.Windows.Forms.MenuItem("Disquette", AddressOf mnuRcvPartCustDK_Click), New System.Windows.Forms.MenuItem("Local", AddressOf mnuRcvPartCustLoc_Click)}), _
            Me.mnuSepartor1, Me.mnuTransmissionExit})
        Me.mnuTransmission.MergeType = System.Windows.Forms.MenuMerge.Remove
        Me.mnuTransmission.Text = "Transmission"
        '
        'mnuTransmissionConfig
        '
        Me.mnuTransmissionConfig.Index = 0
        Me.mnuTransmissionConfig.MergeType = System.Windows.Forms.MenuMerge.Remove
        Me.mnuTransmissionConfig.Text = "Configuration"
        '
        'mnuScrubCashDesk
        '
        Me.mnuScrubCashDesk.Index = 1
        Me.mnuScrubCashDesk.MergeType = System.Windows.Forms.MenuMerge.Remove
        Me.mnuScrubCashDesk.Text = "Purge des positions de caisse"
        '
        'mnuSepartor1
        '
        Me.mnuSepartor1.Index = 2
        Me.mnuSepartor1.MergeType = System.Windows.Forms.MenuMerge.Remove
        Me.mnuSepartor1.Text = "-"
        '
        'mnuTransmissionExit
        '
        Me.mnuTransmissionExit.Index = 3
        Me.mnuTransmissionExit.MergeType = System.Windows.Forms.MenuMerge.Remove
        Me.mnuTransmissionExit.Text = "Quitter"
        '
        'mnuSending
        '
        Me.mnuSending.Index = 1
        Me.mnuSending.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuSendingGeneralData, Me.mnuSendingAccountData, Me.mnuSeparator2, Me.mnuSendingSaleConfig, Me.mnuSendingDeviceConfig, Me.mnuSepSendUser})
        Me.mnuSending.MergeType = System.Windows.Forms.MenuMerge.Remove
        Me.mnuSending.Text = "Emission"
        '
        'mnuSendingGeneralData
        '
        Me.mnuSendingGeneralData.Index = 0
        Me.mnuSendingGeneralData.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuGDToDisk, Me.mnuGDToNetwork, Me.mnuGDValidate})
        Me.mnuSendingGeneralData.MergeType = System.Windows.Forms.MenuMerge.Remove
        Me.mnuSendingGeneralData.Text = "Données générales"
        '
        'mnuGDToDisk
        '
        Me.mnuGDToDisk.Index = 0
        Me.mnuGDToDisk.MergeType = System.Windows.Forms.MenuMerge.Remove
        Me.mnuGDToDisk.Text = "disquette"
        '
        'mnuGDToNetwork
        '
        Me.mnuGDToNetwork.Index = 1
        Me.mnuGDToNetwork.MergeType = System.Windows.Forms.MenuMerge.Remove
        Me.mnuGDToNetwork.Text = "réseau"
        '
        'mnuGDValidate
        '
        Me.mnuGDValidate.Index = 2
        Me.mnuGDValidate.MergeType = System.Windows.Forms.MenuMerge.Remove
        Me.mnuGDValidate.Text = "Validate"
        '
        'mnuSendingAccountData
        '
        Me.mnuSendingAccountData.Index = 1
        Me.mnuSendingAccountData.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuADToDisk, Me.mnuADToNetwork, Me.mnuADPlanning})
        Me.mnuSendingAccountData.MergeType = System.Windows.Forms.MenuMerge.Remove
        Me.mnuSendingAccountData.Text = "Données comptables"
        '
        'mnuADToDisk
        '
        Me.mnuADToDisk.Index = 0
        Me.mnuADToDisk.MergeType = System.Windows.Forms.MenuMerge.Remove
        Me.mnuADToDisk.Text = "via &disquette"
        '
        'mnuADToNetwork
        '
        Me.mnuADToNetwork.Index = 1
        Me.mnuADToNetwork.MergeType = System.Windows.Forms.MenuMerge.Remove
        Me.mnuADToNetwork.Text = "via &réseau"
        '
        'mnuADPlanning
        '
        Me.mnuADPlanning.Index = 2
        Me.mnuADPlanning.MergeType = System.Windows.Forms.MenuMerge.Remove
        Me.mnuADPlanning.Text = "Send AD Planning"
        '
        'mnuSeparator2
        '
        Me.mnuSeparator2.Index = 2
        Me.mnuSeparator2.MergeType = System.Windows.Forms.MenuMerge.Remove
        Me.mnuSeparator2.Text = "-"
        '
        'mnuSendingSaleConfig
        '
        Me.mnuSendingSaleConfig.Index = 3
        Me.mnuSendingSaleConfig.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuSCToDisk, Me.mnuSCToNetwork, Me.mnuSCToModem})
        Me.mnuSendingSaleConfig.MergeType = System.Windows.Forms.MenuMerge.Remove
        Me.mnuSendingSaleConfig.Text = "Configuration de vente"
        '
        'mnuSCToDisk
        '
        Me.mnuSCToDisk.Index = 0
        Me.mnuSCToDisk.MergeType = System.Windows.Forms.MenuMerge.Remove
        Me.mnuSCToDisk.Text = "disquette"
        '
        'mnuSCToNetwork
        '
        Me.mnuSCToNetwork.Index = 1
        Me.mnuSCToNetwork.MergeType = System.Windows.Forms.MenuMerge.Remove
        Me.mnuSCToNetwork.Text = "réseau"
        '
        'mnuSCToModem
        '
        Me.mnuSCToModem.Index = 2
        Me.mnuSCToModem.MergeType = System.Windows.Forms.MenuMerge.Remove
        Me.mnuSCToModem.Text = "modem"
        '
        'mnuSendingDeviceConfig
        '
        Me.mnuSendingDeviceConfig.Index = 4
        Me.mnuSendingDeviceConfig.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuDCToDisk, Me.mnuDCToNetwork, Me.mnuDCToModem})
        Me.mnuSendingDeviceConfig.MergeType = System.Windows.Forms.MenuMerge.Remove
        Me.mnuSendingDeviceConfig.Text = "Configuration des périphériques"
        '
        'mnuDCToDisk
        '
        Me.mnuDCToDisk.Index = 0
        Me.mnuDCToDisk.MergeType = System.Windows.Forms.MenuMerge.Remove
        Me.mnuDCToDisk.Text = "disquette"
        '
        'mnuDCToNetwork
        '
        Me.mnuDCToNetwork.Index = 1
        Me.mnuDCToNetwork.MergeType = System.Windows.Forms.MenuMerge.Remove
        Me.mnuDCToNetwork.Text = "réseau"
        '
        'mnuDCToModem
        '
        Me.mnuDCToModem.Index = 2
        Me.mnuDCToModem.MergeType = System.Windows.Forms.MenuMerge.Remove
        Me.mnuDCToModem.Text = "modem"
        '
        'mnuSepSendUser
        '
        Me.mnuSepSendUser.Index = 5
        Me.mnuSepSendUser.MergeType = System.Windows.Forms.MenuMerge.Remove
        Me.mnuSepSendUser.Text = "-"
        Me.mnuSepSendUser.Visible = False
        '
        'mnuReception
        '
        Me.mnuReception.Index = 2
        Me.mnuReception.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuReceptionGeneralData, Me.mnuReceptionAccountData, Me.mnuSeparator3, Me.mnuReceptionSaleConfig, Me.mnuReceptionDeviceConfig, Me.mnuSepReceiveUser})
        Me.mnuReception.MergeType = System.Windows.Forms.MenuMerge.Remove
        Me.mnuReception.Text = "Réception"
        '
        'mnuReceptionGeneralData
        '
        Me.mnuReceptionGeneralData.Index = 0
        Me.mnuReceptionGeneralData.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuDiskToGD, Me.mnuNetworkToGD, Me.mnuLocalToGD, Me.mnuRecvGDPln})
        Me.mnuReceptionGeneralData.MergeType = System.Windows.Forms.MenuMerge.Remove
        Me.mnuReceptionGeneralData.Text = "Données générales"
        '
        'mnuDiskToGD
        '
        Me.mnuDiskToGD.Index = 0
        Me.mnuDiskToGD.MergeType = System.Windows.Forms.MenuMerge.Remove
        Me.mnuDiskToGD.Text = "disquette"
        '
        'mnuNetworkToGD
        '
        Me.mnuNetworkToGD.Index = 1
        Me.mnuNetworkToGD.MergeType = System.Windows.Forms.MenuMerge.Remove
        Me.mnuNetworkToGD.Text = "réseau"
        '
        'mnuLocalToGD
        '
        Me.mnuLocalToGD.Index = 2
        Me.mnuLocalToGD.MergeType = System.Windows.Forms.MenuMerge.Remove
        Me.mnuLocalToGD.Text = "locale"
        '
        'mnuRecvGDPln
        '
        Me.mnuRecvGDPln.Index = 3
        Me.mnuRecvGDPln.MergeType = System.Windows.Forms.MenuMerge.Remove
        Me.mnuRecvGDPln.Text = "Planning"
        '
        'mnuReceptionAccountData
        '
        Me.mnuReceptionAccountData.Index = 1
        Me.mnuReceptionAccountData.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuReceptionAccountDataDisk, Me.mnuReceptionAccountDataLocal})
        Me.mnuReceptionAccountData.MergeType = System.Windows.Forms.MenuMerge.Remove
        Me.mnuReceptionAccountData.Text = "Données comptables"
        '
        'mnuReceptionAccountDataDisk
        '
        Me.mnuReceptionAccountDataDisk.Index = 0
        Me.mnuReceptionAccountDataDisk.Text = "Account Disk"
        '
        'mnuReceptionAccountDataLocal
        '
        Me.mnuReceptionAccountDataLocal.Index = 1
        Me.mnuReceptionAccountDataLocal.Text = "Account Local"
        '
        'mnuSeparator3
        '
        Me.mnuSeparator3.Index = 2
        Me.mnuSeparator3.MergeType = System.Windows.Forms.MenuMerge.Remove
        Me.mnuSeparator3.Text = "-"
        '
        'mnuReceptionSaleConfig
        '
        Me.mnuReceptionSaleConfig.Index = 3
        Me.mnuReceptionSaleConfig.MergeType = System.Windows.Forms.MenuMerge.Remove
        Me.mnuReceptionSaleConfig.Text = "Configuration de vente"
        '
        'mnuReceptionDeviceConfig
        '
        Me.mnuReceptionDeviceConfig.Index = 4
        Me.mnuReceptionDeviceConfig.MergeType = System.Windows.Forms.MenuMerge.Remove
        Me.mnuReceptionDeviceConfig.Text = "Configuration des périphériques"
        '
        'mnuSepReceiveUser
        '
        Me.mnuSepReceiveUser.Index = 5
        Me.mnuSepReceiveUser.MergeType = System.Windows.Forms.MenuMerge.Remove
        Me.mnuSepReceiveUser.Text = "-"
        Me.mnuSepReceiveUser.Visible = False
        '
        'mnuPartialExport
        '
        Me.mnuPartialExport.Index = 3
        Me.mnuPartialExport.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuSendPartialAccount, Me.mnuSendPartialInvoice})
        Me.mnuPartialExport.MergeType = System.Windows.Forms.MenuMerge.Remove
        Me.mnuPartialExport.Text = "Emission partielle"
        '
        'mnuSendPartialAccount
        '
        Me.mnuSendPartialAccount.Index = 0
        Me.mnuSendPartialAccount.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuSndPartAccDK, Me.mnuSndPartAccNet, Me.mnuSndPartAccPlanning})
        Me.mnuSendPartialAccount.MergeType = System.Windows.Forms.MenuMerge.Remove
        Me.mnuSendPartialAccount.Text = "Données comptables"
        '
        'mnuSndPartAccDK
        '
        Me.mnuSndPartAccDK.Index = 0
        Me.mnuSndPartAccDK.MergeType = System.Windows.Forms.MenuMerge.Remove
        Me.mnuSndPartAccDK.Text = "Disquette"
        '
        'mnuSndPartAccNet
        '
        Me.mnuSndPartAccNet.Index = 1
        Me.mnuSndPartAccNet.MergeType = System.Windows.Forms.MenuMerge.Remove
        Me.mnuSndPartAccNet.Text = "Réseau/Modem"
        '
        'mnuSndPartAccPlanning
        '
        Me.mnuSndPartAccPlanning.Index = 2
        Me.mnuSndPartAccPlanning.MergeType = System.Windows.Forms.MenuMerge.Remove
        Me.mnuSndPartAccPlanning.Text = "Planning"
        '
        'mnuSendPartialInvoice
        '
        Me.mnuSendPartialInvoice.Index = 1
        Me.mnuSendPartialInvoice.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuSndPartInvDK, Me.mnuSndPartInvNet, Me.mnuSndPartInvPlanning})
        Me.mnuSendPartialInvoice.MergeType = System.Windows.Forms.MenuMerge.Remove
        Me.mnuSendPartialInvoice.Text = "Données de facturation"
        '
        'mnuSndPartInvDK
        '
        Me.mnuSndPartInvDK.Index = 0
        Me.mnuSndPartInvDK.MergeType = System.Windows.Forms.MenuMerge.Remove
        Me.mnuSndPartInvDK.Text = "Disquette"
        '
        'mnuSndPartInvNet
        '
        Me.mnuSndPartInvNet.Index = 1
        Me.mnuSndPartInvNet.MergeType = System.Windows.Forms.MenuMerge.Remove
        Me.mnuSndPartInvNet.Text = "Réseau/Modem"
        '
        'mnuSndPartInvPlanning
        '
        Me.mnuSndPartInvPlanning.Index = 2
        Me.mnuSndPartInvPlanning.MergeType = System.Windows.Forms.MenuMerge.Remove
        Me.mnuSndPartInvPlanning.Text = "Planning"
        '
        'mnuPartialImport
        '
        Me.mnuPartialImport.Index = 4
        Me.mnuPartialImport.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuReceivePartialAccount, Me.mnuReceivePartialInvoice})
        Me.mnuPartialImport.MergeType = System.Windows.Forms.MenuMerge.Remove
        Me.mnuPartialImport.Text = "Réception partielle"
        '
        'mnuReceivePartialAccount
        '
        Me.mnuReceivePartialAccount.Index = 0
        Me.mnuReceivePartialAccount.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuRcvPartAccDK, Me.mnuRcvPartAccLoc, Me.mnuRcvPartAccPlanning})
        Me.mnuReceivePartialAccount.MergeType = System.Windows.Forms.MenuMerge.Remove
        Me.mnuReceivePartialAccount.Text = "Données comptables"
        '
        'mnuRcvPartAccDK
        '
        Me.mnuRcvPartAccDK.Index = 0
        Me.mnuRcvPartAccDK.MergeType = System.Windows.Forms.MenuMerge.Remove
        Me.mnuRcvPartAccDK.Text = "Disquette"
        '
        'mnuRcvPartAccLoc
        '
        Me.mnuRcvPartAccLoc.Index = 1
        Me.mnuRcvPartAccLoc.MergeType = System.Windows.Forms.MenuMerge.Remove
        Me.mnuRcvPartAccLoc.Text = "Local"
        '
        'mnuRcvPartAccPlanning
        '
        Me.mnuRcvPartAccPlanning.Index = 2
        Me.mnuRcvPartAccPlanning.MergeType = System.Windows.Forms.MenuMerge.Remove
        Me.mnuRcvPartAccPlanning.Text = "Planning"
        '
        'mnuReceivePartialInvoice
        '
        Me.mnuReceivePartialInvoice.Index = 1
        Me.mnuReceivePartialInvoice.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuRcvPartInvDK, Me.mnuRcvPartInvLoc, Me.mnuRcvPartInvPlanning})
        Me.mnuReceivePartialInvoice.MergeType = System.Windows.Forms.MenuMerge.Remove
        Me.mnuReceivePartialInvoice.Text = "Données de facturation"
        '
        'mnuRcvPartInvDK
        '
        Me.mnuRcvPartInvDK.Index = 0
        Me.mnuRcvPartInvDK.MergeType = System.Windows.Forms.MenuMerge.Remove
        Me.mnuRcvPartInvDK.Text = "Disquette"
        '
        'mnuRcvPartInvLoc
        '
        Me.mnuRcvPartInvLoc.Index = 1
        Me.mnuRcvPartInvLoc.MergeType = System.Windows.Forms.MenuMerge.Remove
        Me.mnuRcvPartInvLoc.Text = "Local"
        '
        'mnuRcvPartInvPlanning
        '
        Me.mnuRcvPartInvPlanning.Index = 2
        Me.mnuRcvPartInvPlanning.MergeType = System.Windows.Forms.MenuMerge.Remove
        Me.mnuRcvPartInvPlanning.Text = "Planning"
        '
        'mnuLog
        '
        Me.mnuLog.Index = 5
        Me.mnuLog.MergeType = System.Windows.Forms.MenuMerge.Remove
        Me.mnuLog.Text = "Journal"
        '
        'nmuHelp
        '
        Me.nmuHelp.Index = 6
        Me.nmuHelp.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuhelp, Me.mnuSeparator4, Me.mnuAbout})
        Me.nmuHelp.MergeType = System.Windows.Forms.MenuMerge.Remove
        Me.nmuHelp.Text = "&?"
        '
        'mnuhelp
        '
        Me.mnuhelp.Index = 0
        Me.mnuhelp.MergeType = System.Windows.Forms.MenuMerge.Remove
        Me.mnuhelp.Text = ""
        '
        'mnuSeparator4
        '
        Me.mnuSeparator4.Index = 1
        Me.mnuSeparator4.MergeType = System.Windows.Forms.MenuMerge.Remove
        Me.mnuSeparator4.Text = "-"
        '
        'mnuAbout
        '
        Me.mnuAbout.Index = 2
        Me.mnuAbout.MergeType = System.Windows.Forms.MenuMerge.Remove
        Me.mnuAbout.Text = "A propos des Transmissions"
        '
        'StatusBar1
        '
        Me.StatusBar1.Location = New System.Drawing.Point(0, 460)
        Me.StatusBar1.Name = "StatusBar1"
        Me.StatusBar1.Size = New System.Drawing.Size(616, 22)
        Me.StatusBar1.TabIndex = 4
        Me.StatusBar1.Text = "StatusBar1"
        '
        'MyToolStrip
        '
        Me.MyToolStrip.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.MyToolStrip.ImageScalingSize = New System.Drawing.Size(24, 24)
        Me.MyToolStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripButtonConfig})
        Me.MyToolStrip.Location = New System.Drawing.Point(0, 0)
        Me.MyToolStrip.Name = "MyToolStrip"
        Me.MyToolStrip.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.MyToolStrip.Size = New System.Drawing.Size(616, 31)
        Me.MyToolStrip.TabIndex = 6
        '
        'ToolStripButtonConfig
        '
        Me.ToolStripButtonConfig.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonConfig.Image = CType(resources.GetObject("ToolStripButtonConfig.Image"), System.Drawing.Image)
        Me.ToolStripButtonConfig.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonConfig.Name = "ToolStripButtonConfig"
        Me.ToolStripButtonConfig.Size = New System.Drawing.Size(28, 28)
        '
        'frmTransmission
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.SystemColors.AppWorkspace
        Me.ClientSize = New System.Drawing.Size(616, 482)
        Me.Controls.Add(Me.MyToolStrip)
        Me.Controls.Add(Me.StatusBar1)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.IsMdiContainer = True
        Me.Location = New System.Drawing.Point(11, 49)
        Me.Menu = Me.MainMenu1
        Me.Name = "frmTransmission"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Text = "Transmission"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.MyToolStrip.ResumeLayout(False)
        Me.MyToolStrip.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Public WithEvents mnuTransmissionConfig As System.Windows.Forms.MenuItem
    Public WithEvents mnuScrubCashDesk As System.Windows.Forms.MenuItem
    Public WithEvents mnuSepartor1 As System.Windows.Forms.MenuItem
    Public WithEvents mnuTransmissionExit As System.Windows.Forms.MenuItem
    Public WithEvents mnuTransmission As System.Windows.Forms.MenuItem
    Public WithEvents mnuGDToDisk As System.Windows.Forms.MenuItem
    Public WithEvents mnuGDToNetwork As System.Windows.Forms.MenuItem
    Public WithEvents mnuGDValidate As System.Windows.Forms.MenuItem
    Public WithEvents mnuSendingGeneralData As System.Windows.Forms.MenuItem
    Public WithEvents mnuADToDisk As System.Windows.Forms.MenuItem
    Public WithEvents mnuADToNetwork As System.Windows.Forms.MenuItem
    Public WithEvents mnuADPlanning As System.Windows.Forms.MenuItem
    Public WithEvents mnuSendingAccountData As System.Windows.Forms.MenuItem
    Public WithEvents mnuSeparator2 As System.Windows.Forms.MenuItem
    Public WithEvents mnuSCToDisk As System.Windows.Forms.MenuItem
    Public WithEvents mnuSCToNetwork As System.Windows.Forms.MenuItem
    Public WithEvents mnuSCToModem As System.Windows.Forms.MenuItem
    Public WithEvents mnuSendingSaleConfig As System.Windows.Forms.MenuItem
    Public WithEvents mnuDCToDisk As System.Windows.Forms.MenuItem
    Public WithEvents mnuDCToNetwork As System.Windows.Forms.MenuItem
    Public WithEvents mnuDCToModem As System.Windows.Forms.MenuItem
    Public WithEvents mnuSendingDeviceConfig As System.Windows.Forms.MenuItem
    Public WithEvents mnuSending As System.Windows.Forms.MenuItem
    Public WithEvents mnuDiskToGD As System.Windows.Forms.MenuItem
    Public WithEvents mnuNetworkToGD As System.Windows.Forms.MenuItem
    Public WithEvents mnuLocalToGD As System.Windows.Forms.MenuItem
    Public WithEvents mnuRecvGDPln As System.Windows.Forms.MenuItem
    Public WithEvents mnuReceptionGeneralData As System.Windows.Forms.MenuItem
    Public WithEvents mnuReceptionAccountData As System.Windows.Forms.MenuItem
    Public WithEvents mnuSeparator3 As System.Windows.Forms.MenuItem
    Public WithEvents mnuReceptionSaleConfig As System.Windows.Forms.MenuItem
    Public WithEvents mnuReceptionDeviceConfig As System.Windows.Forms.MenuItem
    Public WithEvents mnuReception As System.Windows.Forms.MenuItem
    Public WithEvents mnuSndPartAccDK As System.Windows.Forms.MenuItem
    Public WithEvents mnuSndPartAccNet As System.Windows.Forms.MenuItem
    Public WithEvents mnuSndPartAccPlanning As System.Windows.Forms.MenuItem
    Public WithEvents mnuSendPartialAccount As System.Windows.Forms.MenuItem
    Public WithEvents mnuSndPartInvDK As System.Windows.Forms.MenuItem
    Public WithEvents mnuSndPartInvNet As System.Windows.Forms.MenuItem
    Public WithEvents mnuSndPartInvPlanning As System.Windows.Forms.MenuItem
    Public WithEvents mnuSendPartialInvoice As System.Windows.Forms.MenuItem
    Public WithEvents mnuPartialExport As System.Windows.Forms.MenuItem
    Public WithEvents mnuRcvPartAccDK As System.Windows.Forms.MenuItem
    Public WithEvents mnuRcvPartAccLoc As System.Windows.Forms.MenuItem
    Public WithEvents mnuRcvPartAccPlanning As System.Windows.Forms.MenuItem
    Public WithEvents mnuReceivePartialAccount As System.Windows.Forms.MenuItem
    Public WithEvents mnuRcvPartInvDK As System.Windows.Forms.MenuItem
    Public WithEvents mnuRcvPartInvLoc As System.Windows.Forms.MenuItem
    Public WithEvents mnuRcvPartInvPlanning As System.Windows.Forms.MenuItem
    Public WithEvents mnuReceivePartialInvoice As System.Windows.Forms.MenuItem
    Public WithEvents mnuPartialImport As System.Windows.Forms.MenuItem
    Public WithEvents mnuLog As System.Windows.Forms.MenuItem
    Public WithEvents mnuhelp As System.Windows.Forms.MenuItem
    Public WithEvents mnuSeparator4 As System.Windows.Forms.MenuItem
    Public WithEvents mnuAbout As System.Windows.Forms.MenuItem
    Public WithEvents nmuHelp As System.Windows.Forms.MenuItem
    Public MainMenu1 As System.Windows.Forms.MainMenu
    Public WithEvents mnuSepSendUser As System.Windows.Forms.MenuItem
    Public WithEvents mnuSepReceiveUser As System.Windows.Forms.MenuItem
    Friend WithEvents mnuReceptionAccountDataDisk As System.Windows.Forms.MenuItem
    Friend WithEvents mnuReceptionAccountDataLocal As System.Windows.Forms.MenuItem
    Friend WithEvents MyToolStrip As System.Windows.Forms.ToolStrip
    Friend WithEvents ToolStripButtonConfig As System.Windows.Forms.ToolStripButton
    Friend WithEvents StatusBar1 As System.Windows.Forms.StatusBar
#End Region
End Class
