''' <summary>
''' Pairs a printer driver with the firmware update meant for it.
''' </summary>
Public Class FirmwareUpdateWithDevice
    Public Property Device As GPrinterDriver
    Public Property Update As GFirmwareUpdate

    Public Sub New(ByVal device As GPrinterDriver, ByVal update As GFirmwareUpdate)
        Me.Device = device
        Me.Update = update
    End Sub
End Class
