''' <summary>
''' GUIDevice's entry: the cash desk opens the workstation's camera settings through it.
''' </summary>
Public Class GUIDeviceGlobal
    ''' <summary>Reads the workstation's devices (GDevice) and shows frmPhotoDevice modally; False when GDevice cannot start.</summary>
    Public Function ShowPhotoDevice() As Boolean
        If Not UpgradeSupport.GDeviceGDevGlobal_definst.GDev.Init() Then Return False
        frmPhotoDevice.DefInstance.ShowDialog()
        Return True
    End Function
End Class
