' Shows a modal dialog with a live preview from a given webcam device and reports whether the
' connection succeeded. ShowConfig builds the form, shows the format and source buttons only for a
' VfwDevice, and blocks on ShowDialog. On Load, captions come from message domain 22, then
' ConnectDevice creates the capture on picCapture and starts the preview. If that fails, the error
' is logged and shown and the form closes. Closing disposes the capture.
Imports TorvoZo.WebCam

Public Class frmConfigCamera
    Enum ELabel
        Title = 0
        cmdFormat
        cmdSource
        ErrCapConnect
    End Enum

    Private Const MyDomain As Integer = 22

    Private _webcamDevice As IWebCamDevice
    Private _webcamCapture As IWebCam
    Private _webcamOk As Boolean

    Public Shared Function ShowConfig(ByVal webcamDevice As IWebCamDevice) As Boolean
        ' The format and source buttons stay hidden for other device types, because their click
        ' handlers treat the capture as a VfwCapture.
        Dim bFormat As Boolean = TypeOf webcamDevice Is VfwDevice

        Using frm As New frmConfigCamera
        With frm
            ._webcamDevice = webcamDevice
            .cmdFormat.Visible = bFormat
            .cmdSource.Visible = bFormat
            .ShowDialog()
            ' This is read after ShowDialog returns, so it holds the Load result: False when the
            ' device could not be connected.
            Return ._webcamOk
        End With
        End Using
    End Function

    Private Function ConnectDevice() As Boolean
        Try
            _webcamCapture = _webcamDevice.CreateWebCam(picCapture)
            _webcamCapture.StartPreview()
            Return True
        Catch ex As Exception
            GB.Error.InitWithStringAndLog(GBasicCS.TraceLevel.Error, ex.ToString, "VfwCapture", "StartPreview", _webcamDevice.Name, "")
            MsgBox(MMessage.FindMessage(MyDomain, ELabel.ErrCapConnect) & " " & _webcamDevice.Name)
            Return False
        End Try
    End Function

    Private Sub LoadMessage()
        Dim oTranslate As String

        Text = MMessage.FindMessage(MyDomain, ELabel.Title)
        cmdFormat.Text = MMessage.FindMessage(MyDomain, ELabel.cmdFormat)
        cmdSource.Text = MMessage.FindMessage(MyDomain, ELabel.cmdSource)

        oTranslate = GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.gCancel)
        cmdClose.Text = oTranslate
    End Sub

    Private Sub frmConfigCamera_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        LoadMessage()
        ' When this is False, the form closes during Load, before it is ever usable.
        _webcamOk = ConnectDevice()
        If Not _webcamOk Then
            Me.Close()
        End If
    End Sub

    Private Sub cmdFormat_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdFormat.Click
        ' Assigning to VfwCapture narrows the IWebCam. This depends on the button being visible
        ' only when ShowConfig received a VfwDevice.
        Dim WC As VfwCapture = _webcamCapture
        WC.ShowDialogVideoFormat()
    End Sub

    Private Sub cmdSource_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSource.Click
        Dim WC As VfwCapture = _webcamCapture
        WC.ShowDialogVideoSource()
    End Sub

    Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClose.Click
        Me.Close()
    End Sub

    Private Sub frmConfigCamera_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' The capture is Nothing when CreateWebCam threw. If only StartPreview failed, the capture
        ' exists and is still disposed here.
        If _webcamCapture IsNot Nothing Then
            _webcamCapture.Dispose()
            _webcamCapture = Nothing
        End If
    End Sub
End Class
