' Picks a webcam and captures trimmed stills from it. GetWebCam selects the device at the camera's
' configured driver index, and CaptureBitmap trims each capture and marks it 300 dpi.
Imports GBasicCS
Module Helper

    Public Function GetWebCam() As WebCamDevice
        Dim allcam As WebCamDevice()
        allcam = WebCamDevice.GetAllDevices()
        If allcam Is Nothing OrElse allcam.Length = 0 Then Return Nothing

        ' An index past the end falls back to the first device, e.g. NumDriver 2 with two devices
        ' returns device 0.
        If GGlobal.MyCamera.NumDriver < allcam.Length Then
            Return allcam(GGlobal.MyCamera.NumDriver)
        Else
            Return allcam(0)
        End If
    End Function
    Public Function CaptureBitmap(ByVal webcam As WebCamDevice) As Bitmap
        Dim bimg As Bitmap
        bimg = webcam.CaptureBitmap
        ' A failed capture returns Nothing so callers can skip it.
        If bimg Is Nothing Then Return Nothing
        Dim bb As Bitmap = Tool.TrimBitmap(bimg, 55, 55, 0, 0)
        bb.SetResolution(300, 300)
        Return bb
    End Function

End Module
