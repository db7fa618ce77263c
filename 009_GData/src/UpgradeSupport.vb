''' <summary>
''' Creates single Friend instances of the GData, GBasic, GSafe and GDevice global classes for use
''' inside this assembly.
''' </summary>
Module UpgradeSupport
    Friend GDGlobal_definst As New GData.GDGlobal
    Friend GBasicGBGlobal_definst As New GBasic.GBGlobal
    Friend GSafeGSGlobal_definst As New GSafe.GSGlobal
    Friend GDeviceGDevGlobal_definst As New GDevice.GDevGlobal
End Module
