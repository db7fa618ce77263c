' A modal dialog that shows a live webcam preview and, on OK, saves a captured still as JPEG to
' the caller's path. Load picks the camera and starts the preview in picCapture. Capture puts a
' new still into picDisplay. OK saves it and closes. Closing asks before discarding an unsaved
' capture and stops the camera, and Closed releases the last image. The modify and OKCapture flags
' decide when Closing asks and when OK is enabled.
Imports GBasicCS
Friend Class frmPhotoClient
Inherits System.Windows.Forms.Form
#Region "Variables"
    Public frmMain As System.Windows.Forms.Form
    Public PathFile As GBasic.GBString
    ''' <summary>
    ''' Set by each capture and cleared by OK; while True, Closing asks the user before letting the
    ''' form go.
    ''' </summary>
    Dim modify As Boolean

    ''' <summary>
    ''' True once any capture has succeeded; it enables OK and gates the save in cmdOK_Click.
    ''' </summary>
    Dim OKCapture As Boolean

    Private Enum ELabel
        ETitle = 0
        EcmdOK
        EcmdCancel
        EcmdCapture
        ''' <summary>
        ''' Message ids in this form's domain; the next member continues from here, so
        ''' EmsgCancelQuestion is 7.
        ''' </summary>
        EmsgCancelTitle = 6
        EmsgCancelQuestion
    End Enum

#End Region


    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Stays Nothing when no device exists or the preview failed, which keeps Capture disabled
    ''' through UpdateContext.
    ''' </summary>
    Private _webcam As WebCamDevice
    Private Sub cmdCapture_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _
       cmdCapture.Click
        Dim bmp As Bitmap
        bmp = Helper.CaptureBitmap(_webcam)
        If bmp Is Nothing Then Exit Sub
        OKCapture = True
        modify = True
        ' The old image is disposed only after the new one is assigned, so the PictureBox never
        ' holds a disposed image.
        Dim oldImage As Image = picDisplay.Image
        picDisplay.Image = bmp
        If Not oldImage Is Nothing Then oldImage.Dispose()
        UpdateContext()
        cmdOK.Focus()
    End Sub

    Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
        If (OKCapture = True) Then
            ' The temp directory is created before saving to PathFile.Value.
            GBasicGBGlobal_definst.GB.MakeDirectory(GBasicGBGlobal_definst.GB.Temp)
            picDisplay.Image.Save(PathFile.Value, System.Drawing.Imaging.ImageFormat.Jpeg)
        End If
        ' Cleared so the Closing handler does not ask again after a save or when nothing was
        ' captured.
        modify = False
        Me.Close()
    End Sub


    Private Sub frmPhotoClient_Activated(ByVal eventSender As System.Object, _
                                         ByVal eventArgs As System.EventArgs) Handles MyBase.Activated
        ' Errors from setting focus are ignored.
        On Error Resume Next
        cmdCapture.Focus()
    End Sub

    Private Sub frmPhotoClient_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) _
       Handles MyBase.Load
        LoadMessage()
        OKCapture = False
        modify = False

        _webcam = Helper.GetWebCam()
        ' If the preview cannot be shown in picCapture, the device is dropped, so capture is
        ' unavailable for the whole session.
        If Not _webcam Is Nothing AndAlso _webcam.ShowWindow(picCapture) = False Then _webcam = Nothing
        UpdateContext()
    End Sub

    Private Sub LoadMessage()
        Text = MMessage.FindMessage(EGDDomain.EGDPfrmPhotoClient, ELabel.ETitle)
        cmdOK.Text = MMessage.FindMessage(EGDDomain.EGDPfrmPhotoClient, ELabel.EcmdOK)
        cmdCancel.Text = MMessage.FindMessage(EGDDomain.EGDPfrmPhotoClient, ELabel.EcmdCancel)
        cmdCapture.Text = MMessage.FindMessage(EGDDomain.EGDPfrmPhotoClient, ELabel.EcmdCapture)
    End Sub
    Private Sub UpdateContext()
        cmdCapture.Enabled = Not _webcam Is Nothing
        cmdOK.Enabled = OKCapture
    End Sub

    Private Sub frmPhotoClient_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) _
       Handles Me.Closing
        If (modify = True) Then
            Dim answer As MsgBoxResult
            answer = MsgBox(MMessage.FindMessage(EGDDomain.EGDPfrmPhotoClient, ELabel.EmsgCancelQuestion), _
                            MsgBoxStyle.Question Or MsgBoxStyle.YesNo, MMessage.FindMessage(EGDDomain.EGDPfrmPhotoClient, _
                                                                                            ELabel.EmsgCancelTitle))
            ' Answering No cancels the close and keeps the unsaved capture on screen.
            e.Cancel = (answer = MsgBoxResult.No)
        End If
        ' Cleanup runs only when the close goes ahead. It stops the camera and hides this form
        ' before repainting the calling form.
        If Not e.Cancel Then
            Cursor = Cursors.Default
            If Not _webcam Is Nothing Then
                _webcam.Stop()
                _webcam = Nothing
            End If
            Hide()
            frmMain.Refresh()
        End If
    End Sub

    Private Sub frmPhotoClient_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Closed
        ' The image is detached before it is disposed. The camera check repeats Closing's cleanup
        ' and does nothing when Closing already cleared _webcam.
        Dim lastImage As Image = picDisplay.Image
        picDisplay.Image = Nothing
        If Not lastImage Is Nothing Then lastImage.Dispose()
        If Not _webcam Is Nothing Then
            _webcam.Stop()
            _webcam = Nothing
        End If
    End Sub

End Class
