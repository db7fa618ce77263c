' Lets the user turn a single camera device on or off, pick its driver from the webcams listed
' through Video for Windows or DirectShow, and test it. Load reads any existing camera from GDev,
' selects its mode and driver index, then sets bFormLoaded so that later control events count as
' edits. OK adds or deletes the camera in GDev, and Closing then calls Save only when something
' changed and the user is not read-only. UpdateContext recomputes which controls are enabled after
' every change.
Option Explicit On
Option Strict Off

Imports System.ComponentModel

Friend Class frmPhotoDevice
    Inherits System.Windows.Forms.Form

#Region "Upgrade Support "
    Private Shared m_vb6FormDefInstance As frmPhotoDevice
    Private Shared m_InitializingDefInstance As Boolean

    ''' <summary>
    ''' Creates a new form on first use, or when the previous instance has been disposed; otherwise
    ''' it returns the cached one.
    ''' </summary>
    Public Shared Property DefInstance() As frmPhotoDevice
        Get
            If m_vb6FormDefInstance Is Nothing OrElse m_vb6FormDefInstance.IsDisposed Then
                m_InitializingDefInstance = True
                m_vb6FormDefInstance = New frmPhotoDevice()
                m_InitializingDefInstance = False
            End If
            DefInstance = m_vb6FormDefInstance
        End Get
        Set(ByVal Value As frmPhotoDevice)
            m_vb6FormDefInstance = Value
        End Set
    End Property
#End Region

    ''' <summary>
    ''' Domain key passed to FindMessage when the captions are looked up.
    ''' </summary>
    Private Const MyDomain As GDeclaration.EUIDeviceDomain = GDeclaration.EUIDeviceDomain.EUIPhotoDevice

    ''' <summary>
    ''' Values are passed through CInt as message ids, so ETitle is 0 and ELCamera is 3.
    ''' </summary>
    Private Enum ELabel
        ETitle
        EcmdConfig
        ENetworkPathTitle
        ELCamera
    End Enum

    ''' <summary>
    ''' Set by user edits and cleared at the end of Load; Closing reads it to decide whether to
    ''' save.
    ''' </summary>
    Private Modify As Boolean
    ''' <summary>
    ''' Starts as True at load, so closing the form any way other than OK is treated as a cancel.
    ''' </summary>
    Private UserChooseCancel As Boolean
    ''' <summary>
    ''' Suppresses the change handlers while Load fills in controls.
    ''' </summary>
    Private bFormLoaded As Boolean

    ''' <summary>
    ''' This handler and chkCamera_CheckedChanged both run on a toggle; each only sets Modify and
    ''' refreshes, so running both leaves the same state.
    ''' </summary>
    Private Sub chkCamera_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkCamera.CheckStateChanged
        If Not bFormLoaded Then Exit Sub

        Modify = True
        UpdateContext()
    End Sub

    Private Sub cmdConfig_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdConfig.Click
        ' A failed test unchecks the camera, which after load also marks the form modified.
        If Not frmConfigCamera.ShowConfig(CType(cboDriver.SelectedItem, Torvozo.WebCam.IWebCamDevice)) Then
            chkCamera.Checked = False
        End If
    End Sub

    Private Sub cmdHelp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdHelp.Click
        GGlobal.MHelp.DisplayTopic(Me.Handle.ToInt32, "GUIDevice_Camera.htm")
    End Sub

    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
        UserChooseCancel = True
        Me.Close()
    End Sub

    Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
        UserChooseCancel = False
        If chkCamera.Checked Then
            ' UpdateContext keeps OK disabled while the box is checked and no driver is selected,
            ' so SelectedItem has a device here.
            UpgradeSupport.GDeviceGDevGlobal_definst.GDev.AddNewCamera(CType(cboDriver.SelectedItem, Torvozo.WebCam.IWebCamDevice).Index, optDirectShow.Checked)
        Else
            UpgradeSupport.GDeviceGDevGlobal_definst.GDev.DeleteCamera()
        End If

        Me.Close()
    End Sub

    Private Sub frmPhotoDevice_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Dim DeviceCamera As New GDevice.GCamera

        LoadMessage()

        Dim ExistingDriver As Object

        ' DirectShow is offered only when IsNewCashDesk holds; otherwise a saved DirectShow camera
        ' is shown under Video for Windows.
        Dim bCheckDirectShow As Boolean = GBasicCS.GG7.IsNewCashDesk
        ExistingDriver = -1

        ' Set before bFormLoaded is True, so mode_CheckedChanged returns early and the list is
        ' built once, below.
        optVideoForWindows.Checked = True
        If Not bCheckDirectShow Then optDirectShow.Enabled = False

        If UpgradeSupport.GDeviceGDevGlobal_definst.GDev.FindCamera(DeviceCamera) Then
            chkCamera.Checked = True
            ExistingDriver = DeviceCamera.NumDriver
            If DeviceCamera.DirectShow And bCheckDirectShow Then
                optDirectShow.Checked = True
            End If
        End If

        ' Runs after the mode is chosen so that the list matches it; if no index matches
        ' ExistingDriver, the first device stays selected.
        LoadWebcams()

        If chkCamera.Checked Then
            For Each d As Torvozo.WebCam.IWebCamDevice In cboDriver.Items
                If d.Index = ExistingDriver Then
                    cboDriver.SelectedItem = d
                    Exit For
                End If
            Next
        End If

        UserChooseCancel = True
        UpdateContext()
        Modify = False
        bFormLoaded = True
    End Sub

    Private Sub LoadWebcams()
        cboDriver.Items.Clear()
        If optDirectShow.Checked Then
            cboDriver.Items.AddRange(Torvozo.WebCam.DShowDevice.GetAllDevices())
        Else
            cboDriver.Items.AddRange(Torvozo.WebCam.VfwDevice.GetAllDevices())
        End If
        ' An empty list leaves SelectedIndex at -1, which disables Test and, while checked, OK.
        If cboDriver.Items.Count > 0 Then cboDriver.SelectedIndex = 0
    End Sub

    Private Sub LoadMessage()
        Me.Text = GGlobal.MMessage.FindMessage(MyDomain, CInt(ELabel.ETitle))
        cmdOK.Text = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGGUIDMOK)
        cmdCancel.Text = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.GCancel)
        chkCamera.Text = GGlobal.MMessage.FindMessage(MyDomain, CInt(ELabel.ELCamera))
        cmdConfig.Text = "Test"
        cmdHelp.Text = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGGUIDHelp)
    End Sub

    Private Sub frmPhotoDevice_Closing(ByVal sender As Object, ByVal e As CancelEventArgs) Handles Me.Closing
        Dim ReturnValue As Boolean = True

        If Modify And Not GGlobal.ReadOnlyUser Then
            If UserChooseCancel Then
                ' Only a No answer keeps the dialog open; any other answer leaves ReturnValue
                ' False, so Save is skipped.
                ReturnValue = GUI.GMessageBox.Display(GUI.GDeclaration.ETypeMessageBox.EConfirmationUndoChange) = MsgBoxResult.No
                If ReturnValue Then
                    e.Cancel = True
                    Exit Sub
                End If
            End If

            If ReturnValue Then ReturnValue = UpgradeSupport.GDeviceGDevGlobal_definst.GDev.Save

        End If
    End Sub

    Private Sub UpdateContext()
        Dim bCheckSetting As Boolean = (cboDriver.SelectedIndex >= 0)

        fraCamera.Enabled = chkCamera.Checked
        cmdConfig.Enabled = bCheckSetting

        ' Example: checked with no device gives True And (False Or False), which is False;
        ' unchecked gives True for any non-read-only user.
        cmdOK.Enabled = (Not GGlobal.ReadOnlyUser) And ((Not chkCamera.Checked) Or (bCheckSetting))
    End Sub

    Private Sub chkCamera_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkCamera.CheckedChanged
        If Not bFormLoaded Then Exit Sub

        Modify = True
        UpdateContext()
    End Sub

    Private Sub cboDriver_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboDriver.SelectedIndexChanged
        If Not bFormLoaded Then Exit Sub

        Modify = True
        UpdateContext()
    End Sub

    Private Sub mode_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optVideoForWindows.CheckedChanged, optDirectShow.CheckedChanged
        If Not bFormLoaded Then Exit Sub
        ' Rebuilds the driver list for the new mode, which resets the selection to the first
        ' device.
        LoadWebcams()
        Modify = True
        UpdateContext()
    End Sub
End Class
