' A dialog that shows a live webcam preview in picCapture, grabs a still on demand and, when OK is
' pressed after a capture, saves it as JPEG to FileName. The caller sets frmMain, Obligatory,
' FileName and Printer before showing it and reads ShowResult after it closes. Load attaches the
' webcam; if its preview window cannot be shown, the webcam is dropped and capture stays disabled.
' Each button records its ShowResult and sets UnloadedByCode before closing, which tells the
' Closing handler to let the close through. UpdateContext recomputes button state whenever the
' webcam, Obligatory or OKCapture changes.
#Region ":: REFERENCES"
Imports System.ComponentModel
Imports System.Security
Imports System.Drawing.Printing

Imports GDevice
#End Region

''' <summary>
''' Fenêtre de prise de la photo.
''' </summary>
Friend Class frmPhoto
#Region ":: ENUMS"
    ''' <summary>
    ''' Values are message keys within the frmPhoto domain read by LoadMessage, so changing one
    ''' changes which text a control receives.
    ''' </summary>
    Private Enum ELabel
        EcmdOK = 0
        EcmdCancel = 1
        EcmdCancelOperation = 2
        EfraEquipment = 3
        ElblControl = 4
        EfraPrint = 5
        EcmdCapture = 6
        EcmdCancelAll = 9
    End Enum
#End Region
#Region ":: FIELDS"
    Public frmMain As Form

    Public Obligatory As Boolean
    Public FileName As String
    Public Printer As GPrinter
    ''' <summary>
    ''' True only after a non-null capture; it gates the save in cmdOK_Click and, when Obligatory,
    ''' enabling of OK.
    ''' </summary>
    Private OKCapture As Boolean
    ''' <summary>
    ''' Set by every button handler before Close so frmPhoto_Closing does not cancel the close or
    ''' overwrite ShowResult.
    ''' </summary>
    Private UnloadedByCode As Boolean
    Private _webcam As GBasicCS.WebCamDevice
#End Region
#Region ":: EVENTS"
    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
        UnloadedByCode = True
        ShowResult = GDeclaration.EGPShowResult.EGPCancel
        Me.Hide()
        frmMain.Refresh()
        Me.Close()
    End Sub

    Private Sub cmdCancelAll_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancelAll.Click
        UnloadedByCode = True
        ShowResult = GDeclaration.EGPShowResult.EGPCancelAll
        Me.Hide()
        frmMain.Refresh()
        Me.Close()
    End Sub
    Private Sub cmdCancelOperation_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancelOperation.Click
        UnloadedByCode = True
        ShowResult = GDeclaration.EGPShowResult.EGPCancelOperation
        Me.Hide()
        frmMain.Refresh()
        Me.Close()
    End Sub
    Private Sub cmdCapture_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCapture.Click
        Dim Bmp As Bitmap

        Bmp = Helper.CaptureBitmap(_webcam)
        ' A failed grab leaves both images and OKCapture unchanged.
        If Bmp Is Nothing Then Return
        Dim oldImage As Image = picControl.Image
        picControl.Image = Bmp
        ' The replaced image is disposed only after the new one is assigned, so the PictureBox
        ' never holds a disposed image.
        If Not oldImage Is Nothing Then oldImage.Dispose()
        ' The copy is dithered for black-and-white bitmap printers, while picControl keeps the
        ' undithered capture that OK saves.
        Dim BmpClone As New Bitmap(Bmp)
        If Not (Printer Is Nothing) Then
            If (Printer.PrinterType.PictureType = GDevice.GDeclaration.EPictureType.EPictureTypeBmpNB) Then
                GBasicCS.BitmapDither.FloydSteinbergDither(BmpClone, 1)
            End If
        End If
        oldImage = picShow.Image
        picShow.Image = BmpClone
        If Not oldImage Is Nothing Then oldImage.Dispose()
        OKCapture = True
        UpdateContext()
        cmdOk.Focus()
    End Sub
    Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOk.Click
        UnloadedByCode = True
        If OKCapture Then
            ' Without a capture (possible only when not Obligatory), OK reports Cancel and writes
            ' nothing.
            picControl.Image.Save(FileName, Imaging.ImageFormat.Jpeg)
            ShowResult = GDeclaration.EGPShowResult.EGPOK
        Else
            ShowResult = GDeclaration.EGPShowResult.EGPCancel
        End If
        Me.Hide()
        frmMain.Refresh()
        Me.Close()
    End Sub
    Private Sub frmPhoto_Shown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Shown
        cmdCapture.Focus()
    End Sub

    Private Sub frmPhoto_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        OKCapture = False
        ' Cancel is the default, so any close without an explicit choice reports cancel.
        ShowResult = GDeclaration.EGPShowResult.EGPCancel
        pctPhoto.BackColor = SystemColors.Control
        LoadMessage()

        _webcam = Helper.GetWebCam()
        If Not _webcam.ShowWindow(picCapture) Then
            _webcam = Nothing
        End If
        UpdateContext()
    End Sub

    ''' <summary>
    ''' Runs for every close; button closes return at once, while a user close is refused when
    ''' Obligatory and otherwise reports Cancel and stops the webcam.
    ''' </summary>
    Private Sub frmPhoto_Closing(ByVal eventSender As System.Object, ByVal eventArgs As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        If UnloadedByCode Then
            Exit Sub
        End If
        If Obligatory Then
            eventArgs.Cancel = True
        Else
            ShowResult = GDeclaration.EGPShowResult.EGPCancel
            If _webcam IsNot Nothing Then
                _webcam.Stop()
                _webcam = Nothing
            End If
        End If
    End Sub
    ''' <summary>
    ''' Stops the webcam for button-driven closes, which skip the cleanup in Closing.
    ''' </summary>
    Private Sub frmPhoto_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed
        If _webcam IsNot Nothing Then
            _webcam.Stop()
            _webcam = Nothing
        End If
    End Sub

    Private Sub tmrActivate_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrActivate.Tick
        ' Disabled first so the focus move happens only once.
        tmrActivate.Enabled = False
        cmdCapture.Focus()
    End Sub
#End Region
#Region ":: METHODS"
    Private Sub LoadMessage()

        cmdOk.Text = MMessage.FindMessage(EGDDomain.EGDPfrmPhoto, ELabel.EcmdOK)
        cmdCancel.Text = MMessage.FindMessage(EGDDomain.EGDPfrmPhoto, ELabel.EcmdCancel)
        cmdCancelOperation.Text = MMessage.FindMessage(EGDDomain.EGDPfrmPhoto, ELabel.EcmdCancelOperation)
        fraEquipment.Text = MMessage.FindMessage(EGDDomain.EGDPfrmPhoto, ELabel.EfraEquipment)
        fraPicturePrint.Text = MMessage.FindMessage(EGDDomain.EGDPfrmPhoto, ELabel.EfraPrint)
        cmdCapture.Text = MMessage.FindMessage(EGDDomain.EGDPfrmPhoto, ELabel.EcmdCapture)
        lblControlPicture.Text = MMessage.FindMessage(EGDDomain.EGDPfrmPhoto, ELabel.ElblControl)
        cmdCancelAll.Text = MMessage.FindMessage(EGDDomain.EGDPfrmPhoto, ELabel.EcmdCancelAll)
    End Sub

    Private Sub UpdateContext()
        Dim Butt As Boolean

        cmdCapture.Enabled = Not (_webcam Is Nothing)

        ' Example: Obligatory with no capture gives a disabled OK and hidden Cancel and CancelAll;
        ' after a capture OK becomes enabled. When not Obligatory, OK is always enabled.
        ' cmdCancelOperation is left visible in both cases.
        If Obligatory Then
            Butt = OKCapture
            cmdCancel.Visible = False
            cmdCancelAll.Visible = False
        Else
            Butt = True
            cmdCancel.Visible = True
            cmdCancelAll.Visible = True
        End If
        If Butt Then
            cmdOk.Enabled = True
        Else
            cmdOk.Enabled = False
        End If
    End Sub
#End Region

End Class
