Option Strict Off
Option Explicit On

''' <summary>
''' Receives the partial accounting exports (GAExp*.zip) of the removable disk or of this site's
''' WorkTrans folder into the accounting database (GMRecvPartAccount.ImportPartialAccount), as
''' frmTransmission's menus open it with transmissionMode set. frmInvoicingImport is the same window
''' for the invoicing exports.
''' </summary>
Friend Class frmAccountingImport
    Inherits System.Windows.Forms.Form

    ''' <summary>Message numbers of the window's domain: title, by disk, from the local folder.</summary>
    Protected Enum ELabel
        ELTitle = 0
        ELByDisk = 1
        ELLocal = 2
    End Enum

    ''' <summary>Set by the caller before the form loads: the removable disk or the local folder.</summary>
    Public transmissionMode As GDeclaration.ETypeImport

    Public WithEvents lblSource As New Label With {.Location = New Point(12, 15), .Size = New Size(460, 40)}
    Public WithEvents cmdReceive As New Button With {.Location = New Point(212, 70), .Size = New Size(80, 27)}
    Public WithEvents cmdClose As New Button With {.Location = New Point(302, 70), .Size = New Size(80, 27)}
    Public WithEvents cmdHelp As New Button With {.Location = New Point(392, 70), .Size = New Size(80, 27), .Enabled = False}

    Public Sub New()
        MyBase.New()
        ClientSize = New Size(484, 108)
        Font = New Font("Tahoma", 9.75!)
        FormBorderStyle = FormBorderStyle.FixedDialog
        StartPosition = FormStartPosition.CenterParent
        Controls.AddRange(New Control() {lblSource, cmdReceive, cmdClose, cmdHelp})
    End Sub

    Protected Overridable ReadOnly Property Domain As Integer
        Get
            Return GDeclaration.EUIDataDomain.EUIDDAccountingImport
        End Get
    End Property

    Protected Overridable Function Import(ByVal Mode As GTransmission.GDeclaration.ETransMode) As Boolean
        Return MRecvPA.ImportPartialAccount(Mode)
    End Function

    Private ReadOnly Property Mode As GTransmission.GDeclaration.ETransMode
        Get
            Return If(transmissionMode = GDeclaration.ETypeImport.ETYDisk, GTransmission.GDeclaration.ETransMode.ETransModeDisk, GTransmission.GDeclaration.ETransMode.ETModeLocImport)
        End Get
    End Property

    Private Sub frmAccountingImport_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Text = MMessage.FindMessage(Domain, ELabel.ELTitle) & " " & MMessage.FindMessage(Domain, If(Mode = GTransmission.GDeclaration.ETransMode.ETransModeDisk, ELabel.ELByDisk, ELabel.ELLocal))
        lblSource.Text = If(Mode = GTransmission.GDeclaration.ETransMode.ETransModeDisk, GBasicGBGlobal_definst.GB.Drive, GTransmissionGTGlobal_definst.GT.GetLocalWorkTrans())
        cmdReceive.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGGUIDMOK)
        cmdClose.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGGUIDClose)
        cmdHelp.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGGUIDHelp)
    End Sub

    Private Sub cmdReceive_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdReceive.Click
        ' The disk is the drive chosen (and saved) for this workstation.
        If Mode = GTransmission.GDeclaration.ETransMode.ETransModeDisk AndAlso Not GTrans.ShowAndSaveRemovableDiskDrive Then Exit Sub
        Cursor = Cursors.WaitCursor
        Import(Mode)
        Cursor = Cursors.Default
        MDIMainWindow.MyStatusBar.State(1, "")
    End Sub

    Private Sub cmdClose_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdClose.Click
        Close()
    End Sub
End Class

''' <summary>The same window for the partial invoicing exports (GIExp*.zip), GMRecvPartInvoice.ImportPartialInvoice.</summary>
Friend Class frmInvoicingImport
    Inherits frmAccountingImport

    Protected Overrides ReadOnly Property Domain As Integer
        Get
            Return GDeclaration.EUIDataDomain.EUIDDInvoicingImport
        End Get
    End Property

    Protected Overrides Function Import(ByVal Mode As GTransmission.GDeclaration.ETransMode) As Boolean
        Return MRecvPI.ImportPartialInvoice(Mode)
    End Function
End Class
